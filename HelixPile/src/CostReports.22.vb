' Turns per-stage pile cost data into two-dimensional string grids for tabular cost reports, and
' draws such grids as tables. The detailed wall routine writes units or a currency banner into row
' 0, column headings into row 1, and rounded figures for the stages into rows 4 and up. The
' support routine asks Cost_PrepareSupportCostTable for its grid, then hands the grid and a
' caption holding the ID to GraphDrawing2.DrawTable, so the grid is always filled before it is
' drawn.
Partial Module CostReports
    ''' <summary>
    ''' W is reallocated here and handed back through ByRef, so whatever array the caller passed in
    ''' is replaced. APs, OUT, ProUnits and CostSummation are only read.
    ''' </summary>
    Public Sub Cost_PrepareWallCostTableDetailed(ByRef W As String(,), ByRef APs As List(Of StageListHelpers.StageSettings), ByRef OUT As CostInputs, ByRef ProUnits As ProjectInfoHelper.ProjectInfo2, ByRef CostSummation As Boolean)
        Dim NoOfRows = APs.Count - 1
        ' Columns run 0 to 78 and rows run 0 to APs.Count + 2. For example, 5 stages give rows 0
        ' to 7, and the loop below fills rows 4 to 7. Columns that no heading uses stay Nothing.
        ReDim W(78, NoOfRows + 3)
        ' This banner fills row 0 above the money columns, where a unit label would not fit, and
        ' shows the currency description from OUT.
        Dim C As String = "-----------------" & OUT.CUR.DES & "-----------------"
        Dim cLen, cArea, cVolume, cWeight As String
        ' UnitSystem 0 gives metric labels. Any other value falls to the imperial labels.
        Select Case ProUnits.UnitSystem
            Case 0
                cWeight = "(KGF)"
                cArea = "(SQM)"
                cVolume = "(CUM)"
                cLen = "(METER)"
            Case Else
                cWeight = "(LBF)"
                cArea = "FT"
                cVolume = "CUFT"
                cLen = "(METER)"
        End Select
        Dim i As Integer
        ' Row 1 holds the column headings and column 1 holds the component name.
        i = 0 + 1
        W(1, i) = "COMPONENT"
        ' Both branches fill the same set of columns, so the table layout stays the same. Only the
        ' heading text changes, short when CostSummation is False and longer when it is True.
        If CostSummation = False Then
            W(0, i) = "MATERIAL"
            W(3, i) = "LABOR"
            W(2, i) = "TOTAL"
            W(15, i) = "CONC"
            W(16, i) = "FORM"
            W(17, i) = "SHORING"
            W(18, i) = "ACCS"
            W(19, i) = "TOTAL"
            W(20, i) = "REBAR (KGF)"
            W(21, i) = "TOTAL"
            W(22, i) = "ACS"
            W(23, i) = "TOTAL"
            W(24, i) = "PRECS"
            W(25, i) = "GRINDING"
            W(26, i) = "FIN MAT"
            W(27, i) = "TOTAL"
            W(28, i) = "SD DRAINS"
            W(14, i) = "JOINTS"
            W(66, i) = "STRUCT EXC"
            W(42, i) = "TOTAL"
            W(67, i) = "DEWATERING"
            W(68, i) = "GRINDING"
            W(69, i) = "SD LEAN CONC"
            W(70, i) = "TOTAL"
            W(71, i) = "FLTR"
            W(72, i) = "DRNG PIPES"
            W(73, i) = "GEONET"
            W(74, i) = "FINE MAT"
            W(75, i) = "WF BWLDRS"
            W(76, i) = "REPG"
            W(43, i) = "SD LEAN CONC"
            W(77, i) = "AFTER WORKS"
        Else
            W(0, i) = "AUTOCAD LONG"
            W(3, i) = "CMSv4.3"
            W(2, i) = "HHB"
            W(15, i) = "Flowdict"
            W(16, i) = "QTY SHEDS"
            W(17, i) = "CMSv4.2"
            W(18, i) = "Cable Duct"
            W(19, i) = "Total Cable Ducts"
            W(20, i) = "Earth works"
            W(21, i) = "Net Earthworks"
            W(22, i) = "Excavation comp"
            W(23, i) = "Net Reinforcement"
            W(24, i) = "Deweatering"
            W(25, i) = "Crushing"
            W(26, i) = "WF Plinths"
            W(27, i) = "Net Pre Struct Cost"
            W(28, i) = "Backfill Material"
            W(14, i) = "Joints (TytonCOpage |#|FlowTiteCBC\CMS)"
            W(66, i) = "Structural Excavation"
            W(42, i) = "Net Structural Cost"
            W(67, i) = "Deweatering Struct"
            W(68, i) = "Grinding Struct"
            W(69, i) = "Lean Concrete Struct"
            W(70, i) = "Net Struct Cost"
            W(71, i) = "Filter"
            W(72, i) = "Drainage Pipes"
            W(73, i) = "Geonet Jute"
            W(74, i) = "Filter Sand Gravel"
            W(75, i) = "Wheel Front Bulldozers"
            W(76, i) = "Restoration"
            W(43, i) = "Grand Tota Restrorations"
            W(77, i) = "Restoration Costs"
        End If
        ' Row 0 is the unit row. Quantity columns get a volume, length, area or weight label, and
        ' the remaining columns get the currency banner.
        i = 0
        W(1, i) = "Description"
        W(0, i) = C
        W(3, i) = C
        W(2, i) = C
        W(15, i) = cVolume
        W(16, i) = cLen
        W(17, i) = C
        W(18, i) = C
        W(19, i) = C
        W(20, i) = cArea
        W(21, i) = C
        W(22, i) = C
        W(23, i) = C
        W(24, i) = cWeight
        W(25, i) = C
        W(26, i) = C
        W(27, i) = C
        W(28, i) = cLen
        W(14, i) = C
        W(66, i) = C
        W(42, i) = C
        W(67, i) = cLen
        W(68, i) = C
        W(69, i) = C
        W(70, i) = C
        W(71, i) = cArea
        W(72, i) = C
        W(73, i) = C
        W(74, i) = C
        W(75, i) = cArea
        W(76, i) = C
        W(43, i) = C
        W(77, i) = C
        ' The loop starts at stage index 1, and stage j lands on row j + 3, so rows 2 and 3 are
        ' left empty. With 3 stages, stages 1 and 2 fill rows 4 and 5.
        For j As Integer = 1 To APs.Count - 1
            i = j + 3
            W(1, i) = APs(j).Name
            ' Math.Round uses banker's rounding by default, so 2.25 rounded to 1 decimal gives
            ' 2.2. The Double result is turned into a String implicitly when it is stored in W.
            ' Each column keeps its own number of decimals, either 0 or 1.
            W(0, i) = Math.Round(APs(j).PileLayerData.Material, 1) 'Wall cost details
            W(3, i) = Math.Round(APs(j).PileLayerData.Labor, 1)
            W(2, i) = Math.Round(APs(j).PileLayerData.HHB_Cost, 1)
            W(15, i) = Math.Round(APs(j).PileLayerData.BS_Concrete_Total_Volume, 0)
            W(16, i) = Math.Round(APs(j).PileLayerData.BS_Formwork_Total_Area, 0)
            W(17, i) = Math.Round(APs(j).PileLayerData.BS_Shoring_Total_Cost, 0)
            W(18, i) = Math.Round(APs(j).PileLayerData.BS_CableDucts_Total_Cost, 0)
            ' This total adds the two raw costs before rounding, so it can differ from the sum of
            ' the rounded columns 17 and 18. For example, 10.4 + 10.4 = 20.8 shows as 21, while
            ' the two columns show 10 and 10.
            W(19, i) = Math.Round(APs(j).PileLayerData.BS_Shoring_Total_Cost + APs(j).PileLayerData.BS_CableDucts_Total_Cost, 0)
            W(20, i) = Math.Round(APs(j).PileLayerData.BS_RebarCage_Total_Weight, 0)
            W(21, i) = Math.Round(APs(j).PileLayerData.BS_RebarCage_Total_Cost, 0)
            W(22, i) = Math.Round(APs(j).PileLayerData.BS_ExcComp_Total_Cost, 0)
            ' This total also adds the raw rebar and excavation figures first and rounds to whole
            ' units only once, at the end.
            W(23, i) = Math.Round(APs(j).PileLayerData.BS_RebarCage_Total_Cost + APs(j).PileLayerData.BS_ExcComp_Total_Cost, 0)
            W(24, i) = Math.Round(APs(j).PileLayerData.DW_Total_Pump_Cost, 0)
            W(25, i) = Math.Round(APs(j).PileLayerData.DW_Gravel_Crushing_Cost, 1)
            W(26, i) = Math.Round(APs(j).PileLayerData.DW_Plinth_Fine_Material_Cost, 0)
            W(27, i) = Math.Round(APs(j).PileLayerData.DW_Gravel_Crushing_Cost + APs(j).PileLayerData.DW_Plinth_Fine_Material_Cost, 0)
            W(28, i) = Math.Round(APs(j).PileLayerData.BS_FineMaterial_Total_Volume, 0)
            W(14, i) = Math.Round(APs(j).PileLayerData.Joints_Total_Quantity, 1)
            W(66, i) = Math.Round(APs(j).PileLayerData.StructExc_Total_Quantity, 1)
            W(42, i) = Math.Round(APs(j).PileLayerData.Joints_Total_Quantity + APs(j).PileLayerData.StructExc_Total_Quantity, 0)
            W(67, i) = Math.Round(APs(j).PileLayerData.ENV_Dewatering_Quantity, 0)
            W(68, i) = Math.Round(APs(j).PileLayerData.ENV_CrushracGravel_Quantity, 1)
            W(69, i) = Math.Round(APs(j).PileLayerData.ENV_SLean_Concrete_Quantity, 1)
            W(70, i) = Math.Round(APs(j).PileLayerData.ENV_CrushracGravel_Quantity + APs(j).PileLayerData.ENV_SLean_Concrete_Quantity, 0)
            W(71, i) = Math.Round(APs(j).PileLayerData.ENV_Filter_Quantity, 0)
            W(72, i) = Math.Round(APs(j).PileLayerData.ENV_DrainPipes_Quantity, 1)
            W(73, i) = Math.Round(APs(j).PileLayerData.ENV_GeonetJute_Quantity, 0)
            W(74, i) = Math.Round(APs(j).PileLayerData.ENV_FilterSandGravel_Quantity, 1)
            W(75, i) = Math.Round(APs(j).PileLayerData.ENV_WheelFrontBulldozers_Quantity, 0)
            W(76, i) = Math.Round(APs(j).PileLayerData.ENV_Repg_Quantity, 1)
            W(43, i) = Math.Round(APs(j).PileLayerData.EndingSteps_Quantity, 0)
            W(77, i) = Math.Round(APs(j).PileLayerData.ENV_Repg_Quantity + APs(j).PileLayerData.ENV_Repg_Quantity, 1)
        Next
    End Sub
    ''' <summary>
    ''' Builds the grid for one support item and draws it with its top-left corner at X, Y on D. SP
    ''' and ID select what Cost_PrepareSupportCostTable puts into the grid.
    ''' </summary>
    Public Sub Draw_SupportCostTable(ByRef D As Object, ByRef ID As Integer, ByRef SP As CostResult, ByRef OUT As CostInputs, ByVal X As Integer, ByVal Y As Integer, ByRef ProUnits As ProjectInfoHelper.ProjectInfo2)
        Dim W(,) As String = Nothing
        Dim nam As String = "Retaining Walls Cost Items ID: " & ID
        ' The grid starts as Nothing and is filled here through ByRef before it is drawn.
        Cost_PrepareSupportCostTable(W, ID, SP, OUT, ProUnits)
        ' The caption holds the ID, and False and 21 are passed through to DrawTable unchanged.
        GraphDrawing2.DrawTable(D, X, Y, W, False, nam, 21)
    End Sub
End Module
