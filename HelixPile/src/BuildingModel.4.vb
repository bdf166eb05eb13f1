Partial Module BuildingModel

    ''' <summary>
    ''' Unification of all parameters Spread Footing Design
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class Building

        'For GUI----------------------------------------------------------------------------
        '-----------------------------------------------------------------------------------
        'Coordinate of Left-Bottom point of base area

        'Width of frame in X & Y direction (Measured from left reference point to right)
        'Number of floor
        'Attributes of level(Useful in setting loads)
        'Number of piers in x and y directions != nFootX, nFootY
        'In each direction there is 1 row of piers more than nFootX or nFootY
        'nFootX/nColX are applied directly to generate strip footing
        'Dimensions of foundations (Squared foundation): Hx x Hy x T

        Public Sub DeleteStage(ByRef Stage As Integer, ByRef SI As SummaryTableBuilder.DesignSection, ByRef G As CountryLookup.ProjectModel)
            ' Removes stage Stage by shifting every later stage down one slot through CopyStage,
            ' then shrinking IsActive by one, erasing the stage from each footing and resizing
            ' floors, columns and beams to the new stage count. For example, with stages 0 to 3
            ' and Stage = 1, stage 2 is copied onto 1 and stage 3 onto 2, and IsActive is cut to 0
            ' to 2. When only one stage exists, nothing is removed, but the base-area arrays are
            ' still resized to match IsActive.
            Dim i, j, k, L As Integer
            ' This is an upper bound, so the stage count is nStages + 1.
            Dim nStages As Integer = IsActive.GetUpperBound(0)
            If Not nStages <= 0 Then
                ' The loop must run upward so each slot is read before it is overwritten. The data
                ' of Stage itself is replaced by Stage + 1, and when Stage is the last stage the
                ' loop body never runs.
                For i = Stage To nStages - 1
                    CopyStage(i + 1, i, SI, G)
                Next
                ' After the shift the last slot duplicates the one before it, so ReDim Preserve
                ' drops it and keeps the lower values.
                nStages -= 1
                ReDim Preserve IsActive(nStages)
                Try
                    ' Footings get Erase_Stage with the deleted index in addition to the shift
                    ' already applied to them through CopyStage. A failure here is reported in a
                    ' message box, unlike the other groups below, which fail silently.
                    For i = 0 To Foot.GetUpperBound(0)
                        For j = 0 To Foot.GetUpperBound(1)
                            Foot(i, j).Erase_Stage(Stage, SI)
                        Next
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 60654))
                End Try
                Try
                    ' Floors are indexed (grid i, grid j, level), so the third dimension is the
                    ' level.
                    For L = 0 To Floors.GetUpperBound(2)
                        For j = 0 To Floors.GetUpperBound(0)
                            For k = 0 To Floors.GetUpperBound(1)
                                Dim nXel As Integer
                                Try
                                    ' The node upper bound is passed to Redim_ForStages so
                                    ' per-node stage arrays keep their size.
                                    nXel = Floors(j, k, L).XCoords.GetUpperBound(0)
                                Catch ex As Exception
                                    ' When a floor has no XCoords array, the node bound falls back
                                    ' to a value read from BinaryResources.
                                    nXel = BinaryResources.GetInt(2)
                                End Try
                                Floors(j, k, L).Redim_ForStages(nStages, nXel)
                            Next
                        Next
                    Next
                Catch ex As Exception
                End Try
                ' Each group sits in its own Try, so an exception stops only the rest of that
                ' group, and the stage arrays of later items in that group keep their old length.
                Try
                    For L = 0 To Columns.GetUpperBound(2)
                        For j = 0 To Columns.GetUpperBound(0)
                            For k = 0 To Columns.GetUpperBound(1)
                                Columns(j, k, L).Redim_ForStages(nStages)
                            Next
                        Next
                    Next
                Catch ex As Exception
                End Try
                Try
                    For L = 0 To Beams.GetUpperBound(0)
                        Dim nbEl As Integer
                        Try
                            ' The first dimension of SupportsItems is the support count. A missing
                            ' array gives 0.
                            nbEl = Beams(L).SupportsItems.GetUpperBound(0)
                        Catch ex As Exception
                            nbEl = 0
                        End Try
                        Beams(L).Redim_ForStages(nStages, nbEl)
                    Next
                Catch ex As Exception
                End Try
            End If
            ' Runs even when no stage was removed, so BaseArea's per-stage arrays always end with
            ' the same upper bound as IsActive. ReDim Preserve keeps existing values and pads with
            ' defaults when they are shorter. An exception here, such as one from a missing
            ' BaseArea, is ignored.
            Try
                Dim DimX As Integer = IsActive.GetUpperBound(0)
                ReDim Preserve BaseArea.IsActive(DimX)
                ReDim Preserve BaseArea.LoadValues(DimX)
                ReDim Preserve BaseArea.Z(DimX)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copies the stage data of the building and of each of its parts (footings, base area, floors,
        ''' columns, beams, walls) from StageFrom to StageTo; both stages must already be dimensioned.
        ''' </summary>
        Public Sub CopyStage(ByVal StageFrom As Integer, ByVal StageTo As Integer, ByRef SI As SummaryTableBuilder.DesignSection, ByRef G As CountryLookup.ProjectModel)
            Dim i, j, k As Integer
            ' Unlike the parts below, the building's own IsActive is not guarded, so both indices
            ' must already exist.
            IsActive(StageTo) = IsActive(StageFrom)
            If Foot IsNot Nothing Then
                For i = 0 To Foot.GetUpperBound(0)
                    For j = 0 To Foot.GetUpperBound(1)
                        If Foot(i, j) IsNot Nothing Then Foot(i, j).CopyStage(StageFrom, StageTo, SI)
                    Next
                Next
            End If
            ' Only BaseArea.IsActive is length-checked. LoadValues and Z are expected to have the
            ' same length, which DeleteStage maintains by resizing all three together.
            If BaseArea IsNot Nothing AndAlso BaseArea.IsActive IsNot Nothing AndAlso BaseArea.IsActive.GetUpperBound(0) >= Math.Max(StageFrom, StageTo) Then
                BaseArea.IsActive(StageTo) = BaseArea.IsActive(StageFrom)
                BaseArea.LoadValues(StageTo) = BaseArea.LoadValues(StageFrom)
                BaseArea.Z(StageTo) = BaseArea.Z(StageFrom)
            End If
            ' Parts that are Nothing are skipped throughout, so sparse grids are allowed.
            If Floors IsNot Nothing Then
                For k = 0 To Floors.GetUpperBound(2)
                    For i = 0 To Floors.GetUpperBound(0)
                        For j = 0 To Floors.GetUpperBound(1)
                            If Floors(i, j, k) IsNot Nothing Then Floors(i, j, k).CopyStage(StageFrom, StageTo)
                        Next
                    Next
                Next
            End If
            If Columns IsNot Nothing Then
                For k = 0 To Columns.GetUpperBound(2)
                    For i = 0 To Columns.GetUpperBound(0)
                        For j = 0 To Columns.GetUpperBound(1)
                            If Columns(i, j, k) IsNot Nothing Then CopyStage_BuildingColumn(Columns(i, j, k), StageFrom, StageTo)
                        Next
                    Next
                Next
            End If
            If Beams IsNot Nothing Then
                For i = 0 To Beams.GetUpperBound(0)
                    If Beams(i) IsNot Nothing Then CopyStage_BuildingBeam(Beams(i), StageFrom, StageTo)
                Next
            End If
            If Walls IsNot Nothing Then
                For i = 0 To Walls.GetUpperBound(0)
                    If Walls(i) IsNot Nothing Then CopyStage_BuildingWall(Walls(i), StageFrom, StageTo)
                Next
            End If
        End Sub

        ''' <summary>
        ''' A wall carries only its active flag per stage.
        ''' </summary>
        Sub CopyStage_BuildingWall(ByRef Wall As Wall2, ByRef StageFrom As Integer, ByRef StageTo As Integer)
            Wall.IsActive(StageTo) = Wall.IsActive(StageFrom)
        End Sub

        ''' <summary>
        ''' Copies the per-stage support relations and end points of a column. The stage arguments
        ''' are ByRef but are never changed.
        ''' </summary>
        Sub CopyStage_BuildingColumn(ByRef Col As Column, ByRef StageFrom As Integer, ByRef StageTo As Integer)
            Col.IsActive(StageTo) = Col.IsActive(StageFrom)
            Col.IsSupportedOnCol(StageTo) = Col.IsSupportedOnCol(StageFrom)
            Col.IsSupportedOnFooting(StageTo) = Col.IsSupportedOnFooting(StageFrom)
            Col.IsSupportingCol(StageTo) = Col.IsSupportingCol(StageFrom)
            Col.BottomPoints(StageTo) = Col.BottomPoints(StageFrom)
            Col.TopPoints(StageTo) = Col.TopPoints(StageFrom)
        End Sub

        Sub CopyStage_BuildingBeam(ByRef BM As Beam2, ByRef StageFrom As Integer, ByRef StageTo As Integer)
            Dim j As Integer
            BM.IsActive(StageTo) = BM.IsActive(StageFrom)
            BM.IsSupportedOnCol(StageTo) = BM.IsSupportedOnCol(StageFrom)
            BM.StartRestraints(StageTo) = BM.StartRestraints(StageFrom)
            BM.EndRestraints(StageTo) = BM.EndRestraints(StageFrom)
            ' The support flags are two-dimensional (support, stage). The loop takes the support
            ' count from SupportFlagsI, so SupportFlagsJ, SupportFlagsK and SupportsItems must
            ' have at least as many rows.
            For j = 0 To BM.SupportFlagsI.GetUpperBound(0)
                BM.SupportFlagsI(j, StageTo) = BM.SupportFlagsI(j, StageFrom)
                BM.SupportFlagsJ(j, StageTo) = BM.SupportFlagsJ(j, StageFrom)
                BM.SupportFlagsK(j, StageTo) = BM.SupportFlagsK(j, StageFrom)
                BM.SupportsItems(j, StageTo) = BM.SupportsItems(j, StageFrom)
            Next
        End Sub

        ''' <summary>
        ''' Only scalar settings and the three wall-type objects are transferred. Footings, floors,
        ''' columns, beams, walls and stage flags of B are left untouched.
        ''' </summary>
        Sub Copy_BuildingGeneralParameters(ByRef B As Building)
            'Copy general parameters from current Building to B
            BasementWall.Copy(B.BasementWall)
            B.BeamDENS = BeamDENS
            B.BeamSection = BeamSection
            B.ColDENS = ColDENS
            B.ColumnSection = ColumnSection
            B.DeadLoad = DeadLoad
            B.BasementDeadLoad = BasementDeadLoad
            ExteriorWall.Copy(B.ExteriorWall)
            B.FloorT = FloorT
            B.FloorTB = FloorTB
            B.FloorTBase = FloorTBase
            B.FootingWidthX = FootingWidthX
            B.FootBy = FootBy
            B.FootT = FootT
            B.GradeBeam = GradeBeam
            B.GradeEL = GradeEL
            B.Height = Height
            B.HasBasementWalls = HasBasementWalls
            B.HasBeams = HasBeams
            B.HasExteriorWalls = HasExteriorWalls
            B.HasGradeBeams = HasGradeBeams
            B.HasInteriorWalls = HasInteriorWalls
            B.BasementHeight = BasementHeight
            B.IncludeReliefLoad = IncludeReliefLoad
            InteriorWall.Copy(B.InteriorWall)
            B.LiveLoad = LiveLoad
            B.BasementLiveLoad = BasementLiveLoad
            B.Name = Name
            B.nBasement = nBasement
            B.nFloors = nFloors
            B.nXcol = nXcol
            B.nYcol = nYcol
            B.ShortVersion = ShortVersion
            B.ShowName = ShowName
            B.THETA = THETA
            B.X0 = X0
            B.Xwidth = Xwidth
            B.Y0 = Y0
            B.Ywidth = Ywidth
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so each clone shares its arrays and referenced
        ''' objects with the original, and edits to a clone's footings or floors show in both. An
        ''' empty list gives an empty list.
        ''' </summary>
        Shared Function CloneList(ByRef BList As List(Of Building)) As List(Of Building)
            Dim BObjectList As New List(Of Building)
            Dim i As Integer
            For i = 0 To BList.Count - 1
                Dim clonedB As Building = CType(BList(i).MemberwiseClone(), Building)
                BObjectList.Add(clonedB)
            Next
            Return BObjectList
        End Function

        ''' <summary>
        ''' After footing (I, J) has been moved, this pulls the connected members to its new centre.
        ''' The columns on that grid position are moved on every level, then floor nodes and beam
        ''' ends that reference column (I, J), and then every wall is rebuilt from its floor edge.
        ''' Only X and Y change; elevations are kept.
        ''' </summary>
        Public Sub MoveBuilding_Footing(ByRef I As Integer, ByRef J As Integer)
            'NOTE: STAGE = 0 ---------------------------------------------------------
            Dim NewXi As Double = Foot(I, J).CenterX
            Dim NewYj As Double = Foot(I, J).CenterY
            Dim i1, j1, k As Integer

            'Modify Column Coordinate
            Try
                ' Columns share the footing grid indices, with the level as the third dimension.
                For k = 0 To Columns.GetUpperBound(2)
                    Columns(I, J, k).BottomX = NewXi
                    Columns(I, J, k).BottomY = NewYj
                    Columns(I, J, k).TopX = NewXi
                    Columns(I, J, k).TopY = NewYj
                Next
            Catch ex As Exception
            End Try
            'Modify Floor Node Coordinate
            Dim nf, mf As Integer
            Dim z1 As Integer
            Dim i2 As Integer
            Try
                nf = Floors.GetUpperBound(0)
                mf = Floors.GetUpperBound(1)
                For k = 0 To Floors.GetUpperBound(2)
                    For i1 = 0 To nf
                        For j1 = 0 To mf
                            For z1 = 0 To Floors(i1, j1, k).XCoords.GetUpperBound(0)
                                ' A floor node follows the footing only when it is tied to column
                                ' (I, J) through both index arrays.
                                If Floors(i1, j1, k).Sup_ColIndexI(z1) = I And Floors(i1, j1, k).Sup_ColIndexJ(z1) = J Then
                                    Floors(i1, j1, k).XCoords(z1) = NewXi
                                    Floors(i1, j1, k).YCoords(z1) = NewYj
                                End If
                            Next
                        Next
                    Next
                Next
            Catch ex As Exception
            End Try

            'Modify Beam Node Coordinate
            Try
                nf = Beams.GetUpperBound(0)
                For i1 = 0 To nf
                    ' Start and end are checked separately, so a beam tied to (I, J) at both ends
                    ' has both ends moved.
                    If Beams(i1).Sup_ColIndex1I = I And Beams(i1).Sup_ColIndex1J = J Then
                        Beams(i1).StartX = NewXi
                        Beams(i1).StartY = NewYj
                    End If
                    If Beams(i1).Sup_ColIndex2I = I And Beams(i1).Sup_ColIndex2J = J Then
                        Beams(i1).EndX = NewXi
                        Beams(i1).EndY = NewYj
                    End If
                Next
            Catch ex As Exception
            End Try


            Dim nYel As Integer
            Try
                ' Here nf only tests whether any wall exists. It is then reused for the floor
                ' bound.
                nf = Walls.GetUpperBound(0)
                If nf >= 0 Then
                    nf = Floors.GetUpperBound(0)
                    mf = Floors.GetUpperBound(1)
                    ' Every wall attached to any floor is recomputed, not only those near the
                    ' moved footing, so walls always lie on their floor edges.
                    For k = 0 To Floors.GetUpperBound(2)
                        For i1 = 0 To nf
                            For j1 = 0 To mf
                                nYel = Floors(i1, j1, k).XCoords.GetUpperBound(0)
                                For i2 = 0 To nYel

                                    'RELATED TO WALL------------------------------------------------------------------
                                    If Floors(i1, j1, k).HasWall(i2, 0) Then
                                        Dim WallIndex As Integer = Floors(i1, j1, k).WallIndex(i2)
                                        If i2 < nYel Then
                                            Walls(WallIndex).StartX = Floors(i1, j1, k).XCoords(i2)
                                            Walls(WallIndex).StartY = Floors(i1, j1, k).YCoords(i2)
                                            Walls(WallIndex).EndX = Floors(i1, j1, k).XCoords(i2 + 1)
                                            Walls(WallIndex).EndY = Floors(i1, j1, k).YCoords(i2 + 1)
                                        Else
                                            Walls(WallIndex).StartX = Floors(i1, j1, k).XCoords(i2)
                                            Walls(WallIndex).StartY = Floors(i1, j1, k).YCoords(i2)
                                            Walls(WallIndex).EndX = Floors(i1, j1, k).XCoords(0)
                                            Walls(WallIndex).EndY = Floors(i1, j1, k).YCoords(0)
                                        End If
                                    End If
                                    '-----------------------------------------------------------------------------------

                                Next i2
                            Next j1
                        Next i1
                    Next k
                End If
            Catch ex As Exception
            End Try


        End Sub

        Public Sub Move_BuildingWall(ByRef Wall As Wall2, ByRef dz As Double)
            ' A positive dz raises the wall and a negative one lowers it.
            Wall.BaseElevation += dz
        End Sub

        Public Sub Move_BuildingColumn(ByRef Col As Column, ByRef dZ As Double)
            ' Both ends shift by the same amount, so the column length stays the same.
            Col.BottomZ += dZ
            Col.TopZ += dZ
        End Sub

        Public Sub Move_BuildingFloor(ByRef Flr As Floor, ByRef dZ As Double)
            Flr.Elevation += dZ
        End Sub

        Public Sub Move_BuildingBeam(ByRef BM As Beam2, ByRef Zs As Double)
            ' Both beam ends shift equally, so the beam's slope in Z is kept.
            BM.EndZ += Zs
            BM.StartZ += Zs
        End Sub

        ''' <summary>
        ''' Converts every length, load and density of the building and its parts by the factors in
        ''' U. Scaling is multiplicative, so calling this twice converts twice. It must run exactly
        ''' once per change of units.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Dim i, j, k, e, i5, NJ As Integer
            ' General parameters go first, then each part group in its own Try, so a failure in
            ' one group leaves the others converted.
            ModifyUnits_BldgGeneralParameters(U, DoRound)
            Try
                NJ = Foot.GetUpperBound(0)
                e = Foot.GetUpperBound(1)
                ' Within a group, the first exception stops the loop, leaving the remaining items
                ' in their old units while earlier ones are already converted.
                For i = 0 To NJ
                    For j = 0 To e
                        Foot(i, j).UnitConvert_Footing(U, DoRound)
                    Next j
                Next i
            Catch ex As Exception
            End Try
            Try
                NJ = Columns.GetUpperBound(0)
                e = Columns.GetUpperBound(1)
                For k = 0 To Columns.GetUpperBound(2)
                    For j = 0 To NJ
                        For i = 0 To e
                            ' Here j runs over the first dimension and i over the second, matching
                            ' the (grid i, grid j, level) layout of Columns.
                            Columns(j, i, k).ModifyUnits(U, DoRound)
                        Next i
                    Next j
                Next k
            Catch ex As Exception
            End Try
            Try
                NJ = Beams.GetUpperBound(0)
                For i = 0 To NJ
                    Beams(i).ModifyUnits_BuildingBeam(U, DoRound)
                Next i
            Catch ex As Exception
            End Try
            Try
                NJ = Floors.GetUpperBound(0)
                e = Floors.GetUpperBound(1)
                For k = 0 To Floors.GetUpperBound(2)
                    For i = 0 To NJ
                        For j = 0 To e
                            Floors(i, j, k).ModifyUnits(U, DoRound)
                        Next j
                    Next i
                Next k
            Catch ex As Exception
            End Try
            Try
                Dim nW As Integer = Walls.GetUpperBound(0)
                For i5 = 0 To nW
                    Walls(i5).ModifyUnits(U, DoRound)
                Next i5
            Catch ex As Exception
            End Try
        End Sub



        Public Sub ModifyUnits_BldgGeneralParameters(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Densities scale by U.PoissonRatio divided by U.L raised to an exponent read from
            ' BinaryResources, not by a plain length factor.
            ColDENS *= U.PoissonRatio / U.L ^ BinaryResources.GetDouble(43)
            BeamDENS *= U.PoissonRatio / U.L ^ BinaryResources.GetDouble(43)
            ' DoRound reaches only the sections and walls. The scalar values below are multiplied
            ' without rounding.
            ModifyUnits_BuildingSection(GradeBeam, U, DoRound)
            ModifyUnits_BuildingSection(BeamSection, U, DoRound)
            ModifyUnits_BuildingSection(ColumnSection, U, DoRound)
            'Floor unit change
            DeadLoad *= U.SectionModulus
            BasementDeadLoad *= U.SectionModulus
            ' Every thickness, width, elevation, height and origin coordinate scales by U.L. For
            ' example, Height 10 with U.L = 0.3048 becomes 3.048.
            FloorT *= U.L
            FloorTB *= U.L
            FloorTBase *= U.L
            FootingWidthX *= U.L
            FootBy *= U.L
            FootT *= U.L
            GradeEL *= U.L
            Height *= U.L
            BasementHeight *= U.L
            LiveLoad *= U.SectionModulus
            BasementLiveLoad *= U.SectionModulus
            X0 *= U.L
            Y0 *= U.L
            Xwidth *= U.L
            Ywidth *= U.L
            ' Wall-type objects convert their own fields and receive the same DoRound flag.
            BasementWall.ModifyUnits(U, DoRound)
            ExteriorWall.ModifyUnits(U, DoRound)
            InteriorWall.ModifyUnits(U, DoRound)
        End Sub

    End Class

End Module
