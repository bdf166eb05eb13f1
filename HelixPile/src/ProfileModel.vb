Imports System.Drawing.Drawing2D

''' <summary>
''' Holds result diagrams for a straight section line, together with the per-stage arrays they are
''' drawn from.
''' </summary>
Module ProfileModel
    ''' <summary>
    ''' Stations lie on one line from the first coordinate pair to the last. Each StageResult in RES
    ''' holds arrays with the same upper bound as the coordinates, one entry per stage. The drawing
    ''' methods plot a chosen array perpendicular to that line.
    ''' </summary>
    Public Class ProfileData
        Public XCoordinates() As Double
        Public ZCoordinates() As Double

        Public RES As List(Of StageResult)
        Public Sub New()
            RES = New List(Of StageResult)
        End Sub

        ''' <summary>
        ''' Creates coountCoordinates + 1 evenly spaced stations at one level. xi = 0, xf = 10 and a
        ''' count of 4 give x = 0, 2.5, 5, 7.5, 10, all at zLevel.
        ''' </summary>
        Public Sub SetCoordinates(ByRef xi As Double, ByRef xf As Double, ByRef zLevel As Double, ByRef coountCoordinates As Integer)
            ReDim XCoordinates(coountCoordinates)
            ReDim ZCoordinates(coountCoordinates)

            For i = 0 To coountCoordinates
                XCoordinates(i) = xi + (xf - xi) * i / coountCoordinates
                ZCoordinates(i) = zLevel
            Next

        End Sub
        ''' <summary>
        ''' Rebuilds the stations and replaces RES with CountStages + 1 zeroed stage results, stage
        ''' k at index k.
        ''' </summary>
        Public Sub ResetResults(ByRef xi As Double, ByRef xf As Double, ByRef zLevel As Double, ByRef coountCoordinates As Integer, ByRef CountStages As Integer)
            SetCoordinates(xi, xf, zLevel, coountCoordinates)
            RES.Clear()

            For k = 0 To CountStages
                Dim res1 As New StageResult
                ResetStageResults(coountCoordinates, res1)
                RES.Add(res1)
            Next
        End Sub
        ''' <summary>
        ''' Each array gets upper bound CoordinateCount to match the stations. ReDim assigns fresh
        ''' arrays, so a copy already added to a list keeps its old arrays when the same variable is
        ''' reset again.
        ''' </summary>
        Public Sub ResetStageResults(ByRef CoordinateCount As Integer, ByRef result As StageResult)
            ReDim result.MomentStart(CoordinateCount)
            ReDim result.MomentEnd(CoordinateCount)
            ReDim result.AxialStart(CoordinateCount)
            ReDim result.AxialEnd(CoordinateCount)

            ReDim result.ShearStart(CoordinateCount)
            ReDim result.ShearEnd(CoordinateCount)
            ReDim result.AxialStart(CoordinateCount)
            ReDim result.AxialEnd(CoordinateCount)


            ReDim result.Load(CoordinateCount)
            ReDim result.Displacement(CoordinateCount)
            ReDim result.Rotation(CoordinateCount)
        End Sub

        ''' <summary>
        ''' Draws up to two diagrams for the stage. Rotation is drawn when the visibility flag at
        ''' the stored index is set and ShearType is non-zero; Load is drawn when AxialStart is
        ''' non-zero. Both values serve as the diagram scale. The projectInfo fields passed along
        ''' become the label rounding digits and unit text.
        ''' </summary>
        Public Sub Draw(ByRef stage As Integer, ByRef g As Graphics, ByRef f As GraphDrawing2.GraphSettings, ByRef xbox As Double, ByRef ybox As Double, ByRef IsItemVisible As Boolean(), ByRef scaleThickness As Double, ByRef scaleQuantity As Double, ByRef ShearType As Double, ByRef AxialStart As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            If IsItemVisible(BinaryResources.GetInt(70)) = True And ShearType <> 0 Then
                Draw_Along_PointsSingle(g, f, ShearType, xbox, ybox, UnitConversions.GroundLayers(BinaryResources.GetInt(70)).FillBrush, UnitConversions.GroundLayers(BinaryResources.GetInt(70)).LinePen, 0, RES(stage).Rotation, projectInfo.Alignment, projectInfo.Finish, False, BinaryResources.GetInt(45))
            End If

            If AxialStart <> 0 Then
                Draw_Along_PointsSingle(g, f, AxialStart, xbox, ybox, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0, RES(stage).Load, projectInfo.Style + 2, projectInfo.Grade, True, BinaryResources.GetInt(54))
            End If
        End Sub
        ''' <summary>
        ''' Stations map to pixels as xbox + (X − Xmin)·XScale and ybox + (Ymax − Z)·YScale, then
        ''' shift along the section normal by value·diagramScale pixels plus prevX model units. The
        ''' path starts on the baseline at the first station, follows the curve and returns to the
        ''' baseline at the last station, so closing it fills the area between them. xAxisThickness
        ''' and yAxisThckness reach the labels as rounding digits and unit suffix.
        ''' </summary>
        Public Sub Draw_Along_PointsSingle(ByRef g As Graphics, ByVal f As GraphDrawing2.GraphSettings, ByVal diagramScale As Double, ByVal xbox As Double, ByVal ybox As Double, ByRef myBrush As SolidBrush, ByVal mypen As Pen, ByRef prevX As Double, ByRef quantityvariable() As Double, ByVal xAxisThickness As Integer, ByVal yAxisThckness As String, Optional ByVal DrawMax As Boolean = False, Optional ByVal countDigits As Integer = 100)

            Dim xend As Integer
            Dim yend As Integer
            Dim xstart As Integer
            Dim ystart As Integer
            Dim iu As Integer
            Dim i As Integer
            Dim mypntbrush As New SolidBrush(Color.Black)
            Dim Xp, Zp As Double

            Xp = f.XScale
            Zp = f.YScale
            Dim PointsAlong As New GraphicsPath
            Try
                iu = quantityvariable.GetUpperBound(0)
                ' Direction from the last station to the first; adding 90° gives the normal along
                ' which values are drawn.
                Dim angle As Double = GeometryHelpers.FindAnglefromX(XCoordinates(iu), ZCoordinates(iu), XCoordinates(0), ZCoordinates(0))
                angle += Math.PI / 2

                'get coordinates
                ystart = ybox + (f.Ymax - ZCoordinates(0)) * Zp + prevX * Math.Sin(angle) * Zp
                xstart = xbox + (XCoordinates(0) - f.Xmin) * Xp - prevX * Math.Cos(angle) * Xp

                For i = 0 To iu
                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantityvariable(i) * diagramScale * Math.Sin(angle) + prevX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantityvariable(i) * diagramScale * Math.Cos(angle) - prevX * Math.Cos(angle) * Xp
                    ' Pixel coordinates are Integers, so each point is rounded before it enters
                    ' the path.
                    PointsAlong.AddLine(xstart, ystart, xend, yend)
                    xstart = xend
                    ystart = yend
                Next

                'get last part
                i = iu
                ystart = ybox + (f.Ymax - ZCoordinates(i)) * Zp + prevX * Math.Sin(angle) * Zp
                xstart = xbox + (XCoordinates(i) - f.Xmin) * Xp - prevX * Math.Cos(angle) * Xp

                PointsAlong.AddLine(xend, yend, xstart, ystart)

                PointsAlong.CloseFigure()

                ' The fill colour comes from the brush colour through GraphDrawing2.ReturnColor,
                ' using a shade of at least CutoffDepth.
                Dim ashade As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                mypntbrush.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, ashade, myBrush.Color)
                g.FillPath(mypntbrush, PointsAlong)

                g.DrawPath(mypen, PointsAlong)


                If DrawMax Then

                    Dim length As Double = Math.Sqrt((XCoordinates(iu) - XCoordinates(0)) ^ 2 * f.XScale ^ 2 + (ZCoordinates(iu) - ZCoordinates(0)) ^ 2 * f.YScale ^ 2)
                    ' Arrow spacing in stations, derived from the diagram length in pixels. 100
                    ' stations, countDigits 100 and a length of 500 px give cnt = 100·100/500 =
                    ' 20, so arrows appear at stations 0, 20, 40 and so on. A cnt of 1 or less
                    ' draws none.
                    Dim cnt As Integer = (iu + 1) * (countDigits) / length
                    If cnt > 1 Then
                        For i = 0 To iu Step cnt
                            xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantityvariable(i) * diagramScale * Math.Cos(angle) - prevX * Math.Cos(angle) * Xp
                            yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantityvariable(i) * diagramScale * Math.Sin(angle) + prevX * Math.Sin(angle) * Zp

                            xstart = xbox + (XCoordinates(i) - f.Xmin) * Xp - prevX * Math.Cos(angle) * Xp
                            ystart = ybox + (f.Ymax - ZCoordinates(i)) * Zp + prevX * Math.Sin(angle) * Zp

                            ' Nothing here is the Double default 0, so zero-valued stations get no
                            ' arrow. Each arrow runs from the curve tip to the baseline.
                            If quantityvariable(i) = Nothing Then
                            Else
                                GraphDrawing2.Draw_Arrow_FromToGR(g, 1, 5, xend, yend, xstart, ystart, "", True, mypen.Color, UnitConversions.TitleFont)
                            End If

                        Next
                    End If
                End If

            Catch ex As Exception

            End Try

            ' Labels are added after the Try, so they are attempted even when drawing failed.
            If UnitConversions.ShowMeshLines Then PlotValuesLocalMaxMin(g, f, diagramScale, xbox, ybox, prevX, quantityvariable, xAxisThickness, yAxisThckness)

        End Sub

        ''' <summary>
        ''' min and max start at 0, so only a negative minimum and a positive maximum get labels; an
        ''' all-zero array gets none. Each label sits at the curve tip of its station, rounded to
        ''' countDigits decimals with units appended.
        ''' </summary>
        Sub PlotValuesLocalMaxMin(ByRef g As Graphics, ByRef f As GraphDrawing2.GraphSettings, ByVal diagramScale As Double, ByVal xbox As Double, ByVal ybox As Double, ByRef displaceX As Double, ByRef quantities() As Double, ByVal countDigits As Integer, ByRef units As String)

            Dim Xp, Zp As Double
            Dim axialforcetxt As String
            Xp = f.XScale
            Zp = f.YScale
            Dim yend As Integer
            Dim xend As Integer
            Dim tu As Integer
            Dim i As Integer
            Dim SmallerValue As Integer = -1, maximumvalue As Integer = -1
            Dim min As Double, max As Double
            Try
                tu = Me.ZCoordinates.GetUpperBound(0)
                Dim angle As Double = GeometryHelpers.FindAnglefromX(XCoordinates(tu), ZCoordinates(tu), XCoordinates(0), ZCoordinates(0))
                angle += Math.PI / 2

                For i = 0 To tu
                    If quantities(i) > max Then
                        max = quantities(i)
                        maximumvalue = i
                    End If
                    If quantities(i) < min Then
                        min = quantities(i)
                        SmallerValue = i
                    End If
                Next
                If SmallerValue >= 0 Then 'draw forces notes
                    i = SmallerValue
                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantities(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantities(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp

                    axialforcetxt = Math.Round(quantities(i), countDigits) & units
                    g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)
                End If
                If maximumvalue >= 0 Then 'draw forces notes
                    i = maximumvalue
                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantities(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantities(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp
                    axialforcetxt = Math.Round(quantities(i), countDigits) & units
                    g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Draws a band between two arrays. At each station the path goes to the outer value, then
        ''' across to the inner value, and the next station starts from that inner point. The path
        ''' ends back on the baseline at the last station.
        ''' </summary>
        Public Sub Draw_Along_Points(ByRef g As Graphics, ByVal f As GraphDrawing2.GraphSettings, ByVal diagramScale As Double, ByVal xbox As Double, ByVal ybox As Double, ByRef myBrush As SolidBrush, ByVal mypen As Pen, ByRef displaceX As Double, ByRef quantitiesOuter() As Double, ByRef quantitiesInner() As Double, ByVal xAxisThickness As Integer, ByVal units As String, ByRef Safety_Values As Boolean)

            Dim xend As Integer
            Dim yend As Integer
            Dim xstart As Integer
            Dim ystart As Integer
            Dim iu As Integer
            Dim i As Integer
            Dim mypntbrush As New SolidBrush(Color.Black)
            Dim Xp, Zp As Double
            Dim xi, yi As Integer
            Xp = f.XScale
            Zp = f.YScale
            Dim PointsAlong As New GraphicsPath
            Try
                iu = quantitiesOuter.GetUpperBound(0)
                Dim angle As Double = GeometryHelpers.FindAnglefromX(XCoordinates(iu), ZCoordinates(iu), XCoordinates(0), ZCoordinates(0))
                angle += Math.PI / 2

                'get coordinates
                ystart = ybox + (f.Ymax - ZCoordinates(0)) * Zp + displaceX * Math.Sin(angle) * Zp
                xstart = xbox + (XCoordinates(0) - f.Xmin) * Xp - displaceX * Math.Cos(angle) * Xp

                For i = 0 To iu
                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesOuter(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesOuter(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp

                    PointsAlong.AddLine(xstart, ystart, xend, yend)

                    yi = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesInner(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xi = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesInner(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp

                    PointsAlong.AddLine(xend, yend, xi, yi)

                    xstart = xi
                    ystart = yi
                Next

                'get last part
                i = iu
                ystart = ybox + (f.Ymax - ZCoordinates(i)) * Zp + displaceX * Math.Sin(angle) * Zp
                xstart = xbox + (XCoordinates(i) - f.Xmin) * Xp - displaceX * Math.Cos(angle) * Xp

                PointsAlong.AddLine(xend, yend, xstart, ystart)
                PointsAlong.CloseFigure()
                Dim ashade As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                mypntbrush.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, ashade, myBrush.Color)
                g.FillPath(mypntbrush, PointsAlong)
                g.DrawPath(mypen, PointsAlong)

            Catch ex As Exception

            End Try

            If UnitConversions.ShowMeshLines Then PlotValuesLocalMaximaMin(g, f, diagramScale, xbox, ybox, myBrush, mypen, displaceX, quantitiesOuter, quantitiesInner, xAxisThickness, units, Safety_Values)

        End Sub

        ''' <summary>
        ''' Without Safety_Values, it labels interior stations whose absolute outer value strictly
        ''' exceeds both neighbours, so end stations and flat-topped peaks get none. With
        ''' Safety_Values, it labels the inner value at the first station, both values wherever they
        ''' differ in the interior, and the outer value at the last station.
        ''' </summary>
        Sub PlotValuesLocalMaximaMin(ByRef g As Graphics, ByRef f As GraphDrawing2.GraphSettings, ByVal diagramScale As Double, ByVal xbox As Double, ByVal ybox As Double, ByRef myBrush As SolidBrush, mypen As Pen, ByRef displaceX As Double, ByRef quantitiesOuter() As Double, ByRef quantitiesInner() As Double, ByVal countDigits As Integer, ByRef units As String, ByRef Safety_Values As Boolean)

            Dim Xp, Zp As Double
            Dim axialforcetxt As String
            Xp = f.XScale
            Zp = f.YScale
            Dim yend As Integer
            Dim xend As Integer
            Dim tu As Integer
            Dim i As Integer

            Try
                ' get the coordinates
                tu = Me.ZCoordinates.GetUpperBound(0)
                Dim angle As Double = GeometryHelpers.FindAnglefromX(XCoordinates(tu), ZCoordinates(tu), XCoordinates(0), ZCoordinates(0))
                angle += Math.PI / 2

                If Safety_Values = False Then
                    For i = 1 To tu - 1
                        'find if this point is local Max
                        If Math.Abs(quantitiesOuter(i)) > Math.Abs(quantitiesOuter(i - 1)) And Math.Abs(quantitiesOuter(i)) > Math.Abs(quantitiesOuter(i + 1)) Then

                            yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesOuter(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                            xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesOuter(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp

                            axialforcetxt = Math.Round(quantitiesOuter(i), countDigits) & units
                            g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)
                        End If
                    Next i
                Else
                    i = 0

                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesInner(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesInner(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp
                    axialforcetxt = Math.Round(quantitiesInner(i), countDigits) & units
                    g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)


                    For i = 1 To tu - 1
                        If quantitiesOuter(i) <> quantitiesInner(i) Then

                            yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesOuter(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                            xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesOuter(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp
                            axialforcetxt = Math.Round(quantitiesOuter(i), countDigits) & units
                            g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)

                            yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesInner(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                            xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesInner(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp
                            axialforcetxt = Math.Round(quantitiesInner(i), countDigits) & units
                            g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)
                        End If
                    Next i
                    i = tu
                    yend = ybox + (f.Ymax - ZCoordinates(i)) * Zp + quantitiesOuter(i) * diagramScale * Math.Sin(angle) + displaceX * Math.Sin(angle) * Zp
                    xend = xbox + (XCoordinates(i) - f.Xmin) * Xp - quantitiesOuter(i) * diagramScale * Math.Cos(angle) - displaceX * Math.Cos(angle) * Xp
                    axialforcetxt = Math.Round(quantitiesOuter(i), countDigits) & units
                    g.DrawString(axialforcetxt, UnitConversions.TitleFont, System.Drawing.Brushes.Black, xend, yend)
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Shadows rather than overrides Object.ToString, so it runs only through a ProfileData
        ''' reference. Builds one comma-separated string: the coordinate upper bound (−1 when there
        ''' are none), RES.Count − 1, a coordinate tag and x,z pairs. Then come nine values per
        ''' station for each stage: moment, shear and axial start/end pairs, followed by load,
        ''' rotation and displacement.
        ''' </summary>
        Public Shadows Function ToString() As String
            ' str starts as Nothing, which VB concatenation treats as an empty string.
            Dim str As String

            Dim j1 As Integer = -1
            If XCoordinates IsNot Nothing Then
                j1 = XCoordinates.GetUpperBound(0)
            End If

            str += "<CRSD_QUANTITYcOORDINATES>" 'CRSD Start - Cross Sections Diagrams
            str += j1 & ","

            Dim j2 As Integer = RES.Count - 1
            str += j2 & ","

            If j1 >= 0 Then 'coordinates
                str += "<CRSD_Q_x,z>"
                For j = 0 To j1
                    str += XCoordinates(j) & "," & ZCoordinates(j) & ","
                Next

                ' Results are written only when coordinates exist. A stage whose Rotation is
                ' Nothing writes no values, and every array is indexed up to Rotation's upper
                ' bound.
                If j2 >= 0 Then 'result forces
                    For j3 = 0 To j2
                        j1 = -1
                        If RES(j3).Rotation IsNot Nothing Then
                            j1 = RES(j3).Rotation.GetUpperBound(0)
                        End If

                        If j1 >= 0 Then
                            For j = 0 To j1
                                str += RES(j3).MomentStart(j) & "," & RES(j3).MomentEnd(j) & "," & RES(j3).ShearStart(j) & "," & RES(j3).ShearEnd(j) & "," & RES(j3).AxialStart(j) & "," & RES(j3).AxialEnd(j) & "," & RES(j3).Load(j) & "," & RES(j3).Rotation(j) & "," & RES(j3).Displacement(j) & ","
                            Next

                        End If
                    Next
                End If
            End If
            str += "</CRSD_QUANTITYcOORDINATES>"
            Return str
        End Function

        ''' <summary>
        ''' Reads line by line through UnitConversions.ReadFileLineAndResetN, each call replacing
        ''' str with the next line of file fn. Existing coordinates and results are discarded first.
        ''' The second line read gives j1 and the next gives j2, followed by a header line, j1 + 1
        ''' tab-separated x/z lines and j2 + 1 blocks of j1 + 1 lines holding nine tab-separated
        ''' values.
        ''' </summary>
        Public Sub FromString(ByRef str As String, ByRef ccnt As Integer, ByRef fn As Integer)
            UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)
            UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)

            ' The string converts to Integer implicitly and throws if the line is not numeric.
            Dim j1 As Integer = str

            UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)

            Dim j2 As Integer = str

            XCoordinates = Nothing
            ZCoordinates = Nothing
            RES.Clear()

            Dim a() As String
            Dim result As StageResult = Nothing

            ' With no coordinates (j1 = −1), the stage blocks are not read and RES stays empty.
            If j1 >= 0 Then
                ReDim Me.XCoordinates(j1)
                ReDim Me.ZCoordinates(j1)

                UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)
                For j = 0 To j1

                    UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)            'Loading Results
                    a = str.Split(ControlChars.Tab)
                    ' Fields convert to Double using the current culture.
                    Me.XCoordinates(j) = a(0)
                    Me.ZCoordinates(j) = a(1)
                Next

                If j2 >= 0 Then 'result forces
                    For j3 = 0 To j2
                        ' ResetStageResults gives result fresh arrays for each stage, so the
                        ' copies added to RES do not share arrays.
                        ResetStageResults(j1, result)
                        For j = 0 To j1
                            UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)
                            a = str.Split(ControlChars.Tab)
                            result.MomentStart(j) = a(0)
                            result.MomentEnd(j) = a(1)
                            result.ShearStart(j) = a(2)
                            result.ShearEnd(j) = a(3)
                            result.AxialStart(j) = a(4)
                            result.AxialEnd(j) = a(5)
                            result.Load(j) = a(6)
                            result.Rotation(j) = a(7)
                            result.Displacement(j) = a(8)
                        Next
                        RES.Add(result)
                    Next

                End If
            End If

            ' Consumes the closing line so the reader sits just past this block.
            UnitConversions.ReadFileLineAndResetN(str, fn, ccnt)
        End Sub
    End Class

    ''' <summary>
    ''' Nine parallel per-station arrays for one stage, indexed by the same station number as
    ''' ProfileData's coordinates.
    ''' </summary>
    Public Structure StageResult
        Public MomentStart() As Double
        Public MomentEnd() As Double
        Public ShearStart() As Double
        Public ShearEnd() As Double
        Public AxialStart() As Double
        Public AxialEnd() As Double
        Public Load() As Double
        Public Rotation() As Double
        Public Displacement() As Double
    End Structure

End Module
