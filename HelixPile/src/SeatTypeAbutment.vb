' Models a seat-type abutment as two solver nodes and a deck connection, and produces its text for
' the analysis input file, its saved-file block and its drawings. The nodes come from
' generateNodes and are then written by export, which hands both nodes to
' AbutmentToDeckConnection; the recorder, save, load and draw methods also pass through to that
' connection. PerformOrderReduction runs three external programs in a shared directory and then
' reads their CSV output into the IFsM and IFsR lists. PrintLine calls write to file number 1,
' which the caller must already have open.
Imports System.IO

Public Class SeatTypeAbutment
    Public id As Integer
    Public position As pointLornetia
    Public AbutmentToDeckConnection As AbutmentDeckConnection
    ''' <summary>
    ''' PI / 3 * 3 evaluates to PI, the same value the ID constructor gives to ID 1.
    ''' </summary>
    Public dir As Double = Math.PI / 3 * 3
    ''' <summary>
    ''' The literal 0 converts to False; export tests this flag to decide whether to write the two
    ''' node lines.
    ''' </summary>
    Public ModelReductionCompleted As Boolean = 0
    Public Nodebase As New NodeLORNETIA(0, 0, 0, 0, 0, 0, 0, 0)
    Public NodeWall As New NodeLORNETIA(0, 0, 0, 0, 0, 0, 0, 0)
    Public H1 As Double
    Public H2 As Double
    Public H3 As Double
    Public w1 As Double
    Public w2 As Double
    Public w3 As Double
    Public L1 As Double
    Public L2 As Double
    Public slabL As Double
    Public SlabB As Double
    Public slabH As Double
    Public emH1 As Double
    Public emH2 As Double
    Public emW1t As Double
    Public emW1b As Double
    Public emW2t As Double
    Public emW2b As Double
    Public emL As Double
    Public rho As Double
    Public boring As New SoilBoring
    Public rigidbottom As Boolean
    ''' <summary>
    ''' IFsR and IFsM are filled by GenerateLPmodels and must already hold at least six
    ''' ImpedanceFunction entries each before it runs.
    ''' </summary>
    Public IFsR As New List(Of ImpedanceFunction)
    Public IFsM As New List(Of ImpedanceFunction)
    Public Graphics As GraphicsObjectIntLORNETIA
    ''' <summary>
    ''' Only sets the geometry and the soil layers, so id keeps its default of 0, dir stays PI and
    ''' position stays unset.
    ''' </summary>
    Public Sub New(layers, h1, h2, h3, w1, w2, w3, l1, l2, slabH, slabL, slabB, emh1, emh2, emw1t, emw1b, emw2t, emw2b, eml)
        boring.Layers = layers
        Me.H1 = h1
        Me.H2 = h2
        Me.H3 = h3
        Me.w1 = w1
        Me.w2 = w2
        Me.w3 = w3
        Me.L1 = l1
        Me.L2 = l2
        Me.slabH = slabH
        Me.SlabB = slabB
        Me.slabL = slabL
        Me.emH1 = emh1
        Me.emH2 = emh2
        Me.emW1t = emw1t
        Me.emW1b = emw1b
        Me.emW2t = emw2t
        Me.emW2b = emw2b
        Me.emL = eml
    End Sub
    Public Sub New(ID)
        Me.id = ID
        ' ID 0 faces -PI/3; any other ID keeps the default direction PI.
        If ID = 0 Then dir = -Math.PI / 3
        If ID = 1 Then dir = Math.PI / 3 * 3

    End Sub
    Public Sub modifyStartingPosition(startingposition As pointLornetia)
        ' Builds a new point from the coordinates and then copies the three rotations, which the
        ' constructor call does not take.
        position = New pointLornetia(startingposition.X, startingposition.Y, startingposition.Z, startingposition.Length)
        position.RotationX = startingposition.RotationX
        position.RotationY = startingposition.RotationY
        position.RotationZ = startingposition.RotationZ
    End Sub
    ''' <summary>
    ''' Only the deck connection is duplicated through its own copyMe; position and both nodes are
    ''' assigned as they are, and the dimensions and soil data are not carried over.
    ''' </summary>
    Function copyMe()
        Dim copy As SeatTypeAbutment
        copy = New SeatTypeAbutment(Me.id)
        copy.position = position
        copy.dir = dir
        copy.Nodebase = Nodebase
        copy.NodeWall = NodeWall
        If Not IsNothing(AbutmentToDeckConnection) Then
            copy.AbutmentToDeckConnection = AbutmentToDeckConnection.copyMe()
        End If
        Return copy
    End Function
    ''' <summary>
    ''' Both nodes get the same position, and their ids are consecutive; with nodeid 10, Nodebase
    ''' gets 10, NodeWall gets 11 and the caller's counter leaves at 12.
    ''' </summary>
    Public Sub generateNodes(ByRef nodeid)
        ' The rotations are passed in Z, X, Y order.
        Nodebase = New NodeLORNETIA(nodeid, position.X, position.Y, position.Z, position.RotationZ, position.RotationX, position.RotationY, 0)
        nodeid += 1
        NodeWall = New NodeLORNETIA(nodeid, position.X, position.Y, position.Z, position.RotationZ, position.RotationX, position.RotationY, 0)

        nodeid += 1
    End Sub
    Public Sub exportNodes()
        Nodebase.record()
        NodeWall.record()

    End Sub

    ''' <summary>
    ''' Expects position and AbutmentToDeckConnection to be set; the counters are passed ByRef so
    ''' that ids used here and by the connection stay unique across the model.
    ''' </summary>
    Public Sub export(ByRef nodeid As Integer, ByRef elementid As Integer, ByRef sectionid As Integer, ByRef materialid As Integer, DeckNodesBW As List(Of NodeLORNETIA), DeckNodesTable As List(Of NodeLORNETIA))
        ' The header shows id + 1, so abutment 0 is labelled 1.
        PrintLine(1, "#------------------------ ------------------------ DEFINE SEAT-TYPE ABUTMENT " & id + 1)
        generateNodes(nodeid) ''' NODES ABUTMENT in ABUTMENT Coordinated and Local axes
        exportNodes()
        ' These two node lines are written only while model reduction has not completed.
        If ModelReductionCompleted = 0 Then
            PrintLine(1, "node ", NodeWall.id, " 0 0 0 0 0 0") ''' Master Node
            PrintLine(1, "node ", Nodebase.id, " 0 0 0 0 0 0") ''' Base Node
        End If
        PrintLine(1, "#------------------------ ------------------------ Abutment Deck Connection")
        ' Both nodes are handed to the connection, and the base node's coordinates are its
        ' reference point.
        AbutmentToDeckConnection.export(Nodebase.x, Nodebase.y, Nodebase.z, nodeid, elementid, materialid, sectionid, DeckNodesBW, DeckNodesTable, {NodeWall}, {Nodebase})

    End Sub
    Public Sub ImportDisplacementRecorders(url, analysisid, timestep)
        AbutmentToDeckConnection.importDisplacementRecorders(url, analysisid, timestep, id)
    End Sub

    Public Sub exportDisplacementRecorders(analysisID)
        AbutmentToDeckConnection.exportDisplacementRecorders(analysisID, id)
    End Sub

    Public Sub exportPerformanceFileOpen(analysisID)
        AbutmentToDeckConnection.exportPerformanceFileOpen(analysisID)
    End Sub
    Public Sub exportPerformanceRecorders(analysisID)
        AbutmentToDeckConnection.exportPerformancerecorders(analysisID)
    End Sub
    Public Sub exportPerformanceFileclose(analysisID)
        AbutmentToDeckConnection.exportPerformanceFileclose(analysisID)
    End Sub

    ''' <summary>
    ''' The steps depend on each other's files in url, so their order matters. The flag is set even
    ''' when a step exits with an error, since the steps only show a message box.
    ''' </summary>
    Public Sub PerformOrderReduction(url)
        CreateOpenSeesModelTcl(url)
        RunOpenSeesAnalysis(url)
        GenerateIFs(url)
        GenerateLPmodels(url)
        ModelReductionCompleted = True
    End Sub
    Public Sub CreateOpenSeesModelTcl(url)
    End Sub

    ''' <summary>
    ''' url is joined directly to the file name, so it must end with a path separator. WaitForExit
    ''' blocks the calling thread until OpenSees finishes.
    ''' </summary>
    Public Sub RunOpenSeesAnalysis(url)
        Dim exeProcess As Process
        exeProcess = Process.Start(New ProcessStartInfo() With {
    .FileName = url + "OpenSees.exe",
    .Arguments = "SEATABU.tcl",
    .WorkingDirectory = url,
    .WindowStyle = ProcessWindowStyle.Hidden
})
        exeProcess.WaitForExit()
        Dim result As Integer = exeProcess.ExitCode

        ' A nonzero exit code only shows a message; the caller carries on.
        If result <> 0 Then
            MsgBox("Error ejecuting SEATABU.TCL" & result, vbOKOnly)
        End If
    End Sub
    Public Sub GenerateIFs(url)
        Dim exeProcess As Process
        exeProcess = Process.Start(New ProcessStartInfo() With {
    .FileName = url + "CreateIFs.exe",
    .WorkingDirectory = url,
    .WindowStyle = ProcessWindowStyle.Hidden
})
        exeProcess.WaitForExit()
        Dim result As Integer = exeProcess.ExitCode

        If result <> 0 Then
            MsgBox("Error Generating the IFs" & result, vbOKOnly)
        End If
    End Sub
    Public Sub GenerateLPmodels(url)
        Dim exeProcess As Process
        exeProcess = Process.Start(New ProcessStartInfo() With {
    .FileName = url + "SELPSEATABU.exe",
    .WorkingDirectory = url,
    .WindowStyle = ProcessWindowStyle.Hidden
})
        exeProcess.WaitForExit()
        Dim result As Integer = exeProcess.ExitCode

        If result <> 0 Then
            MsgBox("Error Generating the LP model" & result, vbOKOnly)
        End If
        'reception
        Dim url2 As String = url + "BASE0SLD.csv"
        ' Each row has a shared first column and six value pairs, which go to IFsM(0) through
        ' IFsM(5). For the row 0.5,1,2,3,4,5,6,7,8,9,10,11,12, IFsM(2) gets (0.5, 5, 6). A row
        ' needs at least 13 fields.
        Dim fichier As StreamReader = New StreamReader(url2)
        Dim markers() As String
        While fichier.EndOfStream = False
            Dim chaine = fichier.ReadLine()

            ' RemoveEmptyEntries makes repeated or trailing delimiters add no empty fields, and
            ' commas and semicolons both count as separators.
            markers = chaine.Split(New [String]() {",", ";"}, StringSplitOptions.RemoveEmptyEntries)

            IFsM(0).AddPoint(markers(0), markers(1), markers(2))
            IFsM(1).AddPoint(markers(0), markers(3), markers(4))
            IFsM(2).AddPoint(markers(0), markers(5), markers(6))
            IFsM(3).AddPoint(markers(0), markers(7), markers(8))
            IFsM(4).AddPoint(markers(0), markers(9), markers(10))
            IFsM(5).AddPoint(markers(0), markers(11), markers(12))

        End While
        ' The second file fills IFsR in the same column layout.
        url2 = url + "BASES0LDRullingMoo.csv"
        fichier = New StreamReader(url2)
        While fichier.EndOfStream = False
            Dim chaine = fichier.ReadLine()

            markers = chaine.Split(New [String]() {",", ";"}, StringSplitOptions.RemoveEmptyEntries)

            IFsR(0).AddPoint(markers(0), markers(1), markers(2))
            IFsR(1).AddPoint(markers(0), markers(3), markers(4))
            IFsR(2).AddPoint(markers(0), markers(5), markers(6))
            IFsR(3).AddPoint(markers(0), markers(7), markers(8))
            IFsR(4).AddPoint(markers(0), markers(9), markers(10))
            IFsR(5).AddPoint(markers(0), markers(11), markers(12))

        End While

    End Sub
    Function BooleanDraw()
        Return 0
    End Function
    Public Sub Draw(ho, camera, xm, ym, zm)
        If Not IsNothing(AbutmentToDeckConnection) Then

            ' The model offsets xm, ym and zm are added, and ho is subtracted from the height.
            AbutmentToDeckConnection.draw(position.X + xm, position.Y + ym, position.Z + zm - ho, camera)
        End If
    End Sub
    Public Sub Drawdeformed(ho, scale, camera)
        If Not IsNothing(AbutmentToDeckConnection) Then
            ' Unlike Draw, no model offsets are applied here.
            AbutmentToDeckConnection.drawDeformed(position.X, position.Y, position.Z - ho, scale, camera)
        End If

    End Sub
    Function DrawLayer(xc, yc, zc, ho, idlayer)
        ' The layer is shifted along x by dir times half of emL + w1 + w2 - slabL / 2 and is emL +
        ' w1 + w2 + slabL / 2 long. With emL = 10, w1 = w2 = 1 and slabL = 4, the shift is dir × 5
        ' and the length is 14. yc is passed before xc.
        Return boring.drawSoilLayer(yc, xc - (dir * (emL + w1 + w2 - slabL / 2) / 2), zc - ho + H2 - H3 - emH1, Math.Max(emW1b, emW2b), emL + w1 + w2 + slabL / 2, idlayer)
    End Function
    Public Sub save()
        ' The block opens with the id and closes with a lone brace; load reads it back.
        PrintLine(1, "seatTypeAbutment " & id & "{")
        AbutmentToDeckConnection.save()
        PrintLine(1, "}")

    End Sub
    Public Sub load(sr, url)
        ' Reads past the block's header line.
        Dim Content = sr.ReadLine().Split("""" & " " & ",", StringSplitOptions.RemoveEmptyEntries)

        Dim chaine = sr.ReadLine().Split("""" & " " & ",", StringSplitOptions.RemoveEmptyEntries)

        ' A brace on the next line means no connection was saved. Otherwise the tokens are loaded
        ' using position.RotationZ, so position must be set before load.
        If chaine(0) <> "}" Then
            AbutmentToDeckConnection = New AbutmentDeckConnection
            AbutmentToDeckConnection.load(chaine, position.RotationZ)
            AbutmentToDeckConnection.dir = Me.dir
        End If
        ' Reads the closing brace; if this line is something else, one more line is read.
        chaine = sr.ReadLine().Split("""" & " " & ",", StringSplitOptions.RemoveEmptyEntries)
        If chaine(0) <> "}" Then
            chaine = sr.ReadLine().Split("""" & " " & ",", StringSplitOptions.RemoveEmptyEntries)

        End If
    End Sub

End Class
