' Runs the load-settlement analysis of a pile for each active section of a design.
' PerformSettlementAnalysis sets a compression-or-tension flag per section and hands the section
' to the helical, NH or stone-column routine according to the pile type. The helical and NH
' routines build a load-displacement curve in pileResults.PYresponse, trim it to the settlement
' limit, run acceptance tests against CodeTables.PileSettlementCriteria and, when asked, set
' design loads from that curve. The curve itself comes from plate and shaft-segment curves
' combined by IterateSettlementsDetailedMethod. SettlementAnalysis_PassCriticalValuesToDS runs
' separately over the filled criteria results and copies the governing values into pileResults.
Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        Public Sub PerformSettlementAnalysis(ByRef A As List(Of EarthPressure.SoilLayer2), ByRef L As MOD_Helical.Helical_Pile, ByRef designSection As SummaryTableBuilder.DesignSection,
                                ByRef Mypiles As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal Tension As Boolean, ByRef AF As CountryLookup.ProjectModel)

            ' A fresh soil-code set is reset once here and then refilled for each section by
            ' Return_TempUserCode before it is used.
            Dim ui = New SoilCodeDefaults.SoilCodeSet : SoilCodeDefaults.Reset_SoilCode(ui)
            Dim Cylinder_Detailed_Mode As Boolean
            Dim cki As Integer = designSection.Return_UserCodeIndex
            ' The loop walks pileResults.IsActive by index, so the results arrays decide how many
            ' sections are visited, not Mypiles.
            For c As Integer = BinaryResources.GetInt(1) To pileResults.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If pileResults.IsActive(c) Then
                    'Section used in Design Criteria
                    designSection.Return_TempUserCode(c, cki, ui)
                    ' The settings index is clamped to a bound taken from Mypiles.Count. Sections
                    ' whose index passes that bound share one settings entry instead of indexing
                    ' out of range.
                    Dim MI As Integer = Math.Min(c, Mypiles.Count - BinaryResources.GetInt(0))
                    If Mypiles(MI).PerformSettlementAnalysis Then
                        ' Fx at or above the threshold sets the flag one way and Fx below it sets
                        ' the other way. At exactly the threshold, an FxTension below it flips the
                        ' flag to the same value as the below-threshold case. Downstream, a true
                        ' flag selects the tension capacities and SettlementPYtrimTension.
                        If pileResults.Fx(c) >= BinaryResources.GetDouble(8) Then
                            Cylinder_Detailed_Mode = BinaryResources.GetInt(1) <> 0
                            If pileResults.Fx(c) = BinaryResources.GetDouble(8) Then
                                If pileResults.FxTension(c) < BinaryResources.GetDouble(8) Then
                                    Cylinder_Detailed_Mode = BinaryResources.GetInt(0) <> 0
                                End If
                            End If
                        Else
                            Cylinder_Detailed_Mode = BinaryResources.GetInt(0) <> 0
                        End If
                        ' Only the GeneralType values listed here are dispatched. Any other value
                        ' leaves the section without a settlement curve.
                        Select Case L.GeneralType
                            Case 1 'Helical pile
                                PerformSettlementAnalysisHelical(c, designSection, ui, AF.Borings(designSection.BoringIndex), A, AF.ExtraSettings(L.Index), Cylinder_Detailed_Mode, pileResults, Mypiles(MI), L, Tension, AF)
                            Case 0 'NH pile
                                ' An exception from the NH routine is caught and discarded, so the
                                ' loop moves on to the next section. pileResults then keeps
                                ' whatever that routine had written before it failed.
                                Try
                                    PerformSettlementAnalysisNH(c, designSection, ui, AF.Borings(designSection.BoringIndex), A, Cylinder_Detailed_Mode, pileResults, Mypiles(MI), L, AF)
                                Catch ex As Exception
                                End Try
                            ' The stone-column routine is wrapped the same way as the NH one, so
                            ' its failures do not stop the remaining sections.
                            Case 2 'Stone Column
                                Try
                                    PerformSettlementAnalysisStoneColumn(c, designSection, ui, AF.Borings(designSection.BoringIndex), A, Cylinder_Detailed_Mode, pileResults, Mypiles(MI), L, AF)
                                Catch ex As Exception
                                End Try

                        End Select
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Reduces all settlement criteria results to the single governing set, the one with the
        ''' lowest ultimate load. It must run after the per-section analyses have filled
        ''' pileResults.PYcriteria.
        ''' </summary>
        Public Sub SettlementAnalysis_PassCriticalValuesToDS(ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef Mypiles As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings))
            ' Seeds the four governing values with constants. These remain as the result when
            ' PYcriteria is Nothing or no active criterion has an ultimate load.
            pileResults.RmaxComp_PY = BinaryResources.GetDouble(3) : pileResults.RallComp_PY = BinaryResources.GetDouble(3) : pileResults.YallComp_PY = BinaryResources.GetDouble(8) : pileResults.YmaxComp_PY = BinaryResources.GetDouble(8)
            If pileResults.PYcriteria IsNot Nothing Then
                ' FirstRun starts False, so the first qualifying criterion is copied without
                ' comparison. After that, only smaller ultimate loads replace it.
                Dim FirstRun As Boolean
                For c As Integer = BinaryResources.GetInt(1) To pileResults.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' The loop runs over the bounds of IsActive but gates only on the per-index
                    ' settings flag, indexing Mypiles directly without the clamp used in
                    ' PerformSettlementAnalysis.
                    If Mypiles(c).PerformSettlementAnalysis = True Then
                        If pileResults.PYcriteria(c).HasPult IsNot Nothing Then
                            For A As Integer = BinaryResources.GetInt(1) To pileResults.PYcriteria(c).HasPult.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                ' A criterion counts only when this section found an ultimate load
                                ' for it and the global criteria table marks it active.
                                If pileResults.PYcriteria(c).HasPult(A) And CodeTables.PileSettlementCriteria(A).IsActive = True Then
                                    If FirstRun = False Then
                                        pileResults.RmaxComp_PY = pileResults.PYcriteria(c).Pult(A) : pileResults.YmaxComp_PY = pileResults.PYcriteria(c).yUlt(A) : pileResults.RallComp_PY = pileResults.PYcriteria(c).Pall(A) : pileResults.YallComp_PY = pileResults.PYcriteria(c).yAll(A)
                                        FirstRun = CBool(BinaryResources.GetInt(0))
                                    Else
                                        ' The four values are always replaced together, so the
                                        ' allowable load and displacement stay paired with the
                                        ' governing ultimate load. Example: ultimate loads of 120
                                        ' and then 90 leave 90 with its own yUlt, Pall and yAll.
                                        If pileResults.PYcriteria(c).Pult(A) < pileResults.RmaxComp_PY Then
                                            pileResults.RmaxComp_PY = pileResults.PYcriteria(c).Pult(A) : pileResults.YmaxComp_PY = pileResults.PYcriteria(c).yUlt(A) : pileResults.RallComp_PY = pileResults.PYcriteria(c).Pall(A) : pileResults.YallComp_PY = pileResults.PYcriteria(c).yAll(A)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

            End If
        End Sub
        ''' <summary>
        ''' The argument i is the section index shared by every pileResults array, and
        ''' Cylinder_Detailed_Mode is the tension flag set by the caller.
        ''' </summary>
        Public Sub PerformSettlementAnalysisHelical(ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ui As SoilCodeDefaults.SoilCodeSet, ByRef Bor As BoringHelpers.Boring, ByRef NL As List(Of EarthPressure.SoilLayer2), ByRef Au As MOD_Helical.Helical_Anchor, ByVal Cylinder_Detailed_Mode As Boolean,
                                           ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef AD As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef L As MOD_Helical.Helical_Pile, ByVal Tens As Boolean, ByRef AF As CountryLookup.ProjectModel)
            Dim MyL As Double
            ' Within each direction, the lower of the cylinder and individual-plate ultimate
            ' capacities governs, and a tie goes to the cylinder method. Example: cylinder 300 and
            ' plates 250 selects plate mode with MyL = 250.
            If Cylinder_Detailed_Mode Then
                If pileResults.FXcylinderMethod_Tension_ULT(i) <= pileResults.FXindividualPlateTension_ULT(i) Then
                    MyL = pileResults.FXcylinderMethod_Tension_ULT(i)
                    PerformSettlementAnalysis_CylinderDetailedModeTension(i, designSection, ui, Bor, NL, Au, L, AD, pileResults, Tens)
                Else
                    MyL = pileResults.FXindividualPlateTension_ULT(i)
                    PerformSettlementAnalysis_PlateMode(i, designSection, ui, Bor, NL, Au, Cylinder_Detailed_Mode, L, AD, pileResults, Tens)
                End If
            Else 'Plate Mode
                If pileResults.FXcylinderMethod_ULT(i) <= pileResults.FXindividualPlate_ULT(i) Then
                    MyL = pileResults.FXcylinderMethod_ULT(i)
                    PerformSettlementAnalysis_CylinderDetailedMode(i, designSection, ui, Bor, NL, Au, L, pileResults, AD, Tens)
                Else
                    MyL = pileResults.FXindividualPlate_ULT(i)
                    PerformSettlementAnalysis_PlateMode(i, designSection, ui, Bor, NL, Au, Cylinder_Detailed_Mode, L, AD, pileResults, Tens)
                End If
            End If
            ' Compression curves are trimmed at +Settlement_Ymax and tension curves at
            ' -Settlement_Ymax, so tension displacements are treated as negative.
            If Cylinder_Detailed_Mode = False Then
                SettlementPYtrim(pileResults.PYresponse(i), designSection.ProjectInfo, AD.Settlement_Ymax)
            Else
                SettlementPYtrimTension(pileResults.PYresponse(i), designSection.ProjectInfo, -AD.Settlement_Ymax)
            End If
            ' The acceptance tests run after the trim, so they see the trimmed curve in pileResults.br.
            If L.IsHelical Then
                ' MyL, the governing ultimate capacity chosen above, is the reference load for the
                ' acceptance tests.
                PerformAcceptanceTests(i, MyL, Au, designSection.ProjectInfo, CodeTables.PileSettlementCriteria, AD, designSection, pileResults, L, Cylinder_Detailed_Mode)
            Else
                PerformAcceptanceTestsNH(i, AF, MyL, designSection.ProjectInfo, CodeTables.PileSettlementCriteria, AD, designSection, L, pileResults, Cylinder_Detailed_Mode)
            End If
            ' Design loads are set from the trimmed curve and the criteria results only when the
            ' settings request it. Otherwise the existing design loads are left as they are.
            If AD.DefineCapFromSettlement Then
                SetDesignLoads_PYresponseList(i, CodeTables.PileSettlementCriteria, pileResults)
            End If
        End Sub
        ''' <summary>
        ''' Handles NH piles with the plate-mode routine for both directions. Only the reference
        ''' capacity MyL differs between tension and compression.
        ''' </summary>
        Public Sub PerformSettlementAnalysisNH(ByRef ii As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ui As SoilCodeDefaults.SoilCodeSet, ByRef Bor As BoringHelpers.Boring, ByRef NL As List(Of EarthPressure.SoilLayer2), ByVal Cylinder_Detailed_Mode As Boolean,
                                           ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef AD As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef L As MOD_Helical.Helical_Pile, ByRef AF As CountryLookup.ProjectModel)
            Dim MyL As Double
            ' Both branches build the curve the same way. The flag is still passed on, because the
            ' plate routine, the trim and the acceptance tests each use it.
            If Cylinder_Detailed_Mode Then
                MyL = pileResults.FXindividualPlateTension_ULT(ii)
                PerformSettlementAnalysis_PlateModeNH(ii, designSection, ui, Bor, NL, Cylinder_Detailed_Mode, L, AD, pileResults, AF)
            Else
                MyL = pileResults.FXindividualPlate_ULT(ii)
                PerformSettlementAnalysis_PlateModeNH(ii, designSection, ui, Bor, NL, Cylinder_Detailed_Mode, L, AD, pileResults, AF)
            End If
            If Cylinder_Detailed_Mode = False Then
                SettlementPYtrim(pileResults.PYresponse(ii), designSection.ProjectInfo, AD.Settlement_Ymax)
            Else
                SettlementPYtrimTension(pileResults.PYresponse(ii), designSection.ProjectInfo, -AD.Settlement_Ymax)
            End If
            ' After trimming, MyL is capped at a constant multiple of the load at the curve's
            ' upper bound. This step has to follow the trim, because it reads the trimmed curve's
            ' last point.
            MyL = Math.Min(MyL, BinaryResources.GetDouble(50) * pileResults.PYresponse(ii).P(pileResults.PYresponse(ii).P.GetUpperBound(BinaryResources.GetInt(1))))
            PerformAcceptanceTestsNH(ii, AF, MyL, designSection.ProjectInfo, CodeTables.PileSettlementCriteria, AD, designSection, L, pileResults, Cylinder_Detailed_Mode)
            If AD.DefineCapFromSettlement Then
                SetDesignLoads_PYresponseList(ii, CodeTables.PileSettlementCriteria, pileResults)
            End If
        End Sub
        ''' <summary>
        ''' Builds p-y curves for the plates and for each shaft segment, then iterates them into one
        ''' settlement curve in pileResults.br(i).
        ''' </summary>
        Public Sub PerformSettlementAnalysis_CylinderDetailedMode(ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ui As SoilCodeDefaults.SoilCodeSet, ByRef Bor As BoringHelpers.Boring, ByRef NL As List(Of EarthPressure.SoilLayer2), ByRef Au As MOD_Helical.Helical_Anchor, ByRef L As MOD_Helical.Helical_Pile,
                                           ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef AD As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal Tens As Boolean)
            ' The reference point is reached by stepping back from (X, Y, Z) along the pile axis
            ' by Lfree + Lfix. The vertical part uses the sine of the inclination and the
            ' horizontal part is split by the plan angle. Every POS below is a straight-line
            ' distance from this point.
            Dim ZXt As Double = L.Z - (L.Lfree + L.Lfix) * Math.Sin(L.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim XXt As Double = L.X - (L.Lfree + L.Lfix) * Math.Cos(L.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(GeometryHelpers.ToRadians(L.AnglePlan))
            Dim YXt As Double = L.Y - (L.Lfree + L.Lfix) * Math.Cos(L.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Sin(GeometryHelpers.ToRadians(L.AnglePlan))
            Dim NP As Integer = BinaryResources.GetInt(21)
            Dim LastPlate As Integer = L.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
            ' The first plate's curve carries the combined stage capacity and correction factor of
            ' ar and pileResults.
            Dim PlateLoad As Double = pileResults.MyPlates(BinaryResources.GetInt(1)).CAPGEOULT(i) + pileResults.MyTipPlate.CAPGEOULT(i)
            Dim PlateA As Double = pileResults.MyTipPlate.Ah + pileResults.MyPlates(BinaryResources.GetInt(1)).Ah
            Dim Rem_dn As Double = AD.Settlement_Shaft_EXP
            Dim Rem_c As Double = AD.Settlement_Shaft_RM
            Dim PYMode As Integer = BinaryResources.GetInt(2)
            ' PlatePY gets one slot per plate so every plate can receive a position. Only the
            ' first slot gets a load curve.
            Dim PlatePY(LastPlate + BinaryResources.GetInt(0) - 1) As MOD_HelicalPileResults.PYresponse
            Dim NetP As Double = pileResults.MyPlates(BinaryResources.GetInt(1)).ReturnNetPastPressure(i)
            ' PassPtoPYresponse sets up the curve with the plate load and NP points.
            ' SetPYresponse_Plate then shapes it from the bearing area, the net past pressure and
            ' the settings.
            PassPtoPYresponse(PlatePY(BinaryResources.GetInt(1)), PlateLoad, NP, BinaryResources.GetDouble(478), BinaryResources.GetInt(0) <> 0, NetP, BinaryResources.GetDouble(9))
            SetPYresponse_Plate(i, PlatePY(BinaryResources.GetInt(1)), pileResults.MyPlates(BinaryResources.GetInt(1)), PlateLoad, PlateA, BinaryResources.GetDouble(9), AD, PYMode, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, NetP, L)
            PlatePY(BinaryResources.GetInt(1)).POS = Math.Sqrt((L.MyPlates(0).X - XXt) ^ BinaryResources.GetDouble(11) + (L.MyPlates(0).Z - ZXt) ^ BinaryResources.GetDouble(11) + (L.MyPlates(0).Y - YXt) ^ BinaryResources.GetDouble(11))
            ' The other plates get only positions here. The furthest position, at LastPlate, is
            ' what splits shaft segments from cylinder segments in the loop below.
            If LastPlate > BinaryResources.GetInt(1) Then
                For n = BinaryResources.GetInt(0) To LastPlate Step BinaryResources.GetInt(0)
                    PlatePY(n).POS = Math.Sqrt((L.MyPlates(n).X - XXt) ^ BinaryResources.GetDouble(11) + (L.MyPlates(n).Z - ZXt) ^ BinaryResources.GetDouble(11) + (L.MyPlates(n).Y - YXt) ^ BinaryResources.GetDouble(11))
                Next
            End If
            'Develve Side Shear distribution
            Dim Dia As Double = Au.Dp
            ' A grouted shaft uses the grout diameter for side shear. For grouted shafts of
            ' certain section types, the user perimeter replaces the computed one.
            If L.ShaftIsGrouted Then Dia = L.ShaftGroutDiameter
            Dim Perimeter = BinaryResources.GetDouble(10) * Dia * designSection.ProjectInfo.Span
            If If(L.ShaftIsGrouted, 1, 0) = BinaryResources.GetInt(1) And Au.SectionType > BinaryResources.GetInt(1) Then Perimeter = Au.PerimeterUser * designSection.ProjectInfo.Span

            ' ShaftPY and KAi hold one entry per interval between consecutive stress points. LI
            ' fills them in the order the loop visits the intervals.
            Dim ShaftPY(pileResults.StressPoints(i).Z.GetUpperBound(BinaryResources.GetInt(1)) - 1) As MOD_HelicalPileResults.PYresponse
            Dim LI As Integer = -1
            Dim KAi(pileResults.StressPoints(i).Z.GetUpperBound(BinaryResources.GetInt(1)) - 1) As Double
            Dim AXIAL As Double = BinaryResources.GetDouble(8)        'Axial Force
            Dim CVAXIAL As Double = BinaryResources.GetDouble(8)          'Axial Force
            Dim ShaftAXIAL, CylAXIAL As Double
            Dim GroutVer As Boolean

            ' GroutVer turns on per-segment perimeters when grout has a limited length, there is
            ' an external pipe or RC casing, or an NH pile has fins.
            If L.ShaftIsGrouted And L.ShaftGroutLimitLength Then GroutVer = CBool(BinaryResources.GetInt(0))
            If Au.HasExternalPipe Then GroutVer = CBool(BinaryResources.GetInt(0))
            If Au.HasExternalRC Then GroutVer = CBool(BinaryResources.GetInt(0))
            If L.GeneralType = 0 Then If L.MyFins IsNot Nothing Then If L.MyFins.Count > BinaryResources.GetInt(1) Then GroutVer = CBool(BinaryResources.GetInt(0))
            ' m walks the stress points from the highest index downward, and each step pairs point
            ' m with its neighbour at m minus the step. ShaftPY(LI) therefore stores intervals in
            ' reverse stress-point order.
            For m = pileResults.StressPoints(i).Z.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(0) Step -1
                LI += BinaryResources.GetInt(0)
                Dim SL As Double = BinaryResources.GetDouble(8)
                Dim Sc As Double = BinaryResources.GetDouble(8)        'Local shear at a point 

                ShaftPY(LI).POS = Math.Sqrt((pileResults.StressPoints(i).X(m - BinaryResources.GetInt(0)) - XXt) ^ BinaryResources.GetDouble(11) + (pileResults.StressPoints(i).Z(m - BinaryResources.GetInt(0)) - ZXt) ^ BinaryResources.GetDouble(11) + (pileResults.StressPoints(i).Y(m - BinaryResources.GetInt(0)) - YXt) ^ BinaryResources.GetDouble(11))


                Dim OUTOFGROUTARE As Boolean = CBool(BinaryResources.GetInt(1))
                ' A segment beyond the last plate's position takes shaft friction over Perimeter
                ' and adds it to ShaftAXIAL. Other segments take cylinder friction and add it to
                ' CylAXIAL.
                If ShaftPY(LI).POS > PlatePY(LastPlate).POS Then
                    SL = BinaryResources.GetDouble(8)
                    ' With GroutVer set, Perimeter is rebuilt for each segment as a scaled sum of
                    ' the grout perimeters at the segment's two ends.
                    If GroutVer Then Dim N1 = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(i), m - BinaryResources.GetInt(0), Au, designSection, L) : Dim N2 = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(i), m, Au, designSection, L) : Perimeter = BinaryResources.GetDouble(17) * (N1 + N2)
                    SL = IntegrateStressPointsShaftFriction(pileResults.StressPoints(i), m - BinaryResources.GetInt(0), m, Perimeter, Sc)
                    ShaftAXIAL += SL
                Else
                    If GroutVer Then Dim N1 = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(i), m - BinaryResources.GetInt(0), Au, designSection, L) : Dim N2 = Return_ShaftGroutPerimeterAtPoint(pileResults.StressPoints(i), m, Au, designSection, L) : Perimeter = BinaryResources.GetDouble(17) * (N1 + N2)
                    SL = IntegrateStressPointsCylinderFriction(pileResults.StressPoints(i), m - BinaryResources.GetInt(0), m, Sc, designSection.ProjectInfo) : CylAXIAL += SL
                    OUTOFGROUTARE = CBool(BinaryResources.GetInt(0))
                End If
                AXIAL += SL
                CVAXIAL += Sc
                Dim Model As Double
                ' Every segment is initialised with its load SL. Only segments with a load above
                ' the threshold are then shaped, so the rest keep the initialised curve.
                PassPtoPYresponse(ShaftPY(LI), SL, NP, BinaryResources.GetDouble(478), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                If SL > BinaryResources.GetDouble(8) Then
                    ' The modulus comes from the layer model at the lower point and the effective
                    ' vertical stress at the neighbouring point. It is divided by a factor that
                    ' increases with the layer's Poisson ratio.
                    Model = EarthPressure.SoilModel_ReturnE(pileResults.StressPoints(i).SL(m), pileResults.StressPoints(i).SVeff(m - BinaryResources.GetInt(0)), BinaryResources.GetInt(1) <> 0) / BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + pileResults.StressPoints(i).SL(m).PoissonRatio)
                    'Create PY response for the pile
                    If OUTOFGROUTARE = 0 Then
                        ' OUTOFGROUTARE records which friction branch handled the segment. One arm
                        ' uses the grout, fin or shaft diameter, and the other uses the stress
                        ' points' D_Cylinder entry.
                        If GroutVer Then
                            ' The diameter at the point is the larger of the grout diameter and
                            ' the fin diameter, so fins widen the friction surface but never
                            ' narrow it.
                            Dim Dia1 As Double = Return_ShaftGroutDiameterAtPoint(pileResults.StressPoints(i), m, Au, designSection, L, Tens)
                            Dia1 = Math.Max(Dia1, pileResults.StressPoints(i).D_FINS(m))
                            Dim Perimeter1 = Dia1 / designSection.ProjectInfo.Span
                            SetPYresponse_ShaftFriction(ShaftPY(LI), Model, Perimeter, Perimeter1, PYMode, SL, Sc, designSection.ProjectInfo, L.MyPlates(BinaryResources.GetInt(1)).D, Rem_dn, Rem_c, pileResults.StressPoints(i).SL(m).Model, pileResults.StressPoints(i).SL(m).UseStrainSoftening, pileResults.StressPoints(i).SL(m), Perimeter1, AD, L)
                        Else
                            SetPYresponse_ShaftFriction(ShaftPY(LI), Model, Perimeter, Dia, PYMode, SL, Sc, designSection.ProjectInfo, L.MyPlates(BinaryResources.GetInt(1)).D, Rem_dn, Rem_c, pileResults.StressPoints(i).SL(m).Model, pileResults.StressPoints(i).SL(m).UseStrainSoftening, pileResults.StressPoints(i).SL(m), Dia, AD, L)
                        End If
                    Else
                        ' D_Cylinder is read with the segment counter LI, not the stress-point
                        ' index m. The perimeter here is built from that diameter and Span.
                        Dim myP As Double = pileResults.StressPoints(i).D_Cylinder(LI)
                        Dim myP1 As Double = BinaryResources.GetDouble(10) * myP * designSection.ProjectInfo.Span
                        SetPYresponse_ShaftFriction(ShaftPY(LI), Model, myP1, myP, PYMode, SL, Sc, designSection.ProjectInfo, L.MyPlates(BinaryResources.GetInt(1)).D, Rem_dn, Rem_c, pileResults.StressPoints(i).SL(m).Model, pileResults.StressPoints(i).SL(m).UseStrainSoftening, pileResults.StressPoints(i).SL(m), myP, AD, L)
                    End If
                End If

                ' Segments with no local shear keep the default zero stiffness in KAi.
                If Sc > BinaryResources.GetDouble(8) Then KAi(LI) = Kaxial_Shaft(i, Au, Sc, AD, designSection.ProjectInfo, AD.Settlement_IncludeCorrosion, BinaryResources.GetInt(0) <> 0, StressPointDistanceFromPileStart(L, pileResults.StressPoints(i), m - BinaryResources.GetInt(0)), L, pileResults)
            Next
            'Shaft Axialspring - End Bearing
            Dim KA As Double = Kaxial_Shaft(i, Au, L.Lfree, AD, designSection.ProjectInfo, AD.Settlement_IncludeCorrosion, BinaryResources.GetInt(0) <> 0, L.Lfree - BinaryResources.GetDouble(9), L, pileResults)
            ' ReDim Preserve shortens PlatePY and keeps only its leading entries. The combination
            ' step below therefore sees only the plate curve built above, even though positions
            ' were set for every plate.
            ReDim Preserve PlatePY(BinaryResources.GetInt(0) - 1)
            Dim P As Integer = BinaryResources.GetInt(21)
            Dim Yi() As Double
            ' SetYinputForPYresponse builds the common displacement steps Yi, with P points, from
            ' the plate and shaft curves. All curves are then evaluated at the same displacements
            ' during iteration.
            SetYinputForPYresponse(PlatePY, ShaftPY, P, Yi)
            ' Writes the combined load-settlement curve into pileResults.br(i), which the caller then
            ' trims.
            IterateSettlementsDetailedMethod(pileResults.PYresponse(i), PlatePY, ShaftPY, KAi, KA, Yi, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(71))

        End Sub
    End Class

End Module
