' Builds and checks per-wall capacity results for a 3D project. CapacityResultBuilder turns each
' wall perimeter's segments into SegmentResult lists of WallAnalysis3.WallSection strips, then
' runs moment and shear capacity updates on every strip for each active stage. WallResult groups
' one perimeter's segment results, rescales them to new units and formats them as string tables.
' SegmentResult reduces its sections' envelope fields to single extremes. The table and Get
' methods read envelope fields that SetMaxMinResults fills, and the capacity run ends with that
' call, so it has to come before any reporting.
Imports DeepExLink

Module CapacityModule

    ''' <summary>
    ''' Results of one wall segment; every Get method folds over RES starting from 0, so an empty
    ''' RES returns 0, a maximum is never below 0 and a minimum is never above 0.
    ''' </summary>
    Public Class SegmentResult

        Public SegmentTag As String

        'FEM Wall Segment ID
        Public SegmentIndex As Integer

        Public RES As New List(Of WallAnalysis3.WallSection)

        ''' <summary>
        ''' Joins pi, SegmentIndex and e with the divider from settings; with pi 2, SegmentIndex 5,
        ''' e 1 and a divider of "/" the tag is "2/5/1".
        ''' </summary>
        Public Function GetFEMtag(ByRef pi As Integer, ByRef e As Integer) As String
            GetFEMtag = "" & pi & My.MySettings.Default.ResultSectionDivider & Me.SegmentIndex & My.MySettings.Default.ResultSectionDivider & e
        End Function

        ''' <summary>
        ''' Recomputes the envelope fields of every section for stage r; the Get methods below only
        ''' read those fields, so this must run first.
        ''' </summary>
        Public Sub SetMaxMinResults(ByRef r As Integer, ByRef proj As ProjectInfoHelper.ProjectInfo2)

            For Each p As WallAnalysis3.WallSection In Me.RES
                p.Calculate_Envelopes(r, False, False, proj, Nothing)
            Next

        End Sub

        ''' <summary>
        ''' Largest MaxNegativeMoment over the sections, floored at 0; values -3 and 7 give 7,
        ''' values -3 and -1 give 0.
        ''' </summary>
        Public Function GetMaxM11() As Double
            GetMaxM11 = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetMaxM11 = Math.Max(GetMaxM11, s.MaxNegativeMoment)
            Next
        End Function


        ''' <summary>
        ''' Smallest MaxPositiveMoment, capped at 0; values 4 and -6 give -6, values 4 and 2 give 0.
        ''' </summary>
        Public Function GetMinM11() As Double
            GetMinM11 = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetMinM11 = Math.Min(GetMinM11, s.MaxPositiveMoment)
            Next
        End Function

        ''' <summary>
        ''' Takes the absolute value of both shear envelopes, so a section with max 10 and min -15
        ''' and another with max 5 and min -2 give 15.
        ''' </summary>
        Public Function GetVmax11() As Double
            GetVmax11 = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetVmax11 = Math.Max(GetVmax11, Math.Abs(s.MaxShearEnvelope))
                GetVmax11 = Math.Max(GetVmax11, Math.Abs(s.MinShearEnvelope))
            Next
        End Function

        Public Function GetPmax() As Double
            GetPmax = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetPmax = Math.Max(GetPmax, Math.Abs(s.Pmax))
            Next
        End Function
        ''' <summary>
        ''' Math.Max returns NaN if either argument is NaN, so a NaN check result is replaced by a
        ''' stored value instead of wiping out the running maximum.
        ''' </summary>
        Public Function GetSTRmax() As Double
            GetSTRmax = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                If Double.IsNaN(s.PeakStressCheck) = False Then
                    GetSTRmax = Math.Max(GetSTRmax, Math.Abs(s.PeakStressCheck))
                Else
                    GetSTRmax = Math.Max(GetSTRmax, BinaryResources.GetDouble(88))
                End If

            Next
        End Function

        ''' <summary>
        ''' Largest MaxDisplacement, floored at 0.
        ''' </summary>
        Public Function GetMaxM22() As Double
            GetMaxM22 = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetMaxM22 = Math.Max(GetMaxM22, s.MaxDisplacement)
            Next
        End Function

        ''' <summary>
        ''' Smallest MinDisplacement, capped at 0.
        ''' </summary>
        Public Function GetMinM22() As Double
            GetMinM22 = 0
            For Each s As WallAnalysis3.WallSection In Me.RES
                GetMinM22 = Math.Min(GetMinM22, s.MinDisplacement)
            Next
        End Function


    End Class

    ''' <summary>
    ''' Results for one wall perimeter; WallIndex is the position in proj.WallPerimeters, and the
    ''' table and capacity methods look up geometry through it.
    ''' </summary>
    Public Class WallResult

        Public WallTag As String
        'PerimeterID

        'FEM Wall Perimeter index
        Public WallIndex As Integer

        Public RES As New List(Of SegmentResult)

        Public Sub SetMaxMinResults(ByRef r As Integer, ByRef proj As ProjectInfoHelper.ProjectInfo2)

            For Each s As SegmentResult In Me.RES
                s.SetMaxMinResults(r, proj)
            Next
        End Sub

        ''' <summary>
        ''' Converts the wall results to new units, with the factors the 2D wall results take
        ''' (ModifyUnits_WallResults): elevations by L, displacements by Dx, moments by Moment,
        ''' shears by PoissonRatio (force) and pressures by SectionModulus; ratios stay. Results are
        ''' not rounded, so DoRound is not used.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            ' Every factor is multiplied onto the stored values, so calling this twice applies the
            ' conversion twice.
            For Each s As SegmentResult In Me.RES
                For Each w As WallAnalysis3.WallSection In s.RES
                    GeometryHelpers.Array_Multiply(w.EL, U.L)
                    GeometryHelpers.ArrayDouble_Multiply(w.Displacement, U.Dx)
                    GeometryHelpers.ArrayDouble_Multiply(w.Moment, U.Moment)
                    GeometryHelpers.ArrayDouble_Multiply(w.CapacityPositive, U.Moment)
                    GeometryHelpers.ArrayDouble_Multiply(w.CapacityNegative, U.Moment)
                    GeometryHelpers.ArrayDouble_Multiply(w.ShearI, U.PoissonRatio)
                    GeometryHelpers.ArrayDouble_Multiply(w.ShearJ, U.PoissonRatio)
                    GeometryHelpers.ArrayDouble_Multiply(w.Pressure, U.SectionModulus)
                    GeometryHelpers.Array_Multiply(w.MaxNegativeMomentPerLevel, U.Moment)
                    GeometryHelpers.Array_Multiply(w.MaxPositiveMomentPerLevel, U.Moment)
                    GeometryHelpers.Array_Multiply(w.MaxShearPerLevel, U.PoissonRatio)
                    GeometryHelpers.Array_Multiply(w.MinShearPerLevel, U.PoissonRatio)
                    GeometryHelpers.Array_Multiply(w.MaxShearDisplayPerLevel, U.PoissonRatio)
                    GeometryHelpers.Array_Multiply(w.MinShearDisplayPerLevel, U.PoissonRatio)
                    GeometryHelpers.Array_Multiply(w.MaxDisplacementPerLevel, U.Dx)
                    GeometryHelpers.Array_Multiply(w.MinDisplacementPerLevel, U.Dx)
                    GeometryHelpers.Array_Multiply(w.MaxPressure, U.SectionModulus)
                    ' The scalar envelopes are scaled as well, so the SegmentResult reductions
                    ' agree with the per-level arrays after conversion.
                    w.MaxNegativeMoment *= U.Moment
                    w.MaxPositiveMoment *= U.Moment
                    w.MaxShearEnvelope *= U.PoissonRatio
                    w.MinShearEnvelope *= U.PoissonRatio
                    w.Pmax *= U.SectionModulus
                    w.MaxDisplacement *= U.Dx
                    w.MinDisplacement *= U.Dx
                Next
            Next
        End Sub

        ''' <summary>
        ''' Runs the per-wall envelope update for each wall in the list, all at the same stage r.
        ''' </summary>
        Public Shared Sub SetMaxMinResults(ByRef r As Integer, ByRef proj As ProjectInfoHelper.ProjectInfo2, ByRef fromRES As List(Of WallResult))

            For Each s As WallResult In fromRES
                s.SetMaxMinResults(r, proj)
            Next
        End Sub

        ''' <summary>
        ''' Returns one row per segment under two header rows; moments and displacements are rounded
        ''' to mypr.Flags decimals, shear and pressure to mypr.Style, and the ratio to 3. Doubles
        ''' are converted to text when they are stored in the String array.
        ''' </summary>
        Public Function GenerateSummaryTable(ByRef proj As CountryLookup.ProjectModel) As String(,)
            GenerateSummaryTable = Nothing
            Dim mypr As ProjectInfoHelper.ProjectInfo2
            mypr = proj.GeneralInfo
            Dim im As Integer = Me.RES.Count - 1

            Dim i As Integer
            ' Bounds are inclusive: 8 columns and Count + 2 rows, e.g. 3 segments give tbl(7, 4)
            ' with rows 0 and 1 as headers and rows 2 to 4 for the segments.
            Dim tbl(7, im + 2) As String
            ' The function value refers to the same array, so the rows filled below are part of
            ' what is returned.
            GenerateSummaryTable = tbl
            i = 0
            tbl(0, i) = "Name"
            tbl(1, i) = "MaxM11 [kNm/m]"
            tbl(2, i) = "MinM11 [kNm/m]"
            tbl(3, i) = "MaxM22 [kNm/m]"
            tbl(4, i) = "MinM22 [kNm/m]"
            tbl(5, i) = "MaxV [kN/m]"
            tbl(6, i) = "MaxP [kN/m]"
            tbl(7, i) = "Wall Reinf."

            i += 1
            tbl(0, i) = "ID"
            ' The second header row labels the value columns with the project's Packaging and
            ' Material values.
            tbl(1, i) = "r: " & mypr.Packaging & ""
            tbl(2, i) = "r: " & mypr.Packaging & ""
            tbl(3, i) = "r: " & mypr.Packaging & ""
            tbl(4, i) = "r: " & mypr.Packaging & ""
            tbl(5, i) = "b: " & mypr.Material & ""
            tbl(6, i) = "b: " & mypr.Material & ""
            tbl(7, i) = "ratio"

            For Each s As SegmentResult In Me.RES
                i += 1
                ' The name comes from live project geometry via WallIndex and SegmentIndex, so
                ' both must still match proj.WallPerimeters.
                tbl(0, i) = proj.WallPerimeters(Me.WallIndex).SEGS(s.SegmentIndex).Name
                tbl(1, i) = Math.Round(s.GetMaxM11(), mypr.Flags)
                tbl(2, i) = Math.Round(s.GetMinM11(), mypr.Flags)
                tbl(3, i) = Math.Round(s.GetMaxM22(), mypr.Flags)
                tbl(4, i) = Math.Round(s.GetMinM22(), mypr.Flags)
                tbl(5, i) = Math.Round(s.GetVmax11(), mypr.Style)
                tbl(6, i) = Math.Round(s.GetPmax(), mypr.Style)
                tbl(7, i) = Math.Round(s.GetSTRmax(), 3)
            Next

        End Function

        ''' <summary>
        ''' Returns one row per section at stage r instead of one row per segment, using the
        ''' per-level arrays indexed by r.
        ''' </summary>
        Public Function GenerateSummaryTableAllPiles(ByRef proj As CountryLookup.ProjectModel, ByRef r As Integer) As String(,)
            GenerateSummaryTableAllPiles = Nothing
            Dim mypr As ProjectInfoHelper.ProjectInfo2
            mypr = proj.GeneralInfo
            Dim im As Integer = Me.RES.Count - 1
            ' After the loop im is the total section count minus one; two segments with 3 and 2
            ' sections give im 4 and an array with rows 0 to 6.
            im = -1
            For Each s As SegmentResult In Me.RES
                For Each p As WallAnalysis3.WallSection In s.RES
                    im += 1
                Next
            Next


            Dim i As Integer
            ReDim GenerateSummaryTableAllPiles(7, im + 2)
            Dim tbl = GenerateSummaryTableAllPiles ' the table is filled through tbl: GenerateSummaryTableAllPiles(i, j) would call the function
            i = 0
            tbl(0, i) = "Name"
            tbl(1, i) = "MaxM11 [kNm/m]"
            tbl(2, i) = "MinM11 [kNm/m]"
            tbl(3, i) = "MaxM22 [kNm/m]"
            tbl(4, i) = "MinM22 [kNm/m]"
            tbl(5, i) = "MaxV [kN/m]"
            tbl(6, i) = "MaxP [kN/m]"
            tbl(7, i) = "Wall Reinf."

            i += 1
            tbl(0, i) = "ID"
            tbl(1, i) = "r: " & mypr.Packaging & ""
            tbl(2, i) = "r: " & mypr.Packaging & ""
            tbl(3, i) = "r: " & mypr.Packaging & ""
            tbl(4, i) = "r: " & mypr.Packaging & ""
            tbl(5, i) = "b: " & mypr.Material & ""
            tbl(6, i) = "b: " & mypr.Material & ""
            tbl(7, i) = "ratio"
            ' A negative stage returns only the header rows, and the remaining rows stay Nothing,
            ' because the per-level arrays cannot be indexed by r.
            If r < 0 Then Exit Function
            For Each s As SegmentResult In Me.RES

                For Each ws As WallAnalysis3.WallSection In s.RES
                    i += 1
                    ' ReportMode indexes the segment's item list, matching the item index set when
                    ' the sections were built; sections built at the midpoint or as strips carry
                    ' ReportMode 0.
                    Dim ITEMs As WallSegmentDx = proj.WallPerimeters(Me.WallIndex).SEGS(s.SegmentIndex).GetSegmentDx(proj)
                    tbl(0, i) = proj.WallPerimeters(Me.WallIndex).SEGS(s.SegmentIndex).Name & " - " & ITEMs.ItemList(ws.ReportMode).Name
                    tbl(1, i) = Math.Round(ws.MaxNegativeMomentPerLevel(r), mypr.Flags)
                    tbl(2, i) = Math.Round(ws.MaxPositiveMomentPerLevel(r), mypr.Flags)
                    tbl(3, i) = Math.Round(ws.MaxDisplacementPerLevel(r), mypr.Flags)
                    tbl(4, i) = Math.Round(ws.MinDisplacementPerLevel(r), mypr.Flags)
                    tbl(5, i) = Math.Round(Math.Max(ws.MaxShearDisplayPerLevel(r), Math.Abs(ws.MaxShearDisplayPerLevel(r))), mypr.Style)
                    tbl(6, i) = Math.Round(ws.MaxPressure(r), mypr.Style)
                    ' Ratio column, rounded to 3 decimals like the per-segment table.
                    tbl(7, i) = Math.Round(ws.MaxStressMPerLevel(r), 3)
                Next

            Next

        End Function


    End Class

    ''' <summary>
    ''' Creates the section layout for every wall segment and runs the capacity checks over it.
    ''' </summary>
    Public Class CapacityResultBuilder

        ''' <summary>
        ''' Chooses whether CalculateCapacitieisForAllWallSegs3D runs the segments as concurrent
        ''' tasks or one after another.
        ''' </summary>
        Public Shared UseParallelTasks As Boolean = True

        ''' <summary>
        ''' Passes the loop index as the perimeter index, so each WallResult.WallIndex equals its
        ''' perimeter's position in proj.WallPerimeters; Nothing results are not added.
        ''' </summary>
        Public Shared Function GenerateFromProject3D(ByRef proj As CountryLookup.ProjectModel, ByVal Use_WallGeometry As Boolean) As List(Of WallResult)

            Dim pr As New List(Of WallResult)

            For i As Integer = 0 To proj.WallPerimeters.Count - 1
                Dim p As WallResult
                p = GenerateFromWallPerimeter(proj.WallPerimeters(i), i, proj, Use_WallGeometry)
                If p IsNot Nothing Then pr.Add(p)
            Next

            Return pr
        End Function


        ''' <summary>
        ''' Builds one SegmentResult per segment with one of three layouts: a single section at the
        ''' segment midpoint, strips spaced along the segment, or one section per wall item. A
        ''' segment whose build throws is not added, so positions in RES can differ from
        ''' SegmentIndex; later code always uses the stored SegmentIndex.
        ''' </summary>
        Public Shared Function GenerateFromWallPerimeter(ByRef p As WallModel.WallPerimeter, ByRef perimeterIndex As Integer,
                                                       ByRef PROJ As CountryLookup.ProjectModel, ByVal Use_WallGeometry As Boolean) As WallResult

            Dim RES As New WallResult
            RES.WallTag = p.Tag
            RES.WallIndex = perimeterIndex

            For useg As Integer = 0 To p.SEGS.Count - 1


                Try

                    Dim d As WallModel.WallSegment = p.SEGS(useg)
                    Dim rs As New SegmentResult
                    rs.SegmentTag = p.SEGS(useg).Tag
                    rs.SegmentIndex = useg

                    Dim ELs As NodeTools.Node = d.GetStartVertexDX(PROJ.Nodes, PROJ.Connectors, True, PROJ)
                    Dim EL2 As NodeTools.Node = d.GetEndVertexDX(PROJ.Nodes, PROJ.Connectors, True)
                    Dim ng As Integer = d.GetDSindex(PROJ.WallPerimeters(perimeterIndex))

                    Dim use_single_w_sec As Boolean = d.Items.useSingleSection
                    ' When the segment has segment data in Project3D, its useSingleSection flag
                    ' wins and is written back onto d.Items.
                    Dim AP_WS As WallSegmentDx = d.GetSegmentDx(CountryLookup.Project3D)
                    If AP_WS IsNot Nothing Then
                        use_single_w_sec = AP_WS.useSingleSection
                        d.Items.useSingleSection = use_single_w_sec
                    End If

                    If use_single_w_sec = True Then


                        Dim wsectionind As Integer = d.WallIndex

                        Dim Lm As Double = d.ReturnBaseWallLength(PROJ.WallPerimeters(perimeterIndex), CountryLookup.Project3D.DesignSections)
                        Dim LMEND As Double = d.ReturnBaseWallLengthEND(PROJ.WallPerimeters(perimeterIndex), CountryLookup.Project3D.DesignSections)

                        Dim WallSectionIndex As Integer = d.ReturnWallSegmentWallSectionIndex(p, PROJ.DesignSections)

                        ' Single midpoint section: start Z 10 and end Z 8 give Top 9, and L is the
                        ' mean of the base wall lengths at both ends.
                        If Use_WallGeometry = False Then
                            Dim ri As New WallAnalysis3.WallSection
                            ri.ReportMode = 0
                            ri.X = 0.5 * (ELs.X + EL2.X)
                            ri.Y = 0.5 * (ELs.Y + EL2.Y)
                            ri.Top = 0.5 * (ELs.Z + EL2.Z)
                            ri.L = 0.5 * (Lm + LMEND)
                            ri.WallSectionIndex = WallSectionIndex
                            ri.Spacing = PROJ.Walls(WallSectionIndex).S
                            ri.Is3D = True
                            rs.RES.Add(ri)
                        Else
                            '================================================================================
                            'USE SINGLE WALL GEOMETRY
                            '================================================================================
                            Dim Llen As Double = Node_DistancePlan(ELs, EL2)
                            Dim WallSectionSoil As Double = PROJ.Walls(WallSectionIndex).S
                            Dim WallSectionSoilSTD As Double = WallSectionSoil / 2

                            ' Each step is one strip; Llen 5 with spacing 2 gives ii2 = 0, 2 and
                            ' 4, three sections, and the Step loop stops once ii2 would pass Llen.
                            For ii2 As Double = 0 To Llen Step WallSectionSoil

                                Dim nc As New WallAnalysis3.WallSection
                                Dim inode2 As New NodeTools.Node(False)
                                Find_NodeBetweenNodes(ELs, EL2, Llen, inode2, False)

                                nc.X = inode2.X
                                nc.Y = inode2.Y
                                ' Top and L are interpolated linearly between the start and end
                                ' values at distance ii2 along the plan length.
                                nc.Top = Find_VALinBetweenX(ii2, 0, ELs.Z, Llen, EL2.Z)
                                nc.L = Find_VALinBetweenX(ii2, 0, Lm, Llen, LMEND)
                                nc.WallSectionIndex = WallSectionIndex
                                nc.ReportMode = 0
                                nc.Spacing = WallSectionSoilSTD
                                nc.Is3D = True
                                rs.RES.Add(nc)
                                WallSectionSoilSTD = WallSectionSoil

                            Next

                        End If

                    Else
                        ' Item layout: one section per top item position, whose Spacing is its
                        ' tributary width. The first item gets its distance from the segment start
                        ' plus half the gap to the next item, middle items get half of each
                        ' neighbouring gap, and the last item gets half the previous gap plus its
                        ' distance to the segment end. With the start at 0, items at 1, 3 and 7
                        ' and the end at 8, the spacings are 2, 3 and 3, summing to 8.
                        Dim topItems As New List(Of NodeTools.Node)
                        topItems = d.GetWallItemPositionTop(PROJ, False, False)
                        Dim ITEMsbottom As New List(Of NodeTools.Node)
                        ITEMsbottom = d.GetWallItemPositionBottom(PROJ, False, False)
                        Dim Llen As Double = Node_DistancePlan(ELs, topItems(0))
                        Dim Lo As Double
                        Dim WallSectionIndex As Integer = d.ReturnWallSegmentWallSectionIndex(p, PROJ.DesignSections)
                        Dim ITEMs As List(Of WallItemDx) = d.GetItemList(PROJ)

                        Dim ItemDx As WallSegmentDx = d.GetSegmentDx(PROJ)

                        For ii As Integer = 0 To topItems.Count - 2

                            Lo = Node_DistancePlan(topItems(ii), topItems(ii + 1))
                            Lo /= 2
                            Dim ws As New WallAnalysis3.WallSection
                            ws.X = topItems(ii).X
                            ws.Y = topItems(ii).Y
                            ws.Top = topItems(ii).Z
                            ' The height runs from the bottom item to the top item at the same
                            ' index, so both position lists must be aligned and of equal length.
                            ws.L = topItems(ii).Z - ITEMsbottom(ii).Z
                            ws.WallSectionIndex = WallSectionIndex


                            ' An item's own section tag overrides the segment's section index when
                            ' it matches a wall section; otherwise the segment's index is kept.
                            Dim spl As String = ITEMs(ii).GetSectionTag
                            Dim idl As Integer = GetWallSectionIndexByTag(PROJ.Walls, spl)

                            ' Stores the item index so the per-pile table can name the row after
                            ' its item.
                            ws.ReportMode = ii
                            If idl >= 0 Then
                                ws.WallSectionIndex = idl
                            Else
                                ws.WallSectionIndex = WallSectionIndex
                            End If

                            ws.Is3D = True
                            ws.Spacing = Llen + Lo
                            rs.RES.Add(ws)
                            ' Carries half of this gap forward as the leading part of the next
                            ' item's spacing.
                            Llen = Lo
                        Next


                        ' The last item is handled outside the loop because its trailing width
                        ' runs to the segment end instead of to a next item; the code needs at
                        ' least one top item.
                        Dim cb As Integer = topItems.Count - 1
                        Lo = Node_DistancePlan(topItems(cb), EL2)
                        Dim ws2 As New WallAnalysis3.WallSection
                        ws2.X = topItems(cb).X
                        ws2.Y = topItems(cb).Y
                        ws2.Top = topItems(cb).Z
                        ws2.L = topItems(cb).Z - ITEMsbottom(cb).Z
                        ws2.WallSectionIndex = WallSectionIndex
                        ws2.ReportMode = cb

                        ws2.Is3D = True

                        Dim spl2 As String = ITEMs(cb).GetSectionTag
                        Dim idl2 As Integer = GetWallSectionIndexByTag(PROJ.Walls, spl2)
                        If idl2 >= 0 Then
                            ws2.WallSectionIndex = idl2
                        Else
                            ws2.WallSectionIndex = WallSectionIndex

                        End If

                        ws2.Spacing = Llen + Lo
                        rs.RES.Add(ws2)


                    End If
                    ' The segment is added only after all its sections are built, so a failure
                    ' part way through leaves no partial segment.
                    RES.RES.Add(rs)

                Catch ex As Exception

                End Try

            Next

            Return RES
        End Function


        'Summary:       this does RUN CAPACITY
        Public Shared Sub CalculateCapacitieisForAllWallSegs3D(ByRef proj As CountryLookup.ProjectModel, Optional ByVal getFromLASTDEFINEDSTAGE As Integer = -1)

            Dim ss As New List(Of String)

            Dim icap As Integer = proj.MaxNumberOfStages

            If getFromLASTDEFINEDSTAGE >= 0 Then icap = getFromLASTDEFINEDSTAGE

            If UseParallelTasks Then

                Dim Tlist As New List(Of Task)
                For Each s As WallResult In proj.Piles
                    If s IsNot Nothing Then
                        For Each s2 As SegmentResult In s.RES
                            If s2 IsNot Nothing Then
                                ' One task per segment; WaitAll blocks until all tasks finish and
                                ' then rethrows any task failures as an AggregateException.
                                Tlist.Add(Task.Run(Sub() CalculateCapacitiesForWallSegmentResults(s2, CountryLookup.Project3D, s.WallIndex, icap)))
                            End If
                        Next
                    End If
                Next

                Task.WaitAll(Tlist.ToArray)

            Else

                For Each s As WallResult In proj.Piles
                    If s IsNot Nothing Then
                        For Each s2 As SegmentResult In s.RES
                            If s2 IsNot Nothing Then
                                Try
                                    Call CalculateCapacitiesForWallSegmentResults(s2, proj, s.WallIndex, icap)
                                Catch ex As Exception
                                    ss.Add(ex.ToString)
                                End Try
                            End If
                        Next
                    End If
                Next

            End If

            ' Envelopes are computed for the same last stage the capacities were calculated up to.
            Dim myIAP1 As Integer = proj.MaxNumberOfStages
            If getFromLASTDEFINEDSTAGE >= 0 Then myIAP1 = getFromLASTDEFINEDSTAGE
            WallResult.SetMaxMinResults(myIAP1, proj.GeneralInfo, proj.Piles)

        End Sub


        ''' <summary>
        ''' Picks the segment's design section, or design section 0 when GetDSindex is negative, and
        ''' sizes each section's result arrays for stages 0 to npg inclusive. Then, for each stage
        ''' where the segment is active, it copies the stage settings, chooses the strength factor,
        ''' and runs the moment update and then the shear update on every section.
        ''' </summary>
        Public Shared Sub CalculateCapacitiesForWallSegmentResults(ByRef RES As SegmentResult, ByRef proj As CountryLookup.ProjectModel, ByRef perimeterIndex As Integer, ByRef npg As Integer)

            Dim p As WallModel.WallPerimeter = proj.WallPerimeters(perimeterIndex)
            Dim d As WallModel.WallSegment = p.SEGS(RES.SegmentIndex)

            Dim niGEO0 As Integer = d.GetDSindex(p)

            Dim e2 As SummaryTableBuilder.DesignSection
            If niGEO0 >= 0 Then
                e2 = proj.DesignSections(niGEO0)
            Else
                e2 = proj.DesignSections(0)
            End If


            Dim l1 As Integer = 0

            Dim perimeterIndexCopy As Integer = perimeterIndex

            Dim WPMzero As SurfaceModel.Surface3D = SurfaceModel.Surface3D.returnFromPerimeterIndex(perimeterIndexCopy, proj.TopoSurfaces, 1)
            Dim WPM As SurfaceModel.Surface3D = proj.TopoSurfaces(0)
            Dim zInt As Double
            Dim bFS As Boolean
            Dim GIk As New SoilCodeDefaults.SoilCodeSet(0)
            Dim SoilCodeIndex As Integer = e2.Return_CurrentUserSoilCode

            For Each r As WallAnalysis3.WallSection In RES.RES

                ' The arrays are sized (elements, stages) with inclusive upper bounds; sections
                ' without ElementLengths get no arrays and are skipped in the stage loop as well.
                If r.ElementLengths IsNot Nothing Then
                    Dim ub As Integer = r.ElementLengths.GetUpperBound(0)
                    r.RedimXMLresults(ub, npg)
                    r.Excluded = New Boolean(ub, npg) {}
                End If

            Next

            For iAP1 As Integer = 0 To npg

                If d.IsActive(iAP1) Then

                    Dim bArray As New StageListHelpers.StageSettings

                    ' Stage numbers past the design section's stage count reuse its last stage.
                    Dim iSgeo As Integer = Math.Min(iAP1, e2.GetNumberOfStages)

                    ' A new StageSettings copy is made for each stage, so the surface edits below
                    ' do not touch the design section's own stage data.
                    e2.Walls(l1).Stages(iSgeo).Copy(bArray, False, True, True, True)

                    ' The default factor is replaced by the stage's wall factor when UseWallFS is
                    ' set, then by the soil code case factor when that case sets UseWallFS, so the
                    ' soil code case wins.
                    zInt = BinaryResources.GetDouble(9)

                    bFS = False
                    If e2.Walls(0).Stages(iSgeo).UseWallFS = True Then
                        bFS = True
                        zInt = e2.Walls(0).Stages(iSgeo).FS_STR_Wall
                    End If


                    e2.Return_TempUserCode(iSgeo, SoilCodeIndex, GIk)

                    If GIk.Cases(0).UseWallFS = True Then
                        bFS = True
                        zInt = GIk.Cases(0).F_Wall
                    End If

                    For Each r As WallAnalysis3.WallSection In RES.RES
                        If r.ElementLengths IsNot Nothing Then

                            If WPMzero IsNot Nothing Then
                                ' The ground elevation at the section's XY for this stage becomes
                                ' the right surface's first point, and the last left surface point
                                ' is set to the section top; bArray is shared by all sections of
                                ' the stage, so each section overwrites these values.
                                Dim Zq As Double = WPMzero.GetElevationAtXY(r.X, r.Y, iAP1)
                                bArray.RightSurface(0).Y = Zq
                                bArray.LeftSurface(bArray.LeftSurface.GetUpperBound(0)).Y = r.Top


                            End If

                            ' A fresh wall copy per section keeps the Top and L changes from
                            ' reaching the design section's wall.
                            Dim wallCopy As New WallAnalysis.RetainingWall

                            e2.Walls(l1).MyWall.Copy(wallCopy, False)


                            wallCopy.Top = r.Top
                            wallCopy.L = r.L
                            wallCopy.UseRT_Wall = False

                            wallCopy.MyWallIndex = r.WallSectionIndex

                            Dim MYws As New WallDesign.Wall

                            CopyWallSection(proj.Walls(r.WallSectionIndex), MYws, True, True, True)

                            Dim myDesignData3D As New WallDesign.PlateSupportData


                            myDesignData3D.SetFromWallSegment3D(r, bArray, iAP1, d, perimeterIndex, RES.SegmentIndex, proj, MYws)

                            ' The moment update runs before the shear update, and both get the
                            ' same bFS and zInt chosen for this stage.
                            Update_WallCapacity_M(r, Nothing, iAP1, proj.GeneralInfo, wallCopy, bArray, e2, proj.Concrete, proj.RebarSteel, bFS, zInt, MYws, False, proj, myDesignData3D, 0)

                            Update_WallCapacity_V(MYws, Nothing, iAP1, e2, l1, bFS, zInt, e2.ConcCodeIndex, r, False, proj, Nothing)


                        End If

                    Next

                End If

            Next

        End Sub

    End Class

End Module
