''' <summary>
''' Turns footing and pile data into per-pile loads, pile-group interaction factors, footing bearing
''' capacity, and the stresses footings and their piles put on a wall.
''' Calculate_FootingStressesOnWall hands each footing to Calculate_FootingStressesOnWallBase, which
''' sends pile-free footings in the wall's zone to Calculate_FootingStressesOnWallNoPiles and
''' footings with piles to ConsiderFootingWithPilesOnWall. That routine walks the stored pile
''' results: changes in axial force become temporary footings fed back through the pile-free path,
''' changes in shear become horizontal point loads, and cap shear is spread along a cap edge. Stage
''' numbers are clamped to each footing's IsActive upper bound before use.
''' </summary>
Friend Module FootingPileAnalysis

    Public Class PileGroupLoadCalculator
        ''' <summary>
        ''' Builds a LoadGroup for footing a up to stage b. One load is added and its type set. Each
        ''' stage up to the smaller of b and the footing's last stage gets FZ as the average axial
        ''' load per pile, FX as the average lateral load per pile, and the footing's active flag.
        ''' Stages past the footing's last one repeat that stage's FZ and active flag, but get no
        ''' FX.
        ''' </summary>
        Public Function PassLoadsToLoadGroup(ByRef a As FootingModule.Footing, ByRef b As Integer, Optional c As Double = 1) As Loads.LoadGroup

            Dim d As New Loads.LoadGroup
            Dim f As Integer = a.IsActive.GetUpperBound(BinaryResources.GetInt(1))

            d.AddLoad(b)

            d.MyLoads(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(0)
            Dim g, h As Double
            For i = BinaryResources.GetInt(1) To Math.Min(b, f) Step BinaryResources.GetInt(0)
                g = CalculateAverageAxialPileLoad(a, i)
                h = CalculateAverageLateralLoad(a, i)
                d.MyLoads(BinaryResources.GetInt(1)).VAL(i).FZ = g
                d.MyLoads(BinaryResources.GetInt(1)).VAL(i).FX = h
                d.MyLoads(BinaryResources.GetInt(1)).VAL(i).IsActive = a.IsActive(i)
            Next

            If b > f Then
                For i = f + BinaryResources.GetInt(0) To b Step BinaryResources.GetInt(0)
                    ' FZ(f) reads the value the first loop stored for stage f, so that loop must
                    ' run first.
                    d.MyLoads(BinaryResources.GetInt(1)).VAL(i).FZ = d.MyLoads(BinaryResources.GetInt(1)).FZ(f)
                    d.MyLoads(BinaryResources.GetInt(1)).VAL(i).IsActive = a.IsActive(f)
                Next
            End If

            Return d

        End Function

        ''' <summary>
        ''' Returns one P-multiplier per stage for pile c of footing a, in ascending stage order, by
        ''' calling the per-stage routine with the same remaining arguments.
        ''' </summary>
        Public Function GenerateLateralInteractionListForFootingPilesAllStages(ByRef a As FootingModule.Footing, ByRef b As Integer, ByRef c As Integer, ByRef d As Double, ByRef e As Double, ByRef f As Double, ByRef g As Double, ByRef h As ProjectInfoHelper.ProjectInfo2, ByRef i As CountryLookup.ProjectModel) As List(Of Double)

            Dim j As New List(Of Double)
            For k = BinaryResources.GetInt(1) To b Step BinaryResources.GetInt(0)
                Dim l As Double = GenerateLateralInteractionFactorForFootingPilesAtStage(a, k, c, d, e, f, g, h, i)
                j.Add(l)
            Next

            Return j

        End Function

        ''' <summary>
        ''' Clamps the stage to the footing's last one. An inactive stage returns the same constant
        ''' that the pile-list routine starts from before subtracting any effect. Otherwise
        ''' FindAnglefromX gives the direction of ShearX and ShearY against a reference point whose
        ''' two coordinates are the same constant. That angle is passed in the pile list's
        ''' group-angle slot, so interaction is measured along the load direction, and d through i
        ''' each shift one slot right.
        ''' </summary>
        Public Function GenerateLateralInteractionFactorForFootingPilesAtStage(ByRef a As FootingModule.Footing, ByRef b As Integer,
                                                                        ByRef c As Integer, ByRef d As Double, ByRef e As Double, ByRef f As Double, ByRef g As Double,
                                                                        ByRef h As ProjectInfoHelper.ProjectInfo2, ByRef i As CountryLookup.ProjectModel) As Double

            'Calculates P-multiplier for pile "c" of footing "a"

            Dim j As Integer = a.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            j = Math.Min(j, b)

            Dim k As Double

            If a.IsActive(j) = False Then
                k = BinaryResources.GetDouble(9)
                Return k
            End If

            Dim l As Double = a.ShearX(j)
            Dim m As Double = a.ShearY(j)
            Dim o As Double = BinaryResources.GetDouble(8)
            Dim p As Double = BinaryResources.GetDouble(8)
            Dim n As Double = GeometryHelpers.FindAnglefromX(l, m, o, p)

            ' c is both the pile read from a.Piles and the index the pile-list routine skips, so
            ' they agree only while that list keeps its order.
            k = CalculateInteractionEffectBetweenPileAndPileList(a.Piles(c).Element.MyPile, a.Piles, c, n, d, e, f, g, h, i)

            Return k

        End Function
        ''' <summary>
        ''' Runs the pile-list interaction for every pile of aa, passing each pile's own index so
        ''' that pile is left out of its own sum. The angles, factors and both project objects are
        ''' forwarded unchanged.
        ''' </summary>
        Public Function GenerateLateralInteractionFactorsForFootingPiles(ByRef aa As List(Of FootingModule.FootingPile),
                                                                        ByRef d As Double, ByRef e As Double, ByRef f As Double, ByRef g As Double, ByRef h As Double,
                                                                        ByRef i As ProjectInfoHelper.ProjectInfo2, ByRef ai As CountryLookup.ProjectModel) As List(Of Double)

            'Calculates P-multipliers for piles in MQ group aa
            'd is the angle of the pile group relative to x+-coordinate, upwards to right
            ' e is the direction of the lateral load for the footing centroid (E_angle). It is zero if not otherwise defined

            'Lateral multipliers for a pile group are equal for all piles in alignment.
            'Therefore P-multipliers for non-loading piles equals the common lateral multiplier for the group, if calculated based on actual loading direction.
            ' F-multipliers on the other hand are not equal for all piles of the group but need to be calculated for the loading direction for each

            Dim ab As New List(Of Double)
            For j = BinaryResources.GetInt(1) To aa.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                CalculateInteractionEffectBetweenPileAndPileList(aa(j).Element.MyPile, aa, j, d, e, f, g, h, i, ai)
            Next
            Return ab
        End Function
        ''' <summary>
        ''' Starts from a constant. For every other pile in aa, it subtracts that pile's direct
        ''' effect on pile cc, plus its second trailing-pile reduction when that exceeds the
        ''' constant GetDouble(8). The total is then raised to a lower bound, so many close piles
        ''' cannot push it below that floor. A list no longer than the first count check returns the
        ''' starting constant unchanged. The two-pile routines receive d as their c and e as their
        ''' d.
        ''' </summary>
        Public Function CalculateInteractionEffectBetweenPileAndPileList(ByRef cc As MOD_Helical.Helical_Pile, ByRef aa As List(Of FootingModule.FootingPile),
                                                                  ByRef i As Integer, ByRef d As Double, ByRef e As Double, ByRef f As Double,
                                                                  ByRef g As Double, ByRef h As Double, ByRef ConC As ProjectInfoHelper.ProjectInfo2, ByRef ai As CountryLookup.ProjectModel) As Double

            ' Calculates interaction effect on pile D by all other piles of MQ Group "aa".
            ' i is the index of the subject pile within the pile group aa
            ' d is the angle of the pile group locally relative to positive x-axis (defined by SNO=0,1)
            ' e is the direction of the lateral load for the footing centroid (E_angle)

            Dim a As Double
            Dim b As Double = BinaryResources.GetDouble(9)
            If aa.Count <= BinaryResources.GetInt(0) Then Return b

            For j = BinaryResources.GetInt(1) To aa.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If j <> i Then 'calculate interactions generated by other piles on this pile
                    a = CalculateInteractionEffectBetweenTwoPiles(aa(j).Element.MyPile, cc, d, e, f, g, h, ConC, ai)

                    b -= a
                    'Consider 2nd trailing pile effect
                    Dim c1 As Double = CDbl(Calculate2ndTrailingPileReduction(aa(j).Element.MyPile, cc, d, e, f, g, h, ConC, ai))
                    If c1 > BinaryResources.GetDouble(8) Then b -= c1

                End If
            Next

            b = Math.Max(b, BinaryResources.GetDouble(82))
            Return b
        End Function
        ''' <summary>
        ''' Measures how much pile a reduces pile b. Each pile's basic diameter times d sets the
        ''' size of a circle about its centre, and the overlap area of the two circles drives the
        ''' result. No overlap returns the constant at once. The overlap is normalised by a term
        ''' built from b's scaled diameter only, so the effect of a on b differs from that of b on a
        ''' when the diameters differ.
        ''' </summary>
        Public Function CalculateInteractionEffectBetweenTwoPiles(ByRef a As MOD_Helical.Helical_Pile, ByRef b As MOD_Helical.Helical_Pile,
                                                               ByRef c As Double, ByRef d As Double, ByRef e As Double, ByRef f As Double, ByRef g As Double, ByRef h As ProjectInfoHelper.ProjectInfo2, ByRef i As CountryLookup.ProjectModel) As Double

            'Calculates effect of pile "a" on "B" in lateral direction of pile group, where alpha_sngrp is the angle of the pile group one positive X-axis

            Dim ab As Double = a.GetDiameterBasic(BinaryResources.GetInt(1), h) * d
            Dim bb As Double = b.GetDiameterBasic(BinaryResources.GetInt(1), h) * d

            Dim c1 As Double = GeometryHelpers.Area_InteresectionCircles(ab, bb, a.X, a.Y, b.X, b.Y)
            If c1 = BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)

            Dim d1 As Double
            Dim e1 As Double = BinaryResources.GetDouble(234)
            Dim f1 As Double = BinaryResources.GetDouble(155)
            Dim g1 As Double = BinaryResources.GetDouble(251)
            Dim h1 As Double
            d1 = BinaryResources.GetDouble(231) * bb ^ BinaryResources.GetDouble(11)
            Dim j As Double = c1 / d1
            ' n is the direction of the line between the two pile centres less the group angle c.
            ' Its absolute sine weights e in every case. A cosine at or above the threshold adds f
            ' and uses e1 in the exponent; otherwise g and g1 are used. f1 weights the sine in
            ' both exponents.
            Dim n As Double = (GeometryHelpers.FindAnglefromX(b.X, b.Y, a.X, a.Y) - c)
            Dim i1 As Double = e * Math.Abs(Math.Sin(n))
            If Math.Cos(n) >= BinaryResources.GetDouble(8) Then
                i1 += f * Math.Cos(n)
                h1 = e1 * Math.Cos(n) + f1 * Math.Abs(Math.Sin(n))
            Else
                i1 += g * Math.Abs(Math.Cos(n))
                h1 = g1 * Math.Abs(Math.Cos(n)) + f1 * Math.Abs(Math.Sin(n))
            End If

            ' The overlap ratio is raised to the angle-dependent exponent and multiplied by the
            ' angle-dependent factor. With a positive exponent and factor, a larger overlap gives
            ' a larger result.
            i1 = j ^ h1 * i1
            Return i1

        End Function

        ''' <summary>
        ''' Uses the same geometry as the direct effect, but each scaled diameter is multiplied by a
        ''' further constant. Three early exits return an Integer constant: centres closer than a
        ''' multiple of a's scaled diameter, no circle overlap, or a cosine of the relative angle
        ''' above a threshold. Otherwise the overlap ratio against a's circle is raised to a
        ''' constant, then to an exponent mixing x and w by |cos| and |sin|, and multiplied by
        ''' e|sin| plus g|cos|.
        ''' </summary>
        Public Function Calculate2ndTrailingPileReduction(ByRef a As MOD_Helical.Helical_Pile, ByRef b As MOD_Helical.Helical_Pile,
                                                               ByRef c As Double, ByRef d As Double,
                                                               ByRef e As Double, ByRef f As Double,
                                                               ByRef g As Double, ByRef h As ProjectInfoHelper.ProjectInfo2, ByRef i As CountryLookup.ProjectModel) As Object

            'Calculates mutual effect of 1st pile "a" on 2nd piles "B" oriented along the local direction of the pile group, where alpha_sngrp is the angle of the pile group with positive X-axis

            Dim j As Double = a.GetDiameterBasic(BinaryResources.GetInt(1), i.GeneralInfo) * d * BinaryResources.GetDouble(11)
            Dim k As Double = b.GetDiameterBasic(BinaryResources.GetInt(1), i.GeneralInfo) * d * BinaryResources.GetDouble(11)

            Dim l As Double = Math.Sqrt((b.X - a.X) ^ BinaryResources.GetDouble(11) + (b.Y - a.Y) ^ BinaryResources.GetDouble(11)) 'Distance of 2nd pile center from 1st pile center
            If l < BinaryResources.GetDouble(17) * j Then Return BinaryResources.GetInt(1)

            Dim m As Double = GeometryHelpers.Area_InteresectionCircles(j, k, a.X, a.Y, b.X, b.Y)
            If m <= BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(1)

            Dim n As Double = GeometryHelpers.FindAnglefromX(b.X, b.Y, a.X, a.Y)
            Dim o As Double = n - c
            If Math.Cos(o) > BinaryResources.GetDouble(464) Then Return BinaryResources.GetInt(1)


            Dim q As Double
            Dim r As Double
            Dim t As Double
            Dim w As Double = BinaryResources.GetDouble(155)
            Dim x As Double = BinaryResources.GetDouble(251)
            Dim z As Double

            q = BinaryResources.GetDouble(231) * j ^ BinaryResources.GetDouble(11)
            r = BinaryResources.GetDouble(231) * k ^ BinaryResources.GetDouble(11)

            Dim y As Double = (m / q) ^ BinaryResources.GetDouble(11)

            z = e * Math.Abs(Math.Sin(o))
            z += g * Math.Abs(Math.Cos(o))

            t = x * Math.Abs(Math.Cos(o)) + w * Math.Abs(Math.Sin(o))

            z = y ^ t * z
            Return z

        End Function

        ''' <summary>
        ''' Returns a factor for the cap of footing Ftg at stage i, based on where the ground at its
        ''' centre lies. Ybot is BaseElevation plus Thickness. A base at or above the ground returns
        ''' a constant. Ground between the base and Ybot, compared after rounding, returns that
        ''' constant less MomentM11 over another constant. Ground at or above Ybot scales the
        ''' MomentM11 term by ((Ysurf - Ybot)/Thickness) raised to a constant. A zero Thickness
        ''' sends the footing to that last case and makes the ratio infinite or NaN.
        ''' </summary>
        Public Function AdjustLatForceForPileCap(ByRef i1 As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef Ftg As FootingModule.Footing) As Double
            'Calculates reduction factor that needs to be applied to pile cap soil width if it is embedded in the ground
            Dim Ysurf As Double = SurfaceCalculations.Y_SurfaceGeneral(i, Ftg.CenterX, i1)
            Dim Ybot As Double = Ftg.BaseElevation + Ftg.Thickness
            If Ftg.BaseElevation >= Ysurf Then
                Return BinaryResources.GetDouble(9)
            ElseIf Ftg.BaseElevation < Ysurf And (If(Not (Math.Round(Ybot, BinaryResources.GetInt(2)) <= Math.Round(Ysurf, BinaryResources.GetInt(2))), 1, 0) = BinaryResources.GetInt(1)) Then
                'Reduction is simple ratio of embedded depth to thickness

                Return BinaryResources.GetDouble(9) - Ftg.MomentM11 / BinaryResources.GetDouble(88)
            Else
                'Complex reduction needs to be used

                Return BinaryResources.GetDouble(9) - Ftg.MomentM11 / BinaryResources.GetDouble(88) * ((Ysurf - Ybot) / (Ybot - Ftg.BaseElevation)) ^ BinaryResources.GetDouble(11)

            End If
        End Function

        ''' <summary>
        ''' Returns the ultimate bearing value of footing FTG by sampling soil under it and passing
        ''' averaged properties to GeneralBearingCapacity. W1 and LL are the smaller and larger of
        ''' BaseWidthX/Y; for the shape code tested, both come from Radius instead. The sampling
        ''' step S is W1 divided by gp, but never more than e. At each level the unit weight,
        ''' cohesion and friction angle at x are collected.
        ''' </summary>
        Public Shared Function CalculateUltimateBearingCapacity(ByRef i8 As Integer, ByRef FTG As FootingModule.Footing, ByRef x As Double, ByRef z As Double, ByRef i As Integer, ByRef oc As BoringHelpers.Boring,
                                    ByRef p8 As SoilCodeDefaults.SoilCodeSet, ByRef i1 As SummaryTableBuilder.DesignSection, ByRef e As Double, ByRef oe As List(Of EarthPressure.SoilLayer2), ByRef f8 As Double, ByRef v As CountryLookup.ProjectModel) As Double

            'CALCULATES ULTIMATE END BEARING UNIT LOAD FOR GIVEN FOOTING
            'qult acts on top of ftg.length. So effective wd = ftg.wd - scour depth(if any)

            'CALCULATE AVERAGE WIDTH OF FOOTING LENGTH (FOR NONSQUARE FOOTINGS)

            'Assume square footing
            Dim gp As Integer = BinaryResources.GetInt(21)
            Dim W1 As Double = Math.Min(FTG.BaseWidthX, FTG.BaseWidthY)
            Dim LL As Double = Math.Max(FTG.BaseWidthX, FTG.BaseWidthY)

            If FTG.Shape = BinaryResources.GetInt(0) Then
                W1 = BinaryResources.GetDouble(11) * FTG.Radius
                LL = W1

            End If

            Dim S As Double
            S = Math.Min(W1 / gp, e) 'W1 is smaller dimension and is used to discretize the footing

            Dim D As Double

            'FIRST CHECK THAT THE SOIL SURFACE IS REALLY BELOW THE BOTTOM OF FOOTING
            D = SurfaceCalculations.Y_SurfaceGeneral(i, x, i1) - FTG.CenterY

            Dim wi As Integer

            ' D is the ground level at x above FTG.CenterY. A negative D after rounding returns
            ' the constant at once, before any soil is sampled. Past this test D is kept
            ' non-negative for the capacity call.
            If Math.Round(D, BinaryResources.GetInt(2)) < BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8) '***arbitrary condition used to signal iterating function to stop

            D = Math.Max(D, BinaryResources.GetDouble(8)) 'Equal zero means embedment exists

            Dim C, F As Double

            Dim Lci As New List(Of Double)
            Dim ng As New List(Of Double)
            Dim ig As New List(Of Double)
            Dim ih As New List(Of Double)
            ' j1 is the water level at x. Samples at or above it take the dry unit weight, and
            ' those below take the total unit weight.
            Dim j1 As Double = FlowBoundaryHelpers.Water_EL(i, x, i1, wi)
            Dim KP As New List(Of EarthPressure.SoilLayer2)
            ' Sampling starts S divided by a constant below BaseElevation and stops at a depth of
            ' a constant times W1. P is the negative step, and kb picks which comparison ends the
            ' loop, so the level walks downward past xj. Each pass appends to every list, keeping
            ' them the same length.
            Dim wz As Double = FTG.BaseElevation - S / BinaryResources.GetDouble(11)
            Dim xj As Double = FTG.BaseElevation - BinaryResources.GetDouble(155) * W1
            Dim P As Double = -S
            Dim kb As Boolean = (If(Not (P >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1))
            Dim zz As Double = wz
            Do While If(kb, If(Not (zz <= xj), 1, 0) = BinaryResources.GetInt(1), If(Not (zz >= xj), 1, 0) = BinaryResources.GetInt(1))
                Dim l As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

                l = UnitConversions.SoilAt_XYZ(i, x, zz, i1, oc, oe, p8, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, v)
                KP.Add(l)
                If zz >= j1 Then
                    ig.Add(l.UnitWeightDry)
                Else
                    ig.Add(l.UnitWeightTotal)
                End If
                Lci.Add(zz)
                ng.Add(l.Cohesion)
                ih.Add(l.FrictionAngle)
                zz += P
            Loop
            ' The averaged unit weight and cohesion are multiplied by the section's ProjectInfo
            ' values v and w before use.
            F = StatisticsHelper.GetAverage(ig) * i1.ProjectInfo.v
            C = StatisticsHelper.GetAverage(ng) * i1.ProjectInfo.w

            Dim FrA As Double = StatisticsHelper.GetAverage(ih)
            ' FrA is the plain average friction angle. It goes to GeneralBearingCapacity with the
            ' shape, both widths, the non-negative D, i8 and f8.
            Return FoundationMath.BearingCapacity.GeneralBearingCapacity(i8, FTG.Shape, FrA, C, F, f8, W1, LL, D)

        End Function

        ''' <summary>
        ''' Sends each footing in a to Calculate_FootingStressesOnWallBase, passing its list
        ''' position as the footing index that the pile routines use to find matching results. Both
        ''' branches make the same per-footing call; n.UseRT_Wall only decides whether Exit Sub is
        ''' reached inside the If. kb is the last index visited, taken from the count less a
        ''' constant.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWall(ByRef a As List(Of FootingModule.Footing), ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As List(Of EarthPressure.SoilLayer2), ByRef n As WallAnalysis.RetainingWall, ByRef o As Boolean, ByRef p As FileUtilities.LogFile, ByRef q As CountryLookup.ProjectModel, ByVal str As Boolean)
            'Calculates stresses on wall due to footing
            'd get index of wall in "ps", space plane file
            Dim kb As Integer = a.Count - BinaryResources.GetInt(0)
            If kb >= BinaryResources.GetInt(1) Then
                If n.UseRT_Wall = False Then
                    For z = BinaryResources.GetInt(1) To kb Step BinaryResources.GetInt(0)
                        Calculate_FootingStressesOnWallBase(a(z), b, c, d, e, f, g, h, i, j, k, z, l, m, n, o, p, q, str)
                    Next
                    Exit Sub
                End If

                For z = BinaryResources.GetInt(1) To kb Step BinaryResources.GetInt(0)
                    Calculate_FootingStressesOnWallBase(a(z), b, c, d, e, f, g, h, i, j, k, z, l, m, n, o, p, q, str)
                Next
            End If
        End Sub

        Public Shared Sub Calculate_FootingStressesOnWallBase(ByRef a As FootingModule.Footing, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As Integer, ByRef n As List(Of EarthPressure.SoilLayer2), ByRef o As WallAnalysis.RetainingWall, ByRef p As Boolean, ByRef q As FileUtilities.LogFile, ByRef r As CountryLookup.ProjectModel, ByVal str As Boolean)
            'Calculates footing stresses on wall due to this footing
            ' d is index of wall in "ps", space plane file

            Dim tt As Double = BinaryResources.GetDouble(96)
            ' tt, the zone size for the pile-free check, takes one constant, or another when
            ' UnitSystem exceeds a constant.
            If e.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then tt = BinaryResources.GetDouble(60)

            ' A pile-free footing is applied only when IsWithinZone finds it inside a zone of size
            ' tt around the section's wall point at AngleFromY. A footing with piles skips that
            ' test and is always handed to ConsiderFootingWithPilesOnWall, which checks the wall
            ' itself.
            If a.Piles.Count = 0 Then
                If a.IsWithinZone(e.Walls(BinaryResources.GetInt(1)).MyWall.X, e.Walls(BinaryResources.GetInt(1)).MyWall.Y, e.AngleFromY, tt, tt) Then
                    Calculate_FootingStressesOnWallNoPiles(a, b, c, d, e, f, g, h, i, j, k, l, m, n, o, p, q, r, str)
                    Exit Sub
                Else
                    'FTG does not affect wall
                End If
            Else
                'MODIFY ACTIVE LOAD FOR PILE/FTG CONFIGURATIONS
                ConsiderFootingWithPilesOnWall(a, b, c, d, e, f, g, h, i, j, k, l, m, n, o, p, q, r)
            End If

        End Sub

        ''' <summary>
        ''' Applies one pile-free footing to the wall. d, clamped to the footing's stages, indexes
        ''' IsActive, Pressures and the shears. The footing centre is rotated by -AngleFromY about
        ''' the wall point into the section's frame. When p is set and wall m is not listed at that
        ''' position, the footing is only logged and skipped. Otherwise a load factor is computed,
        ''' the stress method is chosen by e.FootingCount, and str may add a shear term.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWallNoPiles(ByRef a As FootingModule.Footing, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As Integer, ByRef n As List(Of EarthPressure.SoilLayer2), ByRef o As WallAnalysis.RetainingWall, ByRef p As Boolean, ByRef q As FileUtilities.LogFile, ByRef r As CountryLookup.ProjectModel, Optional str As Boolean = False)
            'Calculates footing stresses due to footing without piles
            Dim S As Integer = Math.Min(a.IsActive.GetUpperBound(BinaryResources.GetInt(1)), d)

            If a.IsActive(S) = False Then Exit Sub
            Dim t As Double = a.CenterX
            Dim u As Double = a.CenterY
            Dim v As Double = GeometryHelpers.ToRadians(e.AngleFromY)
            Dim ae As Double

            GeometryHelpers.Rotate_Coordinates(t, u, e.Walls(BinaryResources.GetInt(1)).MyWall.X, e.Walls(BinaryResources.GetInt(1)).MyWall.Y, -v)

            If p = True AndAlso e.ListOfWallsAtX(t, d).Contains(m) = False Then 'mask ftg load
                If q IsNot Nothing Then
                    Dim parts(BinaryResources.GetInt(17) - 1) As String
                    parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60215)
                    parts(BinaryResources.GetInt(0)) = a.Name
                    parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58196)
                    parts(BinaryResources.GetInt(2)) = CStr(Math.Round(t, BinaryResources.GetInt(2)))
                    parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60283)
                    parts(BinaryResources.GetInt(16)) = CStr(m)
                    q.WriteMSG(String.Concat(parts))
                End If
                Exit Sub
            End If

            ' ae, the load factor for this stage and position t, is logged and passed to every
            ' stress routine below.
            ae = FootingLoadFactors.LoadFactor_Footing(d, a, l, e, c, f, g, h, i, j, k, t)


            If q IsNot Nothing Then q.WriteMSG(TextDecoder.Decode("", 59710) & h)
            If q IsNot Nothing Then q.WriteMSG(TextDecoder.Decode("", 57718) & ae)
            'FIND FOOTING STRESSES

            Select Case e.FootingCount
                ' FootingCount picks the method. Codes 0 and 8 to 11 use
                ' Calculate_Footing_Sx_Wall; 1, 2 and 7 use the two-way distribution; and 3 uses
                ' it with a different constant or flag. Code 4 uses
                ' Calculate_Footing_Sx_Wall_FromSVxKa, 5 uses the footing's CIRIA_METHOD, and 6
                ' uses a load over a strip. Any other code adds nothing.
                Case 0, 8, 9, 10, 11
                    SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall(a, d, c, b, BinaryResources.GetInt(1) <> 0, e, ae, o, q, r)

                ' A point-load footing passes a position constant to the two-way routine, while an
                ' area footing uses the full-area variant.
                Case 1, 2, 7
                    'For point loads from ground surface assume that Senu acts at the exact distance of the point load from the wall
                    If a.TreatAsPointLoad(S) Then
                        SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall_TwoWayDistribution(a, d, c, e, ae, b, BinaryResources.GetDouble(8), o, r)
                    Else
                        SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall_TwoWayDistributionFULLAREA(a, d, c, e, ae, b, BinaryResources.GetInt(1) <> 0, o, r)
                    End If
                Case 3
                    If a.TreatAsPointLoad(S) Then
                        SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall_TwoWayDistribution(a, d, c, e, ae, b, BinaryResources.GetDouble(3), o, r)
                    Else
                        SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall_TwoWayDistributionFULLAREA(a, d, c, e, ae, b, BinaryResources.GetInt(0) <> 0, o, r)
                    End If
                Case 4
                    SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall_FromSVxKa(a, d, c, e, ae, b, BinaryResources.GetInt(0) <> 0, o, r)
                Case 5
                    a.CIRIA_METHOD(b, d, c, e, m, n, ae, f, o, r)
                Case 6
                    'APPLY LOADS AT 1 M INTERVALS AND ADD STRESSES

                    Dim z1 As Double = b.RES.y
                    ' Case 6 builds a window about b.RES.y whose width bb is the largest of: the
                    ' wall spacing, the spacing of each support at wall m, and the footing's
                    ' larger base width. It is split either side by a constant divisor. A copy of
                    ' the footing is moved into the section's frame and turned by -AngleFromY when
                    ' that angle is non-zero, then loaded over z1..A1, so footing a itself stays
                    ' unchanged.
                    Dim A1 As Double = b.RES.y
                    Dim ab As New List(Of Integer)
                    ab = e.ListOfSupportsAtWall(m, d, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                    Dim bb As Double = b.Spacing
                    If ab.Count >= BinaryResources.GetInt(1) Then
                        For ac = BinaryResources.GetInt(1) To ab.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            bb = Math.Max(bb, e.Supports2(ab(ac)).Spacing)
                        Next
                    End If
                    Dim ftg1 As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                    a.Copy(ftg1, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                    If e.AngleFromY <> BinaryResources.GetDouble(8) Then
                        Dim vT1 As DeepExLink.Vertex = ftg1.GetTransformedCoordinates(b.RES.x, b.RES.y, e.AngleFromY)
                        ftg1.CenterX = vT1.x
                        ftg1.CenterY = vT1.y
                        ftg1.THETA -= e.AngleFromY
                    End If

                    bb = Math.Max(bb, Math.Max(a.BaseWidthY, a.BaseWidthX))

                    z1 -= bb / BinaryResources.GetDouble(11)
                    A1 += bb / BinaryResources.GetDouble(11)

                    EarthPressureModule.EarthPressureCalculator.CalculateFootingLoad(ftg1, d, i, c, b, e, f, g, j, k, ae, z1, A1, o, r)
            End Select

            If str Then

                ' Shear term, reached only when ShearX or ShearY at the stage equals the constant
                ' GetDouble(8). The shears are combined with the cosine and sine of THETA into
                ' Vxx1 and Vyy1. They are applied as a horizontal point load at centre t, u and
                ' BaseElevation, with the ground at t as reference and ae as factor.
                If (If(a.ShearX(S) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Or (If(a.ShearY(S) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then


                    'Stress calculation only applicable to footings because stress in front of footings depends on whether there is
                    'passive or active pressure condition
                    Dim theta As Double = GeometryHelpers.ToRadians(a.THETA)
                    Dim Vxx1 As Double = a.ShearX(S) * Math.Cos(theta) + a.ShearY(S) * Math.Sin(theta)
                    Dim Vyy1 As Double = a.ShearX(S) * Math.Sin(theta) + a.ShearY(S) * Math.Cos(theta)

                    'Calculated P normal to wall due to Vxx1
                    Dim Elv As Double = SurfaceCalculations.Y_SurfaceGeneral(d, t, e, r)
                    SoilSpringSetup.MseCalculator.Calculate_HorPointLoad_Sx_Wall(Vxx1, Vyy1, Elv, t, u, a.BaseElevation, d, c, b, BinaryResources.GetInt(1) <> 0, e, ae)

                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the vertical stress at x, y, z from footing FTG at stage i, spread with depth.
        ''' For a point not above the base, the rectangle, rotated by THETA, is offset in proportion
        ''' to the depth below the base. A point inside that outline gets the stage load divided by
        ''' the area calcCroppedPolygon returns for a segment of half-length aa through the point at
        ''' angle t. Points above the base, outside the outline, or with no cut area return Nothing,
        ''' which gives 0 in a Double function.
        ''' </summary>
        Public Shared Function Footing_TwoWaySVatXYZ(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef t As Double, ByRef FTG As FootingModule.Footing, ByRef i As Integer, ByRef Phi As Double) As Double
            Dim n = Math.Min(i, FTG.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            Dim Xcoor(), Ycoord() As Double

            If Not (z > FTG.BaseElevation) Then
                Dim A(BinaryResources.GetInt(15) - 1) As Double
                Dim B(BinaryResources.GetInt(15) - 1) As Double
                Dim theta As Double
                A(BinaryResources.GetInt(1)) = FTG.CenterX - FTG.BaseWidthX / BinaryResources.GetDouble(11)
                A(BinaryResources.GetInt(0)) = FTG.CenterX + FTG.BaseWidthX / BinaryResources.GetDouble(11)

                A(BinaryResources.GetInt(3)) = A(BinaryResources.GetInt(0))
                A(BinaryResources.GetInt(2)) = A(BinaryResources.GetInt(1))
                B(BinaryResources.GetInt(1)) = FTG.CenterY - FTG.BaseWidthY / BinaryResources.GetDouble(11)
                B(BinaryResources.GetInt(0)) = B(BinaryResources.GetInt(1))
                B(BinaryResources.GetInt(3)) = FTG.CenterY + FTG.BaseWidthY / BinaryResources.GetDouble(11)
                B(BinaryResources.GetInt(2)) = B(BinaryResources.GetInt(3))

                If FTG.THETA <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(A, B, FTG.CenterX, FTG.CenterY, FTG.THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                ' Here theta is a distance, not an angle: tan of (a constant less Phi) times a
                ' constant, multiplied by BaseElevation - z. The offset therefore grows linearly
                ' with depth.
                theta = Math.Tan((BinaryResources.GetDouble(198) - Phi) * BinaryResources.GetDouble(242)) * (FTG.BaseElevation - z)
                GeometryHelpers.Offset_Path(A, B, Xcoor, Ycoord, -theta, BinaryResources.GetInt(1) <> 0)
                'Now check if point x and y lie within the polgon described by Xcoor and Ycoord
                If GeometryHelpers.checkPointInPolygon(Xcoor, Ycoord, x, y) Then
                    Dim aa As Double = BinaryResources.GetDouble(43) * Math.Max(FTG.BaseWidthX, FTG.BaseWidthY)
                    Dim theta2 As Double = t * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    Dim xx1 As Double = x - aa * Math.Cos(theta2)
                    Dim yy1 As Double = y - aa * Math.Sin(theta2)
                    Dim xx As Double = x + aa * Math.Cos(theta2)
                    Dim yy As Double = y + aa * Math.Sin(theta2)
                    Dim lc As List(Of Double()) = GeometryHelpers.calcCroppedPolygon(Xcoor, Ycoord, xx1, yy1, xx, yy)
                    Dim a2 As Double = GeometryHelpers.Region_Area(lc(BinaryResources.GetInt(1)), lc(BinaryResources.GetInt(0)), BinaryResources.GetInt(0) <> 0)

                    If a2 > BinaryResources.GetDouble(8) Then Return FTG.Pressures(n) / a2

                End If
            End If


            Return Nothing
        End Function

        ''' <summary>
        ''' Shares the stage load evenly among the piles: 400 on four piles gives 100 each. A
        ''' footing with no piles gives an infinite or NaN value, since Double division by zero does
        ''' not throw.
        ''' </summary>
        Public Shared Function CalculateAverageAxialPileLoad(ByRef a As FootingModule.Footing, ByRef b As Integer) As Double
            Dim c As Integer = Math.Min(b, a.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            Return a.Pressures(c) / a.Piles.Count
        End Function

        ''' <summary>
        ''' Raises ShearX and ShearY at the clamped stage each to a constant power, sums them, takes
        ''' the square root and divides by the pile count.
        ''' </summary>
        Public Shared Function CalculateAverageLateralLoad(ByRef a As FootingModule.Footing, ByRef b As Integer) As Double
            Dim c As Integer = Math.Min(b, a.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            Return Math.Sqrt(a.ShearX(c) ^ BinaryResources.GetDouble(11) + a.ShearY(c) ^ BinaryResources.GetDouble(11)) / a.Piles.Count
        End Function

        ''' <summary>
        ''' Applies a footing with piles to wall m. Pile results s are found by footing index l. The
        ''' stage is clamped first to those results and then to the footing's own stages. Nothing
        ''' happens when the footing is inactive or wall m is not listed at its projected position.
        ''' Axial effects use stage t and lateral effects stage u. The lateral and cap passes run
        ''' only when the shear resultant differs from the constant, and the cap pass only when
        ''' MomentM11 exceeds it.
        ''' </summary>
        Public Shared Sub ConsiderFootingWithPilesOnWall(ByRef a As FootingModule.Footing, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As Integer, ByRef n As List(Of EarthPressure.SoilLayer2), ByRef o As WallAnalysis.RetainingWall, ByRef p As Boolean, ByRef q As FileUtilities.LogFile, ByRef r As CountryLookup.ProjectModel)
            Dim s As Integer = e.GetResultIndexForMatchingFooting(l)
            Dim t As Integer = Math.Min(d, e.FootingResults.Footings(s).Results(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            Dim u As Integer = a.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            u = Math.Min(t, u)
            If a.IsActive(u) Then

                Dim v As Double = a.GetProjectedXCoordinateToDSlocalXaxis(b) '*** This point should be compared in 3D with the planes of walls
                If e.ListOfWallsAtX(v, d).Contains(m) Then
                    ' Results(Z) and a.Piles(Z) are read with one index, so results must follow
                    ' the footing's pile order, and Piles must hold at least as many entries as
                    ' Results.
                    For Z = BinaryResources.GetInt(1) To e.FootingResults.Footings(s).Results.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        'CALCULATELOADFACTOR
                        'GIVE THE LOADCALCULATED TO THIS TAKEN AS 1 MATRIX LOAD
                        CalculatePileEffectOnWall(a, b, c, d, e, f, g, h, i, j, k, l, m, n, b, o, e.FootingResults.Footings(s).Results(Z), t, a.Piles(Z).Element.MyPile, p, q, r)

                    Next
                    Dim Vload As Double = Math.Sqrt(a.ShearX(u) ^ BinaryResources.GetDouble(11) + a.ShearY(u) ^ BinaryResources.GetDouble(11))
                    If Vload <> BinaryResources.GetDouble(8) Then
                        Dim h5 As Double
                        For Z = BinaryResources.GetInt(1) To e.FootingResults.Footings(s).Results.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            CalculateLateralPileEffectOnWall(a, b, c, d, e, f, g, h, i, j, k, l, m, n, b, o, e.FootingResults.Footings(s).Results(Z), u, a.Piles(Z).Element.MyPile, r)

                        Next

                        ' h5 is reset to a constant and passed ByRef to the cap routine as its
                        ' load factor.
                        h5 = BinaryResources.GetDouble(9)
                        If a.MomentM11 > BinaryResources.GetDouble(8) Then

                            CalculatePileCapEffectOnWall(a, d, b, c, e, h5, r)

                        End If

                    End If

                End If


            End If

        End Sub

        ''' <summary>
        ''' Turns pile axial load into temporary footings. Walking the stress points of result q at
        ''' stage r, x is Paxial one loop step back minus Paxial here; the first pass reads
        ''' PYpileRES(0). Each point where x is below the constant, and the last point, becomes a
        ''' square footing at that point's X and Z, at the pile's Y, with stage d sized and set. At
        ''' the last point, the tip plate area Ah and the full Paxial one step back are used.
        ''' </summary>
        Public Shared Sub CalculatePileEffectOnWall(ByRef a As FootingModule.Footing, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As Integer, ByRef n As List(Of EarthPressure.SoilLayer2), ByRef o As WallAnalysis.WallSolver, ByRef p As WallAnalysis.RetainingWall,
                                                        ByRef q As MOD_HelicalPileResults.HelicalPileResults, ByRef r As Integer, ByRef s As MOD_Helical.Helical_Pile, ByRef t As Boolean, ByRef u As FileUtilities.LogFile, ByRef v As CountryLookup.ProjectModel)
            'd is index of wall in "ps", space plane file
            'CALCULATELOADFACTOR. GIVE THE LOADCALCULATED TO THIS TAKEN AS 1 LOAD
            If q.IsActive(r) = False Then Exit Sub
            Dim w As Double = q.StressPoints(r).Z.GetUpperBound(BinaryResources.GetInt(1))
            For z As Integer = BinaryResources.GetInt(0) To CInt(w) Step BinaryResources.GetInt(0)
                Dim x As Double = q.StressPoints(r).PYpileRES(z - BinaryResources.GetInt(0)).Paxial - q.StressPoints(r).PYpileRES(z).Paxial
                If (If(Not (x >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Or z = w Then
                    Dim y As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                    y.RedimStages(d, BinaryResources.GetInt(1) <> 0)

                    y.IsActive(d) = BinaryResources.GetInt(0) <> 0
                    y.CenterX = q.StressPoints(r).X(z)
                    y.BaseElevation = q.StressPoints(r).Z(z)
                    y.IsSurface = BinaryResources.GetInt(0) <> 0
                    y.DepthX = BinaryResources.GetDouble(17)
                    y.DepthY = BinaryResources.GetDouble(17)
                    y.ElasticityEquation = a.ElasticityEquation
                    ' dd is PER at the point over a constant, and aa is a constant times dd raised
                    ' to a constant. The side ch = sqrt(aa) fills both base widths, so the
                    ' footing's plan area equals aa.
                    Dim dd As Double = q.StressPoints(r).PER(z) / BinaryResources.GetDouble(10)
                    Dim aa As Double = BinaryResources.GetDouble(231) * dd ^ BinaryResources.GetDouble(11)
                    If z = w Then
                        'Last pile is considered a point load
                        aa = q.MyTipPlate.Ah
                        x = q.StressPoints(r).PYpileRES(z - BinaryResources.GetInt(0)).Paxial
                    End If
                    Dim ch As Double = Math.Sqrt(aa)
                    y.BaseWidthX = ch
                    y.BaseWidthY = ch

                    y.CenterY = s.Y
                    y.Pressures(d) = x
                    Dim parts(BinaryResources.GetInt(19) - 1) As String
                    parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61788)
                    parts(BinaryResources.GetInt(0)) = CStr(Math.Round(y.BaseElevation, BinaryResources.GetInt(15)))
                    parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59247)
                    parts(BinaryResources.GetInt(2)) = CStr(Math.Round(x, BinaryResources.GetInt(16)))
                    parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62612)
                    parts(BinaryResources.GetInt(16)) = CStr(Math.Round(ch, BinaryResources.GetInt(15)))
                    parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 60155)
                    parts(BinaryResources.GetInt(18)) = CStr(r)
                    ' The name, built from TextDecoder fragments with the rounded elevation, load,
                    ' side and stage r, labels the footing in logs. The footing then goes through
                    ' the pile-free routine with z as its footing index, t as the masking flag and
                    ' a fixed str flag.
                    y.Name = String.Concat(parts)
                    'One complication here:. The footing force (P and V are total.) Unless all pile loads are put in same direction/stage (P_MultipleDirection = 1), these values must be transformed into stage loads for piles for each direction
                    Calculate_FootingStressesOnWallNoPiles(y, b, c, d, e, f, g, h, i, j, k, z, m, n, p, t, u, v, BinaryResources.GetInt(1) <> 0)

                End If
            Next

        End Sub

        ''' <summary>
        ''' Turns the shear a pile carries with depth into horizontal point loads. ac starts at
        ''' VBOT_XX of the stress point at the resource start index. At each point where SVeff
        ''' exceeds the constant, ac minus VBOT_XX becomes a load along the footing's shear
        ''' direction turned by THETA. The load is placed at X plus D_Shaft times e.ProjectInfo.x
        ''' over a constant, at the point's Z and the pile's Y. Ysurf is the first stress point with
        ''' soil strength, or the ground at the pile when none is found.
        ''' </summary>
        Public Shared Sub CalculateLateralPileEffectOnWall(ByRef a As FootingModule.Footing, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef g As Integer, ByRef h As String, ByRef i As Integer, ByRef j As Boolean, ByRef k As Double, ByRef l As Integer, ByRef m As Integer, ByRef n As List(Of EarthPressure.SoilLayer2), ByRef o As WallAnalysis.WallSolver, ByRef p As WallAnalysis.RetainingWall,
    ByRef q As MOD_HelicalPileResults.HelicalPileResults, ByRef r As Integer, ByRef s As MOD_Helical.Helical_Pile, ByRef t As CountryLookup.ProjectModel)
            'Calculates lateral forces on wall due to pile group of ftg

            'd is index of wall in "ps", space plane file
            'CALCULATELOADFACTOR

            If q.IsActive(r) = False Then Exit Sub
            Dim Zn As Double = q.StressPoints(r).Z.GetUpperBound(BinaryResources.GetInt(1))
            Dim iSur As Integer = FindIsurPile(q, r)
            Dim Ysurf As Double
            If iSur >= BinaryResources.GetInt(1) Then
                Ysurf = q.StressPoints(r).Z(iSur)
            Else
                Ysurf = SurfaceCalculations.Y_SurfaceGeneral(d, s.X, e, t)
            End If
            Dim ac As Double = q.StressPoints(r).PYpileRES(BinaryResources.GetInt(1)).VBOT_XX
            Dim v, aa, ab, af, ad, ae As Double
            Dim ZZ As Double = BinaryResources.GetDouble(8)
            Dim yy As Double = BinaryResources.GetDouble(8)
            ' The direction uses the footing's own shears at r, which is the clamped stage passed
            ' in by ConsiderFootingWithPilesOnWall, not values from the pile results.
            ad = GeometryHelpers.FindAnglefromX(a.ShearX(r), a.ShearY(r), ZZ, yy)
            ad += GeometryHelpers.ToRadians(a.THETA)

            ae = BinaryResources.GetDouble(9)
            For z As Integer = BinaryResources.GetInt(0) To CInt(Zn) Step BinaryResources.GetInt(0)

                'CALCULATELOADFACTOR
                ' GIVE THE LOADCALCULATED TO THIS TAKEN AS 1 LOAD
                If q.StressPoints(d).SVeff(z) > BinaryResources.GetDouble(8) Then
                    v = q.StressPoints(r).PYpileRES(z).VBOT_XX
                    aa = ac - v

                    If aa <> BinaryResources.GetDouble(8) Then

                        Dim x As Double = q.StressPoints(r).X(z) + q.StressPoints(r).D_Shaft(z) * e.ProjectInfo.x / BinaryResources.GetDouble(11)
                        Dim ab1 As Double = s.Y
                        Dim z1 As Double = q.StressPoints(r).Z(z)
                        ab = aa * Math.Cos(ad)
                        af = aa * Math.Sin(ad)

                        SoilSpringSetup.MseCalculator.Calculate_HorPointLoad_Sx_Wall(ab, af, Ysurf, x, ab1, z1, d, c, b, BinaryResources.GetInt(1) <> 0, e, ae)


                    End If
                    ' ac moves only at points that pass the SVeff test, so a skipped point's
                    ' change is carried into the next counted difference rather than lost.
                    ac = v
                End If
            Next


        End Sub

        ''' <summary>
        ''' Returns the first stress-point index, starting from the resource start index, whose soil
        ''' cohesion or friction exceeds the constant. It returns -1 when none does, and callers
        ''' fall back to the ground surface when the result is below that start index.
        ''' </summary>
        Public Shared Function FindIsurPile(ByRef a As MOD_HelicalPileResults.HelicalPileResults, ByRef b As Integer) As Integer
            '1 is first soil above surface
            For z = BinaryResources.GetInt(1) To a.StressPoints(b).Z.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If a.StressPoints(b).SL(z).Cohesion > BinaryResources.GetDouble(8) Or a.StressPoints(b).fr(z) > BinaryResources.GetDouble(8) Then
                    Return z
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Loads the soil against the sides of a pile cap. GenerateCoordinatePath gives the cap
        ''' outline, and FindLoadingSideBx/By give a side code per direction. A code other than the
        ''' constant picks the matching edge. When the ground sampled near that edge lies above
        ''' BaseElevation, shear times MomentM11 over a constant is spread along the edge at
        ''' elevation w, a fraction of the way from the base to BaseElevation plus Thickness.
        ''' </summary>
        Public Shared Sub CalculatePileCapEffectOnWall(ByRef i5 As FootingModule.Footing, ByRef i8 As Integer, ByRef i As WallAnalysis.WallSolver, ByRef wall As StageListHelpers.StageSettings, ByRef z As SummaryTableBuilder.DesignSection, ByRef h5 As Double, ByRef ft As CountryLookup.ProjectModel)
            'Calculates stress on wall due to pile cap left on surface with a bending moment

            Dim v2(), x2() As Double
            i5.GenerateCoordinatePath(v2, x2)
            Dim y, y1 As Double
            Dim stageIndex As Integer = Math.Min(i8, i5.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            y = FindLoadingSideBx(i5, stageIndex)
            y1 = FindLoadingSideBy(i5, stageIndex)
            Dim v As Double = 0
            Dim aa As Double = 0
            Dim av As Double = 0
            Dim aw As Double = 0
            Dim ax As Double
            Dim x As Double = i5.BaseElevation + i5.Thickness
            Dim w As Double
            Dim side As Double
            ' A side code matching neither tested constant leaves v, aa, av and aw as they were:
            ' zero for the x pass, or the x pass's edge for the y pass.
            If y <> BinaryResources.GetDouble(8) Then
                side = y
                If side = BinaryResources.GetDouble(9) Then
                    v = v2(BinaryResources.GetInt(1))
                    aa = x2(BinaryResources.GetInt(1))
                    av = v2(BinaryResources.GetInt(2))
                    aw = x2(BinaryResources.GetInt(2))
                ElseIf side = BinaryResources.GetDouble(3) Then
                    v = v2(BinaryResources.GetInt(3))
                    aa = x2(BinaryResources.GetInt(3))
                    av = v2(BinaryResources.GetInt(0))
                    aw = x2(BinaryResources.GetInt(0))
                End If

                ' ax is the ground level at a constant times the sum of the edge's two x
                ' coordinates.
                ax = SurfaceCalculations.Y_SurfaceGeneral(i8, BinaryResources.GetDouble(17) * (v + av), z, ft)
                If ax > i5.BaseElevation Then

                    w = i5.BaseElevation + (x - i5.BaseElevation) / BinaryResources.GetDouble(43)

                    Dim vxMax As Double = Math.Abs(i5.ShearX(stageIndex)) * i5.MomentM11 / BinaryResources.GetDouble(88)
                    CalculatePileCapSideLoad(i8, i, wall, h5, z, v, aa, av, aw, vxMax, i5.BaseElevation, w, ax, BinaryResources.GetDouble(17))
                End If
            End If
            If y1 <> BinaryResources.GetDouble(8) Then
                side = y1
                If side = BinaryResources.GetDouble(9) Then
                    v = v2(BinaryResources.GetInt(2))
                    aa = x2(BinaryResources.GetInt(2))
                    av = v2(BinaryResources.GetInt(3))
                    aw = x2(BinaryResources.GetInt(3))
                ElseIf side = BinaryResources.GetDouble(3) Then
                    v = v2(BinaryResources.GetInt(0))
                    aa = x2(BinaryResources.GetInt(0))
                    av = v2(BinaryResources.GetInt(1))
                    aw = x2(BinaryResources.GetInt(1))
                End If
                ax = SurfaceCalculations.Y_SurfaceGeneral(i8, BinaryResources.GetDouble(17) * (v + av), z, ft)
                If ax > i5.BaseElevation Then
                    w = i5.BaseElevation + (x - i5.BaseElevation) / BinaryResources.GetDouble(43)
                    Dim vyMax As Double = Math.Abs(i5.ShearY(stageIndex)) * i5.MomentM11 / BinaryResources.GetDouble(88)
                    CalculatePileCapSideLoad(i8, i, wall, h5, z, v, aa, av, aw, vyMax, i5.BaseElevation, w, ax, BinaryResources.GetDouble(17))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns one constant when ShearX at the clamped stage equals the constant GetDouble(8),
        ''' another when it is greater, and -1 when it is smaller. FindLoadingSideBy does the same
        ''' with ShearY.
        ''' </summary>
        Public Shared Function FindLoadingSideBx(ByRef a As FootingModule.Footing, ByRef b As Integer) As Integer

            Dim c As Integer = Math.Min(a.IsActive.GetUpperBound(BinaryResources.GetInt(1)), b)
            If a.ShearX(c) = BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(1)
            If a.ShearX(c) > BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(0)
            Return -1

        End Function
        Public Shared Function FindLoadingSideBy(ByRef a As FootingModule.Footing, ByRef b As Integer) As Integer
            Dim c As Integer = Math.Min(a.IsActive.GetUpperBound(BinaryResources.GetInt(1)), b)
            If a.ShearY(c) = BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(1)
            If a.ShearY(c) > BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(0)
            Return -1
        End Function

        ''' <summary>
        ''' Spreads force j along the segment from f, g to h, i, cut into v1 pieces of about length
        ''' n. CInt rounds to nearest with ties to even, so length 5 with n 2 gives 2 pieces. Each
        ''' piece gets j/v1 as a horizontal point load at elevation l with ground level m, directed
        ''' at the segment angle less a constant, with d as the factor. A segment shorter than n/2
        ''' makes v1 zero and q infinite or NaN.
        ''' </summary>
        Public Shared Sub CalculatePileCapSideLoad(ByRef a As Integer,
                                                      ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As Double, ByRef e As SummaryTableBuilder.DesignSection, ByRef f As Double, ByRef g As Double, ByRef h As Double, ByRef i As Double,
                                                      ByRef j As Double, ByRef k As Double, ByRef l As Double, ByRef m As Double, ByRef n As Double)
            'Calculates stresses on wall from pile cap loading with a distributed force
            'j is total force on cap in "WideDirection"
            'n is size of divison of the loaded line length to obtain influence of load at each point and thus total influence of load
            Dim theta As Double = GeometryHelpers.FindAnglefromX(h, i, f, g) - BinaryResources.GetDouble(12)

            Dim o, p As Double
            Dim v1 As Integer = CInt(Math.Sqrt((h - f) ^ BinaryResources.GetDouble(11) + (i - g) ^ BinaryResources.GetDouble(11)) / n)
            Dim q As Double = j / v1
            Dim s As Double = (h - f) / v1
            Dim t As Double = (i - g) / v1
            For z = BinaryResources.GetInt(1) To v1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                Dim u, v As Double

                ' Each load point lies a constant plus z steps from f, g along the segment, so the
                ' constant sets where within its piece the load sits.
                u = f + (BinaryResources.GetDouble(17) + z) * s
                v = g + (BinaryResources.GetDouble(17) + z) * t

                o = q * Math.Cos(theta)
                p = q * Math.Sin(theta)

                SoilSpringSetup.MseCalculator.Calculate_HorPointLoad_Sx_Wall(o, p, m, u, v, l, a, c, b, BinaryResources.GetInt(1) <> 0, e, d)
            Next


        End Sub

        ''' <summary>
        ''' For each footing pile of wall data a, runs the axial and lateral pile routines with that
        ''' pile's Junctions result. c is passed both as the wall stage and as the result stage, so
        ''' each result must have an entry at index c.
        ''' </summary>
        Public Shared Sub CalculateAbutmentPileEffectsOnWall(ByRef a As WallStressCalculator.WallData, ByRef b As StageListHelpers.StageSettings, ByRef c As Integer, ByRef d As SummaryTableBuilder.DesignSection, ByRef e As SoilCodeDefaults.SoilCodeSet, ByRef f As Integer, ByRef g As String, ByRef h As Integer, ByRef i As Boolean, ByRef j As Double, ByRef k As Integer, ByRef l As Integer, ByRef m As List(Of EarthPressure.SoilLayer2), ByRef n As WallAnalysis.WallSolver, ByRef o As WallAnalysis.RetainingWall, ByRef p As FileUtilities.LogFile, ByRef q As CountryLookup.ProjectModel)
            'Calculates piles' lateral force component on wall

            If a.FootingPiles.Count = 0 Then Exit Sub

            'does not consider group effects

            For Z = BinaryResources.GetInt(1) To a.FootingPiles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                CalculatePileEffectOnWall(n, b, c, d, e, f, g, h, i, j, l, m, o, a.Analysis.Junctions(Z), c, a.FootingPiles(Z).Element.MyPile, p, q)

                CalculateLateralPileEffectOnWall(n, b, c, d, e, f, g, h, i, j, l, m, o, a.Analysis.Junctions(Z), c, a.FootingPiles(Z).Element.MyPile, q)
            Next

        End Sub

        ''' <summary>
        ''' Builds the same temporary square footings as the footing-based overload, at stage c.
        ''' ElasticityEquation comes from a constant instead of a parent footing, masking and str
        ''' use fixed flags, and the loop index z is passed as the footing index.
        ''' </summary>
        Public Shared Sub CalculatePileEffectOnWall(ByRef a As WallAnalysis.WallSolver, ByRef b As StageListHelpers.StageSettings, ByRef c As Integer, ByRef d As SummaryTableBuilder.DesignSection, ByRef e As SoilCodeDefaults.SoilCodeSet, ByRef f As Integer, ByRef g As String, ByRef h As Integer, ByRef i As Boolean,
                                                     ByRef j1 As Double, ByRef k As Integer, ByRef l As List(Of EarthPressure.SoilLayer2),
                                                     ByRef m As WallAnalysis.RetainingWall, ByRef n As MOD_HelicalPileResults.HelicalPileResults, ByRef o As Integer, ByRef p As MOD_Helical.Helical_Pile, ByRef q As FileUtilities.LogFile, ByRef r As CountryLookup.ProjectModel)
            'c is index of wall in "ps", space plane file
            'CALCULATELOADFACTOR. GIVE THE LOADCALCULATED TO THIS TAKEN AS 1 LOAD
            If n.IsActive(o) = False Then Exit Sub
            Dim s As Double = n.StressPoints(o).Z.GetUpperBound(BinaryResources.GetInt(1))
            For z As Integer = BinaryResources.GetInt(0) To CInt(s) Step BinaryResources.GetInt(0)
                Dim t As Double = n.StressPoints(o).PYpileRES(z - BinaryResources.GetInt(0)).Paxial - n.StressPoints(o).PYpileRES(z).Paxial
                If (If(Not (t >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Or z = s Then
                    Dim u As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                    u.RedimStages(c, BinaryResources.GetInt(1) <> 0)

                    u.IsActive(c) = BinaryResources.GetInt(0) <> 0
                    u.CenterX = n.StressPoints(o).X(z)
                    u.BaseElevation = n.StressPoints(o).Z(z)
                    u.IsSurface = BinaryResources.GetInt(0) <> 0
                    u.DepthX = BinaryResources.GetDouble(17)
                    u.DepthY = BinaryResources.GetDouble(17)
                    u.ElasticityEquation = BinaryResources.GetInt(1)
                    Dim v1 As Double = n.StressPoints(o).PER(z) / BinaryResources.GetDouble(10)
                    Dim v As Double = BinaryResources.GetDouble(231) * v1 ^ BinaryResources.GetDouble(11)
                    If z = s Then
                        'Last pile is considered a point load
                        v = n.MyTipPlate.Ah
                        t = n.StressPoints(o).PYpileRES(z - BinaryResources.GetInt(0)).Paxial
                    End If
                    Dim v2 As Double = Math.Sqrt(v)
                    u.BaseWidthX = v2
                    u.BaseWidthY = v2

                    u.CenterY = p.Y
                    u.Pressures(c) = t
                    Dim parts(BinaryResources.GetInt(19) - 1) As String
                    parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59633)
                    parts(BinaryResources.GetInt(0)) = CStr(Math.Round(u.BaseElevation, BinaryResources.GetInt(15)))
                    parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63262)
                    parts(BinaryResources.GetInt(2)) = CStr(Math.Round(t, BinaryResources.GetInt(16)))
                    parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59812)
                    parts(BinaryResources.GetInt(16)) = CStr(Math.Round(v2, BinaryResources.GetInt(15)))
                    parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 59124)
                    parts(BinaryResources.GetInt(18)) = CStr(o)
                    u.Name = String.Concat(parts)
                    'One complication here:. The footing force (P and V are total.) Unless all pile loads are put in same direction/stage (P_MultipleDirection = 1), these values must be transformed into stage loads for piles for each direction
                    Calculate_FootingStressesOnWallNoPiles(u, a, b, c, d, e, f, g, h, i, j1, z, k, l, m, BinaryResources.GetInt(1) <> 0, q, r, BinaryResources.GetInt(1) <> 0)

                End If
            Next

        End Sub

        ''' <summary>
        ''' Lateral version for piles without a footing. The ground level and running shear follow
        ''' the footing overload, but the direction ai is a fixed constant, not the shear direction,
        ''' and am is a fixed load factor. The increment is the current value minus the previous
        ''' one, the opposite sign to the footing overload.
        ''' </summary>
        Public Shared Sub CalculateLateralPileEffectOnWall(ByRef a As WallAnalysis.WallSolver, ByRef b As StageListHelpers.StageSettings, ByRef c As Integer, ByRef d As SummaryTableBuilder.DesignSection, ByRef e As SoilCodeDefaults.SoilCodeSet, ByRef f As Integer, ByRef g As String, ByRef h As Integer, ByRef i As Boolean, ByRef j1 As Double,
                                                             ByRef s1 As Integer, ByRef i7 As List(Of EarthPressure.SoilLayer2), ByRef b1 As WallAnalysis.RetainingWall, ByRef w As MOD_HelicalPileResults.HelicalPileResults, ByRef x As Integer, ByRef ad As MOD_Helical.Helical_Pile,
                                                             ByRef ft As CountryLookup.ProjectModel)
            'Calculates the stress on wall due to pile group lateral force
            'c is index of wall in "ps", space plane file
            'CALCULATELOADFACTOR
            If w.IsActive(x) = False Then Exit Sub
            Dim ac As Double = w.StressPoints(x).Z.GetUpperBound(BinaryResources.GetInt(1))
            Dim y As Integer = FindIsurPile(w, x)

            Dim z As Double
            If y >= BinaryResources.GetInt(1) Then
                z = w.StressPoints(x).Z(y)
            Else
                z = SurfaceCalculations.Y_SurfaceGeneral(c, ad.X, d, ft)
            End If

            Dim aa As Double = w.StressPoints(x).PYpileRES(BinaryResources.GetInt(1)).VBOT_XX
            Dim ab, ag, ah As Double
            Dim ai As Double = BinaryResources.GetDouble(8)
            Dim am As Double = BinaryResources.GetDouble(9)
            For j As Integer = BinaryResources.GetInt(0) To CInt(ac) Step BinaryResources.GetInt(0)
                'CALCULATELOADFACTOR
                ' GIVE THE LOADCALCULATED TO THIS TAKEN AS 1 LOAD
                If w.StressPoints(c).SVeff(j) > BinaryResources.GetDouble(8) Then
                    ab = w.StressPoints(x).PYpileRES(j).VBOT_XX
                    ag = -(aa - ab)
                    If ag <> BinaryResources.GetDouble(8) Then
                        Dim aj As Double = w.StressPoints(x).X(j) + w.StressPoints(x).D_Shaft(j) * d.ProjectInfo.x / BinaryResources.GetDouble(11)
                        Dim ak As Double = ad.Y
                        Dim al As Double = w.StressPoints(x).Z(j)
                        ah = ag * Math.Cos(ai)
                        ag *= Math.Sin(ai)

                        SoilSpringSetup.MseCalculator.Calculate_HorPointLoad_Sx_Wall(ah, ag, z, aj, ak, al, c, b, a, BinaryResources.GetInt(1) <> 0, d, am)

                    End If
                    ' aa moves only at points that pass the SVeff test, so skipped changes carry
                    ' into the next counted increment.
                    aa = ab

                End If
            Next

        End Sub

    End Class
End Module
