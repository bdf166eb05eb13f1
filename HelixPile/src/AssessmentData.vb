Imports System.Xml

''' <summary>
''' Holds the data model for a building assessment: one building's classification record, score
''' tables, displacement ranges, damage action levels with their limit ranges, and strain limit
''' bands. StructureClassificationSet, BuildingDisplacementGroup and StrainRecommendationGroup each
''' carry a BUILDING_TYPES list, and a lookup returns the first group whose list contains a given
''' type. Within a group, value lookups scan ranges in list order and return the first one whose
''' inclusive bounds contain the value, so list order decides which entry wins at a shared boundary.
''' Every class saves itself through paired WriteToXML/ReadXML methods and shared list helpers. List
''' readers always replace the target list with a new one, and XML element names and numeric
''' constants come from TextDecoder.Decode and BinaryResources rather than literals.
''' </summary>
Module AssessmentData

#Region "My"


#Region "Score Classification"

    ''' <summary>
    ''' Assessment record for one building, holding the chosen category codes and factors plus the
    ''' resulting scores. Nothing in this class computes a score; it only stores the values and
    ''' carries them through Clone and XML. Any field added here must also be added to Clone,
    ''' WriteToXML and ReadXML, because each of them lists the fields explicitly.
    ''' </summary>
    Public Class BuildingScoreClassification

        ''' <summary>
        ''' Starts at -1, the same value as ScoreEntry.NotSet, so a fresh record can be told apart
        ''' from one whose profile has been chosen.
        ''' </summary>
        Public UseProfile As Integer = -1

        ''' <summary>
        ''' Both factors start at the same BinaryResources value, and both category codes start at
        ''' -1 until a category is picked.
        ''' </summary>
        Public ImportanceFactor As Double = BinaryResources.GetDouble(9)
        Public ImportanceCategory As Integer = -1
        Public OccupancyFactor As Double = BinaryResources.GetDouble(9)
        Public OccupancyCategory As Integer = -1
        ''' <summary>
        ''' The remaining integer fields are left at the Integer default of 0 until a caller or
        ''' ReadXML sets them.
        ''' </summary>
        Public AgeClass As Integer
        Public NumberOfFloors As Integer
        Public NumberOfBasementFloors As Integer
        Public FoundationType As Integer
        Public HistoryOfExistingDamage As Integer
        Public HorizontalAdditions As Integer
        Public VerticalAdditions As Integer
        Public ModificationsToLoadCarryingMembers As Integer
        Public InTouchWithOtherStructures As Integer
        Public SubstrataIssues As Integer
        Public SoftStoreyConditions As Integer
        Public SurroundingEnvironment As Integer
        Public VerticalElementArrangement As Integer
        Public VerticalElementDensity As Integer
        Public ExistingStructuralCondition As Integer
        ''' <summary>
        ''' OverallScore and InitialDamageScore start at 0 and are only copied, written and read
        ''' here. Whatever fills them lives outside this class.
        ''' </summary>
        Public OverallScore As Double
        Public InitialDamageScore As Double

        ''' <summary>
        ''' Every field is a value type, so this field-by-field copy gives a fully independent
        ''' record, and changing the clone never touches the source.
        ''' </summary>
        Public Function Clone() As BuildingScoreClassification
            Return New BuildingScoreClassification With {
                .UseProfile = Me.UseProfile,
                .ImportanceFactor = Me.ImportanceFactor,
                .ImportanceCategory = Me.ImportanceCategory,
                .OccupancyFactor = Me.OccupancyFactor,
                .OccupancyCategory = Me.OccupancyCategory,
                .AgeClass = Me.AgeClass,
                .NumberOfFloors = Me.NumberOfFloors,
                .NumberOfBasementFloors = Me.NumberOfBasementFloors,
                .FoundationType = Me.FoundationType,
                .HistoryOfExistingDamage = Me.HistoryOfExistingDamage,
                .HorizontalAdditions = Me.HorizontalAdditions,
                .VerticalAdditions = Me.VerticalAdditions,
                .ModificationsToLoadCarryingMembers = Me.ModificationsToLoadCarryingMembers,
                .InTouchWithOtherStructures = Me.InTouchWithOtherStructures,
                .SubstrataIssues = Me.SubstrataIssues,
                .SoftStoreyConditions = Me.SoftStoreyConditions,
                .SurroundingEnvironment = Me.SurroundingEnvironment,
                .VerticalElementArrangement = Me.VerticalElementArrangement,
                .VerticalElementDensity = Me.VerticalElementDensity,
                .ExistingStructuralCondition = Me.ExistingStructuralCondition,
                .OverallScore = Me.OverallScore,
                .InitialDamageScore = Me.InitialDamageScore}

        End Function

        ''' <summary>
        ''' Writes one element named GENAME with ID as an attribute and one child element per field,
        ''' in declaration order. Numbers are turned into strings by implicit conversion, which uses
        ''' the current culture. The same culture must be in effect when ReadXML converts them back,
        ''' or decimal values may not parse. The caller owns the writer and must already have a
        ''' document or parent element open.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                          ByRef ID As String,
                          Optional ByRef GENAME As String = "BuildingScoreClassification")

            w.WriteStartElement(GENAME)
            w.WriteAttributeString(TextDecoder.Decode("", 59506), ID)

            w.WriteElementString(TextDecoder.Decode("", 62081), Me.UseProfile)
            w.WriteElementString(TextDecoder.Decode("", 63612), Me.ImportanceFactor)
            w.WriteElementString(TextDecoder.Decode("", 63277), Me.ImportanceCategory)
            w.WriteElementString(TextDecoder.Decode("", 60242), Me.OccupancyFactor)
            w.WriteElementString(TextDecoder.Decode("", 60932), Me.OccupancyCategory)
            w.WriteElementString(TextDecoder.Decode("", 62723), Me.AgeClass)
            w.WriteElementString(TextDecoder.Decode("", 63515), Me.NumberOfFloors)
            w.WriteElementString(TextDecoder.Decode("", 57883), Me.NumberOfBasementFloors)
            w.WriteElementString(TextDecoder.Decode("", 62057), Me.FoundationType)
            w.WriteElementString(TextDecoder.Decode("", 59172), Me.HistoryOfExistingDamage)
            w.WriteElementString(TextDecoder.Decode("", 59096), Me.HorizontalAdditions)
            w.WriteElementString(TextDecoder.Decode("", 60184), Me.VerticalAdditions)
            w.WriteElementString(TextDecoder.Decode("", 60891), Me.ModificationsToLoadCarryingMembers)
            w.WriteElementString(TextDecoder.Decode("", 63507), Me.InTouchWithOtherStructures)
            w.WriteElementString(TextDecoder.Decode("", 62570), Me.SubstrataIssues)
            w.WriteElementString(TextDecoder.Decode("", 59819), Me.SoftStoreyConditions)
            w.WriteElementString(TextDecoder.Decode("", 58834), Me.SurroundingEnvironment)
            w.WriteElementString(TextDecoder.Decode("", 61605), Me.VerticalElementArrangement)
            w.WriteElementString(TextDecoder.Decode("", 62142), Me.VerticalElementDensity)
            w.WriteElementString(TextDecoder.Decode("", 61308), Me.ExistingStructuralCondition)
            w.WriteElementString(TextDecoder.Decode("", 58991), Me.OverallScore)
            w.WriteElementString(TextDecoder.Decode("", 60899), Me.InitialDamageScore)

            ' Closes the GENAME element opened above, so the writer returns to the caller's parent
            ' element.
            w.WriteEndElement() 'BuildingScoreClassification
        End Sub

        ''' <summary>
        ''' Walks the child nodes and assigns each recognised element by LocalName. Unknown elements
        ''' are ignored. Fields whose element is missing keep their current values, so reading into
        ''' a used record mixes old and new data. Text that does not convert to the field's numeric
        ''' type raises a cast exception and stops the read partway through.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    ' Each case key is a separate decode call from the one used by the writer, so
                    ' a round trip works only if each pair decodes to the same name.
                    Case TextDecoder.Decode("", 58567) : Me.UseProfile = node.InnerText
                    Case TextDecoder.Decode("", 61178) : Me.ImportanceFactor = node.InnerText
                    Case TextDecoder.Decode("", 62979) : Me.ImportanceCategory = node.InnerText
                    Case TextDecoder.Decode("", 61221) : Me.OccupancyFactor = node.InnerText
                    Case TextDecoder.Decode("", 61310) : Me.OccupancyCategory = node.InnerText
                    Case TextDecoder.Decode("", 62677) : Me.AgeClass = node.InnerText
                    Case TextDecoder.Decode("", 60553) : Me.NumberOfFloors = node.InnerText
                    Case TextDecoder.Decode("", 62706) : Me.NumberOfBasementFloors = node.InnerText
                    Case TextDecoder.Decode("", 57838) : Me.FoundationType = node.InnerText
                    Case TextDecoder.Decode("", 61283) : Me.HistoryOfExistingDamage = node.InnerText
                    Case TextDecoder.Decode("", 63660) : Me.HorizontalAdditions = node.InnerText
                    Case TextDecoder.Decode("", 59553) : Me.VerticalAdditions = node.InnerText
                    Case TextDecoder.Decode("", 62330) : Me.ModificationsToLoadCarryingMembers = node.InnerText
                    Case TextDecoder.Decode("", 62183) : Me.InTouchWithOtherStructures = node.InnerText
                    Case TextDecoder.Decode("", 60561) : Me.SubstrataIssues = node.InnerText
                    Case TextDecoder.Decode("", 58352) : Me.SoftStoreyConditions = node.InnerText
                    Case TextDecoder.Decode("", 59453) : Me.SurroundingEnvironment = node.InnerText
                    Case TextDecoder.Decode("", 63212) : Me.VerticalElementArrangement = node.InnerText
                    Case TextDecoder.Decode("", 59973) : Me.VerticalElementDensity = node.InnerText
                    Case TextDecoder.Decode("", 58809) : Me.ExistingStructuralCondition = node.InnerText
                    Case TextDecoder.Decode("", 63164) : Me.OverallScore = node.InnerText
                    Case TextDecoder.Decode("", 62526) : Me.InitialDamageScore = node.InnerText

                End Select
            Next
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' One row of a score table: a description, the score it contributes, and an optional value
    ''' test given by Val, ValMin, ValMax and the ValCheck code. The code that reads ValCheck lives
    ''' outside this class. The table builders in StructureClassificationSet set it either to a
    ''' BinaryResources value or to -1.
    ''' </summary>
    Public Class ScoreEntry

        Public Description As String
        Public Score As Double
        Public Val As Double
        ''' <summary>
        ''' Defaults to a BinaryResources value. Rows built with an explicit ValCheck overwrite it,
        ''' so only rows read from XML without that element keep this default.
        ''' </summary>
        Public ValCheck As Integer = BinaryResources.GetInt(1)
        Public ValMax As Double
        Public ValMin As Double
        ''' <summary>
        ''' Set only on the last, open-ended rows of the floor tables; every other row leaves it as
        ''' Nothing.
        ''' </summary>
        Public SpecialAnalysisRequired As String

        ''' <summary>
        ''' Shared codes. NotSet (-1) matches the -1 used for unset categories in
        ''' BuildingScoreClassification and for ValCheck in categorical rows.
        ''' </summary>
        Public Const NotSet As Integer = -1
        Public Const ScoreLevel0 As Integer = 0
        Public Const ScoreLevel1 As Integer = 1
        Public Const ScoreLevel2 As Integer = 2
        Public Const ScoreLevel3 As Integer = 3
        Public Const ScoreLevel4 As Integer = 4

        ''' <summary>
        ''' Writes a wrapper element named elementName with an id attribute, then each entry in list
        ''' order. A Nothing list still produces an empty wrapper, so the reader always finds the
        ''' container. Each entry's ID is a running Integer counter, converted to String for the
        ''' ByRef parameter.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                                ByRef items As List(Of ScoreEntry),
                                ByRef elementName As String,
                                ByRef id As String)


            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 58203), id)
            ' The counter starts at -1 and is advanced before each write, so the first entry's ID
            ' is -1 plus one step of BinaryResources.GetInt(0).
            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)

                Next
            End If

            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Replaces the caller's list with a fresh one through ByRef, so it never appends to old
        ''' contents and never returns Nothing. Only children with the entry element name become
        ''' rows; other nodes are skipped. Document order is kept, which matters because score
        ''' tables are matched in order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of ScoreEntry))

            items = New List(Of ScoreEntry)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 58331)
                        items.Add(New ScoreEntry)
                        ' Adds the new row first and then fills the last element, so the list
                        ' order follows document order.
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes a single row under a fixed element name with ID as an attribute, using the same
        ''' implicit, culture-dependent number conversion as the other writers.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                      ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 62717))
            w.WriteAttributeString(TextDecoder.Decode("", 60896), ID)

            w.WriteElementString(TextDecoder.Decode("", 61568), Description)
            w.WriteElementString(TextDecoder.Decode("", 63133), Score)
            w.WriteElementString(TextDecoder.Decode("", 60215), Val)
            w.WriteElementString(TextDecoder.Decode("", 62088), ValCheck)
            w.WriteElementString(TextDecoder.Decode("", 59443), ValMax)
            w.WriteElementString(TextDecoder.Decode("", 60603), ValMin)
            w.WriteElementString(TextDecoder.Decode("", 63169), SpecialAnalysisRequired)


            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Fills fields from child elements by name. Missing elements leave the constructor
        ''' defaults in place, including the BinaryResources default for ValCheck.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57792) : Me.Description = node.InnerText
                    Case TextDecoder.Decode("", 61052) : Me.Score = node.InnerText
                    Case TextDecoder.Decode("", 59738) : Me.Val = node.InnerText
                    Case TextDecoder.Decode("", 60453) : Me.ValCheck = node.InnerText
                    Case TextDecoder.Decode("", 60216) : Me.ValMax = node.InnerText
                    Case TextDecoder.Decode("", 63324) : Me.ValMin = node.InnerText
                    Case TextDecoder.Decode("", 62488) : Me.SpecialAnalysisRequired = node.InnerText

                End Select

            Next
        End Sub

    End Class

    ''' <summary>
    ''' Score tables for the set of building types listed in BUILDING_TYPES, with one ScoreEntry
    ''' list per criterion plus importance and occupancy categories. All lists start empty and not
    ''' Nothing. The builder methods and ReadXML replace whole lists rather than editing them in
    ''' place, so a list reference taken before a rebuild or read goes stale.
    ''' </summary>
    Public Class StructureClassificationSet


        Public Description As String

        ''' <summary>
        ''' Integer type codes that ReturnMatchingBuildingType tests with Contains.
        ''' </summary>
        Public BUILDING_TYPES As New List(Of Integer)
        Public AgeClass As New List(Of ScoreEntry)
        Public NumberOfFloors As New List(Of ScoreEntry)
        Public NumberOfBasementFloors As New List(Of ScoreEntry)
        Public FoundationType As New List(Of ScoreEntry)
        Public HistoryOfExistingDamage As New List(Of ScoreEntry)
        Public HorizontalAdditions As New List(Of ScoreEntry)
        Public VerticalAdditions As New List(Of ScoreEntry)
        Public ModificationsToStructure As New List(Of ScoreEntry)
        Public InTouchWithOtherStructures As New List(Of ScoreEntry)
        Public SubStrataIssues As New List(Of ScoreEntry)
        Public SoftStoreyConditions As New List(Of ScoreEntry)
        Public SurroundingEnvironment As New List(Of ScoreEntry)
        Public VerticalElementArrangement As New List(Of ScoreEntry)
        Public VerticalElementDensity As New List(Of ScoreEntry)
        Public ExistingStructuralCondition As New List(Of ScoreEntry)
        Public ImportanceCategories As New List(Of ScoreEntry)
        Public OccupancyCategories As New List(Of ScoreEntry)


        ''' <summary>
        ''' Linear scan returning the first set whose BUILDING_TYPES contains the code. If two sets
        ''' share a code, the earlier set in the list always wins. If no set matches, the result is
        ''' Nothing, and a Nothing sets list throws when the loop starts.
        ''' </summary>
        Shared Function ReturnMatchingBuildingType(ByRef buildingType As Integer,
                                                  ByRef sets As List(Of StructureClassificationSet)) As StructureClassificationSet

            For Each Entry In sets

                If Entry.BUILDING_TYPES.Contains(buildingType) Then
                    Return Entry
                End If

            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Same wrapper-and-counter pattern as ScoreEntry.WriteXMLlist: a Nothing list gives an
        ''' empty wrapper, and each set is written with the running counter as its ID.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                              ByRef items As List(Of StructureClassificationSet),
                              ByRef elementName As String,
                              ByRef id As String)

            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 62711), id)
            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)

                Next
            End If

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces items with a new list holding one set per matching child element, in document
        ''' order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of StructureClassificationSet))
            items = New List(Of StructureClassificationSet)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 60988)
                        items.Add(New StructureClassificationSet)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)
                End Select
            Next

        End Sub


        ''' <summary>
        ''' Writes the description and the type codes (through XmlStore), then each criterion list
        ''' as its own wrapper element through ScoreEntry.WriteXMLlist. Every list is written even
        ''' when it is empty, so ReadXML can rebuild the full shape.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                        ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 58989))
            w.WriteAttributeString(TextDecoder.Decode("", 57486), ID)
            w.WriteElementString(TextDecoder.Decode("", 63231), Description)
            XmlStore.WriteIntegerListToXML(w, TextDecoder.Decode("", 63166), Me.BUILDING_TYPES, TextDecoder.Decode("", 60278))

            ScoreEntry.WriteXMLlist(w, Me.AgeClass, TextDecoder.Decode("", 63661), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.NumberOfFloors, TextDecoder.Decode("", 58352), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.NumberOfBasementFloors, TextDecoder.Decode("", 59791), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.FoundationType, TextDecoder.Decode("", 59772), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.HistoryOfExistingDamage, TextDecoder.Decode("", 61539), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.HorizontalAdditions, TextDecoder.Decode("", 58770), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.VerticalAdditions, TextDecoder.Decode("", 62123), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.ModificationsToStructure, TextDecoder.Decode("", 57891), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.InTouchWithOtherStructures, TextDecoder.Decode("", 62857), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.SubStrataIssues, TextDecoder.Decode("", 58327), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.SoftStoreyConditions, TextDecoder.Decode("", 61872), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.SurroundingEnvironment, TextDecoder.Decode("", 58362), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.VerticalElementArrangement, TextDecoder.Decode("", 57921), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.VerticalElementDensity, TextDecoder.Decode("", 58300), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.ExistingStructuralCondition, TextDecoder.Decode("", 58200), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.ImportanceCategories, TextDecoder.Decode("", 59015), TextDecoder.Decode("", 63322))
            ScoreEntry.WriteXMLlist(w, Me.OccupancyCategories, TextDecoder.Decode("", 59571), TextDecoder.Decode("", 62236))

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Routes each child element to the reader for its criterion. Each ScoreEntry.ReadXMLlist
        ''' call replaces that list outright. Criteria with no element in the XML keep whatever the
        ''' instance already held, which is an empty list for a new instance. BUILDING_TYPES is
        ''' handed to XmlStore to fill.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 60325) : Me.Description = node.InnerText
                    Case TextDecoder.Decode("", 60232) : XmlStore.ReadIntegerListFromXML(node, Me.BUILDING_TYPES)

                    Case TextDecoder.Decode("", 63223) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.AgeClass)
                    Case TextDecoder.Decode("", 58102) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.NumberOfFloors)
                    Case TextDecoder.Decode("", 57770) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.NumberOfBasementFloors)
                    Case TextDecoder.Decode("", 57776) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.FoundationType)
                    Case TextDecoder.Decode("", 58295) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.HistoryOfExistingDamage)
                    Case TextDecoder.Decode("", 63655) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.HorizontalAdditions)
                    Case TextDecoder.Decode("", 57459) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.VerticalAdditions)
                    Case TextDecoder.Decode("", 59126) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.ModificationsToStructure)
                    Case TextDecoder.Decode("", 63334) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.InTouchWithOtherStructures)
                    Case TextDecoder.Decode("", 58380) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.SubStrataIssues)
                    Case TextDecoder.Decode("", 60924) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.SoftStoreyConditions)
                    Case TextDecoder.Decode("", 60392) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.SurroundingEnvironment)
                    Case TextDecoder.Decode("", 59751) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.VerticalElementArrangement)
                    Case TextDecoder.Decode("", 61487) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.VerticalElementDensity)
                    Case TextDecoder.Decode("", 63032) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.ExistingStructuralCondition)
                    Case TextDecoder.Decode("", 60693) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.ImportanceCategories)
                    Case TextDecoder.Decode("", 62191) : ScoreEntry.ReadXMLlist(node.ChildNodes, Me.OccupancyCategories)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Returns two sets in a fixed order, the RC set first and the bearing-wall set second.
        ''' Neither builder fills BUILDING_TYPES, so callers must add type codes before
        ''' ReturnMatchingBuildingType can return these sets.
        ''' </summary>
        Public Shared Function SetRenredexMetro() As List(Of StructureClassificationSet)

            Dim sets As New List(Of StructureClassificationSet)

            Dim rcSet As New StructureClassificationSet
            rcSet.SetRenredexMetroRCstructures()
            sets.Add(rcSet)

            Dim wallSet As New StructureClassificationSet
            wallSet.SetRenredexMetroBearingWallStructures()
            sets.Add(wallSet)

            Return sets
        End Function

        ''' <summary>
        ''' Fills every criterion of this instance from the table builders below. Each call creates
        ''' new ScoreEntry objects, so this set never shares rows with the bearing-wall set even
        ''' where the tables are alike.
        ''' </summary>
        Public Sub SetRenredexMetroRCstructures()

            Me.Description = TextDecoder.Decode("", 57572)

            Me.ImportanceCategories = SetRenredexMetroImportanceFactor()
            Me.OccupancyCategories = SetRenredexMetroOccupancyCat()

            Me.AgeClass = SetRenredexMetroAgeClasses()
            Me.NumberOfFloors = SetRenredexMetroFloorClasses()
            Me.NumberOfBasementFloors = SetRenredexMetroBasementFloorsClasses()
            Me.FoundationType = SetRenredexMetroFoundationTypes()
            Me.HistoryOfExistingDamage = SetRenredexMetroDamageHistory()
            Me.HorizontalAdditions = SetRenredexMetroHorizontalAdditions()
            Me.VerticalAdditions = SetRenredexMetroVerticalAdditions()
            Me.ModificationsToStructure = SetRenredexMetroModificationsToStructure()
            Me.InTouchWithOtherStructures = SetRenredexMetroAdjacentStructures()
            Me.SubStrataIssues = SetRenredexMetroSubstrataIssues()
            Me.SoftStoreyConditions = SetRenredexMetroSoftStorey()
            Me.SurroundingEnvironment = SetRenredexMetroEnvironmentConditions()
            Me.VerticalElementArrangement = SetRenredexMetroVerticalElementArrangement()
            Me.VerticalElementDensity = SetRenredexMetroVerticalElementDensity()
            ' This set has no existing-condition rows; the list is emptied in place rather than
            ' replaced.
            Me.ExistingStructuralCondition.Clear()

        End Sub

        ''' <summary>
        ''' Differs from the RC set in the age, floor, basement and foundation tables, and in having
        ''' an existing-condition table. All the other criteria reuse the same builders, so their
        ''' rows match the RC set's while staying separate objects.
        ''' </summary>
        Public Sub SetRenredexMetroBearingWallStructures()

            Me.Description = TextDecoder.Decode("", 57371)

            Me.ImportanceCategories = SetRenredexMetroImportanceFactor()
            Me.OccupancyCategories = SetRenredexMetroOccupancyCat()

            Me.AgeClass = SetRenredexMetroAgeClassesBearingWallStructures()
            Me.NumberOfFloors = SetRenredexMetroFloorClassesBearingWallStructures()
            Me.NumberOfBasementFloors = SetRenredexMetroBasementFloorsClassesBearingWalls()
            Me.FoundationType = SetRenredexMetroFoundationTypesBearingWalls()
            Me.HistoryOfExistingDamage = SetRenredexMetroDamageHistory()
            Me.HorizontalAdditions = SetRenredexMetroHorizontalAdditions()
            Me.VerticalAdditions = SetRenredexMetroVerticalAdditions()
            Me.ModificationsToStructure = SetRenredexMetroModificationsToStructure()
            Me.InTouchWithOtherStructures = SetRenredexMetroAdjacentStructures()
            Me.SubStrataIssues = SetRenredexMetroSubstrataIssues()
            Me.SoftStoreyConditions = SetRenredexMetroSoftStorey()
            Me.SurroundingEnvironment = SetRenredexMetroEnvironmentConditions()
            Me.VerticalElementArrangement = SetRenredexMetroVerticalElementArrangement()
            Me.VerticalElementDensity = SetRenredexMetroVerticalElementDensity()
            Me.ExistingStructuralCondition = SetRenredexMetroExistingCondition()

        End Sub

        ''' <summary>
        ''' Four age rows in ascending order. The first has only an upper bound, the two middle rows
        ''' have both bounds, and the last has only a lower bound. Each ValMax equals the next row's
        ''' ValMin, so which row a boundary value lands in depends on how the outside code reads the
        ''' ValCheck codes set here.
        ''' </summary>
        Public Function SetRenredexMetroAgeClasses() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) _
            From {
            New ScoreEntry With {.Description = TextDecoder.Decode("", 63080), .Score = BinaryResources.GetDouble(96), .ValCheck = BinaryResources.GetInt(0), .ValMax = BinaryResources.GetDouble(3185)},
            New ScoreEntry With {.Description = TextDecoder.Decode("", 59311), .Score = BinaryResources.GetDouble(85), .ValCheck = BinaryResources.GetInt(2), .ValMin = BinaryResources.GetDouble(3185), .ValMax = BinaryResources.GetDouble(3186)},
            New ScoreEntry With {.Description = TextDecoder.Decode("", 63020), .Score = BinaryResources.GetDouble(60), .ValCheck = BinaryResources.GetInt(2), .ValMin = BinaryResources.GetDouble(3186), .ValMax = BinaryResources.GetDouble(653)},
            New ScoreEntry With {.Description = TextDecoder.Decode("", 61644), .Score = BinaryResources.GetDouble(11), .ValCheck = BinaryResources.GetInt(3), .ValMin = BinaryResources.GetDouble(653)}}
        End Function

        ''' <summary>
        ''' Same open-low, closed, open-high pattern as the RC age table but with three rows, linked
        ''' the same way by shared boundary values.
        ''' </summary>
        Public Function SetRenredexMetroAgeClassesBearingWallStructures() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) _
            From {
            New ScoreEntry With {.Description = TextDecoder.Decode("", 60998), .Score = BinaryResources.GetDouble(85), .ValCheck = BinaryResources.GetInt(0), .ValMax = BinaryResources.GetDouble(1608)},
            New ScoreEntry With {.Description = TextDecoder.Decode("", 57668), .Score = BinaryResources.GetDouble(60), .ValCheck = BinaryResources.GetInt(2), .ValMin = BinaryResources.GetDouble(1608), .ValMax = BinaryResources.GetDouble(3187)},
            New ScoreEntry With {.Description = TextDecoder.Decode("", 59900), .Score = BinaryResources.GetDouble(11), .ValCheck = BinaryResources.GetInt(3), .ValMin = BinaryResources.GetDouble(3187)}}
        End Function

        ''' <summary>
        ''' Seven rows that match an exact Val, followed by one open-ended row with only ValMin and
        ''' a SpecialAnalysisRequired text, so counts past the listed values are flagged rather than
        ''' scored normally. The last two rows use the same Score resource.
        ''' </summary>
        Public Function SetRenredexMetroFloorClasses() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) _
            From {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58001), .Score = BinaryResources.GetDouble(43), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(9)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57906), .Score = BinaryResources.GetDouble(15), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(11)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62645), .Score = BinaryResources.GetDouble(60), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(43)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59437), .Score = BinaryResources.GetDouble(92), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(15)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57372), .Score = BinaryResources.GetDouble(94), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(60)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58865), .Score = BinaryResources.GetDouble(93), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(92)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59875), .Score = BinaryResources.GetDouble(690), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(94)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61347), .Score = BinaryResources.GetDouble(690), .ValCheck = BinaryResources.GetInt(15), .ValMin = BinaryResources.GetDouble(93), .SpecialAnalysisRequired = TextDecoder.Decode("", 58997)}}
        End Function

        ''' <summary>
        ''' Three exact-value rows plus one open-ended row that carries the special-analysis text,
        ''' the same pattern as the RC floor table but shorter.
        ''' </summary>
        Public Function SetRenredexMetroFloorClassesBearingWallStructures() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) _
            From {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62044), .Score = BinaryResources.GetDouble(60), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(9)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59851), .Score = BinaryResources.GetDouble(94), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(11)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59815), .Score = BinaryResources.GetDouble(85), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(43)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58341), .Score = BinaryResources.GetDouble(85), .ValCheck = BinaryResources.GetInt(15), .ValMin = BinaryResources.GetDouble(15), .SpecialAnalysisRequired = TextDecoder.Decode("", 59900)}}
        End Function

        ''' <summary>
        ''' Three rows with exact values. The last row uses a different ValCheck code from the first
        ''' two while still setting Val rather than ValMin.
        ''' </summary>
        Public Function SetRenredexMetroBasementFloorsClasses() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60263), .Score = BinaryResources.GetDouble(96), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(8)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62981), .Score = BinaryResources.GetDouble(93), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(9)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60620), .Score = BinaryResources.GetDouble(11), .ValCheck = BinaryResources.GetInt(15), .Val = BinaryResources.GetDouble(11)}}
        End Function

        ''' <summary>
        ''' Two rows: the first with the same ValCheck code as the RC basement rows, the second with
        ''' the code the RC table uses on its last row.
        ''' </summary>
        Public Function SetRenredexMetroBasementFloorsClassesBearingWalls() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61405), .Score = BinaryResources.GetDouble(96), .ValCheck = BinaryResources.GetInt(1), .Val = BinaryResources.GetDouble(8)},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63393), .Score = BinaryResources.GetDouble(93), .ValCheck = BinaryResources.GetInt(15), .Val = BinaryResources.GetDouble(9)}}
        End Function

        ''' <summary>
        ''' Categorical table: ValCheck is -1, the NotSet code, and no Val, ValMin or ValMax is set,
        ''' so each row carries only a description and a score.
        ''' </summary>
        Public Function SetRenredexMetroFoundationTypes() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59001), .Score = BinaryResources.GetDouble(97), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61288), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63643), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61195), .Score = BinaryResources.GetDouble(60), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Same four Score resources in the same order as the RC foundation table; only the
        ''' description codes differ.
        ''' </summary>
        Public Function SetRenredexMetroFoundationTypesBearingWalls() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63552), .Score = BinaryResources.GetDouble(97), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63259), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61375), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63287), .Score = BinaryResources.GetDouble(60), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Four categorical damage-history rows. This builder is shared by both building sets.
        ''' </summary>
        Public Function SetRenredexMetroDamageHistory() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57944), .Score = BinaryResources.GetDouble(195), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59538), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57476), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58110), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two categorical rows, shared by both building sets.
        ''' </summary>
        Public Function SetRenredexMetroHorizontalAdditions() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62168), .Score = BinaryResources.GetDouble(60), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57472), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two categorical rows, shared by both building sets.
        ''' </summary>
        Public Function SetRenredexMetroVerticalAdditions() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61678), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58358), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two categorical rows. Both builders call this one to fill ModificationsToStructure.
        ''' </summary>
        Public Function SetRenredexMetroModificationsToStructure() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62305), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62196), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two categorical rows with the same Score resources as
        ''' SetRenredexMetroModificationsToStructure but with different description codes.
        ''' </summary>
        Public Function SetRenredexMetroModificationsToLoadcarryingMembers() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61244), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63594), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Four categorical rows for adjacency to other structures, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroAdjacentStructures() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60665), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60827), .Score = BinaryResources.GetDouble(94), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62495), .Score = BinaryResources.GetDouble(15), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59539), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Three categorical rows for substrata, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroSubstrataIssues() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58177), .Score = BinaryResources.GetDouble(97), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57497), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61219), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two categorical rows for soft-storey conditions, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroSoftStorey() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60396), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62857), .Score = BinaryResources.GetDouble(8), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Four categorical rows for surroundings, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroEnvironmentConditions() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59755), .Score = BinaryResources.GetDouble(60), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 61636), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62132), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60599), .Score = BinaryResources.GetDouble(97), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Three categorical rows, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroVerticalElementArrangement() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57819), .Score = BinaryResources.GetDouble(60), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62039), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58747), .Score = BinaryResources.GetDouble(96), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Four categorical rows, shared by both sets.
        ''' </summary>
        Public Function SetRenredexMetroVerticalElementDensity() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62740), .Score = BinaryResources.GetDouble(60), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 63488), .Score = BinaryResources.GetDouble(85), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60277), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57899), .Score = BinaryResources.GetDouble(97), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Three categorical rows. Only the bearing-wall builder uses this table.
        ''' </summary>
        Public Function SetRenredexMetroExistingCondition() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 62887), .Score = BinaryResources.GetDouble(97), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60723), .Score = BinaryResources.GetDouble(96), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60692), .Score = BinaryResources.GetDouble(60), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Four importance rows. Here Score holds the factor value for each category rather than a
        ''' criterion score.
        ''' </summary>
        Public Function SetRenredexMetroImportanceFactor() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60645), .Score = BinaryResources.GetDouble(251), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 59401), .Score = BinaryResources.GetDouble(9), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58803), .Score = BinaryResources.GetDouble(502), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 57476), .Score = BinaryResources.GetDouble(4), .ValCheck = -1}}
        End Function

        ''' <summary>
        ''' Two occupancy rows, whose Score holds the occupancy factor for each category.
        ''' </summary>
        Public Function SetRenredexMetroOccupancyCat() As List(Of ScoreEntry)
            Return New List(Of ScoreEntry) From
                {
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 60279), .Score = BinaryResources.GetDouble(9), .ValCheck = -1},
                    New ScoreEntry With {.Description = TextDecoder.Decode("", 58074), .Score = BinaryResources.GetDouble(502), .ValCheck = -1}}
        End Function

    End Class

    ''' <summary>
    ''' Links a displacement window to a score window. Bounds are plain Doubles with no ordering
    ''' check, and ReturnBuildingScoreDisplacementLevel compares only the displacement pair.
    ''' </summary>
    Public Class DisplacementRange

        Public MinScore As Double
        Public MaxScore As Double
        Public MinDisplacement As Double
        Public MaxDisplacement As Double

        ''' <summary>
        ''' Wrapper element plus one entry per range, numbered by the running counter. A Nothing
        ''' list writes an empty wrapper.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                              ByRef items As List(Of DisplacementRange),
                              ByRef elementName As String,
                              ByRef id As String)

            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 63698), id)

            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)


                Next
            End If

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces items with a new list built from matching child elements in document order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of DisplacementRange))
            items = New List(Of DisplacementRange)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 62286)
                        items.Add(New DisplacementRange)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)

                End Select
            Next

        End Sub


        ''' <summary>
        ''' Writes the four bounds under a fixed element name, converted with the current culture.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                      ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 60887))
            w.WriteAttributeString(TextDecoder.Decode("", 59417), ID)

            w.WriteElementString(TextDecoder.Decode("", 60827), Me.MinScore)
            w.WriteElementString(TextDecoder.Decode("", 58346), Me.MaxScore)
            w.WriteElementString(TextDecoder.Decode("", 58440), Me.MinDisplacement)
            w.WriteElementString(TextDecoder.Decode("", 61354), Me.MaxDisplacement)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads the bounds by element name. Missing bounds stay at 0, which can widen or collapse
        ''' a window.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 63226) : Me.MinScore = node.InnerText
                    Case TextDecoder.Decode("", 60106) : Me.MaxScore = node.InnerText
                    Case TextDecoder.Decode("", 63447) : Me.MinDisplacement = node.InnerText
                    Case TextDecoder.Decode("", 63660) : Me.MaxDisplacement = node.InnerText

                End Select

            Next
        End Sub



    End Class

    ''' <summary>
    ''' Displacement ranges for the building types in BUILDING_TYPES.
    ''' ReturnBuildingScoreDisplacementLevel searches its ranges.
    ''' </summary>
    Public Class BuildingDisplacementGroup

        Public BUILDING_TYPES As New List(Of Integer)

        Public DisplacementRanges As New List(Of DisplacementRange)

        ''' <summary>
        ''' First group whose BUILDING_TYPES contains the code, or Nothing if none does. Unlike the
        ''' other two type lookups in this module, the list comes first and the code second.
        ''' </summary>
        Shared Function ReturnForMatchingBuildingType(ByRef groups As List(Of BuildingDisplacementGroup),
                                                      ByRef buildingType As Integer) As BuildingDisplacementGroup

            For Each Entry In groups

                If Entry.BUILDING_TYPES.Contains(buildingType) Then
                    Return Entry
                End If

            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Same wrapper-and-counter pattern as the other list writers.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                                   ByRef items As List(Of BuildingDisplacementGroup),
                                   ByRef elementName As String,
                                   ByRef id As String)

            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 57973), id)

            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)


                Next
            End If

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces items with one group per matching child element.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of BuildingDisplacementGroup))
            items = New List(Of BuildingDisplacementGroup)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 59463)
                        items.Add(New BuildingDisplacementGroup)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)


                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes the type codes through XmlStore, then the ranges through
        ''' DisplacementRange.WriteXMLlist.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                       ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 60913))
            w.WriteAttributeString(TextDecoder.Decode("", 59324), ID)

            XmlStore.WriteIntegerListToXML(w, TextDecoder.Decode("", 62365), Me.BUILDING_TYPES, TextDecoder.Decode("", 59648))
            DisplacementRange.WriteXMLlist(w, Me.DisplacementRanges, TextDecoder.Decode("", 63101), TextDecoder.Decode("", 59402))

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears both lists first, so reading into a used group never keeps stale type codes. A
        ''' group with no ranges element also ends with an empty range list rather than the old one.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            Me.BUILDING_TYPES.Clear()
            Me.DisplacementRanges.Clear()

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 63033)
                        XmlStore.ReadIntegerListFromXML(node, Me.BUILDING_TYPES)
                    Case TextDecoder.Decode("", 63191)
                        DisplacementRange.ReadXMLlist(node.ChildNodes, Me.DisplacementRanges)


                End Select
            Next

        End Sub

        ''' <summary>
        ''' Four ranges in ascending displacement order, each MaxDisplacement equal to the next
        ''' MinDisplacement, so the windows join without gaps. It returns bare ranges, so a caller
        ''' must put them into a group's DisplacementRanges and add type codes.
        ''' </summary>
        Public Shared Function SetRenredexMetroRCbuildings() As List(Of DisplacementRange)
            Return New List(Of DisplacementRange) From
                {
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(8),
                                .MaxDisplacement = BinaryResources.GetDouble(195),
                                .MinScore = BinaryResources.GetDouble(195),
                                .MaxScore = BinaryResources.GetDouble(679)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(195),
                                .MaxDisplacement = BinaryResources.GetDouble(88),
                                .MinScore = BinaryResources.GetDouble(288),
                                .MaxScore = BinaryResources.GetDouble(3188)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(88),
                                .MaxDisplacement = BinaryResources.GetDouble(3189),
                                .MinScore = BinaryResources.GetDouble(97),
                                .MaxScore = BinaryResources.GetDouble(3190)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(3189),
                                .MaxDisplacement = BinaryResources.GetDouble(236),
                                .MinScore = BinaryResources.GetDouble(96),
                                .MaxScore = BinaryResources.GetDouble(3191)}
                }

        End Function

        ''' <summary>
        ''' Same four-window shape as the RC table, with different boundaries and score windows.
        ''' </summary>
        Public Shared Function SetRenredexMetroBearingWallStructures() As List(Of DisplacementRange)
            Return New List(Of DisplacementRange) From
                {
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(8),
                                .MaxDisplacement = BinaryResources.GetDouble(195),
                                .MinScore = BinaryResources.GetDouble(97),
                                .MaxScore = BinaryResources.GetDouble(3190)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(195),
                                .MaxDisplacement = BinaryResources.GetDouble(198),
                                .MinScore = BinaryResources.GetDouble(96),
                                .MaxScore = BinaryResources.GetDouble(3191)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(198),
                                .MaxDisplacement = BinaryResources.GetDouble(90),
                                .MinScore = BinaryResources.GetDouble(95),
                                .MaxScore = BinaryResources.GetDouble(3192)},
                    New DisplacementRange With {.MinDisplacement = BinaryResources.GetDouble(90),
                                .MaxDisplacement = BinaryResources.GetDouble(236),
                                .MinScore = BinaryResources.GetDouble(85),
                                .MaxScore = BinaryResources.GetDouble(240)}
                }

        End Function

        ''' <summary>
        ''' Returns the first range with MinDisplacement &lt;= displacement &lt;= MaxDisplacement. A
        ''' value on a shared boundary goes to the earlier range; for example, with windows 0–10 and
        ''' 10–20, a displacement of 10 returns the first. The value is compared signed, with no
        ''' Math.Abs, and a value outside every window returns Nothing.
        ''' </summary>
        Public Function ReturnBuildingScoreDisplacementLevel(ByRef displacement As Double) As DisplacementRange

            For Each Entry In Me.DisplacementRanges
                If Entry.MinDisplacement <= displacement And
                  displacement <= Entry.MaxDisplacement Then
                    Return Entry
                End If
            Next

            Return Nothing
        End Function

    End Class

