''' <summary>
''' Checks the parts of the importer that have no window: OperationImporter.ImportOperations on a
''' "path|id" request, IniNative's reads, writes and its rule for true, and the op code and tool
''' type lookup tables. Each test runs in HostTest's fresh folder with a new current part. Refusals
''' are read as message box texts through BoxTexts, and each refused call returns False and leaves
''' the current part uncreated.
''' </summary>
Public Class ImporterTests
    Inherits HostTest

    <Fact>
    Public Sub A_single_id_is_imported_with_the_options_as_saved()
        Dim part As String = Path.GetFullPath(Path.Combine(MakeLibrary(), "part.txt"))
        Dim flags As New OperationImporter.ImportFlags With {.DisableDuplicateTools = True, .ImportGroups = True}
        Assert.True(OperationImporter.ImportOperations(part & "|7", flags))
        Assert.Equal({"group 2 1 Rough", "op 7 2 3 3 6 0 Holes",
                      "options 7 CalcFeedsAndSpeed=False DisableDuplicateToolCheck=True ImportOperationGeometry=False ImportOperationGroups=True SetOpViewsToCurrentSystemViews=False"}, CurrentPartLines())
    End Sub

    <Fact>
    Public Sub Bad_input_a_missing_file_and_an_unreadable_file_are_refused()
        Dim broken As String = Path.Combine(Folder, "broken.txt")
        File.WriteAllText(broken, "op x 2 1 1 10 0 Bad")
        For Each request In {({"", "未輸入檔案名稱及ID編號"}), ({"a|1|2", "導入參數設置錯誤, 源數據應為如: C:\XXX\1.mcam|1"}), ({"a", "導入參數設置錯誤, 源數據應為如: C:\XXX\1.mcam|1"}),
                             ({Path.Combine(Folder, "gone.txt") & "|1", "检测不到此NC文件-"}), ({broken & "|1", "NC打開失敗, 請修改NC文件"})}
            Dim result As Boolean = True
            Assert.Equal({request(1)}, BoxTexts(Sub() result = OperationImporter.ImportOperations(request(0), New OperationImporter.ImportFlags())))
            Assert.False(result)
        Next
        Assert.False(File.Exists(CurrentPart))
    End Sub
End Class

Public Class IniTests
    Inherits HostTest

    <Fact>
    Public Sub Values_are_written_and_read_back_and_a_missing_one_gives_the_default()
        Dim file As String = AppPaths.ConfigRootPath & "\test.ini"
        Assert.Equal("none", IniNative.ReadIniValue("Section", "Key", "none", file))
        Assert.NotEqual(0L, IniNative.WriteIniValue("Section", "Key", "value", file))
        Assert.Equal("value", IniNative.ReadIniValue("Section", "Key", "none", file))
        Assert.Equal("none", IniNative.ReadIniValue("Section", "Other", "none", file))
        Assert.Equal(0L, IniNative.WriteIniValue("Section", "Key", "value", "missing\test.ini"))
    End Sub

    <Fact>
    Public Sub Only_one_and_true_are_true()
        Assert.Equal({True, True, False, True, False, False},
                     {"1", "1.2", "2", "true", "yes", Nothing}.Select(Function(text) IniNative.IsTrueValue(text)))
    End Sub
End Class

Public Class LookupTests
    Inherits HostTest

    <Fact>
    Public Sub The_operation_code_and_tool_type_tables_load_with_the_host_keys()
        Dim lookups As New LookupTables.LookupModule.ResourceLookups()
        Assert.Equal({1, 2, 3}, lookups.LoadResourceTable("OpCode").Keys.Cast(Of Integer)().OrderBy(Function(k) k))
        Dim toolTypes As Hashtable = lookups.LoadResourceTable("ToolType")
        Assert.Equal({1, 2, 3}, toolTypes.Keys.Cast(Of Integer)().OrderBy(Function(k) k))
        Assert.True(toolTypes.ContainsKey(CInt(Mastercam.Database.Types.ToolType.Drill)))
    End Sub
End Class
