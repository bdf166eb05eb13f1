Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer
        Private Const INC_2_CM As Double = 2.54 ' inch to centimetre
        Private Const INC_2_MM As Double = 25.4 ' inch to millimetre

        ''' <summary>
        ''' Recomputes stage i's ultimate tip capacity for an open section whose inner soil plug can
        ''' bear load. It combines an annulus term (GssDr times H) with an inner term built from dn
        ''' and the plug shaft resistance Ro, weighted according to PlugAnalysisMethod. It returns
        ''' without change when dn is not positive, when the section is neither SHSRS nor PCPLUG, or
        ''' when an SHSRS section has no steel beams. CAPGEOULT(i) and CAPGEO(i) are overwritten
        ''' only when the new value is zero or more.
        ''' </summary>
        Sub AdjustTipResistanceForDrivenOpenPilesAuto(ByRef pgr As CountryLookup.ProjectModel, i As Integer, pn As BoringHelpers.Boring, il As Integer, ByRef R As List(Of EarthPressure.SoilLayer2), ByRef s0 As SoilCodeDefaults.SoilCodeSet, ByRef Pp As SummaryTableBuilder.DesignSection, ByRef pr0 As Boolean, ByRef pmp0 As Boolean, ByRef pyou0 As Boolean, ByRef groupname As String, ByRef stpnt As MOD_HelicalPileResults.StressPoint, ByRef report As FormulaFormatting.FractionBuilder, ByRef PILE_DSGN As MOD_Helical.Helical_Pile, ByRef settingsFDN0 As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileRes As MOD_HelicalPileResults.HelicalPileResults, vvf As Boolean)
            ' The tip section is read from the last entry of Li, so Li must hold at least one
            ' segment.
            Dim fsni = PILE_DSGN.Li(PILE_DSGN.Li.Count - 1).NonHelicalIndex
            ' a1 and dn both carry Span squared, so H = a1 - dn further down stays in one
            ' consistent area unit.
            Dim a1 As Double = CDbl(CountryLookup.NonHelicalSections(fsni).PileTipNetAreaRatio(PILE_DSGN.PileTipIsPlugged()) * (CountryLookup.GeneralInfo().Span ^ 2))
            Dim dn As Double = CDbl(CountryLookup.NonHelicalSections(fsni).R(True) * (CountryLookup.GeneralInfo().Span ^ 2))

            ' When dn is zero or negative, the stored tip capacities are left exactly as they came
            ' in.
            If dn > 0 Then

                ' CType raises InvalidCastException if Section is not a ConcreteSection, so only
                ' concrete-section records may reach this point.
                Dim ok As SectionModule.ConcreteSection = CType(CountryLookup.NonHelicalSections(fsni).Section, SectionModule.ConcreteSection)
                Dim sectToUse As SectionModule.PositionedSteelBeam = Nothing

                Dim ht = 0.0
                Dim bft = 0.0
                Dim df = 0.0

                ' st stays 1 for PCPLUG sections, and 1 matches no BeamSectionTypes value. Under
                ' method 0 neither branch then runs, so the 0.0 start value is what gets written
                ' back.
                Dim st As Integer = 1

                If ok.Type = SectionTypeConstants.SHSRS Then
                    If ok.SteelBeams.Count > 0 Then
                        sectToUse = ok.SteelBeams(0)
                        ' For HSS_ROUND and RECTANGULAR, ht is replaced by the diagonal of the raw
                        ' bf and D (bf 3, D 4 gives 5). Only the wide-flange case keeps D times
                        ' Span.
                        ht = sectToUse.SteelSection.D * Pp.ProjectInfo.Span

                        Select Case sectToUse.SteelSection.Type
                            Case BeamSectionTypes.HSS_ROUND
                                ht = Math.Sqrt((sectToUse.SteelSection.bf ^ 2) + (sectToUse.SteelSection.D ^ 2))
                                bft = sectToUse.SteelSection.bf * Pp.ProjectInfo.Span
                                df = sectToUse.SteelSection.D * Pp.ProjectInfo.Span
                            Case BeamSectionTypes.RECTANGULAR
                                ht = Math.Sqrt((sectToUse.SteelSection.bf ^ 2) + (sectToUse.SteelSection.D ^ 2))
                                bft = sectToUse.SteelSection.bf * Pp.ProjectInfo.Span
                                df = sectToUse.SteelSection.D * Pp.ProjectInfo.Span
                            ' Wide-flange sections keep ht as D times Span and leave bft and df at
                            ' 0.
                            Case BeamSectionTypes.WIDE_FLANGE_SECTION
                        End Select

                        ' st selects the branch used under PlugAnalysisMethod 0.
                        st = sectToUse.SteelSection.Type

                    Else
                        Exit Sub
                    End If

                ElseIf ok.Type = SectionTypeConstants.PCPLUG Then
                    ' For PCPLUG only the height is known, so bft and df stay 0 and st stays 1.
                    ht = ok.Height * Pp.ProjectInfo.Span

                Else
                    Exit Sub
                End If

                Dim Hr = ht

                ' In SI projects, Hr, bft and df are multiplied by 2.54; for example, Hr 10
                ' becomes 25.4 before it feeds the factor curves.
                If Pp.ProjectInfo.UnitSystem = SegmentalJointTools.eUnitSystem.SI Then
                    Hr *= INC_2_CM
                    bft *= INC_2_CM
                    df *= INC_2_CM
                End If

                Dim H = a1 - dn

                Dim BearingFractionByTheMethod = 0.0

                ' pa keeps the incoming ultimate capacity, because CAPGEOULT(i) is overwritten
                ' below and pa is needed as the cap on CAPGEO.
                Dim pa = pileRes.MyTipPlate.CAPGEOULT(i)

                ' A PlugAnalysisMethod other than 0, 1 or 2 leaves the result at 0.0, which passes
                ' the >= 0 check and zeroes both capacities.
                Select Case settingsFDN0.PlugAnalysisMethod
                    Case 0

                        If st = BeamSectionTypes.WIDE_FLANGE_SECTION Then

                            ' Ro is the inner plug shaft resistance; CalculatePlugInnerResistance
                            ' returns -1 when the plug profile has no depth array.
                            Dim Ro = CDbl(CalculatePlugInnerResistance(pgr, i, pn, il, R, s0, Pp, pr0, pmp0, pyou0, groupname, stpnt, report, PILE_DSGN, settingsFDN0, pileRes, vvf))

                            ' GssDr turns the current ultimate tip capacity into a per-peu
                            ' multiplier that is then applied to the areas dn and H.
                            Dim GssDr = pileRes.MyTipPlate.CAPGEOULT(i) / PILE_DSGN.MyTipPlate.peu

                            ' Qxm grows exponentially with Hr: Hr 0 gives 138, and Hr 1 gives
                            ' about 187.1.
                            Dim Qxm = 138.0 * Math.Exp(0.3042 * Hr)
                            Dim Qx = Math.Exp(0.3042 * Hr)

                            Dim c65 = GssDr * dn
                            Dim Rz = GssDr * H

                            Dim Nx = c65 * Qxm

                            Dim Ri = Ro

                            ' At Hr 1.7 or less, PSIm is 0.9 and Xm is 0, so Ro drops out of the
                            ' sum; from 8.3 upward the roles swap.
                            Dim PSIm = GermanInnerfactorPSIforPlug(Hr)
                            Dim Xm = GermanInnerfactorXforPlug(Hr)

                            BearingFractionByTheMethod = Rz + PSIm * Nx + Xm * Ri

                        ElseIf st = BeamSectionTypes.HSS_ROUND OrElse st = BeamSectionTypes.RECTANGULAR Then

                            Dim Ro = CDbl(CalculatePlugInnerResistance(pgr, i, pn, il, R, s0, Pp, pr0, pmp0, pyou0, groupname, stpnt, report, PILE_DSGN, settingsFDN0, pileRes, vvf))

                            Dim GssDr = pileRes.MyTipPlate.CAPGEOULT(i) / PILE_DSGN.MyTipPlate.peu

                            ' df is clamped to 0.5 to 0.9. bft is first raised to at least 177.8
                            ' and then cut to 1.7, so it always ends at 1.7.
                            df = Math.Max(df, 0.5)
                            df = Math.Min(df, 0.9)
                            bft = Math.Max(bft, 70 * INC_2_CM)
                            bft = Math.Min(bft, 1.7)

                            ' With bft fixed at 1.7, Qzp runs from about 80.8 (df 0.5) to about
                            ' 105.0 (df 0.9).
                            Dim Qzp As Double = 23.1 * 2.52 * Math.Exp(0.3856 * df * bft)
                            Dim c65 = GssDr * dn
                            Dim Rz = GssDr * H
                            Dim Nx = c65 * Qzp

                            ' The inner term is capped by Ro, so a Ro of -1 makes the result Rz
                            ' minus 1.
                            BearingFractionByTheMethod = Rz + Math.Min(Qzp * Nx, Ro)

                        End If

                    Case 1

                        ' For method 1, CalculatePlugInnerResistance scales the lateral
                        ' coefficients by the user PlugKfactor instead of 0.8.
                        Dim Ro = CDbl(CalculatePlugInnerResistance(pgr, i, pn, il, R, s0, Pp, pr0, pmp0, pyou0, groupname, stpnt, report, PILE_DSGN, settingsFDN0, pileRes, vvf))

                        Dim GssDr = pileRes.MyTipPlate.CAPGEOULT(i) / PILE_DSGN.MyTipPlate.peu

                        Dim Qzc = GssDr * dn
                        Dim Rz = GssDr * H

                        ' The inner bearing GssDr times dn is capped by the plug shaft resistance
                        ' Ro, and the annulus term Rz is added unchanged.
                        Dim Nx = 1 * Qzc

                        BearingFractionByTheMethod = Rz + Math.Min(1 * Nx, Ro)

                    Case 2

                        Dim Ro = CDbl(CalculatePlugInnerResistance(pgr, i, pn, il, R, s0, Pp, pr0, pmp0, pyou0, groupname, stpnt, report, PILE_DSGN, settingsFDN0, pileRes, vvf))

                        Dim GssDr = pileRes.MyTipPlate.CAPGEOULT(i) / PILE_DSGN.MyTipPlate.peu

                        ' For Hr between 0.5 and 23, Hr 10 gives Nb of about 58.7 and Ns of about
                        ' 21.7. Ns scales the annulus term, and Nb scales the capped inner term.
                        Dim Qzc = LuekingPlug_Nb(Hr)
                        Dim Qzp = LuekingPlug_Ns(Hr)

                        Dim Rz = GssDr * H
                        Dim Nx = GssDr * dn

                        Dim PSIm = GermanInnerfactorPSIforPlug(Hr)
                        Dim Xm = GermanInnerfactorXforPlug(Hr)

                        BearingFractionByTheMethod = Rz * Qzp + Math.Min(Nx, Ro) * Qzc

                End Select

                ' A negative result leaves both stored capacities untouched.
                If BearingFractionByTheMethod >= 0 Then

                    pileRes.MyTipPlate.CAPGEOULT(i) = BearingFractionByTheMethod
                    Dim resvdef = BearingFractionByTheMethod / pa

                    ' CAPGEO is the smaller of the new ultimate value and the incoming one: with
                    ' pa 500 and a result of 620, CAPGEOULT becomes 620 and CAPGEO stays 500.
                    pileRes.MyTipPlate.CAPGEO(i) = Math.Min(BearingFractionByTheMethod, pa)

                End If

            End If

        End Sub


        ''' <summary>
        ''' Builds a stress profile for the soil inside the plug and runs the shaft shear routine on
        ''' it. It then strips friction and cohesion over the plug length, scales lateral
        ''' coefficients below it by Kq, and returns the shaft capacity from Return_ShaftGEoNH,
        ''' boxed as Object.
        ''' </summary>
        Function CalculatePlugInnerResistance(ByRef pgr As CountryLookup.ProjectModel, i As Integer, pn As BoringHelpers.Boring, il As Integer, ByRef R As List(Of EarthPressure.SoilLayer2), ByRef s0 As SoilCodeDefaults.SoilCodeSet, ByRef Pp As SummaryTableBuilder.DesignSection, ByRef pr0 As Boolean, ByRef pmp0 As Boolean, ByRef pyou0 As Boolean, ByRef groupname As String, ByRef stpnt As MOD_HelicalPileResults.StressPoint, ByRef report As FormulaFormatting.FractionBuilder, ByRef PILE_DSGN As MOD_Helical.Helical_Pile, ByRef settingsFDN0 As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileRes As MOD_HelicalPileResults.HelicalPileResults, vvf As Boolean) As Object

            Dim A1 = 0
            ' A1 is passed ByRef and comes back as the index of the plug's bottom node.
            Dim t1 As MOD_HelicalPileResults.StressPoint = SetInnerPlugStressPoints(i, Pp.Stages(i), stpnt, PILE_DSGN, A1, Pp.ProjectInfo)

            ' Returning -1 tells AdjustTipResistanceForDrivenOpenPilesAuto that no plug profile
            ' exists; there it caps the inner term through Math.Min.
            If t1.Z Is Nothing Then
                Return -1
            End If

            ' The shear routine writes to a fresh builder, so its formula lines do not reach the
            ' caller's report.
            Dim UPPT As New FormulaFormatting.FractionBuilder
            CalculateStressPointDesignShearNH(pgr, i, pn, il, R, s0, Pp, pr0, pmp0, pyou0, groupname, t1, UPPT, PILE_DSGN, settingsFDN0, pileRes, vvf, False, False)

            ' Kq is 0.8 for every method except 1, which uses the user factor.
            Dim Kq = 0.8

            Select Case settingsFDN0.PlugAnalysisMethod
                Case 0
                Case 1
                    Kq = settingsFDN0.PlugKfactor
            End Select

            ' Nodes 0 through A1 inclusive lose shaft friction, lateral coefficient, cohesion and
            ' friction angle, so the plugged length adds no resistance.
            For j = 0 To A1
                t1.tf_shaft(j) = 0
                t1.KhLat(j) = 0
                t1.c(j) = 0
                t1.fr(j) = 0
            Next

            ' The loop starts at A1, which is already zero, so the scaling takes effect only below
            ' the plug; for example, a KhLat of 1.2 becomes 0.96.
            For j = A1 To t1.Z.GetUpperBound(0)
                t1.KhLat(j) *= Kq
            Next

            Return Return_ShaftGEoNH(Pp, t1, PILE_DSGN)

        End Function

        ''' <summary>
        ''' Finds the plug span and returns a copy of profile c in which the plug soil is weightless
        ''' and strengthless and the soil below is unloaded by the plug's total stress. The plug
        ''' starts one node above the first positive effective stress and ends at the first node
        ''' whose distance from that start reaches L. The end index comes back through e.
        ''' </summary>
        Function SetInnerPlugStressPoints(ByRef I As Integer, ByRef B As StageListHelpers.StageSettings, ByRef c As MOD_HelicalPileResults.StressPoint, ByRef d As MOD_Helical.Helical_Pile, ByRef e As Integer, ByRef f As ProjectInfoHelper.ProjectInfo2) As MOD_HelicalPileResults.StressPoint

            ' The default plug length is the first shaft diameter converted to millimetres and
            ' scaled by Span: D_Shaft(0) of 0.5 with Span 1 gives 12.7.
            Dim L = c.D_Shaft(0) * INC_2_MM * f.Span

            ' In user mode PlugDepthUser is taken as given, with no unit scaling.
            If B.GeneralInfo.PlugDepthMode = MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.PlugDepthMode_User Then
                L = B.GeneralInfo.PlugDepthUser
            End If

            Dim stpnt As MOD_HelicalPileResults.StressPoint

            stpnt = Nothing

            Dim y1 = c.Z.GetUpperBound(0)

            Dim FROM = 0
            Dim TO1 = FROM

            ' The search starts at node 1, so FROM stays 0 when no node has positive effective
            ' stress.
            For iy = 1 To y1
                If c.SVeff(iy) > 0 Then
                    FROM = iy - 1
                    Exit For
                End If
            Next

            ' TO1 was set to 0 before FROM was found, so if no node lies L away, TO1 is 0 and only
            ' node 0 is cleared.
            For iy = FROM + 1 To y1

                Dim dd = StressPointDistanceFromNodes(FROM, iy, c)

                If dd >= L Then
                    TO1 = iy
                    Exit For
                End If

            Next

            ' dL is the total stress the plug adds between its ends: SVtot of 20 at FROM and 150
            ' at TO1 gives 130.
            Dim dL = c.SVtot(TO1) - c.SVtot(FROM)

            PileResultCopier.CopyStressPoint(c, stpnt)

            ' Clearing runs from node 0, not from FROM, so nodes above the plug start are cleared
            ' as well.
            For iy = 0 To TO1

                stpnt.SVeff(iy) = 0
                stpnt.SVtot(iy) = stpnt.U(iy)
                stpnt.SL(iy).Cohesion = 0
                stpnt.SL(iy).FrictionAngle = 0

            Next

            For iy = TO1 + 1 To y1

                ' With dL 130, an SVtot of 180 drops to 50; with U at 30, SVeff becomes 20. Both
                ' values are floored at 0.
                stpnt.SVtot(iy) -= dL
                stpnt.SVtot(iy) = Math.Max(stpnt.SVtot(iy), 0)

                stpnt.SVeff(iy) = stpnt.SVtot(iy) - stpnt.U(iy)
                stpnt.SVeff(iy) = Math.Max(stpnt.SVeff(iy), 0)
            Next

            e = TO1

            Return stpnt

        End Function

        ''' <summary>
        ''' Returns 0.9 up to 1.7, 0 from 8.3, and 8.3 - D in between; for example, D 5 gives 3.3.
        ''' </summary>
        Function GermanInnerfactorPSIforPlug(ByRef D As Double) As Double
            If D <= 1.7 Then Return 0.9
            If D >= 8.3 Then Return 0
            Return 8.3 - D
        End Function

        ''' <summary>
        ''' Returns 0 up to 1.7, 0.9 from 8.3, and a quadratic in between; for example, D 5 gives
        ''' about 1.242.
        ''' </summary>
        Function GermanInnerfactorXforPlug(ByRef D As Double) As Double
            If D <= 1.7 Then Return 0
            If D >= 8.3 Then Return 0.9
            Return 0.0459 * (D ^ 2) + 0.0358 * D - 0.0846
        End Function

        ''' <summary>
        ''' Returns 0.9 below 0.5 and 24.8·e^(0.0861·D) up to 23 (D 23 gives about 179.7). Above 23
        ''' no Return statement runs, so the result is Double's default, 0.
        ''' </summary>
        Function LuekingPlug_Nb(ByRef D As Double) As Double
            If D < 0.5 Then Return 0.9
            If D <= 23 Then
                Return 24.8 * Math.Exp(0.0861 * D)
            ElseIf D <= 4.3 Then
                Return 45.1 * D + 28.6
            End If
        End Function

        ''' <summary>
        ''' Returns 0.9 below 0.5 and above 23; in between it returns 10.2·e^(0.0757·D).
        ''' </summary>
        Function LuekingPlug_Ns(ByRef D As Double) As Double
            If D < 0.5 Then Return 0.9

            If D <= 23 Then
                Return 10.2 * Math.Exp(0.0757 * D)
            ElseIf D <= 4.3 Then
                Return 2.2
            Else
                Return 0.9
            End If

        End Function

        ''' <summary>
        ''' When b is True, the input first goes through GeometryHelpers.DEG. The result is capped
        ''' at 30.7, and the function returns 27.2·e^(0.163·x), never less than 0.9; for example, x
        ''' 20 gives about 708.6.
        ''' </summary>
        Shared Function Meyerhoff_H_by_Diam(ByRef diam As Double, ByRef b As Boolean) As Double
            Dim tmp = diam
            If b Then tmp = GeometryHelpers.DEG(diam)
            tmp = Math.Min(tmp, 30.7)
            Return Math.Max(27.2 * Math.Exp(0.163 * tmp), 0.9)
        End Function

        ' Meyerhof and Adams (1968) uplift factors of anchors, tabulated by friction angle (deg)
        Private Shared ReadOnly MeyerhoffAdamsPhi() As Double = {20, 25, 30, 35, 40, 45, 48}
        ''' <summary>
        ''' Each value array pairs index by index with MeyerhoffAdamsPhi, so all of them must keep
        ''' its seven entries.
        ''' </summary>
        Private Shared ReadOnly MeyerhoffAdamsM() As Double = {0.05, 0.1, 0.15, 0.25, 0.35, 0.5, 0.6}
        Private Shared ReadOnly MeyerhoffAdamsMaxS() As Double = {1.12, 1.3, 1.6, 2.25, 3.45, 5.5, 7.6}
        Private Shared ReadOnly MeyerhoffAdamsKu() As Double = {0.856, 0.888, 0.92, 0.936, 0.951, 0.962, 0.971}

        ''' <summary>
        ''' Interpolates values linearly against MeyerhoffAdamsPhi and holds the end values outside
        ''' 20 to 48. For example, with the MaxS values, phi 32 gives 1.6 + 0.65·2/5 = 1.86.
        ''' </summary>
        Private Shared Function MeyerhoffAdamsTable(ByRef phi As Double, ByRef b As Boolean, ByRef values() As Double) As Double
            Dim tmp = phi
            If b Then tmp = GeometryHelpers.DEG(phi)
            Dim n = MeyerhoffAdamsPhi.GetUpperBound(0)
            If tmp <= MeyerhoffAdamsPhi(0) Then Return values(0)
            If tmp >= MeyerhoffAdamsPhi(n) Then Return values(n)
            For i = 1 To n
                If tmp <= MeyerhoffAdamsPhi(i) Then
                    Return values(i - 1) + (values(i) - values(i - 1)) * (tmp - MeyerhoffAdamsPhi(i - 1)) / (MeyerhoffAdamsPhi(i) - MeyerhoffAdamsPhi(i - 1))
                End If
            Next
            ' Reached only when every comparison fails, as with NaN, which then yields the last
            ' table value.
            Return values(n)
        End Function

        ''' <summary>
        ''' Returns the table's m value for phi.
        ''' </summary>
        Shared Function Meyerhoff_m(ByRef phi As Double, ByRef b As Boolean) As Double
            Return MeyerhoffAdamsTable(phi, b, MeyerhoffAdamsM)
        End Function

        ''' <summary>
        ''' Returns the table's MaxS value for phi.
        ''' </summary>
        Shared Function Meyerhoff_maxS(ByRef phi As Double, ByRef b As Boolean) As Double
            Return MeyerhoffAdamsTable(phi, b, MeyerhoffAdamsMaxS)
        End Function

        ''' <summary>
        ''' Returns the table's Ku value for phi.
        ''' </summary>
        Shared Function Meyrhoff_Ku(ByRef phi As Double, ByRef b As Boolean) As Double
            Return MeyerhoffAdamsTable(phi, b, MeyerhoffAdamsKu)
        End Function

        ''' <summary>
        ''' Used only for helical piles under equation code 11, and skipped when b and
        ''' j.HasExternalRC are both True. It finds the first stress point of np at or past the
        ''' bottom plate's distance from the pile start and computes a Meyerhof–Adams uplift there.
        ''' If that uplift is lower than the stored ultimate tension capacity, it replaces that
        ''' capacity.
        ''' </summary>
        Shared Sub UpliftResistance_RIL_Code_Helicals(ByRef p0 As MOD_Helical.Helical_Pile, ByRef stp As MOD_HelicalPileResults.HelicalPileResults, ByRef settingsFDN0 As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef np As Integer, ByRef j As MOD_Helical.Helical_Anchor, ByRef prjInfo As ProjectInfoHelper.ProjectInfo2, b As Boolean, ByRef report As FormulaFormatting.FractionBuilder)

            ' And, unlike AndAlso, evaluates both b and j.HasExternalRC before combining them.
            If ((p0.IsHelical() AndAlso settingsFDN0.BearingCapEquation = SOIL_SPRINGS_METHODS.COYLE_CASTELLO2.AZARI_GADDESHAH_1994_COMBINED) AndAlso Not (b And j.HasExternalRC)) Then

                Dim a0 = p0.MyPlates.GetUpperBound(0)
                Dim ib = j.MyPlates.GetUpperBound(0)

                Dim lastPlate = j.MyPlates(ib)

                'Length from Tip to Down-most Helical
                Dim L As Double = Math.Sqrt(((p0.X - p0.MyPlates(a0).X) ^ 2) + ((p0.MyPlates(a0).Y - p0.Y) ^ 2) + ((p0.MyPlates(a0).Z - p0.Z) ^ 2))

                ' b6 stays 0 if no stress point reaches L.
                Dim b6 As Integer = 0

                For iy = 1 To stp.StressPoints(np).Z.GetUpperBound(0)
                    Dim dd = StressPointDistanceFromPileStart(p0, stp.StressPoints(np), iy)

                    ' Both distances are rounded to three decimals, so a node lying exactly at the
                    ' plate is not missed through floating-point noise.
                    If Math.Round(dd, 3) >= Math.Round(L, 3) Then
                        b6 = iy
                        Exit For
                    End If

                Next

                Dim Q0 = stp.MyPlates(a0).CAPGEOULT_TENS(np)
                ' qr keeps the ratio of ultimate to allowable capacity, so the lowered ultimate
                ' value is reduced to an allowable one by the same factor: 300/150 gives 2, so a
                ' new 240 yields 120.
                Dim qr = (stp.MyPlates(a0).CAPGEOULT_TENS(np) / stp.MyPlates(a0).CAPGEO_TENS(np))

                Dim x = UpliftResistanceMeyerhoffAdams(p0, stp.StressPoints(np), b6, np, lastPlate, prjInfo, report)

                ' The check can only lower the tension capacity, never raise it.
                If x < Q0 Then

                    stp.MyPlates(a0).CAPGEOULT_TENS(np) = x
                    stp.MyPlates(a0).CAPGEO_TENS(np) = (x / qr)

                End If

            End If

        End Sub


    End Class



    ' SteelBeamSection.Type codes: the beam library read sets 0 for I sections and 3 for ROUND or
    ' CIRCLE, and the section sketch draws type 2 as a four-cornered outline.
    Public Enum BeamSectionTypes
        WIDE_FLANGE_SECTION = 0
        RECTANGULAR = 2
        HSS_ROUND = 3
    End Enum
    ' Helical_Analysis_Settings.BearingCapEquation of the combined uplift check of the helicals: 11,
    ' the one code the newer settings copy holds (BearingEquationOption11) beyond the older list's
    ' last (BearingEQ_IS2911, 10).
    Public Class SOIL_SPRINGS_METHODS
        Public Enum COYLE_CASTELLO2 As Integer
            AZARI_GADDESHAH_1994_COMBINED = 11
        End Enum
    End Class
    ' Plug section kinds. No file gives their numbers: numbered in the order used here.
    Public Enum SectionTypeConstants
        SHSRS
        PCPLUG
    End Enum
End Module
