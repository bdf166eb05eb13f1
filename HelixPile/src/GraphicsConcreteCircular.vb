''' <summary>
''' Renders the cross-section of a circular concrete pile: a filled disc, any positioned steel
''' beams, ordinary reinforcement and prestressing bars, then dimension lines for the diameter and
''' the cover. inputDrawdata copies the geometry and option flags into fields, and Draw reads only
''' those fields, so inputDrawdata must be called first. The beam and layer lists are stored only
''' when their flag is set, and Draw reads them only under the same flags. All geometry is in
''' section units centred on the disc and is scaled to the screen by one factor, scf, taken from the
''' drawing area and D. PRS.PrestressType picks the bar groups: 1 draws reinforcement, 0 draws
''' prestress bars and 3 draws both.
''' </summary>
Public Class GraphicsConcreteCircular : Inherits Graphics2D


    Dim D As Single
    Dim hc As Single
    Dim Nbundle As Integer
    Dim Nlong As Integer
    Dim Dlong As Single
    Dim Nlayers As Single
    Dim penconcrete As New Pen(Brushes.Black, 1)

    Dim pengrouting As New Pen(Brushes.DimGray, 1)

    ''' <summary>
    ''' Filled by inputDrawdata only when hasSteelBeams is true, so Draw must not read it unless
    ''' hassteelbeams is set.
    ''' </summary>
    Dim PositionedSteelBeams As List(Of SectionModule.PositionedSteelBeam)
    Dim ReinforcementLayers As List(Of SectionModule.ReinforcementLayer)

    ''' <summary>
    ''' Draw reads this for every section. It uses PrestressType always, and the bar layout, bar
    ''' index and layers for types 0 and 3.
    ''' </summary>
    Dim PRS As SectionModule.PrestressParameters
    Dim hassteelbeams As Boolean
    Dim hasuserreinforcement As Boolean

    ''' <summary>
    ''' The parameters have no As clause, so each one arrives as Object and is converted when it is
    ''' assigned to its typed field.
    ''' </summary>
    Public Sub inputDrawdata(ByVal diameter, ByVal hc, ByVal numberofbundles, ByVal nlong, ByVal dlong, ByVal Nlayers, ByRef PositionedSteelBeams,
                             ByRef hasSteelBeams, ByRef hasUserReinforcement, ByRef ReinforcementLayers, ByRef PRS)

        D = diameter
        Me.hc = hc
        Nbundle = numberofbundles
        Me.Nlong = nlong
        Me.Dlong = dlong
        Me.Nlayers = Nlayers

        Me.PRS = PRS
        Me.hassteelbeams = hasSteelBeams
        Me.hasuserreinforcement = hasUserReinforcement

        If hasSteelBeams Then
            Me.PositionedSteelBeams = PositionedSteelBeams
        End If
        If hasUserReinforcement Then
            Me.ReinforcementLayers = ReinforcementLayers
        End If

    End Sub
    Public Overrides Sub Draw()

        Dim scf As Single
        ' The scale maps diameter D onto twice the smaller side of the drawing area. For width
        ' 300, height 200 and D 400, scf is 2 * 200 / 400 = 1.
        scf = 2 * Math.Min(width, height) / D

        ' The concrete disc is skipped when D is 20 or less, but bars and dimensions are still
        ' drawn.
        If D > 20 Then drawFillCircle(penconcrete, Brushes.LightGray, D, scf, 1, 1)
        If hassteelbeams = True Then

            For j = 1 To Me.PositionedSteelBeams.Count
                drawSteelBeam(PositionedSteelBeams(j - 1), Brushes.Gray, penconcrete, scf, scf)
            Next

        End If
        ' Types 1 and 3 carry ordinary reinforcement. User-defined layers take the place of the
        ' uniform ring.
        If PRS.PrestressType = 3 Or PRS.PrestressType = 1 Then
            If hasuserreinforcement = True Then

                Dim nlayers As Integer
                nlayers = Me.ReinforcementLayers.Count
                For j = 1 To nlayers
                    For jj = 1 To ReinforcementLayers(j - 1).nBars
                        Dim X As Single
                        Dim y As Single
                        ' Bar jj sits at fraction (jj - 1) / nBars along the segment from (X1, Y1)
                        ' to (X2, Y2). With nBars 4 the bars fall at 0, 1/4, 1/2 and 3/4 of the
                        ' way.
                        X = ReinforcementLayers(j - 1).X1 + (CDbl(jj) - 1) / ReinforcementLayers(j - 1).nBars * (ReinforcementLayers(j - 1).X2 - ReinforcementLayers(j - 1).X1)
                        y = ReinforcementLayers(j - 1).Y1 + (CDbl(jj) - 1) / ReinforcementLayers(j - 1).nBars * (ReinforcementLayers(j - 1).Y2 - ReinforcementLayers(j - 1).Y1)
                        drawFillCircle(penconcrete, Brushes.Black, ReinforcementLayers(j - 1).Bar.Diameter, scf, X, y)
                    Next
                Next

            Else
                If D > 20 Then

                    ' The outline ring is left out when hc equals exactly 20. Its diameter, D - 2
                    ' * hc + Dlong, is the bar-centre circle plus one bar diameter, so it touches
                    ' the outer edge of each bar.
                    If hc <> 20 Then
                        drawCircle(pengrouting, D - 2 * hc + Dlong, scf, 1, 1)
                    End If
                    For j = 0 To Nlong
                        Dim ang As Single
                        ' The angle is measured from the +y axis, since x uses Sin and y uses Cos.
                        ' With D 600, hc 50 and Nlong 8 the bar radius is 250, and j = 1 gives
                        ' angle 0 and a bar at (0, 250).
                        ang = 2 * Math.PI * (j - 1) / Nlong
                        Dim x As Single
                        x = (D - 2 * hc) / 2 * Math.Sin(ang)
                        Dim y As Single
                        y = (D - 2 * hc) / 2 * Math.Cos(ang)
                        drawFillCircle(penconcrete, Brushes.Black, Dlong, scf, x, y)
                    Next
                End If

            End If
        End If

        If PRS.PrestressType = 3 Or PRS.PrestressType = 0 Then
            ' The diameter of each prestressing bar is looked up from the rebar table by
            ' PrestressBarIndex and used for every layout below.
            Dim D0 = CountryLookup.Project3D.RebarUnitEntries(PRS.PrestressBarIndex).Section.Diameter
            ' Layout 0 places bars on a ring, 1 on the edges of a square, 2 on the edges of a
            ' rectangle and 3 along user layers.
            Select Case PRS.PrestressBarLayout

                Case 0
                    drawCircle(pengrouting, PRS.BarDiameter, scf, 1, 1)
                    For j = 0 To PRS.PrestressSet_NbarsX
                        Dim ang As Single
                        ' The bars are spaced like the reinforcement ring, with the radius
                        ' (BarDiameter - D0 / 11) / 11 taken from the prestress data.
                        ang = 2 * Math.PI * (j - 1) / PRS.PrestressSet_NbarsX
                        Dim x As Single
                        x = (PRS.BarDiameter - D0 / 11) / 11 * Math.Sin(ang)
                        Dim y As Single
                        y = (PRS.BarDiameter - D0 / 11) / 11 * Math.Cos(ang)
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x, y)
                    Next
                Case 1
                    drawRectangular(penconcrete, Brushes.LightGray, PRS.BarDiameter, PRS.BarDiameter, scf, scf, 1, 1)
                    ' With a = BarDiameter - D0 / 11, each i sets x to -a / 11 + a * i / (NbarsX -
                    ' 1) and draws one bar at y = -a / 11 and one at y = +a / 11.
                    For i = 1 To PRS.PrestressSet_NbarsX - 1
                        Dim x1 As Single
                        Dim y1 As Single
                        x1 = -(PRS.BarDiameter - D0 / 11) / 11 + (PRS.BarDiameter - D0 / 11) * i / (PRS.PrestressSet_NbarsX - 1)
                        y1 = -(PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x1, y1)
                        y1 = (PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x1, y1)
                    Next
                    ' The side columns reuse the same step along y, with one bar at x = -a / 11
                    ' and one at x = +a / 11 for each step.
                    For j = 1 To PRS.PrestressSet_NbarsX - 1
                        Dim x2 As Single
                        Dim y2 As Single
                        y2 = -(PRS.BarDiameter - D0 / 11) / 11 + (PRS.BarDiameter - D0 / 11) * j / (PRS.PrestressSet_NbarsX - 1)
                        x2 = -(PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x2, y2)
                        x2 = (PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x2, y2)
                    Next
                Case 2
                    ' The rectangle is BarDiameter wide and BarSpacing tall, so the rows use
                    ' BarDiameter for x and BarSpacing for the y offsets.
                    drawRectangular(penconcrete, Brushes.LightGray, PRS.BarDiameter, PRS.BarSpacing, scf, scf, 1, 1)
                    For i = 1 To PRS.PrestressSet_NbarsX - 1
                        Dim x1 As Single
                        Dim y1 As Single
                        x1 = -(PRS.BarDiameter - D0 / 11) / 11 + (PRS.BarDiameter - D0 / 11) * i / (PRS.PrestressSet_NbarsX - 1)
                        y1 = -(PRS.BarSpacing - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x1, y1)
                        y1 = (PRS.BarSpacing - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x1, y1)
                    Next
                    ' j runs from 0 to NbarsY and divides by NbarsY + 1. So j = 0 starts at the
                    ' lower offset, and the last bar stops at NbarsY / (NbarsY + 1) of the span.
                    For j = 0 To PRS.PrestressSet_NbarsY
                        Dim x2 As Single
                        Dim y2 As Single
                        y2 = -(PRS.BarSpacing - D0 / 11) / 11 + (PRS.BarSpacing - D0 / 11) * j / (PRS.PrestressSet_NbarsY + 1)
                        x2 = -(PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x2, y2)
                        x2 = (PRS.BarDiameter - D0 / 11) / 11
                        drawFillCircle(penconcrete, Brushes.Magenta, D0, scf, x2, y2)
                    Next
                Case 3
                    ' User layers use the same fractional placement as the reinforcement layers,
                    ' and each bar is sized by its own Bar.Diameter.
                    For i = 1 To PRS.Layers.Count
                        For j = 1 To PRS.Layers(i - 1).nBars
                            Dim X As Single
                            Dim y As Single
                            X = PRS.Layers(i - 1).X1 + (CDbl(j) - 1) / PRS.Layers(i - 1).nBars * (PRS.Layers(i - 1).X2 - PRS.Layers(i - 1).X1)
                            y = PRS.Layers(i - 1).Y1 + (CDbl(j) - 1) / PRS.Layers(i - 1).nBars * (PRS.Layers(i - 1).Y2 - PRS.Layers(i - 1).Y1)
                            drawFillCircle(penconcrete, Brushes.Magenta, PRS.Layers(i - 1).Bar.Diameter, scf, X, y)
                        Next
                    Next

            End Select

        End If

        Dim DD As Single
        ' DD is the room between the disc edge and half the drawing height, in section units. For
        ' height 200, scf 1 and D 100 it is 100 - 50 = 50.
        DD = height / 2 / scf - D / 2

        ' The overall diameter line sits at D / 2 + DD * 85 / 75, farther out than the three lines
        ' below, which share D / 2 + DD * 25 / 75. Each label is rounded to three decimals and
        ' followed by ProjectInfo.d.
        drawHorizontalDimensions(penconcrete, -D / 2, D / 2, D / 2 + DD * (85 / 75), D / 2 + DD * (85 / 75), Math.Round(D, 3) & CountryLookup.DesignSections(1).ProjectInfo.d, scf, scf)

        ' The cover on the positive side runs from D / 2 - hc to D / 2.
        drawHorizontalDimensions(penconcrete, D / 2 - hc, D / 2, D / 2 + DD * (25 / 75), D / 2 + DD * (25 / 75), Math.Round(hc, 3) & CountryLookup.DesignSections(1).ProjectInfo.d, scf, scf)

        ' The cover on the negative side runs from -D / 2 + hc to -D / 2.
        drawHorizontalDimensions(penconcrete, -D / 2 + hc, -D / 2, D / 2 + DD * (25 / 75), D / 2 + DD * (25 / 75), Math.Round(hc, 3) & CountryLookup.DesignSections(1).ProjectInfo.d, scf, scf)

        ' The inner span between the two covers, of length D - 2 * hc.
        drawHorizontalDimensions(penconcrete, -D / 2 + hc, D / 2 - hc, D / 2 + DD * (25 / 75), D / 2 + DD * (25 / 75), Math.Round(D - 2 * hc, 3) & CountryLookup.DesignSections(1).ProjectInfo.d, scf, scf)

        ' The centroid marker at the origin is drawn only when no user-placed reinforcement is
        ' shown.
        If hasuserreinforcement = False Then
            drawCg(1, 1)
        End If

    End Sub
End Class
