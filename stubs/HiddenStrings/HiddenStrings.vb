' Stand-in for the program's hidden strings: TextDecoder.Decode(key, id), Decode2, GetStrVal(id),
' and the other names StringResources, HelixPile.StringResources and StringConstants, which reach
' this same class.
' The program reads its strings by id from data that is not in this project. That data is absent
' on purpose and is not recovered here: this class decodes nothing and holds no text of the
' program. It returns a plain token made from the id, "S" and the id, so distinct ids give
' distinct strings and a name written when saving is the one read when loading. Where a call
' passes a non-empty key, a hash of the key is added ("S<id>-<hex>"), so two keys that share an
' id stay distinct. The key is not shown and not used to decode anything.
' Known effect: where the program hands such a string to something that needs a real name (a
' culture name, a file), that call fails or finds nothing.
Public Class TextDecoder

    Public Shared Function Decode(key As String, id As Integer) As String
        If String.IsNullOrEmpty(key) Then Return "S" & id
        Dim h As Long = 0
        For Each c As Char In key
            h = (h * 31 + AscW(c)) Mod 2147483647
        Next
        Return "S" & id & "-" & Hex(h)
    End Function

    Public Shared Function Decode2(key As String, id As Integer) As String
        Return Decode(key, id)
    End Function

    Public Shared Function GetStrVal(id As Integer) As String
        Return Decode("", id)
    End Function

End Class

Public Class StringResources
    Inherits TextDecoder
End Class

Public Class StringConstants
    Inherits TextDecoder
End Class
