''' <summary>
''' Draws a scaled cross-section of a rectangular concrete member on the Graphics2D canvas. It draws
''' a filled outline, then a stirrup outline inset by the cover. Longitudinal bars come either from
''' user reinforcement layers or from per-face counts and diameters. It then adds any positioned
''' steel beams, prestress bars in one of four layouts, width, cover and height dimensions, and a
''' centroid mark. inputDrawdata must run before Draw, because Draw reads the stored sizes and lists
''' and always dereferences the prestress parameters. Coordinates are section units centred on the
''' middle of the section, with top bars at positive y and one scale used for both axes.
''' </summary>
Public Class GraphicsConcreteRec
    Inherits Graphics2D
    Public SectionWidth As Single
    Public SectionHeight As Single
    Public CoverHeight As Single
    Public CoverWidth As Single
    ''' <summary>
    ''' Bar counts per face, kept as Single and used directly as loop bounds in Draw, so a count of
    ''' 0 draws no bars on that face.
    ''' </summary>
    Public NlongTop As Single
    Public NlongBottom As Single
    Public NlongLeft As Single
    Public NlongRight As Single
    ''' <summary>
    ''' Per-face bar diameters; Draw also uses half of each as an extra inset, so bar edges touch
    ''' the cover line rather than bar centres.
    ''' </summary>
    Public DlongTop As Single
    Public DlongBottom As Single
    Public DlongRight As Single
    Public DlongLeft As Single
    Public Atrans As Single
    Public Strans As Single
    Public Nstirrups As Integer

    Dim hasTensions As Boolean
    Dim SBw As Single
    ''' <summary>
    ''' lpen outlines the section, stirrups, bars and dimensions; ldimpen is used only for the
    ''' circular prestress outline.
    ''' </summary>
    Dim lpen As New Pen(Brushes.Black, 1)
    Dim ldimpen As New Pen(Brushes.DimGray, 1)
    ''' <summary>
    ''' Assigned only when the matching flag is set in inputDrawdata; otherwise it stays Nothing, so
    ''' Draw reads it only behind hasSteelBeams or hasUserReinforcement.
    ''' </summary>
    Private ebeams As List(Of SectionModule.PositionedSteelBeam)
    Private eReinLayers As List(Of SectionModule.ReinforcementLayer)
    Private hasSteelBeams As Boolean
    Private hasUserReinforcement As Boolean
    ''' <summary>
    ''' Draw branches on PrestressType: 0 draws only the reinforced-concrete bars, 1 only the
    ''' prestress bars, and 2 both.
    ''' </summary>
    Private concCage As SectionModule.PrestressParameters

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parameters are untyped and are converted on assignment to the Single and Integer fields. The
    ''' ByRef arguments are only read. The lists are stored as references, so later changes to them
    ''' by the caller show up on the next Draw.
    ''' </summary>
    Public Sub inputDrawdata(ByVal W, ByVal H, ByVal hcW, ByVal hcH,
                             ByVal DlongTop, ByVal DlongBottom, ByVal DlongLeft, ByVal DlongRight,
                             ByVal nlongTop, ByVal NlongBottom, ByVal NlongLeft, ByVal NlongRight,
                             ByVal Nstirrups, ByRef PositionedSteelBeams, ByRef hasSteelBeams,
                             ByRef hasUserReinforcement, ByRef ReinforcementLayers, ByRef PRS)
        Me.SectionWidth = W
        Me.SectionHeight = H
        Me.CoverWidth = hcW
        Me.CoverHeight = hcH
        concCage = PRS
        Me.DlongTop = DlongTop
        Me.DlongBottom = DlongBottom
        Me.DlongLeft = DlongLeft
        Me.DlongRight = DlongRight
        Me.NlongTop = nlongTop
        Me.NlongBottom = NlongBottom
        Me.NlongLeft = NlongLeft
        Me.NlongRight = NlongRight
        Me.Nstirrups = Nstirrups
        Me.hasSteelBeams = hasSteelBeams
        Me.hasUserReinforcement = hasUserReinforcement
        ' Storing a list only when its flag is true keeps the field and the flag consistent, which
        ' the guarded loops in Draw rely on.
        If hasSteelBeams Then
            ebeams = PositionedSteelBeams
        End If
        If hasUserReinforcement Then
            eReinLayers = ReinforcementLayers
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Fits the smaller of the two axis ratios and enlarges it by 1.5. For example, a 300×200
        ' canvas and a 400×400 section give min(0.75, 0.5) = 0.5, so the scale is 0.75.
        Dim scale As Single = 1.5 * Math.Min(width / SectionWidth, height / SectionHeight)
        ' A section with either side of 20 or less is not filled.
        If SectionWidth > 20 And SectionHeight > 20 Then
            drawFillRectangular(lpen, Brushes.LightGray, SectionWidth, SectionHeight, scale, scale, 0, 0)
        End If
        If concCage.PrestressType = 2 Or concCage.PrestressType = 0 Then
            ' Stirrups and bars are drawn only when both covers are at least 20 and both section
            ' sides are larger than 20.
            If SectionWidth > 20 And SectionHeight > 20 And (CoverHeight >= 20) = _
                True And (CoverWidth >= 20) = True Then
                ' Both branches draw the stirrup outline, inset by the cover on each side.
                If Nstirrups = 2 Then
                    drawRectangular(lpen, Brushes.LightGray, SectionWidth - 2 * CoverWidth, SectionHeight - 2 * CoverHeight, scale, scale, 0, 0)
                Else
                    drawRectangular(lpen, Brushes.LightGray, SectionWidth - 2 * CoverWidth, SectionHeight - 2 * CoverHeight, scale, scale, 0, 0)
                    drawRectangular(lpen, Brushes.LightGray, (SectionWidth - 2 * CoverWidth) / 1, SectionHeight - 2 * CoverHeight, scale, scale, 0, 0)
                End If
                If hasUserReinforcement Then
                    For g As Integer = 1 To eReinLayers.Count
                        For b As Integer = 1 To eReinLayers(g - 1).nBars
                            ' Bar b sits at fraction (b−1)/nBars along the layer from (X1,Y1)
                            ' toward (X2,Y2). With nBars 4 on X 0→300, the bars land at 0, 75, 150
                            ' and 225.
                            Dim x As Single = eReinLayers(g - 1).X1 + (b - 1) / eReinLayers(g - 1).nBars * (eReinLayers(g - 1).X2 - eReinLayers(g - 1).X1)
                            Dim y As Single = eReinLayers(g - 1).Y1 + (b - 1) / eReinLayers(g - 1).nBars * (eReinLayers(g - 1).Y2 - eReinLayers(g - 1).Y1)
                            drawFillCircle(lpen, Brushes.Black, eReinLayers(g - 1).Bar.Diameter, scale, x, y)

                        Next
                    Next
                Else
                    ' For the top row, bar centres are inset by cover plus half a diameter. With W
                    ' 400, cover 40, tD 20 and 3 bars, x starts at −150 and steps by (400−80−20)/2
                    ' = 150, giving −150, 0 and 150. A single bar is centred at x = 0.
                    Dim tD As Single = DlongTop
                    Dim h1 As Single = NlongTop
                    For g As Single = 1 To h1
                        If NlongTop > 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, -(SectionWidth / 2 - CoverWidth - tD / 2) + (g - 1) / (NlongTop - 1) * (SectionWidth - 2 * CoverWidth - tD), (SectionHeight / 2 - CoverHeight - tD / 2))
                        End If
                        If NlongTop = 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, 0, (SectionHeight / 2 - CoverHeight - tD / 2))
                        End If
                    Next
                    ' The bottom row mirrors the top row at negative y, using the bottom diameter
                    ' and count.
                    tD = DlongBottom
                    Dim h2 As Single = NlongBottom
                    For g As Single = 1 To h2
                        If NlongBottom > 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, -(SectionWidth / 2 - CoverWidth - tD / 2) + (g - 1) / (NlongBottom - 1) * (SectionWidth - 2 * CoverWidth - tD), -(SectionHeight / 2 - CoverHeight - tD / 2))
                        End If
                        If NlongBottom = 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, 0, -(SectionHeight / 2 - CoverHeight - tD / 2))
                        End If
                    Next
                    ' Side bars use the fraction g/(N+1), so they fall strictly between the corner
                    ' positions already taken by the top and bottom rows. With H 500, cover 40, tD
                    ' 20 and N 3, y = −200 + {100, 200, 300} = −100, 0 and 100. A single side bar
                    ' sits at y = 0.
                    tD = DlongLeft
                    Dim h3 As Single = NlongLeft
                    For g As Single = 1 To h3
                        If NlongLeft > 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, -(SectionWidth / 2 - CoverWidth - tD / 2), -(SectionHeight / 2 - CoverHeight - tD / 2) + (g / (NlongLeft + 1)) * (SectionHeight - 2 * CoverHeight - tD))
                        End If
                        If NlongLeft = 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, -(SectionWidth / 2 - CoverWidth - tD / 2), 0)
                        End If
                    Next
                    ' The right face mirrors the left face at positive x.
                    tD = DlongRight
                    Dim h4 As Single = NlongRight
                    For g As Single = 1 To h4
                        If NlongRight > 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, (SectionWidth / 2 - CoverWidth - tD / 2), -(SectionHeight / 2 - CoverHeight - tD / 2) + (g / (NlongRight + 1)) * (SectionHeight - 2 * CoverHeight - tD))
                        End If
                        If NlongRight = 1 Then
                            drawFillCircle(lpen, Brushes.Black, tD, scale, (SectionWidth / 2 - CoverWidth - tD / 2), 0)
                        End If
                    Next
                End If 'Layout steel
            End If
        End If 'RC
        ' Steel beams are drawn after the concrete for every PrestressType, so they overlay the
        ' section.
        If hasSteelBeams Then
            For sb As Integer = 1 To ebeams.Count
                drawSteelBeam(ebeams(sb - 1), Brushes.Gray, lpen, scale, scale)
            Next
        End If 'SB
        If concCage.PrestressType = 2 Or concCage.PrestressType = 1 Then 'prestr
            ' The prestress bar diameter comes from the project rebar table at PrestressBarIndex.
            ' Every layout below insets bar centres by pD/2 from the outline size.
            Dim pD As Double = CountryLookup.Project3D.RebarUnitEntries(concCage.PrestressBarIndex).Section.Diameter
            Select Case concCage.PrestressBarLayout
                ' In the circular layout, bars are spaced 2π/N apart at radius (BarDiameter −
                ' pD/2)/2, starting at the top (teta 0 gives x 0, y +r). With N 4, the bars lie at
                ' top, right, bottom and left.
                Case 0 'circular
                    drawCircle(ldimpen, concCage.BarDiameter, scale, 0, 0)
                    For h As Integer = 1 To concCage.PrestressSet_NbarsX
                        Dim teta As Single = Math.PI * 2 * (h - 1) / concCage.PrestressSet_NbarsX
                        Dim x As Single = (concCage.BarDiameter - pD / 2) / 2 * Math.Sin(teta)
                        Dim y As Single = (concCage.BarDiameter - pD / 2) / 2 * Math.Cos(teta)
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                    Next
                Case 1
                    ' In the square layout, each loop spaces NbarsX bars from −a to +a, where a =
                    ' (BarDiameter − pD/2)/2, along two opposite sides. Corner bars are therefore
                    ' drawn by both loops.
                    drawRectangular(lpen, Brushes.LightGray, concCage.BarDiameter, concCage.BarDiameter, scale, scale, 0, 0)
                    For h As Integer = 0 To concCage.PrestressSet_NbarsX - 1
                        Dim x As Single = -(concCage.BarDiameter - pD / 2) / 2 + (concCage.BarDiameter - pD / 2) * h / (concCage.PrestressSet_NbarsX - 1)
                        Dim y As Single = -(concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                        y = (concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                    Next
                    For h As Integer = 0 To concCage.PrestressSet_NbarsX - 1
                        Dim y As Single = -(concCage.BarDiameter - pD / 2) / 2 + (concCage.BarDiameter - pD / 2) * h / (concCage.PrestressSet_NbarsX - 1)
                        Dim x As Single = -(concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                        x = (concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                    Next
                Case 2
                    ' In the rectangular layout, the rectangle is BarDiameter wide and BarSpacing
                    ' tall. The top and bottom rows span the full width, and NbarsY side bars per
                    ' side sit at h/(NbarsY+1) between the rows, off the corners.
                    drawRectangular(lpen, Brushes.LightGray, concCage.BarDiameter, concCage.BarSpacing, scale, scale, 0, 0)
                    For h As Integer = 0 To concCage.PrestressSet_NbarsX - 1
                        Dim x As Single = -(concCage.BarDiameter - pD / 2) / 2 + (concCage.BarDiameter - pD / 2) * h / (concCage.PrestressSet_NbarsX - 1)
                        Dim y As Single = -(concCage.BarSpacing - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                        y = (concCage.BarSpacing - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                    Next
                    For h As Integer = 1 To concCage.PrestressSet_NbarsY
                        Dim y As Single = -(concCage.BarSpacing - pD / 2) / 2 + (concCage.BarSpacing - pD / 2) * h / (concCage.PrestressSet_NbarsY + 1)
                        Dim x As Single = -(concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                        x = (concCage.BarDiameter - pD / 2) / 2
                        drawFillCircle(lpen, Brushes.Magenta, pD, scale, x, y)
                    Next
                Case 3
                    ' Layered prestress uses the same (b−1)/nBars placement as the user
                    ' reinforcement layers, drawn in magenta.
                    For g As Integer = 1 To concCage.Layers.Count
                        For b As Integer = 1 To concCage.Layers(g - 1).nBars
                            Dim x As Single = concCage.Layers(g - 1).X1 + (b - 1) / concCage.Layers(g - 1).nBars * (concCage.Layers(g - 1).X2 - concCage.Layers(g - 1).X1)
                            Dim y As Single = concCage.Layers(g - 1).Y1 + (b - 1) / concCage.Layers(g - 1).nBars * (concCage.Layers(g - 1).Y2 - concCage.Layers(g - 1).Y1)
                            drawFillCircle(lpen, Brushes.Magenta, concCage.Layers(g - 1).Bar.Diameter, scale, x, y)

                        Next
                    Next
            End Select
        End If '/prestr
        Dim D As Single = Math.Max(SectionWidth, SectionHeight)
        ' ny is half the vertical canvas margin in section units. The overall width line sits at
        ' D/2 + 1.618·ny, farther out than the cover and clear-width lines at D/2 + ny.
        Dim ny As Single = height / 2 / scale - SectionHeight / 2
        ' Each label is the value rounded to 2 decimals followed by the unit string of the first
        ' design section.
        drawHorizontalDimensions(lpen, -SectionWidth / 2, SectionWidth / 2, D / 2 + ny * 1.618, D / 2 + ny * 1.618, Math.Round(SectionWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        ' The right cover, left cover and clear width between them share one line.
        drawHorizontalDimensions(lpen, SectionWidth / 2 - CoverWidth, SectionWidth / 2, D / 2 + ny * 1, D / 2 + ny * 1, Math.Round(CoverWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        drawHorizontalDimensions(lpen, -SectionWidth / 2 + CoverWidth, -SectionWidth / 2, D / 2 + ny * 1, D / 2 + ny * 1, Math.Round(CoverWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        drawHorizontalDimensions(lpen, -SectionWidth / 2 + CoverWidth, SectionWidth / 2 - CoverWidth, D / 2 + ny * 1, D / 2 + ny * 1, Math.Round(SectionWidth - 2 * CoverWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        drawHorizontalDimensions(lpen, -SectionWidth / 2, SectionWidth / 2, D / 2 + ny * 1.618, D / 2 + ny * 1.618, Math.Round(SectionWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        ' nx is half the horizontal margin, and the height dimension is placed at 1.618·nx right
        ' of the section.
        Dim nx As Single = width / 2 / scale - SectionWidth / 2
        drawVerticalDimensions(lpen, SectionWidth / 2 + nx * 1.618, SectionWidth / 2 + nx * 1.618, -SectionHeight / 2, SectionHeight / 2, Math.Round(SectionHeight, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scale, scale)
        ' The centroid mark at the origin appears only for the default per-face bar layout.
        If hasUserReinforcement = False Then
            drawCg(0, 0)
        End If
    End Sub

End Class
