Public Class CutVisualization
    Dim oldPlane As FEplane3D
    Sub New(ByRef plane As FEplane3D, ByRef side As Integer)
        oldPlane = plane

    End Sub
    Function Visualize(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim currentSide As Integer = oldPlane.SideOfPlane(x, y, z)
        ' A result of GetInt(1) or GetInt(0) from SideOfPlane hides the point; any other side is
        ' shown.
        If currentSide = NumericConstants.GetInt(1) Or currentSide = NumericConstants.GetInt(0) Then
            Visualize = NumericConstants.GetInt(0)
        Else
            Visualize = NumericConstants.GetInt(1)
        End If

    End Function
End Class
