' Runs one soil-only slope-stability case on an active wall surface and drives the automatic
' search for passive slip surfaces. The soil-only case builds a one-case code set and then creates
' slices. It applies water, line loads, surcharges, reduced base parameters and wall forces, can
' add footer loads to an end slice, and then solves with Morgenstern-Price. The passive search is
' split into an entry overload and a second overload. The entry overload prepares a temporary soil
' code set, search limits and ground-surface arrays, and the second overload orients the search
' window by side, runs the full iteration and ends by passing this analyzer and D to Copy. A
' shared helper reports which wall, if any, spans a given surface X.
Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' The step order matters because each stage after SetSlicesCustomLimits works on the
        ''' Slices array that call builds, and Slope_MorgensternPrice solves only after every load
        ''' has been placed.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCaseSoilOnly(ByRef Index_Wall As Integer, ByRef MyWall As SummaryTableBuilder.DesignSection, ByRef MyCodes As SoilCodeDefaults.SoilCodeSet, ByRef SlopeDirection As Integer, ByRef op As BoringHelpers.Boring, ByRef CF As List(Of EarthPressure.SoilLayer2), ByRef OX As SlopeStability2.SlopeSearchSettings, ByRef GI As SlopeStability2.SlipPoint, ByRef SlipRadius As Double, ByRef j_1 As Integer, ByRef iSurface As Integer, ByRef FSX() As Double, ByRef MFX() As Double, ByRef AddXSFY_FSX As Boolean, ByRef iTool As SurfaceLineModule.SurfaceLine, ByRef Return_to_OriginalGround As Boolean, ByRef LoadingFX As Double, ByRef LoadsMx As Double, ByRef BearingPressure As Boolean, ByRef AddFooterLoads As Boolean, ByRef FooterLoad As Double, ByRef FooterFX As Double, ByRef FooterMoment As Double, ByRef FooterFY As Double, ByRef MyLog As FileUtilities.LogFile, ByRef Use_Elegant_Members As Boolean, ByRef MyErrors As CountryLookup.ProjectModel)

            ' OG holds a single case, filled by ReturnSlopeCodeCase, which also sets
            ' UseOriginalGround by reference; OG and that flag feed Qy_Slice, load placement and
            ' base-parameter reduction.
            Dim OG As New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))
            Dim UseOriginalGround As Boolean
            Dim InWaterTable As Boolean

            OG.Cases(BinaryResources.GetInt(1)) = SlopeStability2.ReturnSlopeCodeCase(Index_Wall, MyCodes, iSurface, MyWall, OX, UseOriginalGround)

            InWaterTable = CBool(BinaryResources.GetInt(1))
            ExternalPressure = BinaryResources.GetDouble(9)

            ' Only OX.Type 1 sets IsCircular and HasSurcharge here; types 0 and 2 keep the
            ' analyzer's existing values, and IsCircular is then passed into
            ' SetSlicesCustomLimits.
            Select Case OX.Type

                Case 0, 2
                    'DO NOTHING

                Case 1
                    IsCircular = CBool(BinaryResources.GetInt(0))
                    HasSurcharge = CBool(BinaryResources.GetInt(0))

            End Select

            ' Radius and DR_Side are instance state, set before slicing so that the slicing and
            ' the later steps read the current radius and direction.
            Radius = SlipRadius

            DR_Side = SlopeDirection
            SetSlicesCustomLimits(Index_Wall, SlopeDirection, MyWall, op, CF, OX, GI, SlipRadius, j_1, MyCodes, IsCircular, FSX, MFX, AddXSFY_FSX, iTool, Return_to_OriginalGround, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), BearingPressure, MyErrors, CBool(BinaryResources.GetInt(0)))

            Qy_Slice(Index_Wall, BottomElevation, CenterY, Me, OX, MyWall, OG, SlopeDirection, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), UseOriginalGround, GI, MyErrors)

            ' For the search type compared here, the water-table flag that later reaches
            ' Morgenstern-Price is replaced, overriding the value set at the top.
            If OX.Type = BinaryResources.GetInt(2) Then InWaterTable = CBool(BinaryResources.GetInt(0))

            MP_CalculateMXwater(Me)

            MP_LoadsAddQX_MFX(Index_Wall, SlopeDirection, MyWall.LineLoads, MyWall.Surcharges, Slices, MyWall, OG, UseOriginalGround, BinaryResources.GetInt(1), GI, LoadingFX, LoadsMx, MyErrors.Footings, MyErrors)

            ' Base parameters are reduced with the same OG case and UseOriginalGround flag that
            ' ReturnSlopeCodeCase produced, so load placement and reduction use one code case.
            ReduceSliceBaseParametersForCombinationFS_RES(Slices, MyWall, Index_Wall, MyCodes, UseOriginalGround, OG)

            MP_PlaceActiveWallFxFyMXY(Me, MyWall, Index_Wall, MyCodes, CF, op, OX, GI, Return_to_OriginalGround, MyLog, Use_Elegant_Members, MyErrors)

            ' Footer loads go on one end slice chosen by SlopeDirection: at or below the compared
            ' value, the slice at the array's upper bound; otherwise the slice at the fixed index.
            ' Only FooterLoad is negated by Sign, so a FooterLoad of 50 is applied as -50 while
            ' FX, FY and the moment pass unchanged.
            If AddFooterLoads Then
                Dim Sign As Integer = -1
                Dim LastSlice As Integer
                If SlopeDirection <= BinaryResources.GetInt(1) Then
                    LastSlice = Slices.GetUpperBound(BinaryResources.GetInt(1))
                    Slices(LastSlice).Force_GenerateMomentsForcesXYToSlices(Sign * FooterLoad, FooterFX, FooterFY, FooterMoment, SlopeDirection, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
                Else
                    Slices(BinaryResources.GetInt(1)).Force_GenerateMomentsForcesXYToSlices(Sign * FooterLoad, FooterFX, FooterFY, FooterMoment, SlopeDirection, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
                End If
            End If

            HasResult = CBool(BinaryResources.GetInt(1))

            ' InWaterTable may differ from its initial value here because of the type check after
            ' Qy_Slice.
            Slope_MorgensternPrice(Index_Wall, MyWall, Me, OX, op, SlopeDirection, GI, BottomElevation, CenterY, MyWall.ProjectInfo.UnitSystem, CF, MyCodes, InWaterTable)

        End Sub

        ''' <summary>
        ''' Returns the index of the first wall whose stage j has fb set and where x lies strictly
        ''' between the X of the last left-surface point and the X of the first right-surface point,
        ''' both rounded. It returns -1 when no wall matches. With bounds 10.0 and 12.0, x = 11
        ''' returns that wall, but x = 10 or 12 does not.
        ''' </summary>
        Public Shared Function SurfacePointIsWithinActiveWall(ByRef x As Double, ByRef j As Integer, ByRef MyWall As SummaryTableBuilder.DesignSection) As Integer
            Math.Round(x, BinaryResources.GetInt(15))
            For u As Integer = BinaryResources.GetInt(1) To MyWall.GetNumberOfWalls Step BinaryResources.GetInt(0)
                If MyWall.Walls(u).Stages(j).fb Then
                    If x > Math.Round(MyWall.Walls(u).Stages(j).LeftSurface(MyWall.Walls(u).Stages(j).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, BinaryResources.GetInt(15)) And x < Math.Round(MyWall.Walls(u).Stages(j).RightSurface(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(15)) Then Return u
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Entry point: it clears the completion state and best force, builds a temporary soil code
        ''' set from the user's current soil code, and configures the search limits from the first
        ''' support. It then hands everything to the longer overload.
        ''' </summary>
        Public Sub AnalyzePassiveSurfaceAutoIteration(ByRef Index_Wall As Integer, ByRef MyWall As SummaryTableBuilder.DesignSection, ByRef op As BoringHelpers.Boring, ByRef CF As List(Of EarthPressure.SoilLayer2), ByRef D As SlopeStability2.SlopeAnalysis, ByRef StatusBox As TextBox, ByRef MyMain As HelixPile.FormMainNew, ByRef UseCustomLine As Boolean, ByRef iSide As Boolean, ByRef SuccessCounter As Integer, ByRef aitr As Boolean, ByRef BreakOnit As Boolean, ByRef MyErrors As CountryLookup.ProjectModel, ByRef GI_Multiple As Integer)

            IsComplete = CBool(BinaryResources.GetInt(1))

            BestForce = BinaryResources.GetDouble(8)

            Dim mMX As New SoilCodeDefaults.SoilCodeSet()
            SoilCodeDefaults.Reset_SoilCode(mMX)
            Dim SoilCode As Integer = MyWall.Return_CurrentUserSoilCode()

            MyWall.Return_TempUserCode(Index_Wall, SoilCode, mMX)

            ' The search settings come from the support record and are then overwritten with this
            ' analyzer's increment, iteration count and maximum iteration values.
            SearchLimits = MyWall.Supports(BinaryResources.GetInt(1))
            SearchLimits.AUTO_DXi = AutoIncrement
            SearchLimits.AUTO_DYi = AutoIncrement
            SearchLimits.AUTO_nP = IterationCount

            ' DeltaX can only shrink here: with DeltaX 0.5, a CognitiveWeight of 0.2 sets it to
            ' 0.2, while 0.8 leaves it at 0.5.
            If CognitiveWeight > BinaryResources.GetDouble(8) Then SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, CognitiveWeight)

            SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)

            SetOutOfPlane3Dlimits(Index_Wall, MyWall.Walls(BinaryResources.GetInt(1)).MyWall, MyWall, SearchLimits, MyErrors)

            Dim BottomY As Double = BottomElevation
            Dim CenterYValue As Double = CenterY
            Dim UseOriginalGroundSurfaceArray() As Double = Nothing
            Dim CopyOfOriginalWallSurfacePosition() As Double = Nothing
            ' Both arrays start as Nothing and are filled by reference, then passed down as Um and
            ' USL.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(Index_Wall, MyWall, UseOriginalGroundSurfaceArray, CopyOfOriginalWallSurfacePosition, CBool(BinaryResources.GetInt(0)))

            AnalyzePassiveSurfaceAutoIteration(Index_Wall, MyWall, mMX, op, CF, D, StatusBox, SoilCode, UseOriginalGroundSurfaceArray, CopyOfOriginalWallSurfacePosition, CBool(BinaryResources.GetInt(1)), BottomY, CenterYValue, MyMain, UseCustomLine, iSide, SuccessCounter, aitr, BreakOnit, MyErrors, GI_Multiple)
        End Sub

        Public Sub AnalyzePassiveSurfaceAutoIteration(ByRef Index_Wall As Integer, ByRef MyWall As SummaryTableBuilder.DesignSection, ByRef MyCodes As SoilCodeDefaults.SoilCodeSet, ByRef op As BoringHelpers.Boring, ByRef CF As List(Of EarthPressure.SoilLayer2), ByRef D As SlopeStability2.SlopeAnalysis, ByRef StatusBox As TextBox, ByRef SoilCode As Integer, ByRef Um As Double(), ByRef USL As Double(), ByRef AutoSearch As Boolean, ByRef BottomY As Double, ByRef CenterYValue As Double, ByRef MyMain As HelixPile.FormMainNew, ByRef UseCustomLine As Boolean, ByRef iSide As Boolean, ByRef SuccessCounter As Integer, ByRef aitr As Boolean, ByRef BreakOnit As Boolean, ByRef MyErrors As CountryLookup.ProjectModel, GI_Multiple As Integer)

            ' SuccessCounter selects which end of the slip surface varies. At or below the
            ' compared value, the left X range runs from BaseDistance to EndPosition and the right
            ' end is pinned at ReferencePoint.X; otherwise the two roles swap.
            If SuccessCounter <= BinaryResources.GetInt(1) Then
                SearchLimits.AUTO_XLmin = BaseDistance
                SearchLimits.AUTO_XLmax = EndPosition

                SearchLimits.AUTO_XRmax = ReferencePoint.X
                SearchLimits.AUTO_XRmin = ReferencePoint.X
            Else
                SearchLimits.AUTO_XLmax = ReferencePoint.X
                SearchLimits.AUTO_XLmin = ReferencePoint.X
                SearchLimits.AUTO_XRmin = BaseDistance
                SearchLimits.AUTO_XRmax = EndPosition
            End If

            SearchLimits.AUTO_Use = CBool(BinaryResources.GetInt(0))

            SearchLimits.Type = BinaryResources.GetInt(0)

            ' DR_Side is derived from SuccessCounter, so the slip direction follows the side
            ' chosen for the search window above.
            DR_Side = BinaryResources.GetInt(1) - SuccessCounter

            Dim nSL As New SurfaceLineModule.SurfaceLine
            ' With BreakOnit the search uses the first surface line stored for the first wall at
            ' stage Index_Wall; otherwise it passes a fresh, empty SurfaceLine.
            If BreakOnit Then
                AnalyzePassiveSurfaceAutoIterationFull(Index_Wall, MyWall, MyCodes, SuccessCounter, op, CF, GI_Multiple, D, StatusBox, SoilCode, MyWall.UseCustomLineMode, Um, USL, AutoSearch, BottomY, CenterYValue, MyMain, UseCustomLine, iSide, aitr, BreakOnit, MyWall.Walls(BinaryResources.GetInt(1)).Stages(Index_Wall).SurfaceLineList(BinaryResources.GetInt(1)), MyErrors)
            Else
                nSL = New SurfaceLineModule.SurfaceLine
                AnalyzePassiveSurfaceAutoIterationFull(Index_Wall, MyWall, MyCodes, SuccessCounter, op, CF, GI_Multiple, D, StatusBox, SoilCode, MyWall.UseCustomLineMode, Um, USL, AutoSearch, BottomY, CenterYValue, MyMain, UseCustomLine, iSide, aitr, BreakOnit, nSL, MyErrors)
            End If

            ' Copy runs only after the full iteration, so it sees this analyzer's state as the
            ' search left it.
            Copy(Me, D)
        End Sub
    End Class

End Module
