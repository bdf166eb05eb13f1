Partial Module SoilSpringSetup

    ''' <summary>
    ''' Adds the horizontal stresses that one surcharge causes along the solver's node column,
    ''' writing into solver arrays indexed by node and surchargeId. It first checks that the
    ''' surcharge applies (active, not on the wall, listed for activeIndex, ends not above the
    ''' ground surface), gets a load factor from FootingLoadFactors, and picks the left or right
    ''' wall edge. A field surface surcharge can be skipped, or added as a uniform stress on one
    ''' side of the edge elevation. Otherwise loadType chooses a SurchargeCalculations routine, an
    ''' EarthPressureCalculator routine, or node-by-node SH_StripLoad integration. The callers in
    ''' this module pass their index i (also used as temp.Stages(i)) as surchargeId, their loop
    ''' position j as surchargeNumber, CalcSectionNum as loadType and Soils.mElasticLoads as
    ''' distributionFactor.
    ''' </summary>
    Public Sub Calculate_StripSurcharge(ByVal surchargeId As Integer,
                                        ByRef solver As WallAnalysis.WallSolver,
                                        ByRef stage As StageListHelpers.StageSettings,
                                        ByVal activeIndex As Integer,
                                        ByRef section As SummaryTableBuilder.DesignSection,
                                        ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                        ByRef stageIndex As Integer,
                                        ByRef messagePrefix As String,
                                        ByRef soilIndex As Integer,
                                        ByRef bedrockFlag As Boolean,
                                        ByRef bedrockElevation As Double,
                                        ByVal scaleFieldSurcharge As Boolean,
                                        ByVal skipFieldSurface As Boolean,
                                        ByRef boundaryFlag As Boolean,
                                        ByRef showDetails As Boolean,
                                        ByRef report As FormulaFormatting.FractionBuilder,
                                        ByRef loadType As Integer,
                                        ByRef boring As BoringHelpers.Boring,
                                        ByRef layers As List(Of EarthPressure.SoilLayer2),
                                        ByRef wall As WallAnalysis.RetainingWall,
                                        ByRef surcharge As SurchargeCalculations.Surcharge,
                                        ByRef surchargeNumber As Integer,
                                        ByRef distributionFactor As Double,
                                        ByRef logFile As FileUtilities.LogFile,
                                        ByRef project As CountryLookup.ProjectModel)

        Dim edgeX As Double
        Dim edgeElevation As Double
        Dim sideFactor As Double
        Dim point As GraphDrawing2.DataPoint
        Dim boundIndex As Integer
        Dim nodeIndex As Integer
        Dim side As Integer = -1
        Dim stressAu As Double
        Dim stressAv As Double
        Dim isSurface As Boolean
        ' nodePressure is reassigned before each SH_StripLoad call, so this starting value only
        ' matters if no node is processed.
        Dim nodePressure As Double = BinaryResources.GetDouble(103)
        Dim surfaceElevation As Double
        Dim loadFactor As Double = BinaryResources.GetDouble(9)
        ' factor never falls below the resource floor GetDouble(8). With distributionFactor 0.6
        ' and a floor of 0.5 it stays 0.6; with distributionFactor 0.3 it becomes 0.5.
        Dim factor As Double = Math.Max(distributionFactor, BinaryResources.GetDouble(8))
        Dim appliedFactor As Double
        ' addedStress is only reassigned in the scaled field-surcharge path. Every other path
        ' writes this starting value to the closing log line.
        Dim addedStress As Double = BinaryResources.GetDouble(8)
        ' The local copy of boundaryFlag is what both the appliedFactor reset and every
        ' SH_StripLoad call read.
        Dim includeBoundary As Boolean = boundaryFlag
        Dim maxStageZ As Double
        Dim driveEarthFactor As Double = BinaryResources.GetDouble(9)
        Dim suffix As String
        Dim logPrefix As String = TextDecoder.Decode("", 63236)
        Dim stripX As Double

        ' An inactive surcharge skips all stress work and reaches only the closing log line.
        If surcharge.IsActive(surchargeId) Then

            ' maxStageZ is the higher of the two end Z values. The final branch only loads nodes
            ' whose elevation passes a test against it.
            maxStageZ = Math.Max(surcharge.GetZ(BinaryResources.GetInt(1), surchargeId), surcharge.GetZ(BinaryResources.GetInt(0), surchargeId))

            side = BinaryResources.GetInt(1)
            suffix = ""

            ' Surcharges flagged IsOnWall add nothing here. Only the closing log line runs for
            ' them.
            If Not surcharge.IsOnWall Then
                ' Exit Sub here, like the other early exits, also skips the closing log line, so a
                ' skipped surcharge leaves a report note but no log entry.
                If Not surcharge.ActiveIndices.Contains(activeIndex) Then
                    report.Add_SimpleText(TextDecoder.Decode("", 60463) & surchargeNumber & TextDecoder.Decode("", 58250) & surcharge.Name & TextDecoder.Decode("", 63140) & activeIndex)
                    Exit Sub
                End If

                ' Both ends' X, Z and stage values are reported, each rounded to GetInt(2)
                ' decimals.
                If showDetails Then
                    report.Add_SimpleText(TextDecoder.Decode("", 59491))
                    report.Add_SimpleText(TextDecoder.Decode("", 60022) & surchargeNumber & TextDecoder.Decode("", 58250) & surcharge.Name)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58748), TextDecoder.Decode("", 59534), Math.Round(surcharge.GetX(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), project.GeneralInfo.pan)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58748), TextDecoder.Decode("", 58592), Math.Round(surcharge.GetX(BinaryResources.GetInt(0)), BinaryResources.GetInt(2)), project.GeneralInfo.pan)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61449), TextDecoder.Decode("", 59534), Math.Round(surcharge.GetZ(BinaryResources.GetInt(1), surchargeId), BinaryResources.GetInt(2)), project.GeneralInfo.pan)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61449), TextDecoder.Decode("", 58592), Math.Round(surcharge.GetZ(BinaryResources.GetInt(0), surchargeId), BinaryResources.GetInt(2)), project.GeneralInfo.pan)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 60858), Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(1), surchargeId), BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 57541))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 59600), Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(0), surchargeId), BinaryResources.GetInt(2)), project.GeneralInfo.pan & TextDecoder.Decode("", 63155))
                End If

                ' The returned loadFactor multiplies every stress added below: addedStress in the
                ' field path and stressAu and stressAv in the final branch.
                loadFactor = FootingLoadFactors.LoadFactor_StripSurcharge(surchargeId, surcharge, surchargeNumber, section, stage, codeSet, stageIndex, suffix, soilIndex, bedrockFlag, bedrockElevation, logPrefix, showDetails, report)
                appliedFactor = factor

                ' messagePrefix is ByRef, and the callers pass their AtStratum variable. Each
                ' processed surcharge therefore appends its suffix to the caller's string, so it
                ' grows across the loop.
                messagePrefix = messagePrefix & suffix

                If logFile IsNot Nothing Then
                    logFile.WriteMSG(logPrefix & suffix)
                End If

                If logFile IsNot Nothing Then
                    logFile.WriteMSG(logPrefix & TextDecoder.Decode("", 59638) & loadFactor)
                End If

                If showDetails Then
                    report.Add_SimpleEqual(TextDecoder.Decode("", 60515), TextDecoder.Decode("", 61244) & surchargeNumber, Math.Round(loadFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60195))
                End If

                If surcharge.ActiveIndices.Contains(activeIndex) Then
                    ' For a surcharge not flagged IsSurface, each end is compared with the ground
                    ' surface at that end's X. One end above the surface plus the tolerance
                    ' GetDouble(241) drops the whole surcharge. With the surface at 12.0 and an
                    ' end at 12.5, it is dropped whenever the tolerance is below 0.5.
                    If Not surcharge.IsSurface Then
                        surfaceElevation = SurfaceCalculations.Y_Surface(surchargeId, surcharge.GetX(BinaryResources.GetInt(1)), stage, wall, project, CBool(BinaryResources.GetInt(1)))

                        If surcharge.GetZ(BinaryResources.GetInt(1), surchargeId) > surfaceElevation + BinaryResources.GetDouble(241) Then
                            If showDetails Then
                                report.Add_SimpleText(TextDecoder.Decode("", 62194) & Math.Round(surfaceElevation, BinaryResources.GetInt(2)) & project.GeneralInfo.pan & TextDecoder.Decode("", 63464))
                            End If
                            Exit Sub
                        End If
                    End If

                    ' This is the same test as above, applied to the other end's X and Z.
                    If Not surcharge.IsSurface Then
                        surfaceElevation = SurfaceCalculations.Y_Surface(surchargeId, surcharge.GetX(BinaryResources.GetInt(0)), stage, wall, project, CBool(BinaryResources.GetInt(1)))

                        If surcharge.GetZ(BinaryResources.GetInt(0), surchargeId) > surfaceElevation + BinaryResources.GetDouble(241) Then
                            If showDetails Then
                                report.Add_SimpleText(TextDecoder.Decode("", 62194) & Math.Round(surfaceElevation, BinaryResources.GetInt(2)) & project.GeneralInfo.pan & TextDecoder.Decode("", 63464))
                            End If
                            Exit Sub
                        End If
                    End If

                    ' Only this end's X chooses the side. At or before solver.RES.x gives the left
                    ' edge. At or beyond RES.x plus WallWidth scaled by GetDouble(234) gives the
                    ' right edge, with edgeX one wall width further on.
                    stripX = surcharge.GetX(BinaryResources.GetInt(1))
                    If stripX <= solver.RES.x Then
                        edgeX = solver.RES.x
                        ' The left edge elevation comes from the last point of LeftSurface, found
                        ' through GetUpperBound.
                        boundIndex = stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                        edgeElevation = stage.LeftSurface(boundIndex).Y
                        sideFactor = BinaryResources.GetDouble(9)
                        side = -1
                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 58881))
                        End If
                    ElseIf stripX >= solver.RES.x + wall.WallWidth() * BinaryResources.GetDouble(234) Then
                        edgeX = solver.RES.x + wall.WallWidth()
                        boundIndex = BinaryResources.GetInt(1)
                        ' The right edge elevation comes from the RightSurface point at index
                        ' GetInt(1).
                        edgeElevation = stage.RightSurface(BinaryResources.GetInt(1)).Y
                        sideFactor = BinaryResources.GetDouble(9)
                        side = BinaryResources.GetInt(0)
                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 62429))
                        End If
                    End If

                    ' Every node evaluation shares this X. Only point.Y changes inside the node
                    ' loop below.
                    point.X = edgeX

                    ' A surcharge that is both a field surcharge and a surface surcharge is
                    ' dropped entirely when skipFieldSurface is set. This test comes before the
                    ' scaling test, so it wins when both flags are set.
                    If (surcharge.IsFieldSurcharge And surcharge.IsSurface) AndAlso skipFieldSurface Then
                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 60641))
                        End If
                        Exit Sub
                    End If

                    ' In this path the surcharge becomes one uniform stress added to nodes on one
                    ' side of edgeElevation. It then ends with Exit Sub, bypassing the loadType
                    ' methods and the closing log.
                    If scaleFieldSurcharge AndAlso (surcharge.IsFieldSurcharge And surcharge.IsSurface) Then
                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 61386))
                        End If

                        ' The divisor is reset here, so a code-set value only applies when the
                        ' test below passes.
                        driveEarthFactor = BinaryResources.GetDouble(9)

                        ' F_DriveEarth from the code case becomes the divisor only when loadFactor
                        ' differs from GetDouble(8) and F_DriveEarth differs from the default
                        ' GetDouble(9). Example: stage value 20, loadFactor 1.35 and F_DriveEarth
                        ' 1.35 give addedStress 20.
                        If loadFactor <> BinaryResources.GetDouble(8) AndAlso codeSet.Cases(BinaryResources.GetInt(1)).F_DriveEarth <> BinaryResources.GetDouble(9) Then
                            driveEarthFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_DriveEarth

                            If showDetails Then
                                report.Add_SimpleText(TextDecoder.Decode("", 60394))
                                report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60515), TextDecoder.Decode("", 58740), TextDecoder.Decode("", 60515), TextDecoder.Decode("", 61244) & surchargeNumber, "", TextDecoder.Decode("", 60515), TextDecoder.Decode("", 62727), "", Math.Round(loadFactor / driveEarthFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62631), Math.Round(loadFactor, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(driveEarthFactor, BinaryResources.GetInt(2)))
                            End If
                        End If

                        ' The left side takes its stage value from end GetInt(0) and adds it to
                        ' AtRestV and AtRestT. The right side takes end GetInt(1) and adds to
                        ' ResultsRa and AtRestU.
                        If side = -1 Then
                            addedStress = surcharge.GetStageZ(BinaryResources.GetInt(0), surchargeId) * loadFactor / driveEarthFactor
                            If showDetails Then
                                If driveEarthFactor <> BinaryResources.GetDouble(9) Then
                                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 62474), TextDecoder.Decode("", 60515), TextDecoder.Decode("", 58740), Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(0), surchargeId), BinaryResources.GetInt(2)), "", Math.Round(addedStress, BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 58112))
                                Else
                                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 62474), TextDecoder.Decode("", 60515), TextDecoder.Decode("", 61244) & surchargeNumber, Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(0), surchargeId), BinaryResources.GetInt(2)), "", Math.Round(addedStress, BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 58112))
                                End If
                            End If

                            ' A positive stress goes to nodes at or below the edge elevation, and
                            ' a negative one to nodes above it. A value equal to GetDouble(8)
                            ' matches neither test and adds nothing.
                            If addedStress > BinaryResources.GetDouble(8) Then
                                If showDetails Then
                                    report.Add_SimpleEqual(TextDecoder.Decode("", 60127), TextDecoder.Decode("", 60659), Math.Round(edgeElevation, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59491))
                                End If

                                For nodeIndex = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                                    If solver.RES.EL(nodeIndex) <= edgeElevation Then
                                        solver.AtRestV(nodeIndex, surchargeId) += addedStress
                                        solver.AtRestT(nodeIndex, surchargeId) += addedStress
                                    End If
                                Next nodeIndex

                            ElseIf addedStress < BinaryResources.GetDouble(8) Then
                                For nodeIndex = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                                    If showDetails Then
                                        report.Add_SimpleEqual(TextDecoder.Decode("", 57633), TextDecoder.Decode("", 60659), Math.Round(edgeElevation, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59491))
                                    End If
                                    If solver.RES.EL(nodeIndex) > edgeElevation Then
                                        solver.AtRestV(nodeIndex, surchargeId) += addedStress
                                        solver.AtRestT(nodeIndex, surchargeId) += addedStress
                                    End If
                                Next nodeIndex
                            End If
                        ElseIf side = BinaryResources.GetInt(0) Then
                            addedStress = surcharge.GetStageZ(BinaryResources.GetInt(1), surchargeId) * loadFactor / driveEarthFactor
                            If showDetails Then
                                If driveEarthFactor <> BinaryResources.GetDouble(9) Then
                                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 62474), TextDecoder.Decode("", 60515), TextDecoder.Decode("", 58740), Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(1), surchargeId), BinaryResources.GetInt(2)), "", Math.Round(addedStress, BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 58112))
                                Else
                                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 62474), TextDecoder.Decode("", 60515), TextDecoder.Decode("", 61244) & surchargeNumber, Math.Round(surcharge.GetStageZ(BinaryResources.GetInt(1), surchargeId), BinaryResources.GetInt(2)), "", Math.Round(addedStress, BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 58112))
                                End If
                            End If

                            ' On the right side the same sign rule chooses the nodes, but the
                            ' stress goes into different arrays.
                            If addedStress > BinaryResources.GetDouble(8) Then
                                If showDetails Then
                                    report.Add_SimpleEqual(TextDecoder.Decode("", 57740), TextDecoder.Decode("", 60659), Math.Round(edgeElevation, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59491))
                                End If

                                For nodeIndex = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                                    If solver.RES.EL(nodeIndex) <= edgeElevation Then
                                        solver.ResultsRa(nodeIndex, surchargeId) += addedStress
                                        solver.AtRestU(nodeIndex, surchargeId) += addedStress
                                    End If
                                Next nodeIndex

                            ElseIf addedStress < BinaryResources.GetDouble(8) Then
                                If showDetails Then
                                    report.Add_SimpleEqual(TextDecoder.Decode("", 57740), TextDecoder.Decode("", 60659), Math.Round(edgeElevation, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59491))
                                End If
                                For nodeIndex = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                                    If solver.RES.EL(nodeIndex) > edgeElevation Then
                                        solver.ResultsRa(nodeIndex, surchargeId) += addedStress
                                        solver.AtRestU(nodeIndex, surchargeId) += addedStress
                                    End If
                                Next nodeIndex
                            End If
                        End If

                        Exit Sub
                    End If

                    ' The chosen branch depends on loadType. The first branch needs loadType to
                    ' pass both comparisons. The values GetInt(17) and GetInt(18) select the two
                    ' routines after it, and everything else falls to the node-by-node
                    ' integration.
                    If loadType > BinaryResources.GetInt(1) And If(loadType > BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then
                        ' The reducePhi and reduceModulus flags start from resource-derived
                        ' Booleans and are overridden for specific loadType values. The later
                        ' overrides win over the earlier ones.
                        Dim reducePhi As Boolean = CBool(BinaryResources.GetInt(0))
                        Dim reduceModulus As Boolean = CBool(BinaryResources.GetInt(1))
                        If loadType = BinaryResources.GetInt(3) Or loadType = BinaryResources.GetInt(2) Then
                            reducePhi = CBool(BinaryResources.GetInt(1))
                        End If
                        If loadType = BinaryResources.GetInt(15) Then
                            reduceModulus = CBool(BinaryResources.GetInt(0))
                            reducePhi = CBool(BinaryResources.GetInt(0))
                        End If

                        If showDetails Then
                            If reducePhi Then
                                report.Add_SimpleText(TextDecoder.Decode("", 57711))
                            Else
                                report.Add_SimpleText(TextDecoder.Decode("", 57453))
                            End If
                        End If

                        Dim useDefaultVertical As Boolean = CBool(BinaryResources.GetInt(1))
                        If loadType = BinaryResources.GetInt(2) Then
                            useDefaultVertical = CBool(BinaryResources.GetInt(0))
                        End If
                        If loadType = BinaryResources.GetInt(16) Then
                            reducePhi = CBool(BinaryResources.GetInt(1))
                        End If

                        ' This call takes STRIP_BETA from stage GetInt(1) of section wall
                        ' GetInt(1), together with the flags set above and loadFactor.
                        SurchargeCalculations.StripSurcharges_ApplyFromVerticalStressAndKa(surcharge, solver, stage, section, surchargeId, section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).STRIP_BETA, loadFactor, reducePhi, useDefaultVertical, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), reduceModulus, layers, boring, loadType, wall, project)

                    ElseIf loadType = BinaryResources.GetInt(17) Then

                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 62461))
                        End If

                        EarthPressureModule.EarthPressureCalculator.CalculateStripSurcharge(surcharge, surchargeId, soilIndex, stage, solver, section, codeSet, stageIndex, bedrockFlag, bedrockElevation, loadFactor, wall, project)

                    ElseIf loadType = BinaryResources.GetInt(18) Then

                        If showDetails Then
                            report.Add_SimpleText(TextDecoder.Decode("", 58203))
                        End If
                        ' This calls the same routine as the first branch, but its flags and the
                        ' default-vertical argument are fixed resource values instead of being
                        ' chosen by loadType.
                        SurchargeCalculations.StripSurcharges_ApplyFromVerticalStressAndKa(surcharge, solver, stage, section, surchargeId, section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).STRIP_BETA, loadFactor, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(3), SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), layers, boring, loadType, wall, project)
                    Else
                        isSurface = surcharge.IsSurface

                        ' A surface surcharge with the boundary flag set replaces appliedFactor
                        ' with GetDouble(9) instead of the distribution factor.
                        If surcharge.IsSurface And includeBoundary Then
                            appliedFactor = BinaryResources.GetDouble(9)
                            If showDetails Then
                                report.Add_SimpleText(TextDecoder.Decode("", 61999))
                                report.Add_SimpleEqual(TextDecoder.Decode("", 60631), TextDecoder.Decode("", 58788), factor, TextDecoder.Decode("", 61088))
                            End If
                        End If

                        If showDetails Then
                            If appliedFactor <> BinaryResources.GetDouble(9) Then
                                report.Add_SimpleEqual(TextDecoder.Decode("", 60631), TextDecoder.Decode("", 58788), factor, TextDecoder.Decode("", 58085))
                            End If
                            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 57759), TextDecoder.Decode("", 60231), TextDecoder.Decode("", 60515), "", TextDecoder.Decode("", 57759), TextDecoder.Decode("", 58788), Math.Round(loadFactor * factor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63171))
                        End If

                        ' maxStress and maxElevation only drive the summary report line.
                        ' maxElevation keeps the first node's elevation if no node qualifies.
                        Dim maxStress As Double = BinaryResources.GetDouble(8)
                        Dim maxElevation As Double = solver.RES.EL(BinaryResources.GetInt(1))

                        For nodeIndex = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                            point.Y = solver.RES.EL(nodeIndex)
                            ' Each elevation test becomes 1 or 0 and is compared with GetInt(1).
                            ' Whether a node is loaded therefore depends on that value and on
                            ' edgeElevation and maxStageZ together.
                            If (If(Not (solver.RES.EL(nodeIndex) <= edgeElevation), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (solver.RES.EL(nodeIndex) <= maxStageZ), 1, 0) = BinaryResources.GetInt(1)) Then
                                nodePressure = solver.PressureAu(nodeIndex)
                                ' SH_StripLoad is called twice per node with the same point,
                                ' differing only in nodePressure (PressureAu, then PressureAv).
                                ' Each result is scaled by sideFactor × loadFactor ×
                                ' appliedFactor. Example: a result of 4 with factors 1, 1.5 and
                                ' 0.8 gives 4.8.
                                stressAu = sideFactor * SH_StripLoad(surcharge, surchargeId, point, nodePressure, isSurface, stage, wall, section, includeBoundary, surcharge.CutOffAboveElevation, project, BinaryResources.GetInt(1)) * loadFactor * appliedFactor

                                nodePressure = solver.PressureAv(nodeIndex)
                                stressAv = sideFactor * SH_StripLoad(surcharge, surchargeId, point, nodePressure, isSurface, stage, wall, section, includeBoundary, surcharge.CutOffAboveElevation, project, BinaryResources.GetInt(1)) * loadFactor * appliedFactor

                                ' The peak is taken over the absolute values of both components,
                                ' so a large negative stress can set it.
                                If Math.Max(Math.Abs(stressAv), Math.Abs(stressAu)) > maxStress Then
                                    maxStress = Math.Max(Math.Abs(stressAv), Math.Abs(stressAu))
                                    maxElevation = solver.RES.EL(nodeIndex)
                                End If

                                ' The stresses are accumulated, not assigned. Every surcharge
                                ' passed with the same surchargeId adds into the same SurchargeK
                                ' and SurchargeL column.
                                solver.SurchargeK(nodeIndex, surchargeId) = solver.SurchargeK(nodeIndex, surchargeId) + stressAu
                                solver.SurchargeL(nodeIndex, surchargeId) = solver.SurchargeL(nodeIndex, surchargeId) + stressAv
                            End If
                        Next nodeIndex

                        ' The peak stress and its elevation are reported only when details are on
                        ' and the peak exceeds GetDouble(8).
                        If showDetails AndAlso maxStress > BinaryResources.GetDouble(8) Then
                            report.Add_SimpleText(TextDecoder.Decode("", 62687) & surchargeNumber & TextDecoder.Decode("", 59545) & surcharge.Name & TextDecoder.Decode("", 58364))
                            report.Add_SimpleEqual(TextDecoder.Decode("", 59491), TextDecoder.Decode("", 62234) & surchargeNumber & TextDecoder.Decode("", 58214) & Math.Round(maxElevation, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62522), Math.Round(maxStress, BinaryResources.GetInt(2)), project.GeneralInfo.c & TextDecoder.Decode("", 60552))
                        End If
                    End If
                End If
            End If
        End If

        ' This log line runs only when no Exit Sub was taken. It records the last point.X and
        ' point.Y assigned (point.Y is the last node in the loop) and the current addedStress.
        If logFile IsNot Nothing Then
            logFile.WriteMSG(logPrefix & TextDecoder.Decode("", 61729) & surchargeNumber & TextDecoder.Decode("", 59723) & point.X & TextDecoder.Decode("", 57475) & surchargeNumber & TextDecoder.Decode("", 59723) & point.Y & TextDecoder.Decode("", 62254) & surchargeNumber & TextDecoder.Decode("", 61745) & addedStress & TextDecoder.Decode("", 61602))
        End If
    End Sub

End Module
