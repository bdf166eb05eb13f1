''' <summary>
''' Models building damage cost curves. A CostProfile holds an ordered list of CostCategory strain
''' bands. Each band has average and 95th-percentile costs at its lower and upper strain. The Set
''' methods fill a profile with five preset bands and then scale their strain bounds.
''' ReturnAverageAndTotalCostProfileAtStrainValue finds the band that contains a tensile strain and
''' turns it into a CostAtStrain. Each class writes and reads itself as XML through nested
''' WriteToXML and ReadXML calls. AnalysisSettings stores run options, two of which are shared
''' across all instances.
''' </summary>
Module BuildingDamageCosts

    ''' <summary>
    ''' The XML element names differ from the field names: ReportName is SourceProfileTAG, IsEnabled
    ''' is ComputeCost95Percentiles and SampleCount is MaxLengthToConsider. WriteToXML and ReadXML
    ''' must therefore change together.
    ''' </summary>
    Public Class AnalysisSettings

        Public AnalysisMode As Integer = 0

        Public ReportName As String

        ''' <summary>
        ''' IsEnabled and SampleCount are Shared, so reading any AnalysisSettings from XML
        ''' overwrites them for every instance.
        ''' </summary>
        Public Shared IsEnabled As Boolean

        Public Shared SampleCount As Integer

        ''' <summary>
        ''' StatusOne and StatusZero are literals. The other status values are loaded from
        ''' BinaryResources by the shared field initializers before the class is first used.
        ''' </summary>
        Public Shared StatusOne As Integer = 0

        Public Shared StatusZero As Integer = 1

        Public Shared StatusThree As Integer = BinaryResources.GetInt(3)

        Public Shared StatusTwo As Integer = BinaryResources.GetInt(2)

        Public Shared StatusFifteen As Integer = BinaryResources.GetInt(15)

        Public Shared StatusSixteen As Integer = BinaryResources.GetInt(16)

        ''' <summary>
        ''' Writes one element named GENNAME with an ID attribute. Visual Basic converts the
        ''' non-string fields to text, so numbers follow the current culture and the Boolean is
        ''' written as True or False.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "BuildingDamageCostAnalysisSettings")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("AnalysisMode", AnalysisMode)

            w.WriteElementString("SourceProfileTAG", ReportName)

            w.WriteElementString("ComputeCost95Percentiles", IsEnabled)

            w.WriteElementString("MaxLengthToConsider", SampleCount)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Unknown child names are ignored and missing ones leave fields unchanged. Text that
        ''' cannot convert to Integer or Boolean raises an InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "AnalysisMode"
                        Me.AnalysisMode = nd.InnerText

                    Case "SourceProfileTAG"
                        Me.ReportName = nd.InnerText

                    Case "ComputeCost95Percentiles"
                        IsEnabled = nd.InnerText

                    Case "MaxLengthToConsider"
                        SampleCount = nd.InnerText

                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Represents a Building Damage-Loss-Cost profile according to the method proposed by: 
    ''' Burland, J. B. (1995). Assessment of risk of damage to buildings due to 
    ''' tunnelling and excavation. 
    ''' Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering
    ''' </summary>
    Public Class CostProfile
        Public NAME As String
        ''' <summary>
        ''' GetByTag uses TAG as the lookup key, and it is written as NationalCode. It stays Nothing
        ''' when the constructor receives an empty string.
        ''' </summary>
        Public TAG As String

        Public Description As String

        ''' <summary>
        ''' Written and read under DISTINCT_VALUES. The Set methods load it from BinaryResources.
        ''' </summary>
        Public ScaleFactor As Double

        ''' <summary>
        ''' The (at least) 3 profiles of cost for 5%,95% and Average Lower-Upper-Probability 100 points
        ''' </summary>
        Public Items As List(Of CostCategory)

        ''' <summary>
        ''' Written as Currency. The constructor sets it to USD, and of the Set methods only SetNYC
        ''' changes it.
        ''' </summary>
        Public Reference As String

#Region "Tag Handling"

        ''' <summary>
        ''' Items starts as an empty list, so the Set methods and ReadXML can fill it without a null
        ''' check.
        ''' </summary>
        Public Sub New(ByRef TAGSET As String)
            NAME = ""
            Reference = "USD"
            Items = New List(Of CostCategory)
            If TAGSET <> "" Then
                Me.TAG = TAGSET
            End If
        End Sub
        ''' <summary>
        ''' Increments the caller's counter in place and builds the tag from the new value, so i = 4
        ''' becomes 5 and the result is BDCP_5.
        ''' </summary>
        Public Shared Function SetNextTagBuildingDamageCostProfile(ByRef i As Integer) As String
            i = i + 1
            Return "BDCP_" & i
        End Function
        ''' <summary>
        ''' Linear search that returns the first profile whose TAG equals tag. It returns Nothing
        ''' when the list is Nothing or no profile matches.
        ''' </summary>
        Public Shared Function GetByTag(ByRef tag As String, ByRef LIST As List(Of CostProfile)) As CostProfile
            If LIST Is Nothing Then Return Nothing
            For Each elem In LIST
                If elem.TAG = tag Then
                    Return elem
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns a new list of Clone results, so editing the copies leaves the input profiles and
        ''' their bands untouched. Nothing in gives Nothing out.
        ''' </summary>
        Public Shared Function CloneList(ByRef input As List(Of CostProfile)) As List(Of CostProfile)
            If input Is Nothing Then Return Nothing
            Dim output As New List(Of CostProfile)
            For Each elem In input
                output.Add(elem.Clone)
            Next
            Return output
        End Function
        ''' <summary>
        ''' Builds through the constructor with an empty string and copies TAG afterwards. Each
        ''' CostCategory is cloned, so the two profiles share no band objects.
        ''' </summary>
        Public Function Clone() As CostProfile
            Dim em As String = ""
            Dim MyClone As New CostProfile(em)
            MyClone.NAME = NAME
            MyClone.TAG = TAG

            MyClone.ScaleFactor = ScaleFactor

            MyClone.Description = Description

            MyClone.Reference = Reference

            For Each cat In Items
                MyClone.Items.Add(cat.Clone)
            Next

            Return MyClone
        End Function

#End Region


#Region "Set Burland-Maier Values"

        ''' <summary>
        ''' SetBurlandMaier must run first because it rebuilds Items and overwrites Description and
        ''' ScaleFactor, which the lines below then replace. A custom NAME survives, while an empty
        ''' or template-prefixed one is replaced.
        ''' </summary>
        Public Sub SetNYC()
            'Burland, J. B. (1995). Assessment of risk of damage to buildings due to tunnelling and excavation. Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering
            SetBurlandMaier()
            If NAME = "" = True Or NAME.StartsWith("template") = True Then
                NAME = "New_York_City_Burland1995"
            End If
            Description = "Ευρύτερος αστικός ιστός Νέας Υόρκης, Βράχος. Ανάλυση εδαφολογικών δεδομένων από 5 γεωτρήσεις. Code: Burland JB"
            Reference = "ΗΠΑ"
            ScaleFactor = BinaryResources.GetDouble(2117)
        End Sub

        ''' <summary>
        ''' Same order as SetNYC, but Reference is left as it was.
        ''' </summary>
        Public Sub SetAthens()
            'Burland, J. B. (1995). Assessment of risk of damage to buildings due to tunnelling and excavation. Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering
            SetBurlandMaier()
            If NAME = "" = True Or NAME.StartsWith("template") = True Then
                NAME = "Athens_Burland1995"
            End If
            Description = "1437 construction profiles in Athens city, Greece between 1985-2014. Burland JB code"
            ScaleFactor = BinaryResources.GetDouble(927)
        End Sub

        ''' <summary>
        ''' Same pattern, with a ScaleFactor resource that differs from the one SetBurlandMaier
        ''' loads.
        ''' </summary>
        Public Sub SetParis()
            'Burland, J. B. (1995). Assessment of risk of damage to buildings due to tunnelling and excavation. Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering
            SetBurlandMaier()
            If NAME = "" = True Or NAME.StartsWith("template") = True Then
                NAME = "Paris_Burland1995"
            End If
            Description = "1800 structures in Paris, France based on structural forensic institutes data. Total 7199 fields. Burland JB code"
            ScaleFactor = BinaryResources.GetDouble(3199)
        End Sub

        ''' <summary>
        ''' Set COST of Damage Values according to 
        ''' Burland, J. B. (1995). Assessment of risk of damage to buildings due to tunnelling and excavation. 
        ''' Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering
        ''' </summary>
        Public Sub SetBurlandMaier()
            ' An empty name becomes the template name, which the city setters recognise by its
            ' prefix and replace.
            If NAME = "" Then NAME = "template_Burland1995"

            ScaleFactor = BinaryResources.GetDouble(3200)

            Description = "1800 structures in Paris, France based on structural forensic institutes data. Total 7199 fields. Citation: Burland, J. B. (1995). Assessment of risk of damage to buildings due to tunnelling and excavation. Invited special lecture to IS-Tokyo’95, the 1st Int. Conf. on Earthquake Geotechnical Engineering. Tensile Strain distinct values = 3200"

            ' The five bands chain together: each band's CAT_MIN, STRAIN_MIN and both minimum
            ' costs reuse the resource entries of the previous band's maxima. The strain axis
            ' therefore has no gaps, and the cost curves meet at band edges.
            Dim CAT1 As New CostCategory With {.CAT_MIN = 0, .CAT_MAX = 1, .STRAIN_MIN = BinaryResources.GetDouble(8), .STRAIN_MAX = BinaryResources.GetDouble(69), .COST_AVE_P_MIN = BinaryResources.GetDouble(8), .COST_AVE_P_MAX = BinaryResources.GetDouble(456), .COST_95_P_MIN = BinaryResources.GetDouble(8), .COST_95_P_MAX = BinaryResources.GetDouble(3201)}
            Dim CAT2 As New CostCategory With {.CAT_MIN = 1, .CAT_MAX = BinaryResources.GetInt(3), .STRAIN_MIN = BinaryResources.GetDouble(69), .STRAIN_MAX = BinaryResources.GetDouble(1866), .COST_AVE_P_MIN = BinaryResources.GetDouble(456), .COST_AVE_P_MAX = BinaryResources.GetDouble(16), .COST_95_P_MIN = BinaryResources.GetDouble(3201), .COST_95_P_MAX = BinaryResources.GetDouble(491)}
            Dim CAT3 As New CostCategory With {.CAT_MIN = BinaryResources.GetInt(3), .CAT_MAX = BinaryResources.GetInt(2), .STRAIN_MIN = BinaryResources.GetDouble(1866), .STRAIN_MAX = BinaryResources.GetDouble(286), .COST_AVE_P_MIN = BinaryResources.GetDouble(16), .COST_AVE_P_MAX = BinaryResources.GetDouble(22), .COST_95_P_MIN = BinaryResources.GetDouble(491), .COST_95_P_MAX = BinaryResources.GetDouble(3202)}
            Dim CAT4 As New CostCategory With {.CAT_MIN = BinaryResources.GetInt(2), .CAT_MAX = BinaryResources.GetInt(15), .STRAIN_MIN = BinaryResources.GetDouble(286), .STRAIN_MAX = BinaryResources.GetDouble(5), .COST_AVE_P_MIN = BinaryResources.GetDouble(22), .COST_AVE_P_MAX = BinaryResources.GetDouble(234), .COST_95_P_MIN = BinaryResources.GetDouble(3202), .COST_95_P_MAX = BinaryResources.GetDouble(3203)}
            Dim CAT5 As New CostCategory With {.CAT_MIN = BinaryResources.GetInt(15), .CAT_MAX = BinaryResources.GetInt(16), .STRAIN_MIN = BinaryResources.GetDouble(5), .STRAIN_MAX = BinaryResources.GetDouble(103), .COST_AVE_P_MIN = BinaryResources.GetDouble(234), .COST_AVE_P_MAX = BinaryResources.GetDouble(9), .COST_95_P_MIN = BinaryResources.GetDouble(3203), .COST_95_P_MAX = BinaryResources.GetDouble(3204)}
            ' Clearing before adding keeps repeated calls at exactly five bands.
            Items.Clear()
            Items.Add(CAT1)
            Items.Add(CAT2)
            Items.Add(CAT3)
            Items.Add(CAT4)
            Items.Add(CAT5)
            ' Scaling is applied after the bands are rebuilt from resources, so calling
            ' SetBurlandMaier again does not compound the factor.
            MultipleStrainsByValue(BinaryResources.GetDouble(241))
        End Sub
        ''' <summary>
        ''' Multiplies all strain values of the categories by input to meet the plot-points values.
        ''' </summary>
        Public Sub MultipleStrainsByValue(Optional ByRef VALUE As Double = 0.01)
            ' Only the strain bounds change, not the costs. Each call multiplies again: with the
            ' default 0.01, a STRAIN_MAX of 0.5 becomes 0.005, and 0.00005 after a second call.
            For Each elem In Me.Items
                elem.STRAIN_MAX *= VALUE
                elem.STRAIN_MIN *= VALUE
            Next
        End Sub

#End Region

#Region "Return Values"

        ''' <summary>
        ''' Returns the first band with STRAIN_MIN &lt;= et &lt;= STRAIN_MAX, so a strain on a
        ''' shared edge goes to the lower band. A strain outside every band, above or below, falls
        ''' to the last band. An empty Items list makes the fallback index -1, which throws.
        ''' </summary>
        Public Function ReturnBaseApplicableCostCategoryFromTensileStrain(ByRef et As Double) As CostCategory
            For Each elem In Items
                If elem.STRAIN_MIN <= et = True And et <= elem.STRAIN_MAX = True Then
                    Return elem
                End If
            Next
            Return Items(Items.Count - 1)
        End Function
        Public Function ReturnAverageAndTotalCostProfileAtStrainValue(ByRef VALUE As Double) As CostAtStrain
            Dim CostBase As CostCategory = ReturnBaseApplicableCostCategoryFromTensileStrain(VALUE)
            Dim Output As New CostAtStrain
            ' At or above the chosen band's STRAIN_MAX, both costs are clamped to the band maxima.
            ' For example, if the last band ends at 0.004, a strain of 0.01 gets COST_AVE_P_MAX
            ' and COST_95_P_MAX.
            If VALUE >= CostBase.STRAIN_MAX Then
                Output.AverageCost = CostBase.COST_AVE_P_MAX
                Output.Percentile95Cost = CostBase.COST_95_P_MAX
            Else
                ' Otherwise each cost comes from Find_VALinBetweenX, given the strain and the
                ' band's (STRAIN_MIN, cost at min) and (STRAIN_MAX, cost at max) points.
                Output.AverageCost = GeometryHelpers.Find_VALinBetweenX(VALUE, CostBase.STRAIN_MIN, CostBase.COST_AVE_P_MIN, CostBase.STRAIN_MAX, CostBase.COST_AVE_P_MAX)
                Output.Percentile95Cost = GeometryHelpers.Find_VALinBetweenX(VALUE, CostBase.STRAIN_MIN, CostBase.COST_95_P_MIN, CostBase.STRAIN_MAX, CostBase.COST_95_P_MAX)
            End If
            ' A NaN result is replaced by the resource value that also seeds the first band's
            ' lower bounds. SecondaryCost and TotalCost are not set here and stay zero.
            If Double.IsNaN(Output.AverageCost) = True Then
                Output.AverageCost = BinaryResources.GetDouble(8)
            End If
            If Double.IsNaN(Output.Percentile95Cost) = True Then
                Output.Percentile95Cost = BinaryResources.GetDouble(8)
            End If
            Return Output
        End Function


