Imports System.IO

Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Fills the colour-bar outputs from a single result source. It checks them in order: the
    ''' selected soil node, then the shell result for the active layer, then the active beam stage.
    ''' When all three are -1, only noResults is set, and every other ByRef output keeps whatever
    ''' the caller passed in. colorMode is never assigned here. Soil and shell ranges can be widened
    ''' to the global maxima, but beam ranges cannot.
    ''' </summary>
    Public Sub getColorBarVars(ByRef colorMode As Integer, ByRef description As String, ByRef minValue As Double, ByRef maxValue As Double, ByRef invertScale As Boolean, ByRef noResults As Boolean)
        ' Maps the active layer to a shell result index; -1 means the layer has no shell result to
        ' show.
        Dim shellIndex As Integer = DeepfndTodEEPEXslabresults(UnitConversions.ActiveLayer)
        If UnitConversions.SelectedNode = -1 And shellIndex = -1 And ActiveBeamStage = -1 Then
            noResults = BinaryResources.GetInt(1)
        Else
            If UnitConversions.SelectedNode > -1 Then
                ' Compares magnitudes only. For example, Dzmax=5 and Dzmin=-2 give Not(5<=2)=True,
                ' which is then tested against a resource value before invertScale is touched.
                If UnitConversions.SelectedNode = BinaryResources.GetInt(19) And (Not (Math.Abs(SoilResults.Dzmax) <= Math.Abs(SoilResults.Dzmin))) = BinaryResources.GetInt(1) Then
                    invertScale = BinaryResources.GetInt(0)
                End If

                ' invertScale is only ever set here and never reset, so for any other node the
                ' caller's incoming value stays as it was.
                If UnitConversions.SelectedNode = BinaryResources.GetInt(1) Or UnitConversions.SelectedNode = BinaryResources.GetInt(0) Or UnitConversions.SelectedNode = BinaryResources.GetInt(3) Then
                    invertScale = BinaryResources.GetInt(0)
                End If

                noResults = BinaryResources.GetInt(0)
                maxValue = SoilResults.getmaxValue(UnitConversions.SelectedNode)
                minValue = SoilResults.getminValue(UnitConversions.SelectedNode)
                ' Widens the current stage range to cover all stages. For example, a stage range
                ' of -3..10 with global values -1..12 becomes -3..12, because each bound takes the
                ' more extreme of the two.
                If Project.ModelProperties.ViewMaxScalesAllStages Then
                    Dim maxAll As Object = Project.FeModel.GlobalMaxima.getmaxSoilValue(UnitConversions.SelectedNode)
                    Dim minAll As Object = Project.FeModel.GlobalMaxima.getminSoilValue(UnitConversions.SelectedNode)
                    ' Both global values must exist. If either is Nothing, the range for the
                    ' current stage alone is kept.
                    If maxAll IsNot Nothing And minAll IsNot Nothing Then
                        maxValue = Math.Max(CDbl(maxAll), maxValue)
                        minValue = Math.Min(CDbl(minAll), minValue)
                    End If
                End If

                description = SoilResults.getDesctiption(UnitConversions.SelectedNode, Project)
            ElseIf shellIndex > -1 Then
                noResults = BinaryResources.GetInt(0)
                maxValue = ShellResults.getmaxValue(shellIndex)
                minValue = ShellResults.getminValue(shellIndex)
                If Project.ModelProperties.ViewMaxScalesAllStages Then
                    Dim maxAll As Object = Project.FeModel.GlobalMaxima.getmaxValueShell(shellIndex)
                    Dim minAll As Object = Project.FeModel.GlobalMaxima.getminValueShell(shellIndex)
                    If maxAll IsNot Nothing And minAll IsNot Nothing Then
                        maxValue = Math.Max(CDbl(maxAll), maxValue)
                        minValue = Math.Min(CDbl(minAll), minValue)
                    End If
                End If
                description = ShellResults.getDesctiption(shellIndex, Project)
            ElseIf ActiveBeamStage > -1 Then
                noResults = BinaryResources.GetInt(0)
                maxValue = BeamResults.getmaxValue(ActiveBeamStage)
                minValue = BeamResults.getminValue(ActiveBeamStage)
                description = BeamResults.getDesctiption(ActiveBeamStage, Project)
            End If
        End If
    End Sub




    ''' <summary>
    ''' Uses the same soil range rule as the colour bar, but for an explicit index. A negative index
    ''' leaves both outputs untouched.
    ''' </summary>
    Public Sub getSoilResultsMinMax(ByRef maxValue As Double, ByRef minValue As Double, ByRef index As Integer)
        If index > -1 Then
            maxValue = SoilResults.getmaxValue(index)
            minValue = SoilResults.getminValue(index)
            If Project.ModelProperties.ViewMaxScalesAllStages Then
                Dim maxAll As Object = Project.FeModel.GlobalMaxima.getmaxSoilValue(index)
                Dim minAll As Object = Project.FeModel.GlobalMaxima.getminSoilValue(index)
                If maxAll IsNot Nothing And minAll IsNot Nothing Then
                    maxValue = Math.Max(CDbl(maxAll), maxValue)
                    minValue = Math.Min(CDbl(minAll), minValue)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shell variant that reads stage values from the coordinator passed in rather than from
    ''' ShellResults. The global maxima are still looked up on the project by the same index. With
    ''' no Project, the stage-only range is returned.
    ''' </summary>
    Public Sub GetShellResultsMinMax(ByRef coord As shellResultsCoordinator, ByRef max As Double, ByRef min As Double, ByRef index As Integer)
        If index > -1 Then
            max = coord.getmaxValue(index)
            min = coord.getminValue(index)
            If Not IsNothing(Project) Then
                If Project.ModelProperties.ViewMaxScalesAllStages Then
                    Dim maxAll As Object = Project.FeModel.GlobalMaxima.getmaxValueShell(index)
                    Dim minAll As Object = Project.FeModel.GlobalMaxima.getminValueShell(index)
                    If maxAll IsNot Nothing And minAll IsNot Nothing Then
                        max = Math.Max(CDbl(maxAll), max)
                        min = Math.Min(CDbl(minAll), min)
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub RenderAdditionalInfoTopLeft(ByRef index As Integer, ByRef x As Double, ByRef y As Double)
    End Sub

    ''' <summary>
    ''' Exports the model as a set of text files. model_file is used as a folder prefix: each record
    ''' method appends its own file name to it. CreateDeleteDirectory runs first so the output
    ''' folders are fresh before any writer opens a file. Each later call overwrites only its own
    ''' file.
    ''' </summary>
    Public Sub RecordModel()
        ' files to be recorded
        Dim model_file = UnitConversions.ColumnHeaderText & "\Models\" & DSindex & "\model.fex"
        CreateDeleteDirectory()
        recordNodes(model_file)
        recordElements(model_file)
        exportConstraints(model_file)
        recordMaterials(model_file)
        recordUniaxialMaterials(model_file)
        recordSections(model_file)
        ' IsEnabled chooses which pair of writers produces the stage and flow-stage files; the two
        ' branches write exclusive alternatives.
        If IsEnabled Then
            recordStagesNOGF_local(model_file)
            recordFlowStagesNOGF_local(model_file)
        Else
            recordStages(model_file)
            recordFlowStages(model_file)
        End If
        recordTimeHistories(model_file)

    End Sub
    ''' <summary>
    ''' Each folder is emptied by deleting it with all its contents and then recreating it, or
    ''' simply created if it is missing. Files left from an earlier export, including earlier
    ''' results, are therefore lost on every call.
    ''' </summary>
    Public Sub CreateDeleteDirectory()
        Dim modeldir As String = UnitConversions.ColumnHeaderText & "\Models\" & DSindex & TextDecoder.Decode("", 62501)

        If My.Computer.FileSystem.DirectoryExists(modeldir) Then
            My.Computer.FileSystem.DeleteDirectory(modeldir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.CreateDirectory(modeldir)
        Else
            My.Computer.FileSystem.CreateDirectory(modeldir)
        End If

        Dim modelresultsdir As String = UnitConversions.ColumnHeaderText & "\Models\" & DSindex & "\results"

        If My.Computer.FileSystem.DirectoryExists(modelresultsdir) Then
            My.Computer.FileSystem.DeleteDirectory(modelresultsdir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.CreateDirectory(modelresultsdir)
        Else
            My.Computer.FileSystem.CreateDirectory(modelresultsdir)

        End If



    End Sub
    ''' <summary>
    ''' Writes one line per node: id, x, y, z and Ndof, separated by spaces. The loop bounds come
    ''' from resource values around Nodes.Count, so the item range depends on them.
    ''' </summary>
    Public Sub recordNodes(ByVal path)
        Dim file As String
        Dim index As Integer
        file = path & "\node.tcl"

        ' StreamWriter replaces any existing file, and Using closes it even if a write throws.
        Using destination As StreamWriter = New StreamWriter(file)

            For index = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)

                ' Doubles are turned into text by VB conversion, which follows the current
                ' culture's decimal separator.
                destination.WriteLine(Nodes(index).id & " " & Nodes(index).x & " " & Nodes(index).y & " " & Nodes(index).z & " " & Nodes(index).Ndof)

            Next

        End Using

    End Sub

    ''' <summary>
    ''' Each uniaxial material writes its own lines through record into the shared writer, so the
    ''' file layout is set by those objects.
    ''' </summary>
    Public Sub recordUniaxialMaterials(ByVal path)
        Dim file As String
        Dim index As Integer
        file = path & "\uniaxmat.tcl"

        Using destination As StreamWriter = New StreamWriter(file)

            For index = BinaryResources.GetInt(1) To UniaxialMaterials.Count - BinaryResources.GetInt(0)

                UniaxialMaterials(index).record(destination)

            Next

        End Using

    End Sub

    ''' <summary>
    ''' Each fiber section serialises itself into the same writer, in collection order.
    ''' </summary>
    Public Sub recordSections(ByVal path)
        Dim file As String
        Dim index As Integer
        file = path & "\fibersection.tcl"

        Using destination As StreamWriter = New StreamWriter(file)

            For index = BinaryResources.GetInt(1) To FiberSections.Count - BinaryResources.GetInt(0)

                FiberSections(index).record(destination)

            Next

        End Using

    End Sub


    ''' <summary>
    ''' Writes all materials into a single file in two passes. The first pass writes one material
    ''' per sleeve, using index both as the sleeve position and as the tag argument. The second pass
    ''' writes the concrete entries, whose tags continue after the sleeve tags.
    ''' </summary>
    Public Sub recordMaterials(ByVal path)
        Dim file As String
        Dim index As Integer
        file = path & "\materials.tcl"

        Using destination As StreamWriter = New StreamWriter(file)

            For index = BinaryResources.GetInt(0) To Project.Sleeves.Count - BinaryResources.GetInt(0)

                ' The per-sleeve flag decides whether a user-defined material or one derived from
                ' the simplified analysis is written.
                If Project.Sleeves(index).userDefinedFEMmodel Then
                    userDefinedMaterials(index, index, destination)
                Else
                    simplifiedAnalysisCorellatedMaterials(index, index, destination)
                End If

            Next

            For index = BinaryResources.GetInt(1) To Project.Concrete.GetUpperBound(BinaryResources.GetInt(1))
                ' Offsets concrete tags past the sleeve tags. For example, with 3 sleeves,
                ' concrete index 2 gets tag 5.
                Dim code As Integer = Project.Sleeves.Count + index
                ' The unit system decides how the modulus is scaled: it is either divided by
                ' GeneralInfo.x raised to a resource exponent, or multiplied by GeneralInfo.s.
                If Project.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                    ' E is read from CountryLookup.Project3D.Concrete, but v comes from
                    ' Project.Concrete at the same index. Both collections therefore need matching
                    ' order and length.
                    Dim fcm As Double = CountryLookup.Project3D.Concrete(index).E / Math.Pow(Project.GeneralInfo.x, BinaryResources.GetDouble(11))
                    ' The same scaled value fills all three modulus fields of the line. The
                    ' remaining fields come from the resource values and the fixed trailing
                    ' literal.
                    destination.WriteLine("nDMaterial ElasticIsotropic " & code & " " & fcm & " " & fcm & " " & fcm & " " & BinaryResources.GetInt(1) & " " & BinaryResources.GetInt(0) & " " & Project.Concrete(index).v _
                    & " " & BinaryResources.GetInt(3435) & " " & BinaryResources.GetDouble(16) & " " & BinaryResources.GetDouble(16) & " " & BinaryResources.GetDouble(247) & " 2400")
                Else
                    Dim fcm As Double = CountryLookup.Project3D.Concrete(index).E * Project.GeneralInfo.s
                    destination.WriteLine("nDMaterial ElasticIsotropic " & code & " " & fcm & " " & fcm & " " & fcm & " " & BinaryResources.GetInt(1) & " " & BinaryResources.GetInt(0) & " " & Project.Concrete(index).v _
                    & " " & BinaryResources.GetInt(3435) & " " & BinaryResources.GetDouble(16) & " " & BinaryResources.GetDouble(16) & " " & BinaryResources.GetDouble(247) & " 2400")
                End If

            Next

        End Using

    End Sub

End Class
