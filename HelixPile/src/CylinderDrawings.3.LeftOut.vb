Imports System.Numerics
Imports Clipper2Lib

Partial Module CylinderDrawings
    Partial Public Class PileRenderer

#Region "Vector arows"

        ''' <summary>
        ''' Scans every stress point but reads only the first PYpileRES entry of each, so each
        ''' point's PYpileRES must hold at least one entry and INP must not be Nothing. Both outputs
        ''' start at zero, so MinDZ is never above 0 and MaxDZ never below 0. For example, DZ values
        ''' 2 and 5 give MinDZ = 0 and MaxDZ = 5, not 2 and 5.
        ''' </summary>
        Public Sub ReturnMaxMinDZ(ByRef MinDZ As Double, ByRef MaxDZ As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            MinDZ = 0
            MaxDZ = 0
            ' GetUpperBound(0) of an empty array is -1, so the loop body is skipped and both
            ' outputs stay zero.
            For i As Integer = 0 To INP.GetUpperBound(0)
                MaxDZ = Math.Max(MaxDZ, INP(i).PYpileRES(0).DZ)
                MinDZ = Math.Min(MinDZ, INP(i).PYpileRES(0).DZ)
            Next
        End Sub
        ''' <summary>
        ''' Per-point form: unlike the array overload above, it folds the DZ of every PYpileRES
        ''' entry of one stress point into a range that always includes zero.
        ''' </summary>
        Public Sub ReturnMaxMinDZ(ByRef at As Integer, ByRef MinDZ As Double, ByRef MaxDZ As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinDZ = 0
            MaxDZ = 0

            ' An empty PYpileRES leaves both results at zero; a PYpileRES of Nothing throws here
            ' instead.
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                MaxDZ = Math.Max(MaxDZ, RES.PYpileRES(i).DZ)
                MinDZ = Math.Min(MinDZ, RES.PYpileRES(i).DZ)
            Next
        End Sub
        ''' <summary>
        ''' Folds the DX of every PYpileRES entry of one stress point into a zero-anchored range.
        ''' The array overload below merges these per-point ranges.
        ''' </summary>
        Public Sub ReturnMaxMinDX(ByRef at As Integer, ByRef MinDX As Double, ByRef MaxDX As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinDX = 0
            MaxDX = 0
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                MaxDX = Math.Max(MaxDX, RES.PYpileRES(i).DX)
                MinDX = Math.Min(MinDX, RES.PYpileRES(i).DX)
            Next
        End Sub
        ''' <summary>
        ''' Shortcut that runs the peak-DX search over the renderer's current Results.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispDX() As Double
            Return ReturnMaxDispDX(Results.StressPoints)
        End Function
        Public Function ReturnMaxDispDX(ByRef DzVectors() As MOD_HelicalPileResults.StressPoint) As Double
            'Returns the absolute maximum displacement

            Dim min As Double, max As Double
            ReturnMaxMinDX(min, max, DzVectors)
            ' Takes the magnitude of whichever end of the range is larger. For example, min -3 and
            ' max 2 give 3. An empty or Nothing input gives 0.
            Return Math.Max(Math.Abs(min), Math.Abs(max))

        End Function
        ''' <summary>
        ''' Merges the per-point DX ranges of every stress point, so the result covers every
        ''' PYpileRES entry in the whole array. It is still anchored at zero.
        ''' </summary>
        Public Sub ReturnMaxMinDX(ByRef MinDX As Double, ByRef MaxDX As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            MaxDX = 0
            MinDX = 0
            Dim MaxDXt As Double
            Dim MinDXt As Double
            ' A Nothing array is allowed here and yields 0 and 0. The per-point overload it calls
            ' has no such guard.
            If INP IsNot Nothing Then
                For i As Integer = 0 To INP.GetUpperBound(0)
                    ' Each call resets the temporary pair to zero before scanning. Values
                    ' therefore never leak from one stress point to the next.
                    ReturnMaxMinDX(i, MinDXt, MaxDXt, INP(i))
                    MaxDX = Math.Max(MaxDXt, MaxDX)
                    MinDX = Math.Min(MinDXt, MinDX)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Shortcut that runs the peak-DY search over Results.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispDY() As Double
            Return ReturnMaxDispDY(Results.StressPoints)
        End Function
        Public Function ReturnMaxDispDY(ByRef DzVectors() As MOD_HelicalPileResults.StressPoint) As Double
            'Returns the absolute maximum displacement
            Dim min As Double, max As Double
            ReturnMaxMinDy(min, max, DzVectors)
            ' For example, DY values spanning -0.4 to 0.1 give 0.4.
            Return Math.Max(Math.Abs(min), Math.Abs(max))

        End Function
        ''' <summary>
        ''' Same two-level merge as the DX version: per-point ranges from the overload below are
        ''' folded into one zero-anchored range.
        ''' </summary>
        Public Sub ReturnMaxMinDy(ByRef MinDy As Double, ByRef MaxDy As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            MaxDy = 0
            MinDy = 0

            Dim MaxDyt As Double
            Dim MinDyt As Double
            If INP IsNot Nothing Then
                For i As Integer = 0 To INP.GetUpperBound(0)
                    ReturnMaxMinDy(i, MinDyt, MaxDyt, INP(i))
                    MaxDy = Math.Max(MaxDyt, MaxDy)
                    MinDy = Math.Min(MinDyt, MinDy)
                Next
            End If
        End Sub


        ''' <summary>
        ''' Scans DY across all PYpileRES entries of one stress point, starting both bounds at zero.
        ''' </summary>
        Public Sub ReturnMaxMinDy(ByRef at As Integer, ByRef MinDY As Double, ByRef MaxDY As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinDY = 0
            MaxDY = 0
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                MaxDY = Math.Max(MaxDY, RES.PYpileRES(i).DY)
                MinDY = Math.Min(MinDY, RES.PYpileRES(i).DY)
            Next
        End Sub
        ''' <summary>
        ''' Scans RY across all PYpileRES entries of one stress point. MinRY ends up no greater than
        ''' 0 and MaxRY no less than 0.
        ''' </summary>
        Public Sub ReturnMaxMinRY(ByRef at As Integer, ByRef MinRY As Double, ByRef MaxRY As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinRY = 0
            MaxRY = 0
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                MaxRY = Math.Max(MaxRY, RES.PYpileRES(i).RY)
                MinRY = Math.Min(MinRY, RES.PYpileRES(i).RY)
            Next
        End Sub
        ''' <summary>
        ''' Shortcut that runs the peak-RY search over Results.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispRY() As Double
            Return ReturnMaxDispRY(Results.StressPoints)
        End Function
        Public Function ReturnMaxDispRY(ByRef DzVectors() As MOD_HelicalPileResults.StressPoint) As Double
            'Returns the absolute maximum displacement

            Dim min As Double, max As Double
            ReturnMaxMinRY(min, max, DzVectors)
            ' The magnitude of the larger end of the range, so the sign of the peak is lost.
            Return Math.Max(Math.Abs(min), Math.Abs(max))

        End Function

        ''' <summary>
        ''' Folds the per-point RY ranges of every stress point into one range. A Nothing array
        ''' gives 0 and 0.
        ''' </summary>
        Public Sub ReturnMaxMinRY(ByRef MinRY As Double, ByRef MaxRY As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            MaxRY = 0
            MinRY = 0
            Dim MaxRYt As Double
            Dim MinRYt As Double
            If INP IsNot Nothing Then
                For i As Integer = 0 To INP.GetUpperBound(0)
                    ReturnMaxMinRY(i, MinRYt, MaxRYt, INP(i))
                    MaxRY = Math.Max(MaxRYt, MaxRY)
                    MinRY = Math.Min(MinRYt, MinRY)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Scans RX across all PYpileRES entries of one stress point, anchored at zero like the
        ''' other components.
        ''' </summary>
        Public Sub ReturnMaxMinRX(ByRef at As Integer, ByRef MinRX As Double, ByRef MaxRX As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinRX = 0
            MaxRX = 0
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                MaxRX = Math.Max(MaxRX, RES.PYpileRES(i).RX)
                MinRX = Math.Min(MinRX, RES.PYpileRES(i).RX)
            Next
        End Sub
        ''' <summary>
        ''' Shortcut that runs the peak-RX search over Results.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispRX() As Double
            Return ReturnMaxDispRX(Results.StressPoints)
        End Function
        Public Function ReturnMaxDispRX(ByRef DzVectors() As MOD_HelicalPileResults.StressPoint) As Double
            'Returns the absolute maximum displacement

            Dim min As Double, max As Double
            ReturnMaxMinRX(min, max, DzVectors)
            ' For example, RX from -0.02 to 0.05 gives 0.05.
            Return Math.Max(Math.Abs(min), Math.Abs(max))

        End Function
        ''' <summary>
        ''' Folds the per-point RX ranges of all stress points into one range. A Nothing array gives
        ''' 0 and 0.
        ''' </summary>
        Public Sub ReturnMaxMinRX(ByRef MinRX As Double, ByRef MaxRX As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            MaxRX = 0
            MinRX = 0
            Dim MaxRXt As Double
            Dim MinRXt As Double
            If INP IsNot Nothing Then
                For i As Integer = 0 To INP.GetUpperBound(0)
                    ReturnMaxMinRX(i, MinRXt, MaxRXt, INP(i))
                    MaxRX = Math.Max(MaxRXt, MaxRX)
                    MinRX = Math.Min(MinRXt, MinRX)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Only a maximum is kept, seeded with zero, so all-negative DxMax values report 0.
        ''' </summary>
        Public Sub ReturnMaxDxMax(ByRef at As Integer, ByRef DxMax As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            DxMax = 0
            For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                DxMax = Math.Max(DxMax, RES.PYpileRES(i).DxMax)
            Next
        End Sub
        ''' <summary>
        ''' Combines RX and RY of each entry into one rotation magnitude, sqrt(RX² + RY²), and keeps
        ''' the largest. For example, RX 3 and RY 4 give 5. The result is never negative.
        ''' </summary>
        Public Sub ReturnMaxRotMax(ByRef at As Integer, ByRef RotMax As Double, ByRef resInp As MOD_HelicalPileResults.StressPoint)
            RotMax = 0
            For i As Integer = 0 To resInp.PYpileRES.GetUpperBound(0)
                RotMax = Math.Max(RotMax, Math.Sqrt(resInp.PYpileRES(i).RX ^ 2 + resInp.PYpileRES(i).RY ^ 2))
            Next
        End Sub


        ''' <summary>
        ''' Uses the axial range of Results.StressPoints without capacities and returns the signed
        ''' value with the larger magnitude.
        ''' </summary>
        Public Function ReturnMaxMinAxialCritical() As Double
            'Returns the maximum critical load from the max compressive and max tensile load
            Dim min As Double, max As Double
            ReturnMaxMinAxial(min, max, Results.StressPoints)

            ' Ties go to the positive end. For example, max 4 and min -6 return -6, while max 5
            ' and min -5 return 5. With no data both are 0, so 0 is returned.
            If max >= Math.Abs(min) Then Return max Else Return min
        End Function
        ''' <summary>
        ''' Shortcut that runs the axial range search over Results.StressPoints.
        ''' </summary>
        Public Sub ReturnMaxMinAxial(ByRef MinPY As Double, ByRef MaxPY As Double)
            ReturnMaxMinAxial(MinPY, MaxPY, Results.StressPoints)
        End Sub
        ''' <summary>
        ''' Merges per-point axial ranges over every stress point, always with the capacity option
        ''' off. A Nothing array gives 0 and 0.
        ''' </summary>
        Public Sub ReturnMaxMinAxial(ByRef MinPY As Double, ByRef MaxPY As Double, ByRef INP() As MOD_HelicalPileResults.StressPoint)
            Dim max As Double
            Dim min As Double
            MaxPY = 0
            MinPY = 0
            If INP IsNot Nothing Then
                For i As Integer = 0 To INP.GetUpperBound(0)
                    ' Passing False means Pcap never widens this range.
                    ReturnMaxMinP(i, min, max, INP(i), False)

                    MaxPY = Math.Max(max, MaxPY)
                    MinPY = Math.Min(min, MinPY)
                Next
            End If

        End Sub
        ''' <summary>
        ''' The maximum comes from Paxial and the minimum from PaxialBot, both seeded with zero.
        ''' When [Case] is True, each entry's Pcap also widens the side matching the sign of its
        ''' Paxial.
        ''' </summary>
        Public Sub ReturnMaxMinP(ByRef at As Integer, ByRef MinP As Double, ByRef MaxP As Double, ByRef RES As MOD_HelicalPileResults.StressPoint, [Case] As Boolean)
            MinP = 0
            MaxP = 0
            If [Case] = True Then
                For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                    MaxP = Math.Max(MaxP, RES.PYpileRES(i).Paxial)
                    MinP = Math.Min(MinP, RES.PYpileRES(i).PaxialBot)
                    ' A non-negative Paxial lets Pcap raise MaxP; a negative one lets -Pcap lower
                    ' MinP. For example, Paxial 10 with Pcap 15 gives MaxP 15 here, but only 10
                    ' when [Case] is False.
                    If RES.PYpileRES(i).Paxial >= 0 Then MaxP = Math.Max(MaxP, RES.PYpileRES(i).Pcap) Else MinP = Math.Min(MinP, -RES.PYpileRES(i).Pcap)

                Next
            ElseIf [Case] = False Then
                For i As Integer = 0 To RES.PYpileRES.GetUpperBound(0)
                    MaxP = Math.Max(MaxP, RES.PYpileRES(i).Paxial)
                    MinP = Math.Min(MinP, RES.PYpileRES(i).PaxialBot)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Range of tf_shaft for one stress point, taken straight from the GeometryHelpers array
        ''' helpers. Unlike the scans above, it is not seeded with zero in this method.
        ''' </summary>
        Public Sub ReturnMaxMinSideShear(ByRef at As Integer, ByRef MinShear As Double, ByRef MaxShear As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinShear = GeometryHelpers.Array_FindMin(RES.tf_shaft)
            MaxShear = GeometryHelpers.Array_FindMax(RES.tf_shaft)

        End Sub
        ''' <summary>
        ''' Range of c for one stress point, again taken directly from the GeometryHelpers helpers
        ''' with no zero seed here.
        ''' </summary>
        Public Sub ReturnMaxMinSuOrC(ByRef at As Integer, ByRef MinSuorC As Double, ByRef MaxSuorC As Double, ByRef RES As MOD_HelicalPileResults.StressPoint)
            MinSuorC = GeometryHelpers.Array_FindMin(RES.c)
            MaxSuorC = GeometryHelpers.Array_FindMax(RES.c)

        End Sub

        ''' <summary>
        ''' Builds one polygon around the pile axis. It starts at the base point of the first
        ''' station, then visits two offset points per station (the DrawPoints value, then the
        ''' DrawPointsPerp value), then returns to the base point of the last station. The polygon
        ''' is filled translucent and outlined. sgBoundary.X, sgBoundary.Z and DrawPointsPerp must
        ''' have at least as many entries as DrawPoints.
        ''' </summary>
        Public Sub Draw_Along_Points(ByRef gr As Graphics, ByRef sgBoundary As MOD_HelicalPileResults.StressPoint, ByVal scale As GraphDrawing2.GraphSettings, ByVal mult As Double, ByVal BasePointY As Double, ByVal BasePointZ As Double, ByRef fb As SolidBrush, ByVal SGpen As Pen, ByRef BasePointX As Double, ByRef DrawPoints() As Double, ByRef DrawPointsPerp() As Double, ByVal multDec As Integer, ByVal UnitChar As String, ByRef Crit As Boolean, ByRef label As Boolean)
            Dim newFont As New Font("Arial", 5, FontStyle.Regular)
            Dim i As Integer
            Dim j As Integer
            Dim XpointsY As Integer
            Dim YpointsY As Integer
            Dim XpointsPerp As Integer
            Dim YpointsPerp As Integer
            Dim nextXpointsY As Integer
            Dim nextYpointsY As Integer
            Dim nextXpointsPerp As Integer
            Dim nextYpointsPerp As Integer
            Dim dark As New SolidBrush(Color.Black)
            Dim brushVS As New SolidBrush(Color.Black)
            ' xc and yc turn model units into pixels. They apply to coordinates and to BasePointX,
            ' while DrawPoints values are scaled only by mult.
            Dim xc As Double = scale.XScale
            Dim yc As Double = scale.YScale
            Dim DrawScalePath As New System.Drawing.Drawing2D.GraphicsPath()
            Try
                'Parallel Lines


                ''Find the direction of the pile
                i = DrawPoints.GetUpperBound(0)
                ' Angle of the line from the last station back to the first. Only the end points
                ' are used, so the pile is treated as straight.
                Dim diraction As Double = GeometryHelpers.FindAnglefromX(sgBoundary.X(i), sgBoundary.Z(i), sgBoundary.X(0), sgBoundary.Z(0))

                ' Turning the axis angle by 90 degrees gives the normal direction in which values
                ' are offset from the pile.
                diraction += Math.PI / 2

                j = 0
                ' The Y-named variables hold the screen X and the X-named ones hold the screen Y;
                ' AddLine receives them in that order. The vertical position flips Z against
                ' scale.Ymax, so a larger Z plots higher.
                XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)

                ' An empty DrawPoints gives i = -1, and indexing sgBoundary with it throws. The
                ' Catch below then swallows the error and no shape is drawn.
                For j = 0 To i
                    ' The value point sits along the normal at DrawPoints(j) * mult pixels from
                    ' the axis, on top of the constant BasePointX shift.
                    nextXpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + DrawPoints(j) * mult * Math.Sin(diraction) + BasePointX * Math.Sin(diraction) * yc)
                    nextYpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPoints(j) * mult * Math.Cos(diraction) - BasePointX * Math.Cos(diraction) * xc)
                    ' Each station first draws a line from the previous station's perp point to
                    ' its own DrawPoints point. Where the two arrays differ, this produces a step.
                    DrawScalePath.AddLine(YpointsY, XpointsY, nextYpointsY, nextXpointsY)

                    XpointsPerp = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + DrawPointsPerp(j) * mult * Math.Sin(diraction) + BasePointX * Math.Sin(diraction) * yc)
                    YpointsPerp = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPointsPerp(j) * mult * Math.Cos(diraction) - BasePointX * Math.Cos(diraction) * xc)
                    ' Second vertex of the station, at the DrawPointsPerp value. It becomes the
                    ' start point for the next station's segment.
                    DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsPerp, XpointsPerp)
                    YpointsY = YpointsPerp
                    XpointsY = XpointsPerp
                Next

                ' Returns to the axis at the last station, so the diagram is closed along the pile
                ' rather than across the open offsets.
                j = i
                XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)
                DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsY, XpointsY)

                ' CloseFigure joins the last base point back to the first one, which completes the
                ' strip along the pile axis.
                DrawScalePath.CloseFigure()

                ' The alpha floor is 0.255 * 255 = 65.025. Implicit conversion to Integer rounds
                ' it, so the alpha is never below 65.
                Dim intalpha As Integer = Math.Max(UnitConversions.CutoffDepth, 0.255 * 255)
                ' The fill keeps the hue of fb but takes the alpha computed above, so the pile and
                ' grid stay visible under the shape.
                brushVS.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, intalpha, fb.Color)
                gr.FillPath(brushVS, DrawScalePath)
                gr.DrawPath(SGpen, DrawScalePath)   ' Draw the outline
            Catch ex As Exception

            End Try

            ' Labels are drawn outside the Try block, so they still appear even if building the
            ' polygon failed.
            If label = True Then
                PlotValuesLocalMaximaMin(gr, sgBoundary, scale, mult, BasePointY, BasePointZ, fb, SGpen, BasePointX, DrawPoints, DrawPointsPerp, multDec, UnitChar, Crit)

            End If
        End Sub
        ''' <summary>
        ''' Same polygon and station order as Draw_Along_Points. Here, though, values shift the
        ''' points only horizontally on screen instead of along the rotated normal. Labels come from
        ''' the matching _Perp label routine.
        ''' </summary>
        Public Sub Draw_Along_Points_Perp(ByRef gr As Graphics, ByRef sgBoundary As MOD_HelicalPileResults.StressPoint, ByVal scale As GraphDrawing2.GraphSettings, ByVal mult As Double, ByVal BasePointY As Double, ByVal BasePointZ As Double, ByRef fb As SolidBrush, ByVal SGpen As Pen, ByRef BasePointX As Double, ByRef DrawPoints() As Double, ByRef DrawPointsPerp() As Double, ByVal multDec As Integer, ByVal UnitChar As String, ByRef Crit As Boolean, ByRef label As Boolean)
            Dim newFont As New Font("Arial", 5, FontStyle.Regular)
            Dim i As Integer
            Dim j As Integer
            Dim XpointsY As Integer
            Dim YpointsY As Integer
            Dim XpointsPerp As Integer
            Dim YpointsPerp As Integer
            Dim nextXpointsY As Integer
            Dim nextYpointsY As Integer
            Dim nextXpointsPerp As Integer
            Dim nextYpointsPerp As Integer
            Dim dark As New SolidBrush(Color.Black)
            Dim brushVS As New SolidBrush(Color.Black)
            Dim xc As Double = scale.XScale
            Dim yc As Double = scale.YScale
            Dim DrawScalePath As New System.Drawing.Drawing2D.GraphicsPath()

            'Perp Lines

            Try

                i = DrawPoints.GetUpperBound(0)
                Dim diraction As Double = GeometryHelpers.FindAnglefromX(sgBoundary.X(i), sgBoundary.Z(i), sgBoundary.X(0), sgBoundary.Z(0))

                diraction += Math.PI / 2

                j = 0
                XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)

                For j = 0 To i
                    ' The vertical position ignores DrawPoints and stays at the station's base
                    ' height plus the BasePointX shift.
                    nextXpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    ' The value moves the point left for a positive DrawPoints(j), by
                    ' DrawPoints(j) * mult pixels and without the cosine factor.
                    nextYpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPoints(j) * mult - BasePointX * xc * Math.Cos(diraction))
                    DrawScalePath.AddLine(YpointsY, XpointsY, nextYpointsY, nextXpointsY)

                    XpointsPerp = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    ' The perp value is offset the same horizontal way, so a step between the two
                    ' arrays appears as a horizontal jump at one height.
                    YpointsPerp = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPointsPerp(j) * mult - BasePointX * xc * Math.Cos(diraction))
                    DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsPerp, XpointsPerp)
                    YpointsY = YpointsPerp
                    XpointsY = XpointsPerp
                Next


                j = i
                XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)
                DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsY, XpointsY)

                DrawScalePath.CloseFigure()


                Dim intalpha As Integer = Math.Max(UnitConversions.CutoffDepth, 0.255 * 255)
                brushVS.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, intalpha, fb.Color)
                gr.FillPath(brushVS, DrawScalePath)
                gr.DrawPath(SGpen, DrawScalePath)   ' Draw the outline
            Catch ex As Exception

            End Try
            If label = True Then
                ' The labels use the same horizontal offsets as this polygon, so each text lines
                ' up with its vertex.
                PlotValuesLocalMaximaMin_Perp(gr, sgBoundary, scale, mult, BasePointY, BasePointZ, fb, SGpen, BasePointX, DrawPoints, DrawPointsPerp, multDec, UnitChar, Crit)

            End If
        End Sub

        ''' <summary>
        ''' Variant of Draw_Along_Points. When ClosedFigure is True it matches the shorter overload.
        ''' When False it draws only an unfilled open outline through the offset points, with no
        ''' legs back to the pile axis.
        ''' </summary>
        Public Sub Draw_Along_Points(ByRef gr As Graphics, ByRef sgBoundary As MOD_HelicalPileResults.StressPoint, ByVal scale As GraphDrawing2.GraphSettings, ByVal mult As Double, ByVal BasePointY As Double, ByVal BasePointZ As Double, ByRef fb As SolidBrush, ByVal SGpen As Pen, ByRef BasePointX As Double, ByRef DrawPoints() As Double, ByRef DrawPointsPerp() As Double, ByVal multDec As Integer, ByVal UnitChar As String, ByRef Crit As Boolean, ByRef label As Boolean, ClosedFigure As Boolean)
            Dim newFont As New Font("Arial", 5, FontStyle.Regular)
            Dim i As Integer
            Dim j As Integer
            Dim XpointsY As Integer
            Dim YpointsY As Integer
            Dim XpointsPerp As Integer
            Dim YpointsPerp As Integer
            Dim nextXpointsY As Integer
            Dim nextYpointsY As Integer
            Dim nextXpointsPerp As Integer
            Dim nextYpointsPerp As Integer
            Dim dark As New SolidBrush(Color.Black)
            Dim brushVS As New SolidBrush(Color.Black)
            Dim xc As Double = scale.XScale
            Dim yc As Double = scale.YScale
            Dim DrawScalePath As New System.Drawing.Drawing2D.GraphicsPath()
            Try
                'Parallel Lines


                ''Find the direction of the pile
                i = DrawPoints.GetUpperBound(0)
                Dim diraction As Double = GeometryHelpers.FindAnglefromX(sgBoundary.X(i), sgBoundary.Z(i), sgBoundary.X(0), sgBoundary.Z(0))

                diraction += Math.PI / 2

                ' The open case needs at least two stations, because it reads index 1 for the
                ' start point.
                If ClosedFigure = True Then
                    j = 0
                    XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)
                Else
                    ' The open outline starts at the DrawPoints offset of station 1, not at the
                    ' axis, so no segment rises from the base line.
                    j = 1
                    XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + DrawPoints(j) * mult * Math.Sin(diraction) + BasePointX * Math.Sin(diraction) * yc)
                    YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPoints(j) * mult * Math.Cos(diraction) - BasePointX * Math.Cos(diraction) * xc)

                End If

                ' The station loop is identical in both modes; only the start point and the
                ' closing steps differ.
                For j = 0 To i
                    nextXpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + DrawPoints(j) * mult * Math.Sin(diraction) + BasePointX * Math.Sin(diraction) * yc)
                    nextYpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPoints(j) * mult * Math.Cos(diraction) - BasePointX * Math.Cos(diraction) * xc)
                    DrawScalePath.AddLine(YpointsY, XpointsY, nextYpointsY, nextXpointsY)

                    XpointsPerp = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + DrawPointsPerp(j) * mult * Math.Sin(diraction) + BasePointX * Math.Sin(diraction) * yc)
                    YpointsPerp = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - DrawPointsPerp(j) * mult * Math.Cos(diraction) - BasePointX * Math.Cos(diraction) * xc)
                    DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsPerp, XpointsPerp)
                    YpointsY = YpointsPerp
                    XpointsY = XpointsPerp
                Next
                ' The return leg to the axis, the CloseFigure call and the fill all happen only
                ' for a closed figure. An open path therefore has nothing to fill.
                If ClosedFigure = True Then
                    j = i
                    XpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(j)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    YpointsY = CInt(BasePointY + (sgBoundary.X(j) - scale.Xmin) * xc - BasePointX * Math.Cos(diraction) * xc)
                    DrawScalePath.AddLine(nextYpointsY, nextXpointsY, YpointsY, XpointsY)
                End If
                If ClosedFigure = True Then
                    DrawScalePath.CloseFigure()
                End If

                If ClosedFigure = True Then
                    Dim intalpha As Integer = Math.Max(UnitConversions.CutoffDepth, 0.255 * 255)
                    brushVS.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, intalpha, fb.Color)
                    gr.FillPath(brushVS, DrawScalePath)
                End If

                ' The outline is drawn in both modes, so an open figure still shows the curve
                ' through the offset points.
                gr.DrawPath(SGpen, DrawScalePath)   ' Draw the outline
            Catch ex As Exception

            End Try

            ' Labelling follows the parallel-offset routine, as in the shorter overload.
            If label = True Then
                PlotValuesLocalMaximaMin(gr, sgBoundary, scale, mult, BasePointY, BasePointZ, fb, SGpen, BasePointX, DrawPoints, DrawPointsPerp, multDec, UnitChar, Crit)

            End If
        End Sub


        ''' <summary>
        ''' Writes value labels next to the horizontal-offset diagram drawn by
        ''' Draw_Along_Points_Perp. With OnlyCrit False it labels local peaks and the end values.
        ''' With OnlyCrit True it labels the first, last and every stepped station. Any exception,
        ''' such as a short array, silently stops further labels.
        ''' </summary>
        Public Shared Sub PlotValuesLocalMaximaMin_Perp(ByRef gr As Graphics, ByRef sgBoundary As MOD_HelicalPileResults.StressPoint, ByVal scale As GraphDrawing2.GraphSettings, ByVal mult As Double, ByVal BasePointY As Double, ByVal BasePointZ As Double, ByRef fb As SolidBrush, ByVal SGpen As Pen, ByRef BasePointX As Double, ByRef DrawPoints() As Double, ByRef DrawPointsPerp() As Double, ByVal multDec As Integer, ByRef UnitChar As String, ByRef OnlyCrit As Boolean)
            Dim xc As Double = scale.XScale
            Dim yc As Double = scale.YScale
            Dim i As Integer
            Dim j As Integer
            Dim XpointsY As Integer
            Dim YpointsY As Integer
            Dim XpointsPerp As Integer
            Dim YpointsPerp As Integer
            Dim nextXpointsY As Integer
            Dim nextYpointsY As Integer
            Dim nextXpointsPerp As Integer
            Dim nextYpointsPerp As Integer
            Dim Ulabel As String
            Dim value As Double

            Try
                ''Find the direction of the pile
                j = sgBoundary.Z.GetUpperBound(0)
                Dim diraction As Double = GeometryHelpers.FindAnglefromX(sgBoundary.X(j), sgBoundary.Z(j), sgBoundary.X(0), sgBoundary.Z(0))

                diraction += Math.PI / 2
                ' In this branch, only interior stations whose magnitude beats both neighbours get
                ' labels, plus the two ends.
                If OnlyCrit = False Then


                    ''For each value

                    For i = 1 To j - 1

                        ' A station is labelled when |DrawPoints(i)| is strictly greater than both
                        ' neighbours. For i = 1 it must also beat |DrawPointsPerp(0)|. For
                        ' example, values 1, 3, 2 label the 3 at i = 1 if |DrawPointsPerp(0)| is
                        ' below 3. Equal neighbours, as on a plateau, get no label.
                        If Math.Abs(DrawPoints(i)) > Math.Abs(DrawPoints(i - 1)) And Math.Abs(DrawPoints(i)) > Math.Abs(DrawPoints(i + 1)) AndAlso ((i = 1) = False Or Math.Abs(DrawPoints(i)) > Math.Abs(DrawPointsPerp(i - 1))) Then

                            ' In this method YpointsY is the screen Y and nextXpointsPerp is the
                            ' screen X. This differs from the drawing routines above.
                            YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                            nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPoints(i) * mult - BasePointX * xc * Math.Cos(diraction))
                            ' Math.Round uses banker's rounding by default, so 12.5 with multDec 0
                            ' shows as 12.
                            Ulabel = Math.Round(DrawPoints(i), multDec) & UnitChar

                            ' The text's top-left corner sits at the offset point, so the label
                            ' extends away from it to the right and down.
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)

                        End If

                    Next

                    If OnlyCrit = False Then
                        i = 0
                        YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                        nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                        ' The top label shows only when |DrawPointsPerp(0)| >= |DrawPoints(1)|,
                        ' the exact opposite of the extra i = 1 test above. The top therefore gets
                        ' at most one of the two labels.
                        If DrawPointsPerp(i) <> 0 And Math.Abs(DrawPointsPerp(0)) >= Math.Abs(DrawPoints(1)) = True Then
                            Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)
                        End If

                        ' The last station is labelled with its perp value whenever that value is
                        ' nonzero, with no comparison against neighbours.
                        i = j
                        YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                        nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                        If DrawPointsPerp(i) <> 0 Then
                            Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)
                        End If
                    Else
                        If DrawPoints(0) <> 0 Then
                            i = 0
                            YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                            nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                            Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)
                        End If

                        'last point
                        i = j
                        YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                        nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                        If DrawPointsPerp(i) <> 0 Then
                            Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)
                        End If

                    End If

                Else

                    ' Critical-only mode always labels the first station's perp value, even when
                    ' it is zero.
                    i = 0
                    YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                    Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                    gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)

                    'Along Pile

                    For i = 1 To j - 1
                        ' Only interior stations where the two values differ, that is where the
                        ' diagram steps, are labelled. Both values are shown at their own
                        ' horizontal offsets.
                        If DrawPoints(i) <> DrawPointsPerp(i) Then
                            YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                            nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPoints(i) * mult - BasePointX * xc * Math.Cos(diraction))

                            ' Labels the value on the incoming side of the step.
                            Ulabel = Math.Round(DrawPoints(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)

                            YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                            ' Labels the value on the outgoing side of the step, at the same
                            ' height but at its own horizontal position.
                            nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPointsPerp(i) * mult - BasePointX * xc * Math.Cos(diraction))

                            Ulabel = Math.Round(DrawPointsPerp(i), multDec) & UnitChar
                            gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)

                        End If
                    Next

                    ' The bottom station always gets its DrawPoints value, even when it is zero.
                    i = j
                    YpointsY = CInt(BasePointZ + (scale.Ymax - sgBoundary.Z(i)) * yc + BasePointX * Math.Sin(diraction) * yc)
                    nextXpointsPerp = CInt(BasePointY + (sgBoundary.X(i) - scale.Xmin) * xc - DrawPoints(i) * mult - BasePointX * xc * Math.Cos(diraction))

                    Ulabel = Math.Round(DrawPoints(i), multDec) & UnitChar
                    gr.DrawString(Ulabel, UnitConversions.TitleFont, Brushes.Black, nextXpointsPerp, YpointsY)


                End If

            Catch ex As Exception

            End Try
        End Sub
#End Region
    End Class

End Module
