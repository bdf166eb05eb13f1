Imports System.Math

Partial Module SlopeStability2

    Partial Class Slice

        ''' <summary>
        ''' Builds the head-to-tail force polygon of slice sli in vx and vy. Each vertex is the
        ''' previous one shifted by one force term, so the order of the blocks below fixes the
        ''' polygon's shape. The incoming arrays are re-dimensioned and their old contents are
        ''' dropped. ForceXunbalance reads the first and last x values of the result.
        ''' </summary>
        Sub GenerateSliceForcePolygonPathNew(ByRef sli As Slice, ByRef vx() As Double, ByRef vy() As Double, ByRef SPH As ProjectInfoHelper.ProjectInfo2)

            ' The arrays start at the size set by GetInt(3). Every later ReDim Preserve resizes
            ' them to m + GetInt(0) entries and keeps the vertices already written, so the final
            ' length follows how many terms were applied.
            ReDim vx(BinaryResources.GetInt(3) - 1)
            ReDim vy(BinaryResources.GetInt(3) - 1)

            ' m is the index of the newest vertex. Each term advances m by GetInt(0) and offsets
            ' from the vertex at m - GetInt(0), so every new point is relative to the one written
            ' just before it.
            Dim m As Integer = BinaryResources.GetInt(0)
            Dim sw As String = ("Modules_Deepex_MC_Variables\Slope_Stability\Analyses_Folder\Slice_Puck_Details_" & SPH.Material & "_Pan_" & SPH.Panel)
            Dim HydAng As Double = sli.ForceInclination
            Dim SlAng As Double = sli.BaseAngle

            ' The vertex at index GetInt(1) is the reference point whose x ForceXunbalance
            ' compares with the last vertex; its y carries LoadFactor.
            vx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            vy(BinaryResources.GetInt(1)) = sli.LoadFactor

            vx(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            vy(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)

            ' Each optional block is skipped when its term equals GetDouble(8), so an absent force
            ' adds no vertex and no array growth. This term shifts only y, downward.
            If sli.ExternalForceB <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0))
                vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.ExternalForceB
            End If

            ' HorizontalDelta moves the path in x only; y is carried over unchanged.
            If sli.HorizontalDelta <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) - sli.HorizontalDelta
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' The inclined load is resolved along HydAng, with sine going to x and cosine to y,
            ' and both are subtracted. Example: HydAng = 0 gives Sin = 0 and Cos = 1, so x is
            ' unchanged and y drops by the whole ExternalLoad.
            If sli.ExternalLoad <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                'this is a full force, therefore sin/cos must be applied
                vx(m) = vx(m - BinaryResources.GetInt(0)) - sli.ExternalLoad * Math.Sin(HydAng)
                vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.ExternalLoad * Math.Cos(HydAng)
            End If

            ' Resolved with the same angle and signs as ExternalLoad, so the two loads form
            ' consecutive edges in the same direction.
            If sli.AuxiliaryLoad <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                'this is a full force, therefore sin/cos must be applied
                vx(m) = vx(m - BinaryResources.GetInt(0)) - sli.AuxiliaryLoad * Math.Sin(HydAng)
                vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.AuxiliaryLoad * Math.Cos(HydAng)
            End If

            ' Kappa, which SetTensionSlice fills for right-hand slices, is subtracted in x.
            If sli.Kappa <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) - sli.Kappa
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' Horizontal-only shift subtracted in x, with the same handling as Kappa.
            If sli.BottomShift <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) - sli.BottomShift
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' Multiplying by DR_Side makes the sign of this vertical step follow the slice
            ' direction.
            If sli.LeftLoad <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0))
                vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.LeftLoad * sli.DR_Side
            End If

            ' This vertex is added unconditionally, so every polygon has at least this step after
            ' its start vertices. Example: BaseAngle = 0 puts the whole Area on y and none on x.
            m += BinaryResources.GetInt(0)
            ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
            ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
            vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.Area * Math.Sin(sli.BaseAngle)
            vy(m) = vy(m - BinaryResources.GetInt(0)) + sli.Area * Math.Cos(sli.BaseAngle)

            ' ForwardIncrement, which SetTensionSlice fills for left-hand slices, is added in x,
            ' opposite in sign to Kappa above.
            If sli.ForwardIncrement <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.ForwardIncrement
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' ExtraLoadX adds a pure x step.
            If sli.ExtraLoadX <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.ExtraLoadX
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If


            ' Uses the same DR_Side scaling as LeftLoad but the opposite sign.
            If sli.InterSliceForceLeft <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0))
                vy(m) = vy(m - BinaryResources.GetInt(0)) + sli.InterSliceForceLeft * sli.DR_Side
            End If

            ' This step is also unconditional. The x part takes the absolute value of
            ' EffectiveForce*Cos(SlAng), so its sign comes from DR_Side alone, while the y part
            ' keeps the sign of EffectiveForce. Example: EffectiveForce = -10, SlAng = 0, DR_Side
            ' = 1 gives x += 10 and y unchanged.
            m += BinaryResources.GetInt(0)
            ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
            ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)

            vx(m) = vx(m - BinaryResources.GetInt(0)) + System.Math.Abs(sli.EffectiveForce * Math.Cos(SlAng)) * sli.DR_Side
            vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.EffectiveForce * Math.Sin(SlAng) * sli.DR_Side
            m = m

            ' Unlike the other blocks, this one tests with > rather than <>, so a BaseShearForce
            ' below GetDouble(8) adds no vertex.
            If sli.BaseShearForce > BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.BaseShearForce * Math.Sin(SlAng)
                vy(m) = vy(m - BinaryResources.GetInt(0)) + sli.BaseShearForce * Math.Cos(SlAng)
            End If


            ' BottomWaterForce lowers y only.
            If sli.BottomWaterForce <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0))
                vy(m) = vy(m - BinaryResources.GetInt(0)) - sli.BottomWaterForce
            End If

            ' Nu, which Force_GenerateMomentsForcesXYToSlices accumulates, is added in x.
            If sli.Nu <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.Nu
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' Bearing is added in x only.
            If sli.Bearing <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0)) + sli.Bearing
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

            ' ExtraLoadY3 raises y only.
            If sli.ExtraLoadY3 <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = vx(m - BinaryResources.GetInt(0))
                vy(m) = vy(m - BinaryResources.GetInt(0)) + sli.ExtraLoadY3
            End If

            ' This last vertex sets x to GetDouble(8) instead of offsetting it. It then shares x
            ' with the start vertices, which ForceXunbalance compares against.
            If sli.BoundaryPressure <> BinaryResources.GetDouble(8) Then
                m += BinaryResources.GetInt(0)
                ReDim Preserve vx(m + BinaryResources.GetInt(0) - 1)
                ReDim Preserve vy(m + BinaryResources.GetInt(0) - 1)
                vx(m) = BinaryResources.GetDouble(8)
                vy(m) = vy(m - BinaryResources.GetInt(0))
            End If

        End Sub

        ''' <summary>
        ''' Runs a cheap bounding-box test first, then interpolates the top edge (LeftHead to
        ''' RightHead) and the bottom edge (BottomLeftY to BottomLevel) at x. All bounds are
        ''' inclusive, so points on an edge count as inside. If LeftX &gt; RightX, no point passes.
        ''' </summary>
        Public Function PointInSlice(ByRef x As Double, ByRef y As Double) As Boolean
            PointInSlice = False
            '---------------------------------------- check if between the two lines
            If x >= LeftX AndAlso x <= RightX = True Then

                If y <= Math.Max(LeftHead, RightHead) AndAlso y >= Math.Min(BottomLeftY, BottomLevel) Then
                    '----------------------------------
                    Dim topYAtX As Double = GeometryHelpers.Find_VALinBetweenX(x, LeftX, LeftHead, RightX, RightHead)
                    Dim bottomYAtX As Double = GeometryHelpers.Find_VALinBetweenX(x, LeftX, BottomLeftY, RightX, BottomLevel)
                    If y <= topYAtX = True AndAlso y >= bottomYAtX = True Then
                        '---------------------------------- found the slice
                        PointInSlice = True
                    End If
                End If

            End If

        End Function

        ''' <summary>
        ''' Chooses the left edge when i &lt;= GetInt(1) and the right edge otherwise. On the chosen
        ''' edge the depth is squared and scaled by SOF.Height and SPH.Gap, then divided by
        ''' GetDouble(11). Example: depth 2, Height 10, Gap 1 gives H = 40 / GetDouble(11). The
        ''' result feeds the polygon through ForwardIncrement or Kappa.
        ''' </summary>
        Public Function SetTensionSlice(ByRef i As Integer, ByRef TC As Boolean, ByRef SOF As FlowBoundaryHelpers.FlowSettings, ByRef SPH As ProjectInfoHelper.ProjectInfo2)

            Dim H As Double

            If i <= BinaryResources.GetInt(1) Then
                H = (LeftHead - BottomLeftY) * SOF.Height * SPH.Gap * (LeftHead - BottomLeftY) / BinaryResources.GetDouble(11)
                ForwardIncrement = H
                Eta = LeftHead
            Else
                H = (RightHead - BottomLevel) * SOF.Height * SPH.Gap * (RightHead - BottomLevel) / BinaryResources.GetDouble(11)
                Kappa = H
                RightSurfaceY = RightHead
            End If

        End Function

        ''' <summary>
        ''' Rebuilds the whole polygon on each call and returns the x of the reference vertex minus
        ''' the x at the upper bound that GetUpperBound(GetInt(1)) reports. It therefore depends on
        ''' every term in GenerateSliceForcePolygonPathNew.
        ''' </summary>
        Public Function ForceXunbalance(ByRef SPH As ProjectInfoHelper.ProjectInfo2) As Double

            Dim VX(), VY() As Double
            Dim sli As Slice = Me
            GenerateSliceForcePolygonPathNew(sli, VX, VY, SPH)
            ForceXunbalance = VX(BinaryResources.GetInt(1)) - VX(VX.GetUpperBound(BinaryResources.GetInt(1)))

        End Function

        ''' <summary>
        ''' Resolves the slice loads against the base inclination Gap. Base is the normal-resolved
        ''' sum times Tan(FrictionAngle) plus cohesion over Length. Crest resolves the same groups
        ''' along the base. The DR_Side branch mirrors the horizontal group.
        ''' </summary>
        Sub MP_SetRiTi()

            If DR_Side <= BinaryResources.GetInt(1) Then
                ' Vertical terms take Cos(Gap) and horizontal terms take Sin(Gap). The inclined
                ' external and auxiliary loads are projected with Cos(Head - Gap), and
                ' BaseShearForce is subtracted before the friction factor is applied.
                Base =
                    ((ExternalForceB + BottomWaterForce + LoadFactor * (BinaryResources.GetDouble(9) - Anchor)) * Math.Cos(Gap) _
                    - (-HorizontalDelta + Nu + ForwardIncrement - Kappa + LoadFactor * Curvature) * Math.Sin(Gap) + (ExternalLoad + AuxiliaryLoad) * Math.Cos(Head - Gap) - BaseShearForce) * Math.Tan(FrictionAngle) _
                    + Cohesion2 * Length + AdditionalCohesion * (BinaryResources.GetDouble(8))
                ' Uses the same three groups with sine and cosine swapped. The inclined loads
                ' enter through -Sin(Head - Gap).
                Crest =
                    (ExternalForceB + BottomWaterForce + LoadFactor * (BinaryResources.GetDouble(9) - Anchor)) * Math.Sin(Gap) _
                + (ForwardIncrement - Kappa - HorizontalDelta + Nu + Curvature * LoadFactor) * Math.Cos(Gap) _
                - (ExternalLoad + AuxiliaryLoad) * Math.Sin(Head - Gap)


            Else
                ' Mirror of the first branch. The horizontal group changes sign, Curvature enters
                ' as an absolute value, and UpliftForce is added to Base only on this side.
                Base =
                   ((ExternalForceB + BottomWaterForce + LoadFactor * (BinaryResources.GetDouble(9) - Anchor)) * Math.Cos(Gap) _
                   - (HorizontalDelta - Nu - ForwardIncrement + Kappa + LoadFactor * Math.Abs(Curvature)) * Math.Sin(Gap) + (ExternalLoad + AuxiliaryLoad) * Math.Cos(Head - Gap) - BaseShearForce) * Math.Tan(FrictionAngle) _
                   + Cohesion2 * Length + UpliftForce + AdditionalCohesion * (BinaryResources.GetDouble(8))

                ' Mirror of the first Crest, with the horizontal group negated and |Curvature| in
                ' place of Curvature.
                Crest =
             (ExternalForceB + BottomWaterForce + LoadFactor * (BinaryResources.GetDouble(9) - Anchor)) * Math.Sin(Gap) _
         + (-ForwardIncrement + Kappa + HorizontalDelta - Nu + Math.Abs(Curvature) * LoadFactor) * Math.Cos(Gap) _
         - (ExternalLoad + AuxiliaryLoad) * Math.Sin(Head - Gap)

            End If

        End Sub

        ''' <summary>
        ''' Evaluates the interslice function at the slice's left and right x. MP_SetPHI, MP_FSmin
        ''' and MP_SetPSIminus1 read these two values, so this must run before them.
        ''' </summary>
        Sub MP_SetFiX(ByRef KINT As Double, ByRef n As Double, ByRef Kmin As Double, ByRef kmax As Double)
            'every slice holds its own values
            CoefficientLeft = MP_FxSIN(LeftX, Kmin, kmax, KINT, n)
            Bulge = MP_FxSIN(RightX, Kmin, kmax, KINT, n)

        End Sub

        ''' <summary>
        ''' Normalises x to (x - Kmin)/(kmax - Kmin), raises it to n, scales it by GetDouble(10),
        ''' takes the sine and raises that to KINT. Example: x = Kmin gives 0^n = 0 for n &gt; 0,
        ''' Sin(0) = 0, and a result of 0 for KINT &gt; 0. With kmax = Kmin, Double division yields
        ''' infinity or NaN rather than throwing.
        ''' </summary>
        Public Function MP_FxSIN(ByRef xaa As Double, ByRef Kmin As Double, ByRef kmax As Double, ByRef KINT As Double, ByRef n As Double) As Double

            MP_FxSIN =
            Sin(BinaryResources.GetDouble(10) * ((xaa - Kmin) / (kmax - Kmin)) ^ n) ^ KINT

        End Function

        ''' <summary>
        ''' When DR_Side &lt;= GetInt(1) the right-edge value Bulge is used; otherwise the left-edge
        ''' value CoefficientLeft is used. The friction part and the ZP part share the same
        ''' SN-scaled mixing of Sin(Gap) and Cos(Gap).
        ''' </summary>
        Sub MP_SetPHI(ByRef SN As Double, ByRef ZP As Double)


            If DR_Side <= BinaryResources.GetInt(1) Then
                PhiTerm = (Sin(Gap) - SN * Bulge * Cos(Gap)) * Tan(FrictionAngle) + (Cos(Gap) + SN * Bulge * Sin(Gap)) * ZP
            Else
                PhiTerm = (Sin(Gap) - SN * CoefficientLeft * Cos(Gap)) * Tan(FrictionAngle) + (Cos(Gap) + SN * CoefficientLeft * Sin(Gap)) * ZP
            End If

        End Sub

        ''' <summary>
        ''' Returns the ratio of the friction part to the ZJ-weighted denominator, with the same
        ''' edge choice as MP_SetPHI. When Cos(Gap) + ZJ*f*Sin(Gap) is zero, Double division gives
        ''' infinity or NaN.
        ''' </summary>
        Function MP_FSmin(ByRef ZJ As Double) As Double

            If DR_Side <= BinaryResources.GetInt(1) Then
                MP_FSmin = -(Sin(Gap) - ZJ * Bulge * Cos(Gap)) * Tan(FrictionAngle) / (Cos(Gap) + ZJ * Bulge * Sin(Gap))
            Else
                MP_FSmin = -(Sin(Gap) - ZJ * CoefficientLeft * Cos(Gap)) * Tan(FrictionAngle) / (Cos(Gap) + ZJ * CoefficientLeft * Sin(Gap))
            End If

        End Function

        ''' <summary>
        ''' The edge choice is the reverse of MP_SetPHI: CoefficientLeft is used when DR_Side &lt;=
        ''' GetInt(1), and Bulge otherwise. The whole expression is divided by ZJ.
        ''' </summary>
        Function MP_SetPSIminus1(ByRef sn As Double, ByRef ps As Double, ByRef ZJ As Double) As Double

            If DR_Side <= BinaryResources.GetInt(1) Then
                MP_SetPSIminus1 = ((Sin(Gap) - sn * CoefficientLeft * Cos(Gap)) * Tan(FrictionAngle) + (Cos(Gap) + sn * CoefficientLeft * Sin(Gap)) * ps) / ZJ
            Else
                MP_SetPSIminus1 = ((Sin(Gap) - sn * Bulge * Cos(Gap)) * Tan(FrictionAngle) + (Cos(Gap) + sn * Bulge * Sin(Gap)) * ps) / ZJ
            End If

        End Function

        ''' <summary>
        ''' Solves the base normal force. The numerator gathers the vertical loads, the
        ''' DR_Side-signed interslice terms, the base shear and a cohesion term divided by v. The
        ''' denominator mixes Cos(Gap) with the friction term, also divided by v. External, loading
        ''' and side terms come from s, while AuxiliaryLoad is read from this instance.
        ''' </summary>
        Function MP_CalculateN(ByRef s As Slice, ByRef NR As Double, ByRef v As Double) As Double
            'calculates the normal force on the slice
            MP_CalculateN =
               ((s.ExternalLoad + AuxiliaryLoad) * Cos(s.ForceInclination) + s.LoadFactor * (BinaryResources.GetDouble(9) - s.Anchor) + s.BottomWaterForce + s.ExternalForceB _
                    - s.DR_Side * s.InterSliceForceLeft + s.DR_Side * s.LeftLoad - s.BaseShearForce * Cos(s.Gap) _
                    - s.Cohesion2 * s.Length * Sin(s.Gap) / v) / (Cos(s.Gap) + Tan(s.FrictionAngle) * Sin(s.Gap) / v)

        End Function

        ''' <summary>
        ''' Computes lever arms about the height Ym taken from the two base y values of s. The sign
        ''' branch uses this instance's DR_Side, while all terms come from s.
        ''' </summary>
        Public Function MP_CalculateMXslice(ByRef s As Slice) As Double

            Dim Ym As Double = BinaryResources.GetDouble(17) * (s.BottomLeftY + s.BottomLevel)
            If DR_Side <= BinaryResources.GetInt(1) Then
                MP_CalculateMXslice =
                  (s.MomentCoefficientLeft * (s.CentroidLeftX - Ym) - s.Abscissa * (s.CentroidRightX - Ym))
            Else
                MP_CalculateMXslice =
                 (s.Abscissa * (s.CentroidRightX - Ym) - s.MomentCoefficientLeft * (s.CentroidLeftX - Ym))
            End If

        End Function

        ''' <summary>
        ''' Adds the force's Sin(angle) component to ExternalForceB and its Cos(angle) component to
        ''' HorizontalDelta. When addMoment is set, it also adds the force's moment about the point
        ''' (GetDouble(17)*(LeftX+RightX), GetDouble(17)*(BottomLevel+BottomLeftY)) to Gradient.
        ''' side flips the moment's sign convention. Example: angle = 0 puts all of force into
        ''' HorizontalDelta.
        ''' </summary>
        Sub Force_GenerateMomentsForcesToSlices(ByRef force As Double, ByRef xLoc As Double,
                ByRef yLoc As Double, ByRef angle As Double, ByRef side As Integer, ByRef addMoment As Boolean)
            ExternalForceB += force * Math.Sin(angle)
            HorizontalDelta += force * Math.Cos(angle)
            If addMoment = True Then
                If side <= BinaryResources.GetInt(1) Then
                    'the section of interest is on the left side
                    Gradient += (-(force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (xLoc - BinaryResources.GetDouble(17) * (LeftX + RightX)))
                Else
                    'the section of interest is on the right side
                    Gradient += ((force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (BinaryResources.GetDouble(17) * (LeftX + RightX) - xLoc))
                End If
            End If

        End Sub

        ''' <summary>
        ''' With abs set, the two force components are added as absolute values, but the moment
        ''' still uses the signed components. With abs cleared, this matches the six-argument
        ''' overload.
        ''' </summary>
        Sub Force_GenerateMomentsForcesToSlices(ByRef force As Double, ByRef xLoc As Double,
                ByRef yLoc As Double, ByRef angle As Double, ByRef side As Integer, ByRef addMoment As Boolean, abs As Boolean)

            If abs = True Then
                ExternalForceB += System.Math.Abs(force * Math.Sin(angle))
                HorizontalDelta += System.Math.Abs(force * Math.Cos(angle))
                If addMoment = True Then
                    If side <= BinaryResources.GetInt(1) Then
                        'the section of interest is on the left side
                        Gradient += (-(force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (xLoc - BinaryResources.GetDouble(17) * (LeftX + RightX)))
                    Else
                        'the section of interest is on the right side
                        Gradient += ((force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (BinaryResources.GetDouble(17) * (LeftX + RightX) - xLoc))
                    End If
                End If
            Else
                ExternalForceB += force * Math.Sin(angle)
                HorizontalDelta += force * Math.Cos(angle)
                If addMoment = True Then
                    If side <= BinaryResources.GetInt(1) Then
                        'the section of interest is on the left side
                        Gradient += (-(force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (xLoc - BinaryResources.GetDouble(17) * (LeftX + RightX)))
                    Else
                        'the section of interest is on the right side
                        Gradient += ((force) * Math.Cos(angle) * (yLoc - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + (force * Math.Sin(angle)) * (BinaryResources.GetDouble(17) * (LeftX + RightX) - xLoc))
                    End If
                End If

            End If


        End Sub

        ''' <summary>
        ''' cx always goes into Nu, while cy goes into BottomWaterForce only when addVertical is
        ''' set. The moment still includes cy whether or not it was added.
        ''' </summary>
        Sub Force_GenerateMomentsForcesXYToSlices(ByRef cx As Double, ByRef cy As Double, ByRef xm As Double, ByRef ym As Double,
                                                         ByRef side As Integer, ByRef addMoment As Boolean, ByRef addVertical As Boolean)

            Nu += cx
            If addVertical = True Then
                BottomWaterForce += cy
            End If

            If addMoment = True Then
                If side <= BinaryResources.GetInt(1) Then
                    Gradient += (cx * (ym - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + cy * (xm - BinaryResources.GetDouble(17) * (LeftX + RightX)))
                Else
                    Gradient += ((-cx) * (ym - (BottomLevel + BottomLeftY) * BinaryResources.GetDouble(17)) + cy * (BinaryResources.GetDouble(17) * (LeftX + RightX) - xm))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves the nail force relative to the base, using angle + BaseAngle, into Deviation
        ''' and Dn. side does not affect the result.
        ''' </summary>
        Sub Force_GenerateNormalNailForcesToSlices(ByRef ftl As Double, ByRef angle As Double, ByRef side As Integer)
            Deviation += ftl * Math.Sin(angle + BaseAngle)
            Dn += ftl * Math.Cos(angle + BaseAngle)
        End Sub

        ''' <summary>
        ''' this version can keep the second component always positive
        ''' </summary>
        Sub Force_GenerateNormalNailForcesToSlices(ByRef ftl As Double, ByRef angle As Double, ByRef side As Integer, InpTsGuess As Boolean)
            ' Deviation keeps its sign in both modes; only the Dn component changes with
            ' InpTsGuess.
            Deviation += ftl * Math.Sin(angle + BaseAngle)
            If InpTsGuess = True Then
                Dn += Math.Abs(ftl * Math.Cos(angle + BaseAngle))
            Else
                Dn += ftl * Math.Cos(angle + BaseAngle)
            End If
        End Sub

        ''' <summary>
        ''' Turns a trapezoidal surcharge along the segment (b1,b2)-(bx,by) into two resultants. FF
        ''' is applied horizontally and ff2 vertically, each at its trapezoid centroid, through
        ''' Force_GenerateMomentsForcesXYToSlices. cb becomes addMoment and bf becomes addVertical.
        ''' </summary>
        Sub Surcharge_GenerateMomentsForcesXYToSlice(ByRef a1 As Double, ByRef a2 As Double, ByRef b1 As Double, ByRef b2 As Double,
                                                     ByRef c1 As Double, ByRef c2 As Double, ByRef bx As Double, ByRef by As Double,
                        ByRef SingleSurchargeForceSliceLink As Integer, ByRef cb As Boolean, ByRef bf As Boolean)

            Dim FF As Double
            Dim ff2 As Double
            ' Segment length between (b1,b2) and (bx,by). Each resultant is GetDouble(17) times
            ' its two end intensities summed, times this length. Example: a1 = 2, c1 = 4 and
            ' length 3 give FF = GetDouble(17)*18.
            Dim segLength As Double = Math.Sqrt((bx - b1) ^ BinaryResources.GetDouble(11) + (by - b2) ^ BinaryResources.GetDouble(11))
            FF = BinaryResources.GetDouble(17) * (a1 + c1) * segLength
            ff2 = BinaryResources.GetDouble(17) * (a2 + c2) * segLength

            Dim xm1, ym1, xm2, ym2 As Double
            Dim FGS As Double

            ' The centroid helper writes xm1 and ym1 by reference. If it returns False or FF
            ' equals GetDouble(8), nothing is applied. FGS fills the vertical slot so FF acts as a
            ' horizontal component only.
            If FF <> BinaryResources.GetDouble(8) AndAlso GeometryHelpers.Find_Centroid_TrapezoidVals(b1, b2, bx, a1, by, c1, xm1, ym1) = True Then
                FGS = BinaryResources.GetDouble(8)
                Force_GenerateMomentsForcesXYToSlices(FF, FGS, xm1, ym1, SingleSurchargeForceSliceLink, cb, bf)
            End If
            ' Here the roles swap: FGS fills the horizontal slot and ff2 is passed as the vertical
            ' component, so it reaches BottomWaterForce only when bf is set.
            If ff2 <> BinaryResources.GetDouble(8) AndAlso GeometryHelpers.Find_Centroid_TrapezoidVals(b1, b2, bx, a2, by, c2, xm2, ym2) = True Then
                FGS = BinaryResources.GetDouble(8)
                Force_GenerateMomentsForcesXYToSlices(FGS, ff2, xm2, ym2, SingleSurchargeForceSliceLink, cb, bf)
            End If

        End Sub

    End Class

End Module
