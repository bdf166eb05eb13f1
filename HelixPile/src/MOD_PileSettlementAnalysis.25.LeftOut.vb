Imports HelixPile.Modular_ABAQUS
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator


        ''' <param name="HRES">Carries Capacity Information</param>
        Public Sub PerformSettlementAnalysis_PlateMode(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef H As MOD_Helical.Helical_Anchor, ByRef OptPerformTension As Boolean, ByRef HP As MOD_Helical.Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByVal OptIncludeExternalRC As Boolean)

            ' The reference point lies Lfree+Lfix back along the pile inclination from the head
            ' coordinates, and every POS is a straight distance from it. The POS formulas pair X
            ' with zRef and Z with xRef, so keep that pairing.
            Dim xRef As Double = HP.Z - (HP.Lfree + HP.Lfix) * Math.Sin(HP.Angle * Math.PI / 180.0#)
            Dim zRef As Double = HP.X - (HP.Lfree + HP.Lfix) * Math.Cos(HP.Angle * Math.PI / 180.0#)

            Dim i As Integer
            'MPlates with inputs in terms of "P[i]=[z] and y[i]=[z]"
            Dim PY() As MOD_HelicalPileResults.PYresponse

            ' This same point count and the 0.99 argument are used for every plate and shaft curve
            ' here.
            Dim NpointsInPY As Integer = 10
            ' This is an upper bound, so zero means a single plate besides the tip.
            Dim NplatesTOT As Integer = HRES.MyPlates.GetUpperBound(0)
            ' In compression, the tip plate's capacity and area are lumped into the curve of plate
            ' 0.
            Dim QuPlate As Double = HRES.MyPlates(0).CAPGEOULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            Dim apTOT As Double = HRES.MyTipPlate.Ah + HP.MyPlates(0).Ah

            Dim ShaftGraularSlope As Double = HA.Settlement_Shaft_EXP
            Dim ShaftCohesiveSlope As Double = HA.Settlement_Shaft_RM

            ' The same count is passed to every plate and shaft curve builder.
            Dim nstepsKFREE As Integer = 3 'Rounds of user given KFREE

            'Create Kshaft array for multiple stages
            Dim kShaft() As Double
            ' Every plate defaults to a factor of 1.0. Disturbance factors replace it only when
            ' the disturbance object exists and the setting is on, and tension reads its own set
            ' of factors.
            ReDim kShaft(NplatesTOT)
            For i = 0 To NplatesTOT
                kShaft(i) = 1.0
            Next
            If CodeTables.PileHandler IsNot Nothing Then
                If HA.ConsiderDisturbanceEffects = True Then
                    For i = 0 To NplatesTOT
                        If OptPerformTension = True Then
                            kShaft(i) = CodeTables.PileHandler.Return_Installation_Distrurbance_EL_Tension(i)
                        Else
                            kShaft(i) = CodeTables.PileHandler.Return_Installation_Distrurbance_EL(i)
                        End If
                    Next
                End If
            End If

            'Update P-y at Plates-------------------------------------------------------------
            ReDim PY(NplatesTOT)
            Dim UseNonLinearStressStrainAbovePlates As Boolean
            Dim QUneg As Double
            If OptPerformTension = True Then
                QuPlate = HRES.MyPlates(0).CAPGEOULT_TENS(MyN)
                ' In tension the tip carries nothing, so only plate 0's capacity and area are
                ' used. UseNonLinearStressStrainAbovePlates stays False and QUneg stays 0 in this
                ' case.
                apTOT = HP.MyPlates(0).Ah 'There is no Geotechnical Capacity Under Tension on the Tip _
                'so the total Plate Bearing Area uplift has to be from the plates only!

            Else
                UseNonLinearStressStrainAbovePlates = True
                ' An OCR of 1 or below gives zero. For example, OCR 3, V_SVE 50 and apTOT 0.2 give
                ' 2*50*0.2 = 20.
                QUneg = Math.Max(HRES.MyTipPlate.MySL(MyN).OCR - 1, 0) * HRES.MyTipPlate.V_SVE(MyN) * apTOT
            End If

            Call PassPtoPYresponse(PY(0), QuPlate, NpointsInPY, 0.99, UseNonLinearStressStrainAbovePlates, QUneg)
            Call SetPYresponse_Plate(MyN, PY(0), HRES.MyPlates(0), QuPlate, apTOT, kShaft(0), HA, nstepsKFREE, True, UseNonLinearStressStrainAbovePlates, QUneg, HP)
            i = 0
            PY(0).POS = Math.Sqrt((HP.MyPlates(i).X - zRef) ^ 2 + (HP.MyPlates(i).Z - xRef) ^ 2)
            If NplatesTOT > 0 Then
                For i = 1 To NplatesTOT
                    If OptPerformTension = True Then
                        QuPlate = HRES.MyPlates(i).CAPGEOULT_TENS(MyN)
                    Else
                        QuPlate = HRES.MyPlates(i).CAPGEOULT(MyN)
                    End If
                    ' A plate with zero capacity gets a two-point curve. Its loads are left at
                    ' zero from the ReDim, and its top displacement matches plate 0, so it adds no
                    ' load over the whole range.
                    If QuPlate <> 0# Then
                        Call PassPtoPYresponse(PY(i), QuPlate, NpointsInPY, 0.99, False, 0.0#)
                        PY(i).POS = Math.Sqrt((HP.MyPlates(i).X - zRef) ^ 2 + (HP.MyPlates(i).Z - xRef) ^ 2)
                        Call SetPYresponse_Plate(MyN, PY(i), HRES.MyPlates(i), QuPlate, HP.MyPlates(i).Ah, kShaft(i), HA, nstepsKFREE, True, False, 0.0#, HP) 'Only parts that take up most time [>80%]
                    Else
                        'A plate does not have geo capacity in tension, so set y[upper] to zero resulting in no plate curve
                        ReDim PY(i).P(1), PY(i).y(1)
                        PY(i).y(1) = PY(0).y(PY(0).y.GetUpperBound(0))
                    End If

                Next
            End If

            'Update P-y at SHAFTS------------------------------------------------------------------------------

            'Get basic Shaft inputs
            Dim SegL As Double
            Dim SegPerimeter As Double
            Dim SegPerimeterInterface As Double
            Dim Dref As Double = H.Dp
            If HP.ShaftIsGrouted = True Then
                Dref = HP.ShaftGroutDiameter
            End If
            SegPerimeter = Math.PI * Dref * DS1.ProjectInfo.ConvDX
            ' A non-zero SectionType replaces the circular perimeter with the user perimeter. For
            ' example, a diameter of 0.1 with ConvDX 1 gives 0.314.
            If H.SectionType <> 0 Then SegPerimeter = H.PerimeterUser * DS1.ProjectInfo.ConvDX
            Dim NpointsOUT As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)

            Dim PYshaftOUT() As MOD_HelicalPileResults.PYresponse
            '|o____O|  DET_METHOD+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            ReDim PYshaftOUT(NpointsOUT - 1)
            ' j starts at -1 and is raised before use, so entry j covers points i-1..i with i =
            ' NpointsOUT - j.
            Dim j As Integer = -1
            Dim TotalDepth As Double
            Dim TotalPerimForLength As Double
            Dim S_SHAFT_EXT As Double
            Dim PerformMaxAngleReduction As Boolean
            Dim SpointSVeff As Double
            Dim SpointKaxial() As Double
            ReDim SpointKaxial(NpointsOUT - 1)
            Dim TotalFS As Double = 0#
            Dim SegPerimInterface2 As Double
            Dim SegPerimeter1 As Double
            Dim SegPerimeter2 As Double

            'Set if Single Dref
            Dim SinglePerimDref As Boolean = False
            ' With grout over a limited length, an external pipe, external RC, or SDA fins, the
            ' perimeter changes along the shaft and is recomputed for each segment.
            If HP.ShaftIsGrouted = True And HP.ShaftGroutLimitLength = True Then SinglePerimDref = True
            If H.HasExternalPipe = True Then SinglePerimDref = True
            If H.HasExternalRC = True Then SinglePerimDref = True
            If HP.GeneralType = MODGlobal.HPgeneralType.HelicalPile Then
                If HP.MyFins IsNot Nothing Then
                    If HP.MyFins.Count > 0 Then
                        SinglePerimDref = True
                    End If
                End If
            End If


            For i = NpointsOUT To 1 Step -1
                'Integrate Soil Springs for Axial Point
                j = j + 1
                Dim TipF_check As Double = 0#

                TotalFS = 0.0#
                If SinglePerimDref = True Then
                    SegPerimeter1 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i - 1, H, DS1, HP, Nothing)
                    SegPerimeter2 = Return_ShaftGroutPerimeterAtPoint(HRES.StressPoints(MyN), i, H, DS1, HP, Nothing)
                    ' Each segment uses the mean of the perimeters at its two ends, so 0.30 and
                    ' 0.40 give 0.35.
                    SegPerimeter = 0.5 * (SegPerimeter1 + SegPerimeter2)
                End If
                TotalFS = IntegrateStressPointsShaftFriction(HRES.StressPoints(MyN), i - 1, i, SegPerimeter, TipF_check)
                TotalPerimForLength = TotalPerimForLength + TotalFS

                'Now get PY info     '  <---November 2023 Find Perimeter for Friction, not Py
                Call PassPtoPYresponse(PYshaftOUT(j), TotalFS, NpointsInPY, 0.99, False, 0.0#)
                'Get Average soil effecgive Stress for layer "i"
                SpointSVeff = MODsoils.SoilModel_ReturnE(HRES.StressPoints(MyN).SL(i), HRES.StressPoints(MyN).SVeff(i - 1), False) / 2.0# * (1.0# + HRES.StressPoints(MyN).SL(i).PoissonRatio)

                If TotalFS > 0.0# Then

                    If SinglePerimDref = True Then
                        ' Here SegPerimeter2 receives the value from
                        ' Return_ShaftGroutDiameterAtPoint. It is raised to D_FINS where that is
                        ' larger and then divided by ConvDX.
                        SegPerimeter2 = Return_ShaftGroutDiameterAtPoint(HRES.StressPoints(MyN), i, H, DS1, HP, OptIncludeExternalRC, Nothing)

                        SegPerimeter2 = Math.Max(SegPerimeter2, HRES.StressPoints(MyN).D_FINS(i))

                        Dim SegDiameter2 As Double = SegPerimeter2 / DS1.ProjectInfo.ConvDX
                        Call SetPYresponse_ShaftFriction(PYshaftOUT(j), SpointSVeff, SegPerimeter, SegDiameter2, nstepsKFREE, TotalFS, TipF_check, DS1.ProjectInfo, HP.MyPlates(0).D, ShaftGraularSlope, ShaftCohesiveSlope, HRES.StressPoints(MyN).SL(i).Model, HRES.StressPoints(MyN).SL(i).UseStrainSoftening, HRES.StressPoints(MyN).SL(i), SegDiameter2, HA, HP)
                    Else
                        Call SetPYresponse_ShaftFriction(PYshaftOUT(j), SpointSVeff, SegPerimeter, Dref, nstepsKFREE, TotalFS, TipF_check, DS1.ProjectInfo, HP.MyPlates(0).D, ShaftGraularSlope, ShaftCohesiveSlope, HRES.StressPoints(MyN).SL(i).Model, HRES.StressPoints(MyN).SL(i).UseStrainSoftening, HRES.StressPoints(MyN).SL(i), Dref, HA, HP)
                    End If

                End If

                ' The segment position is taken at its upper point, i-1, and this position is what
                ' the plate matching compares against.
                PYshaftOUT(j).POS = Math.Sqrt((HRES.StressPoints(MyN).X(i - 1) - zRef) ^ 2 + (HRES.StressPoints(MyN).Z(i - 1) - xRef) ^ 2)

                ' Only segments with a positive TipF_check get an axial stiffness. S_SHAFT_EXT is
                ' the distance from the pile head coordinates to the segment's upper point.
                If TipF_check > 0# Then
                    S_SHAFT_EXT = Math.Sqrt((HP.X - HRES.StressPoints(MyN).X(i - 1)) ^ 2 + (HP.Z - HRES.StressPoints(MyN).Z(i - 1)) ^ 2)
                    SpointKaxial(j) = Kaxial_Shaft(MyN, H, TipF_check, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, S_SHAFT_EXT, HP, HRES)
                End If
            Next i
            'Add for FREE LENGTH-----------------------------------------------------------------------------------
            Dim KFREEaxial As Double = Kaxial_Shaft(MyN, H, HP.Lfree, HA, DS1.ProjectInfo, HA.Settlement_IncludeCorrosion, True, HP.Lfree - 1.0, HP, HRES)

            '#########################################
            ' (4) Iterate Settlements-------------------------------------------------------
            Dim yInput() As Double
            ' Only every 10th shaft curve, starting at entry 0, supplies trial displacements.
            Dim StepsPYshaft As Integer = 10
            Call SetYinputForPYresponse(PY, PYshaftOUT, StepsPYshaft, yInput)
            ' Called with the defaults, so the check above the plates is not run.
            Call IterateSettlementsDetailedMethod(HRES.PYresponse(MyN), PY, PYshaftOUT, SpointKaxial, KFREEaxial, yInput)


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        Private Sub SetYinputForPYresponse(ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef StepPYshaft As Integer, ByRef yInput() As Double)
            Dim NyIn As Integer

            NyIn = PYplates(0).y.GetUpperBound(0)
            ReDim yInput(NyIn)
            ' This assignment makes yInput share the array of PYplates(0).y, so the ReDim above
            ' has no effect. The array only becomes separate once a ReDim Preserve below runs, and
            ' none runs when there is one plate and PYshaft is Nothing.
            yInput = PYplates(0).y

            Dim NpointsInPY As Integer
            Dim yAdd As Double
            Dim j As Integer
            Dim i As Integer
            Dim istart As Integer
            Dim iEnd As Integer

            Dim Nback As Integer
            Dim NyINp As Integer
            'Add plate up cycles
            Dim NmaxbackIN As Integer
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            'Fill Plate Depths into yinput
            Dim NmaxBcheck As Integer
            ' For each extra plate, the last up to five displacements are appended. A curve with
            ' upper bound 10 gives indices 6..10, and a two-point curve gives indices 0..1.
            NmaxbackIN = 4
            If NplatesTOT > 0 Then
                For i = 1 To NplatesTOT
                    NmaxbackIN = 4
                    NmaxBcheck = PYplates(i).y.GetUpperBound(0)
                    NmaxbackIN = Math.Min(NmaxbackIN, NmaxBcheck)

                    NyIn = yInput.GetUpperBound(0)
                    NyINp = NyIn + NmaxbackIN + 1
                    ReDim Preserve yInput(NyINp)
                    j = 0
                    For ip = NmaxBcheck - NmaxbackIN To NmaxBcheck
                        j = j + 1
                        yInput(NyIn + j) = PYplates(i).y(ip)
                    Next
                Next
            End If

            'Plates are set ----------------------------
            'Now cycle over independent strains on the shaft
            'Fill yInput Shaft Values
            If PYshaft IsNot Nothing Then
                For i = 0 To PYshaft.GetUpperBound(0) Step StepPYshaft
                    Nback = 4
                    NmaxBcheck = PYshaft(i).y.GetUpperBound(0)
                    Nback = Math.Min(Nback, NmaxBcheck)

                    NyIn = yInput.GetUpperBound(0)
                    NyINp = NyIn + Nback + 1
                    ReDim Preserve yInput(NyINp)
                    j = 0
                    For ip = NmaxBcheck - Nback To NmaxBcheck
                        j = j + 1
                        yInput(NyIn + j) = PYshaft(i).y(ip)
                    Next
                Next
            End If

            '___sort the Yinput numbers
            Call Array_Sort(yInput, False)
            Call Array_removeDuplicates(yInput)

            'Remove Bad Top Values Values
            NmaxbackIN = yInput.GetUpperBound(0)
            ' Trimming walks down from the last entry while values are negative, so it relies on
            ' negatives sitting at the end after sorting.
            i = NmaxbackIN
            Do While yInput(i) < 0.0#
                i = i - 1
                ' When every entry from index 1 up is negative, the sub returns with the array
                ' untrimmed.
                If i = 0 Then
                    Exit Sub
                End If
            Loop
            If i <> NmaxbackIN Then
                ReDim Preserve yInput(i)
            End If

        End Sub

        ''' <param name="kShaft">#1=for every shaft y input , #2 for every 4th shaft y input</param>
        Public Sub IterateSettlementsDetailedMethod_TOP_DOWN(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft() As Double, ByRef kfree As Double, ByRef yInput() As Double)

            ' This runs the same walk as IterateSettlementsDetailedMethod without the check above
            ' the plates, so keep the two loops in step.
            Dim NyIn As Integer = yInput.GetUpperBound(0)
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            Call ResizePYresponse(PY, NyIn)
            Dim NpointsInPY As Integer = PYshaft.GetUpperBound(0)
            PY.y(0) = 0.0#
            PY.P(0) = 0.0#
            Dim ip As Integer
            Dim i As Integer
            Dim j As Integer
            Dim i2 As Integer
            Dim Yinp As Double
            Dim Pval As Double
            Dim PvalShaft As Double
            Dim YvalShaft As Double
            Dim Pfree As Double
            Dim i1 As Integer
            For ip = 1 To NyIn
                'Set inputs---------
                j = 0
                i2 = 0
                i = 0
                Yinp = yInput(ip)
                Pval = ReturnPatY(PYplates(i), Yinp)
                'add in PY curves for plates------------
                If NplatesTOT > 0 Then
                    For i = 1 To NplatesTOT
