' Holds the entities of one drawing or block in one list per kind plus a catch-all list, together
' with a layer table keyed by name. It renders, moves, rotates and measures these entities as one
' set. Each add method registers the entity's layer before storing it, so the layer lookups made
' by shouldDraw and the pen and brush helpers find an entry for entities that came in through
' them. drawGDI calls the per-kind draw passes in a fixed back-to-front order, and each entity
' draws itself by calling back into this class for pens, brushes, fonts and dash patterns. Layers
' can be seeded from a delimited text file or from another list or collection, and reactors raise
' events when checkReactors sees the pointer change their state.
Namespace ObbeNia
Public Class classEntitiesCollection

    'the collection is an entity of a block
    Friend _useDefaultLayerName As Boolean = False

    'default layer name
    Friend _defaultLayerName As String = "0"

    'col of entities
    Friend _entities As List(Of sEntityGeneric) = New List(Of sEntityGeneric)
    ''' <summary>
    ''' Reactors are kept apart from the entities: drawGDI paints them last and only when
    ''' _showReactors is set, checkReactors tests them against the pointer, and they are found or
    ''' removed by Tag, first match only.
    ''' </summary>
    Friend _reactors As List(Of sReactor) = New List(Of sReactor)

    'lists of different types of entities
    Friend _topoPoints As List(Of sTopoPointType) = New List(Of sTopoPointType)
    ''' <summary>
    ''' Most typed lists are drawn through shouldDraw, which filters by layer state; the topographic
    ''' points and the catch-all _entities are drawn without that check.
    ''' </summary>
    Friend _points As List(Of sPointType) = New List(Of sPointType)
    Friend _lines As List(Of slineType) = New List(Of slineType)
    Friend _polylines As List(Of sPolylineType) = New List(Of sPolylineType)
    Friend _hatches As List(Of sHatchType) = New List(Of sHatchType)
    Friend _texts As List(Of sTextType) = New List(Of sTextType)
    Friend _arcs As List(Of sArcType) = New List(Of sArcType)
    Friend _blockReferences As List(Of sBlockReference) = New List(Of sBlockReference)
    Friend _circles As List(Of sCircleType) = New List(Of sCircleType)
    Friend _linearDimensions As List(Of sLinearDimension) = New List(Of sLinearDimension)
    Friend _angularDimensions As List(Of sAngularDimension) = New List(Of sAngularDimension)
    Friend _tables As List(Of sTable) = New List(Of sTable)
    ''' <summary>
    ''' Simple blocks hold their own inner entities, so moveAll and rotateAll call both the block's
    ''' own transform and its moveAll or rotateAll for the contents.
    ''' </summary>
    Friend _simpleBlocks As List(Of sSimpleBlock) = New List(Of sSimpleBlock)

    'Collection
    Friend layers As Collection = New Collection
    ' Alpha that a viewport's filled background and its name take from getBrushFromColor (sViewport.Draw);
    ' no file gives them: the opaque value that getBrushFromColor itself defaults to.
    Friend layerIndex_backGround As Integer = 255
    Friend layerIndex_sheets As Integer = 255

    'flags
    Friend _showBoundBoxes As Boolean = False
    ''' <summary>
    ''' Gates drawReactors inside drawGDI.
    ''' </summary>
    Friend _showReactors As Boolean = False
    ''' <summary>
    ''' When False, checkReactors returns False without asking any reactor.
    ''' </summary>
    Friend _highlightReactors As Boolean = True
    Friend Property UseFilledHatches As Object = True
    Friend Property ExplodeBlocks As Object = True
    Friend Property ShowTopoPointLabels As Object = False

    ''' <summary>
    ''' Used by getFont only while no private font file has loaded.
    ''' </summary>
    Friend Property FallbackFontName As String = "Arial"
    'fonts
    Friend _privateFonts As Drawing.Text.PrivateFontCollection = New Drawing.Text.PrivateFontCollection()
    ''' <summary>
    ''' Set True after the first successful AddFontFile and never reset, so getFont uses the private
    ''' family from then on.
    ''' </summary>
    Private _privateFontFound As Boolean = False

    ''' <summary>
    ''' Seeds the layer table with layer "0" so the default layer name resolves before any entity
    ''' adds it; the names and colors arrays are paired by index, so a new seed layer needs an entry
    ''' in both.
    ''' </summary>
    Public Sub New()
        Dim layersNamesList As String() = {"0"}
        Dim layersColorList As Integer() = {19}
        For i As Integer = 0 To layersNamesList.Length - 1
            Dim n_lay As New sLayerClass
            n_lay.name = layersNamesList(i)
            n_lay.acadColor = layersColorList(i)
            ' The key is the layer name; Collection keys ignore letter case, so names differing
            ' only in case map to one layer.
            layers.Add(n_lay, n_lay.name)
        Next
    End Sub
    'fonts
    Friend Sub addPrivateFont(ByVal a As String)
        ' A missing or unreadable file makes AddFontFile throw; the exception is swallowed, so the
        ' flag keeps its earlier value and getFont goes on with whatever it used before.
        Try
            Me._privateFonts.AddFontFile(a)
            _privateFontFound = True

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The size arrives untyped and is converted with CSng, so a numeric string works too; the unit
    ''' is points, the Font default, and GDI+ rejects a size of zero or below with an exception.
    ''' </summary>
    Friend Function getFont(ByVal a) As Drawing.Font
        Dim f_font As Drawing.Font
        If _privateFontFound Then
            ' Only the first entry of Families is ever used, whichever file supplied it.
            f_font = New Drawing.Font(_privateFonts.Families(0), CSng(a), Drawing.FontStyle.Regular)
        Else
            f_font = New Drawing.Font(FallbackFontName, CSng(a), Drawing.FontStyle.Regular)
        End If

        Return f_font
    End Function

    'calcula propiedades del objeto. Esta función de debería mover a una clase de GDI+
    Public Function getPenFromAttributes(ByVal ent As sEntityGeneric, ByVal baseScale As Double) As Drawing.Pen
        ' Builds the stroke for one entity: width from the entity or its layer scaled by
        ' baseScale, color from the entity or its layer, then the dash pattern. With
        ' _useDefaultLayerName set, by-layer values come from _defaultLayerName instead of the
        ' entity's layer; either way getLayer is called without creation, so the layer has to be
        ' in the table already.
        Dim retPen As Drawing.Pen
        'get color
        Dim sColor As String
        Dim iDXFcolor As Integer
        Dim lWeight As Single
        Dim r_scale As Single
        'color
        sColor = ent.color
        iDXFcolor = Val(ent.color)
        'lineweight
        r_scale = 33.0F
        lWeight = 20.0F
        'lineweight
        If ent.lineWeight = -1 Then
            Dim lay As sLayerClass
            If Not _useDefaultLayerName Then
                lay = getLayer(ent.layer, False)
            Else
                lay = getLayer(Me._defaultLayerName, False)
            End If
            lWeight = CSng(lay.lineWeight / r_scale / baseScale) 'we set the linewweight to be constant
        ElseIf ent.lineWeight > 70 Then
            lWeight = CSng(ent.lineWeight / r_scale / baseScale)
        End If

        ' Empty, "bylayer" and "byblock" all resolve to the layer color.
        If sColor = "" Or sColor = "bylayer" Or sColor = "byblock" Then
            Dim lay As sLayerClass
            If Not _useDefaultLayerName Then
                lay = getLayer(ent.layer, False)
            Else
                lay = getLayer(Me._defaultLayerName, False)
            End If
            retPen = New Drawing.Pen(lay.getColor(), lWeight)
        Else
            ' Any other color string is read as an integer color index, converted by CInt and
            ' mapped through DxfColors.
            retPen = New Drawing.Pen(DxfColors.getDXFcolor(CInt(sColor)), lWeight)
        End If

        'checks if the entity is configured to use dash or not and set the pattern
        applyDashPattern(retPen, ent)

        Return retPen
    End Function
    ''' <summary>
    ''' Returns True when the pen is left solid and False when a dash was applied. A "bylayer" line
    ''' type reads the entity's own layer even when _useDefaultLayerName is set, and a layer flagged
    ''' with flagDefaultLinetype short-circuits to solid.
    ''' </summary>
    Public Function applyDashPattern(ByVal drPen As Drawing.Pen, ByVal ent As sEntityGeneric) As Boolean
        'checks if the entity is configured to use dash or not and set the pattern
        Dim usedLT As String
        If ent.lineType = "bylayer" Then
            If getLayer(ent.layer, False).flagDefaultLinetype Then
                Return True
            Else
                usedLT = getLayer(ent.layer, False).linetype
            End If
        Else
            usedLT = ent.lineType
        End If
        ' Only "continuous" stays solid; every other name, unknown ones included, gets the same
        ' 3-on 9-off dash, and GDI+ measures these entries in multiples of the pen width, so the
        ' gaps grow with thicker pens.
        If usedLT = "continuous" Then
            Return True
        Else
            drPen.DashPattern = {3.0F, 9.0F}
            drPen.DashStyle = Drawing.Drawing2D.DashStyle.Custom
            Return False
        End If

    End Function
    ''' <summary>
    ''' Fills with the given color or the layer color at the given alpha, 0 transparent to 255
    ''' opaque. Unlike the pen path it indexes layers directly rather than through getLayer, so an
    ''' unknown layer name makes the Collection raise an error instead of yielding Nothing.
    ''' </summary>
    Public Function getBrushFromColor(ByVal col As String, ByVal lyr As String, Optional ByVal alpha As Integer = 255) As Drawing.Brush
        'get color
        Dim retBrush As Drawing.Brush

        If col = "" Or col = "bylayer" Or col = "byblock" Then
            Dim lay As sLayerClass

            If Not _useDefaultLayerName Then
                lay = layers(lyr)
            Else
                lay = layers(Me._defaultLayerName)
            End If
            retBrush = New Drawing.SolidBrush(Drawing.Color.FromArgb(alpha, lay.getColor()))
        Else
            retBrush = New Drawing.SolidBrush(Drawing.Color.FromArgb(alpha, DxfColors.getDXFcolor(CInt(col))))
        End If
        Return retBrush
    End Function
    Public Function getTextureBrushFromAttributes(ByVal ent As sHatchType, Optional ByVal baseScale As Double = 1.0) As Drawing.TextureBrush
        'get color
        Dim sColor As Integer
        Dim iDXFcolor As Integer
        'type
        Dim sType As String
        Dim txtColor As Drawing.Color

        sColor = ent._patternColorIndex
        sType = ent._patternFileName
        'color
        iDXFcolor = ent._patternName
        txtColor = DxfColors.getDXFcolor(iDXFcolor)

        'retornamos el brush
        Dim retTexBru As Drawing.TextureBrush
        ' FromArgb takes _patternColorIndex as the alpha here, so that value must lie between 0
        ' and 255 or FromArgb throws.
        Dim retPen As New Drawing.Pen(Drawing.Color.FromArgb(sColor, txtColor))
        Dim scaleSize As Double
        'texture brush
        retTexBru = New Drawing.TextureBrush(getTextureFromName(sType, retPen))
        'scale
        If ent._associative Then
            scaleSize = ent._patternScale / baseScale
        Else
            scaleSize = ent._patternScale
        End If
        retTexBru.ScaleTransform(CSng(scaleSize), CSng(scaleSize))

        Return retTexBru
    End Function
    ''' <summary>
    ''' Every pattern is drawn on a fresh transparent 42 by 42 bitmap that a texture brush tiles, so
    ''' strokes reaching the edge meet the next tile. Any name other than "DOTS" and "MASONRY" gets
    ''' a diagonal cross.
    ''' </summary>
    Public Function getTextureFromName(ByVal name As String, ByVal drPen As Drawing.Pen) As Drawing.Bitmap
        Dim retBmp As Drawing.Bitmap = New Drawing.Bitmap(42, 42)
        Dim pGraph As Drawing.Graphics = Drawing.Graphics.FromImage(retBmp)
        Select Case name
            Case "DOTS"
                ' A full corner-to-corner diagonal, so tiled copies join into continuous diagonal
                ' lines.
                pGraph.DrawLine(drPen, 42, 42, 0, 0)
            Case "MASONRY"
                pGraph.DrawPolygon(drPen, {New Point(24, 3), New Point(27, 15), New Point(25, 17)})
                pGraph.DrawLine(drPen, New Point(3, 24), New Point(15, 26))
            Case Else
                pGraph.DrawLine(drPen, 5, 5, 26, 26)
                pGraph.DrawLine(drPen, 26, 5, 5, 26)
        End Select
        Return retBmp
    End Function
    'bound box of all entities
    Friend Function getBoundBox() As RectangleF
        'config
        Dim f_retRectF As Boolean = False
        ' Unions the boxes of lines, polylines, hatches, topographic points, circles, simple
        ' blocks and the catch-all entities into one rectangle.
        Dim f_retRect As RectangleF
        Dim maxX1 As Double
        Dim maxY1 As Double
        Dim maxX2 As Double
        Dim maxY2 As Double
        ' The extremes start at +1384 and -1384 rather than at the first box, so the seeds take
        ' part in the union: one box at (0,0) sized 10 by 10 gives (0,0,10,10), but a box starting
        ' at x 2000 still yields a left edge of 1384.
        Dim offset As Integer = 1384
        maxX1 = offset
        maxY1 = offset
        maxX2 = -offset
        maxY2 = -offset
        'get the bound box for each entity
        'line
        For Each dr_line As slineType In Me._lines
            f_retRect = dr_line.getBoundBox()
            ' Arguments go in min X, max X, min Y, max Y order, matching recalcBound's a, b, c and
            ' d.
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'polylines
        For Each dr_pline As sPolylineType In Me._polylines
            f_retRect = dr_pline.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'hatches
        For Each dr_hat As sHatchType In Me._hatches
            f_retRect = dr_hat.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'topographic points
        For Each dr_p As sTopoPointType In Me._topoPoints
            f_retRect = dr_p.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'circles
        For Each dr_o As sCircleType In Me._circles
            f_retRect = dr_o.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'simple blocks
        For Each dr_sb As sSimpleBlock In Me._simpleBlocks
            f_retRect = dr_sb.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'all entities
        For Each ent As sEntityGeneric In Me._entities
            f_retRect = ent.getBoundBox()
            recalcBound(maxX1, maxX2, maxY1, maxY2, f_retRect)
            f_retRectF = True
        Next
        'if there is some objectsin the collection draw a bound box
        If f_retRectF Then
            Return New RectangleF(CSng(maxX1), CSng(maxY1), CSng(maxX2 - maxX1), CSng(maxY2 - maxY1))
        Else
            Return New RectangleF(0, 0, 0, 0)
        End If
    End Function
    ''' <summary>
    ''' Grows the four running extremes in place through ByRef so they cover e; they only widen,
    ''' never shrink.
    ''' </summary>
    Private Sub recalcBound(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByVal e As RectangleF)
        a = Math.Min(a, e.X)
        b = Math.Max(b, e.X + e.Width)
        c = Math.Min(c, e.Y)
        d = Math.Max(d, e.Y + e.Height)
    End Sub
    ''' <summary>
    ''' Nothing is never drawn. The layer is looked up without creation, so the entity's layer must
    ''' already be in the table, which the add methods see to for entities added through them.
    ''' </summary>
    Public Function shouldDraw(ByVal ent As sEntityGeneric) As Boolean
        Dim retBol As Boolean = False
        If Not IsNothing(ent) Then
            Dim f_lay As sLayerClass = getLayer(ent.layer, False)
            If f_lay.isLayerON And Not f_lay.isLayerFrozen Then
                retBol = True
            End If
        End If
        Return retBol
    End Function
    'moves
    Friend Sub moveAll(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' Every list gets the same offset, block references and the catch-all entities included,
        ' so all kinds stay aligned.
        For Each o As slineType In _lines
            o.Move(x, y, z)
        Next
        For Each o As sPolylineType In _polylines
            o.Move(x, y, z)
        Next
        For Each o As sBlockReference In _blockReferences
            o.Move(x, y, z)
        Next
        For Each o As sTextType In _texts
            o.Move(x, y, z)
        Next
        For Each o As sPointType In _points
            o.Move(x, y, z)
        Next
        For Each o As sArcType In _arcs
            o.Move(x, y, z)
        Next
        For Each o As sCircleType In _circles
            o.Move(x, y, z)
        Next
        For Each o As sTopoPointType In _topoPoints
            o.Move(x, y, z)
        Next
        For Each o As sHatchType In _hatches
            o.Move(x, y, z)
        Next
        For Each o As sSimpleBlock In _simpleBlocks
            o.Move(x, y, z)
            o.moveAll(x, y, z)
        Next
        For Each o As sLinearDimension In _linearDimensions
            o.Move(x, y, z)
        Next
        For Each o As sAngularDimension In _angularDimensions
            o.Move(x, y, z)
        Next
        For Each o As sTable In _tables
            o.Move(x, y, z)
        Next
        For Each o As sEntityGeneric In _entities
            o.Move(x, y, z)
        Next
    End Sub
    ''' <summary>
    ''' Overload taking the offset from a vertex, Z included.
    ''' </summary>
    Friend Sub moveAll(ByRef a As sVertexType)
        moveAll(a.X, a.Y, a.Z)
    End Sub
    'rotation
    Friend Sub rotateAll(ByVal a As Double)
        ' The same angle goes unchanged to every list, block references included; simple blocks
        ' turn both themselves and their contents.
        For Each o As slineType In _lines
            o.rotateDeg(a)
        Next
        For Each o As sPolylineType In _polylines
            o.rotateDeg(a)
        Next
        For Each o As sBlockReference In _blockReferences
            o.rotateDeg(a)
        Next
        For Each o As sTextType In _texts
            o.rotateDeg(a)
        Next
        For Each o As sPointType In _points
            o.rotateDeg(a)
        Next
        For Each o As sArcType In _arcs
            o.rotateDeg(a)
        Next
        For Each o As sCircleType In _circles
            o.rotateDeg(a)
        Next
        For Each o As sTopoPointType In _topoPoints
            o.rotateDeg(a)
        Next
        For Each o As sHatchType In _hatches
            o.rotateDeg(a)
        Next
        For Each o As sSimpleBlock In _simpleBlocks
            o.rotateDeg(a)
            o.rotateAll(a)
        Next
        For Each o As sLinearDimension In _linearDimensions
            o.rotateDeg(a)
        Next
        For Each o As sAngularDimension In _angularDimensions
            o.rotateDeg(a)
        Next
        For Each o As sTable In _tables
            o.rotateDeg(a)
        Next
        For Each o As sEntityGeneric In _entities
            o.rotateDeg(a)
        Next
    End Sub

    ''' <summary>
    ''' Draws back to front because GDI+ paints in call order: hatches first so their fills sit
    ''' under outlines, text and catch-all entities near the end, reactors on top.
    ''' </summary>
    Public Sub drawGDI(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState) 'Añade control de entidades visibles.

        'draw hatches
        drawHatches(surf, state)
        'draw polylines
        drawPolylines(surf, state)
        'draw topographic points
        If state.IsDragging Then drawTopoPoints(surf, state.Zoom, True, state.IsSelecting, False)
        'draw lines
        drawLines(surf, state)
        'draw arcs
        drawArcs(surf, state)
        'draw points
        drawPoints(surf, state)
        'draw circles
        drawCircles(surf, state)
        'draw dimensions(is a block actually)
        drawLinearDimensions(surf, state)
        'draw angular dimensions
        drawAngularDimensions(surf, state)
        'draw tables
        drawTables(surf, state)
        'draw simpleblocks
        drawSimpleBlocks(surf, state)
        'draw text
        If Not state.ShowGrid Then drawText(surf)
        'draw entities
        drawEntities(surf, state)
        'draw reactors
        If _showReactors Then drawReactors(surf, state)
    End Sub
    ''' <summary>
    ''' One Try wraps the whole loop, so an exception in one entity stops every entity after it for
    ''' this frame; these entities also skip the shouldDraw layer test.
    ''' </summary>
    Public Sub drawEntities(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        Try
            For Each ent As sEntityGeneric In _entities
                ent.Draw(surf, Me, state.Zoom)
            Next
        Catch ex As Exception
            Console.WriteLine("could not draw reactor") 'log Errors
        End Try
    End Sub
    ''' <summary>
    ''' Here the Try sits inside the loop, so a failing reactor is skipped and the rest still draw.
    ''' </summary>
    Public Sub drawReactors(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each rea As sReactor In _reactors
            Try
                rea.draw(surf, Me, state.Zoom)
            Catch ex As Exception
                Console.WriteLine("could not draw reactor") 'log Errors
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Same pattern as the other typed passes: layer filter through shouldDraw, then the entity
    ''' draws itself, using this collection for pens and brushes and the zoom as scale.
    ''' </summary>
    Public Sub drawPoints(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sPointType In _points
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    ''' <summary>
    ''' fsize is max(0.225, 4.5 / textscale), and labels with crosses are drawn only while it is
    ''' below 1, which happens when textscale exceeds 4.5; otherwise each point becomes a 3-unit
    ''' horizontal tick. Example: textscale 9 gives 0.5 and labels, textscale 2 gives 2.25 and
    ''' ticks. With f_drawPtNum False nothing is drawn.
    ''' </summary>
    Public Sub drawTopoPoints(ByRef surf As Drawing.Graphics, Optional ByVal textscale As Double = 1.0, Optional ByVal f_drawPtNum As Boolean = True, Optional ByVal f_drawPtHt As Boolean = True, Optional ByVal f_drawPtCode As Boolean = True)
        'variables for drawing both points in screen and print
        Dim fsize As Single
        If f_drawPtNum Then
            fsize = Math.Max(0.125 * 1.8, 2.5 * 1.8 / textscale)
            If fsize < 1 Then
                'textpen
                Dim pPen As System.Drawing.Pen = New Drawing.Pen(Drawing.Color.Yellow, 20)
                Dim crosssize As Double
                Dim fo_Size As Drawing.Font
                'crosssize
                crosssize = 16 / 2.0
                fo_Size = New Drawing.Font("Arial", fsize, Drawing.FontStyle.Regular)
                For Each dr_ob As sTopoPointType In _topoPoints
                    'dibujamos el punto si es visible
                    If surf.IsVisible(CSng(dr_ob.position.X), CSng(-dr_ob.position.Y)) Then
                        If dr_ob.is_Station Then
                            ' Name, height and code are stacked 95 / textscale apart around the
                            ' point, so their spacing shrinks as the scale grows.
                            surf.DrawString(dr_ob.name, fo_Size, Drawing.Brushes.Red, CSng(dr_ob.position.X), CSng(-dr_ob.position.Y - 95 / textscale)) 'name
                            surf.DrawString(dr_ob.position.Z.ToString, fo_Size, Drawing.Brushes.Red, CSng(dr_ob.position.X), CSng(-dr_ob.position.Y)) 'height
                        Else
                            surf.DrawString(dr_ob.name, fo_Size, Drawing.Brushes.GreenYellow, CSng(dr_ob.position.X), CSng(-dr_ob.position.Y - 95 / textscale)) 'name
                            ' Height is optional only for ordinary points; stations always show it
                            ' and never show a code.
                            If f_drawPtHt Then surf.DrawString(dr_ob.position.Z.ToString, fo_Size, Drawing.Brushes.Orange, CSng(dr_ob.position.X), CSng(-dr_ob.position.Y)) 'height
                            surf.DrawString(dr_ob.pcode, fo_Size, Drawing.Brushes.Blue, CSng(dr_ob.position.X), CSng(-dr_ob.position.Y + 95 / textscale)) 'code
                        End If
                        'pointcross
                        surf.DrawLine(pPen, dr_ob.position.convert2offsetScreenPointF(crosssize, crosssize), dr_ob.position.convert2offsetScreenPointF(-crosssize, -crosssize))
                        surf.DrawLine(pPen, dr_ob.position.convert2offsetScreenPointF(crosssize, -crosssize), dr_ob.position.convert2offsetScreenPointF(-crosssize, crosssize))
                    End If
                Next
            Else
                Dim pt1 As PointF
                Dim pt2 As PointF
                ' This branch ignores visibility and layer state and marks every point, red for
                ' stations and green-yellow otherwise.
                For i = 0 To Me._topoPoints.Count - 1
                    pt1 = Me._topoPoints(i).position.convert2screenPointF()
                    pt2 = pt1
                    pt2.X = pt2.X + 3
                    If Me._topoPoints(i).is_Station Then
                        surf.DrawLine(Drawing.Pens.Red, pt1, pt2)
                    Else
                        surf.DrawLine(Drawing.Pens.GreenYellow, pt1, pt2)
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub drawLines(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As slineType In _lines
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawLinearDimensions(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sLinearDimension In _linearDimensions
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawAngularDimensions(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sAngularDimension In _angularDimensions
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawTables(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sTable In _tables
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawSimpleBlocks(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sSimpleBlock In _simpleBlocks
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Bound boxes are drawn only for polylines, right after each visible one, and only while
    ''' _showBoundBoxes is set.
    ''' </summary>
    Public Sub drawPolylines(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sPolylineType In _polylines
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
                If _showBoundBoxes Then dr_ob.drawBoundBox(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawHatches(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sHatchType In _hatches
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawArcs(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sArcType In _arcs
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    Public Sub drawCircles(ByRef surf As Drawing.Graphics, ByRef state As classDisplayState)
        For Each dr_ob As sCircleType In _circles
            If shouldDraw(dr_ob) Then
                dr_ob.Draw(surf, Me, state.Zoom)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets ClearType grid fitting on surf, which stays in effect for whatever draws on the same
    ''' Graphics afterwards, and passes a fixed scale of 1.0 instead of the zoom.
    ''' </summary>
    Public Sub drawText(ByRef surf As Drawing.Graphics)
        surf.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        For Each txt As sTextType In _texts
            If shouldDraw(txt) Then
                txt.Draw(surf, Me, 1.0)
            End If
        Next
    End Sub

    'add methods
    Friend Function addEntity(ByRef a As sEntityGeneric) As sEntityGeneric
        ' Every add method first registers the layer by name, creating a default layer if the name
        ' is new, so shouldDraw and the pen lookups find it. The entity is appended with no
        ' duplicate check, so adding the same entity twice stores it twice.
        addLayer(a.layer)
        Me._entities.Add(a)
        Return a
    End Function
    Friend Function addReactor(ByRef a As sReactor) As sReactor
        ' Reactors register the layer of their internal hatch rather than a layer of their own.
        addLayer(a.GetInternalHatch.layer)
        Me._reactors.Add(a)
        Return a
    End Function
    Public Function addArc(ByRef ent As sArcType) As sArcType
        addLayer(ent.layer)
        Me._arcs.Add(ent)
        Return ent
    End Function
    Public Function addBlockRef(ByRef ent As sBlockReference) As sBlockReference
        addLayer(ent.layer)
        Me._blockReferences.Add(ent)
        Return ent
    End Function
    Public Function addCircle(ByRef ent As sCircleType) As sCircleType
        addLayer(ent.layer)
        Me._circles.Add(ent)
        Return ent
    End Function
    Public Function addLine(ByRef ent As slineType) As slineType
        addLayer(ent.layer)
        Me._lines.Add(ent)
        Return ent
    End Function
    Public Function addPolyline(ByRef ent As sPolylineType) As sPolylineType
        addLayer(ent.layer)
        Me._polylines.Add(ent)
        Return ent
    End Function
    Public Function addLinearDimension(ByRef ent As sLinearDimension) As sLinearDimension
        addLayer(ent.layer)
        Me._linearDimensions.Add(ent)
        Return ent
    End Function
    Public Function addAngularDimension(ByRef ent As sAngularDimension) As sAngularDimension
        addLayer(ent.layer)
        Me._angularDimensions.Add(ent)
        Return ent
    End Function
    Public Function addTable(ByRef ent As sTable) As sTable
        addLayer(ent.layer)
        Me._tables.Add(ent)
        Return ent
    End Function
    Public Function addSimpleBlock(ByRef ent As sSimpleBlock) As sSimpleBlock
        addLayer(ent.layer)
        Me._simpleBlocks.Add(ent)
        Return ent
    End Function
    ''' <summary>
    ''' Nothing lists and Nothing items are skipped; each remaining block goes through
    ''' addSimpleBlock so its layer is registered.
    ''' </summary>
    Public Function importSimpleblocksFromList(ByRef sbList As List(Of sSimpleBlock)) As List(Of sSimpleBlock)
        'add simpleblocks from collection in a .dfx file
        If Not sbList Is Nothing Then
            For Each ent As sSimpleBlock In sbList
                If Not ent Is Nothing Then
                    Me.addSimpleBlock(ent)
                End If
            Next
        End If
    End Function
    Public Function addHatch(ByRef ent As sHatchType) As sHatchType
        addLayer(ent.layer)
        Me._hatches.Add(ent)
        Return ent
    End Function
    Public Function addLabel(ByRef ent As sTextType) As sTextType
        addLayer(ent.layer)
        Me._texts.Add(ent)
        Return ent
    End Function
    Public Function addTopoPoint(ByRef ent As sTopoPointType) As sTopoPointType
        addLayer(ent.layer)
        Me._topoPoints.Add(ent)
        Return ent
    End Function
    Public Function addPoint(ByRef ent As sPointType) As sPointType
        addLayer(ent.layer)
        Me._points.Add(ent)
        Return ent
    End Function
    'inherited add
    Public Function addRectangle(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, Optional ByVal layerName As String = "0") As sPolylineType
        ' Corners run counter-clockwise in model space from (x, y). Example: x 0, y 0, width 10,
        ' height 5 gives (0,0), (10,0), (10,5), (0,5), then the outline is closed.
        Dim rectPoly As New sPolylineType(layerName, "rectangle_created")
        rectPoly.addVertex(New sVertexType(x, y))
        rectPoly.addVertex(New sVertexType(x + width, y))
        rectPoly.addVertex(New sVertexType(x + width, y + height))
        rectPoly.addVertex(New sVertexType(x, y + height))
        rectPoly.closed = True
        addLayer(rectPoly.layer)
        Me._polylines.Add(rectPoly)
        Return rectPoly
    End Function
    Public Function addFilledRectangle(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, Optional ByVal layerName As String = "0") As sPolylineType
        ' Same four corners as addRectangle but stored as a hatch, so drawHatches fills it beneath
        ' other geometry and getBoundBox measures it with the hatches.
        Dim rectHtch As New sHatchType(layerName, "rectancle_created")
        rectHtch.addVertex(New sVertexType(x, y))
        rectHtch.addVertex(New sVertexType(x + width, y))
        rectHtch.addVertex(New sVertexType(x + width, y + height))
        rectHtch.addVertex(New sVertexType(x, y + height))
        rectHtch.closed = True
        addLayer(rectHtch.layer)
        Me._hatches.Add(rectHtch)
        Return rectHtch
    End Function
    'layer
    Public Function addLayer(ByRef lay As sLayerClass) As sLayerClass
        ' When the name is taken the passed layer is ignored and the stored one returned, so
        ' callers need the return value to reach the live layer.
        If Not layers.Contains(lay.name) Then
            layers.Add(lay, lay.name)
        End If
        Return layers(lay.name)
    End Function
    Public Function addLayer(ByVal name As String) As sLayerClass
        ' A new name gets a default sLayerClass built from the name alone.
        If Not layers.Contains(name) Then
            layers.Add(New sLayerClass(name), name)
        End If
        Return layers(name)
    End Function
    ''' <summary>
    ''' Linear scan returning the first reactor whose Tag matches, or Nothing; removeReactorByTag
    ''' therefore removes only that first match.
    ''' </summary>
    Friend Function findReactorByTag(ByVal a As String) As sReactor
        For Each dr In _reactors
            If dr.Tag = a Then Return dr
        Next
        Return Nothing
    End Function
    Friend Function removeReactorByTag(ByVal a As String) As Boolean
        Dim dr = Me.findReactorByTag(a)
        If Not dr Is Nothing Then
            _reactors.Remove(dr)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Items are added as they are, in collection order, without the clone call that
    ''' cloneLayerCollection makes.
    ''' </summary>
    Friend Function getLayersList(ByRef a As Collection) As List(Of sLayerClass)
        Dim retList As List(Of sLayerClass) = New List(Of sLayerClass)
        For Each obj As sLayerClass In a
            retList.Add(obj)
        Next
        Return retList
    End Function
    ''' <summary>
    ''' b chooses between creating a missing layer through addLayer and returning Nothing; the
    ''' drawing helpers here pass False.
    ''' </summary>
    Friend Function getLayer(ByVal a As String, ByVal b As Boolean) As sLayerClass
        If layers.Contains(a) Then
            Return layers(a)
        Else
            If b Then
                Return addLayer(a)
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Each entry is the layer's clone, keyed by its name.
    ''' </summary>
    Friend Function cloneLayerCollection() As Microsoft.VisualBasic.Collection
        'clona la coleccion de layers
        Dim ret_layerCollection As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        For Each l As sLayerClass In layers
            ret_layerCollection.Add(l.clone, l.name)
        Next
        Return ret_layerCollection
    End Function

    ''' <summary>
    ''' b and c pass straight through: b clears the current table first and c replaces layers that
    ''' already exist. The input clones are keyed by name, so two entries sharing a name make
    ''' Collection.Add throw before anything is imported.
    ''' </summary>
    Friend Function importLayersList(ByRef a As List(Of sLayerClass), ByVal b As Boolean, ByVal c As Boolean) As Collection
        'Devuelve una coleccion de layers
        Dim f_layerCollection As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        For Each l In a
            f_layerCollection.Add(l.clone, l.name)
        Next
        Return importLayerCollection(f_layerCollection, b, c)
    End Function
    Friend Function importLayerCollection(ByRef a As Collection, ByVal b As Boolean, ByVal c As Boolean) As Microsoft.VisualBasic.Collection
        'update/combine layers
        'check if we delete all the layers in the document
        If b Then layers.Clear()
        ' Clearing also drops layer "0" seeded by the constructor unless the imported set brings
        ' it back.
        For Each l In a
            Dim lay As sLayerClass = CType(l, sLayerClass)
            ' getLayer is called with creation on, so a name not yet present is added here as a
            ' default layer; with c True that entry, or an older one, is removed and replaced by a
            ' clone of the imported layer.
            If getLayer(lay.name, True) IsNot Nothing Then
                'the loayer already exists
                If c Then
                    'we remove previous layer
                    layers.Remove(lay.name)
                    'and we import it
                    Dim t_lay As sLayerClass = lay.clone
                    addLayer(t_lay)
                End If
            Else
                'the layer does not exists, let's import it
                Dim t_lay As sLayerClass = lay.clone
                addLayer(t_lay)
            End If
        Next
        Return layers
    End Function
    Friend Function importLayersFromFileToCollection(ByVal a As String) As Microsoft.VisualBasic.Collection
        'read a file .csv with the information of layers
        Try
            Dim ret_layerCollection As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
            Dim sw As System.IO.StreamReader = New System.IO.StreamReader(a)
            Dim l_file As String()
            Dim v_lineArr(4) As String
            Do Until sw.EndOfStream
                Dim s_line As String = sw.ReadLine
                If Left(s_line, 1) <> "/" Then
                    l_file = s_line.Split(CChar(";"))
                    If l_file.Length = 1 Then l_file = s_line.Split(CChar(","))
                    'limpiamos las cadenas
                    For i As Integer = 0 To l_file.Length - 1
                        l_file(i) = l_file(i).Trim
                    Next
                    'id/tag;id_name;color_in_dxf
                    Dim newlayer As sLayerClass = New sLayerClass(l_file(1), Val(l_file(2)), l_file(3))
                    newlayer.tag = l_file(0)
                    'frozen
                    If l_file(15).ToUpper <> "NO" Then newlayer.isLayerFrozen = True
                    'lineweight
                    Dim t_lw As Integer = Val(l_file(5))
                    If t_lw > 0 Then
                        newlayer.lineWeight = CShort(t_lw)
                    End If
                    ' When names repeat, the first row wins.
                    If Not ret_layerCollection.Contains(newlayer.name) Then
                        ret_layerCollection.Add(newlayer, newlayer.name)
                    End If
                End If
            Loop
            sw.Close()
            Return ret_layerCollection
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'simpleblocks
    Friend Function renderLeaderLine(ByRef a As sVertexType, ByRef b As sVertexType, ByRef c As sVertexType, ByVal d As Double, ByVal e As Integer, ByVal f As String) As sSimpleBlock
        'geometry => initial point (to the point pointed to), optional point, final point (txt)
        Dim retSimb As New sSimpleBlock(f, "leaderline") 'block is an array of entities
        Dim lin1 As slineType

        'conditions => existence of the optional point and length of the arrow
        If c Is Nothing Then
            'renders the line only with the arrow
            lin1 = New slineType(a, b, f, "leaderline")
            retSimb.addEntity(lin1, False)
        Else
            'create the polyline
            Dim pline As New sPolylineType(f, "leaderline")
            pline.addVertex(a)
            pline.addVertex(c)
            pline.addVertex(b)
            retSimb.addEntity(pline, False)
            'last segment, used for the arrow
            lin1 = New slineType(c, b, f, "leaderline")
        End If

        'renders the arrow
        retSimb.addEntity(lin1.getArrowHead(d, 195, False), False)
        Return retSimb
    End Function

    ''' <summary>
    ''' Each hit lowers min_distance to the distance found, so later points must be strictly closer
    ''' and the loop ends on the nearest topographic point within the original radius. Example:
    ''' radius 5 with points at distances 4 then 2 snaps to the second. Only X and Y are copied, and
    ''' when nothing is inside the radius Nothing is returned rather than the click point.
    ''' </summary>
    Public Function snap_to_point(ByVal sX As Double, ByVal sY As Double, ByVal min_distance As Double, ByVal snapMode As Integer) As sVertexType
        Dim clickPoint As New sVertexType(sX, sY)
        Dim retPoint As New sVertexType(sX, sY)
        Dim flag_snap As Boolean = False
        'algorithm
        For Each pt In _topoPoints
            Dim f_dist As Double = clickPoint.distanceToVertex(pt.position)
            If f_dist < min_distance Then
                retPoint.X = pt.position.X
                retPoint.Y = pt.position.Y
                min_distance = f_dist
                flag_snap = True
            End If
        Next
        If flag_snap Then
            Return retPoint
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Asks each reactor through ManageHighlight, and acts only when the second tuple item is True;
    ''' the first item then picks the event. True with Shift, read from flag 0 of _widgetFlags,
    ''' raises ReactorPointerClicked with MustAction; True without Shift raises
    ''' ReactorPointerEntered with MustClicked; False raises ReactorPointerExited with MustExited.
    ''' Returns True if any reactor reported a change, so the caller knows to redraw; with
    ''' highlighting off it is always False.
    ''' </summary>
    Public Function checkReactors(ByRef pointer As sPointerType) As Boolean
        Dim ptv As New sVertexType(pointer.X, pointer.Y)
        Dim pressedShift As Boolean = pointer._widgetFlags(0)
        Dim f_hasEvaluatedAndRedraw As Boolean = False
        If Me._highlightReactors Then
            For Each r In Me._reactors
                Dim cont_hbpressed As Tuple(Of Boolean, Boolean) = r.ManageHighlight(ptv, pressedShift)
                If cont_hbpressed.Item2 Then
                    f_hasEvaluatedAndRedraw = True
                    If cont_hbpressed.Item1 Then
                        'we have clicked on an external reactor
                        If pressedShift Then
                            'we do some action in the parent drawing if shift is pressed
                            Dim eventArgs As EventArgsReactor = New EventArgsReactor With {
                                .ReactorTag = r.Tag,
                                .ReactorType = r.ReactorType,
                                .message = "MustAction"
                            }
                            RaiseEvent ReactorPointerClicked(Me, eventArgs)
                        Else
                            'we update the UI of the reactor in the child document
                            Dim eventArgs As EventArgsReactor = New EventArgsReactor With {
                                .ReactorTag = r.Tag,
                                .ReactorType = r.ReactorType,
                                .message = "MustClicked"
                            }
                            RaiseEvent ReactorPointerEntered(Me, eventArgs)
                        End If
                    Else
                        'we set the highlight state to false in the parent and update it in the child too
                        Dim eventArgs As EventArgsReactor = New EventArgsReactor With {
                            .ReactorTag = r.Tag,
                            .ReactorType = r.ReactorType,
                            .message = "MustExited"
                        }
                        RaiseEvent ReactorPointerExited(Me, eventArgs)
                    End If
                End If
            Next
        End If
        Return f_hasEvaluatedAndRedraw
    End Function
    ''' <summary>
    ''' The events use plain EventHandler, so handlers receive this collection as sender and must
    ''' cast e to EventArgsReactor to read the tag, type and message.
    ''' </summary>
    Public Event ReactorPointerEntered As EventHandler
    Public Event ReactorPointerExited As EventHandler
    Public Event ReactorPointerClicked As EventHandler
    ''' <summary>
    ''' message carries the action kind set in checkReactors: MustAction, MustClicked or MustExited.
    ''' </summary>
    Public Class EventArgsReactor
        Inherits EventArgs
        Public Property ReactorTag As String
        Public Property ReactorType As String
        Public Property message As String
    End Class

End Class
End Namespace
