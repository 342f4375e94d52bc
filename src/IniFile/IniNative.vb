' Wraps the ANSI kernel32 private-profile API to read and write INI values, and adds text helpers:
' reading a flag as true from "1" or "TRUE", writing a Boolean as "1"/"0", matching TXT names,
' stripping characters by regex, and length-guarded substring functions. OperationImporter
' combines ReadIniValue with IsTrueValue to build its import flags.
Namespace IniFile
Module IniNative

    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Function ReadIniValue(ByVal MAIN As String, ByVal KEY As String, ByVal DefaultName As String, ByVal FileName As String) As String

        Dim sTmp As String = Nothing
        ' LSet pads the string to 256 spaces, giving the API a buffer to write into; Len(sTmp)
        ' then passes 256 as its size.
        sTmp = LSet(sTmp, 256)
        Call GetPrivateProfileString(MAIN, KEY, DefaultName, sTmp, Len(sTmp), FileName)
        ' The API null-terminates the value inside the padded buffer, so only the text before the
        ' first null is kept; a stored value "abc" comes back as "abc" without the padding.
        ReadIniValue = Left(sTmp, InStr(sTmp, vbNullChar) - 1)

    End Function

    Public Function WriteIniValue(ByVal MAIN As String, ByVal KEY As String, ByVal Content As String, ByVal FileName As String) As Long

        WriteIniValue = WritePrivateProfileString(MAIN, KEY, Content, FileName)

    End Function

    Public Function IsTrueValue(ByVal txt As String) As Boolean

        Dim result As Boolean = False
        Try

            ' Numeric text counts only when it converts to 1, so "1" is true and "2" is false;
            ' CInt rounds, so "0.6" also gives True.
            If IsNumeric(txt) Then
                If CInt(txt) = 1 Then
                    result = True
                End If

            ElseIf String.Compare(txt.ToUpper, "TRUE") = 0 Then
                result = True
            End If

        Catch ex As Exception
            ' A null txt fails on ToUpper and an overflowing number fails in CInt; both end here
            ' as False.
            result = False
        End Try

        Return result

    End Function

    Public Function BoolToText(ByVal sett As Boolean) As String

        Try

            If sett = True Then Return "1"

            Return "0"

        Catch ex As Exception
            Return "0"
        End Try

    End Function

    '匹配兼容的文件後綴
    Public Function MatchesPattern(ByVal fileEXT As String) As Boolean

        Dim matched As Boolean

        ' The Like pattern matches ".TXT" anywhere after upper-casing, so "a.txt" and "a.txt.bak"
        ' both match.
        If fileEXT.ToUpper Like "*.TXT*" Then
            Return True
        Else
            matched = False
        End If

        Return matched

    End Function

    Public Function DigitsOnly(ByVal input As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(input, "\D+", "")
    End Function

    Public Function DigitsAndHyphensOnly(ByVal input As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(input, "[^0-9\-]", "")
    End Function

    Public Function RemoveWhitespace(ByVal input As String) As String
        ' Removes every whitespace character, including tabs and line breaks, not only spaces.
        Return System.Text.RegularExpressions.Regex.Replace(input, "[\s\ ]", "")
    End Function

    '取字符串前n個字符
    Public Function SafeLeft(ByVal str As String, ByVal len As Integer) As String
        ' A string shorter than len gives an empty result rather than the whole string:
        ' SafeLeft("abc", 5) is "".
        If str.Length < len Then
            Return String.Empty
        Else
            Return str.Substring(0, len)
        End If
    End Function

    '截取字符串前n個字符，返回剩餘字符串
    Public Function SafeMid(ByVal str As String, ByVal len As Integer) As String
        If str.Length < len Then
            Return String.Empty
        Else
            ' Returns what follows the first len characters: SafeMid("abcdef", 2) is "cdef".
            Return str.Substring(len)
        End If
    End Function

    '取字符串後 n 個字符
    Public Function SafeRight(ByVal str As String, ByVal len As Integer) As String
        If str.Length < len Then
            Return String.Empty
        Else
            ' Removing the first Length - len characters keeps the last len: for "abcdef" and 2,
            ' four are removed, leaving "ef".
            Return str.Remove(0, str.Length - len)
        End If
    End Function

End Module
End Namespace
