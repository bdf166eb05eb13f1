Option Strict Off
Option Explicit On
Imports DeepEx2
Imports DeepExLinkCsharp
Imports MathNet.Numerics

Partial Module WalerAnalysis

    ' The label texts the waler tables and section names read from gg.lb, which no file held. They
    ' are the program's texts under other names; their text is absent on purpose and nothing is
    ' decoded: each reads as its own name (as MaterialData.Texts does).
    Private Class gg
        Public Class lb
            Public Shared ReadOnly Property symbol_Name As String = "symbol_Name"
            Public Shared ReadOnly Property incrWale As String = "incrWale"
            Public Shared ReadOnly Property incrWaleElevation As String = "incrWaleElevation"
        End Class
    End Class

    Partial Public Class Waler

        Public Z As Double



        ''' <summary>
        ''' Builds TableValues as a string grid indexed column first and row second. When
        ''' IsAllElevationView is True, every waler in ElevationWaler_List gets a row in list order
        ''' and the method returns. Otherwise only walers whose Z matches WalerElevation within
        ''' tolerance get a row. Two optional header rows come first: labels, then units. Numbers
        ''' are rounded and then stored in string cells; Option Strict Off allows that conversion
        ''' without a cast.
        ''' </summary>
        Public Sub GenerateSummaryTable(ByRef TableValues(,) As String, ByRef displayheader As Boolean,
                               ByRef ElevationWaler_List As List(Of Waler), ByRef IsAllElevationView As Boolean,
                               ByRef WalerElevation As Double, ByRef S As CountryLookup.ProjectModel)

            ' TableValues is ByRef, so it is cleared first. A Nothing or empty ElevationWaler_List
            ' then hands the caller Nothing rather than a table left from an earlier call.
            TableValues = Nothing

            Dim i As Integer
            Dim GlobalIndex As Integer
            Dim ActualRowIndex As Integer
            Dim NumberOfRows As Integer
            Dim NumberOfColumns As Integer


            ' Without a header, HeaderStartIndex keeps its default of 0 and data starts at row 0.
            ' With a header it takes BinaryResources.GetInt(3), which is the first data row. That
            ' row has to lie past rows 0 and 1, which the header fills, or the waler rows would
            ' overwrite the labels.
            Dim HeaderStartIndex As Integer
            If displayheader = True Then
                HeaderStartIndex = BinaryResources.GetInt(3)
            End If


            If ElevationWaler_List IsNot Nothing Then
                If ElevationWaler_List.Count <> 0 Then
                    If IsAllElevationView = True Then

                        ' Both values are upper bounds, not counts. With 4 walers NumberOfRows is
                        ' 3, and the row dimension gets 3 + HeaderStartIndex as its upper bound:
                        ' one slot per waler after the header rows. The column bound comes from
                        ' BinaryResources.GetInt(22) minus one.
                        NumberOfRows = ElevationWaler_List.Count - 1
                        NumberOfColumns = BinaryResources.GetInt(22) - 1

                        ReDim TableValues(NumberOfColumns,
                                          NumberOfRows + HeaderStartIndex)

                        ' Row 0 holds the column labels. Each label is written at the same
                        ' BinaryResources column index that the data loop below uses for that
                        ' value, so labels and values stay aligned.
                        If displayheader = True Then
                            ActualRowIndex = 0
                            TableValues(0, ActualRowIndex) = "UID"
                            TableValues(1, ActualRowIndex) = "Elevation"
                            TableValues(BinaryResources.GetInt(3), ActualRowIndex) = "M-MAX"
                            TableValues(BinaryResources.GetInt(2), ActualRowIndex) = "V-MAX"
                            TableValues(BinaryResources.GetInt(15), ActualRowIndex) = "P-MAX"
                            TableValues(BinaryResources.GetInt(16), ActualRowIndex) = "STR-MAX"
                            TableValues(BinaryResources.GetInt(17), ActualRowIndex) = "STR-Mmax"
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = "STR-Vmax"
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = "Length"
                            TableValues(BinaryResources.GetInt(20), ActualRowIndex) = "Weight"
                            TableValues(BinaryResources.GetInt(21), ActualRowIndex) = "Section"


                            ' Row 1 holds units taken from S.GeneralInfo, wrapped in parentheses.
                            ' The three stress-check columns and the section column get empty
                            ' strings. The name column gets the symbol label text.
                            ActualRowIndex = 1
                            TableValues(0, ActualRowIndex) = gg.lb.symbol_Name
                            TableValues(1, ActualRowIndex) = "(" & S.GeneralInfo.pan & ")"
                            TableValues(BinaryResources.GetInt(3), ActualRowIndex) = "(" & S.GeneralInfo.r & ")"
                            TableValues(BinaryResources.GetInt(2), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                            TableValues(BinaryResources.GetInt(15), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                            TableValues(BinaryResources.GetInt(16), ActualRowIndex) = ""
                            TableValues(BinaryResources.GetInt(17), ActualRowIndex) = ""
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = ""
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = "(" & S.GeneralInfo.pan & ")"
                            TableValues(BinaryResources.GetInt(20), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                            TableValues(BinaryResources.GetInt(21), ActualRowIndex) = ""


                        End If

                        ' Walers map one to one onto rows, with waler i at row i +
                        ' HeaderStartIndex. Z and the stress-check ratios are rounded to
                        ' BinaryResources.GetInt(2) digits. Moment is rounded to S.GeneralInfo.aj
                        ' digits, and shear and P to S.GeneralInfo.ai digits.
                        For i = 0 To NumberOfRows
                            GlobalIndex = i
                            ActualRowIndex = GlobalIndex + HeaderStartIndex
                            TableValues(0, ActualRowIndex) = ElevationWaler_List(i).Name
                            TableValues(1, ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Z, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(3), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.MMax, S.GeneralInfo.aj)
                            TableValues(BinaryResources.GetInt(2), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.Vmax, S.GeneralInfo.ai)
                            TableValues(BinaryResources.GetInt(15), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.Pmax, S.GeneralInfo.ai)
                            TableValues(BinaryResources.GetInt(16), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMax, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(17), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMaxM, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMaxV, BinaryResources.GetInt(2))
                            ' Length comes from ReturnLength over the project's nodes, connectors,
                            ' wall perimeters and walers. The next cell is weight: TotalWeight
                            ' scaled by S.GeneralInfo.ab, then rounded to S.GeneralInfo.ai +
                            ' BinaryResources.GetInt(3) digits.
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).ReturnLength(S.Nodes, S.Connectors, S.WallPerimeters, S.Walers, True), BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(20), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).TotalWeight(S.Nodes, S.Connectors, S.WallPerimeters, S.DesignLoads, S.StructuralMaterials, S.Connectors2, S.Bearings, S.GeneralInfo, S.Walers) * S.GeneralInfo.ab, S.GeneralInfo.ai + BinaryResources.GetInt(3))
                            ' In the all-elevations mode the section cell comes from
                            ' GetSectionDescription. The filtered mode below instead looks up a
                            ' name by WL_Index.
                            TableValues(BinaryResources.GetInt(21), ActualRowIndex) = ElevationWaler_List(i).GetSectionDescription( _
S.DesignLoads, S.Connectors2, S.Bearings, S.GeneralInfo)


                        Next i
                        ' Leaving here keeps the all-elevations table intact. Falling through
                        ' would run the filtered branch, which ReDims TableValues again and
                        ' discards these rows.
                        Exit Sub

                    End If


                    ' A counting pass sizes the array before anything is written. The counter
                    ' starts at -1 so that it ends as an upper bound: 3 matches give 2. With no
                    ' match it stays -1. The row bound is then HeaderStartIndex - 1: no rows
                    ' without a header, and only the header rows with one.
                    Dim TotalNumberOfWalerToAdd As Integer
                    TotalNumberOfWalerToAdd = -1

                    Dim Filter As Double
                    ' The same tolerance is read once and used by both the counting pass and the
                    ' filling pass. The number of rows written therefore equals the number
                    ' allocated.
                    Filter = BinaryResources.GetDouble(17)

                    Dim Wx As Integer
                    For Wx = 0 To ElevationWaler_List.Count - 1
                        If GeometryHelpers.VAL_IsWithinTolerance(ElevationWaler_List(Wx).Z, WalerElevation, Filter) = True Then
                            TotalNumberOfWalerToAdd = TotalNumberOfWalerToAdd + 1
                        End If
                    Next


                    NumberOfRows = TotalNumberOfWalerToAdd
                    NumberOfColumns = BinaryResources.GetInt(22) - 1
                    ReDim TableValues(NumberOfColumns,
                                      NumberOfRows + HeaderStartIndex)


                    ' ActualRowIndex is a running cursor that is incremented before each waler row
                    ' is written. Starting at -1, the first match lands in row 0. With a header
                    ' the cursor is left at 1 after the units row, so the first match lands in row
                    ' 2.
                    ActualRowIndex = -1

                    If displayheader = True Then
                        ActualRowIndex = 0
                        TableValues(0, ActualRowIndex) = "UID"
                        TableValues(1, ActualRowIndex) = "Elevation"
                        TableValues(BinaryResources.GetInt(3), ActualRowIndex) = "M-MAX"
                        TableValues(BinaryResources.GetInt(2), ActualRowIndex) = "V-MAX"
                        TableValues(BinaryResources.GetInt(15), ActualRowIndex) = "P-MAX"
                        TableValues(BinaryResources.GetInt(16), ActualRowIndex) = "STR-MAX"
                        TableValues(BinaryResources.GetInt(17), ActualRowIndex) = "STR-Mmax"
                        TableValues(BinaryResources.GetInt(18), ActualRowIndex) = "STR-Vmax"
                        TableValues(BinaryResources.GetInt(19), ActualRowIndex) = "Length"
                        TableValues(BinaryResources.GetInt(20), ActualRowIndex) = "Weight"
                        TableValues(BinaryResources.GetInt(21), ActualRowIndex) = "Section"


                        ActualRowIndex = 1
                        TableValues(0, ActualRowIndex) = gg.lb.symbol_Name
                        TableValues(1, ActualRowIndex) = "(" & S.GeneralInfo.pan & ")"
                        TableValues(BinaryResources.GetInt(3), ActualRowIndex) = "(" & S.GeneralInfo.r & ")"
                        TableValues(BinaryResources.GetInt(2), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                        TableValues(BinaryResources.GetInt(15), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                        TableValues(BinaryResources.GetInt(16), ActualRowIndex) = ""
                        TableValues(BinaryResources.GetInt(17), ActualRowIndex) = ""
                        TableValues(BinaryResources.GetInt(18), ActualRowIndex) = ""
                        TableValues(BinaryResources.GetInt(19), ActualRowIndex) = "(" & S.GeneralInfo.pan & ")"
                        TableValues(BinaryResources.GetInt(20), ActualRowIndex) = "(" & S.GeneralInfo.b & ")"
                        TableValues(BinaryResources.GetInt(21), ActualRowIndex) = ""
                    End If


                    ' This pass repeats the exact tolerance test used for counting. Only walers
                    ' that passed it advance the cursor, so rows are packed with no gaps in
                    ' ElevationWaler_List order.
                    For i = 0 To ElevationWaler_List.Count - 1
                        If GeometryHelpers.VAL_IsWithinTolerance(ElevationWaler_List(i).Z, WalerElevation, Filter) = True Then
                            ActualRowIndex = ActualRowIndex + 1
                            TableValues(0, ActualRowIndex) = ElevationWaler_List(i).Name
                            TableValues(1, ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Z, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(3), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.MMax, S.GeneralInfo.aj)
                            TableValues(BinaryResources.GetInt(2), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.Vmax, S.GeneralInfo.ai)
                            TableValues(BinaryResources.GetInt(15), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.Pmax, S.GeneralInfo.ai)
                            TableValues(BinaryResources.GetInt(16), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMax, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(17), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMaxM, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).Results.StressCheckMaxV, BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).ReturnLength(S.Nodes, S.Connectors, S.WallPerimeters, S.Walers, True), BinaryResources.GetInt(2))
                            TableValues(BinaryResources.GetInt(20), ActualRowIndex) = System.Math.Round(ElevationWaler_List(i).TotalWeight(S.Nodes, S.Connectors, S.WallPerimeters, S.DesignLoads, S.StructuralMaterials, S.Connectors2, S.Bearings, S.GeneralInfo, S.Walers) * S.GeneralInfo.ab, S.GeneralInfo.ai + BinaryResources.GetInt(3))
                            ' Here the section cell is a name looked up by the waler's WL_Index.
                            ' For FixityFree walers the lookup is in S.DesignLoads; for every
                            ' other section type it is in S.Connectors2.
                            Select Case ElevationWaler_List(i).WalerSectionType
                                Case Waler.FixityFree
                                    TableValues(BinaryResources.GetInt(21), ActualRowIndex) = S.DesignLoads(ElevationWaler_List(i).WL_Index).Name
                                Case Else
                                    TableValues(BinaryResources.GetInt(21), ActualRowIndex) = S.Connectors2(ElevationWaler_List(i).WL_Index).Name

                            End Select


                        End If
                    Next i

                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the input grid, which always has two header rows. Row 0 holds labels. Row 1 holds
        ''' units, of which only the elevation column has one. Then each waler in Waler_List gets a
        ''' row at BinaryResources.GetInt(3) + i. Stored indices are turned into names through
        ''' S.DesignLoads, S.Nodes, S.WallPerimeters and Waler_List itself; SP_Index is the one
        ''' value written raw. A Nothing or empty list leaves TableValues as Nothing.
        ''' </summary>
        Public Sub GenerateInputTable(ByRef TableValues(,) As String, ByRef Waler_List As List(Of Waler), ByRef S As CountryLookup.ProjectModel)

            TableValues = Nothing


            Dim i As Integer
            Dim ActualRowIndex As Integer
            Dim NumberOfRows As Integer
            Dim NumberOfColumns As Integer


            If Waler_List IsNot Nothing Then
                If Waler_List.Count <> 0 Then
                    NumberOfRows = Waler_List.Count - 1
                    ' The column bound comes from BinaryResources.GetInt(20), not the GetInt(22)
                    ' used by the summary table, so the two grids differ in width.
                    NumberOfColumns = BinaryResources.GetInt(20) - 1
                    ReDim TableValues(NumberOfColumns,
                                      NumberOfRows + BinaryResources.GetInt(3))

                    ActualRowIndex = 0
                    TableValues(0, ActualRowIndex) = "UID"
                    TableValues(1, ActualRowIndex) = "Lvl"
                    TableValues(BinaryResources.GetInt(3), ActualRowIndex) = "UID"
                    TableValues(BinaryResources.GetInt(2), ActualRowIndex) = "Node I"
                    TableValues(BinaryResources.GetInt(15), ActualRowIndex) = "Node J"
                    TableValues(BinaryResources.GetInt(16), ActualRowIndex) = "WP Index"
                    TableValues(BinaryResources.GetInt(17), ActualRowIndex) = "SP Index"
                    TableValues(BinaryResources.GetInt(18), ActualRowIndex) = "Start Waler"
                    TableValues(BinaryResources.GetInt(19), ActualRowIndex) = "End"


                    ActualRowIndex = 1
                    TableValues(0, ActualRowIndex) = gg.lb.symbol_Name
                    TableValues(1, ActualRowIndex) = "(" & S.GeneralInfo.pan & ")"
                    TableValues(BinaryResources.GetInt(3), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(2), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(15), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(16), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(17), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(18), ActualRowIndex) = ""
                    TableValues(BinaryResources.GetInt(19), ActualRowIndex) = ""


                    ' Text written when a waler has no adjoining waler at its start or end.
                    Dim NoWalerValueText = ""

                    For i = 0 To NumberOfRows
                        ActualRowIndex = BinaryResources.GetInt(3) + i
                        TableValues(0, ActualRowIndex) = Waler_List(i).Name
                        TableValues(1, ActualRowIndex) = System.Math.Round(Waler_List(i).Z, BinaryResources.GetInt(2))
                        TableValues(BinaryResources.GetInt(3), ActualRowIndex) = S.DesignLoads(Waler_List(i).WL_Index).Name
                        ' StartNodeId and EndNodeId are used as positions in S.Nodes, so the cell
                        ' shows the node's Name, not its number.
                        TableValues(BinaryResources.GetInt(2), ActualRowIndex) = S.Nodes(Waler_List(i).StartNodeId()).Name
                        TableValues(BinaryResources.GetInt(15), ActualRowIndex) = S.Nodes(Waler_List(i).EndNodeId()).Name
                        TableValues(BinaryResources.GetInt(16), ActualRowIndex) = S.WallPerimeters(Waler_List(i).WP_Index).Name
                        TableValues(BinaryResources.GetInt(17), ActualRowIndex) = Waler_List(i).SP_Index

                        ' A negative StartWalerIndex or EndWalerIndex means there is no adjoining
                        ' waler, and the cell gets the empty text. A non-negative value is a
                        ' position in this same Waler_List, and the cell shows that waler's Name.
                        If Waler_List(i).StartWalerIndex >= 0 Then
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = Waler_List(Waler_List(i).StartWalerIndex).Name
                        Else
                            TableValues(BinaryResources.GetInt(18), ActualRowIndex) = NoWalerValueText
                        End If
                        If Waler_List(i).EndWalerIndex >= 0 Then
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = Waler_List(Waler_List(i).EndWalerIndex).Name
                        Else
                            TableValues(BinaryResources.GetInt(19), ActualRowIndex) = NoWalerValueText
                        End If

                    Next i
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the positions of walers whose WS_Index equals SegmentIndex. The scan runs from
        ''' IStartIndex to Limit inclusive, and a negative IEndIndex means scan to the end of the
        ''' list. Example: with 5 walers, IStartIndex 1 and IEndIndex -1, positions 1 to 4 are
        ''' checked. A Nothing list returns Nothing. No match returns an empty list, so callers can
        ''' tell the two apart.
        ''' </summary>
        Public Shared Function ReturnWalerIndexListAtWallSegmentList(ByRef Wl_List As List(Of Waler), ByRef SegmentIndex As Integer,
                        Optional ByVal IStartIndex As Integer = 0,
                Optional IEndIndex As Integer = -1) As List(Of Integer)
            If Wl_List Is Nothing Then
                Return Nothing
            End If
            Dim Limit As Integer
            Dim Start As Integer
            Start = IStartIndex
            Limit = Wl_List.Count - 1
            If IEndIndex >= 0 Then
                Limit = IEndIndex
            End If

            Dim OutputIndex As New List(Of Integer)
            For i = Start To Limit
                If Wl_List(i).WS_Index = SegmentIndex Then
                    OutputIndex.Add(i)
                End If
            Next
            Return OutputIndex

        End Function
        ''' <summary>
        ''' Uses the same inclusive range rules as the list version but stops at the first matching
        ''' position. Both a Nothing list and no match return -1.
        ''' </summary>
        Public Shared Function ReturnWalerIndexListAtWallSegment(ByRef Wl_List As List(Of Waler), ByRef SegmentIndex As Integer,
                        Optional ByVal IStartIndex As Integer = 0,
                Optional IEndIndex As Integer = -1) As Integer
            If Wl_List Is Nothing Then
                Return -1
            End If
            Dim Limit As Integer
            Dim Start As Integer
            Start = IStartIndex
            Limit = Wl_List.Count - 1
            If IEndIndex >= 0 Then
                Limit = IEndIndex
            End If


            For i = Start To Limit
                If Wl_List(i).WS_Index = SegmentIndex Then
                    Return i
                End If
            Next
            Return -1

        End Function
        ''' <summary>
        ''' Gives every waler its own entry in Wl_SectionList. Each waler that shares its WL_Index
        ''' with another is split off through ExlodeSameWalerList, and the scan repeats until a full
        ''' pass finds every waler unique. A Nothing or empty Wl_List leaves everything unchanged.
        ''' </summary>
        Public Sub Explode_All(ByRef Wl_List As List(Of Waler), ByRef Wl_SectionList As List(Of WaleSectionModule.WaleSection))

            If Wl_List Is Nothing Then
                Exit Sub
            End If
            If Wl_List.Count = 0 Then
                Exit Sub
            End If
            Dim Count As Integer
            Count = Wl_List.Count - 1
            Dim UniqueWaleList(Count) As Boolean
            Dim w As Integer
100:


            For w = 0 To Count
                ' IsUnique is called on the waler at position w itself. This matters because
                ' IsUnique compares against its own instance's WL_Index.
                UniqueWaleList(w) = Wl_List(w).IsUnique(Wl_List, w)
                If UniqueWaleList(w) = False Then
                    ExlodeSameWalerList(w, Wl_List, Wl_SectionList, 0)
                    ' Splitting reassigns WL_Index on other walers, which changes which walers are
                    ' unique. The scan therefore restarts from index 0 instead of continuing with
                    ' results that may be out of date.
                    GoTo 100
                End If
            Next


        End Sub
        ''' <summary>
        ''' Returns False as soon as any entry other than position Index has the same WL_Index as
        ''' the instance this is called on. A single-entry list, or one with no other match, returns
        ''' True. The value of Wl_List(Index) is never read, so the caller chooses which waler to
        ''' compare by choosing the instance.
        ''' </summary>
        Private Function IsUnique(ByRef Wl_List As List(Of Waler), ByRef Index As Integer) As Boolean
            IsUnique = True
            Dim Count As Integer
            Count = Wl_List.Count - 1
            Dim w As Integer
            For w = 0 To Count
                If w <> Index AndAlso Wl_List(w).WL_Index = Me.WL_Index Then
                    IsUnique = False
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Splits a shared section. The waler at Index keeps its original WL_Index, and every other
        ''' waler with that WL_Index and a matching section type gets a fresh clone. Example: walers
        ''' 0, 2 and 5 share section 3, and Wl_SectionList holds 4 entries. Waler 0 keeps 3, waler 2
        ''' gets new entry 4 named incrWale &amp; 4, and waler 5 gets entry 5.
        ''' </summary>
        Private Sub ExlodeSameWalerList(ByRef Index As Integer, ByRef Wl_List As List(Of Waler), ByRef Wl_SectionList As List(Of WaleSectionModule.WaleSection), ByRef SameWalerList_Needs_Retriving As Integer)

            Dim SameWalerList() As Integer
            Dim Index_SectionList As Integer
            Index_SectionList = Wl_List(Index).WL_Index

            ' Only walers whose WalerSectionType equals the last argument are gathered.
            ' Explode_All passes 0.
            ReturnSameWalerIndexes(Index_SectionList, Wl_List, SameWalerList, SameWalerList_Needs_Retriving)
            Dim SectionNewColumnIndex As Integer

            SectionNewColumnIndex = Wl_SectionList.Count - 1


            Dim w As Integer

            For w = 0 To SameWalerList.GetUpperBound(0)
                If SameWalerList(w) <> Index Then
                    SectionNewColumnIndex = SectionNewColumnIndex + 1
                    ' Clones are appended at the end, so entries that already exist keep their
                    ' positions. Every other waler's WL_Index stays valid, and the new entry's
                    ' index is Count - 1 right after the Add.
                    Wl_SectionList.Add(Wl_SectionList(Index_SectionList).Clone)
                    SectionNewColumnIndex = Wl_SectionList.Count - 1
                    Wl_SectionList(SectionNewColumnIndex).Name = gg.lb.incrWale & SectionNewColumnIndex
                    Wl_List(SameWalerList(w)).WL_Index = SectionNewColumnIndex
                End If
            Next
        End Sub

        ''' <summary>
        ''' Collects, in ascending order, the positions of walers whose WL_Index equals
        ''' Index_Section and whose WalerSectionType equals Wl_SectionType. The output is reset to
        ''' Nothing and grows by one slot per match through ReDim Preserve. It stays Nothing when
        ''' nothing matches, which is why OptimizeWaler tests for Nothing before reading its bounds.
        ''' </summary>
        Private Sub ReturnSameWalerIndexes(ByRef Index_Section As Integer, ByRef Wl_List As List(Of Waler),
                                                ByRef SameWalerList() As Integer,
                                                ByRef Wl_SectionType As Integer)

            SameWalerList = Nothing

            Dim ArrayIndex As Integer
            ArrayIndex = -1
            Dim WaleList_Count As Integer
            WaleList_Count = Wl_List.Count - 1

            Dim w As Integer
            For w = 0 To WaleList_Count
                If Wl_List(w).WL_Index = Index_Section And Wl_List(w).WalerSectionType = Wl_SectionType Then
                    ArrayIndex = ArrayIndex + 1
                    ReDim Preserve SameWalerList(ArrayIndex)
                    SameWalerList(ArrayIndex) = w
                End If
            Next w



        End Sub


        Public Sub Explode_ByLength(ByRef Wl_List As List(Of Waler))
            Dim Count As Integer
            Count = Wl_List.Count - 1
            Dim Z_List(Count) As Double
            Dim w As Integer
            For w = 0 To Count

            Next
        End Sub
        ''' <summary>
        ''' Array-based counterpart of ReturnWalerListAtElevation. The reference elevation is taken
        ''' from Wl_List(Index).Z instead of being passed in. Matching positions are returned in
        ''' ascending order, and ElevationWaler stays Nothing when there is no match.
        ''' </summary>
        Public Sub ReturnSameElevationWalerList(ByRef Wl_List() As Waler, ByRef Index As Integer, ByRef ElevationWaler() As Integer)

            ElevationWaler = Nothing

            Dim ArrayIndex As Integer
            Dim Filter As Double
            ArrayIndex = -1
            Filter = BinaryResources.GetDouble(17)
            Dim Elevation As Double
            Elevation = Wl_List(Index).Z

            Dim w As Integer
            For w = 0 To Wl_List.GetUpperBound(0)
                If GeometryHelpers.VAL_IsWithinTolerance(Wl_List(w).Z, Elevation, Filter) = True Then
                    ArrayIndex = ArrayIndex + 1
                    ReDim Preserve ElevationWaler(ArrayIndex)
                    ElevationWaler(ArrayIndex) = w
                End If
            Next w


        End Sub

        ''' <summary>
        ''' Makes all walers at each elevation in ElevationList share one WL_Index. If a waler at
        ''' that level is unique, the level adopts a single existing index. Otherwise the first
        ''' waler's section is checked: if it serves exactly as many walers as the level holds, they
        ''' keep it; if not, it is cloned for this level alone. A Nothing Wl_List or ElevationList
        ''' changes nothing, and levels with no walers are skipped.
        ''' </summary>
        Public Sub Exlode_ByElevations(ByRef Wl_List As List(Of Waler), ByRef ElevationList() As Double, ByRef Wl_SectionList As List(Of WaleSectionModule.WaleSection))
            If Wl_List Is Nothing Then
                Exit Sub
            End If

            If ElevationList Is Nothing Then
                Exit Sub
            End If


            Dim Count As Integer
            Dim ElevationWalerList() As Integer
            Dim ElevationWaler_UniqueList() As Boolean
            Dim e As Integer
            Dim w As Integer
            Dim HasUniqueWaler As Boolean
            Dim UniqueWalerIndex As Integer
            Dim TemporalSectionList() As Integer
            Dim UpperWaler_Count As Integer

            HasUniqueWaler = False
            Dim SectionNewColumnIndex As Integer
            ' Holds the last valid section index. After each Add it is recomputed from the list
            ' count.
            SectionNewColumnIndex = Wl_SectionList.Count - 1

            For e = 0 To ElevationList.GetUpperBound(0)
                ReturnWalerListAtElevation(Wl_List, ElevationWalerList, ElevationList(e))


                If ElevationWalerList IsNot Nothing Then
                    Count = ElevationWalerList.GetUpperBound(0)
                    ReDim ElevationWaler_UniqueList(Count)
                    ' Reset for every elevation so that a unique waler found on an earlier level
                    ' does not decide the current one.
                    HasUniqueWaler = False


                    For w = 0 To Count
                        ' Only the first unique waler at the level is recorded. Exit For stops the
                        ' scan there.
                        ElevationWaler_UniqueList(w) = IsUnique(Wl_List, ElevationWalerList(w))
                        If ElevationWaler_UniqueList(w) = True Then
                            HasUniqueWaler = True
                            UniqueWalerIndex = ElevationWalerList(w)
                            Exit For

                        End If
                    Next


                    If HasUniqueWaler = True Then
                        For w = 0 To Count
                            Wl_List(ElevationWalerList(w)).WL_Index = Wl_List(ElevationWalerList(UniqueWalerIndex)).WL_Index
                        Next
                    Else

                        ' Gathers every waler in the whole list that uses the first level waler's
                        ' section with section type 0. The next test compares this set with the
                        ' level's own waler set.
                        ReturnSameWalerIndexes(Wl_List(ElevationWalerList(0)).WL_Index, Wl_List, TemporalSectionList, 0)

                        ' Upper bounds are compared. Example: 3 walers at this level and a section
                        ' used by 3 walers in total gives 2 = 2, so no clone is made. If 5 walers
                        ' in total use it, the upper bounds 4 and 2 differ and the section is
                        ' cloned.
                        If TemporalSectionList.GetUpperBound(0) = Count Then
                            UpperWaler_Count = Count

                            For w = 0 To UpperWaler_Count
                                Wl_List(ElevationWalerList(w)).WL_Index = Wl_List(ElevationWalerList(UniqueWalerIndex)).WL_Index
                            Next
                        Else
                            SectionNewColumnIndex = SectionNewColumnIndex + 1
                            ' The clone of the first level waler's section is appended and named
                            ' incrWaleElevation & its index. The loop below then points every
                            ' waler at this level to it, so walers on other levels keep the
                            ' original section.
                            Wl_SectionList.Add(Wl_SectionList(Wl_List(ElevationWalerList(0)).WL_Index).Clone)
                            SectionNewColumnIndex = Wl_SectionList.Count - 1
                            Wl_SectionList(SectionNewColumnIndex).Name = gg.lb.incrWaleElevation & SectionNewColumnIndex
                            Wl_List(ElevationWalerList(e)).WL_Index = SectionNewColumnIndex


                            For w = 0 To Count
                                Wl_List(ElevationWalerList(w)).WL_Index = SectionNewColumnIndex
                            Next
                        End If


                    End If
                End If
            Next e

        End Sub

        ''' <summary>
        ''' Fills ElevationWaler with the positions, in ascending order, of walers whose Z matches
        ''' TargetElevation within the tolerance BinaryResources.GetDouble(17). Exlode_ByElevations
        ''' calls it once per elevation. ElevationWaler is reset and stays Nothing when no waler
        ''' matches.
        ''' </summary>
        Public Sub ReturnWalerListAtElevation(ByRef Wl_List As List(Of Waler), ByRef ElevationWaler() As Integer, ByRef TargetElevation As Double)

            ElevationWaler = Nothing

            Dim ArrayIndex As Integer
            Dim Filter As Double
            ArrayIndex = -1
            Filter = BinaryResources.GetDouble(17)
            Dim w As Integer
            For w = 0 To Wl_List.Count - 1
                If GeometryHelpers.VAL_IsWithinTolerance(Wl_List(w).Z, TargetElevation, Filter) = True Then
                    ArrayIndex = ArrayIndex + 1
                    ReDim Preserve ElevationWaler(ArrayIndex)
                    ElevationWaler(ArrayIndex) = w
                End If
            Next w


        End Sub

        ''' <summary>
        ''' Runs OptimizeWaler once for each group of FixityFree walers that share a section.
        ''' IsOptimized marks a whole group as done after one of its members has been handled. Any
        ''' exception is caught and shown in a message box titled with the application title plus "
        ''' Optimize Walers", so the caller gets no exception. An empty list returns at once.
        ''' </summary>
        Public Sub OptimizeWalers(ByRef Wl_List As List(Of Waler),
                                  ByRef WP_List As List(Of WaleSectionModule.WaleSection), ByRef Analysis As RedesignHelpers.RedesignSettings, ByRef FEResults_Phase As SummaryTableBuilder.DesignSection, ByRef S As CountryLookup.ProjectModel)
            Try
                If Wl_List.Count = 0 Then Exit Sub

                Dim Count As Integer
                Count = Wl_List.Count - 1
                Dim IsOptimized(Count) As Boolean
                Dim SameSection_List(Count, Count) As Boolean
                Dim AreSameWalers() As Integer

                Dim w As Integer
                For w = 0 To Count
                    AreSameWalers = Nothing


                    If Wl_List(w).WalerSectionType = Waler.FixityFree Then
                        Wl_List(w).ReturnSameWalerIndexes(Wl_List(w).WL_Index, Wl_List, AreSameWalers, 0)


                        Dim SameWaler As Integer
                        Dim AreSameWaler As Integer
                        For SameWaler = 0 To AreSameWalers.GetUpperBound(0)
                            AreSameWaler = AreSameWalers(SameWaler)

                            SameSection_List(w, AreSameWaler) = True
                        Next SameWaler

                    End If
                Next w

                Dim j As Integer

                ' Within a pass, the first waler of a group that is not yet marked drives that
                ' group's redesign. The rest of the group is then marked and skipped.
                For w = 0 To Count
                    For j = 0 To Count
                        If IsOptimized(j) = False Then
                            If Wl_List(j).WalerSectionType = Waler.FixityFree Then
                                Wl_List(j).OptimizeWaler(Wl_List, WP_List, j, Analysis, FEResults_Phase, S)
                                IsOptimized(j) = True
                                ' The group is gathered again using the waler's WL_Index as it
                                ' stands after OptimizeWaler, which may have reassigned it. Every
                                ' waler found is marked so that the same section is not redesigned
                                ' a second time.
                                Wl_List(j).ReturnSameWalerIndexes(Wl_List(j).WL_Index, Wl_List, AreSameWalers, 0)

                                Dim k As Integer
                                For k = 0 To AreSameWalers.GetUpperBound(0)
                                    IsOptimized(AreSameWalers(k)) = True
                                Next


                            End If
                        End If
                    Next j
                Next w
            Catch ex As Exception
                MsgBox(ex.ToString, vbOKOnly, UnitConversions.AppTitle & " Optimize Walers")
            End Try
        End Sub

        ''' <summary>
        ''' Redesigns the section shared by waler j and every waler of the same section type that
        ''' uses it. The waler with the largest StressCheckMax in that group drives the redesign.
        ''' Returns False for FixityPinned walers and True when no group is found. Otherwise it
        ''' returns the Boolean produced by the per-waler optimization.
        ''' </summary>
        Public Function OptimizeWaler( _
                                        ByRef Wl_List As List(Of Waler),
                                        ByRef WP_List As List(Of WaleSectionModule.WaleSection),
                                        ByRef j As Integer,
                                      ByRef Analysis As RedesignHelpers.RedesignSettings, ByRef FEResults_Phase As SummaryTableBuilder.DesignSection, ByRef S As CountryLookup.ProjectModel) As Boolean

            Dim IsSteelWaler As Boolean


            OptimizeWaler = False
            If (Wl_List(j).WalerSectionType) = Waler.FixityPinned Then Exit Function

            Dim RawWalerIndex As Integer
            RawWalerIndex = Wl_List(j).WL_Index

            Dim AreSameWaler() As Integer
            ' The section type is part of the match, so walers that share WL_Index but have a
            ' different WalerSectionType are left out of the group.
            Wl_List(j).ReturnSameWalerIndexes(RawWalerIndex, Wl_List, AreSameWaler, Wl_List(j).WalerSectionType)

            If AreSameWaler Is Nothing Then
                OptimizeWaler = True
                Exit Function
            End If


            'Retrieve Maximum Waler Results
            Dim MaximusValues() As Double
            Dim AreSameWalerUpperBound As Integer
            AreSameWalerUpperBound = AreSameWaler.GetUpperBound(0)
            ReDim MaximusValues(AreSameWalerUpperBound)
            Dim MaximumValue As Double
            Dim MaximusWalerIndex As Integer

            ' Picks the governing waler. MaximumValue starts at 0 and the test is a strict
            ' greater-than, so ties keep the earlier waler, and a group whose values are all 0 or
            ' below keeps AreSameWaler(0). Example: values 0.8, 1.2 and 1.2 on walers 4, 7 and 9
            ' select waler 7.
            Dim WalerIndex As Integer
            MaximusWalerIndex = AreSameWaler(0)
            For WalerIndex = 0 To AreSameWalerUpperBound
                MaximusValues(WalerIndex) = Wl_List(AreSameWaler(WalerIndex)).Results.StressCheckMax
                If MaximusValues(WalerIndex) > MaximumValue Then
                    MaximusWalerIndex = AreSameWaler(WalerIndex)
                    MaximumValue = MaximusValues(WalerIndex)
                End If
            Next

            ' For FixityFree walers, the governing waler's own OptimizeWaler overload gets
            ' WP_List(RawWalerIndex). That is the section as indexed before the call, together
            ' with the steel code index of S.DesignSections(0) and the redesign limits from
            ' Analysis. Its Boolean result becomes this function's result.
            Select Case Wl_List(j).WalerSectionType
                Case Waler.FixityFree
                    Dim SteelCodeIndex As Integer
                    SteelCodeIndex = S.DesignSections(0).SteelCodeIndex


                    IsSteelWaler = Wl_List(MaximusWalerIndex).OptimizeWaler(MaximusWalerIndex,
                                                          WP_List(RawWalerIndex),
                                                          SteelCodeIndex,
                                                          Analysis.STR_KeepSame,
                                                          Analysis.STR_KeepSame,
                                                         Analysis.STR_Dplus,
                                                         Analysis.STR_Dminus,
                                                         Analysis.STR_DPmin,
                                                         Analysis.STR_DPmax,
                                                         Analysis.STR_DPs,
                                                         Analysis.STR_Tpmax,
                                                         Analysis.STR_Tpmin,
                                                         Analysis.STR_TP_DT,
                                    FEResults_Phase, S)

                Case Waler.FixityPinned
                    Dim NewIndex As Integer
                    NewIndex = Wl_List(MaximusWalerIndex).OptimizeWalerTimber(MaximusWalerIndex, S.Bearings(Wl_List(MaximusWalerIndex).WL_Index), FEResults_Phase.ConcCodeUlt, FEResults_Phase, S)
                    If NewIndex >= 0 Then

                        IsSteelWaler = True
                        Dim i As Integer
                        For i = 0 To AreSameWalerUpperBound
                            Wl_List(i).WL_Index = NewIndex
                        Next
                    End If
            End Select

            OptimizeWaler = IsSteelWaler

        End Function

    End Class
End Module
