' Draws side and cross-section views of a pile onto Graphics2D surfaces, and holds trapezoidal
' load values. Each drawing class gets its data through inputDrawdata, which copies the caller's
' numbers into fields. Draw later reads only those fields, so inputDrawdata must run before Draw.
' The two side views paint a band, or a cone when the tapered flag is set, over the LoadLength
' span. They then add dashed and solid dimension lines when a test of pointofaxis against
' LoadOffset and LoadLength passes. The circular view paints a hatched disc with a width dimension
' and then calls drawCg, and trapezoidload only stores what its constructor receives.
Imports System.Drawing.Drawing2D

''' <summary>
''' Side view of a steel section. Its fill width comes from the depth D of a
''' SteelBeamXml.SteelBeamSection, scaled by the conversion factor z. A second, light gray fill
''' sized by Diameter can be painted over it.
''' </summary>
Public Class GraphicsSteelSide
    Inherits Graphics2D

    Public Diameter As Single
    Public SecondDiameter As Single
    Public tamperedbeam As Boolean
    Public scalex As Single
    Public scaley As Single
    Public PileLength As Single
    Public LoadLength As Single
    Public LoadOffset As Single
    Public pointofaxis As Single
    ''' <summary>
    ''' y stays unset until Draw runs. Draw stores the fill width in it, and the dimension block
    ''' reuses it to place its lines beside the fill.
    ''' </summary>
    Dim y As Single, pen1 As New Pen(Brushes.Black, NumericConstants.GetFloat(0))
    Dim z As Single
    ''' <summary>
    ''' This pen only becomes dashed once inputDrawdata assigns the dash pattern. Until then it
    ''' draws solid lines.
    ''' </summary>
    Dim Farbeprofilsteel As New Pen(Color.Black, NumericConstants.GetFloat(0))
    ''' <summary>
    ''' Both fields start as Nothing. profilesteel2 is only replaced when inputDrawdata is called
    ''' with tamperedbeam True, so otherwise it keeps Nothing or the section from an earlier tapered
    ''' call.
    ''' </summary>
    Dim profilesteel As SteelBeamXml.SteelBeamSection = Nothing, profilesteel2 As SteelBeamXml.SteelBeamSection = Nothing

    ''' <summary>
    ''' The parameters are untyped, so each argument is converted implicitly when it is assigned to
    ''' a Single or Boolean field; a non-numeric value fails with an InvalidCastException there.
    ''' Steelbeam and steelbeam2 are passed ByRef but are only read. D2 and steelbeam2 are stored
    ''' only for a tapered beam, and SecondDiameter otherwise keeps its previous value.
    ''' </summary>
    Sub inputDrawdata(ByVal Pilelength, ByVal DL, ByVal Li, ByVal D, ByRef Steelbeam, ByRef steelbeam2, ByVal pointofaxis, ByVal scaleX, ByVal ScaleY, ByVal convertDx, Optional tamperedbeam = False, Optional D2 = 0)

        Me.scalex = scaleX
        Me.scaley = ScaleY
        Me.PileLength = Pilelength
        Me.LoadLength = DL
        Me.LoadOffset = Li
        Me.pointofaxis = pointofaxis

        Dim linepattern() As Single = {6, 6}
        ' The dashes and gaps are of equal length. The pattern is reassigned on every call, so
        ' repeated calls leave the pen as it was.
        Farbeprofilsteel.DashPattern = linepattern

        profilesteel = Steelbeam
        Me.Diameter = D
        ' z multiplies the section depths read in Draw. It is never applied to Diameter or
        ' SecondDiameter.
        z = convertDx
        Me.tamperedbeam = tamperedbeam
        If tamperedbeam = True Then
            Me.SecondDiameter = D2
            profilesteel2 = steelbeam2
        End If

    End Sub

    ''' <summary>
    ''' Shapes are painted in a fixed order: the gray profile fill, then the optional light gray
    ''' fill on top, then the dimension block. Later shapes cover earlier ones, so reordering
    ''' changes what stays visible. profilesteel must be set before this runs, and profilesteel2 too
    ''' when tamperedbeam is True, because their D values are read directly.
    ''' </summary>
    Public Overrides Sub Draw()
        If tamperedbeam Then
            ' For a cone, y keeps the larger of the two scaled depths, so the dimension lines
            ' clear the wider end. Example: depths 200 and 300 with z of 0.001 give y = 0.3.
            Dim j As Single = z * Math.Max(profilesteel.D, profilesteel2.D)
            y = j

            ' profilesteel2 supplies one end width and profilesteel the other. The vertical
            ' position expression is the same one the overlay fill uses, so both shapes line up
            ' over the LoadLength span.
            drawFillCone(pen1, Brushes.Gray, z * profilesteel2.D, z * profilesteel.D, NumericConstants.GetInt(1), LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))

        Else

            ' The depth is raised to at least the constant before scaling, so a very shallow
            ' section still yields a visible band. The raised value, not the raw depth, is what
            ' becomes y.
            Dim j As Single = z * Math.Max(profilesteel.D, NumericConstants.GetDouble(8))
            y = j
            drawFillRectangular(pen1, Brushes.Gray, j, LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))

        End If
        ' The overlay is skipped when Diameter does not exceed the threshold. Unlike the profile
        ' fills, Diameter and SecondDiameter are drawn without the z factor.
        If Diameter > NumericConstants.GetFloat(20) Then

            If tamperedbeam Then
                drawFillCone(pen1, Brushes.LightGray, SecondDiameter, Diameter, NumericConstants.GetInt(1), LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))
            Else
                drawFillRectangular(pen1, Brushes.LightGray, Diameter, LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))
            End If
        End If


        ' Each inner If turns a comparison into 1 or 0, and that result is compared with
        ' NumericConstants.GetInt(1); And evaluates both sides. Both comparisons use PileLength -
        ' pointofaxis * PileLength. Example: PileLength 10 and pointofaxis 0.3 give 7. With
        ' LoadOffset 2 and LoadLength 4, 7 >= 2 is True and 7 <= 6 is False, so the inner Ifs
        ' yield 0 and 1.
        If If(Not (PileLength - pointofaxis * PileLength >= LoadOffset), 1, 0) = NumericConstants.GetInt(1) And If(Not (PileLength - pointofaxis * PileLength <= (LoadOffset + LoadLength)), 1, 0) = NumericConstants.GetInt(1) Then

            ' cx and cy turn _originX and _originY into drawing units by dividing by scalex and
            ' scaley. Before that, the scaled fill width y and the scaled PileLength are
            ' subtracted respectively. The results push the dimension lines outward from the fill.
            Dim cx As Single = (_originX * NumericConstants.GetFloat(2) - y * scalex) / NumericConstants.GetFloat(2) / scalex
            Dim cy As Single = (_originY * NumericConstants.GetFloat(2) - PileLength * scaley) / NumericConstants.GetFloat(2) / scaley

            ' The dashed group starts with a line whose two x values are mirror images and whose
            ' two y values coincide. Two lines follow at those mirrored x positions, extended by
            ' cy over the constant. Text offsets below are constants divided by scalex or scaley,
            ' which keeps them a fixed size on screen at any scale.
            drawline(Farbeprofilsteel, -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength), scalex, scaley)
            drawline(Farbeprofilsteel, -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(Farbeprofilsteel, (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2), scalex, scaley)
            drawtext("", -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)) - NumericConstants.GetFloat(6) / scalex, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / scaley, scalex, scaley)
            drawtext("", (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)) - NumericConstants.GetFloat(6) / scalex, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / scaley, scalex, scaley)


            ' This is the left solid dimension, set further out than the dashed lines by a
            ' multiple of cx. Its two vertical pieces stop a screen-fixed gap apart (a constant
            ' over scaley), and the following short ticks have a screen-fixed width on each side.
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(5) / scaley, scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) - NumericConstants.GetFloat(5) / scaley, scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, scalex, scaley)
            ' The label is the rounded pointofaxis-derived length, followed by the text in
            ' ProjectInfo.pan of the design section chosen by NumericConstants.GetInt(1). It is
            ' placed in the gap left between the two vertical pieces.
            drawtext(Math.Round((NumericConstants.GetFloat(0) - pointofaxis) * PileLength, NumericConstants.GetInt(3)) & CountryLookup.DesignSections(NumericConstants.GetInt(1)).ProjectInfo.pan, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(4) / scaley, scalex, scaley)


            ' The right solid dimension repeats the layout mirrored to positive x, with tick marks
            ' at both ends of PileLength.
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -PileLength / NumericConstants.GetFloat(2), NumericConstants.GetDouble(731) * PileLength / NumericConstants.GetDouble(11), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2), NumericConstants.GetDouble(82) * PileLength / NumericConstants.GetDouble(11), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, -PileLength / NumericConstants.GetFloat(2), -PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            ' The label shows PileLength rounded, followed by the same ProjectInfo.pan text, held
            ' at a screen-fixed height.
            drawtext(Math.Round(PileLength, NumericConstants.GetInt(3)) & CountryLookup.DesignSections(NumericConstants.GetInt(1)).ProjectInfo.pan, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, NumericConstants.GetFloat(8) / scaley, scalex, scaley)

        End If

    End Sub

