' Copies one design section of a project into a deepSectionGenerator, and moves data between two
' same-named class families by XML round trips. extractData reads the section's stages, water
' levels, project extents, wall geometry, result elevations and supports. It adds polylines,
' points and wall records to the generator, filling the stage-based lists in stage order.
' ConvertTrigenClasses turns a filled generator into the dxSectionTriangulator type, and
' ConvertDtmLiteClasses turns that library's sDtmLite into the local one. The two conversions
' share no state and can be called in any order; each relies on its two types producing matching
' XML.
Imports System.IO
Imports System.Xml.Serialization
Imports HelixPile.ObbeNia

Friend Module DeepSectionConverter

    ''' <summary>
    ''' Fills generator from project.DesignSections(sectionIndex). It adds to the generator's
    ''' collections without clearing them, so calling it twice on one generator appends a second
    ''' copy of every polyline and point.
    ''' </summary>
    Friend Sub extractData(ByRef generator As deepSectionGenerator, ByVal sectionIndex As Integer, ByRef project As CountryLookup.ProjectModel)

        Dim section As SummaryTableBuilder.DesignSection = project.DesignSections(sectionIndex)

        ' Each pass handles one stage. Wall 0's left and right surfaces become the left boundary
        ' and the centre line, and wall 1's right surface becomes the right boundary when the
        ' right wall is used. Two or three water lines follow.
        For g As Integer = 0 To section.GetNumberOfStages
            Dim left As New sPolylineType("left-boundary", "55")
            For Each p In section.Walls(0).Stages(g).LeftSurface
                left.addVertex(New sVertexType(p.X, p.Y, 8))
            Next
            ' The lists fill in stage order, so index g in surfacesLeft and surfacesMid is stage
            ' g; surfacesRight only grows when UseRightWall is set.
            generator.surfacesLeft.Add(left)


            Dim center As New sPolylineType("CenterBD", "55")
            For Each p In section.Walls(0).Stages(g).RightSurface
                center.addVertex(New sVertexType(p.X, p.Y, 8))
            Next
            generator.surfacesMid.Add(center)

            Dim right As New sPolylineType("right-boundary", "55")
            If section.UseRightWall Then
                For Each p In section.Walls(1).Stages(g).RightSurface
                    right.addVertex(New sVertexType(p.X, p.Y, 8))
                Next
                generator.surfacesRight.Add(right)
            End If

            ' Water lines are horizontal two-vertex polylines drawn at the stage's water
            ' elevation. Each spans from the X of a boundary's first vertex to the X of its vertex
            ' at maxVertex.
            Dim wl1X0 As Double = left.vertex(0).X
            Dim wl1X1 As Double = left.vertex(left.maxVertex).X

            Dim wl1 As New sPolylineType("WaterLevel1", "55")
            ' Water row 0 gives the level used on the left boundary and, further down, on the
            ' right boundary.
            Dim EL1 As Double = section.Water(0, g).Z
            wl1.addVertex(wl1X0, EL1, 8)
            wl1.addVertex(wl1X1, EL1, 8)
            generator.waterSurfaces.Add(wl1)


            Dim EL0 As Double
            ' Example: with Water(0,g).Z = 10 and Water(1,g).Z = 6, WaterLevel1 and WaterLevel3
            ' lie at 10 and WaterLevel2 at 6. When GetNumberOfWalls is 0, every line uses 10.
            If section.GetNumberOfWalls > 0 Then
                EL0 = section.Water(1, g).Z
            Else
                EL0 = EL1
            End If

            Dim wl2X0 As Double = center.vertex(0).X
            Dim wl2X1 As Double = center.vertex(center.maxVertex).X


            Dim wl2 As New sPolylineType("WaterLevel2", "55")
            wl2.addVertex(wl2X0, EL0, 8)
            wl2.addVertex(wl2X1, EL0, 8)
            ' For every stage, waterSurfaces gets WaterLevel1 and then WaterLevel2, plus
            ' WaterLevel3 when the right wall is used, so it holds two or three entries per stage
            ' in that order.
            generator.waterSurfaces.Add(wl2)

            If section.UseRightWall Then

                Dim wl3X0 As Double = right.vertex(0).X
                Dim wl3X1 As Double = right.vertex(right.maxVertex).X

                Dim wl3 As New sPolylineType("WaterLevel3", "55")
                wl3.addVertex(wl3X0, EL1, 8)
                wl3.addVertex(wl3X1, EL1, 8)
                generator.waterSurfaces.Add(wl3)

            End If
        Next

        ' Project extents are copied once, after the stage loop, and do not depend on any stage.
        generator.piTop = section.ProjectInfo.Top
        generator.piBottom = section.ProjectInfo.Bottom
        generator.piLeft = section.ProjectInfo.Left
        generator.piRight = section.ProjectInfo.Right

        ' The result elevations for the left wall's points come from wall 0's solver settings.
        Dim activeSolver As WallAnalysis.WallSolver = section.Walls(0).Settings


        Dim wall0 As WallAnalysis.RetainingWall = section.Walls(0).MyWall
        Dim generatorWall0 As New HelixPile.ObbeNia.deepSectionGenerator.generatorWall
        generatorWall0.Length = wall0.L
        generatorWall0.Width = wall0.WallWidth()
        generatorWall0.XPosition = wall0.X
        generatorWall0.TopLevel = wall0.Top
        ' Wall1 is assigned, and useRightWall set, only when the section uses a right wall;
        ' otherwise both keep whatever the generator already held.
        generator.Wall0 = generatorWall0
        If section.UseRightWall Then
            generator.useRightWall = True
            Dim wall1 As WallAnalysis.RetainingWall = section.Walls(1).MyWall
            Dim generatorWall1 As New HelixPile.ObbeNia.deepSectionGenerator.generatorWall
            generatorWall1.Length = wall1.L
            generatorWall1.Width = wall1.WallWidth()
            generatorWall1.XPosition = wall1.X
            generatorWall1.TopLevel = wall1.Top
            generator.Wall1 = generatorWall1
        End If

        'ACTIVE WALL
        Dim RES_line As Integer = 0

        ' A solver without result elevations adds no points and leaves the counter unchanged.
        If activeSolver.RES.EL IsNot Nothing Then
            For ib As Integer = 0 To activeSolver.RES.EL.Length - 1
                ' Each elevation gives three points across the wall: at its X, at its X plus half
                ' of WallWidth, and at its X plus WallWidth. With X = 2 and a width of 0.6 they
                ' sit at 2, 2.3 and 2.6.
                Dim topoPointLeft As New sTopoPointType(New sVertexType(wall0.X, activeSolver.RES.EL(ib), 8))
                Dim topoPointMid As New sTopoPointType(New sVertexType(wall0.X + (wall0.WallWidth() / 2), activeSolver.RES.EL(ib), 8))
                Dim topoPointRight As New sTopoPointType(New sVertexType(wall0.X + wall0.WallWidth(), activeSolver.RES.EL(ib), 8))
                topoPointLeft.name = "RES_EL_LEFT_" & RES_line.ToString
                topoPointMid.name = "RES_EL_MID_" & RES_line.ToString
                topoPointRight.name = "RES_EL_RIGHT_" & RES_line.ToString
                generator.pointArray.Add(topoPointLeft)
                generator.pointArray.Add(topoPointMid)
                generator.pointArray.Add(topoPointRight)
                RES_line = RES_line + 1
            Next
        End If

        If section.UseRightWall Then
            Dim passiveDesignSection As WallAnalysis.WallSolver = section.Walls(1).Settings
            Dim passiveWall As WallAnalysis.RetainingWall = section.Walls(1).MyWall
            If passiveDesignSection.RES.EL IsNot Nothing Then
                For ib As Integer = 0 To passiveDesignSection.RES.EL.Length - 1
                    Dim topoPointLeft As New sTopoPointType(New sVertexType(passiveWall.X, passiveDesignSection.RES.EL(ib), 8))
                    Dim topoPointMid As New sTopoPointType(New sVertexType(passiveWall.X + (passiveWall.WallWidth() / 2), passiveDesignSection.RES.EL(ib), 8))
                    Dim topoPointRight As New sTopoPointType(New sVertexType(passiveWall.X + passiveWall.WallWidth(), passiveDesignSection.RES.EL(ib), 8))
                    topoPointLeft.name = "RES_EL_LEFT_" & RES_line.ToString
                    topoPointMid.name = "RES_EL_MID_" & RES_line.ToString
                    topoPointRight.name = "RES_EL_RIGHT_" & RES_line.ToString
                    generator.pointArray.Add(topoPointLeft)
                    generator.pointArray.Add(topoPointMid)
                    generator.pointArray.Add(topoPointRight)
                    RES_line = RES_line + 1
                Next
            End If
        End If


        ' Only supports of Type 0 are passed on, and every other type is skipped. BaseOffset
        ' becomes the X position and Elevation the Y position.
        For Each support_ As SoilReinforcement.Support In section.Supports2

            If support_.Type = 0 Then
                Dim source As New HelixPile.ObbeNia.deepSectionGenerator.generatorSupport
                source.SupportType = support_.Type
                source.XPosition = support_.BaseOffset
                source.YPosition = support_.Elevation
                source.angle = support_.Angle
                source.Lfix = support_.Lfix
                source.Lfree = support_.Lfree
                generator.supports.Add(source)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Converts the generator to the dxSectionTriangulator type of the same name: it writes the
    ''' generator as XML to memory and reads that XML back as the other type. Data carries over only
    ''' where the two types serialise to matching element names.
    ''' </summary>
    Public Function ConvertTrigenClasses(ByRef source As deepSectionGenerator) As dxSectionTriangulator.ObbeNiaExtras.deepSectionGenerator


        Dim xmlSerial1 As New XmlSerializer(GetType(deepSectionGenerator))
        Dim memStr = New MemoryStream()
        Dim strWriter = New StreamWriter(memStr)
        xmlSerial1.Serialize(strWriter, source)
        ' Rewinds the stream so the reader starts at the beginning of the XML just written.
        memStr.Position = 0

        Dim xmlSerial2 As New XmlSerializer(GetType(dxSectionTriangulator.ObbeNiaExtras.deepSectionGenerator))
        Dim strReader = New StreamReader(memStr)

        Dim result As dxSectionTriangulator.ObbeNiaExtras.deepSectionGenerator
        ' Deserialize returns Object, which is converted to the target type on assignment.
        result = xmlSerial2.Deserialize(strReader)
        Return result
    End Function

    ''' <summary>
    ''' The same in-memory round trip in the other direction, turning the triangulator's sDtmLite
    ''' into the local sDtmLite.
    ''' </summary>
    Public Function ConvertDtmLiteClasses(ByRef source As dxSectionTriangulator.ObbeNiaExtras.sDtmLite) As sDtmLite


        Dim xmlSerial1 As New XmlSerializer(GetType(dxSectionTriangulator.ObbeNiaExtras.sDtmLite))
        Dim memStr = New MemoryStream()
        Dim strWriter = New StreamWriter(memStr)
        xmlSerial1.Serialize(strWriter, source)
        memStr.Position = 0

        Dim xmlSerial2 As New XmlSerializer(GetType(sDtmLite))
        Dim strReader = New StreamReader(memStr)

        Dim result As sDtmLite
        result = xmlSerial2.Deserialize(strReader)
        Return result
    End Function

End Module
