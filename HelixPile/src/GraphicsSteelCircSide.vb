' Draws one length of a circular steel pile in side view as member, grout and casing rectangles
' placed by StartOffset and SectionLength. If the pile's axis point lies within that length, a
' dashed marker with end ticks and Left/Right labels is added. inputDrawdata must run first to set
' the scales, the dash pattern and Dtotal.
Imports System.Drawing.Drawing2D


Public Class GraphicsSteelCircSide
    Inherits Graphics2D
    Public SteelIdI As Integer
    Public Dpipe As Single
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
    ''' <summary>
    ''' The pen is solid when built in New; inputDrawdata sets a 3-on, 3-off dash, counted in
    ''' multiples of the pen width.
    ''' </summary>
    Private penRebar As System.Drawing.Pen

    Public scalex As Single
    Public scaley As Single

    Public PileLength As Single
    Public SectionLength As Single
    Public StartOffset As Single
    Public pointofaxis As Single


    Public Sub New()
        penRebar = New System.Drawing.Pen(Color.Black, 1)
    End Sub


    Public Sub inputDrawdata(ByVal Pilelength, ByVal DL, ByVal Li, ByVal pointofaxis,
                             ByVal Dpipe, ByVal hasgrouting, ByVal D, ByVal externalcasing, ByVal tfex, ByVal dex,
                            ByVal scaleX, ByVal ScaleY)
        Me.scalex = scaleX
        Me.scaley = ScaleY
        Me.PileLength = Pilelength
        SectionLength = DL
        StartOffset = Li
        Me.pointofaxis = pointofaxis

        Dim dashValues() As Single = {3, 3}
        penRebar.DashPattern = dashValues

        Me.Dpipe = Dpipe
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            GroutDiameter = D
            Me.GroutThickness = GroutThickness
        End If

        Me.externalcasing = externalcasing
        If externalcasing Then
            Me.tfex = tfex
            ExternalDiameter = dex
        End If

        ' Widest of grout, member and casing; only the axis marker uses it.
        Dtotal = Math.Max(GroutDiameter, Math.Max(Me.Dpipe, ExternalDiameter))

    End Sub

    Public Overrides Sub Draw()

        ' The centre y places the edges at PileLength/2 − StartOffset and SectionLength below
        ' that: PileLength 10, StartOffset 2 and SectionLength 3 give centre 1.5, with edges at 3
        ' and 0.
        drawFillRectangular(penSoil, System.Drawing.Brushes.Gray, Dpipe, SectionLength, scalex, scaley, 0, (PileLength / 2 - StartOffset - SectionLength / 2))

        If GroutDiameter > 0 And HasGrouting Then
            drawFillRectangular(penSoil, System.Drawing.Brushes.LightGray, GroutDiameter, SectionLength, scalex, scaley, 0, (PileLength / 2 - StartOffset - SectionLength / 2))


        End If
        If tfex > 0 And externalcasing Then
            drawFillRectangular(penSoil, System.Drawing.Brushes.Gray, ExternalDiameter, SectionLength, scalex, scaley, 0, (PileLength / 2 - StartOffset - SectionLength / 2))

        End If

        ' The marker is drawn only when PileLength·(1 − pointofaxis) lies in [StartOffset,
        ' StartOffset + SectionLength], ends included: PileLength 10 and pointofaxis 0.7 give 3,
        ' which is inside [2, 5].
        If Not (PileLength - pointofaxis * PileLength < StartOffset) And Not (PileLength - pointofaxis * PileLength > StartOffset + SectionLength) Then

            ' Converts the pixel span 2·_originX minus the drawn width Dtotal·scalex to drawing
            ' units, halved: _originX 200, Dtotal 0.5 and scalex 400 give 0.25. dcy does the same
            ' with PileLength and scaley.
            Dim dcx As Single = (_originX * 2 - Dtotal * scalex) / 2 / scalex
            Dim dcy As Single = (_originY * 2 - PileLength * scaley) / 2 / scaley

            ' The line sits at y = −PileLength/2 + pointofaxis·PileLength, here 2, which is
            ' PileLength/2 minus the tested distance. It overhangs Dtotal by dcx/2 on each side,
            ' and the next two lines add ticks dcy/2 long.
            drawline(penRebar, -Dtotal / 2 - dcx / 2, Dtotal / 2 + dcx / 2, -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength, scalex, scaley)
            drawline(penRebar, -Dtotal / 2 - dcx / 2, -Dtotal / 2 - dcx / 2, -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength + dcy / 2, scalex, scaley)
            drawline(penRebar, Dtotal / 2 + dcx / 2, Dtotal / 2 + dcx / 2, -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength + dcy / 2, scalex, scaley)
            ' The label offsets 6 and 8 are divided by the scales, as dcx and dcy are.
            drawtext("Left", -Dtotal / 2 - dcx / 2 - 6 / scalex, -PileLength / 2 + pointofaxis * PileLength + dcy / 2 + 8 / scaley, scalex, scaley)
            drawtext("Right", Dtotal / 2 + dcx / 2 - 6 / scalex, -PileLength / 2 + pointofaxis * PileLength + dcy / 2 + 8 / scaley, scalex, scaley)

        End If
    End Sub


End Class
