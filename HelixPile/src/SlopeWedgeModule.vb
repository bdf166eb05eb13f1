''' <summary>
''' Searches for the tip wedge with the lowest factor of safety at one excavation stage and keeps
''' that wedge so it can be drawn. ToeBaseWedgeFS finds a ground segment on one side of the wall,
''' divides it into evenly spaced trial points, and runs the tip-wedge slope analysis once for each
''' point with a surface from the wall point to the trial point. After the search, the best point is
''' analysed again, so the stored slices, the stage's slice set and the Surface field all describe
''' the same wedge. Draw reads Surface and FactorOfSafety, and both start in a state that makes it
''' skip drawing.
''' </summary>
Module SlopeWedgeModule

    ''' <summary>
    ''' Holds one tip-wedge result: its factor, its two-point trial surface and a slice set.
    ''' </summary>
    Public Class TipWedgeCase
        ''' <summary>
        ''' The start value is the same resource value that Draw treats as "no result".
        ''' ToeBaseWedgeFS returns its factor and does not store it here, so the caller must assign
        ''' this field before the wedge will draw.
        ''' </summary>
        Public FactorOfSafety As Double = BinaryResources.GetDouble(3)
        Public Surface As New SurfaceLineModule.SurfaceLine
        Public SliceSet As New SlopeStability2.SlopeAnalysis

        Public Sub New()
            FactorOfSafety = BinaryResources.GetDouble(3)
            ' A Nothing surface also makes Draw skip. Only a successful search in ToeBaseWedgeFS
            ' fills it.
            Surface.Points = Nothing
        End Sub


        ''' <summary>
        ''' Performs slope stability analysis for tip wedge F/S and keeps the wedge of minimum F/S.
        ''' </summary>
        Public Function ToeBaseWedgeFS(ByRef stageIndex As Integer,
                                       ByRef solver As WallAnalysis.WallSolver,
                                       ByRef stageWall As StageListHelpers.StageSettings,
                                       ByRef design As SummaryTableBuilder.DesignSection,
                                       ByRef side As Integer,
                                       ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                       ByRef layers As List(Of EarthPressure.SoilLayer2),
                                       ByRef boring As BoringHelpers.Boring,
                                       ByRef wallIndex As Integer,
                                       ByRef model As CountryLookup.ProjectModel) As Double
            ' This starts at the same "no result" value as FactorOfSafety. It is returned
            ' unchanged on every early exit.
            Dim kValueOut As Double = BinaryResources.GetDouble(3)
            Dim kVerticalStageAtWall As Double = stageWall.WallBottomActive
            Dim u As Double
            SliceSet.Slices = Nothing
            Dim Xii(), Yii() As Double
            Dim kXAxis, kYAxis As Double
            ' u is the wall's x position. It comes from the solver results, or from the first
            ' right-surface point when side is -1.
            u = solver.RES.x
            If side = -1 Then u = stageWall.RightSurface(BinaryResources.GetInt(1)).X
            Dim CP1 As StageListHelpers.StageSettings = stageWall
            Dim nPoint1 As New GraphDrawing2.DataPoint
            Dim iRef1 As Integer
            Dim nPoint2 As GraphDrawing2.DataPoint
            Dim jmax_left As Integer
            Dim nSurf As SurfaceLineModule.SurfaceLine
            Dim TRIAL As SlopeStability2.SlopeSearchSettings
            Dim sglLRF As Double
            Dim NEWRUN As Boolean
            Dim lHorStep As Double
            ' Looks for the ground point nearest the level just below the wall bottom. If none is
            ' found, no wedge can be formed.
            If CP1.PointClosestToELFound(u, kVerticalStageAtWall - BinaryResources.GetDouble(69), side, nPoint1, iRef1) = False Then Return kValueOut
            nPoint2 = GetStagePoint(stageWall, side, iRef1)
            ' The far end of the segment must lie below nPoint1. Otherwise the trial surface would
            ' not descend, and the search is abandoned.
            If nPoint2.Y >= nPoint1.Y Then Return kValueOut
            Dim kBlank As New WallAnalysis2.ActiveSurfaceAnalyzer
            ' Xii and Yii receive the ground surface as coordinate arrays, which are passed
            ' unchanged to every trial analysis.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(stageIndex, design, Xii, Yii, BinaryResources.GetInt(0) <> 0)
            kXAxis = Xii(BinaryResources.GetInt(1))
            kYAxis = Xii(Xii.GetUpperBound(BinaryResources.GetInt(1)))
            lHorStep = BinaryResources.GetDouble(1)
            If design.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then lHorStep = BinaryResources.GetDouble(16)
            ' The number of trials is the segment length divided by the step, which depends on the
            ' unit system. Assigning to an Integer rounds to the nearest value, with ties going to
            ' even. For example, a length of 9 with a step of 2 gives 4.5, which becomes 4.
            jmax_left = Math.Sqrt((nPoint1.X - nPoint2.X) ^ BinaryResources.GetDouble(11) + (nPoint1.Y - nPoint2.Y) ^ BinaryResources.GetDouble(11)) / lHorStep
            jmax_left = Math.Max(jmax_left, BinaryResources.GetInt(0))
            nSurf = New SurfaceLineModule.SurfaceLine
            ' Trial settings start as a copy of the first support's search settings, and the
            ' fields below are then overridden for the tip-wedge case.
            SlopeStability2.CopySlopeSearch(design.Supports(BinaryResources.GetInt(1)), TRIAL, BinaryResources.GetInt(0) <> 0)
            TRIAL.Type = BinaryResources.GetInt(2)
            NEWRUN = BinaryResources.GetInt(1) <> 0
            NEWRUN = design.Supports(BinaryResources.GetInt(1)).UseCustomSoilCode
            TRIAL.UseUserSurface = BinaryResources.GetInt(0) <> 0
            TRIAL.UseTensionCrack = BinaryResources.GetInt(1) <> 0
            TRIAL.VER_Type = BinaryResources.GetInt(1)
            TRIAL.UseAvailableNailShearMethod = BinaryResources.GetInt(0) <> 0
            TRIAL.MP_ApplyForceCorrectionsForNails = BinaryResources.GetInt(0) <> 0
            ReDim nSurf.Points(BinaryResources.GetInt(3) - 1)
            Dim nIndexPt As Integer = -1
            Dim kUnknownPt As Integer
            ' One end of nSurf is fixed at the wall point (u, wall bottom), and kUnknownPt marks
            ' the end that moves. Which index is fixed depends on side, and nIndexPt tells the
            ' analysis the same thing.
            If side = BinaryResources.GetInt(0) Then
                nSurf.Points(BinaryResources.GetInt(1)).X = u
                nSurf.Points(BinaryResources.GetInt(1)).Y = kVerticalStageAtWall
                kUnknownPt = BinaryResources.GetInt(0)
            Else
                nSurf.Points(BinaryResources.GetInt(0)).X = u
                nSurf.Points(BinaryResources.GetInt(0)).Y = kVerticalStageAtWall
                kUnknownPt = BinaryResources.GetInt(1)
                nIndexPt = BinaryResources.GetInt(0)
            End If
            Dim wedgeAnalysis As New SlopeStability2.SlopeAnalysis
            Dim nSlip As SlopeStability2.SlipPoint
            sglLRF = BinaryResources.GetDouble(85)
            wedgeAnalysis.SetOutOfPlane3Dlimits(stageIndex, design.Walls(wallIndex).MyWall, design, TRIAL, model)
            Dim chaX_old, chaY_old As Double
            ' These are read after SetOutOfPlane3Dlimits has run on wedgeAnalysis, so that call must stay
            ' first.
            chaX_old = wedgeAnalysis.BottomElevation
            chaY_old = wedgeAnalysis.CenterY
            Dim iMode As Integer = BinaryResources.GetInt(1)
            ' kFSRefMin starts at a resource value. The final check compares against that same
            ' value to tell whether any trial succeeded.
            Dim kFSRefMin As Double = BinaryResources.GetDouble(86)
            Dim kShearMin As Integer
            Dim nmin1 As GraphDrawing2.DataPoint
            Dim nLimit1, nLimit2, nLimit3 As GraphDrawing2.DataPoint
            Dim kLimit1, kLimit2 As Double
            Dim bOption As Boolean
            ' W1 is the sum of the first right-surface x and the last left-surface x, scaled by a
            ' resource factor. Each trial receives it.
            Dim W1 As Double = BinaryResources.GetDouble(17) * (stageWall.RightSurface(BinaryResources.GetInt(1)).X + stageWall.LeftSurface(stageWall.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
            Dim iStage As Integer = WallDesign.Find_iAtEL(solver, kVerticalStageAtWall)
            ' This is the solver pressure at the row nearest the wall bottom for this stage,
            ' divided by the spacing.
            Dim ta1 As Double = solver.RES.Pressure(iStage, stageIndex) / solver.Spacing
            kShearMin = -1
            ' Ultimate skin values must be set before any trial runs, because the analysis reads
            ' them.
            AnchorModule.SoilReinf_SetUltSkin(design, stageIndex, codeSet, layers, boring, design.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, model)
            ' The nail result arrays are sized once from the nail count and reused across all
            ' trials.
            If design.SoilNails.Count > BinaryResources.GetInt(1) Then
                Dim aws As Integer = design.SoilNails.Count - BinaryResources.GetInt(0)
                SlopeStability2.SoilNails_SetUltSkin(design, stageIndex, codeSet, layers, boring, design.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, model)
                wedgeAnalysis.NailAxialForces = New Double(aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.NailResults = New Double(aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.AccumulatedLoad = New Double(aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.NailMatrix = New Double(BinaryResources.GetInt(16) - 1, aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.BaseWidths = New Double(aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.ActiveForce = New Double(aws + BinaryResources.GetInt(0) - 1) {}
                wedgeAnalysis.BaseLength2 = New Double(aws + BinaryResources.GetInt(0) - 1) {}
            End If
            Dim nPoint3 As GraphDrawing2.DataPoint
            Dim i1 As Integer
            ' The trial point lies a fraction i1/jmax_left of the way from nPoint1 to nPoint2.
            ' With jmax_left = 4, i1 = 4 gives nPoint2 and i1 = 2 gives the midpoint. The loop
            ' runs toward nPoint1.
            For i1 = jmax_left To BinaryResources.GetInt(1) Step -1
                nPoint3.X = nPoint1.X + i1 / jmax_left * (nPoint2.X - nPoint1.X)
                nPoint3.Y = nPoint1.Y + i1 / jmax_left * (nPoint2.Y - nPoint1.Y)
                nSurf.Points(kUnknownPt) = nPoint3
                wedgeAnalysis.AnalyzeSlopeStabilityCaseTipWedge(stageIndex, design, codeSet, nIndexPt, boring, layers, TRIAL, nSlip, sglLRF, wallIndex, iMode, Xii, Yii, design.UseCustomLineMode, nLimit1, nLimit2, kLimit1, kLimit2, nSurf, NEWRUN, chaX_old, chaY_old, BinaryResources.GetDouble(9), bOption, nLimit3, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, ta1, W1, kVerticalStageAtWall, model)
                ' Trials with no result are ignored. Because the test uses <=, a tie goes to the
                ' later trial, which is nearer nPoint1.
                If wedgeAnalysis.HasResult AndAlso wedgeAnalysis.FactorOfSafety <= kFSRefMin Then
                    kFSRefMin = wedgeAnalysis.FactorOfSafety
                    nmin1.X = nPoint3.X
                    nmin1.Y = nPoint3.Y
                    kShearMin = i1
                End If
            Next
            ' After the loop, wedgeAnalysis holds the last trial, not the minimum. The analysis is rerun at
            ' the best point so that the copied slices match the reported factor.
            If kShearMin >= BinaryResources.GetInt(1) Then
                ' This recomputes the best point with the same formula as in the loop, so the
                ' rerun uses exactly the surface that gave the minimum.
                Dim km As Integer = kShearMin
                nPoint3.X = nPoint1.X + km / jmax_left * (nPoint2.X - nPoint1.X)
                nPoint3.Y = nPoint1.Y + km / jmax_left * (nPoint2.Y - nPoint1.Y)
                nSurf.Points(kUnknownPt) = nPoint3
                wedgeAnalysis.AnalyzeSlopeStabilityCaseTipWedge(stageIndex, design, codeSet, nIndexPt, boring, layers, TRIAL, nSlip, sglLRF, wallIndex, iMode, Xii, Yii, design.UseCustomLineMode, nLimit1, nLimit2, kLimit1, kLimit2, nSurf, NEWRUN, chaX_old, chaY_old, BinaryResources.GetDouble(9), bOption, nLimit3, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, ta1, W1, kVerticalStageAtWall, model)
                ' Surface gets its own array holding both ends of the best wedge, so later changes
                ' to nSurf cannot alter it.
                Surface.Points = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                Surface.Points(BinaryResources.GetInt(1)) = nSurf.Points(BinaryResources.GetInt(1))
                Surface.Points(BinaryResources.GetInt(0)) = nSurf.Points(BinaryResources.GetInt(0))
                ' The rerun results and slices are written into the stage's soil settings, so any
                ' code that reads that slice set sees the minimum wedge.
                wedgeAnalysis.Copy(wedgeAnalysis, design.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).SoilSettings.SliceSet)
                wedgeAnalysis.CopySlices(wedgeAnalysis, design.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).SoilSettings.SliceSet)
            End If
            ' If no trial improved on the start value, the "no result" value is returned.
            If kFSRefMin <> BinaryResources.GetDouble(86) Then kValueOut = kFSRefMin
            Return kValueOut
        End Function


        ''' <summary>
        ''' Returns the point at pointIndex from the left surface when side is -1, and from the
        ''' right surface for any other side.
        ''' </summary>
        Private Function GetStagePoint(ByRef stageWall As StageListHelpers.StageSettings, ByRef side As Integer, ByRef pointIndex As Integer) As GraphDrawing2.DataPoint
            Dim nPoint1 As GraphDrawing2.DataPoint
            If side = -1 Then
                nPoint1.X = stageWall.LeftSurface(pointIndex).X
                nPoint1.Y = stageWall.LeftSurface(pointIndex).Y
            Else
                nPoint1.X = stageWall.RightSurface(pointIndex).X
                nPoint1.Y = stageWall.RightSurface(pointIndex).Y
            End If
            Return nPoint1
        End Function


        ''' <summary>
        ''' Draws the stored wedge surface with a dashed red pen at the given offsets, and draws
        ''' nothing until both a surface and a factor have been set.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef offsetX As Integer, ByRef offsetY As Integer)
            If Surface.Points Is Nothing OrElse FactorOfSafety = BinaryResources.GetDouble(3) Then Return
            Dim nPn As New Pen(Brushes.Red, BinaryResources.GetFloat(0))
            nPn.DashStyle = BinaryResources.GetInt(0)
            Surface.Draw(g, offsetX, offsetY, settings, nPn)
        End Sub
    End Class

End Module
