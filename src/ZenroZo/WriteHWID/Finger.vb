' Builds a hardware fingerprint by running two shell commands and taking the longest piece of each
' output. Those pieces are MD5-hashed together with fixed separators. HWValue caches the hash in
' the public fingerPrint field, so the commands run only on the first call unless a caller clears
' the field. The result is returned in upper case.
Namespace ZenroZo.WriteHWID
    Public Class Finger

        Public fingerPrint As String
        Public Sub New()
            fingerPrint = String.Empty
        End Sub
        ''' <summary>
        ''' If a caller has already set fingerPrint to a non-empty value, the commands are skipped
        ''' and that value is returned in upper case.
        ''' </summary>
        Public Function HWValue() As String
            If String.IsNullOrEmpty(Me.fingerPrint) Then
                Me.fingerPrint = GetMd5Hash(Strings2.Decoder.Decode(-1846462469 Xor -1846467787) & CpuNama() & Strings2.Decoder.Decode(-1775485699 Xor -1775491035) & GetHardDriveSerial())
            End If
            Return Me.fingerPrint.ToUpper()
        End Function
        ''' <summary>
        ''' The input is encoded as ASCII, so any non-ASCII characters in the command output become
        ''' question marks before hashing.
        ''' </summary>
        Private Function GetMd5Hash(input As String) As String
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim inputBytes As Byte() = New System.Text.ASCIIEncoding().GetBytes(input)
            Dim hash As Byte() = md5.ComputeHash(inputBytes)
            Return ToHexString(hash)
        End Function
        ''' <summary>
        ''' Emits two characters per byte and adds a separator string after every second byte except
        ''' the last. For a 16-byte MD5 hash, that gives 32 characters and 7 separators.
        ''' </summary>
        Private Function ToHexString(bytes As Byte()) As String
            Dim result As String = String.Empty
            Dim lowNibble As Integer
            Dim highNibble As Integer
            For i As Integer = 0 To bytes.Length - 1
                ' Loop through each byte of the hashed data 
                ' and format each one as a hexadecimal string.
                lowNibble = bytes(i) And &HF
                If highNibble > 9 Then
                    result &= Chr(lowNibble - 10 + 65)
                Else
                    result &= highNibble.ToString()
                End If
                If lowNibble > 9 Then
                    result &= Chr(lowNibble - 10 + 65)
                Else
                    result &= lowNibble.ToString()
                End If
                If i + 1 <> bytes.Length AndAlso (i + 1) Mod 2 = 0 Then result &= Strings2.Decoder.Decode(1125553366 Xor 195642508 Xor 1220533622)
            Next
            Return result
        End Function
        ''' <summary>
        ''' Starts the program named by an environment variable with a formatted argument string,
        ''' hides its window and reads all of its standard output. If the process cannot start, the
        ''' exception text is returned instead, and ExtractValue then parses that text.
        ''' </summary>
        Private Function RunCommand(ByVal command As String) As String

            Dim proges As String = ""
            Dim p As Process = New Process()
            With p.StartInfo
                .CreateNoWindow = True
                .FileName = .EnvironmentVariables(Strings2.Decoder.Decode(1578627856 Xor 1578625012))
                .RedirectStandardOutput = True
                .UseShellExecute = False
                .Arguments = String.Format(Strings2.Decoder.Decode(685433237 << 2 Xor -1553231198), command)
                .WorkingDirectory = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            End With
            Try
                p.Start()
                ' ReadToEnd blocks until the child process closes its output stream.
                proges = p.StandardOutput.ReadToEnd
            Catch ex As System.ComponentModel.Win32Exception
                proges = ex.ToString
            End Try
            p = Nothing
            Return proges
        End Function


        ''' <summary>
        ''' Uses the output only if it contains a marker string. The output is then split on a
        ''' separator and the longest piece is kept, with the first piece winning ties because the
        ''' comparison is strict. Empty or unmarked output yields an empty string, which is still
        ''' included in the hash.
        ''' </summary>
        Private Function ExtractValue(ByVal rsp As String) As String
            Dim Re As String = ""

            If (rsp.Length > 0) AndAlso (InStr(rsp, Strings2.Decoder.Decode(1578627856 Xor 1578624534)) > 0) Then
                Dim items() As String = Split(rsp, Strings2.Decoder.Decode(283831222 Xor 283836080))
                For i As Integer = 0 To items.Length - 1
                    'find a string longer then the the current longer one
                    If (Re.Length < items(i).Length) Then Re = items(i)
                Next
            End If
            If (Re.Length > 0) Then Re = CleanValue(Re)
            Return Re
        End Function

        ''' <summary>
        ''' Deletes every match of the pattern from the chosen piece and makes no other change to
        ''' it.
        ''' </summary>
        Private Function CleanValue(input As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(input, Strings2.Decoder.Decode(1411028353 Xor 915366579 Xor 1653991188), "")
        End Function

        ''' <summary>
        ''' This part comes before the GetHardDriveSerial part in the hashed string, so changing
        ''' that order would change every fingerprint.
        ''' </summary>
        Private Function CpuNama() As String
            'run the command and reterive the info
            Return ExtractValue(RunCommand(Strings2.Decoder.Decode(-1058097488 Xor -1058102340)))

        End Function

        Private Function GetHardDriveSerial() As String
            'run the command and reterive the info
            Return ExtractValue(RunCommand(Strings2.Decoder.Decode(1994965209 Xor 1994970599)))
        End Function
    End Class
End Namespace
