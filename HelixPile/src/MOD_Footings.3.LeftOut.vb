' Draws a footing's plan overlays: area and linear load outlines with labels, the footing's
' rotated corner rectangle, shaded slab finite-element results with a colour-bar legend, and
' full-width pressure arrows in section. Most routines map world to pixels as X = Xo + (x −
' Xmin)·scale and Y = Yo + (Ymax − y)·scale, so world y upward becomes screen y downward.
' CreateClosedGraphicsPathFromXYarray turns perimeter arrays from the load objects into closed
' paths. The two mesh routines pick a result by code 1–8, plot it, then pass its min and max to
' DrawShadeMeasur for the legend.
Partial Module MOD_Footings
    Partial Public Class Footing




        ''' <summary>
        ''' Builds a closed outline from matching world-coordinate arrays. Each vertex is converted
        ''' to whole pixels with the shared mapping, consecutive vertices are joined, and a last
        ''' segment runs back to the first. At least one point is needed, since index 0 is read
        ''' first; a single point yields only a zero-length closing segment. Example: Xo=20, Yo=30,
        ''' Xmin=0, Ymax=10, SCLP=5 sends (2, 4) to pixel (30, 60).
        ''' </summary>
        Public Shared Function CreateClosedGraphicsPathFromXYarray(ByRef x1() As Double, ByRef y1() As Double, ByRef MyG As GraphDrawing2.GraphSettings,
                                                            ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double) As System.Drawing.Drawing2D.GraphicsPath
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            Dim Xp(x1.GetUpperBound(0)) As Integer
            Dim Yp(x1.GetUpperBound(0)) As Integer
            Dim i As Integer = 0
            Xp(i) = MyXo + (x1(i) - MyG.Xmin) * SCLP
            Yp(i) = MyYo + (MyG.Ymax - y1(i)) * SCLP

            ' Each pass converts vertex i and links it to the already converted vertex i−1, so the
            ' path follows the array order.
            For i = 1 To Xp.GetUpperBound(0)
                Xp(i) = MyXo + (x1(i) - MyG.Xmin) * SCLP
                Yp(i) = MyYo + (MyG.Ymax - y1(i)) * SCLP
                myPath.AddLine(Xp(i - 1), Yp(i - 1), Xp(i), Yp(i))
            Next
            i = Xp.GetUpperBound(0)
            Xp(i) = MyXo + (x1(i) - MyG.Xmin) * SCLP
            Yp(i) = MyYo + (MyG.Ymax - y1(i)) * SCLP
            ' Closing segment from the last vertex back to the first; for a two-point line this
            ' retraces the same segment.
            myPath.AddLine(Xp(i), Yp(i), Xp(0), Yp(0))
            Return myPath
        End Function


        ''' <summary>
        ''' Draws every area load of this footing for load case MyN through DrawAreaLoadFooting,
        ''' filling each with OrangeRed.
        ''' </summary>
        Public Sub DrawAreaLoads(ByRef g As Graphics, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double)
            For Each MyL As MOD_AreaLoad.AreaLoad In Me.MyAreaLoads
                DrawAreaLoadFooting(g, MyL, Color.OrangeRed, MyN, MyG, MyXo, MyYo, SCLP)
            Next
        End Sub
        ''' <summary>
        ''' Shades one area load for case MyN. Inactive loads are skipped. The perimeter from
        ''' GetPerimeterPTS is filled with a 50% hatch over a transparent background and outlined in
        ''' red, and the pressure value with its unit is written at the mean of the vertex
        ''' coordinates. Any exception ends the drawing silently, so a partly drawn load can stay on
        ''' screen.
        ''' </summary>
        Public Sub DrawAreaLoadFooting(ByRef g As Graphics, ByRef L As MOD_AreaLoad.AreaLoad, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double)
            Try
                If L.IsActive(MyN) = False Then Exit Sub
                Dim x1() As Double
                Dim y1() As Double
                L.GetPerimeterPTS(x1, y1, Me)
                Dim myPath = CreateClosedGraphicsPathFromXYarray(x1, y1, MyG, MyXo, MyYo, SCLP)
                Dim b As New System.Drawing.Drawing2D.HatchBrush(Drawing.Drawing2D.HatchStyle.Percent50, Fcolor, Color.Transparent)
                g.FillPath(b, myPath)
                g.DrawPath(Pens.Red, myPath)
                ' The label anchor is the plain average of the vertices, not the area centroid;
                ' for a square the two coincide, but repeated or unevenly spaced vertices pull the
                ' average toward them.
                Dim xC As Double = Array_FindAverage(x1)
                Dim yC As Double = Array_FindAverage(y1)
                Dim myStr As String = L.q(MyN) & MOD_3D_Project.GeneralInfo.UnitS
                Dim P As PointF
                ' Same mapping as the outline, but kept as floating point because DrawString takes
                ' a PointF.
                P.X = MyXo + (xC - MyG.Xmin) * SCLP
                P.Y = MyYo + (MyG.Ymax - yC) * SCLP
                g.DrawString(myStr, MyFontMedium, Brushes.Red, P)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Draws every linear load of this footing for case MyN in the caller's colour.
        ''' </summary>
        Public Sub DrawLinearLoads(ByRef g As Graphics, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double)
            For Each MyL As LinearLoadModule.LinearLoad In Me.MyLinearLoads
                DrawLinearLoadFooting(g, MyL, Fcolor, MyN, MyG, MyXo, MyYo, SCLP)
            Next
        End Sub
        ''' <summary>
        ''' Draws one active linear load as a 2-pixel path through the points from GetLinePTS and
        ''' labels its first two points with a force-per-length value. Because the path is closed, a
        ''' two-point load is drawn there and back along the same segment. With fewer than two
        ''' points the label loop fails on x1(1); the exception is caught and the rest is skipped.
        ''' </summary>
        Public Sub DrawLinearLoadFooting(ByRef g As Graphics, ByRef L As LinearLoadModule.LinearLoad, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double)
            Try
                If L.IsActive(MyN) = False Then Exit Sub

                Dim x1() As Double
                Dim y1() As Double

                L.GetLinePTS(x1, y1, Me)
                Dim p As New Pen(Fcolor, 2)

                Dim myPath = CreateClosedGraphicsPathFromXYarray(x1, y1, MyG, MyXo, MyYo, SCLP)
                g.DrawPath(p, myPath)

                ' Both labels are built from GetStartLoad(MyN) and placed at points 0 and 1.
                For i As Integer = 0 To 1
                    Dim myStr As String = L.GetStartLoad(MyN) & MOD_3D_Project.GeneralInfo.UnitF & "/" & MOD_3D_Project.GeneralInfo.UnitL
                    Dim P2 As PointF
                    P2.X = MyXo + (x1(i) - MyG.Xmin) * SCLP
                    P2.Y = MyYo + (MyG.Ymax - y1(i)) * SCLP
                    g.DrawString(myStr, MyFontMedium, Brushes.Red, P2)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Fills x1 and y1 with the four plan corners of the Bx by By footing around (x, y), in the
        ''' order (+,−), (−,−), (−,+), (+,+) relative to the centre. It then rotates them about the
        ''' centre by THETA, converted from degrees to radians. Example: x=y=0, Bx=2, By=4 gives
        ''' (1,−2), (−1,−2), (−1,2), (1,2) before rotation. Any arrays passed in are replaced by the
        ''' ReDim.
        ''' </summary>
        Public Sub GenerateCoordinatePath(ByRef x1() As Double, ByRef y1() As Double)
            ReDim x1(3)
            ReDim y1(3)
            x1(0) = Me.x + Me.Bx / 2
            x1(1) = Me.x - Me.Bx / 2
            x1(2) = x1(1)
            x1(3) = x1(0)


            y1(0) = Me.y - Me.By / 2
            y1(1) = y1(0)
            y1(2) = Me.y + Me.By / 2
            y1(3) = y1(2)
            ' An unrotated footing keeps the axis-aligned corners and skips the rotation call.
            If THETA = 0 Then Exit Sub
            Rotate_CoordinatesMult(x1, y1, Me.x, Me.y, Me.THETA * Math.PI / 180)
        End Sub




        ''' <summary>
        ''' Colours each quad of the stored mesh result for case MyN by the chosen code (1 Dx, 2 Dy,
        ''' 3 Dz, 4 qx, 5 qy, 6 mxx, 7 myy, 8 reactions). Every quad is scaled against the mesh-wide
        ''' min and max, so colours compare across quads. It then optionally overlays the undeformed
        ''' and deformed meshes and draws a legend for the same range.
        ''' </summary>
        Public Sub DrawMesh(ByRef g As Graphics, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double, ByRef ShowLoads As Boolean, ByRef ShowName As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySlabFEMResults As Integer)
            ' With no results at all there is nothing to draw, legend included.
            If Me.CapMeshResults Is Nothing Then Exit Sub
            Dim MyZ = Math.Min(MyN, Me.IsActive.GetUpperBound(0))
            Dim MyBrush As New SolidBrush(Fcolor)
            Dim MyPen As Pen = New Pen(Color.Black)
            Dim AddP As Double = 0.1
            Dim nINT As Integer = 10
            ' Deformation scale that maps the largest in-plane displacement magnitude to one world
            ' unit. Example: Dxmin=−0.02, Dymin=−0.01, Dxmax=0.005, Dymax=0.01 gives max(0.02,
            ' 0.01)=0.02, so AddD=50.
            Dim AddD As Double = 1 / Math.Max(Math.Abs(Math.Min(CapMeshResults(MyN).Dxmin, CapMeshResults(MyN).Dymin)), Math.Max(CapMeshResults(MyN).Dxmax, CapMeshResults(MyN).Dymax))
            Dim a, b As Double
            Dim Ti As String
            If Not IsNothing(CapMeshResults(MyN)) Then


                With CapMeshResults(MyN)
                    For i As Integer = 0 To .Quads.Count - 1
                        ' a and b keep the range of the chosen result; every quad sets the same
                        ' values, so the last pass leaves the bounds used by the legend.
                        Select Case MySlabFEMResults
                            Case 1  ' DX
                                CapMeshResults(MyN).Quads(i).PlotDx(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).Dxmin, CapMeshResults(MyN).Dxmax)
                                a = CapMeshResults(MyN).Dxmax
                                b = CapMeshResults(MyN).Dxmin
                                Ti = "Dx (" & MyI.UnitD & ")"
                            Case 2    ' DY
                                CapMeshResults(MyN).Quads(i).PlotDy(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).Dymin, CapMeshResults(MyN).Dymax)
                                a = CapMeshResults(MyN).Dymax
                                b = CapMeshResults(MyN).Dymin
                                Ti = "Dy (" & MyI.UnitD & ")"
                            Case 3    ' DZ
                                CapMeshResults(MyN).Quads(i).PlotDz(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).AgMin, CapMeshResults(MyN).AgMax)
                                a = CapMeshResults(MyN).AgMax
                                b = CapMeshResults(MyN).AgMin
                                Ti = "Dz (" & MyI.UnitD & ")"
                            Case 4    ' Q1
                                CapMeshResults(MyN).Quads(i).PlotQ1(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).ArMin, CapMeshResults(MyN).ArMax)
                                a = CapMeshResults(MyN).ArMax
                                b = CapMeshResults(MyN).ArMin
                                Ti = "qx (" & MyI.UnitF & " / " & MyI.UnitL & ")"
                            Case 5    ' Q2
                                CapMeshResults(MyN).Quads(i).PlotQ2(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).AsMin, CapMeshResults(MyN).AsMax)
                                a = CapMeshResults(MyN).AsMax
                                b = CapMeshResults(MyN).AsMin
                                Ti = "qy (" & MyI.UnitF & " / " & MyI.UnitL & ")"
                            Case 6    ' M11
                                CapMeshResults(MyN).Quads(i).Plotm11(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).AoMin, CapMeshResults(MyN).AoMax)
                                a = CapMeshResults(MyN).AoMax
                                b = CapMeshResults(MyN).AoMin
                                Ti = "mxx (" & MyI.UnitM & " / " & MyI.UnitL & ")"
                            Case 7    ' M22
                                CapMeshResults(MyN).Quads(i).Plotm22(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).ApMin, CapMeshResults(MyN).ApMax)
                                a = CapMeshResults(MyN).ApMax
                                b = CapMeshResults(MyN).ApMin
                                Ti = "myy (" & MyI.UnitM & " / " & MyI.UnitL & ")"
                            Case 8   ' REACTIONS
                                CapMeshResults(MyN).Quads(i).PlotRec(MyXo, MyYo, MyG, SCLP, g, CapMeshResults(MyN).AkMin, CapMeshResults(MyN).AkMax)
                                a = CapMeshResults(MyN).AkMax
                                b = CapMeshResults(MyN).AkMin
                        End Select
                    Next


                    ' Overlays come after the colour fill so their lines stay visible over the
                    ' shaded quads.
                    If LateralPileDrawing.DrawingSettings.ShowStressRatios = True Then
                        For i As Integer = 0 To .Quads.Count - 1

                            CapMeshResults(MyN).Quads(i).PlotOriginal(MyXo, MyYo, MyG, SCLP, g)
                        Next
                    End If
                    If SlabDeformedMeshIsVisible = True Then
                        For i As Integer = 0 To .Quads.Count - 1
                            ' AddD is passed so displacements are magnified by the scale computed
                            ' above.
                            CapMeshResults(MyN).Quads(i).PlotDeformedMesh(MyXo, MyYo, MyG, SCLP, g, AddD)
                        Next
                    End If
                End With
            End If


            'PLOT SCALE
            Dim xStart As Integer = 100
            Dim yStart As Integer = 100
            Dim dy As Integer = 130
            Dim nIntervals As Integer = 10
            ' The legend runs from b (minimum) at the top to a (maximum) at the bottom. It has 10
            ' bands of 13 pixels in a 15 by 130 box at pixel (100, 100), with font size 8 and
            ' values rounded to 2 decimals.
            If MySlabFEMResults > 0 Then DrawShadeMeasur(g, xStart, yStart, 15, dy, b, a, nIntervals, Ti, 8, 255, 0, 0, 0, 0, 255, 2)
        End Sub
        ''' <summary>
        ''' Variant of DrawMesh that reads the slab of this footing's pile group in the design
        ''' section's systematic FEM model, indexed by id, instead of the stored CapMeshResults. The
        ''' slab plots the chosen result code itself. The legend range then comes from its
        ''' PileCapResults through the same code-to-field table, with code 8 titled as reactions.
        ''' </summary>
        Public Sub DrawMeshFEM(ByRef g As Graphics, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double, ByRef ShowLoads As Boolean, ByRef ShowName As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As MOD_DesignSection.DesignSection, ByRef MySlabFEMResults As Integer)

            Dim MyZ = Math.Min(MyN, Me.IsActive.GetUpperBound(0))
            Dim MyBrush As New SolidBrush(Fcolor)
            Dim MyPen As Pen = New Pen(Color.Black)
            Dim AddP As Double = 0.1
            Dim nINT As Integer = 10

            ' Deformation magnification comes from the FEM model's own scale rather than being
            ' derived from displacement limits here.
            Dim FCT As Double = CDbl(DS.systematicFEMmodel.getScale)
            Dim a, b As Double
            Dim Ti As String

            ' Code 0 skips the colour fill and, further down, the legend.
            If MySlabFEMResults > 0 Then
                DS.systematicFEMmodel.pilegroups(id).slab.Plot(MyXo, MyYo, MyG, SCLP, g, MySlabFEMResults)
            End If
            If LateralPileDrawing.DrawingSettings.ShowStressRatios = True Then
                DS.systematicFEMmodel.pilegroups(id).slab.PlotOriginal(MyXo, MyYo, MyG, SCLP, g)
            End If
            If SlabDeformedMeshIsVisible = True Then
                DS.systematicFEMmodel.pilegroups(id).slab.PlotDeformedMesh(MyXo, MyYo, MyG, SCLP, g, FCT)
            End If


            'PLOT SCALE
            Dim xStart As Integer = 100
            Dim yStart As Integer = 100
            Dim dy As Integer = 130
            Dim nIntervals As Integer = 10


            ' Chooses legend bounds a (max) and b (min) and the title with units to match what the
            ' slab plotted.
            Select Case MySlabFEMResults

                Case 1  ' DX
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dxmax
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dxmin
                    Ti = "Dx (" & MyI.UnitD & ")"
                Case 2    ' DY
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dymax
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dymin
                    Ti = "Dy (" & MyI.UnitD & ")"
                Case 3    ' DZ
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dzmax
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Dzmin
                    Ti = "Dz (" & MyI.UnitD & ")"
                Case 4    ' Q1
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.q1max
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.q1min
                    Ti = "qx (" & MyI.UnitF & " / " & MyI.UnitL & ")"
                Case 5    ' Q2
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.q2max
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.q2min
                    Ti = "qy (" & MyI.UnitF & " / " & MyI.UnitL & ")"
                Case 6    ' M11
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.m11max
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.m11min
                    Ti = "mxx (" & MyI.UnitM & " / " & MyI.UnitL & ")"
                Case 7    ' M22
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.m22max
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.m22min
                    Ti = "myy (" & MyI.UnitM & " / " & MyI.UnitL & ")"
                Case 8    ' REACTIONS
                    a = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Recmax
                    b = DS.systematicFEMmodel.pilegroups(id).slab.PileCapResults.Recmin
                    Ti = "Reaction (" & MyI.UnitFy & ")"
            End Select
            If MySlabFEMResults > 0 Then DrawShadeMeasur(g, xStart, yStart, 15, dy, b, a, nIntervals, Ti, 8, 255, 0, 0, 0, 0, 255, 2)

        End Sub


        ''' <summary>
        ''' Draws a vertical colour-bar legend of nINT equal bands starting at (MyX, MyY). Each
        ''' band's top edge is labelled VAL1 + RATIO·DV and the bottom edge VAL2, so VAL1 sits at
        ''' the top. Band colours come from Coloring.getColor with a fraction falling from 1 on the
        ''' first band to 0 on the last. Example: VAL1=−2, VAL2=3, nINT=10 gives DV=0.5, labels −2,
        ''' −1.5, …, 2.5, then 3 at the bottom. Errors are swallowed, leaving whatever was already
        ''' drawn.
        ''' </summary>
        Public Sub DrawShadeMeasur(ByRef g As Graphics,
                                   ByRef MyX As Integer, ByRef MyY As Integer,
                                   ByRef MyW As Integer, ByRef MyH As Integer,
                                   ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer,
                                   ByRef myTitle As String, ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByVal rounding As Integer)
            Dim Mypen As Pen = New Pen(Color.Black)
            Dim MyBrush As New SolidBrush(Color.Red)
            Dim MyFont As Font = New Font("Arial", Fsize)
            Dim MyBrushFont As New SolidBrush(Color.Black)
            MyBrush.Color = System.Drawing.Color.FromArgb(R1, G1, B1)
            Dim Ti As String
            Dim DV As Double = (VAL2 - VAL1) / nINT
            Try
                Dim i As Integer
                Dim xL As Integer
                Dim yW As Integer
                Dim yH As Integer
                Dim RATIO As Integer
                Dim xText As Integer
                Dim Mydr As Double
                Dim Mydg As Double
                Dim Mydb As Double
                Dim dy As Integer
                Dim idrawN As Integer
                i = nINT
                xL = MyX
                yW = MyW
                xText = xL + MyW + 5
                Mydr = (R2 - R1) / i
                Mydg = (G2 - G1) / i
                Mydb = (B2 - B1) / i


                ' Integer band height, so the bands can end a few pixels off MyH while the final
                ' label is still placed at MyY + MyH; MyH=130 with 10 bands gives exactly 13.
                dy = MyH / i


                ' idrawN is how many bands share one label, at most 2: 15/dy is capped at 2 and
                ' rounded on assignment, so dy=13 gives 1.15 → 1 (every band labelled) and dy=8
                ' gives 1.875 → 2 (every second band).
                idrawN = 1
                If dy < 15 Then
                    idrawN = Math.Min(2, 15 / dy)
                End If
                ' Starting one below idrawN makes sure the first band gets a label.
                Dim iCount As Integer = idrawN - 1

                For RATIO = 0 To nINT - 1
                    Dim rr As Integer = R1 + Mydr * RATIO
                    Dim gg As Integer = G1 + Mydg * RATIO
                    Dim bb As Integer = B1 + Mydb * RATIO
                    ' The colour fraction runs from 1 on the first band down to 0 on the last.
                    MyBrush.Color = Coloring.getColor(1 - RATIO / (nINT - 1), 0, 1, True)
                    yH = MyY + dy * RATIO
                    g.FillRectangle(MyBrush, xL, yH, yW, dy)
                    g.DrawRectangle(Mypen, xL, yH, yW, dy)
                    ' Value at this band's top edge, rounded to the requested decimals and turned
                    ' into text.
                    Ti = Math.Round(VAL1 + RATIO * DV, rounding)
                    iCount = iCount + 1
                    If iCount = idrawN Then
                        g.DrawString(Ti, MyFont, MyBrushFont, xText, yH - 5)
                        g.DrawLine(Mypen, xL + yW, yH, xL + yW + 5, yH)
                        iCount = 0
                    End If

                Next RATIO
                Ti = Math.Round(VAL2, rounding)
                ' The loop labels only top edges, so VAL2 is written separately at the box's
                ' bottom edge.
                g.DrawString(Ti, MyFont, MyBrushFont, xText, MyY + MyH - 5)
                g.DrawString(myTitle, MyFont, MyBrushFont, MyX - 5, MyY - 20)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Draws full-width area loads as arrow bands across a section cut at mid-height of
        ''' y1Min..y1Max, where a horizontal line crosses the footing outline. With OptShowFactored,
        ''' the design pressures of loads flagged as full-area are summed into one band scaled to
        ''' 1.5 times the footing thickness. Otherwise each area load's design pressure is drawn as
        ''' its own band. Nothing is drawn when there are no area loads or no intersections.
        ''' </summary>
        Public Sub DrawFullAreaLoads(ByRef g As Graphics, ByRef MyN As Integer, ByRef Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font, ByRef DS As MOD_DesignSection.DesignSection, ByVal OptShowFactored As Boolean, ByRef y1Max As Double, ByRef y1Min As Double)
            If Me.MyAreaLoads.Count = 0 Then Exit Sub
            Dim x1 As New List(Of Double)
            Dim x2 As Double

            Dim yp As Double

            yp = 0.5 * (y1Max + y1Min)


            ' Intersections are taken in pairs, entry then exit, so each pair bounds one solid
            ' stretch of the section.
            x1 = ReturnListOfIntersectsAtY(yp)

            Dim my_q As Double = 0
            Dim SCLB As Double
            Dim MySoil As New SoilCodeDefaults.SoilCodeSet
            Reset_SoilCode(MySoil)
            ' Fills MySoil with the user code set for case MyN, which ReturnDesignPressure uses to
            ' compute pressures.
            DS.Return_TempUserCode(MyN, DS.Return_UserCodeIndex, MySoil)

            If x1.Count = 0 Then Exit Sub
            If OptShowFactored = True Then
                For Each MyL As MOD_AreaLoad.AreaLoad In Me.MyAreaLoads
                    If MyL.IsFullAreaLoad = True Then my_q = my_q + MyL.ReturnDesignPressure(MyN, MySoil, 1)
                Next
                If my_q = 0 Then Exit Sub
                ' Scale that makes the summed pressure arrow 1.5·T·YScale pixels long. Example:
                ' T=2, YScale=20, my_q=100 gives SCLB=0.6, so the arrow is 60 pixels.
                SCLB = 1.5 * Me.T * MyG.YScale / Math.Abs(my_q)


                For i As Integer = 0 To x1.Count - 1 Step 2
                    ' Positive pressure starts its arrows at z + T and negative pressure at z, so
                    ' the two signs sit on opposite faces.
                    Dim yBottom As Double = z + Me.T

                    If my_q < 0 Then yBottom = z
                    Dim x_av As Double = x1(i)
                    Dim x_av2 As Double = x1(i + 1)

                    Me.DrawFullAreaLoadSide(g, my_q, Xo, Yo, MyG, DS.ProjectInfo, SCLB, ShowTransparentB, TranLevel, MyFont, Color.Red, x_av, x_av2, yBottom, True)
                    ' Copies the ByRef end values back into the intersection list after the call.
                    x1(i + 1) = x_av2
                    x1(i) = x_av

                Next


            Else
                Dim q1 As Double

                Reset_SoilCode(MySoil)
                For Each MyL As MOD_AreaLoad.AreaLoad In Me.MyAreaLoads
                    my_q = MyL.ReturnDesignPressure(MyN, MySoil, 1)
                    For i As Integer = 0 To x1.Count - 1 Step 2
                        Dim yBottom As Double = z + Me.T
                        If my_q < 0 Then yBottom = z
                        Dim x_av As Double = x1(i)
                        Dim x_av2 As Double = x1(i + 1)

                        Me.DrawFullAreaLoadSide(g, my_q, Xo, Yo, MyG, DS.ProjectInfo, SCLB, ShowTransparentB, TranLevel, MyFont, Color.Red, x_av, x_av2, yBottom, True)
                        x1(i + 1) = x_av2


                        x1(i) = x_av

                    Next

                Next
            End If
        End Sub
    End Class
End Module
