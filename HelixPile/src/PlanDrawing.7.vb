' Draws one wall element in plan at the screen point (X, Y), choosing the drawing from the
' element's WallType and then, within some types, from WallTypeClassIndex or its flags.
' SectorPosAngle scales the outlines drawn here, and SectorTheta is passed to the helpers that
' draw steel beams, sheet piles, slabs and rebars. Those helpers draw the inner section on top of
' the fill. When UseClip is set, most branches first test (X, Y) with IsWithinGraphLimits and skip
' the element if it lies outside. Branches 5 and 10 instead build their rectangle as a
' GraphicsPath, and branch 5 intersects it with the supplied paths. The nested
' PlanDrawer.Draw_CustomSection draws the turned square used by WallType 6.
Imports System.Drawing.Drawing2D

Partial Module PlanDrawing

    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Every parameter is ByRef, but X, Y and the angles are only read here. Output goes
        ''' straight to g, and some branches end early with Exit Sub, so a caller gets nothing back
        ''' to tell whether anything was drawn.
        ''' </summary>
        Public Shared Sub DrawPlan_WallSingle(ByRef g As Graphics, ByRef PileSingle As WallDesign.Wall, ByRef PosAngle As Double, ByRef X As Integer, ByRef Y As Integer, ByRef DrawAxis As Boolean, ByRef SectorTheta As Double, ByRef SectorPosAngle As Double, ByRef CurrentWallColor As Color,
                                              ByRef BW As Boolean, ByRef UseClip As Boolean, ByRef gp As Drawing2D.GraphicsPath,
                                              ByRef _GraphPath As Drawing2D.GraphicsPath, ByRef DxP As CountryLookup.ProjectModel, ByRef CsI As GraphDrawing2.GraphSettings)
            ' These are the default colours for the concrete fill, the steel-beam section fill and
            ' the axis lines.
            Dim SectionColor As Color = Color.LightGray
            Dim SectionBeamColor As Color = Color.Khaki
            Dim AxisColor As Color = Color.DarkGray

            ' In black-and-white mode these three colours turn white. The orange beam brush and
            ' the black outline pen below stay as they are.
            If BW = True Then
                SectionColor = Color.White
                SectionBeamColor = Color.White
                AxisColor = Color.White
            End If

            ' Two brushes are used. PileSinglePlanColor fills concrete outlines, and
            ' PileSingleBeamPlanColor fills the orange shapes of class 78 and 172 and WallType 10.
            Dim PileSinglePlanColor As New SolidBrush(SectionColor)
            Dim PileSingleBeamPlanColor As New SolidBrush(Color.DarkOrange)
            Dim AxisDrawingPen As New Pen(Color.Black)
            Dim PileX As Integer
            Dim PileY As Integer
            Dim PileDiameter As Integer
            Dim PileSize As Double

            ' This path is only filled in WallTypes 5 and 10, which build their rectangle edge by
            ' edge.
            Dim GraphicsPath_WallCircles As New GraphicsPath

            ' phi scales Beam.D in the width test of WallType 0 and is passed to Draw_CIRCOLreinf.
            ' It stays 0.001 unless UnitSystem is 2 or more, in which case it takes GeneralInfo.x.
            Dim phi As Double
            phi = 0.001
            If DxP.GeneralInfo.UnitSystem >= 2 Then
                phi = DxP.GeneralInfo.x
            End If

            ' A WallType with no Case here reaches Case Else and draws nothing.
            Select Case PileSingle.WallType
                Case 0
                    Dim UseGraphLimit As Boolean = True
                    ' The clip test only runs when UseClip is set. Without it every element is
                    ' drawn.
                    If UseClip = True Then UseGraphLimit = IsWithinGraphLimits(CsI, X, Y)
                    If UseGraphLimit = False Then Exit Sub
                    ' Class 78 draws a filled orange circle and class 172 draws a filled orange
                    ' square, both of diameter Width and both centred on (X, Y).
                    If PileSingle.WallTypeClassIndex = 78 Then

                        Dim PileX_primed As Integer
                        Dim PileY_primed As Integer
                        Dim PileDiameter_circle As Integer

                        ' The top-left corner is half a scaled width up and left of the centre.
                        ' For example, Width 0.6, SectorPosAngle 100 and X 200 give PileX_primed
                        ' 170 and a diameter of 60.
                        PileX_primed = CInt(X - PileSingle.Width * 0.5 * SectorPosAngle)
                        PileY_primed = CInt(Y - PileSingle.Width * 0.5 * SectorPosAngle)
                        PileDiameter_circle = CInt(PileSingle.Width * SectorPosAngle)
                        g.FillEllipse(PileSingleBeamPlanColor, PileX_primed, PileY_primed, PileDiameter_circle, PileDiameter_circle)
                        g.DrawEllipse(AxisDrawingPen, PileX_primed, PileY_primed, PileDiameter_circle, PileDiameter_circle)
                    ElseIf PileSingle.WallTypeClassIndex = 172 Then
                        Dim PileX_primed As Integer
                        Dim PileY_primed As Integer
                        Dim PileDiameter_circle As Integer
                        PileX_primed = CInt(X - PileSingle.Width * 0.5 * SectorPosAngle)
                        PileY_primed = CInt(Y - PileSingle.Width * 0.5 * SectorPosAngle)
                        PileDiameter_circle = CInt(PileSingle.Width * SectorPosAngle)
                        g.FillRectangle(PileSingleBeamPlanColor, PileX_primed, PileY_primed, PileDiameter_circle, PileDiameter_circle)
                        g.DrawRectangle(AxisDrawingPen, PileX_primed, PileY_primed, PileDiameter_circle, PileDiameter_circle)
                    Else
                        ' Without reinforcement, a concrete circle is drawn only when it is wider
                        ' than the beam, and the steel beam section is always drawn over it.
                        If PileSingle.UseReinforcement = False Then

                            ' Both sides are rounded to two decimals before comparing. When Width
                            ' equals Beam.D·phi, or is smaller, the circle is left out and only
                            ' the beam shows.
                            If Math.Round(PileSingle.Width, 2) > Math.Round(PileSingle.Beam.D * phi, 2) Then
                                PileX = CInt(X - PileSingle.Width * 0.5 * SectorPosAngle)
                                PileY = CInt(Y - PileSingle.Width * 0.5 * SectorPosAngle)
                                PileDiameter = CInt(PileSingle.Width * SectorPosAngle)
                                g.FillEllipse(PileSinglePlanColor, PileX, PileY, PileDiameter, PileDiameter)
                                g.DrawEllipse(AxisDrawingPen, PileX, PileY, PileDiameter, PileDiameter)
                            End If
                            ' The beam section is filled khaki when the pile is not
                            ' concrete-filled, and in the concrete colour when it is.
                            If PileSingle.FillWConcrete = False Then
                                SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, SectionBeamColor, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                            Else
                                SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, SectionColor, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                            End If

                        End If

                        ' With reinforcement, the concrete circle is always drawn first, and the
                        ' bars are drawn over it.
                        If PileSingle.UseReinforcement = True Then
                            PileX = CInt(X - PileSingle.Width * 0.5 * SectorPosAngle)
                            PileY = CInt(Y - PileSingle.Width * 0.5 * SectorPosAngle)
                            PileDiameter = CInt(PileSingle.Width * SectorPosAngle)
                            g.FillEllipse(PileSinglePlanColor, PileX, PileY, PileDiameter, PileDiameter)
                            g.DrawEllipse(AxisDrawingPen, PileX, PileY, PileDiameter, PileDiameter)


                            ' Any exception raised while drawing the reinforcement is caught and
                            ' ignored. This includes an empty Diaphragm array. The circle already
                            ' drawn stays on g.
                            Try
                                If PileSingle.UsePlainConcrete = False Then
                                    ' Generated circular reinforcement comes from
                                    ' Draw_CIRCOLreinf. User-placed rebars come from a
                                    ' SectionState built from the first diaphragm.
                                    If PileSingle.Diaphragm(0).UseUserRebars = False Then
                                        PlanRenderer2.Draw_CIRCOLreinf(g, X, Y, PileSingle.Diaphragm(0), phi, SectorPosAngle, SectorTheta)
                                    Else
                                        Dim MyCirc As New SectionAnalysis.SectionState
                                        MyCirc.SetFromConcreteSection(PileSingle.Diaphragm(0), 0, True, False, True, 0, True, 1, DxP.Concrete, DxP.RebarSteel, DxP.GeneralInfo)

                                        Dim DetailingPosAngle As Double
                                        ' This equals 3π/2 minus PosAngle in radians. PosAngle 0
                                        ' gives 3π/2, and PosAngle 90 gives π.
                                        DetailingPosAngle = -(PosAngle * Math.PI / 180 - Math.PI / 2) + Math.PI

                                        MyCirc.DrawPositionedRebarsRotated(g, MyCirc.Rebars, False, X, Y, SectorPosAngle, SectorTheta, DetailingPosAngle, Color.Black, DxP.GeneralInfo)
                                        ' Steel beams inside the section are turned by PosAngle
                                        ' converted to radians.
                                        MyCirc.DrawPositionedSteelBeamsRotated(g, PileSingle.Diaphragm(0), PileSingle.Diaphragm(0).SteelBeams, False, X, Y, SectorPosAngle, SectorTheta, GeometryHelpers.ToRadians(PosAngle), DxP.GeneralInfo)

                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If


                ' WallTypes 1 and 11 both hand the sheet pile to Draw_SheetPileSection, with the
                ' axis flag and colours. No clip test is made for them.
                Case 1, 11
                    SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, X, Y, DrawAxis, AxisColor, CurrentWallColor, PosAngle)
                Case 2
                    ' When the axis is not drawn, a secant pile can be shown at its separate
                    ' empty-pile size instead of Width.
                    PileSize = PileSingle.Width
                    If DrawAxis = False Then
                        If PileSingle.Secant_EmptyPile_Different Then PileSize = PileSingle.Secant_EmptyPile_Size
                    End If

                    Dim UseGraphLimit As Boolean = True
                    If UseClip = True Then UseGraphLimit = IsWithinGraphLimits(CsI, X, Y)
                    ' Clipped-out piles draw nothing. Unlike WallType 0, the flow still reaches
                    ' the end of the Select.
                    If UseGraphLimit = True Then
                        PileX = CInt(X - PileSize * 0.5 * SectorPosAngle)
                        PileY = CInt(Y - PileSize * 0.5 * SectorPosAngle)
                        PileDiameter = CInt(PileSize * SectorPosAngle)

                        g.FillEllipse(PileSinglePlanColor, PileX, PileY, PileDiameter, PileDiameter)
                        g.DrawEllipse(AxisDrawingPen, PileX, PileY, PileDiameter, PileDiameter)

                        ' The beam or reinforcement is drawn only in axis mode. Otherwise only the
                        ' circle appears.
                        If DrawAxis = True Then
                            If PileSingle.UseReinforcement = False Then
                                SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, SectionColor, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                            Else

                                ' Exceptions are handled as in WallType 0, so a failure leaves
                                ' just the outline.
                                Try
                                    If PileSingle.UsePlainConcrete = False Then
                                        If PileSingle.Diaphragm(0).UseUserRebars = False Then
                                            PlanRenderer2.Draw_CIRCOLreinf(g, X, Y, PileSingle.Diaphragm(0), phi, SectorPosAngle, SectorTheta)

                                        Else
                                            Dim MyCirc As New SectionAnalysis.SectionState
                                            MyCirc.SetFromConcreteSection(PileSingle.Diaphragm(0), 0, True, False, True, 0, True, 1, DxP.Concrete, DxP.RebarSteel, DxP.GeneralInfo)


                                            Dim DetailingPosAngle As Double
                                            DetailingPosAngle = -(PosAngle * Math.PI / 180 - Math.PI / 2) + Math.PI


                                            MyCirc.DrawPositionedRebarsRotated(g, MyCirc.Rebars, False, X, Y, SectorPosAngle, SectorTheta, DetailingPosAngle, Color.Black, DxP.GeneralInfo)
                                            MyCirc.DrawPositionedSteelBeamsRotated(g, PileSingle.Diaphragm(0), PileSingle.Diaphragm(0).SteelBeams, False, X, Y, SectorPosAngle, SectorTheta, PosAngle, DxP.GeneralInfo)

                                        End If
                                    End If

                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If


                Case 3
                    ' The empty-pile size applies only when the wall has filler piles and the axis
                    ' is off.
                    PileSize = PileSingle.Width
                    If PileSingle.HasFillerPile = True Then
                        If DrawAxis = False Then
                            If PileSingle.Secant_EmptyPile_Different Then PileSize = PileSingle.Secant_EmptyPile_Size
                        End If
                    End If

                    PileX = CInt(X - PileSize * 0.5 * SectorPosAngle)
                    PileY = CInt(Y - PileSize * 0.5 * SectorPosAngle)
                    PileDiameter = CInt(PileSize * SectorPosAngle)
                    Dim UseGraphLimit As Boolean = True
                    If UseClip = True Then UseGraphLimit = IsWithinGraphLimits(CsI, X, Y)
                    ' The box is already computed, but nothing is drawn if the point is clipped
                    ' out.
                    If UseGraphLimit = False Then Exit Sub

                    g.FillEllipse(PileSinglePlanColor, PileX, PileY, PileDiameter, PileDiameter)
                    g.DrawEllipse(AxisDrawingPen, PileX, PileY, PileDiameter, PileDiameter)

                    ' Filler piles without the axis end after the plain circle, so no beam or
                    ' rebars are drawn.
                    If PileSingle.HasFillerPile = True Then
                        If DrawAxis = False Then Exit Sub
                    End If
                    If PileSingle.UseReinforcement = False Then


                        SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, SectionColor, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)

                    Else

                        Try
                            If PileSingle.UsePlainConcrete = False Then
                                If PileSingle.Diaphragm(0).UseUserRebars = False Then
                                    PlanRenderer2.Draw_CIRCOLreinf(g, X, Y, PileSingle.Diaphragm(0), phi, SectorPosAngle, SectorTheta)

                                Else
                                    Dim MyCirc As New SectionAnalysis.SectionState
                                    MyCirc.SetFromConcreteSection(PileSingle.Diaphragm(0), 0, True, False, True, 0, True, 1, DxP.Concrete, DxP.RebarSteel, DxP.GeneralInfo)

                                    Dim DetailingPosAngle As Double
                                    DetailingPosAngle = -(PosAngle * Math.PI / 180 - Math.PI / 2) + Math.PI


                                    MyCirc.DrawPositionedRebarsRotated(g, MyCirc.Rebars, False, X, Y, SectorPosAngle, SectorTheta, DetailingPosAngle, Color.Black, DxP.GeneralInfo)
                                    MyCirc.DrawPositionedSteelBeamsRotated(g, PileSingle.Diaphragm(0), PileSingle.Diaphragm(0).SteelBeams, False, X, Y, SectorPosAngle, SectorTheta, PosAngle, DxP.GeneralInfo)

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If

                Case 4
                    ' Only slab classes 42, 75 and 76 have a drawing. Class 42 is turned by
                    ' −PosAngle. The two T-slab variants get −PosAngle + 180, so they face the
                    ' other way.
                    Select Case PileSingle.WallTypeClassIndex
                        Case 42
                            SlabDesign.Draw_SlabSection(g, PileSingle.Diaphragm(0), -PosAngle, X, Y, SectorTheta, SectionColor, DxP.GeneralInfo)
                        Case 75
                            SlabDesign.Draw_TSlabSection(g, PileSingle.Diaphragm(0), -PosAngle + 180, X, Y, SectorTheta, SectionColor, DxP.GeneralInfo)
                        Case 76
                            SlabDesign.Draw_TSlabSectionReversed(g, PileSingle.Diaphragm(0), -PosAngle + 180, X, Y, SectorTheta, SectionColor, DxP.GeneralInfo)
                        ' Any other class index draws nothing.
                        Case Else
                            Exit Sub
                    End Select
                Case 5
                    Dim Xvertex(14) As Double
                    Dim Yvertex(14) As Double
                    Dim XvertexShifting As Double
                    Dim YvertexShifting As Double
                    Dim PileX_px(14) As Integer
                    Dim PileY_px(14) As Integer
                    Dim CountVertex As Integer
                    ' A rectangle is built Width wide and S long, centred on x = 0, in wall units.
                    ' Only indices 0–3 of the 15-slot arrays are used.
                    Xvertex(0) = -PileSingle.Width * 0.5
                    Xvertex(1) = PileSingle.Width * 0.5
                    Xvertex(2) = Xvertex(1)
                    Xvertex(3) = Xvertex(0)

                    Yvertex(0) = -PileSingle.S * 0.5
                    Yvertex(1) = Yvertex(0)
                    Yvertex(2) = PileSingle.S * 0.5
                    Yvertex(3) = Yvertex(2)

                    ' Every y is shifted by −S/2, so the rectangle runs from y = −S to 0. For
                    ' example, S 2 gives y values −2, −2, 0, 0.
                    For CountVertex = 0 To 3
                        Yvertex(CountVertex) = Yvertex(CountVertex) + (-PileSingle.S * 0.5)
                    Next

                    ' Rotate_CoordinatesMult turns the corners about (0, 0) by PosAngle in
                    ' radians. At angle 0 the call is skipped.
                    If PosAngle <> 0 Then
                        YvertexShifting = PosAngle * Math.PI / 180
                        XvertexShifting = 0
                        GeometryHelpers.Rotate_CoordinatesMult(Xvertex, Yvertex, XvertexShifting, XvertexShifting, YvertexShifting)
                    End If
                    ' The corners are scaled by SectorPosAngle and placed at (X, Y). y is
                    ' subtracted because screen y grows downward, so the rectangle appears below
                    ' the point before rotation.
                    PileX_px(0) = CInt(X + Xvertex(0) * SectorPosAngle)
                    PileY_px(0) = CInt(Y - Yvertex(0) * SectorPosAngle)

                    ' Three edges are added, 0→1, 1→2 and 2→3. FillPath closes the open figure
                    ' when filling.
                    For CountVertex = 1 To 3
                        PileX_px(CountVertex) = CInt(X + Xvertex(CountVertex) * SectorPosAngle)
                        PileY_px(CountVertex) = CInt(Y - Yvertex(CountVertex) * SectorPosAngle)
                        GraphicsPath_WallCircles.AddLine(PileX_px(CountVertex - 1), PileY_px(CountVertex - 1), PileX_px(CountVertex), PileY_px(CountVertex))
                    Next

                    If UseClip = True Then
                        ' When clipping, the rectangle path is replaced by its intersection with
                        ' gp and _GraphPath, as computed by
                        ' WallModel.ReturnIntersectedGraphicsPath.
                        GraphicsPath_WallCircles = WallModel.ReturnIntersectedGraphicsPath(GraphicsPath_WallCircles, gp, _GraphPath)
                    End If

                    ' The fill is drawn even when clipping, before the point test, so a partly
                    ' visible rectangle still shows.
                    g.FillPath(PileSinglePlanColor, GraphicsPath_WallCircles)
                    If UseClip = False Then
                        SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, Color.Empty, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                    Else
                        ' With clipping, the beam over the rectangle is drawn only if (X, Y) is
                        ' within the graph limits.
                        If IsWithinGraphLimits(CsI, X, Y) = False Then Exit Sub
                        SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, Color.Empty, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                    End If
                Case 6
                    ' Custom sections are drawn by Draw_CustomSection, always in light coral,
                    ' including in black-and-white mode.
                    PlanRenderer.PlanDrawer.Draw_CustomSection(g, PileSingle, PosAngle, X, Y, SectorPosAngle, System.Drawing.Color.LightCoral, DxP.GeneralInfo)
                Case 8
                    Dim MaxBWallSize As Double
                    Dim z1L As Double
                    Dim y22 As Double
                    Dim y11 As Double
                    Dim x11 As Double
                    Dim xL As Double
                    Dim yL As Double
                    Dim yL2 As Double
                    Dim yR As Double

                    ' Two sheet piles are placed on one side of the beam, offset in y by half the
                    ' beam width plus half the leftover gap. Beam Types other than 0 and 1 draw
                    ' neither sheets nor beam.
                    If PileSingle.Beam.Type = 0 Then
                        If PileSingle.UseDoubleChannel = False Then
                            ' The leftover gap is S minus two flange widths and bf, with the
                            ' GeneralInfo.x factor applied, clamped at 0. For example, S 1,
                            ' FlangeWidth 0.1, bf 0.2 and x 1 give 0.6. With SectorTheta 100, that
                            ' puts y22 at Y − 40 and y11 at Y − 50.
                            MaxBWallSize = (PileSingle.S - (2 * PileSingle.Sheet.FlangeWidth + PileSingle.Beam.bf) * DxP.GeneralInfo.x) / DxP.GeneralInfo.x
                            MaxBWallSize = Math.Max(MaxBWallSize, 0)
                            z1L = X - (PileSingle.Beam.D / 2 - PileSingle.Sheet.Height / 2) * SectorTheta
                            y22 = Y - (PileSingle.Beam.bf * SectorTheta / 2 + MaxBWallSize * SectorTheta / 2)
                            y11 = y22 - PileSingle.Sheet.FlangeWidth * SectorTheta

                            x11 = z1L
                            ' Both anchor points are turned about (X, Y) by −PosAngle in radians,
                            ' so they follow the wall direction.
                            GeometryHelpers.Rotate_Coordinates(z1L, y22, X, Y, -PosAngle * Math.PI / 180)
                            GeometryHelpers.Rotate_Coordinates(x11, y11, X, Y, -PosAngle * Math.PI / 180)

                            ' The first sheet is drawn with its axis flag on and the second with
                            ' it off, both outlined in the section colour with no fill.
                            SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(z1L), CInt(y22), True, SectionColor, Color.Empty, PosAngle)
                            SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(x11), CInt(y11), False, SectionColor, Color.Empty, PosAngle)
                        Else
                            ' With a double channel, four flange widths are taken off S, and the
                            ' full bf replaces half of it in the y offset.
                            MaxBWallSize = (PileSingle.S - (2 * PileSingle.Sheet.FlangeWidth * 2 + PileSingle.Beam.bf) * DxP.GeneralInfo.x) / DxP.GeneralInfo.x
                            MaxBWallSize = Math.Max(MaxBWallSize, 0)
                            z1L = X - (PileSingle.Beam.D / 2 - PileSingle.Sheet.Height / 2) * SectorTheta
                            y22 = Y - (PileSingle.Beam.bf * SectorTheta + MaxBWallSize * SectorTheta / 2)
                            y11 = y22 - PileSingle.Sheet.FlangeWidth * SectorTheta
                            x11 = z1L
                            GeometryHelpers.Rotate_Coordinates(z1L, y22, X, Y, -PosAngle * Math.PI / 180)
                            GeometryHelpers.Rotate_Coordinates(x11, y11, X, Y, -PosAngle * Math.PI / 180)
                            SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(z1L), CInt(y22), True, SectionColor, Color.Empty, PosAngle)
                            SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(x11), CInt(y11), False, SectionColor, Color.Empty, PosAngle)
                        End If
                    ElseIf PileSingle.Beam.Type = 1 Then
                        ' A Type 1 beam uses its depth D where Type 0 uses bf.
                        MaxBWallSize = (PileSingle.S - (2 * PileSingle.Sheet.FlangeWidth + PileSingle.Beam.D) * DxP.GeneralInfo.x) / DxP.GeneralInfo.x
                        MaxBWallSize = Math.Max(MaxBWallSize, 0)
                        z1L = X - (PileSingle.Beam.D / 2 - PileSingle.Sheet.Height / 2) * SectorTheta
                        y22 = Y - (PileSingle.Beam.D * SectorTheta / 2 + MaxBWallSize * SectorTheta / 2)
                        y11 = y22 - PileSingle.Sheet.FlangeWidth * SectorTheta

                        x11 = z1L
                        GeometryHelpers.Rotate_Coordinates(z1L, y22, X, Y, -PosAngle * Math.PI / 180)
                        GeometryHelpers.Rotate_Coordinates(x11, y11, X, Y, -PosAngle * Math.PI / 180)
                        ' For Type 1 the axis flags are swapped, so the second sheet carries the
                        ' axis.
                        SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(z1L), CInt(y22), False, SectionColor, Color.Empty, PosAngle)
                        SheetPileTools.Draw_SheetPileSection(g, PileSingle.Sheet, SectorTheta, CInt(x11), CInt(y11), True, SectionColor, Color.Empty, PosAngle)
                    End If

                    If PileSingle.Beam.Type = 0 Then
                        If PileSingle.UseDoubleChannel = False Then
                            SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, Color.Empty, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                        Else
                            ' With a double channel, the beam is drawn twice, at points bf/2 above
                            ' and below (X, Y). (xL, yL) is the first point and (yL2, yR) is the
                            ' second, both then turned by −PosAngle.
                            xL = X
                            yL2 = X
                            yL = Y - PileSingle.Beam.bf / 2 * SectorTheta
                            yR = Y + PileSingle.Beam.bf / 2 * SectorTheta


                            GeometryHelpers.Rotate_Coordinates(xL, yL, X, Y, -PosAngle * Math.PI / 180)
                            GeometryHelpers.Rotate_Coordinates(yL2, yR, X, Y, -PosAngle * Math.PI / 180)


                            SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, xL, yL, Color.Black, Color.Empty, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                            SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, yL2, yR, Color.Black, Color.Empty, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                        End If
                    ElseIf PileSingle.Beam.Type = 1 Then
                        ' A Type 1 beam is drawn once at the centre with a white fill.
                        SteelBeamXml.Draw_SteelBeamSection(PileSingle.Beam, PosAngle, g, SectorTheta, X, Y, Color.Black, Color.White, PileSingle.UseDoubleChannel, PileSingle.ChannelOffset, False, Color.Black)
                    End If
                Case 9
                    ' Box sheet piles draw themselves through MyBoxSheet.Draw, with the axis and
                    ' wall colours.
                    PileSingle.MyBoxSheet.Draw(g, X, Y, AxisColor, CurrentWallColor, PosAngle, SectorTheta)
                Case 10
                    ' This builds the same rectangle as WallType 5: Width by S, shifted to y from
                    ' −S to 0, turned by PosAngle and scaled about (X, Y).
                    Dim Xvertex(14) As Double
                    Dim Yvertex(14) As Double
                    Dim XvertexShifting As Double
                    Dim YvertexShifting As Double
                    Dim PileX_px(14) As Integer
                    Dim PileY_px(14) As Integer
                    Dim CountVertex As Integer

                    Xvertex(0) = -PileSingle.Width * 0.5
                    Xvertex(1) = PileSingle.Width * 0.5
                    Xvertex(2) = Xvertex(1)
                    Xvertex(3) = Xvertex(0)

                    Yvertex(0) = -PileSingle.S * 0.5
                    Yvertex(1) = Yvertex(0)
                    Yvertex(2) = PileSingle.S * 0.5
                    Yvertex(3) = Yvertex(2)

                    For CountVertex = 0 To 3
                        Yvertex(CountVertex) = Yvertex(CountVertex) + (-PileSingle.S * 0.5)
                    Next

                    If PosAngle <> 0 Then
                        YvertexShifting = PosAngle * Math.PI / 180
                        XvertexShifting = 0
                        GeometryHelpers.Rotate_CoordinatesMult(Xvertex, Yvertex, XvertexShifting, XvertexShifting, YvertexShifting)
                    End If
                    PileX_px(0) = CInt(X + Xvertex(0) * SectorPosAngle)
                    PileY_px(0) = CInt(Y - Yvertex(0) * SectorPosAngle)

                    For CountVertex = 1 To 3
                        PileX_px(CountVertex) = CInt(X + Xvertex(CountVertex) * SectorPosAngle)
                        PileY_px(CountVertex) = CInt(Y - Yvertex(CountVertex) * SectorPosAngle)
                        GraphicsPath_WallCircles.AddLine(PileX_px(CountVertex - 1), PileY_px(CountVertex - 1), PileX_px(CountVertex), PileY_px(CountVertex))
                    Next
                    ' Here the rectangle is filled orange and outlined in black. There is no
                    ' clipping and no beam.
                    g.FillPath(PileSingleBeamPlanColor, GraphicsPath_WallCircles)
                    g.DrawPath(AxisDrawingPen, GraphicsPath_WallCircles)
                ' Unhandled WallTypes leave the graphics untouched.
                Case Else
                    Exit Sub
            End Select
        End Sub

        ' Plan drawings of single wall items
        Partial Public Class PlanDrawer
            ' A custom wall section in plan: a square of the wall width centred on (X, Y), turned by PosAngle (degrees), filled in the given colour
            Public Shared Sub Draw_CustomSection(ByRef g As Graphics, ByRef PileSingle As WallDesign.Wall, ByVal PosAngle As Double, ByVal X As Integer, ByVal Y As Integer,
                                                 ByVal SectorPosAngle As Double, ByVal FillColor As Color, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
                ' For example, Width 0.6 and SectorPosAngle 100 give a half-size of 30, which
                ' makes a 60-pixel square.
                Dim half As Single = CSng(PileSingle.Width * 0.5 * SectorPosAngle)
                ' A zero or negative width or scale draws nothing. This also avoids changing the
                ' graphics state.
                If half <= 0 Then Exit Sub
                ' The current transform is saved so that the translate and rotate below do not
                ' leak to the caller. The Restore at the end undoes them.
                Dim state As Drawing2D.GraphicsState = g.Save()
                ' The transform is translated before it is rotated, so the square turns about (X,
                ' Y) instead of the origin.
                g.TranslateTransform(X, Y)
                ' RotateTransform works in degrees and turns clockwise on screen. Negating
                ' PosAngle makes positive angles turn counter-clockwise.
                g.RotateTransform(CSng(-PosAngle))
                Using fillBrush As New SolidBrush(FillColor)
                    ' The square is drawn from −half to +half in both axes, so it is centred on
                    ' the translated origin.
                    g.FillRectangle(fillBrush, -half, -half, 2 * half, 2 * half)
                End Using
                g.DrawRectangle(Pens.Black, -half, -half, 2 * half, 2 * half)
                ' Restoring the saved state returns g to the transform it had on entry.
                g.Restore(state)
            End Sub
        End Class

    End Class

End Module
