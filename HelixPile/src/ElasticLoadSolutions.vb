''' <summary>
''' Computes single Double values from a load magnitude, a load position and a field point, using
''' coordinate offsets, distances and constants read through BinaryResources.GetDouble and GetInt.
''' The Point_Load_* functions each evaluate one closed-form expression for a point load, returning
''' a GetDouble(8) default when the field point is rejected by a signed offset test. Rect_Load_Sz3D,
''' Rect_Load_Sx3D and Rect_Load_Sy3D place four corners around a centre and call the matching
''' *_Corner function once per corner with absolute offsets. They then sum the corner values with
''' weights picked from where the field point lies against the rectangle edges. No fields are
''' declared, and every ByRef parameter is only read, so callers' variables are never changed.
''' </summary>
Module ElasticLoadSolutions
    ''' <summary>
    ''' Holds only Shared functions, so each result depends on its arguments and the BinaryResources
    ''' lookups alone; a GetDouble index read here is shared by many expressions, so changing one
    ''' table entry changes all of them.
    ''' </summary>
    Public Class StressSolutions
#Region "GeoTechnical"
        ''' <summary>
        ''' Depth here is z - zp and the horizontal offsets come from x against xp and y against yp,
        ''' a different axis order from the Mindlin functions below.
        ''' </summary>
        Public Shared Function Point_Load_Boussinesq_Sz_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, ByRef v As Double) As Double
            Dim result, dx, dy As Double, r, z1 As Double
            ' This default is what comes back for every rejected point, and the same GetDouble(8)
            ' value is the depth threshold and the r test below.
            result = BinaryResources.GetDouble(8)
            ' Absolute offsets make r the same for field points mirrored across xp or yp.
            dx = Math.Abs(xp - x)
            dy = Math.Abs(yp - y)
            ' Depth stays signed so the test below can reject points lying on one side of zp.
            z1 = z - zp
            If z1 >= BinaryResources.GetDouble(8) Then
                ' The inner square root combines the two horizontal offsets, and that radius and
                ' z1 are each raised to GetDouble(11) under the outer square root.
                r = Math.Sqrt(Math.Pow(Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11))), BinaryResources.GetDouble(11)) + Math.Pow(z1, BinaryResources.GetDouble(11)))
                ' Double division never throws, so without this check a denominator built from r
                ' could yield Infinity or NaN instead of the default.
                If r <> BinaryResources.GetDouble(8) Then
                    ' Q enters linearly, so doubling Q doubles the result for a fixed geometry.
                    result = BinaryResources.GetDouble(43) * Q * Math.Pow(z1, BinaryResources.GetDouble(43)) / (BinaryResources.GetDouble(397) * Math.Pow(r, BinaryResources.GetDouble(60)))
                End If
            End If
            Return result
        End Function
        ''' <summary>
        ''' Depth is x - xp here, with the horizontal offsets taken from y against yp and z against
        ''' zp; u affects the result only through z2 and k.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Sz_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, v As Double, ByRef theta As Double) As Double
            Dim result As Double
            Dim dx As Double
            Dim dy As Double
            Dim z1 As Double
            Dim z2 As Double
            Dim k As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r3 As Double
            Dim r4 As Double
            result = BinaryResources.GetDouble(8)
            ' If anything inside throws, the Catch discards it and result is returned as it stood,
            ' which is the default because only the final statement assigns it; Math.Pow,
            ' Math.Sqrt and Double division return NaN or Infinity rather than throwing.
            Try
                dx = Math.Abs(yp - y)
                dy = Math.Abs(z - zp)
                ' z1 is signed so the first early return can reject points on one side of xp.
                z1 = x - xp
                ' With K = GetDouble(11), z2 = (xp - u) + K*z1; for xp = 5, u = 2 it is 3 + K*z1.
                z2 = xp - u + BinaryResources.GetDouble(11) * z1
                ' Subtracting K*z1 back makes k equal xp - u algebraically, independent of the
                ' field point's x; in the example k = 3.
                k = z2 - BinaryResources.GetDouble(11) * z1
                If z1 < BinaryResources.GetDouble(8) Then Return result
                ' This test uses the shifted value, so a point that passes the z1 test is still
                ' rejected when xp - u is negative enough to outweigh K*z1.
                If z2 < BinaryResources.GetDouble(8) Then Return result
                r1 = Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11)))
                r2 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2, BinaryResources.GetDouble(11)))
                ' r3 pairs the horizontal radius r1 with k and r4 pairs it with z2 + z1; the
                ' expression below divides by powers of both.
                r3 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(k, BinaryResources.GetDouble(11)))
                r4 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2 + z1, BinaryResources.GetDouble(11)))
                ' The prefactor is -Q over GetDouble(483)*(GetDouble(9) - v), and v also enters
                ' two terms of the bracket, so the result varies with v even for fixed geometry.
                result = (-(Q / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - v)))) * (
            (-(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * (z2 - z1) / Math.Pow(r3, BinaryResources.GetDouble(43))) +
            ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * (z2 - z1) / Math.Pow(r4, BinaryResources.GetDouble(11))) -
            (BinaryResources.GetDouble(43) * (Math.Pow(z2 - z1, BinaryResources.GetDouble(43))) / Math.Pow(r3, BinaryResources.GetDouble(60))) -
            (((BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * z2 * (Math.Pow(z2 + z1, BinaryResources.GetDouble(11)))) - (BinaryResources.GetDouble(43) * z1 * (z2 + z1) * (BinaryResources.GetDouble(60) * z2 - z1))) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) -
        (BinaryResources.GetDouble(195) * z1 * z2 * Math.Pow(z2 + z1, BinaryResources.GetDouble(43)) / Math.Pow(r4, BinaryResources.GetDouble(94)))
            )
            Catch ex As Exception
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Builds Sxx and Syy, two expressions that differ only in using dx or dy, and blends them
        ''' by the angle theta; offsets, early returns and Try handling follow
        ''' Point_Load_Mindlin_Sz_3D.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Sx_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, v As Double, ByRef theta As Double) As Double
            Dim result As Double
            Dim dx As Double
            Dim dy As Double, z1 As Double
            Dim z2 As Double
            Dim k As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r4 As Double
            Dim Sxx As Double
            result = BinaryResources.GetDouble(8)
            Try
                dx = Math.Abs(yp - y)
                dy = Math.Abs(z - zp)
                z1 = x - xp
                z2 = xp - u + BinaryResources.GetDouble(11) * z1
                k = z2 - BinaryResources.GetDouble(11) * z1
                If z1 < BinaryResources.GetDouble(8) Then Return result
                If z2 < BinaryResources.GetDouble(8) Then Return result
                r1 = Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11)))
                ' r2 must be computed here, before z2 is reassigned below; moving that
                ' reassignment earlier would change r2 and every term that divides by it.
                r2 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2, BinaryResources.GetDouble(11)))
                ' In this function r4 pairs r1 with k, the pairing held by r3 in the other Mindlin
                ' functions, so the names mean different things across them.
                r4 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(k, BinaryResources.GetDouble(11)))
                ' From here z2 is the original z2 minus z1; for an original z2 = 7 and z1 = 2, z2
                ' becomes 5, z2 - z1 is 3 and z2 + z1 is 7, the original z2.
                z2 = z2 - z1
                ' The prefactor uses GetDouble(9) - GetDouble(11)*v rather than the GetDouble(9) -
                ' v of the other Mindlin functions, and dx enters only as dx raised to
                ' GetDouble(11).
                Sxx = (-(Q / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v)))) * (
        ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * (z2 - z1) / Math.Pow(r4, BinaryResources.GetDouble(43))) -
        (BinaryResources.GetDouble(43) * (Math.Pow(dx, BinaryResources.GetDouble(11))) * (z2 - z1) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) +
        ((BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * v) * ((BinaryResources.GetDouble(43) * (z2 - z1)) - (BinaryResources.GetDouble(15) * v * (z2 + z1))) / (Math.Pow(r2, BinaryResources.GetDouble(43)))) -
        ((
        (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * (Math.Pow(dx, BinaryResources.GetDouble(11))) * (z2 - z1)) -
        (BinaryResources.GetDouble(92) * z1 * (z2 + z1) * (((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * z2) - (BinaryResources.GetDouble(11) * v * z1)))) / Math.Pow(r2, BinaryResources.GetDouble(60))) -
        (BinaryResources.GetDouble(195) * z1 * (Math.Pow(dx, BinaryResources.GetDouble(11))) * z2 * (z2 + z1) / Math.Pow(r2, BinaryResources.GetDouble(94))) -
        (BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - v) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / (r2 * (r2 + z2 + z1)) * (BinaryResources.GetDouble(9) - ((Math.Pow(dx, BinaryResources.GetDouble(11))) / (r2 * (r2 + z2 + z1))) - ((Math.Pow(dx, BinaryResources.GetDouble(11))) / (Math.Pow(r2, BinaryResources.GetDouble(11))))))
        )
                Dim Syy As Double
                ' Term for term this is the Sxx expression with dy in place of dx, using the same
                ' reassigned z2, so any edit to one must be mirrored in the other.
                Syy = (-(Q / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v)))) * (
                ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * (z2 - z1) / Math.Pow(r4, BinaryResources.GetDouble(43))) -
                (BinaryResources.GetDouble(43) * (Math.Pow(dy, BinaryResources.GetDouble(11))) * (z2 - z1) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) +
                ((BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * v) * ((BinaryResources.GetDouble(43) * (z2 - z1)) - (BinaryResources.GetDouble(15) * v * (z2 + z1))) / (Math.Pow(r2, BinaryResources.GetDouble(43)))) -
                ((
                (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * (Math.Pow(dy, BinaryResources.GetDouble(11))) * (z2 - z1)) -
                (BinaryResources.GetDouble(92) * z1 * (z2 + z1) * (((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) * z2) - (BinaryResources.GetDouble(11) * v * z1)))) / Math.Pow(r2, BinaryResources.GetDouble(60))) -
                (BinaryResources.GetDouble(195) * z1 * (Math.Pow(dy, BinaryResources.GetDouble(11))) * z2 * (z2 + z1) / Math.Pow(r2, BinaryResources.GetDouble(94))) -
                (BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - v) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / (r2 * (r2 + z2 + z1)) * (BinaryResources.GetDouble(9) - ((Math.Pow(dy, BinaryResources.GetDouble(11))) / (r2 * (r2 + z2 + z1))) - ((Math.Pow(dy, BinaryResources.GetDouble(11))) / (Math.Pow(r2, BinaryResources.GetDouble(11))))))
                )
                ' theta goes to Math.Cos and Math.Sin, so it is in radians; theta = 0 returns Sxx,
                ' and theta = Math.PI / 2 returns Syy plus about 6e-17 times Sxx.
                result = (Sxx * (Math.Cos(theta)) + Syy * (Math.Sin(theta)))
            Catch ex As Exception
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Same offsets, rejection tests and Try handling as Point_Load_Mindlin_Sz_3D, with the
        ''' prefactor scaled by dy; because dy is absolute, the sign does not flip when the point
        ''' crosses zp.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Tyz_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, v As Double, ByRef theta As Double) As Double
            Dim result, dx, dy, z1, z2, k, r1, r2, r3, r4 As Double
            result = BinaryResources.GetDouble(8)
            Try
                ' dx comes from the y offset and dy from the z offset, as in the other Mindlin
                ' functions.
                dx = Math.Abs(yp - y)
                dy = Math.Abs(z - zp)
                z1 = x - xp
                z2 = xp - u + BinaryResources.GetDouble(11) * z1
                k = z2 - BinaryResources.GetDouble(11) * z1
                If z1 < BinaryResources.GetDouble(8) Then Return result
                If z2 < BinaryResources.GetDouble(8) Then Return result
                r1 = Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11)))
                r2 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2, BinaryResources.GetDouble(11)))
                r3 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(k, BinaryResources.GetDouble(11)))
                r4 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2 + z1, BinaryResources.GetDouble(11)))
                ' This bracket is identical to the one in Point_Load_Mindlin_Tzx_3D, so for the
                ' same inputs the two results differ only by the dy versus dx factor; with dx = 2
                ' and dy = 1, this result is half of Tzx's.
                result = (-(Q * dy / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - v)))) * (
            (-(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / Math.Pow(r3, BinaryResources.GetDouble(43))) +
            ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / Math.Pow(r4, BinaryResources.GetDouble(11))) -
            (BinaryResources.GetDouble(43) * Math.Pow(z2 - z1, BinaryResources.GetDouble(11)) / (Math.Pow(r3, BinaryResources.GetDouble(60)))) -
            ((BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * z2 * (z2 + z1) -
            (BinaryResources.GetDouble(43) * z1 * (z2 + z1))) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) -
        (BinaryResources.GetDouble(195) * z1 * z2 * Math.Pow(z2 + z1, BinaryResources.GetDouble(11)) / (Math.Pow(r4, BinaryResources.GetDouble(94))))
            )
            Catch ex As Exception
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Multiplies the bracket it shares with Point_Load_Mindlin_Tyz_3D by Q*dx instead of Q*dy.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Tzx_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, v As Double, ByRef theta As Double) As Double
            Dim result As Double
            Dim dx As Double
            Dim dy As Double
            Dim z1 As Double
            Dim z2 As Double
            Dim k As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r3 As Double
            Dim r4 As Double
            result = BinaryResources.GetDouble(8)
            Try
                ' dx is |yp - y|, so the factor in this prefactor comes from the y offset.
                dx = Math.Abs(yp - y)
                dy = Math.Abs(z - zp)
                z1 = x - xp
                z2 = xp - u + BinaryResources.GetDouble(11) * z1
                k = z2 - BinaryResources.GetDouble(11) * z1
                If z1 < BinaryResources.GetDouble(8) Then Return result
                If z2 < BinaryResources.GetDouble(8) Then Return result
                r1 = Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11)))
                r2 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2, BinaryResources.GetDouble(11)))
                r3 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(k, BinaryResources.GetDouble(11)))
                r4 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2 + z1, BinaryResources.GetDouble(11)))
                result = (-(Q * dx / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - v)))) * (
            (-(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / Math.Pow(r3, BinaryResources.GetDouble(43))) +
            ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) / Math.Pow(r4, BinaryResources.GetDouble(11))) -
            (BinaryResources.GetDouble(43) * Math.Pow(z2 - z1, BinaryResources.GetDouble(11)) / (Math.Pow(r3, BinaryResources.GetDouble(60)))) -
            ((BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * z2 * (z2 + z1) -
            (BinaryResources.GetDouble(43) * z1 * (z2 + z1))) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) -
        (BinaryResources.GetDouble(195) * z1 * z2 * Math.Pow(z2 + z1, BinaryResources.GetDouble(11)) / (Math.Pow(r4, BinaryResources.GetDouble(94))))
            )
            Catch ex As Exception
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Scales its bracket by Q*dx*dy, so a field point sharing y with yp or z with zp gives
        ''' zero whenever the bracket is finite.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Txy_3D _
        (ByRef Q As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef xp As Double, ByRef yp As Double, ByRef zp As Double,
         ByRef u As Double, v As Double, ByRef theta As Double) As Double
            Dim result As Double
            Dim dx As Double
            Dim dy As Double
            Dim z1 As Double
            Dim z2 As Double
            Dim k As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r3 As Double
            Dim r4 As Double
            result = BinaryResources.GetDouble(8)
            Try
                dx = Math.Abs(yp - y)
                dy = Math.Abs(z - zp)
                z1 = x - xp
                z2 = xp - u + BinaryResources.GetDouble(11) * z1
                k = z2 - BinaryResources.GetDouble(11) * z1
                If z1 < BinaryResources.GetDouble(8) Then Return result
                If z2 < BinaryResources.GetDouble(8) Then Return result
                r1 = Math.Sqrt(Math.Pow(dx, BinaryResources.GetDouble(11)) + Math.Pow(dy, BinaryResources.GetDouble(11)))
                r2 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2, BinaryResources.GetDouble(11)))
                r3 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(k, BinaryResources.GetDouble(11)))
                r4 = Math.Sqrt(Math.Pow(r1, BinaryResources.GetDouble(11)) + Math.Pow(z2 + z1, BinaryResources.GetDouble(11)))
                ' This bracket differs from the other Mindlin functions: it has a GetDouble(399)
                ' term over r3, and a term with GetDouble(9)/(r4 + z2 + z1) + GetDouble(9)/r4
                ' divided by r4 raised to GetDouble(11) times (r4 + z2 + z1).
                result = -(Q * dx * dy / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - v))) * (
            (BinaryResources.GetDouble(399) * (z2 - z1) / Math.Pow(r3, BinaryResources.GetDouble(60))) -
            (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * v) * (z2 - z1) / (Math.Pow(r4, BinaryResources.GetDouble(60)))) +
            BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - v) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * v) *
            ((BinaryResources.GetDouble(9) / (r4 + z2 + z1)) + BinaryResources.GetDouble(9) / r4) / (Math.Pow(r4, BinaryResources.GetDouble(11)) * (r4 + z2 + z1)) -
            (BinaryResources.GetDouble(195) * z1 * z2 * (z2 + z1) / Math.Pow(r4, BinaryResources.GetDouble(94)))
            )
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Rect_Load_Sz3D passes the outer bb as a, then the absolute offsets of the field point
        ''' from a corner's arr_y and arr_x edges as bb and c; the result is linear in p.
        ''' </summary>
        Public Shared Function Rect_Load_Sz3D_Corner _
        (ByRef p As Double, ByRef a As Double, ByRef bb As Double, ByRef c As Double) As Double
            Dim result, amnt_a, r2, r3 As Double
            ' amnt_a pairs c with a, r2 pairs bb with a, and r3 combines all three, each as a
            ' square root of GetDouble(11) powers.
            amnt_a = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            r2 = Math.Sqrt(Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            r3 = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            ' a is a divisor in the Atan argument: with a = 0 and c*bb > 0 the argument is
            ' positive infinity, Math.Atan returns π/2 and the second term becomes zero, while
            ' with c*bb also zero the argument and the result are NaN.
            result = (p / BinaryResources.GetDouble(397)) * (Math.Atan(c * bb / (a * r3)) + (c * bb * a / r3) * ((BinaryResources.GetDouble(9) / Math.Pow(amnt_a, BinaryResources.GetDouble(11))) + (BinaryResources.GetDouble(9) / Math.Pow(r2, BinaryResources.GetDouble(11)))))
            Return result
        End Function
        ''' <summary>
        ''' Keeps the Atan term of the Sz corner but subtracts c*bb*a over amnt_a raised to
        ''' GetDouble(11) times r3, using the c-with-a pairing.
        ''' </summary>
        Public Shared Function Rect_Load_Sx3D_Corner _
        (ByRef p As Double, ByRef a As Double, ByRef bb As Double, ByRef c As Double) As Double
            Dim result As Double
            Dim amnt_a As Double
            Dim amnt_b As Double
            Dim r3 As Double
            amnt_a = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            amnt_b = Math.Sqrt(Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            r3 = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            ' The same a = 0 behaviour as Rect_Load_Sz3D_Corner applies to the Atan argument here.
            result = (p / BinaryResources.GetDouble(397)) * (Math.Atan(c * bb / (a * r3)) - (c * bb * a / (Math.Pow(amnt_a, BinaryResources.GetDouble(11)) * r3)))
            Return result
        End Function
        ''' <summary>
        ''' Differs from Rect_Load_Sx3D_Corner only by dividing by amnt_b, the bb-with-a pairing,
        ''' and r3 and the Atan term are symmetric in bb and c. So Rect_Load_Sy3D_Corner(p, a, bb,
        ''' c) equals Rect_Load_Sx3D_Corner(p, a, c, bb).
        ''' </summary>
        Public Shared Function Rect_Load_Sy3D_Corner _
        (ByRef p As Double, ByRef a As Double, ByRef bb As Double, ByRef c As Double) As Double
            Dim result As Double
            Dim amnt_a As Double
            Dim amnt_b As Double
            Dim r3 As Double
            amnt_a = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            amnt_b = Math.Sqrt(Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            r3 = Math.Sqrt(Math.Pow(c, BinaryResources.GetDouble(11)) + Math.Pow(bb, BinaryResources.GetDouble(11)) + Math.Pow(a, BinaryResources.GetDouble(11)))
            result = (p / BinaryResources.GetDouble(397)) * (Math.Atan(c * bb / (a * r3)) - (c * bb * a / (Math.Pow(amnt_b, BinaryResources.GetDouble(11)) * r3)))
            Return result
        End Function
        ''' <summary>
        ''' The rectangle is centred on (y, x), with a spread across the arr_x edges and c across
        ''' the arr_y edges; the field point is (z, v), and bb goes unchanged to each corner call.
        ''' </summary>
        Public Shared Function Rect_Load_Sz3D _
        (ByRef Q As Double, ByRef bb As Double, ByRef a As Double, ByRef c As Double, ByRef y As Double, ByRef x As Double, ByRef z As Double, ByRef v As Double) As Double
            ' Each array has GetInt(15) slots, and every GetInt index used below must fall inside
            ' that range.
            Dim arr_x(BinaryResources.GetInt(15) - 1) As Double
            Dim arr_y(BinaryResources.GetInt(15) - 1) As Double
            ' With K = GetDouble(11), the slot at GetInt(1) pairs y - a/K with x + c/K and
            ' GetInt(0) pairs y + a/K with x + c/K. GetInt(3) pairs y + a/K with x - c/K, and
            ' GetInt(2) pairs y - a/K with x - c/K.
            arr_x(BinaryResources.GetInt(1)) = y - a / BinaryResources.GetDouble(11)
            arr_x(BinaryResources.GetInt(0)) = y + a / BinaryResources.GetDouble(11)
            ' These copies read slots assigned just above, so they must stay after those
            ' assignments.
            arr_x(BinaryResources.GetInt(3)) = arr_x(BinaryResources.GetInt(0))
            arr_x(BinaryResources.GetInt(2)) = arr_x(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(1)) = x + c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(0)) = arr_y(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(3)) = x - c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(2)) = arr_y(BinaryResources.GetInt(3))
            Dim arr_Q(BinaryResources.GetInt(15) - 1) As Double
            Dim FL(BinaryResources.GetInt(15) - 1) As Double
            ' Only the slots from GetInt(1) to GetInt(2) get a corner value and the GetDouble(9)
            ' starting weight, and the final sum reads the same range.
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                ' Absolute offsets give each corner call non-negative lengths whichever side of an
                ' edge the field point is on.
                arr_Q(i) = Rect_Load_Sz3D_Corner(Q, bb, Math.Abs(v - arr_y(i)), Math.Abs(z - arr_x(i)))
                FL(i) = BinaryResources.GetDouble(9)
            Next
            ' Corner starts from GetInt(0) <> 0 and becomes GetInt(1) <> 0 only when both halves
            ' of the test pass; each If(cond, 0, 1) gives 0 when its comparison holds and 1 when
            ' it fails, and that is compared with GetInt(1).
            Dim Corner As Boolean = BinaryResources.GetInt(0) <> 0
            ' Plain And evaluates both comparisons within each half, while AndAlso skips the v
            ' half whenever the z half fails.
            If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) AndAlso (If(v <= arr_y(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(v >= arr_y(BinaryResources.GetInt(3)), 0, 1) = BinaryResources.GetInt(1)) Then
                Corner = BinaryResources.GetInt(1) <> 0
            End If
            ' Every branch below sets two FL slots to GetDouble(3) and leaves the rest at
            ' GetDouble(9).
            If Corner Then
                ' This is the same z comparison that setting Corner requires, and here the chosen
                ' pair shares an arr_y edge: the x + c/K slots when v > arr_y(GetInt(1)),
                ' otherwise the x - c/K slots.
                If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                ElseIf z > arr_x(BinaryResources.GetInt(0)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    End If
                Else
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                End If
            End If
            Dim result As Double = BinaryResources.GetDouble(8)

            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                ' Each corner value is multiplied by its weight, so a GetDouble(3) weight alters
                ' that corner's share of the sum.
                result += arr_Q(i) * FL(i)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Uses the corner layout and weight table of Rect_Load_Sz3D but calls
        ''' Rect_Load_Sx3D_Corner, and can divide the sum when Average_On is set; the three weight
        ''' tables must be kept in step.
        ''' </summary>
        Public Shared Function Rect_Load_Sx3D _
          (ByRef Q As Double, ByRef bb As Double, ByRef a As Double, ByRef c As Double, ByRef y As Double, ByRef x As Double, ByRef z As Double, ByRef v As Double, Average_On As Boolean) As Double
            Dim arr_x(BinaryResources.GetInt(15) - 1) As Double
            Dim arr_y(BinaryResources.GetInt(15) - 1) As Double
            arr_x(BinaryResources.GetInt(1)) = y - a / BinaryResources.GetDouble(11)
            arr_x(BinaryResources.GetInt(0)) = y + a / BinaryResources.GetDouble(11)
            arr_x(BinaryResources.GetInt(3)) = arr_x(BinaryResources.GetInt(0))
            arr_x(BinaryResources.GetInt(2)) = arr_x(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(1)) = x + c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(0)) = arr_y(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(3)) = x - c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(2)) = arr_y(BinaryResources.GetInt(3))
            Dim arr_Q(BinaryResources.GetInt(15) - 1) As Double
            Dim FL(BinaryResources.GetInt(15) - 1) As Double
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                ' Arguments map exactly as in Rect_Load_Sz3D: the outer bb, the arr_y offset, then
                ' the arr_x offset.
                arr_Q(i) = Rect_Load_Sx3D_Corner(Q, bb, Math.Abs(v - arr_y(i)), Math.Abs(z - arr_x(i)))
                FL(i) = BinaryResources.GetDouble(9)
            Next
            Dim Corner As Boolean = BinaryResources.GetInt(0) <> 0
            If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) AndAlso (If(v <= arr_y(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(v >= arr_y(BinaryResources.GetInt(3)), 0, 1) = BinaryResources.GetInt(1)) Then
                Corner = BinaryResources.GetInt(1) <> 0
            End If
            If Corner Then
                If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                ElseIf z > arr_x(BinaryResources.GetInt(0)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    End If
                Else
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                End If
            End If
            Dim result As Double = BinaryResources.GetDouble(8)

            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                result += arr_Q(i) * FL(i)
            Next
            ' The division by GetDouble(15) happens only when Average_On is True and the 1/0 form
            ' of Corner equals GetInt(1); Rect_Load_Sz3D has no such step.
            If Average_On And If(Corner, 1, 0) = BinaryResources.GetInt(1) Then result /= BinaryResources.GetDouble(15)
            Return result
        End Function
        ''' <summary>
        ''' Same as Rect_Load_Sx3D, averaging included, but each corner uses Rect_Load_Sy3D_Corner,
        ''' which equals the Sx corner with its last two lengths swapped.
        ''' </summary>
        Public Shared Function Rect_Load_Sy3D _
        (ByRef Q As Double, ByRef bb As Double, ByRef a As Double, ByRef c As Double, ByRef y As Double, ByRef x As Double, ByRef z As Double, ByRef v As Double, Average_On As Boolean) As Double
            Dim arr_x(BinaryResources.GetInt(15) - 1) As Double
            Dim arr_y(BinaryResources.GetInt(15) - 1) As Double
            arr_x(BinaryResources.GetInt(1)) = y - a / BinaryResources.GetDouble(11)
            arr_x(BinaryResources.GetInt(0)) = y + a / BinaryResources.GetDouble(11)
            arr_x(BinaryResources.GetInt(3)) = arr_x(BinaryResources.GetInt(0))
            arr_x(BinaryResources.GetInt(2)) = arr_x(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(1)) = x + c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(0)) = arr_y(BinaryResources.GetInt(1))
            arr_y(BinaryResources.GetInt(3)) = x - c / BinaryResources.GetDouble(11)
            arr_y(BinaryResources.GetInt(2)) = arr_y(BinaryResources.GetInt(3))
            Dim arr_Q(BinaryResources.GetInt(15) - 1) As Double
            Dim FL(BinaryResources.GetInt(15) - 1) As Double
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                ' The arr_y and arr_x offsets go in the same argument positions as for the Sx
                ' corner, so the swap between the two corner formulas happens inside them, not
                ' here.
                arr_Q(i) = Rect_Load_Sy3D_Corner(Q, bb, Math.Abs(v - arr_y(i)), Math.Abs(z - arr_x(i)))
                FL(i) = BinaryResources.GetDouble(9)
            Next
            Dim Corner As Boolean = BinaryResources.GetInt(0) <> 0
            If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) AndAlso (If(v <= arr_y(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(v >= arr_y(BinaryResources.GetInt(3)), 0, 1) = BinaryResources.GetInt(1)) Then
                Corner = BinaryResources.GetInt(1) <> 0
            End If
            If Corner Then
                If (If(z >= arr_x(BinaryResources.GetInt(1)), 0, 1) = BinaryResources.GetInt(1) And If(z <= arr_x(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                ElseIf z > arr_x(BinaryResources.GetInt(0)) Then
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    End If
                Else
                    If v > arr_y(BinaryResources.GetInt(1)) Then
                        FL(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    ElseIf v < arr_y(BinaryResources.GetInt(3)) Then
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(3)
                    Else
                        FL(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        FL(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(3)
                    End If
                End If
            End If
            Dim result As Double = BinaryResources.GetDouble(8)

            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                result += arr_Q(i) * FL(i)
            Next
            ' Plain And evaluates If(Corner, 1, 0) even when Average_On is False, and this result
            ' has no side effects.
            If Average_On And If(Corner, 1, 0) = BinaryResources.GetInt(1) Then result /= BinaryResources.GetDouble(15)
            Return result
        End Function

#End Region
    End Class
End Module
