' Serializes strut connectors, strut transitions and capacity-envelope profiles to and from XML,
' with one child element per field. Each writer opens an element named by its key, stamps a JumpTo
' attribute, writes the fields and closes the element. List writers nest one child per entry.
' Readers match child elements by local name and assign their text to fields, so element order
' does not matter and unknown elements are skipped.
Partial Module StrutModel

    Partial Public Class Strut

        ''' <summary>
        ''' Each recognised child's text is assigned through implicit conversion from String, so
        ''' text that does not convert to the field's type throws. Fields with no matching element
        ''' keep their current values, and if an element repeats, the last occurrence wins.
        ''' </summary>
        Shared Sub ReadStrutConnector(ByRef PropertiesNode As Xml.XmlNodeList, ByRef Connector As StrutConnector2)
            For Each xN As Xml.XmlNode In PropertiesNode
                Select Case xN.LocalName
                    Case "Type" : Connector.Type = xN.InnerText
                    Case "ID" : Connector.ID = xN.InnerText
                    Case "tP" : Connector.PlateThickness = xN.InnerText
                    Case "D" : Connector.Depth = xN.InnerText
                    Case "B" : Connector.Width = xN.InnerText
                    Case "Npl_Start" : Connector.Npl_Start = xN.InnerText
                    Case "Npl_Strut" : Connector.Npl_Strut = xN.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes one Item child per transition in list order. An empty list still produces the key
        ''' element with its JumpTo attribute and no children.
        ''' </summary>
        Shared Sub WriteStrutTransitionListToXML(ByRef writer As Xml.XmlWriter, ByRef key As String, ByRef List As List(Of StrutTransition), Optional ByRef Info As String = "info")
            writer.WriteStartElement(key)
            ' The attribute must come before any child element, because XmlWriter only accepts
            ' attributes directly after WriteStartElement.
            writer.WriteAttributeString("JumpTo", Info)
            Dim c As Integer = -1
            For Each tr As StrutTransition In List
                c += 1
                ' No Info is passed here, so every Item gets the default JumpTo value "info".
                WriteStrutTransitionToXML(writer, "Item", tr)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The element names must match the cases in ReadStrutTransitionXML, for example Length as
        ''' L and WebThickness as t. Numeric and boolean fields become element text by implicit
        ''' conversion to String.
        ''' </summary>
        Shared Sub WriteStrutTransitionToXML(ByRef writer As Xml.XmlWriter, ByRef key As String, ByRef Transition As StrutTransition, Optional ByRef Info As String = "info")
            writer.WriteStartElement(key)
            writer.WriteAttributeString("JumpTo", Info)
            writer.WriteElementString("ID", Transition.ID)
            writer.WriteElementString("ShapeType", Transition.ShapeType)
            writer.WriteElementString("L", Transition.Length)
            writer.WriteElementString("D_start", Transition.Dstart)
            writer.WriteElementString("D_end", Transition.Dend)
            writer.WriteElementString("B_start", Transition.Bstart)
            writer.WriteElementString("B_end", Transition.Bend)
            writer.WriteElementString("ConnectionFlangeStart", Transition.ConnectionFlangeStart)
            writer.WriteElementString("ConnectionFlangeEnd", Transition.ConnectionFlangeEnd)
            writer.WriteElementString("tFlanges", Transition.tFlanges)
            writer.WriteElementString("t", Transition.WebThickness)
            writer.WriteElementString("HasStiffenersStart", Transition.HasStiffenersStart)
            writer.WriteElementString("HasStiffenersEnd", Transition.HasStiffenersEnd)
            writer.WriteElementString("StiffennersConnect", Transition.StiffennersConnect)
            writer.WriteElementString("Lstiff1", Transition.Lstiff1)
            writer.WriteElementString("Lstiff2", Transition.Lstiff2)
            writer.WriteElementString("Dstiff1", Transition.Dstiff1)
            writer.WriteElementString("Dstiff2", Transition.Dstiff2)
            writer.WriteElementString("Tstiff", Transition.Tstiff)
            writer.WriteElementString("Nstiffeners", Transition.Nstiffeners)
            writer.WriteElementString("Nitems", Transition.Nitems)
            writer.WriteElementString("Offset", Transition.Offset)
            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Clears the list first, so on return it holds only the transitions read from this node
        ''' list, in document order. A node list with no Item children leaves it empty.
        ''' </summary>
        Shared Sub ReadStrutTransitionListXML(ByRef PropertiesNode As Xml.XmlNodeList, ByRef List As List(Of StrutTransition))
            List.Clear()
            For Each xN As Xml.XmlNode In PropertiesNode
                Select Case xN.LocalName
                    Case "Item"
                        Dim Transition As New StrutTransition
                        ' Each Item fills a fresh StrutTransition, so fields missing from that
                        ' Item keep a new instance's defaults rather than values from the previous
                        ' entry.
                        ReadStrutTransitionXML(xN.ChildNodes, Transition)
                        List.Add(Transition)
                End Select
            Next
        End Sub

        Shared Sub ReadStrutTransitionXML(ByRef PropertiesNode As Xml.XmlNodeList, ByRef Transition As StrutTransition)
            For Each xN As Xml.XmlNode In PropertiesNode
                Select Case xN.LocalName
                    Case "ID" : Transition.ID = xN.InnerText
                    Case "ShapeType" : Transition.ShapeType = xN.InnerText
                    Case "L" : Transition.Length = xN.InnerText
                    Case "D_start" : Transition.Dstart = xN.InnerText
                    Case "D_end" : Transition.Dend = xN.InnerText
                    Case "B_start" : Transition.Bstart = xN.InnerText
                    Case "B_end" : Transition.Bend = xN.InnerText
                    Case "ConnectionFlangeStart" : Transition.ConnectionFlangeStart = xN.InnerText
                    Case "ConnectionFlangeEnd" : Transition.ConnectionFlangeEnd = xN.InnerText
                    Case "tFlanges" : Transition.tFlanges = xN.InnerText
                    Case "t" : Transition.WebThickness = xN.InnerText
                    Case "HasStiffenersStart" : Transition.HasStiffenersStart = xN.InnerText
                    Case "HasStiffenersEnd" : Transition.HasStiffenersEnd = xN.InnerText
                    Case "StiffennersConnect" : Transition.StiffennersConnect = xN.InnerText
                    Case "Lstiff1" : Transition.Lstiff1 = xN.InnerText
                    Case "Lstiff2" : Transition.Lstiff2 = xN.InnerText
                    Case "Dstiff1" : Transition.Dstiff1 = xN.InnerText
                    Case "Dstiff2" : Transition.Dstiff2 = xN.InnerText
                    Case "Tstiff" : Transition.Tstiff = xN.InnerText
                    Case "Nstiffeners" : Transition.Nstiffeners = xN.InnerText
                    Case "Nitems" : Transition.Nitems = xN.InnerText
                    Case "Offset" : Transition.Offset = xN.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The list element's JumpTo is fixed at "DefaultEnvelope" rather than taken from a
        ''' parameter.
        ''' </summary>
        Shared Sub WriteStrutCapacityEnvelopeProfilesToXML(ByRef writer As Xml.XmlWriter, ByRef key As String, ByRef profiles As List(Of CapProfile))
            writer.WriteStartElement(key)
            writer.WriteAttributeString("JumpTo", "DefaultEnvelope")
            ' c starts at -1 and is incremented before use, so profiles are numbered from zero.
            ' The Integer is converted to the String info parameter, giving the first Profile a
            ' JumpTo of "0", the second "1", and so on.
            Dim c As Integer = -1
            For Each p As CapProfile In profiles
                c += 1
                WriteStrutCapacityEnvelopeProfileToXML(writer, "Profile", p, c)
            Next
            writer.WriteEndElement()
        End Sub

        Shared Sub ReadStrutCapacityEnvelopeProfilesXML(ByRef PropertiesNode As Xml.XmlNodeList, ByRef profiles As List(Of CapProfile))
            ' Rebuilds profiles from scratch and takes only Profile children, reading each into a
            ' new CapProfile.
            profiles.Clear()
            For Each xN As Xml.XmlNode In PropertiesNode
                Select Case xN.LocalName
                    Case "Profile"
                        Dim p As New CapProfile
                        ReadStrutCapacityEnvelopeProfileXML(xN.ChildNodes, p)
                        profiles.Add(p)
                End Select
            Next
        End Sub


        Shared Sub WriteStrutCapacityEnvelopeProfileToXML(ByRef writer As Xml.XmlWriter, ByRef key As String, ByRef s As CapProfile, ByRef info As String)
            writer.WriteStartElement(key)
            writer.WriteAttributeString("JumpTo", info)
            writer.WriteElementString("profileName", s.Name)
            ' The start and end pin flags are stored under the element names DT and normalized, so
            ' a reader of this format has to use those same names.
            writer.WriteElementString("DT", s.IsStartPinned)
            writer.WriteElementString("normalized", s.IsEndPinned)
            ' The pressure and length arrays follow the scalar fields, written by
            ' XmlStore.WriteDoubleArrayToXM as the child elements P and L.
            XmlStore.WriteDoubleArrayToXM(writer, "P", s.Pressures, "info")
            XmlStore.WriteDoubleArrayToXM(writer, "L", s.Lengths, "info")
            writer.WriteEndElement()
        End Sub


    End Class


End Module
