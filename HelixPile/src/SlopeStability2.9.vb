Imports DeepEx

Partial Module SlopeStability2
    ''' <summary>
    ''' Prints one block of the slice table for a slip surface and returns the height it used.
    ''' Column 0 of each row holds a label and column 1 a unit, with slices from ls_slice_L onward
    ''' in columns 2 and up. Each table row is drawn as a vertical strip, so slices run down the
    ''' page.
    ''' </summary>
    Function PrintSlopeSliceResults(ByRef sl As SlopeStability2.SlopeSurfaceData, ByRef slipCentre As SlopeStability2.SlipPoint, ByVal slcnt As Integer,
                                    ByRef ls_slice_L As Integer, ByRef ls_slice_N As Integer, ByRef i_slope As ReportPrinting.ReportData,
                                    ByVal xloc As Integer, ByVal yloc As Integer,
                                    ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef wks As SummaryTableBuilder.DesignSection) As Integer
        Dim max_ROWS As Integer = 15
        Dim max_print As Integer
        Dim cnt_print As Integer
        Dim m As Single
        Dim TextHeight As Integer = 14
        Dim yyy As Double = yloc
        Dim xxx As Double = xloc
        Dim table_font As New Font(DeepEx.g.Cambria, CSng(TextHeight), FontStyle.Bold)
        Dim pn As New Pen(Color.Black)
        Dim x As Single, y As Single, wd As Single, ht As Single
        Dim xm As Integer, ym As Integer ' for center of string
        Dim s As String
        Dim sb As New SolidBrush(Color.Black)


        ' Math.Min leaves 15 rows. Columns are sized from the Thicknesses upper bound plus two,
        ' for the label and unit columns.
        max_ROWS = Math.Min(max_ROWS, 16)
        max_print = sl.Thicknesses.GetUpperBound(0) + 2
        Dim table(max_ROWS, max_print) As String
        Dim i, cnt As Integer
        Dim widths(max_ROWS) As Integer

        table(1, 0) = g.Slice_No
        table(2, 0) = g.stDistance0 & " X"
        table(3, 0) = g.Y
        table(4, 0) = g.Sj_ALPHA
        table(5, 0) = g.b
        table(6, 0) = g.Weight
        table(7, 0) = g.ru
        table(8, 0) = g.PORE
        table(9, 0) = g.EFN
        table(10, 0) = g.ET
        table(11, 0) = g.NFN
        table(12, 0) = g.BFL
        table(13, 0) = g.BFR
        table(14, 0) = g.PTL
        table(15, 0) = g.PTR
        table(1, 1) = g.Width
        table(5, 1) = g.X0
        table(6, 1) = g.X0

        ' Only unit systems 1 and 2 fill the unit column; any other value leaves those cells
        ' empty, and they print as -.
        Select Case wks.Geometry.UnitSystem
            Case 1 ' English
                For i = 2 To 4
                    table(i, 1) = g.ftdi
                Next
                table(7, 1) = g.psfdi
                For i = 8 To 15
                    table(i, 1) = g.kpadi
                Next
            Case 2 'If Si/Metric
                For i = 2 To 4
                    table(i, 1) = g.mdi
                Next
                table(7, 1) = g.knmdi
                For i = 8 To 15
                    table(i, 1) = g.kpadi
                Next
        End Select

        cnt_print = 2
        ' cnt counts printed slices from zero, while cnt_print is the target column starting at 2.
        ' JointForces and Intercepts are read at k + 1, so those arrays need one more entry than
        ' the highest slice index.
        For k As Integer = ls_slice_L To ls_slice_N
            cnt += 1
            table(1, cnt_print) = k
            table(2, cnt_print) = Math.Round(sl.Abscissas(k), 1)
            table(3, cnt_print) = Math.Round(sl.Ordinates(k), 1)
            table(4, cnt_print) = Math.Round(sl.Elevations(k), 1)
            table(5, cnt_print) = Math.Round(sl.AngleSines(k) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 1)
            table(6, cnt_print) = Math.Round(sl.Masses(k), 1)
            table(7, cnt_print) = Math.Round(sl.Normals(k), 2)
            table(8, cnt_print) = Math.Round(sl.Thicknesses(k), 1)
            table(9, cnt_print) = Math.Round(sl.Widths(k), 1)
            table(10, cnt_print) = Math.Round(sl.XCoordinates(k), 1)
            table(11, cnt_print) = Math.Round(sl.Offsets(k), 1)
            table(12, cnt_print) = Math.Round(sl.JointForces(k), 1)
            table(13, cnt_print) = Math.Round(sl.JointForces(k + 1), 1)
            table(14, cnt_print) = Math.Round(sl.Intercepts(k), 1)
            table(15, cnt_print) = Math.Round(sl.Intercepts(k + 1), 1)
            cnt_print = cnt_print + 1
            ' At the per-page slice limit the loop stops, and ls_slice_N is set ByRef to the last
            ' slice written so the caller can see how far it got.
            If cnt = BinaryResources.GetInt(263) Then
                ls_slice_N = k
                Exit For
            End If
        Next
        widths(1) = BinaryResources.GetInt(260)
        For i = 2 To max_ROWS
            widths(i) = BinaryResources.GetInt(260)
        Next
        ' With cnt slices in columns 2 through cnt + 1, max_print is the last filled column; it is
        ' then capped by a resource limit.
        max_print = 1 + cnt
        max_print = Math.Min(max_print, BinaryResources.GetInt(306))


        table_font = New Font(DeepEx.g.Cambria, BinaryResources.GetFloat(8), FontStyle.Underline)
        ' The heading gives the slope number, the slip centre and its Offset shown as Radius, each
        ' to two decimals.
        s = "Slope#: " & slcnt & " Xc: " & Math.Round(slipCentre.X, 2) & " Yc: " & Math.Round(slipCentre.Y, 2) & " Radius: " & Math.Round(slipCentre.Offset, 2)
        e.Graphics.DrawString(s, table_font, sb, xxx, yyy)
        yyy = yyy + BinaryResources.GetDouble(288)
        For ii = 1 To max_ROWS
            For jj = 0 To max_print
                If table(ii, jj) = "" Then
                    table(ii, jj) = "-"
                End If
            Next
        Next
        x = CSng(xxx)
        ' ym is the running left edge. Because widths(0) is 0, the first strip starts at xloc and
        ' each later strip starts where the previous one ended.
        ym = xxx

        widths(0) = 0
        For ii = 1 To max_ROWS
            wd = widths(ii)
            ht = BinaryResources.GetFloat(16)
            ym = ym + widths(ii - 1)
            x = ym
            y = CSng(yyy)
            e.Graphics.DrawRectangle(pn, x, y, wd, ht)
            table_font = New Font(DeepEx.g.Cambria, BinaryResources.GetFloat(5), FontStyle.Italic)
            ' Text is centred approximately, by subtracting a per-character allowance times the
            ' string length from the strip's midpoint rather than measuring the font.
            xm = CInt(x + (wd / BinaryResources.GetFloat(2)) - (table(ii, 0).Length * BinaryResources.GetDouble(101)))
            e.Graphics.DrawString(table(ii, 0), table_font, sb, xm, CSng(yyy + BinaryResources.GetDouble(85)))

            table_font = New Font(DeepEx.g.Cambria, BinaryResources.GetFloat(5), FontStyle.Regular)
            xm = CInt(x + (wd / BinaryResources.GetFloat(2)) - (table(ii, 1).Length * BinaryResources.GetDouble(101)))
            e.Graphics.DrawString(table(ii, 1), table_font, sb, xm, CSng(yyy + BinaryResources.GetDouble(288)))

            table_font = New Font(DeepEx.g.Cambria, BinaryResources.GetFloat(4), FontStyle.Regular)
            For j = 2 To max_print
                ' Value cells step down 15 units per slice, starting just below the header cell at
                ' y + ht.
                m = y + ht + 15 * (j - 2)
                e.Graphics.DrawRectangle(pn, x, m, wd, BinaryResources.GetFloat(33))
                xm = CInt(x + (wd / BinaryResources.GetFloat(2)) - (table(ii, j).Length * 3))
                e.Graphics.DrawString(table(ii, j), table_font, sb, xm, m + BinaryResources.GetFloat(2))
            Next
        Next
        ' The returned height grows linearly with max_print, the last column drawn.
        Return CInt(ht + BinaryResources.GetInt(42) * max_print)
    End Function

    ''' <summary>
    ''' Builds the same slice table into a string array without printing it. It has 16 rows, adding
    ''' a Forces row and the TLF label and moving the later rows down by one, and it has no per-page
    ''' limit. Example: ls_slice_L 3 and ls_slice_N 7 with at least five Thicknesses entries give
    ''' max_COLS = 4 + 2 = 6, which holds slices 3 to 7 in columns 2 to 6.
    ''' </summary>
    Function GenerateSlopeSliceTable(ByRef table(,) As String, ByRef sl As SlopeStability2.SlopeSurfaceData, ByRef slipCentre As SlopeStability2.SlipPoint, ByVal slcnt As Integer, ByRef ls_slice_L As Integer,
                                     ByRef ls_slice_N As Integer, ByRef wks As SummaryTableBuilder.DesignSection) As Integer

        Dim i, cnt, max_ROWS, max_COLS, j As Integer
        max_ROWS = 16

        max_ROWS = Math.Min(max_ROWS, 16)
        max_COLS = Math.Min(sl.Thicknesses.GetUpperBound(0), (ls_slice_N - ls_slice_L)) + 2
        ' The caller's array is passed ByRef and replaced, so any previous contents are discarded.
        ReDim table(max_ROWS, max_COLS)

        table(1, 0) = g.Slice_No
        table(2, 0) = g.stDistance & " X"
        table(3, 0) = g.Y
        table(4, 0) = g.Sj_ALPHA
        table(5, 0) = g.b
        table(6, 0) = g.Weight
        table(7, 0) = g.ru
        table(8, 0) = g.PORE
        table(9, 0) = g.EFN
        table(10, 0) = g.ET
        table(11, 0) = g.NFN
        table(12, 0) = g.BFL
        table(13, 0) = g.BFR
        table(14, 0) = g.TLF
        table(15, 0) = g.PTL
        table(16, 0) = g.PTR
        table(1, 1) = g.Width
        table(5, 1) = g.X0
        table(6, 1) = g.X0

        Select Case wks.Geometry.UnitSystem
            Case 1 ' English
                For i = 2 To 4
                    table(i, 1) = g.ftdi
                Next
                table(7, 1) = g.psf
                For i = 8 To 16
                    table(i, 1) = g.kpa
                Next
            Case 2 'If Si/Metric
                For i = 2 To 4
                    table(i, 1) = g.mdi
                Next
                table(7, 1) = g.knm
                For i = 8 To 16
                    table(i, 1) = g.kpa
                Next
        End Select


        cnt = 2
        For k As Integer = ls_slice_L To ls_slice_N
            table(1, cnt) = k
            table(2, cnt) = Math.Round(sl.Abscissas(k), 1)
            table(3, cnt) = Math.Round(sl.Ordinates(k), 1)
            table(4, cnt) = Math.Round(sl.Elevations(k), 1)
            table(5, cnt) = Math.Round(sl.AngleSines(k) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 1)
            table(6, cnt) = Math.Round(sl.Masses(k), 1)
            table(7, cnt) = Math.Round(sl.Normals(k), 2)
            table(8, cnt) = Math.Round(sl.Thicknesses(k), 1)
            table(9, cnt) = Math.Round(sl.Widths(k), 1)
            table(10, cnt) = Math.Round(sl.XCoordinates(k), 1)
            table(11, cnt) = Math.Round(sl.Offsets(k), 1)
            table(12, cnt) = Math.Round(sl.Forces(k), 1)
            table(13, cnt) = Math.Round(sl.JointForces(k), 1)
            table(14, cnt) = Math.Round(sl.JointForces(k + 1), 1)
            table(15, cnt) = Math.Round(sl.Intercepts(k), 1)
            table(16, cnt) = Math.Round(sl.Intercepts(k + 1), 1)
            cnt = cnt + 1
        Next k

        ' Empty cells, including unit cells left blank for unrecognised unit systems, are filled
        ' with g.mdash.
        For i = 1 To max_ROWS
            For j = 0 To max_COLS
                If table(i, j) = "" Then
                    table(i, j) = g.mdash
                End If
            Next j
        Next i

    End Function

    ''' <summary>
    ''' Reallocates the slice arrays and clears every value: the first group gets upper bound x and
    ''' the second upper bound y. The table builders read JointForces and Intercepts at k + 1, so x
    ''' must be at least one above the highest slice index they print.
    ''' </summary>
    Sub Reset_SliceDimensions(ByRef sl As SlopeStability2.SlopeSurfaceData, ByVal x As Integer, y As Integer)
        ReDim sl.NormalForces(x)
        ReDim sl.FrictionForces(x)
        ReDim sl.Depths(x)
        ReDim sl.Elevations(x)
        ReDim sl.ShearStresses(x)
        ReDim sl.Radii(x)
        ReDim sl.GravityLoads(x)
        ReDim sl.HorizontalLoads(x)
        ReDim sl.Stresses(x)
        ReDim sl.EffectiveStresses(x)
        ReDim sl.Intercepts(x)
        ReDim sl.JointForces(x)
        ReDim sl.Normals(y)
        ReDim sl.Masses(y)
        ReDim sl.Slopes(y)
        ReDim sl.AngleSines(y)
        ReDim sl.Offsets(y)
        ReDim sl.PorePressures(y)
        ReDim sl.Forces(y)
        ReDim sl.SliceSpacings(y)
        ReDim sl.Thicknesses(y)
        ReDim sl.UnitWeights(y)
        ReDim sl.Velocities(y)
        ReDim sl.Widths(y)
        ReDim sl.XCoordinates(y)
        ReDim sl.YCoordinates(y)
        ReDim sl.ZCoordinates(y)
        ReDim sl.DeltaTheta(y)
        ReDim sl.DeltaPhi(y)
        ReDim sl.AreaFactors(y)
        ReDim sl.Bases(y)
    End Sub


    ''' <summary>
    ''' Stores in Slopes(i) the distance from the centre (xc, yc) to the midpoint of the chord
    ''' between surface points i and i + 1, for i from 1 to the second-last index. Slopes(0) and the
    ''' last entry are left unchanged. Example: points (0,0) and (2,0) with centre (1,5) give
    ''' midpoint (1,0) and a distance of 5.
    ''' </summary>
    Sub Set_SliceRadii(ByRef sl As SlopeStability2.SlopeSurfaceData, ByRef xc As Double, ByRef yc As Double)

        Dim sc, ssx, ssy As Double
        For i As Integer = 1 To sl.Abscissas.GetUpperBound(0) - 1
            ssx = ((sl.Abscissas(i) + sl.Abscissas(i + 1)) / 2.0)
            ssy = ((sl.Ordinates(i) + sl.Ordinates(i + 1)) / 2.0)
            sc = Math.Sqrt((ssx - xc) ^ 2 + (ssy - yc) ^ 2)
            sl.Slopes(i) = sc
        Next
    End Sub


    ''' <summary>
    ''' Takes the same force as ForceShearAtSlice_DueToF, Z × cos(sjalpha − π/2 − phib) ×
    ''' tan(SEFAC), and returns its moment from the point (x, y) about the centre (xc, yc) through
    ''' Moment_ForceAboutPoint. The angles and SEFAC go straight into trigonometric functions, so
    ''' they are in radians. The result is 0.1 if an exception reaches the Catch.
    ''' </summary>
    Public Function Moment_ForceShearAtSlice(ByRef Z As Double, ByRef phib As Double, ByRef x As Double, ByRef y As Double, ByRef xc As Double, ByRef yc As Double, ByRef sjalpha As Double, ByRef SEFAC As Double)

        Dim f, M, r As Double
        M = 0.1
        Try
            r = sjalpha - (Math.PI / 2) - phib
            f = Z * Math.Cos(r) * Math.Tan(SEFAC)
            M = Moment_ForceAboutPoint(f, sjalpha, x, y, xc, yc)
        Catch ex As Exception
            M = 0.1
        End Try
        Return M
    End Function

    ''' <summary>
    ''' Splits F into components along sjalpha and returns fy × (xc − x) + fx × (yc − y). Example: F
    ''' = 10 at sjalpha = 0, applied at (0,0) with the centre at (0,5), gives fx = 10, fy = 0 and a
    ''' moment of 50. On an exception the result stays at its default of 0.
    ''' </summary>
    Function Moment_ForceAboutPoint(ByRef F As Double, ByRef sjalpha As Double, ByRef x As Double, ByRef y As Double, ByRef xc As Double, ByRef yc As Double) As Double

        Try
            Dim fx, fy, px, py, Mrmx, Mrmy, Mrm As Double

            fx = F * Math.Cos(sjalpha)
            fy = F * Math.Sin(sjalpha)
            px = (xc - x)
            py = (yc - y)
            Mrmx = fy * px
            Mrmy = fx * py
            Mrm = Mrmx + Mrmy
            Moment_ForceAboutPoint = Mrm
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns only the force part of Moment_ForceShearAtSlice, with the same 0.1 fallback.
    ''' Example: sjalpha = π/2 and phib = 0 make r = 0, so the force is Z × tan(SEFAC); Z = 100 with
    ''' SEFAC = π/4 gives about 100.
    ''' </summary>
    Function ForceShearAtSlice_DueToF(ByRef Z As Double, ByRef phib As Double, ByRef x As Double, ByRef y As Double, ByRef xc As Double, ByRef yc As Double, ByRef sjalpha As Double, ByRef SEFAC As Double)

        Dim M, r As Double
        M = 0.1
        Try
            r = sjalpha - (Math.PI / 2) - phib
            M = Z * Math.Cos(r) * Math.Tan(SEFAC)
        Catch ex As Exception
            M = 0.1
        End Try
        Return M
    End Function


End Module
