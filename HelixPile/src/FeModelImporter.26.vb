Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Launches the external engine from the first design section's engine folder, waits for it to
    ''' finish, and marks stages as calculated from its exit code. The three flags are only read
    ''' here.
    ''' </summary>
    Public Sub RunAnalysis(ByRef onlyflow As Boolean, ByRef continueAnalysis As Boolean, ByRef hidePrompt As Boolean)
        ' These three paths share the same prefix and DSindex and differ only in suffix. txt2
        ' becomes the working directory, while txt and txt3 go into the arguments.
        Dim txt As String = UnitConversions.ColumnHeaderText + TextDecoder.Decode("", 60521) + DSindex + TextDecoder.Decode("", 61157)
        Dim txt2 As String = UnitConversions.ColumnHeaderText + TextDecoder.Decode("", 60521) + DSindex + TextDecoder.Decode("", 61974)
        Dim txt3 As String = UnitConversions.ColumnHeaderText + TextDecoder.Decode("", 60521) + DSindex + TextDecoder.Decode("", 61759)
        Dim spath As String
        spath = Project.DesignSections(0).FEMgetEngineFolder


        ' Both values stay zero and are passed to the engine as text.
        Dim prcouterHeight, NodeGroupTol As Integer
        prcouterHeight = 0
        NodeGroupTol = 0


        Dim pr As New System.Diagnostics.ProcessStartInfo
        pr.FileName = spath + TextDecoder.Decode("", 63030)
        ' onlyflow is checked first, so when both flags are True the flow-only arguments are used.
        If onlyflow = True Then 'running only flow analysis
            pr.Arguments = TextDecoder.Decode("", 57414) + txt + TextDecoder.Decode("", 60948) + txt3 + TextDecoder.Decode("", 57768) + prcouterHeight.ToString + TextDecoder.Decode("", 62320) + NodeGroupTol.ToString + TextDecoder.Decode("", 62201)

        ElseIf continueAnalysis = True Then
            Dim parallel_process As Integer = 0
            ' With parallel_process fixed at 0, the value appended is always "-1".
            pr.Arguments = TextDecoder.Decode("", 57414) + txt + TextDecoder.Decode("", 60948) + txt3 + TextDecoder.Decode("", 57768) + prcouterHeight.ToString + TextDecoder.Decode("", 62320) + NodeGroupTol.ToString + TextDecoder.Decode("", 60810) + (parallel_process - 1).ToString
        Else
            pr.Arguments = TextDecoder.Decode("", 57414) + txt + TextDecoder.Decode("", 60948) + txt3 + TextDecoder.Decode("", 57768) + prcouterHeight.ToString + TextDecoder.Decode("", 62320) + NodeGroupTol.ToString
        End If

        pr.WorkingDirectory = txt2
        If hidePrompt = True Then pr.WindowStyle = ProcessWindowStyle.Hidden Else pr.WindowStyle = ProcessWindowStyle.Normal


        Dim prc As Process = Process.Start(pr)

        ' The calling thread blocks here until the engine process exits.
        prc.WaitForExit()
        Dim code As Integer = prc.ExitCode
        ' An exit code of -1 marks stages 0 to Nstages. Any other code c marks stages 0 to c - 2,
        ' so a code of 4 marks stages 0, 1 and 2, and a code of 0 or 1 marks none. Entries not
        ' covered keep their earlier values and are not reset to False.
        If Not code = -1 Then
            For i2 As Integer = 0 To code - 2
                IsCalculated(i2) = True
            Next
        Else
            For i1 As Integer = 0 To Nstages
                IsCalculated(i1) = True
            Next
        End If
    End Sub


    ''' <summary>
    ''' brings displacement outputs from the solution of the Finite Element Method
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub readResults(ByRef stageindex As String)
        ' When IsEnabled is set, beginit shifts every import index back by one. For stageindex
        ' "3", the imports use 2, while IsCalculated and the line and building readers still use
        ' 3.
        Dim beginit As Integer = 0

        If IsEnabled = True Then beginit = 1


        importDisplacement(stageindex - beginit)
        importsoilDisplacement(stageindex - beginit)
        importSoilYielded(stageindex - beginit)
        ' VB array bounds are inclusive, so the array has ElementCount + 1 rows, which matches the
        ' ElementCount + 1 lines readStress reads. The column count comes from BinaryResources.
        Dim soilstress(ElementCount, BinaryResources.GetInt(79) - 1) As Double

        ' readStress fills the array first. Then the soil and every structural collection read
        ' from that same array, so this order must stay.
        readStress(soilstress, stageindex - beginit)
        importsoilStress(soilstress, stageindex - beginit)


        ' Structural results are imported only for calculated stages. The soil imports above run
        ' either way, but they each check IsCalculated themselves.
        If IsCalculated(stageindex) = True Then

            For i As Integer = 0 To walls.Count - 1
                walls.Item(i).Import(soilstress, (stageindex - beginit))
            Next


            For i As Integer = 0 To SecondaryBeams.Count - 1
                SecondaryBeams.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To StrutBeams.Count - 1
                StrutBeams.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Slabs2.Count - 1
                Slabs2.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Anchors.Count - 1
                Anchors.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Tiebacks.Count - 1
                Tiebacks.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To GenericBeams.Count - 1
                GenericBeams.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Foundations.Count - 1
                Foundations.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Piles.Count - 1
                Piles.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Slabs3.Count - 1
                Slabs3.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To SecondaryTiebacks.Count - 1
                SecondaryTiebacks.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            For i As Integer = 0 To Buildings.Count - 1
                Buildings.Item(i).Import(soilstress, (stageindex - beginit))
            Next

            ReadLineResults3D(stageindex, TetraElements)


            For Each w As BuildingModel.Building In Project.FoundationElements
                If w.DamageAnalysisMode >= Damage_Analysis_mode.FEM_GuilloteneModel Then
                    ' The stage index is clamped to the upper bound of IsActive, so a stage beyond
                    ' the array uses the building's last activity flag.
                    If w.IsActive(Math.Min(w.IsActive.GetUpperBound(0), CInt(stageindex))) = True Then
                        GetDdisplacement_BuildingWallResults(w, stageindex, TetraElements)
                    End If
                End If
            Next

            For Each w As BuildingDamageAnalysis.Building In Project.ExtrudedStructures
                If w.DamageAnalysisMode >= Damage_Analysis_mode.FEM_GuilloteneModel Then
                    If w.IsActive(stageindex) = True Then
                        ' An exception from one extruded structure is discarded, so the remaining
                        ' structures are still processed.
                        Try
                            GetDdisplacement_ExtrudedStructureWallResults(w, stageindex, TetraElements)
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Next

        End If

        ' Beam and shell aggregation runs whether or not the stage was calculated.
        AggragateBeamResults()

        AggragateShellResults()

    End Sub


    Friend Sub readStress(ByRef stress As Double(,), ByRef stageNumber As Integer)
        ' The file number is stageNumber + 1, so stage 0 reads file 1.
        Dim spath As String = UnitConversions.ColumnHeaderText & TextDecoder.Decode("", 61611) & DSindex & TextDecoder.Decode("", 62477) & (stageNumber + 1).ToString & TextDecoder.Decode("", 62826)
        ' A missing file leaves the array untouched, which after a fresh allocation means all
        ' zeros.
        If IO.File.Exists(spath) = True Then
            Dim s As New IO.StreamReader(spath)
            Dim str() As String
            ' Reads exactly ElementCount + 1 lines, and line k fills row k - 1. Each line must
            ' have no more fields than the array has columns, and the file must hold at least that
            ' many lines.
            For i3 As Integer = 1 To ElementCount + 1
                Dim myl As String = s.ReadLine
                str = myl.Split(New String() {TextDecoder.Decode("", 57889), TextDecoder.Decode("", 57536)}, StringSplitOptions.None)
                For i2 = 0 To str.GetUpperBound(0)
                    stress(i3 - 1, i2) = CDbl(str(i2))

                Next
            Next
            s.Close()
        End If

    End Sub
    Friend Sub PassGlobalResults(ByRef stageNumber As Integer, Optional ByVal resetOnly As Boolean = False)
        ' At stage 0 the running extremes are reset first. resetOnly takes effect only at stage 0,
        ' where it returns right after the reset; at any other stage it is ignored.
        If stageNumber = 0 Then
            GlobalMaxima.Reset()

            If resetOnly = True Then Exit Sub
        End If

        With GlobalMaxima
            ' Each stage's extreme is folded into the running value across stages. For example,
            ' Dxmax values of 2, 5 and 3 in successive stages leave .Dxmax at 5.
            .Dxmax = Math.Max(.Dxmax, SoilResults.Dxmax)
            .MinX = Math.Min(.MinX, SoilResults.Dxmin)
            .Dymax = Math.Max(.Dymax, SoilResults.Dymax)
            .MinY = Math.Min(.MinY, SoilResults.Dymin)
            .MaxZ = Math.Max(.MaxZ, SoilResults.Dzmax)
            .MinZ = Math.Min(.MinZ, SoilResults.Dzmin)


            .MaxShellFirst = Math.Max(.MaxShellFirst, ShellResults.m11max)
            .MinShellFirst = Math.Max(.MinShellFirst, ShellResults.m11min)
            .MaxShellSecond = Math.Max(.MaxShellSecond, ShellResults.m22max)
            .MinShellSecond = Math.Max(.MinShellSecond, ShellResults.m22min)
            .ReservedValueF = Math.Max(.ReservedValueF, ShellResults.Dxmax)
            .ReservedValueE = Math.Max(.ReservedValueE, ShellResults.Dxmin)
            .ReservedValueH = Math.Max(.ReservedValueH, ShellResults.Dymax)
            .ReservedValueG = Math.Max(.ReservedValueG, ShellResults.Dymin)

        End With

    End Sub

    Friend Sub importsoilDisplacement(ByRef s As String)

        ' When soil is ignored, the previous soil displacement lists are kept unchanged.
        If IgnoreSoil = True Then Exit Sub
        With SoilResults
            .Dx.Clear()
            .Dy.Clear()
            .Dz.Clear()
            ' Each list is rebuilt with one starting value per node, so the indices l used later
            ' line up with Nodes2.
            For i As Integer = 0 To Nodes2.Count - 1
                .Dx.Add(BinaryResources.GetDouble(8))
                .Dy.Add(BinaryResources.GetDouble(8))
                .Dz.Add(BinaryResources.GetDouble(8))

            Next
        End With

        If IsCalculated(s) = True Then


            Dim minit As Integer = 0

            ' minit becomes one past the last stage up to s that has FE_resetdisps set. For
            ' example, with s = 4 and a reset only at stage 2, minit is 3, and only the increments
            ' for stages 3 and 4 (files 4 and 5) are summed.
            For i As Integer = 0 To s
                If Project.StageProperties(i).FE_resetdisps = True Then
                    minit = i + 1
                End If

            Next

            Dim bk1 As String

            For i As Integer = minit To s
                Dim bu As String
                bu = UnitConversions.ColumnHeaderText + TextDecoder.Decode("", 57518) + DSindex + TextDecoder.Decode("", 59134) + (i + 1).ToString + TextDecoder.Decode("", 62316)
                ' A missing stage file exits the whole sub, which skips the copy to element nodes
                ' and the min/max update.
                If My.Computer.FileSystem.FileExists(bu) = True Then

                    Dim ms = New IO.StreamReader(bu)
                    For l = 0 To Nodes2.Count - 1

                        ' A bad line, such as a short one, an unparsable number or one past the
                        ' end of the file, is skipped, and that node keeps its running sum.
                        Try


                            bk1 = ms.ReadLine
                            Dim bk As String() = bk1.Split(New String() {TextDecoder.Decode("", 59910), TextDecoder.Decode("", 63277)}, StringSplitOptions.None)
                            With SoilResults
                                ' Increments are accumulated over stages and each one is scaled by
                                ' GeneralInfo.z.
                                .Dx(l) = .Dx(l) + CDbl(bk(0)) * Project.GeneralInfo.z
                                .Dy(l) = .Dy(l) + CDbl(bk(1)) * Project.GeneralInfo.z
                                .Dz(l) = .Dz(l) + CDbl(bk(2)) * Project.GeneralInfo.z
                            End With


                        Catch ex As Exception

                        End Try


                    Next
                    ms.Close()

                Else
                    Exit Sub
                End If
            Next

            ' Node ids are treated as 1-based positions in Nodes2, so id k reads list entry k - 1,
            ' and all ten nodes of every element are updated.
            For i As Integer = 0 To TetraElements.Count - 1
                TetraElements(i).Node1.ux = SoilResults.Dx(TetraElements(i).Node1.id - 1)
                TetraElements(i).Node1.uy = SoilResults.Dy(TetraElements(i).Node1.id - 1)
                TetraElements(i).Node1.uz = SoilResults.Dz(TetraElements(i).Node1.id - 1)
                TetraElements(i).Node2.ux = SoilResults.Dx(TetraElements(i).Node2.id - 1)
                TetraElements(i).Node2.uy = SoilResults.Dy(TetraElements(i).Node2.id - 1)
                TetraElements(i).Node2.uz = SoilResults.Dz(TetraElements(i).Node2.id - 1)
                TetraElements(i).Node3.ux = SoilResults.Dx(TetraElements(i).Node3.id - 1)
                TetraElements(i).Node3.uy = SoilResults.Dy(TetraElements(i).Node3.id - 1)
                TetraElements(i).Node3.uz = SoilResults.Dz(TetraElements(i).Node3.id - 1)
                TetraElements(i).Node4.ux = SoilResults.Dx(TetraElements(i).Node4.id - 1)
                TetraElements(i).Node4.uy = SoilResults.Dy(TetraElements(i).Node4.id - 1)
                TetraElements(i).Node4.uz = SoilResults.Dz(TetraElements(i).Node4.id - 1)

                TetraElements(i).Node5.ux = SoilResults.Dx(TetraElements(i).Node5.id - 1)
                TetraElements(i).Node5.uy = SoilResults.Dy(TetraElements(i).Node5.id - 1)
                TetraElements(i).Node5.uz = SoilResults.Dz(TetraElements(i).Node5.id - 1)
                TetraElements(i).Node6.ux = SoilResults.Dx(TetraElements(i).Node6.id - 1)
                TetraElements(i).Node6.uy = SoilResults.Dy(TetraElements(i).Node6.id - 1)
                TetraElements(i).Node6.uz = SoilResults.Dz(TetraElements(i).Node6.id - 1)
                TetraElements(i).Node7.ux = SoilResults.Dx(TetraElements(i).Node7.id - 1)
                TetraElements(i).Node7.uy = SoilResults.Dy(TetraElements(i).Node7.id - 1)
                TetraElements(i).Node7.uz = SoilResults.Dz(TetraElements(i).Node7.id - 1)
                TetraElements(i).Node8.ux = SoilResults.Dx(TetraElements(i).Node8.id - 1)
                TetraElements(i).Node8.uy = SoilResults.Dy(TetraElements(i).Node8.id - 1)
                TetraElements(i).Node8.uz = SoilResults.Dz(TetraElements(i).Node8.id - 1)


                TetraElements(i).Node9.ux = SoilResults.Dx(TetraElements(i).Node9.id - 1)
                TetraElements(i).Node9.uy = SoilResults.Dy(TetraElements(i).Node9.id - 1)
                TetraElements(i).Node9.uz = SoilResults.Dz(TetraElements(i).Node9.id - 1)
                TetraElements(i).Node10.ux = SoilResults.Dx(TetraElements(i).Node10.id - 1)
                TetraElements(i).Node10.uy = SoilResults.Dy(TetraElements(i).Node10.id - 1)
                TetraElements(i).Node10.uz = SoilResults.Dz(TetraElements(i).Node10.id - 1)
            Next
            SoilResults.getDuMinMax()
        End If


    End Sub

    Friend Sub importDisplacement(ByRef s As String)
        Dim beginit As Integer = 0

        ' With IsEnabled, IsCalculated is checked at s + 1, reset flags are ignored and minit
        ' starts at -1. For s = 2, that reads files 0, 1, 2 and 3.
        If IsEnabled = True Then beginit = 1

        For i As Integer = 0 To Nodes.Count - 1
            Nodes(i).clearDisp()
        Next

        If IsCalculated(s + beginit) = True Then
            Dim minit As Integer = 0 - beginit
            For i As Integer = 0 To s
                If IsEnabled = False Then

                    If Project.StageProperties(i).FE_resetdisps = True Then
                        minit = i + 1
                    End If
                End If

            Next

            For i As Integer = minit To s

                Dim bu As String
                bu = UnitConversions.ColumnHeaderText + TextDecoder.Decode("", 60512) + DSindex + TextDecoder.Decode("", 61972) + (i + 1).ToString + TextDecoder.Decode("", 61841)
                If My.Computer.FileSystem.FileExists(bu) = True Then

                    ' Each line is read even when the node's Ndof is neither 3 nor 6, which keeps
                    ' line l of the file aligned with node l.
                    Dim ms = New IO.StreamReader(bu)


                    For l = 0 To Nodes.Count - 1

                        Try


                            Dim bk1 = ms.ReadLine
                            Dim bk As String() = bk1.Split(New String() {TextDecoder.Decode("", 59632), TextDecoder.Decode("", 58886)}, StringSplitOptions.None)
                            If Nodes(l).Ndof = 3 Then
                                Nodes(l).ux += CDbl(bk(0)) * Project.GeneralInfo.z
                                Nodes(l).uy += CDbl(bk(1)) * Project.GeneralInfo.z
                                Nodes(l).uz += CDbl(bk(2)) * Project.GeneralInfo.z

                            ElseIf Nodes(l).Ndof = 6 Then
                                Nodes(l).ux += CDbl(bk(0)) * Project.GeneralInfo.z
                                Nodes(l).uy += CDbl(bk(1)) * Project.GeneralInfo.z
                                Nodes(l).uz += CDbl(bk(2)) * Project.GeneralInfo.z
                                Nodes(l).rx += CDbl(bk(3))
                                Nodes(l).ry += CDbl(bk(4))
                                Nodes(l).rz += CDbl(bk(5))
                            End If

                        Catch ex As Exception

                        End Try


                    Next
                    ms.Close()

                Else
                    ' A missing stage file ends the import, so getDuMinMax is not called for this
                    ' stage.
                    Exit Sub
                End If

            Next
            SoilResults.getDuMinMax()
        End If

    End Sub

    ' DamageAnalysisMode from which the building displacements come from the FE model (3, as the
    ' results reader beside this one tests it).
    Private Enum Damage_Analysis_mode As Integer
        FEM_GuilloteneModel = 3
    End Enum
End Class
