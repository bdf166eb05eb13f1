Partial Module SoilSpringSetup

    ''' <summary>
    ''' Runs a free-earth check on the cantilever wall for one load case. It places line loads and
    ''' total pressures, then integrates them into shear and moment. It looks for the node where the
    ''' moment returns to zero and derives a governing factor and force from the embedment ratio and
    ''' any enabled passive or rotation checks. Below that node it truncates shear and pressure,
    ''' sets EI, and computes slopes and deflections. It writes moment, shears, slope and deflection
    ''' into the solver results, then optionally adjusts displacements and caps shears below node
    ''' bb(wallIndex).
    ''' </summary>
    Public Sub Cantilever_FreeEarth(ByVal wallIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef boringData As BoringHelpers.Boring, ByVal side As Integer, ByVal stageIndex As Integer, ByRef eiMode As Integer, ByVal sectionIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef caseIndex As Integer, ByRef loadFlag As Boolean, ByRef loadValue As Double, ByRef loadText1 As String, ByRef loadText2 As String, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef wall As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel)

        Dim nodeCount As Integer = solver.NodeCount()
        ' Each array sized with nodeCount holds nodeCount + 1 elements, so every node loop runs 0
        ' To nodeCount.
        Dim pressureI(nodeCount) As Double
        Dim pressureJ(nodeCount) As Double

        Dim shearI(nodeCount) As Double
        Dim shearJ(nodeCount) As Double
        Dim moment(nodeCount) As Double
        Dim deflection(nodeCount) As Double
        Dim groundLevel As Double
        Dim lastIndex, zeroIndex As Integer
        Dim savedValue As Double

        Dim shearWork(nodeCount) As Double

        Dim deflectionWork(nodeCount) As Double
        Dim lineLoad(nodeCount) As Double
        Dim slope(nodeCount) As Double
        Dim useUndrained As Boolean
        Dim zeroAtToe As Boolean

        'calculates the overall factor of safety against onset of total or free earth pressure
        'on the embedded wall
        'determine overall safety factor against toe embedment
        If stage.UndrainedAnalysis = 2 Then
            useUndrained = True
        End If
        stage.cf = 0
        For n As Integer = 0 To nodeCount
            deflectionWork(n) = 0
            shearWork(n) = 0
        Next
        ' groundLevel is the lower of the last left-surface point and the first right-surface
        ' point, and ELpass can only lower it further. Example: left 5, right 3, ELpass 2 gives 2.
        lastIndex = stage.LeftSurface.GetUpperBound(0)
        Dim toe As Double = stage.LeftSurface(lastIndex).Y
        Dim yB As Double = stage.RightSurface(0).Y

        groundLevel = Math.Min(stage.LeftSurface(lastIndex).Y, stage.RightSurface(0).Y)
        If wall.UseElPass Then groundLevel = Math.Min(groundLevel, wall.ELpass)
        ' Place_LineLoadQ clears lineLoad before adding loads. The per-node loads must reach
        ' ShearLoadQl before the pressures are placed.
        Place_LineLoadQ(wallIndex, lineLoad, solver, stage, options, boringData, groundLevel, side, sectionIndex, section, codeSet, 0, loadFlag, loadValue, loadText1, loadText2)
        GeometryHelpers.Array_TransferSingleRowToDoubleArray(lineLoad, solver.ShearLoadQl, wallIndex)
        'place totals
        Dim undrainedPressure As Boolean
        If stage.UndrainedAnalysis = 2 Then
            undrainedPressure = True
        End If
        Dim useNetWater As Boolean = StageArrayUtils.UseNetWaterMethod(stage, codeSet.Cases(0))
        Dim waveLimit As Double = BinaryResources.GetDouble(9)
        Dim waveFactor As Double = codeSet.Cases(caseIndex).ReturnWaveFactorUnfavorable(stage.WaterData.UseInitialHead, stage.FloodSettings.IsCoastal())
        Dim floodFactorResisting As Double = BinaryResources.GetDouble(9)
        Dim floodFactor As Double = codeSet.Cases(caseIndex).ReturnFloodWallFactor(stage.FloodSettings.IsCoastal(), stage.WaterData.UseBoundaryCondition)

        floodFactorResisting = codeSet.Cases(caseIndex).ReturnFloodWallFactorResisting(stage.FloodSettings.IsCoastal(), stage.WaterData.UseBoundaryCondition)
        ' waveLimit is capped by the unfavourable wave factor.
        waveLimit = Math.Min(waveFactor, waveLimit)

        ' The trailing -1 selects the base pressure path, unless undrainedPressure is True, in
        ' which case the total-stress path is used.
        Place_TotalPres(wallIndex, solver, pressureI, pressureJ, groundLevel, side, codeSet.Cases(caseIndex).F_WaterDR, codeSet.Cases(caseIndex).F_WaterRES, useNetWater, undrainedPressure, waveFactor, waveLimit, floodFactor, floodFactorResisting, -1)
        Pass_WL_ToWall(solver, wallIndex, pressureI, pressureJ)
        'place shears and moments
        Place_Shear(wallIndex, solver, shearI, shearJ, pressureI, pressureJ, lineLoad, shearWork, wall)

        ' The moment is built from the shears placed just above, so Place_Shear must run first.
        savedValue = Place_Moment(wallIndex, solver, moment, shearI, shearJ, pressureI, pressureJ, lineLoad, wall)

        ' zeroIndex is used as a node only when it is positive. A negative value triggers the toe
        ' test below, and 0 falls to the no-zero-moment branch.
        zeroIndex = I_ZeroMoment(wallIndex, solver.RES.bb(wallIndex), solver.NodeCount(), moment, side)

        'check if the point of zero moment is right at the toe
        Dim toeIndex As Integer
        ' This runs only when the left toe point and the first right-surface point share an
        ' elevation, no zero-moment node was found, and the toe lies above WallBottomActive. The
        ' search elevation is limited to WallTopActive.
        If toe = yB And zeroIndex < 0 And toe > stage.WallBottomActive Then
            toeIndex = WallDesign.Find_iAtEL(solver.RES.EL, Math.Min(toe, stage.WallTopActive))
            If side <= 0 Then
                ' On the non-positive side, a zero-moment point at the toe is assumed when the
                ' shear is negative just below the toe node and non-positive at it. The next node
                ' is then taken as zeroIndex.
                If shearI(toeIndex + 1) < 0 And shearI(toeIndex) <= 0 Then
                    zeroIndex = toeIndex + 1
                    zeroAtToe = True
                End If
            Else
                ' This mirrors the test above for a positive side: the shear must be positive
                ' below the toe node and non-negative at it.
                If shearI(toeIndex + 1) > 0 And shearI(toeIndex) >= 0 Then
                    zeroIndex = toeIndex + 1
                    zeroAtToe = True
                End If

            End If
        End If
        Dim passiveFactor, rotationFactor As Double
        Dim passiveForce As Double
        Dim rotationForce As Double
        ' governingFactor keeps its default 0 if no check assigns it. The no-zero-moment branch
        ' relies on this when neither check is enabled.
        Dim governingFactor As Double
        If zeroIndex > 0 Then
            ' Set_Value is given 0.0 for the range zeroIndex to the last node of moment.
            Set_Value(0.0, zeroIndex, solver.NodeCount(), moment)
            stage.bk = False
            'the cantilever reaches a zero moment
            Dim embedForce As Double = (solver.RES.EL(solver.RES.bb(wallIndex)) - solver.RES.EL(zeroIndex)) * BinaryResources.GetDouble(9)
            Dim heightRatio As Double
            If Not zeroAtToe Then
                If writeReport Then
                    report.Add_SimpleText("")
                    report.Add_SimpleText("2.1 - Safety Factor Against Toe Embedment for Wall " & wallIndex & " - " & wall.Name)

                    report.Add_SimpleEqual("Fr", "=", Math.Round(embedForce, 2), section.ProjectInfo.pan & "")
                End If

                Try
                    ' heightRatio is the full depth below bb divided by embedForce. Example: a
                    ' depth of 8 with embedForce 6 gives about 1.33. Any exception sets the ratio
                    ' to 0 and reports that it cannot be solved.
                    heightRatio = (solver.RES.EL(solver.RES.bb(wallIndex)) - solver.RES.EL(solver.NodeCount())) / embedForce
                    If writeReport Then
                        report.Add_SimpleEqual("h", "=", Math.Round(solver.RES.EL(solver.RES.bb(wallIndex)) - solver.RES.EL(solver.NodeCount()), 2), section.ProjectInfo.pan & "")
                        report.Add_TwoParameterFraction("Ec / Fr", "=", "Fr", "=", "0.50 * h3 + (Fr * h2)", "=", Math.Round(heightRatio, 2), "")
                    End If
                Catch ex As Exception
                    'can not solve
                    heightRatio = 0
                    If writeReport Then
                        report.Add_SimpleEqual("Ec / Fr", "=", "Unable To Solve", "")
                    End If
                End Try
            Else
                ' At the toe there is no embedment depth, so the force is 0 and the ratio takes a
                ' resource value instead.
                embedForce = 0
                heightRatio = BinaryResources.GetDouble(88)
            End If

            If stage.Use_FS_PAS Then
                'evaluate the FS against toe PASSIVE pressures
                Try

                    passiveFactor = Cant_FS_PAS(wallIndex, side, solver, lineLoad, 0.0, solver.NodeCount(), passiveForce, codeSet.Cases(caseIndex).F_WaterDR, codeSet.Cases(caseIndex).F_WaterRES, useNetWater, stage.br, stage.bs, writeReport, report, useUndrained, wall, section.ProjectInfo)

                Catch ex As Exception
                    ' Any exception from the passive check leaves its factor at 0, and that value
                    ' then governs in the minimum below.
                    passiveFactor = 0

                End Try
                ' At the toe, only the magnitude of the factor is used.
                If zeroAtToe Then passiveFactor = Math.Abs(passiveFactor)
            End If
            'evaluate the FS using a mobilized rotation about the toe
            If stage.Use_FS_ROT Then
                Try

                    rotationFactor = Cant_Toe_ROT(wallIndex, solver, stage, side, solver.NodeCount(), lineLoad, groundLevel, rotationForce, codeSet.Cases(caseIndex).F_WaterDR, codeSet.Cases(caseIndex).F_WaterRES, useNetWater, writeReport, report, useUndrained, wall, section.ProjectInfo)
                    ' The 2.2 header is written after Cant_Toe_ROT has run, so it follows any text
                    ' that call adds to the report.
                    If writeReport Then
                        report.Add_SimpleText("")
                        report.Add_SimpleText("2.2 - Mobilized Cantilever")
                    End If
                Catch ex As Exception
                    rotationFactor = 0
                End Try
                If zeroAtToe Then rotationFactor = Math.Abs(rotationFactor)
            End If

            Dim governingForce As Double
            'Get the most conservative
            governingFactor = heightRatio
            governingForce = embedForce
            If stage.Use_FS_PAS And stage.Use_FS_ROT Then
                governingFactor = Math.Min(governingFactor, passiveFactor)
                stage.bq = passiveFactor
                'force factor of safety
                governingForce = Math.Max(governingForce, passiveForce)
                governingFactor = Math.Min(governingFactor, rotationFactor)
                stage.bn = rotationFactor
                governingForce = Math.Max(governingForce, rotationForce)
            End If
            If stage.Use_FS_PAS And stage.Use_FS_ROT = False Then
                governingFactor = Math.Min(governingFactor, passiveFactor)
                stage.bq = passiveFactor
                governingForce = Math.Max(governingForce, passiveForce)
            End If
            If stage.Use_FS_PAS = False And stage.Use_FS_ROT Then
                governingFactor = Math.Min(governingFactor, rotationFactor)
                stage.bn = rotationFactor
                governingForce = Math.Max(governingForce, rotationForce)

            End If

            stage.bm = Math.Round(governingFactor, 2)
            stage.bl = Math.Round(governingForce, 3)

        Else
            ' With no zero-moment node, the height ratio is not part of the minimum, and bl is set
            ' to 999. If neither check is enabled, bm becomes 0.
            stage.bk = True
            stage.bl = 999
            If stage.Use_FS_PAS Then
                'evaluate the FS against toe PASSIVE pressures

                Try

                    passiveFactor = Cant_FS_PAS(wallIndex, side, solver, lineLoad, 0.0, solver.NodeCount(), passiveForce, codeSet.Cases(caseIndex).F_WaterDR, codeSet.Cases(caseIndex).F_WaterRES, useNetWater, stage.br, stage.bs, writeReport, report, useUndrained, wall, section.ProjectInfo)


                Catch ex As Exception
                    passiveFactor = 0

                End Try


            End If
            'evaluate the FS using a mobilized rotation about the toe
            If stage.Use_FS_ROT Then

                Try
                    rotationFactor = Cant_Toe_ROT(wallIndex, solver, stage, side, solver.NodeCount(), lineLoad, groundLevel, rotationForce, codeSet.Cases(caseIndex).F_WaterDR, codeSet.Cases(caseIndex).F_WaterRES, useNetWater, writeReport, report, useUndrained, wall, section.ProjectInfo)
                Catch ex As Exception
                    rotationFactor = 0
                End Try

            End If


            'Get the most conservative
            If stage.Use_FS_PAS And stage.Use_FS_ROT Then
                governingFactor = passiveFactor
                stage.bq = passiveFactor
                governingFactor = Math.Min(governingFactor, rotationFactor)
                stage.bn = rotationFactor
            End If
            If stage.Use_FS_PAS And stage.Use_FS_ROT = False Then
                governingFactor = passiveFactor
                stage.bq = passiveFactor
            End If
            If stage.Use_FS_PAS = False And stage.Use_FS_ROT Then
                governingFactor = rotationFactor
                stage.bn = rotationFactor

            End If

            stage.bm = Math.Round(governingFactor, 2)

            If writeReport Then
                report.Add_SimpleEqual("Ec / Fr", "", Math.Round(stage.bm, 2), "")
            End If
        End If

        If zeroIndex > 0 Then
            Set_Value(0.0, zeroIndex, solver.NodeCount(), shearJ)
            ' The shear at the zero-moment node is saved and restored around the overwrite, so
            ' that node keeps its own shearI.
            savedValue = shearI(zeroIndex)
            Set_Value(0.0, zeroIndex, solver.NodeCount(), shearI)
            shearI(zeroIndex) = savedValue
            ' Pressures are cleared only when at least two nodes lie below zeroIndex. pressureI at
            ' zeroIndex itself is kept.
            If zeroIndex + 1 < solver.NodeCount() Then
                pressureJ(zeroIndex) = 0

                For n As Integer = zeroIndex + 1 To solver.NodeCount()
                    pressureI(n) = 0
                    pressureJ(n) = 0

                Next
            End If
            ' When the zero-moment node sits directly below node bc(wallIndex), its shearI is
            ' zeroed as well.
            If (zeroIndex = 1 + solver.RES.bc(wallIndex)) Then shearI(zeroIndex) = 0

        End If

        Dim wallSection As WallDesign.Wall = CType(section.GetWallSection(sectionIndex, project), WallDesign.Wall)
        ' EI must be set from the truncated moments before the slope pass. The deflection pass
        ' then consumes those slopes, so this order is required.
        WallDesign.SetUpWallEI(solver, wallIndex, moment, eiMode, section, wallSection, section.Walls(sectionIndex).MyWall.UseRT_Wall, sectionIndex, project)
        Place_CantSlope(wallIndex, solver, slope, moment, shearI, shearJ, pressureI, pressureJ, lineLoad, section.ProjectInfo, wall)
        Place_CantDeflections(wallIndex, solver, deflection, deflectionWork, slope, moment, shearI, shearJ, pressureI, pressureJ, lineLoad, section.ProjectInfo, wall)
        ' Slopes are stored in SoilStressAn and deflections in DisplacementDx.
        For n As Integer = 0 To solver.NodeCount()
            solver.RES.Moment(n, wallIndex) = moment(n)
            solver.RES.ShearI(n, wallIndex) = shearI(n)
            solver.RES.ShearJ(n, wallIndex) = shearJ(n)


            solver.SoilStressAn(n, wallIndex) = slope(n)
            solver.DisplacementDx(n, wallIndex) = deflection(n)
        Next
        ' stage.bn is only refreshed when the rotation check ran. Otherwise this test reads
        ' whatever value bn already held.
        If stage.WedgeSettings.e AndAlso stage.bn >= BinaryResources.GetDouble(9) Then
            WallDesign.CALTRANS_AdjustCantileverWallDisplacements(stage, solver, side, wallIndex)


        End If
        'force the shear to the maximum value below the point of zero moment
        If stage.CalculationFlag AndAlso zeroIndex > 0 Then

            Dim maxShear As Double = 0
            ' The reference shear is the largest absolute shearJ from node 0 through bb(wallIndex)
            ' + 1, scaled by ShearCheckValue.
            For n As Integer = 0 To solver.RES.bb(wallIndex) + 1
                maxShear = Math.Max(maxShear, Math.Abs(shearJ(n)))
            Next
            maxShear = stage.ShearCheckValue * maxShear

            ' Only the stored results are capped; the local shear and moment arrays stay as they
            ' were. Example: a peak of 50 with ShearCheckValue 1.2 gives 60, so a stored shear of
            ' 75 becomes 60 on a positive side. On the other side, values are floored at -60.
            If side > 0 Then
                For n As Integer = solver.RES.bb(wallIndex) + 1 To solver.NodeCount()
                    solver.RES.ShearI(n, wallIndex) = Math.Min(solver.RES.ShearI(n, wallIndex), maxShear)
                    solver.RES.ShearJ(n, wallIndex) = Math.Min(solver.RES.ShearJ(n, wallIndex), maxShear)
                Next
            Else
                For n As Integer = solver.RES.bb(wallIndex) + 1 To solver.NodeCount()
                    solver.RES.ShearI(n, wallIndex) = Math.Max(solver.RES.ShearI(n, wallIndex), -maxShear)
                    solver.RES.ShearJ(n, wallIndex) = Math.Max(solver.RES.ShearJ(n, wallIndex), -maxShear)
                Next

            End If
        End If

    End Sub
End Module