#Region "Damage Action Level Limit"

#Region "Alert Limit"

    ''' <summary>
    ''' Named, taggable set of DamageActionLevel entries with lookups that map a measured value to a
    ''' level. The order of ActionLevels decides which level wins where windows touch. Shared
    ''' methods save and load whole lists of sets to an XML file and find a set by TAG.
    ''' </summary>
    Public Class DamageActionLevelSet

        ''' <summary>
        ''' Identity used by GetFromTag. It is copied by Clone, so a clone is found under the same
        ''' tag as its source.
        ''' </summary>
        Public TAG As String

        ''' <summary>
        ''' Takes the next value from the shared counter, so every call gives this set a new tag.
        ''' </summary>
        Public Sub SetNextTag()
            TAG = GetNextTag()
        End Sub


        Public Description As String


        ''' <summary>
        ''' Levels in priority order. Each lookup method returns the first level whose chosen limit
        ''' matches.
        ''' </summary>
        Public ActionLevels As New List(Of DamageActionLevel)


        ''' <summary>
        ''' Default description and no tag. ReadListXML and Clone use this constructor and then
        ''' overwrite the fields.
        ''' </summary>
        Sub New()
            Me.Description = TextDecoder.Decode("", 58366)
        End Sub

        ''' <summary>
        ''' Gets a different default description from the parameterless constructor, and draws a new
        ''' tag only when withTag is True.
        ''' </summary>
        Sub New(ByVal withTag As Boolean)
            Me.Description = TextDecoder.Decode("", 58975)
            If withTag Then
                Me.SetNextTag()
            End If

        End Sub

        ''' <summary>
        ''' One counter for all sets in the process. WriteToXML writes its current value, and
        ''' ReadXML has no case that assigns it back.
        ''' </summary>
        Public Shared TagCounter As Integer

        ''' <summary>
        ''' Advances the shared counter before building the tag, so the returned tag uses the new
        ''' value, not the old one.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            TagCounter += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("", 59921) & TagCounter
        End Function

        ''' <summary>
        ''' Deep copy: each set goes through Clone, so the new list shares no sets or levels with
        ''' the source. A Nothing list throws.
        ''' </summary>
        Public Shared Function CloneList(ByRef sets As List(Of DamageActionLevelSet)) As List(Of DamageActionLevelSet)

            Dim OUT As New List(Of DamageActionLevelSet)
            For Each Entry In sets
                OUT.Add(Entry.Clone)
            Next
            Return OUT
        End Function

        ''' <summary>
        ''' Copies TAG and Description and clones every level. Because levels are cloned, editing
        ''' the copy's limits never changes the source.
        ''' </summary>
        Public Function Clone() As DamageActionLevelSet
            Dim OUT As New DamageActionLevelSet
            OUT.TAG = Me.TAG
            OUT.Description = Me.Description


            For Each Entry In Me.ActionLevels
                OUT.ActionLevels.Add(Entry.Clone)
            Next

            Return OUT
        End Function

        ''' <returns>0: GREEN, 1: YELLOW, 2: RED</returns>
        Public Function ReturnAlertMaxLevelTopo(ByRef xHD As Double,
                                       ByRef AxialAssymetry As Double,
                                       ByRef zS As Double) As Integer

            ' MaxLevel starts from a BinaryResources value and can only rise, through Math.Max
            ' with the CAT of each matched level. A measurement that matches nothing therefore
            ' leaves it at the starting value.
            Dim MaxLevel As Integer = BinaryResources.GetInt(1)

            ' Settlement is looked up on zS alone; ReturnSettlementLimitFromValue takes its
            ' absolute value.
            Dim CatSettle As DamageActionLevel = Me.ReturnSettlementLimitFromValue(zS)

            ' The horizontal magnitude combines xHD and AxialAssymetry as the root of the sum of
            ' each raised to a BinaryResources exponent, then looks up only the levels whose
            ' horizontal limit is active.
            Dim cat As DamageActionLevel = Me.ReturnHorizontalDisplacementLimitFromValue(Math.Sqrt((xHD ^ BinaryResources.GetDouble(11)) + (AxialAssymetry ^ BinaryResources.GetDouble(11))))

            ' The total magnitude adds the zS term to the same expression, so it is never smaller
            ' than the horizontal magnitude.
            Dim TotalCat As DamageActionLevel = Me.ReturnTotalDisplacementLimitFromValue(Math.Sqrt((xHD ^ BinaryResources.GetDouble(11)) +
                                                             (AxialAssymetry ^ BinaryResources.GetDouble(11)) +
                                                             (zS ^ BinaryResources.GetDouble(11))))
            ' Each lookup can return Nothing, either because no window matched or because the
            ' limit is inactive. Those results are skipped so they cannot lower the maximum.
            If Not CatSettle Is Nothing Then
                MaxLevel = Math.Max(MaxLevel, CatSettle.CAT)
            End If

            If Not cat Is Nothing Then
                MaxLevel = Math.Max(MaxLevel, cat.CAT)
            End If

            If Not TotalCat Is Nothing Then
                MaxLevel = Math.Max(MaxLevel, TotalCat.CAT)

            End If

            Return MaxLevel


        End Function

        ''' <summary>
        ''' Looks up the absolute tilt against each level's DistortionLimits in list order and
        ''' returns the first match. IsActive is not checked here, so inactive distortion limits
        ''' still match.
        ''' </summary>
        Public Function ReturnTiltLimitFromValue(ByRef xT As Double) As DamageActionLevel

            Dim val As Double = Math.Abs(xT)

            For Each Entry In Me.ActionLevels

                If Entry.DistortionLimits.IsWithinLimits(val) Then
                    Return Entry
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Same first-match scan on SettlementLimits using the absolute value, also without an
        ''' IsActive check.
        ''' </summary>
        Public Function ReturnSettlementLimitFromValue(ByRef zS As Double) As DamageActionLevel

            Dim val As Double = Math.Abs(zS)

            For Each Entry In Me.ActionLevels

                If Entry.SettlementLimits.IsWithinLimits(val) Then
                    Return Entry
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' AndAlso skips the bounds test for levels whose horizontal limit is inactive, so only
        ''' active windows can match.
        ''' </summary>
        Public Function ReturnHorizontalDisplacementLimitFromValue(ByRef xHD As Double) As DamageActionLevel

            Dim val As Double = Math.Abs(xHD)

            For Each Entry In Me.ActionLevels

                If Entry.HorizontalDisplacementLimits.IsActive AndAlso
                Entry.HorizontalDisplacementLimits.IsWithinLimits(val) Then '' ver 1.2.7
                    Return Entry
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Same active-only, first-match scan as the horizontal lookup, but against
        ''' TotalDisplacementLimits.
        ''' </summary>
        Public Function ReturnTotalDisplacementLimitFromValue(ByRef zTD As Double) As DamageActionLevel

            Dim val As Double = Math.Abs(zTD)

            For Each Entry In Me.ActionLevels

                If Entry.TotalDisplacementLimits.IsActive AndAlso
                Entry.TotalDisplacementLimits.IsWithinLimits(val) Then '' ver 1.2.7
                    Return Entry
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Writes a wrapper element named GENNAME with ID, then each set under one fixed element
        ''' name. A Nothing list gives an empty wrapper.
        ''' </summary>
        Public Shared Sub WriteListXML(ByRef w As XmlWriter,
                                       ByRef ID As String,
                                       ByRef List As List(Of DamageActionLevelSet),
                                       Optional ByRef GENNAME As String = "BuildingDamageActionLevelLimitSetList")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58494), ID)

            If Not List Is Nothing Then
                Dim cc As Integer = -1
                For Each Entry In List
                    Entry.WriteToXML(w, cc, TextDecoder.Decode("", 63121))
                Next
            End If

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Writes the description, the shared TagCounter value and this set's TAG, then the levels
        ''' through DamageActionLevel.WriteXMLlist.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                      ByRef ID As String,
                      Optional ByRef GENNAME As String = "BuildingDamageActionLevelLimitSet")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 61092), ID)

            w.WriteElementString(TextDecoder.Decode("", 59953), Me.Description)
            w.WriteElementString(TextDecoder.Decode("", 59799), TagCounter)
            w.WriteElementString(TextDecoder.Decode("", 63692), Me.TAG)

            DamageActionLevel.WriteXMLlist(w, Me.ActionLevels, TextDecoder.Decode("", 60960), TextDecoder.Decode("", 58946))

            w.WriteEndElement() 'ID

        End Sub

        ''' <summary>
        ''' Reads TAG and Description, and replaces ActionLevels with a new list when the levels
        ''' element is present.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 58408) : Me.TAG = node.InnerText
                    Case TextDecoder.Decode("", 63391) : Me.Description = node.InnerText
                    Case TextDecoder.Decode("", 60771) : DamageActionLevel.ReadXMLlist(node.ChildNodes, Me.ActionLevels)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Replaces sets with a new list holding one set per matching child element, each built
        ''' with the default constructor and then filled.
        ''' </summary>
        Shared Sub ReadListXML(ByRef nodes As XmlNodeList, ByRef sets As List(Of DamageActionLevelSet))

            sets = New List(Of DamageActionLevelSet)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 61846)
                        sets.Add(New DamageActionLevelSet)
                        sets.Item(sets.Count - 1).ReadXML(node.ChildNodes)

                End Select
            Next

        End Sub


        ''' <summary>
        ''' Rebuilds the levels from scratch in a fixed order: a green level, an orange level, and a
        ''' red level added inline, with each PercentMax equal to the next PercentMin so the windows
        ''' join. SetValues then turns each percentage window into settlement and distortion limits.
        ''' For example, maxDelta 20 with a window of 0.5 to 0.8 gives settlement limits of 10 to
        ''' 16. Horizontal and total limits keep their constructor defaults.
        ''' </summary>
        Public Sub SetRenredexMetroStandardSets(ByRef maxDelta As Double,
                                   ByRef maxTheta As Double)

            Me.Description = TextDecoder.Decode("", 62834)
            Me.ActionLevels.Clear()

            Dim greenLevel As New DamageActionLevel
            greenLevel.CAT = BinaryResources.GetInt(0)
            greenLevel.PercentMax = BinaryResources.GetDouble(234)
            greenLevel.PercentMin = BinaryResources.GetDouble(8)
            greenLevel.MyColor = Drawing.Color.Green
            greenLevel.Description = TextDecoder.Decode("", 58818)

            Me.ActionLevels.Add(greenLevel)

            Dim orangeLevel As New DamageActionLevel
            orangeLevel.CAT = BinaryResources.GetInt(3)
            orangeLevel.PercentMax = BinaryResources.GetDouble(9)
            orangeLevel.PercentMin = BinaryResources.GetDouble(234)
            orangeLevel.MyColor = Drawing.Color.Orange
            orangeLevel.Description = TextDecoder.Decode("", 60126)
            Me.ActionLevels.Add(orangeLevel)
            ' Built with the same CAT resource as the orange level, so the two differ in window,
            ' color and description but report the same category.
            Me.ActionLevels.Add(New DamageActionLevel With {.CAT = BinaryResources.GetInt(3),
                               .PercentMax = BinaryResources.GetDouble(86),
                               .PercentMin = BinaryResources.GetDouble(9),
                               .MyColor = Drawing.Color.Red,
                               .Description = TextDecoder.Decode("", 59996)})


            ' This step must run after all levels are added; without it every settlement and
            ' distortion window stays at 0 to 0.
            For Each Entry In Me.ActionLevels
                Entry.SetValues(maxDelta, maxTheta)
            Next

        End Sub

        ''' <summary>
        ''' Creates or overwrites the file at PATH as UTF-8 and writes the whole list under a fixed
        ''' root element name. Because the writer is only closed on the last line, an exception
        ''' while writing leaves the file handle open.
        ''' </summary>
        Public Shared Sub WriteFile(ByRef PATH As String,
                                    ByRef ID As String,
                                    ByRef LIST As List(Of DamageActionLevelSet))

            ''create file write it...
            Dim wr As XmlTextWriter
            wr = New XmlTextWriter(PATH, Text.Encoding.UTF8)

            wr.WriteStartDocument()

            DamageActionLevelSet.WriteListXML(wr, TextDecoder.Decode("", 63004), LIST, TextDecoder.Decode("", 59903))

            wr.WriteEndDocument()

            ''finish it
            wr.Close()
        End Sub

        ''' <summary>
        ''' Clears the caller's list first, so a Nothing list throws and a missing file leaves the
        ''' list empty. When the file exists, ReadListXML rebinds the ByRef variable to a new list.
        ''' Any other reference to the old list then sees only the cleared, empty object.
        ''' </summary>
        Public Shared Sub ReadFile(ByRef PATH As String, ByRef List As List(Of DamageActionLevelSet))
            List.Clear()

            If FileIO.FileSystem.FileExists(PATH) Then
                Dim xmlnode As Xml.XmlNodeList
                Dim nodereader As Xml.XmlNode
                xmlnode = XmlStore.ReturnXmlNodeList(PATH, TextDecoder.Decode("", 58053))

                For Each nodereader In xmlnode

                    Select Case nodereader.LocalName

                        Case TextDecoder.Decode("", 57838) : DamageActionLevelSet.ReadListXML(nodereader.ChildNodes, List)

                    End Select

                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns Nothing for a Nothing or empty list, otherwise the first set whose TAG equals
        ''' the argument. VB string comparison treats Nothing and an empty string as equal, so an
        ''' untagged set matches a search for an empty tag.
        ''' </summary>
        Public Shared Function GetFromTag(ByRef sets As List(Of DamageActionLevelSet),
                                      ByRef TAG As String) As DamageActionLevelSet

            If sets Is Nothing Then Return Nothing
            If sets.Count = BinaryResources.GetInt(0) Then Return Nothing

            For Each Entry In sets
                If Entry.TAG = TAG Then
                    Return Entry

                End If
            Next

            Return Nothing
        End Function

    End Class


    ''' <summary>
    ''' One action level: a category code, a display color, a percentage window, and four LimitRange
    ''' thresholds for settlement, distortion, horizontal displacement and total displacement. The
    ''' lookup methods of DamageActionLevelSet test these ranges.
    ''' </summary>
    Public Class DamageActionLevel


        Public TAG As String


        Public CAT As Integer

        Public Description As String

        ''' <summary>
        ''' Defaults to green and is saved to XML as an ARGB integer.
        ''' </summary>
        Public MyColor As Drawing.Color = Drawing.Color.Green


        ''' <summary>
        ''' PercentMin and PercentMax are used only by SetValues, which scales them into the
        ''' settlement and distortion windows.
        ''' </summary>
        Public PercentMin As Double

        Public PercentMax As Double

        ''' <summary>
        ''' Each limit is built with an active flag and a kind code taken from BinaryResources
        ''' integers. The flag decides whether the horizontal and total lookups consider the range.
        ''' </summary>
        Public SettlementLimits As New LimitRange(BinaryResources.GetInt(0), BinaryResources.GetInt(1))

        Public DistortionLimits As New LimitRange(BinaryResources.GetInt(0), BinaryResources.GetInt(2))

        Public HorizontalDisplacementLimits As New LimitRange(BinaryResources.GetInt(1), BinaryResources.GetInt(0))

        Public TotalDisplacementLimits As New LimitRange(BinaryResources.GetInt(1), BinaryResources.GetInt(3))

        ''' <summary>
        ''' Leaves TAG as Nothing; only the Boolean constructor can draw a tag.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(ByVal withTag As Boolean)
            If withTag Then
                Me.SetNextTag()
            End If

        End Sub

        ''' <summary>
        ''' Counter shared by all levels and separate from DamageActionLevelSet.TagCounter, so level
        ''' tags and set tags advance independently.
        ''' </summary>
        Public Shared TagCounter As Integer

        ''' <summary>
        ''' Increments the counter and then appends it to the tag prefix, so each call gives a new
        ''' tag.
        ''' </summary>
        Public Sub SetNextTag()
            TagCounter += BinaryResources.GetInt(0)
            Me.TAG = TextDecoder.Decode("", 59853) & TagCounter
        End Sub

        ''' <summary>
        ''' Copies every field and clones each LimitRange. Without those Clone calls the copy would
        ''' share limit objects, and editing one level would change the other.
        ''' </summary>
        Public Function Clone() As DamageActionLevel
            Dim OUT As New DamageActionLevel
            OUT.CAT = Me.CAT
            OUT.TAG = Me.TAG
            OUT.Description = Me.Description
            OUT.MyColor = Me.MyColor
            OUT.PercentMin = Me.PercentMin
            OUT.PercentMax = Me.PercentMax
            OUT.SettlementLimits = Me.SettlementLimits.Clone()
            OUT.DistortionLimits = Me.DistortionLimits.Clone()
            OUT.HorizontalDisplacementLimits = Me.HorizontalDisplacementLimits.Clone()
            OUT.TotalDisplacementLimits = Me.TotalDisplacementLimits.Clone()
            Return OUT
        End Function

        ''' <summary>
        ''' Same wrapper-and-counter pattern as the other list writers.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                            ByRef items As List(Of DamageActionLevel),
                            ByRef elementName As String,
                            ByRef id As String)


            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 63324), id)
            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)

                Next
            End If

            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Replaces items with one level per matching child element.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of DamageActionLevel))

            items = New List(Of DamageActionLevel)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 62277)
                        items.Add(New DamageActionLevel)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes the scalar fields, then each limit range under the same ID with a different
        ''' element name, which ReadXML uses to route it.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                      ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 63230))
            w.WriteAttributeString(TextDecoder.Decode("", 57921), ID)

            w.WriteElementString(TextDecoder.Decode("", 62928), Me.CAT)
            w.WriteElementString(TextDecoder.Decode("", 60534), Me.TAG)
            w.WriteElementString(TextDecoder.Decode("", 62421), Me.Description)
            ' Saved as a signed ARGB integer so that ReadXML can rebuild the exact color with
            ' Color.FromArgb.
            w.WriteElementString(TextDecoder.Decode("", 57528), Me.MyColor.ToArgb)
            w.WriteElementString(TextDecoder.Decode("", 62740), Me.PercentMin)
            w.WriteElementString(TextDecoder.Decode("", 59839), Me.PercentMax)
            Me.SettlementLimits.WriteToXML(w, TextDecoder.Decode("", 62768), TextDecoder.Decode("", 60188))
            Me.DistortionLimits.WriteToXML(w, TextDecoder.Decode("", 62768), TextDecoder.Decode("", 60193))
            Me.HorizontalDisplacementLimits.WriteToXML(w, TextDecoder.Decode("", 62768), TextDecoder.Decode("", 58420))
            Me.TotalDisplacementLimits.WriteToXML(w, TextDecoder.Decode("", 62768), TextDecoder.Decode("", 60300))

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fills fields by element name, and reads limit ranges into the existing LimitRange
        ''' objects. Fields of a range with no element in the XML keep their constructor defaults,
        ''' including the active flag.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 63045) : Me.CAT = node.InnerText
                    Case TextDecoder.Decode("", 58182) : Me.TAG = node.InnerText
                    Case TextDecoder.Decode("", 58789) : Me.Description = node.InnerText
                    Case TextDecoder.Decode("", 61285)
                        ' The text must convert to Integer; a non-numeric value throws before the
                        ' color is set.
                        Dim COL As Integer = node.InnerText
                        Me.MyColor = Drawing.Color.FromArgb(COL)
                    Case TextDecoder.Decode("", 61711) : Me.SettlementLimits.ReadXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 62694) : Me.DistortionLimits.ReadXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 62824) : Me.TotalDisplacementLimits.ReadXML(node.ChildNodes)
                    Case TextDecoder.Decode("", 61976) : Me.PercentMin = node.InnerText
                    Case TextDecoder.Decode("", 63129) : Me.PercentMax = node.InnerText

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Scales the percentage window into settlement limits by maxDelta and into distortion
        ''' limits by maxTheta. For example, maxTheta 0.002 with a window of 0.5 to 1 gives 0.001 to
        ''' 0.002. The horizontal and total limits are not touched.
        ''' </summary>
        Public Sub SetValues(ByRef maxDelta As Double,
                             ByRef maxTheta As Double)

            Me.SettlementLimits.SetValues(maxDelta * Me.PercentMin, maxDelta * Me.PercentMax)
            Me.DistortionLimits.SetValues(maxTheta * Me.PercentMin, maxTheta * Me.PercentMax)

        End Sub

    End Class


#End Region

#Region "Strain Limits"

    ''' <summary>
    ''' One strain band: a category, a color, a description and an inclusive ValMin to ValMax window
    ''' tested by StrainRecommendationGroup.ReturnStrainLimitFromValue.
    ''' </summary>
    Public Class StrainLimit

        Public CAT As Integer

        Public Description As String

        Public MyColor As Drawing.Color = Drawing.Color.Green


        Public ValMin As Double
        Public ValMax As Double


        ''' <summary>
        ''' Wrapper element plus one entry per band, numbered by the running counter. A Nothing list
        ''' writes an empty wrapper.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                                      ByRef items As List(Of StrainLimit),
                                      ByRef elementName As String,
                                      ByRef id As String)

            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 61324), id)
            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc)

                Next
            End If

            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Replaces items with one band per matching child element, in document order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of StrainLimit))

            items = New List(Of StrainLimit)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 63503)
                        items.Add(New StrainLimit)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)
                End Select
            Next

        End Sub



        ''' <summary>
        ''' Writes the band under a fixed element name, with the color as an ARGB integer.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter,
                      ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 62655))
            w.WriteAttributeString(TextDecoder.Decode("", 62519), ID)

            w.WriteElementString(TextDecoder.Decode("", 62105), Me.CAT)
            w.WriteElementString(TextDecoder.Decode("", 61825), Me.Description)
            w.WriteElementString(TextDecoder.Decode("", 62962), Me.MyColor.ToArgb)
            w.WriteElementString(TextDecoder.Decode("", 63184), Me.ValMin)
            w.WriteElementString(TextDecoder.Decode("", 62165), Me.ValMax)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads the band by element name and rebuilds the color from its ARGB integer.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 58582) : Me.CAT = node.InnerText
                    Case TextDecoder.Decode("", 59600) : Me.Description = node.InnerText
                    Case TextDecoder.Decode("", 62521)
                        Dim COL As Integer = node.InnerText
                        Me.MyColor = Drawing.Color.FromArgb(COL)
                    Case TextDecoder.Decode("", 58543) : Me.ValMin = node.InnerText
                    Case TextDecoder.Decode("", 63703) : Me.ValMax = node.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Deep copy through Clone. A Nothing list throws.
        ''' </summary>
        Shared Function CloneList(ByRef limits As List(Of StrainLimit)) As List(Of StrainLimit)

            Dim OUT As New List(Of StrainLimit)
            For Each Entry In limits
                OUT.Add(Entry.Clone)
            Next
            Return OUT
        End Function

        ''' <summary>
        ''' All fields are values or strings, so the copy can change its bounds without touching the
        ''' source.
        ''' </summary>
        Public Function Clone() As StrainLimit
            Dim OUT As New StrainLimit
            OUT.CAT = Me.CAT
            OUT.Description = Me.Description
            OUT.MyColor = Me.MyColor
            OUT.ValMax = Me.ValMax
            OUT.ValMin = Me.ValMin
            Return OUT
        End Function
    End Class

    ''' <summary>
    ''' Strain bands for the building types in BUILDING_TYPES.
    ''' </summary>
    Public Class StrainRecommendationGroup

        ''' <summary>
        ''' Copies the type codes into the new group's own list and deep-clones the bands, so
        ''' AdjustLimits on the copy leaves the source alone.
        ''' </summary>
        Public Function Clone() As StrainRecommendationGroup
            Dim OUT As New StrainRecommendationGroup
            OUT.BUILDING_TYPES.AddRange(Me.BUILDING_TYPES)
            OUT.StrainLimits = StrainLimit.CloneList(Me.StrainLimits)

            Return OUT
        End Function

        Public BUILDING_TYPES As New List(Of Integer)

        Public StrainLimits As New List(Of StrainLimit)

        ''' <summary>
        ''' Tests the absolute strain against each band in order with inclusive bounds and returns
        ''' the first match. With bands 0 to a and a to b, a value of exactly a returns the first
        ''' band. A value above every band returns Nothing.
        ''' </summary>
        Public Function ReturnStrainLimitFromValue(ByRef strain As Double) As StrainLimit

            Dim value As Double = Math.Abs(strain)
            For Each Entry In Me.StrainLimits
                If Entry.ValMin <= value And
                value <= Entry.ValMax Then
                    Return Entry
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' First group whose type list contains the code, or Nothing. The argument order matches
        ''' StructureClassificationSet.ReturnMatchingBuildingType.
        ''' </summary>
        Shared Function ReturnMatchingBuildingType(ByRef buildingType As Integer,
                                              ByRef groups As List(Of StrainRecommendationGroup)) As StrainRecommendationGroup
            For Each Entry In groups

                If Entry.BUILDING_TYPES.Contains(buildingType) Then
                    Return Entry
                End If

            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Passes a fixed element name to each group's WriteToXML, which overrides its default
        ''' GENNAME, so every group is written under the same name.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As XmlWriter,
                                                     ByRef items As List(Of StrainRecommendationGroup),
                                                     ByRef elementName As String,
                                                     ByRef id As String)

            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 60668), id)
            Dim cc As Integer = -1
            If Not items Is Nothing Then
                For Each Entry In items
                    cc += BinaryResources.GetInt(0)
                    Entry.WriteToXML(writer, cc, TextDecoder.Decode("", 57977))

                Next
            End If

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces items with one group per matching child element.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of StrainRecommendationGroup))
            items = New List(Of StrainRecommendationGroup)

            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 60298)
                        items.Add(New StrainRecommendationGroup)
                        items.Item(items.Count - 1).ReadXML(node.ChildNodes)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes the type codes through XmlStore and the bands through StrainLimit.WriteXMLlist
        ''' under one element named GENNAME.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                         ByRef ID As String,
                         Optional ByRef GENNAME As String = "StrainRecommendationMonitoringCategoryList")


            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58281), ID)
            XmlStore.WriteIntegerListToXML(w, TextDecoder.Decode("", 61906), Me.BUILDING_TYPES, TextDecoder.Decode("", 63250))

            StrainLimit.WriteXMLlist(w, Me.StrainLimits, TextDecoder.Decode("", 57819), TextDecoder.Decode("", 61626))

            w.WriteEndElement() 'ID

        End Sub

        ''' <summary>
        ''' Fills the type list through XmlStore and replaces StrainLimits when the bands element is
        ''' present.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57749) : XmlStore.ReadIntegerListFromXML(node, Me.BUILDING_TYPES)
                    Case TextDecoder.Decode("", 60582) : StrainLimit.ReadXMLlist(node.ChildNodes, Me.StrainLimits)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Three joined bands in order, green, yellow and red, each ValMax equal to the next
        ''' ValMin. The result is a bare list, so the caller must assign it to a group's
        ''' StrainLimits.
        ''' </summary>
        Public Shared Function RenredexMetroRCstructures() As List(Of StrainLimit)
            Return New List(Of StrainLimit) _
            From {
            New StrainLimit With {.CAT = BinaryResources.GetInt(0), .MyColor = Drawing.Color.Green, .Description = TextDecoder.Decode("", 58717), .ValMin = BinaryResources.GetDouble(8), .ValMax = BinaryResources.GetDouble(454)},
            New StrainLimit With {.CAT = BinaryResources.GetInt(3), .MyColor = Drawing.Color.Yellow, .Description = TextDecoder.Decode("", 60812), .ValMin = BinaryResources.GetDouble(454), .ValMax = BinaryResources.GetDouble(1845)},
            New StrainLimit With {.CAT = BinaryResources.GetInt(2), .MyColor = Drawing.Color.Red, .Description = TextDecoder.Decode("", 61359), .ValMin = BinaryResources.GetDouble(1845), .ValMax = BinaryResources.GetDouble(9)}}
        End Function

        ''' <summary>
        ''' Same three-band shape as the RC table with different boundaries, again returned as a
        ''' bare list.
        ''' </summary>
        Public Shared Function RenredexMetroWallBearingStructures() As List(Of StrainLimit)
            Return New List(Of StrainLimit) _
            From {
            New StrainLimit With {.CAT = BinaryResources.GetInt(0), .MyColor = Drawing.Color.Green, .Description = TextDecoder.Decode("", 60257), .ValMin = BinaryResources.GetDouble(8), .ValMax = BinaryResources.GetDouble(1861)},
            New StrainLimit With {.CAT = BinaryResources.GetInt(3), .MyColor = Drawing.Color.Yellow, .Description = TextDecoder.Decode("", 60137), .ValMin = BinaryResources.GetDouble(1861), .ValMax = BinaryResources.GetDouble(2738)},
            New StrainLimit With {.CAT = BinaryResources.GetInt(2), .MyColor = Drawing.Color.Red, .Description = TextDecoder.Decode("", 62803), .ValMin = BinaryResources.GetDouble(2738), .ValMax = BinaryResources.GetDouble(9)}}
        End Function

        ''' <summary>
        ''' Scales both bounds of every band in place. For example, factor 2 turns 0.5 to 1.0 into
        ''' 1.0 to 2.0. Factor 0 collapses each band to 0 to 0, and a negative factor leaves ValMin
        ''' above ValMax, so that band can no longer match any value.
        ''' </summary>
        Sub AdjustLimits(ByRef factor As Double)
            For Each Entry In StrainLimits
                Entry.ValMax *= factor
                Entry.ValMin *= factor
            Next

        End Sub

    End Class


    ''' <summary>
    ''' A threshold window with an active flag and a kind code. The damage action lookups use it
    ''' through IsWithinLimits.
    ''' </summary>
    Public Class LimitRange

        ''' <summary>
        ''' Kind codes for the TYPE field. None of the methods in this class reads TYPE.
        ''' </summary>
        Public Class LimitKind
            Public Const None As Integer = 0
            Public Const HORIZONTAL As Integer = 1
            Public Const Compression As Integer = 2
            Public Const Shear As Integer = 3
            Public Const TENSION As Integer = 4
            Public Const Bending As Integer = 5
        End Class

        Public TYPE As Integer

        ''' <summary>
        ''' Starts inactive. Only the horizontal and total lookups in DamageActionLevelSet check
        ''' this flag.
        ''' </summary>
        Public IsActive As Boolean = False

        Public ValMin As Double

        Public ValMax As Double

        ''' <summary>
        ''' Leaves TYPE at 0 (None), the range inactive, and both bounds at 0.
        ''' </summary>
        Sub New()


        End Sub
        ''' <summary>
        ''' Sets only the flag and the kind; both bounds stay at 0 until SetValues, MultiplyVals or
        ''' ReadXML changes them.
        ''' </summary>
        Sub New(ByVal active As Boolean,
                ByVal kind As Integer)
            Me.IsActive = active
            Me.TYPE = kind
        End Sub


        ''' <summary>
        ''' Field-by-field copy. The fields are all value types, so the copy is independent of the
        ''' source.
        ''' </summary>
        Public Function Clone() As LimitRange
            Dim OUT As New LimitRange
            OUT.TYPE = Me.TYPE
            OUT.IsActive = Me.IsActive
            OUT.ValMax = Me.ValMax
            OUT.ValMin = Me.ValMin
            Return OUT
        End Function

        ''' <summary>
        ''' Scales both bounds and, if asked, rounds them to Digits places. Math.Round rounds halves
        ''' to even by default. For example, factor 1000 applied to 0.0012345 gives 1.2345, which
        ''' rounds to 1.23 with Digits 2.
        ''' </summary>
        Sub MultiplyVals(ByRef factor As Double,
                         ByRef IsRound As Boolean,
                         ByRef Digits As Integer)

            Me.ValMin *= factor
            Me.ValMax *= factor

            If IsRound Then
                Me.ValMax = Math.Round(Me.ValMax, Digits)
                Me.ValMin = Math.Round(Me.ValMin, Digits)
            End If


        End Sub

        ''' <summary>
        ''' IsActive is written as its Boolean string form and converted back by ReadXML, so both
        ''' sides rely on VB's Boolean-to-String conversion.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                         Optional ByRef ID As String = "",
                         Optional ByRef GENNAME As String = "AlertLevelLimit")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58022), ID)

            w.WriteElementString(TextDecoder.Decode("", 59338), Me.TYPE)
            w.WriteElementString(TextDecoder.Decode("", 57425), Me.IsActive)
            w.WriteElementString(TextDecoder.Decode("", 60479), Me.ValMax)
            w.WriteElementString(TextDecoder.Decode("", 59919), Me.ValMin)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads the fields into this existing object by element name. Missing elements keep their
        ''' current values.
        ''' </summary>
        Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 58367) : Me.TYPE = node.InnerText
                    Case TextDecoder.Decode("", 62038) : Me.IsActive = node.InnerText
                    Case TextDecoder.Decode("", 59045) : Me.ValMax = node.InnerText
                    Case TextDecoder.Decode("", 60193) : Me.ValMin = node.InnerText

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Inclusive test: the value is inside when ValMin &lt;= val &lt;= ValMax. The result is
        ''' the Boolean conversion of a BinaryResources integer for the inside and outside cases,
        ''' and the lookups treat True as a match.
        ''' </summary>
        Public Function IsWithinLimits(ByVal val As Double) As Boolean

            If Me.ValMin <= val And
                val <= Me.ValMax Then
                Return BinaryResources.GetInt(0)
            End If

            Return BinaryResources.GetInt(1)

        End Function

        ''' <summary>
        ''' Scales both bounds by mult before the same inclusive test. For example, bounds 2 to 4
        ''' with mult 0.5 accept values from 1 to 2.
        ''' </summary>
        Public Function IsWithinLimits(ByVal val As Double,
                                       ByVal mult As Double) As Boolean
            If Me.ValMin * mult <= val And
                    val <= Me.ValMax * mult Then
                Return BinaryResources.GetInt(0)
            End If
            Return BinaryResources.GetInt(1)
        End Function

        ''' <summary>
        ''' Gives the position of val within the window: 0 at ValMin and 1 at ValMax. For example,
        ''' bounds 10 to 20 give 0.5 for 15, and 1.5 for 25, since the result is not clamped. A
        ''' window with equal bounds returns a fixed BinaryResources value instead of dividing by
        ''' zero.
        ''' </summary>
        Public Function ReturnRatioWithin(ByRef val As Double) As Double

            If Me.ValMax = Me.ValMin Then
                Return BinaryResources.GetDouble(8)
            Else
                Return (val - Me.ValMin) / (Me.ValMax - Me.ValMin)
            End If

        End Function

        ''' <summary>
        ''' Same ratio computed over the window scaled by mmult. For example, bounds 10 to 20 with
        ''' mmult 2 scale to 20 to 40, and 30 maps to 0.5. The equal-bounds check uses the unscaled
        ''' bounds, so mmult 0 divides by zero, which on Doubles gives infinity or NaN rather than
        ''' an exception.
        ''' </summary>
        Public Function ReturnRatioWithin(ByRef val As Double,
                                          ByVal mmult As Double) As Double

            If Me.ValMax = Me.ValMin Then
                Return BinaryResources.GetDouble(8)
            Else
                Return (val - Me.ValMin * mmult) / (mmult * (Me.ValMax - Me.ValMin))
            End If

        End Function

        ''' <summary>
        ''' Sets the bounds as given, with no ordering check, so passing v1 greater than v2 leaves a
        ''' window that matches nothing.
        ''' </summary>
        Public Sub SetValues(ByVal v1 As Double,
                       ByVal v2 As Double)
            Me.ValMin = v1
            Me.ValMax = v2
        End Sub


    End Class


#End Region

#End Region

#End Region


End Module
