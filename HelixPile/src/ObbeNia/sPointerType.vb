Namespace ObbeNia
''' <summary>
''' Tracks the pointer for one view: its pixel and drawing coordinates, an optional snap point, and
''' which cursor widget and snap marker draw paints.
''' </summary>
Public Class sPointerType

    ''' <summary>
    ''' Pixel position as last received by setCoordsByMouse; the X and Y fields below are derived
    ''' from these.
    ''' </summary>
    Friend _screenX As Integer
    Friend _screenY As Integer
    Friend X As Double
    Friend Y As Double
    Private mouseEvent As System.Windows.Forms.MouseEventArgs

    ''' <summary>
    ''' Replaced by each setCoordsByMouse call; draw reads its Precision to scale every size, so the
    ''' constructor creates one before any mouse event arrives.
    ''' </summary>
    Private coordinateSystem As DrawingLimits

    ''' <summary>
    ''' When set, draw adds a marker at _snapX, _snapY whose shape _snapKind selects.
    ''' </summary>
    Friend _hasSnap As Boolean
    Friend _snapX As Double
    Friend _snapY As Double

    Friend _snapKind As Integer
    Friend _widget As Integer

    Friend _widgetFlags As Boolean()

    ''' <summary>
    ''' Both structures only group named constants; the byte field just gives each structure a
    ''' member.
    ''' </summary>
    Structure sPointerWidget
        Private _reserved As Byte

        Public Const OFF As Integer = 0
        Public Const NORMAL As Integer = 1
        Public Const CROSS As Integer = 2
        Public Const PICKBOX As Integer = 3
    End Structure

    Structure sSnapType
        Private _reserved As Byte

        Public Const OFF = 0
        Public Const POINT = 1
        Public Const ENDPOINT = 3


        Public Const PERPENTICULAR = 4
        Public Const NEAREST = 5

        Public Const ALL = 100


        Public Const TOPOPOINT = 101
        Public Const INCLINOMETER = 102

        Public Const SNAPTABLE = 255


    End Structure


    Sub New()

        coordinateSystem = New DrawingLimits
        ReDim _widgetFlags(NumberConstants.GetInt(2) - 1)

    End Sub

    ''' <summary>
    ''' Maps pixels to drawing units: X = (pixelX − dx) / Precision, so pixel 250 with dx 50 and
    ''' Precision 2 gives X = 100; Y takes the pixel row with a minus sign, so for a positive
    ''' Precision Y and the pixel row move in opposite directions.
    ''' </summary>
    Friend Sub setCoordsByMouse(ByVal e As System.Windows.Forms.MouseEventArgs, ByRef c As DrawingLimits)

        mouseEvent = e

        Me._screenX = e.X
        Me._screenY = e.Y
        coordinateSystem = c


        Me.X = (Me._screenX - c.dx) / c.Precision
        Me.Y = (NumberConstants.GetInt(1) - Me._screenY + c.dy) / c.Precision


    End Sub

    ''' <summary>
    ''' A point copies its X and Y into the snap fields, while Nothing keeps the old coordinates;
    ''' each branch sets _hasSnap by comparing a NumberConstants value with zero.
    ''' </summary>
    Friend Sub setSnapPoint(p As sVertexType)

        If Not IsNothing(p) Then
            _hasSnap = NumberConstants.GetInt(0) <> 0

            Me._snapX = p.X
            Me._snapY = p.Y

        Else
            _hasSnap = NumberConstants.GetInt(1) <> 0
        End If

    End Sub

    ''' <summary>
    ''' Paints the cursor widget first, then the snap marker; every length is divided by
    ''' coordinateSystem.Precision, so marks keep their on-screen size as Precision changes, and
    ''' each point is plotted at -Y.
    ''' </summary>
    Friend Sub draw(g As Graphics)

        Select Case _widget
            Case NumberConstants.GetInt(3)
                Dim myPen As New Pen(Brushes.Wheat, NumberConstants.GetFloat(20))
                Dim Rcross As Double = NumberConstants.GetDouble(87) / (coordinateSystem.Precision)

                g.DrawLine(myPen, New PointF(X - Rcross, -Y), New PointF(X + Rcross, -Y))
                g.DrawLine(myPen, New PointF(X, -Y - Rcross), New PointF(X, -Y + Rcross))
                myPen.Dispose()

            Case NumberConstants.GetInt(2)
                Dim myPen As New Pen(Brushes.Cyan, NumberConstants.GetDouble(9) / (coordinateSystem.Precision))
                Dim R As Double = NumberConstants.GetDouble(831) / (coordinateSystem.Precision)
                g.DrawRectangles(myPen, {New RectangleF(X - R / NumberConstants.GetDouble(11), -Y - R / NumberConstants.GetDouble(11), R, R)})
                myPen.Dispose()

        End Select

        If _hasSnap Then

            Select Case _snapKind
                ' These two snap kinds fall through without drawing a marker.
                Case sSnapType.OFF, 2
                Case sSnapType.ENDPOINT
                    Dim myPen As New Pen(Brushes.Blue, NumberConstants.GetDouble(11) / (coordinateSystem.Precision))
                    Dim R As Double = NumberConstants.GetDouble(96) / (coordinateSystem.Precision)

                    ' A drawing failure is swallowed so the rest of the paint carries on; the pen
                    ' is disposed after the Try either way.
                    Try
                        g.DrawRectangles(myPen, {New RectangleF(_snapX - R / NumberConstants.GetDouble(11), -_snapY - R / NumberConstants.GetDouble(11), R, R)})

                    Catch ex As Exception

                    End Try
                    myPen.Dispose()

                    Exit Select
                Case sSnapType.POINT
                    Dim myPen As New Pen(Brushes.Blue, NumberConstants.GetDouble(11) / (coordinateSystem.Precision))
                    Dim R As Double = NumberConstants.GetDouble(60) / (coordinateSystem.Precision)

                    Try
                        g.DrawEllipse(myPen, New RectangleF(_snapX - R, (-_snapY - R), NumberConstants.GetDouble(11) * R, NumberConstants.GetDouble(11) * R))

                    Catch ex As Exception

                    End Try
                    myPen.Dispose()
                    Exit Select
                ' Unlike the other markers, the offsets and sizes of these two ellipses are not
                ' divided by Precision.
                Case NumberConstants.GetInt(310)
                    Dim myPen As New Pen(Brushes.Blue, NumberConstants.GetDouble(11) / (coordinateSystem.Precision))
                    Dim R As Double = NumberConstants.GetDouble(96) / (coordinateSystem.Precision)

                    Try
                        g.DrawEllipse(myPen, New RectangleF(_snapX - NumberConstants.GetDouble(11), (-_snapY - NumberConstants.GetDouble(11)), NumberConstants.GetFloat(6), NumberConstants.GetFloat(6)))
                        g.DrawEllipse(myPen, New RectangleF(_snapX - NumberConstants.GetDouble(101), (-_snapY - NumberConstants.GetDouble(101)), NumberConstants.GetFloat(3), NumberConstants.GetFloat(3)))

                    Catch ex As Exception

                    End Try
                    myPen.Dispose()
                    Exit Select
            End Select


        End If

    End Sub

End Class
End Namespace
