' Models a pier-to-deck connection as a set of bearings, each stored as a bearing id (an index
' into AppState.bearingList.bearings) and a plan location, either laid out on a centred rotated
' grid or given as explicit lists. generateNodes creates a bottom and a top node per bearing, and
' Export writes them along with each bearing's material and element through PrintLine on file
' number 1, which the caller must have open. Every per-bearing list is paired by index with
' bearings. importDisplacementRecorders fills the displacement lists from a recorder output file,
' and drawDeformed then uses them.
Imports DeepEx2


Public Class ContineousPierToDeckConnection
    Public GridCountX, GridCountY As Integer
    Public SpacingX, SpacingY As Double
    Public RotationAngle As Double
    Public bearid As Integer
    Public predefined As Boolean = True
    Public bearings As New List(Of Integer)
    Public bearLocation As New List(Of pointLornetia)
    Public TopNodes As New List(Of NodeLORNETIA)
    Public BottomNodes As New List(Of NodeLORNETIA)
    Public elements As New List(Of Object)
    Public damperLocation As New List(Of pointLornetia)
    Public TopDisps As New List(Of Displacement)
    Public BottomDisps As New List(Of Displacement)
    Sub New()
    End Sub
    ''' <summary>
    ''' Places nx by ny bearings on a grid centred on the origin. With nx=3 and sx=2, xsi is 4, so
    ''' the x values are -2, 0 and 2. Each point goes through PointTransform.rotatePointLORNETIA
    ''' with angle rzo before it is stored.
    ''' </summary>
    Sub New(sx, sy, nx, ny, bearingId, rzo)
        predefined = True
        Me.GridCountX = nx
        Me.GridCountY = ny
        Me.SpacingX = sx
        Me.SpacingY = sy
        Me.bearid = bearingId
        Me.RotationAngle = rzo
        Dim damperId As New List(Of Double)
        Dim yrotationId As New List(Of Double)
        Dim xsi As Double = (nx - 1) * sx
        Dim ysi As Double = (ny - 1) * sy
        For ix As Object = 1 To nx
            For iy As Object = 1 To ny
                bearings.Add(bearingId)
                Dim xpt As Double = -xsi / 2 + (ix - 1) * sx
                Dim ypt As Double = -ysi / 2 + (iy - 1) * sy
                PointTransform.rotatePointLORNETIA(xpt, ypt, 0, 0, 0, 0, 0, 0, rzo)
                bearLocation.Add(New pointLornetia(xpt, ypt, 0, 0))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Pairs bearingsId(i) with locations(i), so both inputs are read at the same indices up to the
    ''' length of bearingsId.
    ''' </summary>
    Sub New(bearingsId, locations)


        For i As Object = 0 To bearingsId.length - 1
            bearings.Add(bearingsId(i))
            bearLocation.Add(locations(i))
        Next
    End Sub
    ''' <summary>
    ''' A grid connection is rebuilt from its spacing, counts, bearing id and angle. Otherwise the
    ''' new object is built from the current bearing and location lists.
    ''' </summary>
    Function copyMe()
        If predefined Then
            Return New ContineousPierToDeckConnection(SpacingX, SpacingY, GridCountX, GridCountY, bearid, RotationAngle)
        Else
            Return New ContineousPierToDeckConnection(bearings, bearLocation)
        End If
    End Function
    ''' <summary>
    ''' Creates all bottom nodes first and then all top nodes, numbered consecutively from nodeid,
    ''' which is advanced past them. For example, nodeid=10 with 3 bearings gives bottom nodes 10,
    ''' 11 and 12, top nodes 13, 14 and 15, and leaves nodeid at 16.
    ''' </summary>
    Sub generateNodes(ByRef nodeid As Integer, ByRef xo As Double, ByRef yo As Double, ByRef zo As Double)
        TopNodes.Clear() : BottomNodes.Clear()
        TopDisps.Clear() : BottomDisps.Clear()
        For i As Integer = 0 To bearings.Count - 1
            BottomDisps.Add(New Displacement)
            BottomNodes.Add(New NodeLORNETIA(nodeid, bearLocation(i).X + xo, bearLocation(i).Y + yo, bearLocation(i).Z + zo, 0, 0, 0, 0))
            nodeid += 1
        Next
        For i As Integer = 0 To bearings.Count - 1
            ' The top node is raised above the bottom node by the bearing's soffit value.
            Dim it = AppState.bearingList.bearings(bearings(i)).soffit
            TopDisps.Add(New Displacement)
            TopNodes.Add(New NodeLORNETIA(nodeid, bearLocation(i).X + xo, bearLocation(i).Y + yo, bearLocation(i).Z + it + zo, 0, 0, 0, 0))
            nodeid += 1
        Next
    End Sub
    Function getThickness()
        ' Takes the largest bearing h. The running maximum starts from
        ' BinaryResources.GetDouble(8), so the result never falls below that value.
        Dim t As Double = BinaryResources.GetDouble(8)
        For i As Integer = 0 To bearings.Count - 1
            t = Math.Max(t, AppState.bearingList.bearings(bearings(i)).h)
        Next
        Return t
    End Function
    Sub exportElements()
        For i As Integer = 0 To elements.Count - 1
            elements(i).Duplicateforexport()
        Next
    End Sub
    Sub exportMaterials()
    End Sub
    Sub exportNodes()
        For i As Integer = 0 To BottomNodes.Count - 1
            BottomNodes(i).record()
        Next
        For i As Integer = 0 To TopNodes.Count - 1
            TopNodes(i).record()
        Next
    End Sub
    Sub exportDisplacementRecorders(analysisID, pierId, Optional c = "")
        ' Records all six degrees of freedom of the first bottom node and the last top node. The
        ' -time flag puts time in the first column of each output row.
        PrintLine(1, "recorder Node -file Disp" & analysisID & "Pier" & pierId & c & ".out -time -node " & BottomNodes(0).id & " " & TopNodes(TopNodes.Count - 1).id & " -dof 1 2 3 4 5 6 disp")
    End Sub
    Sub InterfacePierStick(inodes, DeckInterface)
        PrintLine(1, "#deck point to pointLoad")
        ' A single pier node is tied by equalDOF to every bottom node. With several pier nodes,
        ' each bottom node is tied to the first pier node whose x and y agree to 4 decimals. A
        ' bottom node with no such match gets no constraint.
        If inodes.count = 1 Then
            For i As Integer = 0 To BottomNodes.Count - 1

                PrintLine(1, "equalDOF " & inodes(0).id & " " & BottomNodes(i).id)
            Next
        Else
            For i As Integer = 0 To BottomNodes.Count - 1

                For k As Object = 0 To inodes.count - 1
                    If Math.Round(inodes(k).x, 4) = Math.Round(BottomNodes(i).x, 4) And Math.Round(inodes(k).y, 4) = Math.Round(BottomNodes(i).y, 4) Then
                        PrintLine(1, "equalDOF " & inodes(k).id & " " & BottomNodes(i).id)
                        Exit For
                    End If
                Next
            Next
        End If
        ' Top nodes are tied to the deck only when DeckInterface holds exactly one node.
        If DeckInterface.count = 1 Then
            PrintLine(1, ",")
            For i As Integer = 0 To TopNodes.Count - 1

                PrintLine(1, "equalDOF " & DeckInterface(0).id & " " & TopNodes(i).id)
            Next
        End If
    End Sub
    Sub importDisplacementRecorders(url, analysisID, timestep, pierid, Optional c = "")

        Dim filePath As String = url + "Disp" & analysisID & "Pier" & pierid & c & ".out"
        Dim input As New IO.StreamReader(filePath)
        Dim byComma As String()
        Dim cnt As Integer = 0
        While (Not input.EndOfStream)
            Dim readText = input.ReadLine()
            ' Rows are split on tabs and spaces, with empty entries dropped.
            byComma = readText.Split(New [String]() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
            cnt = cnt + 1
            ' Row numbering starts at 0, so timestep 0 selects the first line. Once that row is
            ' read, the loop stops.
            If cnt - 1 = timestep Then
                ' Column 0 is skipped. Six values are then read per node, for the bottom nodes
                ' first and then the top nodes, and the Y rotation is stored with its sign
                ' flipped.
                Dim ix As Integer = 1
                For i As Integer = 0 To BottomNodes.Count - 1
                    BottomDisps(i).TranslationX = (byComma(ix))
                    BottomDisps(i).TranslationY = (byComma(ix + 1))
                    BottomDisps(i).TranslationZ = (byComma(ix + 2))
                    BottomDisps(i).RotationX = (byComma(ix + 3))
                    BottomDisps(i).RotationY = -(byComma(ix + 4))
                    BottomDisps(i).RotationZ = (byComma(ix + 5))
                    ix = ix + 6
                Next
                For i As Integer = 0 To TopNodes.Count - 1
                    TopDisps(i).TranslationX = (byComma(ix))
                    TopDisps(i).TranslationY = (byComma(ix + 1))
                    TopDisps(i).TranslationZ = (byComma(ix + 2))
                    TopDisps(i).RotationX = (byComma(ix + 3))
                    TopDisps(i).RotationY = -(byComma(ix + 4))
                    TopDisps(i).RotationZ = (byComma(ix + 5))
                    ix = ix + 6
                Next

                Exit While
            End If
        End While

        input.Close()
    End Sub
    Function GetMaxBearingDimension()
        ' Starts at 0, so an empty bearing list returns 0.
        Dim t As Double = 0
        For i As Integer = 0 To bearings.Count - 1
            t = Math.Max(t, AppState.bearingList.bearings(bearings(i)).x)
        Next
        Return t
    End Function
    Sub draw(xp, yp, zp, camera)
        For i As Integer = 0 To bearings.Count - 1
            Dim h As Double = AppState.bearingList.bearings(bearings(i)).h
            ' Draws each bearing as a segment from zp up to zp plus its height h, at its plan
            ' location offset by xp and yp.
            AppState.bearingList.bearings(bearings(i)).draw(xp + bearLocation(i).X, yp + bearLocation(i).Y, zp, xp + bearLocation(i).X, yp + bearLocation(i).Y, zp + h, 0, 0, 0, 0, 0, 0, camera)

        Next
    End Sub
    Sub drawDeformed(xp, yp, zp, scale, camera)
        For i As Integer = 0 To bearings.Count - 1
            Dim h As Double = AppState.bearingList.bearings(bearings(i)).h
            ' Needs BottomDisps and TopDisps to hold one entry per bearing, so generateNodes must
            ' run before this and importDisplacementRecorders should fill them first. Translations
            ' and rotations are multiplied by scale.
            Dim db As Displacement = BottomDisps(i), dt As Displacement = TopDisps(i)
            AppState.bearingList.bearings(bearings(i)).draw(xp + bearLocation(i).X + scale * db.TranslationX, yp + bearLocation(i).Y + scale * db.TranslationY, zp + scale * db.TranslationZ,
                xp + bearLocation(i).X + scale * dt.TranslationX, yp + bearLocation(i).Y + scale * dt.TranslationY, zp + h + scale * dt.TranslationZ,
                scale * db.RotationX, scale * db.RotationY, scale * db.RotationZ, scale * dt.RotationX, scale * dt.RotationY, scale * dt.RotationZ, camera)
        Next
    End Sub
    Sub Export(xo As Double, yo As Double, zo As Double, ByRef nodeid As Integer, ByRef elementid As Integer, ByRef materialid As Integer, ByRef sectionid As Integer)
        ' Nodes must exist before the elements, because each element connects BottomNodes(i) and
        ' TopNodes(i).
        generateNodes(nodeid, xo, yo, zo)
        exportNodes()
        elements.Clear()
        For i As Integer = 0 To bearings.Count - 1
            ' materialid is passed by reference to each bearing's recordMaterial. elementid
            ' advances by one per bearing.
            AppState.bearingList.bearings(bearings(i)).recordMaterial(materialid)
            elements.Add(AppState.bearingList.bearings(bearings(i)).generateElement(elementid, BottomNodes(i).id, TopNodes(i).id))
            elementid += 1
            elements(i).record()
        Next
    End Sub
    Sub save()
        If predefined = True Then
            ' Only grid connections are written. The line holds the first bearing's id, the
            ' spacings and the grid counts.
            PrintLine(1, "diaphragm" & bearings(0) & "," & SpacingX & "," & SpacingY & "," & GridCountX & "," & GridCountY)
        End If

    End Sub
    ''' <summary>
    ''' Reads the bearing id, spacings and counts from words(2) through words(6). It stores the
    ''' negated rzo as the rotation and then builds the same centred grid as the grid constructor.
    ''' Each generated bearing is appended to bearings and bearLocation.
    ''' </summary>
    Sub load(words As Object(), rzo As Object)
        predefined = True
        bearid = words(2)
        SpacingX = words(3)
        SpacingY = words(4)
        GridCountX = words(5)
        GridCountY = words(6)
        Me.RotationAngle = -rzo
        Dim damperId As New List(Of Double)
        Dim yrotationId As New List(Of Double)

        Dim xsi As Double = (GridCountX - 1) * SpacingX
        Dim ysi As Double = (GridCountY - 1) * SpacingY
        For ix As Integer = 1 To GridCountX
            For iy As Integer = 1 To GridCountY
                bearings.Add(bearid)
                Dim xpt As Double = -xsi / 2 + (ix - 1) * SpacingX
                Dim ypt As Double = -ysi / 2 + (iy - 1) * SpacingY
                PointTransform.rotatePointLORNETIA(xpt, ypt, 0, 0, 0, 0, 0, 0, Me.RotationAngle)
                bearLocation.Add(New pointLornetia(xpt, ypt, 0, 0))
            Next
        Next
    End Sub
End Class
