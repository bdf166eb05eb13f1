''' <summary>
''' Holds soil estimation sets in a module-wide list, along with the statistics built for them from
''' borehole data. A SoilEstimationSet records which borings, typical-input indices and equation
''' codes feed it, and it round-trips to XML through paired shared and instance
''' WriteToXML/ReadFromXML methods: one root element containing one GENERALINFO element per set.
''' ParameterSet holds data points for one parameter code, filters them with ReturnSubSet and turns
''' the result into a DistributionSet. That DistributionSet's SetFromStatisticalPoints computes
''' minimum, maximum, average, deviation, a confidence value and a histogram of ValueRange bins.
''' SetSoilProperty then pushes the confidence value into a soil layer, and ReturnSummaryString
''' prints it as HTML.
''' </summary>
Module SoilSetRegistry
    ''' <summary>
    ''' One list reachable from everywhere in the program. The XML loaders clear and refill whatever
    ''' list they are given, so passing SoilSets to readXMLString replaces its contents rather than
    ''' merging into them.
    ''' </summary>
    Public SoilSets As New List(Of SoilEstimationSet) 'Global parameter for each soil set
    ''' <summary>
    ''' One named grouping of borings, typical inputs and equation codes. Only Name, ReferenceValue
    ''' and the three integer lists are serialized or copied; RES and DistributionSets live only in
    ''' memory.
    ''' </summary>
    Public Class SoilEstimationSet
        Public Name As String 'Name of the set
        Public BoringIndices As List(Of Integer) 'Index from DesignSection array where data arises from
        Public GeneralTypes As List(Of Integer) 'Index of SoilGeneralInput where information arises from (typical)
        Public TypeCodes As List(Of Integer) 'Equations that can apply
        Public ReferenceValue As Double
        ''' <summary>
        ''' Parameter sets belonging to this soil set. They are not written to XML, not read back,
        ''' and not carried over by Copy.
        ''' </summary>
        Public RES As List(Of ParameterSet)
        ''' <summary>
        ''' ReturnMinVal and ReturnMaxVal search this list by ParameterType. It is not serialized
        ''' either.
        ''' </summary>
        Public DistributionSets As List(Of DistributionSet) 'Statistics related to soil layering
        ''' <summary>
        ''' Every list starts empty rather than Nothing, so the readers, Copy and SetTypical can
        ''' call Clear and Add without null checks. ReferenceValue starts from a resource value and
        ''' is overwritten only if a GENERAL element is read.
        ''' </summary>
        Public Sub New()
            BoringIndices = New List(Of Integer)
            GeneralTypes = New List(Of Integer)
            TypeCodes = New List(Of Integer)
            ReferenceValue = BinaryResources.GetDouble(288)
            RES = New List(Of ParameterSet)
            DistributionSets = New List(Of DistributionSet)
        End Sub
        ''' <summary>
        ''' Serializes a whole list through the shared WriteToXML into an in-memory string builder.
        ''' Any exception during writing returns an empty string instead of throwing, so callers
        ''' cannot tell a failure apart from a list that produced no text.
        ''' </summary>
        Public Shared Function writeToXMLString(ByRef a As List(Of SoilEstimationSet)) As String
            Dim s As New System.Text.StringBuilder
            Try
                Dim XMLsettings As New Xml.XmlWriterSettings
                With XMLsettings
                    .Indent = True
                    .IndentChars = ""
                    .Encoding = New System.Text.UTF8Encoding
                End With
                Dim jsonWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(s, XMLsettings)
                SoilEstimationSet.WriteToXML(a, jsonWriter)
                ' Flush before Close so that everything the writer has buffered reaches the
                ' builder before ToString is read.
                jsonWriter.Flush()
                jsonWriter.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return s.ToString
        End Function
        ''' <summary>
        ''' Parses a string produced by writeToXMLString into b. b is cleared before parsing, so
        ''' when the result is False the caller's list may be empty or may hold only the sets read
        ''' before the failure. Malformed XML, and non-integer text in an index element (converted
        ''' implicitly by the instance ReadFromXML), both end up in the Catch and return False.
        ''' </summary>
        Public Shared Function readXMLString(ByRef a As String, ByRef b As List(Of SoilEstimationSet)) As Boolean
            b.Clear()
            Try
                Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(a))
                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.Load(reader)
                Dim xNodes As Xml.XmlNodeList = xmlDoc.SelectNodes("")
                For Each xNode As Xml.XmlNode In xNodes
                    Select Case xNode.LocalName
                        Case "SoilEstimationSets"
                            ' The root's children go to the shared ReadFromXML, which clears b
                            ' again and adds one new set per GENERALINFO child.
                            SoilEstimationSet.ReadFromXML(b, xNode.ChildNodes)
                    End Select
                Next
                reader.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Writes the root element named by GENNAME, then one GENERALINFO element per set in list
        ''' order, using each set's Name as its ID attribute. The default root name is the one
        ''' readXMLString matches, so changing either name requires changing the other.
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef S As List(Of SoilEstimationSet), ByRef x As Xml.XmlWriter, Optional ByRef GENNAME As String = "SoilEstimationSets")
            x.WriteStartElement(GENNAME)
            x.WriteAttributeString("xmlns", "")
            For Each item In S
                item.WriteToXML(x, item.Name)
            Next
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Nodes with any other local name (unknown elements, whitespace or comment nodes) are
        ''' skipped. Each GENERALINFO element gets a freshly constructed set, so no lists are shared
        ''' between sets read from the same document.
        ''' </summary>
        Public Shared Sub ReadFromXML(ByRef S As List(Of SoilEstimationSet), ByRef x As Xml.XmlNodeList)
            S.Clear()
            For Each node As Xml.XmlNode In x
                Select Case node.LocalName
                    Case "GENERALINFO"
                        Dim temp As New SoilEstimationSet
                        temp.ReadFromXML(node.ChildNodes)
                        S.Add(temp)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Integers and ReferenceValue become element text through implicit conversion. Each entry
        ''' of BoringIndices, GeneralTypes and TypeCodes is written as its own repeated element in
        ''' list order, and the reader appends them back in that order. The ID attribute is written
        ''' but the reader ignores it and takes the name from the Name element instead.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("GENERALINFO")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("Name", Name)
            x.WriteElementString("GENERAL", ReferenceValue)
            For Each index In BoringIndices
                x.WriteElementString("FromBORING", index)
            Next
            For Each index In GeneralTypes
                x.WriteElementString("TypicalIndex", index)
            Next
            For Each index In TypeCodes
                x.WriteElementString("EquationIndex", index)
            Next
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The three index lists are cleared first so that reading into a reused set does not
        ''' append to old entries. Name and ReferenceValue keep their earlier values when their
        ''' elements are absent. Elements may appear in any order; only the relative order of
        ''' repeated elements matters.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As Xml.XmlNodeList)
            Me.GeneralTypes.Clear()
            BoringIndices.Clear()
            Me.TypeCodes.Clear()
            For Each node As Xml.XmlNode In x2
                Select Case node.LocalName
                    Case "Name"
                        Name = node.InnerText
                    Case "FromBORING"
                        ' Implicit text-to-Integer conversion. A non-integer string throws here
                        ' and aborts the whole read, because nothing in this method catches it.
                        Dim bor As Integer = node.InnerText
                        BoringIndices.Add(bor)
                    Case "TypicalIndex"
                        Dim bor As Integer = node.InnerText
                        Me.GeneralTypes.Add(bor)
                    Case "EquationIndex"
                        Dim bor As Integer = node.InnerText
                        Me.TypeCodes.Add(bor)
                    Case "GENERAL"
                        Me.ReferenceValue = node.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the boring indices that have SPT data, taken either from the boring's own
        ''' SPTindex or from a design section pointing at that boring. An empty BoringIndices means
        ''' every boring is a candidate; otherwise only the listed indices are considered.
        ''' </summary>
        Public Function ReturnListOfApplicableBoringsForSPT(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef BorIN As List(Of BoringHelpers.Boring)) As List(Of Integer)
            Dim li As New List(Of Integer)
            If BoringIndices.Count = 0 Then
                ' This loop starts at 1, so boring 0 is never added by it, the same convention
                ' GenerateListOfAveragePointsBetweenElevations follows.
                For I = 1 To BorIN.Count - 1
                    If BorIN(I).SPTindex >= 0 Then
                        li.Add(I)
                    End If
                Next
                ' A boring without its own SPT data still qualifies when a design section that
                ' refers to it carries an SPT index.
                For I = 0 To DS.GetUpperBound(0)
                    If DS(I).SPTindex >= 0 Then
                        li.Add(DS(I).BoringIndex)
                    End If
                Next
            Else
                ' Each stored index is used directly on BorIN, so every entry must be a valid
                ' position in that list or the indexer throws.
                For I = 0 To BoringIndices.Count - 1
                    Dim id As Integer = BoringIndices.Item(I)
                    If BorIN(id).SPTindex >= 0 Then
                        li.Add(id)
                    End If
                Next
                For I = 0 To DS.GetUpperBound(0)
                    If BoringIndices.Contains(DS(I).BoringIndex) Then
                        If DS(I).SPTindex >= 0 Then
                            li.Add(DS(I).BoringIndex)
                        End If
                    End If
                Next
            End If
            ' The same boring can be added by both the boring pass and the design-section pass, so
            ' the combined list is passed to GeometryHelpers.ListRemoveDuplicates before it is
            ' returned.
            GeometryHelpers.ListRemoveDuplicates(li)
            Return li
        End Function
        ''' <summary>
        ''' Returns the boring's own SPTindex when it is zero or more. Otherwise it returns the
        ''' first non-negative SPTindex among design sections whose BoringIndex equals index.
        ''' Example: bor.SPTindex = -1 and sections (BoringIndex, SPTindex) = (3,-1), (3,5), (3,8)
        ''' with index 3 give 5. If nothing matches, the negative original value comes back.
        ''' </summary>
        Public Function GetSPTindexFromBoring(ByRef bor As BoringHelpers.Boring, ByRef index As Integer, ByRef DS() As SummaryTableBuilder.DesignSection) As Integer
            Dim Bnum As Integer = bor.SPTindex
            If bor.SPTindex < 0 Then
                For I = 0 To DS.GetUpperBound(0)
                    ' The second test parses as (SPTindex < 0) = False, which means SPTindex >= 0.
                    ' And evaluates both sides on every pass.
                    If DS(I).BoringIndex = index And DS(I).SPTindex < 0 = False Then
                        Bnum = DS(I).SPTindex
                        Exit For
                    End If
                Next
            End If
            Return Bnum
        End Function
        ''' <summary>
        ''' Finds the position in DS of the first section whose BoringIndex equals index. Example:
        ''' section boring indices {4, 7, 7} with index 7 give 1. Index 9 gives -1, or 0 when
        ''' firstOnly is True.
        ''' </summary>
        Public Function ReturnDSindex(ByRef index As Integer, ByRef DS() As SummaryTableBuilder.DesignSection, ByVal firstOnly As Boolean) As Integer
            Dim B As Integer = -1
            For I = 0 To DS.GetUpperBound(0)
                If DS(I).BoringIndex = index Then
                    B = I
                    Exit For
                End If
            Next
            ' With firstOnly, a missing boring falls back to section 0, so callers get a usable
            ' array position whenever DS has at least one element.
            If firstOnly = True And B < 0 Then B = 0
            Return B
        End Function
        ''' <summary>
        ''' Renames the set and replaces GeneralTypes with four typical entries: three resource
        ''' integers and the literal 3. BoringIndices and TypeCodes are left untouched.
        ''' </summary>
        Public Sub SetTypical(ByRef a As String)
            Me.Name = a
            Me.GeneralTypes.Clear()
            Me.GeneralTypes.Add(BinaryResources.GetInt(2255))
            Me.GeneralTypes.Add(3)
            Me.GeneralTypes.Add(BinaryResources.GetInt(1381))
            Me.GeneralTypes.Add(BinaryResources.GetInt(3809))
        End Sub
        ''' <summary>
        ''' S2 is ByRef and reassigned to a new instance, so the caller's variable ends up pointing
        ''' to a fresh object rather than the one passed in. Name, ReferenceValue, GeneralTypes and
        ''' TypeCodes are copied; BoringIndices stays empty, and RES and DistributionSets start
        ''' empty as set up by the constructor.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SoilEstimationSet)
            S2 = New SoilEstimationSet
            S2.Name = Name
            S2.ReferenceValue = Me.ReferenceValue
            S2.BoringIndices.Clear()
            S2.GeneralTypes.Clear()
            S2.TypeCodes.Clear()
            GeometryHelpers.CloneList(Me.GeneralTypes, S2.GeneralTypes)
            GeometryHelpers.CloneList(Me.TypeCodes, S2.TypeCodes)
        End Sub
        ''' <summary>
        ''' True when any stored general type falls within the inclusive range the code a maps to.
        ''' An empty GeneralTypes list returns False before the range is even looked up.
        ''' </summary>
        Public Function ContainsGeneralTypeEquation(ByRef a As Integer) As Boolean
            If Me.GeneralTypes.Count = 0 Then Return False
            ' Codes without a Case, such as 3, leave both bounds at 0, so only a stored value of 0
            ' can match them.
            Dim min As Integer = Nothing, max As Integer = Nothing
            Select Case a
                Case 2
                    min = BinaryResources.GetInt(2255)
                    max = BinaryResources.GetInt(3434)
                Case 0
                    min = 0
                    max = BinaryResources.GetInt(848)
                Case 1
                    min = BinaryResources.GetInt(1381)
                    max = BinaryResources.GetInt(3332)
                Case 9
                    min = BinaryResources.GetInt(3334)
                    max = BinaryResources.GetInt(3824)
                Case 4
                    min = BinaryResources.GetInt(3809)
                    max = BinaryResources.GetInt(3820)
                Case 5
                    min = BinaryResources.GetInt(2258)
                    max = BinaryResources.GetInt(3821)
                Case 6
                    min = BinaryResources.GetInt(3811)
                    max = BinaryResources.GetInt(3811)
                Case 7
                    min = BinaryResources.GetInt(3813)
                    max = BinaryResources.GetInt(3814)
                Case 8
                    min = BinaryResources.GetInt(3812)
                    max = BinaryResources.GetInt(3825)
            End Select
            For Each i In Me.GeneralTypes
                ' This reads as min <= i <= max with both ends inclusive. Case 6, whose bounds are
                ' equal, therefore matches one exact value.
                If i < min = False And i > max = False Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Tests a single value b against the same code-to-range table as the instance overload.
        ''' The two tables are written out separately, so an edit to one must be repeated in the
        ''' other.
        ''' </summary>
        Public Shared Function ContainsGeneralTypeEquation(ByRef a As Integer, ByRef b As Integer) As Boolean
            Dim min As Integer = Nothing, max As Integer = Nothing
            Select Case a
                Case 2
                    min = BinaryResources.GetInt(2255)
                    max = BinaryResources.GetInt(3434)
                Case 0
                    min = 0
                    max = BinaryResources.GetInt(848)
                Case 1
                    min = BinaryResources.GetInt(1381)
                    max = BinaryResources.GetInt(3332)
                Case 9
                    min = BinaryResources.GetInt(3334)
                    max = BinaryResources.GetInt(3824)
                Case 4
                    min = BinaryResources.GetInt(3809)
                    max = BinaryResources.GetInt(3820)
                Case 5
                    min = BinaryResources.GetInt(2258)
                    max = BinaryResources.GetInt(3821)
                Case 6
                    min = BinaryResources.GetInt(3811)
                    max = BinaryResources.GetInt(3811)
                Case 7
                    min = BinaryResources.GetInt(3813)
                    max = BinaryResources.GetInt(3814)
                Case 8
                    min = BinaryResources.GetInt(3812)
                    max = BinaryResources.GetInt(3825)
            End Select
            If b < min = False And b > max = False Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Builds one averaged point per boring from points in parameter sets of type SoilIndex
        ''' that lie within the elevation band. Each result carries that boring's X/Y position, so
        ''' the list can be plotted or interpolated spatially.
        ''' </summary>
        Public Shared Function GenerateListOfAveragePointsBetweenElevations(ByRef lis As List(Of ParameterSet), ByRef maxE As Double, ByRef minE As Double, ByRef SoilIndex As Integer, ByRef BoringsIN As List(Of BoringHelpers.Boring), Optional ByRef LayerIndexCompare As Integer = -1) As List(Of SeriesTools.DataPoint)
            Dim o As New List(Of SeriesTools.DataPoint)
            Dim l2 As New List(Of Integer)
            ' Index 0 of BoringsIN is skipped. Each remaining boring starts a new accumulator
            ' point and count.
            For bor = 1 To BoringsIN.Count - 1
                Dim pt As New SeriesTools.DataPoint
                Dim num As Integer = 0
                For Each laySet In lis
                    ' Only parameter sets whose TypeCode equals SoilIndex are scanned; the other
                    ' sets contribute nothing.
                    If laySet.TypeCode = SoilIndex Then
                        For Each p In laySet.Points
                            Dim include As Boolean = False
                            If SurchargeCalculations.PointIsWithin(p.OffsetZ, minE, maxE) Then
                                ' A point inside the band is counted if its ItemType differs from
                                ' SoilIndex, or its BoringIndex differs from the current boring,
                                ' or (only when LayerIndexCompare is above 0) its Category differs
                                ' from LayerIndexCompare. Any one of these is enough.
                                If p.ItemType <> SoilIndex Then include = True
                                If p.BoringIndex <> bor Then include = True
                                If LayerIndexCompare > 0 Then
                                    If p.Category <> LayerIndexCompare Then include = True
                                End If
                                If include Then
                                    num += 1
                                    pt.VAL += p.VAL
                                    pt.OffsetZ += p.OffsetZ
                                    ' Category is overwritten on each include, so the output point
                                    ' keeps the category of the last point counted.
                                    pt.Category = p.Category
                                End If
                            End If
                        Next
                    End If
                Next
                ' Borings with no counted points produce no output. The result can therefore be
                ' shorter than the boring list, and it stays in boring order.
                If num > 0 Then
                    pt.BoringIndex = bor
                    ' VAL and OffsetZ hold sums at this point. Each is multiplied by the resource
                    ' factor GetDouble(9) divided by the count of included points.
                    pt.VAL *= BinaryResources.GetDouble(9) / num
                    pt.OffsetZ *= BinaryResources.GetDouble(9) / num
                    pt.OffsetX = BoringsIN(bor).X
                    pt.OffsetY = BoringsIN(bor).Y
                    pt.ItemType = SoilIndex
                    o.Add(pt)
                End If
            Next
            Return o
        End Function
        ''' <summary>
        ''' Returns the Minimum of the first DistributionSet whose ParameterType equals lay, or the
        ''' resource default GetDouble(8) when none match. The second loop stops at that same first
        ''' match.
        ''' </summary>
        Public Function ReturnMinVal(ByRef lay As Integer) As Double
            ReturnMinVal = BinaryResources.GetDouble(8)
            For Each E In Me.DistributionSets
                If E.ParameterType = lay Then
                    ReturnMinVal = E.Minimum
                    Exit For
                End If
            Next
            For Each E In Me.DistributionSets
                If E.ParameterType = lay Then
                    ReturnMinVal = System.Math.Min(ReturnMinVal, E.Minimum)
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Mirrors ReturnMinVal: returns the Maximum of the first matching DistributionSet, or
        ''' GetDouble(8) when no set has this ParameterType.
        ''' </summary>
        Public Function ReturnMaxVal(ByRef lay As Integer) As Double
            ReturnMaxVal = BinaryResources.GetDouble(8)
            For Each E In Me.DistributionSets
                If E.ParameterType = lay Then
                    ReturnMaxVal = E.Maximum
                    Exit For
                End If
            Next
            For Each E In Me.DistributionSets
                If E.ParameterType = lay Then ReturnMaxVal = System.Math.Max(ReturnMaxVal, E.Maximum) : Exit For
            Next
        End Function
    End Class
    ''' <summary>
    ''' One parameter's sampled data points and the code that says which parameter they are. It
    ''' produces filtered subsets, statistics, labels and a printable table from those points.
    ''' </summary>
    Public Class ParameterSet
        Public Name As String
        Public Points As List(Of SeriesTools.DataPoint)
        Public TypeCode As Integer
        ''' <summary>
        ''' These TypeCode values also appear as bare literals in the Select Case blocks of this
        ''' module (for example Case 2, Case 0), so renumbering a constant means updating those
        ''' cases too. No constant is defined for 3.
        ''' </summary>
        Public Const Friction = 2
        Public Const Mass = 0
        Public Const Length = 1
        Public Const Stress = 4
        Public Const Pressure = 5
        Public Const Strain = 6
        Public Const Force = 7
        Public Const Moment = 8
        Public Const Area = 9
        Public Sub New()
            Points = New List(Of SeriesTools.DataPoint)
            ' A TypeCode of -1 matches no constant, so ReturnDescription and ReturnUnits return
            ' empty strings until a real code is assigned.
            Me.TypeCode = -1
        End Sub
        ''' <summary>
        ''' Keeps the points that pass every active filter: Category against iBOR, ItemType against
        ''' ISOIL, Mode against ITYPE, BoringIndex against RSEQ. A negative argument switches that
        ''' filter off. Example: (-1, 2, -1, -1, ...) keeps only points whose ItemType is 2. Kept
        ''' points go through DataPoint.Clone(bMg), and the subset carries this set's TypeCode and
        ''' Name.
        ''' </summary>
        Public Function ReturnSubSet(ByRef iBOR As Integer, ByRef ISOIL As Integer, ByRef ITYPE As Integer, ByRef RSEQ As Integer, ByRef bMg As Boolean) As ParameterSet
            Dim s As New ParameterSet
            s.TypeCode = Me.TypeCode
            s.Name = Name
            For Each v4 In Me.Points
                Dim Add As Boolean = True
                If iBOR >= 0 Then If v4.Category <> iBOR Then Add = False
                If ISOIL >= 0 Then If v4.ItemType <> ISOIL Then Add = False
                If ITYPE >= 0 Then If v4.Mode <> ITYPE Then Add = False
                If RSEQ >= 0 Then If v4.BoringIndex <> RSEQ Then Add = False
                If Add = True Then
                    Dim n As SeriesTools.DataPoint = v4.Clone(bMg)
                    s.Points.Add(n)
                End If
            Next
            Return s
        End Function
        ''' <summary>
        ''' Filters the points with ReturnSubSet, picks a histogram bin width from TypeCode and the
        ''' project unit system, and runs the statistics on the subset. divIN becomes the confidence
        ''' level whenever it exceeds the DistributionSet threshold.
        ''' </summary>
        Public Function ReturnStandardDistributionSets(ByRef IBORindex As Integer, ByRef IsoilsetIndex As Integer, ByRef ILAYINdex As Integer, ByRef RSEQ As Integer, ByRef UNIType As ProjectInfoHelper.ProjectInfo2, ByRef divIN As Double) As DistributionSet
            Dim s As ParameterSet = New ParameterSet
            s = ReturnSubSet(IBORindex, IsoilsetIndex, ILAYINdex, RSEQ, False)
            Dim civ As New DistributionSet(divIN)
            Dim div As Double, UNC = BinaryResources.GetInt(1)
            Dim un As UnitConversions.UnitConversion = Nothing
            ' A unit converter is created only when the unit system reaches the GetInt(3)
            ' threshold. The unit-system branches below read its Gravity, CohesionCoefficient or
            ' SectionModulus factors.
            If UNIType.UnitSystem >= BinaryResources.GetInt(3) Then
                un = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(3), UNIType.UnitSystem)
            End If
            ' TypeCode selects the bin width div. Codes without a Case, such as 3, leave div at
            ' its default of 0.
            Select Case Me.TypeCode
                Case 2
                    div = BinaryResources.GetDouble(85)
                    If UNIType.UnitSystem > BinaryResources.GetInt(0) Then
                        div = BinaryResources.GetDouble(9) * un.Gravity
                    End If
                    ' For the friction code, the confidence level is replaced by a fixed resource
                    ' value, overriding whatever divIN set in the constructor.
                    civ.ConfidenceLevel = BinaryResources.GetDouble(87)
                Case 0
                    div = BinaryResources.GetDouble(9)
                Case 1
                    div = BinaryResources.GetDouble(619)
                    If UNIType.UnitSystem > BinaryResources.GetInt(0) Then
                        div = BinaryResources.GetDouble(60) * un.CohesionCoefficient
                    End If
                Case 4
                    div = BinaryResources.GetDouble(88)
                    If UNIType.UnitSystem > BinaryResources.GetInt(0) Then
                        div = BinaryResources.GetDouble(236) * un.SectionModulus
                    End If
                Case 5
                    div = BinaryResources.GetDouble(85)
                Case 7
                    div = BinaryResources.GetDouble(97)
                    If UNIType.UnitSystem > BinaryResources.GetInt(0) Then
                        div = BinaryResources.GetDouble(236) * un.SectionModulus
                    End If
                Case 6
                    div = BinaryResources.GetDouble(241)
                Case 8
                    div = BinaryResources.GetDouble(17)
                Case 9
                    div = BinaryResources.GetDouble(60)
                    If UNIType.UnitSystem > BinaryResources.GetInt(0) Then
                        div = BinaryResources.GetDouble(288) * un.SectionModulus
                    End If
            End Select
            ' UNC is the number of decimals used when rounding the bin edges, expressed in units
            ' of div.
            civ.SetFromStatisticalPoints(s.Points, div, UNC)
            ' SetFromStatisticalPoints does not keep the points, so the filtered points are
            ' attached here for later use by callers.
            civ.Points.Clear()
            civ.Points.AddRange(s.Points)
            Return civ
        End Function
        ''' <summary>
        ''' Returns a bin width for parameter code RV using the same unit-system logic as
        ''' ReturnStandardDistributionSets. The resource picks differ for some codes (for example 2
        ''' and 0), so the three tables are not interchangeable. Unlisted codes return 0.
        ''' </summary>
        Public Shared Function ReturnDiv(ByRef RV As Integer, ByRef UNITs As ProjectInfoHelper.ProjectInfo2) As Double
            ReturnDiv = Nothing
            Dim un1 As UnitConversions.UnitConversion = Nothing
            If UNITs.UnitSystem >= BinaryResources.GetInt(3) Then un1 = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(3), UNITs.UnitSystem)
            Select Case RV
                Case 2
                    ReturnDiv = BinaryResources.GetDouble(60)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnDiv = BinaryResources.GetDouble(9) * un1.Gravity
                    End If
                Case 0
                    ReturnDiv = BinaryResources.GetDouble(17)
                Case 1
                    ReturnDiv = BinaryResources.GetDouble(619)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnDiv = BinaryResources.GetDouble(60) * un1.CohesionCoefficient
                    End If
                Case 4
                    ReturnDiv = BinaryResources.GetDouble(88)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnDiv = BinaryResources.GetDouble(236) * un1.SectionModulus
                    End If
                Case 5
                    ReturnDiv = BinaryResources.GetDouble(85)
                Case 7
                    ReturnDiv = BinaryResources.GetDouble(97)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnDiv = BinaryResources.GetDouble(236) * un1.SectionModulus
                    End If
                Case 6
                    ReturnDiv = BinaryResources.GetDouble(241)
                Case 8
                    ReturnDiv = BinaryResources.GetDouble(17)
                Case 9
                    ReturnDiv = BinaryResources.GetDouble(60)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnDiv = BinaryResources.GetDouble(288) * un1.SectionModulus
                    End If
            End Select
        End Function
        ''' <summary>
        ''' A third code-to-width table with its own resource picks, for example for codes 0, 7, 8
        ''' and 9. Unlisted codes return 0.
        ''' </summary>
        Public Shared Function ReturnStandardDivisionValue(ByRef RV As Integer, ByRef UNITs As ProjectInfoHelper.ProjectInfo2) As Double
            ReturnStandardDivisionValue = Nothing
            Dim un1 As UnitConversions.UnitConversion = Nothing
            If UNITs.UnitSystem >= BinaryResources.GetInt(3) Then un1 = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(3), UNITs.UnitSystem)
            Select Case RV
                Case 2
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(85)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnStandardDivisionValue = BinaryResources.GetDouble(9) * un1.Gravity
                    End If
                Case 0
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(60)
                Case 1
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(619)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnStandardDivisionValue = BinaryResources.GetDouble(60) * un1.CohesionCoefficient
                    End If
                Case 4
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(88)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnStandardDivisionValue = BinaryResources.GetDouble(236) * un1.SectionModulus
                    End If
                Case 6
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(241)
                Case 5
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(85)
                Case 7
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(288)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnStandardDivisionValue = BinaryResources.GetDouble(236) * un1.SectionModulus
                    End If
                Case 8
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(9)
                Case 9
                    ReturnStandardDivisionValue = BinaryResources.GetDouble(85)
                    If UNITs.UnitSystem > BinaryResources.GetInt(0) Then
                        ReturnStandardDivisionValue = BinaryResources.GetDouble(87) * un1.SectionModulus
                    End If
            End Select
        End Function
        Public Function ReturnConfidenceLevelValue() As Double
        End Function
        ''' <summary>
        ''' Label for this set's TypeCode, without units. Unknown codes, including -1, return an
        ''' empty string.
        ''' </summary>
        Public Function ReturnDescription() As String
            Select Case Me.TypeCode
                Case Is = Mass
                    ReturnDescription = GeometryHelpers.ConfigTextTwo
                Case Is = Friction
                    ReturnDescription = GeometryHelpers.ConfigTextNine
                Case Is = Length
                    ReturnDescription = "Intermediate Calculations within Layer"
                Case Is = Stress
                    ReturnDescription = "Strength Modulus within Layer"
                Case Is = Pressure
                    ReturnDescription = "Soil Cohesion within Layer"
                Case Is = Strain
                    ReturnDescription = GeometryHelpers.ConfigTextTwelve + " within Layer"
                Case Is = Force
                    ReturnDescription = "Strength Index within Layer"
                Case Is = Moment
                    ReturnDescription = "OCR within Layer"
                Case Is = Area
                    ReturnDescription = "Penetration Angle within Layer"
                Case Else
                    ReturnDescription = ""
            End Select
        End Function
        ''' <summary>
        ''' Shared variant for any code RV. Where a unit applies, the project's unit label is added
        ''' in parentheses.
        ''' </summary>
        Public Shared Function ReturnDescription(ByRef RV As Integer, ByRef UniTrack As ProjectInfoHelper.ProjectInfo2) As String
            Select Case RV
                Case Is = Mass
                    ReturnDescription = GeometryHelpers.ConfigTextTwo + " Angle within Layer"
                Case Is = Friction
                    ReturnDescription = GeometryHelpers.ConfigTextNine + " Value (" + UniTrack.Coating + ") within Layer"
                Case Is = Length
                    ReturnDescription = "Intermediate Calculation Value (" + UniTrack.Thickness + ") within Layer"
                Case Is = Stress
                    ReturnDescription = "Strength Modulus Value (" + UniTrack.Grade + ") within Layer"
                Case Is = Pressure
                    ReturnDescription = "Soil Cohesion within Layer"
                Case Is = Strain
                    ReturnDescription = GeometryHelpers.ConfigTextTwelve + " within Layer"
                Case Is = Force
                    ReturnDescription = "Strength Index Modulus (" + UniTrack.Additive + ") within Layer"
                Case Is = Moment
                    ReturnDescription = "OCR within Layer"
                Case Is = Area
                    ReturnDescription = "Penetration Angle (" + UniTrack.Finishing + ") within Layer"
                Case Else
                    ReturnDescription = ""
            End Select
        End Function
        ''' <summary>
        ''' Unit label for this set's TypeCode. Pressure has no Case here, so it falls through to
        ''' the empty string just like the dimensionless codes.
        ''' </summary>
        Public Function ReturnUnits(ByRef UnITS As ProjectInfoHelper.ProjectInfo2) As String
            Select Case Me.TypeCode
                Case Is = Mass
                    ReturnUnits = ""
                Case Is = Friction
                    ReturnUnits = UnITS.Coating
                Case Is = Length
                    ReturnUnits = UnITS.Thickness
                Case Is = Stress
                    ReturnUnits = UnITS.Grade
                Case Is = Strain
                    ReturnUnits = ""
                Case Is = Force
                    ReturnUnits = UnITS.Additive
                Case Is = Moment
                    ReturnUnits = ""
                Case Is = Area
                    ReturnUnits = UnITS.Finishing
                Case Else
                    ReturnUnits = ""
            End Select
        End Function
        ''' <summary>
        ''' Builds a string grid indexed (row, column). Column 0 holds the headings, column 1 holds
        ''' unit labels, and columns 2 onward hold one data point each. Example: 3 points whose
        ''' first point has 2 inputs give t = 1, so rows 0 to 7 (inputs on rows 6 and 7) and columns
        ''' 0 to 4. An empty point list returns Nothing.
        ''' </summary>
        Public Function GenerateTable(ByRef UM As ProjectInfoHelper.ProjectInfo2, ByVal bShort As Boolean, ByRef DS As List(Of EarthPressure.SoilLayer2)) As String(,)
            If Me.Points.Count = 0 Then Return Nothing
            ' The input rows are laid out from the first point's Inputs alone. Input types that
            ' appear only on later points get no row.
            Dim t As Integer = Me.Points(0).Inputs.Count - 1
            Dim stand As Integer = t + 6
            Dim B As Integer = Me.Points.Count + 1
            Dim s(stand, B) As String
            Dim column As Integer = 0
            s(0, column) = "POINT NUMBER"
            s(1, column) = "Set Name"
            s(2, column) = "Equation Index"
            s(3, column) = "BOREHOLE NAME"
            s(4, column) = "SOIL(s) NAME"
            s(5, column) = Me.ReturnDescription()
            If t >= 0 Then
                For round = 0 To t
                    s(6 + round, column) = SeriesTools.DataPoint.GetInputDescription(Me.Points(0).Inputs(round).Type, bShort)
                Next
            End If
            column += 1
            s(0, column) = "Layer Code"
            s(1, column) = "Elevation"
            s(2, column) = "Sampling Frequency"
            s(3, column) = "Value (" + UM.Panel + ")"
            s(4, column) = "Elevation"
            s(5, column) = "Value (" + Me.ReturnUnits(UM) + ")"
            Dim RVList As New List(Of Integer)
            If t >= 0 Then
                For round = 0 To t
                    s(6 + round, column) = "Value (" + SeriesTools.DataPoint.ReturnUnits(Me.Points(0).Inputs(round).Type, UM) + ")"
                    RVList.Add(Me.Points(0).Inputs(round).Type)
                Next
            End If
            ' Column numbering starts at 2, so the value written on row 0 (column - 1) gives point
            ' numbers starting from 1.
            For I = 0 To Me.Points.Count - 1
                column += 1
                s(0, column) = column - 1
                s(1, column) = Me.Points(I).ReturnItemType
                s(2, column) = ReferenceData.EquationCatalog.ReturnReferenceDescription(Me.Points(I).Mode)
                s(3, column) = Math.Round(Me.Points(I).Thickness, 3)
                ' Category is used as an index into DS to print the layer name. A negative
                ' category prints "-".
                If Me.Points(I).Category >= 0 Then
                    s(4, column) = DS(Me.Points(I).Category).Name
                Else
                    s(4, column) = "-"
                End If
                s(5, column) = Math.Round(Me.Points(I).VAL, SeriesTools.DataPoint.ReturnRoundDigits(Me.Points(I).ItemType))
                If t >= 0 Then
                    ' Each input row is matched by type against RVList, not by position. A point
                    ' that lacks that input type shows "-".
                    For round = 0 To t
                        s(6 + round, column) = "-"
                        For Each inSET In Me.Points(I).Inputs
                            If inSET.Type = RVList(round) Then
                                s(6 + round, column) = Math.Round(inSET.Amount, 3)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Next
            Return s
        End Function
    End Class
    ''' <summary>
    ''' Statistics for one set of points: summary values, a confidence value derived from them,
    ''' averaged inputs, and a histogram held in Ranges.
    ''' </summary>
    Public Class DistributionSet
        Public Name As String
        Public Ranges As List(Of ValueRange)
        Public SoilIndex As Integer
        Public BoringIndex As Integer
        Public ParameterType As Integer 'Index of Equation Index (SoilGeneralInput)
        Public ConfidenceLevel As Double
        Public InputValues As List(Of SeriesTools.InputValue) 'Average value of Inputs
        Public Points As List(Of SeriesTools.DataPoint) 'Values here
        Public Average As Double 'Average 
        Public Minimum As Double 'MIN
        Public Maximum As Double 'MAX
        Public Median As Double
        Public StandardDeviation As Double
        Public ComputedValue As Double 'confidence Val
        Public PointCount As Integer 'Number of data from which conclusions were made into the average
        ''' <summary>
        ''' ur replaces the default confidence level only when it is greater than the GetDouble(8)
        ''' threshold. Otherwise the resource default stands.
        ''' </summary>
        Public Sub New(ByRef ur As Double)
            Me.Ranges = New List(Of ValueRange)
            Me.SoilIndex = -1
            Me.BoringIndex = -1
            Me.ParameterType = -1
            Me.ConfidenceLevel = BinaryResources.GetDouble(288)
            Me.InputValues = New List(Of SeriesTools.InputValue)
            Me.Points = New List(Of SeriesTools.DataPoint)
            If ur > BinaryResources.GetDouble(8) Then Me.ConfidenceLevel = ur
        End Sub
        ''' <summary>
        ''' Resets the five summary values to the GetDouble(8) value. ComputedValue and PointCount
        ''' are not reset by this method.
        ''' </summary>
        Public Sub resetAverages()
            Me.Average = BinaryResources.GetDouble(8)
            Me.Minimum = BinaryResources.GetDouble(8)
            Me.Maximum = BinaryResources.GetDouble(8)
            Me.Median = BinaryResources.GetDouble(8)
            Me.StandardDeviation = BinaryResources.GetDouble(8)
        End Sub
        ''' <summary>
        ''' Builds contiguous ranges from consecutive boundary values. Example: Y = {0, 10, 25}
        ''' gives [0,10) and [10,25). Fewer than two values leaves Ranges empty.
        ''' </summary>
        Public Sub SetGroups(ByRef Y As List(Of Double))
            Me.Ranges.Clear()
            For I = 0 To Y.Count - 2
                Dim pp As New ValueRange
                pp.ValMin = Y(I)
                pp.ValMax = Y(I + 1)
                Me.Ranges.Add(pp)
            Next
        End Sub
        ''' <summary>
        ''' The order matters: Average and StandardDeviation must be set before SetConfidenceVal,
        ''' and Ranges must be built before PopulateSets counts into them. An empty list stops right
        ''' after the reset, leaving Ranges empty and ComputedValue and InputValues as they were
        ''' before.
        ''' </summary>
        Public Sub SetFromStatisticalPoints(ByRef lis As List(Of SeriesTools.DataPoint), ByRef div As Double, ByVal SNcount As Integer)
            Me.Ranges.Clear()
            resetAverages()
            Me.PointCount = lis.Count
            If lis.Count = 0 Then Exit Sub
            Me.Maximum = SeriesTools.DataPoint.FindMax(lis)
            Me.Minimum = SeriesTools.DataPoint.FindMin(lis)
            Me.Average = SeriesTools.DataPoint.FindAverage(lis)
            Me.StandardDeviation = SeriesTools.DataPoint.FindStandardDeviation(lis, Me.Average)

            'Return the Confidence Value
            SetConfidenceVal()

            ' The lower bin edge is Minimum rounded to the bin grid, using Math.Round's default
            ' round-half-to-even. Example: div 5, SNcount 0 and Minimum 12 give round(2.4) = 2, so
            ' the edge is 10.
            Dim min As Double = div * Math.Round(Me.Minimum / div, SNcount)
            ' If rounding moved the edge above Minimum, it steps down one bin. Example: Minimum 13
            ' rounds to 15, which is above 13, so the edge becomes 10 and 13 falls inside the
            ' first bin.
            If Me.Minimum < min Then min += -div
            ' The upper limit is Maximum rounded to the grid plus the resource factor
            ' GetDouble(9), all expressed in bins of div.
            Dim max As Double = div * (BinaryResources.GetDouble(9) + Math.Round(Me.Maximum / div, SNcount))
            ' Creates consecutive bins of width div, starting at min, until current would pass max
            ' - div.
            For current As Double = min To max - div Step div
                Dim tempSet As New ValueRange
                tempSet.ValMax = current + div
                tempSet.ValMin = current
                Me.Ranges.Add(tempSet)
            Next
            'Find the Type of Input used to predict 
            SetInputVals(lis)
            'Populate Sets
            PopulateSets(lis, True)
        End Sub
        ''' <summary>
        ''' ConfidenceLevel divided by the resource value GetDouble(88) gives the cumulative
        ''' probability. The x at that probability for a normal distribution with the stored average
        ''' and deviation becomes ComputedValue. The summary prints ConfidenceLevel with a "%" sign.
        ''' </summary>
        Public Sub SetConfidenceVal()
            Dim num As Double = Me.ConfidenceLevel / BinaryResources.GetDouble(88) 'Cumulative value from z-score
            Me.ComputedValue = StatisticsHelper.xAtCumulativeDensityFunction(Me.Average, Me.StandardDeviation, num)
        End Sub
        ''' <summary>
        ''' Collects each distinct input type in the order it is first met, then stores one averaged
        ''' InputValue per type.
        ''' </summary>
        Public Sub SetInputVals(ByRef lis As List(Of SeriesTools.DataPoint))
            Me.InputValues.Clear()
            Dim NUMS As New List(Of Integer)
            For Each p In lis
                For Each inSet In p.Inputs
                    If Not NUMS.Contains(inSet.Type) Then
                        NUMS.Add(inSet.Type)
                    End If
                Next
            Next
            For Each rv In NUMS
                Dim clv As New SeriesTools.InputValue
                clv.Type = rv
                clv.Amount = GetAverageInputVal(lis, rv)
                Me.InputValues.Add(clv)
            Next
        End Sub
        ''' <summary>
        ''' Sums the amounts of input type rv over all points and scales by GetDouble(9) divided by
        ''' how many amounts were found. Points without that type are not counted. Example: amounts
        ''' 4 and 6 from two of three points give a sum of 10 scaled by GetDouble(9)/2. No matches
        ''' returns 0.
        ''' </summary>
        Public Function GetAverageInputVal(ByRef p As List(Of SeriesTools.DataPoint), ByRef rv As Integer) As Double
            GetAverageInputVal = Nothing
            Dim RC As Integer = 0
            For I = 0 To p.Count - 1
                For Each inset In p(I).Inputs
                    If inset.Type = rv Then
                        GetAverageInputVal += inset.Amount
                        RC += 1
                    End If
                Next
            Next
            If RC > 0 Then GetAverageInputVal *= BinaryResources.GetDouble(9) / RC
        End Function

        ''' <summary>
        ''' Counts how many point values fall in each range. When resetSize is False, counts
        ''' accumulate on top of earlier totals. Because ranges are half-open, contiguous ranges
        ''' count each value at most once.
        ''' </summary>
        Public Sub PopulateSets(ByRef lis As List(Of SeriesTools.DataPoint), ByVal resetSize As Boolean)
            For Each se In Me.Ranges
                If resetSize = True Then se.Count = 0
                For Each p In lis
                    If se.ValIsWithin(p.VAL) Then se.Count += 1
                Next
            Next
        End Sub
        ''' <summary>
        ''' Builds an HTML fragment using &lt;br&gt; and &lt;b&gt; tags. The soil and boring lines
        ''' appear only when their indices are non-negative; those indices are used directly on DS
        ''' and BI.
        ''' </summary>
        Public Function ReturnSummaryString(ByRef DS As List(Of EarthPressure.SoilLayer2), ByRef BI As List(Of BoringHelpers.Boring), ByRef UnITS As ProjectInfoHelper.ProjectInfo2) As String
            ReturnSummaryString = "<br><b>Statistical Analysis Summary:</b><br>"
            ReturnSummaryString += ReturnDescribeParameter() + " <br>"
            If Me.SoilIndex >= 0 Then ReturnSummaryString += "<b>Soil set group:</b> " + DS(Me.SoilIndex).Name + " <br>"
            If Me.BoringIndex >= 0 Then ReturnSummaryString += "<b>Boring index group:</b> " + BI(Me.BoringIndex).Name + " <br>"
            Dim sUN As String = Me.ReturnUnit(UnITS)
            If sUN <> "" Then sUN = " " + sUN
            Dim Q As String = Me.ReturnQuickParameter
            Dim Rd As Integer = 3
            ReturnSummaryString += "<b>NUM. =</b> " + Me.PointCount.ToString + " <br>"
            ' With no points, only the header and count are printed, because the averages are all
            ' reset values.
            If Me.PointCount > 0 Then

                'InputVAl
                ReturnSummaryString += "<b>INPUT PARAMETERS: </b> <br>"
                For Each inSEt In Me.InputValues
                    ReturnSummaryString &= "<b>" & SeriesTools.DataPoint.GetInputDescription(inSEt.Type, False) & ":</b> " & Math.Round(inSEt.Amount, SeriesTools.DataPoint.ReturnRoundDigits(inSEt.Type)) & " " & SeriesTools.DataPoint.ReturnUnits(inSEt.Type, UnITS) & " <br>"
                Next
                ReturnSummaryString += " <br>"
                ReturnSummaryString += "<b>STATISTICAL RESULTS:</b> <br>"

                ReturnSummaryString &= "<b>Average " & Q & ":</b> " & Math.Round(Me.Average, Rd) & sUN & " <br>"
                ReturnSummaryString &= "<b>STD " & Q & ":</b> " & Math.Round(Me.StandardDeviation, Rd) & sUN & " <br>"
                ReturnSummaryString &= "<b>MAX:</b> " & Q & " = " & Math.Round(Me.Maximum, Rd) & sUN & " <br>"
                ReturnSummaryString &= "<b>MIN:</b> " & Q & " = " & Math.Round(Me.Minimum, Rd) & sUN & " <br>"
                ReturnSummaryString &= "<b>C.V.:</b> " & Q & " = " & Math.Round(Me.ComputedValue, Rd) & sUN & " <br>"
                ReturnSummaryString &= " <br><b>(" & CStr(Me.ConfidenceLevel) & "% Probability)</b> <br>"
            End If
        End Function
        ''' <summary>
        ''' Long label for the parameter. Only codes 0, 2, 1 and 4 produce text; any other code
        ''' returns an empty string.
        ''' </summary>
        Public Function ReturnDescribeParameter() As String
            Select Case Me.ParameterType
                Case Is = 0
                    ReturnDescribeParameter = "<b>Estimated Soil Parameter:</b> " + GeometryHelpers.ConfigTextTwo
                Case Is = 2
                    ReturnDescribeParameter = "<b>Estimated Soil Parameter:</b> " + GeometryHelpers.ConfigTextNine
                Case Is = 1
                    ReturnDescribeParameter = "<b>Estimated Soil Parameter:</b> Intemediate Calculations"
                Case Is = 4
                    ReturnDescribeParameter = "<b>Estimated Soil Parameter:</b> Settlement Calculations"
                Case Else
                    ReturnDescribeParameter = ""
            End Select
        End Function
        ''' <summary>
        ''' Short symbol used in the summary lines. It covers more codes than
        ''' ReturnDescribeParameter; unlisted codes give an empty string.
        ''' </summary>
        Public Function ReturnQuickParameter() As String
            Select Case Me.ParameterType
                Case Is = 0
                    ReturnQuickParameter = GeometryHelpers.ConfigTextTwo
                Case Is = 2
                    ReturnQuickParameter = GeometryHelpers.ConfigTextNine
                Case Is = 1
                    ReturnQuickParameter = "Ic"
                Case Is = 4
                    ReturnQuickParameter = "Es"
                Case Is = 7
                    ReturnQuickParameter = "kR"
                Case Is = 6
                    ReturnQuickParameter = GeometryHelpers.ConfigTextTwelve + " factor"
                Case Is = 8
                    ReturnQuickParameter = "OCR"
                Case Else
                    ReturnQuickParameter = ""
            End Select
        End Function
        ''' <summary>
        ''' Unit label for the summary. Only codes 2, 1 and 4 carry a unit from the project
        ''' settings.
        ''' </summary>
        Public Function ReturnUnit(ByRef UnITS As ProjectInfoHelper.ProjectInfo2) As String
            Select Case Me.ParameterType
                Case Is = 0
                    ReturnUnit = ""
                Case Is = 2
                    ReturnUnit = UnITS.Coating
                Case Is = 1
                    ReturnUnit = UnITS.Thickness
                Case Is = 4
                    ReturnUnit = UnITS.Grade
                Case Else
                    ReturnUnit = ""
            End Select
        End Function
        ''' <summary>
        ''' Copies ComputedValue into the layer property chosen by ParameterType. Code 3 and
        ''' unlisted codes change nothing.
        ''' </summary>
        Public Sub SetSoilProperty(ByRef s As EarthPressure.SoilLayer2)
            Select Case Me.ParameterType
                Case Is = 0 'USER FRICTION ANGLE
                    s.FrictionAngle = Me.ComputedValue
                    If s.SoilType = 1 Then s.ConstantVolumeFrictionAngle = Me.ComputedValue
                    ' The at-rest coefficient is recomputed from the new friction angle as
                    ' GetDouble(9) minus sin(angle), converting the angle to radians first. So it
                    ' always follows the value just assigned.
                    s.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(s.FrictionAngle))
                Case Is = 2 'Total unit weight
                    s.UnitWeightTotal = Me.ComputedValue
                Case Is = 1 'Undrained Shear Strength
                    s.UndrainedShearStrength = Me.ComputedValue
                Case Is = 4 'Modulus
                    s.ElasticModulus = Me.ComputedValue
                Case Is = 8 'OCR
                    s.OCR = Me.ComputedValue
                Case Is = 7
                    s.kReese = Me.ComputedValue
                Case Is = 6 'E50
                    s.e50 = Me.ComputedValue
                Case Is = 5 'DR Relative Density
                    s.DR = Me.ComputedValue
                Case Is = 3
            End Select
        End Sub
    End Class
    ''' <summary>
    ''' One histogram bin covering [ValMin, ValMax), with Count holding the number of values that
    ''' fell in it.
    ''' </summary>
    Public Class ValueRange
        Public ValMin As Double 'Min value within set
        Public ValMax As Double 'Max value within set
        Public Count As Integer 'Quantity of description
        Public Function ValIsWithin(ByVal a As Double) As Boolean
            If Double.IsNaN(a) Then Return False
            ' The lower edge is inclusive and the upper edge exclusive. Example: for a bin from 10
            ' to 15, 10 counts and 15 does not, because 15 belongs to the next bin. NaN never
            ' counts.
            If a >= Me.ValMin = True And a < Me.ValMax = True Then Return True
            Return False
        End Function
    End Class
End Module
