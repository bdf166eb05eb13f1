' Builds DevExpress XtraReports by stacking labels, tables, images, page breaks and nested reports
' down one ReportHeaderBand, with helpers that create striped XRTables from a column-major string
' grid. XtraReportBuilder keeps a vertical cursor, position, that each add method uses as the new
' control's Top and then advances, unless auto-advance is off. Tables and wrapped text are placed
' inside their own small XtraReport held by a zero-height XRSubreport, so the cursor moves by only
' one pixel for them. Controls added between beginKeepTogether and endKeepTogether go into a
' panel, and getReport must be called last to attach the band and trim widths to the page.
Imports DevEx = DevExpress
Imports DevExUtils = DevExpress.XtraPrinting
Imports DevExRep = DevExpress.XtraReports
Imports DevExRepUI = DevExpress.XtraReports.UI


Partial Module Reports


    Partial Public Class Utils

        ''' <summary>
        ''' Returns a table of rowCount rows whose cells take their widths from columnWidths; data
        ''' is read as data(column, row), so its first dimension must cover every column index and
        ''' its second every row. Any exception, such as a too-small data array, makes the function
        ''' return Nothing rather than a partial table.
        ''' </summary>
        Public Overloads Shared Function createTable(ByVal rowCount As Integer, ByVal rowHeight As Integer, _
                                                   ByRef columnWidths() As Integer, ByRef data(,) As String, _
                                                   ByVal borders As DevExUtils.BorderSide, _
                                                   ByVal font As Font, ByRef foreColor As Color, _
                                                   ByRef backColor1 As Color, ByRef backColor2 As Color, _
                                                   ByVal headerRows As Integer, _
                                                   ByRef headerColor As Color) As DevExRepUI.XRTable
            Try


                ' Rows are never shorter than 1.2 font heights; a font 15 high forces a row height
                ' of at least 18.
                If rowHeight < font.Height * 1.2 Then
                    rowHeight = font.Height * 1.2
                End If


                ' The table width is the sum of all column widths, so each row exactly spans its
                ' cells.
                Dim tableWidth As Integer = 0

                For i As Integer = columnWidths.GetLowerBound(0) To columnWidths.GetUpperBound(0)
                    tableWidth += columnWidths(i)
                Next

                Dim table As New DevExRepUI.XRTable

                ' BeginInit and EndInit bracket the row building so the table does not re-lay out
                ' after every added row.
                table.BeginInit()
                table.Rows.Clear()

                table.Borders = borders
                table.Size = New Size(tableWidth, rowHeight * rowCount)

                For j As Integer = 0 To rowCount - 1


                    Dim row As New DevExRepUI.XRTableRow
                    row.Cells.Clear()

                    row.Size = New Size(tableWidth, rowHeight)
                    row.CanGrow = False
                    row.CanShrink = False


                    For i As Integer = columnWidths.GetLowerBound(0) To columnWidths.GetUpperBound(0)

                        Dim cell As New DevExRepUI.XRTableCell

                        cell.TextAlignment = DevEx.XtraPrinting.TextAlignment.MiddleCenter
                        cell.Size = New Size(columnWidths(i), rowHeight)

                        cell.Font = font
                        cell.CanGrow = False
                        cell.CanShrink = False
                        cell.ForeColor = foreColor

                        ' The first headerRows rows get the header colour; the rest alternate.
                        ' With headerRows = 1, row 1 gives (1+1) Mod 2 = 0 and takes backColor1,
                        ' row 2 takes backColor2, and so on.
                        If j < headerRows Then
                            cell.BackColor = headerColor
                        Else
                            If (j + headerRows) Mod 2 = 0 Then
                                cell.BackColor = backColor1
                            Else
                                cell.BackColor = backColor2
                            End If

                        End If

                        ' A Nothing data array yields a table of empty cells of the same shape.
                        If Not data Is Nothing Then
                            cell.Text = data(i, j)
                        End If

                        row.Cells.Add(cell)

                    Next

                    table.Rows.Add(row)

                Next

                table.EndInit()

                Return table

            Catch ex As Exception
                Return Nothing

            End Try

        End Function


    

        ''' <summary>
        ''' Shorthand for inserting a single header row.
        ''' </summary>
        Public Overloads Shared Function addHeaderRow(ByRef table(,) As String)
            addHeaderRow(table, 1)
        End Function

        ''' <summary>
        ''' Grows the grid's second (row) dimension by count and shifts every row down by count,
        ''' starting from the last row so no row is overwritten before it is copied. The top count
        ''' rows keep their previous contents, which the caller is left to overwrite. Errors are
        ''' swallowed and the array is then left as it was at the point of failure.
        ''' </summary>
        Public Overloads Shared Function addHeaderRow(ByRef table(,) As String, ByVal count As Integer)

            Try

                Dim xCount As Integer = table.GetUpperBound(0)
                Dim yCount As Integer = table.GetUpperBound(1)

                ' ReDim Preserve may only resize the last dimension, which is why rows live in the
                ' second index.
                ReDim Preserve table(xCount, yCount + count)

                Dim y2 As Integer
                For y As Integer = yCount To 0 Step -1
                    y2 = y + count
                    For x As Integer = 0 To xCount
                        table(x, y2) = table(x, y)
                    Next
                Next


            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Copies a w-by-h block whose top-left is (x, y) into a new zero-based array; if the block
        ''' runs past the source bounds the exception is caught and Nothing is returned.
        ''' </summary>
        Public Shared Function getSubArray(ByRef table(,) As String, _
                                           ByVal x As Integer, ByVal y As Integer, _
                                           ByVal w As Integer, ByVal h As Integer) As String(,)

            Try

                Dim subarr(w - 1, h - 1) As String

                For subX As Integer = 0 To w - 1
                    For subY As Integer = 0 To h - 1
                        subarr(subX, subY) = table(subX + x, subY + y)
                    Next
                Next

                Return subarr

            Catch ex As Exception
                Return Nothing

            End Try

        End Function
    End Class


    ''' <summary>
    ''' Accumulates report content in one band; each add method sets a control's Top from position
    ''' and then calls advance, so the order of calls is the vertical order on the page.
    ''' </summary>
    Public Class XtraReportBuilder

        ''' <summary>
        ''' Shared by every builder and used whenever a caller passes Nothing for the font.
        ''' </summary>
        Private Shared defaultFont As New Font("Times New Roman", 10, FontStyle.Regular)


        ' Data structures
        '
        ' An XtraReport to contain the last report
        '
        Private report As DevExRepUI.XtraReport = Nothing

        ' The ReportHeaderBand to hold the current page content
        '
        Private band As DevExRepUI.ReportHeaderBand = Nothing

        ' An XRPanel to group elements
        '
        Private keepTogether As DevExRepUI.XRPanel = Nothing

        ' The position where the next element should be placed
        '
        Private position As Integer
        ''' <summary>
        ''' When False, add methods still place controls at position but leave it unchanged, so only
        ''' addSpace and explicit layout move the cursor.
        ''' </summary>
        Private autoAdvance As Boolean


        ''' <summary>
        ''' Starts with an empty, zero-height band and the cursor at the top.
        ''' </summary>
        Public Sub New()

            report = New DevExRepUI.XtraReport()

            band = New DevExRepUI.ReportHeaderBand()
            band.Height = 0
            position = 0
            autoAdvance = True

        End Sub


        ''' <summary>
        ''' Clearing the bands first lets getReport be called repeatedly without adding the band
        ''' twice; widths of all nested reports are then clipped to the printable width.
        ''' </summary>
        Public Function getReport() As DevExRepUI.XtraReport
            report.Bands.Clear()
            report.Bands.Add(band)

            adjustWidths(report, pageWidth())

            Return report
        End Function

        Public Function getBand() As DevExRepUI.Band
            Return band
        End Function

        ''' <summary>
        ''' The control of the report band at index, in the order they were added.
        ''' </summary>
        Public ReadOnly Property Item(ByVal index As Integer) As DevExRepUI.XRControl
            Get
                ' Controls inside a still-open keep-together panel are not in the band yet, and a
                ' closed panel counts as a single control here.
                Return band.Controls(index)
            End Get
        End Property


        ' AutoAdvance sets an internal flag that controls if elements are laid out in continouos
        ' mode - all elements placed after each other, each next element automatically advances the 
        ' position of the next element in vertical direction. Otherwise the position is only changed 
        ' with explicit calls to addSpace() or as determined from KeepTogether grouping.
        '
        Public Sub setAutoAdvance(ByVal advance As Boolean)
            autoAdvance = advance
        End Sub

        Public Function getAutoAdvance() As Boolean
            Return autoAdvance
        End Function


        ''' <summary>
        ''' A second call while a group is open is ignored, so groups do not nest. The panel starts
        ''' at the current cursor and spans the printable width.
        ''' </summary>
        Public Sub beginKeepTogether()

            If keepTogether Is Nothing Then

                keepTogether = New DevExRepUI.XRPanel
                keepTogether.Left = 0
                keepTogether.Top = position
                keepTogether.Width = pageWidth()

            End If

        End Sub


        ''' <summary>
        ''' The panel's height becomes the lowest bottom edge among its children, measured with
        ''' calcHeight. Only here is the panel added to the band, so controls of a group that is
        ''' never ended do not appear.
        ''' </summary>
        Public Sub endKeepTogether()


            If Not keepTogether Is Nothing Then

                keepTogether.Height = 0

                For Each control As DevExRepUI.XRControl In keepTogether.Controls
                    Dim h As Integer = calcHeight(control)
                    If keepTogether.Height < control.Top + h Then
                        keepTogether.Height = control.Top + h
                    End If
                Next

                band.Controls.Add(keepTogether)
                keepTogether = Nothing

            End If

        End Sub


        ' Adds a blank section to the report. The elements may follow on next page, 
        ' depending on position. 
        '
        Public Function addSpace(ByVal pixels As Integer) As Integer
            ' Moves the cursor regardless of the auto-advance setting and returns the new
            ' position.
            position += pixels
            Return position
        End Function


        ' Takes an XtraReport as input and places it as a subreport at the current position.
        '
        Public Function addSubreport(ByVal left As Integer, ByRef subreport As DevExRepUI.XtraReport) _
                As DevExRepUI.XtraReport
            
            ' A Nothing subreport is returned as is and nothing is placed.
            If Not subreport Is Nothing Then
            
                Dim sub1 As New DevExRepUI.XRSubreport
                sub1.ReportSource = subreport
                sub1.Height = 0
                ' The holder spans from left to the right edge of the printable area; its zero
                ' height lets the nested report decide its own size when printed.
                sub1.Width = pageWidth() - left
                sub1.Top = position
                sub1.Left = left

                addControl(sub1)
                advance(1)

            End If
            
            Return subreport
        End Function


        Public Function addPageBreak() As DevExRepUI.XRPageBreak

            Dim pageBreak As New DevExRepUI.XRPageBreak
            pageBreak.Top = position

            addControl(pageBreak)
            ' Moves the cursor a few pixels so the next control starts below the break.
            advance(4)

            Return pageBreak

        End Function


        ''' <summary>
        ''' Convenience form that runs the label to the right edge of the printable area.
        ''' </summary>
        Public Function addLine(ByVal left As Integer, ByRef text As String, ByRef font As Font) As DevExRepUI.XRLabel
            Return addLine(left, pageWidth() - left, text, font)
        End Function

        ''' <summary>
        ''' Adds a single-line label exactly one font height tall that cannot grow, and advances the
        ''' cursor by that height.
        ''' </summary>
        Public Function addLine(ByVal left As Integer, ByVal width As Integer, ByRef text As String, ByRef font As Font) As DevExRepUI.XRLabel

            Dim label As New DevExRepUI.XRLabel
            label.Text = text

            ' IIf evaluates both branches and returns Object, which is then assigned as the font;
            ' a Nothing font falls back to the shared default.
            label.Font = IIf(font Is Nothing, defaultFont, font)

            label.Top = position
            label.Left = left
            label.Height = label.Font.Height
            label.Width = width

            label.CanGrow = False

            addControl(label)
            advance(label.Height)

            Return label

        End Function

        ''' <summary>
        ''' Returns Nothing for Nothing or empty text; otherwise it is an addLine whose label may
        ''' wrap and grow or shrink with its text, although the cursor still moves by only one font
        ''' height.
        ''' </summary>
        Public Function addLines(ByVal left As Integer, ByRef text As String, ByRef font As Font) As DevExRepUI.XRLabel

            If text Is Nothing Or text = "" Then
                Return Nothing
            End If

            Dim label As DevExRepUI.XRLabel = addLine(left, pageWidth() - left, text, font)
            label.Multiline = True
            label.CanGrow = True
            label.CanShrink = True

            Return label

        End Function

        ' addText() Works just like addLines(), except that the output line can optionally 
        ' be wrapped with the overloaded function.
        '
        Public Function addText(ByVal left As Integer, ByRef text As String, ByVal font As Font) As DevExRepUI.XRLabel
            Return addText(left, pageWidth(), text, font)
        End Function

        ''' <summary>
        ''' The label gets its own report and subreport holder, so it can grow to any number of
        ''' lines at print time without overlapping content placed later in the main band.
        ''' </summary>
        Public Function addText(ByVal left As Integer, ByVal width As Integer, ByRef text As String, ByVal font As Font) As DevExRepUI.XRLabel

            Dim textReport As New DevExRepUI.XtraReport
            ' This local band shadows the builder's band field, so the label goes into the nested
            ' report, not into the page band.
            Dim band As New DevExRepUI.ReportHeaderBand
            band.Height = 0

            Dim label As New DevExRepUI.XRLabel
            label.Text = text
            label.CanGrow = True
            label.CanShrink = True
            label.Left = 0
            label.Top = 0
            ' In the shorter overload the width is the whole printable width even when left is
            ' non-zero; getReport later trims it, e.g. left 50 on a 600-wide page gives 550.
            label.Width = width

            label.Multiline = True
            label.Font = IIf(font Is Nothing, defaultFont, font)

            band.Controls.Add(label)
            textReport.Bands.Add(band)

            Dim sub1 As New DevExRepUI.XRSubreport
            sub1.Height = 0
            sub1.Top = position
            sub1.Left = left
            sub1.ReportSource = textReport

            addControl(sub1)
            ' The cursor advances one pixel only, because the real height is known only when the
            ' report is printed.
            advance(1)

            Return label

        End Function


        ' Table adder. 
        '
        Public Function addTable(ByVal left As Integer, ByRef columnWidths() As Integer, ByRef data(,) As String, _
                                 ByVal borders As DevExUtils.BorderSide, ByVal font As Font, Optional ByVal headerRows As Integer = 1, _
                                 Optional ByVal keepTogether As Boolean = False) As DevExRepUI.XRTable

            ' Defaults: no title, black text, rows alternating white and light cyan, light cyan
            ' header rows.
            Return addTable(left, Nothing, columnWidths, data, borders, font, _
                            Color.Black, Color.White, Color.LightCyan, headerRows, Color.LightCyan, _
                            keepTogether)

        End Function

        Public Function addTable(ByVal left As Integer, ByRef title As String, _
                                 ByRef columnWidths() As Integer, ByRef data(,) As String, _
                                 ByVal borders As DevExUtils.BorderSide, ByVal font As Font, ByVal headerRows As Integer, _
                                 ByVal keepTogether As Boolean) As DevExRepUI.XRTable

            Return addTable(left, title, columnWidths, data, borders, font, _
                            Color.Black, Color.White, Color.LightCyan, headerRows, Color.LightCyan, _
                            keepTogether)

        End Function


        ''' <summary>
        ''' Builds a table, optionally titled and kept together, inside its own nested report placed
        ''' at the cursor; returns the XRTable, or Nothing when the table could not be built, in
        ''' which case nothing is placed.
        ''' </summary>
        Public Function addTable(ByVal left As Integer, ByRef title As String, _
                                 ByRef columnWidths() As Integer, ByRef data(,) As String, _
                                 ByVal borders As DevExUtils.BorderSide, ByVal font As Font, _
                                 ByRef foreColor As Color, ByRef backColor1 As Color, ByRef backColor2 As Color, _
                                 ByVal headerRows As Integer, ByRef headerColor As Color, _
                                 ByVal keepTogether As Boolean) As DevExRepUI.XRTable

            Dim totalWidth As Integer = 0
            For i As Integer = 0 To columnWidths.GetUpperBound(0)
                totalWidth += columnWidths(i)
            Next


            ' Columns wider than the page are scaled down proportionally in the caller's own
            ' array, since it is passed ByRef. Widths 400 and 400 on a 600-wide page give factor
            ' 0.75 and widths 300 and 300.
            If totalWidth > pageWidth() Then

                Dim factor As Single = CSng(pageWidth()) / totalWidth
                For i As Integer = 0 To columnWidths.GetUpperBound(0)
                    columnWidths(i) = Math.Floor(columnWidths(i) * factor)
                Next


            End If

            Dim tableReport As New DevExRepUI.XtraReport
            Dim band As New DevExRepUI.ReportHeaderBand
            band.Height = 0


            ' The row count comes from the second dimension of data and the row height is 1.2
            ' times the font height, matching the minimum createTable enforces.
            Dim table As DevExRepUI.XRTable = Reports.Utils.createTable(data.GetUpperBound(1) - data.GetLowerBound(1) + 1, _
                                                 CType(IIf(font Is Nothing, defaultFont, font), Font).Height * 1.2, columnWidths, data, _
                                                           borders, CType(IIf(font Is Nothing, defaultFont, font), Font), _
                                                           foreColor, backColor1, backColor2, headerRows, headerColor)
            If table Is Nothing Then
                Return Nothing
            End If
            table.CanGrow = False
            table.CanShrink = True
            table.Left = 0
            table.Top = 0


            ' The title is inserted above all data rows as a 16-high row made of a 16-wide blank
            ' indent cell and the title cell, both underlined, and the table height grows by that
            ' row.
            If Not title Is Nothing Then
                Dim firstCell As New DevExRepUI.XRTableCell
                firstCell.Width = 16
                firstCell.Borders = DevEx.XtraPrinting.BorderSide.Bottom

                Dim cell As New DevExRepUI.XRTableCell
                cell.Text = title
                cell.Font = SubReport.TABLE_TITLE_FONT
                cell.Left = 16
                cell.Width = table.Width - 16
                cell.Borders = DevEx.XtraPrinting.BorderSide.Bottom

                Dim row As New DevExRepUI.XRTableRow
                row.Width = table.Width
                row.Height = 16
                row.Cells.Add(firstCell)
                row.Cells.Add(cell)

                table.BeginInit()
                table.Rows.Insert(0, row)
                table.Height += row.Height
                table.EndInit()
            End If

            ' Wrapping the table in a fixed-size panel 5 pixels taller than the table groups it as
            ' one block in the nested report.
            If keepTogether Then

                Dim grouper As New DevExRepUI.XRPanel
                grouper.Height = table.Height + 5
                grouper.Width = table.Width
                grouper.CanGrow = False
                grouper.CanShrink = False
                grouper.Controls.Add(table)
                band.Controls.Add(grouper)
            Else
                band.Controls.Add(table)
            End If

            tableReport.Bands.Add(band)

            Dim sub1 As New DevExRepUI.XRSubreport
            sub1.Height = 0
            sub1.Top = position
            sub1.Left = left
            sub1.ReportSource = tableReport

            addControl(sub1)
            advance(1)

            Return table

        End Function


        ' Image adder.
        '
        Public Function addImage(ByVal left As Integer, ByRef bmp As Bitmap) As DevExRepUI.XRPictureBox
            ' Uses the bitmap's own size with AutoSize sizing; a Nothing bitmap adds nothing.
            If bmp Is Nothing Then
                Return Nothing
            Else
                Return addImage(left, bmp, bmp.Width, bmp.Height, DevEx.XtraPrinting.ImageSizeMode.AutoSize)
            End If

        End Function

        Public Function addImage(ByVal left As Integer, ByRef bmp As Bitmap, ByVal width As Integer, _
                                 ByVal height As Integer, ByVal sizeMode As DevExUtils.ImageSizeMode) As DevExRepUI.XRPictureBox

            If bmp Is Nothing Then
                Return Nothing
            End If

            Dim pic As New DevExRepUI.XRPictureBox()
            pic.Image = bmp
            pic.Top = position
            pic.Left = left
            pic.Height = height
            pic.Width = width
            pic.Sizing = sizeMode


            ' An image wider than the page is shrunk to the page width keeping its aspect ratio:
            ' 1200 by 300 on a 600-wide page becomes 600 by 150 with zoom sizing.
            If pic.Width > pageWidth() Then
                pic.Width = pageWidth()
                pic.Height = CSng(pageWidth()) / width * height
                pic.Sizing = DevEx.XtraPrinting.ImageSizeMode.ZoomImage
            End If

            addControl(pic)
            advance(pic.Height)

            Return pic

        End Function


        ' Help routine to add a newly created control to either the Band or the KeepTogether grouper
        '
        Private Sub addControl(ByRef c As DevExRepUI.XRControl)
            ' Subreport holders always go straight into the band, so they are never part of a
            ' keep-together group. Other controls inside an open group have Top made relative to
            ' the panel, which was created at the group's start position.
            If keepTogether Is Nothing Or TypeOf c Is DevExRepUI.XRSubreport Then
                band.Controls.Add(c)
            Else
                c.Top -= keepTogether.Top
                keepTogether.Controls.Add(c)
            End If
        End Sub


        ''' <summary>
        ''' Printable width is page width minus both margins, less one more unit; e.g. 850 with
        ''' margins 100 and 100 gives 649.
        ''' </summary>
        Public Function pageWidth() As Integer
            Return report.PageWidth - report.Margins.Left - report.Margins.Right - 1
        End Function

        Public Function pageHeight() As Integer
            Return report.PageHeight - report.Margins.Top - report.Margins.Bottom - 1
        End Function


        ''' <summary>
        ''' Returns the lowest bottom edge of a control's contents: a subreport is measured through
        ''' the controls of its source's ReportHeaderBand, and a panel through its children, each
        ''' recursively; any other control returns its own Height.
        ''' </summary>
        Private Shared Function calcHeight(ByRef ctrl As DevExRepUI.XRControl) As Integer

            If ctrl Is Nothing Then
                Return 0
            ElseIf TypeOf ctrl Is DevExRepUI.XRSubreport Then
                Dim band As DevExRepUI.ReportHeaderBand = _
                    CType(CType(ctrl, DevExRepUI.XRSubreport).ReportSource.Bands.GetBandByType(GetType(DevExRepUI.ReportHeaderBand)), DevExRepUI.ReportHeaderBand)

                Dim h As Integer = 0

                For Each ctl As DevExRepUI.XRControl In band.Controls
                    h = Math.Max(h, ctl.Top + calcHeight(ctl))
                Next

                Return h
            ElseIf TypeOf ctrl Is DevExRepUI.XRPanel Then

                Dim h As Integer = 0

                For Each ctl As DevExRepUI.XRControl In ctrl.Controls
                    h = Math.Max(h, ctl.Top + calcHeight(ctl))
                Next

                Return h


            Else
                Return ctrl.Height
            End If

        End Function


        ''' <summary>
        ''' Central point where the auto-advance flag is honoured; every add method except addSpace
        ''' moves the cursor through here.
        ''' </summary>
        Private Sub advance(ByVal pixels As Integer)
            If autoAdvance Then
                position += pixels
            End If
        End Sub


        ' Herper function to assure the fit of all the nested reports to the width of the page
        '
        Private Sub adjustWidths(ByRef rep As DevExRepUI.XtraReport, ByVal pWidth As Integer)

            ' Any control whose right edge passes pWidth is narrowed to end there, and nested
            ' subreports are recursed into with the width left after the subreport's own Left
            ' offset.
            For Each band As DevExRepUI.Band In rep.Bands

                For Each ctrl As DevExRepUI.XRControl In band.Controls

                    If ctrl.Width + ctrl.Left > pWidth Then
                        ctrl.Width = pWidth - ctrl.Left
                    End If

                    If TypeOf (ctrl) Is DevExRepUI.XRSubreport Then

                        Dim sub1 As DevExRepUI.XRSubreport = ctrl
                        If Not sub1.ReportSource Is Nothing Then
                            adjustWidths(sub1.ReportSource, pWidth - sub1.Left)
                        End If

                    End If

                Next

            Next

        End Sub

    End Class ' class XtraReportBuilder


End Module
