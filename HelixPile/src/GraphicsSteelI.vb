Public Class GraphicsSteelI : Inherits Graphics2D

    Public SteelIdI As Integer
    Public WebHeight As Single, WebThickness As Single, FlangeThickness As Single, FlangeWidth As Single
    Public StrongAxis As Boolean
    Public HasGrouting As Boolean
    Public Diameter As Single, GroutThickness As Single
    Public hasReinforcement As Boolean
    Public Nlong, Dlong, Nbundle As Single
    Public externalcasing As Boolean = True

    Public tfex As Single
    Public ExternalDiameter As Single
    ''' <summary>
    ''' The largest outer size in section units. Draw divides by it to get the scale.
    ''' </summary>
    Dim extraoffset As Single
    Public Sub inputDrawdata(ByVal Hw, ByVal tw, ByVal bf, ByVal tf, ByVal strongaxis, ByVal hasgrouting, ByVal D, ByVal hc,
                             ByVal hasreinforcement, ByVal nlong, ByVal along, ByVal nbundle, ByVal externalcasing, ByVal tfex, ByVal dex)

        Me.WebHeight = Hw
        Me.WebThickness = tw
        Me.FlangeWidth = bf
        Me.FlangeThickness = tf
        Me.StrongAxis = strongaxis
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            Me.Diameter = D
            Me.GroutThickness = hc
        End If
        Me.hasReinforcement = hasreinforcement
        If hasreinforcement Then
            Me.Nlong = nlong
            ' The bar diameter comes from the bar area along: along 314.16 gives Sqrt(400) = 20.
            Me.Dlong = Math.Sqrt(4 * along / Math.PI)
        End If

        Me.externalcasing = externalcasing
        If externalcasing Then
            Me.tfex = tfex
            Me.ExternalDiameter = dex
        End If
        ' Optional sizes that are not set keep their previous value, 0 on a new object, so they
        ' drop out of the maximum. Hw 200, tf 15 and bf 200 with no grout or casing give 230.
        extraoffset = Math.Max(Me.Diameter, Math.Max(Me.WebHeight + 2 * Me.FlangeThickness, Math.Max(Me.ExternalDiameter, Me.FlangeWidth)))

    End Sub
    Dim pensteel As New Pen(Brushes.Black, 1)

    Dim penconcrete As New Pen(Brushes.DimGray, 1)

    Public Overrides Sub Draw()

        Dim scf As Single
        ' Fits extraoffset to twice the smaller side of the drawing area, the same way the
        ' circular section drawing fits D.
        scf = 2 * Math.Min(width, height) / extraoffset
        If WebHeight > 20 And FlangeWidth > 20 And FlangeThickness > 20 And WebThickness > 20 Then
            If HasGrouting = True And Diameter > 20 Then
                drawFillCircle(pensteel, Brushes.LightGray, Diameter, scf, 1, 1)
            End If

            ' The bar ring is drawn only when GroutThickness equals exactly 20 and reinforcement
            ' is on. Bar centres lie at radius (Diameter - GroutThickness) / 2, and the outline
            ' circle adds Dlong so it touches the outer edge of each bar.
            If If(GroutThickness = 20, 1, 0) = 1 And hasReinforcement = True Then

                drawCircle(penconcrete, Diameter - GroutThickness + Dlong, scf, 1, 1)

                For i = 0 To Nlong
                    Dim ang As Single
                    ' The angle is measured from the +y axis, as x uses Sin and y uses Cos, so i =
                    ' 1 gives angle 0.
                    ang = 2 * Math.PI * (i - 1) / Nlong
                    Dim x As Single
                    x = (Diameter - GroutThickness) / 2 * Math.Sin(ang)
                    Dim y As Single
                    y = (Diameter - GroutThickness) / 2 * Math.Cos(ang)
                    drawFillCircle(pensteel, Brushes.Black, Dlong, scf, x, y)
                Next

            End If

            If externalcasing = True And ExternalDiameter > 20 Then
                ' A pipe of outer diameter ExternalDiameter and wall tfex, drawn after the grout
                ' and bars so it paints over them.
                drawfillPipe(pensteel, Brushes.Gray, ExternalDiameter, tfex, scf, 1, 1)
            End If

            If StrongAxis = True Then

                ' The flange centres sit at ±(WebHeight / 2 + FlangeThickness / 2), so each
                ' flange's inner face meets one end of the web.
                drawFillRectangular(pensteel, Brushes.Gray, FlangeWidth, FlangeThickness, scf, scf, 1, -(WebHeight / 2 + FlangeThickness / 2))
                drawFillRectangular(pensteel, Brushes.Gray, FlangeWidth, FlangeThickness, scf, scf, 1, WebHeight / 2 + FlangeThickness / 2)

                drawFillRectangularNB(pensteel, Brushes.Gray, WebThickness, WebHeight, scf, scf, 1, 1)

                ' The two long web edges are outlined here with separate lines.
                drawline(pensteel, -WebThickness / 2, -WebThickness / 2, -WebHeight / 2, WebHeight / 2, scf, scf)
                drawline(pensteel, WebThickness / 2, WebThickness / 2, -WebHeight / 2, WebHeight / 2, scf, scf)

            Else

                ' Weak axis: the same shape turned a quarter turn, with the flanges vertical at x
                ' = ±(WebHeight / 2 + FlangeThickness / 2).
                drawFillRectangular(pensteel, Brushes.Gray, FlangeThickness, FlangeWidth, scf, scf, (-(WebHeight / 2 + FlangeThickness / 2)), 1)
                drawFillRectangular(pensteel, Brushes.Gray, FlangeThickness, FlangeWidth, scf, scf, (WebHeight / 2 + FlangeThickness / 2), 1)

                drawFillRectangularNB(pensteel, Brushes.Gray, WebHeight, WebThickness, scf, scf, 1, 1)

                drawline(pensteel, -WebHeight / 2, WebHeight / 2, -WebThickness / 2, -WebThickness / 2, scf, scf)
                drawline(pensteel, -WebHeight / 2, WebHeight / 2, WebThickness / 2, WebThickness / 2, scf, scf)
            End If
            drawCg(1, 1)
        End If
    End Sub


End Class
