Imports System.Math

Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        Public Sub CheckStiffenerAISC_360_16(ByRef JT As SteelConnection.ConnectionInput, Q As Double, Pu As Double, _
                                ByRef bm As SteelConnection.ConnectionResults, ByRef NoWeldAtGutter As Boolean)

            Dim phi As Double = BinaryResources.GetDouble(247)
            If NoWeldAtGutter = True Then phi = 1.5

            '----------------------------------------------------------------------------------
            '   reset Stiffener properties
            '----------------------------------------------------------------------------------
            bm.StiffSummary.OK = True
            bm.UseStiffeners = True

            bm.StiffStageSummary.StressCheckPlates = 1.0E-06
            bm.StiffStageSummary.StressCheckWelds = 1.0E-06
            Dim StiffForceTreq As Object = 0   '[kips] Minimum required force for tension
            Dim StiffForceCreq As Object = 0   '[kips] Minimum required force for compression

            '----------------------------------------------------------------------------------
            '   Get minimum required force for tension and compression to resist tension and compression 
            '----------------------------------------------------------------------------------
            For Each Eq As SteelConnection.StiffenerEquation In bm.STIFFEQ
                If Eq.Equation <= 20 Then
                    StiffForceTreq = Max(CDbl(StiffForceTreq), Eq.StiffenerForceReqT)
                    StiffForceCreq = Max(CDbl(StiffForceCreq), Eq.StiffenerForceReqC)
                End If
            Next
            bm.StiffSummary.StiffenerForceReqT = Math.Max(StiffForceTreq, 2)
            bm.StiffSummary.StiffenerForceReqC = Math.Max(StiffForceCreq, 2)

            '----------------------------------------------------------------------------------
            '   calculate the Minimum required Stiffener Height and Check against provided
            '----------------------------------------------------------------------------------

            Dim KLc As Double = 0.0# '[mm] the value of KL will be updated in the case of corner clips

            If Not JT.IsRigid Then
                Select Case JT.SectionIndex
                    Case 1
                        KLc = JT.SecondaryBeam.bf / Cos((JT.HasFlangeStiffener = True) * JT.PlateOffset * PI / 180)
                    Case 2
                        ' not needed if bearing plate depth is used as edge of column
                        KLc = JT.SecondaryBeam.bf / Cos((JT.HasFlangeStiffener = True) * JT.PlateOffset * PI / 180)
                        Dim tempKLc As Double = JT.SecondaryBeam.D / Cos((JT.HasWebStiffener = True) * JT.PlateGap * PI / 180)
                        KLc = Max(KLc, tempKLc)
                End Select
                KLc = Min(KLc, JT.Beam.bf)
            End If
            Dim hmin1 As Double = KLc / 3.0# - JT.Beam.tw / 2.0#  '---------- part1  3.5.8 (b) is not being considered
            '   solving WRONG part of eq. 3.47 for bearing
            If JT.Stiffener.Height < hmin1 Then
                bm.StiffSummary.OK = False
                bm.TextWarnings.Add(ChrW(163) & " provided stiffener height (" & JT.Stiffener.Height & " mm) is less than 1/4 of the stiffener an/or gusset plate length : hmin = " & hmin1 & " mm  " & ChrW(63737))
            End If
            bm.StiffStageSummary.Hmin = Math.Round(hmin1, 3)

            'Determining the maximum force that must be checked 
            'according to the following section, the force will be distibuted across the stiffeners. 
            'Default is maximum bearing force or Pu*n if less than 2 Stiffeners, or half of Pu
            'Optional is full Pu along half the Stiffeners
            'In all cases, if less than 1 Stiffener the entire force will be distributed along the single stiffener

            ' ANOTHER OPTION IS STIFFENERS ARE ON ONE SIDE AND GUSSET PLATE IS ON ANOTHER (UNLIKELY CASE BUT POSSIBLE)
            ' {monopoles ' single piles}

            '----------------------------------------------------------------------
            '   calculate required thickness 1.  Per AISC-360-10 limit stress 0.9.Fy = 0.9* 345 = 310.5 Mpa
            ' =========================================================================
            Dim tmin1 As Double = 0.5 * JT.SecondaryBeam.tf / Cos((JT.HasWebStiffener = True) * GeometryHelpers.ToRadians(JT.PlateGap))  '---------- part 1,  AISC-360-10  3.5.8 Bearing at Rounded surfaces
            Dim tmin2 As Double = JT.Stiffener.Height * JT.Beam.Fy ^ 0.5 / (12.2 * 310.5)    '---------- part 2   left for buckling
            Dim tmin As Double = Math.Max(tmin1, tmin2)

            If tmin > JT.Stiffener.T Then
                bm.StiffSummary.OK = False
                bm.TextWarnings.Add(ChrW(163) & " provided stiffener thickness of " & JT.Stiffener.T & " mm is less than the required minimum stiffener thickness : t min = " & tmin & " mm  " & ChrW(63737))
            End If
            bm.StiffStageSummary.Tmin = Math.Round(tmin, 3)
            bm.StiffSummary.StiffenersRequired = 0

            Dim Wmin As Double
            For Each Eq As SteelConnection.StiffenerEquation In bm.STIFFEQ
                If Eq.Equation <= 19 Then  'Not full Pu
                    If Eq.StiffenerForceReqT > 1.0E-06 Or Eq.StiffenerForceReqC > 1.0E-06 Then
                        Wmin = Math.Max(Wmin, (JT.Beam.D - 2 * JT.Beam.tf) / 2)
                    End If

                ElseIf Eq.Equation = 20 Then  'full Pu
                    If Eq.StiffenerForceReqT > 1.0E-06 Or Eq.StiffenerForceReqC > 1.0E-06 Then
                        Wmin = Math.Max(Wmin, JT.Beam.D - 2 * JT.Beam.tf)
                    End If
                End If
                If Eq.StiffenersRequired = 1 Then bm.StiffSummary.StiffenersRequired = 1
            Next

            If Math.Round(JT.Stiffener.Width, 2) < Math.Round(Wmin, 2) Then
                bm.StiffSummary.OK = False
                bm.TextWarnings.Add(ChrW(163) & " provided stiffener width of " & JT.Stiffener.Width & " mm is less than the required minimum stiffener width : Wmin = " & Wmin & " mm  " & ChrW(60628))
            End If

            bm.StiffenerRes.Wmin = Math.Round(Wmin, 2)

            '----------------------------------------------------------------------
            '   calculate required load on stiffener
            '----------------------------------------------------------------------
            Dim Pf As Double
            Select Case JT.PlateEdgeMode
                Case 1
                    Pf = 12 * JT.Beam.tw
                Case 2
                    Pf = 25 * JT.Beam.tw

                Case 3  ' single axis monopole
                    Dim LcStiff1 As Double = JT.SpanLength
                    If JT.SectionIndex = 1 Then LcStiff1 = LcStiff1 - 0.5 * JT.SecondaryBeam.bf / Cos((JT.HasWebStiffener = True) * JT.PlateGap * PI / 180)
                    If JT.SectionIndex = 2 Then LcStiff1 = LcStiff1 - 0.5 * JT.SecondaryBeam.D / Cos((JT.HasFlangeStiffener = True) * JT.PlateOffset * PI / 180)

                    If LcStiff1 < JT.Beam.D Then
                        Pf = 12 * JT.Beam.tw
                    ElseIf LcStiff1 > JT.Beam.D Then
                        Pf = 25 * JT.Beam.tw
                    End If
            End Select
            Pf = Pf / JT.Nplates

            '----------------------------------------------------------------------
            '   calculate Capacity of Stiffener Plate
            '----------------------------------------------------------------------


            If JT.Stiffener.Width > JT.Beam.D - 2 * JT.Beam.tf Then JT.Stiffener.Width = JT.Beam.D - 2 * JT.Beam.tf 'Extreme Cases (Use Maximum Width)
            bm.StiffenerRes.Wmax = JT.Beam.D - 2 * JT.Beam.tf

            Dim Ast, Agt As Double '[m2], area of Stiffener plus effective width of beam web outside column area
            Ast = JT.Stiffener.T * (2 * JT.Stiffener.Height + JT.Beam.tw) ^ 3 / 12 + Pf * JT.Beam.tw ^ 3 / 12 'Effective width of Beam web outside column area
            Agt = JT.Stiffener.Height * JT.Stiffener.T * 2 + Pf * JT.Beam.tw '(sq mm)
            Dim k1 As Double = 0.6
            If JT.Stiffener.Width >= JT.Beam.D - 2 * JT.Beam.tf Then k1 = 1.0
            Dim Pnf4 As Double = FPnColumnAISC_360_16(k1, JT.Stiffener.Width, Ast, Agt, JT.Beam.Fy, 4198, phi)  '---------- Equation 4  at column local web yielding 
            bm.StiffStageSummary.ForceCprovided = Math.Round(Pnf4, 2)

            If StiffForceCreq > 0 Then
                If Q <= Pnf4 Then
                    If bm.StiffSummary.OK Then bm.StiffSummary.OK = True     '   no change
                Else
                    bm.StiffSummary.OK = False
                    bm.TextWarnings.Add("Stiffener width is to small. Failed in compression")
                End If
                bm.StiffStageSummary.StressCheckPlates = Math.Max(bm.StiffStageSummary.StressCheckPlates, Q / Pnf4)
            End If

            'Tension Check according to AISC
            bm.StiffStageSummary.ForceTprovided = 2 * phi * JT.Stiffener.Height * JT.Stiffener.T * JT.Beam.Fy
            bm.StiffStageSummary.ForceTprovided = Math.Round(bm.StiffStageSummary.ForceTprovided, 2)

            If StiffForceTreq > 0 Then
                Dim NLtyT As Double = phi * JT.Stiffener.Height * JT.Stiffener.T * JT.Beam.Fy
                bm.StiffStageSummary.ForceTprovided = Math.Round(2 * NLtyT, 2)
                If Abs(Pu) < 2 * NLtyT Then
                    If bm.StiffSummary.OK Then bm.StiffSummary.OK = True
                Else
                    bm.StiffSummary.OK = False
                    bm.TextWarnings.Add(ChrW(60828) & " of check stiffener plates failed in tension (yielding only).")
                End If
                bm.StiffStageSummary.StressCheckPlates = Math.Max(bm.StiffStageSummary.StressCheckPlates, Abs(Pu) / (2 * NLtyT))
            End If

            '----------------------------------------------------------------------------------------------- STIFFENERS WELDS CHECK
            '

            ' weld shear check
            '-----------------
            Dim Fxx As Double = 1.0
            Dim BaseMetalFactor As Double = 0.6
            If NoWeldAtGutter Then
                Fxx = 0.5
                BaseMetalFactor = BinaryResources.GetDouble(431)
            End If

            Dim Rnw As Double
            Select Case JT.WeldDesignation
                Case 0
                    Rnw = Fxx * 0.707 * 0.6
                Case 1
                    Rnw = Fxx * 0.707 * 0.75
            End Select

            Dim capacity As Double = (Rnw * 4.372 * JT.Stiffener.Weld)

            Dim CapacityS As Double = 0.707 * JT.Stiffener.Weld * JT.Beam.Fy * BaseMetalFactor '(MOST CASES PERIMETER WELD GOVERNS)
            If CapacityS < capacity Then capacity = CapacityS
            Dim CapacityL As Double = capacity * JT.Stiffener.Width

            bm.StiffenerRes.WeldCapacity = Math.Round(0.75 * CapacityL, 2) 'apply decrease factor of 25% ()

            bm.StiffenerRes.WeldCapacityMin = Math.Max(Math.Min(StiffForceTreq, StiffForceCreq), 2)

            'Weld Tension
            If 0.75 * CapacityL < StiffForceTreq And StiffForceTreq > 0 Then
                bm.StiffSummary.OK = False          '[-] Design is not OK any more
                bm.StiffenerRes.OK = False          '[-] Design is not OK any more
                bm.TextWarnings.Add("Stiffener failed to resist that imposed tension load")
            Else
                If 0.75 * CapacityL > StiffForceTreq Then bm.StiffenerRes.OK = True

                If bm.StiffSummary.OK = True And StiffForceTreq > 0 Then
                    bm.StiffSummary.OK = True
                    bm.TextWarnings.Add("Stiffener Weld failed in tension")
                End If
            End If
            bm.StiffStageSummary.StressCheckWelds = Max(bm.StiffStageSummary.StressCheckWelds, CDbl(Abs(StiffForceTreq) / (0.75 * CapacityL)))

            'Weld Compression
            If 0.75 * CapacityL < StiffForceCreq And StiffForceCreq > 0 Then
                bm.StiffSummary.OK = False          '[-] Design is not OK any more
                bm.StiffenerRes.OK = False          '[-] Design is not OK any more
                bm.TextWarnings.Add("Stiffener failed to resist that imposed compression load")
            Else
                If 0.75 * CapacityL > StiffForceCreq Then bm.StiffenerRes.OK = True

                If bm.StiffSummary.OK = True And StiffForceCreq > 0 Then
                    bm.StiffSummary.OK = True
                    bm.StiffenerRes.OK = True
                End If
            End If
            bm.StiffStageSummary.StressCheckWelds = Max(bm.StiffStageSummary.StressCheckWelds, CDbl(Abs(StiffForceCreq) / (0.75 * CapacityL)))

            '======================================== 6.9   Checking if stiffnener is OK
            ' final comments 
            If bm.StiffSummary.OK Then
                bm.TextWarnings.Add(ChrW(57659) & ChrW(32) & " Stiffeners are OK")
            Else
                bm.TextWarnings.Add(ChrW(9888) & " Increase thickness of bearing plate or increase column size")
            End If
            bm.StiffStageSummary.StressCheck = Max(bm.StiffStageSummary.StressCheckPlates, bm.StiffStageSummary.StressCheckWelds)
        End Sub
    End Class
    Partial Public Class StiffenerDesigner
        Public Function FPnColumnAISC_360_16(ByVal kdes As Double, ByVal Lc As Double, ByVal Ast As Double, _
                                      ByVal Agt As Double, ByVal Fy As Double, ByVal E As Double, ByRef phi As Double) As Double   'Eq. 9.2-1

            Dim magnification As Double = (Ast / Agt) ^ 0.5
            Dim Ag = kdes * Lc
            Dim f = (Ag / magnification)
            Dim fcr1, fcr2, Fdcrit As Double
            If f <= 25 Then    '----------  similar to yield
                Return phi * Agt * Fy
            End If
            fcr1 = (PI ^ 2 * E / (Ag / magnification) ^ 2)
            fcr2 = 150 * Sqrt(E / Fy)
            If f <= fcr2 Then
                Fdcrit = Fy * 0.658 ^ (Fy / fcr1)
            Else
                Fdcrit = 0.658 * fcr1
            End If
            Return phi * Agt * Fdcrit
        End Function
    End Class
End Module
