Imports System.Drawing.Drawing2D

Partial Module CylinderDrawings
    Partial Public Class PileRenderer
        ''' <summary>
        ''' Pile holds the position, angles, lengths, plates and per-stage activity that every
        ''' drawing and stage method in this class reads. Draw projects its X and Z onto the screen.
        ''' </summary>
        Public Pile As New MOD_Helical.Helical_Pile
        ''' <summary>
        ''' Draw reads the stress colour and the ratio values from this object by stage index.
        ''' DeleteStage, InsertStage and the others do not resize it; Redim_ResultsNstages does
        ''' that.
        ''' </summary>
        Public Results As New MOD_HelicalPileResults.HelicalPileResults 'dim the element for analysis results from analysis
        ''' <summary>
        ''' This load group is kept in step with Pile's stages by AddStage, DeleteStage, InsertStage
        ''' and CopyStage, and it is duplicated by Copy and converted by ModifyUnits.
        ''' </summary>
        Public MyLoads As New Loads.LoadGroup
        ''' <summary>
        ''' Copy duplicates the Segments and StageSegments lists of this object item by item.
        ''' </summary>
        Public Calculation As New SummaryTableBuilder.LoadCalculator 'store list of  foundation distributed load object definitions
        ''' <summary>
        ''' The stage, copy and unit methods of this class work on MyLoads and never touch this
        ''' second group.
        ''' </summary>
        Public Loads As New Loads.LoadGroup

        Private _cachedObjects As New List(Of HelixPile.GraphicsObjectInt)
        Public GraphicsObjects As New List(Of HelixPile.GraphicsObjectInt)

        ''' <summary>
        ''' These accessors read straight from Pile with no caching, so editing Pile or swapping it
        ''' out changes their results at once.
        ''' </summary>
        Function ZCoordinate() As Double
            ZCoordinate = Pile.Z
        End Function
        Function XCoordinate() As Double
            XCoordinate = Pile.X
        End Function
        Function YCoordinate()
            YCoordinate = Pile.Y
        End Function
        Function Angle() As Double
            Angle = Pile.Angle
        End Function
        Function AnglePlan() As Double
            AnglePlan = Pile.AnglePlan
        End Function

        Function Lfix() As Double
            Lfix = Pile.Lfix
        End Function
        Function Lfree() As Double
            Lfree = Pile.Lfree
        End Function

        ''' <summary>
        ''' Draws one pile for one stage in layers: grout, embedded shaft, external section, fins,
        ''' helix plates, header plate, upper shaft, then a ratio label. Each later layer paints
        ''' over the earlier ones. Grout, shaft bodies, fins and the label appear only when
        ''' Pile.IsActive(stage). Helix plates and the header plate are drawn for every stage, in
        ''' the pen colour that stage leaves.
        ''' </summary>
        Sub Draw(ByRef gr As Graphics, ByVal anchor As MOD_Helical.Helical_Anchor, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef settings As GraphDrawing2.GraphSettings,
                 info As ProjectInfoHelper.ProjectInfo2, ByRef useAlpha As Boolean, ByRef alpha As Integer, ByRef showStress As Boolean, ByRef colorMode As Integer, ByRef textFont As Font,
                Optional ByRef drawHeader As Boolean = False, Optional ByRef headerOffset As Double = 0, Optional ByRef headerWidth As Double = 0, Optional ByRef headerThickness As Double = 0)
            'helix pile drawing subroutine

            Dim kk As New Pen(Color.DimGray), lk As Integer
            Dim mk As New SolidBrush(Color.Black)
            Dim nk As Double = settings.XScale, ok As Double = settings.YScale
            Dim pk, qk, rk As Integer, sk, tk As Double
            Dim freeX, freeY, toeX, toeY As Integer
            Dim uk, vk As Single, xk As Double
            Dim bl, cl, el As String

            ' xk is a cosine of the plan angle. It scales every horizontal offset along the shaft
            ' and the vertical part of every edge offset, so a pile turned in plan looks shorter
            ' in this view.
            xk = Math.Cos(AnglePlan() / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))

            ' Each axis gets a sign factor and a reference bound. A reversed X axis measures from
            ' Xmax with factor -1, so larger X lands further left. DrawCurve flips the vertical
            ' axis the same way, measuring from Ymax.
            If Not settings.ReverseXAxis Then
                qk = BinaryResources.GetInt(0)
                sk = settings.Xmin
            Else
                qk = -1
                sk = settings.Xmax
            End If
            If Not settings.DrawCurve Then
                rk = BinaryResources.GetInt(0)
                tk = settings.Ymin
            Else
                rk = -1
                tk = settings.Ymax
            End If
            ' Head point on screen. For example, originX 50, Pile.X 3, reversed axis with Xmax 10
            ' and XScale 20 gives 50 + (3 - 10) * (-1) * 20 = 190. Assigning to an Integer rounds
            ' the pixel value.
            lk = originX + (Pile.X - sk) * qk * nk
            pk = originY + (Pile.Z - tk) * rk * ok

            'in case we draw header plate
            If drawHeader = True Then
                Dim a1 As Double
                a1 = headerOffset * info.Span
                ' With a header plate, the head point moves along the shaft by headerOffset *
                ' info.Span. The X term is subtracted, as for the free and toe points, but the Z
                ' term is added. DrawHeaderPlate uses the same offset formula, so the plate sits
                ' on this shifted head.
                lk = originX + (Pile.X - a1 * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
                pk = originY + (Pile.Z + a1 * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok
            End If

            ' Point at distance Lfree along the shaft from (X, Z), in the same projection as the
            ' head.
            freeX = originX + (Pile.X - (Pile.Lfree) * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
            freeY = originY + (Pile.Z - (Pile.Lfree) * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok

            ' Toe point at Lfree + Lfix along the shaft. It is the lower end of the embedded body
            ' and the anchor for the ratio label.
            toeX = originX + (Pile.X - (Pile.Lfree + Pile.Lfix) * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
            toeY = originY + (Pile.Z - (Pile.Lfree + Pile.Lfix) * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok

            ' Default dashed grey pen. It is only replaced inside the active-stage block, so
            ' inactive stages draw their plates with it.
            kk.Color = Color.DimGray
            kk.DashStyle = BinaryResources.GetInt(0)
            kk.Width = BinaryResources.GetFloat(4)

            Dim gb As LinearGradientBrush
            Dim tl, kl, ul, jl, rl, sl As PointF

            ' fl is the shaft width in pixels: anchor diameter times Span times XScale, with a
            ' floor from Math.Max so a very thin shaft still shows.
            Dim fl As Integer = Math.Max(anchor.Dp * info.Span * nk, BinaryResources.GetDouble(11))
            Dim gl As Integer = Pile.ShaftGroutDiameter * info.Span * nk
            Dim hl As New GraphicsPath

            ' The external RC branch changes il. Later, il picks whether the upper outline starts
            ' at rcl/rcr, which are only set in that branch, or at rl/sl at the head.
            Dim il As Boolean = CBool(BinaryResources.GetInt(1))
            Dim rcl, rcr As PointF, ml As Pen, ol, ql, nl, pl, extX, extY As Integer
            Dim extL, extR, extHeadL, extHeadR As PointF, finIndex As Integer
            Dim wl As PileFinModule.PileFinConfiguration, xl As Pen, yl, zl, am, bm As Double, cm As SolidBrush
            Dim dm, fm As Double, gm As Integer, im As List(Of SlabReinforcement.SlabPoint)
            Dim jm, km As Double, lm As GraphicsPath

            ' Everything up to the matching End If draws only when the pile is active in this
            ' stage.
            If Pile.IsActive(stage) Then

                kk.DashStyle = BinaryResources.GetInt(1)
                kk.Color = Color.Black
                kk.Width = BinaryResources.GetFloat(2)
                ' The pen is made at least as wide as the grout diameter on screen and as the
                ' shaft width plus a margin. This lets the grout line show around the shaft body
                ' drawn over it.
                kk.Width = Math.Max(Math.Max(kk.Width, Pile.ShaftGroutDiameter * info.Span * nk), fl + BinaryResources.GetInt(3))


                If useAlpha Then kk.Color = Color.FromArgb(alpha, kk.Color.R, kk.Color.G, kk.Color.B)
                'Draw grout if any
                If Pile.ShaftIsGrouted Then

                    ' The grout line reaches from the toe, or from the shortened grout end, up to
                    ' the free point. It is drawn before the shaft polygons so they cover its
                    ' middle.
                    ml = New Pen(Color.Gray, kk.Width) : If useAlpha Then ml.Color = Color.FromArgb(alpha, ml.Color.R, ml.Color.G, ml.Color.B)

                    ol = toeX
                    ql = toeY
                    If Pile.ShaftGroutLimitLength Then
                        ' A limited grout length ends ShaftGrout_Offset short of the toe. Math.Max
                        ' clamps that distance from below by a resource value.
                        ol = originX + (Pile.X - Math.Max(Pile.Lfree + Pile.Lfix - Pile.ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
                        ql = originY + (Pile.Z - Math.Max(Pile.Lfree + Pile.Lfix - Pile.ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok
                    End If
                    gr.DrawLine(ml, ol, ql, freeX, freeY)

                End If

                ' Edge points at head, free point and toe sit on either side of the axis, offset
                ' by fl divided by a resource value. Sine goes into X and cosine into Y,
                ' perpendicular to the axis direction, and the Y part is also scaled by xk.
                rl.X = lk - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                rl.Y = pk - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                sl.X = lk + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                sl.Y = pk + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                tl.X = freeX - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                tl.Y = freeY - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                ul.X = freeX + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                ul.Y = freeY + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                kl.X = toeX - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                kl.Y = toeY - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                jl.X = toeX + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                jl.Y = toeY + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk

                If (anchor.HasExternalRC = True) And Pile.LrcONLY > BinaryResources.GetDouble(8) Then
                    'has external rc portion
                    il = CBool(BinaryResources.GetInt(0))
                    ' End of the external RC portion, at LrcONLY along the shaft. Its two edge
                    ' points become the top of the upper shaft outline at the end of Draw.
                    nl = originX + (Pile.X - Pile.LrcONLY * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
                    pl = originY + (Pile.Z - Pile.LrcONLY * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok

                    rcl.X = nl - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    rcl.Y = pl - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                    rcr.X = nl + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    rcr.Y = pl + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk

                End If


                ' Embedded body polygon from the free point to the toe. Its gradient runs across
                ' the shaft width, from edge tl to edge ul.
                hl.AddLine(tl, ul)
                hl.AddLine(ul, jl)
                hl.AddLine(jl, kl)
                hl.CloseFigure()
                ' gb is reused at the end of Draw to fill the upper shaft. If the external pipe
                ' branch below replaces it, the upper shaft gets that pipe gradient instead.
                gb = New LinearGradientBrush(tl, ul, Color.DarkGray, Color.White)
                gr.FillPath(gb, hl)
                gr.DrawPath(Pens.DarkGray, hl)


                ' An external pipe or RC section is drawn from the head down to Lexternal, at its
                ' own diameter, over the body drawn above.
                If (anchor.HasExternalPipe = True) Or (anchor.HasExternalRC = True) Then
                    'external pile section
                    If anchor.HasExternalPipe Then
                        ' fl is reassigned here to the external diameter. The shaft edge points
                        ' were already computed with the anchor diameter, so they are unaffected.
                        fl = Math.Max(anchor.ExternalPipe.Dp * info.Span * nk, BinaryResources.GetDouble(11))
                    Else
                        fl = Math.Max(anchor.RC.Height * info.Span * nk, BinaryResources.GetDouble(11))
                    End If

                    extX = originX + (Pile.X - Pile.Lexternal * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xk - sk) * qk * nk
                    extY = originY + (Pile.Z - Pile.Lexternal * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tk) * rk * ok

                    extHeadL.X = lk - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    extHeadL.Y = pk - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                    extHeadR.X = lk + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    extHeadR.Y = pk + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                    extL.X = extX - fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    extL.Y = extY - fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                    extR.X = extX + fl * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    extR.Y = extY + fl * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * xk
                    ' The same GraphicsPath is cleared and rebuilt for each polygon. The fill and
                    ' outline of the previous shape must be done before this reset.
                    hl.Reset()
                    hl.AddLine(extHeadL, extL)
                    hl.AddLine(extL, extR)
                    hl.AddLine(extR, extHeadR)
                    hl.CloseFigure()
                    ' A pipe gets a gradient brush that also replaces gb. An RC section gets a
                    ' solid grey fill.
                    If anchor.HasExternalPipe Then
                        gb = New LinearGradientBrush(extL, extR, Color.DarkGray, Color.LightGray)
                        gr.FillPath(gb, hl)
                    Else
                        'RC pipe section
                        gr.FillPath(New SolidBrush(Color.Gray), hl)
                    End If
                    gr.DrawPath(Pens.DarkGray, hl)

                End If
                'fins
                If anchor.HasFins Then
                    'get again the fins
                    finIndex = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                    ' ReturnIndexFromTag gives the fin configuration whose tag matches the
                    ' anchor's. Fins are drawn only when the index meets this lower bound.
                    If finIndex >= BinaryResources.GetInt(1) Then
                        wl = CountryLookup.Project3D.PileFinConfigs(finIndex)
                        xl = New Pen(kk.Color)
                        xl.Width = BinaryResources.GetFloat(0)


                        ' yl is the angular step between fins: a resource value divided by the
                        ' number of plates.
                        yl = BinaryResources.GetDouble(397) / (wl.NPLATES) ' "IncRad"
                        ' zl starts from a resource value plus one step plus the fin's own
                        ' THETA_DEG. The loop adds a step before each fin is generated.
                        zl = BinaryResources.GetDouble(397) + yl + GeometryHelpers.ToRadians(anchor.MyFin.THETA_DEG) 'start with the first fin from the top

                        ' am and bm pass the external section length and diameter to the node
                        ' generator. Both stay at the resource default when there is no external
                        ' section. When both external flags are set, the RC height wins because it
                        ' is assigned last.
                        am = BinaryResources.GetDouble(8)
                        bm = BinaryResources.GetDouble(8)
                        If (anchor.HasExternalPipe) Or (anchor.HasExternalRC) Then
                            am = Pile.Lexternal
                        End If

                        If (anchor.HasExternalPipe) Then bm = anchor.ExternalPipe.Dp
                        If (anchor.HasExternalRC) Then bm = anchor.RC.Height
                        cm = New SolidBrush(Color.DarkSlateGray)
                        If useAlpha Then cm.Color = Color.FromArgb(alpha, Color.DarkSlateGray)
                        ' dm is the shaft inclination. When the plan angle is not at its default,
                        ' it becomes Atan(Sin(dm) / (Cos(dm) * Cos(plan))). For example, Sin(dm) =
                        ' Cos(dm) with a plan cosine of 0.5 gives Atan(2), about 1.107.
                        dm = GeometryHelpers.ToRadians(Angle())

                        ' The rescale is skipped when the rounded cosine of dm equals this
                        ' resource value, and also when AnglePlan is at its default.
                        If Math.Round(Math.Cos(dm), BinaryResources.GetInt(15)) <> BinaryResources.GetDouble(9) Then
                            If AnglePlan() <> BinaryResources.GetDouble(8) Then
                                fm = Math.Cos(dm) * Math.Cos(GeometryHelpers.ToRadians(AnglePlan()))
                                dm = Math.Atan(Math.Sin(dm) / fm)
                            End If
                        End If

                        ' The loop runs for up to NPLATES fins. It stops early once the rounded
                        ' running angle zl drops below the resource bound.
                        For gm = BinaryResources.GetInt(0) To (wl.NPLATES) Step BinaryResources.GetInt(0)
                            zl = zl + yl 'get the fin rad dist
                            If Math.Round(zl, BinaryResources.GetInt(2)) < BinaryResources.GetDouble(10) Then
                                Exit For
                            End If
                            ' Each fin gets 3D node positions built from the external length and
                            ' diameter, plan-adjusted inclination, pile Z and X, fin offset,
                            ' anchor diameter, current fin angle and plan angle.
                            im = wl.GenerateDrawNodePositionsHelicalFull(am, bm, info, dm, ZCoordinate(), XCoordinate(), anchor.MyFin.Offset, anchor.Dp, zl, GeometryHelpers.ToRadians(AnglePlan()))
                            ' An empty node list draws nothing for that fin. Otherwise the nodes
                            ' are turned into a screen path with the same origin and settings as
                            ' the rest of the drawing.
                            If (im.Count > BinaryResources.GetInt(0)) Then
                                lm = GenerateGraphicsPathFromNode3D(im, originX, originY, settings)
                                gr.FillPath(cm, lm)
                                gr.DrawPath(xl, lm)
                            End If

                        Next gm

                    End If

                End If

                ' Leaving the active block, the pen is thinned by a resource amount. That width
                ' carries into the helix plates below.
                kk.Color = Color.LightGray : kk.Width = kk.Width - BinaryResources.GetFloat(2)
            End If


            If useAlpha Then kk.Color = Color.FromArgb(alpha, kk.Color.R, kk.Color.G, kk.Color.B)


            ' For an active stage the colour becomes black here, replacing the LightGray set
            ' above.
            If Pile.IsActive(stage) Then kk.Color = Color.Black 'activated
            Try
                ' With stress display on, Results supplies a stage colour instead. Any exception
                ' is swallowed, and the pen stays black.
                If showStress And Pile.IsActive(stage) Then kk.Color = Results.SupportStressColor(stage, BinaryResources.GetInt(3), colorMode)  'inplace of Pens.Red
            Catch ex As Exception
            End Try


            'Draw the helix vertical plates
            For gm = BinaryResources.GetInt(1) To (anchor.Nhelix - BinaryResources.GetInt(0)) Step BinaryResources.GetInt(0)
                ' Each helix plate draws itself with the shared pen, whatever the stage activity.
                ' Their order has no effect on one another.
                Pile.MyPlates(gm).Draw(stage, gr, Pile, originX, originY, settings, info, kk)
            Next

            If drawHeader Then
                ' The header plate is drawn after the helix plates, in the same pen and
                ' plan-cosine projection.
                DrawHeaderPlate(gr, stage, headerOffset, headerThickness, headerWidth, originX, originY, settings, kk, info, xk)
            End If



            kk.Width = Math.Max(BinaryResources.GetDouble(11), anchor.Dp * info.Span * nk) : kk.Color = Color.DimGray
            If Pile.IsActive(stage) Then
                kk.Color = Color.DarkGray
            End If
            If useAlpha Then kk.Color = Color.FromArgb(alpha, kk.Color.R, kk.Color.G, kk.Color.B)
            ' Upper shaft from the head (or the RC end) to the free point. It is drawn last, over
            ' plates and header. It is filled with gb, which exists only because this branch runs
            ' under the same IsActive check as the block that created it.
            If Pile.IsActive(stage) Then
                hl.Reset()
                If il Then
                    hl.AddLine(rcl, rcr)
                    hl.AddLine(rcr, ul)
                    hl.AddLine(ul, tl)
                    hl.CloseFigure()
                Else
                    hl.AddLine(rl, sl)
                    hl.AddLine(sl, ul)
                    hl.AddLine(ul, tl)
                    hl.CloseFigure()
                End If
                gr.FillPath(gb, hl)
                gr.DrawPath(Pens.DarkGray, hl)
            End If


            ' The ratio label needs an active stage, stress display and the mesh-lines flag all at
            ' once.
            If Pile.IsActive(stage) And showStress And UnitConversions.ShowMeshLines Then
                cl = Math.Round(Me.Results.StageRatioA(stage), BinaryResources.GetInt(2))
                ' By default the label uses the stage ratio. The metric flag replaces it with the
                ' GEO maximum, and the solving flag, checked last, wins with the envelope ratio.
                ' The same order applies to the second value below.
                If UnitConversions.IsMetric Then cl = Math.Round(Me.Results.StressCheckMaxGEO, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then cl = Math.Round(Me.Results.EnvelopeRatioA, BinaryResources.GetInt(2))


                cl = TextDecoder.Decode("", 62062) & cl
                el = Math.Round(Me.Results.StageRatioB(stage), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then el = Math.Round(Me.Results.StressCheckMaxSTR, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then el = Math.Round(Me.Results.EnvelopeRatioB, BinaryResources.GetInt(2))


                el = TextDecoder.Decode("", 61823) & el
                ' The label joins the two prefixed, rounded values with a decoded separator.
                bl = cl & TextDecoder.Decode("", 61408) & el
                jm = Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Abs(Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                km = BinaryResources.GetDouble(8)
                ' The label sits by the toe, shifted left by a fraction of its measured width and
                ' placed vertically from toeY using its measured height. Both measurements come
                ' from the same layout width.
                uk = toeX - gr.MeasureString(bl, textFont, BinaryResources.GetInt(41)).ToSize.Width * BinaryResources.GetDouble(17)
                vk = (toeY + BinaryResources.GetInt(290)) - BinaryResources.GetDouble(17) * gr.MeasureString(bl, textFont, BinaryResources.GetInt(41)).ToSize.Height
                gr.DrawString(bl, textFont, mk, uk, vk)

            End If


        End Sub


        'drawing subroutines
        Sub DrawHeaderPlate(ByRef gr As Graphics, ByRef stage As Integer, ByRef offset As Double, ByRef thickness As Double, ByRef width As Double, ByRef originX As Integer, ByRef originY As Integer,
                            ByRef settings As GraphDrawing2.GraphSettings, ByRef pen As Pen, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef planCos As Double)

            ' The header plate is built as a positioned plate of equal B and D, so it is square,
            ' and it draws itself like a helix plate.
            Dim P = New MOD_Helical.HelicPlatePositioned, c1 As Double = offset * info.Span

            P.B = width
            P.D = width
            P.T = thickness
            P.X = Pile.X - c1 * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planCos
            ' Z uses the same shifted head as Draw, plus a term in thickness * Span, so the
            ' plate's position depends on its thickness.
            P.Z = Pile.Z + c1 * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + thickness * info.Span / BinaryResources.GetDouble(11)
            P.Y = Pile.Y
            P.IsRectangular = BinaryResources.GetInt(0)

            P.Draw(stage, gr, Pile, originX, originY, settings, info, pen)

        End Sub

        ''' <summary>
        ''' Returns the external diameter for lengths within Lexternal and the anchor diameter below
        ''' it. Example: Lexternal 2.0, pipe Dp 0.3, anchor Dp 0.2 gives 0.3 at length 1.5 and 0.2
        ''' at length 3.0. RC is checked after the pipe, so it wins if both are set.
        ''' </summary>
        Function GetDrawDiameterHelicalAtLength(ByRef length As Double, ByRef anchor As MOD_Helical.Helical_Anchor) As Double
            'this is important for drawing a helical pile properly
            Dim c As Double = BinaryResources.GetDouble(8), Dp2 As Double = BinaryResources.GetDouble(8)
            If anchor.HasExternalPipe Then
                c = Pile.Lexternal
                Dp2 = anchor.ExternalPipe.Dp
            End If
            If anchor.HasExternalRC Then
                c = Pile.Lexternal
                Dp2 = anchor.RC.Height
            End If

            ' c still at its starting resource value means neither external branch ran. The anchor
            ' diameter then applies along the whole length.
            If c = BinaryResources.GetDouble(8) Then
                GetDrawDiameterHelicalAtLength = anchor.Dp
            Else
                If length <= c Then
                    'values lower than L1 correspond to the outer diameter ( the lower diameter)
                    GetDrawDiameterHelicalAtLength = Dp2
                Else
                    GetDrawDiameterHelicalAtLength = anchor.Dp
                End If
            End If
        End Function

        Function Nstages() As Integer
            ' The stage count comes from the upper bound of Pile's IsActive array in the dimension
            ' given by a resource index.
            Nstages = Pile.IsActive.GetUpperBound(BinaryResources.GetInt(1))
        End Function
        ''' <summary>
        ''' stage has no declared type and is passed by reference straight to Pile's IsActive.
        ''' </summary>
        Function IsActive(ByRef stage) As Boolean
            IsActive = Pile.IsActive(stage)
        End Function
        Function IsHelical() As Boolean
            IsHelical = Pile.IsHelical()
        End Function

        ''' <summary>
        ''' The pile is updated first, then the loads, then the distributed loads. A failure in
        ''' MyLoads is swallowed, but a failure in Calculation propagates to the caller.
        ''' </summary>
        Sub AddStage(ByRef a As Integer)

            Pile.AddStage(a)

            'add stage to Loads
            Try
                Me.MyLoads.AddStage()
            Catch ex As Exception
            End Try

            Me.Calculation.AddStage() 'also for distributed loads

        End Sub
        ''' <summary>
        ''' Only Pile receives both arguments. The loads and the distributed loads are given just a,
        ''' and each failure is swallowed on its own.
        ''' </summary>
        Sub DeleteStage(ByRef a As Integer, ByRef b As Integer)

            Pile.DeleteStage(a, b)

            'delete stage from Loads
            Try
                Me.MyLoads.DeleteStage(a)
            Catch ex As Exception
            End Try

            Try
                Me.Calculation.DeleteStage(a)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Unlike the other stage methods, this one does not change Pile. Only the two load holders
        ''' get the new stage, and the Nothing check guards Calculation.
        ''' </summary>
        Sub InsertStage(ByRef a As Integer)
            Try
                Me.MyLoads.InsertStage(a)
            Catch ex As Exception
            End Try

            'also update the distributed loads
            Try
                If Me.Calculation IsNot Nothing Then Me.Calculation.InsertStage(a)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Pile is copied unguarded. The load copies are each wrapped so that a failure in one does
        ''' not stop the other.
        ''' </summary>
        Sub CopyStage(ByVal a As Integer, ByVal b As Integer)
            Pile.CopyStage(a, b)

            'add stage to loads
            Try
                Me.MyLoads.CopyStage(a, b)
            Catch ex As Exception

            End Try


            Try
                If Me.Calculation IsNot Nothing Then Me.Calculation.CopyStage(a, b)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' P2 is passed ByRef, so when the caller passes Nothing it receives the new renderer
        ''' created here.
        ''' </summary>
        Sub Copy(ByRef P2 As PileRenderer, ByRef CheckNmin As Boolean, ByRef CopyStageStatus As Boolean)
            'this procedure just copies the results
            If P2 Is Nothing Then P2 = New PileRenderer 'to make sure it is defined
            ' CopySupport is called on this pile with this pile as source and P2's pile as target,
            ' along with the two copy flags.
            Pile.CopySupport(Pile, P2.Pile, CheckNmin, CopyStageStatus)

            'copy also the loads

            P2.MyLoads = New Loads.LoadGroup
            ' P2 gets a fresh load group before the copy, so it never shares a LoadGroup object
            ' with this renderer.
            MyLoads.CopyTo(P2.MyLoads)

            'copy also the Axial Limits if any
            P2.Calculation.Segments.Clear()
            ' P2's segment lists are cleared first, so repeated copies do not pile up entries.
            ' Each item is then added as the result of its copyme call.
            P2.Calculation.StageSegments.Clear()
            For i = BinaryResources.GetInt(1) To Me.Calculation.Segments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                P2.Calculation.Segments.Add(Me.Calculation.Segments(i).copyme)
            Next
            For i = BinaryResources.GetInt(1) To Me.Calculation.StageSegments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                P2.Calculation.StageSegments.Add(Me.Calculation.StageSegments(i).copyme)
            Next
        End Sub

        ''' <summary>
        ''' The pile, loads and distributed loads are converted in that order with the same units
        ''' object and rounding flag.
        ''' </summary>
        Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion, ByRef DoRound As Boolean, Optional ByRef DS As SummaryTableBuilder.DesignSection = Nothing)

            Pile.ModifyUnits(Utemp, DoRound)

            MyLoads.ModifyUnits(Utemp, DoRound)

            Calculation.ModifyUnits(Utemp, DoRound)

        End Sub

        ''' <summary>
        ''' Returns the upper bound of the plate array of the anchor entry at Pile.Index, plus a
        ''' resource count when the anchor has an external RC part. Non-helical piles return -1.
        ''' </summary>
        Function nPlates() As Integer

            If Pile.IsHelical Then
                If CountryLookup.HelicalAnchors(Pile.Index).HasExternalRC Then
                    nPlates = CountryLookup.HelicalAnchors(Pile.Index).MyPlates.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
                Else
                    nPlates = CountryLookup.HelicalAnchors(Pile.Index).MyPlates.GetUpperBound(BinaryResources.GetInt(1))
                End If
            Else
                nPlates = -1
            End If
        End Function
        ''' <summary>
        ''' Results is resized with the plate count from nPlates, so that count must match the
        ''' anchor's plates before this is called.
        ''' </summary>
        Sub Redim_ResultsNstages(ByRef a As Integer, ByRef b As Boolean)
            Dim c As Integer = nPlates()
            Me.Results.Redim_ResultsNstages(a, b, c)

        End Sub

        ''' <summary>
        ''' Draws a text note with the stage inclination beside the free part of the shaft. Rounded
        ''' inclinations at or below the resource threshold return without drawing.
        ''' </summary>
        Sub DrawShaftCapNoteGEOnh(ByRef gr As Graphics, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef settings As GraphDrawing2.GraphSettings, info As ProjectInfoHelper.ProjectInfo2, ByRef textFont As Font, ByRef h As Double, ByVal i As Integer, ByRef j As Boolean, ByRef anchor As MOD_Helical.Helical_Anchor, l As Boolean)
            'Draw only the State Quantity GeoNH note type for the bar index
            Dim n As Double = Me.Results.StageInclination(stage)
            If j Then n = Me.Results.StageInclination(stage)
            If Math.Round(n, BinaryResources.GetInt(2)) <= BinaryResources.GetDouble(8) Then
                Exit Sub
            Else
                'intend to draw the state quantity note for inclination
                Dim kk As New Pen(Color.DimGray)
                Dim mk As New SolidBrush(Color.Black)
                Dim nk As Double = settings.XScale, ok As Double = settings.YScale
                Dim qk, rk, sk, tk As Integer
                Dim uk, vk As Integer, wk, xk As Double

                If Not settings.ReverseXAxis Then
                    uk = BinaryResources.GetInt(0)
                    wk = settings.Xmin
                Else
                    uk = -1
                    wk = settings.Xmax
                End If
                If Not settings.DrawCurve Then
                    vk = BinaryResources.GetInt(0)
                    xk = settings.Ymin
                Else
                    vk = -1
                    xk = settings.Ymax
                End If
                ' Free point and head point use the same axis sign and bound logic as Draw, but no
                ' plan-angle factor.
                rk = originX + (Pile.X - Pile.Lfree * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - wk) * uk * nk
                tk = originY + (Pile.Z - Pile.Lfree * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xk) * vk * ok
                qk = originX + (Pile.X - wk) * uk * nk
                sk = originY + (Pile.Z - xk) * vk * ok

                ' The note is centred between the head and the free point and moved up by a fixed
                ' pixel amount. Integer assignment rounds the result.
                qk = (qk + rk) / BinaryResources.GetDouble(11)
                sk = (sk + tk) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(60)


                Dim vk1 As String, jj As Integer, kj As Double, wk1 As Integer
                kj = BinaryResources.GetDouble(8)
                ' Every length segment's section is read through a late-bound property with a
                ' decoded name. The largest value converted with CDbl is kept as the widest
                ' diameter.
                For jj = BinaryResources.GetInt(0) To Pile.Li.Count Step BinaryResources.GetInt(0)
                    'in case there a many lengths with possibly different section diamater
                    'find he largest diameter
                    kj = Math.Max(kj, CDbl(CallByName(CountryLookup.NonHelicalSections(Pile.Li(jj - BinaryResources.GetInt(0)).NonHelicalIndex), TextDecoder.Decode("", 61794), CallType.Get)))
                Next
                'measure from the largest diameter section and lengths
                wk1 = Math.Max(kj * info.Span * nk, BinaryResources.GetDouble(11))
                ' The note is pushed right past the widest section: that width divided by a
                ' resource value, plus a fixed margin.
                qk = qk + (wk1 / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(85))

                'Stage information
                vk1 = TextDecoder.Decode("", 58461) & Math.Round(n, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().AngleUnit
                ' The text is a decoded prefix, the inclination rounded to the project's digits,
                ' and the project's angle unit.
                gr.DrawString(vk1, textFont, Brushes.Black, qk, sk)
            End If
        End Sub

    End Class

End Module
