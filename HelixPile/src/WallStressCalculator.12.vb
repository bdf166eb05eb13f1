Partial Module WallStressCalculator

    ''' <summary>
    ''' Sums the sliding resistance along the base over each bottom point pair of each line segment
    ''' from index 1 on; segment 0 is skipped. Each pair adds an adhesion term from the averaged
    ''' cohesion and a friction term from the averaged normal stress times tan of the reduced
    ''' friction value. If anything throws, the function returns 0, because the result is assigned
    ''' only after the loops finish.
    ''' </summary>
    Public Function Calc_RT_Wall_BaseShear(ByRef LDIR As Integer, ByRef r As WallData, ByRef f As StageListHelpers.StageSettings,
                                           ByVal UseEles As Boolean, ByRef WMaterial As WallAnalysis.RetainingWall) As Double
        Dim tempS As Double
        Dim BaseShear As Double
        Dim WALLLayer As Integer
        Dim ETlayer As Integer
        Dim i As Integer
        Dim S_Pasive As Double
        Dim R_Pasiv As Double
        Dim Stiff As Double, AreaV As Double

        ' Percentages become factors: 60 becomes 0.6.
        Dim DatcAdhesionPer As Double = WMaterial.adhesionPer / 100
        Dim friPerReduced As Double = WMaterial.BaseDeltaPercent / 100

        ' For GeneralType 0, both factors are further scaled by WidthH/SpaceH and the steps are
        ' written to the report. Adhesion of 50 % with WidthH 2 and SpaceH 4 gives 0.5 × 0.5 =
        ' 0.25.
        If r.GeneralType = 0 Then
            f.MyXML.Add_FractionSimple("ضریب اصطکاک بوسيله نسبت  ", "", " جابجايي ديوار به عرض شالوده", "", "  جابجایی دیوار انتخابی  ", "", Math.Round(r.WidthH / r.SpaceH, 2), "")

            DatcAdhesionPer = DatcAdhesionPer * (r.WidthH / r.SpaceH)
            friPerReduced = friPerReduced * (r.WidthH / r.SpaceH)

            f.MyXML.Add_TwoParameterMultiply("مقدار ضریب چسبندگی", "در", " در نسبت", "", WMaterial.adhesionPer & " %", "", Math.Round((DatcAdhesionPer * 100), 3), "به عنوان ضریب چسبندگی خاک و فونداسیون در نظر گرفته می شود")

            f.MyXML.Add_TwoParameterMultiply("ضریب اصطکاک بین فونداسیون و خاک نیز " & GeometryHelpers.ConfigTextTen, "در", " در نسبت", "", WMaterial.BaseDeltaPercent, "", Math.Round((friPerReduced * 100), 2), "محاسبه شده است")
        Else
            f.MyXML.Add_SimpleEqual("مقدار ضریب چسبندگی", "در", WMaterial.adhesionPer, "به عنوان ضریب چسبندگی خاک و فونداسیون در نظر گرفته می شود")
            f.MyXML.Add_SimpleEqual("ضریب اصطکاک بین فونداسیون و خاک نیز " & GeometryHelpers.ConfigTextTen, "در", WMaterial.BaseDeltaPercent, "محاسبه شده است")

        End If

        'Retention part

        If r.useUserPTS = True Then
            Try
                For i = 1 To r.LineSegments.GetUpperBound(0)
                    If r.LineSegments(i).xp Is Nothing = False Then

                        If r.LineSegments(i).IsAtBot Is Nothing = False Then

                            ' The segment angle runs from the second-to-last point to point 1, so
                            ' XCosLocal is 1 for a horizontal base.
                            ETlayer = r.LineSegments(i).xp.GetUpperBound(0) - 1
                            Dim SegmentAngle = FindAnglefromX(r.LineSegments(i).xp(ETlayer), r.LineSegments(i).yp(ETlayer), r.LineSegments(i).xp(1), r.LineSegments(i).yp(1))
                            Dim XCosLocal As Double = Math.Abs((Math.Cos(SegmentAngle)))
                            For WALLLayer = 1 To r.LineSegments(i).xp.GetUpperBound(0) - 1
                                If r.LineSegments(i).IsAtBot(WALLLayer) = True Then

                                    ' Cohesion and friction are averaged from this point's start
                                    ' value (ci, fri) and the next point's end value (cj, frj).
                                    ' Math.Tan below takes radians, so the friction values are
                                    ' used as radians.
                                    tempS = 0.5 * (r.LineSegments(i).ci(WALLLayer) + r.LineSegments(i).cj(WALLLayer + 1))
                                    R_Pasiv = 0.5 * (r.LineSegments(i).fri(WALLLayer) + r.LineSegments(i).frj(WALLLayer + 1))

                                    R_Pasiv = R_Pasiv * friPerReduced
                                    ' With user points the true sloped length is used; the other
                                    ' branch uses only the horizontal length.
                                    AreaV = Math.Abs(Math.Sqrt((r.LineSegments(i).xp(WALLLayer) - r.LineSegments(i).xp(WALLLayer + 1)) ^ 2 + (r.LineSegments(i).yp(WALLLayer) - r.LineSegments(i).yp(WALLLayer + 1)) ^ 2))
                                    Stiff = 0
                                    ' With UseEles, adhesion counts only where both end stresses
                                    ' are positive; otherwise it always counts.
                                    If UseEles = True Then
                                        If r.LineSegments(i).st(WALLLayer, LDIR) > 0 And r.LineSegments(i).st(WALLLayer + 1, LDIR) > 0 Then
                                            Stiff = AreaV * tempS * DatcAdhesionPer
                                        End If
                                    Else
                                        Stiff = AreaV * tempS * DatcAdhesionPer
                                    End If
                                    ' Length 2, cohesion 10 and factor 0.5 give an adhesion term
                                    ' of 10. Stresses 20 and 30 average 25, and tan(0.5) ≈ 0.546
                                    ' gives about 13.66, or 27.3 over the length, so Stiff ≈ 37.3.
                                    ' A non-positive S_Pasive adds nothing.
                                    S_Pasive = 0.5 * (r.LineSegments(i).st(WALLLayer, LDIR) + r.LineSegments(i).st(WALLLayer + 1, LDIR)) * Math.Tan(R_Pasiv)

                                    If S_Pasive > 0 Then
                                        Stiff = Stiff + AreaV * S_Pasive

                                    End If

                                    ' Only the horizontal share of the resistance is added.
                                    BaseShear = BaseShear + Stiff * XCosLocal

                                    ' For a sloped base, the normal stress times sin of the angle
                                    ' times DR_Side adds a further component.
                                    If XCosLocal <> 1 Then
                                        S_Pasive = 0.5 * (r.LineSegments(i).st(WALLLayer, LDIR) + r.LineSegments(i).st(WALLLayer + 1, LDIR)) * Math.Sin(SegmentAngle)
                                        Stiff = AreaV * S_Pasive * f.DR_Side
                                        BaseShear = BaseShear + Stiff
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                Calc_RT_Wall_BaseShear = BaseShear
            Catch ex As Exception
            End Try
        Else
            Try
                For i = 1 To r.LineSegments.GetUpperBound(0)
                    If r.LineSegments(i).xp Is Nothing = False Then
                        If r.LineSegments(i).IsAtBot Is Nothing = False Then

                            For WALLLayer = 1 To r.LineSegments(i).xp.GetUpperBound(0) - 1
                                If r.LineSegments(i).IsAtBot(WALLLayer) = True Then
                                    tempS = 0.5 * (r.LineSegments(i).ci(WALLLayer) + r.LineSegments(i).cj(WALLLayer + 1))
                                    R_Pasiv = 0.5 * (r.LineSegments(i).fri(WALLLayer) + r.LineSegments(i).frj(WALLLayer + 1))

                                    R_Pasiv = R_Pasiv * friPerReduced
                                    AreaV = Math.Abs(r.LineSegments(i).xp(WALLLayer) - r.LineSegments(i).xp(WALLLayer + 1))


                                    Stiff = 0
                                    If UseEles = True Then
                                        If r.LineSegments(i).sy(WALLLayer, LDIR) > 0 And r.LineSegments(i).sy(WALLLayer + 1, LDIR) > 0 Then
                                            Stiff = AreaV * tempS * DatcAdhesionPer
                                        End If
                                    Else
                                        Stiff = AreaV * tempS * DatcAdhesionPer
                                    End If

                                    S_Pasive = 0.5 * (r.LineSegments(i).sy(WALLLayer, LDIR) + r.LineSegments(i).sy(WALLLayer + 1, LDIR)) * Math.Tan(R_Pasiv)

                                    If S_Pasive > 0 Then
                                        Stiff = Stiff + AreaV * S_Pasive
                                    End If

                                    BaseShear = BaseShear + Stiff

                                End If
                            Next
                        End If
                    End If
                Next
                Calc_RT_Wall_BaseShear = BaseShear

            Catch ex As Exception

            End Try
        End If


    End Function

    ''' <summary>
    ''' Computed only when EQ_Use is set; otherwise EQX, EQY and Meq keep the caller's values. The
    ''' factor (1 - LDIR) gives Kx for LDIR 0 and zero for LDIR 1. With ztw 100, Kx 0.2, Ky 0.1 and
    ''' LDIR 0, EQX is 20 and EQY is 10. Meq is EQX × (xtf - ztf) plus EQY × (yBase - xbase).
    ''' </summary>
    Public Sub Calc_RT_Wall_EQ(ByRef WMaterial As StageListHelpers.StageSettings, ByRef yBase As Double, ByRef ztf As Double, ByRef ztw As Double, ByRef xbase As Double, ByRef xtf As Double,
                               ByRef LDIR As Integer, ByVal Kx As Double, ByVal Ky As Double, ByRef EQX As Double, ByRef EQY As Double, ByRef Meq As Double)
        If WMaterial.EQ_Use Then
            Dim cra As Double
            cra = (Kx * (1 - LDIR))
            EQX = ztw * cra

            EQY = ztw * Ky
            Meq = EQX * (xtf - ztf)
            Meq = Meq + EQY * (yBase - xbase)
        End If

    End Sub

    ''' <summary>
    ''' Sums the load resting on the wall over each segment whose first point is not at the bottom.
    ''' The load sy + up at adjacent points forms a trapezoid whose area is added to the mass, with
    ''' its x centroid and a load-weighted y. The outputs are set only if the total is positive;
    ''' exceptions are swallowed and leave them as passed.
    ''' </summary>
    Public Sub Calc_RT_Wall_RETmass(ByRef LDIR As Integer, ByRef r As WallData, ByRef f As WallAnalysis.RetainingWall,
                                    ByRef WMaterial As StageListHelpers.StageSettings, ByRef Res_Mass As Double, ByRef xMass As Double, ByRef real_moment_centerX As Double, ByRef real_moment_centerY As Double, ByRef ET As CountryLookup.ProjectModel)

        Dim WALLLayer As Integer, ETlayer As Integer
        Dim SURounded As Double, XCosLocal As Double
        Dim xa As Double, xb As Double, ya As Double, yb As Double, tyb As Double
        Dim tW As Double, tWxt As Double, zxt As Double
        Dim tz As Double, tZya As Double
        Dim tEr As Object
        Try

            For ETlayer = 1 To r.LineSegments.GetUpperBound(0)
                If r.LineSegments(ETlayer).IsAtBot(1) = False Then
                    If r.LineSegments(ETlayer).xp Is Nothing = False Then
                        For WALLLayer = 1 To r.LineSegments(ETlayer).xp.GetUpperBound(0) - 1
                            Dim W1 As Double
                            Dim W2 As Double
                            W1 = r.LineSegments(ETlayer).sy(WALLLayer, LDIR) + r.LineSegments(ETlayer).up(WALLLayer, LDIR)
                            W2 = r.LineSegments(ETlayer).sy(WALLLayer + 1, LDIR) + r.LineSegments(ETlayer).up(WALLLayer + 1, LDIR)
                            xa = r.LineSegments(ETlayer).xp(WALLLayer)
                            xb = r.LineSegments(ETlayer).xp(WALLLayer + 1)

                            ' Pairs whose loads are both zero or negative, or with zero width, are
                            ' skipped; this also avoids W1 + W2 being 0 in the division below when
                            ' both loads are 0.
                            If W1 <= 0 And W2 <= 0 Then Continue For
                            If xa = xb Then Continue For

                            'Moment Arm
                            XCosLocal = xb - xa
                            Dim CenterOffset As Double
                            ' The trapezoid centroid is measured from xa. For xa 0, xb 2, W1 10
                            ' and W2 20, the area below is 30.
                            CenterOffset = TrapezoidRight_Center(XCosLocal, W1, W2)
                            zxt = xa + CenterOffset

                            ya = r.LineSegments(ETlayer).yp(WALLLayer)
                            yb = r.LineSegments(ETlayer).yp(WALLLayer + 1)

                            ' Each end's y is moved toward the surface level at that x by the
                            ' fraction real_moment_centerY: 0 keeps the point's y, and 1 gives the
                            ' surface y.
                            tyb = ya + real_moment_centerY * (SurfaceCalculations.Y_Surface(LDIR, xa, WMaterial, f, ET, True) - ya)
                            tZya = yb + real_moment_centerY * (SurfaceCalculations.Y_Surface(LDIR, xb, WMaterial, f, ET, True) - yb)

                            ' The two heights are averaged with the loads as weights.
                            SURounded = (W1 * tyb + W2 * tZya) / (W1 + W2)


                            tEr = Math.Abs(xb - xa) * (W2 + W1) * 0.5
                            tW = tW + tEr

                            tWxt = tWxt + (tEr * zxt)
                            tz = tz + (SURounded * tEr)
                        Next
                    End If
                End If

            Next
            If tW > 0 Then
                Res_Mass = tW
                xMass = tWxt / Res_Mass
                ' xMass gets the weighted x centroid, and real_moment_centerX gets the weighted y
                ' value.
                real_moment_centerX = tz / Res_Mass
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Integrates the earthquake pressure down the wall from point 1 to Yatposition. Returns the
    ''' total force, and gives its moment about Z_tf through Moment. Elevations in u.RES.EL fall
    ''' with the index, so EL(i) - EL(i+1) is the layer height. With EL 10 and 8, TW1 3 and TW2 5,
    ''' WW is 0.5 × 8 × 2 = 8.
    ''' </summary>
    Public Function Calc_RT_wall_EQFX(ByRef LDIR As Integer, ByRef u As WallAnalysis.WallSolver, ByRef Z_tf As Double, ByRef Moment As Double, ByVal RhitUseEL As Boolean, ByRef Yposition As Double) As Double
        Dim ytemp As Integer
        Dim Yatposition As Integer
        Dim area As Double
        Dim tempForce As Double
        Dim sum_moment_Y As Double, sum_moment As Double
        Dim SumTrappezoidY As Double

        Dim TW1 As Double, TW2 As Double, WW As Double

        ' With RhitUseEL, the last layer is found from the elevation Yposition; otherwise layers
        ' run up to one before the last point of EarthquakeAc.
        If RhitUseEL = True Then
            Yatposition = Find_iAtEL(u.RES.EL, Yposition)
        Else
            Yatposition = u.EarthquakeAc.GetUpperBound(0) - 1
        End If
        For ytemp = 1 To Yatposition 'EQ Force X
            area = u.RES.EL(ytemp) - u.RES.EL(ytemp + 1)
            ' The top value comes from EarthquakeAd and the bottom value from EarthquakeAc.
            TW1 = u.EarthquakeAd(ytemp, LDIR)
            TW2 = u.EarthquakeAc(ytemp + 1, LDIR)
            ' The offset from TrapezoidRight_Center is taken downward from the top elevation,
            ' giving the centroid's elevation.
            SumTrappezoidY = u.RES.EL(ytemp) - TrapezoidRight_Center(area, TW1, TW2)

            WW = 0.5 * (TW1 + TW2) * area
            sum_moment_Y = SumTrappezoidY - Z_tf
            tempForce = tempForce + WW
            sum_moment = sum_moment + WW * sum_moment_Y
        Next

        Moment = sum_moment
        Calc_RT_wall_EQFX = tempForce
    End Function

    ''' <summary>
    ''' Computes the heel's shear force (Moment_yd) and moment (Moment_YPD) from line segment 0. It
    ''' combines downward soil, surcharge and pore loads minus earthquake, upward base pressure from
    ''' bottom segments, point loads QLy, the heel's self weight, CalcShearIntensity and the
    ''' vertical share of supports. Moments are taken about tempXbase, the last x of segment 0, and
    ''' forces count only up to PointArm. Returns False on success and True on early exit or
    ''' exception; either way the outputs receive what was accumulated.
    ''' </summary>
    Public Function Calc_RT_HeelMV(LDIR As Integer, ByRef r As WallData, ByRef MOMENT As Double, ByRef Moment_YPD As Double, ByRef Moment_yd As Double, ByRef CalcShearIntensity As Double,
                                   ByRef UseHeel As Boolean, ByRef CalculationIteration As Integer, ByRef StructureNodeList As List(Of SoilReinforcement.Support), ByRef WallIndex As Integer, ByRef L As ProjectInfoHelper.ProjectInfo2,
                                   Optional IsEponentialLoading As Boolean = False) As Boolean
        ' Divisor applied to the reinforcement cover; from the third iteration on, L.Scale is used
        ' instead.
        Dim PL As Integer = 23
        Dim tempYBase As Double
        Dim tempXbase As Double
        Dim rupt, rz, tyl As Double
        Dim tEl As Integer
        Dim ExtraForce As Double
        Dim btb, atb, rx, zx As Double
        Dim ty As Double
        Dim SubYplc As Integer
        Dim TedadMoadel As Integer
        Dim tMout As Double
        Dim ExtraMoment As Double
        Dim tb As Integer
        Dim Selected_Po As Double

        'NEW PARAMETRS
        Dim PointArm As Double
        Dim ExtraFY1 As Double
        Dim ExtraZx1 As Double
        Dim ExtraTY1 As Double


        Moment_YPD = 0
        Moment_yd = 0

        Calc_RT_HeelMV = True
        If CalculationIteration >= 3 Then
            PL = L.Scale
        End If
        Try
            If r.UseHeel = True Then
                Dim LDIV As Integer
                LDIV = 0
                If r.LineSegments(LDIV).xp Is Nothing = True Then Calc_RT_HeelMV = True : Exit Function


                Dim PointArmX As Integer
                PointArmX = r.LineSegments(LDIV).xp.GetUpperBound(0)

                tempXbase = r.LineSegments(LDIV).xp(PointArmX)
                Dim SubLoadWeight As Double
                If UseHeel = True Then
                    ' The section sits half the effective depth in from the heel end, where the
                    ' depth is thickness minus the last cover divided by PL. Th 1, cover 4.6 and
                    ' PL 23 give a depth of 0.8, so PointArm is tempXbase - 0.4.
                    SubLoadWeight = r.Th - (r.GetReinforcementCover(r.Reinforcements.Count - 1) / PL)
                    PointArm = tempXbase - (SubLoadWeight / 2)
                Else
                    PointArm = tempXbase
                End If

                ' A section at or left of NodeX(1) is replaced by NodeX(3).
                If PointArm <= r.NodeX(1) Then PointArm = r.NodeX(3)


                For tEl = 1 To PointArmX - 1
                    tb = tEl + 1
                    rz = Math.Abs(r.LineSegments(LDIV).xp(tb) - r.LineSegments(LDIV).xp(tEl))
                    ' Net downward intensity at a point: soil sy plus surcharge qy plus pore up,
                    ' minus earthquake EQy.
                    rupt = r.LineSegments(LDIV).sy(tEl, LDIR) + r.LineSegments(LDIV).qy(tEl, LDIR) + r.LineSegments(LDIV).up(tEl, LDIR) - r.LineSegments(LDIV).EQy(tEl, LDIR)
                    btb = r.LineSegments(LDIV).sy(tb, LDIR) + r.LineSegments(LDIV).qy(tb, LDIR) + r.LineSegments(LDIV).up(tb, LDIR) - r.LineSegments(LDIV).EQy(tb, LDIR)
                    rx = 0.5 * rz * (rupt + btb)
                    tyl = TrapezoidRight_Center(rz, rupt, btb) + r.LineSegments(LDIV).xp(tEl)
                    ExtraMoment = ExtraMoment + rx * Math.Abs(tempXbase - tyl)

                    ' The moment counts for every pair, but the force only for pairs starting at
                    ' or before PointArm.
                    If r.LineSegments(LDIV).xp(tEl) <= PointArm Then
                        ExtraForce = ExtraForce + rx
                    End If

                Next

                Selected_Po = 1
                ' For exponential loading, the soil part sy of the base pressure is dropped and
                ' only up remains.
                If IsEponentialLoading Then Selected_Po = 0
                For TedadMoadel = 1 To r.LineSegments.GetUpperBound(0)
                    PointArmX = r.LineSegments(TedadMoadel).xp.GetUpperBound(0)
                    ' Only bottom segments whose first and last x differ contribute.
                    If r.LineSegments(TedadMoadel).IsAtBot Is Nothing = False AndAlso r.LineSegments(TedadMoadel).IsAtBot(1) = True AndAlso Not r.LineSegments(TedadMoadel).xp(1) = r.LineSegments(TedadMoadel).xp(r.LineSegments(TedadMoadel).xp.GetUpperBound(0)) Then
                        'base Forces
                        For SubYplc = 1 To PointArmX - 1
                            tb = SubYplc + 1
                            rz = Math.Abs(r.LineSegments(TedadMoadel).xp(tb) - r.LineSegments(TedadMoadel).xp(SubYplc))
                            ' The base-pressure moment counts for pairs ending at or before
                            ' tempXbase, and the force for pairs ending at or before PointArm.
                            If r.LineSegments(TedadMoadel).xp(tb) <= tempXbase Then
                                atb = r.LineSegments(TedadMoadel).sy(SubYplc, LDIR) * Selected_Po + r.LineSegments(TedadMoadel).up(SubYplc, LDIR)
                                ExtraFY1 = r.LineSegments(TedadMoadel).sy(tb, LDIR) * Selected_Po + r.LineSegments(TedadMoadel).up(tb, LDIR)
                                ExtraZx1 = 0.5 * rz * (atb + ExtraFY1)
                                ExtraTY1 = TrapezoidRight_Center(rz, atb, ExtraFY1) + r.LineSegments(TedadMoadel).xp(SubYplc)

                                tMout = tMout + ExtraZx1 * Math.Abs(tempXbase - ExtraTY1)
                            End If
                            If r.LineSegments(TedadMoadel).xp(tb) <= PointArm Then
                                tempYBase = tempYBase + ExtraZx1
                            End If
                        Next
                    End If
                Next

                ' Base pressure pushes upward, so it is subtracted from the downward totals.
                ExtraForce = ExtraForce + -tempYBase
                ExtraMoment = ExtraMoment + -tMout

                'qy Loading to the top

                tEl = 0
                PointArmX = r.LineSegments(0).xp.GetUpperBound(0)
                For tb = 1 To PointArmX
                    atb = r.LineSegments(tEl).QLy(tb, LDIR)
                    ZX = atb
                    TY = r.LineSegments(tEl).xp(tb)
                    ExtraMoment = ExtraMoment + ZX * Math.Abs(tempXbase - TY)
                    If r.LineSegments(tEl).xp(tb) <= PointArm Then
                        ExtraForce = ExtraForce + ZX
                    End If
                Next

                ' Self weight is thickness × length × MOMENT, acting at half the length from
                ' tempXbase. Th 0.5, length 2 and MOMENT 25 give 25, with a moment of 25. Only the
                ' part up to PointArm enters the force.
                ZX = r.Th * Math.Abs(tempXbase - r.NodeX(1)) * MOMENT
                ExtraMoment = ExtraMoment + ZX * 0.5 * Math.Abs(tempXbase - r.NodeX(1))

                ZX = r.Th * Math.Abs(PointArm - r.NodeX(1)) * MOMENT
                ExtraForce = ExtraForce + ZX

                ExtraForce = ExtraForce + CalcShearIntensity
                ' CalcShearIntensity is taken to act at PointArm.
                ExtraMoment = ExtraMoment + CalcShearIntensity * Math.Abs(tempXbase - PointArm)

                Try
                    For tEl = 0 To StructureNodeList.Count - 1
                        If StructureNodeList(tEl).IsActive(LDIR) And StructureNodeList(tEl).WallIndex = WallIndex Then
                            ' A support counts when it is active for LDIR, on this wall, at an
                            ' elevation within the base thickness, and at an offset between
                            ' NodeX(1) and tempXbase.
                            If StructureNodeList(tEl).Elevation <= r.NodeY(1) + r.Th And StructureNodeList(tEl).Elevation >= r.NodeY(1) AndAlso StructureNodeList(tEl).BaseOffset >= r.NodeX(1) And StructureNodeList(tEl).BaseOffset <= tempXbase Then
                                ' Vertical component per unit length with reversed sign: axial
                                ' 100, spacing 2 and 30° give about -25. The angle is in degrees,
                                ' converted with 3.1416.
                                ty = -(StructureNodeList(tEl).AxialForces(LDIR) / StructureNodeList(tEl).Spacing) * Math.Sin(StructureNodeList(tEl).Angle * 3.1416 / 180)
                                ExtraForce = ExtraForce + ty
                                ExtraMoment = ExtraMoment + ty * (tempXbase - StructureNodeList(tEl).BaseOffset)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            Calc_RT_HeelMV = False

        Catch ex As Exception
            Calc_RT_HeelMV = True
        End Try

        Moment_YPD = ExtraMoment
        Moment_yd = ExtraForce
    End Function
End Module
