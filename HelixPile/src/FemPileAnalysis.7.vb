Option Explicit On
Imports System.Xml

Partial Module FemPileAnalysis
    ' Name of the id attribute of the XML writers of this module, as the other writers name it.
    Private Const XML_ATT_ID As String = "ID"
    Private Const Xmlid As String = XML_ATT_ID

#Region "FEM_CLASS_b"
    Partial Public Class CalculationInputs
        '------------------------------------------
        '     CONSTANTS
        '-----------------------------------------

        Public Shared Sub getFEM2Dresults(RES As List(Of ResultTriangle), ByRef data As StageResult, ByVal Center As Integer)

            ' For every point, the triangles are searched in list order, and the first active
            ' triangle containing the point's X and Z supplies the values. Exit For ends the
            ' search there, so with overlapping triangles the earlier one wins. A point in no
            ' active triangle keeps its previous Rotation, Reaction and Settlement. The work grows
            ' with the number of points times the number of triangles.
            For Each point In data.Points
                For i = 0 To RES.Count - 1
                    If RES(i).active Then

                        If RES(i).PointInTriangle(point.Position.X, point.Position.Z) Then
                            Dim v1, tx, tz, v4, x1, z1 As Double

                            ' GetValuesAtPoint returns six values. v1 and v4 are discarded, tx
                            ' goes to Reaction, tz to Settlement, and x1 and z1 to the X and Z of
                            ' Rotation.
                            RES(i).GetValuesAtPoint(point.Position.X, point.Position.Z, v1, tx, tz, v4, x1, z1)
                            point.Rotation.X = x1
                            point.Rotation.Z = z1
                            point.Reaction = tx
                            point.Settlement = tz

                            Exit For
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Rewrites Displacement for every stage after the first as that stage's Rotation minus the
        ''' first stage's Rotation at the same point index. Stage 0 is the reference and is left
        ''' unchanged. No later stage may have more points than stage 0, or the index runs past it.
        ''' CalculateFEMmomentsFromFEMDX_2D and AxialStrainFEM2d read Displacement, so they see
        ''' these differences when this runs first.
        ''' </summary>
        Public Shared Sub SetResultHolderDisplacementDifferences(ByRef dhold As LineResult, ByRef NRFB As ProjectInfoHelper.ProjectInfo2)

            If dhold.RES.Count > 1 Then
                For j = 1 To dhold.RES.Count - 1
                    For i = 0 To dhold.RES(j).Points.Count - 1
                        dhold.RES(j).Points(i).Displacement = dhold.RES(j).Points(i).Rotation - dhold.RES(0).Points(i).Rotation
                    Next
                Next
            End If

        End Sub

        ''' <summary>
        ''' Derives moments from the Z displacements along the line. Datax is the running chainage,
        ''' DataM holds the displacements scaled by Project3D.GeneralInfo.x, and
        ''' InclinationFitting.CalculateCurvature fits curvature to them. The curvature times
        ''' EJ_or_Em is written to Tilt of the interior points only. At least one point is required,
        ''' since point 0 is read unconditionally.
        ''' </summary>
        Public Shared Sub CalculateFEMmomentsFromFEMDX_2D(ByRef data As StageResult, ByRef EJ_or_Em As Double)

            'pretty similar with the inclination Fitting logic
            'the FEA mentioned here is taken from the FEMDX only
            Dim Datax, DataM As New List(Of Double)


            ' Chainage starts at 0, and each later entry adds the distance from the previous
            ' point, so Datax rises in the list order of Points.
            Datax.Add(0.0)
            ' The first entry is taken unscaled, unlike the rest, but it is overwritten by the
            ' second entry below whenever there are at least two points.
            DataM.Add(data.Points(0).Displacement.Z)

            For i = 1 To data.Points.Count - 1
                Datax.Add(Datax(i - 1) + GeometryHelpers.Node_Distance(data.Points(i - 1).Position, data.Points(i).Position))
                DataM.Add(data.Points(i).Displacement.Z * CountryLookup.Project3D.GeneralInfo.x)
            Next
            ' Copying the second sample into the first makes the first two samples equal, so the
            ' fit does not use the first point's own displacement.
            If DataM.Count > 1 Then
                DataM(0) = DataM(1)
            End If

            Dim z As List(Of Double) = InclinationFitting.CalculateCurvature(Datax, DataM)

            For i = 0 To z.Count - 1
                ' NaN values from the fit are set to zero, so they do not spread through the
                ' multiplication into Tilt.
                If Double.IsNaN(z(i)) Then
                    z(i) = 0.0
                End If
            Next

            GeometryHelpers.ListMultiplyByVal(z, EJ_or_Em)

            ' Only indices 1 to Count − 2 are written, so the end points keep whatever Tilt they
            ' already had; z must hold at least Count − 1 entries.
            For i = 1 To data.Points.Count - 2
                data.Points(i).Tilt = z(i)
            Next

        End Sub

        ''' <summary>
        ''' Returns the larger of the axial strains on the two segments either side of PT2. Each
        ''' strain is the change in displacement X across the segment, scaled by
        ''' Project3D.GeneralInfo.x and divided by the segment's length. Example with a scale of 1:
        ''' 0.003 over 3 and 0.004 over 2 give 0.001 and 0.002, so 0.002 is returned. Coincident
        ''' points give a zero length and an infinite or NaN strain, and Math.Max passes NaN on.
        ''' </summary>
        Public Shared Function AxialStrainFEM2d(ByRef PT1 As AlignmentPoint, ByRef PT2 As AlignmentPoint, ByRef PT3 As AlignmentPoint) As Double

            Dim STA1 As SlabReinforcement.SlabPoint
            Dim STA2 As SlabReinforcement.SlabPoint

            STA1 = PT2.Displacement - PT1.Displacement
            STA2 = PT3.Displacement - PT2.Displacement
            Dim L1 As Double = GeometryHelpers.Node_Distance(PT2.Position, PT1.Position)
            Dim L2 As Double = GeometryHelpers.Node_Distance(PT2.Position, PT3.Position)

            Dim e1 As Double = STA1.X * CountryLookup.Project3D.GeneralInfo.x / L1
            Dim e2 As Double = STA2.X * CountryLookup.Project3D.GeneralInfo.x / L2

            Return Math.Max(e1, e2)

        End Function

        ''' <summary>
        ''' Runs Set_CEPA_Checks, which stores the governing stress in PT.INST.Lambda, then returns
        ''' that stress divided by Section.Fy times a stored factor. A zero Fy gives Infinity or
        ''' NaN.
        ''' </summary>
        Public Function CEPA_StressChecks(ByRef PT As AlignmentPoint, ByRef Section As SteelBeamXml.SteelBeamSection,
                                          ByRef Test As Double, ByRef VerticalEffectiveStress As Double,
                                          ByRef NRFB As ProjectInfoHelper.ProjectInfo2, ByVal CheckType As Integer) As Double

            'sigma Hoop plus z
            Set_CEPA_Checks(PT, Section, Test, VerticalEffectiveStress, NRFB, CheckType)

            Dim sigma_design_yield As Double = Section.Fy * BinaryResources.GetDouble(247)

            Return PT.INST.Lambda / sigma_design_yield

        End Function

        ''' <summary>
        ''' Combines the stress parts at a point into three values stored on PT.INST. Two hoop terms
        ''' come from sigma_hoop_CEPA_PT (INST.Ratio alone and PT.Radius alone), and a third is
        ''' (Gain − Utilization) × D / (2 tP); their sum times Test is sigma_y_ave. The pull side
        ''' adds INST.Overload from the bending analysis, INST.Thickness from AddTemperatureStress
        ''' and a CheckType-dependent term, so those values must be filled first.
        ''' </summary>
        Public Sub Set_CEPA_Checks(ByRef PT As AlignmentPoint, ByRef Section As SteelBeamXml.SteelBeamSection,
                                   ByRef Test As Double, ByRef VerticalEffectiveStress As Double,
                                   ByRef NRFB As ProjectInfoHelper.ProjectInfo2, ByVal CheckType As Integer)


            ' Acts as a unit factor: 1, or 1000 when UnitSystem is 1. Z1 and Z2 are divided by it,
            ' and the three stored results are multiplied back by it.
            Dim sigma_design_yield As Double = 1.0

            If NRFB.UnitSystem = 1 Then
                sigma_design_yield *= 1000.0
            End If

            Dim flocal1 As Double = sigma_hoop_CEPA_PT(PT, Section, VerticalEffectiveStress, NRFB, 1)
            Dim flocal2 As Double = sigma_hoop_CEPA_PT(PT, Section, VerticalEffectiveStress, NRFB, 0)
            ' Example: Gain 300, Utilization 100, D 500 and tP 10 give 200 × 500 / 20 = 5000.
            Dim sigma_g_ave As Double = (PT.Gain - PT.Utilization) * Section.D / (2.0 * Section.tP)
            Dim sigma_y_ave As Double = Test * (flocal2 + flocal1 + sigma_g_ave)
            Dim sigma_f_ave As Double = 0.0 'Parallel Approach

            Dim Z1 As Double = PT.INST.Overload / sigma_design_yield
            Dim Z2 As Double = PT.INST.Thickness / sigma_design_yield

            Dim z As Double = 0.0

            ' CheckType 0, and any value other than 1 or 2, leaves sigma_f_ave at 0, so only the
            ' two model branches add this term.
            Select Case CheckType
                Case 0
                Case 1
                    'CEPA Model B
                    Dim DummyCalcULation As Double = (1.0 - Test ^ 2)

                    ' Example: Test 0.5 gives 1 − 0.25 = 0.75. Then 0.075 ^ 2.91, raised again to
                    ' 0.539, is about 0.0172, so flocal1 = 1000 yields 1620 × 0.0172 / 0.65537 ≈
                    ' 42.5.
                    Dim LocalV1 As Double = (0.1 * DummyCalcULation) ^ 2.91
                    Dim LocalV2 As Double = flocal1 * 1.62
                    Dim LocalV3 As Double = LocalV2 * LocalV1 ^ 0.539
                    Dim LocalV4 As Double = 0.65537
                    sigma_f_ave = LocalV3 / LocalV4

                ' Divides the resultant of Tilt and Velocity by Sxx × Span^1.5. Example: Tilt 3
                ' and Velocity 4 give a resultant of 5.
                Case 2
                    'CEPA Model C
                    sigma_f_ave = Math.Sqrt(PT.Tilt ^ 2 + PT.Velocity ^ 2) / (Section.Sxx * NRFB.Span ^ 1.5)
                Case Else

            End Select

            Dim SigmaMaxPush As Double = flocal1 + flocal2 + sigma_g_ave
            Dim SigmaMaxPull As Double = Z1 + sigma_f_ave + sigma_y_ave + Z2

            ' wild is the largest of |push|, |pull| and |push − pull|, and swt2 is sqrt(push² −
            ' push·pull + pull²). Example: push 100 and pull 40 give wild 100 and swt2 =
            ' sqrt(7600) ≈ 87.2.
            Dim wild As Double = Math.Max(Math.Abs(SigmaMaxPush), Math.Abs(SigmaMaxPull))
            wild = Math.Max(wild, Math.Abs(SigmaMaxPush - SigmaMaxPull))
            Dim swt2 As Double = Math.Sqrt((SigmaMaxPush) ^ 2 - (SigmaMaxPush * SigmaMaxPull) + (SigmaMaxPull) ^ 2)

            ' z starts at 0 and wild is never negative, so z equals wild and Lambda repeats Iota.
            z = Math.Max(z, wild)

            PT.INST.Iota = wild * sigma_design_yield
            PT.INST.Kappa = swt2 * sigma_design_yield
            PT.INST.Lambda = z * sigma_design_yield

        End Sub

        ''' <summary>
        ''' Gathers the inputs for shoop_CEPA at one point. Kb and Kz come from the Spangler tables,
        ''' using a stored value as the bedding angle. The pressure is chosen by Sigma_CASE. Wall
        ''' thickness and diameter are scaled by NRFB.Span, and the effective stress by Ratio and
        ''' Scale squared. The call also passes PT.Energy, a zero debonding pressure and
        ''' PT.Utilization as the grout pressure.
        ''' </summary>
        Public Function sigma_hoop_CEPA_PT(ByRef PT As AlignmentPoint, ByRef Section As SteelBeamXml.SteelBeamSection, ByRef effectivestress As Double, ByRef NRFB As ProjectInfoHelper.ProjectInfo2, Optional ByRef Sigma_CASE As Integer = -1) As Double

            Dim BulkModulus As Double = BinaryResources.GetDouble(198)
            Dim S1 As Double = Spangler_Kb(BulkModulus)
            Dim S2 As Double = Spangler_Kz(BulkModulus)

            'lets first get the hydropressures for P_inst
            Dim P_inst As Double = PT.INST.Ratio
            ' −1, the default, sums INST.Ratio and PT.Radius; 0 takes PT.Radius alone and 1 takes
            ' INST.Ratio alone. Any other value keeps INST.Ratio.
            Select Case Sigma_CASE
                Case -1
                    P_inst = PT.INST.Ratio + PT.Radius
                Case 0
                    P_inst = PT.Radius

                Case 1
                    P_inst = PT.INST.Ratio
            End Select

            Dim P_debond As Double = 0.0
            Dim p_grout As Double = PT.Utilization
            Dim tBI As Double = Section.tP * NRFB.Span
            Dim DBI As Double = Section.D * NRFB.Span

            Dim EBI As Double = PT.Energy

            Return shoop_CEPA(S1, S2, P_inst, tBI, DBI, effectivestress * NRFB.Ratio * NRFB.Scale ^ 2, EBI, P_debond, p_grout)

        End Function

        ' Spangler's bending (Kb) and deflection (Kz) parameters of a buried pipe, by the bedding
        ' angle in degrees, interpolated between the tabulated angles (0 to 180).
        Private Shared ReadOnly SpanglerAngles As Double() = {0, 30, 60, 90, 120, 180}
        Private Shared ReadOnly SpanglerKbValues As Double() = {0.294, 0.235, 0.189, 0.157, 0.138, 0.128}
        Private Shared ReadOnly SpanglerKzValues As Double() = {0.11, 0.108, 0.103, 0.096, 0.089, 0.083}
        Public Shared Function Spangler_Kb(ByVal beddingAngle As Double) As Double
            Return SpanglerInterpolate(SpanglerKbValues, beddingAngle)
        End Function
        Public Shared Function Spangler_Kz(ByVal beddingAngle As Double) As Double
            Return SpanglerInterpolate(SpanglerKzValues, beddingAngle)
        End Function
        ''' <summary>
        ''' y starts at the last tabulated value, which is returned if Find_VALatX leaves it
        ''' unchanged. Angles below 0 are raised to 0 first. Example: 45° lies midway between 30 and
        ''' 60, so linear interpolation gives a Kb of (0.235 + 0.189) / 2 = 0.212.
        ''' </summary>
        Private Shared Function SpanglerInterpolate(ByVal values As Double(), ByVal angle As Double) As Double
            Dim y As Double = values(values.Length - 1)
            GeometryHelpers.Find_VALatX(SpanglerAngles, values, Math.Max(angle, SpanglerAngles(0)), y)
            Return y
        End Function

        ''' <summary>
        ''' With RADIO = D/t, divides 1.5 Kb P RADIO² by |1 + 1.5 Kz (P_debond − grout)/σo RADIO^1.5
        ''' + c (EBI/σo) RADIO^1.5|, where c is a stored constant. Example: D 500 and t 10 give
        ''' RADIO 50, so Kb 0.2 and P 2 give 1.5 × 0.2 × 2 × 2500 = 1500, and a denominator of 3
        ''' yields 500.
        ''' </summary>
        Public Function shoop_CEPA(ByRef Kb As Double, ByRef BigKz As Double, ByRef P_inst As Double, ByRef tBI As Double, ByRef DBI As Double,
                  ByRef σo As Double, ByRef EBI As Double, ByRef P_debond As Double, ByRef GroutPressure_or_Debond As Double) As Double

            'Calculates the CEPA Stress sigmay

            Dim RADIO As Double = DBI / tBI
            Dim Pext As Double = 1.5 * Kb * P_inst * RADIO ^ 2.0

            Dim P_IA As Double = P_debond - GroutPressure_or_Debond

            Dim OnGrout As Double = 1.0 + 1.5 * BigKz * (P_IA / σo) * RADIO ^ 1.5 + BinaryResources.GetDouble(2958) * (EBI / σo) * (RADIO ^ 1.5)

            Dim Sigma_Oct As Double
            ' Only an exactly zero denominator falls back to the thin-wall value P D / (2t). σo =
            ' 0 makes OnGrout Infinity or NaN instead, so it never reaches the fallback.
            If OnGrout <> 0.0 Then
                Sigma_Oct = Pext / Math.Abs(OnGrout)
            Else
                Sigma_Oct = P_inst * DBI / (2.0 * tBI)
            End If

            Return Sigma_Oct


        End Function

        ''' <summary>
        ''' Returns a quadratic in Ecorr / EaHat, with the ratio raised to at least 1. Example: any
        ''' Ecorr ≤ EaHat gives 1902 − 2126 + 1111 = 887, and a ratio of 2 gives 7608 − 4252 + 1111
        ''' = 4467.
        ''' </summary>
        Public Shared Function CalculateEeFactor(ByRef Ecorr As Double, ByRef EaHat As Double) As Double

            Dim PARAM1 As Double = Math.Max(Ecorr / EaHat, 1.0)
            Return 1902 * PARAM1 ^ 2.0 - 2126 * PARAM1 + 1111
        End Function

        ''' <summary>
        ''' Converts the pressure to unit system 1 when needed, then reads curve values at r_ac = Ea
        ''' / E_or_Haccel. At or below the first breakpoint it uses curve 0, at or above the last
        ''' curve 3; otherwise Find_VALinBetweenX receives P, the two bracketing breakpoints and the
        ''' curve values at them. A P that passes no test, such as NaN, returns 0.
        ''' </summary>
        Public Shared Function CalculateKheFactor(ByRef Ea As Double, ByRef E_or_Haccel As Double, ByRef PressureVal As Double, ByRef NRFB As ProjectInfoHelper.ProjectInfo2) As Double

            'CKFM Table 3
            Dim ValuesTableA_V As Double() = New Double(3) {}
            ValuesTableA_V(0) = 0.565
            ValuesTableA_V(1) = 70.3
            ValuesTableA_V(2) = 0.480
            ValuesTableA_V(3) = 2070

            Dim P As Double = PressureVal

            If NRFB.UnitSystem <> 1 Then
                P *= UnitConversions.DetermineUnitConvertorStress(NRFB.UnitSystem, 1)
            End If

            Dim P_lo As Double
            Dim P_up As Double
            Dim r_ac As Double = Ea / E_or_Haccel
            Dim result_value As Double

            If P <= ValuesTableA_V(0) Then
                result_value = RPI1102_Khe_CurveValue(0, r_ac)
            ElseIf P >= ValuesTableA_V(3) Then
                result_value = RPI1102_Khe_CurveValue(3, r_ac)
            ElseIf P > ValuesTableA_V(0) And P <= ValuesTableA_V(1) Then
                P_lo = RPI1102_Khe_CurveValue(0, r_ac)
                P_up = RPI1102_Khe_CurveValue(1, r_ac)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(0), P_lo, ValuesTableA_V(1), P_up)
            ElseIf P > ValuesTableA_V(1) And P <= ValuesTableA_V(2) Then
                P_lo = RPI1102_Khe_CurveValue(1, r_ac)
                P_up = RPI1102_Khe_CurveValue(2, r_ac)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(1), P_lo, ValuesTableA_V(2), P_up)
            ElseIf P > ValuesTableA_V(2) And P < ValuesTableA_V(3) Then
                P_lo = RPI1102_Khe_CurveValue(2, r_ac)
                P_up = RPI1102_Khe_CurveValue(3, r_ac)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(2), P_lo, ValuesTableA_V(3), P_up)
            End If

            Return result_value
        End Function

        Public Shared Function RPI1102_Khe_CurveValue(ByVal choice As Integer, ByRef XavalX As Double) As Double

            Dim result_Value As Double
            Select Case choice
                Case 0
                Case 1
                Case 2
                Case 3
            End Select

            Return result_Value

        End Function

        ''' <summary>
        ''' ASCE RP1102 R 4.3a
        ''' </summary>
        ''' <param name="ratio_Limit"></param>
        ''' <returns></returns>
        Public Shared Function CalculateBeFactor(ByVal ratio_Limit As Double) As Double

            Math.Min(Math.Max(ratio_Limit, 0.0), 1.0)
            Dim PAR0, PAR1 As Double
            Return GeometryHelpers.Find_VALinBetweenX(ratio_Limit, 0.0, PAR0, 1.0, PAR1)

        End Function

        ''' <summary>
        ''' Scales the penetration resistance by a stored factor when UnitSystem exceeds 1, then
        ''' picks a factor by STARTCont. With STARTCont, 60 or less gives 2.7 and 195 or more gives
        ''' 1.0, while 60.1 gives 2.7 − 10.2 × 0.1 = 1.68; above about 60.17 the floor of 1.0
        ''' applies. Without STARTCont, 60 or less gives 0.5, and anything above gives 1.0, because
        ''' 0.5 minus a positive amount lies below the floor.
        ''' </summary>
        Public Shared Function RPI1102_ImpactFactor(ByRef penetrationResistance As Double, ByRef STARTCont As Boolean, ByRef NRFB As ProjectInfoHelper.ProjectInfo2) As Double

            Dim impactFactor As Double
            Dim PR As Double = penetrationResistance
            Dim Upper_PR As Double = 10.2
            If NRFB.UnitSystem > 1 Then
                PR *= BinaryResources.GetDouble(448)
            End If

            If STARTCont Then

                If PR <= 60 Then
                    impactFactor = 2.7

                ElseIf (PR >= 195) Then
                    impactFactor = 1.0
                Else
                    impactFactor = Math.Max(2.7 - Upper_PR * (PR - 60.0), 1.0)
                End If

            Else

                If PR <= 60 Then
                    impactFactor = 0.5
                Else
                    impactFactor = Math.Max(0.5 - Upper_PR * (PR - 60.0), 1.0)
                End If

            End If

            Return impactFactor

        End Function

        ''' <summary>
        ''' Follows the same scheme as CalculateKheFactor with three breakpoints: curve 0 at or
        ''' below 36.5, curve 2 at or above 705, and the bracketing pair in between. A P that fails
        ''' every test returns 0.
        ''' </summary>
        Public Shared Function CalculateKhrFactor(ByRef Ea As Double, ByRef E_or_Haccel As Double, ByRef PressureVal As Double, ByRef NRFB As ProjectInfoHelper.ProjectInfo2) As Double

            'CKFM Table 3
            Dim ValuesTableA_V As Double() = New Double(2) {}
            ValuesTableA_V(0) = 36.5
            ValuesTableA_V(1) = 500.0
            ValuesTableA_V(2) = 705.0

            Dim P As Double = PressureVal

            If NRFB.UnitSystem <> 1 Then
                P *= UnitConversions.DetermineUnitConvertorStress(NRFB.UnitSystem, 1)
            End If

            Dim P_lo As Double
            Dim P_up As Double
            Dim r_ac As Double = Ea / E_or_Haccel
            Dim result_value As Double

            If P <= ValuesTableA_V(0) Then
                result_value = RPI1102_Khr_CurveValue(0, r_ac)
            ElseIf P >= ValuesTableA_V(2) Then
                result_value = RPI1102_Khr_CurveValue(2, r_ac)
            ElseIf P > ValuesTableA_V(0) And P <= ValuesTableA_V(1) Then
                P_lo = RPI1102_Khr_CurveValue(0, r_ac)
                P_up = RPI1102_Khr_CurveValue(1, r_ac)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(0), P_lo, ValuesTableA_V(1), P_up)
            ElseIf P > ValuesTableA_V(1) And P <= ValuesTableA_V(2) Then
                P_lo = RPI1102_Khr_CurveValue(1, r_ac)
                P_up = RPI1102_Khr_CurveValue(2, r_ac)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(1), P_lo, ValuesTableA_V(2), P_up)
            End If

            Return result_value
        End Function

        Public Shared Function RPI1102_Khr_CurveValue(ByVal choice As Integer, ByRef XavalX As Double) As Double

            Dim result_Value As Double
            Select Case choice
                Case 0
                Case 1
                Case 2
            End Select

            Return result_Value

        End Function

        ''' <summary>
        ''' Unlike the Khe and Khr versions, the tested value is E_or_Haccel, converted by the
        ''' converter's L, and the curves are read at Ea itself, converted by Dx, rather than at a
        ''' ratio. Conversion happens only when UnitSystem exceeds 1.
        ''' </summary>
        Public Shared Function CalculateGhrFactor(ByRef Ea As Double, ByRef E_or_Haccel As Double, ByRef NRFB As ProjectInfoHelper.ProjectInfo2) As Double

            'CKFM Table 3
            Dim ValuesTableA_V As Double() = New Double(2) {}
            ValuesTableA_V(0) = 365.0
            ValuesTableA_V(1) = 85.0
            ValuesTableA_V(2) = 0.315

            Dim P As Double = E_or_Haccel
            Dim xx As Double = Ea

            If NRFB.UnitSystem > 1 Then
                Dim unitConverter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(NRFB.UnitSystem, 1)
                P *= unitConverter.L
                xx *= unitConverter.Dx
            End If

            Dim P_lo As Double
            Dim P_up As Double
            Dim result_value As Double
            Dim r_acnew As Double = xx

            If P <= ValuesTableA_V(0) Then
                result_value = RPI1102_Ghr_CurveValue(0, r_acnew)
            ElseIf P >= ValuesTableA_V(2) Then
                result_value = RPI1102_Ghr_CurveValue(2, r_acnew)
            ElseIf P > ValuesTableA_V(0) And P <= ValuesTableA_V(1) Then
                P_lo = RPI1102_Ghr_CurveValue(0, r_acnew)
                P_up = RPI1102_Ghr_CurveValue(1, r_acnew)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(0), P_lo, ValuesTableA_V(1), P_up)
            ElseIf P > ValuesTableA_V(1) And P <= ValuesTableA_V(2) Then
                P_lo = RPI1102_Ghr_CurveValue(1, r_acnew)
                P_up = RPI1102_Ghr_CurveValue(2, r_acnew)
                result_value = GeometryHelpers.Find_VALinBetweenX(P, ValuesTableA_V(1), P_lo, ValuesTableA_V(2), P_up)
            End If

            Return result_value
        End Function

        Public Shared Function RPI1102_Ghr_CurveValue(ByVal choice As Integer, ByRef XavalX As Double) As Double

            Dim result_Value As Double
            Select Case choice
                Case 0
                Case 1
                Case 2
            End Select

            Return result_Value

        End Function

    End Class
