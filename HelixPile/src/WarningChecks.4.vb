Imports DeepEx
Imports DeepEx.ShtFactory

Partial Module WarningChecks


    ''' <summary>
    ''' Checks mesh density per wall. With conventional analysis, the wall's Nd is tested against
    ''' two standard entries; with springs, wall length relative to ReferenceDepth is tested against
    ''' two others. Both flags can be set, in which case both groups run. Walls are indexed from 1
    ''' to GetNumberOfWalls, and each warning is wall-level, with stage -1 and the wall number as
    ''' the last index.
    ''' </summary>
    Public Sub Warnings_MeshDensity_Nodes(ByRef design As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer)

        Dim i As Integer
        Dim currPot As Double
        Dim k As Integer

        If design.UseConventional Then
            For i = 1 To design.GetNumberOfWalls
                currPot = design.Walls(i).MyWall.Nd
                k = 312
                If standardWarnings(k).CompareToValue(standardWarnings(k), currPot) Then
                    ' The label is DPVH2, the wall number and DPVH6 joined with &, and it is used
                    ' for both text arguments.
                    standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, i, -1, i, DPVH2 & i & DPVH6, currPot, DPVH2 & i & DPVH6)
                End If
                ' The same Nd is tested again against entry 295, so one wall can raise both
                ' warnings.
                currPot = design.Walls(i).MyWall.Nd
                k = 295
                If standardWarnings(k).CompareToValue(standardWarnings(k), currPot) Then
                    standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, i, -1, i, DPVH2 & i & DPVH6, currPot, DPVH2 & i & DPVH6)
                End If

            Next
        End If

        If design.UseSprings Then
            For i = 1 To design.GetNumberOfWalls
                ' Ratio of wall length to ReferenceDepth, rounded to one decimal: L 12 and
                ' ReferenceDepth 8 give 1.5. A zero ReferenceDepth yields Infinity or NaN from
                ' Double division instead of an exception.
                currPot = Math.Round(design.Walls(i).MyWall.L / design.ReferenceDepth, 1)
                k = 333
                If standardWarnings(k).CompareToValue(standardWarnings(k), currPot) Then
                    standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, i, -1, i, DPVH2 & i & DPVH6, currPot, DPVH2 & i & DPVH6)
                End If
                k = 331
                If standardWarnings(k).CompareToValue(standardWarnings(k), currPot) Then
                    standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, i, -1, i, DPVH2 & i & DPVH6, currPot, DPVH2 & i & DPVH6)
                End If

            Next
        End If

    End Sub

#Region "Geotechnical"
    ''' <summary>
    ''' For each stage where a wall's df flag is set, raises settlement-related warnings. One is
    ''' raised when Clough_Factors is off. Another is raised when the retained height is above its
    ''' 0.1 floor and the design check has not passed. Before the stage loop, a soil code set with
    ''' every factor at 9 is prepared for the soil queries. The stage loop sits in a Try with an
    ''' empty Catch, so an exception quietly ends all remaining stages.
    ''' </summary>
    Public Sub Warnings_Settlement(ByRef design As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer, ByRef boring As BoringHelpers.Boring, ByRef project As CountryLookup.ProjectModel)


        Dim i As Integer
        Dim k As Integer

        Try
            Dim tmp As Integer = design.Supports2.Count - 1
        Catch ex As Exception
        End Try
        ' A set holding one case, filled from the first default column case through Clone and then
        ' given the same value for each factor listed below.
        Dim codeSet As New SoilCodeDefaults.SoilCodeSet(1)
        codeSet.Cases(1) = SoilCodeDefaults.ColumnList(1).Cases(1).Clone
        Dim defaultFactor As Double = 9

        codeSet.Cases(1).F_ANCH_P = defaultFactor
        codeSet.Cases(1).F_ANCH_T = defaultFactor
        codeSet.Cases(1).F_C = defaultFactor
        codeSet.Cases(1).F_EQ = defaultFactor
        codeSet.Cases(1).F_Fr = defaultFactor
        codeSet.Cases(1).F_LP = defaultFactor
        codeSet.Cases(1).F_LV = defaultFactor
        codeSet.Cases(1).F_Su = defaultFactor
        codeSet.Cases(1).F_Wall = defaultFactor
        codeSet.Cases(1).F_gDSTAB = defaultFactor
        codeSet.Cases(1).F_gSTAB = defaultFactor
        codeSet.Cases(1).F_RES = defaultFactor

        Dim H_max As Double
        Dim H_min As Double
        Dim Hs As Double
        Dim k_2 As Integer
        Dim y As Double
        Dim mn As Integer

        Dim currPot As Object
        Dim currSoil As EarthPressure.SoilLayer2
        Try
            For i = 1 To design.GetNumberOfStages

                ' Retained height as in the cantilever check: highest minus lowest of left ground,
                ' right ground and wall top, floored at 0.1. Example: 0, -4 and 0 give 4.
                k_2 = design.Walls(1).Stages(i).LeftSurface.GetUpperBound(0)
                'Wall No 1
                H_max = Math.Max(design.Walls(1).Stages(i).LeftSurface(k_2).Y, design.Walls(1).Stages(i).RightSurface(1).Y)
                H_max = Math.Max(H_max, design.Walls(1).MyWall.Top)

                H_min = Math.Min(design.Walls(1).Stages(i).LeftSurface(k_2).Y, design.Walls(1).Stages(i).RightSurface(1).Y)
                H_min = Math.Min(H_min, design.Walls(1).MyWall.Top)

                Hs = H_max - H_min
                Hs = Math.Max(Hs, 0.1)

                ' df gates every settlement warning for this wall and stage. Without
                ' Clough_Factors, warning 321 is raised unconditionally with DPVH3 as its value.
                If design.Walls(1).Stages(i).df Then
                    If Not design.Walls(1).Stages(i).Clough_Factors Then
                        currPot = DPVH3
                        k = 321
                        standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, 1, i, i, Serv12, currPot, Serv37)
                    End If
                    If Hs > 0.1 Then
                        ' Sampling step is 1.5 times Hs divided by 20, that is 0.075 times Hs: Hs
                        ' 4 gives 0.3. The loop calls SoilAt_XYZ up to 26 times and stops at the
                        ' first result with a nonzero SoilType.
                        y = 1.5 * Hs / 20
                        For mn = 1 To 26
                            currSoil = UnitConversions.SoilAt_XYZ(i, design.Walls(1).MyWall.X, H_min - y * i, design.Walls(1).Stages(i), boring, design.Walls(1).MyWall, project.Sleeves, codeSet, True, design, design.UseCustomLineMode, True, True, project.Slabs, project, 0.1)
                            If currSoil.SoilType <> 0 Then
                                Exit For
                            End If
                        Next

                        ' Warning 292 is raised when IsDesignCheckPassed is False, with DPVH7 as
                        ' its value.
                        If Not design.IsDesignCheckPassed Then
                            k = 292
                            currPot = DPVH7
                            standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, 1, i, i, Serv33, currPot, Serv32)
                        End If
                    End If
                End If
                'Wall No 2
                If design.UseRightWall Then
                    ' The second wall repeats the same steps using its own surfaces, wall top and
                    ' stage data.
                    H_max = Math.Max(design.Walls(0).Stages(i).LeftSurface(k_2).Y, design.Walls(0).Stages(i).RightSurface(1).Y)
                    H_max = Math.Max(H_max, design.Walls(0).MyWall.Top)

                    H_min = Math.Min(design.Walls(0).Stages(i).LeftSurface(k_2).Y, design.Walls(0).Stages(i).RightSurface(1).Y)
                    H_min = Math.Min(H_min, design.Walls(0).MyWall.Top)

                    Hs = H_max - H_min
                    Hs = Math.Max(Hs, 0.1)

                    If design.Walls(0).Stages(i).df Then
                        If Not design.Walls(0).Stages(i).Clough_Factors Then
                            currPot = DPVH3
                            k = 321
                            standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, 1, i, i, Tmax_1, currPot, Tmax_1)
                        End If
                        If Hs > 0.1 Then
                            y = 1.5 * Hs / 20
                            For mn = 1 To 26
                                currSoil = UnitConversions.SoilAt_XYZ(i, design.Walls(0).MyWall.X, H_min - y * i, design.Walls(0).Stages(i), boring, design.Walls(0).MyWall, project.Sleeves, codeSet, True, design, design.UseCustomLineMode, True, True, project.Slabs, project, 0.1)
                                If currSoil.SoilType <> 0 Then
                                    Exit For
                                End If
                            Next
                            If Not design.IsDesignCheckPassed Then
                                k = 292
                                currPot = DPVH7
                                standardWarnings(k).AddFromStandardWarning(warnings, standardWarnings(k), warningCount, 1, i, i, TextDecoder.Decode("", 61156), currPot, Tmax_1)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Tiebacks"

    ''' <summary>
    ''' Runs the tieback checks for each tieback support. First it scans the stages of wall 1 and
    ''' sets the critical-soil flag at the first stage that uses a soil code or multiple codes. Then
    ''' each support with Type 0 and WallIndexEnd below 1 is checked by Warnings_TiebackSection,
    ''' with its tieback looked up by the support's Index and with stage -1.
    ''' </summary>
    Public Sub Warnings_TiebackSections(ByRef design As SummaryTableBuilder.DesignSection, ByRef tiebacks() As Calculations.Tieback, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer)

        Dim i As Integer
        Dim Incl_CriticalSoil_Layer As Boolean = False
        Try

            For i = 1 To design.GetNumberOfStages
                If design.Walls(1).Stages(i).SoilCode_Use Or design.Walls(1).Stages(i).UseMultipleCodes Then
                    Incl_CriticalSoil_Layer = True
                    Exit For
                End If
            Next
            ' Starts at 1, so Supports2(0) is never checked. Because of the empty Catch, an
            ' exception, such as a support Index outside tiebacks, silently ends the remaining
            ' supports.
            For i = 1 To design.Supports2.Count - 1
                If design.Supports2(i).Type = 0 Then
                    If design.Supports2(i).WallIndexEnd < 1 Then
                        Warnings_TiebackSection(tiebacks(design.Supports2(i).Index), warnings, standardWarnings, warningCount, design.Supports2(i).Index, design.Supports2(i).WallIndex, -1, Incl_CriticalSoil_Layer, design.Supports2(i).IsPermanent)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Checks one tieback. Dfix is always tested against entries 1086 and 405. Only when
    ''' includeCriticalSoilLayer is set are GeoSafetyFactor and AllSTR also tested: against entries
    ''' 297 and 344 for permanent anchors, or 364 and 458 for temporary ones. Each warning carries
    ''' empty texts and uses supportIndex as its last index.
    ''' </summary>
    Public Sub Warnings_TiebackSection(ByRef tieback As Calculations.Tieback, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer, ByRef supportIndex As Integer, ByRef wallIndex As Integer, ByRef stageIndex As Integer, ByRef includeCriticalSoilLayer As Boolean, ByRef isPermanent As Boolean)


        Dim j As Integer
        Dim Dfix As Double
        j = 1086
        Dfix = tieback.Dfix
        If standardWarnings(j).CompareToValue(standardWarnings(j), Dfix) Then
            standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", Dfix, "")
        End If
        j = 405
        Dfix = tieback.Dfix
        If standardWarnings(j).CompareToValue(standardWarnings(j), Dfix) Then
            standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", Dfix, "")
        End If
        If includeCriticalSoilLayer Then
            If isPermanent Then
                j = 297
                Dim FS As Double = tieback.GeoSafetyFactor
                If standardWarnings(j).CompareToValue(standardWarnings(j), FS) Then
                    standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", FS, "")
                End If
                j = 344
                FS = tieback.AllSTR
                If standardWarnings(j).CompareToValue(standardWarnings(j), FS) Then
                    standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", FS, "")
                End If
            Else
                j = 364
                Dim FS As Double = tieback.GeoSafetyFactor
                If standardWarnings(j).CompareToValue(standardWarnings(j), FS) Then
                    standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", FS, "")
                End If
                j = 458
                FS = tieback.AllSTR
                If standardWarnings(j).CompareToValue(standardWarnings(j), FS) Then
                    standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, wallIndex, stageIndex, supportIndex, "", FS, "")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Compares each support's free length with the minimum computed by
    ''' design.MinLengthTiebackSupports and raises a warning for each shorter one, storing that
    ''' minimum as the recommended value.
    ''' </summary>
    Public Sub Warnings_TiebackSupportsLfree(ByRef design As SummaryTableBuilder.DesignSection, ByRef warningCount As Integer, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boring As BoringHelpers.Boring, ByRef project As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim j As Integer
        Dim Lfree() As Double
        Dim S1 As String
        Dim S2 As Double
        Try
            ' Fills Lfree by reference. If this call throws, Lfree stays Nothing, GetUpperBound
            ' then throws inside the next Try, and no warning is raised.
            design.MinLengthTiebackSupports(soilLayers, boring, Lfree, design.UseCustomLineMode, project)
        Catch ex As Exception
        End Try

        Try


            ' Lfree shares indices with Supports2, starting at 1; minima of 0.1 or less are
            ' treated as no requirement.
            For i = 1 To Lfree.GetUpperBound(0)
                If Lfree(i) > 0.1 Then
                    If design.Supports2(i).Lfree < Lfree(i) Then
                        j = 410
                        ' Example: a computed minimum of 6.2 and a support Lfree of 5.456 give S2
                        ' 5.46 and ValueRec "6.2".
                        S2 = Math.Round(design.Supports2(i).Lfree, 2)
                        S1 = "Free Length of Retaining Wall Tieback Z = " & Math.Round(design.Supports2(i).Elevation, 2) & " m is lower than the minimum calculated value of the software." & project.GeneralInfo.pan
                        standardWarnings(j).AddFromStandardWarning(warnings, standardWarnings(j), warningCount, design.Supports2(i).WallIndex, -1, i, S1, S2, S1)
                        ' Sets ValueRec on the last item in warnings, which is the new warning
                        ' when AddFromStandardWarning appends it; with an empty list, index -1
                        ' throws and the Catch ends the loop.
                        warnings(warnings.Count - 1).ValueRec = CStr(Lfree(i))
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


#End Region

End Module
