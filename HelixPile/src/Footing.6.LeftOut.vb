' Holds a pile placed in a footing and the footing's own plan, strip, side-wall and surcharge
' routines. FootingPile keeps the pile's local offset and rotation, its pile, user p-y factors and
' a detailed section state: Copy duplicates it into another instance, ResetDetailedSection
' rebuilds the state from the pile's section, and Draw paints it in plan. Footing builds the strip
' summary table and copies strip reinforcement between footings. GenerateSideWalls lays out
' perimeter walls with result nodes. CIRIA_METHOD finds the footing side nearest a wall node,
' turns the stage load into a vertical stress profile with the depth and pressure helpers, and
' hands it to the lateral surcharge routine.
Partial Module MOD_Footings
    Partial Public Class FootingPile
        Public localX As Double
        Public localY As Double
        ''' <summary>
        ''' Rotation in degrees: Draw adds it to the footing angle before drawing.
        ''' </summary>
        Public localROT As Double
        Public MyPile As New MOD_PileClass.Pile
        Public PileIsFixed As Boolean
        Public UserPY As New PYgroupFactors
        ''' <summary>
        ''' Detailed section state that ResetDetailedSection and the non-helical branch of Draw
        ''' rebuild from the first pile segment's section.
        ''' </summary>
        Public DET As New SectionAnalysis.SectionState
        Public EmbedmentIntoCap As Double = -1.0
        ''' <summary>
        ''' Draw outlines the header plate only when this is set and PlateB is positive.
        ''' </summary>
        Public UseHeaderPlate As Boolean = False
        Public PlateB As Double = 0.0
        Public PlateT As Double = 0.0
        ''' <summary>
        ''' Copies every field except DET onto F. F receives fresh pile and p-y objects that are
        ''' then filled, so the two footing piles never share those objects; F must already exist.
        ''' </summary>
        Public Sub Copy(ByRef F As FootingPile)
            F.localX = localX
            F.localY = localY
            F.localROT = localROT
            F.PileIsFixed = PileIsFixed
            F.MyPile = New MOD_PileClass.Pile
            F.UserPY = New PYgroupFactors
            F.EmbedmentIntoCap = EmbedmentIntoCap
            F.UseHeaderPlate = UseHeaderPlate
            F.PlateB = PlateB
            F.PlateT = PlateT

            UserPY.Copy(F.UserPY)
            Call Me.MyPile.MyPile.CopySupport(Me.MyPile.MyPile, F.MyPile.MyPile, True, True)
        End Sub

        ''' <summary>
        ''' Reads the section index from segment Li(0), so the pile needs at least one segment. It
        ''' works on a private copy of the section, and section type 7 is passed on as composite.
        ''' </summary>
        Public Sub ResetDetailedSection()
            Dim ISCOMPOSITE As Boolean
            Dim Sect1 As New ConcreteSection(1)
            Dim MyH As Integer = Me.MyPile.MyPile.Li(0).NonHelicalIndex
            Call SectionModule.CopySections(ModMain.NonHelicalSections(MyH).getConcreteSection, Sect1)
            If (Sect1.Type = 7) Then ISCOMPOSITE = True
            Me.DET.SetFromConcreteSection(Sect1, 0, True, ISCOMPOSITE, False, 0, False, 0, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        End Sub

        ''' <summary>
        ''' Draws the pile at its own X and Y.
        ''' </summary>
        Public Sub Draw(ByRef g As Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, MyN As Integer, Xo As Double, Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByVal FootingTHETA As Double = 0.0)
            Draw(g, MyG, MyN, Xo, Yo, MyI, MyPile.MyPile.X, MyPile.MyPile.Y, FootingTHETA)
        End Sub
        Public Sub Draw(ByRef g As Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, MyN As Integer, Xo As Double, Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyPileX As Double, ByRef MyPileY As Double, Optional ByVal FootingTHETA As Double = 0.0)
            'draw at current dir.....can form the basis of the general group drawer
            With MyI
                ' Overwrites the bounds of the caller's MyI from the graph settings before
                ' anything is drawn.
                .Left = MyG.Xmin
                .Right = MyG.Xmin
                .Top = MyG.Ymax
                .Bottom = MyG.Ymin
            End With
            'right now we are looking from the top.....
            Dim R1 As Double = Me.localROT + FootingTHETA
            Dim SCALE As Double
            ' Scale for rebars and steel beams: screen pixels per graph unit times the section
            ' unit conversion.
            SCALE = MyG.XScale * MyI.ConvDX
            ' Pile centre in pixels. X runs right from Xmin and Y is flipped from Ymax because
            ' screen Y grows downward; both use XScale. For example, Xo=10, Xmin=0, X=5 and
            ' XScale=20 give x1=110.
            Dim x1 As Integer = Xo + (MyPileX - MyG.Xmin) * MyG.XScale
            Dim Y1 As Integer = Yo + (MyG.Ymax - MyPileY) * MyG.XScale
            ' Helical piles draw themselves, given the helical anchor at the pile's Index.
            If Me.MyPile.MyPile.IsHelical Then
                Call Me.MyPile.MyPile.DrawPlanHelicalPile(g, MyN, Xo, Yo, MyG, MyI, ModMain.HelicalAnchors(Me.MyPile.MyPile.Index), MyPileX, MyPileY, R1, MyPile.MyPile.DetectPathPlan)
            Else
                'get a detailed section
                Dim CSP1 As New ConcreteSection(1)
                Dim cc As Integer = Me.MyPile.MyPile.Li(0).NonHelicalIndex
                Call SectionModule.CopySections(ModMain.NonHelicalSections(cc).getConcreteSection, CSP1)
                ' Fresh outline path, filled by SetFromConcreteSection and drawn just below.
                DET.Outline = New Drawing2D.GraphicsPath
                Call DET.SetFromConcreteSection(CSP1, 0.0, True, False, True, 0, CSP1.IsEnabled, 1, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
                ' 90 - localROT - FootingTHETA degrees equals the rebar angle pi/2 - R1 radians
                ' used next. For R1=30 both give 60 degrees, about 1.047 rad. The steel beams
                ' receive R1 itself.
                Call DET.DrawRotatedPlan(g, Xo, Yo, MyG.XScale, MyI.ConvDX, ToRadians(90 - localROT - FootingTHETA), MyG, MyPileX, MyPileY, DET.Outline)
                Call DET.DrawPositionedRebarsRotated(g, DET.Rebars, False, x1, Y1, MyG.XScale, SCALE, -R1 * Math.PI / 180 + Math.PI / 2, Color.Black)

                Call DET.DrawPositionedSteelBeamsRotated(g, CSP1.SteelBeams, False, x1, Y1, MyG.XScale, SCALE, R1, MOD_3D_Project.Project3D.GeneralInfo)
            End If
            If Me.UseHeaderPlate Then
                If Me.PlateB > 0.0 Then
                    ' Plate corners come back as a node path that is drawn closed with a dashed
                    ' pen.
                    Dim NODES As List(Of SlabReinforcement.SlabPoint) = ReturnHeaderPlateCoordinatePath(MyI, True, FootingTHETA)
                    Dim PN As New Pen(Brushes.Black)
                    PN.DashStyle = Drawing2D.DashStyle.Dash
                    Call MOD_Draw2DPlan.DrawClosedNodePathPlan(NODES, g, Xo, Yo, MyG, PN)
                End If

            End If
            ' Pile name drawn 4 pixels up and left of its centre.
            g.DrawString(MyPile.MyPile.Name, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, x1 - 4, Y1 - 4)
        End Sub

    End Class
    Partial Class Footing
        ''' <summary>
        ''' Plan centre x, y and the elevation z. CIRIA_METHOD samples the soil just below z and
        ''' measures its influence depths down from it.
        ''' </summary>
        Public x As Double
        Public z As Double
        Public y As Double
        ''' <summary>
        ''' Extra offsets added after rotation in SetCoordinatesX1Y1toGlobal.
        ''' </summary>
        Public xg As Double
        Public yg As Double
        Public L As Double
        ''' <summary>
        ''' Plan dimensions along the footing's local x and y. They set the corners in
        ''' SetCloserSideToWallLine.
        ''' </summary>
        Public Bx As Double
        Public By As Double
        ''' <summary>
        ''' One load per index. CIRIA_METHOD caps the stage index at the last entry.
        ''' </summary>
        Public P() As Double
        ''' <summary>
        ''' Footing rotation in degrees.
        ''' </summary>
        Public THETA As Double

        ''' <summary>
        ''' Returns a 14-row table. Column 0 holds headers, column 1 the critical row, and each
        ''' strip fills one column from 2 on. Three strips give rtn(13,4); with none, only the
        ''' header and critical columns remain.
        ''' </summary>
        Public Function GenerateSlabStripSummaryTable(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim rtn(,) As String
            Dim N2 As Integer
            N2 = SlabStrips.Count - 1
            ReDim rtn(13, N2 + 2)
            rtn(0, 0) = "Strip "
            rtn(1, 0) = "x1 (" & MyI.UnitL & ")"
            rtn(2, 0) = "y1 (" & MyI.UnitL & ")"
            rtn(3, 0) = "x2 (" & MyI.UnitL & ")"
            rtn(4, 0) = "y2 (" & MyI.UnitL & ")"
            rtn(5, 0) = "MmaxU (" & MyI.UnitM & "/" & MyI.UnitL & ")"
            rtn(6, 0) = "MminU (" & MyI.UnitM & "/" & MyI.UnitL & ")"
            rtn(7, 0) = "VmaxU (" & MyI.UnitF & "/" & MyI.UnitL & ")"
            rtn(8, 0) = "RAT.STR"
            rtn(9, 0) = "RAT.STR.M"
            rtn(10, 0) = "RAT.STR.V"
            rtn(11, 0) = "Width (" & MyI.UnitL & ")"

            rtn(12, 0) = "Ast.Top"
            rtn(13, 0) = "Ast.Bot"
            Dim IX As Integer
            ' A negative index leaves the critical moment cell blank.
            Dim IMAX As Integer = SlabStripGenerator.ReturnSlabStripMaxMomentPerWidthIndex(SlabStrips, False)
            Dim IMIN As Integer = SlabStripGenerator.ReturnSlabStripMinMomentPerWidthIndex(SlabStrips, False)

            IX = 0
            IX += 1
            rtn(0, IX) = "Critical"
            rtn(1, IX) = "-"
            rtn(2, IX) = "-"
            rtn(3, IX) = "-"
            rtn(4, IX) = "-"
            If (IMAX >= 0) Then
                rtn(5, IX) = CStr(Math.Round(SlabStrips(IMAX).ReturnMaxMomentPerWidth, MyI.RoundM))
            Else
                rtn(5, IX) = " "
            End If
            If (IMIN >= 0) Then
                rtn(6, IX) = CStr(Math.Round(SlabStrips(IMIN).ReturnMinMomentPerWidth, MyI.RoundM))
            Else
                rtn(6, IX) = " "
            End If
            ' The critical ratios come from the footing's stored maxima, not from the loop below.
            rtn(8, IX) = CStr(Math.Round(RAT_MAX_STR, 3))
            rtn(9, IX) = CStr(Math.Round(RAT_MAX_STR_MOMENT, 3))
            rtn(10, IX) = CStr(Math.Round(RAT_MAX_STR_SHEAR, 3))
            rtn(11, IX) = " "
            rtn(12, IX) = " "
            rtn(13, IX) = " "

            For Each SS As SlabStrip In SlabStrips
                IX += 1
                ' IX is 2 for the first strip, so the strips are labelled from 1.
                rtn(0, IX) = "Strip " & IX - 1
                rtn(1, IX) = CStr(Math.Round(SS.StartNode.X, 3))
                rtn(2, IX) = CStr(Math.Round(SS.StartNode.Y, 3))
                rtn(3, IX) = CStr(Math.Round(SS.EndNode.X, 3))
                rtn(4, IX) = CStr(Math.Round(SS.EndNode.Y, 3))

                rtn(5, IX) = CStr(Math.Round(SS.ReturnMaxMomentPerWidth, MyI.RoundM))
                rtn(6, IX) = CStr(Math.Round(SS.ReturnMinMomentPerWidth, MyI.RoundM))
                rtn(7, IX) = CStr(Math.Round(SS.ReturnMaxShearPerWidth, MyI.RoundF + 1))
                ' The overall ratio is the larger of the moment and shear ratios.
                rtn(8, IX) = CStr(Math.Round(Math.Max(SS.RAT_STR_MCAP, SS.RAT_STR_VCAP), 3))
                rtn(9, IX) = CStr(Math.Round(SS.RAT_STR_MCAP, 3))
                rtn(10, IX) = CStr(Math.Round(SS.RAT_STR_VCAP, 3))
                rtn(11, IX) = CStr(Math.Round(SS.Width, 3))
                ' Reinforcement text comes from the first sub-strip only, or "-" when the strip
                ' has none.
                If (SS.Strips.Count > 0) Then
                    rtn(12, IX) = SS.Strips(0).GetPlacedReinforcementDescribeTop
                    rtn(13, IX) = SS.Strips(0).GetPlacedReinforcementDescribeBottom
                Else

                    rtn(12, IX) = "-"
                    rtn(13, IX) = "-"
                End If
            Next
            Return rtn
        End Function
        ''' <summary>
        ''' Copies by matching strip and sub-strip indices. F2 must have at least the same layout;
        ''' any exception stops the copy silently and keeps what was already copied.
        ''' </summary>
        Public Sub CopySlabStripReinforcementsToFooting(ByRef F2 As Footing)
            Try
                For I = 0 To SlabStrips.Count - 1
                    For j = 0 To SlabStrips(I).Strips.Count - 1
                        SlabStrips(I).Strips(j).CloneBotReinforcementSetTo(F2.SlabStrips(I).Strips(j))
                        SlabStrips(I).Strips(j).CloneTopReinforcementSetTo(F2.SlabStrips(I).Strips(j))
                        SlabStrips(I).Strips(j).ClonePlacedReinforcementsTo(F2.SlabStrips(I).Strips(j))

                    Next
                Next I
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Rebuilds SideWalls from the footing outline, one wall per edge, each with result nodes
        ''' sized for nSTAGES stages.
        ''' </summary>
        Public Sub GenerateSideWalls(ByRef nSTAGES As Integer)
            Dim XP(), yp() As Double
            Dim N2 As Integer
            GeneratePathPTS(XP, yp, True, True)
            N2 = XP.GetUpperBound(0)
            ' Closes the outline when it is open, so the edge loop below also covers the
            ' last-to-first edge.
            If (XP(N2) <> XP(0)) Or (yp(N2) <> yp(0)) Then
                ReDim Preserve XP(N2 + 1)
                ReDim Preserve yp(N2 + 1)
                XP(N2 + 1) = XP(0)
                yp(N2 + 1) = yp(0)
            End If
            'generate the sidewalls
            SideWalls.Clear()
            ' Node spacing along the walls. Unit systems above 1 use 1.5 instead of 5.
            Dim deltaL As Double = 5.0
            If MOD_3D_Project.GeneralInfo().UnitSystem > 1 Then deltaL = 1.5
            Dim EL_BOTTOM As Double = GetSideWallElevationBOTTOM()
            Dim EL_Top As Double = GetSideWallElevationTOP()
            ' Depth point count is the wall height over a quarter of the spacing, at least 3. A
            ' height of 10 with spacing 5 gives 8.
            Dim N As Integer = (EL_Top - EL_BOTTOM) / (0.25 * deltaL)
            N = Math.Max(N, 3)
            For I = 0 To XP.GetUpperBound(0) - 1
                Dim SegLength As Double = Math.Sqrt((XP(I + 1) - XP(I)) ^ 2 + (yp(I + 1) - yp(I)) ^ 2)
                ' An edge 12 long with spacing 5 gives 2.4, rounded to 2 elements: three nodes at
                ' 0, 6 and 12. Every edge gets at least one element.
                Dim nElements As Integer = SegLength / deltaL
                nElements = Math.Max(nElements, 1)
                Dim jX, jY As Double
                ' The wall axis is the edge angle turned by a quarter turn; it is stored as
                ' xAxisRAD on each node.
                Dim TH As Double = FindAnglefromX(XP(I + 1), yp(I + 1), XP(I), yp(I))
                TH = TH - Math.PI / 2
                Dim W As New PerimeterWall
                W.N1.X = XP(I)
                W.N1.Y = yp(I)
                W.N2.X = XP(I + 1)
                W.N2.Y = yp(I + 1)
                For J = 0 To nElements
                    jX = XP(I) + J / nElements * (XP(I + 1) - XP(I))
                    jY = yp(I) + J / nElements * (yp(I + 1) - yp(I))
                    Dim DN As New WallResults
                    DN.RES.S = 1.0
                    DN.RES.x = jX
                    DN.RES.y = jY
                    DN.RES.Top = EL_Top
                    DN.RES.L = EL_Top - EL_BOTTOM
                    DN.RES.xAxisRAD = TH
                    DN.RedimWallResults(nSTAGES, N)
                    W.RES.Add(DN)
                Next

                ' Tributary lengths: an end node takes half its gap to the neighbour, an interior
                ' node half the distance between its two neighbours. With 6 spacing the ends get 3
                ' and the middle 6.
                Dim DL As Double = Math.Sqrt((XP(I) - W.RES(1).RES.x) ^ 2 + (yp(I) - W.RES(1).RES.y) ^ 2) / 2
                W.RES(0).S = DL
                For J = 1 To nElements - 1
                    DL = Math.Sqrt((W.RES(J + 1).RES.x - W.RES(J - 1).RES.x) ^ 2 + (W.RES(J + 1).RES.y - W.RES(J - 1).RES.y) ^ 2) / 2
                    W.RES(J).S = DL
                Next
                DL = Math.Sqrt((W.RES(nElements).RES.x - W.RES(nElements - 1).RES.x) ^ 2 + (W.RES(nElements).RES.y - W.RES(nElements - 1).RES.y) ^ 2) / 2
                W.RES(nElements).S = DL
                SideWalls.Add(W)
            Next

        End Sub
        ''' <summary>
        ''' Adds footing surcharge to one wall node for stage MyN1. Nodes beyond reach LrT of the
        ''' nearest footing side get nothing.
        ''' </summary>
        Public Sub CIRIA_METHOD(ByRef MyW As WallResults, ByRef MyN1 As Integer, ByRef ST As MOD_StageClass.Stage, ByRef DS As MOD_DesignSection.DesignSection, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef LF As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As Project3D_Deep)
            Dim MyN As Integer = Math.Min(MyN1, P.GetUpperBound(0))
            Dim x6 As Integer = -1
            Dim CloserL As New sNodeCl
            Dim CloserR As New sNodeCl
            Dim BP1 As New sNodeCl '  X, y 
            BP1.x = MyW.x
            BP1.y = MyW.RES.y
            Dim Beffect As Double
            ' Finds the footing side nearest the line through the node at the wall angle, and
            ' Beffect, the spread of the side midpoints across that line.
            Call SetCloserSideToWallLine(BP1.x, BP1.y, ToRadians(DS.AngleFromY + 90), CloserL, CloserR, Beffect)
            Dim T1, T2 As Double
            Dim LfootPerpDistance, LFTLength, LrT As Double
            T1 = FindDiststanceToWallLine(BP1.x, BP1.y, ToRadians(DS.AngleFromY + 90), CloserL, CloserR)
            T2 = Math.Sqrt((CloserL.x - CloserR.x) ^ 2 + (CloserL.y - CloserR.y) ^ 2)
            LfootPerpDistance = T1
            ' T1 is the node-line distance to that side's midpoint and T2 the side length. T1=2
            ' and T2=4 give LFTLength=8 and LrT=sqrt(4+16), about 4.47.
            LFTLength = T2 + 2 * T1
            LrT = Math.Sqrt(T1 ^ 2 + (T2 * 0.5 + T1) ^ 2)
            Dim TNode As New sNodeCl
            TNode.x = 0.5 * (CloserL.x + CloserR.x)
            TNode.y = 0.5 * (CloserL.y + CloserR.y)
            If (Math.Sqrt((BP1.x - TNode.x) ^ 2 + (BP1.y - TNode.y) ^ 2)) > LrT Then Return
            Dim Pi1 As Double
            ' Stage load spread as a pressure over Beffect by LFTLength.
            Pi1 = P(MyN) / (Beffect * LFTLength)
            'get pult..............
            Dim PG As DeepExLink.Vertex
            PG = GetTransformedCoordinates(MyW.x, MyW.RES.y, DS.AngleFromY)
            '..................
            Dim RR As BoringHelpers.Boring
            RR = DS.BoringAtX(MyW.x, MyN, MySoils)
            Dim sl1 As EarthPressure.SoilLayer2
            ' Soil sampled 0.01 below the footing elevation, at the node's transformed x.
            sl1 = ModMain.SoilAt_XYZ(MyN, PG.x, z - 0.01, DS, RR, MySoils, tempUserCode, True, False, False, False, P3)
            Dim PL1 As Double
            ' Influence band down from z: top depth T1*tan(phi), bottom
            ' (T1+Beffect)/tan(45deg-phi/2). For phi=30deg, T1=2 and Beffect=3 these are about
            ' 1.15 and 8.66.
            PL1 = CIRIA_METHOD_depthA(LfootPerpDistance, sl1.FrictionAngle)
            Dim PL2 As Double
            PL2 = CIRIA_METHOD_depthCD(LfootPerpDistance, Beffect, sl1.FrictionAngle)
            Dim sv1 As Double
            sv1 = CIRIA_Pn_Footing_Svo(Pi1, LfootPerpDistance, Beffect, PL1, PL2, sl1.FrictionAngle)

            ' The load factor scales the stress only when it differs from 1.
            If LF <> 1.0 Then sv1 = sv1 * LF
            Call ModMain.Y_Surface(MyW.x, ST)
            Dim ELtop1 As Double
            Dim ELbot1 As Double
            ELtop1 = z - PL1
            ELbot1 = z - PL2

            Dim MyCount As Integer = MyW.Nd
            ' One entry per wall depth point, 0 to Nd.
            Dim SVLi(MyCount) As Double
            Dim SVLj(MyCount) As Double
            Dim Qli(MyCount) As Double
            Dim Qlj(MyCount) As Double
            If x6 <= 0 Then
                Call CIRIA_SetSVinc(MyW, SVLi, SVLj, ELtop1, ELbot1, sv1)


            Else
                Call CIRIA_SetSVinc(MyW, Qli, Qlj, ELtop1, ELbot1, sv1)


            End If
            ' Converts the vertical increments at the node into lateral pressures for the stage.
            Call DeepCalculatorSimple.SurchargeApplyLateralFromVertical(MyW, MyN1, ST, SVLi, SVLj, Qli, Qlj)

        End Sub
        Public Function CIRIA_METHOD_depthA(ByRef x1 As Double, ByRef FRrad As Double) As Double
            CIRIA_METHOD_depthA = x1 * Math.Tan(FRrad)
        End Function

        Public Function CIRIA_METHOD_depthCD(ByRef x1 As Double, ByRef FoootWidth1 As Double, ByRef FRrad As Double)


            Dim a2 As Double
            Dim b2 As Double
            ' The angle passed in is used as radians.
            b2 = x1 / Math.Tan(Math.PI / 4 - FRrad / 2)
            a2 = FoootWidth1 / Math.Tan(Math.PI / 4 - FRrad / 2)
            CIRIA_METHOD_depthCD = b2 + a2


        End Function

        ''' <summary>
        ''' Builds the four corners from the centre and Bx, By, rotated about the centre by THETA
        ''' degrees. It returns the side whose midpoint has the smallest measured distance, and
        ''' Beffect as the largest minus the smallest of those distances.
        ''' </summary>
        Private Sub SetCloserSideToWallLine(ByRef xp As Double, ByRef yp As Double, ByRef THETAwallRAD As Double, ByRef P1 As sNodeCl, ByRef P2 As sNodeCl, ByRef Beffect As Double)
            Dim FX_I(3) As Integer
            Dim FY_I(3) As Integer
            Dim FX() As Double
            Dim FY() As Double

            Dim I As Integer
            FX = {x + Bx / 2, x - Bx / 2, x - Bx / 2, x + Bx / 2}
            FY = {y - By / 2, y - By / 2, y + By / 2, y + By / 2}
            If (THETA <> 0) Then
                Call GeometryHelpers.Rotate_CoordinatesMult(FX, FY, x, y, THETA * Math.PI / 180)

            End If

            Dim N(3) As sNodeCl
            Dim N1(3) As Double
            For I = 0 To 2
                N(I) = New sNodeCl
                N(I).x = 0.5 * (FX(I) + FX(I + 1))
                N(I).y = 0.5 * (FY(I) + FY(I + 1))
            Next I
            I = 3
            N(I) = New sNodeCl
            N(I).x = 0.5 * (FX(I) + FX(0))
            N(I).y = 0.5 * (FY(I) + FY(0))

            Dim Pc As New sNodeCl
            Pc.x = xp
            Pc.y = yp

            For I = 0 To 3
                N1(I) = GeometryHelpers.FindDistance_ProjectionPointofpointinline_to_point(Pc, THETAwallRAD, N(I))
            Next I
            Dim Dmin As Double
            ' Starts at 0, so on ties the earliest side wins.
            Dim I6 As Integer
            Dim DMax As Double
            Dmin = N1(0)
            DMax = N1(0)
            For I = 1 To 3
                If N1(I) < Dmin Then
                    Dmin = N1(I)
                    I6 = I
                End If
                DMax = Math.Max(N1(I), DMax)
            Next I
            Beffect = Math.Abs(DMax - Dmin)

            I = I6
            Select Case I
                Case 3
                    P1.x = FX(I)
                    P1.y = FY(I)
                    P2.x = FX(0)
                    P2.y = FY(0)
                Case Else
                    P1.x = FX(I)
                    P1.y = FY(I)
                    P2.x = FX(I + 1)
                    P2.y = FY(I + 1)
            End Select

        End Sub
        ''' <summary>
        ''' Projects the midpoint of P1-P2 onto the line through (xp, yp) at the given angle.
        ''' </summary>
        Public Function FindProjectionPointOnWallLine(ByRef xp As Double, ByRef yp As Double, ByRef THETAwallRAD As Double, ByRef P1 As sNodeCl, ByRef P2 As sNodeCl) As sNodeCl
            Dim Pi As New sNodeCl '  Pi
            Dim PiT As New sNodeCl '  Pi
            Pi.x = 0.5 * (P1.x + P2.x)
            Pi.y = 0.5 * (P1.y + P2.y)
            Call GeometryHelpers.FindProjectionPointToLine(xp, yp, THETAwallRAD, Pi.x, Pi.y, PiT.x, PiT.y)
            Return PiT
        End Function
        Public Function FindDiststanceToWallLine(ByRef xp As Double, ByRef yp As Double, ByRef THETAwallRAD As Double, ByRef P1 As sNodeCl, ByRef P2 As sNodeCl) As Double
            Dim Pi As New sNodeCl '  Pi
            Dim Pc As New sNodeCl
            Pc.x = xp
            Pc.y = yp

            Pi.x = 0.5 * (P1.x + P2.x)
            Pi.y = 0.5 * (P1.y + P2.y)
            Return GeometryHelpers.FindDistance_ProjectionPointofpointinline_to_point(Pc, THETAwallRAD, Pi)
        End Function

        ''' <summary>
        ''' Returns 4*qL*K^2/(2+(1+K^2)*x1/z1). With K=0.333, qL=10, x1=2 and z1=3 this gives
        ''' 4.44/2.741, about 1.62.
        ''' </summary>
        Public Function CIRIA_Pn_Footing(ByRef qL As Double, ByRef x1 As Double, ByRef z1 As Double, ByRef a1 As Double, ByRef cd1 As Double, ByRef FRrad As Double) As Double
            Dim K As Double
            K = MODsoils.Rankine_Ka(FRrad, True)
            CIRIA_Pn_Footing = (4 * qL * K ^ 2) / (2 + (1 + K ^ 2) * x1 / z1)
        End Function
        Public Function CIRIA_Pn_Footing_Svo(ByRef qL As Double, ByRef x1 As Double, ByRef z1 As Double, ByRef a1 As Double, ByRef cd1 As Double, ByRef FRrad As Double) As Double
            Dim K As Double
            CIRIA_Pn_Footing_Svo = CIRIA_Pn_Footing(qL, x1, z1, a1, cd1, FRrad)
            K = MODsoils.Rankine_Ka(FRrad, True)
            ' Dividing by K turns the lateral value into a vertical stress: 1.62/0.333 is about
            ' 4.86.
            CIRIA_Pn_Footing_Svo = CIRIA_Pn_Footing_Svo / K
        End Function

        ''' <summary>
        ''' Adds a stress that grows linearly from 0 at ELbot to svTOP at ELtop. Only points above
        ''' ELbot and at or below ELtop get it, so ELtop=ELbot adds nothing. Values add to what is
        ''' already in svli, and svlj mirrors them.
        ''' </summary>
        Public Sub CIRIA_SetSVinc(ByRef MyW As WallResults, ByRef svli() As Double, ByRef svlj() As Double, ByRef ELtop As Double, ByRef ELbot As Double, ByRef svTOP As Double)
            Dim H As Double
            Dim VN1 As Double
            Dim vn As Integer
            H = ELtop - ELbot
            For I = 0 To MyW.Nd
                With MyW.RES
                    If .EL(I) <= ELtop Then
                        If .EL(I) > ELbot Then
                            ' ELtop=10, ELbot=0, svTOP=5 and a point at 4 give 2.
                            VN1 = svTOP * (MyW.RES.EL(I) - ELbot) / H
                            svli(I) += VN1
                            svlj(I) = svli(I)
                        End If
                    End If

                End With
            Next I
            ' The point found at ELtop is zeroed in svli only. A negative index is clamped to the
            ' first point.
            vn = MyW.Find_iAtEL(ELtop)
            vn = Math.Max(vn, 0)
            svli(vn) = 0
        End Sub
        ''' <summary>
        ''' Same as above, but each increment is scaled by 1+spead*(ELtop-EL)/H, which grows toward
        ''' ELbot when q2 exceeds q1. This loop runs over every EL entry rather than to Nd.
        ''' </summary>
        Public Sub CIRIA_SetSVinc(ByRef MyW As WallResults, ByRef svli() As Double, ByRef svlj() As Double, ByRef ELtop As Double, ByRef ELbot As Double, ByRef svTOP As Double, ByRef q1 As Double, ByRef q2 As Double)
            Dim H As Double
            Dim VN1 As Double
            H = ELtop - ELbot
            Dim vn As Integer
            ' With q1=1, q2=2 and H=10, spead is 0.1. A point 5 below ELtop is scaled by 1.05.
            Dim spead As Double = (q2 - q1) / (ELtop - ELbot)
            For I = 0 To MyW.RES.EL.GetUpperBound(0)
                With MyW.RES
                    If .EL(I) <= ELtop Then
                        If .EL(I) > ELbot Then
                            VN1 = svTOP * (MyW.RES.EL(I) - ELbot) / H
                            VN1 = VN1 * (1 + spead * (ELtop - MyW.RES.EL(I)) / (ELtop - ELbot))
                            svli(I) += VN1
                            svlj(I) = svli(I)
                        End If
                    End If
                End With
            Next I
            vn = MyW.Find_iAtEL(ELtop)
            vn = Math.Max(vn, 0)
            svli(vn) = 0
        End Sub

        Public Shared Sub ImportFootingJointReactionsSAP2000_Excel()
        End Sub
        ''' <summary>
        ''' Rotates about the origin by THETA degrees first, then shifts by the footing centre plus
        ''' xg, yg; swapping the order would rotate the offset too.
        ''' </summary>
        Public Sub SetCoordinatesX1Y1toGlobal(ByRef x1 As Double, ByRef y1 As Double)
            Rotate_Coordinates(x1, y1, 0, 0, ToRadians(THETA))
            x1 = x1 + (x + xg)
            y1 = y1 + (y + yg)
        End Sub

    End Class
End Module
