' Builds a two-column string table that lists the safety and load factors of one soil code case
' for the vertical AASHTO-style case report. Column 0 holds label text and column 1 holds value
' text. The routine first counts the rows it needs: a base count plus one term for each optional
' feature. It then resizes the caller's array and fills rows with a single cursor that is advanced
' before each write. Labels and several value formats switch on whether UnitConversions.StageCount
' equals 1, and the closing rows come from SetSoilCaseLoadFactors, called once per valid load
' case.
Partial Module SoilCodeDefaults


    ''' <summary>
    ''' MyArray is passed ByRef, so the ReDim below hands the caller a new, empty array, and
    ''' anything the caller passed in is discarded. The flags decide which optional rows exist. Each
    ''' flag is tested twice, once when counting rows and once when filling them, so any new
    ''' optional row needs both a count term and a guarded write. additionalLoad defaults to
    ''' Nothing, and in that case the load-description row is skipped.
    ''' </summary>
    Public Sub GenerateSoilCodeCaseTableVertical_AASHTODES_ExtendedLoadTypes(ByRef MyArray(,) As String, ByRef curSoilCase As SoilCodeCase, ByRef listOfValidLoadCases As List(Of Integer),
                                                                             ByVal CompactVersion As Boolean, ByVal NameColumn As String, ByRef isNail As Boolean, ByRef isNailTest As Boolean,
                                                                             ByRef isFESTUS As Boolean, ByRef UseBearingCheck As Boolean, ByRef UseCustomDriveFS As Boolean, ByVal UseBearingCheckMSE As Boolean,
                                                                             Optional ByVal additionalLoad As AdditionalLoad = Nothing)
        ' The cursor starts at -1 because every write increments it first, so the first row
        ' written lands in column index 0 of the second dimension.
        Dim rowNow As Integer = -1

        ' The base row count is read from the resource table; every later term adds to it. For
        ' example, with isNail and isNailTest set, isFESTUS clear, an additional load given and
        ' two valid load cases, the total is base + 4 + 1 + 1 + 2 = base + 8, plus one more if
        ' AllowFSgeoUSER is false.
        Dim numRows As Integer = BinaryResources.GetInt(CanadianCaseFactorA)
        ' This matches the global skin-friction row, which is written only when AllowFSgeoUSER is
        ' false.
        If Not curSoilCase.AllowFSgeoUSER Then numRows += 1
        ' Four nail rows are always written when isNail is set (yield force, Fr, Cu, Su), and the
        ' test and FESTUS rows add one each.
        If isNail Then
            numRows += 4
            If isNailTest Then numRows += 1
            If isFESTUS Then numRows += 1
        End If
        If additionalLoad IsNot Nothing Then numRows += 1
        If UseBearingCheck Then numRows += 1
        ' This condition must stay identical to the one guarding the custom drive FS row further
        ' down, or the count and the fill disagree.
        If curSoilCase.UseCustomFS_DriveActive AndAlso (curSoilCase.UseAccidentalCombination Or UseCustomDriveFS) Then numRows += 1
        If UseBearingCheckMSE Then numRows += 1
        ' One row per valid load case is added by the loop at the end; an empty list adds nothing.
        If listOfValidLoadCases.Count > 0 Then numRows += listOfValidLoadCases.Count
        ' A flood factor produces two rows, coastal and non-coastal, in either label set.
        If curSoilCase.HasFloodFactor Then numRows += 2
        If curSoilCase.HasOverstress Then numRows += 1


        ' The second dimension runs from 0 to the upper bound given, so numRows here yields
        ' numRows + 1 slots.
        If Not CompactVersion Then
            ReDim MyArray(1, numRows)
        Else
            ' The compact form reserves three extra slots for the header rows written just below:
            ' case name, case description and the load factors caption.
            ReDim MyArray(1, numRows + 3)
            ' Both header branches fill the same three slots. Only the first two labels change
            ' language, and the third row is identical in both.
            If UnitConversions.StageCount = 1 Then
                rowNow += 1
                MyArray(0, rowNow) = "Case Name"
                MyArray(1, rowNow) = NameColumn
                rowNow += 1
                MyArray(0, rowNow) = "Case description"
                MyArray(1, rowNow) = curSoilCase.Name

                rowNow += 1
                MyArray(0, rowNow) = "Load factors"
                MyArray(1, rowNow) = "Load factor values (D/S/T1/T2)"
            Else
                rowNow += 1
                MyArray(0, rowNow) = "Naziv slučaja"
                MyArray(1, rowNow) = NameColumn
                rowNow += 1
                MyArray(0, rowNow) = "Opis slučaja"
                MyArray(1, rowNow) = curSoilCase.Name

                rowNow += 1
                MyArray(0, rowNow) = "Load factors"
                MyArray(1, rowNow) = "Load factor values (D/S/T1/T2)"
            End If
        End If

        ' The label cell stays empty. The value joins the load name, a fixed caption,
        ' GeometryHelpers.ConfigTextTwo and the load value rounded to three decimals.
        If additionalLoad IsNot Nothing Then
            rowNow += 1
            MyArray(0, rowNow) = ""
            MyArray(1, rowNow) = additionalLoad.Name & "Opis opterećenja: " & GeometryHelpers.ConfigTextTwo & "" & Math.Round(additionalLoad.Value, 3)
        End If

        If curSoilCase.HasOverstress Then
            rowNow += 1
            MyArray(0, rowNow) = "Limit overstress (%):"
            ' The stored overstress is scaled by a resource factor, rounded to one decimal and
            ' suffixed with " %".
            MyArray(1, rowNow) = Math.Round(curSoilCase.Overstress * BinaryResources.GetDouble(88), 1) & " %"

        End If

        ' The custom active FS is reported only if custom drive FS is enabled for the case and
        ' either the accidental combination or the caller's UseCustomDriveFS flag applies.
        If curSoilCase.UseCustomFS_DriveActive AndAlso (curSoilCase.UseAccidentalCombination Or UseCustomDriveFS) Then
            rowNow += 1
            MyArray(0, rowNow) = "Active case FS - custom value (Drive)"
            MyArray(1, rowNow) = curSoilCase.FS_DriveActive
        End If


        ' When StageCount is 1, most factors are printed as stored. The other branch prints
        ' several resisting factors as a resource constant divided by the factor instead.
        If UnitConversions.StageCount = 1 Then
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for ""earthquake"" loading calculation:"
            MyArray(1, rowNow) = curSoilCase.F_EQ
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for anchor ""Trust""  calculation:"
            MyArray(1, rowNow) = curSoilCase.F_ANCH_T
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for anchor pullout calculation:"
            MyArray(1, rowNow) = curSoilCase.F_ANCH_P
            rowNow += 1
            MyArray(0, rowNow) = "Parameter ""Fr"" (for drilled micropile rock pull-out):"
            MyArray(1, rowNow) = curSoilCase.F_Fr
            rowNow += 1
            MyArray(0, rowNow) = "Parameter ""c"" (for drilled micropile pull-out):"
            MyArray(1, rowNow) = curSoilCase.F_C
            rowNow += 1
            MyArray(0, rowNow) = "Parameter ""Su"" (for drilled micropile pull-out):"
            MyArray(1, rowNow) = curSoilCase.F_Su
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for soil and rock ""Drive earth pressure"""
            MyArray(1, rowNow) = curSoilCase.F_DriveEarth
            ' The drive earth value gains annotations only when custom drive FS is on and the
            ' custom value differs from F_DriveEarth. For example, with F_DriveEarth 1.35,
            ' FS_DriveActive 1.5 and FS_DriveAtRest 1.35, the cell reads "1.35; Minimal FS value
            ' for active case: 1.5".
            If curSoilCase.UseCustomFS_DriveActive Then
                If curSoilCase.FS_DriveActive <> curSoilCase.F_DriveEarth Then
                    MyArray(1, rowNow) += "; Minimal FS value for active case: " & curSoilCase.FS_DriveActive
                End If
            End If
            If curSoilCase.UseCustomFS_DriveActive Then
                If curSoilCase.FS_DriveAtRest <> curSoilCase.F_DriveEarth Then
                    MyArray(1, rowNow) += "; Minimal FS value for at-rest case: " & curSoilCase.FS_DriveAtRest
                End If
            End If
            ' The global-multiplier note is appended after any FS annotations, so it always comes
            ' last in the cell.
            If curSoilCase.UseGlobalMultiplierInParatie Then
                MyArray(1, rowNow) += "; Global multiplier applied in analysis/design"
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for soil and rock ""Resistant earth pressure"""
            MyArray(1, rowNow) = curSoilCase.F_RES
            ' The resisting-side note needs both the global multiplier and DivideRatEnd; And
            ' evaluates both operands.
            If curSoilCase.UseGlobalMultiplierInParatie And curSoilCase.DivideRatEnd Then
                MyArray(1, rowNow) += "; Global multiplier applied in analysis from DB"
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for soil and rock ""Drive water pressure"""
            MyArray(1, rowNow) = curSoilCase.F_WaterDR
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for soil and rock ""Resistant water pressure"""
            MyArray(1, rowNow) = curSoilCase.F_WaterRES
            ' Both flood values go through ReportAashtoLFstring rather than plain string
            ' conversion.
            If curSoilCase.HasFloodFactor Then
                rowNow += 1
                MyArray(0, rowNow) = "Parameter for coastal flood loading:"
                MyArray(1, rowNow) = ReportAashtoLFstring(curSoilCase.FS_FLOOD_COASTAL)
                rowNow += 1
                MyArray(0, rowNow) = "Parameter for non-coastal flood loading:"
                MyArray(1, rowNow) = ReportAashtoLFstring(curSoilCase.FS_FLOOD_NONCOASTAL)
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for the hydraulic failure - limit state general (drive):"
            MyArray(1, rowNow) = curSoilCase.F_HYDgDST
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for the hydraulic failure - limit state general (resist.):"
            MyArray(1, rowNow) = curSoilCase.F_HYDgSTAB
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for the limit state general (drive):"
            MyArray(1, rowNow) = curSoilCase.F_gDSTAB
            rowNow += 1
            MyArray(0, rowNow) = "Parameter for the limit state general (resist.):"
            MyArray(1, rowNow) = curSoilCase.F_gSTAB
            If UseBearingCheck Then
                rowNow += 1
                MyArray(0, rowNow) = "FS - sigma-bearing capacity for ""zero"" strength (RES):" & GeometryHelpers.ConfigTextTwo & ""
                ' Unlike the other rows in this branch, bearing is shown as a resource constant
                ' divided by F_Bearing, rounded to three decimals, the same formula the other
                ' branch uses.
                MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_Bearing, 3)
            End If
            If UseBearingCheckMSE Then
                rowNow += 1
                ' The MSE bearing row shares the label of the plain bearing row and is
                ' distinguished only by the " MSE" suffix; it divides by F_BearingMSE.
                MyArray(0, rowNow) = "FS - sigma-bearing capacity for ""zero"" strength (RES):" & GeometryHelpers.ConfigTextTwo & " MSE"
                MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_BearingMSE, 3)
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parameter ""Wall-factor"" (both water and earth)"
            ' The wall-factor row is always written, even when UseWallFS is false. In that case
            ' its value is an empty string here and "NE" in the other branch.
            If curSoilCase.UseWallFS Then
                MyArray(1, rowNow) = curSoilCase.F_Wall
            Else
                MyArray(1, rowNow) = ""
            End If
            If Not curSoilCase.AllowFSgeoUSER Then
                rowNow += 1
                MyArray(0, rowNow) = "Parameter for skin friction - global:"
                MyArray(1, rowNow) = curSoilCase.F_Qskin & " (all cases)"
            End If

            ' Within the nail block the optional test rows come first, then the four fixed rows,
            ' which matches the five-to-six row allowance in the count.
            If isNail Then
                If isNailTest Then
                    rowNow += 1
                    MyArray(0, rowNow) = "SF for skin friction - nail test:"
                    MyArray(1, rowNow) = curSoilCase.F_QskinNails
                End If
                If isFESTUS Then
                    rowNow += 1
                    MyArray(0, rowNow) = "SF for skin friction - nail tests (and others):"
                    MyArray(1, rowNow) = curSoilCase.F_QskinNailsTests
                End If
                rowNow += 1
                MyArray(0, rowNow) = "Parameter of safety of yield force in nail"
                MyArray(1, rowNow) = curSoilCase.F_PL
                rowNow += 1
                MyArray(0, rowNow) = "Parameter ""Fr"" (for rock pull-out, Single Nail check):"
                MyArray(1, rowNow) = curSoilCase.F_FrNailM
                rowNow += 1
                MyArray(0, rowNow) = "Parameter ""Cu"" (for drilled micropile pull-out, Single Nail):"
                MyArray(1, rowNow) = curSoilCase.F_CnailM
                rowNow += 1
                MyArray(0, rowNow) = "Parameter ""Su"" (for drilled micropile pull-out, Single Nail):"
                MyArray(1, rowNow) = curSoilCase.F_SuNailM
            End If

        Else
            ' In this branch the labels change, and the resisting, water-resisting, hydraulic
            ' STAB, global STAB, skin and nail-test factors are printed as a resource constant
            ' divided by the factor. Each of those labels gets a character from the resource table
            ' appended.
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za 'seizmičko' opterećenje"
            MyArray(1, rowNow) = curSoilCase.F_EQ
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za proračun sidrene glave"
            MyArray(1, rowNow) = curSoilCase.F_ANCH_T
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za proračunu iznošenja sidra"
            MyArray(1, rowNow) = curSoilCase.F_ANCH_P
            rowNow += 1
            MyArray(0, rowNow) = "Parametar Fr (za iznos mikropilota u steni)"
            MyArray(1, rowNow) = curSoilCase.F_Fr
            rowNow += 1
            MyArray(0, rowNow) = "Parametar c (za iznos mikropilota u steni)"
            MyArray(1, rowNow) = curSoilCase.F_C
            rowNow += 1
            MyArray(0, rowNow) = "Parametar Su (za iznos mikropilota u steni)"
            MyArray(1, rowNow) = curSoilCase.F_Su

            rowNow += 1
            MyArray(0, rowNow) = "Parametar za zemljane obruče"
            MyArray(1, rowNow) = curSoilCase.F_DriveEarth
            If curSoilCase.UseCustomFS_DriveActive Then
                If curSoilCase.FS_DriveActive <> curSoilCase.F_DriveEarth Then
                    MyArray(1, rowNow) += "; Minimal FS value for active case: " & curSoilCase.FS_DriveActive
                End If
            End If
            If curSoilCase.UseCustomFS_DriveActive Then
                If curSoilCase.FS_DriveAtRest <> curSoilCase.F_DriveEarth Then
                    MyArray(1, rowNow) += "; Minimal FS value for at-rest case: " & curSoilCase.FS_DriveAtRest
                End If
            End If
            If curSoilCase.UseGlobalMultiplierInParatie Then
                MyArray(1, rowNow) += "; Global multiplier applied in analysis/design"
            End If

            rowNow += 1
            MyArray(0, rowNow) = "Parametar za otpornu stranu zemljanog obruča" & Chr(BinaryResources.GetInt(421)) & ""
            ' This value is rounded to two decimals, while the other inverted values in this
            ' branch use three.
            MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_RES, 2)
            If curSoilCase.UseGlobalMultiplierInParatie And curSoilCase.DivideRatEnd Then
                MyArray(1, rowNow) += "; Global multiplier applied in analysis from DB"
            End If

            rowNow += 1
            MyArray(0, rowNow) = "Parametar za vodeni obruč"
            MyArray(1, rowNow) = curSoilCase.F_WaterDR
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za otpornu stranu vodenog obruča" & Chr(BinaryResources.GetInt(421)) & ""
            MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_WaterRES, 3)
            If curSoilCase.HasFloodFactor Then
                rowNow += 1
                MyArray(0, rowNow) = "Parameter for coastal flood loading:"
                MyArray(1, rowNow) = ReportAashtoLFstring(curSoilCase.FS_FLOOD_COASTAL)
                rowNow += 1
                MyArray(0, rowNow) = "Parameter for non-coastal flood loading:"
                MyArray(1, rowNow) = ReportAashtoLFstring(curSoilCase.FS_FLOOD_NONCOASTAL)
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za hidraulički slom - granično stanje (DST)"
            MyArray(1, rowNow) = curSoilCase.F_HYDgDST
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za hidraulički slom - granično stanje (STAB)" & Chr(BinaryResources.GetInt(421)) & ""
            MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_HYDgSTAB, 3)
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za granično stanje (DST)"
            MyArray(1, rowNow) = curSoilCase.F_gDSTAB
            rowNow += 1
            MyArray(0, rowNow) = "Parametar za granično stanje (STAB)" & Chr(BinaryResources.GetInt(421)) & ""
            MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_gSTAB, 3)
            If UseBearingCheck Then
                rowNow += 1
                MyArray(0, rowNow) = "FS - sigma-bearing capacity for ""zero"" strength (RES):" & GeometryHelpers.ConfigTextTwo & ""
                MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_Bearing, 3)
            End If
            If UseBearingCheckMSE Then
                rowNow += 1
                MyArray(0, rowNow) = "FS - sigma-bearing capacity for ""zero"" strength (RES):" & GeometryHelpers.ConfigTextTwo & " MSE"
                MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_BearingMSE, 3)
            End If
            rowNow += 1
            MyArray(0, rowNow) = "Parametar zida obruča"
            If curSoilCase.UseWallFS Then
                MyArray(1, rowNow) = curSoilCase.F_Wall
            Else
                MyArray(1, rowNow) = "NE"
            End If
            If Not curSoilCase.AllowFSgeoUSER Then
                rowNow += 1
                MyArray(0, rowNow) = "Parametar za trenje o tlo" & Chr(BinaryResources.GetInt(421)) & ""
                MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_Qskin, 3) & " (sva opterećenja)"
            End If
            If isNail Then
                If isNailTest Then
                    rowNow += 1
                    MyArray(0, rowNow) = "SF for skin friction - nail test:" & Chr(BinaryResources.GetInt(421)) & ""
                    MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_QskinNails, 3)
                End If
                If isFESTUS Then
                    rowNow += 1
                    MyArray(0, rowNow) = "Parametar sigurnosti na vučnu silu zatika" & Chr(BinaryResources.GetInt(421)) & ""
                    MyArray(1, rowNow) = Math.Round(BinaryResources.GetDouble(9) / curSoilCase.F_QskinNailsTests, 3)
                End If
                rowNow += 1
                MyArray(0, rowNow) = "Parametar sigurnosti na silu tečenja u zatiku"
                MyArray(1, rowNow) = curSoilCase.F_PL
                rowNow += 1
                MyArray(0, rowNow) = "Parametar Fr (za iznos mikropilota u stijeni), uz nazivne koncentrične sile"
                MyArray(1, rowNow) = curSoilCase.F_FrNailM
                rowNow += 1
                MyArray(0, rowNow) = "Parametar Cu (za iznos mikropilota u zemlji), uz nazivne koncentrične sile"
                MyArray(1, rowNow) = curSoilCase.F_CnailM
                rowNow += 1
                MyArray(0, rowNow) = "Parametar Su (za iznos mikropilota u pijesku), uz nazivne koncentrične sile"
                MyArray(1, rowNow) = curSoilCase.F_SuNailM
            End If
        End If

        ' desc is declared once before the loop, so each call to SetSoilCaseLoadFactors receives
        ' the same variable rather than a fresh string. The row's label is whatever desc holds
        ' after the call.
        Dim desc As String = "Opis opterećenja: "
        For Each loadNow In listOfValidLoadCases
            rowNow += 1
            Dim loadF As Double, loadFe As Double
            ' The loaded factors for the current load case come back through loadF and loadFe,
            ' which are then rounded to three decimals and shown as the D and De pair.
            SetSoilCaseLoadFactors(loadNow, curSoilCase, loadF, loadFe, desc)
            MyArray(0, rowNow) = desc
            MyArray(1, rowNow) = "Load factors (D, De): " & Math.Round(loadF, 3) & ", " & Math.Round(loadFe, 3)

        Next


    End Sub



End Module
