' Serializes ring check results and their per-joint stress results to XML and reads them back.
' Each list writer opens a named wrapper element with the caller's ID, writes every item with its
' zero-based position as its ID, and then closes the wrapper. The list readers walk a node list,
' build a new object for each child with the expected element name and append it. A ring result
' element nests joint, gasket and erection bolt result lists plus a formula block, so reading
' recurses into each through its own list reader.
Imports System.Xml

Partial Module SegmentalJointTools
    Partial Public Class RingCheckResults



        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef ls As List(Of RingCheckResults), ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalJointResultHolderList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            ' The counter starts at -1 and is incremented before each write, so the first item
            ' gets ID 0, the second 1, and so on; an empty list yields only the wrapper with its
            ' ID attribute.
            Dim i = -1
            For Each v In ls
                i += 1
                v.WriteToXML(w, i)
            Next


            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef arg As Xml.XmlNodeList, ByRef ls As List(Of RingCheckResults))

            For Each n As Xml.XmlNode In arg

                ' Only children named SegmentalJointResultHolder become results; whitespace,
                ' comments and other element names are skipped. New items are appended, so entries
                ' already in ls stay in front.
                Select Case n.LocalName
                    Case "SegmentalJointResultHolder"
                        Dim nl = New RingCheckResults
                        nl.ReadXML(n.ChildNodes)
                        ls.Add(nl)
                End Select


            Next
        End Sub
        ''' <summary>
        ''' Fills fields from child elements matched by local name, assigning each element's text
        ''' and relying on implicit conversion to the field's type; unknown names are ignored and
        ''' absent elements leave their fields unchanged.
        ''' </summary>
        Public Sub ReadXML(ByRef arg As Xml.XmlNodeList)

            For Each n As Xml.XmlNode In arg
                Select Case n.LocalName

                    Case "RingIndex"
                        RingIndex = n.InnerText
                    Case "RingTemplate"
                        RingTemplate = n.InnerText
                    Case "ContactResistance"
                        ContactResistance = n.InnerText
                    Case "ContactTBMstress"
                        ContactTBMstress = n.InnerText
                    Case "RAT_ContactStress"
                        RAT_ContactStress = n.InnerText
                    Case "BurstForceVertical"
                        BurstForceVertical = n.InnerText
                    Case "BurstForceCircumferencial"
                        BurstForceCircumferencial = n.InnerText
                    Case "MinReinfBurstingLong"
                        MinReinfBurstingLong = n.InnerText
                    Case "MinReinfBurstingRadial"
                        MinReinfBurstingRadial = n.InnerText
                    Case "EdgeShearStressMax"
                        EdgeShearStressMax = n.InnerText
                    Case "HoopEdgeConcreteShearStrength"
                        HoopEdgeConcreteShearStrength = n.InnerText
                    Case "MTmax"
                        MTmax = n.InnerText
                    Case "FSTorsion_Friction"
                        FSTorsion_Friction = n.InnerText
                    Case "FSTorsion_ConcreteShear"
                        FSTorsion_ConcreteShear = n.InnerText
                    ' The stored element name MTmaxVc differs from the field it fills, so renaming
                    ' either side alone breaks reading back.
                    Case "MTmaxVc"
                        MaxTorqueVc = n.InnerText
                    ' Nested lists are appended to the existing JointResults, GasketResults and
                    ' ErectionBoltResults rather than replacing them, so reading twice into one
                    ' object duplicates their entries.
                    Case "SegmentalJointResultsList"
                        JointStress.ReadXMLlist(n.ChildNodes, JointResults)

                    Case "GasketResultsList"
                        GasketResult.ReadXMLlist(n.ChildNodes, GasketResults)
                    Case "ErectionBoltResultsList"
                        ErectionBoltResult.ReadXMLlist(n.ChildNodes, ErectionBoltResults)
                    Case "RingDesignXML"
                        MyXML.ReadXML(n.ChildNodes)

                End Select
            Next

        End Sub
    End Class
    Partial Public Class JointStress
        ''' <summary>
        ''' Writes one joint as an element holding the scalars as text elements, the six double
        ''' lists as named ArrayOfDouble blocks and then the ring transfer line. The default element
        ''' name is the one JointStress.ReadXMLlist looks for.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "SegmentalJointResults")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("THETA", THETA)
            w.WriteElementString("SegmentStartIndex", SegmentStartIndex)
            w.WriteElementString("SegmentEndIndex", SegmentEndIndex)
            w.WriteElementString("zFactor", zFactor)
            w.WriteElementString("iNODE", iNODE)
            w.WriteElementString("tEffective", tEffective)
            XmlStore.WriteDoubleListToXML(w, "P", AxialForces, "ArrayOfDouble")
            XmlStore.WriteDoubleListToXML(w, "M", MomentList, "ArrayOfDouble")
            XmlStore.WriteDoubleListToXML(w, "THETArot", THETArot, "ArrayOfDouble")
            XmlStore.WriteDoubleListToXML(w, "StressBlockDC", StressBlockDC, "ArrayOfDouble")
            XmlStore.WriteDoubleListToXML(w, "edgeShearStress", edgeShearStress, "ArrayOfDouble")
            XmlStore.WriteDoubleListToXML(w, "edgeShearStrength", edgeShearStrength, "ArrayOfDouble")
            WallStressCalculator.WallData.WriteRTlineToXML(w, RingTransfer, "RT", "RT")
            ' The Checks block is written only when a formula list exists.
            If Not MyXML.Formulas Is Nothing Then XmlStore.WriteStringListToXML(w, "Checks", MyXML.Formulas)
            w.WriteEndElement()
        End Sub
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef ls As List(Of JointStress), ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalJointResultsList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            Dim i = -1
            For Each v In ls
                i += 1
                v.WriteToXML(w, i)
            Next


            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef arg As Xml.XmlNodeList, ByRef ls As List(Of JointStress))

            For Each n As Xml.XmlNode In arg

                Select Case n.LocalName
                    ' This matches the default element name from WriteToXML; items written under a
                    ' custom GENNAME are not read back here.
                    Case "SegmentalJointResults"
                        Dim nl = New JointStress
                        nl.ReadXML(n.ChildNodes)
                        ls.Add(nl)
                End Select


            Next
        End Sub



        Public THETA As Double
        Public SegmentStartIndex As Integer
        Public SegmentEndIndex As Integer

        Public Geometry As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint()
        Public RingTransfer As SectionGeometry.RtLine = New SectionGeometry.RtLine()
        Public iNODE As Integer = -1
        Public tEffective As Double
        ''' <summary>
        ''' Each name in this declaration gets its own new list, so the six series never share
        ''' storage.
        ''' </summary>
        Public AxialForces, MomentList, THETArot, StressBlockDC, edgeShearStress, edgeShearStrength As New List(Of Double)
        Public zFactor As Double = 0.5
        Public MyXML As FormulaFormatting.FractionBuilder = New FormulaFormatting.FractionBuilder
    End Class


End Module
