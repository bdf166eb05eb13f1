Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Writes the mesh as a Tcl command file in the order materials, nodes, fixities, soil
    ''' elements, railway ballast and contact elements, a fixed text block, then one loading block
    ''' per stage; Nodes2, TetraElements, TrainTracks and the structure lists must be filled before
    ''' it runs.
    ''' </summary>
    Public Sub RecordModel_OS()
        Dim folder As String = UnitConversions.ColumnHeaderText & TextDecoder.Decode("", 57490)
        ' The target directory is prepared before the StreamWriter opens, and the file is then
        ' created inside the folder path built on the line above.
        CreateDeleteDirectory()
        Dim filename As String
        filename = folder & "Mesh2OpenSees.tcl"
        Using writer As New System.IO.StreamWriter(filename)
            writer.WriteLine("#node X Y")
            ' The material tag written is the list index i itself, so the tags are 1, 2, 3 and so
            ' on, and these are what the element lines refer to through MaterialId + 1.
            For i = 1 To Project.Sleeves.Count - 1
                writer.WriteLine("nDMaterial ElasticIsotropic " & i & " " & Project.Sleeves(i).ElasticModulus & " " & Project.Sleeves(i).PoissonRatio)
            Next
            For i = 0 To Nodes2.Count - 1
                writer.WriteLine("node " & Nodes2(i).id & " " & Nodes2(i).x & " " & Nodes2(i).y & " " & Nodes2(i).z)
            Next
            ' Only 3-dof nodes get fixities, and the coordinates are compared exactly, so a node
            ' must sit exactly on XMin, XMax, Width, YMax or ZLevel to be caught. Any node at z =
            ' ZLevel gets 1 1 1. Above the base, a node on an x face and a y face gets 1 1 0, an x
            ' face only gets 1 0 0, and a y face only gets 0 1 0. An interior node above the base
            ' gets no fix line.
            For i = 0 To Nodes2.Count - 1
                If Nodes2(i).Ndof = 3 Then
                    If Nodes2(i).x = XMin Or Nodes2(i).x = XMax Then
                        If Nodes2(i).y = Width Or Nodes2(i).y = YMax Then
                            If Nodes2(i).z = ZLevel Then
                                writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 1 & " " & 1)
                            Else
                                writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 1 & " " & 0)
                            End If
                        Else
                            If Nodes2(i).z = ZLevel Then
                                writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 1 & " " & 1)
                            Else
                                writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 0 & " " & 0)
                            End If
                        End If
                    ElseIf Nodes2(i).y = Width Or Nodes2(i).y = YMax Then
                        If Nodes2(i).z = ZLevel Then
                            writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 1 & " " & 1)
                        Else
                            writer.WriteLine("fix " & Nodes2(i).id & " " & 0 & " " & 1 & " " & 0)
                        End If
                    Else
                        If Nodes2(i).z = ZLevel Then
                            writer.WriteLine("fix " & Nodes2(i).id & " " & 1 & " " & 1 & " " & 1)
                        End If
                    End If
                End If
            Next
            For i = 0 To TetraElements.Count - 1
                ' Each element lists its ten node ids, then MaterialId + 1 so that a zero-based
                ' MaterialId of 0 points at material tag 1, then two zeros and the element's
                ' vertical body load.
                writer.WriteLine("element quadUP " & TetraElements(i).ElementId & " " & TetraElements(i).Node1.id & " " & TetraElements(i).Node2.id & " " & TetraElements(i).Node3.id & " " & TetraElements(i).Node4.id & " " & TetraElements(i).Node5.id & " " & TetraElements(i).Node6.id & " " & TetraElements(i).Node7.id & " " & TetraElements(i).Node8.id & " " & TetraElements(i).Node9.id & " " & TetraElements(i).Node10.id & " " & TetraElements(i).MaterialId + 1 & " " & 0 & " " & 0 & " " & TetraElements(i).BodyLoadZ)
            Next
            ' The section header is written only when tracks exist, so files without railways
            ' carry no empty section.
            If TrainTracks.Count > 0 Then
                writer.WriteLine("#### RAILWAY SLEEPER CONTACT ELEMENTS ####")
            End If
            For j = 0 To TrainTracks.Count - 1
                For i = 0 To TrainTracks(j).BallastElements.Count - 1
                    writer.WriteLine("element quadUP " & TrainTracks(j).BallastElements(i).ElementId & " " & TrainTracks(j).BallastElements(i).Node1.id & " " & TrainTracks(j).BallastElements(i).Node2.id & " " & TrainTracks(j).BallastElements(i).Node3.id & " " & TrainTracks(j).BallastElements(i).Node4.id & " " & TrainTracks(j).BallastElements(i).Node5.id & " " & TrainTracks(j).BallastElements(i).Node6.id & " " & TrainTracks(j).BallastElements(i).Node7.id & " " & TrainTracks(j).BallastElements(i).Node8.id & " " & TrainTracks(j).BallastElements(i).Node9.id & " " & TrainTracks(j).BallastElements(i).Node10.id & " " & TrainTracks(j).BallastElements(i).MaterialId + 1 & " " & 0 & " " & 0 & " " & TrainTracks(j).BallastElements(i).BodyLoadZ)
                Next
                ' BallastInterface_Ballast(i) is an index into BallastNodes, while
                ' BallastInterface_Subsoil(i) is a node. The two lists are read in parallel by the
                ' same i, so each ballast entry pairs with the subsoil node at the same position.
                For i = 0 To TrainTracks(j).BallastInterface_Ballast.Count - 1            'ADDING SLEEPER ELEMENTS
                    writer.WriteLine("element zeroLength " & TrainTracks(j).BallastNodes(TrainTracks(j).BallastInterface_Ballast(i)).id & " " & TrainTracks(j).BallastInterface_Subsoil(i).id & " -mat 99999999 99999999 -dir 1 2")
                Next
            Next
            writer.WriteLine(TextDecoder.Decode("", 61445))
            writer.WriteLine(TextDecoder.Decode("", 58647))
            writer.WriteLine(TextDecoder.Decode("", 58307))
            writer.WriteLine(TextDecoder.Decode("", 60147))
            writer.WriteLine(TextDecoder.Decode("", 62746))
            writer.WriteLine(TextDecoder.Decode("", 60838))
            writer.WriteLine(TextDecoder.Decode("", 61175))
            writer.WriteLine(TextDecoder.Decode("", 63589))
            ' Nodes2(0) and Nodes2.Last are read here, so the block is written only when the node
            ' list is not empty.
            If Nodes2.Count > 0 Then
                writer.WriteLine("#node X Y")
                ' The node range runs from the first node's id to one past the last node's id, so
                ' it relies on Nodes2 being ordered by id.
                writer.WriteLine(TextDecoder.Decode("", 60681) & Nodes2(0).id & TextDecoder.Decode("", 60381) & Nodes2.Last.id + 1 & TextDecoder.Decode("", 60869))
                writer.WriteLine(TextDecoder.Decode("", 63625))
                writer.WriteLine(TextDecoder.Decode("", 63703))
                writer.WriteLine(TextDecoder.Decode("", 60382))
            End If
            writer.WriteLine("#loading")
            ' The loop runs from 0 to Nstages inclusive, giving Nstages + 1 loading blocks. Block
            ' 0 is labelled as gravity loading.
            For step1 = 0 To Nstages
                If step1 = 0 Then
                    writer.WriteLine("#gravity loads")
                Else
                    writer.WriteLine("#stress reversals")
                End If
                For i = 0 To TetraElements.Count - 1
                    ' Inactive elements and nodes are written only as lines starting with '#', so
                    ' they add comments to the file and no commands.
                    If Not TetraElements(i).Active(step1) Then writer.WriteLine("### remove element active @ step 4" & " " & TetraElements(i).ElementId)
                Next
                For i = 0 To Nodes2.Count - 1
                    If Not Nodes2(i).Active(step1) Then writer.WriteLine("###remove node " & Nodes2(i).id)
                Next
                ' Walls and foundation slabs write their own commands and loads only in stage 0.
                ' In later stages these loops run but write nothing.
                For i = 0 To walls.Count - 1
                    If step1 = 0 Then walls(i).recordopensees(writer, step1)
                Next i
                For i = 0 To Foundations.Count - 1
                    If step1 = 0 Then Foundations(i).slab.recordopensees(writer, step1)
                Next i
                writer.WriteLine("#for wall")
                For i = 0 To Foundations.Count - 1
                    If step1 = 0 Then Foundations(i).slab.recordLoadsOpensees(writer, step1)
                Next i

                writer.WriteLine(TextDecoder.Decode("", 63703))
                writer.WriteLine(TextDecoder.Decode("", 63589))
                ' The first number is the stage plus one, so stage 0 writes "loadControl 1 0.01"
                ' and stage 2 writes "loadControl 3 0.01".
                writer.WriteLine("loadControl " & step1 + 1 & " 0.01")
                ' Every node produces exactly one line per stage. Active nodes get a line carrying
                ' their id and inactive ones get a fixed line, so each stage block has
                ' Nodes2.Count such lines.
                For i = 0 To Nodes2.Count - 1
                    If Nodes2(i).Active(step1) Then
                        writer.WriteLine(TextDecoder.Decode("", 58829) & Nodes2(i).id & TextDecoder.Decode("", 62910))
                    Else
                        writer.WriteLine(TextDecoder.Decode("", 58159))
                    End If
                Next
                writer.WriteLine(TextDecoder.Decode("", 60382))
            Next
        End Using
    End Sub
End Class
