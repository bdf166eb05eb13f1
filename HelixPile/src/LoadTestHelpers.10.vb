' Turns fixed pipe dimensions into monotube sections for a project model and carries the project
' record class ImportContext. CreateMonotubeSections checks the dimensions against fixed bands,
' scales them by 25.4 and calls CreateSingleMonotubeSection once or twice. Each of those calls
' builds a steel pipe section and asks SetMonotubeConcreteMaterial for a concrete index, which
' either reuses an entry of SD.Concrete or writes one. The ByRef SD model and the ByRef index
' counter are the shared state threaded through all three functions, so materials and counter
' changes accumulate across calls. AddConcreteSectionsToSections then wraps the finished sections
' and appends them to a general object list, so it runs after the sections are created.
Partial Friend Module LoadTestHelpers

#Region "Pile Designer"
    Partial Public Class ImportContext
        ''' <summary>
        ''' Backing store for the properties below; each property reads and writes one field with no
        ''' validation or change notification, and several properties use a field whose name differs
        ''' from their own, as noted at each one.
        ''' </summary>
        Private _id As Integer
        Private _projectName As String
        Private _projectNumber As String
        Private _contractor2 As String
        Private _clientName2 As String
        Private _siteAddress As String
        Private _engineer2 As String
        Private _checker As String
        Private _section As String
        Private _drawingNumber As String
        Private _revisionNote As String
        ''' <summary>
        ''' Dates are Nullable(Of Date), so an absent value is Nothing, while numeric fields such as
        ''' _length default to 0 and cannot mark absence.
        ''' </summary>
        Private _startDate As System.Nullable(Of Date)
        Private _endDate As System.Nullable(Of Date)
        Private _pileType As String
        Private _installDate As System.Nullable(Of Date)
        Private _position As String
        Private _orientation As String
        Private _foundation As String
        Private _length As Double
        Private _material As String
        Private _grade2 As String
        Private _thickness As Double
        Private _pileCount As Integer
        Private _status As String
        Private _notes As String
        Private _depth As Double
        Private _method As String
        Private _capacity As Double
        Private _rows As Integer
        Private _easting As Double
        Private _northing As Double
        Private _zone As String
        Private _unit As String
        Private _sequence As Integer
        Private _tag As String
        Private _category As String
        Private _owner As String
        Private _supplier As String
        Private _weight As String
        Private _finish As String
        Private _coating As String
        Private _standard As String
        Private _reference As String
        Private _batch As String
        Private _heat As String
        Private _inspector As String
        Private _comments As String
        Private _keywords As String
        Private _revision As String
        Private _approval As String
        Private _symbol As String
        Private _label As String
        Private _mark As String
        Private _tolerance As String
        Private _lotCode As String
        Private _clientName As String
        Private _crew As String
        Private _plantName As String
        Private _equipment As String
        Private _engineer As String
        Private _contractor As String
        Private _casingType As String
        Private _isApproved As Boolean
        Private _groutType As String
        Private _createdDate As System.Nullable(Of Date)
        Private _createdBy As String
        Private _modifiedDate As System.Nullable(Of Date)
        Private _modifiedBy As String
        Private _cureDate As System.Nullable(Of Date)
        Private _cureMethod As String
        Private _approvedDate As System.Nullable(Of Date)
        Private _approvedBy As String
        Private _reviewDate As System.Nullable(Of Date)
        Private _reviewedBy As String
        Private _issueDate As System.Nullable(Of Date)
        Private _issuedBy As String
        Private _closedDate As System.Nullable(Of Date)
        Private _closedBy As String
        Private _checkedBy As String
        Private _approvedBy2 As String
        Private _code As String
        Private _formatVersion As String
        Private _siteArea As Double
        Private _soilClass As String
        Private _grade As String
        Private _category2 As String
        Private _hasCasing As Boolean
        Private _comment As String
        Private _accessRoute As String
        Private _isLocked As Boolean
        Private _isDraft As Boolean
        Private _isArchived As Boolean
        Private _clusterName As String
        Private _bearingStratum As String
        Private _district As String
        Private _province As String
        Private _country As String
        Private _postCode As String
        Private _crewLead As String
        Private _email As String
        Private _ambientTemp As String
        Private _isRedesigned As Boolean
        Private _colour As String
        Private _isApproved2 As Boolean
        Private _isArchived2 As Boolean
        Private _isExported As Boolean
        Private _exportPath As String
        Private _importPath As String
        Private _footer As String
        Private _header As String
        Private _machineName As String
        Private _hostName As String
        ''' <summary>
        ''' The three lists are declared without initializers, so they stay Nothing until something
        ''' assigns them.
        ''' </summary>
        Private _samples As List(Of DataPoint)
        Private _layers As List(Of Layer2)
        Private _intervals As List(Of SptSample)

        Public Property ID As Integer
            Get
                Return _id
            End Get
            Set(value As Integer)
                _id = value
            End Set
        End Property

        Public Property ProjectName As String
            Get
                Return _projectName
            End Get
            Set(value As String)
                _projectName = value
            End Set
        End Property

        Public Property ProjectNumber As String
            Get
                Return _projectNumber
            End Get
            Set(value As String)
                _projectNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Contractor reads and writes _contractor2, not _contractor; the two fields hold separate
        ''' values, so setting this property leaves _contractor as it was.
        ''' </summary>
        Public Property Contractor As String
            Get
                Return _contractor2
            End Get
            Set(value As String)
                _contractor2 = value
            End Set
        End Property

        ''' <summary>
        ''' ClientName is backed by _clientName2, kept apart from the _clientName field.
        ''' </summary>
        Public Property ClientName As String
            Get
                Return _clientName2
            End Get
            Set(value As String)
                _clientName2 = value
            End Set
        End Property

        Public Property SiteAddress As String
            Get
                Return _siteAddress
            End Get
            Set(value As String)
                _siteAddress = value
            End Set
        End Property

        ''' <summary>
        ''' Engineer is backed by _engineer2, kept apart from the _engineer field.
        ''' </summary>
        Public Property Engineer As String
            Get
                Return _engineer2
            End Get
            Set(value As String)
                _engineer2 = value
            End Set
        End Property

        Public Property Checker As String
            Get
                Return _checker
            End Get
            Set(value As String)
                _checker = value
            End Set
        End Property

        Public Property Section As String
            Get
                Return _section
            End Get
            Set(value As String)
                _section = value
            End Set
        End Property

        Public Property DrawingNumber As String
            Get
                Return _drawingNumber
            End Get
            Set(value As String)
                _drawingNumber = value
            End Set
        End Property

        Public Property RevisionNote As String
            Get
                Return _revisionNote
            End Get
            Set(value As String)
                _revisionNote = value
            End Set
        End Property

        Public Property StartDate As System.Nullable(Of Date)
            Get
                Return _startDate
            End Get
            Set(value As System.Nullable(Of Date))
                _startDate = value
            End Set
        End Property

        Public Property EndDate As System.Nullable(Of Date)
            Get
                Return _endDate
            End Get
            Set(value As System.Nullable(Of Date))
                _endDate = value
            End Set
        End Property

        Public Property PileType As String
            Get
                Return _pileType
            End Get
            Set(value As String)
                _pileType = value
            End Set
        End Property

        Public Property InstallDate As System.Nullable(Of Date)
            Get
                Return _installDate
            End Get
            Set(value As System.Nullable(Of Date))
                _installDate = value
            End Set
        End Property

        Public Property Position As String
            Get
                Return _position
            End Get
            Set(value As String)
                _position = value
            End Set
        End Property

        Public Property Orientation As String
            Get
                Return _orientation
            End Get
            Set(value As String)
                _orientation = value
            End Set
        End Property

        Public Property Foundation As String
            Get
                Return _foundation
            End Get
            Set(value As String)
                _foundation = value
            End Set
        End Property

        Public Property Length As Double
            Get
                Return _length
            End Get
            Set(value As Double)
                _length = value
            End Set
        End Property

        Public Property Material As String
            Get
                Return _material
            End Get
            Set(value As String)
                _material = value
            End Set
        End Property

        ''' <summary>
        ''' Grade is backed by _grade2, so the separate _grade field is not touched by this
        ''' property.
        ''' </summary>
        Public Property Grade As String
            Get
                Return _grade2
            End Get
            Set(value As String)
                _grade2 = value
            End Set
        End Property

        ''' <summary>
        ''' Thickness2 stores into _thickness.
        ''' </summary>
        Public Property Thickness2 As Double
            Get
                Return _thickness
            End Get
            Set(value As Double)
                _thickness = value
            End Set
        End Property

        Public Property PileCount As Integer
            Get
                Return _pileCount
            End Get
            Set(value As Integer)
                _pileCount = value
            End Set
        End Property

        Public Property Status As String
            Get
                Return _status
            End Get
            Set(value As String)
                _status = value
            End Set
        End Property

        Public Property Notes As String
            Get
                Return _notes
            End Get
            Set(value As String)
                _notes = value
            End Set
        End Property

        ''' <summary>
        ''' Depth6 stores into _depth.
        ''' </summary>
        Public Property Depth6 As Double
            Get
                Return _depth
            End Get
            Set(value As Double)
                _depth = value
            End Set
        End Property

        Public Property Method As String
            Get
                Return _method
            End Get
            Set(value As String)
                _method = value
            End Set
        End Property

        Public Property Capacity As Double
            Get
                Return _capacity
            End Get
            Set(value As Double)
                _capacity = value
            End Set
        End Property

        Public Property Rows As Integer
            Get
                Return _rows
            End Get
            Set(value As Integer)
                _rows = value
            End Set
        End Property

        Public Property Easting As Double
            Get
                Return _easting
            End Get
            Set(value As Double)
                _easting = value
            End Set
        End Property

        Public Property Northing As Double
            Get
                Return _northing
            End Get
            Set(value As Double)
                _northing = value
            End Set
        End Property

        Public Property Zone As String
            Get
                Return _zone
            End Get
            Set(value As String)
                _zone = value
            End Set
        End Property

        Public Property Unit As String
            Get
                Return _unit
            End Get
            Set(value As String)
                _unit = value
            End Set
        End Property

        Public Property Sequence As Integer
            Get
                Return _sequence
            End Get
            Set(value As Integer)
                _sequence = value
            End Set
        End Property

        ''' <summary>
        ''' SectionCalculator stores into the _tag field, so reading it returns whatever was last
        ''' set here.
        ''' </summary>
        Public Property SectionCalculator As String
            Get
                Return _tag
            End Get
            Set(value As String)
                _tag = value
            End Set
        End Property

        Public Property Category As String
            Get
                Return _category
            End Get
            Set(value As String)
                _category = value
            End Set
        End Property

        Public Property Owner As String
            Get
                Return _owner
            End Get
            Set(value As String)
                _owner = value
            End Set
        End Property

        Public Property Supplier As String
            Get
                Return _supplier
            End Get
            Set(value As String)
                _supplier = value
            End Set
        End Property

        Public Property Weight As String
            Get
                Return _weight
            End Get
            Set(value As String)
                _weight = value
            End Set
        End Property

        Public Property Finish As String
            Get
                Return _finish
            End Get
            Set(value As String)
                _finish = value
            End Set
        End Property

        Public Property Coating As String
            Get
                Return _coating
            End Get
            Set(value As String)
                _coating = value
            End Set
        End Property

        ''' <summary>
        ''' Standard2 stores into _standard.
        ''' </summary>
        Public Property Standard2 As String
            Get
                Return _standard
            End Get
            Set(value As String)
                _standard = value
            End Set
        End Property

        Public Property Reference As String
            Get
                Return _reference
            End Get
            Set(value As String)
                _reference = value
            End Set
        End Property

        Public Property Batch As String
            Get
                Return _batch
            End Get
            Set(value As String)
                _batch = value
            End Set
        End Property

        Public Property Heat As String
            Get
                Return _heat
            End Get
            Set(value As String)
                _heat = value
            End Set
        End Property

        Public Property Inspector As String
            Get
                Return _inspector
            End Get
            Set(value As String)
                _inspector = value
            End Set
        End Property

        Public Property Comments As String
            Get
                Return _comments
            End Get
            Set(value As String)
                _comments = value
            End Set
        End Property

        Public Property Keywords As String
            Get
                Return _keywords
            End Get
            Set(value As String)
                _keywords = value
            End Set
        End Property

        Public Property Revision As String
            Get
                Return _revision
            End Get
            Set(value As String)
                _revision = value
            End Set
        End Property

        Public Property Approval As String
            Get
                Return _approval
            End Get
            Set(value As String)
                _approval = value
            End Set
        End Property

        Public Property Symbol As String
            Get
                Return _symbol
            End Get
            Set(value As String)
                _symbol = value
            End Set
        End Property

        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = value
            End Set
        End Property

        Public Property Mark As String
            Get
                Return _mark
            End Get
            Set(value As String)
                _mark = value
            End Set
        End Property

        Public Property Tolerance As String
            Get
                Return _tolerance
            End Get
            Set(value As String)
                _tolerance = value
            End Set
        End Property

    End Class
