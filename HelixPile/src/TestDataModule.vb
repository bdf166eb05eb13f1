''' <summary>
''' Holds test records. Each record is identified by names and indexes, located by a GeoRef, and
''' carries a list of typed input values plus a list of raw-data objects of several test classes.
''' The shared methods of TestRecord2 filter record lists by type, boring and soil index, reorder
''' clones by depth, reduce entries that share one depth, and turn a record list into depth and
''' value arrays or into a value at a given depth. Values in InputVal are keyed by an integer Type
''' code and are read or written through GetValByType and SetValByType. WriteXML and ReadFromXML
''' store a record under a Test element, and GeoRef writes and reads its own Position element.
''' </summary>
Friend Module TestDataModule
    Public Class TestRecord2
        Public name As String

        ''' <summary>
        ''' Both IDs start at -1. Clone copies them only when asked to, so a plain clone keeps -1.
        ''' </summary>
        Public DatabaseID As Integer = -1
        Public ProjectID As Integer = -1
#Region "Tests Tag Set"
        Public Tag As String
        Public TestType As Integer
        Public DateStarted As Date
        Public DateCompleted As Date
        Public ConductedBy As String
        Public BoringTag As String
        Public SoilTag As String
        Public BoringIndex As Integer
        Public SoilIndex As Integer
        Public Position As New GeoRef
#End Region
        ''' <summary>
        ''' Each entry pairs a Type code with an Amount. ResetSetBasedOnType supplies the set of
        ''' codes for each test type.
        ''' </summary>
        Public InputVal As New List(Of SeriesTools.InputValue)
        ''' <summary>
        ''' Holds objects of the raw-data classes handled in WriteXML and ReadFromXML. It is typed
        ''' as Object so that one list can take any of them.
        ''' </summary>
        Public RawDataList As New List(Of Object)

        Public Const TypeCode0 = 0
        Public Const TypeCode1 = 1
        Public Const TypeCode2 = 2
        Public Const TypeCode3 = 3
        Public Const TypeCode4 = 4
        Public Const TypeCode5 = 5
        Public Const TypeCode6 = 6
        Public Const TypeCode7 = 7
        Public Const TypeCode8 = 8
        Public Const TypeCode9 = 9
        Public Const TypeCode10 = 10
        Public Const TypeCode11 = 11
        Public Const TypeCode12 = 12
        Public Const TypeCode13 = 13
        ''' <summary>
        ''' Both dates default to the moment of construction. ReadFromXML replaces them when the
        ''' file has them.
        ''' </summary>
        Public Sub New()
            DateCompleted = Date.Now
            DateStarted = Date.Now
        End Sub

