Partial Friend Module SummaryTableBuilder

    Partial Public Class DesignSection

#Region "Main Properties"

        ''' <summary>
        ''' Used as an inclusive upper bound, so the FEM import loops and Displacements cover stages
        ''' 0 through Nstages.
        ''' </summary>
        Public Nstages As Integer

        Public BearingLayers() As GraphDrawing2.SeriesStyle

        Public IsCalculated As Boolean
        ''' <summary>
        ''' When set, PassFromLinkedDesignSection copies data from the section at LinkIndex, unless
        ''' LinkIndex is the caller's own index.
        ''' </summary>
        Public LinkToDesignSection As Boolean
        Public LinkIndex As Integer
        Public CriticalUplift As Double

        Public LastModified As Date  'date of last modification
        Public Const Code10 As Integer = 10
        Public Const Code11 As Integer = 11
        ''' <summary>
        ''' Replaced by a new instance whenever an ImportModelinSystematicFEM method runs. The run
        ''' and output methods act on whichever instance is current.
        ''' </summary>
        Public FemModel As FeModelImporter

        Public PileCapResults As PileResultCopier.PileMaxValues
        ''' <summary>
        ''' UseFE returns True only when this is 1.
        ''' </summary>
        Public ModelType As Integer
#End Region

        ''' <summary>
        ''' Checks run only when ShapeType is 3; any other shape returns False untested. Walls are
        ''' checked first, then every anchor at every stage. The first property
        ''' WallTypeNotApplicableForAxisym rejects jumps to goToExit. The result says whether such a
        ''' property was found, and the message box appears only when ShowMsg is also True.
        ''' </summary>
        Function CheckAxisymWallProp(ByVal ShowMsg As Boolean, ByRef DB As CountryLookup.ProjectModel) As Boolean
            Dim isNotApplicable As Boolean = False
            Dim pileORwall As String = ""    'pile or Wall
            If ShapeType = 3 Then
                ' Both bounds are inclusive, so walls 0 through GetNumberOfWalls are tested.
                For i = 0 To GetNumberOfWalls()
                    If SlopeStability.WallTypeNotApplicableForAxisym(GetWallSection(i, DB), pileORwall, Me.Walls(i).MyWall, DB.GeneralInfo) Then
                        isNotApplicable = True
                        GoTo goToExit
                    End If
                Next
                If Me.Anchors.Count <> 0 Then
                    For i = 0 To Me.Anchors.Count - 1
                        For j = 0 To GetNumberOfStages()
                            ' The property is looked up in DB.Walls through the anchor's
                            ' WallProperty for stage j, while the wall passed alongside is always
                            ' Walls(0).
                            If SlopeStability.WallTypeNotApplicableForAxisym(DB.Walls(Me.Anchors(i).WallProperty(j)), pileORwall, Me.Walls(0).MyWall, DB.GeneralInfo) Then
                                isNotApplicable = True
                                GoTo goToExit
                            End If
                        Next
                    Next
                End If
goToExit:
                If isNotApplicable And ShowMsg Then
                    ' The message is built in Greek first and replaced by English text with a
                    ' different title when UnitConversions.StageCount is 1.
                    Dim msg As String = "Στην ενότητα "
                    Dim msgtitlestr As String = UnitConversions.AppTitle + " 3D Stat" + " analysis"
                    msg = msg + "Δεν επιτρέπεται να οριστεί άξονας συμμετρίας ακριβώς στο κέντρο των πασσάλων."
                    msg = msg + vbNewLine
                    msg = msg + "Προτείνεται άξονας συμμετρίας στις διαμήκεις μεσοαποστάσεις μεταξύ δύο γειτονικών πασσαλοσειρών"
                    If UnitConversions.StageCount = 1 Then
                        msg = "In section " + "You cannot define symmetry axis in the center of piles" + vbNewLine + "Recommended symmetry axis is located at transversal centerline between adjacent pilegroup lines"
                        msgtitlestr = UnitConversions.AppTitle + " 3D FEM model"
                    End If
                    MsgBox(msg, MsgBoxStyle.OkOnly, msgtitlestr)
                End If
            End If
            Return isNotApplicable
        End Function
        ''' <summary>
        ''' Compares each support's IsActive upper bound with the stage count. Any mismatch, larger
        ''' or smaller, is resized in place by REDIM_Support_Parameters and reported on its own
        ''' line. For example, with 3 stages and Supports2(1).IsActive bounded at 2, support 1 is
        ''' resized and one line is added. An empty string means every support already matched.
        ''' </summary>
        Function ExamineSupportStageNumbers() As String
            Dim ExamineReport As String = ""
            Dim cS As Integer = Me.GetNumberOfStages
            For i = 0 To Me.Supports2.Count - 1
                Dim m As Integer = Me.Supports2(i).IsActive.GetUpperBound(0)
                If m < cS Or m > cS Then
                    SoilReinforcement.REDIM_Support_Parameters(cS, Me.Supports2(i))
                    ExamineReport = ExamineReport + " Support " + CStr(i) + " " + "Δεν είχε τους αριθμούς δραπάνου σωστούς" + vbNewLine
                End If
            Next
            Return ExamineReport
        End Function
        ''' <summary>
        ''' Sums CheckSurfaceIntegrity over every wall at every stage, both ranges inclusive. The
        ''' result is 0 only when every call returns 0.
        ''' </summary>
        Function ExamineDoublePointsInSurfaces() As Integer
            Dim r As Integer = 0
            For j = 0 To Me.GetNumberOfStages
                For i = 0 To Me.GetNumberOfWalls
                    r = r + Me.Walls(i).Stages(j).CheckSurfaceIntegrity
                Next
            Next
            Return r
        End Function

        ''' <summary>
        ''' Copies the linked section's data into this one when linking is on and the link points
        ''' elsewhere. Any exception from the copy is caught and dropped, so the caller gets no
        ''' indication of whether the copy ran.
        ''' </summary>
        Sub PassFromLinkedDesignSection(ByRef DSindex As Integer, ByRef DB As CountryLookup.ProjectModel)
            Try
                If LinkToDesignSection AndAlso LinkIndex <> DSindex Then
                    Copy_DesignSection(DB.DesignSections(LinkIndex), True, True, True, True, True, True, True, False, False, False, False, True, True, DB)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Can lower ProjectInfo.Bottom and Geometry.Bottom below the deepest pile tip, but never
        ''' raises them.
        ''' </summary>
        Sub AdjustModelBottom()
            Dim modelBottom As Double = ProjectInfo.Bottom
            Dim stepSize As Double = 0.5
            ' The offset is added before stepSize is switched, so it is 0.5 in every unit system.
            ' With no piles the value stays above Bottom, and nothing changes.
            modelBottom += stepSize
            If ProjectInfo.UnitSystem > 1 Then
                stepSize = 2
            End If
            For Each pile As MOD_PileClass.Pile In Me.Anchors3
                ' The tip elevation is Z minus the stage 0 excavation MaxDepth times the sine of
                ' the pile angle, converted from degrees.
                modelBottom = Math.Min(pile.MyPile.Z - Stages(0).Excavation.MaxDepth * Math.Sin(pile.MyPile.Angle * Math.PI / 180), modelBottom)
                ' Int floors toward negative infinity, then one more step is subtracted. For
                ' example, at step 0.5 with Bottom -20 and one pile at Z 0, angle 90, MaxDepth 18:
                ' min(-18, -19.5) = -19.5, then -39 × 0.5 − 0.5 = -20, which is not below -20, so
                ' Bottom stays. Because this runs inside the loop, each further pile lowers the
                ' running value by at least another step.
                modelBottom = Int(modelBottom / stepSize) * stepSize - stepSize
            Next
            If modelBottom < ProjectInfo.Bottom Then
                ProjectInfo.Bottom = modelBottom
                Me.Geometry.Bottom = modelBottom
            End If
        End Sub

        ''' <summary>
        ''' Recalculates the loads of every pile in Anchors3 for all stages, passing this section
        ''' and -1.
        ''' </summary>
        Sub CalculateAllLoads()
            For Each pile As MOD_PileClass.Pile In Me.Anchors3
                pile.MyLoads.CalculateAllLoadsAllStages(Me, -1)
            Next
        End Sub

        ''' <summary>
        ''' Collects the index of every other section whose GetMyDSparent result matches that of
        ''' DSindex. DSindex itself is excluded, and the list is empty when no other section shares
        ''' its parent.
        ''' </summary>
        Function GetListOfLinkedDesignSections(ByRef DSindex As Integer, ByRef DesignSections() As DesignSection) As List(Of Integer)
            Dim linkedSections As New List(Of Integer)
            Dim parentIndex As Integer = GetMyDSparent(DesignSections, DSindex)
            For i = 0 To DesignSections.GetUpperBound(0)
                If i <> DSindex AndAlso GetMyDSparent(DesignSections, i) = parentIndex Then
                    linkedSections.Add(i)
                End If
            Next
            Return linkedSections
        End Function

        ''' <summary>
        ''' Passes slab-strip maxima from each linked section that is calculated and has the same
        ''' footing count, pairing footings by index. Sections with a different footing count are
        ''' skipped, since index pairing would not line up.
        ''' </summary>
        Sub SetFootingStripGlobal(ByRef DSindex As Integer, ByRef DB As CountryLookup.ProjectModel)
            Dim linkedSections As List(Of Integer) = GetListOfLinkedDesignSections(DSindex, DB.DesignSections)
            If linkedSections.Count > 0 Then
                For Each j As Integer In linkedSections
                    If DB.DesignSections(j).IsCalculated AndAlso DB.DesignSections(j).Footings.Count = Footings.Count Then
                        For i = 0 To Footings.Count - 1
                            Footings(i).PassMatchSlabStripGlobalMax(DB.DesignSections(j).Footings(i))
                        Next
                    End If
                Next
            End If
        End Sub

