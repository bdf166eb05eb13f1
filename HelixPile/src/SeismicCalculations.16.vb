Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Fills Pwall_Left and Pwall_Right with the dynamic water pressure at each wall node for
        ''' one stage. The first loop writes the excavation-side part (water level Y_Left,
        ''' CS.WaterPressureO, active springs) into both arrays. The second loop adds the
        ''' retained-side part (Y_Right, CS.WaterPressureP, passive springs), so both arrays end
        ''' with the same sum at each node. KMethod decides where soil is too tight for free water:
        ''' -1 checks conductivity in WorkBoring against k_min, 0 replaces the pressure outright and
        ''' 1 keeps it. Report output is written only when IsQonWall is set.
        ''' </summary>
        Public Shared Sub CALC_EQ_Hydrodynamic(ByRef StageIndex As Integer, ByRef KMethod As Integer, ByRef Side As Integer, ByRef CS As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal SourceBoring As BoringHelpers.Boring, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef Pwall_Left As Double(), ByRef Pwall_Right As Double(), ByRef UseWestergaard As Boolean, ByRef TitleString As String, ByRef SoilParams As List(Of EarthPressure.SoilLayer2), ByRef Section As SummaryTableBuilder.DesignSection, ByRef UseEquivalentBoring As Boolean, ByRef IsQonWall As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef Rw_Right As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel)
            Dim EL_Excavation As Double = CS.RES.x
            Dim C1 As Double
            Dim Kx As Double
            ' Equivalent-boring generation and zone adjustment below write into WorkBoring, which
            ' comes from SourceBoring.Clone; SourceBoring itself is only read in this method.
            Dim WorkBoring As BoringHelpers.Boring = SourceBoring.Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            Dim i2 As Integer
            Dim i1 As Integer
            Dim MinimumIndex As Integer
            Dim MaxIMin_Left As Integer
            Dim MaxIMin_Right As Integer
            Dim Y_Base As Double
            Dim Y_Water As Double
            Dim TEMP_P As Double
            Dim a1 As Double
            Dim b1 As Double
            Dim PrintEquationFlag As Boolean
            Dim PreviousColorIndex As Integer

            ' An equivalent boring is generated into WorkBoring from the indexed surface line of
            ' the section. It is built at the wall x for the branch marked as the excavation side
            ' elsewhere, and at the right-surface reference point's X for any other Side.
            If UseEquivalentBoring = True Then
                If Side <= BinaryResources.GetInt(1) Then
                    Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(StageIndex, CS.RES.x, Section, WorkBoring, SoilParams, project)
                Else
                    Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(StageIndex, Stage.RightSurface(BinaryResources.GetInt(1)).X, Section, WorkBoring, SoilParams, project)
                End If
            End If
            ' EL_Excavation holds an x coordinate despite its name. It starts at the wall x, moves
            ' to the right-surface reference X for this Side value, and is the position at which
            ' soil zones reshape WorkBoring.
            If Side = BinaryResources.GetInt(0) Then
                EL_Excavation = Stage.RightSurface(BinaryResources.GetInt(1)).X
            End If
            ' Zones reshape the boring only when the section holds more soil zones than the
            ' threshold count.
            If Section.SoilZones.Count > BinaryResources.GetInt(1) Then
                SoilModel.SoilZone.AdjustBoringForZones(WorkBoring, StageIndex, EL_Excavation, SoilParams, Section.SoilZones)
            End If

            ' k_min is the admissible hydraulic conductivity. It is converted by the ratio of
            ' length factors between the base unit-table entry and the project's unit system, so
            ' it can be compared directly with the Kx read from the soil in the loops.
            Dim k_min As Double = BinaryResources.GetDouble(454)
            k_min *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(Info.UnitSystem - BinaryResources.GetInt(0)).L

            ' The admissible value is reported once, before the loops, and only for KMethod -1,
            ' the mode that actually compares soil conductivity against it.
            If IsQonWall = True And KMethod = -1 Then
                report.Add_SimpleEqual("Dynamic earth pressures" + ChrW(160), "Minimum admissible hydraulic conductivity" + ChrW(160), CStr(Math.Round(k_min, BinaryResources.GetInt(20))), Info.Panel & "/sec")
            End If

            ' MinimumIndex is the deepest node processed and sets the size of both output arrays.
            ' It defaults to the node at the active wall bottom; with EQ_Hexc it is first taken
            ' from RES.bb for this stage and then replaced again below.
            MinimumIndex = WallDesign.Find_iAtEL(CS, Stage.WallBottomActive)
            If Stage.EQ_Hexc = True Then
                MinimumIndex = CS.RES.bb(StageIndex)
            End If


            ' MaxIMin_Left is the node at the ground elevation on the side opposite to Side. Both
            ' loops later force a report printout at that node.
            If Side <= BinaryResources.GetInt(1) Then 'Excavation side
                MaxIMin_Left = WallDesign.Find_iAtEL(CS, Stage.RightSurface(BinaryResources.GetInt(1)).Y)
            Else 'Retained Side (right)
                i2 = Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                MaxIMin_Left = WallDesign.Find_iAtEL(CS, Stage.LeftSurface(i2).Y)
            End If
            ' With EQ_Hexc the calculation stops at the ground node instead of the wall bottom.
            ' When that node index falls below the threshold, the sub exits before the ReDim, so
            ' the caller's arrays are left untouched.
            If Stage.EQ_Hexc = True Then
                MinimumIndex = MaxIMin_Left
                If MinimumIndex < BinaryResources.GetInt(1) Then Exit Sub 'Water below the ppebtration..
            End If

            ' ReDim without Preserve hands the caller new arrays of MinimumIndex + 1 zeros. The
            ' early exit for ignored free water therefore still returns cleared arrays of the
            ' right size.
            ReDim Pwall_Left(MinimumIndex)
            ReDim Pwall_Right(MinimumIndex)
            If Stage.EQ_IgnoreFreeWaterHydrodynamic = True Then
                If IsQonWall = True Then report.Add_SimpleText("There is no free water")
                Exit Sub
            End If

            Dim ReferenceP(MinimumIndex) As Double
            ' Only the magnitude of the horizontal acceleration is used, so a negative EQ_ax gives
            ' the same pressure as a positive one.
            Dim omega As Double = Math.Abs(Stage.EQ_ax)
            Dim Eps As Double = Stage.EQ_ay
            Dim kh As Double = omega / (BinaryResources.GetDouble(9) - Eps)

            Dim ElMin_Left As Double
            Dim ElMin_Right As Double
            Dim Y_Left_i As Double
            Dim Y_Left As Double
            Dim Y_Right As Double
            Dim Y_Left_e As Double

            'Find the lowest depth to examine
            If Side <= BinaryResources.GetInt(1) Then 'Excavation side
                ' Here Y_Left_i takes the right-surface reference elevation, and the next block
                ' fills Y_Left_e. After both blocks, Y_Left_e is the last LeftSurface elevation
                ' and Y_Left_i is the right-surface reference elevation, whatever Side is.
                Y_Left_i = Stage.RightSurface(BinaryResources.GetInt(1)).Y
                Y_Water = Stage.WaterData.PrimaryValue
                MaxIMin_Left = WallDesign.Find_iAtEL(CS, Stage.RightSurface(BinaryResources.GetInt(1)).Y)
                If Stage.WaterData.UseWaterLine Then
                    Stage.WaterData.CustomSurface.Y_Surface(Stage.RightSurface(BinaryResources.GetInt(1)).X)
                End If
            Else 'Retained Side (right)
                ' On the retained side, Y_Left_e is the last LeftSurface point. The water
                ' elevation is read at the wall x, from the custom water line when one is used.
                i2 = Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                MaxIMin_Left = WallDesign.Find_iAtEL(CS, Stage.LeftSurface(i2).Y)
                Y_Left_e = Stage.LeftSurface(i2).Y
                Y_Water = Stage.WaterData.Z
                If Stage.WaterData.UseWaterLine Then
                    Y_Water = Stage.WaterData.CustomSurface.Y_Surface(CS.RES.x)
                End If
            End If

            ' This block overwrites the Y_Water set by the previous one and sets Y_Base to the
            ' ground elevation on the side opposite Side. The two are compared after the first
            ' loop.
            If Side <= BinaryResources.GetInt(1) Then
                i2 = Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                Y_Base = Stage.LeftSurface(i2).Y
                MaxIMin_Right = WallDesign.Find_iAtEL(CS, Stage.LeftSurface(i2).Y)
                Y_Water = Stage.WaterData.Z
                Y_Left_e = Y_Base
                If Stage.WaterData.UseWaterLine Then
                    Y_Water = Stage.WaterData.CustomSurface.Y_Surface(CS.RES.x)
                End If
            Else 'Retained Side (right)
                i2 = BinaryResources.GetInt(1)
                MaxIMin_Right = WallDesign.Find_iAtEL(CS, Stage.RightSurface(i2).Y)
                Y_Base = Stage.RightSurface(i2).Y
                Y_Water = Stage.WaterData.PrimaryValue
                Y_Left_i = Y_Base
                If Stage.WaterData.UseWaterLine Then
                    Y_Water = Stage.WaterData.CustomSurface.Y_Surface(Stage.RightSurface(BinaryResources.GetInt(1)).X)
                End If
            End If

            ' MaxIMin_Right is raised to at least the threshold index before it is used as an
            ' array index after the first loop.
            MaxIMin_Right = Math.Max(MaxIMin_Right, BinaryResources.GetInt(1))
            ' Y_Left and Y_Right are the free-water elevations for the two loops. They are
            ' WaterData.Z and WaterData.PrimaryValue, or the custom water line sampled at the wall
            ' x and at the right-surface reference X.
            Y_Left = Stage.WaterData.Z
            Y_Right = Stage.WaterData.PrimaryValue
            If Stage.WaterData.UseWaterLine Then
                Y_Left = Stage.WaterData.CustomSurface.Y_Surface(CS.RES.x)
                Y_Right = Stage.WaterData.CustomSurface.Y_Surface(Stage.RightSurface(BinaryResources.GetInt(1)).X)
            End If

            ' ElMin_Left and ElMin_Right are the full water heights from each water level down to
            ' the deepest node, floored by the resource constant, and are passed as hw. For
            ' example, Y_Left = 10 and EL(MinimumIndex) = -2 give hw = 12.
            ElMin_Left = Math.Max(Y_Left - CS.RES.EL(MinimumIndex), BinaryResources.GetDouble(8))
            ElMin_Right = Math.Max(Y_Right - CS.RES.EL(MinimumIndex), BinaryResources.GetDouble(8))
            ' a1 = flowSettings.Height * Info.Gap and b1 = omega * C1 fill the gw and kh
            ' parameters of DynamicWaterPressure, in that order.
            C1 = BinaryResources.GetDouble(9)
            a1 = flowSettings.Height * Info.Gap
            b1 = omega * C1
            'Print Side
            PreviousColorIndex = -1
            ' In the first loop, nodes below Y_Left get a pressure. Nodes at or above Y_Left get
            ' the floor constant and go straight to the store at fw. With ClipAtLeftSurface, nodes
            ' at or above Y_Left_e also jump to fw.
            For i1 = BinaryResources.GetInt(1) To MinimumIndex
                If CS.RES.EL(i1) < Y_Left Then
                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                    If Stage.ClipAtLeftSurface Then
                        If CS.RES.EL(i1) >= Y_Left_e Then GoTo fw
                    End If
                    ' The pressure is computed without report output for every submerged node. The
                    ' reporting overload recomputes the same value only at nodes selected for
                    ' printing.
                    TEMP_P = DynamicWaterPressure(a1, b1, ElMin_Left, Y_Left, CS.RES.EL(i1), UseWestergaard, CS.WaterPressureO(i1, StageIndex))

                    ' Printing depends on how the active spring's soil index compares with the
                    ' last printed index, and PreviousColorIndex starts at -1. Printing is also
                    ' triggered at the deepest node and at MaxIMin_Left.
                    If IsQonWall = True AndAlso (If(PreviousColorIndex = CS.ActiveSpringsA(i1).SoilIndex(StageIndex), 1, 0) = BinaryResources.GetInt(1) Or i1 = MinimumIndex Or i1 = MaxIMin_Left) Then
                        report.Add_SimpleText("Z = " & CStr(Math.Round(CS.RES.EL(i1), BinaryResources.GetInt(2))))
                        TEMP_P = DynamicWaterPressure(a1, b1, ElMin_Left, Y_Left, CS.RES.EL(i1), UseWestergaard, CS.WaterPressureO(i1, StageIndex), report, Info)
                        PreviousColorIndex = CS.ActiveSpringsA(i1).SoilIndex(StageIndex)
                        PrintEquationFlag = CBool(BinaryResources.GetInt(0))
                    End If
                Else
                    TEMP_P = BinaryResources.GetDouble(8)
                    GoTo fw
                End If
                ' A node below Y_Left_e, on a wall whose active top lies above Y_Left_e, keeps the
                ' pressure just computed. Every other submerged node goes through the KMethod
                ' filter.
                If If(Not (CS.RES.EL(i1) >= Y_Left_e), 1, 0) = BinaryResources.GetInt(1) And Stage.WallTopActive > Y_Left_e Then
                    TEMP_P = TEMP_P
                Else
                    ' KMethod -1 reads the soil at the wall x and node elevation from WorkBoring
                    ' and uses ShearStiffnessX as its conductivity Kx; below k_min the pressure
                    ' becomes the floor constant. KMethod 0 replaces the pressure at every such
                    ' node, and KMethod 1 leaves it as computed.
                    Select Case KMethod
                        Case -1
                            If CS.RES.EL(i1) <= Y_Left_e Then
                                Kx = UnitConversions.SoilAt_XYZ(StageIndex, CS.RES.x, CS.RES.EL(i1), Stage, WorkBoring, Rw_Right, project.Sleeves, Codes, CBool(BinaryResources.GetInt(1)), Section, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project.Slabs, project, BinaryResources.GetDouble(8)).ShearStiffnessX
                                If Kx < k_min Then
                                    TEMP_P = BinaryResources.GetDouble(8)
                                    If IsQonWall = True Then
                                        ' PrintEquationFlag limits the conductivity explanation to
                                        ' the node that was just printed, and is then reset so the
                                        ' following nodes stay quiet.
                                        If PrintEquationFlag = True Then
                                            report.Add_SimpleEqual("Actual hydraulic conductivity" + ChrW(160), "k" + ChrW(160), CStr(Math.Round(Kx, BinaryResources.GetInt(19))), Info.Panel & "/sec")
                                            report.Add_SimpleEqual(ChrW(8594) + "because " + ChrW(160), "k" + ChrW(160), "<", Info.Grade & "k_min")
                                            PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                                        End If
                                    End If
                                End If
                            End If
                        Case 0
                            TEMP_P = BinaryResources.GetDouble(8) 'min_q
                            If IsQonWall = True Then
                                If PrintEquationFlag = True Then
                                    report.Add_SimpleEqual(ChrW(8594) + "because " + ChrW(160), "k" + ChrW(160), "<", Info.Grade & "k_min")
                                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                                End If
                            End If

                        Case 1
                    End Select

                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                End If
fw:
                ' The first loop assigns, so both arrays hold the excavation-side value at this
                ' point; the second loop adds onto it.
                Pwall_Left(i1) = TEMP_P
                Pwall_Right(i1) = TEMP_P
            Next
            ' When the ground on the opposite side lies above the water table, the Pwall_Left
            ' entry at that ground node is reset before the second loop adds to it. The empty
            ' Catch ignores an index past MinimumIndex.
            If Y_Base > Y_Water Then
                Try
                    Pwall_Left(MaxIMin_Right) = BinaryResources.GetDouble(8) 'min_q
                Catch ex As Exception
                End Try

            End If

            PreviousColorIndex = -1
            ' The second loop mirrors the first with the retained-side level Y_Right,
            ' CS.WaterPressureP, the passive springs and Y_Left_i as the clip elevation. Its print
            ' test still uses MaxIMin_Left.
            For i1 = BinaryResources.GetInt(1) To MinimumIndex
                If CS.RES.EL(i1) < Y_Right Then
                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                    If Stage.ClipAtRightSurface = True Then
                        If CS.RES.EL(i1) >= Y_Left_i Then GoTo fe
                    End If
                    TEMP_P = DynamicWaterPressure(a1, b1, ElMin_Right, Y_Right, CS.RES.EL(i1), UseWestergaard, CS.WaterPressureP(i1, StageIndex))


                    If IsQonWall = True AndAlso (If(PreviousColorIndex = CS.PassiveSpringsA(i1).SoilIndex(StageIndex), 1, 0) = BinaryResources.GetInt(1) Or i1 = MinimumIndex Or i1 = MaxIMin_Left) Then
                        report.Add_SimpleText("Z = " & CStr(Math.Round(CS.RES.EL(i1), BinaryResources.GetInt(2))))
                        TEMP_P = DynamicWaterPressure(a1, b1, ElMin_Right, Y_Right, CS.RES.EL(i1), UseWestergaard, CS.WaterPressureP(i1, StageIndex), report, Info)
                        PreviousColorIndex = CS.PassiveSpringsA(i1).SoilIndex(StageIndex)
                        PrintEquationFlag = CBool(BinaryResources.GetInt(0))
                    End If
                Else
                    TEMP_P = BinaryResources.GetDouble(8) 'min_q
                    GoTo fe
                End If

                If If(Not (CS.RES.EL(i1) >= Y_Left_i), 1, 0) = BinaryResources.GetInt(1) And Stage.WallTopActive > Y_Left_i Then
                    TEMP_P = TEMP_P
                Else
                    Select Case KMethod
                        Case -1
                            If CS.RES.EL(i1) <= Y_Left_i Then
                                Kx = UnitConversions.SoilAt_XYZ(StageIndex, CS.RES.x, CS.RES.EL(i1), Stage, WorkBoring, Rw_Right, project.Sleeves, Codes, CBool(BinaryResources.GetInt(1)), Section, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project.Slabs, project, BinaryResources.GetDouble(8)).ShearStiffnessX
                                If Kx < k_min Then
                                    TEMP_P = BinaryResources.GetDouble(8)
                                    If IsQonWall = True Then
                                        If PrintEquationFlag = True Then
                                            report.Add_SimpleEqual("Actual hydraulic conductivity" + ChrW(160), "k" + ChrW(160), CStr(Math.Round(Kx, BinaryResources.GetInt(19))), Info.Panel & "/sec")
                                            report.Add_SimpleEqual(ChrW(8594) + "because " + ChrW(160), "k" + ChrW(160), "<", Info.Grade & "k_min")
                                            PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                                        End If

                                    End If
                                End If
                            End If
                        Case 0
                            TEMP_P = BinaryResources.GetDouble(8) 'min_q
                            If IsQonWall = True Then
                                If PrintEquationFlag = True Then
                                    report.Add_SimpleEqual(ChrW(8594) + "because " + ChrW(160), "k" + ChrW(160), "<", Info.Grade & "k_min")
                                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                                End If
                            End If

                        Case 1
                    End Select

                    PrintEquationFlag = CBool(BinaryResources.GetInt(1))
                End If
fe:

                ' Adding instead of assigning combines the contributions of both sides at each
                ' node, in both arrays.
                Pwall_Left(i1) += TEMP_P
                Pwall_Right(i1) += TEMP_P
            Next

            ' For Side values at or above the threshold, both arrays are scaled by a constant
            ' factor. The empty Catch means a failure partway leaves only some nodes scaled.
            If Side >= BinaryResources.GetInt(0) Then
                Try
                    For i1 = BinaryResources.GetInt(1) To MinimumIndex
                        Pwall_Left(i1) *= BinaryResources.GetDouble(3)
                        Pwall_Right(i1) *= BinaryResources.GetDouble(3)
                    Next
                Catch ex As Exception
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Returns the dynamic water pressure at one node. hw2 is the node's depth below the water
        ''' level ho, floored so that nodes above water never take the root of a negative number.
        ''' Without Westergaard, the result grows with sqrt(hw * hw2): hw = 9 and hw2 = 4 give a
        ''' root of 6, which is multiplied by kh, gw and the ratio of two constants. With
        ''' Westergaard it uses sqrt(gw * b * hw), where b is the static water pressure passed in,
        ''' and hw2 plays no part. Any exception returns the floor constant.
        ''' </summary>
        Public Shared Function DynamicWaterPressure(ByRef gw As Double, ByRef kh As Double, ByRef hw As Double, ByRef ho As Double, ByRef Z As Double, ByRef DynamicWaterPressureByWestergaard As Boolean, ByRef b As Double) As Double
            Dim e As Double
            Dim hw2 As Double
            Try
                hw2 = Math.Max(BinaryResources.GetDouble(8), ho - Z)

                If DynamicWaterPressureByWestergaard = False Then
                    e = BinaryResources.GetDouble(94) * kh * gw * Math.Sqrt(hw * hw2) / BinaryResources.GetDouble(93)
                Else
                    e = BinaryResources.GetDouble(94) * kh * Math.Sqrt(gw * b * hw) / BinaryResources.GetDouble(93)
                End If

            Catch ex As Exception
                e = BinaryResources.GetDouble(8)
            End Try

            Return e
        End Function

        ''' <summary>
        ''' Gives the same result as the overload above and also writes a report entry. A Terms
        ''' array is filled with formatted operands, and Add_GenericEquations writes the formula
        ''' with e rounded. Because the Try also covers the report calls, an exception while
        ''' formatting replaces an already computed e with the floor constant.
        ''' </summary>
        Public Shared Function DynamicWaterPressure(ByRef gw As Double, ByRef kh As Double, ByRef hw As Double, ByRef ho As Double, ByRef Z As Double, ByRef DynamicWaterPressureByWestergaard As Boolean, ByRef b As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim e As Double
            Dim hw2 As Double
            Try
                hw2 = Math.Max(BinaryResources.GetDouble(8), ho - Z)
                Dim Terms As String()

                If DynamicWaterPressureByWestergaard = False Then
                    e = BinaryResources.GetDouble(94) * kh * gw * Math.Sqrt(hw * hw2) / BinaryResources.GetDouble(93)
                    Terms = New String(BinaryResources.GetInt(15) - 1) {}
                    Terms(BinaryResources.GetInt(1)) = report.Return_OneParameter(CStr(Math.Round(BinaryResources.GetDouble(442), BinaryResources.GetInt(15))) & TextDecoder.Decode("", 59487), TextDecoder.Decode("", 60029), "")
                    Terms(BinaryResources.GetInt(0)) = report.Return_OneParameter(GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63117), "")
                    Terms(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 63117), "")
                    Terms(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 59887), "", TextDecoder.Decode("", 61941))
                    report.Add_GenericEquations(TextDecoder.Decode("", 58845), "Dynamic water pressure", Terms, CStr(Math.Round(e, BinaryResources.GetInt(2))), projectInfo.Grade & " [14*]")

                Else
                    e = BinaryResources.GetDouble(94) * kh * Math.Sqrt(gw * b * hw) / BinaryResources.GetDouble(93)
                    Terms = New String(BinaryResources.GetInt(15) - 1) {}
                    Terms(BinaryResources.GetInt(1)) = report.Return_OneParameter(CStr(Math.Round(BinaryResources.GetDouble(442), BinaryResources.GetInt(15))) & TextDecoder.Decode("", 59487), TextDecoder.Decode("", 60029), "")
                    Terms(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 63358) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63117), "")
                    Terms(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 63589), TextDecoder.Decode("", 63117), "")
                    Terms(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 59887), "", TextDecoder.Decode("", 61941))
                    report.Add_GenericEquations(TextDecoder.Decode("", 58845), "Dynamic water pressure", Terms, CStr(Math.Round(e, BinaryResources.GetInt(2))), projectInfo.Grade & TextDecoder.Decode("", 59577))

                End If


            Catch ex As Exception
                e = BinaryResources.GetDouble(8)
            End Try

            Return e
        End Function

        ''' <summary>
        ''' The k_min conversion repeats the one in CALC_EQ_Hydrodynamic, so both comparisons agree
        ''' only while the two are changed together. The result starts as the first resource flag
        ''' and switches to the second when Kx is below k_min.
        ''' </summary>
        Public Shared Function SoilIsDynamicallyPerviousEC8(ByRef Kx As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim k_min As Double = BinaryResources.GetDouble(454)
            k_min *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).L
            Dim IsPervious As Boolean = CBool(BinaryResources.GetInt(0))
            If Kx < k_min Then IsPervious = CBool(BinaryResources.GetInt(1))
            Return IsPervious
        End Function


        ''' <summary>
        ''' Only BuildingCode 1 does any work: it calls DM08_EQ_Italian when EQ_Rmethod matches the
        ''' resource value. Codes 0, 2 and any other value leave the stage unchanged, and the empty
        ''' Catch hides failures that could leave Stage partly updated.
        ''' </summary>
        Public Shared Sub Seismic_BuildingCodeAx(ByRef cs As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef CodeOption As Integer, ByRef BuildingCode As Integer)
            Try

                Select Case BuildingCode
                    Case 1
                        If Stage.EQ_Rmethod = BinaryResources.GetInt(0) Then
                            DM08_EQ_Italian(cs, Stage, CodeOption)
                        End If
                    Case 0

                    Case 2
                End Select

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Updates Stage in place. It stores the soil factor alpha and the factor beta, then
        ''' rebuilds EQ_ax from EQ_aHbase, S, St, Gamma and beta * alpha (kept at least at the floor
        ''' constant), and rounds the result. Each factor falls back to the default constant if its
        ''' calculation throws.
        ''' </summary>
        Public Shared Sub DM08_EQ_Italian(ByRef cs As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef CodeOption As Integer)
            Dim Alpha As Double
            Dim beta As Double
            Dim AM As Double
            Try
                Alpha = ComputeItalianSoilFactor(cs, Stage, CodeOption, Stage.EQ_SoilType)
            Catch ex As Exception

                Alpha = BinaryResources.GetDouble(9)
            End Try

            Try
                beta = GetLogarithmicSeismicFactor(Stage.EQ_ITA_Us, CodeOption)
            Catch ex As Exception

                beta = BinaryResources.GetDouble(9)
            End Try

            If Stage.EQ_Method = BinaryResources.GetInt(15) Then beta = BinaryResources.GetDouble(9) : Alpha = BinaryResources.GetDouble(9)
            Stage.EQ_ITA_alpha = Alpha
            Stage.EQ_ITA_beta = beta
            Stage.EQ_B = BinaryResources.GetDouble(9)


            ' AM is taken from the old EQ_az/EQ_ax before EQ_ax is overwritten two lines down. A
            ' zero EQ_ax uses the default instead of dividing by zero.
            If Stage.EQ_ax <> BinaryResources.GetDouble(8) Then
                AM = Stage.EQ_az / Stage.EQ_ax
            Else
                AM = BinaryResources.GetDouble(9)
            End If
            Stage.EQ_ax = Math.Round(Stage.EQ_aHbase * Stage.EQ_S * Stage.EQ_St * Math.Max(beta * Alpha, BinaryResources.GetDouble(82)) * Stage.EQ_Gamma, BinaryResources.GetInt(2))
            Stage.EQ_az *= AM
            Stage.EQ_az = Math.Round(Stage.EQ_az, BinaryResources.GetInt(2))
        End Sub

        ''' <summary>
        ''' Height h is the ground elevation at the wall x minus the wall toe (Top - L), floored by
        ''' the default constant, or EQ_Hwall when a custom height is set. CodeOption is passed to
        ''' GetSeismicReductionFactor as its LayerNumber and pm as its soil state. Any exception
        ''' returns the default held in hwall.
        ''' </summary>
        Public Shared Function ComputeItalianSoilFactor(ByRef cs As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef CodeOption As Integer, ByVal pm As String) As Double
            Dim h As Double
            Dim hwall As Double = BinaryResources.GetDouble(9)
            Try
                h = SurfaceCalculations.Y_SurfaceNoWalls(cs.XCoordinate(), Stage) - (cs.RES.Top - cs.RES.L)
                h = Math.Max(h, BinaryResources.GetDouble(9))
                If Stage.EQ_UseCustomHwall = True Then h = Stage.EQ_Hwall

                hwall = GetSeismicReductionFactor(h, CodeOption, pm)
            Catch ex As Exception
            End Try
            Return hwall
        End Function

    End Class
End Module
