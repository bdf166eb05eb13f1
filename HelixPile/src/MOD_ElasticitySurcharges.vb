''' <summary>
''' Computes stresses in a linear elastic half-space caused by surface and buried surcharge loads,
''' all as shared functions with no shared state. Point loads use Boussinesq's surface solution or
''' Mindlin's solution for a load buried below the level zSur. Each Mindlin function repeats the
''' same geometry set-up and then sums its own set of terms. Uniform rectangular loads are solved at
''' the corner of a loaded rectangle. The Rect_Load_S?3D functions then call those corner functions
''' four times and add the results with signs to reach any plan point. Rejected geometry gives 0
''' rather than an error.
''' </summary>
Module MOD_ElasticitySurcharges

    Public Class ElasticityEquations

        '================= 3-D
        Public Shared Function Point_Load_Boussinesq_Sz_3D(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByRef v As Double, ByRef THETArad As Double) As Double

            'Vertical Stress Beneath a Load at Any Orientation(1979, Am.Soc.Civil Engrs.Geotechn.Engrg.Div.Specialty Conf., held at Univ.of Colorado., Boulder, Colo.
            Dim L1, L2, dDistance As Double
            Point_Load_Boussinesq_Sz_3D = 0
            ' Only horizontal distances are used, so the result is the same on every side of the
            ' load at a given radius.
            L1 = Math.Abs(xC - xL)
            L2 = Math.Abs(yL - yC)
            ' The vertical offset must not be negative, so zC must be at or below zL in z;
            ' otherwise the function returns the 0 set above.
            dDistance = zL - zC
            If dDistance < 0 Then
                Exit Function
            End If
            Dim Rc As Double
            ' Rc is the straight-line distance from load to point; the inner square root and
            ' square cancel and leave sqrt(L1^2 + L2^2 + dDistance^2).
            Rc = Math.Sqrt(Math.Sqrt(L1 ^ 2 + L2 ^ 2) ^ 2 + dDistance ^ 2)
            ' Rc is 0 only when the point coincides with the load, where the formula would divide
            ' by zero.
            If Rc = 0 Then
                Exit Function
            End If
            ' Example: Py=100, point 5 directly below the load gives dDistance=5 and Rc=5, so
            ' 3*100*125/(2*pi*3125) is about 1.91; v and THETArad do not enter the result.
            Point_Load_Boussinesq_Sz_3D = 3 * Py * dDistance ^ 3 / (2 * Math.PI * Rc ^ 5)

        End Function

        'Load Applied to the Solid Surface
        Public Shared Function Point_Load_Mindlin_Sz_3D(ByRef Py As Double, ByRef zSur As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            'Vertical stress
            'Applied load
            'Applied load,x and y same variables same as vertical stress, place the load at appropriate location.
            Dim L1, L2, dDistanceSol, dHigher, dLower, Rb, Rc, Regj As Double
            ' Any early Exit Function below returns this 0.
            Point_Load_Mindlin_Sz_3D = 0
            ' Double division by zero, for example a point on the load where Rb = 0, yields
            ' Infinity or NaN instead of throwing, so the Catch does not map that case to 0.
            Try
                L1 = Math.Abs(xC - xL)
                L2 = Math.Abs(yL - yC)
                ' dDistanceSol is the depth of the load below the surface level zSur; a load above
                ' the surface is rejected below.
                dDistanceSol = zSur - zL
                ' With c = dDistanceSol and point depth z = zSur - zC, dHigher equals z + c and
                ' dLower equals z - c; e.g. zSur=0, zL=-2, zC=-5 gives c=2, dHigher=7, dLower=3.
                dHigher = zL - zC + 2 * dDistanceSol
                dLower = dHigher - 2 * dDistanceSol
                If dDistanceSol < 0 Then
                    Exit Function
                End If
                ' Negative dHigher means the point sits above the surface by more than the load's
                ' depth, so 0 is returned.
                If dHigher < 0 Then
                    Exit Function
                End If
                ' Regj is the plan distance. Rb measures from the load using dLower, and Rc uses a
                ' vertical offset of dHigher + dDistanceSol (9 in the example above).
                Regj = Math.Sqrt(L1 ^ 2 + L2 ^ 2)
                Rb = Math.Sqrt(Regj ^ 2 + dLower ^ 2)
                Rc = Math.Sqrt(Regj ^ 2 + (dHigher + dDistanceSol) ^ 2)
                ' Every term in the sum is scaled by this common factor, which depends only on the
                ' load and Poisson's ratio; v = 1 would divide by zero.
                Dim dSigma_b As Double = -(Py) / (8 * Math.PI * (1 - v))
                Dim df_z1 As Double = -(1 - 2 * v) * (dHigher - dDistanceSol) / (Rb ^ 3)
                Dim df_z2 As Double = (1 - 2 * v) * (dHigher - dDistanceSol) / (Rc ^ 2)
                Dim df_z3 As Double = -3 * (dHigher - dDistanceSol) ^ 3 / (Rb ^ 5)
                Dim df_z4 As Double = -(3 * (3 - 4 * v) * dHigher * ((dHigher + dDistanceSol) ^ 2) - 3 * dDistanceSol * (dHigher + dDistanceSol) * (5 * dHigher - dDistanceSol)) / (Rc ^ 5)
                Dim df_z5 As Double = -30 * dDistanceSol * dHigher * (dHigher + dDistanceSol) ^ 3 / (Rc ^ 7)
                ' dHigher - dDistanceSol is the point depth z (5 in the example), so these terms
                ' mix z, z + c and z - c through Rb and Rc.
                Return dSigma_b * (df_z1 + df_z2 + df_z3 + df_z4 + df_z5)
            Catch ex As Exception
            End Try
            Exit Function
        End Function

        Public Shared Function Point_Load_Mindlin_Sx_3D(ByRef Py As Double, ByRef zSur As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            'Applied load
            'Applied load,x and y same variables same as vertical stress, place the load at appropriate location.
            Dim L1, L2, dDistanceSol, dHigher, dLower, Rb, Rc, Regj As Double
            Point_Load_Mindlin_Sx_3D = 0
            Try
                L1 = Math.Abs(xC - xL)
                L2 = Math.Abs(yL - yC)
                dDistanceSol = zSur - zL
                dHigher = zL - zC + 2 * dDistanceSol
                dLower = dHigher - 2 * dDistanceSol
                If dDistanceSol < 0 Then
                    Exit Function
                End If
                If dHigher < 0 Then
                    Exit Function
                End If
                Regj = Math.Sqrt(L1 ^ 2 + L2 ^ 2)
                ' From here dHigher holds zL - zC + dDistanceSol (5 in the earlier example, the
                ' point depth), so Rc is built from 7 and every dHigher - dDistanceSol term below
                ' equals dLower (3).
                dHigher = dHigher - dDistanceSol
                Rc = Math.Sqrt(Regj ^ 2 + (dHigher + dDistanceSol) ^ 2)
                Rb = Math.Sqrt(Regj ^ 2 + dLower ^ 2)
                Dim dSigma_b As Double = -(Py) / (8 * Math.PI * (1 - v))
                ' The x terms use the plan offset L1, and the matching y terms use L2; both sets
                ' share Rb, Rc and the scaling factor.
                Dim df_x1 As Double = (1 - 2 * v) * (dHigher - dDistanceSol) / (Rb ^ 3)
                Dim df_x2 As Double = -3 * (L1) ^ 2 * (dHigher - dDistanceSol) / (Rb ^ 5)
                Dim df_x3 As Double = (1 + 2 * v) * (3 * (dHigher - dDistanceSol) - 4 * v * (dHigher + dDistanceSol)) / (Rc ^ 3)
                Dim df_x4 As Double = -(3 * (3 - 4 * v) * L1 ^ 2 * (dHigher - dDistanceSol) - 6 * dDistanceSol * (dHigher + dDistanceSol) * ((1 - 2 * v) * dHigher - 2 * v * dDistanceSol)) / (Rc ^ 5)
                Dim df_x5 As Double = -30 * dDistanceSol * L1 ^ 2 * dHigher * (dHigher + dDistanceSol) / (Rc ^ 7)
                ' This term divides by Rc + dHigher + dDistanceSol, which is positive whenever the
                ' point is not at the singular location.
                Dim df_x6 As Double = -4 * (1 - v) * (1 - 2 * v) / (Rc * (Rc + dHigher + dDistanceSol)) * (1 - L1 ^ 2 / (Rc * (Rc + dHigher + dDistanceSol)) - L1 ^ 2 / (Rc ^ 2))
                Dim dSigma_x As Double = dSigma_b * (df_x1 + df_x2 + df_x3 + df_x4 + df_x5 + df_x6)
                Dim df_y1 As Double = (1 - 2 * v) * (dHigher - dDistanceSol) / (Rb ^ 3)
                Dim df_y2 As Double = -3 * (L2) ^ 2 * (dHigher - dDistanceSol) / (Rb ^ 5)
                Dim df_y3 As Double = (1 + 2 * v) * (3 * (dHigher - dDistanceSol) - 4 * v * (dHigher + dDistanceSol)) / (Rc ^ 3)
                Dim df_y4 As Double = -(3 * (3 - 4 * v) * L2 ^ 2 * (dHigher - dDistanceSol) - 6 * dDistanceSol * (dHigher + dDistanceSol) * ((1 - 2 * v) * dHigher - 2 * v * dDistanceSol)) / (Rc ^ 5)
                Dim df_y5 As Double = -30 * dDistanceSol * L2 ^ 2 * dHigher * (dHigher + dDistanceSol) / (Rc ^ 7)
                Dim df_y6 As Double = -4 * (1 - v) * (1 - 2 * v) / (Rc * (Rc + dHigher + dDistanceSol)) * (1 - L2 ^ 2 / (Rc * (Rc + dHigher + dDistanceSol)) - L2 ^ 2 / (Rc ^ 2))
                Dim dSigma_y As Double = dSigma_b * (df_y1 + df_y2 + df_y3 + df_y4 + df_y5 + df_y6)
                ' THETArad weights the two horizontal stresses. 0 returns dSigma_x, pi/2 returns
                ' dSigma_y, and pi/4 gives 0.5 of each.
                Return dSigma_x * Math.Cos(THETArad) ^ 2 + dSigma_y * Math.Sin(THETArad) ^ 2
            Catch ex As Exception
            End Try
            Exit Function
        End Function

        Public Shared Function Point_Load_Mindlin_Tyz_3D(ByRef Py As Double, ByRef zSur As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            Dim L1, L2, dDistanceSol, dHigher, dLower, Rb, Rc, Regj As Double
            Point_Load_Mindlin_Tyz_3D = 0
            Try
                L1 = Math.Abs(xC - xL)
                L2 = Math.Abs(yL - yC)
                dDistanceSol = zSur - zL
                dHigher = zL - zC + 2 * dDistanceSol
                dLower = dHigher - 2 * dDistanceSol
                If dDistanceSol < 0 Then
                    Exit Function
                End If
                If dHigher < 0 Then
                    Exit Function
                End If
                Regj = Math.Sqrt(L1 ^ 2 + L2 ^ 2)
                Rb = Math.Sqrt(Regj ^ 2 + dLower ^ 2)
                Rc = Math.Sqrt(Regj ^ 2 + (dHigher + dDistanceSol) ^ 2)
                ' The shear scaling includes L2, an absolute value, so the sign of the result does
                ' not change when the point moves to the other side of the load in y; L2 = 0
                ' returns 0.
                Dim dSigma_b As Double = -(Py * L2) / (8 * Math.PI * (1 - v))
                Dim df_tyz1 As Double = -(1 - 2 * v) / (Rb ^ 3)
                Dim df_tyz2 As Double = (1 - 2 * v) / (Rc ^ 2)
                Dim df_tyz3 As Double = -3 * (dHigher - dDistanceSol) ^ 2 / (Rb ^ 5)
                Dim df_tyz4 As Double = -(3 * (3 - 4 * v) * dHigher * (dHigher + dDistanceSol) - 3 * dDistanceSol * (dHigher + dDistanceSol)) / (Rc ^ 5)
                Dim df_tyz5 As Double = -30 * dDistanceSol * dHigher * (dHigher + dDistanceSol) ^ 2 / (Rc ^ 7)
                Return dSigma_b * (df_tyz1 + df_tyz2 + df_tyz3 + df_tyz4 + df_tyz5)
            Catch ex As Exception
            End Try
            Exit Function
        End Function

        Public Shared Function Point_Load_Mindlin_Tzx_3D(ByRef Py As Double, ByRef zSur As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            Dim L1, L2, dDistanceSol, dHigher, dLower, Rb, Rc, Regj As Double
            Point_Load_Mindlin_Tzx_3D = 0
            Try
                L1 = Math.Abs(xC - xL)
                L2 = Math.Abs(yL - yC)
                dDistanceSol = zSur - zL
                dHigher = zL - zC + 2 * dDistanceSol
                dLower = dHigher - 2 * dDistanceSol
                If dDistanceSol < 0 Then
                    Exit Function
                End If
                If dHigher < 0 Then
                    Exit Function
                End If
                Regj = Math.Sqrt(L1 ^ 2 + L2 ^ 2)
                Rb = Math.Sqrt(Regj ^ 2 + dLower ^ 2)
                Rc = Math.Sqrt(Regj ^ 2 + (dHigher + dDistanceSol) ^ 2)
                ' Same terms as the y-z shear, but scaled by the absolute x offset L1, so points
                ' directly above or below the load in x give 0.
                Dim dSigma_b As Double = -(Py * L1) / (8 * Math.PI * (1 - v))
                Dim df_tzx1 As Double = -(1 - 2 * v) / (Rb ^ 3)
                Dim df_tzx2 As Double = (1 - 2 * v) / (Rc ^ 2)
                Dim df_tzx3 As Double = -3 * (dHigher - dDistanceSol) ^ 2 / (Rb ^ 5)
                Dim df_tzx4 As Double = -(3 * (3 - 4 * v) * dHigher * (dHigher + dDistanceSol) - 3 * dDistanceSol * (dHigher + dDistanceSol)) / (Rc ^ 5)
                Dim df_tzx5 As Double = -30 * dDistanceSol * dHigher * (dHigher + dDistanceSol) ^ 2 / (Rc ^ 7)
                Return dSigma_b * (df_tzx1 + df_tzx2 + df_tzx3 + df_tzx4 + df_tzx5)
            Catch ex As Exception
            End Try
            Exit Function
        End Function

        Public Shared Function Point_Load_Mindlin_Txy_3D(ByRef Py As Double, ByRef zSur As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            Dim L1, L2, dDistanceSol, dHigher, dLower, Rb, Rc, Regj As Double
            Point_Load_Mindlin_Txy_3D = 0
            Try
                L1 = Math.Abs(xC - xL)
                L2 = Math.Abs(yL - yC)
                dDistanceSol = zSur - zL
                dHigher = zL - zC + 2 * dDistanceSol
                dLower = dHigher - 2 * dDistanceSol
                If dDistanceSol < 0 Then
                    Exit Function
                End If
                If dHigher < 0 Then
                    Exit Function
                End If
                Regj = Math.Sqrt(L1 ^ 2 + L2 ^ 2)
                Rb = Math.Sqrt(Regj ^ 2 + dLower ^ 2)
                Rc = Math.Sqrt(Regj ^ 2 + (dHigher + dDistanceSol) ^ 2)
                ' Scaled by L1*L2, so any point aligned with the load along x or y gives 0, and
                ' the sign ignores which quadrant the point is in.
                Dim dSigma_b As Double = -(Py * L1 * L2) / (8 * Math.PI * (1 - v))
                Dim df_txy1 As Double = -3 * (dHigher - dDistanceSol) / (Rb ^ 5)
                Dim df_txy2 As Double = -3 * (3 - 4 * v) * (dHigher - dDistanceSol) / (Rc ^ 5)
                ' Both reciprocals depend only on Rc and the vertical offset, so this term does
                ' not change with the split between L1 and L2 at a fixed Regj.
                Dim df_txy3 As Double = 4 * (1 - v) * (1 - 2 * v) * (1 / (Rc + dHigher + dDistanceSol) + 1 / Rc) / (Rc ^ 2 * (Rc + dHigher + dDistanceSol))
                Dim df_txy4 As Double = -30 * dDistanceSol * dHigher * (dHigher + dDistanceSol) / (Rc ^ 7)
                Return dSigma_b * (df_txy1 + df_txy2 + df_txy3 + df_txy4)
            Catch ex As Exception
            End Try
            Exit Function
        End Function

        ' ---------------------------------------جدید
        Public Shared Function Rect_Load_Sz3D_Corner(ByRef p As Double, ByRef zDepth As Double, ByRef By As Double, ByRef Lx As Double) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            'Borderline incorrect result
            'Example result,P=100 kN/m2 ,Z=5,Lx=2,By=2,Result Sigma_z=6.04 KN
            Dim L_r As Double
            ' Works for a point beneath one corner of a Lx-by-By rectangle at depth zDepth; other
            ' points are handled by superposition in Rect_Load_Sz3D.
            Dim L_v As Double
            Dim Lsum, dSigma_Z As Double
            Dim df_z1, df_z2 As Double
            ' L_r and L_v are diagonals in the two vertical planes through the corner; Lsum is the
            ' full 3-D diagonal to the far corner.
            L_r = Math.Sqrt(Lx ^ 2 + zDepth ^ 2)
            L_v = Math.Sqrt(By ^ 2 + zDepth ^ 2)
            Lsum = Math.Sqrt(Lx ^ 2 + By ^ 2 + zDepth ^ 2)
            ' zDepth = 0 makes this argument divide by zero; with positive Lx and By, Atan of
            ' +Infinity gives pi/2, but a zero side gives 0/0 and NaN.
            df_z1 = Math.Atan(Lx * By / (zDepth * Lsum))
            ' For p=100, zDepth=5, Lx=By=2, the angle term is about 0.138 and this algebraic term
            ' about 0.240, giving roughly 6.02 after scaling.
            df_z2 = (Lx * By * zDepth / Lsum) * (1 / (L_r ^ 2) + 1 / (L_v ^ 2))
            ' A zero-width rectangle (Lx or By = 0) gives 0 at any positive depth, so points on an
            ' edge add nothing from that side.
            dSigma_Z = p / (2 * Math.PI) * (df_z1 + df_z2)
            Return dSigma_Z
        End Function
        Public Shared Function Rect_Load_Sx3D_Corner(ByRef p As Double, ByRef zDepth As Double, ByRef By As Double, ByRef Lx As Double) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            Dim L_r As Double
            Dim L_v As Double
            Dim Lsum, dSigma_x As Double
            Dim df_x1, df_x2 As Double
            L_r = Math.Sqrt(Lx ^ 2 + zDepth ^ 2)
            L_v = Math.Sqrt(By ^ 2 + zDepth ^ 2)
            Lsum = Math.Sqrt(Lx ^ 2 + By ^ 2 + zDepth ^ 2)
            df_x1 = Math.Atan(Lx * By / (zDepth * Lsum))
            ' Only L_r enters the x stress, so swapping Lx and By changes the result, unlike the
            ' vertical stress.
            df_x2 = (Lx * By * zDepth) / (L_r ^ 2 * Lsum)
            ' The same angle term as the vertical stress, minus rather than plus the algebraic
            ' part.
            dSigma_x = p / (2 * Math.PI) * (df_x1 - df_x2)
            Return dSigma_x
        End Function
        Public Shared Function Rect_Load_Sy3D_Corner(ByRef p As Double, ByRef zDepth As Double, ByRef By As Double, ByRef Lx As Double) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            Dim L_r As Double
            Dim L_v As Double
            Dim Lsum, dSigma_Y As Double
            Dim df_y1, df_y2 As Double
            L_r = Math.Sqrt(Lx ^ 2 + zDepth ^ 2)
            L_v = Math.Sqrt(By ^ 2 + zDepth ^ 2)
            Lsum = Math.Sqrt(Lx ^ 2 + By ^ 2 + zDepth ^ 2)
            df_y1 = Math.Atan(Lx * By / (zDepth * Lsum))
            ' Mirror of the x stress, with L_v in place of L_r.
            df_y2 = (Lx * By * zDepth) / (L_v ^ 2 * Lsum)
            dSigma_Y = p / (2 * Math.PI) * (df_y1 - df_y2)
            Return dSigma_Y
        End Function

        ''' <summary>
        ''' Gives vertical stress at plan point (x, y) under a Bx-by-By rectangle centred on (xCR,
        ''' yCR). It splits the problem into four rectangles that each have (x, y) at one corner.
        ''' </summary>
        Public Shared Function Rect_Load_Sz3D(ByRef p As Double, ByRef zDepth As Double, ByRef Bx As Double, ByRef By As Double, ByRef xCR As Double, ByRef yCR As Double, ByRef x As Double, ByRef y As Double) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            Dim X_tmp(3) As Double
            Dim y_tmp(3) As Double
            ' Corner order is 0 = left-top, 1 = right-top, 2 = right-bottom, 3 = left-bottom, with
            ' top meaning larger y. The sign table below relies on this order.
            X_tmp(0) = xCR - Bx / 2 '2
            X_tmp(1) = xCR + Bx / 2 '1
            X_tmp(2) = X_tmp(1) '0
            X_tmp(3) = X_tmp(0) '3

            y_tmp(0) = yCR + By / 2 '2 
            y_tmp(1) = y_tmp(0) '1
            y_tmp(2) = yCR - By / 2 '0
            y_tmp(3) = y_tmp(2) '3
            Dim Sigma_tmp(3) As Double
            Dim sign_tmp(3) As Double
            For kk = 0 To 3
                ' Each sub-rectangle runs from (x, y) to corner kk, so its sides are the absolute
                ' distances to that corner. Note that the y distance is passed as By and the x
                ' distance as Lx.
                Sigma_tmp(kk) = Rect_Load_Sz3D_Corner(p, zDepth, Math.Abs(y - y_tmp(kk)), Math.Abs(x - X_tmp(kk)))
                sign_tmp(kk) = 1
            Next
            Dim OptOut As Boolean = True
            ' Points on an edge count as inside; then all four sub-rectangles tile the loaded area
            ' and all signs stay +1.
            If ((x >= X_tmp(0)) And (x <= X_tmp(1))) AndAlso ((y <= y_tmp(0)) And (y >= y_tmp(2))) Then OptOut = False

            ' Outside, two sub-rectangles are subtracted so that the overlaps cancel and only the
            ' loaded area remains.
            If OptOut Then
                ' Point level with the rectangle in x: the two rectangles to the far-side corners
                ' form a strip Bx wide, and subtracting the two to the near-side corners leaves
                ' the footprint.
                If ((x >= X_tmp(0)) And (x <= X_tmp(1))) Then
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(1) = -1
                    Else
                        sign_tmp(2) = -1
                        sign_tmp(3) = -1
                    End If
                ElseIf x > X_tmp(1) Then

                    ' Diagonal case, inclusion-exclusion: add the largest rectangle (to the far
                    ' corner 3) and the smallest (to corner 1), and subtract the two mixed ones (0
                    ' and 2).
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    Else
                        sign_tmp(1) = -1
                        sign_tmp(2) = -1
                    End If

                Else
                    ' Point left of the rectangle: the same cases mirrored, so the near corners 0
                    ' and 3 now carry the minus sign when the point is level in y.
                    If y > y_tmp(0) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    Else
                        sign_tmp(0) = -1
                        sign_tmp(3) = -1
                    End If
                End If
            End If

            ' Example: Bx=4, By=2 centred on (0,0), point (5,0). Corners 0 and 3 give 7-by-1
            ' rectangles, and corners 1 and 2 give 3-by-1 rectangles that are subtracted. That
            ' leaves a 4-by-2 area.
            Dim sum As Double = 0
            For kk = 0 To 3
                sum = sum + Sigma_tmp(kk) * sign_tmp(kk)
            Next
            Return sum
        End Function
        ''' <summary>
        ''' Same superposition as Rect_Load_Sz3D using the x-stress corner formula.
        ''' OptConsiderConfining optionally reduces the value for points inside the footprint.
        ''' </summary>
        Public Shared Function Rect_Load_Sx3D(ByRef p As Double, ByRef zDepth As Double, ByRef Bx As Double, ByRef By As Double, ByRef xCR As Double, ByRef yCR As Double, ByRef x As Double, ByRef y As Double, ByVal OptConsiderConfining As Boolean) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            Dim X_tmp(3) As Double
            Dim y_tmp(3) As Double
            X_tmp(0) = xCR - Bx / 2 '2
            X_tmp(1) = xCR + Bx / 2 '1
            X_tmp(2) = X_tmp(1) '0
            X_tmp(3) = X_tmp(0) '3
            y_tmp(0) = yCR + By / 2 '2 
            y_tmp(1) = y_tmp(0) '1
            y_tmp(2) = yCR - By / 2 '0
            y_tmp(3) = y_tmp(2) '3
            Dim Sigma_tmp(3) As Double
            Dim sign_tmp(3) As Double
            For kk = 0 To 3
                ' Because the corner x stress is not symmetric in its two sides, the order of the
                ' two distances matters here.
                Sigma_tmp(kk) = Rect_Load_Sx3D_Corner(p, zDepth, Math.Abs(y - y_tmp(kk)), Math.Abs(x - X_tmp(kk)))
                sign_tmp(kk) = 1
            Next
            Dim OptOut As Boolean = True
            If ((x >= X_tmp(0)) And (x <= X_tmp(1))) AndAlso ((y <= y_tmp(0)) And (y >= y_tmp(2))) Then OptOut = False

            If OptOut Then
                If ((x >= X_tmp(0)) And (x <= X_tmp(1))) Then
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(1) = -1
                    Else
                        sign_tmp(2) = -1
                        sign_tmp(3) = -1
                    End If
                ElseIf x > X_tmp(1) Then
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    Else
                        sign_tmp(1) = -1
                        sign_tmp(2) = -1
                    End If
                Else
                    If y > y_tmp(0) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    Else
                        sign_tmp(0) = -1
                        sign_tmp(3) = -1
                    End If
                End If
            End If

            Dim sum As Double = 0
            For kk = 0 To 3
                sum = sum + Sigma_tmp(kk) * sign_tmp(kk)
            Next
            ' When OptConsiderConfining is set and the point is inside the footprint, the summed
            ' stress is quartered; for example a sum of 8 becomes 2. Points outside are unchanged.
            If OptConsiderConfining Then
                If Not OptOut Then
                    sum = sum / 4
                End If
            End If
            Return sum
        End Function
        ''' <summary>
        ''' Same superposition and confining option as Rect_Load_Sx3D, but built from the y-stress
        ''' corner formula.
        ''' </summary>
        Public Shared Function Rect_Load_Sy3D(ByRef p As Double, ByRef zDepth As Double, ByRef Bx As Double, ByRef By As Double, ByRef xCR As Double, ByRef yCR As Double, ByRef x As Double, ByRef y As Double, ByVal OptConsiderConfining As Boolean) As Double
            'Ref:Rock And Soil Mechaincs ,Timoshenko,1951
            Dim X_tmp(3) As Double
            Dim y_tmp(3) As Double
            X_tmp(0) = xCR - Bx / 2 '2
            X_tmp(1) = xCR + Bx / 2 '1
            X_tmp(2) = X_tmp(1) '0
            X_tmp(3) = X_tmp(0) '3
            y_tmp(0) = yCR + By / 2 '2 
            y_tmp(1) = y_tmp(0) '1
            y_tmp(2) = yCR - By / 2 '0
            y_tmp(3) = y_tmp(2) '3
            Dim Sigma_tmp(3) As Double
            Dim sign_tmp(3) As Double
            For kk = 0 To 3
                ' The y distance again goes in the By slot, which the y-stress corner formula
                ' pairs with zDepth in L_v.
                Sigma_tmp(kk) = Rect_Load_Sy3D_Corner(p, zDepth, Math.Abs(y - y_tmp(kk)), Math.Abs(x - X_tmp(kk)))
                sign_tmp(kk) = 1
            Next
            Dim OptOut As Boolean = True
            If ((x >= X_tmp(0)) And (x <= X_tmp(1))) AndAlso ((y <= y_tmp(0)) And (y >= y_tmp(2))) Then OptOut = False

            If OptOut Then
                If ((x >= X_tmp(0)) And (x <= X_tmp(1))) Then
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(1) = -1
                    Else
                        sign_tmp(2) = -1
                        sign_tmp(3) = -1
                    End If
                ElseIf x > X_tmp(1) Then
                    If y > y_tmp(0) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    Else
                        sign_tmp(1) = -1
                        sign_tmp(2) = -1
                    End If
                Else
                    If y > y_tmp(0) Then
                        sign_tmp(1) = -1
                        sign_tmp(3) = -1
                    ElseIf y < y_tmp(2) Then
                        sign_tmp(0) = -1
                        sign_tmp(2) = -1
                    Else
                        sign_tmp(0) = -1
                        sign_tmp(3) = -1
                    End If
                End If
            End If

            Dim sum As Double = 0
            For kk = 0 To 3
                sum = sum + Sigma_tmp(kk) * sign_tmp(kk)
            Next
            ' The inside-only quartering matches Rect_Load_Sx3D, so the two horizontal stresses
            ' stay consistent when OptConsiderConfining is set.
            If OptConsiderConfining Then
                If Not OptOut Then
                    sum = sum / 4
                End If
            End If
            Return sum
        End Function
    End Class

End Module
