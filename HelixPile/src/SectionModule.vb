Imports System.Math
Imports DeepEx.Utils
Imports MathNet.Numerics
Imports System.Xml
Imports System.Runtime.CompilerServices
Imports System.Numerics


Partial Module SectionModule


#Region "Variables"

    ''' <summary>
    ''' Module-level arrays that every caller of the module shares. WriteConcreteSectionsToXML
    ''' serializes both section arrays and treats Nothing as an empty array.
    ''' </summary>
    Public PrimarySections() As ConcreteSection, SecondarySections() As ConcreteSection
    Public BarSizes() As SectionXmlHelper.ConcreteElement, BarSizesMetric() As SectionXmlHelper.ConcreteElement
    Public ConcreteGrades() As JointStore.Joint
    Public ElementDetails() As SlabReinforcement.SlabPoint


#End Region



#Region "Reinforcement Write To XML"


    ''' <summary>
    ''' Writes an array of rebar groups as one element: a name attribute, the array's upper bound as
    ''' a child element (−1 when the array is Nothing), then one child per entry written by
    ''' WriteReinforcementSetToXML with its index as the id. The array overload of
    ''' ReadReinforcementSetsFromXML reads this layout back, sizing the array from the stored bound.
    ''' </summary>
    Public Sub WriteReinforcementSetsToXML(ByRef writer As System.Xml.XmlWriter, ByRef elementName As String, ByRef setName As String, ByRef sets() As RebarGroup)
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString(TextDecoder.Decode("", 63048), setName)
        Dim lastIndex As Integer = -1
        ' The upper bound is stored rather than the length, so a reader must ReDim to exactly this
        ' value. When sets is Nothing the −1 sentinel stays.
        If sets IsNot Nothing Then lastIndex = sets.GetUpperBound(BinaryResources.GetInt(1))
        writer.WriteElementString(TextDecoder.Decode("", 61269), CStr(lastIndex))
        ' With the −1 sentinel this test fails and no child elements are written, leaving an
        ' element with just the attribute and the bound.
        If lastIndex >= BinaryResources.GetInt(1) Then
            Dim index As Integer
            For index = BinaryResources.GetInt(1) To lastIndex
                WriteReinforcementSetToXML(writer, TextDecoder.Decode("", 63534), index, sets(index))
            Next
        End If
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Mirrors the array overload so both containers produce the same XML layout. Here the stored
    ''' value comes from Count instead of GetUpperBound.
    ''' </summary>
    Public Sub WriteReinforcementSetsToXML(ByRef writer As System.Xml.XmlWriter, ByRef elementName As String, ByRef setName As String, ByRef sets As List(Of RebarGroup))
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString(TextDecoder.Decode("", 60331), setName)
        Dim lastIndex As Integer = -1
        ' A Nothing list keeps −1, so a reader sees the same sentinel as for a Nothing array.
        If sets IsNot Nothing Then lastIndex = sets.Count - BinaryResources.GetInt(0)
        writer.WriteElementString(TextDecoder.Decode("", 61775), CStr(lastIndex))
        If lastIndex >= BinaryResources.GetInt(1) Then
            Dim index As Integer
            For index = BinaryResources.GetInt(1) To lastIndex
                ' Items are reached by list position, so each child's id is its position in the
                ' list.
                WriteReinforcementSetToXML(writer, TextDecoder.Decode("", 59362), index, sets(index))
            Next
        End If
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one rebar group as an element carrying the given id. The bar is delegated to
    ''' SlabDesign.WriteRebarToXML, and each scalar property becomes a child element converted with
    ''' CStr. ReadReinforcementSetFromXML matches children by local name, so these element names
    ''' must stay in step with the ones it looks for.
    ''' </summary>
    Public Sub WriteReinforcementSetToXML(ByRef writer As System.Xml.XmlWriter, ByRef elementName As String, ByRef id As String, ByRef rebarSet As RebarGroup)
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString(TextDecoder.Decode("", 63006), id)
        SlabDesign.WriteRebarToXML(writer, TextDecoder.Decode("", 59188), rebarSet.Bar, TextDecoder.Decode("", 59188))
        ' CStr formats with the current culture, and the reader parses with CDbl, CInt and CBool
        ' the same way, so values round-trip when writing and reading use compatible number
        ' formats.
        writer.WriteElementString(TextDecoder.Decode("", 57521), CStr(rebarSet.Position2))
        writer.WriteElementString(TextDecoder.Decode("", 60873), CStr(rebarSet.CentreCoord))
        writer.WriteElementString(TextDecoder.Decode("", 57357), CStr(rebarSet.Cclear))
        writer.WriteElementString(TextDecoder.Decode("", 60533), CStr(rebarSet.SteelArea))
        writer.WriteElementString(TextDecoder.Decode("", 59628), CStr(rebarSet.UseSpacing))
        writer.WriteElementString(TextDecoder.Decode("", 63212), CStr(rebarSet.Space))
        writer.WriteElementString(TextDecoder.Decode("", 58094), CStr(rebarSet.Placement))
        writer.WriteElementString(TextDecoder.Decode("", 60956), CStr(rebarSet.Length1))
        writer.WriteElementString(TextDecoder.Decode("", 58275), CStr(rebarSet.Length2))
        writer.WriteElementString(TextDecoder.Decode("", 57924), CStr(rebarSet.OffsetX))
        writer.WriteElementString(TextDecoder.Decode("", 62125), CStr(rebarSet.Use))
        writer.WriteEndElement()
    End Sub