IncreaseP_Shaft:
                        If PYshaft(j).POS <= PYplates(i).POS Then
                            If Math.Round(PYplates(i).POS, 3) = Math.Round(PYshaft(j).POS, 3) Then
                                GoTo IterateShaft
                            End If
                            'Find j, so it is on every shaft segment starting from top segment
                            j = j + 1
                            If j <> PYshaft.GetUpperBound(0) Then
                                GoTo IncreaseP_Shaft '(not at a plate yet)
                            End If
                        End If
IterateShaft:
                        PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, j, YvalShaft)

                        Pval = PvalShaft
                        Yinp = YvalShaft

                        i2 = j + 1
                        PvalShaft = ReturnPatY(PYplates(i), Yinp)
                        Pval = Pval + PvalShaft
                    Next
                End If

                'Add shaft values between the last PYPLATE
                If i2 < PYshaft.GetUpperBound(0) Then         'This should pick up the last shaft values after the plate.....
                    'these wont work if above instructions did not get covered
                    i1 = PYshaft.GetUpperBound(0)    'i2 on previos one should have taken care of where it left off
                    'now skip to PY

                    'Either for not plates, or the last shaft spring not being a plate
                    PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, i1, YvalShaft)
                    Pval = PvalShaft
                    Yinp = YvalShaft
                End If

                'Finally Add KFREE Params
                If kfree > 0.0# Then
                    Pfree = DX_Spring(Pval, kfree)
                    Yinp = Yinp + Pfree
                End If
                PY.y(ip) = Yinp
                PY.P(ip) = Pval
            Next
        End Sub


        ''' <param name="kShaft">#1=for every shaft y input , #2 for every 4th shaft y input</param>
        Public Sub IterateSettlementsDetailedMethod(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft() As Double, ByRef kfree As Double, ByRef yInput() As Double, Optional PerformCheckAbovePlates As Boolean = False, Optional nDivsAbove As Integer = 25)

            Dim NyIn As Integer = yInput.GetUpperBound(0)
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            Call ResizePYresponse(PY, NyIn)
            Dim NpointsInPY As Integer = PYshaft.GetUpperBound(0)
            PY.y(0) = 0.0#
            PY.P(0) = 0.0#
            Dim ip As Integer
            Dim i As Integer
            Dim j As Integer
            Dim i2 As Integer
            Dim Yinp As Double
            Dim Pval As Double
            Dim PvalShaft As Double
            Dim YvalShaft As Double
            Dim Pfree As Double
            Dim i1 As Integer
            ' Each trial displacement is taken at plate 0 and carried upward. Index 0 is skipped
            ' because point 0 of the result is fixed at the origin.
            For ip = 1 To NyIn
                'Set inputs---------
                j = 0
                i2 = 0
                i = 0
                Yinp = yInput(ip)
                Pval = ReturnPatY(PYplates(i), Yinp)
                'add in PY curves for plates------------
                If NplatesTOT > 0 Then
                    For i = 1 To NplatesTOT
IncreaseP_Shaft:
                        ' j never moves back, so the plates after plate 0 must appear in the same
                        ' POS order as the shaft entries. The search stops on a match to 3
                        ' decimals, which absorbs small floating differences in POS. It also stops
                        ' on the first entry past the plate, or at the last index.
                        If PYshaft(j).POS <= PYplates(i).POS Then
                            If Math.Round(PYplates(i).POS, 3) = Math.Round(PYshaft(j).POS, 3) Then
                                GoTo IterateShaft
                            End If
                            'Find j, so it is on every shaft segment starting from top segment
                            j = j + 1
                            If j <> PYshaft.GetUpperBound(0) Then
                                GoTo IncreaseP_Shaft '(not at a plate yet)
                            End If
                        End If
IterateShaft:
                        PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, j, YvalShaft)

                        Pval = PvalShaft
                        Yinp = YvalShaft

                        ' Starting the next walk one entry past j keeps the segment at this plate
                        ' from being counted twice.
                        i2 = j + 1
                        ' The plate load is read at the displacement reached at its position and
                        ' added to the shaft load beneath it.
                        PvalShaft = ReturnPatY(PYplates(i), Yinp)
                        Pval = Pval + PvalShaft
                    Next
                End If

                'Add shaft values between the last PYPLATE
                If i2 < PYshaft.GetUpperBound(0) Then         'This should pick up the last shaft values after the plate.....
                    'these wont work if above instructions did not get covered
                    i1 = PYshaft.GetUpperBound(0)    'i2 on previos one should have taken care of where it left off
                    'now skip to PY

                    'Either for not plates, or the last shaft spring not being a plate
                    PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, i1, YvalShaft)
                    Pval = PvalShaft
                    Yinp = YvalShaft
                End If

                'Finally Add KFREE Params
                If kfree > 0.0# Then
                    Pfree = DX_Spring(Pval, kfree)
                    Yinp = Yinp + Pfree
                End If
                PY.y(ip) = Yinp
                PY.P(ip) = Pval
            Next

            ' This block runs only on request. Strings of shaft segments above the last plate,
            ' each starting from zero load at yInput(1), are prepended to the curve when they lie
            ' below its first point.
            If PerformCheckAbovePlates = True Then
                'DON'T USE DX_FREE FROM EACH OF THESE

                Dim TopAttipPoint As Integer = 0 'Index to when below tip and just above tip
                For j = 0 To NpointsInPY
                    If PYshaft(j).POS > PYplates(NplatesTOT).POS Then
                        TopAttipPoint = j 'end of string generation
                        Exit For
                    End If
                Next
                ' The block needs more than three strings' worth of entries past the last plate,
                ' which is 75 with the default of 25.
                If NpointsInPY - TopAttipPoint > nDivsAbove * 3 Then
                    Dim TOTALstrings As Integer = NpointsInPY - TopAttipPoint
                    ' CInt rounds to the nearest integer, with halves going to even. For example,
                    ' 212 entries over 25 strings gives 8.48, so each string covers 8 entries.
                    ' String i then starts at NpointsInPY - i*8.
                    TOTALstrings = CInt(TOTALstrings / nDivsAbove)
                    Dim PYabove As MOD_HelicalPileResults.PYresponse
                    ReDim PYabove.P(nDivsAbove), PYabove.y(nDivsAbove)
                    Dim i2AbovePlate As Integer
                    Dim i1AbovePlate As Integer
                    Dim Ystep As Double
                    For i = 1 To nDivsAbove
                        Ystep = 0.0#
                        i2AbovePlate = NpointsInPY - (i - 1) * TOTALstrings
                        i1AbovePlate = i2AbovePlate - TOTALstrings
                        If i1AbovePlate < TopAttipPoint Then
                            ReDim Preserve PYabove.P(i - 1), PYabove.y(i - 1)
                            Exit For
                        End If
                        Pval = 0.0#
                        Yinp = yInput(1)
                        PYabove.P(i) = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i1AbovePlate, NpointsInPY, Ystep)
                        PYabove.y(i) = Ystep
                    Next
                    'Check if one of the strings is going to the plate or is right at the plates_____________
                    Dim i1AbovePos As Integer = -1
                    For i = PYabove.P.GetUpperBound(0) To 1 Step -1
                        ' Keeps the longest string whose load and displacement are both below the
                        ' first computed point, so the joined curve stays increasing at its start.
                        If PYabove.P(i) < PY.P(1) And PYabove.y(i) < PY.y(1) Then
                            i1AbovePos = i
                            Exit For
                        End If
                    Next
                    If i1AbovePos >= 1 Then
                        'Must execute through green box____________________________________________________
                        ReDim Preserve PYabove.y(i1AbovePos), PYabove.P(i1AbovePos)
                        For i = 1 To PY.P.GetUpperBound(0)
                            i1AbovePos = i1AbovePos + 1
                            ReDim Preserve PYabove.y(i1AbovePos), PYabove.P(i1AbovePos)
                            PYabove.y(i1AbovePos) = PY.y(i)
                            PYabove.P(i1AbovePos) = PY.P(i)
                        Next
                        Call Array_Copy(PYabove.P, PY.P, -1.0#)
                        Call Array_Copy(PYabove.y, PY.y, -1.0#)   '######push the values into the PY in the orders given
                    End If
                End If

            End If

        End Sub

        ''' <param name="kShaft">#1=for every shaft y input , #2 for every 4th shaft y input</param>
        Public Sub IterateSettlementsDetailedMethod_TENSION(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft() As Double, ByRef kfree As Double, ByRef yInput() As Double)

            ' This runs the same walk as IterateSettlementsDetailedMethod without the check above
            ' the plates, so keep the two loops in step.
            Dim NyIn As Integer = yInput.GetUpperBound(0)
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            Call ResizePYresponse(PY, NyIn)
            Dim NpointsInPY As Integer = PYshaft.GetUpperBound(0)
            PY.y(0) = 0.0#
            PY.P(0) = 0.0#
            Dim ip As Integer
            Dim i As Integer
            Dim j As Integer
            Dim i2 As Integer
            Dim Yinp As Double
            Dim Pval As Double
            Dim PvalShaft As Double
            Dim YvalShaft As Double
            Dim Pfree As Double
            Dim i1 As Integer
            For ip = 1 To NyIn
                'Set inputs---------
                j = 0
                i2 = 0
                i = 0
                Yinp = yInput(ip)
                Pval = ReturnPatY(PYplates(i), Yinp)
                'add in PY curves for plates------------
                If NplatesTOT > 0 Then
                    For i = 1 To NplatesTOT
