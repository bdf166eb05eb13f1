''' <summary>
''' Draws graphics for the selected steel beam section.
''' </summary>
Public Class GraphicsSteel
    Inherits Graphics2D

    Dim D As Single
    Dim b As New SectionModule.PositionedSteelBeam
    Dim Pen As Pen
    Dim GreyPen As Pen
    Dim hasgrouting As Boolean

    Public Sub New()
        Pen = New Pen(Brushes.Black, CSng(1))
        GreyPen = New Pen(Brushes.DimGray, CSng(1))
    End Sub

    Public Sub inputDrawdata(ByVal diameter, ByRef steelsection, ByVal hasgrouting)
        D = diameter
        b.SteelSection = steelsection
        Me.hasgrouting = hasgrouting
    End Sub

    Public Overrides Sub Draw()
        Dim t As Single
        ' Types 0, 1 and 2 all size the view by the larger of bf and D; any other type uses D
        ' alone.
        If b.SteelSection.Type = 0 Or b.SteelSection.Type = 2 Then
            t = Math.Max(b.SteelSection.bf, b.SteelSection.D)
        Else
            If b.SteelSection.Type = 1 Then
                t = Math.Max(b.SteelSection.bf, b.SteelSection.D)
            Else
                t = b.SteelSection.D
            End If
        End If
        Dim u As Single
        ' The scale fits t into 60% of the shorter canvas side, e.g. width 500, height 400 and t
        ' 200 give u = 0.6 * 400 / 200 = 1.2.
        u = 0.6 * Math.Min(width, height) / t
        If D > 0 And hasgrouting Then
            ' The smaller scale is kept so both the grout circle and the beam fit; the circle is
            ' drawn first so the beam lies on top.
            u = Math.Min(u, 0.6 * Math.Min(width, height) / D)
            drawFillCircle(Pen, Brushes.LightGray, D, u, 0, 0)
        End If
        drawSteelBeam(b, Brushes.Gray, Pen, u, u)
        drawSteelBeamDimensions(b, D, Brushes.Gray, Pen, u, u)
        drawCg(0, 0)
    End Sub

End Class
