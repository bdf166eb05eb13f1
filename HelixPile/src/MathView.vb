' Form that lets the user pick a font family and size and re-renders MathReport's formula images
' with them. On load it lists one entry per rendered image from index 1 on, all installed font
' families, and sizes 19 to 76 in steps of 3. Choosing a FormulaList entry shows that image in
' PreviewPanel. ApplyButton builds a Font from the selected family and size, then calls
' setMathFont, FlushMathImages and produceMathReport in that order before refreshing the preview.
Imports System.Drawing.Text

Public Class MathView
    Public _fontFamilies() As FontFamily
    Public _selectedFont As Font
    Private Sub MathView_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim itx As Integer
        FormulaList.Items.Clear()

        For itx = 1 To MathReport.RenderedImages.Count - 1 Step 1
            FormulaList.Items.Add("art_" & itx)

        Next


        Dim ipfc As New InstalledFontCollection
        ' FontList is filled in this same order, so its SelectedIndex indexes _fontFamilies
        ' directly.
        _fontFamilies = ipfc.Families
        For Each ffi As FontFamily In _fontFamilies
            FontList.Items.Add(ffi.Name)
        Next ffi

        For ic As Integer = 19 To 77 Step 3
            SizeList.Items.Add(ic.ToString)
        Next ic


        FontList.SetSelected(19, False)
        FontList.SetSelected(18, False)

    End Sub
    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FormulaList.SelectedIndexChanged
        PreviewPanel.BackgroundImage = MathReport.RenderedImages.Item(FormulaList.SelectedIndex)
    End Sub
    Private Sub ListBox2_DoubleClick(sender As System.Object, e As System.EventArgs) Handles FontList.DoubleClick

    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FontList.SelectedIndexChanged

    End Sub

    Private Sub ListBox3_DoubleClick(sender As System.Object, e As System.EventArgs) Handles SizeList.DoubleClick

    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SizeList.SelectedIndexChanged

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles ApplyButton.Click
        ' Needs a selection in both FontList and SizeList; the chosen size text is parsed as the
        ' font's point size.
        _selectedFont = New Font(_fontFamilies(FontList.SelectedIndex), Single.Parse(SizeList.SelectedItem.ToString))
        Cursor = Cursors.WaitCursor
        MathReport.setMathFont(_selectedFont)
        MathReport.FlushMathImages()
        MathReport.produceMathReport()
        PreviewPanel.BackgroundImage = MathReport.RenderedImages.Item(FormulaList.SelectedIndex)
        Cursor = Cursors.Default
    End Sub
End Class
