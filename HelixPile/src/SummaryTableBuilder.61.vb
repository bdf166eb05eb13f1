Partial Module SummaryTableBuilder

    ' Limit equilibrium methods a stage's wall analysis can be set to (numbered in the order the
    ' voice command handler lists them; Undefined leaves the analysis to the stage's own method).
    Public Class Library
        ''' <summary>
        ''' Members carry explicit Integer values, so a stored analysis type is compared and saved
        ''' as 0 to 4 rather than by name.
        ''' </summary>
        Public Enum VariableAnalysisType As Integer
            LEM_Bishop = 0
            LEM_Spencer = 1
            LEM_UBE_Global = 2
            LEM_Von_Janbu = 3
            Undefined = 4
        End Enum
    End Class

    Partial Public Class DesignSection

        ''' <summary>
        ''' Support.Type codes of the reinforced-soil tables: 0 is the tieback (the support form's first
        ''' mode), 10 the geotextile (the support form's 'geotextile mode); the geogrid one sits just
        ''' before the geotextile, as the support form lists steel strips, geogrids, geotextiles.
        ''' </summary>
        Public Enum SupportType
            TieBack = 0
            ''' <summary>
            ''' Everywhere in this file, code 9 is handled as the geogrid: its Index is looked up in
            ''' Project3D.Connections and its rows go to the GeoGrid table generator. Code 0 reads
            ''' SteelStrips and code 10 reads GeoTextiles.
            ''' </summary>
            Nailed = 9
            GeoTextile = 10
        End Enum

        ''' <summary>
        ''' Translates the whole section so that the first wall lands on (newX, newY) and stores the
        ''' angle. Walls and Anchors3 piles move in X and Y. Every other object moves only in X.
        ''' Later walls are then re-placed in Y along the angle. The by-reference arguments are only
        ''' read.
        ''' </summary>
        Public Sub MoveToProjectXY(ByRef newX As Double, ByRef newY As Double, ByRef angle As Double)


            ' Both shifts are measured from the first wall's position before anything moves, since
            ' that wall is itself shifted below. For example, a first wall at X=5 with newX=12
            ' gives shiftX=7, and every X in the section gains 7.
            Dim shiftX As Double = newX - Walls(0).MyWall.X
            Dim shiftY As Double = newY - Walls(0).MyWall.Y
            ' The angle is kept on the section, and it is also used below to place the second and
            ' later walls.
            AngleFromY = angle
            ' The project and geometry bounds move by shiftX only, so their horizontal extent
            ' follows the model. No vertical bound is adjusted here.
            ProjectInfo.Right += shiftX
            ProjectInfo.Left += shiftX
            Geometry.Right += shiftX
            Geometry.Left += shiftX


            ' Anchors3 entries are, besides the walls, the only objects here that receive shiftY.
            For Each renderer In Anchors3
                renderer.MyPile.X += shiftX
                renderer.MyPile.Y += shiftY
            Next

            For Each wall In Walls
                wall.MyWall.X += shiftX
                wall.MyWall.Y += shiftY
                For Each stage In wall.Stages
                    ' Stages follow their wall through MoveDX, which receives only the horizontal
                    ' shift.
                    stage.MoveDX(shiftX)
                Next
            Next


            ' With several walls, each later wall's Y is recomputed from the first wall instead of
            ' keeping the uniform shiftY. For example, Y0=10, a wall 20 to the right and angle 30°
            ' give 10 + 20 × sin 30° = 20.
            If GetNumberOfWalls() > 1 Then
                For w = 1 To GetNumberOfWalls()

                    Walls(w).MyWall.Y = Walls(0).MyWall.Y + (Walls(w).MyWall.X - Walls(0).MyWall.X) * Math.Sin(GeometryHelpers.ToRadians(angle))
                Next
            End If


            ' From here on, every object is moved horizontally only, by the same shiftX, so their
            ' X positions stay consistent with the walls.
            For Each surcharge In Surcharges
                surcharge.Move(shiftX, 0)
            Next

            'qloads
            For Each load In LineLoads
                load.XPosition += shiftX
            Next

            ' Anchors2 items hold their horizontal position in XPos and are shifted by the same
            ' amount as the other loads.
            For Each load In Anchors2
                load.XPos += shiftX
            Next
            For Each load In MomentLoads
                load.X += shiftX
            Next


            For Each column In StoneColumns
                column.CenterX += shiftX
            Next


            For Each zone In SoilZones
                zone.Move(shiftX, 0)
            Next


            ' Supports2 entries are positioned through BaseOffset, which is shifted here so the
            ' supports stay aligned with the moved wall.
            For Each support In Supports2
                support.BaseOffset += shiftX
            Next

            For Each tunnel In DistributedLoads
                tunnel.Move(shiftX, 0)
            Next

            ' Both end nodes move by the same amount, so each element keeps its length and
            ' direction.
            For Each element In Surcharges2
                element.StartNode.X += shiftX
                element.EndNode.X += shiftX
            Next

            ' The head, first-point and end-point X values of a control point all shift together,
            ' so their spacing is unchanged.
            For Each point In ControlPoints
                point.HeadX += shiftX
                point.FirstPointX += shiftX
                point.EndPointX += shiftX
            Next

            'Natural Ground 
            For Each line In SurfaceLines
                line.Move(shiftX, 0)
            Next


            ' Any stored results describe the old position, so the section is flagged as not
            ' calculated after the move.
            IsCalculated = False


        End Sub

        ''' <summary>
        ''' Only the first wall's stages are inspected. If any of them has UseWallAxial off, the
        ''' user is asked once. On Yes, the flag is switched on for every stage of every wall. If
        ''' all are already on, no prompt appears and nothing changes.
        ''' </summary>
        Public Sub AdjustForSteepSupportWithAsk()

            Dim allUseAxial As Boolean = True
            ' The loop stops at the first stage with the flag off, because one such stage is
            ' enough to trigger the question.
            For stage = 0 To GetNumberOfStages()
                If Walls(0).Stages(stage).UseWallAxial = False Then
                    allUseAxial = False
                    Exit For
                End If

            Next

            If allUseAxial = False Then
                If MsgBox(TextDecoder.Decode("", 58498), MsgBoxStyle.YesNo, UnitConversions.AppTitle & TextDecoder.Decode("", 59778)) = MsgBoxResult.Yes Then
                    ' The change is applied to all walls, not just the first wall whose stages
                    ' were checked.
                    For wall = 0 To GetNumberOfWalls()
                        For stage = 0 To GetNumberOfStages()
                            Walls(wall).Stages(stage).UseWallAxial = True
                        Next
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a 5-column text table for one wall and stage: a header row plus one row per
        ''' support of the three reinforced-soil codes. The supports come from ReturnSupportList
        ''' filtered by the stage's DR_Side. Nothing is returned when that list is missing or empty.
        ''' </summary>
        Public Function MSE_GenerateSummaryEccentricityFSdirect(ByRef wallIndex As Integer, ByRef stageIndex As Integer) As String(,)

            Dim supportTypes As List(Of Integer) = New List(Of Integer)
            supportTypes.Add(SupportType.TieBack)
            supportTypes.Add(SupportType.Nailed)
            supportTypes.Add(SupportType.GeoTextile)

            Dim supports As List(Of Integer) = New List(Of Integer)
            supports = ReturnSupportList(wallIndex, supportTypes, stageIndex, True, False, Walls(wallIndex).Stages(stageIndex).DR_Side)

            If supports Is Nothing Then Return Nothing
            If supports.Count = 0 Then Return Nothing

            Dim count As Integer = supports.Count
            ' Bounds are inclusive in VB, so this allocates columns 0 to 4 and rows 0 to count.
            ' Three supports give rows 0 to 3: the header plus three data rows.
            Dim table(4, count) As String
            Dim typeName As String


            Dim row As Integer = 0

            table(0, row) = TextDecoder.Decode("", 59860)
            table(1, row) = TextDecoder.Decode("", 59909)
            table(3, row) = "ΣΡ/Τ"
            ' The column 2 header embeds ProjectInfo.Panel between two decoded pieces of text.
            table(2, row) = TextDecoder.Decode("", 62361) & ProjectInfo.Panel & TextDecoder.Decode("", 62636)
            table(4, row) = "FSsliding"


            For Each sup In supports
                ' The row counter is raised before writing, so the first support lands on row 1
                ' below the header.
                row = row + 1
                ' Column 0 joins the support's index in Supports2 with its elevation rounded to
                ' two decimals.
                table(0, row) = sup & TextDecoder.Decode("", 61694) & Math.Round(Supports2(sup).Elevation, 2)

                ' This default text stays in place when the support's Type matches none of the
                ' three cases below.
                typeName = TextDecoder.Decode("", 63186)
                Select Case Supports2(sup).Type
                    Case SupportType.TieBack
                        typeName = "Anchor"
                    Case SupportType.Nailed
                        typeName = TextDecoder.Decode("", 61800)
                    Case SupportType.GeoTextile
                        typeName = TextDecoder.Decode("", 63548)
                End Select
                table(1, row) = typeName

                'eccentr

                If Supports2(sup).AuxValue13(stageIndex) > 0 Then
                    ' Numbers appear only when AuxValue13 for this stage is positive. Column 4
                    ' divides AuxValue12 by the total length Lfix + Lfree; for example, 24 / (4 +
                    ' 8) gives 2. Rounded Doubles are turned into text by implicit conversion.
                    table(3, row) = Math.Round(Supports2(sup).AuxValue13(stageIndex), 2)
                    table(2, row) = Math.Round(Supports2(sup).AuxValue12(stageIndex), 2)
                    table(4, row) = Math.Round(Supports2(sup).AuxValue12(stageIndex) / (Supports2(sup).Lfix + Supports2(sup).Lfree), 2)
                Else
                    ' A non-positive AuxValue13 puts the same decoded placeholder into all three
                    ' value columns.
                    table(3, row) = TextDecoder.Decode("", 59114)
                    table(2, row) = TextDecoder.Decode("", 59114)
                    table(4, row) = TextDecoder.Decode("", 59114)
                End If


            Next

            Return table
        End Function


        ''' <summary>
        ''' Builds one table per wall covering every stage. Supports of the three codes from
        ''' ReturnSupportListSimple are passed through SortSupportElevationList, and the rows follow
        ''' the order it leaves. For each support, stages where it is active and has positive
        ''' AuxValue13 are split into seismic and static groups. Each group keeps its minimum
        ''' AuxValue13 and maximum AuxValue12.
        ''' </summary>
        Public Function MSE_GenerateSummaryEccentricityFSdirectAllStages(ByRef wallIndex As Integer) As String(,)

            Dim supportTypes As List(Of Integer) = New List(Of Integer)
            supportTypes.Add(SupportType.TieBack)
            supportTypes.Add(SupportType.Nailed)
            supportTypes.Add(SupportType.GeoTextile)

            Dim supports As List(Of Integer) = New List(Of Integer)
            supports = ReturnSupportListSimple(wallIndex, supportTypes)

            If supports Is Nothing Then Return Nothing
            If supports.Count = 0 Then Return Nothing

            SortSupportElevationList(supports)

            Dim count As Integer = supports.Count
            ' The array has 19 columns and count + 1 rows, but only columns 0 to 7 are written
            ' here, so the rest stay Nothing.
            Dim table(18, count) As String

            Dim typeName, supportName As String


            Dim row As Integer = 0

            ' The header row's first cell carries the explanatory note, with ProjectInfo.Panel
            ' appended.
            table(0, row) = "NOTES: Only critical cases and shown (the case with the Minimum and the case with the Maximum Global Safety Factor),  calculated for the relevant tie-back direction and Seismic Coefficient direction" & ProjectInfo.Panel & TextDecoder.Decode("", 62906)

            table(1, row) = "Support ID"

            table(3, row) = "ez"
            table(2, row) = "Σfi ε i"
            table(4, row) = "ez /c"
            table(5, row) = "Ff min"
            table(6, row) = "Ff max"
            table(7, row) = "FStar max"

            Dim geoGridIndexes As List(Of Integer)
            Dim steelStripIndexes As List(Of Integer)
            Dim geoTextileIndexes As List(Of Integer)
            geoGridIndexes = New List(Of Integer)
            steelStripIndexes = New List(Of Integer)
            geoTextileIndexes = New List(Of Integer)

            For Each sup In supports
                row = row + 1
                table(0, row) = sup & ". Z = " & Math.Round(Supports2(sup).Elevation, 2)

                typeName = "-"
                supportName = typeName

                ' Type selects the catalogue that resolves Supports2(sup).Index to a section name:
                ' SteelStrips for 0, Connections for 9 and GeoTextiles for 10.
                Select Case Supports2(sup).Type
                    Case SupportType.TieBack
                        typeName = "TB"
                        supportName = CountryLookup.Project3D.SteelStrips(Supports2(sup).Index).Name
                        If Not steelStripIndexes.Contains(Supports2(sup).Index) Then steelStripIndexes.Add(Supports2(sup).Index)


                    Case SupportType.Nailed
                        typeName = TextDecoder.Decode("", 57642)
                        supportName = CountryLookup.Project3D.Connections(Supports2(sup).Index).Name
                        If Not geoGridIndexes.Contains(Supports2(sup).Index) Then geoGridIndexes.Add(Supports2(sup).Index)


                    Case SupportType.GeoTextile
                        typeName = TextDecoder.Decode("", 60443)
                        supportName = CountryLookup.Project3D.GeoTextiles(Supports2(sup).Index).Name
                        If Not geoTextileIndexes.Contains(Supports2(sup).Index) Then geoTextileIndexes.Add(Supports2(sup).Index)

                End Select

                table(1, row) = typeName
                table(3, row) = supportName

                Dim FFmin As Double
                Dim FFminEQ As Double
                Dim azMax As Double
                Dim azMaxEQ As Double
                Dim HasEQValues As Boolean
                Dim HasStaticValues As Boolean

                ' These assignments are what reset the accumulators for each support, because a
                ' Dim without an initializer inside a VB loop keeps its previous value. The
                ' minimum starts at 1000 so any smaller value replaces it, and the maximum starts
                ' at 0.
                FFmin = 1000
                FFminEQ = 1000
                azMax = 0
                azMaxEQ = 0
                HasEQValues = False
                HasStaticValues = False

                ' Column 7 keeps "-" unless ReturnFstarMax gives a positive value.
                table(7, row) = "-"

                For stage = 0 To GetNumberOfStages()
                    If Supports2(sup).IsActive(stage) Then

                        If Supports2(sup).AuxValue13(stage) > 0 Then

                            ' A stage counts as seismic only when EQ_Use is set and EQ_ax is
                            ' nonzero. A stage with EQ_Use on but EQ_ax = 0 falls into the static
                            ' group.
                            If Walls(wallIndex).Stages(stage).EQ_Use And (Walls(wallIndex).Stages(stage).EQ_ax = 0) = False Then
                                HasEQValues = True
                                FFminEQ = Math.Min(FFminEQ, Supports2(sup).AuxValue13(stage))
                                azMaxEQ = Math.Max(azMaxEQ, Supports2(sup).AuxValue12(stage))

                            Else
                                HasStaticValues = True
                                FFmin = Math.Min(FFmin, Supports2(sup).AuxValue13(stage))
                                azMax = Math.Max(azMax, Supports2(sup).AuxValue12(stage))
                            End If

                        End If
                    End If
                Next

                Dim FStar4Print As String
                Dim FSmin As Double = Supports2(sup).ReturnFstarMin()
                Dim FSmax As Double = Supports2(sup).ReturnFstarMax()

                If FSmax > 0 Then
                    ' If the two values agree after rounding, only one is printed. For example,
                    ' 1.234 and 1.236 both show as 1.23, while 1.2 and 1.5 are joined with the
                    ' decoded separator.
                    If Math.Round(FSmin, 2) = Math.Round(FSmax, 2) Then
                        FStar4Print = Math.Round(FSmax, 2)
                    Else
                        FStar4Print = Math.Round(FSmin, 2) & TextDecoder.Decode("", 57359) & Math.Round(FSmax, 2)
                    End If
                    table(7, row) = FStar4Print
                End If


                ' All four value columns start with the placeholder and are overwritten only by a
                ' group that collected at least one stage.
                table(2, row) = TextDecoder.Decode("", 63071)
                table(4, row) = TextDecoder.Decode("", 63071)
                table(5, row) = TextDecoder.Decode("", 63071)
                table(6, row) = TextDecoder.Decode("", 63071)

                If HasStaticValues Then
                    ' For the static group, column 5 divides the largest AuxValue12 by Lfix +
                    ' Lfree; for example, 6 / (2 + 4) gives 1.
                    table(2, row) = Math.Round(FFmin, 2)
                    table(5, row) = Math.Round(azMax / (Supports2(sup).Lfix + Supports2(sup).Lfree), 2)

                Else
                    table(2, row) = TextDecoder.Decode("", 63071)
                End If

                If HasEQValues Then
                    ' Seismic results go to columns 4 and 6, using the same length division as the
                    ' static columns.
                    table(4, row) = Math.Round(FFminEQ, 2)
                    table(6, row) = Math.Round(azMaxEQ / (Supports2(sup).Lfix + Supports2(sup).Lfree), 2)
                End If


            Next

            Return table
        End Function

        ''' <summary>
        ''' Returns True as soon as any active support of the three codes on this wall has a
        ''' positive AuxValue13 in any stage. This is the same test that fills the numeric cells of
        ''' the tables above. Because any single match returns, the sort does not change the result.
        ''' </summary>
        Public Function HasMSEsupportsWithFSdirectSliding(ByRef wallIndex As Integer) As Boolean

            Dim supportTypes As List(Of Integer) = New List(Of Integer)
            supportTypes.Add(SupportType.TieBack)
            supportTypes.Add(SupportType.Nailed)
            supportTypes.Add(SupportType.GeoTextile)

            Dim supports As List(Of Integer) = New List(Of Integer)
            supports = ReturnSupportListSimple(wallIndex, supportTypes)

            If supports Is Nothing Then Return False
            If supports.Count = 0 Then Return False

            SortSupportElevationList(supports)

            ' Stages are the outer loop, so the first stage with a qualifying support ends the
            ' search.
            For stage = 0 To GetNumberOfStages()
                For Each sup In supports


                    If Supports2(sup).IsActive(stage) Then
                        If Supports2(sup).AuxValue13(stage) > 0 Then
                            Return True
                        End If
                    End If
                Next
            Next
            Return False


        End Function

        ''' <summary>
        ''' Collects supports of the three codes from every wall and reports True if at least one
        ''' exists anywhere in the section.
        ''' </summary>
        Public Function HasMSEsupports() As Boolean

            Dim supportTypes As List(Of Integer) = New List(Of Integer)
            supportTypes.Add(SupportType.TieBack)
            supportTypes.Add(SupportType.Nailed)
            supportTypes.Add(SupportType.GeoTextile)

            Dim supports As List(Of Integer) = New List(Of Integer)
            For wall = 0 To GetNumberOfWalls()
                supports.AddRange(ReturnSupportListSimple(wall, supportTypes))
            Next

            If supports Is Nothing Then Return False
            If supports.Count = 0 Then Return False
            Return True
        End Function


        ''' <summary>
        ''' Lists each distinct catalogue section used by supports of one type across the section.
        ''' It hands those sections to the matching ReinforcementLists generator and returns that
        ''' table. The result is Nothing when no support has the type, or when typeId is none of the
        ''' three codes.
        ''' </summary>
        Public Function MSE_GenerateMSESupportSectionsUsedTABLE(ByRef typeId As Integer) As String(,)

            Dim typeIds As List(Of Integer) = New List(Of Integer)
            typeIds.Add(typeId)

            Dim supports As List(Of Integer) = New List(Of Integer)

            supports = ReturnSupportListSimple(typeIds)

            If supports Is Nothing Then Return Nothing
            If supports.Count = 0 Then Return Nothing

            SortSupportElevationList(supports)

            Dim table As String(,) = Nothing


            Dim row As Integer = 0


            Dim geoGridIndexes As List(Of Integer)
            Dim steelStripIndexes As List(Of Integer)
            Dim geoTextileIndexes As List(Of Integer)
            geoGridIndexes = New List(Of Integer)
            steelStripIndexes = New List(Of Integer)
            geoTextileIndexes = New List(Of Integer)


            Dim supportName As String
            Dim GeoGridsList As New List(Of ReinforcementLists.GeoGrid)
            Dim SteelStripsList As New List(Of ReinforcementLists.SteelStrip)
            Dim GeotextilesList As New List(Of ReinforcementLists.GeoTextile)


            For Each sup In supports
                row = row + 1
                ' Supports of any other type are skipped, so only sections of the requested type
                ' are gathered.
                If Supports2(sup).Type <> typeId Then Continue For

                Select Case Supports2(sup).Type
                    Case SupportType.TieBack
                        Dim itemIndex As Integer = Supports2(sup).Index
                        supportName = CountryLookup.Project3D.SteelStrips(Supports2(sup).Index).Name
                        ' Catalogue indexes are de-duplicated, so a section used by several
                        ' supports appears once, in first-seen order. For example, indexes 2, 2, 5
                        ' add the items 2 and 5.
                        If Not steelStripIndexes.Contains(itemIndex) Then
                            steelStripIndexes.Add(itemIndex)
                            SteelStripsList.Add(CountryLookup.Project3D.SteelStrips(itemIndex))
                        End If

                    Case SupportType.Nailed
                        Dim itemIndex As Integer = Supports2(sup).Index
                        supportName = CountryLookup.Project3D.Connections(Supports2(sup).Index).Name
                        If Not geoGridIndexes.Contains(itemIndex) Then
                            geoGridIndexes.Add(itemIndex)
                            GeoGridsList.Add(CountryLookup.Project3D.Connections(itemIndex))
                        End If


                    Case SupportType.GeoTextile
                        Dim itemIndex As Integer = Supports2(sup).Index

                        supportName = CountryLookup.Project3D.GeoTextiles(Supports2(sup).Index).Name
                        If Not geoTextileIndexes.Contains(itemIndex) Then
                            geoTextileIndexes.Add(itemIndex)
                            GeotextilesList.Add(CountryLookup.Project3D.GeoTextiles(itemIndex))
                        End If
                End Select

            Next


            ' typeId alone picks the generator, and the section list collected for that type is
            ' the one passed.
            Select Case typeId

                Case SupportType.TieBack
                    table = ReinforcementLists.SteelStrip.GenerateTable(ProjectInfo, SteelStripsList)

                Case SupportType.GeoTextile
                    table = ReinforcementLists.GeoTextile.GenerateTable(ProjectInfo, GeotextilesList)


                Case SupportType.Nailed
                    table = ReinforcementLists.GeoGrid.GenerateTable(ProjectInfo, GeoGridsList)

            End Select

            Return table
        End Function


        ''' <summary>
        ''' Finds surface surcharges not on the wall that have either end at pointX. It returns
        ''' Nothing when there are no surcharges at all, and an empty list when none match. With the
        ''' default negative tolerance, ends are compared after rounding to two decimals. Otherwise
        ''' VAL_IsWithinTolerance is applied to GetX(0) and GetX(1).
        ''' </summary>
        Function ListOfSurfaceSurchargesWithClosePointX(ByRef pointX As Double, Optional tolerance As Double = -1) As List(Of SurchargeCalculations.Surcharge)
            If Surcharges.Count = 0 Then Return Nothing

            Dim found As New List(Of SurchargeCalculations.Surcharge)

            'give high tolerance ('tolerance' value) to cover round off errors when moving profile after positioning
            If tolerance < 0 Then
                For Each p3 In Surcharges

                    If p3.IsSurface = True And p3.IsOnWall = False Then
                        ' Rounding makes 3.004 match a pointX of 3.0, since both give 3.00, while
                        ' 3.006 rounds to 3.01 and does not match. ElseIf adds a surcharge only
                        ' once even if both ends match.
                        If Math.Round(p3.X1, 2) = Math.Round(pointX, 2) Then
                            found.Add(p3)
                        ElseIf Math.Round(p3.X2, 2) = Math.Round(pointX, 2) Then
                            found.Add(p3)
                        End If
                    End If

                Next
            Else
                For Each p3 In Surcharges
                    If p3.IsSurface = True And p3.IsOnWall = False Then
                        If GeometryHelpers.VAL_IsWithinTolerance(p3.GetX(0), pointX, tolerance) Then
                            found.Add(p3)
                        ElseIf GeometryHelpers.VAL_IsWithinTolerance(p3.GetX(1), pointX, tolerance) Then
                            found.Add(p3)
                        End If
                    End If

                Next

            End If

            Return found
        End Function

        ''' <summary>
        ''' Same two-decimal test as the default mode above, but it returns positions in Surcharges
        ''' instead of the objects. It always uses rounding and reads the ends through GetX.
        ''' </summary>
        Function ListOfSurfaceSurchargesIndexesWithClosePointX(ByRef pointX As Double) As List(Of Integer)
            If Surcharges.Count = 0 Then Return Nothing

            Dim found As New List(Of Integer)

            ' The index starts at -1 and rises for every surcharge, matching or not, so the first
            ' surcharge is 0 and each stored index points into Surcharges.
            Dim index As Integer = -1
            For Each p3 In Surcharges
                index += 1
                If p3.IsSurface = True And p3.IsOnWall = False Then
                    If Math.Round(p3.GetX(0), 2) = Math.Round(pointX, 2) Then
                        found.Add(index)
                    ElseIf Math.Round(p3.GetX(1), 2) = Math.Round(pointX, 2) Then
                        found.Add(index)
                    End If

                End If
            Next
            Return found
        End Function




        ' Fill types of a cut-and-replace ground treatment; no other file holds them, so the two
        ' members the warning tests are numbered in the order it names them.
        Private Enum CuttingAndReplacingFillType
            Unspecified = 0
            Both = 1
        End Enum
        ''' <summary>
        ''' Returns True and sets the decoded warning text when fillType is 0 or 1. Any other value
        ''' clears the message to an empty string and returns False. For example, a fillType of 2
        ''' gives False and "".
        ''' </summary>
        Function LEM_WallAnalysisWarning(ByRef message As String, ByRef fillType As Integer) As Boolean

            If fillType = CuttingAndReplacingFillType.Unspecified Or fillType = CuttingAndReplacingFillType.Both Then
                message = TextDecoder.Decode("", 63061)
                Return True
            Else
                message = ""
                Return False
            End If
        End Function

    End Class

End Module
