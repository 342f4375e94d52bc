' Reads import options from the INI file into an ImportFlags value and uses them to import
' operations from an external Mastercam file through the Mastercam API. The flags from
' LoadImportFlags are passed to ImportOperations together with a "path|id" or "path|id-id-..."
' string. ImportOperations checks the string and the file, shows a message box and returns False
' on each rejection, then makes one ImportOperation call per id. When several ids are given, later
' calls always turn off group import.
Imports System.Windows.Forms
Imports AppInfo
Imports Branding
Imports IniFile

Namespace OperationImport
Module OperationImporter

    ''' <summary>
    ''' Each field maps to one ImportOptions property in ImportOperations; the default value has
    ''' every field False.
    ''' </summary>
    Public Structure ImportFlags
        Dim SetViewsToSystemViews As Boolean
        Dim ImportGeometry As Boolean
        Dim ImportGroups As Boolean
        Dim DisableDuplicateTools As Boolean
        '增加是否計算轉速及進給的選項
        Dim CalcFeedsAndSpeed As Boolean
    End Structure

    '建立選項
    Public Function LoadImportFlags() As ImportFlags
        Dim result As ImportFlags
        Dim ConfigVar As New ImportFlags
        Try
            ' Each key is read from the literal "ImportOptions" section with an empty default, so
            ' a missing key or file gives "", which IsTrueValue turns into False.
            Dim CalcCuttingNeedImportGeo As Boolean = IsTrueValue(ReadIniValue("ImportOptions", "CalcCuttingNeedImportGeo", "", Defaults.IniFilePath))
            Dim ImportOpGeometry As Boolean = IsTrueValue(ReadIniValue("ImportOptions", "ImportOpGeometry", "", Defaults.IniFilePath))
            Dim ImportOperationGroups As Boolean = IsTrueValue(ReadIniValue("ImportOptions", "ImportOperationGroups", "", Defaults.IniFilePath))
            Dim DisableDuplicateTool As Boolean = IsTrueValue(ReadIniValue("ImportOptions", "DisableDuplicateTool", "", Defaults.IniFilePath))
            ' UseImportedViews ends up as SetOpViewsToCurrentSystemViews in the import options.
            Dim UseImportedViews As Boolean = IsTrueValue(ReadIniValue("ImportOptions", "UseImportedViews", "", Defaults.IniFilePath))

            ConfigVar.CalcFeedsAndSpeed = CalcCuttingNeedImportGeo
            ConfigVar.DisableDuplicateTools = DisableDuplicateTool
            ConfigVar.ImportGroups = ImportOperationGroups
            ConfigVar.ImportGeometry = ImportOpGeometry
            ConfigVar.SetViewsToSystemViews = UseImportedViews
            result = ConfigVar
        Catch ex As Exception
            ' All reads happen before any field is assigned, so an exception during them returns
            ' flags that are all False.
            result = ConfigVar
        End Try

        Return result

    End Function

    '導入刀路
    Public Function ImportOperations(fileAndIds As String, flags As ImportFlags) As Boolean

        ' fileAndIds is "path|id" or "path|id-id-...". False is returned after a message for empty
        ' input, a wrong separator count, a missing file, or an unreadable file.
        Dim FilePath As String = String.Empty
        Dim ID As String = String.Empty
        Dim idParts() As String = Nothing
        Dim partCount As Integer = 0 ' 再次導入段數

        Try

            ' Null and empty input are both rejected here before any parsing.
            If String.IsNullOrEmpty(fileAndIds) Then
                MessageBox.Show("未輸入檔案名稱及ID編號", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            '檔案名稱
            If InStr(fileAndIds, "|") > 0 Then

                ' Exactly two parts are required: "C:\a.mcam|1|2" is rejected, while "C:\a.mcam|"
                ' passes with an empty ID.
                Dim parts As String() = Split(fileAndIds, "|")   '僅為路徑與名稱，則檢查檔案是否存在

                If parts.Length <> 2 Then
                    MessageBox.Show("導入參數設置錯誤, 源數據應為如: C:\XXX\1.mcam|1", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                FilePath = parts(0)
                ID = parts(1)

                If Not System.IO.File.Exists(FilePath) Then
                    MessageBox.Show("检测不到此NC文件-", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                Else
                    Try
                        Dim myGRPdat As Mastercam.Support.Types.ExternalGroupsFileData() = {}
                        Dim myOPSdat As Mastercam.Support.Types.ExternalOpsFileData() = {}

                        ' A False result from this check, or an exception thrown here, stops the
                        ' import.
                        If Not Mastercam.Support.SearchManager.GetOpGroupDataInExternalFile(FilePath, myGRPdat, myOPSdat) Then
                            MessageBox.Show("NC打開失敗, 請修改NC文件", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Catch ex As Exception
                        MessageBox.Show("NC打開失敗, 請修改NC文件", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try

                    '將導入ID取段數，例如1-9取檔案中的1號及9號刀路，逐個導入，第2段起不導入刀路組（合併一起導入的結果），否則每次都要確認
                    If InStr(ID, "-") > 0 Then
                        ' For "3-7-12" partCount becomes 3; an ID with no hyphen leaves partCount
                        ' at 0, and "3-" splits into "3" and "", giving 2.
                        idParts = Split(ID, "-")
                        partCount = idParts.Length
                    End If


                End If
            Else
                MessageBox.Show("導入參數設置錯誤, 源數據應為如: C:\XXX\1.mcam|1", AppPaths.AssemblyName + " 提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If


            Dim useSystemViews As Boolean = flags.SetViewsToSystemViews
            Dim importGeometry As Boolean = flags.ImportGeometry
            Dim disableDuplicates As Boolean = flags.DisableDuplicateTools
            Dim importGroups As Boolean = flags.ImportGroups
            ' A split on "-" yields at least two parts, so partCount is either 0 (one import of
            ' the whole ID) or 2 or more (one import per part), and the two branches below never
            ' both run.
            Dim calcFeeds As Boolean = flags.CalcFeedsAndSpeed

            '若無 - 號
            If partCount = 0 Then Mastercam.Operations.OperationsManager.ImportOperation(
                          New Mastercam.Operations.OperationsManager.ImportOptions With {.FilePath = FilePath,
                                                                                         .OperationID = ID,
                                                                                         .CalcFeedsAndSpeed = calcFeeds,
                                                                                         .DisableDuplicateToolCheck = disableDuplicates,
                                                                                         .ImportOperationGeometry = importGeometry,
                                                                                         .ImportOperationGroups = importGroups,
                                                                                         .SetOpViewsToCurrentSystemViews = useSystemViews})

            '若有 - 號則逐段導入
            If partCount > 1 Then

                '第一段（該輪後，會增加新的刀具）
                Mastercam.Operations.OperationsManager.ImportOperation(
                          New Mastercam.Operations.OperationsManager.ImportOptions With {.FilePath = FilePath,
                                                                                         .OperationID = idParts(0),
                                                                                         .CalcFeedsAndSpeed = calcFeeds,
                                                                                         .DisableDuplicateToolCheck = disableDuplicates,
                                                                                         .ImportOperationGeometry = importGeometry,
                                                                                         .ImportOperationGroups = importGroups,
                                                                                         .SetOpViewsToCurrentSystemViews = useSystemViews})

                '後面段
                For i As Integer = 1 To partCount - 1
                    ' Only the first segment may import groups.
                    Mastercam.Operations.OperationsManager.ImportOperation(
                              New Mastercam.Operations.OperationsManager.ImportOptions With {.FilePath = FilePath,
                                                                                             .OperationID = idParts(i),
                                                                                             .CalcFeedsAndSpeed = calcFeeds,
                                                                                             .DisableDuplicateToolCheck = disableDuplicates,
                                                                                             .ImportOperationGeometry = importGeometry,
                                                                                             .ImportOperationGroups = False,
                                                                                             .SetOpViewsToCurrentSystemViews = useSystemViews})

                Next

            End If

            ' True means every ImportOperation call finished without an exception.
            Return True

        Catch ex As Exception
            ' Any exception, including one from a later ImportOperation in a multi-id run, returns
            ' False with no message, after earlier calls have already been made.
            Return False
        End Try

    End Function

End Module
End Namespace