#Region "Static Methods"
        ''' <summary>
        ''' Any negative argument switches that filter off, and the remaining filters must all
        ''' match. Example: typ 3 with both indexes left at -1 returns every type-3 record from any
        ''' boring or soil. The result holds the same objects, not clones. An empty input returns
        ''' Nothing, while no match returns an empty list.
        ''' </summary>
        Public Shared Function ReturnListBasedOnCriteria(ByRef records As List(Of TestRecord2), Optional ByVal typ As Integer = -1,
                                                         Optional ByVal BoringIndex As Integer = -1, Optional ByVal SoilIndex As Integer = -1) As List(Of TestRecord2)
            If records.Count = 0 Then Return Nothing
            Dim matches As New List(Of TestRecord2)
            Dim qualify As Boolean
            For Each var In records
                qualify = True
                If typ >= 0 Then
                    If var.TestType <> typ Then qualify = False 'move on to the next one
                End If
                If BoringIndex >= 0 Then
                    If var.BoringIndex <> BoringIndex Then qualify = False 'move on to the next one
                End If
                If SoilIndex >= 0 Then
                    If var.SoilIndex <> SoilIndex Then qualify = False 'move on to the next one
                End If
                If qualify = True Then matches.Add(var)
            Next
            Return matches
        End Function
        ''' <summary>
        ''' Returns the first record of that TestType in list order, or Nothing when there is none.
        ''' </summary>
        Public Shared Function ReturnTestBasedOnType(ByRef records As List(Of TestRecord2), ByRef typ As Integer) As TestRecord2
            For Each var In records
                If var.TestType = typ Then
                    Return var
                End If
            Next
            Return Nothing
        End Function
#End Region

        ''' <summary>
        ''' Builds a new record with the same values. Position is copied through GeoRef.Clone, so
        ''' the two records do not share it. InputValue is used here as a value type (its fields are
        ''' set without New), so copying the entries gives independent values.
        ''' </summary>
        Public Function Clone(ByVal AppendAndProjectIDs As Boolean) As TestRecord2
            Dim st As New TestRecord2
            st.name = name
            st.Tag = Tag
            st.TestType = TestType
            st.DateStarted = DateStarted
            st.DateCompleted = DateCompleted
            st.ConductedBy = ConductedBy
            st.BoringTag = BoringTag
            st.SoilTag = SoilTag
            st.SoilIndex = SoilIndex
            st.BoringIndex = BoringIndex
            st.Position = Me.Position.Clone

            If AppendAndProjectIDs = True Then
                st.ProjectID = Me.ProjectID
                st.DatabaseID = Me.DatabaseID
            End If

            For Each var In InputVal
                st.InputVal.Add(var)
            Next

            st.RawDataList.Clear()
            'theoritically, all test types are inherited from the base class so this should be fine although
            'there is a possibility of a mem leak here and I am cautious that it might be related to a bug
            'we have noticed in a DSS project.
            For Each var In RawDataList
                Dim clonedVar As Object
                var.Clone(clonedVar)
                st.RawDataList.Add(clonedVar)
            Next
            Return st
        End Function
        ''' <summary>
        ''' Discards the current InputVal and rebuilds it with the Type codes that belong to this
        ''' TestType, every Amount set to 0. Twelve slots start with Type -1; the Select fills some
        ''' of them, and only slots with a Type of 0 or more are added, in slot order. Example:
        ''' TestType 3 gives two entries, Types 17 then 36. A TestType with no Case, such as 5,
        ''' leaves InputVal empty.
        ''' </summary>
        Public Sub ResetSetBasedOnType()
            InputVal.Clear()

            Dim newInput As SeriesTools.InputValue : newInput.Type = -1
            Dim mn As SeriesTools.InputValue : mn.Type = -1
            Dim h As SeriesTools.InputValue : h.Type = -1
            Dim i As SeriesTools.InputValue : i.Type = -1
            Dim j As SeriesTools.InputValue : j.Type = -1
            Dim k As SeriesTools.InputValue : k.Type = -1
            Dim l As SeriesTools.InputValue : l.Type = -1
            Dim m As SeriesTools.InputValue : m.Type = -1
            Dim n As SeriesTools.InputValue : n.Type = -1
            Dim o As SeriesTools.InputValue : o.Type = -1
            Dim p As SeriesTools.InputValue : p.Type = -1
            Dim q As SeriesTools.InputValue : q.Type = -1

            newInput.Amount = 0
            mn.Amount = 0
            h.Amount = 0
            i.Amount = 0
            j.Amount = 0
            k.Amount = 0
            l.Amount = 0
            m.Amount = 0
            n.Amount = 0
            o.Amount = 0
            p.Amount = 0
            q.Amount = 0

            Select Case TestType
                Case 0
                    newInput.Type = 11
                Case 1
                    newInput.Type = 10
                Case 6
                    newInput.Type = 11 'thickness(ure in this case represents the length of the tip from the housing up tp the screen inlet
                    mn.Type = 14 'water depth
                    h.Type = 10
                    i.Type = 27
                    j.Type = 4
                    k.Type = 18
                    l.Type = 19
                Case 7
                    newInput.Type = 15 'depth 
                    mn.Type = 51 'unit wt
                    h.Type = 19 ' unit wt
                    i.Type = 26 'cohesion
                    j.Type = 27 ' friction angle
                    k.Type = 19
                    l.Type = 20
                Case 3
                    newInput.Type = 17 'depth
                    mn.Type = 36
                Case 11
                    newInput.Type = 17 'depth
                    mn.Type = 18 'thickness-height increment
                    h.Type = 34 'Cv
                    i.Type = 35 'Cv Design
                    j.Type = 36 'time
                    k.Type = 19 'unit wt
                    l.Type = 26 'friction angle
                Case 4
                    newInput.Type = 17 'depth
                Case 13
                    newInput.Type = 19
                    mn.Type = 27
                    h.Type = 26
                    i.Type = 20
                Case 2
                    newInput.Type = 28
                    mn.Type = 29
                    h.Type = 35
                    i.Type = 36
                    j.Type = 37
                    k.Type = 30
                    l.Type = 31
                    m.Type = 16
                    n.Type = 32
                    o.Type = 33
                    p.Type = 34
            End Select
            If newInput.Type >= 0 Then InputVal.Add(newInput)
            If mn.Type >= 0 Then InputVal.Add(mn)
            If h.Type >= 0 Then InputVal.Add(h)
            If i.Type >= 0 Then InputVal.Add(i)
            If j.Type >= 0 Then InputVal.Add(j)
            If k.Type >= 0 Then InputVal.Add(k)
            If l.Type >= 0 Then InputVal.Add(l)
            If m.Type >= 0 Then InputVal.Add(m)
            If n.Type >= 0 Then InputVal.Add(n)
            If o.Type >= 0 Then InputVal.Add(o)
            If p.Type >= 0 Then InputVal.Add(p)
            If q.Type >= 0 Then InputVal.Add(q)
        End Sub


        ''' <summary>
        ''' Writes one InputVal element with Type and Value children, which ReadSoilInputValFromXML
        ''' reads back.
        ''' </summary>
        Public Shared Sub WriteSoilInputValToXML(ByRef uo As Xml.XmlWriter, ByRef Item As SeriesTools.InputValue, ByRef uj As String)
            uo.WriteStartElement("InputVal")
            uo.WriteStartAttribute("Condition", uj)
            uo.WriteElementString("Type", Item.Type)
            uo.WriteElementString("Value", Item.Amount)
            uo.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Item is ByRef, so the caller's variable is filled in place. A missing child leaves that
        ''' field as it was, and CInt or CDbl throws on text that is not a number.
        ''' </summary>
        Public Shared Sub ReadSoilInputValFromXML(ByRef jhl As Xml.XmlNodeList, ByRef Item As SeriesTools.InputValue)
            'READ INPUT
            For Each x As Xml.XmlNode In jhl
                Select Case x.LocalName
                    Case "Type"
                        Item.Type = CInt(x.InnerText)
                    Case "Value"
                        Item.Amount = CDbl(x.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes the record as a Test element whose tag names match the cases in ReadFromXML. The
        ''' fields come first, then each InputVal entry, then Position, then the raw data.
        ''' </summary>
        Public Sub WriteXML(ByRef uo As System.Xml.XmlWriter, ByRef ID As String)
            uo.WriteStartElement("Test")
            uo.WriteAttributeString("ID", ID)

            uo.WriteElementString("name", name)
            uo.WriteElementString("Tag", Tag)
            uo.WriteElementString("TestType", TestType)
            ' Dates are stored as OLE Automation numbers, which ReadFromXML converts back with
            ' Date.FromOADate.
            uo.WriteElementString("DateStarted", CStr(DateStarted.ToOADate))
            uo.WriteElementString("DateCompleted", CStr(DateCompleted.ToOADate))
            uo.WriteElementString("ConductedBy", ConductedBy)
            uo.WriteElementString("BoringTag", BoringTag)
            uo.WriteElementString("BoringIndex", BoringIndex)
            uo.WriteElementString("SoilTag", SoilTag)
            uo.WriteElementString("SoilIndex", SoilIndex)

            uo.WriteElementString("DatabaseID", DatabaseID)
            uo.WriteElementString("ProjectID", ProjectID)

            'soilimput val
            For Each Item In InputVal
                WriteSoilInputValToXML(uo, Item, Item.Type)
            Next

            Position.WriteToXML(uo, "Position")

            ' i keeps counting across all four passes below, so the raw-data items get one
            ' ascending sequence of IDs rather than one sequence per class.
            Dim i As Integer = -1
            ' Each pass converts the list elements to one raw-data class. An element of another
            ' class throws, the exception is ignored and only that pass stops, so the next pass
            ' still runs.
            Try
                For Each var As SieveTestingModule.SieveTestRawData In RawDataList
                    i += 1
                    var.WriteToXML(uo, i)
                Next
            Catch ex As Exception

            End Try
            Try
                For Each var As ConsolidationData.ConsolidationRawData In RawDataList
                    i += 1
                    var.WriteToXML(uo, i)
                Next
            Catch ex As Exception

            End Try
            Try
                For Each var As GeotacImporter.TriaxialTest In RawDataList
                    i += 1
                    var.WriteToXML(uo, i)
                Next
            Catch ex As Exception

            End Try
            Try
                For Each var As DirectShearModule.DirectShearTest In RawDataList
                    i += 1
                    var.WriteToXML(uo, i)
                Next
            Catch ex As Exception

            End Try

            uo.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Empties InputVal and RawDataList first, then fills the record from the child elements in
        ''' any order. Names it does not know are skipped, and missing elements leave the current
        ''' values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
            InputVal.Clear()
            ' k is reused for every InputVal element, so an element that lacks Type or Value takes
            ' that field from the entry read before it.
            Dim k As SeriesTools.InputValue
            RawDataList.Clear()

            For Each x As Xml.XmlNode In xl
                Select Case x.LocalName
                    Case "name"
                        name = x.InnerText
                    Case "Tag"
                        Tag = x.InnerText
                    Case "TestType"
                        TestType = CInt(x.InnerText)
                    Case "DateStarted"
                        Dim aqd As Double = x.InnerText
                        DateStarted = Date.FromOADate(aqd)
                    Case "DateCompleted"
                        Dim aqd As Double = x.InnerText
                        DateCompleted = Date.FromOADate(aqd)
                    Case "ConductedBy"
                        ConductedBy = x.InnerText
                    Case "BoringTag"
                        BoringTag = x.InnerText
                    Case "BoringIndex"
                        BoringIndex = CInt(x.InnerText)
                    Case "SoilTbg"
                        SoilTag = x.InnerText
                    Case "SoilIndex"
                        SoilIndex = CInt(x.InnerText)
                    Case "InputVal"
                        ReadSoilInputValFromXML(x.ChildNodes, k)
                        InputVal.Add(k)
                    Case "Position"
                        Position.ReadFromXML(x.ChildNodes)
                    Case "DatabaseID"
                        DatabaseID = CInt(x.InnerText)
                    Case "ProjectID"
                        ProjectID = CInt(x.InnerText)
                    ' Each raw-data element becomes a new object of the matching class, filled
                    ' from its children and appended, so RawDataList keeps document order.
                    Case "SieveTestRawData"
                        Dim cm As New SieveTestingModule.SieveTestRawData
                        cm.ReadXML(x.ChildNodes)
                        RawDataList.Add(cm)
                    Case "ConsolidationRawData"
                        Dim cm As New ConsolidationData.ConsolidationRawData
                        cm.ReadXML(x.ChildNodes)
                        RawDataList.Add(cm)
                    Case "RawTriaxialTestData"
                        Dim cm As New GeotacImporter.TriaxialTest
                        cm.ReadFromXML(x.ChildNodes)
                        RawDataList.Add(cm)
                    Case "DirectShearTest"
                        Dim cm As New DirectShearModule.DirectShearTest
                        cm.ReadFromXML(x.ChildNodes)
                        RawDataList.Add(cm)
                End Select
            Next
        End Sub

#Region "Generic Methods"
        ''' <summary>
        ''' Copies the references into a List(Of Object). The records themselves are shared, not
        ''' cloned.
        ''' </summary>
        Public Shared Function GenerateObjectList(ByRef records As List(Of TestRecord2)) As List(Of Object)
            Dim o As List(Of Object) = New List(Of Object)
            o.AddRange(records)
            Return o
        End Function
        ''' <summary>
        ''' For each record, only its first entry of inputType counts. The running maximum starts at
        ''' 0, so the result is never below 0 and is 0 when no record has that type. Example:
        ''' amounts 2.5 and 4 give 4, while amounts -1 and -3 give 0.
        ''' </summary>
        Public Shared Function ReturnMaxValInput(ByRef records As List(Of TestRecord2), ByRef inputType As Integer) As Double
            Dim f As Double = 0.0#
            For Each var In records
                For Each var2 In var.InputVal
                    If var2.Type = inputType Then
                        f = Math.Max(f, var2.Amount)
                        GoTo nextvar
                    End If
                Next
nextvar:
            Next
            Return f
        End Function
        ''' <summary>
        ''' Returns the Amount of the first entry with that Type. A missing Type also gives 0, so a
        ''' stored 0 and an absent value look the same; the overload below returns a caller-chosen
        ''' default instead.
        ''' </summary>
        Public Function GetValByType(ByRef inputType As Integer) As Double
            For Each var In InputVal
                If var.Type = inputType Then
                    Return var.Amount
                End If
            Next
            Return 0.0#
        End Function
        Public Function GetValByType(ByRef ofof As Integer, ByVal def As Object) As Object
            For Each var In InputVal
                If var.Type = ofof Then
                    Return var.Amount
                End If
            Next
            Return def
        End Function
        ''' <summary>
        ''' Reading an entry out of the list gives a copy of the value-type InputValue, so the copy
        ''' is changed and stored back at the same index. Every entry of that Type is set, and
        ''' nothing is added when none exists.
        ''' </summary>
        Public Sub SetValByType(ByRef ofof As Integer, ByVal input As Double)
            For idx As Integer = 0 To InputVal.Count - 1
                Dim var = InputVal(idx)
                If var.Type = ofof Then
                    var.Amount = input
                    InputVal(idx) = var
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns clones with IDs included, leaving the input list and its records untouched; an
        ''' empty input gives an empty list. Pairs are compared on Position.Depth, and a swap puts
        ''' the shallower record at the earlier index as fresh clones of both.
        ''' </summary>
        Public Shared Function SortOnDepth(ByRef rw As List(Of TestRecord2)) As List(Of TestRecord2)
            Dim sortedRecords As New List(Of TestRecord2)
            For Each var In rw
                sortedRecords.Add(var.Clone(True))
            Next
            If rw.Count <= 0 Then Return sortedRecords

            For i As Integer = 0 To sortedRecords.Count - 3 'Cant be minus 2 <<<<<<<<<<<<<<
                For j As Integer = i + 1 To sortedRecords.Count - 1
                    If sortedRecords(i).Position.Depth > sortedRecords(j).Position.Depth Then
                        Dim mtr As New TestRecord2
                        mtr = sortedRecords(i).Clone(True)
                        sortedRecords(i) = sortedRecords(j).Clone(True)
                        sortedRecords(j) = mtr
                    End If
                Next
            Next

            Return sortedRecords
        End Function
        ''' <summary>
        ''' Works on clones and first drops each record whose value of typ is below 0; a record
        ''' without that Type reads as 0 and stays. It then compares neighbours only, so the input
        ''' needs to be in depth order. Of two neighbours at the same depth, the one with the larger
        ''' value is kept, or the earlier one on a tie. Example: depths 2, 2, 4 with values 5, 3, 1
        ''' keep the 5 and the 1. After each removal the scan restarts from only1.
        ''' </summary>
        Public Shared Function RemoveHigherDuplicatesOnSameDepth(ByRef rw As List(Of TestRecord2), ByRef typ As Integer) As List(Of TestRecord2)
            Dim validRecords As New List(Of TestRecord2)
            For Each var In rw
                validRecords.Add(var.Clone(True))
            Next

            For idx As Integer = validRecords.Count - 1 To 0 Step -1
                If validRecords(idx).GetValByType(typ) < 0.0# Then
                    validRecords.RemoveAt(idx)
                End If
            Next

only1:      If validRecords.Count = 1 Then Return validRecords
            For i As Integer = 0 To validRecords.Count - 3 'Cant be minus 2 <<<<<<<<<<<<<<<<<
                If validRecords(i + 1).Position.Depth = validRecords(i).Position.Depth Then
                    If validRecords(i + 1).GetValByType(typ) <= validRecords(i).GetValByType(typ) Then
                        validRecords.RemoveAt(i + 1)
                        GoTo only1
                    Else
                        validRecords.RemoveAt(i)
                        GoTo only1
                    End If
                End If
            Next
            Return validRecords
        End Function
        ''' <summary>
        ''' Treats y and x as pairs. When two y values are equal, the pair with the smaller x is
        ''' kept, or the earlier one on a tie. Unlike the list version, each later index is
        ''' compared, not just the neighbour. Example: y = 1, 1, 2 and x = 4, 6, 9 drop the second
        ''' pair, leaving y = 1, 2 and x = 4, 9. Both arrays are ByRef and are replaced by new
        ''' arrays of the reduced length.
        ''' </summary>
        Public Shared Sub RemoveHigherDuplicatesOnSameDepth(ByRef y() As Double,
                                                            ByRef x() As Double)
            Dim list1 As New List(Of Double) : Dim list2 As New List(Of Double)
            ' Nothing returns at once and a single element needs no work; in both cases the arrays
            ' are left as they were.
            If y Is Nothing Then Return
            If y.GetUpperBound(0) = 0 Then Exit Sub
            list1.AddRange(y) : list2.AddRange(x)
only1:      For i As Integer = 0 To list1.Count - 3 'Cant be minus 2 <<<<<<<<<<<<<<
                For j As Integer = i + 1 To list1.Count - 1
                    If list1(i) = list1(j) Then
                        If list2(j) >= list2(i) Then
                            list2.RemoveAt(j) : list1.RemoveAt(j)
                            GoTo only1
                        Else
                            list2.RemoveAt(i) : list1.RemoveAt(i)
                            GoTo only1
                        End If
                    End If
                Next
            Next
            Dim lastIndex As Integer = list1.Count - 1
            ReDim y(lastIndex) : ReDim x(lastIndex)
            For i As Integer = 0 To lastIndex
                y(i) = list1(i) : x(i) = list2(i)
            Next
        End Sub

        ''' <summary>
        ''' Fills depths and vals from the clones returned by SortOnDepth, one entry per record. A
        ''' record lacking soilinputval contributes 0. With no records it returns before ReDim, so
        ''' the caller's arrays are left as they were.
        ''' </summary>
        Public Shared Sub GenerateArrayDepthVal(ByRef rd As List(Of TestRecord2), ByRef soilinputval As Integer,
                                                    ByRef depths() As Double, ByRef vals() As Double)
            Dim sorted As New List(Of TestRecord2)
            sorted = TestRecord2.SortOnDepth(rd)
            Dim lastIndex As Integer
            lastIndex = sorted.Count - 1
            If lastIndex < 0 Then Exit Sub
            ReDim depths(lastIndex)
            ReDim vals(lastIndex)
            For i As Integer = 0 To lastIndex
                depths(i) = sorted(i).Position.Depth
                vals(i) = sorted(i).GetValByType(soilinputval)
            Next
        End Sub
        ''' <summary>
        ''' Takes the first and last records as the depth range, so rw needs to be in ascending
        ''' depth order. Outside that range, or for an empty list, it returns 0. Otherwise the first
        ''' pair i, i+1 whose depths enclose Depth is passed, with their values of typ, to
        ''' GeometryHelpers.Find_VALinBetweenX. A Depth equal to an inner record's depth is taken
        ''' from the pair that ends there.
        ''' </summary>
        Public Shared Function ReturnValAtDepth(ByRef rw As List(Of TestRecord2), ByRef typ As Integer,
                                                ByRef Depth As Double) As Double
            If rw.Count = 0 Then Return 0.0#

            Dim mint, maxdepth As Double
            mint = rw(0).Position.Depth
            Dim e As Integer = rw.Count - 1
            maxdepth = rw(e).Position.Depth
            If Depth < mint Or Depth > maxdepth Then Return 0.0#
            For i As Integer = 0 To e - 1
                If Depth >= rw(i).Position.Depth = True And Depth <= rw(i + 1).Position.Depth = True Then
                    Return GeometryHelpers.Find_VALinBetweenX(Depth,
                                rw(i).Position.Depth, rw(i).GetValByType(typ),
                                rw(i + 1).Position.Depth, rw(i + 1).GetValByType(typ))
                End If
            Next
            Return 0.0#
        End Function
        ''' <summary>
        ''' Multiplies every Amount by the factor that SeriesTools.DataPoint.ReturnConversionFactor
        ''' gives for its Type code under u, storing each changed copy back into the list.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For idx As Integer = 0 To InputVal.Count - 1
                Dim var = InputVal(idx)
                Dim facr As Double = SeriesTools.DataPoint.ReturnConversionFactor(var.Type, u)
                var.Amount *= facr
                InputVal(idx) = var
            Next
        End Sub
        ''' <summary>
        ''' Maps codes 0 to 11 to display names. Any other code leaves the function's return
        ''' variable unset, so the result is Nothing.
        ''' </summary>
        Public Shared Function ReturnDescription(ByRef f As Integer) As String
            Select Case f
                Case 0
                    ReturnDescription = "Piezometer Test"
                Case 1
                    ReturnDescription = "Rock Sampling"
                Case 2
                    ReturnDescription = "Triaxial Test"
                Case 3
                    ReturnDescription = "Sieve Analysis (Percent Finer)"
                Case 4
                    ReturnDescription = "Hydrometer Test (Proportion Silt & Clays)"
                Case 5
                    ReturnDescription = "Casagrande's Limits"
                Case 6
                    ReturnDescription = "Piezo + Standard Penetration Test"
                Case 7
                    ReturnDescription = "Cone Penetration Test (CPT Soundings)"
                Case 8
                    ReturnDescription = "Vane Shear Will Go"
                Case 9
                    ReturnDescription = "Pumping Test"
                Case 10
                    ReturnDescription = "Dutch Cone Penetration Test"
                Case 11
                    ReturnDescription = "Consolidation Test"
            End Select
        End Function
        ''' <summary>
        ''' Covers the same range as ReturnDescription: codes 0 to 11 give a short designation, and
        ''' other codes give Nothing.
        ''' </summary>
        Public Shared Function ReturnQuickDesignation(ByRef fp As Integer) As String
            Select Case fp
                Case 0
                    ReturnQuickDesignation = "CRQ"
                Case 1
                    ReturnQuickDesignation = "SPT"
                Case 2
                    ReturnQuickDesignation = "ASTM2487"
                Case 3
                    ReturnQuickDesignation = "ASTM422"
                Case 4
                    ReturnQuickDesignation = "ASTM2850"
                Case 5
                    ReturnQuickDesignation = "ASTM5031"
                Case 6
                    ReturnQuickDesignation = "ASTM1586"
                Case 7
                    ReturnQuickDesignation = "ASTM4719"
                Case 8
                    ReturnQuickDesignation = "Vane Shear Test"
                Case 9
                    ReturnQuickDesignation = "PMT"
                Case 10
                    ReturnQuickDesignation = "DCPT"
                Case 11
                    ReturnQuickDesignation = "ASTM2435"
            End Select
        End Function
        ''' <summary>
        ''' A new list is built on each call, so a caller may change it without affecting later
        ''' calls.
        ''' </summary>
        Public Shared Function ReturnListOfStrengthTestTypes() As List(Of Integer)
            Dim bbn As New List(Of Integer) From {2, 15, 21, 22, 23}
            Return bbn
        End Function
#End Region
        ''' <summary>
        ''' Appends one new, empty raw-data object for codes 3, 10, 22 and 23. Other codes add
        ''' nothing.
        ''' </summary>
        Public Sub AddRawTestBasedOnTestType(ByVal abc As Integer)
            Select Case abc
                Case 3
                    Dim mqd As New SieveTestingModule.SieveTestRawData
                    RawDataList.Add(mqd)
                Case 10
                    Dim mqd As New ConsolidationData.ConsolidationRawData
                    RawDataList.Add(mqd)
                Case 22
                    Dim mqok As New GeotacImporter.TriaxialTest
                    RawDataList.Add(mqok)
                Case 23
                    Dim mqok As New DirectShearModule.DirectShearTest
                    RawDataList.Add(mqok)
            End Select
        End Sub
        ''' <summary>
        ''' With an empty RawDataList, hj stays False and the blank object for abc is added.
        ''' </summary>
        Public Sub AddRawTestBasedOnTestTypeIfDoesNotExist(ByRef abc As Integer)
            Dim hj As Boolean
            Select Case abc
                Case 3
                    For Each var In RawDataList
                        Dim fp As SieveTestingModule.SieveTestRawData = var
                        hj = True
                    Next
                Case 10
                    For Each var In RawDataList
                        Dim fp As ConsolidationData.ConsolidationRawData = var
                        hj = True
                    Next
                Case 22
                    For Each var In RawDataList
                        Dim fp As GeotacImporter.TriaxialTest = var
                        hj = True
                    Next
                Case 23
                    For Each var In RawDataList
                        Dim fp As DirectShearModule.DirectShearTest = var
                        hj = True
                    Next
            End Select
            If hj = False Then AddRawTestBasedOnTestType(abc)
        End Sub
        ''' <summary>
        ''' Collects the RawDataList elements, converted to the class for f, into a new list. Codes
        ''' other than 3, 10 and 22 give an empty list.
        ''' </summary>
        Public Function ReturnMatchingRawDataTestList(ByRef f As Object) As List(Of Object)
            Dim g As New List(Of Object)
            Select Case f
                Case 3
                    For Each var In RawDataList
                        Dim tt As SieveTestingModule.SieveTestRawData = var
                        g.Add(tt)
                    Next
                Case 10
                    For Each var In RawDataList
                        Dim tt As ConsolidationData.ConsolidationRawData = var
                        g.Add(tt)
                    Next
                Case 22
                    For Each var In RawDataList
                        Dim tt As GeotacImporter.TriaxialTest = var
                        g.Add(tt)
                    Next
            End Select
            Return g
        End Function
    End Class
    ''' <summary>
    ''' Depth is the value that the depth-based methods of TestRecord2 order and interpolate on.
    ''' </summary>
    Public Class GeoRef
        Public x, y, Elevation, Depth As Double
        Public HasGeoRef As Boolean
        Public Azimuth As Double
        Public Latitude As Double
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Field-by-field copy of value-type fields, so the clone shares nothing with the original.
        ''' </summary>
        Public Function Clone() As GeoRef
            Dim subst As New GeoRef
            subst.x = Me.x
            subst.y = Me.y
            subst.Elevation = Elevation
            subst.Depth = Depth
            subst.HasGeoRef = HasGeoRef
            subst.Azimuth = Azimuth
            subst.Latitude = Latitude
            Return subst
        End Function
#Region "Serialzation"
        ''' <summary>
        ''' The element is always named Position, whatever ID is. Azimuth is stored under the tag a
        ''' and Elevation under EL, and ReadFromXML expects those same tags.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("Position")
            x.WriteStartAttribute("DBID", ID)
            x.WriteElementString("x", Me.x)
            x.WriteElementString("y", y)
            x.WriteElementString("EL", Elevation)
            x.WriteElementString("Depth", Depth)
            x.WriteElementString("HasGeoRef", HasGeoRef)
            x.WriteElementString("a", Azimuth)
            x.WriteElementString("Latitude", Latitude)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Text is converted implicitly to each field's type. Tags not listed are skipped, and a
        ''' missing tag keeps the field's current value.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In xl
                Select Case node.LocalName
                    Case "x"
                        x = node.InnerText
                    Case "y"
                        y = node.InnerText
                    Case "EL"
                        Elevation = node.InnerText
                    Case "Depth"
                        Depth = node.InnerText
                    Case "HasGeoRef"
                        HasGeoRef = node.InnerText
                    Case "a"
                        Azimuth = node.InnerText
                    Case "Latitude"
                        Latitude = node.InnerText
                End Select
            Next
        End Sub
#End Region
    End Class
End Module
