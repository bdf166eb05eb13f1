Imports System.Globalization
Imports System.IO
Imports netDxf
Imports netDxf.Blocks
Imports netDxf.Entities
Imports netDxf.Header
Imports netDxf.Tables
Imports netDxf.Objects
Imports netDxf.Collections
Imports HelixPile.ObbeNia
Imports System.Collections.Generic

Partial Friend Class DxfConverter
    Dim nl As String = Environment.NewLine
    Private ci As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Stays Nothing until exportToDoc creates it together with the other two styles. export always
    ''' goes through exportToDoc, and entityToNetDxfEntity passes this style to every linear and
    ''' aligned dimension.
    ''' </summary>
    Private dimStyle As DimensionStyle
    ''' <summary>
    ''' Given to every Angular2LineDimension that entityToNetDxfEntity builds.
    ''' </summary>
    Private angularDimStyle As DimensionStyle
    ''' <summary>
    ''' Takes the place of dimStyle on linear and aligned dimensions whose _dualLeader is False.
    ''' </summary>
    Private noArrowDimStyle As DimensionStyle

    ''' <summary>
    ''' Copies one DXF layer table entry into the project's layer type. Val keeps only a leading
    ''' number from the color's text, so a color whose text is a name gives 0. exportToDoc writes a
    ''' color back only for 1 to 255, so such a layer keeps its default color when exported again.
    ''' </summary>
    Function readLayer(ks As netDxf.Tables.Layer) As sLayerClass
        Dim bl As New sLayerClass
        bl.acadColor = Math.Abs(Val(ks.Color.ToString))
        bl.name = ks.Name
        bl.isLayerLocked = ks.IsLocked
        bl.isLayerON = ks.IsVisible
        bl.isLayerFrozen = ks.IsFrozen
        bl.lineWeight = ks.Lineweight.Value
        bl.linetype = ks.LineType.Name

        Return bl
    End Function

    ''' <summary>
    ''' Fills the properties that all entity types share, and every read function calls it before
    ''' filling its own fields. The color goes through inColor, so "ByLayer" is stored as 256
    ''' instead of 0.
    ''' </summary>
    Function readBase(ByRef et As sEntityGeneric, ByRef eb As EntityObject) As Boolean
        et.color = inColor(eb.Color.ToString)
        et.layer = eb.Layer.Name

        et.lineWeight = eb.Lineweight.Value
        et.lineType = eb.LineType.Name
        et.lineTypeScale = eb.LineTypeScale

    End Function

    ''' <summary>
    ''' Center, radius and both angles are copied as the DXF arc stores them, with no conversion.
    ''' </summary>
    Function readArc(ep As Arc) As sArcType
        Dim el As New sArcType
        readBase(el, ep)

        el.Center.X = ep.Center.X
        el.Center.Y = ep.Center.Y
        el.Center.Z = ep.Center.Z
        el.Radius = ep.Radius
        el.StartAngle = ep.StartAngle
        el.EndAngle = ep.EndAngle

        Return el
    End Function

    ''' <summary>
    ''' Expects a new slineType to hold two vertices already. Index 0 takes the start point and
    ''' index 1 takes the end point.
    ''' </summary>
    Function readLine(eQ As Line) As slineType
        Dim eF As New slineType
        readBase(eF, eQ)
        eF.Vertices(0).X = eQ.StartPoint.X
        eF.Vertices(0).Y = eQ.StartPoint.Y
        eF.Vertices(0).Z = eQ.StartPoint.Z

        eF.Vertices(1).X = eQ.EndPoint.X
        eF.Vertices(1).Y = eQ.EndPoint.Y
        eF.Vertices(1).Z = eQ.EndPoint.Z

        Return eF
    End Function

    ''' <summary>
    ''' Lightweight vertices are 2D, so each one gets Z 0 and keeps its bulge. The polyline's
    ''' elevation is stored separately on the result.
    ''' </summary>
    Function readLwPolyline(eg As LwPolyline) As sPolylineType
        Dim hP As New sPolylineType

        readBase(hP, eg)

        For Each eh As LwPolylineVertex In eg.Vertexes
            Dim hR As New sPolylineVertexType(eh.Location.X, eh.Location.Y, 0)
            hR.bulge = eh.Bulge
            hP.addVertex(hR)
        Next

        hP.closed = eg.IsClosed
        hP.elevation = eg.Elevation

        Return hP
    End Function

    ''' <summary>
    ''' Keeps each vertex's Z but takes no bulge and no elevation, unlike readLwPolyline.
    ''' </summary>
    Function readPolyline(eg As Polyline) As sPolylineType
        Dim hP As New sPolylineType

        readBase(hP, eg)

        For Each eh As PolylineVertex In eg.Vertexes
            Dim hR As New sPolylineVertexType(eh.Location.X, eh.Location.Y, eh.Location.Z)
            hP.addVertex(hR)
        Next

        hP.closed = eg.IsClosed

        Return hP
    End Function

    Function readCircle(ek As Circle) As sCircleType
        Dim em As New sCircleType

        readBase(em, ek)

        em.Center.X = ek.Center.X
        em.Center.Y = ek.Center.Y
        em.Center.Z = ek.Center.Z
        em.Radius = ek.Radius

        Return em
    End Function

    ''' <summary>
    ''' Copies position, height, rotation and the text string.
    ''' </summary>
    Function readText(ev As Text) As sTextType
        Dim ew As New sTextType

        readBase(ew, ev)

        ew.Position.X = ev.Position.X
        ew.Position.Y = ev.Position.Y
        ew.Position.Z = ev.Position.Z

        ew.Height = ev.Height
        ew.Rotation = ev.Rotation
        ew.text = ev.Value
        ' An alignment of 20 is not copied, so the sTextType keeps its own initial alignment. On
        ' export, entityToNetDxfEntity writes an alignment back only when it is above 0.
        If ev.Alignment <> 20 Then ew.Alignment = ev.Alignment

        Return ew
    End Function

    Function readPoint(ea As Point) As sPointType
        Dim ex As New sPointType

        readBase(ex, ea)

        ex._location.X = ea.Location.X
        ex._location.Y = ea.Location.Y
        ex._location.Z = ea.Location.Z

        Return ex
    End Function

    ''' <summary>
    ''' Loads a DXF file and reads its model space: the empty layout name becomes "Model" in
    ''' importEntities. The file's layers are merged into the project, and the collection is
    ''' registered as a block definition under blokName. The function returns Nothing when Load
    ''' gives no document.
    ''' </summary>
    Function importAsBlock(a As DrawingProject, path As String, blokName As String) As classEntitiesCollection

        Dim dxfDoc As DxfDocument = DxfDocument.Load(path)

        Dim entR As classEntitiesCollection

        If dxfDoc IsNot Nothing Then
            entR = New classEntitiesCollection

            importEntities(entR, dxfDoc, "")

            For Each lay In entR.layers
                a.Entities.addLayer(lay)
            Next
            ' Swaps in the project's layer list after the merge, so the block and the drawing
            ' refer to the same layers.
            entR.layers = a.Entities.layers
            a.addBlockDefinition(blokName, entR)
            Return entR
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Adds every layer, then the lines, polylines of both kinds, texts, points, circles and arcs
    ''' that sit on the chosen layout. An empty name means "Model". Block inserts are not read here;
    ''' import handles them.
    ''' </summary>
    Function importEntities(ByRef a As classEntitiesCollection, ByRef b As DxfDocument, layoutAdi As String) As classEntitiesCollection
        Dim layout As String
        If layoutAdi = "" Then
            layout = "Model"
        Else
            layout = layoutAdi
        End If

        If b IsNot Nothing Then

            ' Layers are not tied to a layout, so all of them are taken whatever layout is chosen.
            For Each lay As netDxf.Tables.Layer In b.Layers
                a.addLayer(readLayer(lay))
            Next

            For Each ln As Line In b.Lines
                ' Owner is the block that holds the entity, and its record's layout tells which
                ' layout the entity belongs to. Entities of other layouts are skipped.
                If ln.Owner.Record.Layout.Name = layout Then
                    a.addLine(readLine(ln))
                End If
            Next

            For Each pl As LwPolyline In b.LwPolylines
                If pl.Owner.Record.Layout.Name = layout Then
                    a.addPolyline(readLwPolyline(pl))
                End If
            Next

            For Each pl As Polyline In b.Polylines
                If pl.Owner.Record.Layout.Name = layout Then
                    a.addPolyline(readPolyline(pl))
                End If
            Next

            For Each yz As Text In b.Texts
                If yz.Owner.Record.Layout.Name = layout Then
                    a.addLabel(readText(yz))
                End If
            Next

            For Each nk As netDxf.Entities.Point In b.Points
                If nk.Owner.Record.Layout.Name = layout Then
                    a.addPoint(readPoint(nk))
                End If
            Next

            For Each d As netDxf.Entities.Circle In b.Circles
                If d.Owner.Record.Layout.Name = layout Then
                    a.addCircle(readCircle(d))
                End If
            Next

            For Each d As netDxf.Entities.Arc In b.Arcs
                If d.Owner.Record.Layout.Name = layout Then
                    a.addArc(readArc(d))
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Loads the file and reads the chosen layout's entities into the project. It then turns each
    ''' DXF block into a block definition, and finally turns the inserts on that layout into block
    ''' references. Block names are kept, so references match their definitions by name.
    ''' </summary>
    Sub import(ByRef a As DrawingProject, path As String, layoutAdi As String)
        Dim layout As String
        If layoutAdi = "" Then
            layout = "Model"
        Else
            layout = layoutAdi
        End If

        Dim dxfDoc As DxfDocument
        Try
            ' A load that throws returns quietly with nothing imported. A load that gives Nothing
            ' reaches the message box below.
            dxfDoc = DxfDocument.Load(path)
        Catch ex As Exception
            Exit Sub
        End Try

        If dxfDoc IsNot Nothing Then
            importEntities(a.Entities, dxfDoc, layout)

            For Each bl As Block In dxfDoc.Blocks
                Dim blockEntC As New classEntitiesCollection
                blockEntC._useDefaultLayerName = True
                For Each e As EntityObject In bl.Entities
                    ' Only these seven entity types are copied into a block. Hatches, dimensions,
                    ' nested inserts and any other types inside a block are dropped.
                    Select Case e.Type
                        Case EntityType.Line
                            Dim ln As Line = e
                            blockEntC.addLine(readLine(ln))
                        Case EntityType.Polyline
                            Dim ln As Polyline = e
                            blockEntC.addPolyline(readPolyline(ln))
                        Case EntityType.LwPolyline
                            Dim ln As LwPolyline = e
                            blockEntC.addPolyline(readLwPolyline(ln))
                        Case EntityType.Text
                            Dim ln As Text = e
                            blockEntC.addLabel(readText(ln))
                        Case EntityType.Point
                            Dim ln As Point = e
                            blockEntC.addPoint(readPoint(ln))
                        Case EntityType.Circle
                            Dim ln As Circle = e
                            blockEntC.addCircle(readCircle(ln))
                        Case EntityType.Arc
                            Dim ln As Arc = e
                            blockEntC.addArc(readArc(ln))
                    End Select
                Next

                ' Block contents use the project's layer list, the same way importAsBlock does.
                blockEntC.layers = a.Entities.layers
                Call a.addBlockDefinition(bl.Name, blockEntC)

            Next

            For Each br As Insert In dxfDoc.Inserts
                ' Unlike the filters in importEntities, this one compares the owner's own name
                ' with the layout name.
                If br.Owner.Name = layout Then
                    Dim blkRef As New sBlockReference

                    blkRef.Origin.X = br.Position.X
                    blkRef.Origin.Y = br.Position.Y
                    blkRef.Origin.Z = br.Position.Z

                    blkRef.ScaleFactor.X = br.Scale.X
                    blkRef.ScaleFactor.Y = br.Scale.Y
                    blkRef.ScaleFactor.Z = br.Scale.Z

                    blkRef.Rotation = br.Rotation
                    blkRef.BlockName = br.Block.Name
                    blkRef.layer = br.Layer.Name

                    a.Entities.addBlockRef(blkRef)
                End If
            Next

        Else
            MsgBox("Failed to open DXF file", 16, "Dxf file")
        End If


    End Sub

    ''' <summary>
    ''' Turns a color's text into a number string by taking its leading digits with Val. For
    ''' example, "7" gives "7", "ByLayer" gives 256, and any other name gives "0".
    ''' </summary>
    Public Function inColor(a As String) As String
        inColor = Val(a.ToString)
        If a.ToString = "ByLayer" Then Return 256

    End Function

    ''' <summary>
    ''' Maps a project entity to a new netDxf entity by testing its runtime type in order. Because
    ''' of the ElseIf chain, a hatch is caught before the polyline test. Types with no branch, such
    ''' as points and block references, return Nothing and get none of the shared properties set at
    ''' the end.
    ''' </summary>
    Function entityToNetDxfEntity(a As sEntityGeneric) As EntityObject
        entityToNetDxfEntity = Nothing

        If TypeOf a Is slineType Then
            Dim aL As slineType = a


            ' Only X and Y are used, so the line is written flat. p1 is the start point and p0 is
            ' the end point.
            Dim p1 As New Vector2(aL.Vertices(0).X, aL.Vertices(0).Y)
            Dim p0 As New Vector2(aL.Vertices(1).X, aL.Vertices(1).Y)
            entityToNetDxfEntity = New netDxf.Entities.Line(p1, p0)

        ElseIf TypeOf a Is sHatchType Then
            Dim aH As sHatchType = a
            Dim v2 As New List(Of LwPolylineVertex)

            Dim hpH As New netDxf.Entities.HatchPattern(aH._patternFileName)
            hpH.Type = netDxf.Entities.HatchType.Predefined
            hpH.Scale = 1.5
            hpH.Angle = 0

            Dim e3 As New List(Of EntityObject)
            For Each v In aH.vertex
                v2.Add(New LwPolylineVertex(v.x, v.y, v.bulge))
            Next

            ' The boundary is one closed lightweight polyline built from the hatch's vertices,
            ' bulges included.
            Dim plin As New LwPolyline(v2, False)
            plin.IsClosed = True
            e3.Add(plin)

            Dim hpb As New HatchBoundaryPath(e3) 'My edges should be joined as the boundary
            Dim hbs As New List(Of HatchBoundaryPath)()
            hbs.Add(hpb)
            Dim hatch As New Hatch(netDxf.Entities.HatchPattern.Solid, hbs, False)

            ' Val reads the color from _patternName, and only values 1 to 444 set it. The shared
            ' color step at the end overwrites it whenever the entity's own color is in that range
            ' too.
            Dim ia As Integer = Val(aH._patternName)
            If ia > 0 And ia <= 444 Then
                hatch.Color = New netDxf.AciColor(ia)
            End If
            entityToNetDxfEntity = hatch

        ElseIf TypeOf a Is sPolylineType Then
            Dim aL As sPolylineType = a

            ' Z and elevation are dropped. Each vertex keeps only X, Y and its bulge.
            Dim v2 As New List(Of LwPolylineVertex)
            For Each v In aL.vertex
                Dim vL As New LwPolylineVertex(v.x, v.y, 0)
                vL.Bulge = v.bulge
                v2.Add(vL)
            Next

            entityToNetDxfEntity = New LwPolyline(v2, False) With {.IsClosed = aL.closed}

        ElseIf TypeOf a Is sTextType Then


            Dim at As sTextType = a
            Dim p0 As New Vector3(at.Position.X, at.Position.Y, at.Position.Z)
            ' Leading and trailing spaces are trimmed off before the text is written.
            Dim t0 As String = at.text.Trim
            Dim tL As netDxf.Entities.Text = New netDxf.Entities.Text(t0, p0, at.Height)
            tL.Rotation = at.Rotation
            If at.Alignment > 0 Then
                tL.Alignment = at.Alignment
            End If
            entityToNetDxfEntity = tL

        ElseIf TypeOf a Is sCircleType Then

            Dim ac As sCircleType = a
            Dim p0 As New Vector3(ac.Center.X, ac.Center.Y, ac.Center.Z)

            entityToNetDxfEntity = New netDxf.Entities.Circle(p0, ac.Radius)

        ElseIf TypeOf a Is sArcType Then
            Dim aa As sArcType = a
            Dim p0 As New Vector3(aa.Center.X, aa.Center.Y, aa.Center.Z)
            ' d1 is the sweep brought into 0 to 2π, and both written angles are negated. Example:
            ' start 0 and end π/2 give d1 = 3π/2, s0 = 0 and ss = −3π/2. Start π/2 and end 0 give
            ' d1 = π/2, s0 = −π/2 and ss = −π.
            Dim d1 As Double = Math.Abs((Math.PI * 2) + aa.StartAngle - aa.EndAngle) Mod (Math.PI * 2)
            Dim s0 As Double = -(aa.StartAngle Mod (Math.PI * 2))
            Dim ss As Double = -((aa.StartAngle + d1) Mod (Math.PI * 2))
            entityToNetDxfEntity = New netDxf.Entities.Arc(p0, aa.Radius, s0, ss)
        ElseIf TypeOf a Is sLinearDimension Then
            Dim ad As sLinearDimension = a

            Dim pD1 As New Vector2(ad._vertices(0).X, ad._vertices(0).Y)
            Dim pD0 As New Vector2(ad._vertices(1).X, ad._vertices(1).Y)

            ' _orientation 1 and 3 give a LinearDimension with fixed rotations of −200 and 0. Any
            ' other value gives an AlignedDimension along the two points. All three branches
            ' negate _offset and share the style and user-text handling.
            If ad._orientation = 1 Then
                Dim offs = ad._offset
                entityToNetDxfEntity = New netDxf.Entities.LinearDimension(pD1, pD0, -offs, -200, dimStyle)
                If Not ad._dualLeader Then
                    CType(entityToNetDxfEntity, netDxf.Entities.LinearDimension).Style = noArrowDimStyle
                End If
                ' Without an override, the dimension shows its measured value.
                If ad._textOverride IsNot Nothing Then CType(entityToNetDxfEntity, netDxf.Entities.LinearDimension).UserText = ad._textOverride


            ElseIf ad._orientation = 3 Then
                Dim offs = ad._offset
                entityToNetDxfEntity = New netDxf.Entities.LinearDimension(pD1, pD0, -offs, 0, dimStyle)
                If Not ad._dualLeader Then
                    CType(entityToNetDxfEntity, netDxf.Entities.LinearDimension).Style = noArrowDimStyle
                End If
                If ad._textOverride IsNot Nothing Then CType(entityToNetDxfEntity, netDxf.Entities.LinearDimension).UserText = ad._textOverride

            Else
                entityToNetDxfEntity = New netDxf.Entities.AlignedDimension(pD1, pD0, -ad._offset, dimStyle)
                If Not ad._dualLeader Then
                    CType(entityToNetDxfEntity, netDxf.Entities.AlignedDimension).Style = noArrowDimStyle
                End If
                If ad._textOverride IsNot Nothing Then CType(entityToNetDxfEntity, netDxf.Entities.AlignedDimension).UserText = ad._textOverride
            End If

        ElseIf TypeOf a Is sAngularDimension Then
            Dim ad As sAngularDimension = a

            Dim pC As New Vector2(ad._angleVertex.X, ad._angleVertex.Y)
            ' Both ray points are found from the angle vertex by the same pair of calls at
            ' distance _offset. They differ only in which ray vertex gives the angle.
            Dim pA As sVertexType = ad._angleVertex.themA_deg(ad._angleVertex.ThemBproper(ad._startRayVertex).getAngleDeg, ad._offset)
            Dim pB As sVertexType = ad._angleVertex.themA_deg(ad._angleVertex.ThemBproper(ad._endRayVertex).getAngleDeg, ad._offset)
            Dim pA2 As New Vector2(pA.X, pA.Y)
            Dim pB2 As New Vector2(pB.X, pB.Y)
            ' Both defining lines start at the angle vertex pC. _offset serves both as the
            ' distance of the ray points and as the dimension arc's offset.
            entityToNetDxfEntity = New netDxf.Entities.Angular2LineDimension(pC, pA2, pC, pB2, ad._offset, angularDimStyle)

        End If

        ' Shared properties are applied only when a branch produced an entity.
        If Not IsNothing(entityToNetDxfEntity) Then

            Dim i As Int16 = Val(a.color)
            ' A color is written only when it falls in 1 to 444. A color stored as 256 by inColor
            ' or readLayer is left unset here.
            If i >= 1 And i <= 444 Then

                entityToNetDxfEntity.Color = New netDxf.AciColor(Val(a.color))
            End If

            ' Only the layer name is carried on the entity. Color, visibility, freezing, locking,
            ' line weight and line type of layers come from the layer loop in exportToDoc.
            entityToNetDxfEntity.Layer = New netDxf.Tables.Layer(a.layer)
            Dim sf As netDxf.Lineweight
            ' Values −3 to 0 give netDxf's default line weight. Larger values are capped at 350:
            ' for example, 500 is written as 350 and 25 stays 25.
            Select Case a.lineWeight
                Case -3 To 0
                    sf = New netDxf.Lineweight
                Case Else
                    Dim aw1 As Int16 = Math.Min(CInt(a.lineWeight), 350)
                    sf = New netDxf.Lineweight(aw1)
            End Select
            entityToNetDxfEntity.Lineweight = sf
            entityToNetDxfEntity.LineType = New LineType(a.lineType)
            entityToNetDxfEntity.LineTypeScale = a.lineTypeScale

        End If
    End Function

    ''' <summary>
    ''' Exports to a new document on the model space, because the layout name is empty, and saves it
    ''' to path b. A save error is shown in a message box rather than thrown.
    ''' </summary>
    Public Overridable Sub export(a As DrawingProject, b As String, nokatasiKml As Double)
        Dim dxfDoc As DxfDocument = New DxfDocument()
        Dim layoutAdi As String = ""
        exportToDoc(a, dxfDoc, layoutAdi, nokatasiKml)

        Try
            ' The False argument saves the file as text DXF, not binary.
            dxfDoc.Save(b, False)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, 16, "Dxf File")
        End Try

    End Sub

    ''' <summary>
    ''' Adds a block's entities one by one at their stored coordinates, with no insert and no
    ''' transform. Entities whose exportToDXF is False are left out. It returns True in every case.
    ''' </summary>
    Function exportExplodedSimpleBlock(ByRef a As DxfDocument, ByRef b As sSimpleBlock) As Boolean
        For Each ent As sEntityGeneric In b.Entities
            If ent.exportToDXF Then
                a.AddEntity(entityToNetDxfEntity(ent))
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Lists the name of every layout in the file. These names are what import and importEntities
    ''' accept as their layout name.
    ''' </summary>
    Friend Function getAvailableLayouts(path As String) As List(Of String)
        getAvailableLayouts = New List(Of String)
        Dim dxfd = DxfDocument.Load(path)
        For Each layout In dxfd.Layouts
            getAvailableLayouts.Add(layout.Name)
        Next
    End Function

End Class
