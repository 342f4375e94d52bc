''' <summary>
''' Drives the import window Form2 as a user would. Each test starts from HostTest's fresh working
''' folder and its current part, which does not exist yet, and most first lay out the "lib" and
''' "empty" folders with MakeLibrary. Window state is checked through the form's controls. The
''' effect on the plug-in is checked through the lines appended to the current part and the values
''' stored in the INI file at Branding.Defaults.IniFilePath. Every action that opens a modal window
''' (message box, folder dialog, about box) runs inside BoxTexts, ChoosingFolder or WhileModal,
''' because otherwise the call would not return.
''' </summary>
Public Class OpenWindowTests
    Inherits HostTest

    <Fact>
    Public Sub Load_makes_a_mill_group_and_fills_options_history_folders_and_files()
        Dim library As String = MakeLibrary()
        ' Stores "1" under the import-group key before the window opens, so the ticked ImportGroup
        ' box below shows that the load reads the stored options. CalculateSF has no stored value
        ' and stays clear.
        IniNative.WriteIniValue(Global.My.Resources.LibHistorySec, Global.My.Resources.LibHisKeyIpGp, "1", Branding.Defaults.IniFilePath)
        ' Seeds history slot 1 with a full path; the first history menu item then shows only the
        ' file name.
        IniNative.WriteIniValue(Global.My.Resources.LibHisAlone, Global.My.Resources.LibHisItem1, library & "\part.txt", Branding.Defaults.IniFilePath)
        Using form As Form2 = OpenForm2()
            Assert.True(form.Visible)
            Assert.NotNull(form.Button1.Image)
            Assert.NotNull(form.Icon)
            ' The current part did not exist before the load. A single "machine mill" line, which
            ' is exactly what MachineDefManager.CreateMillMachineGroup appends, shows that one
            ' mill group was added to it.
            Assert.Equal({"machine mill"}, CurrentPartLines())
            Assert.EndsWith(" " & AppPaths.MastercamVersionName, form.Text)
            Assert.True(form.ImportGroup.Checked)
            Assert.False(form.CalculateSF.Checked)
            Assert.True(form.history1ToolStripMenuItem.Available)
            Assert.Equal("part.txt", form.history1ToolStripMenuItem.Text)
            ' The working directory comes first, then its sub-folders that hold a part file. "lib"
            ' is listed, but "empty" is not.
            Assert.Equal({AppPaths.GetWorkingDirectory(), library}, form.ComboBox1.Items.Cast(Of String)())
            Assert.Equal(0, form.ComboBox1.SelectedIndex)
            Assert.Empty(form.ListBox1.Items)
        End Using
    End Sub

    <Fact>
    Public Sub An_old_host_gets_the_error_and_an_empty_window()
        ' With DefaultEnabled off, the host counts as older than version 20, so opening the window
        ' gives one error box and loads nothing.
        Branding.Defaults.DefaultEnabled = False
        MakeLibrary()
        Dim form As Form2 = Nothing
        ' The form is assigned inside the lambda because OpenForm2 runs within BoxTexts, whose
        ' timer closes the error box so that Show can return.
        Assert.Equal({"Unexpected error."}, BoxTexts(Sub() form = OpenForm2()))
        Assert.Empty(form.ComboBox1.Items)
        ' No mill group was written, so the current part file was never created.
        Assert.False(File.Exists(CurrentPart))
    End Sub
End Class

Public Class FolderTests
    Inherits HostTest

    <Fact>
    Public Sub Browse_puts_the_chosen_folder_first_and_lists_its_part_files()
        Dim library As String = MakeLibrary()
        Using form As Form2 = OpenForm2()
            ' Button1 opens a folder dialog, and ChoosingFolder sets its SelectedPath and answers
            ' OK.
            ChoosingFolder(library, Sub() form.Button1.PerformClick())
            Assert.Equal(library, form.ComboBox1.Items(0))
            Assert.Equal(library, form.ComboBox1.Text)
            ' ListItems sorts the names, so the order here is alphabetical. "old.txt.bak" is
            ' accepted by IniNative.MatchesPattern and "notes.md" is not.
            Assert.Equal({"blank.txt", "old.txt.bak", "part.txt"}, ListItems(form))
        End Using
    End Sub

    <Fact>
    Public Sub Choosing_a_folder_lists_its_part_files()
        Dim library As String = MakeLibrary()
        Using form As Form2 = OpenForm2()
            ' Index 0 is the working directory itself, so index 1 is "lib".
            form.ComboBox1.SelectedIndex = 1
            Assert.Equal(library, form.ComboBox1.Text)
            Assert.Equal({"blank.txt", "old.txt.bak", "part.txt"}, ListItems(form))
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_builds_the_folder_list_again()
        Using form As Form2 = OpenForm2()
            ' Before the library exists, only the working directory is listed.
            Assert.Equal(1, form.ComboBox1.Items.Count)
            Dim library As String = MakeLibrary()
            ' Refresh scans the folders again and picks up "lib", which was made after the load.
            form.RefreshFloderToolStripMenuItem.PerformClick()
            Assert.Equal({AppPaths.GetWorkingDirectory(), library}, form.ComboBox1.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub A_user_default_becomes_the_working_folder_until_the_factory_default_is_restored()
        Dim factory As String = AppPaths.GetWorkingDirectory()
        Dim chosen As String = Path.Combine(Folder, "mine")
        ' The chosen folder gets one sub-folder with one part file, so after choosing it the list
        ' is exactly the folder and its "lib".
        Directory.CreateDirectory(Path.Combine(chosen, "lib"))
        File.WriteAllText(Path.Combine(chosen, "lib", "a.txt"), PartText)
        Using form As Form2 = OpenForm2()
            ' This menu item opens a folder dialog too; afterwards AppPaths.GetWorkingDirectory
            ' returns the chosen folder.
            ChoosingFolder(chosen, Sub() form.UserSpcToolStripMenuItem.PerformClick())
            Assert.Equal(chosen, AppPaths.GetWorkingDirectory())
            Assert.Equal({chosen, Path.Combine(chosen, "lib")}, form.ComboBox1.Items.Cast(Of String)())
            ' Restore brings back the factory folder, whose sub-folders hold no part file, so the
            ' list holds only that folder.
            form.RestoreToolStripMenuItem.PerformClick()
            Assert.Equal(factory, AppPaths.GetWorkingDirectory())
            Assert.Equal({factory}, form.ComboBox1.Items.Cast(Of String)())
        End Using
        ' A stored folder that does not exist keeps the default.
        IniNative.WriteIniValue(Global.My.Resources.LibHisAlone, Global.My.Resources.LibUserChoiceEv, Path.Combine(Folder, "gone"), Branding.Defaults.IniFilePath)
        Assert.Equal(factory, AppPaths.GetWorkingDirectory())
    End Sub

    <Fact>
    Public Sub Save_as_writes_the_current_part_into_the_working_folder()
        Using form As Form2 = OpenForm2()
            ' SaveAsDefaultName appends PartFile.Extension to the name it is given. Landing on
            ' current.txt in the working folder therefore means the window passed the part's name
            ' without its extension, and the copy matches the current part line for line.
            form.SaveFileSToolStripMenuItem.PerformClick()
            Assert.Equal(CurrentPartLines(), File.ReadAllLines(Path.Combine(AppPaths.GetWorkingDirectory(), "current.txt")))
        End Using
    End Sub
End Class

Public Class TreeTests
    Inherits HostTest

    <Fact>
    Public Sub Choosing_a_file_shows_its_groups_and_operations()
        ' Two groups of one name, an operation whose ID is also a group's, and one at the top level.
        File.WriteAllText(Path.Combine(MakeLibrary(), "twins.txt"), "machine mill" & vbLf & "group 1 0 Machine Group-1" & vbLf & "group 2 1 Rough" & vbLf &
            "group 3 1 Rough" & vbLf & "op 4 0 1 1 12 0 Face" & vbLf & "op 3 2 1 1 10 0 Outside" & vbLf & "op 8 3 3 3 6 0 Holes" & vbLf)
        Using form As Form2 = OpenForm2()
            form.ComboBox1.SelectedIndex = 1
            form.ListBox1.SelectedItem = "part.txt"
            ' The root node is named after the file without its extension.
            Dim root As TreeNode = form.TreeView1.Nodes(0)
            Assert.Equal("part", root.Text)
            ' Group 1, whose parent is 0, gets no node of its own: the root's first child is
            ' Rough, group 2.
            Assert.Equal("Rough", root.Nodes(0).Text)
            Dim diameter As String = " " & ChrW(221)
            ' Each operation's text starts with its position in the group, counted from 1, and
            ' shows the operation's kind and name, its tool type and its diameter. Op codes 1, 3
            ' and 2 show as Contour, Drill and Pocket, and tool types follow the ToolType enum
            ' values. Outside, the only operation with a corner radius, is the only one with more
            ' after its diameter.
            Assert.Equal({"1.176Contour - Outside -  176Endmill" & diameter & "10.0.5", "2.176Drill - Holes -  176Drill" & diameter & "6",
                          "3.176Pocket - Pocket -  176Ballmill" & diameter & "8"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' Each operation node's Name holds the op ID, not its position; the middle-click
            ' import below writes these same IDs.
            Assert.Equal({"5", "7", "9"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
            form.ListBox1.SelectedItem = "blank.txt"
            ' blank.txt has no op records, so the tree is cleared down to a single placeholder
            ' node.
            Assert.Equal(1, form.TreeView1.Nodes.Count)
            Assert.Equal("No tools or operations found in this file.", form.TreeView1.Nodes(0).Text)
            form.ListBox1.SelectedItem = "twins.txt"
            root = form.TreeView1.Nodes(0)
            ' In twins.txt, both Rough groups get their own nodes (2 and 3), and op 4, whose
            ' parent is 0, sits at the root beside them. Op 3 goes under group 2 even though group
            ' 3 shares its ID, and op 8 goes under group 3.
            Assert.Equal({"2", "3", "4"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
            Assert.Equal({"3"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
            Assert.Equal({"8"}, root.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
        End Using
    End Sub

    ''' <summary>
    ''' Raises TreeView1's MouseDown through the protected Control.OnMouseDown, the path a real
    ''' click takes to the form's handlers, with a click count of 1.
    ''' </summary>
    Private Sub MouseDown(ByVal form As Form2, ByVal node As TreeNode, ByVal button As MouseButtons, Optional ByVal onCheckBox As Boolean = False)
        ' Node.Bounds is the label's rectangle in the tree's client coordinates, the coordinates
        ' MouseEventArgs uses for this control.
        Dim bounds As Drawing.Rectangle = node.Bounds
        ' The check box is drawn just left of the node's text.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.TreeView1, {New MouseEventArgs(button, 1, If(onCheckBox, bounds.X - 9, bounds.X + bounds.Width \ 2), bounds.Y + bounds.Height \ 2, 0)})
    End Sub

    <Fact>
    Public Sub Left_click_ticks_one_node_right_click_its_children_too_and_middle_click_imports()
        Dim library As String = MakeLibrary()
        Using form As Form2 = OpenForm2()
            ' A full path is needed for the reason given in ImportTests, because the middle click
            ' below imports from this folder.
            ChoosingFolder(Path.GetFullPath(library), Sub() form.Button1.PerformClick())
            form.ListBox1.SelectedItem = "part.txt"
            Dim group As TreeNode = form.TreeView1.Nodes(0).Nodes(0)
            ' A left click on the label toggles only that node; its siblings stay clear.
            MouseDown(form, group.Nodes(1), MouseButtons.Left)
            Assert.Equal({False, True, False}, group.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked))
            MouseDown(form, group.Nodes(1), MouseButtons.Left)
            Assert.False(group.Nodes(1).Checked)
            ' A click on the check box area also toggles the node, so it ends ticked after the
            ' previous click cleared it.
            MouseDown(form, group.Nodes(1), MouseButtons.Left, onCheckBox:=True)
            Assert.True(group.Nodes(1).Checked)
            ' Clears Outside again, so the right click below starts with every child clear.
            MouseDown(form, group.Nodes(1), MouseButtons.Left)
            MouseDown(form, group, MouseButtons.Right)
            Assert.True(group.Checked)
            Assert.Equal({True, True, True}, group.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked))
            ' With the group and all its children ticked, a middle click appends the three ops in
            ' file order.
            MouseDown(form, group, MouseButtons.Middle)
            Assert.Equal({"5", "7", "9"}, CurrentPartLines().Where(Function(l) l.StartsWith("op ")).Select(Function(l) l.Split(" "c)(1)))
        End Using
    End Sub
End Class

Public Class ImportTests
    Inherits HostTest

    <Fact>
    Public Sub Import_selected_brings_the_ticked_operations_into_the_current_part_and_history()
        ' A full path: Mono's File.Exists misses a relative path that holds a backslash.
        Dim library As String = Path.GetFullPath(MakeLibrary())
        Using form As Form2 = OpenForm2()
            ' ImportGroup is ticked, so the first import brings group 2 along.
            form.ImportGroup.Checked = True
            ChoosingFolder(library, Sub() form.Button1.PerformClick())
            form.ListBox1.SelectedItem = "part.txt"
            Dim group As TreeNode = form.TreeView1.Nodes(0).Nodes(0)
            ' Outside and Pocket are ticked; Holes is left out.
            group.Nodes(0).Checked = True
            group.Nodes(2).Checked = True
            form.Import.PerformClick()
            ' Group 2 is written only before the first op. The options line for op 9 records
            ' ImportOperationGroups=False, so the group option was passed with the first operation
            ' only.
            Assert.Equal({"machine mill", "group 2 1 Rough", "op 5 2 1 1 10 0.5 Outside",
                          "options 5 CalcFeedsAndSpeed=False DisableDuplicateToolCheck=False ImportOperationGeometry=False ImportOperationGroups=True SetOpViewsToCurrentSystemViews=False",
                          "op 9 2 2 2 8 0 Pocket",
                          "options 9 CalcFeedsAndSpeed=False DisableDuplicateToolCheck=False ImportOperationGeometry=False ImportOperationGroups=False SetOpViewsToCurrentSystemViews=False"}, CurrentPartLines())
            ' The imported file's full path goes into history slot 1.
            Assert.Equal(library & "\part.txt", IniNative.ReadIniValue(Global.My.Resources.LibHisAlone, Global.My.Resources.LibHisItem1, "", Branding.Defaults.IniFilePath))
            Assert.True(form.history1ToolStripMenuItem.Available)
            Assert.Equal("part.txt", form.history1ToolStripMenuItem.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Import_warns_on_an_empty_tree_the_placeholder_and_nothing_ticked()
        MakeLibrary()
        Using form As Form2 = OpenForm2()
            ' Nothing has been loaded yet, so the empty tree gives this warning.
            Assert.Equal({"No nodes selected to import."}, BoxTexts(Sub() form.Import.PerformClick()))
            form.ComboBox1.SelectedIndex = 1
            form.ListBox1.SelectedItem = "blank.txt"
            ' blank.txt leaves only the placeholder node, which gives a different message.
            Assert.Equal({"No groups or operations selected to import or the selected ops have no names."}, BoxTexts(Sub() form.Import.PerformClick()))
            form.ListBox1.SelectedItem = "part.txt"
            ' part.txt's tree has nodes but none is ticked, which gives the first message again.
            Assert.Equal({"No nodes selected to import."}, BoxTexts(Sub() form.Import.PerformClick()))
            ' None of the attempts wrote anything after the mill group added on load.
            Assert.Equal({"machine mill"}, CurrentPartLines())
        End Using
    End Sub

    <Fact>
    Public Sub History_keeps_the_three_latest_files_newest_first()
        Dim library As String = Path.GetFullPath(MakeLibrary())
        ' Four more part files with PartText's operations.
        For Each name As String In {"a", "b", "c", "d"}
            File.WriteAllText(Path.Combine(library, name & ".txt"), PartText)
        Next
        Dim slot = Function(item As String) IniNative.ReadIniValue(Global.My.Resources.LibHisAlone, item, "", Branding.Defaults.IniFilePath)
        Using form As Form2 = OpenForm2()
            ChoosingFolder(library, Sub() form.Button1.PerformClick())
            ' Re-importing b, which is already stored, leaves the order unchanged. Slot 1 holds d,
            ' then c, then b, and a, the oldest, has dropped out of the three slots.
            For Each name As String In {"a", "b", "c", "d", "b"}
                form.ListBox1.SelectedItem = name & ".txt"
                ' Ticks the first operation of the first group so that each import has something
                ' to write.
                form.TreeView1.Nodes(0).Nodes(0).Nodes(0).Checked = True
                form.Import.PerformClick()
            Next
            Assert.Equal({library & "\d.txt", library & "\c.txt", library & "\b.txt"},
                         {slot(Global.My.Resources.LibHisItem1), slot(Global.My.Resources.LibHisItem2), slot(Global.My.Resources.LibHisItem3)})
            ' History item n shows the file in slot n.
            Assert.Equal({"b.txt", "c.txt", "d.txt"}, {form.history3ToolStripMenuItem.Text, form.history2ToolStripMenuItem.Text, form.history1ToolStripMenuItem.Text})
        End Using
    End Sub

    <Fact>
    Public Sub A_history_entry_opens_its_folder_and_shows_its_file()
        Dim library As String = MakeLibrary()
        IniNative.WriteIniValue(Global.My.Resources.LibHisAlone, Global.My.Resources.LibHisItem1, library & "\part.txt", Branding.Defaults.IniFilePath)
        Using form As Form2 = OpenForm2()
            ' The entry selects its folder in the combo and its file in the list, which loads the
            ' tree.
            form.history1ToolStripMenuItem.PerformClick()
            Assert.Equal(library, form.ComboBox1.Text)
            Assert.Equal("part.txt", form.ListBox1.SelectedItem)
            Assert.Equal("part", form.TreeView1.Nodes(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Each_option_box_is_saved_and_used_by_the_import()
        Using form As Form2 = OpenForm2()
            ' The boxes are listed in the same order as the flags compared below.
            Dim boxes As CheckBox() = {form.SetOpViewsToCYV, form.AlsoImportGeo, form.DuplicateToolCheck, form.ImportGroup, form.CalculateSF}
            For Each box As CheckBox In boxes
                For Each other As CheckBox In boxes
                    ' Exactly one box is ticked in each round.
                    other.Checked = other Is box
                Next
                ' LoadImportFlags reads the saved values, so ticking a box must already have
                ' stored it. Each round checks that one flag is set and the others are cleared.
                Dim flags As OperationImporter.ImportFlags = OperationImporter.LoadImportFlags()
                Assert.Equal({box Is form.SetOpViewsToCYV, box Is form.AlsoImportGeo, box Is form.DuplicateToolCheck, box Is form.ImportGroup, box Is form.CalculateSF},
                             {flags.SetViewsToSystemViews, flags.ImportGeometry, flags.DisableDuplicateTools, flags.ImportGroups, flags.CalcFeedsAndSpeed})
            Next
        End Using
        ' A new window loads the saved values; the last round left only CalculateSF ticked.
        Using form As Form2 = OpenForm2()
            Assert.Equal({False, False, False, False, True}, {form.SetOpViewsToCYV.Checked, form.AlsoImportGeo.Checked, form.DuplicateToolCheck.Checked, form.ImportGroup.Checked, form.CalculateSF.Checked})
        End Using
    End Sub
End Class

Public Class MenuTests
    Inherits HostTest

    ''' <summary>
    ''' Points STANDIN_LOG at a log in the test folder, runs the action, and then checks up to 100
    ''' times, 50 ms apart, for the log to exist and end with a line feed. It then returns the log's
    ''' text; if the log never appears, the final read throws.
    ''' </summary>
    Private Function StandInReport(ByVal action As Action) As String
        Dim log As String = Path.Combine(Folder, "standin.log")
        Environment.SetEnvironmentVariable("STANDIN_LOG", log)
        action()
        For i As Integer = 1 To 100
            If File.Exists(log) AndAlso File.ReadAllText(log).EndsWith(vbLf) Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return File.ReadAllText(log)
    End Function

    <Fact>
    Public Sub Open_library_folder_shows_the_working_folder_in_explorer()
        MakeLibrary()
        Using form As Form2 = OpenForm2()
            ' The report names the working folder and then its entries, "empty" and "lib", each
            ' ending with a line feed.
            Assert.Equal("explorer: " & AppPaths.GetWorkingDirectory() & vbLf & "empty" & vbLf & "lib" & vbLf,
                         StandInReport(Sub() form.OpenLibraryFolderToolStripMenuItem.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub Online_help_opens_the_help_address()
        Using form As Form2 = OpenForm2()
            Assert.Equal("browser: www.toolpath-help.example" & vbLf, StandInReport(Sub() form.OnLineHelpToolStripMenuItem.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub About_shows_the_name_and_version_and_OK_closes_it()
        Using form As Form2 = OpenForm2()
            Dim shown As String = Nothing
            ' The about box is modal, so WhileModal's timer reads the label and presses OK;
            ' without OK the click would not return.
            WhileModal(Sub() form.AboutToolStripMenuItem.PerformClick(),
                       Sub(about)
                           shown = CType(about, About).Label1.Text
                           CType(about, About).OK.PerformClick()
                       End Sub)
            ' The label joins AppPaths.AssemblyName, here "App", and the executing assembly's
            ' version with one space.
            Assert.Equal("App " & GetType(Form2).Assembly.GetName().Version.ToString(), shown)
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_Escape_and_the_hidden_button_close_the_window()
        Dim form As Form2 = OpenForm2()
        ' Cancel disposes the window.
        form.Cancel.PerformClick()
        Assert.True(form.IsDisposed)
        form = OpenForm2()
        ' Invokes the protected OnKeyDown with Escape, as if the key had been pressed.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {New KeyEventArgs(Keys.Escape)})
        Assert.True(form.IsDisposed)
        form = OpenForm2()
        ' Button2 is clicked through the protected OnClick because PerformClick does nothing on a
        ' button that cannot be selected.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Button2, {EventArgs.Empty})
        Assert.True(form.IsDisposed)
    End Sub
End Class
