Imports System.Math

Partial Module CodeTables
    Partial Public Class PileModel
        Public Const IndexNone As Integer = 0
        Public Const ColumnTwo As Integer = 2
        Public Const IndexQuaternary As Integer = 0
        Public Const ColumnFour As Integer = 4
        Public Const ColumnFive As Integer = 5

        '-------------------------------------
        'PUBLIC SUB DEFINITIONS
        '-------------------------------------
        Public Sub GenerateSummaryTableAllStagesNHUltimate(ByRef CompiledData(,) As String, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadingStage As Integer) 'helical 
            'Columns labels
            Dim i As Integer
            ' Builds a text grid. Column 0 holds each row's title, column 1 a type tag and column
            ' 2 a description carrying the safety factor. Stage values start at column 3, one
            ' column per stage, so stage index i lands in column i + 3.
            Dim cl As Integer
            ' Number of extra rows that the ReDim below adds to the base row bound.
            Dim MaxDimArray As Integer
            Dim j As Integer
            Dim k As Integer

            ' cl is an upper bound, not a count. With three stages it is 2, the ReDim makes
            ' columns 0 to 5, and the stages fill columns 3, 4 and 5.
            cl = IsActive.GetUpperBound(0)

            ' ReDim throws away whatever CompiledData held. Because the parameter is ByRef, the
            ' caller gets the new array. The row bound 3 + MaxDimArray covers the header row plus
            ' result rows 1 to 3.
            ReDim CompiledData(3 + MaxDimArray, cl + 3)

            CompiledData(0, 0) = "Stage name"
            CompiledData(0, 1) = "Type"
            CompiledData(0, 2) = "Loads"

            j = 1

            CompiledData(j, 0) = "Hel. anchored"
            CompiledData(j, 1) = "-"
            ' The description reads SafetyFactor from GeneralInfo at call time, so the text shows
            ' "n=" followed by whatever factor is current when the table is built.
            CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout geometry)"

            j = 2

            CompiledData(j, 0) = "Hel. anchored"
            CompiledData(j, 1) = "-"
            CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout settlement)"

            j = 3

            CompiledData(j, 0) = "Hel. anchored"
            CompiledData(j, 1) = "F.S."
            CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from allowable stress)"

            ' MaxCap gates both the extra label rows and the extra value rows below. The two
            ' blocks use the same row numbers, so a row added to one must be added to the other.
            Dim MaxCap As Boolean

            If MaxCap = True Then
                j = 4

                CompiledData(j, 0) = "Hel. anchored"
                CompiledData(j, 1) = "-"
                CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout geometry)"

                j = 5

                CompiledData(j, 0) = "e(Pgeo/Pstr|F.S.)"
                CompiledData(j, 1) = "-"
                ' These rows show DesignExponent instead of SafetyFactor, because they hold the
                ' depth where two capacity curves meet rather than a capacity.
                CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().DesignExponent & " (Depth of intersection of capacity curves)"

                j = 6

                CompiledData(j, 0) = "Hel. anchored"
                CompiledData(j, 1) = "-"
                CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout settlement)"


                j = 7

                CompiledData(j, 0) = "e(Psett/Pstr|F.S.)"
                CompiledData(j, 1) = "-"
                CompiledData(j, 2) = "n=" & CountryLookup.GeneralInfo().DesignExponent & " (Depth of intersection of capacity curves)"

            End If

            'load values
            For i = 0 To cl
                ' k skips the three label columns. Stage 0 goes to column 3, stage 1 to column 4,
                ' and so on.
                k = i + 3
                CompiledData(0, k) = designSection.Stages(i).Name
                j = 1
                ' Math.Round returns a Double, which becomes text when stored in the String array.
                ' RoundingDigits from the project settings controls every force cell. Row 1 takes
                ' PultGEO, row 2 the v array and row 3 PultSTR, all for stage i of the anchor
                ' picked by LoadingStage.
                CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.PultGEO(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                j = 2
                CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.v(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                j = 3
                CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.PultSTR(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                If MaxCap = True Then
                    ' Only a stage whose StageResults entry has a positive PultGEO gets these rows
                    ' filled. Other stages leave those cells Nothing, and a reader of the table
                    ' must treat Nothing as blank.
                    If designSection.Anchors3(LoadingStage).Results.StageResults(i).PultGEO > 0 Then
                        j = 4
                        CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                        j = 5
                        ' OelValue and ForceArray are rounded with RatioDigits, not
                        ' RoundingDigits, so they keep their own precision setting.
                        CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).OelValue, CountryLookup.Project3D.GeneralInfo.RatioDigits)

                        j = 6
                        CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                        j = 7
                        CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).ForceArray, CountryLookup.Project3D.GeneralInfo.RatioDigits)
                    End If
                End If

            Next i
        End Sub

        Public Sub GenerateSummaryTableAllStagesNH(ByRef CompiledData(,) As String, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadingStage As Integer) 'helical 
            'Columns labels
            Dim i As Integer
            ' cl sets the number of stage columns, and MaxDimArray the number of optional rows
            ' added by the maximum-capacity block.
            Dim cl As Integer
            Dim MaxDimArray As Integer
            Dim j As Integer
            Dim r As Integer
            Dim MaxCap As Boolean

            ' cl comes from this class's IsActive, while the pre-scan below uses the bound of the
            ' anchor's Pile.IsActive. The two arrays index the same stages.
            cl = IsActive.GetUpperBound(0)
            ' Pre-scan for the optional block. At the first stage whose StageResults PallGEO is
            ' positive, MaxCap turns on and MaxDimArray becomes 4, which grows the table from rows
            ' 0–5 to rows 0–9. If StageResults is Nothing the scan is skipped and the table keeps
            ' six rows.
            If Not designSection.Anchors3(LoadingStage).Results.StageResults Is Nothing Then
                For i = 0 To designSection.Anchors3(LoadingStage).Pile.IsActive.GetUpperBound(0)
                    If designSection.Anchors3(LoadingStage).Results.StageResults(i).PallGEO > 0 Then
                        MaxCap = True
                        MaxDimArray = 4
                        Exit For
                    End If
                Next i
            End If


            ' Rows 0 to 5 + MaxDimArray, columns 0 to cl + 3. For example, cl = 4 with MaxCap on
            ' gives a 10 by 8 grid.
            ReDim CompiledData(5 + MaxDimArray, cl + 3)

            CompiledData(0, 0) = "Stage name"
            CompiledData(0, 1) = "Type"
            CompiledData(0, 2) = "Loads"

            ' Rows 1 and 2 hold the bearing results and rows 3 to 5 the transverse results. The
            ' value loop writes to these same row numbers, so labels and values must move
            ' together.
            CompiledData(1, 0) = "Bearing unit"
            CompiledData(1, 1) = "-"
            CompiledData(1, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout geometry/bearing capacities, i.e., axial resistance)"

            CompiledData(2, 0) = "Bearing unit"
            CompiledData(2, 1) = "-"
            CompiledData(2, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout settlement, i.e., bearing settlement)"

            CompiledData(3, 0) = "Trans. load capacity."
            CompiledData(3, 1) = "-"
            CompiledData(3, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from lateral bearing capacities)"

            CompiledData(4, 0) = "Trans. load capacity."
            CompiledData(4, 1) = "-"
            CompiledData(4, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from allowable lateral deformation)"

            CompiledData(5, 0) = "Trans. load capacity."
            CompiledData(5, 1) = "-"
            CompiledData(5, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (combined)"


            ' Rows 6 to 9 exist only when MaxDimArray was raised to 4, so these labels are written
            ' only under the same MaxCap flag.
            If MaxCap = True Then
                CompiledData(6, 0) = "Anchor segmented"
                CompiledData(6, 1) = "-"
                CompiledData(6, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout geometry/bearing capacities, i.e., axial resistance)"

                CompiledData(7, 0) = "Anchor segmented"
                CompiledData(7, 1) = "e(Pgeo/Pstrength|F.S.)"
                CompiledData(7, 2) = "n=" & CountryLookup.GeneralInfo().DesignExponent & " (Depth of intersection of capacity curves)"

                CompiledData(8, 0) = "Anchor segmented"
                CompiledData(8, 1) = "-"
                CompiledData(8, 2) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout settlement, i.e., bearing settlement)"

                CompiledData(9, 0) = "Anchor segmented"
                CompiledData(9, 1) = "e(Psett/Pstrength|F.S.)"
                CompiledData(9, 2) = "n=" & CountryLookup.GeneralInfo().DesignExponent & " (Depth of intersection of capacity curves)"

            End If

            'load values
            For i = 0 To cl
                ' r is the stage column, offset by the three label columns.
                r = i + 3
                CompiledData(0, r) = designSection.Stages(i).Name

                'geotechnical  failure
                j = 1
                ' Row 1 keeps only the positive part of AxialPrimary. A load of -12.4 prints as 0,
                ' and 35.2 stays 35.2.
                CompiledData(j, r) = Math.Round(Math.Max(designSection.Anchors3(LoadingStage).MyLoads.AxialPrimary(i), 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                j = 2
                ' Row 2 keeps only the negative part of AxialSecondary and shows it as a
                ' magnitude. A load of -7.25 prints as 7.25, and +3 prints as 0.
                CompiledData(j, r) = Math.Round(Math.Abs(Math.Min(designSection.Anchors3(LoadingStage).MyLoads.AxialSecondary(i), 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                j = 3
                ' Row 3 takes PallGEO, row 4 the u array and row 5 PallSTR for the same stage.
                CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.PallGEO(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                j = 4
                CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.u(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                j = 5
                CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.PallSTR(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                If MaxCap = True Then
                    ' Even with MaxCap on, a stage whose StageResults PultGEO is not positive
                    ' leaves rows 6 to 9 of its column as Nothing.
                    If designSection.Anchors3(LoadingStage).Results.StageResults(i).PultGEO > 0 Then
                        j = 6
                        CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                        j = 7
                        ' OelValue and ForceArray use RatioDigits, the other cells RoundingDigits.
                        CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).OelValue, CountryLookup.Project3D.GeneralInfo.RatioDigits)

                        j = 8
                        CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                        j = 9
                        CompiledData(j, r) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(i).ForceArray, CountryLookup.Project3D.GeneralInfo.RatioDigits)
                    End If
                End If

            Next i
        End Sub

        Public Sub GenerateSummaryCriticalStage(ByRef CompiledData(,) As String, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadingStage As Integer) 'helical 
            'Columns labels
            Dim j As Integer
            ' cl is fixed at 0, so the table has a single value column (3) after the three label
            ' columns.
            Dim cl As Integer

            cl = 0

            ' Rows 0 to 8: the header row, five capacity rows and three structural-check rows.
            ReDim CompiledData(8, cl + 3)

            CompiledData(0, 0) = "Hel. anch. name"
            CompiledData(0, 1) = "Type"
            CompiledData(0, 2) = "Loads"

            j = 1

            CompiledData(j, 0) = "Hel. anch. segment"
            CompiledData(j, 1) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from geotechnical failure)"
            ' Column 2 names the stage that supplied each value, for example "Case 4" when
            ' CriticalCompressionStage is 4. The rows draw on three different stage indices.
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.CriticalCompressionStage

            j = 2

            CompiledData(j, 0) = "Hel. anch. segment"
            CompiledData(j, 1) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from structural failure)"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.CriticalTensionStage

            j = 3

            CompiledData(j, 0) = "Hel. anch. segment"
            CompiledData(j, 1) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from pullout settlement)"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.CriticalCompressionStage

            j = 4

            CompiledData(j, 0) = "Trans. load capacity"
            CompiledData(j, 1) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from allowable deformation)"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.CriticalTensionStage

            j = 5

            CompiledData(j, 0) = "Trans. load capacity"
            CompiledData(j, 1) = "n=" & CountryLookup.GeneralInfo().SafetyFactor & " (from lateral bearing capacities)"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.StressCheckMaxIndex

            ' j continues counting from 5, so the structural rows land at 6, 7 and 8. Inserting a
            ' row above this point shifts all three.
            j = j + 1

            CompiledData(j, 0) = "Check Structural capacity"
            CompiledData(j, 1) = "F.S"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.StressCheckMaxIndex

            j = j + 1

            CompiledData(j, 0) = "Check Structural capacity"
            CompiledData(j, 1) = "Deg"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.StressCheckMaxIndex

            j = j + 1

            CompiledData(j, 0) = "Check Structural capacity"
            CompiledData(j, 1) = "in"
            CompiledData(j, 2) = "Case " & designSection.Anchors3(LoadingStage).Results.CriticalStructuralIndex


            ' Three stage indices feed the value column. i (StressCheckMaxIndex) supplies the
            ' stage name and PallSTR, MaxL the compression-related rows, and MaxLt the
            ' tension-related rows. Each must be a valid index into Stages and into the per-stage
            ' result arrays.
            Dim i As Integer = designSection.Anchors3(LoadingStage).Results.StressCheckMaxIndex
            Dim MaxL As Integer = designSection.Anchors3(LoadingStage).Results.CriticalCompressionStage
            Dim MaxLt As Integer = designSection.Anchors3(LoadingStage).Results.CriticalTensionStage

            Dim k As Integer = 3

            CompiledData(0, k) = designSection.Stages(i).Name
            j = 1
            ' Same clipping as the all-stages table: only the positive part of the primary load
            ' and the magnitude of the negative part of the secondary load are shown.
            CompiledData(j, k) = Math.Round(Math.Max(designSection.Anchors3(LoadingStage).MyLoads.AxialPrimary(MaxL), 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            j = 2
            CompiledData(j, k) = Math.Round(Math.Abs(Math.Min(designSection.Anchors3(LoadingStage).MyLoads.AxialSecondary(MaxLt), 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            j = 3
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.PallGEO(MaxL), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

            ' The first group uses And, so both of its tests run. AndAlso then skips the
            ' StageResults(MaxL) lookups whenever that group is False, which keeps a Nothing
            ' StageResults from being indexed. When the settlement-based PallGEO is positive and
            ' below the geometric one, it replaces row 3. For example, with PallGEO(MaxL) = 120
            ' and StageResults(MaxL).PallGEO = 95 the cell shows 95, but with 130 it stays 120.
            If (Not designSection.Anchors3(LoadingStage).Results.StageResults Is Nothing And designSection.Stages(MaxL).GeneralInfo.DefineCapFromSettlement) AndAlso (designSection.Anchors3(LoadingStage).Results.StageResults(MaxL).PallGEO > 0 And designSection.Anchors3(LoadingStage).Results.StageResults(MaxL).PallGEO < designSection.Anchors3(LoadingStage).Results.PallGEO(MaxL)) Then
                CompiledData(3, 0) = "Hel. anch. settlement"
                ' j is still 3 here, so this overwrites the row-3 value written just above, and
                ' the label change in column 0 marks the switch.
                CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StageResults(MaxL).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            End If

            j = 4
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.u(MaxLt), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

            j = 5
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.PallSTR(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

            j = j + 1
            ' The structural-check rows round to a fixed 3 decimals rather than to the project
            ' digit settings.
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.StressCheckMax, 3)

            j = j + 1
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.CriticalStructural, 3)

            j = j + 1
            CompiledData(j, k) = Math.Round(designSection.Anchors3(LoadingStage).Results.CriticalCompression, 3)

        End Sub

    End Class
End Module
