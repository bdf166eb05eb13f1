Partial Friend Module BoreholeImport

#Region "結構定義"

    Partial Public Class BoreholeRowExtractor

        Partial Friend NotInheritable Class DelegateCache

            ''' <summary>
            ''' A single shared object: the functions below are instance members, so they are
            ''' reached through Instance rather than through the class name.
            ''' </summary>
            Public Shared ReadOnly Instance As New DelegateCache

            ''' <summary>
            ''' Each selector reads exactly one property. None checks the record for Nothing, so a
            ''' Nothing record raises NullReferenceException when the property is read.
            ''' </summary>
            Friend Function SelectStrainLabel(o As GeologyRecord) As String
                Return o.Label
            End Function

            Friend Function SelectStrainValue(o As GeologyRecord) As Double?
                Return o.Stress
            End Function

            ''' <summary>
            ''' True only when Label is not Nothing and both Pressure and Temperature hold values.
            ''' An empty-string Label still counts as present, and a record with Pressure 100 but no
            ''' Temperature is rejected.
            ''' </summary>
            Friend Function HasCompleteRange(p As LayerRecord) As Boolean
                Return p.Label IsNot Nothing AndAlso p.Pressure.HasValue AndAlso p.Temperature.HasValue
            End Function

            Friend Function SelectDepthLabel(s As SptRecord) As String
                Return s.Label
            End Function

            Friend Function SelectDepthValue(s As SptRecord) As Double?
                Return s.Depth
            End Function

            ''' <summary>
            ''' Triaxial tests carry their label in LocationName rather than in a Label property, so
            ''' this selector reads that property instead.
            ''' </summary>
            Friend Function SelectTriaxialLabel(s As TriaxialTest) As String
                Return s.LocationName
            End Function

            Friend Function SelectTriaxialDepth(s As TriaxialTest) As Double?
                Return s.Depth
            End Function

        End Class

        Friend NotInheritable Class NameFilter

            ''' <summary>
            ''' This field is compared by both match functions. It stays Nothing when the copy
            ''' constructor receives Nothing.
            ''' </summary>
            Public _target As String

            ''' <summary>
            ''' Copies the target from another filter. Passing Nothing leaves the new filter with a
            ''' Nothing target.
            ''' </summary>
            Public Sub New(other As NameFilter)
                If other IsNot Nothing Then
                    _target = other._target
                End If
            End Sub

            ''' <summary>
            ''' Compares Test with _target using VB string equality, where Nothing equals an empty
            ''' string. A record with no Test therefore matches a filter whose target is Nothing or
            ''' empty.
            ''' </summary>
            Friend Function MatchesHeader(p As BoreholeData) As Boolean
                Return p.Test = _target
            End Function

            ''' <summary>
            ''' Performs the same comparison as MatchesHeader, on the same Test property.
            ''' </summary>
            Friend Function MatchesLabel(p As BoreholeData) As Boolean
                Return p.Test = _target
            End Function

        End Class

        Friend NotInheritable Class CptGroupCursor

            ''' <summary>
            ''' The Id that MatchesId compares against. It stays Nothing when the copy constructor
            ''' receives Nothing.
            ''' </summary>
            Public _targetId As String

            Public Sub New(other As CptGroupCursor)
                If other IsNot Nothing Then
                    _targetId = other._targetId
                End If
            End Sub

            ''' <summary>
            ''' Uses VB string equality, so a FieldRecord whose Id is Nothing matches a cursor whose
            ''' target is Nothing or an empty string.
            ''' </summary>
            Friend Function MatchesId(l As FieldRecord) As Boolean
                Return l.Id = _targetId
            End Function

        End Class

    End Class

    ''' <summary>
    ''' Holds one parsed sheet block. Headers, Codes and Units are parallel arrays with column n
    ''' stored at index n-1. Each Rows entry maps a column's code to its cell text, so a cell is
    ''' looked up by code, not by header.
    ''' </summary>
    Public Class BoringTable

