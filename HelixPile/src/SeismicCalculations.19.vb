Imports System.Math

Partial Module SeismicCalculations

    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Computes a seismic resultant for one load case cLSNo along the points of Col. At each
        ''' active point it subtracts a static Coulomb pressure from a Mononobe_Kae pressure, once
        ''' with fri and once with frj. It integrates the positive parts over depth into Dtr, passes
        ''' Dtr to EQ_DistributeTrapezoidRTline, and stores the clipped frj increments in Col.EQx.
        ''' CalcString and the optional report receive the trace.
        ''' </summary>
        Public Shared Function CALC_EQ_R_MononobeEC8_RT_LINE(ByRef cLSNo As Int32, ByRef CurSoilColumn As Integer, ByRef Col As SectionGeometry.RtLine, ByRef stageSettings As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef CurStage As Int32, ByRef GW As Double, ByRef CalcString As String, ByRef CalcStringShort As String, ByRef MakeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef WALLFR As WallAnalysis.RetainingWall, ByRef vSoilColsWallEmbedment As List(Of EarthPressure.SoilLayer2)) As Double
            Dim StartSE As Integer
            Dim B As Double
            Dim IsSAtR As Boolean
            Dim mxy As Double, mxs As Double, mxyR As Double, HR4 As Double
            Dim WVX As Double, WVY As Double
            Dim YLev As Double, DX As Double
            Dim SoileColumn As Integer
            Dim SE As Integer
            Dim s0 As String, s1 As String
            Dim LastN As Integer
            LastN = Col.xp.GetUpperBound(0)
            Dim MXSSE As Integer
            Dim EndSE As Integer = LastN
            s0 = TextDecoder.Decode("", 59978) & Math.Round(Col.yp(LastN), 3) & ProjInfo.Panel
            Dim Dtr As Double = 0
            Dim EndS As Integer = 0
            Dim LeftLast = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0))
            Dim RightFirst = stageSettings.RightSurface(0)
            s1 = TextDecoder.Decode("", 57417) & Math.Round(Col.yp(EndS), 3) & ProjInfo.Panel
            Dim Kae() As Double, Kaw() As Double, KA() As Double, KP() As Double
            Dim IsPerv() As Boolean
            Dim Sw As Double, St As Double, fii As Double, fiiV As Double
            Dim SumL() As Double, SumR() As Double, DSAt() As Double, DSub() As Double
            Dim IsNotAtR As Boolean
            Dim DPw As Double, DHP As Double, GammaW As Double, VSigma As Double
            ' With EQ_MO_TO_ROCK set, the first point of SoilType 5 becomes the last point used,
            ' but only if its index is above EndS (0). No match, or a match at index 0, keeps the
            ' whole column.
            If stageSettings.EQ_MO_TO_ROCK = True Then
                SoileColumn = -1
                For SE = EndS To LastN
                    If Col.SoilType(SE) = 5 Then
                        SoileColumn = SE : Exit For
                    End If
                Next
                If SoileColumn > EndS Then
                    LastN = SoileColumn
                    CalcString = CalcString & CalcStringShort & TextDecoder.Decode("", 62571) & Math.Round(Col.yp(SoileColumn), 3) & TextDecoder.Decode("", 60142)
                    If MakeReport = True Then
                        report.Add_SimpleText(TextDecoder.Decode("", 62571) & Math.Round(Col.yp(SoileColumn), 3))
                    End If
                End If
            End If
            ' The coefficient arrays follow the possibly shortened LastN. DSAt and DSub keep the
            ' full EndSE length, and their entries past LastN stay zero.
            ReDim Kae(LastN), Kaw(LastN), KA(LastN), KP(LastN)
            ReDim IsPerv(LastN)
            ReDim SumL(LastN), SumR(LastN), DSAt(EndSE), DSub(EndSE)
            IsNotAtR = False
            GammaW = flowSettings.Height * ProjInfo.Gap
            DHP = Col.yp(0) - Col.yp(LastN)
            ' YLev defaults to the last point's level. It moves to the level just above the first
            ' point whose up is positive for this load case.
            YLev = Col.yp(LastN)
            For SE = 1 To LastN
                If Col.up(SE, cLSNo) > 0.0# Then
                    YLev = Col.yp(SE - 1)
                    Exit For
                End If
            Next
            ' The horizontal coefficient is used as a magnitude. The vertical one keeps its sign
            ' and reaches both Mononobe_Kae and the (1 - fiiV) factor.
            fii = Abs(stageSettings.EQ_ax)
            fiiV = stageSettings.EQ_ay
            CalcString = CalcString & TextDecoder.Decode("", 60142) & CalcStringShort & TextDecoder.Decode("", 60940) & s1 & TextDecoder.Decode("", 60142)
            CalcString = CalcString & CalcStringShort & TextDecoder.Decode("", 60940) & s0 & TextDecoder.Decode("", 60142)
            CalcString = CalcString & CalcStringShort & "gw.hw =  " & Math.Round(fii, 3) & TextDecoder.Decode("", 63634) & Math.Round(fiiV, 3) & TextDecoder.Decode("", 62315) &
               Math.Round(B * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 1) & TextDecoder.Decode("", 61629) & Math.Round(GW * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) & TextDecoder.Decode("", 61633)
            B = BinaryResources.GetDouble(12)
            DPw = Col.yp(0)
            Dim IsNotCons As Boolean
            ' Points with negative sve contribute zero to both arrays. Active points take their
            ' wall angle from Col.an. In the Mononobe_Kae call, IsNotCons fills the below-water
            ' slot, St the friction angle, Sw the wall friction and GW the slope.
            For SE = 0 To LastN
                If Col.sve(SE, cLSNo) >= 0.0# Then
                    B = Col.an(SE)
                    VSigma = Col.sve(SE, cLSNo)
                    Select Case CurStage
                        Case -1
                            IsPerv(SE) = SoilIsDynamicallyPerviousEC8(Col.Kx(cLSNo), ProjInfo)
                        Case 1
                            IsPerv(SE) = True
                        Case 0
                            IsPerv(SE) = False
                    End Select
                    If IsPerv(SE) = True Then VSigma = Col.sve(SE, cLSNo)
                    St = Col.fri(SE) : Sw = 0
                    If stageSettings.UseWallFRA = True Then Sw = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(WALLFR, St)
                    IsNotCons = False
                    If Col.up(SE, cLSNo) > 0.0 Then IsNotCons = True
                    Kae(SE) = Mononobe_Kae(fii, fiiV, IsPerv(SE), IsNotCons, Col.gt(SE), Col.gd(SE), GammaW, B, St, Sw, GW, True, True, IsSAtR, False, report)
                    KA(SE) = EarthPressure.Coulomb_Ka(St, B, GW, Sw, True, True)
                    ' The first failure reported by Mononobe_Kae through IsSAtR asks the user a
                    ' Yes/No question. No returns Dtr, still 0. Yes sets IsNotAtR, so later
                    ' failures in either pass continue silently.
                    If IsSAtR = False And IsNotAtR = False Then
                        s0 = "q = " & CStr(cLSNo)
                        s0 = s0 & TextDecoder.Decode("", 61915)
                        If MsgBox(s0, MsgBoxStyle.YesNo, TextDecoder.Decode("", 59917)) = MsgBoxResult.No Then
                            Return Dtr
                        End If
                        IsNotAtR = True
                    End If
                    ' Only the seismic surplus over the static Coulomb pressure is kept, and it
                    ' may be negative. For example, VSigma 50, Kae 0.4, fiiV 0.1 and sve·KA 15
                    ' give 18 - 15 = 3.
                    DSAt(SE) = VSigma * Kae(SE) * (1.0# - fiiV) - Col.sve(SE, cLSNo) * KA(SE)
                    VSigma = Col.sve(SE, cLSNo)
                    Select Case CurStage
                        Case -1
                            IsPerv(SE) = SoilIsDynamicallyPerviousEC8(Col.Kx(SE), ProjInfo)
                        Case 1
                            IsPerv(SE) = True
                        Case 0
                            IsPerv(SE) = False
                    End Select
                    If IsPerv(SE) = True Then VSigma = Col.sve(SE, cLSNo)
                    ' The second pass repeats with frj. KP is filled by Coulomb_Ka as well, so
                    ' DSub is also an active-type surplus.
                    St = Col.frj(SE) : Sw = 0
                    If stageSettings.UseWallFRA = True Then Sw = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(WALLFR, St)
                    Kaw(SE) = Mononobe_Kae(fii, fiiV, IsPerv(SE), IsNotCons, Col.gt(SE), Col.gd(SE), GammaW, B, St, Sw, GW, True, True, IsSAtR, False, report)
                    KP(SE) = EarthPressure.Coulomb_Ka(St, B, GW, Sw, True, True)
                    If IsSAtR = False And IsNotAtR = False Then
                        s0 = "q = " & CStr(cLSNo)
                        s0 = s0 & TextDecoder.Decode("", 59451)
                        If MsgBox(s0, MsgBoxStyle.YesNo, TextDecoder.Decode("", 59917)) = MsgBoxResult.No Then
                            Return Dtr
                        End If
                        IsNotAtR = True
                    End If
                    DSub(SE) = VSigma * Kaw(SE) * (1.0# - fiiV) - Col.sve(SE, cLSNo) * KP(SE)
                Else
                    DSAt(SE) = 0.0#
                    DSub(SE) = 0.0#
                End If
            Next
            ' Each interval pairs DSub at its upper point with DSAt at its lower point and clips
            ' the sum at zero. For example, levels 10 and 8 with DSub 3 and DSAt 1 add 2 × 4
            ' divided by resource value 11.
            For SE = 0 To LastN - 1
                DX = Col.yp(SE) - Col.yp(SE + 1)
                Dtr = Dtr + DX * Max(DSub(SE) + DSAt(SE + 1), 0.0#) / BinaryResources.GetDouble(11)
            Next
            CalcString = CalcString & CalcStringShort & TextDecoder.Decode("", 63003) & Math.Round(Dtr, 3) & ProjInfo.Pigment & TextDecoder.Decode("", 60142)
            If MakeReport = True Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 60399), TextDecoder.Decode("", 59808), CStr(Math.Round(Dtr, ProjInfo.Style)), ProjInfo.Material & TextDecoder.Decode("", 60769) & ProjInfo.Panel & TextDecoder.Decode("", 62113))
                report.Add_SimpleEqual(TextDecoder.Decode("", 62377), "", CStr(Math.Round(DHP, 3)), ProjInfo.Panel)
            End If
            ' The distribution routine receives the total, the column height DHP and both
            ' increment arrays, and extends CalcString and the report.
            EQ_DistributeTrapezoidRTline(stageSettings, Col, EndS, DHP, Dtr, LastN, StartSE, CalcString, CalcStringShort, DSAt, DSub, ProjInfo, MakeReport, report)
            GammaW = flowSettings.Height * ProjInfo.Gap
            stageSettings.GetLeftRightWaterElev(WVX, WVY, Col.xp(EndSE))
            ' CurSoilColumn picks which side's surface levels pair with YLev and the water level
            ' WVY. Values above 1 leave them at zero. Both heights are clipped at zero.
            If CurSoilColumn <= 0 Then
                MXSSE = stageSettings.LeftSurface.GetUpperBound(0)
                mxy = stageSettings.LeftSurface(MXSSE).Y
                mxs = YLev
                HR4 = WVY
                mxyR = stageSettings.RightSurface(0).Y
            ElseIf CurSoilColumn = 1 Then
                MXSSE = 0
                mxy = stageSettings.RightSurface(MXSSE).Y
                MXSSE = stageSettings.LeftSurface.GetUpperBound(0)
                mxyR = stageSettings.LeftSurface(MXSSE).Y
                mxs = YLev
                HR4 = WVY
            End If
            StartSE = EndSE
            Dim HL As Double = Max(mxs - mxy, 0.0#)
            Dim HR As Double = Max(HR4 - mxyR, 0.0#)
            ' SumL and SumR start at zero, so each entry is just its increment clipped at zero.
            ' Only the frj-based SumR is written to Col.EQx for this load case.
            For SE = 0 To LastN
                SumL(SE) = Max(DSAt(SE) + SumL(SE), 0.0#)
                SumR(SE) = Max(DSub(SE) + SumR(SE), 0.0#)
                Col.EQx(SE, cLSNo) = SumR(SE)
            Next

            Return Dtr
        End Function
    End Class
End Module
