''' <summary>
''' Draws the cross-section of an octagonal concrete pile, scaled to the control, with its ordinary
''' bars, prestressing bars, embedded steel beams and cover dimensions. inputDrawdata copies the
''' geometry, flags and prestress settings into fields, and Draw reads them on every repaint, so it
''' must run first. Draw derives one scale from the smaller control side. It paints the octagon and
''' ordinary reinforcement when D exceeds 20, then the prestress layout chosen by PRS, then the
''' steel beams, and ends with dimension lines above the section. Coordinates are in section units
''' centred on the origin and are passed with the scale to the inherited Graphics2D helpers.
''' </summary>
Public Class GraphicsConcreteOCta
    Inherits Graphics2D
    Private D As Single
    Private hc As Single
    Private S As Single
    Private nbund As Integer
    Private dlong As Single
    Private Nlong As Integer
    Private Nlayers As Single
    ''' <summary>
    ''' PbrFloor outlines the section and fills the bars; Pbr, in dim gray, draws the reference
    ''' circle and the circular prestress outline.
    ''' </summary>
    Private PbrFloor As New Pen(Brushes.Black, 1)
    Private Pbr As New Pen(Brushes.DimGray, 1)
    ''' <summary>
    ''' Filled only when hasSteelBeams is True; otherwise it keeps whatever it held, so Draw checks
    ''' the flag before reading it.
    ''' </summary>
    Private PositionedSteelBeams As List(Of SectionModule.PositionedSteelBeam)
    Private Reinforcementlayers As List(Of SectionModule.ReinforcementLayer)
    Private hasSteelBeams As Boolean
    Private hasUserReinforcement As Boolean
    Private PRS As SectionModule.PrestressParameters
    Sub New()
        MyBase.New()


    End Sub
    ''' <summary>
    ''' Stores the inputs in fields; the ByRef parameters are only read here. The beam and layer
    ''' lists are stored only when their flags are set, so Draw must test those flags before reading
    ''' the lists.
    ''' </summary>
    Sub inputDrawdata(ByVal diameter, ByVal S, ByVal hc, ByVal numberofbundles, ByVal nlong, ByVal dlong, ByVal Nlayers, ByRef PositionedSteelBeams, ByRef hasSteelBeams, ByRef hasUserReinforcement, ByRef ReinforcementLayers, ByRef PRS)


        D = diameter
        Me.S = S
        Me.hc = hc
        nbund = numberofbundles
        Me.Nlong = nlong
        Me.dlong = dlong
        Me.Nlayers = Nlayers
        Me.hasSteelBeams = hasSteelBeams
        Me.hasUserReinforcement = hasUserReinforcement
        If hasSteelBeams Then Me.PositionedSteelBeams = PositionedSteelBeams
        If hasUserReinforcement Then Me.Reinforcementlayers = ReinforcementLayers
        Me.PRS = PRS

    End Sub


    Public Overrides Sub Draw()
        ' Pixels per section unit: twice the smaller control side over the diameter. A 300 x 200
        ' control with D = 400 gives 2*200/400 = 1. This scale is also used for prestress, beams
        ' and dimensions when D is 20 or less.
        Dim scale As Single = CSng(2 * Math.Min(Me.width, Me.height) / D)

        ' The octagon and ordinary bars are skipped for D of 20 or less, but prestress, beams and
        ' dimensions below still draw.
        If D > 20 Then
            drawFillOctagon(PbrFloor, Brushes.LightGray, D, S, scale, 0, 0)

            ' Bar centres sit on radius (D - 2*hc)/2, so this circle of diameter D - 2*hc + dlong
            ' passes through the bars' outer edges; it is left out when hc equals 20.
            If hc <> 20 Then drawCircle(Pbr, D - 2 * hc + dlong, scale, 0, 0)

            ' PrestressType 0 or 2 draws ordinary reinforcement here and 1 or 2 draws prestress
            ' below, so type 2 draws both.
            If PRS.PrestressType = 2 Or PRS.PrestressType = 0 Then

                If hasUserReinforcement = True Then

                    ' Bars go from (X1,Y1) toward (X2,Y2) at fractions (ν-1)/nBars, so the last
                    ' bar stops one step short of the end point: nBars = 4 from X 0 to 100 gives
                    ' 0, 25, 50, 75.
                    For μ = 1 To Reinforcementlayers.Count
                        For ν = 1 To Reinforcementlayers(μ - 1).nBars

                            drawFillCircle(PbrFloor, Brushes.Black, Reinforcementlayers(μ - 1).Bar.Diameter, scale, CSng(Reinforcementlayers(μ - 1).X1 + (ν - 1) / Reinforcementlayers(μ - 1).nBars * (Reinforcementlayers(μ - 1).X2 - Reinforcementlayers(μ - 1).X1)), CSng(Reinforcementlayers(μ - 1).Y1 + (ν - 1) / Reinforcementlayers(μ - 1).nBars * (Reinforcementlayers(μ - 1).Y2 - Reinforcementlayers(μ - 1).Y1)))
                        Next
                    Next
                Else
                    'CIRCULAR
                    For i As Integer = 1 To Nlong

                        ' Angles start at 0 with x from Sin and y from Cos, so the first bar sits
                        ' on the positive y axis and the rest follow at equal steps; Nlong = 4
                        ' gives 0, 90, 180 and 270 degrees.
                        Dim θangle As Single = CSng(2 * Math.PI * (i - 1) / Nlong)
                        Dim x As Single = CSng((D - 2 * hc) / 2 * Math.Sin(θangle))
                        Dim y As Single = CSng((D - 2 * hc) / 2 * Math.Cos(θangle))

                        drawFillCircle(PbrFloor, Brushes.Black, dlong, scale, x, y)
                    Next
                End If
            End If
        End If
        If PRS.PrestressType = 2 Or PRS.PrestressType = 1 Then
            ' The prestress bar diameter comes from the project rebar table at PrestressBarIndex,
            ' not from PRS itself.
            Dim dbar As Double = CountryLookup.Project3D.RebarUnitEntries(PRS.PrestressBarIndex).Section.Diameter
            Select Case PRS.PrestressBarLayout
                Case 0

                    ' Layout 0 is a ring: bar centres lie on radius (BarDiameter - dbar/2)/2,
                    ' inside the drawn outline.
                    drawCircle(Pbr, PRS.BarDiameter, scale, 0, 0)

                    For μ = 1 To PRS.PrestressSet_NbarsX
                        Dim θangle As Single = CSng(2 * Math.PI * (μ - 1) / PRS.PrestressSet_NbarsX)
                        Dim x As Single = CSng((PRS.BarDiameter - dbar / 2) / 2 * Math.Sin(θangle))
                        Dim y As Single = CSng((PRS.BarDiameter - dbar / 2) / 2 * Math.Cos(θangle))
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                    Next
                Case 1
                    ' Layout 1 is a square of side BarDiameter with NbarsX bars per side. With a =
                    ' (BarDiameter - dbar/2)/2 the bars run from -a to a in NbarsX - 1 equal
                    ' steps; BarDiameter 400, dbar 20 and NbarsX 4 give a = 195 and x = -195, -65,
                    ' 65, 195.
                    drawRectangular(PbrFloor, Brushes.LightGray, PRS.BarDiameter, PRS.BarDiameter, scale, scale, 0, 0)

                    For i As Integer = 0 To PRS.PrestressSet_NbarsX - 1

                        Dim x As Single = CSng(-(PRS.BarDiameter - dbar / 2) / 2 + (PRS.BarDiameter - dbar / 2) * (i) / (PRS.PrestressSet_NbarsX - 1))
                        Dim y As Single = -CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                        y = +CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                    Next
                    ' The side columns reuse the same positions, so each corner bar is drawn twice
                    ' in the same place.
                    For i As Integer = 0 To PRS.PrestressSet_NbarsX - 1

                        Dim y As Single = CSng(-(PRS.BarDiameter - dbar / 2) / 2 + (PRS.BarDiameter - dbar / 2) * (i) / (PRS.PrestressSet_NbarsX - 1))
                        Dim x As Single = -CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                        x = +CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                    Next

                Case 2

                    ' Layout 2 is a rectangle BarDiameter wide and BarSpacing tall, with NbarsX
                    ' bars on the top and bottom rows, spaced as in layout 1.
                    drawRectangular(PbrFloor, Brushes.LightGray, PRS.BarDiameter, PRS.BarSpacing, scale, scale, 0, 0)
                    For i As Integer = 0 To PRS.PrestressSet_NbarsX - 1

                        Dim x As Single = CSng(-(PRS.BarDiameter - dbar / 2) / 2 + (PRS.BarDiameter - dbar / 2) * (i) / (PRS.PrestressSet_NbarsX - 1))
                        Dim y As Single = -CSng((PRS.BarSpacing - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                        y = CSng((PRS.BarSpacing - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                    Next
                    ' Side columns run j = 0 to NbarsY from -b in steps of 2b/(NbarsY + 1), with b
                    ' = (BarSpacing - dbar/2)/2. For b = 100 and NbarsY = 2 this gives y = -100,
                    ' -33.3 and 33.3, so the first bar lands on the bottom row's corner.
                    For j As Integer = 0 To PRS.PrestressSet_NbarsY

                        Dim y As Single = CSng(-(PRS.BarSpacing - dbar / 2) / 2 + (PRS.BarSpacing - dbar / 2) * (j) / (PRS.PrestressSet_NbarsY + 1))
                        Dim x As Single = -CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                        x = CSng((PRS.BarDiameter - dbar / 2) / 2)
                        drawFillCircle(PbrFloor, Brushes.Magenta, dbar, scale, x, y)
                    Next
                Case 3
                    ' Layout 3 uses the user prestress layers, placed by the same fraction rule as
                    ' the ordinary user layers above.
                    For μ = 1 To PRS.Layers.Count
                        For ν = 1 To PRS.Layers(μ - 1).nBars

                            drawFillCircle(PbrFloor, Brushes.Magenta, PRS.Layers(μ - 1).Bar.Diameter, scale, CSng(PRS.Layers(μ - 1).X1 + (ν - 1) / PRS.Layers(μ - 1).nBars * (PRS.Layers(μ - 1).X2 - PRS.Layers(μ - 1).X1)), CSng(PRS.Layers(μ - 1).Y1 + (ν - 1) / PRS.Layers(μ - 1).nBars * (PRS.Layers(μ - 1).Y2 - PRS.Layers(μ - 1).Y1)))
                        Next
                    Next
            End Select
        End If

        If hasSteelBeams = True Then
            ' Steel beams come after the concrete and bars, so they are painted over them.
            For i As Integer = 1 To PositionedSteelBeams.Count
                drawSteelBeam(PositionedSteelBeams(i - 1), Brushes.Gray, PbrFloor, scale, scale)

            Next
        End If

        ' Free space in section units between the section's top edge and the control's
        ' half-height; height 200, scale 1 and D 100 give 100 - 50 = 50.
        Dim offset As Single = Me.height / 2 / scale - D / 2

        ' The overall width sits halfway into that space, at D/2 + offset/2. Each label is the
        ' value rounded to two decimals, followed by the unit text from DesignSections(1).
        drawHorizontalDimensions(PbrFloor, -D / 2, D / 2, D / 2 + offset * 0.5, D / 2 + offset * 0.5, Math.Round(D, 2) & CountryLookup.DesignSections(1).ProjectInfo.d, scale, scale)
        Dim û As Single = D
        ' The cover and core dimensions share one line at D/2 + offset: hc on the right, hc on the
        ' left and D - 2*hc between them.
        drawHorizontalDimensions(PbrFloor, û / 2 - hc, û / 2, û / 2 + offset * 1, û / 2 + offset * 1, Math.Round(hc, 2) & CountryLookup.DesignSections(1).ProjectInfo.d, scale, scale)
        drawHorizontalDimensions(PbrFloor, -û / 2 + hc, -û / 2, û / 2 + offset * 1, û / 2 + offset * 1, Math.Round(hc, 2) & CountryLookup.DesignSections(1).ProjectInfo.d, scale, scale)
        drawHorizontalDimensions(PbrFloor, -û / 2 + hc, û / 2 - hc, û / 2 + offset * 1, û / 2 + offset * 1, Math.Round(û - 2 * hc, 2) & CountryLookup.DesignSections(1).ProjectInfo.d, scale, scale)

        ' The centroid mark at the origin is drawn only when the bar layout is not user-defined.
        If hasUserReinforcement = False Then drawCg(0, 0)
    End Sub
End Class
