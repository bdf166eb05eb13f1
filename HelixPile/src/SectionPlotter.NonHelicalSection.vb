Partial Friend Class SectionPlotter

    ''' <summary>
    ''' Draws the cross section of a non-helical pile at the depth ratio * DH (DH is the pile
    ''' length addLandIndex sums from the sections). A tapered section is drawn at the fraction of
    ''' its length where the depth falls, from its leading section (PreviousSection).
    ''' </summary>
    Public Sub DrawSectionPlotNH(ByRef pictureBox1 As PictureBox, ByRef g As Graphics, ByVal ratio As Single, ByRef obj As MOD_Helical.Helical_Pile)
        Dim l As Single = ratio * DH
        Dim i = Lindex(l)
        If i Is Nothing Then
            DrawEmpty(pictureBox1, g)
            Exit Sub
        End If
        Dim sec As Lsection = Li(i)
        Dim percentage As Single = 1
        If sec.Increment > 0 Then percentage = (l - sec.LowerBound) / sec.Increment
        CountryLookup.NonHelicalSections(SectionIndex(l)).DrawSection(pictureBox1, g, percentage, sec.PreviousSection, sec.IsTampered)
    End Sub

    ''' <summary>
    ''' Draws the side view of a non-helical pile: each section of the list draws its own side
    ''' (DrawSide) into one shared buffer, over the pile length DH that addLandIndex sums, with the
    ''' depth marker at ratio. With showallScale the width is stretched to the box, as DrawSidePlot does.
    ''' </summary>
    Public Sub DrawSidePlotNH(ByRef obj As MOD_Helical.Helical_Pile, ByRef pictureBox1 As PictureBox, ByRef g As Graphics, ByVal sections As List(Of Lsection), ByVal ratio As Single, ByVal showallScale As Boolean)
        If sections Is Nothing OrElse sections.Count = 0 OrElse DH <= 0 Then
            DrawEmpty(pictureBox1, g)
            Exit Sub
        End If
        Dim Du As Double = CountryLookup.GeneralInfo().x
        Dim Dmax As Single = 0
        For Each sec As Lsection In sections
            Dmax = Math.Max(Dmax, CSng(CountryLookup.NonHelicalSections(sec.NonHelicalIndex).getD(1, sec.PreviousSection, sec.IsTampered)))
        Next
        Dim scale As Single = BinaryResources.GetDouble(155) * pictureBox1.Height / DH
        Dim scaleD As Single = scale
        If showallScale AndAlso Dmax > 0 Then scaleD = BinaryResources.GetDouble(1) * pictureBox1.Width / (Dmax * Du)

        Dim buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(g, pictureBox1.DisplayRectangle)
        buffer.Graphics.Clear(pictureBox1.BackColor)
        For Each sec As Lsection In sections
            CountryLookup.NonHelicalSections(sec.NonHelicalIndex).DrawSide(pictureBox1, g, buffer, DH, sec.Increment, sec.LowerBound, scaleD, scale, ratio, sec.IsTampered, sec.PreviousSection)
        Next
        buffer.Render(g)
        buffer.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the side view of a stone column: each section of the list is filled over its length,
    ''' with the column diameter at its two ends (getDside; a tapered section starts from its
    ''' leading section's diameter), and a dashed line marks the depth at ratio.
    ''' </summary>
    Public Sub DrawSidePlotStoneC(ByRef obj As MOD_Helical.Helical_Pile, ByRef pictureBox1 As PictureBox, ByRef g As Graphics, ByVal sections As List(Of Lsection), ByVal ratio As Single, ByVal showallScale As Boolean)
        If sections Is Nothing OrElse sections.Count = 0 OrElse DH <= 0 Then
            DrawEmpty(pictureBox1, g)
            Exit Sub
        End If
        Dim columns As List(Of StoneColumnCalculator.StoneColumn) = CountryLookup.Project3D.StoneColumnSections
        Dim Dmax As Single = 0
        For Each sec As Lsection In sections
            Dmax = Math.Max(Dmax, CSng(columns(sec.NonHelicalIndex).Diameter))
        Next
        Dim scale As Single = BinaryResources.GetDouble(155) * pictureBox1.Height / DH
        Dim scaleD As Single = scale
        If showallScale AndAlso Dmax > 0 Then scaleD = BinaryResources.GetDouble(1) * pictureBox1.Width / Dmax

        Dim x0 As Single = pictureBox1.Width / 2.0F
        Dim y0 As Single = (pictureBox1.Height - scale * DH) / 2.0F
        g.Clear(pictureBox1.BackColor)
        Using edge As New Pen(Color.Black, 1)
            For Each sec As Lsection In sections
                Dim col As StoneColumnCalculator.StoneColumn = columns(sec.NonHelicalIndex)
                Dim dTop As Single = CSng(col.getDside(0, sec.PreviousSection, sec.IsTampered)) * scaleD / 2.0F
                Dim dBottom As Single = CSng(col.getDside(1, sec.PreviousSection, sec.IsTampered)) * scaleD / 2.0F
                Dim yTop As Single = y0 + scale * sec.LowerBound
                Dim yBottom As Single = y0 + scale * sec.UpperBound
                Dim outline() As PointF = {New PointF(x0 - dTop, yTop), New PointF(x0 + dTop, yTop), New PointF(x0 + dBottom, yBottom), New PointF(x0 - dBottom, yBottom)}
                g.FillPolygon(Brushes.LightGray, outline)
                g.DrawPolygon(edge, outline)
            Next
            edge.DashPattern = New Single() {3, 3}
            Dim yMark As Single = y0 + scale * ratio * DH
            g.DrawLine(edge, 0, yMark, pictureBox1.Width, yMark)
        End Using
    End Sub

End Class
