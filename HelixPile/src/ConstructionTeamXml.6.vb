Partial Friend Module ConstructionTeamXml
    ''' <summary>
    ''' Fills dset with one row per crew line of a ';'-separated text file and binds it to
    ''' MyDataGrid. The whole file is read into Vett with its lines joined by Chr(13). The first
    ''' line's fields go into the local temp_equip. Then Crew_From_String parses each later line in
    ''' turn, moving Start forward by reference, and Crews_ADD_WorkRow turns each crew into a row.
    ''' </summary>
    Public Sub Open_Default_Crew(ByRef dset As System.Data.DataTable, ByRef MyDataGrid As System.Windows.Forms.DataGrid, ByVal file_to_open As String, ByRef EQUIPMENT As CostReports.Currency, ByRef idx_unit As Integer, ByRef AType As CountryLookup.ProjectModel)
        Dim flr As Integer
        Dim temp_equip As CostReports.Currency
        Dim A As Crew
        Dim Vett As String = ""
        Dim FilName As String = ""
        FilName = file_to_open
        ' BeginLoadData suspends notifications, index upkeep and constraints until EndLoadData
        ' below. Clearing the rows first means the table ends up holding only this file's crews.
        dset.BeginLoadData()
        dset.Rows.Clear()
        Try

            ' The file is always opened under file number 1.
            Dim fileNum As Integer = 1
            Try
                FileOpen(fileNum, FilName, OpenMode.Input)
            Catch ex As Exception
                ' If the first open fails, file number 1 is closed and the open is tried once
                ' more, which covers that number still being held open. A second failure goes to
                ' the outer Catch.
                Dim iii As Integer() = New Integer(0) {}
                iii(0) = fileNum
                FileClose(iii)
                FileOpen(fileNum, FilName, OpenMode.Input)

            End Try

            ' flr counts every line read, including the first, and later sets the number of crews
            ' parsed.
            Do While Not EOF(fileNum)
                Dim textLine As String = LineInput(fileNum) : flr = flr + 1 : Vett = Vett + textLine + Chr(13)
            Loop
            UnitConversions.Smart_DecimalStringReplace(Vett, vbCrLf)
            Dim myLen As Integer = Vett.Length
        Catch ex As Exception

        End Try


        ' If reading failed, the outer Catch leaves Vett as far as it got, possibly empty. With no
        ' ';' present, IndexOf returns -1 and the Substring below throws.
        Dim str As String = Vett
        Dim Start As Integer
        ' First-line layout: DES; CurveValue; a count; three more fields; then a last field ending
        ' at Chr(13). Each step finds the next ';' at or after Start, takes the text before it,
        ' and moves Start past that text plus the one-character separator.
        Dim End_ As Integer = str.IndexOf(";", Start)
        Dim itemStr As String = str.Substring(Start, End_ - Start)
        temp_equip.DES = itemStr
        Start = Start + itemStr.Length + 1
        End_ = str.IndexOf(";", Start)
        itemStr = str.Substring(Start, End_ - Start)
        ' CDbl and CInt convert with the current culture, and a non-numeric field throws here.
        temp_equip.CurveValue = CDbl(itemStr)
        Start = Start + itemStr.Length + 1
        End_ = str.IndexOf(";", Start)
        itemStr = str.Substring(Start, End_ - Start)
        Dim NoOf As Integer = CInt(itemStr)
        Start = Start + itemStr.Length + 1
        End_ = str.IndexOf(";", Start)
        itemStr = str.Substring(Start, End_ - Start)
        Start = Start + itemStr.Length + 1
        End_ = str.IndexOf(";", Start)
        itemStr = str.Substring(Start, End_ - Start)
        Start = Start + itemStr.Length + 1
        End_ = str.IndexOf(";", Start)
        itemStr = str.Substring(Start, End_ - Start)
        Start = Start + itemStr.Length + 1
        ' The last field of the first line ends at the Chr(13) inserted while reading, not at a
        ' ';'.
        End_ = str.IndexOf(Chr(13), Start)
        itemStr = str.Substring(Start, End_ - Start)
        ' Start skips the field plus two characters, so the first crew is parsed from there.
        Start = Start + itemStr.Length + 2
        ' Runs flr - 1 times, one pass per line after the first; a four-line file gives three
        ' crews. A is reused on every pass, and Crew_From_String overwrites all seven of its
        ' fields before the row is added.
        For i As Integer = 1 To flr - 1
            Crew_From_String(str, Start, A, ";")
            ' For idx_unit 2, each crew is rescaled with the first cost input's currency and unit
            ' factors before it becomes a row. For other values the file's numbers go in
            ' unchanged.
            If idx_unit = 2 Then
                MODIFY_DatabaseCREW_UNITS(A, AType.CostInputs(0), idx_unit)
            End If

            Crews_ADD_WorkRow(dset, A)
        Next
        ' AcceptChanges marks the loaded rows as unchanged, so they don't count as pending edits
        ' of the table.
        MyDataGrid.DataSource = dset
        dset.EndLoadData()
        dset.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Converts one crew read from the crew file. First INST and MAT are multiplied by the currency
    ''' CurveValue from B.CUR and rounded to 3 decimals; for example, CurveValue 1.2 turns INST 10
    ''' into 12. Then, for IDX_UNIT 1 or 2, the unit text in UN is matched and cost and production
    ''' are rescaled in the same way as in MODIFY_CREW_UNITS.
    ''' </summary>
    Public Sub MODIFY_DatabaseCREW_UNITS(ByRef A As Crew, ByRef B As CostReports.CostInputs, ByRef IDX_UNIT As Integer)
        Dim conv1 As Double = BinaryResources.GetDouble(9)
        '================================================================================
        conv1 = B.CUR.CurveValue
        A.INST = A.INST * conv1
        A.MAT = A.MAT * conv1

        A.INST = System.Math.Round(A.INST, 3) : A.MAT = System.Math.Round(A.MAT, 3)
        Dim conv_p_1 As Double = BinaryResources.GetDouble(9)
        ' Each If below tests the upper-cased UN. Once one matches, STD_UNIT becomes a lower-case
        ' label, so later upper-case tests can't match and at most one factor is chosen.
        If IDX_UNIT = 2 Then
            Try
                ' If UN is Nothing, ToUpper throws and the empty Catch leaves the crew with only
                ' the currency scaling applied above.
                Dim STD_UNIT = A.UN.ToUpper
                If STD_UNIT = "M^3" Or STD_UNIT = "M3" Or STD_UNIT = "METRO3" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(664) : End If
                If STD_UNIT = "IN^3" Or STD_UNIT = "IN3" Or STD_UNIT = "POLLICI3" Then : STD_UNIT = "in^3" : conv_p_1 = BinaryResources.GetDouble(448) : End If
                If STD_UNIT = "IN/D" Or STD_UNIT = "IN/DAY" Or STD_UNIT = "FT/D" Or STD_UNIT = "FT/DAY" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(665) : End If
                If STD_UNIT = "FT/HR" Or STD_UNIT = "FEET/HR" Then : STD_UNIT = "feet/hr" : conv_p_1 = BinaryResources.GetDouble(649) : End If
                ' When no alias matches, STD_UNIT is still the upper-cased original and not empty.
                ' INST and MAT are then still scaled by conv_p_1's starting value, and UN is
                ' rewritten in upper case; only an empty UN skips the block. INST and MAT are
                ' divided by conv_p_1 while PROD is multiplied by it, so conv_p_1 cancels out of
                ' PROD times INST, the cost term ProductionRate uses, apart from rounding.
                If STD_UNIT <> "" Then : A.INST = A.INST * (BinaryResources.GetDouble(9) / conv_p_1) : A.MAT = A.MAT * (BinaryResources.GetDouble(9) / conv_p_1)
                    A.INST = System.Math.Round(A.INST, 3) : A.MAT = System.Math.Round(A.MAT, 3) : A.PROD = A.PROD * conv_p_1
                    A.PROD = System.Math.Round(A.PROD, 3)
                    A.UN = STD_UNIT
                End If

            Catch ex As Exception

            End Try
        End If

        ' IDX_UNIT 1 has its own alias list and factor indices and follows the same single-match
        ' rule. IDX_UNIT is not changed, so only one of the two branches runs.
        If IDX_UNIT = 1 Then
            Try
                Dim STD_UNIT = A.UN.ToUpper
                If STD_UNIT = "CM/DAY" Or STD_UNIT = "CM/D" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(666) : End If
                If STD_UNIT = "MT/MIN" Or STD_UNIT = "M/M" Or STD_UNIT = "METRI/MIN" Then : STD_UNIT = "m/min" : conv_p_1 = BinaryResources.GetDouble(310) : End If
                If STD_UNIT = "IN/D" Or STD_UNIT = "IN/DAY" Or STD_UNIT = "FT/D" Or STD_UNIT = "FT/DAY" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(667) : End If
                If STD_UNIT = "FT/HR" Or STD_UNIT = "FEET/HR" Then : STD_UNIT = "feet/hr" : conv_p_1 = BinaryResources.GetDouble(646) : End If
                If STD_UNIT <> "" Then : A.INST = A.INST * (BinaryResources.GetDouble(9) / conv_p_1) : A.MAT = A.MAT * (BinaryResources.GetDouble(9) / conv_p_1)
                    A.INST = System.Math.Round(A.INST, 3) : A.MAT = System.Math.Round(A.MAT, 3) : A.PROD = A.PROD * conv_p_1
                    A.PROD = System.Math.Round(A.PROD, 3)
                    A.UN = STD_UNIT
                End If

            Catch ex As Exception

            End Try
        End If
        '================================================================================
    End Sub
    ''' <summary>
    ''' Gives the same unit rescale as MODIFY_DatabaseCREW_UNITS without the currency step, changing
    ''' b in place through ByRef. With chosen factor c, INST and MAT become value × GetDouble(9) / c
    ''' and PROD becomes PROD × c, each rounded to 3 decimals.
    ''' </summary>
    Public Sub MODIFY_CREW_UNITS(ByRef IDX_UNIT As Integer, ByRef b As Crew)
        Dim conv_p_1 As Double = BinaryResources.GetDouble(9)
        '================================================================================
        If IDX_UNIT = 2 Then
            Try
                ' A Nothing UN throws in ToUpper, and the Catch leaves b unchanged.
                Dim STD_UNIT = b.UN.ToUpper
                If STD_UNIT = "M^3" Or STD_UNIT = "M3" Or STD_UNIT = "METRO3" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(664) : End If
                If STD_UNIT = "IN^3" Or STD_UNIT = "IN3" Or STD_UNIT = "POLLICI3" Then : STD_UNIT = "in^3" : conv_p_1 = BinaryResources.GetDouble(448) : End If
                If STD_UNIT = "IN/D" Or STD_UNIT = "IN/DAY" Or STD_UNIT = "FT/D" Or STD_UNIT = "FT/DAY" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(665) : End If
                If STD_UNIT = "FT/HR" Or STD_UNIT = "FEET/HR" Then : STD_UNIT = "feet/hr" : conv_p_1 = BinaryResources.GetDouble(649) : End If
                If STD_UNIT <> "" Then : b.INST = b.INST * (BinaryResources.GetDouble(9) / conv_p_1) : b.MAT = b.MAT * (BinaryResources.GetDouble(9) / conv_p_1)
                    b.INST = System.Math.Round(b.INST, 3) : b.MAT = System.Math.Round(b.MAT, 3) : b.PROD = b.PROD * conv_p_1
                    b.PROD = System.Math.Round(b.PROD, 3)
                    b.UN = STD_UNIT
                End If
            Catch ex As Exception

            End Try
        End If

        ' Any IDX_UNIT other than 1 or 2 leaves b untouched.
        If IDX_UNIT = 1 Then
            Try
                Dim STD_UNIT = b.UN.ToUpper
                If STD_UNIT = "CM/DAY" Or STD_UNIT = "CM/D" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(666) : End If
                If STD_UNIT = "MT/MIN" Or STD_UNIT = "M/M" Or STD_UNIT = "METRI/MIN" Then : STD_UNIT = "m/min" : conv_p_1 = BinaryResources.GetDouble(310) : End If
                If STD_UNIT = "IN/D" Or STD_UNIT = "IN/DAY" Or STD_UNIT = "FT/D" Or STD_UNIT = "FT/DAY" Then : STD_UNIT = "cm/day" : conv_p_1 = BinaryResources.GetDouble(667) : End If
                If STD_UNIT = "FT/HR" Or STD_UNIT = "FEET/HR" Then : STD_UNIT = "feet/hr" : conv_p_1 = BinaryResources.GetDouble(646) : End If
                If STD_UNIT <> "" Then : b.INST = b.INST * (BinaryResources.GetDouble(9) / conv_p_1) : b.MAT = b.MAT * (BinaryResources.GetDouble(9) / conv_p_1)
                    b.INST = System.Math.Round(b.INST, 3) : b.MAT = System.Math.Round(b.MAT, 3) : b.PROD = b.PROD * conv_p_1
                    b.PROD = System.Math.Round(b.PROD, 3)
                    b.UN = STD_UNIT
                End If
            Catch ex As Exception

            End Try
        End If
        '================================================================================
    End Sub
    ''' <summary>
    ''' Walks every resource of every subcrew of every crew. flag_worker multiplies MAT and INST by
    ''' conv and rounds to 3 decimals; conv 0.9 turns MAT 10 into 9. flag_construction then runs
    ''' MODIFY_CREW_UNITS on the same resources, so with both flags set the money scaling comes
    ''' before the unit rescale.
    ''' </summary>
    Public Sub MODIFY_UNITS_TEAM(ByRef IDX_UNIT As Integer, ByRef team_setup As ConstructionTeam, ByVal flag_construction As Boolean, ByVal flag_worker As Boolean, ByVal conv As Double)
        Dim idx_1 As Integer
        Dim idx_2 As Integer
        Dim idx_3 As Integer
        ' Crews, SubCrews and Resources must all be allocated, because GetUpperBound on Nothing
        ' throws. An empty array has upper bound -1 and is skipped.
        Dim COU As Integer = team_setup.Crews.GetUpperBound(0)
        If flag_worker = True Then
            For idx_1 = 0 To COU
                For idx_2 = 0 To team_setup.Crews(idx_1).SubCrews.GetUpperBound(0)
                    For idx_3 = 0 To team_setup.Crews(idx_1).SubCrews(idx_2).Resources.GetUpperBound(0)
                        team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).MAT = team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).MAT * conv
                        team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).INST = team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).INST * conv
                        team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).MAT = System.Math.Round(team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).MAT, 3)
                        team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).INST = System.Math.Round(team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).INST, 3)
                    Next
                Next
            Next
        End If
        If flag_construction = True Then
            For idx_1 = 0 To COU
                For idx_2 = 0 To team_setup.Crews(idx_1).SubCrews.GetUpperBound(0)
                    For idx_3 = 0 To team_setup.Crews(idx_1).SubCrews(idx_2).Resources.GetUpperBound(0)
                        MODIFY_CREW_UNITS(IDX_UNIT, team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3))
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Appends a team to ControlString in the line layout that TEAM_From_String reads: four
    ''' settings lines with c between fields, then the nested crew tree, then the per-stage active
    ''' flags. Counts are written as upper bounds, not lengths, so a team with 3 crews writes 2.
    ''' Booleans are appended with &amp;, which gives their string form, and CBool reads that back.
    ''' </summary>
    Public Sub TEAM_TO_STRING(ByRef ControlString As String, ByRef team_setup As ConstructionTeam, ByRef c As String, ByRef ATYPE As SummaryTableBuilder.DesignSection)
        ControlString = ControlString & team_setup.EXC_ChargeDownTime & c & team_setup.EXC_Toverlap & c & team_setup.TB_ChargeDownTime & c & team_setup.Use_EXC_Overlap & vbCrLf
        ControlString = ControlString & team_setup.Use_Wall_Delay_ALL & c & team_setup.Use_Wall_CONC_Delay & c & team_setup.Wall_Tdelay & c & team_setup.SLABS_UseCuring & c & team_setup.Slabs_Tcuring & vbCrLf
        ControlString = ControlString & team_setup.OVER_REG & c & team_setup.OVER_REG_USE & c & team_setup.OVER_SAT & c & team_setup.OVER_SAT_USE & c & team_setup.OVER_SUN & c & team_setup.OVER_SUN_USE & vbCrLf
        ControlString = ControlString & team_setup.SHIFTS_REG & c & team_setup.SAT_WORK & c & team_setup.SHIFTS_SAT & c & team_setup.SUN_WORK & c & team_setup.SHIFTS_SUN & vbCrLf
        Dim idx_1 As Integer
        Dim idx_2 As Integer
        Dim idx_3 As Integer
        Dim idx_4 As Integer
        Dim idx_5 As Integer
        Dim COU As Integer = team_setup.Crews.GetUpperBound(0)
        ' Tree order: the crew upper bound, then per crew its subcrew upper bound, then per
        ' subcrew its resource upper bound. Each resource then writes its Counts entry on its own
        ' line, followed by its seven fields through Crew_To_String.
        ControlString = ControlString & COU & vbCrLf
        For idx_1 = 0 To COU
            Dim COU_Equip As Integer = team_setup.Crews(idx_1).SubCrews.GetUpperBound(0)
            ControlString = ControlString & COU_Equip & vbCrLf
            For idx_2 = 0 To COU_Equip
                Dim COU_OPERATORS As Integer = team_setup.Crews(idx_1).SubCrews(idx_2).Resources.GetUpperBound(0)
                ControlString = ControlString & COU_OPERATORS & vbCrLf
                For idx_3 = 0 To COU_OPERATORS
                    Dim idx_ As Integer = team_setup.Crews(idx_1).SubCrews(idx_2).Counts(idx_3)
                    ControlString = ControlString & idx_ & vbCrLf
                    Crew_To_String(ControlString, team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3), c)
                Next
            Next
        Next

        ' Before the flags are written, every IsActive array is resized to one entry per stage of
        ' the first wall in ATYPE, so all flag lines share one length. The Catch repeats the same
        ' call once, and a second failure leaves this method.
        Try
            Redim_ContructionTeamForStages(team_setup, ATYPE.Walls(0).Stages)
            ' The upper bound taken from crew 0 serves every level, which holds because
            ' Redim_ContructionTeamForStages has just sized all IsActive arrays alike.
            idx_5 = team_setup.Crews(0).IsActive.GetUpperBound(0)
        Catch ex As Exception
            Redim_ContructionTeamForStages(team_setup, ATYPE.Walls(0).Stages)
            idx_5 = team_setup.Crews(0).IsActive.GetUpperBound(0)
        End Try

        ' After the stage upper bound line, each crew writes one line of its flags. Then each
        ' subcrew writes a flag line followed by one line per resource. Values are separated by c,
        ' with none after the last; three stages give three values and two separators.
        ControlString = ControlString & idx_5 & vbCrLf
        For idx_1 = 0 To COU
            For idx_2 = 0 To idx_5
                ControlString = ControlString & team_setup.Crews(idx_1).IsActive(idx_2)
                If idx_2 < idx_5 Then : ControlString = ControlString + c : End If
            Next
            ControlString = ControlString & vbCrLf
            Dim COU_Equip As Integer = team_setup.Crews(idx_1).SubCrews.GetUpperBound(0)

            For idx_2 = 0 To COU_Equip
                For idx_3 = 0 To idx_5
                    ControlString = ControlString & team_setup.Crews(idx_1).SubCrews(idx_2).IsActive(idx_3)
                    If idx_3 < idx_5 Then : ControlString = ControlString + c : End If
                Next
                ControlString = ControlString & vbCrLf
                Dim COU_OPERATORS As Integer = team_setup.Crews(idx_1).SubCrews(idx_2).Resources.GetUpperBound(0)
                For idx_3 = 0 To COU_OPERATORS
                    For idx_4 = 0 To idx_5
                        ControlString = ControlString & team_setup.Crews(idx_1).SubCrews(idx_2).Resources(idx_3).IsActive(idx_4)
                        If idx_4 < idx_5 Then : ControlString = ControlString + c : End If
                    Next
                    ControlString = ControlString & vbCrLf
                Next
            Next
        Next
    End Sub

End Module
