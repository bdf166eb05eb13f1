' Stand-in for the report classes of the commercial report suite (DevExpress.XtraReports.UI), which no
' package registry serves. It is NOT the real library: there is no renderer, designer or layout engine.
' What it does: it holds the tree the program's report code builds - a report's bands, their
' controls (labels, tables with rows and cells, panels, pictures, page breaks, page numbers) and
' sub-reports - with every value the code sets on them.
' CreateDocument walks that tree into pages: bands in the order report header, group header, detail;
' in each band the controls by Top; sub-reports and panels inline. A page break starts a new page
' (not on a still empty one; a report with nothing to print has no pages). Labels and cells give
' text lines, a table row its cells joined by " | ", a picture box its image. The page header's
' controls head every page, a page-info control as "n / total". Pages are not cut by height.
' Exports: ExportToRtf writes a real, simple RTF file of those pages (text, PNG pictures, page breaks
' in page-by-page mode). ExportToPdf writes no PDF: it writes the pages as plain UTF-8 text to the
' file name given. ShowPreviewDialog opens the plain text window of XtraPrinting.vb.

Namespace DevExpress.XtraReports.UI

    Public Class XRControlCollection
        Inherits Collection(Of XRControl)
    End Class

    Public Class XRControl
        Private Shared ReadOnly DefaultFont As Font = SystemFonts.DefaultFont
        Private _font As Font

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Text As String = ""
        Public Property ForeColor As Color = Color.Black
        Public Property BackColor As Color = Color.Transparent
        Public Property Borders As DevExpress.XtraPrinting.BorderSide
        Public Property BorderWidth As Single = 1
        Public Property CanGrow As Boolean = True
        Public Property CanShrink As Boolean
        Public Property KeepTogether As Boolean
        Public ReadOnly Property Controls As New XRControlCollection

        Public Property Font As Font
            Get
                Return If(_font, DefaultFont)
            End Get
            Set(value As Font)
                _font = value
            End Set
        End Property

        Public Property Size As Size
            Get
                Return New Size(Width, Height)
            End Get
            Set(value As Size)
                Width = value.Width
                Height = value.Height
            End Set
        End Property
    End Class

    Public Class XRLabel
        Inherits XRControl
        Public Property Multiline As Boolean
        Public Property TextAlignment As DevExpress.XtraPrinting.TextAlignment
    End Class

    Public Class XRPanel
        Inherits XRControl
    End Class

    Public Class XRPageBreak
        Inherits XRControl
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property Image As Image
        Public Property Sizing As DevExpress.XtraPrinting.ImageSizeMode
    End Class

    Public Class XRPageInfo
        Inherits XRControl
        Public Property PageInfo As DevExpress.XtraPrinting.PageInfo
    End Class

    Public Class XRSubreport
        Inherits XRControl
        Public Property ReportSource As XtraReport
    End Class

    Public Class XRTableCell
        Inherits XRLabel
    End Class

    Public Class XRTableRow
        Inherits XRControl
        Public ReadOnly Property Cells As New Collection(Of XRTableCell)
    End Class

    Public Class XRTable
        Inherits XRControl
        Public ReadOnly Property Rows As New Collection(Of XRTableRow)

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub
    End Class

    Public Class Band
        Inherits XRControl
    End Class

    Public Class ReportHeaderBand
        Inherits Band
    End Class

    Public Class PageHeaderBand
        Inherits Band
    End Class

    Public Class GroupHeaderBand
        Inherits Band
    End Class

    Public Class DetailBand
        Inherits Band
    End Class

    ''' <summary>A report's bands; a band already in the list is not added twice.</summary>
    Public Class BandCollection
        Inherits Collection(Of Band)

        Protected Overrides Sub InsertItem(index As Integer, item As Band)
            If Not Contains(item) Then MyBase.InsertItem(index, item)
        End Sub

        Public Function GetBandByType(bandType As Type) As Band
            Return Me.FirstOrDefault(Function(b) bandType.IsInstanceOfType(b))
        End Function
    End Class

    Public Class XtraReport
        Public ReadOnly Property Bands As New BandCollection
        Public ReadOnly Property Pages As New DevExpress.XtraPrinting.PageList
        Public ReadOnly Property ExportOptions As New DevExpress.XtraPrinting.ExportOptions
        Public ReadOnly Property PrintingSystem As New DevExpress.XtraPrinting.PrintingSystem
        ' Letter paper in hundredths of an inch, one-inch margins.
        Public Property PageWidth As Integer = 850
        Public Property PageHeight As Integer = 1100
        Public Property Margins As New System.Drawing.Printing.Margins(100, 100, 100, 100)
        Private _documentCreated As Boolean

        ''' <summary>Builds Pages afresh from the bands (see the file header).</summary>
        Public Sub CreateDocument()
            Pages.Clear()
            Pages.Add(New DevExpress.XtraPrinting.Page)
            CollectBands(Me)
            ' A report with nothing printable has no pages.
            If Pages(Pages.Count - 1).Items.Count = 0 Then Pages.RemoveAt(Pages.Count - 1)
            Dim header = Bands.OfType(Of PageHeaderBand)().FirstOrDefault()
            If header IsNot Nothing Then
                For i = 0 To Pages.Count - 1
                    Dim head As New List(Of Object)
                    For Each c In header.Controls.OrderBy(Function(x) x.Top)
                        If TypeOf c Is XRPageInfo Then
                            If DirectCast(c, XRPageInfo).PageInfo = DevExpress.XtraPrinting.PageInfo.NumberOfTotal Then head.Add((i + 1) & " / " & Pages.Count)
                        ElseIf Not String.IsNullOrEmpty(c.Text) Then
                            head.Add(c.Text)
                        End If
                    Next
                    Pages(i).Items.InsertRange(0, head)
                Next
            End If
            _documentCreated = True
        End Sub

        ' Bands print in this order; a page header only heads pages, and not those of a sub-report.
        Private Shared ReadOnly PrintOrder As Type() = {GetType(ReportHeaderBand), GetType(GroupHeaderBand), GetType(DetailBand)}

        Private Sub CollectBands(report As XtraReport)
            For Each bandType In PrintOrder
                For Each b In report.Bands.Where(Function(x) x.GetType() Is bandType)
                    Collect(b.Controls)
                Next
            Next
        End Sub

        Private Sub Collect(controls As XRControlCollection)
            Dim page = Pages(Pages.Count - 1)
            For Each c In controls.OrderBy(Function(x) x.Top)
                If TypeOf c Is XRPageBreak Then
                    If page.Items.Count > 0 Then
                        page = New DevExpress.XtraPrinting.Page
                        Pages.Add(page)
                    End If
                ElseIf TypeOf c Is XRSubreport Then
                    Dim source = DirectCast(c, XRSubreport).ReportSource
                    If source IsNot Nothing Then CollectBands(source)
                    page = Pages(Pages.Count - 1)
                ElseIf TypeOf c Is XRTable Then
                    For Each row In DirectCast(c, XRTable).Rows
                        page.Items.Add(String.Join(" | ", row.Cells.Select(Function(cell) cell.Text)))
                    Next
                ElseIf TypeOf c Is XRPictureBox Then
                    If DirectCast(c, XRPictureBox).Image IsNot Nothing Then page.Items.Add(DirectCast(c, XRPictureBox).Image)
                ElseIf TypeOf c Is XRPageInfo Then
                ElseIf TypeOf c Is XRPanel Then
                    Collect(c.Controls)
                    page = Pages(Pages.Count - 1)
                ElseIf c.Text IsNot Nothing Then
                    page.Items.AddRange(c.Text.Replace(vbCrLf, vbLf).Split(ChrW(10), ChrW(13)))
                End If
            Next
        End Sub

        Private Sub EnsureDocument()
            If Not _documentCreated Then CreateDocument()
        End Sub

        Public Sub ShowPreviewDialog()
            Call New ReportPrintTool(Me).ShowPreviewDialog()
        End Sub

        ''' <summary>Writes the pages as plain UTF-8 text, not PDF (there is no renderer).</summary>
        Public Sub ExportToPdf(path As String)
            EnsureDocument()
            File.WriteAllText(path, Pages.GetText(), Encoding.UTF8)
        End Sub

        ''' <summary>Writes the pages as a simple RTF document: text paragraphs and PNG pictures.</summary>
        Public Sub ExportToRtf(path As String)
            EnsureDocument()
            Dim sb As New StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0 Times New Roman;}}\f0\fs20" & vbCrLf)
            For i = 0 To Pages.Count - 1
                If i > 0 AndAlso ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFilePageByPage Then sb.Append("\page" & vbCrLf)
                For Each item In Pages(i).Items
                    If TypeOf item Is Image Then
                        AppendPicture(sb, DirectCast(item, Image))
                    Else
                        For Each ch As Char In CStr(item)
                            Select Case ch
                                Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                                Case ChrW(9) : sb.Append("\tab ")
                                Case Else
                                    If AscW(ch) < 128 Then sb.Append(ch) Else sb.Append("\u" & CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0)) & "?")
                            End Select
                        Next
                    End If
                    sb.Append("\par" & vbCrLf)
                Next
            Next
            sb.Append("}")
            File.WriteAllText(path, sb.ToString(), Encoding.ASCII)
        End Sub

        Private Shared Sub AppendPicture(sb As StringBuilder, img As Image)
            Using ms As New MemoryStream
                img.Save(ms, Imaging.ImageFormat.Png)
                ' Sizes in twips at 96 pixels per inch.
                sb.Append("{\pict\pngblip\picw" & img.Width & "\pich" & img.Height &
                          "\picwgoal" & img.Width * 15 & "\pichgoal" & img.Height * 15 & vbCrLf)
                sb.Append(BitConverter.ToString(ms.ToArray()).Replace("-", ""))
                sb.Append("}")
            End Using
        End Sub

        Friend Sub ShowPages(form As DevExpress.XtraPrinting.Preview.PrintPreviewFormExBase)
            EnsureDocument()
            form.ShowPages(Pages)
        End Sub
    End Class

    Public Class ReportPrintTool
        Private ReadOnly _report As XtraReport
        Private _form As DevExpress.XtraPrinting.Preview.PrintPreviewFormExBase

        Public Sub New(report As XtraReport)
            _report = report
        End Sub

        Public ReadOnly Property PreviewForm As DevExpress.XtraPrinting.Preview.PrintPreviewFormExBase
            Get
                If _form Is Nothing Then _form = New DevExpress.XtraPrinting.Preview.PrintPreviewFormExBase
                Return _form
            End Get
        End Property

        Public Sub ShowPreviewDialog()
            _report.ShowPages(PreviewForm)
        End Sub
    End Class

End Namespace