#Region "SOILWORKS methods"

        Function UseFE() As Boolean
            Return ModelType = 1
        End Function

        ''' <summary>
        '''  create single pile FE model according to DeepEx database info and run the analysis
        ''' </summary>
        Sub runFEManalysisSinglePile(ByRef DSindex As Integer)

            ' The local CurrentStage stays 0, while FemModel.CurrentStage is set to 1 before the
            ' mesh update and to 3 after the analysis. The mesh update, result reading and
            ' post-processing all use stage 0.
            Dim CurrentStage As Integer

            ' This call must come first, since it replaces FemModel with a new instance. The calls
            ' below then act on it in order: mesh, construct, record, update, run.
            ImportModelinSystematicFEMSinglePile(DSindex)
            CurrentStage = 0
            FemModel.GenerateMesh()
            FemModel.ConstructModel()
            FemModel.RecordModel()
            FemModel.CurrentStage = 1
            FemModel.update3DFEMmesh(CurrentStage)
            FemModel.RunAnalysis(False, False, False)
            FemModel.CurrentStage = 3
            'Check single pile Save Status
            FemModel.readResults(CurrentStage)
            ' Post-processing runs only when stage 0 reports results.
            If FemModel.IsCalculated(CurrentStage) Then
                FemModel.update3DFEMpost(CurrentStage)
            End If

        End Sub

        ''' <summary>
        '''  create pilegroup FE model according to DeepEx database info and run the analysis
        ''' </summary>
        Sub runFEManalysisSinglePilegroup(ByRef DSindex As Integer)

            ' Same sequence as the single-pile run, but the model is built from Footings as
            ' pilegroups.
            Dim CurrentStage As Integer

            ImportModelinSystematicFEMpilegroup(DSindex)
            CurrentStage = 0
            FemModel.GenerateMesh()
            FemModel.ConstructModel()
            FemModel.RecordModel()
            FemModel.CurrentStage = 1
            FemModel.update3DFEMmesh(CurrentStage)
            FemModel.RunAnalysis(False, False, False)
            FemModel.CurrentStage = 3
            'Check pilegroup Save Status
            FemModel.readResults(CurrentStage)
            If FemModel.IsCalculated(CurrentStage) Then
                FemModel.update3DFEMpost(CurrentStage)
            End If

        End Sub

        ''' <summary>
        ''' Reads results for each calculated stage from 0 to Nstages and imports them into this
        ''' section. Mode 1 imports into every footing and mode 0 into Anchors3(0) only. Any other
        ''' mode imports nothing, and stages without results are skipped.
        ''' </summary>
        Sub ImportOutputFEM(ByRef CurrentStage As Integer)

            Dim i As Integer

            If DeepFNDanalysisMode = 1 Then
                For i = 0 To Nstages
                    'Check single wall Save Status
                    If FemModel.IsCalculated(i) Then
                        FemModel.readResults(i)
                        'Import Footings Results
                        For p = 0 To Footings.Count - 1
                            FemModel.ImportPilegroupProperties(Me, i, Footings(p))
                        Next
                    End If
                Next

            ElseIf DeepFNDanalysisMode = 0 Then
                For i = 0 To Nstages
                    'Check single wall Save Status
                    If FemModel.IsCalculated(i) Then
                        FemModel.readResults(i)
                        'Import piles Results
                        FemModel.ImportPileProperties(Me, i, Anchors3(0))
                    End If
                Next
            End If
            'reload results
            Dim tempStage As Integer = 0
            ' Reading stage 0 again at the end leaves its results loaded, whichever stage was read
            ' last.
            If FemModel.IsCalculated(tempStage) Then
                FemModel.readResults(tempStage)
            End If
        End Sub
        ''' <summary>
        ''' Reads results for every calculated stage without importing them into piles or footings,
        ''' then reloads stage 0 so it is the stage left loaded.
        ''' </summary>
        Sub ImportOutputFEMsingle(ByRef CurrentStage As Integer)

            Dim i As Integer

            For i = 0 To Nstages
                'Check single wall Save Status
                If FemModel.IsCalculated(i) Then
                    FemModel.readResults(i)
                End If
            Next i
            'reload results
            Dim tempStage As Integer = 0
            If FemModel.IsCalculated(tempStage) Then
                FemModel.readResults(tempStage)
            End If

        End Sub

        ''' <summary>
        ''' Builds a fresh FemModel for a pilegroup run in this order: stage settings, box, ground
        ''' and water surfaces for stages 0 to Nstages, soil layers, then each footing. It needs at
        ''' least one footing, because the box is centred on Footings(0).
        ''' </summary>
        Sub ImportModelinSystematicFEMpilegroup(ByRef DSindex As Integer)
            Dim xo, x1, z0, y0, y1 As Double
            Dim boringHelix As BoringHelpers.Boring
            ' The groundwater height always comes from the first wall of the first design section
            ' of CountryLookup.Project3D, scaled by its GeneralInfo.Scale, whatever DSindex is.
            FemModel = New FeModelImporter(CountryLookup.Project3D.DesignSections(0).Walls(0).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.Scale, Nstages)
            FemModel.Project = CountryLookup.Project3D
            FemModel.DSindex = CStr(DSindex)
            ''''
            ' define box (x dirs Left - Right)
            '''''''
            FemModel.Project.StageProperties.Clear()
            ' The project's stage properties are cleared and refilled from the new model's list.
            ' Each is first set to the Krylov algorithm with a relative substep tolerance of
            ' 0.0001.
            For i = 0 To FemModel.StageProperties.Count() - 1
                FemModel.StageProperties(i).Algorithm = FemModel.StageProperties(i).algorithm_krylov
                FemModel.StageProperties(i).FE_SubStepRelativeTolerance = 0.0001
                FemModel.Project.StageProperties.Add(FemModel.StageProperties(i))
            Next

            ' Sized 0 to Nstages, one slot per stage.
            ReDim FemModel.Displacements(Nstages)

            xo = ProjectInfo.Left
            x1 = ProjectInfo.Right
            z0 = ProjectInfo.Bottom
            ' The y extent equals the x extent and is centred on the first footing, giving a
            ' square plan. For Left -10, Right 30 and CenterY 5, the box spans y -15 to 25.
            y0 = Footings(0).CenterY - (ProjectInfo.Right - ProjectInfo.Left) / 2
            y1 = Footings(0).CenterY + (ProjectInfo.Right - ProjectInfo.Left) / 2
            FemModel.addBoxDimensions(xo, y0, z0, x1, y1)

            Dim surface As FEsurface3D
            For i = 0 To Nstages
                surface = New FEsurface3D

                'Place in the mid perimeter of pilegroup
                boringHelix = BoringAtX((xo + x1) / 2, i, CountryLookup.Project3D.Sleeves)
                ' Each stage's ground surface is a flat plane at the top elevation EL(0) of that
                ' stage's boring at the box's mid x.
                surface.addHorizontalBaseSurface(xo, x1, y0, y1, z0, boringHelix.EL(0))
                surface.generateLocationMesh()
                FemModel.Surfaces.Add(surface)

            Next
            FemModel._isTransient = True
            Dim waterIndex As Integer
            For i = 0 To Nstages
                surface = New FEsurface3D

                ' Water surfaces are flat planes at stage i's Water_EL at mid x, one per stage.
                ' The same waterIndex variable is passed ByRef to every call.
                surface.addHorizontalBaseSurface(xo, x1, y0, y1, z0, FlowBoundaryHelpers.Water_EL(i, (xo + x1) / 2, Me, waterIndex))
                surface.generateLocationMesh()
                FemModel.WaterSurfaces.Add(surface)

            Next
            ''''
            'import boring for 1 point, same for each stage
            ''''
            FemModel.InputHorizontalLayers(BoringAtX((xo + x1) / 2, 0, CountryLookup.Project3D.Sleeves))

            ' import pilegroups
            For p = 0 To Footings.Count - 1
                ' Each footing in Footings is added as a pilegroup of this section.
                FemModel.addPilegroup(Me, Footings(p))
            Next
        End Sub

        ''' <summary>
        ''' Same build as the pilegroup model, except the box is centred on y 0 and each pile in
        ''' Anchors3 is added instead of footings.
        ''' </summary>
        Sub ImportModelinSystematicFEMSinglePile(ByRef DSindex As Integer)
            Dim xo, x1, z0, y0, y1 As Double
            Dim boringHelix As BoringHelpers.Boring
            FemModel = New FeModelImporter(CountryLookup.Project3D.DesignSections(0).Walls(0).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.Scale, Nstages)
            FemModel.Project = CountryLookup.Project3D
            FemModel.DSindex = CStr(DSindex)
            ''''
            ' define box (x dirs Left - Right)
            '''''''
            FemModel.Project.StageProperties.Clear()
            For i = 0 To FemModel.StageProperties.Count() - 1
                FemModel.StageProperties(i).Algorithm = FemModel.StageProperties(i).algorithm_krylov
                FemModel.StageProperties(i).FE_SubStepRelativeTolerance = 0.0001
                FemModel.Project.StageProperties.Add(FemModel.StageProperties(i))
            Next

            ReDim FemModel.Displacements(Nstages)

            xo = ProjectInfo.Left
            x1 = ProjectInfo.Right
            z0 = ProjectInfo.Bottom
            ' Centred on y 0, so for Left -10 and Right 30 the box spans y -20 to 20.
            y0 = -(ProjectInfo.Right - ProjectInfo.Left) / 2
            y1 = (ProjectInfo.Right - ProjectInfo.Left) / 2
            FemModel.addBoxDimensions(xo, y0, z0, x1, y1)

            Dim surface As FEsurface3D
            For i = 0 To Nstages
                surface = New FEsurface3D

                boringHelix = BoringAtX((xo + x1) / 2, i, CountryLookup.Project3D.Sleeves)
                surface.addHorizontalBaseSurface(xo, x1, y0, y1, z0, boringHelix.EL(0))
                surface.generateLocationMesh()
                FemModel.Surfaces.Add(surface)

            Next
            FemModel._isTransient = True
            Dim waterIndex As Integer
            For i = 0 To Nstages
                surface = New FEsurface3D

                surface.addHorizontalBaseSurface(xo, x1, y0, y1, z0, FlowBoundaryHelpers.Water_EL(i, (xo + x1) / 2, Me, waterIndex))
                surface.generateLocationMesh()
                FemModel.WaterSurfaces.Add(surface)

            Next

            ' Soil layers come from the stage 0 boring at mid x and serve every stage.
            FemModel.InputHorizontalLayers(BoringAtX((xo + x1) / 2, 0, CountryLookup.Project3D.Sleeves))
            For p = 0 To Me.Anchors3.Count - 1
                FemModel.addPile(Me, Me.Anchors3(p))
            Next

        End Sub

