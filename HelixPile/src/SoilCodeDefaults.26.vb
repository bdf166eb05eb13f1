' Builds a two-column text table of the partial factors held by one soil code case, with a label
' in column 0 and its value in column 1, for a vertical report. The method first adds up how many
' rows the chosen flags will produce and sizes the array to that, then fills the rows in a fixed
' order. That order is optional header rows, optional seismic, risk, overstress and drive rows,
' then a body block, then the extended-definition and soil-reinforcement blocks. The shared
' UnitConversions.StageCount value selects the short-label or "FS ...:" layout for both the header
' and the body.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' TableReport is ByRef because the ReDim below replaces the caller's array with a new one
    ''' sized for this case. The print flags and SoilCodeCase are only read here and never assigned.
    ''' Numeric factors are stored through implicit conversion to String, so their text follows the
    ''' current culture's number format.
    ''' </summary>
    Public Sub GenerateSoilCodeCaseTableVertical(ByRef TableReport(,) As String, ByRef SoilCodeCase As SoilCodeCase, ByVal ShowSoilCodeColumn As Boolean,
    ByVal SoilCodeName As String, ByRef PrintSubmergedReducing As Boolean,
    ByRef PrintFSqSubmerged_Submerged As Boolean, ByRef PrintFSnailsSubmerged_Submerged As Boolean,
    ByRef PrintFSwallVector As Boolean, ByRef PrintFS_Drive_Active As Boolean, ByVal PrintFSsoilReinfforcement As Boolean, ByVal PrintFSgeo As Boolean,
    Optional ByVal SeismicCoeff As AdditionalLoad = Nothing)
        ' Each row increments NumberRows before writing, so starting at -1 puts the first row at
        ' index 0. When the method ends, NumberRows holds the index of the last row written.
        Dim NumberRows As Integer = -1
        Dim ColCount As Integer
        ' ColCount is the upper bound of the row index, not a row count, so 16 gives the seventeen
        ' slots 0 to 16. Both body layouts write seventeen rows unconditionally. Every increment
        ' below must stay in step with a matching conditional row further down. If more rows are
        ' written than the bound allows, the write throws IndexOutOfRangeException, and if fewer
        ' are written, the trailing slots stay Nothing.
        ColCount = 16
        ' This slot is for the "q Submerged" row, which is written only when AllowFSgeoUSER is
        ' False.
        If Not SoilCodeCase.AllowFSgeoUSER Then ColCount += 1
        If SeismicCoeff IsNot Nothing Then ColCount += 1

        ' Four slots cover the four always-present pile rows (length, friction, cohesion,
        ' SuDesign). The two nested flags add the optional "qs Submerged" and "Pile qs" rows, and
        ' those rows are only reachable when PrintSubmergedReducing is also set.
        If PrintSubmergedReducing Then
            ColCount += 4
            If PrintFSqSubmerged_Submerged Then ColCount += 1
            If PrintFSnailsSubmerged_Submerged Then ColCount += 1
        End If
        ' This matches the ten rows from "FS WT:" to "FS Theta:" in the extended-definition block
        ' near the end.
        If SoilCodeCase.HasExtendedBS_6349_definitions Then ColCount += 10
        ' Custom gravity wall factors produce four rows (wall and backfill, for sliding and for
        ' bearing). Otherwise only the two plain "Wall Bearing" and "Wall Sliding" rows are
        ' written.
        If PrintFSwallVector Then
            If SoilCodeCase.UseCustomGravityWallFactors Then
                ColCount += 4
            Else
                ColCount += 2
            End If
        End If
        ' This is the same test that guards both "Accidental" rows. A case with extended
        ' definitions gets no accidental row even when HasAccidentalEC7 is set.
        If SoilCodeCase.HasAccidentalEC7 And SoilCodeCase.HasExtendedBS_6349_definitions = False Then ColCount += 1
        ' This repeats the guard on the "Drive Active" row exactly. A custom drive factor alone is
        ' not enough; it also needs either the accidental combination or the PrintFS_Drive_Active
        ' flag.
        If SoilCodeCase.UseCustomFS_DriveActive AndAlso (SoilCodeCase.UseAccidentalCombination Or PrintFS_Drive_Active) Then ColCount += 1
        If SoilCodeCase.HasFloodFactor Then ColCount += 2
        ' This slot is for the "FS gBearingMSE:" row.
        If PrintFSgeo Then ColCount += 1
        If SoilCodeCase.HasOverstress Then ColCount += 1
        ' Neither reinforcement count is added unless PrintFSsoilReinfforcement is set, whatever
        ' the case's own UseSoilReinf flags say. This mirrors the nesting of the last block.
        If PrintFSsoilReinfforcement Then
            If SoilCodeCase.UseSoilReinf_FS Then ColCount += 6
            If SoilCodeCase.UseSoilReinf_FS_GEO Then ColCount += 2
        End If

        ' Any positive value of RiskBasedMethodForPileCapacity adds the "EC7 RB" row. Zero or a
        ' negative value adds nothing.
        If SoilCodeCase.RiskBasedMethodForPileCapacity > 0 Then
            ColCount += 1
        End If

        ' Without the header, the bound is ColCount. With the header, three more slots hold the
        ' code name, case name and third header row. Column index 1 gives exactly two columns.
        If ShowSoilCodeColumn = False Then
            ReDim TableReport(1, ColCount)

        Else
            ReDim TableReport(1, ColCount + 3)

            ' With a single stage, the three header rows keep blank labels and the third row is
            ' blank in both columns. With any other stage count, they read "SoilCode:",
            ' "SoilCaseName:" and the "FS:"/"MIN:" pair.
            If UnitConversions.StageCount = 1 Then
                NumberRows += 1
                TableReport(0, NumberRows) = ""
                TableReport(1, NumberRows) = SoilCodeName
                NumberRows += 1
                TableReport(0, NumberRows) = ""
                TableReport(1, NumberRows) = SoilCodeCase.Name
                NumberRows += 1
                TableReport(0, NumberRows) = ""
                TableReport(1, NumberRows) = ""
            Else
                NumberRows += 1
                TableReport(0, NumberRows) = "SoilCode:"
                TableReport(1, NumberRows) = SoilCodeName
                NumberRows += 1
                TableReport(0, NumberRows) = "SoilCaseName:"
                TableReport(1, NumberRows) = SoilCodeCase.Name
                NumberRows += 1
                TableReport(0, NumberRows) = "FS:"
                TableReport(1, NumberRows) = "MIN:"
            End If

        End If

        ' The value joins the load's name, NeweLineForSaveString, ConfigTextTwo and the
        ' coefficient rounded to three decimals. For example, a coefficient of 0.15625 appears as
        ' "kh/a=0.156".
        If Not SeismicCoeff Is Nothing Then
            NumberRows += 1
            TableReport(0, NumberRows) = "Seismic Coeff Value:"
            TableReport(1, NumberRows) = SeismicCoeff.Name & NeweLineForSaveString & GeometryHelpers.ConfigTextTwo & "kh/a=" & Math.Round(SeismicCoeff.Value, 3)

        End If

        ' The label is built from ConfigTextTwo and "Rd/Fr", and the value is always the fixed
        ' text "EC7 RB". The numeric RiskBasedMethodForPileCapacity value itself is not printed.
        If SoilCodeCase.RiskBasedMethodForPileCapacity > 0 Then
            NumberRows += 1
            TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Rd/Fr"
            TableReport(1, NumberRows) = "EC7 RB"

        End If
        ' Overstress is shown as a whole-number percentage, so 0.25 becomes "25%" and 0.125
        ' becomes "13%" or "12%" depending on rounding of the product.
        If SoilCodeCase.HasOverstress Then
            NumberRows += 1
            TableReport(0, NumberRows) = "Vo/V"
            TableReport(1, NumberRows) = Math.Round(SoilCodeCase.Overstress * 100, 0) & "%"

        End If
        ' This row shows FS_DriveActive on its own. The drive earth row below may also append the
        ' same value when it differs from F_DriveEarth.
        If SoilCodeCase.UseCustomFS_DriveActive AndAlso (SoilCodeCase.UseAccidentalCombination Or PrintFS_Drive_Active) Then
            NumberRows += 1
            TableReport(0, NumberRows) = "Drive Active"
            TableReport(1, NumberRows) = SoilCodeCase.FS_DriveActive

        End If

        ' This is a single-stage body with short labels and no "FS" prefix. The other branch
        ' writes the same factors under "FS ...:" labels. It also adds the "No Net" suffix and the
        ' gBearingMSE row, and it writes "NA" instead of "Xx" for a wall without its own factor.
        If UnitConversions.StageCount = 1 Then
            NumberRows += 1
            TableReport(0, NumberRows) = "Seismic"
            TableReport(1, NumberRows) = SoilCodeCase.F_EQ

            NumberRows += 1
            TableReport(0, NumberRows) = "Liquefaction"
            TableReport(1, NumberRows) = SoilCodeCase.F_LV

            NumberRows += 1
            TableReport(0, NumberRows) = "Water Lift Via"
            TableReport(1, NumberRows) = SoilCodeCase.F_LP

            ' The value is "γGA" followed by the maximum and minimum of FS_AccidentalTertiary,
            ' each rounded to three decimals. For example, 1.1 and 0.9 give "γGA1.1/0.9".
            If SoilCodeCase.HasAccidentalEC7 And SoilCodeCase.HasExtendedBS_6349_definitions = False Then


                NumberRows += 1
                TableReport(0, NumberRows) = "Accidental"
                TableReport(1, NumberRows) = "γGA" & Math.Round(SoilCodeCase.FS_AccidentalTertiary.ValMax, 3) & "/" & Math.Round(SoilCodeCase.FS_AccidentalTertiary.ValMin, 3)

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "Anchor Tendon"
            TableReport(1, NumberRows) = SoilCodeCase.F_ANCH_T

            NumberRows += 1
            TableReport(0, NumberRows) = "Anchor Pullout"
            TableReport(1, NumberRows) = SoilCodeCase.F_ANCH_P

            NumberRows += 1
            TableReport(0, NumberRows) = "Friction"
            TableReport(1, NumberRows) = SoilCodeCase.F_Fr

            NumberRows += 1
            TableReport(0, NumberRows) = "Cohesion"
            TableReport(1, NumberRows) = SoilCodeCase.F_C

            NumberRows += 1
            TableReport(0, NumberRows) = "Undrained Cohesion"
            TableReport(1, NumberRows) = SoilCodeCase.F_Su

            NumberRows += 1
            TableReport(0, NumberRows) = "Drive Earth"
            TableReport(1, NumberRows) = SoilCodeCase.F_DriveEarth
            ' The active and at-rest factors are appended only when they differ from F_DriveEarth.
            ' For example, F_DriveEarth 1.35, FS_DriveActive 1.5 and FS_DriveAtRest 1.35 give
            ' "1.35, 1.5".
            If SoilCodeCase.UseCustomFS_DriveActive Then
                If SoilCodeCase.FS_DriveActive <> SoilCodeCase.F_DriveEarth Then
                    TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", " & SoilCodeCase.FS_DriveActive
                End If
            End If
            If SoilCodeCase.UseCustomFS_DriveActive Then
                If SoilCodeCase.FS_DriveAtRest <> SoilCodeCase.F_DriveEarth Then
                    TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", " & SoilCodeCase.FS_DriveAtRest
                End If
            End If


            ' This suffix is appended after any drive values, so the example above becomes "1.35,
            ' 1.5 G.F.".
            If SoilCodeCase.UseGlobalMultiplierInParatie Then
                TableReport(1, NumberRows) = TableReport(1, NumberRows) & " G.F."

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "Embedm. Resistance"
            TableReport(1, NumberRows) = SoilCodeCase.F_RES
            ' The non-short-circuit And requires both flags, so DivideRatEnd alone leaves the
            ' resistance value unchanged.
            If SoilCodeCase.UseGlobalMultiplierInParatie = True And SoilCodeCase.DivideRatEnd Then
                TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", G.F./FS"
            End If


            NumberRows += 1
            TableReport(0, NumberRows) = "Water Drive"
            TableReport(1, NumberRows) = SoilCodeCase.F_WaterDR

            NumberRows += 1
            TableReport(0, NumberRows) = "Water Resist."
            TableReport(1, NumberRows) = SoilCodeCase.F_WaterRES

            ' Both flood rows take their text from ReportAashtoLFstring rather than from direct
            ' conversion of the factor.
            If SoilCodeCase.HasFloodFactor Then
                NumberRows += 1
                TableReport(0, NumberRows) = "Flood Coastal"
                TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FLOOD_COASTAL)

                NumberRows += 1
                TableReport(0, NumberRows) = "Flood Non-Coastal"
                TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FLOOD_NONCOASTAL)

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "gD DST"
            TableReport(1, NumberRows) = SoilCodeCase.F_HYDgDST

            NumberRows += 1
            TableReport(0, NumberRows) = "HYD gSTAB"
            TableReport(1, NumberRows) = SoilCodeCase.F_HYDgSTAB

            NumberRows += 1
            TableReport(0, NumberRows) = "DST Stab."
            TableReport(1, NumberRows) = SoilCodeCase.F_gDSTAB

            NumberRows += 1
            TableReport(0, NumberRows) = "Stabilizing"
            TableReport(1, NumberRows) = SoilCodeCase.F_gSTAB
            ' The gravity wall rows sit between "Stabilizing" and "Wall Vector". ColCount reserves
            ' four or two slots for them under the same two conditions.
            If PrintFSwallVector Then
                If SoilCodeCase.UseCustomGravityWallFactors Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Gravity Wall" & GeometryHelpers.ConfigTextNine & " Sliding"
                    ' Rounding to three decimals turns, for example, 1.23456 into 1.235 before it
                    ' is stored as text.
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gWall_Sliding, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Gravity Wall" & GeometryHelpers.ConfigTextNine & " BackFill"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gBackFill_Sliding, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Bearing Wall" & GeometryHelpers.ConfigTextNine & " Sliding"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gWall_Bearing, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Bearing Wall" & GeometryHelpers.ConfigTextNine & " BackFill"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gBackFill_Bearing, 3)

                Else
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Wall Bearing"
                    TableReport(1, NumberRows) = SoilCodeCase.F_Bearing

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Wall Sliding"
                    TableReport(1, NumberRows) = SoilCodeCase.F_Sliding

                End If
            End If
            NumberRows += 1
            TableReport(0, NumberRows) = "Wall Vector"
            ' When UseWallFS is False, the row is still written, so the slot counted in the base
            ' bound is filled, but its value is the text "Xx" instead of a factor.
            If SoilCodeCase.UseWallFS Then
                TableReport(1, NumberRows) = SoilCodeCase.F_Wall

            Else
                TableReport(1, NumberRows) = "Xx"

            End If

            ' The value is F_Qskin followed by the literal ", Submerged", so 1.2 gives "1.2,
            ' Submerged".
            If SoilCodeCase.AllowFSgeoUSER = False Then
                NumberRows += 1
                TableReport(0, NumberRows) = "q Submerged"
                TableReport(1, NumberRows) = SoilCodeCase.F_Qskin & ", Submerged"

            End If

            ' The two optional rows come first when enabled, followed by the four pile rows.
            ' Together they use the four to six slots reserved above.
            If PrintSubmergedReducing Then


                If PrintFSqSubmerged_Submerged Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "qs Submerged"
                    TableReport(1, NumberRows) = SoilCodeCase.F_QskinNails

                End If

                If PrintFSnailsSubmerged_Submerged Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Pile qs"
                    TableReport(1, NumberRows) = SoilCodeCase.F_QskinNailsTests

                End If

                NumberRows += 1
                TableReport(0, NumberRows) = "Pile Length L"
                TableReport(1, NumberRows) = SoilCodeCase.F_PL

                NumberRows += 1
                TableReport(0, NumberRows) = "Pile Friction"
                TableReport(1, NumberRows) = SoilCodeCase.F_FrNailM

                NumberRows += 1
                TableReport(0, NumberRows) = "Pile Cohesion"
                TableReport(1, NumberRows) = SoilCodeCase.F_CnailM

                NumberRows += 1
                TableReport(0, NumberRows) = "Pile SuDesign"
                TableReport(1, NumberRows) = SoilCodeCase.F_SuNailM

            End If
        Else
            ' This is the multi-stage layout. Row order matches the single-stage block, except
            ' that "FS Accidental" comes before "FS Water Lift:" rather than after it.
            NumberRows += 1
            TableReport(0, NumberRows) = "FS EQ:"
            TableReport(1, NumberRows) = SoilCodeCase.F_EQ

            NumberRows += 1
            TableReport(0, NumberRows) = "FS LV:"
            TableReport(1, NumberRows) = SoilCodeCase.F_LV

            If SoilCodeCase.HasAccidentalEC7 And SoilCodeCase.HasExtendedBS_6349_definitions = False Then


                NumberRows += 1
                TableReport(0, NumberRows) = "FS Accidental"
                TableReport(1, NumberRows) = "γGA" & Math.Round(SoilCodeCase.FS_AccidentalTertiary.ValMax, 3) & "/" & Math.Round(SoilCodeCase.FS_AccidentalTertiary.ValMin, 3)

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Water Lift:"
            TableReport(1, NumberRows) = SoilCodeCase.F_LP

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Anchor Tendon:"
            TableReport(1, NumberRows) = SoilCodeCase.F_ANCH_T

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Anchor Pullout:"
            TableReport(1, NumberRows) = SoilCodeCase.F_ANCH_P

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Friction:"
            TableReport(1, NumberRows) = SoilCodeCase.F_Fr

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Cohesion:"
            TableReport(1, NumberRows) = SoilCodeCase.F_C

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Undrained Cohesion:"
            TableReport(1, NumberRows) = SoilCodeCase.F_Su

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Drive Earth:"
            TableReport(1, NumberRows) = SoilCodeCase.F_DriveEarth

            ' The appending rules are the same as in the single-stage block. Unequal active and
            ' at-rest factors are added in that order, and " G.F." goes last.
            If SoilCodeCase.UseCustomFS_DriveActive Then
                If SoilCodeCase.FS_DriveActive <> SoilCodeCase.F_DriveEarth Then
                    TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", " & SoilCodeCase.FS_DriveActive
                End If
            End If

            If SoilCodeCase.UseCustomFS_DriveActive Then
                If SoilCodeCase.FS_DriveAtRest <> SoilCodeCase.F_DriveEarth Then
                    TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", " & SoilCodeCase.FS_DriveAtRest
                End If
            End If

            If SoilCodeCase.UseGlobalMultiplierInParatie Then
                TableReport(1, NumberRows) = TableReport(1, NumberRows) & " G.F."

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Embedm. Resistance:"
            TableReport(1, NumberRows) = SoilCodeCase.F_RES
            If SoilCodeCase.UseGlobalMultiplierInParatie = True And SoilCodeCase.DivideRatEnd Then
                TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", G.F./FS"
            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Water Drive:"
            TableReport(1, NumberRows) = SoilCodeCase.F_WaterDR
            ' This suffix appears only in this layout. The single-stage "Water Drive" row never
            ' shows it.
            If SoilCodeCase.DoNotUseNetWaterMethod Then
                TableReport(1, NumberRows) = TableReport(1, NumberRows) & ", No Net"

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Water Resist.:"
            TableReport(1, NumberRows) = SoilCodeCase.F_WaterRES
            ' The flood rows use the same labels in both layouts.
            If SoilCodeCase.HasFloodFactor Then
                NumberRows += 1
                TableReport(0, NumberRows) = "Flood Coastal"
                TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FLOOD_COASTAL)

                NumberRows += 1
                TableReport(0, NumberRows) = "Flood Non-Coastal"
                TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FLOOD_NONCOASTAL)

            End If


            NumberRows += 1
            TableReport(0, NumberRows) = "FS gD DST:"
            TableReport(1, NumberRows) = SoilCodeCase.F_HYDgDST

            NumberRows += 1
            TableReport(0, NumberRows) = "FS HYD gSTAB:"
            TableReport(1, NumberRows) = SoilCodeCase.F_HYDgSTAB

            NumberRows += 1
            TableReport(0, NumberRows) = "FS DST Stab.:"
            TableReport(1, NumberRows) = SoilCodeCase.F_gDSTAB

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Stabilizing:"
            TableReport(1, NumberRows) = SoilCodeCase.F_gSTAB

            If PrintFSwallVector Then
                If SoilCodeCase.UseCustomGravityWallFactors Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Gravity Wall" & GeometryHelpers.ConfigTextNine & " Sliding"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gWall_Sliding, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Gravity Wall" & GeometryHelpers.ConfigTextNine & " BackFill"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gBackFill_Sliding, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Bearing Wall" & GeometryHelpers.ConfigTextNine & " Sliding"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gWall_Bearing, 3)

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Bearing Wall" & GeometryHelpers.ConfigTextNine & " BackFill"
                    TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_gBackFill_Bearing, 3)

                Else
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Wall Bearing"
                    TableReport(1, NumberRows) = SoilCodeCase.F_Bearing

                    NumberRows += 1
                    TableReport(0, NumberRows) = "Wall Sliding"
                    TableReport(1, NumberRows) = SoilCodeCase.F_Sliding

                End If
            End If

            ' In the shown code this row appears only in the multi-stage layout, although ColCount
            ' reserves its slot whenever PrintFSgeo is set.
            If PrintFSgeo Then
                NumberRows += 1
                TableReport(0, NumberRows) = "FS gBearingMSE:"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.F_BearingMSE, 3)

            End If

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Wall:"
            ' With UseWallFS False, the value is "NA" here, where the single-stage layout writes
            ' "Xx".
            If SoilCodeCase.UseWallFS Then
                TableReport(1, NumberRows) = SoilCodeCase.F_Wall

            Else
                TableReport(1, NumberRows) = "NA"

            End If

            If SoilCodeCase.AllowFSgeoUSER = False Then
                NumberRows += 1
                TableReport(0, NumberRows) = "FS q Submerged:"
                TableReport(1, NumberRows) = SoilCodeCase.F_Qskin & ", Submerged"

            End If

            If PrintSubmergedReducing Then


                If PrintFSqSubmerged_Submerged Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "qs Submerged"
                    TableReport(1, NumberRows) = SoilCodeCase.F_QskinNails

                End If

                If PrintFSnailsSubmerged_Submerged Then
                    NumberRows += 1
                    TableReport(0, NumberRows) = "Pile qs"
                    TableReport(1, NumberRows) = SoilCodeCase.F_QskinNailsTests

                End If

                ' These four labels carry a leading asterisk and "FS" prefix, unlike the plain
                ' "Pile ..." labels of the single-stage layout.
                NumberRows += 1
                TableReport(0, NumberRows) = "*FS Pile Length L:"
                TableReport(1, NumberRows) = SoilCodeCase.F_PL

                NumberRows += 1
                TableReport(0, NumberRows) = "*FS Pile Friction:"
                TableReport(1, NumberRows) = SoilCodeCase.F_FrNailM

                NumberRows += 1
                TableReport(0, NumberRows) = "*FS Pile Cohesion:"
                TableReport(1, NumberRows) = SoilCodeCase.F_CnailM

                NumberRows += 1
                TableReport(0, NumberRows) = "*FS Pile SuDesign:"
                TableReport(1, NumberRows) = SoilCodeCase.F_SuNailM

            End If
        End If
        ' This block runs after either layout, so it appears for every stage count. Each of its
        ' ten values is formatted by ReportAashtoLFstring. Only "Fa B:" has no "FS" prefix.
        If SoilCodeCase.HasExtendedBS_6349_definitions Then
            NumberRows += 1
            TableReport(0, NumberRows) = "FS WT:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_WT)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS WV:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_WV)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Fa T:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FA_T)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Fa C:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FA_C)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Fa L:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FA_L)


            NumberRows += 1
            TableReport(0, NumberRows) = "Fa B:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_FA_B)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Bt D:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_BT_D)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS M r:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_MR)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS M r E:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_MR_E)

            NumberRows += 1
            TableReport(0, NumberRows) = "FS Theta:"
            TableReport(1, NumberRows) = ReportAashtoLFstring(SoilCodeCase.FS_TH)
        End If
        ' The case flags alone do not print these rows; PrintFSsoilReinfforcement must also be
        ' set. Each of the six labels starts with ConfigTextTwo, and each value is rounded to
        ' three decimals.
        If PrintFSsoilReinfforcement Then
            If SoilCodeCase.UseSoilReinf_FS Then
                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Steel Strips Static"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SteelStrip_Static, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Steel Strips EQ"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SteelStrip_Eq, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Steel Grid Static"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SteelGrid_Static, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Steel Grid EQ"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SteelGrid_Eq, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Geosynthetics Meshes Static"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_Geosynthetics_Static, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = GeometryHelpers.ConfigTextTwo & "Geosynthetics Meshes EQ"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_Geosynthetics_Eq, 3)

            End If
            ' These two rows can appear without the six steel and geosynthetic rows, since each
            ' flag adds its own slots independently in ColCount.
            If SoilCodeCase.UseSoilReinf_FS_GEO Then
                NumberRows += 1
                TableReport(0, NumberRows) = "FS Geo:"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SoilReinforcementGeo, 3)

                NumberRows += 1
                TableReport(0, NumberRows) = "FS Geo EQ:"
                TableReport(1, NumberRows) = Math.Round(SoilCodeCase.FS_SoilReinforcementGeo_EQ, 3)

            End If

        End If


    End Sub

End Module
