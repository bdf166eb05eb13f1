Imports GMap.NET.MapProviders
Imports System.IO

''' <summary>
''' Holds SlabPileModel, which builds a slab with its piles and then either writes it as an OpenSees
''' Tcl script or hands it to FeModelImporter. It runs the model and reads the results back into
''' plots, springs and pile stress points.
''' </summary>
Module PileSlabAnalysis
    ''' <summary>
    ''' State lives in parallel lists: PileGroups(i), PileX(i), PileY(i) and the caller's piles(i)
    ''' must refer to the same pile, because every writer and reader pairs them by index. The Tcl
    ''' writers in this class print to VB file number 1, so that file must be open while they run.
    ''' </summary>
    Public Class SlabPileModel
        ' DepthMultiplierTable.AnalysisType: 0 static (load control), 1 pushover (displacement
        ' control), 2 dynamic, as the pile Tcl writers read it.
        Private Enum eum_AnalysisType
            ''' <summary>
            ''' Compared with settings.AnalysisType in CreateTclModel, where load control adds
            ''' nothing beyond the static block.
            ''' </summary>
            LoadControlAnalysis = 0
            DisplacementControlAnalysis = 1
            TimeHistoryAnalysis = 2
        End Enum
        ''' <summary>
        ''' Pile models in the order they were added. Index i here is also index i of PileX, PileY
        ''' and the piles list that callers pass to CreateTclModel and RunPilegroupPY_DeepFEM.
        ''' </summary>
        Public PileGroups As New List(Of PileAnalysisModule2.PileModel)
        Public slab As New PileRaftSlabModel
        ''' <summary>
        ''' Plan coordinates are narrowed to Single when added, and slab.getNode later looks slab
        ''' nodes up by these values.
        ''' </summary>
        Public PileX As New List(Of Single)
        Public PileY As New List(Of Single)
        Public SlabDepth As Double
        ''' <summary>
        ''' Appends the given positions and pile models to the lists this instance already holds and
        ''' never clears them, so calling it twice on one instance doubles every pile. pileYs is
        ''' read at every index of pileXs, so it must be at least as long.
        ''' </summary>
        Public Sub DefineSlabandPiles(ByVal slabName As String, ByVal boundaryNodes As List(Of HelixPile.MeshNode), ByVal modulus As Double, ByVal posX As Double, ByVal posY As Double, ByVal posZ As Double,
            ByVal poissonRatio As Double, ByVal thickness As Double, ByVal unitWeight As Double, ByVal piles As List(Of PileAnalysisModule2.PileModel), ByVal pileXs As List(Of Single), ByVal pileYs As List(Of Single), ByVal firstOption As Boolean, ByVal secondOption As Boolean, Optional ByVal extraValue As Double = 0)
            Dim gravityAccel As Double
            For i1 As Integer = 0 To pileXs.Count - 1
                'Added the values of x and y as they have been defined in the dialog through DefineSlabandPiles()
                Me.PileX.Add(pileXs(i1))
                Me.PileY.Add(pileYs(i1))
            Next

            ' Gravity follows the project's unit system: 32.2 only for code 1, and 9.81 for every
            ' other code.
            gravityAccel = 9.81
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Then
                gravityAccel = 32.2
            End If

            ' Weight and mass densities both scale unitWeight by GeneralInfo.v, with mass equal to
            ' weight over gravity: v = 1 and unitWeight 24 give 24 and 24 / 9.81 ≈ 2.45. The slab
            ' receives the whole accumulated PileX and PileY lists.
            slab.modify(modulus, poissonRatio, thickness, CountryLookup.Project3D.GeneralInfo.v * unitWeight, CountryLookup.Project3D.GeneralInfo.v * unitWeight / gravityAccel, boundaryNodes, Me.PileX, Me.PileY, piles, firstOption, secondOption)
            slab.PosX = posX
            slab.PosY = posY
            slab.SampleCursor = posZ 'for correct z of the slab in OSP model
            ' The shape is generated only after material, load and position are set above, and
            ' before the piles are appended to PileGroups.
            slab.createSlabArbitraryShape(slabName, True)

            For i1 As Integer = 0 To piles.Count - 1
                PileGroups.Add(piles(i1))
            Next
        End Sub
        ''' <summary>
        ''' Writes the whole slab-and-pile OpenSees script to modelName.tcl under path, runs it and
        ''' reads the slab, pile and spring results back. The steps keep a fixed order: model,
        ''' loads, analysis setup, recorders, analysis block, close, run, read. path is joined to
        ''' file names with no separator, so it must end in one.
        ''' </summary>
        Public Sub CreateTclModel(ByVal path As String, ByVal modelName As String, ByRef piles As List(Of FootingModule.FootingPile), ByRef loadCase As Integer, ByRef plot As DeformationPlotHelpers.DeformationPlot, ByRef dynamicPlots As List(Of DeformationPlotHelpers.DeformationPlot), ByRef springs As List(Of HelixPile.slabSpring), ByRef readReactions As Boolean, ByRef headOffset As Double, ByRef settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
            Dim doa As String
            doa = path & modelName & ".tcl"
            ' Any file still open as number 1 is closed first, and an error from that close is
            ' swallowed so the open below can reuse the number.
            Try
                FileClose(1)
            Catch ex As Exception
            End Try
            ' Output mode creates the script file or overwrites an existing one.
            FileOpen(1, doa, OpenMode.Output)
            PrintLine(1, "wipe")
            PrintLine(1, "puts " & Chr(34) & "wipe" & Chr(34))
            ' The four counters start at 0 and are passed to the slab writer, then to each pile's
            ' mesh parser in turn.
            Dim NodeID As Integer, EndElem As Integer
            Dim EndMaterial As Integer, EndSection As Integer
            slab.ModelTCL(NodeID, EndElem, EndMaterial, EndSection)
            For i1 As Integer = 0 To PileGroups.Count - 1
                ' Section tags are 1-based by list position, so the first pile uses 1.
                Dim sectionIndex As Integer = i1 + 1
                Dim helicalToe As Boolean = True
                ' A helical pile whose cylinder-method ultimate capacity is below its
                ' individual-plate tension capacity for this load case is parsed with helicalToe
                ' False. For example, 300 against 350 gives False, while non-helical piles always
                ' keep True.
                If piles(i1).Element.IsHelical AndAlso piles(i1).Element.MyRes.FXcylinderMethod_ULT(loadCase) < piles(i1).Element.MyRes.FXindividualPlateTension_ULT(loadCase) Then
                    helicalToe = False
                End If
                PileGroups(i1).ParseMeshPilegroup(EndMaterial, NodeID, EndElem, EndSection, piles(i1).Element.MyRes.StressPoints(loadCase), loadCase, piles(i1).Element.MyRes.MyTipPlate, piles(i1).Element.MyRes.MyPlates, helicalToe)
                ' With a rigid perimeter, each slab node inside this pile's top perimeter,
                ' measured from the pile's grid point GridXs(i1), GridYs(i1), gets its own
                ' equalDOF line. The node exactly at the grid point is skipped, and EndElem rises
                ' by one per line written.
                If slab.RigidPerimeterConnection = True Then
                    Dim m1 = PileGroups(i1).ModelTclPilegroup(piles(i1).Element.MyPile, NodeID, EndSection, sectionIndex, headOffset)
                    For i2 As Integer = 0 To slab.Nodes.Count - 1
                        If PileGroups(i1).WithinPerimeterTop(slab.Nodes(i2).x - slab.GridXs(i1), slab.Nodes(i2).y - slab.GridYs(i1)) Then
                            If Not (slab.Nodes(i2).x = slab.GridXs(i1) And slab.Nodes(i2).y = slab.GridYs(i1)) Then
                                PrintLine(1, "equalDOF" & CStr(EndElem + 1) & " " & m1 & " " & slab.Nodes(i2).id & " " & 100000 & " " & 1 & " " & 1 & " " & 100000 & " " & 100000 & " " & 100000 & " " & sectionIndex)
                                EndElem = EndElem + 1
                            End If
                        End If
                    Next
                Else
                    Dim m1 = PileGroups(i1).ModelTclPilegroup(piles(i1).Element.MyPile, NodeID, EndSection, sectionIndex, headOffset)
                    ' Otherwise one slab node at the pile position is tied to the pile head node
                    ' m1: all six degrees of freedom when the head is fixed against rotation, only
                    ' the three translations when it is free to rotate.
                    If PileGroups(i1).PrimaryResults.HeadIsFixedForRotation Then
                        PrintLine(1, "equalDOF" & " " & slab.getNode(Me.PileX(i1), PileY(i1)) & " " & m1 & " " & 1 & " " & 2 & " " & 3 & " " & 4 & " " & 5 & " " & 6)
                    Else
                        PrintLine(1, "equalDOF" & " " & slab.getNode(Me.PileX(i1), PileY(i1)) & " " & m1 & " " & 1 & " " & 2 & " " & 3)
                    End If
                End If
            Next
            PrintLine(1, "wipe")
            PrintLine(1, "puts " & Chr(34) & "clear" & Chr(34))

            ' Loads are written slab first, then each pile group in list order.
            slab.LoadTCL()
            For i1 As Integer = 0 To PileGroups.Count - 1
                PileGroups(i1).TCLloads()
            Next
            PrintLine(1, "puts" & " " & Chr(34) & "setUpAnalysis" & Chr(34))

            ' Tolerance and pushover displacements come from the first stage of the first design
            ' section. Eigen, analysis-type and dynamic options come from the settings argument,
            ' so the two sources can differ.
            Dim analysisSettings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions = CountryLookup.DesignSections(0).Stages(0).GeneralInfo.LateralAssume
            ' Eigen storage is sized before the recorders are written: the plot gets NumModes
            ' result slots, and every p-y result point gets Dx, Dy and Dz eigen arrays of NumModes
            ' entries. ReDim without Preserve drops anything those arrays held.
            If settings.RunEigenAnalysis = True Then
                plot.allocateEigenResults(settings.NumModes)

                For n1 = 0 To PileGroups.Count - 1
                    'strength degradation stress points
                    For i1 As Integer = 0 To piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRES.GetUpperBound(0)
                        ReDim piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRES(i1).DxEigen(settings.NumModes - 1)
                        ReDim piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRES(i1).DyEigen(settings.NumModes - 1)
                        ReDim piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRES(i1).DzEigen(settings.NumModes - 1)
                    Next
                Next

                recordEigenAnalysis(settings.NumModes)

            End If

            ' The static analysis block and the slab and pile recorders are written for every
            ' analysis type; the branches below only add to them.
            AnalysisFileIO.recordStaticANalysis(analysisSettings.UseCustomTolerance, analysisSettings.CustomTolerancePercent)
            slab.RecordTCL("")

            For n1 = 0 To PileGroups.Count - 1
                PileGroups(n1).RecordersTclPileroup(n1)
            Next

            If settings.AnalysisType = eum_AnalysisType.LoadControlAnalysis Then
            ElseIf settings.AnalysisType = eum_AnalysisType.DisplacementControlAnalysis Then
                ' For a pushover, the slab node found at (0, 0) is the control node. The target
                ' displacements DX, scaled by GeneralInfo.x, go one per line to deltaIN.txt
                ' through file number 2 while file 1 stays open.
                Dim meshnode2 As HelixPile.meshNodePY = slab.getNodeActual(0, 0)
                meshnode2.recordDispRecorder(1)
                FileOpen(2, path & "deltaIN.txt", OpenMode.Output)
                For i1 As Integer = 1 To analysisSettings.DX.GetUpperBound(0) + 1
                    PrintLine(2, analysisSettings.DX(i1 - 1) * CountryLookup.GeneralInfo.x)
                Next
                FileClose(2)
                ' The script receives the DOF as PushoverDOF + 1, since OpenSees counts degrees of
                ' freedom from 1, while plot.CurrentIndex keeps the 0-based value. PushoverDOF 0
                ' thus means DOF 1 in the script and index 0 in the plot. The step count is the
                ' full length of DX.
                AnalysisFileIO.recordPushoverANalysisPilegroup(meshnode2.id, settings.PushoverDOF + 1, analysisSettings.DX.GetUpperBound(0) + 1, settings.PushoverDOF, analysisSettings.UseCustomTolerance, analysisSettings.CustomTolerancePercent)
                plot.CurrentIndex = settings.PushoverDOF
            ElseIf settings.AnalysisType = eum_AnalysisType.TimeHistoryAnalysis Then
                ' For a time history, each stored multiplier series is recorded with its 1-based
                ' position and the output folder, then 2 is passed to the slab's dynamic load
                ' writer.
                For i2 As Integer = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers(i2).record(i2 + 1, path)
                Next
                Dim loadM As Integer = 2

                slab.LoadTCLdyn(loadM)
                ' The dynamic block takes its tolerance from the settings argument, unlike the
                ' static and pushover blocks.
                recordDynamicANalysis(settings.UseCustomTolerance, settings.CustomTolerancePercent, settings.DYN_dt, settings.DYN_N)
            End If

            ' The script must be closed, and so complete on disk, before RunTcl starts the
            ' external run.
            FileClose(1)

            AnalysisFileIO.RunTcl(path, modelName, 0)
            AnalysisFileIO.getExitCode(path, 0)

            ' Slab results are read first, and the calibration file only for a
            ' displacement-control run. Each pile then reads its own results keyed by its list
            ' index, and springs come last, filled by row order for this load case.
            analysisResultsPilegroupSLab(plot, path, readReactions, settings.AnalysisType = eum_AnalysisType.DisplacementControlAnalysis)
            For n1 = 0 To PileGroups.Count - 1
                PileGroups(n1).analysisResultsPilegroup(n1, piles(n1).Element.MyRes.StressPoints(loadCase), path, piles(n1).Element.MyRes.LateralPY(loadCase).PY)
            Next
            Me.analysisResultsSprings(path, loadCase, springs)

            ' Periods are imported first, then each mode from 1 to NumModes is read for the slab
            ' and every pile. Modes are 1-based here and are stored at mode - 1 in the plot.
            If settings.RunEigenAnalysis = True Then
                ImportPeriods(settings, path)

                For n1 = 1 To settings.NumModes
                    analysisResultsPilegroupSLabEigen(plot, n1, path, readReactions, settings.AnalysisType = eum_AnalysisType.DisplacementControlAnalysis)
                    For n2 = 0 To PileGroups.Count - 1
                        PileGroups(n2).analysisResultsPilegroupEigen(n2, n1, piles(n2).Element.MyRes.StressPoints(loadCase), path, piles(n2).Element.MyRes.LateralPY(loadCase).PY)
                    Next
                Next

            End If


            If settings.AnalysisType = eum_AnalysisType.TimeHistoryAnalysis Then
                ' dynamicPlots needs at least DYN_N entries, one per recorded step from 0 to DYN_N
                ' - 1; AddSlabPostProcessingdyn creates stepCount + 1.
                For n1 = 0 To settings.DYN_N - 1
                    analysisResultsPilegroupSLabDyn(dynamicPlots(n1), path, readReactions, False, n1)
                Next
                ' Maxima are taken only after all steps are read, and each plot is given the whole
                ' list.
                For n1 = 0 To dynamicPlots.Count - 1
                    dynamicPlots(n1).DynamicMaxValues(dynamicPlots)
                Next
                For n1 = 0 To PileGroups.Count - 1
                    ' Each pile's dynamic result list is rebuilt from empty, with one array per
                    ' step sized to match PYpileRES. An upper bound of 9 there gives a declared
                    ' bound of 9 + 1 - 1 = 9, so ten entries per step.
                    piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRESDyn = New List(Of MOD_HelicalPileResults.PYpileResult())
                    For n2 = 0 To settings.DYN_N - 1
                        piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRESDyn.Add(New MOD_HelicalPileResults.PYpileResult(piles(n1).Element.MyRes.StressPoints(loadCase).PYpileRES.GetUpperBound(0) + 1 - 1) {})
                        PileGroups(n1).analysisResultsPilegroupdyna(n1, n2, piles(n1).Element.MyRes.StressPoints(loadCase), path, piles(n1).Element.MyRes.LateralPY(loadCase).PY)
                    Next
                Next
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds settings.Periods from modePeriods.txt, one period per line in file order. The
        ''' first token of each line is taken as an eigenvalue λ = ω², and the period is 1 / (√λ /
        ''' 2π): λ = 39.48 gives ω ≈ 6.283, a frequency of 1.0 and a period of 1.0. λ = 0 gives an
        ''' infinite period, and a blank line throws when words(0) is read.
        ''' </summary>
        Public Sub ImportPeriods(ByRef settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef path As String)
            settings.Periods.Clear()
            Dim fileName As String = path & "modePeriods.txt"
            Dim reader As New StreamReader(fileName)
            Dim words() As String
            Dim i3 As Integer = 0
            Do Until reader.EndOfStream
                Dim line = reader.ReadLine
                words = line.Split(New String() {" ", ":"}, StringSplitOptions.RemoveEmptyEntries)
                ' words(0) is a String passed to Math.Sqrt, so it is converted to Double
                ' implicitly, using the current culture.
                settings.Periods.Add(1 / (Math.Sqrt(words(0)) / 2 / Math.PI))
                i3 = i3 + 1
            Loop
            reader.Dispose()
        End Sub
        ''' <summary>
        ''' Writes, but does not run, one footing's slab and piles for a model that also holds a
        ''' retaining wall. The model goes to modelName plus CoPi.tcl and the recorders to modelName
        ''' plus GbsA.tcl. The four counters are ByRef, so the caller's numbering carries on across
        ''' footings; getresultsLORNETIA reads the results later.
        ''' </summary>
        Public Sub CreateTclModelLORNETIA(ByRef footing As FootingModule.Footing, ByRef wallIndex As Integer, ByVal path As String, ByVal modelName As String, ByRef piles As List(Of FootingModule.FootingPile), ByRef loadCase As Integer, ByRef wallNode As HelixPile.NodeLORNETIA, ByRef plot As DeformationPlotHelpers.DeformationPlot, ByRef readReactions As Boolean, ByRef headOffset As Double, ByRef endMaterial As Integer, ByRef endElem As Integer, ByRef endSection As Integer, ByRef nodeID As Integer)
            Dim doa As String
            doa = path & modelName & "CoPi.tcl"
            Try
                FileClose(1)
            Catch ex As Exception
            End Try
            FileOpen(1, doa, OpenMode.Output)
            '#Assigning Nodes to pile group members 
            PrintLine(1, "set NodEq" & 1383 + wallIndex & "ID")
            slab.ModelTCL(nodeID, endElem, endMaterial, endSection)

            For i1 As Integer = 0 To PileGroups.Count - 1
                ' Here a pile's section tag follows the caller's element counter rather than its
                ' list position.
                Dim sectionIndex As Integer = endElem + 1
                Dim helicalToe As Boolean = True
                If piles(i1).Element.IsHelical AndAlso piles(i1).Element.MyRes.FXcylinderMethod_ULT(loadCase) < piles(i1).Element.MyRes.FXindividualPlateTension_ULT(loadCase) Then
                    helicalToe = False
                End If
                PileGroups(i1).ParseMeshPilegroup(endMaterial, nodeID, endElem, endSection, piles(i1).Element.MyRes.StressPoints(loadCase), loadCase, piles(i1).Element.MyRes.MyTipPlate, piles(i1).Element.MyRes.MyPlates, helicalToe)
                ' Pile heads are always tied to a single slab node here; the rigid-perimeter
                ' option is not consulted.
                Dim m1 = PileGroups(i1).ModelTclPilegroup(piles(i1).Element.MyPile, nodeID, endSection, sectionIndex, headOffset)
                If PileGroups(i1).PrimaryResults.HeadIsFixedForRotation Then
                    PrintLine(1, "equalDOF" & " " & slab.getNode(Me.PileX(i1), PileY(i1)) & " " & m1 & " " & 1 & " " & 2 & " " & 3 & " " & 4 & " " & 5 & " " & 6)
                Else
                    PrintLine(1, "equalDOF" & " " & slab.getNode(Me.PileX(i1), PileY(i1)) & " " & m1 & " " & 1 & " " & 2 & " " & 3)
                End If
            Next
            '#Retaining Wall Connection
            PrintLine(1, "puts " & Chr(34) & "clear" & Chr(34))
            ' The wall node is tied, translations only, to the slab node found at the wall node's
            ' coordinates minus the footing's Width and Depth.
            PrintLine(1, "equalDOF" & " " & slab.getNode(wallNode.x - footing.Width, wallNode.y - footing.Depth) & " " & wallNode.id & " " & 1 & " " & 2 & " " & 3)
            PrintLine(1, "set NodEq" & 2 + wallIndex & "ID")

            slab.LoadTCL()

            PrintLine(1, "puts" & " " & Chr(34) & "setUpAnalysis" & Chr(34))
            ' The first file is closed before the recorder file reuses number 1.
            FileClose(1)

            doa = path & modelName & "GbsA.tcl"
            FileOpen(1, doa, OpenMode.Output)
            slab.RecordTCL(wallIndex)
            For n1 = 0 To PileGroups.Count - 1
                ' Recorder keys combine the wall index, Node and the pile's list index, so each
                ' pile of each wall writes its own files.
                PileGroups(n1).RecordersTclPileroup(wallIndex & "Node" & n1)
            Next
            FileClose(1)
        End Sub
        ''' <summary>
        ''' Reads one footing's results after its script has run. The slab files use footing.id as
        ''' suffix, and each pile uses footing.id, an underscore and its list index; calibration
        ''' data is not read.
        ''' </summary>
        Public Sub getresultsLORNETIA(ByRef footing As FootingModule.Footing, ByVal path As String, ByRef piles As List(Of FootingModule.FootingPile), ByRef loadCase As Integer, ByRef plot As DeformationPlotHelpers.DeformationPlot, ByRef readReactions As Boolean)
            analysisResultsPilegroupSLab(plot, path, readReactions, False, footing.id)
            For n1 = 0 To PileGroups.Count - 1
                PileGroups(n1).analysisResultsPilegroupLORNETIA(footing.Width, footing.Depth, footing.Length2, footing.id & "_" & n1, piles(n1).Element.MyRes.StressPoints(loadCase), path, piles(n1).Element.MyRes.LateralPY(loadCase).PY)
            Next
        End Sub
        ''' <summary>
        ''' Reads the static slab output files for one run, named PilegroupSLab plus DxS, WAS or
        ''' FRacs plus suffix, waiting on each file before opening it. Values are appended to the
        ''' plot's lists, so a plot that already holds values keeps them in front. When ShowHints is
        ''' off, the DxS and FRacs files are deleted after reading and the WAS file is kept.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLab(ByRef plot As DeformationPlotHelpers.DeformationPlot, ByVal path As String, ByRef readReactions As Boolean, ByRef readCalibration As Boolean, Optional ByRef suffix As String = "")
            Dim t0 = UnitConversions.ShowHints
            Dim doa As String
            Dim reader As StreamReader
            Dim words() As String
            Dim n1 As Integer
            UnitConversions.WaitFileToOpen(path & "PilegroupSLabDxS" & suffix & ".txt")
            UnitConversions.WaitIfFileExists(path & "PilegroupSLabDxS" & suffix & ".txt")
            doa = path & "PilegroupSLabDxS" & suffix & ".txt"
            reader = New StreamReader(doa)
            n1 = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                words = line.Split(New String() {" ", ":"}, StringSplitOptions.RemoveEmptyEntries)
                ' Each displacement row holds three values for one slab node, scaled by
                ' GeneralInfo.z. The same values feed Dx, Dy, Dz and contour series 6 to 8.
                plot.Dx.Add(CDbl(words(0)) * CountryLookup.GeneralInfo.z)
                plot.Dy.Add(CDbl(words(1)) * CountryLookup.GeneralInfo.z)
                plot.Dz.Add(CDbl(words(2)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries6.Add(CDbl(words(0)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries7.Add(CDbl(words(1)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries8.Add(CDbl(words(2)) * CountryLookup.GeneralInfo.z)
                n1 = n1 + 1
            End While
            reader.Dispose()
            ' Element values and displacement extremes are derived only after every node row has
            ' been added.
            plot.DuInElements()
            plot.getDuMinMax()

            If readReactions Then
                ' Reaction row n1 is divided by tributary area n1, so the file's rows must follow
                ' the order of slab.calculateAreas: a reaction of 12 over an area of 0.25 gives a
                ' pressure of 48. A zero area yields Infinity or NaN rather than an error.
                Dim areas As List(Of Double) = slab.calculateAreas
                plot.WorkBuffer = slab.calculateAreas

                UnitConversions.WaitFileToOpen(path & "PilegroupSLabWAS" & suffix & ".txt")
                UnitConversions.WaitIfFileExists(path & "PilegroupSLabWAS" & suffix & ".txt")

                doa = path & "PilegroupSLabWAS" & suffix & ".txt"
                reader = New StreamReader(doa)
                n1 = 0
                While reader.EndOfStream = False
                    Dim line = reader.ReadLine
                    words = line.Split(New String() {" ", ":"}, StringSplitOptions.RemoveEmptyEntries)
                    plot.ContourSeries5.Add(CDbl(words(0)) / areas(n1))
                    n1 = n1 + 1
                End While
                reader.Dispose()
                plot.reactionInElements()
                plot.getReactionMinMax()
            Else
                ' Without reactions, one zero per displacement row keeps contour series 5 the same
                ' length as Dx.
                For n1 = 0 To plot.Dx.Count - 1
                    plot.ContourSeries5.Add(0)
                Next
            End If

            UnitConversions.WaitFileToOpen(path & "PilegroupSLabFRacs" & suffix & ".txt")
            UnitConversions.WaitIfFileExists(path & "PilegroupSLabFRacs" & suffix & ".txt")
            doa = path & "PilegroupSLabFRacs" & suffix & ".txt"
            reader = New StreamReader(doa)
            n1 = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                words = line.Split(New String() {" ", ":"}, StringSplitOptions.RemoveEmptyEntries)
                ' Each force row carries 32 values for one shell quad: eight for each of points 0
                ' to 3, in the order S11, S22, S12, M11, M22, M12, Q1, Q2. Point k reads words(8k)
                ' to words(8k + 7), so point 2's S11 is words(16). Quads(n1) must already exist
                ' for every row.
                plot.Quads(n1).S11g(0) = CDbl(words(0))
                plot.Quads(n1).S22g(0) = CDbl(words(1))
                plot.Quads(n1).S12g(0) = CDbl(words(2))
                plot.Quads(n1).M11g(0) = CDbl(words(3))
                plot.Quads(n1).M22g(0) = CDbl(words(4))
                plot.Quads(n1).M12g(0) = CDbl(words(5))
                plot.Quads(n1).Q1g(0) = CDbl(words(6))
                plot.Quads(n1).Q2g(0) = CDbl(words(7))
                plot.Quads(n1).S11g(1) = CDbl(words(8))
                plot.Quads(n1).S22g(1) = CDbl(words(9))
                plot.Quads(n1).S12g(1) = CDbl(words(10))
                plot.Quads(n1).M11g(1) = CDbl(words(11))
                plot.Quads(n1).M22g(1) = CDbl(words(12))
                plot.Quads(n1).M12g(1) = CDbl(words(13))
                plot.Quads(n1).Q1g(1) = CDbl(words(14))
                plot.Quads(n1).Q2g(1) = CDbl(words(15))
                plot.Quads(n1).S11g(2) = CDbl(words(16))
                plot.Quads(n1).S22g(2) = CDbl(words(17))
                plot.Quads(n1).S12g(2) = CDbl(words(18))
                plot.Quads(n1).M11g(2) = CDbl(words(19))
                plot.Quads(n1).M22g(2) = CDbl(words(20))
                plot.Quads(n1).M12g(2) = CDbl(words(21))
                plot.Quads(n1).Q1g(2) = CDbl(words(22))
                plot.Quads(n1).Q2g(2) = CDbl(words(23))
                plot.Quads(n1).S11g(3) = CDbl(words(24))
                plot.Quads(n1).S22g(3) = CDbl(words(25))
                plot.Quads(n1).S12g(3) = CDbl(words(26))
                plot.Quads(n1).M11g(3) = CDbl(words(27))
                plot.Quads(n1).M22g(3) = CDbl(words(28))
                plot.Quads(n1).M12g(3) = CDbl(words(29))
                plot.Quads(n1).Q1g(3) = CDbl(words(30))
                plot.Quads(n1).Q2g(3) = CDbl(words(31))

                ' Each quad processes its values once all 32 are stored; smoothing and the stress
                ' range run only after every quad is read.
                plot.Quads(n1).allocateStressesandRotate()
                n1 = n1 + 1
            End While
            reader.Dispose()
            plot.SmoothingStresses()
            plot.getStressMinMax()
            If Not t0 Then
                My.Computer.FileSystem.DeleteFile(path & "PilegroupSLabDxS" & suffix & ".txt")
                My.Computer.FileSystem.DeleteFile(path & "PilegroupSLabFRacs" & suffix & ".txt")
            End If
            ' Calibration is read only when asked, which CreateTclModel does for
            ' displacement-control runs. The data file is deleted afterwards unless ShowHints is
            ' on.
            If readCalibration Then
                FileUtilities.DefaultLog.WriteMSG(vbLf & "Calculating Fy of non-helical pile materials from calibration data (file" & path & "SaveCalibData.txt)")
                UnitConversions.WaitFileToOpen(path & "SaveCalibData.txt")
                UnitConversions.WaitIfFileExists(path & "SaveCalibData.txt")
                AnalysisFileIO.getPushoverFYpilegroup(path, plot, 0)
                If Not t0 Then
                    My.Computer.FileSystem.DeleteFile(path & "SaveCalibData.txt")
                End If
            End If

        End Sub
        ''' <summary>
        ''' Reads mode shape values for one 1-based mode from eigenDx_Mode{mode}_{suffix}_.txt, so
        ''' mode 1 with no suffix reads eigenDx_Mode1__.txt. Values go unscaled into ModalX, ModalY
        ''' and ModalZ at mode - 1, which must already exist, and the file is not deleted.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLabEigen(ByRef plot As DeformationPlotHelpers.DeformationPlot, ByRef mode As Integer, ByVal path As String, ByRef readReactions As Boolean, ByRef displacementControl As Boolean, Optional ByRef suffix As String = "")
            Dim t0 = UnitConversions.ShowHints
            UnitConversions.WaitFileToOpen(path & "eigenDx" & "_" & "Mode" & mode & "_" & suffix & "_.txt")
            UnitConversions.WaitIfFileExists(path & "eigenDx" & "_" & "Mode" & mode & "_" & suffix & "_.txt")
            Dim doa As String = path & "eigenDx" & "_" & "Mode" & mode & "_" & suffix & "_.txt"
            Dim reader As New StreamReader(doa)
            Dim n1 As Integer = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                Dim words() As String = line.Split(New String() {" ", ":"}, StringSplitOptions.RemoveEmptyEntries)
                plot.ModalX(mode - 1).Add(CDbl(words(0)))
                plot.ModalY(mode - 1).Add(CDbl(words(1)))
                plot.ModalZ(mode - 1).Add(CDbl(words(2)))
                n1 = n1 + 1
            End While
            reader.Dispose()
        End Sub
        ''' <summary>
        ''' Reads pySpringsR.txt, splitting on spaces and commas, and stores row n1's three values
        ''' as spring n1's reactions for this load case. The file must not have more rows than the
        ''' list has springs.
        ''' </summary>
        Public Sub analysisResultsSprings(ByRef path As String, ByRef loadCase As Integer, ByRef springs As List(Of HelixPile.slabSpring))
            UnitConversions.WaitFileToOpen(path & "pySpringsR.txt")
            UnitConversions.WaitIfFileExists(path & "pySpringsR.txt")
            Dim reader As New StreamReader(path & "pySpringsR.txt")
            Dim n1 As Integer = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                Dim words() As String = line.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
                springs(n1).Rx(loadCase) = CDbl(words(0))
                springs(n1).Ry(loadCase) = CDbl(words(1))
                springs(n1).Rz(loadCase) = CDbl(words(2))
                n1 = n1 + 1
            End While
            reader.Dispose()
        End Sub
        ''' <summary>
        ''' Handles one time step with the same layout as analysisResultsPilegroupSLab. File names
        ''' carry the suffix and t plus the step, such as PilegroupSLabDynDx__t3_.txt for step 3
        ''' with no suffix. Rows split on spaces and commas instead of colons. t0 is fixed True, so
        ''' the delete blocks below never run and the files stay.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLabDyn(ByRef plot As DeformationPlotHelpers.DeformationPlot, ByVal path As String, ByRef readReactions As Boolean, ByRef readCalibration As Boolean, ByRef timeStep As Integer, Optional ByRef suffix As String = "")
            Dim t0 As Boolean = True
            Dim doa As String
            Dim reader As StreamReader
            Dim words() As String
            Dim n1 As Integer
            UnitConversions.WaitFileToOpen(path & "PilegroupSLabDynDx" & "_" & suffix & "_" & "t" & timeStep & "_.txt")
            UnitConversions.WaitIfFileExists(path & "PilegroupSLabDynDx" & "_" & suffix & "_" & "t" & timeStep & "_.txt")
            doa = path & "PilegroupSLabDynDx" & "_" & suffix & "_" & "t" & timeStep & "_.txt"
            reader = New StreamReader(doa)
            n1 = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                words = line.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
                plot.Dx.Add(CDbl(words(0)) * CountryLookup.GeneralInfo.z)
                plot.Dy.Add(CDbl(words(1)) * CountryLookup.GeneralInfo.z)
                plot.Dz.Add(CDbl(words(2)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries6.Add(CDbl(words(0)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries7.Add(CDbl(words(1)) * CountryLookup.GeneralInfo.z)
                plot.ContourSeries8.Add(CDbl(words(2)) * CountryLookup.GeneralInfo.z)
                n1 = n1 + 1
            End While
            reader.Dispose()
            plot.DuInElements()
            plot.getDuMinMax()
            If readReactions Then
                Dim areas As List(Of Double) = slab.calculateAreas
                UnitConversions.WaitFileToOpen(path & "PilegroupSLabDynWAS" & "_" & suffix & "_" & "t" & timeStep & "_.txt")
                UnitConversions.WaitIfFileExists(path & "PilegroupSLabDynWAS" & "_" & suffix & "_" & "t" & timeStep & "_.txt")

                doa = path & "PilegroupSLabDynWAS" & "_" & suffix & "_" & "t" & timeStep & "_.txt"
                reader = New StreamReader(doa)
                n1 = 0
                While reader.EndOfStream = False
                    Dim line = reader.ReadLine
                    words = line.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
                    plot.ContourSeries5.Add(CDbl(words(0)) / areas(n1))
                    n1 = n1 + 1
                End While
                reader.Dispose()
                plot.reactionInElements()
                plot.getReactionMinMax()
            Else
                For n1 = 0 To plot.Dx.Count - 1
                    plot.ContourSeries5.Add(0)
                Next
            End If

            UnitConversions.WaitFileToOpen(path & "PilegroupSLabDynFRacs" & "_" & suffix & "_" & "t" & timeStep & "_.txt")
            UnitConversions.WaitIfFileExists(path & "PilegroupSLabDynFRacs" & "_" & suffix & "_" & "t" & timeStep & "_.txt")
            doa = path & "PilegroupSLabDynFRacs" & "_" & suffix & "_" & "t" & timeStep & "_.txt"
            reader = New StreamReader(doa)
            n1 = 0
            While reader.EndOfStream = False
                Dim line = reader.ReadLine
                words = line.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
                plot.Quads(n1).S11g(0) = CDbl(words(0))
                plot.Quads(n1).S22g(0) = CDbl(words(1))
                plot.Quads(n1).S12g(0) = CDbl(words(2))
                plot.Quads(n1).M11g(0) = CDbl(words(3))
                plot.Quads(n1).M22g(0) = CDbl(words(4))
                plot.Quads(n1).M12g(0) = CDbl(words(5))
                plot.Quads(n1).Q1g(0) = CDbl(words(6))
                plot.Quads(n1).Q2g(0) = CDbl(words(7))
                plot.Quads(n1).S11g(1) = CDbl(words(8))
                plot.Quads(n1).S22g(1) = CDbl(words(9))
                plot.Quads(n1).S12g(1) = CDbl(words(10))
                plot.Quads(n1).M11g(1) = CDbl(words(11))
                plot.Quads(n1).M22g(1) = CDbl(words(12))
                plot.Quads(n1).M12g(1) = CDbl(words(13))
                plot.Quads(n1).Q1g(1) = CDbl(words(14))
                plot.Quads(n1).Q2g(1) = CDbl(words(15))
                plot.Quads(n1).S11g(2) = CDbl(words(16))
                plot.Quads(n1).S22g(2) = CDbl(words(17))
                plot.Quads(n1).S12g(2) = CDbl(words(18))
                plot.Quads(n1).M11g(2) = CDbl(words(19))
                plot.Quads(n1).M22g(2) = CDbl(words(20))
                plot.Quads(n1).M12g(2) = CDbl(words(21))
                plot.Quads(n1).Q1g(2) = CDbl(words(22))
                plot.Quads(n1).Q2g(2) = CDbl(words(23))
                plot.Quads(n1).S11g(3) = CDbl(words(24))
                plot.Quads(n1).S22g(3) = CDbl(words(25))
                plot.Quads(n1).S12g(3) = CDbl(words(26))
                plot.Quads(n1).M11g(3) = CDbl(words(27))
                plot.Quads(n1).M22g(3) = CDbl(words(28))
                plot.Quads(n1).M12g(3) = CDbl(words(29))
                plot.Quads(n1).Q1g(3) = CDbl(words(30))
                plot.Quads(n1).Q2g(3) = CDbl(words(31))

                plot.Quads(n1).allocateStressesandRotate()
                n1 = n1 + 1
            End While
            reader.Dispose()
            plot.SmoothingStresses()
            plot.getStressMinMax()
            If Not t0 Then
                My.Computer.FileSystem.DeleteFile(path & "PilegroupSLabDynDx" & "_" & suffix & "_.txt")
                My.Computer.FileSystem.DeleteFile(path & "PilegroupSLabDynFRacs" & "_" & suffix & "_.txt")
            End If
            If readCalibration Then
                FileUtilities.DefaultLog.WriteMSG(vbLf & "Calculating Fy of non-helical pile materials from calibration data (file" & path & "SaveCalibData.txt)")
                UnitConversions.WaitFileToOpen(path & "SaveCalibData.txt")
                UnitConversions.WaitIfFileExists(path & "SaveCalibData.txt")
                AnalysisFileIO.getPushoverFYpilegroup(path, plot, 0)
                If Not t0 Then
                    My.Computer.FileSystem.DeleteFile(path & "SaveCalibData.txt")
                End If
            End If

        End Sub


        ''' <summary>
        ''' Copies the slab mesh into footing.PileSprings(index) for plotting. Nodes get 1-based ids
        ''' in slab order with z set to 0, load nodes are cloned, and one quad is built per shell
        ''' element. Nodes and Quads are cleared first but LoadNodes is not, so a repeat call adds
        ''' the load nodes again.
        ''' </summary>
        Public Sub AddSlabPostProcessing(ByVal footing As FootingModule.Footing, ByVal loadNodes As List(Of HelixPile.MeshNode), ByVal index As Integer)
            footing.PileSprings(index).Nodes.Clear()
            For n1 = 0 To slab.Nodes.Count - 1
                footing.PileSprings(index).Nodes.Add(New HelixPile.MeshNode(n1 + 1, slab.Nodes(n1).x, slab.Nodes(n1).y, 0))
            Next
            For n1 = 0 To loadNodes.Count - 1
                footing.PileSprings(index).LoadNodes.Add(loadNodes(n1).clone)
            Next
            footing.PileSprings(index).Quads.Clear()
            For n1 = 0 To slab.ShellElements.Count - 1
                ' Shell element node numbers are 1-based, so node number 5 reads Nodes(4); the ids
                ' passed to PlotterQuad stay 1-based.
                Dim x1 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).Node1 - 1).x
                Dim y1 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).Node1 - 1).y
                Dim x2 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node2 - 1).x
                Dim y2 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node2 - 1).y
                Dim x3 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node3 - 1).x
                Dim y3 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node3 - 1).y
                Dim x4 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node4 - 1).x
                Dim y4 As Double = footing.PileSprings(index).Nodes(slab.ShellElements(n1).node4 - 1).y
                Dim i1 As Integer = slab.ShellElements(n1).Node1
                Dim i2 As Integer = slab.ShellElements(n1).node2
                Dim i3 As Integer = slab.ShellElements(n1).node3
                Dim i4 As Integer = slab.ShellElements(n1).node4
                footing.PileSprings(index).Quads.Add(New HelixPile.PlotterQuad(i1, x1, y1, i2, x2, y2, i3, x3, y3, i4, x4, y4))
            Next
        End Sub
        ''' <summary>
        ''' Replaces the footing's dynamic plot list with stepCount + 1 plots, for steps 0 to
        ''' stepCount, so 11 plots for stepCount 10. Each plot holds its own copy of the slab nodes,
        ''' cloned load nodes and quads built as in AddSlabPostProcessing.
        ''' </summary>
        Public Sub AddSlabPostProcessingdyn(ByVal footing As FootingModule.Footing, ByVal loadNodes As List(Of HelixPile.MeshNode), ByVal index As Integer, ByVal stepCount As Integer)
            footing.PileSpringGroups(index) = New List(Of DeformationPlotHelpers.DeformationPlot)
            For n0 = 0 To stepCount
                footing.PileSpringGroups(index).Add(New DeformationPlotHelpers.DeformationPlot)
                footing.PileSpringGroups(index).Last.Nodes.Clear()
                For n1 = 0 To slab.Nodes.Count - 1
                    footing.PileSpringGroups(index).Last.Nodes.Add(New HelixPile.MeshNode(n1 + 1, slab.Nodes(n1).x, slab.Nodes(n1).y, 0))
                Next
                For n1 = 0 To loadNodes.Count - 1
                    footing.PileSpringGroups(index).Last.LoadNodes.Add(loadNodes(n1).clone)
                Next
                footing.PileSpringGroups(index).Last.Quads.Clear()
                For n1 = 0 To slab.ShellElements.Count - 1
                    Dim x1 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).Node1 - 1).x
                    Dim y1 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).Node1 - 1).y
                    Dim x2 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node2 - 1).x
                    Dim y2 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node2 - 1).y
                    Dim x3 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node3 - 1).x
                    Dim y3 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node3 - 1).y
                    Dim x4 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node4 - 1).x
                    Dim y4 As Double = footing.PileSpringGroups(index).Last.Nodes(slab.ShellElements(n1).node4 - 1).y
                    Dim i1 As Integer = slab.ShellElements(n1).Node1
                    Dim i2 As Integer = slab.ShellElements(n1).node2
                    Dim i3 As Integer = slab.ShellElements(n1).node3
                    Dim i4 As Integer = slab.ShellElements(n1).node4
                    footing.PileSpringGroups(index).Last.Quads.Add(New HelixPile.PlotterQuad(i1, x1, y1, i2, x2, y2, i3, x3, y3, i4, x4, y4))
                Next
            Next
        End Sub
        ''' <summary>
        ''' Passes straight through to the slab's method of the same name.
        ''' </summary>
        Public Sub addraftproperties(ByVal curve As MOD_HelicalPileResults.PYresponse, ByVal footing As FootingModule.Footing, ByRef value As Double)
            slab.addraftproperties(curve, footing, value)
        End Sub
        ''' <summary>
        ''' Both overloads forward to slab.addraftpropertiesFullPYanalysis; the argument types pick
        ''' the slab's matching signature, here the one taking a SettlementCalculator.
        ''' </summary>
        Public Sub addraftpropertiesAtEachPT(ByRef calculator As SoilStressUpdater.SettlementCalculator, ByRef footing As FootingModule.Footing, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef firstValue As Double, ByRef secondValue As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef flag As Boolean, ByRef stageIndex As Integer, ByVal pointIndex As Integer, ByRef loadCase As Integer)
            slab.addraftpropertiesFullPYanalysis(calculator, footing, layers, firstValue, secondValue, section, flag, stageIndex, pointIndex, loadCase)
        End Sub

        ''' <summary>
        ''' This overload takes a FootingSettlementCalculator plus the load and correction options,
        ''' in the order the slab method expects.
        ''' </summary>
        Public Sub addraftpropertiesAtEachPT(ByRef tempFTC As MOD_FootingSettlements.FootingSettlementCalculator, ByRef F As FootingModule.Footing, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef Qfinal As Double, ByRef DQ As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, qExpCorrectionMethod As Integer, ByRef MyN As Integer)

            slab.addraftpropertiesFullPYanalysis(tempFTC, F, MySoils, Qfinal, DQ, DS, OptUseBearingLimit, LoadMethod, qExpCorrectionMethod, MyN)
        End Sub
        ''' <summary>
        ''' Writes the transient analysis block to file number 1, then the dynamic recorders for the
        ''' slab and every pile. A tolerance percentage is written divided by 100, so 5 becomes
        ''' 0.05; without one, only a comment line is written.
        ''' </summary>
        Public Sub recordDynamicANalysis(ByRef useTolerance As Boolean, ByRef tolerancePercent As Double, ByVal timeStep As Double, ByVal stepCount As Integer)
            Dim doa As String = "DoubleNotDefined"

            If useTolerance = True Then
                doa = CStr(tolerancePercent / 100)
                PrintLine(1, "eq: " & doa & ";")
            Else
                PrintLine(1, "#Build uniform excitation with desired acceleration time history")
            End If
            PrintLine(1, "variable 	N	 	    " & timeStep & ";	   	#No. of Analysis Steps")
            PrintLine(1, "set dT	" & "	    " & CStr(stepCount * timeStep) & ";	"" 	#Declare analysis time step ")
            PrintLine(1, "#Building the earthquake excitation")
            PrintLine(1, "#Building the earthquake excitation")
            PrintLine(1, "set n " & "     1			;")
            PrintLine(1, "set counter " & "    0		;")
            PrintLine(1, "set factor " & "     1	;		 ")
            PrintLine(1, "#Dynamic record will be described here")
            PrintLine(1, "puts " & Chr(34) & "---------------STARTED TIME HISTORY ANALYSIS------------" & Chr(34))
            PrintLine(1, "#Set up Analysis Parameters")
            PrintLine(1, "test " & "	     NormDispIncr	 ;	    ")
            PrintLine(1, "algorithm " & "    Newton			;	        ")
            PrintLine(1, "numberer " & "     Plain			;	         ")
            PrintLine(1, "constraints " & "  Plain			;	         ")
            ' Newmark with gamma 0.5 and beta 0.25 is the average-acceleration scheme, which is
            ' unconditionally stable for linear systems.
            PrintLine(1, "integrator " & "   Newmark 0.5 0.25	;	         ")
            PrintLine(1, "system " & "   	 SparseGeneral	;	         ")
            PrintLine(1, "analysis " & "   Transient		;	         ")
            PrintLine(1, "initialize			;		         ")
            PrintLine(1, "set DtAnalysis " & "1	" & "	        ")
            PrintLine(1, " ")
            PrintLine(1, "set TmaxAnalysis " & "N" & "	    ")
            PrintLine(1, "#")
            PrintLine(1, "puts " & Chr(34) & ".......running until free vibration............" & Chr(34))
            PrintLine(1, "#while {$n <= $N} {  ")
            PrintLine(1, "#")
            PrintLine(1, "#								")
            PrintLine(1, "#analyze 1 $dT 0.001 0.001 0.01 1000")
            PrintLine(1, "#incr n")
            PrintLine(1, "#incr counter  ")
            PrintLine(1, "#}				")
            PrintLine(1, "puts " & Chr(34) & "........running until desired time length........" & Chr(34))
            PrintLine(1, "set n " & "     1			;	         ")
            PrintLine(1, "#								")
            PrintLine(1, "set counter " & "    0		;	         ")
            ' The recorders are written before loadConst, so they are in place when the dynamic
            ' part begins.
            slab.RecordTCLdyn("")
            For n1 = 0 To PileGroups.Count - 1
                PileGroups(n1).RecordersTclPileroupdyn(n1)
            Next
            PrintLine(1, "#								")
            ' loadConst -time 0.0 holds the loads applied so far constant and resets the domain
            ' time to zero.
            PrintLine(1, "loadConst -time 0.0	;	         ")
            PrintLine(1, "puts " & Chr(34) & "----------------------------" & Chr(34))
            PrintLine(1, "puts " & Chr(34) & "Earthquake Starts" & Chr(34))
            PrintLine(1, "puts " & Chr(34) & "----------------------------" & Chr(34))
        End Sub
        ''' <summary>
        ''' Writes the eigen recorders: a mode-shape file tagged with modeCount, then slab recorders
        ''' for modes 1 to modeCount, then each pile's recorders for the same modes.
        ''' </summary>
        Public Sub recordEigenAnalysis(ByRef modeCount As Integer)
            PrintLine(1, "recorder Node -file " & "$dirname" & CStr(modeCount) & "modeShapes.txt -nodeRange 1 " & "  " & "-dof 1 2 3 -dT 0.1  eigen")
            PrintLine(1, "#eigenvectors for modes")
            PrintLine(1, "recorder Node" & "  " & "-file " & "$dirname/eigen1.txt", TAB(1))
            PrintLine(1, "-nodeRange 1 " & "  " & "-dof 1 2 3  eigen1")
            PrintLine(1, "recorder Element" & "  " & "-file $dirname" & "/fula" & "_Strains.txt -time")
            PrintLine(1, "-dT 0.1 -ele 1 section 1 fiber 142.24 0.00 stressStrain")
            For i1 = 1 To modeCount
                slab.RecordTCLeigenmode(i1, "")
            Next
            For n1 = 0 To PileGroups.Count - 1
                For i1 = 1 To modeCount
                    PileGroups(n1).RecordersTclPileroupEigen(i1, n1)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Builds and runs the pile group in FeModelImporter instead of a Tcl script. Piles become
        ''' generic 3D beams tied to the footing slab, the soil is ignored, and results go back to
        ''' each pile's stress points and to the footing. Returns 0 when the model is calculated and
        ''' -5 when not; with no declared return type, the value comes back as Object.
        ''' </summary>
        Public Function RunPilegroupPY_DeepFEM(ByRef footing As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef piles As List(Of FootingModule.FootingPile), ByRef springs As List(Of HelixPile.slabSpring), ByRef readReactions As Boolean, ByRef loadCase As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef headOffset As Double, ByRef settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
            ' The counters start at 0 and are passed to each pile's mesh parser in turn, as in
            ' CreateTclModel but without the slab.
            Dim NodeID As Integer, EndElem As Integer
            Dim EndMaterial As Integer, EndSection As Integer
            For n As Integer = 0 To piles.Count - 1
                Dim helicalToe As Boolean = True
                If piles(n).Element.IsHelical AndAlso piles(n).Element.MyRes.FXcylinderMethod_ULT(loadCase) < piles(n).Element.MyRes.FXindividualPlateTension_ULT(loadCase) Then
                    helicalToe = False
                End If
                PileGroups(n).ParseMeshPilegroup(EndMaterial, NodeID, EndElem, EndSection, piles(n).Element.MyRes.StressPoints(loadCase), loadCase, piles(n).Element.MyRes.MyTipPlate, piles(n).Element.MyRes.MyPlates, helicalToe)
            Next

            ' Gausspoints is used only as the number of decimals that coordinates are rounded to
            ' below.
            Dim Gausspoints As Integer = 2
            ' With lengthElements 0, the extension flag array has one entry, set True, and the
            ' importer is built for stage 0 only.
            Dim lengthElements As Integer = 0
            Dim translEXtensions(lengthElements) As Boolean
            translEXtensions = Enumerable.Repeat(True, lengthElements + 1).ToArray()
            ' The ground water depth comes from the first wall of the project's first design
            ' section, scaled by GeneralInfo.v.
            Dim depth As Double = CountryLookup.Project3D.DesignSections(0).Walls(0).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.v
            Dim pilegroupFEM As New FeModelImporter(depth, lengthElements)
            pilegroupFEM.DSindex = "Stage_0"
            pilegroupFEM.IgnoreSoil = True
            pilegroupFEM.Project = CountryLookup.Project3D
            pilegroupFEM._isTransient = True
            pilegroupFEM.IsEnabled = True
            For n As Integer = 0 To pilegroupFEM.StageProperties.Count - 1
                pilegroupFEM.StageProperties(n).Algorithm = pilegroupFEM.StageProperties(n).algorithm_linesearch
                pilegroupFEM.StageProperties(n).FE_SubStepRelativeTolerance = 100000000
            Next
            ' The slab takes the footing's base elevation as offset only when there is at least
            ' one pile.
            If piles.Count > 0 Then
                slab.Offset = footing.BaseElevation
            End If
            Dim FEslab As HelixPile.FEslab3D = pilegroupFEM.getPilegroupFESlabforPY(section, footing, loadCase)
            Dim foundation As New HelixPile.FEfoundation3D("upperFoundation", FEslab, True)
            ' Material 1 is linear elastic through (-1, -1), (0, 0) and (1, 1), so its slope is 1.
            pilegroupFEM.UniaxialMaterials.Add(New HelixPile.FEUniaxialMultiLinearElastic(1, New Double() {-1, 0, 1}, New Double() {-1, 0, 1}))
            For n As Integer = 0 To PileGroups.Count - 1
                Dim text As String
                Dim beamTranslations As New List(Of HelixPile.FEgenericBeam3D)
                Dim beamROtations As List(Of HelixPile.FEbeamEuler3D)
                Dim beamSections As New List(Of HelixPile.FEfibersection)
                Dim GraphicSections As New List(Of HelixPile.Graphics3DbeamSection)
                Dim Lsections As List(Of HelixPile.Lsection)

                ' Helical piles get their beams, graphic sections and length sections from the
                ' helical anchor at the pile's index. Other piles take length sections from Li and
                ' one graphic section per beam from the project's non-helical sections.
                If piles(n).Element.MyPile.IsHelical Then
                    beamROtations = pilegroupFEM.ListOfPileElementsHelical(CountryLookup.HelicalAnchors(piles(n).Element.MyPile.Index), GraphicSections, piles(n).Element.MyPile, Lsections)
                Else
                    beamROtations = pilegroupFEM.ListOfPileElements(piles(n).Element.MyPile)
                    Lsections = piles(n).Element.MyPile.Li
                    For i As Integer = 0 To beamROtations.Count - 1
                        GraphicSections.Add(pilegroupFEM.getPileGraphicOjbject(CountryLookup.Project3D.NonHelicalSections(piles(n).Element.MyPile.Li(i).NonHelicalIndex), Drawing.Color.IndianRed))
                    Next
                End If

                For i1 As Integer = 0 To beamROtations.Count - 1
                    Dim node1 As HelixPile.FEnode3D = piles(n).Element.MyPile.getNodeAtL(Lsections(i1).LowerBound)
                    Dim node2 As HelixPile.FEnode3D = piles(n).Element.MyPile.getNodeAtL(Lsections(i1).UpperBound)

                    ' Every pile's nodes are shifted by the same vertical offset: the first pile
                    ' group's first node z minus the first pile's Z.
                    node1.z = node1.z + (PileGroups(0).Nodes(0).z - piles(0).Element.MyPile.Z)
                    node2.z = node2.z + (PileGroups(0).Nodes(0).z - piles(0).Element.MyPile.Z)

                    Dim grapSection As HelixPile.Graphics3DbeamSection = GraphicSections(i1)
                    text = "piloyroup" & n & "pile" & i1
                    ' Segment ends are rounded to two decimals before the beam is made, and the
                    ' beam then takes E, G, A, Iy, Iz and J from the matching rotation element.
                    Dim GenericBeamElement = New HelixPile.FEgenericBeam3D(text, 0, Math.Round(node1.x, Gausspoints), Math.Round(node1.y, Gausspoints), Math.Round(node1.z, Gausspoints), Math.Round(node2.x, Gausspoints), Math.Round(node2.y, Gausspoints), Math.Round(node2.z, Gausspoints), translEXtensions, grapSection, False)

                    GenericBeamElement.ModifyProperties(beamROtations(i1).E, beamROtations(i1).G, beamROtations(i1).A, beamROtations(i1).Iy, beamROtations(i1).Iz, beamROtations(i1).J, 0, 0)

                    beamTranslations.Add(GenericBeamElement)
                Next

                text = "piloyroup" & n
                Dim pile3D As New HelixPile.FEpile3D(text, translEXtensions, beamTranslations)
                ' ConnectSegment joins the beams into one pile before its head is tied to the
                ' slab.
                pile3D.ConnectSegment()

                ' All six connection stiffnesses are 1e15 for a head fixed against rotation;
                ' otherwise the last three drop to 1e-9.
                If PileGroups(n).PrimaryResults.HeadIsFixedForRotation Then
                    pile3D.pileSegments(0).addBeamToSlabConnection(foundation.slab.tag, 2, 1.0E+15, 1.0E+15, 1.0E+15, 1.0E+15, 1.0E+15, 1.0E+15)
                Else
                    pile3D.pileSegments(0).addBeamToSlabConnection(foundation.slab.tag, 2, 1.0E+15, 1.0E+15, 1.0E+15, 1.0E-09, 1.0E-09, 1.0E-09)
                End If

                ' This pile's uniaxial materials are recorded into the importer, with Gausspoints
                ' (2) passed along.
                PileGroups(n).recordUniaxialMatsDeepFEM(pilegroupFEM, pile3D, piles(n).Element.MyPile, Gausspoints, 0)

                foundation.AddPile(pile3D)
            Next

            pilegroupFEM.Foundations.Add(foundation)

            ' The model is meshed, constructed, recorded and run in this order, and results are
            ' read only if the importer reports stage 0 calculated.
            pilegroupFEM.GenerateMesh()

            pilegroupFEM.ConstructModel()
            pilegroupFEM.RecordModel()
            pilegroupFEM.RunAnalysis(False, False, False)

            If pilegroupFEM.IsCalculated(lengthElements) Then
                'if model is calculated then:
                pilegroupFEM.readResults(lengthElements)
                ' piles(n1) is paired with Foundations(0).piles(n1), the order in which piles were
                ' added above. Forces and then p-y spring data are stored on the load case's
                ' stress points.
                For n1 = 0 To piles.Count - 1
                    PileGroups(n1).ParsePilePropertiesToStressPoint(piles(n1).Element.MyRes.StressPoints(loadCase), pilegroupFEM.Foundations(0).piles(n1), projectInfo)
                    'this is for storing the springs
                    PileGroups(n1).ParsePYspringPropertiesToStressPoint(piles(n1).Element.MyRes.StressPoints(loadCase), pilegroupFEM.Foundations(0).piles(n1), projectInfo)
                Next

                ' The slab and shell results are appended, so each successful run adds one entry
                ' to each of the footing's lists.
                footing.FeSlabs.Add(pilegroupFEM.Foundations(0).slab)
                footing.ShellCoordinators.Add(pilegroupFEM.ShellResults)

                Return 0
            Else
                Return -5
            End If
        End Function

        ' The soil-medium (3D finite element) analysis of the piles defined above, as the older
        ' pile-cap calculator runs it: the slab and piles stand in the project's soil block, from
        ' the model box's base up to the top of the boring under the footing or pile, and
        ' FeModelImporter meshes, writes and runs the model as it does the design section's FE model.
        Private SoilBoring As BoringHelpers.Boring
        ''' <summary>
        ''' Stays Nothing for a single-pile model, which makes SoilSection match by pile position
        ''' instead.
        ''' </summary>
        Private SoilFooting As FootingModule.Footing
        ''' <summary>
        ''' Rebuilt by every StartSoilModel call; RunSoilModel and AddSoilPostProcessing use
        ''' whichever model was built last.
        ''' </summary>
        Private SoilModel As FeModelImporter

        ''' <summary>
        ''' The slab and piles of the soil-medium model, in the order its callers give them (the
        ''' slab origin after the pile list); the piles tie to slab nodes, not to a rigid perimeter.
        ''' </summary>
        Public Sub DefineSlabandPiles(ByVal meshdir As String, ByVal perimeter As List(Of HelixPile.MeshNode), ByVal h As Double, ByVal E As Double, ByVal v As Double, ByVal g As Double, ByVal piles As List(Of PileAnalysisModule2.PileModel), ByVal xc As List(Of Single), ByVal yc As List(Of Single), ByVal IgnorePileCapWeight As Boolean, ByVal xslab As Double, ByVal yslab As Double, ByVal zslab As Double, Optional ByVal slabAngle As Double = 0)
            ' Forwards to the first overload with the slab origin passed after the perimeter,
            ' secondOption False and slabAngle as the optional last value.
            DefineSlabandPiles(meshdir, perimeter, h, xslab, yslab, zslab, E, v, g, piles, xc, yc, IgnorePileCapWeight, False, slabAngle)
        End Sub

        ''' <summary>
        ''' Adds one pile and its coordinates together, keeping PileGroups, PileX and PileY the same
        ''' length. CenterX and BaselineValue are narrowed to Single.
        ''' </summary>
        Public Sub DefineSinglePile(ByVal pile As PileAnalysisModule2.PileModel)
            PileGroups.Add(pile)
            PileX.Add(CSng(pile.CenterX))
            PileY.Add(CSng(pile.BaselineValue))
        End Sub

        ''' <summary>
        ''' Only the boring and the footing are kept. StartSoilModel reads the boring, so this must
        ''' run before GenerateMesh or GenerateMeshSingle.
        ''' </summary>
        Public Sub defineSoilMedium(ByVal boring As BoringHelpers.Boring, ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal soils As List(Of EarthPressure.SoilLayer2), ByVal footing As FootingModule.Footing)
            SoilBoring = boring
            SoilFooting = footing
        End Sub

        Public Sub defineSoilMediumSinglePile(ByVal boring As BoringHelpers.Boring, ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal soils As List(Of EarthPressure.SoilLayer2))
            defineSoilMedium(boring, info, soils, Nothing)
        End Sub

        ''' <summary>
        ''' The design section of the model: the one holding the footing, or for a single pile the
        ''' one whose first pile stands where the pile was defined; else the first.
        ''' </summary>
        Private Function SoilSection() As SummaryTableBuilder.DesignSection
            ' The first matching section wins. With a footing, the match is by Contains on the
            ' section's footings; without one, the section's first anchor's pile must stand
            ' exactly at PileX(0), PileY(0).
            For Each section As SummaryTableBuilder.DesignSection In CountryLookup.Project3D.DesignSections
                If SoilFooting IsNot Nothing Then
                    If section.Footings.Contains(SoilFooting) Then Return section
                ElseIf section.Anchors3.Count > 0 AndAlso PileX.Count > 0 Then
                    If section.Anchors3(0).MyPile.X = PileX(0) AndAlso section.Anchors3(0).MyPile.Y = PileY(0) Then Return section
                End If
            Next
            ' When nothing matches, or there are no piles, the project's first design section is
            ' used.
            Return CountryLookup.Project3D.DesignSections(0)
        End Function

        ''' <summary>
        ''' Builds the soil block (the project's model box, from its base up to the top of the
        ''' boring, water as at the section's first stage, the stage the FE pile model takes) with
        ''' the footing's slab and piles, and meshes it.
        ''' </summary>
        Public Sub GenerateMesh(ByVal meshdir As String)
            Dim section As SummaryTableBuilder.DesignSection = SoilSection()
            StartSoilModel(section)
            ' The footing's pile group is added to the soil block before meshing.
            SoilModel.addPilegroup(section, SoilFooting)
            SoilModel.GenerateMesh()
        End Sub

        Public Sub GenerateMeshSingle(ByVal meshdir As String)
            Dim section As SummaryTableBuilder.DesignSection = SoilSection()
            StartSoilModel(section)
            ' The single-pile model uses the section's first anchor, so the section must hold at
            ' least one.
            SoilModel.addPile(section, section.Anchors3(0))
            SoilModel.GenerateMesh()
        End Sub

        Private Sub StartSoilModel(ByRef section As SummaryTableBuilder.DesignSection)
            ' Stage 0 drives both the importer and the water level.
            Dim stages As Integer = 0
            Dim depth As Double = section.Walls(0).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.v
            SoilModel = New FeModelImporter(depth, stages)
            SoilModel.DSindex = "Stage_0"
            SoilModel.Project = CountryLookup.Project3D
            SoilModel.IgnoreSoil = False
            SoilModel.IsEnabled = True
            With CountryLookup.Project3D.ModelProperties
                SoilModel.addBoxDimensions(.Xmin, .Ymin, .Zmin, .Xmax, .Ymax)
                Dim top As New HelixPile.FEsurface3D
                ' The soil surface is horizontal across the model box at the boring's EL(1), with
                ' the box base Zmin below it.
                top.addHorizontalBaseSurface(.Xmin, .Xmax, .Ymin, .Ymax, .Zmin, SoilBoring.EL(1))
                SoilModel.Surfaces.Add(top)
                Dim WL_ As Integer
                ' The water level is read for stage 0 at the middle of the box in X and applied as
                ' a flat water surface.
                Dim waterEL As Double = FlowBoundaryHelpers.Water_EL(stages, (.Xmin + .Xmax) / 2, section, WL_)
                Dim water As New HelixPile.FEsurface3D
                water.addHorizontalBaseSurface(.Xmin, .Xmax, .Ymin, .Ymax, .Zmin, waterEL)
                SoilModel.WaterSurfaces.Add(water)
            End With
        End Sub

        ''' <summary>
        ''' The stage's soil mesh plot, its nodes those of the soil-medium model.
        ''' </summary>
        Friend Sub AddSoilPostProcessing(ByRef soilPlots As List(Of DeformationPlotHelpers.PileGraphicsData), ByVal iST As Integer)
            ' Pads soilPlots with empty entries until index iST exists, then replaces that entry.
            ' With an empty list and iST 2, three entries are added and the third is replaced.
            ' SoilModel must already be meshed.
            While soilPlots.Count <= iST
                soilPlots.Add(New DeformationPlotHelpers.PileGraphicsData)
            End While
            soilPlots(iST) = New DeformationPlotHelpers.PileGraphicsData
            ' Nodes are taken in SoilModel.Nodes order, the same order RunSoilModel uses for
            ' displacements, so the values line up by index.
            For Each node As HelixPile.FEnode3D In SoilModel.Nodes
                soilPlots(iST).Nodes.Add(New HelixPile.NodeLORNETIA(node.id, node.x, node.y, node.z))
            Next
        End Sub

        ''' <summary>
        ''' Writes and runs the soil-medium model (its static stage; the model is written where the
        ''' project's FE model runs, so the folder and name are not used, and the p-y resistance
        ''' factor and lateral options have no springs to act on), then hands the pile forces and
        ''' displacements to each pile's stress points, the slab results to the footing and the soil
        ''' displacements to the soil plot.
        ''' </summary>
        Friend Sub recordTclModel(ByVal path As String, ByVal modelName As String, ByRef piles As List(Of FootingModule.FootingPile), ByRef iST As Integer, ByRef plot As DeformationPlotHelpers.DeformationPlot, ByRef soilPlot As DeformationPlotHelpers.PileGraphicsData, ByRef readReactions As Boolean, ByRef FS_RES As Double, ByRef settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
            ' Nothing is passed on when the model is not calculated; otherwise piles(n) takes its
            ' results from Foundations(0).piles(n).
            If RunSoilModel(soilPlot) Then
                For n As Integer = 0 To piles.Count - 1
                    SoilModel.ParsePilePropertiesToStressPoint(piles(n).Element.MyRes.StressPoints(iST), SoilModel.Foundations(0).piles(n))
                Next
                ' As in RunPilegroupPY_DeepFEM, the slab and shell results are appended to the
                ' footing's lists.
                SoilFooting.FeSlabs.Add(SoilModel.Foundations(0).slab)
                SoilFooting.ShellCoordinators.Add(SoilModel.ShellResults)
            End If
        End Sub

        Friend Sub recordTclModelSingle(ByVal path As String, ByVal modelName As String, ByRef piles As List(Of FootingModule.FootingPile), ByRef iST As Integer, ByRef soilPlot As DeformationPlotHelpers.PileGraphicsData, ByRef FS_RES As Double, ByRef settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef analysisType As Integer)
            ' Only the first pile receives results, taken from SoilModel.Piles(0).
            If RunSoilModel(soilPlot) Then
                SoilModel.ParsePilePropertiesToStressPoint(piles(0).Element.MyRes.StressPoints(iST), SoilModel.Piles(0))
            End If
        End Sub

        ''' <summary>
        ''' The model is constructed, recorded and run in that order. Returns False without touching
        ''' soilPlot when stage 0 is not calculated. Otherwise the three displacement lists are
        ''' cleared and refilled with one value per soil node, and their range is recomputed.
        ''' </summary>
        Private Function RunSoilModel(ByRef soilPlot As DeformationPlotHelpers.PileGraphicsData) As Boolean
            Dim stage As Integer = 0
            SoilModel.ConstructModel()
            SoilModel.RecordModel()
            SoilModel.RunAnalysis(False, False, False)
            If Not SoilModel.IsCalculated(stage) Then Return False
            SoilModel.readResults(stage)
            soilPlot.DisplacementX.Clear()
            soilPlot.DisplacementY.Clear()
            soilPlot.DisplacementZ.Clear()
            For Each node As HelixPile.FEnode3D In SoilModel.Nodes
                soilPlot.DisplacementX.Add(node.ux)
                soilPlot.DisplacementY.Add(node.uy)
                soilPlot.DisplacementZ.Add(node.uz)
            Next
            soilPlot.getDuMinMax()
            Return True
        End Function
    End Class

End Module
