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

End Class
