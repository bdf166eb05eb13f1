Imports System.IO

Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Writes every element group to one file in two passes. The first pass calls record on each
    ''' group and the second calls recordInterfaces. The order of the loops fixes the order of the
    ''' blocks in the file, and a group whose list is empty adds nothing.
    ''' </summary>
    Public Sub recordElements(ByVal a As String)
        ' The argument is a prefix joined without a separator, so "C:\run\" gives
        ' "C:\run\Elements.out" while "C:\run" gives "C:\runElements.out".
        Dim name As String = a & "Elements.out"
        'elements recording
        Using writer As New StreamWriter(name)
            writer.WriteLine("#Flow Elements")
            ' Tetrahedra and interface groups get no header line per object; their record output
            ' follows straight after the single "#Flow Elements" line.
            For i = 0 To TetraElements.Count - 1
                TetraElements(i).record(writer)
            Next
            For i = 0 To Me.InterfaceGroups.Count - 1
                InterfaceGroups(i).record(writer)
            Next
            For i = 0 To Me.ExtrudedVolumes.Count - 1
                ' Headers are joined to the tag with no space, so tag 5 gives "#Extruded flow
                ' volume5".
                writer.WriteLine("#Extruded flow volume" & ExtrudedVolumes(i).tag)
                ExtrudedVolumes(i).record(writer)
            Next
            For i = 0 To Me.walls.Count - 1
                writer.WriteLine("#Walls element" & walls(i).tag)
                walls(i).record(writer)
            Next
            For i = 0 To Me.SecondaryBeams.Count - 1
                writer.WriteLine("#FEgenericBeam3D tag" & Me.SecondaryBeams(i).tag)
                SecondaryBeams(i).record(writer)
            Next
            For i = 0 To Me.StrutBeams.Count - 1
                writer.WriteLine("#rigidbeam tag" & Me.StrutBeams(i).tag)
                StrutBeams(i).record(writer)
            Next
            For i = 0 To Me.Slabs2.Count - 1
                writer.WriteLine("#design Element" & Slabs2(i).tag)
                Slabs2(i).record(writer)
            Next
            For i = 0 To Me.Tiebacks.Count - 1
                writer.WriteLine("#Tieback Element" & Tiebacks(i).Tag)
                Tiebacks(i).record(writer)
            Next
            For i = 0 To Me.GenericBeams.Count - 1
                writer.WriteLine("#CPFEbeam3D Element" & GenericBeams(i).tag)
                GenericBeams(i).record(writer)
            Next

            'piles
            For i = 0 To Me.Foundations.Count - 1
                writer.WriteLine("#foundation Element" & Foundations(i).tag)
                Foundations(i).record(writer)
            Next
            For i = 0 To Me.Piles.Count - 1
                writer.WriteLine("#pile Element" & Piles(i).tag)
                Piles(i).record(writer)
            Next
            For i = 0 To Me.Slabs3.Count - 1
                writer.WriteLine("#design Element" & Slabs3(i).tag)
                Slabs3(i).record(writer)
            Next
            For i = 0 To Me.SecondaryTiebacks.Count - 1
                writer.WriteLine("#Walls element" & SecondaryTiebacks(i).Tag)
                SecondaryTiebacks(i).record(writer)
            Next
            ' Train tracks write no header line here and take no part in the interface pass.
            For i = 0 To Me.TrainTracks.Count - 1
                TrainTracks(i).record(writer)
            Next
            For i = 0 To Me.Buildings.Count - 1
                writer.WriteLine("#building" & Buildings(i).tag)
                Buildings(i).record(writer)
            Next

            'Interfaces
            For i = 0 To Me.ExtrudedVolumes.Count - 1
                ' Second pass, interface data only. Anchors appear here but not in the first pass,
                ' while tetrahedra, interface groups and train tracks appear only in the first.
                writer.WriteLine("#Extruded flow volume" & ExtrudedVolumes(i).tag)
                ExtrudedVolumes(i).recordInterfaces(writer)
            Next

            For i = 0 To Me.walls.Count - 1
                writer.WriteLine("#Walls element" & walls(i).tag)
                walls(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.SecondaryBeams.Count - 1
                writer.WriteLine("#FEgenericBeam3D tag" & Me.SecondaryBeams(i).tag)
                SecondaryBeams(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.StrutBeams.Count - 1
                writer.WriteLine("#rigidbeam tag" & Me.StrutBeams(i).tag)
                StrutBeams(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Slabs2.Count - 1
                writer.WriteLine("#design Element" & Slabs2(i).tag)
                Slabs2(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Anchors.Count - 1
                writer.WriteLine("#anchor Element" & Me.Anchors(i).Tag)
                Anchors(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Tiebacks.Count - 1
                writer.WriteLine("#Tieback Element" & Tiebacks(i).Tag)
                Tiebacks(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.GenericBeams.Count - 1
                writer.WriteLine("#CPFEbeam3D Element" & GenericBeams(i).tag)
                GenericBeams(i).recordInterfaces(writer)
            Next

            'piles
            For i = 0 To Me.Foundations.Count - 1
                writer.WriteLine("#foundation Element" & Foundations(i).tag)
                Foundations(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Piles.Count - 1
                writer.WriteLine("#CPFEbeam3D Element" & Piles(i).tag)
                Piles(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Slabs3.Count - 1
                writer.WriteLine("#design Element" & Slabs3(i).tag)
                Slabs3(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.SecondaryTiebacks.Count - 1
                writer.WriteLine("#Tieback Element" & SecondaryTiebacks(i).Tag)
                SecondaryTiebacks(i).recordInterfaces(writer)
            Next
            For i = 0 To Me.Buildings.Count - 1
                writer.WriteLine("#building" & Buildings(i).tag)
                Buildings(i).recordInterfaces(writer)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Writes the index file "&lt;a&gt;THmultipliers.in", then three files per multiplier in the
    ''' "&lt;a&gt;THmultipliers" folder: filePattern&lt;i&gt;.in from recordTH,
    ''' filePatternGeoFlow&lt;i&gt;.in from recordTHdisp and filePatternVel&lt;i&gt;.in from
    ''' recordTHvel. With two multipliers the index gets six lines and the folder six files.
    ''' </summary>
    Public Sub recordTimeHistories(ByVal a As String)
        Dim name As String = a & "THmultipliers.in"

        Using writer As New StreamWriter(name)
            ' The index lists every sine-wave entry first, then every custom entry, then every
            ' rigid-base entry, each numbered 0 to Count-1. The three kinds are not grouped per
            ' multiplier.
            For i = 0 To Project.TimeHistoryMultipliers.Count - 1
                writer.WriteLine("SimpleSineWave     " & CStr(i) & ".in")
            Next
            For i = 0 To Project.TimeHistoryMultipliers.Count - 1
                writer.WriteLine("CustomTimeHistory     " & CStr(i) & ".in")
            Next
            For i = 0 To Project.TimeHistoryMultipliers.Count - 1
                writer.WriteLine("CustomRidgidBase  " & CStr(i) & ".in")
            Next
        End Using
        ' StreamWriter does not create missing folders, so the folder must exist before the
        ' per-multiplier files below are opened. CreateDirectory is skipped when the folder is
        ' already there.
        If System.IO.Directory.Exists(a & "THmultipliers") = False Then
            System.IO.Directory.CreateDirectory(a & "THmultipliers")
        End If
        For i = 0 To Project.TimeHistoryMultipliers.Count - 1
            name = a & "THmultipliers/filePattern" & CStr(i) & ".in"
            Using writer As New StreamWriter(name)

                ' Each multiplier gets its own writer, which Using closes before the next file
                ' opens. The relative file name and the index travel with the writer.
                Project.TimeHistoryMultipliers(i).recordTH("/filePattern" & CStr(i) & ".in", i, writer)

            End Using
        Next
        For i = 0 To Project.TimeHistoryMultipliers.Count - 1
            name = a & "THmultipliers/filePatternGeoFlow" & CStr(i) & ".in"
            Using writer As New StreamWriter(name)

                Project.TimeHistoryMultipliers(i).recordTHdisp("/filePatternGeoFlow" & CStr(i) & ".in", i, writer)

            End Using
        Next
        For i = 0 To Project.TimeHistoryMultipliers.Count - 1
            name = a & "THmultipliers/filePatternVel" & CStr(i) & ".in"
            Using writer As New StreamWriter(name)

                Project.TimeHistoryMultipliers(i).recordTHvel("/filePatternVel" & CStr(i) & ".in", i, writer)

            End Using
        Next


    End Sub
    'make the flow water pressure file and CS boundary condition file
    Public Sub recordFlowStages(ByVal a As String)
        Dim name As String = a & "FlowStages.in"
        'record the confined solutions for each flow stage
        Using writer As New StreamWriter(name)

            ' The first line is the first wall's GroundWater.Height times GeneralInfo.v, the same
            ' product recordflowstageHydrostatic multiplies head differences by. It needs at least
            ' one design section that has at least one wall.
            writer.WriteLine("CustomRidgidBase " & CStr(Project.DesignSections(0).Walls(0).GroundWater.Height * Project.GeneralInfo.v))
            'for the first stage which is the initial water level you do not have any hydraulic gates which are open see subroutine for more details
            writer.WriteLine("# Utility Stage " & CStr(0))
            ' Stage 0 is written once as the initial block. The loop then runs Nstages+1 more
            ' times, from 0 to Nstages inclusive, and each header shows i + 1 while
            ' recordflowstage receives i.
            recordflowstage(a, 0, writer)

            For i = 0 To Nstages


                writer.WriteLine("# Utility Stage " & CStr(i + 1))
                recordflowstage(a, i, writer)


            Next

        End Using

    End Sub

    ''' <summary>
    ''' Same layout as recordFlowStages, but it has no separate initial block, and each header
    ''' number equals the stage index passed on.
    ''' </summary>
    Public Sub recordFlowStagesNOGF_local(ByVal a As String)
        Dim name As String = a & "FlowStagesNOGF.in"
        'record the confined solutions for each flow stage

        Using writer As New StreamWriter(name)

            ' _pendingValue takes the place of the water-height product as the first line.
            writer.WriteLine("CustomRidgidBase " & CStr(_pendingValue))

            For i = 0 To Nstages


                writer.WriteLine("# Utility Stage " & CStr(i))
                recordflowstage(a, i, writer)


            Next

        End Using

    End Sub
    ''' <summary>
    ''' Chooses how one stage's water-pressure block is written. Each branch writes into the
    ''' caller's open writer and leaves it open for the next stage.
    ''' </summary>
    Public Sub recordflowstage(ByRef a As String, ByRef b As Integer, ByRef c As StreamWriter)
        ' In transient mode every stage becomes a single "0" line whatever its WaterAnalysis
        ' value.
        If _isTransient = True Then
            c.WriteLine("0")
            Exit Sub
        End If
        ' WaterAnalysis 0 gives hydrostatic pressures at the Gauss points of active tetrahedra,
        ' and 1 gives the steady confined boundary listing. Any other value writes the same "0"
        ' line as transient mode.
        If Project.StageProperties(b).WaterAnalysis = 0 Then
            recordflowstageHydrostatic(a, b, c)

        ElseIf Project.StageProperties(b).WaterAnalysis = 1 Then
            Call recordflowstageSteadyConfined(a, b, c)
        Else
            c.WriteLine("0")
        End If

    End Sub

End Class
