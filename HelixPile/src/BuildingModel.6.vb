Partial Module BuildingModel
    Partial Public Class Building




        ''' <summary>
        ''' Appends the building to S, with sections ending in "^" and values inside a section split
        ''' by Delimiter. With GeneralOnly True it writes only the name, the flag, the general
        ''' parameters, the active flags and the base-slab flag. That matches the short-version
        ''' branch of String_ToBuilding, which rebuilds the rest.
        ''' </summary>
        Public Sub Building_ToString(ByRef S As String, ByRef GeneralOnly As Boolean, ByRef Delimiter As String, ByRef Version As Double)
            Dim i, j As Integer
            Dim k As Integer
            Dim ni, nj, nk As Integer

            Dim X As String = Name

            ' An empty name, or Nothing since it compares equal to "", is written as "The
            ' Building", so the name token is never empty.
            If X = "" Then
                X = "The Building"
            End If

            S = S & X & "^"

            ' Written as Boolean text and read back as ShortVersion.
            S = S & GeneralOnly & "^"

            BldgGeneralParamTostring(S, Delimiter, Version)

            Try
                ' Writes the upper bound, then every flag from index 0; bounds 0..3 give "3^"
                ' followed by four flags. If IsActive is Nothing, GetUpperBound throws and the
                ' empty Catch leaves out the whole block, the count included.
                ni = IsActive.GetUpperBound(0)

                S = S & ni & "^"

                If ni >= 0 Then
                    For i = 0 To ni
                        S = S & IsActive(i) & "^"
                    Next
                End If
            Catch ex As Exception
            End Try
            ' UseBaseSlab is added only for format 21.2 and later.
            If Version >= 21.2 Then
                S = S & UseBaseSlab & "^"
            End If

            If GeneralOnly = False Then
                Try
                    ' The header holds upper bounds, not counts. If Foot is Nothing, the exception
                    ' is swallowed and no footing block is written. If a dimension is empty (bound
                    ' -1), the header is still written and the Throw skips the loop.
                    ni = Foot.GetUpperBound(0)
                    nj = Foot.GetUpperBound(1)
                    If ni >= 0 And nj >= 0 Then
                        S = S & ni & Delimiter & nj & "^"
                    Else
                        S = S & ni & Delimiter & nj & "^"
                        Throw New Exception
                    End If

                    ' Footings are written with dimension 0 outer and dimension 1 inner, starting
                    ' at index 0. A failure part-way leaves the footings already appended in S.
                    For i = 0 To ni
                        For j = 0 To nj
                            Foot(i, j).FootingToString(S, Delimiter, Version)
                        Next
                    Next
                Catch ex As Exception
                End Try
                Try
                    ni = Floors.GetUpperBound(0)
                    nj = Floors.GetUpperBound(1)
                    nk = Floors.GetUpperBound(2)
                    If ni >= 0 And nj >= 0 And nk >= 0 Then
                        S = S & ni & Delimiter & nj & Delimiter & nk & "^"
                    Else
                        S = S & ni & Delimiter & nj & Delimiter & nk & "^"
                        Throw New Exception
                    End If
                    ' Y index outermost, then dimension 0, then dimension 1, the same order
                    ' String_ToBuilding reads them.
                    For k = 0 To nk
                        For i = 0 To ni
                            For j = 0 To nj
                                Floors(i, j, k).ToString(S, Delimiter)
                            Next
                        Next
                    Next
                Catch ex As Exception
                    ' The message appears only when all three bounds are non-negative.
                    If Not (ni < 0 Or nj < 0 Or nk < 0) AndAlso (ni >= 0 And nj >= 0 And nk >= 0) Then
                        MsgBox(ex.ToString, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "Error")
                    End If
                End Try

                Try
                    ni = Columns.GetUpperBound(0)
                    nj = Columns.GetUpperBound(1)
                    nk = Columns.GetUpperBound(2)
                    If ni >= 0 And nj >= 0 And nk >= 0 Then
                        S = S & ni & Delimiter & nj & Delimiter & nk & "^"
                    Else
                        S = S & ni & Delimiter & nj & Delimiter & nk & "^"
                        Throw New Exception
                    End If
                    ' Same header and order as Floors; columns also receive Version.
                    For k = 0 To nk
                        For i = 0 To ni
                            For j = 0 To nj
                                Columns(i, j, k).ToString(S, Delimiter, Version)
                            Next
                        Next
                    Next
                Catch ex As Exception

                    If ni >= 0 And nj >= 0 And nk >= 0 Then
                        MsgBox(ex.ToString, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "Error")
                    End If

                End Try

                Try


                    Try
                        ' A missing Walls array counts as bound -1. "-1^" is still written, and
                        ' the Throw skips the loop.
                        ni = Walls.GetUpperBound(0)
                    Catch ex As Exception
                        ni = -1
                    End Try

                    S = S & ni & "^"

                    If ni < 0 Then


                        Throw New Exception("")
                    Else
                        For i = 0 To ni
                            Walls(i).ToString(S, Delimiter, Version)
                        Next
                    End If
                Catch ex As Exception

                    ' nj and nk still hold the bounds from the Columns block. When ni is -1
                    ' because the array is empty or missing, no message is shown.
                    If ni >= 0 And nj >= 0 And nk >= 0 Then
                        MsgBox(ex.ToString, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "Error at Wall " & i)
                    End If

                End Try

                Try
                    Try
                        ' Same pattern as the walls: a missing Beams array becomes -1 and is
                        ' written as "-1^".
                        ni = Beams.GetUpperBound(0)
                    Catch ex As Exception
                        ni = -1
                    End Try

                    S = S & ni & "^"

                    If ni < 0 Then


                        Throw New Exception("")
                    Else
                        For i = 0 To ni
                            Beams(i).ToString(S, Delimiter, Version)
                        Next
                    End If
                Catch ex As Exception
                    ' i is the beam being written when the exception occurred, so i <= ni holds
                    ' for failures inside the loop. When ni is -1, no message is shown.
                    If ni >= 0 And i <= ni Then
                        MsgBox(ex.ToString, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "Error at Beam " & i)
                    End If
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Writes the general parameters in the order String_ToGeneralBuildingParameters reads
        ''' them. The three wall templates and the beam, grade-beam and column sections follow, each
        ''' writing itself into S.
        ''' </summary>
        Public Sub BldgGeneralParamTostring(ByRef S As String, ByRef Delimiter As String, ByRef Version As Double)
            S = S & BeamDENS & Delimiter
            S = S & ColDENS & Delimiter

            S = S & DeadLoad & Delimiter
            S = S & BasementDeadLoad & Delimiter

            S = S & FloorT & Delimiter
            S = S & FloorTB & Delimiter
            S = S & FloorTBase & Delimiter
            S = S & FootingWidthX & Delimiter
            S = S & FootBy & Delimiter
            S = S & FootT & Delimiter
            S = S & GradeEL & Delimiter
            S = S & Height & Delimiter
            S = S & BasementHeight & Delimiter

            S = S & HasBasementWalls & Delimiter
            S = S & HasExteriorWalls & Delimiter
            S = S & HasInteriorWalls & Delimiter

            S = S & LiveLoad & Delimiter
            S = S & BasementLiveLoad & Delimiter
            S = S & nBasement & Delimiter
            S = S & nFloors & Delimiter
            S = S & nXcol & Delimiter
            S = S & nYcol & Delimiter

            S = S & ShowName & Delimiter

            S = S & X0 & Delimiter
            S = S & Y0 & Delimiter
            S = S & Xwidth & Delimiter
            S = S & Ywidth & Delimiter
            ' IncludeReliefLoad and THETA each close with "^", and THETA is written whatever the
            ' version.
            S = S & IncludeReliefLoad & "^"
            S = S & THETA & "^"

            BasementWall.ToString(S, Delimiter, Version)
            ExteriorWall.ToString(S, Delimiter, Version)
            InteriorWall.ToString(S, Delimiter, Version)

            Section_ToString(BeamSection, S, Delimiter)

            Section_ToString(GradeBeam, S, Delimiter)

            Section_ToString(ColumnSection, S, Delimiter)

            ' The optional blocks are written in this order, continuity flags before damage
            ' analysis, each only above its Version threshold.
            If Version >= 21.3 Then
                S = S & ExteriorWallBottom_Continuous & Delimiter
                S = S & ExteriorWallLeft_Continuous & Delimiter
                S = S & ExteriorWallRight_Continuous & Delimiter
                S = S & ExteriorWallTop_Continuous & "^"
            End If

            If Version >= 20.1 Then
                S = S & DamageAnalysisMode & Delimiter & DSindex & "^"

            End If

        End Sub

        ''' <summary>
        ''' Draws the plan in two passes: first either the footings or the base slab, chosen by
        ''' UseBaseSlab, then the walls on top.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef PenWidth As Integer, ByRef Displ As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef Scale As Double, ByRef LoadPatterns As ProjectInfoHelper.ProjectInfo2, ByRef boolPlastify As Boolean, ByRef StartX As Double, ByRef StartY As Double, ByRef CurrentLoadCase As CountryLookup.ProjectModel)
            Dim i, j As Integer
            Dim fx, fy As Double

            Dim ni As Integer, nj As Integer

            If Not UseBaseSlab Then
                ni = Foot.GetUpperBound(0)
                For i = 0 To ni
                    nj = Foot.GetUpperBound(1)
                    For j = 0 To nj
                        fx = Foot(i, j).CenterX
                        fy = Foot(i, j).CenterY
                        ' Bounds are inclusive, so a footing is drawn only when its centre lies
                        ' inside the display window. A centre at x = 12 with Xmax = 10 is skipped,
                        ' while x = 10 is drawn.
                        If (fx >= Displ.Xmin And fx <= Displ.Xmax) AndAlso (fy <= Displ.Ymax And fy >= Displ.Ymin) Then
                            Foot(i, j).DrawPlan(g, Color.LightGray, PenWidth, Displ, OriginX, OriginY, Scale, boolPlastify, boolPlastify, LoadPatterns, False, 0, CountryLookup.Project3D.DesignSections(0), 0, False, False, False, 0, False, LateralPileDrawing.DrawingSettings.UseMetricUnits)
                        End If
                    Next
                Next
            Else
                ' BaseArea is built on the first draw that finds it missing and reused on later
                ' draws.
                If BaseArea Is Nothing Then
                    GenerateBuildingMat(True, CurrentLoadCase)
                End If
                UniformSurchargeTools.UniformSurcharge_DrawPlan(g, BaseArea, PenWidth, Displ, OriginX, OriginY, StartX, StartY, 8, LoadPatterns)

            End If



            ' Only walls whose Load_K is 0 are drawn. A missing Walls array or a drawing error
            ' ends the wall pass without a message.
            Try
                Dim endingWall As Integer = Walls.GetUpperBound(0)
                For i = 0 To endingWall
                    If Walls(i).Load_K = 0 Then
                        Walls(i).DrawPlan(g, PenWidth, Displ, OriginX, OriginY, Scale, LoadPatterns, 8)

                    End If
                Next
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Hit-tests the footings at (x, y), scanning dimension 0 outer and dimension 1 inner, and
        ''' stops at the first footing whose DetectPlan reports a hit. The indices of that footing
        ''' are returned through ii and jj. With no hit, or on an exception such as a missing Foot
        ''' array, it returns False and leaves ii and jj unchanged.
        ''' </summary>
        Public Function DetectPlan_BuildingFootings(ByRef Scale As Integer, x As Double, y As Double, ByRef ii As Integer, ByRef jj As Integer, PenWidth As Integer, DetectColor As Integer) As Boolean
            Dim i, j As Integer
            Dim nj As Integer
            Dim found As Boolean = False

            Try
                Dim ni As Integer = Foot.GetUpperBound(0)
                nj = Foot.GetUpperBound(1)
                For i = 0 To ni
                    For j = 0 To nj
                        found = Foot(i, j).DetectPlan(x, y, Scale)
                        If found Then
                            ii = i
                            jj = j
                            Return found
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Return found
        End Function

    End Class


End Module
