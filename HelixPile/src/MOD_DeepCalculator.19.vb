' Turns a strip surcharge that is not on the wall into lateral spring loads on the wall model for
' one stage. The elastic route projects the strip down along lines inclined by 45°+φ/2 until they
' reach the wall line, spreads the load over the wider projected strip, and evaluates vertical
' stress at each wall elevation. The CIRIA route builds a depth band and a pressure from footing
' helpers instead. Both routes fill four per-elevation arrays: the left pair for a load on the
' left of the wall, the right pair otherwise. Both end in Surcharge_ApplySVE_toQ, which adds the
' results into SurchargeK and SurchargeL for stage MyN.
Imports MOD_DesignSection
Imports MOD_SoilCodes

Partial Module MOD_DeepCalculator
    Partial Class DeepCalculatorSimple

        ''' <summary>
        ''' Works on Ls, the copy filled by S1.Copy, rewriting its geometry and stage loads so that
        ''' the fields of S1 are not changed here.
        ''' </summary>
        Public Shared Sub StripSurcharge_ElasticToVerticalThenKa(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver,
                                   ByRef MyST As StageListHelpers.StageSettings, ByRef LF As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                   ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As CountryLookup.ProjectModel)

            ' A zero load factor, a surcharge that is inactive in this stage, or one placed on the
            ' wall adds nothing, so the method returns before any arrays are built.
            If LF = 0 Then Exit Sub
            If S1.IsActive(MyN) = False Then Exit Sub
            If S1.IsOnWall Then Exit Sub

            Dim Ls As New SurchargeCalculations.Surcharge
            S1.Copy(Ls)

            ' Each array holds one value per wall elevation index; entries outside iST..N stay
            ' zero and add nothing later.
            Dim MyL As Integer = MyW.RES.EL.GetUpperBound(0)
            Dim SVL(MyL) As Double
            Dim SVLI(MyL) As Double
            Dim SVR(MyL) As Double
            Dim SVRI(MyL) As Double
            Dim y As Integer, iST As Integer, N As Integer
            Dim L1 As Double, R1 As Double, L2 As Double, R2 As Double, hL As Double
            Dim sL As EarthPressure.SoilLayer2, sR As EarthPressure.SoilLayer2
            Dim isRect As Boolean
            Dim d As New GraphDrawing2.DataPoint

            L1 = S1.GetX(0)
            R1 = S1.GetZ(0, MyN)

            sL = ModMain.SoilAt_XYZ(MyN, L1, R1, DS, MyB, MySoils, tempUserCode, True, DS.UseCustomLineMode, False, False, P3)

            L2 = S1.GetX(1)
            R2 = S1.GetZ(1, MyN)
            sR = ModMain.SoilAt_XYZ(MyN, L2, R2, DS, MyB, MySoils, tempUserCode, True, DS.UseCustomLineMode, False, False, P3)

            Dim hh As Double, h As Double
            Dim y1 As Double = 0, y2 As Double = 0, xl As Double = 0, xR As Double = 0

            ' The whole strip lies at or left of the wall. For example, with the wall at x=0, the
            ' strip from -5 to -2 at z=10 and φ=30°, tan60°=1.732 gives y2=10-1.732*2=6.536, and
            ' then xl=-5-(3.464/1.732)=-7, so the strip is projected flat at 6.536 from -7 to 0.
            If S1.GetX(1) <= MyW.RES.x Then     '''rectangle on left side

                R2 = S1.GetZ(1, MyN)
                h = Math.Tan(Math.PI / 4 + sR.FrictionAngle / 2)
                hh = MyW.RES.x
                y2 = R2 - h * (hh - S1.GetX(1))

                xR = MyW.RES.x
                xl = S1.GetX(0) - ((S1.GetZ(0, MyN) - y2) / Math.Tan(Math.PI / 4 + sL.FrictionAngle / 2))

                y1 = y2

                isRect = True

                d.X = MyW.RES.x

            Else     '''triangle due to soil

                ' Otherwise the near edge GetX(0) is projected down to the wall line, and the far
                ' edge is pushed outward to the same elevation y1.
                R1 = S1.GetZ(0, MyN)
                h = Math.Tan(Math.PI / 4 + sL.FrictionAngle / 2)
                hh = MyW.RES.x
                y1 = R1 - h * (S1.GetX(0) - hh)

                xl = MyW.RES.x
                xR = S1.GetX(1) + ((S1.GetZ(1, MyN) - y1) / Math.Tan(Math.PI / 4 + sR.FrictionAngle / 2))

                y2 = y1

                d.X = MyW.RES.x

            End If

            ' hL is the width of the projected strip; the vertical load is spread over it.
            hL = xR - xl

            ' A projection that reaches the wall only at or below the active wall bottom gives no
            ' load on the wall.
            If y1 <= MyST.WallBottomActive Then Exit Sub

            Ls.X1 = xl
            Ls.X2 = xR
            Ls.Stages(MyN).Z1 = y1
            Ls.Stages(MyN).Z2 = y2
            ' Keeps the total force equal: the original width over the projected width scales the
            ' intensity down. In the example above, a load of 10 over width 3 becomes 10*3/7≈4.29
            ' over width 7.
            Ls.Stages(MyN).qZ1 = S1.GetStageZ(0, MyN) * (S1.GetX(1) - S1.GetX(0)) / hL
            Ls.Stages(MyN).qZ2 = S1.GetStageZ(1, MyN) * (S1.GetX(1) - S1.GetX(0)) / hL

            iST = Find_iAtEL(MyW, y1)
            N = Find_iAtEL(MyW, MyST.WallBottomActive)

            Ls.IsSurface = True
            ' A temporary stage whose left surface is a flat line just above the projected strip.
            ' SZ_StripLoad then evaluates the load as a surface strip at that level, spanning the
            ' first and last X of the real left surface.
            Dim ss As New StageListHelpers.StageSettings
            ReDim ss.LeftSurface(1)
            ss.LeftSurface(0).X = MyST.LeftSurface(0).X
            ss.LeftSurface(1).X = MyST.LeftSurface(MyST.LeftSurface.GetUpperBound(0)).X
            ss.LeftSurface(0).Y = Math.Max(y1, MyW.RES.EL(iST)) + 0.00001
            ss.LeftSurface(1).Y = ss.LeftSurface(0).Y


            ' Left-side loads fill the left arrays and right-side loads fill the right arrays.
            ' Each elevation gets one value computed with PressureAv and one with PressureAu.
            If isRect Then
                For y = iST To N
                    d.Y = MyW.RES.EL(y)
                    SVL(y) = LF * SZ_StripLoad(Ls, MyN, d, MyW.PressureAv(y), True, ss, MyW, P3)
                    SVLI(y) = LF * SZ_StripLoad(Ls, MyN, d, MyW.PressureAu(y), True, ss, MyW, P3)
                Next

                ' Only the PressureAu-based value at the top index is cleared; the
                ' PressureAv-based value there is kept.
                SVLI(iST) = 0
            Else
                For y = iST To N
                    d.Y = MyW.RES.EL(y)
                    SVR(y) = LF * SZ_StripLoad(Ls, MyN, d, MyW.PressureAv(y), True, ss, MyW, P3)
                    SVRI(y) = LF * SZ_StripLoad(Ls, MyN, d, MyW.PressureAu(y), True, ss, MyW, P3)
                Next

                SVRI(iST) = 0
            End If

            Surcharge_ApplySVE_toQ(MyW, MyN, MyST, SVL, SVLI, SVR, SVRI, iST, N)

        End Sub

        Public Shared Sub Surcharge_ApplySVE_toQ(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef MyST As StageListHelpers.StageSettings, ByRef SVL() As Double, ByRef SVLI() As Double, ByRef SVR() As Double, ByRef SVRI() As Double,
                                                 ByRef iST As Integer, ByRef n As Integer)


            ' DriveMethod picks the lateral coefficient route: 1 uses the Ko-based conversion, 8
            ' the Ka*Ko one, and any other value the Ka-based one.
            If MyST.DriveMethod = 1 Then


                For i = iST To n
                    MyW.SurchargeK(i, MyN) += SurchargeOnSpringFromKoSV(MyW.ActiveSpringsA(i), MyN, SVLI(i), MyW)
                    MyW.SurchargeL(i, MyN) += SurchargeOnSpringFromKoSV(MyW.ActiveSpringsB(i), MyN, SVL(i), MyW)
                    MyW.SurchargeK(i, MyN) += -SurchargeOnSpringFromKoSV(MyW.PassiveSpringsA(i), MyN, SVRI(i), MyW)
                    MyW.SurchargeL(i, MyN) += -SurchargeOnSpringFromKoSV(MyW.PassiveSpringsB(i), MyN, SVR(i), MyW)
                Next
            ElseIf MyST.DriveMethod = 8 Then
                '''Ka*Ko method

                For i = iST To n
                    MyW.SurchargeK(i, MyN) += SurchargeOnSpringFromKaKoSV(MyW.ActiveSpringsA(i), MyN, SVLI(i), MyW, MyST)
                    MyW.SurchargeL(i, MyN) += SurchargeOnSpringFromKaKoSV(MyW.ActiveSpringsB(i), MyN, SVL(i), MyW, MyST)
                    MyW.SurchargeK(i, MyN) += -SurchargeOnSpringFromKaKoSV(MyW.PassiveSpringsA(i), MyN, SVRI(i), MyW, MyST)
                    MyW.SurchargeL(i, MyN) += -SurchargeOnSpringFromKaKoSV(MyW.PassiveSpringsB(i), MyN, SVR(i), MyW, MyST)
                Next
            Else

                For i = iST To n
                    MyW.SurchargeK(i, MyN) += SurchargeOnSpringFromKaSV(MyW.ActiveSpringsA(i), MyN, SVLI(i), MyST)
                    MyW.SurchargeL(i, MyN) += SurchargeOnSpringFromKaSV(MyW.ActiveSpringsB(i), MyN, SVL(i), MyST)
                    MyW.SurchargeK(i, MyN) += -SurchargeOnSpringFromKaSV(MyW.PassiveSpringsA(i), MyN, SVRI(i), MyST)
                    MyW.SurchargeL(i, MyN) += -SurchargeOnSpringFromKaSV(MyW.PassiveSpringsB(i), MyN, SVR(i), MyST)
                Next
            End If


        End Sub

        Public Shared Sub SurchargeApplyLateralFromVertical(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef SVLI() As Double, ByRef SVLJ() As Double, ByRef SVRI() As Double, ByRef SVRJ() As Double)
            Dim EL As Integer = MyW.RES.EL.GetUpperBound(0)
            Surcharge_ApplySVE_toQ(MyW, MyN, ST, SVLJ, SVLI, SVRJ, SVRI, 0, EL)
        End Sub


        ''' <summary>
        ''' Builds a CIRIA-style vertical stress band from the strip and applies it across the full
        ''' elevation range through SurchargeApplyLateralFromVertical.
        ''' </summary>
        Public Shared Sub StripSurcharge_CiriaSP95_1993_MEthod(ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef ST As StageListHelpers.StageSettings, ByRef S As SurchargeCalculations.Surcharge, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef LF As Double, ByRef P3 As CountryLookup.ProjectModel)
            '''CIRIA Report No. 104: Soil Mechanics in Sheet Pile Wall Design
            'see chapter 6.1
            With S
                Dim xSL As Double = .GetX(1) '''xSL is the X of the Footing Start
                Dim ySL As Double = .GetZ(1, MyN) '''ySL is the Y of the Footing Start
                Dim ySR As Double = .GetZ(0, MyN) '''ySR Is the Y of the Footing End
                Dim QVl As Double = .GetStageZ(1, MyN) '''QVl Is the Load on Left Of The Footing Start
                Dim QVr As Double = .GetStageZ(0, MyN) '''QVr Is the Load on Right Of The Footing End
                Dim qStripL As Double = .GetStageZ(1, MyN) '''qStripL Is the Load on Left Of The Footing Start
                Dim DxSL As Double = Math.Abs(.GetX(1) - .GetX(0)) '''DxSL Is The Leght Of The Footing
                Dim xSR As Double = MyW.RES.x
                Dim DxSR As Double = 0

                ' iS=-1 keeps point 1 as the near edge and sends the load to the left arrays; it
                ' becomes 1 below when the whole strip starts right of the wall.
                Dim [iS] As Integer = -1 '''considering que a sobrecarga esta totalmente para a direita


                Dim B As BoringHelpers.Boring = DS.BoringAtX(MyW.XCoordinate, MyN, MySoils)

                ' When point 0 lies right of the wall, the roles of the two points swap, so xSL
                ' always marks the edge nearest the wall.
                If .GetX(0) > MyW.RES.x Then

                    '''considering que a sobrecarga esta totalmente para a esquerda
                    '''considering que a sobrecarga esta total ou parcialmente para a esquerda
                    xSL = .GetX(0) '''xSL Is the Footing End X
                    ySL = .GetZ(0, MyN) '''ySL Is the Footing End Y
                    ySR = .GetZ(1, MyN) '''ySR Is the Footing Start Y
                    QVl = .GetStageZ(0, MyN) '''QVl is the Load on left of the start
                    xSR = MyW.RES.x
                    [iS] = 1
                    QVr = .GetStageZ(1, MyN) '''QVr is the Load on Right of the footing end
                    qStripL = .GetStageZ(0, MyN) '''qStripL Is the Load on Left Of The Footing End
                End If

                ' DxSR is the horizontal gap from the wall to the near edge of the strip.
                DxSR = Math.Abs(xSR - xSL)

                ' The soil is sampled 0.01 below the near edge, so the value comes from the layer
                ' under the footing rather than from the surface line.
                Dim S1 As EarthPressure.SoilLayer2 = ModMain.SoilAt_XYZ(MyN, xSL, ySL - 0.01, ST, B, MySoils, tempUserCode, True, DS, DS.UseCustomLineMode, False, False, P3) '''the Soil on the Wall End

                Dim F1 As New FootingModule.Footing(False)

                Dim D1 As Double = F1.CIRIA_METHOD_depthA(DxSR, S1.FrictionAngle)

                ' A sloping strip is shortened by its rise times cos(45°+φ/2), with a floor of
                ' 0.1. For example, width 3, rise 1 and φ=30° give 3-1*0.5=2.5.
                If ySR <> ySL Then
                    Dim SUP1 As Double = ySR - ySL
                    DxSL -= SUP1 * Math.Cos(Math.PI / 4 + S1.FrictionAngle / 2)
                    DxSL = Math.Max(DxSL, 0.1)
                End If

                Dim DS1 As Double = CDbl(F1.CIRIA_METHOD_depthCD(DxSR, DxSL, S1.FrictionAngle))

                ' qL is the pressure derived from the near-edge load, the gap, the width and the
                ' two depths; it is scaled by LF only when LF differs from 1.
                Dim qL As Double = F1.CIRIA_Pn_Footing_Svo(qStripL, DxSR, DxSL, D1, DS1, S1.FrictionAngle)


                If LF <> 1 Then
                    qL *= LF
                End If

                Dim C_AtElevationEL As Double = ModMain.Y_Surface(MyW.XCoordinate, ST) '''Y_Surface absolute coordinates
                Dim SVL(0 To MyW.RES.EL.GetUpperBound(0)) As Double
                Dim SVL1(0 To MyW.RES.EL.GetUpperBound(0)) As Double
                Dim SVR(0 To MyW.RES.EL.GetUpperBound(0)) As Double
                Dim SVR1(0 To MyW.RES.EL.GetUpperBound(0)) As Double

                ' L1 and R1 are the elevations of the depth band below the near edge, taken from
                ' the two CIRIA depths.
                Dim L1 As Double = ySL - D1
                Dim R1 As Double = ySL - DS1

                ' Unequal edge loads take the overload that passes both loads; equal loads use the
                ' single-pressure form.
                If QVr <> QVl Then

                    If [iS] <= 0 Then
                        F1.CIRIA_SetSVinc(MyW, SVL, SVL1, L1, R1, qL, QVl, QVr)
                    Else
                        F1.CIRIA_SetSVinc(MyW, SVR, SVR1, L1, R1, qL, QVl, QVr)
                    End If
                Else
                    If [iS] <= 0 Then
                        F1.CIRIA_SetSVinc(MyW, SVL, SVL1, L1, R1, qL)
                    Else
                        F1.CIRIA_SetSVinc(MyW, SVR, SVR1, L1, R1, qL)
                    End If
                End If

                SurchargeApplyLateralFromVertical(MyW, MyN, ST, SVL, SVL1, SVR, SVR1)

            End With
        End Sub



    End Class
End Module
