Partial Module SlopeStability2
    Partial Public Class SoilNail

        ''' <summary>
        ''' Fills sx with two header rows followed by one row per stage of this nail. The first
        ''' index is the row and the second is the column. When rc is True, only stages whose
        ''' IsActive flag is set get a row. Otherwise every stage up to the upper bound of IsActive
        ''' gets one. Any exception is swallowed, so after a failure sx keeps whatever was written
        ''' before the error.
        ''' </summary>
        Public Sub GenerateResultTable(ByRef sx(,) As String, ByRef rc As Boolean, ByRef bi As ProjectInfoHelper.ProjectInfo2, ByRef ck As SummaryTableBuilder.DesignSection)
            Dim ba As Integer
            ' ba is the last stage index. Every per-stage array read below (Fx, AxialForce, Depth,
            ' UseCapacityLoss, the stage list of ck's first wall) is indexed by the same i, so
            ' each must have at least ba+1 entries.
            ba = IsActive.GetUpperBound(0)
            Dim pp As Integer
            Dim i As Integer, piste As Integer
            Dim j As Integer
            Try
                ' pp ends as the count of data rows minus one, and -1 means no data rows. Example:
                ' IsActive = {True, False, True} gives pp = 1 with rc True and pp = ba = 2 with rc
                ' False.
                pp = -1
                If rc = True Then
                    pp = -1
                    For i = 0 To ba
                        If IsActive(i) = True Then pp += 1
                    Next i
                Else
                    pp = ba
                End If
                'size the result array
                ReDim sx(pp + BinaryResources.GetInt(3), BinaryResources.GetInt(66) - 1)
                'initialize the result array, creating the horizontal & vertical headers
                sx(0, 0) = "Vertical Direction"
                ' Column positions all come from BinaryResources.GetInt. A column's header, its
                ' attribute cell and its data cells must use the same index, so changing one index
                ' means changing it everywhere below.
                sx(0, 1) = "Horizontal Direction - X (N)"
                sx(0, BinaryResources.GetInt(3)) = "Horizontal Direction - Z (N)"
                sx(0, BinaryResources.GetInt(2)) = "Ultimate Skin Friction Capacity - Vertical Direction (kN)"
                sx(0, BinaryResources.GetInt(15)) = "Ultimate Resistance to Liquefaction (kN)"
                sx(0, BinaryResources.GetInt(16)) = "Ultimate Tip Resistance - Vertical Direction (kN)"
                sx(0, BinaryResources.GetInt(17)) = "Ultimate Vertical Load Capacity - Vertical Direction (kN)"
                sx(0, BinaryResources.GetInt(18)) = "Ultimate Skin Friction Capacity - Vertical Direction (+) (kN)"
                sx(0, BinaryResources.GetInt(19)) = "Ultimate Skin Friction Capacity - Vertical Direction (-) (kN)"
                sx(0, BinaryResources.GetInt(20)) = "Ultimate Tip Resistance - Vertical Direction (+) (kN)"
                sx(0, BinaryResources.GetInt(21)) = "Ultimate Tip Resistance - Vertical Direction (-) (kN)"
                sx(0, BinaryResources.GetInt(22)) = "Reinforced Concrete Pile Nominal Moment Capacity (kN m)"
                sx(0, BinaryResources.GetInt(23)) = "Reinforced Concrete Pile Ultimate Axial Capacity "
                sx(0, BinaryResources.GetInt(24)) = "Reinforced Concrete Pile Nominal Shear Strength (kN)"
                sx(0, BinaryResources.GetInt(25)) = "Reinforced Concrete Pile Reinforcement Ratio (%)"
                sx(0, BinaryResources.GetInt(26)) = "Slope-Deflection Response Factor (m/kN)"
                sx(0, BinaryResources.GetInt(27)) = "Slope-Deflection Response Factor (rad/kN)"
                sx(0, BinaryResources.GetInt(28)) = "Corroded Thickness of Pile Crossection (m)"
                sx(0, BinaryResources.GetInt(14)) = "Reduction in Pile Capacity (%)"
                ' The second header row pairs each column with a project attribute from bi. Force
                ' and capacity columns get Material, the next three columns get Grade, and the
                ' rest get Panel, Primer, Pattern and Finish. The last column has no attribute.
                sx(1, 0) = "Location"
                sx(1, 1) = bi.Material
                sx(1, BinaryResources.GetInt(3)) = bi.Material
                sx(1, BinaryResources.GetInt(2)) = bi.Material
                sx(1, BinaryResources.GetInt(15)) = bi.Material
                sx(1, BinaryResources.GetInt(16)) = bi.Material
                sx(1, BinaryResources.GetInt(17)) = bi.Material
                sx(1, BinaryResources.GetInt(18)) = bi.Material
                sx(1, BinaryResources.GetInt(19)) = bi.Material
                sx(1, BinaryResources.GetInt(20)) = bi.Material
                sx(1, BinaryResources.GetInt(21)) = bi.Material
                sx(1, BinaryResources.GetInt(22)) = bi.Grade
                sx(1, BinaryResources.GetInt(23)) = bi.Grade
                sx(1, BinaryResources.GetInt(24)) = bi.Grade
                sx(1, BinaryResources.GetInt(25)) = bi.Panel
                sx(1, BinaryResources.GetInt(26)) = bi.Primer
                sx(1, BinaryResources.GetInt(27)) = bi.Pattern
                sx(1, BinaryResources.GetInt(28)) = bi.Finish
                sx(1, BinaryResources.GetInt(14)) = "[N/A]"

                ' piste is the row being written. It starts at the last header row and is
                ' incremented before each write, so the first stage lands in the row right after
                ' the headers.
                piste = 1
                'now populate the results table
                If pp >= 0 Then
                    ' The loop always walks every stage index. Skipped stages do not advance
                    ' piste, so the written rows stay contiguous and match the pp count used for
                    ' the ReDim.
                    For i = 0 To ba
                        'check if we have persisted results only
                        If rc = True Then
                            ' With rc True, inactive stages are skipped here, so the "[-]" branch
                            ' further down is only reached when rc is False.
                            If IsActive(i) = True Then piste += 1 Else Continue For
                        Else
                            piste += 1
                        End If
                        ' j is the row index into CapacityRows, AnchorForce and DampingMatrix for
                        ' this stage. It is -1 whenever shear is not included, which later sends
                        ' the concrete pile columns to ".".
                        If IncludeShear = True Then j = Curvature(i) Else j = -1
                        ' The row label is the stage index, a space and the stage name taken from
                        ' the first wall of ck.
                        sx(piste, 0) = CStr(i) & " " & ck.Walls(0).Stages(i).Name
                        If IsActive(i) = True Then
                            ' Each value is rounded to bi.Style decimal places, and the Double is
                            ' converted to String when it is stored.
                            sx(piste, 1) = Math.Round(Fx(i), bi.Style)
                            sx(piste, BinaryResources.GetInt(3)) = Math.Round(AxialForce(i), bi.Style)
                            sx(piste, BinaryResources.GetInt(2)) = Math.Round(PultSTR(i), bi.Style)
                            sx(piste, BinaryResources.GetInt(15)) = Math.Round(PallGEO(i), bi.Style)
                            sx(piste, BinaryResources.GetInt(16)) = Math.Round(Resistance2(i), bi.Style)
                            sx(piste, BinaryResources.GetInt(17)) = Math.Round(AnchorCapacity(i), bi.Style)
                            If IncludeShear = True Then
                                sx(piste, BinaryResources.GetInt(18)) = Math.Round(InfluenceMatrix(1, i), bi.Style)
                                sx(piste, BinaryResources.GetInt(19)) = Math.Round(InfluenceMatrix(BinaryResources.GetInt(3), i), bi.Style)
                                sx(piste, BinaryResources.GetInt(20)) = Math.Round(InfluenceMatrix(BinaryResources.GetInt(2), i), bi.Style)
                                ' The rounded Fx is compared, not the raw value, so the decision
                                ' agrees with the number shown in the Fx column. A value just
                                ' below the threshold that rounds up to it still shows the
                                ' InfluenceMatrix entry; otherwise the cell gets ".".
                                If Math.Round(Fx(i), bi.Style) >= BinaryResources.GetDouble(8) Then
                                    sx(piste, BinaryResources.GetInt(21)) = Math.Round(InfluenceMatrix(BinaryResources.GetInt(15), i), bi.Style)
                                Else
                                    sx(piste, BinaryResources.GetInt(21)) = "."
                                End If

                            Else
                                sx(piste, BinaryResources.GetInt(18)) = "[-]"
                                sx(piste, BinaryResources.GetInt(19)) = "[-]"
                                sx(piste, BinaryResources.GetInt(20)) = "[-]"
                                sx(piste, BinaryResources.GetInt(21)) = "[-]"
                            End If
                            'also , add the reinforced concrete pile inputs
                            If j >= 0 Then
                                sx(piste, BinaryResources.GetInt(22)) = Math.Round(CapacityRows(j, i), bi.Style)
                                sx(piste, BinaryResources.GetInt(23)) = Math.Round(Pult(i), bi.Style)
                                sx(piste, BinaryResources.GetInt(24)) = Math.Round(AnchorForce(j, i), bi.Style)
                                ' This column is rounded to a fixed count from BinaryResources,
                                ' not to bi.Style.
                                sx(piste, BinaryResources.GetInt(25)) = Math.Round(DampingMatrix(j, i), BinaryResources.GetInt(2))
                            Else
                                sx(piste, BinaryResources.GetInt(22)) = "."
                                sx(piste, BinaryResources.GetInt(23)) = "."
                                sx(piste, BinaryResources.GetInt(24)) = "."
                                sx(piste, BinaryResources.GetInt(25)) = "."
                            End If
                            ' Depth and DisplacementY use bi.Rounding as their decimal count,
                            ' unlike the force columns.
                            sx(piste, BinaryResources.GetInt(26)) = Math.Round(Depth(i), bi.Rounding)
                            sx(piste, BinaryResources.GetInt(27)) = Math.Round(DisplacementY(i), bi.Rounding)
                            ' The corrosion columns are filled only for stages with capacity loss
                            ' enabled. Tcorroded is rounded to bi.Alignment decimals and CapLoss
                            ' to a fixed count.
                            If UseCapacityLoss(i) = True Then
                                sx(piste, BinaryResources.GetInt(28)) = Math.Round(Tcorroded(i), bi.Alignment)
                                sx(piste, BinaryResources.GetInt(14)) = Math.Round(CapLoss(i), BinaryResources.GetInt(3))
                            Else
                                sx(piste, BinaryResources.GetInt(28)) = "."
                                sx(piste, BinaryResources.GetInt(14)) = "."
                            End If

                        Else
                            ' This branch is reached only when rc is False and the stage is
                            ' inactive. The row keeps its stage label, but every data column gets
                            ' "[-]".
                            sx(piste, 1) = "[-]"
                            sx(piste, BinaryResources.GetInt(3)) = "[-]"
                            sx(piste, BinaryResources.GetInt(2)) = "[-]"
                            sx(piste, BinaryResources.GetInt(15)) = "[-]"
                            sx(piste, BinaryResources.GetInt(16)) = "[-]"
                            sx(piste, BinaryResources.GetInt(17)) = "[-]"
                            sx(piste, BinaryResources.GetInt(18)) = "[-]"
                            sx(piste, BinaryResources.GetInt(19)) = "[-]"
                            sx(piste, BinaryResources.GetInt(20)) = "[-]"
                            sx(piste, BinaryResources.GetInt(21)) = "[-]"
                            sx(piste, BinaryResources.GetInt(22)) = "[-]"
                            sx(piste, BinaryResources.GetInt(23)) = "[-]"
                            sx(piste, BinaryResources.GetInt(24)) = "[-]"
                            sx(piste, BinaryResources.GetInt(25)) = "[-]"
                            sx(piste, BinaryResources.GetInt(26)) = "[-]"
                            sx(piste, BinaryResources.GetInt(27)) = "[-]"
                            sx(piste, BinaryResources.GetInt(28)) = "[-]"
                            sx(piste, BinaryResources.GetInt(14)) = "[-]"

                        End If
                    Next i
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class
End Module
