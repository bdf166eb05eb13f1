Partial Module ConstructionTeamXml
    ''' <summary>
    ''' Fills C with defaults for one crew: GenType and SubType come from the arguments and MAT and
    ''' HasMAT are zeroed, then the group (0 walls, 1 excavation, 2 structure) and subtype set ID,
    ''' DES, Name, unit text and INST from the matching cost inputs. PROD is 0 in every listed case;
    ''' other combinations return with only the first four fields set.
    ''' </summary>
    Public Sub SetDefaultCrew(ByRef C As Crew, ByRef MySapSelection As CostReports.CostInputs, ByVal GROUP_CREW As Integer, ByVal TYPE_CREW As Integer, ByRef OPS As ProjectInfoHelper.ProjectInfo2)
        Dim UNIT_COST As String, UNIT_PROD As String, UNIT_EQ As String
        C.GenType = GROUP_CREW
        C.SubType = TYPE_CREW
        C.MAT = 0 'B_no
        C.HasMAT = 0 'B_no
        ' UnitSystem 1 gives per-cubic-metre texts; the value of resource integer 3 gives cost per
        ' cubic yard and cubic feet per hour, while the equipment rate text is the same in both.
        Select Case OPS.UnitSystem
            Case 1
                UNIT_COST = "€/m3 "
                UNIT_PROD = "m3/h "
                UNIT_EQ = "€/h "
            Case BinaryResources.GetInt(3)
                UNIT_COST = "$/yd3 "
                UNIT_PROD = "ft3/h "
                UNIT_EQ = "€/h "
        End Select

        Select Case GROUP_CREW
            Case 0 ' WALLS
                Select Case TYPE_CREW
                    Case 0
                        ' Subtypes 0 and 1 read SP_INST slots 0 and 1, subtypes 2 and 3 read
                        ' SHP_INST, and subtypes 4 and 5 read SCP_INST; within the last two pairs
                        ' ID and DES are shared and only Name and INST differ.
                        C.ID = "SW-ST"
                        C.DES = "SOLDIER PILE WALL STUFF"
                        C.INST = MySapSelection.C_WALL.SP_INST(0)
                        C.Name = "SOLDIER PILE INST"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 1
                        C.ID = "SW-PILE"
                        C.DES = "SOLDIER PILE WALL GROUTING"
                        C.INST = MySapSelection.C_WALL.SP_INST(1)
                        C.Name = "SOLDIER PILE DRILLING/GROUT"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 2
                        C.ID = "SW-SHOT"
                        C.DES = "SHOT CRETE WALL"
                        C.INST = MySapSelection.C_WALL.SHP_INST(0)
                        C.Name = "SHOT CRETE WALL INST"
                        ' The shotcrete crews (subtypes 2 and 3) use the equipment rate text;
                        ' every other wall crew uses the cost text.
                        C.UN = UNIT_EQ
                        C.PROD = 0
                        Return
                    Case 3
                        C.ID = "SW-SHOT"
                        C.DES = "SHOT CRETE WALL"
                        C.INST = MySapSelection.C_WALL.SHP_INST(1)
                        C.Name = "SHOT CRETE WALL PRODUCTION"
                        C.UN = UNIT_EQ
                        C.PROD = 0
                        Return
                    Case 4
                        C.ID = "SW-DIA"
                        C.DES = "DIAPHRAGM WALL PANEL"
                        C.INST = MySapSelection.C_WALL.SCP_INST(0)
                        C.Name = "DIAPHRAGM WALL PANEL INST"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 5
                        C.ID = "SW-DIA"
                        C.DES = "DIAPHRAGM WALL PANEL"
                        C.INST = MySapSelection.C_WALL.SCP_INST(1)
                        C.Name = "DIAPHRAGM WALL PANEL CONC"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 6
                        C.ID = "SW-PILE-SOILTRENCH"
                        C.DES = "SOIL BENTONITE TRENCH"
                        C.INST = MySapSelection.C_WALL.SW_Trench_SOIL
                        C.Name = "CONTINUUS BENTONITE TRENCH"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 7
                        C.ID = "SW-PILE-ROCKTRENCH"
                        C.DES = "ROCK BENTONITE TRENCH"
                        C.INST = MySapSelection.C_WALL.SW_Trench_ROCK
                        C.Name = "CONTINUUS ROCK TRENCH"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return

                End Select
            Case 1 'EXCAVATION
                Select Case TYPE_CREW
                    Case 0
                        ' The ID suffix is the length of a literal, so "S_L" gives "BE3"; subtypes
                        ' 0, 1 and 3 all get "BE3" and subtype 2 gets "BE33".
                        C.ID = "BE" & "S_L".Length.ToString
                        C.DES = "EXCAVATOR TO DIG"
                        C.INST = MySapSelection.C_EXC.S_L
                        C.Name = "ALONG BE LITTLE"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 1
                        C.ID = "BE" & "R_L".Length.ToString
                        C.DES = "EXCAVATOR TO DIG"
                        C.INST = MySapSelection.C_EXC.R_L
                        C.Name = "ROCK BE LITTLE"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 2
                        C.ID = "BE" & "B_L".Length.ToString & "B_M".Length.ToString
                        C.DES = "EXCAVATOR TO DIG"
                        ' Subtype 2 is the only default crew with a material cost: MAT comes from
                        ' B_M and HasMAT is set to 1.
                        C.MAT = MySapSelection.C_EXC.B_M
                        C.INST = MySapSelection.C_EXC.B_L
                        C.Name = "BELOW BE"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        C.HasMAT = 1 '.B_yes
                        Return
                    Case 3
                        C.ID = "BE" & "h_e".Length.ToString
                        C.DES = "EXCAVATOR TO DIG"
                        C.INST = MySapSelection.C_EXC.H_E
                        C.Name = "BE HAND"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                End Select
            Case 2 'STRUCTURE
                Select Case TYPE_CREW
                    Case 0
                        C.ID = "TBC" 'Temporary Braces Connection
                        C.DES = "Struts connection"
                        ' The strut and raker costs index SC and RC by the currently selected
                        ' S_Type and R_Type, so those selections must be valid indices of their
                        ' arrays.
                        C.INST = MySapSelection.C_TB.SC(MySapSelection.C_TB.S_Type)
                        C.Name = "Struts INST"
                        C.UN = UNIT_EQ
                        C.PROD = 0
                        Return
                    Case 1
                        C.ID = "TBC" 'Temporary Braces Connection
                        C.DES = "Raker welding connection"
                        C.INST = MySapSelection.C_TB.RC(MySapSelection.C_TB.R_Type)
                        C.Name = "Raker equip INST"
                        C.UN = UNIT_EQ
                        C.PROD = 0
                        Return
                    Case 2
                        C.ID = "SB" 'Support Blocks
                        C.DES = "Support Blocks"
                        C.INST = MySapSelection.C_STR.INST
                        C.Name = "STR INST"
                        C.UN = UNIT_COST
                        C.PROD = 0
                        Return
                    Case 3 'Slabs
                        C.ID = "SLAB" 'Slabs
                        C.DES = "Slabs"
                        C.INST = MySapSelection.C_SLB.C_INST
                        C.Name = "SLB INST"
                        C.UN = UNIT_EQ
                        C.PROD = 0
                        Return

                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Copies team A into B: the scalar settings, the three shift arrays sized by A's SHIFT_Cost_F,
    ''' then each general crew's IsSelected, Index and Count, and every sub-crew's Counts and
    ''' Resources element by element.
    ''' </summary>
    Public Sub CopyConstructionTeam(ByRef A As ConstructionTeam, ByRef B As ConstructionTeam)
        B.EXC_ChargeDownTime = A.EXC_ChargeDownTime
        B.EXC_Toverlap = A.EXC_Toverlap
        B.Use_EXC_Overlap = A.Use_EXC_Overlap

        Dim i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, p As Integer

        ' All three shift arrays take the upper bound of A.SHIFT_Cost_F, so A.SHIFT_EFF and
        ' A.SHIFT_EFF_USE must be at least as long or the copy loop throws.
        l = A.SHIFT_Cost_F.GetUpperBound(0)
        ReDim Preserve B.SHIFT_Cost_F(l)
        ReDim Preserve B.SHIFT_EFF(l)
        ReDim Preserve B.SHIFT_EFF_USE(l)
        For j = 0 To l
            B.SHIFT_Cost_F(j) = A.SHIFT_Cost_F(j)
            B.SHIFT_EFF(j) = A.SHIFT_EFF(j)
            B.SHIFT_EFF_USE(j) = A.SHIFT_EFF_USE(j)
        Next

        B.TB_ChargeDownTime = A.TB_ChargeDownTime
        B.Slabs_Tcuring = A.Slabs_Tcuring
        B.SLABS_UseCuring = A.SLABS_UseCuring
        B.Use_Wall_Delay_ALL = A.Use_Wall_Delay_ALL
        B.Use_Wall_CONC_Delay = A.Use_Wall_CONC_Delay
        B.Wall_Tdelay = A.Wall_Tdelay

        B.SHIFTS_REG = A.SHIFTS_REG
        B.SHIFTS_SAT = A.SHIFTS_SAT
        B.SHIFTS_SUN = A.SHIFTS_SUN
        B.SAT_WORK = A.SAT_WORK
        B.SUN_WORK = A.SUN_WORK
        B.OVER_REG = A.OVER_REG
        B.OVER_REG_USE = A.OVER_REG_USE
        B.OVER_SAT = A.OVER_SAT
        B.OVER_SAT_USE = A.OVER_SAT_USE
        B.OVER_SUN = A.OVER_SUN
        B.OVER_SUN_USE = A.OVER_SUN_USE



        l = A.Crews.GetUpperBound(0)
        ' B.Crews is rebuilt without Preserve, so B's old crews are dropped; this sizing pass runs
        ' outside any Try, so an A crew whose SubCrews or Resources is Nothing throws out of the
        ' method.
        ReDim B.Crews(l)
        For i = 0 To l
            k = A.Crews(i).SubCrews.GetUpperBound(0)
            ReDim Preserve B.Crews(i).SubCrews(k)
            B.Crews(i).IsSelected = A.Crews(i).IsSelected
            B.Crews(i).Index = A.Crews(i).Index
            B.Crews(i).Count = A.Crews(i).Count

            For j = 0 To k
                m = A.Crews(i).SubCrews(j).Resources.GetUpperBound(0)
                ReDim Preserve B.Crews(i).SubCrews(j).Resources(m)
                ' Counts is sized from the Resources bound, so B gets one count per resource; an A
                ' sub-crew with fewer Counts than Resources fails for the missing slots in the
                ' copy loop below.
                ReDim Preserve B.Crews(i).SubCrews(j).Counts(m)

            Next
        Next
        Try
            For i = 0 To l
                k = B.Crews(i).SubCrews.GetUpperBound(0)
                For j = 0 To k
                    m = B.Crews(i).SubCrews(j).Resources.GetUpperBound(0)
                    For p = 0 To m
                        ' A failure on one resource shows a message box and the loop goes on to
                        ' the next one; any other failure in the copy pass is caught by the outer
                        ' Try and ends the copy without a message.
                        Try
                            B.Crews(i).SubCrews(j).Counts(p) = A.Crews(i).SubCrews(j).Counts(p)
                            B.Crews(i).SubCrews(j).Resources(p) = A.Crews(i).SubCrews(j).Resources(p)
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                    Next
                Next

            Next

        Catch exc As Exception


        End Try
    End Sub

    ''' <summary>
    ''' OPEN THE DEFAULT CREWS
    ''' </summary>
    Public Sub Open_Default_ExcavationCrews(ByRef DT As DataTable, ByRef DG As DataGrid, ByVal fname As String, _
                                             ByRef INI_CREW_EXC As CostReports.Currency, ByRef UNITS_SYSTEM As Integer, ByRef OPS As CountryLookup.ProjectModel)

        ' Fills DT from a text file. Every line is appended to one string followed by a "|", the
        ' header fields are stepped over, and each remaining record is parsed by Crew_From_String,
        ' converted when UNITS_SYSTEM equals resource integer 3, and added through
        ' Crews_ADD_WorkRow; DT is then bound to DG.
        Dim fnumber As Integer, xrow As Integer
        Dim astr As String
        Dim aline As String
        Dim string0P As String
        xrow = 0
        Dim input_ As String
        input_ = ""
        string0P = ""
        string0P = fname
        DT.BeginLoadData()
        DT.Rows.Clear()

        Try
            fnumber = 1
            Try
                ' File number 1 is fixed; if opening fails, that number is closed and the open is
                ' tried once more, and a second failure lands in the outer Catch, leaving input_
                ' as it stood.
                FileOpen(fnumber, string0P, OpenMode.Input)
            Catch ex As Exception
                FileClose(fnumber)
                FileOpen(fnumber, string0P, OpenMode.Input)
            End Try
            Do While Not EOF(fnumber)

                aline = LineInput(fnumber)
                ' xrow counts the lines read, and later xrow less resource integer 3 sets how many
                ' records are parsed.
                xrow = xrow + 1
                input_ = input_ & aline & "|"

            Loop

            astr = "|"
            UnitConversions.Smart_DecimalStringReplace(input_, astr)
            Dim dummy23h As Integer = input_.Length
        Catch ex As Exception

        End Try

        Dim input__ = input_

        Dim substring As String
        Dim ipos As Integer
        Dim mycrew As CostReports.Currency
        Dim rowCrew As Crew
        Dim dummy23 As Integer
        Dim pos_comma_0 As Integer
        Dim I_ As Integer

        ipos = 0
        ' Each header step takes the text from ipos up to the next "|" and moves ipos past it and
        ' its separator: for "Crews|1.5|4|..." the first step yields "Crews" with ipos 6, and the
        ' next yields "1.5" with ipos 10. An empty input has no "|", so IndexOf returns -1 and
        ' Substring throws out of the method before EndLoadData.
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)
        mycrew.DES = substring


        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)
        ' CDbl and CInt parse with the current culture, and a non-numeric field throws out of the
        ' method, since this parsing is outside the Try.
        mycrew.CurveValue = CDbl(substring)

        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)
        dummy23 = CInt(substring)

        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)

        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)

        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)

        ipos = ipos + substring.Length + 1
        pos_comma_0 = input__.IndexOf("|", ipos)
        substring = input__.Substring(ipos, pos_comma_0 - ipos)

        ' The last header step advances ipos by a resource integer rather than by 1, and ipos then
        ' marks where Crew_From_String starts reading records.
        ipos = ipos + substring.Length + BinaryResources.GetInt(3)

        For I_ = 1 To xrow - BinaryResources.GetInt(3)
            Crew_From_String(input__, ipos, rowCrew, "|")
            If UNITS_SYSTEM = BinaryResources.GetInt(3) Then
                MODIFY_DatabaseCREW_UNITS(rowCrew, OPS.CostInputs(0), UNITS_SYSTEM)
            End If
            Crews_ADD_WorkRow(DT, rowCrew)
        Next

        ' Binding happens after all rows are added; AcceptChanges and EndLoadData then close the
        ' BeginLoadData started above.
        DG.DataSource = DT

        Debug.Print("Open BLOCK CREWS   " & CStr(DT.Rows.Count))
        DT.AcceptChanges()
        DT.EndLoadData()
    End Sub

    ''' <summary>
    ''' Appends one row built from X: ID and Name go to columns 0 and 1, and DES, UN, MAT, INST and
    ''' PROD go to columns numbered by resource integers. Each assignment has its own Try, so a
    ''' failing column gets "NO_NAME" for text or CInt(False), which is 0, for numbers, and the
    ''' remaining columns are still filled.
    ''' </summary>
    Public Sub Crews_ADD_WorkRow(ByRef DT As DataTable, ByRef X As Crew)

        Dim ROW As DataRow

        ROW = DT.NewRow()

        Try
            ROW(0) = X.ID
        Catch ex As Exception

            ROW(0) = "NO_NAME"
        End Try

        Try
            ROW(1) = X.Name
        Catch ex As Exception

            ROW(1) = "NO_NAME"
        End Try

        Try
            ROW(BinaryResources.GetInt(3)) = X.DES
        Catch ex As Exception
            ROW(BinaryResources.GetInt(3)) = "NO_NAME"
        End Try
        Try
            ROW(BinaryResources.GetInt(2)) = X.UN
        Catch ex As Exception
            ROW(BinaryResources.GetInt(2)) = "NO_NAME"
        End Try


        Try
            ROW(BinaryResources.GetInt(15)) = X.MAT
        Catch ex As Exception
            ROW(BinaryResources.GetInt(15)) = CInt(False)
        End Try

        Try
            ROW(BinaryResources.GetInt(16)) = X.INST
        Catch ex As Exception
            ROW(BinaryResources.GetInt(16)) = CInt(False)
        End Try

        Try
            ROW(BinaryResources.GetInt(17)) = X.PROD
        Catch ex As Exception
            ROW(BinaryResources.GetInt(17)) = CInt(False)
        End Try

        DT.Rows.Add(ROW)
        ' AcceptChanges after each add marks the row Unchanged, so the table keeps no pending
        ' insertions from this loader.
        DT.AcceptChanges()
    End Sub


End Module
