' Sets baseline cost inputs and copies excavation and dewatering cost records to and from XML.
' Each Write routine opens an element whose name the caller passes in, tags it with a type
' attribute and writes one child element per field. The matching Read routine walks that element's
' children and assigns each field by element name. Fields with no matching child keep whatever
' value the record already held. Option Compare Text makes the name matching in each Select Case
' case-insensitive.
Option Compare Text
Imports System.Xml
Partial Module CostReports


    ''' <summary>
    ''' Overwrites only the fields named below; any other field of a keeps its prior value. ByRef
    ''' lets the caller's own variable receive the values.
    ''' </summary>
    Sub COST_DEFAULT(ByRef a As CostInputs)
        'FLAGS
        a.Include_MOB = False
        a.Include_Over = False
        a.Include_Cont = False
        ' Of the four flags, only the global multiplier flag starts on, paired with M_Global = 1
        ' below.
        a.Include_MGlobal = True
        'General PARAMTERES
        a.P_MOB = 150
        a.P_Over = 25
        a.P_Cont = 5

        a.Use_Length = True
        a.Exc_L = 250
        a.Exc_PER = 0.1

        a.TimeType = 1
        a.TimeTotal = 365
        a.CUR.DES = "DOLLAR"
        a.CUR.CurveValue = 1

        ' The three city multipliers start at the same value, 88, and both ZIP fields start at 1.
        a.CityCST.City = "CHICAGO"
        a.CityCST.M_Inst = 88
        a.CityCST.M_mat = 88
        a.CityCST.M_Tot = 88

        a.M_Global = 1

        a.CityCST.ZIP1 = 1
        a.CityCST.ZIP2 = 1

    End Sub

    ''' <summary>
    ''' Writes b as one element named c at the writer's current position. Each child element name
    ''' must stay in step with the Case labels in ReadExcavationCostFromXML, or that field is
    ''' skipped on reload.
    ''' </summary>
    Sub WriteExcavationCostToXML(ByRef a As XmlWriter, ByRef b As ExcavationCost, ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("type", "ExcavationCost")

        a.WriteElementString("S_L", b.S_L)
        a.WriteElementString("R_L", b.R_L)
        a.WriteElementString("B_L", b.B_L)
        a.WriteElementString("B_M", b.B_M)
        a.WriteElementString("H_E", b.H_E)
        a.WriteElementString("C_L", b.C_L)
        a.WriteElementString("C_M", b.C_M)
        a.WriteElementString("Use_Exc_Mult", b.Use_Exc_Mult)
        a.WriteElementString("Exc_Mult", b.Exc_Mult)
        a.WriteElementString("VOL_EXP", b.VOL_EXP)
        a.WriteElementString("Use_Mcompact", b.Use_Mcompact)
        a.WriteElementString("Use_Sizefactors", b.Use_Sizefactors)
        ' FrictionFactor and MassFactor are stored under the one-letter names f and m, not under
        ' their field names.
        a.WriteElementString("f", b.FrictionFactor)
        a.WriteElementString("m", b.MassFactor)
        a.WriteElementString("ST_D", b.ST_D)
        a.WriteElementString("ContaminationType", b.ContaminationType)
        a.WriteElementString("D1", b.D1)
        a.WriteElementString("D2", b.D2)
        a.WriteElementString("CP", b.CP)
        a.WriteElementString("ContaminationM", b.ContaminationM)
        ' The MC array is written as a nested element by the XmlStore helper, and read back by its
        ' counterpart in the reader.
        XmlStore.WriteDoubleArrayToXM(a, "MC", b.MC, "MC")
        a.WriteElementString("F_Struts", b.F_Struts)
        a.WriteElementString("F_TopDown", b.F_TopDown)

        ' Closes element c; it must pair with the WriteStartElement above so that later writes
        ' land outside this record.
        a.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Expects a to be the element produced by WriteExcavationCostFromXML's partner writer.
    ''' Attributes are not in ChildNodes, so the type attribute is never looked at. An element whose
    ''' text cannot convert, such as an empty S_L, raises a cast exception, and fields already
    ''' assigned stay changed.
    ''' </summary>
    Sub ReadExcavationCostFromXML(ByRef a As XmlNode, ByRef b As ExcavationCost)

        For Each node As XmlNode In a.ChildNodes

            ' With text comparison in force, an element named F or S_l still matches its Case
            ' label.
            Select Case node.LocalName
                Case "S_L"
                    b.S_L = CType(node.InnerText, Double)
                Case "R_L"
                    b.R_L = CType(node.InnerText, Double)
                Case "B_L"
                    b.B_L = CType(node.InnerText, Double)
                Case "B_M"
                    b.B_M = CType(node.InnerText, Double)
                Case "H_E"
                    b.H_E = CType(node.InnerText, Double)
                Case "C_L"
                    b.C_L = CType(node.InnerText, Double)
                Case "C_M"
                    b.C_M = CType(node.InnerText, Double)
                Case "Use_Exc_Mult"
                    b.Use_Exc_Mult = CType(node.InnerText, Boolean)
                Case "Exc_Mult"
                    b.Exc_Mult = CType(node.InnerText, Double)
                Case "VOL_EXP"
                    b.VOL_EXP = CType(node.InnerText, Double)
                Case "Use_Mcompact"
                    b.Use_Mcompact = CType(node.InnerText, Boolean)
                Case "Use_Sizefactors"
                    b.Use_Sizefactors = CType(node.InnerText, Boolean)
                Case "f"
                    b.FrictionFactor = CType(node.InnerText, Double)
                Case "m"
                    b.MassFactor = CType(node.InnerText, Double)
                Case "ST_D"
                    b.ST_D = CType(node.InnerText, Double)
                Case "ContaminationType"
                    b.ContaminationType = CType(node.InnerText, Integer)
                Case "D1"
                    b.D1 = CType(node.InnerText, Double)
                Case "D2"
                    b.D2 = CType(node.InnerText, Double)
                Case "CP"
                    b.CP = CType(node.InnerText, Double)
                Case "ContaminationM"
                    b.ContaminationM = CType(node.InnerText, Integer)
                Case "MC"
                    ' The whole MC node goes to the helper, which fills b.MC from its contents.
                    XmlStore.ReadDoubleArrayFromXML(node, b.MC)
                Case "F_Struts"
                    b.F_Struts = CType(node.InnerText, Double)
                Case "F_TopDown"
                    b.F_TopDown = CType(node.InnerText, Double)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Same layout as the excavation writer: one element named c, a type attribute, then the
    ''' include flags, well fields and pump fields as child elements.
    ''' </summary>
    Sub WriteDewaterCostToXML(ByRef a As XmlWriter, ByRef b As DewaterCost, ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("type", "DewatterCost")

        a.WriteElementString("Include", b.Include)
        a.WriteElementString("Include_Pumps", b.Include_Pumps)
        a.WriteElementString("Include_wells", b.Include_wells)

        a.WriteElementString("Wells_INST", b.Wells_INST)
        a.WriteElementString("Wells_MAT", b.Wells_MAT)
        a.WriteElementString("Wells_Nuser", b.Wells_Nuser)
        a.WriteElementString("Wells_SP", b.Wells_SP)
        a.WriteElementString("Wells_User", b.Wells_User)
        a.WriteElementString("Wells_ST_D", b.Wells_ST_D)

        a.WriteElementString("Pumps_INST", b.Pumps_INST)
        a.WriteElementString("Pumps_Nwell", b.Pumps_Nwell)
        a.WriteElementString("Pumps_Nuser", b.Pumps_Nuser)
        a.WriteElementString("Pumps_User", b.Pumps_User)

        a.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Restores the fields written by WriteDewaterCostToXML. Because attributes are skipped, the
    ''' spelling of the type attribute has no effect here.
    ''' </summary>
    Sub ReadDewaterCostFromXML(ByRef a As XmlNode, ByRef b As DewaterCost)

        For Each node As XmlNode In a.ChildNodes

            Select Case node.LocalName
                Case "Include"
                    b.Include = CType(node.InnerText, Boolean)
                Case "Include_Pumps"
                    b.Include_Pumps = CType(node.InnerText, Boolean)
                Case "Include_wells"
                    b.Include_wells = CType(node.InnerText, Boolean)
                Case "Wells_INST"
                    b.Wells_INST = CType(node.InnerText, Double)
                Case "Wells_MAT"
                    b.Wells_MAT = CType(node.InnerText, Double)
                Case "Wells_Nuser"
                    ' The two count fields and Pumps_Nwell are parsed as Integer. The remaining
                    ' numeric fields are parsed as Double.
                    b.Wells_Nuser = CType(node.InnerText, Integer)
                Case "Wells_SP"
                    b.Wells_SP = CType(node.InnerText, Double)
                Case "Wells_User"
                    b.Wells_User = CType(node.InnerText, Boolean)
                Case "Wells_ST_D"
                    b.Wells_ST_D = CType(node.InnerText, Double)
                Case "Pumps_INST"
                    b.Pumps_INST = CType(node.InnerText, Double)
                Case "Pumps_Nwell"
                    b.Pumps_Nwell = CType(node.InnerText, Integer)
                Case "Pumps_Nuser"
                    b.Pumps_Nuser = CType(node.InnerText, Integer)
                Case "Pumps_User"
                    b.Pumps_User = CType(node.InnerText, Boolean)
            End Select

        Next
    End Sub


End Module