#End Region

        ''' <summary>
        ''' Returns True and clears msg when footings exist, the analysis mode is above 0, and
        ''' either no calculation is running or ShowAxes is off with some footing treated as a pile
        ''' raft. In every other case it returns False and leaves msg untouched.
        ''' </summary>
        Function Warnforcaps(ByRef msg As Object) As Boolean
            Dim result As Boolean
            If Footings.Count > 0 And DeepFNDanalysisMode > 0 Then
                If Not UnitConversions.IsCalculationRunning Then
                    msg = ""
                    Return True
                End If
                If Not UnitConversions.ShowAxes Then
                    For Each footing As FootingModule.Footing In Footings
                        If footing.TreatAsPileRaft Then
                            msg = ""
                            Return True
                        End If
                    Next
                End If
            End If
            Return result
        End Function

        Sub CalculateFootingLoads()
            ' Recalculates every load group of every footing for all stages.
            For Each footing As FootingModule.Footing In Footings
                For Each loadGroup As Loads.LoadGroup In footing.MyLoads
                    loadGroup.CalculateAllLoadsAllStages(Me, -1)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Resets the section maxima to zero, then raises each to the largest value across the
        ''' footing summaries, which RES.CalculatePileCapSummary computes first for each footing.
        ''' Because the maxima start at 0, negative footing values never appear. With no footings,
        ''' every result is 0 except Pmax.
        ''' </summary>
        Sub CalculatePileCapSummary()
            Me.PileCapResults.MaxValue1 = 0
            Me.PileCapResults.MaxValue2 = 0
            Me.PileCapResults.MaxValue3 = 0
            Me.PileCapResults.MaxValue4 = 0
            Me.PileCapResults.MaxValue5 = 0
            Me.PileCapResults.MaxValue6 = 0
            Me.PileCapResults.Dxmax = 0
            Me.PileCapResults.Dymax = 0
            Me.PileCapResults.Dmax = 0
            Me.PileCapResults.Vmax = 0
            Me.PileCapResults.Mmax = 0
            Me.PileCapResults.Dmax = 0
            Me.PileCapResults.Pmax = 0
            Me.PileCapResults.i = 0
            For Each footing As FootingModule.Footing In Footings
                footing.RES.CalculatePileCapSummary(footing)
                Me.PileCapResults.Dxmax = Math.Max(Me.PileCapResults.Dxmax, footing.RES.Summary.Dxmax)
                Me.PileCapResults.Dymax = Math.Max(Me.PileCapResults.Dymax, footing.RES.Summary.Dymax)
                Me.PileCapResults.Dmax = Math.Max(Me.PileCapResults.Dmax, footing.RES.Summary.Dmax)
                Me.PileCapResults.MaxValue3 = Math.Max(Me.PileCapResults.MaxValue3, footing.RES.Summary.MaxValue3)
                Me.PileCapResults.MaxValue4 = Math.Max(Me.PileCapResults.MaxValue4, footing.RES.Summary.MaxValue4)
                Me.PileCapResults.Mmax = Math.Max(Me.PileCapResults.Mmax, footing.RES.Summary.Mmax)
                Me.PileCapResults.MaxValue5 = Math.Max(Me.PileCapResults.MaxValue5, footing.RES.Summary.MaxValue5)
                Me.PileCapResults.MaxValue6 = Math.Max(Me.PileCapResults.MaxValue6, footing.RES.Summary.MaxValue6)
                Me.PileCapResults.MaxValue1 = Math.Max(Me.PileCapResults.MaxValue1, footing.RES.Summary.MaxValue1)
                Me.PileCapResults.MaxValue2 = Math.Max(Me.PileCapResults.MaxValue2, footing.RES.Summary.MaxValue2)
                Me.PileCapResults.Pmax = Math.Max(Me.PileCapResults.Pmax, footing.RES.Summary.Pmax)
            Next
            ' Vmax is the larger of MaxValue1 and MaxValue2. Mmax also takes in MaxValue3 and
            ' MaxValue4, MmaxCAP is the larger of MaxValue5 and MaxValue6, and Dmax covers Dxmax
            ' and Dymax.
            Me.PileCapResults.Vmax = Math.Max(Me.PileCapResults.MaxValue1, Me.PileCapResults.MaxValue2)
            Me.PileCapResults.Mmax = Math.Max(Me.PileCapResults.Mmax, Math.Max(Me.PileCapResults.MaxValue3, Me.PileCapResults.MaxValue4))
            Me.PileCapResults.MmaxCAP = Math.Max(Me.PileCapResults.MaxValue5, Me.PileCapResults.MaxValue6)
            Me.PileCapResults.Dmax = Math.Max(Me.PileCapResults.Dmax, Math.Max(Me.PileCapResults.Dxmax, Me.PileCapResults.Dymax))
            ' Pmax is floored at 1. For example, footing maxima of 0.2 and 0.4 give 0.4, which
            ' becomes 1.
            Me.PileCapResults.Pmax = Math.Max(Me.PileCapResults.Pmax, 1)
        End Sub

    End Class

End Module
