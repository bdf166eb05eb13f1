Public Class WallBeta
    ' Line end between the records of a wall's saved text: WallToString writes vbCrLf, StringToWall reads it here.
    Public Const DELIMITER As String = vbCrLf
    Public Const DELIMITER_Length As Integer = 2
End Class
