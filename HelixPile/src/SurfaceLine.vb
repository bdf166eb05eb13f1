Partial Module SurfaceLineModule

    Partial Public Class SurfaceLine
        ' StageSettings.UndrainedAnalysis (0 drained, 1 undrained, 2 only the layers flagged
        ' IsUndrained) and SoilLayer2.Model (the stiffness model), as the other soil tables read them.
        Private Enum UndrainedAnalysis
            Sand_Like_Behavior = 0
            Clay_like_Behavior = 1
            Mixed_Behavior = 2
        End Enum
        Private Enum modEa
            Linear = 0
            Linear_strain_dependent = 1
            Proportional_Su = 2
            ConstantValue = 4
        End Enum
        ''' <summary>
        ''' Vertices of the surface line in plot units, as X/Y data points. The methods below read
        ''' them in array order.
        ''' </summary>
        Public Points() As GraphDrawing2.DataPoint
        Public Boundary As PathDetection.PathShape
        ''' <summary>
        ''' Soil index per stage, read by ReturnMyIndex together with the UseAllStages flag.
        ''' </summary>
        Public StageIndexes() As Integer
        ''' <summary>
        ''' Over-consolidation ratio of the layer under this line, shown in the OCR row of the
        ''' property tables.
        ''' </summary>
        Public OCR As Double
        Public DetectPath As PathDetection.PathShape

        ''' <summary>
        ''' A section that leaves its custom layers is drawn from its boring again: the boring it names must
        ''' stand in the project (else the first boring, 1; borings are numbered from 1), and each layer's soil
        ''' in the soil list (else soil 1, as UpdateBoringsforNewSoils resets a soil that is gone).
        ''' </summary>
        Public Sub CheckBoringWhenCustomLayerIsDeselected(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef soils As List(Of EarthPressure.SoilLayer2))
            ' With fewer than two entries (only the placeholder 0), there is no boring to check.
            If project.Borings.Count < 2 Then Exit Sub
            ' Resets BoringIndex to 1 when it is outside 1 to Count − 1.
            If section.BoringIndex < 1 OrElse section.BoringIndex > project.Borings.Count - 1 Then section.BoringIndex = 1
            Dim layers As List(Of BoringHelpers.SoilLayer) = project.Borings(section.BoringIndex).Layers
            ' Layer 0 is skipped. Each remaining layer's soil index outside 1 to soils.Count − 1
            ' is set to 1 on the project's own boring list.
            For j As Integer = 1 To layers.Count - 1
                If layers(j).SoilTypeIndex < 1 OrElse layers(j).SoilTypeIndex > soils.Count - 1 Then layers(j).SoilTypeIndex = 1
            Next
        End Sub

        ''' <summary>
        ''' Builds the short soil table m(row, column). Column 0 holds the symbols, column 1 the
        ''' units, and column q + 2 the layer under surface line q for Stageindex. Rows 0 to 5 are
        ''' always filled, and rows 6 to 8 are added when stage 0 uses springs.
        ''' </summary>
        Public Sub DrawSoilPropertyTable(ByRef g As Drawing.Graphics, ByRef prj As SummaryTableBuilder.DesignSection, ByRef Stageindex As Integer, x As Integer, y As Integer, ByRef NP As ProjectInfoHelper.ProjectInfo2, ByRef TP As GraphDrawing2.GraphSettings, ByRef Fnt As System.Drawing.Font, ByRef cl As Drawing.Color, ByRef SoilCollection As List(Of EarthPressure.SoilLayer2))
            Dim c As String
            Dim m(,) As String
            Dim SPT, Cu, PHI, Model As String
            Dim p, q As Integer
            Dim CELLS As Integer
            Dim SpringCol As Integer
            Dim nlegend As Integer
            Dim SI As Integer
            Dim TitleFont As New Font(Fnt.FontFamily, 4, FontStyle.Regular)
            ' Upper row bound: 5 gives rows 0 to 5, and springs raise it to 8. Note the spring
            ' test reads stage 0, not Stageindex.
            nlegend = 5
            If prj.Stages(0).UseSprings Then
                nlegend += 3
            End If
            ' Upper column bound is Count + 1. Each layer column gets its own brush in the layer
            ' colour.
            CELLS = prj.SurfaceLines.Count + 1
            ReDim m(nlegend, CELLS)
            Dim COL(CELLS) As Brush
            COL(0) = New SolidBrush(cl)
            p = 0
            m(0, p) = "Layer"
            m(1, p) = GeometryHelpers.ConfigTextNine & "("
            m(2, p) = "λ"
            m(3, p) = "Su"
            m(4, p) = GeometryHelpers.ConfigTextTwo & "("
            m(5, p) = "OCR"
            p = 1
            COL(1) = New SolidBrush(cl)
            m(0, p) = ""
            m(1, p) = "" & prj.ProjectInfo.Coating & ""
            m(2, p) = "" & prj.ProjectInfo.Thickness & ""
            m(3, p) = "" & prj.ProjectInfo.Thickness & ""
            m(4, p) = "Deg."
            m(5, p) = "[-]"
            'Coloring
            For q = 0 To prj.SurfaceLines.Count - 1
                c = Nothing
                p = q + 2
                SI = prj.SurfaceLines(q).ReturnMyIndex(prj.SurfaceLines(q), Stageindex)
                COL(p) = New SolidBrush(SoilCollection(SI).Color)
                SPT = CStr(Math.Round(SoilCollection(SI).Cohesion, 2)) : Cu = CStr(Math.Round(SoilCollection(SI).UndrainedShearStrength, 2)) : PHI = CStr(Math.Round(SoilCollection(SI).FrictionAngle, 1))
                ' For sand layers, cohesion shows "-" and the name gets a (DR) or (UD) tag from
                ' the stage's UndrainedAnalysis. The friction angle shows 0 in cases 0 and 1, and
                ' in case 2 when the layer is flagged IsUndrained. Every other soil type shows "-"
                ' for Su.
                If SoilCollection(SI).SoilType = SoilType.SAND Then
                    SPT = "-"
                    Select Case prj.Stages(Stageindex).UndrainedAnalysis
                        Case UndrainedAnalysis.Sand_Like_Behavior
                            c = "(DR)" : PHI = CStr(0)
                        Case UndrainedAnalysis.Clay_like_Behavior
                            c = "(UD)" : PHI = CStr(0)
                        Case UndrainedAnalysis.Mixed_Behavior
                            If SoilCollection(SI).IsUndrained = True Then
                                PHI = CStr(0) : c = "(UD)"
                            Else
                                c = "(DR)"
                            End If
                    End Select
                Else
                    Cu = "-"
                End If
                m(0, p) = SoilCollection(SI).Name & c : m(1, p) = CStr(Math.Round(SoilCollection(SI).UnitWeightTotal, 2)) : m(2, p) = SPT
                m(3, p) = Cu : m(4, p) = PHI
                ' OCR comes from the surface line itself, not from the soil record.
                m(5, p) = CStr(Math.Round(prj.SurfaceLines(q).OCR, 3))
            Next
            ' CELLS now serves as a row index: the spring rows are 6, 7 and 8.
            CELLS = 6
            SpringCol = CELLS
            If prj.Stages(0).UseSprings = True Then
                p = 0 : m(CELLS, p) = "Spring Stiffness FR"
                m(CELLS + 1, p) = "Vert"
                m(CELLS + 2, p) = "Lat"
                p = 1 : m(CELLS, p) = "Deg."
                m(CELLS + 1, p) = "Deg."
                m(CELLS + 2, p) = "SoilModel E" & prj.ProjectInfo.Grade & "/" & prj.ProjectInfo.Material & "2,... " & prj.ProjectInfo.Panel & "2"

                For q = 0 To prj.SurfaceLines.Count - 1
                    CELLS = SpringCol
                    p = q + 2
                    SI = prj.SurfaceLines(q).ReturnMyIndex(prj.SurfaceLines(q), Stageindex)
                    ' Friction values in the spring rows are shown only for sand; other types show
                    ' "NA".
                    If SoilCollection(SI).SoilType = SoilType.SAND Then
                        m(CELLS, p) = CStr(Math.Round(SoilCollection(SI).ConstantVolumeFrictionAngle, 1))
                        m(CELLS + 1, p) = CStr(Math.Round(SoilCollection(SI).FRpeak, 1))
                    Else
                        m(CELLS, p) = "NA"
                        m(CELLS + 1, p) = "NA"
                    End If

                    Model = ""
                    ' Writes the stiffness text for models 0, 1, 2 and 4 named in modEa. Any other
                    ' model value leaves the cell empty.
                    Select Case SoilCollection(SI).Model
                        Case modEa.Linear
                            Model = "E=" + CStr(Math.Round(SoilCollection(SI).ElasticModulus, 0)) + "+z·" + CStr(Math.Round(SoilCollection(SI).EurRatio, 2))
                        Case modEa.Linear_strain_dependent
                            Model = "E=" + CStr(Math.Round(SoilCollection(SI).ElasticModulus, 0)) + "/1+" + CStr(Math.Round(SoilCollection(SI).EurRatio, 2)) + "z/(" + CStr(Math.Round(SoilCollection(SI).ModulusExponent, 3))
                        Case modEa.Proportional_Su
                            Model = "E=" + CStr(Math.Round(SoilCollection(SI).InterfaceFriction, 0)) + "·Su+z·" + CStr(Math.Round(SoilCollection(SI).InterfaceFriction * SoilCollection(SI).EurRatio, 0))
                        Case modEa.ConstantValue
                            Model = "E=" + CStr(Math.Round(SoilCollection(SI).Eu, 0)) & prj.ProjectInfo.Grade
                    End Select
                    m(CELLS + 2, p) = Model
                Next

            End If

            ' Draws the grid with the layer brushes, the base font, and a title font of size 4.
            Call GraphDrawing2.DrawTableGR(g, True, 0, 0, 1, x, y, m, False, "", 6, 831, Fnt, TitleFont, True, COL, cl, prj.CustomSoilLineTablePosition)

        End Sub

        Public Sub Draw(ByRef g As Drawing.Graphics, x As Integer, y As Integer, ByRef OP As ProjectInfoHelper.ProjectInfo2, ByRef TP As GraphDrawing2.SeriesStyle, ByRef PP As GraphDrawing2.GraphSettings, ByRef Fnt As System.Drawing.Font)
            ' Passes the whole vertex array and its upper bound to DrawDataSeries in the given
            ' series style.
            Call GraphDrawing2.DrawDataSeries(g, x, y, TP, PP, Points, Points.GetUpperBound(0), Fnt)
        End Sub

        Public Sub Draw(ByRef g As Drawing.Graphics, x As Integer, y As Integer, ByRef PP As GraphDrawing2.GraphSettings, ByRef LinePen As Drawing.Pen)
            ' the surface as a plain polyline in the pen given, in the plot's scale (as GenerateDetectionPaths places it)
            If Points Is Nothing OrElse Points.GetUpperBound(0) < 1 Then Exit Sub
            ' One screen point per vertex, mapped as x + (X − Xmin) × XScale and y + (Ymax − Y) ×
            ' YScale. Screen Y grows downward, so larger plot Y maps higher up.
            Dim ScreenPoints(Points.GetUpperBound(0)) As Point
            For p As Integer = 0 To Points.GetUpperBound(0)
                ScreenPoints(p).X = x + ((Points(p).X - PP.Xmin) * PP.XScale)
                ScreenPoints(p).Y = y + ((PP.Ymax - Points(p).Y) * PP.YScale)
            Next
            ' DrawLines needs at least two points, which the check above guarantees.
            g.DrawLines(LinePen, ScreenPoints)
        End Sub

        ''' <summary>
        ''' Rebuilds the hit-test shape GEO for this line in screen coordinates, then creates or
        ''' refreshes one anchor shape per vertex. It must be called again whenever the scale or the
        ''' vertices change.
        ''' </summary>
        Public Sub GenerateDetectionPaths(ByRef x As Integer, ByRef y As Integer, ByRef PP As GraphDrawing2.GraphSettings, ByRef GEO As PathDetection.PathShape, ByRef TP As GraphDrawing2.SeriesStyle, ByRef Stage As Integer, ByRef Graphics As Drawing.Graphics)
            Dim p, UBP As Integer
            Dim KOF, KOS As Double
            Dim ScreenPoints() As Point
            Dim xmin, ymax As Double
            Dim ss As Drawing.Pen
            KOF = PP.XScale : KOS = PP.YScale : UBP = Points.GetUpperBound(0)
            ReDim ScreenPoints(UBP)
            xmin = PP.Xmin : ymax = PP.Ymax

            For p = 0 To UBP
                ScreenPoints(p).X = x + ((Points(p).X - xmin) * KOF)
                ScreenPoints(p).Y = y + ((ymax - Points(p).Y) * KOS)
            Next
            ' The label point is the first vertex on screen.
            GEO.LabelPoint.X = ScreenPoints(0).X
            GEO.LabelPoint.Y = ScreenPoints(0).Y
            If GEO.Path Is Nothing Then GEO.Path = New Drawing2D.GraphicsPath
            ss = New Pen(Color.Black, 2)
            ' The path is reset before the lines are added, so repeated calls do not pile up
            ' figures.
            GEO.Path.Reset()
            GEO.Path.AddLines(ScreenPoints)
            ' Widening with a 2-px pen turns the polyline into a thin outline band, which gives
            ' the path an area for hit tests.
            GEO.Path.Widen(ss)
            GEO.Path.CloseFigure()
            Try
                For p = 0 To UBP
                    ' An anchor is created once per vertex, tagged with the stage and vertex
                    ' number, then regenerated at the vertex position. A failure skips that vertex
                    ' and all the ones after it.
                    If Points(p).Anchor Is Nothing Then Points(p).Anchor = New PathDetection.PathShape(Stage, 0, p, 0)
                    Points(p).Anchor.GenerateFromPoint(Graphics, TP, PP, Points(p).X, Points(p).Y, x, y, Points(p).Anchor)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Linear interpolation of Y at X along the vertices, which must be in ascending X (see
        ''' Sort). Outside the ends, the end Y is returned.
        ''' </summary>
        Public Function Y_Surface(ByRef X As Double) As Double
            Dim i, upbp As Integer
            upbp = Points.GetUpperBound(0)
            If X <= Points(0).X Then
                Y_Surface = Points(0).Y : Exit Function
            ElseIf X >= Points(upbp).X Then
                Y_Surface = Points(upbp).Y : Exit Function
            End If
            Y_Surface = Points(0).Y
            For i = 0 To upbp - 1
                ' A segment with equal X at both ends can never match this test, so the slope
                ' below never divides by zero. For example, points (0, 10) and (10, 0) with X = 4
                ' give m = −1 and Y = 6.
                If X > Points(i).X And X <= Points(i + 1).X Then
                    Dim m As Double = (Points(i + 1).Y - Points(i).Y) / (Points(i + 1).X - Points(i).X)
                    Y_Surface = Points(i).Y + m * (X - Points(i).X)
                    Exit Function
                End If
            Next
        End Function

        ''' <summary>
        ''' Exchange sort by ascending X. Only X and Y are swapped, so any other field of a vertex
        ''' stays at its old index.
        ''' </summary>
        Public Sub Sort()
            Try
                Dim i, j, UBI As Integer
                UBI = Points.GetUpperBound(0)
                For i = 0 To UBI - 1
                    For j = i + 1 To UBI
                        If Points(i).X > Points(j).X Then
                            SwapValues(Points(i).X, Points(j).X)
                            SwapValues(Points(i).Y, Points(j).Y)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        End Sub

        Public Sub ReverseIfRequired()
            Try
                Dim UBI As Integer = Points.GetUpperBound(0)
                ' Only the first and last X are compared. When the line runs right to left, the
                ' whole array, including anchors, is reversed.
                If Points(0).X > Points(UBI).X Then Array.Reverse(Points)
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Splits inP into separate X and Y arrays for Offset_Path, then writes the offset points
        ''' to outp. outp is resized to the input's size.
        ''' </summary>
        Public Sub Offset_PathXY(ByRef inP() As GraphDrawing2.DataPoint, ByRef outp() As GraphDrawing2.DataPoint, ByRef offset As Double, ByVal ByAreaPreserver As Boolean)
            Dim UB, i As Object
            Dim px(), py(), ofx(), ofy() As Double
            Try
                UB = inP.GetUpperBound(0)
                ReDim px(UB), py(UB), ofx(UB), ofy(UB)
                For i = 0 To UB : px(i) = inP(i).X : py(i) = inP(i).Y : Next
                Call Offset_Path(px, py, ofx, ofy, offset, ByAreaPreserver)
                ReDim Preserve outp(UB)
                For i = 0 To UB : outp(i).X = ofx(i) : outp(i).Y = ofy(i) : Next
            Catch ex As Exception

            End Try
        End Sub

        'Generates an offset and joins the offset with the fist point and the last point of the OWN surfaceline
        Public Sub Offset_PathXYandJoin(ByRef inP() As GraphDrawing2.DataPoint, ByRef outp() As GraphDrawing2.DataPoint, ByRef offset As Double, ByVal ByAreaPreserver As Boolean)
            Dim UB, i As Object
            Dim px(), py(), ofx(), ofy() As Double
            Dim ctr As Integer
            Try
                UB = inP.GetUpperBound(0)
                ReDim px(UB), py(UB), ofx(UB), ofy(UB)
                For i = 0 To UB : px(i) = inP(i).X : py(i) = inP(i).Y : Next
                Call Offset_Path(px, py, ofx, ofy, offset, ByAreaPreserver)
                ' outp gets 2 × (UB + 1) points: the input in order, then the offset points in
                ' reverse. For example, UB = 2 gives in0, in1, in2, of2, of1, of0, which forms a
                ' closed loop.
                ReDim Preserve outp(((UB * 2) + 1))
                For i = 0 To UB : outp(i).X = inP(i).X : outp(i).Y = inP(i).Y : Next
                ctr = UB

                For i = UB To 0 Step -1
                    ctr += 1 : outp(ctr).X = ofx(i) : outp(ctr).Y = ofy(i)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Edits the cut line VertX/VertY in place against the polyline PolyX/PolyY. First it adds
        ''' cut vertices where polygon segments meet it, then it removes duplicate vertices, then it
        ''' adds polygon points that lie below the cut line. Finally it lowers cut vertices that lie
        ''' above a polygon segment. PolyX and PolyY are only read.
        ''' </summary>
        Public Sub RemoveFromPolygonCutLine(ByRef PolyX() As Double, ByRef PolyY() As Double, ByRef VertX() As Double, ByRef VertY() As Double)
            Dim i As Integer
            Dim ubp, vl, v As Integer
            Dim p1x, p1y, p2x, p2y, v1x, v1y, v2x, v2y, x3, y3 As Double
            'Step 1: Add vertices at positions with join vertices
            ubp = PolyX.GetUpperBound(0)
            ' Each polygon segment is taken left to right, so that p1 has the smaller X.
            For i = 0 To ubp - 1
                REM     Pick first polyline p1-----p2
                p1x = PolyX(i)
                p1y = PolyY(i)
                p2x = PolyX(i + 1)
                p2y = PolyY(i + 1)
                If p1x > p2x Then
                    p2x = p1x : p2y = p1y
                    p1x = PolyX(i + 1)
                    p1y = PolyY(i + 1)
                End If
                ' v is where the scan of cut segments resumes. After an insertion it moves past
                ' the new vertex, and GoTo 1 restarts the scan with the longer arrays.
                v = 0
1:
                Do While True
                    'Repeat the 'cut' procedure until there are no join vertexes in the polyline
                    vl = VertX.GetUpperBound(0)
                    If v <= vl - 1 Then
                        ' A vertical polygon segment adds no cut vertices.
                        If p1x = p2x Then Exit Do
                        For vv = v To vl - 1
                            v1x = VertX(vv)
                            v1y = VertY(vv)
                            v2x = VertX(vv + 1)
                            v2y = VertY(vv + 1)
                            REM SEE IF A VERTEX SEGMENT IS THE SAME AS THE LINE SEGMENT
                            If p2y = p1y And v2y = v1y And p2y = v1y Then
                                REM See IF LINE SEGMENT IS OVERLAPPING WITH VERTEX SEGMENT (EXCLUDING END POINTs)
                                If (p2x < v2x And p2x > v1x) Then
                                    ' Shifts the cut vertices right by one to open slot vv + 1.
                                    ' When a horizontal polygon segment overlaps a cut segment at
                                    ' the same Y, a vertex goes in at the polygon's right end.
                                    vl = vl + 1 : ReDim Preserve VertX(vl), VertY(vl)
                                    For vvv = vl To vv + 1 Step -1
                                        VertX(vvv) = VertX(vvv - 1) : VertY(vvv) = VertY(vvv - 1)
                                    Next
                                    VertX(vv + 1) = p2x : VertY(vv + 1) = p1y
                                    v = vv + 2
                                    GoTo 1
                                End If
                                'see if vertex is intersecting the line
                            ElseIf LineSegmentsIntesect(v1x, v1y, v2x, v2y, p1x, p1y, p2x, p2y, x3, y3) Then
                                ' A crossing adds a vertex only when its X differs, at 3 decimals,
                                ' from both ends of the polygon segment.
                                If Math.Round(x3, 3) <> Math.Round(p1x, 3) And Math.Round(x3, 3) <> Math.Round(p2x, 3) Then
                                    vl = vl + 1 : ReDim Preserve VertX(vl), VertY(vl)
                                    For vvv = vl To vv + 1 Step -1
                                        VertX(vvv) = VertX(vvv - 1) : VertY(vvv) = VertY(vvv - 1)
                                    Next
                                    VertX(vv + 1) = x3 : VertY(vv + 1) = y3
                                    v = vv + 2
                                    GoTo 1
                                End If
                            End If
                        Next
                    End If
                    Exit Do
                Loop

            Next

2:
            ' Removes a vertex that matches another at 3 decimals, then restarts the search, until
            ' no pair is left. The inner loop starts at 1, so vertex 0 itself is never removed.
            Do While True
                vl = VertX.GetUpperBound(0)
                For v = 0 To vl
                    For vv = 1 To vl
                        If vv <> v AndAlso (Math.Round(VertX(v), 3) = Math.Round(VertX(vv), 3) And Math.Round(VertY(v), 3) = Math.Round(VertY(vv), 3)) Then
                            If vv < vl Then
                                For vvv = vv To vl - 1 : VertX(vvv) = VertX(vvv + 1) : VertY(vvv) = VertY(vvv + 1) : Next
                            End If
                            ReDim Preserve VertX(vl - 1), VertY(vl - 1)
                            GoTo 2
                        End If
                    Next
                Next
                Exit Do
            Loop


            'Step 1: TRIM POLYGON TO BE WITHIN CUTLINE
            For i = 0 To ubp
                'PIck first point of the plygon
                p1x = PolyX(i)
                ' Inserts polygon point i into the cut line when it lies strictly between two cut
                ' vertices in X. It must also lie below the value Find_VALinBetweenX gives at p1x
                ' for that cut segment.
                p1y = PolyY(i)
                vl = VertX.GetUpperBound(0)
                For v = 0 To vl - 1
                    'Find wether the first point of the polygon is 'surrounded' 
                    v1x = VertX(v)
                    v1y = VertY(v)
                    v2x = VertX(v + 1)
                    v2y = VertY(v + 1)
                    If p1x > v1x And p1x < v2x Then
                        x3 = Find_VALinBetweenX(p1x, v1x, v1y, v2x, v2y)
                        If x3 > p1y Then
                            'Insert point in vertex
                            vl = vl + 1
                            ReDim Preserve VertX(vl), VertY(vl)
                            For vv = vl To v + 1 Step -1
                                VertX(vv) = VertX(vv - 1) : VertY(vv) = VertY(vv - 1)
                            Next
                            VertX(v + 1) = p1x : VertY(v + 1) = p1y
                        End If
                    End If
                Next
            Next

            For i = 0 To ubp - 1
                'Pick first polyline p1-----p2
                p1x = PolyX(i)
                p1y = PolyY(i)
                p2x = PolyX(i + 1)
                p2y = PolyY(i + 1)
                If p1x > p2x Then
                    p2x = p1x : p2y = p1y
                    p1x = PolyX(i + 1)
                    p1y = PolyY(i + 1)
                End If

                ' For each non-vertical polygon segment, any cut vertex within its X range is
                ' pulled down to the segment's value there, as given by Find_VALinBetweenX, when
                ' it lies above it.
                If p1x <> p2x Then
                    vl = VertX.GetUpperBound(0)
                    For v = 0 To vl
                        'Pick first vertex segment v1----v2
                        v1x = VertX(v)
                        v1y = VertY(v)

                        If p1x <= v1x And v1x <= p2x Then
                            y3 = Find_VALinBetweenX(v1x, p1x, p1y, p2x, p2y)
                            If v1y > y3 Then VertY(v) = y3
                        End If
                    Next
                End If

            Next



        End Sub


    End Class

End Module
