''' <summary>
''' Holds four private integer fields and exposes generatePoints, which takes two 3D endpoints by
''' reference and has an empty body.
''' </summary>
Public Class LineLocator3Dgraphics

    Private ipo0 As Integer
    Private ipo1 As Integer
    Private ipo2 As Integer
    Private ipo3 As Integer

    Public Sub generatePoints(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
    End Sub

End Class
