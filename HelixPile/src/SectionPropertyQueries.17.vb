Partial Module SectionPropertyQueries

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' The properties in this part of SoilLayer2 read and write private backing fields with no
        ''' checks, so negative, zero or out-of-range values are stored exactly as given.
        ''' </summary>
        Public Property LayerNumber As Integer
            Get
                Return _layerNumber
            End Get
            Set(value As Integer)
                _layerNumber = value
            End Set
        End Property

        Public Property LayerName As String
            Get
                Return _layerName
            End Get
            Set(value As String)
                _layerName = value
            End Set
        End Property

        Public Property Depth As Double
            Get
                Return _depth
            End Get
            Set(value As Double)
                _depth = value
            End Set
        End Property

        ''' <summary>
        ''' The Double? properties keep Nothing apart from 0, so a caller must test HasValue before
        ''' reading Value.
        ''' </summary>
        Public Property SpecificGravity As Double?
            Get
                Return _specificGravity
            End Get
            Set(value As Double?)
                _specificGravity = value
            End Set
        End Property

        Public Property LiquidLimit As Double?
            Get
                Return _bottomDepth
            End Get
            Set(value As Double?)
                _bottomDepth = value
            End Set
        End Property

        Public Property PlasticLimit As Double?
            Get
                Return _plasticLimit
            End Get
            Set(value As Double?)
                _plasticLimit = value
            End Set
        End Property

        Public Property Moisture As Double?
            Get
                Return _cohesion
            End Get
            Set(value As Double?)
                _cohesion = value
            End Set
        End Property

        Public Property Density As Double?
            Get
                Return _density
            End Get
            Set(value As Double?)
                _density = value
            End Set
        End Property

        Public Property SoilType As String
            Get
                Return _classification
            End Get
            Set(value As String)
                _classification = value
            End Set
        End Property

        Public Property SampleCount As Integer
            Get
                Return _sampleCount
            End Get
            Set(value As Integer)
                _sampleCount = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' These are plain auto-properties. The nullable counts and grade can hold Nothing separately
    ''' from zero, while Hardness and Rqd default to 0 when never set.
    ''' </summary>
    Public Class CoreRun

        Public Property RunNumber As Integer
        Public Property RunName As String
        Public Property Depth As Double
        Public Property PieceCount As Integer

        Public Property FractureCount As Integer?
        Public Property CoreLossCount As Integer?
        Public Property WeatheringGrade As Integer?
        Public Property Hardness As Integer
        Public Property Rqd As Double

    End Class

    ''' <summary>
    ''' The import code joins Remarks2 and SourceName through CreateSoilKey to de-duplicate lab
    ''' records, so only the first record with a given key becomes a soil. SourceName also drives
    ''' the description-based soil lookup.
    ''' </summary>
    Public Class FhwaProperties

        Public Property ReadingId As Integer

        Public Property ReadingIndex As Integer
        ''' <summary>
        ''' When ReadingValue is above 0, the import converts it and divides it by 25.4 to get the
        ''' mean particle size. When it is 0 or negative, the default of 0.1 is kept.
        ''' </summary>
        Public Property ReadingValue As Double

        ''' <summary>
        ''' A non-empty SampleCode selects the primary soil type passed to the soil factory. When it
        ''' is Nothing or empty, -1 is passed instead.
        ''' </summary>
        Public Property SampleCode As String
        Public Property SourceName As String
        Public Property Remarks2 As String

        Public Property Minimum As Double?
        Public Property Maximum As Double?
        Public Property Average As Double?
        Public Property StdDeviation As Double?

    End Class

    ''' <summary>
    ''' The import finds a boring's log by matching [Operator] against the ElementCode that groups
    ''' ElementRecord rows. FirstOrDefault means that when several logs share one value, only the
    ''' first is used. The brackets are required because Operator is a reserved word in VB.
    ''' </summary>
    Public Class BoringLog

        Public Property TestId As Integer
        Public Property TestNumber As Integer

        Public Property [Operator] As String
        ''' <summary>
        ''' Load and Settlement become the boring's X and Y only when both have values. Stress
        ''' becomes its Z, and when Stress is Nothing the site elevation is used.
        ''' </summary>
        Public Property Load As Double?
        Public Property Settlement As Double?
        Public Property Stress As Double?
        Public Property Strain As Double?
        Public Property Pressure As Double?

    End Class

    ''' <summary>
    ''' Rows that share an ElementCode form one boring. The soil key is ElementType, or
    ''' ElementMaterial when ElementType is empty, joined to at most 42 characters of ElementStatus
    ''' in which each "_" becomes " - ". For example, "CL" with "soft_clay" gives "CL - soft -
    ''' clay".
    ''' </summary>
    Public Class ElementRecord

        Public Property ElementCode As String
        Public Property ElementIndex As Integer
        ''' <summary>
        ''' Input does not fill DepthTop. CreateBoringsFromFHWADataFixed sorts a boring's rows by
        ''' ElementLength and sets each row's DepthTop from the previous row's ElementLength, so
        ''' DepthTop is meaningful only after that pass.
        ''' </summary>
        Public Property ElementLength As Double
        ''' <summary>Depth of the layer's top: the bottom of the layer above it (0 for the first).</summary>
        Public Property DepthTop As Double
        ''' <summary>Depth of the layer's bottom, which ElementLength holds.</summary>
        Public ReadOnly Property DepthBottom As Double
            Get
                Return ElementLength
            End Get
        End Property
        Public Property ElementType As String
        Public Property ElementMaterial As String
        Public Property ElementGrade As String
        Public Property ElementSection As String
        Public Property ElementNote As String
        Public Property ElementStatus As String
        Public Property ElementUnit As String
        Public Property ElementCount As Integer?
        Public Property AxialLoad As Double?
        Public Property ShearLoad As Double?
        Public Property MomentLoad As Double?
        Public Property TorsionLoad As Double?
        Public Property DeflectionLimit As Double?
        Public Property StressLimit As Double?
        Public Property StrainLimit As Double?
        Public Property Temperature As Double?
        Public Property Humidity As Double?
        ''' <summary>
        ''' A Pressure above 0 is taken directly as the layer's Ko. When Pressure is Nothing or not
        ''' above 0, Ko is computed from the soil and the layer OCR.
        ''' </summary>
        Public Property Pressure As Double?
        ''' <summary>
        ''' A Velocity above 0 is used as the layer OCR, raised to at least 1.0. When it is missing,
        ''' the OCR comes from the soil instead.
        ''' </summary>
        Public Property Velocity As Double?
        Public Property Acceleration As Double?
        Public Property Rotation As Double?
        Public Property Span As Double?
        Public Property Width As Double?
        Public Property Height As Double?

    End Class

    ''' <summary>
    ''' These are public fields rather than properties, so they cannot be bound or validated through
    ''' accessors.
    ''' </summary>
    Public Class BoringRecord

        Public SampleLabel As String

        Public SampleNote As String
        Public SampleValue As Double?

        Public IsValid As Boolean
        ''' <summary>
        ''' BoringIndex and SortOrder both start at -1, so a record that was never given a position
        ''' can be told apart from one at index 0.
        ''' </summary>
        Public BoringIndex As Integer = -1

        Public SortOrder As Integer = -1

    End Class

    Partial Public Class FieldConverter

#Region "Translate Values"

        ''' <summary>
        ''' Built once by the shared constructor and shared by every caller. Keys come from
        ''' TextDecoder.Decode and values from BinaryResources.GetDouble.
        ''' </summary>
        Private Shared _conversionFactors As Dictionary(Of String, Double)
        Private Shared _unitAliases As Dictionary(Of String, String)
        ''' <summary>
        ''' Keys follow the pattern "FHWA2Type_{category}_{fieldName}".
        ''' InitializeConversionDictionaries does not create this dictionary, so it must exist
        ''' before any AddFHWAFieldUnit call indexes it.
        ''' </summary>
        Private Shared _fieldUnits As Dictionary(Of String, FieldUnit)

        ''' <summary>
        ''' This runs once, before the first access to any shared member: conversion tables first,
        ''' then field units. If it throws, for example on a duplicate key from Add, the exception
        ''' surfaces as TypeInitializationException, and every later use of FieldConverter fails the
        ''' same way.
        ''' </summary>
        Shared Sub New()
            InitializeConversionDictionaries()
            InitializeFHWAFieldUnits()
        End Sub

        ''' <summary>
        ''' Each entry pairs a decoded key with the factor at a BinaryResources index.
        ''' Dictionary.Add throws on a repeated key, so two calls that decode to the same text would
        ''' abort type initialization. Several indices recur (9, 86, 240, 677, 3337 and others), so
        ''' different keys share one factor.
        ''' </summary>
        Private Shared Sub InitializeConversionDictionaries()
            _conversionFactors = New Dictionary(Of String, Double)
            _conversionFactors.Add(TextDecoder.Decode("", 58066), BinaryResources.GetDouble(240))
            _conversionFactors.Add(TextDecoder.Decode("", 60880), BinaryResources.GetDouble(241))
            _conversionFactors.Add(TextDecoder.Decode("", 58473), BinaryResources.GetDouble(2820))
            _conversionFactors.Add(TextDecoder.Decode("", 58399), BinaryResources.GetDouble(448))
            _conversionFactors.Add(TextDecoder.Decode("", 61674), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 59689), BinaryResources.GetDouble(86))
            _conversionFactors.Add(TextDecoder.Decode("", 63079), BinaryResources.GetDouble(3335))
            _conversionFactors.Add(TextDecoder.Decode("", 60079), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 62826), BinaryResources.GetDouble(86))
            _conversionFactors.Add(TextDecoder.Decode("", 63729), BinaryResources.GetDouble(3336))
            _conversionFactors.Add(TextDecoder.Decode("", 58805), BinaryResources.GetDouble(3337))
            _conversionFactors.Add(TextDecoder.Decode("", 61443), BinaryResources.GetDouble(3337))
            _conversionFactors.Add(TextDecoder.Decode("", 58679), BinaryResources.GetDouble(885))
            _conversionFactors.Add(TextDecoder.Decode("", 58513), BinaryResources.GetDouble(3338))
            _conversionFactors.Add(TextDecoder.Decode("", 62135), BinaryResources.GetDouble(3339))
            _conversionFactors.Add(TextDecoder.Decode("", 59595), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 59104), BinaryResources.GetDouble(86))
            _conversionFactors.Add(TextDecoder.Decode("", 61300), BinaryResources.GetDouble(320))
            _conversionFactors.Add(TextDecoder.Decode("", 63074), BinaryResources.GetDouble(3340))
            _conversionFactors.Add(TextDecoder.Decode("", 63436), BinaryResources.GetDouble(3341))
            _conversionFactors.Add(TextDecoder.Decode("", 59755), BinaryResources.GetDouble(3341))
            _conversionFactors.Add(TextDecoder.Decode("", 60706), BinaryResources.GetDouble(3340))
            _conversionFactors.Add(TextDecoder.Decode("", 63105), BinaryResources.GetDouble(3342))
            _conversionFactors.Add(TextDecoder.Decode("", 60903), BinaryResources.GetDouble(3343))
            _conversionFactors.Add(TextDecoder.Decode("", 59437), BinaryResources.GetDouble(3342))
            _conversionFactors.Add(TextDecoder.Decode("", 59201), BinaryResources.GetDouble(3343))
            _conversionFactors.Add(TextDecoder.Decode("", 57930), BinaryResources.GetDouble(3344))
            _conversionFactors.Add(TextDecoder.Decode("", 57691), BinaryResources.GetDouble(885))
            _conversionFactors.Add(TextDecoder.Decode("", 62838), BinaryResources.GetDouble(3345))
            _conversionFactors.Add(TextDecoder.Decode("", 62053), BinaryResources.GetDouble(3346))
            _conversionFactors.Add(TextDecoder.Decode("", 63046), BinaryResources.GetDouble(677))
            _conversionFactors.Add(TextDecoder.Decode("", 58276), BinaryResources.GetDouble(426))
            _conversionFactors.Add(TextDecoder.Decode("", 59634), BinaryResources.GetDouble(3347))
            _conversionFactors.Add(TextDecoder.Decode("", 62580), BinaryResources.GetDouble(3348))
            _conversionFactors.Add(TextDecoder.Decode("", 59388), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 59562), BinaryResources.GetDouble(807))
            _conversionFactors.Add(TextDecoder.Decode("", 60457), BinaryResources.GetDouble(677))
            _conversionFactors.Add(TextDecoder.Decode("", 62989), BinaryResources.GetDouble(3349))
            _conversionFactors.Add(TextDecoder.Decode("", 60985), BinaryResources.GetDouble(3350))
            _conversionFactors.Add(TextDecoder.Decode("", 63539), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 58900), BinaryResources.GetDouble(240))
            _conversionFactors.Add(TextDecoder.Decode("", 61901), BinaryResources.GetDouble(677))
            _conversionFactors.Add(TextDecoder.Decode("", 58597), BinaryResources.GetDouble(240))
            _conversionFactors.Add(TextDecoder.Decode("", 63710), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 62506), BinaryResources.GetDouble(3351))
            _conversionFactors.Add(TextDecoder.Decode("", 60411), BinaryResources.GetDouble(3352))
            _conversionFactors.Add(TextDecoder.Decode("", 60975), BinaryResources.GetDouble(86))
            _conversionFactors.Add(TextDecoder.Decode("", 60075), BinaryResources.GetDouble(3353))
            _conversionFactors.Add(TextDecoder.Decode("", 60357), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 58205), BinaryResources.GetDouble(3354))
            _conversionFactors.Add(TextDecoder.Decode("", 58393), BinaryResources.GetDouble(3354))
            _conversionFactors.Add(TextDecoder.Decode("", 59349), BinaryResources.GetDouble(3355))
            _conversionFactors.Add(TextDecoder.Decode("", 58010), BinaryResources.GetDouble(3356))
            _conversionFactors.Add(TextDecoder.Decode("", 59557), BinaryResources.GetDouble(86))
            _conversionFactors.Add(TextDecoder.Decode("", 62457), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 60782), BinaryResources.GetDouble(241))
            _conversionFactors.Add(TextDecoder.Decode("", 58890), BinaryResources.GetDouble(240))
            _conversionFactors.Add(TextDecoder.Decode("", 63693), BinaryResources.GetDouble(448))
            _conversionFactors.Add(TextDecoder.Decode("", 63029), BinaryResources.GetDouble(2820))
            _conversionFactors.Add(TextDecoder.Decode("", 60661), BinaryResources.GetDouble(3357))
            _conversionFactors.Add(TextDecoder.Decode("", 62491), BinaryResources.GetDouble(3358))
            _conversionFactors.Add(TextDecoder.Decode("", 61601), BinaryResources.GetDouble(9))
            _conversionFactors.Add(TextDecoder.Decode("", 57661), BinaryResources.GetDouble(98))
            _conversionFactors.Add(TextDecoder.Decode("", 57625), BinaryResources.GetDouble(804))
            _conversionFactors.Add(TextDecoder.Decode("", 62578), BinaryResources.GetDouble(808))
            _conversionFactors.Add(TextDecoder.Decode("", 63736), BinaryResources.GetDouble(240))

            ' This maps one decoded unit name to another. Ten of the eleven targets use the same
            ' Decode arguments as a _conversionFactors key. The collection initializer calls Add,
            ' so a repeated alias key throws here as well.
            _unitAliases = New Dictionary(Of String, String) From {
                {TextDecoder.Decode("", 61701), TextDecoder.Decode("", 61674)},
                {TextDecoder.Decode("", 58995), TextDecoder.Decode("", 60880)},
                {TextDecoder.Decode("", 58919), TextDecoder.Decode("", 62826)},
                {TextDecoder.Decode("", 62857), TextDecoder.Decode("", 59104)},
                {TextDecoder.Decode("", 62925), TextDecoder.Decode("", 61300)},
                {TextDecoder.Decode("", 62165), TextDecoder.Decode("", 58221)},
                {TextDecoder.Decode("", 61447), TextDecoder.Decode("", 59388)},
                {TextDecoder.Decode("", 57670), TextDecoder.Decode("", 63539)},
                {TextDecoder.Decode("", 63239), TextDecoder.Decode("", 62457)},
                {TextDecoder.Decode("", 61870), TextDecoder.Decode("", 61601)},
                {TextDecoder.Decode("", 62712), TextDecoder.Decode("", 63710)}
            }

        End Sub

#End Region

    End Class

End Module