#End Region

    ''' <summary>
    ''' Builds the monotube sections and returns them in a list of zero, one or two entries,
    ''' dropping any Nothing result from CreateSingleMonotubeSection. index_Monotubesection and SD
    ''' are passed ByRef down to SetMonotubeConcreteMaterial, which can advance the index and grow
    ''' SD.Concrete, so the caller sees both changes after this returns.
    ''' </summary>
    Private Function CreateMonotubeSections(ByVal TS As ImportContext, ByVal ID As Integer, ByRef index_Monotubesection As Integer, ByRef SD As CountryLookup.ProjectModel) As List(Of SectionModule.ConcreteSection)
        Dim monotubesecs As List(Of SectionModule.ConcreteSection) = New List(Of SectionModule.ConcreteSection)

        Try

            ' These starting values are treated as inches, since they are multiplied by 25.4
            ' below; with 52, 44.5 and 5.0 none of the band checks that follow changes anything.
            Dim dia1 As Double = 52
            Dim dia2 As Double = 44.5
            Dim tp As Double = 5.0
            ' externalcoats and devmonotube feed the two-section test below; with 0 and False that
            ' test takes the Else branch.
            Dim externalcoats = 0
            Dim devmonotube = False

            ' When dia1 is the smaller value both are handed to GeometryHelpers.SwapValues; the
            ' single-section branch later uses dia1 alone.
            If dia1 < dia2 Then
                GeometryHelpers.SwapValues(dia1, dia2)
            End If

            ' A value outside its accepted band is replaced by a fixed value rather than pulled to
            ' the nearest bound; for dia1 the band is 42 to 65, so 30 becomes 52 and 70 becomes
            ' 40.
            If dia1 < 42 Then
                dia1 = 52
            End If
            If dia1 > 65 Then
                dia1 = 40
            End If

            ' dia2 uses the same 42 to 65 band, but below it resets to 44.5 and above it is set to
            ' the bound itself, so 80 becomes 65.
            If dia2 < 42 Then
                dia2 = 44.5
            End If
            If dia2 > 65 Then
                dia2 = 65
            End If

            ' Thickness outside 0.2 to 35 falls back to 5.0 on either side, so 0.1 and 40 both
            ' give 5.0.
            If tp < 0.2 Then
                tp = 5.0
            End If
            If tp > 35 Then
                tp = 5.0
            End If
            ' Conversion happens after all checks, so the bands above are in inches; 52, 44.5 and
            ' 5.0 become 1320.8, 1130.3 and 127. The names built below concatenate these Doubles
            ' using the current culture, giving φ1320.8x127, or φ1320,8x127 where the decimal
            ' separator is a comma.
            dia1 = dia1 * 25.4
            dia2 = dia2 * 25.4
            tp = tp * 25.4

            ' Two sections, one per diameter, are built only when externalcoats is nonzero,
            ' devmonotube is True and the millimetre diameters differ by more than 2; AndAlso
            ' stops at the first false term, so with the values above only the first is checked.
            If externalcoats <> 0 AndAlso devmonotube = True AndAlso Math.Abs(dia2 - dia1) > 2 Then
                Dim pipesec1 As SectionModule.ConcreteSection = CreateSingleMonotubeSection(TS, dia1, tp, index_Monotubesection, "φ" & dia1 & "x" & tp, SD)
                If (pipesec1 IsNot Nothing) Then
                    monotubesecs.Add(pipesec1)
                End If
                ' Both calls share index_Monotubesection, so if the first call writes a new
                ' concrete material the second starts from the advanced index.
                Dim pipesec2 As SectionModule.ConcreteSection = CreateSingleMonotubeSection(TS, dia2, tp, index_Monotubesection, "φ" & dia2 & "x" & tp, SD)
                If (pipesec2 IsNot Nothing) Then
                    monotubesecs.Add(pipesec2)
                End If
            Else
                ' This path builds one section from dia1 only, so dia2 has no effect on the result
                ' here.
                Dim pipesec3 As SectionModule.ConcreteSection = CreateSingleMonotubeSection(TS, dia1, tp, index_Monotubesection, "φ" & dia1 & "x" & tp, SD)
                If (pipesec3 IsNot Nothing) Then
                    monotubesecs.Add(pipesec3)
                End If
            End If
        Catch ex As Exception
            ' Any exception in the steps above lands here, and a single fallback section is built
            ' from fixed values that skip the band checks and the 25.4 scaling; it is added only
            ' if its own construction succeeds.
            Dim pipesec4 As SectionModule.ConcreteSection = CreateSingleMonotubeSection(TS, 368, 130, index_Monotubesection, "Ip152x15", SD)
            If (pipesec4 IsNot Nothing) Then
                monotubesecs.Add(pipesec4)
            End If
        End Try
        ' The list is empty when every CreateSingleMonotubeSection call returned Nothing, so
        ' callers must handle a list with no entries.
        Return monotubesecs

    End Function

    ''' <summary>
    ''' Builds one concrete-typed section wrapping a single steel pipe of outer size od and wall tp,
    ''' in whatever units the caller passes. If any step throws it logs the message and returns
    ''' Nothing, which both callers treat as a section to skip.
    ''' </summary>
    Private Function CreateSingleMonotubeSection(ByVal TS As ImportContext, ByVal od As Double, ByVal tp As Double, ByRef indexmonotubesection As Integer, ByVal monotubesecname As String, ByRef SD As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        Try

            Dim newSecMonotube As New SectionModule.ConcreteSection(1)
            Dim newbeam2 As New SteelBeamXml.SteelBeamSection
            ' Steel strength and modulus come from SD.Steel(1), the second element; if SD.Steel
            ' has fewer than two entries the indexing throws and the function returns Nothing.
            newbeam2.Fy = SD.Steel(1).BaseStrength
            newbeam2.E = SD.Steel(1).ElasticModulus
            newbeam2.Type = 0
            newbeam2.Name = monotubesecname
            ' tP is set before CalculateSteelbeamPipe runs and is also passed to it; Height below
            ' reads newbeam2.D and newbeam2.tP after that call, so this order must be kept.
            newbeam2.tP = tp
            SteelBeamHelpers.CalculateSteelbeamPipe(newbeam2, od, tp)

            Dim newbeampos As New SectionModule.PositionedSteelBeam

            newbeampos.SteelSection = newbeam2
            newSecMonotube.SteelBeams = New List(Of SectionModule.PositionedSteelBeam)
            newSecMonotube.SteelBeams.Add(newbeampos)
            newSecMonotube.Type = 20
            ' Height is D minus both walls; if CalculateSteelbeamPipe sets D to od, a 1320.8 by
            ' 127 pipe gives 1320.8 minus 254, which is 1066.8.
            newSecMonotube.Height = newbeam2.D - 2 * newbeam2.tP
            ' SteelSecHasConc is 0 here, yet a concrete material index is still attached through
            ' ConcMatIndex on the next line.
            newSecMonotube.SteelSecHasConc = 0
            ' This call may write to SD.Concrete and advance indexmonotubesection, so each section
            ' built gets its own lookup against the current state of the material array.
            newSecMonotube.ConcMatIndex = SetMonotubeConcreteMaterial(indexmonotubesection, SD)
            newSecMonotube.Name = newbeam2.Name

            ' The log line prints od and tp as received, so the numbers shown are the scaled
            ' values, or the fixed fallback values.
            Console.WriteLine("Section id " & newSecMonotube.Name & " Created, Dim " & od & "x" & tp)
            Return newSecMonotube
        Catch ex As Exception
            Console.WriteLine("Error in createPipe of Monotube section" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns an index into SD.Concrete for a monotube concrete material. It reuses the first
    ''' entry whose strength is close to 15, and otherwise writes a material at ConcIndex plus 1.
    ''' ConcIndex acts as a running slot counter shared across calls and changes only on the write
    ''' path.
    ''' </summary>
    Private Function SetMonotubeConcreteMaterial(ByRef ConcIndex As Integer, ByRef SD As CountryLookup.ProjectModel) As Integer
        Try
            Dim AssumedConcreteStrength As Double = 15

            ' The match test is strict, so strengths above 6 and below 24 match; 20 matches with a
            ' difference of 5, while 6 and 24 do not. The first match in array order wins, so
            ' strengths {30, 20, 15} return 1 and ConcIndex is left unchanged.
            For i As Integer = 0 To SD.Concrete.GetUpperBound(0)
                If Math.Abs(SD.Concrete(i).CompressiveStrength - AssumedConcreteStrength) < 9 Then
                    Return i
                End If
            Next

            ' The slot after ConcIndex is taken; when that slot is still inside the array, the
            ' existing material there is overwritten by the assignments below instead of a new one
            ' being added.
            ConcIndex += 1
            ' When the slot is past the end, the array grows by exactly one and ReDim Preserve
            ' keeps the earlier entries at their indices. The new last entry starts as a copy of
            ' the previous last one, so any property not set below keeps that material's value.
            ' ConcIndex is then pinned to the new last index, whatever it held.
            If (ConcIndex > SD.Concrete.GetUpperBound(0)) Then
                Dim newindex As Integer = SD.Concrete.GetUpperBound(0) + 1
                ReDim Preserve SD.Concrete(newindex)
                MaterialRoutines.Copy_Material(SD.Concrete(newindex - 1), SD.Concrete(newindex))
                ConcIndex = newindex
            End If
            ' String.Format renders the strength as 15, so every material written here gets the
            ' same name, Conc Monotube id 15.
            SD.Concrete(ConcIndex).Name = String.Format("Conc Monotube id {0}", AssumedConcreteStrength)
            SD.Concrete(ConcIndex).CompressiveStrength = AssumedConcreteStrength
            ' The modulus follows 4700 times the square root of the strength, so 15 gives about
            ' 18203.
            SD.Concrete(ConcIndex).ElasticModulus = 4700 * Math.Sqrt(AssumedConcreteStrength)
            SD.Concrete(ConcIndex).SecondaryStrength = 0.85
            SD.Concrete(ConcIndex).UnitWeight = 22
            SD.Concrete(ConcIndex).PoissonRatio = 0.2
            SD.Concrete(ConcIndex).UltimateStrain = 0.0035
            Return ConcIndex
        Catch ex As Exception
            Console.WriteLine("Error in setting concrete for Monotube section" & ex.Message)
            ' On failure the current ConcIndex is returned, floored at 0; it may already have been
            ' incremented even though no material was fully written.
            Return Math.Max(ConcIndex, 0)
        End Try
    End Function

    ''' <summary>
    ''' Appends each non-Nothing section to the general sections list after passing it through
    ''' SteelBeamHelpers.addConcreteSectiontoNonhelical, keeping the input order; a Nothing
    ''' monotubesecs throws at the For Each.
    ''' </summary>
    Private Sub AddConcreteSectionsToSections(ByRef sections As List(Of Object), ByRef monotubesecs As List(Of SectionModule.ConcreteSection))
        For Each monotubesec As SectionModule.ConcreteSection In monotubesecs
            If monotubesec IsNot Nothing Then
                sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(monotubesec))
            End If
        Next
    End Sub

End Module
