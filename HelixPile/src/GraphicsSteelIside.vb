''' <summary>
''' Draws a side view of one segment of a steel I-section pile, with optional grout and outer
''' casing, and marks the load axis when it falls inside the segment. The fields are public, but
''' inputDrawdata also derives the private width y used by the axis drawing, so it should run before
''' Draw. Draw paints the steel profile, then the grout, then the casing. Each is centred on x = 0
''' and spans depth li to li + DL, so each later fill covers the earlier ones where they overlap.
''' </summary>
Public Class GraphicsSteelIside
    Inherits Graphics2D

    Public SteelIdI As Integer
    Public Hw As Single
    Public tw As Single
    Public tf As Single
    Public bf As Single
    Public StrongAxis As Boolean
    Public HasGrouting As Boolean
    Public D As Single
    Public hc As Single
    Public hasReinforcement As Boolean
    Public Nlong As Single
    Public Dlong As Single
    Public Nbundle As Single
    Public externalcasing As Boolean = True
    Public tfex As Single
    Public Dex As Single
    Public scalex As Single
    Public scaley As Single
    Public L As Single
    Public DL As Single
    Public li As Single
    Public pointofaxis As Single
    Private y As Single
    Private Pbrfloor As New Pen(Brushes.Black, 1.7)
    Private Pbr As New Pen(Color.Black, 1.7)
    Sub New()
        MyBase.New()

        ' The constructor replaces both pens and gives Pbr a 5-on, 5-off dash for the axis lines.
        Pbr = New Pen(Brushes.Black, 1.7)
        Pbrfloor = New Pen(Color.Black, 1.7)
        Dim dashValues As Single() = {5, 5}

        Pbr.DashPattern = dashValues

    End Sub
    ''' <summary>
    ''' Grout D is kept only when hasgrouting is set, and tfex and Dex only when externalcasing is
    ''' set; otherwise they keep their earlier values, which start at zero.
    ''' </summary>
    Public Overloads Sub inputDrawdata(ByVal Pilelength, ByVal DL, ByVal Li, ByVal pointofaxis, ByVal Hw, ByVal tw, ByVal bf, ByVal tf, ByVal strongaxis, ByVal hasgrouting, ByVal D, ByVal externalcasing, ByVal tfex, ByVal dex, ByVal scaleX, ByVal ScaleY)

        Me.scalex = scaleX
        Me.scaley = ScaleY
        L = Pilelength
        Me.DL = DL
        Me.li = Li
        Me.pointofaxis = pointofaxis
        Dim dashValues As Single() = {5, 5}
        Pbr.DashPattern = dashValues
        Me.Hw = Hw
        Me.tw = tw
        Me.bf = bf
        Me.tf = tf
        Me.StrongAxis = strongaxis
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            Me.D = D
            Me.hc = hc

        End If
        Me.externalcasing = externalcasing
        If externalcasing Then

            Me.tfex = tfex
            Me.Dex = dex
        End If

        ' y is the widest element in this view: Hw + 2*tf on the strong axis or bf on the weak
        ' axis, compared with grout D and casing Dex. Hw 200, tf 10, D 300 and Dex 0 give 300.
        If strongaxis Then
            y = Math.Max(Me.D, Math.Max(Me.Hw + 2 * Me.tf, Me.Dex))
        Else
            y = Math.Max(Me.D, Math.Max(Me.bf, Me.Dex))
        End If



    End Sub

    Public Overrides Sub Draw()
        If StrongAxis = True Then
            ' The strong axis shows the flanges edge-on: two tf-thick strips centred at ±(Hw/2 +
            ' tf/2) around an Hw-wide band, Hw + 2*tf in all.
            drawFillRectangular(Pbrfloor, Brushes.Gray, tf, DL, scalex, scaley, -Hw / 2 - tf / 2, L / 2 - li - DL / 2)
            drawFillRectangular(Pbrfloor, Brushes.Gray, Hw, DL, scalex, scaley, 0, L / 2 - li - DL / 2)
            drawFillRectangular(Pbrfloor, Brushes.Gray, tf, DL, scalex, scaley, Hw / 2 + tf / 2, L / 2 - li - DL / 2)

        Else
            ' The weak axis shows the flange face as one bf-wide strip.
            drawFillRectangular(Pbrfloor, Brushes.Gray, bf, DL, scalex, scaley, 0, L / 2 - li - DL / 2)

        End If


        ' Grout needs D above 20 and is painted over the steel in light gray.
        If D > 20 And HasGrouting = True Then
            drawFillRectangular(Pbrfloor, Brushes.LightGray, D, DL, scalex, scaley, 0, L / 2 - li - DL / 2)

        End If
        ' The casing needs tfex above 20 and draws a Dex-wide strip over both the steel and the
        ' grout.
        If tfex > 20 And externalcasing = True Then

            drawFillRectangular(Pbrfloor, Brushes.Gray, Dex, DL, scalex, scaley, 0, L / 2 - li - DL / 2)
        End If

        ''''''''''''''''''''''''''DRAWING OF LOAD POINT'''''''''''''''''''''''''''''''
        If (L - pointofaxis * L >= li) And (L - pointofaxis * L <= li + DL) Then
            ' The same spacing rule as the concrete side view, but based on the widest element y,
            ' so the axis lines clear any grout or casing.
            Dim dxF As Single = (_originX * 2.0F - y * scalex) / 2 / scalex  ' Calcolo differenza massima in X
            Dim dyF As Single = (_originY * 2.0F - L * scaley) / 2 / scaley
            'PILE AXES
            drawline(Pbr, -y / 2 - dxF / 2, y / 2 + dxF / 2, -L / 2 + pointofaxis * L, -L / 2 + pointofaxis * L, scalex, scaley)
            drawline(Pbr, -y / 2 - dxF / 2, -y / 2 - dxF / 2, -L / 2 + pointofaxis * L, -L / 2 + pointofaxis * L + dyF / 2, scalex, scaley)
            drawline(Pbr, y / 2 + dxF / 2, y / 2 + dxF / 2, -L / 2 + pointofaxis * L, -L / 2 + pointofaxis * L + dyF / 2, scalex, scaley)
            drawtext("AY", -y / 2 - dxF / 2 - 6 / scalex, -L / 2 + pointofaxis * L + dyF / 2 + 8 / scaley, scalex, scaley)
            drawtext("AX", (y / 2 + dxF / 2 - 6 / scalex), -L / 2 + pointofaxis * L + dyF / 2 + 8 / scaley, scalex, scaley)

        End If

    End Sub

End Class
