Partial Public Class Bent

    Public Overridable Sub PierSurfaceFoundationElastic(DeepEx As Object, NumberOfLayers As Object, LayerThickness As Object)
        Call InitializeMaterials(DeepEx, NumberOfLayers)
        Call InitializeNodes(DeepEx, LayerThickness, NumberOfLayers)
        Call InitializeElement(DeepEx, LayerThickness, NumberOfLayers)
        Call InitializeMaterialsStates(DeepEx)
    End Sub

    ' The soil under the pier's surface foundation (PierSurfaceFoundationElastic): a column of NumberOfLayers elastic
    ' quads of LayerThickness each below the pier's foot, their materials read from the boring's layers (DeepEx).
    Public SoilMaterials As New List(Of ndElastic)
    Public SoilNodes As New List(Of NodeLORNETIA)
    Public SoilElements As New List(Of QuadElement)

    ' One elastic material for each of the boring's first NumberOfLayers layers.
    Public Sub InitializeMaterials(DeepEx As SoilBoring, NumberOfLayers As Integer)
        SoilMaterials.Clear()
        For i = 0 To Math.Min(NumberOfLayers, DeepEx.Layers.Count) - 1
            With DeepEx.Layers(i)
                SoilMaterials.Add(New ndElastic(i + 1, .ElasticModulus, .PoissonRatio, .Density))
            End With
        Next
    End Sub

    ' Two nodes per level, one LayerThickness apart sideways, from the pier's foot down NumberOfLayers levels;
    ' their ids follow the pier's nodes.
    Public Sub InitializeNodes(DeepEx As SoilBoring, LayerThickness As Double, NumberOfLayers As Integer)
        SoilNodes.Clear()
        Dim nodeid As Integer = If(Nodes.Count > 0, Nodes(Nodes.Count - 1).id + 1, 1)
        Dim zfoot As Double = startpoint.Z - Length
        For j = 0 To NumberOfLayers
            SoilNodes.Add(New NodeLORNETIA(nodeid, startpoint.X - LayerThickness / 2, startpoint.Y, zfoot - j * LayerThickness))
            SoilNodes.Add(New NodeLORNETIA(nodeid + 1, startpoint.X + LayerThickness / 2, startpoint.Y, zfoot - j * LayerThickness))
            nodeid += 2
        Next
    End Sub

    ' One quad per level (nodes counter-clockwise), with the material of the boring layer that holds its mid-depth
    ' (Zf, the depth of a layer's bottom); below the last layer the last one's.
    Public Sub InitializeElement(DeepEx As SoilBoring, LayerThickness As Double, NumberOfLayers As Integer)
        SoilElements.Clear()
        If SoilMaterials.Count = 0 Then Exit Sub
        Dim eleid As Integer = Elements.Count + 1
        For j = 0 To NumberOfLayers - 1
            Dim depth As Double = (j + 0.5) * LayerThickness
            Dim k As Integer = 0
            Do While k < SoilMaterials.Count - 1 AndAlso Math.Abs(DeepEx.Layers(k).Zf) < depth
                k += 1
            Loop
            SoilElements.Add(New QuadElement(eleid + j, SoilNodes(2 * j + 2).id, SoilNodes(2 * j + 3).id, SoilNodes(2 * j + 1).id, SoilNodes(2 * j).id, SoilMaterials(k).id))
        Next
    End Sub

    ' Clears the states read back from an analysis (stresses and strains at the pier's top and foot, their history
    ' and statistics) before a new one.
    Public Sub InitializeMaterialsStates(DeepEx As SoilBoring)
        ReDim TopStresses(2)
        ReDim TopStrains(2)
        ReDim BottomStresses(2)
        ReDim BottomStrains(2)
        StrainHistory.Clear()
        _Initializeoutputs()
    End Sub
    Public Overridable Sub loadResults(url, analysisID)
        _Initializeoutputs()
        Call ImportDisplacementsPierElastic(url, analysisID)
        Call ImportElementStatesPierElastic(url, analysisID)

    End Sub

    Public Overridable Sub _Initializeoutputs()
        PierTopStStrain.InitializeMe()
        PierTopConStrain.InitializeMe()
        PierBottomStStrain.InitializeMe()
        PierBottomConStrain.InitializeMe()
    End Sub

    Public Overridable Sub ImportDisplacementsPierElastic(url As Object, analysisID As Object)
        Call importDisplacementsBent(url, analysisID)
        'Find response at the pile head per step
        If MonolithicConnection = False Then

            _Initializeoutputs()
        End If
    End Sub

    Public Overridable Sub importElementStatesPierElastic(url, analysisID)
        'find the critical limit state values for every pier
        If Me.fixedFoundation = True Then
            'I can assume that the starting limit state values for the top are zero
            'Define the results for this pile
            Dim Filepath As String = url + "\PierStates" & analysisID & "pier" & Me.id & ".txt"
            'open the circuit to the stream file
            Dim Reader As New IO.StreamReader(Filepath)
            'define the container for the line
            Dim currentline() As String
            'run the loop to take all the values from the text file
            Dim StCons() As String = {"0", "1"}
            Dim numberOfStesses As Integer = 2 * StCons.Count
            Dim p As Integer = 1
            Dim pT As Integer = 0
            Dim pC As Integer = 0

            Call Me.PierTopStStrain.InitializeMe()
            Call Me.PierTopConStrain.InitializeMe()
            Call Me.PierBottomStStrain.InitializeMe()
            Call Me.PierBottomConStrain.InitializeMe()

            While Not Reader.EndOfStream
                ReDim TopStresses(2)
                ReDim TopStrains(2)
                ReDim BottomStresses(2)
                ReDim BottomStrains(2)
                currentline = Reader.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)

                'Retrieval of the results concerning the Steel Fibers First
                For nS As Integer = 0 To StCons.Count - 1
                    TopStresses(nS) = currentline(numberOfStesses * 0 + nS * 2)
                    TopStrains(nS) = currentline(numberOfStesses * 0 + nS * 2 + 1)

                    BottomStresses(nS) = currentline(numberOfStesses * 1 + nS * 2)
                    BottomStrains(nS) = currentline(numberOfStesses * 1 + nS * 2 + 1)


                    'In the case that we are looking for the steel fibers store the value
                    'in the corresponding storage of the pier limit state
                    Me.PierTopStStrain.Data.Add(TopStrains(nS))
                    Me.PierTopStStrain.n += 1

                    Me.PierBottomStStrain.Data.Add(BottomStrains(nS))
                    Me.PierBottomStStrain.n += 1

                    'In the case that we have concrete perform similar algorithm
                    'In the case that we are looking for the steel fibers store the value
                    'in the corresponding storage of the pier limit state
                    Me.PierTopConStrain.Data.Add(TopStrains(nS))
                    Me.PierTopConStrain.n += 1

                    Me.PierBottomConStrain.Data.Add(BottomStrains(nS))
                    Me.PierBottomConStrain.n += 1

                Next
                p += 1
                If (p >= ((Nodes.Count + 1) / 2) - 1) Then
                    Exit While
                End If
            End While
            'close the circuit
            Reader.Close()

        End If

    End Sub

    Public Overridable Sub GetMaterialStateParameters(url As Object, analysisID As Object, hc As Object)
        Call getElementStatesPier(url, analysisID, hc)
    End Sub

    Public Overridable Sub getElementStatesPier(url, analysisID, hc)
        'find the critical limit state values for every pier
        If Me.fixedFoundation = True Then
            'I can assume that the starting limit state values for the top are zero
            'Define the results for this pile
            Dim Filepath As String = url + "\PierStates" & analysisID & "pier" & Me.id & ".txt"
            'open the circuit to the stream file
            Dim Reader As New IO.StreamReader(Filepath)
            'define the container for the line
            Dim currentline() As String
            'run the loop to take all the values from the text file
            Dim StCons() As String = {"0", "1"}
            Dim numberOfStesses As Integer = (2) * StCons.Count
            Dim p As Integer = 1
            Dim pT As Integer = 0
            Dim pC As Integer = 0


            While Not Reader.EndOfStream
                ReDim TopStresses(2)
                ReDim TopStrains(2)
                ReDim BottomStresses(2)
                ReDim BottomStrains(2)
                currentline = Reader.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)

                'Retrieval of the results concerning the Steel Fibers First
                For nS As Integer = 0 To StCons.Count - 1
                    TopStresses(nS) = currentline(numberOfStesses * 0 + nS * 2)
                    TopStrains(nS) = currentline(numberOfStesses * 0 + nS * 2 + 1)

                    BottomStresses(nS) = currentline(numberOfStesses * 1 + nS * 2)
                    BottomStrains(nS) = currentline(numberOfStesses * 1 + nS * 2 + 1)


                    'In the case that we are looking for the steel fibers store the value
                    'in the corresponding storage of the pier limit state
                    StrainHistory.Add(TopStrains(1))

                Next
                p += 1
                If (p >= ((Nodes.Count + 1) / hc) - 1) Then
                    Exit While
                End If
            End While
            'close the circuit
            Reader.Close()

        End If

    End Sub

End Class
