' Holds process-wide path and version values that are filled once when the module initialises,
' plus the helpers that compute them. Field initialisers run in declaration order, so
' RegistryInstallPath is read from the registry before ConfigRootPath appends a suffix to it.
' MastercamVersionName comes from the running process's major file version. GetWorkingDirectory
' builds on ConfigRootPath and may switch to a directory named in the INI file at
' Branding.Defaults.IniFilePath. Registry, version and I/O failures are turned into fallback
' values instead of being thrown.
Imports System.Reflection
Imports System.IO
Imports System.Text


Namespace AppInfo
Module AppPaths
    Public ProductName As String = Strings2.Decoder.Decode(190904709 Xor 190901495)
    Public MastercamVersionName As String = GetMastercamVersionName()
    Public AssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    Public AssemblyDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Public RegistryInstallPath As String = GetInstallDirectory()
    ''' <summary>
    ''' If the registry lookup failed, RegistryInstallPath is String.Empty, so this becomes only the
    ''' suffix, which is a relative path.
    ''' </summary>
    Public ConfigRootPath As String = (RegistryInstallPath & Strings2.Decoder.Decode(283831222 Xor 283835964))
    Public LocalAppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Public UnicodeEncoding As Encoding = System.Text.Encoding.Unicode
    ''' <summary>
    ''' Starts from ConfigRootPath plus a fixed subfolder and creates that folder if it is missing.
    ''' The INI value replaces it only when that value names an existing directory and does not
    ''' match the fixed keyword compared below.
    ''' </summary>
    Public Function GetWorkingDirectory() As String
        Dim workingDir As String = ConfigRootPath & Strings2.Decoder.Decode(1659252035 Xor 1659255015)
        Dim iniValue As String = IniFile.IniNative.ReadIniValue(Strings2.Decoder.Decode(348065100 Xor 348062104), Strings2.Decoder.Decode(-2009734313 Xor -2009731385), "", Branding.Defaults.IniFilePath)
        Try
            If Not System.IO.Directory.Exists(workingDir) Then System.IO.Directory.CreateDirectory(workingDir)
            ' The INI value is lowered before the comparison, so the keyword match ignores case,
            ' and a match keeps the default folder.
            If (String.Compare(iniValue.ToLower(), Strings2.Decoder.Decode(1474833322 Xor 1474838034)) = 0) Then Return workingDir
            If System.IO.Directory.Exists(iniValue) Then workingDir = iniValue
            Return workingDir
        Catch ex As Exception
            Return workingDir
        End Try
    End Function
    ''' <summary>
    ''' Reads a value under HKEY_LOCAL_MACHINE and falls back to the shared public Documents folder
    ''' when the stored path does not exist. A missing key or value yields Nothing, the chained call
    ''' then throws, and the result is String.Empty.
    ''' </summary>
    Public Function GetInstallDirectory() As String
        Dim keyPath As String = Strings2.Decoder.Decode(-1826316482 Xor -1843167135 Xor 17238663)
        Try
            Dim installDir As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyPath).GetValue(Strings2.Decoder.Decode(1489409682 Xor 1489404148)).ToString
            If System.IO.Directory.Exists(installDir) = False Then installDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
            Return installDir
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the major part of the host executable's file version, meaning the program that
    ''' loaded this assembly and not this assembly itself.
    ''' </summary>
    Public Function GetMajorVersion() As Integer
        Return Process.GetCurrentProcess().MainModule.FileVersionInfo.FileMajorPart
    End Function
    ''' <summary>
    ''' Maps the host's major version to a display name through a fixed table for majors 16 to 27.
    ''' For example, a major of 20 returns the entry added for key 20. Any other major, or a failure
    ''' while reading the version, keeps the default string.
    ''' </summary>
    Public Function GetMastercamVersionName() As String
        Dim versionName As String = Strings2.Decoder.Decode(937026422 Xor 937031164)
        Try
            Dim versions As New Hashtable()
            versions.Add(16, Strings2.Decoder.Decode(-153605613 Xor -153600881))
            versions.Add(17, Strings2.Decoder.Decode(-1341503141 Xor -1341497345))
            versions.Add(18, Strings2.Decoder.Decode(-1609494785 Xor -1609492397))
            versions.Add(19, Strings2.Decoder.Decode(-873882846 Xor -873886314))
            versions.Add(20, Strings2.Decoder.Decode(1907212134 Xor 1907206566))
            versions.Add(21, Strings2.Decoder.Decode(-87490188 Xor -87484488))
            versions.Add(22, Strings2.Decoder.Decode(-896027028 Xor -896032588))
            versions.Add(23, Strings2.Decoder.Decode(24629394 Xor 24626806))
            versions.Add(24, Strings2.Decoder.Decode(453169636 Xor 453166868))
            versions.Add(25, Strings2.Decoder.Decode(349142668 Xor 349137008))
            versions.Add(26, Strings2.Decoder.Decode(-83222341 Xor -83216461))
            versions.Add(27, Strings2.Decoder.Decode(-153605613 Xor -153600761))
            Dim major As Integer = GetMajorVersion()
            If (versions.ContainsKey(major)) Then versionName = versions(major).ToString
        Catch ex As Exception
        End Try
        Return versionName
    End Function
    ''' <summary>
    ''' Compares against the host's major version, and with the default of 0 every version passes.
    ''' </summary>
    Public Function IsVersionAtLeast(Optional ByVal minVersion As Integer = 0) As Boolean
        If (GetMajorVersion() >= minVersion) Then Return True Else Return False
    End Function

End Module
End Namespace
