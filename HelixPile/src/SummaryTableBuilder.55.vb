Partial Module SummaryTableBuilder
    Partial Public Class DesignSection
        Public AutoSoilKpFlag As Boolean
        Public ReferenceDepth As Double

#Region "Stage - wall analysisModel manipulation"

#Region "OLD Functions"
        ''' <summary>
        ''' Collects the absolute Total_Qfs of each strut in the stage as one array entry. msg is
        ''' filled even when the result is Nothing because UseConventional is off, so a caller can
        ''' still show the stage heading. In the springs or FE path, bent struts are left out and
        ''' only counted. If every strut is bent, the array is never dimensioned and Nothing is
        ''' returned.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSbasal(ByRef wallIndex As Integer, ByRef st As Integer, ByRef msg As String) As Double()
            Dim backAnchorCount As Integer
            Dim backAnchorCountI As Integer
            Dim i As Integer
            Dim soil_FS_Inputs() As Double
            ' GetUpperBound gives the last index, so the stage has backAnchorCount + 1 struts, and
            ' an empty array gives -1.
            backAnchorCount = Me.Walls(wallIndex).Stages(st).StrutArray.GetUpperBound(0)
            If Me.Walls(wallIndex).Stages(st).AnchorsExist = False Then
                If WallDesign.SuppressMessages = False Then MsgBox(ProjectInfo.Language_MsgString_file(59499), MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ProjectInfo.MultiLanguage_Access(ProjectInfo.Language_MsgString_file(59500)))
                Return Nothing
            End If
            msg = ProjectInfo.Language_MsgString_file(591) & Walls(wallIndex).MyWall.Name & ProjectInfo.Language_MsgString_file(592) & CStr(st) & ProjectInfo.Language_MsgString_file(593)
            If UseConventional = False Then
                Return Nothing
            End If
            ' Starts at -1 so the first kept strut is written at index 0 after the increment; the
            ' array grows by one with each non-bent strut.
            backAnchorCountI = -1
            Dim backAnchorCounterA As Integer = 0
            If (UseSprings = True) Or (UseFE() = True) Then
                If Me.Walls(wallIndex).Stages(st).AnchorsExist = True Then
                    For i = 0 To backAnchorCount
                        If Stages(st).StrutArray(i).IsBent = False Then
                            backAnchorCountI += 1
                            ReDim Preserve soil_FS_Inputs(backAnchorCountI)
                            soil_FS_Inputs(backAnchorCountI) = Math.Abs(Me.Walls(wallIndex).Stages(st).StrutArray(i).Total_Qfs)
                        Else
                            backAnchorCounterA += 1
                        End If
                    Next i
                End If
                ' Reports bent struts as a share scaled by 45: with 1 bent strut out of 3, 1 * 45
                ' / 3 = 15 is appended to msg.
                If backAnchorCounterA > 0 Then
                    msg += ProjectInfo.MultiLanguage_Access(" However,  ") & Math.Round(((backAnchorCounterA * 45) / (backAnchorCount + 1)), 0) & ProjectInfo.MultiLanguage_Access(" % anchor points were located above bends in which case a 45deg inclination was assumed.")
                End If
                Return soil_FS_Inputs
            Else
                ' Without springs or FE every strut is kept, so the array has exactly one slot per
                ' strut index.
                ReDim soil_FS_Inputs(backAnchorCount)
                For i = 0 To backAnchorCount
                    soil_FS_Inputs(i) = Math.Abs(Me.Walls(wallIndex).Stages(st).StrutArray(i).Total_Qfs)
                Next i
                Return soil_FS_Inputs
            End If
        End Function
