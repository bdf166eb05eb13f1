Imports ALGLIB.AlGlib
Imports DeepEx.Utilities._3DBoreholes.Curves
Imports DeepEx.Utilities.BorisovMethod
Imports DeepEx.Utilities.DisturbanceEffectExtensions
Imports DeepEx.Utilities.LoadExtensions
Imports DeepEx.Utilities.P_Y_ModelExtensions

Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Computes the section's axial stiffness EA and returns it divided by E times
        ''' projectInfo.Scale. For example, EA = 4000 with E = 200 and Scale = 2 returns 10. The
        ''' section object is created only to be replaced by the one that SectionResults returns.
        ''' </summary>
        Public Shared Function Kaxial_NH(ByRef SectionResults As Object, ByRef RF As CountryLookup.ProjectModel, ByRef E As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                         ByRef NumberOfReinforcementLayers As Integer,
                                         Optional ByVal ConsiderFcForConcrete As Boolean = False, Optional ByVal Fc As Single = 1) As Double

            Dim S As New SectionModule.ConcreteSection(0)
            ' When ConsiderFcForConcrete is set, GetEA is called with True and Fc; otherwise it is
            ' called with no arguments. SectionResults is typed Object, so the member is bound at
            ' run time. An object without a matching GetEA raises MissingMemberException on this
            ' call rather than failing at compile time.
            If ConsiderFcForConcrete Then
                S = SectionResults.GetEA(True, Fc)
            Else
                S = SectionResults.GetEA()
            End If


            'ADD PROTECTION
            If S.RebarMatIndex > CountryLookup.Project3D.RebarSteel.GetUpperBound(0) Then S.RebarMatIndex = CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
            ' Each material index is lowered to the last valid index of its lookup table in
            ' CountryLookup.Project3D, as the rebar line above also does. This keeps S.GetEA below
            ' from reading past the end of the Concrete, RebarSteel or StructuralMaterials arrays.
            ' Only indices above the upper bound change: a ConcMatIndex of 12 against a Concrete
            ' table with upper bound 9 becomes 9.
            If S.ConcMatIndex > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then S.ConcMatIndex = CountryLookup.Project3D.Concrete.GetUpperBound(0)
            If S.TimberMatIndex > CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0) Then S.TimberMatIndex = CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0)
            ' The project info, the reinforcement layer count and RF are passed through unchanged
            ' to the clamped section's own GetEA.
            Dim EA = S.GetEA(projectInfo, NumberOfReinforcementLayers, RF)
            ' Double division does not throw. If E or projectInfo.Scale is zero, the result is
            ' Infinity, or NaN when EA is also zero, and that value goes back to the caller.
            Return EA / (E * projectInfo.Scale)
        End Function

        ''' <summary>
        ''' Performs the same section fetch and index clamping as Kaxial_NH but returns EA itself,
        ''' without dividing by E and the project scale.
        ''' </summary>
        Public Shared Function Get_EA(ByRef SectionResults As Object, ByRef RF As CountryLookup.ProjectModel, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef NumberOfReinforcementLayers As Integer, Optional ByVal ConsiderFcForConcrete As Boolean = False, Optional ByVal Fc As Single = 1, Optional ByVal S As SectionModule.ConcreteSection = Nothing) As Double

            Dim _S As New SectionModule.ConcreteSection(0)
            If ConsiderFcForConcrete Then
                _S = SectionResults.GetEA(True, Fc)
            Else
                _S = SectionResults.GetEA()
            End If


            'ADD PROTECTION
            If _S.RebarMatIndex > CountryLookup.Project3D.RebarSteel.GetUpperBound(0) Then _S.RebarMatIndex = CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
            If _S.ConcMatIndex > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then _S.ConcMatIndex = CountryLookup.Project3D.Concrete.GetUpperBound(0)
            If _S.TimberMatIndex > CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0) Then _S.TimberMatIndex = CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0)
            Dim EA As Double = _S.GetEA(projectInfo, NumberOfReinforcementLayers, RF)

            S = New SectionModule.ConcreteSection(0) : _S.Copy(S)

            ' The value carries no division by E or Scale, unlike the result of Kaxial_NH.
            Return EA
        End Function


        ''' <summary>
        ''' Builds the load-displacement curve of stage i from three parts: one spring curve per
        ''' plate in Fed, one friction curve per stress-point segment in FricD, and an axial
        ''' stiffness per segment in STR_Dens. IterateSettlementsDetailedMethod combines them into
        ''' R.PYresponse(i). PassLoad_Vs_Disp_Vs_Length selects the tension capacities. At the end
        ''' it also truncates the curve at Settings.Settlement_Ymax and rescales its displacements.
        ''' </summary>
        Public Sub PerformSettlementAnalysis_PlateMode(ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef opt As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef LatDisp As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef pile As MOD_Helical.Helical_Anchor, ByRef PassLoad_Vs_Disp_Vs_Length As Boolean, ByRef pier As MOD_Helical.Helical_Pile, ByRef Settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef R As MOD_HelicalPileResults.HelicalPileResults, UseFriction As Boolean)

            ' The shaft start point lies Lfree + Lfix back from (pier.X, pier.Z) along the pier's
            ' inclination, with Angle converted from degrees to radians. Every POS value below is
            ' the straight X-Z distance from this point. Example: Angle 90 with Lfree + Lfix = 12
            ' puts the start 12 below pier.Z, at the same X apart from the floating-point residue
            ' of Cos(90°).
            Dim Zpoint_Shaft = pier.Z - (pier.Lfree + pier.Lfix) * System.Math.Sin(pier.Angle * Math.PI / 180)
            Dim Xpoint_Shaft = pier.X - (pier.Lfree + pier.Lfix) * System.Math.Cos(pier.Angle * Math.PI / 180)

            ' nStep is the load-step count for every PassPtoPYresponse ladder built here. The same
            ' BinaryResources index also sets the stride at which shaft curves contribute
            ' displacement points in SetYinputForPYresponse.
            Dim nStep As Integer = BinaryResources.GetInt(21)

            ' k is the upper bound of R.MyPlates, so Fed and INITIAL_q_ur hold one entry per
            ' plate. Index 0 is also the slot that takes in the tip plate's capacity and
            ' displacement.
            Dim k = R.MyPlates.GetUpperBound(0)

            ' In compression, the first spring carries plate 0 plus the separate tip plate for
            ' this stage. Its reference displacement adds the tip plate's Ah to plate 0's peu. The
            ' tension branch below replaces both with plate 0's values alone.
            Dim Tip_U_Spring As Double = R.MyPlates(0).CAPGEOULT(i) + R.MyTipPlate.CAPGEOULT(i)
            Dim Tip_Disp As Double = R.MyTipPlate.Ah + pier.MyPlates(0).peu
            ' posUP and GmaxFACTOR are handed unchanged to SetPYresponse_ShaftFriction for every
            ' shaft segment.
            Dim posUP As Double = Settings.Settlement_Shaft_EXP
            Dim GmaxFACTOR As Double = Settings.Settlement_Shaft_RM

            Dim kS As Integer = BinaryResources.GetInt(2)
            ' Every plate starts from the same BinaryResources default value. The disturbance
            ' handler below replaces these with per-plate values.
            Dim INITIAL_q_ur(k) As Double
            For ii = 0 To k
                INITIAL_q_ur(ii) = BinaryResources.GetDouble(9)
            Next

            ' The handler is queried only when it exists and disturbance effects are switched on.
            ' Its list is indexed by plate, and the tension list is used when
            ' PassLoad_Vs_Disp_Vs_Length is set.
            If CodeTables.PileHandler IsNot Nothing AndAlso Settings.ConsiderDisturbanceEffects Then
                For ii = 0 To k
                    If PassLoad_Vs_Disp_Vs_Length Then
                        INITIAL_q_ur(ii) = CDbl(CodeTables.PileHandler.Return_Installation_Distrurbance_EL_Tension(ii))
                    Else
                        INITIAL_q_ur(ii) = CDbl(CodeTables.PileHandler.Return_Installation_Distrurbance_EL(ii))
                    End If
                Next
            End If


            Dim Fed(k) As MOD_HelicalPileResults.PYresponse

            'Get initial tip spring
            Dim Checkvalue As Double
            Dim VoLow As Boolean
            ' In tension, only plate 0's tension capacity and its peu are used, VoLow stays False
            ' and Checkvalue stays 0, so nothing is inserted into the tip ladder. In compression,
            ' VoLow is True and Checkvalue is the tip layer's OCR minus a BinaryResources value,
            ' times V_SVE and the tip displacement. Math.Max floors the OCR difference at zero, so
            ' an OCR not above that value gives a Checkvalue of 0.
            If PassLoad_Vs_Disp_Vs_Length Then
                Tip_U_Spring = R.MyPlates(0).CAPGEOULT_TENS(i)
                Tip_Disp = pier.MyPlates(0).peu
            Else
                VoLow = True
                Checkvalue = System.Math.Max(R.MyTipPlate.MySL(i).OCR - BinaryResources.GetDouble(9), 0) * R.MyTipPlate.V_SVE(i) * Tip_Disp
            End If
            ' PassPtoPYresponse sets the tip ladder's load values and only sizes its displacement
            ' array. Fed(0).y is read below only after the SetPYresponse_Plate call.
            PassPtoPYresponse(Fed(0), Tip_U_Spring, nStep, BinaryResources.GetDouble(478), VoLow, Checkvalue, BinaryResources.GetDouble(9))


            'Set tip parameters and limit kl value  of springs, etc:
            SetPYresponse_Plate(i, Fed(0), R.MyPlates(0), Tip_U_Spring, Tip_Disp, INITIAL_q_ur(0), Settings, kS, True, VoLow, Checkvalue, pier)


            ' The tip spring's POS is the X-Z distance from the shaft start point to plate 0.
            ' IterateSettlementsDetailedMethod compares POS values to decide which shaft springs
            ' lie between consecutive plates.
            Fed(0).POS = Math.Sqrt(((pier.MyPlates(0).X - Xpoint_Shaft) ^ 2) + ((pier.MyPlates(0).Z - Zpoint_Shaft) ^ 2))


            If k > 0 Then
                For ii = 1 To k


                    If PassLoad_Vs_Disp_Vs_Length Then
                        Tip_U_Spring = R.MyPlates(ii).CAPGEOULT_TENS(i)
                    Else
                        Tip_U_Spring = R.MyPlates(ii).CAPGEOULT(i)
                    End If

                    ' A plate with zero capacity gets a two-point curve whose loads are both zero.
                    ' Its last displacement equals the tip curve's largest displacement, so
                    ' ReturnPatY yields zero load over the tip's whole displacement range.
                    ' Example: a tip curve ending at y = 0.08 gives P = {0, 0} and y = {0, 0.08}.
                    If Tip_U_Spring <> 0 Then
                        ' Plates other than the tip never get an inserted load value (VoLow False,
                        ' sequence value 0), and each uses its own peu as its reference
                        ' displacement.
                        PassPtoPYresponse(Fed(ii), Tip_U_Spring, nStep, BinaryResources.GetDouble(478), False, 0, BinaryResources.GetDouble(9))
                        Fed(ii).POS = Math.Sqrt((pier.MyPlates(ii).X - Xpoint_Shaft) ^ 2 + (pier.MyPlates(ii).Z - Zpoint_Shaft) ^ 2)
                        SetPYresponse_Plate(i, Fed(ii), R.MyPlates(ii), Tip_U_Spring, pier.MyPlates(ii).peu, INITIAL_q_ur(ii), Settings, kS, True, False, 0, pier)
                    Else
                        Fed(ii).P = New Double(1) {}
                        Fed(ii).y = New Double(1) {}
                        Fed(ii).y(1) = Fed(0).y(Fed(0).y.GetUpperBound(0))
                    End If

                Next ii
            End If

            'Get pile (shaft) dimensions
            Dim Dp As Double = pile.Dp
            ' A grouted shaft takes the grout diameter as its friction diameter.
            If pier.ShaftIsGrouted Then Dp = pier.ShaftGroutDiameter

            ' The default friction perimeter is π·Dp·Span; for example, Dp = 0.3 and Span = 1 give
            ' about 0.942. Any section type other than Massive_Section uses PerimeterUser times
            ' Span instead. When GroutL is set, the loop replaces this value per segment.
            Dim CircumferenceAppliedToShaftFriction = Math.PI * Dp * designSection.ProjectInfo.Span
            If pile.SectionType <> eCSType.Massive_Section Then CircumferenceAppliedToShaftFriction = pile.PerimeterUser * designSection.ProjectInfo.Span 'cylinder section



            'Loop through shaft friction graps , assign Y values
            Dim kk = R.StressPoints(i).Z.GetUpperBound(0)
            ' kk is the upper bound of the stage's stress points, so there are kk segments and
            ' FricD and STR_Dens run from 0 to kk - 1. With a single stress point both arrays are
            ' empty, and IterateSettlementsDetailedMethod then returns at its empty-spring check.
            Dim FricD(kk - 1) As MOD_HelicalPileResults.PYresponse
            Dim STR_Dens(kk - 1) As Double
            Dim AXIAL_Strain As Double = 0
            ' cnt starts at -1, so the first pass stores into index 0. Because ii runs from kk
            ' down to 1, FricD(0) is the segment between stress points kk - 1 and kk, and later
            ' indices move toward stress point 0.
            Dim cnt As Integer = -1

            ' GroutL is set in four cases: the grout length is limited, the pile has an external
            ' pipe, it has external RC, or it is a GeneralType 0 pier with at least one fin. In
            ' each case the friction perimeter and diameter are taken per stress point instead of
            ' from Dp.
            Dim GroutL As Boolean = False

            If pier.ShaftIsGrouted And pier.ShaftGroutLimitLength Then GroutL = True
            If pile.HasExternalPipe Then GroutL = True
            If pile.HasExternalRC Then GroutL = True
            If pier.GeneralType = 0 Then
                If pier.MyFins IsNot Nothing Then
                    If pier.MyFins.Count > 0 Then GroutL = True
                End If
            End If


            For ii = kk To 1 Step -1
                cnt += 1

                Dim CircumferenceAppliedToShaft_i As Double
                Dim CircumferenceAppliedToShaft_iMINUS1 As Double

                Dim IntegratedStress_iMINUS1 As Double = 0
                Dim IntegratedStress_i As Double = 0

                If GroutL Then
                    CircumferenceAppliedToShaft_iMINUS1 = Return_ShaftGroutPerimeterAtPoint(R.StressPoints(i), ii - 1, pile, designSection, pier, Nothing)
                    CircumferenceAppliedToShaft_i = Return_ShaftGroutPerimeterAtPoint(R.StressPoints(i), ii, pile, designSection, pier, Nothing)
                    ' The segment perimeter combines the grout perimeters at both segment ends
                    ' through a BinaryResources factor. It overwrites
                    ' CircumferenceAppliedToShaftFriction, which this segment's capacity and
                    ' spring then use.
                    CircumferenceAppliedToShaftFriction = BinaryResources.GetDouble(17) * (CircumferenceAppliedToShaft_iMINUS1 + CircumferenceAppliedToShaft_i)
                End If

                ' IntegrateStressPointsShaftFriction writes the segment length into its ByRef
                ' length parameter. After this call, IntegratedStress_iMINUS1 therefore holds the
                ' distance between stress points ii - 1 and ii, not a stress. The returned value
                ' is the segment's friction capacity, built from tf_shaft at both ends, the length
                ' and the perimeter.
                IntegratedStress_i = IntegrateStressPointsShaftFriction(R.StressPoints(i), ii - 1, ii, CircumferenceAppliedToShaftFriction, IntegratedStress_iMINUS1)
                AXIAL_Strain += IntegratedStress_i
                ' The load ladder is built even for a zero-capacity segment. Such segments skip
                ' the spring shaping below.
                PassPtoPYresponse(FricD(cnt), IntegratedStress_i, nStep, BinaryResources.GetDouble(478), False, 0, BinaryResources.GetDouble(9))
                ' The modulus uses the effective vertical stress at node ii - 1. By operator
                ' precedence it is evaluated as (E / 2) times (a BinaryResources value plus the
                ' layer's Poisson ratio).
                Dim SoilModulus As Double = EarthPressure.SoilModel_ReturnE(R.StressPoints(i).SL(ii), R.StressPoints(i).SVeff(ii - 1), False) / 2 * (BinaryResources.GetDouble(9) + R.StressPoints(i).SL(ii).PoissonRatio)

                If IntegratedStress_i > 0 Then

                    If GroutL Then
                        ' With grout, a pipe, RC or fins, the diameter is the larger of the grout
                        ' diameter at node ii and the shaft diameter stored for that node. It
                        ' enters the spring as a ratio to Span, whereas the plain branch passes Dp
                        ' itself in both diameter slots.
                        Dim Dia_i As Double = Return_ShaftGroutDiameterAtPoint(R.StressPoints(i), ii, pile, designSection, pier, UseFriction, Nothing)
                        Dia_i = Math.Max(Dia_i, R.StressPoints(i).D_Shaft(ii))

                        Dim DIA_Factor As Double = Dia_i / designSection.ProjectInfo.Span

                        SetPYresponse_ShaftFriction(FricD(cnt), SoilModulus, CircumferenceAppliedToShaftFriction, DIA_Factor, kS, IntegratedStress_i, IntegratedStress_iMINUS1,
                                                    designSection.ProjectInfo, pier.MyPlates(0).D, posUP, GmaxFACTOR,
                                                    R.StressPoints(i).SL(ii).Model, R.StressPoints(i).SL(ii).UseStrainSoftening, R.StressPoints(i).SL(ii), DIA_Factor, Settings, pier)
                    Else
                        SetPYresponse_ShaftFriction(FricD(cnt), SoilModulus, CircumferenceAppliedToShaftFriction, Dp, kS, IntegratedStress_i, IntegratedStress_iMINUS1,
                                                    designSection.ProjectInfo, pier.MyPlates(0).D, posUP, GmaxFACTOR,
                                                    R.StressPoints(i).SL(ii).Model, R.StressPoints(i).SL(ii).UseStrainSoftening, R.StressPoints(i).SL(ii), Dp, Settings, pier)
                    End If
                End If
                ' The friction spring's position is measured to node ii - 1 of the segment.
                FricD(cnt).POS = Math.Sqrt(((R.StressPoints(i).X(ii - 1) - Xpoint_Shaft) ^ 2) + ((R.StressPoints(i).Z(ii - 1) - Zpoint_Shaft) ^ 2))

                ' Zero-length segments keep STR_Dens(cnt) at its default of 0. For the others,
                ' Kaxial_Shaft receives the segment length and the X-Z distance from the pier head
                ' to node ii - 1.
                If IntegratedStress_iMINUS1 > 0 Then
                    'axial shaft end bearing load (Tension + Compression)
                    Dim DistPile2RuF = Math.Sqrt(((pier.X - R.StressPoints(i).X(ii - 1)) ^ 2) + ((pier.Z - R.StressPoints(i).Z(ii - 1)) ^ 2))   'Settlement in plate mode is computed based on this

                    STR_Dens(cnt) = Kaxial_Shaft(i, pile, IntegratedStress_iMINUS1, Settings, designSection.ProjectInfo,
                                                  Settings.Settlement_IncludeCorrosion, True,
                                                  DistPile2RuF, pier, R)

                End If

            Next

            'cap. bearing
            Dim S_Cap As Double = Kaxial_Shaft(i, pile, pier.Lfree, Settings, designSection.ProjectInfo, Settings.Settlement_IncludeCorrosion, True, pier.Lfree - BinaryResources.GetDouble(9), pier, R)
            'Compile and assign the Y input dataset for this effect
            Dim arr_Y() As Double
            ' Merges the displacement points of all plate and shaft curves into one sorted list,
            ' with duplicates and trailing negatives removed. Each entry becomes one imposed tip
            ' displacement in the iteration.
            SetYinputForPYresponse(Fed, FricD, BinaryResources.GetInt(21), arr_Y)

            ' IsBetaTwo is False, so only the plate-and-shaft summation runs and the final count
            ' argument has no effect.
            IterateSettlementsDetailedMethod(R.PYresponse(i), Fed, FricD, STR_Dens, S_Cap, arr_Y, False, BinaryResources.GetInt(71))


            ' In tension, the curve is cut after the first point whose displacement exceeds
            ' Settlement_Ymax, and that point is kept; if no point exceeds it, the length is
            ' unchanged. Example: y = {0, 0.01, 0.03, 0.06} keeps all four points with Ymax 0.05,
            ' but only {0, 0.01, 0.03} with Ymax 0.02. The remaining displacements are then
            ' multiplied by a BinaryResources factor.
            If PassLoad_Vs_Disp_Vs_Length Then
                Dim MaxTipAllowableDisp = Settings.Settlement_Ymax 'Meter
                For tIndex = 1 To R.PYresponse(i).y.GetUpperBound(0) ' find allowable Load step and apply Load step
                    If R.PYresponse(i).y(tIndex) > MaxTipAllowableDisp Then
                        ReDim Preserve R.PYresponse(i).y(tIndex), R.PYresponse(i).P(tIndex)
                        Exit For
                    End If
                Next
                GeometryHelpers.Array_Multiply(R.PYresponse(i).y, BinaryResources.GetDouble(3))
            End If
        End Sub

        ''' <summary>
        ''' Builds the list of imposed displacements from three sources: all of the tip curve's
        ''' displacements, the last points of every other plate curve, and the last points of every
        ''' nStep-th shaft curve. It then sorts the list, removes duplicates and cuts trailing
        ''' negative entries.
        ''' </summary>
        Private Sub SetYinputForPYresponse(ByRef Fed() As MOD_HelicalPileResults.PYresponse, ByRef FricD() As MOD_HelicalPileResults.PYresponse, ByRef nStep As Integer, ByRef arr_Y() As Double)

            Dim _Y As Integer = Fed(0).y.GetUpperBound(0)
            ReDim arr_Y(_Y) 'Number of Displacement increments for solution for results
            ' Arrays are reference types, so this assignment makes arr_Y point at Fed(0).y itself.
            ' Each ReDim Preserve below allocates a new array, so appended values never reach
            ' Fed(0).y.
            arr_Y = Fed(0).y

            Dim ii As Integer, jj As Integer

            'Add tip values to array
            Dim z = Fed.GetUpperBound(0)
            Dim kj, kl As Integer
            Dim Block As Integer = BinaryResources.GetInt(15)
            If z > 0 Then

                For ii = 1 To z
                    ' Block is reset for each curve and capped at that curve's upper bound kj. The
                    ' inner loop then copies indices kj - Block through kj, which is Block + 1
                    ' values, into the slots just after the current end. Example: with a cap above
                    ' 3 and kj = 3, y(0) through y(3) are all copied.
                    Block = BinaryResources.GetInt(15) 'Block of Y's from tip response
                    kj = Fed(ii).y.GetUpperBound(0)
                    Block = System.Math.Min(Block, kj)
                    _Y = arr_Y.GetUpperBound(0)
                    ' jj grows the array by exactly Block + 1 slots, the same count the inner loop
                    ' writes starting at _Y + 1.
                    jj = _Y + Block + 1
                    ReDim Preserve arr_Y(jj)
                    kl = 0

                    For iik = kj - Block To kj
                        kl += 1
                        arr_Y(_Y + kl) = Fed(ii).y(iik)
                    Next
                Next

            End If

            'Add shaft values to array
            If FricD IsNot Nothing Then
                z = FricD.GetUpperBound(0)

                ' Shaft curves are sampled from index 0 in strides of nStep; a stride of 3 would
                ' take curves 0, 3, 6 and so on. Each sampled curve must already have a y array.
                For ii = 0 To z Step nStep
                    Block = BinaryResources.GetInt(15)
                    kj = FricD(ii).y.GetUpperBound(0)
                    Block = System.Math.Min(Block, kj)
                    _Y = arr_Y.GetUpperBound(0)
                    jj = _Y + Block + 1
                    ReDim Preserve arr_Y(jj)
                    kl = 0

                    For iik = kj - Block To kj
                        kl += 1
                        arr_Y(_Y + kl) = FricD(ii).y(iik)
                    Next
                Next
            End If

            ' Sorting and duplicate removal run before the negative trim. That trim scans backward
            ' from the last entry, so it relies on the sort placing negative values at the end.
            GeometryHelpers.Array_Sort(arr_Y, False)
            GeometryHelpers.Array_removeDuplicates(arr_Y)

            Block = arr_Y.GetUpperBound(0) 'resize array to eliminate negative Y Points
            ii = Block
            ' Steps back while entries are negative and keeps everything up to the last
            ' non-negative one; a list ending in two negative values loses those two. If the scan
            ' reaches index 0, the method returns without trimming.
            Do While arr_Y(ii) < 0
                ii -= 1
                If ii = 0 Then Exit Sub
            Loop

            If ii <> Block Then
                ReDim Preserve arr_Y(ii)
            End If

        End Sub

        ''' <summary>
        ''' Runs the same per-displacement summation as IterateSettlementsDetailedMethod, without
        ''' its empty-spring check or nonlinear extension. R_ShaftFriction(0) is read whenever there
        ''' is more than one plate curve.
        ''' </summary>
        Public Sub IterateSettlementsDetailedMethod_TOP_DOWN(ByRef R As MOD_HelicalPileResults.PYresponse, ByRef FicticiousDepthResponse() As MOD_HelicalPileResults.PYresponse,
                                                             ByRef R_ShaftFriction() As MOD_HelicalPileResults.PYresponse, ByRef STRataDens() As Double, ByRef P_Cap As Double, ByRef AllPoints_Y() As Double)

            Dim csPo As Double
            ' R gets one point per imposed displacement. ResizePYresponse discards its earlier
            ' contents, and the zeros written next are overwritten when lI = 0.
            ResizePYresponse(R, AllPoints_Y.GetUpperBound(0))
            Dim kf = R_ShaftFriction.GetUpperBound(0)
            Dim kj = FicticiousDepthResponse.GetUpperBound(0)
            R.y(0) = 0
            R.P(0) = 0

            For lI = 0 To AllPoints_Y.GetUpperBound(0)
                Dim jStart As Integer = 0
                Dim jEnd As Integer = 0
                Dim jF As Integer = 0
                Dim TIP_Y = AllPoints_Y(lI)
                'Integrate Force at Currnt Dy (Load) all previoyusly zero at lofy=dy hic
                Dim dP As Double = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                If kj > 0 Then 'TENSION OR COMPRESSION
                    For jF = 1 To kj
                        'does not deflect inmediately... only if adjacent shaft friction spirng is said to deform
                        While R_ShaftFriction(jEnd).POS <= FicticiousDepthResponse(jF).POS
                            If Math.Round(FicticiousDepthResponse(jF).POS, BinaryResources.GetInt(2)) = Math.Round(R_ShaftFriction(jEnd).POS, BinaryResources.GetInt(2)) Then Exit While
                            jEnd += 1
                            If jEnd = kf Then Exit While
                        End While
                        'Assign it point at
                        Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                        'Get New Portion of Cap
                        dP = dS
                        TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                        jStart = jEnd + 1
                        dS = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                        dP += dS
                    Next
                End If
                'find last oint within Ficicous
                If jStart < kf Then
                    jEnd = kf
                    Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                    'Get New Portion of Cap
                    dP = dS
                    TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                End If
                If P_Cap > 0 Then
                    Dim dV = DX_Spring(dP, P_Cap)
                    TIP_Y += dV
                End If
                R.y(lI) = TIP_Y
                R.P(lI) = dP
            Next


        End Sub

        ''' <summary>
        ''' For every imposed displacement, load is built up in order of POS: the first plate
        ''' curve's load, then the shaft springs up to each further plate, then that plate's load at
        ''' the displacement reached. The remaining shaft springs and the cap spring come last. Each
        ''' pass yields one (displacement, load) point in R. With IsBetaTwo, points from partial
        ''' shaft lengths beyond the last plate are placed in front of that curve.
        ''' </summary>
        Public Sub IterateSettlementsDetailedMethod(ByRef R As MOD_HelicalPileResults.PYresponse, ByRef FicticiousDepthResponse() As MOD_HelicalPileResults.PYresponse, ByRef R_ShaftFriction() As MOD_HelicalPileResults.PYresponse, ByRef STRataDens() As Double, ByRef P_Cap As Double, ByRef AllPoints_Y() As Double, Optional ByVal IsBetaTwo As Boolean = False, Optional ByVal NumberOfNonLinearPatDepths As Integer = 25)

            Dim csPo As Double
            ResizePYresponse(R, AllPoints_Y.GetUpperBound(0))
            Dim kf = R_ShaftFriction.GetUpperBound(0)
            Dim kj = FicticiousDepthResponse.GetUpperBound(0)
            R.y(0) = 0
            R.P(0) = 0

            For lI = 0 To AllPoints_Y.GetUpperBound(0)
                Dim jStart As Integer = 0
                Dim jEnd As Integer = 0
                Dim jF As Integer = 0
                ' TIP_Y starts as the imposed displacement. After each spring group it is replaced
                ' by the displacement IterateShaftSprings_P returns, so each plate reads its load
                ' at the displacement accumulated up to it.
                Dim TIP_Y = AllPoints_Y(lI)
                'Integrate Force at Currnt Dy (Load) all previoyusly zero at lofy=dy hic
                Dim dP As Double = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                ' With no shaft springs the method returns at once. R then keeps the zeroed arrays
                ' from ResizePYresponse, and the nonlinear step does not run.
                If R_ShaftFriction.Count = 0 Then Exit Sub
                ' The plate loop runs only when there is more than one plate curve. With just the
                ' first curve, all shaft springs are summed in the final group.
                If kj > 0 Then 'TENSION OR COMPRESSION
                    For jF = 1 To kj
                        'does not deflect inmediately... only if adjacent shaft friction spirng is said to deform
                        While R_ShaftFriction(jEnd).POS <= FicticiousDepthResponse(jF).POS
                            ' Plate jF's group takes shaft springs while their POS does not exceed
                            ' the plate's POS. It stops at a spring whose POS matches the plate's
                            ' after rounding to a BinaryResources digit count, or at spring kf.
                            ' Springs must be ordered by increasing POS for these groups to line
                            ' up with the plates.
                            If Math.Round(FicticiousDepthResponse(jF).POS, BinaryResources.GetInt(2)) = Math.Round(R_ShaftFriction(jEnd).POS, BinaryResources.GetInt(2)) Then Exit While
                            jEnd += 1
                            If jEnd = kf Then Exit While
                        End While
                        'Assign it point at
                        Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                        'Get New Portion of Cap
                        dP = dS
                        ' The group's end displacement becomes the plate's displacement; no Abs is
                        ' applied, so a negative value passes through unchanged.
                        TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                        ' jStart moves past the group while jEnd is not reset, so the next plate's
                        ' scan continues where this one stopped.
                        jStart = jEnd + 1
                        dS = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                        dP += dS
                    Next
                End If
                'find last oint within Ficicous
                If jStart < kf Then
                    ' Springs after the last plate's group are summed as one final group ending at
                    ' kf.
                    jEnd = kf
                    Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                    'Get New Portion of Cap
                    dP = dS
                    TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                End If
                ' The cap spring is added only when P_Cap is positive. Its displacement under the
                ' full accumulated load dP comes from DX_Spring and is added to TIP_Y.
                If P_Cap > 0 Then
                    Dim dV = DX_Spring(dP, P_Cap)
                    TIP_Y += dV
                End If

                ' The stored point is the final accumulated displacement and total load, at the
                ' same index as its entry in AllPoints_Y.
                R.y(lI) = TIP_Y
                R.P(lI) = dP

            Next


            'Nonlinear estimation (patD)
            If IsBetaTwo Then

                Dim iStartNonLinRange As Integer = 0
                For iStartNonLin = 0 To kf
                    ' iStartNonLinRange is the first spring whose POS lies beyond the last plate
                    ' curve; if none does, it stays 0.
                    If R_ShaftFriction(iStartNonLin).POS > FicticiousDepthResponse(kj).POS Then iStartNonLinRange = iStartNonLin : Exit For
                Next
                ' The extension runs only when more springs lie beyond the last plate than
                ' NumberOfNonLinearPatDepths times a BinaryResources count. dZpoi is the number of
                ' springs per step, and CInt rounds halves to even: 150 springs over 25 depths
                ' give 6, and 62.5 would give 62.
                If kf - iStartNonLinRange > NumberOfNonLinearPatDepths * BinaryResources.GetInt(2) Then
                    Dim dZpoi = kf - iStartNonLinRange
                    dZpoi = CInt(dZpoi / NumberOfNonLinearPatDepths)
                    Dim nonLinear_patD As MOD_HelicalPileResults.PYresponse

                    ReDim nonLinear_patD.P(NumberOfNonLinearPatDepths), nonLinear_patD.y(NumberOfNonLinearPatDepths)
                    Dim DeflectionJ As Double
                    Dim DOF_AR_2s, DOF_AR_2e As Integer
                    ' Step ij sums the springs from DOF_AR_2s to kf, starting from zero load at
                    ' AllPoints_Y(1), and records the load and displacement as point ij. Each step
                    ' reaches dZpoi springs further down from kf; for example, kf = 200 and dZpoi
                    ' = 6 give ranges 194–200, 188–200 and so on. Point 0 keeps the zeros from
                    ' ReDim. Once the start falls below iStartNonLinRange, the arrays are cut to
                    ' ij - 1 points.
                    For ij = 1 To NumberOfNonLinearPatDepths
                        DeflectionJ = 0
                        DOF_AR_2e = kf - (ij - 1) * dZpoi
                        DOF_AR_2s = DOF_AR_2e - dZpoi
                        If DOF_AR_2s < iStartNonLinRange Then
                            ReDim Preserve nonLinear_patD.P(ij - 1), nonLinear_patD.y(ij - 1)
                            Exit For
                        Else
                            Dim dS As Double = 0
                            Dim Y_First As Double = AllPoints_Y(1)
                            nonLinear_patD.P(ij) = IterateShaftSprings_P(dS, Y_First, R_ShaftFriction, STRataDens, DOF_AR_2s, kf, DeflectionJ)

                            nonLinear_patD.y(ij) = DeflectionJ
                        End If
                    Next

                    Dim kInterstitial = -1
                    For ik = nonLinear_patD.P.GetUpperBound(0) To 1 Step -1
                        ' Searches backward from the last partial-length point for the first one
                        ' whose load and displacement are both below R's point 1; And evaluates
                        ' both comparisons. If none qualifies, the method returns and R keeps the
                        ' summation result.
                        If nonLinear_patD.P(ik) < R.P(1) And nonLinear_patD.y(ik) < R.y(1) Then kInterstitial = ik : Exit For
                    Next

                    If kInterstitial < 0 Then Exit Sub

                    ' Points up to kInterstitial are kept and all of R's points, including point
                    ' 0, are appended after them. The joined arrays are then copied back into R
                    ' through Array_Copy with a BinaryResources factor.
                    ReDim Preserve nonLinear_patD.y(kInterstitial), nonLinear_patD.P(kInterstitial)


                    ' kj is reused here as the loop index; its plate-count value is not needed
                    ' after the main loop.
                    For kj = 0 To R.P.GetUpperBound(0)
                        kInterstitial += 1
                        ReDim Preserve nonLinear_patD.y(kInterstitial), nonLinear_patD.P(kInterstitial)
                        nonLinear_patD.y(kInterstitial) = R.y(kj)
                        nonLinear_patD.P(kInterstitial) = R.P(kj)
                    Next

                    GeometryHelpers.Array_Copy(nonLinear_patD.P, R.P, BinaryResources.GetDouble(3))
                    GeometryHelpers.Array_Copy(nonLinear_patD.y, R.y, BinaryResources.GetDouble(3))

                End If
            End If


        End Sub


        ''' <summary>
        ''' Runs the same per-displacement summation as IterateSettlementsDetailedMethod, without
        ''' the empty-spring check and without the nonlinear extension. Its body matches
        ''' IterateSettlementsDetailedMethod_TOP_DOWN.
        ''' </summary>
        Public Sub IterateSettlementsDetailedMethod_TENSION(ByRef R As MOD_HelicalPileResults.PYresponse, ByRef FicticiousDepthResponse() As MOD_HelicalPileResults.PYresponse, ByRef R_ShaftFriction() As MOD_HelicalPileResults.PYresponse, ByRef STRataDens() As Double, ByRef P_Cap As Double, ByRef AllPoints_Y() As Double)

            Dim csPo As Double
            ResizePYresponse(R, AllPoints_Y.GetUpperBound(0))
            Dim kf = R_ShaftFriction.GetUpperBound(0)
            Dim kj = FicticiousDepthResponse.GetUpperBound(0)
            R.y(0) = 0
            R.P(0) = 0

            For lI = 0 To AllPoints_Y.GetUpperBound(0)
                Dim jStart As Integer = 0
                Dim jEnd As Integer = 0
                Dim jF As Integer = 0
                Dim TIP_Y = AllPoints_Y(lI)
                'Integrate Force at Currnt Dy (Load) all previoyusly zero at lofy=dy hic
                Dim dP As Double = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                If kj > 0 Then 'TENSION OR COMPRESSION
                    For jF = 1 To kj
                        'does not deflect inmediately... only if adjacent shaft friction spirng is said to deform
                        While R_ShaftFriction(jEnd).POS <= FicticiousDepthResponse(jF).POS
                            If Math.Round(FicticiousDepthResponse(jF).POS, BinaryResources.GetInt(2)) = Math.Round(R_ShaftFriction(jEnd).POS, BinaryResources.GetInt(2)) Then Exit While
                            jEnd += 1
                            If jEnd = kf Then Exit While
                        End While
                        'Assign it point at
                        Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                        'Get New Portion of Cap
                        dP = dS
                        TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                        jStart = jEnd + 1
                        dS = ReturnPatY(FicticiousDepthResponse(jF), TIP_Y)
                        dP += dS
                    Next
                End If
                'find last oint within Ficicous
                If jStart < kf Then
                    jEnd = kf
                    Dim dS = IterateShaftSprings_P(dP, TIP_Y, R_ShaftFriction, STRataDens, jStart, jEnd, csPo)
                    'Get New Portion of Cap
                    dP = dS
                    TIP_Y = csPo   'was abs...abs prevents from soil pushing up
                End If
                If P_Cap > 0 Then
                    Dim dV = DX_Spring(dP, P_Cap)
                    TIP_Y += dV
                End If
                R.y(lI) = TIP_Y
                R.P(lI) = dP
            Next

        End Sub


    End Class


    ' Pile cross-section kinds. No file gives the number of the one used here.
    Public Enum eCSType
        ''' <summary>
        ''' PerformSettlementAnalysis_PlateMode compares pile.SectionType with this member. Any
        ''' other section type uses PerimeterUser times Span as the friction perimeter.
        ''' </summary>
        Massive_Section
    End Enum
End Module