IncreaseP_Shaft:
                        If PYshaft(j).POS <= PYplates(i).POS Then
                            If Math.Round(PYplates(i).POS, 3) = Math.Round(PYshaft(j).POS, 3) Then
                                GoTo IterateShaft
                            End If
                            'Find j, so it is on every shaft segment starting from top segment
                            j = j + 1
                            If j <> PYshaft.GetUpperBound(0) Then
                                GoTo IncreaseP_Shaft '(not at a plate yet)
                            End If
                        End If
IterateShaft:
                        PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, j, YvalShaft)

                        Pval = PvalShaft
                        Yinp = YvalShaft

                        i2 = j + 1
                        PvalShaft = ReturnPatY(PYplates(i), Yinp)
                        Pval = Pval + PvalShaft
                    Next
                End If

                'Add shaft values between the last PYPLATE
                If i2 < PYshaft.GetUpperBound(0) Then         'This should pick up the last shaft values after the plate.....
                    'these wont work if above instructions did not get covered
                    i1 = PYshaft.GetUpperBound(0)    'i2 on previos one should have taken care of where it left off
                    'now skip to PY

                    'Either for not plates, or the last shaft spring not being a plate
                    PvalShaft = IterateShaftSprings_P(Pval, Yinp, PYshaft, kShaft, i2, i1, YvalShaft)
                    Pval = PvalShaft
                    Yinp = YvalShaft
                End If

                'Finally Add KFREE Params
                If kfree > 0.0# Then
                    Pfree = DX_Spring(Pval, kfree)
                    Yinp = Yinp + Pfree
                End If
                PY.y(ip) = Yinp
                PY.P(ip) = Pval
            Next
        End Sub


        ''' <summary>
        ''' Only plate 0's curve is read, and the shaft is walked once from entry 0. The result
        ''' takes its displacement from Yval and its load from Pval after the call.
        ''' </summary>
        Public Sub IterateSettlementsPlateBaseNoShaft_NLstrSECTION(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft As List(Of MOD_HelicalPileResults.PYresponse), ByRef kfree As Double, ByRef yInput() As Double, Optional PerformCheckAbovePlates As Boolean = False, Optional nDivsAbove As Integer = 25)
            Dim NyIn As Integer = yInput.GetUpperBound(0)
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            Call ResizePYresponse(PY, NyIn)
            Dim NpointsInPY As Integer = PYshaft.GetUpperBound(0)
            PY.y(0) = 0.0#
            PY.P(0) = 0.0#
            Dim NpointsAxialShaft As Integer = PYshaft.GetUpperBound(0)

            Dim ip As Integer
            Dim i As Integer
            Dim Yinp As Double
            Dim Pval As Double
            Dim PvalShaft As Double
            Dim Yval As Double
            Dim j As Integer
            Dim i2 As Integer
            Dim i1 As Integer
            For ip = 1 To NyIn
                j = 0
                'Set inputs---------
                i2 = 0
                i = 0
                Yinp = yInput(ip)
                Pval = ReturnPatY(PYplates(i), Yinp)
                Call IterateShaftSprings_P_NLshaft(Pval, Yinp, PYshaft, kShaft, j, i2, Yval, True)

                PY.y(ip) = Yval
                PY.P(ip) = Pval
            Next
        End Sub

        ''' <summary>
        ''' IgnoreSoilSprings is passed unchanged to every shaft walk, including the strings above
        ''' the plates.
        ''' </summary>
        Public Sub IterateSettlementsDetailedMethod_NLstrSECTION(ByVal IgnoreSoilSprings As Boolean, ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef PYplates() As MOD_HelicalPileResults.PYresponse, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft As List(Of MOD_HelicalPileResults.PYresponse), ByRef kfree As Double, ByRef yInput() As Double, Optional PerformCheckAbovePlates As Boolean = False, Optional nDivsAbove As Integer = 25)

            Dim NyIn As Integer = yInput.GetUpperBound(0)
            Dim NplatesTOT As Integer = PYplates.GetUpperBound(0)
            Call ResizePYresponse(PY, NyIn)
            Dim NpointsInPY As Integer = PYshaft.GetUpperBound(0)
            PY.y(0) = 0.0#
            PY.P(0) = 0.0#
            Dim ip As Integer
            Dim i As Integer
            Dim j As Integer
            Dim i2 As Integer
            Dim Yinp As Double
            Dim Pval As Double
            Dim PvalShaft As Double
            Dim YvalShaft As Double
            Dim Pfree As Double
            Dim i1 As Integer
            For ip = 1 To NyIn
                'Set inputs---------
                j = 0
                i2 = 0
                i = 0
                Yinp = yInput(ip)
                Pval = ReturnPatY(PYplates(i), Yinp)
                'add in PY curves for plates------------
                If NplatesTOT > 0 Then
                    For i = 1 To NplatesTOT
