Partial Friend Module SlopeStability2

  Partial Public Class SlopeAnalysis

#Region "NEW Slope Stability Methodology with exact center definition or using a wedge"

    ''' <summary>
    ''' Runs a grid search over circular slip surfaces for stage iD. Each grid center, radius and
    ''' active and passive sweep angle is analyzed by AnalyzeSlopeStabilityCase. CS keeps the lowest
    ''' factor of safety found at each center. The overall critical case is copied into minCS, and
    ''' its nail and reinforcement forces are written to myRESULT. lDR_SIDE becomes this instance's
    ''' DR_Side.
    ''' </summary>
    Public Sub AnalyzeSlopeStabilityCircularIteration(ByRef iD As Integer,
                                                         ByRef myRESULT As SummaryTableBuilder.DesignSection,
                                                         ByRef p_XY_Dir As SoilCodeDefaults.SoilCodeSet,
                                                         ByRef lDR_SIDE As Integer,
                                                         ByRef myBoring As BoringHelpers.Boring,
                                                         ByRef lSweepLines As List(Of EarthPressure.SoilLayer2),
                                                         ByRef lSlope As SlopeSearchSettings,
                                                         ByRef iR As Integer,
                                                         ByRef CS(,) As SlipPoint, ByRef minCS As SlopeAnalysis,
                                                         ByRef tbox As TextBox,
                                                         ByRef iT As Integer, ByRef doPrintAll As Boolean,
                                                         ByRef xRef() As Double, ByRef yRef() As Double,
                                                         ByRef doSimpleFS As Boolean, ByRef BL_Tol As Double, ByRef BL_FT As Double,
                                                         ByRef lCase As FileUtilities.LogFile, ByRef mySL As Boolean, ByRef WP As CountryLookup.ProjectModel)
      '
      '        This approach involves using exact coordinate of center of rotation or a grid of centers
      '        it divides each direction of the slope in subdivisions
      '
      Dim iStop As Integer
      Dim R1, R2 As Double '______________________________________________________ R minimum and R maximum
      Dim tmpCN, caseResult As Boolean
      Dim alpha_sweepActEnd As Double
      Dim ialX, jalY, imR, iZ, iPts, pPts As Integer
      Dim myString As String
      Dim x1, x2, y1, y2, angle123, dist12 As Double
      ' lcrFs starts at BinaryResources.GetDouble(320) and tracks the lowest factor of safety over
      ' the whole search. tmpXMost does the same for one center at a time.
      Dim lcrFs As Double = BinaryResources.GetDouble(320)
      Dim tmpXMost As Double = BinaryResources.GetDouble(320)
      Dim tmpX, X, Y, R, dalX, dalY, dR_STEP As Double
      Dim sLine As New SurfaceLineModule.SurfaceLine
      Dim A_act As Double = lSlope.A_act
      Dim A_pas As Double = lSlope.PassiveArea
      Dim caseFlag As Boolean
      Dim alpha_sweepAct, alpha_sweepPas As Double
      Dim imD, inA, nSweep_Act, nSweep_Pas, iCCR_Max, ptCount As Integer

      ' The center search method decides whether the grid is placed relative to the wall or from
      ' exact coordinates, and whether only one center is used.
      Dim doUseExactCoord As Boolean = SlopeReturnUseExactCoord(lSlope.CenterSearchMethod, True)
      Dim doUseSingleCenterRad As Boolean = SlopeReturnUseSingleCenterRad(lSlope.CenterSearchMethod, False)
      '
      DR_Side = lDR_SIDE
      iZ = lSlope.XSteps
      iPts = lSlope.YSteps
      pPts = lSlope.RadiusCount
      ' In the relative grid, the corners are offset from the wall's X and Top. The step vectors
      ' come from the corner-to-corner distance and its direction, adjusted by the rotation,
      ' divided by the step counts.
      If Not doUseExactCoord Then
        x1 = myRESULT.Walls(iR).MyWall.X + lSlope.LeftX
        x2 = myRESULT.Walls(iR).MyWall.X + lSlope.RightX
        y1 = myRESULT.Walls(iR).MyWall.Top + lSlope.TopY
        y2 = myRESULT.Walls(iR).MyWall.Top + lSlope.BottomY
        'calculate the angle of the left to right line
        angle123 = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)
        angle123 = angle123 - BinaryResources.GetDouble(14) + lSlope.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        dist12 = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)

        dalX = dist12 * Math.Sin(angle123)
        dalY = -dist12 * Math.Cos(angle123)
        dalX /= lSlope.XSteps
        dalY /= lSlope.YSteps
      Else
        ' The exact grid starts at CenterX, CenterY and spans DeltaX, DeltaZ. For example, CenterX
        ' 10, DeltaX 6 and XSteps 3 give dalX 2 and centers at X 10, 12, 14 and 16, since the
        ' loops run 0 To XSteps inclusive.
        x1 = lSlope.CenterX
        x2 = x1 + lSlope.DeltaX
        y1 = lSlope.CenterY
        y2 = y1 + lSlope.DeltaZ

        dalX = (x2 - x1) / lSlope.XSteps
        dalY = (y2 - y1) / lSlope.YSteps
      End If

      Dim lDir4 As New GraphDrawing2.DataPoint, lDir5 As New GraphDrawing2.DataPoint, lDirTHETA As New GraphDrawing2.DataPoint
      lDir4.X = lSlope.BlockPointStart.X
      lDir4.Y = lSlope.BlockPointStart.Y
      lDir5.X = lSlope.BlockPointEnd.X
      lDir5.Y = lSlope.BlockPointEnd.Y
      ' CS is sized before a single-center run sets iZ and iPts to 0, so in that case only its
      ' first cell is used.
      ReDim CS(iZ, iPts)
      Dim iPt As New SlipPoint

      ' slope rotation meant for wedge systems at any angle and for circular systems to make sure that the sliding system does not miss a vertical plane
      Dim da_rotated As Double = lSlope.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

      'Floor: used for Sweep Analysis
      alpha_sweepAct = A_act
      alpha_sweepActEnd = alpha_sweepActEnd
      nSweep_Act = 0
      myString = ""
      If lSlope.IncludeAct Then myString = vbCrLf & "(*) Sweeping for Active Failure Plane."
      ' The active sweep runs from A_act minus Sweep_Act to A_act plus Sweep_Act. For example,
      ' A_act 45, Sweep_Act 5 and Sweep_ActN 4 give 40, 42.5, 45, 47.5 and 50.
      If lSlope.Sweep_ActUse Then
        nSweep_Act = lSlope.Sweep_ActN
        'starting alpha
        alpha_sweepAct = A_act - lSlope.Sweep_Act
        alpha_sweepActEnd = A_act + lSlope.Sweep_Act
      End If
      'Ceiling
      alpha_sweepPas = A_pas
      nSweep_Pas = 0
      ' The passive sweep is built the same way from PassiveArea and Sweep_Pas.
      If lSlope.Sweep_PasUse Then
        nSweep_Pas = lSlope.Sweep_PasN
        alpha_sweepPas = A_pas - lSlope.Sweep_Pas
      End If
      If lSlope.IncludePas Then myString &= vbCrLf & "(*) Sweeping for Passive Failure Plane."
      Me.StatusText = myString

      ' co is cleared before the search and set again by the first case that gives a result.
      myRESULT.Walls(0).Stages(iD).co = False
      lcrFs = BinaryResources.GetDouble(320)
      If doUseSingleCenterRad Then
        iZ = 0
        iPts = 0
      End If
      ' A single radius makes the radius loop run exactly once.
      If lSlope.UseSingleRadius Then pPts = 0

      ' Storing intermediate surfaces needs one slot per analyzed case: the product of all loop
      ' counts minus one, matching the ptCount increments. For example, 3 × 3 centers, 4 radii and
      ' no sweeps give 36 slots, indices 0 to 35.
      If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then
        'Floor: used for Sweep Analysis
        iCCR_Max = (iZ + 1) * (iPts + 1) * (pPts + 1) * (nSweep_Act + 1) * (nSweep_Pas + 1) - 1
        ReDim myRESULT.Walls(0).Stages(iD).SurfaceLines(iCCR_Max)
      End If

      ptCount = -1

      For ialX = 0 To iZ
        For jalY = 0 To iPts
          ' Centers lie on a grid rotated by da_rotated. With no rotation this reduces to X = x1 +
          ' ialX × dalX and Y = y1 + jalY × dalY.
          X = x1 + dalX * ialX * Math.Cos(da_rotated) + dalY * jalY * Math.Sin(da_rotated)
          Y = y1 + jalY * dalY * Math.Cos(da_rotated) - dalX * ialX * Math.Sin(da_rotated)

          ' The radius range comes from one of four sources. These are the distances to two given
          ' radius points, start and finish rules tied to the wall, exact start and finish radii,
          ' or a single radius with step BinaryResources.GetDouble(8).
          If lSlope.UseRadiiPoints Then
            R1 = Math.Sqrt((lSlope.RPstart.X - X) ^ 2 + (lSlope.RPstart.Y - Y) ^ 2)
            R2 = Math.Sqrt((lSlope.RPfinish.X - X) ^ 2 + (lSlope.RPfinish.Y - Y) ^ 2)
            dR_STEP = (R2 - R1) / lSlope.RadiusCount
          ElseIf lSlope.UseSingleRadius = False And lSlope.UseExactRadius = False Then
            ' R_StartType 0 measures from the center to a point Rs_FromBot below the wall's Top
            ' minus L. Type 1 measures to a point Rs_FromSub below stage iD's elevation entry in
            ' RES.EL. Both points are taken at the wall's X.
            Select Case lSlope.R_StartType
              Case 0
                R1 = Math.Sqrt((X - myRESULT.Walls(iR).MyWall.X) ^ 2 + (Y - (myRESULT.Walls(iR).MyWall.Top - myRESULT.Walls(iR).MyWall.L - lSlope.Rs_FromBot)) ^ 2)
              Case 1
                R1 = Math.Sqrt((X - myRESULT.Walls(iR).MyWall.X) ^ 2 + (Y - (myRESULT.Walls(iR).Settings.RES.EL(myRESULT.Walls(iR).Settings.RES.bb(iD)) - lSlope.Rs_FromSub)) ^ 2)
            End Select
            ' R_FinType 0 reaches the project bottom and 2 reaches FinishRadiusEL, both at the
            ' wall's X. Type 1 simply adds Rf_StrP to the start radius.
            Select Case lSlope.R_FinType
              Case 0
                R2 = Math.Sqrt((X - myRESULT.Walls(iR).MyWall.X) ^ 2 + (Y - myRESULT.ProjectInfo.Bottom) ^ 2)
              Case 1
                R2 = R1 + lSlope.Rf_StrP
              Case 2
                R2 = Math.Sqrt((X - myRESULT.Walls(iR).MyWall.X) ^ 2 + (Y - lSlope.FinishRadiusEL) ^ 2)
            End Select
            ' For example, R1 8, R2 14 and RadiusCount 3 give radii 8, 10, 12 and 14.
            dR_STEP = (R2 - R1) / lSlope.RadiusCount
          ElseIf lSlope.UseExactRadius Then
            R1 = lSlope.R_Start
            R2 = lSlope.FinishRadius
            dR_STEP = (R2 - R1) / lSlope.RadiusCount
          Else
            R1 = lSlope.rSingle
            dR_STEP = BinaryResources.GetDouble(8)
          End If

          CS(ialX, jalY).X = X
          CS(ialX, jalY).Y = Y
          CS(ialX, jalY).IsSelected = False
          ' The bound is reset for each center, so Offset records that center's own lowest factor
          ' of safety.
          tmpXMost = BinaryResources.GetDouble(320)
          For imR = 0 To pPts
            R = R1 + dR_STEP * imR
            For imD = 0 To nSweep_Act
              ' The angle is recomputed only when sweeping with at least one step; otherwise A_act
              ' keeps its current value.
              If lSlope.Sweep_ActUse And nSweep_Act > 0 Then A_act = alpha_sweepAct + 2 * lSlope.Sweep_Act * imD / nSweep_Act
              For inA = 0 To nSweep_Pas
                If lSlope.Sweep_PasUse And nSweep_Pas > 0 Then A_pas = alpha_sweepPas + 2 * lSlope.Sweep_Pas * inA / nSweep_Pas

                ' Each stored surface is named by its center and radius; its points are filled
                ' from the slices only when the case gives a result.
                If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then
                  ptCount += 1
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount) = New SurfaceLineModule.SurfaceLine
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).ResetPropertyNamesIndexST(0)
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property1(0) = BinaryResources.GetDouble(3)
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property2(0) = X
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property3(0) = Y
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).MyName = "Xc= " & Math.Round(X, 3) & " Yc=" & Math.Round(Y, 3) & " R=" & Math.Round(R, 3)
                End If

                Try
                  tmpCN = HasResult
                  iPt = CS(ialX, jalY)
                  caseFlag = False
                  ' Each trial surface is analyzed on this instance, which then holds the slices,
                  ' HasResult and FactorOfSafety read just below. The Try keeps one failing case
                  ' from stopping the search.
                  Call AnalyzeSlopeStabilityCase(iD, myRESULT, p_XY_Dir, lDR_SIDE,
                                    myBoring, lSweepLines, lSlope,
                                    iPt, R, iR, iT,
                                    xRef, yRef, doPrintAll,
                                    lDir4, lDir5, A_act, A_pas,
                                    sLine, doSimpleFS, BL_Tol, BL_FT, BinaryResources.GetDouble(9),
                                    caseFlag, lDirTHETA, caseResult,
                                    False, lCase, mySL, WP.Walls, WP)
                  If HasResult Then
                    If FactorOfSafety < BinaryResources.GetDouble(9) Then
                      iStop = iStop
                    End If
                    tmpX = FactorOfSafety
                    myRESULT.Walls(0).Stages(iD).co = True
                    If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then Call PassSlicesToTemporarySurface(Me, myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount), tmpX)

                    ' Soil nail mobilization runs for every case that has a result, before its
                    ' factor of safety is compared.
                    Call CallSoilNailMobilization(iD, myRESULT, p_XY_Dir, lDR_SIDE, myBoring, lSweepLines,
                                                  lSlope, iPt, R, iR, iT, xRef, yRef, doPrintAll,
                                                  lDir4, lDir5, A_act, A_pas, sLine,
                                                  doSimpleFS, BL_Tol, BL_FT,
                                                  caseFlag, lDirTHETA, caseResult,
                                                  lCase, mySL, WP)
                    ' A new lowest value for this center is logged through
                    ' UnitConversions.ProjectName and the text box, and is stored in the center's
                    ' Offset with IsSelected set.
                    If tmpX < tmpXMost Then
                      'create a log report
                      myString = "At surface " & CStr(iD) & ", The Lowest SF for Critical "
                      myString = myString & "(" & Math.Round(CS(ialX, jalY).X, 2) & "," & Math.Round(CS(ialX, jalY).Y, 2) & "," & Math.Round(R, 2)
                      myString = myString & ")=" & Math.Round(tmpX, 3)
                      UnitConversions.ProjectName = myString
                      If tmpX > BinaryResources.GetDouble(88) Then
                        iStop = iStop
                      End If
                      CS(ialX, jalY).Offset = tmpX
                      tmpXMost = tmpX
                      CS(ialX, jalY).IsSelected = True
                      Call UnitConversions.Update_TXTbox(tbox, myString)
                    End If
                    ' A new overall minimum copies this instance and its slices into minCS and
                    ' writes its nail and reinforcement forces to the stage. The section therefore
                    ' always holds the forces of the most critical case found so far.
                    If tmpX < lcrFs Then
                      lcrFs = tmpX
                      'this is indeed the critical sliding block data at which the Fs is minimum
                      Call Copy(Me, minCS)
                      Call CopySlices(Me, minCS)
                      Call CopySoilNailForceToSoilNails(iD, Me, myRESULT)
                      Call CopySoilReinfForceToSoilReinfs(iD, Me, myRESULT)
                      minCS.DR_Side = lDR_SIDE
                    End If
                  Else
                    tmpCN = tmpCN
                  End If
                Catch ex As Exception
                  tmpCN = tmpCN
                End Try  'end for catching any probable error
              Next 'passive sweep
            Next 'active sweep
          Next ' for R
        Next
      Next
      ' After the search, the selected center with the lowest Offset below the starting bound
      ' BinaryResources.GetDouble(252) is stored as the stage's WallSpacing.
      tmpX = BinaryResources.GetDouble(252)
      If myRESULT.Walls(0).Stages(iD).co Then
        For ialX = 0 To iZ
          For jalY = 0 To iPts
            If CS(ialX, jalY).IsSelected AndAlso CS(ialX, jalY).Offset < tmpX Then
              myRESULT.Walls(0).Stages(iD).WallSpacing = CS(ialX, jalY)
              tmpX = CS(ialX, jalY).Offset
            End If
          Next
        Next
      End If

    End Sub

    ''' <summary>
    ''' Runs a wedge search for stage iD. The block line between BlockPointStart and BlockPointEnd
    ''' is divided into BL_Ndiv equal parts. Every pair of division points, combined with the
    ''' optional active and passive sweeps, defines a trial wedge analyzed by
    ''' AnalyzeSlopeStabilityCase. The critical case is kept as in the circular search.
    ''' </summary>
    Public Sub AnalyzeSlopeStabilityWedgeIteration(ByRef iD As Integer,
                                                         ByRef myRESULT As SummaryTableBuilder.DesignSection,
                                                         ByRef p_XY_Dir As SoilCodeDefaults.SoilCodeSet,
                                                         ByRef lDR_SIDE As Integer,
                                                         ByRef myBoring As BoringHelpers.Boring,
                                                         ByRef lSweepLines As List(Of EarthPressure.SoilLayer2),
                                                         ByRef lSlope As SlopeSearchSettings,
                                                         ByRef iR As Integer,
                                                         ByRef CS(,) As SlipPoint, ByRef minCS As SlopeAnalysis,
                                                         ByRef tbox As TextBox,
                                                         ByRef iT As Integer, ByRef doPrintAll As Boolean,
                                                         ByRef xRef() As Double, ByRef yRef() As Double,
                                                         ByRef doSimpleFS As Boolean, ByRef BL_Tol As Double, ByRef BL_FT As Double,
                                                         ByRef lCase As FileUtilities.LogFile, ByRef MySL As Boolean, ByRef WP As CountryLookup.ProjectModel)
      '
      '        This approach searches wedges between two points of the block line
      '
      Dim iS1, ialX, jalY, iS2, nLast, iZ, iPts, pPts As Integer
      Dim myString As String
      Dim x1, x2, y1, y2, angle123, dist12 As Double
      Dim sLine As New SurfaceLineModule.SurfaceLine
      Dim lcrFs As Double = BinaryResources.GetDouble(320)
      Dim tmpXMost As Double = BinaryResources.GetDouble(320)
      Dim tmpX, X, Y, R, x3, y3 As Double
      Dim tmpCN, caseFlag, caseResult As Boolean
      Dim iPt As SlipPoint
      Dim dir1, dir2 As GraphDrawing2.DataPoint
      Dim alpha_sweepAct, alpha_sweepActEnd, alpha_sweepPas As Double
      Dim imD, imA, nSweep_Act, nSweep_Pas, ptCount, lBL_Ndiv As Integer
      Dim dXX, dYY As Double

      Dim doUseExactCoord As Boolean = SlopeReturnUseExactCoord(lSlope.CenterSearchMethod, True)
      Dim A_act As Double = lSlope.A_act
      Dim A_pas As Double = lSlope.PassiveArea

      DR_Side = lDR_SIDE
      iZ = 0
      iPts = 0
      pPts = lSlope.RadiusCount
      ' The grid steps are computed in both branches, but only x1 and y1 are used, as the
      ' reference point of the single CS cell.
      If Not doUseExactCoord Then
        'Avoid using exact coordinate of centers
        x1 = myRESULT.Walls(iR).MyWall.X + lSlope.LeftX
        x2 = myRESULT.Walls(iR).MyWall.X + lSlope.RightX
        y1 = myRESULT.Walls(iR).MyWall.Top + lSlope.TopY
        y2 = myRESULT.Walls(iR).MyWall.Top + lSlope.BottomY
        angle123 = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)
        angle123 = angle123 - BinaryResources.GetDouble(14) + lSlope.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        dist12 = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        x3 = dist12 * Math.Sin(angle123)
        y3 = -dist12 * Math.Cos(angle123)
        x3 /= lSlope.XSteps
        y3 /= lSlope.YSteps
        '______________________________________________
      Else
        'use exact coordinate of center or corner
        x1 = lSlope.CenterX
        x2 = x1 + lSlope.DeltaX
        y1 = lSlope.CenterY
        y2 = y1 + lSlope.DeltaZ

        x3 = (x2 - x1) / lSlope.XSteps
        y3 = (y2 - y1) / lSlope.YSteps

      End If
      iZ = 0
      iPts = 0
      Dim lDir4 As New GraphDrawing2.DataPoint, lDir5 As New GraphDrawing2.DataPoint, lDirTHETA As New GraphDrawing2.DataPoint
      lDir4.X = lSlope.BlockPointStart.X
      lDir4.Y = lSlope.BlockPointStart.Y
      lDir5.X = lSlope.BlockPointEnd.X
      lDir5.Y = lSlope.BlockPointEnd.Y
      ' The block points are ordered so that lDir4 has the smaller X; division points then run
      ' from left to right.
      If lSlope.BlockPointEnd.X < lSlope.BlockPointStart.X Then
        'swap
        lDir5.X = lSlope.BlockPointStart.X
        lDir5.Y = lSlope.BlockPointStart.Y
        lDir4.X = lSlope.BlockPointEnd.X
        lDir4.Y = lSlope.BlockPointEnd.Y

      End If

      ReDim CS(iZ, iPts)

      ' slope rotation meant for wedge systems at any angle and for circular systems to make sure that the sliding system does not miss a vertical plane
      Dim a_rotated As Double = lSlope.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

      myRESULT.Walls(0).Stages(iD).co = False
      lcrFs = BinaryResources.GetDouble(320)

      lBL_Ndiv = lSlope.BL_Ndiv
      ' A negative division count is treated as zero. With zero divisions no wedge is analyzed and
      ' co stays False.
      lBL_Ndiv = Math.Max(lBL_Ndiv, 0)

      dir1 = Nothing : dir2 = Nothing

      alpha_sweepAct = A_act
      alpha_sweepActEnd = alpha_sweepActEnd
      nSweep_Act = 0
      myString = ""

      'Sweep Active
      If lSlope.Sweep_ActUse Then
        ' Sweep angles are built as in the circular search, from A_act minus to A_act plus
        ' Sweep_Act in Sweep_ActN steps; the passive side works the same way.
        nSweep_Act = lSlope.Sweep_ActN
        alpha_sweepAct = A_act - lSlope.Sweep_Act
        alpha_sweepActEnd = A_act + lSlope.Sweep_Act
        myString &= vbCrLf & "(*) Sweeping for Active Failure Plane."
      End If

      'Original
      alpha_sweepPas = A_pas
      nSweep_Pas = 0
      'Sweep Pas
      If lSlope.Sweep_PasUse Then
        nSweep_Pas = lSlope.Sweep_PasN
        alpha_sweepPas = A_pas - lSlope.Sweep_Pas
        myString &= vbCrLf & "(*) Sweeping for Active Failure Plane."
      End If
      Me.StatusText = myString

      ' ialX and jalY are still 0 here, so this fills the only cell, CS(0, 0), with (x1, y1).
      CS(ialX, jalY).X = x1
      CS(ialX, jalY).Y = y1
      CS(ialX, jalY).IsSelected = False

      ' The pair loop counts the wedges, Ndiv × (Ndiv + 1) / 2, and the slot count multiplies this
      ' by both sweep counts. For example, Ndiv 3 gives division points at 0, 1/3, 2/3 and the
      ' end: six pairs and six slots without sweeps.
      If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then
        Dim Index As Integer = -1
        For iS1 = 0 To lBL_Ndiv - 1
          For iS2 = iS1 + 1 To lBL_Ndiv
            Index += 1
          Next
        Next
        Index = (Index + 1) * (nSweep_Act + 1) * (nSweep_Pas + 1) - 1
        ReDim myRESULT.Walls(0).Stages(iD).SurfaceLines(Index)
      End If

      ptCount = -1

      tmpXMost = BinaryResources.GetDouble(320)

      ' dXX and dYY span the block line. Division k lies at lDir4 plus k / Ndiv of this span, so k
      ' = Ndiv is lDir5 itself.
      dXX = lDir5.X - lDir4.X
      dYY = lDir5.Y - lDir4.Y

      For iS1 = 0 To lBL_Ndiv - 1
        dir1.X = lDir4.X + dXX * iS1 / lBL_Ndiv
        dir1.Y = lDir4.Y + dYY * iS1 / lBL_Ndiv
        ' iS2 starts after iS1, so each wedge uses two different points, with the first nearer
        ' lDir4, and no pair is tried twice.
        For iS2 = iS1 + 1 To lBL_Ndiv
          dir2.X = lDir4.X + dXX * iS2 / lBL_Ndiv
          dir2.Y = lDir4.Y + dYY * iS2 / lBL_Ndiv
          'A_act is path of active sweep criteria
          For imD = 0 To nSweep_Act
            If lSlope.Sweep_ActUse And nSweep_Act > 0 Then A_act = alpha_sweepAct + 2 * lSlope.Sweep_Act * imD / nSweep_Act

            'A_pas is path of passive sweep criteria
            For imA = 0 To nSweep_Pas
              If lSlope.Sweep_PasUse And nSweep_Pas > 0 Then A_pas = alpha_sweepPas + 2 * lSlope.Sweep_Pas * imA / nSweep_Pas

              Try
                tmpCN = HasResult
                iPt = CS(ialX, jalY)
                If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then
                  ptCount += 1
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount) = New SurfaceLineModule.SurfaceLine
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).ResetPropertyNamesIndexST(0)
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property1(0) = BinaryResources.GetDouble(3)
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property2(0) = X
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).Property3(0) = Y
                  myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount).MyName = "(B1(x,y)=(" & Math.Round(dir1.X, 3) & "," & Math.Round(dir1.Y, 3) & ")) B2(x,y)=(" & Math.Round(dir2.X, 3) & "," & Math.Round(dir2.Y, 3)
                End If

                Me.StartPoint = dir1
                Me.EndPoint = dir2
                caseFlag = False
                Call AnalyzeSlopeStabilityCase(iD, myRESULT, p_XY_Dir, lDR_SIDE,
                                                  myBoring, lSweepLines, lSlope,
                                                  iPt, R, iR, iT, xRef, yRef, doPrintAll,
                                                  dir1, dir2, A_act, A_pas,
                                                  sLine, doSimpleFS, BL_Tol, BL_FT, BinaryResources.GetDouble(9),
                                                  caseFlag, lDirTHETA, caseResult,
                                                  False, lCase, MySL, WP.Walls, WP)
                ' Results are handled as in the circular search. Mobilization runs for every
                ' result, and the lowest value so far is logged and stored in CS(0, 0). A new
                ' overall minimum is copied into minCS with its forces.
                If HasResult Then
                  tmpX = FactorOfSafety
                  myRESULT.Walls(0).Stages(iD).co = True
                  If myRESULT.Walls(0).Stages(iD).OptionStoreIntermediateSlopes Then Call PassSlicesToTemporarySurface(Me, myRESULT.Walls(0).Stages(iD).SurfaceLines(ptCount), tmpX)

                  Call CallSoilNailMobilization(iD, myRESULT, p_XY_Dir, lDR_SIDE, myBoring, lSweepLines,
                                                lSlope, iPt, R, iR, iT, xRef, yRef, doPrintAll,
                                                lDir4, lDir5, A_act, A_pas, sLine,
                                                doSimpleFS, BL_Tol, BL_FT,
                                                caseFlag, lDirTHETA, caseResult,
                                                lCase, MySL, WP)
                  If tmpX < tmpXMost Then
                    myString = "(" & CStr(iD) & "). Harr.:"
                    nLast = Me.Slices.GetUpperBound(0)
                    ' The log names the first slice's left top and the last slice's right top,
                    ' which are the two ends of the critical wedge.
                    myString = " The Lowest SF for Critical (" & Math.Round(Me.Slices(0).LeftX, 3) & "," & Math.Round(Me.Slices(0).LeftHead, 3) & ")-(" & Math.Round(Me.Slices(nLast).RightX, 3) & "," & Math.Round(Me.Slices(nLast).RightHead, 3)
                    myString = myString & ")=" & Math.Round(tmpX, 3)
                    'write log to report
                    UnitConversions.ProjectName = myString
                    CS(ialX, jalY).Offset = tmpX
                    tmpXMost = tmpX
                    CS(ialX, jalY).IsSelected = True
                    Call UnitConversions.Update_TXTbox(tbox, myString)
                  End If

                  If tmpX < lcrFs Then
                    lcrFs = tmpX
                    'this is indeed the critical sliding block data at which the Fs is minimum
                    Call Copy(Me, minCS)
                    Call CopySlices(Me, minCS)
                    Call CopySoilNailForceToSoilNails(iD, Me, myRESULT)
                    Call CopySoilReinfForceToSoilReinfs(iD, Me, myRESULT)
                    minCS.DR_Side = lDR_SIDE
                  End If
                Else
                  tmpCN = tmpCN
                End If
              Catch ex As Exception
                tmpCN = tmpCN
              End Try

            Next  ' passive sweep
          Next  ' active sweep
        Next
      Next
      ' With only one cell, this stores CS(0, 0) as WallSpacing when any wedge gave a result.
      tmpX = BinaryResources.GetDouble(252)
      If myRESULT.Walls(0).Stages(iD).co Then
        For ialX = 0 To iZ
          For jalY = 0 To iPts
            If CS(ialX, jalY).IsSelected AndAlso CS(ialX, jalY).Offset < tmpX Then
              myRESULT.Walls(0).Stages(iD).WallSpacing = CS(ialX, jalY)
              tmpX = CS(ialX, jalY).Offset
            End If
          Next
        Next
      End If

    End Sub

#End Region

  End Class

End Module
