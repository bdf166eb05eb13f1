#Disable Warning IDE1006 ' Naming Styles
Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Fills oSummaryArray with one column per design section, indexed like MyWallsArray, and one
    ''' row per report line. For a calculated section, tmpMyReportLine walks down the rows, and each
    ''' block writes the worst value over walls and stages. Which row a block writes depends only on
    ''' how many increments came before it, so branches that skip a check still advance the same
    ''' number of rows. When UserWantsTables is set, BeamDrawing.WallElement_ReturnCriticalValues is
    ''' called for each wall, and several blocks fold its output into the reported maximum.
    ''' </summary>
    Public Sub CreateSummaryTableAllDesignSectionsExtendedView(ByRef MyWallsArray() As DesignSection, ByRef oSummaryArray(,) As String, ByRef UserWantsTables As Boolean, ByRef myproject As CountryLookup.ProjectModel)

        '####### First Index = Length of the report (in terms of number of lines) + 1;
        '####### Second Index = one column per design section.

        Dim NumSections As Integer
        ' iStages and iWalls run up to GetNumberOfStages and GetNumberOfWalls inclusive, so those
        ' methods are used here as last indices, not as counts.
        Dim iStages As Integer
        Dim iWalls As Integer
        Dim ii As Integer
        Dim jjj As Integer
        Dim jjjj As Integer
        Dim tmpStr As String
        Dim tmpMyReportLine As Integer
        Dim tmpNumStages As Integer
        ' Running maximum of the uplift factor of safety. It starts from a sentinel so that the
        ' no-value case can be detected.
        Dim tmpResults As Double
        Dim ResultsTemp As Double
        ' Holds the WallSpacing of Walls(0), or 1 when that wall uses an RT wall. It is the
        ' divisor for the first wall in rows 4 and 6.
        Dim SectionModulus As Double
        Dim tmpResultsMax As Double
        Dim tmpResults2 As Double
        Dim tmpValue As Double
        Dim ResultsTemp2_Variable As Double
        Dim tmpResults20 As Double
        Dim tmpResults20AfterPlates As Double
        ' Reused for rows 13 and 14: first the largest reaction per spacing, then the largest raw
        ' reaction.
        Dim MaxSupportRatio As Double
        Dim MaxStressCheck As Double
        Dim MaxPileCheck As Double
        Dim LastSupportIndex As Integer
        Dim Min_FS_BasalFin As Double
        Dim Min_FS_BasalConv As Double
        Dim Min_FS_RotBase As Double
        Dim Min_FS_Penetration As Double
        Dim Min_FS_CircStab As Double
        Dim MaxStageDisplacement As Double
        Dim MinSlopeFS As Double
        Dim MinRingFS As Double
        Dim RingForce As Double
        Dim CriticalFSCircular As Double
        Dim CriticalFSTipWedge As Double
        Dim LastStage As Integer
        ' Set when at least one spring-calculated stage uses Zcut. Without it, the excavation
        ' level row keeps its placeholder.
        Dim ExcvCalcExists As Boolean

        'This is the length of the report
        Dim Length_of_Report As Integer = 79

        ' NumSections is the upper bound, so column jjj matches MyWallsArray(jjj) directly and
        ' there is no label column.
        NumSections = MyWallsArray.GetUpperBound(0)

        ' ReDim without Preserve clears the caller's array. Rows 0 to 79 exist, and rows a section
        ' never reaches stay Nothing.
        ReDim oSummaryArray(Length_of_Report, NumSections)

        ' Extra decimals used only for the force row. It is 0 by default and 3 for SI, giving 3 or
        ' 6 decimals.
        Dim UnitConverterOneDec As Integer

        If myproject.GeneralInfo.UnitSystem = eUnitSystem.SI Then
            UnitConverterOneDec = 3
        End If

        For jjj = 0 To NumSections

            ' Row 0 always holds the name, whether the section is calculated or not.
            oSummaryArray(0, jjj) = MyWallsArray(jjj).Name

            If MyWallsArray(jjj).IsCalculated Then
                tmpMyReportLine = 1

                ' A failure while building the type text is swallowed and leaves row 1 unset, but
                ' the rest of the column is still filled.
                Try

                    ' Starting text, kept when the section's StageCount is outside 0 to 4.
                    tmpStr = TextDecoder.Decode("", 58296)
                    Select Case MyWallsArray(jjj).StageCount
                        Case 0

                            ' UnitConversions.StageCount equal to 1 selects the English label, and
                            ' any other value selects the French wording. The same test picks the
                            ' language of the fixed texts written further down.
                            If UnitConversions.StageCount = 1 Then

                                tmpStr = "Straight web pile"

                            Else

                                tmpStr = "Verti"

                            End If

                        Case 1

                            If UnitConversions.StageCount = 1 Then

                                tmpStr = "Cross-braced pile"

                            Else

                                tmpStr = "Déverruillable"

                            End If

                        Case 2

                            If UnitConversions.StageCount = 1 Then

                                tmpStr = "Wider Interlock"

                            Else

                                tmpStr = "Verroui élargie"

                            End If
                        Case 3
                            If UnitConversions.StageCount = 1 Then

                                tmpStr = "U-Pile"

                            Else

                                tmpStr = "Tube d'acier"

                            End If
                        Case 4
                            If UnitConversions.StageCount = 1 Then


                                tmpStr = "Comp. Wide Flange Pile"
                            Else
                                tmpStr = "Pil. H reconstitué"

                            End If
                    End Select

                    ' Sections without structural design get a suffix in the same language, giving
                    ' for example "U-Pile - Excavation Only".
                    If MyWallsArray(jjj).DoNotPerformStructuralDesign Then
                        If UnitConversions.StageCount = 1 Then
                            tmpStr = tmpStr & " - Excavation Only"
                        Else
                            tmpStr = tmpStr & " - Excavation Seulement"

                        End If
                    End If

                    oSummaryArray(tmpMyReportLine, jjj) = tmpStr
                Catch ex As Exception

                End Try

                ' For a section with no active wall, rows 3 to 70 get placeholder text and the
                ' pointer jumps to 70, skipping every per-wall block. The shared blocks after this
                ' If then continue from row 71.
                If Not MyWallsArray(jjj).Check_If_A_Wall_Is_Active_OneDS() Then
                    tmpMyReportLine = 3
                    For ii = tmpMyReportLine To 70
                        oSummaryArray(ii, jjj) = TextDecoder.Decode("", 58296)
                    Next
                    tmpMyReportLine = 70
                Else

                    ' Row 2 is the largest absolute ForceAg or ForceAh over all walls.
                    tmpMyReportLine = tmpMyReportLine + 1

                    ' For example, Walls(0) with ForceAg -12 and ForceAh 5, and Walls(1) with 3
                    ' and 14, give 14.
                    tmpValue = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(0).Settings.ForceAg), Math.Abs(MyWallsArray(jjj).Walls(0).Settings.ForceAh))
                    ' Further walls are read only when GetNumberOfWalls is above 0. When it is 0,
                    ' Walls(0) is the only wall read.
                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then

                        For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                            ResultsTemp = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.ForceAg), Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.ForceAh))
                            tmpValue = Math.Max(tmpValue, ResultsTemp)
                        Next
                    End If

                    ' SI projects keep six decimals here, and other unit systems keep three.
                    tmpValue = Math.Round(tmpValue, 3 + UnitConverterOneDec)

                    oSummaryArray(tmpMyReportLine, jjj) = tmpValue


                    ' Row 3 is the largest uplift factor of safety on Walls(0) and, if present,
                    ' Walls(1). Walls beyond index 1 are not read for this row.
                    tmpMyReportLine = tmpMyReportLine + 1

                    tmpStr = TextDecoder.Decode("", 58296)

                    ' -1000 means no qualifying stage. If it survives the loop, row 3 keeps the
                    ' placeholder text.
                    tmpResults = -1000

                    tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                    For iStages = 0 To tmpNumStages

                        ' And evaluates both flags. A stage counts only when uplift checking is on
                        ' and a value is available.
                        If MyWallsArray(jjj).Walls(0).Stages(iStages).SD_UpliftSafety And MyWallsArray(jjj).Walls(0).Stages(iStages).UpliftFactorOfSafety_Available Then
                            tmpResults = Math.Max(tmpResults, MyWallsArray(jjj).Walls(0).Stages(iStages).UpliftFactorOfSafety)

                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then

                            If MyWallsArray(jjj).Walls(1).Stages(iStages).SD_UpliftSafety And MyWallsArray(jjj).Walls(1).Stages(iStages).UpliftFactorOfSafety_Available Then

                                tmpResults = Math.Max(tmpResults, MyWallsArray(jjj).Walls(1).Stages(iStages).UpliftFactorOfSafety)
                            End If

                        End If

                        ' Rounding on each pass keeps the running maximum at three decimals and
                        ' leaves the -1000 sentinel unchanged.
                        tmpResults = Math.Round(tmpResults, 3)

                    Next iStages

                    If tmpResults <> -1000 Then
                        ' Assigning the Double to a String uses Visual Basic's implicit conversion
                        ' with the current culture's decimal separator.
                        tmpStr = tmpResults
                    End If

                    oSummaryArray(tmpMyReportLine, jjj) = tmpStr

                    ' Row 4 is the peak bending moment per unit of spacing, taken over all walls.
                    tmpMyReportLine = tmpMyReportLine + 1

                    ' For an RT wall the divisor is 1, so Walls(0)'s moment enters unscaled. The
                    ' other walls below always divide by their own WallSpacing.
                    SectionModulus = MyWallsArray(jjj).Walls(0).MyWall.WallSpacing()

                    If MyWallsArray(jjj).Walls(0).MyWall.UseRT_Wall Then
                        SectionModulus = 1

                    End If

                    ' For example, a top moment of 120 and a bottom moment of -150 with a spacing
                    ' of 2.5 give 150 / 2.5 = 60.
                    tmpResultsMax = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_m_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_m_MinBot)) / SectionModulus 'bending moment divided by section modulus
                    ResultsTemp = 0

                    If UserWantsTables Then

                        ' After the call, the absolute value left in ResultsTemp is compared with
                        ' the current maximum, so the routine can raise the reported figure.
                        Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResultsMax, 1, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, False, myproject)

                        tmpResultsMax = Math.Max(tmpResultsMax, Math.Abs(ResultsTemp))
                    End If

                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                        For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                            ' Each further wall is first folded in from its own results, then
                            ' passed to the routine with its wall index jjjj.
                            ResultsTemp = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_m_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_m_MinBot)) / MyWallsArray(jjj).Walls(jjjj).MyWall.WallSpacing()

                            tmpResultsMax = Math.Max(tmpResultsMax, ResultsTemp)

                            If UserWantsTables Then
                                Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResultsMax, 1, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, False, myproject)

                                tmpResultsMax = Math.Max(tmpResultsMax, Math.Abs(ResultsTemp))

                            End If

                        Next

                    End If


                    ' Rounded to three decimals before storing, so 60.12345 gives 60.123.
                    tmpResultsMax = Math.Round(tmpResultsMax, 3)
                    oSummaryArray(tmpMyReportLine, jjj) = tmpResultsMax

                    ' Row 5 repeats the moment search without dividing by spacing. Its routine
                    ' calls differ from row 4 only in the last Boolean argument.
                    tmpMyReportLine = tmpMyReportLine + 1

                    tmpResultsMax = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_m_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_m_MinBot))

                    If UserWantsTables Then

                        ResultsTemp = 0
                        Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResultsMax, 1, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)

                        tmpResultsMax = Math.Max(tmpResultsMax, Math.Abs(ResultsTemp))

                    End If


                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                        For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                            ResultsTemp = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_m_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_m_MinBot))


                            tmpResultsMax = Math.Max(tmpResultsMax, ResultsTemp)
                            If UserWantsTables Then
                                Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResultsMax, 1, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)

                                tmpResultsMax = Math.Max(tmpResultsMax, Math.Abs(ResultsTemp))
                            End If
                        Next
                    End If

                    tmpResultsMax = Math.Round(tmpResultsMax, 3)
                    oSummaryArray(tmpMyReportLine, jjj) = tmpResultsMax

                    ' Row 6 is the peak axial force per unit of spacing. It is built like row 4,
                    ' with the routine code switched from 1 to 3.
                    tmpMyReportLine = tmpMyReportLine + 1
                    ResultsTemp = 0

                    tmpResults2 = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_N_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_N_MinBot)) / SectionModulus

                    If UserWantsTables Then
                        Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults2, 3, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, False, myproject)
                        tmpResults2 = Math.Max(tmpResults2, Math.Abs(ResultsTemp))
                    End If

                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                        For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                            ' Further walls divide by their own WallSpacing, as in row 4.
                            ResultsTemp = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_N_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_N_MinBot)) / MyWallsArray(jjj).Walls(jjjj).MyWall.WallSpacing()

                            tmpResults2 = Math.Max(tmpResults2, ResultsTemp)

                            If UserWantsTables Then
                                Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults2, 3, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, False, myproject)
                                tmpResults2 = Math.Max(tmpResults2, Math.Abs(ResultsTemp))
                            End If

                        Next
                    End If
                    tmpResults2 = Math.Round(tmpResults2, 3)
                    oSummaryArray(tmpMyReportLine, jjj) = tmpResults2
                    ' Row 7 is the unscaled axial force. It relates to row 6 as row 5 does to row
                    ' 4.
                    tmpMyReportLine = tmpMyReportLine + 1
                    tmpResults2 = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_N_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.SD_N_MinBot))
                    If UserWantsTables Then
                        ResultsTemp = 0
                        Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults2, 3, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)

                        tmpResults2 = Math.Max(tmpResults2, Math.Abs(ResultsTemp))


                    End If

                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                        For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                            ResultsTemp = Math.Max(Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_N_MaxTop), Math.Abs(MyWallsArray(jjj).Walls(jjjj).Settings.RES.SD_N_MinBot))
                            tmpResults2 = Math.Max(tmpResults2, ResultsTemp)

                            If UserWantsTables Then
                                Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults2, 3, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)
                                tmpResults2 = Math.Max(tmpResults2, Math.Abs(ResultsTemp))

                            End If
                        Next
                    End If
                    tmpResults2 = Math.Round(tmpResults2, 3)
                    oSummaryArray(tmpMyReportLine, jjj) = tmpResults2
                    tmpMyReportLine = tmpMyReportLine + 1

                    ' Rows 8 to 10 are utilization ratios. They are filled only when structural
                    ' design runs, and otherwise get placeholder text.
                    ResultsTemp = 0
                    ResultsTemp2_Variable = MyWallsArray(jjj).Walls(0).Settings.RES.MaxBendingUtilization

                    If Not MyWallsArray(jjj).DoNotPerformStructuralDesign Then

                        If UserWantsTables Then
                            ' Here the routine receives the utilization itself as its second
                            ' argument, and ResultsTemp is not folded back afterwards, unlike rows
                            ' 4 to 7.
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 76, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)

                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                            For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                                ResultsTemp2_Variable = Math.Max(ResultsTemp2_Variable, MyWallsArray(jjj).Walls(jjjj).Settings.RES.MaxBendingUtilization)

                                If UserWantsTables Then
                                    Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 76, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)

                                End If
                            Next
                        End If

                        ' Two decimals, so 0.876 gives 0.88.
                        ResultsTemp2_Variable = Math.Round(ResultsTemp2_Variable, 2)
                        oSummaryArray(tmpMyReportLine, jjj) = ResultsTemp2_Variable
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                    ' Row 9 is the shear utilization, the maximum over all walls.
                    tmpMyReportLine = tmpMyReportLine + 1

                    ResultsTemp = 0
                    ResultsTemp2_Variable = MyWallsArray(jjj).Walls(0).Settings.RES.MaxShearUtilization

                    If Not MyWallsArray(jjj).DoNotPerformStructuralDesign Then

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 43, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                            For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                                ResultsTemp2_Variable = Math.Max(ResultsTemp2_Variable, MyWallsArray(jjj).Walls(jjjj).Settings.RES.MaxShearUtilization)

                                If UserWantsTables Then
                                    Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 43, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)
                                End If

                            Next
                        End If


                        ResultsTemp2_Variable = Math.Round(ResultsTemp2_Variable, 2)
                        oSummaryArray(tmpMyReportLine, jjj) = ResultsTemp2_Variable
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                    End If

                    ' Row 10 is the combined utilization. Unlike rows 8 and 9, the Walls(0) value
                    ' is read only inside the structural-design branch.
                    tmpMyReportLine = tmpMyReportLine + 1

                    ResultsTemp = 0

                    If Not MyWallsArray(jjj).DoNotPerformStructuralDesign Then
                        ResultsTemp2_Variable = MyWallsArray(jjj).Walls(0).Settings.RES.MaxCombinedUtilization

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 77, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                            For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()
                                ResultsTemp2_Variable = Math.Max(ResultsTemp2_Variable, MyWallsArray(jjj).Walls(jjjj).Settings.RES.MaxCombinedUtilization)

                                If UserWantsTables Then
                                    Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, ResultsTemp2_Variable, 77, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)
                                End If
                            Next
                        End If

                        ResultsTemp2_Variable = Math.Round(ResultsTemp2_Variable, 2)
                        oSummaryArray(tmpMyReportLine, jjj) = ResultsTemp2_Variable
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                    ' Row 11 is the required plate depth.
                    tmpMyReportLine = tmpMyReportLine + 1

                    ResultsTemp = 0
                    ' -1 means no wall has a plate design. It survives the Max and the rounding,
                    ' and makes the row fall back to placeholder text.
                    tmpResults20 = -1
                    If Not MyWallsArray(jjj).DoNotPerformStructuralDesign Then
                        If MyWallsArray(jjj).Walls(0).Settings.RES.HasPlateDesign Then
                            tmpResults20 = MyWallsArray(jjj).Walls(0).Settings.RES.RequiredPlateDepth
                        End If

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults20, 54, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                            For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()

                                If MyWallsArray(jjj).Walls(jjjj).Settings.RES.HasPlateDesign Then
                                    ' Walls without a plate design are skipped, so they cannot
                                    ' lower or raise the maximum.
                                    tmpResults20 = Math.Max(tmpResults20, MyWallsArray(jjj).Walls(jjjj).Settings.RES.RequiredPlateDepth)
                                End If

                                If UserWantsTables Then
                                    Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults20, 54, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)
                                End If

                            Next
                        End If

                        tmpResults20 = Math.Round(tmpResults20, 2)
                        tmpStr = TextDecoder.Decode("", 58296)
                        ' The test is >= 0, so a required depth of exactly 0 is still printed as a
                        ' number.
                        If tmpResults20 >= 0 Then
                            tmpStr = tmpResults20
                        End If
                        oSummaryArray(tmpMyReportLine, jjj) = tmpStr
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                    ' Row 12 is the required depth after plates, using the same -1 sentinel and
                    ' the same rules as row 11.
                    tmpMyReportLine = tmpMyReportLine + 1
                    ResultsTemp = 0
                    tmpResults20AfterPlates = -1


                    If Not MyWallsArray(jjj).DoNotPerformStructuralDesign Then
                        If MyWallsArray(jjj).Walls(0).Settings.RES.HasPlateDesign Then
                            tmpResults20AfterPlates = MyWallsArray(jjj).Walls(0).Settings.RES.RequiredDepthAfterPlates
                        End If

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults20AfterPlates, 263, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                            For jjjj = 1 To MyWallsArray(jjj).GetNumberOfWalls()

                                If MyWallsArray(jjj).Walls(jjjj).Settings.RES.HasPlateDesign Then
                                    tmpResults20AfterPlates = Math.Max(tmpResults20AfterPlates, MyWallsArray(jjj).Walls(jjjj).Settings.RES.RequiredDepthAfterPlates)
                                End If

                                If UserWantsTables Then
                                    Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, tmpResults20AfterPlates, 263, 0, MyWallsArray(jjj).Anchors, jjjj, True, True, False, False, True, myproject)
                                End If

                            Next
                        End If


                        tmpResults20AfterPlates = Math.Round(tmpResults20AfterPlates, 2)
                        tmpStr = TextDecoder.Decode("", 58296)
                        If tmpResults20AfterPlates >= 0 Then
                            tmpStr = tmpResults20AfterPlates
                        End If
                        oSummaryArray(tmpMyReportLine, jjj) = tmpStr

                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                    'Support reactions divided by the support section
                    MaxSupportRatio = 0
                    ' Row 13 uses both reaction extremes of every support. For example, Rmax 150,
                    ' Rmin -210 and Spacing 3 give max(50, 70) = 70.
                    tmpMyReportLine = tmpMyReportLine + 1
                    Try
                        ' An empty support list throws into the Catch, so the row gets the
                        ' language-specific message instead of 0.
                        LastSupportIndex = MyWallsArray(jjj).Supports2.Count - 1
                        If LastSupportIndex < 0 Then
                            Throw New Exception()
                        End If

                        For ii = 0 To LastSupportIndex
                            MaxSupportRatio = Math.Max(MaxSupportRatio, Math.Abs(MyWallsArray(jjj).Supports2(ii).Rmax / MyWallsArray(jjj).Supports2(ii).Spacing))
                            MaxSupportRatio = Math.Max(MaxSupportRatio, Math.Abs(MyWallsArray(jjj).Supports2(ii).Rmin / MyWallsArray(jjj).Supports2(ii).Spacing))
                        Next

                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxSupportRatio, 3)
                    Catch ex As Exception
                        If UnitConversions.StageCount = 1 Then
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 57968)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 62020)
                        End If
                    End Try

                    MaxSupportRatio = 0
                    ' Row 14 is the largest absolute reaction without dividing by spacing. With
                    ' the figures above it gives 210.
                    tmpMyReportLine = tmpMyReportLine + 1
                    Try
                        LastSupportIndex = MyWallsArray(jjj).Supports2.Count - 1
                        If LastSupportIndex < 0 Then
                            Throw New Exception()
                        End If

                        For ii = 0 To LastSupportIndex
                            MaxSupportRatio = Math.Max(MaxSupportRatio, Math.Abs(MyWallsArray(jjj).Supports2(ii).Rmax))
                            MaxSupportRatio = Math.Max(MaxSupportRatio, Math.Abs(MyWallsArray(jjj).Supports2(ii).Rmin))
                        Next

                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxSupportRatio, 3)
                    Catch ex As Exception
                        If UnitConversions.StageCount = 1 Then
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 57968)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 62020)
                        End If
                    End Try

                    MaxStressCheck = -1
                    ' Row 15 is the largest stress check over supports of Type 2 or less, or Type
                    ' 17 or 18. -1 means no support qualified.
                    tmpMyReportLine = tmpMyReportLine + 1
                    Try
                        LastSupportIndex = MyWallsArray(jjj).Supports2.Count - 1
                        If LastSupportIndex < 0 Then
                            Throw New Exception()
                        End If

                        For ii = 0 To LastSupportIndex
                            ' (Type > 2) = False holds for any Type up to 2, negative values
                            ' included.
                            If (MyWallsArray(jjj).Supports2(ii).Type > 2) = False Or MyWallsArray(jjj).Supports2(ii).Type = 17 Or MyWallsArray(jjj).Supports2(ii).Type = 18 Then
                                MaxStressCheck = Math.Max(MaxStressCheck, MyWallsArray(jjj).Supports2(ii).StressCheckMax)
                            End If
                        Next

                        If MaxStressCheck >= 0 Then
                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End If
                    Catch ex As Exception
                        If UnitConversions.StageCount = 1 Then
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 57968)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 62020)
                        End If
                    End Try

                    ' Tie-rod piles can overwrite row 15 without advancing the pointer. A wall
                    ' qualifies when it uses an RT wall with GeneralType 3 and has footing piles,
                    ' and its pile check joins the support value by maximum, so 0.82 and 0.91 give
                    ' 0.91. Failures here are swallowed.
                    Try
                        MaxPileCheck = -1
                        For ii = 0 To MyWallsArray(jjj).GetNumberOfWalls()
                            ' AndAlso skips the tie-rod lookups for walls that do not use an RT
                            ' wall.
                            If MyWallsArray(jjj).UseRT_Wall(ii) AndAlso (MyWallsArray(jjj).Walls(ii).TieRods.GeneralType = 3 And MyWallsArray(jjj).Walls(ii).TieRods.FootingPiles.Count > 0) Then
                                MaxPileCheck = Math.Max(MaxPileCheck, MyWallsArray(jjj).Walls(ii).TieRods.ReturnMaxPileCheck())
                            End If
                        Next

                        ' When no pile qualified, MaxPileCheck stays -1 and row 15 keeps what the
                        ' support block wrote. If the support block ended in its Catch,
                        ' MaxStressCheck is still -1, so a pile value replaces the message.
                        If MaxPileCheck >= 0 Then
                            MaxStressCheck = Math.Max(MaxStressCheck, MaxPileCheck)
                            If MaxStressCheck >= 0 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                            Else
                                oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    MaxStressCheck = -1
                    ' Row 16 repeats row 15 using the STR stress checks, for both the supports and
                    ' the tie-rod piles.
                    tmpMyReportLine = tmpMyReportLine + 1
                    Try
                        LastSupportIndex = MyWallsArray(jjj).Supports2.Count - 1
                        If LastSupportIndex < 0 Then
                            Throw New Exception()
                        End If

                        For ii = 0 To LastSupportIndex
                            If (MyWallsArray(jjj).Supports2(ii).Type > 2) = False Or MyWallsArray(jjj).Supports2(ii).Type = 17 Or MyWallsArray(jjj).Supports2(ii).Type = 18 Then
                                MaxStressCheck = Math.Max(MaxStressCheck, MyWallsArray(jjj).Supports2(ii).StressCheckMaxSTR)
                            End If
                        Next

                        If MaxStressCheck >= 0 Then
                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End If
                    Catch ex As Exception
                        If UnitConversions.StageCount = 1 Then
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 57968)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 62020)
                        End If
                    End Try

                    ' Tie-rod piles fold into row 16 in the same way, using their STR check.
                    Try
                        MaxPileCheck = -1
                        For ii = 0 To MyWallsArray(jjj).GetNumberOfWalls()
                            If MyWallsArray(jjj).UseRT_Wall(ii) AndAlso (MyWallsArray(jjj).Walls(ii).TieRods.GeneralType = 3 And MyWallsArray(jjj).Walls(ii).TieRods.FootingPiles.Count > 0) Then
                                MaxPileCheck = Math.Max(MaxPileCheck, MyWallsArray(jjj).Walls(ii).TieRods.ReturnMaxPileCheckSTR())
                            End If
                        Next

                        If MaxPileCheck >= 0 Then
                            MaxStressCheck = Math.Max(MaxStressCheck, MaxPileCheck)
                            If MaxStressCheck >= 0 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                            Else
                                oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    MaxStressCheck = -1
                    ' Row 17 holds the GEO checks with a different filter: Type 0 or 18, plus Type
                    ' 3 supports connected to the heel block.
                    tmpMyReportLine = tmpMyReportLine + 1
                    Try
                        LastSupportIndex = MyWallsArray(jjj).Supports2.Count - 1
                        If LastSupportIndex < 0 Then
                            Throw New Exception()
                        End If

                        For ii = 0 To LastSupportIndex
                            If MyWallsArray(jjj).Supports2(ii).Type = 0 Or MyWallsArray(jjj).Supports2(ii).Type = 18 Then
                                MaxStressCheck = Math.Max(MaxStressCheck, MyWallsArray(jjj).Supports2(ii).StressCheckMaxGEO)
                            End If

                            ' This uses And, so IsConnectedToHeelBlock is read for every support,
                            ' not only for Type 3.
                            If MyWallsArray(jjj).Supports2(ii).Type = 3 And MyWallsArray(jjj).Supports2(ii).IsConnectedToHeelBlock Then
                                MaxStressCheck = Math.Max(MaxStressCheck, MyWallsArray(jjj).Supports2(ii).StressCheckMaxGEO)
                            End If
                        Next

                        If MaxStressCheck >= 0 Then
                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End If
                    Catch ex As Exception
                        If UnitConversions.StageCount = 1 Then
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 57968)
                        Else
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 62020)
                        End If
                    End Try

                    ' Tie-rod piles fold into row 17 in the same way, using their GEO check.
                    Try
                        MaxPileCheck = -1
                        For ii = 0 To MyWallsArray(jjj).GetNumberOfWalls()
                            If MyWallsArray(jjj).UseRT_Wall(ii) AndAlso (MyWallsArray(jjj).Walls(ii).TieRods.GeneralType = 3 And MyWallsArray(jjj).Walls(ii).TieRods.FootingPiles.Count > 0) Then
                                MaxPileCheck = Math.Max(MaxPileCheck, MyWallsArray(jjj).Walls(ii).TieRods.ReturnMaxPileCheckGEO())
                            End If
                        Next

                        If MaxPileCheck >= 0 Then
                            MaxStressCheck = Math.Max(MaxStressCheck, MaxPileCheck)
                            If MaxStressCheck >= 0 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStressCheck, 2)
                            Else
                                oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    'Basal stability
                    Try

                        ' Row 18 is the smallest basal stability factor over every wall and stage,
                        ' with 100000 as the no-value sentinel.
                        Min_FS_BasalFin = 100000
                        tmpMyReportLine = tmpMyReportLine + 1
                        ' The placeholder is written first, so it remains when no stage qualifies
                        ' or when the loop throws partway through.
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                        tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                        For iStages = 0 To tmpNumStages

                            For iWalls = 0 To MyWallsArray(jjj).GetNumberOfWalls()

                                ' NaN values are skipped, so stage values 1.8, NaN and 1.35 give
                                ' 1.35.
                                If MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Calculate_BasalFS And MyWallsArray(jjj).Walls(iWalls).Stages(iStages).SD_z_FSfirstWallBaseStability AndAlso Not Double.IsNaN(MyWallsArray(jjj).Walls(iWalls).Stages(iStages).FS_BasalStability) Then
                                    Min_FS_BasalFin = Math.Min(Min_FS_BasalFin, MyWallsArray(jjj).Walls(iWalls).Stages(iStages).FS_BasalStability)

                                End If

                            Next

                        Next

                        If Min_FS_BasalFin <> 100000 Then
                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_BasalFin, 2)

                        End If

                    Catch ex As Exception
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End Try

                    ' Conventional analysis fills rows 19 to 21. Otherwise three placeholder rows
                    ' keep the later rows at the same indices.
                    If MyWallsArray(jjj).UseConventional Then


                        'Basal Stability Check. Conventional.
                        Try

                            Min_FS_BasalConv = 100000
                            tmpMyReportLine = tmpMyReportLine + 1
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                            tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                            For iStages = 0 To tmpNumStages

                                For iWalls = 0 To MyWallsArray(jjj).GetNumberOfWalls()

                                    ' Row 19 takes the basal factor at the beginning of each stage
                                    ' that has PAS checking on, skipping NaN.
                                    If MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Use_FS_PAS AndAlso Not Double.IsNaN(MyWallsArray(jjj).Walls(iWalls).Stages(iStages).GeneralBasalstabFS_PAS_BeginningOfTheStage) Then
                                        Min_FS_BasalConv = Math.Min(Min_FS_BasalConv, MyWallsArray(jjj).Walls(iWalls).Stages(iStages).GeneralBasalstabFS_PAS_BeginningOfTheStage)
                                    End If

                                Next

                            Next

                            If Min_FS_BasalConv <> 100000 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_BasalConv, 2)

                            End If

                        Catch ex As Exception
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End Try

                        Try

                            ' Row 20 is the rotational basal sliding factor, using the same
                            ' minimum-with-sentinel pattern.
                            Min_FS_RotBase = 100000
                            tmpMyReportLine = tmpMyReportLine + 1
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                            For iStages = 0 To tmpNumStages

                                For iWalls = 0 To MyWallsArray(jjj).GetNumberOfWalls()

                                    If MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Use_FS_ROT AndAlso Not Double.IsNaN(MyWallsArray(jjj).Walls(iWalls).Stages(iStages).BasalStabilityRotationalBasalSlidingFS_ROT) Then
                                        Min_FS_RotBase = Math.Min(Min_FS_RotBase, MyWallsArray(jjj).Walls(iWalls).Stages(iStages).BasalStabilityRotationalBasalSlidingFS_ROT)

                                    End If

                                Next

                            Next

                            If Min_FS_RotBase <> 100000 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_RotBase, 2)

                            End If

                        Catch ex As Exception
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End Try

                        Try

                            ' Row 21 is the embedment factor, using the same pattern over all
                            ' walls and stages.
                            Min_FS_Penetration = 100000
                            tmpMyReportLine = tmpMyReportLine + 1
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                            For iStages = 0 To tmpNumStages

                                For iWalls = 0 To MyWallsArray(jjj).GetNumberOfWalls()


                                    If MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Use_FS_Embed AndAlso Not Double.IsNaN(MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Embed_FS_Embed) Then
                                        Min_FS_Penetration = Math.Min(Min_FS_Penetration, MyWallsArray(jjj).Walls(iWalls).Stages(iStages).Embed_FS_Embed)

                                    End If

                                Next

                            Next

                            If Min_FS_Penetration <> 100000 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_Penetration, 2)

                            End If

                        Catch ex As Exception
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End Try

                    Else
                        ' These three placeholders stand in for rows 19 to 21.
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                    End If


                    ' Spring analysis fills rows 22 to 24. Otherwise three placeholders keep the
                    ' row count.
                    If MyWallsArray(jjj).UseSprings Then

                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                        ' ResultsTemp is reused as a level. It starts at the toe of Walls(0), Top
                        ' - L, and is raised to any higher Zcut. For example, Top 10 and L 18 give
                        ' -8, and a Zcut of -5 raises it to -5.
                        ResultsTemp = MyWallsArray(jjj).Walls(0).MyWall.Top - MyWallsArray(jjj).Walls(0).MyWall.L
                        ExcvCalcExists = False

                        For iStages = 0 To MyWallsArray(jjj).GetNumberOfStages()
                            If MyWallsArray(jjj).Walls(0).Stages(iStages).SpringIsCalculated Then
                                If MyWallsArray(jjj).Walls(0).Stages(iStages).Use_Zcut Then

                                    ResultsTemp = Math.Max(ResultsTemp, MyWallsArray(jjj).Walls(0).Stages(iStages).Zcut)
                                    ExcvCalcExists = True
                                    ' The toe of Walls(1) is folded in only when a qualifying Zcut
                                    ' stage exists.
                                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then
                                        ResultsTemp = Math.Max(ResultsTemp, MyWallsArray(jjj).Walls(1).MyWall.Top - MyWallsArray(jjj).Walls(1).MyWall.L)
                                    End If

                                End If
                            End If
                        Next

                        ' Without a Zcut stage the level is not printed, and row 22 keeps its
                        ' placeholder.
                        If ExcvCalcExists Then

                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(ResultsTemp, 2)

                        End If

                        Try

                            ' Row 23 reuses Min_FS_Penetration for the anchor rotational basal
                            ' factor of Walls(0) and Walls(1), taken at spring-calculated stages.
                            ' Walls beyond index 1 are not read.
                            Min_FS_Penetration = 100000
                            tmpMyReportLine = tmpMyReportLine + 1
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                            For iStages = 0 To tmpNumStages

                                If MyWallsArray(jjj).Walls(0).Stages(iStages).SpringIsCalculated Then
                                    If Not Double.IsNaN(MyWallsArray(jjj).Walls(0).Stages(iStages).FSrotBasAnchorAtTheBeginning) Then
                                        Min_FS_Penetration = Math.Min(Min_FS_Penetration, MyWallsArray(jjj).Walls(0).Stages(iStages).FSrotBasAnchorAtTheBeginning)
                                    End If

                                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then

                                        If Not Double.IsNaN(MyWallsArray(jjj).Walls(1).Stages(iStages).FSrotBasAnchorAtTheBeginning) Then
                                            Min_FS_Penetration = Math.Min(Min_FS_Penetration, MyWallsArray(jjj).Walls(1).Stages(iStages).FSrotBasAnchorAtTheBeginning)
                                        End If
                                    End If

                                End If
                            Next

                            If Min_FS_Penetration <> 100000 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_Penetration, 2)

                            End If

                        Catch ex As Exception
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End Try

                        Try

                            ' Row 24 is the smallest vertical factor over the same stages and
                            ' walls.
                            Min_FS_Penetration = 100000
                            tmpMyReportLine = tmpMyReportLine + 1
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                            tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                            For iStages = 0 To tmpNumStages

                                If MyWallsArray(jjj).Walls(0).Stages(iStages).SpringIsCalculated Then
                                    If Not Double.IsNaN(MyWallsArray(jjj).Walls(0).Stages(iStages).FSvert) Then
                                        Min_FS_Penetration = Math.Min(Min_FS_Penetration, MyWallsArray(jjj).Walls(0).Stages(iStages).FSvert)
                                    End If

                                    If MyWallsArray(jjj).GetNumberOfWalls() > 0 Then

                                        If Not Double.IsNaN(MyWallsArray(jjj).Walls(1).Stages(iStages).FSvert) Then
                                            Min_FS_Penetration = Math.Min(Min_FS_Penetration, MyWallsArray(jjj).Walls(1).Stages(iStages).FSvert)
                                        End If
                                    End If

                                End If
                            Next

                            If Min_FS_Penetration <> 100000 Then
                                oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_Penetration, 2)

                            End If

                            ' A minimum of exactly -1 replaces the number with the not-available
                            ' text. For example, stage values 2.1 and -1 give -1, and the row
                            ' shows the text.
                            If Min_FS_Penetration = -1 Then

                                If UnitConversions.StageCount = 1 Then
                                    oSummaryArray(tmpMyReportLine, jjj) = "N/A, No NVL - STR"

                                Else
                                    oSummaryArray(tmpMyReportLine, jjj) = "NA, Seuil Cpt. Non Déterminé - STR"
                                End If
                            End If

                        Catch ex As Exception
                            oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        End Try

                    Else
                        ' These three placeholders stand in for rows 22 to 24.
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                        tmpMyReportLine = tmpMyReportLine + 1

                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)

                    End If

                End If

                'Local circular stability.
                Try

                    ' From here on, the blocks run for every calculated section, active or not,
                    ' and each advances the pointer by a fixed amount. For an active section, this
                    ' circular stability row is row 25.
                    Min_FS_CircStab = 100000
                    tmpMyReportLine = tmpMyReportLine + 1
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                    For iStages = 0 To tmpNumStages

                        For iWalls = 0 To MyWallsArray(jjj).GetNumberOfWalls()
                            ' AndAlso avoids reading the factor for stages where the check is off,
                            ' and NaN results are skipped.
                            If MyWallsArray(jjj).Walls(iWalls).Stages(iStages).FE_CircularStabilityCheck AndAlso Not Double.IsNaN(MyWallsArray(jjj).Walls(iWalls).Stages(iStages).FE_FS_Circular) Then
                                Min_FS_CircStab = Math.Min(Min_FS_CircStab, MyWallsArray(jjj).Walls(iWalls).Stages(iStages).FE_FS_Circular)
                            End If
                        Next
                    Next

                    If Min_FS_CircStab <> 100000 Then
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(Min_FS_CircStab, 2)

                    End If

                Catch ex As Exception
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                End Try

                Try

                    ' In the displacement row, only positive values from Walls(0) count, so when
                    ' every stage is 0 or less the placeholder is written. It keeps four decimals,
                    ' so 0.012345 gives 0.0123.
                    MaxStageDisplacement = -1
                    tmpMyReportLine = tmpMyReportLine + 1
                    tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                    For iStages = 0 To tmpNumStages
                        If MyWallsArray(jjj).Walls(0).Stages(iStages).MaxDisplacement > 0 Then
                            MaxStageDisplacement = Math.Max(MaxStageDisplacement, MyWallsArray(jjj).Walls(0).Stages(iStages).MaxDisplacement)
                        End If
                    Next

                    If MaxStageDisplacement > 0 Then
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MaxStageDisplacement, 4)
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                Catch ex As Exception
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                End Try

                Try

                    tmpMyReportLine = tmpMyReportLine + 1
                    ' This is the smallest slope stability factor over Walls(0) stages that use
                    ' it, with 1000000 as the sentinel. A failure writes a different decoded text
                    ' from the one used for the placeholder.
                    MinSlopeFS = 1000000
                    tmpNumStages = MyWallsArray(jjj).GetNumberOfStages()

                    For iStages = 0 To tmpNumStages
                        If MyWallsArray(jjj).Walls(0).Stages(iStages).UseSlopeStability Then
                            MinSlopeFS = Math.Min(MinSlopeFS, MyWallsArray(jjj).Walls(0).Stages(iStages).SlopeStability.MinFS)
                        End If
                    Next

                    If MinSlopeFS <> 1000000 Then
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MinSlopeFS, 2)
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If

                Catch ex As Exception
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                End Try

                Try

                    tmpMyReportLine = tmpMyReportLine + 1
                    ' Settlement is taken from the last stage of Walls(0) only. It is rounded to a
                    ' whole number with round-half-to-even, so 12.5 gives 12.
                    If MyWallsArray(jjj).Walls(0).Stages(MyWallsArray(jjj).GetNumberOfStages()).HasSettlementResult Then
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MyWallsArray(jjj).Walls(0).Stages(MyWallsArray(jjj).GetNumberOfStages()).SettlementResult.MaxSettlement, 0)
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                    End If

                Catch ex As Exception
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                End Try

                ' These are three rows: ring factor, ring force and a companion value. And
                ' evaluates both conditions. Other shapes, or sections without springs, get three
                ' placeholders.
                If MyWallsArray(jjj).ShapeType = 3 And MyWallsArray(jjj).UseSprings Then

                    tmpMyReportLine = tmpMyReportLine + 1
                    ' The row is rewritten after each qualifying stage, so it ends with the
                    ' running minimum. If no stage qualifies, the placeholder written just above
                    ' stays.
                    MinRingFS = 1000
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)

                    For iStages = 0 To MyWallsArray(jjj).GetNumberOfStages()
                        If MyWallsArray(jjj).Walls(0).Stages(iStages).SpringIsCalculated AndAlso MyWallsArray(jjj).Walls(0).Stages(iStages).UseRingCheck Then
                            MinRingFS = Math.Min(MinRingFS, MyWallsArray(jjj).Walls(0).Stages(iStages).RingFS)
                            oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MinRingFS, 2)
                        End If
                    Next

                    tmpMyReportLine = tmpMyReportLine + 1

                    ' The force with the larger magnitude is reported, so aa -40 and ab 35 pick
                    ' aa. Equal magnitudes pick ab.
                    If Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.aa) > Math.Abs(MyWallsArray(jjj).Walls(0).Settings.RES.ab) Then

                        RingForce = MyWallsArray(jjj).Walls(0).Settings.RES.aa

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, RingForce, 288, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        ' This branch prints RingForce after the routine call, followed by ac
                        ' rounded to three extra decimals.
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(RingForce, myproject.GeneralInfo.DecimalPlaces)
                        tmpMyReportLine = tmpMyReportLine + 1
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MyWallsArray(jjj).Walls(0).Settings.RES.ac, myproject.GeneralInfo.DecimalPlaces + 3)

                    Else

                        RingForce = MyWallsArray(jjj).Walls(0).Settings.RES.ab

                        If UserWantsTables Then
                            Call BeamDrawing.WallElement_ReturnCriticalValues(ResultsTemp, RingForce, 288, 0, MyWallsArray(jjj).Anchors, 0, True, True, False, False, True, myproject)
                        End If

                        ' This branch prints RES.ab itself rather than RingForce, followed by ad
                        ' rounded to three extra decimals.
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MyWallsArray(jjj).Walls(0).Settings.RES.ab, myproject.GeneralInfo.DecimalPlaces)
                        tmpMyReportLine = tmpMyReportLine + 1
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MyWallsArray(jjj).Walls(0).Settings.RES.ad, myproject.GeneralInfo.DecimalPlaces + 3)

                    End If

                Else
                    tmpMyReportLine = tmpMyReportLine + 1
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                    tmpMyReportLine = tmpMyReportLine + 1
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                    tmpMyReportLine = tmpMyReportLine + 1
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58851)
                End If

                tmpMyReportLine = tmpMyReportLine + 1
                ' A negative return means no circular result and gives the placeholder. For an
                ' active section this is row 32, and the tip wedge row is 33.
                CriticalFSCircular = MyWallsArray(jjj).ReturnCriticalDS_FScircular()
                If CriticalFSCircular >= 0 Then
                    oSummaryArray(tmpMyReportLine, jjj) = Math.Round(CriticalFSCircular, 2)
                Else
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                End If

                tmpMyReportLine = tmpMyReportLine + 1
                CriticalFSTipWedge = MyWallsArray(jjj).ReturnCriticalDS_FStipWedge()
                If CriticalFSTipWedge >= 0 Then
                    oSummaryArray(tmpMyReportLine, jjj) = Math.Round(CriticalFSTipWedge, 2)
                Else
                    oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                End If

                tmpMyReportLine = tmpMyReportLine + 1
                ' The pointer advances even when FE is not used, leaving that row Nothing. With
                ' FE, the global factor is printed only when the section's last stage uses solver
                ' type 3.
                If MyWallsArray(jjj).UseFE() Then
                    LastStage = MyWallsArray(jjj).GetNumberOfStages()
                    If MyWallsArray(jjj).Stages(LastStage).SolverType = 3 Then
                        oSummaryArray(tmpMyReportLine, jjj) = Math.Round(MyWallsArray(jjj).Stages(LastStage).GlobalFS, 2)
                    Else
                        oSummaryArray(tmpMyReportLine, jjj) = TextDecoder.Decode("", 58296)
                    End If
                End If

            Else

                ' An uncalculated section gets the same label in every row from 1 to the last. It
                ' is the text that StageCount 0 would give in the type row.
                For ii = 1 To oSummaryArray.GetUpperBound(0)
                    If UnitConversions.StageCount = 1 Then
                        oSummaryArray(ii, jjj) = "Straight web pile"
                    Else
                        oSummaryArray(ii, jjj) = "Verti"
                    End If
                Next

            End If

        Next

    End Sub
End Module
#Enable Warning IDE1006 ' Naming Styles