#End Region

#Region "XML Export"

        ''' <summary>
        ''' Writes a wrapper element and one Name element per profile, with IDs 0, 1, 2 in list
        ''' order. The Integer counter is converted to the String ID parameter.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef list As List(Of CostProfile), Optional ByRef GENNAME As String = "BuildingDamageCostProfileList")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("DESCRIPTION", "")

            Dim a As Integer = -1
            For Each elem In list
                a += 1
                elem.WriteToXML(w, a)
            Next

            w.WriteEndElement()
        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            ' The per-profile element is Name, while the profile's own name goes in a NAME child.
            ' XML names are case-sensitive, so ReadXMLList and ReadXML can tell them apart.
            w.WriteStartElement("Name")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("NAME", NAME)

            w.WriteElementString("NationalCode", TAG)

            w.WriteElementString("DISTINCT_VALUES", ScaleFactor)

            w.WriteElementString("DESCRIPTION", Description)

            w.WriteElementString("Currency", Reference)

            CostCategory.WriteXMLList(w, Items, "BuildingDamageCostProfileItemList")

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Assigns a new list to OutList rather than clearing the caller's list. It builds one
        ''' profile per Name child and skips other elements.
        ''' </summary>
        Public Shared Sub ReadXMLList(ByRef xn As Xml.XmlNodeList, ByRef OutList As List(Of CostProfile))
            OutList = New List(Of CostProfile)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "Name"
                        Dim o As New CostProfile("")
                        o.ReadXML(nd.ChildNodes)
                        OutList.Add(o)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Fields absent from the XML keep their constructor defaults, such as Reference set to
        ''' USD.
        ''' </summary>
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "NAME"
                        Me.NAME = nd.InnerText
                    Case "NationalCode"
                        Me.TAG = nd.InnerText

                    Case "DISTINCT_VALUES"
                        Me.ScaleFactor = nd.InnerText

                    Case "DESCRIPTION"
                        Me.Description = nd.InnerText

                    Case "Currency"
                        Reference = nd.InnerText

                    Case "BuildingDamageCostProfileItemList"
                        ' Items is passed ByRef and replaced, so any bands loaded earlier are
                        ' discarded.
                        CostCategory.ReadXMLlist(nd.ChildNodes, Me.Items)

                End Select
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents an item/category in the Building Damage-Loss-Cost profile of construction
    ''' </summary>
    Public Class CostCategory

        ''' <summary>
        ''' Integer bounds of the band. In SetBurlandMaier each band's CAT_MIN equals the previous
        ''' band's CAT_MAX.
        ''' </summary>
        Public CAT_MIN As Integer

        Public CAT_MAX As Integer

        ''' <summary>
        ''' Strain range tested by ReturnBaseApplicableCostCategoryFromTensileStrain, where both
        ''' ends are inclusive.
        ''' </summary>
        Public STRAIN_MIN As Double

        Public STRAIN_MAX As Double

        ''' <summary>
        ''' Average cost at STRAIN_MIN and at STRAIN_MAX, which the lookup passes as the cost ends
        ''' of the band.
        ''' </summary>
        Public COST_AVE_P_MIN As Double

        Public COST_AVE_P_MAX As Double

        ''' <summary>
        ''' Definition of financial loss with hihger heigth curve, up to 95 percentage of the costs
        ''' </summary>
        Public COST_95_P_MIN As Double

        ''' <summary>
        ''' Returned unchanged for strains at or beyond STRAIN_MAX.
        ''' </summary>
        Public COST_95_P_MAX As Double

        Public Sub New()

        End Sub

