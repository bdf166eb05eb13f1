Imports HelixPile.ObbeNia

''' <summary>
''' Holds the vertices picked for one drawing command and draws a dashed preview toward the pointer.
''' _remaining is a step counter: addVertex, removeVertex, repeatWithLast and reset move it, and
''' isCompleted compares it with per-command thresholds.
''' </summary>
Class VertexCommand
    ' Command ids a VertexCommand is made for, numbered in the order isCompleted lists them.
    Friend Enum COMMANDS As Long
        STEELPORTAL
        VECTORTEXT
        ARROWSYMBOL
        LINEADIMENSION
        ULTRASAONDE
        DRAWRECTANGLE
        FORMAVARIABILE
        INCASTRO
        DEPTHPILE
        BOREPROBATUBE
        ALIGNVERTEX
        IRREGULARSHAPE
        MARKER
        POL
        ULTRASONICMEASURE
    End Enum
    Friend type As Long
    Friend _vertices As List(Of sVertexType)
    ''' <summary>
    ''' Supplies the width (X) and height (Y) of the STEELPORTAL preview rectangle drawn at the
    ''' pointer.
    ''' </summary>
    Friend _anchor As sVertexType
    Friend offset As sVertexType
    Friend _remaining As Integer
    Friend name As String
    ''' <summary>
    ''' The counter starts at GetInt(1), the same value reset restores and the guard in removeVertex
    ''' compares against.
    ''' </summary>
    Sub New(command As Long)
        _vertices = New List(Of sVertexType)
        _anchor = New sVertexType
        offset = New sVertexType
        _remaining = BinaryResources.GetInt(1)
        type = command

    End Sub


    ''' <summary>
    ''' Every call appends v, but the counter moves only when addStep is True, so a caller can store
    ''' a vertex without advancing the command. The return value tells whether the command now
    ''' counts as complete.
    ''' </summary>
    Friend Function addVertex(v As sVertexType, Optional addStep As Boolean = True) As Boolean


        _vertices.Add(v)
        If addStep Then _remaining += BinaryResources.GetInt(0)


        Return isCompleted()

    End Function


    ''' <summary>
    ''' This overload and the X/Y one build a vertex with a fixed third coordinate from the
    ''' resources. Both pass an addStep taken from GetInt(0) and discard the completion result.
    ''' </summary>
    Sub addVertex(p As PointF)
        addVertex(New sVertexType(p.X, p.Y, BinaryResources.GetDouble(8)), BinaryResources.GetInt(0) <> 0)
    End Sub
    Sub addVertex(x As Double, y As Double)
        addVertex(New sVertexType(x, y, BinaryResources.GetDouble(8)), BinaryResources.GetInt(0) <> 0)
    End Sub
    Friend Function getAccessoryType() As Long
        Return type
    End Function

    ''' <summary>
    ''' Y is negated so world coordinates with Y up map onto GDI's downward Y. Slots the loop does
    ''' not reach keep PointF's default (0, 0).
    ''' </summary>
    Function getVertexListAsPointF() As PointF()

        Dim m As PointF()
        ReDim m(_vertices.Count - BinaryResources.GetInt(0))
        For n = BinaryResources.GetInt(1) To _vertices.Count - BinaryResources.GetInt(0)
            Dim p As New PointF(_vertices(n).X, -_vertices(n).Y)
            m(n) = p
        Next
        Return m
    End Function
    ''' <summary>
    ''' Returns the list itself, not a copy, so a caller that edits it changes this command's
    ''' vertices without moving the counter.
    ''' </summary>
    Friend Function getVertexList() As List(Of sVertexType)

        Return _vertices
    End Function
    ''' <summary>
    ''' n = -1 picks the last vertex. Removal happens only while the counter is above GetInt(1). A
    ''' bad index makes RemoveAt throw before the decrement, so the counter stays as it was, and it
    ''' is returned either way.
    ''' </summary>
    Friend Function removeVertex(Optional n As Long = -1) As Long

        Dim nn As Long
        If n = -1 Then
            nn = _vertices.Count - BinaryResources.GetInt(0)
        Else
            nn = n
        End If
        If _remaining > BinaryResources.GetInt(1) Then

            Try
                _vertices.RemoveAt(nn)
                _remaining -= BinaryResources.GetInt(0)

            Catch ex As Exception

            End Try
        End If
        Return _remaining


    End Function

    ''' <summary>
    ''' Cuts the list from index GetInt(1) on and sets the counter to GetInt(0). If the range is
    ''' invalid, the exception is swallowed before the assignment, leaving both untouched.
    ''' </summary>
    Friend Function repeatWithLast() As Long

        Try

            _vertices.RemoveRange(BinaryResources.GetInt(1), _vertices.Count - BinaryResources.GetInt(0))
            _remaining = BinaryResources.GetInt(0)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Clears the vertices and restores the starting counter; _anchor, offset and type are kept.
    ''' </summary>
    Friend Sub reset()

        _vertices.Clear()
        _remaining = BinaryResources.GetInt(1)


    End Sub

    ''' <summary>
    ''' IRREGULARSHAPE needs a counter of 3, MARKER any non-negative counter, and the other listed
    ''' commands 2. POL and ULTRASONICMEASURE are not listed, and any unmet threshold falls out of
    ''' the Select, so the function returns False, its default.
    ''' </summary>
    Friend Overridable Function isCompleted() As Boolean


        Select Case type
            Case COMMANDS.STEELPORTAL, COMMANDS.VECTORTEXT, COMMANDS.ARROWSYMBOL, COMMANDS.LINEADIMENSION, COMMANDS.ULTRASAONDE, COMMANDS.DRAWRECTANGLE, COMMANDS.FORMAVARIABILE
                If _remaining >= 2 Then
                    Return True
                End If
            Case COMMANDS.INCASTRO, COMMANDS.DEPTHPILE
                If _remaining >= 2 Then
                    Return True
                End If
            Case COMMANDS.BOREPROBATUBE, COMMANDS.ALIGNVERTEX
                If _remaining >= 2 Then
                    Return True
                End If
            Case COMMANDS.IRREGULARSHAPE
                If _remaining >= 3 Then
                    Return True

                End If

                Return False

            Case COMMANDS.MARKER
                If _remaining >= 0 Then
                    Return True
                End If

        End Select


    End Function
    Friend Sub draw(g As Graphics, d As baseclassDrawingUI)
        ' Dash lengths are divided by d.ViewState.Precision, tying them to the view's scale. Most
        ' cases sit in Try blocks, so a preview asked for before the needed vertex exists draws
        ' nothing instead of throwing.
        Dim mousePos As New sVertexType(d.Pointer.X, d.Pointer.Y, BinaryResources.GetDouble(8))

        Dim myPen As New Pen(Brushes.DarkCyan, BinaryResources.GetFloat(20))
        myPen.DashStyle = CType(BinaryResources.GetInt(16), Drawing2D.DashStyle)

        myPen.DashPattern = New Single() {BinaryResources.GetDouble(60) / d.ViewState.Precision, BinaryResources.GetDouble(60) / d.ViewState.Precision}
        Select Case type
            Case COMMANDS.DEPTHPILE

                Try

                    g.DrawLines(myPen, {_vertices(BinaryResources.GetInt(1)).convert2screenPointF, mousePos.convert2screenPointF})

                Catch ex As Exception

                End Try
            Case COMMANDS.DRAWRECTANGLE
                Select Case _remaining
                    Case BinaryResources.GetInt(0)
                        ' Min and Abs normalise corner and size, so dragging in any direction
                        ' gives a positive rectangle, and Y is flipped as in
                        ' getVertexListAsPointF. Example: stored vertex (2, 5) and pointer (6, 1)
                        ' give X 2, Y 1, W 4, H 4, drawn at (2, -5).
                        Dim X As Double = Math.Min(_vertices(BinaryResources.GetInt(1)).X, mousePos.X)
                        Dim Y As Double = Math.Min(_vertices(BinaryResources.GetInt(1)).Y, mousePos.Y)
                        Dim W As Double = Math.Abs(mousePos.X - _vertices(BinaryResources.GetInt(1)).X)
                        Dim H As Double = Math.Abs(_vertices(BinaryResources.GetInt(1)).Y - mousePos.Y)
                        Try

                            g.DrawRectangles(myPen, {New RectangleF(X, -Y - H, W, H)})

                        Catch ex As Exception

                        End Try
                End Select

            Case COMMANDS.STEELPORTAL
                Dim X As Double = mousePos.X
                Dim Y As Double = mousePos.Y
                Dim w As Double = _anchor.X
                Dim h As Double = _anchor.Y

                Try

                    g.DrawRectangles(myPen, {New RectangleF(X, -Y - h, w, h)})
                Catch ex As Exception

                End Try

            Case COMMANDS.POL
                ' Draws the polyline of the picked points when the array is longer than GetInt(0),
                ' then a rubber-band segment from the last vertex to the pointer.
                Dim P() As PointF = Me.getVertexListAsPointF
                If P.Length > BinaryResources.GetInt(0) Then
                    g.DrawLines(myPen, P)
                End If

                Try

                    g.DrawLine(myPen, _vertices(_vertices.Count - BinaryResources.GetInt(0)).convert2screenPointF, mousePos.convert2screenPointF)
                Catch ex As Exception

                End Try

            Case COMMANDS.ULTRASONICMEASURE
                Try

                    ' Draws a circle centred on the vertex at index GetInt(1) and passing through
                    ' the pointer: the bounding box starts at centre minus R, and its sides are R
                    ' times a resource factor.
                    Dim R As Double = _vertices(BinaryResources.GetInt(1)).distanceToVertex(mousePos)

                    g.DrawEllipse(myPen, New RectangleF(_vertices(BinaryResources.GetInt(1)).X - R, -_vertices(BinaryResources.GetInt(1)).Y - R, BinaryResources.GetDouble(11) * R, BinaryResources.GetDouble(11) * R))

                Catch ex As Exception

                End Try
            Case COMMANDS.ARROWSYMBOL
                Try

                    g.DrawLines(myPen, {_vertices(BinaryResources.GetInt(1)).convert2screenPointF, mousePos.convert2screenPointF})
                    ' A small circle marks the pointer end, its box offset and sized by resource
                    ' values.
                    g.DrawEllipse(myPen, New RectangleF(mousePos.X - BinaryResources.GetDouble(101), -mousePos.Y - BinaryResources.GetDouble(101), BinaryResources.GetFloat(3), BinaryResources.GetFloat(3)))
                Catch ex As Exception

                End Try

        End Select
        ' The pen is created on each call, so it is released here after the preview.
        myPen.Dispose()
    End Sub

End Class
