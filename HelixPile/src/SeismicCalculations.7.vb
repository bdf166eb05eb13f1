Option Explicit On
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Builds a string table with a column per stage case showing its use flag, method, ax, ay,
        ''' B and notes, then draws it on the print page with GraphDrawing2.DrawTableP.
        ''' </summary>
        Public Shared Sub Draw_SeismicP(ByRef P As System.Drawing.Printing.PrintPageEventArgs, ByRef X_pos As Integer, ByVal W As Integer, ByVal H As Integer, ByRef EQ As List(Of StageListHelpers.StageSettings), ByVal N_columns As Integer, ByRef Y_pos As Integer, ByRef SETTS As ProjectInfoHelper.ProjectInfo2) 'Af 20150118
            Dim EQ_Method As String 'Ab 20150118
            Dim mtable(,) As String
            Dim c, r As Integer
            Dim Ncases As Integer = EQ.Count - BinaryResources.GetInt(0)
            ' The first index of mtable picks the field and the second the column; the second
            ' dimension is Ncases plus offsets from GetInt(3) and GetInt(0), which must stay
            ' consistent with c = r + GetInt(3) below, or the last case falls outside the array.
            ReDim mtable(BinaryResources.GetInt(18) - 1, Ncases + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1)
            Dim mReportTitle As String = TextDecoder.Decode("", 61359) 'Ac 20150118

            ' Column GetInt(1) holds the field labels; column GetInt(0), filled next, holds a
            ' decoded entry for each field.
            mtable(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Case" 'Ae 20150118
            mtable(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Use" 'Ac 20150518
            mtable(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Method" 'Ad 20150118
            mtable(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "ax (g)"
            mtable(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "ay (g)"
            mtable(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "B (m)"
            mtable(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "Notes"

            c = BinaryResources.GetInt(0)
            mtable(BinaryResources.GetInt(1), c) = "Force"
            mtable(BinaryResources.GetInt(0), c) = TextDecoder.Decode("", 62147)
            mtable(BinaryResources.GetInt(3), c) = TextDecoder.Decode("", 62147)
            mtable(BinaryResources.GetInt(2), c) = TextDecoder.Decode("", 58145)
            mtable(BinaryResources.GetInt(15), c) = TextDecoder.Decode("", 58145)
            mtable(BinaryResources.GetInt(16), c) = TextDecoder.Decode("", 62009)
            mtable(BinaryResources.GetInt(17), c) = TextDecoder.Decode("", 63582)

            ' Each case r from GetInt(1) to Ncases reads EQ(r) and fills column r + GetInt(3).
            For r = BinaryResources.GetInt(1) To Ncases Step BinaryResources.GetInt(0)
                c = r + BinaryResources.GetInt(3)

                mtable(BinaryResources.GetInt(1), c) = CStr(r)
                If EQ(r).EQ_Use = True Then
                    mtable(BinaryResources.GetInt(0), c) = "Yes"
                Else
                    mtable(BinaryResources.GetInt(0), c) = "No"
                End If

                ' Method codes 0 to 3 become display names; the same EQ_Method variable is reused
                ' afterwards for the Notes cell.
                Select Case EQ(r).EQ_Method
                    Case 0 'Pseudo dynamic
                        EQ_Method = "Pseudo-Dynamic"
                    Case 1 'DDA
                        EQ_Method = "DDA"
                    Case 2 'Newmark
                        EQ_Method = TextDecoder.Decode("", 58978)
                    Case 3 'EC8
                        EQ_Method = "EC8"
                End Select
                mtable(BinaryResources.GetInt(3), c) = EQ_Method

                ' ax, ay and B are rounded to GetInt(15) decimals before conversion to text.
                mtable(BinaryResources.GetInt(2), c) = CStr(Math.Round(EQ(r).EQ_ax, BinaryResources.GetInt(15)))
                mtable(BinaryResources.GetInt(15), c) = CStr(Math.Round(EQ(r).EQ_ay, BinaryResources.GetInt(15)))
                mtable(BinaryResources.GetInt(16), c) = CStr(Math.Round(EQ(r).EQ_B, BinaryResources.GetInt(15)))

                ' Only when the method code equals GetInt(3) does the Notes cell name the code
                ' chosen by EQ_CodeIndex; otherwise it gets a fixed decoded text.
                If EQ(r).EQ_Method = BinaryResources.GetInt(3) Then
                    Select Case EQ(r).EQ_CodeIndex
                        Case 0
                            EQ_Method = "EC8KTRH11"
                        Case 1
                            EQ_Method = "UBC97"
                        Case 2
                            EQ_Method = "NCSE"
                        Case 3
                            EQ_Method = "ITACA"
                        Case 4
                            EQ_Method = "TurkeyDBYBHY"
                    End Select
                Else
                    EQ_Method = TextDecoder.Decode("", 60256)
                End If
                mtable(BinaryResources.GetInt(17), c) = EQ_Method

            Next

            ' DrawTableP returns a height that is added to Y_pos, which is ByRef, so the caller's
            ' next drawing starts below this table.
            Y_pos += GraphDrawing2.DrawTableP(P, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), mtable.GetUpperBound(BinaryResources.GetInt(0)), BinaryResources.GetInt(0), N_columns, Y_pos, mtable, BinaryResources.GetInt(0) <> 0, mReportTitle, X_pos)

        End Sub
        ''' <summary>
        ''' Derives a factor R from the allowed displacement Dxmax, scaled by the section's Dx over
        ''' the base MaterialTable entry's Dx, divided by Sy·B·P·L and fixed factors, minus
        ''' GetDouble(9); with no As clause, the Double comes back as Object.
        ''' </summary>
        Public Shared Function R_SeismicFromDallow(ByRef Dxmax As Double, _
                                               ByRef B As Double, _
                                               ByRef L As Double, _
                                               ByRef sectionIndex As Integer, _
                                               ByRef P As Double, _
                                               ByRef Sy As Double) 'Ab 20140220
            ' Start value, and also the fallback when the table lookup fails, for example when
            ' sectionIndex − GetInt(0) is outside MaterialTable.
            Dim R As Double = BinaryResources.GetDouble(9)
            Try
                ' A zero in Sy, B, P or L gives infinity, not an exception; the Max and Min below
                ' then hold R between GetDouble(9) and GetDouble(11).
                R = Dxmax * (UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx) * BinaryResources.GetDouble(85) / (Sy * B * P * L * BinaryResources.GetDouble(88)) - BinaryResources.GetDouble(9)
            Catch ex As Exception
                R = BinaryResources.GetDouble(9)
            End Try
            R = Math.Max(R, BinaryResources.GetDouble(9))
            R = Math.Min(R, BinaryResources.GetDouble(11))
            Return R

        End Function
        ''' <summary>
        ''' Back-calculates an acceleration Ax1 from the allowable displacement AX with a power law
        ''' in MM and PP, and returns PP and MM through My and Mu after rescaling them by the ratio
        ''' of the base and section L values in MaterialTable; P is never read.
        ''' </summary>
        Public Shared Function Ax_FromEC8_DxAllow(ByRef AX As Double, _
                                             ByRef Df As Double, _
                                             ByRef P As Double, _
                                             ByRef B As Double, _
                                             ByRef L As Double, _
                                             ByRef Sy As Double, _
                                             ByRef My As Double, _
                                             ByRef Mu As Double, _
                                             ByRef sectionIndex As Integer, _
                                             ByRef UniSoil As Double) As Double 'Af 20150103
            'first the section
            Dim Dxp, Ax1, PP, MM As Double
            Try

                Dxp = AX
                ' The displacement is first scaled by the section's Dx over the base entry's Dx.
                Dxp = Dxp * (UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx)
                Dxp = Dxp * BinaryResources.GetDouble(241) 'Dxp*units(user yield disp,mm)/units(restrained, m)

                Dim Fyy As Double = BinaryResources.GetDouble(876)
                ' PP multiplies UniSoil, Df, B, L and the fixed factor Fyy; MM is PP times Sy.
                PP = UniSoil * Df * B * Fyy * L
                MM = PP * Sy

                ' Ax1 = (GetDouble(877) · MM^GetDouble(11) · PP^GetDouble(43) / Dxp)^GetDouble(1),
                ' then multiplied by GetDouble(9)/Fyy; a larger allowed displacement Dxp shrinks
                ' the base of the power.
                Ax1 = Math.Pow((BinaryResources.GetDouble(877) * Math.Pow((MM), BinaryResources.GetDouble(11)) * Math.Pow(PP, BinaryResources.GetDouble(43)) / Dxp), BinaryResources.GetDouble(1))
                Ax1 *= BinaryResources.GetDouble(9) / Fyy

                'pull back piles and soil to dxp location
                PP *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).L
                MM *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).L

            Catch ex As Exception
                ' On failure Ax1 falls back to GetDouble(8), while My and Mu still receive PP and
                ' MM as far as they were computed, or zero, the Double default, if the failure
                ' came earlier.
                Ax1 = BinaryResources.GetDouble(8)
            End Try
            ' My and Mu are ByRef outputs, written on every path.
            My = PP
            Mu = MM
            Return Ax1

        End Function
        ''' <summary>
        ''' Takes the same inputs and gives the same outputs as Ax_FromEC8_DxAllow, but Ax1 comes
        ''' from a logarithmic relation; P is never read here either.
        ''' </summary>
        Public Shared Function Ax_FromLiaoWhitman_DxAllow(ByRef AX As Double, _
                                             ByRef Df As Double, _
                                             ByRef P As Double, _
                                             ByRef B As Double, _
                                             ByRef L As Double, _
                                             ByRef Sy As Double, _
                                             ByRef My As Double, _
                                             ByRef Mu As Double, _
                                             ByRef sectionIndex As Integer, _
                                             ByRef UniSoil As Double) As Double 'Af 20150103
            'first the section
            Dim Dxp As Double
            Dim Ax1 As Double
            Dim PP As Double
            Dim MM As Double
            Dim PPm As Double
            Try

                Dxp = AX
                Dxp = Dxp * (UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx)
                Dxp = Dxp * BinaryResources.GetDouble(241) 'Dxp*units(user yield disp,mm)/units(restrained, m)

                Dim Fyy = BinaryResources.GetDouble(876)
                ' PPm is PP without the Fyy factor; it scales the logarithm below.
                PPm = UniSoil * Df * B * L
                PP = UniSoil * Df * B * Fyy * L
                MM = PP * Sy

                ' Ax1 = −PPm · ln(Dxp · PP / (GetDouble(878) · MM^GetDouble(11))) /
                ' GetDouble(879); Math.Log gives −Infinity for zero and NaN for a negative value
                ' without throwing, so the Catch sees only failures such as a bad table index.
                Ax1 = -PPm * Math.Log(Dxp * PP / (BinaryResources.GetDouble(878) * Math.Pow((MM), BinaryResources.GetDouble(11)))) / BinaryResources.GetDouble(879)

                'pull back piles and soil to dxp location
                PP *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).L
                MM *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(sectionIndex - BinaryResources.GetInt(0)).L

            Catch ex As Exception
                ' Same fallback as the EC8 variant, with My and Mu getting PP and MM as far as
                ' they were computed.
                Ax1 = BinaryResources.GetDouble(8)
            End Try
            My = PP
            Mu = MM
            Return Ax1
        End Function
        ''' <summary>
        ''' Picks the Wood calculation by EQ_kFlag: 0 impervious, 1 pervious, −1 automatic; any
        ''' other value writes nothing, and an exception in the chosen routine is swallowed.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood(ByRef Xsection_Index As Integer, _
                                        ByRef Direction As Integer, _
                                        ByRef WD As WallAnalysis.WallSolver, _
                                        ByRef EQC As StageListHelpers.StageSettings, _
                                        ByRef DXSEC As FlowBoundaryHelpers.FlowSettings, _
                                        ByRef SETTS As ProjectInfoHelper.ProjectInfo2, _
                                        ByRef GC As BoringHelpers.Boring, _
                                        ByRef GU As SoilCodeDefaults.SoilCodeSet, _
                                        ByVal Base_Skin_Friction As Boolean, _
                                        ByRef BL As String, _
                                        ByRef OBJ As SummaryTableBuilder.DesignSection, _
                                        ByRef EQUALIZE_INCIDENCE As Boolean, _
                                        ByRef INCIDENCE_CASE As String, _
                                        ByRef noBackfill As Boolean, _
                                        ByRef report As FormulaFormatting.FractionBuilder, _
                                        ByRef project As CountryLookup.ProjectModel) 'Ag 20160804
            Try

                Select Case EQC.EQ_kFlag
                    Case 0 'user impervious
                        CALC_EQ_Wood_Impervious(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, noBackfill, report)
                    Case 1 'user pervious
                        CALC_EQ_Wood_Pervious(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, noBackfill, report)
                    Case -1 'automatic
                        CALC_EQ_Wood_Automatic(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, GC, GU, Base_Skin_Friction, BL, OBJ, EQUALIZE_INCIDENCE, INCIDENCE_CASE, noBackfill, report, project)
                End Select
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Overload that also passes RUN_DATA to the automatic routine; the two user cases do not
        ''' take it.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood(ByRef Xsection_Index As Integer, _
                               ByRef Direction As Integer, _
                               ByRef WD As WallAnalysis.WallSolver, _
                               ByRef EQC As StageListHelpers.StageSettings, _
                               ByRef DXSEC As FlowBoundaryHelpers.FlowSettings, _
                               ByRef SETTS As ProjectInfoHelper.ProjectInfo2, _
                               ByRef GC As BoringHelpers.Boring, _
                               ByRef GU As SoilCodeDefaults.SoilCodeSet, _
                               ByVal Base_Skin_Friction As Boolean, _
                               ByRef BL As String, _
                               ByRef OBJ As SummaryTableBuilder.DesignSection, _
                               ByRef EQUALIZE_INCIDENCE As Boolean, _
                               ByRef INCIDENCE_CASE As String, _
                               ByRef noBackfill As Boolean, _
                               ByRef report As FormulaFormatting.FractionBuilder, _
                               ByRef RUN_DATA As WallAnalysis.RetainingWall, _
                               ByRef project As CountryLookup.ProjectModel) 'Ag 20160804
            Try

                Select Case EQC.EQ_kFlag
                    Case 0 'user impervious
                        CALC_EQ_Wood_Impervious(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, noBackfill, report)
                    Case 1 'user pervious
                        CALC_EQ_Wood_Pervious(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, noBackfill, report)
                    Case -1 'automatic
                        CALC_EQ_Wood_Automatic(Xsection_Index, Direction, WD, EQC, DXSEC, SETTS, GC, GU, Base_Skin_Friction, BL, OBJ, EQUALIZE_INCIDENCE, INCIDENCE_CASE, noBackfill, report, RUN_DATA, project)
                End Select
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Applies a uniform seismic increment from the ground surface on the loaded side down to
        ''' node fnI: the change in the at-rest value between those nodes, times |ax| and
        ''' (GetDouble(9) − az), goes into EarthquakeAc/Ad, and the profile is stored back on EQC in
        ''' the form CALC_EQ_USER reads.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Impervious(ByRef Xsection_Index As Integer, _
                                                  ByRef Direction As Integer, _
                                                  ByRef WD As WallAnalysis.WallSolver, _
                                                  ByRef EQC As StageListHelpers.StageSettings, _
                                                  ByRef DXSEC As FlowBoundaryHelpers.FlowSettings, _
                                                  ByRef SETTS As ProjectInfoHelper.ProjectInfo2, _
                                                   ByRef noBackfill As Boolean, _
                                                   ByRef report As FormulaFormatting.FractionBuilder) 'Aj 20160804
            Dim j, fnI As Integer
            ' fnI, the last loaded node, defaults to the last node.
            fnI = WD.NodeCount
            Dim UL, UR As Double 'Ab 20110329
            Dim Ntot As Integer
            Dim Ntip As Integer 'Af 20130403
            Dim dTi As Double
            Dim dt As Double

            Dim CRi(), CLi() As Double
            Dim Y As Double
            Dim E As Double
            Dim Af As Double

            Dim Q As Double
            Dim QD As Double
            Dim Ysurf As Double
            Dim Uside As Double
            ' noBackfill also acts as the switch for every report entry in this routine.
            If noBackfill = True Then
                report.Add_SimpleText(TextDecoder.Decode("", 59100))
            End If
            EQC.GetLeftRightWaterElev(UL, UR, WD) 'Ac 20110329

            If Direction = -1 Then 'left to right
                dTi = WD.RES.Top - WD.RES.L 'Aphi 20141211
                dt = dTi
                Ntot = WD.NodeCount
            Else
                dTi = WD.RES.Top - WD.RES.L 'Aphi 20141211
                dt = dTi
                Ntot = WD.NodeCount
            End If
            ' With EQ_Hexc the bottom node is Ntot, the node count, and the report gives its
            ' elevation.
            If EQC.EQ_Hexc = True Then
                fnI = Ntot
                If noBackfill = True Then
                    report.Add_SimpleText("Calculate for the bottom of the cantilever @ El." & Math.Round(WD.RES.EL(fnI), BinaryResources.GetInt(2)) & SETTS.Panel)
                End If
            End If

            ' CRi and CLi hold the two element-end values until they are copied, with sign, into
            ' EarthquakeAc and EarthquakeAd.
            ReDim CRi(WD.NodeCount + BinaryResources.GetInt(0) - 1)
            ReDim CLi(WD.NodeCount + BinaryResources.GetInt(0) - 1)

            ' Only the magnitude of ax is used; the load's sign comes from Direction at the end.
            Y = Math.Abs(EQC.EQ_ax)

            E = EQC.EQ_az
            Q = Y / (BinaryResources.GetDouble(9) - E)

            QD = BinaryResources.GetDouble(9)
            ' QD, GetDouble(9) − az, replaces the value set just before and multiplies the at-rest
            ' difference below.
            QD = BinaryResources.GetDouble(9) - E

            ' Direction −1 loads from the left: the surface is taken at RES.x, Ntip is the node at
            ' that elevation held at or above index GetInt(1), and the increment uses AtRestT.
            If Direction = -1 Then 'left to right
                Ysurf = SurfaceCalculations.Y_SurfaceNoWalls(WD.RES.x, EQC)
                Ntip = WD.Find_iAtEL(Ysurf) 'Ac 20031223
                Ntip = Math.Max(Ntip, BinaryResources.GetInt(1)) 'Ab 20140220  

                ' diff is the change in the at-rest value from the surface node Ntip to the bottom
                ' node fnI, so Af grows with the depth of retained ground.
                Dim diff As Double = WD.AtRestT(fnI, Xsection_Index) - WD.AtRestT(Ntip, Xsection_Index)
                If noBackfill = True Then
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "= ", CStr(Math.Round(WD.AtRestT(fnI, Xsection_Index), BinaryResources.GetInt(2))), SETTS.Grade)
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, " = " & Math.Round(Ysurf, BinaryResources.GetInt(2)) & " m - ", CStr(Math.Round(WD.AtRestT(Ntip, Xsection_Index), BinaryResources.GetInt(2))), SETTS.Grade)
                End If

                Af = diff * Y * QD
                Uside = UL
            ElseIf Direction = BinaryResources.GetInt(0) Then
                Ysurf = SurfaceCalculations.Y_SurfaceNoWalls(WD.RES.x + WD.RES.W, EQC)
                Ntip = WD.Find_iAtEL(Ysurf) 'Ac 20031223

                Dim diff As Double = (WD.AtRestU(fnI, Xsection_Index) - WD.AtRestU(Ntip, Xsection_Index))

                If noBackfill = True Then
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "= ", CStr(Math.Round(WD.AtRestU(fnI, Xsection_Index), BinaryResources.GetInt(2))), SETTS.Grade)
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, " = " & Math.Round(Ysurf, BinaryResources.GetInt(2)) & " m - ", CStr(Math.Round(WD.AtRestU(Ntip, Xsection_Index), BinaryResources.GetInt(2))), SETTS.Grade)
                End If
                Af = diff * Y * QD
                Uside = UR
            End If
            If noBackfill = True Then
                ' The terms of the Af equation for the report; the array size comes from
                ' GetInt(15).
                Dim GENERIC_EQ(BinaryResources.GetInt(15) - 1) As String

                GENERIC_EQ(BinaryResources.GetInt(1)) = report.Return_OneParameter(TextDecoder.Decode("", 59508) & GeometryHelpers.ConfigTextFour, "= ", "")
                GENERIC_EQ(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 62613) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59231) & Math.Round(Ysurf, BinaryResources.GetInt(2)) & " m - ", "")
                GENERIC_EQ(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 62230), TextDecoder.Decode("", 58323), "")
                GENERIC_EQ(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 60271), TextDecoder.Decode("", 63672), "")


                report.Add_GenericEquations(TextDecoder.Decode("", 59601), TextDecoder.Decode("", 59774), GENERIC_EQ, CStr(Math.Round(Af, BinaryResources.GetInt(2))), SETTS.Grade & TextDecoder.Decode("", 58382))
            End If
            Dim NoBackfillLeff As Double = Math.Max(Uside - Ysurf, BinaryResources.GetDouble(8))
            Dim NoBackfillReff As Double = Math.Max(dt - dTi, BinaryResources.GetDouble(8))
            Dim NoBackfillHeff As Double = BinaryResources.GetDouble(9)
            ' Ntip receives Af on its CLi side only, then each node from Ntip + GetInt(0) through
            ' fnI, in steps of GetInt(0), receives Af on both sides, giving a constant pressure
            ' from the surface down.
            CLi(Ntip) += Af
            For j = Ntip + BinaryResources.GetInt(0) To fnI Step BinaryResources.GetInt(0)
                CRi(j) += Af : CLi(j) += Af
            Next
            ' CLi at the bottom node and CRi at index GetInt(1) are reset, marking the ends of the
            ' loaded span.
            CLi(fnI) = BinaryResources.GetDouble(8)
            CRi(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            If fnI < WD.NodeCount Then
                Try
                    For j = fnI + BinaryResources.GetInt(0) To WD.NodeCount Step BinaryResources.GetInt(0)
                        CRi(j) = BinaryResources.GetDouble(8) : CLi(j) = BinaryResources.GetDouble(8)
                    Next
                Catch ex As Exception
                End Try

            End If
            ' Each value up to fnI is held at or above GetDouble(8), so a negative diff leaves
            ' that value in place of a negative load.
            For j = BinaryResources.GetInt(1) To fnI Step BinaryResources.GetInt(0)
                CRi(j) = Math.Max(CRi(j), BinaryResources.GetDouble(8))
                CLi(j) = Math.Max(CLi(j), BinaryResources.GetDouble(8))
            Next



            ' Right-hand loading stores the values negated and left-hand loading stores them as
            ' they are; nodes beyond fnI are not written here.
            If Direction = BinaryResources.GetInt(0) Then
                For j = BinaryResources.GetInt(1) To fnI Step BinaryResources.GetInt(0)
                    WD.EarthquakeAc(j, Xsection_Index) = -CRi(j)
                    WD.EarthquakeAd(j, Xsection_Index) = -CLi(j)
                Next
            Else
                For j = BinaryResources.GetInt(1) To fnI Step BinaryResources.GetInt(0)
                    WD.EarthquakeAc(j, Xsection_Index) = CRi(j)
                    WD.EarthquakeAd(j, Xsection_Index) = CLi(j)
                Next
            End If

            ' With EQ_Hexc, Ad at fnI and both ends of every later node are reset.
            If EQC.EQ_Hexc = True Then
                WD.EarthquakeAd(fnI, Xsection_Index) = BinaryResources.GetDouble(8)
                For j = fnI + BinaryResources.GetInt(0) To WD.NodeCount Step BinaryResources.GetInt(0)
                    If j <= WD.NodeCount Then
                        WD.EarthquakeAc(j, Xsection_Index) = BinaryResources.GetDouble(8)
                        WD.EarthquakeAd(j, Xsection_Index) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            Try
                ' The profile is written back to EQC as top elevation Ysurf, bottom elevation
                ' EL(fnI), top pressure Af and bottom pressure EarthquakeAc(fnI), rounded to
                ' GetInt(2) decimals; these are the four fields CALC_EQ_USER interpolates between,
                ' and this must come after the writes above because Ubot reads EarthquakeAc.
                EQC.EQ_Ztop = Math.Round(Ysurf, BinaryResources.GetInt(2))
                EQC.EQ_Zbot = Math.Round(WD.RES.EL(fnI), BinaryResources.GetInt(2))
                EQC.EQ_Utop = Math.Round(Af, BinaryResources.GetInt(2))
                EQC.EQ_Ubot = Math.Round(WD.EarthquakeAc(fnI, Xsection_Index), BinaryResources.GetInt(2))
            Catch ex As Exception
            End Try
            ' The stored values are echoed in the report.
            If noBackfill = True Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 59963), TextDecoder.Decode("", 58612), CStr(Math.Round(EQC.EQ_Utop, BinaryResources.GetInt(2))), SETTS.Grade & TextDecoder.Decode("", 62705))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61757), TextDecoder.Decode("", 58612), CStr(Math.Round(EQC.EQ_Ztop, BinaryResources.GetInt(2))), SETTS.Panel & TextDecoder.Decode("", 62011))
                report.Add_SimpleEqual(TextDecoder.Decode("", 59963), TextDecoder.Decode("", 61718), CStr(Math.Round(EQC.EQ_Ubot, BinaryResources.GetInt(2))), SETTS.Grade & TextDecoder.Decode("", 61047))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61757), TextDecoder.Decode("", 61718), CStr(Math.Round(EQC.EQ_Zbot, BinaryResources.GetInt(2))), SETTS.Panel & TextDecoder.Decode("", 61291))
            End If
        End Sub
    End Class
End Module
