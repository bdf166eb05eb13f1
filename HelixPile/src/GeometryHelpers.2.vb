' Numeric and 2D geometry helpers: stepping root search for cubics, quadratic roots, a two-point
' logarithmic fit and its inverse, polygon orientation from summed edge terms, and intersection
' tests among infinite lines, rays, segments, an axis-aligned box and a circle. Overloads for
' GraphDrawing2.DataPoint, NodeTools.Node, SlabReinforcement.SlabPoint and plain arrays repeat the
' same arithmetic, and the thin wrappers unpack point fields into the scalar versions. The ray
' tests build on LinesIntersect and then check direction, and VectorSurfaceLineIntersect runs the
' node ray test over every polygon edge. Results come back through ByRef outputs while the return
' value reports success, and several functions write those outputs even when they return False. No
' function keeps state between calls.
Partial Module GeometryHelpers

    ''' <summary>
    ''' Walks from StartX toward EndX in steps of StepX, evaluating a x^3 + b x^2 + c x + d at x and
    ''' x + StepX, and returns the first root met: either exact at a sample or found by one
    ''' straight-line interpolation across a sign change. No repeated halving takes place. Found
    ''' reports whether a root was returned; when it is False the result is 0.
    ''' </summary>
    Public Function CUBIC_Bisect(
                            ByVal StartX As Double, _
                            ByVal EndX As Double, _
                            ByVal StepX As Double, _
                            ByVal CoefA As Double, _
                            ByVal CoefB As Double, _
                            ByVal CoefC As Double, _
                            ByVal CoefD As Double, _
                            ByRef Found As Boolean) As Double


        Dim x As Double


        CUBIC_Bisect = 0

        Found = False

        ' x1 is the moving left end of the current pair and x2 the stop value; x3 only sets the
        ' size of each advance.
        Dim x1 As Double = StartX
        Dim x2 As Double = EndX
        Dim x3 As Double = StepX


        ' The test depends on the sign of the step, so negative steps scan downward. The second
        ' sample x1 + StepX is not limited to EndX, so a root up to one step past EndX can be
        ' returned. Example: StartX 0, EndX 1, StepX 0.5 gives the pairs (0, 0.5), (0.5, 1) and
        ' (1, 1.5).
        While ((x3 >= 0) And (x1 <= x2)) Or ((x3 < 0) And (x1 >= x2))

            x = x1

            Dim x1_bis As Double = x1 + StepX

            Dim y1 As Double = CoefA * x ^ 3 + CoefB * x ^ 2 + CoefC * x + CoefD
            Dim y2 As Double = CoefA * x1_bis ^ 3 + CoefB * x1_bis ^ 2 + CoefC * x1_bis + CoefD

            ' Exact zeros are returned before any interpolation, so the sign-change branches below
            ' only see nonzero y1 and y2 of opposite sign, and y2 - y1 is then never zero.
            If y1 = 0 Then
                CUBIC_Bisect = x
                Found = True
                GoTo over

            ElseIf y2 = 0 Then
                CUBIC_Bisect = x1_bis
                Found = True
                GoTo over

            ElseIf y1 < 0 And y2 > 0 Then
                ' Interpolates with the chord slope (y2 - y1) / StepX: root = x - y1 / slope.
                ' Example: for y = x - 0.3 (a = b = 0, c = 1, d = -0.3) at x = 0 with step 0.5, y1
                ' = -0.3 and y2 = 0.2, the slope is 1 and the result is 0.3.
                CUBIC_Bisect = x - (y1 / ((y2 - y1) / StepX))
                Found = True
                GoTo over

            ElseIf y2 < 0 And y1 > 0 Then
                ' The same chord formula covers a falling crossing. Example: y1 = 0.3 and y2 =
                ' -0.2 with step 0.5 give slope -1, so the result is x + 0.3.
                CUBIC_Bisect = x - (y1 / ((y2 - y1) / StepX))
                Found = True
                GoTo over

            End If

            ' Only reached when this pair holds no root; the GoTo jumps above skip the advance.
            x1 = x1 + x3

        End While

