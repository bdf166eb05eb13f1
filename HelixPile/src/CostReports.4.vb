' Saves and loads a project's cost settings in two formats: a delimited text string and XML.
' Open_DeepCostOptions reads the text form in two stages that share one read position.
' WriteCostToXML and ReadCostFromXML are a matching pair for the XML form. Each writes or reads
' the scalar settings and hands nested parts such as city, currency and per-item costs to their
' own helpers. The currency and country helpers follow the same rule: an element named by the
' writer is read back by a Select Case on that same name.
Imports System.Xml

Partial Module CostReports

    ''' <summary>
    ''' Parses S in a fixed order, starting at position 0. It reads a leading value first, then the
    ''' model options, then the general cost data, and all three steps use the same index i.
    ''' </summary>
    Public Sub Open_DeepCostOptions(ByRef S As String, ByRef model As CostInputs, ByRef Version As String, ByRef Units As CountryLookup.ProjectModel)
        ''THis Sub is aimed at loading MODEL option of the Project----
        Dim i As Integer = 0
        ' The value read from the start of S is passed as Len to both parsers that follow.
        Dim Len As Double = UnitConversions.GetTextToCharNew(S, i, charA)
        ''LOAD MODEL OPTIONS
        Try
            String_To_Deep_Cost_Options(Len, S, model, i, Version)

        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, UnitConversions.AppTitle & ": LOADING MODEL COST OPTION ERROR")
        End Try

        ' This block runs even when the options parse above failed. It then starts from whatever
        ' position i holds at that point.
        Try
            GeneneralCost_From_String(model, S, i, model.CUR, model.UnitSystem, Version, Len, Units)
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, UnitConversions.AppTitle & ": LOADING GENERAL MODEL COST ERROR")
        End Try


    End Sub

    ''' <summary>
    ''' Wraps everything in one element named NodeName, with a comment attribute. Each child element
    ''' name written here must match a Case in ReadCostFromXML, or that value is silently skipped on
    ''' load.
    ''' </summary>
    Public Sub WriteCostToXML(ByRef writer As XmlWriter, ByRef MC As CostInputs, ByRef NodeName As String, ByRef Comment As String)
        writer.WriteStartElement(NodeName) 'Write Cost Option
        writer.WriteAttributeString("comment", Comment)
        writer.WriteElementString("Include_MOB", MC.Include_MOB)
        writer.WriteElementString("Include_Over", MC.Include_Over)
        writer.WriteElementString("Include_Cont", MC.Include_Cont)
        writer.WriteElementString("Include_MGlobal", MC.Include_MGlobal)
        writer.WriteElementString("P_MOB", MC.P_MOB)
        writer.WriteElementString("P_Over", MC.P_Over)
        writer.WriteElementString("P_Cont", MC.P_Cont)
        writer.WriteElementString("M_Global", MC.M_Global)
        writer.WriteElementString("Use_total_M", MC.Use_total_M)
        writer.WriteElementString("UnitSystem", MC.UnitSystem)
        writer.WriteElementString("Currency_AutoConvert", MC.Currency_AutoConvert)
        writer.WriteElementString("Use_Length", MC.Use_Length)
        writer.WriteElementString("Exc_L", MC.Exc_L)
        writer.WriteElementString("Exc_PER", MC.Exc_PER)
        writer.WriteElementString("Exc_Lsup", MC.Exc_Lsup)
        writer.WriteElementString("TimeType", MC.TimeType)
        writer.WriteElementString("TimePerStage", MC.TimePerStage)
        writer.WriteElementString("TimeTotal", MC.TimeTotal)

        ' The read side sends the "CityDes" element to ReadCityCostToXML, so this name must stay
        ' in step with that Case.
        WriteCityCostToXML(writer, MC.CityCST, "CityDes", "Tieback Item")
        writer.WriteElementString("CountryDes", MC.CountryDes)
        writer.WriteElementString("StateDes", MC.StateDes)

        WriteCurrencyToXML(writer, MC.CUR, "Currency")

        WriteWallCostToXML(writer, MC.C_WALL, "Wall_Item", "Anchored Wall")
        WriteTiebackCostToXML(writer, MC.C_TB, "TB_Item", "Tieback Item")
        WriteStrutCostToXML(writer, MC.C_STR, "Strut_Item")
        WriteSlabCostToXML(writer, MC.C_SLB, "Slab_Item")
        WriteWaleCostToXML(writer, MC.C_WALE, "Wale_Item")
        WriteExcavationCostToXML(writer, MC.C_EXC, "Excavation_Item")
        WriteDewaterCostToXML(writer, MC.C_WTR, "DewateringCost")

        ' Closes the NodeName element. Each nested writer above must close its own elements, or
        ' this call would close the wrong one.
        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Loops over the direct children of xmlnode and matches each one by LocalName, so their order
    ''' does not matter. Unknown names are ignored and missing ones leave the CST field as it was.
    ''' If a name repeats, the last one read wins.
    ''' </summary>
    Public Sub ReadCostFromXML(ByRef xmlnode As XmlNode, ByRef CST As CostInputs)
        For Each xmlnode2 As XmlNode In xmlnode.ChildNodes
            Select Case xmlnode2.LocalName
                Case "Include_MOB"
                    CST.Include_MOB = xmlnode2.InnerText
                Case "Include_Over"
                    CST.Include_Over = xmlnode2.InnerText
                Case "Include_Cont"
                    CST.Include_Cont = xmlnode2.InnerText
                Case "Include_MGlobal"
                    CST.Include_MGlobal = xmlnode2.InnerText
                Case "P_MOB"
                    CST.P_MOB = xmlnode2.InnerText
                Case "P_Over"
                    CST.P_Over = xmlnode2.InnerText
                Case "P_Cont"
                    CST.P_Cont = xmlnode2.InnerText
                Case "M_Global"
                    CST.M_Global = xmlnode2.InnerText
                Case "Use_total_M"
                    CST.Use_total_M = xmlnode2.InnerText
                Case "UnitSystem"
                    CST.UnitSystem = xmlnode2.InnerText
                Case "Currency_AutoConvert"
                    CST.Currency_AutoConvert = xmlnode2.InnerText
                Case "Use_Length"
                    CST.Use_Length = xmlnode2.InnerText
                Case "Exc_L"
                    CST.Exc_L = xmlnode2.InnerText
                Case "Exc_PER"
                    CST.Exc_PER = xmlnode2.InnerText
                Case "Exc_Lsup"
                    CST.Exc_Lsup = xmlnode2.InnerText
                Case "TimeType"
                    CST.TimeType = xmlnode2.InnerText
                Case "TimePerStage"
                    CST.TimePerStage = xmlnode2.InnerText
                Case "TimeTotal"
                    CST.TimeTotal = xmlnode2.InnerText
                Case "CityDes"
                    ReadCityCostToXML(xmlnode2, CST.CityCST)
                Case "CountryDes"
                    CST.CountryDes = xmlnode2.InnerText
                Case "StateDes"
                    CST.StateDes = xmlnode2.InnerText
                Case "Currency"
                    ReadCurrencyXML(xmlnode2, CST.CUR)
                Case "Wall_Item"
                    ReadWallCostToXML(xmlnode2, CST.C_WALL)
                Case "TB_Item"
                    ReadtiebackCostXML(xmlnode2, CST.C_TB)
                Case "Strut_Item"
                    ReadStrutCostToXML(xmlnode2, CST.C_STR)
                Case "Slab_Item"
                    ReadSlabCostFromXML(xmlnode2, CST.C_SLB)
                Case "Wale_Item"
                    ReadWaleCostFromXML(xmlnode2, CST.C_WALE)
                Case "Excavation_Item"
                    ReadExcavationCostFromXML(xmlnode2, CST.C_EXC)
                Case "DewateringCost"
                    ReadDewaterCostFromXML(xmlnode2, CST.C_WTR)

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Writes the description and CurveValue, the latter under the name "Conversion". CurveIndices
    ''' goes through XmlStore as a "Unit_Configurations" list whose items are named "Unit_ID".
    ''' </summary>
    Public Sub WriteCurrencyToXML(ByRef writer As XmlWriter, ByRef CR As Currency, ByRef listTitle As String)
        writer.WriteStartElement(listTitle) 'Write Currency
        writer.WriteAttributeString("comment", "Local Currency System")
        writer.WriteElementString("DES", CR.DES)
        writer.WriteElementString("Conversion", CR.CurveValue)
        XmlStore.WriteIntegerArrayToXML(writer, "Unit_Configurations", CR.CurveIndices, "Unit_ID")

        writer.WriteEndElement()

    End Sub

    Public Sub ReadCurrencyXML(ByRef XMLNODE As XmlNode, ByRef CUR As Currency)

        ' Cleared first so that a currency with no Unit_Configurations child ends with Nothing
        ' rather than keeping indices from an earlier load.
        CUR.CurveIndices = Nothing

        ' Looping over the node itself walks its child nodes.
        For Each XMLNODE2 As XmlNode In XMLNODE
            Select Case XMLNODE2.LocalName
                Case "DES"
                    CUR.DES = XMLNODE2.InnerText
                Case "Conversion"
                    CUR.CurveValue = XMLNODE2.InnerText
                Case "Unit_Configurations"
                    XmlStore.ReadIntegerArrayFromXML(XMLNODE2, CUR.CurveIndices)

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Writes the country name, then a state marker, then one StateCost element per state, in array
    ''' order.
    ''' </summary>
    Public Sub WriteCountryCostToXML(ByRef writer As XmlWriter, ByRef CT As Country2, ByRef listTitle As String)
        Dim I As Integer
        Dim J As Integer
        writer.WriteStartElement(listTitle) 'Write intended Country item
        writer.WriteAttributeString("comment", "Country Item")
        writer.WriteElementString("Name", CT.Name)

        '----Write State Information---
        J = -1
        ' J is the upper bound, not the count. Three states give 2, and an empty array or Nothing
        ' leaves -1.
        If Not CT.States Is Nothing Then J = CT.States.GetUpperBound(0)
        ' State_Count therefore stores the upper bound, so anything reading it back must add 1 to
        ' get the number of StateCost elements.
        writer.WriteElementString("State_Count", J)
        If J >= 0 Then
            For I = 0 To J
                ' Each state also receives its array index I, which WriteStateCostToXML gets as
                ' its last argument.
                WriteStateCostToXML(writer, CT.States(I), "StateCost", I)
            Next
        End If

        ' Closes the listTitle element after all states, so the StateCost elements sit inside the
        ' country element.
        writer.WriteEndElement()

    End Sub

End Module
