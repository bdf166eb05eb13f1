''' <summary>
''' Turns railway track configurations into loads for a staged wall-and-soil model. Each train's
''' track positions become line loads, or, when an embankment spreads them to its base, strip
''' surcharges between two ground-surface intersections. Each embankment profile becomes trapezoidal
''' strip surcharges from the fill weight. The same construction is reused by several families: wall
''' routines that hand loads to SummaryTableBuilder.AdjustSurfaceSurcharge, FEM routines that wrap
''' them in LoadSegmentBuilder or NodeLoadStage, at-point functions that return a value from
''' MseCalculator, placement routines for reinforcement lines, and plain list builders. The
''' per-track entry points of the wall and at-point families check IsActive and the wall under the
''' track, then pick a load factor from TrainLoadType or EmbankmentLoadType before calling the train
''' and embankment routines, whose results stay separate.
''' </summary>
Module TrainTrackLoadModule


    ''' <summary>
    ''' All routines are Shared, so callers use TrainLoadCalculator.Name without an instance. Most
    ''' take the same long parameter list of the wall solver and pass much of it on unchanged to the
    ''' next routine in the chain, so a new parameter usually has to be threaded through every
    ''' level.
    ''' </summary>
    Public Class TrainLoadCalculator
        ''' <summary>
        ''' Runs CalculateTrainTrackLoad for each track in list order, for one column and one wall.
        ''' The per-track routine does all filtering, so an inactive track or one away from the wall
        ''' adds nothing. The ByRef arguments, such as bbb_str_CalculationDetails and bbb_int_Count,
        ''' are passed on by reference, so every track's call works on the caller's same variables
        ''' rather than on copies.
        ''' </summary>
        Public Shared Sub CalculateTrainTrackLoads(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                             ByVal int_ColumnIndex As Integer, _
                                             ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                             ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                             ByVal int_WallIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                             ByRef bbb_Int_ActiveSide As Integer, _
                                             ByRef bbb_str_CalculationDetails As String, _
                                             ByRef bbb_int_Count As Integer, _
                                             ByRef bbb_List_TrackPts As Boolean, _
                                             ByRef bbb_dbl_LoadFactor As Double, _
                                             ByRef bbb_Bool_InvertLatPres As Boolean, _
                                             ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                             ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                             ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                             ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                             ByRef bbb_Wall As WallDesign.Wall, _
                                             ByRef bbb_LogFile As FileUtilities.LogFile, _
                                             ByRef bbb_ProjectModel As CountryLookup.ProjectModel)

            ' An empty list returns at once. The loop below would also run zero times for Count 0,
            ' so this only skips the loop setup.
            If aaa_List_TrainTracks.Count = 0 Then Exit Sub

            For i As Integer = 0 To aaa_List_TrainTracks.Count - 1


                CalculateTrainTrackLoad(aaa_List_TrainTracks(i), int_ColumnIndex, bbb_ProjectStage, _
                                                 bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                                 bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                                 bbb_List_TrackPts, bbb_dbl_LoadFactor, bbb_Bool_InvertLatPres, _
                                                 bbb_ArchTrain_Inputs, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                                 bbb_InteractingWall, bbb_Wall, bbb_LogFile, bbb_ProjectModel)

            Next


        End Sub

        ''' <summary>
        ''' Adds one track's loads for one column in two independent parts. The train part goes
        ''' through CalculateTrainTrackStageLoads only when some train position sits where wall
        ''' int_WallIndex is listed. The embankment part goes through CalculateTrainEmbankmentLoad
        ''' only when the track has an embankment and its CenterX sits over the wall. Each part
        ''' chooses its own load factor and stage count, so one part can apply while the other is
        ''' skipped. An inactive track for the column skips both parts.
        ''' </summary>
        Public Shared Sub CalculateTrainTrackLoad(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                            ByVal int_ColumnIndex As Integer, _
                                            ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                            ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                            ByVal int_WallIndex As Integer, _
                                            ByRef designSection As SummaryTableBuilder.DesignSection, _
                                            ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                            ByRef bbb_Int_ActiveSide As Integer, _
                                            ByRef bbb_str_CalculationDetails As String, _
                                            ByRef bbb_int_Count As Integer, _
                                            ByRef bbb_List_TrackPts As Boolean, _
                                            ByRef bbb_dbl_LoadFactor As Double, _
                                            ByRef bbb_Bool_InvertLatPres As Boolean, _
                                            ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                            ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                            ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                            ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                            ByRef bbb_Wall As WallDesign.Wall, _
                                            ByRef bbb_LogFile As FileUtilities.LogFile, _
                                            ByRef bbb_ProjectModel As CountryLookup.ProjectModel)

            'First We check whether train track is active
            Dim bln_ApplyLoad As Boolean
            ' False by VB default. It becomes True once any position of any train falls where
            ' ListOfWallsAtX lists int_WallIndex, and nothing clears it afterwards.
            Dim bln_WallFound As Boolean
            ' Stage counts picked by the two Select blocks below. They reach the callees in the
            ' int_NumberOfEarthPressures slot.
            Dim int_SC_TrainTrackStages As Integer
            Dim int_SC_TrainEmbStages As Integer

            ' Caps the column index at the last IsActive entry, so a column past the end reuses
            ' the final flag: with four entries and column 6 the check reads entry 3. IsActive
            ' needs at least one entry, because an empty list would give index -1.
            Dim int_Min As Integer = Math.Min(int_ColumnIndex, aaa_TrainTrack.IsActive.Count - 1)

            ' An inactive track for this column leaves before either part, so neither train loads
            ' nor embankment strips are built for it.
            If aaa_TrainTrack.IsActive(int_Min) = False Then Exit Sub

            ' Scans every train's positions, built around the track's CenterX, and asks which
            ' walls lie at each x. Exit For leaves only the position loop of the current train.
            ' The outer loop keeps going, but once the flag is True it stays True.
            For Each aaa_Train As RailwayModel.TrainTracks In aaa_TrainTrack.Trains
                Dim List_dblTrackPos As List(Of Double) = aaa_Train.GetListOfTrackPositions(aaa_TrainTrack.CenterX)
                For Each dbl_TrackPos As Double In List_dblTrackPos
                    If designSection.ListOfWallsAtX(dbl_TrackPos, 0).Contains(int_WallIndex) Then
                        bln_WallFound = True
                        Exit For
                    End If
                Next
            Next

            ' Load factor for the train part. It is reset before the embankment part below, so the
            ' choice made from TrainLoadType does not carry over to the embankment strips.
            Dim dbl_LoadFactor As Double
            If bln_WallFound Then
                'Adjust Load Factors based on simulated track type and arema flag:
                dbl_LoadFactor = BinaryResources.GetDouble(9)
                ' Starts from the GetDouble(9) factor and a stage count of zero. Each case below
                ' changes one of the two: cases 0, 1 and 3 set the factor, case 2 and the default
                ' set the stage count.
                int_SC_TrainTrackStages = 0
                Select Case aaa_TrainTrack.TrainLoadType
                    Case 0 'AASHTO 70% dead
                        dbl_LoadFactor = BinaryResources.GetDouble(11)
                    Case 1 'AASHTO 100 % dead ie. equipment loadings
                        dbl_LoadFactor = BinaryResources.GetDouble(9)
                    Case 2 'STRIP SIMULATIN OF TRACK LOADS
                        int_SC_TrainTrackStages = 2
                    Case 3 'AREMA
                        ' Case 3 scales the GetDouble(11) constant by the track's own
                        ' LoadFactorArema. A LoadFactorArema of 1.2, for example, gives 1.2 times
                        ' the case-0 factor.
                        dbl_LoadFactor = BinaryResources.GetDouble(11) * aaa_TrainTrack.LoadFactorArema
                    Case Else
                        ' Any other TrainLoadType, including negative values, keeps the
                        ' GetDouble(9) factor and takes the section's FootingCount as the stage
                        ' count.
                        int_SC_TrainTrackStages = designSection.FootingCount
                End Select
                ' Passes a literal False for bbb_bln_ApplyLoad and the case-chosen dbl_LoadFactor
                ' in the dbl_LoadFactor slot. The caller's bbb_dbl_LoadFactor travels alongside it
                ' unchanged. The callee multiplies dbl_LoadFactor, not bbb_dbl_LoadFactor, into
                ' each position's load.
                CalculateTrainTrackStageLoads(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                                 bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                                 bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                                 bbb_List_TrackPts, bbb_dbl_LoadFactor, False, bbb_Bool_InvertLatPres, _
                                                 bbb_ArchTrain_Inputs, int_SC_TrainTrackStages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                                 bbb_InteractingWall, bbb_Wall, dbl_LoadFactor, bbb_LogFile, bbb_ProjectModel)
            End If



            ' The embankment part depends only on the embankment flag and the CenterX test below,
            ' not on whether the train part found the wall.
            If aaa_TrainTrack.HasEmbankment = False Then Exit Sub


            ' Unlike the train part, which tests every train position, the embankment part tests
            ' only the track's CenterX against the wall list at that x.
            If designSection.ListOfWallsAtX(aaa_TrainTrack.CenterX, 0).Contains(int_WallIndex) = False Then Exit Sub

            'Adjust Load Factors based on simulated Emb type:
            dbl_LoadFactor = BinaryResources.GetDouble(9)
            ' The embankment factor and stage count follow EmbankmentLoadType. Case 3 takes the
            ' GetDouble(11) factor. Cases 0 and 1 set counts of 2 and 3. Case 2 has an empty body,
            ' and VB's Select Case does not fall through, so it keeps the starting factor and a
            ' count of zero. Any other value uses FootingCount.
            int_SC_TrainEmbStages = 0
            Select Case aaa_TrainTrack.EmbankmentLoadType
                Case 3
                    dbl_LoadFactor = BinaryResources.GetDouble(11)
                Case 0
                    int_SC_TrainEmbStages = 2
                Case 1
                    int_SC_TrainEmbStages = 3
                Case 2
                Case Else
                    int_SC_TrainEmbStages = designSection.FootingCount
            End Select

            ' bln_ApplyLoad is still False, its default, because nothing in this method assigns
            ' it. The embankment-type factor goes in the dbl_LoadFactor slot, while the caller's
            ' bbb_dbl_LoadFactor is forwarded separately.
            CalculateTrainEmbankmentLoad(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                         bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                         bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                         bbb_List_TrackPts, bbb_dbl_LoadFactor, bln_ApplyLoad, bbb_Bool_InvertLatPres, _
                                         bbb_ArchTrain_Inputs, int_SC_TrainEmbStages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                         bbb_InteractingWall, dbl_LoadFactor, bbb_LogFile, bbb_ProjectModel)


        End Sub
        ''' <summary>
        ''' Turns this column's embankment profile into one trapezoidal strip per profile segment.
        ''' Each strip end's pressure is the fill height above that profile point times the ballast
        ''' unit weight and dbl_LoadFactor. Each strip is handed to AdjustSurfaceSurcharge together
        ''' with designSection. Only the column's stage slot gets pressures and the active flag, and
        ''' the strip is tied to int_WallIndex.
        ''' </summary>
        Public Shared Sub CalculateTrainEmbankmentLoad(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_str_CalculationDetails As String, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_bln_ApplyLoad As Boolean, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel)

            ' The three guards run in order: no embankment, no profile list, then an empty profile
            ' for this column. The third indexes EmbankmentProfiles directly with int_ColumnIndex,
            ' without the clamp used for IsActive, so the profile list must reach this column.
            If aaa_TrainTrack.HasEmbankment = False Then Exit Sub
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Exit Sub
            If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Exit Sub

            'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
            '   and back up to the nsx profile defined by the end of the Train tracks

            Dim dbl_Y1 As Double
            Dim dbl_Y2 As Double
            Dim dbl_Z1 As Double
            Dim dbl_Z2 As Double

            ' Ballast unit weight scaled by the project's UnitWeightFactor. It is computed once
            ' because it does not depend on the segment.
            Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

            ' Runs to Count - 2 so that each pass pairs point i with point i + 1. A five-point
            ' profile gives four strips, and a single-point profile gives none because the range 0
            ' to -1 is empty.
            For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                Dim Line As New SurchargeCalculations.Surcharge
                ' Type 0 marks these as the embankment kind of strip, unlike the Type 1 train
                ' strips. Redim_SurchargeNstages sizes the stage slots to the section's stage
                ' count before Stages(int_ColumnIndex) is written below.
                Line.Type = 0
                Line.IsSurface = True
                Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                ' The strip ends come straight from consecutive profile points, so X1 and X2
                ' follow the profile's order rather than being sorted.
                Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                ' The name shows GetX(0) and GetX(1) rounded to three decimals, so 2.34567 and 5.1
                ' print as 2.346 and 5.1.
                Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                ' The embankment top at each strip end comes from TopEmbankmentElevAtX for this
                ' column. The profile point's own Y is the bottom, so the difference is the fill
                ' height over that end.
                dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                ' Pressure at each end is unit weight × fill height × factor, floored by Math.Max
                ' at the GetDouble(8) constant, so a profile point lying above the embankment top
                ' cannot go below that floor. With gammabal 18, top 10.5 and point Y 8.5, the raw
                ' value is 18 × 2 × dbl_LoadFactor, or 36 × dbl_LoadFactor.
                dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))
                dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))

                ' Only the current column's stage gets qZ1 and qZ2. The other stage slots keep
                ' what Redim_SurchargeNstages gave them.
                Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                ' The strip is switched on for this column and bound to the wall twice: through
                ' WallIndex, and as the single entry of a fresh ActiveIndices list.
                Line.SetActive(int_ColumnIndex, True)
                Line.WallIndex = int_WallIndex

                Line.ActiveIndices = New List(Of Integer)
                Line.ActiveIndices.Add(int_WallIndex)

                ' Every field set above is in place before this call, because
                ' AdjustSurfaceSurcharge is the last step for each strip.
                Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

            Next

        End Sub
        ''' <summary>
        ''' Builds the train part for one column from three parallel lists with one entry per track
        ''' position: x, elevation and the train's LoadValue. Without distribution to the embankment
        ''' base, each entry becomes a line load carrying LoadValue × dbl_LoadFactor. With it, each
        ''' entry becomes a Type 1 strip between two ground-surface intersections found from the
        ''' load point. The load is spread over the strip's width and then scaled at each end, and
        ''' the strip goes to AdjustSurfaceSurcharge.
        ''' </summary>
        Public Shared Sub CalculateTrainTrackStageLoads(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                             ByVal int_ColumnIndex As Integer, _
                                             ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                             ByRef bbbb_Waterlevel As StageListHelpers.StageSettings, _
                                             ByVal int_WallIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                             ByRef bbb_Int_ActiveSide As Integer, _
                                             ByRef bbb_str_CalculationDetails As String, _
                                             ByRef bbb_int_Count As Integer, _
                                             ByRef bbb_List_TrackPts As Boolean, _
                                             ByRef bbb_dbl_LoadFactor As Double, _
                                             ByRef bbb_bln_ApplyLoad As Boolean, _
                                             ByRef bbb_Bool_InvertLatPres As Boolean, _
                                             ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                             ByRef int_NumberOfEarthPressures As Integer, _
                                             ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                             ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                             ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                             ByRef bbb_Wall As WallDesign.Wall, _
                                             ByRef dbl_LoadFactor As Double, _
                                             ByRef bbb_LogFile As FileUtilities.LogFile, _
                                             ByRef bbb_ProjectModel As CountryLookup.ProjectModel)


            '1. If embankment is present, distribute load to the base of the embankment
            Dim Y As Double

            ' The three lists are read together by index i below, so they must end up the same
            ' length.
            Dim List_Y As New List(Of Double)
            Dim List_X As New List(Of Double)
            Dim List_LongitudeStation As New List(Of Double)

            ' False by default. Only a track with an embankment and EmbankTrain_DistributeToBase
            ' set turns it on, which selects the strip branch further down.
            Dim bln_ApplyAtEmbankmentBottom As Boolean

            If aaa_TrainTrack.HasEmbankment = True Then
                If aaa_TrainTrack.EmbankTrain_DistributeToBase Then
                    bln_ApplyAtEmbankmentBottom = True
                End If

                ' On an embankment, every position takes the track's Elevation, and exactly two
                ' elevations and two LoadValue entries are added per train. The lists stay aligned
                ' only when each train yields two positions from GetListOfTrackPositions.
                Y = aaa_TrainTrack.Elevation
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                Next
            Else



                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)

                    ' Without an embankment, each position gets its own elevation from
                    ' Y_SurfaceGeneral for this column and one LoadValue, so the lists stay
                    ' aligned for any number of positions per train.
                    For j As Integer = 0 To List_dblTrackPos.Count - 1

                        Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                        List_Y.Add(Y)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                    Next
                Next
            End If
            ' Line-load branch. Each position becomes a LineLoad at its elevation for this column,
            ' active only in this column and bound to the wall, with force LoadValue ×
            ' dbl_LoadFactor.
            If bln_ApplyAtEmbankmentBottom = False Then

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    ' The name reads like "Load 1 = 45.68kN" for a factored load of 45.678,
                    ' DecimalPlaces 2 and a ForceUnit of "kN". Loads are numbered from 1 through i
                    ' + 1, and ForceUnit is appended with no space. Math.Round with a digit count
                    ' rounds midpoints to even.
                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' CutOffAboveElevation is set only on line loads that stay line loads. The
                    ' lines built in the strip branch only supply the factored value for the
                    ' strip.
                    tmp_Line.CutOffAboveElevation = True

                Next
            Else



                ' Add surface group segments
                Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                ' The ground surface for this column is loaded once into tmp_Msurface and
                ' tmp_Esurface before the loop and reused by every position's intersection search.
                Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)
                Dim tmp_IpSurface As GraphDrawing2.DataPoint
                Dim iCorner As Integer, iIntersect As Integer
                ' tmp_LoadPoint and tmp_IpSurface are shared across iterations. Each pass sets
                ' both X and Y, either from the search or from the fallback.
                Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    ' The first search from the load point, with GetDouble(9) as its third
                    ' argument, gives one strip end. When it finds no intersection, that end falls
                    ' back to the load point itself.
                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    ' A second search from the same point, with GetDouble(3) as its third
                    ' argument, gives the other end and uses the same fallback. iCorner and
                    ' iIntersect from the first call are overwritten here.
                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If


                    ' Spreads the factored line load over the strip width: 60 over a strip from x
                    ' 2 to x 5 gives 20 per unit width. The width is signed, so the sign of pz
                    ' follows the order of the two ends.
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)

                    ' dbl_Z2 is the sum of the two end elevations scaled by the GetDouble(17)
                    ' constant. It serves as a reference elevation in both end ratios below.
                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)

                    ' Each end's pressure scales pz by (load elevation − Z2) over (load elevation
                    ' − that end's elevation). With the load at 10, Z2 at 7 and an end at 4, the
                    ' ratio is 3/6, so that end carries half of pz.
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    ' Type 1, unlike the Type 0 embankment strips. The strip spans from the first
                    ' intersection to the second.
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    ' Like the embankment strips, each train strip ends with
                    ' AdjustSurfaceSurcharge on the section, after its pressures, active flag and
                    ' wall binding are set.
                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                Next
            End If

        End Sub


        ''' <summary>
        ''' FEM entry for one track. It appends train loads first and embankment strips second to
        ''' list_FEM, both with the GetDouble(9) factor rather than one chosen from TrainLoadType or
        ''' EmbankmentLoadType. No column clamp or wall check is made at this level; the callees
        ''' test IsActive stage by stage.
        ''' </summary>
        Public Shared Sub CalculateTrainTrackLoadFEM(ByRef list_FEM As List(Of Object), _
                                                     ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                                     ByRef designSection As SummaryTableBuilder.DesignSection, _
                                                     ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                                     ByRef aaa_List_SoilCodeSets As List(Of SoilCodeDefaults.SoilCodeSet))


            Call CalculateTrainTrackStageLoadsFEM(list_FEM, aaa_TrainTrack, designSection, BinaryResources.GetDouble(9), bbb_ProjectModel, aaa_List_SoilCodeSets)

            Call CalculateTrainEmbankmentLoadFEM(list_FEM, aaa_TrainTrack, designSection, BinaryResources.GetDouble(9))


        End Sub
        ''' <summary>
        ''' Builds embankment strips for every stage rather than for one column. For each active
        ''' stage j, there is one strip per segment of profile j, active in stage j only, bound to
        ''' no wall, and appended to list_FEM as a LoadSegmentBuilder.
        ''' </summary>
        Public Shared Sub CalculateTrainEmbankmentLoadFEM(ByRef list_FEM As List(Of Object), _
                                                            ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                                            ByRef designSection As SummaryTableBuilder.DesignSection, _
                                                            ByRef bbb_dbl_LoadFactor As Double)


            If aaa_TrainTrack.HasEmbankment = False Then Exit Sub
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Exit Sub

            ' j runs to GetNumberOfStages() inclusive, so IsActive and EmbankmentProfiles must
            ' hold that count plus one entries: with 3 stages, j takes 0 through 3. IsActive is
            ' indexed directly here, with no clamp.
            For j As Integer = 0 To designSection.GetNumberOfStages()
                If aaa_TrainTrack.IsActive(j) = False Then Continue For

                'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
                '   and back up to the nsx profile defined by the end of the Train tracks

                Dim dbl_Y1 As Double
                Dim dbl_Y2 As Double
                Dim dbl_Z1 As Double
                Dim dbl_Z2 As Double


                ' Ballast unit weight is recomputed for each stage but does not change between
                ' stages.
                Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

                ' A stage profile with fewer than two points gives no strips. No separate
                ' empty-profile guard exists on this path.
                For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(j).Points.Count - 2

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 0
                    Line.IsSurface = False

                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())
                    ' Every stage slot except j is switched off and slot j on, so the strip acts
                    ' in one stage only.
                    For k As Integer = 0 To designSection.GetNumberOfStages()
                        If k <> j Then
                            Line.SetActive(k, False)
                        Else
                            Line.SetActive(k, True)
                        End If
                    Next

                    ' The strip ends up as Type 0 with IsSurface True, the same settings as the
                    ' wall routines. The earlier IsSurface False is overwritten before the strip
                    ' is used.
                    Line.Type = 0
                    Line.IsSurface = True

                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = aaa_TrainTrack.EmbankmentProfiles(j).Points(i).X
                    Line.X2 = aaa_TrainTrack.EmbankmentProfiles(j).Points(i + 1).X

                    Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                    dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), j)
                    dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), j)

                    ' Same end-pressure rule as CalculateTrainEmbankmentLoad, here using
                    ' bbb_dbl_LoadFactor and the profile and embankment top of stage j.
                    dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(j).Points(i).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))
                    dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(j).Points(i + 1).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))

                    Line.Stages(j).qZ1 = dbl_Z1
                    Line.Stages(j).qZ2 = dbl_Z2

                    Line.SetActive(j, True)
                    ' WallIndex -1 and an empty ActiveIndices list leave the strip bound to no
                    ' wall, unlike the wall routines, which add int_WallIndex.
                    Line.WallIndex = -1

                    Line.ActiveIndices = New List(Of Integer)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                    ' Each strip is wrapped in a new LoadSegmentBuilder, so list_FEM grows by one
                    ' entry per segment per active stage.
                    list_FEM.Add(New LoadSegmentBuilder(Line))

                Next
            Next

        End Sub

        ''' <summary>
        ''' Builds one set of train loads that is reused across all stages: two LineLoad and two
        ''' Surcharge objects per train, each stage filling its own slot. After the stage loop, the
        ''' loads are scaled by factors derived from the soil code sets and appended either as
        ''' strips or as line loads. list_FEM is taken ByVal, but it is a reference to a List, so
        ''' additions still reach the caller's list.
        ''' </summary>
        Public Shared Sub CalculateTrainTrackStageLoadsFEM(ByVal list_FEM As List(Of Object), _
                                                              ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                                              ByRef bbb_dbl_LoadFactor As Double, _
                                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                                              ByRef aaa_List_SoilCodeSets As List(Of SoilCodeDefaults.SoilCodeSet))
            Dim Y As Double
            ' The arrays hold two slots per train: three trains give an upper bound of 5, or six
            ' slots. Index i of List_X addresses them later, so each train must yield at most two
            ' positions.
            Dim LineLoad(2 * aaa_TrainTrack.Trains.Count - 1) As LineLoads.LineLoad
            Dim SurfaceStrip(2 * aaa_TrainTrack.Trains.Count - 1) As SurchargeCalculations.Surcharge
            For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                LineLoad(2 * i) = New LineLoads.LineLoad
                LineLoad(2 * i + 1) = New LineLoads.LineLoad

                ' Line loads are sized for all stages here, because every stage j writes its own
                ' ZPositions and PzLoads slot.
                Call SummaryTableBuilder.RedimLineLoad(LineLoad(2 * i), designSection.GetNumberOfStages())
                Call SummaryTableBuilder.RedimLineLoad(LineLoad(2 * i + 1), designSection.GetNumberOfStages())
            Next

            Dim bln_ApplyAtEmbankmentBottom As Boolean
            For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                SurfaceStrip(2 * i) = New SurchargeCalculations.Surcharge
                ' Surface strips are Type 1, on the surface and not on the wall. They are sized
                ' for all stages before any Stages(j) entry is written.
                SurfaceStrip(2 * i).Type = 1
                SurfaceStrip(2 * i).IsSurface = True
                SurfaceStrip(2 * i).IsOnWall = False

                Call SummaryTableBuilder.Redim_SurchargeNstages(SurfaceStrip(2 * i), designSection.GetNumberOfStages())

                SurfaceStrip(2 * i + 1) = New SurchargeCalculations.Surcharge
                SurfaceStrip(2 * i + 1).Type = 1
                SurfaceStrip(2 * i + 1).IsSurface = True
                SurfaceStrip(2 * i + 1).IsOnWall = False
                Call SummaryTableBuilder.Redim_SurchargeNstages(SurfaceStrip(2 * i + 1), designSection.GetNumberOfStages())
            Next

            ' Stage loop, with j running to GetNumberOfStages() inclusive. The position lists are
            ' rebuilt for each stage because Y_SurfaceGeneral is evaluated for stage j.
            For j As Integer = 0 To designSection.GetNumberOfStages()
                Dim List_Y As New List(Of Double)
                Dim List_X As New List(Of Double)
                Dim List_LongitudeStation As New List(Of Double)

                ' An active stage switches on slot j of every line load and strip. An inactive
                ' stage leaves those flags as they were, but positions and loads below are still
                ' written for it.
                If aaa_TrainTrack.IsActive(j) = True Then
                    For k As Integer = 0 To LineLoad.GetUpperBound(0)
                        LineLoad(k).IsActive(j) = True
                        SurfaceStrip(k).SetActive(j, True)
                    Next
                End If

                If aaa_TrainTrack.HasEmbankment = True Then
                    If aaa_TrainTrack.EmbankTrain_DistributeToBase Then
                        ' bln_ApplyAtEmbankmentBottom is declared outside the stage loop and only
                        ' ever set True. It reads track-level flags, so every stage takes the same
                        ' branch.
                        bln_ApplyAtEmbankmentBottom = True

                        ' In the distributed case, each train adds two elevation and two LoadValue
                        ' entries, all at the track's Elevation, in step with the two-slot arrays.
                        Y = aaa_TrainTrack.Elevation
                        For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                            Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                            List_X.AddRange(List_dblTrackPos)
                            List_Y.Add(aaa_TrainTrack.Elevation)
                            List_Y.Add(aaa_TrainTrack.Elevation)
                            List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                            List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        Next
                    Else
                        ' An embankment without distribution takes the same surface-elevation path
                        ' as a track without one, so ground level for stage j sets each elevation.
                        For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                            Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                            List_X.AddRange(List_dblTrackPos)
                            For k As Integer = 0 To List_dblTrackPos.Count - 1
                                Y = SurfaceCalculations.Y_SurfaceGeneral(j, List_dblTrackPos(k), designSection, bbb_ProjectModel)
                                List_Y.Add(Y)
                                List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                            Next
                        Next
                    End If
                Else


                    For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                        Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                        List_X.AddRange(List_dblTrackPos)
                        For k As Integer = 0 To List_dblTrackPos.Count - 1
                            Y = SurfaceCalculations.Y_SurfaceGeneral(j, List_dblTrackPos(k), designSection, bbb_ProjectModel)
                            List_Y.Add(Y)
                            List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        Next
                    Next
                End If
                ' Line-load branch. Slot i for stage j gets the position, elevation and factored
                ' load. XPosition and the name are rewritten for each stage, so the last stage's
                ' name remains.
                If bln_ApplyAtEmbankmentBottom = False Then

                    For i As Integer = 0 To List_X.Count - 1
                        LineLoad(i).XPosition = List_X(i)
                        LineLoad(i).ZPositions(j) = List_Y(i)
                        LineLoad(i).IsSurface = True
                        LineLoad(i).PzLoads(j) = List_LongitudeStation(i) * bbb_dbl_LoadFactor
                        LineLoad(i).name = "Load " & i + 1 & " = " & Math.Round(LineLoad(i).PzLoads(j), designSection.ProjectInfo.DecimalPlaces)
                        LineLoad(i).name = LineLoad(i).name & designSection.ProjectInfo.ForceUnit
                    Next
                Else
                    ' Add surface group segments
                    Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                    ' The ground surface is fetched for stage j inside the stage loop, because
                    ' SetGroundSurfaceArray takes the stage index.
                    Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(j, designSection, tmp_Msurface, tmp_Esurface, True)

                    Dim tmp_IpSurface As GraphDrawing2.DataPoint
                    Dim iCorner As Integer, iIntersect As Integer
                    Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                    For i As Integer = 0 To List_X.Count - 1
                        Dim dbl_Load As Double = List_LongitudeStation(i) * bbb_dbl_LoadFactor

                        ' Find point where line intersects with ground surface
                        Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                        If bln_willIntersect = False Then
                            tmp_LoadPoint.X = List_X(i)
                            tmp_LoadPoint.Y = List_Y(i)
                        End If

                        bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                        If bln_willIntersect = False Then
                            tmp_IpSurface.X = List_X(i)
                            tmp_IpSurface.Y = List_Y(i)
                        End If


                        ' Same width spread and end-pressure ratios as the wall routine. Here the
                        ' end elevations are also stored as Z1 and Z2 of stage j.
                        Dim dbl_pz As Double = dbl_Load / (tmp_IpSurface.X - tmp_LoadPoint.X)
                        Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                        Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                        Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                        ' X1 and X2 are rewritten every stage on the same object, so the strip
                        ' keeps the ends found for the last stage processed.
                        SurfaceStrip(i).X1 = tmp_LoadPoint.X
                        SurfaceStrip(i).X2 = tmp_IpSurface.X

                        SurfaceStrip(i).Name = "Load Strip " & Math.Round(SurfaceStrip(i).GetX(0), 3) & " to " & Math.Round(SurfaceStrip(i).GetX(1), 3)
                        SurfaceStrip(i).Stages(j).Z1 = tmp_LoadPoint.Y
                        SurfaceStrip(i).Stages(j).Z2 = tmp_IpSurface.Y
                        SurfaceStrip(i).Stages(j).qZ1 = dbl_Q1
                        SurfaceStrip(i).Stages(j).qZ2 = dbl_Q2

                        ' AdjustSurfaceSurcharge runs once per strip per stage, each time on the
                        ' same reused strip object.
                        Call SummaryTableBuilder.AdjustSurfaceSurcharge(SurfaceStrip(i), designSection)

                    Next


                End If


            Next


            ' List_Fac holds two factors per soil code set, in the order F_LV/ZST then F_LP/ZST,
            ' all taken from Cases(0). Two sets give four entries, and every set needs at least
            ' one case.
            Dim List_Fac As New List(Of Double)

            For i As Integer = 0 To aaa_List_SoilCodeSets.Count - 1
                Dim ZST As Double = BinaryResources.GetDouble(9)
                ' ZST defaults to the GetDouble(9) constant. When a case uses the global
                ' multiplier (UseGlobalMultiplierInParatie, or FEM_GlobalMultiplierMode above 0),
                ' ZST becomes F_DriveEarth instead: F_LV 1.5 with F_DriveEarth 1.5 gives 1.0. Or
                ' evaluates both operands.
                If aaa_List_SoilCodeSets(i).Cases(0).UseGlobalMultiplierInParatie Or aaa_List_SoilCodeSets(i).Cases(0).FEM_GlobalMultiplierMode > 0 Then
                    ZST = aaa_List_SoilCodeSets(i).Cases(0).F_DriveEarth

                End If

                List_Fac.Add(aaa_List_SoilCodeSets(i).Cases(0).F_LV / ZST)
                List_Fac.Add(aaa_List_SoilCodeSets(i).Cases(0).F_LP / ZST)

            Next

            ' Distributed case, the same condition that filled SurfaceStrip above. And evaluates
            ' both flags.
            If aaa_TrainTrack.HasEmbankment = True And aaa_TrainTrack.EmbankTrain_DistributeToBase = True Then
                For i As Integer = 0 To SurfaceStrip.GetUpperBound(0)
                    For k As Integer = 0 To aaa_List_SoilCodeSets.Count - 1
                        ' Strip i takes List_Fac(i) through MultiplyLoads inside a loop over the
                        ' soil code sets, so the strip's index chooses the factor. List_Fac must
                        ' have at least as many entries as there are strips.
                        SurfaceStrip(i).MultiplyLoads(List_Fac(i))
                    Next
                    ' Each scaled strip is wrapped in a LoadSegmentBuilder.
                    list_FEM.Add(New LoadSegmentBuilder(SurfaceStrip(i)))
                Next
            Else

                For i As Integer = 0 To LineLoad.GetUpperBound(0)
                    ' Otherwise each line-load slot is wrapped together with the whole List_Fac in
                    ' a NodeLoadStage, one per array slot.
                    list_FEM.Add(New NodeLoadStage(LineLoad(i), List_Fac))
                Next

            End If

        End Sub

        ''' <summary>
        ''' Sums, over all tracks, what CalculateTrainTrackLoadAtPoint returns for the given point.
        ''' An empty list returns the GetDouble(8) constant instead of a sum. The point arguments
        ''' are passed by reference to every track's call.
        ''' </summary>
        Public Shared Function CalculateTrainTrackLoadsAtPoint(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                             ByVal int_ColumnIndex As Integer, _
                                             ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                             ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                             ByVal int_WallIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                             ByRef bbb_Int_ActiveSide As Integer, _
                                             ByRef bbb_str_CalculationDetails As String, _
                                             ByRef bbb_int_Count As Integer, _
                                             ByRef bbb_List_TrackPts As Boolean, _
                                             ByRef bbb_dbl_LoadFactor As Double, _
                                             ByRef bbb_Bool_InvertLatPres As Boolean, _
                                             ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                             ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                             ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                             ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                             ByRef bbb_Wall As WallDesign.Wall, _
                                             ByRef bbb_LogFile As FileUtilities.LogFile, _
                                             ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                             ByRef dbl_PointX As Double, _
                                             ByRef dbl_PointY As Double, _
                                             ByRef dbl_PointZ As Double, _
                                             ByRef dbl_PointDepth As Double, _
                                             ByRef int_PointIndex As Integer) As Double


            If aaa_List_TrainTracks.Count = 0 Then Return BinaryResources.GetDouble(8)

            ' dbl_sum starts at 0, the VB default for Double.
            Dim dbl_sum As Double

            For i As Integer = 0 To aaa_List_TrainTracks.Count - 1

                dbl_sum += CalculateTrainTrackLoadAtPoint(aaa_List_TrainTracks(i), int_ColumnIndex, bbb_ProjectStage, _
                                                 bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                                 bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                                 bbb_List_TrackPts, bbb_dbl_LoadFactor, bbb_Bool_InvertLatPres, _
                                                 bbb_ArchTrain_Inputs, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                                 bbb_InteractingWall, bbb_Wall, bbb_LogFile, bbb_ProjectModel, _
                                                 dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth, int_PointIndex)

            Next

            Return dbl_sum
        End Function


        ''' <summary>
        ''' What one track contributes at a point: the train part from
        ''' CalculateTrainTrackStageLoadsAtPoint plus the embankment part from
        ''' CalculateTrainEmbankmentLoadAtPoint, each with its own load factor. Unlike
        ''' CalculateTrainTrackLoad, the wall test is made once on CenterX and gates both parts. An
        ''' inactive track, or one whose centre is away from the wall, returns the GetDouble(8)
        ''' constant.
        ''' </summary>
        Public Shared Function CalculateTrainTrackLoadAtPoint(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                            ByVal int_ColumnIndex As Integer, _
                                            ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                            ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                            ByVal int_WallIndex As Integer, _
                                            ByRef designSection As SummaryTableBuilder.DesignSection, _
                                            ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                            ByRef bbb_Int_ActiveSide As Integer, _
                                            ByRef bbb_str_CalculationDetails As String, _
                                            ByRef bbb_int_Count As Integer, _
                                            ByRef bbb_List_TrackPts As Boolean, _
                                            ByRef bbb_dbl_LoadFactor As Double, _
                                            ByRef bbb_Bool_InvertLatPres As Boolean, _
                                            ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                            ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                            ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                            ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                            ByRef bbb_Wall As WallDesign.Wall, _
                                            ByRef bbb_LogFile As FileUtilities.LogFile, _
                                            ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                            ByRef dbl_PointX As Double, _
                                            ByRef dbl_PointY As Double, _
                                            ByRef dbl_PointZ As Double, _
                                            ByRef dbl_PointDepth As Double, _
                                            ByRef int_PointIndex As Integer) As Double

            'First We check whether train track is active
            Dim bln_ApplyLoad As Boolean
            Dim int_SC_Stages As Integer

            ' Same cap as in CalculateTrainTrackLoad: the column index is limited to the last
            ' IsActive entry, which must exist.
            Dim int_Min As Integer = Math.Min(int_ColumnIndex, aaa_TrainTrack.IsActive.Count - 1)

            If aaa_TrainTrack.IsActive(int_Min) = False Then Return BinaryResources.GetDouble(8)

            If designSection.ListOfWallsAtX(aaa_TrainTrack.CenterX, 0).Contains(int_WallIndex) = False Then Return BinaryResources.GetDouble(8)

            'Adjust Load Factors based on simulated track type and arema flag:
            Dim dbl_LoadFactor As Double
            ' The factor and stage count for the train part are picked exactly as in
            ' CalculateTrainTrackLoad.
            dbl_LoadFactor = BinaryResources.GetDouble(9)
            int_SC_Stages = 0
            Select Case aaa_TrainTrack.TrainLoadType
                Case 0 'AASHTO 70% dead
                    dbl_LoadFactor = BinaryResources.GetDouble(11)
                Case 1 'AASHTO 100 % dead ie. equipment loadings
                    dbl_LoadFactor = BinaryResources.GetDouble(9)
                Case 2 'STRIP SIMULATIN OF TRACK LOADS
                    int_SC_Stages = 2
                Case 3 'AREMA
                    dbl_LoadFactor = BinaryResources.GetDouble(11) * aaa_TrainTrack.LoadFactorArema
                Case Else
                    int_SC_Stages = designSection.FootingCount
            End Select
            Dim dbl_Return As Double
            ' The train part is evaluated first, with a literal False for bbb_bln_ApplyLoad and
            ' the type-chosen factor in the dbl_LoadFactor slot.
            dbl_Return = CalculateTrainTrackStageLoadsAtPoint(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                             bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                             bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                             bbb_List_TrackPts, bbb_dbl_LoadFactor, False, bbb_Bool_InvertLatPres, _
                                             bbb_ArchTrain_Inputs, int_SC_Stages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                             bbb_InteractingWall, bbb_Wall, dbl_LoadFactor, bbb_LogFile, bbb_ProjectModel, _
                                             dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth, int_PointIndex)

            'Adjust Load Factors based on simulated embankment type
            Dim dbl_EmbLoadFactor As Double = BinaryResources.GetDouble(9)
            ' int_SC_Stages is reused for the embankment choice. Resetting it to 0 keeps the train
            ' part's count out of Cases 3 and 2, which do not assign it.
            int_SC_Stages = 0
            Select Case aaa_TrainTrack.EmbankmentLoadType
                Case 3
                    dbl_EmbLoadFactor = BinaryResources.GetDouble(11)
                Case 0
                    int_SC_Stages = 2
                Case 1
                    int_SC_Stages = 3
                Case 2
                Case Else
                    int_SC_Stages = designSection.FootingCount
            End Select

            ' bln_ApplyLoad is still False. The embankment function forwards it to
            ' Calculate_SH_StripLoads_AtPoint.
            Dim dbl_OtherLoads As Double = CalculateTrainEmbankmentLoadAtPoint(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                         bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                         bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                         bbb_List_TrackPts, bbb_dbl_LoadFactor, bln_ApplyLoad, bbb_Bool_InvertLatPres, _
                                         bbb_ArchTrain_Inputs, int_SC_Stages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                         bbb_InteractingWall, dbl_EmbLoadFactor, bbb_LogFile, bbb_ProjectModel, _
                                         dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth, int_PointIndex)


            ' The train and embankment parts are simply added. Either part returns the
            ' GetDouble(8) constant when it does not apply.
            Return dbl_Return + dbl_OtherLoads
        End Function

        ''' <summary>
        ''' Builds the same line loads or strips as CalculateTrainTrackStageLoads, but collects them
        ''' in a local list and returns what MseCalculator gives for them at the point. Line loads
        ''' go to Calculate_SH_LineLoads_AtPoint with dbl_LoadFactor and the first case of
        ''' bbb_GeneralSettings. Strips go to Calculate_SH_StripLoads_AtPoint with
        ''' bbb_bln_ApplyLoad.
        ''' </summary>
        Public Shared Function CalculateTrainTrackStageLoadsAtPoint(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                             ByVal int_ColumnIndex As Integer, _
                                             ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                             ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                             ByVal int_WallIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                             ByRef bbb_Int_ActiveSide As Integer, _
                                             ByRef bbb_str_CalculationDetails As String, _
                                             ByRef bbb_int_Count As Integer, _
                                             ByRef bbb_List_TrackPts As Boolean, _
                                             ByRef bbb_dbl_LoadFactor As Double, _
                                             ByRef bbb_bln_ApplyLoad As Boolean, _
                                             ByRef bbb_Bool_InvertLatPres As Boolean, _
                                             ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                             ByRef int_NumberOfEarthPressures As Integer, _
                                             ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                             ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                             ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                             ByRef bbb_Wall As WallDesign.Wall, _
                                             ByRef dbl_LoadFactor As Double, _
                                             ByRef bbb_LogFile As FileUtilities.LogFile, _
                                             ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                             ByRef dbl_PointX As Double, _
                                             ByRef dbl_PointY As Double, _
                                             ByRef dbl_PointZ As Double, _
                                             ByRef dbl_PointDepth As Double, _
                                             ByRef int_PointIndex As Integer) As Double


            '1. If embankment is present, distribute load to the base of the embankment
            Dim Y As Double

            Dim List_Y As New List(Of Double)
            Dim List_X As New List(Of Double)
            Dim List_LongitudeStation As New List(Of Double)
            Dim bln_ApplyAtEmbankmentBottom As Boolean
            If aaa_TrainTrack.HasEmbankment = True Then
                ' Distribution to the base needs both HasEmbankment and
                ' EmbankTrain_DistributeToBase. A track without an embankment always takes the
                ' line-load branch.
                If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                Y = aaa_TrainTrack.Elevation
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                Next
            Else


                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)

                    For j As Integer = 0 To List_dblTrackPos.Count - 1

                        Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                        List_Y.Add(Y)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                    Next

                Next
            End If
            ' dbl_out starts at 0 by VB default. The line branch assigns it, and the strip branch
            ' adds to it.
            Dim dbl_out As Double

            If bln_ApplyAtEmbankmentBottom = False Then

                Dim List_Lines As New List(Of LineLoads.LineLoad)

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    tmp_Line.CutOffAboveElevation = True

                    List_Lines.Add(tmp_Line)
                Next
                ' All the track's lines go in one call, so the returned value covers every
                ' position together. The point index and water level settings pass straight
                ' through.
                dbl_out = SoilSpringSetup.MseCalculator.Calculate_SH_LineLoads_AtPoint(int_ColumnIndex, List_Lines, dbl_PointX, dbl_PointY, _
                                                dbl_PointZ, dbl_PointDepth, bbbb_WaterLevel, bbb_ProjectStage, designSection, _
                                                int_PointIndex, bbb_GeneralSettings.Cases(0), dbl_LoadFactor, bbb_ProjectModel)

            Else


                ' Add surface group segments
                Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                ' The ground surface for this column is fetched once and used for every position.
                Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)
                Dim tmp_IpSurface As GraphDrawing2.DataPoint
                Dim iCorner As Integer, iIntersect As Integer
                Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                Dim tmp_List_LineLoadOnFill As New List(Of SurchargeCalculations.Surcharge)
                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If


                    ' Same spread as the wall routine: factored line load over the signed strip
                    ' width, then scaled at each end by (load elevation − Z2) / (load elevation −
                    ' end elevation).
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)

                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                    ' Strips are collected rather than handed on one at a time, so the calculator
                    ' below sees all positions at once.
                    tmp_List_LineLoadOnFill.Add(Line)

                Next

                ' bbb_bln_ApplyLoad, the first case of the general settings, the project model and
                ' a final 0 go to the strip calculator with the collected strips.
                dbl_out += SoilSpringSetup.MseCalculator.Calculate_SH_StripLoads_AtPoint(int_ColumnIndex, tmp_List_LineLoadOnFill, dbl_PointX, dbl_PointY, dbl_PointZ, _
                                   dbl_PointDepth, bbbb_WaterLevel, bbb_ProjectStage, designSection, bbb_bln_ApplyLoad, bbb_GeneralSettings.Cases(0), bbb_ProjectModel, 0)
            End If
            Return dbl_out
        End Function


        ''' <summary>
        ''' Builds the same embankment strips as CalculateTrainEmbankmentLoad and returns
        ''' Calculate_SH_StripLoads_AtPoint for them. The three guards return the GetDouble(8)
        ''' constant instead of exiting, so the caller's sum stays defined.
        ''' </summary>
        Public Shared Function CalculateTrainEmbankmentLoadAtPoint(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_str_CalculationDetails As String, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_bln_ApplyLoad As Boolean, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                              ByRef dbl_PointX As Double, _
                                              ByRef dbl_PointY As Double, _
                                              ByRef dbl_PointZ As Double, _
                                              ByRef dbl_PointDepth As Double, _
                                              ByRef int_PointIndex As Integer) As Double


            If aaa_TrainTrack.HasEmbankment = False Then Return BinaryResources.GetDouble(8)
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Return BinaryResources.GetDouble(8)
            If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Return BinaryResources.GetDouble(8)

            'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
            '   and back up to the nsx profile defined by the end of the Train tracks

            Dim dbl_Y1 As Double
            Dim dbl_Y2 As Double
            Dim dbl_Z1 As Double
            Dim dbl_Z2 As Double

            Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

            Dim List_Lines As New List(Of SurchargeCalculations.Surcharge)

            For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                Dim Line As New SurchargeCalculations.Surcharge
                Line.Type = 0
                Line.IsSurface = True
                Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                ' dbl_LoadFactor here is the embankment factor the caller chose from
                ' EmbankmentLoadType, not the train factor.
                dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))
                dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))

                Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                Line.SetActive(int_ColumnIndex, True)
                Line.WallIndex = int_WallIndex

                Line.ActiveIndices = New List(Of Integer)
                Line.ActiveIndices.Add(int_WallIndex)

                Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)
                ' double surcharge routine because embankment loads are not contained within track loads

                List_Lines.Add(Line)

            Next

            ' One call evaluates all segments together. A single-point profile reaches this call
            ' with an empty list.
            Return SoilSpringSetup.MseCalculator.Calculate_SH_StripLoads_AtPoint(int_ColumnIndex, List_Lines, dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth, _
                                                                   bbbb_WaterLevel, bbb_ProjectStage, designSection, bbb_bln_ApplyLoad, bbb_GeneralSettings.Cases(0), bbb_ProjectModel, 0)



        End Function

        ''' <summary>
        ''' Builds the same embankment strips, factored by bbb_dbl_LoadFactor, and passes them as a
        ''' group to WallStressCalculator.RT_Line_PlaceQy_Surcharges for the reinforcement line
        ''' aaa_Reinf. bln_PlaceOnSoil, bbb_List_TrackPts and bbb_ExtraHorizontalLoadAtSurface are
        ''' forwarded by reference. No IsActive or wall check is made here.
        ''' </summary>
        Public Shared Sub PlaceTrainEmbankmentLoadOnRTline(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByRef aaa_Reinf As SectionGeometry.RtLine, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_ExtraHorizontalLoadAtSurface As Double, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                              ByRef bln_PlaceOnSoil As Boolean)

            If aaa_TrainTrack.HasEmbankment = False Then Exit Sub
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Exit Sub
            ' Guards as in the wall routine. EmbankmentProfiles is indexed by the column without a
            ' clamp.
            If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Exit Sub

            'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
            '   and back up to the nsx profile defined by the end of the Train tracks

            Dim dbl_Y1 As Double
            Dim dbl_Y2 As Double
            Dim dbl_Z1 As Double
            Dim dbl_Z2 As Double

            Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

            Dim List_Lines As New List(Of SurchargeCalculations.Surcharge)

            For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                Dim Line As New SurchargeCalculations.Surcharge
                Line.Type = 0
                Line.IsSurface = True
                Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                ' The caller's bbb_dbl_LoadFactor is the factor here. This routine makes no
                ' EmbankmentLoadType choice of its own.
                dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))
                dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))

                Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                Line.SetActive(int_ColumnIndex, True)
                Line.WallIndex = int_WallIndex

                Line.ActiveIndices = New List(Of Integer)
                Line.ActiveIndices.Add(int_WallIndex)

                ' Every strip is complete before it is collected, because the placement call after
                ' the loop receives the whole list at once.
                Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)
                ' double surcharge routine because embankment loads are not contained within track loads

                List_Lines.Add(Line)

            Next

            ' determine Kh and move lateral pressures and surcharges to reinforcements
            Call WallStressCalculator.RT_Line_PlaceQy_Surcharges(aaa_Reinf, List_Lines, int_ColumnIndex, bbbb_WaterLevel, bbb_InteractingWall, bbb_ProjectModel, bbb_GeneralSettings, bbb_Int_ActiveSide, designSection, bln_PlaceOnSoil, bbb_List_TrackPts, bbb_ExtraHorizontalLoadAtSurface, True)

        End Sub

        ''' <summary>
        ''' Train part for a reinforcement line, using the same position lists as the wall routine.
        ''' Line loads are placed one by one through Calc_RT_Line_QyLineLoad. When loads are
        ''' distributed to the embankment base, strips are collected and placed together through
        ''' RT_Line_PlaceQy_Surcharges. Every load is factored by the caller's bbb_dbl_LoadFactor.
        ''' </summary>
        Public Shared Sub PlaceTrainTrackStageLoadsOnRTLine(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByRef aaa_Reinf As SectionGeometry.RtLine, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_ExtraHorizontalLoadAtSurface As Double, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                              ByRef bln_PlaceOnSoil As Boolean)


            '1. If embankment is present, distribute load to the base of the embankment
            Dim Y As Double

            Dim List_Y As New List(Of Double)
            Dim List_X As New List(Of Double)
            Dim List_LongitudeStation As New List(Of Double)
            Dim bln_ApplyAtEmbankmentBottom As Boolean

            ' Embankment path, with two entries per train at the track's Elevation, as in the
            ' other routines.
            If aaa_TrainTrack.HasEmbankment = True Then
                If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                Y = aaa_TrainTrack.Elevation
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                Next
            Else


                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)

                    For j As Integer = 0 To List_dblTrackPos.Count - 1

                        Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                        List_Y.Add(Y)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                    Next

                Next
            End If

            ' dbl_FactorOnSoil and dbl_FactorOnWall are filled for each line by
            ' SetSoilCaseLoadFactors, and dbl_Factor takes one of them.
            Dim dbl_FactorOnSoil As Double, dbl_FactorOnWall As Double, dbl_Factor As Double

            If bln_ApplyAtEmbankmentBottom = False Then

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)
                    ' Factors are looked up from the line's Type and the first soil case right
                    ' after the line is created and sized. Type is not assigned before this point,
                    ' so it holds whatever a new LineLoad starts with.
                    Call SoilCodeDefaults.SetSoilCaseLoadFactors(tmp_Line.Type, bbb_GeneralSettings.Cases(0), dbl_FactorOnSoil, dbl_FactorOnWall, False, False)

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * bbb_dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    tmp_Line.CutOffAboveElevation = True

                    ' The on-wall factor is the default, and bln_PlaceOnSoil switches to the
                    ' on-soil one. With on-soil 1.3 and on-wall 1.0, a True flag passes 1.3.
                    dbl_Factor = dbl_FactorOnWall
                    If bln_PlaceOnSoil Then
                        dbl_Factor = dbl_FactorOnSoil
                    End If
                    ' Each line is placed on aaa_Reinf as soon as it is built, so this branch
                    ' collects nothing.
                    Call WallStressCalculator.Calc_RT_Line_QyLineLoad(aaa_Reinf, int_ColumnIndex, tmp_Line, dbl_Factor)
                Next

            Else


                ' Add surface group segments
                Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                ' The ground surface for this column, fetched once before the strip loop.
                Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)
                Dim tmp_IpSurface As GraphDrawing2.DataPoint
                Dim iCorner As Integer, iIntersect As Integer
                Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                Dim tmp_List_LineLoadOnFill As New List(Of SurchargeCalculations.Surcharge)
                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * bbb_dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If


                    ' Same spread and end ratios as the other strip builders, using the caller's
                    ' bbb_dbl_LoadFactor.
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)

                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                    tmp_List_LineLoadOnFill.Add(Line)

                Next
                ' Strips are placed as a group after every position is processed. The final True
                ' and the other flags are forwarded as in the embankment placement.
                Call WallStressCalculator.RT_Line_PlaceQy_Surcharges(aaa_Reinf, tmp_List_LineLoadOnFill, int_ColumnIndex, bbbb_WaterLevel, bbb_InteractingWall, bbb_ProjectModel, bbb_GeneralSettings, bbb_Int_ActiveSide, designSection, bln_PlaceOnSoil, bbb_List_TrackPts, bbb_ExtraHorizontalLoadAtSurface, True)

            End If

        End Sub

        ''' <summary>
        ''' Soil-reinforcement counterpart of PlaceTrainEmbankmentLoadOnRTline. The same embankment
        ''' strips, factored by bbb_dbl_LoadFactor, go as a group to
        ''' SoilReinforcement.Support.SoilReinf_PlaceQy_Surcharges for the stage arrays aaa_Reinf.
        ''' </summary>
        Public Shared Sub PlaceTrainEmbankmentLoadOnSoilReinf(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                      ByRef aaa_Reinf As AnchorModule.StageArrays, _
                                      ByVal int_ColumnIndex As Integer, _
                                      ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                      ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                      ByVal int_WallIndex As Integer, _
                                      ByRef designSection As SummaryTableBuilder.DesignSection, _
                                      ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                      ByRef bbb_Int_ActiveSide As Integer, _
                                      ByRef bbb_int_Count As Integer, _
                                      ByRef bbb_List_TrackPts As Boolean, _
                                      ByRef bbb_ExtraHorizontalLoadAtSurface As Double, _
                                      ByRef bbb_Bool_InvertLatPres As Boolean, _
                                      ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                      ByRef int_NumberOfEarthPressures As Integer, _
                                      ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                      ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                      ByRef bbb_dbl_LoadFactor As Double, _
                                      ByRef bbb_LogFile As FileUtilities.LogFile, _
                                      ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                      ByRef bln_PlaceOnSoil As Boolean)

            If aaa_TrainTrack.HasEmbankment = False Then Exit Sub
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Exit Sub
            ' Same three guards. The profile list must reach this column.
            If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Exit Sub

            'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
            '   and back up to the nsx profile defined by the end of the Train tracks

            Dim dbl_Y1 As Double
            Dim dbl_Y2 As Double
            Dim dbl_Z1 As Double
            Dim dbl_Z2 As Double

            Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

            Dim List_Lines As New List(Of SurchargeCalculations.Surcharge)

            For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                Dim Line As New SurchargeCalculations.Surcharge
                Line.Type = 0
                Line.IsSurface = True
                Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                ' End pressures are floored at the GetDouble(8) constant, as in every embankment
                ' builder.
                dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))
                dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * bbb_dbl_LoadFactor, BinaryResources.GetDouble(8))

                Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                Line.SetActive(int_ColumnIndex, True)
                Line.WallIndex = int_WallIndex

                Line.ActiveIndices = New List(Of Integer)
                Line.ActiveIndices.Add(int_WallIndex)

                Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)
                ' double surcharge routine because embankment loads are not contained within track loads

                List_Lines.Add(Line)

            Next

            ' determine Kh and move lateral pressures and surcharges to reinforcements
            Call SoilReinforcement.Support.SoilReinf_PlaceQy_Surcharges(aaa_Reinf, List_Lines, int_ColumnIndex, bbbb_WaterLevel, bbb_InteractingWall, bbb_ProjectModel, bbb_GeneralSettings, bbb_Int_ActiveSide, designSection, bln_PlaceOnSoil, bbb_List_TrackPts, bbb_ExtraHorizontalLoadAtSurface, True)

        End Sub

        ''' <summary>
        ''' Soil-reinforcement counterpart of PlaceTrainTrackStageLoadsOnRTLine. Line loads go one
        ''' by one to SoilReinf_Line_QyLineLoad with the on-soil or on-wall factor. Strips, when
        ''' loads are distributed to the embankment base, go as a group to
        ''' SoilReinf_PlaceQy_Surcharges.
        ''' </summary>
        Public Shared Sub PlaceTrainTrackStageLoadsOnSoilReinfLine(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByRef aaa_Reinf As AnchorModule.StageArrays, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_ExtraHorizontalLoadAtSurface As Double, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                              ByRef bln_PlaceOnSoil As Boolean)


            '1. If embankment is present, distribute load to the base of the embankment
            Dim Y As Double

            Dim List_Y As New List(Of Double)
            Dim List_X As New List(Of Double)
            Dim List_LongitudeStation As New List(Of Double)
            Dim bln_ApplyAtEmbankmentBottom As Boolean


            If aaa_TrainTrack.HasEmbankment = True Then
                If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                Y = aaa_TrainTrack.Elevation
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                Next
            Else


                ' A track without an embankment reads each position's elevation from the column's
                ' ground surface.
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)

                    For j As Integer = 0 To List_dblTrackPos.Count - 1

                        Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                        List_Y.Add(Y)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                    Next

                Next
            End If

            Dim dbl_FactorOnSoil As Double, dbl_FactorOnWall As Double, dbl_Factor As Double

            If bln_ApplyAtEmbankmentBottom = False Then

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)
                    ' The factor pair comes from the line's starting Type and the first case of
                    ' bbb_GeneralSettings.
                    Call SoilCodeDefaults.SetSoilCaseLoadFactors(tmp_Line.Type, bbb_GeneralSettings.Cases(0), dbl_FactorOnSoil, dbl_FactorOnWall, False, False)

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * bbb_dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    tmp_Line.CutOffAboveElevation = True

                    ' bln_PlaceOnSoil picks the on-soil factor, otherwise the on-wall factor is
                    ' used.
                    dbl_Factor = dbl_FactorOnWall
                    If bln_PlaceOnSoil Then
                        dbl_Factor = dbl_FactorOnSoil
                    End If
                    Call SoilReinforcement.Support.SoilReinf_Line_QyLineLoad(aaa_Reinf, int_ColumnIndex, tmp_Line, dbl_Factor)
                Next

            Else

                Dim tmp_SlopeAnalysis As New SlopeStability2.SlopeAnalysis
                ' Add surface group segments
                Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                ' The ground surface for this column is loaded once for all intersection searches
                ' below.
                Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)
                Dim tmp_IpSurface As GraphDrawing2.DataPoint
                Dim iCorner As Integer, iIntersect As Integer
                Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                Dim tmp_List_LineLoadOnFill As New List(Of SurchargeCalculations.Surcharge)
                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * bbb_dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If


                    ' Factored line load per unit strip width. The ends are then scaled by the
                    ' ratios against dbl_Z2.
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)


                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                    tmp_List_LineLoadOnFill.Add(Line)

                Next

                ' All strips are placed on the soil reinforcement together after the loop.
                Call SoilReinforcement.Support.SoilReinf_PlaceQy_Surcharges(aaa_Reinf, tmp_List_LineLoadOnFill, int_ColumnIndex, bbbb_WaterLevel, bbb_InteractingWall, bbb_ProjectModel, bbb_GeneralSettings, bbb_Int_ActiveSide, designSection, bln_PlaceOnSoil, bbb_List_TrackPts, bbb_ExtraHorizontalLoadAtSurface, True)

            End If

        End Sub

        ''' <summary>
        ''' Collects embankment strips for every track in the list and returns them, without the
        ''' IsActive or wall checks of the per-track routines. Tracks lacking an embankment, a
        ''' profile list or points for the column are skipped with Continue For, so a list in which
        ''' every track is skipped returns an empty list, not Nothing.
        ''' </summary>
        Public Shared Function ReturnSurchargeLoadsEmbankments(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                             ByRef int_ColumnIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef int_WallIndex As Integer, _
                                             ByRef dbl_LoadFactor As Double) As List(Of SurchargeCalculations.Surcharge)

            Dim out As New List(Of SurchargeCalculations.Surcharge)
            For Each aaa_TrainTrack As RailwayModel.TrackConfiguration In aaa_List_TrainTracks

                If aaa_TrainTrack.HasEmbankment = False Then Continue For
                If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Continue For
                If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Continue For

                'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
                '   and back up to the nsx profile defined by the end of the Train tracks

                Dim dbl_Y1 As Double
                Dim dbl_Y2 As Double
                Dim dbl_Z1 As Double
                Dim dbl_Z2 As Double

                ' gammabal is taken for each track, because each track carries its own ballast
                ' unit weight.
                Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

                For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 0
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                    Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                    Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                    dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                    dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                    ' The caller's dbl_LoadFactor is applied to every track alike, with the same
                    ' floor at the GetDouble(8) constant.
                    dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))
                    dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))

                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                    Line.SetActive(int_ColumnIndex, True)
                    Line.WallIndex = int_WallIndex

                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)
                    ' double surcharge routine because embankment loads are not contained within track loads
                    out.Add(Line)

                Next
            Next
            Return out

        End Function

        ''' <summary>
        ''' Returns one Type 1 line load per track position across all tracks. Loads are always
        ''' returned as line loads; unlike the stage routines, no strip branch is taken here
        ''' whatever the embankment settings. Names restart at "Load 1" for each track because i
        ''' restarts.
        ''' </summary>
        Public Shared Function ReturnLineLoadsForTracks(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                      ByRef int_ColumnIndex As Integer, _
                                      ByRef designSection As SummaryTableBuilder.DesignSection, _
                                      ByRef int_WallIndex As Integer, _
                                      ByRef dbl_LoadFactor As Double, ByRef bbb_ProjectModel As CountryLookup.ProjectModel) As List(Of LineLoads.LineLoad)

            Dim out As New List(Of LineLoads.LineLoad)


            For Each aaa_TrainTrack As RailwayModel.TrackConfiguration In aaa_List_TrainTracks

                '1. If embankment is present, distribute load to the base of the embankment
                Dim Y As Double

                Dim List_Y As New List(Of Double)
                Dim List_X As New List(Of Double)
                Dim List_LongitudeStation As New List(Of Double)

                Dim bln_ApplyAtEmbankmentBottom As Boolean

                ' Elevation source per position: the track's Elevation on an embankment, otherwise
                ' ground level from Y_SurfaceGeneral.
                If aaa_TrainTrack.HasEmbankment = True Then
                    If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                    Y = aaa_TrainTrack.Elevation
                    For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                        Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                        List_X.AddRange(List_dblTrackPos)
                        List_Y.Add(aaa_TrainTrack.Elevation)
                        List_Y.Add(aaa_TrainTrack.Elevation)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    Next
                Else


                    For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                        Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                        List_X.AddRange(List_dblTrackPos)
                        For j As Integer = 0 To List_dblTrackPos.Count - 1
                            Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                            List_Y.Add(Y)
                            List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        Next
                    Next
                End If

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)
                    ' Type 1 is set explicitly here, unlike the line loads of the wall routine.
                    tmp_Line.Type = 1

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    tmp_Line.CutOffAboveElevation = True

                    ' Each line is appended in track order, then position order, so the list's
                    ' order follows aaa_List_TrainTracks.
                    out.Add(tmp_Line)

                Next
            Next

            Return out

        End Function


        ''' <summary>
        ''' Returns one Type 1 strip per track position across all tracks, always through the
        ''' surface-intersection construction, whatever the embankment settings. The ground surface
        ''' is read once for the column and shared by every track. Unlike the other strip builders,
        ''' it widens a zero-width strip before dividing by its width.
        ''' </summary>
        Public Shared Function returnSurchargeLoadsForTrainsOnly(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                      ByRef int_ColumnIndex As Integer, _
                                      ByRef designSection As SummaryTableBuilder.DesignSection, _
                                      ByRef int_WallIndex As Integer, _
                                      ByRef dbl_LoadFactor As Double, ByRef bbb_ProjectModel As CountryLookup.ProjectModel) As List(Of SurchargeCalculations.Surcharge)

            'This calculated surcharge loads for trains on embankments 

            Dim tmp_SlopeAnalysis As New SlopeStability2.SlopeAnalysis
            ' Add surface group segments
            Dim tmp_Msurface() As Double, tmp_Esurface() As Double

            Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)

            Dim out As New List(Of SurchargeCalculations.Surcharge)

            ' Factor sets how far a zero-width strip is widened: the GetDouble(9) constant, or the
            ' GetDouble(17) constant when UnitSystem is above 1.
            Dim Factor As Double = BinaryResources.GetDouble(9)

            If designSection.ProjectInfo.UnitSystem > 1 Then Factor = BinaryResources.GetDouble(17)

            ' Intersection points and corner indices are declared outside the track loop and
            ' overwritten for every position.
            Dim tmp_LoadPoint As GraphDrawing2.DataPoint
            Dim tmp_IpSurface As GraphDrawing2.DataPoint
            Dim iCorner As Integer, iIntersect As Integer

            For Each aaa_TrainTrack As RailwayModel.TrackConfiguration In aaa_List_TrainTracks

                '1. If embankment is present, distribute load to the base of the embankment
                Dim Y As Double

                Dim List_Y As New List(Of Double)
                Dim List_X As New List(Of Double)
                Dim List_LongitudeStation As New List(Of Double)

                Dim bln_ApplyAtEmbankmentBottom As Boolean

                ' Embankment tracks put both positions of each train at the track's Elevation.
                ' Other tracks use ground level per position.
                If aaa_TrainTrack.HasEmbankment = True Then
                    If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                    Y = aaa_TrainTrack.Elevation
                    For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                        Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                        List_X.AddRange(List_dblTrackPos)
                        List_Y.Add(aaa_TrainTrack.Elevation)
                        List_Y.Add(aaa_TrainTrack.Elevation)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    Next
                Else


                    For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                        Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                        List_X.AddRange(List_dblTrackPos)
                        For j As Integer = 0 To List_dblTrackPos.Count - 1
                            Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                            List_Y.Add(Y)
                            List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                        Next
                    Next
                End If


                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If

                    ' When both ends round to the same x at three decimals, they are pushed apart
                    ' by Factor / GetDouble(11) each way. The divisor below then becomes about
                    ' twice that amount instead of zero.
                    If Math.Round(tmp_IpSurface.X, 3) = Math.Round(tmp_LoadPoint.X, 3) Then
                        tmp_IpSurface.X += Factor / BinaryResources.GetDouble(11)
                        tmp_LoadPoint.X += -Factor / BinaryResources.GetDouble(11)
                    End If

                    ' Load per unit width over the possibly widened strip, then end pressures by
                    ' the same ratios as the other strip builders.
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)

                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)
                    ' Every strip is kept in out, in track order and then position order.
                    out.Add(Line)
                Next

            Next

            Return out
        End Function

        ''' <summary>
        ''' Sums over tracks like CalculateTrainTrackLoadsAtPoint, but each track goes through the
        ''' _Qz chain, which uses the SZ calculators and takes no point index. An empty list returns
        ''' the GetDouble(8) constant.
        ''' </summary>
        Public Shared Function CalculateTrainTrackLoadsAtPoint_Qz(ByRef aaa_List_TrainTracks As List(Of RailwayModel.TrackConfiguration), _
                                                                  ByVal int_ColumnIndex As Integer, _
                                                                  ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                                                  ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                                                  ByVal int_WallIndex As Integer, _
                                                                  ByRef designSection As SummaryTableBuilder.DesignSection, _
                                                                  ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                                                  ByRef bbb_Int_ActiveSide As Integer, _
                                                                  ByRef bbb_str_CalculationDetails As String, _
                                                                  ByRef bbb_int_Count As Integer, _
                                                                  ByRef bbb_List_TrackPts As Boolean, _
                                                                  ByRef bbb_dbl_LoadFactor As Double, _
                                                                  ByRef bbb_Bool_InvertLatPres As Boolean, _
                                                                  ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                                                  ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                                                  ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                                                  ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                                                  ByRef bbb_Wall As WallDesign.Wall, _
                                                                  ByRef bbb_LogFile As FileUtilities.LogFile, _
                                                                  ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                                                  ByRef dbl_PointX As Double, _
                                                                  ByRef dbl_PointY As Double, _
                                                                  ByRef dbl_PointZ As Double, _
                                                                  ByRef dbl_PointDepth As Double) As Double

            If aaa_List_TrainTracks.Count = 0 Then Return BinaryResources.GetDouble(8)

            Dim dbl_sum As Double

            For i As Integer = 0 To aaa_List_TrainTracks.Count - 1

                dbl_sum += CalculateTrainTrackLoadAtPoint_Qz(aaa_List_TrainTracks(i), int_ColumnIndex, bbb_ProjectStage, _
                                                 bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                                 bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                                 bbb_List_TrackPts, bbb_dbl_LoadFactor, bbb_Bool_InvertLatPres, _
                                                 bbb_ArchTrain_Inputs, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                                 bbb_InteractingWall, bbb_Wall, bbb_LogFile, bbb_ProjectModel, _
                                                 dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth)

            Next

            Return dbl_sum
        End Function


        ''' <summary>
        ''' Same gating and two-part sum as CalculateTrainTrackLoadAtPoint. Here every TrainLoadType
        ''' case leaves dbl_LoadFactor at the GetDouble(9) constant, so the load type changes only
        ''' int_SC_Stages.
        ''' </summary>
        Public Shared Function CalculateTrainTrackLoadAtPoint_Qz(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                            ByVal int_ColumnIndex As Integer, _
                                            ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                            ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                            ByVal int_WallIndex As Integer, _
                                            ByRef designSection As SummaryTableBuilder.DesignSection, _
                                            ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                            ByRef bbb_Int_ActiveSide As Integer, _
                                            ByRef bbb_str_CalculationDetails As String, _
                                            ByRef bbb_int_Count As Integer, _
                                            ByRef bbb_List_TrackPts As Boolean, _
                                            ByRef bbb_dbl_LoadFactor As Double, _
                                            ByRef bbb_Bool_InvertLatPres As Boolean, _
                                            ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                            ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                            ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                            ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                            ByRef bbb_Wall As WallDesign.Wall, _
                                            ByRef bbb_LogFile As FileUtilities.LogFile, _
                                            ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                            ByRef dbl_PointX As Double, _
                                            ByRef dbl_PointY As Double, _
                                            ByRef dbl_PointZ As Double, _
                                            ByRef dbl_PointDepth As Double) As Double

            'First We check whether train track is active
            Dim bln_ApplyLoad As Boolean
            Dim int_SC_Stages As Integer

            ' Same IsActive cap by the last entry as the other per-track entry points.
            Dim int_Min As Integer = Math.Min(int_ColumnIndex, aaa_TrainTrack.IsActive.Count - 1)

            If aaa_TrainTrack.IsActive(int_Min) = False Then Return BinaryResources.GetDouble(8)

            ' The wall test on CenterX gates both parts, as in the SH chain.
            If designSection.ListOfWallsAtX(aaa_TrainTrack.CenterX, 0).Contains(int_WallIndex) = False Then Return BinaryResources.GetDouble(8)

            'Adjust Load Factors based on simulated track type and arema flag:
            Dim dbl_LoadFactor As Double
            dbl_LoadFactor = BinaryResources.GetDouble(9)
            int_SC_Stages = 0
            Select Case aaa_TrainTrack.TrainLoadType
                Case 0 'AASHTO 70% dead
                    dbl_LoadFactor = BinaryResources.GetDouble(9)
                Case 1 'AASHTO 100 % dead ie. equipment loadings
                    dbl_LoadFactor = BinaryResources.GetDouble(9)
                Case 2 'STRIP SIMULATIN OF TRACK LOADS
                    int_SC_Stages = 2
                Case 3 'AREMA
                    dbl_LoadFactor = BinaryResources.GetDouble(9)
                Case Else
                    int_SC_Stages = designSection.FootingCount
            End Select
            Dim dbl_Return As Double
            dbl_Return = CalculateTrainTrackStageLoadsAtPoint_Qz(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                             bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                             bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                             bbb_List_TrackPts, bbb_dbl_LoadFactor, False, bbb_Bool_InvertLatPres, _
                                             bbb_ArchTrain_Inputs, int_SC_Stages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                             bbb_InteractingWall, bbb_Wall, dbl_LoadFactor, bbb_LogFile, bbb_ProjectModel, _
                                             dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth)

            'Adjust Load Factors based on simulated embankment type
            Dim dbl_EmbLoadFactor As Double = BinaryResources.GetDouble(9)
            int_SC_Stages = 0
            ' Case 3 also keeps the GetDouble(9) constant here, so dbl_EmbLoadFactor is the same
            ' for every EmbankmentLoadType.
            Select Case aaa_TrainTrack.EmbankmentLoadType
                Case 3
                    dbl_EmbLoadFactor = BinaryResources.GetDouble(9)
                Case 0
                    int_SC_Stages = 2
                Case 1
                    int_SC_Stages = 3
                Case 2
                Case Else
                    int_SC_Stages = designSection.FootingCount
            End Select

            Dim dbl_OtherLoads As Double = CalculateTrainEmbankmentLoadAtPoint_Qz(aaa_TrainTrack, int_ColumnIndex, bbb_ProjectStage, _
                                         bbbb_WaterLevel, int_WallIndex, designSection, bbb_GeneralSettings, _
                                         bbb_Int_ActiveSide, bbb_str_CalculationDetails, bbb_int_Count, _
                                         bbb_List_TrackPts, bbb_dbl_LoadFactor, bln_ApplyLoad, bbb_Bool_InvertLatPres, _
                                         bbb_ArchTrain_Inputs, int_SC_Stages, bbb_B3iN_LoadOnWallDirection, aaa_List_IncludeBaseStrength, _
                                         bbb_InteractingWall, dbl_EmbLoadFactor, bbb_LogFile, bbb_ProjectModel, _
                                         dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth)


            ' The train and embankment results are added as returned by the SZ chain.
            Return dbl_Return + dbl_OtherLoads
        End Function

        ''' <summary>
        ''' Same construction as CalculateTrainTrackStageLoadsAtPoint, but line loads are marked
        ''' Type 1 and the results come from Calculate_SZ_LineLoads_AtPoint or
        ''' Calculate_SZ_StripLoads_AtPoint. Each branch returns directly, so no running output
        ''' variable is kept.
        ''' </summary>
        Public Shared Function CalculateTrainTrackStageLoadsAtPoint_Qz(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                             ByVal int_ColumnIndex As Integer, _
                                             ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                             ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                             ByVal int_WallIndex As Integer, _
                                             ByRef designSection As SummaryTableBuilder.DesignSection, _
                                             ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                             ByRef bbb_Int_ActiveSide As Integer, _
                                             ByRef bbb_str_CalculationDetails As String, _
                                             ByRef bbb_int_Count As Integer, _
                                             ByRef bbb_List_TrackPts As Boolean, _
                                             ByRef bbb_dbl_LoadFactor As Double, _
                                             ByRef bbb_bln_ApplyLoad As Boolean, _
                                             ByRef bbb_Bool_InvertLatPres As Boolean, _
                                             ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                             ByRef int_NumberOfEarthPressures As Integer, _
                                             ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                             ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                             ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                             ByRef bbb_Wall As WallDesign.Wall, _
                                             ByRef dbl_LoadFactor As Double, _
                                             ByRef bbb_LogFile As FileUtilities.LogFile, _
                                             ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                             ByRef dbl_PointX As Double, _
                                             ByRef dbl_PointY As Double, _
                                             ByRef dbl_PointZ As Double, _
                                             ByRef dbl_PointDepth As Double) As Double

            '1. If embankment is present, distribute load to the base of the embankment
            Dim Y As Double

            Dim List_Y As New List(Of Double)
            Dim List_X As New List(Of Double)
            Dim List_LongitudeStation As New List(Of Double)
            Dim bln_ApplyAtEmbankmentBottom As Boolean

            ' Distribution to the base is chosen from the same two track flags as in the other
            ' chains.
            If aaa_TrainTrack.HasEmbankment = True Then
                If aaa_TrainTrack.EmbankTrain_DistributeToBase Then bln_ApplyAtEmbankmentBottom = True
                Y = aaa_TrainTrack.Elevation
                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1
                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_Y.Add(aaa_TrainTrack.Elevation)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)
                    List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                Next
            Else


                For i As Integer = 0 To aaa_TrainTrack.Trains.Count - 1

                    Dim List_dblTrackPos As List(Of Double) = aaa_TrainTrack.Trains(i).GetListOfTrackPositions(aaa_TrainTrack.CenterX)

                    List_X.AddRange(List_dblTrackPos)

                    For j As Integer = 0 To List_dblTrackPos.Count - 1

                        Y = SurfaceCalculations.Y_SurfaceGeneral(int_ColumnIndex, List_dblTrackPos(j), designSection, bbb_ProjectModel)
                        List_Y.Add(Y)
                        List_LongitudeStation.Add(aaa_TrainTrack.Trains(i).LoadValue)

                    Next

                Next
            End If

            ' Both start at 0 by VB default and are handed by position to the SZ calculators.
            Dim dbl_ExtraLineLoad As Double
            Dim dbl_ExtraStripLoad As Double

            If bln_ApplyAtEmbankmentBottom = False Then

                Dim List_Lines As New List(Of LineLoads.LineLoad)

                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, int_ColumnIndex)

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor
                    ' Line loads in this chain are Type 1, as in ReturnLineLoadsForTracks.
                    tmp_Line.Type = 1

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    tmp_Line.CutOffAboveElevation = True

                    List_Lines.Add(tmp_Line)
                Next
                ' All lines go to Calculate_SZ_LineLoads_AtPoint with dbl_ExtraLineLoad and the
                ' first case. No point index, solver or project model is passed.
                Return SoilSpringSetup.MseCalculator.Calculate_SZ_LineLoads_AtPoint(int_ColumnIndex, List_Lines, dbl_PointX, dbl_PointY, _
                                                dbl_PointZ, dbl_PointDepth, bbbb_WaterLevel, designSection, _
                                                dbl_ExtraLineLoad, bbb_GeneralSettings.Cases(0))

            Else


                ' Add surface group segments
                Dim tmp_Msurface() As Double, tmp_Esurface() As Double

                ' The ground surface for this column, fetched once for every position's searches.
                Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(int_ColumnIndex, designSection, tmp_Msurface, tmp_Esurface, True)
                Dim tmp_IpSurface As GraphDrawing2.DataPoint
                Dim iCorner As Integer, iIntersect As Integer
                Dim tmp_LoadPoint As GraphDrawing2.DataPoint

                Dim tmp_List_LineLoadOnFill As New List(Of SurchargeCalculations.Surcharge)
                For i As Integer = 0 To List_X.Count - 1

                    Dim tmp_Line As New LineLoads.LineLoad

                    Call SummaryTableBuilder.RedimLineLoad(tmp_Line, designSection.GetNumberOfStages())

                    tmp_Line.XPosition = List_X(i)
                    tmp_Line.ZPositions(int_ColumnIndex) = List_Y(i)

                    tmp_Line.IsSurface = True
                    tmp_Line.IsActive(int_ColumnIndex) = True
                    tmp_Line.WallIndex = int_WallIndex
                    tmp_Line.PzLoads(int_ColumnIndex) = List_LongitudeStation(i) * dbl_LoadFactor
                    tmp_Line.Type = 1

                    tmp_Line.name = "Load " & i + 1 & " = " & Math.Round(tmp_Line.PzLoads(int_ColumnIndex), designSection.ProjectInfo.DecimalPlaces)
                    tmp_Line.name = tmp_Line.name & designSection.ProjectInfo.ForceUnit

                    ' Find point where line intersects with ground surface
                    Dim bln_willIntersect As Boolean = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(9), tmp_LoadPoint.X, tmp_LoadPoint.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_LoadPoint.X = List_X(i)
                        tmp_LoadPoint.Y = List_Y(i)
                    End If

                    bln_willIntersect = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(List_X(i), List_Y(i), BinaryResources.GetDouble(3), tmp_IpSurface.X, tmp_IpSurface.Y, tmp_Msurface, tmp_Esurface, True, iCorner, iIntersect)

                    If bln_willIntersect = False Then
                        tmp_IpSurface.X = List_X(i)
                        tmp_IpSurface.Y = List_Y(i)
                    End If


                    ' Same spread and end ratios as in the SH chain, built from the factored line
                    ' load of this position.
                    Dim dbl_pz As Double = tmp_Line.PzLoads(int_ColumnIndex) / (tmp_IpSurface.X - tmp_LoadPoint.X)

                    Dim dbl_Z2 As Double = BinaryResources.GetDouble(17) * (tmp_IpSurface.Y + tmp_LoadPoint.Y)
                    Dim dbl_Q1 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_LoadPoint.Y)
                    Dim dbl_Q2 As Double = dbl_pz * (List_Y(i) - dbl_Z2) / (List_Y(i) - tmp_IpSurface.Y)

                    Dim Line As New SurchargeCalculations.Surcharge
                    Line.Type = 1
                    Line.IsSurface = True
                    Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                    Line.X1 = tmp_LoadPoint.X
                    Line.X2 = tmp_IpSurface.X

                    Line.Name = "Load Strip " & Math.Round(Line.GetX(0), 3) & " to " & Math.Round(Line.GetX(1), 3)
                    Line.Stages(int_ColumnIndex).qZ1 = dbl_Q1
                    Line.Stages(int_ColumnIndex).qZ2 = dbl_Q2
                    Line.SetActive(int_ColumnIndex, True)

                    Line.WallIndex = int_WallIndex
                    Line.ActiveIndices = New List(Of Integer)
                    Line.ActiveIndices.Add(int_WallIndex)

                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                    tmp_List_LineLoadOnFill.Add(Line)

                Next

                ' Strips go to Calculate_SZ_StripLoads_AtPoint with dbl_ExtraStripLoad and a
                ' literal False. bbb_bln_ApplyLoad is not forwarded in this chain.
                Return SoilSpringSetup.MseCalculator.Calculate_SZ_StripLoads_AtPoint(int_ColumnIndex, tmp_List_LineLoadOnFill, dbl_PointX, dbl_PointY, dbl_PointZ, _
                                   dbl_PointDepth, bbbb_WaterLevel, bbb_ProjectStage, designSection, dbl_ExtraStripLoad, False, bbb_GeneralSettings.Cases(0), bbb_ProjectModel)

            End If
        End Function

        ''' <summary>
        ''' Same embankment strips as CalculateTrainEmbankmentLoadAtPoint, evaluated with
        ''' Calculate_SZ_StripLoads_AtPoint. The guards return the GetDouble(8) constant so the
        ''' caller's sum stays defined.
        ''' </summary>
        Public Shared Function CalculateTrainEmbankmentLoadAtPoint_Qz(ByRef aaa_TrainTrack As RailwayModel.TrackConfiguration, _
                                              ByVal int_ColumnIndex As Integer, _
                                              ByRef bbb_ProjectStage As WallAnalysis.WallSolver, _
                                              ByRef bbbb_WaterLevel As StageListHelpers.StageSettings, _
                                              ByVal int_WallIndex As Integer, _
                                              ByRef designSection As SummaryTableBuilder.DesignSection, _
                                              ByRef bbb_GeneralSettings As SoilCodeDefaults.SoilCodeSet, _
                                              ByRef bbb_Int_ActiveSide As Integer, _
                                              ByRef bbb_str_CalculationDetails As String, _
                                              ByRef bbb_int_Count As Integer, _
                                              ByRef bbb_List_TrackPts As Boolean, _
                                              ByRef bbb_dbl_LoadFactor As Double, _
                                              ByRef bbb_bln_ApplyLoad As Boolean, _
                                              ByRef bbb_Bool_InvertLatPres As Boolean, _
                                              ByRef bbb_ArchTrain_Inputs As FormulaFormatting.FractionBuilder, _
                                              ByRef int_NumberOfEarthPressures As Integer, _
                                              ByRef bbb_B3iN_LoadOnWallDirection As BoringHelpers.Boring, _
                                              ByRef aaa_List_IncludeBaseStrength As List(Of EarthPressure.SoilLayer2), _
                                              ByRef bbb_InteractingWall As WallAnalysis.RetainingWall, _
                                              ByRef dbl_LoadFactor As Double, _
                                              ByRef bbb_LogFile As FileUtilities.LogFile, _
                                              ByRef bbb_ProjectModel As CountryLookup.ProjectModel, _
                                              ByRef dbl_PointX As Double, _
                                              ByRef dbl_PointY As Double, _
                                              ByRef dbl_PointZ As Double, _
                                              ByRef dbl_PointDepth As Double) As Double


            ' Starts at 0 and is handed by position to the strip calculator at the end.
            Dim dbl_ExtraStripLoad As Double

            If aaa_TrainTrack.HasEmbankment = False Then Return BinaryResources.GetDouble(8)
            If aaa_TrainTrack.EmbankmentProfiles Is Nothing Then Return BinaryResources.GetDouble(8)
            ' The profile for this column must exist in the list. A profile with no points returns
            ' the floor constant at once.
            If aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count = 0 Then Return BinaryResources.GetDouble(8)

            'This calculates a stripload surcharge reaching down to the nsx profile defined by the sloping side of the embankment
            '   and back up to the nsx profile defined by the end of the Train tracks

            Dim dbl_Y1 As Double
            Dim dbl_Y2 As Double
            Dim dbl_Z1 As Double
            Dim dbl_Z2 As Double

            Dim dbl_gammabal As Double = aaa_TrainTrack.gammaBallast * designSection.ProjectInfo.UnitWeightFactor

            Dim List_Lines As New List(Of SurchargeCalculations.Surcharge)

            For i As Integer = 0 To aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points.Count - 2

                Dim Line As New SurchargeCalculations.Surcharge
                Line.Type = 0
                Line.IsSurface = True
                Call SummaryTableBuilder.Redim_SurchargeNstages(Line, designSection.GetNumberOfStages())

                Line.X1 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).X
                Line.X2 = aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).X

                Line.Name = "Embankment Load Strip from x1=" & Math.Round(Line.GetX(0), 3) & " to x2=" & Math.Round(Line.GetX(1), 3)

                dbl_Y1 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(0), int_ColumnIndex)
                dbl_Y2 = aaa_TrainTrack.TopEmbankmentElevAtX(Line.GetX(1), int_ColumnIndex)

                ' dbl_LoadFactor is the embankment factor from the caller, which in this chain is
                ' always the GetDouble(9) constant.
                dbl_Z1 = Math.Max(dbl_gammabal * (dbl_Y1 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))
                dbl_Z2 = Math.Max(dbl_gammabal * (dbl_Y2 - aaa_TrainTrack.EmbankmentProfiles(int_ColumnIndex).Points(i + 1).Y) * dbl_LoadFactor, BinaryResources.GetDouble(8))

                Line.Stages(int_ColumnIndex).qZ1 = dbl_Z1
                Line.Stages(int_ColumnIndex).qZ2 = dbl_Z2

                Line.SetActive(int_ColumnIndex, True)
                Line.WallIndex = int_WallIndex
                Line.ActiveIndices = New List(Of Integer)
                Line.ActiveIndices.Add(int_WallIndex)
                Call SummaryTableBuilder.AdjustSurfaceSurcharge(Line, designSection)

                List_Lines.Add(Line)
            Next

            ' All segments are evaluated in one call, with a literal False in the same position as
            ' in the train strip call.
            Return SoilSpringSetup.MseCalculator.Calculate_SZ_StripLoads_AtPoint(int_ColumnIndex, List_Lines, dbl_PointX, dbl_PointY, dbl_PointZ, dbl_PointDepth, _
                                                                   bbbb_WaterLevel, bbb_ProjectStage, designSection, dbl_ExtraStripLoad, False, bbb_GeneralSettings.Cases(0), bbb_ProjectModel)

        End Function


    End Class

End Module
