' Draws the supports of a retaining-wall section onto a GDI+ Graphics surface: tiebacks, struts,
' rakers, slabs, fixed and spring supports, wales, footings and soil-reinforcement elements.
' DrawSupport reads Support.Type and passes each support to a type-specific routine together with
' the matching data record from the project model. The tieback and soil-reinforcement routines in
' this file share one geometry: model coordinates are mapped to pixels through the GraphSettings
' scales and origins, and a head, free-length and fixed-length point are placed along the support
' angle. They then draw the fixed part, then a full-length line over it, then optional labels. A
' second pair of routines links supports that share reaction load, and another draws the
' stand-alone support elements.
Imports System.Drawing.Drawing2D

Partial Friend Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer
        ''' <summary>
        ''' Dispatches one support by Support.Type and, for struts and rakers, by StrutSectionType;
        ''' Support.Index is used as the position in whichever project-model collection matches that
        ''' type and section. Type or section values without a Case draw nothing.
        ''' </summary>
        Public Shared Sub DrawSupport(ByRef graph As Graphics, ByVal Support As SoilReinforcement.Support, ByRef Coord As GraphDrawing2.GraphSettings, Wall As ProjectInfoHelper.ProjectInfo2, ByVal Left As Integer, ByVal BottomLevel As Integer, ByVal yScale As Double, ByRef Stagecount As Integer, ByRef IsStagewise As Boolean, ByRef DisplacementStage As Integer, ByRef ShowStress As Boolean, ByRef SelectedParam As Integer, ByRef FontType As Font, ByRef Design As SummaryTableBuilder.DesignSection, ByRef IsPressure As Boolean, ByRef ShowAxialForce As Boolean, ByRef SoilInputData As CountryLookup.ProjectModel)
            Select Case Support.Type
                Case 0
                    ' A tieback takes its data from Slots and is not drawn when it is a helical
                    ' anchor while pile checking is enabled.
                    If Not (Support.IsHelicalAnchor And CodeTables.IsPileCheckEnabled) Then DrawTieback(graph, Support, SoilInputData.Slots(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, ShowAxialForce, Design)
                Case 1
                    ' Section 0 draws from Corners and section 2 from Stiffeners through
                    ' DrawStrut, while section 1 lets the hanger record draw itself along the
                    ' support's pile path.
                    Select Case Support.StrutSectionType
                        Case 0
                            DrawStrut(graph, Support, SoilInputData.Corners(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design)
                        Case 1
                            SoilInputData.Hangers(Support.Index).DrawStrutSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design, Support.PileModel.Path)
                        Case 2
                            DrawStrut(graph, Support, SoilInputData.Stiffeners(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design)

                    End Select
                Case 2
                    ' Rakers use the same three-way section choice as struts, with DrawRaker in
                    ' place of DrawStrut.
                    Select Case Support.StrutSectionType
                        Case 0
                            DrawRaker(graph, Support, SoilInputData.Corners(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design)
                        Case 1
                            SoilInputData.Hangers(Support.Index).DrawStrutSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design, Support.PileModel.Path)
                        Case 2
                            DrawRaker(graph, Support, SoilInputData.Stiffeners(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, Design)
                    End Select
                Case 3
                    ' Floor slabs are the only branch that receives the yScale argument.
                    DrawFloorSlab(graph, Support, SoilInputData.Slabs(Support.Index), Stagecount, Left, BottomLevel, Coord, Wall, yScale, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType)
                Case 4
                    DrawFixedSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage)
                Case 5
                    DrawSpringSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage)
                Case 6
                    DrawWaleSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, Design, ShowStress, UnitConversions.IsMetric, UnitConversions.IsSolving, IsPressure, SoilInputData)
                Case 7
                    ' The footing's pile is moved to the support's base offset and elevation
                    ' before DrawSide, so the side view lands where the support sits; the stress
                    ' check is then drawn over it. CInt of the Boolean IsActive gives -1 for True
                    ' and 0 for False.
                    Support.Footing.Element.MyPile.X = Support.BaseOffset
                    Support.Footing.Element.MyPile.Z = Support.Elevation
                    Support.Footing.DrawSide(graph, Coord, Stagecount, Left, BottomLevel, Wall, SoilInputData.NonHelicalSections, SoilInputData.ExtraSettings, IsStagewise, DisplacementStage, FontType, SelectedParam, CInt(Support.IsActive(Stagecount)), False)
                    DrawSupportStressCheck(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, ShowAxialForce, Design)
                Case 8, 9, 10
                    ' Types 8, 9 and 10 all go to DrawSoilReinfSupport, which picks the style from
                    ' Support.Type again.
                    DrawSoilReinfSupport(graph, Support, Stagecount, Left, BottomLevel, Coord, Wall, IsStagewise, DisplacementStage, ShowStress, SelectedParam, FontType, SoilInputData)
            End Select
        End Sub
        ''' <summary>
        ''' Draws a soil-reinforcement support (type 8 strip or grid, type 9 grid dead man, type 10
        ''' plain). First the fixed segment is drawn in a type-specific colour and width, then one
        ''' line from the far end to the head, then an optional N/Fix label near the far end.
        ''' Inactive supports get only the dashed grey full-length line.
        ''' </summary>
        Public Shared Sub DrawSoilReinfSupport(ByRef graph As Graphics, ByRef Support As SoilReinforcement.Support, ByVal Stagecount As Integer, ByVal Left As Integer, ByVal BottomLevel As Integer, ByRef Coord As GraphDrawing2.GraphSettings, Wall As ProjectInfoHelper.ProjectInfo2, ByRef IsStagewise As Boolean, ByRef DisplacementStage As Integer, ByRef ShowStress As Boolean, ByRef SelectedParam As Integer, ByRef FontType As Font, ByRef SoilData As CountryLookup.ProjectModel)
            '=======this subroutine draws General soil Reinforcement SUPPORTS========'
            Dim SupportPen As New Pen(System.Drawing.Color.DimGray)
            Dim Brush As New SolidBrush(System.Drawing.Color.Black)
            Dim xS As Double = Coord.XScale
            Dim yS As Double = Coord.YScale
            Dim Formatstr As String
            Dim X1 As Integer, X3 As Integer
            Dim Y1 As Integer, Y3 As Integer
            Dim Y2 As Integer
            Dim X4 As Integer
            Dim Xmin, Ymin As Double
            Dim scalingsign As Integer, scalingsignY As Integer
            ' When the x axis is reversed, distances are measured from Xmax and negated, so larger
            ' offsets move left. DrawCurve flips the y mapping the same way, measuring from Ymax.
            If Not Coord.ReverseXAxis Then
                scalingsign = 1
                Xmin = Coord.Xmin
            Else
                scalingsign = -1
                Xmin = Coord.Xmax
            End If
            If Not Coord.DrawCurve Then
                scalingsignY = 1
                Ymin = Coord.Ymin
            Else
                scalingsignY = -1
                Ymin = Coord.Ymax
            End If

            ' Example: Left = 50, Xmin = 0, BaseOffset = 2 and XScale = 10 give X1 = 50 + 2 * 10 =
            ' 70.
            X1 = CInt(Left + (Support.BaseOffset - Xmin) * scalingsign * xS)
            Y1 = CInt(BottomLevel + (Support.Elevation - Ymin) * scalingsignY * yS)
            ' (X3, Y3) lies Lfree back from the head along Angle in degrees, and (X4, Y2) lies
            ' Lfree + Lfix back, at the far end. With Angle 30, Lfree 4 and the numbers above, X3
            ' = 50 + (2 - 4 * 0.866) * 10 ≈ 35.
            X3 = CInt(Left + (Support.BaseOffset - (Support.Lfree) * Math.Cos(Support.Angle * Math.PI / 180) - Xmin) * scalingsign * xS)
            Y3 = CInt(BottomLevel + (Support.Elevation - (Support.Lfree) * Math.Sin(Support.Angle * Math.PI / 180) - Ymin) * scalingsignY * yS)
            Y2 = CInt(BottomLevel + (Support.Elevation - (Support.Lfree + Support.Lfix) * Math.Sin(Support.Angle * Math.PI / 180) - Ymin) * scalingsignY * yS)
            X4 = CInt(Left + (Support.BaseOffset - (Support.Lfree + Support.Lfix) * Math.Cos(Support.Angle * Math.PI / 180) - Xmin) * scalingsign * xS)
            ' This thin dashed grey pen is what an inactive support is drawn with in the final
            ' line below.
            SupportPen.Color = System.Drawing.Color.DimGray
            SupportPen.DashStyle = DashStyle.Dash
            SupportPen.Width = 1

            If Support.IsActive(Stagecount) Then
                Select Case Support.Type
                    Case 8      'Grid Anchor
                        ' Non-grid strips are a single crimson line whose width is the strip's Ec
                        ' times the wall span in pixels, never less than 1 pixel.
                        If Not SoilData.SteelStrips(Support.Index).Is_SteelGrid() Then
                            SupportPen.DashStyle = DashStyle.Solid
                            SupportPen.Color = System.Drawing.Color.Crimson
                            SupportPen.Width = 1
                            SupportPen.Width = CSng(Math.Max(SupportPen.Width, SoilData.SteelStrips(Support.Index).Ec * Wall.Span * xS))
                            ' DisplacementStage is used as the alpha channel, so it must lie in
                            ' 0–255 or Color.FromArgb throws.
                            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
                            graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
                        Else
                            ' The grid form adds 11 dot markers along the fixed segment, starting
                            ' at the far end (X4, Y2).
                            Dim a1 As Double = (X3 - X4)
                            Dim b1 As Double = (Y3 - Y2)
                            Dim DL As Double = 1.2 'm
                            ' N = CInt(1.2 / 0.05) = 24, so dot i sits at i/24 of the segment. The
                            ' last dot (i = 10) is about 42% of the way from the far end toward
                            ' (X3, Y3).
                            Dim N As Double = CInt(DL / 0.05)
                            Dim PointsX(10) As Single
                            Dim PointsY(10) As Single
                            PointsX(0) = X4
                            PointsY(0) = Y2
                            Dim i As Integer
                            For i = 1 To 10
                                PointsX(i) = CSng(PointsX(0) + (a1 * (i)) / N)
                                PointsY(i) = CSng(PointsY(0) + (b1 * (i)) / N)
                            Next i
                            SupportPen.DashStyle = DashStyle.Solid
                            SupportPen.Color = System.Drawing.Color.Crimson
                            SupportPen.Width = 2

                            ' Pen width follows the rebar diameter times wall span in pixels, with
                            ' 2 pixels as the minimum.
                            SupportPen.Width = CSng(Math.Max(SupportPen.Width, SoilData.SteelStrips(Support.Index).Rebar.Diameter * Wall.Span * xS))
                            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
                            graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
                            ' The dots are drawn in black, and crimson is restored afterwards so
                            ' the following full-length line keeps the support colour.
                            SupportPen.Color = System.Drawing.Color.Black

                            For i = 0 To 10
                                graph.DrawEllipse(SupportPen, PointsX(i), PointsY(i), 1S, 1S)
                            Next i
                            SupportPen.Color = System.Drawing.Color.Crimson

                        End If

                    ' A grid dead man is drawn like the grid anchor, with dots in the same 1/24
                    ' steps but in dark grey.
                    Case 9       'Grid Dead Man
                        Dim a1 As Double = (X3 - X4)
                        Dim b1 As Double = (Y3 - Y2)
                        Dim DL As Double = 1.2 'm
                        Dim N As Double = CInt(DL / 0.05)
                        Dim PointsX(10) As Single
                        Dim PointsY(10) As Single
                        PointsX(0) = X4
                        PointsY(0) = Y2
                        Dim i As Integer
                        For i = 1 To 10
                            PointsX(i) = CSng(PointsX(0) + (a1 * (i)) / N)
                            PointsY(i) = CSng(PointsY(0) + (b1 * (i)) / N)
                        Next i
                        SupportPen.DashStyle = DashStyle.Solid
                        SupportPen.Color = System.Drawing.Color.DarkGray

                        SupportPen.Width = 2

                        SupportPen.Width = CSng(Math.Max(SupportPen.Width, SoilData.SteelStrips(Support.Index).Rebar.Diameter * Wall.Span * xS))
                        If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
                        graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
                        SupportPen.Color = System.Drawing.Color.Black
                        For i = 0 To 10
                            graph.DrawEllipse(SupportPen, PointsX(i), PointsY(i), 1S, 1S)
                        Next i
                        ' Dark grey is restored after the black dots for the full-length line
                        ' drawn after the Select.
                        SupportPen.Color = System.Drawing.Color.DarkGray

                    ' Type 10 is a fixed 2-pixel dark green line with no dots.
                    Case 10
                        SupportPen.DashStyle = DashStyle.Solid
                        SupportPen.Color = System.Drawing.Color.DarkGreen
                        SupportPen.Width = 2
                        If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
                        graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
                End Select
            End If
            ' This fading also reaches inactive supports, which skipped the block above. Setting
            ' the same alpha twice leaves the colour unchanged.
            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
            ' With stresses shown, an active support's full-length line takes the stress colour
            ' for component 0 in place of the type colour.
            If (Support.IsActive(Stagecount) And ShowStress) Then SupportPen.Color = SupportStressColor(Support, Stagecount, 0, SelectedParam)
            ' Runs from the far end to the head, so it spans both the fixed and free lengths and
            ' covers the fixed segment drawn before. Width and dash style are whatever the branch
            ' above left on the pen.
            graph.DrawLine(SupportPen, X4, Y2, X1, Y1)
            If Support.IsActive(Stagecount) And ShowStress And UnitConversions.ShowMeshLines Then
                ' Each value has a fallback order: the stage value, then the metric value if
                ' IsMetric, then the solving value if IsSolving. IsSolving therefore wins when
                ' both flags are set.
                Formatstr = CStr(System.Math.Round(Support.SubgradeReactions(Stagecount), 3))
                If UnitConversions.IsMetric Then Formatstr = CStr(System.Math.Round(Support.StressLimitB, 3))
                If UnitConversions.IsSolving Then Formatstr = CStr(System.Math.Round(Support.ForceFactorC, 3))
                Formatstr = "N=" & Formatstr
                Dim StrengthStr As String = CStr(System.Math.Round(Support.UtilizationStr(Stagecount), 3))
                If UnitConversions.IsMetric Then StrengthStr = CStr(System.Math.Round(Support.LoadFactor, 3))
                If UnitConversions.IsSolving Then StrengthStr = CStr(System.Math.Round(Support.ForceFactorB, 3))
                StrengthStr = "Fix=" & StrengthStr

                Formatstr &= "/" & StrengthStr

                ' This is the sign of cos(Angle), +1 or -1; the clamp turns -1 into 0.5. The label
                ' then ends at the far end (factor 1) or is centred on it (factor 0.5).
                Dim cosfactor As Double = Math.Cos(Support.Angle * Math.PI / 180) / Math.Abs(Math.Cos(Support.Angle * Math.PI / 180))
                If cosfactor < 0.5 Then cosfactor = 0.5
                Dim txtX As Single = CSng(X4 - graph.MeasureString(Formatstr, FontType, 165).ToSize.Width * cosfactor)
                ' MeasureString wraps the text at 165 pixels. The label's top is set 13/14 of its
                ' height above the far-end point.
                Dim txtY As Single = CSng(Y2 - (13.0 / 14.0) * graph.MeasureString(Formatstr, FontType, 165).ToSize.Height)
                graph.DrawString(Formatstr, FontType, Brush, txtX, txtY)
            End If
        End Sub
        ''' <summary>
        ''' Checks the index-based link before drawing. Nothing is drawn unless the support shares
        ''' its reaction load with a different support whose index is in range.
        ''' </summary>
        Public Shared Sub DrawSupportSharedLoadLink(ByRef graph As Graphics, ByRef SupportIndex As Integer, ByRef Supports As List(Of SoilReinforcement.Support), ByRef Coord As GraphDrawing2.GraphSettings, Wall As ProjectInfoHelper.ProjectInfo2, ByVal Left As Integer, ByVal BottomLevel As Integer, ByRef Stage As Integer)
            If Supports(SupportIndex).ShareReactionload AndAlso Supports(SupportIndex).SharedSupportIndex >= 0 AndAlso Supports(SupportIndex).SharedSupportIndex <> SupportIndex Then
                If Supports(SupportIndex).SharedSupportIndex <= Supports.Count - 1 Then DrawSupportSharedLoadLink(graph, Supports(SupportIndex), Supports(Supports(SupportIndex).SharedSupportIndex), Coord, Wall, Left, BottomLevel, Stage)
            End If
        End Sub

        ''' <summary>
        ''' Draws a dashed dark-green bracket between the heads of two supports that share reaction
        ''' load, only when both are active at Stage.
        ''' </summary>
        Public Shared Sub DrawSupportSharedLoadLink(ByRef graph As Graphics, ByRef Support As SoilReinforcement.Support, ByRef SharedSupport As SoilReinforcement.Support, ByRef Coord As GraphDrawing2.GraphSettings, Wall As ProjectInfoHelper.ProjectInfo2, ByVal Left As Integer, ByVal BottomLevel As Integer, ByRef Stage As Integer)
            If Support.IsActive(Stage) AndAlso SharedSupport.IsActive(Stage) Then
                'cos(a)/Abs(cos(a))
                Dim flip As Integer = CInt(Math.Cos(GeometryHelpers.ToRadians(Support.Angle)) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Support.Angle))))

                ' The bracket's horizontal reach in pixels.
                Dim OffSet As Integer = 42

                Dim LinePens As Pen = New Pen(System.Drawing.Color.DarkGreen)
                LinePens.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                LinePens.DashOffset = 1

                ' Three pixels on, three off.
                Dim dashValues() As Single = {3, 3}
                LinePens.DashPattern = dashValues

                Dim pts(3) As Point

                ' Here y grows as elevation falls below Coord.Ymax, and x is measured from
                ' Coord.Xmin.
                pts(0).X = CInt(Left + (Support.BaseOffset - Coord.Xmin) * Coord.XScale)
                pts(0).Y = CInt(BottomLevel + (Coord.Ymax - Support.Elevation) * Coord.YScale)

                pts(3).X = CInt(Left + (SharedSupport.BaseOffset - Coord.Xmin) * Coord.XScale)
                pts(3).Y = CInt(BottomLevel + (Coord.Ymax - SharedSupport.Elevation) * Coord.YScale)

                ' The four points make out, down, back. Example: heads at (100, 200) and (100,
                ' 260) with flip = 1 give (100, 200), (142, 200), (142, 260), (100, 260).
                pts(1).X = pts(0).X + flip * OffSet
                pts(1).Y = pts(0).Y

                pts(2).X = pts(1).X
                pts(2).Y = pts(3).Y

                Dim lPath As New GraphicsPath
                lPath.AddLines(pts)

                graph.DrawPath(LinePens, lPath)

            End If
        End Sub
        ''' <summary>
        ''' Lets each support element draw itself, passing a display scale value (xval) built from
        ''' the pressure scale and idxVal. Returns at once for an empty list.
        ''' </summary>
        Public Shared Sub DrawSupportElements(ByRef graph As Graphics, ByRef SupportElements As List(Of SupportElements.SupportElement), ByRef Coord As GraphDrawing2.GraphSettings, ByRef Wall As ProjectInfoHelper.ProjectInfo2, ByVal Left As Integer, ByVal BottomLevel As Integer, ByVal yScale As Double, ByRef Stagecount As Integer, ByRef IsStagewise As Boolean, ByRef idxVal As Integer, ByRef SupportStress As Boolean, ByRef SelectedParam As Integer, ByRef FontType As Font, ByRef Design As SummaryTableBuilder.DesignSection, ByRef IsPressure As Boolean, ByRef ShowStress As Boolean, ByRef SoilInputData As CountryLookup.ProjectModel)
            If SupportElements.Count = 0 Then Exit Sub
            ' xval starts as the larger of the pressure unit scale and idxVal.
            Dim xval As Double = Math.Max(UnitConversions.PressureUnitScale, idxVal)
            Dim idx As Integer
            For idx = 0 To SupportElements.Count - 1
                If UnitConversions.ShowTextBoxes Then
                    ' With text boxes on, xval becomes 1.8 for this and every later element, and
                    ' elements inactive at Stagecount are skipped. With text boxes off, every
                    ' element is drawn, active or not.
                    xval = 1.8
                    If Not SupportElements(idx).IsActive(Stagecount) Then Continue For
                End If
                SupportElements(idx).Draw(graph, Coord, Left, BottomLevel, Stagecount, Wall, IsStagewise, xval, SupportStress, SelectedParam, FontType, Design, ShowStress, SoilInputData, yScale)
            Next idx
        End Sub
        ''' <summary>
        ''' Draws a tieback. The fixed length is drawn as a black outline with a FixColor core, then
        ''' a strand line from the far end to the wall head, then optional length dimensions, a
        ''' prestress label and an N/Fix label. Geometry and fading follow DrawSoilReinfSupport.
        ''' </summary>
        Public Shared Sub DrawTieback(ByRef graph As Graphics, ByVal Support As SoilReinforcement.Support, SoilTieback As Calculations.Tieback, ByVal Stagecount As Integer, ByVal Left As Integer, ByVal BottomLevel As Integer, ByRef Coord As GraphDrawing2.GraphSettings, Wall As ProjectInfoHelper.ProjectInfo2, ByRef IsStagewise As Boolean, ByRef DisplacementStage As Integer, ByRef ShowStress As Boolean, ByRef SelectedParam As Integer, ByRef FontType As Font, ByRef ShowAxialForce As Boolean, ByRef Design As SummaryTableBuilder.DesignSection)
            Dim SupportPen As New Pen(System.Drawing.Color.DimGray)
            Dim Brush As New SolidBrush(System.Drawing.Color.Black)
            Dim xS As Double = Coord.XScale
            Dim yS As Double = Coord.YScale
            Dim Formatstr As String
            Dim X1 As Integer, X3 As Integer
            Dim Y1 As Integer, Y3 As Integer
            Dim Y2 As Integer
            Dim X4 As Integer
            Dim Xmin, Ymin As Double
            Dim scalingsign As Integer, scalingsignY As Integer
            If Not Coord.ReverseXAxis Then
                scalingsign = 1
                Xmin = Coord.Xmin
            Else
                scalingsign = -1
                Xmin = Coord.Xmax
            End If
            If Not Coord.DrawCurve Then
                scalingsignY = 1
                Ymin = Coord.Ymin
            Else
                scalingsignY = -1
                Ymin = Coord.Ymax
            End If

            X1 = CInt(Left + (Support.BaseOffset - Xmin) * scalingsign * xS)
            Y1 = CInt(BottomLevel + (Support.Elevation - Ymin) * scalingsignY * yS)
            X3 = CInt(Left + (Support.BaseOffset - (Support.Lfree) * Math.Cos(Support.Angle * Math.PI / 180) - Xmin) * scalingsign * xS)
            Y3 = CInt(BottomLevel + (Support.Elevation - (Support.Lfree) * Math.Sin(Support.Angle * Math.PI / 180) - Ymin) * scalingsignY * yS)
            Y2 = CInt(BottomLevel + (Support.Elevation - (Support.Lfree + Support.Lfix) * Math.Sin(Support.Angle * Math.PI / 180) - Ymin) * scalingsignY * yS)
            X4 = CInt(Left + (Support.BaseOffset - (Support.Lfree + Support.Lfix) * Math.Cos(Support.Angle * Math.PI / 180) - Xmin) * scalingsign * xS)
            SupportPen.Color = System.Drawing.Color.DimGray
            SupportPen.DashStyle = DashStyle.Dash
            ' An inactive tieback's fixed part and strand are both drawn dashed grey from this
            ' 4-pixel pen.
            SupportPen.Width = 4
            If Support.IsActive(Stagecount) Then
                SupportPen.DashStyle = DashStyle.Solid
                SupportPen.Color = System.Drawing.Color.Black
                ' The outline is 5 pixels wide, or 6 with text boxes on, and widens to the
                ' fixed-body diameter Dfix times span in pixels when that is larger.
                SupportPen.Width = 5
                If UnitConversions.ShowTextBoxes Then SupportPen.Width = 6
                SupportPen.Width = CSng(Math.Max(SupportPen.Width, SoilTieback.Dfix * Wall.Span * xS))
                If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
                graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
                ' The core is redrawn 2 pixels narrower in FixColor over the black line, leaving a
                ' 1-pixel outline on each side. For example, width 5 gives a 3-pixel core.
                SupportPen.Color = SoilTieback.FixColor
                SupportPen.Width = SupportPen.Width - 2
            End If
            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)


            ' Any exception from the stress colour lookup is discarded, and the core keeps
            ' FixColor.
            Try
                If ShowStress And Support.IsActive(Stagecount) Then SupportPen.Color = SupportStressColor(Support, Stagecount, 2, SelectedParam)
            Catch ex As Exception
            End Try
            ' For an inactive tieback this is the only drawing of the fixed part, dashed grey at
            ' width 4.
            graph.DrawLine(SupportPen, X4, Y2, X3, Y3)
            SupportPen.Width = 2
            ' The strand is 2 pixels wide. Types 3 and 4 widen it to Dstrand times span in pixels
            ' when that is larger.
            If SoilTieback.Type = 3 Or SoilTieback.Type = 4 Then SupportPen.Width = CSng(Math.Max(SupportPen.Width, SoilTieback.Dstrand * Wall.Span * xS))

            SupportPen.Color = System.Drawing.Color.DimGray
            If Support.IsActive(Stagecount) Then SupportPen.Color = SoilTieback.StrandColor

            If IsStagewise Then SupportPen.Color = System.Drawing.Color.FromArgb(DisplacementStage, SupportPen.Color.R, SupportPen.Color.G, SupportPen.Color.B)
            ' The strand uses stress component 1, while the fixed core above uses component 2.
            If Support.IsActive(Stagecount) And ShowStress Then SupportPen.Color = SupportStressColor(Support, Stagecount, 1, SelectedParam)
            ' Like the soil-reinforcement line, this runs over the full length from the far end to
            ' the head.
            graph.DrawLine(SupportPen, X4, Y2, X1, Y1)
            ' Length dimensions appear only for active tiebacks with axial force shown whose
            ' WallIndexEnd is negative.
            If ShowAxialForce And Support.IsActive(Stagecount) And Support.WallIndexEnd < 0 Then
                ' The dimension offset is half the strand width plus 4 pixels, negated. A 2-pixel
                ' strand gives -5.
                Dim aadimen As Integer = CInt(SupportPen.Width / 2 + 4)
                Dim txtstr As String = CStr(System.Math.Round(Support.Lfix, 1)) & Wall.Panel
                aadimen *= -1
                If Support.Lfix > 0.5 Then
                    ' Endpoints are passed with the smaller x first, so the dimension is drawn the
                    ' same way whichever way the tieback points. Lengths of 0.5 or less get no
                    ' dimension.
                    If X4 < X3 Then
                        GraphDrawing2.DrawDimension(graph, X4, Y2, X3, Y3, 3, aadimen, txtstr, System.Drawing.Color.Red, UnitConversions.TitleFont, Pens.Red, True)
                    Else
                        GraphDrawing2.DrawDimension(graph, X3, Y3, X4, Y2, 3, aadimen, txtstr, System.Drawing.Color.Red, UnitConversions.TitleFont, Pens.Red, True)
                    End If
                End If
                If Support.Lfree > 0.5 Then
                    txtstr = CStr(System.Math.Round(Support.Lfree, 1)) & Wall.Panel
                    If X3 < X1 Then
                        GraphDrawing2.DrawDimension(graph, X3, Y3, X1, Y1, 3, aadimen, txtstr, System.Drawing.Color.Red, UnitConversions.TitleFont, Pens.Red, True)
                    Else
                        GraphDrawing2.DrawDimension(graph, X1, Y1, X3, Y3, 3, aadimen, txtstr, System.Drawing.Color.Red, UnitConversions.TitleFont, Pens.Red, True)
                    End If
                End If
            End If
            ' The prestress label shows the stage prestress per spacing, rounded to a whole
            ' number. Math.Round without digits rounds halves to the even neighbour.
            If Support.IsPrestressed(Stagecount) And Support.IsActive(Stagecount) Then
                If Design IsNot Nothing Then
                    ' The value is multiplied by cos(AnglePlane) when there is no Design or when
                    ' Design.ShapeType is 3. Otherwise it is left unchanged.
                    If Not Design.ShapeType = 3 Then
                        Formatstr = "Pres=" & CStr(System.Math.Round(Support.Prestress(Stagecount) / Support.Spacing)) & "/" & Wall.Material & "/" & Wall.Panel
                    Else
                        Formatstr = "Pres=" & CStr(System.Math.Round(Math.Cos(Support.AnglePlane * Math.PI / 180) * Support.Prestress(Stagecount) / Support.Spacing)) & "/" & Wall.Material & "/" & Wall.Panel
                    End If
                Else
                    Formatstr = "Pres=" & CStr(System.Math.Round(Math.Cos(Support.AnglePlane * Math.PI / 180) * Support.Prestress(Stagecount) / Support.Spacing)) & "/" & Wall.Material & "/" & Wall.Panel
                End If

                ' The text is shifted left 5 pixels per character from the middle of the fixed
                ' segment and raised 46 pixels above it. A 20-character label starts 100 pixels
                ' left of the midpoint.
                Dim txtX As Single = CSng((X4 + X3) / 2 - Formatstr.Length * 5)
                Dim txtY As Single = CSng((Y2 + Y3) / 2 - 46)

                graph.DrawString(Formatstr, FontType, Brush, txtX, txtY)
            End If
            ' Same N/Fix label as in DrawSoilReinfSupport, with the same metric and solving
            ' fallbacks and the same placement at the far end.
            If Support.IsActive(Stagecount) And ShowStress And UnitConversions.ShowMeshLines Then
                Dim PFFstr As String = CStr(System.Math.Round(Support.SubgradeReactions(Stagecount), 3))
                If UnitConversions.IsMetric Then PFFstr = CStr(System.Math.Round(Support.StressLimitB, 3))
                If UnitConversions.IsSolving Then PFFstr = CStr(System.Math.Round(Support.ForceFactorC, 3))
                PFFstr = "N=" & PFFstr
                Dim PRFstr As String = CStr(System.Math.Round(Support.UtilizationStr(Stagecount), 3))
                If UnitConversions.IsMetric Then PRFstr = CStr(System.Math.Round(Support.LoadFactor, 3))
                If UnitConversions.IsSolving Then PRFstr = CStr(System.Math.Round(Support.ForceFactorB, 3))
                PRFstr = "Fix=" & PRFstr
                Formatstr = PFFstr & "/" & PRFstr

                Dim cosfactor As Double = Math.Cos(Support.Angle * Math.PI / 180) / Math.Abs(Math.Cos(Support.Angle * Math.PI / 180))
                If cosfactor < 0.5 Then cosfactor = 0.5
                Dim txtX As Single = CSng(X4 - graph.MeasureString(Formatstr, FontType, 165).ToSize.Width * cosfactor)
                Dim txtY As Single = CSng(Y2 - (13.0 / 14.0) * graph.MeasureString(Formatstr, FontType, 165).ToSize.Height)
                graph.DrawString(Formatstr, FontType, Brush, txtX, txtY)
            End If
        End Sub
    End Class

End Module
