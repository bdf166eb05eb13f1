' Converts cost parameter records for walls, struts, slabs and wales between XML and in-memory
' records. Each writer opens an element whose name the caller supplies, adds an empty marker
' attribute, writes one child element per field and closes the element. Each reader walks a node's
' children, matches each child's local name to a field and ignores names it does not know. Missing
' elements leave the field's value as it was in the record passed in. Text that CDbl, CInt or
' CBool cannot convert throws an exception partway through, so fields read before that point keep
' their new values.
Imports System.Xml

Partial Module CostReports
    Public Sub ReadWallCostToXML(ByRef Node As XmlNode, ByRef Cost As WallCost) 'reads xml info for costing parameters
        ' Set to 1 before the loop so a file without an SW_RebarMatMultiplier element gives a
        ' multiplier of 1 and not whatever the record held before. A matching element later in the
        ' loop overrides it.
        Cost.SW_RebarMatMultiplier = 1
        ' Enumerating the node yields its child nodes. Matching uses LocalName, so a namespace
        ' prefix does not matter, but case does. If an element name repeats, the last one wins.
        For Each ChildNode As XmlNode In Node
            Select Case ChildNode.LocalName
                Case "SP_Type" : Cost.SP_Type = CInt(ChildNode.InnerText)
                ' Array-valued fields are filled by XmlStore.ReadDoubleArrayFromXML, which
                ' receives the child node and the target field.
                Case "SP_INST" : XmlStore.ReadDoubleArrayFromXML(ChildNode, Cost.SP_INST)
                Case "SP_Lagging_I" : Cost.SP_Lagging_I = CDbl(ChildNode.InnerText)
                Case "SP_Lagging_M" : Cost.SP_Lagging_M = CDbl(ChildNode.InnerText)
                Case "SP_ST_D" : Cost.SP_ST_D = CDbl(ChildNode.InnerText)
                Case "SCP_Type" : Cost.SCP_Type = CInt(ChildNode.InnerText)
                Case "SCP_INST" : XmlStore.ReadDoubleArrayFromXML(ChildNode, Cost.SCP_INST)
                Case "SCP_ST_D" : Cost.SCP_ST_D = CDbl(ChildNode.InnerText)
                Case "SHP_Type" : Cost.SHP_Type = CInt(ChildNode.InnerText)
                Case "SHP_INST" : XmlStore.ReadDoubleArrayFromXML(ChildNode, Cost.SHP_INST)
                Case "SHP_MAT" : XmlStore.ReadDoubleArrayFromXML(ChildNode, Cost.SHP_MAT)
                Case "SHP_ST_D" : Cost.SHP_ST_D = CDbl(ChildNode.InnerText)
                Case "SW_Trench_SOIL" : Cost.SW_Trench_SOIL = CDbl(ChildNode.InnerText)
                Case "SW_Trench_ROCK" : Cost.SW_Trench_ROCK = CDbl(ChildNode.InnerText)
                Case "SW_Tremie_MAT" : Cost.SW_Tremie_MAT = CDbl(ChildNode.InnerText)
                Case "SW_Tremie_INST" : Cost.SW_Tremie_INST = CDbl(ChildNode.InnerText)
                Case "SW_ST_D" : Cost.SW_ST_D = CDbl(ChildNode.InnerText)
                Case "SW_Over" : Cost.SW_Over = CDbl(ChildNode.InnerText)
                Case "SW_M_R" : Cost.SW_M_R = CDbl(ChildNode.InnerText)
                ' CBool accepts "True" or "False" in any case, or numeric text where zero means
                ' False; any other text throws.
                Case "Use_M_Obstruct" : Cost.Use_M_Obstruct = CBool(ChildNode.InnerText)
                Case "M_Obstruct" : Cost.M_Obstruct = CDbl(ChildNode.InnerText)
                ' The one-letter element names f and m map to FactorF and FactorM.
                Case "f" : Cost.FactorF = CDbl(ChildNode.InnerText)
                Case "m" : Cost.FactorM = CDbl(ChildNode.InnerText)
                Case "Use_SizeFactors" : Cost.Use_SizeFactors = CBool(ChildNode.InnerText)
                Case "DoNotAllowLessThan1" : Cost.DoNotAllowLessThan1 = CBool(ChildNode.InnerText)
                Case "SW_RebarMatMultiplier" : Cost.SW_RebarMatMultiplier = CDbl(ChildNode.InnerText)
            End Select
        Next

    End Sub
    Public Sub WriteStrutCostToXML(ByRef XMLWriter As XmlWriter, ByRef Cost As StrutCost, ByRef Name As String)
        ' The caller picks the element name, so the same layout can be stored under several names.
        ' The attribute carries no value, and ReadStrutCostToXML never reads it.
        XMLWriter.WriteStartElement(Name)
        XMLWriter.WriteAttributeString("STR_WALE_MATRIX", "")
        ' Numeric fields are passed where WriteElementString expects strings, so they are
        ' converted to text implicitly. ReadStrutCostToXML reads them back with CDbl.
        XMLWriter.WriteElementString("MAT", Cost.StrutRateA)
        XMLWriter.WriteElementString("CON", Cost.StrutRateB)
        XMLWriter.WriteElementString("INST", Cost.INST)
        XMLWriter.WriteEndElement()
    End Sub

    Public Sub ReadStrutCostToXML(ByRef Node As XmlNode, ByRef Cost As StrutCost)

        For Each ChildNode As XmlNode In Node
            Select Case ChildNode.LocalName
                Case "MAT" : Cost.StrutRateA = CDbl(ChildNode.InnerText)
                Case "CON" : Cost.StrutRateB = CDbl(ChildNode.InnerText)
                Case "INST" : Cost.INST = CDbl(ChildNode.InnerText)
            End Select
        Next
    End Sub
    Public Sub WriteSlabCostToXML(ByRef XMLWriter As XmlWriter, ByRef Cost As SlabCost, ByRef Name As String)

        XMLWriter.WriteStartElement(Name)
        ' C_SLAB_MATRIX is written with an empty value, and ReadSlabCostFromXML ignores
        ' attributes.
        XMLWriter.WriteAttributeString("C_SLAB_MATRIX", "")
        XMLWriter.WriteElementString("R_MAT", Cost.R_MAT)
        XMLWriter.WriteElementString("C_MAT", Cost.C_MAT)
        XMLWriter.WriteElementString("Mties", Cost.Mties)
        XMLWriter.WriteElementString("R_INST", Cost.R_INST)
        XMLWriter.WriteElementString("C_INST", Cost.C_INST)
        XMLWriter.WriteElementString("Mtop", Cost.Mtop)
        XMLWriter.WriteElementString("Conventional", Cost.Conventional)
        XMLWriter.WriteElementString("SW_M", Cost.SW_M)
        XMLWriter.WriteEndElement()

    End Sub
    Public Sub ReadSlabCostFromXML(ByRef Node As XmlNode, ByRef Cost As SlabCost)

        ' Node.ChildNodes gives the same children as enumerating the node directly, as the other
        ' readers do.
        For Each ChildNode As XmlNode In Node.ChildNodes
            Select Case ChildNode.LocalName
                Case "R_MAT" : Cost.R_MAT = CDbl(ChildNode.InnerText)
                Case "C_MAT" : Cost.C_MAT = CDbl(ChildNode.InnerText)
                Case "Mties" : Cost.Mties = CDbl(ChildNode.InnerText)
                Case "R_INST" : Cost.R_INST = CDbl(ChildNode.InnerText)
                Case "C_INST" : Cost.C_INST = CDbl(ChildNode.InnerText)
                Case "Mtop" : Cost.Mtop = CDbl(ChildNode.InnerText)
                ' Conventional is written as the text of a Boolean, "True" or "False", which CBool
                ' converts back.
                Case "Conventional" : Cost.Conventional = CBool(ChildNode.InnerText)
                Case "SW_M" : Cost.SW_M = CDbl(ChildNode.InnerText)
            End Select
        Next

    End Sub
    Public Sub WriteWaleCostToXML(ByRef XMLWriter As XmlWriter, ByRef Cost As WaleCost, ByRef Name As String)
        XMLWriter.WriteStartElement(Name)
        XMLWriter.WriteAttributeString("Wale_Matrix", "")
        XMLWriter.WriteElementString("Include", Cost.Include)
        ' The letters a to d are short element names. In the record, a, b and d are rates, while c
        ' is the Boolean WaleFlag.
        XMLWriter.WriteElementString("a", Cost.WaleRateA)
        XMLWriter.WriteElementString("b", Cost.WaleRateB)
        XMLWriter.WriteElementString("INST", Cost.INST)
        XMLWriter.WriteElementString("c", Cost.WaleFlag)
        XMLWriter.WriteElementString("d", Cost.WaleRateD)
        XMLWriter.WriteEndElement()
    End Sub

    Public Sub ReadWaleCostFromXML(ByRef Node As XmlNode, ByRef Cost As WaleCost)
        For Each ChildNode As XmlNode In Node
            Select Case ChildNode.LocalName
                Case "Include" : Cost.Include = CBool(ChildNode.InnerText)
                Case "a" : Cost.WaleRateA = CDbl(ChildNode.InnerText)
                Case "b" : Cost.WaleRateB = CDbl(ChildNode.InnerText)
                Case "INST" : Cost.INST = CDbl(ChildNode.InnerText)
                ' c is read with CBool to match the Boolean text that WriteWaleCostToXML writes
                ' for WaleFlag.
                Case "c" : Cost.WaleFlag = CBool(ChildNode.InnerText)
                Case "d" : Cost.WaleRateD = CDbl(ChildNode.InnerText)
            End Select
        Next
    End Sub

End Module
