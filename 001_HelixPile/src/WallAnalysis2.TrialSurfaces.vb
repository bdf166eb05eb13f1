Partial Module WallAnalysis2
    Partial Public Class ActiveSurfaceAnalyzer

        ' Trial surfaces of the wall's active/passive search. Each runs from the ground at xStart to
        ' the ground at xEnd in numPoints segments and lies below the chord by a share of the chord's
        ' length that its shape gives; with checkBelowGround the interior points must lie below the
        ' stage's ground and the surface must pass the ground crossing check.

        ' Curved surface, sagging 10 to 50 % of the chord at mid-span (as the slope search's older
        ' generator lays it).
        Public Function GenerateReasonableTrialCustomSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            Dim sag As Double = 0.1 + 0.4 * _random.NextDouble()
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, Function(t) 4 * sag * t * (1 - t))
        End Function

        ' Active wedge: two planes meeting at a random point of the span, 10 to 50 % of the chord deep.
        Public Function GenerateReasonableTrialSurfaceWedge(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, WedgeDrop(0.2 + 0.6 * _random.NextDouble(), 0.1 + 0.4 * _random.NextDouble()))
        End Function

        ' Passive wedge: as the active one but flatter (passive planes lie closer to the horizontal),
        ' 5 to 30 % of the chord deep.
        Public Function GenerateReasonableTrialCustomSurfacePassiveWedge(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, WedgeDrop(0.2 + 0.6 * _random.NextDouble(), 0.05 + 0.25 * _random.NextDouble()))
        End Function

        ' Bilinear active surface with its kink at kinkShare of the span and kinkDepth (share of the
        ' chord) below it, in the search's AUTO_nP segments.
        Public Function GenerateReasonableTrialSurfaceActiveBilinear(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByVal kinkShare As Double, ByVal kinkDepth As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            Return LayTrialSurface(stage, section, project, xStart, xEnd, Math.Max(2, settings.AUTO_nP), surface, checkBelowGround, WedgeDrop(kinkShare, kinkDepth))
        End Function

        ' Composite surface: the curved surface with its bottom cut flat at flatShare (0 to 1) of its sag.
        Public Function GenerateReasonableTrialCompositeSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel, ByVal flatShare As Double) As Boolean
            Dim sag As Double = 0.1 + 0.4 * _random.NextDouble()
            Dim flat As Double = sag * Math.Min(1, Math.Max(0, flatShare))
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, Function(t) Math.Min(4 * sag * t * (1 - t), flat))
        End Function

        Private Shared Function WedgeDrop(ByVal kinkShare As Double, ByVal depth As Double) As Func(Of Double, Double)
            Dim k As Double = Math.Min(0.95, Math.Max(0.05, kinkShare))
            Return Function(t) If(t <= k, depth * t / k, depth * (1 - t) / (1 - k))
        End Function

        Private Function LayTrialSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByVal xStart As Double, ByVal xEnd As Double, ByVal numPoints As Integer, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal checkBelowGround As Boolean, ByVal dropShare As Func(Of Double, Double)) As Boolean
            If xEnd < xStart Then
                Dim tx As Double = xStart : xStart = xEnd : xEnd = tx
            End If
            If numPoints < 2 OrElse xEnd <= xStart Then Return False
            If surface Is Nothing Then surface = New SurfaceLineModule.SurfaceLine
            Dim y0 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xStart, section, project)
            Dim y1 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xEnd, section, project)
            Dim chord As Double = Math.Sqrt((xEnd - xStart) ^ 2 + (y1 - y0) ^ 2)
            Dim pts(numPoints) As GraphDrawing2.DataPoint
            For i As Integer = 0 To numPoints
                Dim t As Double = i / numPoints
                pts(i).X = xStart + (xEnd - xStart) * t
                pts(i).Y = y0 + (y1 - y0) * t - chord * dropShare(t)
                If checkBelowGround AndAlso i > 0 AndAlso i < numPoints Then
                    If pts(i).Y >= SurfaceCalculations.Y_SurfaceGeneral(stage, pts(i).X, section, project) Then Return False
                End If
            Next
            surface.Points = pts
            If Not checkBelowGround Then Return True
            Dim groundX() As Double = Nothing
            Dim groundY() As Double = Nothing
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(stage, section, groundX, groundY, True)
            Return CheckSurfaceIsReasonable(surface, groundX, groundY)
        End Function

        ' Final step of the active swarm search: each interior point of the best surface is moved up
        ' and down by a step (the search's AUTO_DYi, else 1 % of the span), keeping a move that raises
        ' the active force; the step is halved after a pass without gain, down to 1/64 of its start.
        Private Sub LocalActiveForceRefinementSearch(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            Dim st As Integer = stage, sec As SummaryTableBuilder.DesignSection = section, cs As SoilCodeDefaults.SoilCodeSet = codeSet, bo As BoringHelpers.Boring = boring, sl As List(Of EarthPressure.SoilLayer2) = soilLayers, se As SlopeStability2.SlopeSearchSettings = settings
            Dim i1 As Integer = firstIndex, i2 As Integer = secondIndex, lo() As Double = lowerLimits, hi() As Double = upperLimits, f1 As Boolean = firstFlag, v1 As Double = firstValue, v2 As Double = secondValue, f2 As Boolean = secondFlag, pr As CountryLookup.ProjectModel = project
            Dim eval As Func(Of SurfaceLineModule.SurfaceLine, Double) =
                Function(s) EvaluateActiveForce(st, sec, cs, bo, sl, se, s, i1, i2, lo, hi, f1, v1, v2, f2, Not (DR_Side > 0), BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, pr)
            RefineBestSurface(eval, True, lowerLimits, upperLimits, settings)
        End Sub

        ' The passive counterpart: a move is kept where it lowers the passive force.
        Private Sub LocalPassiveForceRefinementSearch(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            Dim reverseDirection As Boolean = SideIndex > 0
            Dim st As Integer = stage, sec As SummaryTableBuilder.DesignSection = section, cs As SoilCodeDefaults.SoilCodeSet = codeSet, bo As BoringHelpers.Boring = boring, sl As List(Of EarthPressure.SoilLayer2) = soilLayers, se As SlopeStability2.SlopeSearchSettings = settings
            Dim i1 As Integer = firstIndex, i2 As Integer = secondIndex, lo() As Double = lowerLimits, hi() As Double = upperLimits, f1 As Boolean = firstFlag, v1 As Double = firstValue, v2 As Double = secondValue, f2 As Boolean = secondFlag, pr As CountryLookup.ProjectModel = project
            Dim eval As Func(Of SurfaceLineModule.SurfaceLine, Double) =
                Function(s) EvaluatePassiveForce(st, sec, cs, bo, sl, se, s, i1, i2, lo, hi, f1, v1, v2, f2, reverseDirection, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, pr)
            RefineBestSurface(eval, False, lowerLimits, upperLimits, settings)
        End Sub

        Private Sub RefineBestSurface(ByVal eval As Func(Of SurfaceLineModule.SurfaceLine, Double), ByVal maximize As Boolean, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings)
            If BestSurface Is Nothing OrElse BestSurface.Points Is Nothing Then Exit Sub
            Dim np As Integer = BestSurface.Points.GetUpperBound(0)
            If np < 2 Then Exit Sub
            Dim stepY As Double = settings.AUTO_DYi
            If stepY <= 0 Then stepY = 0.01 * Math.Abs(BestSurface.Points(np).X - BestSurface.Points(0).X)
            If stepY <= 0 Then Exit Sub
            Dim minStep As Double = stepY / 64
            Dim trial As New SurfaceLineModule.SurfaceLine
            Do While stepY >= minStep
                Dim improved As Boolean = False
                For i As Integer = 1 To np - 1
                    For Each dirY As Integer In {1, -1}
                        BestSurface.Copy(BestSurface, trial)
                        trial.Points(i).Y += dirY * stepY
                        If Not SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(trial, lowerLimits, upperLimits, settings) Then Continue For
                        Dim f As Double
                        Try
                            f = eval(trial)
                        Catch ex As Exception
                            Continue For
                        End Try
                        If Double.IsNaN(f) Then Continue For
                        If (maximize AndAlso f > BestActiveForce) OrElse (Not maximize AndAlso f < BestActiveForce) Then
                            BestActiveForce = f
                            trial.Copy(trial, BestSurface)
                            improved = True
                            Exit For
                        End If
                    Next
                Next
                If Not improved Then stepY /= 2
            Loop
        End Sub
    End Class
End Module