over:

    End Function

    ''' <summary>
    ''' Root1 gets the + branch of the quadratic formula and Root2 the - branch; they are equal when
    ''' the discriminant is zero. Example: a = 1, b = -3, c = 2 gives discriminant 1 and roots 2 and
    ''' 1. CoefA = 0 raises no exception, because Double division by zero yields Infinity or NaN.
    ''' </summary>
    Public Function Solve_Quadratic(ByRef Root1 As Double, _
                            ByRef Root2 As Double, _
                            ByVal CoefA As Double, _
                            ByVal CoefB As Double, _
                            ByVal CoefC As Double) As Boolean


        Dim x, y As Double
        ' aX^2+bX+c=0
        'X=[-b +/- sqr(b^2-4ac)]/(2a)

        Dim test As Double = CoefB ^ 2 - 4 * CoefA * CoefC
        ' A negative discriminant means no real roots, and Root1 and Root2 keep whatever the
        ' caller passed in.
        If test < 0 Then
            Solve_Quadratic = False
            Exit Function
        End If
        Solve_Quadratic = True

        x = (-CoefB + Math.Sqrt(test)) / (2 * CoefA)
        y = (-CoefB - Math.Sqrt(test)) / (2 * CoefA)
        Root1 = x
        Root2 = y

    End Function

    '########################################################
    '##                 "GENERAL" FUNCTIONS               ##
    '########################################################

    Public Function LN1_FIT(ByRef pY1 As Double, _
                            ByRef pX1 As Double, _
                            ByRef pY2 As Double, _
                            ByRef pX2 As Double, _
                            ByRef Slope As Double, _
                            ByRef Intercept As Double, _
                            ByRef Offset As Double) As Boolean

        ' Fits y = m * ln(Offset + x) + q through (pX1, pY1) and (pX2, pY2), with Offset given by
        ' the caller. m is the rise in y over the rise in the logarithms, and q comes from the
        ' first point. Example: Offset 0 with points (1, 5) and (e, 7) gives m = 2 and q = 5.
        LN1_FIT = False

        Dim y1 As Double = pY1
        Dim x1 As Double = pX1
        Dim y2 As Double = pY2
        Dim x2 As Double = pX2

        ' Math.Log and Double division signal bad input as NaN or Infinity rather than exceptions:
        ' Offset + x at or below zero, or pX1 = pX2. In those cases True can still be returned
        ' with non-finite Slope or Intercept.
        Try
            Dim m As Double = (y2 - y1) / (Math.Log(Offset + x2) - Math.Log(Offset + x1))
            Dim q As Double = y1 - m * Math.Log(Offset + x1)
            Slope = m
            Intercept = q
            LN1_FIT = True
        Catch ex As Exception

        End Try

    End Function

    Public Function LN1_X_AT_Y(ByRef Slope As Double, _
                          ByRef Offset As Double, _
                          ByRef Intercept As Double, _
                          ByRef ResultX As Double, _
                          ByRef TargetY As Double) As Boolean

        ' Inverts the LN1_FIT curve: x = exp((TargetY - q) / m) - Offset. Example: m = 2, q = 5,
        ' Offset 0 and TargetY 7 give exp(1) = e, which matches the fit example. A zero slope
        ' produces Infinity or NaN, not an exception.
        LN1_X_AT_Y = False

        Dim m As Double = Slope
        Dim x0 As Double = Offset
        Dim q As Double = Intercept

        Try
            Dim x As Double = Math.Exp((TargetY - q) / m) - x0
            ResultX = x
            LN1_X_AT_Y = True
        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Adds the AreaUnderLineSegment value of each edge between consecutive points, plus the
    ''' closing edge, and reports True when the total is zero or more. A path with fewer than two
    ''' points returns False.
    ''' </summary>
    Public Function Path_IsClockWise(ByRef Path As List(Of GraphDrawing2.DataPoint)) As Boolean

        Path_IsClockWise = False
        Dim cnt As Integer
        Dim small As Double
        ' Num is the last index, so an empty list (Num = -1) and a one-point list (Num = 0) both
        ' leave early.
        Dim Num As Integer = Path.Count - 1
        If Num <= 0 Then Exit Function
        Dim W, X0, Y0, X1, Y1 As Double

        X0 = Path(0).X
        Y0 = Path(0).Y

        ' Every point enters the sum, and the closing segment from the last point back to the
        ' first is added after the loop.
        For cnt = 1 To Num

            X1 = Path(cnt).X
            Y1 = Path(cnt).Y
            small = AreaUnderLineSegment(X0, Y0, X1, Y1)
            W = W + small

            X0 = X1
            Y0 = Y1
        Next
        W = W + AreaUnderLineSegment(X0, Y0, Path(0).X, Path(0).Y)

        ' A zero total, as for a degenerate path, also counts as clockwise.
        If W >= 0 Then Path_IsClockWise = True

    End Function

    ''' <summary>
    ''' Same sum over parallel coordinate arrays; the upper bound of X sets the point count, so Y
    ''' must be at least as long as X.
    ''' </summary>
    Public Function Path_IsClockWise(ByRef X() As Double, ByRef Y() As Double) As Boolean

        Path_IsClockWise = False
        Dim cnt As Integer
        Dim small As Double
        Dim Num As Integer = X.GetUpperBound(0)
        If Num <= 0 Then Exit Function
        Dim W, X0, Y0, X1, Y1 As Double

        X0 = X(0)
        Y0 = Y(0)

        For cnt = 1 To Num

            X1 = X(cnt)
            Y1 = Y(cnt)
            small = AreaUnderLineSegment(X0, Y0, X1, Y1)
            W = W + small

            X0 = X1
            Y0 = Y1
        Next
        W = W + AreaUnderLineSegment(X0, Y0, X(0), Y(0))

        If W >= 0 Then Path_IsClockWise = True

    End Function

    ''' <summary>
    ''' Same sum over DeepExLink.Vertex entries, which are read through their lowercase x and y
    ''' members.
    ''' </summary>
    Public Function Path_IsClockWise(ByRef NODES As List(Of DeepExLink.Vertex)) As Boolean

        Path_IsClockWise = False
        Dim cnt As Integer
        Dim small As Double
        Dim Num As Integer = NODES.Count - 1
        If Num <= 0 Then Exit Function
        Dim W, X0, Y0, X1, Y1 As Double

        X0 = NODES(0).x
        Y0 = NODES(0).y

        For cnt = 1 To Num

            X1 = NODES(cnt).x
            Y1 = NODES(cnt).y
            small = AreaUnderLineSegment(X0, Y0, X1, Y1)
            W = W + small

            X0 = X1
            Y0 = Y1
        Next
        W = W + AreaUnderLineSegment(X0, Y0, NODES(0).x, NODES(0).y)

        If W >= 0 Then Path_IsClockWise = True

    End Function

    '######################################
    '## GEOMETRICAL  FUNCTIONS  ###########

    Public Function LineLength(ByRef X1 As Double, _
                               ByRef Y1 As Double, _
                               ByRef X2 As Double, _
                               ByRef Y2 As Double) As Double


        ' Euclidean distance between the two points; the ByRef arguments are only read.
        LineLength = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)

    End Function

    ''' <summary>
    ''' Intersects the infinite line through (p0_x, p0_y) with slope m0 against the segment p1-p2.
    ''' i_x and i_y are written even when the result is False. True needs the point to lie within
    ''' the segment's x-range, or within its y-range when the segment is vertical, with both ends
    ''' included.
    ''' </summary>
    Public Function LinesIntersect( _
        ByVal p0_x As Double, _
        ByVal p0_y As Double, _
        ByVal m0 As Double, _
        ByVal p1_x As Double, _
        ByVal p1_y As Double, _
        ByVal p2_x As Double, _
        ByVal p2_y As Double, _
        ByRef i_x As Double, _
        ByRef i_y As Double) As Boolean


        Dim lmin_x As Double
        Dim lmax_x As Double
        Dim Var_div As Double

        LinesIntersect = False

        If p1_x <> p2_x Then

            Var_div = (p2_y - p1_y) / (p2_x - p1_x)
            ' Sets p0_y + m0 (x - p0_x) equal to p1_y + s (x - p1_x), where s is the segment
            ' slope. Example: m0 = 0 through (0, 1) against the segment (0, 0)-(2, 2) gives x = 1
            ' and y = 1, which lies inside [0, 2]. Parallel lines divide by zero and give Infinity
            ' or NaN, and these fail the range test below.
            i_x = (p0_y - p1_y - m0 * p0_x + Var_div * p1_x) / (Var_div - m0)
            i_y = p1_y + Var_div * (i_x - p1_x)

            lmin_x = Math.Min(p1_x, p2_x)
            lmax_x = Math.Max(p1_x, p2_x)

            ' In VB the comparisons group as (i_x >= lmin_x) = True, so each clause is a plain
            ' Boolean test.
            If i_x >= lmin_x = True And i_x <= lmax_x = True Then
                LinesIntersect = True
            End If

        Else

            ' A vertical segment fixes x at p1_x, so y is read from the p0 line, and the test
            ' switches to the segment's y-range, held in the same lmin/lmax variables.
            i_x = p1_x
            i_y = p0_y + m0 * (i_x - p0_x)

            lmin_x = Math.Min(p1_y, p2_y)
            lmax_x = Math.Max(p1_y, p2_y)

            If i_y >= lmin_x = True And i_y <= lmax_x = True Then
                LinesIntersect = True
            End If

        End If

    End Function

    ''' <summary>
    ''' Tests the ray from p0 at Angle_Rad against the segment p1-p2. iNode receives the hit and
    ''' True is returned only when the hit lies in the ray's direction, or in either direction when
    ''' CorrectStep1 is False.
    ''' </summary>
    Public Function VectorLineSegmentIntersect(ByRef p0 As SlabReinforcement.SlabPoint, ByRef Angle_Rad As Double, ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByRef iNode As SlabReinforcement.SlabPoint, Optional CorrectStep1 As Boolean = True) As Boolean

        VectorLineSegmentIntersect = False

        Dim m As Double
        Dim Angle2 As Double
        Dim cos As Double = Math.Cos(Angle_Rad)
        Dim sin As Double = Math.Sin(Angle_Rad)

        ' Only an exactly zero cosine takes this branch. Math.Cos(Math.PI / 2) is about 6e-17, not
        ' 0, so most near-vertical rays go to the tangent branch with a very large slope.
        If cos = 0 Then

            ' The vertical ray can only meet the segment if p0.X lies inside the segment's
            ' x-range, ends included.
            If p0.X <= Math.Max(p1.X, p2.X) And p0.X >= Math.Min(p1.X, p2.X) Then

                ' The endpoints are passed to Find_VALinBetweenX with the smaller x first. A
                ' vertical segment has no single y at p0.X, so it returns False.
                If p1.X < p2.X Then
                    m = Find_VALinBetweenX(p0.X, p1.X, p1.Y, p2.X, p2.Y)
                ElseIf p1.X > p2.X Then
                    m = Find_VALinBetweenX(p0.X, p2.X, p2.Y, p1.X, p1.Y)
                Else
                    VectorLineSegmentIntersect = False
                    GoTo over
                End If

                ' The sign of sin picks the side: with sin > 0 a hit needs m above p1.Y, otherwise
                ' below it. iNode is written only on a hit.
                If sin > 0 Then
                    If m > p1.Y Then
                        iNode.X = p0.X
                        iNode.Y = m
                        VectorLineSegmentIntersect = True
                    Else
                        VectorLineSegmentIntersect = False
                    End If
                Else
                    If m < p1.Y Then
                        iNode.X = p0.X
                        iNode.Y = m
                        VectorLineSegmentIntersect = True
                    Else
                        VectorLineSegmentIntersect = False
                    End If
                End If

            End If

        Else

            ' The ray becomes a line of slope tan(Angle_Rad). LinesIntersect writes its point into
            ' iNode even when it returns False.
            m = Math.Tan(Angle_Rad)

            If LinesIntersect(p0.X, p0.Y, m, p1.X, p1.Y, p2.X, p2.Y, iNode.X, iNode.Y) = True Then

                ' Angle2 is compared with Angle_Rad through cosines and sines rounded to one
                ' decimal, so the two must agree within that tolerance. Example: for Angle_Rad = 0
                ' (cos 1, sin 0), an Angle2 of π has cos -1 and is rejected.
                Angle2 = FindAnglefromX(p0, iNode)

                If CorrectStep1 = True Then

                    If Math.Round(Math.Cos(Angle2), 1) = Math.Round(Math.Cos(Angle_Rad), 1) And _
                        Math.Round(Math.Sin(Angle2), 1) = Math.Round(Math.Sin(Angle_Rad), 1) Then
                        VectorLineSegmentIntersect = True
                        Exit Function
                    End If

                Else

                    ' Comparing absolute values accepts angles π apart, since |cos(θ + π)| = |cos
                    ' θ|. With CorrectStep1 False the ray therefore acts as a full line.
                    If Math.Round(Math.Abs(Math.Cos(Angle2)), 1) = Math.Round(Math.Abs(Math.Cos(Angle_Rad)), 1) And _
                        Math.Round(Math.Abs(Math.Sin(Angle2)), 1) = Math.Round(Math.Abs(Math.Sin(Angle_Rad)), 1) Then
                        VectorLineSegmentIntersect = True
                        Exit Function
                    End If

                End If

            End If

        End If

' Jump target for the vertical-segment exit; the result is already False there.
over:

    End Function

    ''' <summary>
    ''' Same ray-segment test as the SlabPoint overload, on NodeTools.Node values.
    ''' VectorSurfaceLineIntersect calls this version with the default CorrectStep1 = True.
    ''' </summary>
    Public Function VectorLineSegmentIntersect(ByRef p0 As NodeTools.Node, ByRef Angle_Rad As Double, ByRef p1 As NodeTools.Node, ByRef p2 As NodeTools.Node, ByRef iNode As NodeTools.Node, Optional CorrectStep1 As Boolean = True) As Boolean

        VectorLineSegmentIntersect = False

        Dim m As Double
        Dim Angle2 As Double
        Dim cos As Double = Math.Cos(Angle_Rad)
        Dim sin As Double = Math.Sin(Angle_Rad)

        ' An exactly zero cosine means a vertical ray, handled without a slope.
        If cos = 0 Then

            If p0.X <= Math.Max(p1.X, p2.X) And p0.X >= Math.Min(p1.X, p2.X) Then

                If p1.X < p2.X Then
                    m = Find_VALinBetweenX(p0.X, p1.X, p1.Y, p2.X, p2.Y)
                ElseIf p1.X > p2.X Then
                    m = Find_VALinBetweenX(p0.X, p2.X, p2.Y, p1.X, p1.Y)
                Else
                    VectorLineSegmentIntersect = False
                    GoTo over
                End If

                ' With sin > 0 a hit needs m above p1.Y, otherwise below it; iNode changes only on
                ' a hit.
                If sin > 0 Then
                    If m > p1.Y Then
                        iNode.X = p0.X
                        iNode.Y = m
                        VectorLineSegmentIntersect = True
                    Else
                        VectorLineSegmentIntersect = False
                    End If
                Else
                    If m < p1.Y Then
                        iNode.X = p0.X
                        iNode.Y = m
                        VectorLineSegmentIntersect = True
                    Else
                        VectorLineSegmentIntersect = False
                    End If
                End If

            End If

        Else

            m = Math.Tan(Angle_Rad)

            ' iNode is written by LinesIntersect even when no hit follows, so callers should read
            ' it only after a True result.
            If LinesIntersect(p0.X, p0.Y, m, p1.X, p1.Y, p2.X, p2.Y, iNode.X, iNode.Y) = True Then

                Angle2 = FindAnglefromX(p0, iNode)

                If CorrectStep1 = True Then

                    If Math.Round(Math.Cos(Angle2), 1) = Math.Round(Math.Cos(Angle_Rad), 1) And _
                        Math.Round(Math.Sin(Angle2), 1) = Math.Round(Math.Sin(Angle_Rad), 1) Then
                        VectorLineSegmentIntersect = True
                        Exit Function
                    End If

                Else

                    ' With absolute values, a hit behind p0 passes as well.
                    If Math.Round(Math.Abs(Math.Cos(Angle2)), 1) = Math.Round(Math.Abs(Math.Cos(Angle_Rad)), 1) And _
                        Math.Round(Math.Abs(Math.Sin(Angle2)), 1) = Math.Round(Math.Abs(Math.Sin(Angle_Rad)), 1) Then
                        VectorLineSegmentIntersect = True
                        Exit Function
                    End If

                End If

            End If

        End If

over:

    End Function

    '################################################
    '### VECTORS_SURFACES_INTERSECTIONS #############
    '################################################
    Public Function VectorSurfaceLineIntersect(ByRef Origin As NodeTools.Node, _
                                            ByRef Angle_Rad As Double, _
                                            ByRef Surface() As GraphDrawing2.DataPoint, _
                                            ByVal bCLOCKWISE_TRUE As Boolean) As List(Of NodeTools.Node)

        ' Runs the node ray test from Origin on each edge between consecutive Surface entries and
        ' returns one new node per hit, in the order the edges are visited. Ends are inclusive, so
        ' a ray through a shared vertex can add the same point twice. Nothing or a single point
        ' gives an empty list.
        Dim F As New List(Of NodeTools.Node)
        If IsNothing(Surface) = True Then Return F

        Dim Num As Integer = Surface.GetUpperBound(0)
        If Num = 0 Then Return F

        Dim cnt As Integer
        Dim NDF_j As New NodeTools.Node(False)
        Dim NDF_i As New NodeTools.Node(False)
        Dim temp As NodeTools.Node

        ' The clockwise walk starts at the last entry and steps down to index 0, passing the
        ' earlier entry first. Only consecutive pairs are tested, so the pair (last, first) is
        ' visited only if the outline repeats its first point.
        If bCLOCKWISE_TRUE Then

            NDF_i.X = Surface(Num).X
            NDF_i.Y = Surface(Num).Y

            For cnt = Num - 1 To 0 Step -1

                NDF_j.X = Surface(cnt).X
                NDF_j.Y = Surface(cnt).Y
                ' A new node for every test means the intersection routine never writes into a
                ' node already added to F.
                temp = New NodeTools.Node(False)

                If VectorLineSegmentIntersect(Origin, Angle_Rad, NDF_j, NDF_i, temp) = True Then
                    F.Add(temp)
                End If

                Copy_Node3D(NDF_j, NDF_i)

            Next

        Else

            ' cnt still holds its default 0 here, so NDF_j starts at the first point, and the
            ' first pass tests that point against itself.
            NDF_j.X = Surface(cnt).X
            NDF_j.Y = Surface(cnt).Y

            For cnt = 0 To Num

                NDF_i.X = Surface(cnt).X
                NDF_i.Y = Surface(cnt).Y
                temp = New NodeTools.Node(False)

                If VectorLineSegmentIntersect(Origin, Angle_Rad, NDF_j, NDF_i, temp) = True Then
                    F.Add(temp)
                End If

                Copy_Node3D(NDF_i, NDF_j)
            Next

        End If

        Return F

    End Function

    ''' <summary>
    ''' Same computation as LinesIntersect, but the range test rounds both i_x (or i_y) and the
    ''' limits to SignifFigs decimal places; Math.Round counts fractional digits and accepts 0 to
    ''' 15. Example: i_x = 2.0000000001 with upper limit 2 and SignifFigs 2 rounds both to 2 and is
    ''' accepted. The returned coordinates stay unrounded.
    ''' </summary>
    Public Function LinesIntersectWithRounding( _
        ByVal p0_x As Double, _
        ByVal p0_y As Double, _
        ByVal m0 As Double, _
        ByVal p1_x As Double, _
        ByVal p1_y As Double, _
        ByVal p2_x As Double, _
        ByVal p2_y As Double, _
        ByRef i_x As Double, _
        ByRef i_y As Double, _
        ByRef SignifFigs As Integer) As Boolean


        Dim lmin_x As Double
        Dim lmax_x As Double
        Dim Var_div As Double

        LinesIntersectWithRounding = False

        If p1_x <> p2_x Then

            Var_div = (p2_y - p1_y) / (p2_x - p1_x)
            i_x = (p0_y - p1_y - m0 * p0_x + Var_div * p1_x) / (Var_div - m0)
            i_y = p1_y + Var_div * (i_x - p1_x)

            lmin_x = Math.Min(p1_x, p2_x)
            lmax_x = Math.Max(p1_x, p2_x)

            If Math.Round(i_x, SignifFigs) >= Math.Round(lmin_x, SignifFigs) = True And Math.Round(i_x, SignifFigs) <= Math.Round(lmax_x, SignifFigs) = True Then
                LinesIntersectWithRounding = True
            End If

        Else

            i_x = p1_x
            i_y = p0_y + m0 * (i_x - p0_x)

            lmin_x = Math.Min(p1_y, p2_y)
            lmax_x = Math.Max(p1_y, p2_y)

            If Math.Round(i_y, SignifFigs) >= Math.Round(lmin_x, SignifFigs) = True And Math.Round(i_y, SignifFigs) <= Math.Round(lmax_x, SignifFigs) = True Then
                LinesIntersectWithRounding = True
            End If

        End If

    End Function

    ''' <summary>
    ''' Wrapper for the scalar overload: iNode.X and iNode.Y are passed ByRef, so the computed point
    ''' lands in iNode.
    ''' </summary>
    Public Function LineSegmentsIntesect(ByRef p1 As NodeTools.Node, _
                                        ByRef p2 As NodeTools.Node, _
                                        ByRef p3 As NodeTools.Node, _
                                        ByRef p4 As NodeTools.Node, _
                                        ByRef iNode As NodeTools.Node) As Boolean


        ' iNode is ByRef, so a missing node is created here and handed back to the caller.
        If iNode Is Nothing Then iNode = New NodeTools.Node(False)

        Return LineSegmentsIntesect(p1.X, p1.Y, p2.X, p2.Y, p3.X, p3.Y, p4.X, p4.Y, iNode.X, iNode.Y)

    End Function

    ''' <summary>
    ''' Treats p1-p2 as a line with slope m1 and uses LinesIntersect, which checks the p3-p4 range,
    ''' then checks the p1-p2 x-range itself. Example: (0, 0)-(2, 2) against (0, 2)-(2, 0) gives m1
    ''' = 1 and the point (1, 1), inside both, so True. iX and iY may be written even when False is
    ''' returned.
    ''' </summary>
    Public Function LineSegmentsIntesect(ByVal p1_x As Double, _
                                         ByVal p1_y As Double, _
                                         ByVal p2_x As Double, _
                                         ByVal p2_y As Double, _
                                         ByVal p3_x As Double, _
                                         ByVal p3_y As Double, _
                                         ByVal p4_x As Double, _
                                         ByVal p4_y As Double, _
                                         ByRef iX As Double, _
                                         ByRef iY As Double) As Boolean


        Dim m1, Y As Double

        LineSegmentsIntesect = False

        If p1_x <> p2_x Then

            m1 = (p2_y - p1_y) / (p2_x - p1_x)

            If LinesIntersect(p1_x, p1_y, m1, p3_x, p3_y, p4_x, p4_y, iX, iY) = True Then
                If iX >= Math.Min(p1_x, p2_x) And iX <= Math.Max(p1_x, p2_x) Then
                    LineSegmentsIntesect = True
                End If
            End If

        Else

            ' A vertical p1-p2 has no slope, so the other segment must span p1_x; its y at that x
            ' must then fall within p1-p2's y-range.
            If Math.Min(p3_x, p4_x) <= p1_x And Math.Max(p3_x, p4_x) >= p1_x Then
                Y = Find_VALinBetweenX(p1_x, p3_x, p3_y, p4_x, p4_y)
                If Y <= Math.Max(p1_y, p2_y) And Y >= Math.Min(p1_y, p2_y) Then
                    iX = p1_x
                    iY = Y
                    LineSegmentsIntesect = True
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Same steps as the scalar overload, reading coordinates from DataPoint values; the segments
    ''' are p0-p1 and p2-p3.
    ''' </summary>
    Public Function LineSegmentsIntesect(ByRef p0 As GraphDrawing2.DataPoint, _
                                         ByRef p1 As GraphDrawing2.DataPoint, _
                                         ByRef p2 As GraphDrawing2.DataPoint, _
                                         ByRef p3 As GraphDrawing2.DataPoint, _
                                         ByRef iX As Double, _
                                         ByRef iY As Double) As Boolean


        Dim m1, Y As Double

        LineSegmentsIntesect = False

        If p0.X <> p1.X Then

            m1 = (p1.Y - p0.Y) / (p1.X - p0.X)

            If LinesIntersect(p0.X, p0.Y, m1, p2.X, p2.Y, p3.X, p3.Y, iX, iY) = True Then
                If iX >= Math.Min(p0.X, p1.X) And iX <= Math.Max(p0.X, p1.X) Then
                    LineSegmentsIntesect = True
                End If
            End If

        Else

            If Math.Min(p2.X, p3.X) <= p0.X And Math.Max(p2.X, p3.X) >= p0.X Then
                Y = Find_VALinBetweenX(p0.X, p2.X, p2.Y, p3.X, p3.Y)
                If Y <= Math.Max(p0.Y, p1.Y) And Y >= Math.Min(p0.Y, p1.Y) Then
                    iX = p0.X
                    iY = Y
                    LineSegmentsIntesect = True
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Segment test for SlabPoint values. The p2-p3 range check goes through
    ''' LinesIntersectWithRounding at 2 decimals, while the p0-p1 x-range check stays exact.
    ''' </summary>
    Public Function LineSegmentsIntesect(ByRef p0 As SlabReinforcement.SlabPoint, _
                                         ByRef p1 As SlabReinforcement.SlabPoint, _
                                         ByRef p2 As SlabReinforcement.SlabPoint, _
                                         ByRef p3 As SlabReinforcement.SlabPoint, _
                                         ByRef iNode As SlabReinforcement.SlabPoint) As Boolean

        Dim m1 As Double

        LineSegmentsIntesect = False

        If p0.X <> p1.X Then

            m1 = (p1.Y - p0.Y) / (p1.X - p0.X)

            ' Passing 2 decimals lets a crossing that misses an end of p2-p3 by rounding noise
            ' still count.
            If LinesIntersectWithRounding(p0.X, p0.Y, m1, p2.X, p2.Y, p3.X, p3.Y, iNode.X, iNode.Y, 2) = True Then
                If iNode.X >= Math.Min(p0.X, p1.X) And iNode.X <= Math.Max(p0.X, p1.X) Then
                    LineSegmentsIntesect = True
                End If
            End If

        Else

            If Math.Min(p2.X, p3.X) <= p0.X And Math.Max(p2.X, p3.X) >= p0.X Then
                Dim y As Double = Find_VALinBetweenX(p0.X, p2.X, p2.Y, p3.X, p3.Y)
                ' Rounding to 15 decimals, the most Math.Round allows, evens out noise at the last
                ' digits before the range test, and the stored y is the rounded one.
                If Math.Round(y, 15) <= Math.Round(Math.Max(p0.Y, p1.Y), 15) And
                Math.Round(y, 15) >= Math.Round(Math.Min(p0.Y, p1.Y), 15) Then
                    iNode.X = p0.X
                    iNode.Y = Math.Round(y, 15)
                    LineSegmentsIntesect = True
                End If
            End If

        End If


        ' Second attempt, made only when the first found nothing and p2-p3 is vertical: y is taken
        ' on p0-p1 at x = p2.X and must fall inside p2-p3's y-range.
        If LineSegmentsIntesect = False And p2.X = p3.X Then

            If Math.Min(p0.X, p1.X) <= p2.X And Math.Max(p0.X, p1.X) >= p2.X Then

                Dim y As Double = Find_VALinBetweenX(p2.X, p0.X, p0.Y, p1.X, p1.Y)
                If Math.Round(y, 15) <= Math.Round(Math.Max(p2.Y, p3.Y), 15) And
                Math.Round(y, 15) >= Math.Round(Math.Min(p2.Y, p3.Y), 15) Then
                    iNode.X = p2.X
                    iNode.Y = Math.Round(y, 15)
                    LineSegmentsIntesect = True
                End If

            End If

        End If


    End Function

    ''' <summary>
    ''' Returns True when the segments do not meet, or when they meet at p3 after rounding to
    ''' SignifFigs decimals; a crossing anywhere else gives False. Example: (0, 0)-(2, 0) against
    ''' (1, 0)-(1, 5) meets at (1, 0) = p3, so True; against (1, -1)-(1, 5) the same point is not
    ''' p3, so False.
    ''' </summary>
    Public Function LineSegmentsIntersectLine1InMiddle( _
            ByVal p1_x As Double, _
            ByVal p1_y As Double, _
            ByVal p2_x As Double, _
            ByVal p2_y As Double, _
            ByVal p3_x As Double, _
            ByVal p3_y As Double, _
            ByVal p4_x As Double, _
            ByVal p4_y As Double, _
            ByVal SignifFigs As Integer) As Boolean

        Dim iX, iY As Double

        If LineSegmentsIntesect(p1_x, p1_y, p2_x, p2_y, p3_x, p3_y, p4_x, p4_y, iX, iY) = True Then

            If Math.Round(iX, SignifFigs) = Math.Round(p3_x, SignifFigs) AndAlso Math.Round(iY, SignifFigs) = Math.Round(p3_y, SignifFigs) Then
                LineSegmentsIntersectLine1InMiddle = True
            Else
                LineSegmentsIntersectLine1InMiddle = False
            End If
        Else
            LineSegmentsIntersectLine1InMiddle = True
        End If


    End Function

    Public Function LinesInfiniteIntersect( _
                            ByVal p0_x As Double, _
                            ByVal p0_y As Double, _
                            ByVal m_0 As Double, _
                            ByVal bXINFIN_0 As Boolean, _
                            ByVal p1_x As Double, _
                            ByVal p1_y As Double, _
                            ByVal m_1 As Double, _
                            ByRef i_x As Double, _
                            ByRef i_y As Double) As Boolean


        LinesInfiniteIntersect = False

        ' The test groups as (m_0 = m_1) = False, which means the slopes differ.
        If m_0 = m_1 = False And bXINFIN_0 = False Then

            ' Solves m_0 (x - p0_x) + p0_y = m_1 (x - p1_x) + p1_y. Example: slope 1 through (0,
            ' 0) and slope -1 through (0, 2) give x = (0 - 2 + 0 - 0) / (-1 - 1) = 1 and y = 1.
            i_x = (p0_y - p1_y + (m_1 * p1_x) - (m_0 * p0_x)) / (m_1 - m_0)
            i_y = (m_0 * (i_x - p0_x)) + p0_y

            LinesInfiniteIntersect = True

        End If

        If bXINFIN_0 = True Then

            i_x = p0_x
            i_y = (m_1 * (i_x - p1_x)) + p1_y

            LinesInfiniteIntersect = True

        End If

    End Function

    Public Function LinesInfiniteIntersect( _
                            ByVal p0_x As Double, _
                            ByVal p0_y As Double, _
                            ByVal m_0 As Double, _
                            ByVal bXINFIN_0 As Boolean, _
                            ByVal p1_x As Double, _
                            ByVal p1_y As Double, _
                            ByVal m_1 As Double, _
                            ByRef bXINFIN_1 As Boolean, _
                            ByRef i_x As Double, _
                            ByRef i_y As Double) As Boolean

        ' Like the first overload, but either line may be vertical. Two vertical lines, or equal
        ' slopes, return False unless the base points coincide.
        LinesInfiniteIntersect = False

        ' A shared base point lies on both lines whatever their slopes, so it is returned
        ' directly, even for identical or parallel lines.
        If p0_x = p1_x = True And p0_y = p1_y = True Then
            i_x = p0_x
            i_y = p0_y
            LinesInfiniteIntersect = True
            Exit Function
        End If

        If bXINFIN_0 = False And bXINFIN_1 = False Then

            ' Equal slopes (parallel or identical lines) leave the result False and the outputs
            ' untouched.
            If m_0 <> m_1 = True Then

                i_x = (p0_y - p1_y + (m_1 * p1_x) - (m_0 * p0_x)) / (m_1 - m_0)
                i_y = (m_0 * (i_x - p0_x)) + p0_y

                LinesInfiniteIntersect = True
            End If

        ElseIf bXINFIN_0 = True And bXINFIN_1 = False Then

            i_x = p0_x
            i_y = (m_1 * (i_x - p1_x)) + p1_y

            LinesInfiniteIntersect = True

        ElseIf bXINFIN_0 = False And bXINFIN_1 = True Then

            i_x = p1_x
            i_y = (m_0 * (i_x - p0_x)) + p0_y

            LinesInfiniteIntersect = True

        End If

    End Function

    Public Function LinesInfiniteIntersectWithPointDef(ByVal p0_x As Double, _
                                                       ByVal p0_y As Double, _
                                                       ByRef p1_x As Double, _
                                                       ByRef p1_y As Double, _
                                                       ByVal p2_x As Double, _
                                                       ByVal p2_y As Double, _
                                                       ByRef p3_x As Double, _
                                                       ByRef p3_y As Double, _
                                                       ByRef i_x As Double, _
                                                       ByRef i_y As Double) As Boolean

        Dim p0_m, p1_m As Double
        Dim p0_bXINFIN As Boolean

        If p0_x = p1_x Then
            p0_bXINFIN = True
        Else
            p0_m = (p1_y - p0_y) / (p1_x - p0_x)
        End If

        Dim p1_bXINFIN As Boolean

        If p2_x = p3_x Then
            p1_bXINFIN = True
        Else
            p1_m = (p3_y - p2_y) / (p3_x - p2_x)
        End If

        ' p2 is the base point of the second line, so p0 = p2 triggers the shared-point shortcut
        ' in LinesInfiniteIntersect.
        LinesInfiniteIntersectWithPointDef = LinesInfiniteIntersect(p0_x, p0_y, p0_m, p0_bXINFIN, _
                                                                            p2_x, p2_y, p1_m, p1_bXINFIN, _
                                                                            i_x, i_y)

    End Function

    Public Function LinesInfiniteIntersectWithNodeDef(ByRef p0 As NodeTools.Node, _
                                                      ByRef p1 As NodeTools.Node, _
                                                      ByRef p2 As NodeTools.Node, _
                                                      ByRef p3 As NodeTools.Node, _
                                                      ByRef iNode As NodeTools.Node) As Boolean


        ' iNode.X and iNode.Y are passed ByRef, so the infinite-line intersection is written into
        ' iNode.
        Return LinesInfiniteIntersectWithPointDef(p0.X, p0.Y, p1.X, p1.Y, p2.X, p2.Y, p3.X, p3.Y, iNode.X, iNode.Y)

    End Function

    Public Function ArrowBoxIntersect(ByRef p0_x As Double, _
                                      ByVal p0_y As Double, _
                                      ByRef Angle As Double, _
                                      ByRef p1_x As Double, _
                                      ByRef p2_X As Double, _
                                      ByRef p3_y As Double, _
                                      ByRef p4_y As Double, _
                                      ByRef iX1 As Double, _
                                      ByRef iY1 As Double, _
                                      ByRef bIntersect1 As Integer, _
                                      ByRef iX2 As Double, _
                                      ByRef iY2 As Double, _
                                      ByRef bIntersect2 As Integer) As Boolean

        '######################################################################################################"
        ' THIS FUNCTION FINDS THE INTERSECTION BETWEEN A BOX AND A VECTOR. THE VECTOR IS DEFINED BY A POINT AND
        ' AN ANGLE. THE INTERSECTION POINTS ARE OUT OF THE FOUR EDGES OF THE BOX. THE VALUES
        ' IX1, IY1, IX2, IY2 AND THE VALUES bINTERSECT1 AND bINTERSECT2 BY ORDER CONTAIN THE COORDINATES
        ' OF THE INTERSECTION POINTS AND A CODE THAT REFLECTS THE EDGE OF THE BOX ON WHICH EACH
        ' INTERSECTION POINT LIES.
        ' -1= NO INTERSECTION EXISTS
        ' 0= INTERSECTION POINT LIES ON THE LINE Y = P3_Y
        ' 1= INTERSECTION POINT LIES ON THE LINE X = P1_X
        ' 2= INTERSECTION POINT LIES ON THE LINE X = P2_X
        ' 3= INTERSECTION POINT LIES ON THE LINE Y = P4_Y

        ' THE PARAMETER "ANGLE" REFERS TO THE LOCAL CARTESIAN SYSTEM OF AXES WITH ORIGIN THE
        ' POINT (P0_X, P0_Y). ALSO, THE BOX IS DEFINED BY THE LINES:
        ' X: P1_X, P2_X
        ' Y: P3_Y, P4_Y

        ' THE FUNCTION RETURNS TRUE IF AN INTERSECTION EXISTS.
        '######################################################################################################"

        Dim y, Y2 As Double
        Dim m, n As Double

        ' The tests below assume p1_x <= p2_X and p4_y <= p3_y, so p3_y is the top and p4_y the
        ' bottom. Either code stays -1 when that side finds nothing.
        ArrowBoxIntersect = False
        bIntersect1 = -1
        bIntersect2 = -1

        ' this_cos holds the sine of Angle. Rounded to 15 decimals it equals 1 or -1 only for
        ' angles at or very near straight up or down; Math.Sin(Math.PI / 2) is exactly 1.
        Dim this_cos As Double = Math.Sin(Angle)


        ' A sine of 1 with p0_x between the walls returns top first and bottom second (codes 0 and
        ' 3). If p0_x lies outside the walls, the code falls through to the tangent path.
        If Math.Round(this_cos, 15) = 1 Then

            If p0_x >= p1_x And p0_x <= p2_X Then

                iX1 = p0_x
                iY1 = p3_y
                bIntersect1 = 0
                iX2 = p0_x
                iY2 = p4_y
                bIntersect2 = 3

                ArrowBoxIntersect = True
                Exit Function

            End If

        ElseIf Math.Round(this_cos, 15) = -1 Then

            If p0_x >= p1_x And p0_x <= p2_X Then

                iX1 = p0_x
                iY1 = p4_y
                bIntersect1 = 3
                iX2 = p0_x
                iY2 = p3_y
                bIntersect2 = 0

                ArrowBoxIntersect = True
                Exit Function

            End If

        End If

        ' y and Y2 are the heights of the line through p0 at the left and right walls.
        Dim TempTan As Double = Math.Tan(Angle)

        y = p0_y + (TempTan * (p1_x - p0_x))
        Y2 = p0_y + (TempTan * (p2_X - p0_x))

        ' A left-wall height within [p4_y, p3_y] is a hit on wall 1. Example: p0 (0, 0), Angle π/4
        ' (tangent about 1), walls x = 1 and 3, y between 0.5 and 4: y = 1 gives (1, 1) with code
        ' 1.
        If y <= p3_y And y >= p4_y = True Then

            iX1 = p1_x
            iY1 = y
            bIntersect1 = 1

            ArrowBoxIntersect = True

        ElseIf y < p4_y And Y2 >= p4_y Then

            ' The line passes below the bottom at the left wall but reaches it by the right wall,
            ' so x is solved on y = p4_y. Example: bottom 2, top 4, slope 1 from (0, 0): y = 1 < 2
            ' and Y2 = 3, so iX1 = 2 with code 3.
            iX1 = p0_x + ((p4_y - p0_y) / TempTan)
            iY1 = p4_y
            bIntersect1 = 3
            ArrowBoxIntersect = True

        ElseIf y > p3_y And Y2 <= p3_y Then

            iX1 = p0_x + ((p3_y - p0_y) / TempTan)
            iY1 = p3_y
            bIntersect1 = 0

            ArrowBoxIntersect = True

        End If

        ' The right-hand point is chosen the same way: on wall 2 if Y2 is in range, otherwise
        ' where the line crosses the bottom or top. In the π/4 example this gives (3, 3) with code
        ' 2.
        If Y2 <= p3_y And Y2 >= p4_y = True Then

            iX2 = p2_X
            iY2 = Y2
            bIntersect2 = 2

            ArrowBoxIntersect = True

        ElseIf Y2 < p4_y And y >= p4_y Then

            iX2 = p0_x + ((p4_y - p0_y) / TempTan)
            iY2 = p4_y
            bIntersect2 = 3

            ArrowBoxIntersect = True

        ElseIf Y2 > p3_y And y <= p3_y Then

            iX2 = p0_x + ((p3_y - p0_y) / TempTan)
            iY2 = p3_y
            bIntersect2 = 0

            ArrowBoxIntersect = True

        End If


        ' The pair is swapped when cos > 0, or when cos = 0 and sin >= 0. Otherwise the left-side
        ' point stays first. In the π/4 example the result becomes (3, 3) with code 2 first and
        ' (1, 1) with code 1 second, and any -1 code moves with its point.
        m = Math.Cos(Angle)
        n = Math.Sin(Angle)

        If m >= 0 And n >= 0 Then

            SwapValues(iX1, iX2)
            SwapValues(iY1, iY2)
            ' TempTan serves as a temporary for swapping the Integer codes; the small values
            ' survive the conversion to Double and back.
            TempTan = bIntersect1
            bIntersect1 = bIntersect2
            bIntersect2 = TempTan

        ElseIf m < 0 And n >= 0 Then

            ' NOTHING IF THE CASE IS LIKE THIS

        ElseIf m <= 0 And n < 0 Then

            ' NOTHING IF THE CASE IS LIKE THIS


        ElseIf m >= 0 And n < 0 Then

            SwapValues(iX1, iX2)
            SwapValues(iY1, iY2)
            TempTan = bIntersect1
            bIntersect1 = bIntersect2
            bIntersect2 = TempTan


        End If


    End Function

    Public Function PointsBelongToLine(ByRef PointX1 As Double, _
                                       ByRef PointY1 As Double, _
                                       ByRef PointX2 As Double, _
                                       ByRef PointY2 As Double, _
                                       ByRef PointsX() As Double, _
                                       ByRef PointsY() As Double, _
                                       ByVal SignificantFigures As Integer) As Boolean


        ' Every point must pass PointBelongsToLine with the same segment and rounding. An empty
        ' array gives True because the loop never runs. Exceptions, such as a PointsY shorter than
        ' PointsX, are caught and give False.
        Dim cnt As Integer

        PointsBelongToLine = False

        Try

            For cnt = 0 To PointsX.GetUpperBound(0)
                If PointBelongsToLine(PointX1, PointY1, _
                                   PointX2, PointY2, _
                                   PointsX(cnt), PointsY(cnt), _
                                   SignificantFigures) = False Then
                    PointsBelongToLine = False
                    Exit Function
                End If
            Next

            PointsBelongToLine = True

        Catch ex As Exception

        End Try

    End Function

    Public Function PointBelongsToLine(ByRef PointX1 As Double, _
                                   ByRef PointY1 As Double, _
                                   ByRef PointX2 As Double, _
                                   ByRef PointY2 As Double, _
                                   ByRef PointX0 As Double, _
                                   ByRef PointY0 As Double, _
                                   ByVal SignificantFigures As Integer) As Boolean

        ' Tests whether (PointX0, PointY0) lies on the segment from point 1 to point 2: exactly on
        ' x and within the y-range for a vertical segment, otherwise within the x-range and on the
        ' line after rounding y to SignificantFigures decimals.
        PointBelongsToLine = False

        Dim test As Double
        ' Both comparisons group as (a = b) = True. A vertical segment with a different PointX0
        ' goes to the Else branch, whose x-range test then fails, so the slope division there is
        ' never reached with equal x values.
        If PointX1 = PointX2 = True And PointX0 = PointX1 = True Then

            If PointY0 <= Math.Max(PointY1, PointY2) And PointY0 >= Math.Min(PointY1, PointY2) Then
                PointBelongsToLine = True
                Exit Function
            End If

        Else

            If PointX0 >= Math.Min(PointX1, PointX2) And PointX0 <= Math.Max(PointX1, PointX2) = True Then

                test = (PointY2 - PointY1) / (PointX2 - PointX1)

                ' Example: segment (0, 0)-(4, 2) and point (2, 1.0004) with 3 decimals: the line
                ' gives 1, and both sides round to 1, so True.
                If Math.Round(PointY1 + (test * (PointX0 - PointX1)), SignificantFigures) = Math.Round(PointY0, SignificantFigures) Then
                    PointBelongsToLine = True
                    Exit Function
                End If

            End If

        End If

        ' Every path that does not exit with True ends here with False.
        Return False


    End Function

    ''' <summary>
    ''' p0 and p1 are the segment ends and p2 is the point tested; the coordinates are forwarded to
    ''' the scalar overload.
    ''' </summary>
    Public Function PointBelongsToLine(ByVal p0 As NodeTools.Node, ByVal p1 As NodeTools.Node, ByRef p2 As NodeTools.Node, ByVal SignificantFigures As Integer) As Boolean
        Return PointBelongsToLine(p0.X, p0.Y, p1.X, p1.Y, p2.X, p2.Y, SignificantFigures)
    End Function

    ''' <summary>
    ''' Same forwarding for SlabPoint values.
    ''' </summary>
    Public Function PointBelongsToLine(ByVal p0 As SlabReinforcement.SlabPoint, ByVal p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByVal SignificantFigures As Integer) As Boolean
        Return PointBelongsToLine(p0.X, p0.Y, p1.X, p1.Y, p2.X, p2.Y, SignificantFigures)
    End Function

    Public Sub PointListRemoveSequentialDuplicates(ByRef Nodes As List(Of GraphDrawing2.DataPoint))

        ' Walks from the end toward the start, so each RemoveAt only shifts entries already
        ' checked. Only adjacent exact matches are removed, and the first and last entries are
        ' never compared. Example: [A, A, B, A] becomes [A, B, A].
        If Nodes.Count > 1 Then

            For i As Integer = Nodes.Count - 1 To 1 Step -1

                ' Groups as (X equal) And ((Y equal) = True); both coordinates must match exactly.
                If Nodes(i).X = Nodes(i - 1).X And Nodes(i).Y = Nodes(i - 1).Y = True Then
                    Nodes.RemoveAt(i)
                End If

            Next


        End If


    End Sub

    Public Sub PointListRemoveSequentialDuplicates(ByRef Nodes As List(Of SlabReinforcement.SlabPoint))

        ' Same backward removal of adjacent exact duplicates for SlabPoint lists.
        If Nodes.Count > 1 Then

            For i As Integer = Nodes.Count - 1 To 1 Step -1

                If Nodes(i).X = Nodes(i - 1).X And Nodes(i).Y = Nodes(i - 1).Y = True Then
                    Nodes.RemoveAt(i)
                End If

            Next


        End If


    End Sub

    Public Function LineCircleIntersect(ByRef p1_x As Double, _
                                        ByRef p1_y As Double, _
                                        ByRef Angle_Rad As Double, _
                                        ByRef pC_x As Double, _
                                        ByRef pC_y As Double, _
                                        ByRef Radius As Double, _
                                        ByRef PointFinal_X As Double, _
                                        ByRef PointFinal_Y As Double) As Boolean

        ' THE CODE DETERMINES IF AND ONLY IF THERE IS A VECTOR PERPENDICULAR
        ' TO THE LINE WITH ANGLE_RAD THAT INTERSECTS THE CIRCLE WITH CENTER
        ' THE NODE (PC_X,PC_Y) AND RADIUS RADIUS. IN THIS CASE IT ASSUMES THAT
        ' THE INTERSECTION POINT IS WITHIN THE OTHER SIDE OF THE LINE

        Projection_PointToLine(p1_x, p1_y, Angle_Rad, pC_x, pC_y, PointFinal_X, PointFinal_Y)

        ' A point from Projection_PointToLine within Radius of the centre gives True, and
        ' PointFinal_X and PointFinal_Y keep that point.
        If Math.Sqrt((PointFinal_X - pC_x) ^ 2 + (PointFinal_Y - pC_y) ^ 2) <= Radius Then
            LineCircleIntersect = True
            Exit Function
        Else
            ' Otherwise the projection is repeated with Angle_Rad offset by the value from
            ' BinaryResources.GetDouble(10). PointFinal_X and PointFinal_Y keep this second point
            ' even when False is returned.
            Projection_PointToLine(p1_x, p1_y, Angle_Rad + BinaryResources.GetDouble(10), pC_x, pC_y, PointFinal_X, PointFinal_Y)
            If Math.Sqrt((PointFinal_X - pC_x) ^ 2 + (PointFinal_Y - pC_y) ^ 2) <= Radius Then
                LineCircleIntersect = True
                Exit Function
            Else
                LineCircleIntersect = False
            End If
        End If


    End Function

End Module
