Partial Friend Module SlopeStability2

    Public Sub SoilNails_SetUltSkin(ByRef aSPS As SummaryTableBuilder.DesignSection, ByRef aStage As Integer, ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aGW As BoringHelpers.Boring, ByRef POISSON_USE As Boolean, ByRef SpecifiedPoissonGeo_Used As Boolean, ByRef oWall As CountryLookup.ProjectModel)
        ' An empty nail list returns at once, so no stage count is read and no nail is touched.
        If aSPS.SoilNails.Count = 0 Then Exit Sub
        ' Any exception ends the whole loop without notice, so nails after a failing one keep
        ' their previous skin friction values for this stage.
        Try
            Dim nSoil_NailsSoil As Integer = aSPS.SoilNails.Count - 1
            Dim nStageCount As Integer = aSPS.GetNumberOfStages
            For i = 0 To nSoil_NailsSoil
                ' Nails not active in aStage are skipped and keep whatever node skin frictions
                ' they already had. Each active nail receives the soil layers, groundwater boring,
                ' code set, both Poisson options and the project model's Slots.
                If aSPS.SoilNails(i).IsActive(aStage) Then aSPS.SoilNails(i).SetNailSkinFrictionsAtEachNode(aStage, aSPS, aGW, aSoil, aConc, POISSON_USE, SpecifiedPoissonGeo_Used, oWall.Slots, oWall)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ' Each nail's elements for all stages, from its division count and element length, as SoilrEINF_SetElementsAll
    ' sets up the soil reinforcements
    Public Sub SoilNails_SetElementsAll(ByRef aSPS As SummaryTableBuilder.DesignSection)
        ' With no soil nails nothing is built and the stage count is never read.
        If aSPS.SoilNails.Count = 0 Then Exit Sub
        Try
            Dim nStageCount As Integer = aSPS.GetNumberOfStages
            For i = 0 To aSPS.SoilNails.Count - 1
                ' Every nail gets its elements for all stages in one call, and the third value
                ' passed is the nail's DesignLoad. An exception from any nail ends the loop
                ' silently, leaving later nails without new elements.
                aSPS.SoilNails(i).SetNailElements(nStageCount, aSPS.SoilNails(i).nDIV, aSPS.SoilNails(i).DesignLoad)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies a bearing plate's size, section modulus, material indices, opening settings and shape
    ''' onto target. Fields not assigned here stay as they already were in target.
    ''' </summary>
    Public Sub CopyBplate(ByVal source As BearingPlate, ByRef target As BearingPlate, ByVal copyTags As Boolean)
        target.Name = source.Name

        target.Width = source.Width
        target.Thickness = source.Thickness
        target.SectionModulus = source.SectionModulus
        target.IsConcrete = source.IsConcrete
        target.ConcMatIndex = source.ConcMatIndex
        target.SteelMatIndex = source.SteelMatIndex
        target.Dopen = source.Dopen
        target.Btop = source.Btop
        target.HasOpening = source.HasOpening
        target.ShapeType = source.ShapeType

        ' TAG is copied only on request, so a duplicated plate can keep the tag target already
        ' had.
        If copyTags Then target.TAG = source.TAG

    End Sub

    ''' <summary>
    ''' Fills aList with the default bearing plates for the project's unit system. The new plate
    ''' serves only to call SetDefault, which receives the list and the copyTags flag.
    ''' BearingPlatesFromString falls back to this for data older than 6.0301.
    ''' </summary>
    Public Sub CreateDefaultBearingPlates(ByRef US As ProjectInfoHelper.ProjectInfo2, ByVal copyTags As Boolean, ByRef aList As List(Of BearingPlate))

        Dim t1 As New BearingPlate(False)

        t1.SetDefault(aList, US.UnitSystem, copyTags)

    End Sub

    ''' <summary>
    ''' Builds the plate block for version 6.0301 and later; older versions get an empty string and
    ''' so carry no plate block. The layout is "&lt;Bearing_Plates&gt;", the upper index,
    ''' "&lt;Bearing_Plates_Count&gt;", each plate's own ToString text, then
    ''' "&lt;/Bearing_Plates&gt;".
    ''' </summary>
    Public Function BearingPlatesToString(ByRef aList As List(Of BearingPlate), ByRef VERv As Double, ByRef NL As String) As String
        Dim aText As String = ""

        If VERv >= 6.0301 Then
            aText = aText & "<Bearing_Plates>"
            ' The number written is the last index, not the count: two plates give "1", and both
            ' an empty and a missing list give "-1". BearingPlatesFromString loops 0 To that
            ' value, so writer and reader must keep this convention together.
            Dim nCount As Integer
            If aList Is Nothing Then
                nCount = -1
            Else
                nCount = aList.Count - 1
            End If
            aText = aText & nCount & "<Bearing_Plates_Count>"

            ' A negative index writes no plates, so an empty list and a missing list produce
            ' identical text.
            If nCount >= 0 Then
                For i = 0 To nCount
                    aText = aText & aList(i).ToString(NL, VERv)
                Next
            End If

            aText = aText & "</Bearing_Plates>"
        End If

        Return aText

    End Function

    ''' <summary>
    ''' Rebuilds aList from aText starting at sPos, which moves past the plate block so the caller
    ''' can go on reading. The list is cleared first, so earlier contents never survive.
    ''' </summary>
    Public Sub BearingPlatesFromString(ByRef aText As String, ByRef aList As List(Of BearingPlate), ByRef sPos As Integer, ByRef VERv As Double, ByRef NL As String, ByRef US As ProjectInfoHelper.ProjectInfo2)
        aList.Clear()

        ' Must use the same version threshold as BearingPlatesToString; below it the text holds no
        ' plate block and sPos is not moved.
        If VERv >= 6.0301 Then
            ' Reads and discards the first token, matching the opening tag the writer puts before
            ' the index.
            UnitConversions.GetTextToCharNew(aText, sPos)
            ' The value read is the last index, not the count. CInt throws on text that is not a
            ' number, and nothing in this method catches it.
            Dim nCount As Integer = CInt(UnitConversions.GetTextToCharNew(aText, sPos))

            ' A negative index, as written for an empty or missing list, reads no plates and
            ' leaves the list empty.
            If nCount >= 0 Then
                ' Each plate parses its own fields and moves sPos on, so plates are read back in
                ' the order they were written.
                For i = 0 To nCount
                    Dim t1 As New BearingPlate(False)
                    t1.FromString(aText, sPos, NL, VERv)
                    aList.Add(t1)
                Next
            Else
                aList.Clear()
            End If

            ' Consumes the token after the last plate, matching the closing tag the writer
            ' appends.
            UnitConversions.GetTextToCharNew(aText, sPos)

        Else
            ' Older data gets the default plate set for the project's unit system, with tags
            ' copied.
            CreateDefaultBearingPlates(US, True, aList)
        End If

    End Sub

    ''' <summary>
    ''' Clears the stored results of every facing in aSPS.Nails by calling ResetResults with the
    ''' section. Any exception ends the loop without notice, so later facings keep their old
    ''' results.
    ''' </summary>
    Public Sub SoilNailsFacing_ResetResults(ByRef aSPS As SummaryTableBuilder.DesignSection)
        If aSPS.Nails.Count = 0 Then Exit Sub
        Try
            Dim nSoil_NailsSoil As Integer = aSPS.Nails.Count - 1
            Dim nStageCount As Integer = aSPS.GetNumberOfStages
            For i = 0 To nSoil_NailsSoil
                Call aSPS.Nails(i).ResetResults(aSPS)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Computes all-stage capacities of every facing for stage aStage. Each facing receives its own
    ''' list index, the concrete code that ConcCodeIndex selects in SlabDesign.MaterialCodes, and
    ''' the project model's concrete and rebar steel.
    ''' </summary>
    Public Sub SoilNailFacings_CalculateCapacities(ByRef aSPS As SummaryTableBuilder.DesignSection, ByVal aStage As Integer, ByRef aTheme As CountryLookup.ProjectModel)
        Try

            If aSPS.Nails.Count = 0 Then Exit Sub
            Dim nSoil_NailsSoil As Integer = aSPS.Nails.Count - 1
            For i = 0 To nSoil_NailsSoil
                ' The inner Try keeps one facing's failure from stopping the rest. The outer Try
                ' only guards the count check and the loop itself.
                Try
                    Call aSPS.Nails(i).CalculateCapacitiesAllStages(i, aStage, SlabDesign.MaterialCodes(aSPS.ConcCodeIndex), aTheme.Concrete, aTheme.RebarSteel, aSPS.ProjectInfo, aTheme)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes the facing at index aMat. An index out of range, or a list that is Nothing, raises
    ''' an exception that is absorbed, and the list is left unchanged.
    ''' </summary>
    Public Sub DeleteSoilNailFacing(ByRef aList_SoilNailFacing As List(Of NailFacing), ByRef aMat As Integer)

        Try
            aList_SoilNailFacing.RemoveAt(aMat)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the usable tension of reinforcement j as the smaller of its geotechnical capacity at
    ''' the current slip surface and its structural allowable PallSTR(j). SLmaxx and SLminy are
    ''' passed by reference into the PallGEO and PultGEO slots, so they may come back holding
    ''' geotechnical allowable and ultimate values. jSegm is reset to -1 before the geotechnical
    ''' call.
    ''' </summary>
    Public Function CAP_MSE_Reinforcement_Tension(ByRef j As Integer, ByRef SPS As SoilReinforcement.Support, ByRef Slope As SlopeAnalysis, ByRef GW As BoringHelpers.Boring, ByRef SLmaxx As Double, ByRef SLminy As Double, ByRef dRFaci As Integer, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByRef sp As SummaryTableBuilder.DesignSection, ByRef RetWallX As Double, ByRef RetWallY As Double, ByRef segIndex As Integer, ByRef RFup As Boolean, ByRef jSegm As Integer) As Double

        '...Find MSE capacities...
        jSegm = -1

        Return Math.Min(CAP_MSE_Reinforcement_GEO(j, SPS, Slope, GW, SLmaxx, SLminy, dRFaci, sp.ProjectInfo.UnitSystem, aSoil, aConc, sp, RetWallX, RetWallY, segIndex, RFup, jSegm), SPS.PallSTR(j))

    End Function

    ''' <summary>
    ''' Finds the geotechnical capacity of reinforcement i against the trial surface Slope. It
    ''' places the bonded length along the bar and compares its ends with the slip base, then finds
    ''' where the bar crosses the sliding mass. Unless an early case has already decided the result,
    ''' it asks the child support for the capacity at that crossing. PallGEO and PultGEO are set
    ''' only by the early cases.
    ''' </summary>
    Public Function CAP_MSE_Reinforcement_GEO(ByRef i As Integer, ByRef SPS As SoilReinforcement.Support, ByRef Slope As SlopeAnalysis, ByRef GW As BoringHelpers.Boring, ByRef PallGEO As Double, ByRef PultGEO As Double, ByRef DRsideRFa As Integer, ByRef UnitSystem As Integer, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByRef sp As SummaryTableBuilder.DesignSection, ByRef RetWallX As Double, ByRef RetWallY As Double, ByRef segIndex As Integer, ByRef RFup As Boolean, ByRef jSegm As Integer) As Double


        Dim v1 As Double, v2 As Double, pp As Double, pp1 As Double
        Dim xx As Double, yy As Double, xx1 As Double, yy1 As Double

        ' These crossing outputs are reset, so a caller sees segIndex -1 and RFup False when no
        ' crossing is found.
        segIndex = -1
        RFup = False
        ' SPS.Angle is in degrees. The bar runs from its head at (BaseOffset, Elevation) backward
        ' along this angle, because both offsets below are subtracted.
        Dim angleRad As Double = SPS.Angle * Math.PI / 180
        Dim RF_Interset As Boolean = False
        Dim RFHFPinSlope As Boolean = False

        '=======================================================
        'Check if RF is within geosynthetic area
        xx = SPS.BaseOffset - SPS.Lfree * Math.Cos(angleRad)
        yy = SPS.Elevation - SPS.Lfree * Math.Sin(angleRad)
        ' (xx, yy) is where the free length ends and the bonded length begins, and (xx1, yy1) is
        ' the far end of the bond. For example, a head at (10, 5) with Angle 30, Lfree 3 and Lfix
        ' 5 gives (7.40, 3.50) and (3.07, 1.00).
        xx1 = (SPS.BaseOffset - (SPS.Lfree + SPS.Lfix) * Math.Cos(angleRad))
        yy1 = (SPS.Elevation - (SPS.Lfree + SPS.Lfix) * Math.Sin(angleRad))

        ' The two flags and the elevations pp and pp1 are used as whether each bond end lies
        ' within the sliding surface and the base elevation there.
        Dim IsWithinGEO1 As Boolean = Slope.Y_SlidingSurfaceBase(Slope, xx, pp)
        Dim IsWithinGEO2 As Boolean = Slope.Y_SlidingSurfaceBase(Slope, xx1, pp1)
        ' When the bond start is outside the surface, the result becomes
        ' BinaryResources.GetDouble(8) and the crossing search below starts from the bar head.
        ' That value stands unless a crossing on the left end edge or a slice base clears
        ' RFHFPinSlope.
        If IsWithinGEO1 = False Then
            CAP_MSE_Reinforcement_GEO = BinaryResources.GetDouble(8)
            RFHFPinSlope = True
            xx = SPS.BaseOffset
            yy = SPS.Elevation
        Else
            ' When both bond ends are at or above the base, all three results take
            ' BinaryResources.GetDouble(8) and the function ends without any crossing search. A
            ' point lying exactly on the base takes this branch, not the ones below.
            If (IsWithinGEO1 And IsWithinGEO2) AndAlso ((yy >= pp) = True And (yy1 >= pp1) = True) Then
                CAP_MSE_Reinforcement_GEO = BinaryResources.GetDouble(8)
                PallGEO = BinaryResources.GetDouble(8)
                PultGEO = BinaryResources.GetDouble(8)
                Exit Function
            ElseIf IsWithinGEO1 And (IsWithinGEO2 = False) AndAlso yy <= pp Then
                CAP_MSE_Reinforcement_GEO = BinaryResources.GetDouble(9)
                PallGEO = SPS.PallGEO(i)
                PultGEO = SPS.PultGEO(i)
                RFHFPinSlope = True
                xx = SPS.BaseOffset
                yy = SPS.Elevation
            ElseIf IsWithinGEO1 And IsWithinGEO2 Then
                ' When both bond ends are at or below the base, this is handled like the case
                ' above. Mixed positions, with one end above the base and one below, set nothing
                ' here and leave the decision to the crossing search.
                If (yy <= pp) = True And (yy1 <= pp1) = True Then
                    CAP_MSE_Reinforcement_GEO = BinaryResources.GetDouble(9)
                    PallGEO = SPS.PallGEO(i)
                    PultGEO = SPS.PultGEO(i)
                    RFHFPinSlope = True
                    xx = SPS.BaseOffset
                    yy = SPS.Elevation
                End If
            End If
        End If

        '=======================================================
        '...check if intersects with slope downside boundary.
        Dim aN As Integer = Slope.Slices.GetUpperBound(0)

        ' For DR_Side -1, the left end edge of slice 0 is tested first, from its base up to
        ' LeftHead, and only when that edge has height. A hit counts as a crossing on an end face:
        ' RFup becomes True and the capacity is computed at the end.
        If Slope.Slices(0).LeftHead > Slope.Slices(0).BottomLeftY And Slope.DR_Side = -1 Then
            RF_Interset = GeometryHelpers.LineSegmentsIntesect(Slope.Slices(0).LeftX, Slope.Slices(0).BottomLeftY, Slope.Slices(0).LeftX, Slope.Slices(0).LeftHead,
                       xx, yy, xx1, yy1, v1, v2)

            If RF_Interset Then
                RetWallX = v1
                RetWallY = v2
                segIndex = 0
                RFup = True
                RFHFPinSlope = False
            End If
        End If

        '=======================================================
        'check if intersects with slope upper boundary.
        If RF_Interset = False Then
            ' For DR_Side 1, the right end edge of the last slice is tested the same way. A hit
            ' here sets RFup but leaves RFHFPinSlope as it was, so an earlier in-slope case keeps
            ' its result.
            If Slope.Slices(aN).RightHead > Slope.Slices(aN).BottomLevel And Slope.DR_Side = 1 Then
                RF_Interset = GeometryHelpers.LineSegmentsIntesect(Slope.Slices(aN).RightX, Slope.Slices(aN).BottomLevel, Slope.Slices(aN).RightX, Slope.Slices(aN).RightHead,
                           xx, yy, xx1, yy1, v1, v2)

                If RF_Interset Then
                    RetWallX = v1
                    RetWallY = v2
                    segIndex = aN
                    RFup = True
                End If
            End If
        End If

        ' Slice bases are searched from the driving side. For DR_Side 1 the search runs from slice
        ' aN down; for any other value it runs from slice 0 up. The first crossing found wins.
        If RF_Interset = False Then
            Dim aStart As Integer = 0
            Dim aEnd As Integer = aN
            Dim aStep As Integer = 1
            If Slope.DR_Side = 1 Then
                aStart = aN
                aEnd = 0
                aStep = -1
            End If

            For iSlice = aStart To aEnd Step aStep
                '...check if intersects with slope line segments
                RF_Interset = GeometryHelpers.LineSegmentsIntesect(Slope.Slices(iSlice).LeftX, Slope.Slices(iSlice).BottomLeftY, Slope.Slices(iSlice).RightX, Slope.Slices(iSlice).BottomLevel,
                           xx, yy, xx1, yy1, v1, v2)

                If RF_Interset = True Then
                    RetWallX = v1
                    RetWallY = v2
                    segIndex = iSlice
                    RFHFPinSlope = False
                    Exit For
                End If
            Next

            ' When there is no crossing anywhere, all three results take
            ' BinaryResources.GetDouble(8) and the function returns.
            If RF_Interset = False Then
                CAP_MSE_Reinforcement_GEO = BinaryResources.GetDouble(8)
                PallGEO = BinaryResources.GetDouble(8)
                PultGEO = BinaryResources.GetDouble(8)
                Exit Function
            End If
        End If

        ' When an early case has left RFHFPinSlope True, the function returns the value that case
        ' set. Otherwise the child support computes the capacity at the crossing point, using the
        ' section geometry and the driving side DRsideRFa.
        If RFHFPinSlope = False Then

            CAP_MSE_Reinforcement_GEO = SPS.ChildSupports(i).ReturnIntersectionGeoCap(i, DRsideRFa, RetWallX, RetWallY, RFHFPinSlope, sp.Geometry, jSegm, False)

        End If

    End Function

    Partial Public Class SlopeAnalysis

        Public Area As Double

        Public IsCircular As Boolean = False
        Public HasSurcharge As Boolean = False
        Public BackwardEi As Boolean = False

        Public LeftForce As Double : Public Bias As Double
        Public StartPoint As GraphDrawing2.DataPoint

        ''' <summary>
        ''' ExtraXs through EarthquakeVerticalForces are sized to one entry per control point by
        ''' InitializeDesignSectionAndSlidingMass, or set to Nothing when the section has none.
        ''' </summary>
        Public ExtraXs() As Double
        Public ExtraYs() As Double
        Public EarthquakeHorizontalForces() As Double
        Public EarthquakeVerticalForces() As Double

        Public Anchors() As GraphDrawing2.DataPoint
        Public AnchorForces() As Double
        Public ExternalPressure As Double

        Public Constraints As New List(Of InterslicePoint)
        Private SurfaceLineFlags As New Dictionary(Of SurfaceLineModule.SurfaceLine, Boolean)
        Private ParentAnalysis As SlopeAnalysis = Nothing
        Private _particles() As Particle
        Private CurrentForces As SearchBounds
        Private CurrentLoads As SwarmStatistics
        Private LastFactorOfSafety As Double

        Private _random As Random

        ''' <summary>
        ''' Runs the sliding analysis for stage ai. It checks the stage's main surface line, settles
        ''' the driving side, and builds the ground surface arrays and sliding mass. It then runs
        ''' the search chosen in aSettings. When a case has a result, it derives base stresses,
        ''' interslice elevations and nail and facing checks from the critical surface in SS.
        ''' </summary>
        Public Sub AnalyzeSlopeStability(ByRef ai As Integer, ByRef aSPS As SummaryTableBuilder.DesignSection, ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByVal IsSegExists As Integer, ByRef aGW As BoringHelpers.Boring, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aSettings As SlopeSearchSettings, ByRef ST As Integer, ByRef AsTbl(,) As SlipPoint, ByRef SS As SlopeAnalysis, ByRef GUI_Result As TextBox, ByRef GUI_showgrapics As Integer, ByRef ShowTable As Boolean, ByRef ShowReport As Boolean, ByRef MainForm As HelixPile.FormMainNew, ByRef oCrack As FileUtilities.LogFile, ByRef replace_slicebaseCrack As Boolean, ByRef oWall As CountryLookup.ProjectModel)

            ' Clears surfaces kept on the main form from an earlier run; this is skipped when no
            ' form is given.
            If MainForm IsNot Nothing Then MainForm.ClearTemporarySurfaceList()

            Dim waterIndex As Integer
            Dim SlopsBaseX() As Double
            Dim SlopsBaseY() As Double
            Dim SlopeMaxX As Double
            Dim SlopeMinY As Double

            Call UnitConversions.Update_TXTbox(GUI_Result, "Calculating sliding stability...")
            ' cv is cleared when the stage has no main surface line, no point array, or an empty
            ' one; otherwise it is left as it was.
            If aSPS.Walls(0).Stages(ai).MainSurfaceLine Is Nothing Then
                aSPS.Walls(0).Stages(ai).cv = False
            ElseIf aSPS.Walls(0).Stages(ai).MainSurfaceLine.Points Is Nothing Then
                aSPS.Walls(0).Stages(ai).cv = False
            ElseIf aSPS.Walls(0).Stages(ai).MainSurfaceLine.Points.GetUpperBound(0) < 0 Then
                aSPS.Walls(0).Stages(ai).cv = False
            End If

            ' IsSegExists holds the driving side and is passed by value, so settling it here never
            ' changes the caller's variable. A value of 0 asks for the side to be found, with -1
            ' as the fallback.
            If IsSegExists = 0 Then
                IsSegExists = -1
                ' Without a right wall, a ground surface that starts lower on the left than it
                ' ends on the right gives side 1; left Y 2 against right Y 5 gives 1. Otherwise
                ' SoilSpringSetup.DrivingSide decides, using water entry 0 because waterIndex is
                ' never assigned.
                If aSPS.UseRightWall = False Then
                    '...no right retaining wall defined
                    If aSPS.Walls(0).Stages(ai).LeftSurface(0).Y < aSPS.Walls(0).Stages(ai).RightSurface(aSPS.Walls(0).Stages(ai).RightSurface.GetUpperBound(0)).Y Then
                        IsSegExists = 1
                    Else
                        IsSegExists = SoilSpringSetup.DrivingSide(ai, aSPS.Walls(0).Settings, aSPS.Walls(0).Stages(ai), aSPS.Walls(0).Stages(ai), aSPS.Water(0, waterIndex), aGW, aSPS.ProjectInfo.UnitSystem, aSoil, aConc, aSPS, 0, False, aSPS.Walls(ST).MyWall, oWall)
                    End If
                Else
                    '...right retaining wall defined.
                    If aSPS.Walls(0).Stages(ai).LeftSurface(0).Y < aSPS.Walls(1).Stages(ai).RightSurface(aSPS.Walls(1).Stages(ai).RightSurface.GetUpperBound(0)).Y Then
                        ' With a right wall, the right end comes from wall 1's surface. When the
                        ' left end is not lower, the side stays -1 and SoilSpringSetup is not
                        ' consulted.
                        IsSegExists = 1
                    End If
                End If
            End If

            ' The settings can force the side: mode -1 or 1 overrides whatever was found, while
            ' mode 2 and any other value keep it.
            Select Case aSettings.DrivingSideMode
                Case -1
                    IsSegExists = -1
                Case 1
                    IsSegExists = 1
                Case 2
                    'do nothing
            End Select

            Call SetOutOfPlane3Dlimits(ai, aSPS.Walls(ST).MyWall, aSPS, aSettings, oWall)
            ' SlopeMaxX and SlopeMinY take this instance's BottomElevation and CenterY, and are
            ' handed unchanged to whichever search runs.
            SlopeMaxX = Me.BottomElevation
            SlopeMinY = Me.CenterY

            '............SET GROUND SURFACE ELEVATION..............
            Call SetGroundSurfaceArray(ai, aSPS, SlopsBaseX, SlopsBaseY, True)

            ' Skin frictions, the nail mass line, support shear profiles and plate bearing
            ' strengths are prepared once here, before any trial surface is analyzed. ShowTable
            ' and ShowReport are the values that fill the POISSON_USE and SpecifiedPoissonGeo_Used
            ' slots.
            Call InitializeDesignSectionAndSlidingMass(ai, aSPS, aSoil, aGW, aConc, ShowTable, ShowReport, aSettings, oWall, oCrack, True)

            ' In automatic mode the search covers several surfaces at once, with or without
            ' threads, or one surface by the algorithm number in AutoSearchAlgorithm. Otherwise it
            ' covers a user-defined surface, a wedge search, or a grid of circles.
            If aSettings.AUTO_Use Then

                If aSettings.AUTO_MultiSurface Then
                    If aSettings.AUTO_MultiThread Then
                        AnalyzeSlopeStabilityAutomaticIterationMultipleSearchWithTreading(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, MainForm, oCrack, replace_slicebaseCrack, oWall)
                    Else
                        AnalyzeSlopeStabilityAutomaticIterationMultipleSearch(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, MainForm, oCrack, replace_slicebaseCrack, oWall)
                    End If
                Else
                    ' ShowReport fills this routine's SlopeIsUsed slot.
                    AnalyzeSlopeAutoMethodFromSelection(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, MainForm, oCrack, replace_slicebaseCrack, oWall, aSettings.AutoSearchAlgorithm)
                End If
            Else
                If aSettings.UseUserSurface Then
                    AnalyzeSlopeStabilityUserSurfaceIteration(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, oCrack, replace_slicebaseCrack, oWall)
                Else

                    ' A wedge search always includes both the passive and active planes. These
                    ' flags are written into aSettings and stay set after the run.
                    If aSettings.UseBlockAnalysis Then
                        aSettings.IncludePas = True
                        aSettings.IncludeAct = True
                        AnalyzeSlopeStabilityWedgeIteration(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, oCrack, replace_slicebaseCrack, oWall)
                    Else
                        AnalyzeSlopeStabilityCircularIteration(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, ShowReport, SlopeMaxX, SlopeMinY, oCrack, replace_slicebaseCrack, oWall)
                    End If

                End If

            End If

            ' co is True only when some trial case produced a result; the circular and wedge
            ' searches clear it at their start. Without it none of the post-processing below runs.
            If aSPS.Walls(0).Stages(ai).co Then

                Dim satisfy_stagecode As String

                Dim FSsugg_Min As Double = Return_MinSuggestedFS(aSPS, aSettings, aConc, GUI_showgrapics, ai, satisfy_stagecode, "")
                aSPS.Walls(0).Stages(ai).FSslopeMinSuggested = FSsugg_Min

                ' Post-processing runs in this order: nail stress checks, then base stresses using
                ' SS's factor of safety, then interslice elevations only for analysis types 1 and
                ' 2.
                GenerateNailStressChecks(aSPS.SoilNails, ai, aSPS, aConc, ShowReport, GUI_showgrapics, aSettings, oCrack)
                GenerateSliceBaseStresses(SS.Slices, SS.FactorOfSafety)
                If aSettings.Type = 1 Or aSettings.Type = 2 Then
                    GenerateIntersliceLocations(SS.Slices, IsSegExists)
                End If

                ' This is the first facing pass, with its last flag False. Any exception,
                ' including one from index 0 of an empty facing list, is absorbed so the soil-nail
                ' pass still runs.
                Try
                    If aSPS.Nails IsNot Nothing Then
                        Call aSPS.Nails(0).CalculateStressChecksEtcAllFacigns(aSPS, ai, aConc, ShowReport, SS, aSettings, GUI_showgrapics, False, oCrack, oWall)
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Without soil nails the method ends here and the second facing pass is
                    ' skipped.
                    If aSPS.SoilNails.Count = 0 Then Exit Sub

                    ' Nail forces are spread along every nail before the facings are checked again
                    ' with the flag True, so that pass sees the distributed forces.
                    aSPS.SoilNails(0).DistributeNailForcesAlongAllNails(ai, aSPS)
                    Call aSPS.Nails(0).CalculateStressChecksEtcAllFacigns(aSPS, ai, aConc, ShowReport, SS, aSettings, GUI_showgrapics, True, oCrack, oWall)

                Catch ex As Exception

                End Try


            End If

        End Sub

        ''' <summary>
        ''' Base stresses of the slices of the critical surface: Dn the normal stress (the base
        ''' normal force Area over the base Length) and Dp the mobilized shear stress, (c + Dn
        ''' tan phi) / FS. Guess: Dn and Dp are the two base stress fields of a slice that nothing
        ''' else fills.
        ''' </summary>
        Public Sub GenerateSliceBaseStresses(ByRef Slices() As Slice, ByVal FS As Double)
            If Slices Is Nothing Then Exit Sub
            For Each sl As Slice In Slices
                ' Missing slices and slices with zero or negative length are skipped, which also
                ' keeps the division below from failing.
                If sl Is Nothing OrElse sl.Length <= 0 Then Continue For
                ' For example, an Area of 120 over a Length of 4 gives Dn 30. With Cohesion2 10,
                ' FrictionAngle 0.5236 and FS 1.5, Dp = (10 + 30 × 0.577) / 1.5 ≈ 18.2. Math.Tan
                ' takes radians, so FrictionAngle must be stored in radians.
                sl.Dn = sl.Area / sl.Length
                ' A factor of safety of zero or less leaves Dp as it was.
                If FS > 0 Then sl.Dp = (sl.Cohesion2 + sl.Dn * Math.Tan(sl.FrictionAngle)) / FS
            Next
        End Sub

        ''' <summary>
        ''' Elevations where the interslice forces act (the moment arms MP_CalculateMXslice takes):
        ''' a third of each side's height above the base, the left side from BottomLeftY to LeftHead,
        ''' the right side shared with the next slice's left, the last from BottomLevel to RightHead.
        ''' The side of the driving wedge is not needed (it is kept for the callers' form).
        ''' </summary>
        Public Sub GenerateIntersliceLocations(ByRef Slices() As Slice, ByVal DrivingSide As Integer)
            If Slices Is Nothing Then Exit Sub
            Dim n As Integer = Slices.GetUpperBound(0)
            For k As Integer = 0 To n
                ' For example, BottomLeftY 2 and LeftHead 8 give 2 + 6 / 3 = 4. When the head is
                ' below the base, Max makes the height zero and the value equals the base. The
                ' result is an elevation even though it is stored in CentroidLeftX.
                Slices(k).CentroidLeftX = Slices(k).BottomLeftY + (Math.Max(Slices(k).LeftHead, Slices(k).BottomLeftY) - Slices(k).BottomLeftY) / 3
            Next
            ' Neighbouring slices share a side, so each slice's right value copies the next
            ' slice's left value and the two always agree.
            For k As Integer = 0 To n - 1
                Slices(k).CentroidRightX = Slices(k + 1).CentroidLeftX
            Next
            ' Only the last slice's right side is computed from its own heights; the guard keeps
            ' an empty array from being indexed.
            If n >= 0 Then Slices(n).CentroidRightX = Slices(n).BottomLevel + (Math.Max(Slices(n).RightHead, Slices(n).BottomLevel) - Slices(n).BottomLevel) / 3
        End Sub

        Sub AnalyzeSlopeAutoMethodFromSelection(ByRef ai As Integer, ByRef aSPS As SummaryTableBuilder.DesignSection, ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByRef IsSegExists As Integer, ByRef aGW As BoringHelpers.Boring, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aSettings As SlopeSearchSettings, ByRef ST As Integer, ByRef AsTbl(,) As SlipPoint, ByRef SS As SlopeAnalysis, ByRef GUI_Result As TextBox, ByRef GUI_showgrapics As Integer, ByRef ShowTable As Boolean, ByRef SlopsBaseX() As Double, ByRef SlopsBaseY() As Double, ByRef SlopeIsUsed As Boolean, ByRef SlopeMaxX As Double, ByRef SlopeMinY As Double, ByRef aMainForm As HelixPile.FormMainNew, ByRef oCrack As FileUtilities.LogFile, ByRef replace_slicebaseCrack As Boolean, ByRef oWall As CountryLookup.ProjectModel, ByRef searchMet As Integer)

            ' searchMet picks one routine: 0 AnalyzeSlopeStabilityAutomaticIteration, 1 the
            ' genetic evolution search, 2 the cuckoo search, 3 simulated annealing, and 4 the
            ' enhanced particle swarm. Any other value runs nothing and leaves SS and the stage's
            ' results as they were.
            Select Case searchMet

                Case 0
                    AnalyzeSlopeStabilityAutomaticIteration(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, SlopeIsUsed, SlopeMaxX, SlopeMinY, aMainForm, oCrack, replace_slicebaseCrack, oWall)

                Case 1
                    AnalyzeSlopeStabilityGeneticEvolution(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, SlopeIsUsed, SlopeMaxX, SlopeMinY, aMainForm, oCrack, replace_slicebaseCrack, oWall)

                Case 2
                    AnalyzeSlopeStabilityCuckooSearch(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, SlopeIsUsed, SlopeMaxX, SlopeMinY, aMainForm, oCrack, replace_slicebaseCrack, oWall)

                Case 3
                    AnalyzeSlopeStabilitySimulatedAnnealing(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, SlopeIsUsed, SlopeMaxX, SlopeMinY, aMainForm, oCrack, replace_slicebaseCrack, oWall)

                Case 4
                    AnalyzeSlopeStabilityPSO_Enhanced(ai, aSPS, aConc, IsSegExists, aGW, aSoil, aSettings, ST, AsTbl, SS, GUI_Result, GUI_showgrapics, ShowTable, SlopsBaseX, SlopsBaseY, SlopeIsUsed, SlopeMaxX, SlopeMinY, aMainForm, oCrack, replace_slicebaseCrack, oWall)

                Case Else

            End Select

        End Sub

        ''' <summary>
        ''' Prepares what the trial surfaces rely on for stage ai, in order. The search center is
        ''' adjusted for the lowest support, and nail skin frictions are set. The nail sliding-mass
        ''' line is rebuilt and reinforcement skin frictions are set. Support shear profiles are
        ''' added on request, and the per-nail and per-control-point arrays are sized.
        ''' </summary>
        Sub InitializeDesignSectionAndSlidingMass(ByRef ai As Integer, ByRef aSPS As SummaryTableBuilder.DesignSection, ByRef aSoil As List(Of EarthPressure.SoilLayer2), ByRef aGW As BoringHelpers.Boring, ByRef aConc As SoilCodeDefaults.SoilCodeSet, ByRef POISSON_USE As Boolean, ByRef SpecifiedPoissonGeo_Used As Boolean, ByRef aSettings As SlopeSearchSettings, ByRef oWall As CountryLookup.ProjectModel, ByRef oCrack As FileUtilities.LogFile, ByVal ComputeAuxiliariesAndBearingPlates As Boolean)

            aSPS.AdjustSlopeSearchCenterForLowestSupport(aSettings, ai, aSettings.CenterX, aSettings.CenterY)
            Call SlopeStability2.SoilNails_SetUltSkin(aSPS, ai, aConc, aSoil, aGW, POISSON_USE, SpecifiedPoissonGeo_Used, oWall)

            'create sliding mass surfaceline
            Try
                ' Surface2 is replaced on every call. If building the line fails, the newly
                ' created line stays in place as far as it was built.
                Me.Surface2 = New SurfaceLineModule.SurfaceLine
                GenerateSoilNailMassLine(Me.Surface2, aSPS.SoilNails, ai)
            Catch ex As Exception

            End Try


            Call AnchorModule.SoilReinf_SetUltSkin(aSPS, ai, aConc, aSoil, aGW, POISSON_USE, SpecifiedPoissonGeo_Used, oWall)

            '...ADD SUPPORT STRENGTHS...
            If ComputeAuxiliariesAndBearingPlates Then

                ' Uses this instance's DR_Side as it currently stands. The circular and wedge
                ' searches assign DR_Side only after this preparation has run.
                Call SetSupportElementShearProfiles(aSPS, ai, DR_Side, aSoil, aGW, oWall)

            End If

            '...ADD BEARING STRENGTHS...
            Dim nCount As Integer = -1

            ' Each result array gets one slot per nail, and NailMatrix gets
            ' BinaryResources.GetInt(16) rows per nail column. ReDim without Preserve discards
            ' every earlier value on each call.
            If aSPS.SoilNails.Count > 0 Then
                nCount = aSPS.SoilNails.Count - 1
            End If
            If nCount >= 0 Then
                ReDim NailAxialForces(nCount)
                ReDim NailResults(nCount)
                ReDim AccumulatedLoad(nCount)
                ReDim NailMatrix(BinaryResources.GetInt(16) - 1, nCount)

                ReDim BaseWidths(nCount)
                ReDim ActiveForce(nCount)
                ReDim BaseLength2(nCount)
                For i = 0 To nCount
                    ' Plate bearing strengths are computed after the skin frictions of the same
                    ' stage have been set above.
                    aSPS.SoilNails(i).CalculatePlateBearingStrengths(ai, aSPS, aSoil, aConc, aGW, SpecifiedPoissonGeo_Used, oCrack, oWall)
                Next
            Else
                ' With no nails the arrays are set to Nothing, so no array from an earlier section
                ' remains. Code reading them must allow for Nothing.
                Try
                    NailResults = Nothing
                    NailAxialForces = Nothing
                    BaseLength2 = Nothing
                    BaseWidths = Nothing
                    ActiveForce = Nothing
                    AccumulatedLoad = Nothing
                    NailMatrix = Nothing
                Catch ex As Exception

                End Try
            End If

            ' Control points follow the same pattern: four arrays sized to their count, or set to
            ' Nothing when there are none.
            nCount = aSPS.ControlPoints.Count - 1
            If nCount >= 0 Then
                ReDim ExtraXs(nCount)
                ReDim ExtraYs(nCount)
                ReDim EarthquakeHorizontalForces(nCount)
                ReDim EarthquakeVerticalForces(nCount)
            Else
                Try
                    ExtraXs = Nothing
                    ExtraYs = Nothing
                    EarthquakeHorizontalForces = Nothing
                    EarthquakeVerticalForces = Nothing
                Catch ex As Exception

                End Try
            End If


        End Sub

    End Class

End Module
