Partial Module EarthPressure

#Region "PrintSoils"


    ''' <summary>
    ''' Builds a text table of the layer properties in lc, draws it as a grid of bordered cells with
    ''' its top-left at (x, y) on the print page, writes a caption under it and returns the table's
    ''' height. SoilSummary is indexed (column, row). Two header rows (heading and units) come
    ''' first, then one row per layer. Layer row j reads lc(j - GetInt(0)). Callers can add the
    ''' returned height to y to place the next item below the table.
    ''' </summary>
    Public Function PrintSoils(ByVal lc() As SoilLayer2, ByVal x As Integer, ByVal y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer


        '****************************Soil Table Print*****************************
        Dim maxLine As Integer = lc.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
        Dim i, j As Integer
        ' This first font is a placeholder. The drawing loop disposes it on its first pass and
        ' replaces it with the heading and body fonts, so it is never used to draw.
        Dim font2 As New Font(TextDecoder.Decode("", 62619), CSng(BinaryResources.GetInt(ElementCount25)), CType(BinaryResources.GetInt(0), FontStyle))
        Dim pen As New Pen(Color.Black)
        Dim X_Cor, Y_Cor, CellWidth, CellHeight As Single
        Dim Y_Ind As Single
        ' The first dimension is the column, one per printed property. The second is the row: the
        ' header rows followed by one row per layer. Every cell the draw loop visits has .Length
        ' read on it, so a cell left as Nothing would raise a NullReferenceException. A new column
        ' therefore needs its heading, unit and per-layer text filled in here.
        Dim SoilSummary(BinaryResources.GetInt(ElementCount28) - 1, maxLine + BinaryResources.GetInt(0) - 1) As String
        Dim w As Integer
        ' Column widths in page units. A column's left edge is the running sum of the widths of
        ' the slots before it.
        Dim SoilDimension(BinaryResources.GetInt(ElementCount28) - 1) As Integer

        Dim b As New SolidBrush(Color.Black)

        'Heading
        SoilSummary(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60981)
        SoilSummary(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59095)
        SoilSummary(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60926)
        SoilSummary(BinaryResources.GetInt(Fifteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59599)
        SoilSummary(BinaryResources.GetInt(Sixteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59979)
        SoilSummary(BinaryResources.GetInt(Seventeen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58533)
        SoilSummary(BinaryResources.GetInt(Eighteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63721)
        SoilSummary(BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62094)
        SoilSummary(BinaryResources.GetInt(ElementCount20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58771)
        SoilSummary(BinaryResources.GetInt(ActiveEarthPressureRowIndex), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60414)
        SoilSummary(BinaryResources.GetInt(ElementCount22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63740)
        SoilSummary(BinaryResources.GetInt(ActiveCoefficientRowIndex), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58290)
        SoilSummary(BinaryResources.GetInt(ElementCount24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59203)
        SoilSummary(BinaryResources.GetInt(ElementCount25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58616)
        SoilSummary(BinaryResources.GetInt(ElementCount26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61378)
        SoilSummary(BinaryResources.GetInt(DefaultFrictionIndex), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61403)

        ' The unit row depends on the project's unit system. One branch uses fixed unit strings.
        ' The branch for values at or above GetInt(3) builds each unit from GeneralInfo's length,
        ' stress or force unit name, wrapped in the same prefix and suffix strings. A UnitSystem
        ' matching neither case leaves the unit row unassigned.
        Select Case CountryLookup.GeneralInfo().UnitSystem

            Case BinaryResources.GetInt(0)
                SoilSummary(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58718)
                SoilSummary(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60374)
                SoilSummary(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60374)
                SoilSummary(BinaryResources.GetInt(Fifteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63135)
                SoilSummary(BinaryResources.GetInt(Sixteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63657)
                SoilSummary(BinaryResources.GetInt(Seventeen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63657)
                SoilSummary(BinaryResources.GetInt(Eighteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63135)
                SoilSummary(BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61485)
                SoilSummary(BinaryResources.GetInt(ElementCount20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61485)
                SoilSummary(BinaryResources.GetInt(ActiveEarthPressureRowIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ElementCount22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ActiveCoefficientRowIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ElementCount24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)

                SoilSummary(BinaryResources.GetInt(ElementCount25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60649)
                SoilSummary(BinaryResources.GetInt(ElementCount26), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59767)
                SoilSummary(BinaryResources.GetInt(DefaultFrictionIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61968)

            Case Is >= BinaryResources.GetInt(3)
                SoilSummary(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58718)
                SoilSummary(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60018) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 57936)
                SoilSummary(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60018) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 57936)
                SoilSummary(BinaryResources.GetInt(Fifteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63135)
                SoilSummary(BinaryResources.GetInt(Sixteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60018) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 57936)
                SoilSummary(BinaryResources.GetInt(Seventeen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60018) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 57936)
                SoilSummary(BinaryResources.GetInt(Eighteen), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63135)
                SoilSummary(BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60018) & CountryLookup.GeneralInfo().ForceUnit & TextDecoder.Decode("", 57936)
                SoilSummary(BinaryResources.GetInt(ElementCount20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61968)
                SoilSummary(BinaryResources.GetInt(ActiveEarthPressureRowIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ElementCount22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ActiveCoefficientRowIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)
                SoilSummary(BinaryResources.GetInt(ElementCount24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62992)

                SoilSummary(BinaryResources.GetInt(ElementCount25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61278)
                SoilSummary(BinaryResources.GetInt(ElementCount26), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59767)
                SoilSummary(BinaryResources.GetInt(DefaultFrictionIndex), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61968)
        End Select

        ' Fills one row per layer. Numeric properties are rounded with Math.Round to a common
        ' digit count and converted with CStr, which formats using the current culture's decimal
        ' separator.
        For j = BinaryResources.GetInt(3) To maxLine Step BinaryResources.GetInt(0)
            SoilSummary(BinaryResources.GetInt(0), j) = lc(j - BinaryResources.GetInt(0)).Name
            SoilSummary(BinaryResources.GetInt(3), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).UnitWeightTotal, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(2), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).UnitWeightDry, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(Fifteen), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).FrictionAngle, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(Sixteen), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).Cohesion, BinaryResources.GetInt(3)))

            ' Undrained shear strength is printed only for layers whose SoilType matches this
            ' code. Every other layer gets a placeholder string, so the cell is still non-Nothing.
            If lc(j - BinaryResources.GetInt(0)).SoilType = BinaryResources.GetInt(0) Then
                SoilSummary(BinaryResources.GetInt(Seventeen), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).UndrainedShearStrength, BinaryResources.GetInt(3)))
            Else
                SoilSummary(BinaryResources.GetInt(Seventeen), j) = TextDecoder.Decode("", 61578)
            End If

            SoilSummary(BinaryResources.GetInt(Eighteen), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).yAngle, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(DefaultUnitWeight), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).ElasticModulus, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(ElementCount20), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).EurRatio, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(ActiveEarthPressureRowIndex), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).RankineActiveCoefficient, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(ElementCount22), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).RankinePassiveCoefficient, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(ActiveCoefficientRowIndex), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).ActiveCoefficientCv, BinaryResources.GetInt(3)))
            SoilSummary(BinaryResources.GetInt(ElementCount24), j) = CStr(Math.Round(lc(j - BinaryResources.GetInt(0)).PassiveCoefficientCv, BinaryResources.GetInt(3)))

            ' CStr of a Boolean gives "True" or "False", so this column prints those words rather
            ' than a number.
            SoilSummary(BinaryResources.GetInt(ElementCount25), j) = CStr(lc(j - BinaryResources.GetInt(0)).UseInVariation)


            Dim Model As String
            ' The fallback text is assigned before the Select. A Model code outside 0 to 3
            ' therefore still produces a printable cell instead of Nothing.
            Model = TextDecoder.Decode("", 61578)
            Select Case lc(j - BinaryResources.GetInt(0)).Model
                Case 0
                    Model = TextDecoder.Decode("", 58607)
                Case 1
                    Model = TextDecoder.Decode("", 59047)
                Case 2
                    Model = TextDecoder.Decode("", 59049)
                Case 3
                    Model = TextDecoder.Decode("", 57827)
            End Select

            SoilSummary(BinaryResources.GetInt(ElementCount26), j) = Model
            ' The last column gets fixed text. The drawing loop then paints the layer's sleeve
            ' colour over part of the cell.
            SoilSummary(BinaryResources.GetInt(DefaultFrictionIndex), j) = TextDecoder.Decode("", 61968)

        Next

        ' The first width slot is set on its own. The loop then sets a common width up to the last
        ' column, and two columns are widened afterwards. Moving these overrides before the loop
        ' would let the loop overwrite them.
        SoilDimension(BinaryResources.GetInt(0)) = BinaryResources.GetInt(290)
        For w = BinaryResources.GetInt(3) To BinaryResources.GetInt(DefaultFrictionIndex) Step BinaryResources.GetInt(0)
            SoilDimension(w) = BinaryResources.GetInt(37)
        Next


        SoilDimension(BinaryResources.GetInt(3)) = BinaryResources.GetInt(54)
        SoilDimension(BinaryResources.GetInt(2)) = BinaryResources.GetInt(54)

        X_Cor = CSng(x)

        Dim x_Cor_Int As Integer = x


        ' This slot is set after the width loop so it keeps this value. The x position of each
        ' column adds the width at slot i - GetInt(0), so this entry is read as a preceding width
        ' when the loop reaches it.
        SoilDimension(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)

        ' Outer loop over columns. For each column it draws the heading cell border, then the
        ' heading text, then the unit text, then that column's data cells from top to bottom.
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(DefaultFrictionIndex) Step BinaryResources.GetInt(0)

            '---Fill Label 1-1----------------------------------------------------
            b.Color = Color.Black
            CellWidth = SoilDimension(i)
            CellHeight = BinaryResources.GetSingle(Sixteen)
            ' The running x is advanced by the preceding slot's width before the cell is drawn. It
            ' therefore ends each pass at the left edge of column i. The integer total avoids
            ' drift from repeated Single conversions.
            x_Cor_Int = x_Cor_Int + SoilDimension(i - BinaryResources.GetInt(0))
            X_Cor = CSng(x_Cor_Int)
            Y_Cor = CSng(y)

            e.Graphics.DrawRectangle(pen, X_Cor, Y_Cor, CellWidth, CellHeight)
            ' Each column switches between a heading font style and a body font style. Every
            ' previous Font is disposed before it is replaced, which releases its GDI handle.
            font2.Dispose()
            font2 = New Font(TextDecoder.Decode("", 58506), BinaryResources.GetSingle(5), CType(BinaryResources.GetInt(3), FontStyle))

            Dim fontHead As Integer


            ' Text is centred by character count, not by measured width: the cell centre minus the
            ' length times a fixed per-character width. Proportional glyphs are therefore centred
            ' only approximately.
            fontHead = CInt(X_Cor + CellWidth / BinaryResources.GetSingle(2) - SoilSummary(i, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(101))

            e.Graphics.DrawString(SoilSummary(i, BinaryResources.GetInt(1)), font2,
                                  b, CSng(fontHead), CSng(y + BinaryResources.GetDouble(85)))

            font2.Dispose()
            font2 = New Font(TextDecoder.Decode("", 58506), BinaryResources.GetSingle(5), CType(BinaryResources.GetInt(1), FontStyle))

            ' The unit text uses the body font just created and the same count-based centring,
            ' placed at a different vertical offset inside the heading cell.
            fontHead = CInt(X_Cor + CellWidth / BinaryResources.GetSingle(2) - SoilSummary(i, BinaryResources.GetInt(0)).Length * BinaryResources.GetDouble(101))

            e.Graphics.DrawString(SoilSummary(i, BinaryResources.GetInt(0)), font2,
                                  b, CSng(fontHead), CSng(y + BinaryResources.GetDouble(288)))

            'Fill Rows
            For j = BinaryResources.GetInt(3) To maxLine Step BinaryResources.GetInt(0)

                ' Data row j sits below the heading cell, offset by a fixed row pitch times the
                ' number of rows since the first data row. The first layer row therefore starts
                ' directly under the header.
                Y_Ind = Y_Cor + CellHeight + BinaryResources.GetInt(42) * (j - BinaryResources.GetInt(3))
                e.Graphics.DrawRectangle(pen, X_Cor, Y_Ind, CellWidth, BinaryResources.GetSingle(Seventeen))

                Dim FontPosition As Integer
                ' Body cells use a different per-character width in their centring formula than
                ' the heading lines do.
                FontPosition = CInt(X_Cor + CellWidth / BinaryResources.GetSingle(2) - SoilSummary(i, j).Length * BinaryResources.GetInt(2))
                e.Graphics.DrawString(SoilSummary(i, j), font2, b, CSng(FontPosition), Y_Ind + BinaryResources.GetSingle(3))
                ' In the last column the cell is filled with the colour of the sleeve at the same
                ' index as the layer. Project3D.Sleeves must therefore have an entry for every
                ' layer row. b is set back to black at the start of each column and before the
                ' caption.
                If i = BinaryResources.GetInt(DefaultFrictionIndex) Then
                    b.Color = CountryLookup.Project3D.Sleeves(j - BinaryResources.GetInt(0)).Color
                    e.Graphics.FillRectangle(b, X_Cor + BinaryResources.GetSingle(2), Y_Ind + BinaryResources.GetSingle(3), CellWidth - BinaryResources.GetSingle(3), BinaryResources.GetSingle(ColorSwatchHeight))
                End If

            Next
        Next

        Dim TableName As String
        ' The caption is concatenated from four decoded pieces and drawn once, after the grid.
        TableName = TextDecoder.Decode("", 61790)
        TableName &= TextDecoder.Decode("", 61018)
        TableName &= TextDecoder.Decode("", 62524)

        TableName &= TextDecoder.Decode("", 63590)
        b.Color = Color.Black

        ' The caption is placed relative to Y_Ind from the last data row drawn. If lc yields no
        ' data rows, Y_Ind keeps its default of 0 and the caption lands near the page top rather
        ' than below the header.
        e.Graphics.DrawString(TableName, font2, b, CSng(x), Y_Ind + BinaryResources.GetSingle(Sixteen))
        ' At this point font2 is the last body font created in the loop. The pen and the brush are
        ' also released here.
        font2.Dispose()
        pen.Dispose()
        b.Dispose()


        ' The result is a height, not an absolute y: the header cell height, plus the row pitch
        ' times the number of rows after the first data row, plus a fixed margin.
        Return CInt(CellHeight + BinaryResources.GetInt(42) * (maxLine - BinaryResources.GetInt(3)) + BinaryResources.GetSingle(63))

    End Function



#End Region

    ''' <summary>
    ''' Overwrites the layer's in-situ and lab test inputs with fixed defaults from BinaryResources.
    ''' Most fields share a single default (GetDouble(3)); qNK, nSPT, OCR and nHammer each get their
    ''' own. No other property of sl is touched.
    ''' </summary>
    Public Sub ResetSoilTestParameters(ByRef sl As SoilLayer2)

        sl.qNK = BinaryResources.GetDouble(96)
        sl.nSPT = BinaryResources.GetDouble(8)
        sl.qS = BinaryResources.GetDouble(3)
        sl.qC = BinaryResources.GetDouble(3)
        sl.SVeff = BinaryResources.GetDouble(3)
        sl.SVtot = BinaryResources.GetDouble(3)
        sl.PIindex = BinaryResources.GetDouble(3)
        sl.N60 = BinaryResources.GetDouble(3)
        sl.DR = BinaryResources.GetDouble(3)
        sl.D50 = BinaryResources.GetDouble(3)
        sl.OCR = BinaryResources.GetDouble(9)
        sl.nHammer = BinaryResources.GetDouble(317)

    End Sub


#Region "AllSoilsStatistical"

    ''' <summary>
    ''' Calls SOIL_Statistical on matching pairs LCS(i) and LCSO(i), from index Minr to the end of
    ''' LCS. Pairing is by position, so LCSO must have at least as many items as LCS. A Minr past
    ''' the end runs no iterations.
    ''' </summary>
    Public Sub SOIL_AllSoilsStatistical(ByRef LCS As List(Of SoilLayer2),
                                           ByRef LCSO As List(Of SoilLayer2),
                                           ByVal Minr As Integer)

        Dim i As Integer

        For i = Minr To LCS.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            SOIL_Statistical(LCS(i), LCSO(i))
        Next

    End Sub

#End Region
End Module
