Option Strict Off
Option Explicit On

Imports System.Xml

Partial Module BuildingModel

    Partial Public Class Building

        ''' <summary>
        ''' Walks the sibling nodes in list and picks a field for each by comparing its LocalName
        ''' with decoded names or the literals "omq" and "b". Scalar nodes convert InnerText with
        ''' CInt, CDbl or CBool, so text that will not convert throws out of the method and leaves
        ''' the building partly loaded. Names that match no case are skipped. A field whose node is
        ''' absent keeps the value it had before the call.
        ''' </summary>
        Public Sub ReadXML(ByRef list As XmlNodeList)

            ' These are declared at method scope so that counts read from earlier sibling nodes
            ' are still there when the third count arrives and the Floors array is built from all
            ' three.
            Dim dimX, dimY, dimZ As Integer
            ' The entry indices persist between entries. An entry that omits an index node reuses
            ' the value from the previous entry.
            Dim i, j, k As Integer
            ' These are the column-entry indices. They follow the same carry-over rule as the
            ' floor indices.
            Dim ci, cj, ck As Integer
            ' These are the footing-entry indices. They also carry over from one entry to the
            ' next.
            Dim fi, fj As Integer
            Dim dimBx1, dimBx2 As Integer

            ' These are the column-grid counts. They are separate from dimX/dimY/dimZ, so reading
            ' columns does not disturb the floor counts.
            Dim nc1, nc2, nc3 As Integer

            ' Nodes are handled strictly in document order. Within each container, the count nodes
            ' must come before the entry nodes, because the entries index into arrays that the
            ' counts create.
            For Each node As XmlNode In list
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57928)
                        Name = node.InnerText
                    Case TextDecoder.Decode("", 61769)
                        BuildingType = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 63250)
                        ShowName = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 57747)
                        ShortVersion = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 61075)
                        ' The per-stage activity flags go into IsActive. ReturnListOfActiveStages
                        ' and Draw_Buildings2D later read them by stage index.
                        XmlStore.ReadBooleanArrayFromXML(node, IsActive)
                    Case TextDecoder.Decode("", 60566)
                        X0 = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 61687)
                        Y0 = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 58070)
                        Xwidth = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 57489)
                        Ywidth = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 60772)
                        nFloors = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 62595)
                        nBasement = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 60864)
                        Height = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 62568)
                        BasementHeight = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 61675)
                        GradeEL = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 58545)
                        LiveLoad = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 59578)
                        DeadLoad = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 57660)
                        BasementDeadLoad = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 59072)
                        BasementLiveLoad = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 63559)
                        nXcol = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 58071)
                        nYcol = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 63032)
                        FootingWidthX = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 58701)
                        FootBy = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 62457)
                        FootT = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 63499)
                        HasGradeBeams = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 58090)

                        ' This container holds the floor grid: three count nodes followed by any
                        ' number of entry nodes.
                        For Each innerNode As XmlNode In node.ChildNodes

                            Select Case innerNode.LocalName
                                Case TextDecoder.Decode("", 58024)
                                    dimX = CInt(innerNode.InnerText)
                                Case TextDecoder.Decode("", 59948)
                                    dimY = CInt(innerNode.InnerText)
                                Case TextDecoder.Decode("", 59618)
                                    dimZ = CInt(innerNode.InnerText)
                                    ' The array is allocated only when the third count node is
                                    ' read. Each upper bound is the count plus GetInt(0) minus
                                    ' one. Any earlier Floors array is replaced, and every cell
                                    ' starts as Nothing until an entry fills it. If a count node
                                    ' was missing, that dimension uses the default of zero.
                                    Floors = New Floor(dimX + BinaryResources.GetInt(0) - 1, dimY + BinaryResources.GetInt(0) - 1, dimZ + BinaryResources.GetInt(0) - 1) {}
                                Case TextDecoder.Decode("", 58972)


                                    ' Inside an entry, the index nodes must come before the data
                                    ' node. The Floor is created with whatever i, j and k hold
                                    ' when the data node is reached.
                                    For Each innerInnerNode As XmlNode In innerNode.ChildNodes

                                        Select Case innerInnerNode.LocalName
                                            Case TextDecoder.Decode("", 57615)
                                                i = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 60259)
                                                j = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 62418)
                                                k = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 61948)

                                                ' If the entry's indices fall outside the allocated
                                                ' bounds, the assignment throws. The same happens if
                                                ' no count nodes came first and Floors is still
                                                ' Nothing.
                                                Floors(i, j, k) = New Floor
                                                Floors(i, j, k).ReadXML(innerInnerNode.ChildNodes)
                                        End Select

                                    Next

                            End Select

                        Next

                    Case TextDecoder.Decode("", 62382)
                        FloorT = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 61444)
                        FloorTB = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 59071)
                        FloorTBase = CDbl(node.InnerText)
                    ' The literal element "omq" fills ColumnSection through ReadSectionToXML,
                    ' which is given the node itself.
                    Case "omq"
                        ReadSectionToXML(node, ColumnSection)
                    Case TextDecoder.Decode("", 62424)
                        ColDENS = CDbl(node.InnerText)
                    ' The literal element "b" fills BeamSection in the same way.
                    Case "b"
                        ReadSectionToXML(node, BeamSection)
                    Case TextDecoder.Decode("", 61662)
                        BeamDENS = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 59322)
                        HasBeams = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 58551)
                        ReadSectionToXML(node, GradeBeam)
                    Case TextDecoder.Decode("", 63215)
                        ' A fresh Wall2 replaces the current one before reading. This ensures
                        ' nothing from the previous wall carries over into the loaded one.
                        BasementWall = New Wall2
                        BasementWall.ReadToXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 58237)
                        ExteriorWall = New Wall2
                        ExteriorWall.ReadToXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 60005)
                        InteriorWall = New Wall2
                        InteriorWall.ReadToXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 59800)
                        HasBasementWalls = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 60405)
                        HasExteriorWalls = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 61937)
                        HasInteriorWalls = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 62927)
                        ExteriorWallBottom_Continuous = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 62612)
                        ExteriorWallTop_Continuous = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 59723)
                        ExteriorWallLeft_Continuous = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 60556)
                        ExteriorWallRight_Continuous = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 59744)


                        ' The column container uses the same count-then-entries layout as the
                        ' floor grid. Its count nodes are matched with the same Decode arguments
                        ' as the floor counts.
                        For Each innerNode As XmlNode In node.ChildNodes

                            Select Case innerNode.LocalName
                                Case TextDecoder.Decode("", 58024)
                                    nc1 = CInt(innerNode.InnerText)
                                Case TextDecoder.Decode("", 59948)
                                    nc2 = CInt(innerNode.InnerText)
                                Case TextDecoder.Decode("", 59618)
                                    nc3 = CInt(innerNode.InnerText)
                                    ' This allocation follows the same sizing rule as Floors. The
                                    ' array is built only once the third column count is known.
                                    Columns = New Column(nc1 + BinaryResources.GetInt(0) - 1, nc2 + BinaryResources.GetInt(0) - 1, nc3 + BinaryResources.GetInt(0) - 1) {}
                                Case TextDecoder.Decode("", 61011)


                                    For Each innerInnerNode As XmlNode In innerNode.ChildNodes

                                        Select Case innerInnerNode.LocalName
                                            Case TextDecoder.Decode("", 57615)
                                                ci = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 60259)
                                                cj = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 62418)
                                                ck = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 62659)
                                                ' Each column is created new and then fills itself
                                                ' from the children of its data node.
                                                Columns(ci, cj, ck) = New Column
                                                Columns(ci, cj, ck).ReadToXML(innerInnerNode.ChildNodes)
                                        End Select

                                    Next

                            End Select

                        Next

                    ' The footing grid is two-dimensional. It is allocated when the second count
                    ' node arrives.
                    Case TextDecoder.Decode("", 61836)

                        For Each innerNode As XmlNode In node.ChildNodes

                            Select Case innerNode.LocalName
                                Case TextDecoder.Decode("", 58024)
                                    dimBx1 = CInt(innerNode.InnerText)
                                Case TextDecoder.Decode("", 59948)
                                    dimBx2 = CInt(innerNode.InnerText)
                                    Foot = New FootingModule.Footing(dimBx1 + BinaryResources.GetInt(0) - 1, dimBx2 + BinaryResources.GetInt(0) - 1) {}
                                Case TextDecoder.Decode("", 58645)


                                    For Each innerInnerNode As XmlNode In innerNode.ChildNodes

                                        Select Case innerInnerNode.LocalName
                                            Case TextDecoder.Decode("", 57615)
                                                fi = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 60259)
                                                fj = CInt(innerInnerNode.InnerText)
                                            Case TextDecoder.Decode("", 62018)
                                                ' Unlike floors and columns, each footing is
                                                ' constructed with a Boolean argument. ReadXML then
                                                ' receives the whole data node rather than its
                                                ' ChildNodes.
                                                Foot(fi, fj) = New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                                                Foot(fi, fj).ReadXML(innerInnerNode)
                                        End Select

                                    Next

                            End Select

                        Next

                    Case TextDecoder.Decode("", 61121)
                        ' Beams is cleared first. A container with no count node, or with a count
                        ' below GetInt(1), therefore leaves the building with no beam array.
                        Beams = Nothing
                        ' cB starts at -1 and each beam node advances it by GetInt(0) before
                        ' storing. Beams are therefore placed in the order they appear in the
                        ' document.
                        Dim cB As Integer = -1

                        For Each innerNode As XmlNode In node.ChildNodes

                            Select Case innerNode.LocalName
                                Case TextDecoder.Decode("", 60742)
                                    Dim n As Integer = CInt(innerNode.InnerText)
                                    ' The array is sized from n only when n reaches GetInt(1).
                                    ' Otherwise Beams stays Nothing.
                                    If n >= BinaryResources.GetInt(1) Then Beams = New Beam2(n + BinaryResources.GetInt(0) - 1) {}
                                Case TextDecoder.Decode("", 62135)
                                    ' If there are more beam nodes than the declared count, the
                                    ' index runs past the upper bound and the store throws. The
                                    ' store also throws when no array was created.
                                    cB += BinaryResources.GetInt(0)
                                    Beams(cB) = New Beam2
                                    Beams(cB).ReadXML(innerNode)
                            End Select

                        Next

                    Case TextDecoder.Decode("", 60003)

                        Dim cW As Integer = -1
                        ' The walls container mirrors the beams container. It clears Walls, sizes
                        ' the array from the count node, and fills entries in document order using
                        ' cW.
                        Walls = Nothing

                        For Each innerNode As XmlNode In node.ChildNodes

                            Select Case innerNode.LocalName
                                Case TextDecoder.Decode("", 61192)

                                    Dim nWalls As Integer = CInt(innerNode.InnerText)

                                    If nWalls >= BinaryResources.GetInt(1) Then Walls = New Wall2(nWalls + BinaryResources.GetInt(0) - 1) {}

                                Case TextDecoder.Decode("", 63304)

                                    ' Each wall node advances cW by GetInt(0). An extra node
                                    ' beyond the declared count therefore throws, just as an extra
                                    ' beam does.
                                    cW += BinaryResources.GetInt(0)
                                    Walls(cW) = New Wall2
                                    Walls(cW).ReadToXML(innerNode.ChildNodes)
                            End Select

                        Next

                    Case TextDecoder.Decode("", 58442)
                        DamageAnalysisMode = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 59481)
                        DSindex = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 61828)
                        IncludeReliefLoad = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 58821)
                        THETA = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 63454)
                        UseBaseSlab = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 59991)
                        ' The surcharge area is rebuilt from scratch and then filled from the
                        ' node's children.
                        BaseArea = New UniformSurchargeTools.UniformSurcharge
                        BaseArea.ReadXML(node.ChildNodes)
                End Select

            Next

        End Sub

    End Class

End Module
