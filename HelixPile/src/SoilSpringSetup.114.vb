Partial Module SoilSpringSetup

    Partial Public Class MseCalculator


        ''' <summary>
        ''' Checks bearing for the MSE block on one side of the wall. It builds an RT-line at the
        ''' block edge and a second RT-line along the base, then integrates earth, water, surcharge,
        ''' seismic, line-load, support and footing effects into factored horizontal force,
        ''' overturning moment, resisting moment and vertical force. Each step is written to
        ''' ProgressMessage. The overturning ratio goes into FS_Result. The return value is the
        ''' ultimate bearing capacity divided by the base stress, or a fixed resource value when an
        ''' early exit is taken.
        ''' </summary>
        Public Shared Function MSE_BearingCapacityCheck(ByRef ProjectID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef MSE As StageListHelpers.StageSettings, ByRef Wall_Index As Integer, ByRef Wall_MSEside As Integer, ByRef PD As CountryLookup.ProjectModel, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef LG As SoilCodeDefaults.SoilCodeSet, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Solver As WallAnalysis.WallSolver, ByRef Stage As Integer, ByRef kh_is_Zero As Boolean, ByRef kh As Double, ByRef ProgressMessage As FormulaFormatting.FractionBuilder, ByRef FS_Result As Double) As Double

            ' Filters which support kinds ReturnSupportList returns. The same list is cleared and
            ' refilled further down for the query of supports acting on the soil block, so its
            ' contents change partway through the method.
            Dim IncludeSupportList As New List(Of Integer)

            IncludeSupportList.Add(BinaryResources.GetInt(19))
            IncludeSupportList.Add(BinaryResources.GetInt(20))
            IncludeSupportList.Add(BinaryResources.GetInt(21))

            Dim ReturnSupports As New List(Of Integer)

            ' The last entry of ReturnSupports supplies BaseOffset. BaseOffset fixes the far end
            ' of the base RT-line, the base width, the footing reference and the moment point of
            ' the vertical-shear integration.
            ReturnSupports = designSection.ReturnSupportList(Wall_Index, IncludeSupportList, ProjectID, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, Wall_MSEside)

            ' With no matching support there is no base to check. The method returns before
            ' writing any progress text and leaves FS_Result as the caller passed it.
            If ReturnSupports.Count = 0 Then
                Return BinaryResources.GetDouble(3)
            End If

            ' Heading lines for this wall and stage in the progress report; the wall index and
            ' ProjectID are appended to the second line.
            ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 57891))
            ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 58810) & Wall_Index & TextDecoder.Decode("", 63278) & ProjectID)

            Dim Blank_RT As SectionGeometry.RtLine

            ' Builds the edge RT-line for this wall side. Its per-point arrays (xp, yp, an, fri,
            ' frj, ci, cj, sve, up, qx, sxi, sxj) are read below by point index, and the stress
            ' arrays also by ProjectID.
            Blank_RT = MSE_SetRlineAtEdge(ProjectID, designSection, ProjInfo, MSE, Wall_Index, Wall_MSEside, PD, SoilLayers, LG, Options, Solver, Stage, kh_is_Zero, kh, BinaryResources.GetInt(1) <> 0)

            ' Fills every entry of xDir with one value derived from Wall_MSEside, so all points
            ' share the direction of the side being checked.
            GeometryHelpers.ArraySetVal(Blank_RT.xDir, BinaryResources.GetInt(1) - Wall_MSEside)

            ' RT_Z_Offset is the lever-arm reference elevation for every horizontal-force moment
            ' below: the force integrations, water moment, line loads and supports.
            Dim RT_Z_Offset As Double = MSE.WallBottomActive

            ' Theta scales AngleFromY by GetDouble(10)/GetDouble(90), the inverse of the ratio
            ' later used on the Atan result for the load inclination. Theta is only passed on to
            ' Calculate_SX3D_AtPoint.
            Dim Theta As Double = designSection.AngleFromY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' Repeat_X is the x of the first RT point, the top of the edge line; the surface angle
            ' is read there.
            Dim Repeat_X As Double = Blank_RT.xp(BinaryResources.GetInt(1))

            SurfaceCalculations.Y_SurfaceGeneral(ProjectID, Repeat_X, designSection, PD)

            ' uIsAtNeg tells SurfaceAngle_AtX which side of the wall to read. It changes only when
            ' Wall_MSEside is above GetInt(1), the same test that splits left and right handling
            ' throughout this method.
            Dim uIsAtNeg As Boolean = BinaryResources.GetInt(0) <> 0
            If Wall_MSEside > BinaryResources.GetInt(1) Then uIsAtNeg = BinaryResources.GetInt(1) <> 0

            Dim Wall_Theta As Double = SurfaceCalculations.SurfaceAngle_AtX(ProjectID, designSection.MyWall(Wall_Index), MSE, uIsAtNeg, Repeat_X, PD)

            ' dAng_ActiveZon is the number of decimals used when rounding forces and moments for
            ' the report: ProjInfo.Style plus a resource offset.
            Dim dAng_ActiveZon As Integer = ProjInfo.Style + BinaryResources.GetInt(3)

            ' Reports the surface angle at the top of the edge line, converted with DEG and
            ' rounded.
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58211), CStr(Math.Round(GeometryHelpers.DEG(Wall_Theta), BinaryResources.GetInt(2))), TextDecoder.Decode("", 62120))

            ' Kak_Wall is a side flag passed to Calculate_SX3D_AtPoint and to both water calls. It
            ' becomes -1 only when Wall_MSEside equals GetInt(0).
            Dim Kak_Wall As Integer = BinaryResources.GetInt(0)
            If Wall_MSEside = BinaryResources.GetInt(0) Then Kak_Wall = -1

            ' Pi_Prev multiplies the negated surcharge stress before it is floored and stored in
            ' qx.
            Dim Pi_Prev As Double = BinaryResources.GetDouble(3)

            ' Kui and Kuj hold wall friction angles per point for the i and j faces, and Kaj and
            ' Kai hold the matching Coulomb Ka values. They are appended in loop order and read
            ' back by dPi, so the loop must start at the list's first index for Kui(dPi) to be the
            ' item just added.
            Dim Kai As New List(Of Double)
            Dim Kaj As New List(Of Double)
            Dim Kui As New List(Of Double)
            Dim Kuj As New List(Of Double)

            ' SgyT and SgxT receive the vertical shear component of the active stress on each face
            ' and feed MSE_RTline_FY_MOM_FromValues. Entries whose friction angle equals
            ' GetDouble(8) are never written and keep the Double default.
            Dim SgyT(Blank_RT.np + BinaryResources.GetInt(0) - 1, ProjectID + BinaryResources.GetInt(0) - 1) As Double
            Dim SgxT(Blank_RT.np + BinaryResources.GetInt(0) - 1, ProjectID + BinaryResources.GetInt(0) - 1) As Double


            Dim dR As Double

            Dim hX0 As Double
            Dim hX1 As Double

            Dim rGAng As Double

            Dim QyxUi As Double

            Dim SxFlag As Boolean

            ' Processes each point of the edge line in turn. For each point it finds the wall
            ' friction, the average ground slope behind the point, Coulomb Ka for both faces, the
            ' cohesion-reduced active stress, the vertical shear terms, and the surcharge stress
            ' qx.
            For dPi As Integer = BinaryResources.GetInt(1) To Blank_RT.np Step BinaryResources.GetInt(0)

                ' With MSE.UseWallFRA set, wall friction comes from the wall and the soil friction
                ' at the point. Otherwise GetDouble(8) is stored, which also makes the shear-term
                ' tests below skip this point.
                If MSE.UseWallFRA = True Then
                    Kui.Add(SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(designSection.MyWall(Wall_Index), Blank_RT.fri(dPi)))
                Else
                    Kui.Add(BinaryResources.GetDouble(8))
                End If

                If MSE.UseWallFRA = True Then
                    Kuj.Add(SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(designSection.MyWall(Wall_Index), Blank_RT.frj(dPi)))
                Else
                    Kuj.Add(BinaryResources.GetDouble(8))
                End If

                ' hX0 starts at the top point's x and is clamped with Min against the last
                ' left-surface point on the left side, or with Max against the first right-surface
                ' point on the right side.
                hX0 = Blank_RT.xp(BinaryResources.GetInt(1))

                If Wall_MSEside <= BinaryResources.GetInt(1) Then
                    hX0 = Math.Min(hX0, MSE.LeftSurface(MSE.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
                Else
                    hX0 = Math.Max(hX0, MSE.RightSurface(BinaryResources.GetInt(1)).X)
                End If

                ' hX1 reaches from hX0 toward Wall_MSEside by GetDouble(17) times the depth from
                ' the top point to this point. GetDouble(16) is a lower bound on that depth.
                ' Example: Wall_MSEside 1, hX0 10, depth 6 gives hX1 = 10 + 6·GetDouble(17),
                ' provided 6 is at least GetDouble(16).
                hX1 = hX0 + Wall_MSEside * BinaryResources.GetDouble(17) * Math.Max(Math.Abs(Blank_RT.yp(BinaryResources.GetInt(1)) - Blank_RT.yp(dPi)), BinaryResources.GetDouble(16))


                ' QyxUi is the same depth divided by the point index. Math.Max keeps the divisor
                ' at least GetInt(0). It is passed as the last argument of the surface-angle
                ' averaging.
                QyxUi = Math.Abs(Blank_RT.yp(BinaryResources.GetInt(1)) - Blank_RT.yp(dPi)) / Math.Max(dPi, BinaryResources.GetInt(0))

                ' rGAng is the mean ground slope between hX0 and hX1. It is the backfill
                ' inclination used in both Coulomb calls for this point.
                rGAng = CDbl(SurfaceCalculations.AverageSurfaceAngle_X1X2(ProjectID, hX0, hX1, MSE, designSection.Walls(Wall_Index).MyWall, PD, QyxUi))

                ' Calculate Ka using Coulomb Ka equn

                Kaj.Add(EarthPressure.Coulomb_Ka(Blank_RT.fri(dPi), Blank_RT.an(dPi), rGAng, Kui(dPi), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0))

                ' Temp_RT_j is the next point's index, capped at np so the last point reuses its
                ' own face angle instead of reading past the array. Kai pairs frj with that next
                ' angle, while Kaj uses fri with this point's angle.
                Dim Temp_RT_j As Integer = Math.Min(dPi + BinaryResources.GetInt(0), Blank_RT.np)

                Kai.Add(EarthPressure.Coulomb_Ka(Blank_RT.frj(dPi), Blank_RT.an(Temp_RT_j), rGAng, Kuj(dPi), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0))

                ' Active stress on the i face is sve·Kaj minus GetDouble(11)·ci·√Kaj, floored by
                ' Math.Max at GetDouble(8). Example: sve 100, Kaj 0.25, ci 10 gives 25 −
                ' 5·GetDouble(11) before the floor. The j face below uses Kai and cj the same way.
                Blank_RT.sxi(dPi, ProjectID) = Math.Max(Blank_RT.sve(dPi, ProjectID) * Kaj(dPi) - BinaryResources.GetDouble(11) * Blank_RT.ci(dPi) * Math.Sqrt(Kaj(dPi)), BinaryResources.GetDouble(8))

                Blank_RT.sxj(dPi, ProjectID) = Math.Max(Blank_RT.sve(dPi, ProjectID) * Kai(dPi) - BinaryResources.GetDouble(11) * Blank_RT.cj(dPi) * Math.Sqrt(Kai(dPi)), BinaryResources.GetDouble(8))

                If Kui(dPi) <> BinaryResources.GetDouble(8) Then
                    ' Vertical shear is the active stress times cos(an−δ)/sin(an−δ), that is,
                    ' divided by tan(an−δ). When an equals δ the sine is zero and Double division
                    ' gives infinity or NaN instead of throwing.
                    SgyT(dPi, ProjectID) = Blank_RT.sxi(dPi, ProjectID) * Math.Cos(Blank_RT.an(dPi) - Kui(dPi)) / Math.Sin(Blank_RT.an(dPi) - Kui(dPi))
                End If

                If Kuj(dPi) <> BinaryResources.GetDouble(8) Then
                    SgxT(dPi, ProjectID) = Blank_RT.sxj(dPi, ProjectID) * Math.Cos(Blank_RT.an(dPi) - Kuj(dPi)) / Math.Sin(Blank_RT.an(dPi) - Kuj(dPi))
                End If

                ' Use the wall that holds the point on the RT-line

                Dim SeeWall As Integer = Wall_Index
                ' With more than GetInt(1) walls, surcharge stresses use the stage data of a wall
                ' found at this point's x: the first listed wall on the left side, the last on the
                ' right. A Nothing or short list keeps Wall_Index.
                If designSection.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                    Dim ListOfWalls As List(Of Integer) = designSection.ListOfWallsAtX(Blank_RT.xp(dPi), ProjectID)
                    If ListOfWalls IsNot Nothing AndAlso ListOfWalls.Count > BinaryResources.GetInt(1) Then
                        If Wall_MSEside <= BinaryResources.GetInt(1) Then
                            SeeWall = ListOfWalls(BinaryResources.GetInt(1))
                        Else
                            SeeWall = ListOfWalls(ListOfWalls.Count - BinaryResources.GetInt(0))
                        End If
                    End If
                End If

                ' Returns the stress from footings, line loads and surcharges at this point, taken
                ' with the stage of SeeWall. SxFlag and the other ByRef arguments may be written
                ' by the call.
                dR = Calculate_SX3D_AtPoint(ProjectID, PD.FoundationElements, PD.Footings, designSection.LineLoads, designSection.Surcharges, Blank_RT.xp(dPi), designSection.MyWall(Wall_Index).Y, Blank_RT.yp(dPi), Blank_RT.v(dPi), designSection.Walls(SeeWall).Stages(ProjectID), Solver, designSection, Kak_Wall, Theta, LG, Wall_MSEside, Stage, kh_is_Zero, kh, BinaryResources.GetInt(1) <> 0, SxFlag, PD, BinaryResources.GetInt(1))


                ' The result is negated, scaled by Pi_Prev and floored at GetDouble(8). It is
                ' stored as qx and integrated below as the surcharge force.
                dR = Math.Max(-dR * Pi_Prev, BinaryResources.GetDouble(8))

                Blank_RT.qx(dPi, ProjectID) = dR

            Next

            ' RT_Z is the y of the last entry in yp. It is passed to every force and moment
            ' integration of both RT-lines.
            Dim RT_Z As Double = Blank_RT.yp(Blank_RT.yp.GetUpperBound(BinaryResources.GetInt(1)))

            Dim MyPiAH As Double
            Dim MyPiAV As Double

            Dim MyPiUH As Double
            Dim MyPiUV As Double

            Dim MyPiQH As Double
            Dim MyPiQV As Double

            ' Each call integrates one stress distribution along the edge line. It returns the
            ' horizontal force and writes the moment about RT_Z_Offset into the ByRef fifth
            ' argument. The three calls cover active stress (sxi and sxj), pore water (up) and
            ' surcharge (qx).
            MyPiAH = MSE_RTline_FX_MOM_FromValues(Blank_RT, ProjectID, BinaryResources.GetInt(1), RT_Z, MyPiAV, RT_Z_Offset, Blank_RT.sxi, Blank_RT.sxj)

            MyPiUH = MSE_RTline_FX_MOM_FromValues(Blank_RT, ProjectID, BinaryResources.GetInt(1), RT_Z, MyPiUV, RT_Z_Offset, Blank_RT.up)

            MyPiQH = MSE_RTline_FX_MOM_FromValues(Blank_RT, ProjectID, BinaryResources.GetInt(1), RT_Z, MyPiQV, RT_Z_Offset, Blank_RT.qx)

            ' Reports the three forces and their three moments; forces carry the ProjInfo.Pigment
            ' unit and moments the ProjInfo.Packaging unit.
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 58366), CStr(Math.Round(MyPiAH, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 61274))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 58991), CStr(Math.Round(MyPiUH, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 58826))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57712), CStr(Math.Round(MyPiQH, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 59949))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 58366), CStr(Math.Round(MyPiAV, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 60309))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 58991), CStr(Math.Round(MyPiUV, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 60968))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 57712), CStr(Math.Round(MyPiQV, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 61720))


            ' FS_Overturn_Earth is the load factor on the active earth force and moment. It is
            ' F_DriveEarth unless the case sets UseCustomFS_DriveActive, in which case
            ' FS_DriveActive is used; only the trailing report text differs between the branches.
            Dim FS_Overturn_Earth As Double = LG.Cases(BinaryResources.GetInt(1)).F_DriveEarth

            If LG.Cases(BinaryResources.GetInt(1)).UseCustomFS_DriveActive = True Then
                FS_Overturn_Earth = LG.Cases(BinaryResources.GetInt(1)).FS_DriveActive
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 58366), CStr(Math.Round(FS_Overturn_Earth, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58589))
            Else
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 58366), CStr(Math.Round(FS_Overturn_Earth, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59760))
            End If


            ' QU_i is the solver result index at the RT_Z_Offset elevation. The water force and
            ' moment on the wall side are read there and subtracted from the RT-line pore-water
            ' values before F_WaterDR is applied.
            Dim QU_i As Integer = WallDesign.Find_iAtEL(Solver.RES.EL, RT_Z_Offset)

            Dim TempF As Double = SlopeStability.WaterForceOnWallSide(Solver, ProjectID, BinaryResources.GetInt(1), QU_i, BinaryResources.GetInt(1) <> 0, Kak_Wall, BinaryResources.GetInt(1) <> 0, RT_Z_Offset)

            Dim TempM As Double = SlopeStability.WaterMomentOnWallSide(Solver, ProjectID, BinaryResources.GetInt(1), QU_i, BinaryResources.GetInt(1) <> 0, Kak_Wall, BinaryResources.GetInt(1) <> 0, RT_Z_Offset, RT_Z_Offset)

            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59769), CStr(Math.Round(TempF, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 61504))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59769), CStr(Math.Round(TempM, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 61791))

            Dim EQ_MyPiAE As Double
            Dim EQR_MyPiAE As Double

            Dim kRN As String = ""


            ' The seismic thrust is computed only when MSE.EQ_Use is set and F_EQ differs from
            ' GetDouble(8). Otherwise EQ_MyPiAE and EQR_MyPiAE keep their default 0, drop out of
            ' both driving sums, and the slice analysis below is skipped.
            If MSE.EQ_Use AndAlso LG.Cases(BinaryResources.GetInt(1)).F_EQ <> BinaryResources.GetDouble(8) Then

                ' QL2_QAE lies GetDouble(199) times the edge line's height away from the top
                ' point, toward Wall_MSEside. Community_T, GetDouble(11)·QL2_QAE/np, is passed to
                ' the slope averaging over that span.
                Dim QL2_QAE As Double = Blank_RT.xp(BinaryResources.GetInt(1)) + Wall_MSEside * BinaryResources.GetDouble(199) * Math.Abs(Blank_RT.yp(BinaryResources.GetInt(1)) - Blank_RT.yp(Blank_RT.np))

                Dim Community_T As Double = BinaryResources.GetDouble(11) * QL2_QAE / Blank_RT.np

                Dim Community_Theta As Double = CDbl(SurfaceCalculations.AverageSurfaceAngle_X1X2(ProjectID, Blank_RT.xp(BinaryResources.GetInt(1)), QL2_QAE, MSE, designSection.Walls(Wall_Index).MyWall, PD, Community_T))

                ' Mononobe/EC8 thrust on the edge line. kRN is passed ByRef and later goes to
                ' MSE_SoilMassBlock_ResistingForce; when this branch is skipped it keeps its
                ' initial value.
                EQ_MyPiAE = SeismicCalculations.EquilibriumSolver.CALC_EQ_R_MononobeEC8_RT_LINE(ProjectID, Wall_MSEside, Blank_RT, MSE, designSection.Walls(Wall_Index).GroundWater, designSection.ProjectInfo, MSE.EQ_kFlag, Community_Theta, kRN, TextDecoder.Decode("", 57494), BinaryResources.GetInt(1) <> 0, Nothing, designSection.Walls(Wall_Index).MyWall, SoilLayers)

                ' Only the moment of the EQx distribution is kept, through ByRef EQR_MyPiAE. The
                ' returned force is not stored; the horizontal sum uses EQ_MyPiAE instead.
                MSE_RTline_FX_MOM_FromValues(Blank_RT, ProjectID, BinaryResources.GetInt(1), RT_Z, EQR_MyPiAE, RT_Z_Offset, Blank_RT.EQx)

                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61088), CStr(Math.Round(EQ_MyPiAE, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 60900))
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 60574), CStr(Math.Round(LG.Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57626))

            End If

            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 58753), CStr(Math.Round(LG.Cases(BinaryResources.GetInt(1)).F_WaterDR, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59211))

            ' Reports the net water force and net water moment: the RT-line value minus the
            ' wall-side value.
            ProgressMessage.Add_TwoParameterSubtract(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 62179), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 58991), TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59769), CStr(Math.Round(MyPiUH - TempF, dAng_ActiveZon)), TextDecoder.Decode("", 59269))

            ProgressMessage.Add_TwoParameterSubtract(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 62179), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 58991), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59769), CStr(Math.Round(MyPiUV - TempM, dAng_ActiveZon)), TextDecoder.Decode("", 60642))


            ' TempHaz is the factored horizontal driving force: earth·FS_Overturn_Earth + net
            ' water·F_WaterDR + surcharge + seismic·F_EQ. Example: earth 100 with factor 1.5, net
            ' water 20 with factor 1, surcharge 15 and no seismic gives 185. Seismic slices, line
            ' loads, supports and footings adjust it later.
            Dim TempHaz As Double = MyPiAH * FS_Overturn_Earth + (MyPiUH - TempF) * LG.Cases(BinaryResources.GetInt(1)).F_WaterDR + MyPiQH + EQ_MyPiAE * LG.Cases(BinaryResources.GetInt(1)).F_EQ

            ' TempHM combines the moments about RT_Z_Offset with the same factors. It is the
            ' overturning moment; line-load and footing moments are added later, and it is the
            ' divisor of FS_Overturn.
            Dim TempHM As Double = MyPiAV * FS_Overturn_Earth + (MyPiUV - TempM) * LG.Cases(BinaryResources.GetInt(1)).F_WaterDR + MyPiQV + EQR_MyPiAE * LG.Cases(BinaryResources.GetInt(1)).F_EQ


            ProgressMessage.Add_FourParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), TextDecoder.Decode("", 61595) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 58366), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 62569) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 62179), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57712), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 62798), TextDecoder.Decode("", 61737), "", CStr(Math.Round(TempHaz, dAng_ActiveZon)), ProjInfo.Pigment)

            ProgressMessage.Add_FourParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 57526), TextDecoder.Decode("", 61595) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 58366), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 62569) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 62179), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 57712), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 58692), TextDecoder.Decode("", 61737), "", CStr(Math.Round(TempHaz, dAng_ActiveZon)), ProjInfo.Pigment)

            ' LastSupport is the index of the last returned support: Count minus the GetInt(0)
            ' offset.
            Dim LastSupport As Integer = ReturnSupports.Count - BinaryResources.GetInt(0)

            Dim MyPhiA As Double
            Dim MyPhiQ As Double

            ' Integrates SgyT and SgxT. It returns the vertical force MyPhiA and writes its moment
            ' about the last support's BaseOffset into MyPhiQ. The absolute value lets MyPhiQ
            ' enter M_Resist with a fixed sign.
            MyPhiA = MSE_RTline_FY_MOM_FromValues(Blank_RT, ProjectID, BinaryResources.GetInt(1), RT_Z, MyPhiQ, designSection.Supports2(ReturnSupports(LastSupport)).BaseOffset, SgyT, SgxT)
            MyPhiQ = Math.Abs(MyPhiQ)

            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 60593), CStr(Math.Round(MyPhiA, dAng_ActiveZon)), TextDecoder.Decode("", 60714))
            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 60593), CStr(Math.Round(MyPhiQ, dAng_ActiveZon)), TextDecoder.Decode("", 60936))

            Dim WITH_EdgeRTBase As SectionGeometry.RtLine = Nothing

            ' The base line runs from BaseX, the last edge point's x, to BaseOffset at elevation
            ' RT_Z, spaced by ReferenceDepth. Draw_QS is the implied point count, at least
            ' GetDouble(9); for example, width 6 with spacing 0.5 gives 12. It only selects a base
            ' point when EdgeLine is built.
            Dim BaseX As Double = Blank_RT.xp(Blank_RT.np)
            Dim Width_B As Double = Math.Abs(designSection.Supports2(ReturnSupports(LastSupport)).BaseOffset - BaseX)
            Dim Footing_dx As Double = designSection.ReferenceDepth

            Dim Draw_QS As Integer = CInt(Math.Max(Width_B / Footing_dx, BinaryResources.GetDouble(9)))
            WITH_EdgeRTBase = MSE_SetBaseRTline(ProjectID, designSection.Supports2(ReturnSupports(LastSupport)).BaseOffset, BaseX, Footing_dx, RT_Z, SoilLayers, designSection, Wall_Index, MSE, Options, LG, PD, Solver, Wall_MSEside)

            ' Marks every point of the base line through IsAtBot before it is used in the
            ' integrations below.
            GeometryHelpers.ArraySetVal(WITH_EdgeRTBase.IsAtBot, BinaryResources.GetDouble(3))

            Dim EQ_Hori As Double = BinaryResources.GetDouble(8)
            Dim EQ_Up As Double = BinaryResources.GetDouble(8)
            Dim EQ_BaseShear As Double = BinaryResources.GetDouble(8)
            Dim EQ_Moment As Double = BinaryResources.GetDouble(8)

            ' The slice-based seismic analysis runs only when a Mononobe thrust was found. The
            ' horizontal, upward and base-shear terms stay at GetDouble(8) otherwise.
            If EQ_MyPiAE <> BinaryResources.GetDouble(8) Then

                Dim SlopeObj As New SlopeStability2.SlopeAnalysis
                Dim EdgeLine As New SurfaceLineModule.SurfaceLine
                Dim nPt As Integer = -1

                ' On the left side, EdgeLine starts at the top point and keeps each later point
                ' whose x exceeds the last kept x, so its x values rise. The last kept point is
                ' lowered to the base elevation, and the far base end is appended.
                If Wall_MSEside <= BinaryResources.GetInt(1) Then
                    EdgeLine.AddPoint(Blank_RT.xp(BinaryResources.GetInt(1)), Blank_RT.yp(BinaryResources.GetInt(1)))
                    nPt += BinaryResources.GetInt(0)
                    For iPt As Integer = BinaryResources.GetInt(0) To Blank_RT.xp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If Blank_RT.xp(iPt) > EdgeLine.Points(nPt).X Then
                            nPt += BinaryResources.GetInt(0)
                            EdgeLine.AddPoint(Blank_RT.xp(iPt), Blank_RT.yp(iPt))
                        End If
                    Next
                    nPt = EdgeLine.Points.GetUpperBound(BinaryResources.GetInt(1))
                    EdgeLine.Points(nPt).Y = WITH_EdgeRTBase.yp(BinaryResources.GetInt(1))
                    EdgeLine.AddPoint(Math.Max(WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), WITH_EdgeRTBase.xp(Draw_QS)), WITH_EdgeRTBase.yp(BinaryResources.GetInt(1)))
                Else
                    ' On the right side, EdgeLine is resized to two slots, which receive the
                    ' smaller and larger base-end x at base elevation. The edge line is then
                    ' walked backward, appending points whose x exceeds the last stored one.
                    ReDim EdgeLine.Points(BinaryResources.GetInt(3) - 1)
                    EdgeLine.Points(BinaryResources.GetInt(1)).X = Math.Min(WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), WITH_EdgeRTBase.xp(Draw_QS))
                    EdgeLine.Points(BinaryResources.GetInt(0)).X = Math.Max(WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), WITH_EdgeRTBase.xp(Draw_QS))
                    EdgeLine.Points(BinaryResources.GetInt(1)).Y = WITH_EdgeRTBase.yp(BinaryResources.GetInt(1))
                    EdgeLine.Points(BinaryResources.GetInt(0)).Y = WITH_EdgeRTBase.yp(BinaryResources.GetInt(1))
                    nPt = BinaryResources.GetInt(0)
                    For iPt As Integer = Blank_RT.xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        If Blank_RT.xp(iPt) > EdgeLine.Points(nPt).X Then
                            nPt += BinaryResources.GetInt(0)
                            EdgeLine.AddPoint(Blank_RT.xp(iPt), Blank_RT.yp(iPt))
                        End If
                    Next
                End If

                Dim SlipPt As SlopeStability2.SlipPoint = Nothing
                Dim GroundX() As Double = Nothing
                Dim GroundY() As Double = Nothing

                ' Fills GroundX and GroundY ByRef with the section's ground surface for the slice
                ' setup.
                SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(ProjectID, designSection, GroundX, GroundY, BinaryResources.GetInt(0) <> 0)

                Dim SeismicBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                ' A new Boring is filled through CopyTo from the section's boring and handed to
                ' the slice setup below.
                CountryLookup.Project3D.Borings(designSection.BoringIndex).CopyTo(SeismicBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                ' Builds slices bounded by EdgeLine. The sums that follow come from those slices:
                ' horizontal seismic force, upward seismic force and the base-shear change on
                ' friction.
                SlopeObj.SetSlicesCustomLimits(ProjectID, Wall_MSEside, designSection, SeismicBoring, SoilLayers, designSection.Supports(BinaryResources.GetInt(1)), SlipPt, BinaryResources.GetDouble(60), Wall_Index, LG, BinaryResources.GetInt(1) <> 0, GroundX, GroundY, designSection.UseCustomLineMode, EdgeLine, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(17), BinaryResources.GetInt(0) <> 0, PD, BinaryResources.GetInt(1) <> 0)

                Dim EQ_SumH As Double = SlopeObj.SumSliceHorizontalSeismicForce()
                Dim EQ_SumUp As Double = SlopeObj.SumSliceUpSeismicForce()

                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 58407), CStr(Math.Round(EQ_SumH, dAng_ActiveZon)), TextDecoder.Decode("", 57504))
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62204), CStr(Math.Round(EQ_SumUp, dAng_ActiveZon)), TextDecoder.Decode("", 60841))

                ' Each slice sum is factored by F_EQ. The horizontal part joins TempHaz, the
                ' upward part joins V_Total, and the base shear joins the sliding resistance after
                ' its resistance factor.
                EQ_Hori = EQ_SumH * LG.Cases(BinaryResources.GetInt(1)).F_EQ
                EQ_Up = EQ_SumUp * LG.Cases(BinaryResources.GetInt(1)).F_EQ
                EQ_BaseShear = SlopeObj.SumSliceSeismicBaseShearChangeOnFrictionHorizontal() * LG.Cases(BinaryResources.GetInt(1)).F_EQ

                ProgressMessage.Add_TwoParameterMultiply(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 58149), TextDecoder.Decode("", 61209), TextDecoder.Decode("", 60574), TextDecoder.Decode("", 57901), TextDecoder.Decode("", 58407), CStr(Math.Round(EQ_Hori, dAng_ActiveZon)), ProjInfo.Pigment)
                ProgressMessage.Add_TwoParameterMultiply(TextDecoder.Decode("", 63621), TextDecoder.Decode("", 59684), TextDecoder.Decode("", 61209), TextDecoder.Decode("", 60574), TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62204), CStr(Math.Round(EQ_Hori, dAng_ActiveZon)), ProjInfo.Pigment)

                TempHaz += EQ_Hori

                ProgressMessage.Add_TwoParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), TextDecoder.Decode("", 57901), TextDecoder.Decode("", 58149), CStr(Math.Round(TempHaz, dAng_ActiveZon)), ProjInfo.Pigment)

                ' Seismic moment about the base end of EdgeLine: its last point on the left side,
                ' the point at index GetInt(1) on the right. It is reported only.
                If Wall_MSEside <= BinaryResources.GetInt(1) Then
                    EQ_Moment = SlopeObj.MX_SeismicAboutPT(EdgeLine.Points(EdgeLine.Points.GetUpperBound(BinaryResources.GetInt(1))), Wall_MSEside)
                Else
                    EQ_Moment = SlopeObj.MX_SeismicAboutPT(EdgeLine.Points(BinaryResources.GetInt(1)), Wall_MSEside)
                End If

                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 58033), CStr(Math.Round(EQ_Moment, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 59380))

            End If

            ' Pass the surcharges to both RT-lines
            Dim PassEQ As Boolean = BinaryResources.GetInt(1) <> 0

            ' Surcharges are projected onto both lines, filling their qy and QLy arrays. Those
            ' arrays are read by the sliding sum and the QY force and moment calls before being
            ' rescaled.
            MSE_PassSurchargesToRTline(Blank_RT, ProjectID, MSE, designSection.MyWall(Wall_Index), designSection, PD, BinaryResources.GetDouble(9), Solver, Wall_Index, Options, SoilLayers, LG, Stage, kh_is_Zero, kh, BinaryResources.GetInt(1) <> 0, Wall_MSEside, PassEQ)
            MSE_PassSurchargesToRTline(WITH_EdgeRTBase, ProjectID, MSE, designSection.MyWall(Wall_Index), designSection, PD, BinaryResources.GetDouble(9), Solver, Wall_Index, Options, SoilLayers, LG, Stage, kh_is_Zero, kh, BinaryResources.GetInt(1) <> 0, Wall_MSEside, PassEQ)

            Dim Results42 As Double = BinaryResources.GetDouble(8)

            Dim ResultsP As Double = 0

            ' Sliding resistance along the base begins with the first point's line load times tan
            ' of its friction angle.
            ResultsP += WITH_EdgeRTBase.QLy(BinaryResources.GetInt(1), ProjectID) * Math.Tan(WITH_EdgeRTBase.fri(BinaryResources.GetInt(1)))

            ' Loops over the base segments. The loop starts at GetInt(0) because each pass also
            ' reads the previous point at iSeg − GetInt(0).
            For iSeg As Integer = BinaryResources.GetInt(0) To WITH_EdgeRTBase.np Step BinaryResources.GetInt(0)

                Dim dX As Double = Math.Abs(WITH_EdgeRTBase.xp(iSeg) - WITH_EdgeRTBase.xp(iSeg - BinaryResources.GetInt(0)))

                ' Cohesion uses a trapezoid over dX: dX·GetDouble(17)·(cj of previous + ci of
                ' current). Example: dX 0.5, cj 10, ci 12 gives 11·GetDouble(17).
                ResultsP += dX * BinaryResources.GetDouble(17) * (WITH_EdgeRTBase.cj(iSeg - BinaryResources.GetInt(0)) + WITH_EdgeRTBase.ci(iSeg))
                ' Friction uses a trapezoid of tanφ times vertical stress (sve+qy, floored at
                ' GetDouble(8)). The previous point uses frj and the current point uses fri, so a
                ' layer change inside the segment is honored.
                ResultsP += BinaryResources.GetDouble(17) * dX * (Math.Tan(WITH_EdgeRTBase.frj(iSeg - BinaryResources.GetInt(0))) * Math.Max(WITH_EdgeRTBase.sve(iSeg - BinaryResources.GetInt(0), ProjectID) + WITH_EdgeRTBase.qy(iSeg - BinaryResources.GetInt(0), ProjectID), BinaryResources.GetDouble(8)) + Math.Tan(WITH_EdgeRTBase.fri(iSeg)) * Math.Max(WITH_EdgeRTBase.sve(iSeg, ProjectID) + WITH_EdgeRTBase.qy(iSeg, ProjectID), BinaryResources.GetDouble(8)))
                ResultsP += WITH_EdgeRTBase.QLy(iSeg, ProjectID) * Math.Tan(WITH_EdgeRTBase.fri(iSeg))

                ' Only nonzero line loads on the base are reported, each with its x position.
                If WITH_EdgeRTBase.QLy(iSeg, ProjectID) <> BinaryResources.GetDouble(8) Then
                    ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60654), TextDecoder.Decode("", 62105), CStr(Math.Round(WITH_EdgeRTBase.QLy(iSeg, ProjectID), dAng_ActiveZon + BinaryResources.GetInt(0))), ProjInfo.Pigment & TextDecoder.Decode("", 60893) & Math.Round(WITH_EdgeRTBase.xp(iSeg), BinaryResources.GetInt(2)))
                End If
            Next


            ' Divides the resistance by the case's F_RES. A zero F_RES would make it infinite.
            ResultsP *= BinaryResources.GetDouble(9) / LG.Cases(BinaryResources.GetInt(1)).F_RES

            ProgressMessage.Add_FractionSimple(TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62177), "", TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62177), "", "", TextDecoder.Decode("", 59599), TextDecoder.Decode("", 60939), "", "", CStr(Math.Round(ResultsP, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 57891))

            ' Seismic base shear is added after the resistance factor, so F_RES does not reduce
            ' it.
            ResultsP += EQ_BaseShear

            If EQ_BaseShear <> BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_TwoParameterAdd(TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62177), TextDecoder.Decode("", 63621), TextDecoder.Decode("", 62177), TextDecoder.Decode("", 63621), TextDecoder.Decode("", 59684), CStr(Math.Round(ResultsP, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 59808))
            End If

            Dim Results41 As Double = BinaryResources.GetDouble(8)
            Dim BearingLoadFactor As Double = BinaryResources.GetDouble(9)

            ' BearingLoadFactor is F_LP, or F_gBackFill_Bearing when UseCustomGravityWallFactors
            ' is set. Math.Max floors it at GetDouble(9), and an extra note is logged only when it
            ' ends up above that floor.
            If Not LG.Cases(BinaryResources.GetInt(1)).UseCustomGravityWallFactors Then
                BearingLoadFactor = LG.Cases(BinaryResources.GetInt(1)).F_LP
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 59831), CStr(Math.Round(BearingLoadFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63061))
            Else
                BearingLoadFactor = LG.Cases(BinaryResources.GetInt(1)).F_gBackFill_Bearing
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 61209), TextDecoder.Decode("", 59949), CStr(Math.Round(BearingLoadFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63061))
            End If

            BearingLoadFactor = Math.Max(BearingLoadFactor, BinaryResources.GetDouble(9))

            ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 58315))

            If BearingLoadFactor > BinaryResources.GetDouble(9) Then
                ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 58817))
            End If

            ' Soil weight (Results41) and its moment (Results42) for the base line, about the base
            ' line's first x. Both values are ByRef and are rewritten by the Blank_RT call below.
            Call RT_LineCalculateWnetAndMoments(WITH_EdgeRTBase, ProjectID, WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), Results42, Results41, BearingLoadFactor)

            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60638), CStr(Math.Round(Results41, dAng_ActiveZon)), ProjInfo.Binder & TextDecoder.Decode("", 62096))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61154), CStr(Math.Round(Results42, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 60916))

            ' Same for the RT-line, the difference is the part between both lines

            Dim Results32 As Double = Results41
            Dim Results33 As Double = Results42

            ' The edge line is evaluated about the same base x. Results41 and Results42 then hold
            ' the values used in V_Total and M_Resist, and Results32 and Results33 take the change
            ' between the two calls.
            Call RT_LineCalculateWnetAndMoments(Blank_RT, ProjectID, WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), Results42, Results41, BearingLoadFactor)

            Results32 = Results41 - Results32
            Results33 = Results42 - Results33

            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60799), CStr(Math.Round(Results32, dAng_ActiveZon)), ProjInfo.Binder & TextDecoder.Decode("", 62349))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60649), CStr(Math.Round(Results33, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 59586))

            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 58399), CStr(Math.Round(Results41, dAng_ActiveZon)), ProjInfo.Binder & TextDecoder.Decode("", 63664))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 58448), CStr(Math.Round(Results42, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 62631))

            Dim Results44 As Double
            Dim Results43 As Double

            ' QY line-load force (Results43) and moment (Results44). Both calls write the same
            ' ByRef variables; the base line uses its own first x and the edge line uses its top
            ' x.
            Call RT_LineCalculateQYLinetForceAndMoments(WITH_EdgeRTBase, ProjectID, WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), Results44, Results43)
            Call RT_LineCalculateQYLinetForceAndMoments(Blank_RT, ProjectID, Blank_RT.xp(BinaryResources.GetInt(1)), Results44, Results43)

            ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 62352), CStr(Math.Round(Results43, dAng_ActiveZon)), ProjInfo.Binder & TextDecoder.Decode("", 61142))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61167), CStr(Math.Round(Results44, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 59683))

            ' qy and QLy on both lines are scaled by GetDouble(3). This must come after the
            ' sliding sum and the QY integrations, which read the values as projected.
            GeometryHelpers.ArrayDouble_Multiply(WITH_EdgeRTBase.qy, BinaryResources.GetDouble(3))
            GeometryHelpers.ArrayDouble_Multiply(Blank_RT.qy, BinaryResources.GetDouble(3))

            GeometryHelpers.ArrayDouble_Multiply(WITH_EdgeRTBase.QLy, BinaryResources.GetDouble(3))
            GeometryHelpers.ArrayDouble_Multiply(Blank_RT.QLy, BinaryResources.GetDouble(3))

            ' The absolute value lets the weight moment enter M_Resist with a fixed sign.
            Results42 = Math.Abs(Results42)

            ' Line loads on the wall or between the RT-lines
            Dim LL_Moment As Double = BinaryResources.GetDouble(8)
            Dim LL_VertMoment As Double = BinaryResources.GetDouble(8)
            Dim LL_Msg As String = Nothing

            ' Line loads are processed only when there are more than GetInt(1). Each active load
            ' counts either as on this wall (IsOnWall with a matching WallIndex; And evaluates
            ' both sides) or as lying between the two RT-lines.
            If designSection.LineLoads.Count > BinaryResources.GetInt(1) Then

                For iLL As Integer = BinaryResources.GetInt(1) To designSection.LineLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    If designSection.LineLoads(iLL).IsActive(ProjectID) Then

                        If designSection.LineLoads(iLL).IsOnWall And designSection.LineLoads(iLL).WallIndex = Wall_Index Then

                            Dim LF_OnWall As Double = FootingLoadFactors.LoadFactor_LineLoad(ProjectID, designSection.LineLoads(iLL), iLL, designSection, MSE, LG, Stage, LL_Msg, Wall_MSEside, kh_is_Zero, kh, TextDecoder.Decode("", 57494))
                            Dim M_OnWall As Double = BinaryResources.GetDouble(8)

                            ' The horizontal load is factored by LoadFactor_LineLoad and added to
                            ' the driving force. Its moment arm is ZPositions − RT_Z_Offset; for
                            ' example, Px 10, factor 1.5, z 3, offset 0 gives 45 into LL_Moment.
                            TempHaz += LF_OnWall * designSection.LineLoads(iLL).PxLoads(ProjectID)

                            ProgressMessage.Add_ThreeParameterMerge(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), "", TextDecoder.Decode("", 57928), "", TextDecoder.Decode("", 61209), TextDecoder.Decode("", 63600), "", "", CStr(Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon)), "", "", "", CStr(Math.Round(TempHaz, dAng_ActiveZon)), TextDecoder.Decode("", 60785) & designSection.LineLoads(iLL).name)

                            M_OnWall = LF_OnWall * designSection.LineLoads(iLL).PxLoads(ProjectID) * (designSection.LineLoads(iLL).ZPositions(ProjectID) - RT_Z_Offset)

                            ProgressMessage.Add_ThreeParameterAdd(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60413) & iLL, TextDecoder.Decode("", 61209), TextDecoder.Decode("", 63600), "", "", TextDecoder.Decode("", 62488) & Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon) & ProjInfo.Pigment, "", "", TextDecoder.Decode("", 57845), Math.Round(designSection.LineLoads(iLL).ZPositions(ProjectID), BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 59903) & Math.Round(RT_Z_Offset, BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 61331), "", "", CStr(Math.Round(M_OnWall, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 61618))

                            LL_Moment += M_OnWall

                        ElseIf PointIsWithinMSElines(designSection.LineLoads(iLL).XPosition, designSection.LineLoads(iLL).ZPositions(ProjectID), Blank_RT, WITH_EdgeRTBase, MSE, Wall_MSEside) Then

                            Dim LF_Within As Double = FootingLoadFactors.LoadFactor_LineLoad(ProjectID, designSection.LineLoads(iLL), iLL, designSection, MSE, LG, Stage, LL_Msg, Wall_MSEside, kh_is_Zero, kh, TextDecoder.Decode("", 57494))

                            TempHaz += LF_Within * designSection.LineLoads(iLL).PxLoads(ProjectID)

                            Dim M_Within As Double = BinaryResources.GetDouble(8)

                            ProgressMessage.Add_ThreeParameterMerge(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 57526), "", TextDecoder.Decode("", 57928), "", TextDecoder.Decode("", 61209), TextDecoder.Decode("", 63600), "", "", CStr(Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon)), "", "", "", CStr(Math.Round(TempHaz, dAng_ActiveZon)), TextDecoder.Decode("", 60785) & designSection.LineLoads(iLL).name & TextDecoder.Decode("", 61458))

                            M_Within = LF_Within * designSection.LineLoads(iLL).PxLoads(ProjectID) * (designSection.LineLoads(iLL).ZPositions(ProjectID) - RT_Z_Offset)

                            LL_Moment += M_Within

                            ProgressMessage.Add_ThreeParameterAdd(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60413) & iLL, TextDecoder.Decode("", 61209), TextDecoder.Decode("", 63600), "", "", TextDecoder.Decode("", 62488) & Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon) & ProjInfo.Pigment, "", "", TextDecoder.Decode("", 57845), Math.Round(designSection.LineLoads(iLL).ZPositions(ProjectID), BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 59903) & Math.Round(RT_Z_Offset, BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 61331), "", "", CStr(Math.Round(M_Within, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 60640))

                            ' A vertical load inside the block that is not negative enters
                            ' LL_VertMoment, the resisting moment, unfactored with arm |x − top
                            ' x|. Example: Pz 20 at distance 4 gives 80.
                            If designSection.LineLoads(iLL).PzLoads(ProjectID) >= BinaryResources.GetDouble(8) Then

                                M_Within = designSection.LineLoads(iLL).PzLoads(ProjectID) * Math.Abs(designSection.LineLoads(iLL).XPosition - Blank_RT.xp(BinaryResources.GetInt(1)))

                                ProgressMessage.Add_ThreeParameterMerge(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 57620) & iLL, TextDecoder.Decode("", 60116), "", "", "", TextDecoder.Decode("", 62488), Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon) & ProjInfo.Pigment & TextDecoder.Decode("", 61331), "", "", "", TextDecoder.Decode("", 62488) & Math.Round(designSection.LineLoads(iLL).XPosition, BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 58396) & Math.Round(Blank_RT.xp(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 61331), "", "", "", CStr(Math.Round(M_Within, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 57643))

                                LL_VertMoment += M_Within

                            Else

                                ' A negative vertical load is factored and added to LL_Moment
                                ' instead. Example: Pz −20, factor 1.5, distance 4 gives −120 on
                                ' the overturning side.
                                M_Within = LF_Within * designSection.LineLoads(iLL).PzLoads(ProjectID) * Math.Abs(designSection.LineLoads(iLL).XPosition - Blank_RT.xp(BinaryResources.GetInt(1)))

                                LL_Moment += LF_Within * designSection.LineLoads(iLL).PzLoads(ProjectID) * Math.Abs(designSection.LineLoads(iLL).XPosition - Blank_RT.xp(BinaryResources.GetInt(1)))

                                ProgressMessage.Add_ThreeParameterMerge(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 57620) & iLL, CStr(Math.Round(LF_Within, BinaryResources.GetInt(2))), "", "", "", TextDecoder.Decode("", 62488), Math.Round(designSection.LineLoads(iLL).PxLoads(ProjectID), dAng_ActiveZon) & ProjInfo.Pigment & TextDecoder.Decode("", 61331), "", "", "", TextDecoder.Decode("", 62488) & Math.Round(designSection.LineLoads(iLL).XPosition, BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 58396) & Math.Round(Blank_RT.xp(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)) & ProjInfo.Panel & TextDecoder.Decode("", 61331), "", "", "", CStr(Math.Round(M_Within, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 59923))

                            End If

                        End If

                    End If

                Next

                ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 62723), CStr(Math.Round(LL_Moment, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 60200))
                ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61853), CStr(Math.Round(LL_VertMoment, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 62227))

            End If

            ' Supports acting on the soil block
            Dim SupportList As New List(Of Integer)

            ' The support list is rebuilt with a different filter for supports acting on the soil
            ' block.
            IncludeSupportList.Clear()
            IncludeSupportList.Add(BinaryResources.GetInt(1))

            SupportList = designSection.ReturnSupportList(Wall_Index, IncludeSupportList, ProjectID, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, Wall_MSEside)

            Dim SupportH As Double
            Dim SupportV As Double
            Dim SupportM As Double

            ' SupportH, SupportV and SupportM start at the Double default. They grow only when
            ' more than GetInt(1) supports are returned.
            If SupportList IsNot Nothing AndAlso SupportList.Count > BinaryResources.GetInt(1) Then

                For Each iSup As Integer In SupportList

                    Dim Res_F As Double = MSE_SoilMassBlock_ResistingForce(designSection.Supports2(iSup), Blank_RT, WITH_EdgeRTBase, ProjectID, designSection, Wall_Index, MSE, Wall_MSEside, SoilLayers, LG, kRN, PD, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1))

                    ' The resisting force is split by the support angle: H = F·|cos|, V = F·sin.
                    ' Example: F 100 at 30° gives H 86.6 and V 50. Only H makes a moment, with arm
                    ' Elevation − RT_Z_Offset.
                    Dim Res_H As Double = Res_F * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(designSection.Supports2(iSup).Angle)))
                    Dim Res_V As Double = Res_F * Math.Sin(GeometryHelpers.ToRadians(designSection.Supports2(iSup).Angle))

                    ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61144) & iSup, CStr(Math.Round(Res_F, dAng_ActiveZon)), TextDecoder.Decode("", 60740))

                    ProgressMessage.Add_TwoParameterMultiply(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59802) & iSup, TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61144), TextDecoder.Decode("", 59885) & Math.Round(designSection.Supports2(iSup).Angle, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61331), "", CStr(Math.Round(Res_H, dAng_ActiveZon)), TextDecoder.Decode("", 60735))

                    ProgressMessage.Add_TwoParameterMultiply(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59833) & iSup, TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61144), TextDecoder.Decode("", 60285) & Math.Round(designSection.Supports2(iSup).Angle, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61331), "", CStr(Math.Round(Res_V, dAng_ActiveZon)), TextDecoder.Decode("", 63583))

                    SupportH += Res_H
                    SupportV += Res_V

                    Dim Res_M As Double = Res_H * (designSection.Supports2(iSup).Elevation - RT_Z_Offset)

                    ProgressMessage.Add_ThreeParameterMerge(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59316) & iSup, TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59802) & iSup, "", "", TextDecoder.Decode("", 62488), Math.Round(designSection.Supports2(iSup).Elevation, BinaryResources.GetInt(2)) & ProjInfo.Panel, "", "", TextDecoder.Decode("", 58396), Math.Round(RT_Z_Offset, BinaryResources.GetInt(2)) & ProjInfo.Panel, "", "", TextDecoder.Decode("", 61331), CStr(Math.Round(Res_M, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 61782))

                    SupportM += Res_M

                Next

            End If

            ' Horizontal support resistance reduces the net driving force used for the load
            ' inclination and the bearing call.
            TempHaz += -SupportH

            If SupportH <> BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60429), CStr(Math.Round(SupportH, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 57522))
                ProgressMessage.Add_TwoParameterSubtract(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60834), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 58816), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60429), CStr(Math.Round(TempHaz, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 60426))
            Else
                ProgressMessage.Add_SimpleEqual(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60868), CStr(Math.Round(TempHM, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 61056))
            End If

            Dim M_OD As Double
            Dim M_OV As Double

            ' Footing loads between the lines give a horizontal force, plus moments in M_OD and
            ' M_OV through ByRef. M_OV is added to the overturning moment and the force to
            ' TempHaz.
            Dim RT_Resisting_Force As Double = MSE_FootingLoadFxComponentsWithinAndMoment(Blank_RT, WITH_EdgeRTBase, designSection, ProjectID, PD.Footings, Wall_MSEside, MSE, PD, Solver, LG, Stage, kh_is_Zero, kh, designSection.Supports2(ReturnSupports(LastSupport)).BaseOffset, RT_Z_Offset, M_OD, M_OV)

            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61213), CStr(Math.Round(RT_Resisting_Force, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 59945))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 63169), CStr(Math.Round(RT_Resisting_Force, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 61530))
            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59098), CStr(Math.Round(RT_Resisting_Force, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 59255))

            ' Resisting moment
            Dim M_Resist As Double = Results42 + MyPhiQ + LL_VertMoment + Results44 + SupportM

            ProgressMessage.Add_FiveParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 62701), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 58448), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 60593), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61853), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61167), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59544), "", CStr(Math.Round(M_Resist, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 60847))

            ' Vertical force
            Dim V_Total As Double = Results41 + MyPhiA + EQ_Up + Results43

            ProgressMessage.Add_FourParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59556), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59500), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 60593), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 59454), "", TextDecoder.Decode("", 57928), TextDecoder.Decode("", 57901), TextDecoder.Decode("", 62916), "", CStr(Math.Round(M_Resist, dAng_ActiveZon)), V_Total & TextDecoder.Decode("", 60630))

            ' The overturning moment gains the line-load moment and the footing moment before the
            ' ratio and the resultant position are taken.
            TempHM += LL_Moment
            TempHM += M_OV

            ProgressMessage.Add_ThreeParameterAdd(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 62663), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60868), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 62723), "", TextDecoder.Decode("", 57928), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60307), "", CStr(Math.Round(TempHM, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 58240))

            TempHaz += RT_Resisting_Force

            If RT_Resisting_Force <> BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_TwoParameterSubtract(GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 60834), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60936), TextDecoder.Decode("", 60834), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61213), CStr(Math.Round(TempHaz, dAng_ActiveZon)), ProjInfo.Pigment & TextDecoder.Decode("", 63129))
            End If

            ' M_Net is the resisting moment minus the overturning moment. It drives the resultant
            ' position, the eccentricity and the effective width.
            Dim M_Net As Double = M_Resist - TempHM

            ' Overturning factor
            Dim FS_Overturn As Double = BinaryResources.GetDouble(88)

            If TempHM <> BinaryResources.GetDouble(8) Then
                ' FS_Overturn = |M_Resist|/|TempHM|; for example, 500/200 gives 2.5. When TempHM
                ' equals GetDouble(8) it keeps the default GetDouble(88). It is stored in
                ' FS_Result before any later exit, so the caller gets it even when no bearing
                ' ratio is returned.
                FS_Overturn = Math.Abs(M_Resist) / Math.Abs(TempHM)
                ProgressMessage.Add_FractionSimple(TextDecoder.Decode("", 59599), TextDecoder.Decode("", 62972), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59215), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 57631), CStr(Math.Round(FS_Overturn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61910))
            End If

            FS_Result = FS_Overturn

            ' X_Resultant is the resultant position, M_Net/V_Total; for example, 300/100 gives 3.
            ' A zero V_Total gives infinity or NaN. A negative result ends the check with
            ' GetDouble(8).
            Dim X_Resultant As Double = M_Net / V_Total

            ProgressMessage.Add_TwoParameterSubtract(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61416), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59215), GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 60179), TextDecoder.Decode("", 62663), CStr(Math.Round(M_Net, dAng_ActiveZon)), ProjInfo.Packaging & TextDecoder.Decode("", 57522))

            ProgressMessage.Add_FractionSimple(TextDecoder.Decode("", 57526), TextDecoder.Decode("", 61904), "", TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61416), "", "", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 59556), "", "", CStr(Math.Round(X_Resultant, BinaryResources.GetInt(2))), ProjInfo.Panel & TextDecoder.Decode("", 63722))

            If X_Resultant < BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 59318))
                Return BinaryResources.GetDouble(8)
            End If

            ' Y_mso and Y_max hold the smaller and larger x of the base line's end points. Width_B
            ' and Ey are both recomputed from them.
            Dim Y_mso As Double = Math.Min(WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), WITH_EdgeRTBase.xp(WITH_EdgeRTBase.np))

            Dim Y_max As Double = Math.Max(WITH_EdgeRTBase.xp(BinaryResources.GetInt(1)), WITH_EdgeRTBase.xp(WITH_EdgeRTBase.np))

            Width_B = Math.Abs(Y_max - Y_mso)

            Dim QB, GB, BF As Double

            ' Computes the base stress QB and writes BF ByRef. The result is checked for a
            ' nonpositive value and is the divisor of the returned ratio.
            QB = WallStressCalculator.Calc_RT_Wall_BaseStressesOnRTLine(ProjectID, WITH_EdgeRTBase, Wall_MSEside, TempHM, M_Resist, V_Total, Y_mso, Y_max, BF, Width_B, ProgressMessage, designSection.ProjectInfo)

            ' GB is GetDouble(17) times the sum of the base end x values. It is passed to
            ' RT_Line_BearingCapacity_qU together with Ey.
            GB = BinaryResources.GetDouble(17) * (Y_max + Y_mso)

            ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 57526), TextDecoder.Decode("", 60579), CStr(Math.Round(GB, BinaryResources.GetInt(2))), ProjInfo.Panel & TextDecoder.Decode("", 58148))

            Dim Ey As Double = Math.Abs(Y_max - Y_mso)

            ProgressMessage.Add_TwoParameterAdd(TextDecoder.Decode("", 60369), TextDecoder.Decode("", 58200), TextDecoder.Decode("", 62950), TextDecoder.Decode("", 57850), TextDecoder.Decode("", 62950), TextDecoder.Decode("", 60095), CStr(Math.Round(Ey, BinaryResources.GetInt(2))), ProjInfo.Panel & TextDecoder.Decode("", 59503))

            ' A nonpositive base stress ends the check with GetDouble(88), the same value
            ' FS_Overturn keeps when there is no overturning moment.
            If QB <= BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 58538))
                Return BinaryResources.GetDouble(88)
            End If

            Dim BearingBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            CountryLookup.Project3D.Borings(designSection.BoringIndex).CopyTo(BearingBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

            Dim V_Base As Double = V_Total

            ' Load eccentricity and effective width
            Dim e_Load As Double = Ey / BinaryResources.GetDouble(11) - M_Net / V_Base

            ProgressMessage.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60932), TextDecoder.Decode("", 60128), TextDecoder.Decode("", 61095), TextDecoder.Decode("", 58200), TextDecoder.Decode("", 58396), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 61416), TextDecoder.Decode("", 59550), TextDecoder.Decode("", 60466), CStr(Math.Round(e_Load, BinaryResources.GetInt(2))), ProjInfo.Panel & TextDecoder.Decode("", 57612))

            Dim B_Eff As Double = Ey - BinaryResources.GetDouble(11) * e_Load

            ProgressMessage.Add_TwoParameterSubtract(TextDecoder.Decode("", 60369), TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60369), TextDecoder.Decode("", 58200), TextDecoder.Decode("", 60790), TextDecoder.Decode("", 60128), CStr(Math.Round(B_Eff, BinaryResources.GetInt(2))), ProjInfo.Panel & TextDecoder.Decode("", 59897))

            ' A nonpositive effective width ends the check with GetDouble(8).
            If B_Eff <= BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_SimpleText(TextDecoder.Decode("", 61472))
                Return BinaryResources.GetDouble(8)
            End If

            Dim Load_Inclination As Double

            If V_Base <> BinaryResources.GetDouble(8) Then
                ' The load inclination is Atan(|TempHaz/V_Base|), scaled by
                ' GetDouble(90)/GetDouble(10). It is only reported here; TempHaz and V_Base
                ' themselves go to the bearing call.
                Load_Inclination = Math.Atan(Math.Abs(TempHaz / V_Base)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                ProgressMessage.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText, TextDecoder.Decode("", 59897), TextDecoder.Decode("", 59665), "", "", GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 57901), TextDecoder.Decode("", 61248), TextDecoder.Decode("", 59550), TextDecoder.Decode("", 63610), CStr(Math.Round(Load_Inclination, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63567))
            Else
                Load_Inclination = BinaryResources.GetDouble(8)
                ProgressMessage.Add_SimpleEqual(GeometryHelpers.CaptionText, TextDecoder.Decode("", 59897), TextDecoder.Decode("", 58472), TextDecoder.Decode("", 58630))
            End If

            Dim X_Edge As Double

            ' X_Edge is offset by GetDouble(241) from the surface on the other side: past the
            ' first right-surface point when checking the left side, before the last left-surface
            ' point when checking the right side.
            If Wall_MSEside <= BinaryResources.GetInt(1) Then
                X_Edge = MSE.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(241)
            Else
                X_Edge = MSE.LeftSurface(MSE.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X - BinaryResources.GetDouble(241)
            End If

            ' Ultimate bearing capacity
            Dim Q_Ult As Double = CDbl(RT_Line_BearingCapacity_qU(ProjectID, GB, Ey, RT_Z_Offset, X_Edge, designSection.MyWall(Wall_Index), WITH_EdgeRTBase, BinaryResources.GetDouble(8), MSE, Options, SoilLayers, BearingBoring, LG, designSection, designSection.UseCustomLineMode, B_Eff, BinaryResources.GetDouble(8), TempHaz, V_Base, ProgressMessage, PD))

            ' When F_BearingMSE differs from GetDouble(9), Q_Ult is divided by F_Bearing, floored
            ' at GetDouble(9).
            If LG.Cases(BinaryResources.GetInt(1)).F_BearingMSE <> BinaryResources.GetDouble(9) Then

                Dim Bearing_Used As Double = Math.Max(LG.Cases(BinaryResources.GetInt(1)).F_Bearing, BinaryResources.GetDouble(9))

                Q_Ult *= BinaryResources.GetDouble(9) / Bearing_Used

                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 59599), TextDecoder.Decode("", 61061), CStr(Math.Round(Bearing_Used, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57557))

                ProgressMessage.Add_FractionSimple(TextDecoder.Decode("", 57889), TextDecoder.Decode("", 60496), "", TextDecoder.Decode("", 57889), TextDecoder.Decode("", 60496), "", "", TextDecoder.Decode("", 59599), TextDecoder.Decode("", 60311), "", "", CStr(Math.Round(Q_Ult, ProjInfo.Style + BinaryResources.GetInt(0))), ProjInfo.Grade)

            End If

            ' Every call that reaches this point appends ProjectID and both RT-lines to the solver
            ' lists; nothing here removes earlier entries.
            Solver.IndexListCt.Add(ProjectID)
            Solver.SoilListCu.Add(Blank_RT)
            Solver.SoilListCv.Add(WITH_EdgeRTBase)

            ' A NaN capacity returns GetDouble(8). When both Q_Ult and QB exceed GetDouble(8) the
            ' ratio is returned; for example, 600/200 gives 3. Any other case returns
            ' GetDouble(8).
            If Double.IsNaN(Q_Ult) Then
                Return BinaryResources.GetDouble(8)
            ElseIf Q_Ult > BinaryResources.GetDouble(8) And QB > BinaryResources.GetDouble(8) Then
                ProgressMessage.Add_FractionSimple(TextDecoder.Decode("", 59599), TextDecoder.Decode("", 59833), "", TextDecoder.Decode("", 57889), TextDecoder.Decode("", 60496), "", "", TextDecoder.Decode("", 57889), TextDecoder.Decode("", 58072), "", "", CStr(Math.Round(Q_Ult / QB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62508))
                Return Q_Ult / QB
            Else
                ProgressMessage.Add_SimpleEqual(TextDecoder.Decode("", 59599), TextDecoder.Decode("", 59833), TextDecoder.Decode("", 58472), TextDecoder.Decode("", 57868))
                Return BinaryResources.GetDouble(8)
            End If

        End Function


    End Class

End Module