IncreaseP_Shaft:
                        If PYshaft(j).POS <= PYplates(i).POS Then
                            If Math.Round(PYplates(i).POS, 3) = Math.Round(PYshaft(j).POS, 3) Then
                                GoTo IterateShaft
                            End If
                            'Find j, so it is on every shaft segment starting from top segment
                            j = j + 1
                            If j <> PYshaft.GetUpperBound(0) Then
                                GoTo IncreaseP_Shaft '(not at a plate yet)
                            End If
                        End If
IterateShaft:
                        PvalShaft = IterateShaftSprings_P_NLshaft(Pval, Yinp, PYshaft, kShaft, i2, j, YvalShaft, IgnoreSoilSprings)

                        Pval = PvalShaft
                        Yinp = YvalShaft

                        i2 = j + 1
                        PvalShaft = ReturnPatY(PYplates(i), Yinp)
                        Pval = Pval + PvalShaft
                    Next
                End If

                'Add shaft values between the last PYPLATE
                If i2 < PYshaft.GetUpperBound(0) Then         'This should pick up the last shaft values after the plate.....
                    'these wont work if above instructions did not get covered
                    i1 = PYshaft.GetUpperBound(0)    'i2 on previos one should have taken care of where it left off
                    'now skip to PY

                    'Either for not plates, or the last shaft spring not being a plate
                    PvalShaft = IterateShaftSprings_P_NLshaft(Pval, Yinp, PYshaft, kShaft, i2, i1, YvalShaft, IgnoreSoilSprings)
                    Pval = PvalShaft
                    Yinp = YvalShaft
                End If

                'Finally Add KFREE Params
                If kfree > 0.0# Then
                    Pfree = DX_Spring(Pval, kfree)
                    Yinp = Yinp + Pfree
                End If
                PY.y(ip) = Yinp
                PY.P(ip) = Pval
            Next

            If PerformCheckAbovePlates = True Then
                'DON'T USE DX_FREE FROM EACH OF THESE

                Dim TopAttipPoint As Integer = 0 'Index to when below tip and just above tip
                For j = 0 To NpointsInPY
                    If PYshaft(j).POS > PYplates(NplatesTOT).POS Then
                        TopAttipPoint = j 'end of string generation
                        Exit For
                    End If
                Next
                If NpointsInPY - TopAttipPoint > nDivsAbove * 3 Then
                    Dim TOTALstrings As Integer = NpointsInPY - TopAttipPoint
                    TOTALstrings = CInt(TOTALstrings / nDivsAbove)
                    Dim PYabove As MOD_HelicalPileResults.PYresponse
                    ReDim PYabove.P(nDivsAbove), PYabove.y(nDivsAbove)
                    Dim i2AbovePlate As Integer
                    Dim i1AbovePlate As Integer
                    Dim Ystep As Double
                    For i = 1 To nDivsAbove
                        Ystep = 0.0#
                        i2AbovePlate = NpointsInPY - (i - 1) * TOTALstrings
                        i1AbovePlate = i2AbovePlate - TOTALstrings
                        If i1AbovePlate < TopAttipPoint Then
                            ReDim Preserve PYabove.P(i - 1), PYabove.y(i - 1)
                            Exit For
                        End If
                        Pval = 0.0#
                        Yinp = yInput(1)
                        PYabove.P(i) = IterateShaftSprings_P_NLshaft(Pval, Yinp, PYshaft, kShaft, i1AbovePlate, NpointsInPY, Ystep, IgnoreSoilSprings)
                        PYabove.y(i) = Ystep
                    Next
                    'Check if one of the strings is going to the plate or is right at the plates_____________
                    Dim i1AbovePos As Integer = -1
                    For i = PYabove.P.GetUpperBound(0) To 1 Step -1
                        If PYabove.P(i) < PY.P(1) And PYabove.y(i) < PY.y(1) Then
                            i1AbovePos = i
                            Exit For
                        End If
                    Next
                    If i1AbovePos >= 1 Then
                        'Must execute through green box____________________________________________________
                        ReDim Preserve PYabove.y(i1AbovePos), PYabove.P(i1AbovePos)
                        For i = 1 To PY.P.GetUpperBound(0)
                            i1AbovePos = i1AbovePos + 1
                            ReDim Preserve PYabove.y(i1AbovePos), PYabove.P(i1AbovePos)
                            PYabove.y(i1AbovePos) = PY.y(i)
                            PYabove.P(i1AbovePos) = PY.P(i)
                        Next
                        Call Array_Copy(PYabove.P, PY.P, -1.0#)
                        Call Array_Copy(PYabove.y, PY.y, -1.0#)   '######push the values into the PY in the orders given
                    End If
                End If
            End If

        End Sub


        ''' <param name="Pbot">Sum of P of above</param>
        ''' <param name="yBot">Total Strain at Bottom</param>
        ''' <param name="PYshaft">p-y Curves</param>
        ''' <param name="kShaft"> Array of Local Spring Vals, where [j]=y Param Above the spring reletive to PY</param>
        ''' <param name="i1">Top Limit Position to start at</param>
        ''' <param name="i2">Last Streing Index to iterate for</param>
        ''' <param name="yTop">y Top Value from bottom yBot up to surface</param>
        Public Function IterateShaftSprings_P(ByRef Pbot As Double, ByRef yBot As Double, ByRef PYshaft() As MOD_HelicalPileResults.PYresponse, ByRef kShaft() As Double, ByRef i1 As Integer, ByRef i2 As Integer, ByRef yTop As Double) As Double
            ' Walks shaft entries i1..i2 upward from a known bottom load and displacement and
            ' returns the load at the top. yTop receives the displacement there. kShaft and
            ' PYshaft must both hold at least i2+1 entries.
            Dim PvalTOP As Double = Pbot
            Dim PvalSig As Double
            Dim yInc As Double
            Dim yTopSum As Double = yBot
            Dim i As Integer
            Dim Kspring() As Double
            ReDim Kspring(i2)
            Dim SpringINDIVL As Double
            For i = i1 To i2
                'May want to pass PVaS to here and use delta y...
                If kShaft(i) > 0.0# Then
                    ' Order matters here. The load carried so far first compresses this segment,
                    ' and the friction is then read at the raised displacement. Swapping the two
                    ' steps would read each segment's friction at the displacement below it.
                    SpringINDIVL = DX_Spring(PvalTOP, kShaft(i))   ' pass back the yInc from the Get_PSIG_from_KSIG_Value
                    Kspring(i) = SpringINDIVL
                    yTopSum = yTopSum + SpringINDIVL
                End If
                ' A curve whose first point is not positive adds no friction. This covers segments
                ' with zero integrated friction, which skip SetPYresponse_ShaftFriction.
                If PYshaft(i).y(1) > 0.0# Then
                    PvalSig = ReturnPatY(PYshaft(i), yTopSum)
                    PvalTOP = PvalTOP + PvalSig
                End If
            Next
            yTop = yTopSum
            Return PvalTOP
        End Function


    End Class

End Module
