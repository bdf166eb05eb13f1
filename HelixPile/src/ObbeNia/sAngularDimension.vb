' Builds and draws an angular dimension from three picked points: the angle vertex and one point
' on each ray. The constructor only stores the points, layer, colour, orientation and offset.
' Geometry is produced by render, which Draw calls when _boundsDirty is set or when drawing
' throws. render refills _lines and _arcs, replaces _text and then clears _boundsDirty. Move and
' rotateDeg transform the stored vertices and set the flag again, so the next Draw rebuilds the
' geometry.
Imports HelixPile.ObbeNia

Namespace ObbeNia

    '''<summary>For the vertices argument, specify the order in which you pick defining points: the center first, then the start of the first ray, then the end of the second ray.</summary>
    Public Class sAngularDimension
        Inherits sEntityGeneric

        Friend Const FirstIndex = 0 : Friend Const SecondIndex = 1 : Friend Const ThirdIndex = 2 : Friend Const FourthIndex = 3
        Friend Const RayOrientStart = 0 : Friend Const RayOrientEnd = 1

        ''' <summary>
        ''' Centre of the dimension arc; render measures every ray direction and text position from
        ''' this point.
        ''' </summary>
        Friend _angleVertex As sVertexType
        Friend _startRayVertex As sVertexType
        Friend _endRayVertex As sVertexType
        ''' <summary>
        ''' Radius of the dimension arc and distance from the vertex to the arc ends on each ray;
        ''' the constructor replaces this default.
        ''' </summary>
        Friend _offset As Double = 9
        ''' <summary>
        ''' Besides sizing the label, render uses this as the unit for gaps, line lengths and label
        ''' distances.
        ''' </summary>
        Friend _textHeight As Double = 17
        ''' <summary>
        ''' When left Nothing, render prints the measured angle; otherwise this string is shown as
        ''' the label.
        ''' </summary>
        Friend _textOverride As String
        Friend _textAngle As Double = 0
        Friend _textAutoRotate As Boolean = True
        Friend _decimals As Integer = 2
        Friend _dimStyle As Integer = 0
        Friend _orientation As Integer = 0
        Friend _extensionStyle As Integer = 1
        Friend _arrowSize As Double = 17
        Friend _dualLeader As Boolean = True
        ''' <summary>
        ''' _lines, _arcs and _text hold the output of render, and Draw paints them in that order.
        ''' </summary>
        Friend _lines As New List(Of slineType)
        Friend _arcs As New List(Of sArcType)
        Friend _text As sTextType
        ''' <summary>
        ''' Only stores its inputs; no geometry exists until the first render.
        ''' </summary>
        Sub New(angleVert As sVertexType, startRayPt As sVertexType, endRayPt As sVertexType, orient As Integer, offset As Double, Optional lay As String = "0", Optional col As String = "ByLayer")
            MyBase.New("", "ANGULAR")

            _angleVertex = angleVert
            _startRayVertex = startRayPt
            _endRayVertex = endRayPt
            layer = lay
            color = col
            ' Orientations outside 0..1 fall back to 0; for example, 2 or -1 becomes 0.
            If orient > 1 Or orient < 0 Then orient = 0
            Me._orientation = orient
            Me._offset = offset
        End Sub


        ''' <summary>
        ''' Rebuilds the geometry when it is stale, then draws the lines, arcs and text. If any step
        ''' throws, it renders again instead of finishing, so the next call draws fresh geometry.
        ''' </summary>
        Friend Overrides Function Draw(ByRef g As System.Drawing.Graphics, ByRef entities As classEntitiesCollection, ByRef scaleFactor As Double) As Boolean
            Try
                If _boundsDirty Then
                    render()
                End If
                For Each ln In _lines
                    ln.Draw(g, entities, scaleFactor)
                Next
                For Each ar In _arcs
                    ar.Draw(g, entities, scaleFactor)
                Next
                _text.Draw(g, entities, scaleFactor)
            Catch ex As Exception
                render()
            End Try
        End Function

        Private Sub render()
            ' Clearing first keeps repeated renders from piling up duplicate lines and arcs.
            _lines.Clear() : _arcs.Clear()
            Dim arc0 As New sArcType With {.color = Me.color, .layer = Me.layer}
            ' Arc centred on the angle vertex with radius _offset, spanning from the start ray to
            ' the end ray.
            arc0.definebyCenterAndPoints(_angleVertex, _offset, _startRayVertex, _endRayVertex, True)
            _arcs.Add(arc0)
            ' Arc sweep in degrees; a negative difference wraps by 360, so a start of 300 and an
            ' end of 30 give -270, which becomes 90.
            Dim arcAng As Double = arc0.EndAngle - arc0.StartAngle
            If arcAng < 0 Then arcAng += 360 '360°
            Dim st As String
            If _textOverride Is Nothing Then
                ' The angle is rounded to _decimals places and printed with two decimals; for
                ' example, 45.678 with _decimals 1 rounds to 45.7 and prints as 45.70.
                st = String.Format("{0:" & "0." & New String("0", 2) & "}", Math.Round(arcAng, _decimals))
            Else
                st = _textOverride
            End If

            Dim textPos As sVertexType
            Dim rotT As Double
            ' Direction from the vertex is 90° past the arc end when StartAngle < EndAngle,
            ' otherwise 90° past mid-sweep; for example, start 30 with sweep 60 gives 180.
            If arc0.StartAngle < arc0.EndAngle Then rotT = (90 + arc0.StartAngle + arcAng) Mod 360 Else rotT = (90 + arc0.StartAngle + (arcAng / 2)) Mod 360
            textPos = _angleVertex.themA_deg(rotT, _offset + Me._textHeight)
            'Adesso disegnare le linee di estensione e trovare un punto per la quota
            Dim startAng As Double = _angleVertex.ThemBproper(_startRayVertex).getAngleDeg
            Dim endAng As Double = _angleVertex.ThemBproper(_endRayVertex).getAngleDeg
            ' Arithmetic mean of the two ray angles; for example, 20 and 100 give 60.
            Dim middleAng As Double = startAng + (endAng - startAng) / 2
            ' Label rotation is the bisector mirrored; for example, a bisector of 60 gives 300.
            Dim invMiddleAng As Double = 360 - middleAng
            ' Label distance from the vertex is the arc radius plus five text heights; for
            ' example, offset 9 and height 17 give 94.
            Dim firstRay As Double = _offset + 5 * (Me._textHeight)
            ' For bisectors strictly between 90 and 270, the rotation turns by 180 and the label
            ' moves one text height further out; for example, a bisector of 120 gives 240 - 180 =
            ' 60.
            If middleAng > 90 And middleAng < 270 Then
                invMiddleAng -= 180
                firstRay += Me._textHeight
            End If

            ' Replaces the position found above with one on the ray-angle bisector, at distance
            ' firstRay.
            textPos = _angleVertex.themA_deg(middleAng, firstRay)

            ' v and vvplus1 are the points where the arc meets each ray, at radius _offset.
            Dim v = _angleVertex.themA_deg(startAng, _offset)
            Dim vvplus1 = _angleVertex.themA_deg(endAng, _offset)
            Dim gap As Double = Me._textHeight
            ' Long lines through each arc end, running along its ray for 83 text heights in each
            ' direction.
            Dim extensV0 As New slineType(v.themA_deg(startAng - 180, gap * 83), v.themA_deg(startAng, gap * 83), lType:="CONTINUOUS")
            Dim ev1 As New slineType(vvplus1.themA_deg(endAng - 180, gap * 83), vvplus1.themA_deg(endAng, gap * 83), lType:="CONTINUOUS")
            _lines.Add(extensV0) : _lines.Add(ev1)

            ' Short marks at the vertex along each ray, half a text height on each side.
            Dim tailV0 As New slineType(_angleVertex.themA_deg(startAng - 180, gap / 2), _angleVertex.themA_deg(startAng, gap / 2), lType:="CONTINUOUS")
            Dim tailV1 As New slineType(_angleVertex.themA_deg(endAng - 180, gap / 2), _angleVertex.themA_deg(endAng, gap / 2), lType:="CONTINUOUS")
            _lines.Add(tailV0) : _lines.Add(tailV1)

            ' Chord between the two arc ends; it only tests whether the label fits and is not
            ' added to _lines.
            Dim chordLn0minus1 As New slineType(v, vvplus1, lType:="CONTINUOUS")

            ' Angular offset for the end ticks below; its sign flips when the label does not fit.
            Dim deltaV As Double = 309

            ' Text alignment code: 21 by default and 0 when the label does not fit.
            Dim hor As Integer = 21

            Dim txtPushUp As Double = 0
            Dim txtPushRight As Double = 0

            ' The label counts as not fitting when the chord is shorter than two text heights per
            ' character; for example, five characters at height 17 need a chord of 170. In that
            ' case the text is unrotated and shifted down half a height, and for bisectors above
            ' 180 it shifts left by its estimated width.
            If chordLn0minus1.length < (st.Length * Me._textHeight * 2) Then
                hor = 0
                txtPushUp = Me._textHeight / 2
                If middleAng > 180 Then txtPushRight = st.Length * Me._textHeight * 2
                invMiddleAng = 0
                deltaV *= -1
            End If
            ' The label sits at textPos minus the pushes and is rotated by invMiddleAng.
            Dim textPosMoved As New sTextType(st, textPos.X - txtPushRight, textPos.Y - txtPushUp, Me._textHeight, invMiddleAng, layer, color)
            textPosMoved.Alignment = hor
            _text = textPosMoved
            ' Two ticks from each arc end, one text height long, turned from the ray direction by
            ' deltaV.
            Dim extensV00 As New slineType(v, v.themA_deg(startAng - 180 - deltaV, gap), lType:="CONTINUOUS")
            Dim extensV01 As New slineType(v, v.themA_deg(startAng + deltaV, gap), lType:="CONTINUOUS")
            _lines.Add(extensV00) : _lines.Add(extensV01)
            Dim extensV10 As New slineType(vvplus1, vvplus1.themA_deg(endAng - 180 + deltaV, gap), lType:="CONTINUOUS")
            Dim extensV11 As New slineType(vvplus1, vvplus1.themA_deg(endAng - deltaV, gap), lType:="CONTINUOUS")
            _lines.Add(extensV10) : _lines.Add(extensV11)

            ' Cleared last, so an exception earlier in render leaves the flag set and the next
            ' Draw retries.
            Me._boundsDirty = False
        End Sub

        ''' <summary>
        ''' Only the defining points move; the cached lines, arcs and text are rebuilt on the next
        ''' Draw because the flag is set.
        ''' </summary>
        Friend Overrides Sub Move(dx As Double, dy As Double, dz As Double)
            _startRayVertex.move(dx, dy, dz) : _endRayVertex.move(dx, dy, dz) : _angleVertex.move(dx, dy, dz)
            Me._boundsDirty = True
        End Sub

        ''' <summary>
        ''' Rotates all three points by the same angle and marks the geometry stale so the rebuilt
        ''' dimension follows them.
        ''' </summary>
        Friend Overrides Sub rotateDeg(angle As Double)
            _startRayVertex.rotateDeg(angle) : _endRayVertex.rotateDeg(angle) : _angleVertex.rotateDeg(angle)
            Me._boundsDirty = True
        End Sub

    End Class

End Namespace
