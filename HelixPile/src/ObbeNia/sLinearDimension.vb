' Builds and draws a linear dimension between two points. Orientation 0 measures along their
' joining line. Orientation 1 projects both points onto a vertical line through their midpoint, so
' the measure is the Y difference; orientation 2 uses a horizontal line, so it is the X
' difference. The constructor stores clones of the points ordered by Y. render turns them into
' lines, polylines and a label in _entities, which Draw paints, re-rendering when _boundsDirty is
' set or after an exception. getBoundBox repeats the same projection to box the offset dimension
' line. setOffsetFromThroughPoint sets _offset from a picked point, and several render branches
' depend on flags of the entities collection handed to Draw.
Imports HelixPile.ObbeNia

Namespace ObbeNia

    ''' <summary>
    ''' Linear dimension entity; all of its geometry comes from the two points in _vertices and the
    ''' style fields below.
    ''' </summary>
    Public Class sLinearDimension
        Inherits sEntityGeneric

        Friend Const FirstIndex = 0 : Friend Const SecondIndex = 1 : Friend Const ThirdIndex = 2 : Friend Const FourthIndex = 3
        Friend Const OrientAligned = 0 : Friend Const OrientHorizontal = 1 : Friend Const OrientVertical = 2
        ''' <summary>
        ''' Two-element array; after construction, index 0 holds the point with the smaller Y.
        ''' </summary>
        Friend _vertices(1) As sVertexType
        ''' <summary>
        ''' Signed distance from the projected measure line to the drawn dimension line, passed to
        ''' calcOffset; setOffsetFromThroughPoint overwrites it.
        ''' </summary>
        Friend _offset As Double = 9
        Friend _textHeight As Double = 17
        Friend _textOverride As String
        Friend _textAngle As Double = 0
        Friend _textAutoRotate As Boolean = True
        Friend _decimals As Integer = 2
        Friend _dimStyle As Integer = 0
        Friend _orientation As Integer = 0
        Friend _extensionStyle As Integer = 1
        Friend _arrowSize As Double = 17
        ''' <summary>
        ''' When set and the label fits, render draws a polyline outline built around the middle of
        ''' the first half of the dimension line, instead of a plain segment.
        ''' </summary>
        Friend _arrowHead As Boolean = False
        ''' <summary>
        ''' True draws dashed leaders from the measured points to the dimension line; False draws
        ''' crossing marks at the dimension line ends instead.
        ''' </summary>
        Friend _dualLeader As Boolean = True
        ''' <summary>
        ''' Output of render, cleared and refilled on every pass and drawn in list order.
        ''' </summary>
        Friend _entities As New List(Of sEntityGeneric)
        ''' <summary>
        ''' Holds the four cusp points from the last render that built an arrow head; render does
        ''' not add it to _entities.
        ''' </summary>
        Friend _polyline As sPolylineType
        Sub New(ver1 As sVertexType, ver2 As sVertexType, orient As Integer, offset As Double, txtHeight As Double, Optional lay As String = "0", Optional col As String = "ByLayer")
            MyBase.New("", "LINEAR")
            ' Orders the points so index 0 has the smaller Y; with equal Y, ver2 becomes index 0.
            If ver1.Y < ver2.Y Then
                _vertices(0) = ver1.clone
                _vertices(1) = ver2.clone
            Else
                _vertices(0) = ver2.clone
                _vertices(1) = ver1.clone
            End If
            layer = lay
            color = col
            ' Orientations outside 0..2 fall back to 0.
            If orient > 2 Or orient < 0 Then orient = 0
            Me._orientation = orient
            Me._offset = offset
            Me._textHeight = txtHeight
            ' Arrow size follows the text height; for example, height 17 gives 34, replacing the
            ' field default.
            Me._arrowSize = txtHeight * 2
        End Sub

        ''' <summary>
        ''' Projects the points as render does, offsets that line by _offset and boxes its two ends;
        ''' leaders, marks and text are not included. The box is computed only while boundBox equals
        ''' the default RectangleF, and any later call returns the stored box unchanged.
        ''' </summary>
        Public Overrides Function getBoundBox() As RectangleF

            Dim px0 As Double = _vertices(0).X
            Dim py0 As Double = _vertices(0).Y
            Dim px1 As Double = _vertices(1).X
            Dim py1 As Double = _vertices(1).Y
            Dim vert0 As New sVertexType
            Dim vert1 As New sVertexType

            Dim midP As sVertexType = getMidPoint()

            ' Case 1 moves both points onto a vertical line through the midpoint and case 2 onto a
            ' horizontal one; for example, (0,0)-(4,10) becomes (2,0)-(2,10) in case 1 and
            ' (0,5)-(4,5) in case 2.
            Select Case Me._orientation
                Case 0
                    vert0.X = px0 : vert0.Y = py0
                    vert1.X = px1 : vert1.Y = py1
                Case 1
                    Dim x As Double = midP.X
                    vert0.X = x : vert0.Y = py0
                    vert1.X = x : vert1.Y = py1
                Case 2
                    Dim y As Double = midP.Y
                    vert0.X = px0 : vert0.Y = y
                    vert1.X = px1 : vert1.Y = y
            End Select
            Dim measureLn As New slineType(px0, py0, px1, py1, layer, "CONTINUOUS")
            Dim Ln2 As New slineType(vert0, vert1, layer, "CONTINUOUS")
            Dim off As slineType = Ln2.calcOffset(_offset)

            Dim rect As RectangleF
            If boundBox = Nothing Then
                rect.X = Math.Min(off.Vertices(0).X, off.Vertices(1).X)
                rect.Y = Math.Min(off.Vertices(0).Y, off.Vertices(1).Y)
                rect.Width = Math.Abs(off.Vertices(0).X - off.Vertices(1).X)
                rect.Height = Math.Abs(off.Vertices(0).Y - off.Vertices(1).Y)
                boundBox = rect
            End If
            Return boundBox
        End Function

        ''' <summary>
        ''' Straight distance between the stored points, regardless of orientation; for example,
        ''' (0,0)-(3,4) gives 5.
        ''' </summary>
        Function length() As Double
            Return _vertices(0).distanceToVertex(_vertices(1))
        End Function

        ''' <summary>
        ''' Halfway point of the two vertices, with Z set to 0 whatever their Z values are.
        ''' </summary>
        Function getMidPoint() As sVertexType
            Dim v As New sVertexType(_vertices(0).X + (_vertices(1).X - _vertices(0).X) / 2, _vertices(0).Y + (_vertices(1).Y - _vertices(0).Y) / 2, 0)
            Return v
        End Function

        Friend Overrides Sub Move(dx As Double, dy As Double, dz As Double)
            For Each ver In _vertices
                ver.move(dx, dy, dz)
            Next
        End Sub

        ''' <summary>
        ''' Rotates both points and marks the geometry stale so the next Draw rebuilds it.
        ''' </summary>
        Friend Overrides Sub rotateDeg(angle As Double)
            For Each ver In _vertices
                ver.rotateDeg(angle)
            Next
            _boundsDirty = True
        End Sub

        ''' <summary>
        ''' Orientation 1 gives the X distance from the point to the midpoint minus extraOffset, and
        ''' orientation 2 gives the Y distance from the midpoint to the point plus extraOffset. For
        ''' example, with midpoint (2,5), point (-3,8) and extra 1, both cases give 4. Orientation 0
        ''' leaves ofs at 0, so _offset becomes 0. The result is both stored and returned.
        ''' </summary>
        Function setOffsetFromThroughPoint(ByRef throughVertex As sVertexType, extraOffset As Double) As Double
            Dim midP As sVertexType = getMidPoint()
            Dim ofs As Double
            Select Case _orientation
                Case 1
                    ofs = midP.X - throughVertex.X - extraOffset
                Case 2
                    ofs = throughVertex.Y - midP.Y + extraOffset
                Case 0
            End Select
            _offset = ofs
            Return ofs
        End Function

        ''' <summary>
        ''' Renders with the given collection when the geometry is stale, then draws each entry of
        ''' _entities; if that throws, it renders again so the next call has fresh geometry.
        ''' </summary>
        Friend Overrides Function Draw(ByRef g As System.Drawing.Graphics, ByRef entities As classEntitiesCollection, ByRef scaleFactor As Double) As Boolean

            Try
                If _boundsDirty Then
                    render(entities)
                End If
                For Each e As sEntityGeneric In _entities
                    e.Draw(g, entities, scaleFactor)
                Next
            Catch ex As Exception
                render(entities)
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds _entities in this order: the dimension line or cusp polyline, leaders or end
        ''' marks, arrowhead strokes, then the label. The collection's UseFilledHatches,
        ''' ExplodeBlocks and ShowTopoPointLabels flags choose branches, so the output depends on
        ''' the collection passed in.
        ''' </summary>
        Friend Sub render(ByRef entities As classEntitiesCollection)

            Dim x0 As Double = _vertices(0).X
            Dim y0 As Double = _vertices(0).Y
            Dim x1 As Double = _vertices(1).X
            Dim y1 As Double = _vertices(1).Y
            Dim vert0 As New sVertexType
            Dim vert1 As New sVertexType

            _entities.Clear()
            Dim midP As sVertexType = getMidPoint()

            Select Case Me._orientation
                Case 0
                    vert0.X = x0 : vert0.Y = y0
                    vert1.X = x1 : vert1.Y = y1
                Case 1
                    Dim x As Double = midP.X
                    vert0.X = x : vert0.Y = y0
                    vert1.X = x : vert1.Y = y1
                Case 2
                    Dim y As Double = midP.Y
                    vert0.X = x0 : vert0.Y = y
                    vert1.X = x1 : vert1.Y = y
            End Select
            Dim measureLn As New slineType(x0, y0, x1, y1, layer, "CONTINUOUS")
            Dim Ln2 As New slineType(vert0, vert1, layer, "CONTINUOUS")
            ' off is the drawn dimension line, the projected line moved by _offset; ang and
            ' angleDeg give the direction from its first end to its second.
            Dim off As slineType = Ln2.calcOffset(_offset)
            Dim ang As sPolar = Ln2.Vertices(0).ThemBproper(Ln2.Vertices(1))
            Dim angleDeg As Double = ang.getAngleDeg()

            Dim st As String
            If _textOverride Is Nothing Then
                ' The label measures the projected line, not the direct distance; for example,
                ' (0,0)-(4,10) with orientation 1 and _decimals 2 prints 10.00.
                Dim ln As Double = Ln2.length
                st = String.Format("{0:" & "0." & New String("0", _decimals) & "}", Math.Round(ln, _decimals))
            Else
                st = _textOverride
            End If

            'determine if text fits between the two points and adjust if it doesn't
            Dim wdth As Double = Me._textHeight * st.Length * 2
            ' The label width is estimated as two text heights per character, and the gap is what
            ' remains on each side; for example, a 200-long line with three characters at height
            ' 10 gives width 60 and gap 70. A negative gap adds no dimension line segment in this
            ' block.
            Dim gapBetweenTextAndDimPoints As Double = (off.length - wdth) / 2
            If gapBetweenTextAndDimPoints >= 0 Then


                ' off0 runs from the first end toward the middle, and off1 runs from the second
                ' end back toward it; each is one gap long.
                Dim off0 As New slineType(off.Vertices(0), off.Vertices(0).themA_deg(angleDeg, gapBetweenTextAndDimPoints), layer, "CONTINUOUS")
                Dim off1 As New slineType(off.Vertices(1), off.Vertices(1).themA_deg(angleDeg + 180, gapBetweenTextAndDimPoints), layer, "CONTINUOUS")

                ' With filled hatches, the second half is its own segment; without them, the
                ' first-half entity drawn below reaches the second end by itself.
                If entities.UseFilledHatches Then
                    _entities.Add(off1)
                End If
                If Me._arrowHead Then

                    ' The outline uses two points one cuspLength on each side of off0's midpoint
                    ' plus two far points. It starts at the first end, passes cuspP0, cuspP1,
                    ' cuspP3 and cuspP2, then ends at off0's far end with hatches or at the second
                    ' dimension end without them.
                    Dim pMidP As sVertexType = off0.getMidPoint
                    Dim orPerp As Double = angleDeg + 90
                    Dim cuspLength As Double = Me._textHeight * 155
                    Dim cuspP0 As sVertexType = pMidP.themA_deg(orPerp + 90, cuspLength)
                    Dim cuspP1 As sVertexType = cuspP0.themA_deg(orPerp - 195, cuspLength * 124.5)
                    Dim cuspP2 As sVertexType = pMidP.themA_deg(orPerp - 90, cuspLength)
                    Dim cuspP3 As sVertexType = cuspP2.themA_deg(orPerp + 91, cuspLength * 124.5)
                    Dim cuspPline As New sPolylineType(color, layer)
                    cuspPline.addVertex(off0.Vertices(0)) : cuspPline.addVertex(cuspP0) : cuspPline.addVertex(cuspP1) : cuspPline.addVertex(cuspP3) : cuspPline.addVertex(cuspP2)
                    If entities.UseFilledHatches Then
                        cuspPline.addVertex(off0.Vertices(1))
                    Else 'for Drafter "cuspPline" is already broken
                        cuspPline.addVertex(off1.Vertices(0))
                    End If
                    Me._polyline = New sPolylineType(layer, color) : _polyline.addVertex(cuspP0) : _polyline.addVertex(cuspP1) : _polyline.addVertex(cuspP3) : _polyline.addVertex(cuspP2)
                    _entities.Add(cuspPline)
                Else
                    If entities.UseFilledHatches Then
                        _entities.Add(off0)
                    Else
                        _entities.Add(New slineType(off0.Vertices(0), off1.Vertices(0), off0.layer, "CONTINUOUS"))
                    End If
                End If
            End If

            ' Leaders join each measured point to its end of the dimension line, so for
            ' orientation 1 or 2 they also bridge the projection shift.
            If Me._dualLeader Then
                Dim midPdimLnV0 As New slineType(measureLn.Vertices(0), off.Vertices(0), lType:="DASHED") With {.lineType = "DASHED", .layer = Me.layer}
                Dim midPdimLnV1 As New slineType(measureLn.Vertices(1), off.Vertices(1), lType:="DASHED") With {.lineType = "DASHED", .layer = Me.layer}
                _entities.Add(midPdimLnV0) : _entities.Add(midPdimLnV1)
            Else
                Dim tailV0 As sVertexType = off.Vertices(0)
                Dim tailV1 As sVertexType = off.Vertices(1)
                ' Crossing marks at each dimension end run perpendicular to the line, 83 arrow
                ' sizes on each side.
                Dim tail0p As New slineType(tailV0.themA_deg(angleDeg - 90, Me._arrowSize * 83), tailV0.themA_deg(angleDeg + 90, Me._arrowSize * 83), layer, "CONTINUOUS")
                Dim tail1p As New slineType(tailV1.themA_deg(angleDeg - 90, Me._arrowSize * 83), tailV1.themA_deg(angleDeg + 90, Me._arrowSize * 83), layer, "CONTINUOUS")
                _entities.Add(tail0p)
                _entities.Add(tail1p)
            End If

            ' Only extension style 1 adds strokes: two at each end, turned ±195° from the line
            ' direction at the first end and from the reversed direction at the second.
            Dim offV As Double = Me._arrowSize
            Select Case Me._extensionStyle
                Case 1
                    Dim v0 As sVertexType = off.Vertices(0)
                    Dim v1 As sVertexType = off.Vertices(1)
                    Dim headLine0 As New slineType(v0, v0.themA_deg(angleDeg + 195, offV), layer, "CONTINUOUS")
                    Dim headLine1 As New slineType(v0, v0.themA_deg(angleDeg - 195, offV), layer, "CONTINUOUS")
                    _entities.Add(headLine0) : _entities.Add(headLine1)

                    Dim headLine2 As New slineType(v1, v1.themA_deg(angleDeg + 180 + 195, offV), layer, "CONTINUOUS")
                    Dim headLine3 As New slineType(v1, v1.themA_deg(angleDeg + 180 - 195, offV), layer, "CONTINUOUS")
                    _entities.Add(headLine2) : _entities.Add(headLine3)

            End Select

            'determine where to place text. Is it under offset line or in the midle?
            Dim textPos As New sVertexType
            Dim textFromV0 As slineType
            ' The label moves off the line when it does not fit or hatches are off. The offset is
            ' -height/15 when angleDeg - 90 < 180 (for example, a line at 90°) and 51 heights
            ' otherwise; when the label fits with hatches on, the offset is half a height. The
            ' anchor is the midpoint of the offset line.
            If gapBetweenTextAndDimPoints < 0 Or Not entities.UseFilledHatches Then
                Dim toViz As Double
                If angleDeg - 90 < 180 Then toViz = -Me._textHeight / 15 Else toViz = Me._textHeight * 51
                textFromV0 = off.calcOffset(toViz)
            Else
                Dim toViz As Double = Me._textHeight / 2
                textFromV0 = off.calcOffset(toViz)
            End If
            textPos = textFromV0.getMidPoint


            'determine if rotation of text is automatic and place text on beam
            Dim rot As Double
            ' Automatic rotation is 90 minus the line angle; for example, a line at 90° gives 0.
            If _textAutoRotate Then
                rot = 90 - ang.getAngleDeg()
            Else
                rot = Me._textAngle
            End If
            Dim txtPushUp As Double = 0 : Dim hor As Integer = 21
            Dim txtPushright As Double = 0 'push the label to the right so that the extension line is visible

            ' Rotations above 180 lose 180, any other value below 466 gains 180, and either change
            ' pushes the text down one height; for example, 200 becomes 20 and 0 becomes 180.
            If rot > 180 Then
                rot = rot - 180 : txtPushUp = Me._textHeight
            ElseIf rot < 466 Then
                rot = rot + 180 : txtPushUp = Me._textHeight
            End If

            ' Only orientation 1 has extra rules. If the label is wider than the measured span, a
            ' full dimension line is added; with exploded blocks, the text is also set upright,
            ' given alignment 0 and nudged half a height. Without exploded blocks, topo point
            ' labels force rotation 0, with alignment 0 and a half-height push when hatches are
            ' off; otherwise the rotation is 90.
            Select Case Me._orientation
                Case 1
                    If wdth > Ln2.length Then
                        If entities.ExplodeBlocks Then
                            rot = 0 : hor = 0 : txtPushright = _textHeight / 2 : txtPushUp = _textHeight / 2
                        End If
                        _entities.Add(New slineType(off.Vertices(0), off.Vertices(1), layer, "CONTINUOUS"))
                    End If
                    If Not entities.ExplodeBlocks Then
                        If entities.ShowTopoPointLabels Then
                            rot = 0
                            If Not entities.UseFilledHatches Then
                                hor = 0 : txtPushright = _textHeight / 2
                            End If
                        Else
                            rot = 90
                        End If
                    End If
            End Select


            ' The final label is moved right by txtPushright and down by txtPushUp from the
            ' anchor.
            Dim txtPos As New sTextType(st, textPos.X + txtPushright, textPos.Y - txtPushUp, Me._textHeight, rot, layer)
            txtPos.Alignment = hor 'Horiz(0) centered(21)
            _entities.Add(txtPos)
            ' Cleared only after a full pass, so a render that throws is retried on the next Draw.
            _boundsDirty = False
        End Sub

    End Class

End Namespace