#Region "屬性"

        '資料表格名稱，需填寫，除非是由上而下的孤立資料列表,不希望被儲存則留白。
        ''' <summary>
        ''' 資料表格名稱，需填寫，除非是由上而下的孤立資料列表,不希望被儲存則留白。
        ''' </summary>
        Public Property Title As String

        '欄位名稱列表
        ''' <summary>
        ''' 欄位名稱列表
        ''' </summary>
        Public Property Headers As String()

        '欄位名稱列表
        ''' <summary>
        ''' 欄位名稱列表 , 為原來文本的欄位名稱
        ''' </summary>
        Public Property Codes As String()

        '單位
        Public Property Units As String()

        '表格資料
        ''' <summary>
        ''' 資料列表
        ''' </summary>
        Public Property Rows As New List(Of Dictionary(Of String, String))

#End Region

    End Class

#Region "CPT資料庫"

    ''' <summary>
    ''' Gathers everything imported for one project. ImportPilesToDeepFND walks ShearBoxTests as its
    ''' piles and builds pressure envelopes from PressureRecords.
    ''' </summary>
    Public Class ProjectData2

        Public Property ProjectInfo As New ProjectDetails

        Public Property Samples As New List(Of FieldRecord)
        Public Property StrengthPoints As New List(Of GeologyRecord)
        Public Property PressureRecords As New List(Of LayerRecord)
        ''' <summary>
        ''' ValueRanges and SoilLayers have no initializer, so they stay Nothing until assigned; the
        ''' other lists start out empty.
        ''' </summary>
        Public Property ValueRanges As List(Of BoreholeData)
        Public Property DepthRecords As New List(Of SptRecord)
        Public Property SoilLayers As List(Of CptReading)
        Public Property LayerProperties As New List(Of AtterbergRecord)
        Public Property TriaxialTests As New List(Of TriaxialTest)
        Public Property ShearBoxTests As New List(Of PileRecord)
        Public Property PermeabilityTests As New List(Of BoredDetail)
        Public Property CompactionTests As New List(Of DrivenDetail)
        Public Property CbrTests As New List(Of PileTest)
        Public Property DensityTests As New List(Of StaticLoadTest)
        Public Property AtterbergTests As New List(Of CyclicLoadTest)
    End Class

