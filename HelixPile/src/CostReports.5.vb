' Writes state, city, tieback and wall cost data to XML through an XmlWriter, and reads city and
' tieback elements back into their structures. Each writer opens an element named by the caller,
' stamps it with an ID attribute, writes one child element per field and then closes it. A state
' element nests one child element per city, so cities are written only through their state. Array
' fields go through XmlStore's double-array helpers under the same element name on write and read.
' With Option Strict Off, numbers and flags convert to and from text implicitly on both sides.
Option Strict Off
Option Explicit On

Imports SAP2000v1
Imports DeepEx
Imports System.Math
Imports System.Xml
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports DeepEx.DeepExMath

Partial Module CostReports


#Region "InputSave"

    ''' <summary>
    ''' The caller chooses the element name and ID, so the same routine can write several states
    ''' side by side under distinct IDs.
    ''' </summary>
    Sub WriteStateCostToXML(ByRef writer As XmlWriter, ByRef state As State2, ByRef myTagC As String, ByRef myAttributeC As String)

        writer.WriteStartElement(myTagC)
        writer.WriteAttributeString("ID", myAttributeC)
        writer.WriteElementString("Name", state.Name)
        Dim myUBOUND As Integer = -1
        Dim i As Integer
        ' An unallocated Cities array leaves the bound at -1, which is still written and skips the
        ' loop; three cities write 2 and then city elements with IDs 0, 1 and 2.
        If state.Cities IsNot Nothing Then myUBOUND = state.Cities.GetUpperBound(0)
        writer.WriteElementString("myUBOUND_factors", myUBOUND)

        If myUBOUND >= 0 Then
            For i = 0 To myUBOUND
                ' The Integer index is passed where a String is expected and becomes the city's ID
                ' attribute through implicit conversion.
                WriteCityCostToXML(writer, state.Cities(i), "City_Factors", i)
            Next i
        End If

        ' Closing here, after the loop, keeps every city element nested inside its state element.
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes the nine city fields in a fixed order; the element names match the cases in
    ''' ReadCityCostToXML, which is what lets the values round-trip.
    ''' </summary>
    Sub WriteCityCostToXML(ByRef writer As XmlWriter, ByRef city As CityCost, ByRef myTagC As String, ByRef myAttributeC As String)

        writer.WriteStartElement(myTagC)
        writer.WriteAttributeString("ID", myAttributeC)
        writer.WriteElementString("Type", city.Type)
        writer.WriteElementString("M_Inst", city.M_Inst)
        writer.WriteElementString("M_lab", city.M_lab)
        writer.WriteElementString("M_mat", city.M_mat)
        writer.WriteElementString("M_Tot", city.M_Tot)
        writer.WriteElementString("Use_Mtot", city.Use_Mtot)
        writer.WriteElementString("ZIP1", city.ZIP1)
        writer.WriteElementString("ZIP2", city.ZIP2)
        writer.WriteElementString("City", city.City)
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Matches children by local name, so element order does not matter and unknown elements are
    ''' ignored. A field with no element keeps its previous value, and a repeated element overwrites
    ''' the earlier one.
    ''' </summary>
    Sub ReadCityCostToXML(ByRef node As XmlNode, ByRef city As CityCost)
        For Each X As XmlNode In node.ChildNodes
            Select Case X.LocalName
                Case "Type" : city.Type = X.InnerText
                Case "M_Inst" : city.M_Inst = X.InnerText
                Case "M_lab" : city.M_lab = X.InnerText
                Case "M_mat" : city.M_mat = X.InnerText
                Case "M_Tot" : city.M_Tot = X.InnerText
                Case "Use_Mtot" : city.Use_Mtot = X.InnerText
                Case "ZIP1" : city.ZIP1 = X.InnerText
                Case "ZIP2" : city.ZIP2 = X.InnerText
                Case "City" : city.City = X.InnerText
            End Select
        Next X

    End Sub

    '***********************************************SECTION - TYPE - TIEBACK-****************************************************************************
    Sub WriteTiebackCostToXML(ByRef writer As XmlWriter, ByRef tieback As TiebackCost, ByRef myTagC As String, ByRef myAttributeC As String)

        ' Uses the same element and ID layout as the city writer; the three array fields are
        ' delegated to XmlStore, and everything else is written as a plain text element.
        writer.WriteStartElement(myTagC)
        writer.WriteAttributeString("ID", myAttributeC)

        writer.WriteElementString("S_Type", tieback.S_Type)
        writer.WriteElementString("Use_M_Obstruct", tieback.Use_M_Obstruct)
        writer.WriteElementString("M_Obstruct", tieback.M_Obstruct)
        XmlStore.WriteDoubleArrayToXM(writer, "SC", tieback.SC, "SC")
        writer.WriteElementString("R_Type", tieback.R_Type)
        XmlStore.WriteDoubleArrayToXM(writer, "RC", tieback.RC, "RC")
        writer.WriteElementString("Use_Header", tieback.Use_Header)
        writer.WriteElementString("Header", tieback.Header)
        writer.WriteElementString("UseSizeFactors", tieback.UseSizeFactors)
        ' FactorF and FactorM are stored under the short names f and m, and ReadtiebackCostXML
        ' matches those same short names.
        writer.WriteElementString("f", tieback.FactorF)
        writer.WriteElementString("m", tieback.FactorM)
        writer.WriteElementString("ST_D", tieback.ST_D)
        XmlStore.WriteDoubleArrayToXM(writer, "Strand_MAT", tieback.Strand_MAT, "Strand_MAT")
        writer.WriteElementString("grout_MAT", tieback.grout_MAT)
        writer.WriteElementString("grout_INST", tieback.grout_INST)
        writer.WriteElementString("grout_Over", tieback.grout_Over)

        writer.WriteEndElement()

    End Sub

    Sub ReadtiebackCostXML(ByRef node As XmlNode, ByRef tieback As TiebackCost)
        ' Iterating the node itself walks its child nodes, the same as the ChildNodes loop in the
        ' city reader.
        For Each X As XmlNode In node
            Select Case X.LocalName
                Case "S_Type" : tieback.S_Type = X.InnerText
                Case "Use_M_Obstruct" : tieback.Use_M_Obstruct = X.InnerText
                Case "M_Obstruct" : tieback.M_Obstruct = X.InnerText
                ' The array field is handed to XmlStore together with its element, so the helper
                ' fills tieback.SC in place.
                Case "SC" : XmlStore.ReadDoubleArrayFromXML(X, tieback.SC)
                Case "R_Type" : tieback.R_Type = X.InnerText
                Case "RC" : XmlStore.ReadDoubleArrayFromXML(X, tieback.RC)
                Case "Use_Header" : tieback.Use_Header = X.InnerText
                Case "Header" : tieback.Header = X.InnerText
                Case "UseSizeFactors" : tieback.UseSizeFactors = X.InnerText
                Case "f" : tieback.FactorF = X.InnerText
                Case "m" : tieback.FactorM = X.InnerText
                Case "ST_D" : tieback.ST_D = X.InnerText
                Case "Strand_MAT" : XmlStore.ReadDoubleArrayFromXML(X, tieback.Strand_MAT)
                Case "grout_MAT" : tieback.grout_MAT = X.InnerText
                Case "grout_INST" : tieback.grout_INST = X.InnerText
                Case "grout_Over" : tieback.grout_Over = X.InnerText

            End Select
        Next X
    End Sub

    '***********************************************SECTION - TYPE - WALL****************************************************************************
    Sub WriteWallCostToXML(ByRef writer As XmlWriter, ByRef wall As WallCost, ByRef myTagC As String, ByRef myAttributeC As String)
        ' Follows the tieback layout and reuses the names Use_M_Obstruct, M_Obstruct, f and m, so
        ' both kinds of cost element share those child names.
        writer.WriteStartElement(myTagC)
        writer.WriteAttributeString("ID", myAttributeC)

        writer.WriteElementString("SP_Type", wall.SP_Type)
        ' Each installation and material array is written by XmlStore under its own field name,
        ' placed between the scalar fields of its pile type.
        XmlStore.WriteDoubleArrayToXM(writer, "SP_INST", wall.SP_INST, "SP_INST")
        writer.WriteElementString("SP_Lagging_I", wall.SP_Lagging_I)
        writer.WriteElementString("SP_Lagging_M", wall.SP_Lagging_M)
        writer.WriteElementString("SP_ST_D", wall.SP_ST_D)
        writer.WriteElementString("SCP_Type", wall.SCP_Type)
        XmlStore.WriteDoubleArrayToXM(writer, "SCP_INST", wall.SCP_INST, "SCP_INST")
        writer.WriteElementString("SCP_ST_D", wall.SCP_ST_D)
        writer.WriteElementString("SHP_Type", wall.SHP_Type)
        XmlStore.WriteDoubleArrayToXM(writer, "SHP_INST", wall.SHP_INST, "SHP_INST")
        XmlStore.WriteDoubleArrayToXM(writer, "SHP_MAT", wall.SHP_MAT, "SHP_MAT")
        writer.WriteElementString("SHP_ST_D", wall.SHP_ST_D)
        writer.WriteElementString("SW_Trench_SOIL", wall.SW_Trench_SOIL)
        writer.WriteElementString("SW_Trench_ROCK", wall.SW_Trench_ROCK)
        writer.WriteElementString("SW_Tremie_MAT", wall.SW_Tremie_MAT)
        writer.WriteElementString("SW_Tremie_INST", wall.SW_Tremie_INST)
        writer.WriteElementString("SW_ST_D", wall.SW_ST_D)
        writer.WriteElementString("SW_Over", wall.SW_Over)
        writer.WriteElementString("SW_M_R", wall.SW_M_R)
        writer.WriteElementString("Use_M_Obstruct", wall.Use_M_Obstruct)
        writer.WriteElementString("M_Obstruct", wall.M_Obstruct)
        writer.WriteElementString("f", wall.FactorF)
        writer.WriteElementString("m", wall.FactorM)
        writer.WriteElementString("Use_SizeFactors", wall.Use_SizeFactors)
        writer.WriteElementString("DoNotAllowLessThan1", wall.DoNotAllowLessThan1)
        writer.WriteElementString("SW_RebarMatMultiplier", wall.SW_RebarMatMultiplier)
        ' Ends the wall element only after every field, so all of them stay inside the element
        ' that was opened with the caller's tag.
        writer.WriteEndElement()
    End Sub

#End Region



End Module
