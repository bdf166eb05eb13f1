''' <summary>
''' Draws a scaled cross-section of a steel box section, optionally inside a grout circle with a
''' ring of longitudinal bars and an outer casing pipe. inputDrawdata must run first, because it
''' stores the dimensions and sets maxSize, which Draw divides by to get its scale. Draw paints back
''' to front: grout, bar ring, casing, then the steel flanges and webs and their edge lines, so
''' later shapes cover earlier ones.
''' </summary>
Public Class GraphicsSteelTubular
    Inherits Graphics2D


    Public SteelIdI As Integer
    Public SectionHeight As Single, WebThickness As Single, FlangeThickness As Single, SectionWidth As Single
    Public HasGrouting As Boolean
    Public GroutDiameter As Single, CoverThickness As Single
    Public hasReinforcement As Boolean
    Public Nlong As Single, Dlong As Single, Nbundle As Single
    Public externalcasing As Boolean = True
    Public tfex As Single, ExternalCasingDiameter As Single
    ''' <summary>
    ''' Grout, bar and casing values are stored only when their flag is set, otherwise the fields
    ''' keep whatever they held before.
    ''' </summary>
    Public Sub inputDrawdata(H, th, B, tb, hasgrouting, D, hc, hasreinforcement, nlong, along, nbundle, externalcasing, tfex, dex)
        Me.SectionHeight = H
        Me.WebThickness = th
        Me.SectionWidth = B
        Me.FlangeThickness = tb
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            Me.GroutDiameter = D
            Me.CoverThickness = hc
        End If
        Me.hasReinforcement = hasreinforcement
        If hasreinforcement Then
            Me.Nlong = nlong
            ' Turns the bar area into a diameter with pi taken as 3.14, e.g. an area of 314 gives
            ' sqrt(1256/3.14) = 20.
            Me.Dlong = Math.Sqrt(4 * along / 3.14)
        End If
        Me.Nbundle = nbundle
        Me.externalcasing = externalcasing
        If externalcasing Then
            Me.tfex = tfex
            Me.ExternalCasingDiameter = dex
        End If
        ' maxSize is the largest of the grout diameter, section height, casing diameter and
        ' section width, so the whole section fits the scale.
        Me.maxSize = Math.Max(Me.GroutDiameter, Math.Max(Me.SectionHeight, Math.Max(Me.ExternalCasingDiameter, Me.SectionWidth)))
    End Sub
    Dim blackPen As Pen = New System.Drawing.Pen(Brushes.Black, 1)
    Dim dimGrayPen As Pen = New Drawing.Pen(Brushes.DimGray, 1)
    Dim maxSize As Single
    Public Sub New()
    End Sub
    Public Overrides Sub Draw()
        ' For a 200 by 150 panel with maxSize 300, the scale is 2*150/300 = 1.
        Dim scale As Single = 2 * Math.Min(width, height) / maxSize
        ' Nothing is drawn unless every steel dimension exceeds 20.
        If SectionHeight > 20 And WebThickness > 20 And FlangeThickness > 20 And SectionWidth > 20 Then
            If Me.HasGrouting = True And GroutDiameter > 20 Then
                Me.drawFillCircle(blackPen, Brushes.LightGray, GroutDiameter, scale, 1, 1)
            End If
            If Me.CoverThickness > 20 And Me.hasReinforcement = True Then
                ' Bar centres sit on radius (D - hc)/2, so adding Dlong gives the circle through
                ' their outer edges, e.g. D 600, hc 100, Dlong 20 gives diameter 520, radius 260.
                Me.drawCircle(dimGrayPen, GroutDiameter - CoverThickness + Dlong, scale, 1, 1)
                For i As Single = 1 To Nlong Step 1
                    ' With i starting at 1, the first bar sits at angle 0, where sin is 0, so it
                    ' lies on the vertical axis, e.g. 8 bars are spaced about 0.785 rad apart.
                    Dim angle As Single = 3.14 * 2 * (i - 1) / Nlong
                    Dim px As Single = (GroutDiameter - CoverThickness) / 2 * Math.Sin(angle)
                    Dim py As Single = (GroutDiameter - CoverThickness) / 2 * Math.Cos(angle)
                    Me.drawFillCircle(blackPen, Brushes.Black, Dlong, scale, px, py)
                Next
            End If
            If externalcasing = True And ExternalCasingDiameter > 20 Then
                Me.drawfillPipe(blackPen, Brushes.Gray, ExternalCasingDiameter, tfex, scale, 1, 1)
            End If
            ' The flanges are centred at plus and minus (H/2 - tf/2), so their outer faces lie on
            ' the section height.
            Me.drawFillRectangular(blackPen, Brushes.Gray, SectionWidth, FlangeThickness, scale, scale, 1, -(SectionHeight / 2 - FlangeThickness / 2))
            Me.drawFillRectangular(blackPen, Brushes.Gray, SectionWidth, FlangeThickness, scale, scale, 1, SectionHeight / 2 - FlangeThickness / 2)
            ' The webs fill only the height H - 2*tf between the flanges and are centred at plus
            ' and minus (B/2 - tw/2).
            Me.drawFillRectangularNB(blackPen, Brushes.Gray, WebThickness, SectionHeight - 2 * FlangeThickness, scale, scale, -(SectionWidth / 2 - WebThickness / 2), 1)
            Me.drawFillRectangularNB(blackPen, Brushes.Gray, WebThickness, SectionHeight - 2 * FlangeThickness, scale, scale, SectionWidth / 2 - WebThickness / 2, 1)
            ' These four vertical lines trace the outer and inner face of each web between the
            ' flanges, e.g. H 300 and tf 20 give a span from -130 to 130.
            Me.drawline(blackPen, -(SectionWidth / 2), -(SectionWidth / 2), -(SectionHeight / 2 - FlangeThickness), SectionHeight / 2 - FlangeThickness, scale, scale)
            Me.drawline(blackPen, -(SectionWidth / 2 - WebThickness), -(SectionWidth / 2 - WebThickness), -(SectionHeight / 2 - FlangeThickness), SectionHeight / 2 - FlangeThickness, scale, scale)
            Me.drawline(blackPen, SectionWidth / 2, SectionWidth / 2, -(SectionHeight / 2 - FlangeThickness), SectionHeight / 2 - FlangeThickness, scale, scale)
            Me.drawline(blackPen, SectionWidth / 2 - WebThickness, SectionWidth / 2 - WebThickness, -(SectionHeight / 2 - FlangeThickness), SectionHeight / 2 - FlangeThickness, scale, scale)
            Me.drawCg(1, 1)
        End If
    End Sub
End Class
