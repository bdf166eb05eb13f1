' Computes the ultimate compressive and tensile end-bearing capacity of one plate or pile tip for
' stage MyN from a CPT sounding. PileAnalysisCalculator.CalculatePlateCapGEO_ULT_CPT first reads
' the soil at the tip and stores it in P. It then turns a tip-search setting, counted in pile
' diameters, into a depth window below the tip and finds the matching CPT record indexes. If both
' ends of the window fall on classified CPT points, the correlation chosen by HA.CPT_TipMethod is
' applied and reduced to a single unit resistance, which is multiplied by the plate area P.Ah;
' otherwise the caller's initial values are used. A second window above the tip gives the tension
' value in the same way. Results are written into P's per-stage arrays, logged through MyXL, and
' the compression value is returned.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' P receives the per-stage results (soil layer, OCR, Esoil, Gsoil, CAPGEOULT,
        ''' CAPGEOULT_TENS), and Q1T carries the tension capacity back to the caller alongside the
        ''' returned compression capacity.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_CPT(ByRef P As HelicPlateResults,
                                                     ByRef MyN As Integer,
                                                     ByRef ST As StageListHelpers.StageSettings,
                                                     ByRef GWT As FlowBoundaryHelpers.AnalysisOptions,
                                                     ByRef MyB As BoringHelpers.Boring,
                                                     ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                     ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                     ByRef DS1 As SummaryTableBuilder.DesignSection,
                                                     ByRef UseCustomLineMode As Boolean,
                                                     ByRef SP As Helical_Pile,
                                                     ByRef CPTrec As CptAnalysis.CptSounding,
                                                     ByRef Q1T As Double,
                                                     ByRef MyXL As FormulaFormatting.FractionBuilder,
                                                     ByRef MyDES As String,
                                                     ByRef QcompInitial As Double,
                                                     ByRef QtensInitial As Double,
                                                     ByRef EsoilCinitial As Double,
                                                     ByRef HP As Helical_Pile,
                                                     ByRef HA As Helical_Analysis_Settings,
                                                     ByRef P3 As CountryLookup.ProjectModel) As Double
            ' Q1T is cleared on entry; every path of the tension search further down sets it again
            ' before it is logged and stored.
            Q1T = 0

            'note this is calculated at Bottom Tip Elevation

            'find starting index
            'find ending index
            'then run search for each of the available data.
            Dim tempSoil As New EarthPressure.SoilLayer2
            ' Cohesion is divided by 1000 by default; for unit systems numbered 2 and above the
            ' project conversion factor ConvC is used as the divisor instead.
            Dim tempConvF As Double = 1000
            If DS1.ProjectInfo.UnitSystem >= 2 Then
                tempConvF = MOD_3D_Project.GeneralInfo.ConvC 'convert from kPa
                Dim temp = MOD_3D_Project.GeneralInfo.ConvC   'change from kPa to tsf
            End If

            ' Soil properties are read at the tip position (P.X, P.Z) for this stage; later tip
            ' methods take soil type, friction angle and undrained strength from this layer
            ' through P.MySL(MyN).
            tempSoil = ModMain.SoilAt_XYZ(MyN, P.X, P.Z, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)
            Dim Cu As Double = tempSoil.Cohesion / tempConvF
            Dim FrictionAngleRad As Double = tempSoil.FrictionAngle * Math.PI / 180
            Try
                ' The layer is kept in P.MySL(MyN) so the tip methods below and the OCR update
                ' near the end can read and change it; an exception from the array assignment is
                ' swallowed so the capacity calculation still goes ahead.
                P.MySL(MyN) = tempSoil 'for later export to tables.
            Catch ex As Exception
            End Try

            Dim Uz As Double = MODwater.Water_UatXYZ(MyN, DS1, P.X, P.Z, 0, DS1.ProjectInfo)
            Dim ELtop As Integer
            Dim ELtopPos As Double = MODwater.Water_EL(MyN, P.X, DS1, ELtop)

            ' The default search zone is 2 diameters below the tip, or 1.5 for helical piles, and
            ' the zone above uses the same count; tip-search methods 0 and 3 keep these defaults.
            Dim DiaBelow As Double = 2
            If HP.IsHelical = True Then DiaBelow = 1.5
            Dim DiaAbove As Double = DiaBelow
            Dim ImpingedBelow As Boolean = False
            Dim ImpingedAbove As Boolean = False

            Dim QcompFromOutSoil As Double
            Dim EsoilNewC1 As Double
            Dim CuNew As Double
            Dim BoringTipEL As Double = P3.Borings(DS1.BoringIndex).Layers(1).EL
            Dim PileTipel As Double = P.Z
            Dim z As Double
            Dim ElevDepth8D As Double
            Dim y2 As Integer
            Dim StartIndex As Integer
            Dim StopIndex As Integer

            'now have to find the cpt indexes based on the selection method for tip search
            Dim TipSelectMethod As Integer = HA.CPT_TipSearchMethod    '0 = none, 1 = manual, 2=eslami_Fellanious, 3=FHWA-8
            ' The tip-search method only changes DiaAbove and DiaBelow, the diameter counts that
            ' size the CPT window around the tip.
            Select Case TipSelectMethod
                Case 0 'none use qcinitial
                Case 1 'manual
                    DiaAbove = HA.CPT_SearchD_aboveTip
                    DiaBelow = HA.CPT_SearchD_belowTip

                Case 2 'eslami Felleneous
                    ' Surface level at P.X minus P.Z gives the tip depth below the ground surface,
                    ' the depth scale the CPT record is indexed by.
                    Dim Fel_d14_LocalEL As Double = (ModMain.Y_SurfaceGeneral(MyN, P.X, DS1)) - P.Z
                    Dim TempBelowDiaBot As Double = MyB.EL(1) - P.Z
                    ' z and ElevDepth8D are handed to the Eslami-Fellenius helper and then read
                    ' back as the top and bottom depths of its zone.
                    GetCPT_EslamiFellenius_DepthAboveAndBelowTip(CPTrec, P, DS1.ProjectInfo, TempBelowDiaBot, z, ElevDepth8D, HP)
                    ' The top of the zone is the shallower of z and the tip depth below the boring
                    ' top, converted to diameters; e.g. tip depth 10, z = 8 and D·ConvDX = 0.5
                    ' give DiaAbove = (10 − 8) / 0.5 = 4.
                    DiaAbove = (Fel_d14_LocalEL - Math.Min(z, TempBelowDiaBot)) / (P.D * DS1.ProjectInfo.ConvDX)
                    ' The zone below is the distance from the tip down to ElevDepth8D, in
                    ' diameters; e.g. ElevDepth8D = 12 with tip depth 10 and D·ConvDX = 0.5 gives
                    ' DiaBelow = 4.
                    DiaBelow = (ElevDepth8D - Fel_d14_LocalEL) / (P.D * DS1.ProjectInfo.ConvDX)

                Case 3 'FHWA
            End Select
            'get our searching limits
            Dim TopDepth As Double = Math.Max(MyB.EL(1) - P.Z - P.D * DS1.ProjectInfo.ConvDX * DiaAbove, 0.05)
            Dim BelowDistance As Double = P.D * DS1.ProjectInfo.ConvDX * DiaBelow
            ' Only the below distance is scaled by |sin(Angle)|, which turns a length along an
            ' inclined pile into a vertical depth; e.g. 0.6 at 60° adds 0.52, so the window ends
            ' at depth 10.52.
            Dim SearchDepth As Double = MyB.EL(1) - P.Z + BelowDistance * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))
            StartIndex = CPTrec.FindIndexAtDepth(TopDepth)
            StopIndex = CPTrec.FindIndexAtDepth(SearchDepth)

            ' Both indexes must be found before their points are read, which is why the SBTn check
            ' is nested. A window counts only when both end points carry a positive soil behaviour
            ' type; otherwise QcompInitial is used.
            If StopIndex >= 0 And StartIndex >= 0 Then
                If CPTrec.LogPoints(StartIndex).SBTn > 0 And CPTrec.LogPoints(StopIndex).SBTn > 0 Then ImpingedBelow = True
            End If

            If ImpingedBelow = True Then
                ' Each array has one slot per CPT point from StartIndex to StopIndex inclusive,
                ' since VB array bounds are upper bounds.
                Dim tipqc(StopIndex - StartIndex) As Double
                Dim QTENS(StopIndex - StartIndex) As Double
                Dim EsArray(StopIndex - StartIndex) As Double
                Dim OCR_Array(StopIndex - StartIndex) As Double
                Dim GeneralSoilTypeAt As Integer
                Dim CurrentIndex As Integer
                ' Methods 0, 1, 2 and 4 evaluate every point in the window; 3, 6 and 7 test trial
                ' zones 0.7 to 4 diameters below the tip; 5 uses its own Eslami-Fellenius window.
                Select Case HA.CPT_TipMethod
                    Case 0, 1 'LCPC
                        Dim lpc As New CPT_LPC_method
                        CurrentIndex = -1
                        For SelectedIndex As Integer = StartIndex To StopIndex
                            CurrentIndex = CurrentIndex + 1
                            ' The SBTn of each point is reduced to a general soil type, which
                            ' selects the LCPC correlation applied to that point's qt.
                            GeneralSoilTypeAt = CPTrec.LogPoints(SelectedIndex).ReturnGeneralSoilType(CPTrec.LogPoints(SelectedIndex).SBTn)
                            tipqc(CurrentIndex) = lpc.Return_qUlt(CPTrec.LogPoints(SelectedIndex).Correlations.qt, GeneralSoilTypeAt, DS1.ProjectInfo)
                            ' Es and OCR values are gathered per point only when the matching
                            ' estimate options are set; they are averaged after the method switch.
                            If HA.Soil_EstimateE_FromSPT = True Then
                                EsArray(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                OCR_Array(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanOCR
                            End If
                        Next
                        ' The window's minimum, maximum and arithmetic mean (geometric mean if
                        ' selected) are combined by ReturnValBetweenLowAveHigh according to
                        ' CPT_fs_PercentToUpper into one unit resistance.
                        Dim qmin As Double = Array_FindMin(tipqc)
                        Dim qmax As Double = Array_FindMax(tipqc)
                        QcompFromOutSoil = Array_FindAverage(tipqc)
                        If HA.CPT_TipUseGeometricAverage = True Then QcompFromOutSoil = Array_FindGeometricAverage(tipqc)

                        QcompFromOutSoil = MOD_Helical.ReturnValBetweenLowAveHigh(qmin, QcompFromOutSoil, qmax, HA.CPT_fs_PercentToUpper)
                        ' Unit resistance times the plate area P.Ah gives the compressive force.
                        QcompFromOutSoil = QcompFromOutSoil * P.Ah
                    Case 2  'FHWA
                        Dim FHWA As New CPT_FHWA_GE8
                        CurrentIndex = -1
                        For SelectedIndex As Integer = StartIndex To StopIndex
                            CurrentIndex = CurrentIndex + 1
                            CPTrec.LogPoints(SelectedIndex).ReturnGeneralSoilType(CPTrec.LogPoints(SelectedIndex).SBTn)
                            ' The FHWA correlation takes the installation method and the percent
                            ' setting directly, with no soil type.
                            tipqc(CurrentIndex) = FHWA.Return_qUlt(HP.PileInstallMethod, CPTrec.LogPoints(SelectedIndex).Correlations.qt, DS1.ProjectInfo, HA.CPT_fs_PercentToUpper)
                            If HA.Soil_EstimateE_FromSPT = True Then
                                EsArray(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                OCR_Array(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanOCR
                            End If
                        Next
                        ' The FHWA values are reduced the same way as the LCPC ones: min, max,
                        ' mean or geometric mean, placed by the percent setting, then multiplied
                        ' by P.Ah.
                        Dim qmin As Double = Array_FindMin(tipqc)
                        Dim qmax As Double = Array_FindMax(tipqc)
                        QcompFromOutSoil = Array_FindAverage(tipqc)
                        If HA.CPT_TipUseGeometricAverage = True Then QcompFromOutSoil = Array_FindGeometricAverage(tipqc)
                        QcompFromOutSoil = MOD_Helical.ReturnValBetweenLowAveHigh(qmin, QcompFromOutSoil, qmax, HA.CPT_fs_PercentToUpper)
                        QcompFromOutSoil = QcompFromOutSoil * P.Ah
                    Case 3  'EC7
                        Dim EC7 As New CPT_EC7_Method
                        ' Shaft diameter in converted length units; Lsocket and every EC7 zone
                        ' depth are scaled by it.
                        Dim ShaftD_Above_Tip_M As Double = (P.D * DS1.ProjectInfo.ConvDX)

                        '2) Zone below tip for each index pick an average value 
                        Dim EC7_H_Below As Double = ModMain.NonHelicalSections(HP.Li(0).NonHelicalIndex).getD
                        EC7_H_Below = EC7_H_Below * DS1.ProjectInfo.ConvDX
                        Dim Pile_B As Double
                        Pile_B = 0
                        ' A bell height is used only for belled caissons and is forced back to
                        ' zero for helical piles.
                        If SP.UseBelledCaisson = True Then
                            Pile_B = SP.BelledHeight
                        End If
                        If HP.IsHelical = True Then
                            Pile_B = 0
                        End If

                        ' Despite its name, this is the tip depth below the ground surface, used
                        ' to index the CPT record.
                        Dim CPT_Tip_Elevation As Double = ModMain.Y_SurfaceGeneral(MyN, P.X, DS1) - P.Z
                        Dim Tip_CPT_Index As Integer = CPTrec.FindIndexAtDepth(CPT_Tip_Elevation)
                        Dim Q1LowandAverage As Integer = -1
                        ' Socket length in diameters; e.g. Lfix + Lfree = 3 with a 0.3 shaft gives
                        ' 10.
                        Dim Lsocket As Double = (HP.Lfix + HP.Lfree) / ShaftD_Above_Tip_M
                        Dim EC7_tipqc() As Double
                        ' The EC7 calculation runs only for a tip index above zero; otherwise
                        ' QcompFromOutSoil keeps its default of zero in this case.
                        If Tip_CPT_Index > 0 Then
                            ' The zone above reaches 8 diameters up from the tip, scaled by
                            ' |sin(Angle)| and floored at depth 0; e.g. tip 10, D 0.3, vertical
                            ' gives 7.6.
                            Dim AboveDepth As Double = Math.Max(0, CPT_Tip_Elevation - 8 * ShaftD_Above_Tip_M * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))
                            Dim Above_CPT_Index As Integer = CPTrec.FindIndexAtDepth(AboveDepth)
                            Dim QaboveAverage As Double
                            Dim QbelowLow As Double
                            Dim QmaAverage As Double
                            ' The average qt over the 8-diameter zone above the tip is the
                            ' upper-zone term passed to EC7.Return_qUlt.
                            CPTrec.Findaverage_qt(AboveDepth, CPT_Tip_Elevation, QaboveAverage)
                            ' Each trial depth from 0.7 to 4 diameters in 0.1 steps that yields
                            ' both a low and an average qt between the tip and that depth adds one
                            ' candidate capacity.
                            For DepthBelowTip As Double = 0.7 To 4 Step 0.1
                                Dim BelowDepth As Double = Math.Max(0, CPT_Tip_Elevation + DepthBelowTip * ShaftD_Above_Tip_M * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))
                                If CPTrec.FindIndexAtDepth(BelowDepth) >= 0 And Above_CPT_Index >= 0 Then
                                    If CPTrec.Findlow_qt(CPT_Tip_Elevation, BelowDepth, QbelowLow) = True And CPTrec.Findaverage_qt(CPT_Tip_Elevation, BelowDepth, QmaAverage) = True Then

                                        Q1LowandAverage = Q1LowandAverage + 1
                                        ' The candidate array grows by one slot for each accepted
                                        ' trial depth, so its length equals the number of accepted
                                        ' trials.
                                        ReDim Preserve EC7_tipqc(Q1LowandAverage)
                                        EC7_tipqc(Q1LowandAverage) = EC7.Return_qUlt(HP.PileInstallMethod, P.MySL(MyN).SoilType, QbelowLow, QmaAverage, QaboveAverage, DS1.ProjectInfo, P.MySL(MyN).FrictionAngle * Math.PI / 180, Lsocket, Pile_B, EC7_H_Below, ShaftD_Above_Tip_M)

                                    End If
                                End If
                            Next
                            ' Es and OCR values are taken from the main search window
                            ' StartIndex..StopIndex, which has the same size as the arrays made
                            ' earlier.
                            If HA.Soil_EstimateE_FromSPT = True Then
                                Q1LowandAverage = -1

                                For y2 = StartIndex To StopIndex
                                    Q1LowandAverage = Q1LowandAverage + 1
                                    EsArray(Q1LowandAverage) = CPTrec.LogPoints(y2).MeanEs
                                Next
                                EsoilNewC1 = Array_FindAverage(EsArray)
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                Q1LowandAverage = -1
                                For y2 = StartIndex To StopIndex
                                    Q1LowandAverage = Q1LowandAverage + 1
                                    OCR_Array(Q1LowandAverage) = CPTrec.LogPoints(y2).MeanOCR
                                Next
                            End If
                            ' The smallest candidate governs, so the critical below-tip zone depth
                            ' is the one giving the lowest capacity.
                            QcompFromOutSoil = Array_FindMin(EC7_tipqc) * P.Ah
                        Else

                        End If
                    Case 4  'LCPCmoran  - Ministry of Transportation France
                        Dim temp As New CPT_LCPC_Method_1982
                        CurrentIndex = -1
                        For SelectedIndex As Integer = StartIndex To StopIndex
                            CurrentIndex = CurrentIndex + 1
                            GeneralSoilTypeAt = CPTrec.LogPoints(SelectedIndex).ReturnGeneralSoilType(CPTrec.LogPoints(SelectedIndex).SBTn)
                            ' The 1982 method uses both the installation method and the general
                            ' soil type for each point's qt.
                            tipqc(CurrentIndex) = temp.Return_Qult(HP.PileInstallMethod, CPTrec.LogPoints(SelectedIndex).Correlations.qt, GeneralSoilTypeAt, DS1.ProjectInfo)
                            If HA.Soil_EstimateE_FromSPT = True Then
                                EsArray(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                OCR_Array(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanOCR
                            End If
                        Next
                        'find avg value here unless low minus whatever the user wants.
                        Dim qmin As Double = Array_FindMin(tipqc)
                        Dim qmax As Double = Array_FindMax(tipqc)
                        QcompFromOutSoil = Array_FindAverage(tipqc)
                        If HA.CPT_TipUseGeometricAverage = True Then QcompFromOutSoil = Array_FindGeometricAverage(tipqc)
                        QcompFromOutSoil = MOD_Helical.ReturnValBetweenLowAveHigh(qmin, QcompFromOutSoil, qmax, HA.CPT_fs_PercentToUpper)
                        QcompFromOutSoil = QcompFromOutSoil * P.Ah
                    Case 5  'Eslami-Fellinius
                        Dim EF As New CPT_Elsami_Fellenious_Method
                        'get start and top QS
                        Dim FellamiusD14Zelev As Double = ModMain.Y_SurfaceGeneral(MyN, P.X, DS1) - P.Z
                        Dim TopDepthEF As Double
                        Dim BottomDepthEF As Double
                        GetCPT_EslamiFellenius_DepthAboveAndBelowTip(CPTrec, P, DS1.ProjectInfo, FellamiusD14Zelev, TopDepthEF, BottomDepthEF, HP)

                        Dim TopEsamiFelliniusQsIndex As Integer = CPTrec.FindIndexAtDepth(TopDepthEF)
                        Dim BottomEsamiFelliniusQsIndex As Integer = CPTrec.FindIndexAtDepth(BottomDepthEF)
                        ' The calculation needs both zone ends on the sounding; otherwise
                        ' QcompFromOutSoil stays zero.
                        If TopEsamiFelliniusQsIndex >= 0 And BottomEsamiFelliniusQsIndex >= 0 Then
                            Dim IndexRange As Integer = BottomEsamiFelliniusQsIndex - TopEsamiFelliniusQsIndex
                            Dim qc(IndexRange) As Double        'Tip
                            Dim fsSide(IndexRange) As Double    'fs for CPT and U2
                            ' EsArray and OCR_Array are resized to this zone, so the Es and OCR
                            ' averages taken after the switch cover the Eslami-Fellenius zone
                            ' rather than the main search window.
                            ReDim EsArray(IndexRange)
                            ReDim OCR_Array(IndexRange)
                            CurrentIndex = -1
                            For SelectedIndex As Integer = TopEsamiFelliniusQsIndex To BottomEsamiFelliniusQsIndex
                                CurrentIndex = CurrentIndex + 1
                                qc(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).Correlations.qt
                                fsSide(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).Correlations.SleeveFriction
                                If HA.Soil_EstimateE_FromSPT = True Then
                                    EsArray(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                                End If
                                If HA.Soil_EstimateOCR_FromSPT = True Then
                                    OCR_Array(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanOCR
                                End If
                            Next
                            ' The geometric mean of qt over the zone, the side method setting and
                            ' the pile diameter P.D feed the Eslami-Fellenius capacity.
                            QcompFromOutSoil = EF.Return_Qult(Array_FindGeometricAverage(qc), HA.CPT_fsSideMethod, P.D, DS1.ProjectInfo)
                            QcompFromOutSoil = QcompFromOutSoil * P.Ah
                        Else    'we have a problem
                        End If
                    Case 6  'Ductile Iron Pile
                        Dim DIFP As New CPT_DIP_TRM_Piles

                        '2) Zone below tip for each index pick an average value 
                        Dim ShaftD_Above_Tip_M As Double = P.D * DS1.ProjectInfo.ConvDX
                        Dim H_below As Double = ModMain.NonHelicalSections(HP.Li(0).NonHelicalIndex).getD
                        Dim Pile_B As Double
                        With DS1.ProjectInfo
                            Pile_B = 0
                            If SP.UseBelledCaisson = True Then
                                Pile_B = SP.BelledHeight
                            End If
                            If HP.IsHelical = True Then
                            End If
                        End With

                        Dim CPT_Tip_Elevation As Double = ModMain.Y_SurfaceGeneral(MyN, P.X, DS1) - P.Z
                        Dim Tip_CPT_Index As Integer = CPTrec.FindIndexAtDepth(CPT_Tip_Elevation)
                        Dim Q1LowandAverage As Integer

                        Q1LowandAverage = -1
                        Dim Lsocket As Double = (HP.Lfix + HP.Lfree) / ShaftD_Above_Tip_M
                        Dim DIP_tipqc() As Double
                        ' As with EC7, only a tip index above zero is evaluated; otherwise this
                        ' case leaves QcompFromOutSoil at zero.
                        If Tip_CPT_Index > 0 Then
                            Dim AboveDepth As Double = Math.Max(0, CPT_Tip_Elevation - 8 * ShaftD_Above_Tip_M * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))
                            Dim Above_CPT_Index As Integer = CPTrec.FindIndexAtDepth(AboveDepth)
                            Dim QaboveAverage As Double
                            Dim QbelowLow As Double
                            Dim QmaAverage As Double
                            CPTrec.Findaverage_qt(AboveDepth, CPT_Tip_Elevation, QaboveAverage)
                            'now loop from 0.7 to 4 Bsocket*Psocket
                            For DepthBelowTip As Double = 0.7 To 4 Step 0.1
                                Dim BelowDepth As Double = Math.Max(0, CPT_Tip_Elevation + DepthBelowTip * ShaftD_Above_Tip_M * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))

                                If CPTrec.FindIndexAtDepth(BelowDepth) >= 0 And Above_CPT_Index >= 0 Then
                                    'use low
                                    If CPTrec.Findlow_qt(CPT_Tip_Elevation, BelowDepth, QbelowLow) = True And CPTrec.Findaverage_qt(CPT_Tip_Elevation, BelowDepth, QmaAverage) = True Then

                                        Q1LowandAverage = Q1LowandAverage + 1
                                        ReDim Preserve DIP_tipqc(Q1LowandAverage)
                                        DIP_tipqc(Q1LowandAverage) = DIFP.Return_Qult(P.MySL(MyN).SoilType, QbelowLow, DS1.ProjectInfo, HA.CPT_fs_PercentToUpper, CPT_Tip_Elevation, P.V_SVE(MyN))
                                    End If
                                End If
                            Next
                            If HA.Soil_EstimateE_FromSPT = True Then
                                Q1LowandAverage = -1

                                For y2 = StartIndex To StopIndex
                                    Q1LowandAverage = Q1LowandAverage + 1
                                    EsArray(Q1LowandAverage) = CPTrec.LogPoints(y2).MeanEs
                                Next
                                EsoilNewC1 = Array_FindAverage(EsArray)
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                Q1LowandAverage = -1
                                For y2 = StartIndex To StopIndex
                                    Q1LowandAverage = Q1LowandAverage + 1
                                    OCR_Array(Q1LowandAverage) = CPTrec.LogPoints(y2).MeanOCR
                                Next
                            End If
                            ' The lowest candidate over all trial zones governs the ductile iron
                            ' tip capacity.
                            QcompFromOutSoil = Array_FindMin(DIP_tipqc) * P.Ah
                        Else
                        End If

                    Case 7  'Clay - Bustamante 2009
                        Dim QcadvanceationAverage As Double

                        Dim Pile_D_m As Double = P.D * DS1.ProjectInfo.ConvDX
                        Dim Dbelow As Double = ModMain.NonHelicalSections(HP.Li(0).NonHelicalIndex).getD
                        Dbelow = Dbelow * DS1.ProjectInfo.ConvDX
                        Dim Bsocket As Double = 0
                        If SP.UseBelledCaisson = True Then Bsocket = SP.BelledHeight

                        If HP.IsHelical = True Then Bsocket = 0

                        Dim CPT_Tip_Elevation As Double = ModMain.Y_SurfaceGeneral(MyN, P.X, DS1) - P.Z
                        Dim Tip_CPT_Index As Integer = CPTrec.FindIndexAtDepth(CPT_Tip_Elevation)

                        Dim QcIndex As Integer = -1
                        Dim Lsocket As Double = (HP.Lfix + HP.Lfree) / Pile_D_m

                        ' The drained-method and overconsolidation flags are fixed here and passed
                        ' unchanged to CPT_GermanCode.Return_qUlt.
                        Dim DrainedMethod As Boolean = True    'p.156
                        Dim OverconsiladedSoil As Boolean = False
                        Dim QcadvanceationArray() As Double
                        'calculate qc from the average cpt tip below the pile.
                        If Tip_CPT_Index > 0 Then
                            Dim AboveDepth As Double = Math.Max(0, CPT_Tip_Elevation - 8 * Pile_D_m * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))
                            Dim Above_CPT_Index As Integer = CPTrec.FindIndexAtDepth(AboveDepth)
                            Dim QaboveAverage As Double
                            Dim Qmin As Double
                            CPTrec.Findaverage_qt(AboveDepth, CPT_Tip_Elevation, QaboveAverage)
                            ' Sleeve friction at the tip point is the fs value passed to the
                            ' capacity correlation.
                            Dim fsSelect As Double = CPTrec.LogPoints(Tip_CPT_Index).Correlations.SleeveFriction
                            Dim UndrainedSoil As Boolean = False
                            Dim qos_su As Double = 0
                            ' The soil is treated as undrained when the CPT point at the tip
                            ' carries a positive mean su, and that su is passed on as qos_su.
                            If Tip_CPT_Index >= 0 Then
                                qos_su = CPTrec.LogPoints(Tip_CPT_Index).MeanSu
                                If qos_su > 0 Then UndrainedSoil = True
                            ElseIf P.MySL(MyN).SoilType = 1 Then    'is undrained
                                qos_su = P.MySL(MyN).UndrainedShearStrength
                                UndrainedSoil = True
                            End If
                            ' Candidates come from the same 0.7 to 4 diameter trial zones below
                            ' the tip, each using the low and average qt between the tip and the
                            ' trial depth.
                            For DepthBelowTip As Double = 0.7 To 4 Step 0.1
                                Dim BelowDepth As Double = Math.Max(0, CPT_Tip_Elevation + DepthBelowTip * Pile_D_m * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180)))
                                If CPTrec.FindIndexAtDepth(BelowDepth) >= 0 And Above_CPT_Index >= 0 Then
                                    'use low
                                    If CPTrec.Findlow_qt(CPT_Tip_Elevation, BelowDepth, Qmin) = True And CPTrec.Findaverage_qt(CPT_Tip_Elevation, BelowDepth, QcadvanceationAverage) = True Then

                                        QcIndex = QcIndex + 1
                                        ReDim Preserve QcadvanceationArray(QcIndex)
                                        QcadvanceationArray(QcIndex) = CPT_GermanCode.Return_qUlt(HP.PileInstallMethod, UndrainedSoil, Qmin, QcadvanceationAverage, QaboveAverage, DS1.ProjectInfo, P.MySL(MyN).FrictionAngle * Math.PI / 180, Lsocket, Bsocket, Dbelow, Pile_D_m, DrainedMethod, OverconsiladedSoil, HA.CPT_fs_PercentToUpper, fsSelect, SP.UseBelledCaisson, qos_su, False)
                                    End If
                                End If
                            Next

                            If HA.Soil_EstimateE_FromSPT = True Then
                                QcIndex = -1
                                For y2 = StartIndex To StopIndex
                                    QcIndex = QcIndex + 1
                                    EsArray(QcIndex) = CPTrec.LogPoints(y2).MeanEs
                                Next
                                EsoilNewC1 = Array_FindAverage(EsArray)
                            End If
                            If HA.Soil_EstimateOCR_FromSPT = True Then
                                QcIndex = -1
                                For y2 = StartIndex To StopIndex
                                    QcIndex = QcIndex + 1
                                    OCR_Array(QcIndex) = CPTrec.LogPoints(y2).MeanOCR
                                Next
                            End If
                            ' The minimum over the trial zones governs, times P.Ah.
                            QcompFromOutSoil = Array_FindMin(QcadvanceationArray) * P.Ah
                        End If

                End Select

                ' Es is averaged from whichever array the chosen method left; the nothing-check
                ' covers arrays that were never created.
                If HA.Soil_EstimateE_FromSPT = True And EsArray IsNot Nothing Then
                    EsoilNewC1 = Array_FindAverage(EsArray)
                End If
                If HA.Soil_EstimateOCR_FromSPT = True And OCR_Array IsNot Nothing Then
                    ' The averaged OCR replaces the OCR of the stored soil layer for this stage.
                    P.MySL(MyN).OCR = Array_FindAverage(OCR_Array)
                End If
            Else
                ' When the window does not start and end on classified CPT points, the caller's
                ' initial compressive capacity is kept unchanged.
                QcompFromOutSoil = QcompInitial
            End If

            'tension search zone above the tip
            StopIndex = CPTrec.FindIndexAtDepth(MyB.EL(1) - P.Z)
            SearchDepth = MyB.EL(1) - P.Z - BelowDistance * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))
            ' The tension zone top is floored at depth 0.25; e.g. tip depth 10 with a scaled
            ' distance of 0.52 starts at 9.48.
            SearchDepth = Math.Max(SearchDepth, 0.25)
            StartIndex = CPTrec.FindIndexAtDepth(SearchDepth)
            If StopIndex >= 0 And StartIndex >= 0 Then
                ' As for compression, the tension zone counts only when both end points carry a
                ' positive soil behaviour type.
                If CPTrec.LogPoints(StartIndex).SBTn > 0 And CPTrec.LogPoints(StopIndex).SBTn > 0 Then ImpingedAbove = True
            End If

            Dim TipSearchTenmethod As Integer

            If ImpingedAbove = True Then
                Dim tQa(StopIndex - StartIndex) As Double
                Dim Es_values(StopIndex - StartIndex) As Double
                Dim GeneralSoilTypeAt As Integer
                Dim CurrentIndex As Integer
                TipSearchTenmethod = HA.CPT_TipMethod
                ' Only the LCPC and FHWA methods give a tension tip value; EC7 and every other
                ' method set it to zero.
                Select Case TipSearchTenmethod
                    Case 0, 1    'LCPC
                        Dim lpc As New CPT_LPC_method
                        CurrentIndex = -1
                        For SelectedIndex As Integer = StartIndex To StopIndex
                            CurrentIndex = CurrentIndex + 1
                            GeneralSoilTypeAt = CPTrec.LogPoints(SelectedIndex).ReturnGeneralSoilType(CPTrec.LogPoints(SelectedIndex).SBTn)
                            tQa(CurrentIndex) = lpc.Return_qUlt(CPTrec.LogPoints(SelectedIndex).Correlations.qt, GeneralSoilTypeAt, DS1.ProjectInfo)
                            If HA.Soil_EstimateE_FromSPT = True Then
                                Es_values(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                            End If
                        Next

                        ' Tension uses the plain average of the zone without the min/max placement
                        ' step, times P.Ah.
                        Q1T = Array_FindAverage(tQa) * P.Ah
                    Case 2  'FHWA
                        Dim FHWA As New CPT_FHWA_GE8
                        CurrentIndex = -1
                        For SelectedIndex As Integer = StartIndex To StopIndex
                            CurrentIndex = CurrentIndex + 1
                            CPTrec.LogPoints(SelectedIndex).ReturnGeneralSoilType(CPTrec.LogPoints(SelectedIndex).SBTn)
                            tQa(CurrentIndex) = FHWA.Return_qUlt(HP.PileInstallMethod, CPTrec.LogPoints(SelectedIndex).Correlations.qt, DS1.ProjectInfo, HA.CPT_fs_PercentToUpper)
                            If HA.Soil_EstimateE_FromSPT = True Then
                                Es_values(CurrentIndex) = CPTrec.LogPoints(SelectedIndex).MeanEs
                            End If
                        Next
                        Q1T = Array_FindAverage(tQa) * P.Ah
                    Case 3  'EC7 is not used for the tension tip
                        Q1T = 0
                    Case Else
                        Q1T = 0 ' no method
                End Select
            Else
                ' Without a classified tension zone, the caller's initial tension capacity is
                ' used.
                Q1T = QtensInitial
            End If

            ' Both capacities are logged as Q = q × A with values rounded to three decimals,
            ' labelled by MyDES and the project unit string.
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Comp", "q", "comp.ULT", "A", "PL", Math.Round(QcompFromOutSoil, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Tension", "q", "tension.ULT", "A", "PL", Math.Round(Q1T, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            ' Esoil and Gsoil are written only when Es is estimated from the sounding; otherwise P
            ' keeps its existing values.
            If HA.Soil_EstimateE_FromSPT = True Then
                P.Esoil(MyN) = EsoilNewC1
                ' Without a positive initial E, G follows from E / (2(1 + ν)); e.g. E = 20000 and
                ' ν = 0.3 give 7692.3.
                If EsoilCinitial > 0 Then P.Gsoil(MyN) = CuNew * EsoilNewC1 / EsoilCinitial Else P.Gsoil(MyN) = EsoilNewC1 / (2 * (1 + tempSoil.PoissonRatio))
            End If
            ' Both capacities are stored under stage MyN, and the compressive value is also
            ' returned.
            P.CAPGEOULT(MyN) = QcompFromOutSoil
            P.CAPGEOULT_TENS(MyN) = Q1T
            Return QcompFromOutSoil

        End Function
    End Class
End Module
