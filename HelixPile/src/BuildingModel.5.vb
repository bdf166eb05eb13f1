Partial Module BuildingModel
    Partial Public Class Building

        ''' <summary>
        ''' Reads one building from data starting at pos and moves pos past each token it consumes,
        ''' so the caller can keep reading after it. Tokens ending in "##!##" advance pos by 5 and
        ''' tokens ending in separator advance it by 1, so separator is taken to be one character.
        ''' The layout runs: name, short-version flag, general parameters, active-floor flags, an
        ''' optional base-slab flag, then, for full data only, footings, floors, columns, walls and
        ''' beams.
        ''' </summary>
        Public Sub String_ToBuilding(ByRef data As String, ByRef pos As Integer, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef version As Double, ByRef separator As String)


            ' The name runs up to the first "##!##" after pos. If the marker is missing, IndexOf
            ' gives -1 and Substring throws; no Try covers this part, so the exception reaches the
            ' caller.
            Dim idx As Integer = data.IndexOf("##!##", pos)
            Dim token As String = data.Substring(pos, idx - pos)
            Name = token
            pos += token.Length + 5

            idx = data.IndexOf("##!##", pos)
            token = data.Substring(pos, idx - pos)
            ' CType accepts "True"/"False" or a number and throws on other text. The local copy
            ' drives the branch below, and the ShortVersion field keeps the same value on the
            ' object.
            Dim HasShortVersion As Boolean = CType(token, Boolean)
            ShortVersion = HasShortVersion
            pos += token.Length + 5

            ' Uses the same data and pos. When it returns, pos sits just after the general
            ' parameters and the wall templates and sections nested in them.
            String_ToGeneralBuildingParameters(data, pos, separator, version)

            'Active Floors
            Dim nFloors As Integer, nXcol As Integer, nYcol As Integer, i As Integer, j As Integer, k As Integer
            ' Second copy of the active flags, kept apart from IsActive so the short-version
            ' branch can write the values read here back into IsActive after Create_RectBuilding
            ' runs.
            Dim Active2() As Boolean

            ' Any parse error in this block is swallowed. pos is left at the token that failed and
            ' reading goes on from there, so later sections may start inside this block.
            Try
                idx = data.IndexOf("##!##", pos)
                token = data.Substring(pos, idx - pos)
                ' The count is the highest floor index. Both arrays are sized 0 to nFloors and
                ' only 1 to nFloors is filled, so Active2(0) stays False. For example
                ' "3##!##True##!##False##!##True##!##" gives IsActive(1..3) = True, False, True.
                nFloors = CType(token, Integer)
                pos += token.Length + 5

                If nFloors >= 1 Then
                    ' Preserve keeps earlier values of IsActive, so index 0 keeps whatever the
                    ' object held before this read.
                    ReDim Preserve IsActive(nFloors + 0)
                    ReDim Preserve Active2(nFloors + 0)
                    For i = 1 To nFloors 'If nFloors = 0, not performed
                        idx = data.IndexOf("##!##", pos)
                        token = data.Substring(pos, idx - pos)
                        IsActive(i) = CType(token, Boolean)
                        Active2(i) = CType(token, Boolean)
                        pos += token.Length + 5
                    Next i

                Else
                    'nFloors = 0
                    IsActive = Nothing
                End If


            Catch ex As Exception
                'do nothing
            End Try

            ' The base-slab flag is present only from format 3205 on and ends at vbCr. With older
            ' data the field is not read and keeps its current value.
            If version >= 3205 Then
                Me.UseBaseSlab = UnitConversions.GetTextToCharNew(data, pos, vbCr)
            End If

            ' Full data carries every footing, floor, column, wall and beam. Short data carries
            ' none of them, and the model is rebuilt from the general parameters in the Else
            ' branch.
            If HasShortVersion = False Then 'Redundancy
                'Footing

                Try 'Rebuild FOOT based on IsActive() characteristics


                    ' The footing header is "rows<separator>columns##!##". These values overwrite
                    ' the local nFloors that held the active-flag count.
                    idx = data.IndexOf(separator, pos)

                    token = data.Substring(pos, idx - pos)
                    nFloors = CType(token, Integer)
                    pos += token.Length + 1

                    idx = data.IndexOf("##!##", pos)

                    token = data.Substring(pos, idx - pos)
                    nXcol = CType(token, Integer)
                    pos += token.Length + 5

                    If nFloors >= 1 And nXcol >= 1 Then
                        ' The bounds are the counts themselves, so each dimension runs 0..n and
                        ' the loop fills only 1..n; row 0 and column 0 stay Nothing. A count below
                        ' 1 throws to jump to the Catch, skipping the loop.
                        Foot = New FootingModule.Footing(nFloors + 0, nXcol + 0) {}
                    Else
                        Throw New Exception
                    End If

                    For j = 1 To nFloors
                        For i = 1 To nXcol

                            Foot(j, i) = New FootingModule.Footing(0)
                            ' StringToFooting returns the new position, which is stored back into
                            ' pos. The footings are read with dimension 0 outer and dimension 1
                            ' inner, the same order Building_ToString writes them.
                            pos = Foot(j, i).StringToFooting(data, pos, version, separator)
                        Next

                    Next


                Catch ex As Exception
                    ' On failure nothing read so far is undone. pos stays where the failing read
                    ' left it, and the Floor section reads on from there.
                    If nFloors >= 1 Or nXcol >= 1 Or nYcol >= 1 Then
                        If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                            MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Reading Footing Objects")
                        End If
                    End If
                End Try

                'Floor
                Try 'Rebuild Floor based on IsActive() characteristics

                    ' The floor header holds three counts, "floors<separator>x<separator>y##!##".
                    idx = data.IndexOf(separator, pos)
                    token = data.Substring(pos, idx - pos)
                    nFloors = CType(token, Integer)
                    pos += token.Length + 1

                    idx = data.IndexOf(separator, pos)
                    token = data.Substring(pos, idx - pos)
                    nXcol = CType(token, Integer)
                    pos += token.Length + 1

                    idx = data.IndexOf("##!##", pos)
                    token = data.Substring(pos, idx - pos)
                    nYcol = CType(token, Integer)
                    pos += token.Length + 5

                    If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                        ' Same 0..n bounds as the footings, filled from index 1. The loop order is
                        ' Y outermost, then floor, then X, matching the order Building_ToString
                        ' writes Floors.
                        Floors = New Floor(nFloors + 0, nXcol + 0, nYcol + 0) {}
                    Else
                        'Should not happen...
                        Throw New Exception
                    End If

                    For k = 1 To nYcol
                        For j = 1 To nFloors
                            For i = 1 To nXcol
                                Floors(j, i, k) = New Floor
                                ' pos is handed to each element's reader in turn, so each floor is
                                ' read from where the previous one stopped.
                                Floors(j, i, k).String_ToBuildingFLoor(data, pos, separator)

                            Next

                        Next

                    Next


                Catch ex As Exception
                    ' A message is shown only when every count is at least 1. A header that failed
                    ' with a count of 0 is swallowed without a message.
                    If nFloors >= 1 Or nXcol >= 1 Or nYcol >= 1 Then
                        If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                            MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Reading Floor Objects")
                        End If
                    End If
                End Try

                'Columns

                Try
                    ' The column header uses the same three-count layout as the floors.
                    idx = data.IndexOf(separator, pos)
                    token = data.Substring(pos, idx - pos)
                    nFloors = CType(token, Integer)
                    pos += token.Length + 1

                    idx = data.IndexOf(separator, pos)
                    token = data.Substring(pos, idx - pos)
                    nXcol = CType(token, Integer)
                    pos += token.Length + 1

                    idx = data.IndexOf("##!##", pos)
                    token = data.Substring(pos, idx - pos)
                    nYcol = CType(token, Integer)
                    pos += token.Length + 5

                    If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                        ' Same bounds, index base and loop order as Floors; the column reader also
                        ' receives version.
                        Columns = New Column(nFloors + 0, nXcol + 0, nYcol + 0) {}
                    Else
                        Throw New Exception
                    End If

                    For k = 1 To nYcol
                        For j = 1 To nFloors
                            For i = 1 To nXcol
                                Columns(j, i, k) = New BuildingModel.Column
                                Columns(j, i, k).String_ToBuildingColumn(data, pos, separator, version)

                            Next

                        Next

                    Next

                Catch ex As Exception
                    ' The message is shown only when all three counts are at least 1. Otherwise
                    ' the failure passes without a message and reading continues at the current
                    ' pos.
                    If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                        MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Reading Column Objects")
                    End If
                End Try

                'Walls

                Try 'Read Walls
                    idx = data.IndexOf("##!##", pos)
                    token = data.Substring(pos, idx - pos)
                    ' Walls and beams are one-dimensional: a single count ending in "##!##", an
                    ' array 0..count, and elements 1..count read in order.
                    nFloors = CType(token, Integer)
                    pos += token.Length + 5

                    ' ReDim without Preserve replaces any walls the object already held.
                    ReDim Walls(nFloors + 0)
                    For i = 1 To nFloors
                        Walls(i) = New BuildingModel.Wall2
                        Walls(i).String_ToBuildingWall(data, pos, separator, version)
                    Next

                Catch ex As Exception
                    ' nXcol and nYcol here still hold the values from the column section. i is the
                    ' index of the wall being read when the exception occurred.
                    If nFloors >= 1 And nXcol >= 1 And nYcol >= 1 Then
                        MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Reading Wall Objects " & i)
                    End If
                End Try

                Try 'Read Beams part
                    idx = data.IndexOf("##!##", pos)
                    token = data.Substring(pos, idx - pos)
                    nFloors = CType(token, Integer)
                    pos += token.Length + 5

                    ' Same layout as the walls, and ReDim again replaces the previous beams.
                    ReDim Beams(nFloors + 0)
                    For i = 1 To nFloors


                        Beams(i) = New BuildingModel.Beam2
                        Beams(i).String_ToBuildingBeam(data, pos, separator, version)

                    Next

                Catch ex As Exception
                    ' Only the beam count is tested, unlike the wall message.
                    If nFloors >= 1 Then
                        MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Reading Beam Objects " & i)
                    End If
                End Try

            Else 'Short Version 3D

                ' The upper bound of IsActive sets the floor count. Create_RectBuilding receives
                ' the beam and wall flags read with the general parameters.
                nFloors = IsActive.GetUpperBound(0)
                Me.Create_RectBuilding(HasBeams, HasGradeBeams, HasExteriorWalls, HasInteriorWalls, nFloors, project)

                For i = 1 To nFloors
                    ' Puts back the flag read from data, then computes that floor's loads. A
                    ' failure on one floor shows a message and the loop moves on to the next
                    ' floor.
                    IsActive(i) = Active2(i)

                    Try
                        If i = 0 Then
                            Me.CALC_BuildingLoads(i, 0, project, CountryLookup.Project3D)
                        Else
                            Me.CALC_BuildingLoads(i, 1, project, CountryLookup.Project3D)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString(), , UnitConversions.AppTitle & " : Error Occured While Performing Building Calculations")
                    End Try
                Next

                ' Runs once, after the loads of all floors have been computed.
                Me.GenerateBuildingMat(0, CountryLookup.Project3D)

            End If
        End Sub
        ''' <summary>
        ''' Reads 28 values: the first 27 end in separator and IncludeReliefLoad ends in "##!##".
        ''' They come in the same field order BldgGeneralParamTostring writes. There is no Try here,
        ''' so the first bad value stops the read and the exception passes to the caller. Each step
        ''' finds the next terminator, cuts the token, converts it and moves pos past the token and
        ''' its terminator.
        ''' </summary>
        Public Sub String_ToGeneralBuildingParameters(ByRef data As String, ByRef pos As Integer, ByRef separator As String, ByRef version As Double)
            Dim idx As Integer = data.IndexOf(separator, pos)
            Dim token As String = data.Substring(pos, idx - pos)
            BeamDENS = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            ColDENS = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            DeadLoad = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            BasementDeadLoad = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FloorT = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FloorTB = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FloorTBase = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FootingWidthX = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FootBy = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            FootT = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            GradeEL = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            Height = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            BasementHeight = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            HasBasementWalls = CType(token, Boolean)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            HasExteriorWalls = CType(token, Boolean)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            HasInteriorWalls = CType(token, Boolean)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            LiveLoad = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            BasementLiveLoad = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            ' These counts are object fields. String_ToBuilding declares locals with the same
            ' names that shadow them, so its short branch takes its floor count from IsActive, not
            ' from here.
            nBasement = CType(token, Integer)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            nFloors = CType(token, Integer)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            nXcol = CType(token, Integer)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            nYcol = CType(token, Integer)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            ShowName = CType(token, Boolean)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            X0 = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            Y0 = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            Xwidth = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf(separator, pos)
            token = data.Substring(pos, idx - pos)
            Ywidth = CType(token, Double)
            pos += token.Length + 1

            idx = data.IndexOf("##!##", pos)
            token = data.Substring(pos, idx - pos)
            IncludeReliefLoad = CType(token, Boolean)
            pos += token.Length + 5

            ' THETA is present only from format 293 on; with older data it keeps its current
            ' value.
            If version >= 293 Then
                idx = data.IndexOf("##!##", pos)
                token = data.Substring(pos, idx - pos)
                THETA = CType(token, Double)
                pos += token.Length + 5
            End If
            'Basement Walls
            BasementWall.String_ToBuildingWall(data, pos, separator, version)
            'Walls
            ExteriorWall.String_ToBuildingWall(data, pos, separator, version)
            'Walls
            InteriorWall.String_ToBuildingWall(data, pos, separator, version)
            ' The three wall templates are read just before this line. The beam, grade-beam and
            ' column sections follow, all continuing from the same pos.
            String_ToBuildingSection(BeamSection, data, pos, separator)
            'GradeBeams
            String_ToBuildingSection(GradeBeam, data, pos, separator)
            String_ToBuildingSection(ColumnSection, data, pos, separator)

            ' Four continuity flags exist from format 3206 on, and the last one ends at vbCr. They
            ' come before the 3150 block because that is the order the writer appends them.
            If version >= 3206 Then
                Me.ExteriorWallBottom_Continuous = UnitConversions.GetTextToCharNew(data, pos, separator)
                Me.ExteriorWallLeft_Continuous = UnitConversions.GetTextToCharNew(data, pos, separator)
                Me.ExteriorWallRight_Continuous = UnitConversions.GetTextToCharNew(data, pos, separator)
                Me.ExteriorWallTop_Continuous = UnitConversions.GetTextToCharNew(data, pos, vbCr)
            End If

            ' The damage-analysis mode and DSindex exist from format 3150 on; DSindex ends at
            ' vbCr.
            If version >= 3150 Then
                Me.DamageAnalysisMode = UnitConversions.GetTextToCharNew(data, pos, separator)
                Me.DSindex = UnitConversions.GetTextToCharNew(data, pos, vbCr)
            End If

        End Sub

    End Class
End Module
