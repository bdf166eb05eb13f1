Partial Friend Module SoilSpringSetup
    ' Mesh sizes of a slurry trench search, as SlurryCombination.ResetSlurryCombination sets them for the
    ' first unit system (SoilMeshDensity) and for the metric ones (SoilMeshDensity2).
    Private ReadOnly SoilMeshDensity As Double = BinaryResources.GetDouble(11)
    Private ReadOnly SoilMeshDensity2 As Double = BinaryResources.GetDouble(17)

    ''' <summary>
    ''' Redesigns the left wall (index 0) and then, when enabled, the right wall (index 1). Each
    ''' side copies its wall section into WallCopy and runs Redesign_Wall_WithSupports on that copy.
    ''' The result goes into SectionFlags, and only when it is True is WallCopy copied into Walls2
    ''' for that side. Failures are reported with config texts 911, 912 and 913.
    ''' </summary>
    Public Sub PerformAutoDesignLEM(ByRef FD As SummaryTableBuilder.DesignSection, ByRef StatusTXT As TextBox, ByRef AutoSettings As RedesignHelpers.RedesignSettings, ByRef DesignIndex As Integer, ByRef MyTXT As TextBox, ByRef MyMSG As FileUtilities.LogFile, ByRef DP As CountryLookup.ProjectModel)
        Dim WallCopy As WallDesign.Wall = Nothing
        Dim WallSource As WallDesign.Wall
        Dim Msg As String

        ' In this branch the source copy sits outside any Try, so an exception from GetWallSection
        ' or CopyWallSection leaves the method. The manual branch below catches it instead.
        If FD.AutoRedesignFlag Then
            WallSource = CType(FD.GetWallSection(0, DP), WallDesign.Wall)
            ' WallCopy starts as Nothing and is the target of the copy; it then serves as the
            ' working wall handed to the redesign.
            WallDesign.CopyWallSection(WallSource, WallCopy, True, True, True)
            Try
                ' If the redesign throws, the assignment never happens, so SectionFlags(0) keeps
                ' whatever value it had before and the next block acts on that.
                FD.SectionFlags(0) = WallDesign.Redesign_Wall_WithSupports(FD.Walls(0).MyWall, FD.Walls(0).Stages, FD.Supports2, AutoSettings, FD.ProjectInfo, 0, FD, DesignIndex, FD.Walls(0).Settings, WallCopy, DP, -1)
            Catch ex As Exception
            End Try
            Try
                If FD.SectionFlags(0) Then
                    ' Walls2(0) is overwritten only after a successful redesign; on False it keeps
                    ' its previous contents.
                    WallDesign.CopyWallSection(WallCopy, FD.Walls2(0), True, True, True)
                Else
                    Msg = ""
                    UnitConversions.Update_TXTbox(StatusTXT, Msg)
                    Msg = ""
                    MyMSG?.WriteMSG("" & Msg)
                    UnitConversions.Update_TXTbox(MyTXT, Msg)
                End If
            Catch ex As Exception
                ' Config text 911 is also used when the manual branch fails to copy the left wall.
                Msg = ReportModule.SelectConfigTextByIndex(911) & ""
                UnitConversions.Update_TXTbox(MyTXT, Msg)
                MyMSG?.WriteMSG("" & Msg)
                ' IsEnabled is False by default, so a message box shows unless MseCalculator mode
                ' is on; in that mode the error goes only to the text box and log.
                If Not MseCalculator.IsEnabled Then
                    MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                End If
            End Try
        ElseIf Not FD.AutoRedesignFlag Then
            ' Clears the status line before the manual redesign starts.
            UnitConversions.ProjectName = ""
            UnitConversions.Update_TXTbox(StatusTXT, UnitConversions.ProjectName)
            If MyMSG IsNot Nothing Then
                MyMSG.WriteMSG(UnitConversions.ProjectName)
            End If
            Try
                Try
                    WallSource = CType(FD.GetWallSection(0, DP), WallDesign.Wall)
                    WallDesign.CopyWallSection(WallSource, WallCopy, True, True, True)
                Catch ex As Exception
                    Msg = ReportModule.SelectConfigTextByIndex(911) & ""
                    UnitConversions.Update_TXTbox(MyTXT, Msg)
                    MyMSG?.WriteMSG("" & Msg)
                    If Not MseCalculator.IsEnabled Then
                        MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                    End If
                    ' Skips the left redesign and its result handling, so SectionFlags(0) and
                    ' Walls2(0) keep their prior values and control goes on to the right wall.
                    GoTo RightWall
                End Try
                ' Exceptions here are swallowed by the outer Catch, leaving SectionFlags(0)
                ' unchanged.
                FD.SectionFlags(0) = WallDesign.Redesign_Wall_WithSupports(FD.Walls(0).MyWall, FD.Walls(0).Stages, FD.Supports2, AutoSettings, FD.ProjectInfo, 0, FD, DesignIndex, FD.Walls(0).Settings, WallCopy, DP, -1)
            Catch ex As Exception
            End Try
            Try
                Try
                    If FD.SectionFlags(0) Then
                        WallDesign.CopyWallSection(WallCopy, FD.Walls2(0), True, True, True)
                    Else
                        Msg = ""
                        UnitConversions.Update_TXTbox(StatusTXT, Msg)
                        If MyMSG IsNot Nothing Then
                            MyMSG.WriteMSG(Msg)
                        End If
                        UnitConversions.Update_TXTbox(MyTXT, Msg)
                    End If
                Catch ex As Exception
                    ' Config text 912 covers failures while applying the left wall's result.
                    Msg = ReportModule.SelectConfigTextByIndex(912) & ""
                    UnitConversions.Update_TXTbox(MyTXT, Msg)
                    MyMSG?.WriteMSG("" & Msg)
                    If Not MseCalculator.IsEnabled Then
                        MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                    End If
                End Try
            Catch ex As Exception
                ' The inner Try catches everything in its block, so this handler is reached only
                ' if code inside the inner Catch throws.
                Msg = ReportModule.SelectConfigTextByIndex(912) & ""
                UnitConversions.Update_TXTbox(MyTXT, Msg)
                MyMSG?.WriteMSG("" & Msg)
                If Not MseCalculator.IsEnabled Then
                    MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                End If
            End Try
        End If
