' Computes the vertical stress that a footing's uniform contact pressure causes at a point below
' it, and converts footings and their piles to and from a delimited text format. Both stress
' functions divide one load case's P by Bx·By and sort the point into one of nine regions around
' the plan area. Each region gets four signed corner rectangles, and each rectangle is evaluated
' by qX_Rectangular_Surface_AtCorner. FootingToString and StringToFooting must match field by
' field and version by version. The pile list is embedded as XML from writeFootingPilesXMLString,
' read back by readXMLString, and set between a space line and a dagger line.
Partial Module MOD_Footings
    Partial Public Class Footing

        'if true then loads will be represented by a varying pressure across the length of the surafce defiined by l, b1, b2
        'if false then loads will be treated as a point load at the location defined by l, b1, b2


        'calculates vertical contact pressure under foot
        Public Function qX_Footing_Rect_AtXYZ(ByVal MyN As Integer, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Double

            ' The stress at (X, Y, Z) is built by superposition. Each region branch below fills
            ' four rectangles that all have one corner at the point. Their signs are chosen so the
            ' signed areas add up to exactly the footing's plan area. X, Y and Z are passed ByRef
            ' but only read.
            Dim Icount, N As Integer
            Dim qX As Double
            Dim SIGMA(), J(), xa(), ya(), za() As Double
            Dim x1, x2, y1, y2 As Double

            ' x1 and x2 are the high and low x edges, and y1 and y2 the low and high y edges. No
            ' THETA rotation is applied here, so the footing is treated as axis aligned. Example:
            ' x = 0, y = 0, Bx = By = 2 gives x1 = 1, x2 = -1, y1 = -1, y2 = 1.
            x1 = Me.x + Me.Bx / 2.0
            x2 = Me.x - Me.Bx / 2.0
            y1 = Me.y - Me.By / 2.0
            y2 = Me.y + Me.By / 2.0
            ' N is an upper bound, so each array holds four entries, one per superposed rectangle.
            N = 3
            ReDim SIGMA(N)
            ReDim J(N)
            ReDim xa(N)
            ReDim ya(N)
            ReDim za(N)

            ' Uniform pressure for load case MyN. A Bx or By of zero gives Infinity or NaN, not an
            ' exception. Example: P = 4 with Bx = By = 2 gives qo = 1.
            Dim qo As Double = Me.P(MyN) / (Me.Bx * Me.By)

            'define quadrant 1

            Dim ax, ay As Double
            ' ax is the low x edge, so X - ax below is the same distance as X - x2.
            ax = x2
            ay = y1

            ' Point beyond the high x edge and at or below the low y edge. With the example edges
            ' and the point at (3, -3), the rectangles are 4x4, 4x2, 2x4 and 2x2 with signs +, -,
            ' -, +. Their areas give 16 - 8 - 8 + 4 = 4, the footing area.
            If X >= x1 And Y <= y1 Then
                '****************quadrant 1 check ay
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - ax)
                ya(0) = System.Math.Abs(y2 - Y)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x2)
                ya(1) = System.Math.Abs(y1 - Y)
                SIGMA(1) = -1

                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x1)
                ya(2) = System.Math.Abs(y2 - Y)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x1)
                ya(3) = System.Math.Abs(y1 - Y)
                SIGMA(3) = 1.0

                '******************quadrant 2 check ay
            ElseIf X >= x1 And Y >= y2 Then
                ' Beyond the high x edge and at or above the high y edge. This mirrors the
                ' previous case with the y edges swapped, so the largest rectangle, reaching x2
                ' and y1, still gets the plus sign.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x2)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - ax)
                ya(1) = System.Math.Abs(y2 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x1)
                ya(2) = System.Math.Abs(y1 - Y)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x1)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = 1.0
                '*******************quadrant 3 check ay
            ElseIf X >= x1 And Y > y1 And Y < y2 Then
                ' Beyond the high x edge and strictly between the y edges. Each side of Y gives a
                ' strip: a long rectangle to x2 minus a short one to x1. The areas sum to Bx·(Y -
                ' y1) + Bx·(y2 - Y) = Bx·By.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x2)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x1)
                ya(1) = System.Math.Abs(y1 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - ax)
                ya(2) = System.Math.Abs(y2 - Y)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x1)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = -1
                '***************quadrant 4 check
            ElseIf X >= x2 And X < x1 And Y < y1 Then
                ' Within the x range and below the low y edge. Each side of X pairs a tall
                ' rectangle to y2 with a short one to y1 subtracted, so the areas sum to (x1 -
                ' X)·By + (X - x2)·By.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y2 - Y)  'based on full cape coords not just this corner
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x1)
                ya(1) = System.Math.Abs(y1 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - ax)
                ya(2) = System.Math.Abs(y2 - Y)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x2)
                ya(3) = System.Math.Abs(y1 - Y)
                SIGMA(3) = -1
                '*************quadrant 5 check
            ElseIf X >= x2 And X < x1 And Y > y2 Then
                ' Within the x range and above the high y edge. This uses the same pairing, with
                ' y1 as the far edge instead of y2.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x1)
                ya(1) = System.Math.Abs(y2 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x2)
                ya(2) = System.Math.Abs(y1 - Y)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - ax)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = -1
                '******************quadrant 6 check 
            ElseIf X < x2 And Y <= y1 Then
                ' Before the low x edge and at or below the low y edge. Here x1 is the far x edge,
                ' so the rectangle reaching x1 and y2 is the one added whole.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y2 - Y)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - ax)
                ya(1) = System.Math.Abs(y2 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x1)
                ya(2) = System.Math.Abs(y1 - Y)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x2)
                ya(3) = System.Math.Abs(y1 - Y)
                SIGMA(3) = 1.0
                '****************quadrant7 check ay
            ElseIf X < x2 And Y > y1 And Y < y2 Then
                ' Before the low x edge and strictly between the y edges. Two strips again, each
                ' being the rectangle to x1 minus the rectangle to x2.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x2)
                ya(1) = System.Math.Abs(y1 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x1)
                ya(2) = System.Math.Abs(y2 - Y)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - ax)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = -1
                '****************quadrant 8 check 
            ElseIf X < x2 And Y >= y2 Then
                ' Before the low x edge and at or above the high y edge. The rectangle reaching x1
                ' and y1 is added whole.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x1)
                ya(1) = System.Math.Abs(y2 - Y)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x2)
                ya(2) = System.Math.Abs(y1 - Y)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - ax)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = 1.0
                '*************found a point inside the footing
            ElseIf X >= x2 And X <= x1 And Y >= y1 And Y <= y2 Then
                ' The four rectangles meet at the point and tile the footing, so every sign is
                ' plus. Points on the high x edge are caught earlier by the X >= x1 branches.
                ' There the zero-width rectangles return 0 and the sum is the same. If no branch
                ' matches, for example with a NaN coordinate, every entry stays 0 and the result
                ' is 0.
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - x1)
                ya(0) = System.Math.Abs(y1 - Y)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - x2)
                ya(1) = System.Math.Abs(y1 - Y)
                SIGMA(1) = 1.0
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - x2)
                ya(2) = System.Math.Abs(y2 - Y)
                SIGMA(2) = 1.0
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - x1)
                ya(3) = System.Math.Abs(y2 - Y)
                SIGMA(3) = 1.0

            End If
            ' za is footing level minus Z, so it is zero or positive when the point is at or below
            ' the footing. All four za entries are equal, so a point above the footing returns 0.
            ' ya goes in as b and xa as L; the corner formula is not symmetric in b and L, so this
            ' order matters.
            For Icount = 0 To N
                Try
                    If za(3) >= 0 Then
                        qX += SIGMA(Icount) * Me.qX_Rectangular_Surface_AtCorner(ya(Icount), xa(Icount), qo, za(Icount))
                    End If
                Catch ex As Exception
                    ' An exception in one term drops only that term; the running sum is kept.
                    qX = qX
                End Try
            Next
            ' For the centre example with qo = 1 and depth 1, each of the four terms is about
            ' 0.0374, so the result is about 0.150.
            Return qX
        End Function
        'FLIP
        'Bx and By are short and long coords rather than x and y coords for analysis.
        'This version determiens global coordinates of footing and comparesit to global cooridnate of X,Y,Z
        'then rotates back to lcoal conditions prior to testign extens of footing
        Public Function qX_Footing_Rect_AtXYZ_FLIPBxBy(ByVal MyN As Integer, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByVal THETAdeg As Double) As Double
            ' Uses the same superposition as qX_Footing_Rect_AtXYZ. First the corners are rotated
            ' by the member THETA about (x, y). Then they are passed with X, Y and THETAdeg to
            ' GeometryHelpers.TransformCoordinatesXref, and the regions are tested against the
            ' min/max box of the resulting corners.
            Dim Icount, N As Integer
            Dim qX As Double
            Dim SIGMA(), J(), xa(), ya(), za() As Double
            Dim xmax, ymax, xmin, ymin As Double
            Dim xcoords(3), ycoords(3) As Double
            ' Corners are listed as (high x, low y), (low x, low y), (low x, high y), (high x,
            ' high y), so neighbouring entries share an edge.
            xcoords(0) = Me.x + Me.Bx / 2.0
            xcoords(1) = Me.x - Me.Bx / 2.0
            xcoords(2) = xcoords(1)
            xcoords(3) = xcoords(0)
            ycoords(0) = Me.y - Me.By / 2.0
            ycoords(1) = ycoords(0)
            ycoords(2) = Me.y + Me.By / 2.0
            ycoords(3) = ycoords(2)
            ' THETA is the footing's own rotation field, converted from degrees by ToRadians. It
            ' is separate from the THETAdeg argument, which goes only to the transform.
            If Not THETA = 0 Then
                Rotate_CoordinatesMult(xcoords, ycoords, Me.x, Me.y, ToRadians(THETA))
            End If
            ' X and Y are passed ByRef, so the region tests below use X as it stands after this
            ' call.
            Call GeometryHelpers.TransformCoordinatesXref(xcoords, ycoords, X, Y, THETAdeg, False)
            N = 3
            ReDim SIGMA(N)
            ReDim J(N)
            ReDim xa(N)
            ReDim ya(N)
            ReDim za(N)

            ' The pressure still uses Bx·By, not the area of the box found below.
            Dim qo As Double = Me.P(MyN) / (Me.Bx * Me.By)

            'these points will be in global domain. This is same as XABS etc in FindIntersections.
            Dim ay As Double
            ' The point's y is taken as 0 in every region test and distance, while X is used
            ' directly. The branches therefore compare (X, 0) against the transformed box.
            ay = 0.0

            ' The extents are the minimum and maximum over all four transformed corners.
            ymin = GeometryHelpers.Array_FindMin(ycoords)
            ymax = GeometryHelpers.Array_FindMax(ycoords)
            xmin = GeometryHelpers.Array_FindMin(xcoords)
            xmax = GeometryHelpers.Array_FindMax(xcoords)

            ' The region branches follow qX_Footing_Rect_AtXYZ, with xmax, xmin, ymin and ymax in
            ' place of x1, x2, y1 and y2 and ay in place of Y. The signs per branch are the same.
            If X >= xmax And ay <= ymin Then
                '****************quadrant 1 check ay
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmin)
                ya(0) = System.Math.Abs(ymax - ay)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmin)
                ya(1) = System.Math.Abs(ymin - ay)
                SIGMA(1) = -1

                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmax)
                ya(2) = System.Math.Abs(ymax - ay)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmax)
                ya(3) = System.Math.Abs(ymin - ay)
                SIGMA(3) = 1.0

                '******************quadrant 2 check ay
            ElseIf X >= xmax And ay >= ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmin)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmin)
                ya(1) = System.Math.Abs(ymax - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmax)
                ya(2) = System.Math.Abs(ymin - ay)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmax)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = 1.0
                '*******************quadrant 3 check ay
            ElseIf X >= xmax And ay > ymin And ay < ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmin)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmax)
                ya(1) = System.Math.Abs(ymin - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmin)
                ya(2) = System.Math.Abs(ymax - ay)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmax)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = -1
                '***************quadrant 4 check
            ElseIf X >= xmin And X < xmax And ay < ymin Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymax - ay)  'based on full cape coords not just this corner
                SIGMA(0) = 1.0

                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmax)
                ya(1) = System.Math.Abs(ymin - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmin)
                ya(2) = System.Math.Abs(ymax - ay)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmin)
                ya(3) = System.Math.Abs(ymin - ay)
                SIGMA(3) = -1
                '*************quadrant 5 check
            ElseIf X >= xmin And X < xmax And ay > ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmax)
                ya(1) = System.Math.Abs(ymax - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmin)
                ya(2) = System.Math.Abs(ymin - ay)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmin)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = -1
                '******************quadrant 6 check 
            ElseIf X < xmin And ay <= ymin Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymax - ay)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmin)
                ya(1) = System.Math.Abs(ymax - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmax)
                ya(2) = System.Math.Abs(ymin - ay)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmin)
                ya(3) = System.Math.Abs(ymin - ay)
                SIGMA(3) = 1.0
                '****************quadrant7 check ay
            ElseIf X < xmin And ay > ymin And ay < ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmin)
                ya(1) = System.Math.Abs(ymin - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmax)
                ya(2) = System.Math.Abs(ymax - ay)
                SIGMA(2) = 1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmin)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = -1
                '****************quadrant 8 check 
            ElseIf X < xmin And ay >= ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmax)
                ya(1) = System.Math.Abs(ymax - ay)
                SIGMA(1) = -1
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmin)
                ya(2) = System.Math.Abs(ymin - ay)
                SIGMA(2) = -1
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmin)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = 1.0
                '*************found a point inside the footing
            ElseIf X >= xmin And X <= xmax And ay >= ymin And ay <= ymax Then
                za(0) = Me.z - Z
                xa(0) = System.Math.Abs(X - xmax)
                ya(0) = System.Math.Abs(ymin - ay)
                SIGMA(0) = 1.0
                za(1) = Me.z - Z
                xa(1) = System.Math.Abs(X - xmin)
                ya(1) = System.Math.Abs(ymin - ay)
                SIGMA(1) = 1.0
                za(2) = Me.z - Z
                xa(2) = System.Math.Abs(X - xmin)
                ya(2) = System.Math.Abs(ymax - ay)
                SIGMA(2) = 1.0
                za(3) = Me.z - Z
                xa(3) = System.Math.Abs(X - xmax)
                ya(3) = System.Math.Abs(ymax - ay)
                SIGMA(3) = 1.0

            End If
            ' As in qX_Footing_Rect_AtXYZ, a point above footing level contributes nothing, and a
            ' failed term is skipped.
            For Icount = 0 To N
                Try
                    If za(3) >= 0 Then
                        qX += SIGMA(Icount) * Me.qX_Rectangular_Surface_AtCorner(ya(Icount), xa(Icount), qo, za(Icount))
                    End If
                Catch ex As Exception
                    qX = qX
                End Try
            Next
            Return qX
        End Function

        'calculates vertical contact pressure under foot
        Public Function qX_Rectangular_Surface_AtCorner(ByRef b As Double, ByRef L As Double, ByRef q As Double, ByRef z As Double) As Double
            'Load arrives on a rectangular surface, not necessarily over the foot
            'position off the load for bot to has been referenced to the corner of the foot
            'this o routine returns teh pressure at the x, y, z coords.

            Dim m, nx, r, s, x, y, ALPHA, BK, BB As Double
            Dim qx As Double
            Dim barb, barb2, barA As Double
            ' barb squared equals L² + z², which the second term below divides by. barA is the
            ' distance from the rectangle corner to the point.
            barb = System.Math.Sqrt(L ^ 2 + z ^ 2)
            Const pei2 As Double = 2 * System.Math.PI
            barb2 = System.Math.Sqrt(b ^ 2 + z ^ 2)
            barA = System.Math.Sqrt(L ^ 2 + b ^ 2 + z ^ 2)

            m = b / L
            nx = L / z
            ' A rectangle with a zero side has no area and adds nothing.
            If b = 0 OrElse L = 0 Then Return 0
            ' The result is q/(2π) · (atan(L·b/(z·barA)) − L·b·z/(barA·(L² + z²))). Example: b = L
            ' = z = 1 and q = 1 give barA = √3. Then atan(1/√3) ≈ 0.5236 and the second term is
            ' 1/(2√3) ≈ 0.2887, for a result of about 0.0374. The value scales linearly with q.
            Try
                ' Double division does not throw, so z = 0 gives Infinity rather than reaching
                ' the Catch. The Catch only covers exceptions raised elsewhere in the expression.
                qx = q * (System.Math.Atan(L * b / (z * barA)) - ((L * b * z) / (barA * barb ^ 2))) / pei2
            Catch ex As Exception
                qx = 0
            End Try

            Return qx
        End Function


        Public Sub FootingToString(ByRef s As String, ByRef DIVS As String, ByRef MyVER As Double)

            ' N is the upper bound of IsActive, so N + 1 load-case rows are written. AverageLoad,
            ' TreatAsPointLoad, P, Vx, Vy, Mx and Myy need at least that many entries.
            Dim N As Integer = Me.IsActive.GetUpperBound(0)
            Dim I As Integer

            ' An empty name becomes a single space, which also changes Me.Name, so the name line
            ' is never blank.
            If Me.Name = "" Then Me.Name = " "
            s = s & Me.Name & vbCrLf
            ' The literals False and True fill the two slots that StringToFooting reads into
            ' IsPoint and IsVar and then discards. Removing them would shift every later field.
            s = s & N & DIVS & Me.IsSurface & DIVS & "False" & DIVS & "True" & DIVS & Me.x & DIVS & Me.y & vbCrLf
            s = s & Me.Bx & DIVS & Me.By & DIVS & Me.Dx & DIVS & Me.Dy & DIVS & Me.Dyw & DIVS & Me.nMin & DIVS & Me.L & DIVS & Me.T & vbCrLf

            ' THETA is always written, but StringToFooting reads it only for versions of 5.14 or
            ' later. Text written with a given MyVER must be read back with the same MyVER.
            s = s & Me.THETA & vbCrLf
            If MyVER >= 6.01 Then
                s = s & Me.WallIndex & vbCrLf
            End If

            For I = 0 To N
                ' One row per load case. z is a single field repeated on each row, and the reader
                ' assigns it row by row.
                s = s & Me.AverageLoad(I) & DIVS & Me.IsActive(I) & DIVS & Me.TreatAsPointLoad(I)
                s = s & DIVS & Me.z & DIVS & Me.P(I) & DIVS & Me.Vx(I) & DIVS & Me.Vy(I) & DIVS & Me.Mx(I) & DIVS & Me.Myy(I) & vbCrLf
            Next I
            ' The version-gated blocks must stay in the order StringToFooting reads them: 12.23,
            ' 18.05, 18.06, then the 18.03 pile block last.
            If MyVER >= 12.23 Then
                s &= Me.ElasticityEquation & vbCrLf
            End If

            If MyVER >= 18.05 Then
                s &= Me.PilesAreFixed & vbCrLf
            End If
            If MyVER >= 18.06 Then
                s &= Me.PileCapLatLoadSharePercent & vbCrLf
            End If
            If MyVER >= 18.03 Then
                ' Count - 1 is written, so a footing with no piles writes -1, and the reader then
                ' skips the XML block.
                s &= CStr(Me.Piles.Count - 1) & vbCrLf
                ' DAGGER_SYMBOL is set here on each call. StringToFooting searches for it to find
                ' where the XML ends.
                DAGGER_SYMBOL = "†"
                If Me.Piles.Count > 0 Then
                    ' Three characters, the space and its CrLf, come before the XML.
                    ' StringToFooting skips exactly these before taking the XML text.
                    s &= " " & vbCrLf
                    s &= writeFootingPilesXMLString() & vbCrLf
                    s &= DAGGER_SYMBOL & vbCrLf
                End If
            End If
        End Sub
        ''' <summary>
        ''' Parses one footing written by FootingToString, starting at index n11 of s, and returns
        ''' the index where the following data begins. NL is a running cursor: each field is read up
        ''' to its delimiter, then NL moves past it by the field length plus 1 for DIVS or 2 for
        ''' vbCrLf. DIVS must therefore be one character long.
        ''' </summary>
        Public Function StringToFooting(ByRef s As String, ByVal n11 As Integer, ByVal MyVER As Double, ByRef DIVS As String) As Integer
            Dim ss As String
            Dim n2 As Integer = s.Length - 1
            Dim NL, I As Integer
            NL = n11
            Me.Name = GetTextToChar(s, NL, n2, vbCrLf, True) : ss = Me.Name.ToString : NL = NL + ss.Length + 2
            ' NP is the load-case upper bound, so NP = 2 means three rows follow. A non-numeric
            ' field makes CInt or CDbl throw, and that is not caught here.
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Dim NP As Integer = CInt(ss) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.IsSurface = CBool(ss.ToString) : NL = NL + ss.Length + 1
            ' IsPoint and IsVar are read only to move NL past their slots.
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Dim IsPoint As Boolean = CBool(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Dim IsVar As Boolean = CBool(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.x = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, vbCrLf, True) : Me.y = CDbl(ss.ToString) : NL = NL + ss.Length + 2

            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Bx = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.By = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Dx = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Dy = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Dyw = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.nMin = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.L = CDbl(ss.ToString) : NL = NL + ss.Length + 1
            ss = GetTextToChar(s, NL, n2, vbCrLf, True) : Me.T = CDbl(ss.ToString) : NL = NL + ss.Length + 2

            ' Fields from older versions are absent, so THETA and WallIndex keep their prior
            ' values when the version is below each gate.
            If MyVER >= 5.14 Then
                ss = GetTextToChar(s, NL, n2, vbCrLf, True) : Me.THETA = CDbl(ss.ToString) : NL = NL + ss.Length + 2
            End If
            If MyVER >= 6.01 Then
                ss = GetTextToChar(s, NL, n2, vbCrLf, True) : Me.WallIndex = CInt(ss.ToString) : NL = NL + ss.Length + 2
            End If

            ' The arrays are resized to NP before the rows are read, so earlier contents are
            ' dropped.
            ReDim Me.IsActive(NP)

            ReDim Me.Mx(NP), Me.Myy(NP), Me.P(NP), Me.Vx(NP), Me.Vy(NP)
            ReDim Me.TreatAsPointLoad(NP), Me.AverageLoad(NP)
            Call RedimStages(NP, False)
            For I = 0 To NP
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.AverageLoad(I) = CBool(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.IsActive(I) = CBool(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.TreatAsPointLoad(I) = CBool(ss.ToString) : NL = NL + ss.Length + 1

                ' Each row overwrites Me.z, so the value from the last row remains.
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.z = CDbl(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.P(I) = CDbl(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Vx(I) = CDbl(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Vy(I) = CDbl(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, DIVS, True) : Me.Mx(I) = CDbl(ss.ToString) : NL = NL + ss.Length + 1
                ss = GetTextToChar(s, NL, n2, vbCrLf, True) : Me.Myy(I) = CDbl(ss.ToString) : NL = NL + ss.Length + 2

            Next I

            ' The later fields use GetTextToCharNew with vbCr, which takes NL ByRef. Older text
            ' sets ElasticityEquation to 0.
            If MyVER >= 12.23 Then
                Me.ElasticityEquation = CInt(ModMain.GetTextToCharNew(s, NL, vbCr))
            Else
                Me.ElasticityEquation = 0
            End If
            ' PilesAreFixed keeps its current value for versions older than 18.05, while the
            ' lateral share falls back to 33.
            If MyVER >= 18.05 Then
                Me.PilesAreFixed = CBool(ModMain.GetTextToCharNew(s, NL, vbCr))
            End If
            If MyVER >= 18.06 Then
                Me.PileCapLatLoadSharePercent = CDbl(ModMain.GetTextToCharNew(s, NL, vbCr))
            Else
                Me.PileCapLatLoadSharePercent = 33
            End If
            ' Piles are cleared first, so text older than 18.03 leaves the footing with no piles.
            Me.Piles.Clear()
            If MyVER >= 18.03 Then
                ' -1, written for an empty list, leaves the XML block unread and NL unchanged.
                Dim Npiles As Integer = CInt(ModMain.GetTextToCharNew(s, NL, vbCr))
                If Npiles >= 0 Then
                    Dim Nstart As Integer = NL
                    Nstart = Nstart + 3
                    ' If the dagger is absent, IndexOf returns -1 and the Substring below throws,
                    ' which is not caught here. DAGGER_SYMBOL must already hold the value
                    ' FootingToString writes.
                    Dim endIdx As Integer = s.IndexOf(DAGGER_SYMBOL, Nstart)
                    ' The substring stops before the LF that precedes the dagger, so only the CR
                    ' of that line break stays at the end of the XML text.
                    Dim Nend As Integer = endIdx - 1
                    ss = s.Substring(Nstart, Nend - Nstart)
                    ' The Boolean result is not checked, so a parse failure leaves Piles as
                    ' readXMLString left it.
                    readXMLString(ss)
                    ' NL moves past the dagger and the one character after it.
                    NL = endIdx + 2
                End If
            End If
            Return NL
        End Function

        ''' <summary>
        ''' Builds the pile block as tab-indented XML. It has a FootingPiles root with a Version
        ''' attribute taken from ModMain.MyVersion and one child per pile, each written by the pile
        ''' itself.
        ''' </summary>
        Public Function writeFootingPilesXMLString() As String
            Dim sMemberPilesXMLString As New System.Text.StringBuilder
            Try
                Dim xmlSettings As New System.Xml.XmlWriterSettings
                xmlSettings.Indent = True
                xmlSettings.IndentChars = vbTab
                xmlSettings.Encoding = New System.Text.UTF8Encoding
                Dim sW As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sMemberPilesXMLString, xmlSettings)
                sW.WriteStartElement("FootingPiles")
                sW.WriteAttributeString("Version", CStr(ModMain.MyVersion))
                For I As Integer = 0 To Me.Piles.Count - 1
                    Me.Piles(I).WriteToXML(sW)
                Next I
                sW.WriteEndElement()
                sW.Flush()
                ' Close flushes the writer into the StringBuilder before ToString reads it.
                sW.Close()
            Catch ex As Exception
                ' Any failure yields an empty string, which FootingToString still writes between
                ' the space line and the dagger line.
                Return ""
            End Try
            Return sMemberPilesXMLString.ToString
        End Function

        ''' <summary>
        ''' Rebuilds Piles from text produced by writeFootingPilesXMLString and returns True on
        ''' success. Piles is cleared before the loop, so if an exception occurs partway, the piles
        ''' added so far remain and the function returns False.
        ''' </summary>
        Public Function readXMLString(ByRef xml As String) As Boolean
            Try
                Dim stringReader As New System.IO.StringReader(xml)
                Dim Rdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(stringReader)
                Dim xmlDocument = New Xml.XmlDocument
                xmlDocument.Load(Rdr)
                ' The XPath matches only a root element named FootingPiles, so the outer loop runs
                ' at most once.
                Dim nodeList1 As System.Xml.XmlNodeList = xmlDocument.SelectNodes("/FootingPiles")
                Dim W As FootingPile
                Piles.Clear()
                For Each kid_node As System.Xml.XmlNode In nodeList1
                    Dim LN As String = kid_node.LocalName
                    Select Case LN
                        Case "FootingPiles"
                            For Each kid_node_b As System.Xml.XmlNode In kid_node.ChildNodes
                                Dim ln_b As String = kid_node_b.LocalName
                                Select Case ln_b
                                    ' Only FootingPile children are read; any other child element
                                    ' is skipped.
                                    Case "FootingPile"
                                        W = New FootingPile
                                        W.ReadFromXML(kid_node_b)
                                        Piles.Add(W)
                                End Select
                            Next
                    End Select
                Next
                ' The reader is closed only when parsing succeeds.
                Rdr.Close()

            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

    End Class 'Footing
End Module
