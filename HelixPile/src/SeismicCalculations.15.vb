Imports System.Math

Partial Module SeismicCalculations

    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Returns True only after a pressure has been distributed over the wall and written to it.
        ''' The peak force comes from the FactorSettingsLeft candidates, and the top, bottom and
        ''' water-table nodes come from the stage surfaces. It returns False when there are no
        ''' candidates, or when EQ_Hexc is set and the water-table node is negative.
        ''' </summary>
        Public Shared Function CALC_EQ_FX_FromAutoSearch(ByRef DesignSectionIndex As Integer, ByRef ByActiveOrPassive As Integer, ByRef Uw As WallAnalysis.WallSolver, ByRef stageSettings As StageListHelpers.StageSettings, ByRef SectionLinePassiveName As String, ByRef SectionLineActiveName As String, _
                                                    ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef CALCS As Boolean, ByRef sw As FormulaFormatting.FractionBuilder) As Boolean
            CALC_EQ_FX_FromAutoSearch = False
            ' With no candidates, the function returns False before anything is written to sw.
            If stageSettings.FactorSettingsLeft.Candidates Is Nothing Then Exit Function
            With stageSettings
                sw.Add_SimpleText(TextDecoder.Decode("", 61173))
                Dim Max_Plength As Double
                Dim lastdz As Integer
                If .EQ_Hexc Then
                    ' The scan stops at the first candidate, in array order, whose
                    ' ReferencePoint.Y is at or below the opposite side's elevation. lastdz stays
                    ' 0 if that is the first candidate or if none qualifies.
                    Dim InitialElev As Double = .ReturnSideElev(-ByActiveOrPassive)
                    For i As Integer = 0 To .FactorSettingsLeft.Candidates.GetUpperBound(0)
                        If .FactorSettingsLeft.Candidates(i).ReferencePoint.Y <= InitialElev Then
                            lastdz = i
                            Exit For
                        End If
                    Next
                    ' With lastdz = 0, the first candidate's force is scaled by the ratio of the
                    ' two heights below ViewElev. For example, with ViewElev 10, InitialElev 6,
                    ' candidate Y 2 and BestForce 80, the result is 80 × 4 / 8 = 40.
                    If lastdz = 0 Then
                        Dim ViewElev = .ReturnSideElev(ByActiveOrPassive)
                        Max_Plength = .FactorSettingsLeft.Candidates(lastdz).BestForce * (ViewElev - InitialElev) / (ViewElev - .FactorSettingsLeft.Candidates(lastdz).ReferencePoint.Y)
                    Else
                        ' Otherwise the force at InitialElev is interpolated between candidate
                        ' lastdz and the one before it.
                        Max_Plength = GeometryHelpers.Find_VALinBetweenX(InitialElev, .FactorSettingsLeft.Candidates(lastdz).ReferencePoint.Y, .FactorSettingsLeft.Candidates(lastdz).BestForce, .FactorSettingsLeft.Candidates(lastdz - 1).ReferencePoint.Y, .FactorSettingsLeft.Candidates(lastdz - 1).BestForce)
                    End If

                Else
                    ' Without EQ_Hexc, the force is the largest BestForce of all candidates.
                    ' Max_Plength starts at the Double default of 0, so all-negative forces yield
                    ' 0.
                    For i As Integer = 0 To .FactorSettingsLeft.Candidates.GetUpperBound(0)
                        Max_Plength = Max(Max_Plength, .FactorSettingsLeft.Candidates(i).BestForce)
                    Next
                End If
                Dim BI As Integer = WallDesign.Find_iAtEL(Uw, .WallBottomActive)
                Dim WallBottomText As String = TextDecoder.Decode("Wall Bottom Elev = ", 62281) & Math.Round(Uw.RES.EL(BI), 3) & units.Panel
                Dim WTIndex As Integer
                ' WTIndex becomes the LimitNd cut-off in EQ_DistributeTrapezoid. It comes from the
                ' first RightSurface point for ByActiveOrPassive ≤ 0, and from the last
                ' LeftSurface point otherwise.
                If ByActiveOrPassive <= 0 Then
                    WTIndex = WallDesign.Find_iAtEL(Uw, stageSettings.RightSurface(0).Y)
                Else
                    Dim lastu = stageSettings.LeftSurface.GetUpperBound(0)
                    WTIndex = WallDesign.Find_iAtEL(Uw, stageSettings.LeftSurface(lastu).Y)
                End If
                ' Under EQ_Hexc, the bottom node becomes the water-table node, and a negative
                ' index ends the function with False.
                If .EQ_Hexc Then
                    BI = WTIndex
                    If BI < 0 Then
                        Exit Function
                    End If
                    Dim WaterSurfaceText As String = TextDecoder.Decode("Water Surface Elev = ", 62804) & Math.Round(Uw.RES.EL(BI), 3) & units.Panel
                End If
                Dim WLIndex As Integer = Uw.RES.bc(DesignSectionIndex)
                Dim WTEL As Double = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y
                Dim WBEL As Double = stageSettings.RightSurface(0).Y
                ' For side −1 with the right surface above the left one, the top moves to the left
                ' surface node. The bottom then returns to the WallBottomActive node, undoing the
                ' EQ_Hexc bottom. Side 1 mirrors this when the right surface is lower. Side 0
                ' keeps the nodes found above.
                Select Case ByActiveOrPassive
                    Case -1
                        If WBEL > WTEL Then
                            WLIndex = WallDesign.Find_iAtEL(Uw, WTEL)
                            BI = WallDesign.Find_iAtEL(Uw, stageSettings.WallBottomActive)
                        End If
                    Case 1
                        If WBEL < WTEL Then
                            WLIndex = WallDesign.Find_iAtEL(Uw, WBEL)
                            BI = WallDesign.Find_iAtEL(Uw, stageSettings.WallBottomActive)
                        End If
                End Select
                Dim WaterLevelText As String = TextDecoder.Decode("Water Surface Elev = ", 57945) & Math.Round(Uw.RES.EL(WLIndex), 3) & units.Panel
                ' Under EQ_MO_TO_ROCK, the nodes from top to bottom on the chosen side are
                ' searched for soil type 5. The first match becomes the new bottom only if it lies
                ' below the top node. Side 0 runs no search, so GoBacki stays −1. The note is
                ' appended to the ByRef SectionLinePassiveName, so the caller sees it.
                If .EQ_MO_TO_ROCK Then
                    Dim GoBacki As Integer = -1
                    Select Case ByActiveOrPassive
                        Case -1
                            For i As Integer = WLIndex To BI
                                If Uw.ActiveSpringsB(i).SoilType(DesignSectionIndex) = 5 Then
                                    GoBacki = i
                                    Exit For
                                End If
                            Next
                        Case 1
                            For i As Integer = WLIndex To BI
                                If Uw.PassiveSpringsB(i).SoilType(DesignSectionIndex) = 5 Then
                                    GoBacki = i
                                    Exit For
                                End If
                            Next
                    End Select
                    If GoBacki > WLIndex Then
                        BI = GoBacki
                        SectionLinePassiveName &= SectionLineActiveName & TextDecoder.Decode(" and go back to Elev ", 62016) & Math.Round(Uw.RES.EL(GoBacki), 3) & TextDecoder.Decode("m", 62230)
                        If CALCS Then sw.Add_SimpleText(TextDecoder.Decode(" and go back to Elev ", 62016) & Math.Round(Uw.RES.EL(GoBacki), 3))
                    End If
                End If
                ' lastdz is reused as the upper bound of EL, so both arrays cover every elevation
                ' node that EQ_DistributeTrapezoid may write.
                lastdz = Uw.RES.EL.GetUpperBound(0)
                Dim Plength(lastdz) As Double
                Dim TrapezSurafce(lastdz) As Double
                ' EQ_DistributeTrapezoid recomputes this height from elevations and overwrites it
                ' through its ByRef P.
                Dim TotalTraphezHeight = Uw.RES.EL(WLIndex) - Uw.RES.EL(BI)

                ' Arguments map in order: top node as i, height as P, force as B, bottom as EndNd
                ' and WTIndex as LimitNd. The two names serve as S and BC, Plength and
                ' TrapezSurafce as QArray and R0Array, and CALCS as AddSummary.
                EQ_DistributeTrapezoid(stageSettings, Uw, WLIndex, TotalTraphezHeight, Max_Plength, BI, WTIndex, SectionLinePassiveName, SectionLineActiveName, Plength, TrapezSurafce, units, CALCS, sw)
                ' Nodes 0 through BI are written, with the sign set by the side.
                EQ_PassToWall(Uw, DesignSectionIndex, ByActiveOrPassive, Plength, TrapezSurafce, stageSettings, BI)
                CALC_EQ_FX_FromAutoSearch = True
            End With
        End Function
        Public Shared Sub CALC_EQ_Hydrodynamic(ByRef DesignSectionIndex As Integer, ByRef ViewActivePassiveIndex As Integer, ByRef IsBasementEQ As Integer, ByRef Uw As WallAnalysis.WallSolver, ByRef stageSettings As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef units As ProjectInfoHelper.ProjectInfo2, ByVal equivalentBoring As BoringHelpers.Boring, _
                                               ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef HydroStatic() As Double, ByRef DynSoilPressure() As Double, ByRef useWestergaard As Boolean, ByRef SoilLineName As String, _
                                               ByRef TotalDeepSoilList As List(Of EarthPressure.SoilLayer2), ByRef sf As SummaryTableBuilder.DesignSection, ByRef InsideSegment As Boolean, ByRef IncludeInLongCalc As Boolean, ByRef sw As FormulaFormatting.FractionBuilder, ByRef project As CountryLookup.ProjectModel)
            ' When InsideSegment is set, equivalentBoring is regenerated at the wall's x, or at
            ' XCoordinate() + W for basement cases.
            If InsideSegment Then
                If IsBasementEQ <= 0 Then
                    sf.SurfaceLines(0).GenerateEquivalentBoringAtX(DesignSectionIndex, Uw.RES.x, sf, equivalentBoring, TotalDeepSoilList, project)
                Else
                    sf.SurfaceLines(0).GenerateEquivalentBoringAtX(DesignSectionIndex, Uw.XCoordinate() + Uw.RES.W, sf, equivalentBoring, TotalDeepSoilList, project)
                End If
            End If
            Dim EQ_limit_Water = BinaryResources.GetDouble(454)
            ' The limit is converted from unit system 1 to the project's unit system by the ratio
            ' of the two MaterialTable L entries.
            EQ_limit_Water *= UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(units.UnitSystem - 1).L
            ' The limit is printed only once, on the −1 pass with the long calculation enabled.
            If IncludeInLongCalc And ViewActivePassiveIndex = -1 Then
                sw.Add_SimpleEqual(TextDecoder.Decode("Pressure Limit for difference soil types", 59982), TextDecoder.Decode("", 58686), Math.Round(EQ_limit_Water, BinaryResources.GetInt(20)), units.Panel & TextDecoder.Decode("g/(m*s2)", 60414))
            End If
            Dim WaterIndex = Uw.NodeCount()
            If stageSettings.EQ_Hexc Then WaterIndex = Uw.RES.bb(DesignSectionIndex)
            Dim PressEndi = Uw.NodeCount()
            ' Under EQ_Hexc, WaterIndex ends up as PressEndi, and a negative value ends the
            ' routine before the arrays are resized.
            If stageSettings.EQ_Hexc Then
                WaterIndex = PressEndi
                Select Case WaterIndex
                    Case Is < 0
                        Exit Sub
                End Select
            End If
            ' ReDim without Preserve clears both arrays. When EQ_IgnoreFreeWaterHydrodynamic is
            ' set, the caller therefore gets WaterIndex + 1 default entries.
            ReDim HydroStatic(WaterIndex), DynSoilPressure(WaterIndex)
            If stageSettings.EQ_IgnoreFreeWaterHydrodynamic Then
                If IncludeInLongCalc Then sw.Add_SimpleText(TextDecoder.Decode("Calculations for hygrodynamic pressure are not performed because they are assumed to be small due to the short duration of the earthquake (very high Impulse in short time).", 59262))
                Exit Sub
            End If
            Dim SurfaceElevRight As Double
            Dim SurfaceElevLeft As Double
            Dim ES As Integer
            Dim MaxElS As Double
            Dim ActualRight As Double
            Dim RightMaxSurface As Double
            Dim Elev As Double
            ' For non-basement cases, RightMaxSurface is the surface at the wall x, ActualRight is
            ' ReturnBottom() and ES stays 0. For basement cases, PressEndi is ReturnBottom()
            ' converted with CInt, and ES is the node at the surface at XCoordinate() + W. The
            ' MaxElS value set in this block is replaced in the next one when IsBasementEQ ≤ 0.
            If IsBasementEQ <= 0 Then
                MaxElS = SurfaceCalculations.Y_SurfaceNoWalls(Uw.XCoordinate() + Uw.RES.W, stageSettings)
                ActualRight = Uw.ReturnBottom()
                PressEndi = Uw.NodeCount()
            Else
                PressEndi = CInt(Uw.ReturnBottom())
                RightMaxSurface = SurfaceCalculations.Y_SurfaceNoWalls(Uw.XCoordinate(), stageSettings)
            End If
            If IsBasementEQ <= 0 Then
                MaxElS = SurfaceCalculations.Y_SurfaceNoWalls(Uw.XCoordinate(), stageSettings)
                Elev = stageSettings.WaterData.Z
                RightMaxSurface = MaxElS
            Else
                MaxElS = SurfaceCalculations.Y_SurfaceNoWalls(Uw.XCoordinate() + Uw.RES.W, stageSettings)
                ES = Uw.Find_iAtEL(MaxElS)
                Elev = stageSettings.WaterData.PrimaryValue
                ActualRight = MaxElS

            End If
            ES = Max(ES, 0)
            stageSettings.GetLeftRightWaterElev(SurfaceElevLeft, SurfaceElevRight, Uw)
            ' PBEndL and PBEndR are the water depths from each side's water elevation down to the
            ' WaterIndex node, floored at GetDouble(8).
            Dim PBEndL As Double = Max(SurfaceElevLeft - Uw.RES.EL(WaterIndex), BinaryResources.GetDouble(8))
            Dim PBEndR As Double = Max(SurfaceElevRight - Uw.RES.EL(WaterIndex), BinaryResources.GetDouble(8))
            Dim G As Double = BinaryResources.GetDouble(9)
            Dim p0 As Double = flowSettings.Height * units.Gap
            ' Abs makes the peak independent of the sign of the acceleration.
            Dim aOverG = Abs(stageSettings.EQ_ax)
            Dim PBMax As Double = aOverG * G
            Dim GoBackElev As Integer = -1
            Dim PressureAt_y As Double
            Dim WriteDetails As Boolean
            ' Nodes below the left water elevation get a dynamic pressure, and nodes at or above
            ' it get GetDouble(8) and skip the soil checks. When fm is set, nodes at or above
            ' RightMaxSurface jump to L1 keeping PressureAt_y from the previous node.
            For y = 0 To WaterIndex
                If Uw.RES.EL(y) < SurfaceElevLeft Then
                    WriteDetails = False
                    If stageSettings.fm Then
                        If Uw.RES.EL(y) >= RightMaxSurface Then GoTo L1
                    End If
                    PressureAt_y = DynamicWaterPressure(p0, PBMax, PBEndL, SurfaceElevLeft, Uw.RES.EL(y), useWestergaard, Uw.WaterPressureO(y, DesignSectionIndex))
                    If IncludeInLongCalc Then
                        ' Details are written only at the first node of each new soil index, at
                        ' WaterIndex and at PressEndi, using the overload that also writes to sw.
                        ' GoBackElev holds the last soil index written.
                        If GoBackElev <> Uw.ActiveSpringsA(y).SoilIndex(DesignSectionIndex) Or y = WaterIndex Or y = PressEndi Then
                            sw.Add_SimpleText(TextDecoder.Decode("Elevation for PW=", 62506) & Math.Round(Uw.RES.EL(y), 3))
                            PressureAt_y = DynamicWaterPressure(p0, PBMax, PBEndL, SurfaceElevLeft, Uw.RES.EL(y), useWestergaard, Uw.WaterPressureO(y, DesignSectionIndex), sw, units)
                            GoBackElev = Uw.ActiveSpringsA(y).SoilIndex(DesignSectionIndex)
                            WriteDetails = True
                        End If
                    End If
                Else
                    PressureAt_y = BinaryResources.GetDouble(8)
                    GoTo L1
                End If
                'Closer look
                If Uw.RES.EL(y) >= RightMaxSurface And stageSettings.WallTopActive > RightMaxSurface Then
                Else
                    ' On the −1 pass, nodes at or below RightMaxSurface whose ShearStiffnessX is
                    ' below the limit lose their water pressure. The 0 pass zeroes every node
                    ' reaching here, and the 1 pass keeps the value. WriteDetails makes the
                    ' explanation print at most once per detailed node.
                    Select Case ViewActivePassiveIndex
                        Case -1
                            If Uw.RES.EL(y) <= RightMaxSurface Then
                                Dim kp = UnitConversions.SoilAt_XYZ(DesignSectionIndex, Uw.RES.x, Uw.RES.EL(y), stageSettings, equivalentBoring, project.Sleeves, soilCodes, False, sf, False, False, False, project).ShearStiffnessX
                                If kp < EQ_limit_Water Then
                                    PressureAt_y = BinaryResources.GetDouble(8)
                                    If IncludeInLongCalc Then
                                        If WriteDetails Then
                                            sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 59982), TextDecoder.Decode("", 62426), Math.Round(kp, BinaryResources.GetInt(19)), units.Panel & TextDecoder.Decode("", 63554))
                                            sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 63609), TextDecoder.Decode("", 61384), TextDecoder.Decode("", 60490), units.Grade & TextDecoder.Decode("", 59541))
                                            WriteDetails = False
                                        End If
                                    End If
                                End If
                            End If
                        Case 0
                            PressureAt_y = BinaryResources.GetDouble(8)
                            If IncludeInLongCalc Then
                                If WriteDetails Then
                                    sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 63609), TextDecoder.Decode("", 61384), TextDecoder.Decode("", 60490), units.Grade & TextDecoder.Decode("", 59541))
                                    WriteDetails = False
                                End If
                            End If

                        Case 1
                            'PressureAt_y remains the same
                    End Select
                    WriteDetails = False
                End If
