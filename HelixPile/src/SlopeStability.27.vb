Partial Module SlopeStability
    ' A Kp input (delta, slope, c, phi, ground inclination) or draft left unset.
    Private Const RefNull As Double = 0
    ' StageMaterialChange.MatType: which list, in PAR_AddWeakMaterialCommand's parameter order, MatIndex points into.
    Private Enum eMatType_
        NonCE = 0
        CE = 1
        Bitum = 2
        GeoSint = 3
    End Enum


    ''' <summary>
    ''' Produces the DRED wall parameter text when the water or passive depth differs from the wall
    ''' depth S. It writes the beam block into MyPar and returns the ZSR line; the three ratios are
    ''' depths divided by S, rounded to 4 decimals.
    ''' </summary>
    Function PAR_Generate_DRED_WALL(ByRef WALL_ As WallDesign.Wall, ByRef Barr_ As StageListHelpers.StageSettings, ByRef k As Integer, ByRef MyPar As String, ByRef Tb1 As String, ByRef EleForSupStr As WallAnalysis.RetainingWall _
                                    , ByRef u As ProjectInfoHelper.ProjectInfo2) As String

        Dim ret As String
        Dim condition As Boolean = False

        Dim D, F As Double
        Dim Draft As Double = RefNull
        Dim Tmp As Double
        Dim l, F2, D2 As Double

        D = WALL_.S
        F = WALL_.Sact
        F2 = WALL_.Spass
        ' Example: S 10, Sact 10, Spass 8 and Swater 10 give Tmp 1, D2 0.8 and l 1; since D2 is
        ' not 1, the block is built.
        Tmp = Math.Round(WALL_.Swater / D, 4)

        D2 = Math.Round(F2 / D, 4)
        l = Math.Round(F / D, 4)

        ' When both the water ratio and the passive ratio equal 1, nothing is built: MyPar keeps
        ' its value and the function ends returning Nothing.
        If (Tmp <> 1 Or D2 <> 1) Then
            condition = True
        End If

        If (condition) Then

            ' The default draft level is the lower of the left surface's last point Y and the
            ' right surface's first point Y.
            Draft = Math.Min(Barr_.LeftSurface(Barr_.LeftSurface.GetUpperBound(0)).Y, Barr_.RightSurface(0).Y)
            ' With UseElPass set, the ELpass elevation replaces that level. For any k above 0 the
            ' function then returns before touching MyPar, so only k of 0 or less builds the
            ' block.
            If (EleForSupStr.UseElPass) Then
                Draft = EleForSupStr.ELpass
                If (k > 0) Then
                    Return ret
                End If
            End If

            ' Doubled quotes inside the literal emit one quote each, so this writes Tb1 followed
            ' by "_DRED" in quotes. The next line adds the three depths rounded to 3 decimals,
            ' each tagged "m" and u.Panel.
            MyPar = Tb1 & """_DRED""" 'Set up for Beamtype, which is the wall itself
            MyPar += Tb1 & """h"" " & Math.Round(D, 3) & " ""m"" " & u.Panel & " ""dact"" " & Math.Round(F, 3) & " ""m"" " & u.Panel & " ""dpas"" " & Math.Round(F2, 3) & " ""m"" " & u.Panel & " "

            ' D2 is the passive ratio, l the active ratio and Tmp the water ratio; for the example
            ' above this writes "_KHORISV" 0.8 "_KHORISR" 1 1.
            MyPar += Tb1 & """_KHORISV"" " & D2 & " ""_KHORISR"" " & l & " " & Tmp & " " 'Extra space    

            MyPar += Tb1 & " "

            ' The ZSR line lists the draft, then the passive, water, active and water ratios
            ' again, each except the last tagged "m".
            ret = Tb1 & """ZSR"" " & Draft & " ""m"" " & D2 & " ""m"" " & Tmp & " ""m"" " & l & " ""m"" " & Tmp & " "

        End If

        ' VB treats Nothing as equal to "", so an unset ret fails this test and the function falls
        ' through to the end.
        If ret <> "" Then
            Return ret
        End If


    End Function

    ''' <summary>
    ''' Reads a PARATIE output file and returns the text after the last stage header. For seismic
    ''' runs it also sets per-stage calculation flags in xls_ from codes found in each stage's
    ''' element table. Exceptions in either part are swallowed, leaving whatever had been built so
    ''' far.
    ''' </summary>
    Function PARATIE_getOutFileMessages(ByRef f As String, ByRef xls_ As SummaryTableBuilder.DesignSection, ByRef isSeismic As Boolean, ByRef isAfterEarthquake As Boolean) As String

        Dim ret As String = ""
        Dim tmpStr As String
        Dim str_ As String = ""

        Dim Wstage, idx, toBeFound, startIdx As Integer

        Try
            ' FreeFile() supplies an unused file number for the read; an empty result skips the
            ' rest of this block.
            ret = SummaryTableBuilder.FileToString(f, FreeFile())
            If ret = "" Then Exit Try

            ' For after-earthquake files, ret keeps the full text plus a line break, and tmpStr
            ' and toBeFound stay unset, so the seismic scan starts from position 0.
            If isAfterEarthquake Then
                ret += vbCrLf
                Exit Try
            End If

            ' The text after the end of the last "*  S T A G I" header line becomes tmpStr, minus
            ' the file's final character; toBeFound keeps the position of that line break.
            idx = ret.LastIndexOf("*  S T A G I")
            idx = ret.IndexOf(vbCrLf, idx + 1)
            toBeFound = idx
            idx += 2
            Wstage = ret.Length
            tmpStr = ret.Substring(idx, Wstage - idx - 1)

        Catch ex As Exception

        End Try

        If (isSeismic) Then

            Dim SLS As Boolean = False

            '   search for stage index in earthquake file
            Try
                startIdx = toBeFound
                ' Before searching, the scan skips 15 line breaks (0 To 14) past the start
                ' position, or 9 for after-earthquake files.
                toBeFound = 14
                If isAfterEarthquake Then
                    toBeFound = 8
                End If
                For i = 0 To toBeFound
                    idx = ret.IndexOf(vbCrLf, startIdx)
                    startIdx = idx + 1
                Next

                '   conta il numero di fasi
                Wstage = xls_.GetNumberOfStages

                Dim j As Integer

                ' Spring flags are cleared for stages 0 through GetNumberOfStages inclusive, on
                ' the right wall as well when it is used, so a stage the loop below misses stays
                ' unset.
                For j = 0 To Wstage
                    '   set to false
                    xls_.Walls(0).Stages(j).SpringIsCalculated = False
                    If xls_.UseRightWall Then xls_.Walls(1).Stages(j).SpringIsCalculated = False
                Next

                '   qui devo cercare per ogni fase
                For j = 0 To Wstage

                    ' Each pass searches for the element table header from startIdx. SLS is False
                    ' here, so the three characters just after the match start become the stage
                    ' code.
                    idx = ret.IndexOf("# ELEM CL    Qgas", startIdx)

                    '   if SLS
                    If SLS Then
                        str_ = ret.Substring(idx + 1, 2)

                    Else
                        str_ = ret.Substring(idx + 1, 3)
                    End If

                    If (str_ = "CA" Or str_ = "?%b") Then str_ = "TA"
                    ' startIdx then advances by one line, not past the match, so the next stage's
                    ' search starts on the following line.
                    idx = ret.IndexOf(vbCrLf, startIdx)
                    startIdx = idx + 1

                    If SLS Then
                        If (str_ = "TA") Then
                            xls_.Walls(0).Stages(j).SpringIsCalculated = False
                        Else
                            xls_.Walls(0).Stages(j).SpringIsCalculated = True
                            xls_.Walls(0).Stages(j).IsCalculated = True
                            If xls_.UseRightWall Then xls_.Walls(1).Stages(j).IsCalculated = True
                        End If
                    Else
                        ' Any code other than "CA" marks the stage as spring-calculated and
                        ' calculated, on the right wall too when it is used.
                        If str_ = "CA" Then
                            xls_.Walls(0).Stages(j).SpringIsCalculated = False
                        Else
                            xls_.Walls(0).Stages(j).SpringIsCalculated = True
                            xls_.Walls(0).Stages(j).IsCalculated = True
                            If xls_.UseRightWall Then xls_.Walls(1).Stages(j).IsCalculated = True
                        End If
                    End If

                    ' The right wall's spring flag copies the left wall's.
                    If xls_.UseRightWall Then xls_.Walls(1).Stages(j).SpringIsCalculated = xls_.Walls(0).Stages(j).SpringIsCalculated

                    ' After-earthquake runs append one line per stage, e.g. "F2 TA" for stage 2
                    ' with code "TA".
                    If (isAfterEarthquake) Then
                        tmpStr += "F" & j & " " & str_ & vbCrLf
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' An unset tmpStr also compares equal to "", so a failed read returns the error text;
        ' otherwise a trailing line break is added.
        If tmpStr = "" Then
            tmpStr = "ERROR WHILE PROCESSING PARATIE OUTPUT FILE"
        Else
            tmpStr += vbCrLf
        End If

        Return tmpStr
    End Function

    ''' <summary>
    ''' Builds a REGO_C command for every material change scheduled in theStage: the material label,
    ''' a C value of ChangeAmount times u.Width, and fixed 99.99 values for D, FI and DELTA. MatType
    ''' selects which of the four label arrays MatIndex reads from.
    ''' </summary>
    Function PAR_AddWeakMaterialCommand(ByRef theStage As Integer, ByRef NonCeMaterial() As String, ByRef CeMaterial() As String, ByRef BitumMaterial() As String, ByRef Geosint() As String, clsMaterial_ As List(Of MaterialRoutines.StageMaterialChange), ByRef u As ProjectInfoHelper.ProjectInfo2) As String
        Dim ret As String
        Dim ii, idx_mat, read_idx As Integer
        Dim c_ As Boolean
        c_ = False
        Dim mat_name As String
        Dim tmpStr As String

        Dim value_ As String = ""
        mat_name = ""

        Try

            For ii = 0 To clsMaterial_.Count - 1
                If (clsMaterial_(ii).Stage = theStage) Then
                    idx_mat = clsMaterial_(ii).MatIndex
                    ' c_ becomes True on any stage match, before the bounds check, so if every
                    ' matched entry is then skipped the result is just "REGO_C ('".
                    c_ = True
                    ' E.g. ChangeAmount 5 with Width 2 gives the text "10".
                    value_ = CStr(clsMaterial_(ii).ChangeAmount * u.Width)

                    '   search material label and create command string
                    Select Case clsMaterial_(ii).MatType
                        Case eMatType_.NonCE

                            read_idx = NonCeMaterial.GetUpperBound(0)
                            ' Entries whose index is above the chosen array's upper bound are
                            ' skipped. A MatType outside the four cases leaves mat_name as set by
                            ' the previous entry.
                            If idx_mat > read_idx Then Continue For
                            mat_name = NonCeMaterial(idx_mat)
                        Case eMatType_.CE
                            read_idx = CeMaterial.GetUpperBound(0)
                            If idx_mat > read_idx Then Continue For
                            mat_name = CeMaterial(idx_mat)
                        Case eMatType_.Bitum
                            read_idx = BitumMaterial.GetUpperBound(0)
                            If idx_mat > read_idx Then Continue For
                            mat_name = BitumMaterial(idx_mat)
                        Case eMatType_.GeoSint
                            read_idx = Geosint.GetUpperBound(0)
                            If idx_mat > read_idx Then Continue For
                            mat_name = Geosint(idx_mat)

                    End Select

                    ' E.g. label "CLAY" with value 10 gives "'CLAY', 'D 99.99 , C 10, FI 99.99,
                    ' DELTA 99.99' )"; several matches are joined with no separator.
                    tmpStr += "'" & mat_name & "', 'D 99.99 , C " & value_ & ", FI 99.99, DELTA 99.99' )"

                End If
            Next
        Catch ex As Exception
            ' Any exception discards the partial output: with c_ False, ret is returned
            ' unassigned, as it also is when no change matches the stage.
            c_ = False
        End Try

        If c_ = True Then
            mat_name = "REGO_C ('"
            tmpStr = mat_name & tmpStr
            ret = tmpStr
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Sets the passive coefficient Kp and its description DettaglioKp, plus KA for the Coulomb
    ''' methods, choosing the formula from Barr_.KpMethod. automatico is only ever set to True here,
    ''' never cleared.
    ''' </summary>
    Sub PAR_SetKpValues(ByRef Barr_ As StageListHelpers.StageSettings, ByRef teta_ As Double, ByRef Kp As Double, ByRef KA As Double, ByRef coeff_ As Double, ByRef DettaglioKp As String, ByRef automatico As Boolean, ByRef c As Double, ByRef fi As Double, ByRef delta As Double, ByRef Steda As Double, ByRef GroundInclinationAboveWall As Double)
        Dim i As Integer

        ' Rankine starting value with teta_ in degrees; e.g. teta_ 30 gives (1 + 0.5) / (1 - 0.5)
        ' = 3.
        Kp = (1 + Math.Sin(teta_ * Math.PI / 180)) / (1 - Math.Sin(teta_ * Math.PI / 180))

        ' The method switch runs when any of the five inputs differs from RefNull; when all five
        ' are 0, the ShowSearchBar branch is used instead.
        If delta <> RefNull Or Steda <> RefNull Or c <> RefNull Or fi <> RefNull Or GroundInclinationAboveWall <> RefNull Then
            i = Barr_.KpMethod
            Select Case i
                ' Methods 3, 1 and 2 compute Kp without the ground slope, then correct it with
                ' InclinedWallKpCalculator when a slope is set. Methods 4 to 6 and the default
                ' pass the slope straight to their formula.
                Case 3
                    Kp = EarthPressure.Lancellota_Kp(teta_, Steda, delta, False, True, c, fi)
                    If GroundInclinationAboveWall <> RefNull Then
                        Dim Jc As New KpFactorModule.InclinedWallKpCalculator
                        Kp = Jc.Adjust_Kp_InclinedWall(Kp, teta_, GroundInclinationAboveWall, False)
                    End If
                    DettaglioKp = EarthPressure.GetKpString("Lancellota", teta_, delta, Steda, c, fi, True)

                Case 1

                    Kp = EarthPressure.Kp_ButteeTable(Steda, delta, teta_, False, True)
                    DettaglioKp = EarthPressure.GetKpString("Burrel (tabella taliani)", teta_, delta, Steda, c, fi, True)
                    If GroundInclinationAboveWall <> RefNull Then
                        Dim Jc As New KpFactorModule.InclinedWallKpCalculator
                        Kp = Jc.Adjust_Kp_InclinedWall(Kp, teta_, GroundInclinationAboveWall, False)
                    End If
                Case 2
                    Kp = EarthPressure.Caquot_Kp(teta_, delta, Steda, False, True)
                    DettaglioKp = EarthPressure.GetKpString("Caquot", teta_, delta, Steda, c, fi, True)
                    If GroundInclinationAboveWall <> RefNull Then
                        Dim Jc As New KpFactorModule.InclinedWallKpCalculator
                        Kp = Jc.Adjust_Kp_InclinedWall(Kp, teta_, GroundInclinationAboveWall, False)
                    End If
                Case 4
                    Kp = EarthPressure.EurocodePassiveCoefficient(teta_, Steda, GroundInclinationAboveWall, delta, False, True)
                    DettaglioKp = EarthPressure.GetKpString("Eurocodice 7", teta_, delta, Steda, c, fi, True)
                Case 5
                    Kp = EarthPressure.EurocodePassiveCoefficientAlternate(teta_, Steda, GroundInclinationAboveWall, delta, False, True)
                    DettaglioKp = EarthPressure.GetKpString("Orrè-Viggiani", teta_, delta, Steda, c, fi, True)
                Case 6
                    Kp = EarthPressure.Coulomb_Kp_DAS(teta_, Steda, GroundInclinationAboveWall, delta, False, True, c, fi)
                    DettaglioKp = EarthPressure.GetKpString("Coulomb", teta_, delta, Steda, c, fi, True)
                    ' KA is updated only by method 6 and the default Coulomb case; every other
                    ' method leaves the caller's value.
                    KA = EarthPressure.Coulomb_Ka(teta_, GroundInclinationAboveWall, Steda, delta, False, True)
                Case Else
                    Kp = EarthPressure.Coulomb_Kp(teta_, Steda, GroundInclinationAboveWall, delta, False, True, c, fi)
                    DettaglioKp = EarthPressure.GetKpString("Coulomb", teta_, delta, Steda, c, fi, True)
                    KA = EarthPressure.Coulomb_Ka(teta_, GroundInclinationAboveWall, Steda, delta, False, True)
            End Select

            ' When |Steda| rounded to 3 decimals reaches teta_ rounded the same way, automatico is
            ' set and the sub ends; e.g. Steda -30 with teta_ 30 qualifies.
            If Math.Round(Math.Abs(Steda), 3) >= Math.Round(teta_, 3) Then
                automatico = True
                Exit Sub
            End If
        Else

            ' With every input at 0, ShowSearchBar selects Caquot for method 2 and the Buttee
            ' table, with coeff_ as its third argument, otherwise. Without ShowSearchBar the
            ' description has no method name and Kp is the Rankine value again.
            If UnitConversions.ShowSearchBar Then
                i = Barr_.KpMethod

                Select Case i
                    Case 2
                        DettaglioKp = EarthPressure.GetKpString("Caquot", teta_, RefNull, RefNull, RefNull, RefNull, True)
                        Kp = EarthPressure.Caquot_Kp(teta_, RefNull, RefNull, False, True)

                    Case Else
                        DettaglioKp = EarthPressure.GetKpString("Burrel (tabella taliani)", teta_, RefNull, RefNull, RefNull, RefNull, True)
                        Kp = EarthPressure.Kp_ButteeTable(teta_, RefNull, coeff_, False, True)

                End Select
            Else
                DettaglioKp = EarthPressure.GetKpString("", teta_, RefNull, RefNull, RefNull, RefNull, True)
                Kp = (1 + Math.Sin(teta_ * Math.PI / 180)) / (1 - Math.Sin(teta_ * Math.PI / 180))
            End If


        End If

    End Sub

End Module
