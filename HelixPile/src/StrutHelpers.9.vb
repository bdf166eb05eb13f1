Partial Module StrutHelpers
    Partial Public Class Strut


        'it will also return the nodes to draw
        Function GetStubEndStartCoordinates(ByRef project As CountryLookup.ProjectModel) As List(Of NodeTools.Node)

            ' Finds the steel connection in project.Ledgers for this strut's Tag and the tag of
            ' the waler at WL2_Index. Its ConnectionBeamType and Stub_L set the stub point below.
            Dim match As ConnectionLayout.SteelConnection = ConnectionLayout.SteelConnection.ReturnMatch(project.Ledgers, Tag, project.Walers(WL2_Index).Tag)

            Dim stubNode As New NodeTools.Node(False)
            Dim startNode As New NodeTools.Node(False)
            Dim endNode As New NodeTools.Node(False)

            startNode = project.Nodes(StartNodeIndex).Clone(False)
            ' With a negative EndNodeIndex, endNode stays the blank node made above, so
            ' SetStartAndEndNodes alone decides the end.
            If EndNodeIndex >= 0 Then endNode = project.Nodes(EndNodeIndex).Clone(False)
            Dim SKEW1 As Double = 0.0
            Dim SKEW2 As Double = 0.0


            If GENERALTYPE = 3 Then
            Else
                ' -----> to know if want to use the wall skew
                If UseWaleN1 Then
                    Dim swta As Double = OFFset1
                End If
                If UseWaleN2 Then
                    Dim swta As Double = OFFset2
                End If
            End If

            ' Only GENERALTYPE 4 gets a skew. Both ends take the horizontal angle, in radians, of
            ' the waler at WL1_Index, and every other type passes 0 for both.
            If GENERALTYPE = 4 Then
                SKEW1 = project.Walers(WL1_Index).GetHorizontalAngleRAD(project.Nodes, project.Connectors, project.WallPerimeters, False)
                SKEW2 = SKEW1
            End If


            Dim startFlag As Boolean
            Dim endFlag As Boolean
            ' This first call, with True, sets startNode and endNode and reports through startFlag
            ' and endFlag how each end was placed.
            SetStartAndEndNodes(startNode, endNode, project.Nodes, SKEW1, SKEW2, project.WallPerimeters, project.Walers, True, project, startFlag, endFlag)
            'check if there is an error because of the wall angle, then cancel insertion
            If endFlag = False Then
                'this method didn't work 
                GetStubEndStartCoordinates = Nothing
                ' Callers receive Nothing, not an empty list, so they must test for it before
                ' drawing.
                Exit Function
            End If

            Dim adjustedStart As New NodeTools.Node(False)
            Dim adjustedEnd As New NodeTools.Node(False)
            ' Past the exit above, endFlag is True, so this condition holds on every path that
            ' reaches it. The second call, with False, therefore always fills adjustedStart and
            ' adjustedEnd.
            If (startFlag Or endFlag) Then
                SetStartAndEndNodes(adjustedStart, adjustedEnd, project.Nodes, SKEW1, SKEW2, project.WallPerimeters, project.Walers, False, project, False, False)
            End If


            Dim distance As Double = GeometryHelpers.Node_DistancePlan(startNode, endNode)

            ' Beam type 3 puts the stub point straight over the end node, at the start node's
            ' elevation.
            If match.ConnectionBeamType = 3 Then
                stubNode.X = endNode.X
                stubNode.Y = endNode.Y
                stubNode.Z = startNode.Z
            Else
                ' Moves from the end node toward the start node by Stub_L times GeneralInfo.x of
                ' plan length, and Z follows the same fraction. For example, end (0,0,0), start
                ' (10,0,2) and a scaled stub of 2 give a fraction of 0.2 and a stub point of
                ' (2,0,0.4).
                stubNode.X = endNode.X + (match.Stub_L * project.GeneralInfo.x) / distance * (startNode.X - endNode.X)
                stubNode.Y = endNode.Y + (match.Stub_L * project.GeneralInfo.x) / distance * (startNode.Y - endNode.Y)
                stubNode.Z = endNode.Z + (match.Stub_L * project.GeneralInfo.x) / distance * (startNode.Z - endNode.Z)
            End If

            Dim nodes As New List(Of NodeTools.Node)
            ' The list holds the end node from the second call first, then the stub point, which
            ' was built from the first call's nodes.
            nodes.Add(adjustedEnd.Clone(False))
            nodes.Add(stubNode.Clone(False))

            GetStubEndStartCoordinates = nodes

        End Function

    End Class

    ''' <summary>
    ''' A hydraulic component held in Strut.HYDcomponents. All six fields travel through XML and
    ''' through a separated string, and Type picks the description text.
    ''' </summary>
    Public Class HydraulicComponent

        Public Const TypeZero = 0
        Public Const TypeOne = 1
        Public Const TypeThree = 3
        Public Type As Integer
        Public Length As Double
        Public LengthOut As Double
        Public isReverse As Boolean = False
        Public rangeMin As Double
        Public rangeMax As Double


        Function clone() As WalerAnalysis.HydComponent
            Dim copy As New WalerAnalysis.HydComponent
            copy.Type = Type
            copy.Length = Length
            copy.LengthOut = LengthOut
            copy.isReverse = isReverse
            copy.rangeMin = rangeMin
            copy.rangeMax = rangeMax
            clone = copy
        End Function

        ''' <summary>
        ''' count is written as given, not taken from items.Count. Each item becomes a "KD" element
        ''' whose ID is its zero-based position.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef elementName As String, ByRef count As String, ByRef items As List(Of HydraulicComponent))
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("Count", count)
            Dim index As Integer = -1
            For Each item In items
                index += 1
                item.WriteToXML(writer, "KD", index)
            Next

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' items is emptied first, and only "KD" children are read, in document order; their ID
        ''' attributes are ignored.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef items As List(Of HydraulicComponent))
            items.Clear()
            For Each node As Xml.XmlNode In nodes

                Dim Name As String = node.LocalName

                Select Case Name
                    Case "KD"
                        Dim item As New HydraulicComponent
                        item.ReadXML(node.ChildNodes)
                        items.Add(item)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' These element names must match the cases in ReadXML, and values become text by implicit
        ''' conversion.
        ''' </summary>
        Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Type", Type)
            wn.WriteElementString("Length", Length)
            wn.WriteElementString("LengthOut", LengthOut)
            wn.WriteElementString("IsReverse", isReverse)
            wn.WriteElementString("rangeMin", rangeMin)
            wn.WriteElementString("rangeMax", rangeMax)
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Absent elements leave a field unchanged and unknown names are skipped. Text that cannot
        ''' convert to the field's type throws.
        ''' </summary>
        Sub ReadXML(ByRef r As Xml.XmlNodeList)

            For Each node As Xml.XmlNode In r

                Dim Name As String = node.LocalName
                Select Case Name
                    Case "Type" : Type = node.InnerText
                    Case "Length" : Length = node.InnerText
                    Case "LengthOut" : LengthOut = node.InnerText
                    Case "IsReverse" : isReverse = node.InnerText
                    Case "rangeMin" : rangeMin = node.InnerText
                    Case "rangeMax" : rangeMax = node.InnerText
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Fields are joined with sep in the order FromString reads them back.
        ''' </summary>
        Function ToString(ByRef tu As Double, ByRef sep As String) As String
            ToString = Type & sep & Length & sep & LengthOut & sep & isReverse & sep & rangeMin & sep & rangeMax & ""
        End Function
        ''' <summary>
        ''' index_0 goes by reference to each GetTextToCharNew call, so it can carry the read
        ''' position from field to field.
        ''' </summary>
        Sub FromString(ByRef index_0 As Integer, ByRef mystr As String, ByRef sep As String, ByRef tu As Double)
            Type = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
            Length = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
            LengthOut = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
            isReverse = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
            rangeMin = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
            rangeMax = UnitConversions.GetTextToCharNew(mystr, index_0, sep)
        End Sub

        ''' <summary>
        ''' Types 1 and 3 give the same text, and any other Type leaves the result Nothing.
        ''' </summary>
        Public Function getDescription() As String
            Select Case Type
                Case TypeZero
                    getDescription = String.Format("Length to {0}", Length)
                Case TypeOne
                    getDescription = String.Format("St {0}", Length)
                Case TypeThree
                    getDescription = String.Format("St {0}", Length)
            End Select
        End Function

    End Class

End Module
