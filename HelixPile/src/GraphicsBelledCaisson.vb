''' <summary>
''' Draws a belled caisson, optionally with dimension lines for its overall and offset width and
''' height. The caller stores the sizes and scales with inputDrawdata, then calls Draw. Draw first
''' fills in any unset scale from a fit to the base class's width and height. It then either draws
''' four dimension lines plus the caisson, or, in pile-side mode, only the caisson shifted
''' vertically by yo.
''' </summary>
Public Class GraphicsBelledCaisson
    Inherits Graphics2D

    Public ShaftHeight As Single
    Public HeightOffset As Single
    Public Width As Single
    Public WidthOffset As Single

    Private scalex As Single
    Private scaley As Single
    Private yo As Single
    Private PileSide As Boolean
    Private rizy As Single

    Dim HelixPen As New System.Drawing.Pen(System.Drawing.Brushes.Black, BinaryResources.GetFloat(0))
    Dim TinyHelix As New System.Drawing.Pen(System.Drawing.Brushes.DimGray, BinaryResources.GetFloat(0))

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parameters come in the order Ho, H, W, Wo, which differs from the field order. They are
    ''' untyped, so each value is converted to Single when assigned. yo is used only when PileSide
    ''' is True.
    ''' </summary>
    Public Sub inputDrawdata(ByVal Ho, ByVal H, ByVal W, ByVal Wo, Optional ByVal scalex = 0, Optional ByVal scaley = 0, Optional ByVal PileSide = False, Optional ByVal yo = 0)
        Me.ShaftHeight = H
        Me.HeightOffset = Ho
        Me.WidthOffset = Wo
        Me.Width = W

        Me.scalex = scalex
        Me.scaley = scaley
        Me.yo = yo
        Me.PileSide = PileSide


    End Sub

    Public Overrides Sub Draw()
        ' If the offset width exceeds Width or the offset height exceeds ShaftHeight, nothing is
        ' drawn.
        If Width >= WidthOffset And ShaftHeight >= HeightOffset Then

            ' Takes the smaller of the width fit and the height fit, so the whole shape fits in
            ' both directions.
            Dim scalx As Single = BinaryResources.GetDouble(2) * Math.Min(MyBase.width / Width, height / ShaftHeight * BinaryResources.GetDouble(102))

            ' Draw overwrites the stored scales, so later Draw calls reuse the first computed
            ' scale unless inputDrawdata is called again.
            If Me.scalex = BinaryResources.GetFloat(20) Then Me.scalex = scalx
            If Me.scaley = BinaryResources.GetFloat(20) Then Me.scaley = scalx

            If PileSide = False Then
                ' yoo is the vertical slack between the half-height and the shape in scaled units;
                ' the horizontal dimension lines sit at fixed fractions of it above and below.
                Dim yoo As Double = height / BinaryResources.GetFloat(2) / Me.scaley - ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11)
                Me.drawHorizontalDimensions(HelixPen, -Width / BinaryResources.GetFloat(2), Width / BinaryResources.GetFloat(2), -(ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11) + yoo * BinaryResources.GetDouble(17)), -(ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11) + yoo * BinaryResources.GetDouble(17)), Math.Round(Width, BinaryResources.GetInt(3)) & CountryLookup.GeneralInfo.Panel, Me.scalex, Me.scaley)
                Me.drawHorizontalDimensions(HelixPen, -WidthOffset / BinaryResources.GetFloat(2), WidthOffset / BinaryResources.GetFloat(2), (ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11) + yoo * BinaryResources.GetDouble(17)), (ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11) + yoo * BinaryResources.GetDouble(17)), Math.Round(WidthOffset, BinaryResources.GetInt(3)) & CountryLookup.GeneralInfo.Panel, Me.scalex, Me.scaley)

                ' xoo is the horizontal slack right of the shape; both vertical dimension lines
                ' are placed within it at different fractions so they don't overlap.
                Dim xoo As Single = MyBase.width / BinaryResources.GetFloat(2) / Me.scalex - Width / BinaryResources.GetFloat(2)
                Me.drawVerticalDimensions(HelixPen, Width / BinaryResources.GetFloat(2) + xoo * BinaryResources.GetDouble(234), Width / BinaryResources.GetFloat(2) + xoo * BinaryResources.GetDouble(234), -ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11), ShaftHeight - ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11), Math.Round(ShaftHeight, BinaryResources.GetInt(3)) & CountryLookup.GeneralInfo.Panel, Me.scalex, Me.scaley)
                Me.drawVerticalDimensions(HelixPen, Width / BinaryResources.GetFloat(2) + xoo * BinaryResources.GetDouble(1), Width / BinaryResources.GetFloat(2) + xoo * BinaryResources.GetDouble(1), -ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11), HeightOffset - ShaftHeight * BinaryResources.GetDouble(102) / BinaryResources.GetDouble(11), Math.Round(HeightOffset, BinaryResources.GetInt(3)) & CountryLookup.GeneralInfo.Panel, Me.scalex, Me.scaley)

                drawBelledCaisson(HelixPen, Brushes.LightGray, True, ShaftHeight, Width, HeightOffset, WidthOffset, Me.scalex, Me.scaley, 0, 0)
            Else
                ' In pile-side mode the dimension lines are skipped and the caisson is drawn
                ' shifted vertically by yo.
                drawBelledCaisson(HelixPen, Brushes.LightGray, False, ShaftHeight, Width, HeightOffset, WidthOffset, Me.scalex, Me.scaley, 0, Me.yo)
            End If
        End If

    End Sub




End Class
