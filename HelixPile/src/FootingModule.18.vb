Imports System.Math

Partial Module FootingModule
    Partial Public Class Footing

        ''' <summary>
        ''' Builds the slab-strip summary as a string grid indexed (column, row). Row 0 holds the 14
        ''' headers, with unit labels taken from PIR. Row 1 holds the overall results, and each
        ''' later row holds one strip. Numbers go into String cells by implicit conversion. Moments
        ''' are rounded to PIR.Flags decimals, shear to PIR.Style + 1, and geometry to 3.
        ''' </summary>
        Public Function GenerateSlabStripSummaryTable(ByRef PIR As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim TR = SlabStrips.Count - 1
            ' With N strips TR is N - 1 and the row bound is N + 1, giving N + 2 rows: header,
            ' overall and one per strip. For example, 3 strips give rows 0..4. With no strips only
            ' the header and overall rows exist.
            Dim AA(13, TR + 2) As String

            AA(0, 0) = "No "
            AA(1, 0) = "X1 (" & PIR.Panel & ")"
            AA(2, 0) = "Y1 (" & PIR.Panel & ")"
            AA(3, 0) = "X2 (" & PIR.Panel & ")"
            AA(4, 0) = "Y2 (" & PIR.Panel & ")"
            AA(5, 0) = "maxM/w (" & PIR.Packaging & "/" & PIR.Panel & ")"
            AA(6, 0) = "minM/w (" & PIR.Packaging & "/" & PIR.Panel & ")"
            AA(7, 0) = "V/w (" & PIR.Material & "/" & PIR.Panel & ")"
            AA(8, 0) = "dim.width CL to CL"
            AA(9, 0) = "dim.width x face pile to CL"
            AA(10, 0) = "dim.width face pile to CL"
            AA(11, 0) = "design width (" & PIR.Panel & ")"
            AA(12, 0) = "Top steel"
            AA(13, 0) = "Bottom steel"

            Dim TC1 As Integer = 0
            ' These are indexes of the strips holding the largest maximum and smallest minimum
            ' moment per width. A negative index means no strip qualified, so the overall row
            ' shows "No value" instead.
            Dim iMmax = MOD_SlabStripGenerator.SlabStripGenerator.ReturnSlabStripMaxMomentPerWidthIndex(SlabStrips, False)
            Dim iMmin = MOD_SlabStripGenerator.SlabStripGenerator.ReturnSlabStripMinMomentPerWidthIndex(SlabStrips, False)
            TC1 += 1

            ' In the overall row the node coordinates do not apply, and columns 8 to 10 come from
            ' footing-level properties rather than from any single strip.
            AA(0, TC1) = "Overal"
            AA(1, TC1) = "N/A"
            AA(2, TC1) = "N/A"
            AA(3, TC1) = "N/A"
            AA(4, TC1) = "N/A"

            If iMmax >= 0 Then
                AA(5, TC1) = Math.Round(SlabStrips(iMmax).ReturnMaxMomentPerWidth, PIR.Flags)
            Else
                AA(5, TC1) = "No value"
            End If
            If iMmin >= 0 Then
                AA(6, TC1) = Math.Round(SlabStrips(iMmin).ReturnMinMomentPerWidth, PIR.Flags)
            Else
                AA(6, TC1) = "No value"
            End If
            AA(8, TC1) = Math.Round(ExtraDepth, 3)
            AA(9, TC1) = Math.Round(SecondaryMoment, 3)
            AA(10, TC1) = Math.Round(SlabOffsetZ, 3)

            AA(11, TC1) = "No value"
            AA(12, TC1) = "No value"
            AA(13, TC1) = "No value"

            ' TC1 starts this loop at 1, so the first strip lands in row 2 and is labelled "No 1".
            ' Each label is one less than its row.
            For Each MyStrip In SlabStrips
                TC1 += 1
                AA(0, TC1) = "No " & TC1 - 1
                AA(1, TC1) = Math.Round(MyStrip.StartNode.X, 3)
                AA(2, TC1) = Math.Round(MyStrip.StartNode.Y, 3)
                AA(3, TC1) = Math.Round(MyStrip.EndNode.X, 3)
                AA(4, TC1) = Math.Round(MyStrip.EndNode.Y, 3)
                AA(5, TC1) = Math.Round(MyStrip.ReturnMaxMomentPerWidth, PIR.Flags)
                AA(6, TC1) = Math.Round(MyStrip.ReturnMinMomentPerWidth, PIR.Flags)
                AA(7, TC1) = Math.Round(MyStrip.ReturnMaxShearPerWidth, PIR.Style + 1)
                ' The CL-to-CL column shows the larger of the strip's two offsets. Columns 9 and
                ' 10 show each offset on its own.
                AA(8, TC1) = Math.Round(Math.Max(MyStrip.OffsetX, MyStrip.OffsetY), 3)
                AA(9, TC1) = Math.Round(MyStrip.OffsetX, 3)
                AA(10, TC1) = Math.Round(MyStrip.OffsetY, 3)
                AA(11, TC1) = Math.Round(MyStrip.Width, 3)
                ' Reinforcement text is read only from the first sub-strip. Strips with no
                ' sub-strips show "N/A".
                If MyStrip.Strips.Count > 0 Then
                    AA(12, TC1) = MyStrip.Strips(0).GetPlacedReinforcementDescribeTop
                    AA(13, TC1) = MyStrip.Strips(0).GetPlacedReinforcementDescribeBottom
                Else
                    AA(12, TC1) = "N/A"
                    AA(13, TC1) = "N/A"
                End If
            Next
            Return AA
        End Function
        ''' <summary>
        ''' Copies the bottom set, top set and placed reinforcements of every sub-strip into the
        ''' sub-strip with the same indexes in F. F must have at least the same strip and sub-strip
        ''' counts. Any exception ends the copying quietly, and the strips copied before it keep
        ''' their new values.
        ''' </summary>
        Public Sub CopySlabStripReinforcementsToFooting(ByRef F As Footing)
            Try
                For i = 0 To SlabStrips.Count - 1
                    For j = 0 To SlabStrips(i).Strips.Count - 1
                        SlabStrips(i).Strips(j).CloneBotReinforcementSetTo(F.SlabStrips(i).Strips(j))
                        SlabStrips(i).Strips(j).CloneTopReinforcementSetTo(F.SlabStrips(i).Strips(j))
                        SlabStrips(i).Strips(j).ClonePlacedReinforcementsTo(F.SlabStrips(i).Strips(j))
                    Next
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Rebuilds FootingLinks with one link per edge of the footing outline. Each link holds
        ''' WallSolver stations spaced evenly along its edge. Every station's results are sized by
        ''' RedimWallResults(NoS, NonS).
        ''' </summary>
        Public Sub GenerateSideWalls(ByRef NoS As Integer)
            Dim ARRAYx() As Double, ARRAYy() As Double
            GeneratePathPTS(ARRAYx, ARRAYy, True, True)
            Dim ic As Integer = ARRAYx.GetUpperBound(0)
            ' If the path's last point differs from its first, the first point is appended. This
            ' closes the outline, so the edge loop also covers the closing edge.
            If (ARRAYx(ic) = ARRAYx(0)) = False Or (ARRAYy(ic) = ARRAYy(0)) = False Then
                ReDim Preserve ARRAYx(ic + 1), ARRAYy(ic + 1)
                ARRAYx(ic + 1) = ARRAYx(0)
                ARRAYy(ic + 1) = ARRAYy(0)
            End If

            ' Existing links are discarded, so each call replaces the whole set rather than adding
            ' to it.
            FootingLinks.Clear()

            ' The station spacing along each edge depends on the unit system.
            Dim EsSp As Double = BinaryResources.GetDouble(60)
            If CountryLookup.GeneralInfo.UnitSystem > 1 Then EsSp = BinaryResources.GetDouble(83)
            Dim BOTTOM As Double = GetSideWallElevationBOTTOM()
            Dim TOP As Double = GetSideWallElevationTOP()
            ' The wall height is divided into NonS sections. Assigning to Integer rounds the
            ' quotient, and the next line forces at least 3 sections.
            Dim NonS As Integer = (TOP - BOTTOM) / (BinaryResources.GetDouble(1) * EsSp)
            NonS = Math.Max(NonS, 3)

            For li = 0 To ARRAYx.GetUpperBound(0) - 1
                ' D1 is the number of intervals along the edge: the edge length over EsSp,
                ' rounded, and at least 1. For example, a 10-long edge with EsSp = 2 gives D1 = 5,
                ' and so 6 stations.
                Dim D1 As Integer = Math.Sqrt((ARRAYx(li + 1) - ARRAYx(li)) ^ 2 + (ARRAYy(li + 1) - ARRAYy(li)) ^ 2) / EsSp
                D1 = Math.Max(D1, 1)
                ' Every station on this edge stores the same angle: the edge direction measured
                ' from its end point back to its start, minus a constant.
                Dim NTF As Double = FindAnglefromX(ARRAYx(li + 1), ARRAYy(li + 1), ARRAYx(li), ARRAYy(li)) - BinaryResources.GetDouble(12)

                Dim TLC As New FootingLink
                TLC.N1.X = ARRAYx(li)
                TLC.N1.Y = ARRAYy(li)
                TLC.N2.X = ARRAYx(li + 1)
                TLC.N2.Y = ARRAYy(li + 1)

                Dim x1, y1 As Double

                ' The loop runs from 0 to D1 inclusive, so both edge ends get a station.
                ' Neighbouring edges therefore each have their own station at their shared corner.
                For ij = 0 To D1
                    x1 = ARRAYx(li) + ij / D1 * (ARRAYx(li + 1) - ARRAYx(li))
                    y1 = ARRAYy(li) + ij / D1 * (ARRAYy(li + 1) - ARRAYy(li))

                    Dim TFR As New WallAnalysis.WallSolver
                    TFR.RES.Spacing = 1
                    TFR.RES.x = x1
                    TFR.RES.y = y1
                    TFR.RES.Top = TOP
                    TFR.RES.L = TOP - BOTTOM
                    TFR.RES.ntf = NTF

                    TFR.RedimWallResults(NoS, NonS)
                    TLC.RES.Add(TFR)
                Next
                ' Each station's Spacing is its tributary length, half the distance between its
                ' neighbours. End stations get half an interval. For example, with a 10-long edge
                ' and D1 = 5, the ends get 1 and the interior stations get 2 each, summing to 10.
                ' Item(1) exists because D1 is at least 1.
                Dim D11 As Double = Math.Sqrt((ARRAYx(li) - TLC.RES.Item(1).RES.x) ^ 2 + (ARRAYy(li) - TLC.RES.Item(1).RES.y) ^ 2) / 2
                TLC.RES(0).Spacing = D11

                For ij = 1 To D1 - 1
                    D11 = Math.Sqrt((TLC.RES.Item(ij + 1).RES.x - TLC.RES.Item(ij - 1).RES.x) ^ 2 + (TLC.RES.Item(ij + 1).RES.y - TLC.RES.Item(ij - 1).RES.y) ^ 2) / 2
                    TLC.RES(ij).Spacing = D11
                Next
                D11 = Math.Sqrt((TLC.RES.Item(D1).RES.x - TLC.RES.Item(D1 - 1).RES.x) ^ 2 + (TLC.RES.Item(D1).RES.y - TLC.RES.Item(D1 - 1).RES.y) ^ 2) / 2
                TLC.RES(D1).Spacing = D11

                FootingLinks.Add(TLC)
            Next
        End Sub
        ''' <summary>
        ''' Applies this footing's load to wall HRES at stage node cnode. It picks the footing side
        ''' nearest the wall line and checks that the station lies within reach of it. It then turns
        ''' the load into a vertical stress increment over a depth band below the base.
        ''' SurchargeApplyLateralFromVertical then converts that increment to lateral pressure.
        ''' </summary>
        Public Sub CIRIA_METHOD(ByRef HRES As WallAnalysis.WallSolver, ByRef cnode As Integer, ByRef Npath As StageListHelpers.StageSettings, ByRef iBoring As SummaryTableBuilder.DesignSection, ByRef jSoil As List(Of EarthPressure.SoilLayer2), ByRef Sur As Double, ByRef RankineStatus As SoilCodeDefaults.SoilCodeSet, ByRef AL As CountryLookup.ProjectModel)
            ' Clamps the node to the last pressure entry. For example, cnode 7 with a Pressures
            ' bound of 4 reads entry 4.
            Dim cnde As Integer = Min(cnode, Pressures.GetUpperBound(0))
            ' wd stays -1 in this overload, so only the left-side arrays receive the increment at
            ' the branch below.
            Dim wd As Integer = -1
            Dim P1 As New SectionAnalysis.NodePoint, P2 As New SectionAnalysis.NodePoint, PGR As New SectionAnalysis.NodePoint
            Dim GGy As Double

            PGR.x = HRES.XCoordinate()
            PGR.y = HRES.RES.y

            ' The nearest side's corners come back in P1 and P2. GGy receives the footing's extent
            ' along the projection, taken as the spread of the projected side midpoints.
            SetCloserSideToWallLine(PGR.x, PGR.y, ToRadians(iBoring.AngleFromY + BinaryResources.GetDouble(198)), P1, P2, GGy)
            Dim DISTANCE As Double = FindDiststanceToWallLine(PGR.x, PGR.y, ToRadians(iBoring.AngleFromY + BinaryResources.GetDouble(198)), P1, P2)

            ' The side length is widened by DISTANCE at each end. DI is the reach from the side
            ' midpoint. For example, a side of 2 with DISTANCE 1 gives BScaled = 4 and DI = √5 ≈
            ' 2.24.
            Dim BminusDT As Double = Math.Sqrt((P1.x - P2.x) ^ 2 + (P1.y - P2.y) ^ 2)
            Dim BScaled As Double = BminusDT + 2 * DISTANCE
            Dim DI As Double = Math.Sqrt(DISTANCE ^ 2 + (BminusDT * 0.5 + DISTANCE) ^ 2)

            ' A station farther than DI from the side midpoint gets no load, and the call changes
            ' nothing.
            If Math.Sqrt((PGR.x - 0.5 * (P1.x + P2.x)) ^ 2 + (PGR.y - 0.5 * (P1.y + P2.y)) ^ 2) <= DI Then
                Dim Pu, PGrou As Double
                ' The footing load at this node is spread over GGy times the widened side length.
                Pu = Pressures(cnde) / (GGy * BScaled)

                Dim T11 As DeepExLink.Vertex = GetTransformedCoordinates(HRES.XCoordinate(), HRES.RES.y, iBoring.AngleFromY)

                Dim ilayer = iBoring.BoringAtX(HRES.XCoordinate(), cnde, jSoil)
                ' Soil is read below the base at the station's transformed x. Its friction angle
                ' drives both depths and Ka.
                Dim sINFOM As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(cnde, T11.x, Me.BaseElevation - BinaryResources.GetDouble(241), iBoring, ilayer, jSoil, RankineStatus, True, False, False, False, AL)
                Dim DepthA As Double = CIRIA_METHOD_depthA(DISTANCE, sINFOM.FrictionAngle)
                Dim DepthCD As Double = CIRIA_METHOD_depthCD(DISTANCE, GGy, sINFOM.FrictionAngle)
                PGrou = CIRIA_Pn_Footing_Svo(Pu, DISTANCE, GGy, DepthA, DepthCD, sINFOM.FrictionAngle)

                If Sur <> 1 Then PGrou *= Sur
                SurfaceCalculations.Y_SurfaceNoWalls(HRES.XCoordinate(), Npath)
                Dim ELLHAT As Double = Me.BaseElevation - DepthA
                Dim ELLR As Double = Me.BaseElevation - DepthCD
                Dim TLN As Integer = HRES.NodeCount()
                ' The arrays are sized from NodeCount and start at zero. Only one pair is filled,
                ' and the other pair is passed on as zeros.
                Dim SVINCLEFTREF(TLN) As Double, SVINCLEFTINC(TLN) As Double, Rvincr(TLN) As Double, RVincF(TLN) As Double
                If wd <= 0 Then
                    CIRIA_SetSVinc(HRES, SVINCLEFTREF, SVINCLEFTINC, ELLHAT, ELLR, PGrou)
                Else
                    CIRIA_SetSVinc(HRES, Rvincr, RVincF, ELLHAT, ELLR, PGrou)
                End If
                SoilSpringSetup.MseCalculator.SurchargeApplyLateralFromVertical(HRES, cnode, Npath, SVINCLEFTREF, SVINCLEFTINC, Rvincr, RVincF)
            End If

        End Sub
        ''' <summary>
        ''' Works like the other overload, with these differences. The load point is the wall's
        ''' force point 1 when the footing is on side 1 of wall wallIndex, otherwise point 0. Soil
        ''' comes from the design section at the first wall's position. wd chooses which array pair
        ''' is filled, and bk is passed to the lateral conversion.
        ''' </summary>
        Public Sub CIRIA_METHOD(ByRef HRES As WallAnalysis.WallSolver, ByRef cnode As Integer, ByRef Npath As StageListHelpers.StageSettings, ByRef iBoring As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer, ByRef jSoil As List(Of EarthPressure.SoilLayer2), ByRef Sur As Double, ByRef RankineStatus As SoilCodeDefaults.SoilCodeSet, ByRef bk As WallAnalysis.RetainingWall, ByRef AL As CountryLookup.ProjectModel)

            Dim cnde As Integer = Min(cnode, Pressures.GetUpperBound(0))
            Dim wd = iBoring.PointIsOnSide(cnde, CenterX, CenterY, wallIndex)

            Dim P1 As New SectionAnalysis.NodePoint, P2 As New SectionAnalysis.NodePoint, PGR As New SectionAnalysis.NodePoint

            PGR.x = bk.ForcePoints(0).X
            PGR.y = bk.ForcePoints(0).Y
            If wd = 1 Then
                PGR.x = bk.ForcePoints(1).X
                PGR.y = bk.ForcePoints(1).Y
            End If
            Dim GGy As Double
            SetCloserSideToWallLine(PGR.x, PGR.y, ToRadians(iBoring.AngleFromY + BinaryResources.GetDouble(198)), P1, P2, GGy)
            Dim DISTANCE As Double = FindDiststanceToWallLine(PGR.x, PGR.y, ToRadians(iBoring.AngleFromY + BinaryResources.GetDouble(198)), P1, P2)

            Dim BminusDT As Double = Math.Sqrt((P1.x - P2.x) ^ 2 + (P1.y - P2.y) ^ 2)
            Dim BScaled As Double = BminusDT + 2 * DISTANCE
            Dim DI As Double = Math.Sqrt(DISTANCE ^ 2 + (BminusDT * 0.5 + DISTANCE) ^ 2)

            If Math.Sqrt((PGR.x - 0.5 * (P1.x + P2.x)) ^ 2 + (PGR.y - 0.5 * (P1.y + P2.y)) ^ 2) <= DI Then
                Dim Pu, PGrou As Double
                Pu = Pressures(cnde) / (GGy * BScaled)

                Dim T11 As DeepExLink.Vertex
                T11 = GetTransformedCoordinates(iBoring.Walls(0).MyWall.X, iBoring.Walls(0).MyWall.Y, iBoring.AngleFromY)

                Dim sINFOM As EarthPressure.SoilLayer2 = iBoring.SoilAt_XYZ_DS(cnde, T11.x, Me.BaseElevation - BinaryResources.GetDouble(241), jSoil, RankineStatus, True, False, False, AL.Slabs, AL.Borings, AL)

                Dim DepthA As Double = CIRIA_METHOD_depthA(DISTANCE, sINFOM.FrictionAngle)
                Dim DepthCD As Double = CIRIA_METHOD_depthCD(DISTANCE, GGy, sINFOM.FrictionAngle)
                PGrou = CIRIA_Pn_Footing_Svo(Pu, DISTANCE, GGy, DepthA, DepthCD, sINFOM.FrictionAngle)

                If Sur <> 1 Then PGrou *= Sur
                iBoring.GroundElev(cnde, wd)
                Dim ELLHAT As Double = Me.BaseElevation - DepthA
                Dim ELLR As Double = Me.BaseElevation - DepthCD
                ' CIRIA_SetSVinc indexes up to RR.NodeCount(), so this bound must be at least that
                ' count.
                Dim TLN As Integer = HRES.RES.EL.GetUpperBound(0)
                Dim SVINCLEFTREF(TLN) As Double, SVINCLEFTINC(TLN) As Double, Rvincr(TLN) As Double, RVincF(TLN) As Double
                If wd <= 0 Then
                    CIRIA_SetSVinc(HRES, SVINCLEFTREF, SVINCLEFTINC, ELLHAT, ELLR, PGrou)
                Else
                    CIRIA_SetSVinc(HRES, Rvincr, RVincF, ELLHAT, ELLR, PGrou)
                End If

                SurchargeCalculations.SurchargeApplyLateralFromVertical(HRES, cnode, Npath, SVINCLEFTREF, SVINCLEFTINC, Rvincr, RVincF, bk)
            End If

        End Sub
        ''' <summary>
        ''' Returns the depth B·tan(fr), with fr in radians. For example, B = 2 and fr = 0.5236
        ''' (30°) give about 1.155.
        ''' </summary>
        Public Function CIRIA_METHOD_depthA(ByRef B As Double, ByRef fr As Double) As Double
            Return (B * Math.Tan(fr))
        End Function
        ''' <summary>
        ''' Returns (B + D) / tan(c − fr/2), where c is a stored constant. The depth grows with both
        ''' distance and footing extent. With no declared return type the result is an Object.
        ''' </summary>
        Public Function CIRIA_METHOD_depthCD(ByRef B As Double, ByRef D As Double, ByRef fr As Double)
            Dim B1 = B / Math.Tan(BinaryResources.GetDouble(231) - fr / 2)
            Dim D1 = D / Math.Tan(BinaryResources.GetDouble(231) - fr / 2)
            Return (B1 + D1)
        End Function

        ''' <summary>
        ''' Builds the footing's four corners from its centre and base widths, rotated by THETA when
        ''' it is non-zero. It projects each side's midpoint with respect to the line through (x, y)
        ''' at angle ang. The side with the smallest projected value is returned through P1 and P2,
        ''' and D receives the spread between the largest and smallest values.
        ''' </summary>
        Private Sub SetCloserSideToWallLine(ByRef x As Double, ByRef y As Double, ByRef ang As Double, ByRef P1 As SectionAnalysis.NodePoint, ByRef p2 As SectionAnalysis.NodePoint, ByRef D As Double)
            Dim PI1(0 To 3) As Integer
            Dim PI2(0 To 3) As Integer
            Dim PX(0 To 3) As Double
            Dim PY(0 To 3) As Double
            Dim Di As Integer, SIDE As Integer

            ' Corner order is (+x,−y), (−x,−y), (−x,+y), (+x,+y). Side i joins corner i to corner
            ' i + 1, and side 3 closes back to corner 0.
            PX(0) = Me.CenterX + BaseWidthX / 2
            PX(1) = Me.CenterX - BaseWidthX / 2
            PX(2) = PX(1)
            PX(3) = PX(0)

            PY(0) = Me.CenterY - BaseWidthY / 2
            PY(1) = PY(0)
            PY(2) = Me.CenterY + BaseWidthY / 2
            PY(3) = PY(2)
            If THETA <> 0 Then Rotate_CoordinatesMult(PX, PY, Me.CenterX, Me.CenterY, THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            Dim PLINE(0 To 3) As HelixPile.sNodeCl
            For Di = 0 To 2
                PLINE(Di) = New HelixPile.sNodeCl
                PLINE(Di).x = 0.5 * (PX(Di) + PX(Di + 1))
                PLINE(Di).y = 0.5 * (PY(Di) + PY(Di + 1))
            Next
            Di = 3
            PLINE(Di) = New HelixPile.sNodeCl
            PLINE(Di).x = 0.5 * (PX(Di) + PX(0))
            PLINE(Di).y = 0.5 * (PY(Di) + PY(0))
            Dim PX0(0 To 3) As Double
            Dim GFE As New HelixPile.sNodeCl
            Dim MinLDD As Double, MaxLDD As Double
            GFE.x = x
            GFE.y = y
            For Di = 0 To 3
                PX0(Di) = FindDistance_ProjectionPointofpointinline_to_point(GFE, ang, PLINE(Di))
            Next

            ' SIDE starts at 0 and changes only on a strictly smaller value, so ties keep the
            ' lower-numbered side.
            MinLDD = PX0(0)
            MaxLDD = PX0(0)
            For Di = 1 To 3
                If PX0(Di) < MinLDD Then
                    MinLDD = PX0(Di)
                    SIDE = Di
                End If
                MaxLDD = Max(PX0(Di), MaxLDD)
            Next
            D = Math.Abs(MaxLDD - MinLDD)

            ' Side 3 ends at corner 0 because there is no corner 4.
            Select Case SIDE
                Case 3
                    P1.x = PX(SIDE)
                    P1.y = PY(SIDE)
                    p2.x = PX(0)
                    p2.y = PY(0)
                Case Else
                    P1.x = PX(SIDE)
                    P1.y = PY(SIDE)
                    p2.x = PX(SIDE + 1)
                    p2.y = PY(SIDE + 1)
            End Select
        End Sub
        ''' <summary>
        ''' Projects the midpoint of P1–P2 with respect to the line through (x, y) at angle ang,
        ''' returning the projection point.
        ''' </summary>
        Public Function FindProjectionPointOnWallLine(ByRef x As Double, ByRef y As Double, ByRef ang As Double, ByRef P1 As SectionAnalysis.NodePoint, ByRef p2 As SectionAnalysis.NodePoint) As SectionAnalysis.NodePoint
            Dim Ptem As New SectionAnalysis.NodePoint
            Dim PInt As New SectionAnalysis.NodePoint
            Ptem.x = 0.5 * (P1.x + p2.x)
            Ptem.y = 0.5 * (P1.y + p2.y)
            FindProjectionPointToLine(x, y, ang, Ptem.x, Ptem.y, PInt.x, PInt.y)
            Return PInt
        End Function
        ''' <summary>
        ''' Measures the midpoint of P1–P2 with the same projection helper that
        ''' SetCloserSideToWallLine uses. This keeps the distance consistent with how the side was
        ''' chosen.
        ''' </summary>
        Public Function FindDiststanceToWallLine(ByRef x As Double, ByRef y As Double, ByRef ang As Double, ByRef P1 As SectionAnalysis.NodePoint, ByRef p2 As SectionAnalysis.NodePoint) As Double
            Dim Ptem As New HelixPile.sNodeCl
            Dim PInt As New HelixPile.sNodeCl
            PInt.x = x
            PInt.y = y
            Ptem.x = 0.5 * (P1.x + p2.x)
            Ptem.y = 0.5 * (P1.y + p2.y)

            Return FindDistance_ProjectionPointofpointinline_to_point(PInt, ang, Ptem)
        End Function
        ''' <summary>
        ''' Returns c·QU·Ka² / (2 + (1 + Ka²)·B/DS), with Ka the Rankine coefficient for fr. For
        ''' example, Ka = 0.5 and B/DS = 2 give a denominator of 4.5, so the result is
        ''' c·QU·0.25/4.5.
        ''' </summary>
        Public Function CIRIA_Pn_Footing(ByRef QU As Double, ByRef B As Double, ByRef DS As Double, ByRef DEP_h As Double, ByRef DEP_w As Double, ByRef fr As Double) As Double
            Dim KA As Double = EarthPressure.Rankine_Ka(fr, True)
            Return BinaryResources.GetDouble(15) * QU * KA ^ 2 / (2 + (1 + KA ^ 2) * B / DS)
        End Function
        ''' <summary>
        ''' Dividing by Ka turns the lateral value above into its vertical counterpart, c·QU·Ka /
        ''' (…).
        ''' </summary>
        Public Function CIRIA_Pn_Footing_Svo(ByRef QU As Double, ByRef B As Double, ByRef DS As Double, ByRef DEP_h As Double, ByRef DEP_w As Double, ByRef fr As Double) As Double
            Dim B_PL As Double = CIRIA_Pn_Footing(QU, B, DS, DEP_h, DEP_w, fr)
            Dim KA As Double = EarthPressure.Rankine_Ka(fr, True)
            Return B_PL / KA
        End Function
        ''' <summary>
        ''' Adds a triangular vertical increment to nodes with ELLR &lt; EL ≤ ELLHAT. It runs from 0
        ''' at ELLR up to PGrou at ELLHAT. For example, with ELLHAT = −1 and ELLR = −5, a node at −2
        ''' gets PGrou·3/4. INC copies REF's running total, and REF is then zeroed at the node found
        ''' for ELLHAT, or at node 0 if none is found.
        ''' </summary>
        Public Sub CIRIA_SetSVinc(ByRef RR As WallAnalysis.WallSolver, ByRef SVINCLEFTREF() As Double, ByRef SVINCLEFTINC() As Double, ByRef ELLHAT As Double, ByRef ELLR As Double, ByRef PGrou As Double)
            Dim DHPR As Double, PP As Double, i As Integer
            DHPR = ELLHAT - ELLR
            For i = 0 To RR.NodeCount()
                If RR.RES.EL(i) <= ELLHAT And RR.RES.EL(i) > ELLR Then
                    PP = PGrou * (RR.RES.EL(i) - ELLR) / DHPR
                    SVINCLEFTREF(i) += PP
                    SVINCLEFTINC(i) = SVINCLEFTREF(i)
                End If
            Next
            Dim iat As Integer = RR.Find_iAtEL(ELLHAT)
            iat = Max(iat, 0)
            SVINCLEFTREF(iat) = 0
        End Sub
        ''' <summary>
        ''' Same band and triangle as the other overload, scaled by 1 + Slopa·(ELLHAT − EL)/(ELLHAT
        ''' − ELLR). The factor is 1 at ELLHAT and approaches 1 + Slopa near ELLR, where Slopa =
        ''' (TOS − BOS)/(ELLHAT − ELLR).
        ''' </summary>
        Public Sub CIRIA_SetSVinc(ByRef RR As WallAnalysis.WallSolver, ByRef SVINCLEFTREF() As Double, ByRef SVINCLEFTINC() As Double, ByRef ELLHAT As Double, ByRef ELLR As Double, ByRef PGrou As Double, ByRef BOS As Double, ByRef TOS As Double)
            Dim DHPR As Double, PP As Double, i As Integer
            Dim Slopa As Double = (TOS - BOS) / (ELLHAT - ELLR)
            DHPR = ELLHAT - ELLR
            For i = 0 To RR.RES.EL.GetUpperBound(0)
                If RR.RES.EL(i) <= ELLHAT And RR.RES.EL(i) > ELLR Then
                    PP = PGrou * (RR.RES.EL(i) - ELLR) / DHPR
                    PP *= (1 + Slopa * (ELLHAT - RR.RES.EL(i)) / (ELLHAT - ELLR))
                    SVINCLEFTREF(i) += PP
                    SVINCLEFTINC(i) = SVINCLEFTREF(i)
                End If
            Next
            Dim iat As Integer = RR.Find_iAtEL(ELLHAT)
            iat = Max(iat, 0)
            SVINCLEFTREF(iat) = 0
        End Sub
        Public Shared Sub ImportFootingJointReactionsSAP2000_Excel()
        End Sub
        ''' <summary>
        ''' Rotates the local point about the origin by THETA (converted from degrees), then shifts
        ''' it by CenterX + Width and CenterY + Depth. Rotation comes first, so the shift itself is
        ''' not rotated.
        ''' </summary>
        Public Sub SetCoordinatesX1Y1toGlobal(ByRef X1 As Double, ByRef Y1 As Double)
            Rotate_Coordinates(X1, Y1, 0, 0, ToRadians(THETA))
            X1 += (CenterX + Width)
            Y1 += (CenterY + Depth)
        End Sub
    End Class

End Module