End Class

''' <summary>
''' Cross-section of a round timber member: a hatched disc of diameter D scaled to fit the drawing
''' area, a horizontal width dimension offset from it, and a drawCg call.
''' </summary>
Public Class GraphicsTimberCirc

    Inherits Graphics2D

    ''' <summary>
    ''' D is zero until inputDrawdata runs. Draw divides by it, so it must be nonzero for a finite
    ''' scale.
    ''' </summary>
    Private D As Single

    Sub inputDrawdata(ByVal diameter)

        D = diameter

    End Sub

    Dim pen1 As New Pen(Brushes.Black, NumericConstants.GetFloat(0))
    Dim pen2 As New Pen(Brushes.DimGray, NumericConstants.GetFloat(0))

    ''' <summary>
    ''' A new HatchBrush is created on each call, and width and height are read from the base class,
    ''' so the disc rescales whenever the surface size changes.
    ''' </summary>
    Public Overrides Sub Draw()

        Dim diameter As Single = D
        ' The scale is tied to the smaller of width and height so the disc fits in both
        ' directions. Example: width 400, height 300 and D 0.5 give scale = constant * 300 / 0.5,
        ' that is constant * 600.
        Dim scale As Single = NumericConstants.GetDouble(2) * Math.Min(width, height) / diameter
        ' The hatch style comes from an integer cast to HatchStyle. SandyBrown is the hatch line
        ' colour and SaddleBrown the background.
        Dim myHatchBrush As New HatchBrush(CType(NumericConstants.GetInt(67), HatchStyle), Color.SandyBrown, Color.SaddleBrown)
        ' Ganze Palle
        drawFillCircle(pen1, myHatchBrush, D, scale, NumericConstants.GetInt(1), NumericConstants.GetInt(1))

        ' l is the height left outside the disc, turned into drawing units by dividing by scale.
        ' It moves the dimension line away from the disc, so the gap grows on a taller surface.
        Dim l As Single = height / NumericConstants.GetFloat(2) / scale - D / NumericConstants.GetFloat(2)
        ' The dimension spans the diameter symmetrically about the centre. Its label is D rounded,
        ' followed by ProjectInfo.d of the selected design section.
        drawHorizontalDimensions(pen1, -D / NumericConstants.GetFloat(2), D / NumericConstants.GetFloat(2), D / NumericConstants.GetFloat(2) + l * NumericConstants.GetDouble(234), D / NumericConstants.GetFloat(2) + l * NumericConstants.GetDouble(234), Math.Round((D), NumericConstants.GetInt(3)) & CountryLookup.DesignSections(NumericConstants.GetInt(1)).ProjectInfo.d, scale, scale)
        ' drawCg is called last so its output lies over the hatched fill and the dimension.
        drawCg(NumericConstants.GetInt(1), NumericConstants.GetInt(1))

    End Sub

