' Keeps the mouse pointer's state for the drawing view: its screen position, the matching world
' coordinates, the snap target and mode, and which cursor widget to draw. setCoordsByMouse
' converts each mouse position through the view transform and stores that transform, so draw can
' size the crosshair, pick box and snap markers by its scale. baseClassCLI reaches this object
' through the drawing UI. It sets the snap point before each draw and resets the widget and snap
' mode when a command ends.
Imports HelixPile
Namespace Global.SolleNia.obbeNia
Public Class sPointerType

    Friend screenX As Integer
    Friend screenY As Integer
    Friend X As Double
    Friend Y As Double
    Private mouseArgs As MouseEventArgs
    Private transform As New ObbeNia.sTransform
    Friend snapped As Boolean
    Friend snapX As Double
    Friend snapY As Double
    Friend snapType As Integer
    Friend pointerType As Integer
    Friend mouseDown(2) As Boolean

    ''' <summary>
    ''' Widget codes stored in pointerType; OFF and NORMAL draw nothing extra.
    ''' </summary>
    Public Structure sPointerWidget
        Public Const OFF As Integer = 0
        Public Const NORMAL As Integer = 1
        Public Const CROSS As Integer = 2
        Public Const PICKBOX As Integer = 3

    End Structure
    Public Structure sSnapType
        Public Const OFF As Integer = 0
        Public Const POINT As Integer = 1
        Public Const ENDPOINT As Integer = 3
        Public Const PERPENTICULAR As Integer = 4
        Public Const NEAREST As Integer = 5
        Public Const ALL As Integer = 100


        Public Const TOPOPOINT As Integer = 101
        Public Const INCLINOMETER As Integer = 102
        Public Const SNAPTABLE As Integer = 255

    End Structure


    ''' <summary>
    ''' World coordinates undo the view transform and flip y. With dx 100, dy 200, scale 2 and the
    ''' mouse at (300, 100), X = 100 and Y = 50.
    ''' </summary>
    Friend Sub setCoordsByMouse(ByVal e As MouseEventArgs, ByRef draw_transform As ObbeNia.sTransform)         'Imposta le coordinate in funzione del mouse
        mouseArgs = e
        screenX = e.X
        screenY = e.Y
        transform = draw_transform

        X = (screenX - draw_transform.dx) / draw_transform.scale
        Y = (-screenY + draw_transform.dy) / draw_transform.scale
    End Sub

    ''' <summary>
    ''' A Nothing point clears snapped, so the snap marker disappears and clickManager falls back to
    ''' the raw mouse position.
    ''' </summary>
    Friend Sub setSnapPoint(pt As ObbeNia.sVertexType)
        If Not IsNothing(pt) Then
            snapped = True
            snapX = pt.x
            snapY = pt.y
        Else
            snapped = False
        End If
    End Sub

    Friend Sub draw(surf As Graphics)
        Select Case pointerType
            Case sPointerType.sPointerWidget.OFF


            Case sPointerType.sPointerWidget.NORMAL

            Case sPointerType.sPointerWidget.CROSS
                Dim brown As New Pen(Brushes.Wheat, 0)
                ' Widget sizes are divided by the stored scale, so they stay the same in screen
                ' units when the surface draws with that scale. Y is negated like every other
                ' shape on the surface.
                Dim p As Double = 50 / transform.scale
                surf.DrawLine(brown, CSng(X - p), CSng(-Y), CSng(X + p), CSng(-Y))
                surf.DrawLine(brown, CSng(X), CSng(-Y - p), CSng(X), CSng(-Y + p))
                brown.Dispose()

            Case sPointerType.sPointerWidget.PICKBOX
                Dim cyan As New Pen(Brushes.Cyan, CSng(1 / transform.scale))
                Dim p As Double = 17 / transform.scale
                surf.DrawRectangles(cyan, {New RectangleF(CSng(X - p / 2), CSng(-Y - p / 2), CSng(p), CSng(p))})
                cyan.Dispose()


        End Select
        ' Snap markers appear only while snapped is set. OFF, ALL and TOPOPOINT draw nothing,
        ' ENDPOINT draws a square and POINT draws a circle around the snap point.
        If snapped Then
            Select Case snapType
                Case sPointerType.sSnapType.OFF

                Case sPointerType.sSnapType.ALL

                Case sPointerType.sSnapType.TOPOPOINT

                Case sPointerType.sSnapType.ENDPOINT
                    Dim bluep As New Pen(Brushes.Blue, CSng(2 / transform.scale))
                    Dim p As Double = 15 / transform.scale
                    Try
                        surf.DrawRectangles(bluep, {New RectangleF(CSng(snapX - p / 2), CSng(-snapY - p / 2), CSng(p), CSng(p))})
                    Catch ex As Exception

                    End Try
                    bluep.Dispose()

                Case sPointerType.sSnapType.POINT
                    Dim bluep As New Pen(Brushes.Blue, CSng(2 / transform.scale))
                    Dim p As Double = 5 / transform.scale
                    Try
                        surf.DrawEllipse(bluep, New RectangleF(CSng(snapX - p), CSng(-snapY - p), CSng(2 * p), CSng(2 * p)))
                    Catch ex As Exception

                    End Try
                    bluep.Dispose()
                Case sPointerType.sSnapType.INCLINOMETER
                    Dim bluep As New Pen(Brushes.Blue, CSng(2 / transform.scale))
                    Dim p As Double = 15 / transform.scale
                    Try
                        ' These two circles use fixed drawing-unit sizes rather than dividing by
                        ' the scale, so their on-screen size changes with the zoom.
                        surf.DrawEllipse(bluep, New RectangleF(CSng(snapX - 2), CSng(-snapY - 2), 4, 4))
                        surf.DrawEllipse(bluep, New RectangleF(CSng(snapX - 2.5), CSng(-snapY - 2.5), 5, 5))
                    Catch ex As Exception

                    End Try
                    bluep.Dispose()
            End Select
        End If

    End Sub
End Class
End Namespace
