' Builds graph axis settings and failure statistics for a list of triaxial test stages.
' SetDefault_TestGraphSettings scans each stage flagged for graphs to find the combined extent of
' a chosen quantity on each axis. It then grows or shrinks a grid step until the span fits a band,
' snaps the limits to that step, and writes titles, limits and, for the triaxial display, pens and
' flags into a GraphSettings object. StressUnit supplies the unit suffix appended to stress
' titles, and GetDefaultUnitDivisions and GetUnitDivision_TestParameter map the same parameter
' codes 0 to 11 and stress unit modes 0 to 3 to step sizes read from BinaryResources.
' Calculate_StatisticsForTriaxialTests collects one failure value per stage flagged for
' statistics. When enough values exist, it passes them with a class width from
' GetUnitDivision_TestParameter to StatisticsHelper for distribution limits and percentages.
Partial Module GeotacImporter
    'TRIAXIAL TEST STATISTICS & GRAPHS
    Partial Public Class TriaxialTest

        ''' <summary>
        ''' Sets the default axis ranges, titles and styling of a triaxial test graph
        ''' </summary>
        Public Shared Sub SetDefault_TestGraphSettings(ByRef TRIAXIAL_STAGES As List(Of TriaxialTest), ByRef GR As GraphDrawing2.GraphSettings, unitDivisions_FS As Integer, unitDivisionsFP As Integer, Default_Unit_Division_FS As Double, Default_Unit_Division_FP As Double, isTriaxialDisplay As Boolean, StressUnitMode As Integer)
            ' Works in two matching passes. The X quantity chosen by unitDivisions_FS and the Y
            ' quantity chosen by unitDivisionsFP each go through the same stage scan, step-fitting
            ' loop and title assignment, and then both ranges are snapped to their steps and
            ' stored in GR. Codes 0 to 11 mean the same quantity on both axes and in
            ' Calculate_StatisticsForTriaxialTests, so a new quantity has to be added to both
            ' Select blocks here, to both unit-division functions and to the statistics Select.
            Dim i1 As Integer


            ' Running extent of the X quantity across the included stages; it starts from resource
            ' seed values, so the final range covers those seeds as well as the data.
            Dim XMIN As Double
            Dim XMAX As Double
            ' Per-stage extent, filled through the ByRef outputs of the FindMaxMin_* methods and
            ' then merged into XMIN and XMAX.
            Dim XMIN_F As Double
            Dim XMAX_F As Double

            ' Y counterparts of the X variables, filled the same way for the quantity chosen by
            ' unitDivisionsFP.
            Dim YMIN As Double
            Dim YMAX As Double
            Dim YMIN_F As Double
            Dim YMAX_F As Double

            ' Axis title built inside each Case; the same variable serves both axes, so GR.XLabel
            ' must be assigned before the second Select overwrites it with the Y title.
            Dim format As String


            Dim stx_count As Integer

            ' Index of the last stage, used as the inclusive upper bound of every stage loop; with
            ' an empty list it is -1.
            stx_count = TRIAXIAL_STAGES.Count - 1

            ' Chooses which per-stage extent method feeds the X range and which title goes with
            ' it. Each Case follows one pattern: reseed XMAX and XMIN, visit stages up to the last
            ' one, and widen the range only with stages whose Include_InGraphs is set, so excluded
            ' stages never stretch the axis.
            Select Case unitDivisions_FS
                Case 0
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    ' The loop start comes from BinaryResources.GetInt(1), the same start used by
                    ' every stage loop in this file.
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            ' FindMaxMin_e1 writes the stage's lowest and highest value into
                            ' XMIN_F and XMAX_F, and Math.Max and Math.Min merge them, so the
                            ' result is the union of all included stages. Example: stages spanning
                            ' 0 to 4 and 1 to 7 give 0 to 7 when both seeds lie inside that span.
                            TRIAXIAL_STAGES(i1).FindMaxMin_e1(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If
                    Next i1
                    ' Strain and elapsed-time titles carry their own units and do not call
                    ' StressUnit.
                    format = "Axial Strain, ε1 (%)"
                Case 1
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s1e(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    ' Stress titles get their suffix from StressUnit, so the label follows
                    ' StressUnitMode; no unit conversion of the values happens in this method.
                    format = "Initial Axial Stress, σ1i" & StressUnit(StressUnitMode)
                Case 2
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s1t(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Total Axial Stress, σ1tc" & StressUnit(StressUnitMode)
                Case 3
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s3e(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Confining Stress, σ3i" & StressUnit(StressUnitMode)
                Case 4
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s3t(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Total Confining Stress, σ3tc" & StressUnit(StressUnitMode)
                Case 5
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_u(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Back Pressure, uBP" & StressUnit(StressUnitMode)
                Case 6
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_uExcess(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Excess Pore Pressure, u" & StressUnit(StressUnitMode)
                Case 7
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_p(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Average Effective Stress, p'" & StressUnit(StressUnitMode)
                Case 8
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_pt(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Average Total Stress, p" & StressUnit(StressUnitMode)
                Case 9
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_q(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Deviatoric Stress, q" & StressUnit(StressUnitMode)
                Case 10
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_Obliquity(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Mohr Obliquity, ╬▓ (Degrees)"
                Case 11 'elapsed test time in minutes
                    XMAX = BinaryResources.GetDouble(9)
                    XMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_TestMin(XMIN_F, XMAX_F)
                            XMAX = Math.Max(XMAX, XMAX_F)
                            XMIN = Math.Min(XMIN, XMIN_F)
                        End If

                    Next i1
                    format = "Elapsed Time (min)"
            End Select

            ' Fits the X grid step to the data. While span divided by step exceeds the upper limit
            ' GetDouble(85), the step is multiplied by the factor GetDouble(11); while it falls
            ' below the lower limit GetDouble(15), the step is divided by that factor. The loop
            ' exits once the division count lies between the two limits. Because
            ' Default_Unit_Division_FS is passed ByVal, the fitted step leaves this method only
            ' through the GR properties written below.
            Do
                ' The ratio is the number of grid divisions the current step gives across the
                ' span; a span S with step D gives S/D, and one multiply changes it to S/(D·f),
                ' where f is the factor.
                If (XMAX - XMIN) / Default_Unit_Division_FS > BinaryResources.GetDouble(85) Then
                    Default_Unit_Division_FS = Default_Unit_Division_FS * BinaryResources.GetDouble(11)
                ElseIf (XMAX - XMIN) / Default_Unit_Division_FS < BinaryResources.GetDouble(15) Then
                    Default_Unit_Division_FS = Default_Unit_Division_FS / BinaryResources.GetDouble(11)
                Else
                    Exit Do
                End If
            Loop

            ' The X title is stored here because format is reused for the Y axis next.
            GR.XLabel = format

            ' Runs the same scan for the Y quantity. For codes 1 to 4 the title is prefixed with
            ' GeometryHelpers.ConfigTextFour and a "1 - " fragment that the X titles lack, so the
            ' two axes get different titles for those codes.
            Select Case unitDivisionsFP
                Case 0
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_e1(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Axial Strain, ε1 (%)"
                Case 1
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s1e(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = GeometryHelpers.ConfigTextFour & "1 - Initial Axial Stress, σ1i" & StressUnit(StressUnitMode)
                Case 2
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s1t(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = GeometryHelpers.ConfigTextFour & "1 - Total Axial Stress, σ1tc" & StressUnit(StressUnitMode)
                Case 3
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s3e(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = GeometryHelpers.ConfigTextFour & "1 - Confining Stress, σ3i" & StressUnit(StressUnitMode)
                Case 4
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_s3t(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = GeometryHelpers.ConfigTextFour & "1 - Total Confining Stress, σ3tc" & StressUnit(StressUnitMode)
                Case 5
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_u(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    ' From this code on, the Y titles have no prefix and match the X titles
                    ' exactly.
                    format = "Back Pressure, uBP" & StressUnit(StressUnitMode)
                Case 6
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_uExcess(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Excess Pore Pressure, u" & StressUnit(StressUnitMode)
                Case 7
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_p(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Average Effective Stress, p'" & StressUnit(StressUnitMode)
                Case 8
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_pt(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Average Total Stress, p" & StressUnit(StressUnitMode)
                Case 9
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_q(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Deviatoric Stress, q" & StressUnit(StressUnitMode)
                Case 10
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)
                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_Obliquity(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Mohr Obliquity, ╬▓ (Degrees)"
                Case 11
                    YMAX = BinaryResources.GetDouble(9)
                    YMIN = BinaryResources.GetDouble(8)

                    For i1 = BinaryResources.GetInt(1) To stx_count

                        If TRIAXIAL_STAGES(i1).Include_InGraphs Then
                            TRIAXIAL_STAGES(i1).FindMaxMin_TestMin(YMIN_F, YMAX_F)
                            YMAX = Math.Max(YMAX, YMAX_F)
                            YMIN = Math.Min(YMIN, YMIN_F)
                        End If

                    Next i1
                    format = "Elapsed Time (min)"
            End Select

            ' Same step-fitting loop as for X, applied to the Y span and Default_Unit_Division_FP
            ' with the same limits and factor, so both axes end with a division count inside the
            ' same band.
            Do
                If (YMAX - YMIN) / Default_Unit_Division_FP > BinaryResources.GetDouble(85) Then
                    Default_Unit_Division_FP = Default_Unit_Division_FP * BinaryResources.GetDouble(11)
                ElseIf (YMAX - YMIN) / Default_Unit_Division_FP < BinaryResources.GetDouble(15) Then
                    Default_Unit_Division_FP = Default_Unit_Division_FP / BinaryResources.GetDouble(11)
                Else
                    Exit Do
                End If
            Loop

            ' The Y title comes from the second Select's format.
            GR.YLabel = format


            ' Snaps the X lower limit to a multiple of the fitted step only when XMIN lies below
            ' the seed GetDouble(8); otherwise the scanned minimum is kept. Int rounds toward
            ' negative infinity, so for XMIN = -7 and step 5, Int(-1.4) = -2 and the result is
            ' (GetDouble(3) - 2) * 5.
            If XMIN < BinaryResources.GetDouble(8) Then XMIN = (BinaryResources.GetDouble(3) + Int(XMIN / Default_Unit_Division_FS)) * Default_Unit_Division_FS
            ' The upper limit is snapped on every call: for XMAX = 23 and step 5, Int(4.6) = 4 and
            ' XMAX becomes (GetDouble(9) + 4) * 5.
            XMAX = (BinaryResources.GetDouble(9) + Int(XMAX / Default_Unit_Division_FS)) * Default_Unit_Division_FS

            ' The Y lower limit is tested against GetDouble(451) times the Y step rather than the
            ' fixed seed used for X, so the snapping threshold scales with the step; the snapping
            ' formula itself matches the X one.
            If YMIN < BinaryResources.GetDouble(451) * Default_Unit_Division_FP Then YMIN = (BinaryResources.GetDouble(3) + Int(YMIN / Default_Unit_Division_FP)) * Default_Unit_Division_FP
            ' The Y upper limit is snapped to its step the same way as XMAX.
            YMAX = (BinaryResources.GetDouble(9) + Int(YMAX / Default_Unit_Division_FP)) * Default_Unit_Division_FP
            ' Limits are written to GR on every call, whether or not the styling block below runs.
            GR.Xmax = XMAX
            GR.Xmin = XMIN
            GR.Ymax = YMAX
            GR.Ymin = YMIN
            ' Styling is applied only for the triaxial display; otherwise GR keeps its existing
            ' pens, sizes and flags, and only titles and limits change.
            If isTriaxialDisplay Then
                ' New Pen objects are created on every call and replace the previous ones; the
                ' frame and axis pens share the width from GetFloat(0).
                GR.FramePen = New Pen(Color.Black)
                GR.AxisPen = New Pen(Color.Black)
                GR.FramePen.Width = BinaryResources.GetFloat(0)
                GR.AxisPen.Width = BinaryResources.GetFloat(0)
                ' The minor grid and zero line are gray, and the major grid and ticks are light
                ' gray.
                GR.MinorGridPen = New Pen(Color.Gray)
                GR.ZeroLinePen = New Pen(Color.Gray)
                GR.MajorGridPen = New Pen(Color.LightGray)
                GR.TickPen = New Pen(Color.LightGray)
                ' The plot gets equal width and height from one resource value.
                GR.PlotWidth = BinaryResources.GetInt(21)
                GR.PlotHeight = BinaryResources.GetInt(21)
                GR.ShowGrid = True
                GR.ShowLegend = True
                GR.ShowTicks = True
                GR.ShowPoints = True
                GR.Enabled = True
                ' AutoScale and ShowAxisNames come from the same resource comparison, so they are
                ' always set to the same truth value.
                GR.AutoScale = BinaryResources.GetInt(1) <> 0
                GR.ShowAxisNames = BinaryResources.GetInt(1) <> 0
                ' The fitted steps go into GR: the X step into MinValue and the Y step into
                ' Offset. Each is also multiplied by GetDouble(17) and stored in MaxValue and
                ' Spacing respectively.
                GR.MinValue = Default_Unit_Division_FS
                GR.Offset = Default_Unit_Division_FP
                GR.MaxValue = Default_Unit_Division_FS * BinaryResources.GetDouble(17)
                GR.Spacing = Default_Unit_Division_FP * BinaryResources.GetDouble(17)
            End If
        End Sub
        ''' <summary>
        ''' Provides the Triaxial Test Stress Unit
        ''' </summary>
        ''' <returns>Returns stress unit can be one of: kPa, tsf, psi or atm</returns>
        Public Shared Function StressUnit(ByRef StressUnitMode As Integer) As String
            ' Starts with "(kPa)", so a StressUnitMode outside 0 to 3 still returns that suffix;
            ' the Select overrides it only for the four known modes. The result is appended with
            ' no space, so mode 2 turns "Deviatoric Stress, q" into "Deviatoric Stress, q(psi)".
            StressUnit = "(kPa)"
            Select Case StressUnitMode
                Case 0
                    StressUnit = "(kPa)"
                Case 1
                    StressUnit = "(tsf)"
                Case 2
                    StressUnit = "(psi)"
                Case 3
                    StressUnit = "(atm)"
            End Select
        End Function
        ''' <summary>
        ''' Writes a starting grid step for the parameter code into DefaultUnitDivision. Codes 0, 10
        ''' and 11 get fixed values, and stress codes 1 to 9 pick one of four values by
        ''' StressUnitMode, with modes 1 and 3 both using GetDouble(9). A code outside 0 to 11, or a
        ''' stress code with a mode outside 0 to 3, assigns nothing, so the caller's ByRef variable
        ''' keeps its previous value.
        ''' </summary>
        Public Shared Sub GetDefaultUnitDivisions(ByVal TestParameter As Integer, ByRef DefaultUnitDivision As Double, ByRef StressUnitMode As Integer)
            Select Case TestParameter
                Case 0
                    DefaultUnitDivision = BinaryResources.GetDouble(9)
                ' Stress codes 1 to 9 repeat an identical unit table, so changing the step for one
                ' unit means editing all nine blocks alike.
                Case 1
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 2
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 3
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 4
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 5
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 6
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 7
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 8
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                Case 9
                    Select Case StressUnitMode
                        Case 0
                            DefaultUnitDivision = BinaryResources.GetDouble(85)
                        Case 1
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                        Case 2
                            DefaultUnitDivision = BinaryResources.GetDouble(87)
                        Case 3
                            DefaultUnitDivision = BinaryResources.GetDouble(9)
                    End Select
                ' Obliquity uses the same value as code 0 for every stress unit.
                Case 10
                    DefaultUnitDivision = BinaryResources.GetDouble(9)
                ' Elapsed time has its own value, also independent of StressUnitMode.
                Case 11
                    DefaultUnitDivision = BinaryResources.GetDouble(97)
            End Select
        End Sub
        ''' <summary>
        ''' Calculates Statistics of a test parameter at failure for the Triaxial Tests included in statistics.
        ''' </summary>
        Public Sub Calculate_StatisticsForTriaxialTests(ByRef TRIAXIAL_STAGES As List(Of TriaxialTest), ByRef DataArray() As Double, ByRef yplotData() As Double, ByRef XdisA() As Double, ByRef ydisA() As Double,
                                             ByRef StressUnitMode As Integer, ByRef TriaxialParameter As Integer)
            ' Gathers the failure value of each stage marked Include_InStats into DataArray in
            ' list order. If enough values were found, it then builds distribution limits and
            ' percentages through StatisticsHelper. DataArray, XdisA, ydisA and yplotData are all
            ' ByRef and carry the results back to the caller.
            Dim DATACOUNT As Integer
            Dim i2 As Integer
            Dim stx_count As Integer
            ' Index of the last stage, used as the inclusive bound of the collection loop.
            stx_count = TRIAXIAL_STAGES.Count - 1
            Dim parameter_value As Double
            ' FRE and LAMDA are fixed resource integers passed straight to
            ' SetStandardPercentageLimits; nothing here changes them.
            Dim FRE As Integer = BinaryResources.GetInt(3)
            Dim LAMDA As Integer = BinaryResources.GetInt(21)
            Dim UNIT_DIVISION As Double

            ' DATACOUNT holds the last filled index, so -1 means empty; each accepted stage first
            ' increments it and then stores at that index.
            DATACOUNT = -1

            For i2 = BinaryResources.GetInt(1) To stx_count
                ' Only stages flagged for statistics contribute, and this flag is separate from
                ' the Include_InGraphs flag used for axis ranges.
                If TRIAXIAL_STAGES(i2).Include_InStats Then
                    ' Codes match those in SetDefault_TestGraphSettings. Codes 0 to 9 read stored
                    ' at-failure properties, while 10 and 11 read the reading at the stage's
                    ' FailureIndex.
                    Select Case TriaxialParameter
                        Case 0 'e1
                            parameter_value = TRIAXIAL_STAGES(i2).AxialStrain
                        Case 1 's1ef
                            parameter_value = TRIAXIAL_STAGES(i2).EffectiveStress1AtFailure
                        Case 2 's1tf
                            parameter_value = TRIAXIAL_STAGES(i2).MajorTotalStressAtFailure
                        Case 3 's3ef
                            parameter_value = TRIAXIAL_STAGES(i2).EffectiveStress3AtFailure
                        Case 4 's3tf
                            parameter_value = TRIAXIAL_STAGES(i2).MinorTotalStressAtFailure
                        Case 5 'uBPf
                            parameter_value = TRIAXIAL_STAGES(i2).PoreAtFailure
                        Case 6 'uef
                            parameter_value = TRIAXIAL_STAGES(i2).ExcessPoreAtFailure
                        Case 7 'pef
                            ' Effective p at failure is taken directly from Constants, and the
                            ' total value in case 8 is that same value plus PoreAtFailure.
                            parameter_value = TRIAXIAL_STAGES(i2).Constants
                        Case 8 'ptf
                            parameter_value = TRIAXIAL_STAGES(i2).Constants + TRIAXIAL_STAGES(i2).PoreAtFailure
                        Case 9 'qf
                            parameter_value = TRIAXIAL_STAGES(i2).DeviatorStress
                        Case 10 'OBLIQUITY
                            ' FailureIndex is converted with CInt, which rounds to the nearest
                            ' integer with ties to even, and the result must fall inside Readings
                            ' or the lookup fails with an out-of-range exception.
                            parameter_value = TRIAXIAL_STAGES(i2).Readings(CInt(TRIAXIAL_STAGES(i2).FailureIndex)).OBLIQUITY
                        Case 11 'TEST TIME
                            parameter_value = TRIAXIAL_STAGES(i2).Readings(CInt(TRIAXIAL_STAGES(i2).FailureIndex)).TestTimeMin
                    End Select

                    ' ReDim Preserve grows the array by one element and keeps the earlier values,
                    ' so after the loop DataArray holds exactly DATACOUNT + 1 values. If no stage
                    ' qualifies, the array passed in is left untouched.
                    DATACOUNT = DATACOUNT + 1
                    ReDim Preserve DataArray(DATACOUNT)
                    DataArray(DATACOUNT) = parameter_value
                End If
            Next i2

            ' Statistics run only when the last filled index reaches the resource threshold
            ' GetInt(1); otherwise XdisA, ydisA and yplotData keep their incoming contents.
            If DATACOUNT >= BinaryResources.GetInt(1) Then

                ' The class width comes from GetUnitDivision_TestParameter rather than
                ' GetDefaultUnitDivisions, so statistics widths and graph steps are taken from
                ' separate tables.
                UNIT_DIVISION = GetUnitDivision_TestParameter(TriaxialParameter, StressUnitMode)

                ' SetStandardPercentageLimits is called before GetRangePercentages, and both calls
                ' are given the same DataArray, XdisA and ydisA, so this order must be kept.
                StatisticsHelper.SetStandardPercentageLimits(DataArray, UNIT_DIVISION, FRE, LAMDA, XdisA, ydisA)
                StatisticsHelper.GetRangePercentages(DataArray, XdisA, ydisA, yplotData)

            End If


        End Sub
        ''' <summary>
        ''' Returns the statistics class width for a parameter code, using the same code layout as
        ''' GetDefaultUnitDivisions but different resource values. Code 0 uses GetDouble(1), stress
        ''' codes pick GetDouble(85), 17, 288 or 9 by StressUnitMode, obliquity uses GetDouble(9)
        ''' and elapsed time GetDouble(60). A code outside 0 to 11, or a stress code with a mode
        ''' outside 0 to 3, reaches no assignment, so the function returns the Double default of
        ''' zero.
        ''' </summary>
        Public Function GetUnitDivision_TestParameter(ByRef TriaxialParameter As Integer, ByRef StressUnitMode As Integer) As Double
            Select Case TriaxialParameter
                Case 0
                    GetUnitDivision_TestParameter = BinaryResources.GetDouble(1)
                ' All nine stress codes repeat this unit table, so an edit for one unit must be
                ' made in every block to keep them alike.
                Case 1
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 2
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 3
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 4
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 5
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 6
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 7
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 8
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                Case 9
                    Select Case StressUnitMode
                        Case 0
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(85)
                        Case 1
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(17)
                        Case 2
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(288)
                        Case 3
                            GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                    End Select
                ' Obliquity's width does not depend on the stress unit.
                Case 10
                    GetUnitDivision_TestParameter = BinaryResources.GetDouble(9)
                ' Elapsed time has its own width, also independent of StressUnitMode.
                Case 11
                    GetUnitDivision_TestParameter = BinaryResources.GetDouble(60)
            End Select
        End Function

    End Class
End Module
