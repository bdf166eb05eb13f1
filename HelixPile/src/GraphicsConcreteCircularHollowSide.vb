Imports System.Math

''' <summary>
''' A class to draw concrete circular  hollow section in axonometric projection.
''' </summary>
Public Class GraphicsConcreteCircularHollowSide
    Inherits Graphics2D

    ''' <summary>
    ''' The outer diameter.
    ''' </summary>
    Private D As Single
    ''' <summary>
    ''' The pile length.
    ''' </summary>
    Private L As Single
    ''' <summary>
    ''' The longitudinal direction cross-section dimension.
    ''' </summary>
    Private DL As Single
    ''' <summary>
    ''' The coordination of the pile cross-section (Percentage of the length).
    ''' </summary>
    Private r As Single
    Private Pen As Pen
    Private DashedPen As Pen
    ''' <summary>
    ''' The position of the drawn segment along the pile.
    ''' </summary>
    Private Li As Single
    Private ScaleY As Single
    Private ScaleFactorX As Single

    ''' <summary>
    ''' Initializes a new instance of this class.
    ''' </summary>
    Public Sub New()
        Pen = New Pen(Brushes.Black, CSng(1))
        DashedPen = New Pen(Color.Black, CSng(1))
    End Sub

    ''' <summary>
    ''' Input data to draw.
    ''' </summary>
    ''' <param name="PileLength">The pile length.</param>
    ''' <param name="diameter">The outer diameter.</param>
    ''' <param name="DL">The longitudinal direction cross-section dimension.</param>
    ''' <param name="pointofaxis">The coordination of the pile cross-section (Percentage of the length).</param>
    ''' <param name="Li">The position of the drawn segment along the pile.</param>
    ''' <param name="scaleX">The horizontal drawing scale.</param>
    ''' <param name="ScaleY">The vertical drawing scale.</param>
    Public Sub inputDrawdata(ByVal diameter, ByVal PileLength, ByVal DL, ByVal pointofaxis, ByVal Li, ByVal scaleX, ByVal ScaleY)
        L = PileLength
        Me.DL = DL
        r = pointofaxis
        D = diameter
        Dim dashArray As Single() = New Single(1) {}
        dashArray(0) = CSng(3)
        dashArray(1) = CSng(3)
        DashedPen.DashPattern = dashArray
        Me.Li = Li
        Me.ScaleY = ScaleY
        Me.ScaleFactorX = scaleX
    End Sub

    ''' <summary>
    ''' Draws a section in axonometric projection.
    ''' </summary>
    Public Overrides Sub Draw()
        drawFillRectangular(Pen, Brushes.LightGray, D, DL, ScaleFactorX, ScaleY, 0, L / CSng(2) - Li - DL / CSng(2))

        If L - r * L >= Li And L - r * L <= Li + DL Then

            Dim v As Single = (_originX * CSng(2) - D * ScaleFactorX) / CSng(2) / ScaleFactorX
            Dim k As Single = (_originY * CSng(2) - L * ScaleY) / CSng(2) / ScaleY

            drawline(DashedPen, -(D / CSng(2) + v / CSng(2)), D / CSng(2) + v / CSng(2), (L / CSng(2) - (1 - r) * L), (L / CSng(2) - (1 - r) * L), ScaleFactorX, ScaleY)
            drawline(DashedPen, -(D / CSng(2) + v / CSng(2)), -(D / CSng(2) + v / CSng(2)), (L / CSng(2) - (1 - r) * L), (L / CSng(2) - (1 - r) * L + k / CSng(2)), ScaleFactorX, ScaleY)
            drawline(DashedPen, (D / CSng(2) + v / CSng(2)), (D / CSng(2) + v / CSng(2)), (L / CSng(2) - (1 - r) * L), (L / CSng(2) - (1 - r) * L + k / CSng(2)), ScaleFactorX, ScaleY)
            drawtext("-", -(D / CSng(2) + v / CSng(2)) - 6 / ScaleFactorX, (L / CSng(2) - (1 - r) * L + k / CSng(2)) + 8 / ScaleY, ScaleFactorX, ScaleY)
            drawtext("+", D / CSng(2) + v / CSng(2) - 6 / ScaleFactorX, (L / CSng(2) - (1 - r) * L + k / CSng(2)) + 8 / ScaleY, ScaleFactorX, ScaleY)
            drawline(Pen, -(D / CSng(2) + CSng(2) * v / CSng(3)), -(D / CSng(2) + CSng(2) * v / CSng(3)), L / CSng(2), (L / CSng(2) - (1 - r) * L / CSng(2) + 5 / ScaleY), ScaleFactorX, ScaleY)
            drawline(Pen, -(D / CSng(2) + CSng(2) * v / CSng(3)), -(D / CSng(2) + CSng(2) * v / CSng(3)), (L / CSng(2) - (1 - r) * L), (L / CSng(2) - (1 - r) * L / CSng(2) - 5 / ScaleY), ScaleFactorX, ScaleY)
            drawline(Pen, -(D / CSng(2) + CSng(2) * v / CSng(3)) - 4 / ScaleFactorX, -(D / CSng(2) + CSng(2) * v / CSng(3)) + 4 / ScaleFactorX, L / CSng(2), L / CSng(2), ScaleFactorX, ScaleY)
            drawline(Pen, -(D / CSng(2) + CSng(2) * v / CSng(3)) - 4 / ScaleFactorX, -(D / CSng(2) + CSng(2) * v / CSng(3)) + 4 / ScaleFactorX, (L / CSng(2) - (1 - r) * L), (L / CSng(2) - (1 - r) * L), ScaleFactorX, ScaleY)
            drawtext(Math.Round((1 - r) * L, 2) & CountryLookup.DesignSections(0).ProjectInfo.PAN, -(D / CSng(2) + CSng(2) * v / CSng(3)) - 4 / ScaleFactorX, (L / CSng(2) - (1 - r) * L / CSng(2) + 4 / ScaleY), ScaleFactorX, ScaleY)
            drawline(Pen, (D / CSng(2) + CSng(2) * v / CSng(3)), (D / CSng(2) + CSng(2) * v / CSng(3)), -L / CSng(2), -0.1 * L / 2, ScaleFactorX, ScaleY)
            drawline(Pen, (D / CSng(2) + CSng(2) * v / CSng(3)), (D / CSng(2) + CSng(2) * v / CSng(3)), L / CSng(2), 0.1 * L / 2, ScaleFactorX, ScaleY)
            drawline(Pen, (D / CSng(2) + CSng(2) * v / CSng(3) - 4 / ScaleFactorX), (D / CSng(2) + CSng(2) * v / CSng(3) + 4 / ScaleFactorX), -L / CSng(2), -L / CSng(2), ScaleFactorX, ScaleY)
            drawline(Pen, (D / CSng(2) + CSng(2) * v / CSng(3) - 4 / ScaleFactorX), (D / CSng(2) + CSng(2) * v / CSng(3) + 4 / ScaleFactorX), L / CSng(2), L / CSng(2), ScaleFactorX, ScaleY)
            drawtext(Math.Round(L, 2) & CountryLookup.DesignSections(0).ProjectInfo.PAN, (D / CSng(2) + CSng(2) * v / CSng(3) - 4 / ScaleFactorX), 8 / ScaleY, ScaleFactorX, ScaleY)
        End If
    End Sub
End Class
