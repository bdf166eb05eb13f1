Option Strict Off
Option Explicit On

Partial Module Calculations
#Region "   TIEBACKS JOB"

    Partial Public Class Tieback
        ''' <summary>
        ''' Sizes tieback tendons and prints their calculation table. Redesign_TiebackSupport
        ''' gathers every support that shares a bar's Index and finds the stage with the highest
        ''' structural utilization and its factored force. It then calls Tieback_Amin to resize the
        ''' shared Tieback record and Tieback_GEO_Redesign to adjust the bond length. Afterwards it
        ''' copies the new allowable and ultimate loads back onto each active stage and recomputes
        ''' the stress checks. Tieback_Amin turns a force into a required steel area, then into a
        ''' strand count or a catalogue rebar, and writes the result into the Tieback. PrintTiebacks
        ''' draws a print-page grid with one column per printed property and one row per marked
        ''' tieback.
        ''' </summary>
        Public Const Code1 As Integer = 1
        Public Const Code2 As Integer = 2
        Public Const Code3 As Integer = 3
        Public Const Code4 As Integer = 4
        Public Const Code5 As Integer = 5
        Public Const Code6 As Integer = 6
        Public Const Code7 As Integer = 7
        Public Const Code8 As Integer = 8
        Public Const Code9 As Integer = 9
        Public Const Code10 As Integer = 10
        Public Const Code11 As Integer = 11
        Public Const Code12 As Integer = 12
        Public Const Category13 As Integer = 13

        ''' <summary>
        ''' The method first fills a text grid estring(column, row) and then draws it. Row 0 holds
        ''' headers, row 1 holds units, and row r from 3 onward holds MarkedTiebacks(r - 3). Row 2
        ''' and columns without a header stay Nothing. The return value is 16 + 42 * lastRow and is
        ''' not offset by m_startY; for example, two tiebacks give lastRow 4 and a return of 184.
        ''' </summary>
        Public Function PrintTiebacks(ByVal MarkedTiebacks() As Tieback,
                                      ByVal m_startX As Integer,
                                      ByVal m_startY As Integer,
                                      ByRef myeGraph As System.Drawing.Printing.PrintPageEventArgs,
                                      ByRef myunits As ProjectInfoHelper.ProjectInfo2) As Integer
            '---------------------------------------------------------------
            '   Purpose: Prints the Tieback Calcs values of a marked bar
            '---------------------------------------------------------------
            Dim lastRow As Integer = MarkedTiebacks.GetUpperBound(0) + 3
            Dim m_ncol, rc As Integer
            Dim fontsize As Integer = 25 'Earliest font size defined.
            Dim StartY As Double = m_startY
            Dim StartX As Double = m_startX
            Dim FC As New Font("Arial", fontsize, FontStyle.Bold)
            Dim AC As New Pen(Color.Black)
            Dim xCor, yCor As Single
            Dim dx, dy1, dy2 As Single
            Dim k, xtext As Integer
            Dim strText As String
            Dim mybrush As New SolidBrush(Color.Black)
            ' Only columns 1 to 3 and 15 to 26 receive headers. Columns 4 to 14 keep a Nothing
            ' header, and the drawing loop skips them.
            Dim estring(26, lastRow) As String
            Dim dx1 As Integer
            Dim extraLength(26) As Integer
            estring(1, 0) = "Name"
            estring(3, 0) = "Fy (ksi)"
            estring(2, 0) = "Fc (ksi)"
            estring(15, 0) = "DfixSTR (in)"
            estring(16, 0) = "AfixSTR (in²)"
            estring(17, 0) = "EfixSTR (in²)"
            estring(18, 0) = "Afree (in²)"
            estring(19, 0) = "Efree (in²)"
            estring(20, 0) = "All. Fload (kips)"
            estring(21, 0) = "Pl. Fload (kips)"
            estring(22, 0) = "Jack Press (ksi)"
            estring(23, 0) = "FS"
            estring(24, 0) = "FS GEO Cap"
            estring(25, 0) = "All. Fload (GEO) (kips)"
            estring(26, 0) = "Pl. Fload (GEO) (kips)"

            ' The drawing loop takes the Length of the unit string of each headed column, so it
            ' relies on one of these two cases having filled row 1.
            Select Case myunits.UnitSystem
                Case 1 'English
                    estring(1, 1) = "ID"
                    estring(3, 1) = "lb/in²"
                    estring(2, 1) = "lb/in²"
                    estring(15, 1) = "in"
                    estring(16, 1) = "in^2"
                    estring(17, 1) = "lb/in²"
                    estring(18, 1) = "in^2"
                    estring(19, 1) = "lb/in²"
                    estring(20, 1) = "kips"
                    estring(21, 1) = "kips"
                    estring(22, 1) = "kips"
                    estring(23, 1) = ChrW(8734) & " psi"
                    estring(24, 1) = ChrW(8734) & " psi"
                    estring(25, 1) = "kips"
                    estring(26, 1) = "kips"
                Case 3 'SI
                    estring(1, 1) = "ID"
                    estring(3, 1) = "kN/m²"
                    estring(2, 1) = "kN/m²"
                    estring(15, 1) = "m"
                    estring(16, 1) = "m^2"
                    estring(17, 1) = "kN/m²"
                    estring(18, 1) = "m^2"
                    estring(19, 1) = "kN/m²"
                    estring(20, 1) = "kN/m"
                    estring(21, 1) = "kN/m"
                    estring(22, 1) = "kN"
                    estring(23, 1) = ChrW(8734) & " psi"
                    estring(24, 1) = ChrW(8734) & " psi"
                    estring(25, 1) = "kN/m"
                    estring(26, 1) = "kN/m"
            End Select

            For m_ncol = 3 To lastRow
                rc = m_ncol - 3
                estring(1, m_ncol) = MarkedTiebacks(rc).Name
                estring(3, m_ncol) = CStr(MarkedTiebacks(rc).YieldStrength)
                estring(2, m_ncol) = CStr(MarkedTiebacks(rc).ConcreteStrength)
                estring(15, m_ncol) = CStr(MarkedTiebacks(rc).Dfix)
                estring(16, m_ncol) = CStr(MarkedTiebacks(rc).Afix)
                estring(17, m_ncol) = CStr(MarkedTiebacks(rc).Efix)
                estring(18, m_ncol) = CStr(MarkedTiebacks(rc).Afree)
                estring(19, m_ncol) = CStr(MarkedTiebacks(rc).Efree)
                estring(20, m_ncol) = CStr(Math.Round(MarkedTiebacks(rc).Fall, 1))
                estring(21, m_ncol) = CStr(Math.Round(MarkedTiebacks(rc).Fmax, 1))
                ' The jack pressure is printed only for pressured tiebacks; all others show N/A.
                If MarkedTiebacks(rc).IsPressured Then
                    estring(22, m_ncol) = CStr(MarkedTiebacks(rc).Pressure)
                Else
                    estring(22, m_ncol) = "N/A"
                End If
                estring(23, m_ncol) = CStr(MarkedTiebacks(rc).GeoSafetyFactor)
                ' Column 24 prints the UserGeoCap flag as text. The same flag decides whether
                ' columns 25 and 26 show the rounded GEO loads or N/A.
                estring(24, m_ncol) = CStr(MarkedTiebacks(rc).UserGeoCap)
                If MarkedTiebacks(rc).UserGeoCap Then
                    estring(25, m_ncol) = CStr(Math.Round(MarkedTiebacks(rc).FallGEO, 1))
                    estring(26, m_ncol) = CStr(Math.Round(MarkedTiebacks(rc).FmaxGEO, 1))
                Else
                    estring(25, m_ncol) = "N/A"
                    estring(26, m_ncol) = "N/A"
                End If
            Next m_ncol
            ' These are column widths in page units: 364 for column 1, 37 for columns 3 to 19 and
            ' 54 for columns 20 to 26. extraLength(2) stays 0, and extraLength(0) is set to 0
            ' below.
            extraLength(1) = 364
            For k = 3 To 19
                extraLength(k) = 37
            Next k
            For k = 20 To 26
                extraLength(k) = 54
            Next k

            FC = New Font("Arial", 8, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout)
            strText = "TIEBACK ANALYSIS CALCULATIONS"
            myeGraph.Graphics.DrawString(strText, FC, mybrush, StartX, StartY)
            ' The grid starts 288 units (36 * 8) below the title line.
            StartY = StartY + 36 * 8

            xCor = StartX
            xtext = StartX
            extraLength(0) = 0

            For k = 1 To 26
                If estring(k, 0) Is Nothing Then Continue For

                dx = extraLength(k)
                dy1 = 16

                ' Each drawn column's left edge moves right by the width stored at the index just
                ' before it, not by the width of the last drawn column. Skipped columns therefore
                ' add nothing. For example, column 15 starts extraLength(14) = 37 right of column
                ' 3, and column 21 starts 54 right of column 20.
                xtext = xtext + extraLength(k - 1)
                xCor = xtext

                yCor = StartY
                myeGraph.Graphics.DrawRectangle(AC, xCor, yCor, dx, dy1)

                FC = New Font("Arial", 5, FontStyle.Bold Or FontStyle.Italic)
                ' Labels are centred by moving left 10.14 units per character (1.3 * 78 / 10). For
                ' "Name" in column 1 this gives StartX + 182 - 40.56, which dx1 stores as the
                ' integer 141 past StartX.
                dx1 = xCor + dx / 2 - estring(k, 0).Length * (1.3 * 78 / 10)
                ' Header text sits 85 units below the grid top, and the unit text 288 units below
                ' it.
                myeGraph.Graphics.DrawString(estring(k, 0), FC, mybrush, dx1, StartY + 85)

                FC = New Font("Arial", 5, FontStyle.Regular)
                dx1 = xCor + dx / 2 - estring(k, 1).Length * (1.3 * 78 / 10)
                myeGraph.Graphics.DrawString(estring(k, 1), FC, mybrush, dx1, StartY + 36 * 8)

                For m_ncol = 3 To lastRow
                    ' Each data box sits 42 units below the previous one, starting just under the
                    ' 16-unit header box. Row 3 is at yCor + 16 and row 4 at yCor + 58.
                    dy2 = yCor + dy1 + 42 * (m_ncol - 3)
                    myeGraph.Graphics.DrawRectangle(AC, xCor, dy2, dx, 17)
                    ' Data text is centred with a smaller offset of 2 units per character.
                    dx1 = xCor + dx / 2 - estring(k, m_ncol).Length * 2
                    myeGraph.Graphics.DrawString(estring(k, m_ncol), FC, mybrush, dx1, dy2 + 3)
                Next m_ncol
            Next k
            Return CInt(dy1 + 42 * lastRow)
        End Function

        ''' <summary>
        ''' MBC is rebuilt here to list the positions in Tiebacks of every support sharing the Index
        ''' of Tiebacks(iBarC). All of these use the same TiebackCalcs entry, so redesigning it
        ''' changes the result for every stage and wall that uses the bar. The results are written
        ''' back into TiebackCalcs and into the per-stage load arrays of those supports.
        ''' </summary>
        Public Sub Redesign_TiebackSupport(ByRef walls As List(Of StageListHelpers.StageSettings),
                                           ByRef iBarC As Integer,
                                           ByRef Tiebacks As List(Of SoilReinforcement.Support),
                                           ByRef TiebackCalcs() As Tieback,
                                           ByRef ExDepth As WallAnalysis.RetainingWall,
                                           ByRef GWDepth As FlowBoundaryHelpers.AnalysisOptions,
                                           ByRef myBoring As BoringHelpers.Boring,
                                           ByRef myunits As ProjectInfoHelper.ProjectInfo2,
                                           ByRef MBC() As Integer,
                                           ByRef SLD As List(Of EarthPressure.SoilLayer2),
                                           ByRef myCodes As SoilCodeDefaults.SoilCodeSet,
                                           ByRef mySection As SummaryTableBuilder.DesignSection,
                                           ByRef myFlag As Boolean,
                                           ByRef myProject As CountryLookup.ProjectModel)
            '-----------------------------------------------------------------------------
            '   Purpose: Computes for a specific bar the maximum design load
            '            and redesigns the bar for it.
            Dim i, k, nn, lastStage As Integer
            Dim Am As Double
            Dim Pincreased As Boolean
            Dim length As Double
            Dim DF As Double = 0.9
            Dim DFR_v2 As Double = 0.9
            Dim F_muhp As Double = 0.9
            Dim ISbearPlate As Boolean = False
            Dim nid As Integer = Tiebacks(iBarC).Index
            nn = -1
            Dim maxF As Double
            Dim maxx As Double
            Dim maxR As Double
            ' ReDim Preserve grows MBC by one slot per match. Tiebacks(iBarC) itself always
            ' matches, so MBC ends with at least one entry, and any earlier contents past nn are
            ' dropped.
            For i = 0 To Tiebacks.Count - 1
                If nid = Tiebacks(i).Index Then
                    nn += 1
                    ReDim Preserve MBC(nn)
                    MBC(nn) = i
                End If
            Next
            lastStage = walls.Count - 1
            ' maxF starts at the same 0.001 threshold tested later, so redesign happens only when
            ' some factored force rises above it.
            maxF = 0.001
            For k = 0 To lastStage
                For i = 0 To MBC.GetUpperBound(0)
                    If Tiebacks(MBC(i)).IsActive(k) Then
                        ' A stage designed by code takes its anchor factors from the first code
                        ' case: F_ANCH_T for temporary ties and F_ANCH_P for permanent ones. Other
                        ' stages use 0.9 for both. Once any such stage sets ISbearPlate, it stays
                        ' True for the rest of the scan.
                        If mySection.Walls(0).Stages(k).UseMultipleCodes Or mySection.Walls(0).Stages(k).SoilCode_Use Then
                            DFR_v2 = myCodes.Cases(0).F_ANCH_T
                            F_muhp = myCodes.Cases(0).F_ANCH_P
                            ISbearPlate = True
                        Else
                            DFR_v2 = 0.9
                            F_muhp = 0.9
                        End If
                        DF = 0.9
                        If Not Tiebacks(MBC(i)).IsPermanent Then
                            DF = DFR_v2
                        Else
                            DF = F_muhp
                        End If
                        ' maxF rises only when a new highest utilization is found. It is therefore
                        ' the largest factored force among those record-setting stages, and maxx
                        ' keeps the stage of the last record. maxR starts at 0, so stages with
                        ' zero or negative utilization never count.
                        If Tiebacks(MBC(i)).UtilizationStr(k) > maxR Then
                            maxF = Math.Max(maxF, (Tiebacks(MBC(i)).AxialForces(k) * DF))
                            maxx = k
                            maxR = Tiebacks(MBC(i)).UtilizationStr(k)
                        End If
                    End If
                Next
            Next
            Dim mystr As Double
            If Math.Abs(maxF) > 0.001 Then
                ' length ends as 0.9 / mystr, multiplied by 5000 when a code-based stage was
                ' found; with mystr 0.6 this gives 1.5 or 7500. When Pincreased is set,
                ' Tieback_Amin turns the value back into 0.9 / Fs, so 1.5 yields an area factor of
                ' 0.6.
                If ISbearPlate Then
                    Pincreased = True
                    length = 5000
                End If

                mystr = TiebackCalcs(Tiebacks(iBarC).Index).AllSTR
                ' The critical stage's TiebackCode chooses the strength factor. Code 0 keeps the
                ' tieback's own AllSTR, and code 1 uses the stage's FS_TiebackSTR. Code 2 also
                ' uses FS_TiebackSTR unless the section's steel code record is flagged and has a
                ' profile, in which case the profile returns an alpha value. Codes 1 and 2 always
                ' force Pincreased.
                Select Case mySection.Walls(0).Stages(maxx).TiebackCode
                    Case 0 'default
                    Case 1 'limit state
                        mystr = mySection.Walls(0).Stages(maxx).FS_TiebackSTR
                        Pincreased = True

                    Case 2 'alphamethod
                        mystr = mySection.Walls(0).Stages(maxx).FS_TiebackSTR
                        If SteelCodes.CodeRecords(mySection.SteelCodeIndex).IsFlagged AndAlso Not (SteelCodes.CodeRecords(mySection.SteelCodeIndex).Profile Is Nothing) Then

                            mystr = SteelCodes.CodeRecords(mySection.SteelCodeIndex).Profile.ReturnAlphaTieback(myProject.Slots(Tiebacks(iBarC).Index), mySection.ProjectInfo)

                        End If
                        Pincreased = True
                End Select

                If length > 0.001 Then
                    length *= 0.9 / mystr
                Else
                    length = 0.9 / mystr
                End If
                ' With all three flags True, Tieback_Amin redesigns the bar, rounds the results
                ' and writes strands, area and loads into the shared TiebackCalcs entry, using the
                ' absolute force.
                Tieback_Amin(TiebackCalcs(Tiebacks(iBarC).Index), Math.Abs(maxF), True, myunits, True, True, Pincreased, length, mySection.SizeStandard, mySection.MySupportSteelCodeULT)
            End If
            Try
                ' Geotechnical redesign runs only for a support whose start wall index is zero or
                ' more and whose end wall index is negative, using that wall's stages and
                ' settings. Afterwards every matching support copies the new Fall and Fmax into
                ' PallSTR and PultSTR for each active stage.
                If (Tiebacks(MBC(iBarC)).WallIndex < 0) = False And Tiebacks(MBC(iBarC)).WallIndexEnd < 0 Then
                    If Math.Abs(maxF) > 0.001 Then
                        Tieback_GEO_Redesign(Tiebacks(iBarC), iBarC, TiebackCalcs(Tiebacks(iBarC).Index), mySection.Walls(Tiebacks(MBC(iBarC)).WallIndex).Stages, myBoring, ExDepth, myunits, True, SLD, myCodes, mySection, myFlag, mySection.Walls(Tiebacks(MBC(iBarC)).WallIndex).Settings, myProject)
                        For k = 0 To lastStage
                            For i = 0 To MBC.GetUpperBound(0)
                                If Tiebacks(MBC(i)).IsActive(k) Then
                                    With Tiebacks(MBC(i))
                                        .PallSTR(k) = TiebackCalcs(Tiebacks(iBarC).Index).Fall
                                        .PultSTR(k) = TiebackCalcs(Tiebacks(iBarC).Index).Fmax
                                    End With
                                End If
                            Next i
                        Next
                    End If
                Else
                    Tiebacks(MBC(iBarC)).PallGEO(k) = TiebackCalcs(Tiebacks(iBarC).Index).Fall
                    Tiebacks(MBC(iBarC)).PultGEO(k) = TiebackCalcs(Tiebacks(iBarC).Index).Fmax
                End If
            Catch ex As Exception
                ' Any exception in this block is shown with its full text, and the method goes on
                ' to the stress checks.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR")
            End Try
            For k = 0 To lastStage
                For i = 0 To MBC.GetUpperBound(0)
                    If Tiebacks(MBC(i)).IsActive(k) Then
                        Try
                            ' StressCheck divides the stage force by the smaller of the GEO and
                            ' STR allowable loads and rounds to 2 places. For example, force 45
                            ' with PallGEO 60 and PallSTR 75 gives 0.75. A failure on one entry is
                            ' ignored, so the others still update.
                            Am = Math.Min(Tiebacks(MBC(i)).PallGEO(k), Tiebacks(MBC(i)).PallSTR(k))
                            Tiebacks(MBC(i)).StressCheck(k) = Math.Round(Tiebacks(MBC(i)).AxialForces(k) / Am, 2)
                        Catch xObj As Exception
                        End Try
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Converts MaxFx into a required area and returns it as Am_geo = MaxFx / (Astr *
        ''' YieldStrength * Height * Width). For example, MaxFx 120, Astr 0.6, YieldStrength 100 and
        ''' Height * Width 1 give 2. The flags decide whether the bar is redesigned, whether iBar's
        ''' fields are replaced and whether the results are rounded.
        ''' </summary>
        Public Shared Function Tieback_Amin(ByRef iBar As Tieback,
                                            ByRef MaxFx As Double,
                                            ByVal ReplaceParameters As Boolean,
                                            ByVal myunits As ProjectInfoHelper.ProjectInfo2,
                                            ByVal DoRounding As Boolean,
                                            ByVal DoRedesign As Boolean,
                                            ByVal Pincreased As Boolean,
                                            ByVal Fs As Double,
                                            ByRef myStandard As Integer,
                                            ByRef myCode As Integer) As Double
            Dim Am_geo As Double
            Dim No, i As Integer
            Dim Astr As Double
            Astr = iBar.AllSTR
            ' With Pincreased, the strength factor is rebuilt from Fs, so Fs 1.5 gives 0.6.
            If Pincreased Then Astr = 0.9 / Fs
            Dim Aallow As Double = 1500 * 0.06
            ' Aallow starts at 90 and is scaled by the first material table entry's d divided by
            ' the entry for the current unit system. For UnitSystem 1 both are the same entry, so
            ' Aallow stays 90.
            Aallow = Aallow * UnitConversions.MaterialTable(0).d / UnitConversions.MaterialTable(myunits.UnitSystem - 1).d
            Dim thisno As SlabDesign.Rebar
            Dim bestF As Double = 250
            Dim bestno As Integer = -1
            Am_geo = MaxFx / (Astr * iBar.YieldStrength * myunits.Height * myunits.Width)
            If DoRedesign Then
                ' When this test passes and the bar has exactly one strand, a single catalogue
                ' rebar is chosen instead of counting strands.
                If iBar.Nstrands = 0.9 Or Not (Aallow <= iBar.YieldStrength) = True Then
                    No = iBar.Nstrands
                    If No = 1 Then
                        Dim iR As Integer = CountryLookup.Rebars().GetUpperBound(0)
                        ' The search picks the rebar whose SteelArea exceeds Am_geo by the least
                        ' amount. myStandard 0 searches all bars; any other value searches only
                        ' bars of that Standard. Because bestF starts at 250, a bar more than 250
                        ' above the need is never chosen. With "<=", a later bar with equal excess
                        ' wins. If no bar qualifies, bestno stays -1.
                        For i = 0 To iR
                            If myStandard = 0 Then
                                If CountryLookup.Rebars(i).SteelArea > Am_geo Then
                                    Dim testf As Double = CountryLookup.Rebars(i).SteelArea - Am_geo
                                    If testf <= bestF Then
                                        bestF = testf
                                        bestno = i
                                    End If
                                End If
                            ElseIf CountryLookup.Rebars(i).Standard = myStandard AndAlso CountryLookup.Rebars(i).SteelArea > Am_geo Then
                                Dim testf As Double = CountryLookup.Rebars(i).SteelArea - Am_geo
                                If testf <= bestF Then
                                    bestF = testf
                                    bestno = i
                                End If
                            End If
                        Next

                        ' This jump skips strand rounding, so Am_geo stays the bare requirement
                        ' and No stays the existing count of 1.
                        GoTo JUMPOUT
                    End If


                End If
                ' Math.Round sends halves to even, so the count is bumped when it falls short. For
                ' example, Am_geo 2 with Astrand 0.217 gives 9.22, rounded to 9; since 9 * 0.217 =
                ' 1.953 is below 2, the count becomes 10 and Am_geo becomes 2.17.
                No = Math.Round(Am_geo / iBar.Astrand, 0)
                If iBar.Astrand * (No) < Am_geo Then
                    No = No + 1
                End If
                Am_geo = iBar.Astrand * No
            Else
                ' Without redesign, the strand count is unchanged and Am_geo stays the bare
                ' requirement.
                No = iBar.Nstrands
            End If
JUMPOUT:
            If ReplaceParameters Then
                iBar.Nstrands = No
                iBar.Afree = Am_geo
                ' A chosen rebar overrides the area with No times its SteelArea and replaces the
                ' bar name, strand area and diameter.
                If bestno >= 0 Then
                    thisno = CountryLookup.Rebars(bestno)
                    iBar.Afree = No * thisno.SteelArea
                    iBar.BarName = thisno.Name
                    iBar.Astrand = thisno.SteelArea
                    iBar.Dstrand = thisno.Diameter
                End If
                ' Fmax is computed with the yield of steel code myCode. Fall is computed by the
                ' same routine with Astr passed in that argument's place.
                iBar.Fmax = iBar.TiebackFmax(myunits, SteelCodes.CodeRecords(myCode).Yield)
                iBar.Fall = iBar.TiebackFmax(myunits, Astr)

            End If
            ' Only the stored fields are rounded, to 3 places. The returned Am_geo is the
            ' strand-based or bare area, not a rebar-based Afree.
            If DoRounding Then
                iBar.Fall = Math.Round(iBar.Fall, 3)
                iBar.Afree = Math.Round(iBar.Afree, 3)
                iBar.Fmax = Math.Round(iBar.Fmax, 3)
            End If
            Return Am_geo
        End Function
    End Class

#End Region
End Module
