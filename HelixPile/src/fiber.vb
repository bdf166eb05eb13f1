''' <summary>
''' Defines point fibers with coordinates and area, and batches that fill them. ConcreteBatch lays
''' out a grid over a rectangle, and LongitudinalSteelBatch places bars singly or along a line.
''' DamageTextCapsule only carries two strings.
''' </summary>
Public Class DamageTextCapsule
    Public maintext As String
    Public secondaryText As String
End Class
Public Class ConcreteBatch
    Public fibers As New List(Of fiber)
    Public Sub clear()
        Me.fibers.Clear()
    End Sub
    Public Sub addRec(ByVal xo, ByVal yo, ByVal xf, ByVal yf, ByVal nx, ByVal ny)
        ' The step is half the cell size: xo = 0, xf = 10 and nx = 5 give dx = 1 and fibers at x =
        ' 0 to 4.
        Dim dx = (xf - xo) / nx / 2
        Dim dy = (yf - yo) / ny / 2
        Dim da = dx * dy * BinaryResources.GetInt(15)
        For cX = 0 To nx - 1 Step 1
            For cY = 0 To ny - 1 Step 1
                Me.fibers.Add(New fiber(xo + dx * cX, yo + dy * cY, da))
            Next
        Next
    End Sub
End Class

Public Class LongitudinalSteelBatch
    Public rebarlist As New List(Of fiber)
    Public Sub clear()
        Me.rebarlist.Clear()
    End Sub
    Public Sub addLine(ByVal xo, ByVal yo, ByVal xf, ByVal yf, ByVal n, ByVal area)
        For i = 0 To n - 1 Step 1
            ' Spacing includes both ends: n = 3 from 0 to 10 gives 0, 5 and 10.
            Me.rebarlist.Add(New fiber(xo + (xf - xo) * i / (n - 1), yo + (yf - yo) * i / (n - 1), area))
        Next
    End Sub
    Public Sub addsingle(ByVal xo, ByVal yo, ByVal area)
        Me.rebarlist.Add(New fiber(xo, yo, area))
    End Sub
End Class
Public Class fiber
    Public x As Double
    Public y As Double
    Public Area As Double
    Public Sub New(ByVal x, ByVal y, ByVal areaValue)
        Me.x = x
        Me.y = y
        Me.Area = areaValue
    End Sub
End Class
