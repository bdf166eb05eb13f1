' Computes earth-pressure values for a wall in two ways. Two functions find the critical active
' wedge force, one for each side of the wall. Each builds a two-point surface line, configures a
' shared ActiveSurfaceAnalyzer through AnalysisSettings, runs the automatic iterative search on
' that same analyzer and returns its BestForce; the configuration has to come first because both
' calls act on the one object passed in. Two other functions integrate level-ground passive and
' active pressure over an elevation range, sampling soil strength, pore pressure and vertical
' stress at evenly spaced heights. Index values, array sizes, flags and numeric settings come from
' BinaryResources lookups rather than literals.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Returns the analyzer's best active force for the right-hand wedge. The analyzer s is passed
    ''' ByRef and left holding the settings and results of this search, so callers that reuse it see
    ''' that state.
    ''' </summary>
    Function RightWedgeActiveCFS(ByRef Ax As Integer, ByRef xyMainStart As StageListHelpers.StageSettings, ByRef Ay As Integer,
                                ByRef elements As WallAnalysis.WallSolver,
                                   ByRef XX As Double, ByRef s As WallAnalysis2.ActiveSurfaceAnalyzer, ByRef GWTable As SummaryTableBuilder.DesignSection, ByRef gt As SoilCodeDefaults.SoilCodeSet,
                                   ByRef bID As Integer,
                                  ByRef mSoil As BoringHelpers.Boring,
                                   ByRef startUpLoad As List(Of EarthPressure.SoilLayer2), ByRef LineLoadsNo As Integer,
                                 ByRef TXTFoSFileOutput As TextBox, ByRef Deltadistribution As Integer,
                                 ByRef IsKp As Boolean, ByRef DikWidths() As Double,
                                  ByRef DikHeights() As Double, ByRef DikCoheExist As Boolean,
                                   ByRef DELTA As Double, ByRef Eps As Double,
                                 ByRef MCEQ As Boolean,
                                 ByRef analysisLog As FileUtilities.LogFile,
                                 ByRef ExtraOption As Boolean, ByRef Project As CountryLookup.ProjectModel,
                                 Optional Is_Show_Details_Rankine As Boolean = False, Optional UpdateExcel As Boolean = False) As Object

        ' The seed line runs from the right surface point at the wall-side elevation EL(Ax) to the
        ' trial position XX, whose elevation is read from the ground surface for layer set Ay.
        Dim SLL As New SurfaceLineModule.SurfaceLine
        ReDim SLL.Points(BinaryResources.GetInt(3) - 1)
        SLL.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.X = xyMainStart.RightSurface(BinaryResources.GetInt(1)).X, .Y = elements.RES.EL(Ax)}
        SLL.Points(BinaryResources.GetInt(0)) = New GraphDrawing2.DataPoint With {.X = XX, .Y = SurfaceCalculations.Y_SurfaceGeneral(Ay, XX, GWTable, Project)}

        Dim LL As New SlopeStability2.SlopeAnalysis
        With New WallAnalysis2.AnalysisSettings With {.LayerCount = BinaryResources.GetInt(3)}
            ' The AnalysisSettings object is discarded once the With block ends, so its only
            ' lasting effect is whatever SetCriticalSearchSettings writes into s. That is why this
            ' call must come before the search below.
            .SetCriticalSearchSettings(s, SLL.Points(BinaryResources.GetInt(1)).Y, xyMainStart.RightSurface(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(0), xyMainStart.RightSurface(BinaryResources.GetInt(1)).X, GWTable.ProjectInfo)
        End With
        With s
            ' A new, empty SlopeAnalysis is passed on each call, so no trial surfaces carry over
            ' from an earlier search through LL.
            .AnalyzeActiveSurfaceAutoIterationFull(Ay, GWTable, gt, BinaryResources.GetInt(0), mSoil, startUpLoad, LineLoadsNo, LL,
                                                   TXTFoSFileOutput, Deltadistribution, IsKp, DikWidths,
                                                   DikHeights, BinaryResources.GetInt(1) <> 0, DELTA, Eps, Nothing, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, MCEQ, BinaryResources.GetInt(0) <> 0,
                                                   SLL, analysisLog, BinaryResources.GetInt(1) <> 0, Project, Is_Show_Details_Rankine, UpdateExcel)
            ' The result is the analyzer's BestForce, boxed as Object. The seed line, settings
            ' object and LL are not used again after this point.
            Return s.BestForce
        End With
    End Function
    ''' <summary>
    ''' Mirror of the right-wedge search. Here the seed line starts at the wall's own x (RES.x) and
    ''' takes its surface elevation from GetSurfaceELleft. Where the right version passes a resource
    ''' constant to both the settings and the search, this one passes -1.
    ''' </summary>
    Function LeftWedgeActiveCFS(ByRef Ax As Integer, ByRef xyCritic As StageListHelpers.StageSettings, ByRef Ay As Integer,
                               ByRef elements As WallAnalysis.WallSolver,
                               ByRef XX As Double, ByRef s As WallAnalysis2.ActiveSurfaceAnalyzer, ByRef GWTable As SummaryTableBuilder.DesignSection, ByRef gt As SoilCodeDefaults.SoilCodeSet,
                               ByRef bID As Integer,
                              ByRef mSoil As BoringHelpers.Boring,
                               ByRef startUpLoad As List(Of EarthPressure.SoilLayer2), ByRef LineLoadsNo As Integer, ByRef TXTFoSFileOutput As TextBox, ByRef Deltadistribution As Integer, ByRef IsKp As Boolean, ByRef DikWidths() As Double, ByRef DikHeights() As Double, ByRef DikCoheExist As Boolean, ByRef DELTA As Double, ByRef Eps As Double, ByRef MCEQ As Boolean, ByRef analysisLog As FileUtilities.LogFile, ByRef ExtraOption As Boolean, ByRef Project As CountryLookup.ProjectModel, Optional Is_Show_Details_Rankine As Boolean = False, Optional UpdateExcel As Boolean = False) As Object
        Dim SLL As New SurfaceLineModule.SurfaceLine
        ReDim SLL.Points(BinaryResources.GetInt(3) - 1)
        ' The point indices are swapped relative to the right wedge, so the wall-side point sits
        ' in the slot the right wedge fills with XX.
        SLL.Points(BinaryResources.GetInt(0)) = New GraphDrawing2.DataPoint With {.X = elements.RES.x, .Y = elements.RES.EL(Ax)}
        SLL.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.X = XX, .Y = SurfaceCalculations.Y_SurfaceGeneral(Ay, XX, GWTable, Project)}
        Dim LL As New SlopeStability2.SlopeAnalysis
        With New WallAnalysis2.AnalysisSettings With {.LayerCount = BinaryResources.GetInt(3)}
            .SetCriticalSearchSettings(s, SLL.Points(BinaryResources.GetInt(0)).Y, xyCritic.GetSurfaceELleft(), -1, elements.RES.x, GWTable.ProjectInfo)
        End With

        With s
            .AnalyzeActiveSurfaceAutoIterationFull(Ay, GWTable, gt, -1, mSoil, startUpLoad, LineLoadsNo, LL, TXTFoSFileOutput, Deltadistribution, IsKp, DikWidths, DikHeights, BinaryResources.GetInt(1) <> 0, DELTA, Eps, Nothing, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, MCEQ, BinaryResources.GetInt(0) <> 0, SLL, analysisLog, BinaryResources.GetInt(1) <> 0, Project, Is_Show_Details_Rankine, UpdateExcel)
            Return s.BestForce
        End With
    End Function
    ''' <summary>
    ''' Integrates passive pressure down from Y1 to Y2 at horizontal position DX. The result has the
    ''' units of pressure times length.
    ''' </summary>
    Public Function PassiveP_LevelGround(ByRef SoilID As Integer, ByRef DX As Double,
                                     ByRef Y1 As Double, ByRef Y2 As Double, ByVal Step_Integ As Double,
                                     ByRef GWTable As SummaryTableBuilder.DesignSection, ByRef yLL As Double, ByRef YLR As Double,
                                     ByRef fr_NP As WallAnalysis.RetainingWall, ByVal SimpleKP As Double, ByRef mSoil As BoringHelpers.Boring, ByRef startUpLoad As List(Of EarthPressure.SoilLayer2),
                                     ByRef gt As SoilCodeDefaults.SoilCodeSet,
                                     ByRef Kp_model As Boolean,
                                     ByRef xyWire As StageListHelpers.StageSettings,
                                     ByRef Project As CountryLookup.ProjectModel) As Double
        Dim Ax As Integer
        ' When the step equals the resource sentinel, Ax is set to a fixed count. Otherwise Ax is
        ' the span divided by the step, rounded by CInt and floored at a resource minimum. For
        ' example, a span of 6 with step 0.8 gives 7.5, which CInt rounds to 8.
        If Step_Integ = BinaryResources.GetDouble(8) Then
            Ax = BinaryResources.GetInt(0)
            Step_Integ = Y1 - Y2
        Else : Ax = Math.Max(CInt((Y1 - Y2) / Step_Integ), BinaryResources.GetInt(0))
        End If
        Dim sv As EarthPressure.SoilLayer2
        Dim H_idx As Double, B_idx As Double, Sigma_Idx As Double, Kp_Idx As Double
        Dim KpSum(Ax + BinaryResources.GetInt(0) - 1) As Double
        Dim AreaSum As Double, Heigh As Double, WaterU As Double
        ' Sample heights run linearly from Y1 towards Y2 and reach Y2 exactly at i = Ax. For
        ' example, with Y1 = 10, Y2 = 4 and Ax = 3, i = 1, 2, 3 give 8, 6 and 4.
        For i = BinaryResources.GetInt(1) To Ax Step BinaryResources.GetInt(0)
            Heigh = Y1 - (Y1 - Y2) * i / Ax

            sv = UnitConversions.SoilAt_XYZ_DS(SoilID, DX, Heigh, GWTable, mSoil, startUpLoad, gt, BinaryResources.GetInt(0) <> 0, Kp_model, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project.Slabs, Project, BinaryResources.GetDouble(8))

            ' Pore pressure is taken before SVE because SVE takes WaterU as an input.
            WaterU = FlowBoundaryHelpers.Water_UatXYZ(SoilID, GWTable, DX, BinaryResources.GetDouble(8), Heigh, GWTable.ProjectInfo)

            H_idx = SurfaceCalculations.SVE(Project.Slabs, SoilID, DX, Heigh, SimpleKP, WaterU, xyWire, mSoil, fr_NP, BinaryResources.GetInt(0) <> 0, GWTable.ProjectInfo.UnitSystem,
                                               startUpLoad, GWTable, BinaryResources.GetInt(0) <> 0, Kp_model, gt, BinaryResources.GetInt(0) <> 0, Project)

            Sigma_Idx = sv.Cohesion
            B_idx = sv.FrictionAngle
            ' For rock layers with a strength model above the threshold, the shear model receives
            ' the current stress H_idx and both strength variables. This lets friction and
            ' cohesion depend on stress level instead of staying at the layer's stored values.
            If sv.SoilType = BinaryResources.GetInt(16) AndAlso sv.RockStrengthModel > BinaryResources.GetInt(1) Then
                RockShearModels.ShearStrength.SetFrictionAndCohesion(sv, H_idx, gt.Cases(BinaryResources.GetInt(1)).F_Su, B_idx, Sigma_Idx)
            End If

            ' The passive coefficient uses the wall and the surface levels yLL and YLR as well as
            ' friction. The active version below uses only the friction angle.
            Kp_Idx = ReturnKP_LevelGround(B_idx, fr_NP, xyWire, yLL, YLR)
            ' Pressure at a sample is stress times Kp plus a resource multiple of cohesion times
            ' the square root of Kp, so cohesion always adds to passive resistance here.
            KpSum(i) = H_idx * Kp_Idx + BinaryResources.GetDouble(11) * Sigma_Idx * Math.Sqrt(Kp_Idx)
        Next
        ' w is the height of one strip between neighbouring samples.
        Dim w As Double = (Y1 - Y2) / Ax

        For i = BinaryResources.GetInt(0) To Ax Step BinaryResources.GetInt(0)
            ' Each strip adds a resource weight times w times the sum of the pressures at its two
            ' bounding samples.
            AreaSum = AreaSum + BinaryResources.GetDouble(17) * w * (KpSum(i - BinaryResources.GetInt(0)) + KpSum(i))
        Next

        Return AreaSum
    End Function
    ''' <summary>
    ''' Same sampling and strip scheme as the passive version, using a Rankine active coefficient
    ''' instead.
    ''' </summary>
    Public Function ActiveP_LevelGround(ByRef SoilID As Integer, ByRef DX As Double,
                                     ByRef Y1 As Double, ByRef Y2 As Double, ByVal Step_Integ As Double,
                                     ByRef GWTable As SummaryTableBuilder.DesignSection, ByRef yLL As Double, ByRef YLR As Double,
                                     ByRef fr_NP As WallAnalysis.RetainingWall, ByVal SimpleKP As Double, ByRef mSoil As BoringHelpers.Boring, ByRef startUpLoad As List(Of EarthPressure.SoilLayer2),
                                     ByRef gt As SoilCodeDefaults.SoilCodeSet,
                                     ByRef Kp_model As Boolean,
                                     ByRef xyWire As StageListHelpers.StageSettings,
                                     ByRef Project As CountryLookup.ProjectModel) As Double
        Dim Ax As Integer
        If Step_Integ = BinaryResources.GetDouble(8) Then
            Ax = BinaryResources.GetInt(0)
            Step_Integ = Y1 - Y2
        Else : Ax = Math.Max(CInt((Y1 - Y2) / Step_Integ), BinaryResources.GetInt(0))
        End If
        Dim sv As EarthPressure.SoilLayer2
        Dim H_idx As Double, B_idx As Double, Sigma_Idx As Double, Ka_Idx As Double
        Dim KaSum(Ax + BinaryResources.GetInt(0) - 1) As Double
        Dim AreaSum As Double, Heigh As Double, WaterU As Double
        For i = BinaryResources.GetInt(1) To Ax Step BinaryResources.GetInt(0)
            Heigh = Y1 - (Y1 - Y2) * i / Ax

            sv = UnitConversions.SoilAt_XYZ_DS(SoilID, DX, Heigh, GWTable, mSoil, startUpLoad, gt, BinaryResources.GetInt(0) <> 0, Kp_model, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project.Slabs, Project, BinaryResources.GetDouble(8))
            WaterU = FlowBoundaryHelpers.Water_UatXYZ(SoilID, GWTable, DX, BinaryResources.GetDouble(8), Heigh, GWTable.ProjectInfo)

            H_idx = SurfaceCalculations.SVE(Project.Slabs, SoilID, DX, Heigh, SimpleKP, WaterU, xyWire, mSoil, fr_NP, BinaryResources.GetInt(0) <> 0, GWTable.ProjectInfo.UnitSystem,
                                               startUpLoad, GWTable, BinaryResources.GetInt(0) <> 0, Kp_model, gt, BinaryResources.GetInt(0) <> 0, Project)

            B_idx = sv.FrictionAngle
            Sigma_Idx = sv.Cohesion
            If sv.SoilType = BinaryResources.GetInt(16) AndAlso sv.RockStrengthModel > BinaryResources.GetInt(1) Then
                RockShearModels.ShearStrength.SetFrictionAndCohesion(sv, H_idx, gt.Cases(BinaryResources.GetInt(1)).F_Su, B_idx, Sigma_Idx)
            End If

            ' Ka depends only on the friction angle, unlike the passive coefficient, which also
            ' reads the wall geometry.
            Ka_Idx = EarthPressure.Rankine_Ka(B_idx, BinaryResources.GetInt(0) <> 0)
            ' Cohesion is subtracted here, and the result is clamped from below by a resource
            ' constant. This stops a large cohesion from pushing the sampled active pressure under
            ' that floor.
            KaSum(i) = Math.Max(H_idx * Ka_Idx - BinaryResources.GetDouble(11) * Sigma_Idx * Math.Sqrt(Ka_Idx), BinaryResources.GetDouble(8))

        Next
        Dim w As Double = (Y1 - Y2) / Ax

        For i = BinaryResources.GetInt(0) To Ax Step BinaryResources.GetInt(0)
            ' The strips are accumulated exactly as in the passive version, so the same Ax and w
            ' rules apply.
            AreaSum = AreaSum + BinaryResources.GetDouble(17) * w * (KaSum(i - BinaryResources.GetInt(0)) + KaSum(i))
        Next

        Return AreaSum
    End Function

End Module
