Imports System.Xml

''' <summary>
''' Holds BasementWall, a vertical wall panel running from StartNode to EndNode in plan and from
''' ZBASE to TopElevation, with a thickness. The class also carries a stage window, connectors to
''' neighbouring items, XML persistence, hit-testing and generation of FEM corner points.
''' </summary>
Module BasementWallModule
    ''' <summary>
    ''' This is a class for basement walls
    ''' </summary>
    Public Class BasementWall

        ''' <summary>
        ''' NAME is the display text used in ReturnListOfItems. TAG is the key matched by
        ''' ReturnFromTag. ReadXML copies TAG into an empty NAME.
        ''' </summary>
        Public NAME As String
        Public TAG As String

        ''' <summary>
        ''' In ModeByWallTag, SetDrawingNodes and GetFEMnodes overwrite both end nodes with the
        ''' vertices of the tagged wall segment, so edits made here do not last in that mode.
        ''' </summary>
        Public StartNode As New NodeTools.Node(False)
        Public EndNode As New NodeTools.Node(False)

        ''' <summary>
        ''' The two mode constants are also compared against ConnectionTypeGeneral in GetFEMnodes.
        ''' There, 0 means the wall's own elevations and 1 means elevations taken from connected
        ''' slabs.
        ''' </summary>
        Public NodeDefinitionMode As Integer = ModeByWallTag
        Public Const ModeExplicit As Integer = 0
        Public Const ModeByWallTag As Integer = 1
        ''' <summary>
        ''' WallSegmentTag is the key passed to GetWallSegmentByTag in SetDrawingNodes, GetFEMnodes
        ''' and ConnectedWallPerimeterIndex. The Return… matching methods also compare it.
        ''' </summary>
        Public WallSegmentTag As String

        Public ZBASE As Double
        Public TopElevation As Double
        ''' <summary>
        ''' THICK is the offset of the far face in SetDrawingNodes and one factor in GetVolume.
        ''' </summary>
        Public THICK As Double = BinaryResources.GetDouble(43)
        ''' <summary>
        ''' Perimeter holds four plan corners, all at ZBASE. SetDrawingNodes rebuilds it, while
        ''' ReadXML and Clone copy it as stored.
        ''' </summary>
        Public Perimeter As New List(Of NodeTools.Node)

        Public ConcMatIndex As Integer = 0
        ''' <summary>
        ''' StageActivate and StageRemove bound the stages in which IsActive returns True. A
        ''' negative StageRemove means the wall is never removed.
        ''' </summary>
        Public StageActivate As Integer = 1
        Public StageRemove As Integer = -1
        ''' <summary>
        ''' The Detector's IsEnabled flag holds the hover/selection state set by
        ''' ListOfDetectedItems.
        ''' </summary>
        Public Detector As New PathDetection.PathShape
        Public ConnectionTypeGeneral As Integer = 0
        Public ConnectionStart As New ConnectorModule.Connector
        Public ConnectionEnd As New ConnectorModule.Connector
        Public ConnectionBot As New ConnectorModule.Connector
        Public ConnectionTop As New ConnectorModule.Connector
        ''' <summary>
        ''' ListOfBasementwallsConnectedToSlab searches SlabConnections. Clone and WriteToXML do not
        ''' carry this list, ConcMatIndex or Detector.
        ''' </summary>
        Public SlabConnections As New List(Of ConnectorModule.Connector)
        ''' <summary>
        ''' Rebuilds Perimeter from the current end nodes. If the tag lookup finds no segment, the
        ''' previous nodes are kept.
        ''' </summary>
        Public Sub SetDrawingNodes(ByRef m As CountryLookup.ProjectModel)
            If Me.NodeDefinitionMode = ModeExplicit Then

            ElseIf Me.NodeDefinitionMode = ModeByWallTag Then

                Dim SegmentIndex = -1
                Dim outts = m.GetWallSegmentByTag(Me.WallSegmentTag, SegmentIndex)
                If outts IsNot Nothing Then
                    Me.StartNode = outts.GetStartVertexDX(m.Nodes, m.Connectors)
                    Me.EndNode = outts.GetEndVertexDX(m.Nodes, m.Connectors)
                End If
            End If
            ' The list is cleared first so that repeated calls do not add a second set of corners.
            Me.Perimeter.Clear()
            ' The local rectangle is (0,0), (DIST,0), (DIST,-THICK), (0,-THICK). Index 0 stays at
            ' zero and becomes StartNode. For example, with zero angle, start (1,1), end (5,1) and
            ' THICK 0.3, the corners are (1,1), (5,1), (5,0.7), (1,0.7).
            Dim X(3) As Double
            Dim Y(3) As Double
            Dim DIST = Node_DistancePlan(Me.StartNode, Me.EndNode)
            Dim ANGL = FindAnglefromX(Me.StartNode, Me.EndNode)

            X(1) = DIST
            X(2) = DIST
            Y(2) = -Me.THICK
            Y(3) = Y(2)
            If ANGL <> 0 Then
                ' The rectangle is rotated about the local origin before it is moved. Moving it
                ' first would swing the corners about the global origin.
                Rotate_CoordinatesMult(X, Y, 0, 0, ANGL)
            End If
            Move_Coordinates(X, Y, Me.StartNode.X, Me.StartNode.Y)
            Dim i As Integer
            For i = 0 To 3 Step 1

                Me.Perimeter.Add(New NodeTools.Node(False) With {.X = X(i), .Y = Y(i), .Z = ZBASE})

            Next

        End Sub
        ''' <summary>
        ''' Copies each wall deeply with its TAG kept, so the copies are found by the same tags as
        ''' the originals.
        ''' </summary>
        Public Shared Function CloneList(ByRef m As List(Of BasementWall)) As List(Of BasementWall)
            Dim out As New List(Of BasementWall)
            For Each v In m
                out.Add(v.Clone(True))
            Next
            Return out
        End Function
        ''' <summary>
        ''' With ZeroBase False, TAG is left unset on the copy, so the copy does not match the
        ''' original in ReturnFromTag.
        ''' </summary>
        Public Function Clone(Optional ZeroBase As Boolean = True) As BasementWall
            Dim outBasementWall As New BasementWall
            If ZeroBase Then
                outBasementWall.TAG = Me.TAG
            End If
            outBasementWall.NAME = Me.NAME
            outBasementWall.ConnectionBot = Me.ConnectionBot.Clone
            outBasementWall.ConnectionEnd = Me.ConnectionEnd.Clone
            outBasementWall.ConnectionStart = Me.ConnectionStart.Clone
            outBasementWall.ConnectionTop = Me.ConnectionTop.Clone
            outBasementWall.StartNode = Me.StartNode.Clone(True)
            outBasementWall.EndNode = Me.EndNode.Clone(True)
            outBasementWall.NAME = Me.NAME
            outBasementWall.NodeDefinitionMode = Me.NodeDefinitionMode

            outBasementWall.Perimeter = NodeTools.Node.CloneList(Me.Perimeter)
            outBasementWall.ZBASE = Me.ZBASE
            outBasementWall.TopElevation = Me.TopElevation
            outBasementWall.THICK = Me.THICK

            outBasementWall.ConnectionTypeGeneral = Me.ConnectionTypeGeneral

            outBasementWall.WallSegmentTag = Me.WallSegmentTag

            outBasementWall.StageActivate = Me.StageActivate
            outBasementWall.StageRemove = Me.StageRemove
            Return outBasementWall
        End Function
        ''' <summary>
        ''' Wraps the walls in one element and gives each wall a sequential ID starting at 0.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef MYXMLWRITER_FRONT As System.Xml.XmlWriter, ByRef LIST As List(Of BasementWall), Optional ElementName As String = "BasementWallList")
            MYXMLWRITER_FRONT.WriteStartElement(ElementName)
            MYXMLWRITER_FRONT.WriteAttributeString("xmlns", My.Resources.STRINGS_XML)
            ' The counter starts at -1 because it is incremented before each write, which makes
            ' the first ID 0.
            Dim TEMPcounter As Integer = -1

            For Each BasementWall As BasementWall In LIST

                TEMPcounter += 1
                BasementWall.WriteToXML(MYXMLWRITER_FRONT, TEMPcounter)

            Next
            MYXMLWRITER_FRONT.WriteEndElement()

        End Sub
        ''' <summary>
        ''' LIST is emptied before reading. Only child elements whose local name equals
        ''' BasementWall_ELEM become walls, and all other elements are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef MYXMLWRITER_FRONT As System.Xml.XmlNodeList, ByRef LIST As List(Of BasementWall))
            LIST.Clear()
            For Each x In MYXMLWRITER_FRONT
                Dim C As System.Xml.XmlNode = x
                Select Case (C.LocalName)

                    Case My.Resources.BasementWall_ELEM
                        Dim newBasementWall As New BasementWall
                        newBasementWall.ReadXML(C.ChildNodes)
                        LIST.Add(newBasementWall)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Numbers are converted to text by Visual Basic's implicit conversions, which use the
        ''' current culture. ReadXML parses them the same way, so a file read under a different
        ''' decimal separator may fail or misread.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional genname As String = "BasementWall")
            w.WriteStartElement(genname)
            w.WriteAttributeString(My.Resources.attr_ID_number, ID)
            w.WriteElementString(My.Resources.Name_Element, Me.NAME)
            w.WriteElementString(My.Resources.TAGelem, Me.TAG)
            w.WriteElementString(My.Resources.Node_Definition_mode, Me.NodeDefinitionMode)
            w.WriteElementString(My.Resources.SegmentTag_elem, Me.WallSegmentTag)
            w.WriteElementString(My.Resources.Elevation_Base, Me.ZBASE)
            w.WriteElementString(My.Resources.Elevation_TOP, Me.TopElevation)

            w.WriteElementString(My.Resources.Thickness, Me.THICK)
            w.WriteElementString(My.Resources.StageActivate, Me.StageActivate)
            w.WriteElementString(My.Resources.StageDeactivate, Me.StageRemove)
            w.WriteElementString(My.Resources.typeGeneral_elem, Me.ConnectionTypeGeneral)
            ' The nodes, perimeter and the four fixed connectors are written. Only these are
            ' restored by ReadXML.
            XmlStore.WriteNode3ToXML(w, StartNode, My.Resources.Node1_Element, My.Resources.attr_ID_number)
            XmlStore.WriteNode3ToXML(w, EndNode, My.Resources.Node2_Element, My.Resources.attr_ID_number)

            XmlStore.WriteNode3toXMLlist(w, Me.Perimeter, My.Resources.Perimeter_elem, My.Resources.point_elem)


            Me.ConnectionStart.WriteToXML(w, My.Resources.ConnectionStart, My.Resources.attr_ID_number)

            Me.ConnectionEnd.WriteToXML(w, My.Resources.ConnectionEnd, My.Resources.attr_ID_number)
            Me.ConnectionTop.WriteToXML(w, My.Resources.connectionTOP, My.Resources.attr_ID_number)
            Me.ConnectionBot.WriteToXML(w, My.Resources.connectionBOT, My.Resources.attr_ID_number)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Unrecognised elements are ignored. A missing element leaves the field at its current
        ''' value, which is the field default when ReadXMLlist creates the wall.
        ''' </summary>
        Public Sub ReadXML(ByRef m As System.Xml.XmlNodeList)

            For Each x In m
                Dim C As System.Xml.XmlNode = x
                Select Case (C.LocalName)

                    Case My.Resources.Name_Element
                        Me.NAME = C.InnerText

                    Case My.Resources.TAGelem
                        Me.TAG = C.InnerText
                    Case My.Resources.Node_Definition_mode

                        ' The InnerText is converted implicitly to the field's type. Text that is
                        ' not numeric raises InvalidCastException and stops the read.
                        Me.NodeDefinitionMode = C.InnerText
                    Case My.Resources.SegmentTag_elem
                        Me.WallSegmentTag = C.InnerText

                    Case My.Resources.Elevation_Base
                        Me.ZBASE = C.InnerText

                    Case My.Resources.Elevation_TOP
                        Me.TopElevation = C.InnerText

                    Case My.Resources.Thickness
                        Me.THICK = C.InnerText

                    Case My.Resources.StageActivate
                        Me.StageActivate = C.InnerText

                    Case My.Resources.StageDeactivate
                        Me.StageRemove = C.InnerText
                    Case My.Resources.typeGeneral_elem
                        Me.ConnectionTypeGeneral = C.InnerText
                    Case My.Resources.Node1_Element
                        ReadNodeFromXML(C, Me.StartNode)

                    Case My.Resources.Node2_Element
                        ReadNodeFromXML(C, Me.EndNode)
                    Case My.Resources.Perimeter_elem
                        ReadNode3toXMLlist(C.ChildNodes, Me.Perimeter)
                    Case My.Resources.ConnectionStart
                        Me.ConnectionStart.ReadXML(C.ChildNodes)

                    Case My.Resources.ConnectionEnd
                        Me.ConnectionEnd.ReadXML(C.ChildNodes)

                    Case My.Resources.connectionTOP
                        Me.ConnectionTop.ReadXML(C.ChildNodes)

                    Case My.Resources.connectionBOT
                        Me.ConnectionBot.ReadXML(C.ChildNodes)
                End Select
            Next
            ' In Visual Basic, comparing Nothing with "" gives True, so a file with no name
            ' element also falls back to TAG.
            If Me.NAME = "" Then
                Me.NAME = TAG
            End If
        End Sub
        ''' <summary>
        ''' Returns True when Percent &gt;= StageActivate and either StageRemove is negative or
        ''' Percent &lt; StageRemove. For example, with activation 1 and removal 3, stages 1 and 2
        ''' are active and stages 0 and 3 are not. With removal -1, every stage from 1 on is active.
        ''' </summary>
        Public Function IsActive(ByRef Percent As Integer) As Boolean
            Dim Out As Boolean
            If Percent >= Me.StageActivate Then
                If Me.StageRemove >= 0 Then
                    If Percent >= Me.StageRemove Then
                        Out = False
                    Else
                        Out = True
                    End If

                Else
                    Out = True
                End If
            Else
                Out = False
            End If
            Return Out
        End Function
        ''' <summary>
        ''' Returns -1 in explicit mode (0) or when there is no segment tag. Otherwise it returns
        ''' whatever index GetWallSegmentByTag leaves in IDX, which starts at -1.
        ''' </summary>
        Public Function ConnectedWallPerimeterIndex(ByRef mmodel As CountryLookup.ProjectModel) As Integer
            If Me.NodeDefinitionMode = 0 Then
                Return -1
            End If
            If Me.WallSegmentTag = "" Then
                Return -1
            End If
            Dim IDX = -1
            Dim outperimeter = mmodel.GetWallSegmentByTag(Me.WallSegmentTag, IDX)
            Return IDX
        End Function
        Public Function GetVolume() As Double

            ' Plan length × thickness × height, with Abs so the order of the two elevations does
            ' not matter. For example, 5 × 0.3 × 3 = 4.5.
            Return Node_DistancePlan(StartNode, EndNode) * THICK * Math.Abs(TopElevation - ZBASE)

        End Function
        ''' <summary>
        ''' Returns Nothing, not an empty list, for a null or empty model. Each wall's IsEnabled is
        ''' set to its hit result. The flag is set True whenever any wall's state changes and is
        ''' never reset here, so the caller must initialise it.
        ''' </summary>
        Public Shared Function ListOfDetectedItems(ByRef MPIXELS_X As Integer, ByRef MPIXELS_Y As Integer, ByRef model As List(Of BasementWall), ByRef ACTIVATEFORMWORK_UPDATE As Boolean) As List(Of Integer)
            If model Is Nothing Then
                Return Nothing
            End If
            If model.Count = 0 Then
                Return Nothing
            End If
            Dim OUTlist As New List(Of Integer)
            For i = 0 To model.Count - 1 Step +1
                If model(i).Detector.IsDetected(MPIXELS_X, MPIXELS_Y) Then

                    If model(i).Detector.IsEnabled = False Then
                        ACTIVATEFORMWORK_UPDATE = True
                    End If
                    model(i).Detector.IsEnabled = True

                    OUTlist.Add(i)
                Else
                    If model(i).Detector.IsEnabled Then
                        ACTIVATEFORMWORK_UPDATE = True
                    End If
                    model(i).Detector.IsEnabled = False
                End If
            Next
            Return OUTlist
        End Function
        ''' <summary>
        ''' Each entry of Y must be a valid index into X, or an ArgumentOutOfRangeException is
        ''' raised. In the label, A is the top elevation and B the base, both rounded to 3 decimals.
        ''' </summary>
        Public Shared Function ReturnListOfItems(ByRef X As List(Of BasementWall), ByRef Y As List(Of Integer)) As List(Of String)
            Dim OutList As New List(Of String)
            For Each v In Y
                OutList.Add(X(v).NAME & " with A @ " & Math.Round(X(v).TopElevation, 3) & " and B @ " & Math.Round(X(v).ZBASE, 3))
            Next
            Return OutList
        End Function
        ''' <summary>
        ''' Returns the first wall whose TAG matches, or Nothing when none does.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef C As List(Of BasementWall), ByRef TAG As String) As BasementWall
            For Each v In C
                If v.TAG = TAG Then
                    Return v
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Keeps walls on the same segment whose base and top both equal this wall's exactly.
        ''' Doubles are compared without tolerance, and this wall itself matches if it is in C.
        ''' </summary>
        Public Function ReturnMatchingWallTagEndElevations(ByRef C As List(Of BasementWall), ByRef segmentTag As String) As List(Of BasementWall)
            Dim OutLIST As New List(Of BasementWall)
            For Each v In C
                If v.WallSegmentTag = segmentTag Then
                    If v.ZBASE = Me.ZBASE And v.TopElevation = Me.TopElevation Then
                        OutLIST.Add(v)
                    End If
                End If
            Next
            Return OutLIST
        End Function
        ''' <summary>
        ''' Finds walls stacked directly above this one: same segment, with a base equal to this
        ''' wall's top.
        ''' </summary>
        Public Function ReturnMatchingWallTagAtTop(ByRef C As List(Of BasementWall), ByRef segmentTag As String) As List(Of BasementWall)
            Dim OutLIST As New List(Of BasementWall)
            For Each v In C
                If v.WallSegmentTag = segmentTag Then
                    If v.ZBASE = Me.TopElevation Then
                        OutLIST.Add(v)
                    End If
                End If
            Next
            Return OutLIST
        End Function
        ''' <summary>
        ''' Finds walls directly below this one: same segment, with a top equal to this wall's base.
        ''' </summary>
        Public Function ReturnMatchingWallTagAtBot(ByRef C As List(Of BasementWall), ByRef segmentTag As String) As List(Of BasementWall)
            Dim OutLIST As New List(Of BasementWall)
            For Each v In C
                If v.WallSegmentTag = segmentTag Then
                    If v.TopElevation = Me.ZBASE Then
                        OutLIST.Add(v)
                    End If
                End If
            Next
            Return OutLIST
        End Function
        Public Shared Function ListOfBasementwallsConnectedToSlab(ByRef C As List(Of BasementWall), ByRef TAG As String) As List(Of BasementWall)
            Dim OutLIST As New List(Of BasementWall)
            For Each v In C

                ' Exit For stops after the first matching connection, so each wall is added at
                ' most once even when it links to the slab several times.
                For Each V1 In v.SlabConnections

                    If V1.ItemName = TAG Then
                        OutLIST.Add(v)
                        Exit For
                    End If
                Next
            Next
            Return OutLIST
        End Function
        ''' <summary>
        ''' Produces four corner points in the order base-start, top-start, top-end, base-end. A
        ''' ConnectionTypeGeneral other than 0 or 1 yields an empty list.
        ''' </summary>
        Public Function GetFEMnodes(ByRef m As CountryLookup.ProjectModel) As List(Of SlabReinforcement.SlabPoint)
            Dim OUT As New List(Of SlabReinforcement.SlabPoint)


            Select Case NodeDefinitionMode
                Case ModeExplicit
                    If Me.ConnectionTypeGeneral = ModeExplicit Then

                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.StartNode.X, .Y = Me.StartNode.Y, .Z = Me.ZBASE})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.StartNode.X, .Y = Me.StartNode.Y, .Z = Me.TopElevation})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.EndNode.X, .Y = Me.EndNode.Y, .Z = Me.TopElevation})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.EndNode.X, .Y = Me.EndNode.Y, .Z = Me.ZBASE})

                    ElseIf Me.ConnectionTypeGeneral = ModeByWallTag Then
                        Dim ZBaseEND As Double = Me.ZBASE
                        Dim ZTOPEND As Double = Me.TopElevation

                        ' The bottom and top are resolved separately. A slab is used only when the
                        ' connector's ItemIndex equals the resource value and the tag lookup
                        ' succeeds. Otherwise the wall's own elevation is kept.
                        If Me.ConnectionBot.ItemIndex = BinaryResources.GetInt(80) Then
                            Dim TEMPREF = SlabHelpers.Slab.ReturnFromTag(m.DesignSectionLinks, Me.ConnectionBot.ItemName)
                            If TEMPREF IsNot Nothing Then
                                ZBaseEND = TEMPREF.GetCenterElevation(m.TopoSurfaces, m)
                            End If
                        End If

                        If Me.ConnectionTop.ItemIndex = BinaryResources.GetInt(80) Then
                            Dim TEMPREF = SlabHelpers.Slab.ReturnFromTag(m.DesignSectionLinks, Me.ConnectionTop.ItemName)
                            If TEMPREF IsNot Nothing Then
                                ZTOPEND = TEMPREF.GetCenterElevation(m.TopoSurfaces, m)
                            End If
                        End If

                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.StartNode.X, .Y = Me.StartNode.Y, .Z = ZBaseEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.StartNode.X, .Y = Me.StartNode.Y, .Z = ZTOPEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.EndNode.X, .Y = Me.EndNode.Y, .Z = ZTOPEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = Me.EndNode.X, .Y = Me.EndNode.Y, .Z = ZBaseEND})


                    End If

                Case ModeByWallTag

                    ' As in SetDrawingNodes, this refreshes StartNode and EndNode as a side
                    ' effect, but Perimeter is not rebuilt here.
                    Dim TEMPNODE = -1
                    Dim outts = m.GetWallSegmentByTag(Me.WallSegmentTag, TEMPNODE)

                    If outts IsNot Nothing Then
                        Me.StartNode = outts.GetStartVertexDX(m.Nodes, m.Connectors)
                        Me.EndNode = outts.GetEndVertexDX(m.Nodes, m.Connectors)
                    End If
                    ' X1 and X2 are read after the refresh, so the points follow the segment's
                    ' current vertices.
                    Dim X1 = Me.StartNode.X
                    Dim X2 = Me.EndNode.X


                    If Me.ConnectionTypeGeneral = ModeExplicit Then

                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X1, .Y = Me.StartNode.Y, .Z = Me.ZBASE})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X1, .Y = Me.StartNode.Y, .Z = Me.TopElevation})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X2, .Y = Me.EndNode.Y, .Z = Me.TopElevation})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X2, .Y = Me.EndNode.Y, .Z = Me.ZBASE})

                    ElseIf Me.ConnectionTypeGeneral = ModeByWallTag Then
                        Dim ZBaseEND As Double = Me.ZBASE
                        Dim ZTOPEND As Double = Me.TopElevation
                        If Me.ConnectionBot.ItemIndex = BinaryResources.GetInt(80) Then
                            Dim TEMPREF = SlabHelpers.Slab.ReturnFromTag(m.DesignSectionLinks, Me.ConnectionBot.ItemName)
                            If TEMPREF IsNot Nothing Then
                                ZBaseEND = TEMPREF.GetCenterElevation(m.TopoSurfaces, m)
                            End If
                        End If

                        If Me.ConnectionTop.ItemIndex = BinaryResources.GetInt(80) Then
                            Dim TEMPREF = SlabHelpers.Slab.ReturnFromTag(m.DesignSectionLinks, Me.ConnectionTop.ItemName)
                            If TEMPREF IsNot Nothing Then
                                ZTOPEND = TEMPREF.GetCenterElevation(m.TopoSurfaces, m)
                            End If
                        End If

                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X1, .Y = Me.StartNode.Y, .Z = ZBaseEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X1, .Y = Me.StartNode.Y, .Z = ZTOPEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X2, .Y = Me.EndNode.Y, .Z = ZTOPEND})
                        OUT.Add(New SlabReinforcement.SlabPoint With {.X = X2, .Y = Me.EndNode.Y, .Z = ZBaseEND})

                    End If

            End Select

            Return OUT
        End Function

    End Class
End Module
