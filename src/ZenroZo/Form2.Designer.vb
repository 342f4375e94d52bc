Namespace ZenroZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ImportGroup = New System.Windows.Forms.CheckBox()
        Me.DuplicateToolCheck = New System.Windows.Forms.CheckBox()
        Me.AlsoImportGeo = New System.Windows.Forms.CheckBox()
        Me.SetOpViewsToCYV = New System.Windows.Forms.CheckBox()
        Me.CalculateSF = New System.Windows.Forms.CheckBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Import = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshFloderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLibraryFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RsetLibraryFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserSpcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.history3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.history2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.history1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnLineHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.ImportGroup)
        Me.GroupBox2.Controls.Add(Me.DuplicateToolCheck)
        Me.GroupBox2.Controls.Add(Me.AlsoImportGeo)
        Me.GroupBox2.Controls.Add(Me.SetOpViewsToCYV)
        Me.GroupBox2.Controls.Add(Me.CalculateSF)
        Me.GroupBox2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(13, 351)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(159, 145)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Option:"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(133, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(20, 26)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'ImportGroup
        '
        Me.ImportGroup.AutoSize = True
        Me.ImportGroup.Location = New System.Drawing.Point(15, 90)
        Me.ImportGroup.Name = "ImportGroup"
        Me.ImportGroup.Size = New System.Drawing.Size(111, 21)
        Me.ImportGroup.TabIndex = 0
        Me.ImportGroup.Text = "ImportGroup"
        Me.ImportGroup.UseVisualStyleBackColor = True
        '
        'DuplicateToolCheck
        '
        Me.DuplicateToolCheck.AutoSize = True
        Me.DuplicateToolCheck.Location = New System.Drawing.Point(15, 44)
        Me.DuplicateToolCheck.Name = "DuplicateToolCheck"
        Me.DuplicateToolCheck.Size = New System.Drawing.Size(99, 21)
        Me.DuplicateToolCheck.TabIndex = 0
        Me.DuplicateToolCheck.Text = "Duplicate Tool"
        Me.DuplicateToolCheck.UseVisualStyleBackColor = True
        '
        'AlsoImportGeo
        '
        Me.AlsoImportGeo.AutoSize = True
        Me.AlsoImportGeo.Location = New System.Drawing.Point(15, 67)
        Me.AlsoImportGeo.Name = "AlsoImportGeo"
        Me.AlsoImportGeo.Size = New System.Drawing.Size(99, 21)
        Me.AlsoImportGeo.TabIndex = 0
        Me.AlsoImportGeo.Text = "Also import 3D model"
        Me.AlsoImportGeo.UseVisualStyleBackColor = True
        '
        'SetOpViewsToCYV
        '
        Me.SetOpViewsToCYV.AutoSize = True
        Me.SetOpViewsToCYV.Location = New System.Drawing.Point(15, 21)
        Me.SetOpViewsToCYV.Name = "SetOpViewsToCYV"
        Me.SetOpViewsToCYV.Size = New System.Drawing.Size(111, 21)
        Me.SetOpViewsToCYV.TabIndex = 0
        Me.SetOpViewsToCYV.Text = "Set op views to CV"
        Me.SetOpViewsToCYV.UseVisualStyleBackColor = True
        '
        'CalculateSF
        '
        Me.CalculateSF.AutoSize = True
        Me.CalculateSF.Location = New System.Drawing.Point(15, 113)
        Me.CalculateSF.Name = "CalculateSF"
        Me.CalculateSF.Size = New System.Drawing.Size(111, 21)
        Me.CalculateSF.TabIndex = 0
        Me.CalculateSF.Text = "CalculateSF"
        Me.CalculateSF.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeView1.Location = New System.Drawing.Point(184, 104)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(288, 359)
        Me.TreeView1.TabIndex = 16
        '
        'Import
        '
        Me.Import.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Import.Location = New System.Drawing.Point(184, 469)
        Me.Import.Name = "Import"
        Me.Import.Size = New System.Drawing.Size(288, 29)
        Me.Import.TabIndex = 12
        Me.Import.Text = "Import selected"
        Me.Import.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(422, 469)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(50, 29)
        Me.Cancel.TabIndex = 13
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 17
        Me.ListBox1.Location = New System.Drawing.Point(13, 103)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(159, 242)
        Me.ListBox1.TabIndex = 15
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(13, 33)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(459, 60)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Path:"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(44, 22)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(401, 25)
        Me.ComboBox1.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(11, 22)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 25)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HistoryToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 25)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshFloderToolStripMenuItem, Me.SaveFileSToolStripMenuItem, Me.OpenLibraryFolderToolStripMenuItem, Me.RsetLibraryFolderToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(58, 21)
        Me.FileToolStripMenuItem.Text = "文件"
        '
        'RefreshFloderToolStripMenuItem
        '
        Me.RefreshFloderToolStripMenuItem.Name = "RefreshFloderToolStripMenuItem"
        Me.RefreshFloderToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.RefreshFloderToolStripMenuItem.Text = "Refresh folder"
        '
        'SaveFileSToolStripMenuItem
        '
        Me.SaveFileSToolStripMenuItem.Name = "SaveFileSToolStripMenuItem"
        Me.SaveFileSToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.SaveFileSToolStripMenuItem.Text = "Save file(s) as:"
        '
        'OpenLibraryFolderToolStripMenuItem
        '
        Me.OpenLibraryFolderToolStripMenuItem.Name = "OpenLibraryFolderToolStripMenuItem"
        Me.OpenLibraryFolderToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.OpenLibraryFolderToolStripMenuItem.Text = "Open Library Folder..."
        '
        'RsetLibraryFolderToolStripMenuItem
        '
        Me.RsetLibraryFolderToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserSpcToolStripMenuItem, Me.RestoreToolStripMenuItem})
        Me.RsetLibraryFolderToolStripMenuItem.Name = "RsetLibraryFolderToolStripMenuItem"
        Me.RsetLibraryFolderToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.RsetLibraryFolderToolStripMenuItem.Text = "Reset library folder"
        '
        'UserSpcToolStripMenuItem
        '
        Me.UserSpcToolStripMenuItem.Name = "UserSpcToolStripMenuItem"
        Me.UserSpcToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.UserSpcToolStripMenuItem.Text = "User specified default..."
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.RestoreToolStripMenuItem.Text = "Restore factory default"
        '
        'HistoryToolStripMenuItem
        '
        Me.HistoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.history3ToolStripMenuItem, Me.history2ToolStripMenuItem, Me.history1ToolStripMenuItem})
        Me.HistoryToolStripMenuItem.Name = "HistoryToolStripMenuItem"
        Me.HistoryToolStripMenuItem.Size = New System.Drawing.Size(58, 21)
        Me.HistoryToolStripMenuItem.Text = "历史"
        '
        'history3ToolStripMenuItem
        '
        Me.history3ToolStripMenuItem.Name = "history3ToolStripMenuItem"
        Me.history3ToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.history3ToolStripMenuItem.Text = "history3"
        Me.history3ToolStripMenuItem.Visible = False
        '
        'history2ToolStripMenuItem
        '
        Me.history2ToolStripMenuItem.Name = "history2ToolStripMenuItem"
        Me.history2ToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.history2ToolStripMenuItem.Text = "history2"
        Me.history2ToolStripMenuItem.Visible = False
        '
        'history1ToolStripMenuItem
        '
        Me.history1ToolStripMenuItem.Name = "history1ToolStripMenuItem"
        Me.history1ToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.history1ToolStripMenuItem.Text = "history1"
        Me.history1ToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnLineHelpToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(61, 21)
        Me.HelpToolStripMenuItem.Text = "帮助(&H)"
        '
        'OnLineHelpToolStripMenuItem
        '
        Me.OnLineHelpToolStripMenuItem.Name = "OnLineHelpToolStripMenuItem"
        Me.OnLineHelpToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.OnLineHelpToolStripMenuItem.Text = "在线帮助"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.AboutToolStripMenuItem.Text = "关于"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(484, 511)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Import)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form2"
        Me.Text = "Import Toolpath Settings to Master Library"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ImportGroup As System.Windows.Forms.CheckBox
    Friend WithEvents DuplicateToolCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AlsoImportGeo As System.Windows.Forms.CheckBox
    Friend WithEvents SetOpViewsToCYV As System.Windows.Forms.CheckBox
    Friend WithEvents CalculateSF As System.Windows.Forms.CheckBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Import As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshFloderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnLineHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLibraryFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RsetLibraryFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents history3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents history2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents history1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserSpcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
End Namespace
