Partial Friend Module SlopeStability2


#Region "Slope Analysis Classes"
    Partial Public Class SoilNail

        ''' <summary>
        ''' Builds a transposed summary in which the first index selects a field and the second
        ''' selects a column. The columns are, in order: field labels with unit text, project
        ''' attributes, then one column per soil nail in USet. Every nail is reported at a single
        ''' critical stage. If the placeholder test further down holds, only a column of "-" cells
        ''' is written before returning. Any exception is swallowed and leaves the table partly
        ''' filled.
        ''' </summary>
        Public Sub GenerateResultTableAllStages(ByRef TableDimensions(,) As String, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef USet As SummaryTableBuilder.DesignSection)

            Dim m As Integer
            Dim n2 As Integer = -1

            Try

                Dim ActualIteration As Boolean

                ' Both n2 and ActualIteration depend on whether USet has any nails. n2 drives the
                ' width of the table and whether nail columns are written. ActualIteration feeds
                ' the placeholder test.
                If USet.SoilNails.Count = 0 Then
                    n2 = BinaryResources.GetInt(1)
                    ActualIteration = CBool(BinaryResources.GetInt(1))
                Else
                    n2 = USet.SoilNails.Count - BinaryResources.GetInt(0)
                    ActualIteration = CBool(BinaryResources.GetInt(0))
                End If

                ' Critical_Stage stays -1 when no stage passes both tests in the loop below.
                ' Critic_B starts from BinaryResources.GetDouble(3251), so only offsets below that
                ' starting value can select a stage.
                Dim Critical_Stage As Integer = -1
                Dim Critic_B As Double = BinaryResources.GetDouble(3251)

                ' Scans the stages of the wall at index BinaryResources.GetInt(1) and keeps the
                ' flagged stage (co set) with the smallest WallSpacing.Offset. The comparison is
                ' strict, so on a tie the earlier stage wins. Example: flagged offsets 3.0, 1.5,
                ' 1.5 select the first stage with 1.5.
                For c As Integer = BinaryResources.GetInt(1) To USet.GetNumberOfStages() Step BinaryResources.GetInt(0)

                    If USet.Walls(BinaryResources.GetInt(1)).Stages(c).co Then
                        If USet.Walls(BinaryResources.GetInt(1)).Stages(c).WallSpacing.Offset < Critic_B Then
                            Critical_Stage = c
                            Critic_B = USet.Walls(BinaryResources.GetInt(1)).Stages(c).WallSpacing.Offset
                        End If
                    End If

                Next

                ' The first dimension holds every field row and the second holds the header
                ' columns plus the nail columns derived from n2. ReDim without Preserve discards
                ' anything the caller's array held.
                ReDim TableDimensions(BinaryResources.GetInt(66) - 1, n2 + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1)

                ' n2_1 is the per-nail row index into CapacityRows, AnchorForce and DampingMatrix.
                ' It is -1 when that nail does not include shear.
                Dim n2_1 As Integer

                ' Both branches write the same cells. They differ only in the second argument
                ' passed to TextDecoder.Decode for unit-dependent labels.
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then 'English to ft

                    TableDimensions(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("Nail IDs", 61639 - 2165)
                    TableDimensions(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("Length Units", 61639 + 241) 'ft, kips
                    TableDimensions(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("Spacing", 61639 + 1742)

                    ' The critical stage name is appended to the spacing label only when a stage
                    ' was found. It is read from USet.Stages, not from the wall's stage list
                    ' scanned above.
                    If Critical_Stage >= BinaryResources.GetInt(1) Then
                        TableDimensions(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) &= TextDecoder.Decode("Factored Pullout (T) [", 59169 - 1392) & USet.Stages(Critical_Stage).Name
                    End If
                    TableDimensions(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("Demand by Ext. Loads (F) [", 58406 + 2758) '[kips/ft]
                    TableDimensions(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("Pullout Grouting (Pg-init) [", 59090 + 466)   '[kips/ft]
                    TableDimensions(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("Pullout Soil (Ps) [", 58868 + 4608) '[kips/ft]
                    TableDimensions(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("Grouting Efficiency (Geff)", 58903 + 2093)
                    TableDimensions(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("Lateral Adhesion (a)", 58892 - 1196)
                    TableDimensions(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("Cross-sectional area (Ab)", 58555 + 1163)   '[in2]
                    TableDimensions(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("Compressive strength of grout (fc)", 58012 - 656)
                    TableDimensions(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("Leff/do", 60228 - 841)
                    TableDimensions(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("FpB", 59204 - 340)
                    TableDimensions(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("Friction coefficient", 58126 + 5449)
                    TableDimensions(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("Increase in shear demand (ooe)", 57898 + 4490)
                    TableDimensions(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("FpV", 57796 + 2851)
                    TableDimensions(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("Normal load (Qw)", 60796 - 1124)
                    TableDimensions(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = TextDecoder.Decode("Friction angle (delta)", 58102 + 3458)
                    TableDimensions(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = TextDecoder.Decode("Yield Stress (Fy)", 57467 + 4727)
                    TableDimensions(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = TextDecoder.Decode("Drill hole diameter (d)", 57344 + 4784)

                    ' m is set to the attribute column, and the first field's label is written
                    ' into it. The same m is reused right after the If block.
                    m = BinaryResources.GetInt(0)
                    TableDimensions(BinaryResources.GetInt(1), m) = TextDecoder.Decode("Factored Shear (V) [", 61656 + 783) 'kips/ft

                Else 'SI

                    ' The SI branch mirrors the English branch cell for cell, so any row added to
                    ' one must be added to the other.
                    TableDimensions(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("Nail IDs", 61639 - 2165)

                    TableDimensions(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("Length Units", 61639 + 2082)

                    TableDimensions(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("Spacing", 61639 - 3081)

                    If Critical_Stage >= BinaryResources.GetInt(1) Then
                        TableDimensions(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) &= TextDecoder.Decode("Factored Pullout (T) [", 59169 - 1392) & USet.Stages(Critical_Stage).Name
                    End If
                    TableDimensions(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("Demand by Ext. Loads (F) [", 58406 + 1103) '[kN/m]
                    TableDimensions(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("Pullout Grouting (Pg-init) [", 59090 - 1218) '[kN/m]
                    TableDimensions(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("Pullout Soil (Ps) [", 58868 - 850) '[kN/m]
                    TableDimensions(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("Grouting Efficiency (Geff)", 58903 + 3988)
                    TableDimensions(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("Lateral Adhesion (a)", 58892 + 2836)
                    TableDimensions(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("Cross-sectional area (Ab)", 58230 + 2662) '[mm2]
                    TableDimensions(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("Compressive strength of grout (fc)", 58012 + 5009)
                    TableDimensions(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("Leff/do", 60228 + 3487)
                    TableDimensions(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("FpB", 59204 - 929)
                    TableDimensions(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("Friction coefficient", 58126 + 1143)
                    TableDimensions(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("Increase in shear demand (ooe)", 57898 + 4370)
                    TableDimensions(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("FpV", 57796 + 3130)
                    TableDimensions(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("Normal load (Qw)", 60796 - 1124)
                    TableDimensions(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = TextDecoder.Decode("Friction angle (delta)", 58102 + 3458)
                    TableDimensions(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = TextDecoder.Decode("Yield Stress (Fy)", 57467 + 1688)
                    TableDimensions(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = TextDecoder.Decode("Drill hole diameter (d)", 57344 + 1967)

                    m = BinaryResources.GetInt(0)
                    ' Both branches leave m at the same column index, so the attribute cells that
                    ' follow land in the same place whichever unit system is active.
                    TableDimensions(BinaryResources.GetInt(1), m) = TextDecoder.Decode("Factored Shear (V) [", 61656 - 584) 'kN/m

                End If

                ' The attribute pairing follows GenerateResultTable: Material for force and
                ' capacity rows, Grade for the next three, then Panel, Primer, Pattern and Finish.
                ' The last row gets a fixed decoded label.
                TableDimensions(BinaryResources.GetInt(0), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(3), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(2), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(15), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(16), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(17), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(18), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(19), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(20), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(21), m) = ProjInfo.Material
                TableDimensions(BinaryResources.GetInt(22), m) = ProjInfo.Grade
                TableDimensions(BinaryResources.GetInt(23), m) = ProjInfo.Grade
                TableDimensions(BinaryResources.GetInt(24), m) = ProjInfo.Grade

                TableDimensions(BinaryResources.GetInt(25), m) = ProjInfo.Panel

                TableDimensions(BinaryResources.GetInt(26), m) = ProjInfo.Primer
                TableDimensions(BinaryResources.GetInt(27), m) = ProjInfo.Pattern

                TableDimensions(BinaryResources.GetInt(28), m) = ProjInfo.Finish
                TableDimensions(BinaryResources.GetInt(14), m) = TextDecoder.Decode("(-)", 59910 + 0)


                ' If(ActualIteration, 1, 0) turns the Boolean into 0 or 1 before the comparison.
                ' Or does not short-circuit, but both operands are plain comparisons. When the
                ' test holds, one column is filled with "-" and the method returns without listing
                ' any nails.
                If If(ActualIteration, 1, 0) = BinaryResources.GetInt(1) Or Critical_Stage < BinaryResources.GetInt(1) Then

                    m = BinaryResources.GetInt(3)

                    TableDimensions(BinaryResources.GetInt(1), m) = TextDecoder.Decode("Nail heads fail", 62540 + 92) ' Pullout F > T [kips/ft]
                    TableDimensions(BinaryResources.GetInt(0), m) = TextDecoder.Decode("Nail heads fail", 62540 + 356)

                    TableDimensions(BinaryResources.GetInt(3), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(2), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(15), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(16), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(17), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(18), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(19), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(20), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(21), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(22), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(23), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(24), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(25), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(26), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(27), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(28), m) = TextDecoder.Decode("-", 60600 - 1833)
                    TableDimensions(BinaryResources.GetInt(14), m) = TextDecoder.Decode("-", 60600 - 1833)

                    Exit Sub

                End If

                ' Nail columns are written only when n2 reaches BinaryResources.GetInt(1).
                If n2 >= BinaryResources.GetInt(1) Then

                    ' Every nail is read at the same stage index i0, the critical stage. Each
                    ' nail's per-stage arrays must therefore cover that index, or the resulting
                    ' exception is swallowed and the remaining columns stay empty.
                    Dim i0 As Integer = Critical_Stage

                    For n1 As Integer = BinaryResources.GetInt(1) To USet.SoilNails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        ' Each nail's column is offset past the header columns by the same
                        ' BinaryResources.GetInt(3) term used in the ReDim width.
                        m = n1 + BinaryResources.GetInt(3)

                        ' The column header is the nail index, a decoded separator and the nail's
                        ' name.
                        TableDimensions(BinaryResources.GetInt(1), m) = n1 & TextDecoder.Decode(": ", 62656) & USet.SoilNails(n1).Name

                        ' An inactive nail at the critical stage gets "Not Active" in the first
                        ' field and "Not Checked" in every other field.
                        If USet.SoilNails(n1).IsActive(i0) = True Then

                            If USet.SoilNails(n1).IncludeShear Then
                                n2_1 = USet.SoilNails(n1).Curvature(i0)
                            Else
                                n2_1 = -1
                            End If

                            ' Values are rounded to ProjInfo.Style decimals and stored as strings,
                            ' in the same field order as GenerateResultTable's columns.
                            TableDimensions(BinaryResources.GetInt(0), m) = Math.Round(USet.SoilNails(n1).Fx(i0), ProjInfo.Style)
                            TableDimensions(BinaryResources.GetInt(3), m) = Math.Round(USet.SoilNails(n1).AxialForce(i0), ProjInfo.Style)
                            TableDimensions(BinaryResources.GetInt(2), m) = Math.Round(USet.SoilNails(n1).PultSTR(i0), ProjInfo.Style)
                            TableDimensions(BinaryResources.GetInt(15), m) = Math.Round(USet.SoilNails(n1).PallGEO(i0), ProjInfo.Style)
                            TableDimensions(BinaryResources.GetInt(16), m) = Math.Round(USet.SoilNails(n1).Resistance2(i0), ProjInfo.Style)
                            TableDimensions(BinaryResources.GetInt(17), m) = Math.Round(USet.SoilNails(n1).AnchorCapacity(i0), ProjInfo.Style)

                            ' Nails without shear get "Not Checked" in all four InfluenceMatrix
                            ' fields, instead of the "[-]" used by the per-stage table.
                            If USet.SoilNails(n1).IncludeShear Then

                                TableDimensions(BinaryResources.GetInt(18), m) = Math.Round(USet.SoilNails(n1).InfluenceMatrix(BinaryResources.GetInt(0), i0), ProjInfo.Style)
                                TableDimensions(BinaryResources.GetInt(19), m) = Math.Round(USet.SoilNails(n1).InfluenceMatrix(BinaryResources.GetInt(3), i0), ProjInfo.Style)
                                TableDimensions(BinaryResources.GetInt(20), m) = Math.Round(USet.SoilNails(n1).InfluenceMatrix(BinaryResources.GetInt(2), i0), ProjInfo.Style)

                                ' This is the same rounded-Fx threshold test as in
                                ' GenerateResultTable. The fourth InfluenceMatrix value appears
                                ' only when the displayed Fx reaches BinaryResources.GetDouble(8).
                                If Math.Round(USet.SoilNails(n1).Fx(i0), ProjInfo.Style) >= BinaryResources.GetDouble(8) Then
                                    TableDimensions(BinaryResources.GetInt(21), m) = Math.Round(USet.SoilNails(n1).InfluenceMatrix(BinaryResources.GetInt(15), i0), ProjInfo.Style)
                                Else
                                    TableDimensions(BinaryResources.GetInt(21), m) = TextDecoder.Decode("-", 58870 + 3636)
                                End If

                            Else

                                TableDimensions(BinaryResources.GetInt(18), m) = TextDecoder.Decode("Not Checked", 58955 + 1540)
                                TableDimensions(BinaryResources.GetInt(19), m) = TextDecoder.Decode("Not Checked", 58955 + 1540)
                                TableDimensions(BinaryResources.GetInt(20), m) = TextDecoder.Decode("Not Checked", 58955 + 1540)
                                TableDimensions(BinaryResources.GetInt(21), m) = TextDecoder.Decode("Not Checked", 58955 + 1540)

                            End If

                            ' The concrete pile fields are filled only when n2_1 reaches
                            ' BinaryResources.GetInt(1). A nail without shear has n2_1 = -1 and
                            ' always falls to the "-" branch.
                            If n2_1 >= BinaryResources.GetInt(1) Then

                                TableDimensions(BinaryResources.GetInt(22), m) = Math.Round(USet.SoilNails(n1).CapacityRows(n2_1, i0), ProjInfo.Style)
                                TableDimensions(BinaryResources.GetInt(23), m) = Math.Round(USet.SoilNails(n1).Pult(i0), ProjInfo.Style)
                                TableDimensions(BinaryResources.GetInt(24), m) = Math.Round(USet.SoilNails(n1).AnchorForce(n2_1, i0), ProjInfo.Style)
                                ' This field is rounded to a fixed decimal count from
                                ' BinaryResources, not to ProjInfo.Style.
                                TableDimensions(BinaryResources.GetInt(25), m) = Math.Round(USet.SoilNails(n1).DampingMatrix(n2_1, i0), BinaryResources.GetInt(2))

                            Else

                                TableDimensions(BinaryResources.GetInt(22), m) = TextDecoder.Decode("-", 59038 + 3468)
                                TableDimensions(BinaryResources.GetInt(23), m) = TextDecoder.Decode("-", 59038 + 3468)
                                TableDimensions(BinaryResources.GetInt(24), m) = TextDecoder.Decode("-", 59038 + 3468)
                                TableDimensions(BinaryResources.GetInt(25), m) = TextDecoder.Decode("-", 59038 + 3468)

                            End If

                            ' Depth and DisplacementY use ProjInfo.Rounding as their decimal
                            ' count.
                            TableDimensions(BinaryResources.GetInt(26), m) = Math.Round(USet.SoilNails(n1).Depth(i0), ProjInfo.Rounding)
                            TableDimensions(BinaryResources.GetInt(27), m) = Math.Round(USet.SoilNails(n1).DisplacementY(i0), ProjInfo.Rounding)

                            ' The corrosion fields are filled only when capacity loss is enabled
                            ' for this nail at the critical stage. Tcorroded is rounded to
                            ' ProjInfo.Alignment decimals and CapLoss to a fixed count.
                            If USet.SoilNails(n1).UseCapacityLoss(i0) Then
                                TableDimensions(BinaryResources.GetInt(28), m) = Math.Round(USet.SoilNails(n1).Tcorroded(i0), ProjInfo.Alignment)
                                TableDimensions(BinaryResources.GetInt(14), m) = Math.Round(USet.SoilNails(n1).CapLoss(i0), BinaryResources.GetInt(3))
                            Else
                                TableDimensions(BinaryResources.GetInt(28), m) = TextDecoder.Decode("-", 59554 + 2952)
                                TableDimensions(BinaryResources.GetInt(14), m) = TextDecoder.Decode("-", 59554 + 2952)
                            End If

                        Else

                            ' The first field marks the nail as not active, and each remaining
                            ' field, through the last row, is marked as not checked, so the column
                            ' stays fully populated.
                            TableDimensions(BinaryResources.GetInt(0), m) = TextDecoder.Decode("Not Active", 59546 + 1872)
                            TableDimensions(BinaryResources.GetInt(3), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(2), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(15), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(16), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(17), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(18), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(19), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(20), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(21), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(22), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(23), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(24), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(25), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(26), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(27), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(28), m) = TextDecoder.Decode("Not Checked", 58955 - 188)
                            TableDimensions(BinaryResources.GetInt(14), m) = TextDecoder.Decode("Not Checked", 58955 - 188)

                        End If

                    Next

                End If

            Catch ex As Exception

            End Try

        End Sub

    End Class

#End Region

End Module
