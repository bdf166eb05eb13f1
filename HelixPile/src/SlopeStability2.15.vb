''' <summary>
''' sub raccoglitore Slope_General_Settings
''' </summary>
Partial Module SlopeStability2

    ''' <summary>
    ''' Draws both automatic search ranges as dimension lines, the left range first and then the
    ''' right one, by passing the same arguments to the two side-specific routines.
    ''' </summary>
    Sub DrawSlopeAutoSearchXlimits(ByRef g As Graphics,
                             ByRef x0 As Integer, ByRef y0 As Integer,
                             ByRef DI As GraphDrawing2.GraphSettings,
                             ByRef CurStage As Integer,
                             ByRef SLOPE As SlopeSearchSettings,
                                   ByRef i As SummaryTableBuilder.DesignSection,
                                   ByRef PI As CountryLookup.ProjectModel)
        DrawSlopeAutoLeftSearchXlimits(g, x0, y0, DI, CurStage, SLOPE, i, PI)
        DrawSlopeAutoRightSearchXlimits(g, x0, y0, DI, CurStage, SLOPE, i, PI)
    End Sub
    Sub DrawSlopeAutoLeftSearchXlimits(ByRef g As Graphics,
                             ByRef x0 As Integer, ByRef y0 As Integer,
                             ByRef DI As GraphDrawing2.GraphSettings,
                             ByRef CurStage As Integer,
                             ByRef SLOPE As SlopeSearchSettings,
                               ByRef i As SummaryTableBuilder.DesignSection,
                               ByRef PI As CountryLookup.ProjectModel)
        ' Samples the ground surface height for the current stage at both ends of the left search
        ' range; the higher of the two sets the height of the dimension line, so the line sits at
        ' or above the surface at both ends; for example, heights 3.0 and 5.5 put the line at 5.5.
        Dim dw_alsx As Double = SurfaceCalculations.Y_SurfaceGeneral(CurStage, SLOPE.AUTO_XLmin, i, PI)
        Dim dw_alex As Double = SurfaceCalculations.Y_SurfaceGeneral(CurStage, SLOPE.AUTO_XLmax, i, PI)
        dw_alex = Math.Max(dw_alsx, dw_alex)
        dw_alsx = dw_alex
        ' World X maps to pixels rightward from x0, offset by the drawing's minimum X; for
        ' example, AUTO_XLmin 2, Xmin -10, XScale 5 and x0 40 give 40 + 12 * 5 = 100, and the
        ' Double result is rounded on assignment to Integer.
        Dim px1 As Integer = x0 + (SLOPE.AUTO_XLmin - DI.Xmin) * DI.XScale
        Dim px2 As Integer = x0 + (SLOPE.AUTO_XLmax - DI.Xmin) * DI.XScale
        ' Pixel rows grow downward, so the height is measured as its distance below DI.Ymax: a
        ' higher surface gives a smaller row, and py2 equal to py1 keeps the dimension horizontal.
        Dim py1 As Integer = y0 + (DI.Ymax - dw_alex) * DI.YScale
        Dim py2 As Integer = py1
        ' The right-side routine repeats this call with the same style, label and numeric
        ' arguments, so both ranges render alike; edit the two together.
        GraphDrawing2.DrawDimension(g, px1, py1, px2, py2, 21, 1, "A/a,L", Color.DarkGreen, UnitConversions.TitleFont)
    End Sub

    ''' <summary>
    ''' Mirrors the left-side routine step for step but reads AUTO_XRmin and AUTO_XRmax, placing the
    ''' line at the higher of the two surface heights at those ends.
    ''' </summary>
    Sub DrawSlopeAutoRightSearchXlimits(ByRef g As Graphics,
                             ByRef x0 As Integer, ByRef y0 As Integer,
                             ByRef DI As GraphDrawing2.GraphSettings,
                             ByRef CurStage As Integer,
                             ByRef SLOPE As SlopeSearchSettings,
                                        ByRef i As SummaryTableBuilder.DesignSection,
                                        ByRef PI As CountryLookup.ProjectModel)
        Dim dw_alsx As Double = SurfaceCalculations.Y_SurfaceGeneral(CurStage, SLOPE.AUTO_XRmin, i, PI)
        Dim dw_alex As Double = SurfaceCalculations.Y_SurfaceGeneral(CurStage, SLOPE.AUTO_XRmax, i, PI)
        dw_alex = Math.Max(dw_alsx, dw_alex)
        dw_alsx = dw_alex
        Dim px1 As Integer = x0 + (SLOPE.AUTO_XRmin - DI.Xmin) * DI.XScale
        Dim px2 As Integer = x0 + (SLOPE.AUTO_XRmax - DI.Xmin) * DI.XScale
        Dim py1 As Integer = y0 + (DI.Ymax - dw_alex) * DI.YScale
        Dim py2 As Integer = py1
        GraphDrawing2.DrawDimension(g, px1, py1, px2, py2, 21, 1, "A/a,L", Color.DarkGreen, UnitConversions.TitleFont)
    End Sub

    ''' <summary>
    ''' Builds a multi-line text of the analysis assumptions and draws it once, in black, at (x0,
    ''' y0). Two buffers are kept: s takes the case line and the tension crack line, while s1
    ''' gathers the surface, soil code, area and driving side lines and is appended to s only at the
    ''' end, so a tension crack line appears before the surface description.
    ''' </summary>
    Sub DrawSlopeGeneralAssumptionsBase(ByRef g As Graphics, ByRef SS As SlipPoint, ByRef SLOPE As SlopeSearchSettings, ByVal DI As GraphDrawing2.GraphSettings, ByRef FNTXT As Font, ByRef x0 As Integer, ByRef y0 As Integer, ByRef PI As SummaryTableBuilder.DesignSection, ByRef CurStage As Integer)

        Dim s1 As String = "", s2 As String = ""
        Dim s As String = Nothing
        ' A Type other than the three listed leaves s1 empty, so the text then starts with a blank
        ' line.
        Select Case SLOPE.Type
            Case SlopeEnum.Active
                s1 = "Case: Active"
            Case SlopeEnum.Passive
                s1 = "Case: Passive"
            Case SlopeEnum.Countercheck
                s1 = "Case: Countercheck"
        End Select
        s = s & s1 & vbCrLf
        s1 = ""
        ' Only the first true choice describes the surface: a user surface, then block analysis,
        ' then the grid search; coordinates are rounded to two decimals and followed by the unit
        ' text in PI.ProjectInfo.pan.
        If SLOPE.UseUserSurface Then
            s1 = "User defined sliding surface"
        ElseIf SLOPE.UseBlockAnalysis Then
            s1 = "Block analysis between the line "
            s2 = "P1[" & Math.Round(SLOPE.BlockPointStart.X, 2) & PI.ProjectInfo.pan & ", " &
                Math.Round(SLOPE.BlockPointStart.Y, 2) & PI.ProjectInfo.pan & "] P2[" & Math.Round(SLOPE.BlockPointEnd.X, 2) & PI.ProjectInfo.pan & ", " &
                Math.Round(SLOPE.BlockPointEnd.Y, 2) & PI.ProjectInfo.pan & "]"
            s1 += s2
            s2 = ""
        Else
            ' In a grid search the centre comes from SS; a constant radius is added on the same
            ' line, otherwise the two-point and exact radius descriptions can both be added, each
            ' on its own line.
            s1 = "Grid center located at X = " & Math.Round(SS.X, 2) & PI.ProjectInfo.pan & ", Y = " & Math.Round(SS.Y, 2) & PI.ProjectInfo.pan
            If SLOPE.UseSingleRadius Then
                s1 = s1 & ", Constant radius R = " & Math.Round(SLOPE.rSingle, 2) & PI.ProjectInfo.pan
            Else
                If SLOPE.UseRadiiPoints Then
                    s2 = "Variable radius using 2 points P1[" & Math.Round(SLOPE.RPstart.X, 2) & PI.ProjectInfo.pan & ", " &
                        Math.Round(SLOPE.RPstart.Y, 2) & PI.ProjectInfo.pan & "] - P2[" & Math.Round(SLOPE.RPfinish.X, 2) & PI.ProjectInfo.pan & ", " &
                        Math.Round(SLOPE.RPfinish.Y, 2) & PI.ProjectInfo.pan &
                        "]"
                    s1 = s1 & vbCrLf & s2
                    s2 = ""
                End If
                If SLOPE.UseExactRadius Then
                    s2 = "Variable radius : R0 = " & Math.Round(SLOPE.R_Start, 2) & PI.ProjectInfo.pan & ", Rn = " & Math.Round(SLOPE.FinishRadius, 2) & PI.ProjectInfo.pan
                    s1 = s1 & vbCrLf & s2
                    s2 = ""
                End If
            End If
        End If
        s1 += vbCrLf
        ' The soil code line follows a priority: the slope's own custom code, then the
        ' multiple-codes flag of stage 1, then the soil code of the current stage; when none
        ' holds, no code line is written.
        If SLOPE.UseCustomSoilCode Then
            s2 = "Soil Code: " & SoilCodeDefaults.Columns(SLOPE.SoilCode_Index).Name & ", " & SoilCodeDefaults.Columns(SLOPE.SoilCode_Index).Cases(SLOPE.SoilCode_Case).Name
            ' The nail factor is written only when the project has soil nails; a fixed nail layout
            ' appends the test factor F_QskinNailsTests after the code name.
            If PI.SoilNails.Count <> 0 Then
                If SLOPE.IsNailLayoutFixed Then
                    s2 = s2 & " Fsn: " & SoilCodeDefaults.Columns(SLOPE.SoilCode_Index).Cases(SLOPE.SoilCode_Case).F_QskinNailsTests
                Else
                    s2 = "Psn: " & SoilCodeDefaults.Columns(SLOPE.SoilCode_Index).Cases(SLOPE.SoilCode_Case).F_QskinNails
                End If
            End If
            s1 = s1 & s2 & vbCrLf
        ElseIf PI.Walls(1).Stages(1).UseMultipleCodes Then
            If SLOPE.IsNailLayoutFixed Then
                s2 += "Using model method: "
            Else
                s2 = "Using model method: "
            End If
            s1 = s1 & s2 & vbCrLf
        ElseIf PI.Walls(1).Stages(CurStage).SoilCode_Use Then
            If SLOPE.IsNailLayoutFixed Then
                s2 = "Soil Code: " & SoilCodeDefaults.Columns(PI.Walls(1).Stages(CurStage).SoilCode_Index).Cases(PI.Walls(1).Stages(CurStage).SoilCode_Case).F_QskinNailsTests
            Else
                s2 = "Soil Code: " & SoilCodeDefaults.Columns(PI.Walls(1).Stages(CurStage).SoilCode_Index).Cases(PI.Walls(1).Stages(CurStage).SoilCode_Case).F_QskinNails
            End If
            s1 = s1 & s2 & vbCrLf
        End If
        ' Tension cracks are described only for searched surfaces, not for a user surface; the
        ' text is Auto or a rounded depth, with " + Water" appended when the crack is filled.
        s2 = ""
        If SLOPE.UseUserSurface = False Then
            s2 = ""
            If SLOPE.UseTensionCrack Then
                If SLOPE.Crack_Auto Then
                    s2 = "Auto"
                Else
                    s2 = "Depth = " & Math.Round(SLOPE.Crack_Depth, 2) & PI.ProjectInfo.pan
                End If
                If SLOPE.Crack_FillWithWater Then
                    s2 += " + Water"
                End If
                s = s & "Tension Cracks : " & s2 & vbCrLf
            End If
        End If
        ' Active and passive lines are likewise written only for searched surfaces, each with its
        ' sweep value when the matching sweep flag is set.
        If SLOPE.UseUserSurface = False Then
            If SLOPE.IncludeAct Then
                s2 = ""
                If SLOPE.Sweep_ActUse Then
                    s2 = "Sweep " & SLOPE.Sweep_Act & "]"
                End If
                s1 = s1 & "Active: " & SLOPE.A_act & " " & s2 & vbCrLf
            End If
            If SLOPE.IncludePas Then
                s2 = ""
                If SLOPE.Sweep_PasUse Then
                    s2 = "Sweep " & SLOPE.Sweep_Pas & "]"
                End If
                s1 = s1 & "Passive: " & SLOPE.PassiveArea & " " & s2 & vbCrLf
            End If
        End If
        ' DrivingSideMode -1 means left, 1 right and 2 automatic; any other value adds nothing,
        ' and this last line has no trailing line break.
        Select Case SLOPE.DrivingSideMode
            Case -1
                s1 += "Driving Slide Left"
            Case 1
                s1 += "Driving Slide Right"
            Case 2
                s1 += "Auto Driving Slide Side"
        End Select
        s += s1
        g.DrawString(s, FNTXT, Brushes.Black, x0, y0)

    End Sub

    Public Sub GenerateSlidingSurfaceTable(ByRef SS As SlopeAnalysis, ByRef SLOPE As SlopeSearchSettings,
                                           ByRef DI As SlipPoint, ByRef x(,) As String)
    End Sub
    ''' <param name="C">Contains slope stages</param>
    Public Sub EraseIntermediateSlopeSurfaces(ByRef C As SummaryTableBuilder.DesignSection)

        ' Walks stages 1 to the stage count on wall 1, clearing the stored flag and dropping the
        ' surface list, so later reads find no stored surfaces for any stage.
        Dim nst As Integer = C.GetNumberOfStages
        For i = 1 To nst
            C.Walls(1).Stages(i).SlopeSurfacesStored = False
            C.Walls(1).Stages(i).SlopeSurfaces = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Picks the soil code case for slope checks, starting from a default built by Set_SoilCodeCase
    ''' and overriding it by priority: multiple codes on stage 1 use the first case of column i,
    ''' then the slope's custom code, then the current stage's code. Each override sets the ByRef
    ''' UseSelectedCodeCase to False; when none applies, the default is returned and the flag keeps
    ''' the caller's value.
    ''' </summary>
    Function ReturnSlopeCodeCase(ByRef CurStage As Integer, ByRef pfs As SoilCodeDefaults.SoilCodeSet, ByRef i As Integer, ByRef C As SummaryTableBuilder.DesignSection, ByRef SLOPE As SlopeSearchSettings,
                               ByRef UseSelectedCodeCase As Boolean) As SoilCodeDefaults.SoilCodeCase

        Dim CC As New SoilCodeDefaults.SoilCodeCase
        SoilCodeDefaults.Set_SoilCodeCase(CC, 9, True)

        If C.Walls(1).Stages(1).UseMultipleCodes Then
            CC = SoilCodeDefaults.ColumnList(i).Cases(1).Clone
            UseSelectedCodeCase = False
        ElseIf SLOPE.UseCustomSoilCode Then
            CC = SoilCodeDefaults.Columns(SLOPE.SoilCode_Index).Cases(SLOPE.SoilCode_Case).Clone
            UseSelectedCodeCase = False
        ElseIf C.Walls(1).Stages(CurStage).SoilCode_Use Then
            CC = SoilCodeDefaults.Columns(C.Walls(1).Stages(CurStage).SoilCode_Index).Cases(C.Walls(1).Stages(CurStage).SoilCode_Case)
            UseSelectedCodeCase = False
        End If

        Return CC
    End Function
    ''' <summary>
    ''' Writes the custom surfaces as pipe-terminated lines: a header, then for each stage a "Stage
    ''' i|" line, a count line and each surface's own text for format F and Version, then a footer;
    ''' StringToCustumSlopeSurfaces reads the same layout back.
    ''' </summary>
    Public Function CustomSlopeSurfacesToString(ByRef GeoS As SummaryTableBuilder.DesignSection, ByRef F As String,
                                      ByRef Version As Double) As String
        Dim str As String = "Custom slope surfaces|" & vbCrLf

        For i = 1 To GeoS.GetNumberOfStages
            str = str & "Stage " & i & "|" & vbCrLf
            ' The count is the list size minus one and entries 1 to n are written, so a list of 4
            ' writes n = 3 and items 1 to 3.
            Dim n As Integer = GeoS.Walls(1).Stages(i).SurfaceLineList.Count - 1
            str = str & n & "|" & vbCrLf
            ' A count below 1, such as -1 for an empty list, is still written but no items follow.
            If n < 1 Then Continue For
            For j = 1 To n
                Dim s As String = GeoS.Walls(1).Stages(i).SurfaceLineList(j).ToString(F, Version)
                str = str & s
            Next
        Next
        str = str & "End custom slope surfaces|" & vbCrLf
        Return str
    End Function
    ''' <summary>
    ''' Reads the block written by CustomSlopeSurfacesToString starting at index k and moves k past
    ''' everything it consumes; text from version 3.238 or earlier holds no such block, so parsing
    ''' stops with k unchanged.
    ''' </summary>
    Public Sub StringToCustumSlopeSurfaces(ByRef A As String,
                                           ByRef k As Integer,
                                             ByRef g As SummaryTableBuilder.DesignSection,
                                             ByRef DecimalSeparator As String,
                                           ByRef ver As Double)

        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim str As String
        Dim n As Integer = g.GetNumberOfStages
        g.Walls(1).Stages(i).SurfaceLineList.Clear()
        If ver <= 3.238 Then Exit Sub
        'Comment
        x = A.IndexOf("|", k) : str = A.Substring(k, x - k) : k += str.Length + 3

        ' Exactly as many stage blocks are read as the target section has stages, so its stage
        ' count must match the one that wrote the text.
        For i = 1 To n
            x = A.IndexOf("|", k) : str = A.Substring(k, x - k) : k += str.Length + 3
            ' After the stage header is skipped, the count is parsed with CInt; each surface is
            ' added and then filled by its own FromString, which advances k itself.
            x = A.IndexOf("|", k) : str = A.Substring(k, x - k) : j = CInt(str) : k += str.Length + 3
            If j >= 1 Then
                For l = 1 To j
                    g.Walls(1).Stages(i).SurfaceLineList.Add(New SurfaceLineModule.SurfaceLine)
                    g.Walls(1).Stages(i).SurfaceLineList(l).FromString(A, DecimalSeparator, k, ver)
                Next
            End If
        Next

        'End Comment
        x = A.IndexOf("|", k) : str = A.Substring(k, x - k) : k += str.Length + 3

    End Sub

    ' SlopeSearchSettings.Type as the assumptions sketch names it; no file numbers the cases, so they follow
    ' the order the sketch lists them.
    Public Enum SlopeEnum
        Active = 0
        Passive = 1
        Countercheck = 2
    End Enum
End Module
