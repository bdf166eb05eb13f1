Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

#Region "General Geotechnical Capacity"

#Region "Principles of Geotechnical Engineering"
        ''' <summary>
        ''' Computes the ultimate geotechnical capacity of helix plate N from a CPT sounding. It
        ''' locates the plate in the CPT log, samples every log point inside a search window around
        ''' the plate, and turns each point's cone resistance into a unit capacity with the method
        ''' chosen by CPT_TipMethod. It reduces those values to one and multiplies by the plate area
        ''' Ah. A second window ending at the plate gives Qa_ref the same way. Both values are
        ''' stored in plateResults and written to the report, and the first is returned. If a window
        ''' does not fall on classified CPT points, Gamma_MQL or Gamma_MQS_E is used instead.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_CPT(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef N As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef analysisOptions As FlowBoundaryHelpers.AnalysisOptions,
                                                    ByRef boringData As BoringHelpers.Boring, ByRef CPTLayers As List(Of EarthPressure.SoilLayer2), ByRef analysis As SoilCodeDefaults.SoilCodeSet, ByRef Model As SummaryTableBuilder.DesignSection, ByRef AutomaticSoil As Boolean,
                                                   ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef CalcCPTTable As CptAnalysis.CptSounding, ByRef Qa_ref As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef RefText As String,
                                                   ByRef Gamma_MQL As Double, ByRef Gamma_MQS_E As Double, ByRef Gamma_MQS_P As Double, ByRef debug_file As MOD_Helical.Helical_Pile, ByRef sseSetting As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef project As CountryLookup.ProjectModel) As Double
            ' Holds the averaged soil modulus from the tip window. It is written to Esoil(N) only
            ' when Soil_EstimateE_FromSPT is set, and otherwise stays at the Double default.
            Dim EsSPT As Double
            ' Multiplies EsSPT when the shear modulus is taken from the Gamma_MQS_P ratio near the
            ' end of the method.
            Dim EsSPT_Shaft As Double
            ' Qa_ref is a ByRef output, so it is reset on entry; a value left by an earlier call
            ' must not survive into this plate's result.
            Qa_ref = BinaryResources.GetDouble(8)
            ' Placeholder instance; it is replaced by the soil returned from SoilAt_XYZ before any
            ' property is read.
            Dim DeepEx_PointSoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
            ' Reference pressure used to normalise cohesion. It starts from a resource constant
            ' and is replaced by the project's reference pressure when the unit-system index
            ' reaches the resource threshold.
            Dim Pa_ref As Double = BinaryResources.GetDouble(86)

            ' The unit-system comparison chooses which reference pressure applies. Projects below
            ' the threshold keep the constant set above.
            If Model.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                Pa_ref = CountryLookup.GeneralInfo().ReferencePressure
                CountryLookup.GeneralInfo()
            End If

            ' Soil properties at the plate's X and Z position, taken from the boring data and CPT
            ' layers. This soil supplies the Poisson ratio for Gsoil at the end and is also stored
            ' into MySL(N).
            DeepEx_PointSoil = UnitConversions.SoilAt_XYZ(N, plateResults.X, plateResults.Z, Model, boringData, CPTLayers, analysis, False, AutomaticSoil, False, False, project)
            ' Cohesion divided by Pa_ref gives a dimensionless value, so both unit systems produce
            ' the same number.
            Dim param1 As Double = DeepEx_PointSoil.Cohesion / Pa_ref
            ' The friction angle is scaled by the same resource ratio that is applied to the pile
            ' angle before every Math.Sin call in this method.
            Dim param2 As Double = DeepEx_PointSoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' MySL(N) is read again by tip methods 3, 6 and 7 for soil type, friction angle and
            ' undrained strength. Storing the point soil here is what gives those reads this
            ' plate's soil.
            Try
                ' If the assignment throws, for example because N is outside MySL, the exception
                ' is caught and ignored, and the calculation continues with whatever MySL(N)
                ' already held.
                plateResults.MySL(N) = DeepEx_PointSoil
            Catch ex As Exception

            End Try

            ' Pore pressure at pile point:
            FlowBoundaryHelpers.Water_UatXYZ(N, Model, plateResults.X, plateResults.Z, BinaryResources.GetDouble(8), Model.ProjectInfo)
            Dim NEL As Integer
            ' NEL is filled by reference with the water elevation data at the plate's X position.
            FlowBoundaryHelpers.Water_EL(N, plateResults.X, Model, NEL)
            ' Water head above pile tip

            ' capacity _____________________________________________________________________________________________________
            Dim EndSearchfromTip As Double = BinaryResources.GetDouble(11)

            ' EndSearchfromTip is a multiple of the plate diameter. Helical piles use a different
            ' resource multiplier than other piles, and the start distance copies whichever value
            ' applies, so the window starts out symmetric.
            If debug_file.IsHelical() = True Then EndSearchfromTip = BinaryResources.GetDouble(83)
            ' Start and end distances begin equal. Search method 0 keeps this symmetric window;
            ' methods 1 and 2 overwrite one or both values.
            Dim StartSearchfromTip As Double = EndSearchfromTip
            Dim TipSearchValid As Boolean = False
            Dim ShaftSearchValid As Boolean = False

            ' Elevation of the first layer of the boring that this design section refers to.
            Dim Zmax As Double = project.Borings(Model.BoringIndex).Layers(1).EL
            ' Elevation of the plate, kept separately from plateResults.Z.
            Dim z_Pile_tip As Double = plateResults.Z

            ' Chooses how far the tip window reaches above and below the plate. Method 0 keeps the
            ' diameter multiples set above, method 1 reads both distances from the settings, and
            ' method 2 derives them from the Eslami and Fellenius depths.
            Select Case sseSetting.CPT_TipSearchMethod
                Case 0 ' Use pile width to search

                Case 1
                    StartSearchfromTip = sseSetting.CPT_SearchD_aboveTip ' m
                    EndSearchfromTip = sseSetting.CPT_SearchD_belowTip ' m

                Case 2 ' include Fellenius & Eslami (+EGS 2019)
                    ' Depth of the plate below the ground surface at the plate's X position.
                    Dim z_ground = SurfaceCalculations.Y_SurfaceGeneral(N, plateResults.X, Model) - plateResults.Z
                    ' Depth of the plate below the top of the boring, which is the depth datum the
                    ' CPT log searches use.
                    Dim z_Tip = boringData.EL(1) - plateResults.Z
                    Dim _z1 As Double
                    Dim _z2 As Double
                    ' Fills _z1 and _z2 by reference with the Eslami and Fellenius depths above
                    ' and below the tip, for this sounding and plate.
                    GetCPT_EslamiFellenius_DepthAboveAndBelowTip(CalcCPTTable, plateResults, Model.ProjectInfo, z_Tip, _z1, _z2, debug_file)
                    ' Turns the upper depth into a multiple of the plate diameter, so the shared
                    ' code below can scale it back by D times Span. Worked example: z_ground 10,
                    ' _z1 8, z_Tip 12 and D·Span 0.5 give (10 − min(8, 12)) / 0.5 = 4 diameters.
                    StartSearchfromTip = (z_ground - Math.Min(_z1, z_Tip)) / (plateResults.D * Model.ProjectInfo.Span)
                    ' The lower depth is expressed in the same diameter units as the upper one.
                    ' The subtraction is reversed because _z2 lies below the ground reference.
                    EndSearchfromTip = (_z2 - z_ground) / (plateResults.D * Model.ProjectInfo.Span)

            End Select

            ' search tip of pile
            Dim TopSearchTipDepth As Double = Math.Max(boringData.EL(1) - plateResults.Z - plateResults.D * Model.ProjectInfo.Span * StartSearchfromTip, BinaryResources.GetDouble(69))

            ' The search distance below the plate, in length units, is the chosen multiple times
            ' the plate diameter times Span. It is reused later to size the shaft window above the
            ' plate.
            Dim BottomSearchTipDepth As Double = plateResults.D * Model.ProjectInfo.Span * EndSearchfromTip
            ' Depth of the bottom of the tip window. It is the plate depth plus the search
            ' distance projected by the absolute sine of the scaled pile angle, so an inclined
            ' pile reaches less far vertically than its axial distance.
            Dim Tip_helix_z As Double = boringData.EL(1) - plateResults.Z + BottomSearchTipDepth * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))

            ' Index of the CPT log point at each end of the window. A negative index means the
            ' depth lies outside the sounding.
            Dim SoilHeight_Index1 As Integer = CalcCPTTable.FindIndexAtDepth(TopSearchTipDepth)
            Dim SoilHeight_Index2 As Integer = CalcCPTTable.FindIndexAtDepth(Tip_helix_z)

            ' The window is valid only when both ends fall inside the log and both end points
            ' carry a positive SBTn classification. For example, indices 12 and 15 with SBTn 3 and
            ' 6 pass, while an end index of −1 or an SBTn of 0 sends the calculation to the
            ' Gamma_MQL fallback.
            If SoilHeight_Index2 < 0 = False And SoilHeight_Index1 < 0 = False Then
                If CalcCPTTable.LogPoints(SoilHeight_Index1).SBTn > 0 And CalcCPTTable.LogPoints(SoilHeight_Index2).SBTn > 0 Then
                    TipSearchValid = True
                End If
            End If

            Dim A_Tip_U_Subtip() As Double

            Dim Qult_helix As Double

            If TipSearchValid = True Then
                ' The span of log indices sizes every per-point array. Indices 12 to 15 give
                ' tip_subnum 3, so each array has 4 slots, and the loops fill them with the
                ' counter tip running from 0 to 3.
                Dim tip_subnum As Integer = SoilHeight_Index2 - SoilHeight_Index1

                Dim Su_tip_SubTips() As Double
                ReDim A_Tip_U_Subtip(tip_subnum)
                ReDim Su_tip_SubTips(tip_subnum)

                Dim E_tip_SubTips() As Double
                Dim OCR_tip_SubTips() As Double
                ReDim E_tip_SubTips(tip_subnum)

                ReDim OCR_tip_SubTips(tip_subnum)

                ' Methods 0, 1, 2 and 4 share one pattern. Each log point gets a unit capacity;
                ' the minimum, the maximum and the mean (geometric when CPT_TipUseGeometricAverage
                ' is set) are combined by the percent setting, and the result is multiplied by Ah.
                ' Methods 3, 6 and 7 instead scan several windows below the plate and keep the
                ' smallest result.
                Select Case sseSetting.CPT_TipMethod
                    Case 0, 1 ' Average and geometric average
                        Dim Gof As New LpclModule.LpclPile
                        Dim tip As Integer = -1
                        Dim SoilType As Integer

                        ' Walks the log points from top to bottom of the window. tip is a separate
                        ' zero-based counter because the log indices start at SoilHeight_Index1,
                        ' not at 0.
                        For subtip = SoilHeight_Index1 To SoilHeight_Index2
                            tip += 1
                            ' Maps the point's SBTn class to the general soil type that the
                            ' unit-capacity routine expects.
                            SoilType = CalcCPTTable.LogPoints(subtip).ReturnGeneralSoilType(CalcCPTTable.LogPoints(subtip).SBTn)
                            ' Unit capacity for this point from its correlated cone resistance and
                            ' soil type.
                            A_Tip_U_Subtip(tip) = Gof.Return_qUlt(CalcCPTTable.LogPoints(subtip).Correlations.ConeResistance, SoilType, Model.ProjectInfo)
                            ' Modulus and OCR are gathered only when their estimate settings are
                            ' on. Slots that are not filled stay 0, and those zeros still enter
                            ' the averages taken after the Select.
                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                E_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanEs
                            End If
                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                OCR_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanOCR
                            End If
                        Next
                        Dim a_tip_min As Double
                        ' The minimum and maximum bound the final unit value, so a single very
                        ' soft or very stiff point cannot push the result outside the sampled
                        ' range.
                        a_tip_min = GeometryHelpers.Array_FindMin(A_Tip_U_Subtip)  ' first gather the minimum value
                        Dim A_tip_max As Double
                        A_tip_max = GeometryHelpers.Array_FindMax(A_Tip_U_Subtip)

                        ' The arithmetic mean is computed first and replaced by the geometric mean
                        ' only when that setting is on.
                        Qult_helix = GeometryHelpers.Array_FindAverage(A_Tip_U_Subtip)
                        If sseSetting.CPT_TipUseGeometricAverage = True Then
                            Qult_helix = GeometryHelpers.Array_FindGeometricAverage(A_Tip_U_Subtip)
                        End If

                        ' Passes the minimum, the central value and the maximum, together with
                        ' CPT_fs_PercentToUpper, to ReturnValBetweenLowAveHigh, which gives the
                        ' unit capacity used for the plate.
                        Qult_helix = GeometryHelpers.ReturnValBetweenLowAveHigh(a_tip_min, Qult_helix, A_tip_max, sseSetting.CPT_fs_PercentToUpper)

                        ' Unit capacity times helix plate area gives the plate's force capacity.
                        Qult_helix = Qult_helix * plateResults.Ah

                    Case 2 ' Lee 1988

                        ' Same sampling and reduction as methods 0 and 1, but the per-point
                        ' routine uses the pile installation method and the percent setting
                        ' instead of the soil type.
                        Dim Gof As New FhwaGec8Module.FhwaGec8Pile

                        Dim tip As Integer = -1
                        Dim SoilType As Integer

                        For subtip = SoilHeight_Index1 To SoilHeight_Index2

                            tip += 1

                            ' The soil type computed here does not enter this method's per-point
                            ' call below.
                            SoilType = CalcCPTTable.LogPoints(subtip).ReturnGeneralSoilType(CalcCPTTable.LogPoints(subtip).SBTn)

                            A_Tip_U_Subtip(tip) = Gof.Return_qUlt(debug_file.PileInstallMethod, CalcCPTTable.LogPoints(subtip).Correlations.ConeResistance, Model.ProjectInfo, sseSetting.CPT_fs_PercentToUpper)
                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                E_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanEs
                            End If
                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                OCR_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanOCR
                            End If
                        Next
                        Dim a_tip_min As Double
                        a_tip_min = GeometryHelpers.Array_FindMin(A_Tip_U_Subtip)  ' first gather the minimum value
                        Dim A_tip_max As Double
                        A_tip_max = GeometryHelpers.Array_FindMax(A_Tip_U_Subtip)

                        Qult_helix = GeometryHelpers.Array_FindAverage(A_Tip_U_Subtip)
                        If sseSetting.CPT_TipUseGeometricAverage = True Then
                            Qult_helix = GeometryHelpers.Array_FindGeometricAverage(A_Tip_U_Subtip)
                        End If

                        Qult_helix = GeometryHelpers.ReturnValBetweenLowAveHigh(a_tip_min, Qult_helix, A_tip_max, sseSetting.CPT_fs_PercentToUpper)
                        Qult_helix = Qult_helix * plateResults.Ah

                    Case 3 ' Projecte Eslami Fellenius qult

                        ' Methods 3, 6 and 7 use the pile and bell diameters in length units, so
                        ' both are multiplied by Span.
                        Dim Gof As New PileCapacityCalculations.PileCapacity
                        Dim pile_Diamter As Double = plateResults.D * Model.ProjectInfo.Span
                        ' Reads the bell diameter by property name through CallByName from the
                        ' non-helical section referenced by the first Li entry. The result is
                        ' converted with CDbl.
                        Dim Bell_Diamter As Double = CDbl(CallByName(CountryLookup.NonHelicalSections()(debug_file.Li(0).NonHelicalIndex), TextDecoder.Decode("", 57389), CallType.Get))
                        Bell_Diamter *= Model.ProjectInfo.Span

                        ' RuptHeight starts at a resource constant and takes the belled height
                        ' only for a belled caisson. A helical pile always resets it, whatever the
                        ' caisson flag says.
                        Dim RuptHeight As Double = BinaryResources.GetDouble(8)
                        If helicalPile.UseBelledCaisson = True Then
                            RuptHeight = helicalPile.BelledHeight
                        End If
                        If debug_file.IsHelical() Then
                            RuptHeight = BinaryResources.GetDouble(8)
                        End If
                        ' Depth of the plate below the surface at its X position. It is the fixed
                        ' top of every window scanned below.
                        Dim Zhelix_top As Double = SurfaceCalculations.Y_SurfaceGeneral(N, plateResults.X, Model) - plateResults.Z
                        Dim SoilHeight_Index As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_top)

                        Dim N_tip_eq As Integer = -1
                        ' Embedded length (fixed plus free) divided by pile diameter, passed to
                        ' the capacity routine as a slenderness ratio.
                        Dim Lf_D As Double = (debug_file.Lfix + debug_file.Lfree) / pile_Diamter
                        Dim Tip_Qults() As Double
                        ' The scan runs only when the plate lies below the first log point.
                        ' Otherwise Qult_helix keeps its Double default of 0 for this method.
                        If SoilHeight_Index > 0 Then
                            Dim qt_average_deep As Double
                            Dim qt_low_value As Double
                            Dim qt_average_value As Double
                            Dim Zhelix_deep As Double
                            Dim Zhelix_deep_index As Integer

                            ' Zone above the plate, a resource multiple of the diameter projected
                            ' by the absolute sine of the angle, and clamped at a floor. Its mean
                            ' qt is computed once and reused for every window below.
                            Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top - BinaryResources.GetDouble(93) * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                            Zhelix_deep_index = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)
                            CalcCPTTable.Findaverage_qt(Zhelix_deep, Zhelix_top, qt_average_deep)

                            Dim i As Double
                            ' Each step of i makes a window from the plate down to i diameters
                            ' below it, projected by the angle. Every window where both the lowest
                            ' and the average qt are found adds one candidate to Tip_Qults, which
                            ' is grown with ReDim Preserve.
                            For i = BinaryResources.GetDouble(2) To BinaryResources.GetDouble(15) Step BinaryResources.GetDouble(16)

                                Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top + i * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                                Dim Zhelix_deep_index_test As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)

                                ' Both the window's bottom index and the upper zone's index must
                                ' lie inside the log. The upper index is computed once before the
                                ' loop, so an invalid upper zone rejects every window.
                                If Zhelix_deep_index_test < 0 = False And Zhelix_deep_index < 0 = False Then

                                    ' Findlow_qt and Findaverage_qt return False when they cannot
                                    ' evaluate the range. Both must succeed before a candidate is
                                    ' added.
                                    Dim qt_lowest As Boolean = CalcCPTTable.Findlow_qt(Zhelix_top, Zhelix_deep, qt_low_value)
                                    Dim qt_average_upper As Boolean = CalcCPTTable.Findaverage_qt(Zhelix_top, Zhelix_deep, qt_average_value)

                                    If qt_lowest = True And qt_average_upper = True Then
                                        N_tip_eq += 1
                                        ReDim Preserve Tip_Qults(N_tip_eq)
                                        ' Each candidate combines the lowest and average qt below
                                        ' the plate with the mean qt above it. It also uses the
                                        ' soil type and scaled friction angle stored in MySL(N),
                                        ' the slenderness ratio, and the bell geometry.
                                        Tip_Qults(N_tip_eq) = Gof.Return_qUlt(debug_file.PileInstallMethod, plateResults.MySL(N).SoilType, qt_low_value, qt_average_value,
                                                                              qt_average_deep, Model.ProjectInfo, plateResults.MySL(N).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), Lf_D, RuptHeight, Bell_Diamter, pile_Diamter)

                                    End If
                                End If

                            Next

                            ' Modulus and OCR come from the same log range as the tip window
                            ' checked earlier, not from the scanned windows, so the arrays sized
                            ' by tip_subnum fit exactly.
                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2

                                    N_tip_eq += 1

                                    E_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanEs
                                Next
                                EsSPT = GeometryHelpers.Array_FindAverage(E_tip_SubTips)
                            End If

                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2
                                    N_tip_eq += 1
                                    OCR_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanOCR
                                Next
                            End If

                            ' The smallest candidate governs. Worked example: windows giving 4000,
                            ' 3500 and 3800 result in 3500 times Ah.
                            Qult_helix = GeometryHelpers.Array_FindMin(Tip_Qults) * plateResults.Ah

                        Else
                        End If

                    Case 4 ' Projecte Eslami Fellenius sigma x Nc x Ac

                        ' Same sampling and reduction as methods 0 and 1. The per-point routine
                        ' also receives the installation method.
                        Dim Gof As New LcpcModule.LcpcPile

                        Dim tip As Integer = -1
                        Dim SoilType As Integer

                        For subtip = SoilHeight_Index1 To SoilHeight_Index2

                            tip += 1

                            SoilType = CalcCPTTable.LogPoints(subtip).ReturnGeneralSoilType(CalcCPTTable.LogPoints(subtip).SBTn)

                            A_Tip_U_Subtip(tip) = Gof.Return_Qult(debug_file.PileInstallMethod, CalcCPTTable.LogPoints(subtip).Correlations.ConeResistance, SoilType, Model.ProjectInfo)

                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                E_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanEs
                            End If

                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                OCR_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanOCR
                            End If

                        Next
                        Dim a_tip_min As Double
                        a_tip_min = GeometryHelpers.Array_FindMin(A_Tip_U_Subtip)  ' first gather the minimum value
                        Dim A_tip_max As Double
                        A_tip_max = GeometryHelpers.Array_FindMax(A_Tip_U_Subtip)

                        Qult_helix = GeometryHelpers.Array_FindAverage(A_Tip_U_Subtip)
                        If sseSetting.CPT_TipUseGeometricAverage = True Then
                            Qult_helix = GeometryHelpers.Array_FindGeometricAverage(A_Tip_U_Subtip)
                        End If

                        Qult_helix = GeometryHelpers.ReturnValBetweenLowAveHigh(a_tip_min, Qult_helix, A_tip_max, sseSetting.CPT_fs_PercentToUpper)
                        Qult_helix = Qult_helix * plateResults.Ah

                    Case 5 ' Lehane 2017

                        ' Method 5 takes its window from the Eslami and Fellenius depths, computed
                        ' here about the ground depth, and turns the geometric mean of the cone
                        ' resistance into a capacity.
                        Dim GOf As New CapacityFormulas.ShaftCapacity
                        Dim z_ground = SurfaceCalculations.Y_SurfaceGeneral(N, plateResults.X, Model) - plateResults.Z
                        Dim Ztop As Double
                        Dim Zbottom As Double
                        GetCPT_EslamiFellenius_DepthAboveAndBelowTip(CalcCPTTable, plateResults, Model.ProjectInfo, z_ground, Ztop, Zbottom, debug_file)

                        Dim SoilHeight_Index_Top As Integer = CalcCPTTable.FindIndexAtDepth(Ztop)
                        Dim SoilHeight_Index_Bot As Integer = CalcCPTTable.FindIndexAtDepth(Zbottom)

                        ' If either end of that window lies outside the log, Qult_helix keeps its
                        ' Double default of 0.
                        If SoilHeight_Index_Top < 0 = False And SoilHeight_Index_Bot < 0 = False Then

                            ' The window has its own index span, so the modulus and OCR arrays are
                            ' re-dimensioned to it. The tip_subnum sizing no longer applies.
                            Dim Ni As Integer = SoilHeight_Index_Bot - SoilHeight_Index_Top
                            Dim su() As Double
                            Dim Ztipsu() As Double
                            ReDim su(Ni)
                            ReDim Ztipsu(Ni)
                            ReDim E_tip_SubTips(Ni)
                            ReDim OCR_tip_SubTips(Ni)

                            Dim tip As Integer = -1

                            For subtip = SoilHeight_Index_Top To SoilHeight_Index_Bot
                                tip += 1
                                ' Cone resistance is collected here, and its geometric mean is the
                                ' input to the capacity routine.
                                su(tip) = CalcCPTTable.LogPoints(subtip).Correlations.ConeResistance
                                ' The end depth of each log point is recorded beside its cone
                                ' resistance.
                                Ztipsu(tip) = CalcCPTTable.LogPoints(subtip).EndDepth

                                If sseSetting.Soil_EstimateE_FromSPT = True Then
                                    E_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanEs
                                End If

                                If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                    OCR_tip_SubTips(tip) = CalcCPTTable.LogPoints(subtip).MeanOCR
                                End If
                            Next
                            ' A geometric mean damps isolated high cone readings more than an
                            ' arithmetic mean would.
                            Dim su_av As Double = GeometryHelpers.Array_FindGeometricAverage(su)
                            ' The capacity routine also takes the side-friction method setting and
                            ' the plate diameter D (not scaled by Span).
                            Qult_helix = GOf.Return_Qult(su_av, sseSetting.CPT_fsSideMethod, plateResults.D, Model.ProjectInfo)

                            Qult_helix = Qult_helix * plateResults.Ah

                        Else
                        End If

                    Case 6 ' Duan Liu

                        ' Same window scan as method 3. Each candidate uses the soil type, the
                        ' lowest qt, the percent setting, the plate depth and
                        ' plateResults.V_SVE(N); the mean qt above the plate is computed but does
                        ' not enter this call.
                        Dim Gof As New PileCapacityStatic.PileCapacityCalculator
                        Dim pile_Diamter As Double = plateResults.D * Model.ProjectInfo.Span
                        Dim Bell_Diamter As Double = CDbl(CallByName(CountryLookup.NonHelicalSections()(debug_file.Li(0).NonHelicalIndex), TextDecoder.Decode("", 57389), CallType.Get))
                        Bell_Diamter *= Model.ProjectInfo.Span

                        Dim RuptHeight As Double = BinaryResources.GetDouble(8)
                        If helicalPile.UseBelledCaisson = True Then
                            RuptHeight = helicalPile.BelledHeight
                        End If
                        If debug_file.IsHelical() Then
                            RuptHeight = BinaryResources.GetDouble(8)
                        End If
                        Dim Zhelix_top As Double = SurfaceCalculations.Y_SurfaceGeneral(N, plateResults.X, Model) - plateResults.Z
                        Dim SoilHeight_Index As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_top)

                        Dim N_tip_eq As Integer = -1
                        Dim Lf_D As Double = (debug_file.Lfix + debug_file.Lfree) / pile_Diamter
                        Dim Tip_Qults() As Double
                        If SoilHeight_Index > 0 Then
                            Dim qt_average_deep As Double
                            Dim qt_low_value As Double
                            Dim qt_average_value As Double
                            Dim Zhelix_deep As Double
                            Dim Zhelix_deep_index As Integer

                            Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top - BinaryResources.GetDouble(93) * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                            Zhelix_deep_index = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)
                            CalcCPTTable.Findaverage_qt(Zhelix_deep, Zhelix_top, qt_average_deep)

                            Dim i As Double
                            For i = BinaryResources.GetDouble(2) To BinaryResources.GetDouble(15) Step BinaryResources.GetDouble(16)

                                Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top + i * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                                Dim Zhelix_deep_index_test As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)

                                If Zhelix_deep_index_test < 0 = False And Zhelix_deep_index < 0 = False Then

                                    Dim qt_lowest As Boolean = CalcCPTTable.Findlow_qt(Zhelix_top, Zhelix_deep, qt_low_value)
                                    Dim qt_average_upper As Boolean = CalcCPTTable.Findaverage_qt(Zhelix_top, Zhelix_deep, qt_average_value)

                                    If qt_lowest = True And qt_average_upper = True Then
                                        N_tip_eq += 1
                                        ReDim Preserve Tip_Qults(N_tip_eq)
                                        ' Only the lowest qt of each window enters this method's
                                        ' capacity, so the upper-average result serves just as a
                                        ' success check here.
                                        Tip_Qults(N_tip_eq) = Gof.Return_Qult(plateResults.MySL(N).SoilType, qt_low_value, Model.ProjectInfo, sseSetting.CPT_fs_PercentToUpper, Zhelix_top, plateResults.V_SVE(N))

                                    End If
                                End If

                            Next

                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2

                                    N_tip_eq += 1

                                    E_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanEs
                                Next
                                EsSPT = GeometryHelpers.Array_FindAverage(E_tip_SubTips)
                            End If

                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2
                                    N_tip_eq += 1
                                    OCR_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanOCR
                                Next
                            End If

                            Qult_helix = GeometryHelpers.Array_FindMin(Tip_Qults) * plateResults.Ah

                        Else
                        End If
                    ' Same window scan as method 3, using the shared static routine. It adds clay
                    ' detection, the tip depth and the undrained strength.
                    Case 7 '  Lehane

                        Dim pile_Diamter As Double = plateResults.D * Model.ProjectInfo.Span
                        Dim Bell_Diamter As Double = CDbl(CallByName(CountryLookup.NonHelicalSections()(debug_file.Li(0).NonHelicalIndex), TextDecoder.Decode("", 57389), CallType.Get))
                        Bell_Diamter *= Model.ProjectInfo.Span

                        Dim RuptHeight As Double = BinaryResources.GetDouble(8)
                        If helicalPile.UseBelledCaisson = True Then
                            RuptHeight = helicalPile.BelledHeight
                        End If
                        If debug_file.IsHelical() Then
                            RuptHeight = BinaryResources.GetDouble(8)
                        End If
                        Dim Zhelix_top As Double = SurfaceCalculations.Y_SurfaceGeneral(N, plateResults.X, Model) - plateResults.Z

                        Dim SoilHeight_Index As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_top)
                        Dim N_tip_eq As Integer = -1
                        Dim Lf_D As Double = (debug_file.Lfix + debug_file.Lfree) / pile_Diamter
                        ' DoBell and DoDefrene are fixed flags passed straight to the capacity
                        ' routine.
                        Dim DoBell As Boolean = True
                        Dim DoDefrene As Boolean = False
                        Dim Tip_Qults() As Double
                        If SoilHeight_Index > 0 Then
                            Dim qt_average_deep As Double
                            Dim qt_low_value As Double
                            Dim qt_average_value As Double
                            Dim Zhelix_deep As Double
                            Dim Zhelix_deep_index As Integer

                            Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top - BinaryResources.GetDouble(93) * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                            Zhelix_deep_index = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)
                            CalcCPTTable.Findaverage_qt(Zhelix_deep, Zhelix_top, qt_average_deep)
                            ' End depth of the log point at the plate, passed as the tip depth.
                            Dim Tip_depth As Double = CalcCPTTable.LogPoints(SoilHeight_Index).EndDepth
                            ' The tip counts as clay when the log point at the plate has a
                            ' positive mean undrained strength. That strength is then passed on as
                            ' su_tip.
                            Dim tip_clay As Boolean = False
                            Dim su_tip As Double = BinaryResources.GetDouble(8)
                            If SoilHeight_Index >= 0 Then
                                su_tip = CalcCPTTable.LogPoints(SoilHeight_Index).MeanSu
                                If su_tip > BinaryResources.GetDouble(8) Then
                                    tip_clay = True
                                End If
                            Else ' pile tips in first layer
                                ' When the plate is above the log, the point soil stored in
                                ' MySL(N) decides instead: soil type 0 supplies its undrained
                                ' strength and marks the tip as clay.
                                If plateResults.MySL(N).SoilType = 0 Then
                                    su_tip = plateResults.MySL(N).UndrainedShearStrength
                                    tip_clay = True
                                End If
                            End If

                            Dim i As Double
                            For i = BinaryResources.GetDouble(2) To BinaryResources.GetDouble(15) Step BinaryResources.GetDouble(16)

                                Zhelix_deep = Math.Max(BinaryResources.GetDouble(8), Zhelix_top + i * pile_Diamter * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                                Dim Zhelix_deep_index_test As Integer = CalcCPTTable.FindIndexAtDepth(Zhelix_deep)

                                If Zhelix_deep_index_test < 0 = False And Zhelix_deep_index < 0 = False Then

                                    Dim qt_lowest As Boolean = CalcCPTTable.Findlow_qt(Zhelix_top, Zhelix_deep, qt_low_value)
                                    Dim qt_average_upper As Boolean = CalcCPTTable.Findaverage_qt(Zhelix_top, Zhelix_deep, qt_average_value)

                                    If qt_lowest = True And qt_average_upper = True Then
                                        N_tip_eq += 1
                                        ReDim Preserve Tip_Qults(N_tip_eq)
                                        ' Each candidate uses the clay flag and su_tip together
                                        ' with the qt values, geometry, percent setting and
                                        ' belled-caisson flag.
                                        Tip_Qults(N_tip_eq) = PileResistanceTables.PileResistanceCalculator.Return_qUlt(debug_file.PileInstallMethod, tip_clay, qt_low_value, qt_average_value,
                                                                                    qt_average_deep, Model.ProjectInfo, plateResults.MySL(N).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), Lf_D, RuptHeight, Bell_Diamter, pile_Diamter, DoBell, DoDefrene,
                                                                                    sseSetting.CPT_fs_PercentToUpper, Tip_depth, helicalPile.UseBelledCaisson, su_tip, False)
                                    End If
                                End If

                            Next

                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2

                                    N_tip_eq += 1

                                    E_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanEs
                                Next

                                EsSPT = GeometryHelpers.Array_FindAverage(E_tip_SubTips)
                            End If

                            If sseSetting.Soil_EstimateOCR_FromSPT = True Then
                                N_tip_eq = -1
                                For tip = SoilHeight_Index1 To SoilHeight_Index2
                                    N_tip_eq += 1
                                    OCR_tip_SubTips(N_tip_eq) = CalcCPTTable.LogPoints(tip).MeanOCR
                                Next
                            End If

                            ' As in methods 3 and 6, the weakest window candidate times the plate
                            ' area is the plate capacity.
                            Qult_helix = GeometryHelpers.Array_FindMin(Tip_Qults) * plateResults.Ah

                        End If

                End Select ' Select Case
                ' For every method the modulus is averaged again over whatever the array holds, so
                ' unfilled zero slots lower the average. The Nothing check covers paths that never
                ' dimensioned the array.
                If sseSetting.Soil_EstimateE_FromSPT = True And E_tip_SubTips IsNot Nothing Then
                    EsSPT = GeometryHelpers.Array_FindAverage(E_tip_SubTips)
                End If

                ' The averaged OCR is written back into the plate's soil record MySL(N).
                If sseSetting.Soil_EstimateOCR_FromSPT = True And OCR_tip_SubTips IsNot Nothing Then
                    plateResults.MySL(N).OCR = GeometryHelpers.Array_FindAverage(OCR_tip_SubTips)
                End If

            Else

                ' If the tip window does not fall on classified CPT points, the supplied Gamma_MQL
                ' becomes the plate capacity unchanged.
                Qult_helix = Gamma_MQL

            End If

            ' Search shaft for weaker layer than helix vertical line

            SoilHeight_Index2 = CalcCPTTable.FindIndexAtDepth(boringData.EL(1) - plateResults.Z)

            ' The second window ends at the plate and reaches upward by the same projected search
            ' distance used below it.
            Tip_helix_z = boringData.EL(1) - plateResults.Z - BottomSearchTipDepth * Math.Abs(Math.Sin(debug_file.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            ' The top depth is clamped at a resource floor so the window never starts above the
            ' sounding's first depth.
            Tip_helix_z = Math.Max(Tip_helix_z, BinaryResources.GetDouble(1))
            ' The top index is taken at the clamped depth; SoilHeight_Index2 above holds the index
            ' at the plate.
            SoilHeight_Index1 = CalcCPTTable.FindIndexAtDepth(Tip_helix_z)

            ' This window uses the same validity test as the tip window: both ends inside the log
            ' and both end points with a positive SBTn.
            If SoilHeight_Index2 < 0 = False And SoilHeight_Index1 < 0 = False Then
                If CalcCPTTable.LogPoints(SoilHeight_Index1).SBTn > 0 And CalcCPTTable.LogPoints(SoilHeight_Index2).SBTn > 0 Then
                    ShaftSearchValid = True
                End If
            End If

            Dim Nsu As Integer
            Dim tip_su() As Double
            Dim tip_Ztipsu() As Double
            If ShaftSearchValid = True Then
                ' Nsu is never set, so these arrays get its default size of one slot.
                ReDim tip_su(Nsu)
                ReDim tip_Ztipsu(Nsu)
                ' Span of the window indices. Indices 20 to 24 give 4, so each shaft array has 5
                ' slots.
                Dim Nsoiltp As Integer = SoilHeight_Index2 - SoilHeight_Index1
                Dim Shaft_Qult() As Double
                Dim Shaft_OCR() As Double
                Dim Shaft_Es() As Double
                ReDim Shaft_Qult(Nsoiltp)
                ReDim Shaft_OCR(Nsoiltp)
                ReDim Shaft_Es(Nsoiltp)
                ' The same method setting chooses the per-point routine. Only methods 0, 1 and 2
                ' compute a value here, using a plain arithmetic mean without the minimum and
                ' maximum blend.
                Select Case sseSetting.CPT_TipMethod
                    Case 0, 1 ' Average and geometric average
                        Dim Gof As New LpclModule.LpclPile
                        Dim shaft As Integer = -1
                        Dim SoilType As Integer

                        For subshaft = SoilHeight_Index1 To SoilHeight_Index2
                            shaft += 1
                            SoilType = CalcCPTTable.LogPoints(subshaft).ReturnGeneralSoilType(CalcCPTTable.LogPoints(subshaft).SBTn)
                            ' Unit capacity per point from cone resistance and soil type, as in
                            ' the tip window for methods 0 and 1.
                            Shaft_Qult(shaft) = Gof.Return_qUlt(CalcCPTTable.LogPoints(subshaft).Correlations.ConeResistance, SoilType, Model.ProjectInfo)
                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                Shaft_Es(shaft) = CalcCPTTable.LogPoints(subshaft).MeanEs
                            End If
                        Next
                        ' The mean unit capacity over the window times the plate area gives
                        ' Qa_ref.
                        Qa_ref = GeometryHelpers.Array_FindAverage(Shaft_Qult) * plateResults.Ah

                    Case 2 ' Lee 1988
                        Dim Gof As New FhwaGec8Module.FhwaGec8Pile
                        Dim shaft As Integer = -1

                        For subshaft = SoilHeight_Index1 To SoilHeight_Index2
                            shaft += 1
                            ' Return value is discarded; the per-point call below does not take a
                            ' soil type.
                            CalcCPTTable.LogPoints(subshaft).ReturnGeneralSoilType(CalcCPTTable.LogPoints(subshaft).SBTn)
                            Shaft_Qult(shaft) = Gof.Return_qUlt(debug_file.PileInstallMethod, CalcCPTTable.LogPoints(subshaft).Correlations.ConeResistance, Model.ProjectInfo, sseSetting.CPT_fs_PercentToUpper)
                            If sseSetting.Soil_EstimateE_FromSPT = True Then
                                Shaft_Es(shaft) = CalcCPTTable.LogPoints(subshaft).MeanEs
                            End If
                        Next
                        Qa_ref = GeometryHelpers.Array_FindAverage(Shaft_Qult) * plateResults.Ah

                    Case 3 ' Projecte Eslami Fellenius qult
                        ' Method 3 and every other method set Qa_ref to a resource constant
                        ' instead of sampling the log.
                        Qa_ref = BinaryResources.GetDouble(8)

                    Case Else
                        Qa_ref = BinaryResources.GetDouble(8)

                End Select ' Select Case sseSetting.CPT_TipMethod

            Else
                ' If the window above the plate is invalid, the supplied Gamma_MQS_E becomes
                ' Qa_ref.
                Qa_ref = Gamma_MQS_E

            End If

            ' Add to soil profile
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61256), RefText & TextDecoder.Decode("", 61824), TextDecoder.Decode("", 63062), TextDecoder.Decode("", 60544), TextDecoder.Decode("", 63674), TextDecoder.Decode("", 58399),
                                                       CStr(Math.Round(Qult_helix, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)

            ' Second report line, built the same way as the first but with a different label
            ' suffix, showing Qa_ref rounded to the resource digit count.
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61256), RefText & TextDecoder.Decode("", 59360), TextDecoder.Decode("", 63062), TextDecoder.Decode("", 61930), TextDecoder.Decode("", 63674), TextDecoder.Decode("", 58399),
                                                       CStr(Math.Round(Qa_ref, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)

            ' Modulus results are written only when estimation from soundings is on; otherwise
            ' Esoil and Gsoil keep their earlier values.
            If sseSetting.Soil_EstimateE_FromSPT = True Then
                plateResults.Esoil(N) = EsSPT
                ' When Gamma_MQS_P is above the threshold, the shear modulus is the ratio
                ' EsSPT_Shaft times EsSPT over Gamma_MQS_P. Otherwise it is EsSPT divided by a
                ' resource constant times a resource constant plus the point soil's Poisson ratio.
                If Gamma_MQS_P > BinaryResources.GetDouble(8) Then
                    plateResults.Gsoil(N) = EsSPT_Shaft * EsSPT / Gamma_MQS_P
                Else
                    plateResults.Gsoil(N) = EsSPT / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + DeepEx_PointSoil.PoissonRatio))
                End If
            End If

            ' Both capacities are stored per plate index N, so the caller finds them in
            ' plateResults as well as in the return value and the ByRef Qa_ref.
            plateResults.CAPGEOULT(N) = Qult_helix
            plateResults.CAPGEOULT_TENS(N) = Qa_ref

            ' Only the plate capacity is returned; Qa_ref reaches the caller through its ByRef
            ' parameter and CAPGEOULT_TENS.
            Return Qult_helix

        End Function

#End Region

#End Region

    End Class

End Module