#End Region

#Region "Reinforcement Read From XML"

    ''' <summary>
    ''' Rebuilds an array from the layout written by WriteReinforcementSetsToXML. The bound element
    ''' resizes the array and fills each slot with a fresh RebarGroup. Each set element then
    ''' advances currentIndex by the step from BinaryResources.GetInt(0) and fills the next slot, so
    ''' entries land in document order rather than by their id attribute.
    ''' </summary>
    Public Sub ReadReinforcementSetsFromXML(ByRef nodes As System.Xml.XmlNodeList, ByRef sets() As RebarGroup)
        ' Because sets is cleared first, a node list with no bound element, or with a negative
        ' bound, leaves sets as Nothing.
        sets = Nothing
        Dim currentIndex As Integer = -1
        For Each node As System.Xml.XmlNode In nodes
            Dim upperBound As Integer, nodeName As String = node.LocalName
            Select Case nodeName
                Case TextDecoder.Decode("", 60237)
                    upperBound = CInt(node.InnerText)
                    If upperBound >= BinaryResources.GetInt(1) Then
                        ' ReDim without Preserve discards anything the array held before.
                        ReDim sets(upperBound)
                        Dim index As Integer
                        For index = BinaryResources.GetInt(1) To upperBound
                            sets(index) = New RebarGroup
                        Next
                    End If
                Case TextDecoder.Decode("", 60636)
                    currentIndex = currentIndex + BinaryResources.GetInt(0)
                    ' Creates the group here if the slot was not already filled when the array was
                    ' sized.
                    If sets(currentIndex) Is Nothing Then
                        sets(currentIndex) = New RebarGroup
                    End If
                    ReadReinforcementSetFromXML(node.ChildNodes, sets(currentIndex))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Appends one new group per set element, so the list's final length equals the number of set
    ''' elements found. The caller must pass an existing list, because Clear is called on it before
    ''' anything else.
    ''' </summary>
    Public Sub ReadReinforcementSetsFromXML(ByRef nodes As System.Xml.XmlNodeList, ByRef sets As List(Of RebarGroup))
        sets.Clear()
        Dim currentIndex As Integer = -1
        For Each node As System.Xml.XmlNode In nodes
            Dim nodeName As String = node.LocalName
            Select Case nodeName
                ' The stored bound is matched but has no effect; the list grows through Add
                ' instead of being presized.
                Case TextDecoder.Decode("", 62352)
                Case TextDecoder.Decode("", 58448)
                    currentIndex = currentIndex + BinaryResources.GetInt(0)
                    Dim newSet As New RebarGroup
                    ReadReinforcementSetFromXML(node.ChildNodes, newSet)
                    sets.Add(newSet)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Fills an existing group from its child elements by local name. Unknown names are skipped,
    ''' and properties with no matching element keep their prior values, so a freshly created group
    ''' keeps its defaults. CDbl, CInt and CBool throw on text they cannot convert.
    ''' </summary>
    Public Sub ReadReinforcementSetFromXML(ByRef nodes As System.Xml.XmlNodeList, ByRef rebarSet As RebarGroup)
        For Each node As System.Xml.XmlNode In nodes
            Dim nodeName As String = node.LocalName
            Select Case nodeName
                ' The bar node itself, rather than its children, is passed so
                ' SlabDesign.ReadRebarXML can read it whole.
                Case TextDecoder.Decode("", 57514) : SlabDesign.ReadRebarXML(node, rebarSet.Bar)
                Case TextDecoder.Decode("", 58999) : rebarSet.Position2 = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 61596) : rebarSet.CentreCoord = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 60011) : rebarSet.Cclear = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 57426) : rebarSet.SteelArea = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 60568) : rebarSet.UseSpacing = CBool(node.InnerText)
                Case TextDecoder.Decode("", 59310) : rebarSet.Space = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 62898) : rebarSet.Placement = CInt(node.InnerText)
                Case TextDecoder.Decode("", 60093) : rebarSet.Length1 = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 60148) : rebarSet.Length2 = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 59115) : rebarSet.OffsetX = CDbl(node.InnerText)
                Case TextDecoder.Decode("", 61845) : rebarSet.Use = CBool(node.InnerText)
            End Select
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Builds a new ReinforcementLayer by copying the endpoints, placement, bar count, cover fields
    ''' and circular flag. It then copies the bar's area, diameter, name and standard into copy.Bar
    ''' one field at a time instead of assigning layer.Bar. No return type is declared, so the
    ''' result reaches callers typed as Object.
    ''' </summary>
    Public Function copyReinforcmentLayer(layer As SectionModule.ReinforcementLayer)

        Dim copy As New SectionModule.ReinforcementLayer With {.X1 = layer.X1, .Y1 = layer.Y1, .X2 = layer.X2, .Y2 = layer.Y2, .Placement = layer.Placement, .nBars = layer.nBars, .cIsToOuter = layer.cIsToOuter, .Cover = layer.Cover, .ClearCover = layer.ClearCover, .IsCircular = layer.IsCircular}
        ' Only these four Bar members are carried across by the lines below.
        copy.Bar.SteelArea = layer.Bar.SteelArea
        copy.Bar.Diameter = layer.Bar.Diameter
        copy.Bar.Name = layer.Bar.Name
        copy.Bar.Standard = layer.Bar.Standard

        Return copy

    End Function

