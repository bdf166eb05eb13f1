' Turns sampled curve values into closed GraphicsPath outlines for drawing and hit-testing, and
' keeps per-point pixel coordinates for later lookups. Each SetFromGraph overload maps axis
' positions and scaled values to pixels, traces one edge of a thin band going down and the
' opposite edge coming back, and hands the result to ResetFromGraphicsPath, which replaces
' Geometry's path. SetFromDoubleGraph interleaves two value sets and reuses SetFromGraph, while
' SetFromRotatedGraph builds a band along a slanted baseline into a caller-supplied path. The
' PixelX and PixelY arrays filled by these builds are what the two Return_Index functions search,
' so a build must run before any lookup.
Imports System.Drawing.Drawing2D

Friend Module GraphRenderers
    Public Class GraphSeries
        Public Name As String
        Public Geometry As PathShape
        Public MyDetect As PathDetection.PathShape 'click outline of the curve as the MOD_ drawing routines build it
        Public IsActive As Boolean
        Public IsVisible As Boolean

        ''' <summary>
        ''' The four arrays are parallel and every build resizes them to the same length; PixelX and
        ''' PixelY hold the centre of the band at each point, not its edges.
        ''' </summary>
        Public Values() As Double
        Public Positions() As Double
        Public PixelY() As Integer
        Public PixelX() As Integer

        Public Sub New(ByRef SeriesName As String)
            Name = SeriesName
            Geometry = New PathShape(0, 0, 0, 0)
        End Sub
        ''' <summary>
        ''' AddPath with connect True joins the source figure to the just-cleared path, and
        ''' CloseFigure adds the edge from the last point back to the first, which joins the band's
        ''' return edge to its start.
        ''' </summary>
        Sub ResetFromGraphicsPath(ByRef SourcePath As GraphicsPath, ByRef Flag As Integer)

            Geometry.Path.Reset()
            Geometry.Path.AddPath(SourcePath, True)
            Geometry.Path.CloseFigure()

        End Sub

        ''' <summary>
        ''' Reads one column of a 2-D table, pairing Yaxis(j) with Soilcur(j, IndexReturned), so
        ''' Soilcur needs at least as many rows as Yaxis has entries. An exception is swallowed and
        ''' Geometry keeps its old path, though the arrays may already be reallocated.
        ''' </summary>
        Sub SetFromGraph(ByRef Soilcur As Double(,), ByRef ScaleCalc As Double, ByRef Yaxis() As Double, ByRef IndexReturned As Integer, ByRef pointX0 As Integer, ByRef pointY0 As Integer, ByRef x0 As Double, ByRef RefPoints As GraphSettings, ByRef RefCS As GraphSettings, ByRef MtokX As Double, ByRef MToKY As Double, ByRef SoilPolyHeigh As Double)

            Dim myPath As New GraphicsPath
            Dim Xnow As Integer


            ' Example: pointX0 100, x0 5, Xmin 0 and MtokX 10 give 150; a custom position on RefCS
            ' replaces this value entirely.
            Xnow = pointX0 + (x0 - RefPoints.Xmin) * MtokX
            If RefCS.HasCustomPosition = True Then Xnow = RefCS.CustomPosition.X


            myPath.Reset()


            Dim Pi, Ynowur, pixelb, pixelbur, Ynowul, Upb As Integer
            ' Half-width of the band in pixels: the outgoing edge sits at -w and the return edge
            ' at +w, so the clickable outline is 4 pixels wide.
            Dim w As Integer = 2

            Try
                Upb = Yaxis.GetUpperBound(0)
                ReDim Me.Values(Upb)
                ReDim Me.Positions(Upb)
                ReDim Me.PixelY(Upb)
                ReDim Me.PixelX(Upb)

                Pi = 0
                ' Screen Y grows downward, so the distance below Ymax is scaled: pointY0 50, Ymax
                ' 10, Yaxis 4 and MToKY 5 give 80. For X, Xnow 150, value 20, ScaleCalc 10 and
                ' SoilPolyHeigh 30 give 210, so the left edge is 208 and the stored centre 210.
                ' Each result is rounded on assignment to Integer.
                Ynowul = pointY0 + (RefPoints.Ymax - Yaxis(Pi)) * MToKY
                pixelbur = Xnow + Soilcur(Pi, IndexReturned) / ScaleCalc * SoilPolyHeigh - w
                Me.PixelX(Pi) = pixelbur + w
                Me.PixelY(Pi) = Ynowul

                For j = 1 To Upb

                    Ynowur = pointY0 + (RefPoints.Ymax - Yaxis(j)) * MToKY
                    pixelb = Xnow + Soilcur(j, IndexReturned) / ScaleCalc * SoilPolyHeigh - w

                    Me.PixelY(j) = Ynowur
                    Me.PixelX(j) = pixelb + w


                    myPath.AddLine(pixelbur, Ynowul, pixelb, Ynowur)
                    pixelbur = pixelb
                    Ynowul = Ynowur

                Next
                ' The return edge runs from the last point back to the first at +w; its first
                ' segment crosses from the final left-edge point to the matching right-edge point,
                ' closing the bottom of the band.
                For jj = Upb To 0 Step -1

                    Ynowur = pointY0 + (RefPoints.Ymax - Yaxis(jj)) * MToKY
                    pixelb = Xnow + Soilcur(jj, IndexReturned) / ScaleCalc * SoilPolyHeigh + w
                    myPath.AddLine(pixelbur, Ynowul, pixelb, Ynowur)

                    pixelbur = pixelb
                    Ynowul = Ynowur

                Next


                ' Values keeps each entry divided by ScaleCalc, the same quotient the pixel offset
                ' was built from.
                For ii = 0 To Yaxis.GetUpperBound(0)


                    Me.Positions(ii) = Yaxis(ii)
                    Me.Values(ii) = Soilcur(ii, IndexReturned) / ScaleCalc
                Next
                ResetFromGraphicsPath(myPath, 3)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Same construction as the table overload, reading a plain array with no column index.
        ''' </summary>
        Sub SetFromGraph(ByRef Soilcur() As Double, ByRef ScaleCalc As Double, ByRef Yaxis() As Double, ByRef pointX0 As Integer, ByRef pointY0 As Integer, ByRef x0 As Double, ByRef RefPoints As GraphSettings, ByRef RefCS As GraphSettings, ByRef MtokX As Double, ByRef MToKY As Double, ByRef SoilPolyHeigh As Double)

            Dim myPath As New GraphicsPath
            Dim Xnow As Integer


            Xnow = pointX0 + (x0 - RefPoints.Xmin) * MtokX
            If RefCS.HasCustomPosition = True Then Xnow = RefCS.CustomPosition.X


            myPath.Reset()


            Dim Pi, Ynowur, pixelb, pixelbur, Ynowul, Upb As Integer
            Dim w As Integer = 2



            Try
                Upb = Yaxis.GetUpperBound(0)
                ReDim Me.Values(Upb)
                ReDim Me.Positions(Upb)
                ReDim Me.PixelY(Upb)
                ReDim Me.PixelX(Upb)


                Pi = 0
                Ynowul = pointY0 + (RefPoints.Ymax - Yaxis(Pi)) * MToKY
                pixelbur = Xnow + Soilcur(Pi) / ScaleCalc * SoilPolyHeigh - w
                Me.PixelX(Pi) = pixelbur + w
                Me.PixelY(Pi) = Ynowul
                For j = 1 To Upb


                    Ynowur = pointY0 + (RefPoints.Ymax - Yaxis(j)) * MToKY

                    pixelb = Xnow + Soilcur(j) / ScaleCalc * SoilPolyHeigh - w

                    Me.PixelY(j) = Ynowur
                    Me.PixelX(j) = pixelb + w


                    myPath.AddLine(pixelbur, Ynowul, pixelb, Ynowur)
                    pixelbur = pixelb
                    Ynowul = Ynowur

                Next
                For jj = Upb To 0 Step -1

                    Ynowur = pointY0 + (RefPoints.Ymax - Yaxis(jj)) * MToKY
                    pixelb = Xnow + Soilcur(jj) / ScaleCalc * SoilPolyHeigh + w
                    myPath.AddLine(pixelbur, Ynowul, pixelb, Ynowur)

                    pixelbur = pixelb
                    Ynowul = Ynowur

                Next



                For ii = 0 To Yaxis.GetUpperBound(0)


                    Me.Positions(ii) = Yaxis(ii)
                    Me.Values(ii) = Soilcur(ii) / ScaleCalc
                Next
                ResetFromGraphicsPath(myPath, 3)
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Merges left and right value sets into one series: for axis point j, slots 3j and 3j+1
        ''' take the left and right values at the same axis position, so the band SetFromGraph
        ''' traces zigzags between them.
        ''' </summary>
        Sub SetFromDoubleGraph(ByRef SoilcurDL As Double(,), ByRef SoilcurDR As Double(,), ByRef ScaleCalc As Double, ByRef Yaxis() As Double, ByRef IndexReturned As Integer, ByRef pointX0 As Integer, ByRef pointY0 As Integer, ByRef x0 As Double, ByRef RefPoints As GraphSettings, ByRef RefCS As GraphSettings, ByRef MtokX As Double, ByRef MToKY As Double, ByRef SoilPolyHeigh As Double)

            Dim j, K, loopend As Integer
            ' With an upper bound of 2 the merged arrays span 0 to 7: slots 0,1 then 3,4 then 6,7
            ' are filled, while slots 2 and 5 keep their default of zero in both values and axis
            ' positions.
            loopend = Yaxis.GetUpperBound(0) * 3 + 1
            Dim Soilcur(loopend, 0 To 0) As Double
            Dim YaxisL(loopend) As Double


            For j = 0 To Yaxis.GetUpperBound(0)
                K = j * 3
                Soilcur(K, 0) = SoilcurDL(j, IndexReturned)
                Soilcur(K + 1, 0) = SoilcurDR(j, IndexReturned)

                YaxisL(K) = Yaxis(j)
                YaxisL(K + 1) = Yaxis(j)


            Next

            ' The merged table has one column, so column 0 is passed; IndexReturned was already
            ' applied while copying.
            SetFromGraph(Soilcur, ScaleCalc, YaxisL, 0, pointX0, pointY0, x0, RefPoints, RefCS, MtokX, MToKY, SoilPolyHeigh)
        End Sub
        Sub SetFromDoubleGraph(ByRef SoilcurDL() As Double, ByRef SoilcurDR() As Double, ByRef ScaleCalc As Double, ByRef Yaxis() As Double, ByRef IndexReturned As Integer, ByRef pointX0 As Integer, ByRef pointY0 As Integer, ByRef x0 As Double, ByRef RefPoints As GraphSettings, ByRef RefCS As GraphSettings, ByRef MtokX As Double, ByRef MToKY As Double, ByRef SoilPolyHeigh As Double)

            Dim j, K, loopend As Integer
            loopend = Yaxis.GetUpperBound(0) * 3 + 1
            Dim Soilcur(loopend, 0 To 0) As Double
            Dim YaxisL(loopend) As Double


            For j = 0 To Yaxis.GetUpperBound(0)
                K = j * 3
                Soilcur(K, 0) = SoilcurDL(j)
                Soilcur(K + 1, 0) = SoilcurDR(j)

                YaxisL(K) = Yaxis(j)
                YaxisL(K + 1) = Yaxis(j)


            Next

            SetFromGraph(Soilcur, ScaleCalc, YaxisL, 0, pointX0, pointY0, x0, RefPoints, RefCS, MtokX, MToKY, SoilPolyHeigh)
        End Sub
        ''' <summary>
        ''' Places each value at a perpendicular distance from the line between the first and last
        ''' (X, Y) points and writes into p1, not Geometry. SoilPolyHeigh shifts the baseline in
        ''' model units scaled by the axis factors, and ScaleCalc multiplies values into pixels,
        ''' whereas SetFromGraph divides by it.
        ''' </summary>
        Sub SetFromRotatedGraph(ByRef p1 As GraphicsPath, ByRef X As Double(), ByRef Y As Double(), ByVal RefPoints As GraphSettings, ByVal ScaleCalc As Double, ByVal pointX0 As Double, ByVal pointY0 As Double, ByRef SoilPolyHeigh As Double, ByRef IndexReturned As Integer, ByRef SoilcurL() As Double, ByRef soilcurR() As Double)

            Dim Xul, Yul, Xur, Yur, Xdr, Ydr As Integer
            Dim mtokX As Double = RefPoints.XScale
            Dim MtokY As Double = RefPoints.YScale 'this is the factor coming from screenValues
            p1.Reset()
            Dim i As Integer
            Dim ik As Integer = 0

            Try


                Dim xp0 As Integer = SoilcurL.GetUpperBound(0)

                ReDim Me.Values(xp0)
                ReDim Me.Positions(xp0)
                ReDim Me.PixelY(xp0)
                ReDim Me.PixelX(xp0)
                ' The perpendicular comes from the helper's end-to-start angle plus ftPI_over_2;
                ' along it, sin(theta) is added to Y and cos(theta) subtracted from X.
                Dim theta As Double = FindAnglefromX(X(xp0), Y(xp0), X(0), Y(0))
                theta += ftPI_over_2

                Dim dly, dlx As Double
                ' IndexReturned acts as a pixel distance here: dlx and dly push the outgoing side
                ' one way and the return side the other, and the stored pixels undo the shift so
                ' they mark the centre.
                dly = IndexReturned * Math.Sin(theta)
                dlx = IndexReturned * Math.Cos(theta)

                i = 0

                Yul = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                Xul = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx
                Me.Values(i) = SoilcurL(i)

                Me.PixelX(i) = Xul + dlx
                Me.PixelY(i) = Yul - dly
                ' Each step draws from the previous point to the left value, then across to the
                ' right value, which becomes the start of the next step.
                For i = 0 To xp0
                    Yur = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilcurL(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                    Xur = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilcurL(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx
                    Me.Values(ik) = SoilcurL(i)
                    Me.PixelX(ik) = Xur + dlx
                    Me.PixelY(ik) = Yur - dly

                    p1.AddLine(Xul, Yul, Xur, Yur)


                    Ydr = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + soilcurR(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                    Xdr = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - soilcurR(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx

                    p1.AddLine(Xur, Yur, Xdr, Ydr)
                    ik += 1
                    Me.Values(ik) = soilcurR(i)
                    Me.Positions(ik) = Y(i)
                    Me.PixelX(ik) = Xdr + dlx
                    Me.PixelY(ik) = Ydr - dly


                    Xul = Xdr
                    Yul = Ydr

                Next
                i = xp0
                Yul = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                Xul = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx
                p1.AddLine(Xdr, Ydr, Xul, Yul)

                ' Return side, last to first, with the offsets reversed; each step visits the
                ' right value before the left, mirroring the outgoing order.
                For i = xp0 To 0 Step -1

                    Yur = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + soilcurR(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY - dly
                    Xur = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - soilcurR(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX + dlx
                    p1.AddLine(Xul, Yul, Xur, Yur)

                    Ydr = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilcurL(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY - dly
                    Xdr = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilcurL(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX + dlx


                    p1.AddLine(Xur, Yur, Xdr, Ydr)
                    Xul = Xdr
                    Yul = Ydr
                Next
                p1.CloseFigure()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Single-value version: one line of value points without cross segments, drawn out on one
        ''' offset side and back on the other; p1 is not closed here.
        ''' </summary>
        Sub SetFromRotatedGraph(ByRef p1 As GraphicsPath, ByRef X As Double(), ByRef Y As Double(), ByVal RefPoints As GraphSettings, ByVal ScaleCalc As Double, ByVal pointX0 As Double, ByVal pointY0 As Double, ByRef SoilPolyHeigh As Double, ByRef IndexReturned As Integer, ByRef SoilcurL() As Double)

            Dim Xul, Yul, Xur, Yur As Integer
            Dim mtokX As Double = RefPoints.XScale
            Dim MtokY As Double = RefPoints.YScale 'this is the factor coming from screenValues

            Dim i As Integer
            Try

                p1.Reset()
                Dim xp0 As Integer = SoilcurL.GetUpperBound(0)

                ReDim Me.Values(xp0)
                ReDim Me.Positions(xp0)
                ReDim Me.PixelY(xp0)
                ReDim Me.PixelX(xp0)
                Dim theta As Double = FindAnglefromX(X(xp0), Y(xp0), X(0), Y(0))
                theta += ftPI_over_2

                Dim dly, dlx As Double
                dly = IndexReturned * Math.Sin(theta)
                dlx = IndexReturned * Math.Cos(theta)

                i = 0

                Yul = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                Xul = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx
                Me.Values(i) = SoilcurL(i)

                Me.PixelX(i) = Xul + dlx
                Me.PixelY(i) = Yul - dly
                For i = 1 To xp0
                    Yur = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilcurL(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY + dly
                    Xur = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilcurL(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX - dlx
                    Me.Values(i) = SoilcurL(i)
                    Me.PixelX(i) = Xur + dlx
                    Me.PixelY(i) = Yur - dly

                    p1.AddLine(Xul, Yul, Xur, Yur)

                    Xul = Xur
                    Yul = Yur

                Next
                i = xp0
                Yul = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilPolyHeigh * Math.Sin(theta) * MtokY + dlx
                Xul = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilPolyHeigh * Math.Cos(theta) * mtokX - dly
                p1.AddLine(Xur, Yur, Xul, Yul)

                ' The return pass covers every index including 0, so the path ends at the first
                ' value point on the opposite side.
                For i = xp0 To 0 Step -1

                    Yur = pointY0 + (RefPoints.Ymax - Y(i)) * MtokY + SoilcurL(i) * ScaleCalc * Math.Sin(theta) + SoilPolyHeigh * Math.Sin(theta) * MtokY - dly
                    Xur = pointX0 + (X(i) - RefPoints.Xmin) * mtokX - SoilcurL(i) * ScaleCalc * Math.Cos(theta) - SoilPolyHeigh * Math.Cos(theta) * mtokX + dlx


                    p1.AddLine(Xul, Yul, Xur, Yur)
                    Xul = Xur
                    Yul = Yur
                Next

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Maps a screen Y to a point index, assuming PixelY rises from first to last. Outside that
        ''' range it returns -1; an exact hit returns its index, and a Y strictly between two points
        ''' returns the later one. Example with PixelY {10, 20, 30}: 20 gives 1, 25 gives 2, 35
        ''' gives -1.
        ''' </summary>
        Public Function Return_IndexAtPixelY(ByRef pixely As Integer) As Integer
            Dim IndexReturned As Integer = -1
            If pixely < Me.PixelY(0) Then
            ElseIf pixely > Me.PixelY(Me.PixelY.GetUpperBound(0)) Then
            Else

                Dim Upb As Integer = Me.PixelY.GetUpperBound(0)
                For j = 0 To Upb

                    If pixely = Me.PixelY(j) Then
                        IndexReturned = j
                        Exit For
                    ElseIf pixely > Me.PixelY(j) And pixely < Me.PixelY(Math.Min(j + 1, Upb)) Then
                        IndexReturned = j + 1
                        Exit For
                    End If
                Next
            End If
            Return IndexReturned
        End Function
        ''' <summary>
        ''' Returns the first point in array order whose centre lies within tol pixels of the click,
        ''' inclusive, or -1. Example: centre (100, 50) and click (103, 54) are 5 apart, matching
        ''' for tol 5 but not 4.
        ''' </summary>
        Public Function Return_IndexAtPixelXY(ByRef pixelx As Integer, ByRef pixely As Integer, ByRef tol As Integer) As Integer


            Dim IndexReturned As Integer = -1
            For j = 0 To Me.PixelY.GetUpperBound(0)
                Dim dist As Double
                dist = Math.Sqrt(Math.Pow((pixelx - Me.PixelX(j)), 2) + Math.Pow((pixely - Me.PixelY(j)), 2))
                If dist <= tol Then
                    IndexReturned = j
                    Exit For
                End If
            Next

            Return IndexReturned

        End Function
    End Class



End Module
