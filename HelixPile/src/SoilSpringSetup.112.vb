Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        ''' <summary>
        ''' Works out the sliding factor of safety for the wall at CoordX and stage CoordY on the
        ''' given Side. It builds a driving force TH from several parts: lateral earth pressure, net
        ''' water, surcharge, seismic, line-load and footing components. It builds a resisting force
        ''' SumR from friction and cohesion along a horizontal base line at the wall bottom. Each
        ''' step is written to clsDoc, and the method returns SumR / |TH|. It changes the
        ''' lateral-stress arrays and qy arrays of the edge line, and it appends to Loads lists when
        ''' a ratio is found.
        ''' </summary>
        Public Shared Function MSE_SlidingCheck(ByRef CoordY As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Options As ProjectInfoHelper.ProjectInfo2, ByRef MSE_3DModel As StageListHelpers.StageSettings, ByRef CoordX As Integer, _
                                                    ByRef Side As Integer, ByRef PLE As CountryLookup.ProjectModel, ByRef physicalProperties As List(Of EarthPressure.SoilLayer2), ByRef Layering As SoilCodeDefaults.SoilCodeSet, _
                                                    ByRef Water As FlowBoundaryHelpers.AnalysisOptions, ByRef Loads As WallAnalysis.WallSolver, ByRef SurchargeIndex As Integer, ByRef ShowSurchargeCalcResults As Boolean, ByRef RDefault As Double, _
                                                  ByRef clsDoc As FormulaFormatting.FractionBuilder) As Double
            ' The three resource integers act as the support-type filter handed to
            ' ReturnSupportList. The same list is cleared and reused with a different filter
            ' before the soil-mass step further down.
            Dim Supports = New List(Of Integer)
            Supports.Add(BinaryResources.GetInt(19))
            Supports.Add(BinaryResources.GetInt(20))
            Supports.Add(BinaryResources.GetInt(21))

            Dim Walls As New List(Of Integer)
            ' When no matching support is found, the method returns resource double 3 straight
            ' away. In that case nothing is written to clsDoc and the edge line is never built.
            Walls = designSection.ReturnSupportList(CoordX, Supports, CoordY, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), Side)
            If (Walls.Count = 0) Then Return BinaryResources.GetDouble(3)

            ' MSE_RL is the line along the active edge, from MSE_SetRlineAtEdge. Its points xp/yp,
            ' angles an, soil values fri/frj/ci/cj and stresses sve/up are read below. Its sxi,
            ' sxj and qx slots for stage CoordY are overwritten here.
            Dim MSE_RL As SectionGeometry.RtLine = MSE_SetRlineAtEdge(CoordY, designSection, Options, MSE_3DModel, CoordX, Side, PLE, physicalProperties, Layering, Water, Loads, SurchargeIndex, ShowSurchargeCalcResults, RDefault, CBool(BinaryResources.GetInt(1)))

            Dim BottomEL As Double = MSE_3DModel.WallBottomActive
            Dim DefBeta As Double = designSection.AngleFromY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            clsDoc.Add_SimpleText("Sliding Check at Active Wall No. " & CoordX & ", Edge No. " & CoordY)

            ' set line on surface
            Dim X As Double = MSE_RL.xp(BinaryResources.GetInt(1))
            SurfaceCalculations.Y_SurfaceGeneral(CoordY, X, designSection, PLE)
            ' OnBackside starts as the resource-0 boolean and is switched to the resource-1
            ' boolean when Side exceeds resource integer 1. This picks which face's surface angle
            ' Gsb is read from.
            Dim OnBackside As Boolean = CBool(BinaryResources.GetInt(0))
            If Side > BinaryResources.GetInt(1) Then OnBackside = CBool(BinaryResources.GetInt(1))
            ' Gsb is the ground-surface angle at the first point of the edge line. It is only
            ' reported in degrees and takes no part in the force sums.
            Dim Gsb As Double = SurfaceCalculations.SurfaceAngle_AtX(CoordY, designSection.MyWall(CoordX), MSE_3DModel, OnBackside, X, PLE)
            clsDoc.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "Gsb", Math.Round(GeometryHelpers.DEG(Gsb), BinaryResources.GetInt(2)), "DEG")

            Dim DfCOS As Integer = BinaryResources.GetInt(0)
            If Side = BinaryResources.GetInt(0) Then DfCOS = -1

            Dim BC As Double = BinaryResources.GetDouble(3)
            ' SliceN is the number of decimals used to round every force and stress written to the
            ' report. It grows with Options.Style.
            Dim SliceN As Integer = Options.Style + BinaryResources.GetInt(3)

            Dim ca As New List(Of Double)
            Dim cp As New List(Of Double)
            Dim daFRIa As New List(Of Double)
            Dim daFRIi As New List(Of Double)
            Dim sxa(MSE_RL.np + BinaryResources.GetInt(0) - 1, CoordY + BinaryResources.GetInt(0) - 1) As Double
            Dim sxp(MSE_RL.np + BinaryResources.GetInt(0) - 1, CoordY + BinaryResources.GetInt(0) - 1) As Double

            ' xDir is filled with resource integer 1 minus Side, so the direction stored on the
            ' line depends only on which side is being checked.
            GeometryHelpers.ArraySetVal(MSE_RL.xDir, BinaryResources.GetInt(1) - Side)

            Dim UseIrregularSurcharge As Boolean
            ' Loop over the edge-line points. For each point it finds a mean surface slope, two
            ' Coulomb coefficients, the lateral soil stress on both sides and the lateral
            ' surcharge stress.
            For i = BinaryResources.GetInt(1) To MSE_RL.np Step BinaryResources.GetInt(0)
                If MSE_3DModel.UseWallFRA = True Then
                    daFRIa.Add(Return_ActiveWallFrictionDeltaRAD(designSection.MyWall(CoordX), MSE_RL.fri(i)))
                Else
                    daFRIa.Add(BinaryResources.GetDouble(8))
                End If
                If MSE_3DModel.UseWallFRA = True Then
                    daFRIi.Add(Return_ActiveWallFrictionDeltaRAD(designSection.MyWall(CoordX), MSE_RL.frj(i)))
                Else
                    daFRIi.Add(BinaryResources.GetDouble(8))
                End If
                ' OffDist starts at the first point's x. It is clamped to the last LeftSurface
                ' point (min) for Sides up to resource integer 1, or to the RightSurface point at
                ' resource index 1 (max) otherwise, so the averaging range starts no further out
                ' than the surface data.
                Dim OffDist As Double = MSE_RL.xp(BinaryResources.GetInt(1))
                If Side <= BinaryResources.GetInt(1) Then
                    OffDist = Math.Min(OffDist, MSE_3DModel.LeftSurface(MSE_3DModel.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
                Else
                    OffDist = Math.Max(OffDist, MSE_3DModel.RightSurface(BinaryResources.GetInt(1)).X)
                End If
                ' X2 reaches from OffDist by Side times a factor times the depth of point i below
                ' the first point. For example, yp values of 10 and 4 give a depth of 6, and
                ' resource double 16 sets a lower bound on that depth. The sign of Side decides
                ' which way the range extends.
                Dim X2 As Double = OffDist + Side * BinaryResources.GetDouble(17) * Math.Max(Math.Abs(MSE_RL.yp(BinaryResources.GetInt(1)) - MSE_RL.yp(i)), BinaryResources.GetDouble(16))
                ' The depth is divided by i, or by resource integer 0 if that is larger, so the
                ' divisor is bounded below by that resource value. The result is the step used
                ' when averaging the surface angle between OffDist and X2.
                Dim AveHZ As Double = Math.Abs(MSE_RL.yp(BinaryResources.GetInt(1)) - MSE_RL.yp(i)) / Math.Max(i, BinaryResources.GetInt(0))
                Dim GammaA As Double = SurfaceCalculations.AverageSurfaceAngle_X1X2(CoordY, OffDist, X2, MSE_3DModel, designSection.Walls(CoordX).MyWall, PLE, AveHZ)
                Dim IP1 As Integer = Math.Min(i + BinaryResources.GetInt(0), MSE_RL.np)
                ' Both coefficients share the averaged slope GammaA. The fri side uses this
                ' point's angle an(i), while the frj side uses an(IP1), the next point's angle.
                ' IP1 is capped at np, so the last point reuses its own angle.
                cp.Add(EarthPressure.Coulomb_Ka(MSE_RL.fri(i), MSE_RL.an(i), GammaA, daFRIa(i), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0))))
                ca.Add(EarthPressure.Coulomb_Ka(MSE_RL.frj(i), MSE_RL.an(IP1), GammaA, daFRIi(i), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0))))
                ' The lateral stress is vertical stress times K, minus resource double 11 times
                ' cohesion times √K. For example, sve = 100, K = 0.3 and c = 10 give 30 minus 5.48
                ' times that factor. Results below resource double 8 are raised to it, so cohesion
                ' can only lower the stress down to that floor.
                MSE_RL.sxi(i, CoordY) = Math.Max(MSE_RL.sve(i, CoordY) * cp(i) - BinaryResources.GetDouble(11) * MSE_RL.ci(i) * Math.Sqrt(cp(i)), BinaryResources.GetDouble(8))
                MSE_RL.sxj(i, CoordY) = Math.Max(MSE_RL.sve(i, CoordY) * ca(i) - BinaryResources.GetDouble(11) * MSE_RL.cj(i) * Math.Sqrt(ca(i)), BinaryResources.GetDouble(8))
                If daFRIa(i) <> BinaryResources.GetDouble(8) Then
                    ' With wall friction present, the lateral stress is multiplied by
                    ' cos(an−δ)/sin(an−δ), which is the cotangent of the angle between the line
                    ' and the friction angle. As an−δ approaches zero, that quotient grows without
                    ' limit.
                    sxa(i, CoordY) = MSE_RL.sxi(i, CoordY) * Math.Cos(MSE_RL.an(i) - daFRIa(i)) / Math.Sin(MSE_RL.an(i) - daFRIa(i))
                End If
                If daFRIi(i) <> BinaryResources.GetDouble(8) Then
                    sxp(i, CoordY) = MSE_RL.sxj(i, CoordY) * Math.Cos(MSE_RL.an(i) - daFRIi(i)) / Math.Sin(MSE_RL.an(i) - daFRIi(i))
                End If
                ' For surcharge lookups, CoordStringer picks whose stage data is used when several
                ' walls share this x. It takes the entry at resource index 1 for Sides up to
                ' resource integer 1, and the entry at Count minus resource integer 0 otherwise.
                ' With one wall in the section it stays CoordX.
                Dim CoordStringer As Integer = CoordX
                If (designSection.GetNumberOfWalls() > BinaryResources.GetInt(1)) Then
                    Dim WallList As List(Of Integer) = designSection.ListOfWallsAtX(MSE_RL.xp(i), CoordY)
                    If (Not WallList Is Nothing AndAlso WallList.Count > BinaryResources.GetInt(1)) Then
                        If Side <= BinaryResources.GetInt(1) Then CoordStringer = WallList(BinaryResources.GetInt(1)) Else CoordStringer = WallList(WallList.Count - BinaryResources.GetInt(0))
                    End If
                End If
                Dim SX As Double = Calculate_SX3D_AtPoint(CoordY, PLE.FoundationElements, PLE.Footings, designSection.LineLoads, designSection.Surcharges, MSE_RL.xp(i), designSection.MyWall(CoordX).Y, MSE_RL.yp(i), _
                                                    MSE_RL.v(i), designSection.Walls(CoordStringer).Stages(CoordY), Loads, designSection, DfCOS, DefBeta, Layering, Side, SurchargeIndex, ShowSurchargeCalcResults, RDefault, _
                                                    CBool(BinaryResources.GetInt(1)), UseIrregularSurcharge, PLE, BinaryResources.GetInt(1))
                ' The surcharge stress is sign-flipped, scaled by BC and floored at resource
                ' double 8 before being kept as qx for this point and stage.
                SX = Math.Max(-SX * BC, BinaryResources.GetDouble(8))
                MSE_RL.qx(i, CoordY) = SX
            Next

            Dim sumSXYX As Double
            Dim sumU As Double
            Dim sumQX3D As Double
            ' Trapezoid integration down the edge line. DX is the vertical drop between
            ' neighbouring points, and each sum adds DX times the two end values times resource
            ' double 17. For example, DX = 2 with stresses 10 and 20 adds 60 times that factor.
            ' sumSXYX pairs the frj-side stress of the upper point with the fri-side stress of the
            ' lower point.
            For i = BinaryResources.GetInt(0) To MSE_RL.np Step BinaryResources.GetInt(0)
                Dim DX As Double = MSE_RL.yp(i - BinaryResources.GetInt(0)) - MSE_RL.yp(i)
                sumSXYX += BinaryResources.GetDouble(17) * DX * (MSE_RL.sxj(i - BinaryResources.GetInt(0), CoordY) + MSE_RL.sxi(i, CoordY))
                sumU += BinaryResources.GetDouble(17) * DX * (MSE_RL.up(i - BinaryResources.GetInt(0), CoordY) + MSE_RL.up(i, CoordY))
                sumQX3D += BinaryResources.GetDouble(17) * DX * (MSE_RL.qx(i - BinaryResources.GetInt(0), CoordY) + MSE_RL.qx(i, CoordY))
            Next
            clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 59227), Math.Round(sumSXYX, SliceN), Options.Pigment & TextDecoder.Decode("", 61627))
            clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 61815), Math.Round(sumU, SliceN), Options.Pigment & TextDecoder.Decode("", 57743))
            clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 62362), Math.Round(sumQX3D, SliceN), Options.Pigment & TextDecoder.Decode("", 59611))
            ' The active-pressure factor comes from the case at resource index 1 of
            ' Layering.Cases. It is replaced by FS_DriveActive only when that case's custom flag
            ' is set, and the report text differs between the two.
            Dim FS_Drive As Double = Layering.Cases(BinaryResources.GetInt(1)).F_DriveEarth
            If Layering.Cases(BinaryResources.GetInt(1)).UseCustomFS_DriveActive = True Then
                FS_Drive = Layering.Cases(BinaryResources.GetInt(1)).FS_DriveActive
                clsDoc.Add_SimpleEqual("F.S.drive", "F.S.drive", Math.Round(FS_Drive, BinaryResources.GetInt(2)), "Correction factor for back wall pressure.")
            Else
                clsDoc.Add_SimpleEqual("F.S.drive", "F.S.drive", Math.Round(FS_Drive, BinaryResources.GetInt(2)), "F.S. in Active Earth Pressure.")
            End If

            ' Net hyd Load on Wall
            Dim EL As Integer = WallDesign.Find_iAtEL(Loads.RES.EL, BottomEL)
            Dim GWH As Double = SlopeStability.WaterForceOnWallSide(Loads, CoordY, BinaryResources.GetInt(1), EL, CBool(BinaryResources.GetInt(1)), DfCOS, CBool(BinaryResources.GetInt(1)), BottomEL)
            clsDoc.Add_SimpleEqual("Pw", "Pw", Math.Round(GWH, SliceN), Options.Pigment & TextDecoder.Decode("", 59982))

            Dim PD_Eq As Double
            Dim EQ_Calc As String = ""
            ' Seismic earth pressure is computed only when earthquake use is on and the case's
            ' F_EQ differs from resource double 8. Otherwise PD_Eq stays at its default and
            ' EQ_Calc stays empty for the soil-mass step.
            If ((MSE_3DModel.EQ_Use = True) AndAlso (Layering.Cases(BinaryResources.GetInt(1)).F_EQ <> BinaryResources.GetDouble(8))) Then
                ' The seismic wedge reaches from the first point by Side times resource double 199
                ' times the height of the edge line. XDIS divides that reach into np steps scaled
                ' by resource double 11, so np must be non-zero here.
                Dim DistFromCrest As Double = MSE_RL.xp(BinaryResources.GetInt(1)) + Side * BinaryResources.GetDouble(199) * Math.Abs(MSE_RL.yp(BinaryResources.GetInt(1)) - MSE_RL.yp(MSE_RL.np))
                Dim XDIS As Double = BinaryResources.GetDouble(11) * DistFromCrest / MSE_RL.np
                Dim Gsb3D As Double = SurfaceCalculations.AverageSurfaceAngle_X1X2(CoordY, MSE_RL.xp(BinaryResources.GetInt(1)), DistFromCrest, MSE_3DModel, designSection.Walls(CoordX).MyWall, PLE, XDIS)
                ' The averaged angle takes the sign of Side before it goes into the Mononobe/EC8
                ' routine, which also fills EQ_Calc through its argument.
                Gsb3D *= Side
                PD_Eq = SeismicCalculations.EquilibriumSolver.CALC_EQ_R_MononobeEC8_RT_LINE(CoordY, Side, MSE_RL, MSE_3DModel, designSection.Walls(CoordX).GroundWater, designSection.ProjectInfo, MSE_3DModel.EQ_kFlag, Gsb3D, EQ_Calc, _
                                                TextDecoder.Decode("", 63342), CBool(BinaryResources.GetInt(1)), Nothing, designSection.Walls(CoordX).MyWall, physicalProperties)
                clsDoc.Add_SimpleEqual("Pdae", "Pdae", Math.Round(PD_Eq, SliceN), Options.Pigment & TextDecoder.Decode("", 62444))
                clsDoc.Add_SimpleEqual("F.S.eq", "F.S.eq", Math.Round(Layering.Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(2)), "Design Seismic FS")
            End If

            clsDoc.Add_SimpleEqual("F.S.water", "F.S.water", Math.Round(Layering.Cases(BinaryResources.GetInt(1)).F_WaterDR, BinaryResources.GetInt(2)), "Ratio of dead load hydrostatic pressue to total water force.")

            clsDoc.Add_TwoParameterSubtract("P'h", "Pa", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pa", "Pw", "Pwe", Math.Round(sumU - GWH, SliceN), "F.S.water")
            ' Driving force: sumSXYX·FS_Drive + (sumU−GWH)·F_WaterDR + sumQX3D + PD_Eq·F_EQ. For
            ' example, 50·1.2 + (30−10)·1.0 + 5 + 0 gives TH = 85. Later steps add pseudo-static,
            ' line-load and footing parts.
            Dim TH As Double = sumSXYX * FS_Drive + (sumU - GWH) * Layering.Cases(BinaryResources.GetInt(1)).F_WaterDR + sumQX3D + PD_Eq * Layering.Cases(BinaryResources.GetInt(1)).F_EQ
            clsDoc.Add_FourParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 59730) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 59227), "", TextDecoder.Decode("", 61346), _
                                        TextDecoder.Decode("", 58063) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 61012), "", TextDecoder.Decode("", 61346), _
                                        GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 62362), "", TextDecoder.Decode("", 61346), TextDecoder.Decode("", 58114), TextDecoder.Decode("", 62887), "", Math.Round(TH, SliceN), Options.Pigment)

            ' RT Line
            Dim RT_WedgeLine As New SectionGeometry.RtLine
            ' The support at this position in Walls supplies the BaseOffset where the horizontal
            ' base line starts. The line runs from there to X1, the last point of the edge line.
            Dim LastIndex As Integer = Walls.Count - BinaryResources.GetInt(0)
            Dim X1 As Double = MSE_RL.xp(MSE_RL.np)
            ' The segment count is the base length divided by ReferenceDepth, bounded below by
            ' resource double 9. CInt rounds to even on halves, so a length of 7.5 with depth 0.5
            ' gives 15, and 2.5 becomes 2.
            Dim np As Integer = CInt(Math.Max(Math.Abs(designSection.Supports2(Walls(LastIndex)).BaseOffset - X1) / designSection.ReferenceDepth, BinaryResources.GetDouble(9)))
            RT_WedgeLine.np = np
            ' np has to be set before Redim_RT_Line, because the arrays of the line are sized from
            ' it.
            WallStressCalculator.Redim_RT_Line(RT_WedgeLine, CoordY, CBool(BinaryResources.GetInt(0)))
            Dim sx4 As Double
            ' sx3 is returned and sx4 comes back through the ByRef argument. sx4 is made positive,
            ' and both are only reported.
            Dim sx3 As Double = MSE_RTline_FY_MOM_FromValues(MSE_RL, CoordY, BinaryResources.GetInt(1), BottomEL, sx4, designSection.Supports2(Walls(LastIndex)).BaseOffset, sxa, sxp)
            sx4 = Math.Abs(sx4)
            clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "sx3", Math.Round(sx3, SliceN), "kN/m" & Chr(178))
            clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 59594), "sx'3", Math.Round(sx4, SliceN), "kN/m" & Chr(178))

            ' Rnew shares the wedge line's points but takes soil strength at the base elevation
            ' itself, while RT_WedgeLine takes it resource double 241 lower. The resistance loop
            ' keeps the weaker of the two.
            Dim Rnew As New SectionGeometry.RtLine
            Rnew.np = RT_WedgeLine.np
            WallStressCalculator.Redim_RT_Line(Rnew, CoordY, CBool(BinaryResources.GetInt(0)))
            For i = BinaryResources.GetInt(1) To RT_WedgeLine.np Step BinaryResources.GetInt(0)
                ' Point i sits i/np of the way from BaseOffset to X1, at the wall-bottom
                ' elevation. For example, BaseOffset 0, X1 10 and np 5 put point 2 at x = 4.
                RT_WedgeLine.xp(i) = designSection.Supports2(Walls(LastIndex)).BaseOffset + (X1 - designSection.Supports2(Walls(LastIndex)).BaseOffset) * i / RT_WedgeLine.np
                RT_WedgeLine.yp(i) = BottomEL
                Rnew.xp(i) = RT_WedgeLine.xp(i)
                Rnew.yp(i) = RT_WedgeLine.yp(i)

                Dim SoilTop As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                Dim BoringAtLine As BoringHelpers.Boring = designSection.BoringAtX(RT_WedgeLine.xp(i), CoordY, physicalProperties, PLE.Borings, PLE, CBool(BinaryResources.GetInt(1)))
                SoilTop = UnitConversions.SoilAt_XYZ(CoordY, RT_WedgeLine.xp(i), RT_WedgeLine.yp(i), MSE_3DModel, BoringAtLine, designSection.MyWall(CoordX), physicalProperties, Layering, CBool(BinaryResources.GetInt(1)), designSection, _
                                                     CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), PLE.Slabs, PLE, BinaryResources.GetDouble(8))
                ' Friction uses the same unit ratio as DefBeta, and cohesion is scaled by
                ' ProjectInfo.Offset. The j-side values copy the i-side, so each point has a
                ' single strength on this line.
                Rnew.fri(i) = SoilTop.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Rnew.frj(i) = Rnew.fri(i)
                Rnew.ci(i) = SoilTop.Cohesion * designSection.ProjectInfo.Offset
                Rnew.cj(i) = Rnew.ci(i)
                Rnew.SoilType(i) = SoilTop.SoilType

                ' Only the lower soil sample also supplies stiffness and unit weights. Rnew
                ' carries strength values alone.
                Dim Ru As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                Ru = UnitConversions.SoilAt_XYZ(CoordY, RT_WedgeLine.xp(i), RT_WedgeLine.yp(i) - BinaryResources.GetDouble(241), MSE_3DModel, BoringAtLine, designSection.MyWall(CoordX), physicalProperties, Layering, CBool(BinaryResources.GetInt(1)), designSection, _
                                                CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), PLE.Slabs, PLE, BinaryResources.GetDouble(8))
                RT_WedgeLine.fri(i) = Ru.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                RT_WedgeLine.frj(i) = RT_WedgeLine.fri(i)
                RT_WedgeLine.ci(i) = Ru.Cohesion * designSection.ProjectInfo.Offset
                RT_WedgeLine.cj(i) = RT_WedgeLine.ci(i)
                RT_WedgeLine.SoilType(i) = Ru.SoilType
                RT_WedgeLine.Kx(i) = Ru.ShearStiffnessX
                RT_WedgeLine.gd(i) = Ru.UnitWeightDry
                RT_WedgeLine.gt(i) = Ru.UnitWeightTotal

                ' Water_EL is called with this x before the pore pressure at the same point is
                ' read. It is given stage data from the wall at resource index 1, not from CoordX.
                FlowBoundaryHelpers.Water_EL(CoordY, Water, RT_WedgeLine.xp(i), designSection.MyWall(CoordX).X, designSection.Walls(BinaryResources.GetInt(1)).Stages(CoordY))
                RT_WedgeLine.up(i, CoordY) = FlowBoundaryHelpers.Water_UatXYZ(CoordY, Water, designSection.MyWall(CoordX), MSE_3DModel, MSE_3DModel, RT_WedgeLine.xp(i), RT_WedgeLine.yp(i), BinaryResources.GetDouble(8), designSection.ProjectInfo.UnitSystem, designSection.ProjectInfo, designSection, Loads, PLE)
                ' The vertical stress at each base point comes from the boring found at that x.
                ' The resistance loop uses it together with surcharge qy.
                RT_WedgeLine.sve(i, CoordY) = SurfaceCalculations.SVE_QUICK(CoordY, RT_WedgeLine.xp(i), RT_WedgeLine.yp(i), BoringAtLine, physicalProperties, designSection, CBool(BinaryResources.GetInt(0)), Layering, PLE)
            Next

            GeometryHelpers.ArraySetVal(RT_WedgeLine.IsAtBot, BinaryResources.GetDouble(3))
            Dim PD_Eq_PseudoStatic As Double = BinaryResources.GetDouble(8)
            Dim QPs As Double = BinaryResources.GetDouble(8)
            ' A pseudo-static slice analysis runs only when the Mononobe force differs from
            ' resource double 8. It builds a closed outline of the sliding block from the edge
            ' line and the base line.
            If PD_Eq <> BinaryResources.GetDouble(8) Then
                ' use PseudoStatic
                Dim Old As New SlopeStability2.SlopeAnalysis
                Dim Old_PS As New SurfaceLineModule.SurfaceLine
                Dim iStart As Integer = -1
                ' Left-hand outline: starting at the first edge point, a point is appended only
                ' when its x is greater than the last point kept, so the x values increase
                ' strictly. The last kept point is then dropped to the base elevation, and the far
                ' base end is added.
                If Side <= BinaryResources.GetInt(1) Then
                    Old_PS.AddPoint(MSE_RL.xp(BinaryResources.GetInt(1)), MSE_RL.yp(BinaryResources.GetInt(1)))
                    iStart += BinaryResources.GetInt(0)
                    For i = BinaryResources.GetInt(0) To MSE_RL.xp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If MSE_RL.xp(i) > Old_PS.Points(iStart).X Then
                            iStart += BinaryResources.GetInt(0)
                            Old_PS.AddPoint(MSE_RL.xp(i), MSE_RL.yp(i))
                        End If
                    Next
                    iStart = Old_PS.Points.GetUpperBound(BinaryResources.GetInt(1))
                    Old_PS.Points(iStart).Y = RT_WedgeLine.yp(BinaryResources.GetInt(1))
                    Old_PS.AddPoint(Math.Max(RT_WedgeLine.xp(BinaryResources.GetInt(1)), RT_WedgeLine.xp(np)), RT_WedgeLine.yp(BinaryResources.GetInt(1)))
                Else
                    ' Right-hand outline: the array is resized and its two base corners are set at
                    ' the smaller and larger base x. The edge line is then walked backwards,
                    ' appending points whose x is beyond the last point kept.
                    ReDim Old_PS.Points(BinaryResources.GetInt(3) - 1)
                    Old_PS.Points(BinaryResources.GetInt(1)).X = Math.Min(RT_WedgeLine.xp(BinaryResources.GetInt(1)), RT_WedgeLine.xp(np))
                    Old_PS.Points(BinaryResources.GetInt(0)).X = Math.Max(RT_WedgeLine.xp(BinaryResources.GetInt(1)), RT_WedgeLine.xp(np))
                    Old_PS.Points(BinaryResources.GetInt(1)).Y = RT_WedgeLine.yp(BinaryResources.GetInt(1))
                    Old_PS.Points(BinaryResources.GetInt(0)).Y = RT_WedgeLine.yp(BinaryResources.GetInt(1))
                    iStart = BinaryResources.GetInt(0)
                    For i = MSE_RL.xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        If MSE_RL.xp(i) > Old_PS.Points(iStart).X Then
                            iStart += BinaryResources.GetInt(0)
                            Old_PS.AddPoint(MSE_RL.xp(i), MSE_RL.yp(i))
                        End If
                    Next
                End If
                Dim Slip As SlopeStability2.SlipPoint = Nothing
                Dim GR() As Double
                Dim NL() As Double
                SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(CoordY, designSection, GR, NL, CBool(BinaryResources.GetInt(0)))
                Dim TempB As New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                ' The slices are built on TempB, which CopyTo fills from the project boring at
                ' designSection.BoringIndex, together with the ground arrays GR and NL filled just
                ' above.
                CountryLookup.Project3D.Borings(designSection.BoringIndex).CopyTo(TempB, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                Old.SetSlicesCustomLimits(CoordY, Side, designSection, TempB, physicalProperties, designSection.Supports(BinaryResources.GetInt(1)), Slip, BinaryResources.GetDouble(60), CoordX, Layering, CBool(BinaryResources.GetInt(1)), _
                                          GR, NL, designSection.UseCustomLineMode, Old_PS, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(17), CBool(BinaryResources.GetInt(0)), PLE, CBool(BinaryResources.GetInt(1)))

                Dim HorQ As Double = Old.SumSliceHorizontalSeismicForce()
                Dim Q_Shear As Double = Old.SumSliceSeismicBaseShearChangeOnFrictionHorizontal()
                clsDoc.Add_SimpleEqual("Horizontal Force", "Sum(kh.Wi)", Math.Round(HorQ, SliceN), "kN/m")
                clsDoc.Add_SimpleEqual("Q-shear", "Sum(kv.Wi.NUM.Bslice)", Math.Round(Q_Shear, SliceN), "kN/m")
                PD_Eq_PseudoStatic = HorQ * Layering.Cases(BinaryResources.GetInt(1)).F_EQ
                QPs = Q_Shear * Layering.Cases(BinaryResources.GetInt(1)).F_EQ
                clsDoc.Add_TwoParameterMultiply("Pdeq", "khsWi.F.S.eq", "F.S.eq", "Pdq", "kvsWi.NUM.Bslicex.F.S.eq", "kh.Wi.F.S.eq", Math.Round(PD_Eq_PseudoStatic, SliceN), Options.Pigment)
                clsDoc.Add_TwoParameterMultiply("Pdeq", "kvsWi.NUM.Bslicex.F.S.eq", "F.S.eq", "Pdq", "kvsWi.NUM.Bslicex.F.S.eq", "kh.Wi.F.S.eq", Math.Round(QPs, SliceN), Options.Pigment)
                TH += PD_Eq_PseudoStatic
                clsDoc.Add_TwoParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pa", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pdaeq", "P'h", "P'h", Math.Round(TH, SliceN), Options.Pigment)
            End If

            Dim LoadNote As String
            ' Line loads active at this stage add factor × PxLoads to TH in two cases: the load
            ' sits on this wall, or its position lies in the region that PointIsWithinMSElines
            ' tests against the edge line and the wedge line.
            If designSection.LineLoads.Count > BinaryResources.GetInt(1) Then
                For j = BinaryResources.GetInt(1) To designSection.LineLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If designSection.LineLoads(j).IsActive(CoordY) Then
                        If designSection.LineLoads(j).IsOnWall And designSection.LineLoads(j).WallIndex = CoordX Then
                            Dim OnWallFactor As Double = FootingLoadFactors.LoadFactor_LineLoad(CoordY, designSection.LineLoads(j), j, designSection, MSE_3DModel, Layering, SurchargeIndex, LoadNote, Side, ShowSurchargeCalcResults, RDefault, TextDecoder.Decode("", 63342))
                            TH += OnWallFactor * designSection.LineLoads(j).PxLoads(CoordY)
                            clsDoc.Add_ThreeParameterMerge(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 61346), "", _
                                                           TextDecoder.Decode("", 57614), TextDecoder.Decode("", 60918), "", "", Math.Round(designSection.LineLoads(j).PxLoads(CoordY), SliceN), "", "", "", Math.Round(TH, SliceN), _
                                                           TextDecoder.Decode("", 59148) & designSection.LineLoads(j).name)
                        ElseIf PointIsWithinMSElines(designSection.LineLoads(j).XPosition, designSection.LineLoads(j).ZPositions(CoordY), MSE_RL, RT_WedgeLine, MSE_3DModel, Side) Then
                            Dim WithinFactor As Double = FootingLoadFactors.LoadFactor_LineLoad(CoordY, designSection.LineLoads(j), j, designSection, MSE_3DModel, Layering, SurchargeIndex, LoadNote, Side, ShowSurchargeCalcResults, RDefault, TextDecoder.Decode("", 63342))
                            TH += WithinFactor * designSection.LineLoads(j).PxLoads(CoordY)
                            clsDoc.Add_ThreeParameterMerge(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 61346), "", _
                                                           TextDecoder.Decode("", 57614), TextDecoder.Decode("", 60918), "", "", Math.Round(designSection.LineLoads(j).PxLoads(CoordY), SliceN), "", "", "", Math.Round(TH, SliceN), _
                                                           TextDecoder.Decode("", 60587) & designSection.LineLoads(j).name)
                        End If
                    End If
                Next
            End If

            ' Surcharges are passed to both lines with the shared PassFlag. This fills the qy and
            ' QLy arrays that the resistance loop reads.
            Dim PassFlag As Boolean = CBool(BinaryResources.GetInt(1))
            MSE_PassSurchargesToRTline(MSE_RL, CoordY, MSE_3DModel, designSection.MyWall(CoordX), designSection, PLE, BinaryResources.GetDouble(9), Loads, CoordX, Water, physicalProperties, Layering, SurchargeIndex, ShowSurchargeCalcResults, RDefault, CBool(BinaryResources.GetInt(1)), Side, PassFlag)
            MSE_PassSurchargesToRTline(RT_WedgeLine, CoordY, MSE_3DModel, designSection.MyWall(CoordX), designSection, PLE, BinaryResources.GetDouble(9), Loads, CoordX, Water, physicalProperties, Layering, SurchargeIndex, ShowSurchargeCalcResults, RDefault, CBool(BinaryResources.GetInt(1)), Side, PassFlag)

            Dim SumR As Double
            Dim SumN As Double
            ' Concentrated vertical loads QLy add QLy·tanφ. The first point is handled before the
            ' loop, and the loop handles each following point with the smaller friction angle of
            ' the two lines.
            SumR += RT_WedgeLine.QLy(BinaryResources.GetInt(1), CoordY) * Math.Tan(RT_WedgeLine.frj(BinaryResources.GetInt(1)))
            For i = BinaryResources.GetInt(0) To RT_WedgeLine.np Step BinaryResources.GetInt(0)
                ' Each base segment gets cohesion plus friction by trapezoid rule. Vertical stress
                ' sve+qy is floored at resource double 8, and both lines use the wedge line's
                ' stresses. Only the strengths differ, and the smaller total is kept, e.g. 40
                ' against 35 adds 35.
                Dim DX As Double = Math.Abs(RT_WedgeLine.xp(i) - RT_WedgeLine.xp(i - BinaryResources.GetInt(0)))
                Dim CohLine As Double = DX * BinaryResources.GetDouble(17) * (RT_WedgeLine.cj(i - BinaryResources.GetInt(0)) + RT_WedgeLine.ci(i))
                Dim CohNew As Double = DX * BinaryResources.GetDouble(17) * (Rnew.cj(i - BinaryResources.GetInt(0)) + Rnew.ci(i))
                Dim FricLine As Double = BinaryResources.GetDouble(17) * DX * (Math.Tan(RT_WedgeLine.frj(i - BinaryResources.GetInt(0))) * Math.Max(RT_WedgeLine.sve(i - BinaryResources.GetInt(0), CoordY) + RT_WedgeLine.qy(i - BinaryResources.GetInt(0), CoordY), BinaryResources.GetDouble(8)) _
                                                                            + Math.Tan(RT_WedgeLine.fri(i)) * Math.Max(RT_WedgeLine.sve(i, CoordY) + RT_WedgeLine.qy(i, CoordY), BinaryResources.GetDouble(8)))
                Dim FricNew As Double = BinaryResources.GetDouble(17) * DX * (Math.Tan(Rnew.frj(i - BinaryResources.GetInt(0))) * Math.Max(RT_WedgeLine.sve(i - BinaryResources.GetInt(0), CoordY) + RT_WedgeLine.qy(i - BinaryResources.GetInt(0), CoordY), BinaryResources.GetDouble(8)) _
                                                                           + Math.Tan(Rnew.fri(i)) * Math.Max(RT_WedgeLine.sve(i, CoordY) + RT_WedgeLine.qy(i, CoordY), BinaryResources.GetDouble(8)))
                SumR += Math.Min(CohLine + FricLine, CohNew + FricNew)
                SumR += RT_WedgeLine.QLy(i, CoordY) * Math.Tan(Math.Min(RT_WedgeLine.fri(i), Rnew.fri(i)))
                ' SumN is the integrated normal force along the base. It is only reported and does
                ' not enter SumR.
                SumN += DX * (Math.Max(RT_WedgeLine.sve(i - BinaryResources.GetInt(0), CoordY) + RT_WedgeLine.qy(i - BinaryResources.GetInt(0), CoordY), BinaryResources.GetDouble(8)) + Math.Max(RT_WedgeLine.sve(i, CoordY) + RT_WedgeLine.qy(i, CoordY), BinaryResources.GetDouble(8))) * BinaryResources.GetDouble(17)
                ' Only points carrying a concentrated load are reported, each with its rounded x
                ' position.
                If RT_WedgeLine.QLy(i, CoordY) <> BinaryResources.GetDouble(8) Then
                    clsDoc.Add_SimpleEqual(TextDecoder.Decode("", 62340), TextDecoder.Decode("", 59653), Math.Round(RT_WedgeLine.QLy(i, CoordY), SliceN + BinaryResources.GetInt(0)), _
                                           Options.Pigment & TextDecoder.Decode("", 60960) & Math.Round(RT_WedgeLine.xp(i), BinaryResources.GetInt(2)))
                End If
            Next
            Dim AveFri As Double = GeometryHelpers.Array_FindAverage(RT_WedgeLine.fri)
            AveFri = GeometryHelpers.DEG(AveFri)
            clsDoc.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63623), Math.Round(AveFri, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57744))
            clsDoc.Add_SimpleEqual(TextDecoder.Decode("", 63250), TextDecoder.Decode("", 60220), Math.Round(SumN, SliceN), Options.Pigment & TextDecoder.Decode("", 62416))
            ' The qy arrays are scaled by resource double 3 only after the resistance sums are
            ' done. MSE_RL and RT_WedgeLine, stored in Loads below, therefore hold the scaled
            ' arrays.
            GeometryHelpers.ArrayDouble_Multiply(MSE_RL.qy, BinaryResources.GetDouble(3))
            GeometryHelpers.ArrayDouble_Multiply(RT_WedgeLine.qy, BinaryResources.GetDouble(3))
            ' The base resistance is multiplied by resource double 9 over F_Sliding. If F_Sliding
            ' is zero, the floating-point division gives infinity or NaN instead of raising an
            ' error.
            SumR *= BinaryResources.GetDouble(9) / Layering.Cases(BinaryResources.GetInt(1)).F_Sliding
            clsDoc.Add_SimpleEqual(TextDecoder.Decode("", 62418), TextDecoder.Decode("", 58319), Math.Round(Layering.Cases(BinaryResources.GetInt(1)).F_Sliding, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57890))
            clsDoc.Add_FractionSimple(TextDecoder.Decode("", 61450), TextDecoder.Decode("", 60220), "", TextDecoder.Decode("", 61450), TextDecoder.Decode("", 60220), "", "", TextDecoder.Decode("", 62418), TextDecoder.Decode("", 58319), "", "", _
                                      Math.Round(SumR, SliceN), Options.Pigment & TextDecoder.Decode("", 58781))
            ' The pseudo-static shear change QPs is added after the F_Sliding scaling, so
            ' F_Sliding does not reduce it.
            SumR += QPs
            If QPs <> BinaryResources.GetDouble(8) Then
                clsDoc.Add_TwoParameterAdd(TextDecoder.Decode("", 61450), TextDecoder.Decode("", 60220), TextDecoder.Decode("", 61450), TextDecoder.Decode("", 60220), TextDecoder.Decode("", 61450), TextDecoder.Decode("", 62464), _
                                           Math.Round(SumR, SliceN), Options.Pigment & TextDecoder.Decode("", 58649))
            End If

            ' now add slide and tipping capacities of soil mass
            Dim LIST1 As New List(Of Integer)
            Supports.Clear()
            Supports.Add(BinaryResources.GetInt(1))
            ' The same support list, now filtered by resource integer 1, gives the supports whose
            ' soil-mass blocks add resistance. Nothing or too few entries skips this step.
            LIST1 = designSection.ReturnSupportList(CoordX, Supports, CoordY, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), Side)
            If (Not LIST1 Is Nothing AndAlso LIST1.Count > BinaryResources.GetInt(1)) Then
                For Each I As Integer In LIST1
                    ' Each block's resisting force uses both lines and EQ_Calc. EQ_Calc holds the
                    ' seismic text only if the Mononobe step ran.
                    Dim SM As Double = MSE_SoilMassBlock_ResistingForce(designSection.Supports2(I), MSE_RL, RT_WedgeLine, CoordY, designSection, CoordX, MSE_3DModel, Side, physicalProperties, Layering, EQ_Calc, PLE, CBool(BinaryResources.GetInt(0)), MSE_3DModel.RTLineDefault)
                    clsDoc.Add_SimpleEqual(TextDecoder.Decode("", 62120), TextDecoder.Decode("", 62439) & I, Math.Round(SM, SliceN), "kN/m" & Chr(178))
                    SumR += SM
                Next
                clsDoc.Add_TwoParameterAdd("P'h", "Psm", "P'h", "Psm", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "P'h", Math.Round(SumR, SliceN), Options.Pigment & TextDecoder.Decode("", 58781))
            End If

            ' add loads that are within Rnew and RL
            Dim f3 As Double = MSE_FootingLoadFxComponentsWithin(MSE_RL, RT_WedgeLine, designSection, CoordY, PLE.Footings, Side, MSE_3DModel, PLE, Loads, Layering, SurchargeIndex, ShowSurchargeCalcResults, RDefault)
            TH += Math.Abs(f3)
            If f3 <> BinaryResources.GetDouble(8) Then
                clsDoc.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pf", Math.Round(f3, SliceN), "kN/m")
                clsDoc.Add_TwoParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pa", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "Pf", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), "P'h", Math.Round(TH, SliceN), Options.Pigment)
            End If
            ' When TH equals resource double 8, sFS keeps that value, the check is reported as
            ' good and nothing is stored in Loads.
            Dim sFS As Double = BinaryResources.GetDouble(8)
            If TH <> BinaryResources.GetDouble(8) Then
                ' The factor is resistance over the absolute driving force. For example, SumR 120
                ' with TH 80 or −80 both give 1.5.
                sFS = SumR / Math.Abs(TH)
                clsDoc.Add_FractionSimple(TextDecoder.Decode("", 62418), "SRd/Sf", "", "SRd", "Sf", "", "", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 63330), TextDecoder.Decode("", 60646), "", "", _
                                          Math.Round(sFS, BinaryResources.GetInt(2)), "See Eq. with bearing capacity (th1,2,3,4)='")

                ' The three lists are appended together, so the same index links a stage to its
                ' edge line and its wedge line.
                Loads.IndexListCq.Add(CoordY)
                Loads.SoilListCr.Add(MSE_RL)
                Loads.SoilListCs.Add(RT_WedgeLine)
            Else
                clsDoc.Add_SimpleText("P'h=0. Sliding Check is good.")
            End If

            Return sFS
        End Function
    End Class
End Module
