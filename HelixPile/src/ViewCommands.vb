''' <summary>
''' Integer codes for view commands, grouped by range: Reset is 0, file actions 101–107, item edits
''' 1000–1003, navigation 2001–2002 and Cancel 99001; Select needs brackets as a reserved word.
''' </summary>
Friend Class ViewCommands
    Public Const Reset As Integer = 0
    Public Const Open As Integer = 101
    Public Const Save As Integer = 102
    Public Const Close As Integer = 103
    Public Const Print As Integer = 104
    Public Const Export As Integer = 105
    Public Const Import As Integer = 106
    Public Const Refresh As Integer = 107
    Public Const Cancel As Integer = 99001
    Public Const [Select] As Integer = 1000
    Public Const Insert As Integer = 1001
    Public Const Delete As Integer = 1002
    Public Const Rename As Integer = 1003
    Public Const Zoom As Integer = 2001
    Public Const Pan As Integer = 2002
End Class
