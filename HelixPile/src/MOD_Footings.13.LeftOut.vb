' Offers plan-geometry queries, uplift water pressure and 2D section plots of slab results for a
' footing cap. DrawCapResults2Dsection picks one of six plotting routines by result code. Each
' routine finds where the cap outline crosses the horizontal line yAVE and samples every crossed
' interval at roughly 0.5-unit spacing. It reads a value at each sample and passes the points to
' Draw_Along_Points, which fills a closed diagram against a baseline pixel row and can label the
' extreme values. The slab-strip helpers filter strips by kind, collect their distinct directions
' and copy global envelope values between two footings.
Partial Module MOD_Footings
    Partial Class Footing

        ''' <summary>
        ''' Builds a closed polyline from the footing's path points, offsets it by dOff and tests
        ''' whether (xP, yP) lies inside the offset shape; returns False when no path points come
        ''' back.
        ''' </summary>
        Public Function PointIsWithinOffset(ByRef xP As Double, ByRef yP As Double, ByRef dOff As Double) As Boolean

            Dim P As Double(), Q As Double()

            ' GeneratePathPTS fills P and Q by reference with matching x and y coordinates; Q is
            ' read with the same indexes as P, so it must be at least as long.
            GeneratePathPTS(P, Q, True, False)

            Dim D As New sPolylineType
            If (P Is Nothing) Then Return False

            For i As Integer = 0 To P.Count - 1
                D.addVertex(P(i), Q(i), 0)
            Next
            ' Marking the polyline closed makes the offset and the bounds test treat the path as a
            ' polygon rather than an open line.
            D.closed = True

            Dim dP As sPolylineType = D.calcOffset(dOff)
            Return dP.isInBounds(xP, yP)

        End Function
        ''' <summary>
        ''' Returns the plan distance from pile iPile to its nearest other pile, or 0 when there are
        ''' no piles. The search starts at 100, so a single pile, or one whose neighbours are all
        ''' farther than 100, returns 100. Example: piles at (0,0) and (3,4) give 5.
        ''' </summary>
        Public Function ClosestPileDistance(ByRef iPile As Integer) As Double
            If (Piles.Count = 0) Then Return 0
            Dim ClosestDistance As Double = 100, tmpDistance As Double
            For i = 0 To Piles.Count - 1
                If (i <> iPile) Then
                    ' Euclidean distance in plan; Math.Pow(...,2) and ^2 compute the same square.
                    tmpDistance = Math.Sqrt(Math.Pow(Piles(iPile).MyPile.X() - Piles(i).MyPile.X(), 2) + (Piles(iPile).MyPile.Y() - Piles(i).MyPile.Y()) ^ 2)
                    ClosestDistance = Math.Min(ClosestDistance, tmpDistance)
                End If
            Next
            Return ClosestDistance
        End Function
        ''' <summary>
        ''' Uplift pressure under the cap at station iST. It is zero when the water elevation uY is
        ''' at or below the cap level z. Otherwise it is head times DS.Water.g times ConvG. A pile
        ''' raft uses the full head; other caps cap the head at the thickness T. Example: uY=10,
        ''' z=7, T=2, g=10, ConvG=1 gives 20 for a cap, 30 for a raft.
        ''' </summary>
        Public Function UpliftWaterPressure(ByRef DS As MOD_DesignSection.DesignSection, ByRef iST As Integer) As Double
            Dim uYAVE As Integer
            ' uYAVE is filled by Water_EL but not used afterwards here.
            Dim uY As Double = MODwater.Water_EL(iST, x, DS, uYAVE)
            If (uY <= z) Then Return 0

            If (TreatAsPileRaft) Then
                Return (uY - z) * DS.Water.g * DS.ProjectInfo.ConvG
            Else
                Return Math.Min(uY - z, T) * DS.Water.g * DS.ProjectInfo.ConvG
            End If
        End Function
        ''' <summary>
        ''' Maps a result code to a plotting routine: 3 settlement, 4 and 5 shear, 6 and 7 moment, 8
        ''' base pressure. Any other code draws nothing. The fill colour is chosen here, and the
        ''' outline is always black.
        ''' </summary>
        Public Sub DrawCapResults2Dsection(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef ShowMinMaxB As Boolean, ByRef MySlabFEMresults As Integer, ByRef SCL As Double, ByRef yDrawPixel As Integer)

            Select Case MySlabFEMresults

                Case 3
                    DrawCapSettlement(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.LightGreen, Pens.Black, ShowMinMaxB)
                Case 4
                    DrawCapShearXX(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.LightCyan, Pens.Black, ShowMinMaxB)
                Case 5
                    DrawCapShearYY(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.LightCyan, Pens.Black, ShowMinMaxB)
                Case 6
                    DrawCapMomentXX(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.LightGreen, Pens.Black, ShowMinMaxB)
                Case 7
                    DrawCapMomentYY(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.LightGreen, Pens.Black, ShowMinMaxB)
                Case 8
                    DrawCapBasePressures(MyN, yAVE, g, Xo, Yo, MyG, SCL, yDrawPixel, Brushes.Orange, Pens.Black, ShowMinMaxB)
                Case Else
                    Exit Sub

            End Select


        End Sub
        ''' <summary>
        ''' Plots the Mxx slab moment along the horizontal cut at yAVE for load index MyN, one
        ''' filled diagram per interval inside the cap outline.
        ''' </summary>
        Public Sub DrawCapMomentXX(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            ' Crossings are read in pairs (kk, kk+1), each pair being the entry and exit x of one
            ' interval inside the outline.
            xINTERSECT = ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub

            Dim interStep As Double = 0.5
            ' The axis label is moment units per length unit.
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitM & "/" & MOD_3D_Project.GeneralInfo().UnitL
            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2

                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                ' The interval length over 0.5 is converted to Integer, so it is rounded; the
                ' floor of 2 gives even very short spans at least three samples. Example:
                ' crossings 1.0 and 4.2 give 3.2/0.5 = 6.4, rounded to 6.
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                ' The loop is inclusive, so MeshPathPoints+1 samples are taken and both crossing
                ' points are included.
                For i As Integer = 0 To MeshPathPoints
                    ' Example: for crossings 1.0 and 4.2 with 6 steps, xP runs 1.0, 1.533, 2.067
                    ' and so on up to 4.2.
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints

                    Dim SlabResult As Double
                    ' ModelType 0 reads CapMeshResults for load index MyN; any other model type
                    ' reads the pile group's slab in the section's systematic FEM model, looked up
                    ' by this footing's id.
                    If (MOD_3D_Project.DesignSections(nDesignSection).ModelType = 0) Then
                        SlabResult = CapMeshResults(MyN).getMxxslabValue(xP, yAVE)
                    Else
                        SlabResult = MOD_3D_Project.DesignSections(nDesignSection).systematicFEMmodel.pilegroups(Me.id).slab.getMxslabValue(MyN, xP, yAVE)
                    End If
                    ' NaN means no value at that point, so the sample is dropped; the kept points
                    ' stay in increasing x order.
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If
                Next

                ' At least two points are needed to draw a segment; an interval with fewer is
                ' skipped silently.
                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same sampling and drawing as DrawCapMomentXX, but for the Myy slab moment.
        ''' </summary>
        Public Sub DrawCapMomentYY(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            xINTERSECT = ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub


            Dim interStep As Double = 0.5
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitM & "/" & MOD_3D_Project.GeneralInfo().UnitL
            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2

                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                For i As Integer = 0 To MeshPathPoints
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints

                    Dim SlabResult As Double
                    If (MOD_3D_Project.DesignSections(nDesignSection).ModelType = 0) Then
                        SlabResult = CapMeshResults(MyN).getMyyslabValue(xP, yAVE)
                    Else
                        SlabResult = MOD_3D_Project.DesignSections(nDesignSection).systematicFEMmodel.pilegroups(Me.id).slab.getMyslabValue(MyN, xP, yAVE)
                    End If
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If
                Next

                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same sampling and drawing as the moment plots, but for vertical slab displacement,
        ''' labelled with the displacement unit.
        ''' </summary>
        Public Sub DrawCapSettlement(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            xINTERSECT = Me.ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub


            Dim interStep As Double = 0.5
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitD
            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2

                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                For i As Integer = 0 To MeshPathPoints
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints

                    Dim SlabResult As Double

                    If (MOD_3D_Project.DesignSections(nDesignSection).ModelType = 0) Then
                        SlabResult = CapMeshResults(MyN).getDzslabValue(xP, yAVE)
                    Else
                        SlabResult = MOD_3D_Project.DesignSections(nDesignSection).systematicFEMmodel.pilegroups(Me.id).slab.getDZslabValue(MyN, xP, yAVE)
                    End If
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If

                Next

                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If

            Next

        End Sub
        ''' <summary>
        ''' Same sampling and drawing as the moment plots, but for shear Qx, labelled as force per
        ''' length.
        ''' </summary>
        Public Sub DrawCapShearXX(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            xINTERSECT = ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub

            Dim interStep As Double = 0.5
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitF & "/" & MOD_3D_Project.GeneralInfo().UnitL
            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2

                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                For i As Integer = 0 To MeshPathPoints
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints

                    Dim SlabResult As Double
                    If (MOD_3D_Project.DesignSections(nDesignSection).ModelType = 0) Then
                        SlabResult = CapMeshResults(MyN).getqxslabValue(xP, yAVE)
                    Else
                        SlabResult = MOD_3D_Project.DesignSections(nDesignSection).systematicFEMmodel.pilegroups(Me.id).slab.getQxslabValue(MyN, xP, yAVE)
                    End If
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If
                Next

                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Next


        End Sub
        ''' <summary>
        ''' Same sampling and drawing as DrawCapShearXX, but for shear Qy.
        ''' </summary>
        Public Sub DrawCapShearYY(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            xINTERSECT = ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub

            Dim interStep As Double = 0.5
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitF & "/" & MOD_3D_Project.GeneralInfo().UnitL
            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2

                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                For i As Integer = 0 To MeshPathPoints
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints

                    Dim SlabResult As Double
                    If (MOD_3D_Project.DesignSections(nDesignSection).ModelType = 0) Then
                        SlabResult = CapMeshResults(MyN).getqyslabValue(xP, yAVE)
                    Else
                        SlabResult = MOD_3D_Project.DesignSections(nDesignSection).systematicFEMmodel.pilegroups(Me.id).slab.getQyslabValue(MyN, xP, yAVE)
                    End If
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If
                Next

                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same sampling as the other plots, but it always reads base reactions from
        ''' CapMeshResults, whatever the design section's ModelType. The values are labelled with
        ''' the stress unit.
        ''' </summary>
        Public Sub DrawCapBasePressures(ByRef MyN As Integer, ByRef yAVE As Double, ByRef g As Graphics, ByRef Xo As Double, ByRef Yo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCL As Double, ByRef yDrawPixel As Integer, ByRef myfillbrush As Brush, ByRef MyPen As Pen, ByRef ShowMinMaxB As Boolean)

            Dim xINTERSECT As List(Of Double) = New List(Of Double)
            xINTERSECT = ReturnListOfIntersectsAtY(yAVE)
            If (xINTERSECT.Count = 0) Then Exit Sub

            Dim interStep As Double = 0.5
            Dim UnitDraw As String = MOD_3D_Project.GeneralInfo().UnitS
            Dim SlabResult As Double

            For kk As Integer = 0 To xINTERSECT.Count - 1 Step 2
                Dim xPath As New List(Of Double)
                Dim yPath As New List(Of Double)
                Dim MeshPathPoints As Integer = (xINTERSECT(kk + 1) - xINTERSECT(kk)) / interStep
                MeshPathPoints = Math.Max(MeshPathPoints, 2)
                Dim xP As Double
                For i As Integer = 0 To MeshPathPoints
                    xP = xINTERSECT(kk) + i * (xINTERSECT(kk + 1) - xINTERSECT(kk)) / MeshPathPoints


                    SlabResult = CapMeshResults(MyN).getReactionslabValue(xP, yAVE)
                    If Not (Double.IsNaN(SlabResult)) Then
                        xPath.Add(xP)
                        yPath.Add(SlabResult)
                    End If
                Next

                If xPath.Count > 1 Then
                    Draw_Along_Points(g, yDrawPixel, xPath, yPath, MyG, SCL, Xo, Yo, myfillbrush, MyPen, 0, UnitDraw, ShowMinMaxB, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Draws one filled result diagram. Pixel x is Xo + (x - Xmin) * XScale. Pixel y is yPixel
        ''' - value * SCLDraw + Offset * YScale, so positive values rise above the baseline row.
        ''' Example: yPixel 200, value 2.5, SCLDraw 10 and Offset 0 give row 175. The shape is the
        ''' value curve, then back to the baseline and across to the start.
        ''' </summary>
        Shared Sub Draw_Along_Points(ByRef g As Graphics, ByRef yPixel As Integer, ByRef x1 As List(Of Double), ByRef valI As List(Of Double), MyG As GraphDrawing2.GraphSettings, SCLDraw As Double, Xo As Double, Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, MyUnit As String, ByRef Show_MinMaxB As Boolean, ByRef iRound As Integer)

            Dim myfont As Font = New Font("Arial", 8, FontStyle.Regular)
            Dim MybrushPold As SolidBrush = New SolidBrush(Color.Black), MybrushNeg As SolidBrush = New SolidBrush(Color.Black)
            Dim PScale As Double = MyG.XScale, LScale As Double = MyG.YScale
            Dim pGraph As New System.Drawing.Drawing2D.GraphicsPath
            Dim X1y As Integer, X1x As Integer, x2x As Integer, x2y As Integer
            Dim i As Integer
            Dim x1yMIN As Double, x1yMax As Double

            Dim iMinValue As Integer = 0, iMaxValue As Integer = 0
            Try

                Dim ncount As Integer = valI.Count - 1
                i = 0
                ' The double-valued pixel expressions are assigned to Integer variables, so they
                ' are rounded to whole pixels.
                X1y = yPixel - valI(i) * SCLDraw + Offset * LScale
                X1x = Xo + (x1(i) - MyG.Xmin) * PScale
                ' The extremes start clamped at zero with index 0, so only a negative minimum or a
                ' positive maximum ever becomes a label.
                x1yMIN = Math.Min(valI(i), 0)
                x1yMax = Math.Max(valI(i), 0)
                For i = 1 To ncount
                    x2y = yPixel - valI(i) * SCLDraw + Offset * LScale
                    x2x = Xo + (x1(i) - MyG.Xmin) * PScale
                    pGraph.AddLine(X1x, X1y, x2x, x2y)
                    If (valI(i) > x1yMax) Then
                        iMaxValue = i
                        x1yMax = valI(i)
                    End If
                    If (valI(i) < x1yMIN) Then
                        iMinValue = i
                        x1yMIN = valI(i)
                    End If
                    X1x = x2x
                    X1y = x2y
                Next
                ' This closes the diagram: a segment from the baseline under the last x up to the
                ' last curve point, then one along the baseline back to the first x.
                i = ncount
                x2y = yPixel
                x2x = Xo + (x1(i) - MyG.Xmin) * PScale
                pGraph.AddLine(x2x, x2y, X1x, X1y)

                i = 0
                X1x = Xo + (x1(i) - MyG.Xmin) * PScale
                X1y = yPixel
                pGraph.AddLine(x2x, x2y, X1x, X1y)

                pGraph.CloseFigure()

                ' The transparency level passed on is never below 25; the fill keeps the caller's
                ' brush colour, adjusted through ReturnColor.
                Dim iTrans As Integer = Math.Max(ShowTransparentLevel, 25)
                MybrushPold.Color = ReturnColor(ShowTransparentModel, iTrans, MyFillBrush.Color)

                g.FillPath(MybrushPold, pGraph)

                g.DrawPath(MyPen, pGraph)


            Catch ex As Exception

            End Try

            If (Show_MinMaxB) Then
                Dim str As String
                ' The minimum label is centred horizontally on its point and placed a third of the
                ' text height below it.
                If (x1yMIN < 0 And iMinValue >= 0) Then
                    i = iMinValue
                    str = Math.Round(x1yMIN, iRound) & " " & MyUnit
                    x2y = yPixel - valI(i) * SCLDraw + Offset * LScale + g.MeasureString(str, MyFontSmall).Height / 3
                    x2x = Xo + (x1(i) - MyG.Xmin) * PScale - g.MeasureString(str, MyFontSmall).Width / 2
                    g.DrawString(str, MyFontSmall, Brushes.Black, x2x, x2y)
                End If

                ' The maximum label is centred horizontally and lifted its full text height plus 5
                ' pixels above the point, so it sits clear of the peak.
                If (x1yMax > 0 And iMaxValue >= 0) Then
                    i = iMaxValue
                    str = Math.Round(x1yMax, iRound) & " " & MyUnit
                    x2y = yPixel - valI(i) * SCLDraw + Offset * LScale - g.MeasureString(str, MyFontSmall).Height - 5
                    x2x = Xo + (x1(i) - MyG.Xmin) * PScale - g.MeasureString(str, MyFontSmall).Width / 2
                    g.DrawString(str, MyFontSmall, Brushes.Black, x2x, x2y)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Returns a new list holding only the strips whose IsPileStrip flag equals the argument;
        ''' SlabStrips itself is not changed.
        ''' </summary>
        Public Function ReturnListOfPileStripMatch(IsPileStripToMatch As Boolean) As List(Of SlabStrip)

            Dim tmpList As New List(Of SlabStrip)
            For Each PL As SlabStrip In SlabStrips
                If (PL.IsPileStrip = IsPileStripToMatch) Then
                    tmpList.Add(PL)
                End If
            Next

            Return tmpList

        End Function
        ''' <summary>
        ''' Collects the direction angle from start node to end node of each strip in L. Rounding to
        ''' iR digits is applied only when iR is above 0, so the default of -1 and 0 both keep full
        ''' precision. Rounding first lets nearly equal angles merge when duplicates are removed.
        ''' </summary>
        Public Function ReturnListOfAngleDirectionsForSlabStrips(ByRef L As List(Of SlabStrip), Optional iR As Integer = -1) As List(Of Double)

            Dim tmpList As New List(Of Double)
            For Each PL As SlabStrip In L
                Dim TH As Double = FindAnglefromX(PL.StartNode, PL.EndNode)
                If (iR > 0) Then TH = Math.Round(TH, iR)

                tmpList.Add(TH)
            Next
            ' Duplicate removal runs only when there are two or more angles; it works on the list
            ' in place.
            If (tmpList.Count > 1) Then
                ListRemoveDuplicates(tmpList)
            End If

            Return tmpList
        End Function
        ''' <summary>
        ''' Merges global strip envelopes between this footing and F2 so that both end up holding
        ''' the same values. Strips are paired by index up to the shorter list, and sub-strips
        ''' likewise. Example: MmaxUglobal 12 and 15 become 15 on both, and MminUglobal -3 and -5
        ''' become -5 on both. Strips beyond the shorter count are left untouched.
        ''' </summary>
        Public Sub PassMatchSlabStripGlobalMax(ByRef F2 As Footing)

            Dim iMax1 As Integer = SlabStrips.Count - 1, iMax2 As Integer = F2.SlabStrips.Count - 1
            ' If either footing has no slab strips there is nothing to pair, so it returns at
            ' once.
            If (iMax1 < 0 Or iMax2 < 0) Then Exit Sub


            For i = 0 To Math.Min(iMax1, iMax2)

                For j = 0 To Math.Min(SlabStrips(i).Strips.Count - 1, F2.SlabStrips(i).Strips.Count - 1)
                    ' Each value is combined first, then copied back to F2, so the two footings
                    ' cannot diverge for a matched strip; only the maximum is kept for
                    ' VmaxUglobal.
                    SlabStrips(i).Strips(j).MmaxUglobal = Math.Max(SlabStrips(i).Strips(j).MmaxUglobal, F2.SlabStrips(i).Strips(j).MmaxUglobal)
                    F2.SlabStrips(i).Strips(j).MmaxUglobal = SlabStrips(i).Strips(j).MmaxUglobal
                    SlabStrips(i).Strips(j).MminUglobal = Math.Min(SlabStrips(i).Strips(j).MminUglobal, F2.SlabStrips(i).Strips(j).MminUglobal)
                    F2.SlabStrips(i).Strips(j).MminUglobal = SlabStrips(i).Strips(j).MminUglobal
                    SlabStrips(i).Strips(j).VmaxUglobal = Math.Max(SlabStrips(i).Strips(j).VmaxUglobal, F2.SlabStrips(i).Strips(j).VmaxUglobal)
                    F2.SlabStrips(i).Strips(j).VmaxUglobal = SlabStrips(i).Strips(j).VmaxUglobal

                Next

            Next
        End Sub

    End Class
End Module
