''' <summary>
''' Builds and runs an OpenSees model of a pile group under a shared slab cap, then reads the
''' results back. DefineSlabandPiles must be called first: it stores the pile centres, sets up and
''' meshes the slab, and collects the piles that later methods index in step with the caller's
''' FootingPile list. CreateTclModel writes one script through file number 1 in a fixed order (slab,
''' piles and their ties to the slab, static loads, optional eigen, static then pushover or dynamic
''' analysis, recorders), runs it, and fills deformation plots, pile results and spring reactions
''' from the text files the run produced. The LORNETIA methods instead write this foundation's part
''' of a larger model and its recorder script without running it, and getresultsLORNETIA reads back
''' the files tagged with the foundation id. The post-processing methods copy the slab mesh into the
''' footing's plot objects.
''' </summary>
Module MOD_PyPileGroup
    Public Class Pilegroup
        ''' <summary>
        ''' Piles in the order given to DefineSlabandPiles; index i here must match index i of the
        ''' ppiles list passed to CreateTclModel, of xc and yc, and of the slab's pile positions.
        ''' </summary>
        Public Pypiles As New List(Of PyPile)

        Public slab As New PilegroupSlab
        ''' <summary>
        ''' Pile centre coordinates, appended in DefineSlabandPiles and used by the model writers to
        ''' find the slab node each pile is tied to with equalDOF.
        ''' </summary>
        Public xc As New List(Of Single)(), yc As New List(Of Single)
        Public slabangle As Double
        ''' <summary>
        ''' Stores pile coordinates and piles and prepares the slab from the given geometry and
        ''' material. The slab's modify call receives the coordinate lists held by this object, so
        ''' those lists are filled before it. Lists are appended, not replaced, so a second call on
        ''' the same object adds a second set of coordinates and piles.
        ''' </summary>
        Public Sub DefineSlabandPiles(ByVal meshdir As String, ByVal perimeter As List(Of MeshNodeGMSH), h As Double, xslab As Double, yslab As Double, zslab As Double, E As Double, v As Double, g As Double, piles As List(Of PyPile), xc As List(Of Single), yc As List(Of Single), IgnorePileCapWeight As Boolean, RigidPerimeterConnection As Boolean, Optional slabAngle As Double = 0)
            'this function create a pilegroup to be analyzed in tcl based on LPile.
            'for each pile we embed a lateral bearing acting at pile CoG
            Dim i As Integer

            ' yc is read over the index range of xc, so both lists must have the same length.
            For i = 0 To xc.Count - 1
                Me.xc.Add(xc(i))
                Me.yc.Add(yc(i))
            Next
            ' Gravitational acceleration in the project's unit system: 9.81 for metric, 32.1768
            ' for the imperial system.
            Dim g0 As Double
            g0 = 9.81
            If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = eUnitSystem.IMP Then g0 = 32.1768

            ' The weight term ConvG * g is passed together with the same value divided by g0, so
            ' the slab receives both a weight and a mass quantity; for example g = 24 and ConvG =
            ' 1 in metric give 24 and 24 / 9.81 ≈ 2.45.
            slab.modify(h, E, v, MOD_3D_Project.Project3D.GeneralInfo.ConvG * g, MOD_3D_Project.Project3D.GeneralInfo.ConvG * g / g0, perimeter, Me.xc, Me.yc, piles, IgnorePileCapWeight, RigidPerimeterConnection)

            ' Slab position is assigned after modify and before the mesh is created in meshdir.
            slab.x = xslab
            slab.y = yslab
            slab.z = zslab
            slab.createSlabArbitraryShape(meshdir, True)

            For i = 0 To piles.Count - 1
                Pypiles.Add(piles(i))
            Next
        End Sub
        ''' <summary>
        ''' Writes the complete analysis script, runs it and reads every result file back into the
        ''' caller's objects. Order matters: the pile loop relies on the counters left by
        ''' slab.ModelTCL, the load pattern must be closed before the analysis commands, eigen
        ''' commands precede the static analysis, and the file must be closed before RunTcl starts
        ''' the solver. ppiles, the stage index ist and Pypiles are indexed together, so ppiles
        ''' needs at least Pypiles.Count entries.
        ''' </summary>
        Public Sub CreateTclModel(ByVal tclSaveDir As String, ByVal tclfileName As String, ByRef ppiles As List(Of FootingModule.FootingPile), ByRef ist As Integer, ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByRef meshresultsDYN As List(Of DeformationPlotHelpers.DeformationPlot), ByRef slabsprings As List(Of slabSpring), ByRef OptTreatAsRaft As Boolean, ByRef FS_RES As Double, ByRef latoptions As LateralPileAnalysisAssumptions)

            Dim tclfile As String
            tclfile = tclSaveDir + tclfileName + ".tcl"

            Try
                ' Releases file number 1 in case an earlier run left it open; any error, such as
                ' the number not being open, is ignored.
                FileClose(1)
            Catch ex As Exception

            End Try

            FileOpen(1, tclfile, OpenMode.Output)

            ' OpenSees header: a three-dimensional model with six degrees of freedom per node.
            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")
            ' Elastic uniaxial material with tag 10000001 and modulus 0.0001.
            PrintLine(1, "uniaxialMaterial Elastic 10000001 0.0001")

            ' These counters start at zero and are handed first to the slab and then to every
            ' pile, so element, node, section and material tags continue from one part to the
            ' next; elementindex is also advanced here for each link element written.
            Dim materialindex As Integer, nodeindex As Integer, elementindex As Integer, sectionindex As Integer

            'this is the slab
            slab.ModelTCL(materialindex, elementindex, nodeindex, sectionindex)

            Dim i As Integer

            For i = 0 To Pypiles.Count - 1
                ' Per-pile number passed to modelTCLpilegroup; in the rigid-perimeter branch it
                ' also appears as the last value of each elasticBeamColumn line, the position
                ' OpenSees uses for the geometric transformation tag.
                Dim nodeindex2 As Integer = i + 1
                Dim OptForceHedInPlaneLoadToNode As Boolean = False
                ' For a helical pile whose cylinder-method ultimate capacity at stage ist is below
                ' its individual-plate tension value, the flag is set; AndAlso skips the capacity
                ' lookup for non-helical piles.
                If ppiles(i).Element.IsHelical AndAlso ppiles(i).Element.MyRes.FXcylinderMethod_ULT(ist) < ppiles(i).Element.MyRes.FXindividualPlateTension_ULT(ist) Then OptForceHedInPlaneLoadToNode = True
                ' Each pile is parsed with the counters as the slab or the previous pile left
                ' them.
                Pypiles(i).ParseMeshPilegroup(nodeindex, materialindex, elementindex, sectionindex, ppiles(i).Element.MyRes.StressPoints(ist), ist, ppiles(i).Element.MyRes.MyTipPlate, ppiles(i).Element.MyRes.MyPlates, OptForceHedInPlaneLoadToNode)
                If slab.RigidPerimeterConnection Then
                    ' The returned text is written where OpenSees expects a node tag: as the first
                    ' end of each link element here, and as the constrained node of equalDOF in
                    ' the other branch.
                    Dim TCLstring As Object = Pypiles(i).modelTCLpilegroup(ppiles(i).Element.MyPile, materialindex, sectionindex, nodeindex2, FS_RES)

                    For j = 0 To slab.slabnodes.Count - 1
                        ' WithinPerimeterTop gets the node's offset from the pile centre, so the
                        ' test is in the pile's local plan coordinates; e.g., a node at (2.3, 1.0)
                        ' for a pile at (2.0, 1.0) is tested at (0.3, 0).
                        If Pypiles(i).WithinPerimeterTop(slab.slabnodes(j).x - slab.xpile(i), slab.slabnodes(j).y - slab.ypile(i)) Then 'verify that first node is one of the nodes in the perimeter
                            ' Slab nodes lying exactly at the pile centre get no link element.
                            If slab.slabnodes(j).x <> slab.xpile(i) Or slab.slabnodes(j).y <> slab.ypile(i) Then
                                ' In OpenSees order the values after the two nodes are A, E, G, J,
                                ' Iy, Iz and the transformation tag: A, J, Iy and Iz are 1e8,
                                ' while E and G are 1.
                                PrintLine(1, " element elasticBeamColumn " & CStr(elementindex + 1) & " " & TCLstring & " " & slab.slabnodes(j).id & " " & 100000000 & " " & 1 & " " & 1 & " " & 100000000 & " " & 100000000 & " " & 100000000 & " " & nodeindex2)  'THIS IS A VERY SHORT SPRING COLUMN ELEMENT, TO ENFORCE EQUAL DISP. VERY SHORT ELEMENT CONNECTED AT MAIN NODE ELEMENT THE SPRING ELEMENT CONNECTED TO SLAB MESH BELOW.
                                elementindex = elementindex + 1
                            End If
                        End If

                    Next
                Else
                    Dim TCLstring As Object = Pypiles(i).modelTCLpilegroup(ppiles(i).Element.MyPile, materialindex, sectionindex, nodeindex2, FS_RES)
                    ' Without a rigid perimeter the pile is tied to a single slab node found at
                    ' its centre: translations 1 to 3 always, plus rotations 4 and 5 when the head
                    ' is fixed against rotation; DOF 6, rotation about the vertical axis, is never
                    ' tied. The slab node is the retained node and the pile node the constrained
                    ' one.
                    If Pypiles(i).lateralinfo.HeadIsFixedForRotation Then
                        PrintLine(1, "equalDOF " & slab.getNode(xc(i), yc(i)) & "  " & TCLstring & " 1 2 3 4 5")
                    Else
                        PrintLine(1, "equalDOF " & slab.getNode(xc(i), yc(i)) & "  " & TCLstring & " 1 2 3")
                    End If

                End If
            Next

            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")
            ' Static load pattern with tag 1 and a linear time series; whatever slab.LoadTCL and
            ' each pile's TCLloads write before the closing brace belongs to it.
            PrintLine(1, "pattern" & vbTab & "Plain 1 Linear {")

            slab.LoadTCL()

            For i = 0 To Pypiles.Count - 1
                Pypiles(i).TCLloads()
            Next
            PrintLine(1, "}")

            'SPECIFIC DATA FOR LATERAL
            Dim st As Integer = 0
            ' Tolerance settings and the pushover displacement list come from the first stage of
            ' the first design section, while the analysis type, eigen options and dynamic
            ' settings come from the latoptions argument.
            Dim latoptionsLPILE As LateralPileAnalysisAssumptions = MOD_3D_Project.DesignSections(st).Stages(0).GeneralInfo.LateralAssume

            ' Eigen result storage is sized before any results are read back: the slab plot gets
            ' one slot per mode and every pile result point gets DxEigen, DyEigen and DzEigen
            ' arrays of NumModes entries (ReDim without Preserve discards old values).
            If latoptions.RunEigenAnalysis Then

                meshresults.allocateEigenResults(latoptions.NumModes)

                For i = 0 To Pypiles.Count - 1
                    For j = 0 To ppiles(i).Element.MyRes.StressPoints(ist).PYpileRES.GetUpperBound(0)
                        ReDim ppiles(i).Element.MyRes.StressPoints(ist).PYpileRES(j).DxEigen(latoptions.NumModes - 1)
                        ReDim ppiles(i).Element.MyRes.StressPoints(ist).PYpileRES(j).DyEigen(latoptions.NumModes - 1)
                        ReDim ppiles(i).Element.MyRes.StressPoints(ist).PYpileRES(j).DzEigen(latoptions.NumModes - 1)
                    Next
                Next
                ' Eigen commands are written before the static analysis, so the modes are computed
                ' before any static analysis step is run.
                recordEigenAnalysis(latoptions.NumModes)
            End If

            AnalysisFileIO.recordStaticANalysis(latoptionsLPILE.UseCustomTolerance, latoptionsLPILE.CustomTolerancePercent)

            ' The empty suffix matches the empty foundationid later passed to
            ' analysisResultsPilegroupSLab, and pile i records with index i so
            ' analysisResultsPilegroup(i, ...) reads the matching files.
            slab.RecordTCL("")

            For i = 0 To Pypiles.Count - 1
                Pypiles(i).RecordersTclPileroup(i)
            Next

            Dim nodepy As meshNodePY
            If latoptions.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_PushOver Then
                ' Pushover control uses the slab node returned for plan position (0, 0), and its
                ' id is passed on as the control node.
                nodepy = slab.getNodeActual(0, 0)
                nodepy.recorddispRecorder(1)
                ' disphist.out lists the target displacements one per line, each DX value scaled
                ' by ConvDX; a DX array with upper bound 4 gives five lines.
                FileOpen(2, tclSaveDir & "disphist.out", OpenMode.Output)
                Dim nid As Integer
                For nid = 1 To latoptionsLPILE.DX.GetUpperBound(0) + 1
                    PrintLine(2, latoptionsLPILE.DX(nid - 1) * MOD_3D_Project.GeneralInfo().ConvDX)
                Next nid
                FileClose(2)

                ' PushoverDOF is zero-based, so one is added for the solver's one-based DOF
                ' number; e.g., PushoverDOF 0 controls DOF 1. The step count equals the number of
                ' DX values written above.
                AnalysisFileIO.recordPushoverANalysisPilegroup(nodepy.id, latoptions.PushoverDOF + 1, latoptionsLPILE.DX.GetUpperBound(0) + 1, latoptions.PushoverDOF, latoptionsLPILE.UseCustomTolerance, latoptionsLPILE.CustomTolerancePercent)
                meshresults.CurrentIndex = latoptions.PushoverDOF
            ElseIf latoptions.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_Dynamic Then
                ' Each time history multiplier is recorded with a one-based id in list order, then
                ' the slab's dynamic loads use id 2, distinct from the static pattern tag 1.
                For i = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).record(i + 1, tclSaveDir)
                Next
                Dim dynid As Integer = 2
                slab.LoadTCLdyn(dynid)
                recordDynamicANalysis(latoptions.UseCustomTolerance, latoptions.CustomTolerancePercent, latoptions.DYN_dt, latoptions.DYN_N)

            End If

            ' The script must be complete and closed before RunTcl starts the solver on it.
            FileClose(1)

            AnalysisFileIO.RunTcl(tclSaveDir, tclfileName, 0)
            AnalysisFileIO.getExitCode(tclSaveDir, 0)


            ' After the run, results are read in order: slab displacements and stresses, each
            ' pile, cap spring reactions, then eigen and dynamic results when those analyses were
            ' written.
            analysisResultsPilegroupSLab(meshresults, tclSaveDir, OptTreatAsRaft, latoptions.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_PushOver, "")
            For i = 0 To Pypiles.Count - 1
                Pypiles(i).analysisResultsPilegroup(i, ppiles(i).Element.MyRes.StressPoints(ist), tclSaveDir, ppiles(i).Element.MyRes.LateralPY(ist).PY)
            Next

            analysisResultsSprings(tclSaveDir, ist, slabsprings)

            If latoptions.RunEigenAnalysis Then
                ImportPeriods(latoptions, tclSaveDir)
                ' Modes are numbered from 1 here; the slab reader stores mode m at index m - 1.
                For mode = 1 To latoptions.NumModes
                    analysisResultsPilegroupSLabEigen(meshresults, mode, tclSaveDir, OptTreatAsRaft, latoptions.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_PushOver, "")
                    For i = 0 To Pypiles.Count - 1
                        Pypiles(i).analysisResultsPilegroupEigen(i, mode, ppiles(i).Element.MyRes.StressPoints(ist), tclSaveDir, ppiles(i).Element.MyRes.LateralPY(ist).PY)
                    Next
                Next
            End If
            If latoptions.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_Dynamic Then

                ' Dynamic results are read for steps 0 to DYN_N - 1, one plot per step, so
                ' meshresultsDYN must hold at least DYN_N plots; AddSlabPostProcessingdyn creates
                ' N + 1 of them.
                For j = 0 To latoptions.DYN_N - 1
                    analysisResultsPilegroupSLabDyn(meshresultsDYN(j), tclSaveDir, OptTreatAsRaft, False, j, "")

                Next
                For j = 0 To meshresultsDYN.Count - 1
                    ' DynamicMaxValues receives the whole list on each plot, only after all steps
                    ' are filled.
                    meshresultsDYN(j).DynamicMaxValues(meshresultsDYN)
                Next

                For i = 0 To Pypiles.Count - 1
                    ' Each pile's dynamic results are rebuilt: one array per step, sized like the
                    ' static PYpileRES array, is added before analysisResultsPilegroupdyna is
                    ' called for that step.
                    ppiles(i).Element.MyRes.StressPoints(ist).PYpileRESDyn = New List(Of PYpileResult())
                    For j = 0 To latoptions.DYN_N - 1
                        Dim respy(ppiles(i).Element.MyRes.StressPoints(ist).PYpileRES.GetUpperBound(0)) As PYpileResult
                        ppiles(i).Element.MyRes.StressPoints(ist).PYpileRESDyn.Add(respy)
                        Pypiles(i).analysisResultsPilegroupdyna(i, j, ppiles(i).Element.MyRes.StressPoints(ist), tclSaveDir, ppiles(i).Element.MyRes.LateralPY(ist).PY)
                    Next

                Next

            End If

        End Sub

        ''' <summary>
        ''' Converts the eigenvalues the script wrote to periods.txt into periods, one per line in
        ''' mode order, replacing whatever Periods held.
        ''' </summary>
        Public Sub ImportPeriods(ByRef latoptions As LateralPileAnalysisAssumptions, ByRef url As String)
            latoptions.Periods.Clear()
            Dim filename As String = url & "periods.txt"
            Dim reader As New IO.StreamReader(filename)
            Dim infoline() As String

            Dim i As Integer = 0
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                ' The first token is the eigenvalue λ = ω²: ω = √λ, frequency f = ω / 2π and
                ' period T = 1 / f; e.g., λ = 39.48 gives ω ≈ 6.283, f ≈ 1 and T ≈ 1.
                latoptions.Periods.Add(1 / (Math.Sqrt(CDbl(infoline(0))) / 2 / Math.PI))
                i = i + 1
            End While
            reader.Dispose()
        End Sub
        ''' <summary>
        ''' Writes this foundation's part of a larger multi-foundation model instead of a standalone
        ''' one: no model builder line, tags offset by foundationID, and ByRef node, element,
        ''' section and material counters so the next foundation continues numbering after this one.
        ''' The script is not run here; getresultsLORNETIA reads the results later.
        ''' </summary>
        Public Sub CreateTclModelLORNETIA(ByRef F As FootingModule.Footing, ByRef foundationID As Integer, ByVal tclSaveDir As String, ByVal tclfileName As String, ByRef ppiles As List(Of FootingModule.FootingPile), ByRef ist As Integer, ByRef bentid As NodeLORNETIA, ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByRef OptTreatAsRaft As Boolean, ByRef FS_RES As Double, ByRef NodeIndex As Integer, ByRef ElementIndex As Integer, ByRef sectionIndex As Integer, ByRef materialIndex As Integer)

            Dim tclfile As String
            tclfile = tclSaveDir + tclfileName + ".tcl"

            Try
                FileClose(1)
            Catch ex As Exception

            End Try

            FileOpen(1, tclfile, OpenMode.Output)

            ' The material tag is 10000000 plus foundationID, so each foundation defines its own.
            PrintLine(1, "uniaxialMaterial Elastic " & CStr(10000000 + foundationID) & " 0.0001")

            Dim i As Integer

            'this is the slab
            slab.ModelTCL(materialIndex, ElementIndex, NodeIndex, sectionIndex)


            For i = 0 To Pypiles.Count - 1
                ' Here the per-pile number is ElementIndex + 1 as it stands before this pile's
                ' ParseMeshPilegroup call.
                Dim nodeindex2 As Integer = ElementIndex + 1
                Dim OptForceHedInPlaneLoadToNode As Boolean = False
                If ppiles(i).Element.IsHelical AndAlso ppiles(i).Element.MyRes.FXcylinderMethod_ULT(ist) < ppiles(i).Element.MyRes.FXindividualPlateTension_ULT(ist) Then OptForceHedInPlaneLoadToNode = True
                Pypiles(i).ParseMeshPilegroup(NodeIndex, materialIndex, ElementIndex, sectionIndex, ppiles(i).Element.MyRes.StressPoints(ist), ist, ppiles(i).Element.MyRes.MyTipPlate, ppiles(i).Element.MyRes.MyPlates, OptForceHedInPlaneLoadToNode)

                Dim TCLstring As Object = Pypiles(i).modelTCLpilegroup(ppiles(i).Element.MyPile, materialIndex, sectionIndex, nodeindex2, FS_RES)
                ' Same tie rule as the non-rigid branch of CreateTclModel; this method has no
                ' rigid-perimeter option.
                If Pypiles(i).lateralinfo.HeadIsFixedForRotation Then
                    PrintLine(1, "equalDOF " & slab.getNode(xc(i), yc(i)) & "  " & TCLstring & " 1 2 3 4 5")
                Else
                    PrintLine(1, "equalDOF " & slab.getNode(xc(i), yc(i)) & "  " & TCLstring & " 1 2 3")
                End If
            Next


            'here we add the part to connect to the bridge
            PrintLine(1, "##connection with bridge##")
            ' The slab node at the bent position shifted by the footing's Width and Depth is tied
            ' in all six DOFs to the bridge node bentid.id, which follows it; e.g., a bent at (10,
            ' 5) with Width 2 and Depth 1.5 uses the slab node at (8, 3.5).
            PrintLine(1, "equalDOF " & slab.getNode(bentid.x - F.Width, bentid.y - F.Depth) & "  " & bentid.id & " 1 2 3 4 5 6")

            ' Load pattern tag is 2 + foundationID; e.g., foundation 3 uses pattern 5.
            PrintLine(1, "pattern" & vbTab & "Plain " & CStr(2 + foundationID) & " Linear {")

            slab.LoadTCL()
            PrintLine(1, "}")

            FileClose(1)

            ' Recorders go to a separate file named after the model file with "recorder" appended.
            ' Their output names carry foundationID, and the pile tags "<id>p<i>" must match the
            ' ones getresultsLORNETIA reads back.
            tclfile = tclSaveDir + tclfileName + "recorder.tcl"
            FileOpen(1, tclfile, OpenMode.Output)

            slab.RecordTCL(CStr(foundationID))

            For i = 0 To Pypiles.Count - 1
                Pypiles(i).RecordersTclPileroup(foundationID & "p" & i)
            Next


            FileClose(1)


        End Sub
        ''' <summary>
        ''' Reads back results of the combined model for one foundation, using foundation.id as the
        ''' slab file suffix and "&lt;id&gt;p&lt;i&gt;" for pile i, the same tags
        ''' CreateTclModelLORNETIA gave the recorders. The pushover flag is False, so no pushover
        ''' file is read.
        ''' </summary>
        Public Sub getresultsLORNETIA(ByRef foundation As FootingModule.Footing, ByVal tclSaveDir As String, ByRef ppiles As List(Of FootingModule.FootingPile), ByRef ist As Integer, ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByRef OptTreatAsRaft As Boolean)


            analysisResultsPilegroupSLab(meshresults, tclSaveDir, OptTreatAsRaft, False, foundation.id)
            Dim i As Integer
            For i = 0 To Pypiles.Count - 1
                ' The footing's Width, Depth and Length2 are passed to each pile reader together
                ' with its tag.
                Pypiles(i).analysisResultsPilegroupLORNETIA(foundation.Width, foundation.Depth, foundation.Length2, foundation.id & "p" & i, ppiles(i).Element.MyRes.StressPoints(ist), tclSaveDir, ppiles(i).Element.MyRes.LateralPY(ist).PY)
            Next



        End Sub

        ''' <summary>
        ''' Fills a deformation plot from the slab result files: nodal displacements, optional raft
        ''' contact pressures, and element stresses. Values are appended, so the plot's lists should
        ''' start empty and its Quads must already exist in the same order as the slab elements.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLab(ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByVal tclSaveDir As String, ByRef OptTreatAsRaft As Boolean, ByRef ispushover As Boolean, Optional ByRef foundationid As String = "")
            Dim deb As Boolean = debugLateralAnalysis
            '***************OPENSEES STUFFS
            Dim url As String
            url = tclSaveDir & "dispSlab" & foundationid & ".txt"

            Dim reader As IO.StreamReader
            Dim infoline() As String
            ModMain.WaitFileToOpen(tclSaveDir & "dispSlab" & foundationid & ".txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "dispSlab" & foundationid & ".txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "dispSlab" & foundationid & ".txt")
            Dim i As Integer
            i = 0
            While Not reader.EndOfStream()
                ' Each line holds the x, y and z displacement of one node in node order; values
                ' are scaled by ConvLD and stored twice, as displacement lists and as contour
                ' series 6 to 8.
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))

                meshresults.Dx.Add(CDbl(infoline(0)) * MOD_3D_Project.GeneralInfo().ConvLD)

                meshresults.Dy.Add(CDbl(infoline(1)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.Dz.Add(CDbl(infoline(2)) * MOD_3D_Project.GeneralInfo().ConvLD)

                meshresults.ContourSeries6.Add(CDbl(infoline(0)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.ContourSeries7.Add(CDbl(infoline(1)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.ContourSeries8.Add(CDbl(infoline(2)) * MOD_3D_Project.GeneralInfo().ConvLD)

                i = i + 1
            End While
            reader.Dispose()

            ' Element displacements and extremes are derived only after all nodes are read.
            meshresults.DuInElements()
            meshresults.getDuMinMax()

            If OptTreatAsRaft Then

                ' With the raft option each node's value from raftstressSlab is divided by the
                ' area from calculateAreas at the same index to give a pressure; e.g., 12 over an
                ' area of 4 gives 3. Line i uses areas(i), so the area list must follow the file's
                ' node order.
                Dim areas As List(Of Double) = slab.calculateAreas

                meshresults.WorkBuffer = slab.calculateAreas
                ModMain.WaitFileToOpen(tclSaveDir & "raftstressSlab" & foundationid & ".txt", 0.1F, 1.5F)
                ModMain.WaitifFileExists(tclSaveDir & "raftstressSlab" & foundationid & ".txt", 0.1F, 1.5F)
                reader = New IO.StreamReader(tclSaveDir & "raftstressSlab" & foundationid & ".txt")
                i = 0
                While Not reader.EndOfStream()
                    infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                    meshresults.ContourSeries5.Add(CDbl(infoline(0)) / areas(i))
                    i = i + 1
                End While
                reader.Dispose()
                meshresults.reactionInElements()
                meshresults.getReactionMinMax()
            Else
                ' Without the raft option ContourSeries5 gets a zero per node so it stays the same
                ' length as Dx.
                For i = 0 To meshresults.Dx.Count - 1


                    meshresults.ContourSeries5.Add(0)

                Next
            End If

            ModMain.WaitFileToOpen(tclSaveDir & "stressSlab" & foundationid & ".txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "stressSlab" & foundationid & ".txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "stressSlab" & foundationid & ".txt")
            i = 0
            ' Each line belongs to Quads(i) and carries 32 values: four groups k = 0 to 3 of eight
            ' values S11, S22, S12, M11, M22, M12, Q1, Q2, so value f of group k is token 8k + f;
            ' e.g., M22 of group 2 is token 20.
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                meshresults.Quads(i).S11g(0) = CDbl(infoline(0))
                meshresults.Quads(i).S22g(0) = CDbl(infoline(1))
                meshresults.Quads(i).S12g(0) = CDbl(infoline(2))
                meshresults.Quads(i).M11g(0) = CDbl(infoline(3))
                meshresults.Quads(i).M22g(0) = CDbl(infoline(4))
                meshresults.Quads(i).M12g(0) = CDbl(infoline(5))
                meshresults.Quads(i).Q1g(0) = CDbl(infoline(6))
                meshresults.Quads(i).Q2g(0) = CDbl(infoline(7))
                meshresults.Quads(i).S11g(1) = CDbl(infoline(8))
                meshresults.Quads(i).S22g(1) = CDbl(infoline(9))
                meshresults.Quads(i).S12g(1) = CDbl(infoline(10))
                meshresults.Quads(i).M11g(1) = CDbl(infoline(11))
                meshresults.Quads(i).M22g(1) = CDbl(infoline(12))
                meshresults.Quads(i).M12g(1) = CDbl(infoline(13))
                meshresults.Quads(i).Q1g(1) = CDbl(infoline(14))
                meshresults.Quads(i).Q2g(1) = CDbl(infoline(15))
                meshresults.Quads(i).S11g(2) = CDbl(infoline(16))
                meshresults.Quads(i).S22g(2) = CDbl(infoline(17))
                meshresults.Quads(i).S12g(2) = CDbl(infoline(18))
                meshresults.Quads(i).M11g(2) = CDbl(infoline(19))
                meshresults.Quads(i).M22g(2) = CDbl(infoline(20))
                meshresults.Quads(i).M12g(2) = CDbl(infoline(21))
                meshresults.Quads(i).Q1g(2) = CDbl(infoline(22))
                meshresults.Quads(i).Q2g(2) = CDbl(infoline(23))
                meshresults.Quads(i).S11g(3) = CDbl(infoline(24))
                meshresults.Quads(i).S22g(3) = CDbl(infoline(25))
                meshresults.Quads(i).S12g(3) = CDbl(infoline(26))
                meshresults.Quads(i).M11g(3) = CDbl(infoline(27))
                meshresults.Quads(i).M22g(3) = CDbl(infoline(28))
                meshresults.Quads(i).M12g(3) = CDbl(infoline(29))
                meshresults.Quads(i).Q1g(3) = CDbl(infoline(30))
                meshresults.Quads(i).Q2g(3) = CDbl(infoline(31))
                meshresults.Quads(i).allocateStressesandRotate()
                i = i + 1
            End While
            reader.Dispose()


            ' Smoothing and stress extremes need every element read first.
            meshresults.SmoothingStresses()
            meshresults.getStressMinMax()
            ' Raw slab files are removed unless debugLateralAnalysis keeps them for inspection.
            If deb = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir & "dispSlab" & foundationid & ".txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir & "stressSlab" & foundationid & ".txt")
            End If

            ' For pushover, the pile-group force-displacement output is read into the same plot.
            If ispushover Then
                DefaultLog.WriteMSG("j.1 Read Pushover results: " & tclSaveDir & "PushOver.out")
                ModMain.WaitFileToOpen(tclSaveDir & "PushOverOut.out", 0.1F, 1.5F)
                ModMain.WaitifFileExists(tclSaveDir & "PushOverOut.out", 0.1F, 1.5F)
                AnalysisFileIO.getPushoverFYpilegroup(tclSaveDir, meshresults, 0)
                If deb = False Then
                    My.Computer.FileSystem.DeleteFile(tclSaveDir & "PushoverOut.out")
                End If

            End If


        End Sub
        ''' <summary>
        ''' Reads one eigenmode's slab node shape into ModalX, ModalY and ModalZ at index eigenmode
        ''' - 1; those lists must have been allocated through allocateEigenResults. Shapes are
        ''' stored without the ConvLD scaling applied to static displacements.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLabEigen(ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByRef eigenmode As Integer, ByVal tclSaveDir As String, ByRef OptTreatAsRaft As Boolean, ByRef ispushover As Boolean, Optional ByRef foundationid As String = "")
            Dim deb As Boolean = debugLateralAnalysis
            '***************OPENSEES STUFFS
            Dim url As String
            url = tclSaveDir & "eigen" & eigenmode & "Slab" & foundationid & ".txt"

            Dim reader As IO.StreamReader
            Dim infoline() As String
            ModMain.WaitFileToOpen(tclSaveDir & "eigen" & eigenmode & "Slab" & foundationid & ".txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "eigen" & eigenmode & "Slab" & foundationid & ".txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "eigen" & eigenmode & "Slab" & foundationid & ".txt")
            Dim i As Integer
            i = 0
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                meshresults.ModalX(eigenmode - 1).Add(CDbl(infoline(0)))
                meshresults.ModalY(eigenmode - 1).Add(CDbl(infoline(1)))
                meshresults.ModalZ(eigenmode - 1).Add(CDbl(infoline(2)))
                i = i + 1
            End While
            reader.Dispose()


        End Sub

        ''' <summary>
        ''' Reads cap spring reactions from stressCapsprings.txt: line i sets Rx, Ry and Rz of
        ''' springs(i) at stage stg, so springs needs an entry for every line and stage slots up to
        ''' stg.
        ''' </summary>
        Public Sub analysisResultsSprings(ByRef tclSaveDir As String, ByRef stg As Integer, ByRef springs As List(Of slabSpring))
            '***************OPENSEES STUFFS
            Dim url As String
            url = tclSaveDir & "stressCapsprings.txt"

            Dim reader As IO.StreamReader
            Dim infoline() As String
            ModMain.WaitFileToOpen(tclSaveDir & "stressCapsprings.txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "stressCapsprings.txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "stressCapsprings.txt")
            Dim i As Integer
            i = 0
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))

                springs(i).Rx(stg) = CDbl(infoline(0))
                springs(i).Ry(stg) = CDbl(infoline(1))
                springs(i).Rz(stg) = CDbl(infoline(2))

                i = i + 1
            End While
            reader.Dispose()

        End Sub
        ''' <summary>
        ''' Dynamic counterpart of analysisResultsPilegroupSLab for one recorded step, with the same
        ''' parsing; file names carry "dyn" and dynId, e.g., dispSlabdyn0.txt for step 0 when
        ''' foundationid is empty.
        ''' </summary>
        Public Sub analysisResultsPilegroupSLabDyn(ByRef meshresults As DeformationPlotHelpers.DeformationPlot, ByVal tclSaveDir As String, ByRef OptTreatAsRaft As Boolean, ByRef ispushover As Boolean, ByRef dynId As Integer, Optional ByRef foundationid As String = "")
            Dim deb As Boolean = True
            '***************OPENSEES STUFFS
            Dim url As String
            url = tclSaveDir & "dispSlab" & foundationid & "dyn" & dynId & ".txt"

            Dim reader As IO.StreamReader
            Dim infoline() As String
            ModMain.WaitFileToOpen(tclSaveDir & "dispSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "dispSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "dispSlab" & foundationid & "dyn" & dynId & ".txt")
            Dim i As Integer
            i = 0
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))

                meshresults.Dx.Add(CDbl(infoline(0)) * MOD_3D_Project.GeneralInfo().ConvLD)

                meshresults.Dy.Add(CDbl(infoline(1)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.Dz.Add(CDbl(infoline(2)) * MOD_3D_Project.GeneralInfo().ConvLD)

                meshresults.ContourSeries6.Add(CDbl(infoline(0)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.ContourSeries7.Add(CDbl(infoline(1)) * MOD_3D_Project.GeneralInfo().ConvLD)
                meshresults.ContourSeries8.Add(CDbl(infoline(2)) * MOD_3D_Project.GeneralInfo().ConvLD)

                i = i + 1
            End While
            reader.Dispose()

            meshresults.DuInElements()
            meshresults.getDuMinMax()

            If OptTreatAsRaft Then

                Dim areas As List(Of Double) = slab.calculateAreas
                ModMain.WaitFileToOpen(tclSaveDir & "raftstressSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
                ModMain.WaitifFileExists(tclSaveDir & "raftstressSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
                reader = New IO.StreamReader(tclSaveDir & "raftstressSlab" & foundationid & "dyn" & dynId & ".txt")
                i = 0
                While Not reader.EndOfStream()
                    infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                    meshresults.ContourSeries5.Add(CDbl(infoline(0)) / areas(i))
                    i = i + 1
                End While
                reader.Dispose()
                meshresults.reactionInElements()
                meshresults.getReactionMinMax()
            Else
                For i = 0 To meshresults.Dx.Count - 1


                    meshresults.ContourSeries5.Add(0)

                Next
            End If

            ModMain.WaitFileToOpen(tclSaveDir & "stressSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
            ModMain.WaitifFileExists(tclSaveDir & "stressSlab" & foundationid & "dyn" & dynId & ".txt", 0.1F, 1.5F)
            reader = New IO.StreamReader(tclSaveDir & "stressSlab" & foundationid & "dyn" & dynId & ".txt")
            i = 0
            While Not reader.EndOfStream()
                infoline = (reader.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries))
                meshresults.Quads(i).S11g(0) = CDbl(infoline(0))
                meshresults.Quads(i).S22g(0) = CDbl(infoline(1))
                meshresults.Quads(i).S12g(0) = CDbl(infoline(2))
                meshresults.Quads(i).M11g(0) = CDbl(infoline(3))
                meshresults.Quads(i).M22g(0) = CDbl(infoline(4))
                meshresults.Quads(i).M12g(0) = CDbl(infoline(5))
                meshresults.Quads(i).Q1g(0) = CDbl(infoline(6))
                meshresults.Quads(i).Q2g(0) = CDbl(infoline(7))
                meshresults.Quads(i).S11g(1) = CDbl(infoline(8))
                meshresults.Quads(i).S22g(1) = CDbl(infoline(9))
                meshresults.Quads(i).S12g(1) = CDbl(infoline(10))
                meshresults.Quads(i).M11g(1) = CDbl(infoline(11))
                meshresults.Quads(i).M22g(1) = CDbl(infoline(12))
                meshresults.Quads(i).M12g(1) = CDbl(infoline(13))
                meshresults.Quads(i).Q1g(1) = CDbl(infoline(14))
                meshresults.Quads(i).Q2g(1) = CDbl(infoline(15))
                meshresults.Quads(i).S11g(2) = CDbl(infoline(16))
                meshresults.Quads(i).S22g(2) = CDbl(infoline(17))
                meshresults.Quads(i).S12g(2) = CDbl(infoline(18))
                meshresults.Quads(i).M11g(2) = CDbl(infoline(19))
                meshresults.Quads(i).M22g(2) = CDbl(infoline(20))
                meshresults.Quads(i).M12g(2) = CDbl(infoline(21))
                meshresults.Quads(i).Q1g(2) = CDbl(infoline(22))
                meshresults.Quads(i).Q2g(2) = CDbl(infoline(23))
                meshresults.Quads(i).S11g(3) = CDbl(infoline(24))
                meshresults.Quads(i).S22g(3) = CDbl(infoline(25))
                meshresults.Quads(i).S12g(3) = CDbl(infoline(26))
                meshresults.Quads(i).M11g(3) = CDbl(infoline(27))
                meshresults.Quads(i).M22g(3) = CDbl(infoline(28))
                meshresults.Quads(i).M12g(3) = CDbl(infoline(29))
                meshresults.Quads(i).Q1g(3) = CDbl(infoline(30))
                meshresults.Quads(i).Q2g(3) = CDbl(infoline(31))
                meshresults.Quads(i).allocateStressesandRotate()
                i = i + 1
            End While
            reader.Dispose()


            meshresults.SmoothingStresses()
            meshresults.getStressMinMax()
            If deb = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir & "dispSlab" & foundationid & ".txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir & "stressSlab" & foundationid & ".txt")
            End If

            If ispushover Then
                DefaultLog.WriteMSG("j.1 Read Pushover results: " & tclSaveDir & "PushOver.out")
                ModMain.WaitFileToOpen(tclSaveDir & "PushOverOut.out", 0.1F, 1.5F)
                ModMain.WaitifFileExists(tclSaveDir & "PushOverOut.out", 0.1F, 1.5F)
                AnalysisFileIO.getPushoverFYpilegroup(tclSaveDir, meshresults, 0)
                If deb = False Then
                    My.Computer.FileSystem.DeleteFile(tclSaveDir & "PushoverOut.out")
                End If

            End If


        End Sub

        ''' <summary>
        ''' Copies the slab mesh into the footing's plot for stage iST: nodes get ids from 1 and z =
        ''' 0, boundary nodes are cloned from Perimeter, and each quad is built from its element's
        ''' four node numbers and their coordinates.
        ''' </summary>
        Public Sub AddSlabPostProcessing(ByVal F As FootingModule.Footing, ByVal Perimeter As List(Of MeshNodeGMSH), ByVal iST As Integer)
            F.PileSprings(iST).Nodes.Clear()
            For i = 0 To slab.slabnodes.Count - 1
                F.PileSprings(iST).Nodes.Add(New MeshNode(i + 1, slab.slabnodes(i).x, slab.slabnodes(i).y, 0))
            Next
            'now we assign the perimeter
            For i = 0 To Perimeter.Count - 1
                F.PileSprings(iST).BoundaryNodes.Add(Perimeter(i).clone)
            Next
            'now we assign the elements
            F.PileSprings(iST).Quads.Clear()
            For i = 0 To slab.slabElements.Count - 1
                Dim X1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double
                Dim iN1 As Integer, iN2 As Integer, iN3 As Integer, iN4 As Integer
                ' Element node numbers are one-based, so number n is read from Nodes(n - 1); e.g.,
                ' Node1 = 5 reads Nodes(4).
                X1 = F.PileSprings(iST).Nodes(slab.slabElements(i).Node1 - 1).x
                y1 = F.PileSprings(iST).Nodes(slab.slabElements(i).Node1 - 1).y
                x2 = F.PileSprings(iST).Nodes(slab.slabElements(i).node2 - 1).x
                y2 = F.PileSprings(iST).Nodes(slab.slabElements(i).node2 - 1).y
                x3 = F.PileSprings(iST).Nodes(slab.slabElements(i).node3 - 1).x
                y3 = F.PileSprings(iST).Nodes(slab.slabElements(i).node3 - 1).y
                x4 = F.PileSprings(iST).Nodes(slab.slabElements(i).node4 - 1).x
                y4 = F.PileSprings(iST).Nodes(slab.slabElements(i).node4 - 1).y
                iN1 = slab.slabElements(i).Node1
                iN2 = slab.slabElements(i).node2
                iN3 = slab.slabElements(i).node3
                iN4 = slab.slabElements(i).node4
                F.PileSprings(iST).Quads.Add(New PlotterQuad(iN1, X1, y1, iN2, x2, y2, iN3, x3, y3, iN4, x4, y4))
            Next

        End Sub
        ''' <summary>
        ''' Builds N + 1 plots for stage iST (j = 0 to N), each holding the same slab mesh,
        ''' replacing the previous list; e.g., N = 3 gives four plots.
        ''' </summary>
        Public Sub AddSlabPostProcessingdyn(ByVal F As FootingModule.Footing, ByVal Perimeter As List(Of MeshNodeGMSH), ByVal iST As Integer, ByVal N As Integer)
            F.PileSpringGroups(iST) = New List(Of DeformationPlotHelpers.DeformationPlot)

            For j = 0 To N
                F.PileSpringGroups(iST).Add(New DeformationPlotHelpers.DeformationPlot)
                F.PileSpringGroups(iST).Last.Nodes.Clear()
                For i = 0 To slab.slabnodes.Count - 1
                    F.PileSpringGroups(iST).Last.Nodes.Add(New MeshNode(i + 1, slab.slabnodes(i).x, slab.slabnodes(i).y, 0))
                Next
                'now we assign the perimeter
                For i = 0 To Perimeter.Count - 1
                    F.PileSpringGroups(iST).Last.BoundaryNodes.Add(Perimeter(i).clone)
                Next
                'now we assign the elements
                F.PileSpringGroups(iST).Last.Quads.Clear()
                For i = 0 To slab.slabElements.Count - 1
                    Dim X1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double
                    Dim iN1 As Integer, iN2 As Integer, iN3 As Integer, iN4 As Integer
                    X1 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).Node1 - 1).x
                    y1 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).Node1 - 1).y
                    x2 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node2 - 1).x
                    y2 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node2 - 1).y
                    x3 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node3 - 1).x
                    y3 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node3 - 1).y
                    x4 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node4 - 1).x
                    y4 = F.PileSpringGroups(iST).Last.Nodes(slab.slabElements(i).node4 - 1).y
                    iN1 = slab.slabElements(i).Node1
                    iN2 = slab.slabElements(i).node2
                    iN3 = slab.slabElements(i).node3
                    iN4 = slab.slabElements(i).node4
                    F.PileSpringGroups(iST).Last.Quads.Add(New PlotterQuad(iN1, X1, y1, iN2, x2, y2, iN3, x3, y3, iN4, x4, y4))
                Next
            Next
        End Sub
        Public Sub addraftproperties(ByVal pyraftC As PYresponse, ByVal F As FootingModule.Footing, ByRef Klat As Double)

            ' Raft properties are passed straight through to the slab.
            slab.addraftproperties(pyraftC, F, Klat)

        End Sub
        ''' <summary>
        ''' Writes the transient analysis to file 1: Newmark integration with gamma 0.5 and beta
        ''' 0.25, a fixed time step dt, and dtnumber steps, retrying each failed step with looser
        ''' settings. Recorders, the exit code and loadConst follow the loop.
        ''' </summary>
        Public Sub recordDynamicANalysis(ByRef UseCustomTol As Boolean, ByRef CustomTol As Double, ByVal dt As Double, ByVal dtnumber As Integer)
            Dim tol As String = "1.e-3"

            If UseCustomTol Then
                ' A custom tolerance is given in percent; e.g., 0.5 becomes 0.005.
                tol = CStr(CustomTol / 100)
                PrintLine(1, "test RelativeNormUnbalance " & tol & " 500 0;")
            Else
                PrintLine(1, "test RelativeNormUnbalance 1.e-3 500 0;")
            End If


            PrintLine(1, "set DtAnalysis" & vbTab & " " & dt & ";")
            ' Total duration is computed here as dtnumber * dt; e.g., 1000 steps of 0.01 give 10,
            ' and the script recovers Nsteps = int(10 / 0.01).
            PrintLine(1, "set TmaxAnalysis [expr " & dtnumber * dt & " ]")

            PrintLine(1, " ")
            PrintLine(1, " ")




            ' Tol starts with the same tolerance as above; the loop's fallback overwrites it.
            PrintLine(1, "set Tol " & tol & "; ")
            PrintLine(1, "set maxNumIter 100;  ")
            PrintLine(1, "test NormUnbalance $Tol $maxNumIter")

            PrintLine(1, "constraints Transformation")
            PrintLine(1, "numberer RCM")
            PrintLine(1, "system SparseSYM")
            PrintLine(1, "algorithm KrylovNewton")

            PrintLine(1, "integrator Newmark 0.5 0.25 ")
            PrintLine(1, "analysis Transient")
            PrintLine(1, " set Nsteps [expr int($TmaxAnalysis/$DtAnalysis)];")

            PrintLine(1, "for {set tid 0} {$tid < $Nsteps} {incr tid} {")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis];")
            PrintLine(1, "puts $tid")

            ' A failed step is retried with tolerance 5e-3 and 400 iterations, then with
            ' NewtonLineSearch; these settings stay in force for later steps. If the step still
            ' fails the loop stops and ok keeps the failure code.
            PrintLine(1, "if {$ok != 0} {      ;")
            PrintLine(1, "set Tol 5.e-3; ")
            PrintLine(1, "set maxNumIter 400;")
            PrintLine(1, "test  NormUnbalance $Tol $maxNumIter  0")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
            PrintLine(1, "if {$ok != 0}  {")
            PrintLine(1, "algorithm NewtonLineSearch .8")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
            PrintLine(1, "}")
            PrintLine(1, "#if {$ok != 0} {")
            PrintLine(1, "#algorithm Newton -initial")
            PrintLine(1, "#Set ok [analyze 1 $DtAnalysis]")
            PrintLine(1, "#}")

            PrintLine(1, "if {$ok != 0} {")
            PrintLine(1, " break")
            PrintLine(1, "}")
            PrintLine(1, "}; ")

            slab.RecordTCLdyn("")

            For i = 0 To Pypiles.Count - 1
                Pypiles(i).RecordersTclPileroupdyn(i)
            Next

            PrintLine(1, "}")
            ' ok from the last attempted step is written to ExitCode.txt.
            PrintLine(1, "set ExitCode  [ open ""ExitCode.txt"" w+]")
            PrintLine(1, "puts $ExitCode  $ok")
            PrintLine(1, "close $ExitCode")
            ' loadConst keeps the current loads constant and resets the time to 0.
            PrintLine(1, "loadConst -time 0.0")
        End Sub
        ''' <summary>
        ''' Writes an eigen solve for nummodes modes, with each eigenvalue on its own line of
        ''' periods.txt for ImportPeriods to convert, then mode-shape recorders for the slab and for
        ''' each pile for modes 1 to nummodes.
        ''' </summary>
        Public Sub recordEigenAnalysis(ByRef nummodes As Integer)
            PrintLine(1, "  set lambda [eigen  " & nummodes & "];")
            PrintLine(1, "set Periods  [ open ""periods.txt"" w+]")
            PrintLine(1, "foreach lam $lambda {", TAB(1))
            PrintLine(1, "puts $Periods $lam")
            PrintLine(1, "}")
            PrintLine(1, "close $Periods")
            For i = 1 To nummodes
                slab.RecordTCLeigenmode(i, "")
            Next
            For i = 0 To Pypiles.Count - 1
                For j = 1 To nummodes
                    Pypiles(i).RecordersTclPileroupEigen(j, i)
                Next
            Next
        End Sub
    End Class
End Module
