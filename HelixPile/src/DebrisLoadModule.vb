Partial Module DebrisLoadModule
    Partial Class Context
#Region "Flood Pressures"
        'this sub will the pressure on a wall with flooding, will not address the interior of the structure (see other subs for that)
        Public Shared Sub CalculateFloodPressuresOnWallSide(ByRef StageSoeRet As SummaryTableBuilder.DesignSection, ByRef SoeIndexST As Integer, ByRef SoeIndexSL As Integer, ByRef SoilStageSoe As WallAnalysis.WallSolver, ByRef SoilCodeCaseRet As SoilCodeDefaults.SoilCodeCase, ByRef RetWall() As WallDesign.Wall, ByVal IsErosionLoading As Boolean, ByVal MultiForWaterLoading As Double, ByVal AddEllateral As Boolean, ByVal IsWallImpactCalc As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            ' ELt and GroundSurface are set only when VesselSoe is -1 or 1. Otherwise both keep
            ' the Double default of 0. The test ELt <= GroundSurface then holds, and the sub does
            ' nothing.
            Dim ELt As Double
            Dim GroundSurface As Double
            Dim DebrisImpactLoading() As Double
            Dim WritingPhase As String
            Dim UB As Double
            ' FloodPress holds a flow velocity for each solver node, not a pressure. DragPress
            ' holds the drag pressure that WaterDragPressure returns from that velocity. Both
            ' arrays line up index for index with SoilStageSoe.RES.EL.
            Dim FloodPress() As Double, DragPress() As Double
            Dim FloodWaterVelocity As Double
            Dim VelFb As Double
            Dim CdTarget As Double
            Dim CdElCheck As Double
            Dim CheckDebisDamning As Double
            Dim CehdVelocity As Double
            Dim DebrisImpactLoadingVeloctiy() As Double
            Dim LDebrisDamning As Double
            Dim ClosureFactor As Double
            Dim WaterDamningWaterHeight As Double
            Dim CedRectLinear As Double
            Dim ELfloodHeight As Double
            ' The coastal flag of the stage's flood settings chooses which flood wall factor
            ' SoilCodeCaseRet returns.
            Dim WriteElLeft As Boolean = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.IsCoastal()
            Dim vFloodFactor As Double = SoilCodeCaseRet.ReturnFloodWallFactor(WriteElLeft, True)
            ' In erosion loading, the code factor is scaled by the resource constant at index 9
            ' divided by MultiForWaterLoading. A zero multiplier would make the factor infinite.
            If IsErosionLoading Then
                vFloodFactor *= BinaryResources.GetDouble(9) / MultiForWaterLoading
            End If
            ' This runs after the erosion scaling. For wall impact runs, it replaces the factor
            ' with the resource constant at index 9, so any erosion scaling is discarded.
            If IsWallImpactCalc Then
                vFloodFactor = BinaryResources.GetDouble(9)
            End If
            ' WallX is the horizontal position at which the left and right water elevations are
            ' read in GetLeftRightWaterElev.
            Dim WallX As Double = StageSoeRet.Walls(SoeIndexSL).MyWall.X
            ' VesselSoe picks the side that gets the flood: -1 for left, 1 for right. It starts at
            ' -1, so a WallSideMode outside 0 to 2 falls back to the left side.
            Dim VesselSoe As Integer = -1
            ' Mode 0 follows the stage's DR_Side, and a DR_Side of 0 is mapped to the left side.
            ' Mode 1 forces the left side and mode 2 forces the right side.
            Select Case StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.WallSideMode
                Case 0
                    VesselSoe = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).DR_Side
                    If StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).DR_Side = 0 Then
                        VesselSoe = -1
                    End If
                Case 1
                    VesselSoe = -1
                Case 2
                    VesselSoe = 1
            End Select
            ' For a tie-rod wall, the water elevations are read at the smallest tie-rod node X
            ' instead of the wall's own X.
            If StageSoeRet.Walls(SoeIndexSL).MyWall.UseRT_Wall Then
                WallX = GeometryHelpers.Array_FindMin(StageSoeRet.Walls(SoeIndexSL).TieRods.NodeX)
            End If
            Dim ELWaterLeft As Double, ELWaterRight As Double
            StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).GetLeftRightWaterElev(ELWaterLeft, ELWaterRight, WallX)
            ' The flooded side supplies both the water elevation and the ground surface. These two
            ' values bound every elevation band used below.
            Select Case VesselSoe
                Case -1
                    ELt = ELWaterLeft
                    GroundSurface = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).GetSurfaceELleft()
                Case 1
                    ELt = ELWaterRight
                    GroundSurface = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).GetSurfaceELright()
            End Select
            ' Flood loads are built only when the water stands above the ground on the chosen
            ' side. Water at or below grade leaves every load array of the solver untouched.
            If Not (ELt <= GroundSurface) Then
                ' The flood depth is water elevation minus ground. For example, ELt 105.0 and
                ' ground 100.0 give 5.0. This depth drives the maximum velocity, the drag
                ' coefficient of mode 1 and the vessel impact check.
                ELfloodHeight = ELt - GroundSurface

                ' These lines write a header with the wall index and stage name to the report.
                ' They then record the water elevation, the ground elevation and their difference,
                ' each rounded to the digit count held in integer resource 2.
                MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade3 & CStr(SoeIndexSL) & My.ResourcesString.CalcFloodForceOnWallBelowGrade4 & StageSoeRet.Walls(0).Stages(SoeIndexST).Name)
                MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade8, System.Math.Round(ELt, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan)
                MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade9, System.Math.Round(GroundSurface, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan)
                MyXML.Add_TwoParameterSubtract(My.ResourcesString.CalcFloodForceOnWallBelowGrade12, My.ResourcesString.CalcFloodForceOnWallBelowGrade13, My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade8, My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade9, System.Math.Round(ELfloodHeight, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan)
                ' VelFb is the largest flood velocity for this depth. It becomes the velocity at
                ' the water surface in the interpolation below.
                VelFb = GetFloodVelocityMax(StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings, ELfloodHeight, StageSoeRet.ProjectInfo, MyXML)
                ' Every per-node array is sized to the solver's elevation array. Nodes outside the
                ' flooded band keep 0, so they add nothing to the loads summed later.
                UB = SoilStageSoe.RES.EL.GetUpperBound(0)
                ReDim FloodPress(UB)
                ReDim DragPress(UB)
                ' CdTarget is the velocity at grade. Mode 0 keeps it equal to VelFb, giving a
                ' uniform profile. Mode 1 uses a fixed resource value. Mode 2 takes a percentage
                ' of VelFb.
                CdTarget = VelFb
                WritingPhase = StageSoeRet.ProjectInfo.pan & My.ResourcesString.CalcFloodForceOnWallBelowGrade10
                Select Case StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.WaterVelocityDistribution
                    Case 0
                        MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade11, My.ResourcesString.CalcFloodForceOnWallBelowGrade18, System.Math.Round(CdTarget, BinaryResources.GetInt(2)), WritingPhase & My.ResourcesString.CalcFloodForceOnWallBelowGrade1)
                    Case 1
                        CdTarget = BinaryResources.GetDouble(8)
                        MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade11, My.ResourcesString.CalcFloodForceOnWallBelowGrade18, My.ResourcesString.CalcFloodForceOnWallBelowGrade15, My.ResourcesString.CalcFloodForceOnWallBelowGrade16)
                    Case 2
                        ' VbasePercent times VelFb is divided by the resource constant at index
                        ' 88. The scaled value becomes the velocity at the base of the water
                        ' column.
                        CdTarget = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.VbasePercent * VelFb / BinaryResources.GetDouble(88)
                        MyXML.Add_TwoParameterMultiply(My.ResourcesString.CalcFloodForceOnWallBelowGrade11, My.ResourcesString.CalcFloodForceOnWallBelowGrade18, CStr(System.Math.Round(StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.VbasePercent, BinaryResources.GetInt(2))) & My.ResourcesString.CalcFloodForceOnWallBelowGrade17, "", My.ResourcesString.CalcFloodForceOnWallBelowGrade11, My.ResourcesString.CalcFloodForceOnWallBelowGrade14, System.Math.Round(CdTarget, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade19)
                End Select
                ' Both coefficients start from the resource constant at index 11. A
                ' DragCoefficientMode with no matching case, such as 2, keeps this default in
                ' CedRectLinear.
                CedRectLinear = BinaryResources.GetDouble(11)
                CdElCheck = BinaryResources.GetDouble(11)

                ' The fourth argument to every WaterDragPressure call below is taken from the
                ' height of the project's first water entry.
                FloodWaterVelocity = StageSoeRet.Water(0).Height
                ' Mode 1 derives the coefficient from a structure length and the flood depth. Mode
                ' 0 takes the user's coefficient from the flood settings.
                Select Case StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DragCoefficientMode
                    Case 1
                        ' The length starts at the resource constant at index 86. ShapeType 1 uses
                        ' Depth2. ShapeType 2 uses MyWall(0).X scaled by resource 11. ShapeType 3
                        ' uses Depth2 scaled by resource 11.
                        Dim Length As Double = BinaryResources.GetDouble(86)
                        Select Case StageSoeRet.ShapeType
                            Case 1
                                Length = StageSoeRet.Depth2
                            Case 2
                                Length = BinaryResources.GetDouble(11) * StageSoeRet.MyWall(0).X
                            Case 3
                                Length = BinaryResources.GetDouble(11) * StageSoeRet.Depth2
                        End Select
                        ' The length and flood depth pass to DragCoefficientRectlinearStructures.
                        ' The result replaces the default before the report line shows it.
                        CedRectLinear = DragCoefficientRectlinearStructures(Length, ELfloodHeight)
                        MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade2, My.ResourcesString.CalcFloodForceOnWallBelowGrade12, System.Math.Round(CedRectLinear, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade20)
                    Case 0
                        CedRectLinear = StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DragCoefficient
                        MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade2, My.ResourcesString.CalcFloodForceOnWallBelowGrade12, System.Math.Round(CedRectLinear, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade6)
                    Case 2
                End Select
                ' When the mode equals the integer resource at index 3, the drag coefficient
                ' varies by node and is held in an array. In every other mode, the single value
                ' CedRectLinear serves every node.
                If StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DragCoefficientMode = BinaryResources.GetInt(3) Then
                    ReDim DebrisImpactLoadingVeloctiy(UB)
                    MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade2, My.ResourcesString.CalcFloodForceOnWallBelowGrade5, System.Math.Round(CdElCheck, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade21)

                    ' Every node is first filled with CdElCheck. Nodes in the flooded band are
                    ' then given the coefficient for the wall type, so nodes outside the band keep
                    ' the default.
                    GeometryHelpers.ArraySetVal(DebrisImpactLoadingVeloctiy, CdElCheck)
                    For SoeIndexElevation As Integer = 0 To UB
                        If SoilStageSoe.RES.EL(SoeIndexElevation) <= ELt And SoilStageSoe.RES.EL(SoeIndexElevation) >= GroundSurface Then
                            DebrisImpactLoadingVeloctiy(SoeIndexElevation) = GetDragCoefficientWallType(RetWall(StageSoeRet.Walls(SoeIndexSL).MyWall.MyWallIndex), StageSoeRet.ProjectInfo, False)
                        End If
                    Next
                    ' When UseElPass is set, flooded nodes above the value compared against here
                    ' go back to CdElCheck. The wall-type coefficient then stays only on the lower
                    ' part of the band.
                    If StageSoeRet.Walls(SoeIndexSL).MyWall.UseElPass Then
                        For SoeIndexElevation As Integer = 0 To UB
                            If SoilStageSoe.RES.EL(SoeIndexElevation) <= ELt And SoilStageSoe.RES.EL(SoeIndexElevation) >= GroundSurface Then
                                If SoilStageSoe.RES.EL(SoeIndexElevation) > CDbl(StageSoeRet.Walls(SoeIndexSL).MyWall.UseElPass) Then DebrisImpactLoadingVeloctiy(SoeIndexElevation) = CdElCheck
                            End If
                        Next
                    End If
                    ' The band test includes both ends. A node exactly at ground or at the water
                    ' surface is loaded. Each node's velocity comes from the line between
                    ' (GroundSurface, CdTarget) and (ELt, VelFb), evaluated at the node elevation.
                    For SoeIndexElevation As Integer = 0 To UB
                        If SoilStageSoe.RES.EL(SoeIndexElevation) <= ELt And SoilStageSoe.RES.EL(SoeIndexElevation) >= GroundSurface Then
                            FloodPress(SoeIndexElevation) = GeometryHelpers.Find_VALinBetweenX(SoilStageSoe.RES.EL(SoeIndexElevation), GroundSurface, CdTarget, ELt, VelFb)
                            DragPress(SoeIndexElevation) = WaterDragPressure(StageSoeRet.ProjectInfo, FloodPress(SoeIndexElevation), DebrisImpactLoadingVeloctiy(SoeIndexElevation), FloodWaterVelocity, MyXML, SoilStageSoe.RES.EL(SoeIndexElevation))
                        End If
                    Next
                Else
                    ' This loop is the same as the one above, except that every node uses the
                    ' single coefficient CedRectLinear.
                    For SoeIndexElevation As Integer = 0 To UB
                        If SoilStageSoe.RES.EL(SoeIndexElevation) <= ELt And SoilStageSoe.RES.EL(SoeIndexElevation) >= GroundSurface Then
                            FloodPress(SoeIndexElevation) = GeometryHelpers.Find_VALinBetweenX(SoilStageSoe.RES.EL(SoeIndexElevation), GroundSurface, CdTarget, ELt, VelFb)
                            DragPress(SoeIndexElevation) = WaterDragPressure(StageSoeRet.ProjectInfo, FloodPress(SoeIndexElevation), CedRectLinear, FloodWaterVelocity, MyXML, SoilStageSoe.RES.EL(SoeIndexElevation))
                        End If
                    Next
                End If
                'debirs damning
                LDebrisDamning = ReturnClearDistance(RetWall(StageSoeRet.Walls(SoeIndexSL).MyWall.MyWallIndex))
                ' The debris array is allocated before the clear-distance test. The load sums
                ' below read it at every flooded node even when no debris load is computed, and
                ' then every entry stays 0.
                ReDim DebrisImpactLoading(UB)
                ' The debris term is scaled by the same factor as the drag term.
                CheckDebisDamning = vFloodFactor
                ' A debris load applies only when the clear distance returned for the wall exceeds
                ' the resource constant at index 8.
                If LDebrisDamning > BinaryResources.GetDouble(8) Then
                    MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade22, My.ResourcesString.CalcFloodForceOnWallBelowGrade23, System.Math.Round(LDebrisDamning, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan & My.ResourcesString.CalcFloodForceOnWallBelowGrade24)
                    ' The closure ratio comes from the clear distance. It multiplies the debris
                    ' drag pressure below.
                    ClosureFactor = Ccx_DebrisDamningClosureRatio(LDebrisDamning, StageSoeRet.ProjectInfo, MyXML)
                    ' WaterDamningWaterHeight is the bottom of the debris band. It defaults to the
                    ' ground, so the whole flooded depth carries debris load.
                    WaterDamningWaterHeight = GroundSurface
                    Select Case StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DebrisDamningHeightMode
                        Case 1
                            ' In mode 1, the band hangs down from the water surface by the user's
                            ' debris height, and is then clamped so it never starts below ground.
                            ' For example, ELt 105 and height 2 give a bottom of 103. A height of
                            ' 8 gives 97, which is clamped to ground 100.
                            WaterDamningWaterHeight = ELt - StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DebrisHeightUser
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade25, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DebrisHeightUser, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan & My.ResourcesString.CalcFloodForceOnWallBelowGrade27)
                            WaterDamningWaterHeight = Math.Max(WaterDamningWaterHeight, GroundSurface)
                            MyXML.Add_TwoParameterSubtract(My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade8, My.ResourcesString.CalcFloodForceOnWallBelowGrade25, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(WaterDamningWaterHeight, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan & My.ResourcesString.CalcFloodForceOnWallBelowGrade28)
                        Case Else
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade7, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(WaterDamningWaterHeight, BinaryResources.GetInt(2)), StageSoeRet.ProjectInfo.pan & My.ResourcesString.CalcFloodForceOnWallBelowGrade29)
                    End Select
                    ' The debris drag uses its own coefficient from resource 11, independent of
                    ' the mode chosen for the wall drag.
                    CehdVelocity = BinaryResources.GetDouble(11)
                    For SoeIndexElevation As Integer = 0 To UB
                        If SoilStageSoe.RES.EL(SoeIndexElevation) <= ELt And SoilStageSoe.RES.EL(SoeIndexElevation) >= WaterDamningWaterHeight Then
                            ' The debris load is the drag pressure at the node's velocity, times
                            ' ClosureFactor and the clear distance, divided by the wall's S. This
                            ' spreads the blocked load over the wall spacing. For example, 2.0 ×
                            ' 0.5 × 4.0 / 2.0 gives 2.0.
                            DebrisImpactLoading(SoeIndexElevation) = WaterDragPressure(StageSoeRet.ProjectInfo, FloodPress(SoeIndexElevation), CehdVelocity, FloodWaterVelocity, MyXML, SoilStageSoe.RES.EL(SoeIndexElevation)) * ClosureFactor * LDebrisDamning / RetWall(StageSoeRet.Walls(SoeIndexSL).MyWall.MyWallIndex).S
                            ' Each loaded node gets one fraction line in the report, with its
                            ' rounded elevation. The result is rounded to one more digit than
                            ' ProjectInfo.ai.
                            MyXML.Add_FractionTwoByOne(My.ResourcesString.CalcFloodForceOnWallBelowGrade30, My.ResourcesString.CalcFloodForceOnWallBelowGrade31 & CStr(System.Math.Round(SoilStageSoe.RES.EL(SoeIndexElevation), BinaryResources.GetInt(2))), My.ResourcesString.CalcFloodForceOnWallBelowGrade30, My.ResourcesString.CalcFloodForceOnWallBelowGrade32 & CStr(System.Math.Round(SoilStageSoe.RES.EL(SoeIndexElevation), BinaryResources.GetInt(2))), "", My.ResourcesString.CalcFloodForceOnWallBelowGrade34, My.ResourcesString.CalcFloodForceOnWallBelowGrade33, "", My.ResourcesString.CalcFloodForceOnWallBelowGrade35, My.ResourcesString.CalcFloodForceOnWallBelowGrade36, "", System.Math.Round(DebrisImpactLoading(SoeIndexElevation), StageSoeRet.ProjectInfo.ai + 1), StageSoeRet.ProjectInfo.c & My.ResourcesString.CalcFloodForceOnWallBelowGrade38)
                        End If
                    Next
                End If
                ' With AddEllateral, the flood load is added onto WaveLoad for the left side or
                ' LoadZ for the right side, keeping what earlier calls put there. Without it, the
                ' flood load overwrites WaveAa or SeismicAb at the flooded nodes.
                If AddEllateral Then
                    ' Inside this block, VesselSoe is always -1 or 1, because any other value
                    ' leaves ELt and GroundSurface at 0 and fails the depth test above.
                    Select Case VesselSoe
                        Case -1
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade37)
                            MyXML.Add_TwoParameterAdd(My.ResourcesString.CalcFloodForceOnWallBelowGrade39, My.ResourcesString.CalcFloodForceOnWallBelowGrade54, My.ResourcesString.CalcFloodForceOnWallBelowGrade40, My.ResourcesString.CalcFloodForceOnWallBelowGrade41, My.ResourcesString.CalcFloodForceOnWallBelowGrade42, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, My.ResourcesString.CalcFloodForceOnWallBelowGrade55, "")
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade43, "", System.Math.Round(vFloodFactor, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade36)
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade44, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(CheckDebisDamning, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade45)
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade46)
                            For index2 As Integer = 0 To UB
                                If SoilStageSoe.RES.EL(index2) <= ELt And SoilStageSoe.RES.EL(index2) >= GroundSurface Then
                                    ' The total at a node is drag times the flood factor plus
                                    ' debris times its factor. For example, drag 2.0, factor 1.5
                                    ' and debris 0.4 give 3.0 + 0.6 = 3.6. The += sums this onto
                                    ' earlier stages' or calls' loads.
                                    SoilStageSoe.WaveLoad(index2, SoeIndexST) += DragPress(index2) * vFloodFactor + DebrisImpactLoading(index2) * CheckDebisDamning
                                End If
                            Next
                        Case 1
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade47)
                            MyXML.Add_TwoParameterAdd(My.ResourcesString.CalcFloodForceOnWallBelowGrade39, My.ResourcesString.CalcFloodForceOnWallBelowGrade48, My.ResourcesString.CalcFloodForceOnWallBelowGrade40, My.ResourcesString.CalcFloodForceOnWallBelowGrade41, My.ResourcesString.CalcFloodForceOnWallBelowGrade42, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, My.ResourcesString.CalcFloodForceOnWallBelowGrade55, "")
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade43, "", System.Math.Round(vFloodFactor, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade36)
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade44, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(CheckDebisDamning, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade45)
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade46)
                            For index2 As Integer = 0 To UB
                                If SoilStageSoe.RES.EL(index2) <= ELt And SoilStageSoe.RES.EL(index2) >= GroundSurface Then
                                    ' This adds onto LoadZ for the right-hand flooded side. The
                                    ' left side uses WaveLoad, so the two sides never mix in one
                                    ' array.
                                    SoilStageSoe.LoadZ(index2, SoeIndexST) += DragPress(index2) * vFloodFactor + DebrisImpactLoading(index2) * CheckDebisDamning
                                End If
                            Next
                    End Select
                Else
                    ' In this branch, each flooded node's previous value is replaced rather than
                    ' summed. Calling the sub twice gives the same result as calling it once.
                    Select Case VesselSoe
                        Case -1
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade49)
                            MyXML.Add_TwoParameterAdd(My.ResourcesString.CalcFloodForceOnWallBelowGrade39, My.ResourcesString.CalcFloodForceOnWallBelowGrade50, My.ResourcesString.CalcFloodForceOnWallBelowGrade56, My.ResourcesString.CalcFloodForceOnWallBelowGrade41, My.ResourcesString.CalcFloodForceOnWallBelowGrade42, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, My.ResourcesString.CalcFloodForceOnWallBelowGrade55, "")
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade43, "", System.Math.Round(vFloodFactor, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade36)
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade44, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(CheckDebisDamning, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade45)
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade46)
                            For index2 As Integer = 0 To UB
                                If SoilStageSoe.RES.EL(index2) <= ELt And SoilStageSoe.RES.EL(index2) >= GroundSurface Then
                                    ' Only nodes inside the flooded band are written. Nodes
                                    ' outside it keep whatever WaveAa held before this call.
                                    SoilStageSoe.WaveAa(index2, SoeIndexST) = DragPress(index2) * vFloodFactor + DebrisImpactLoading(index2) * CheckDebisDamning
                                End If
                            Next
                        Case 1
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade51)
                            MyXML.Add_TwoParameterAdd(My.ResourcesString.CalcFloodForceOnWallBelowGrade39, My.ResourcesString.CalcFloodForceOnWallBelowGrade52, My.ResourcesString.CalcFloodForceOnWallBelowGrade56, My.ResourcesString.CalcFloodForceOnWallBelowGrade41, My.ResourcesString.CalcFloodForceOnWallBelowGrade42, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, My.ResourcesString.CalcFloodForceOnWallBelowGrade55, "")
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade43, "", System.Math.Round(vFloodFactor, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade36)
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade43, "", System.Math.Round(vFloodFactor, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade53)
                            MyXML.Add_SimpleEqual(My.ResourcesString.CalcFloodForceOnWallBelowGrade44, My.ResourcesString.CalcFloodForceOnWallBelowGrade26, System.Math.Round(CheckDebisDamning, BinaryResources.GetInt(2)), My.ResourcesString.CalcFloodForceOnWallBelowGrade45)
                            MyXML.Add_SimpleText(My.ResourcesString.CalcFloodForceOnWallBelowGrade46)
                            For index2 As Integer = 0 To UB
                                If SoilStageSoe.RES.EL(index2) <= ELt And SoilStageSoe.RES.EL(index2) >= GroundSurface Then
                                    ' For the right side, the result goes into SeismicAb and
                                    ' replaces prior values at flooded nodes only.
                                    SoilStageSoe.SeismicAb(index2, SoeIndexST) = DragPress(index2) * vFloodFactor + DebrisImpactLoading(index2) * CheckDebisDamning
                                End If
                            Next
                    End Select
                End If
                ' The vessel impact adjustment runs only when an impact mode is selected and the
                ' flood depth exceeds resource 8. It receives the flooded side so it can load the
                ' same face.
                If StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings.DebrisImpactMode > 0 And ELfloodHeight > BinaryResources.GetDouble(8) Then
                    ' This call is given the stage's own MyXML rather than the MyXML parameter, so
                    ' its report lines go to the stage's report object.
                    AdjustVesselImpactLoad(StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).FloodSettings, ELfloodHeight, SoeIndexSL, StageSoeRet, SoeIndexST, VesselSoe, StageSoeRet.Walls(SoeIndexSL).Stages(SoeIndexST).MyXML)
                End If
            End If
        End Sub

#End Region
    End Class
End Module
