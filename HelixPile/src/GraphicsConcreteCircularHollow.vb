Imports System.Math

''' <summary>
''' A class for drawing a concrete circular hollow section and rebars.
''' </summary>
Public Class GraphicsConcreteCircularHollow
    Inherits Graphics2D

    ''' <summary>
    ''' The outer diameter.
    ''' </summary>
    Dim D As Single
    ''' <summary>
    ''' The inner diameter.
    ''' </summary>
    Dim Dinner As Single
    ''' <summary>
    ''' The concrete cover.
    ''' </summary>
    Dim hc As Single
    ''' <summary>
    ''' The number of rebar bundles.
    ''' </summary>
    Dim Nbundles As Integer
    ''' <summary>
    ''' The diameter of the longitudinal steel rebars.
    ''' </summary>
    Dim dline As Single
    ''' <summary>
    ''' The number of longitudinal steel rebars.
    ''' </summary>
    Dim Nlongbars As Integer

    ''' <summary>
    ''' The number of steel layers.
    ''' </summary>
    Dim Nlayers As Single

    Dim Pen As Pen
    Dim GreyPen As Pen
    Dim PositionedSteelBeams As List(Of SectionModule.PositionedSteelBeam)
    Dim ReinforcementLayers As List(Of SectionModule.ReinforcementLayer)
    ''' <summary>
    ''' True if there are real steel sections.
    ''' </summary>
    Dim hasconcrete As Boolean
    ''' <summary>
    ''' True if there are real reinforcement (rebar bundles).
    ''' </summary>
    Dim hasrebars As Boolean
    ''' <summary>
    ''' The prestressing parameters.
    ''' </summary>
    Dim PRS As SectionModule.PrestressParameters

    ''' <summary>
    ''' Initializes a new instance of this class.
    ''' </summary>
    Public Sub New()
        Pen = New Pen(Brushes.Black, CSng(1))
        GreyPen = New Pen(Brushes.DimGray, CSng(1))
    End Sub

    ''' <summary>
    ''' Input data to draw.
    ''' </summary>
    ''' <param name="diameter">The outer diameter.</param>
    ''' <param name="di">The inner diameter.</param>
    ''' <param name="hc">The concrete cover.</param>
    ''' <param name="numberofbundles">The number of rebar bundles.</param>
    ''' <param name="nlong">The number of longitudinal steel rebars.</param>
    ''' <param name="dlong">The diameter of the longitudinal steel rebars.</param>
    ''' <param name="Nlayers">The number of layers</param>
    ''' <param name="PositionedSteelBeams">The list of user-selected custom steel sections. (Only for Steel sections)</param>
    ''' <param name="hasSteelBeams">True if there are real steel sections (Only for Steel sections).</param>
    ''' <param name="hasUserReinforcement">True if there are real reinforcement (rebar).</param>
    ''' <param name="ReinforcementLayers">The list of reinforcement inputs in terms of layers.</param>
    ''' <param name="PRS">The prestressing parameters.</param>
    Public Sub inputDrawdata(ByVal diameter, ByVal di, ByVal hc, ByVal numberofbundles, ByVal nlong, ByVal dlong, ByVal Nlayers, ByRef PositionedSteelBeams, ByRef hasSteelBeams, ByRef hasUserReinforcement, ByRef ReinforcementLayers, ByRef PRS)

        D = diameter
        Nbundles = numberofbundles
        dline = dlong
        Nlongbars = nlong
        Me.Nlayers = Nlayers
        Dinner = di
        hasconcrete = hasSteelBeams
        hasrebars = hasUserReinforcement
        If hasSteelBeams Then Me.PositionedSteelBeams = PositionedSteelBeams
        If hasUserReinforcement Then Me.ReinforcementLayers = ReinforcementLayers
        Me.PRS = PRS
        Me.hc = hc

    End Sub

    ''' <summary>
    ''' Draws graphics.
    ''' </summary>
    Public Overrides Sub Draw()
        Dim u As Single
        Dim j As Integer
        Dim layer As Integer
        Dim k As Integer
        Dim X As Single
        Dim Y As Single
        Dim x1 As Single
        Dim y1 As Single
        u = 0.6 * Math.Min(width, height) / D
        If D > 0 Then
            drawFillPipe(Pen, Brushes.LightGray, D, (D - Dinner) / CSng(2), u, 0, 0)
            If PRS.PrestressType = 2 Or PRS.PrestressType = 0 Then
                If hasrebars = True Then
                    For layer = 1 To ReinforcementLayers.Count
                        For k = 1 To ReinforcementLayers(layer - 1).nBars
                            X = ReinforcementLayers(layer - 1).X1 + (k - 1) / ReinforcementLayers(layer - 1).nBars * (ReinforcementLayers(layer - 1).X2 - ReinforcementLayers(layer - 1).X1)
                            Y = ReinforcementLayers(layer - 1).Y1 + (k - 1) / ReinforcementLayers(layer - 1).nBars * (ReinforcementLayers(layer - 1).Y2 - ReinforcementLayers(layer - 1).Y1)
                            drawFillCircle(Pen, Brushes.Black, ReinforcementLayers(layer - 1).Bar.Diameter, u, X, Y)
                        Next
                    Next
                Else
                    If hc <> 0 Then drawCircle(GreyPen, D - CSng(2) * hc + dline, u, 0, 0)
                    For j = 1 To Nlongbars
                        x1 = 2 * PI * (j - 1) / Nlongbars
                        X = (D - 2 * hc) / CSng(2) * Sin(x1)
                        Y = (D - 2 * hc) / CSng(2) * Cos(x1)
                        drawFillCircle(Pen, Brushes.Black, dline, u, X, Y)
                    Next
                End If
            End If
        End If
        If PRS.PrestressType = 2 Or PRS.PrestressType = 1 Then
            Dim i As Integer
            Dim dp As Double = CountryLookup.Project3D.RebarUnitEntries(PRS.PrestressBarIndex).Section.Diameter
            Select Case PRS.PrestressBarLayout
                Case PrestressLayoutEnum.SingleLine
                    drawCircle(GreyPen, PRS.BarDiameter, u, 0, 0)
                    For j = 1 To PRS.PrestressSet_NbarsX
                        x1 = 2 * PI * (j - 1) / PRS.PrestressSet_NbarsX
                        X = (PRS.BarDiameter - dp / CSng(2)) / CSng(2) * Sin(x1)
                        Y = (PRS.BarDiameter - dp / CSng(2)) / CSng(2) * Cos(x1)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                    Next
                Case PrestressLayoutEnum.TwoLine
                    drawRectangular(Pen, Brushes.LightGray, PRS.BarDiameter, PRS.BarDiameter, u, u, 0, 0)
                    For j = 0 To PRS.PrestressSet_NbarsX - 1
                        X = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2) + (PRS.BarDiameter - dp / CSng(2)) * j / (PRS.PrestressSet_NbarsX - 1)
                        Y = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                        Y = (PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                    Next
                    For i = 0 To PRS.PrestressSet_NbarsX - 1
                        Y = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2) + (PRS.BarDiameter - dp / CSng(2)) * i / (PRS.PrestressSet_NbarsX - 1)
                        X = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                        X = (PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                    Next
                Case PrestressLayoutEnum.RectangularGrid
                    drawRectangular(Pen, Brushes.LightGray, PRS.BarDiameter, PRS.BarSpacing, u, u, 0, 0)
                    For j = 0 To PRS.PrestressSet_NbarsX - 1
                        X = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2) + (PRS.BarDiameter - dp / CSng(2)) * j / (PRS.PrestressSet_NbarsX - 1)
                        Y = -(PRS.BarSpacing - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                        Y = (PRS.BarSpacing - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                    Next
                    For i = 1 To PRS.PrestressSet_NbarsY
                        Y = -(PRS.BarSpacing - dp / CSng(2)) / CSng(2) + (PRS.BarSpacing - dp / CSng(2)) * i / (PRS.PrestressSet_NbarsY + 1)
                        X = -(PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                        X = (PRS.BarDiameter - dp / CSng(2)) / CSng(2)
                        drawFillCircle(Pen, Brushes.Magenta, dp, u, X, Y)
                    Next
                Case PrestressLayoutEnum.ThreeOrMoreLines
                    For layer = 1 To PRS.Layers.Count
                        For k = 1 To PRS.Layers(layer - 1).nBars
                            x1 = PRS.Layers(layer - 1).X1 + (k - 1) / PRS.Layers(layer - 1).nBars * (PRS.Layers(layer - 1).X2 - PRS.Layers(layer - 1).X1)
                            y1 = PRS.Layers(layer - 1).Y1 + (k - 1) / PRS.Layers(layer - 1).nBars * (PRS.Layers(layer - 1).Y2 - PRS.Layers(layer - 1).Y1)
                            drawFillCircle(Pen, Brushes.Magenta, PRS.Layers(layer - 1).Bar.Diameter, u, x1, y1)
                        Next
                    Next

            End Select

        End If
        Dim k1 As Single
        Dim n As Integer
        If hasconcrete Then
            For n = 1 To PositionedSteelBeams.Count
                drawSteelBeam(PositionedSteelBeams(n - 1), Brushes.Gray, Pen, u, u)
            Next
        End If

        k1 = (height / 2) / u - (D / CSng(2))
        drawHorizontalDimensions(Pen, CSng(-D / 2), CSng(D / 2), D / 2 + k1 * 0.7, D / 2 + k1 * 0.7, CStr(Math.Round(D, 2)) & CountryLookup.DesignSections(0).ProjectInfo.D, u, u)
        drawHorizontalDimensions(Pen, CSng(D / 2 - hc), CSng(D / 2), D / 2 + k1 * 0.3, D / 2 + k1 * 0.3, CStr(Math.Round(hc, 2)) & CountryLookup.DesignSections(0).ProjectInfo.D, u, u)
        drawHorizontalDimensions(Pen, CSng(-D / 2 + hc), CSng(-D / 2), D / 2 + k1 * 0.3, D / 2 + k1 * 0.3, CStr(Math.Round(hc, 2)) & CountryLookup.DesignSections(0).ProjectInfo.D, u, u)
        drawHorizontalDimensions(Pen, CSng(-D / 2 + hc), CSng(D / 2 - hc), D / 2 + k1 * 0.3, D / 2 + k1 * 0.3, CStr(Math.Round(D - 2 * hc, 2)) & CountryLookup.DesignSections(0).ProjectInfo.D, u, u)
        If hasrebars = False Then
            drawCg(0, 0)
        End If

    End Sub
End Class
