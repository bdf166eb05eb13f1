Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        Private Sub SetPYresponse_ExponentialCreep_Plate(ByRef PY As PYresponse, ByRef myPult As Double, ByRef E50 As Double, ByRef mPLastic As Double, ByRef s1 As Double, ByRef Pref As Double,
          ByRef Apl As Double, ByRef Dplate As Double, ByRef myV As Double, ByRef myRF As Double, ByRef eRF As Double, rFcreep As Double, ByRef OptCheckMax As Boolean)
            'carried out a stepped load to correct for a change in the modulus with load
            'note that explicitly the option is not to include cap influence on the stress point.
            '3 points, the reference point, the failure point, the last point (which is computed from the other two by projection)
            Dim nIS As Integer
            ' The ratio is held within 0.1 to 0.99, so 1.2 becomes 0.99 and 0.05 becomes 0.1.
            Dim P2 As Double = Math.Max(Math.Min(0.99, myRF), 0.1)
            Dim vLast As Double
            Dim sPult As Double
            Dim s As Double
            Dim EQE As Double
            Dim MyE As Double
            Dim rv As Double
            Dim rvf2 As Double
            Dim rvf3 As Double
            Dim tEpsv As Double
            sPult = (myPult / Apl + s1)
            rv = 1
            'first take care of the creep contribution to movement
            nIS = PY.P.GetUpperBound(0)
            PY.P(0) = 0
            PY.y(0) = 0
            ' s is the stress at the creep threshold: s1 plus the fraction rFcreep of the ultimate
            ' pressure. For example, myPult=100, Apl=2, rFcreep=0.6 and s1=10 give s=40.
            s = (s1 + (myPult / Apl) * (rFcreep))
            tEpsv = s
            MyE = ExponentialModel_Strain(E50, P2, tEpsv, s1, s, rv)
            EQE = ExponentialModel_EquivalentE(tEpsv, s1, 0, MyE)
            rvf2 = (myPult / Apl) * (rFcreep)
            rvf3 = CircularFooting_Settlement(rvf2, EQE, Dplate, myV)
            ' vLast is the settlement assigned to the ultimate pressure, scaled from the threshold
            ' settlement by eRF.
            vLast = rvf3 * eRF

            Dim i As Integer
            Dim ic As Integer
            Dim Ptx As Double

            ' Point 0 is fixed at the origin. Loads P(1..nIS) must already be set by the caller,
            ' and only y is computed here.
            For i = 1 To nIS
                Ptx = PY.P(i) / Apl
                ic = (i)
                tEpsv = (Ptx + s1)

                ' Up to the threshold, settlement uses a stress-dependent equivalent modulus.
                ' Beyond it, settlement runs linearly from rvf3 at s to vLast at sPult; halfway
                ' between them gives rvf3+0.5*(vLast-rvf3).
                If tEpsv <= s Then
                    MyE = ExponentialModel_Strain(E50, P2, tEpsv, s1, s, rv)
                    EQE = ExponentialModel_EquivalentE(tEpsv, s1, 0, MyE)
                    rvf2 = CircularFooting_Settlement(Ptx, EQE, Dplate, myV)
                    PY.y(ic) = rvf2
                Else
                    PY.y(ic) = rvf3 + (vLast - rvf3) * (tEpsv - s) / (sPult - s)
                End If

            Next
            ' The arrays grow by one for a final plastic point at myPult. Its displacement is
            ' mPLastic times the previous one, raised to at least 4 plate diameters when
            ' OptCheckMax is set.
            nIS += 1
            ReDim Preserve PY.y(nIS)
            ReDim Preserve PY.P(nIS)
            PY.y(nIS) = (PY.y(nIS - 1) * mPLastic)
            If OptCheckMax Then PY.y(nIS) = Math.Max(PY.y(nIS), Dplate * 4)
            PY.P(nIS) = myPult
        End Sub

        Private Sub SetPYresponse_Linear_Plate(ByRef PY As PYresponse, ByRef MyPult As Double, ByRef mPlastic As Double, ByRef MyE As Double,
                                        ByRef Apl As Double, ByRef Dplate As Double, ByRef myV As Double, ByRef OptCheckMax As Boolean)
            'set the PYresponse for a circular plate, using the elastic settlemetn equation

            Dim nIS As Integer
            Dim k As Integer
            Dim Ptx As Double

            nIS = PY.P.GetUpperBound(0)
            ' The second-last point is forced to the ultimate load, so the last two points form a
            ' vertical plunge at MyPult.
            PY.P(nIS - 1) = MyPult
            ' A Poisson ratio of 0 is treated as unset. Since it is passed ByRef, the caller's
            ' value also becomes 0.35.
            If myV = 0 Then myV = 0.35
            'set the initial settlement curve'
            For k = 0 To (nIS - 1)
                Ptx = PY.P(k) / Apl
                PY.y(k) = CircularFooting_Settlement(Ptx, MyE, Dplate, myV)
            Next
            PY.y(nIS) = PY.y(nIS - 1) * mPlastic
            If OptCheckMax Then
                PY.y(nIS) = Math.Max(PY.y(nIS), Dplate * 4)
            End If

            PY.P(nIS) = (MyPult)
        End Sub
        Public Sub AdjustPYresponseForOCR(ByRef PY As PYresponse, ByRef MyPpast As Double, ByRef MyEur As Double, ByRef Apl As Double,
                                          ByRef Dplate As Double, ByRef myV As Double)
            'adjust the pYresponse FOR THE PRECOMPRESSION STRESS, which is MyPpast.
            If MyPpast <= 0 Then Exit Sub
            Dim Psp As Double
            Dim Psi As Double
            Dim PD As Double
            Dim ip As Integer
            Dim nIS As Integer
            psp = MyPpast / Apl
            ' Psi is the elastic settlement at the precompression pressure, using the
            ' unload-reload modulus MyEur.
            Psi = CircularFooting_Settlement(psp, MyEur, Dplate, myV)
            nIS = PY.P.GetUpperBound(0)
            ' ip is the start of the segment holding MyPpast. A negative result means the pressure
            ' is not on the curve, and the response is left unchanged.
            ip = GeometryHelpers.Find_StartPointInX(PY.P, MyPpast)
            If (ip < 0) Then Exit Sub
            If (ip < nIS) Then
                ' When the next point sits exactly on MyPpast, ip moves onto it so that point
                ' becomes the end of the elastic slope.
                If (PY.P(ip + 1) = MyPpast) Then ip += 1
            End If

            'find the pressure that matches up with the max pressurepress sure.'
            Dim yLast As Double
            Dim yInt As Double
            Dim k As Integer
            Dim j As Integer
            yLast = PY.y(ip)
            ' yInt is the gap between the original curve at ip and the reload settlement Psi.
            ' Every later point is lowered by that gap so the curve stays continuous past Ppast;
            ' e.g. y(ip)=5 and Psi=2 lower all later points by 3.
            yInt = PY.y(ip) - Psi

            For k = 0 To (ip - 1)

                ' Points below the precompression pressure are placed on a straight unload-reload
                ' line through the origin, in proportion to P/Ppast.
                PY.y(k) = (Psi * PY.P(k) / MyPpast)
            Next

            PY.y(ip) = (Psi)
            'the elastic slope ends at P=Ppast.'
            For j = (ip + 1) To nIS
                PY.y(j) -= yInt
            Next


        End Sub

        Public Sub AdjustStressPointAxialPY(ByRef S As MOD_HelicalPileResults.StressPoint, ByRef Pfactor As Double, ByRef yFactor As Double, ModeOption As Integer)
            ' Compression and tension spring arrays are each scaled, and missing arrays are
            ' skipped.
            If S.AxialSpring IsNot Nothing Then
                For j As Integer = 0 To S.AxialSpring.GetUpperBound(0)
                    AdjustPYresponseByFactors(S.AxialSpring(j), Pfactor, yFactor, ModeOption)
                Next
            End If
            If S.AxialSpringTension IsNot Nothing Then
                For j As Integer = 0 To S.AxialSpringTension.GetUpperBound(0)
                    AdjustPYresponseByFactors(S.AxialSpringTension(j), Pfactor, yFactor, ModeOption)
                Next
            End If

        End Sub


        ''' <summary>
        ''' Only ModeOption 0 has an effect; other values leave the response unchanged.
        ''' </summary>
        Public Sub AdjustPYresponseByFactors(ByRef PY As PYresponse, ByRef Pfactor As Double, ByRef Yfactor As Double, Optional ByRef ModeOption As Integer = 0)
            'if ModeOption = 0, adjust for linear factors, otherwise use an exponential approach.
            Select Case ModeOption
                Case 0
                    AdjustPYresponseForLinearFactor(PY, Pfactor, Yfactor)
            End Select

        End Sub

        Public Sub AdjustPYresponseForLinearFactor(ByRef PY As PYresponse, ByRef Pfactor As Double, ByRef Yfactor As Double)
            If PY.P Is Nothing Then Exit Sub
            ' Factors of 1 leave the curve as it is, so the loop is skipped.
            If Pfactor = 1 And Yfactor = 1 Then Exit Sub
            'adjust the PYresponse by multipying the pressures by pfactor and the displacements by yfactor
            For j = 0 To PY.P.GetUpperBound(0)
                PY.P(j) *= Pfactor
                ' y must have at least as many points as P.
                PY.y(j) *= Yfactor
            Next
        End Sub
        Public Shared Function Kaxial_Shaft(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef L As Double, ByRef HA As Helical_Analysis_Settings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptIncludeCorrosion As Boolean,
                                         ByRef OptIncludeAeff As Boolean,
                                         ByRef Lpos As Double, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults) As Double

            ' Calculate the Kshift'
            Dim dP As Double
            Dim tP As Double
            Dim Kx As Double
            ' The stiffness area starts as the bare shaft area. With no corrosion or Aeff option
            ' it stays that way.
            Kx = H.A

            ' Zero or negative length returns 0 stiffness rather than dividing by zero.
            If (L <= 0) Then
                Kx = 0
                Return Kx
            End If
            ' External pipe or RC only applies to positions within Lexternal.
            If H.HasExternalPipe AndAlso Lpos <= HP.Lexternal Then

                Kx = H.ExternalPipe.A + H.A
                Dim IA As Double
                ' Infill area is turned into a steel-equivalent area by the modular ratio Ec/E.
                IA = Math.PI / 4 * (H.ExternalPipe.Dp - H.ExternalPipe.Tp) ^ 2 - H.A
                IA *= H.Ec / H.E
                Kx += IA
                'use the average area of the shaft to represent the shaft'

                If OptIncludeAeff Then
                    ' Settlement_Aeffect is a percentage, so 80 gives 0.8. The 0.001 floor keeps
                    ' stiffness above zero when it is 0.
                    Kx *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                End If

            ElseIf H.HasExternalRC AndAlso Lpos <= HP.Lexternal Then
                Dim Ac As Double
                Dim Asteel As Double
                Dim IA As Double
                Ac = H.RC.Area
                Asteel = H.RC.ReturnTotalLongBarArea()
                Ac -= Asteel
                Dim myE As Double = Ac * (ModMain.Concrete(H.RC.ConcMatIndex).E) + Asteel & ModMain.RebarSteel(H.RC.RebarMatIndex).E
                IA = 1 / H.E
                Kx += Ac
                If OptIncludeAeff Then
                    Kx *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                End If
            Else
                If H.SectionType = 0 Then
                    'use the correct value for A at the depth of the stress point.'

                    'if the design life is examined, adjust for corrosion.'
                    dP = H.Dp
                    tP = H.Tp
                    ' Corrosion applies only when both the design-life and corrosion options are
                    ' on.
                    If HA.ExamineDesignLife = True And OptIncludeCorrosion = True Then
                        ' The outer diameter loses half the loss and the wall loses the full loss.
                        dP = dP - HRES.TlossSteel(MyN) * 0.5
                        tP = tP - HRES.TlossSteel(MyN)

                        ' A fully corroded wall gives zero area and so zero stiffness.
                        If tP <= 0 Then
                            Kx = 0
                        Else
                            Dim tA As Double = StrutFunctions.PipeA(dP, tP, 6)
                            Dim tAo As Double = StrutFunctions.PipeA(H.Dp, H.Tp, 6)
                            ' The nominal area is scaled by the corroded-to-nominal pipe ratio, so
                            ' H.A does not need to match PipeA's formula.
                            Kx = H.A * tA / tAo
                        End If
                    End If
                    If OptIncludeAeff Then
                        Kx *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                    End If

                    ' Grout is added after the Aeff factor, so it is not reduced by it.
                    If HP.ShaftIsGrouted = True Then
                        'add the grout to the section area, taken to scale of the 
                        Dim Ayg As Double 'the grout area that acts with the pipe'
                        Ayg = ((Math.PI / 4) * (H.Dp - H.Tp) ^ 2)
                        Ayg *= H.Ec / H.E
                        Kx += Ayg
                    End If
                ElseIf H.SectionType = 1 Then
                    'a square HSS section.'
                    If HA.ExamineDesignLife = True And OptIncludeCorrosion = True Then
                        ' Both faces corrode, so the side shrinks by twice the loss, clamped at 0.
                        dP = (H.Dp - 2 * HRES.TlossSteel(MyN))
                        dP = Math.Max(dP, 0.0R)
                        Dim tA As Double = dP ^ 2
                        Dim tAo As Double = H.Dp ^ 2
                        Kx = H.A * tA / tAo
                    End If
                    If OptIncludeAeff Then
                        Kx *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                    End If
                ElseIf H.SectionType = 2 Then
                    'a circular HSS section'
                    If HA.ExamineDesignLife = True And OptIncludeCorrosion = True Then
                        dP = (H.Dp - HRES.TlossSteel(MyN))
                        dP = Math.Max(dP, 0)
                        ' The inner diameter grows by the loss as the outer shrinks. The ratio is
                        ' floored at 0 below.
                        Dim tA As Double = dP ^ 2 - (H.Dp - H.Tp + HRES.TlossSteel(MyN)) ^ 2
                        Dim tAo As Double = H.Dp ^ 2 - (H.Dp - H.Tp) ^ 2
                        Kx = H.A * Math.Max(tA / tAo, 0)
                    End If
                    If OptIncludeAeff = True Then
                        Kx *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                    End If
                End If
            End If
            ' Axial stiffness is E*A/L with unit conversions; for example, A=2, E=29000 and L=10
            ' with unit factors give 5800.
            Kx = Kx * H.E * MyI.ConvFY
            Kx /= (L * MyI.ConvLD)
            Return Kx
        End Function

        Public Function Kaxial_ShaftNH(ByRef MyN As Integer, ByRef L As Double, ByVal sectionId As Integer, ByRef HA As Helical_Analysis_Settings,
                             ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptIncludeCorrosion As Boolean, ByRef OptIncludeAeff As Boolean, ByRef Lpos As Double) As Double
            Dim Kx As Double = ModMain.NonHelicalSections(sectionId).getA(False)
            ''E in [psi]'
            If L <= 0 Then Kx = 0 : Return Kx
            Kx = Kx * ModMain.NonHelicalSections(sectionId).getE * MyI.ConvFY
            '/ in [ft]'
            Kx = Kx / (L * MyI.ConvLD)
            Return Kx
        End Function
        Public Function DX_Spring(ByRef F As Double, ByRef k As Double) As Double
            'given a "Shift "  and a reaction K.  Determine the surficial movement at the bearing point'
            Dim Dx As Double
            ' A stiffness that is zero or negative gives zero displacement. Otherwise F=10 and k=5
            ' give 2.
            If k > 0 Then
                Dx = F / k
            Else
                Dx = 0
            End If
            'return the displacement'
            Return Dx
        End Function
        Private Sub SettlementPYtrim(ByRef PY As PYresponse, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef valmax As Double)
            Dim PVal As Double, yVal As Integer
            ' When the curve reaches valmax, it is cut after the bracketing index and ends at
            ' (valmax, PVal). If the bracket is already the last point, nothing changes.
            If (Find_VALatX(PY.y, PY.P, valmax, PVal, yVal)) Then
                If (yVal < PY.y.GetUpperBound(0)) Then
                    ReDim Preserve PY.y(yVal + 1)
                    ReDim Preserve PY.P(yVal + 1)
                    PY.y(yVal + 1) = valmax
                    PY.P(yVal + 1) = PVal
                End If
            End If

        End Sub

        Private Sub PerformAcceptanceTests(ByRef MyN As Integer, ByRef Pult As Double, ByRef H As Helical_Anchor, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                           ByRef PA() As FailureCriteria.CriterionSettings, ByRef HS As Helical_Analysis_Settings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HRES As HelicalPileResults, ByRef HP As Helical_Pile)
            Dim i As Integer
            Dim nT As Integer
            Dim MyPall As Double
            nT = PA.GetUpperBound(0)

            ' There is one criterion curve per acceptance criterion, and earlier ones for this
            ' pile are discarded.
            ReDim HRES.PYcriteria(MyN).PY(nT)
            'now perform acceptance testing.'
            For i = 0 To nT
                'transfer the response into the PA(i).response'
                PA(i).SetPYgraphPYresponse(HRES.PYcriteria(MyN).PY(i), Pult, MyI, HP, H, HS, MyN, HRES)
                If PA(i).IsUltimateCriterion Then
                    'set ultimate load to be shifted  to 
                    HRES.PYcriteria(MyN).HasPult(i) = UltimateLoadFromAcceptanceCriteria(HRES.PYresponse(MyN), PA(i), HRES.PYcriteria(MyN).PY(i), HRES.PYcriteria(MyN).yUlt(i), HRES.PYcriteria(MyN).Pult(i))
                    If HRES.PYcriteria(MyN).HasPult(i) Then

                        DS.Return_FS_ShaftHelical(MyN, DS, HP.ShaftIsGrouted, HS)
                        MyPall = DS.Return_FS_BearingHelical(MyN, DS, HS)
                        ' The allowable load is ultimate over the bearing factor of safety; Pult
                        ' 150 with FS 1.5 gives 100.
                        HRES.PYcriteria(MyN).Pall(i) = HRES.PYcriteria(MyN).Pult(i) / MyPall
                        ' This is the displacement on the pile curve at the allowable load.
                        HRES.PYcriteria(MyN).yAll(i) = ReturnYatP(HRES.PYresponse(MyN), HRES.PYcriteria(MyN).Pall(i))
                        'now figure out the allowable capacity.'

                    End If
                End If
            Next

        End Sub
        Private Sub PerformAcceptanceTestsNH(ByRef MyN As Integer, ByRef Pult As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                           ByRef PA() As FailureCriteria.CriterionSettings, ByRef HS As Helical_Analysis_Settings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults, Optional PerformTension As Boolean = False)
            Dim i As Integer
            Dim nT As Integer
            Dim MyPall As Double
            If PA Is Nothing Then Exit Sub
            nT = PA.GetUpperBound(0)

            ReDim HRES.PYcriteria(MyN).PY(nT)
            'now perform acceptance testing.'
            For i = 0 To nT
                'transfer the response into the PA(i).response'
                Dim Tmult As Integer = 1
                ' A negative axial force marks tension and is passed on as -1.
                If HRES.Fx(MyN) < 0 Then Tmult = -1
                PA(i).SetPYgraphPYresponseNH(HRES.PYcriteria(MyN).PY(i), Pult, MyI, HP, HS, MyN, Tmult, HRES, MOD_3D_Project.Project3D)
                If PerformTension Then  'for tension the py is a positive displacement demand on the graph
                    ' For tension, criterion displacements are flipped to a positive demand.
                    Array_Multiply(HRES.PYcriteria(MyN).PY(i).y, -1)
                End If
                If PA(i).IsUltimateCriterion Then
                    'set ultimate load to be shifted  to
                    HRES.PYcriteria(MyN).HasPult(i) = UltimateLoadFromAcceptanceCriteria(HRES.PYresponse(MyN), PA(i), HRES.PYcriteria(MyN).PY(i), HRES.PYcriteria(MyN).yUlt(i), HRES.PYcriteria(MyN).Pult(i))
                    If HRES.PYcriteria(MyN).HasPult(i) Then

                        DS.Return_FS_ShaftHelical(MyN, DS, HP.ShaftIsGrouted, HS)
                        MyPall = DS.Return_FS_BearingHelical(MyN, DS, HS)
                        ' Under a soil code, the factor of safety becomes the geotechnical ratio
                        ' Pult/Pall, used only when the divisor is nonzero. For example, 200/100
                        ' gives 2.
                        If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
                            If HRES.Fx(MyN) >= 0 Then
                                If HRES.PallGEO(MyN) > 0 Then
                                    MyPall = HRES.PultGEO(MyN) / HRES.PallGEO(MyN)
                                End If
                            Else
                                If Math.Abs(HRES.PallGEOtension(MyN)) > 0 Then
                                    MyPall = Math.Abs(HRES.PultGEOtension(MyN) / HRES.PallGEOtension(MyN))

                                End If
                            End If
                        End If
                        HRES.PYcriteria(MyN).Pall(i) = HRES.PYcriteria(MyN).Pult(i) / MyPall
                        HRES.PYcriteria(MyN).yAll(i) = ReturnYatP(HRES.PYresponse(MyN), HRES.PYcriteria(MyN).Pall(i))
                        'now figure out the allowable capacity.'

                    End If
                End If
            Next

        End Sub
        Private Function UltimateLoadFromAcceptanceCriteria(ByRef PYpile As PYresponse, ByRef PC As FailureCriteria.CriterionSettings, ByRef PYcriteria As PYresponse, ByRef yVAL As Double, ByRef Pval As Double) As Boolean
            'input is the Acceptance Criteria and the Stress Point response, and the pile load
            'output is the ultimate load at the location
            'find the intersection of the acceptance criteria from the stress point'
            'the last line section of the Acceptance criteria is projected downward to
            Dim myM As Double
            ' This is the slope of the criterion's first segment, as load per displacement. It
            ' needs y(1) different from y(0).
            myM = (PYcriteria.P(1) - PYcriteria.P(0)) / (PYcriteria.y(1) - PYcriteria.y(0))
            Dim yEOV As Double, PEOV As Double
            Dim hasValue As Boolean
            Dim yC As Double
            Dim PcInt As Double
            If Not PC.DefineFromSlope Then
                ' The criterion line from its start point is extended to meet the pile curve. With
                ' no intersection the result is False and yVAL and Pval are left untouched.
                If (ModMain.Find_Line_SurfaceIntersection(PYcriteria.y(0), PYcriteria.P(0), myM, yC, PcInt, PYpile.y, PYpile.P, True)) Then
                    hasValue = True
                    Pval = PcInt
                    yVAL = yC
                End If
            Else
                'parallel with the slope from the start point'
                PC.FindPYatSlope(PYpile, PC.mSlope, yC, PcInt)
                LinesInfiniteIntersect(0, 0, 1 / myM, False, PcInt, yC, PC.mSlope, yEOV, PEOV)
                If yEOV >= PcInt Then
                    'reevaluate the position of the ultimate capacity as the position of the load shift
                    'This washes out any curves and makes any shift a simple offset to develop ultimate capacity.'
                    myM = (PYpile.P(1) - PYpile.P(0)) / (PYpile.y(1) - PYpile.y(0))
                    LinesInfiniteIntersect(0, 0, 1 / myM, False, PcInt, yC, PC.mSlope, yEOV, PEOV)
                    PYcriteria.P(1) = yEOV
                    PYcriteria.y(1) = PEOV
                End If
                Pval = yEOV
                yVAL = PEOV
                ' The criterion grows to four points. Index 2 holds the ultimate point and index 3
                ' the point found at slope mSlope.
                ReDim Preserve PYcriteria.P(3)
                ReDim Preserve PYcriteria.y(3)
                PYcriteria.P(2) = Pval
                PYcriteria.y(2) = yVAL
                PYcriteria.P(3) = PcInt
                PYcriteria.y(3) = yC
                ' In slope mode a value is always reported.
                hasValue = True
            End If

            Return hasValue
        End Function
        Private Sub SetDesignLoads_PYresponseList(ByRef MyN As Integer, ByRef PA() As FailureCriteria.CriterionSettings, ByRef HRES As HelicalPileResults)
            'given a list of PyResponse, get the design criteria
            Dim i As Integer
            Dim nT As Integer
            ' -1 marks no governing criterion, and callers test PallGEO > 0.
            HRES.PYcriteria(MyN).PallGEO = -1
            HRES.PYcriteria(MyN).PultGEO = -1
            HRES.PYcriteria(MyN).yALLGEO = 0
            HRES.PYcriteria(MyN).yUltGEO = 0
            Dim useinitial As Boolean
            nT = PA.GetUpperBound(0)
            For I = 0 To nT
                'find the point with the minimum PallGEO point, then use that as the basis.'
                If PA(I).IsUltimateCriterion Then
                    ' Only active ultimate criteria that found Pult count. The lowest Pall
                    ' governs, and its Pult and displacements are carried with it.
                    If HRES.PYcriteria(MyN).HasPult(I) And PA(I).IsActive And PA(I).IsUltimateCriterion Then
                        If Not useinitial Then
                            'initialize
                            HRES.PYcriteria(MyN).PallGEO = HRES.PYcriteria(MyN).Pall(I)
                            HRES.PYcriteria(MyN).PultGEO = HRES.PYcriteria(MyN).Pult(I)
                            HRES.PYcriteria(MyN).yALLGEO = HRES.PYcriteria(MyN).yAll(I)
                            HRES.PYcriteria(MyN).yUltGEO = HRES.PYcriteria(MyN).yUlt(I)
                            useinitial = True
                        Else
                            ' A strict comparison means ties keep the earlier criterion.
                            If HRES.PYcriteria(MyN).Pall(I) < HRES.PYcriteria(MyN).PallGEO Then
                                'initialize
                                HRES.PYcriteria(MyN).PallGEO = HRES.PYcriteria(MyN).Pall(I)
                                HRES.PYcriteria(MyN).PultGEO = HRES.PYcriteria(MyN).Pult(I)
                                HRES.PYcriteria(MyN).yALLGEO = HRES.PYcriteria(MyN).yAll(I)
                                HRES.PYcriteria(MyN).yUltGEO = HRES.PYcriteria(MyN).yUlt(I)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub
        Public Sub SetStressRatios_PYresponseList(ByRef DS As SummaryTableBuilder.DesignSection, ByRef HRES As HelicalPileResults, ByRef MyAxLoads As LoadGroup)
            'given a list of PyResponse, determine the stress ratios using the loads in myaxloads, which are assumed to be axial
            If HRES.PYcriteria Is Nothing Then Exit Sub
            Dim nt As Integer = HRES.PYcriteria.GetUpperBound(0)
            Dim i As Integer
            Dim ptest As Double
            For i = 0 To nt
                ' Sections with no settlement-based allowable load are skipped.
                If (HRES.PYcriteria(i).PallGEO > 0) Then
                    ' Tensile loads give a ratio of 0; 80 against a PallGEO of 100 gives 0.8. Max
                    ' means ratios only rise, so repeated calls never lower a check.
                    ptest = Math.Max(MyAxLoads.AxialPrimary(i), 0) / HRES.PYcriteria(i).PallGEO
                    HRES.StressCheckGEOcomp(i) = Math.Max(HRES.StressCheckGEOcomp(i), ptest)
                    HRES.StressCheckGEO(i) = Math.Max(HRES.StressCheckGEO(i), ptest)
                    HRES.StressCheck(i) = Math.Max(HRES.StressCheck(i), ptest)
                End If
            Next
        End Sub
        Public Function PYresponseList_CriticalPallGEO(ByRef DS As SummaryTableBuilder.DesignSection, ByRef VAL_PallGEO As Double, ByRef HRES As HelicalPileResults, ByRef MyAxLoads As LoadGroup) As Boolean

            Dim MyRetVal As Boolean
            Dim pLimit As Double
            Dim ptest As Double
            Dim i As Integer
            ' When there are no criteria, the function returns False and VAL_PallGEO is left
            ' unchanged.
            If HRES.PYcriteria Is Nothing Then Exit Function
            ' This is a large start value for the minimum, kept when no section qualifies.
            VAL_PallGEO = 10000000000.0
            For i = 0 To HRES.PYcriteria.GetUpperBound(0)
                If (HRES.PYcriteria(i).PallGEO > 0) Then
                    ptest = Math.Max(MyAxLoads.AxialPrimary(i), 0) / HRES.PYcriteria(i).PallGEO
                    ' With pLimit at zero, any section carrying a compressive load qualifies.
                    If (ptest > pLimit) Then
                        VAL_PallGEO = Math.Min(VAL_PallGEO, HRES.PYcriteria(i).PallGEO)
                        MyRetVal = True
                    End If
                End If
            Next
            Return MyRetVal
        End Function
        Public Sub PerformSettlementAnalysisStoneColumn(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                             optPerformTension As Boolean, ByRef HRES As HelicalPileResults, ByRef HA As Helical_Analysis_Settings, ByRef HP As Helical_Pile)
            'perform a settlement analysis for a pile (DS 1) that belongs to a section in the DS.  in this case FXl and other previous calculations contain the resistance values leading to the calculation of  Pult

            '***1.  perform a Load Settlement Analysis based on the pile and using the Load Settlement Acceptance Criteria as a guide.

            '2. Pult will be determined from the results, based on whether the settlement criteria is L/60, plunging, or an offset as determined by the Settlement Load Acceptance criteria.

            '***3. Based on Pult, find the allowable load (Fult (or Ftult) / FS_Bear and Fult/FS_shaft.
            'note, in compression the FS_bear is usually 1.5.  For tension, it is 2 for a net uplift load. This  is calculated in FS_bearingHelical, which has the option of Tension=True, otherwise, it is set to false.)
            '(the design loads for the section are reassigned to be the allowable loads)
            Dim Pmax As Double '(the pile length is extended (in MyP(iPile).L) to the maximum depth of the borings, if no load is given at the tip of the pile
            ' Only the plate capacity used as Pmax differs between tension and compression. The
            ' same nonlinear analysis runs in both branches.
            If optPerformTension = True Then
                Pmax = HRES.FXindividualPlateTension_ULT(MyN)
                PerformSettlementAnalysis_NonLinearPileSection(MyN, DS1, tempUserCode, MyB, MySoils, optPerformTension, HP, HA, HRES)
            Else
                Pmax = HRES.FXindividualPlate_ULT(MyN)
                PerformSettlementAnalysis_NonLinearPileSection(MyN, DS1, tempUserCode, MyB, MySoils, optPerformTension, HP, HA, HRES)
            End If

            'construct the response
            SettlementPYtrim(HRES.PYresponse(MyN), DS1.ProjectInfo, HA.Settlement_Ymax)
            'now we have the response, verify the ultimate load

            'trim off the points'
            Pmax = Math.Min(Pmax, HRES.PYresponse(MyN).P(HRES.PYresponse(MyN).P.GetUpperBound(0)) * 1.25)
            ' Pmax has already been capped at 1.25 times the last load of the trimmed curve, so a
            ' last load of 80 caps it at 100.
            PerformAcceptanceTestsNH(MyN, Pmax, DS1.ProjectInfo, PileSettlementCriteria, HA, DS1, HP, HRES)
            'now set the design load as the axial load if that option is set.'
            If HA.DefineCapFromSettlement Then
                ' Design loads come from settlement only when this option is set.
                SetDesignLoads_PYresponseList(MyN, PileSettlementCriteria, HRES)
            End If
        End Sub
        Public Shared Function PileWeight_NH(ByRef MyN As Integer, ByRef LoadType As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults) As Double
            Dim Lx As New List(Of Double)
            Dim nL As Integer = HP.Li.Count
            Dim i As Integer

            ' There is one weight per pile segment, in the order of HP.Li.
            For i = 1 To nL
                'not a true base area for the pile.
                Dim C As ConcreteSection = ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).getConcreteSection
                ' Negative material indices are clamped to 0 so the material lookups stay in
                ' range.
                C.ConcMatIndex = Math.Max(C.ConcMatIndex, 0)
                C.RebarMatIndex = Math.Max(C.RebarMatIndex, 0)
                Lx.Add(C.GetWeight(MyI, ModMain.Concrete, ModMain.Timber, ModMain.Steel, ModMain.RebarSteel))
            Next
            Return CalculatePileWeightOnStressPoints(HRES.StressPoints(MyN), Lx, LoadType, MyI, Nothing, ModMain.Concrete, ModMain.Steel, ModMain.Timber, HP)
        End Function
    End Class
End Module
