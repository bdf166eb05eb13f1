' Positions stiffener plate pairs along a waler where a strut connects, and sizes the welds of
' that strut-to-waler connection. SetStiffeners derives stiffener stations from the strut section,
' then places them in plan with ProjectionNode and reconciles form.Stiffeners, which holds each
' station as a rear/front plate pair. The AdjustWeldLength overloads set one weld's length from
' the strut or waler section. GetWeldLengthHbeam supplies the per-side lengths for the Case Else
' (non-type-1, non-type-2) sections, and SetRecommendedWelds pushes recommended lengths into the
' form. SetWeldDrawingPathsPlan resolves the waler, strut and bearing plate by tag before
' delegating to its longer overload.
Imports System.Math

Partial Module ConnectionLayout
Partial Public Class ConnectionRegenerator
    ''' <summary>
    ''' Recomputes the stiffener stations and rewrites form.Stiffeners so that it ends up with
    ''' exactly two plates per station. Existing plates are edited in place, surplus pairs are
    ''' removed and missing pairs are appended. stiffenerThickness is ByRef and may be raised here,
    ''' so the caller sees the larger value afterwards.
    ''' </summary>
    Public Shared Sub SetStiffeners(ByRef form As SteelConnection, ByRef w As WalerAnalysis.Waler, ByRef bm As StrutHelpers.Strut, ByRef wp As List(Of WallModel.WallPerimeter), ByRef PtColl As List(Of NodeTools.Node), ByRef OpColl As List(Of GeometryHelpers.NodeWithLayers), ByRef IsH As Boolean, ByRef Walers_ As List(Of WalerAnalysis.Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef stiffenerThickness As Double, ByRef weldSize As Double, ByRef stiffenerHeight As Double, ByRef project As CountryLookup.ProjectModel)
        Dim StiffIndexes As New List(Of Double)
        ' form.AngHOR is held in degrees. Every offset below is divided by Abs(Cos(Ang)) to
        ' stretch it for a skewed strut; at 60° an offset doubles.
        Dim Ang = ToRadians(form.AngHOR)
        Dim Plist As New List(Of NodeTools.Node)
        ' Plist(0) and Plist(1) define the waler line. Stiffener stations are measured along it
        ' from Plist(0).
        Plist = w.GetStartEndNodes(PtColl, OpColl, wp, Walers_, True)
        ' A name is only filled in when none exists, so a user-set name survives regeneration.
        If form.NAME = "" Then form.NAME = w.Name & " " & bm.Name
        ' DistHor is the centre station: each stiffener offset below is added to or subtracted
        ' from it.
        Dim DistHor As Double = bm.DistanceFromStartWaleNode(w, IsH, PtColl, OpColl, wp, Walers_, False)

        Dim SectionStrut = w.Return_SteelBeam(project.DesignLoads, project.Connectors2, w.WL_Index)
        Dim Pstr As New List(Of NodeTools.Node)
        Pstr = bm.GetStartEndNodes(0, PtColl, CountryLookup.Project3D.GeneralInfo, Walers_, False, project, False, False)

        Dim Ang11 = FindAnglefromX(Plist(0), Plist(1)) + Math.PI / 2

        ' The plate width is the clear depth between the flanges of the waler's beam section.
        Dim beamWidth = SectionStrut.D - 2 * SectionStrut.tf

        Dim AngStrut As Double
        If IsH Then
            AngStrut = FindAnglefromX(Pstr(1), Pstr(0))
        Else
            AngStrut = FindAnglefromX(Pstr(0), Pstr(1))
        End If

        ' Elevations are scaled by info.Span, like the plan offsets, to put section dimensions
        ' into drawing units.
        Dim ZBeam = w.Elevation + stiffenerHeight * info.Span
        Dim ZWeld = w.Elevation - SectionStrut.tw / 2 * info.Span


        ' Only StrutSectionType 0 produces stations. With any other type StiffIndexes stays empty,
        ' so the reconciliation below removes every existing plate.
        Select Case bm.StrutSectionType
            Case 0
                Dim section As SteelBeamXml.SteelBeamSection
                ' ConnectionBeamType 0 takes the strut's own corner section. Any other type uses
                ' form.Beam and forces it to be treated as flat.
                If form.ConnectionBeamType = 0 Then
                    section = project.Corners(bm.SP_Index).BeamData
                Else
                    section = form.Beam
                    section.IsFlat = True
                End If
                Select Case section.Type
                    Case 1
                        ' Two stations straddle the centre at half the section depth, scaled by a
                        ' factor from BinaryResources. The value is rounded to info.Alignment
                        ' decimals before it is multiplied by Span.
                        Dim d = Math.Round(BinaryResources.GetDouble(247) * section.D / 2 / Abs(Math.Cos(Ang)), info.Alignment) * info.Span
                        StiffIndexes.Add(DistHor - d)
                        StiffIndexes.Add(DistHor + d)

                    Case 2
                        If section.IsFlat = False Then
                            ' Example: bf = 200, tP = 10, Ang = 0 gives (200 − 10)/2 = 95, so the
                            ' stations sit at DistHor ± 95·Span.
                            Dim db = Math.Round((section.bf - section.tP) / 2 / Abs(Math.Cos(Ang)), info.Alignment) * info.Span
                            StiffIndexes.Add(DistHor - db)
                            StiffIndexes.Add(DistHor + db)
                            ' The plates are made at least as thick as the section wall thickness
                            ' tP.
                            stiffenerThickness = Math.Max(stiffenerThickness, section.tP)
                        Else
                            ' For a flat type-2 section the stations use depth D instead of width
                            ' bf.
                            Dim dh = Math.Round((section.D - section.tP) / 2 / Abs(Math.Cos(Ang)), info.Alignment) * info.Span
                            StiffIndexes.Add(DistHor - dh)
                            StiffIndexes.Add(DistHor + dh)
                        End If
                    Case Else
                        If section.IsFlat Then
                            ' A flat section of any other type gets two stations set half of (D −
                            ' tf) either side of the centre.
                            Dim dh = Math.Round((section.D - section.tf) / 2 / Abs(Math.Cos(Ang)), info.Alignment) * info.Span
                            StiffIndexes.Add(DistHor - dh)
                            StiffIndexes.Add(DistHor + dh)
                        Else
                            ' A non-flat section of this kind gets a single central stiffener, at
                            ' least as thick as its web.
                            stiffenerThickness = Math.Max(stiffenerThickness, section.tw)
                            StiffIndexes.Add(DistHor)
                        End If
                End Select
            Case 1
        End Select

        ' upperLimit is the index of the last existing pair. CInt rounds, so 6 plates give 2.
        Dim upperLimit = CInt(form.Stiffeners.Count / 2 - 1)

        Dim maxExisting = StiffIndexes.Count - 1
        Dim maxExist2 = StiffIndexes.Count * 2 - 1

        ' Trims surplus pairs. Example: 6 plates and 2 stations give upperLimit = 2 > 1, so
        ' RemoveRange(4, 5 − 3) drops the last pair and leaves 4 plates. With no stations,
        ' maxExist2 = −1 and every plate is removed.
        If upperLimit > maxExisting Then
            upperLimit = form.Stiffeners.Count - 1
            form.Stiffeners.RemoveRange(maxExist2 + 1, upperLimit - maxExist2)
        End If

        ' Recomputed after trimming, because pairs up to this index are reused and later stations
        ' are appended.
        upperLimit = form.Stiffeners.Count \ 2 - 1


        ' In plan, the plates run perpendicular to the waler, from an offset of tf to an offset of
        ' D − tf off the waler line.
        Dim wdHorizontal = SectionStrut.tf * info.Span
        Dim vertSpace1 = (SectionStrut.D - SectionStrut.tf) * info.Span
        ' Appending in index order keeps the pair for station i at positions 2i and 2i + 1, which
        ' the update branch relies on.
        For index = 0 To maxExisting
            ' The nodes lie at the station's distance along Plist(0)→Plist(1), shifted sideways by
            ' the given offset.
            Dim tHorNode = ProjectionNode(Plist(0), Plist(1), StiffIndexes(index), wdHorizontal)
            tHorNode.Z = ZBeam
            Dim bHorNode = ProjectionNode(Plist(0), Plist(1), StiffIndexes(index), vertSpace1)
            bHorNode.Z = ZBeam
            Dim tVerNode = tHorNode
            Dim bVerNode = bHorNode
            tVerNode.Z = ZWeld
            bVerNode.Z = ZWeld

            ' Stations beyond the existing pairs get a newly built rear and front plate.
            If index > upperLimit Then
                Dim sph As New Global.HelixPile.SteelConnection.StiffenerPlate With {.T = stiffenerThickness, .Weld = weldSize, .Width = beamWidth, .Height = stiffenerHeight}

                sph.Name = "Stiffener " & (index + 1) & " Rear Plate"
                sph.N1.X = tHorNode.X
                sph.N1.Y = tHorNode.Y
                sph.N1.Z = tHorNode.Z
                sph.N2.X = bHorNode.X
                sph.N2.Y = bHorNode.Y
                sph.N2.Z = bHorNode.Z

                Dim stiff1 As New Global.HelixPile.SteelConnection.StiffenerPlate With {.T = stiffenerThickness, .Weld = weldSize, .Width = beamWidth, .Height = stiffenerHeight}
                stiff1.Name = "Stiffener " & (index + 1) & " Front Plate"
                stiff1.N1.X = tHorNode.X
                stiff1.N1.Y = tHorNode.Y
                stiff1.N1.Z = ZWeld
                stiff1.N2.X = bHorNode.X
                stiff1.N2.Y = bHorNode.Y
                stiff1.N2.Z = ZWeld
                ' LocationType 1 marks the front plate. The update branch sets it as well, so
                ' reused plates are kept consistent.
                stiff1.LocationType = 1

                ' SetPath is called only after the end nodes are assigned, so the plate path is
                ' built from the final coordinates.
                sph.SetPath(info)
                stiff1.SetPath(info)

                form.Stiffeners.Add(sph)
                form.Stiffeners.Add(stiff1)

            Else

                ' Reuses the pair already stored for this station, so a station keeps the same
                ' plate objects across regenerations.
                Dim pIndex = index * 2
                Dim sph = form.Stiffeners(pIndex)

                sph.T = stiffenerThickness
                sph.Weld = weldSize
                sph.Height = stiffenerHeight
                sph.Width = beamWidth
                sph.N1.X = tHorNode.X
                sph.N1.Y = tHorNode.Y
                sph.N1.Z = tHorNode.Z
                sph.N2.X = bHorNode.X
                sph.N2.Y = bHorNode.Y
                sph.N2.Z = bHorNode.Z

                Dim stiff1 = form.Stiffeners(pIndex + 1)

                stiff1.LocationType = 1
                stiff1.T = stiffenerThickness
                stiff1.Weld = weldSize
                stiff1.Height = stiffenerHeight
                stiff1.Width = beamWidth
                stiff1.N1.X = tHorNode.X
                stiff1.N1.Y = tHorNode.Y
                stiff1.N1.Z = ZWeld
                stiff1.N2.X = bHorNode.X
                stiff1.N2.Y = bHorNode.Y
                stiff1.N2.Z = ZWeld
                sph.SetPath(info)
                stiff1.SetPath(info)

            End If


        Next


    End Sub
    ''' <summary>
    ''' Sets w.L for one weld of the strut-side section, chosen by the weld's SideIndex and the
    ''' connection beam type. Sides without a case get 0, and StrutSectionType 1 leaves w.L
    ''' unchanged.
    ''' </summary>
    Public Shared Sub AdjustWeldLength(ByRef SP As StrutHelpers.Strut, ByRef w As Global.HelixPile.SteelConnection.Weld, ByRef Ang As Double, ByRef form As SteelConnection, ByRef project As CountryLookup.ProjectModel)
        ' maxDepth caps the flange-width welds on wide sections.
        Dim maxDepth = form.ConnectionDepthLimit(project.Walers, project.DesignLoads, project)
        Select Case SP.StrutSectionType

            Case 0
                Select Case form.ConnectionBeamType
                    Case 0
                        Dim l As Double
                        Dim section = project.Corners(SP.SP_Index).BeamData
                        Select Case section.Type
                            Case 1
                                ' For section type 1, D·π/|cos| is the full perimeter length
                                ' around diameter D, stretched for the skew. Only side 0 receives
                                ' it.
                                l = Math.PI * section.D / Abs(Math.Cos(Ang))
                                If w.SideIndex = 0 Then w.L = l
                                Dim Pd1 As SlopeStability2.BearingPlate
                                ' The bearing plate is looked up at whichever strut end this
                                ' connection sits on.
                                If form.IsAtStartOfStrut(SP, project.Walers) Then
                                    Pd1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedStartPlateTag)
                                Else
                                    Pd1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedEndPlateTag)
                                End If
                                ' When a bearing plate is attached, the full perimeter length is
                                ' kept.
                                If Not Pd1 Is Nothing Then Return
                                Dim Wal As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(project.Walers, form.WALER_TAG)
                                If Wal Is Nothing Then Return
                                Dim bmx = project.DesignLoads(Wal.WL_Index)
                                Dim wbx = bmx.BM.bf
                                ' Combined waler width for several beams. Example: bf = 200,
                                ' nBeams = 2, Cclear = 50 gives 450.
                                If bmx.UseMultipleBeams Then wbx = bmx.BM.bf * bmx.nBeams + bmx.Cclear * (bmx.nBeams - 1)
                                ' If the waler is at least as wide as the diameter, the full
                                ' perimeter is kept.
                                If wbx >= section.D Then Return
                                Dim Ang2 = Abs(Atan(wbx / section.D))

                                ' Otherwise the weld covers only the arc over the waler width,
                                ' using the angle atan(wbx/D) and a factor from BinaryResources.
                                w.L = BinaryResources.GetDouble(15) * Ang2 * section.D / 2 / Abs(Math.Cos(Ang))
                            Case 2
                                Select Case w.SideIndex
                                    Case 1, 7
                                        ' Flange-side welds are shortened by three wall
                                        ' thicknesses and capped at maxDepth.
                                        l = (section.bf - 3 * section.tP) / Abs(Math.Cos(Ang))
                                        l = Math.Min(l, maxDepth)
                                    Case 4, 10
                                        l = section.D - 3 * section.tP
                                End Select
                                ' Sides other than 1, 4, 7 and 10 leave l at 0, so their weld
                                ' length becomes 0.
                                w.L = l
                            Case Else
                                w.L = GetWeldLengthHbeam(section, w.SideIndex, Ang, maxDepth)
                        End Select
                    Case 1
                        Dim l As Double
                        Dim section = form.Beam
                        Select Case w.SideIndex
                            ' For this beam type only sides 4 and 10 get a length. Every other
                            ' side is set to 0.
                            Case 4, 10
                                l = section.D / Abs(Math.Cos(Ang))
                                w.L = l
                            Case Else
                                w.L = l
                        End Select
                    ' Beam types 2 and 3 are measured as a flat H section.
                    Case 2, 3
                        Dim section = form.Beam
                        section.IsFlat = True
                        w.L = GetWeldLengthHbeam(section, w.SideIndex, Ang, maxDepth)
                End Select

            Case 1

        End Select

    End Sub
    ''' <summary>
    ''' Waler-side counterpart of the strut overload: it reads the waler's design-load beam section.
    ''' Type 1 sections and WalerSectionType 1 leave w.L unchanged.
    ''' </summary>
    Public Shared Sub AdjustWeldLength(ByRef W1 As WalerAnalysis.Waler, ByRef w As Global.HelixPile.SteelConnection.Weld, ByRef Ang As Double, ByRef form As SteelConnection, ByRef project As CountryLookup.ProjectModel)
        Dim maxDepth = form.ConnectionDepthLimit(project.Walers, project.DesignLoads, project)
        Select Case W1.WalerSectionType
            Case 0
                Dim section = project.DesignLoads(W1.WL_Index).BM
                Select Case section.Type
                    Case 1
                    Case 2
                        Dim l As Double
                        Select Case w.SideIndex
                            Case 1, 7
                                l = (section.bf - 3 * section.tP) / Abs(Math.Cos(Ang))
                                l = Math.Min(l, maxDepth)
                            Case 4, 10
                                l = section.D - 3 * section.tP
                        End Select
                        ' Sides other than 1, 4, 7 and 10 end with l = 0.
                        w.L = l
                    Case Else
                        w.L = GetWeldLengthHbeam(section, w.SideIndex, Ang, maxDepth)
                End Select
            Case 1
        End Select
    End Sub
    ''' <summary>
    ''' Returns a weld length for one of twelve sides of an H section, and 0 for any other side. In
    ''' the flat layout, every flange-width side (1, 3, 5, 7, 9, 11) is capped at maxDepth, and the
    ''' skew factor divides the thickness and depth sides.
    ''' </summary>
    Public Shared Function GetWeldLengthHbeam(ByRef section As SteelBeamXml.SteelBeamSection, ByRef SideIndex As Integer, ByRef Ang As Double, ByRef maxDepth As Double) As Double
        Dim l As Double
        If section.IsFlat Then
            Select Case SideIndex
                Case 1
                    l = section.bf
                    l = Math.Min(l, maxDepth)
                Case 2
                    l = section.tf / Abs(Math.Cos(Ang))
                Case 3
                    ' Example: bf = 300, maxDepth = 250, k = 30 gives 250/2 − 30 = 95.
                    l = Math.Min(section.bf, maxDepth) / 2 - section.k
                Case 4
                    l = (section.D - 2 * section.k) / Abs(Math.Cos(Ang))
                Case 5
                    l = Math.Min(section.bf, maxDepth) / 2 - section.k
                Case 6
                    l = section.tf / Abs(Math.Cos(Ang))
                Case 7
                    l = Math.Min(section.bf, maxDepth)
                Case 8
                    l = section.tf / Abs(Math.Cos(Ang))
                Case 9
                    l = Math.Min(section.bf, maxDepth) / 2 - section.k
                Case 10
                    l = (section.D - 2 * section.k) / Abs(Math.Cos(Ang))
                Case 11
                    l = Math.Min(section.bf, maxDepth) / 2 - section.k
                Case 12
                    l = section.tf / Abs(Math.Cos(Ang))
                Case Else

            End Select
        Else
            ' In the upright layout the skew factor applies to sides 1, 3, 4, 5, 9 and 11. Sides
            ' 2, 6, 7, 8 and 12 are unscaled.
            Select Case SideIndex
                Case 1
                    l = section.bf / Abs(Math.Cos(Ang))
                Case 2
                    l = section.tf
                Case 3
                    l = (section.bf / 2 - section.k) / Abs(Math.Cos(Ang))
                Case 4
                    l = section.D / Abs(Math.Cos(Ang))
                Case 5
                    l = (section.bf / 2 - section.k) / Abs(Math.Cos(Ang))
                Case 6
                    l = section.tf
                Case 7
                    l = section.bf
                Case 8
                    l = section.tf
                Case 9
                    l = (section.bf / 2 - section.k) / Abs(Math.Cos(Ang))
                Case 10
                    ' Side 10 returns section.T as stored. SetRecommendedWelds sets T to D − 2k
                    ' for these sections.
                    l = section.T
                Case 11
                    l = (section.bf / 2 - section.k) / Abs(Math.Cos(Ang))
                Case 12
                    l = section.tf
                Case Else
            End Select
        End If
        Return l
    End Function
    ''' <summary>
    ''' Returns the plan point at distance d1 along P1→P2, with Z interpolated in the same ratio,
    ''' shifted by dShift along the direction FindAnglefromX(P1, P2) − π/2. P1 and P2 must differ in
    ''' plan, because the plan distance d is a divisor.
    ''' </summary>
    Public Shared Function ProjectionNode(ByRef P1 As NodeTools.Node, ByRef P2 As NodeTools.Node, ByRef d1 As Double, ByRef dShift As Double) As NodeTools.Node
        Dim Pnew As New NodeTools.Node(False)
        Dim Ang As Double = FindAnglefromX(P1, P2) - Math.PI / 2
        Dim d = Node_DistancePlan(P1, P2)
        ' d1/d is the fraction along the line. Example: d = 10 and d1 = 4 place the point 40% of
        ' the way from P1.
        Pnew.X = P1.X + (P2.X - P1.X) * d1 / d
        Pnew.Y = P1.Y + (P2.Y - P1.Y) * d1 / d
        Pnew.Z = P1.Z + (P2.Z - P1.Z) * d1 / d
        ' The sideways shift changes only X and Y, so Z stays at its interpolated value.
        Pnew.X += Math.Cos(Ang) * dShift
        Pnew.Y += Math.Sin(Ang) * dShift
        Return Pnew
    End Function
    ''' <summary>
    ''' Computes recommended weld lengths per side and hands each to form.AddOrAdjustMatchingWeld.
    ''' Section type 1 produces one side-0 weld; other sections produce four or five side welds.
    ''' StrutSectionType 1 produces none.
    ''' </summary>
    Public Shared Sub SetRecommendedWelds(ByRef form As SteelConnection, ByRef SP As StrutHelpers.Strut, ByRef Ang As Double, ByRef project As CountryLookup.ProjectModel)
        Dim Wd As Double
        Select Case SP.StrutSectionType
            Case 0
                Dim section As SteelBeamXml.SteelBeamSection
                If form.ConnectionBeamType = 0 Then
                    section = project.Corners(SP.SP_Index).BeamData
                Else
                    section = form.Beam
                    section.IsFlat = True
                End If

                Select Case section.Type
                    Case 1
                        Wd = Math.PI * section.D / Abs(Math.Cos(Ang))
                        Dim Pd1 As SlopeStability2.BearingPlate
                        If form.IsAtStartOfStrut(SP, project.Walers) Then
                            Pd1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedStartPlateTag)
                        Else
                            Pd1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedEndPlateTag)
                        End If
                        ' Without a bearing plate the length may be cut to the arc over the waler
                        ' width, as in AdjustWeldLength. With a plate, the full perimeter is kept.
                        If Pd1 Is Nothing Then
                            Dim Wal As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(project.Walers, form.WALER_TAG)
                            ' A missing waler returns before any weld is added.
                            If Wal Is Nothing Then Return
                            Dim bmx = project.DesignLoads(Wal.WL_Index)
                            Dim wbx = bmx.BM.bf
                            If bmx.UseMultipleBeams Then wbx = bmx.BM.bf * bmx.nBeams + bmx.Cclear * (bmx.nBeams - 1)
                            ' The arc is used only when the waler is narrower than the diameter;
                            ' otherwise the perimeter is kept.
                            If wbx < section.D Then
                                Dim Ang2 = Abs(Atan(wbx / section.D))
                                Wd = BinaryResources.GetDouble(15) * Ang2 * section.D / 2 / Abs(Math.Cos(Ang))
                            End If
                        End If
                        ' The single weld of a type-1 section is passed as side 0 with the flag
                        ' True. Every other call here passes False.
                        form.AddOrAdjustMatchingWeld(Wd, 0, True)

                    Case 2
                        ' A flat section divides the depth welds (sides 4 and 10) by the skew
                        ' factor. Otherwise the flange welds (sides 1 and 7) are divided.
                        If section.IsFlat Then
                            Wd = section.bf - 3 * section.tP
                            form.AddOrAdjustMatchingWeld(Wd, 7, False)
                            form.AddOrAdjustMatchingWeld(Wd, 1, False)
                            Wd = (section.D - 3 * section.tP) / Abs(Math.Cos(Ang))
                            form.AddOrAdjustMatchingWeld(Wd, 4, False)
                            form.AddOrAdjustMatchingWeld(Wd, 10, False)
                        Else
                            Wd = (section.bf - 3 * section.tP) / Abs(Math.Cos(Ang))
                            form.AddOrAdjustMatchingWeld(Wd, 7, False)
                            form.AddOrAdjustMatchingWeld(Wd, 1, False)
                            Wd = section.D - 3 * section.tP
                            form.AddOrAdjustMatchingWeld(Wd, 4, False)
                            form.AddOrAdjustMatchingWeld(Wd, 10, False)
                        End If
                    Case Else
                        ' T is overwritten with the clear web depth D − 2k, and the depth welds
                        ' below use it.
                        section.T = section.D - 2 * section.k
                        If section.IsFlat Then
                            Wd = section.bf
                            form.AddOrAdjustMatchingWeld(Wd, 7, False)
                            form.AddOrAdjustMatchingWeld(Wd, 1, False)
                            Wd = section.T / Abs(Math.Cos(Ang))
                            form.AddOrAdjustMatchingWeld(Wd, 10, False)
                            Wd = section.bf / 2 - section.k
                            form.AddOrAdjustMatchingWeld(Wd, 9, False)
                            form.AddOrAdjustMatchingWeld(Wd, 11, False)
                        Else
                            ' In this upright branch sides 7, 10, 4, 3 and 5 are set, and sides 1,
                            ' 9 and 11 are not.
                            Wd = section.bf / Abs(Math.Cos(Ang))
                            form.AddOrAdjustMatchingWeld(Wd, 7, False)
                            Wd = section.T
                            form.AddOrAdjustMatchingWeld(Wd, 10, False)
                            form.AddOrAdjustMatchingWeld(Wd, 4, False)
                            Wd = (section.bf / 2 - section.k) / Abs(Math.Cos(Ang))
                            form.AddOrAdjustMatchingWeld(Wd, 3, False)
                            form.AddOrAdjustMatchingWeld(Wd, 5, False)
                        End If
                End Select

            Case 1

        End Select
    End Sub
    ''' <summary>
    ''' Resolves the waler, strut and attached bearing plate from project data, chooses the strut
    ''' end at this waler, and computes the start node for the weld drawing paths.
    ''' </summary>
    Public Shared Sub SetWeldDrawingPathsPlan(ByRef form As SteelConnection, ByRef project As CountryLookup.ProjectModel)
        ' Any exception in the body, including one from a tag that resolves to Nothing, is caught
        ' and the sub returns without rethrowing.
        Try


            Dim Wal As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(project.Walers, form.WALER_TAG)
            Dim Plist = New List(Of NodeTools.Node)
            ' The waler's end nodes give Ang01, the waler direction used for the plate offset.
            Plist = Wal.GetStartEndNodes(project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, True)

            Dim SP As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(project.Struts, form.STRUT_TAG)
            Dim AngPref = ToRadians(form.AngHOR)
            Dim Plist2 = New List(Of NodeTools.Node)
            Plist2 = SP.GetStartEndNodes(0, project.Nodes, CountryLookup.Project3D.GeneralInfo, project.Walers, False, project, False, False)

            ' By default the strut's start node (Plist2(0)) is taken as the end at this waler.
            Dim IsSwitched As Boolean = True

            If SP.GENERALTYPE = 0 Then
                ' The end node is used instead when the strut's second waler reference is enabled
                ' and is the waler of this connection.
                If SP.UseWaleN2 AndAlso form.WALER_TAG = project.Walers(SP.WL2_Index).Tag Then IsSwitched = False

            End If
            Dim SS As New NodeTools.Node(False)


            If IsSwitched Then
                SS = Plist2(0).Clone(False)
            Else
                SS = Plist2(1).Clone(False)
            End If

            Dim Ang01 = FindAnglefromX(Plist(0), Plist(1))

            Dim Ang02 = FindAnglefromX(Plist2(0), Plist2(1))

            ' SS1 keeps the unshifted strut-end node, while SS may be moved off the plate below.
            Dim SS1 = SS.Clone(False)
            If IsSwitched Then
                ' A plate tag of 2 characters or fewer is treated as no plate, and SS stays at the
                ' strut end.
                If SP.AttachedStartPlateTag.Length > 2 Then

                    Dim plt1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedStartPlateTag)

                    If Not plt1 Is Nothing Then
                        Dim rdSh1 As Double = plt1.Thickness * CountryLookup.Project3D.GeneralInfo.Span
                        ' SS is moved from the strut end by the plate thickness in drawing units,
                        ' perpendicular to the waler.
                        SS = OffSetNodeObj(Plist2(0), rdSh1, Ang01 - Math.PI / 2, BinaryResources.GetDouble(8))
                    End If
                End If
            Else
                If SP.AttachedEndPlateTag.Length > 2 Then

                    Dim plt1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, SP.AttachedEndPlateTag)
                    If Not plt1 Is Nothing Then

                        Dim rdSh1 As Double = plt1.Thickness * CountryLookup.Project3D.GeneralInfo.Span
                        SS = OffSetNodeObj(Plist2(1), rdSh1, Ang01 - Math.PI / 2, BinaryResources.GetDouble(8))
                    End If
                End If
            End If

            ' The longer overload receives both the shifted node (SS) and the unshifted node
            ' (SS1), together with the end choice and the waler angle.
            SetWeldDrawingPathsPlan(form, SP, AngPref, IsSwitched, CountryLookup.Project3D.GeneralInfo, Ang01, SS, Wal, SS1, project)

        Catch ex As Exception

        End Try
    End Sub


End Class
End Module
