' Element names of a tunnel alignment's stage and hydraulic settings in its XML, written and read by the same class; each value is its name.
Public Class SETS
    Public Const d As String = "d"
    Public Const gr As String = "gr"
    Public Const TAG As String = "TAG"
End Class
