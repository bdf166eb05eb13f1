' Draws a solid rectangular steel section at the origin, optionally with a grout disc, a ring of
' bars and an outer casing. inputDrawdata must run first to set the fields, Dlong and Dtotal. Draw
' then paints grout, bars, casing and the rectangle in that order with one scale, and ends with
' the centroid mark.
Imports System.Drawing.Drawing2D


Public Class GraphicsSteelSolidRec
    Inherits Graphics2D
    Public SteelIdI As Integer

    Public SectionHeight As Single
    Public SectionWidth As Single
    Public HasGrouting As Boolean
    Public GroutDiameter As Single
    Public GroutThickness As Single
    Public hasReinforcement As Boolean
    Public Nlong As Single
    Public Dlong As Single
    Public Nbundle As Single
    Public externalcasing As Boolean = False
    Public tfex As Single
    Public ExternalDiameter As Single

    Private Dtotal As Single

    Private penSoil As New System.Drawing.Pen(Brushes.Black, 1)
    Private penRebar As New Pen(Brushes.DimGray, 1)

    Public Sub inputDrawdata(ByVal H, ByVal B, ByVal hasgrouting, ByVal D, ByVal hc,
                             ByVal hasreinforcement, ByVal nlong, ByVal along, ByVal nbundle,
                             ByVal externalcasing, ByVal tfex, ByVal dex)
        SectionHeight = H
        SectionWidth = B
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            GroutDiameter = D
            GroutThickness = hc
        End If

        Me.hasReinforcement = hasreinforcement
        If hasreinforcement Then
            Me.Nlong = nlong
            ' Dlong is the diameter of a circle of area along: 50.27 gives √64 = 8.
            Dlong = Math.Sqrt(4 * along / Math.PI)
        End If
        Me.Nbundle = Me.Nbundle
        Me.externalcasing = externalcasing
        If externalcasing Then
            Me.tfex = tfex
            ExternalDiameter = dex
        End If

        ' Both sides count, so H 200 and B 100 with no grout or casing give 200. Grout and casing
        ' sizes stay from earlier calls when their flags are off.
        Dtotal = Math.Max(GroutDiameter, Math.Max(SectionHeight, Math.Max(ExternalDiameter, SectionWidth)))

    End Sub

    Public Overrides Sub Draw()
        Dim scale As Single = NumericConstants.GetDouble(2) * Math.Min(width, height) / Dtotal
        If SectionHeight <= 0 Or SectionWidth <= 0 Then
            Return
        End If
        If HasGrouting And GroutDiameter > 0 Then
            drawFillCircle(penSoil, System.Drawing.Brushes.LightGray, GroutDiameter, scale, 0, 0)

        End If
        If GroutThickness <> 0 And hasReinforcement Then
            ' This ring touches the bars' outer sides, whose centres lie on diameter GroutDiameter
            ' − GroutThickness.
            drawCircle(penRebar, GroutDiameter - GroutThickness + Dlong, scale, 0, 0)
            Dim x As Single
            Dim y As Single
            Dim ang As Single
            For i As Single = 1 To Nlong Step 1
                ' Bars are spaced 360°/Nlong apart starting on the y axis: Nlong 3 gives 0°, 120°
                ' and 240°, and Nlong 0 draws none.
                ang = 2 * Math.PI * (i - 1) / Nlong
                x = (GroutDiameter - GroutThickness) / 2 * Math.Sin(ang)
                y = (GroutDiameter - GroutThickness) / 2 * Math.Cos(ang)
                drawFillCircle(penSoil, System.Drawing.Brushes.Black, Dlong, scale, x, y)

            Next
        End If
        If externalcasing And ExternalDiameter > 0 Then
            drawfillPipe(penSoil, System.Drawing.Brushes.Gray, ExternalDiameter, tfex, scale, 0, 0)

        End If

        ' The same scale is passed for both axes, so width and height keep their ratio.
        drawFillRectangular(penSoil, System.Drawing.Brushes.Gray, SectionWidth, SectionHeight, scale, scale, 0, 0)

        drawCg(0, 0)
    End Sub


End Class
