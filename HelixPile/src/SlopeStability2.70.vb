Partial Friend Module SlopeStability2
    Partial Public Class SoilNail 'anchor

        '------------------Nail Plate Connection Variables------------------

        Public Sub GenerateResultTableOneStageAllNails(ByRef ResultString(,) As String, ByRef computationOptions As ProjectInfoHelper.ProjectInfo2, ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer, ByRef Condensed As Boolean)
            ' Builds a table for one stage that is read as ResultString(row, column). Column 0
            ' holds the row titles and column 1 holds the unit text. From index
            ' BinaryResources.GetInt(3) onward there is one column per nail. The grid loader below
            ' turns the first index into grid rows, so each nail ends up as a grid column.
            Dim HeaderRow As Integer
            Dim NailIndex As Integer = -1
            Try
                Dim ShearEye As Boolean
                ' NailIndex becomes the last nail's index, or 0 when there are no nails. The ReDim
                ' that follows sizes the second dimension as NailIndex + GetInt(3), which is
                ' exactly the last nail column, i + GetInt(3) with i = Count - 1. With no nails
                ' that one column is left for the placeholder filled in the early-exit branch.
                If DataWindow.SoilNails.Count = 0 Then
                    NailIndex = 0
                    ShearEye = False
                Else
                    NailIndex = DataWindow.SoilNails.Count - 1
                    ShearEye = True
                End If

                'Initilaize ReportString array size
                ReDim ResultString(BinaryResources.GetInt(66) - 1, NailIndex + BinaryResources.GetInt(3))

                'Populate the row titles
                If Condensed = False Then
                    ResultString(0, 0) = ResStrings.strParameter '"Parameter"
                    ResultString(1, 0) = ResStrings.strSymbol '"Symbol"
                    ResultString(BinaryResources.GetInt(3), 0) = ResStrings.strUnitDistance & "(m)"
                    ' Only the full layout puts the stage name into this title, and only when a
                    ' real stage index is given. A negative StageIndex leaves the plain distance
                    ' title and later takes the early-exit branch.
                    If StageIndex >= 0 Then
                        ResultString(BinaryResources.GetInt(3), 0) = ResultString(BinaryResources.GetInt(3), 0) & vbCrLf & ResStrings.strUnitDistance & "(" & DataWindow.Walls(0).Stages(StageIndex).Name
                    End If
                    ResultString(BinaryResources.GetInt(2), 0) = ResStrings.strType 'Type
                    ResultString(BinaryResources.GetInt(15), 0) = ResStrings.strAll 'All
                    ResultString(BinaryResources.GetInt(16), 0) = ResStrings.strIsActive 'Is Active
                    ResultString(BinaryResources.GetInt(17), 0) = ResStrings.strT0 'T0
                    ResultString(BinaryResources.GetInt(18), 0) = ResStrings.strS 'S
                    ResultString(BinaryResources.GetInt(19), 0) = ResStrings.phl_title_Dugca_Bullet
                    ResultString(BinaryResources.GetInt(20), 0) = ResStrings.strAxialPull 'Axial Pull
                    ResultString(BinaryResources.GetInt(21), 0) = ResStrings.strX1 'X1
                    ResultString(BinaryResources.GetInt(22), 0) = ResStrings.strZ1 'Z1
                    ResultString(BinaryResources.GetInt(23), 0) = ResStrings.strX2 'X2
                    ResultString(BinaryResources.GetInt(24), 0) = ResStrings.strZ2 'Z2
                    ResultString(BinaryResources.GetInt(25), 0) = ResStrings.strUcorroded 'U-corroded
                    ResultString(BinaryResources.GetInt(26), 0) = TextDecoder.Decode("", 62415)
                    ResultString(BinaryResources.GetInt(27), 0) = TextDecoder.Decode("", 61416)
                    ResultString(BinaryResources.GetInt(28), 0) = TextDecoder.Decode("", 58703)
                    ResultString(BinaryResources.GetInt(14), 0) = TextDecoder.Decode("", 61820)
                Else
                    ' The condensed layout uses the same row slots as the full one with two
                    ' differences. The GetInt(3) row gets the generic unit title without a stage
                    ' name, and the GetInt(28) row gets a different decoded title.
                    ResultString(0, 0) = ResStrings.strParameter '"Parameter"
                    ResultString(1, 0) = ResStrings.strSymbol '"Symbol"
                    ResultString(BinaryResources.GetInt(3), 0) = ResStrings.strUnit ' Unit
                    ResultString(BinaryResources.GetInt(2), 0) = ResStrings.strType 'Type
                    ResultString(BinaryResources.GetInt(15), 0) = ResStrings.strAll 'All
                    ResultString(BinaryResources.GetInt(16), 0) = ResStrings.strIsActive 'Is Active
                    ResultString(BinaryResources.GetInt(17), 0) = ResStrings.strT0 'T0
                    ResultString(BinaryResources.GetInt(18), 0) = ResStrings.strS 'S
                    ResultString(BinaryResources.GetInt(19), 0) = ResStrings.phl_title_Dugca_Bullet
                    ResultString(BinaryResources.GetInt(20), 0) = ResStrings.strAxialPull 'Axial Pull
                    ResultString(BinaryResources.GetInt(21), 0) = ResStrings.strX1 'X1
                    ResultString(BinaryResources.GetInt(22), 0) = ResStrings.strZ1 'Z1
                    ResultString(BinaryResources.GetInt(23), 0) = ResStrings.strX2 'X2
                    ResultString(BinaryResources.GetInt(24), 0) = ResStrings.strZ2 'Z2
                    ResultString(BinaryResources.GetInt(25), 0) = ResStrings.strUcorroded 'U-corroded
                    ResultString(BinaryResources.GetInt(26), 0) = TextDecoder.Decode("", 62415)
                    ResultString(BinaryResources.GetInt(27), 0) = TextDecoder.Decode("", 61416)
                    ResultString(BinaryResources.GetInt(28), 0) = TextDecoder.Decode("", 59110)
                    ResultString(BinaryResources.GetInt(14), 0) = TextDecoder.Decode("", 61820)
                End If

                'Populate the unit column
                HeaderRow = 1
                ' Column 1 is the unit column. Its header cell reads Parameter or Unit depending
                ' on Condensed, and every row below takes one of the material, grade, panel,
                ' primer, pattern or finish fields from computationOptions. The last row takes the
                ' unit-rate text.
                ResultString(0, HeaderRow) = ResStrings.strParameter '"Parameter"
                If Condensed Then
                    ResultString(0, HeaderRow) = ResStrings.strUnit ' Unit
                End If

                ResultString(1, HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(3), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(2), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(15), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(16), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(17), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(18), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(19), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(20), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(21), HeaderRow) = computationOptions.Material
                ResultString(BinaryResources.GetInt(22), HeaderRow) = computationOptions.Grade
                ResultString(BinaryResources.GetInt(23), HeaderRow) = computationOptions.Grade
                ResultString(BinaryResources.GetInt(24), HeaderRow) = computationOptions.Grade
                ResultString(BinaryResources.GetInt(25), HeaderRow) = computationOptions.Panel
                ResultString(BinaryResources.GetInt(26), HeaderRow) = computationOptions.Primer
                ResultString(BinaryResources.GetInt(27), HeaderRow) = computationOptions.Pattern
                ResultString(BinaryResources.GetInt(28), HeaderRow) = computationOptions.Finish
                ResultString(BinaryResources.GetInt(14), HeaderRow) = ResStrings.phl_Unit_rate
                ' With no nails, or no stage to read results from, only the first nail column is
                ' filled. It gets "m" in its header and the null placeholder in every row, and the
                ' Sub returns without touching any nail. Because the test uses Or, both operands
                ' are always evaluated.
                If ShearEye = False Or StageIndex < 0 Then
                    HeaderRow = BinaryResources.GetInt(3)
                    ResultString(0, HeaderRow) = "m"
                    ResultString(1, HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(3), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(2), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(15), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(16), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(17), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(18), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(19), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(20), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(21), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(22), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(23), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(24), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(25), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(26), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(27), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(28), HeaderRow) = phl_Unit_null
                    ResultString(BinaryResources.GetInt(14), HeaderRow) = phl_Unit_null
                    Exit Sub
                End If

                'Calculate and place the string into the variable for all anchors
                Dim localLastStageIndex As Integer
                Dim i As Integer
                Dim NailCounter As Integer
                ' By this point NailIndex is at least 0, since an empty nail list already left
                ' through the early exit. Every nail in DataWindow.SoilNails therefore gets a
                ' column.
                If NailIndex >= 0 Then
                    localLastStageIndex = StageIndex
                    For i = 0 To DataWindow.SoilNails.Count - 1
                        HeaderRow = i + BinaryResources.GetInt(3)
                        ' The column header combines the nail's list index with its name, for
                        ' example "2 - N3" for the third nail named N3.
                        ResultString(0, HeaderRow) = i & " - " & DataWindow.SoilNails(i).Name
                        ' A nail that is not active in this stage gets strNone in row 1 and
                        ' placeholders everywhere else (the Else branch). None of its per-stage
                        ' arrays are read for that stage.
                        If DataWindow.SoilNails(i).IsActive(localLastStageIndex) Then
                            If DataWindow.SoilNails(i).IncludeShear Then
                                ' CInt rounds the stored curvature value to the nearest integer,
                                ' with halves going to the even neighbour, so 2.5 becomes 2 and
                                ' 3.5 becomes 4. The result is then used as the first index into
                                ' CapacityRows, AnchorForce and DampingMatrix. The value -1 marks
                                ' nails without shear and switches those four rows to
                                ' placeholders.
                                NailCounter = CInt(DataWindow.SoilNails(i).Curvature(localLastStageIndex))
                            Else
                                NailCounter = -1
                            End If

                            ' Most numeric rows are rounded to computationOptions.Style decimal
                            ' places. The Double result is converted to text implicitly on
                            ' assignment, so the current culture's number format applies.
                            ResultString(1, HeaderRow) = Math.Round(DataWindow.SoilNails(i).Fx(localLastStageIndex), computationOptions.Style)
                            ResultString(BinaryResources.GetInt(3), HeaderRow) = Math.Round(DataWindow.SoilNails(i).AxialForce(localLastStageIndex), computationOptions.Style)
                            ResultString(BinaryResources.GetInt(2), HeaderRow) = Math.Round(DataWindow.SoilNails(i).PultSTR(localLastStageIndex), computationOptions.Style)
                            ResultString(BinaryResources.GetInt(15), HeaderRow) = Math.Round(DataWindow.SoilNails(i).PallGEO(localLastStageIndex), computationOptions.Style)
                            ResultString(BinaryResources.GetInt(16), HeaderRow) = Math.Round(DataWindow.SoilNails(i).Resistance2(localLastStageIndex), computationOptions.Style)
                            ResultString(BinaryResources.GetInt(17), HeaderRow) = Math.Round(DataWindow.SoilNails(i).AnchorCapacity(localLastStageIndex), computationOptions.Style)
                            If DataWindow.SoilNails(i).IncludeShear Then
                                ' The shear rows read fixed first-index slots of InfluenceMatrix
                                ' (1, GetInt(3), GetInt(2) and, conditionally, GetInt(15)) at this
                                ' stage's column.
                                ResultString(BinaryResources.GetInt(18), HeaderRow) = Math.Round(DataWindow.SoilNails(i).InfluenceMatrix(1, localLastStageIndex), computationOptions.Style)
                                ResultString(BinaryResources.GetInt(19), HeaderRow) = Math.Round(DataWindow.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(3), localLastStageIndex), computationOptions.Style)
                                ResultString(BinaryResources.GetInt(20), HeaderRow) = Math.Round(DataWindow.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(2), localLastStageIndex), computationOptions.Style)
                                ' This test uses the rounded Fx rather than the raw value. A value
                                ' just below the GetDouble(8) threshold that rounds up to it still
                                ' shows the InfluenceMatrix entry instead of the placeholder.
                                If Math.Round(DataWindow.SoilNails(i).Fx(localLastStageIndex), computationOptions.Style) >= BinaryResources.GetDouble(8) Then
                                    ResultString(BinaryResources.GetInt(21), HeaderRow) = Math.Round(DataWindow.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(15), localLastStageIndex), computationOptions.Style)
                                Else
                                    ResultString(BinaryResources.GetInt(21), HeaderRow) = phl_Unit_null
                                End If
                            Else
                                ResultString(BinaryResources.GetInt(18), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(19), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(20), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(21), HeaderRow) = phl_Unit_null
                            End If

                            If NailCounter >= 0 Then
                                ResultString(BinaryResources.GetInt(22), HeaderRow) = Math.Round(DataWindow.SoilNails(i).CapacityRows(NailCounter, localLastStageIndex), computationOptions.Style)
                                ResultString(BinaryResources.GetInt(23), HeaderRow) = Math.Round(DataWindow.SoilNails(i).Pult(localLastStageIndex), computationOptions.Style)
                                ResultString(BinaryResources.GetInt(24), HeaderRow) = Math.Round(DataWindow.SoilNails(i).AnchorForce(NailCounter, localLastStageIndex), computationOptions.Style)
                                ' DampingMatrix is rounded to a fixed number of places, GetInt(2),
                                ' instead of the user's Style setting. CapLoss below likewise uses
                                ' GetInt(3).
                                ResultString(BinaryResources.GetInt(25), HeaderRow) = Math.Round(DataWindow.SoilNails(i).DampingMatrix(NailCounter, localLastStageIndex), BinaryResources.GetInt(2))
                            Else
                                ResultString(BinaryResources.GetInt(22), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(23), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(24), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(25), HeaderRow) = phl_Unit_null
                            End If

                            ' Depth and DisplacementY use computationOptions.Rounding for their
                            ' decimal places, while Tcorroded below uses
                            ' computationOptions.Alignment. Each of these rows therefore follows
                            ' its own precision setting.
                            ResultString(BinaryResources.GetInt(26), HeaderRow) = Math.Round(DataWindow.SoilNails(i).Depth(localLastStageIndex), computationOptions.Rounding)
                            ResultString(BinaryResources.GetInt(27), HeaderRow) = Math.Round(DataWindow.SoilNails(i).DisplacementY(localLastStageIndex), computationOptions.Rounding)
                            ' The corroded tension and capacity-loss rows are filled only when
                            ' capacity loss is switched on for this stage. Otherwise both rows
                            ' show the placeholder.
                            If DataWindow.SoilNails(i).UseCapacityLoss(localLastStageIndex) Then
                                ResultString(BinaryResources.GetInt(28), HeaderRow) = Math.Round(DataWindow.SoilNails(i).Tcorroded(localLastStageIndex), computationOptions.Alignment)
                                ResultString(BinaryResources.GetInt(14), HeaderRow) = Math.Round(DataWindow.SoilNails(i).CapLoss(localLastStageIndex), BinaryResources.GetInt(3))
                            Else
                                ResultString(BinaryResources.GetInt(28), HeaderRow) = phl_Unit_null
                                ResultString(BinaryResources.GetInt(14), HeaderRow) = phl_Unit_null
                            End If
                        Else
                            ResultString(1, HeaderRow) = ResStrings.strNone
                            ResultString(BinaryResources.GetInt(3), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(2), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(15), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(16), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(17), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(18), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(19), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(20), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(21), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(22), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(23), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(24), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(25), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(26), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(27), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(28), HeaderRow) = phl_Unit_null
                            ResultString(BinaryResources.GetInt(14), HeaderRow) = phl_Unit_null
                        End If
                    Next i
                End If

            Catch ex As Exception
            End Try

        End Sub


        ''' <summary>
        ''' Fills a WinForms grid from the ResultString table and transposes it on the way. The
        ''' table's column 0 entries at row 0 become column headers, and each later table row
        ''' becomes a grid row whose header cell is that row's column-0 title. The grid is expected
        ''' to start with no columns and no data rows, because columns and rows are addressed by
        ''' position right after they are added.
        ''' </summary>
        Public Sub PassResultsToGrid(ByRef dGrid As System.Windows.Forms.DataGridView, Condensed As Boolean, ByRef ComputationOptions As ProjectInfoHelper.ProjectInfo2, ByRef DataWindow As SummaryTableBuilder.DesignSection)
            ' A temporary row-header width is set before filling, and the final width GetInt(364)
            ' is applied after filling, even when filling failed.
            dGrid.RowHeadersWidth = BinaryResources.GetInt(1530)

            Dim ResultString(,) As String
            Dim jLimit As Integer
            Dim jScan As Integer
            Dim i As Integer
            Dim j As Integer
            Dim iScan As Integer
            Dim CellValues() As String

            Try
                ' If GenerateResultTable throws, ResultString may still be Nothing. The
                ' GetUpperBound call in the next block then throws as well, and that exception is
                ' caught, leaving the grid without columns while the closing settings still run.
                GenerateResultTable(ResultString, Condensed, ComputationOptions, DataWindow)
            Catch ex As Exception
            End Try

            Try
                jLimit = ResultString.GetUpperBound(0)
                iScan = ResultString.GetUpperBound(1)
                ' Table column 0 holds the row titles, so grid columns come from table columns 1
                ' to iScan. Each grid column gets a unique name built from the prefix and its
                ' table index, and its header text is taken from table row 0.
                For i = 1 To iScan
                    dGrid.Columns.Add(phl_DES_ColumnNameHeader & CStr(i), ResultString(0, i))
                    dGrid.Columns(i - 1).Width = BinaryResources.GetInt(54)
                    dGrid.Columns(i - 1).SortMode = DataGridViewColumnSortMode.NotSortable

                Next

                ' One reusable buffer holds a grid row. Its slot jScan - 1 receives table column
                ' jScan, so a table with iScan = 4 fills slots 0 to 3 from columns 1 to 4.
                ReDim CellValues(iScan - 1)
                For j = 1 To jLimit
                    For jScan = 1 To iScan
                        i = jScan - 1
                        CellValues(i) = ResultString(j, jScan)
                    Next

                    ' Rows.Add receives the array contents as cell values. Reusing CellValues for
                    ' the next row therefore does not change rows already added.
                    dGrid.Rows.Add(CellValues)

                    ' This assumes the grid had no data rows before the loop, so that index j - 1
                    ' is the row just added for table row j. Row 0 of the table is skipped because
                    ' it became the column headers.
                    dGrid.Rows(j - 1).HeaderCell.Value = ResultString(j, 0)

                Next
            Catch ex As Exception
            End Try

            dGrid.RowHeadersWidth = BinaryResources.GetInt(364)
            dGrid.AllowUserToAddRows = False
            dGrid.AllowUserToDeleteRows = False
            dGrid.AllowUserToOrderColumns = False
        End Sub

        ''' <summary>
        ''' Moves every nail in the list against the ground surface of one stage. The surface arrays
        ''' are built once and shared by all nails. Each nail goes through the ground-surface
        ''' overload, even when it is connected to a facing.
        ''' </summary>
        Public Sub RepositionNails(ByRef nListUnSorted As List(Of SoilNail), ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef side As Double, ByRef ModuleSelection As CountryLookup.ProjectModel)
            Dim i As Integer
            Dim groundSurfaceX() As Double
            Dim groundSurfaceY() As Double
            ' An empty list returns before the ground surface is built.
            If nListUnSorted.Count = 0 Then Exit Sub

            Call SlopeAnalysis.SetGroundSurfaceArray(stageIndex, DataWindow, groundSurfaceX, groundSurfaceY, False)

            For i = 0 To nListUnSorted.Count - 1
                RepositionNail(nListUnSorted(i), groundSurfaceX, groundSurfaceY, side, DataWindow, ModuleSelection)
            Next i

        End Sub

        ''' <summary>
        ''' Chooses the reference line for one nail. A nail connected to a facing with a valid
        ''' FacingIndex is placed against that facing's baseline; any other nail is placed against
        ''' the stage ground surface. The ground surface is built first in both cases.
        ''' </summary>
        Public Sub RepositionNail(ByRef anchorToReposition As SoilNail, ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef side As Double, ByRef ModuleSelection As CountryLookup.ProjectModel)
            Dim groundSurfaceX() As Double
            Dim groundSurfaceY() As Double
            Call SlopeAnalysis.SetGroundSurfaceArray(stageIndex, DataWindow, groundSurfaceX, groundSurfaceY, False)

            ' The facing path needs DataWindow.Nails to exist, ConnectToFacing to be True and
            ' FacingIndex to be at least 0. FacingIndex is used directly as an index into
            ' DataWindow.Nails.
            If DataWindow.Nails Is Nothing = False AndAlso (anchorToReposition.ConnectToFacing = True And anchorToReposition.FacingIndex >= 0) Then
                Call RepositionNailOnFacing(anchorToReposition, DataWindow.Nails(anchorToReposition.FacingIndex), side, DataWindow, ModuleSelection)
            Else
                Call RepositionNail(anchorToReposition, groundSurfaceX, groundSurfaceY, side, DataWindow, ModuleSelection)
            End If

        End Sub

        ''' <summary>
        ''' Intersects the nail line with a polyline given as parallel X and Y arrays, then moves
        ''' the nail head to that intersection plus a signed offset along the nail. If no
        ''' intersection is found, the nail, its plate angle and the plate position are all left
        ''' unchanged.
        ''' </summary>
        Public Sub RepositionNail(ByRef aNail As SoilNail, ByRef groundSurfaceX() As Double, ByRef groundSurfaceY() As Double, ByRef side As Double, ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef ModuleSelection As CountryLookup.ProjectModel)
            Dim SegmentID As Integer     'grounbd surface segment ID
            Dim k0 As Integer    'grounbd surface segment ID
            Dim Sloperad As Double
            Dim x0 As Double
            Dim y0 As Double
            Dim isExtended As Boolean = False
            Dim AngleOfLine As Double
            Dim Angle0 As Double

            SegmentID = -1
            k0 = -1
            ' Sloperad is the nail angle scaled into the unit that Math.Tan, Math.Cos and Math.Sin
            ' take below. Angle0 is the line slope passed to the intersection search.
            Sloperad = aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' isExtended (set next) becomes True when the cosine of the nail angle falls below the
            ' GetDouble(8) threshold. That flag changes how the intersection search treats the
            ' line.
            Angle0 = Math.Tan(Sloperad)

            'Direction search based on current angle
            If Math.Cos(Sloperad) < BinaryResources.GetDouble(8) Then isExtended = True

            'Calculate the intersection of the nail and the ground surface
            If StageArrayUtils.Find_Line_SurfaceIntersection(aNail.AnchorX, aNail.AnchorZ, Angle0, x0, y0,
                                              groundSurfaceX, groundSurfaceY, isExtended,
                                              SegmentID, k0) = True Then
                'Calculate the new nail location
                aNail.AnchorX = x0 + side * Math.Cos(Sloperad)
                ' The new head is the intersection point shifted by side along the nail direction,
                ' and a negative side shifts it the other way. Example: intersection (10, 5) with
                ' cosine 0.8, sine 0.6 and side 2 gives AnchorX 11.6 and AnchorZ 6.2.
                aNail.AnchorZ = y0 + side * Math.Sin(Sloperad)

                'recalculate slope of the plate
                If SegmentID >= 0 And k0 >= 0 Then
                    ' The plate angle is taken from the surface segment between points SegmentID
                    ' and k0 that the search reported. It is scaled by GetDouble(194) and rounded
                    ' to GetInt(3) places. It is only updated when both indices are valid.
                    AngleOfLine = GeometryHelpers.FindAnglefromX(groundSurfaceX(SegmentID), groundSurfaceY(SegmentID), groundSurfaceX(k0), groundSurfaceY(k0))
                    AngleOfLine = AngleOfLine * BinaryResources.GetDouble(194)
                    aNail.AnglePlate = Math.Round(AngleOfLine, BinaryResources.GetInt(3))
                End If

                ' DeterminePlatePosition runs on this instance, not on aNail, and reads this
                ' instance's own AnchorX and AnchorZ. aNail's plate location is refreshed here
                ' only when aNail is this instance.
                Call DeterminePlatePosition(DataWindow, ModuleSelection)
            End If

        End Sub

        ''' <summary>
        ''' Places a nail against a facing's baseline instead of the ground surface. The baseline
        ''' points are copied into parallel X and Y arrays so the same intersection search can be
        ''' used. The start and end points of the free and fixed lengths are then rebuilt from the
        ''' new head.
        ''' </summary>
        Public Sub RepositionNailOnFacing(ByRef aNail As SoilNail, ByRef aReferenceFacing As NailFacing, ByRef side As Double, ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef ModuleSelection As CountryLookup.ProjectModel)
            Dim SegmentID As Integer     'grounbd surface segment ID
            Dim k0 As Integer    'grounbd surface segment ID
            Dim Sloperad As Double
            Dim x0 As Double
            Dim y0 As Double
            Dim Angle0 As Double
            Dim maxIndex As Integer
            Dim groundSurfaceX() As Double
            Dim groundSurfaceY() As Double
            Dim i As Integer

            Sloperad = aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            'Direction search based on current angle
            maxIndex = aReferenceFacing.BaseLine.Points.GetUpperBound(0)
            ' The arrays cover baseline indices 0 to maxIndex inclusive, one entry per baseline
            ' point in the same order.
            ReDim groundSurfaceX(0 To maxIndex)
            ReDim groundSurfaceY(0 To maxIndex)

            For i = 0 To maxIndex
                groundSurfaceX(i) = aReferenceFacing.BaseLine.Points(i).X
                groundSurfaceY(i) = aReferenceFacing.BaseLine.Points(i).Y
            Next

            SegmentID = -1
            k0 = -1
            Angle0 = Math.Tan(Sloperad)
            ' The search slope does not depend on the nail angle. It is GetDouble(8), or
            ' GetDouble(10) when the facing is referenced from the right, and the search is always
            ' run with the extended flag set.
            Angle0 = BinaryResources.GetDouble(8)
            If aReferenceFacing.ReferenceRight = True Then Angle0 = BinaryResources.GetDouble(10)
            'Intersection of the nail and the facing
            If StageArrayUtils.Find_Line_SurfaceIntersection(aNail.AnchorX, aNail.AnchorZ, Angle0, x0, y0,
                                              groundSurfaceX, groundSurfaceY, True,
                                              SegmentID, k0) = True Then
                'Calculate the new nail location
                aNail.AnchorX = x0 + side * Math.Cos(Sloperad)
                ' The head is placed by the same rule as the ground-surface overload: the
                ' intersection plus side along the nail direction.
                aNail.AnchorZ = y0 + side * Math.Sin(Sloperad)

                ' The free length starts Lfree behind the head along the nail direction, and the
                ' end sits a further Lfix back. Example: Lfree 3, Lfix 6 and cosine 0.8 give
                ' StartX = AnchorX - 2.4 and EndX = AnchorX - 7.2.
                aNail.StartX = aNail.AnchorX - aNail.Lfree * Math.Cos(aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                aNail.StartZ = aNail.AnchorZ - aNail.Lfree * Math.Sin(aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                aNail.EndX = aNail.AnchorX - (aNail.Lfree + aNail.Lfix) * Math.Cos(aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                aNail.EndZ = aNail.AnchorZ - (aNail.Lfree + aNail.Lfix) * Math.Sin(aNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                'recalculate slope of the plate
                If SegmentID >= 0 And k0 >= 0 Then
                    ' Angle0 is reused here for the baseline segment angle, and it feeds the plate
                    ' angle with the same scaling and rounding as the ground-surface case.
                    Angle0 = GeometryHelpers.FindAnglefromX(groundSurfaceX(SegmentID), groundSurfaceY(SegmentID), groundSurfaceX(k0), groundSurfaceY(k0))

                    Angle0 = Angle0 * BinaryResources.GetDouble(194)
                    aNail.AnglePlate = Math.Round(Angle0, BinaryResources.GetInt(3))
                End If

                ' As in the ground-surface overload, this updates the plate position of the
                ' current instance, not necessarily aNail.
                Call DeterminePlatePosition(DataWindow, ModuleSelection)
            End If

        End Sub

        ''' <summary>
        ''' Sets PlateLocation from this nail's head. The plate starts at the head and is moved only
        ''' for nails connected to a facing with plate option 0.
        ''' </summary>
        Public Sub DeterminePlatePosition(ByRef DataWindow As SummaryTableBuilder.DesignSection, ByRef ModuleSelection As CountryLookup.ProjectModel)
            PlateLocation.X = AnchorX
            PlateLocation.Y = AnchorZ

            'do not presume that the nail will connect to the facing (temporary elements should not connect to the facing)
            If ConnectToFacing = True And FacingIndex >= 0 AndAlso DataWindow.Nails Is Nothing = False Then
                ' The facing is looked up in DataWindow.Nails by FacingIndex, and its SlabIndex
                ' then selects the slab in ModuleSelection.Slabs. Both indices must be in range
                ' for the call to succeed.
                Dim currentFacing As NailFacing = DataWindow.Nails(FacingIndex)
                Dim soilLayer = ModuleSelection.Slabs(currentFacing.SlabIndex)
                ' The offset is the slab height minus the centre coordinate of the first RSbot
                ' entry, multiplied by GeneralInfo.x. Example: height 0.3, centre 0.05 and x = 1
                ' give 0.25.
                Dim mildSteelEffectiveAbove As Double = (soilLayer.Height - soilLayer.RSbot(0).CentreCoord) * ModuleSelection.GeneralInfo.x

                Select Case PlatePositionOption
                    Case 0
                        ' Option 0 moves the plate from the head by the offset along the nail
                        ' direction. With offset 0.25 and cosine 0.8 the X coordinate grows by
                        ' 0.2. Options 1, 2 and any other value leave the plate at the head.
                        PlateLocation.X = AnchorX + mildSteelEffectiveAbove * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        PlateLocation.Y = AnchorZ + mildSteelEffectiveAbove * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    Case 1, 2

                End Select
            End If

        End Sub

        ''' <summary>
        ''' Appends numbered copies of ListB's nails to ListA. When ListA is empty it instead gets
        ''' one default nail, CopyList is called with both lists, and the method returns without
        ''' running the numbering loop.
        ''' </summary>
        Public Shared Sub AddNailGroup(ByRef ListA As List(Of SoilNail), ByRef ListB As List(Of SoilNail), ByRef computationOptions As ProjectInfoHelper.ProjectInfo2)
            Dim m As Integer
            If ListA.Count = 0 Then
                ListA.Add(New SoilNail(0, 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), 0, computationOptions.UnitSystem))
                CopyList(ListB, ListA)
                Exit Sub
            End If

            'Find the largest name
            m = ListA.Count - 1
            ' An empty ListB returns after the empty-ListA check, so nothing is added.
            If ListB.Count = 0 Then Exit Sub
            For Each aNail As SoilNail In ListB
                ' The numbering continues from ListA's current count. If ListA holds 3 nails and
                ' ListB holds 2, the new names end in 4 and 5, whatever names ListA already uses.
                m = m + 1
                Dim appendedNail As New SoilNail(0, 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), 0, computationOptions.UnitSystem)
                ' Each copy goes into a new nail object, and Name is set after the Copy call. The
                ' numbered name is therefore the last value written to appendedNail's Name.
                aNail.Copy(appendedNail)
                appendedNail.Name = phl_GDD_nail & CStr(m + 1)
                ListA.Add(appendedNail)

            Next aNail

        End Sub

    End Class

End Module
'-------------------------------------------------------------------------------------------
'--- D E S I G N  S E C T I O N  E N D ---------------------------------------------------------
'-------------------------------------------------------------------------------------------