L1:
                ' The left pass assigns, and the right pass adds at L2.
                HydroStatic(y) = PressureAt_y
                DynSoilPressure(y) = PressureAt_y

            Next
            ' This reset changes only HydroStatic, at node ES. If ES lies past WaterIndex, the
            ' out-of-range exception is caught and ignored.
            If MaxElS > Elev Then
                Try
                    HydroStatic(ES) = BinaryResources.GetDouble(8)
                Catch ex As Exception

                End Try

            End If
            'Now Passive
            GoBackElev = -1
            ' The right pass mirrors the left one, using SurfaceElevRight, PBEndR, ActualRight,
            ' the fn flag, WaterPressureP and the passive springs.
            For y = 0 To WaterIndex
                If Uw.RES.EL(y) < SurfaceElevRight Then
                    WriteDetails = False
                    If stageSettings.fn Then
                        If Uw.RES.EL(y) >= ActualRight Then GoTo L2
                    End If
                    PressureAt_y = DynamicWaterPressure(p0, PBMax, PBEndR, SurfaceElevRight, Uw.RES.EL(y), useWestergaard, Uw.WaterPressureP(y, DesignSectionIndex))
                    If IncludeInLongCalc Then
                        If GoBackElev <> Uw.PassiveSpringsA(y).SoilIndex(DesignSectionIndex) Or y = WaterIndex Or y = PressEndi Then
                            sw.Add_SimpleText(TextDecoder.Decode("Elevation for PW=", 63478) & Math.Round(Uw.RES.EL(y), 3))
                            PressureAt_y = DynamicWaterPressure(p0, PBMax, PBEndR, SurfaceElevRight, Uw.RES.EL(y), useWestergaard, Uw.WaterPressureP(y, DesignSectionIndex), sw, units)
                            GoBackElev = Uw.PassiveSpringsA(y).SoilIndex(DesignSectionIndex)
                            WriteDetails = True
                        End If
                    End If
                Else
                    PressureAt_y = BinaryResources.GetDouble(8)
                    GoTo L2
                End If
                'Closer look
                If Uw.RES.EL(y) >= ActualRight And stageSettings.WallTopActive > ActualRight Then
                Else
                    Select Case ViewActivePassiveIndex
                        Case -1
                            If Uw.RES.EL(y) <= ActualRight Then
                                Dim kp = UnitConversions.SoilAt_XYZ(DesignSectionIndex, Uw.RES.x, Uw.RES.EL(y), stageSettings, equivalentBoring, project.Sleeves, soilCodes, False, sf, False, False, False, project).ShearStiffnessX
                                If kp < EQ_limit_Water Then
                                    PressureAt_y = BinaryResources.GetDouble(8)
                                    If IncludeInLongCalc Then
                                        If WriteDetails Then
                                            sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 59982), TextDecoder.Decode("", 62426), Math.Round(kp, BinaryResources.GetInt(19)), units.Panel & TextDecoder.Decode("", 63554))
                                            sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 63609), TextDecoder.Decode("", 61384), TextDecoder.Decode("", 60490), units.Grade & TextDecoder.Decode("", 59541))
                                            WriteDetails = False
                                        End If
                                    End If
                                End If
                            End If
                        Case 0
                            PressureAt_y = BinaryResources.GetDouble(8)
                            If IncludeInLongCalc Then
                                If WriteDetails Then
                                    sw.Add_SimpleEqual(TextDecoder.Decode("Kp", 63609), TextDecoder.Decode("", 61384), TextDecoder.Decode("", 60490), units.Grade & TextDecoder.Decode("", 59541))
                                    WriteDetails = False
                                End If
                            End If

                        Case 1
                            'PressureAt_y remains the same
                    End Select
                    WriteDetails = False
                End If
