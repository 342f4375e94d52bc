' Runs a dialog where the user picks a library folder, then a machining file in it, then
' operations from that file to import into the current part. Choosing a folder in ComboBox1 fills
' ListBox1 with file names. Choosing a file rebuilds TreeView1 from the file's group and operation
' data. Import_Click then gathers the checked leaf IDs and hands them, with the file path, to
' OperationImporter. The tree's first node is shared state: its Name holds the file path and its
' Text marks the no-operations case, and Import_Click reads both. Check box states and a
' three-entry recent-file list are kept in an INI file.
Imports Mastercam.Database
Imports Mastercam.Support
Imports Mastercam.IO
Imports AppInfo
Imports Branding
Imports IniFile
Imports LookupTables
Imports TreeViewHelpers
Imports Importing
Namespace ZenroZo
''' <summary>
''' Lists library folders in the combo box, the machining files of the chosen folder in the list
''' box, and the chosen file's groups and operations as a checkable tree. Checked leaf nodes are
''' sent to OperationImporter as one "file|id-id" string.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Character 221, which is placed before the tool diameter in node text.
    ''' </summary>
    Private DiameterSymbol As String = ChrW(221)
    ''' <summary>
    ''' Also used as the Text of the single placeholder node. Import_Click compares the first node's
    ''' Text with this field to tell an empty file from a real tree, so both uses depend on this one
    ''' string.
    ''' </summary>
    Private NoNameTool As String = "No tools or operations found in this file."
    ''' <summary>
    ''' Shown for every caught failure while building the tree and when the form is disabled, so it
    ''' carries no detail about the cause.
    ''' </summary>
    Private NullErrorMessage As String = "Unexpected error."
    Private NoNameOpWarning As String = "No groups or operations selected to import or the selected ops have no names."
    Private NodeNoSelectedWarning As String = "No nodes selected to import."
    ''' <summary>
    ''' Stored under key 0 in the group-name map, the key that stands for the top level.
    ''' </summary>
    Private Const TopNodeNameConst As String = "Operations and groups in libaray"
    ''' <summary>
    ''' 加载默认和选择的目录
    ''' </summary>
    Private Function FillSelectDicList(Optional ByVal SelDirPath As String = "") As List(Of String)
        ' The result starts with the passed folder, then the working directory, then every scanned
        ' folder for which FolderHasMcFile is True. Contains compares strings exactly, so one
        ' folder spelled with other case or a trailing backslash is listed twice. Any exception
        ' returns the folders listed up to that point.
        Dim LibFilePath As New List(Of String)
        Try
            If (Not String.IsNullOrEmpty(SelDirPath)) Then
                LibFilePath.Add(SelDirPath)
            End If
            Dim DefaultLibDir As String = AppPaths.GetWorkingDirectory()
            If (Not LibFilePath.Contains(DefaultLibDir)) Then
                LibFilePath.Add(DefaultLibDir)
            End If
            Dim FolderScan As New FileScanner.LibraryFolderScan
            ' Scanned folders are added only when FindFolders returns True; otherwise the list holds
            ' just the first one or two entries.
            If (FolderScan.FindFolders()) Then
                Dim DicList As List(Of String) = FileScanner.DicList
                If (DicList.Count >= 1) Then
                    For i As Integer = 0 To DicList.Count - 1
                        If (FileScanner.FolderHasMcFile(DicList(i))) Then
                            If (Not LibFilePath.Contains(DicList(i))) Then
                                LibFilePath.Add(DicList(i))
                            End If
                        End If
                    Next
                End If
            End If
            Return LibFilePath
        Catch ex As Exception
            Return LibFilePath
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds ComboBox1 and selects its first entry. Items.Clear resets the selection to -1, so
    ''' setting SelectedIndex to 0 always raises ComboBox1_SelectedIndexChanged, and ListBox1 is
    ''' refilled before this returns. Returns False when any step throws, for example when the list
    ''' is empty and index 0 does not exist.
    ''' </summary>
    Private Function FillComBox(Optional ByVal _SelDir As String = "") As Boolean
        Try
            Dim LibPath = FillSelectDicList(_SelDir)
            With ComboBox1
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Items.Clear()
                If (LibPath.Count >= 1) Then
                    For i As Integer = 0 To LibPath.Count - 1
                        .Items.Add(LibPath.Item(i))
                    Next
                End If
                .SelectedIndex = 0
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The three entries hold full file paths written by Import_Click. Each one is split so that
    ''' the menu text is the file name and the Tag is its folder, which the history click handlers
    ''' use. An empty entry leaves its menu item's visibility and text unchanged.
    ''' </summary>
    Private Sub LoadHistory()
        Dim his1 As String = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem1, "", Defaults.IniFilePath)
        Dim his2 As String = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem2, "", Defaults.IniFilePath)
        Dim his3 As String = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem3, "", Defaults.IniFilePath)
        If (Not String.IsNullOrEmpty(his1)) Then
            With Me.history1ToolStripMenuItem
                .Visible = True
                .Text = IO.Path.GetFileName(his1)
                .Tag = IO.Path.GetDirectoryName(his1)
            End With
        End If
        If (Not String.IsNullOrEmpty(his2)) Then
            With Me.history2ToolStripMenuItem
                .Visible = True
                .Text = IO.Path.GetFileName(his2)
                .Tag = IO.Path.GetDirectoryName(his2)
            End With
        End If
        If (Not String.IsNullOrEmpty(his3)) Then
            With Me.history3ToolStripMenuItem
                .Visible = True
                .Text = IO.Path.GetFileName(his3)
                .Tag = IO.Path.GetDirectoryName(his3)
            End With
        End If
    End Sub
    ''' <summary>
    ''' When Defaults.DefaultEnabled is False, the error is shown and the form stays open with empty
    ''' controls. Otherwise the current machine group is made a mill group before any import can
    ''' run. Then the window frame is fixed, the saved options and history are loaded, and the
    ''' folder list is filled.
    ''' </summary>
    Private Sub Form2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Not (Defaults.DefaultEnabled) Then
            MessageBox.Show(NullErrorMessage, AppPaths.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If Not (Mastercam.Support.MachineDefManager.IsCurrentMachineGroupMill) Then
            Mastercam.Support.MachineDefManager.CreateMillMachineGroup()
        End If
        Me.Text &= " " & AppPaths.MastercamVersionName
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        ' Needed so that Form2_KeyDown sees Escape even while a child control has focus.
        Me.KeyPreview = True
        ' Each assignment that changes Checked raises that box's CheckedChanged handler below,
        ' which writes the value back under the same key it was just read from.
        Me.SetOpViewsToCYV.Checked = IniNative.IsTrueValue(IniNative.ReadIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeySetOpViewsCYV, "", Defaults.IniFilePath))
        Me.AlsoImportGeo.Checked = IniNative.IsTrueValue(IniNative.ReadIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyAlsoImpGeo, "", Defaults.IniFilePath))
        Me.DuplicateToolCheck.Checked = IniNative.IsTrueValue(IniNative.ReadIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyDupTool, "", Defaults.IniFilePath))
        Me.ImportGroup.Checked = IniNative.IsTrueValue(IniNative.ReadIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyIpGp, "", Defaults.IniFilePath))
        Me.CalculateSF.Checked = IniNative.IsTrueValue(IniNative.ReadIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyCalSF, "", Defaults.IniFilePath))

        LoadHistory()
        ' Same steps as FillComBox without its Try, so an exception here escapes the Load handler.
        ' Selecting index 0 lists the files of the first folder.
        Dim LibPath = FillSelectDicList()
        With ComboBox1
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            If (LibPath.Count >= 1) Then
                For i As Integer = 0 To LibPath.Count - 1
                    .Items.Add(LibPath.Item(i))
                Next
            End If
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' 7月26日添加浏览按钮：当浏览此按钮时，其对话框显示文件夹，
    ''' 并将所浏览的目录返回到combox里面
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' The browsed folder is passed first to FillSelectDicList, so it lands at index 0, becomes
        ' the selection, and has its files listed at once.
        Dim folderDlg As New FolderBrowserDialog
        folderDlg.Description = "浏览文件夹"
        folderDlg.ShowNewFolderButton = False
        If (folderDlg.ShowDialog = DialogResult.OK) Then
            Dim LibPath = FillSelectDicList(folderDlg.SelectedPath)
            With ComboBox1
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Items.Clear()
                If (LibPath.Count >= 1) Then
                    For i As Integer = 0 To LibPath.Count - 1
                        .Items.Add(LibPath.Item(i))
                    Next
                End If
                .SelectedIndex = 0
            End With
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub RefreshFloderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RefreshFloderToolStripMenuItem.Click
        FillComBox()
    End Sub

    Private Sub OpenLibraryFolderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenLibraryFolderToolStripMenuItem.Click
        ' The working directory is created if it is missing, so Explorer always opens an existing
        ' folder.
        Dim tmpCustDir As String = AppPaths.GetWorkingDirectory()
        If Not (IO.Directory.Exists(tmpCustDir)) Then
            IO.Directory.CreateDirectory(tmpCustDir)
        End If
        System.Diagnostics.Process.Start("explorer", tmpCustDir)
    End Sub
    Private Sub SaveFileSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveFileSToolStripMenuItem.Click
        ' Saves the current file into the working directory under its own base name. For example,
        ' a current file D:\jobs\part.mcam is saved as the working directory followed by \part.
        FileManager.SaveAsDefaultName(AppPaths.GetWorkingDirectory() & "\" & System.IO.Path.GetFileNameWithoutExtension(FileManager.CurrentFileName))
    End Sub

    Private Sub UserSpcToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UserSpcToolStripMenuItem.Click
        Dim LibFile As New FolderBrowserDialog
        LibFile.Description = "用户选择路径"
        LibFile.ShowNewFolderButton = False
        Dim _resultDir As DialogResult = LibFile.ShowDialog()
        If _resultDir = DialogResult.OK AndAlso IO.Directory.Exists(LibFile.SelectedPath) Then
            ' Only an existing folder is stored, under the user-choice key. The combo is then
            ' rebuilt through FillComBox with no passed folder.
            IniNative.WritePrivateProfileString(My.Resources.LibHisAlone, My.Resources.LibUserChoiceEv, LibFile.SelectedPath, Defaults.IniFilePath)
            FillComBox()
        End If
    End Sub

    Private Sub RestoreToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        ' Writes the resource default back to the same user-choice key that
        ' UserSpcToolStripMenuItem_Click sets, then rebuilds the combo.
        IniNative.WritePrivateProfileString(My.Resources.LibHisAlone, My.Resources.LibUserChoiceEv, My.Resources.LibFileD, Defaults.IniFilePath)
        FillComBox()
    End Sub

    ''' <summary>
    ''' The Tag holds the folder and ToString returns the menu text, which is the file name.
    ''' FillComBox puts the folder first and selects it, which refills ListBox1 synchronously. The
    ''' loop can then find the name (case-sensitive) and select it, and that selection builds the
    ''' tree.
    ''' </summary>
    Private Sub history1ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles history1ToolStripMenuItem.Click
        Dim foldPath As String = CStr(history1ToolStripMenuItem.Tag)
        Dim st = history1ToolStripMenuItem.ToString
        If (Not String.IsNullOrEmpty(foldPath)) Then
            If IO.Directory.Exists(foldPath) Then
                FillComBox(foldPath)
                For i As Integer = 0 To ListBox1.Items.Count - 1
                    If (String.Compare(ListBox1.Items.Item(i).ToString, st) = 0) Then
                        ListBox1.SetSelected(i, True)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as history1ToolStripMenuItem_Click, for the second history entry.
    ''' </summary>
    Private Sub history2ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles history2ToolStripMenuItem.Click
        Dim foldPath As String = CStr(history2ToolStripMenuItem.Tag)
        Dim st = history2ToolStripMenuItem.ToString
        If (Not String.IsNullOrEmpty(foldPath)) Then
            If IO.Directory.Exists(foldPath) Then
                FillComBox(foldPath)
                For i As Integer = 0 To ListBox1.Items.Count - 1
                    If (String.Compare(ListBox1.Items.Item(i).ToString, st) = 0) Then
                        ListBox1.SetSelected(i, True)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as history1ToolStripMenuItem_Click, for the third history entry.
    ''' </summary>
    Private Sub history3ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles history3ToolStripMenuItem.Click
        Dim foldPath As String = CStr(history3ToolStripMenuItem.Tag)
        Dim st = history3ToolStripMenuItem.ToString
        If (Not String.IsNullOrEmpty(foldPath)) Then
            If IO.Directory.Exists(foldPath) Then
                FillComBox(foldPath)
                For i As Integer = 0 To ListBox1.Items.Count - 1
                    If (String.Compare(ListBox1.Items.Item(i).ToString, st) = 0) Then
                        ListBox1.SetSelected(i, True)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub OnLineHelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OnLineHelpToolStripMenuItem.Click
        System.Diagnostics.Process.Start("www.toolpath-help.example")
    End Sub

    ''' <summary>
    ''' Only file names are listed. ListBox1_SelectedIndexChanged rebuilds the full path from
    ''' ComboBox1.Text, so the combo text must still name the folder the list came from. A folder
    ''' that no longer exists leaves the list cleared.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If (Not String.IsNullOrEmpty(ComboBox1.Text)) Then
            ListBox1.Items.Clear()
            Dim str = ComboBox1.Text
            If (IO.Directory.Exists(str)) Then
                ' A folder that cannot be read leaves the list empty.
                Try
                    Dim FilePath = FileScanner.GetMcFiles(str)
                    For i As Integer = 0 To FilePath.Count - 1
                        ListBox1.Items.Add(IO.Path.GetFileName(FilePath.Item(i)))
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the checkable tree for the chosen file. A root node named with the full path holds
    ''' either a flat list of operations or a group hierarchy. When the file reports no tools or no
    ''' operations, a single placeholder node is shown instead.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            If (ListBox1.SelectedItems.Count >= 1) Then
                If (Not (ListBox1.SelectedItem.ToString = "")) Then

                    ' This full path becomes the root node's Name, which Import_Click sends to the
                    ' importer.
                    Dim _selFile = ComboBox1.Text & "\" & ListBox1.SelectedItem.ToString
                    TreeView1.Nodes.Clear()
                    TreeView1.Refresh()
                    TreeView1.CheckBoxes = True
                    ' Starts as False, so a throwing tool lookup leads to the placeholder node
                    ' rather than the error message.
                    Dim _hasTool As Boolean
                    Try
                        Dim _lBTools() As Mastercam.Database.Tool = New Mastercam.Database.Tool() {}
                        '外部mcam文件
                        _hasTool = SearchManager.GetToolsInExternalFile(_selFile, _lBTools)
                    Catch ex As Exception
                    End Try
                    If (_hasTool) = True Then
                        Dim _lBGroupDataArray() As Mastercam.Support.Types.ExternalGroupsFileData = New Mastercam.Support.Types.ExternalGroupsFileData() {}
                        Dim _lBOpsDataArray() As Mastercam.Support.Types.ExternalOpsFileData = New Mastercam.Support.Types.ExternalOpsFileData() {}
                        Dim _OK = SearchManager.GetOpGroupDataInExternalFile(_selFile, _lBGroupDataArray, _lBOpsDataArray)
                        ' A failed read or an empty operation array falls through to the
                        ' placeholder node below.
                        If (_OK) AndAlso (_lBOpsDataArray.Length > 0) Then
                            Dim _lookups As New LookupModule.ResourceLookups
                            ' Hashtable returns Nothing for a missing key, so an unknown op code
                            ' or tool type gives empty text in the node instead of an error.
                            Dim _OpCodeDic As Hashtable = _lookups.LoadResourceTable("OpCode")        '将字符串值转换为对应的ID
                            Dim _ToolTypeDic As Hashtable = _lookups.LoadResourceTable("ToolType")
                            Dim _opCodeName As String = String.Empty
                            Dim _OpName As String = String.Empty
                            Dim _toolType As String = String.Empty
                            Dim _ToolDiameter As String = String.Empty
                            Dim _nodeText As String = String.Empty
                            Dim _cornerRadius As Double
                            Dim _root As New System.Windows.Forms.TreeNode()
                            _root.Name = _selFile
                            _root.Text = IO.Path.GetFileNameWithoutExtension(ListBox1.SelectedItem.ToString)
                            TreeView1.Nodes.Add(_root)
                            ' Up to version 19, every operation goes flat under the root. Later
                            ' versions rebuild the group hierarchy. A version name that is not
                            ' numeric makes CDbl throw, and the outer Catch clears the tree and
                            ' shows the error.
                            If CDbl(AppPaths.MastercamVersionName) <= 19 Then
                                For i As Integer = 0 To _lBOpsDataArray.Length - 1

                                    Dim _opData As Mastercam.Support.Types.ExternalOpsFileData = _lBOpsDataArray(i)
                                    Dim _opId As Integer = _opData.OpIdn
                                    _opCodeName = _OpCodeDic.Item(_opData.OpCode)
                                    _OpName = _opData.Name
                                    ' When the tool is undefined, the diameter is left from the
                                    ' previous operation. It is never printed in that case,
                                    ' because an empty tool type skips the diameter text.
                                    If (_opData.OpTool.ToolTypeID <> Mastercam.Database.Types.ToolType.Undefined) Then
                                        _toolType = _ToolTypeDic.Item(CInt(_opData.OpTool.ToolTypeID))
                                        _ToolDiameter = _opData.OpTool.Diameter.ToString
                                        _cornerRadius = _opData.OpTool.CornerRadius
                                    Else
                                        _toolType = String.Empty
                                        _cornerRadius = 0
                                    End If

                                    ' Example: for i = 2, with code name P, op name N, tool type
                                    ' T, diameter 10 and corner radius 0.5, the text is "3.P - N -
                                    ' T", the diameter symbol, "10", then ".0.5". An operation
                                    ' with no name and no tool gives just "3.P".
                                    If String.IsNullOrEmpty(_OpName) Then
                                        _nodeText = CStr(i + 1) & "." & _opCodeName
                                    Else
                                        _nodeText = CStr(i + 1) & "." & _opCodeName & " - " & _OpName & " - "
                                    End If
                                    If Not String.IsNullOrEmpty(_toolType) Then
                                        _nodeText = _nodeText & " " & _toolType & " " & DiameterSymbol & _ToolDiameter

                                    End If
                                    ' A radius of 0.01 or less counts as none and adds nothing to
                                    ' the text.
                                    If (_cornerRadius > 0.01) Then
                                        _nodeText = _nodeText & "." & CStr(_cornerRadius)
                                    End If
                                    Dim _node As New System.Windows.Forms.TreeNode
                                    _node.Text = _nodeText
                                    ' The operation ID is stored as text in Name.
                                    ' RecursiveSearchCheckedNodes collects these values for the
                                    ' import string.
                                    _node.Name = CStr(_opId)
                                    _root.Nodes.Add(_node)
                                Next
                            Else
                                ' Maps group ID to group name, and _nodeDic to its node. Key 0
                                ' stands for the top level.
                                Dim _dic As New Dictionary(Of Integer, String)
                                _dic.Add(0, TopNodeNameConst)
                                Dim _nodeDic As New Dictionary(Of Integer, TreeNode)
                                For i As Integer = 0 To _lBGroupDataArray.Length - 1
                                    Dim _newNode As New Windows.Forms.TreeNode
                                    ' A group whose ParentID is 0 gets no node and is added to
                                    ' neither dictionary; the root node stands in for it.
                                    If (_lBGroupDataArray(i).ParentID <> 0) Then
                                        ' A parent that has not been added yet places the group
                                        ' under the root. Nesting is kept only when parent groups
                                        ' come before their children in the array.
                                        If Not (_dic.ContainsKey(_lBGroupDataArray(i).ParentID)) Then
                                            _newNode.Name = CStr(_lBGroupDataArray(i).ID)
                                            _newNode.Text = _lBGroupDataArray(i).Name
                                            _root.Nodes.Add(_newNode)
                                        Else
                                            ' Reached only when the parent ID is in _dic. That
                                            ' means the parent group was added earlier in this
                                            ' loop and already has a node in the tree.
                                            Dim _pNode As TreeNode = TreeNodeHelpers.FindNodeByNumericName(_root, _lBGroupDataArray(i).ParentID)
                                            _newNode.Name = CStr(_lBGroupDataArray(i).ID)
                                            _newNode.Text = _lBGroupDataArray(i).Name
                                            _pNode.Nodes.Add(_newNode)
                                        End If
                                        ' Dictionary.Add throws on a repeated group ID, which ends
                                        ' in the outer Catch.
                                        _dic.Add(_lBGroupDataArray(i).ID, _lBGroupDataArray(i).Name)
                                        _nodeDic.Add(_lBGroupDataArray(i).ID, _newNode)
                                    End If
                                Next
                                ' Numbering uses d + 1 across the whole file, so the numbers do
                                ' not restart within each group.
                                For d As Integer = 0 To _lBOpsDataArray.Length - 1
                                    Dim _opData As Mastercam.Support.Types.ExternalOpsFileData = _lBOpsDataArray(d)
                                    Dim _parentID As Integer = _opData.ParentID
                                    ' Operations are placed under their group's node by ID, and
                                    ' those at the top level under the root. An operation whose
                                    ' ParentID has no group node makes _nodeDic throw, and the
                                    ' outer Catch clears the tree and shows the error.
                                    Dim _pNode As TreeNode = If(_parentID = 0, _root, _nodeDic(_parentID))
                                    Dim _opId As Integer = _opData.OpIdn
                                    _opCodeName = _OpCodeDic.Item(_opData.OpCode)
                                    _OpName = _opData.Name
                                    If (_opData.OpTool.ToolTypeID <> Mastercam.Database.Types.ToolType.Undefined) Then
                                        _toolType = _ToolTypeDic.Item(CInt(_opData.OpTool.ToolTypeID))
                                        _ToolDiameter = CStr(_opData.OpTool.Diameter)
                                        _cornerRadius = _opData.OpTool.CornerRadius
                                    Else
                                        _toolType = String.Empty
                                        _cornerRadius = 0
                                    End If

                                    If String.IsNullOrEmpty(_OpName) Then
                                        _nodeText = CStr(d + 1) & "." & _opCodeName
                                    Else
                                        _nodeText = CStr(d + 1) & "." & _opCodeName & " - " & _OpName & " - "
                                    End If
                                    If Not String.IsNullOrEmpty(_toolType) Then
                                        _nodeText = _nodeText & " " & _toolType & " " & DiameterSymbol & _ToolDiameter

                                    End If
                                    If (_cornerRadius > 0.01) Then
                                        _nodeText = _nodeText & "." & CStr(_cornerRadius)
                                    End If
                                    Dim _node As New System.Windows.Forms.TreeNode
                                    _node.Text = _nodeText
                                    _node.Name = CStr(_opId)
                                    _pNode.Nodes.Add(_node)
                                Next
                            End If
                            ' Every group is expanded and the view scrolls to the root, so all
                            ' operations can be checked without further clicks.
                            TreeView1.ExpandAll()
                            TreeView1.Nodes(0).EnsureVisible()
                            ' Leaving here keeps the placeholder node below from being added after
                            ' a real tree.
                            Exit Sub
                        End If
                    End If


                    ' The placeholder keeps the file path in Name, but Import_Click stops on its
                    ' Text before reading any IDs.
                    Dim _noNameNode As New System.Windows.Forms.TreeNode()
                    _noNameNode.Name = _selFile
                    _noNameNode.Text = Me.NoNameTool
                    TreeView1.Nodes.Add(_noNameNode)
                End If
            End If
        Catch ex As Exception
            ' Any failure clears the partial tree, so Import_Click then reports that no nodes are
            ' selected.
            TreeView1.Nodes.Clear()
            MessageBox.Show(NullErrorMessage, AppPaths.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub TreeView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        Try
            ' A left click toggles only this node; on the check box the tree toggles it itself. A
            ' right click also selects the node and gives its children the same state. A middle
            ' click imports the current checks at once.
            If (e.Button = Windows.Forms.MouseButtons.Left) AndAlso Me.TreeView1.HitTest(e.X, e.Y).Location <> TreeViewHitTestLocations.StateImage Then
                ' Clicking empty space gives Nothing here. The resulting exception is swallowed by
                ' the Catch, so the click changes nothing.
                Dim _currentNode As System.Windows.Forms.TreeNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
                If (_currentNode.Checked) Then
                    _currentNode.Checked = False
                Else
                    _currentNode.Checked = True
                End If
            End If
            If (e.Button = Windows.Forms.MouseButtons.Right) Then
                Dim _currentNode As System.Windows.Forms.TreeNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
                Me.TreeView1.SelectedNode = _currentNode
                If (_currentNode.Checked) Then
                    _currentNode.Checked = False
                    ' The node's new state is pushed to its children, so checking a group selects
                    ' the operations under it for import.
                    TreeNodeHelpers.SetChildrenChecked(_currentNode, False)
                Else
                    _currentNode.Checked = True
                    TreeNodeHelpers.SetChildrenChecked(_currentNode, True)
                End If
            End If
            If (e.Button = Windows.Forms.MouseButtons.Middle) Then
                ' The mouse event arguments are passed on as plain EventArgs, and Import_Click
                ' does not read them.
                Import_Click(sender, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The guards run in order: an empty tree, then the placeholder node, then no checked leaves.
    ''' Each case shows a warning and returns. The history list changes only when ImportOperations
    ''' returns True.
    ''' </summary>
    Private Sub Import_Click(sender As System.Object, e As System.EventArgs) Handles Import.Click
        If Me.TreeView1.Nodes.Count = 0 Then
            MessageBox.Show(Me.NodeNoSelectedWarning, AppPaths.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If (String.Compare(Me.TreeView1.Nodes(0).Text, Me.NoNameTool) = 0) Then
            MessageBox.Show(Me.NoNameOpWarning, AppPaths.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' Only leaves count, so checking a group node alone adds nothing unless its children are
        ' checked. A checked leaf under an unchecked group is still included. A group with no
        ' operations is a leaf, so its ID is included when checked.
        Dim _sid = RecursiveSearchCheckedNodes(Me.TreeView1.Nodes(0))

        If String.IsNullOrEmpty(_sid) Then
            MessageBox.Show(Me.NodeNoSelectedWarning, AppPaths.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Every collected entry ends with a comma, so a non-empty result always has one trailing
        ' comma to strip.
        If (_sid.Substring(_sid.Length - 1) = ",") Then
            _sid = _sid.Remove(_sid.Length - 1, 1)
        End If
        ' The root Name is ComboBox1.Text, a backslash and the listed file name, so the path keeps
        ' the file's extension.
        Dim _sname = Me.TreeView1.Nodes(0).Name
        ' Example: a root Name of "C:\Lib\part" with checked leaves 5 and 9 gives
        ' "C:\Lib\part|5-9", the form that OperationImporter.ImportOperations reads.
        Dim _sfullname = _sname & "|" & Replace(_sid, ",", "-")
        Dim _importFlags As OperationImporter.ImportFlags = OperationImporter.LoadImportFlags()
        If (OperationImporter.ImportOperations(_sfullname, _importFlags)) Then
            ' Works as a three-slot recent list. A path already in any slot changes nothing and is
            ' not moved. When slot 1 is empty, only slot 1 is written. Otherwise the entries shift
            ' down: slots A, B, C plus new D become D, A, B, and C is dropped. Comparisons are
            ' case-sensitive.
            Dim _lastHist1 = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem1, "", Defaults.IniFilePath)
            Dim _lastHist2 = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem2, "", Defaults.IniFilePath)
            Dim _lastHist3 = IniNative.ReadIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem3, "", Defaults.IniFilePath)
            If ((String.Compare(_sname, _lastHist1) <> 0) AndAlso (String.Compare(_sname, _lastHist2) <> 0) AndAlso (String.Compare(_sname, _lastHist3) <> 0)) Then
                If String.IsNullOrEmpty(_lastHist1) Then
                    IniNative.WriteIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem1, _sname, Defaults.IniFilePath)
                Else
                    IniNative.WriteIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem3, _lastHist2, Defaults.IniFilePath)
                    IniNative.WriteIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem2, _lastHist1, Defaults.IniFilePath)
                    IniNative.WriteIniValue(My.Resources.LibHisAlone, My.Resources.LibHisItem1, _sname, Defaults.IniFilePath)
                End If
            End If
            ' Reloads the menu so a new or shifted entry shows at once. Items whose slots stay
            ' empty keep their earlier state.
            LoadHistory()
        End If
    End Sub

    ''' <summary>
    ''' Depth-first, in tree order, and returns each checked leaf's Name followed by a comma.
    ''' Example: a root holding group G, with children 5 checked and 7 unchecked, plus a checked
    ''' operation 9, gives "5,9,".
    ''' </summary>
    Private Function RecursiveSearchCheckedNodes(ByVal e As TreeNode) As String
        Dim str As String = String.Empty
        If (e.Checked AndAlso e.Nodes.Count = 0) Then
            str = str + e.Name + ","
        End If
        If (e.Nodes.Count > 0) Then
            For Each _subNode As TreeNode In e.Nodes
                str += RecursiveSearchCheckedNodes(_subNode)
            Next
        End If
        Return str
    End Function

    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim _about As New About
        _about.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each option box writes the lowercased BoolToText value under LibHistorySec, at the key that
    ''' Form2_Load reads at startup. The change is stored as soon as the box changes, not on import.
    ''' </summary>
    Private Sub SetOpViewsToCYV_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SetOpViewsToCYV.CheckedChanged
        IniNative.WriteIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeySetOpViewsCYV, IniNative.BoolToText(Me.SetOpViewsToCYV.Checked).ToLower, Defaults.IniFilePath)
    End Sub

    ''' <summary>
    ''' Same pattern as SetOpViewsToCYV_CheckedChanged, for the duplicate-tool option.
    ''' </summary>
    Private Sub DuplicateToolCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles DuplicateToolCheck.CheckedChanged
        IniNative.WriteIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyDupTool, IniNative.BoolToText(Me.DuplicateToolCheck.Checked).ToLower, Defaults.IniFilePath)
    End Sub

    Private Sub AlsoImportGeo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles AlsoImportGeo.CheckedChanged
        IniNative.WriteIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyAlsoImpGeo, IniNative.BoolToText(Me.AlsoImportGeo.Checked).ToLower, Defaults.IniFilePath)
    End Sub

    Private Sub ImportGroup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ImportGroup.CheckedChanged
        IniNative.WriteIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyIpGp, IniNative.BoolToText(Me.ImportGroup.Checked).ToLower, Defaults.IniFilePath)
    End Sub

    Private Sub CalculateSF_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CalculateSF.CheckedChanged
        IniNative.WriteIniValue(My.Resources.LibHistorySec, My.Resources.LibHisKeyCalSF, IniNative.BoolToText(Me.CalculateSF.Checked).ToLower, Defaults.IniFilePath)
    End Sub

    ''' <summary>
    ''' Closes the form the same way as Cancel, without importing.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Receives Escape from any child control because KeyPreview is set in Form2_Load, and closes
    ''' through Cancel_Click.
    ''' </summary>
    Private Sub Form2_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Cancel_Click(sender, e)
        End If
    End Sub
End Class
End Namespace
