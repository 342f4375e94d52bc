' Stand-in for the hidden-string decoder, which is not part of this project. It decodes nothing:
' each call gives back the index as decimal text.
Namespace Strings2
Module Decoder

    Public Function Decode(ByVal index As Integer) As String
        Return index.ToString()
    End Function

    Public Function G3psEOtHwJ(ByVal index As Integer) As String
        Return index.ToString()
    End Function

End Module
End Namespace