RightWall:
        ' Both tests are evaluated, since And does not short-circuit; the right wall is handled
        ' only when UseRightWall is set and the section reports at least one wall.
        If FD.UseRightWall And FD.GetNumberOfWalls() > 0 Then
            If FD.AutoRedesignFlag Then
                UnitConversions.ProjectName = ""
                UnitConversions.Update_TXTbox(StatusTXT, UnitConversions.ProjectName)
                MyMSG?.WriteMSG("" & UnitConversions.ProjectName)
                ' WallCopy still holds the left wall's copy here, and CopyWallSection is called
                ' again with it as the target.
                WallSource = CType(FD.GetWallSection(1, DP), WallDesign.Wall)
                WallDesign.CopyWallSection(WallSource, WallCopy, True, True, True)
                Try
                    FD.SectionFlags(1) = WallDesign.Redesign_Wall_WithSupports(FD.Walls(1).MyWall, FD.Walls(1).Stages, FD.Supports2, AutoSettings, FD.ProjectInfo, 1, FD, DesignIndex, FD.Walls(1).Settings, WallCopy, DP, -1)
                Catch ex As Exception
                End Try
                Try
                    If FD.SectionFlags(1) Then
                        WallDesign.CopyWallSection(WallCopy, FD.Walls2(1), True, True, True)
                    Else
                        Msg = ""
                        UnitConversions.Update_TXTbox(StatusTXT, Msg)
                        MyMSG?.WriteMSG("" & Msg)
                        UnitConversions.Update_TXTbox(MyTXT, Msg)
                    End If
                Catch ex As Exception
                    Msg = ReportModule.SelectConfigTextByIndex(913) & ""
                    UnitConversions.Update_TXTbox(MyTXT, Msg)
                    MyMSG?.WriteMSG("" & Msg)
                    If Not MseCalculator.IsEnabled Then
                        MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                    End If
                End Try
            ElseIf Not FD.AutoRedesignFlag Then
                Try
                    Try
                        WallSource = CType(FD.GetWallSection(1, DP), WallDesign.Wall)
                        WallDesign.CopyWallSection(WallSource, WallCopy, True, True, True)
                    Catch ex As Exception
                        Msg = ReportModule.SelectConfigTextByIndex(913) & ""
                        UnitConversions.Update_TXTbox(MyTXT, Msg)
                        MyMSG?.WriteMSG("" & Msg)
                        If Not MseCalculator.IsEnabled Then
                            MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                        End If
                        ' Nothing follows the right wall, so leaving here skips only its redesign
                        ' and result handling.
                        Exit Sub
                    End Try
                    FD.SectionFlags(1) = WallDesign.Redesign_Wall_WithSupports(FD.Walls(1).MyWall, FD.Walls(1).Stages, FD.Supports2, AutoSettings, FD.ProjectInfo, 1, FD, DesignIndex, FD.Walls(1).Settings, WallCopy, DP, -1)
                Catch ex As Exception
                End Try
                Try
                    Try
                        If FD.SectionFlags(1) Then
                            WallDesign.CopyWallSection(WallCopy, FD.Walls2(1), True, True, True)
                        Else
                            Msg = ""
                            UnitConversions.Update_TXTbox(StatusTXT, Msg)
                            MyMSG?.WriteMSG("" & Msg)
                            UnitConversions.Update_TXTbox(MyTXT, Msg)
                        End If
                    Catch ex As Exception
                        Msg = ReportModule.SelectConfigTextByIndex(913) & ""
                        UnitConversions.Update_TXTbox(MyTXT, Msg)
                        MyMSG?.WriteMSG("" & Msg)
                        MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                    End Try
                Catch ex As Exception
                    Msg = ReportModule.SelectConfigTextByIndex(913) & ""
                    UnitConversions.Update_TXTbox(MyTXT, Msg)
                    MyMSG?.WriteMSG("" & Msg)
                    MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Msg)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills RAT2D with 3D arching ratios for stage i, or updates the left factor settings,
    ''' depending on the stage's SS_Type and SearchFB. RAT2D.IsCalculated ends True only on the
    ''' arching-ratio path and the slurry-search path.
    ''' </summary>
    Public Sub Set3D_AnalysisRatios(ByRef i As Integer, ByRef B1 As StageListHelpers.StageSettings, ByRef C1 As WallAnalysis.WallSolver, ByRef FD As SummaryTableBuilder.DesignSection, ByRef Walls As List(Of EarthPressure.SoilLayer2), ByRef FF As WallAnalysis2.AnalysisSettings, ByRef a0 As Integer,
                                    ByRef Not_Excavated As Boolean, ByRef CurrentBoring As BoringHelpers.Boring, ByRef RAT2D As WallAnalysis2.ArchingRatios, ByRef FormMainNew_X As HelixPile.FormMainNew, ByRef MyTXT As Object, ByRef pindex As Integer, ByRef Bindex As Integer, ByRef MyMSG As FileUtilities.LogFile, ByRef ISrectangle As Boolean, ByRef DP As CountryLookup.ProjectModel)

        ' Reset first, so every early exit below leaves RAT2D marked as not calculated.
        RAT2D.IsCalculated = False
        If Not B1.Is3D Then Exit Sub

        If FD.ShapeType = 3 Then Exit Sub
        ' SS_Type 1, 15 and 16 get no 3D ratios, and neither does type 18 when wa is 1.
        If B1.SS_Type = 16 OrElse B1.SS_Type = 15 OrElse B1.SS_Type = 1 Then Exit Sub
        If B1.SS_Type = 18 AndAlso B1.wa = 1 Then Exit Sub

        '--------- FB Current Reduction Factor Width for 3D Shear Effects --------->
        If Not B1.SearchFB Then

            ' FF receives the left settings before any branch, so the arching call at label 100
            ' runs with them too.
            B1.FactorSettingsLeft.CopyTo(FF)

            ' Already-calculated left settings go straight to the arching call at label 100. That
            ' path does not set RAT2D.IsCalculated.
            If B1.FactorSettingsLeft.IsCalculated = True Then GoTo 100

            Dim UseLimitTrench = False
            ' SS_Type 0, 19 and 20 take the trench path, which recomputes the left settings rather
            ' than RAT2D.
            If B1.SS_Type = 0 Then UseLimitTrench = True
            If B1.SS_Type = 19 Then UseLimitTrench = True
            If B1.SS_Type = 20 Then UseLimitTrench = True

            If UseLimitTrench Then
                B1.FactorSettingsLeft.Is3D = B1.Is3D
                If FD.ShapeType = 3 Then B1.FactorSettingsLeft.Is3D = False
                ' For ShapeType 1 the section's Depth2 is used as the 3D width.
                If FD.ShapeType = 1 Then B1.FactorSettingsLeft.Width3D = FD.Depth2
                B1.FactorSettingsLeft.AnalyzeWallThrustsActive(i, C1, a0, B1, FD, DP.Borings(FD.BoringIndex), Walls, MyTXT, FormMainNew_X, True, Not_Excavated, B1.EQ_Use, True, MyMSG, ISrectangle, DP, Bindex)
            Else
                ' Every other type computes the ratios into RAT2D, which is then marked
                ' calculated.
                FF.DetermineArchingRatios(i, C1, a0, B1, FD, CurrentBoring, Walls, MyTXT, FormMainNew_X, True, True, B1.EQ_Use, B1.FactorSettingsLeft.IsCalculated, RAT2D, MyMSG, ISrectangle, DP, Bindex)
                RAT2D.IsCalculated = True
            End If
            ' Label 100 is therefore reached only through the GoTo above.
            Exit Sub

        Else

            '------------- Unknown Failure Width Elevations Case ----------->
            Dim slurryCase As New SlurryModule.SlurryCombination
            slurryCase.MyMesh = SoilMeshDensity
            ' Unit systems above 1 use the second mesh density.
            If FD.ProjectInfo.UnitSystem > 1 Then slurryCase.MyMesh = SoilMeshDensity2
            slurryCase.Dslurry = 8 ' Slurry Stability
            ' The slurry unit weight is the soil Gamma of wall 0 scaled by 0.0001.
            slurryCase.Gsl = FD.Walls(0).Soil.Gamma * 0.0001
            slurryCase.Top = C1.RES.EL(0)
            ' Top is the first result elevation and depth is first minus last; elevations from 10
            ' down to -5 give a Dtrench of 15.
            slurryCase.Dtrench = C1.RES.EL(0) - C1.RES.EL(C1.RES.EL.GetUpperBound(0))

            slurryCase.Ls = B1.FactorSettingsLeft.Width3D
            slurryCase.Cred = B1.FactorSettingsLeft.RC_Side
            slurryCase.MyStage = i
            ' At least 5 divisions: 120 nodes give 120/15 = 8, and 60 nodes give 4, which is
            ' raised to 5.
            slurryCase.DivisionCount = CInt(Math.Max(5, C1.NodeCount() / 15))
            slurryCase.DSindex = pindex
            slurryCase.Windex = Bindex
            slurryCase.IntelligentSearch = True
            ' Evaluates to 477.75.
            slurryCase.StartAminus = 30 * 15.925
            slurryCase.StartAplus = 5

            slurryCase.X = B1.LeftSurface(B1.LeftSurface.GetUpperBound(0)).X
            Dim LimitEtop = Math.Max(B1.LeftSurface(B1.LeftSurface.GetUpperBound(0)).Y, B1.RightSurface(0).Y)
            ' The search X is the last left-surface point, or the first right-surface point when
            ' a0 is 1.
            If a0 = 1 Then slurryCase.X = B1.RightSurface(0).X

            Dim WaterIndex As Integer
            ' The water elevation comes from stage i of wall 0 at the search X; WaterIndex is not
            ' read afterwards.
            slurryCase.WaterEL = FlowBoundaryHelpers.Water_EL(i, slurryCase.X, FD, WaterIndex, FD.Walls(0).Stages(i))
            Dim bet = Math.Min(LimitEtop, B1.WallTopActive)
            Dim HW = bet - B1.WallBottomActive
            ' With left Y 10, right Y 4, wall top 12 and bottom -6: LimitEtop = 10, bet = 10, HW =
            ' 16 and hw2 = 6.
            Dim hw2 = bet - Math.Min(B1.LeftSurface(B1.LeftSurface.GetUpperBound(0)).Y, B1.RightSurface(0).Y)
            Dim Hsearch As Double
            If B1.FactorSettingsLeft.UseHwall3D Then
                Hsearch = HW * B1.FactorSettingsLeft.Limit3DHP
            Else
                Hsearch = hw2 * B1.FactorSettingsLeft.Limit3DHP
            End If
            ' The search height is capped at the 3D width; HW 16 with Limit3DHP 0.5 gives 8, which
            ' a Width3D of 5 cuts to 5.
            Hsearch = Math.Min(Hsearch, B1.FactorSettingsLeft.Width3D)
            slurryCase.AnalyzeTrenchStabilityT(slurryCase, FD, slurryCase, False, Hsearch, a0, DP)

            Dim NN = slurryCase.EL.GetUpperBound(0)
            Dim Depth_For_Width(NN) As Double : Dim Width_Meters(NN) As Double
            For Nl = 0 To NN
                Width_Meters(Nl) = slurryCase.EL(Nl)
                Depth_For_Width(Nl) = 9
                ' Ratios default to 9. Where the shear strength exceeds 8, the ratio is
                ' SafetyFactors / ShearStrengths with a floor of 8, so 200 / 10 gives 20 and 40 /
                ' 10 gives 8.
                If slurryCase.ShearStrengths(Nl) > 8 Then
                    Depth_For_Width(Nl) = Math.Max(slurryCase.SafetyFactors(Nl) / slurryCase.ShearStrengths(Nl), 8)
                End If
            Next
            ' Both arrays are reversed together, so each elevation keeps its ratio while the order
            ' flips.
            Array.Reverse(Depth_For_Width)
            Array.Reverse(Width_Meters)


            ' Called before RAT2D's arrays are indexed up to C1.RES.EL's upper bound below.
            B1.FactorSettingsLeft.ResetRAT2D3D(C1, RAT2D.Pressures, RAT2D.Inclinations, RAT2D.Elevations)
            Dim FoundRatio As Double
            For Nl = 0 To C1.RES.EL.GetUpperBound(0)
                RAT2D.Pressures(Nl) = 9
                RAT2D.Inclinations(Nl) = 9
                ' A result elevation where Find_VALatX finds no value keeps 9; a found ratio is
                ' floored at 8 for both pressure and inclination.
                If Find_VALatX(Width_Meters, Depth_For_Width, C1.RES.EL(Nl), FoundRatio, 0) Then
                    RAT2D.Pressures(Nl) = Math.Max(FoundRatio, 8)
                    RAT2D.Inclinations(Nl) = Math.Max(FoundRatio, 8)
                End If
            Next

            RAT2D.IsCalculated = True
            Exit Sub

        End If

100:
        ' Reached only from the GoTo at the calculated-settings check; it uses FF as copied from
        ' the left settings.
        FF.DetermineArchingRatios(i, C1, a0, B1, FD, CurrentBoring, Walls, MyTXT, FormMainNew_X, True, True, B1.EQ_Use, B1.FactorSettingsLeft.IsCalculated, RAT2D, MyMSG, ISrectangle, DP, Bindex)

    End Sub

    Partial Public Class MseCalculator
        ''' <summary>
        ''' Shared state lives for the whole process and is seen by every caller.
        ''' </summary>
        Public Shared StageIndexes As New List(Of Integer)
        Public Shared IsDefaultMode As Boolean = True
        ''' <summary>
        ''' PerformAutoDesignLEM suppresses its error message boxes while this is True.
        ''' </summary>
        Public Shared IsEnabled As Boolean = False

        ''' <summary>
        ''' When the footing uses side walls, generates them for the section's stage count. Then,
        ''' for every solver in every footing link, it lays out that solver's section nodes against
        ''' the stage levels and the boring layers.
        ''' </summary>
        Public Shared Sub SetSideWallResultsForFooting(ByRef FD As SummaryTableBuilder.DesignSection, ByRef FT As FootingModule.Footing, ByRef DP As CountryLookup.ProjectModel)
            Dim NumStages As Integer = FD.GetNumberOfStages()
            If FT.UseSideWalls Then
                FT.GenerateSideWalls(NumStages)
                For Each Link As FootingModule.FootingLink In FT.FootingLinks
                    For Each Solver As WallAnalysis.WallSolver In Link.RES
                        Dim SideBoring As New BoringHelpers.Boring(False, False)
                        ' Each solver gets a fresh copy of the project boring, so nothing done on
                        ' SideBoring reaches DP.Borings.
                        DP.Borings(FD.BoringIndex).CopyTo(SideBoring, False, False)
                        ' Spaces the section's node elevations evenly from Top down to Top - L,
                        ' then moves single nodes onto stage levels and boring layer elevations.
                        SetUpSideWallElevations(SideBoring, FD, Solver.RES)
                    Next
                Next
            End If
        End Sub
    End Class

End Module
