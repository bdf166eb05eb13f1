' Represents a 3D triangle over three surfacePoint vertices and tests whether a point lies inside
' it. The coordinate constructor caches the first vertex, two edge vectors, their cross product, a
' magnitude built from it, the centroid and an FEplane3D. The withinTriangle overloads use those
' cached values together with plane.IsInPlane, while withinTriangleHor and normal read the vertex
' fields directly. Every inside test compares ratios against constant bounds widened by the
' tolerance e. The cached values are computed only once, so changing a vertex after construction
' leaves them out of step with the points.
Imports Microsoft.VisualBasic.CompilerServices

Public Class surfaceTriangle
    Public Id As Integer
    Public plane As FEplane3D
    Public Point1, Point2, Point3 As surfacePoint

    ''' <summary>
    ''' These arrays are declared with upper bound GetInt(2) - 1, but the coordinate constructor
    ''' replaces each one with a new three-element array.
    ''' </summary>
    Private a(NumericConstants.GetInt(2) - 1), b(NumericConstants.GetInt(2) - 1), c(NumericConstants.GetInt(2) - 1), n(NumericConstants.GetInt(2) - 1) As Double
    Private d As Double
    Public CentroidX, CentroidY, CentroidZ As Double
    ''' <summary>
    ''' This tolerance is subtracted from each lower bound and added to each upper bound in the
    ''' inside tests, so ratios slightly past a bound still pass.
    ''' </summary>
    Private e As Double = NumericConstants.GetDouble(455)

    Public Sub New(id As Integer, p1 As surfacePoint, p2 As surfacePoint, p3 As surfacePoint)
        Me.Id = id
        Me.Point1 = p1
        Me.Point2 = p2
        Me.Point3 = p3
        ' The centroid is each coordinate's sum over the three vertices divided by a constant, and
        ' it is computed only here.
        CentroidX = (p1.X + p2.X + p3.X) / NumericConstants.GetDouble(43)
        CentroidY = (p1.Y + p2.Y + p3.Y) / NumericConstants.GetDouble(43)
        CentroidZ = (p1.Z + p2.Z + p3.Z) / NumericConstants.GetDouble(43)
        a = {p1.X, p1.Y, p1.Z}
        b = {p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z}
        c = {p3.X - p1.X, p3.Y - p1.Y, p3.Z - p1.Z}
        ' n is the cross product of the two edges from Point1, so it is perpendicular to the
        ' triangle; d is formed from its components and scales both area ratios in withinTriangle.
        n = VectorMath.crossproduct3D(b, c)
        d = Math.Sqrt(n(NumericConstants.GetInt(1)) ^ NumericConstants.GetDouble(11) + n(NumericConstants.GetInt(0)) ^ NumericConstants.GetDouble(11) + n(NumericConstants.GetInt(3)) ^ NumericConstants.GetDouble(11))
        ' plane is assigned only here, so on a triangle built with New() it is Nothing and
        ' withinTriangle or getZfromXY would throw NullReferenceException.
        plane = New FEplane3D(p1.X, p1.Y, p1.Z, p2.X, p2.Y, p2.Z, p3.X, p3.Y, p3.Z)

    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' It checks plane membership first, then crosses the offset from a with b and with c, dots
    ''' each result with n and scales by d. Both ratios and their sum must fall within
    ''' tolerance-widened bounds to reach the early Return; otherwise the final Return runs.
    ''' </summary>
    Public Function withinTriangle(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double) As Boolean
        If plane.IsInPlane(xo, yo, zo) Then
            Dim area_triangle_3 As Double = VectorMath.dotproduct3D(VectorMath.crossproduct3D(b, {xo - a(NumericConstants.GetInt(1)), yo - a(NumericConstants.GetInt(0)), zo - a(NumericConstants.GetInt(3))}), n) / d ^ NumericConstants.GetDouble(11)
            Dim area_triangle_2 As Double = VectorMath.dotproduct3D(VectorMath.crossproduct3D({xo - a(NumericConstants.GetInt(1)), yo - a(NumericConstants.GetInt(0)), zo - a(NumericConstants.GetInt(3))}, c), n) / d ^ NumericConstants.GetDouble(11)
            If (If(Not (area_triangle_2 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (area_triangle_2 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
                If (If(Not (area_triangle_3 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (area_triangle_3 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
                    ' The sum test runs only after each ratio has passed its own range test.
                    If area_triangle_3 + area_triangle_2 <= NumericConstants.GetDouble(9) + e Then
                        Return NumericConstants.GetInt(0)
                    End If
                End If
            End If
        End If
        Return NumericConstants.GetInt(1)
    End Function

    ''' <summary>
    ''' This overload runs the same test as the three-argument version but, on success, also writes
    ''' w1, w2 and w3 from the two ratios; on every failing path the weight arguments keep the
    ''' values the caller passed.
    ''' </summary>
    Public Function withinTriangle(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef w1 As Double, ByRef w2 As Double, ByRef w3 As Double) As Boolean
        If plane.IsInPlane(xo, yo, zo) Then
            Dim area_triangle_3 As Double = VectorMath.dotproduct3D(VectorMath.crossproduct3D(b, {xo - a(NumericConstants.GetInt(1)), yo - a(NumericConstants.GetInt(0)), zo - a(NumericConstants.GetInt(3))}), n) / d ^ NumericConstants.GetDouble(11)
            Dim area_triangle_2 As Double = VectorMath.dotproduct3D(VectorMath.crossproduct3D({xo - a(NumericConstants.GetInt(1)), yo - a(NumericConstants.GetInt(0)), zo - a(NumericConstants.GetInt(3))}, c), n) / d ^ NumericConstants.GetDouble(11)
            If (If(Not (area_triangle_2 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (area_triangle_2 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
                If (If(Not (area_triangle_3 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (area_triangle_3 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
                    If area_triangle_3 + area_triangle_2 <= NumericConstants.GetDouble(9) + e Then
                        w3 = area_triangle_3 * NumericConstants.GetDouble(9)
                        w2 = area_triangle_2 * NumericConstants.GetDouble(9)
                        ' w1 is the scale constant minus w3 and w2, so the three weights add up to
                        ' that constant, apart from rounding.
                        w1 = NumericConstants.GetDouble(9) - w3 - w2

                        Return NumericConstants.GetInt(0)
                    End If
                End If
            End If
        End If
        Return NumericConstants.GetInt(1)
    End Function

    ''' <summary>
    ''' Only X and Y are tested, treating the triangle in plan view; the early exit, taken when one
    ''' component of n equals a constant, returns the same value as the failing path.
    ''' </summary>
    Public Function withinTriangleHor(ByRef xo As Double, ByRef yo As Double) As Boolean
        If n(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(8) Then
            Return NumericConstants.GetInt(1)
        End If
        ' Det is twice the signed area of the XY projection; when it is zero, the Double divisions
        ' below give Infinity or NaN instead of throwing.
        Dim Det As Double = (Point2.Y - Point3.Y) * (Point1.X - Point3.X) + (Point3.X - Point2.X) * (Point1.Y - Point3.Y)
        ' t2 and t1 are the barycentric weights of Point1 and Point2 for (xo, yo) in the
        ' projection, and the sum check below bounds their total.
        Dim t2 As Double = ((Point2.Y - Point3.Y) * (xo - Point3.X) + (Point3.X - Point2.X) * (yo - Point3.Y)) / Det
        Dim t1 As Double = ((Point3.Y - Point1.Y) * (xo - Point3.X) + (Point1.X - Point3.X) * (yo - Point3.Y)) / Det
        Dim area_triangle_3 As Double = ((Point2.Y - Point3.Y) * (xo - Point3.X) + (Point3.X - Point2.X) * (yo - Point3.Y)) / ((Point2.Y - Point3.Y) * (Point1.X - Point3.X) + (Point3.X - Point2.X) * (Point1.Y - Point3.Y))
        Dim area_triangle_2 As Double = ((Point3.Y - Point1.Y) * (xo - Point3.X) + (Point1.X - Point3.X) * (yo - Point3.Y)) / ((Point2.Y - Point3.Y) * (Point1.X - Point3.X) + (Point3.X - Point2.X) * (Point1.Y - Point3.Y))
        If (If(Not (t1 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (t1 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
            If (If(Not (t2 >= NumericConstants.GetDouble(8) - e), 1, 0) = NumericConstants.GetInt(1)) And (If(Not (t2 <= NumericConstants.GetDouble(9) + e), 1, 0) = NumericConstants.GetInt(1)) Then
                If t2 + t1 <= NumericConstants.GetDouble(9) + e Then
                    Return NumericConstants.GetInt(0)
                End If
            End If
        End If
        Return NumericConstants.GetInt(1)
    End Function

    ''' <summary>
    ''' This returns Z on the cached plane at (xo, yo) through FEplane3D.getZ, with no inside test,
    ''' so the point need not lie within the triangle.
    ''' </summary>
    Public Function getZfromXY(ByRef xo As Double, ByRef yo As Double) As Double
        Return plane.getZ(xo, yo)
    End Function

    ''' <summary>
    ''' It writes the components of (Point2 - Point1) x (Point3 - Point1), each divided by norm,
    ''' into the Object arguments; a degenerate triangle gives zero components and norm, so each
    ''' division yields NaN.
    ''' </summary>
    Public Sub normal(ByRef nx As Object, ByRef ny As Object, ByRef nz As Object)
        nx = (Point2.Y - Point1.Y) * (Point3.Z - Point1.Z) - (Point3.Y - Point1.Y) * (Point2.Z - Point1.Z)
        ny = (Point2.Z - Point1.Z) * (Point3.X - Point1.X) - (Point3.Z - Point1.Z) * (Point2.X - Point1.X)
        nz = (Point2.X - Point1.X) * (Point3.Y - Point1.Y) - (Point3.X - Point1.X) * (Point2.Y - Point1.Y)
        Dim norm As Double = Math.Sqrt(nx ^ NumericConstants.GetInt(3) + ny ^ NumericConstants.GetInt(3) + nz ^ NumericConstants.GetInt(3))
        nx = nx / norm
        ny = ny / norm
        ' The z component goes through a Math member resolved at run time by late binding, named
        ' by StringResources.Decode, rather than the plain division used for nx and ny.
        nz = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60965), New Object() {nz / norm}, Nothing, Nothing, Nothing)
    End Sub

End Class
