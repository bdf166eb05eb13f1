Imports System.Data.Common
Imports System.Data.OleDb

Partial Module SectionPropertyQueries

    Private Sub CleanupLateralLoadTests(indexMap As Dictionary(Of Integer, Integer), ByRef project As CountryLookup.ProjectModel)
        Try
            ' A Nothing or empty source array skips all work, so an existing SecondaryLoadTests is
            ' kept. Only a non-empty source whose records are all dropped produces the empty array
            ' further down. The source is fetched through CountryLookup.LoadTestRecordsLat() on
            ' every use rather than held in a local.
            If CountryLookup.LoadTestRecordsLat() IsNot Nothing AndAlso CountryLookup.LoadTestRecordsLat().Length > 0 Then
                ' Kept records go into a List first, because their count is only known after the
                ' scan. The final array is then sized from that count.
                Dim keptTests As New List(Of LoadTestModule.LoadTestData)
                ' GetUpperBound(0) equals Length - 1, so a source of three records visits i = 0, 1
                ' and 2 in order. Kept records therefore keep their relative order.
                For i As Integer = 0 To CountryLookup.LoadTestRecordsLat().GetUpperBound(0)
                    ' A record is kept only when it is not Nothing and its upper-cased Name does
                    ' not contain the decoded text. A record whose Name is Nothing throws in
                    ' ToUpper. That jumps to the Catch before SecondaryLoadTests is assigned, so
                    ' the project's previous array stays in place. Example: with records at 0, 1
                    ' and 2 where only the name at 1 contains the text, keptTests ends holding the
                    ' records from 0 and 2.
                    If CountryLookup.LoadTestRecordsLat(i) IsNot Nothing AndAlso Not CountryLookup.LoadTestRecordsLat(i).Name.ToUpper().Contains(TextDecoder.Decode("", 60938)) Then
                        keptTests.Add(CountryLookup.LoadTestRecordsLat(i))
                        ' Logs the record's old position, its new position and its name. The new
                        ' position is keptTests.Count - 1 read just after the Add, which is the
                        ' record's index in the rebuilt array. In the example, the record at i = 2
                        ' is logged with new index 1.
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 60369), i, keptTests.Count - 1, CountryLookup.LoadTestRecordsLat(i).Name))
                    ElseIf CountryLookup.LoadTestRecordsLat(i) IsNot Nothing Then
                        ' Reached only for a non-null record whose name contains the decoded text;
                        ' it is logged with its old index and left out. Nothing entries match
                        ' neither branch, so they are dropped without any log line.
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 61762), i, CountryLookup.LoadTestRecordsLat(i).Name))
                    End If
                Next
                ' SecondaryLoadTests is replaced wholesale, never merged with what it held before.
                ' Every earlier entry is discarded, whether or not it also appears in the source.
                If keptTests.Count > 0 Then
                    ' A VB array declaration takes an upper bound, so New T(Count - 1) {} has
                    ' exactly Count slots. Two survivors give indexes 0 and 1, filled in list
                    ' order by the loop below. The array is assigned to the project before it is
                    ' filled.
                    project.SecondaryLoadTests = New LoadTestModule.LoadTestData(keptTests.Count - 1) {}
                    For j As Integer = 0 To keptTests.Count - 1
                        project.SecondaryLoadTests(j) = keptTests(j)
                    Next
                Else
                    ' An upper bound of -1 yields a zero-length array, not Nothing. Code reading
                    ' SecondaryLoadTests can use Length or For Each without a null check even when
                    ' every record was dropped.
                    project.SecondaryLoadTests = New LoadTestModule.LoadTestData(-1) {}
                End If
                ' Reports how many records were kept, including zero. It runs only when the source
                ' array was non-empty.
                Console.WriteLine(String.Format(TextDecoder.Decode("", 60011), keptTests.Count))
            End If
        Catch ex As Exception
            ' Every exception ends here with only its message written to the console. The method
            ' then returns normally, so the caller gets no signal that the rebuild failed or
            ' stopped partway.
            Console.WriteLine(String.Format(TextDecoder.Decode("", 62890), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Holds one project's data as a single ProjectInfo2 plus one List per record kind. It has no
    ''' logic of its own: callers fill and read the lists directly through the properties.
    ''' </summary>
    Public Class FhwaProject
        Private _projectInfo As ProjectInfo2
        Private _piles As List(Of PileRecord)
        Private _tests As List(Of LoadTest)
        Private _soilLayers As List(Of SoilLayer2)
        Private _soilTests As List(Of CoreRun)
        Private _labTests As List(Of FhwaProperties)
        Private _inspections As List(Of ElementRecord)
        Private _borings As List(Of BoringLog)

        ''' <summary>
        ''' Every member is set to a fresh empty object, so a new project can be appended to at once
        ''' without null checks. The setters accept Nothing, so this guarantee lasts only until a
        ''' caller assigns Nothing to a property.
        ''' </summary>
        Public Sub New()
            ProjectInfo = New ProjectInfo2()
            Piles = New List(Of PileRecord)()
            Tests = New List(Of LoadTest)()
            SoilLayers = New List(Of SoilLayer2)()
            SoilTests = New List(Of CoreRun)()
            LabTests = New List(Of FhwaProperties)()
            Inspections = New List(Of ElementRecord)()
            Borings = New List(Of BoringLog)()
        End Sub

        ''' <summary>
        ''' The getter hands back the stored instance itself, so changes made through it change this
        ''' project's header.
        ''' </summary>
        Public Property ProjectInfo() As ProjectInfo2
            Get
                Return _projectInfo
            End Get
            Set(ByVal Value As ProjectInfo2)
                _projectInfo = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live list, not a copy. Adding, removing or reordering piles through this
        ''' property changes the project directly, and so does any other holder of the same
        ''' reference.
        ''' </summary>
        Public Property Piles() As List(Of PileRecord)
            Get
                Return _piles
            End Get
            Set(ByVal Value As List(Of PileRecord))
                _piles = Value
            End Set
        End Property

        ''' <summary>
        ''' Each LoadTest in this list builds its own empty Steps list in its constructor. A test
        ''' added here is therefore ready to take steps.
        ''' </summary>
        Public Property Tests() As List(Of LoadTest)
            Get
                Return _tests
            End Get
            Set(ByVal Value As List(Of LoadTest))
                _tests = Value
            End Set
        End Property

        Public Property SoilLayers() As List(Of SoilLayer2)
            Get
                Return _soilLayers
            End Get
            Set(ByVal Value As List(Of SoilLayer2))
                _soilLayers = Value
            End Set
        End Property

        ''' <summary>
        ''' Declared as List(Of CoreRun); the element type, not the property name, decides what may
        ''' be added.
        ''' </summary>
        Public Property SoilTests() As List(Of CoreRun)
            Get
                Return _soilTests
            End Get
            Set(ByVal Value As List(Of CoreRun))
                _soilTests = Value
            End Set
        End Property

        ''' <summary>
        ''' The elements are FhwaProperties objects, whatever the property name suggests. Items
        ''' added here must be of that type.
        ''' </summary>
        Public Property LabTests() As List(Of FhwaProperties)
            Get
                Return _labTests
            End Get
            Set(ByVal Value As List(Of FhwaProperties))
                _labTests = Value
            End Set
        End Property

        ''' <summary>
        ''' Like the other lists, this starts empty from the constructor and is shared by reference
        ''' with any caller that reads it.
        ''' </summary>
        Public Property Inspections() As List(Of ElementRecord)
            Get
                Return _inspections
            End Get
            Set(ByVal Value As List(Of ElementRecord))
                _inspections = Value
            End Set
        End Property

        Public Property Borings() As List(Of BoringLog)
            Get
                Return _borings
            End Get
            Set(ByVal Value As List(Of BoringLog))
                _borings = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Flat holder for project header fields with no validation or normalisation. Strings may be
    ''' Nothing or empty. Nullable fields use "no value" to mean not recorded. The two Integer
    ''' fields fall back to 0 when never set.
    ''' </summary>
    Public Class ProjectInfo2
        ''' <summary>
        ''' An Integer cannot be empty, so an unset project number reads 0. That is
        ''' indistinguishable from a project explicitly numbered 0.
        ''' </summary>
        Private _projectNumber As Integer
        Private _client As String
        Private _description As String
        Private _location As String
        Private _engineer As String
        ''' <summary>
        ''' Nullable so a missing report date stays distinct from the default a plain Date would
        ''' take. Reading Value while it is empty throws InvalidOperationException, so readers check
        ''' HasValue first.
        ''' </summary>
        Private _reportDate As Nullable(Of Date)
        ''' <summary>
        ''' SiteArea and SiteElevation stay Nothing until assigned. Neither is checked for sign or
        ''' range, so negative values are stored as given.
        ''' </summary>
        Private _siteArea As Nullable(Of Double)
        Private _siteElevation As Nullable(Of Double)
        ''' <summary>
        ''' Stored as any Integer with no range or enumeration check here. Whatever codes the rest
        ''' of the program uses are not enforced by this class.
        ''' </summary>
        Private _unitSystem As Integer
        Private _address As String
        ''' <summary>
        ''' Coordinates here are strings, while PileRecord keeps its Latitude and Longitude as
        ''' Nullable(Of Double). Moving a value between the two needs parsing or formatting.
        ''' </summary>
        Private _latitude As String
        Private _longitude As String
        Private _city As String
        Private _province As String
        Private _postalCode As String
        Private _country As String
        Private _phone As String
        Private _fax As String
        Private _email As String
        Private _website As String
        Private _contactName As String
        Private _department As String
        Private _status As String
        Private _notes As String
        ''' <summary>
        ''' Backs ProjectID, a String identifier kept apart from the Integer ProjectNumber. Nothing
        ''' in this class keeps the two consistent.
        ''' </summary>
        Private _projectIdValue As String
        ''' <summary>
        ''' Backs Title. It is independent of Description and Notes; none of these is derived from
        ''' another.
        ''' </summary>
        Private _titleValue As String

        Public Property ProjectNumber() As Integer
            Get
                Return _projectNumber
            End Get
            Set(ByVal Value As Integer)
                _projectNumber = Value
            End Set
        End Property

        Public Property Client() As String
            Get
                Return _client
            End Get
            Set(ByVal Value As String)
                _client = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property

        Public Property Location() As String
            Get
                Return _location
            End Get
            Set(ByVal Value As String)
                _location = Value
            End Set
        End Property

        Public Property Engineer() As String
            Get
                Return _engineer
            End Get
            Set(ByVal Value As String)
                _engineer = Value
            End Set
        End Property

        Public Property ReportDate() As Nullable(Of Date)
            Get
                Return _reportDate
            End Get
            Set(ByVal Value As Nullable(Of Date))
                _reportDate = Value
            End Set
        End Property

        Public Property SiteArea() As Nullable(Of Double)
            Get
                Return _siteArea
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _siteArea = Value
            End Set
        End Property

        Public Property SiteElevation() As Nullable(Of Double)
            Get
                Return _siteElevation
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _siteElevation = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the raw code stored by the setter. It defaults to 0 when never assigned.
        ''' </summary>
        Public Property UnitSystem() As Integer
            Get
                Return _unitSystem
            End Get
            Set(ByVal Value As Integer)
                _unitSystem = Value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal Value As String)
                _address = Value
            End Set
        End Property

        Public Property Latitude() As String
            Get
                Return _latitude
            End Get
            Set(ByVal Value As String)
                _latitude = Value
            End Set
        End Property

        Public Property Longitude() As String
            Get
                Return _longitude
            End Get
            Set(ByVal Value As String)
                _longitude = Value
            End Set
        End Property

        Public Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal Value As String)
                _city = Value
            End Set
        End Property

        Public Property Province() As String
            Get
                Return _province
            End Get
            Set(ByVal Value As String)
                _province = Value
            End Set
        End Property

        Public Property PostalCode() As String
            Get
                Return _postalCode
            End Get
            Set(ByVal Value As String)
                _postalCode = Value
            End Set
        End Property

        Public Property Country() As String
            Get
                Return _country
            End Get
            Set(ByVal Value As String)
                _country = Value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Return _phone
            End Get
            Set(ByVal Value As String)
                _phone = Value
            End Set
        End Property

        Public Property Fax() As String
            Get
                Return _fax
            End Get
            Set(ByVal Value As String)
                _fax = Value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return _email
            End Get
            Set(ByVal Value As String)
                _email = Value
            End Set
        End Property

        Public Property Website() As String
            Get
                Return _website
            End Get
            Set(ByVal Value As String)
                _website = Value
            End Set
        End Property

        Public Property ContactName() As String
            Get
                Return _contactName
            End Get
            Set(ByVal Value As String)
                _contactName = Value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal Value As String)
                _department = Value
            End Set
        End Property

        Public Property Status() As String
            Get
                Return _status
            End Get
            Set(ByVal Value As String)
                _status = Value
            End Set
        End Property

        Public Property Notes() As String
            Get
                Return _notes
            End Get
            Set(ByVal Value As String)
                _notes = Value
            End Set
        End Property

        ''' <summary>
        ''' The property name differs from its field _projectIdValue, so search for both when
        ''' tracing reads and writes.
        ''' </summary>
        Public Property ProjectID() As String
            Get
                Return _projectIdValue
            End Get
            Set(ByVal Value As String)
                _projectIdValue = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _titleValue
            End Get
            Set(ByVal Value As String)
                _titleValue = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One pile's installation record. Every measurement is Nullable(Of Double) or Nullable(Of
    ''' Date), so an unrecorded value stays distinct from zero. Only PileNumber and SectionCount are
    ''' plain Integers defaulting to 0. Values that have no dedicated property go into ExtraData.
    ''' </summary>
    Public Class PileRecord
        Private _pileNumber As Integer
        ''' <summary>
        ''' Not tied to any list of sections in this class; it is a number the caller sets and keeps
        ''' correct.
        ''' </summary>
        Private _sectionCount As Integer
        Private _pileGroup As String
        Private _pileType As String
        Private _material As String
        Private _length As Nullable(Of Double)
        Private _embedment As Nullable(Of Double)
        ''' <summary>
        ''' Diameter and WallThickness are stored independently. No relation between them is
        ''' checked, such as the wall being thinner than half the diameter.
        ''' </summary>
        Private _diameter As Nullable(Of Double)
        Private _wallThickness As Nullable(Of Double)
        ''' <summary>
        ''' Capacity is stored as given; nothing here computes it from the pile's dimensions or from
        ''' load tests.
        ''' </summary>
        Private _capacity As Nullable(Of Double)
        Private _installDate As Nullable(Of Date)
        ''' <summary>
        ''' Numeric coordinates, unlike the string Latitude and Longitude in ProjectInfo2. Both stay
        ''' Nothing until set.
        ''' </summary>
        Private _latitudeValue As Nullable(Of Double)
        Private _longitudeValue As Nullable(Of Double)
        Private _remarks As String
        Private _orientation As String
        Private _rig As String
        Private _crew As String
        Private _hammer As String
        Private _driver As String
        Private _cutoff As String
        Private _tip As String
        Private _bottomCleanOutMethod As String
        Private _castingMethod As String
        Private _volume As Nullable(Of Double)
        Private _inspector As String
        Private _concreteGrade As Nullable(Of Double)
        Private _slump As Nullable(Of Double)
        Private _reinforcement As String
        Private _pressure As Nullable(Of Double)
        Private _rate As Nullable(Of Double)
        ''' <summary>
        ''' Backs the property named Depth5, not a property called Depth. Search for Depth5 when
        ''' tracing where this value is used.
        ''' </summary>
        Private _depth As Nullable(Of Double)
        Private _weight As Nullable(Of Double)
        ''' <summary>
        ''' The constructor creates this dictionary, so it starts empty rather than Nothing. A
        ''' caller can still assign Nothing through the setter, after which Add calls through
        ''' ExtraData would throw.
        ''' </summary>
        Private _extraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Not checked for uniqueness here; two PileRecord objects may carry the same number.
        ''' </summary>
        Public Property PileNumber() As Integer
            Get
                Return _pileNumber
            End Get
            Set(ByVal Value As Integer)
                _pileNumber = Value
            End Set
        End Property

        Public Property SectionCount() As Integer
            Get
                Return _sectionCount
            End Get
            Set(ByVal Value As Integer)
                _sectionCount = Value
            End Set
        End Property

        Public Property PileGroup() As String
            Get
                Return _pileGroup
            End Get
            Set(ByVal Value As String)
                _pileGroup = Value
            End Set
        End Property

        ''' <summary>
        ''' Pile Type
        ''' </summary>
        ''' <returns></returns>
        Public Property PileType() As String
            Get
                Return _pileType
            End Get
            Set(ByVal Value As String)
                _pileType = Value
            End Set
        End Property

        Public Property Material() As String
            Get
                Return _material
            End Get
            Set(ByVal Value As String)
                _material = Value
            End Set
        End Property

        ''' <summary>
        ''' Length of the pile
        ''' </summary>
        ''' <returns></returns>
        Public Property Length() As Nullable(Of Double)
            Get
                Return _length
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _length = Value
            End Set
        End Property

        Public Property Embedment() As Nullable(Of Double)
            Get
                Return _embedment
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _embedment = Value
            End Set
        End Property

        ''' <summary>
        ''' pile diameter
        ''' </summary>
        ''' <returns></returns>
        Public Property Diameter() As Nullable(Of Double)
            Get
                Return _diameter
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _diameter = Value
            End Set
        End Property

        Public Property WallThickness() As Nullable(Of Double)
            Get
                Return _wallThickness
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _wallThickness = Value
            End Set
        End Property

        Public Property Capacity() As Nullable(Of Double)
            Get
                Return _capacity
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _capacity = Value
            End Set
        End Property

        ''' <summary>
        ''' Nullable, so a pile with no recorded installation date reads HasValue = False rather
        ''' than a default date.
        ''' </summary>
        Public Property InstallDate() As Nullable(Of Date)
            Get
                Return _installDate
            End Get
            Set(ByVal Value As Nullable(Of Date))
                _installDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Location of pile Latitude
        ''' </summary>
        ''' <returns></returns>
        Public Property Latitude() As Nullable(Of Double)
            Get
                Return _latitudeValue
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _latitudeValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Location of pile Longitude
        ''' </summary>
        ''' <returns></returns>
        Public Property Longitude() As Nullable(Of Double)
            Get
                Return _longitudeValue
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _longitudeValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Some Comment On Pile 
        ''' </summary>
        ''' <returns></returns>
        Public Property Remarks() As String
            Get
                Return _remarks
            End Get
            Set(ByVal Value As String)
                _remarks = Value
            End Set
        End Property

#Region "OtherLandInfo"
        Public Property Orientation() As String
            Get
                Return _orientation
            End Get
            Set(ByVal Value As String)
                _orientation = Value
            End Set
        End Property

        Public Property Rig() As String
            Get
                Return _rig
            End Get
            Set(ByVal Value As String)
                _rig = Value
            End Set
        End Property

        Public Property Crew() As String
            Get
                Return _crew
            End Get
            Set(ByVal Value As String)
                _crew = Value
            End Set
        End Property

        ''' <summary>
        ''' hammer
        ''' </summary>
        ''' <returns></returns>
        Public Property Hammer() As String
            Get
                Return _hammer
            End Get
            Set(ByVal Value As String)
                _hammer = Value
            End Set
        End Property

        Public Property Driver() As String
            Get
                Return _driver
            End Get
            Set(ByVal Value As String)
                _driver = Value
            End Set
        End Property

        Public Property Cutoff() As String
            Get
                Return _cutoff
            End Get
            Set(ByVal Value As String)
                _cutoff = Value
            End Set
        End Property

        Public Property Tip() As String
            Get
                Return _tip
            End Get
            Set(ByVal Value As String)
                _tip = Value
            End Set
        End Property

        Public Property BottomCleanOutMethod() As String
            Get
                Return _bottomCleanOutMethod
            End Get
            Set(ByVal Value As String)
                _bottomCleanOutMethod = Value
            End Set
        End Property

        Public Property CastingMethod() As String
            Get
                Return _castingMethod
            End Get
            Set(ByVal Value As String)
                _castingMethod = Value
            End Set
        End Property

        ''' <summary>
        ''' Volume and the other concrete values below are plain stored numbers. None is computed
        ''' from Diameter, Length or Depth5.
        ''' </summary>
        Public Property Volume() As Nullable(Of Double)
            Get
                Return _volume
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _volume = Value
            End Set
        End Property

        Public Property Inspector() As String
            Get
                Return _inspector
            End Get
            Set(ByVal Value As String)
                _inspector = Value
            End Set
        End Property

        ''' <summary>
        ''' Held as a nullable number, so any grade must be expressible as a Double to be stored
        ''' here.
        ''' </summary>
        Public Property ConcreteGrade() As Nullable(Of Double)
            Get
                Return _concreteGrade
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _concreteGrade = Value
            End Set
        End Property

        Public Property Slump() As Nullable(Of Double)
            Get
                Return _slump
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _slump = Value
            End Set
        End Property

        Public Property Reinforcement() As String
            Get
                Return _reinforcement
            End Get
            Set(ByVal Value As String)
                _reinforcement = Value
            End Set
        End Property

        Public Property Pressure() As Nullable(Of Double)
            Get
                Return _pressure
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _pressure = Value
            End Set
        End Property

        Public Property Rate() As Nullable(Of Double)
            Get
                Return _rate
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _rate = Value
            End Set
        End Property

        ''' <summary>
        ''' The property name does not match its backing field _depth; both names refer to the same
        ''' value.
        ''' </summary>
        Public Property Depth5() As Nullable(Of Double)
            Get
                Return _depth
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _depth = Value
            End Set
        End Property

        Public Property Weight() As Nullable(Of Double)
            Get
                Return _weight
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _weight = Value
            End Set
        End Property

        ''' <summary>
        ''' Keys use the default String comparer, so they are case-sensitive: "Note" and "note" are
        ''' separate entries. Values are typed Object, so readers must cast them and check their
        ''' type.
        ''' </summary>
        Public Property ExtraData() As Dictionary(Of String, Object)
            Get
                Return _extraData
            End Get
            Set(ByVal Value As Dictionary(Of String, Object))
                _extraData = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the class's only initialisation. Every other member keeps its default of Nothing
        ''' or 0 until a caller sets it.
        ''' </summary>
        Public Sub New()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' One load test on a pile, with its header values and an ordered list of load steps. Header
    ''' values such as MaxLoad and CycleCount are stored as given; they are not derived from or
    ''' checked against Steps.
    ''' </summary>
    Public Class LoadTest
        Private _testNumber As Integer
        Private _cycleCount As Integer
        ''' <summary>
        ''' Nullable, so a test without a recorded date is distinguishable from one carrying a
        ''' default Date.
        ''' </summary>
        Private _testDate As Nullable(Of Date)
        Private _testTypeName As String
        Private _operatorName As String
        Private _maxLoad As Nullable(Of Double)
        Private _holdTime As Nullable(Of Double)
        Private _weather As String
        Private _contractor As String
        ''' <summary>
        ''' Created empty by the constructor and returned live by the Steps property, so additions
        ''' through the property change this test.
        ''' </summary>
        Private _steps As List(Of LoadTestRecord)

        ''' <summary>
        ''' Only Steps is initialised here. Every other member starts as Nothing or 0.
        ''' </summary>
        Public Sub New()
            Steps = New List(Of LoadTestRecord)()
        End Sub

        ''' <summary>
        ''' Not checked for uniqueness; several tests may share a number.
        ''' </summary>
        Public Property TestNumber() As Integer
            Get
                Return _testNumber
            End Get
            Set(ByVal Value As Integer)
                _testNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by the caller and never recomputed. It can disagree with what the recorded steps
        ''' show.
        ''' </summary>
        Public Property CycleCount() As Integer
            Get
                Return _cycleCount
            End Get
            Set(ByVal Value As Integer)
                _cycleCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Date of pile test
        ''' </summary>
        ''' <returns></returns>
        Public Property TestDate() As Nullable(Of Date)
            Get
                Return _testDate
            End Get
            Set(ByVal Value As Nullable(Of Date))
                _testDate = Value
            End Set
        End Property

        Public Property TestType() As String
            Get
                Return _testTypeName
            End Get
            Set(ByVal Value As String)
                _testTypeName = Value
            End Set
        End Property

        ''' <summary>
        ''' The brackets are required because Operator is a Visual Basic keyword. The backing field
        ''' is _operatorName.
        ''' </summary>
        Public Property [Operator]() As String
            Get
                Return _operatorName
            End Get
            Set(ByVal Value As String)
                _operatorName = Value
            End Set
        End Property

        ''' <summary>
        ''' Independent of Steps: it is not the maximum step Load, so the two can differ if either
        ''' is edited alone.
        ''' </summary>
        Public Property MaxLoad() As Nullable(Of Double)
            Get
                Return _maxLoad
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _maxLoad = Value
            End Set
        End Property

        ''' <summary>
        ''' Nullable so an unrecorded hold time is distinct from zero. No unit is enforced here.
        ''' </summary>
        Public Property HoldTime() As Nullable(Of Double)
            Get
                Return _holdTime
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _holdTime = Value
            End Set
        End Property

        ''' <summary>The key of the pile the test was made on, as PileRecord.PileGroup gives it.</summary>
        Public Property ShaftUniqueDiameterID As String

        Public Property Weather() As String
            Get
                Return _weather
            End Get
            Set(ByVal Value As String)
                _weather = Value
            End Set
        End Property

#Region "OtherLandInfo"
        ''' <summary>
        '''  Contractor Name
        ''' </summary>
        ''' <returns></returns>
        Public Property Contractor() As String
            Get
                Return _contractor
            End Get
            Set(ByVal Value As String)
                _contractor = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live list. Step order is the list's insertion order, not an order imposed by
        ''' StepNumber.
        ''' </summary>
        Public Property Steps() As List(Of LoadTestRecord)
            Get
                Return _steps
            End Get
            Set(ByVal Value As List(Of LoadTestRecord))
                _steps = Value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' One reading within a load test. Load and Displacement are plain Doubles, so an unset step
    ''' reads 0 for both rather than "no value". Time is Nullable and can be left empty.
    ''' </summary>
    Public Class LoadTestRecord
        Private _stepNumber As Integer
        Private _load As Double
        Private _displacement As Double
        Private _time As Nullable(Of Double)

        ''' <summary>
        ''' Not checked against the record's position in LoadTest.Steps, nor for duplicates within
        ''' that list.
        ''' </summary>
        Public Property StepNumber() As Integer
            Get
                Return _stepNumber
            End Get
            Set(ByVal Value As Integer)
                _stepNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' A plain Double, so a step that was never given a load reads 0, the same as a step
        ''' recorded at zero load.
        ''' </summary>
        Public Property Load() As Double
            Get
                Return _load
            End Get
            Set(ByVal Value As Double)
                _load = Value
            End Set
        End Property

        Public Property Displacement() As Double
            Get
                Return _displacement
            End Get
            Set(ByVal Value As Double)
                _displacement = Value
            End Set
        End Property

        ''' <summary>
        ''' Only this member of a step may be absent; check HasValue before reading Value.
        ''' </summary>
        Public Property Time() As Nullable(Of Double)
            Get
                Return _time
            End Get
            Set(ByVal Value As Nullable(Of Double))
                _time = Value
            End Set
        End Property
    End Class

    Partial Public Class SoilLayer2
        ''' <summary>
        ''' Soil layer fields. Depth is a plain Double defaulting to 0, while BottomDepth is
        ''' nullable. A layer therefore always has a depth value, but its bottom may be unrecorded.
        ''' </summary>
        Private _layerNumber As Integer
        Private _layerName As String
        Private _depth As Double
        Private _specificGravity As Nullable(Of Double)
        ''' <summary>
        ''' No check here that BottomDepth lies below Depth or that layers do not overlap.
        ''' </summary>
        Private _bottomDepth As Nullable(Of Double)
        Private _plasticLimit As Nullable(Of Double)
        Private _cohesion As Nullable(Of Double)
        Private _density As Nullable(Of Double)
        Private _classification As String
        ''' <summary>
        ''' A plain Integer, so an unset sample count reads 0.
        ''' </summary>
        Private _sampleCount As Integer
    End Class

End Module
