' Works out the factor for one point load in a design stage and saves arrays of load combinations
' to XML and reads them back. LoadFactor_PointLoad takes the base unfavourable and favourable
' factors from the soil code case. A per-combination setting from the shared LoadCombinations
' array can then override them; otherwise the factor is chosen by which side of the left surface's
' last point the load sits. Each decision is appended to the caller's report string.
' LoadCombination holds one LoadFactor array per load category, and its PointLoads array is what
' the factor lookup indexes by load number.
Imports System.Math
Imports System.Xml

Partial Module FootingLoadFactors

    ''' <summary>
    ''' Returns the chosen factor, divided by divisor when divideFactor is set. The text appended to
    ''' report shows how the factor was picked.
    ''' </summary>
    Public Function LoadFactor_PointLoad(ByRef stage As Integer, ByRef pLoad As LoadCalculator.PointLoad, ByRef loadIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageSettings As StageListHelpers.StageSettings, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef caseIndex As Integer, ByRef report As String, ByRef side As Integer, ByRef divideFactor As Boolean, ByRef divisor As Double) As Double
        Dim msg As String
        Dim unfavFactor As Double = BinaryResources.GetDouble(9)
        Dim comboIndex As Integer = -1
        Dim favFactor As Double = BinaryResources.GetDouble(9)
        Dim factor As Double = BinaryResources.GetDouble(9)
        Dim maxCombo, lastPoint As Integer
        Dim xLeft As Double
        Dim loadType As String
        Dim factorSet As Boolean = False
        ' Clamps the stage to the last slot of IsActive, which then indexes Depths and LoadValues;
        ' for example stage 4 with an upper bound of 2 reads slot 2.
        Dim stageIdx As Integer = Min(stage, pLoad.IsActive.GetUpperBound(0))

        If pLoad.IsPerm Then
            loadType = TextDecoder.Decode("", 59578)
        Else
            loadType = TextDecoder.Decode("", 58118)
        End If

        msg &= TextDecoder.Decode("", 58807)
        msg = msg & TextDecoder.Decode("", 60165) & stage & TextDecoder.Decode("", 63416) & loadIndex & TextDecoder.Decode("", 62515) & Round(pLoad.Depths(stageIdx), 3) & TextDecoder.Decode("", 57558) & Round(pLoad.XCoord, 3) & TextDecoder.Decode("", 57730) & Round(pLoad.YCoord, 3) & TextDecoder.Decode("", 61643) & Round(pLoad.LoadValues(stageIdx), 3) & TextDecoder.Decode("", 58807)

        ' Both code-driven branches read the same case fields: F_LV and F_LVfavor for
        ' non-permanent loads, F_LP and F_LPfavor for permanent ones. Without either flag, both
        ' factors keep their initial resource value.
        If stageSettings.SoilCode_Use Then
            If Not pLoad.IsPerm Then
                unfavFactor = codeSet.Cases(caseIndex).F_LV
                favFactor = codeSet.Cases(caseIndex).F_LVfavor
            Else
                unfavFactor = codeSet.Cases(caseIndex).F_LP
                favFactor = codeSet.Cases(caseIndex).F_LPfavor
            End If
        ElseIf stageSettings.UseMultipleCodes Then
            If Not pLoad.IsPerm Then
                unfavFactor = codeSet.Cases(caseIndex).F_LV
                favFactor = codeSet.Cases(caseIndex).F_LVfavor
            Else
                unfavFactor = codeSet.Cases(caseIndex).F_LP
                favFactor = codeSet.Cases(caseIndex).F_LPfavor
            End If
        Else
            unfavFactor = BinaryResources.GetDouble(9)
        End If

        factor = unfavFactor

        Dim originalFactor As Double

        ' The combination override only runs when a non-negative combination index is set. A
        ' Factor of -1, 0 or 1 fixes the result. A value of 2 or any other value leaves factorSet
        ' False, so the position rule below still decides.
        If section.UseLoadCombination And section.LoadCombinationIndex >= 0 Then
            Try
                maxCombo = LoadCombinations.GetUpperBound(0)
                comboIndex = section.LoadCombinationIndex
                ' An index past the last combination is only reported, and control falls through
                ' to the position rule.
                If comboIndex > maxCombo Then
                    msg = msg & TextDecoder.Decode("", 61536) & section.LoadCombinationIndex & TextDecoder.Decode("", 57419) & maxCombo & TextDecoder.Decode("", 58807)
                    msg &= TextDecoder.Decode("", 57553)
                Else
                    Select Case LoadCombinations(comboIndex).PointLoads(loadIndex).Factor
                        Case -1
                            factor = BinaryResources.GetDouble(8)
                            msg = msg & TextDecoder.Decode("", 62322) & comboIndex & TextDecoder.Decode("", 63483)
                            factorSet = True
                        Case 0
                            factor = unfavFactor
                            msg = msg & TextDecoder.Decode("", 61447) & loadType & TextDecoder.Decode("", 62354) & comboIndex & TextDecoder.Decode("", 57363) & factor & TextDecoder.Decode("", 58807)
                            factorSet = True
                        Case 1
                            factor = favFactor
                            msg = msg & TextDecoder.Decode("", 63522) & loadType & TextDecoder.Decode("", 62354) & comboIndex & TextDecoder.Decode("", 57363) & factor & TextDecoder.Decode("", 58807)
                            factorSet = True
                        Case 2
                            msg = msg & TextDecoder.Decode("", 63028) & comboIndex & TextDecoder.Decode("", 58821)
                    End Select
                End If
            Catch ex As Exception
                msg = msg & TextDecoder.Decode("", 61536) & section.LoadCombinationIndex & TextDecoder.Decode("", 61968)
                msg &= TextDecoder.Decode("", 57553)
            End Try
        End If

        If Not factorSet Then
            ' The boundary is the X of the last point in LeftSurface. With side 0 or less, a load
            ' at or left of that X gets the unfavourable factor. With positive side the choice is
            ' reversed; for example, with the boundary at 5 and a load at X 3, side 0 gives
            ' unfavourable and side 1 gives favourable.
            lastPoint = stageSettings.LeftSurface.GetUpperBound(0)
            xLeft = stageSettings.LeftSurface(lastPoint).X

            If side <= 0 Then
                If pLoad.XCoord <= xLeft Then
                    factor = unfavFactor
                    msg = msg & TextDecoder.Decode("", 63047) & loadType & TextDecoder.Decode("", 58545) & factor & TextDecoder.Decode("", 58807)
                Else
                    factor = favFactor
                    msg = msg & TextDecoder.Decode("", 59848) & loadType & TextDecoder.Decode("", 58545) & factor & TextDecoder.Decode("", 58807)
                End If
            ElseIf pLoad.XCoord <= xLeft Then
                factor = favFactor
                msg = msg & TextDecoder.Decode("", 58696) & loadType & TextDecoder.Decode("", 58545) & factor & TextDecoder.Decode("", 58807)
            Else
                factor = unfavFactor
                msg = msg & TextDecoder.Decode("", 60884) & loadType & TextDecoder.Decode("", 58545) & factor & TextDecoder.Decode("", 58807)
            End If
        End If

        ' Division happens after every selection path, so a combination-fixed factor is divided
        ' too; for example 1.5 with divisor 2 gives 0.75.
        If divideFactor Then
            originalFactor = factor
            factor /= divisor
            msg = msg & TextDecoder.Decode("", 61489) & Round(originalFactor, 3) & TextDecoder.Decode("", 61193) & Round(divisor, 3) & TextDecoder.Decode("", 62406) & Round(factor, 3) & TextDecoder.Decode("", 58807)
        End If

        msg = msg & TextDecoder.Decode("", 60215) & loadIndex & TextDecoder.Decode("", 61352)
        ' Appends rather than replaces, so one report can gather the trace for several loads.
        report = report & msg
        Return factor
    End Function

    Partial Public Class LoadCombination

        Public Name As String

        ''' <summary>
        ''' One LoadFactor array per load category. LoadFactor_PointLoad reads an entry's Factor
        ''' from PointLoads by load index.
        ''' </summary>
        Public LineLoadFactors() As LoadFactor
        Public SurchargeFactors() As LoadFactor

        Public FootingFactors() As LoadFactor
        Public BuildingFactors() As LoadFactor
        Public VehicleFactors() As LoadFactor
        Public AreaLoads() As LoadFactor
        Public PointLoads() As LoadFactor
        Public MomentLoads() As LoadFactor

        ''' <summary>
        ''' Fills the factor arrays from the given design section. An exception from that step is
        ''' swallowed, so the object still exists with only Name set.
        ''' </summary>
        Public Sub New(sectionIndex As Integer, Name As String, numActive As Integer, numPassive As Integer, convertToCouple As Boolean)
            Me.Name = Name

            Try
                ResetLocalLoadItems(Me, CountryLookup.Project3D.DesignSections(sectionIndex), convertToCouple, numActive, numPassive) 'includes all Local load items
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds from design section 0 with zero active and passive counts and convertToCouple
        ''' True. ReadXMLarray uses this constructor for each entry before loading its saved values.
        ''' </summary>
        Public Sub New()
            Me.Name = "Default"

            Try
                ResetLocalLoadItems(Me, CountryLookup.Project3D.DesignSections(0), True, 0, 0)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' writes the provided array of LoadCombination objects to XML. Requires call of "ReadXMLarray" to read the array back from XML
        ''' </summary>
        ''' <param name="w"></param>
        ''' <param name="arr"></param>
        ''' <remarks></remarks>
        Public Shared Sub WriteXMLarray(ByRef w As XmlWriter, ByRef GENNAME As String, ByRef arr() As LoadCombination)
            ' Writes the array's upper bound, not its length, as Count: three combinations give 2,
            ' and a Nothing or empty array gives -1 with no child elements.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(My.nms.tsheetReadData.ActiveTag, "True")
            Dim UB As Integer = -1
            If Not arr Is Nothing Then UB = arr.GetUpperBound(0)
            w.WriteElementString("Count", UB)

            If UB >= 0 Then
                For i As Integer = 0 To UB
                    ' Each combination is written under the element name "a", which ReadXMLarray
                    ' matches when reading back.
                    arr(i).WriteToXML(w, "a", i)
                Next
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' reads elements from provided XMLnode List and re-dims the array(dim( UB of array)) and assings the necessary values before returning full and correctly dimmed array 
        ''' </summary>
        ''' <param name="NodeList"></param>
        ''' <remarks></remarks>
        Public Shared Sub ReadXMLarray(ByRef NodeList As XmlNodeList, ByRef arr() As LoadCombination)
            ' Count must come before the "a" nodes, because ReDim arr(count) makes count + 1 slots
            ' that the "a" nodes then fill in order. A negative Count leaves arr as Nothing.
            arr = Nothing
            Dim UB As Integer = -1
            For Each xnode As XmlNode In NodeList
                Select Case xnode.LocalName
                    Case "Count"
                        Dim count As Integer = CInt(xnode.InnerText)
                        If count >= 0 Then ReDim arr(count)
                    Case "a"
                        UB += 1
                        arr(UB) = New LoadCombination
                        arr(UB).ReadXML(xnode.ChildNodes)
                End Select
            Next
        End Sub

        'writes itself to the XML writer
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(My.nms.tsheetReadData.IDtag, "Soil Factors")
            ' The category arrays are written in a fixed order, each through
            ' LoadFactor.WriteXMLarray under its own element name.
            w.WriteElementString("Name", Name)

            LoadFactor.WriteXMLarray(w, LineLoadFactors, "LineLoadFactors")
            LoadFactor.WriteXMLarray(w, SurchargeFactors, "SurchargeFactors")

            LoadFactor.WriteXMLarray(w, FootingFactors, "FootingFactors")
            LoadFactor.WriteXMLarray(w, BuildingFactors, "BuildingFactors")
            LoadFactor.WriteXMLarray(w, VehicleFactors, "VehicleFactors")
            LoadFactor.WriteXMLarray(w, AreaLoads, "AreaLoads")
            LoadFactor.WriteXMLarray(w, PointLoads, "PointLoads")
            LoadFactor.WriteXMLarray(w, MomentLoads, "MomentLoads")
            w.WriteEndElement()

        End Sub

    End Class

End Module
