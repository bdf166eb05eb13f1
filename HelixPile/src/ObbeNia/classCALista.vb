' Defines three drawing helpers: a table whose grid lines and cell texts are generated from rows
' of strings, a block that groups entities and draws and bounds them as one, and a
' pointer-sensitive region backed by a filled hatch polygon. sTable caches its geometry in Lines
' and Texts and rebuilds them in render whenever _boundsDirty is set, which Move and renderToBlock
' both do. sSimpleBlock forwards drawing, moving and rotating to its child entities. sReactor is
' driven by repeated ManageHighlight calls, which recolor its hatch and record the hover and
' button state that draw consults.
Namespace ObbeNia

    ''' <summary>
    ''' Lines and Texts are derived from InsertionPoint, Rows, widths and heights; after changing
    ''' any of these, set _boundsDirty or the next Draw keeps the old layout.
    ''' </summary>
    Public Class sTable
        Inherits sEntityGeneric

        Friend Lines As New List(Of slineType)
        Friend Texts As New List(Of sTextType)
        Friend InsertionPoint As New sVertexType
        Friend TextHeight As Double = BinaryResources.GetDouble(17)
        Friend RowHeight As Double
        Friend width As Double = BinaryResources.GetDouble(359)
        Friend ColumnCount As Integer = BinaryResources.GetInt(3)
        Friend Alignment As Integer = 1
        Friend CellPadding As Double = BinaryResources.GetDouble(9)
        Friend HeaderText As String
        Friend ShowBackground As Boolean = True
        Friend FillColorIndex As Integer = BinaryResources.GetInt(18)
        Friend FillAlpha As Integer = BinaryResources.GetInt(54)
        Friend AlignRightColumns As Boolean = True
        Friend DrawGridLines As Boolean = True
        Friend Rows As New List(Of String())

        ''' <summary>
        ''' RowHeight is derived once here from txtHeight, so assigning TextHeight later does not
        ''' change it. A Nothing header leaves HeaderText unset, which render and getHeight treat as
        ''' no header band.
        ''' </summary>
        Sub New(insPoint As sVertexType, txtHeight As Double, totalWidth As Double, columns As Integer, Optional ByVal header As String = Nothing, Optional ByVal lay As String = "0", Optional ByVal col As String = "ByLayer")
            MyBase.New("table", "table")
            Me.InsertionPoint = insPoint
            Me.TextHeight = txtHeight
            RowHeight = TextHeight * BinaryResources.GetDouble(83)
            width = totalWidth
            ColumnCount = columns
            If header IsNot Nothing Then Me.HeaderText = header

            layer = lay
            color = col
        End Sub

        Friend Sub addRow(a As String())
            Rows.Add(a)
        End Sub

        ''' <summary>
        ''' Rows.Count times RowHeight, plus one header band of RowHeight times a fixed factor when
        ''' HeaderText is set; for example 3 rows at RowHeight 5 give 15 before the header band, and
        ''' no rows and no header give zero.
        ''' </summary>
        Friend Function getHeight() As Double
            Dim myOutput As Double = (Rows.Count) * RowHeight
            If HeaderText IsNot Nothing Then myOutput += RowHeight * BinaryResources.GetDouble(51)
            Return myOutput
        End Function

        Friend Overrides Function Draw(ByRef surf As Graphics, ByRef caller As classEntitiesCollection, ByRef baseScale As Double) As Boolean
            Try
                ' Geometry is rebuilt only when marked dirty, so repeated frames reuse the cached
                ' lists.
                If _boundsDirty Then render()

                If ShowBackground Then
                    Dim insH As Double = getHeight()
                    ' The background is placed at the insertion point with Y negated and spans
                    ' width by getHeight().
                    surf.FillRectangle(caller.getBrushFromColor(Me.FillColorIndex, "ByLayer", Me.FillAlpha), New RectangleF(CSng(InsertionPoint.X), CSng(-InsertionPoint.Y), width, insH))
                End If


                If DrawGridLines Then
                    For Each i In Lines
                        i.Draw(surf, caller, baseScale)
                    Next
                End If


                For Each t In Texts
                    t.Draw(surf, caller, baseScale)
                Next
            Catch ex As Exception
                ' Any exception abandons the rest of this frame and rebuilds the geometry for the
                ' next Draw.
                render()
            End Try
        End Function

        ''' <summary>
        ''' startPoint lets renderToBlock lay the table out elsewhere without changing
        ''' InsertionPoint.
        ''' </summary>
        Private Sub render(Optional ByVal startPoint As sVertexType = Nothing)
            Dim ip As sVertexType
            If startPoint IsNot Nothing Then
                ip = startPoint
            Else
                ip = InsertionPoint
            End If
            ' Emptying both lists first makes each render replace, not append, geometry.
            Lines.Clear()
            Texts.Clear()

            ' The row height also serves as each cell text's left inset below.
            Dim h As Double = RowHeight 'interline

            Dim wList(ColumnCount + 1) As Object
            ' wList holds each column's left offset from the table's left edge, with index
            ' ColumnCount at the right edge. For example, width 200 and 4 columns give wUnit 50
            ' and offsets 0, 50, 100, 150, 200.
            Dim wUnit As Double = width / ColumnCount
            For i = 0 To ColumnCount
                wList(i) = wUnit * i
            Next
            ' iniPtVer marks the top-left corner of the body rows; without a header it coincides
            ' with ip.
            Dim iniPtVer As New sVertexType(ip.X, ip.Y, BinaryResources.GetDouble(8))

            'Disegno Intestazione Tabella
            If HeaderText IsNot Nothing Then
                'Disegno Titolo Tabella

                Lines.Add(New slineType(ip.X, ip.Y, ip.X + width, ip.Y, layer, color))

                ' With a header, the body starts one header band lower, by the same amount
                ' getHeight adds.
                iniPtVer = New sVertexType(ip.X, ip.Y - RowHeight * BinaryResources.GetDouble(51), BinaryResources.GetDouble(8))

                Dim nt As New sTextType(HeaderText, ip.X + width / BinaryResources.GetDouble(11), ip.Y - TextHeight * BinaryResources.GetDouble(52), TextHeight * BinaryResources.GetDouble(51), BinaryResources.GetFloat(20), layer, color)
                nt.Alignment = BinaryResources.GetInt(21)
                Texts.Add(nt)
            End If

            ' The body's bottom-left corner, Rows.Count row heights below iniPtVer.
            Dim endPtVer As New sVertexType(iniPtVer.X, iniPtVer.Y - Rows.Count * RowHeight, BinaryResources.GetDouble(8))
            Dim lh As New slineType(iniPtVer.X, iniPtVer.Y, iniPtVer.X + width, iniPtVer.Y, layer, color)
            ' lv starts at ip, the table's very top, so the left border also spans the header
            ' band.
            Dim lv As New slineType(ip, endPtVer, layer, color)

            'Disegno le linee Orizzontali a multipli di interline
            Lines.Add(lh)
            Lines.Add(lv)
            For r As Integer = 1 To Rows.Count
                ' One offset copy of lh per row, giving Rows.Count + 1 horizontal lines with lh;
                ' for 3 rows the offsets are RowHeight times 1, 2 and 3.
                Lines.Add(lh.calcOffset(RowHeight * r))
            Next

            'Disegno le linee Verticali ai wList
            For c As Integer = 1 To ColumnCount
                ' Each divider is lv offset by the column's right-edge distance. Interior dividers
                ' get their first vertex moved to the body's top so they stay out of the header,
                ' while the last keeps lv's full height and closes the right border.
                Dim newa As slineType = lv.calcOffset(-wList(c))
                If c <> ColumnCount Then
                    newa.Vertices(0).Y = iniPtVer.Y
                End If
                Lines.Add(newa)
            Next

            'Disegno testo
            For r As Integer = 0 To Rows.Count - 1
                Dim aRiga As String() = Rows(r)

                ' The cell count comes from each row's own array, so rows may differ in length.
                For c As Integer = 0 To Rows(r).GetLength(0) - 1
                    ' Default position: the column's left edge plus the RowHeight inset, a fixed
                    ' fraction of TextHeight below the row's top.
                    Dim newT As New sTextType(aRiga(c), iniPtVer.X + wList(c) + h, iniPtVer.Y - RowHeight * r - TextHeight * BinaryResources.GetDouble(51), TextHeight, BinaryResources.GetFloat(20), layer, color)
                    Try
                        If AlignRightColumns Then
                            ' Repositions the text by a fixed fraction of the column's width from
                            ' its left edge and changes its alignment; if this throws, the
                            ' exception is ignored and the default position stays.
                            newT.Position.X = iniPtVer.X + wList(c) + (wList(c + 1) - wList(c)) / BinaryResources.GetInt(3)
                            newT.Alignment = BinaryResources.GetInt(21)
                        End If
                    Catch ex As Exception

                    End Try

                    Texts.Add(newT)
                Next


            Next

            ' Clearing the flag lets Draw reuse the lists until Move or renderToBlock marks them
            ' dirty again.
            _boundsDirty = False
        End Sub

        Friend Function renderToBlock(ByRef caller As classEntitiesCollection, insPtVer As sVertexType) As classEntitiesCollection
            ' Renders at insPtVer, then marks dirty so the next Draw re-renders at InsertionPoint
            ' instead of showing this placement.
            render(insPtVer)
            _boundsDirty = True
            For Each l In Lines
                caller.addLine(l)
            Next
            For Each t In Texts
                caller.addLabel(t)
            Next

            Return caller
        End Function

        Friend Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
            InsertionPoint.move(dx, dy, dz)
            _boundsDirty = True
        End Sub


    End Class


    ''' <summary>
    ''' Children live in Entities and are drawn, bounded, moved and rotated as a group.
    ''' </summary>
    Public Class sSimpleBlock
        Inherits sEntityGeneric


        Friend Const SegmentCount As Integer = 5

        Friend Label As String
        Friend MinCorner As New sVertexType(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        Friend MaxCorner As New sVertexType(BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
        Friend Tolerance As Double = BinaryResources.GetDouble(8)
        Friend Entities As New List(Of sEntityGeneric)
        Friend BasePoint As New sVertexType


        Sub New(Optional ByVal lay As String = "0", Optional ByVal col As String = "ByLayer")
            MyBase.New("simpleblock", "blocco generico con drawString")

            layer = lay
            color = col
        End Sub


        ''' <summary>
        ''' The entity passed in is stored and returned as is; unless dontMove is True its layer is
        ''' first overwritten with the block's layer.
        ''' </summary>
        Friend Function addEntity(ByRef a As sEntityGeneric, Optional ByVal dontMove As Boolean = False) As sEntityGeneric
            If dontMove = False Then a.layer = layer
            Entities.Add(a)

            Return a
        End Function

        Friend Function importFromSimpleBlock(ByRef a As sSimpleBlock, Optional ByVal dontMove As Boolean = False) As sSimpleBlock
            ' Appends every entity of the source block as the same reference, leaving the source
            ' list unchanged.
            For Each e In a.Entities
                If dontMove = False Then e.layer = layer
                Entities.Add(e)
            Next

            Return Me
        End Function


        Friend Overrides Function Draw(ByRef surf As Graphics, ByRef caller As classEntitiesCollection, ByRef baseScale As Double) As Boolean
            Try
                ' An exception from any child ends the loop silently, so later children are
                ' skipped for that frame.
                For Each x In Entities
                    x.Draw(surf, caller, baseScale)
                Next
            Catch ex As Exception
            End Try
        End Function

        Function addRectangle(x As Double, y As Double, width As Double, height As Double, Optional layerName As String = "0") As sPolylineType
            Dim myOutput As New sPolylineType(layerName)

            ' Corners run (x, y), (x + width, y), (x + width, y + height), (x, y + height), and
            ' closed joins the last to the first. Because addEntity runs with dontMove False, the
            ' polyline's layer ends up as the block's layer.
            myOutput.addVertex(New sVertexType(x, y))
            myOutput.addVertex(New sVertexType(x + width, y))
            myOutput.addVertex(New sVertexType(x + width, y + height))
            myOutput.addVertex(New sVertexType(x, y + height))
            myOutput.closed = True

            addEntity(myOutput)

            Return myOutput
        End Function

        ''' <summary>
        ''' Recupera il Bounding Box Esterno.
        ''' </summary>
        Public Overrides Function getBoundBox() As RectangleF
            ' Starts with a large minimum and a negative maximum so the first child's box replaces
            ' them. For example, child boxes (0, 0, 10, 5) and (8, -2, 4, 4) give (0, -2, 12, 7),
            ' which is also stored in boundBox; with no children the base bound is returned.
            Dim calcBoundBox As Boolean = False
            Dim minx As Double = BinaryResources.GetInt(1384)
            Dim maxX As Double = -BinaryResources.GetInt(1384)
            Dim miny As Double = BinaryResources.GetInt(1384)
            Dim maxy As Double = -BinaryResources.GetInt(1384)
            For Each e In Entities
                Dim newBB = e.getBoundBox
                recalcBound(minx, maxX, miny, maxy, newBB)
                calcBoundBox = True
            Next

            If calcBoundBox Then
                boundBox = New RectangleF(minx, miny, maxX - minx, maxy - miny)
                Return boundBox
            Else
                Return MyBase.getBoundBox()
            End If
        End Function

        ''' <summary>
        ''' Widens the running extremes to include newBB's left, right, top and bottom edges.
        ''' </summary>
        Private Sub recalcBound(ByRef minx As Double, ByRef maxx As Double, ByRef miny As Double, ByRef maxy As Double, newBB As RectangleF)
            minx = Math.Min(minx, newBB.X)
            maxx = Math.Max(maxx, newBB.X + newBB.Width)
            miny = Math.Min(miny, newBB.Y)
            maxy = Math.Max(maxy, newBB.Y + newBB.Height)
        End Sub

        Friend Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
            ' Shifts only MinCorner; moveAll is the call that moves each child.
            Me.MinCorner.move(dx, dy, dz)
        End Sub

        Friend Sub moveAll(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
            For Each e In Entities
                e.Move(dx, dy, dz)
            Next
        End Sub

        Friend Sub rotateAll(a As Double)
            For Each e In Entities
                ' Each child rotates by a degrees through its own rotateDeg.
                e.rotateDeg(a)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Ogni reattore ha un suo bordo che lo rappresenta e che appare come un poligono, delimitato da un insieme di vertici.
    ''' </summary>
    Public Class sReactor

        ''' <summary>
        ''' _hatch is both the visible shape and the hit-test region; recoloring sets its color and
        ''' _patternName together.
        ''' </summary>
        Private _hatch As sHatchType
        Public ColorActive As Integer = BinaryResources.GetInt(387)
        Public ColorInactive As Integer = BinaryResources.GetInt(324)
        Public ColorPointerOver As Integer = BinaryResources.GetInt(16)
        Public ColorPointerClicked As Integer = BinaryResources.GetInt(2)
        Public flagDraw As Boolean = True
        Public flagOnlyDrawOnMouseOver As Boolean = False
        Public isActive As Boolean = True

        Public Tag As String = "Nothing"
        Public ReactorType As String = "Nothing"

        Public MouseOverOnLastCheck As Boolean = False
        Public MouseDownOnLastCheck As Boolean = False


        Private Const StateNormal As Integer = 0
        Private Const StatePointerOver As Integer = 1
        Private Const StatePointerClicked As Integer = 2

        Public Sub New()
            ' A new reactor starts as a closed, solid-filled, bordered shape in the active color.
            _hatch = New sHatchType("pointerRectangle", "pointerRectangle") With {._solidFill = True,
                .color = ColorActive,
                ._patternName = ColorActive,
                ._patternColorIndex = BinaryResources.GetInt(1582),
                .layer = TextDecoder.Decode("", 58675),
                .ShowBorder = True,
                .closed = True
            }
        End Sub

        Public Sub New(reactorTag As String)
            Me.New()
            Me.Tag = reactorTag
        End Sub

        Public Sub New(reactorTag As String, ByRef verList As List(Of sVertexType))
            ' Me.New() runs first so _hatch exists before redefine fills its vertices.
            Me.New()
            Me.Tag = reactorTag
            redefine(verList)
        End Sub

        ''' <summary>
        ''' isActive also gates isPointerInside and ManageHighlight, so an inactive reactor is never
        ''' hit.
        ''' </summary>
        Public Sub SetActive(newState As Boolean)
            If newState Then
                isActive = True
                _hatch.color = ColorActive
                _hatch._patternName = ColorActive
            Else
                isActive = False
                _hatch.color = ColorInactive
                _hatch._patternName = ColorInactive
            End If
        End Sub

        ''' <summary>
        ''' Any value other than the over and clicked states restores ColorActive, even on an
        ''' inactive reactor.
        ''' </summary>
        Public Sub SetHighlight(newState As Integer)
            If newState = StatePointerOver Then
                _hatch.color = ColorPointerOver
                _hatch._patternName = ColorPointerOver
            ElseIf newState = BinaryResources.GetInt(3) Then
                _hatch.color = ColorPointerClicked
                _hatch._patternName = ColorPointerClicked
            Else
                _hatch.color = ColorActive
                _hatch._patternName = ColorActive
            End If

        End Sub

        Public Function GetInternalHatch() As sHatchType
            Return _hatch
        End Function


        Public Sub redefine(ByRef vertexlist As List(Of sVertexType))
            ' Replaces the old outline with the given vertices and re-closes the shape.
            _hatch.vertex.Clear()
            _hatch.addVertexArray(vertexlist)
            _hatch.closed = True
        End Sub

        Public Sub redefine(ByRef vertexlist As List(Of sPolylineVertexType))
            _hatch.vertex.Clear()
            _hatch.addVertexArray(vertexlist)
            _hatch.closed = True
        End Sub

        Public Sub draw(ByRef surf As Graphics, ByRef caller As classEntitiesCollection, ByRef baseScale As Double)
            If flagDraw = False Then Exit Sub
            ' Hover visibility follows the state stored by the last ManageHighlight call, not the
            ' current pointer.
            If flagOnlyDrawOnMouseOver And MouseOverOnLastCheck = False Then Exit Sub


            _hatch.Draw(surf, caller, baseScale)

        End Sub

        Public Function isPointerInside(ByRef ver As sVertexType) As Boolean
            If isActive Then
                Return _hatch.containsVertex(ver)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Restituisce se il puntatore è all'interno e se è cambiato state dall'ultima volta che è stata chiamata la funzione.
        ''' </summary>
        Public Function ManageHighlight(ByRef ver As sVertexType, mouseDown As Boolean) As Tuple(Of Boolean, Boolean)
            If isActive Then
                Dim currState As Boolean = isPointerInside(ver)
                ' A change is reported when either the inside test or the button differs from the
                ' previous call. For example, after (outside, up), inside with button up returns
                ' (True, True), the same input again (True, False), and pressing the button (True,
                ' True).
                Dim stateChanged As Boolean = currState Xor MouseOverOnLastCheck

                stateChanged = stateChanged Or (mouseDown Xor MouseDownOnLastCheck)


                If currState Then
                    If mouseDown Then
                        SetHighlight(BinaryResources.GetInt(3))
                    Else
                        SetHighlight(StatePointerOver)
                    End If
                Else
                    SetHighlight(StateNormal)
                End If

                ' These feed the next call's change test and the hover check in draw.
                MouseOverOnLastCheck = currState
                MouseDownOnLastCheck = mouseDown

                Return New Tuple(Of Boolean, Boolean)(currState, stateChanged)
            Else
                ' Resetting while inactive makes the first inside check after reactivation report
                ' a change.
                MouseOverOnLastCheck = False
                MouseDownOnLastCheck = False

                Return New Tuple(Of Boolean, Boolean)(False, False)
            End If
        End Function


    End Class

End Namespace