L2:
                ' A GoTo L2 without a new value adds the PressureAt_y carried over from the
                ' previous node.
                HydroStatic(y) += PressureAt_y
                DynSoilPressure(y) += PressureAt_y


            Next
            ' Basement cases scale both arrays by GetDouble(3), and any exception during the loop
            ' is ignored.
            If IsBasementEQ >= 1 Then
                Try
                    For i As Integer = 0 To WaterIndex
                        HydroStatic(i) *= BinaryResources.GetDouble(3)
                        DynSoilPressure(i) *= BinaryResources.GetDouble(3)
                    Next
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Assigns the seismic pressures EQI, EQJ (nodes 0 to n) to column MyN of the wall's seismic arrays
        ''' (EarthquakeAc, EarthquakeAd), the sign reversed when the soil is retained on the right (DR_SIDE = 1).
        ''' With the excavation-height option, the pressure ends at node n and the nodes below get none.
        ''' </summary>
        Public Shared Sub EQ_PassToWall(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                        ByRef EQI() As Double, ByRef EQJ() As Double, ByRef ST As StageListHelpers.StageSettings, ByRef n As Integer)
            ' DR_SIDE values other than −1, 0 and 1 write nothing. n must be within the bounds of
            ' EQI and EQJ.
            Select Case DR_SIDE
                Case 0, -1
                    For i As Integer = 0 To n
                        MyW.EarthquakeAc(i, MyN) = EQI(i)
                        MyW.EarthquakeAd(i, MyN) = EQJ(i)
                    Next i
                Case 1
                    For i As Integer = 0 To n
                        MyW.EarthquakeAc(i, MyN) = -EQI(i)
                        MyW.EarthquakeAd(i, MyN) = -EQJ(i)
                    Next i
            End Select
            ' The clearing loop runs from n + 1 to NodeCount() − 1.
            If ST.EQ_Hexc = True Then
                MyW.EarthquakeAd(n, MyN) = 0.0# 'excavation at surface
                For i As Integer = n + 1 To MyW.NodeCount() - 1
                    MyW.EarthquakeAc(i, MyN) = 0
                    MyW.EarthquakeAd(i, MyN) = 0
                Next i
            End If
        End Sub
    End Class
End Module
