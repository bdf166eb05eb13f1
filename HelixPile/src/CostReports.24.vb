' Builds two text tables of per-stage cost figures for display. Each table is a two-dimensional
' String array that the caller passes in by reference and that is reallocated here. Rows are
' quantities or costs and columns are stages. Column 0 holds row labels, then the stages follow in
' list order, with values read from each stage's PileLayerData factors and rounded. Labels get a
' currency tag from base_stage.CUR.DES and a length unit chosen by the project's UnitSystem. The
' excavation table also appends a totals column, while the waler table uses column 1 for unit
' labels.
Partial Module CostReports

    Public Sub Cost_PrepareExcavationCostTableAllStages(ByRef str(,) As String, ByRef lst As List(Of StageListHelpers.StageSettings),
                                               ByRef base_stage As CostInputs,
                                               ByRef Unit_ As ProjectInfoHelper.ProjectInfo2, ByRef IsGrouted As Boolean)
        ' Index of the last stage. Stage s is written to column s + 1, and the totals column
        ' follows at excavationSupport + 2.
        Dim excavationSupport = lst.Count - 1
        ' For example, three stages give str(22, 4): 23 rows, with labels in column 0, stages in
        ' columns 1 to 3 and totals in column 4. ReDim discards whatever array the caller passed.
        ReDim str(22, excavationSupport + 2)
        Dim s As Integer
        Dim lenUnit As String
        ' Currency tag in parentheses with a trailing space, appended to every cost label.
        Dim stage_des As String = "(" & base_stage.CUR.DES & ") "
        Dim index As Integer
        Dim vall As Object()
        ' UnitSystem 0 labels lengths in centimetres, and every other value falls to millimetres.
        Select Case (Unit_.UnitSystem)
            Case 0
                lenUnit = "(cm)"
            Case Else
                lenUnit = "(mm)"
        End Select

        str(0, 0) = "Stage Name"
        ' IsGrouted changes only the row labels. The values loop below fills rows 1 to 22 from the
        ' same factors in either case, so any label change here must be matched against that
        ' loop's row mapping.
        If Not IsGrouted Then
            str(1, 0) = "Bolt L" & ChrW(772)
            str(2, 0) = "Bolt S" & ChrW(772) & ChrW(772)

            ' ``````````````````````` Notation of Primary Support 
            str(3, 0) = "Bolt L(cm/m" & ChrW(178) & ")" & lenUnit
            str(4, 0) = "Thickness(mm)" & lenUnit
            str(5, 0) = "Fiber L(kg/m" & ChrW(179) & ")" & lenUnit

            str(6, 0) = "Bolt Cost" & stage_des
            str(7, 0) = "Fiber Cost" & stage_des

            ' ``````````````````````` Notation of Final Support 

            str(8, 0) = "Final Steel Cost" & stage_des
            str(9, 0) = "Final Bolt Cost" & stage_des
            str(10, 0) = "Final Fiber Cost" & stage_des
            str(11, 0) = "Final Lattice Cost" & stage_des
            str(12, 0) = "Final Wire Mesh Cost" & stage_des

            str(13, 0) = "Final Concrete Cost" & stage_des

            ' ``````````````````````` Notation of rock bridge ``````
            str(14, 0) = "Rock Bridge L(m)" & lenUnit
            str(15, 0) = "Rock Bridge Cost" & stage_des


            ' ``````````````````````` Notation of Excavation Condfition
            str(16, 0) = "Excavation Method Cost" & stage_des
            str(17, 0) = "Advancing L" & lenUnit
            ' Rows 18 to 22 carry only a unit or currency tag as their label.
            str(18, 0) = "" & stage_des
            str(19, 0) = "" & stage_des
            str(20, 0) = "" & lenUnit
            str(21, 0) = "" & stage_des
            str(22, 0) = "" & stage_des

        Else
            str(1, 0) = "Wall Thickness"
            str(2, 0) = "Bolt L" & ChrW(772)

            ' ``````````````````````` Notation of Primary Support 
            str(3, 0) = "Bolt L(cm/m" & ChrW(178) & ")" & lenUnit
            str(4, 0) = "Lattice Bar L(m/m" & ChrW(178) & ")" & lenUnit
            str(5, 0) = "Wire Mesh L(m/m" & ChrW(178) & ")" & lenUnit

            str(6, 0) = "Primary Cost" & stage_des

            ' ``````````````````````` Notation of Final Support 
            str(7, 0) = "Bolt Cost" & stage_des
            str(8, 0) = "Final Steel Cost" & stage_des
            str(9, 0) = "Final Concrete Cost" & stage_des

            ' ``````````````````````` Notation of rock bridge ``````
            str(10, 0) = "Rock Bridge L(m)" & stage_des
            str(11, 0) = "Rock Bridge Cost" & stage_des


            ' ``````````````````````` Notation of Excavation Condfition
            str(12, 0) = "Excavation Method Cost" & stage_des
            str(13, 0) = "Advancing L" & stage_des
            str(14, 0) = "" & lenUnit
            str(15, 0) = "" & stage_des
            str(16, 0) = "" & stage_des
            str(17, 0) = "" & lenUnit
            str(18, 0) = "" & stage_des
            str(19, 0) = "" & stage_des
            str(20, 0) = "" & lenUnit
            str(21, 0) = "" & stage_des
            str(22, 0) = "" & stage_des
        End If


        For s = 0 To excavationSupport
            index = s + 1
            str(0, index) = lst(s).Name

            ' An inactive stage keeps its name but shows a dash in every value row. Its factors
            ' still feed the totals below.
            If lst(s).IsActive = True Then
                ' Math.Round returns a Double that is converted to text when stored in the String
                ' array. Rows 1 and 2 keep no decimals, and the rest keep one.
                str(1, index) = Math.Round(lst(s).PileLayerData.Factor75, 0)
                str(2, index) = Math.Round(lst(s).PileLayerData.Factor84, 0)

                ' ``````````````````````` Notation of Primary Support 

                str(3, index) = Math.Round(lst(s).PileLayerData.Factor93,
                                          1)
                str(4, index) = Math.Round(lst(s).PileLayerData.Factor96,
                                            1)
                str(5, index) = Math.Round(lst(s).PileLayerData.Factor94, 1)

                str(6, index) = Math.Round(lst(s).PileLayerData.Factor85,
                                            1)
                str(7, index) = Math.Round(lst(s).PileLayerData.Factor76,
                                            1)

                ' ``````````````````````` Notation of Final Support 

                str(8, index) = Math.Round(lst(s).PileLayerData.Factor90,
                                            1)
                str(9, index) = Math.Round(lst(s).PileLayerData.Factor81,
                                            1)
                str(10, index) = Math.Round(lst(s).PileLayerData.Factor86, 1)
                str(11, index) = Math.Round(lst(s).PileLayerData.Factor87, 1)
                str(12, index) = Math.Round(lst(s).PileLayerData.Factor88, 1)
                str(13, index) = Math.Round(lst(s).PileLayerData.Factor77, 1)

                ' ``````````````````````` Notation of rock bridge ``````

                str(14, index) = Math.Round(lst(s).PileLayerData.Factor95, 1)
                str(15, index) = Math.Round(lst(s).PileLayerData.Factor89, 1)

                ' ``````````````````````` Notation of Excavation Condfition
                str(16, index) = Math.Round(lst(s).PileLayerData.Factor80, 1)
                str(17, index) = Math.Round(lst(s).PileLayerData.Factor97, 1)
                str(18, index) = Math.Round(lst(s).PileLayerData.Factor91, 1)
                str(19, index) = Math.Round(lst(s).PileLayerData.Factor82, 1)
                str(20, index) = Math.Round(lst(s).PileLayerData.Factor98, 1)
                str(21, index) = Math.Round(lst(s).PileLayerData.Factor92, 1)
                str(22, index) = Math.Round(lst(s).PileLayerData.Factor83, 1)
            Else
                ' The loop runs to the array's row bound of 22, so it covers every value row and
                ' leaves the name in row 0 untouched.
                For i = 1 To str.GetUpperBound(0)
                    str(i, index) = "-"
                Next
            End If

        Next

        ' vall is indexed like the rows of str. Element 0 stays unused because the totals loop
        ' starts at row 1.
        ReDim vall(str.GetUpperBound(0))

        ' Rows 1, 7, 9, 13, 16, 19 and 22 take the last stage's value rather than a sum, whether
        ' or not that stage is active. At least one stage is required, because with an empty list
        ' s is -1 and lst(-1) throws.
        s = excavationSupport
        vall(1) = lst(s).PileLayerData.Factor75
        vall(7) = lst(s).PileLayerData.Factor76
        vall(9) = lst(s).PileLayerData.Factor81
        vall(13) = lst(s).PileLayerData.Factor77
        vall(16) = lst(s).PileLayerData.Factor80
        vall(19) = lst(s).PileLayerData.Factor82
        vall(22) = lst(s).PileLayerData.Factor83

        ' Every other row adds up all stages, inactive ones included. The Object elements start as
        ' Nothing, which late-bound addition treats as zero on the first pass.
        For s = 0 To excavationSupport
            vall(2) += lst(s).PileLayerData.Factor84
            vall(3) += lst(s).PileLayerData.Factor93
            vall(4) += lst(s).PileLayerData.Factor96
            vall(5) += lst(s).PileLayerData.Factor94
            vall(6) += lst(s).PileLayerData.Factor85
            vall(8) += lst(s).PileLayerData.Factor90
            vall(10) += lst(s).PileLayerData.Factor86
            vall(11) += lst(s).PileLayerData.Factor87
            vall(12) += lst(s).PileLayerData.Factor88
            vall(14) += lst(s).PileLayerData.Factor95
            vall(15) += lst(s).PileLayerData.Factor89
            vall(17) += lst(s).PileLayerData.Factor97
            vall(18) += lst(s).PileLayerData.Factor91
            vall(20) += lst(s).PileLayerData.Factor98
            vall(21) += lst(s).PileLayerData.Factor92
        Next

        index = excavationSupport + 2
        str(0, index) = "Total Cost/Stage"

        For i = 1 To str.GetUpperBound(0)
            ' Totals are rounded to whole numbers. For example, stage values 3.4 and 5.3 in row 2
            ' sum to 8.7 and show as 9.
            str(i, index) = Math.Round(vall(i), 0)

        Next

    End Sub
    ''' <summary>
    ''' Builds the waler cost table. Rows 0 to 6 have fixed headers, column 1 holds each row's unit
    ''' or currency tag, and stage i fills column i + 2. Unlike the excavation table, there is no
    ''' totals column and no active-stage check, so every stage shows its figures.
    ''' </summary>
    Public Sub Cost_PrepareWalerCostTableAllStages(ByRef str(,) As String, ByRef lst As List(Of StageListHelpers.StageSettings),
                                       ByRef base_stage As CostInputs,
                                       ByRef Unit_ As ProjectInfoHelper.ProjectInfo2, ByRef IsGrouted As Boolean)
        Dim index As Integer
        Dim excavationSupport = lst.Count - 1
        ' Three stages give str(6, 4): headers in column 0, tags in column 1 and stages in columns
        ' 2 to 4. An empty list leaves only those two columns, because the stage loop does not
        ' run.
        ReDim str(6, excavationSupport + 2)
        Dim lenUnit, areaUnit As String
        Dim stage_des As String = "(" & base_stage.CUR.DES & ") "
        Select Case (Unit_.UnitSystem)
            Case 0
                lenUnit = "(cm)"
                areaUnit = "(m2)"
            Case Else
                lenUnit = "(mm)"
                areaUnit = "(m2)"

        End Select
        index = 0
        str(0, index) = "Stage Name"
        str(1, index) = "Length of Pile "
        str(2, index) = "Length of Strut"
        str(3, index) = "Cross Section "
        str(4, index) = "Steel Cost"
        str(5, index) = "Buckling Cost"
        str(6, index) = "Total Cost"
        index = 1
        str(0, index) = ""

        ' Rows 1 to 3 are tagged with the currency, rows 4 and 6 with the area unit, and row 5
        ' with the length unit.
        str(1, index) = stage_des
        str(2, index) = stage_des
        str(3, index) = stage_des
        str(4, index) = areaUnit
        str(5, index) = lenUnit
        str(6, index) = areaUnit


        For i = 0 To excavationSupport

            index = i + 2
            str(0, index) = lst(i).Name

            ' Rows 1, 2, 3 and 6 are rounded to whole numbers, and rows 4 and 5 to one decimal,
            ' each converted to text on assignment.
            str(1, index) = Math.Round(lst(i).PileLayerData.Factor68,
                                       0)
            str(2, index) = Math.Round(lst(i).PileLayerData.Factor69,
                                       0)
            str(3, index) = Math.Round(lst(i).PileLayerData.Factor70,
                                       0)
            str(4, index) = Math.Round(lst(i).PileLayerData.Factor71,
                                        1)
            str(5, index) = Math.Round(lst(i).PileLayerData.Factor72,
                                        1)
            str(6, index) = Math.Round(lst(i).PileLayerData.Factor73,
                                        0)

        Next
    End Sub

End Module
