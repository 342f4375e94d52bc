Imports AppInfo
Imports IniFile

Namespace Importing
Module FileScanner

    ''' <summary>
    ''' The folders that the last FindFolders found.
    ''' </summary>
    Public DicList As New List(Of String)

    Public Class LibraryFolderScan
        ''' <summary>
        ''' Lists the library's own folders, the sub-folders of the working directory, into DicList.
        ''' True when there is at least one.
        ''' </summary>
        Public Function FindFolders() As Boolean
            DicList = New List(Of String)(IO.Directory.GetDirectories(AppPaths.GetWorkingDirectory()))
            Return DicList.Count > 0
        End Function
    End Class

    ''' <summary>
    ''' The full paths of the part files in a folder, as IniNative.MatchesPattern tells them.
    ''' </summary>
    Public Function GetMcFiles(ByVal folder As String) As List(Of String)
        Return IO.Directory.GetFiles(folder).Where(Function(f) IniNative.MatchesPattern(IO.Path.GetFileName(f))).ToList()
    End Function

    Public Function FolderHasMcFile(ByVal folder As String) As Boolean
        Return GetMcFiles(folder).Count > 0
    End Function

End Module
End Namespace
