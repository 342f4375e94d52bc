' Supplies Hashtables that map integer codes to display strings. LoadResourceTable parses a string
' resource from the project resources, while the other methods build fixed tables in code. Each
' call creates a new table, so a caller can change its result without affecting later calls. All
' strings come from Strings2.Decoder.Decode.
Namespace LookupTables
Module LookupModule
    Public Class ResourceLookups

        ''' <summary>
        ''' Splits the named resource into lines. For each line that contains a marker, the text
        ''' before the last occurrence of a separator becomes an integer key and the text after it
        ''' becomes the value. An unconvertible key, a line without the separator or a duplicate key
        ''' throws, and the whole call then returns Nothing instead of a partial table.
        ''' </summary>
        Public Function LoadResourceTable(ByRef resourceName As String) As Hashtable
            Try
                Dim lines As String() = Split(My.Resources.ResourceManager.GetString(resourceName), Strings2.Decoder.Decode(1628779456 Xor 1628777432))
                Dim line As String = String.Empty
                Dim sepPos As Integer
                Dim table As New Hashtable
                For i As Integer = 0 To lines.Length - 1
                    line = lines(i)
                    If (InStr(line, Strings2.Decoder.Decode(387652664 Xor 387646488)) > 0) Then
                        ' InStrRev is 1-based, so sepPos - 1 characters precede the separator, and
                        ' Substring(sepPos) starts just after it when the separator is one
                        ' character long. For example, in a five-character line whose separator is
                        ' at position 3, the key is characters 1 and 2 and the value is characters
                        ' 4 and 5. A sepPos of 0 makes Substring throw.
                        sepPos = InStrRev(line, Strings2.Decoder.Decode(1524620550 >> 2 Xor 381153121))
                        table.Add(CInt(line.Substring(0, sepPos - 1)), line.Substring(sepPos))
                    End If
                Next
                Return table
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Only widths 8, 16, 32 and 64 are present, and the Hashtable indexer returns Nothing for
        ''' any other width.
        ''' </summary>
        Public Function GetBitWidthNames() As Hashtable
            Return New Hashtable() From {
            {8, Strings2.Decoder.Decode(1369542902 Xor 1369540816)},
            {16, Strings2.Decoder.Decode(-796434871 Xor -1614533199 Xor 1329818580)},
            {32, Strings2.Decoder.Decode(1050681160 Xor -2087861354 Xor -1121073940)},
            {64, Strings2.Decoder.Decode(-387391924 Xor -387398026)}
            }
        End Function
        ''' <summary>
        ''' Status codes 0 to 4 plus -1 are present, and any other code looks up Nothing.
        ''' </summary>
        Public Function GetStatusCodeNames() As Hashtable
            Return New Hashtable() From {
            {0, Strings2.Decoder.Decode(2078655054 Xor 2078661132)},
            {1, Strings2.Decoder.Decode(198400668 Xor 198394582)},
            {2, Strings2.Decoder.Decode(-611147266 Xor -611141206)},
            {3, Strings2.Decoder.Decode(-1341503141 Xor -1341501177)},
            {4, Strings2.Decoder.Decode(24629394 Xor 24627380)},
            {-1, Strings2.Decoder.Decode(-2078368786 Xor -2078373038)}
            }
        End Function
        ''' <summary>
        ''' Seven phase entries, with keys 0 to 6.
        ''' </summary>
        Public Function GetPhaseNames() As Hashtable
            Return New Hashtable() From {
            {0, Strings2.Decoder.Decode(1221420454 Xor 1221426638)},
            {1, Strings2.Decoder.Decode(-485092496 Xor -485094656)},
            {2, Strings2.Decoder.Decode(-1927099383 Xor -1927097231)},
            {3, Strings2.Decoder.Decode(-485092496 Xor -485094412)},
            {4, Strings2.Decoder.Decode(990524537 Xor 990522601)},
            {5, Strings2.Decoder.Decode(-1290508486 Xor -1290502238)},
            {6, Strings2.Decoder.Decode(-1884136085 Xor -1884142133)}
            }
        End Function
        ''' <summary>
        ''' Keys 0 to 7 get individual strings, while keys 8 to 19 all share one string, giving 20
        ''' entries in total.
        ''' </summary>
        Public Function GetExtendedNames() As Hashtable
            Dim table As New Hashtable
            With table
                .Add(0, Strings2.Decoder.Decode(-1846462469 Xor -1846464687))
                .Add(1, Strings2.Decoder.Decode(1126382062 << 6 Xor -925998286))
                .Add(2, Strings2.Decoder.Decode(116450228 Xor 116456306))
                .Add(3, Strings2.Decoder.Decode(453169636 Xor 453167420))
                .Add(4, Strings2.Decoder.Decode(1384737419 Xor 1384739427))
                .Add(5, Strings2.Decoder.Decode(198400668 Xor 198394466))
                .Add(6, Strings2.Decoder.Decode(365353665 Xor 365347803))
                .Add(7, Strings2.Decoder.Decode(365353665 Xor 365347811))
                For key As Integer = 8 To 19
                    .Add(key, Strings2.Decoder.Decode(-847619094 Xor -847625532))
                Next
            End With
            Return table
        End Function
        ''' <summary>
        ''' Five entries, with keys 0 to 4.
        ''' </summary>
        Public Function GetLevelNames() As Hashtable
            Return New Hashtable() From {
            {0, Strings2.Decoder.Decode(101010747 Xor 101012483)},
            {1, Strings2.Decoder.Decode(1828025996 Xor 604345400 Xor 1223752692)},
            {2, Strings2.Decoder.Decode(1880249774 >> 1 Xor 940127133)},
            {3, Strings2.Decoder.Decode(1126382062 << 6 Xor -925998312)},
            {4, Strings2.Decoder.Decode(-722657872 Xor -722664214)}
            }
        End Function
        ''' <summary>
        ''' The keys are sparse codes 1, 18, 100, 102, 105 and 106, so lookups must use the exact
        ''' code.
        ''' </summary>
        Public Function GetCommandNames() As Hashtable
            Return New Hashtable() From {
            {1, Strings2.Decoder.Decode(-133262353 Xor -133264761)},
            {18, Strings2.Decoder.Decode(1872663488 Xor 1872661168)},
            {100, Strings2.Decoder.Decode(1628779456 Xor 1628777148)},
            {102, Strings2.Decoder.Decode(-1900906091 Xor -1900912427)},
            {105, Strings2.Decoder.Decode(1050681160 Xor -2087861354 Xor -1121073834)},
            {106, Strings2.Decoder.Decode(1433759103 >> 1 Xor 716877613)}
            }
        End Function
        ''' <summary>
        ''' Uses the same codes as GetCommandNames except that 3 replaces 100, and it holds its own
        ''' strings for each code.
        ''' </summary>
        Public Function GetEventNames() As Hashtable
            Return New Hashtable() From {
            {1, Strings2.Decoder.Decode(1001137805 Xor 1001144293)},
            {3, Strings2.Decoder.Decode(-722657872 Xor -722664402)},
            {18, Strings2.Decoder.Decode(-1493618230 Xor 17632423 Xor -1477172195)},
            {102, Strings2.Decoder.Decode(1126382062 << 6 Xor -925998400)},
            {105, Strings2.Decoder.Decode(-1239577575 Xor -1239575151)},
            {106, Strings2.Decoder.Decode(-1235339638 Xor -1235341544)}
            }
        End Function

    End Class
End Module

End Namespace