#Region "Write/Read of Concrete Sections"

    ''' <summary>
    ''' Writes two elements in turn, first for PrimarySections and then for SecondarySections. Each
    ''' holds an attribute and the array's upper bound (−1 when Nothing), then for each section its
    ''' own XML followed by its rebar data from WriteRebarsToXML.
    ''' </summary>
    Public Sub WriteConcreteSectionsToXML(ByRef writer As XmlWriter, ByRef name As String)

        writer.WriteStartElement(TextDecoder.Decode("", 58683))
        writer.WriteAttributeString(TextDecoder.Decode("", 60761), TextDecoder.Decode("", 58162))
        Dim lastIndex As Integer
        If PrimarySections Is Nothing Then
            lastIndex = -1
        Else
            lastIndex = PrimarySections.GetUpperBound(BinaryResources.GetInt(1))
        End If
        writer.WriteElementString(TextDecoder.Decode("", 59675), CStr(lastIndex))

        If lastIndex >= BinaryResources.GetInt(1) Then
            For index As Integer = BinaryResources.GetInt(1) To lastIndex
                ' The section and its rebar element are written with the same index, so the two
                ' can be paired again when read.
                PrimarySections(index).WriteConcreteSectionToXML(writer, index, TextDecoder.Decode("", 61441))
                WriteRebarsToXML(writer, index, PrimarySections(index))

            Next
        End If
        writer.WriteEndElement()

        ' lastIndex is reused for the secondary array, and both branches below reassign it, so no
        ' value from the primary block carries over.
        writer.WriteStartElement(TextDecoder.Decode("", 58648))
        writer.WriteAttributeString(TextDecoder.Decode("", 60761), TextDecoder.Decode("", 58162))
        If SecondarySections Is Nothing Then
            lastIndex = -1
        Else
            lastIndex = SecondarySections.GetUpperBound(BinaryResources.GetInt(1))
        End If
        writer.WriteElementString(TextDecoder.Decode("", 61429), CStr(lastIndex))

        If lastIndex >= BinaryResources.GetInt(1) Then
            For index As Integer = BinaryResources.GetInt(1) To lastIndex
                SecondarySections(index).WriteConcreteSectionToXML(writer, index, TextDecoder.Decode("", 61441))
                WriteRebarsToXML(writer, index, SecondarySections(index))
            Next
        End If
        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes one section's reinforcement in this order: first an element recording the Position2
    ''' of the first group in the bottom, top, left and right arrays (−1 when an array is Nothing),
    ''' then one element per side plus one for shear, each holding a bar via
    ''' SlabDesign.WriteRebarToXML, then the stirrup leg count, and finally the section's user bar
    ''' settings.
    ''' </summary>
    Public Sub WriteRebarsToXML(ByRef writer As System.Xml.XmlWriter, ByRef id As String, ByRef section As ConcreteSection)

        writer.WriteStartElement(TextDecoder.Decode("", 61113))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), id)
        Dim count As Integer
        If section.RSbot Is Nothing Then
            count = -1
        Else
            ' Position2 is a Double, and CInt rounds half values to the even neighbour; for
            ' example, 2.5 becomes 2 and 3.5 becomes 4.
            count = CInt(section.RSbot(BinaryResources.GetInt(1)).Position2)
        End If
        writer.WriteElementString(TextDecoder.Decode("", 58404), CStr(count))
        ' count is reused for each side, and every branch assigns it, so each element reflects
        ' only its own array.
        If section.RStop Is Nothing Then
            count = -1
        Else
            count = CInt(section.RStop(BinaryResources.GetInt(1)).Position2)
        End If
        writer.WriteElementString(TextDecoder.Decode("", 60761), CStr(count))
        If section.RSleft Is Nothing Then
            count = -1
        Else
            count = CInt(section.RSleft(BinaryResources.GetInt(1)).Position2)
        End If
        writer.WriteElementString(TextDecoder.Decode("", 57391), CStr(count))
        If section.RSright Is Nothing Then
            count = -1
        Else
            count = CInt(section.RSright(BinaryResources.GetInt(1)).Position2)
        End If
        writer.WriteElementString(TextDecoder.Decode("", 59438), CStr(count))

        writer.WriteEndElement()

        writer.WriteStartElement(TextDecoder.Decode("", 62914))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), TextDecoder.Decode("", 60168))
        ' This and the three bar elements after it read the first group of RStop, RSbot, RSleft
        ' and RSright directly, so all four arrays must be non-Nothing to get past this point.
        SlabDesign.WriteRebarToXML(writer, BinaryResources.GetInt(1), section.RStop(BinaryResources.GetInt(1)).Bar, TextDecoder.Decode("", 63480))
        writer.WriteEndElement()

        writer.WriteStartElement(TextDecoder.Decode("", 60495))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), TextDecoder.Decode("", 60168))
        SlabDesign.WriteRebarToXML(writer, BinaryResources.GetInt(0), section.RSbot(BinaryResources.GetInt(1)).Bar, TextDecoder.Decode("", 63480))
        writer.WriteEndElement()

        writer.WriteStartElement(TextDecoder.Decode("", 59941))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), TextDecoder.Decode("", 60168))
        SlabDesign.WriteRebarToXML(writer, BinaryResources.GetInt(0), section.RSleft(BinaryResources.GetInt(1)).Bar, TextDecoder.Decode("", 63480))
        writer.WriteEndElement()

        writer.WriteStartElement(TextDecoder.Decode("", 60835))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), TextDecoder.Decode("", 60168))
        SlabDesign.WriteRebarToXML(writer, BinaryResources.GetInt(0), section.RSright(BinaryResources.GetInt(1)).Bar, TextDecoder.Decode("", 63480))
        writer.WriteEndElement()

        writer.WriteStartElement(TextDecoder.Decode("", 58031))
        writer.WriteAttributeString(TextDecoder.Decode("", 63476), TextDecoder.Decode("", 60168))
        ' The shear bar comes straight from section.ShearRebar rather than from a group array.
        SlabDesign.WriteRebarToXML(writer, BinaryResources.GetInt(3), section.ShearRebar, TextDecoder.Decode("", 63480))
        writer.WriteEndElement()

        ' The leg count is converted with CStr like the other scalars. WriteUserBarSettingsToXML
        ' then appends to the same open writer, after the section's closing rebar elements.
        writer.WriteElementString(TextDecoder.Decode("", 61935), CStr(section.N_stirrup_legs))

        section.WriteUserBarSettingsToXML(writer)

    End Sub

#End Region


End Module
