''' <summary>
''' Handles SectionModule.ConcreteSection slab sections for reports, storage, drawing and grid
''' display. SlabToString appends one section as lines of separator-delimited fields, and
''' StringToSlab reads that layout back from a start position and returns the position after it, so
''' several sections can be read from one string in turn; both gate trailing blocks on the format
''' number ms and must keep their field order in step. SlabResetReinforcementLayers sizes the top
''' and bottom layer arrays before any layer is written by index. The remaining routines print a
''' section table on a print page, draw a slab for a support, fill DataGridView rows, parse a size
''' string, collect slab support indexes from design sections and compute a shear reinforcement
''' quantity.
''' </summary>
Module SlabReportHelpers

    ''' <summary>
    ''' Builds a text grid and then draws it: row 0 holds headers, row 1 unit labels for the unit
    ''' system, and each row from 2 on one section, with columns starting at 1. Returns the height
    ''' the drawn table takes so the caller can place what follows.
    ''' </summary>
    Public Function PrintSlabs(ByVal sections() As SectionModule.ConcreteSection, leftPos As Integer, topPos As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef project As ProjectInfoHelper.ProjectInfo2) As Integer
        ' lastRow is the last grid row: three sections, upper bound 2, give 4, with data in rows 2
        ' to 4.
        Dim lastRow As Integer = sections.GetUpperBound(0) + 2
        Dim row As Integer, index As Integer
        Dim fontSize As Integer = 14
        Dim rowTop As Double = topPos
        Dim colLeft As Double = leftPos
        Dim textFont As New Font("", fontSize, FontStyle.Regular)
        Dim borderPen As New System.Drawing.Pen(Color.Black)
        Dim cellLeft As Single, cellTop As Single, cellWidth As Single, cellHeight As Single, rowY As Single
        Dim col As Integer, cellX As Integer
        Dim label As String
        Dim textBrush As New SolidBrush(Color.Black)
        Dim cells As String(,) = New String(15, lastRow) {}
        Dim textX As Integer
        Dim colWidths As Integer() = New Integer(15) {}
        cells(1, 0) = "Name"
        cells(2, 0) = "Type"
        cells(3, 0) = "FY"
        cells(4, 0) = "FC"
        cells(5, 0) = "H"
        cells(6, 0) = "Bf"
        cells(7, 0) = "Tf"
        cells(8, 0) = "Tw"
        cells(9, 0) = "CompoR"
        cells(10, 0) = "TensiR"
        cells(11, 0) = "CompoA"
        cells(12, 0) = "TensiA"
        cells(13, 0) = "Area"
        cells(14, 0) = "FMx"
        cells(15, 0) = "MMx"
        ' Only unit systems 1 and 2 fill row 1; any other value leaves those cells Nothing, and
        ' reading their Length while drawing then fails.
        Select Case project.UnitSystem
            Case 1
                cells(1, 1) = "mm"
                cells(2, 1) = "mm4"
                cells(3, 1) = "Kg/cm2"
                cells(4, 1) = "Kg/cm2"
                cells(5, 1) = "cm2"
                cells(6, 1) = "cm2"
                cells(7, 1) = "cm2"
                cells(8, 1) = "cm2"
                cells(9, 1) = "cm2"
                cells(10, 1) = "cm2"
                cells(11, 1) = "Kg"
                cells(12, 1) = "Kg"
                cells(13, 1) = "m"
                cells(14, 1) = "m"
                cells(15, 1) = "-"
            Case 2
                cells(1, 1) = "in"
                cells(2, 1) = "in4"
                cells(3, 1) = "ksi"
                cells(4, 1) = "ksi"
                cells(5, 1) = "in2"
                cells(6, 1) = "in2"
                cells(7, 1) = "in2"
                cells(8, 1) = "in2"
                cells(9, 1) = "in2"
                cells(10, 1) = "in2"
                cells(11, 1) = "Kips"
                cells(12, 1) = "Kips"
                cells(13, 1) = "ft"
                cells(14, 1) = "ft"
                cells(15, 1) = "-"
        End Select

        For row = 2 To lastRow
            index = row - 2
            cells(1, row) = sections(index).Name
            label = "C"
            ' Type 0 prints T, 1 prints S1, 5 prints S4, and every other Type prints C.
            If sections(index).Type = 0 Then label = "T"
            If sections(index).Type = 1 Then label = "S1"
            If sections(index).Type = 5 Then label = "S4"
            cells(2, row) = label
            cells(3, row) = Math.Round(sections(index).SteelYieldStrength, 1)
            cells(4, row) = Math.Round(sections(index).ConcreteStrength, 1)
            cells(5, row) = Math.Round(sections(index).Height, 1)
            cells(6, row) = Math.Round(sections(index).FlangeWidth, 1)
            ' Only Type 1 shows the two thickness columns, and those values are written unrounded.
            If sections(index).Type = 1 Then
                cells(7, row) = sections(index).WebThickness
                cells(8, row) = sections(index).FlangeThickness
            Else
                cells(7, row) = "-"
                cells(8, row) = "-"
            End If
            ' Only the first top and bottom layer appear in the table, even when a section has
            ' several.
            cells(9, row) = Math.Round(sections(index).RStop(0).CentreCoord, 1)
            cells(10, row) = Math.Round(sections(index).RSbot(0).CentreCoord, 1)
            cells(11, row) = Math.Round(sections(index).RStop(0).SteelArea, 1)
            cells(12, row) = Math.Round(sections(index).RSbot(0).SteelArea, 1)
            cells(13, row) = Math.Round(sections(index).Area, 1)
            cells(14, row) = Math.Round(sections(index).Fmax, 1)
            cells(15, row) = Math.Round(sections(index).Mmax, 1)
        Next

        ' The Name column is 364 units wide, and columns 2 to 15 are 37 each.
        colWidths(1) = 219 + 90 + 55
        For col = 2 To 15
            colWidths(col) = 37
        Next
        textFont = New System.Drawing.Font("", 8, FontStyle.Underline)
        label = "Slab Sections"
        e.Graphics.DrawString(label, textFont, textBrush, CSng(colLeft), CSng(rowTop))
        rowTop = rowTop + 288
        cellLeft = colLeft
        cellX = colLeft
        colWidths(0) = 0
        For col = 1 To 14
            cellWidth = colWidths(col)
            cellHeight = 16
            ' cellX adds the width of the previous column; with colWidths(0) set to zero, column 1
            ' starts at colLeft, column 2 at colLeft + 364 and column 3 at colLeft + 401.
            cellX = cellX + colWidths(col - 1)
            cellLeft = cellX
            cellTop = rowTop
            e.Graphics.DrawRectangle(borderPen, cellLeft, cellTop, cellWidth, cellHeight)

            textFont = New System.Drawing.Font("", 5, FontStyle.Italic)
            ' Text is shifted left from the cell centre by a fixed amount per character, an
            ' estimate of its width rather than a measured string size.
            textX = (cellLeft + (cellWidth / 2)) - ((cells(col, 0).Length) * 20.2)
            e.Graphics.DrawString(cells(col, 0), textFont, textBrush, textX, CSng(rowTop + 85))

            textFont = New System.Drawing.Font("", 5, FontStyle.Bold)
            textX = (cellLeft + (cellWidth / 2)) - ((cells(col, 1).Length) * 20.2)
            e.Graphics.DrawString(cells(col, 1), textFont, textBrush, textX, CSng(rowTop + 288))

            For row = 2 To lastRow
                ' Data rows step 20 units down from the bottom edge of the header cell, each boxed
                ' 17 units high, which leaves 3 units between boxes.
                rowY = (cellTop + cellHeight) + (20 * (row - 2))
                e.Graphics.DrawRectangle(borderPen, cellLeft, rowY, cellWidth, 17)
                textX = (cellLeft + (cellWidth / 2)) - ((cells(col, row).Length) * 3)
                e.Graphics.DrawString(cells(col, row), textFont, textBrush, textX, rowY + 3)
            Next
        Next
        ' Height used: the header cell height plus 20 per grid row; three sections give 16 + 20 ×
        ' 4 = 96.
        PrintSlabs = cellHeight + (20 * lastRow)
    End Function

    ''' <summary>
    ''' Clamps negative upper bounds to 0 and writes them back through ByRef, then resizes RStop and
    ''' RSbot with ReDim Preserve so existing layers up to the new bound survive, and drops both
    ''' side layer arrays. StringToSlab calls it first with 0 and 0 so index 0 exists, and again
    ''' with the bounds it reads from the text.
    ''' </summary>
    Public Sub SlabResetReinforcementLayers(ByRef d As SectionModule.ConcreteSection, ByRef nLtop As Integer, ByRef nLbot As Integer)
        nLtop = Math.Max(nLtop, 0)
        nLbot = Math.Max(nLbot, 0)

        ReDim Preserve d.RStop(nLtop)

        ReDim Preserve d.RSbot(nLbot)

        d.RSleft = Nothing
        d.RSright = Nothing
    End Sub

    ''' <summary>
    ''' Appends one section to mystring rather than replacing it: fixed fields first, then the layer
    ''' lists, then blocks added only once the format number ms reaches each threshold. Lines end
    ''' with vbCrLf and fields within a line are split by fsep. StringToSlab reads the fields back
    ''' in this order, so adding, moving or dropping a field here needs the matching change there.
    ''' </summary>
    Public Sub SlabToString(ByRef mystring As String, ByRef d As SectionModule.ConcreteSection, ByRef fsep As String, ByRef ms As Double)

        ' Empty names are replaced on d itself, which is passed ByRef, so serializing also changes
        ' the caller's section.
        If d.Name = "" Then d.Name = TextDecoder.Decode("", 58668)
        If d.Section = "" Then d.Section = TextDecoder.Decode("", 58668)

        'Basic Data
        mystring = mystring & d.Name & vbCrLf
        mystring = mystring & d.Section & vbCrLf
        mystring = mystring & d.Area & fsep
        mystring = mystring & d.RSbot(0).SteelArea & fsep
        mystring = mystring & d.RStop(0).SteelArea & fsep
        mystring = mystring & d.FlangeWidth & fsep
        mystring = mystring & d.WebThickness & fsep
        mystring = mystring & d.RSbot(0).CentreCoord & fsep
        mystring = mystring & d.RStop(0).CentreCoord & fsep
        mystring = mystring & d.Height & fsep
        mystring = mystring & d.ElasticModulus & fsep
        mystring = mystring & d.ConcreteStrength & fsep
        mystring = mystring & d.SteelYieldStrength & fsep

        mystring = mystring & d.Fall & fsep
        mystring = mystring & d.Fmax & fsep

        ' Three reserved fields are written as fixed decoded values; StringToSlab reads them back
        ' as Booleans and uses the first two to choose Type.
        mystring = mystring & TextDecoder.Decode("", 59697) & fsep  'Reserva de valor
        mystring = mystring & TextDecoder.Decode("", 58841) & fsep  'Reserva de valor
        mystring = mystring & TextDecoder.Decode("", 58279) & fsep  'Reserva de valor

        mystring = mystring & d.MomentOfInertiaX & fsep
        mystring = mystring & d.InertiaY & fsep
        mystring = mystring & d.Mmax & fsep
        ' The colour is stored as its signed ARGB integer and rebuilt with Color.FromArgb when
        ' read.
        mystring = mystring & d.MyColor.ToArgb() & fsep
        mystring = mystring & d.RSbot(0).Position2 & fsep
        mystring = mystring & d.RStop(0).Position2 & fsep

        If d.RSbot(0).Bar.Name = "" Then d.RSbot(0).Bar.Name = TextDecoder.Decode("", 58668)
        If d.RStop(0).Bar.Name = "" Then d.RStop(0).Bar.Name = TextDecoder.Decode("", 58668)
        If d.ShearRebar.Name = "" Then d.ShearRebar.Name = TextDecoder.Decode("", 58668)

        mystring = mystring & d.RSbot(0).Bar.SteelArea & fsep
        mystring = mystring & d.RSbot(0).Bar.Diameter & fsep
        mystring = mystring & d.RSbot(0).Bar.Name & fsep
        mystring = mystring & d.RStop(0).Bar.SteelArea & fsep
        mystring = mystring & d.RStop(0).Bar.Diameter & fsep
        mystring = mystring & d.RStop(0).Bar.Name & fsep
        mystring = mystring & d.FlangeThickness & fsep
        mystring = mystring & d.WebThickness & fsep
        ' Weight closes the first data line; the two material indexes form a line of their own,
        ' and TreatAsSlab another.
        mystring = mystring & d.Weight & vbCrLf
        mystring = mystring & d.ConcMatIndex & fsep
        mystring = mystring & d.RebarMatIndex & vbCrLf

        mystring = mystring & d.TreatAsSlab & vbCrLf

        'Advanced Data
        ' 3.-Reinforcement Layers
        Dim i As Integer
        ' Layer counts are written as upper bounds, one less than the number of layers, and are
        ' also stored on d. UseMultipleLayers becomes True when either side has more than one
        ' layer: two top layers and one bottom layer write 1 and 0 and set it True.
        Dim nLtop As Double = d.RStop.GetUpperBound(0)
        Dim nLbot As Double = d.RSbot.GetUpperBound(0)

        d.nLtop = nLtop
        d.nLbot = nLbot

        If nLtop > 0 Or nLbot > 0 Then
            d.UseMultipleLayers = True
        Else
            d.UseMultipleLayers = False
        End If
        mystring = mystring & nLtop & fsep
        mystring = mystring & nLbot & fsep
        mystring = mystring & d.UseMultipleLayers & vbCrLf

        ' Each top layer, then each bottom layer, takes one line of six fields ending with that
        ' layer's own SteelArea.
        For i = 0 To nLtop
            mystring = mystring & d.RStop(i).CentreCoord & fsep
            mystring = mystring & d.RStop(i).Bar.Name & fsep
            mystring = mystring & d.RStop(i).Bar.SteelArea & fsep
            mystring = mystring & d.RStop(i).Bar.Diameter & fsep
            mystring = mystring & d.RStop(i).Position2 & fsep
            mystring = mystring & d.RStop(i).SteelArea & vbCrLf
        Next i

        For i = 0 To nLbot
            mystring = mystring & d.RSbot(i).CentreCoord & fsep
            mystring = mystring & d.RSbot(i).Bar.Name & fsep
            mystring = mystring & d.RSbot(i).Bar.SteelArea & fsep
            mystring = mystring & d.RSbot(i).Bar.Diameter & fsep
            mystring = mystring & d.RSbot(i).Position2 & fsep
            mystring = mystring & d.RSbot(i).SteelArea & vbCrLf
        Next

        ' 4.-Preferred shear reinforcing and stirrup spacings

        mystring = mystring & d.ShearRebar.SteelArea & fsep
        mystring = mystring & d.ShearRebar.Diameter & fsep
        mystring = mystring & d.ShearRebar.Name & vbCrLf
        mystring = mystring & d.ShearSpacingHorizontal & fsep
        mystring = mystring & d.ShearSpacingVertical & vbCrLf
        ' The Type line, from format 634, is written before the T-section block, from format 260;
        ' StringToSlab tests these thresholds in the same order.
        If ms >= 634 Then
            mystring = mystring & d.Type & vbCrLf
        End If
        If ms >= 260 Then
            mystring = mystring & d.Tsection_DefineSideBars & fsep
            mystring = mystring & d.Tsection_HasInnerFlangeReinf & fsep
            mystring = mystring & d.Tsection_UseWeb2ndLayer & vbCrLf
            mystring = mystring & d.Tsection_RBspace & vbCrLf
            mystring = mystring & SlabDesign.RebarToString(d.Tsection_RBside, fsep)
            mystring = mystring & d.ReinforcementLayerToString(d.Tsection_Web2ndLayer, fsep)
            mystring = mystring & d.ReinforcementLayerToString(d.Tsection_InnerFlange, fsep)
        End If
        If ms >= 635 Then mystring = mystring & d.N_stirrup_legs & vbCrLf
        If ms >= 636 Then mystring = mystring & d.UserRebarsToString(d, ms, fsep)
        ' steel beams
        If ms >= 637 Then
            mystring = mystring & d.Dinside & vbCrLf
            mystring = mystring & d.HasSteelBeams & fsep
            mystring = mystring & d.SteelSecHasConc & vbCrLf
            ' mc is the last index of SteelBeams, -1 when the list is Nothing or empty; the reader
            ' loops from 0 up to this value.
            Dim mc As Integer = -1
            If d.SteelBeams IsNot Nothing Then mc = d.SteelBeams.Count - 1
            mystring = mystring & mc & vbCrLf
            If mc >= 0 Then
                For index = 0 To mc
                    mystring = mystring & d.PositionedSteelBeamToString(fsep, d.SteelBeams(index), ms)
                Next index
            End If
        End If
        ' Prestress data is the last block; Prestress.ToString receives ms and fsep to format its
        ' own part of the record.
        If ms >= 638 Then    ' prestress
            mystring = mystring & d.PrestressType & vbCrLf
            mystring = mystring & d.PrestressMatIndex & vbCrLf
            mystring = mystring & d.Prestress.ToString(ms, fsep)
        End If
    End Sub

    ''' <summary>
    ''' Reads one section from mystring, starting at Index, into d and returns the position just
    ''' past the last field read, where the next record begins. Each field is read up to its
    ''' delimiter with GetTextToChar, and pos moves by the value's length plus 1 for fsep fields, so
    ''' fsep must be one character, or plus 2 for fields that close a line. Blocks absent from older
    ''' formats, with smaller ms, are filled with defaults instead.
    ''' </summary>
    Public Function StringToSlab(ByRef mystring As String, ByVal Index As Integer, ByRef d As SectionModule.ConcreteSection, ByRef fsep As String, ByRef ms As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim lastPos As Integer = mystring.Length - 1
        Dim sval As String
        Dim i As Integer
        ' A Nothing section is replaced with a new one, and because d is ByRef the caller receives
        ' it.
        If d Is Nothing Then d = New SectionModule.ConcreteSection(0)
        d.nLbot = 0
        d.nLtop = 0
        d.UseMultipleLayers = False
        ' Resets to one layer on each side before anything is read, so the RSbot(0) and RStop(0)
        ' writes below are in range whatever d held before.
        SlabResetReinforcementLayers(d, 0, 0)


        Dim pos As Integer = Index

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
        d.Name = sval
        pos = pos + sval.Length + 2

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
        d.Section = sval
        pos = pos + sval.Length + 2

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.Area = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RSbot(0).SteelArea = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RStop(0).SteelArea = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.FlangeWidth = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.WebThickness = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RSbot(0).CentreCoord = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RStop(0).CentreCoord = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.Height = sval
        pos = pos + sval.Length + 1


        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.ElasticModulus = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.ConcreteStrength = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.SteelYieldStrength = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.Fall = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.Fmax = sval
        pos = pos + sval.Length + 1

        ' The first reserved field is converted straight to Boolean, and pos moves by the length
        ' of True or False rather than of the raw text, so the stored text must have that same
        ' length for later fields to line up.
        Dim nrr As Boolean = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)    'reserva
        sval = nrr.ToString
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)     'reserva
        Dim flagged As Boolean = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)     'reserva iscustom
        Dim isCustom As Boolean = sval
        pos = pos + sval.Length + 1

        ' Type ends as 1 whenever the first reserved flag is set, whatever the second says;
        ' otherwise it is 0 when the second is set, and otherwise it keeps its prior value. A
        ' stored Type field from format 634 on overrides this.
        If nrr Then d.Type = 5
        If flagged Then d.Type = 0
        If nrr Then d.Type = 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.MomentOfInertiaX = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.InertiaY = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.Mmax = sval
        pos = pos + sval.Length + 1


        ' pos moves by the length of the colour formatted again with ToArgb, which matches the
        ' stored text only when that text is a plain integer, as SlabToString writes it.
        d.MyColor = Color.FromArgb(CInt(UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)))
        sval = d.MyColor.ToArgb.ToString
        pos = pos + sval.Length + 1


        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RSbot(0).Position2 = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RStop(0).Position2 = sval
        pos = pos + sval.Length + 1


        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RSbot(0).Bar.SteelArea = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RSbot(0).Bar.Diameter = sval
        pos = pos + sval.Length + 1


        d.RSbot(0).Bar.Name = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        sval = d.RSbot(0).Bar.Name.ToString
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RStop(0).Bar.SteelArea = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.RStop(0).Bar.Diameter = sval
        pos = pos + sval.Length + 1

        d.RStop(0).Bar.Name = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        sval = d.RStop(0).Bar.Name.ToString
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.FlangeThickness = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
        d.WebThickness = sval
        pos = pos + sval.Length + 1

        sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
        d.Weight = sval
        pos = pos + sval.Length + 2

        ' Material indexes exist only from format 295 on; older records leave ConcMatIndex and
        ' RebarMatIndex as they were on d.
        If ms >= 295 Then
            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            d.ConcMatIndex = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            d.RebarMatIndex = sval
            pos = pos + sval.Length + 2

        End If
        If ms >= 639 Then
            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            d.TreatAsSlab = sval
            pos = pos + sval.Length + 2
        Else
            ' Older records default TreatAsSlab to False.
            d.TreatAsSlab = False
        End If

        If ms >= 640 Then ' Adv
            'Advanced Data
            ' 3.-Reinforcement Layers
            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            ' nLtop and nLbot are read as upper bounds, matching what SlabToString writes, and
            ' size the layer arrays before the loops fill them.
            d.nLtop = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            d.nLbot = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            d.UseMultipleLayers = sval
            pos = pos + sval.Length + 2

            SlabResetReinforcementLayers(d, d.nLtop, d.nLbot)

            For i = 0 To d.nLtop
                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RStop(i).CentreCoord = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                ' A bar name starting with 2# has that marker replaced by
                ' GeometryHelpers.ConfigTextTwo; Replace changes every 2# in the name, and pos
                ' then advances by the length of the replaced text.
                If sval.StartsWith("2#") Then sval = sval.Replace("2#", GeometryHelpers.ConfigTextTwo)
                d.RStop(i).Bar.Name = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RStop(i).Bar.SteelArea = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RStop(i).Bar.Diameter = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RStop(i).Position2 = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
                d.RStop(i).SteelArea = sval
                pos = pos + sval.Length + 2
            Next i

            For i = 0 To d.nLbot
                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RSbot(i).CentreCoord = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                If sval.StartsWith("2#") Then sval = sval.Replace("2#", GeometryHelpers.ConfigTextTwo)
                d.RSbot(i).Bar.Name = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RSbot(i).Bar.SteelArea = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RSbot(i).Bar.Diameter = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
                d.RSbot(i).Position2 = sval
                pos = pos + sval.Length + 1

                sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
                d.RSbot(i).SteelArea = sval
                pos = pos + sval.Length + 2
            Next i
        End If
        ' 4.-Preferred shear reinforcing and stirrup spacings
        If ms >= 641 Then ' Adv
            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            d.ShearRebar.SteelArea = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            d.ShearRebar.Diameter = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            If sval.StartsWith("2#") Then sval = sval.Replace("2#", GeometryHelpers.ConfigTextTwo)
            d.ShearRebar.Name = sval
            pos = pos + sval.Length + 2

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, fsep, True)
            d.ShearSpacingHorizontal = sval
            pos = pos + sval.Length + 1

            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            d.ShearSpacingVertical = sval
            pos = pos + sval.Length + 2
        Else        ' Basic.

            ' Without the shear block the shear bar is named 2#10 with zero area, diameter and
            ' spacings, which UpdateDataGridRowFromSlab shows as a 0 shear flag.
            d.ShearRebar.Name = "2#10"
            d.ShearRebar.SteelArea = 0
            d.ShearRebar.Diameter = 0

            d.ShearSpacingHorizontal = 0
            d.ShearSpacingVertical = 0

        End If
        ' A stored Type replaces the one derived from the reserved flags.
        If ms >= 634 Then
            sval = UnitConversions.GetTextToChar(mystring, pos, lastPos, TextDecoder.Decode("", 62867), True)
            d.Type = sval
            pos = pos + sval.Length + 2
        End If
        If ms >= 260 Then
            ' From here on, fields are read with GetTextToCharNew, which receives pos; no length
            ' arithmetic on pos follows these calls.
            d.Tsection_DefineSideBars = UnitConversions.GetTextToCharNew(mystring, pos, fsep)
            d.Tsection_HasInnerFlangeReinf = UnitConversions.GetTextToCharNew(mystring, pos, fsep)
            d.Tsection_UseWeb2ndLayer = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            d.Tsection_RBspace = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)

            SlabDesign.RebarFromString(mystring, d.Tsection_RBside, fsep, pos)

            d.ReinforcementLayerFromString(mystring, pos, d.Tsection_Web2ndLayer, fsep)
            d.ReinforcementLayerFromString(mystring, pos, d.Tsection_InnerFlange, fsep)
        Else
            d.Tsection_DefineSideBars = False
            d.Tsection_HasInnerFlangeReinf = False
            d.Tsection_UseWeb2ndLayer = False
            ' Defaults for records before format 260: side bars use the first CountryLookup rebar,
            ' spaced at twelve diameters rounded to project.Alignment decimals (diameter 12 gives
            ' 144), and the second web layer uses two of the first top layer's bar.
            d.Tsection_RBside = CountryLookup.Rebars(0)
            d.Tsection_RBspace = Math.Round(CountryLookup.Rebars(0).Diameter * 12, project.Alignment)
            d.Tsection_Web2ndLayer.nBars = 2
            d.Tsection_Web2ndLayer.Bar = d.RStop(0).Bar

        End If
        ' stirrup legs
        If ms >= 635 Then   'stirrup legs
            d.N_stirrup_legs = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
        Else
            ' Older records keep any existing leg count, but never fewer than 2.
            d.N_stirrup_legs = Math.Max(2, d.N_stirrup_legs)
        End If
        If ms >= 636 Then
            d.UserRebarsFromString(mystring, pos, d, ms, fsep)
        Else
            d.UseUserRebars = False
            d.UserRebars.Clear()
        End If
        ' Steel beam data is cleared for every format, so records before 637 load with no steel
        ' beams even if d held some.
        d.HasSteelBeams = False
        d.SteelSecHasConc = False
        d.SteelBeams.Clear()
        If ms >= 637 Then
            d.Dinside = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            d.HasSteelBeams = UnitConversions.GetTextToCharNew(mystring, pos, fsep)
            d.SteelSecHasConc = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            ' mi is the last beam index as written by SlabToString; -1 means no beams follow.
            Dim mi As Integer = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            If mi >= 0 Then
                Dim si As New SectionModule.PositionedSteelBeam
                For beam = 0 To mi
                    d.PositionedSteelBeamFromString(mystring, fsep, pos, si, ms)
                    d.SteelBeams.Add(si)
                Next beam
            End If
        End If
        If ms >= 638 Then    ' prestress
            ' The remaining prestress data is parsed by Prestress.FromString, which continues from
            ' pos.
            d.Prestress.PrestressType = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            d.Prestress.PrestressMatIndex2 = UnitConversions.GetTextToCharNew(mystring, pos, ControlChars.Cr)
            d.Prestress.FromString(mystring, ms, fsep, pos)
        End If

        ' Returning pos lets the caller go on with the next section in the same string.
        StringToSlab = pos
    End Function

    ''' <summary>
    ''' Draws one support's slab. When planAngle is 0 or π it draws an axis-aligned rectangle in
    ''' graph coordinates, adds unbraced-length ticks and a prestress label, and returns; for any
    ''' other angle it passes a projected line to PlanRenderer2.DrawPlan_ConcreteBeam.
    ''' </summary>
    Public Sub DrawPlan_FloorSlab(ByRef gr As Graphics, ByRef support As SoilReinforcement.Support,
                  ByRef section As SectionModule.ConcreteSection, ByRef stage As Integer, ByVal x0 As Integer, ByVal y0 As Integer,
                  ByRef symbolicDepth As Double, ByRef settings As GraphDrawing2.GraphSettings, ByRef project As ProjectInfoHelper.ProjectInfo2, ByVal scale As Double,
                  ByRef posX As Double, ByRef planAngle As Double, ByRef model As CountryLookup.ProjectModel)

        Dim beamIndex As Integer
        Dim p0 As NodeTools.Node, p1 As NodeTools.Node
        Dim startX As Integer, endX As Integer, startY As Integer, endY As Integer
        Dim j As Integer, tickTop As Integer

        Dim soff As New System.Drawing.Pen(Color.DimGray)
        Dim sbr As New SolidBrush(Color.DimGray)

        Dim drawScaleX As Double = settings.XScale
        Dim drawScaleY As Double = settings.YScale

        Dim originX As Integer, originY As Integer
        Dim minX As Double
        ' A reversed axis flips the sign of the scale and measures from the opposite limit, so the
        ' same world value lands mirrored on screen.
        If settings.ReverseXAxis = False Then
            originX = 1
            minX = settings.Xmin
        Else
            originX = -1
            minX = settings.Xmax
        End If

        Dim minY As Double
        If settings.DrawCurve = False Then
            originY = 1
            minY = settings.Ymin
        Else
            originY = -1
            minY = settings.Ymax
        End If

        Dim label As String
        Dim textX As Single, textY As Single
        Dim tickInnerTop As Single, tickInnerBottom As Single, tickBottom As Single
        Dim tickStep As Double, unitFactor As Double

        ' Strip width is the smaller of the support spacing and FlangeWidth times project.Span:
        ' spacing 3 with FlangeWidth 0.5 and Span 100 gives 3. The rectangle runs from BaseOffset
        ' to BaseOffset + Lfree along x and is centred on symbolicDepth in y.
        Dim bf As Double = Math.Min(support.Spacing, section.FlangeWidth * project.Span)
        startX = x0 + ((support.BaseOffset - minX) * originX * drawScaleX)
        startY = y0 + ((symbolicDepth + bf / 2 - minY) * originY * drawScaleY)
        endY = y0 + ((symbolicDepth - bf / 2 - minY) * originY * drawScaleY)
        endX = x0 + ((support.BaseOffset + support.Lfree - minX) * originX * drawScaleX)

        soff.Color = System.Drawing.Color.DimGray
        soff.DashStyle = Drawing2D.DashStyle.Solid

        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim labelFont As System.Drawing.Font

        ' Exact comparison: only planAngle values equal to 0 or Math.PI take the rectangle path.
        If planAngle = Math.PI Or planAngle = 0 Then

            ' dibujar loseta

            If support.IsActive(stage) = True Then
                ' Only active supports get a filled rectangle, painted in the section's MyColor;
                ' the path is reset afterwards so it can be reused.
                soff.DashStyle = Drawing2D.DashStyle.Dash
                soff.Color = System.Drawing.Color.Black
                soff.Width = 0.1
                sbr.Color = section.MyColor
                gp.AddLine(startX, startY, endX, startY)
                gp.AddLine(endX, startY, endX, endY)
                gp.AddLine(endX, endY, startX, endY)
                gp.AddLine(startX, endY, startX, startY)
                gr.FillPath(sbr, gp)
                gp.Reset()
            End If

            ' And binds tighter than Or, so this block runs for an active support with live load
            ' above 0, or for any inactive support.
            If support.IsActive(stage) = True And support.LiveLoads(stage) > 0 Or Not (support.IsActive(stage) = True) Then

                If support.UseCustomUnbraced = True Then
                    soff.Color = System.Drawing.Color.Green
                    soff.Width = 2

                    ' Tick spacing is LuV times drawScaleX, with LuV raised to at least 16 when x
                    ' grows to the right; when x runs right to left the step is negative so the
                    ' loop still goes from startX to endX.
                    If startX < endX Then
                        tickStep = Math.Max(support.LuV, 16) * drawScaleX
                    Else
                        tickStep = -support.LuV * drawScaleX
                    End If

                    ' Each tick is two short strokes above and below the strip's startY edge,
                    ' leaving a 4-pixel gap across the edge.
                    tickTop = startY - 6
                    tickInnerTop = startY - 2
                    tickInnerBottom = startY + 2
                    tickBottom = startY + 6
                    For j = startX To endX Step tickStep
                        gr.DrawLine(soff, j, tickTop, j, tickInnerTop)
                        gr.DrawLine(soff, j, tickInnerBottom, j, tickBottom)
                    Next j
                End If

                ' dibujar el texto
                If support.IsPrestressed(stage) Then
                    labelFont = New Font("", 8, FontStyle.Regular)
                    If project.UnitSystem = 1 Then
                        ' Prestress per unit of support spacing, rounded to a whole number; unit
                        ' system 1 labels it T/m and every other system kips/in.
                        label = "P=" & Math.Round(support.Prestress(stage) / support.Spacing) & "T/m"
                    Else
                        label = "P=" & Math.Round(support.Prestress(stage) / support.Spacing) & "kips/in"
                    End If

                    textX = (startX + endX) / 2 - (label.Length * 5)
                    textY = (startY + endY) / 2 - 12

                    sbr.Color = Color.Black
                    gr.DrawString(label, labelFont, sbr, textX, textY)

                End If
            End If
            ' Pen width and colour are restored before returning.
            soff.Width = 2
            soff.Color = System.Drawing.Color.DimGray

            Exit Sub
        End If


        Dim scaleX As Double, scaledFactor As Double, rotation As Double

        ' unitFactor comes from BinaryResources values for unit systems 1 and 2 and falls back to
        ' project.Span for any other value.
        Select Case project.UnitSystem
            Case 1
                unitFactor = BinaryResources.GetDouble(304)
            Case 2
                unitFactor = BinaryResources.GetDouble(241)
            Case Else
                unitFactor = project.Span
        End Select

        Dim g1 As New System.Drawing.Drawing2D.GraphicsPath
        If support.IsActive(stage) = True Then

            p0.X = posX
            p0.Y = symbolicDepth

            scaleX = settings.XScale
            scaledFactor = scaleX * unitFactor

            rotation = model.Corners(beamIndex).BeamData.Rotation
            ' p1 is the support's horizontal projection: Lfree times the cosine of its inclination
            ' in degrees, laid along planAngle. Lfree 10 at 60° projects to 5, so planAngle π/2
            ' puts p1 5 units from p0 in y.
            p1.X = posX + support.Lfree * Math.Cos(planAngle) * Math.Cos(support.Angle * Math.PI / 180)
            p1.Y = symbolicDepth + support.Lfree * Math.Sin(planAngle) * Math.Cos(support.Angle * Math.PI / 180)

            Dim sbr1 As New SolidBrush(Color.FromArgb(100 + 277, Color.LightGray))

            PlanRenderer2.DrawPlan_ConcreteBeam(gr, section, x0, y0, settings, scaleX, scaledFactor, p0, p1, rotation, 0.0, False, 0.0, 0.0, g1, sbr1)

        End If
    End Sub

    ''' <summary>
    ''' Adds one row per section and fills it: column 0 gets values(i), and the columns from 1 on
    ''' come from UpdateDataGridRowFromSlab. Rows follow the existing ones unless deleteOldRows
    ''' clears the grid first; with 2 existing rows, no clearing and 3 sections, rows 2 to 4 are
    ''' filled. Any exception while adding or filling ends the work silently, keeping the rows done
    ''' so far.
    ''' </summary>
    Public Sub UpdateMultipleSlabsGrid(ByRef dg As DataGridView, ByRef sections() As SectionModule.ConcreteSection, ByRef values() As Double, Optional ByRef deleteOldRows As Boolean = True)
        dg.SuspendLayout()
        Dim rowIndex As Integer, lastRow As Integer, upper As Integer
        If deleteOldRows = True Then
            Try
                dg.Rows.Clear()
                lastRow = -1
            Catch ex As Exception
                lastRow = -1
            End Try
        Else
            Try
                lastRow = dg.Rows.Count - 1
            Catch ex As Exception
                lastRow = -1
            End Try
        End If
        Try
            upper = sections.GetUpperBound(0)
            For i = 0 To upper
                ' All rows are added before any is filled, so the fill loop can address rows by
                ' position.
                dg.Rows.Add()
            Next
            For i = 0 To upper
                rowIndex = lastRow + i + 1
                dg.Item(0, rowIndex).Value = values(i)
                UpdateDataGridRowFromSlab(dg, rowIndex, sections(i), 1)
            Next
        Catch ex As Exception
        End Try
        ' Reached after a failure in the loop as well, because the exception is caught above, so
        ' the layout is resumed either way.
        dg.ResumeLayout()
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Writes fourteen consecutive cells from firstColumn on: bar name, Position2, SteelArea and
    ''' CentreCoord of the top layer, the same four for the bottom layer, a 0/1 shear flag, shear
    ''' bar name, shear area, horizontal and vertical spacing, and a 0/1 multiple-layer flag. The
    ''' grid needs at least firstColumn + 14 columns, and only layer 0 of each side is shown.
    ''' </summary>
    Public Sub UpdateDataGridRowFromSlab(ByRef dg As DataGridView, ByRef rowIndex As Integer, ByRef section As SectionModule.ConcreteSection, ByRef firstColumn As Integer)
#Enable Warning IDE1006 ' Naming Styles
        Dim h As Integer = firstColumn
        dg.Item(h, rowIndex).Value = section.RStop(0).Bar.Name
        h += 1
        dg.Item(h, rowIndex).Value = section.RStop(0).Position2.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.RStop(0).SteelArea.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.RStop(0).CentreCoord.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.RSbot(0).Bar.Name
        h += 1
        dg.Item(h, rowIndex).Value = section.RSbot(0).Position2.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.RSbot(0).SteelArea.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.RSbot(0).CentreCoord.ToString
        h += 1
        ' The shear flag depends on area alone: a zero SteelArea shows 0 whatever the bar name.
        If section.ShearRebar.SteelArea = 0 Then
            dg.Item(h, rowIndex).Value = 0
        Else
            dg.Item(h, rowIndex).Value = 1
        End If
        h += 1
        dg.Item(h, rowIndex).Value = section.ShearRebar.Name
        h += 1
        dg.Item(h, rowIndex).Value = section.ShearRebar.SteelArea.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.ShearSpacingHorizontal.ToString
        h += 1
        dg.Item(h, rowIndex).Value = section.ShearSpacingVertical.ToString
        h += 1
        If section.UseMultipleLayers = True Then
            dg.Item(h, rowIndex).Value = 1
        Else
            dg.Item(h, rowIndex).Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Parses a size string of a two-character prefix, a number, X and a number into section
    ''' dimensions, after upper-casing text, which also changes the caller's string because it is
    ''' ByRef. Characters from index 2 up to the first X after index 0 give Height, and the text
    ''' after that X gives both FlangeWidth and WebThickness; each is scaled by a ratio of
    ''' MaterialTable Dx entries and rounded to 2 decimals. Any parse failure is swallowed, keeping
    ''' fields set before it.
    ''' </summary>
    Public Sub Slab_GetFromREString(ByRef section As SectionModule.ConcreteSection, ByRef text As String, ByRef project As ProjectInfoHelper.ProjectInfo2)
        Try
            text = text.ToUpper
            ' Strings starting with CUCATO scale from MaterialTable entry 0, all others from entry
            ' 1.
            If text.StartsWith("CUCATO") Then
                Dim pos = text.IndexOf("X", 1)
                ' For AB30X50 the X is at index 4, so Height is read from 30 and both widths from
                ' 50; with a Dx ratio of 1, Area is 1500 and MomentOfInertiaX is 50 × 30³ / 12 =
                ' 112500.
                Dim part = text.Substring(2, pos - 2)
                section.Height = Math.Round((part * UnitConversions.MaterialTable(0).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)

                part = text.Substring(pos + 1, text.Length - pos - 1)
                section.FlangeWidth = Math.Round((part * UnitConversions.MaterialTable(0).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)
                section.WebThickness = Math.Round((part * UnitConversions.MaterialTable(0).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)
                section.Area = section.FlangeWidth * section.Height

                ' Second moment of area of a solid rectangle: width times height cubed, over 12.
                section.MomentOfInertiaX = (section.FlangeWidth * section.Height ^ 3) / 12
            Else
                Dim pos = text.IndexOf("X", 1)
                Dim part = text.Substring(2, pos - 2)
                section.Height = Math.Round((part * UnitConversions.MaterialTable(1).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)

                part = text.Substring(pos + 1, text.Length - pos - 1)
                section.FlangeWidth = Math.Round((part * UnitConversions.MaterialTable(1).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)
                section.WebThickness = Math.Round((part * UnitConversions.MaterialTable(1).Dx) / UnitConversions.MaterialTable(project.UnitSystem - 1).Dx, 2)
                section.Area = section.FlangeWidth * section.Height

                section.MomentOfInertiaX = (section.FlangeWidth * section.Height ^ 3) / 12
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends the support indexes of Type 3 supports from every design section to indexes, then,
    ''' if any were found, drops duplicates and removes entries below -1. Entries already in indexes
    ''' take part in that cleanup; when nothing is found the array is left untouched and the result
    ''' is False. sections must not be Nothing.
    ''' </summary>
    Public Function UsedSlabsInAllDesignSections(ByRef sections() As SummaryTableBuilder.DesignSection,
                                                 ByRef indexes() As Integer) As Boolean
        Dim p As Integer = sections.GetUpperBound(0)
        Dim found As Boolean
        For i = 0 To p
            If UsedSlabs(sections(i), indexes) Then found = True
        Next
        If found Then
            GeometryHelpers.Array_removeDuplicates(indexes)

            ' Walking backwards keeps the positions still to be visited stable while items are
            ' removed; -1 itself is kept.
            For i = indexes.GetUpperBound(0) To 0 Step -1
                If indexes(i) < -1 Then GeometryHelpers.Array_RemoveItem(indexes, i)
            Next
        End If
        Return found
    End Function

    ''' <summary>
    ''' Grows indexes by one per Type 3 support and stores that support's Index; returns True if at
    ''' least one was added, otherwise the default False. A Nothing indexes starts from bound -1, so
    ''' the first match creates a one-element array.
    ''' </summary>
    Public Function UsedSlabs(ByRef section As SummaryTableBuilder.DesignSection, ByRef indexes() As Integer) As Boolean
        Dim p As Integer
        If indexes Is Nothing Then
            p = -1
        Else
            p = indexes.GetUpperBound(0)
        End If

        If Not (section.Supports2.Count = 0) Then
            For i = 0 To section.Supports2.Count - 1
                If section.Supports2(i).Type = 3 Then
                    p = p + 1
                    ReDim Preserve indexes(p)
                    indexes(p) = section.Supports2(i).Index
                    UsedSlabs = True
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Rectangular sections: 2 × shear bar area × (Height + WebThickness − (top layer centre −
    ''' bottom layer centre)); circular: π × (Height − top layer centre) × shear bar area. Example:
    ''' area 0.5, Height 40, WebThickness 30 and centres 35 and 5 give 2 × 0.5 × 40 = 40, or π × 5 ×
    ''' 0.5 ≈ 7.85 when circular.
    ''' </summary>
    Public Function Slab_ShearAreaVolume(ByRef section As SectionModule.ConcreteSection, ByRef Circular As Boolean) As Double
        Dim c As Double

        If Circular = False Then
            c = 2 * section.ShearRebar.SteelArea * (section.Height + section.WebThickness - (section.RStop(0).CentreCoord -
            section.RSbot(0).CentreCoord))
        Else
            c = Math.PI * (section.Height - section.RStop(0).CentreCoord) * section.ShearRebar.SteelArea
        End If
        Return c
    End Function

    ''' <summary>
    ''' Value type that groups section properties; its arrays are Nothing until assigned, and
    ''' copying a SlabData copies only the array references, so both copies share the same arrays.
    ''' </summary>
    Public Structure SlabData
        Public Name As String
        Public Section As String
        Public IsReinforcedTop As Boolean
        Public IsFlagged As Boolean
        Public IsCustom As Boolean
        Public MyColor As Color
        Public E As Double

        Public Ixx As Double
        Public Iyy As Double
        Public A As Double
        Public Tf As Double
        Public Tw As Double
        Public Bf As Double
        Public Bw As Double
        Public D As Double

        Public LayerSpacingsTop() As Double
        Public LayerSpacingsBottom() As Double
        Public NRtop() As Double
        Public NRbot() As Double
        Public TopRebars() As SlabDesign.Rebar
        Public RBot() As SlabDesign.Rebar

        Public WebLayerSpacings() As Double
        Public FlangeLayerSpacings() As Double

        Public UseMultipleLayers As Boolean
        Public nLtop As Integer
        Public nLbot As Integer

        Public W As Double ' rebar weight

        Public Fc As Double
        Public Fy As Double
        Public Fall As Double
        Public Fmax As Double

        Public Mmax As Double

        Public Rv As SlabDesign.Rebar
        Public Sv As Double
        Public Sh As Double

        Public IsSpiral As Boolean
        Public ConcMatIndex As Integer

        Public RebarMatIndex As Integer

        Public HoleSpacings() As Double
        Public SectionSpacings() As Double

        Public TreatAsSlab As Boolean
    End Structure

End Module
