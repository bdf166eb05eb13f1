Public Class CutVisualization
    Dim oldPlane As FEplane3D
    Dim oldSide As Integer
    Sub New(ByRef plane As FEplane3D, ByRef side As Integer)
        oldPlane = plane
        oldSide = side

    End Sub
    Function Visualize(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim currentSide As Integer = oldPlane.SideOfPlane(x, y, z)
        ' A result of the requested side or GetInt(0) from SideOfPlane hides the point; any other side is
        ' shown.
        If currentSide = oldSide Or currentSide = NumericConstants.GetInt(0) Then
            Visualize = NumericConstants.GetInt(0)
        Else
            Visualize = NumericConstants.GetInt(1)
        End If

    End Function
End Class
