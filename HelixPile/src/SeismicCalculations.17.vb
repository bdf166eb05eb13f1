Imports System.Math

Partial Module SeismicCalculations

    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Returns a reduction factor by soil state and depth. Depth is first converted by the
        ''' ratio of length factors between the MaterialTable entry for LayerNumber - 1 and entry 1,
        ''' so LayerNumber acts as a unit-system selector. DENSE keeps the default; MEDIUM, LOOSE
        ''' and the third state vary linearly with depth and are clipped between a state-specific
        ''' lower bound and the default. Matching is case-insensitive through ToUpper, and any other
        ''' string, a Nothing SoilState or a failed table lookup returns the default.
        ''' </summary>
        Public Shared Function GetSeismicReductionFactor(ByRef Depth As Double, ByRef LayerNumber As Integer, ByVal SoilState As String) As Double

            Dim d As Double = BinaryResources.GetDouble(9)
            Try
                Dim f As Double = Depth
                f *= UnitConversions.MaterialTable(LayerNumber - 1).L / UnitConversions.MaterialTable(1).L
                Select Case SoilState.ToUpper
                    Case "DENSE"
                        d = BinaryResources.GetDouble(9)
                    Case "MEDIUM"
                        ' The value is linear in the converted depth f. The Min and Max that
                        ' follow keep it between the default and this state's lower bound,
                        ' whatever f is.
                        d = BinaryResources.GetDouble(9) - (f - BinaryResources.GetDouble(487)) / BinaryResources.GetDouble(880) * BinaryResources.GetDouble(186)
                        d = Min(d, BinaryResources.GetDouble(9))
                        d = Max(d, BinaryResources.GetDouble(147))
                    Case "LOOSE"
                        d = BinaryResources.GetDouble(9) - (f - BinaryResources.GetDouble(93)) / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(2)
                        d = Min(d, BinaryResources.GetDouble(9))
                        d = Max(d, BinaryResources.GetDouble(5))
                    Case TextDecoder.Decode("", 61584)
                        d = BinaryResources.GetDouble(9) - (f - BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(487) * BinaryResources.GetDouble(2)
                        d = Min(d, BinaryResources.GetDouble(9))
                        d = Max(d, BinaryResources.GetDouble(5))
                End Select
            Catch ex As Exception

            End Try
            Return d
        End Function


        ''' <summary>
        ''' Returns a * ln(Depth) + b for the scaled depth, clamped between the floor constant and
        ''' the default. Depth is converted by the ratio of the entry's Dx to entry 1's L, unless
        ''' LayerNumber is 2, and is then multiplied by a constant. Zero or negative depth and any
        ''' exception give the default, and the clamp runs on every path.
        ''' </summary>
        Public Shared Function GetLogarithmicSeismicFactor(ByRef InputDepth As Double, ByRef LayerNumber As Integer) As Double

            Dim UnLmitedFormula As Double = BinaryResources.GetDouble(9)
            Dim Depth As Double = InputDepth
            Try
                If LayerNumber <> 2 Then Depth *= UnitConversions.MaterialTable(LayerNumber - 1).Dx / UnitConversions.MaterialTable(1).L
                Depth *= BinaryResources.GetDouble(241)
                If Depth > BinaryResources.GetDouble(8) Then
                    UnLmitedFormula = BinaryResources.GetDouble(881) * Log(Depth) + BinaryResources.GetDouble(882)
                Else
                    UnLmitedFormula = BinaryResources.GetDouble(9)
                End If
            Catch ex As Exception
                UnLmitedFormula = BinaryResources.GetDouble(9)
            End Try
            UnLmitedFormula = Min(UnLmitedFormula, BinaryResources.GetDouble(9))
            UnLmitedFormula = Max(UnLmitedFormula, BinaryResources.GetDouble(82))
            Return UnLmitedFormula
        End Function

        ''' <summary>
        ''' Computes a soil factor from a case-sensitive soil description. Each listed class gives
        ''' f1 = A - B * ComplexFactor * p, bounded below by f2 and above by f3; because Max runs
        ''' before Min, f3 wins if f2 ever exceeds it. "None" and any unlisted text leave all three
        ''' at the default, so the result is the default.
        ''' </summary>
        Public Shared Function DM08_EQ_SsFactor(ByVal SoilCohesionType As String, ByVal ComplexFactor As Double, ByVal p As Double) As Double
            Dim f1 As Double = BinaryResources.GetDouble(9)
            Dim f2 As Double = BinaryResources.GetDouble(9)
            Dim f3 As Double = BinaryResources.GetDouble(9)
            Select Case SoilCohesionType
                Case "None"
                    f1 = BinaryResources.GetDouble(9)
                    f2 = BinaryResources.GetDouble(9)
                    f3 = BinaryResources.GetDouble(9)
                Case "Very Dense to Dense"
                    f2 = BinaryResources.GetDouble(9)
                    f3 = BinaryResources.GetDouble(51)
                    f1 = BinaryResources.GetDouble(52) - BinaryResources.GetDouble(22) * ComplexFactor * p
                Case "Dense To Medium Dense"
                    f2 = BinaryResources.GetDouble(9)
                    f3 = BinaryResources.GetDouble(83)
                    f1 = BinaryResources.GetDouble(475) - BinaryResources.GetDouble(111) * ComplexFactor * p
                Case "Medium Dense TO Loose"
                    f2 = BinaryResources.GetDouble(247)
                    f3 = BinaryResources.GetDouble(239)
                    f1 = BinaryResources.GetDouble(883) - BinaryResources.GetDouble(83) * ComplexFactor * p
                Case "Very Loose"
                    f2 = BinaryResources.GetDouble(9)
                    f3 = BinaryResources.GetDouble(230)
                    f1 = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(102) * ComplexFactor * p
            End Select
            f1 = Max(f1, f2)
            f1 = Min(f1, f3)
            Return f1

        End Function

        ''' <summary>
        ''' Adds the wall's seismic inertia as a distributed load on the solver nodes. The weight
        ''' per unit length from Calculate_WallLinearWeight is multiplied by SubGroupAcceleration,
        ''' and by a constant when WallSubGroupNumber &gt; 0, then loaded on every segment between
        ''' GWTable_PressureStart and EndWallNotch. Loads add into EarthquakeAc/Ad, or into
        ''' EarthquakeAe/Af when o_LoadCase is set, on top of earlier contributions for this
        ''' WallNumber. Exceptions are swallowed, so a failure partway leaves some nodes loaded.
        ''' </summary>
        Public Shared Sub Seismic_AddWallInertiaEffects(ByRef WallNumber As Integer, ByRef SubGroupAcceleration As Double, ByRef WallSubGroupNumber As Integer, ByRef DSM As WallAnalysis.WallSolver, ByRef Lvl As ProjectInfoHelper.ProjectInfo2, ByRef stageSettings As StageListHelpers.StageSettings, ByRef Formula As String, ByRef o_LoadCase As Boolean, ByRef o_LoadCombination As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef Wall As WallDesign.Wall, ByRef retainingWall As WallAnalysis.RetainingWall, ByRef ModelTheStructure As CountryLookup.ProjectModel)

            Try
                Dim DeadWeight As Double = Calculate_WallLinearWeight(Wall, Lvl, ModelTheStructure.Steel, ModelTheStructure.Concrete, ModelTheStructure.RebarSteel, ModelTheStructure.StructuralMaterials)
                Dim SubGroupLinearWeight = DeadWeight * SubGroupAcceleration
                ' Formula is ByRef and only appended to, so repeated calls build a running text
                ' log for the caller.
                Formula &= "W = " & Round(DeadWeight, 5) & " " & Lvl.Pigment & vbNewLine
                Formula &= "Fsubgroup = " & Round(SubGroupLinearWeight, 5) & " " & Lvl.Pigment & vbNewLine
                If o_LoadCombination Then

                    report.Add_SimpleEqual("Subgroup [" & retainingWall.Name & "] DeadWeight", "W" & retainingWall.Name, CStr(Round(DeadWeight, 3)), Lvl.Pigment)
                    ' The 0.375 and 9.81 shown here are report text only; the value printed is the
                    ' one computed from SubGroupAcceleration.
                    report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextEleven & " x Masses on Wall ", "Fsub" & retainingWall.Name, "0.375", "W" & retainingWall.Name, "g", "9.81", CStr(Round(SubGroupLinearWeight, 3)), Lvl.Grade)
                End If
                Dim SubGroupValueMultiplier As Double = BinaryResources.GetDouble(9)
                If WallSubGroupNumber > 0 Then
                    SubGroupValueMultiplier = BinaryResources.GetDouble(3)
                End If
                SubGroupLinearWeight *= SubGroupValueMultiplier
                ' By default the load runs to the last node. With EQ_Hexc it stops at the lower of
                ' the two ground surfaces, but only when that elevation lies on the wall between
                ' Top - L and Top, and never before node 1.
                Dim EndWallNotch As Integer = DSM.NodeCount()
                If stageSettings.EQ_Hexc Then
                    Dim Y As Double = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y
                    Dim YTmp As Double = stageSettings.RightSurface(0).Y
                    Dim YEnd As Double = Min(Y, YTmp)
                    If YEnd <= DSM.RES.Top And YEnd >= DSM.RES.Top - DSM.RES.L Then
                        EndWallNotch = WallDesign.Find_iAtEL(DSM, YEnd)
                    Else
                        EndWallNotch = EndWallNotch
                    End If
                    EndWallNotch = Max(EndWallNotch, 1)
                End If
                Dim GWTable_PressureStart As Integer
                ' The start node stays 0 when the first node already sits at the wall top,
                ' compared to four decimals; otherwise it is the node at the top elevation, at
                ' least 1. For example, EL(0) = 12.00003 and Top = 12 round alike, so loading
                ' starts at node 0.
                If Round(DSM.RES.EL(0), 4) <> Round(DSM.RES.Top, 4) Then
                    GWTable_PressureStart = WallDesign.Find_iAtEL(DSM, DSM.RES.Top)
                    GWTable_PressureStart = Max(GWTable_PressureStart, 1)
                End If
                Dim i As Integer
                If Not o_LoadCase Then
                    ' Node i gets Ac as the far end of segment (i-1, i) and Ad as the near end of
                    ' segment (i, i+1). Each interior node therefore gets both terms, and the two
                    ' boundary nodes get one each.
                    For i = GWTable_PressureStart To EndWallNotch
                        If i > GWTable_PressureStart Then DSM.EarthquakeAc(i, WallNumber) += SubGroupLinearWeight
                        If i < EndWallNotch Then DSM.EarthquakeAd(i, WallNumber) += SubGroupLinearWeight
                    Next
                Else
                    For i = GWTable_PressureStart To EndWallNotch
                        If i > GWTable_PressureStart Then DSM.EarthquakeAe(i, WallNumber) += SubGroupLinearWeight
                        If i < EndWallNotch Then DSM.EarthquakeAf(i, WallNumber) += SubGroupLinearWeight
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Element version of the inertia load. The weight uses the wall section chosen by
        ''' Element.WallProperty(WallNumber), and the loaded range runs from the node at Element.Top
        ''' to the node at Element.Bottom, capped at the last node. Scaling, report, target arrays
        ''' and swallowed exceptions otherwise follow Seismic_AddWallInertiaEffects.
        ''' </summary>
        Public Shared Sub Seismic_AddWallElementInertiaEffects(ByRef Element As BeamDrawing.WallElement, ByRef WallNumber As Integer, ByRef SubGroupAcceleration As Double, ByRef WallSubGroupNumber As Integer, ByRef DSM As WallAnalysis.WallSolver, ByRef Lvl As ProjectInfoHelper.ProjectInfo2, ByRef stageSettings As StageListHelpers.StageSettings, ByRef Formula As String, ByRef o_LoadCase As Boolean, ByRef LoadCaseNumber As Integer, ByRef Wall() As WallDesign.Wall, ByRef o_LoadCombination As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef ModelTheStructure As CountryLookup.ProjectModel)

            Try
                Dim DeadWeight As Double = Calculate_WallLinearWeight(Wall(Element.WallProperty(WallNumber)), Lvl, ModelTheStructure.Steel, ModelTheStructure.Concrete, ModelTheStructure.RebarSteel, ModelTheStructure.StructuralMaterials)
                Dim SubGroupLinearWeight = DeadWeight * SubGroupAcceleration
                Formula &= TextDecoder.Decode("", 57476) & Element.Name & " W_ = " & Round(DeadWeight, 5) & " " & Lvl.Pigment & vbNewLine
                Formula &= "Fsubgroup_ = " & Round(SubGroupLinearWeight, 5) & " " & Lvl.Pigment & vbNewLine
                If o_LoadCombination Then
                    report.Add_SimpleText("Subgroup [" & Element.Name & "]   Self Weight" & Wall(Element.WallProperty(WallNumber)).Name & TextDecoder.Decode("", 59532) & stageSettings.Name)
                    report.Add_SimpleEqual("Subgroup [" & Element.Name & "]   ", "W" & Element.Name, CStr(Round(DeadWeight, 3)), Lvl.Pigment)
                    report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextEleven & " x Mass ", "Fsub" & Element.Name, "0.375", "W" & Element.Name, "g", "9.81", CStr(Round(SubGroupLinearWeight, 3)), Lvl.Grade)
                End If
                Dim SubGroupValueMultiplier As Double = BinaryResources.GetDouble(9)
                If WallSubGroupNumber > 0 Then
                    SubGroupValueMultiplier = BinaryResources.GetDouble(3)
                End If
                SubGroupLinearWeight *= SubGroupValueMultiplier
                Dim WallWidth_Top_Index As Integer = WallDesign.Find_iAtEL(DSM, Element.Bottom)
                WallWidth_Top_Index = Min(WallWidth_Top_Index, DSM.RES.EL.GetUpperBound(0))
                ' With EQ_Hexc the end moves to the lower of the two ground surfaces, raised to
                ' Element.Bottom if the ground lies below the element. The move applies only when
                ' that elevation is between Top - L and RES.EL(0).
                If stageSettings.EQ_Hexc Then
                    Dim Y As Double = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y
                    Dim YTmp As Double = stageSettings.RightSurface(0).Y
                    Dim YStart As Double = Min(Y, YTmp)
                    YStart = Max(YStart, Element.Bottom)
                    If YStart <= DSM.RES.EL(0) And YStart >= DSM.RES.Top - DSM.RES.L Then
                        WallWidth_Top_Index = WallDesign.Find_iAtEL(DSM, YStart)
                    Else
                        WallWidth_Top_Index = WallWidth_Top_Index
                    End If
                    WallWidth_Top_Index = Max(WallWidth_Top_Index, 1)
                End If
                Dim GWTable_WallWidthStart As Integer
                GWTable_WallWidthStart = WallDesign.Find_iAtEL(DSM, Element.Top)
                GWTable_WallWidthStart = Max(GWTable_WallWidthStart, 1)
                Dim i As Integer
                If Not o_LoadCase Then
                    For i = GWTable_WallWidthStart To WallWidth_Top_Index
                        If i > GWTable_WallWidthStart Then DSM.EarthquakeAc(i, WallNumber) += SubGroupLinearWeight
                        If i < WallWidth_Top_Index Then DSM.EarthquakeAd(i, WallNumber) += SubGroupLinearWeight
                    Next
                Else
                    For i = GWTable_WallWidthStart To WallWidth_Top_Index
                        If i > GWTable_WallWidthStart Then DSM.EarthquakeAe(i, WallNumber) += SubGroupLinearWeight
                        If i < WallWidth_Top_Index Then DSM.EarthquakeAf(i, WallNumber) += SubGroupLinearWeight
                    Next
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Returns the wall's dead weight per unit length along the wall. Each type builds a weight
        ''' from a cross-section area and material unit weights, dividing scaled areas by Area12,
        ''' and the total is divided by S at the end. A WallType without a branch returns 0, because
        ''' DeadWeight_Wall keeps its default. S = 0 gives an infinite or NaN Double rather than an
        ''' exception.
        ''' </summary>
        Public Shared Function Calculate_WallLinearWeight(ByRef Wall As WallDesign.Wall, ByRef Lvl As ProjectInfoHelper.ProjectInfo2, ByRef SteelArray As MaterialRoutines.Material(), ByRef ConcArray As MaterialRoutines.Material(), ByRef RebarArray As MaterialRoutines.Material(), ByRef TimberArray As MaterialRoutines.Material()) As Double

            Dim DeadWeight_Wall As Double
            Dim ConcreteDensity As Double = ConcArray(Wall.ConcMatIndex).UnitWeight
            ' Holds the rebar material's unit weight, which weighs the bar area in reinforced
            ' sections.
            Dim ResteelSafeStress As Double = RebarArray(Wall.ConcSteelIndex).UnitWeight
            Dim SteelDensity As Double = SteelArray(Wall.SteelMatIndex).UnitWeight
            Dim TimberDensity As Double = TimberArray(Wall.TimberMatIndex).UnitWeight
            ' Area12 is Lvl.Scale raised to a constant power; every section area measured in
            ' scaled units is divided by it.
            Dim Area12 As Double = Pow(Lvl.Scale, BinaryResources.GetDouble(11))
            Select Case Wall.WallType

                Case enuWallType.SoilMixing
                    ' Two SoilMixing classes use a Width-based area with the timber material's
                    ' unit weight. Every other class uses the steel-beam, plain-concrete or
                    ' reinforced-concrete formulas shared with Diaphragm.
                    Select Case Wall.WallTypeClassIndex
                        Case BinaryResources.GetInt(78)
                            DeadWeight_Wall = BinaryResources.GetDouble(10) * Pow(Wall.Width, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15) * TimberDensity
                        Case BinaryResources.GetInt(172)
                            DeadWeight_Wall = Pow(Wall.Width, BinaryResources.GetDouble(11)) * TimberDensity
                        Case Else
                            If Wall.UseReinforcement = False And Wall.UsePlainConcrete = False Then
                                DeadWeight_Wall = Wall.Beam.A * SteelDensity / Area12
                            ElseIf Wall.UsePlainConcrete Then
                                DeadWeight_Wall = Wall.Diaphragm(0).Area * ConcreteDensity / Area12
                            Else
                                ' In the reinforced case, the concrete area is the section minus
                                ' the top bars (count Position2 times bar area) and is weighed as
                                ' concrete. The bar area is weighed with the rebar unit weight.
                                DeadWeight_Wall = ((Wall.Diaphragm(0).Area - Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea) * ConcreteDensity + Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea * ResteelSafeStress) / Area12
                            End If
                    End Select
                ' S multiplies here and divides at the end, so the result is Sheet.Area *
                ' SteelDensity / Area12.
                Case enuWallType.SheetPile
                    DeadWeight_Wall = Wall.Sheet.Area * SteelDensity * Wall.S / Area12
                ' The secant area comes from SecantWall_Area for groups of empty piles or for one
                ' pile of different size. Otherwise it is the intersecting-circles area for the
                ' section height at a scaled spacing, times a constant. Widths and spacings are
                ' scaled by Lvl.Scale first.
                Case enuWallType.SecantWall
                    Dim TotalSecantArea As Double
                    If Wall.Secant_MultipleEmptyPiles Then
                        Dim EmptyArea As Double = Wall.Width * Lvl.Scale
                        Dim GroupArea As Double = EmptyArea
                        Dim EmptyPiles As Integer = Wall.Secant_NemptyPiles
                        If Wall.Secant_EmptyPile_Different Then GroupArea = Wall.Secant_EmptyPile_Size * Lvl.Scale
                        Dim Spacing As Double = Wall.S * Lvl.Scale
                        TotalSecantArea = WallDesign.SecantWall_Area(EmptyArea, GroupArea, Spacing, EmptyPiles)
                    ElseIf Wall.Secant_EmptyPile_Different Then
                        Dim EmptyArea As Double = Wall.Width * Lvl.Scale
                        Dim GroupArea As Double = Wall.Secant_EmptyPile_Size * Lvl.Scale
                        Dim Spacing As Double = Wall.S * Lvl.Scale
                        TotalSecantArea = WallDesign.SecantWall_Area(EmptyArea, GroupArea, Spacing, 1)
                    Else
                        TotalSecantArea = GeometryHelpers.Area_InteresectingCircles(Wall.Diaphragm(0).Height, BinaryResources.GetDouble(17) * Wall.S * Lvl.Scale) * BinaryResources.GetDouble(11)
                    End If
                    If Wall.UseReinforcement = False And Wall.UsePlainConcrete = False Then
                        DeadWeight_Wall = ((TotalSecantArea - Wall.Beam.A) * ConcreteDensity + Wall.Beam.A * SteelDensity) / Area12
                    ElseIf Wall.UsePlainConcrete Then
                        DeadWeight_Wall = TotalSecantArea * ConcreteDensity / Area12
                    Else

                        DeadWeight_Wall = ((TotalSecantArea - Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea) * ConcreteDensity + Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea * ResteelSafeStress) / Area12
                    End If
                Case enuWallType.Diaphragm
                    If Wall.UseReinforcement = False And Wall.UsePlainConcrete = False Then
                        DeadWeight_Wall = Wall.Beam.A * SteelDensity / Area12
                    ElseIf Wall.UsePlainConcrete Then
                        DeadWeight_Wall = Wall.Diaphragm(0).Area * ConcreteDensity / Area12
                    Else
                        DeadWeight_Wall = ((Wall.Diaphragm(0).Area - Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea) * ConcreteDensity + Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea * ResteelSafeStress) / Area12
                    End If
                Case enuWallType.BlockOfConcrete
                    ' A block of concrete subtracts both top and bottom bar areas from the
                    ' concrete and weighs them with the rebar unit weight.
                    DeadWeight_Wall = ((Wall.Diaphragm(0).Area - (Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea) - (Wall.Diaphragm(0).RSbot(0).Position2 * Wall.Diaphragm(0).RSbot(0).Bar.SteelArea)) * ConcreteDensity + ((Wall.Diaphragm(0).RStop(0).Position2 * Wall.Diaphragm(0).RStop(0).Bar.SteelArea) + (Wall.Diaphragm(0).RSbot(0).Position2 * Wall.Diaphragm(0).RSbot(0).Bar.SteelArea)) * ResteelSafeStress) / Area12
                Case enuWallType.CFA_Pile_End_Bearing
                    DeadWeight_Wall = ((Wall.Diaphragm(0).Area - Wall.Beam.A) * ConcreteDensity + Wall.Diaphragm(0).RStop(0).Position2 * Wall.Beam.A * SteelDensity) / Area12
                Case enuWallType.CombinedSheetWall
                    DeadWeight_Wall = Wall.CombinedSheet.Area * SteelDensity * Wall.S / Area12
                Case enuWallType.MyBoxSheetWall

                    DeadWeight_Wall = Wall.MyBoxSheet.Primary.Area * SteelDensity * Wall.S / Area12
                ' No Area12 is applied here. After the final division by S this gives Width *
                ' TimberDensity; for example, a width of 0.3 at a unit weight of 8 gives 2.4.
                Case enuWallType.Timber_Palanqui
                    DeadWeight_Wall = Wall.Width * Wall.S * TimberDensity
                Case enuWallType.Screw_and_Bladed_Pile
                    ' Same as the sheet pile, with the weight further divided by a constant.
                    DeadWeight_Wall = Wall.Sheet.Area * SteelDensity * Wall.S / Area12 / BinaryResources.GetDouble(85)
            End Select
            Return DeadWeight_Wall / Wall.S
        End Function

        ''' <summary>
        ''' Layers 1 to Nlayers are scanned only when the section uses springs. The scan stops at
        ''' the first layer whose soil type, looked up through SoilTypeIndex, is 1.
        ''' </summary>
        Public Shared Function SeismicParatieDoNotUse(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2)) As Boolean
            Dim ok As Boolean = False
            Dim EstimateIt As Boolean = False
            If designSection.UseSprings Then
                For i1 = 1 To boringData.Nlayers()
                    If soilLayers.Item(boringData.Layers(i1).SoilTypeIndex).SoilType = 1 Then
                        EstimateIt = True
                        Exit For
                    End If
                Next
            End If
            Return ok
        End Function
    End Class

    ' Wall types of WallDesign.Wall.WallType, numbered as WallDesign.WallAxialArea handles the same sections.
    Public Enum enuWallType
        SoilMixing = 0
        SheetPile = 1
        SecantWall = 2
        Diaphragm = 3
        BlockOfConcrete = 4
        CFA_Pile_End_Bearing = 5
        ''' <summary>
        ''' The numbering jumps from 5 to 8. Keep these values, since Calculate_WallLinearWeight
        ''' selects its branches by them and a WallType with no matching case weighs 0.
        ''' </summary>
        CombinedSheetWall = 8
        MyBoxSheetWall = 9
        Timber_Palanqui = 10
        Screw_and_Bladed_Pile = 11
    End Enum

End Module
