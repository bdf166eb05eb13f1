' Holds an import record for a load-test job and the keyword helpers used to classify its text.
' ImportContext is a flat bag of string, nullable date, Double and Boolean properties, each
' reading and writing one backing field, plus three child lists of DataPoint, Layer2 and SptSample
' rows created empty by the constructor. The three row classes are plain containers of integer,
' double and string values with no checks between them. KeywordMatcher adds integer category codes
' and shared keyword tables, and its regex helpers escape a keyword, match it case-insensitively,
' and report either whether any keyword occurs or where the last occurrence starts.
Imports System.Text.RegularExpressions

Partial Friend Module LoadTestHelpers

    Partial Public Class ImportContext

        ''' <summary>
        ''' The value is stored in _lotCode, so any code in this class that reads _lotCode sees
        ''' whatever was assigned here. Neither accessor validates anything, so Nothing or an empty
        ''' string is stored as given.
        ''' </summary>
        Public Property ReportTitle As String
            Get
                Return _lotCode
            End Get
            Set(value As String)
                _lotCode = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes _clientName directly, so the value comes back unchanged, including
        ''' Nothing.
        ''' </summary>
        Public Property ClientName2 As String
            Get
                Return _clientName
            End Get
            Set(value As String)
                _clientName = value
            End Set
        End Property

        ''' <summary>
        ''' SiteAddress2 is backed by _crew, so assigning it also changes whatever code elsewhere in
        ''' the class reads from _crew.
        ''' </summary>
        Public Property SiteAddress2 As String
            Get
                Return _crew
            End Get
            Set(value As String)
                _crew = value
            End Set
        End Property

        ''' <summary>
        ''' SiteCode shares storage with _plantName; the two cannot hold different values.
        ''' </summary>
        Public Property SiteCode As String
            Get
                Return _plantName
            End Get
            Set(value As String)
                _plantName = value
            End Set
        End Property

        Public Property Location As String
            Get
                Return _equipment
            End Get
            Set(value As String)
                _equipment = value
            End Set
        End Property

        Public Property Engineer2 As String
            Get
                Return _engineer
            End Get
            Set(value As String)
                _engineer = value
            End Set
        End Property

        Public Property Contractor2 As String
            Get
                Return _contractor
            End Get
            Set(value As String)
                _contractor = value
            End Set
        End Property

        ''' <summary>
        ''' Status2 reads and writes _casingType, so a status string and that field are one value.
        ''' </summary>
        Public Property Status2 As String
            Get
                Return _casingType
            End Get
            Set(value As String)
                _casingType = value
            End Set
        End Property

        ''' <summary>
        ''' A Boolean backing field starts as False, so IsApproved reports False until something
        ''' sets it.
        ''' </summary>
        Public Property IsApproved As Boolean
            Get
                Return _isApproved
            End Get
            Set(value As Boolean)
                _isApproved = value
            End Set
        End Property

        ''' <summary>
        ''' Remarks is stored in _groutType; there is no length limit or trimming on the way in.
        ''' </summary>
        Public Property Remarks As String
            Get
                Return _groutType
            End Get
            Set(value As String)
                _groutType = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable date: it is Nothing until assigned, so callers must test HasValue before
        ''' reading Value, or that read throws InvalidOperationException.
        ''' </summary>
        Public Property CreatedDate As Date?
            Get
                Return _createdDate
            End Get
            Set(value As Date?)
                _createdDate = value
            End Set
        End Property

        Public Property CreatedBy As String
            Get
                Return _createdBy
            End Get
            Set(value As String)
                _createdBy = value
            End Set
        End Property

        Public Property ModifiedDate As Date?
            Get
                Return _modifiedDate
            End Get
            Set(value As Date?)
                _modifiedDate = value
            End Set
        End Property

        Public Property ModifiedBy As String
            Get
                Return _modifiedBy
            End Get
            Set(value As String)
                _modifiedBy = value
            End Set
        End Property

        ''' <summary>
        ''' SubmittedDate is backed by _cureDate, and like the other dates it can be Nothing.
        ''' </summary>
        Public Property SubmittedDate As Date?
            Get
                Return _cureDate
            End Get
            Set(value As Date?)
                _cureDate = value
            End Set
        End Property

        ''' <summary>
        ''' SubmittedBy is backed by _cureMethod, so the submitter text and that field are the same
        ''' storage.
        ''' </summary>
        Public Property SubmittedBy As String
            Get
                Return _cureMethod
            End Get
            Set(value As String)
                _cureMethod = value
            End Set
        End Property

        Public Property ApprovedDate As Date?
            Get
                Return _approvedDate
            End Get
            Set(value As Date?)
                _approvedDate = value
            End Set
        End Property

        ''' <summary>
        ''' ApprovedBy uses _approvedBy, which is a different field from the _approvedBy2 used by
        ''' Tag, so the two values are independent.
        ''' </summary>
        Public Property ApprovedBy As String
            Get
                Return _approvedBy
            End Get
            Set(value As String)
                _approvedBy = value
            End Set
        End Property

        Public Property ReviewDate As Date?
            Get
                Return _reviewDate
            End Get
            Set(value As Date?)
                _reviewDate = value
            End Set
        End Property

        Public Property ReviewedBy As String
            Get
                Return _reviewedBy
            End Get
            Set(value As String)
                _reviewedBy = value
            End Set
        End Property

        Public Property IssueDate As Date?
            Get
                Return _issueDate
            End Get
            Set(value As Date?)
                _issueDate = value
            End Set
        End Property

        Public Property IssuedBy As String
            Get
                Return _issuedBy
            End Get
            Set(value As String)
                _issuedBy = value
            End Set
        End Property

        Public Property ClosedDate As Date?
            Get
                Return _closedDate
            End Get
            Set(value As Date?)
                _closedDate = value
            End Set
        End Property

        Public Property ClosedBy As String
            Get
                Return _closedBy
            End Get
            Set(value As String)
                _closedBy = value
            End Set
        End Property

        ''' <summary>
        ''' Notes2 is backed by _checkedBy; clearing the notes clears that field too.
        ''' </summary>
        Public Property Notes2 As String
            Get
                Return _checkedBy
            End Get
            Set(value As String)
                _checkedBy = value
            End Set
        End Property

        ''' <summary>
        ''' Tag writes _approvedBy2, not _approvedBy, so setting Tag leaves ApprovedBy unchanged.
        ''' </summary>
        Public Property Tag As String
            Get
                Return _approvedBy2
            End Get
            Set(value As String)
                _approvedBy2 = value
            End Set
        End Property

        Public Property Code As String
            Get
                Return _code
            End Get
            Set(value As String)
                _code = value
            End Set
        End Property

        ''' <summary>
        ''' Reference2 is backed by _formatVersion, so the reference text is what that field holds.
        ''' </summary>
        Public Property Reference2 As String
            Get
                Return _formatVersion
            End Get
            Set(value As String)
                _formatVersion = value
            End Set
        End Property

        ''' <summary>
        ''' No range check is made, so negative values, NaN or infinities are stored as given; the
        ''' Double default is 0 until set.
        ''' </summary>
        Public Property SiteArea As Double
            Get
                Return _siteArea
            End Get
            Set(value As Double)
                _siteArea = value
            End Set
        End Property

        Public Property Unit2 As String
            Get
                Return _soilClass
            End Get
            Set(value As String)
                _soilClass = value
            End Set
        End Property

        Public Property Grade2 As String
            Get
                Return _grade
            End Get
            Set(value As String)
                _grade = value
            End Set
        End Property

        Public Property Category2 As String
            Get
                Return _category2
            End Get
            Set(value As String)
                _category2 = value
            End Set
        End Property

        ''' <summary>
        ''' IsActive reads and writes _hasCasing, so the active flag and that field are one value.
        ''' </summary>
        Public Property IsActive As Boolean
            Get
                Return _hasCasing
            End Get
            Set(value As Boolean)
                _hasCasing = value
            End Set
        End Property

        Public Property Comment As String
            Get
                Return _comment
            End Get
            Set(value As String)
                _comment = value
            End Set
        End Property

        ''' <summary>
        ''' Version is stored as free text in _accessRoute; nothing parses or compares it here.
        ''' </summary>
        Public Property Version As String
            Get
                Return _accessRoute
            End Get
            Set(value As String)
                _accessRoute = value
            End Set
        End Property

        ''' <summary>
        ''' IsLocked only stores a flag; no setter in this class checks it, so a locked context can
        ''' still have every property changed.
        ''' </summary>
        Public Property IsLocked As Boolean
            Get
                Return _isLocked
            End Get
            Set(value As Boolean)
                _isLocked = value
            End Set
        End Property

        Public Property IsDraft As Boolean
            Get
                Return _isDraft
            End Get
            Set(value As Boolean)
                _isDraft = value
            End Set
        End Property

        ''' <summary>
        ''' IsArchived uses _isArchived, separate from the _isArchived2 behind IsTest.
        ''' </summary>
        Public Property IsArchived As Boolean
            Get
                Return _isArchived
            End Get
            Set(value As Boolean)
                _isArchived = value
            End Set
        End Property

        ''' <summary>
        ''' Owner2 is backed by _clusterName.
        ''' </summary>
        Public Property Owner2 As String
            Get
                Return _clusterName
            End Get
            Set(value As String)
                _clusterName = value
            End Set
        End Property

        ''' <summary>
        ''' Region reads and writes _bearingStratum.
        ''' </summary>
        Public Property Region As String
            Get
                Return _bearingStratum
            End Get
            Set(value As String)
                _bearingStratum = value
            End Set
        End Property

        Public Property District As String
            Get
                Return _district
            End Get
            Set(value As String)
                _district = value
            End Set
        End Property

        Public Property Province As String
            Get
                Return _province
            End Get
            Set(value As String)
                _province = value
            End Set
        End Property

        Public Property Country As String
            Get
                Return _country
            End Get
            Set(value As String)
                _country = value
            End Set
        End Property

        Public Property PostCode As String
            Get
                Return _postCode
            End Get
            Set(value As String)
                _postCode = value
            End Set
        End Property

        ''' <summary>
        ''' Phone is stored in _crewLead, as free text with no format check.
        ''' </summary>
        Public Property Phone As String
            Get
                Return _crewLead
            End Get
            Set(value As String)
                _crewLead = value
            End Set
        End Property

        Public Property Email As String
            Get
                Return _email
            End Get
            Set(value As String)
                _email = value
            End Set
        End Property

        ''' <summary>
        ''' Fax is backed by _ambientTemp and kept as a string, so no numeric conversion happens
        ''' here.
        ''' </summary>
        Public Property Fax As String
            Get
                Return _ambientTemp
            End Get
            Set(value As String)
                _ambientTemp = value
            End Set
        End Property

        ''' <summary>
        ''' IsVerified shares _isRedesigned, so setting one flag sets the other.
        ''' </summary>
        Public Property IsVerified As Boolean
            Get
                Return _isRedesigned
            End Get
            Set(value As Boolean)
                _isRedesigned = value
            End Set
        End Property

        Public Property Colour As String
            Get
                Return _colour
            End Get
            Set(value As String)
                _colour = value
            End Set
        End Property

        ''' <summary>
        ''' IsPublic uses _isApproved2, which is independent of _isApproved behind IsApproved; the
        ''' two flags can disagree.
        ''' </summary>
        Public Property IsPublic As Boolean
            Get
                Return _isApproved2
            End Get
            Set(value As Boolean)
                _isApproved2 = value
            End Set
        End Property

        ''' <summary>
        ''' IsTest uses _isArchived2, which is independent of IsArchived.
        ''' </summary>
        Public Property IsTest As Boolean
            Get
                Return _isArchived2
            End Get
            Set(value As Boolean)
                _isArchived2 = value
            End Set
        End Property

        Public Property IsExported As Boolean
            Get
                Return _isExported
            End Get
            Set(value As Boolean)
                _isExported = value
            End Set
        End Property

        ''' <summary>
        ''' Label2 is backed by _exportPath and Subtitle by _importPath; neither checks that the
        ''' text is a valid path.
        ''' </summary>
        Public Property Label2 As String
            Get
                Return _exportPath
            End Get
            Set(value As String)
                _exportPath = value
            End Set
        End Property

        Public Property Subtitle As String
            Get
                Return _importPath
            End Get
            Set(value As String)
                _importPath = value
            End Set
        End Property

        Public Property Footer As String
            Get
                Return _footer
            End Get
            Set(value As String)
                _footer = value
            End Set
        End Property

        Public Property Header As String
            Get
                Return _header
            End Get
            Set(value As String)
                _header = value
            End Set
        End Property

        ''' <summary>
        ''' Prefix is stored in _machineName and Suffix in _hostName; both take any string,
        ''' including Nothing.
        ''' </summary>
        Public Property Prefix As String
            Get
                Return _machineName
            End Get
            Set(value As String)
                _machineName = value
            End Set
        End Property

        Public Property Suffix As String
            Get
                Return _hostName
            End Get
            Set(value As String)
                _hostName = value
            End Set
        End Property

        ''' <summary>
        ''' The setter replaces the list reference rather than copying its items, so a caller
        ''' holding the previous list no longer sees its changes reflected here, and assigning
        ''' Nothing leaves Samples null.
        ''' </summary>
        Public Property Samples As List(Of DataPoint)
            Get
                Return _samples
            End Get
            Set(value As List(Of DataPoint))
                _samples = value
            End Set
        End Property

        ''' <summary>
        ''' Same replace-by-reference rule as Samples: assigning a list shares that instance with
        ''' the caller.
        ''' </summary>
        Public Property Layers As List(Of Layer2)
            Get
                Return _layers
            End Get
            Set(value As List(Of Layer2))
                _layers = value
            End Set
        End Property

        Public Property Intervals As List(Of SptSample)
            Get
                Return _intervals
            End Get
            Set(value As List(Of SptSample))
                _intervals = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the three child lists so a fresh context can take Add calls at once without a
        ''' null check; only a later setter call can make them Nothing again.
        ''' </summary>
        Public Sub New()
            Samples = New List(Of DataPoint)()
            Layers = New List(Of Layer2)()
            Intervals = New List(Of SptSample)()
        End Sub
    End Class

    ''' <summary>
    ''' One sample row holding an identifier, a sequence number and a depth range.
    ''' </summary>
    Public Class DataPoint
        Private _sampleId As Integer
        Private _sampleNumber As Integer
        ''' <summary>
        ''' Top and bottom depths are independent Doubles; nothing enforces TopDepth &lt;=
        ''' BottomDepth, so an inverted range is kept as given.
        ''' </summary>
        Private _topDepth As Double
        Private _bottomDepth As Double

        ''' <summary>
        ''' ID and SampleNumber are separate integers; nothing keeps them equal or unique within a
        ''' Samples list.
        ''' </summary>
        Public Property ID As Integer
            Get
                Return _sampleId
            End Get
            Set(value As Integer)
                _sampleId = value
            End Set
        End Property

        Public Property SampleNumber As Integer
            Get
                Return _sampleNumber
            End Get
            Set(value As Integer)
                _sampleNumber = value
            End Set
        End Property

        Public Property TopDepth As Double
            Get
                Return _topDepth
            End Get
            Set(value As Double)
                _topDepth = value
            End Set
        End Property

        Public Property BottomDepth As Double
            Get
                Return _bottomDepth
            End Get
            Set(value As Double)
                _bottomDepth = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One soil layer row: an index, an integer soil code, a thickness and descriptive text fields.
    ''' </summary>
    Public Class Layer2
        Private _layerId As Integer
        Private _layerIndex As Integer
        ''' <summary>
        ''' Stored as a plain Integer, so any value is accepted, including ones outside the
        ''' KeywordMatcher codes 0 to 6 or the -1 Unknown code.
        ''' </summary>
        Private _soilLayerCode As Integer
        Private _soilName As String
        Private _thickness As Double
        Private _texture As String
        Private _moisture As String
        Private _consistency As String

        Public Property ID As Integer
            Get
                Return _layerId
            End Get
            Set(value As Integer)
                _layerId = value
            End Set
        End Property

        Public Property LayerIndex As Integer
            Get
                Return _layerIndex
            End Get
            Set(value As Integer)
                _layerIndex = value
            End Set
        End Property

        Public Property SoilLayer As Integer
            Get
                Return _soilLayerCode
            End Get
            Set(value As Integer)
                _soilLayerCode = value
            End Set
        End Property

        Public Property SoilName As String
            Get
                Return _soilName
            End Get
            Set(value As String)
                _soilName = value
            End Set
        End Property

        ''' <summary>
        ''' Thickness has no sign or range check; zero or negative values are stored unchanged.
        ''' </summary>
        Public Property Thickness As Double
            Get
                Return _thickness
            End Get
            Set(value As Double)
                _thickness = value
            End Set
        End Property

        Public Property Texture As String
            Get
                Return _texture
            End Get
            Set(value As String)
                _texture = value
            End Set
        End Property

        Public Property Moisture As String
            Get
                Return _moisture
            End Get
            Set(value As String)
                _moisture = value
            End Set
        End Property

        Public Property Consistency As String
            Get
                Return _consistency
            End Get
            Set(value As String)
                _consistency = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One interval row with an index, a text code, an integer soil code, a depth and a
    ''' permeability value.
    ''' </summary>
    Public Class SptSample
        Private _intervalId As Integer
        Private _intervalIndex As Integer
        Private _intervalCode As String
        ''' <summary>
        ''' Like Layer2.SoilLayer, this integer code is not validated against any list of allowed
        ''' codes.
        ''' </summary>
        Private _soilLayerCode As Integer
        Private _description As String
        Private _depth As Double
        Private _permeability As Double

        Public Property ID As Integer
            Get
                Return _intervalId
            End Get
            Set(value As Integer)
                _intervalId = value
            End Set
        End Property

        Public Property IntervalIndex As Integer
            Get
                Return _intervalIndex
            End Get
            Set(value As Integer)
                _intervalIndex = value
            End Set
        End Property

        Public Property IntervalCode As String
            Get
                Return _intervalCode
            End Get
            Set(value As String)
                _intervalCode = value
            End Set
        End Property

        Public Property SoilLayer As Integer
            Get
                Return _soilLayerCode
            End Get
            Set(value As Integer)
                _soilLayerCode = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = value
            End Set
        End Property

        ''' <summary>
        ''' Depth and Permeability are Doubles that start at 0, so an unset value cannot be told
        ''' apart from a real zero.
        ''' </summary>
        Public Property Depth As Double
            Get
                Return _depth
            End Get
            Set(value As Double)
                _depth = value
            End Set
        End Property

        Public Property Permeability As Double
            Get
                Return _permeability
            End Get
            Set(value As Double)
                _permeability = value
            End Set
        End Property
    End Class

    Partial Public Class KeywordMatcher
        ''' <summary>
        ''' Shared ReadOnly fields are built once per type and shared by every caller; ReadOnly
        ''' fixes the array reference but not its elements.
        ''' </summary>
        Private Shared ReadOnly _primarySoilKeywords As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
        Private Shared ReadOnly PrimaryNames As String = ""
        Private Shared ReadOnly SecondaryNames As String = ""
        Private Shared ReadOnly FillNames As String = ""
        Private Shared ReadOnly _gravelKeyword As String = ""
        Private Shared ReadOnly OrganicNames As String = ""
        Private Shared ReadOnly WeatheringNames As String = ""
        Private Shared ReadOnly RockNames As String = ""
        ''' <summary>
        ''' These per-category arrays are meant for ContainsAnyKeyword, which stops at the first
        ''' entry that matches.
        ''' </summary>
        Private Shared ReadOnly SoilNameKeywords As String() = {"", ""}
        Private Shared ReadOnly ConsistencyNames As String() = {"", ""}
        Private Shared ReadOnly VerySoftKeywords As String() = {"", ""}
        Private Shared ReadOnly SoftKeywords As String() = {"", ""}
        Private Shared ReadOnly FirmKeywords As String() = {"", ""}
        Private Shared ReadOnly StiffKeywords As String() = {"", "", "", ""}
        Private Shared ReadOnly VeryStiffKeywords As String() = {"", "", ""}
        Private Shared ReadOnly HardKeywords As String() = {"", "", ""}
        Private Shared ReadOnly _fillKeywords As String() = {"", ""}
        Private Shared ReadOnly _organicKeywords As String() = {"", "", "", ""}
        Private Shared ReadOnly MinorComponentMarkers As String() = {"", "", "", "", "", "", ""}

        ''' <summary>
        ''' Category codes run from 0 to 6 with no gaps, so a code can be used directly as a
        ''' zero-based index into a seven-slot table.
        ''' </summary>
        Public Const Sand As Integer = 0
        Public Const Silt As Integer = 1
        Public Const Clay As Integer = 2
        Public Const Gravel As Integer = 3
        Public Const Peat As Integer = 4
        Public Const Loam As Integer = 5
        Public Const Chalk As Integer = 6
        ''' <summary>
        ''' Unknown is -1, outside the 0 to 6 range, so it can never be mistaken for a real
        ''' category.
        ''' </summary>
        Public Const Unknown As Integer = -1

        ''' <summary>
        ''' Tests whether keyword occurs in text, ignoring case; text and keyword must not be
        ''' Nothing, because Regex.Escape and Regex.IsMatch both throw ArgumentNullException on a
        ''' null argument.
        ''' </summary>
        Private Shared Function ContainsKeyword(ByVal text As String, ByVal keyword As String) As Boolean
            ' Escaping makes characters such as ".", "(" or "+" in the keyword match literally
            ' instead of acting as regex operators.
            Dim pattern As String = "" & Regex.Escape(keyword) & ""
            ' A new pattern is built on every call; Regex caches recently used patterns for its
            ' shared methods, so repeated keywords do not always recompile.
            Return Regex.IsMatch(text, pattern, RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Returns True as soon as one keyword matches, so keyword order changes only how early the
        ''' loop stops, not the result; an empty array returns False.
        ''' </summary>
        Private Shared Function ContainsAnyKeyword(ByVal text As String, ByVal keywords As String()) As Boolean
            ' A Nothing entry in keywords reaches Regex.Escape and throws, so every array passed
            ' here needs non-null elements.
            For Each keyword As String In keywords
                If ContainsKeyword(text, keyword) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the zero-based character offset of the last case-insensitive match of keyword in
        ''' text, or -1 when there is none.
        ''' </summary>
        Private Shared Function GetLastKeywordPosition(ByVal text As String, ByVal keyword As String) As Integer
            Dim pattern As String = "" & Regex.Escape(keyword) & ""
            ' Matches are found left to right without overlap, and reading Count forces the whole
            ' text to be scanned.
            Dim matches As MatchCollection = Regex.Matches(text, pattern, RegexOptions.IgnoreCase)
            If matches.Count > 0 Then
                ' With matches at offsets 4 and 19, Count is 2 and matches(1).Index gives 19; -1
                ' cannot clash because any real offset is at least 0.
                Return matches(matches.Count - 1).Index
            Else
                Return -1
            End If
        End Function
    End Class

End Module