#End Region

        ''' <summary>
        ''' Returns the absolute F of every strut in the stage, one entry per strut index. It
        ''' returns Nothing when the stage has no struts, when the slope check did not pass (with a
        ''' message unless messages are suppressed), or when UseConventional is off. msg is set
        ''' before that last test.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSslope(ByRef wallIndex As Integer, ByRef st As Integer, ByRef msg As String) As Double()
            Dim slopeStabCount As Integer
            Dim i As Integer
            Dim sfsFS_Inputs() As Double
            slopeStabCount = Me.Walls(wallIndex).Stages(st).StrutArray.GetUpperBound(0)
            If slopeStabCount < 0 Then
                Return Nothing
            End If
            If Me.Walls(0).Stages(st).SlopeCheck_OK = False Then
                If WallDesign.SuppressMessages = False Then MsgBox(ProjectInfo.Language_MsgString_file(60501), MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ProjectInfo.MultiLanguage_Access(ProjectInfo.Language_MsgString_file(60502)))
                Return Nothing
            End If
            msg = ProjectInfo.Language_MsgString_file(60483) & CStr(st) & ProjectInfo.Language_MsgString_file(60484) & Walls(0).Stages(st).Name & ProjectInfo.Language_MsgString_file(60485)
            If UseConventional = False Then
                Return Nothing
            End If
            ReDim sfsFS_Inputs(slopeStabCount)
            For i = 0 To slopeStabCount
                sfsFS_Inputs(i) = Math.Abs(Me.Walls(wallIndex).Stages(st).StrutArray(i).F)
            Next i
            Return sfsFS_Inputs
        End Function
        ''' <summary>
        ''' Merges the per-stage slope results into one array whose length is the longest stage
        ''' result. Each index keeps the value from the last stage that had that index. For example,
        ''' stage 0 giving {1.2, 1.5} and stage 1 giving {1.4} yields {1.4, 1.5}.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSslope(ByRef wallIndex As Integer, ByRef msg As String) As Double()
            msg = (ProjectInfo.Language_MsgString_file(60517))
            msg = msg & ProjectInfo.Language_MsgString_file(60486) & ProjectInfo.Finish & ProjectInfo.Language_MsgString_file(60518)
            Dim tmpAns() As Double = Nothing
            ' GetNumberOfStages is used as an inclusive upper bound, so the loop also visits the
            ' last stage index.
            For st As Integer = 0 To GetNumberOfStages()
                ' An empty literal is passed for msg, so the per-stage heading is dropped and only
                ' the combined msg set above is returned.
                Dim tmpFS() As Double = ReturnWallStatisticalResultsFSslope(wallIndex, st, "")
                If tmpFS Is Nothing = False Then
                    Dim Lb As Integer = -1
                    If tmpAns Is Nothing = False Then Lb = tmpAns.GetUpperBound(0)
                    Dim Ub As Integer = tmpFS.GetUpperBound(0)
                    ' Lb is -1 while nothing has been gathered, so the first pass sizes the array
                    ' to Ub; later passes only grow it, never shrink it.
                    ReDim Preserve tmpAns(Math.Max(Lb, Ub))
                    For k As Integer = 0 To Ub
                        tmpAns(k) = Math.Abs(tmpFS(k))
                    Next
                End If
            Next
            Return tmpAns
        End Function

#End Region

        ''' <summary>
        ''' Lowest positive StrutData.F over all stages of the wall. Stages with F of zero or less
        ''' are ignored. The scan starts from a sentinel read from BinaryResources, and if no stage
        ''' lowered it, 0 is returned instead of the sentinel.
        ''' </summary>
        Public Function ReturnWallStatisticalResultsFSslopeConfidenceMin(ByRef wallIndex As Integer) As Double
            Dim minFS As Double = BinaryResources.GetDouble(236)
            For st As Integer = 0 To GetNumberOfStages()
                If Me.Walls(wallIndex).Stages(st).StrutData.F > 0 Then
                    minFS = Math.Min(Me.Walls(wallIndex).Stages(st).StrutData.F, minFS)
                End If
            Next
            If minFS = BinaryResources.GetDouble(236) Then
                minFS = 0
            End If
            Return minFS
        End Function

        ''' <summary>
        ''' True as soon as any stage of wall 0 both asks for a slope check and has a passed check;
        ''' false if none does.
        ''' </summary>
        Public Function HasSlopeStabilityAnalysisResult() As Boolean
            For st As Integer = 0 To GetNumberOfStages()
                If Me.Walls(0).Stages(st).DoSlopeCheck AndAlso Me.Walls(0).Stages(st).SlopeCheck_OK Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The stage number is clamped to the last stage index. A stage counts as seismic only when
        ''' EQ_Use is set and at least one of EQ_ax or EQ_ay is non-zero, e.g. EQ_ax = 0 with EQ_ay
        ''' = 0.1 gives True.
        ''' </summary>
        Public Function IsSeismic(ByRef stage As Integer) As Boolean
            Dim result As Boolean
            Dim st As Integer = Math.Min(stage, GetNumberOfStages())
            If Me.Walls(0).Stages(st).EQ_Use AndAlso ((Me.Walls(0).Stages(st).EQ_ax = 0) = False Or (Me.Walls(0).Stages(st).EQ_ay = 0) = False) Then
                result = True
            End If
            Return result
        End Function

        ''' <summary>
        ''' Resets beamCheck to no overstress with a factor of 1 first, so earlier values never
        ''' carry over. The case's Overstress is copied only when the case is a service case, allows
        ''' overstress, and the selected steel code record is also a service one.
        ''' </summary>
        Public Sub SetBeamCheckOverstress(ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef beamCheck As SteelBeamXml.BeamCheckData)
            beamCheck.HasOverstress = False
            beamCheck.Overstress = 1
            If codeCase.IsService AndAlso codeCase.HasOverstress AndAlso SteelCodes.CodeRecords(MySteelCode).IsService Then
                beamCheck.HasOverstress = True
                beamCheck.Overstress = codeCase.Overstress
            End If
        End Sub

        ''' <summary>
        ''' Uses the same three-part test as SetBeamCheckOverstress, returning the case's Overstress
        ''' factor or the neutral factor 1.
        ''' </summary>
        Public Function ReturnSteelCheckASDOverstress(ByRef codeCase As SoilCodeDefaults.SoilCodeCase) As Double
            If codeCase.IsService AndAlso codeCase.HasOverstress AndAlso SteelCodes.CodeRecords(MySteelCode).IsService Then
                Return codeCase.Overstress
            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Forwards to UnitConversions.SoilAt_XYZ_DS, picking the boring by this section's
        ''' BoringIndex and inserting UseCustomLineMode between flagA and flagB. The final argument
        ''' is passed as 0.
        ''' </summary>
        Public Function SoilAt_XYZ_DS(ByRef stage As Integer, ByRef x As Double, ByRef y As Double, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef flagA As Boolean, ByRef flagB As Boolean, ByRef flagC As Boolean, ByRef sections() As SectionModule.ConcreteSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
            Return UnitConversions.SoilAt_XYZ_DS(stage, x, y, Me, borings(BoringIndex), soils, soilCode, flagA, UseCustomLineMode, flagB, flagC, sections, project, 0)
        End Function

        ''' <summary>
        ''' Takes the higher of the last left-surface point and the right-surface point picked by
        ''' the stage index.
        ''' </summary>
        Public Function GroundElev(ByRef stage As Integer) As Double
            Return Math.Max(Me.Walls(0).Stages(stage).LeftSurface(Me.Walls(0).Stages(stage).LeftSurface.GetUpperBound(0)).Y, Me.Walls(0).Stages(stage).RightSurface(stage).Y)
        End Function

        ''' <summary>
        ''' The stage is clamped to the last stage index. A side of zero or less reads the last
        ''' left-surface point; any positive side reads the right surface.
        ''' </summary>
        Public Function GroundElev(ByRef stage As Integer, ByRef side As Integer) As Double
            Dim st As Integer = Math.Min(stage, GetNumberOfStages())
            If side <= 0 Then
                Return Me.Walls(0).Stages(st).LeftSurface(Me.Walls(0).Stages(st).LeftSurface.GetUpperBound(0)).Y
            Else
                Return Me.Walls(0).Stages(st).RightSurface(st).Y
            End If
        End Function

        ''' <summary>
        ''' Classifies a point as -1 (on or left of the wall line) or 1 (right of it). When
        ''' AngleFromY is non-zero, the point is first rotated by -AngleFromY about the wall's X, Y
        ''' so the test against the wall X works in the wall's own frame.
        ''' </summary>
        Public Function PointIsOnSide(ByRef stage As Integer, ByRef x As Double, ByRef y As Double, ByRef wallIndex As Integer) As Integer
            ' Works on copies, so the caller's ByRef x and y are not altered by the rotation call.
            Dim px As Double = x
            Dim py As Double = y
            If AngleFromY <> 0 Then
                Dim angle As Double
                angle = GeometryHelpers.ToRadians(-AngleFromY)
                GeometryHelpers.Rotate_Coordinates(px, py, Me.Walls(wallIndex).MyWall.X, Me.Walls(wallIndex).MyWall.Y, angle)
            End If
            If px <= Me.Walls(wallIndex).MyWall.X Then
                Return -1
            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Applies the partial factors of the code case to a soil layer. Friction is factored on
        ''' its tangent and rounded to 3 decimals: 30 deg with F_Fr = 1.25 gives atan(0.5774 /
        ''' 1.25), about 24.79 deg. Cohesion and undrained strength are divided by their factors,
        ''' e.g. c = 20 with F_C = 1.25 gives 16. A factor of exactly 1 skips its step.
        ''' </summary>
        Public Function SoilAdjustDueToDesignApproach(ByRef soil As EarthPressure.SoilLayer2, ByRef codeCase As SoilCodeDefaults.SoilCodeCase) As EarthPressure.SoilLayer2
            Dim result As EarthPressure.SoilLayer2 = soil
            If codeCase.F_Fr <> 1 Then
                result.FrictionAngle = Math.Round(Math.Atan(Math.Tan(GeometryHelpers.ToRadians(result.FrictionAngle)) / codeCase.F_Fr) * 180 / Math.PI, 3)
            End If
            If codeCase.F_C <> 1 Then
                result.Cohesion *= (1 / codeCase.F_C)
            End If
            If codeCase.F_Su <> 1 Then
                result.UndrainedShearStrength *= (1 / codeCase.F_Su)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Builds a scratch code set reset to defaults, fills it from the current user soil code,
        ''' and applies its first case to all layers.
        ''' </summary>
        Public Sub AdjustSoilsForDesignApproach(ByRef soils As List(Of EarthPressure.SoilLayer2))
            Dim userCode As Integer = Return_CurrentUserSoilCode()
            Dim tempCode As New SoilCodeDefaults.SoilCodeSet()
            SoilCodeDefaults.Reset_SoilCode(tempCode)
            Return_TempUserCode(0, userCode, tempCode)
            AdjustSoilsForDesignApproach(soils, tempCode.Cases(0))
        End Sub

        ''' <summary>
        ''' Passes each layer in turn to SoilAdjustDueToDesignApproach with the same case.
        ''' </summary>
        Public Sub AdjustSoilsForDesignApproach(ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeCase As SoilCodeDefaults.SoilCodeCase)
            For i As Integer = 0 To soils.Count - 1
                SoilAdjustDueToDesignApproach(soils(i), codeCase)
            Next
        End Sub

        ''' <summary>
        ''' Sets Mmax and Rmax as envelope values per unit spacing. For example, a wall moment of
        ''' -120 at spacing 2 contributes 60. Anchor values are divided by the S of the wall named
        ''' in WallProperty(0) of the wallList argument.
        ''' </summary>
        Public Sub SetMaxMinMomentsReactions(ByRef wallList() As WallDesign.Wall)
            Mmax = 0
            Rmax = 0
            Dim i As Integer
            For w As Integer = 0 To GetNumberOfWalls()
                Mmax = Math.Max(Mmax, Math.Abs(Me.Walls(w).Settings.RES.MaxNegativeMoment / Me.Walls(w).MyWall.WallSpacing()))
                Mmax = Math.Max(Mmax, Math.Abs(Me.Walls(w).Settings.RES.MaxPositiveMoment / Me.Walls(w).MyWall.WallSpacing()))
            Next
            ' Any exception in the anchor pass ends it silently, and Mmax keeps the values
            ' gathered so far.
            Try
                If Me.Anchors.Count > 0 Then
                    ' The first anchor initialises the global envelope for the whole anchor list
                    ' before Span and Depth2 are read.
                    Me.Anchors(0).SetInitialGlobalEnvelope(Me.Anchors)
                    For i = 0 To Me.Anchors.Count - 1
                        Mmax = Math.Max(Mmax, Math.Abs(Me.Anchors(i).Span / wallList(Me.Anchors(i).WallProperty(0)).S))
                        Mmax = Math.Max(Mmax, Math.Abs(Me.Anchors(i).Depth2 / wallList(Me.Anchors(i).WallProperty(0)).S))
                    Next
                End If
            Catch ex As Exception
            End Try
            Try
                ' Rmax starts from a value read from BinaryResources instead of 0. Support maxima
                ' and minima are both taken as absolute values per Spacing.
                Rmax = BinaryResources.GetDouble(3)
                For i = 0 To Me.Supports2.Count - 1
                    Rmax = Math.Max(Rmax, Math.Abs(Me.Supports2(i).Rmax) / Me.Supports2(i).Spacing)
                    Rmax = Math.Max(Rmax, Math.Abs(Me.Supports2(i).Rmin) / Me.Supports2(i).Spacing)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Largest absolute DXMax or DXMin over all walls, starting from 0.
        ''' </summary>
        Public Function GetMaxDX() As Double
            Dim maxDX As Double
            For w As Integer = 0 To GetNumberOfWalls()
                maxDX = Math.Max(maxDX, Math.Max(Math.Abs(Me.Walls(w).Settings.DXMax), Math.Abs(Me.Walls(w).Settings.DXMin)))
            Next
            Return maxDX
        End Function

        ''' <summary>
        ''' Runs only when the section has a toe berm. For every stage and wall, it joins the right
        ''' surface to the end of the left surface and marks the wall inactive. It then passes 0 to
        ''' ArraySetVal for the IsActive arrays of every support and anchor.
        ''' </summary>
        Public Sub AdjustStagesForNoWalls()
            If Me.HasToeBerm Then
                For st As Integer = 0 To GetNumberOfStages()
                    For w As Integer = 0 To GetNumberOfWalls()
                        PassLastLeftPointToRight(Me.Walls(w).Stages(st))
                        Me.Walls(w).Stages(st).WallActive = False
                    Next
                Next
                For Each support As SoilReinforcement.Support In Me.Supports2
                    GeometryHelpers.ArraySetVal(support.IsActive, 0)
                Next
                For Each element As BeamDrawing.WallElement In Me.Anchors
                    GeometryHelpers.ArraySetVal(element.IsActive, 0)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Moves the first right-surface point onto the last left-surface point so the ground line
        ''' stays continuous once the wall is inactive. A missing or empty right surface is left as
        ''' it is.
        ''' </summary>
        Private Sub PassLastLeftPointToRight(ByRef stage As StageListHelpers.StageSettings)
            If stage.RightSurface IsNot Nothing AndAlso stage.RightSurface.GetUpperBound(0) >= 0 Then
                stage.RightSurface(0).Y = stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).Y
                stage.RightSurface(0).X = stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).X
            End If
        End Sub

        ''' <summary>
        ''' Looks up the anchorage object tied to this stage. A negative index means none was found,
        ''' and the first Supports entry is used instead.
        ''' </summary>
        Public Function ReturnSlopeSearchAssumptionsOnStage(ByRef stage As Integer) As SlopeStability2.SlopeSearchSettings
            Dim result As SlopeStability2.SlopeSearchSettings
            result = Nothing
            Dim index As Integer = StageOperations.StageSetting.GetObjectIndexFromStageNumber(Me.Anchorages, stage)
            If index < 0 Then
                result = Me.Supports(0)
            Else
                result = Me.Anchorages(index).Search
            End If
            Return result
        End Function

        ''' <summary>
        ''' Picks the soil-nail factor in order of precedence, with later steps overriding earlier
        ''' ones. The order is the skin factor of case 0, then its tested-layout factor when the
        ''' nail layout is fixed, then the stage's FS_TiebackGEO when user values are allowed. When
        ''' useProjectCode is set, the same two factors are read instead from the code column and
        ''' case stored on Supports(0).
        ''' </summary>
        Public Function ReturnFSgeoSoilNails(ByRef stage As Integer, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, useProjectCode As Boolean) As Double
            Dim fs As Double = soilCode.Cases(0).F_QskinNails
            If Me.Supports(0).IsNailLayoutFixed Then
                fs = soilCode.Cases(0).F_QskinNailsTests
            End If
            If soilCode.Cases(0).AllowFSgeoUSER Then
                fs = Me.Walls(0).Stages(stage).FS_TiebackGEO
            End If
            If useProjectCode Then
                fs = SoilCodeDefaults.Columns(Me.Supports(0).SoilCode_Index).Cases(Me.Supports(0).SoilCode_Case).F_QskinNails
                If Me.Supports(0).IsNailLayoutFixed Then
                    fs = SoilCodeDefaults.Columns(Me.Supports(0).SoilCode_Index).Cases(Me.Supports(0).SoilCode_Case).F_QskinNailsTests
                End If
            End If
            Return fs
        End Function

        ''' <summary>
        ''' Returns the water elevation at x. A wave value found at x is never allowed below
        ''' defaultElevation. A saturation value is used as found, even below the default: with
        ''' default 5, a wave of 6.2 gives 6.2, a wave of 4 gives 5, and saturation 3.8 gives 3.8.
        ''' </summary>
        Public Function FindApplicableWaterElevationForWave(ByRef x As Double, ByRef stage As Integer, ByRef defaultElevation As Double, useSaturation As Boolean) As Double
            Dim result As Double
            Dim waveProfile As SurfaceLineModule.SurfaceLine = ReturnApplicableWaveProfileResult(stage, x)
            Dim saturationProfile As SurfaceLineModule.SurfaceLine = Nothing
            If useSaturation Then
                saturationProfile = ReturnApplicableWaveSaturationProfileResult(stage, x)
            End If
            If waveProfile Is Nothing And saturationProfile Is Nothing Then
                result = defaultElevation
            Else
                Dim yValue As Double = 0
                ' Without saturation, saturationProfile stays Nothing, so reaching this branch
                ' means waveProfile exists.
                If Not useSaturation Then
                    If GeometryHelpers.Find_VALatX(waveProfile.Points, x, yValue, 0) Then
                        result = Math.Max(yValue, defaultElevation)
                    Else
                        result = defaultElevation
                    End If
                ElseIf waveProfile IsNot Nothing Then
                    If GeometryHelpers.Find_VALatX(waveProfile.Points, x, yValue, 0) Then
                        result = Math.Max(yValue, defaultElevation)
                    ElseIf saturationProfile IsNot Nothing AndAlso saturationProfile.Points IsNot Nothing Then
                        If GeometryHelpers.Find_VALatX(saturationProfile.Points, x, yValue, 0) Then
                            result = yValue
                        Else
                            result = defaultElevation
                        End If
                    Else
                        result = defaultElevation
                    End If
                ElseIf saturationProfile IsNot Nothing AndAlso saturationProfile.Points IsNot Nothing Then
                    If GeometryHelpers.Find_VALatX(saturationProfile.Points, x, yValue, 0) Then
                        result = yValue
                    Else
                        result = defaultElevation
                    End If
                Else
                    result = defaultElevation
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' With more than one wall, the profile comes from the first wall listed at x, and Nothing
        ''' is returned if none is. Otherwise wall 0 is used. Nothing is also returned when
        ''' SurfaceLinesCj is missing or has no entry for the stage.
        ''' </summary>
        Public Function ReturnApplicableWaveProfileResult(ByRef stage As Integer, ByRef x As Double) As SurfaceLineModule.SurfaceLine
            Dim wallIndex As Integer = 0
            If GetNumberOfWalls() > 0 Then
                Dim wallList As List(Of Integer)
                wallList = ListOfWallsAtX(x, 0)
                If wallList Is Nothing Then
                    Return Nothing
                End If
                If wallList.Count = 0 Then
                    Return Nothing
                End If
                wallIndex = wallList(0)
            End If
            If Me.Walls(wallIndex).Settings.SurfaceLinesCj Is Nothing Then
                Return Nothing
            ElseIf Me.Walls(wallIndex).Settings.SurfaceLinesCj.GetUpperBound(0) < stage Then
                Return Nothing
            Else
                Return Me.Walls(wallIndex).Settings.SurfaceLinesCj(stage)
            End If
        End Function

        ''' <summary>
        ''' Same wall choice and bounds checks as ReturnApplicableWaveProfileResult, but reading
        ''' SurfaceLinesCk.
        ''' </summary>
        Public Function ReturnApplicableWaveSaturationProfileResult(ByRef stage As Integer, ByRef x As Double) As SurfaceLineModule.SurfaceLine
            Dim wallIndex As Integer = 0
            If GetNumberOfWalls() > 0 Then
                Dim wallList As List(Of Integer)
                wallList = ListOfWallsAtX(x, 0)
                If wallList Is Nothing Then
                    Return Nothing
                End If
                If wallList.Count = 0 Then
                    Return Nothing
                End If
                wallIndex = wallList(0)
            End If
            If Me.Walls(wallIndex).Settings.SurfaceLinesCk Is Nothing Then
                Return Nothing
            ElseIf Me.Walls(wallIndex).Settings.SurfaceLinesCk.GetUpperBound(0) < stage Then
                Return Nothing
            Else
                Return Me.Walls(wallIndex).Settings.SurfaceLinesCk(stage)
            End If
        End Function
    End Class
End Module
