' Element names of the pile resistance factors' XML; each value is its name.
Public Class XML_KEYS
    Public Const COUNT As String = "COUNT"
    Public Const FACTOR As String = "FACTOR"
    Public Const NAME As String = "NAME"
    Public Const NODE_NUMBER As String = "NODE_NUMBER"
    Public Const RESISTANCE As String = "RESISTANCE"
    Public Const ROW As String = "ROW"
    Public Const SIDE As String = "SIDE"
    Public Const TIP As String = "TIP"
    Public Const UP As String = "UP"
    Public Const UPGROUP As String = "UPGROUP"
End Class