#End Region

    Public Class ProjectDetails
        Public Property Id As String
        Public Property Name As String
        Public Property Location As String
        Public Property Year As String
        Public Property Remarks As String
        ''' <summary>
        ''' ImportPilesToDeepFND parses this text as a number. It becomes the pressure argument, the
        ''' fallback width of the first pile and the fallback ground level Z.
        ''' </summary>
        Public Property Contractor As String
        ''' <summary>
        ''' Set from the first matching row in ExtractProjectInfo. When present,
        ''' ImportPilesToDeepFND places the water level this far below the higher of ground level
        ''' and boring top.
        ''' </summary>
        Public Property Elevation As Double?
    End Class

    Public Class FieldRecord
        Public Property Id As String
        Public Property Kind As String
        Public Property Origin As String
        Public Property Reference As String
        Public Property Label As String
        Public Property Method As String
        Public Property Remarks As String
    End Class

    Public Class GeologyRecord
        Public Property Label As String
        Public Property Stress As Double?
        Public Property Strain As Double?
        Public Property Method As String
        Public Property Notes As String
        Public Property Description As String
    End Class

    Public Class LayerRecord
        Public Property Label As String
        Public Property Pressure As Double?
        Public Property Unit As String
        Public Property Temperature As Double?
    End Class

    ''' <summary>
    ''' A parameter row whose measured values are kept as text. The range helpers below turn that
    ''' text into numbers and read only their argument, not the row's own fields.
    ''' </summary>
    Public Class BoreholeData
        Public Property Test As String
        Public Property Batch As String
        Public Property [Operator] As String
        Public Property Machine As String
        Public Property Sieve As String
        Public Property Moisture As String
        Public Property Density As String
        Public Property Porosity As String
        Public Property Saturation As String
        Public Property VoidRatio As String
        Public Property Plasticity As String
        Public Property Organic As String
        Public Property Remarks As String
        ' The borehole a parameter row is given for; the parameter tables give rows by soil layer only.
        Public Property Location As String

        ''' <summary>
        ''' Returns the lower bound of a range text. If the text contains the range marker, the
        ''' first piece of the split is parsed; otherwise the whole trimmed text is parsed, so
        ''' "12.5" gives 12.5. Nothing, empty or unparsable input gives Nothing.
        ''' </summary>
        Public Function TryGetMinValue(text As String) As Double?
            If String.IsNullOrEmpty(text) Then
                Return Nothing
            End If
            If text.Contains(TextDecoder.Decode("", 61616)) Then
                Dim parts As String() = text.Split(ChrW(BinaryResources.GetInt(260)))
                ' Split always yields at least one piece, so the first piece is parsed even when
                ' nothing follows the separator.
                If parts.Length >= 1 Then
                    Dim result As Double = 0
                    If Double.TryParse(parts(0).Trim(), result) Then
                        Return result
                    End If
                End If
            Else
                Dim result As Double = 0
                If Double.TryParse(text.Trim(), result) Then
                    Return result
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Mirrors TryGetMinValue but parses the second piece. A range text with no second piece
        ''' returns Nothing, while a plain number is returned as both minimum and maximum.
        ''' </summary>
        Public Function TryGetMaxValue(text As String) As Double?
            If String.IsNullOrEmpty(text) Then
                Return Nothing
            End If
            If text.Contains(TextDecoder.Decode("", 63130)) Then
                Dim parts As String() = text.Split(ChrW(BinaryResources.GetInt(260)))
                If parts.Length >= 2 Then
                    Dim result As Double = 0
                    If Double.TryParse(parts(1).Trim(), result) Then
                        Return result
                    End If
                End If
            Else
                Dim result As Double = 0
                If Double.TryParse(text.Trim(), result) Then
                    Return result
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Averages the two bounds when both parse, so 10 and 14 give 12. When only one bound
        ''' parses, that bound is returned. A plain "7" gives 7 because it counts as both bounds.
        ''' </summary>
        Public Function TryGetAverageValue(text As String) As Double?
            Dim minValue As Double? = TryGetMinValue(text)
            Dim maxValue As Double? = TryGetMaxValue(text)
            If minValue.HasValue And maxValue.HasValue Then
                Return (minValue.Value + maxValue.Value) / 2
            ElseIf minValue.HasValue Then
                Return minValue
            ElseIf maxValue.HasValue Then
                Return maxValue
            Else
                Return Nothing
            End If
        End Function
    End Class

    Public Class SptRecord
        Public Property Label As String
        Public Property Depth As Double?
        Public Property Sequence As Integer?
        Public Property Thickness As Double?
        Public Property Method As String
        Public Property Notes As String
        Public Property Remarks As String
    End Class

    Public Class CptReading
        Public Property Designation As String
        Public Property Depth As Double?
        Public Property LiquidLimit As Double?
        Public Property PlasticLimit As Double?
        Public Property Passing As Double?
        Public Property Porosity As Double?
        Public Property Density As Double?
        Public Property Cohesion As Double?
        Public Property Friction As Double?
        Public Property SoilType As String
        Public Property Remarks As String
    End Class

    Partial Public Class AtterbergRecord
        Private _name As String
        Private _depth As Double?
        Private _modulus As Double?
        Private _poisson As Double?
        Private _cohesion As Double?
        Private _friction As Double?
        Private _descriptionText As String

        ''' <summary>
        ''' Name2 is the public accessor for _name. Like the properties below, it reads and writes
        ''' its backing field with no validation.
        ''' </summary>
        Public Property Name2 As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Property Depth As Double?
            Get
                Return _depth
            End Get
            Set(value As Double?)
                _depth = value
            End Set
        End Property

        Public Property Modulus As Double?
            Get
                Return _modulus
            End Get
            Set(value As Double?)
                _modulus = value
            End Set
        End Property

        Public Property Poisson As Double?
            Get
                Return _poisson
            End Get
            Set(value As Double?)
                _poisson = value
            End Set
        End Property
    End Class

#End Region

End Module
