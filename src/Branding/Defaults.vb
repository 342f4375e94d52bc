' Holds module-level configuration values: a version-gated enable flag, several section and key
' strings, and the path of the file OperationImporter reads its import options from.
Imports AppInfo

Namespace Branding
Module Defaults

    Public DefaultEnabled As Boolean = AppPaths.IsVersionAtLeast(20)
    Public SettingsSection As String = "導入設置 (刀路)"
    Public OperationIdKey As String = "导入对象"
    Public FilePathKey As String = "刀路號"
    Public GroupsKey As String = "计算速度进给"
    ''' <summary>
    ''' The options file sits under the configuration root and is named after the assembly; it is
    ''' read through the INI API despite its extension.
    ''' </summary>
    Public IniFilePath As String = AppPaths.ConfigRootPath & "\" & AppPaths.AssemblyName & ".htm"
    Public TrueValue As String = "不导入刀路组"
    Public FalseValue As String = "允许重复刀具"
    Public EmptyValue As String = "允许同样的名称"
    Public GeometryKey As String = "不导入几何"

End Module
End Namespace