#Region "Tag Handling"

        ''' <summary>
        ''' Copies all eight value fields into a new instance. None of them are references, so the
        ''' copy is independent.
        ''' </summary>
        Public Function Clone() As CostCategory
            Dim myclone As New CostCategory
            myclone.CAT_MIN = CAT_MIN
            myclone.CAT_MAX = CAT_MAX
            myclone.STRAIN_MIN = STRAIN_MIN
            myclone.STRAIN_MAX = STRAIN_MAX


            myclone.COST_95_P_MAX = COST_95_P_MAX
            myclone.COST_95_P_MIN = COST_95_P_MIN
            myclone.COST_AVE_P_MAX = COST_AVE_P_MAX
            myclone.COST_AVE_P_MIN = COST_AVE_P_MIN

            Return myclone
        End Function


#End Region

#Region "XML Export"

        ''' <summary>
        ''' Items get sequential IDs starting at 0. GENNAME has no default here, so the caller names
        ''' the list element, and ReadXMLlist only picks up Item children under it.
        ''' </summary>
        Public Shared Sub WriteXMLList(ByRef w As System.Xml.XmlWriter, ByRef list As List(Of CostCategory), ByRef GENNAME As String)

            Dim a As Integer = -1

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("DESCRIPTION", "")

            For Each elem In list
                a += 1
                elem.WriteToXML(w, a)
            Next

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Assigns a new list to LIST, so the caller's variable ends up holding fresh bands.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xn As Xml.XmlNodeList, ByRef LIST As List(Of CostCategory))

            LIST = New List(Of CostCategory)

            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "Item"
                        Dim cat = New CostCategory
                        cat.ReadXML(nd.ChildNodes)
                        LIST.Add(cat)
                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("Item")

            w.WriteAttributeString("ID", ID)


            w.WriteElementString("CAT_MIN", CAT_MIN)
            w.WriteElementString("CAT_MAX", CAT_MAX)

            w.WriteElementString("STRAIN_MIN", STRAIN_MIN)
            w.WriteElementString("STRAIN_MAX", STRAIN_MAX)

            w.WriteElementString("COST_AVE_P_MIN", COST_AVE_P_MIN)
            w.WriteElementString("COST_AVE_P_MAX", COST_AVE_P_MAX)

            w.WriteElementString("COST_95_P_MIN", COST_95_P_MIN)
            w.WriteElementString("COST_95_P_MAX", COST_95_P_MAX)

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' InnerText is converted by Visual Basic rules using the current culture. A file written
        ''' with a different decimal separator may misread or raise InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "CAT_MIN"
                        Me.CAT_MIN = nd.InnerText
                    Case "CAT_MAX"
                        Me.CAT_MAX = nd.InnerText

                    Case "STRAIN_MIN"
                        Me.STRAIN_MIN = nd.InnerText
                    Case "STRAIN_MAX"
                        Me.STRAIN_MAX = nd.InnerText

                    Case "COST_AVE_P_MIN"
                        Me.COST_AVE_P_MIN = nd.InnerText
                    Case "COST_AVE_P_MAX"
                        Me.COST_AVE_P_MAX = nd.InnerText

                    Case "COST_95_P_MIN"
                        Me.COST_95_P_MIN = nd.InnerText
                    Case "COST_95_P_MAX"
                        Me.COST_95_P_MAX = nd.InnerText
                End Select
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Result of one strain lookup. ReturnAverageAndTotalCostProfileAtStrainValue fills only
    ''' AverageCost and Percentile95Cost.
    ''' </summary>
    Public Class CostAtStrain

        Public AverageCost As Double
        Public Percentile95Cost As Double
        Public SecondaryCost As Double
        Public TotalCost As Double


        Public Sub New()

        End Sub


#Region "XML Export"

        ''' <summary>
        ''' IDs run 0, 1, 2 in list order. Each entry is written as BuildingDamageCost, the name
        ''' ReadXMLlist looks for.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef list As List(Of CostAtStrain), Optional ByRef GENNAME As String = "BuildingDamageCostList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("DESCRIPTION", "")

            Dim a As Integer = -1
            For Each elem In list
                a += 1
                elem.WriteToXML(w, a, "BuildingDamageCost")

            Next
            w.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef xn As Xml.XmlNodeList, ByRef OutList As List(Of CostAtStrain))
            OutList = New List(Of CostAtStrain)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "BuildingDamageCost"
                        Dim o As New CostAtStrain
                        o.ReadXML(nd.ChildNodes)
                        OutList.Add(o)
                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "BuildingDamageCost")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("COST_AVE", AverageCost)
            w.WriteElementString("COST_95", Percentile95Cost)
            ' The element names for SecondaryCost and TotalCost come from TextDecoder.Decode.
            ' ReadXML must get the same names from its own Decode calls for these values to load
            ' back.
            w.WriteElementString(TextDecoder.Decode("", 57492), SecondaryCost)
            w.WriteElementString(TextDecoder.Decode("", 58352), TotalCost)

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Unmatched elements are skipped, so a cost missing from the XML stays zero.
        ''' </summary>
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)
            For Each nd As Xml.XmlNode In xn
                Select Case nd.LocalName
                    Case "COST_AVE"
                        Me.AverageCost = nd.InnerText
                    Case "COST_95"
                        Me.Percentile95Cost = nd.InnerText
                    Case TextDecoder.Decode("", 61472)
                        Me.SecondaryCost = nd.InnerText
                    Case TextDecoder.Decode("", 60896)
                        Me.TotalCost = nd.InnerText

                End Select
            Next
        End Sub
#End Region

    End Class

End Module
