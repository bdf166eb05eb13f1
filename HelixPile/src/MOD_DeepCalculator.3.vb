' Computes, for one stage MyN, the pore-water pressures and the vertical total and effective
' stresses at each wall row on both faces of the wall, writing them into MyW's two-dimensional
' arrays indexed (row, MyN). Water_Balanced1D_WithWallThickness first lets Water_Hydrostatic fill
' WaterPressureO and WaterPressureP, then reshapes them when the two faces have different water
' levels. Calculate_VerticalStresses_Soil picks the boring for each face (shared, zone-adjusted or
' built from the surface line) and passes it to the combined routine or to the per-side routines.
' The vertical routines read WaterPressureO/P, both to copy them for rows in ponded water and to
' subtract them for effective stress, so the water arrays must be filled first. The stress sums
' assume elevations fall as the row index rises.
Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple
#Region "Horizontal Stresses"

        ''' <summary>
        ''' Calculates the balanced water of the wall by accountign for the shape of the wall
        ''' </summary>
        ''' <param name="MyN"></param>
        ''' <param name="MyW"></param>
        ''' <param name="MyST"></param>
        ''' <param name="MyGWT"></param>
        ''' <param name="DS"></param>
        ''' <param name="MyScratch"></param>
        Public Shared Sub Water_Balanced1D_WithWallThickness(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyScratch As FileUtilities.LogFile)

            ' ScrW is the wall width from MyW.RES.W; xL and xR are the left and right faces, used
            ' for the surface and water lookups on each side.
            Dim ScrW, xL, xR, SurfaceElL, SurfaceElR, waterLEL, waterREL As Double
            Dim k, iBot As Integer
            ScrW = MyW.RES.W
            xL = MyW.RES.x
            xR = MyW.RES.x + MyW.RES.W

            'First find the surface left and right and the water level left and right
            SurfaceElL = ModMain.Y_Surface(xL, MyST)
            SurfaceElR = ModMain.Y_Surface(xR, MyST)
            ' Y_water receives the same x twice, so each face's level is read at a single point.
            waterLEL = MODwater.Y_water(MyN, MyST.WaterData, xL, xL)
            waterREL = MODwater.Y_water(MyN, MyST.WaterData, xR, xR)

            ' Runs before the early exits, so when the method returns early the pressures left by
            ' this call stay unchanged; every later step scales or overwrites them.
            Water_Hydrostatic(MyN, MyW, MyST, MyGWT, DS, MyScratch)

            'If there is no waterlevel in the excavation then exit
            If waterLEL <= MyW.RES.Top - MyW.RES.L And waterREL <= MyW.RES.Top - MyW.RES.L Then Exit Sub
            'If both sides have the same level then already balanced so exit
            If waterLEL = waterREL Then Exit Sub
            'NOTES: 1. The hydrostatic waterpressure for the case of waterlevels in the excavation is printed base
            '           for this function.

            'If one side is plugged and the other is not.
            Dim iTopBot As Integer = Find_iAtEL(MyW, MyW.RES.Top - MyW.RES.L) 'we consider to be balanced at the top of the excavation.
            ' Row indices into MyW.RES.EL: the row at each side's clamped water level, and the
            ' upper row of the band that gets scaled.
            Dim iL_WLEL, iR_WLEL, iL_SurfEL, iR_SurfEL As Integer
            ' The water level is raised to at least the excavation bottom and then capped at that side's
            ' ground surface, so the start row never lies above the ground.
            iL_WLEL = Find_iAtEL(MyW, Math.Min(SurfaceElL, Math.Max(waterLEL, MyW.RES.Top - MyW.RES.L)))
            iR_WLEL = Find_iAtEL(MyW, Math.Min(SurfaceElR, Math.Max(waterREL, MyW.RES.Top - MyW.RES.L)))
            Dim presL As Double = MyW.WaterPressureO(iL_WLEL, MyN)
            Dim presR As Double = MyW.WaterPressureP(iR_WLEL, MyN)
            ' lessPres is the mean of the left and right pressures at the iTopBot row, and it is
            ' the value the linear blends further down aim for.
            Dim lessPres As Double = 0.5 * (MyW.WaterPressureO(iTopBot, MyN) + MyW.WaterPressureP(iTopBot, MyN))

            'Find out which to plug
            iL_WLEL = Math.Max(iL_WLEL, iBot)
            iR_WLEL = Math.Max(iR_WLEL, iBot)
            ' Left water is higher: the left start row moves down to the lower of the two water
            ' rows, and WaterPressureO is scaled from the row at the clamped left water (capped by
            ' the last LeftSurface point's Y) down to that start row.
            If waterLEL > waterREL Then
                iL_WLEL = Math.Max(iL_WLEL, iR_WLEL)
                iR_SurfEL = Find_iAtEL(MyW, Math.Min(MyST.LeftSurface(MyST.LeftSurface.GetUpperBound(0)).Y, Math.Max(waterLEL, MyW.RES.Top - MyW.RES.L)))
                Dim dEL As Double = MyW.RES.EL(iR_SurfEL) - MyW.RES.EL(iR_WLEL)
                ' Evaluated left to right as waterREL minus Top minus L.
                Dim Wy As Double = waterREL - MyW.RES.Top - MyW.RES.L
                ' coef is below 1 whenever dEL is positive and the other terms are positive.
                ' Example: Wy = 1, ScrW = 0.5, dEL = 1.5 gives (2 + 0.5) / (1.5 + 2 + 0.5) =
                ' 0.625, so each pressure in the band drops to 62.5%. When dEL = 0, coef is 1 and
                ' the pressures are left as they are.
                Dim coef As Double = (2 * Wy + ScrW) / (dEL + 2 * Wy + ScrW)
                For k = iR_SurfEL To iL_WLEL
                    MyW.WaterPressureO(k, MyN) *= coef
                Next
            ElseIf waterLEL < waterREL Then
                ' Mirror case for higher right water: WaterPressureP is scaled over the band, with
                ' the band's upper row capped by SurfaceElR rather than by the left surface.
                iR_WLEL = Math.Max(iL_WLEL, iR_WLEL)
                iL_SurfEL = Find_iAtEL(MyW, Math.Min(SurfaceElR, Math.Max(waterREL, MyW.RES.Top - MyW.RES.L)))
                Dim dEL As Double = MyW.RES.EL(iL_SurfEL) - MyW.RES.EL(iL_WLEL)
                Dim Wy As Double = waterLEL - MyW.RES.Top - MyW.RES.L
                Dim coef As Double = (2 * Wy + ScrW) / (dEL + 2 * Wy + ScrW)
                For k = iL_SurfEL To iR_WLEL
                    MyW.WaterPressureP(k, MyN) *= coef
                Next
            End If
            Dim m As Double
            ' Only runs when the start row lies above the iTopBot row. Rows below the start, down
            ' to and including iTopBot, are overwritten with values that change linearly with
            ' depth, starting from the start row's pressure.
            If iL_WLEL < iTopBot Then
                ' The slope makes the line reach lessPres at a depth of 0.5*ScrW + EL(start) − Top
                ' − L below the start row. Example: start pressure 20, lessPres 50, denominator 3
                ' gives m = 10, so a row 1.5 below the start gets 20 + 10*1.5 = 35.
                m = (lessPres - MyW.WaterPressureO(iL_WLEL, MyN)) / (0.5 * ScrW + MyW.RES.EL(iL_WLEL) - MyW.RES.Top - MyW.RES.L)
                For k = iL_WLEL + 1 To iTopBot
                    MyW.WaterPressureO(k, MyN) = MyW.WaterPressureO(iL_WLEL, MyN) + m * (MyW.RES.EL(iL_WLEL) - MyW.RES.EL(k))
                Next
            End If
            ' Same blend for the right face, using WaterPressureP and the right start row.
            If iR_WLEL < iTopBot Then
                m = (lessPres - MyW.WaterPressureP(iR_WLEL, MyN)) / (0.5 * ScrW + MyW.RES.EL(iR_WLEL) - MyW.RES.Top - MyW.RES.L)
                For k = iR_WLEL + 1 To iTopBot
                    MyW.WaterPressureP(k, MyN) = MyW.WaterPressureP(iR_WLEL, MyN) + m * (MyW.RES.EL(iR_WLEL) - MyW.RES.EL(k))
                Next
            End If

        End Sub


        ''' <summary>
        ''' SidesToInclude picks the faces: negative means left only, zero means both, positive
        ''' means right only. It is not consulted when the shared-boring path calls the combined
        ''' routine.
        ''' </summary>
        Public Shared Sub Calculate_VerticalStresses_Soil(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyB As BoringHelpers.Boring, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef IncludeSlabsB As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel, ByRef SidesToInclude As Integer)
            If True Then
                Dim xL As Double = MyW.RES.x
                Dim xR As Double = MyW.RES.x + MyW.RES.W

                ' Outside custom-line mode the caller's boring MyB is the source; with no soil
                ' zones the combined routine handles both faces from that one boring.
                If Not UseCustomLineMode Then
                    If DS.SoilZones.Count = 0 Then
                        Call Calculate_VerticalStresses_Soil_BASE(MyN, MyW, MyB, MyST, MyGWT, MySoils, MyI, DS, UseCustomLineMode, tempUserCode, IncludeSlabsB, MyXML, P3)
                    Else
                        ' In VB, "Dim a, b As New" creates a separate instance for each name, so
                        ' the two faces never share a boring object.
                        Dim BoringL, BoringR As New BoringHelpers.Boring(False)
                        MyB.CopyTo(BoringL, False, False)
                        MyB.CopyTo(BoringR, False, False)
                        ' Each face's boring is adjusted for DS.SoilZones at its own x. The left
                        ' one uses MyW.RES.x, which is the same value as xL.
                        Call SoilZone.AdjustBoringForZones(BoringL, MyN, MyW.RES.x, MySoils, DS.SoilZones)
                        Call SoilZone.AdjustBoringForZones(BoringR, MyN, xR, MySoils, DS.SoilZones)
                        If SidesToInclude <= 0 Then Call Calculate_VerticalStresses_SoilLeftSide(MyN, MyW, BoringL, MyST, MyGWT, MySoils, MyI, DS, UseCustomLineMode, tempUserCode, IncludeSlabsB, MyXML, P3)
                        ' A negative value stops here, after the left side, so the right side is
                        ' skipped.
                        If SidesToInclude < 0 Then Exit Sub
                        Call Calculate_VerticalStresses_SoilRightSide(MyN, MyW, BoringR, MyST, MyGWT, MySoils, MyI, DS, UseCustomLineMode, tempUserCode, IncludeSlabsB, MyXML, P3)
                    End If
                Else
                    ' In custom-line mode MyB is not used: SurfaceLine builds an equivalent boring
                    ' at each wall face before the zone adjustment.
                    Dim boringL, boringR As New BoringHelpers.Boring(False)
                    Dim bl As New SurfaceLine
                    bl.GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, boringL, MySoils, P3)
                    bl.GenerateEquivalentBoringAtX(MyN, MyW.RES.x + MyW.RES.W, DS, boringR, MySoils, P3)

                    SoilZone.AdjustBoringForZones(boringL, MyN, MyW.RES.x, MySoils, DS.SoilZones)
                    SoilZone.AdjustBoringForZones(boringR, MyN, MyW.RES.x + MyW.RES.W, MySoils, DS.SoilZones)

                    If SidesToInclude <= 0 Then Call Calculate_VerticalStresses_SoilLeftSide(MyN, MyW, boringL, MyST, MyGWT, MySoils, MyI, DS, UseCustomLineMode, tempUserCode, IncludeSlabsB, MyXML, P3)
                    ' The right side runs for zero or positive values, which gives the same
                    ' selection as the shared-boring branch above.
                    If SidesToInclude >= 0 Then Call Calculate_VerticalStresses_SoilRightSide(MyN, MyW, boringR, MyST, MyGWT, MySoils, MyI, DS, UseCustomLineMode, tempUserCode, IncludeSlabsB, MyXML, P3)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Calculates the vertical stresses assuming a surface with no inclination
        ''' </summary>
        ''' <param name="MyN">Number of Stage</param>
        ''' <param name="MyW">WallResults Class with all the data for output</param>
        ''' <param name="MyB">Boring Line as defined by the user or by the project surface</param>
        ''' <param name="MyST">Stage Data like surface and waterlevels</param>
        ''' <param name="MyGWT">Groundwater Data</param>
        ''' <param name="MySoils">Soil Database</param>
        ''' <param name="MyI">Project Information</param>
        ''' <param name="DS">DesignSection Class</param>
        ''' <param name="MyXML">Class that prepares calculation notes for HTML output</param>
        ''' <remarks></remarks>
        Public Shared Sub Calculate_VerticalStresses_Soil_BASE(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByVal MyB As BoringHelpers.Boring, ByVal MyST As StageListHelpers.StageSettings, ByVal MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef IncludeSlabsB As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel)
            ' Combined routine: builds the total vertical stress on the left face (AtRestT) and
            ' the right face (AtRestU) from one boring MyB, then stores the effective stresses in
            ' AtRestV and ResultsRa.
            Dim i, k As Integer
            Dim m As Integer = 1
            Dim iSoilL, iSoilR As Integer
            Dim gg, WP, CollectedValue As Double
            Dim ConversionFactor As Double = 1000
            Dim ScratchW, dEL As Double
            ScratchW = MyW.RES.Top
            ' All four result columns for this stage are cleared first, so rows above the ground
            ' surface end as zero.
            For i = 0 To MyW.RES.EL.GetUpperBound(0)
                MyW.AtRestT(i, MyN) = 0
                MyW.AtRestU(i, MyN) = 0
                MyW.AtRestV(i, MyN) = 0
                MyW.ResultsRa(i, MyN) = 0
            Next
            ' Dividing by ConversionFactor is the same as multiplying by MyI.ConvG; the initial
            ' 1000 is always replaced.
            ConversionFactor = 1 / MyI.ConvG
            ' These trackers hold the last reported soil index per face. The left one starts at
            ' the upper bound of LeftSurface and the right one at 0, so a sample note is written
            ' at the first row whose index differs from that start value.
            iSoilL = MyST.LeftSurface.GetUpperBound(0)
            iSoilR = 0
            Dim xL As Double = MyW.RES.x
            Dim xR As Double = MyW.RES.x + MyW.RES.W
            Dim ySurfaceL As Double = ModMain.Y_Surface(xL, MyST)
            Dim ySurfaceR As Double = ModMain.Y_Surface(xR, MyST)
            Dim yWaterL As Double = MODwater.Y_water(MyN, MyST.WaterData, xL, xL)
            Dim yWaterR As Double = MODwater.Y_water(MyN, MyST.WaterData, xR, xR)
            'Calculate total horizontal force on the left side
            MyW.AtRestT(0, MyN) = 0
            MyW.AtRestT(0, MyN) = 0
            ' When the wall top lies below the left surface, row 0 starts from the SVE value at
            ' the top instead of from zero. The per-row sums below then build on it.
            If ScratchW < ySurfaceL Then
                gg = ModMain.SVE(MyN, MyW.RES.x, ScratchW, yWaterL, 0, MyST, MyB, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, SoilCodeDefaults.Columns(0), False)
                MyW.AtRestT(0, MyN) += gg
            End If
            'The gg relates to the scratch surface (scratch = ysurf or ysurf - eps) and to yw.
            If MyB.Nlayers = 1 Then
                ' One layer: Layers(1) supplies the unit weight for every row. The total weight is
                ' used at or below the water level and the dry weight above it.
                m = 1
                For i = 1 To MyW.AtRestT.GetUpperBound(0)
                    MyW.AtRestT(i, MyN) = 0
                    If MyW.RES.EL(i) <= yWaterL Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceL Then
                        ' Only the part of each step below the surface counts. Example: EL(i−1) =
                        ' 12, EL(i) = 9, surface 10, WP = 18 adds 18 * (10 − 9) = 18.
                        MyW.AtRestT(i, MyN) = MyW.AtRestT(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceL) - MyW.RES.EL(i))
                    End If
                Next
            ElseIf MyB.Nlayers > 1 Then
                m = 1
                For i = 1 To MyW.AtRestT.GetUpperBound(0)
                    ' The layer index moves down by at most one layer per row, once the row falls
                    ' below the next layer's top elevation. Math.Min keeps it within Nlayers.
                    If m + 1 <= MyB.Nlayers AndAlso MyW.RES.EL(i) < MyB.Layers(m + 1).EL Then m += 1
                    m = Math.Min(m, MyB.Nlayers)
                    If MyW.RES.EL(i) <= yWaterL Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceL Then
                        MyW.AtRestT(i, MyN) = MyW.AtRestT(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceL) - MyW.RES.EL(i))
                    End If
                Next
            End If
            ' Ponded water above the left surface: from the first row at or below the water level,
            ' rows still at or above the surface take the water pressure as their total stress.
            ' Deeper rows gain the weight of the water column gg.
            If yWaterL > ySurfaceL Then
                For i = 1 To MyW.RES.EL.GetUpperBound(0)
                    If MyW.RES.EL(i) <= yWaterL Then
                        ' Example: water 2 above the surface with Height * ConvG = 10 gives gg =
                        ' 20, which is added to every soil row from there down.
                        gg = (yWaterL - ySurfaceL) * MyGWT.Height / ConversionFactor
                        For k = i To MyW.NodeCount
                            If MyW.RES.EL(k) >= ySurfaceL Then
                                MyW.AtRestT(k, MyN) = MyW.WaterPressureO(k, MyN)
                            ElseIf MyW.RES.EL(k) < ySurfaceL Then
                                MyW.AtRestT(k, MyN) += gg
                            End If
                        Next
                        Exit For
                    End If
                Next
            End If
            ' The right face repeats the left-face steps, using xR, ySurfaceR, yWaterR,
            ' WaterPressureP and AtRestU, with the same boring MyB.
            MyW.AtRestU(0, MyN) = 0
            If ScratchW < ySurfaceR Then
                gg = ModMain.SVE(MyN, MyW.RES.x + MyW.RES.W, ScratchW, yWaterR, 0, MyST, MyB, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, SoilCodeDefaults.Columns(0), False)
                MyW.AtRestU(0, MyN) += gg
            End If
            If MyB.Nlayers = 1 Then
                m = 1 'Note that I changed only one as I calculate for only one
                For i = 1 To MyW.NodeCount
                    MyW.AtRestU(i, MyN) = 0
                    If MyW.RES.EL(i) <= yWaterR Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceR Then
                        MyW.AtRestU(i, MyN) = MyW.AtRestU(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceR) - MyW.RES.EL(i))
                    End If
                Next
            ElseIf MyB.Nlayers > 1 Then
                m = 1
                For i = 1 To MyW.NodeCount
                    MyW.AtRestU(i, MyN) = 0
                    If m + 1 <= MyB.Nlayers AndAlso MyW.RES.EL(i) < MyB.Layers(m + 1).EL Then m += 1
                    m = Math.Min(m, MyB.Nlayers)
                    If MyW.RES.EL(i) <= yWaterR Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceR Then
                        MyW.AtRestU(i, MyN) = MyW.AtRestU(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceR) - MyW.RES.EL(i))
                    End If
                Next
            End If
            If yWaterR > ySurfaceR Then
                'Lower the line till you reach the water or tip
                For i = 0 To MyW.NodeCount
                    If MyW.RES.EL(i) <= yWaterR Then
                        gg = (yWaterR - ySurfaceR) * MyGWT.Height / ConversionFactor
                        For k = i To MyW.NodeCount
                            ' On one line, the Else belongs to the single-line If, so each row
                            ' either copies the water pressure or adds gg, never both.
                            If MyW.RES.EL(k) >= ySurfaceR Then MyW.AtRestU(k, MyN) = MyW.WaterPressureP(k, MyN) Else If MyW.RES.EL(k) < ySurfaceR Then MyW.AtRestU(k, MyN) += gg
                        Next
                        Exit For
                    End If
                Next
            End If
            'INFO Water plug left and right: water that cannot pass in or out of the excavation
            If MyST.WaterData.UseLining Then
                ' With lining, the ponded-water weight is taken back out of the total stress on a
                ' plugged face. The left face is plugged only when UseCenterWaterDrawdown is set.
                MyXML.Add_SimpleText("Lining is used (excavation side does not permit water to pass).")
                If MyST.UseCenterWaterDrawdown Then
                    MyXML.Add_SimpleText("Left excavation side is plugged.")
                    dEL = ySurfaceL    'do a complete plug
                    gg = yWaterL - dEL
                    gg = Math.Max(gg, 0)
                    ' Multiplying by ConvG gives the same scaling as dividing by ConversionFactor
                    ' above, so gg matches the weight added in the ponding step.
                    gg = gg * MyGWT.Height * MyI.ConvG
                    If gg > 0 Then
                        For i = 0 To MyW.NodeCount
                            ' Only rows at or below both the water level and the surface are
                            ' reduced, which are the same rows that gained gg earlier.
                            If MyW.RES.EL(i) <= yWaterL And MyW.RES.EL(i) <= dEL Then
                                MyW.AtRestT(i, MyN) += -gg
                            End If

                        Next
                    End If
                End If
                If MyST.UseSeepage Then
                    ' The right-face plug depends on MyST.UseSeepage, not on the drawdown flag
                    ' used for the left face.
                    MyXML.Add_SimpleText("Right excavation side is plugged.")
                    dEL = ySurfaceR    'do a complete plug
                    gg = yWaterR - dEL
                    gg = Math.Max(gg, 0)
                    gg = gg * MyGWT.Height * MyI.ConvG
                    If gg > 0 Then
                        For i = 0 To MyW.NodeCount
                            If MyW.RES.EL(i) <= yWaterR And MyW.RES.EL(i) <= dEL Then
                                MyW.AtRestU(i, MyN) += -gg
                            End If
                        Next
                    End If
                End If
            End If
            'RESULT
            i = 0
            Dim iSoilLTop As Integer = MyW.ActiveSpringsA(i).SoilIndex(MyN)
            Dim iSoilRTop As Integer = MyW.PassiveSpringsA(i).SoilIndex(MyN)

            ' Effective stress is total minus water pressure per row, left into AtRestV and right
            ' into ResultsRa, so WaterPressureO and WaterPressureP must already hold this stage's
            ' values.
            For i = 0 To MyW.NodeCount
                MyW.AtRestV(i, MyN) = MyW.AtRestT(i, MyN) - MyW.WaterPressureO(i, MyN)
                MyW.ResultsRa(i, MyN) = MyW.AtRestU(i, MyN) - MyW.WaterPressureP(i, MyN)
                ' A sample note is written where the soil index of the row's ActiveSpringsB entry
                ' differs from the tracker, and at the last node, but only when the effective
                ' stress there is non-zero. The tracker is updated whether or not a note is
                ' written.
                If MyW.ActiveSpringsB(i).SoilIndex(MyN) <> iSoilL Or i = MyW.NodeCount Then
                    If MyW.AtRestV(i, MyN) <> 0 Then
                        MyXML.Add_SimpleText("Sample vertical effective stress calculation on left wall side at El. " & Math.Round(MyW.RES.EL(i), 3) & " " & DS.ProjectInfo.UnitL)
                        'WATER
                        MyXML.Add_SimpleEqual("Total vertical stress on left side " & GREEK_Sigma, "v.total.L", Math.Round(MyW.AtRestT(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_SimpleEqual("Water pressure on left side at point u", "water.L", Math.Round(MyW.WaterPressureO(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterSubtract(GREEK_Sigma, "v.eff", GREEK_Sigma, "v.total.L", "u", "water.L", Math.Round(MyW.AtRestV(i, MyN), 3), DS.ProjectInfo.UnitS)
                    End If
                    iSoilL = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                End If
                ' Same reporting for the right face, using PassiveSpringsB's soil index and
                ' ResultsRa.
                If MyW.PassiveSpringsB(i).SoilIndex(MyN) <> iSoilR Or i = MyW.NodeCount Then
                    If MyW.ResultsRa(i, MyN) <> 0 Then
                        MyXML.Add_SimpleText("Sample vertical effective stress calculation on right wall side at El. " & Math.Round(MyW.RES.EL(i), 3) & " " & DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("Total vertical stress on right side " & GREEK_Sigma, "v.total.R", Math.Round(MyW.AtRestU(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_SimpleEqual("Water pressure on right side at point u", "water.R", Math.Round(MyW.WaterPressureP(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterSubtract(GREEK_Sigma, "v.eff", GREEK_Sigma, "v.total.R", "u", "water.R", Math.Round(MyW.ResultsRa(i, MyN), 3), DS.ProjectInfo.UnitS)
                    End If
                    iSoilR = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Calculates the vertical stresses assuming a surface with no inclination
        ''' </summary>
        ''' <param name="MyN">Number of Stage</param>
        ''' <param name="MyW">WallResults Class with all the data for output</param>
        ''' <param name="MyB">BoringL Line Line as defined by the user or by the project surface</param>
        ''' <param name="MyST">Stage Data like surface and waterlevels</param>
        ''' <param name="MyGWT">Groundwater Data</param>
        ''' <param name="MySoils">Soil Database</param>
        ''' <param name="MyI">Project Information</param>
        ''' <param name="DS">DesignSection Class</param>
        ''' <param name="MyXML">Class that prepares calculation notes for HTML output</param>
        ''' <remarks></remarks>
        Public Shared Sub Calculate_VerticalStresses_SoilLeftSide(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyB As BoringHelpers.Boring, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef IncludeSlabsB As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel)
            ' Left-face version for a boring already adjusted to the left face. It writes only
            ' AtRestT and AtRestV, so the right-face columns from another call stay intact.
            Dim i, k As Integer
            Dim m As Integer = 1
            Dim iSoilL As Integer
            Dim gg, WP, CollectedValue As Double
            Dim ConversionFactor As Double = 1000
            Dim ScratchW As Double = MyW.RES.Top
            Dim dEL As Double
            ' Only the left columns are cleared, because the right-side routine can run in the
            ' same pass.
            For i = 0 To MyW.RES.EL.GetUpperBound(0)
                MyW.AtRestT(i, MyN) = 0
                MyW.AtRestV(i, MyN) = 0
            Next
            ConversionFactor = 1 / MyI.ConvG
            iSoilL = MyST.LeftSurface.GetUpperBound(0)
            Dim xL As Double = MyW.RES.x
            Dim xR As Double = MyW.RES.x + MyW.RES.W
            Dim ySurfaceL As Double = ModMain.Y_Surface(xL, MyST)
            Dim ySurfaceR As Double = ModMain.Y_Surface(xR, MyST)
            Dim yWaterL As Double = MODwater.Y_water(MyN, MyST.WaterData, xL, xL)
            Dim yWaterR As Double = MODwater.Y_water(MyN, MyST.WaterData, xR, xR)
            'Calculate total horizontal force on the left side
            MyW.AtRestT(0, MyN) = 0
            MyW.AtRestT(0, MyN) = 0
            ' Unlike the combined routine there is no SVE start value, so row 0 stays zero and the
            ' sum starts from the surface.
            If MyB.Nlayers = 1 Then
                m = 1
                For i = 1 To MyW.AtRestT.GetUpperBound(0)
                    MyW.AtRestT(i, MyN) = 0
                    If MyW.RES.EL(i) <= yWaterL Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceL Then
                        MyW.AtRestT(i, MyN) = MyW.AtRestT(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceL) - MyW.RES.EL(i))
                    End If
                Next
            ElseIf MyB.Nlayers > 1 Then
                m = 1
                For i = 1 To MyW.AtRestT.GetUpperBound(0)
                    ' The layer index moves down by at most one layer per row, as in the combined
                    ' routine.
                    If m + 1 <= MyB.Nlayers AndAlso MyW.RES.EL(i) < MyB.Layers(m + 1).EL Then m += 1
                    m = Math.Min(m, MyB.Nlayers)
                    If MyW.RES.EL(i) <= yWaterL Then
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightTotal / ConversionFactor
                    Else
                        WP = MySoils(MyB.Layers(m).SoilTypeIndex).UnitWeightDry / ConversionFactor
                    End If
                    If MyW.RES.EL(i) < ySurfaceL Then
                        MyW.AtRestT(i, MyN) = MyW.AtRestT(i - 1, MyN) + WP * (Math.Min(MyW.RES.EL(i - 1), ySurfaceL) - MyW.RES.EL(i))
                    End If
                Next
            End If
            ' The ponded-water handling matches the combined routine's left face: rows at or above
            ' the surface copy WaterPressureO and deeper rows gain gg.
            If yWaterL > ySurfaceL Then
                For i = 1 To MyW.RES.EL.GetUpperBound(0)
                    If MyW.RES.EL(i) <= yWaterL Then
                        gg = (yWaterL - ySurfaceL) * MyGWT.Height / ConversionFactor
                        For k = i To MyW.NodeCount
                            If MyW.RES.EL(k) >= ySurfaceL Then MyW.AtRestT(k, MyN) = MyW.WaterPressureO(k, MyN) Else If MyW.RES.EL(k) < ySurfaceL Then MyW.AtRestT(k, MyN) += gg
                        Next
                        Exit For
                    End If
                Next
            End If
            'INFO Water plug left and right: water that cannot pass in or out of the excavation
            If MyST.WaterData.UseLining Then
                MyXML.Add_SimpleText("Lining is used (excavation side does not permit water to pass).")
                If MyST.UseCenterWaterDrawdown Then
                    MyXML.Add_SimpleText("Left excavation side is plugged.")
                    ' The plug elevation is the Y of the last LeftSurface point, not the surface
                    ' interpolated at xL as in the combined routine.
                    dEL = MyST.LeftSurface(MyST.LeftSurface.GetUpperBound(0)).Y    'do a complete plug
                    gg = yWaterL - dEL
                    gg = Math.Max(gg, 0)
                    gg = gg * MyGWT.Height * MyI.ConvG
                    If gg > 0 Then
                        For i = 0 To MyW.NodeCount
                            ' Only rows at or below both the water level and the plug elevation
                            ' lose the plug weight gg.
                            If MyW.RES.EL(i) <= yWaterL And MyW.RES.EL(i) <= dEL Then MyW.AtRestT(i, MyN) += -gg
                        Next
                    End If
                End If
            End If
            'RESULT
            i = 0
            Dim iSoilLTop As Integer = MyW.ActiveSpringsA(i).SoilIndex(MyN)
            ' Effective stress and sample notes follow the combined routine's left-face logic; the
            ' tracker starts at the upper bound of LeftSurface.
            For i = 0 To MyW.NodeCount
                MyW.AtRestV(i, MyN) = MyW.AtRestT(i, MyN) - MyW.WaterPressureO(i, MyN)
                If MyW.ActiveSpringsB(i).SoilIndex(MyN) <> iSoilL Or i = MyW.NodeCount Then
                    If MyW.AtRestV(i, MyN) <> 0 Then
                        MyXML.Add_SimpleText("Sample vertical effective stress calculation on left wall side at El. " & Math.Round(MyW.RES.EL(i), 3) & " " & DS.ProjectInfo.UnitL)
                        'WATER
                        MyXML.Add_SimpleEqual("Total vertical stress on left side " & GREEK_Sigma, "v.total.L", Math.Round(MyW.AtRestT(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_SimpleEqual("Water pressure on left side at point u", "water.L", Math.Round(MyW.WaterPressureO(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterSubtract(GREEK_Sigma, "v.eff", GREEK_Sigma, "v.total.L", "u", "water.L", Math.Round(MyW.AtRestV(i, MyN), 3), DS.ProjectInfo.UnitS)
                    End If
                    iSoilL = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                End If
            Next
        End Sub


#End Region


    End Class

End Module