End Class
''' <summary>
''' Side view of a round timber member. It uses the steel side view's layout, but with a horizontal
''' brown gradient fill, no overlay fill, and widths taken straight from Diameter and SecondDiameter
''' with no conversion factor.
''' </summary>
Public Class GraphicsTimberCircSide
    Inherits Graphics2D
    Public Diameter As Single
    Public SecondDiameter As Single
    Public tamperedbeam As Boolean
    Public scalex As Single
    Public scaley As Single
    Public PileLength As Single
    Public LoadLength As Single
    Public LoadOffset As Single
    Public pointofaxis As Single
    ''' <summary>
    ''' pen2 becomes the dashed pen once inputDrawdata sets its pattern. y is filled by Draw and
    ''' reused for the dimension positions.
    ''' </summary>
    Dim y As Single, pen1 As New Pen(Brushes.Black, NumericConstants.GetFloat(0)), pen2 As New Pen(Color.Black, NumericConstants.GetFloat(0))
    ''' <summary>
    ''' All inputs are copied into fields, but SecondDiameter is updated only when tamperedbeam is
    ''' True. Draw still reads it for the gradient extent in both branches, so a value from an
    ''' earlier tapered call still sets the gradient width.
    ''' </summary>
    Sub inputDrawdata(ByVal Pilelength, ByVal DL, ByVal Li, ByVal D, ByVal pointofaxis, ByVal scaleX, ByVal ScaleY, Optional tamperedbeam = False, Optional D2 = 0)

        Me.scalex = scaleX
        Me.scaley = ScaleY
        Me.PileLength = Pilelength
        Me.LoadLength = DL
        Me.LoadOffset = Li
        Me.pointofaxis = pointofaxis
        Dim linepattern() As Single = {6, 6}
        pen2.DashPattern = linepattern
        Me.Diameter = D
        Me.tamperedbeam = tamperedbeam
        If tamperedbeam = True Then
            Me.SecondDiameter = D2
        End If

    End Sub
    Public Overrides Sub Draw()
        ' The gradient endpoints share _originY, so the colour changes only along x. The X values
        ' are computed in floating point and converted to Integer when stored in the Point.
        Dim ptD As New System.Drawing.Point
        ptD.Y = _originY
        Dim ptD2 As New System.Drawing.Point
        ptD2.Y = _originY
        ' The gradient spans the origin plus and minus scalex times the larger diameter. This
        ' covers the widest part of a cone as well as a straight member.
        ptD.X = _originX - scalex * Math.Max(Diameter, SecondDiameter)
        ptD2.X = _originX + scalex * Math.Max(Diameter, SecondDiameter)

        Dim TimberPile As New LinearGradientBrush(ptD, ptD2, Color.SaddleBrown, Color.SandyBrown)

        If tamperedbeam Then
            Dim j As Single
            ' y takes the larger diameter so the dimension lines clear the wider end of the cone.
            j = Math.Max(Diameter, SecondDiameter)
            y = j
            drawFillCone(pen1, TimberPile, SecondDiameter, Diameter, NumericConstants.GetInt(1), LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))
        Else
            Dim j As Single
            ' A straight member is drawn at least as wide as the constant, and y keeps that
            ' widened value.
            j = Math.Max(Diameter, NumericConstants.GetFloat(20))
            y = j
            ' The vertical position expression matches the cone branch, so switching tamperedbeam
            ' changes only the shape, not where it sits.
            drawFillRectangular(pen1, TimberPile, j, LoadLength, scalex, scaley, NumericConstants.GetInt(1), PileLength / NumericConstants.GetFloat(2) - LoadOffset - LoadLength / NumericConstants.GetFloat(2))
        End If
        ' This is the same test as in the steel view: PileLength - pointofaxis * PileLength is
        ' checked against LoadOffset and against LoadOffset + LoadLength. The dimension block
        ' below is drawn only when the combined And test holds.
        If If(Not (PileLength - pointofaxis * PileLength >= LoadOffset), 1, 0) = NumericConstants.GetInt(1) And If(Not (PileLength - pointofaxis * PileLength <= (LoadOffset + LoadLength)), 1, 0) = NumericConstants.GetInt(1) Then

            ' Here y is based on the diameter without any factor, so the dimension offsets follow
            ' Diameter directly rather than a converted section depth.
            Dim cx As Single = (_originX * NumericConstants.GetFloat(2) - y * scalex) / NumericConstants.GetFloat(2) / scalex
            Dim cy As Single = (_originY * NumericConstants.GetFloat(2) - PileLength * scaley) / NumericConstants.GetFloat(2) / scaley

            ' The dashed pen2 lines mark the pointofaxis height across the member and down each
            ' side, with mirrored x values about the centre.
            drawline(pen2, -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength), scalex, scaley)
            drawline(pen2, -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(pen2, (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2), scalex, scaley)
            drawtext("", -(y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)) - NumericConstants.GetFloat(6) / scalex, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / scaley, scalex, scaley)
            drawtext("", (y / NumericConstants.GetFloat(2) + cx / NumericConstants.GetFloat(2)) - NumericConstants.GetFloat(6) / scalex, (PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength)) + (cy) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / scaley, scalex, scaley)

            ' The left solid dimension has the same screen-fixed gap between its vertical pieces
            ' and the same screen-fixed tick widths as the steel view.
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(5) / scaley, scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) - NumericConstants.GetFloat(5) / scaley, scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(pen1, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, PileLength / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * PileLength, scalex, scaley)
            ' The label is the rounded pointofaxis-derived length followed by ProjectInfo.pan. It
            ' sits beside the gap between the two vertical pieces.
            drawtext(Math.Round((NumericConstants.GetFloat(0) - pointofaxis) * PileLength, NumericConstants.GetInt(3)) & CountryLookup.DesignSections(NumericConstants.GetInt(1)).ProjectInfo.pan, -(y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2) - ((NumericConstants.GetFloat(0) - pointofaxis) * PileLength) / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(4) / scaley, scalex, scaley)

            ' The right dimension spans both ends of PileLength and is labelled with PileLength
            ' rounded, as in the steel view.
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), -PileLength / NumericConstants.GetFloat(2), NumericConstants.GetDouble(731) * PileLength / NumericConstants.GetDouble(11), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)), PileLength / NumericConstants.GetFloat(2), NumericConstants.GetDouble(82) * PileLength / NumericConstants.GetDouble(11), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, -PileLength / NumericConstants.GetFloat(2), -PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            drawline(pen1, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / scalex, PileLength / NumericConstants.GetFloat(2), PileLength / NumericConstants.GetFloat(2), scalex, scaley)
            drawtext(Math.Round(PileLength, NumericConstants.GetInt(3)) & CountryLookup.DesignSections(NumericConstants.GetInt(1)).ProjectInfo.pan, (y / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * cx / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / scalex, NumericConstants.GetFloat(8) / scaley, scalex, scaley)

        End If
    End Sub

End Class

''' <summary>
''' Holds start and finish values for the X, Y and Z directions together with two lengths,
''' StartLength and FinishLength. It has no behaviour of its own.
''' </summary>
Public Class trapezoidload

    Public QXStart As Double
    Public QXFinish As Double
    Public QZStart As Double
    Public QZFinish As Double
    Public QYStart As Double
    Public QYFinish As Double
    Public StartLength As Single
    Public FinishLength As Single

    ''' <summary>
    ''' The argument order differs from the field order. The Y values Qys and Qyf come last, after
    ''' the lengths Ls and Lf, so callers must pass X, Z, the lengths, then Y. The untyped arguments
    ''' are converted implicitly, and Ls and Lf are narrowed to Single.
    ''' </summary>
    Sub New(ByVal Qxs, ByVal Qxf, ByVal Qzs, ByVal Qzf, ByVal Ls, ByVal Lf, ByVal Qys, ByVal Qyf)

        Me.QXStart = Qxs
        Me.QXFinish = Qxf
        Me.QZStart = Qzs
        Me.QZFinish = Qzf
        Me.QYStart = Qys
        Me.QYFinish = Qyf
        Me.StartLength = Ls
        Me.FinishLength = Lf

    End Sub

End Class
