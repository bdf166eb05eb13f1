''' <summary>
''' Runs pile capacity and lateral push-over analyses for support elements. Each routine builds a
''' one-load LoadGroup from the element's per-stage axial forces and elevations, picks an analysis
''' profile from the pile's install method, and finds a boring. It then hands all of this to
''' PileAnalysisModule4.PileAnalyzer. The all-stage routines size the result arrays and copy the
''' active flags before the analyzer runs, and CalculatePileCapacityAllStages afterwards copies
''' capacities onto the support; the one-stage routines return a fresh HelicalPileResults instead.
''' CalculatePileCapacityAllStages3D prepares a stripped, relocated clone of a design section and
''' then reuses CalculatePileCapacityAllStages. A separate note type holds a RichTextBox with name,
''' visibility and page data, writes and reads it as XML child elements, and clones it by copying
''' readable properties through reflection.
''' </summary>
Module PileAnalysisModule


    ''' <summary>
    ''' Declares no fields, so calls share state only through the objects passed in, above all the
    ''' support's Results, AnchorData and pile objects, which the methods change in place.
    ''' </summary>
    Public Class PileAnalyzer


        ''' <summary>
        ''' Fills section.Results for every stage and then mirrors the capacity and check values
        ''' onto section.MySupport. AnalysisType becomes the lateral analysis type and combination
        ''' the grouted flag. IncludeFOS widens the stage range to pr.MaxNumberOfStages and switches
        ''' the boring lookup to the 3D project lookup.
        ''' </summary>
        Public Sub CalculatePileCapacityAllStages(ByRef wall As SummaryTableBuilder.DesignSection, ByRef section As SupportElements.SupportElement, ByRef BH As List(Of EarthPressure.SoilLayer2), ByRef AnalysisType As Integer, ByRef combination As Boolean, ByRef pr As CountryLookup.ProjectModel, Optional ByVal IncludeFOS As Boolean = False, Optional ByVal DoPileConcrete As Boolean = False)
            ' Used as an inclusive upper bound in every loop below, so a value of 3 covers stages
            ' 0 to 3.
            Dim ActiveStage As Integer = wall.GetNumberOfStages
            Dim LoadGroup As Loads.LoadGroup = PassLoadsToLoadGroup(section)

            Dim angle(), c() As Double
            ' The angle and c arrays are filled by this call but not read again here;
            ' DoPileConcrete is passed straight through.
            Call PileAnalysisModule4.PileAnalyzer.CalculateNHsectionMNenvelopes(wall, angle, c, pr, DoPileConcrete)

            ' Stays -1 for CalculateAllLoadsAllStages unless IncludeFOS is set; in that case the
            ' load range and the result range both become pr.MaxNumberOfStages.
            Dim EndStage As Integer = -1
            If IncludeFOS Then
                EndStage = pr.MaxNumberOfStages
                ActiveStage = EndStage
            End If
            LoadGroup.CalculateAllLoadsAllStages(wall, EndStage)

            Dim numberofstages As Integer = -1
            ' Results must be sized before the IsActive loop writes indices 0 through ActiveStage.
            Call section.Results.Redim_ResultsNstages(ActiveStage, False, numberofstages)

            For i = 0 To ActiveStage
                section.Results.IsActive(i) = section.IsActive(i)
            Next
            LoadGroup.Z = section.StartZ

            ' An install method of 0 is replaced by 1 before the profile lookup, and the change
            ' stays on the pile object after the call.
            If section.Footing.Element.MyPile.PileInstallMethod = 0 Then
                section.Footing.Element.MyPile.PileInstallMethod = 1
            End If

            Dim AP As PileProfileModule.AnalysisProfile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(section.Footing.Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, pr.GeneralInfo)
            AP.Options.LateralAssume.AnalysisType = AnalysisType
            ' Head rotation fixity follows the footing's PileIsFixed flag rather than the
            ' profile's default.
            AP.Options.LateralAssume.HeadIsFixedForRotation = section.Footing.PileIsFixed
            Dim NHbar As New PileAnalysisModule4.PileAnalyzer()
            NHbar.IsGrouted = combination

            NHbar.SupportElements = section.FemResults

            Dim bh1 As BoringHelpers.Boring
            ' Without IncludeFOS the boring comes from the section at the element's X; otherwise
            ' the 3D lookup at X and Y is tried first, and BoringAtX is used when that returns
            ' Nothing.
            If Not IncludeFOS Then
                bh1 = wall.BoringAtX(section.Footing.Element.X(), 0, BH, pr.Borings, pr, False)
            Else
                bh1 = pr.GetBoringAtFEM3D(section.Footing.Element.X(), CDbl(section.Footing.Element.Y()), 0)
                If bh1 Is Nothing Then bh1 = wall.BoringAtX(section.Footing.Element.X(), 0, BH, pr.Borings, pr, False)

            End If
            Dim wbh As New SummaryTableBuilder.LoadCalculator

            Dim cult As New LoadAnalysis.LoadSeries

            cult.Values.Add(BinaryResources.GetDouble(9))

            Try
                ' Any exception from the analysis is caught and discarded, so the copy loop below
                ' still runs over whatever Results holds at that point.
                Call NHbar.AnalyzeDeepEX(pr, BH, wall, section.Footing.Element.MyPile, AP.Options, section.Results, bh1, LoadGroup, wbh, True, False, Nothing)
            Catch ex As Exception

            End Try

            ' SubgradeReactions receives StressCheckGEO and UtilizationStr receives
            ' StressCheckSTR; the other fields are copied under matching names.
            For i = 0 To ActiveStage
                section.MySupport.PallGEO(i) = section.Results.PallGEO(i)
                section.MySupport.PultGEO(i) = section.Results.PultGEO(i)
                section.MySupport.PultSTR(i) = section.Results.PultSTR(i)
                section.MySupport.PallSTR(i) = section.Results.PallSTR(i)
                section.MySupport.StressCheck(i) = section.Results.StressCheck(i)
                section.MySupport.SubgradeReactions(i) = section.Results.StressCheckGEO(i)
                section.MySupport.UtilizationStr(i) = section.Results.StressCheckSTR(i)
                section.MySupport.ResultsExist(i) = section.Results.ResultsExist(i)

            Next


        End Sub
        ''' <summary>
        ''' Puts the support's axial force into FZ and its elevation into FX, one value per stage,
        ''' along with that stage's active flag. The highest index comes from StageInput, so
        ''' AxialForces, Elevations and IsActive must hold at least StageInput.Count entries.
        ''' </summary>
        Public Function PassLoadsToLoadGroup(ByRef wall As SupportElements.SupportElement) As Loads.LoadGroup
            Dim LoadGroup As New Loads.LoadGroup
            Dim maxst As Integer = wall.StageInput.Count - 1

            LoadGroup.AddLoad(maxst)
            LoadGroup.MyLoads(0).Type = 1

            For i = 0 To maxst
                LoadGroup.MyLoads(0).VAL(i).FZ = wall.MySupport.AxialForces(i)
                LoadGroup.MyLoads(0).VAL(i).FX = wall.MySupport.Elevations(i)
                LoadGroup.MyLoads(0).VAL(i).IsActive = wall.IsActive(i)


            Next


            Return LoadGroup


        End Function
        ''' <summary>
        ''' Same mapping for a SoilReinforcement.Support, but the highest stage index is the upper
        ''' bound of its IsActive array.
        ''' </summary>
        Public Shared Function PassLoadsToLoadGroup(ByRef wall As SoilReinforcement.Support) As Loads.LoadGroup
            Dim LoadGroup As New Loads.LoadGroup
            Dim maxst As Integer = wall.IsActive.GetUpperBound(0)

            LoadGroup.AddLoad(maxst)
            LoadGroup.MyLoads(0).Type = 1
            For i = 0 To maxst
                LoadGroup.MyLoads(0).VAL(i).FZ = wall.AxialForces(i)
                LoadGroup.MyLoads(0).VAL(i).FX = wall.Elevations(i)
                LoadGroup.MyLoads(0).VAL(i).IsActive = wall.IsActive(i)
            Next
            Return LoadGroup
        End Function


        ''' <summary>
        ''' Runs one stage of a lateral push-over, with analysis type 5 and p-y multipliers switched
        ''' on. The load point sits LoadHeightAboveGround below the element's Z. The results go into
        ''' a new HelicalPileResults, which is returned; section.Results is only resized and given
        ''' active flags.
        ''' </summary>
        Public Function PerformePilePushOverAllStagesAtLengthFromTop(ByRef wall As SummaryTableBuilder.DesignSection, ByRef section As SupportElements.SupportElement, ByRef BH As List(Of EarthPressure.SoilLayer2), ByRef LoadHeightAboveGround As Double, ByRef Stage As Integer, ByRef pr As CountryLookup.ProjectModel, ByRef Histoo As Integer) As MOD_HelicalPileResults.HelicalPileResults
            Dim outputCurve As New MOD_HelicalPileResults.HelicalPileResults
            Dim ActiveStage As Integer = wall.GetNumberOfStages
            Dim LoadGroup As Loads.LoadGroup = PassLoadsToLoadGroup(section)

            LoadGroup.CalculateAllLoadsAllStages(wall, -1)
            Dim numberofstages As Integer = -1
            Call section.Results.Redim_ResultsNstages(wall.GetNumberOfStages, False, numberofstages)

            Dim wbh As SummaryTableBuilder.LoadCalculator

            For i = 0 To wall.GetNumberOfStages
                section.Results.IsActive(i) = section.IsActive(i)
            Next
            LoadGroup.Z = section.StartZ

            If section.Footing.Element.MyPile.PileInstallMethod = 0 Then
                section.Footing.Element.MyPile.PileInstallMethod = 1
            End If

            Dim AP As PileProfileModule.AnalysisProfile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(section.Footing.Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, pr.GeneralInfo)
            AP.Options.LateralAssume.AnalysisType = 5
            AP.Options.LateralAssume.HeadIsFixedForRotation = section.Footing.PileIsFixed

            Dim NHbar As New PileAnalysisModule4.PileAnalyzer()
            NHbar.IsGrouted = False
            Dim bh1 As BoringHelpers.Boring
            Dim L As Double
            bh1 = wall.BoringAtX(section.Footing.Element.X(), 0, BH, pr.Borings, pr, False)
            Dim series As New LoadAnalysis.LoadSeries
            ' L is the pile's basic diameter for segment 0, and is used below to set one
            ' multiplier depth one diameter above the pile length.
            L = section.Footing.Element.MyPile.GetDiameterBasic(0, wall.ProjectInfo)
            series.Values.Add(BinaryResources.GetDouble(9))
            ' dwall is the vertical drop to the load point, and dividing by the sine of the
            ' element angle (in degrees) gives the length along the inclined pile. For Z 10, load
            ' height 4 and angle 30, dwall is 6 and the length is 6 / 0.5 = 12.
            Dim dwall As Double = section.Footing.Element.Z() - LoadHeightAboveGround
            Dim LengthOfpile As Double = dwall / System.Math.Sin(GeometryHelpers.ToRadians(section.Footing.Element.Angle()))
            Dim axialforceAtpilehead As Double = BinaryResources.GetDouble(9)

            ' Creates five multiplier slots, indices 0 to 4. D is set for slots 1 to 3, slot 0
            ' gets only P and y, and slot 4 keeps its defaults. Each depth set through Math.Max is
            ' held at or above the same lower bound.
            AP.Options.LateralAssume.PYmult = New MOD_HelicalPileResults.LateralPYmult(4) {}
            AP.Options.LateralAssume.PYmult(0).P = BinaryResources.GetDouble(8)
            AP.Options.LateralAssume.PYmult(0).y = BinaryResources.GetDouble(9)
            ' With a length of 12 and a diameter of 0.3, this depth is 11.7 unless the lower bound
            ' is larger.
            AP.Options.LateralAssume.PYmult(1).D = Math.Max(LengthOfpile - L, BinaryResources.GetDouble(241))
            AP.Options.LateralAssume.PYmult(1).P = BinaryResources.GetDouble(8)
            AP.Options.LateralAssume.PYmult(1).y = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(3).D = Math.Max(LengthOfpile, BinaryResources.GetDouble(241))
            AP.Options.LateralAssume.PYmult(3).P = axialforceAtpilehead
            AP.Options.LateralAssume.PYmult(3).y = BinaryResources.GetDouble(9)

            ' Slots 2 and 3 share the head axial value for P. Slot 2 uses the pile's full length,
            ' while slot 3 uses the inclined length to the load point.
            AP.Options.LateralAssume.PYmult(2).D = section.Footing.Element.MyPile.GetLength
            AP.Options.LateralAssume.PYmult(2).P = axialforceAtpilehead
            AP.Options.LateralAssume.PYmult(2).y = BinaryResources.GetDouble(9)


            AP.Options.LateralAssume.UsePYmultipliers = True
            ' SetDefaultDX must run before DX(0) is overridden, or the defaults would replace the
            ' 0.25 step.
            AP.Options.LateralAssume.SetDefaultDX(wall.ProjectInfo)
            AP.Options.LateralAssume.DX(0) = 0.25
            AP.Options.LateralAssume.AnalysisType = 5
            outputCurve.IsActive = New Boolean(wall.GetNumberOfStages) {}

            For ss = 0 To wall.GetNumberOfStages
                outputCurve.IsActive(ss) = section.IsActive(ss)
            Next
            ' The inner analyzer's SafetyFactor receives the inclined length.
            NHbar.SafetyFactor = LengthOfpile

            ' When the inclined length equals this resource value, the analysis type drops from 5
            ' to 1.
            If LengthOfpile = BinaryResources.GetDouble(8) Then
                AP.Options.LateralAssume.AnalysisType = 1
            End If
            Try
                ' wbh is never assigned, so the analyzer receives Nothing for it; Histoo is passed
                ' as the final argument.
                Call NHbar.AnalyzeOneStageDeepEX(pr, Stage, BH, wall, section.Footing.Element.MyPile, AP.Options, outputCurve, bh1, LoadGroup, wbh, True, False, Nothing, Histoo)
            Catch ex As Exception
            End Try
            Return outputCurve
        End Function

        ''' <summary>
        ''' Analyzes one stage of a soil-reinforcement support's pile, taking the boring at
        ''' BaseOffset and sizing section.AnchorData. It returns a result curve that also carries
        ''' each stage's axial force and a tension value.
        ''' </summary>
        Public Shared Function PerformSupportPileAnalysisOneStage(ByRef wall As SummaryTableBuilder.DesignSection, ByRef section As SoilReinforcement.Support, ByRef BH As List(Of EarthPressure.SoilLayer2), ByRef Stage As Integer, ByRef combination As Boolean, ByRef pr As CountryLookup.ProjectModel, ByRef Histoo As Integer) As MOD_HelicalPileResults.HelicalPileResults
            Dim outputCurve As New MOD_HelicalPileResults.HelicalPileResults
            Dim ActiveStage As Integer = wall.GetNumberOfStages
            Dim LoadGroup As Loads.LoadGroup = PassLoadsToLoadGroup(section)
            Dim wbh As SummaryTableBuilder.LoadCalculator
            Dim bh1 As BoringHelpers.Boring = wall.BoringAtX(section.BaseOffset, 0, BH, pr.Borings, pr, False)


            LoadGroup.CalculateAllLoadsAllStages(wall, -1)
            Dim numberofstages As Integer = -1
            Call section.AnchorData.Redim_ResultsNstages(wall.GetNumberOfStages, False, numberofstages)



            For i = 0 To wall.GetNumberOfStages
                section.AnchorData.IsActive(i) = section.IsActive(i)
            Next
            ' The load group's reference level is the support's Elevation, where the element-based
            ' methods use StartZ.
            LoadGroup.Z = section.Elevation



            If section.Footing.Element.MyPile.PileInstallMethod = 0 Then
                section.Footing.Element.MyPile.PileInstallMethod = 1
            End If
            Dim AP As PileProfileModule.AnalysisProfile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(section.Footing.Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, pr.GeneralInfo)
            ' Analysis type 0 with a free pile head, whatever the footing says.
            AP.Options.LateralAssume.AnalysisType = 0
            AP.Options.LateralAssume.HeadIsFixedForRotation = False
            Dim NHbar As New PileAnalysisModule4.PileAnalyzer()
            NHbar.IsGrouted = combination
            NHbar.SupportElements = section.FemResults
            ' The diameter returned here is discarded.
            section.Footing.Element.MyPile.GetDiameterBasic(0, wall.ProjectInfo)
            Dim cult As New LoadAnalysis.LoadSeries
            cult.Values.Add(BinaryResources.GetDouble(9))


            ' Three multiplier slots are created, and slot 1's depth is the free plus fixed
            ' length, for example 4 + 6 = 10; UsePYmultipliers is then set to False below.
            AP.Options.LateralAssume.PYmult = New MOD_HelicalPileResults.LateralPYmult(2) {}
            AP.Options.LateralAssume.PYmult(0).P = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(0).y = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(1).D = section.Lfix + section.Lfree
            AP.Options.LateralAssume.PYmult(1).P = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(1).y = BinaryResources.GetDouble(9)

            AP.Options.LateralAssume.UsePYmultipliers = False
            AP.Options.LateralAssume.SetDefaultDX(wall.ProjectInfo)
            AP.Options.LateralAssume.DX(0) = 0.25

            outputCurve.IsActive = New Boolean(wall.GetNumberOfStages) {}
            outputCurve.Fx = New Double(wall.GetNumberOfStages) {}
            outputCurve.FxTension = New Double(wall.GetNumberOfStages) {}

            For ss = 0 To wall.GetNumberOfStages
                outputCurve.IsActive(ss) = section.IsActive(ss)

                outputCurve.Fx(ss) = section.AxialForces(ss)
                ' FxTension is the smaller of the axial force and this resource value, so each
                ' stage's force is capped at that value.
                outputCurve.FxTension(ss) = Math.Min(section.AxialForces(ss), BinaryResources.GetDouble(8))
            Next

            ' Copies the support's LuV onto the pile before the analysis reads the pile.
            section.Footing.Element.MyPile.LuV = section.LuV


            Try
                ' This assignment sits inside the Try, so an empty Li list throws here and skips
                ' the analysis, leaving outputCurve with only the values set above.
                section.Footing.Element.MyPile.Li(0).NonHelicalIndex = section.Index
                Call NHbar.AnalyzeOneStageDeepEX(pr, Stage, BH, wall, section.Footing.Element.MyPile, AP.Options, outputCurve, bh1, LoadGroup, wbh, True, False, Nothing, Histoo)
            Catch ex As Exception
            End Try

            Return outputCurve
        End Function
        ''' <summary>
        ''' Loops the single-stage analysis over every active stage, with analysis type -1 and depth
        ''' analysis turned off. All stages write into the same outputCurve and LoadGroup.
        ''' </summary>
        Public Shared Function PerformSupportPileAnalysisAllStages(ByRef wall As SummaryTableBuilder.DesignSection, ByRef section As SoilReinforcement.Support, ByRef BH As List(Of EarthPressure.SoilLayer2), ByRef combination As Boolean, ByRef pr As CountryLookup.ProjectModel) As MOD_HelicalPileResults.HelicalPileResults
            Dim outputCurve As New MOD_HelicalPileResults.HelicalPileResults
            Dim ActiveStage As Integer = wall.GetNumberOfStages
            Dim LoadGroup As Loads.LoadGroup = PassLoadsToLoadGroup(section)
            Dim wbh As SummaryTableBuilder.LoadCalculator
            Dim bhh As BoringHelpers.Boring = wall.BoringAtX(section.BaseOffset, 0, BH, pr.Borings, pr, False)

            LoadGroup.CalculateAllLoadsAllStages(wall, -1)
            Dim numberofstages As Integer = -1
            Call section.AnchorData.Redim_ResultsNstages(wall.GetNumberOfStages, False, numberofstages)



            For i = 0 To wall.GetNumberOfStages
                section.AnchorData.IsActive(i) = section.IsActive(i)
            Next
            LoadGroup.Z = section.Elevation



            If section.Footing.Element.MyPile.PileInstallMethod = 0 Then
                section.Footing.Element.MyPile.PileInstallMethod = 1
            End If
            Dim AP As PileProfileModule.AnalysisProfile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(section.Footing.Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, pr.GeneralInfo)
            AP.Options.LateralAssume.AnalysisType = -1
            AP.Options.PerformDepthAnalysis = False
            AP.Options.LateralAssume.HeadIsFixedForRotation = False
            Dim NHbar As New PileAnalysisModule4.PileAnalyzer()
            NHbar.IsGrouted = combination
            section.Footing.Element.MyPile.GetDiameterBasic(0, wall.ProjectInfo)
            Dim cult As New LoadAnalysis.LoadSeries
            cult.Values.Add(BinaryResources.GetDouble(9))


            AP.Options.LateralAssume.PYmult = New MOD_HelicalPileResults.LateralPYmult(2) {}
            AP.Options.LateralAssume.PYmult(0).P = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(0).y = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(1).D = section.Lfix + section.Lfree
            AP.Options.LateralAssume.PYmult(1).P = BinaryResources.GetDouble(9)
            AP.Options.LateralAssume.PYmult(1).y = BinaryResources.GetDouble(9)

            AP.Options.LateralAssume.UsePYmultipliers = False
            AP.Options.LateralAssume.SetDefaultDX(wall.ProjectInfo)
            AP.Options.LateralAssume.DX(0) = 0.25


            outputCurve.IsActive = New Boolean(wall.GetNumberOfStages) {}
            outputCurve.Fx = New Double(wall.GetNumberOfStages) {}
            For ss = 0 To wall.GetNumberOfStages
                outputCurve.IsActive(ss) = section.IsActive(ss)
                outputCurve.Fx(ss) = section.AxialForces(ss)

            Next
            ' For each stage, the DR_Side value of that wall's stage is passed as the final
            ' argument, where the one-stage variant passes Histoo.
            Dim wallIndex As Integer = section.WallIndex
            For i = 0 To ActiveStage
                If section.IsActive(i) Then
                    ' Each stage has its own Try, so a failure on one stage does not stop the
                    ' later ones.
                    Try

                        Dim bhindex As Integer = wall.Walls(wallIndex).Stages(i).DR_Side
                        NHbar.AnalyzeOneStageDeepEX(pr, i, BH, wall, section.Footing.Element.MyPile, AP.Options, outputCurve, bhh, LoadGroup, wbh, True, False, Nothing, bhindex)
                    Catch ex As Exception

                    End Try
                End If
            Next


            Return outputCurve
        End Function
        ''' <summary>
        ''' Builds a single-wall design section for a 3D support element from the section whose
        ''' index is given. It clears every load, anchor, support and control-point collection,
        ''' extends the stages to pr.MaxNumberOfStages and moves the section to the element's start.
        ''' It sets the ground surface and water levels from project data at the start node, and
        ''' then runs the standard all-stage capacity analysis.
        ''' </summary>
        Public Sub CalculatePileCapacityAllStages3D(ByRef lc As SupportElements.SupportElement, ByRef section As Integer, ByRef histo As Integer, ByRef combination As Boolean, ByRef pr As CountryLookup.ProjectModel)

            Dim WLoads As New List(Of EarthPressure.SoilLayer2)
            ' The soil-layer list handed to the analysis is a copy of pr.Sleeves, not the
            ' section's own layers.
            EarthPressure.SoilLayer2.CopyArray(pr.Sleeves, WLoads, False, True)



            Dim wall As SummaryTableBuilder.DesignSection = pr.DesignSections(section).Clone(pr)
            Dim maxstage As Integer = wall.GetNumberOfStages

            Dim ActiveStage As Integer = pr.MaxNumberOfStages


            wall.Anchors.Clear()
            wall.Supports2.Clear()
            wall.LineLoads.Clear()
            wall.MomentLoads.Clear()
            wall.Trains.Clear()
            wall.Surcharges2.Clear()
            wall.Surcharges.Clear()
            wall.Anchors2.Clear()
            wall.DistributedLoads.Clear()
            wall.ControlPoints.Clear()

            ' Must run before the stage loop, which indexes Stages(st) up to ActiveStage on
            ' Walls(0).
            wall.AdjustStages(ActiveStage, pr)


            wall.MoveToProjectXY(lc.StartX, lc.StartY, BinaryResources.GetDouble(8))

            If wall.GetNumberOfWalls > 0 Then
                ' Removal runs from the top index down to 1, so each RemoveAt leaves the lower
                ' indices in place and Walls(0) is kept.
                For i = wall.GetNumberOfWalls To 1 Step -1
                    wall.Walls.RemoveAt(i)
                Next
            End If

            For st = 0 To ActiveStage

                ' Surface and water levels are looked up at the start node for each stage; the
                ' water value is written both to Z and to PrimaryValue.
                Dim ds As Double = pr.GetSurfaceElevation(lc.StartNode.X, lc.StartNode.Y, st)
                Dim Ds1 As Double = pr.GetWaterElevation(lc.StartNode.X, lc.StartNode.Y, st, wall)
                wall.SetLevelSurface(ds, 0, 0, st, st, pr)
                wall.Walls(0).Stages(st).WaterData.Z = Ds1
                wall.Walls(0).Stages(st).WaterData.PrimaryValue = Ds1

            Next

            ' histo is reset to 0 and then passed as AnalysisType, ByRef, so the caller's variable
            ' holds that value. The call always uses grouting True and no FOS or concrete step.
            histo = 0
            CalculatePileCapacityAllStages(wall, lc, WLoads, histo, True, pr, False, False)


        End Sub


    End Class


End Module

Module NoteModule
    ''' <summary>
    ''' Wraps a RichTextBox with a name, a hide flag, a page visibility code and a list of page
    ''' numbers.
    ''' </summary>
    Public Class AdaptableNote

        Public Name As String
        Public text As New RichTextBox
        Public Hide As Boolean
        ''' <summary>
        ''' Starts at -1 until it is set or read from XML.
        ''' </summary>
        Public PageVisibility As Integer = -1
        ''' <summary>
        ''' Copied by Clone but neither written nor read by the XML methods.
        ''' </summary>
        Public PageNumbers As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        ''' Writes one S_End element with a child element per setting. Booleans, integers and the
        ''' BorderStyle enum are turned into strings by VB's implicit conversion. The RTF markup is
        ''' written as escaped element text.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("S_End")
            w.WriteStartAttribute("I_dent", ID)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("Hide", Me.Hide)
            w.WriteElementString("PageVisibility", Me.PageVisibility)
            w.WriteElementString("Width", Me.text.Width)
            w.WriteElementString("Height", Me.text.Height)
            w.WriteElementString("BorderStyle", Me.text.BorderStyle)

            w.WriteElementString("Multiline", Me.text.Multiline)
            w.WriteElementString("Rtf", Me.text.Rtf)
            w.WriteElementString("Left", Me.text.Left)
            w.WriteElementString("Top", Me.text.Top)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Matches each node's LocalName against the names WriteToXML uses and ignores any other
        ''' names. Text is converted back by implicit conversion, so a non-numeric Width or a
        ''' non-boolean Hide throws InvalidCastException and stops the loop.
        ''' </summary>
        Public Function ReadFromXML(ByRef w As System.Xml.XmlNodeList) As AdaptableNote
            For Each xNode As Xml.XmlNode In w

                Select Case xNode.LocalName

                    Case "Name"
                        Me.Name = xNode.InnerText
                    Case "Hide"
                        Me.Hide = xNode.InnerText
                    Case "PageVisibility"
                        Me.PageVisibility = xNode.InnerText
                    Case "Width"
                        Me.text.Width = xNode.InnerText
                    Case "Height"
                        Me.text.Height = xNode.InnerText
                    Case "BorderStyle"
                        Me.text.BorderStyle = xNode.InnerText
                    Case "Multiline"
                        Me.text.Multiline = xNode.InnerText
                    Case "Rtf"
                        ' Assigning Rtf makes the control parse the markup; reading Width and
                        ' Height before it does not affect the parse.
                        Me.text.Rtf = xNode.InnerText
                    Case "Left"
                        Me.text.Left = xNode.InnerText
                    Case "Top"
                        Me.text.Top = xNode.InnerText


                End Select
            Next
        End Function


        ''' <summary>
        ''' Copies name, flags and page numbers directly, then copies the text box's public
        ''' properties by reflection onto a new RichTextBox.
        ''' </summary>
        Public Function Clone() As AdaptableNote
            Dim N As New AdaptableNote
            N.Name = Me.Name
            N.Hide = Me.Hide
            N.PageVisibility = Me.PageVisibility

            For Each i In PageNumbers
                N.PageNumbers.Add(i)
            Next

            Dim cnt As Integer

            ' In the first pass, any property that throws on read or write is skipped by the empty
            ' Catch, so read-only or handle-dependent properties simply keep the new control's
            ' defaults.
            Dim properties() As System.Reflection.PropertyInfo = Me.text.GetType().GetProperties()
            For cnt = 0 To properties.Length() - 1
                Dim p As System.Reflection.PropertyInfo = properties(cnt)
                If p.CanRead Then
                    Try
                        N.text.GetType().GetProperty(p.Name).SetValue(N.text, p.GetValue(Me.text, Nothing))
                    Catch ex As Exception
                    End Try
                End If
            Next


            ' In the second pass, only properties the target reports as writable are copied, and
            ' this pass has no Try, so a getter that throws here propagates to the caller.
            For Each dp As System.Reflection.PropertyInfo In Me.text.GetType().GetProperties
                If dp.CanRead AndAlso N.text.GetType().GetProperty(dp.Name).CanWrite Then
                    N.text.GetType().GetProperty(dp.Name).SetValue(N.text, dp.GetValue(Me.text, Nothing))
                End If
            Next

            Return N
        End Function
    End Class


End Module
