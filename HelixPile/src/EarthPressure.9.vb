Partial Module EarthPressure

#Region "Functions"
    'Passive earth pressure coefficient interpolated from the Butee table
    Public Function Kp_ButteeTable(ByRef Phi As Double, ByRef kh As Double, ByRef c_over_gama As Double,
                                   ByRef Feet_unit As Boolean, ByRef Consider_delta_take_account_to_kh As Boolean) As Double
        ' The three inputs are copied so the ByRef arguments are never altered; when Feet_unit is
        ' set all three copies are scaled by the same GetDouble(194) resource, which leaves the
        ' ratios phi/c and kh/c unchanged.
        Dim Phi_Deg As Double = Phi
        Dim kh_Deg As Double = kh
        Dim c_over_gama_Deg As Double = c_over_gama

        If Feet_unit Then
            Phi_Deg *= BinaryResources.GetDouble(194)
            kh_Deg *= BinaryResources.GetDouble(194)
            c_over_gama_Deg *= BinaryResources.GetDouble(194)
        End If

        Dim table_path As String
        Dim row As Integer
        Dim i As Integer
        Dim char_position As Integer
        Dim xls_file_int As Integer
        Dim min_first_row As Integer
        Dim min_last_row As Integer
        Dim max_first_row As Integer
        Dim max_last_row As Integer
        Dim xls_array() As String
        ' This starting value is what the method returns if any later step throws, because the
        ' Catch below discards the exception and falls through to the Return.
        Dim Butee_table_result As Double = BinaryResources.GetDouble(9)
        Dim kh_ratio As Double
        Dim phi_ratio As Double
        Dim kh_ratio_low As Double
        Dim kh_ratio_high As Double
        Dim c_column_low As Integer
        Dim c_column_high As Integer
        Dim kh_block_low As Integer
        Dim kh_block_high As Integer
        Dim q11 As Double
        Dim q12 As Double
        Dim q21 As Double
        Dim q22 As Double
        Dim x1_table As Double
        Dim x2_table As Double

        Try
            'Ratio of kh to c/gamma
            If c_over_gama_Deg = BinaryResources.GetDouble(8) Then
                kh_ratio = BinaryResources.GetDouble(8)
            Else
                kh_ratio = Math.Abs(-kh_Deg / c_over_gama_Deg)
            End If

            ' The file number comes from the ElementCount22 resource; the next block tries to
            ' close that number first, ignoring any failure, so a handle left open on that number
            ' is released before FileOpen reuses it.
            xls_file_int = BinaryResources.GetInt(ElementCount22)
            table_path = UnitConversions.ProjectFolder
            table_path &= TextDecoder.Decode("", 63430)

            Dim c1_table As Double
            Dim c2_table As Double
            Dim kp_row_1 As Double
            Dim kp_row_2 As Double
            Dim kp_kh_low As Double
            Dim kp_kh_high As Double

            Try
                Dim filez(BinaryResources.GetInt(0) - 1) As Integer
                filez(BinaryResources.GetInt(1)) = xls_file_int
                FileClose(filez)
            Catch ex As Exception
            End Try

            FileOpen(xls_file_int, table_path, CType(BinaryResources.GetInt(0), OpenMode))

            'Reading Butee table
            i = -1
            ' Each line is stored with a decoded suffix appended and then passed to
            ' UnitConversions.Smart_DecimalStringReplace; xls_array grows by one element per line,
            ' with ReDim Preserve keeping the lines already read.
            Do While Not EOF(xls_file_int)
                i = i + BinaryResources.GetInt(0)
                ReDim Preserve xls_array(i + BinaryResources.GetInt(0) - 1)
                xls_array(i) = LineInput(xls_file_int) & TextDecoder.Decode("", 57957)

                UnitConversions.Smart_DecimalStringReplace(xls_array(i), TextDecoder.Decode("", 58252))

                ' Only for a zero kh_ratio does reading stop early, at index GetInt(69), fixing
                ' the first block's rows here; if the file ends before that index, both row bounds
                ' keep their default of zero.
                If kh_ratio = BinaryResources.GetDouble(8) And i = BinaryResources.GetInt(69) Then
                    min_first_row = BinaryResources.GetInt(3)
                    min_last_row = BinaryResources.GetInt(68)
                    Exit Do
                End If
            Loop

            row = row

            ' The lower clamp matches the GetDouble(3) starting x of every row bracket, so
            ' phi_ratio cannot fall before the first row of a block; the upper clamp is the
            ' GetDouble(9) resource.
            If c_over_gama_Deg = BinaryResources.GetDouble(8) Then
                phi_ratio = BinaryResources.GetDouble(8)
            Else
                phi_ratio = Phi_Deg / c_over_gama_Deg
            End If
            phi_ratio = Math.Max(phi_ratio, BinaryResources.GetDouble(3))
            phi_ratio = Math.Min(phi_ratio, BinaryResources.GetDouble(9))

            ' CInt rounds to the nearest integer, with halves to even, instead of truncating: a
            ' quotient of 2.6 selects block 3 as the low block and 4 as the high one.
            kh_block_low = CInt(kh_ratio / BinaryResources.GetDouble(Sixteen))
            kh_block_high = kh_block_low + BinaryResources.GetInt(0)

            ' Both blocks share one cap, so large kh ratios can make them equal; the second block
            ' search and the kh interpolation then collapse onto the low block's value.
            kh_block_low = Math.Min(kh_block_low, BinaryResources.GetInt(ActiveEarthPressureRowIndex))
            kh_block_high = Math.Min(kh_block_high, BinaryResources.GetInt(ActiveEarthPressureRowIndex))

            ' These turn block numbers back into kh ratios, forming the bracket for the final
            ' interpolation on kh_ratio.
            kh_ratio_low = BinaryResources.GetDouble(Sixteen) * kh_block_low
            kh_ratio_high = BinaryResources.GetDouble(Sixteen) * kh_block_high

            ' The column number chooses which delimited field is read (column plus GetInt(3)),
            ' while c1_table and c2_table, the column numbers times GetInt(3), are the c
            ' coordinates used in the interpolation.
            c_column_low = CInt(c_over_gama_Deg / BinaryResources.GetDouble(Eleven))
            c_column_low = Math.Min(c_column_low, BinaryResources.GetInt(70))
            c1_table = c_column_low * BinaryResources.GetInt(3)
            c_column_high = c_column_low + BinaryResources.GetInt(0)
            c_column_high = Math.Min(c_column_high, BinaryResources.GetInt(71))
            c2_table = c_column_high * BinaryResources.GetInt(3)

            ' Defaulting the high block to the low one makes the later max_first_row <>
            ' min_first_row test skip the second search when kh_ratio is zero.
            max_first_row = min_first_row
            max_last_row = min_last_row

            ' For a nonzero ratio each kh block starts GetInt(69) rows after the previous one,
            ' offset by GetInt(3), and its search spans GetInt(42) rows from that start.
            If kh_ratio > BinaryResources.GetDouble(8) Then
                min_first_row = BinaryResources.GetInt(3) + kh_block_low * BinaryResources.GetInt(69)
                min_last_row = min_first_row + BinaryResources.GetInt(42)
                max_first_row = BinaryResources.GetInt(3) + kh_block_high * BinaryResources.GetInt(69)
                max_last_row = max_first_row + BinaryResources.GetInt(42)
            End If

            row = row

            ' Each row covers a phi bracket one Sixteen step wide, starting at GetDouble(3) for
            ' the block's first row; the loop stops at the first row that passes the flag test. If
            ' none does, q11 to q22 keep their earlier values, zero on first use, and x1_table and
            ' x2_table keep the last row's bracket.
            For row = min_first_row To min_last_row - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                x1_table = BinaryResources.GetDouble(3) + (row - min_first_row) * BinaryResources.GetDouble(Sixteen)
                x2_table = BinaryResources.GetDouble(3) + (row + BinaryResources.GetInt(0) - min_first_row) * BinaryResources.GetDouble(Sixteen)

                If (If(Not (phi_ratio >= x1_table), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (phi_ratio <= x2_table), 1, 0) = BinaryResources.GetInt(1)) Then
                    ' q11 and q12 come from the matched row at the low and high c columns, q21 and
                    ' q22 from the row below it; CDbl throws on text that is not numeric, which
                    ' sends control to the outer Catch and returns the starting result.
                    q11 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_low + BinaryResources.GetInt(3), char_position))
                    q12 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_high + BinaryResources.GetInt(3), char_position))
                    q21 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row + BinaryResources.GetInt(0)), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_low + BinaryResources.GetInt(3), char_position))
                    q22 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row + BinaryResources.GetInt(0)), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_high + BinaryResources.GetInt(3), char_position))
                    Exit For
                End If
            Next

            ' Rounding happens after the row is chosen, so it changes only the phi interpolation,
            ' not which row is read.
            x1_table = Math.Round(x1_table, BinaryResources.GetInt(0))
            x2_table = Math.Round(x2_table, BinaryResources.GetInt(0))

            ' The lookup runs in two stages: each of the two rows is evaluated at c_over_gama_Deg
            ' between c1_table and c2_table, then the two row results are combined at phi_ratio
            ' between x1_table and x2_table.
            kp_row_1 = GeometryHelpers.Find_VALinBetweenX(c_over_gama_Deg, c1_table, q11, c2_table, q12)
            kp_row_2 = GeometryHelpers.Find_VALinBetweenX(c_over_gama_Deg, c1_table, q21, c2_table, q22)
            kp_kh_low = GeometryHelpers.Find_VALinBetweenX(phi_ratio, x1_table, kp_row_1, x2_table, kp_row_2)
            ' Seeding the high value with the low one means a single-block lookup ends with both
            ' equal.
            kp_kh_high = kp_kh_low

            ' The second block is searched only when its start row differs, which happens only for
            ' a nonzero kh_ratio whose two blocks did not collapse under the cap.
            If max_first_row <> min_first_row Then
                For row = max_first_row To max_last_row - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    x1_table = BinaryResources.GetDouble(3) + (row - max_first_row) * BinaryResources.GetDouble(Sixteen)
                    x2_table = BinaryResources.GetDouble(3) + (row + BinaryResources.GetInt(0) - max_first_row) * BinaryResources.GetDouble(Sixteen)

                    If (If(Not (phi_ratio >= x1_table), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (phi_ratio <= x2_table), 1, 0) = BinaryResources.GetInt(1)) Then
                        q11 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_low + BinaryResources.GetInt(3), char_position))
                        q12 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_high + BinaryResources.GetInt(3), char_position))
                        q21 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row + BinaryResources.GetInt(0)), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_low + BinaryResources.GetInt(3), char_position))
                        q22 = CDbl(GeometryHelpers.GetString_SkipChar(xls_array(row + BinaryResources.GetInt(0)), BinaryResources.GetInt(1), ChrW(BinaryResources.GetInt(ElementCount20)), ChrW(BinaryResources.GetInt(ElementCount20)), c_column_high + BinaryResources.GetInt(3), char_position))
                        Exit For
                    End If
                Next

                ' Reuses the c columns from the low block, so both kh blocks are evaluated at the
                ' same c coordinates, in the same order of steps as the first block.
                kp_row_1 = GeometryHelpers.Find_VALinBetweenX(c_over_gama_Deg, c1_table, q11, c2_table, q12)
                kp_row_2 = GeometryHelpers.Find_VALinBetweenX(c_over_gama_Deg, c1_table, q21, c2_table, q22)

                x1_table = Math.Round(x1_table, BinaryResources.GetInt(0))
                x2_table = Math.Round(x2_table, BinaryResources.GetInt(0))

                kp_kh_high = GeometryHelpers.Find_VALinBetweenX(phi_ratio, x1_table, kp_row_1, x2_table, kp_row_2)
            End If

            kh_ratio_low = Math.Round(kh_ratio_low, BinaryResources.GetInt(0))
            kh_ratio_high = Math.Round(kh_ratio_high, BinaryResources.GetInt(0))

            ' Equal bracket ends would leave a zero-width interval for the interpolation, so the
            ' low block's value is used directly in that case.
            If kh_ratio_low <> kh_ratio_high Then
                Butee_table_result = GeometryHelpers.Find_VALinBetweenX(kh_ratio, kh_ratio_low, kp_kh_low, kh_ratio_high, kp_kh_high)
            Else
                Butee_table_result = kp_kh_low
            End If

            ' The optional factor uses the cosine of the scaled kh value itself, not kh_ratio,
            ' converted through the AngleScale and GetDouble(90) resources.
            If Consider_delta_take_account_to_kh Then
                Butee_table_result *= Math.Cos(kh_Deg * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))
            End If

            ' For zero c_over_gama every table result is discarded and the starting value
            ' returned, although the file has still been opened and read.
            If c_over_gama_Deg = BinaryResources.GetDouble(8) Then
                Butee_table_result = BinaryResources.GetDouble(9)
            End If

        Catch ex As Exception
        End Try

        Return Butee_table_result
    End Function

    ''' <summary>
    ''' Each E estimator shares one pattern: a closed form in Nspt scaled by GetDouble(86), then,
    ''' unless unit_system equals GetInt(3), multiplied by the SectionModulus ratio between
    ''' MaterialTable entry GetInt(0) and entry unit_system minus GetInt(0). No exception handling
    ''' is present, so a bad index propagates to the caller.
    ''' </summary>
    Public Function Soil_EST_E_RandolphNSPT(ByRef Nspt As Double, ByRef factor As Double, ByRef unit_system As Integer) As Double
        Dim result As Double = Nspt * (BinaryResources.GetDouble(Eleven) * (BinaryResources.GetDouble(9) + factor)) * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_DApollonia1970(ByRef Nspt As Double, unit_system As Integer) As Double
        ' Linear in Nspt, with the GetDouble(377) intercept added before the common scaling.
        Dim result As Double = (BinaryResources.GetDouble(377) + BinaryResources.GetDouble(234) * Nspt) * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_BowlesSandGravel1(ByRef Nspt As Double, unit_system As Integer) As Double
        ' Proportional to Nspt shifted by GetDouble(92), the same shift used by the other Bowles
        ' estimators.
        Dim result As Double = BinaryResources.GetDouble(51) * (Nspt + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_Mudstone(ByRef Nspt As Double, unit_system As Integer) As Double
        ' Unlike its neighbours, this estimator has no GetDouble(86) factor, so its base value is
        ' the raw product before any unit conversion.
        Dim result As Double = BinaryResources.GetDouble(2117) * Nspt
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_BowlesSandGravel2(ByRef Nspt As Double, unit_system As Integer) As Double
        Dim result As Double
        ' At the GetDouble(96) threshold an extra GetDouble(Eleven) term is added inside the
        ' brackets, so the result jumps by that term times GetDouble(86) as Nspt crosses it.
        If Nspt < BinaryResources.GetDouble(96) Then
            result = BinaryResources.GetDouble(111) * (Nspt + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
        Else
            result = (BinaryResources.GetDouble(111) * (Nspt + BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(Eleven)) * BinaryResources.GetDouble(86)
        End If
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_BowlesSiltySand(ByRef Nspt As Double, unit_system As Integer) As Double
        ' Same shape as the first Bowles estimator with the GetDouble(5) slope.
        Dim result As Double = BinaryResources.GetDouble(5) * (Nspt + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_25NSPT(ByRef Nspt As Double, ByRef unit_system As Integer) As Double
        ' Directly proportional to Nspt, so doubling Nspt doubles the result before rounding.
        Dim result As Double = Nspt * BinaryResources.GetDouble(101) * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return Math.Round(result, BinaryResources.GetInt(0))
    End Function

    Public Function Soil_EST_E_qC(ByRef qc As Double, ByRef sigma_v As Double, ByRef unit_system As Integer) As Double
        ' Proportional to qc; this is the only E estimator here that returns without rounding.
        Dim result As Double = BinaryResources.GetDouble(1602) * qc * BinaryResources.GetDouble(86)
        If unit_system <> BinaryResources.GetInt(3) Then
            result *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
        End If
        Return result
    End Function

    ''' <summary>
    ''' A sum of powers of Nspt divided by GetDouble(86) and capped above at GetDouble(88); no lower
    ''' cap is applied. Soil_EST_GT_Nspt calls this overload.
    ''' </summary>
    Public Function Soil_EST_DR_Sand_Nspt(ByRef Nspt As Double) As Double
        Dim divisor As Double = BinaryResources.GetDouble(86)
        Return Math.Min((BinaryResources.GetDouble(3519) * Nspt ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(3520) * Nspt ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(3521) * Nspt + BinaryResources.GetDouble(3522)) / divisor, BinaryResources.GetDouble(88))
    End Function

    ''' <summary>
    ''' The arithmetic duplicates the one-argument overload and must be kept identical to it; only
    ''' the formula text is extra.
    ''' </summary>
    Public Function Soil_EST_DR_Sand_Nspt(ByRef Nspt As Double, ByRef formula As FormulaFormatting.FractionBuilder) As Double
        Dim divisor As Double = BinaryResources.GetDouble(86)
        Dim result As Double
        With formula
            .Add_SimpleText(TextDecoder.Decode("", 60158))
        End With
        result = Math.Min((BinaryResources.GetDouble(3519) * Nspt ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(3520) * Nspt ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(3521) * Nspt + BinaryResources.GetDouble(3522)) / divisor, BinaryResources.GetDouble(88))
        With formula
            .Add_ThreeParameterMerge(TextDecoder.Decode("", 58326), "", TextDecoder.Decode("", 60716), TextDecoder.Decode("", 60655),
                                     TextDecoder.Decode("", 58556), TextDecoder.Decode("", 57992), "", TextDecoder.Decode("", 58574),
                                     TextDecoder.Decode("", 60655), TextDecoder.Decode("", 58292), TextDecoder.Decode("", 61771),
                                     TextDecoder.Decode("", 59751), "", "", "", CStr(Math.Round(result, BinaryResources.GetInt(2))),
                                     TextDecoder.Decode("", 60005))
        End With
        Return result
    End Function

    ''' <summary>
    ''' Math.Log10 and Math.Sqrt return infinities instead of throwing, and the clamps then absorb
    ''' them: qc of zero gives a log of negative infinity and the lower bound, while sigma_v of zero
    ''' gives positive infinity and the upper bound.
    ''' </summary>
    Public Function Soil_EST_DR_Sand_Qc_Jamiolkowski1988(ByRef qc As Double, ByRef sigma_v As Double, ByRef unit_system As Integer) As Double
        Dim pressure As Double = BinaryResources.GetDouble(323)
        Dim Dr As Double
        Try
            If unit_system <> BinaryResources.GetInt(3) Then
                pressure *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit_system - BinaryResources.GetInt(0)).SectionModulus
            End If
            Dr = BinaryResources.GetDouble(3067) * (Math.Log10(qc / Math.Sqrt(pressure * sigma_v)) - BinaryResources.GetDouble(9))
        Catch ex As Exception
            Dr = BinaryResources.GetDouble(8)
        End Try
        Dr = Math.Max(Dr, BinaryResources.GetDouble(8))
        Dr = Math.Min(Dr, BinaryResources.GetDouble(88))
        Return Math.Round(Dr, BinaryResources.GetInt(3))
    End Function

    ''' <summary>
    ''' unit_system is a Double here; above GetDouble(9) both the factor and the floor are replaced
    ''' and scaled by the CohesionCoefficient ratio, with the table index taken as CInt of
    ''' unit_system minus GetDouble(9). The result is never below min_Su.
    ''' </summary>
    Public Function Soil_EST_Su_Nspt(ByRef Nspt As Double, ByRef unit_system As Double) As Double
        Dim factor As Double = BinaryResources.GetDouble(3523)
        Dim min_Su As Double = BinaryResources.GetDouble(137)
        If unit_system > BinaryResources.GetDouble(9) Then
            min_Su = BinaryResources.GetDouble(85)
            factor = BinaryResources.GetDouble(3524)
            min_Su *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
            factor *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
        End If
        Return Math.Max(BinaryResources.GetDouble(434) * Nspt * factor, min_Su)
    End Function

    ''' <summary>
    ''' Computes as Soil_EST_Su_Nspt does, except that the default factor and floor come from
    ''' different resources; the three recorded steps show the product, the floor and the chosen
    ''' maximum, labelled with the project unit name.
    ''' </summary>
    Public Function Soil_EST_Su_Nspt_KSF(ByRef Nspt As Double, ByRef unit_system As Double, ByRef formula As FormulaFormatting.FractionBuilder) As Double
        Dim factor As Double = BinaryResources.GetDouble(3525)
        Dim min_Su As Double = BinaryResources.GetDouble(82)
        If unit_system > BinaryResources.GetDouble(9) Then
            min_Su = BinaryResources.GetDouble(85)
            factor = BinaryResources.GetDouble(3524)
            min_Su *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
            factor *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
        End If
        Dim Su As Double
        With formula
            .Add_TwoParameterMultiply(TextDecoder.Decode("", 59160), TextDecoder.Decode("", 58867), TextDecoder.Decode("", 63555),
                                      TextDecoder.Decode("", 63466), CStr(Math.Round(factor, BinaryResources.GetInt(Sixteen))), "",
                                      CStr(Math.Round(BinaryResources.GetDouble(434) * Nspt * factor, BinaryResources.GetInt(2))),
                                      CountryLookup.Project3D.GeneralInfo.UnitName)
        End With
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 59160), TextDecoder.Decode("", 62980), CStr(Math.Round(min_Su, BinaryResources.GetInt(2))),
                             CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57546))
        End With
        Su = Math.Max(BinaryResources.GetDouble(434) * Nspt * factor, min_Su)
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 59160), TextDecoder.Decode("", 58867), CStr(Math.Round(Su, BinaryResources.GetInt(2))),
                             CountryLookup.Project3D.GeneralInfo.UnitName)
        End With
        Return Su
    End Function

    ''' <summary>
    ''' Numbers match the previous overload; project_info supplies only the unit labels through
    ''' Grade, while unit_system still decides the conversion.
    ''' </summary>
    Public Function Soil_EST_Su_Nspt_KSF(ByRef Nspt As Double, ByRef unit_system As Double, ByRef formula As FormulaFormatting.FractionBuilder,
                                         ByRef project_info As ProjectInfoHelper.ProjectInfo2) As Double
        Dim factor As Double = BinaryResources.GetDouble(3525)
        Dim min_Su As Double = BinaryResources.GetDouble(82)
        If unit_system > BinaryResources.GetDouble(9) Then
            min_Su = BinaryResources.GetDouble(85)
            factor = BinaryResources.GetDouble(3524)
            min_Su *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
            factor *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).CohesionCoefficient
        End If
        Dim Su As Double
        With formula
            .Add_TwoParameterMultiply(TextDecoder.Decode("", 57539), TextDecoder.Decode("", 59810), TextDecoder.Decode("", 62972),
                                      TextDecoder.Decode("", 62973), CStr(Math.Round(factor, BinaryResources.GetInt(Sixteen))), "",
                                      CStr(Math.Round(BinaryResources.GetDouble(434) * Nspt * factor, BinaryResources.GetInt(2))),
                                      project_info.Grade & TextDecoder.Decode("", 62984))
        End With
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 57539), TextDecoder.Decode("", 62638), CStr(Math.Round(min_Su, BinaryResources.GetInt(2))),
                             project_info.Grade & TextDecoder.Decode("", 59086))
        End With
        Su = Math.Max(BinaryResources.GetDouble(434) * Nspt * factor, min_Su)
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 57539), TextDecoder.Decode("", 59810), CStr(Math.Round(Su, BinaryResources.GetInt(2))),
                             project_info.Grade)
        End With
        Return Su
    End Function

    ''' <summary>
    ''' Here the unit test reads project_info.UnitSystem against GetInt(0), and coefficient replaces
    ''' the GetDouble(434) multiplier. Example: Nspt 10 with the default 0.065 gives 0.65 times
    ''' factor, which is then raised to min_Su if smaller.
    ''' </summary>
    Public Function Soil_EST_Su_Nspt_KSF_Extended(ByRef Nspt As Double, ByRef project_info As ProjectInfoHelper.ProjectInfo2,
                                                  ByRef formula As FormulaFormatting.FractionBuilder,
                                                  Optional ByRef coefficient As Double = 0.065) As Double
        Dim factor As Double = BinaryResources.GetDouble(3525)
        Dim min_Su As Double = BinaryResources.GetDouble(82)
        If project_info.UnitSystem > BinaryResources.GetInt(0) Then
            min_Su = BinaryResources.GetDouble(85)
            factor = BinaryResources.GetDouble(3524)
            min_Su *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(project_info.UnitSystem - BinaryResources.GetInt(0)).CohesionCoefficient
            factor *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(project_info.UnitSystem - BinaryResources.GetInt(0)).CohesionCoefficient
        End If
        Dim Su As Double
        With formula
            .Add_TwoParameterMultiply(TextDecoder.Decode("", 63566), TextDecoder.Decode("", 60534),
                                      GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63175), TextDecoder.Decode("", 57417),
                                      CStr(Math.Round(factor, BinaryResources.GetInt(Sixteen))), coefficient & "",
                                      CStr(Math.Round(coefficient * Nspt * factor, BinaryResources.GetInt(2))),
                                      project_info.Grade)
        End With
        With formula
            .Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", CStr(Math.Round(coefficient, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57761))
        End With
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 63566), TextDecoder.Decode("", 60324), CStr(Math.Round(min_Su, BinaryResources.GetInt(2))),
                             project_info.Grade & TextDecoder.Decode("", 58805))
        End With
        Su = Math.Max(coefficient * Nspt * factor, min_Su)
        With formula
            .Add_SimpleEqual(TextDecoder.Decode("", 63566), TextDecoder.Decode("", 60534), CStr(Math.Round(Su, BinaryResources.GetInt(2))),
                             project_info.Grade)
        End With
        Return Su
    End Function

    ''' <summary>
    ''' Double division by zero does not throw, so Nk of zero yields infinity or NaN rather than the
    ''' Catch value; qc below sigma_v gives a negative Su, as no floor is applied.
    ''' </summary>
    Public Function Soil_EST_Su_qCNK(ByRef sigma_v As Double, ByRef Nk As Double, ByRef qc As Double) As Double
        Dim Su As Double
        Try
            Su = (qc - sigma_v) / Nk
        Catch ex As Exception
            Su = BinaryResources.GetDouble(8)
        End Try
        Return Su
    End Function

    ''' <summary>
    ''' Su_ratio is also an output: callers receive the computed ratio, or the GetDouble(8) value on
    ''' failure. Only Su is floored on return; the ratio is left unclamped.
    ''' </summary>
    Public Function Soil_EST_Su_PI_OCR(ByRef OCR As Double, ByRef sigma_v As Double, ByRef plasticity_index As Double, ByRef Su_ratio As Double) As Double
        Dim Su As Double
        Try
            Su_ratio = (BinaryResources.GetDouble(970) + BinaryResources.GetDouble(2914) * plasticity_index) * OCR ^ BinaryResources.GetDouble(155)
            Su = Su_ratio * sigma_v
        Catch ex As Exception
            Su = BinaryResources.GetDouble(8)
            Su_ratio = BinaryResources.GetDouble(8)
        End Try
        Return Math.Max(Su, BinaryResources.GetDouble(8))
    End Function

    ''' <summary>
    ''' A sum of powers of Nspt divided by GetDouble(320), with no bounds applied to the angle it
    ''' returns.
    ''' </summary>
    Public Function Soil_EST_FR_Sand_Nspt(ByRef Nspt As Double) As Double
        Dim divisor As Double = BinaryResources.GetDouble(320)
        Return (BinaryResources.GetDouble(3526) * Nspt ^ BinaryResources.GetDouble(Fifteen) + BinaryResources.GetDouble(3527) * Nspt ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(3528) * Nspt ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(3529) * Nspt + BinaryResources.GetDouble(3530)) / divisor
    End Function

    ''' <summary>
    ''' The exponential term is scaled by Nspt, so the result moves monotonically away from
    ''' GetDouble(3531) as Nspt grows, its direction set by the sign of the resource constants.
    ''' </summary>
    Public Function Soil_EST_FR_Peck1974_Nspt(ByRef Nspt As Double) As Double
        Return BinaryResources.GetDouble(3531) - BinaryResources.GetDouble(3532) * Math.Exp(BinaryResources.GetDouble(3533) * Nspt)
    End Function

    ''' <summary>
    ''' A density ratio is computed first, either from Nspt or, when soil_kind equals GetInt(3),
    ''' from the sand relative density estimate, and then placed between unit-weight bounds chosen
    ''' by soil_kind and unit_system. If no unit test matches or soil_kind hits no Case, both bounds
    ''' stay zero and zero is returned.
    ''' </summary>
    Public Function Soil_EST_GT_Nspt(ByRef Nspt As Double, soil_kind As Integer, ByRef unit_system As Double) As Double
        Dim gamma_max As Double
        Dim gamma_min As Double
        Dim density_ratio As Double
        Dim decimals As Integer = BinaryResources.GetInt(1)

        If soil_kind <> BinaryResources.GetInt(3) Then
            density_ratio = Nspt / BinaryResources.GetDouble(195)
        Else
            density_ratio = Soil_EST_DR_Sand_Nspt(Nspt) / BinaryResources.GetDouble(88)
        End If

        ' This branch converts the bounds by the Gravity ratio and rounds to GetInt(0) decimals;
        ' Case 0 caps the ratio at GetDouble(102), the others at GetDouble(9), and no lower cap
        ' exists. If both unit tests hold, the next block's values replace these.
        If unit_system >= BinaryResources.GetDouble(Eleven) Then
            decimals = BinaryResources.GetInt(0)
            Select Case soil_kind
                Case 0
                    gamma_max = BinaryResources.GetDouble(1034)
                    gamma_min = BinaryResources.GetDouble(377)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(102))
                Case 1
                    gamma_max = BinaryResources.GetDouble(1034)
                    gamma_min = BinaryResources.GetDouble(377)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(9))
                Case 2
                    gamma_max = BinaryResources.GetDouble(306)
                    gamma_min = BinaryResources.GetDouble(831)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(9))
            End Select
            gamma_max *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).Gravity
            gamma_min *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(CInt(unit_system - BinaryResources.GetDouble(9))).Gravity
        End If

        If unit_system = BinaryResources.GetDouble(9) Then
            Select Case soil_kind
                Case 0
                    gamma_max = BinaryResources.GetDouble(691)
                    gamma_min = BinaryResources.GetDouble(1047)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(102))
                Case 1
                    gamma_max = BinaryResources.GetDouble(109)
                    gamma_min = BinaryResources.GetDouble(88)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(9))
                Case 2
                    gamma_max = BinaryResources.GetDouble(109)
                    gamma_min = BinaryResources.GetDouble(1047)
                    density_ratio = Math.Min(density_ratio, BinaryResources.GetDouble(9))
            End Select
        End If

        ' Interpolates linearly between the bounds: a ratio of 0.5 with bounds 16 and 20 gives 16
        ' + 0.5 × 4 = 18.
        Return Math.Round(density_ratio * (gamma_max - gamma_min) + gamma_min, decimals)
    End Function
#End Region
End Module