#End Region

#Region "TypeColumn_c"
    ''' <summary>
    ''' Holds seven settings as public fields. Each field appears in the constructor, Clone,
    ''' WriteToXML and ReadXML, so a new field has to be added to all four.
    ''' </summary>
    Public Class HydFractureSettings
        Public PerformHYDanalysis As Boolean, HeadPressure As Double
        Public MudFlowRate As Double, tFluid As Double, FluidViscocity As Double

        Public StartsFromMinX As Boolean, StageToPerform As Integer

        ''' <summary>
        ''' These values stay in place for any field ReadXML does not find, because ReadXML only
        ''' overwrites the fields present.
        ''' </summary>
        Sub New()
            PerformHYDanalysis = False
            HeadPressure = 100.0
            MudFlowRate = 500.0
            tFluid = 0.1
            FluidViscocity = 100.0
            StartsFromMinX = True
            StageToPerform = -1

        End Sub

        Public Function Clone() As HydFractureSettings

            Return New HydFractureSettings() With {.PerformHYDanalysis = PerformHYDanalysis, .HeadPressure = HeadPressure, .StartsFromMinX = StartsFromMinX,
                                 .StageToPerform = StageToPerform, .MudFlowRate = MudFlowRate, .tFluid = tFluid, .FluidViscocity = FluidViscocity}

        End Function

        ''' <summary>
        ''' Writes one element named GENNAME with the ID attribute and one child element per field.
        ''' Values become strings through Visual Basic's implicit conversion, which follows the
        ''' current culture, as do CBool, CDbl and CInt in ReadXML, so a file reads back correctly
        ''' under the same culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByVal ID As String, Optional ByVal GENNAME As String = "HydFractureAnalysisSettings")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(XML_ATT_ID, ID)

            w.WriteElementString("PerformHYDanalysis", PerformHYDanalysis)
            w.WriteElementString("HeadPressure", HeadPressure)
            w.WriteElementString("StartsFromMinX", StartsFromMinX)
            w.WriteElementString("StageToPerform", StageToPerform)
            w.WriteElementString("MudFlowRate", MudFlowRate)
            w.WriteElementString("tFluid", tFluid)
            w.WriteElementString("FluidViscocity", FluidViscocity)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads child nodes by local name, in any order. Unknown names are ignored and missing
        ''' ones keep their current values. Text that CBool, CDbl or CInt cannot convert throws
        ''' InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef a As XmlNodeList)

            For Each Part0 As XmlNode In a

                Select Case Part0.LocalName

                    Case "PerformHYDanalysis"
                        PerformHYDanalysis = CBool(Part0.InnerText)
                    Case "HeadPressure"
                        HeadPressure = CDbl(Part0.InnerText)
                    Case "StartsFromMinX"
                        StartsFromMinX = CBool(Part0.InnerText)
                    Case "StageToPerform"
                        StageToPerform = CInt(Part0.InnerText)
                    Case "MudFlowRate"
                        MudFlowRate = CDbl(Part0.InnerText)
                    Case "tFluid"
                        tFluid = CDbl(Part0.InnerText)
                    Case "FluidViscocity"
                        FluidViscocity = CDbl(Part0.InnerText)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Converts the fields only when U1 and U2 differ. HeadPressure always uses
        ''' u.PressureRatio. MudFlowRate and tFluid use stored factors and u.SectionModulus, one set
        ''' when U2 is 0 and the other when U1 is 0, so a change between two nonzero systems leaves
        ''' them unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean, ByVal U1 As Integer, ByRef U2 As Integer)
            If U1 <> U2 Then

                HeadPressure *= u.PressureRatio
                If U2 = 0 Then
                    MudFlowRate *= BinaryResources.GetDouble(3031)
                    tFluid *= u.SectionModulus
                    tFluid *= BinaryResources.GetDouble(314)
                End If

                If U1 = 0 Then
                    MudFlowRate *= BinaryResources.GetDouble(3032)
                    tFluid *= BinaryResources.GetDouble(240)
                    tFluid *= BinaryResources.GetDouble(241)
                    tFluid *= u.SectionModulus
                End If

            End If

        End Sub

    End Class
