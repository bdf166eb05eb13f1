' Draws a side view of a pile's non-helical shaft onto a GDI+ surface, and it draws nothing unless
' the pile is active in the given stage. Each Li segment is placed along the inclined axis from
' the pile head (X, Z) and turned into a four-sided outline filled with a gradient chosen by its
' material code. The same loop also records axial-position/diameter nodes, and those nodes are
' used later to build each fin's outline. Fins come next, one pass for each arrangement whose
' configuration tag resolves. A belled base is drawn last when UseBelledCaisson is set.
Imports HelixPile.MODgraphs
Imports HelixPile.MODprojectInfo
Imports HelixPile.MOD_OASYS_GENERAL
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports HelixPile.MOD_RC_Slab
Imports HelixPile.MOD_Geom2d
Imports System.Drawing.Drawing2D
Imports HelixPile.MOD_PileFins
Imports System.Math
Imports HelixPile.MOD_3D_Project
Imports System.Drawing
Imports HelixPile.MOD_STRATIGRAPHY


Partial Module MOD_Helical


    Partial Public Class Helical_Pile


        ''' <summary>
        ''' NonHelicalSections is a List(Of Object), so getDside, getDsideWiz and
        ''' getExternalMaterial are late-bound calls; each segment picks its element through
        ''' NonHelicalIndex. Screen position is Xo/Yo plus (world value minus reference edge) times
        ''' direction times scale.
        ''' </summary>
        Sub drawNH(ByRef g As Graphics, ByRef NonHelicalSections As List(Of Object), ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, Optional ByVal LoadFromWizard As Boolean = False, Optional ByRef HasPlate As Boolean = False, Optional ByRef EmbedDX As Double = 0, Optional ByRef Bplate As Double = 0, Optional ByRef Tplate As Double = 0)
            Dim a As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer
            Dim MyPen As Pen = New Pen(Color.DimGray)
            Dim myBrush As SolidBrush = New SolidBrush(Color.Black)
            Dim ScaleX As Double, ScaleY As Double, Dirx As Integer, Diry As Integer, xMin As Double, xMax As Double, Ymin As Double, Ymax As Double
            ScaleX = MyG.XScale
            ScaleY = MyG.YScale


            ' With a reversed X axis, Xmax becomes the reference and the direction is -1. For
            ' example, with Xmin=0 and Xmax=10, x=10 maps to Xo and x=0 maps to Xo+10*ScaleX.
            If MyG.ReverseXAxis = False Then
                Dirx = 1
                xMin = MyG.Xmin

            Else
                Dirx = -1
                xMin = MyG.Xmax

            End If

            ' The vertical direction and its reference edge depend on MyG.DrawCurve in the same
            ' way: Ymax is used with direction -1.
            If MyG.DrawCurve = False Then
                Diry = 1
                Ymin = MyG.Ymin
            Else
                Diry = -1
                Ymin = MyG.Ymax
            End If

            Dim BtS As Double, TtS As Double
            Dim BtSpx As Single, TtSpx As Single
            If IsActive(MyStage) Then

                Dim P(5) As PointF, pp(1) As PointF
                Dim GP As GraphicsPath = New GraphicsPath, GrStart As PointF, GrEnd As PointF
                Dim LinGrBrush As LinearGradientBrush
                ' Nodes stores X as distance along the axis and Y as diameter times ConvDX. The
                ' first segment adds nodes at 0 and at its Lf; every later segment adds only its
                ' Lf, so the list describes a continuous shaft profile.
                Dim Nodes As List(Of SlabReinforcement.SlabPoint) = New List(Of SlabReinforcement.SlabPoint)

                'draw pile from level = 0 until end depth
                Dim Lenght As Integer = Li.Count
                ' cons counts from 1, so Li(cons - 1) is the current segment.
                Dim cons As Integer = 1

                While cons <= Lenght
                    Dim Lx As Double = 0
                    ' The top of the first segment moves toward the head by EmbedDX*ConvDX when a
                    ' plate is present.
                    If cons = 1 Then
                        If HasPlate Then Lx = EmbedDX * MyI.ConvDX
                    End If
                    '0 position is at elev.0
                    X1 = CInt(Xo + (Me.X - (Li(cons - 1).Li - Lx) * Cos(Me.Angle * PI / 180) * Cos(AnglePlan / 360 * 2 * PI) - xMin) * Dirx * ScaleX)

                    Y1 = CInt(Yo + (Me.Z - (Li(cons - 1).Li - Lx) * Sin(Me.Angle * PI / 180) - Ymin) * Diry * ScaleY)
                    '0 position is at elev.0
                    X2 = CInt(Xo + (Me.X - Li(cons - 1).Lf * Cos(Me.Angle * PI / 180) * Cos(AnglePlan / 360 * 2 * PI) - xMin) * Dirx * ScaleX)

                    Y2 = CInt(Yo + (Me.Z - Li(cons - 1).Lf * Sin(Me.Angle * PI / 180) - Ymin) * Diry * ScaleY)

                    Dim Index As Single = cons - 1
                    ' Tapered segments get separate bottom (BtS) and top (TtS) diameters from the
                    ' extra getDside arguments. Pixel widths are floored at 2 so that very thin
                    ' sections stay visible.
                    If Li(CInt(Index)).IsTampered Then
                        If LoadFromWizard Then
                            BtS = NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDsideWiz(NonHelicalSections, 0, Li(CInt(Index)).PreviousSection, True) * MyI.ConvDX
                            TtS = NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDsideWiz(NonHelicalSections) * MyI.ConvDX
                            BtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDsideWiz(NonHelicalSections, 0, Li(CInt(Index)).PreviousSection, True) * MyI.ConvDX * ScaleX, 2))
                            TtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDsideWiz(NonHelicalSections) * MyI.ConvDX * ScaleX, 2))
                        Else
                            BtS = NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside(0, Li(CInt(Index)).PreviousSection, True) * MyI.ConvDX
                            TtS = NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside * MyI.ConvDX
                            BtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside(0, Li(CInt(Index)).PreviousSection, True) * MyI.ConvDX * ScaleX, 2))
                            TtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside * MyI.ConvDX * ScaleX, 2))
                        End If
                    Else
                        ' A uniform segment uses the same diameter at both ends.
                        BtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside * MyI.ConvDX * ScaleX, 2))
                        TtSpx = BtSpx
                        BtS = NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside * MyI.ConvDX
                        TtS = BtS
                    End If

                    If cons = 1 Then
                        Nodes.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = BtS})
                        Nodes.Add(New SlabReinforcement.SlabPoint With {.X = Li(CInt(Index)).Lf, .Y = TtS})
                    Else
                        Nodes.Add(New SlabReinforcement.SlabPoint With {.X = Li(CInt(Index)).Lf, .Y = TtS})
                    End If


                    ' Each corner sits half the pixel width off the axis point, in the direction
                    ' (sin Angle, cos Angle*cos AnglePlan). For a vertical pile this gives
                    ' P0=(X1-w/2, Y1) and P1=(X1+w/2, Y1).
                    P(0).X = CSng(X1 - BtSpx * Sin(Me.Angle * PI / 180) / 2)

                    P(0).Y = CSng(Y1 - BtSpx * Cos(Me.Angle * PI / 180) / 2 * Cos(AnglePlan / 360 * 2 * PI))

                    P(1).X = CSng(X1 + BtSpx * Sin(Me.Angle * PI / 180) / 2)
                    P(1).Y = CSng(Y1 + BtSpx * Cos(Me.Angle * PI / 180) / 2 * Cos(AnglePlan / 360 * 2 * PI))
                    P(2).X = CSng(X2 - TtSpx * Sin(Me.Angle * PI / 180) / 2)
                    P(2).Y = CSng(Y2 - TtSpx * Cos(Me.Angle * PI / 180) / 2 * Cos(AnglePlan / 360 * 2 * PI))
                    P(3).X = CSng(X2 + TtSpx * Sin(Me.Angle * PI / 180) / 2)
                    P(3).Y = CSng(Y2 + TtSpx * Cos(Me.Angle * PI / 180) / 2 * Cos(AnglePlan / 360 * 2 * PI))
                    ' The same path object is reused for every segment, so Reset clears the
                    ' previous outline. The order P0-P1-P3-P2 keeps the quadrilateral from
                    ' crossing itself.
                    GP.Reset()
                    GP.AddLine(P(0), P(1))
                    GP.AddLine(P(1), P(3))
                    GP.AddLine(P(3), P(2))
                    GP.CloseFigure()

                    ' When AnglePlan is 0, both gradient Y values are P(3).Y, so the shading runs
                    ' only horizontally across the shaft.
                    GrStart.X = CSng(Min(P(0).X, P(2).X))

                    If AnglePlan <> 0 Then
                        GrStart.Y = CSng(Min(P(0).Y, P(2).Y))
                    Else
                        GrStart.Y = CSng(P(3).Y)

                    End If
                    GrEnd.X = CSng(Max(P(1).X, P(3).X))

                    If AnglePlan <> 0 Then
                        GrEnd.Y = CSng(Max(P(1).Y, P(3).Y))
                    Else
                        GrEnd.Y = CSng(P(3).Y)
                    End If

                    Dim BB As Double = Max(P(2).X, P(3).X)
                    ' The previous brush is kept here so it can be disposed once a new one exists.
                    ' If the material code is not 0, 1 or 2, the last brush is reused, and the
                    ' identity check stops that brush from being disposed while it is still in
                    ' use.
                    Dim PrevBrush As LinearGradientBrush = LinGrBrush

                    ' Material code 0 is shaded dark gray, code 1 gray to white, and code 2 brown.
                    ' The brown gradient runs across whichever end of the segment lies further
                    ' left.
                    If NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getExternalMaterial() = 0 Then
                        LinGrBrush = New LinearGradientBrush(GrStart, GrEnd, Color.DimGray, Color.DarkGray)

                    ElseIf NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getExternalMaterial() = 1 Then
                        LinGrBrush = New LinearGradientBrush(GrStart, GrEnd, Color.DarkGray, Color.White)

                    ElseIf NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getExternalMaterial() = 2 Then
                        If P(0).X < P(2).X Then
                            LinGrBrush = New LinearGradientBrush(P(0), P(1), Color.SaddleBrown, Color.SandyBrown)
                        Else
                            LinGrBrush = New LinearGradientBrush(P(2), P(3), Color.SaddleBrown, Color.SandyBrown)
                        End If
                    End If

                    g.FillPath(LinGrBrush, GP)
                    g.DrawPath(Pens.DarkGray, GP)
                    If PrevBrush IsNot Nothing AndAlso PrevBrush IsNot LinGrBrush Then PrevBrush.Dispose()

                    cons += 1


                End While
                ' Only the brush from the last segment is still undisposed at this point.
                If LinGrBrush IsNot Nothing Then LinGrBrush.Dispose()

                If MyFins.Count > 0 Then
                    ' The total pile length is passed to GetLstart, and a negative start position
                    ' skips that fin.
                    Dim DY As Double = GetLength()

                    For Each PF As PileFinModule.PileFinArrangement In MyFins
                        ' The tag is looked up in the shared Project3D.PileFinConfigs list; a
                        ' negative index means no configuration matched, and the fin is skipped.
                        Dim Ind As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, PF.ConfigTag)
                        If Ind >= 0 Then
                            '---------------------------------FIN0 ----------------
                            Dim LS As Double = PF.GetLstart(DY, 0)
                            If LS >= 0 Then
                                Dim PFconfig = MOD_3D_Project.Project3D.PileFinConfigs(Ind)
                                Dim FinPen As Pen = New Pen(MyPen.Color)
                                FinPen.Width = 1

                                ' Plates are spaced 2π/NPLATES apart. The angle is increased
                                ' before each use, so the first plate sits at 2π + 2·step + THETA.
                                ' For example, with NPLATES=4 and THETA=0 the plates are at 3π,
                                ' 3.5π, 4π and 4.5π.
                                Dim AngleStart As Double = 2 * PI / PFconfig.NPLATES
                                Dim AngleCon As Double = 2 * PI + AngleStart + ToRadians(PF.THETA_DEG)
                                Dim FinBr As SolidBrush = New SolidBrush(Color.DarkSlateGray)
                                If ShowTransparentB Then FinBr.Color = Color.FromArgb(TranLevel, Color.DarkSlateGray)

                                For M1 = 1 To PFconfig.NPLATES
                                    AngleCon += AngleStart
                                    ' The loop stops at the first plate whose angle, rounded to
                                    ' three decimals, is below π.
                                    If Round(AngleCon, 3) < PI Then Exit For
                                    ' For a non-horizontal pile with a plan rotation, the
                                    ' inclination is replaced by its apparent value in the drawing
                                    ' plane, atan(sin/(cos·cos AnglePlan)). For example, Angle=60°
                                    ' and AnglePlan=60° give atan(0.866/0.25) ≈ 73.9°.
                                    Dim PilePlan As Double = ToRadians(Angle)
                                    If Round(Cos(PilePlan), 4) <> 1 Then
                                        If AnglePlan <> 0 Then
                                            Dim cc As Double = Cos(PilePlan) * Cos(ToRadians(AnglePlan))
                                            PilePlan = Math.Atan(Sin(PilePlan) / cc)
                                        End If

                                    End If

                                    ' The fin outline is built from the shaft Nodes and the pile
                                    ' head, and it needs at least two nodes to form a path.
                                    Dim finNodes As List(Of SlabReinforcement.SlabPoint) = PFconfig.GenerateDrawNodesPileNH(Nodes, X, Z, PilePlan, AngleCon, LS, MyI, ToRadians(AnglePlan))

                                    If finNodes.Count > 1 Then
                                        Dim GP1 As GraphicsPath = MOD_PileClass.Pile.GenerateGraphicsPathFromNode3D(finNodes, Xo, Yo, MyG)
                                        g.FillPath(FinBr, GP1)
                                        g.DrawPath(FinPen, GP1)
                                        'add profile of NODE HEADER

                                        If PFconfig.SECTION_TYPE = PileFinModule.PileFinConfiguration.SectionTypeFlanged Then
                                            ' A flanged section adds a flange outline a quarter
                                            ' turn from the plate angle. It is hatched only when
                                            ' it has more than three nodes.
                                            Dim TFlangePineNodes = PFconfig.GenerateDrawNodesPileTFlangeExact(Nodes, X, Z, PilePlan, AngleCon + PI / 2, LS, MyI, PFconfig, ToRadians(AnglePlan))
                                            If TFlangePineNodes IsNot Nothing Then
                                                If TFlangePineNodes.Count > 3 Then

                                                    Dim GPF As GraphicsPath = MOD_PileClass.Pile.GenerateGraphicsPathFromNode3D(TFlangePineNodes, Xo, Yo, MyG)

                                                    Dim hatch As HatchBrush = New HatchBrush(HatchStyle.DiagonalCross, Color.DarkSlateGray, Color.FromArgb(50, Color.DarkSlateGray))
                                                    ' In transparent mode the hatch is rebuilt with
                                                    ' TranLevel alpha for the foreground and half that
                                                    ' alpha for the background. The opaque hatch is
                                                    ' disposed first.
                                                    If ShowTransparentB Then hatch.Dispose() : hatch = New HatchBrush(HatchStyle.DiagonalCross, Color.FromArgb(TranLevel, Color.DarkSlateGray), Color.FromArgb(TranLevel \ 2, Color.DarkSlateGray))
                                                    g.FillPath(hatch, GPF)
                                                    g.DrawPath(FinPen, GPF)
                                                    hatch.Dispose()
                                                    GPF.Dispose()
                                                End If

                                            End If

                                        End If



                                        GP1.Dispose()
                                    End If

                                Next
                                ' The fin brush and pen are created once per arrangement, so they
                                ' are released here after all of its plates are drawn.
                                FinBr.Dispose()
                                FinPen.Dispose()

                            End If

                        End If

                    Next

                End If

                ' The bell tapers from the shaft width at Lf - BelledHeight out to BelledDiam at
                ' Lf - BelledTbase, then keeps that width down to the tip at Lf. For example, with
                ' Lf=10, BelledHeight=1.5 and BelledTbase=0.5, the bell starts at 8.5, reaches
                ' full width at 9.5 and ends at 10.
                If UseBelledCaisson Then
                    Lenght = Li.Count
                    Dim Xmid As Double = Xo + (Me.X - (Li(Lenght - 1).Lf - Me.BelledHeight) * Cos(Me.Angle * PI / 180) * Cos(AnglePlan / 360 * 2 * PI) - xMin) * Dirx * ScaleX

                    Dim Ymid As Double = Yo + (Me.Z - (Li(Lenght - 1).Lf - Me.BelledHeight) * Sin(Me.Angle * PI / 180) - Ymin) * Diry * ScaleY

                    X1 = CInt(Xo + (Me.X - (Li(Lenght - 1).Lf - Me.BelledTbase) * Cos(Me.Angle * PI / 180) * Cos(AnglePlan / 360 * 2 * PI) - xMin) * Dirx * ScaleX)

                    Y1 = CInt(Yo + (Me.Z - (Li(Lenght - 1).Lf - Me.BelledTbase) * Sin(Me.Angle * PI / 180) - Ymin) * Diry * ScaleY)
                    '0 position is at elev.0
                    X2 = CInt(Xo + (Me.X - Li(Lenght - 1).Lf * Cos(Me.Angle * PI / 180) * Cos(AnglePlan / 360 * 2 * PI) - xMin) * Dirx * ScaleX)
                    Y2 = CInt(Yo + (Me.Z - Li(Lenght - 1).Lf * Sin(Me.Angle * PI / 180) - Ymin) * Diry * ScaleY)

                    Dim Index As Single = Lenght - 1
                    ' The shaft width at the top of the bell comes from the last segment's default
                    ' getDside value and is floored at 2 pixels.
                    BtSpx = CSng(Max(NonHelicalSections(Li(CInt(Index)).NonHelicalIndex).getDside * MyI.ConvDX * ScaleX, 2))



                    ' Three pairs of corners are used: P0/P1 at the bell top, P2/P3 where the full
                    ' diameter is reached, and P4/P5 at the tip. Unlike the shaft corners, these Y
                    ' offsets have no cos(AnglePlan) factor.
                    GP.Reset()

                    P(0).X = CSng(Xmid - BtSpx * Sin(Me.Angle * PI / 180) / 2)
                    P(0).Y = CSng(Ymid - BtSpx * Cos(Me.Angle * PI / 180) / 2)
                    P(1).X = CSng(Xmid + BtSpx * Sin(Me.Angle * PI / 180) / 2)
                    P(1).Y = CSng(Ymid + BtSpx * Cos(Me.Angle * PI / 180) / 2)

                    P(2).X = CSng(X1 - BelledDiam * ScaleX * Sin(Me.Angle * PI / 180) / 2)
                    P(2).Y = CSng(Y1 - BelledDiam * ScaleX * Cos(Me.Angle * PI / 180) / 2)
                    P(3).X = CSng(X1 + BelledDiam * ScaleX * Sin(Me.Angle * PI / 180) / 2)

                    P(3).Y = CSng(Y1 + BelledDiam * ScaleX * Cos(Me.Angle * PI / 180) / 2)
                    P(4).X = CSng(X2 - BelledDiam * ScaleX * Sin(Me.Angle * PI / 180) / 2)
                    P(4).Y = CSng(Y2 - BelledDiam * ScaleX * Cos(Me.Angle * PI / 180) / 2)
                    P(5).X = CSng(X2 + BelledDiam * ScaleX * Sin(Me.Angle * PI / 180) / 2)
                    P(5).Y = CSng(Y2 + BelledDiam * ScaleX * Cos(Me.Angle * PI / 180) / 2)
                    ' The outline runs P1-P0-P2-P4-P5-P3 and closes back to P1, giving one
                    ' six-sided figure.
                    GP.AddLine(P(1), P(0))
                    GP.AddLine(P(0), P(2))
                    GP.AddLine(P(2), P(4))
                    GP.AddLine(P(4), P(5))
                    GP.AddLine(P(5), P(3))
                    GP.CloseFigure()
                    ' The bell gradient runs across the tip width from P4 to P5, and the brush is
                    ' disposed right after filling.
                    LinGrBrush = New LinearGradientBrush(P(4), P(5), Color.DarkGray, Color.White)
                    g.FillPath(LinGrBrush, GP)
                    g.DrawPath(Pens.DarkGray, GP)
                    LinGrBrush.Dispose()

                End If

            End If


        End Sub


    End Class


End Module
