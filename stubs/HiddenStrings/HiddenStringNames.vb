' Stand-in, part of HiddenStrings: the other names under which some files of the program read
' the same hidden strings by id: MSG(id) and GR(id) (ids of the TextDecoder range), and the
' per-table look-ups aswf(id), aswh(id), HelperLanguage.HelperMessage(id)
' and frm_MainPilePy.Messages(id). None of them is declared in the project; their data is absent
' on purpose. Nothing is decoded and no text of the program is held: MSG and GR return what
' TextDecoder.Decode("", id) returns; a per-table look-up returns the table's name and the id
' (e.g. "aswf1"), so distinct tables and ids stay distinct.
Public Module HiddenStringNames

    Public ReadOnly GR As New HiddenStringTable("")

    Public Function MSG(id As Integer) As String
        Return TextDecoder.Decode("", id)
    End Function

    Public Function aswf(id As Integer) As String
        Return "aswf" & id
    End Function

    Public Function aswh(id As Integer) As String
        Return "aswh" & id
    End Function

End Module

Public Class HiddenStringTable
    Private ReadOnly TableName As String

    Public Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Default Public ReadOnly Property Item(id As Integer) As String
        Get
            If TableName = "" Then Return TextDecoder.Decode("", id)
            Return TableName & id
        End Get
    End Property
End Class

Public Class HelperLanguage
    Public Shared Function HelperMessage(id As Integer) As String
        Return "HelperMessage" & id
    End Function
End Class

Public Class frm_MainPilePy
    Public Shared Function Messages(id As Integer) As String
        Return "Messages" & id
    End Function
End Class
