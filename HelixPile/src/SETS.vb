' Element names of a tunnel alignment's stage and hydraulic settings in its XML, written and read by the same class; each value is its name, but TAG, which the writer names by a hidden string.
Public Class SETS
    Public Const d As String = "d"
    Public Const gr As String = "gr"
    ' The writer names this element by the hidden string 62198: the reader takes the same one.
    Public Shared ReadOnly TAG As String = TextDecoder.Decode("", 62198)
End Class
