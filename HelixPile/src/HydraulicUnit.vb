' Converts a strut's settings between XML elements and its fields, plus the plate and connector
' blocks nested inside them. ReadXML walks the strut's child elements and matches each by local
' name. Scalar values are converted from inner text into fields, and nested elements are handed
' with their own child nodes to helper readers that fill the matching member. The plate writer and
' reader use the same tag names, so a written plate block reads back into the same fields. The
' connector writer emits one element per connector value under a caller-chosen element name.
Imports System.Xml

Partial Module StrutModel

Partial Public Class Strut


#Region "Read from file"

    ''' <summary>
    ''' Child elements whose names match no case are skipped and leave their fields unchanged. A
    ''' repeated scalar tag overwrites the earlier value. Text that CBool, CInt or CDbl cannot
    ''' convert throws partway through, and fields assigned before that point keep their new values.
    ''' CInt and CDbl parse using the current culture's number format.
    ''' </summary>
    Public Sub ReadXML(ByRef Children As XmlNodeList)

        Dim Child As XmlNode
        For Each Child In Children

            Select Case Child.LocalName
                Case "Name" : Me.Name = Child.InnerText

                Case "TAG" : Me.TAG = Child.InnerText

                Case "Manufacturer" : Me.Manufacturer = Child.InnerText

                Case "MainStrutSection"
                    ' Each member is passed by reference, so assignments made by the helper land
                    ' in this strut's own section, plate or connector.
                    StrutFunctions.ReadStrutXML(Child.ChildNodes, Me.MainStrutSection)

                Case "StartPlate"
                    ReadStrutPlateStiffenerConnection(Child.ChildNodes, Me.StartPlate)

                Case "EndPlate"
                    ReadStrutPlateStiffenerConnection(Child.ChildNodes, Me.EndPlate)

                Case "StartStrutPlate"
                    ReadStrutPlateStiffenerConnection(Child.ChildNodes, Me.StartStrutPlate)

                Case "EndStrutPlate"
                    ReadStrutPlateStiffenerConnection(Child.ChildNodes, Me.EndStrutPlate)

                Case "StartConnector"
                    ReadStrutConnector(Child.ChildNodes, Me.StartConnector)

                Case "EndConnector"
                    ReadStrutConnector(Child.ChildNodes, Me.EndConnector)

                ' CBool accepts "True" and "False", which are the strings produced when the
                ' writers here pass Boolean fields to WriteElementString.
                Case "UseJack" : Me.UseJack = CBool(Child.InnerText)

                Case "JackType" : Me.JackType = CInt(Child.InnerText)

                Case "Lhydraulics" : Me.Lhydraulics = CDbl(Child.InnerText)

                Case "Ahydraulics" : Me.Ahydraulics = CDbl(Child.InnerText)

                Case "Efluid" : Me.Efluid = CDbl(Child.InnerText)

                Case "Dhydraulic" : Me.Dhydraulic = CDbl(Child.InnerText)

                Case "DhydInner" : Me.DhydInner = CDbl(Child.InnerText)

                Case "LHydraulicUnit" : Me.LHydraulicUnit = CDbl(Child.InnerText)

                Case "HYD_Lmax" : Me.HYD_Lmax = CDbl(Child.InnerText)

                Case "HYD_Lmin" : Me.HYD_Lmin = CDbl(Child.InnerText)

                Case "HYD_Lout" : Me.HYD_Lout = CDbl(Child.InnerText)

                Case "NumberOfHydraulicUnits" : Me.NumberOfHydraulicUnits = CInt(Child.InnerText)

                Case "Lconnect" : Me.Lconnect = CDbl(Child.InnerText)

                Case "STDL"
                    ' Unlike the other nested cases, this one passes the whole node rather than
                    ' its child nodes, and the tag name STDL differs from the field name.
                    XmlStore.ReadDoubleListFromXML(Child, Me.StandardLengths)

                Case "TransitionsAreSymmetrical" : Me.TransitionsAreSymmetrical = CBool(Child.InnerText)

                Case "LeftTransitions"
                    ReadStrutTransitionListXML(Child.ChildNodes, Me.LeftTransitions)

                Case "RightTransitions"
                    ReadStrutTransitionListXML(Child.ChildNodes, Me.RightTransitions)

                Case "HasRatedStrength" : Me.HasRatedStrength = CBool(Child.InnerText)

                Case "Pall" : Me.Pall = CDbl(Child.InnerText)

                Case "Pyield" : Me.Pyield = CDbl(Child.InnerText)

                Case "FySteel" : Me.FySteel = CDbl(Child.InnerText)

                Case "CapProfiles"
                    ReadStrutCapacityEnvelopeProfilesXML(Child.ChildNodes, Me.CapProfiles)

            End Select

        Next
    End Sub
    ''' <summary>
    ''' Each field is converted implicitly to a string when it is written. The data-type attribute
    ''' defaults to "info", and ReadStrutPlateStiffenerConnection ignores it. The reader matches
    ''' elements by name, so changing the order here does not affect reading back.
    ''' </summary>
    Public Shared Sub WriteStrutPlateStiffenerConnection(ByRef writer As XmlWriter, ByRef elementName As String, ByRef plate As StrutPlate, Optional ByRef dataType As String = "info")
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString("data-type", dataType)
        writer.WriteElementString("UsePlate", plate.UsePlate)
        writer.WriteElementString("ShapeType", plate.ShapeType)
        ' The tag names LstBot, Bpl and Dpl map to BottomLength, PlateWidth and PlateDepth. A tag
        ' renamed here must also be renamed in the reader's matching case, or the field is
        ' silently skipped on load.
        writer.WriteElementString("LstBot", plate.BottomLength)
        writer.WriteElementString("LstTop", plate.LstTop)
        writer.WriteElementString("Dstiff1", plate.Dstiff1)
        writer.WriteElementString("tStiff", plate.tStiff)
        writer.WriteElementString("Bpl", plate.PlateWidth)
        writer.WriteElementString("Dpl", plate.PlateDepth)
        writer.WriteElementString("Tplate", plate.Tplate)
        writer.WriteElementString("Nstiff", plate.Nstiff)
        writer.WriteElementString("HasStiffeners", plate.HasStiffeners)
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' This method mirrors the writer above, tag for tag. Missing tags leave the plate's current
    ''' values in place, so a partial block updates only the fields it contains.
    ''' </summary>
    Public Shared Sub ReadStrutPlateStiffenerConnection(ByRef nodes As XmlNodeList, ByRef plate As StrutPlate)

        Dim Child As XmlNode
        For Each Child In nodes

            Select Case Child.LocalName

                Case "UsePlate" : plate.UsePlate = CBool(Child.InnerText)
                Case "ShapeType" : plate.ShapeType = CInt(Child.InnerText)
                Case "LstBot" : plate.BottomLength = CDbl(Child.InnerText)
                Case "LstTop" : plate.LstTop = CDbl(Child.InnerText)
                Case "Dstiff1" : plate.Dstiff1 = CDbl(Child.InnerText)
                Case "tStiff" : plate.tStiff = CDbl(Child.InnerText)
                Case "Bpl" : plate.PlateWidth = CDbl(Child.InnerText)
                Case "Dpl" : plate.PlateDepth = CDbl(Child.InnerText)
                Case "Tplate" : plate.Tplate = CDbl(Child.InnerText)
                Case "Nstiff" : plate.Nstiff = CInt(Child.InnerText)
                Case "HasStiffeners" : plate.HasStiffeners = CBool(Child.InnerText)

            End Select

        Next

    End Sub


    ''' <summary>
    ''' The connector block carries the same data-type attribute as a plate block. The short tags
    ''' tP, D and B hold PlateThickness, Depth and Width.
    ''' </summary>
    Public Shared Sub WriteStrutConnector(ByRef writer As XmlWriter,
                                           ByRef elementName As String,
                                           ByRef connector As StrutConnector2,
                                           Optional ByRef dataType As String = "info")
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString("data-type", dataType)
        writer.WriteElementString("Type", connector.Type)
        writer.WriteElementString("ID", connector.ID)
        writer.WriteElementString("tP", connector.PlateThickness)
        writer.WriteElementString("D", connector.Depth)
        writer.WriteElementString("B", connector.Width)
        writer.WriteElementString("Npl_Start", connector.Npl_Start)
        writer.WriteElementString("Npl_Strut", connector.Npl_Strut)
        writer.WriteEndElement()
    End Sub

#End Region


End Class

End Module
