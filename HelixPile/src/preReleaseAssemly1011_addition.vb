''' <summary>
''' Links shells and extruded volumes to soil meshes, or shells to volumes, as index-aligned node
''' pairs, then turns the pairs into three-DOF elastic springs and writes per-stage text lines.
''' ConnectionShellToSoil and connectionVolumeToSoil first gather soil nodes with
''' locateSoilInterface. Their CreateInterface then matches those nodes to coincident structure
''' nodes. ConnectionShellToVolume does both steps in createInterface. Each class then calls
''' createELements, which numbers new springs from a shared ByRef counter. record and recordStage
''' later walk the paired lists by their common index.
''' </summary>
Public Class ConnectionShellToSoil
    Public shellTag As String
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_spring As Integer = 1
    Public Const connectionType_Rinterface As Integer = 2
    ''' <summary>
    ''' Holds the soil nodes found on the shell. For Rinterface these are the group's first-side
    ''' nodes, and ContactN2 holds the second-side node at the same index.
    ''' </summary>
    Public ContactN1 As New List(Of FEnode3D)
    Public springElements As New List(Of FEspring3DOFelastic3D)

    Public InterfaceRegionName As String
    Public ContactN2 As New List(Of FEnode3D)
    Public springElementsN1 As New List(Of FEspring3DOFelastic3D)
    Public springElementsN2 As New List(Of FEspring3DOFelastic3D)
    ''' <summary>
    ''' Receives the shell slab nodes that coincide with ContactN1 entries, in the same order.
    ''' </summary>
    Dim ContactSoil As New List(Of FEnode3D)
    Public connectionType As Integer
    Public Sub New(ByRef shelltag As String, ByRef connectionType As Integer)
        Me.shellTag = shelltag
        Me.connectionType = connectionType
    End Sub
    ''' <summary>
    ''' Must run before CreateInterface, which only pairs nodes gathered here. Rinterface reads
    ''' nodes from the group tagged InterfaceRegionName, while the other types scan soilnodes.
    ''' </summary>
    Public Sub locateSoilInterface(ByRef shell As FEslab3D, ByRef soilnodes As List(Of FEnode3D), ByRef interfacegroups As List(Of InterfaceGroupFE3D))
        If connectionType = connectionType_Rinterface Then
            locateSoilInterface_doubleSide(shell, getInterfaceGroup(interfacegroups))
        Else
            locateSoilInterface_SingleSide(shell, soilnodes)
        End If
    End Sub
    ''' <summary>
    ''' Returns the first group whose tag equals InterfaceRegionName. When none matches, a message
    ''' box is shown and the function ends without a Return, so the caller receives Nothing.
    ''' </summary>
    Public Function getInterfaceGroup(ByRef interfacegroups As List(Of InterfaceGroupFE3D)) As InterfaceGroupFE3D
        For i As Integer = 0 To interfacegroups.Count - 1
            If interfacegroups(i).tag = InterfaceRegionName Then
                Return interfacegroups(i)
            End If
        Next
        MsgBox("could not locate interface with Tag = " & InterfaceRegionName & ", from the interfaces groups ")
    End Function
    ''' <summary>
    ''' Copies soilnodesN2 at the same index as each accepted soilnodesN1 node, so the group's two
    ''' lists are taken as aligned pairs. A node is kept only if it is both in the wall plane and
    ''' within the perimeter.
    ''' </summary>
    Public Sub locateSoilInterface_doubleSide(ByRef shell As FEslab3D, ByRef Interf3D As InterfaceGroupFE3D)
        For i As Integer = 0 To Interf3D.soilnodesN1.Count - 1
            If shell.WallPlane.IsInPlane(Interf3D.soilnodesN1(i).x, Interf3D.soilnodesN1(i).y, Interf3D.soilnodesN1(i).z) Then
                If shell.withinperimeter(Interf3D.soilnodesN1(i).x, Interf3D.soilnodesN1(i).y, Interf3D.soilnodesN1(i).z) Then
                    ContactN1.Add(Interf3D.soilnodesN1(i))
                    ContactN2.Add(Interf3D.soilnodesN2(i))
                End If
            End If
        Next
    End Sub
    Public Sub locateSoilInterface_SingleSide(ByRef shell As FEslab3D, ByRef soilnodes As List(Of FEnode3D))
        For i As Integer = 0 To soilnodes.Count - 1
            If shell.WallPlane.IsInPlane(soilnodes(i).x, soilnodes(i).y, soilnodes(i).z) Then
                If shell.withinperimeter(soilnodes(i).x, soilnodes(i).y, soilnodes(i).z) Then
                    ContactN1.Add(soilnodes(i))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Matching uses exact coordinate equality, so a slab node must carry identical x, y and z
    ''' values. Exit For keeps the first match for each contact node.
    ''' </summary>
    Public Sub CreateInterface(ByRef shell As FEslab3D, ByRef eleid As Integer)
        For i As Integer = 0 To ContactN1.Count - 1
            For j As Integer = 0 To shell.slabNodes.Count - 1
                If ContactN1(i).x = shell.slabNodes(j).x Then
                    If ContactN1(i).y = shell.slabNodes(j).y Then
                        If ContactN1(i).z = shell.slabNodes(j).z Then
                            ' createELements pairs ContactN1(i) with ContactSoil(i). The two line
                            ' up only if every earlier contact node found its slab node.
                            ContactSoil.Add(shell.slabNodes(j))
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Rinterface gets two springs per matched node, spring gets one and rigid gets none. Every
    ''' spring passes 3161 for all three stiffness arguments.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If connectionType = connectionType_Rinterface Then
            createELements_Rint(eleid)
        Else
            If connectionType = connectionType_spring Then
                For i As Integer = 0 To ContactSoil.Count - 1
                    springElements.Add(New FEspring3DOFelastic3D(eleid + 1, ContactN1(i), ContactSoil(i), 3161, 3161, 3161))
                    eleid = eleid + 1
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' All first-side springs are numbered before any second-side spring. With eleid = 20 and two
    ''' matches, springElementsN1 gets ids 21 and 22, springElementsN2 gets 23 and 24, and eleid
    ''' ends at 24. Both springs at an index share the same ContactSoil node.
    ''' </summary>
    Public Sub createELements_Rint(ByRef eleid As Integer)
        For i As Integer = 0 To ContactSoil.Count - 1
            springElementsN1.Add(New FEspring3DOFelastic3D(eleid + 1, ContactN1(i), ContactSoil(i), 3161, 3161, 3161))
            eleid = eleid + 1
        Next
        For i As Integer = 0 To ContactSoil.Count - 1
            springElementsN2.Add(New FEspring3DOFelastic3D(eleid + 1, ContactN2(i), ContactSoil(i), 3161, 3161, 3161))
            eleid = eleid + 1
        Next
    End Sub
    ''' <summary>
    ''' Rigid connections own no elements, so they write nothing here.
    ''' </summary>
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        If connectionType = connectionType_spring Then
            For i As Integer = 0 To springElements.Count - 1
                springElements(i).record(outputfile)
            Next
        ElseIf connectionType = connectionType_Rinterface Then
            For i As Integer = 0 To springElementsN1.Count - 1
                springElementsN1(i).record(outputfile)
            Next
            For i As Integer = 0 To springElementsN2.Count - 1
                springElementsN2(i).record(outputfile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' With Active set, each rigid pair gets a node-pair line, and springs are listed only where a
    ''' node of their pair is inactive at stg. Rinterface checks each side separately, so one
    ''' contact may list its N1 spring, its N2 spring or both. Without Active, every spring id is
    ''' listed. Unlike ConnectionShellToShell.recordStage, stg comes second here.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef Active As Boolean)
        If Active Then
            For i As Integer = 0 To ContactN1.Count - 1
                If connectionType = connectionType_rigid Then
                    outputfile.WriteLine("spring 1 node i=" + ContactN1(i).id.ToString + " j=" + ContactSoil(i).id.ToString)
                End If
            Next
            If connectionType = connectionType_spring Then
                For i As Integer = 0 To ContactN1.Count - 1
                    If ContactN1(i).Active(stg) = False Or ContactSoil(i).Active(stg) = False Then
                        outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                    End If
                Next
            ElseIf connectionType = connectionType_Rinterface Then
                For i As Integer = 0 To ContactN1.Count - 1
                    If ContactN1(i).Active(stg) = False Or ContactSoil(i).Active(stg) = False Then outputfile.WriteLine("element spring6DOFElastic " + springElementsN1(i).eleid.ToString)
                    If ContactN2(i).Active(stg) = False Or ContactSoil(i).Active(stg) = False Then outputfile.WriteLine("element spring6DOFElastic " + springElementsN2(i).eleid.ToString)
                Next
            End If
        Else
            If connectionType = connectionType_spring Then
                For i As Integer = 0 To springElements.Count - 1
                    outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                Next
            ElseIf connectionType = connectionType_Rinterface Then
                For i As Integer = 0 To springElementsN1.Count - 1
                    outputfile.WriteLine("element spring6DOFElastic " + springElementsN1(i).eleid.ToString)
                Next
                For i As Integer = 0 To springElementsN2.Count - 1
                    outputfile.WriteLine("element spring6DOFElastic " + springElementsN2(i).eleid.ToString)
                Next
            End If
        End If
    End Sub
End Class
''' <summary>
''' Links shell slab nodes to coincident nodes of an extruded volume. Stiffnesses are set only by
''' the five-value constructor.
''' </summary>
Public Class ConnectionShellToVolume
    Public shellTag As String
    Public volumeTag As String
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_spring As Integer = 1

    Dim connectionType As Integer
    Dim stiffnessX, stiffnessY, stiffnessZ As Double
    Dim ContactShell As New List(Of FEnode3D)
    Dim ContactSoil As New List(Of FEnode3D)
    Dim springElements As New List(Of FEspring3DOFelastic3D)
    Public Sub New(ByRef shelltag As String, ByRef volumeTag As String, ByRef connectionType As Integer)
        Me.shellTag = shelltag
        Me.volumeTag = volumeTag
        Me.connectionType = connectionType
    End Sub
    Public Sub New(ByRef shelltag As String, ByRef VolumeTag As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double)
        Me.shellTag = shelltag
        Me.volumeTag = VolumeTag
        Me.connectionType = connectionType_spring
        Me.stiffnessX = kx
        Me.stiffnessY = ky
        Me.stiffnessZ = kz
    End Sub

    ''' <summary>
    ''' Only shell nodes accepted by pointInVolume are searched against the volume nodes. A match
    ''' needs all three coordinates within 0.00001, and the first match ends the search. The paired
    ''' lists grow together, then springs are built at once.
    ''' </summary>
    Public Sub createInterface(ByRef shell As FEslab3D, ByRef volume As FEgenericExtrudedVolume3D, ByRef eleid As Integer)
        For i As Integer = 0 To shell.slabNodes.Count - 1
            If volume.pointInVolume(shell.slabNodes(i).x, shell.slabNodes(i).y, shell.slabNodes(i).z) Then
                For j As Integer = 0 To volume.volumeNodes.Count - 1
                    If Math.Abs(volume.volumeNodes(j).x - shell.slabNodes(i).x) <= 0.00001 Then
                        If Math.Abs(volume.volumeNodes(j).y - shell.slabNodes(i).y) <= 0.00001 Then
                            If Math.Abs(volume.volumeNodes(j).z - shell.slabNodes(i).z) <= 0.00001 Then
                                ContactSoil.Add(volume.volumeNodes(j))
                                ContactShell.Add(shell.slabNodes(i))
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Ids run from eleid + 1 upward, and eleid is left at the last id issued.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If connectionType = connectionType_spring Then
            For i As Integer = 0 To ContactShell.Count - 1
                springElements.Add(New FEspring3DOFelastic3D(eleid + 1, ContactShell(i), ContactSoil(i), stiffnessX, stiffnessY, stiffnessZ))
                eleid = eleid + 1
            Next
        End If
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        If connectionType = connectionType_spring Then
            For i As Integer = 0 To springElements.Count - 1
                springElements(i).record(outputfile)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Follows the same stage rule as ConnectionShellToShell.recordStage, with stg passed ByVal and
    ''' first.
    ''' </summary>
    Public Sub recordStage(ByVal stg As Integer, ByRef outputfile As IO.StreamWriter, ByRef active As Boolean)
        If active Then
            For i As Integer = 0 To ContactShell.Count - 1
                If connectionType = connectionType_rigid Then
                    outputfile.WriteLine("spring 1 node i=" + ContactShell(i).id.ToString + " j=" + ContactSoil(i).id.ToString)
                ElseIf connectionType = connectionType_spring Then
                    If ContactShell(i).Active(stg) = False Or ContactSoil(i).Active(stg) = False Then
                        outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                    End If
                End If
            Next
        Else
            If connectionType = connectionType_spring Then
                For i As Integer = 0 To springElements.Count - 1
                    outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                Next
            End If
        End If

    End Sub
End Class
''' <summary>
''' Links soil nodes on an extruded volume's surface to the volume's own nodes with three-DOF
''' springs.
''' </summary>
Public Class connectionVolumeToSoil
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_spring As Integer = 1
    Dim connectionType As Integer
    Public volumeTag As String
    Dim ContactVolume As New List(Of FEnode3D)
    Public ContactSoil As New List(Of FEnode3D)
    Public springElements As New List(Of FEspring3DOFelastic3D)
    Public Sub New(ByRef volumeTag As String, ByRef connectionType As Integer)
        Me.volumeTag = volumeTag
        Me.connectionType = connectionType
    End Sub
    ''' <summary>
    ''' pointOnSurface is checked only for soil nodes that pass InMinMaxBox.
    ''' </summary>
    Public Sub locateSoilInterface(ByRef volume As FEgenericExtrudedVolume3D, ByRef soilnodes As List(Of FEnode3D))
        For i As Integer = 0 To soilnodes.Count - 1
            If volume.InMinMaxBox(soilnodes(i).x, soilnodes(i).y, soilnodes(i).z) Then
                If volume.pointOnSurface(soilnodes(i).x, soilnodes(i).y, soilnodes(i).z) Then
                    ContactSoil.Add(soilnodes(i))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Exact coordinate equality decides a match, and ContactVolume(i) stays paired with
    ''' ContactSoil(i) only while every soil node finds one.
    ''' </summary>
    Public Sub CreateInterface(ByRef volume As FEgenericExtrudedVolume3D, ByRef eleid As Integer)
        For i As Integer = 0 To ContactSoil.Count - 1
            For j As Integer = 0 To volume.volumeNodes.Count - 1
                If ContactSoil(i).x = volume.volumeNodes(j).x Then
                    If ContactSoil(i).y = volume.volumeNodes(j).y Then
                        If ContactSoil(i).z = volume.volumeNodes(j).z Then
                            ContactVolume.Add(volume.volumeNodes(j))
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Springs are built for each matched node whatever connectionType is, each passing 3161 for
    ''' all three stiffnesses. With eleid = 5 and two matches, the ids are 6 and 7.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        For i As Integer = 0 To ContactVolume.Count - 1
            springElements.Add(New FEspring3DOFelastic3D(eleid + 1, ContactSoil(i), ContactVolume(i), 3161, 3161, 3161))
            eleid = eleid + 1
        Next
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' The literal 1 equals connectionType_spring, so only spring connections write element
        ' records.
        If connectionType = 1 Then
            For i As Integer = 0 To springElements.Count - 1
                springElements(i).record(outputfile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' With Active set, type 0 pairs always get a node-pair line. Type 1 springs are listed only
    ''' when the soil node is inactive at stg, and the volume node is not checked. Without Active,
    ''' every spring id is listed whatever the type.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef Active As Boolean)
        If Active Then
            For i As Integer = 0 To ContactSoil.Count - 1
                If connectionType = 0 Then
                    outputfile.WriteLine("spring 1 node i=" + ContactSoil(i).id.ToString + " j=" + ContactVolume(i).id.ToString)
                ElseIf connectionType = 1 Then
                    If ContactSoil(i).Active(stg) = False Then
                        outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                    End If
                End If
            Next
        Else
            For i As Integer = 0 To springElements.Count - 1
                outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
            Next
        End If
    End Sub

End Class