#End Region

#Region "TypeColumn_d"
    Partial Public Class LineResult

        Public ResultIndex As Integer
        Public ItemName As String = ""
        ''' <summary>
        ''' Holds one StageResult per stage; SetResultHolderDisplacementDifferences treats entry 0
        ''' as the reference stage.
        ''' </summary>
        Public RES As New List(Of StageResult)


        ''' <summary>
        ''' Builds an 8-column string table with two heading rows and one row per LineResult, so the
        ''' second dimension has l.Count + 2 rows. The first heading row holds titles, the second
        ''' units built from NRFB.Grade or NRFB.Material. An empty list gives just the two heading
        ''' rows; three items give rows 0 to 4.
        ''' </summary>
        Public Shared Function GenerateSummaryTableForList(ByRef l As List(Of LineResult), ByRef NRFB As ProjectInfoHelper.ProjectInfo2) As String(,)

            'this function generates the tables with results
            Dim tb As Integer = l.Count - 1
            Dim Table As String(,)
            Table = New String(7, tb + 2) {}
            Dim Row As Integer

            Row = 0
            Table(0, Row) = st0094
            Table(1, Row) = st0099
            Table(2, Row) = st0042
            Table(3, Row) = st0104
            Table(4, Row) = st0044
            Table(5, Row) = st0047
            Table(6, Row) = st0041
            Table(7, Row) = st0041

            Row += 1
            Table(0, Row) = st0115
            Table(1, Row) = st0118 & NRFB.Grade & st0117
            Table(2, Row) = st0118 & NRFB.Grade & st0117
            Table(3, Row) = st0118 & NRFB.Grade & st0117
            Table(4, Row) = st0118 & NRFB.Grade & st0117
            Table(5, Row) = st0118 & NRFB.Material & st0117
            Table(6, Row) = StrUMAX
            Table(7, Row) = st0041

            For Each ITEM As LineResult In l

                'cycle combined load particular item
                Row += 1

                ' An empty name is replaced on the LineResult itself, so the default name persists
                ' after the table is built.
                If ITEM.ItemName = "" Then
                    ITEM.ItemName = zu0016
                End If

                Table(0, Row) = ITEM.ItemName

                ' Numbers are rounded and then implicitly converted to text. The first four
                ' columns keep NRFB.Style + 1 decimals and the last three NRFB.Style; Math.Round
                ' throws if the digit count is outside 0 to 15.
                Table(1, Row) = System.Math.Round(ITEM.ReturnPmax(), NRFB.Style + 1)
                Table(2, Row) = System.Math.Round(ITEM.ReturnUfluidmax(), NRFB.Style + 1)
                Table(3, Row) = System.Math.Round(ITEM.ReturnSvmax(), NRFB.Style + 1)
                Table(4, Row) = System.Math.Round(ITEM.ReturnUmax(), NRFB.Style + 1)
                Table(5, Row) = System.Math.Round(ITEM.ReturnPullmax(), NRFB.Style)
                Table(6, Row) = System.Math.Round(ITEM.ReturnStressMaxInst(), NRFB.Style)
                Table(7, Row) = System.Math.Round(ITEM.ReturnStressMaxOP(), NRFB.Style)

            Next

            Return Table


        End Function


    End Class

#End Region


End Module
