Partial Module SurfaceLineModule
    Partial Public Class SurfaceLine
        ''' <summary>
        ''' Returns True only when both X and Y lie within Tol of the first vertex, as judged by
        ''' VAL_IsWithinTolerance. A Points array that is Nothing gives False. Both tests use And,
        ''' so both are always evaluated.
        ''' </summary>
        Public Function PointIsCloseToStart(ByRef X As Double, ByRef Y As Double, ByRef Tol As Double) As Boolean
            If Points Is Nothing Then
                PointIsCloseToStart = False
            ElseIf GeometryHelpers.VAL_IsWithinTolerance(X, Points(0).X, Tol) And GeometryHelpers.VAL_IsWithinTolerance(Y, Points(0).Y, Tol) Then
                PointIsCloseToStart = True
            Else
                PointIsCloseToStart = False
            End If
        End Function
        ''' <summary>
        ''' Scans every vertex for the largest X, seeding with vertex 0. If Points is Nothing or
        ''' empty, the indexing throws. The empty Catch then lets the function end without Return,
        ''' so it yields 0.
        ''' </summary>
        Public Function ReturnMaxX() As Double
            Dim i As Integer
            Dim Maxx As Double
            Try
                Maxx = Points(0).X
                For i = 0 To Points.GetUpperBound(0)
                    Maxx = Math.Max(Points(i).X, Maxx)
                Next
                Return Maxx
            Catch ex As Exception
            End Try
        End Function
        Public Function ReturnMinX() As Double
            Dim i As Integer
            Dim minx As Double
            Try
                minx = Points(0).X
                For i = 0 To Points.GetUpperBound(0)
                    minx = Math.Min(Points(i).X, minx)
                Next
                Return minx
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Works on the Y coordinate of the vertices; there is no separate Z. It takes the highest
        ''' Y seen, and like ReturnMaxX it yields 0 when the scan throws.
        ''' </summary>
        Public Function ReturnMaxZ() As Double
            Dim i As Integer
            Dim MaxY As Double
            Try
                MaxY = Points(0).Y
                For i = 0 To Points.GetUpperBound(0)
                    MaxY = Math.Max(Points(i).Y, MaxY)
                Next
                Return MaxY
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Returns the lowest Y over all vertices, or 0 when Points cannot be read.
        ''' </summary>
        Public Function ReturnMinZ() As Double
            Dim i As Integer
            Dim miny As Double
            Try
                miny = Points(0).Y
                For i = 0 To Points.GetUpperBound(0)
                    miny = Math.Min(Points(i).Y, miny)
                Next
                Return miny
            Catch ex As Exception
            End Try
        End Function
        Public Sub DrawSoilPropertyTableDeepEX(ByRef G As Graphics,
                                      ByRef X As SummaryTableBuilder.DesignSection,
                                      ByRef StageNumber As Integer,
                                      ByVal Left As Integer,
                                      ByVal TOP As Integer,
                                      ByRef UNITS As ProjectInfoHelper.ProjectInfo2,
                                      ByRef Scal As GraphDrawing2.GraphSettings,
                                      ByRef F As Font,
                                      ByRef Color As Color,
                                      ByRef SoilTable As List(Of EarthPressure.SoilLayer2),
                                      Optional ByVal UseTransparency As Boolean = False,
                                      Optional ByVal Transparency As Integer = 100)

            ' Builds a string grid S(row, column) for DrawTableGR. Column 0 holds the row symbols,
            ' column 1 the units, and each column from 2 on holds one surface line's soil for this
            ' stage. Rows 0 to 5 are always filled. Optional blocks for rock, springs, FE and
            ' nails add rows below them.
            Dim Con As String
            Dim stbComments As String
            Dim S(,) As String
            Dim C1 As String
            Dim C2 As String
            Dim C3 As String
            Dim Row As Integer
            Dim SoilNumber As Integer
            Dim Col As Integer
            Dim J As Integer
            Dim rails As Integer
            Dim Nofbrushes As Integer
            Dim tablescale As Font = New Font(F.FontFamily, BinaryResources.GetFloat(4), FontStyle.Regular)
            Dim UseSoilSprings As Boolean
            Dim UseLeftRails As Boolean
            Dim UseRockUcs As Boolean
            Dim m As Integer
            UseSoilSprings = X.UseSprings
            ' Offset of the first layer column. Columns 0 and 1 are taken by the symbol and unit
            ' columns.
            rails = 2
            ' Upper bound of the row index, not a brush count: 5 means rows 0 to 5. For example,
            ' rock plus springs gives 5 + 6 + 3 = 14, so S has rows 0 to 14.
            Nofbrushes = 5
            ' Looks for the first layer of soil type 5 with a rock strength model above 0. Finding
            ' one adds the six rock rows once, and the loop exits at that point.
            For m = 0 To X.SurfaceLines.Count - 1
                If SoilTable(X.SurfaceLines(m).ReturnMyIndex(X.SurfaceLines(m), StageNumber)).SoilType = 5 Then
                    If SoilTable(X.SurfaceLines(m).ReturnMyIndex(X.SurfaceLines(m), StageNumber)).RockStrengthModel > 0 Then
                        Nofbrushes = Nofbrushes + 6
                        UseRockUcs = True
                        Exit For
                    End If
                End If
            Next
            If X.UseSprings Then
                Nofbrushes = Nofbrushes + 3
            End If
            If X.UseFE Then
                Nofbrushes = Nofbrushes + 1
            End If
            If X.SoilNails.Count <> 0 Then
                ' The six nail rows are added only when the section has soil nails and this
                ' stage's g flag is set.
                If X.Stages(StageNumber).g Then
                    Nofbrushes = Nofbrushes + 6
                    UseLeftRails = True
                End If
            End If
            ' Upper column bound is Count + 1. For example, 3 surface lines give columns 0 to 4,
            ' with the layers in columns 2, 3 and 4. brus gets one brush per column.
            Dim NumberOfColumns As Integer = X.SurfaceLines.Count - 1 + rails
            ReDim S(Nofbrushes, NumberOfColumns)
            Dim brus(NumberOfColumns) As Brush
            brus(0) = New SolidBrush(Color)
            Col = 0
            S(0, Col) = "GWT"
            S(1, Col) = "b"
            S(2, Col) = "OCR"
            S(3, Col) = "Fr"
            S(4, Col) = "c'"
            S(5, Col) = "f'"
            Col = 1
            brus(1) = New SolidBrush(Color)
            S(0, Col) = "No."
            S(1, Col) = "Name (" & X.ProjectInfo.Coating & ")"
            S(2, Col) = "cu (" & X.ProjectInfo.Thickness & ")"
            S(3, Col) = "cu (" & X.ProjectInfo.Thickness & ")"
            S(4, Col) = "Qu"
            S(5, Col) = "GSI"
            For J = 0 To X.SurfaceLines.Count - 1
                Col = J + rails
                ' ReturnMyIndex maps this surface line and stage to an index in SoilTable. Every
                ' later block repeats this lookup for the same column.
                SoilNumber = X.SurfaceLines(J).ReturnMyIndex(X.SurfaceLines(J), StageNumber)
                ' With transparency, the layer colour is rebuilt with Transparency as its alpha (0
                ' to 255). Otherwise the layer colour is used unchanged.
                If UseTransparency Then
                    brus(Col) = New SolidBrush(Drawing.Color.FromArgb(Transparency, SoilTable(SoilNumber).Color))
                Else
                    brus(Col) = New SolidBrush(SoilTable(SoilNumber).Color)
                End If

                ' The rounded numbers are turned into strings on assignment. C1 is cohesion, C2 is
                ' undrained strength and C3 is friction angle; the rules below may replace any of
                ' them with text.
                C1 = Math.Round(SoilTable(SoilNumber).Cohesion, 2)
                C2 = Math.Round(SoilTable(SoilNumber).UndrainedShearStrength, 2)
                C3 = Math.Round(SoilTable(SoilNumber).FrictionAngle, 1)
                ' Soil type 5 under rock model 1 shows "c/α" in place of the angle and 0.0 for
                ' cohesion. Models 2 and 3 show "na" for both. Any other model keeps the numbers.
                If SoilTable(SoilNumber).SoilType = 5 Then
                    Select Case SoilTable(SoilNumber).RockStrengthModel
                        Case 1
                            C3 = "c/α"
                            C1 = "0.0"
                        Case 2, 3
                            C1 = "na"
                            C3 = "na"
                    End Select
                End If
                Dim SuEquation As Boolean = False
                ' For soil type 1, the stage's UndrainedAnalysis picks the columns to show. Case 0
                ' shows the friction angle and hides Su. Case 1 shows Su with zero friction and
                ' hides cohesion. Case 2 treats the layer as case 1 only when IsUndrained is set.
                ' Other soil types always hide Su.
                If SoilTable(SoilNumber).SoilType = 1 Then
                    Select Case X.Stages(StageNumber).UndrainedAnalysis
                        Case 0
                            stbComments = ""
                            C3 = Math.Round(SoilTable(SoilNumber).FrictionAngle, 1)
                            C2 = "na"
                        Case 1
                            stbComments = ""
                            C3 = 0
                            C1 = "na"
                            SuEquation = True
                        Case 2
                            If SoilTable(SoilNumber).IsUndrained Then
                                C3 = 0
                                stbComments = ""
                                C1 = "na"
                                SuEquation = True
                            Else
                                stbComments = ""
                            End If
                    End Select
                Else
                    stbComments = ""
                    C2 = "na"
                End If
                ' With springs on, a stage whose g is 0 hides both cohesion and friction for soil
                ' type 1.
                If X.UseSprings And X.Stages(StageNumber).g = 0 And SoilTable(SoilNumber).SoilType = 1 Then
                    C1 = "na"
                    C3 = "na"
                End If
                ' Only without springs, for an undrained type-1 layer with UseClaySVEslope, Su is
                ' shown as the text of a depth equation instead of one number. Its first and last
                ' terms are rounded to rails (2) decimals.
                If Not UseSoilSprings Then
                    If SoilTable(SoilNumber).SoilType = 1 And SuEquation = True Then
                        If SoilTable(SoilNumber).UseClaySVEslope Then
                            C2 = Math.Round(SoilTable(SoilNumber).SuStart, rails) & " + " & Math.Round(SoilTable(SoilNumber).fClaySVEslope, 3) & GeometryHelpers.ConfigTextFour & " Sv' = " & Math.Round(SoilTable(SoilNumber).UndrainedShearStrength, rails)
                        End If
                    End If
                End If
                ' Fills rows 0 to 5 for this layer: name, total unit weight, the three strength
                ' cells, and the line's own OCR rounded to 3 decimals.
                S(0, Col) = SoilTable(SoilNumber).Name & stbComments
                S(1, Col) = Math.Round(SoilTable(SoilNumber).UnitWeightTotal, 2)
                S(2, Col) = C1
                S(3, Col) = C2
                S(4, Col) = C3
                S(5, Col) = Math.Round(X.SurfaceLines(J).OCR, 3)
            Next
            ' Row is the next free row. The rock block takes rows 6 to 11 and leaves Row at 12.
            Row = 6
            If UseRockUcs Then
                Col = 0
                S(Row, Col) = "qL"
                S(Row + 1, Col) = "k"
                S(Row + 2, Col) = GeometryHelpers.ConfigTextFour & ")"
                S(Row + 3, Col) = "Residual Factor"
                S(Row + 4, Col) = "DF max"
                S(Row + 5, Col) = "DF res"
                Col = 1

                S(Row, Col) = "qL (" & X.ProjectInfo.Grade & ")"
                S(Row + 1, Col) = "kN/m/m"
                S(Row + 2, Col) = "kN/m3 (" & X.ProjectInfo.Grade & ")"
                S(Row + 3, Col) = "MPa"
                S(Row + 4, Col) = "MPa"
                S(Row + 5, Col) = "MPa"
                For J = 0 To X.SurfaceLines.Count - 1
                    Col = J + rails
                    SoilNumber = X.SurfaceLines(J).ReturnMyIndex(X.SurfaceLines(J), StageNumber)
                    ' Only type-5 layers get rock values. Rows 10 and 11 are filled only under
                    ' rock model 1. Every other layer gets "na" in all six rows.
                    If SoilTable(SoilNumber).SoilType = 5 Then
                        S(Row, Col) = SoilTable(SoilNumber).RockQu
                        S(Row + 1, Col) = SoilTable(SoilNumber).GeologicalStrengthIndex
                        S(Row + 2, Col) = SoilTable(SoilNumber).IntactStrength
                        S(Row + 3, Col) = SoilTable(SoilNumber).HoekBrownMi
                        Select Case SoilTable(SoilNumber).RockStrengthModel
                            Case 1
                                S(Row + 4, Col) = SoilTable(SoilNumber).DilationAngle
                                S(Row + 5, Col) = SoilTable(SoilNumber).FactorJ
                            Case Else
                                S(Row + 4, Col) = "na"
                                S(Row + 5, Col) = "na"
                        End Select
                    Else
                        S(Row, Col) = "na"
                        S(Row + 1, Col) = "na"
                        S(Row + 2, Col) = "na"
                        S(Row + 3, Col) = "na"
                        S(Row + 4, Col) = "na"
                        S(Row + 5, Col) = "na"
                    End If
                Next
                Row = 12
            End If
            ' ConstRow holds the first row of the block being written. Each column's loop resets
            ' Row to it, so all layers write into the same rows.
            Dim ConstRow As Integer = Row
            If X.UseSprings Then
                Col = 0
                S(Row, Col) = "Residual"
                S(Row + 1, Col) = "Peak"
                S(Row + 2, Col) = "Model"
                Col = 1
                S(Row, Col) = "LL"
                S(Row + 1, Col) = ""
                S(Row + 2, Col) = "E (" & X.ProjectInfo.Grade & "), a (" & X.ProjectInfo.Material & "), b (" & X.ProjectInfo.Panel & ")"
                For J = 0 To X.SurfaceLines.Count - 1
                    Row = ConstRow
                    Col = J + rails
                    SoilNumber = X.SurfaceLines(J).ReturnMyIndex(X.SurfaceLines(J), StageNumber)
                    ' Rows for constant-volume and peak friction are filled only for soil type 1;
                    ' other types get "na".
                    If SoilTable(SoilNumber).SoilType = 1 Then
                        S(Row, Col) = Math.Round(SoilTable(SoilNumber).ConstantVolumeFrictionAngle, 1)
                        S(Row + 1, Col) = Math.Round(SoilTable(SoilNumber).FRpeak, 1)
                    Else
                        S(Row, Col) = "na"
                        S(Row + 1, Col) = "na"
                    End If
                    Con = "na"
                    ' The stiffness text depends on SoilLayer2.Model (cases 0 to 3). Any other
                    ' model shows "na".
                    Select Case SoilTable(SoilNumber).Model
                        Case 0
                            Con = "E = " & Math.Round(SoilTable(SoilNumber).ElasticModulus, 0) & " , a = " & Math.Round(SoilTable(SoilNumber).EurRatio, 1)

                        Case 1
                            Con = "E = " & Math.Round(SoilTable(SoilNumber).ElasticModulus, 0) & " , a = " & Math.Round(SoilTable(SoilNumber).EurRatio, 1) & " , b = " & Math.Round(SoilTable(SoilNumber).ModulusExponent, 3)

                        Case 2
                            Con = "E50 = " & Math.Round(SoilTable(SoilNumber).InterfaceFriction, 0) & " , a = " & Math.Round(SoilTable(SoilNumber).rkur, 1)
                        Case 3
                            Con = "&u = " & Math.Round(SoilTable(SoilNumber).Eu, 0) & " " & X.ProjectInfo.Grade
                    End Select
                    S(Row + 2, Col) = Con
                Next
                ' After the spring block, the next blocks start at row 9.
                Nofbrushes = 9
                Row = 9
                ConstRow = 9
            End If
            If X.UseFE Then
                Col = 0
                S(Row, Col) = "Model"
                Col = 1
                S(Row, Col) = "Qc (" & X.ProjectInfo.Grade
                ' FE row: one stiffness text per layer. Models 0, 2 and 4 show only E, and model 1
                ' adds a and b. Any model not listed shows "na".
                For J = 0 To X.SurfaceLines.Count - 1
                    Row = ConstRow
                    Col = J + rails
                    SoilNumber = X.SurfaceLines(J).ReturnMyIndex(X.SurfaceLines(J), StageNumber)
                    Con = "na"
                    Select Case SoilTable(SoilNumber).Model
                        Case 0, 2, 4
                            Con = "E = " & Math.Round(SoilTable(SoilNumber).ElasticModulus, 0)
                        Case 1
                            Con = "E = " & Math.Round(SoilTable(SoilNumber).ElasticModulus, 0) & " , a = " & Math.Round(SoilTable(SoilNumber).EurRatio, 1) & " , b = " & Math.Round(SoilTable(SoilNumber).ModulusExponent, 3)
                        Case 3
                            Con = "&u = " & Math.Round(SoilTable(SoilNumber).Eu, 0) & " " & X.ProjectInfo.Grade
                    End Select
                    S(Row, Col) = Con
                Next
                ' Any block after the FE row starts at row 7.
                Nofbrushes = 7
                Row = 7
                ConstRow = 7
            End If
            ' Three nail rows per layer: PL, Ks_Nails, and BondNails rounded to ProjectInfo.Style
            ' decimals.
            If UseLeftRails Then
                Col = 0
                S(Row, Col) = "Use"
                S(Row + 1, Col) = "L"
                S(Row + 2, Col) = "Omax"
                Col = 1
                S(Row, Col) = "PL (" & X.ProjectInfo.Hardener & ")"
                S(Row + 1, Col) = "ks (" & X.ProjectInfo.Grade & ")"
                S(Row + 2, Col) = "DC/DF (" & X.ProjectInfo.Finishing & ")"
                For J = 0 To X.SurfaceLines.Count - 1
                    Row = ConstRow
                    Col = J + rails
                    SoilNumber = X.SurfaceLines(J).ReturnMyIndex(X.SurfaceLines(J), StageNumber)
                    S(Row, Col) = Math.Round(SoilTable(SoilNumber).PL, 1)
                    S(Row + 1, Col) = Math.Round(SoilTable(SoilNumber).Ks_Nails, 1)
                    S(Row + 2, Col) = Math.Round(SoilTable(SoilNumber).BondNails, X.ProjectInfo.Style)
                Next
            End If
            ' The grid, the brush per column, the base font and the smaller table font go to
            ' DrawTableGR, placed at Left/TOP or at the section's custom table position.
            GraphDrawing2.DrawTableGR(G, True, 0, 0, 1, Left, TOP, S, False, "", 6, BinaryResources.GetInt(831), F, tablescale, True, brus, Color, X.CustomSoilLineTablePosition)

        End Sub

        Public Sub DrawSoilChanges(ByRef G As Graphics,
                              ByRef ResultsFile As SummaryTableBuilder.DesignSection,
                              ByRef StageNumber As Integer,
                              ByVal MinLeft As Integer,
                              ByVal MinTop As Integer,
                              ByRef UNITS As ProjectInfoHelper.ProjectInfo2,
                              ByRef Scal As GraphDrawing2.GraphSettings,
                              ByRef F As Font,
                              ByRef Color As Color,
                              ByRef SoilTable As List(Of EarthPressure.SoilLayer2))
            ' A section with no surface lines draws nothing.
            If ResultsFile.SurfaceLines.Count = 0 Then Exit Sub
            Dim Brush As New SolidBrush(Drawing.Color.Black)
            Dim SoilChange As String
            Dim YP As Integer
            Dim I As Integer
            Brush = New SolidBrush(Drawing.Color.Black)
            ' All labels share one screen X, taken from ProjectInfo.Left in plot scale: MinLeft +
            ' (Left − Xmin) × XScale.
            Dim XP As Integer = MinLeft + (ResultsFile.ProjectInfo.Left - Scal.Xmin) * Scal.XScale
            Try
                For I = 0 To ResultsFile.SurfaceLines.Count - 1
                    SoilChange = SoilChangeFunctions.RETURN_SoilChangeString(ResultsFile.SoilChanges, ResultsFile.SurfaceLines(I).Index, StageNumber, UNITS.UnitSystem, SoilTable, I, ResultsFile.SurfaceLines, ResultsFile.ProjectInfo)
                    If Not SoilChange = "" Then
                        ' Screen Y is flipped from plot Y at the line's first vertex. For example,
                        ' Ymax = 10, Y = 4, YScale = 20 and MinTop = 50 give 50 + 20 × 6 = 170,
                        ' and the text is drawn 2 px lower.
                        YP = MinTop + Scal.YScale * (Scal.Ymax - ResultsFile.SurfaceLines(I).Points(0).Y)
                        G.DrawString(SoilChange, F, Brush, XP, YP + 2)
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Adds to Intersections, not replacing it, every point where a segment of Points crosses
        ''' P1–P2. Points already in the array are kept. The result is True whenever the array ends
        ''' up non-empty, including from earlier entries, and False (the default) otherwise.
        ''' </summary>
        Public Function PathLineIntersections(ByRef P1 As GraphDrawing2.DataPoint, ByRef P2 As GraphDrawing2.DataPoint, ByRef Intersections() As GraphDrawing2.DataPoint, ByVal TestForDuplicates As Boolean) As Boolean
            ' -1 means an empty array, so the first hit is stored at index 0.
            Dim NofIntersections As Integer = -1
            If Intersections IsNot Nothing Then
                NofIntersections = Intersections.GetUpperBound(0)
            End If
            Dim i As Integer
            Dim X As Double
            Dim Y As Double
            ' Tests each consecutive vertex pair. With fewer than two vertices the loop does not
            ' run.
            For i = 0 To Points.GetUpperBound(0) - 1
                If GeometryHelpers.LineSegmentsIntesect(Points(i), Points(i + 1), P1, P2, X, Y) Then
                    NofIntersections = NofIntersections + 1
                    ReDim Preserve Intersections(NofIntersections)
                    Intersections(NofIntersections).X = X
                    Intersections(NofIntersections).Y = Y
                End If
            Next
            ' Duplicates are removed only on request, and only when the array holds at least three
            ' entries (upper bound above 1).
            If NofIntersections > 1 Then
                If TestForDuplicates Then
                    GeometryHelpers.Array_removeDuplicates(Intersections)
                End If
            End If
            If NofIntersections >= 0 Then PathLineIntersections = True

        End Function
        ''' <summary>
        ''' Fills S as a three-row table. Row 0 holds the point numbers, and rows 1 and 2 hold X and
        ''' Y in UNITS.Panel units, rounded to 3 decimals. Column 0 is the header, and point i sits
        ''' in column i + 1. For example, 4 points give S(2, 4).
        ''' </summary>
        Public Sub GenerateTable(ByRef S(,) As String, ByRef UNITS As ProjectInfoHelper.ProjectInfo2)
            Dim NOPoints As Integer
            Dim i As Integer
            Dim ind As Integer
            NOPoints = Points.GetUpperBound(0) + 1
            ReDim S(2, NOPoints)

            S(0, 0) = "Point"
            S(1, 0) = "X (" & UNITS.Panel & ")"
            S(2, 0) = "Y (" & UNITS.Panel & ")"
            For i = 0 To Points.GetUpperBound(0)
                ind = i + 1
                S(0, ind) = i
                S(1, ind) = Math.Round(Points(i).X, 3)
                S(2, ind) = Math.Round(Points(i).Y, 3)
            Next
        End Sub

        ''' <summary>
        ''' Replaces the section's soil layer lines (DS.SurfaceLines) with those of a boring: one line a layer
        ''' (Layers(0) is the boring's placeholder), at the layer's top elevation, across the section from
        ''' ProjectInfo.Left to ProjectInfo.Right and turned by angle (degrees) about the boring's X. Each line
        ''' takes the layer's soil (Index, an index into soils) and OCR; with allStages the soil stands for the
        ''' stages from 0 to stage and on (StageIndexes, as ReturnMyIndex reads them).
        ''' </summary>
        Public Sub GenerateFromDSAndBorings(ByRef boring As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByVal stage As Integer,
                                            ByVal angle As Double, ByVal allStages As Boolean, ByRef soils As List(Of EarthPressure.SoilLayer2))
            Dim xLeft As Double = DS.ProjectInfo.Left
            Dim xRight As Double = DS.ProjectInfo.Right
            ' Tilt of each layer line about the boring: Y = EL + tan(angle) × (x − boring.X). For
            ' example, angle 45°, boring.X = 10 and xLeft = 0 give Y = EL − 10 at the left end.
            Dim slope As Double = Math.Tan(angle * Math.PI / 180.0)
            ' The old lines are removed first, so the section ends with only the boring's layers.
            DS.SurfaceLines.Clear()
            ' Starts at layer 1, skipping placeholder 0. A layer whose soil index falls outside
            ' the soil list gets no line, so there can be fewer lines than layers.
            For i As Integer = 1 To boring.Nlayers()
                Dim layer As BoringHelpers.SoilLayer = boring.Layers(i)
                If layer.SoilTypeIndex < 0 Or layer.SoilTypeIndex >= soils.Count Then Continue For
                Dim line As New SurfaceLine
                ' Each layer line is a straight two-point line from the left edge to the right
                ' edge.
                ReDim line.Points(1)
                line.Points(0).X = xLeft
                line.Points(0).Y = layer.EL + slope * (xLeft - boring.X)
                line.Points(1).X = xRight
                line.Points(1).Y = layer.EL + slope * (xRight - boring.X)
                line.Index = layer.SoilTypeIndex
                line.OCR = layer.OCR
                line.UseAllStages = allStages
                ' One entry per stage from 0 to stage, all set to the layer's soil. For example,
                ' stage 3 gives four entries. A negative stage is clamped, which still leaves one
                ' entry.
                ReDim line.StageIndexes(Math.Max(stage, 0))
                For s As Integer = 0 To line.StageIndexes.GetUpperBound(0)
                    line.StageIndexes(s) = layer.SoilTypeIndex
                Next
                DS.SurfaceLines.Add(line)
            Next
        End Sub

    End Class
End Module
