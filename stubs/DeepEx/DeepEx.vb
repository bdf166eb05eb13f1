' Stand-in for the program family's companion library DeepEx (not the real library: no folder here
' holds it). Written from HelixPile's callers with only the members they name: the phrase catalogue
' (Language), the table glossary (g: font name, labels), the composite section kinds, the helical
' catalogue texts and the global constants.
' Language is a plain catalogue of the phrases the program names: a phrase's Index is its place in
' the catalogue and Translate gives back the phrase's own name (no translations are held); the
' labels of g are likewise their own names.
' HCCatalog.txt reads its texts by number: that is the hidden-strings role, so it hands each number
' to the hidden-strings stand-in (TextDecoder) and returns its token; no text is held here.

Namespace Global.DeepEx

    ''' <summary>The catalogue of phrases the program shows, by index.</summary>
    Public Class Language

        ''' <summary>A phrase of the catalogue: its name and its place.</summary>
        Public Class Phrase
            Public ReadOnly Name As String
            Public ReadOnly Index As Integer

            Friend Sub New(name As String)
                Me.Name = name
                Index = All.Count
                All.Add(Me)
            End Sub
        End Class

        Private Shared ReadOnly All As New List(Of Phrase)

        Public Class Phrases
            Public Shared ReadOnly StartingPoint As New Phrase("StartingPoint")
            Public Shared ReadOnly CrestLeft700 As New Phrase("CrestLeft700")
            Public Shared ReadOnly CrestL2ndSlope702 As New Phrase("CrestL2ndSlope702")
            Public Shared ReadOnly TopLeft704 As New Phrase("TopLeft704")
            Public Shared ReadOnly ToeBumperBottom710 As New Phrase("ToeBumperBottom710")
            Public Shared ReadOnly SeawardSurface774 As New Phrase("SeawardSurface774")
            Public Shared ReadOnly BaseCore776 As New Phrase("BaseCore776")
            Public Shared ReadOnly CrestRight778 As New Phrase("CrestRight778")
            Public Shared ReadOnly SeawardSurface782 As New Phrase("SeawardSurface782")
            Public Shared ReadOnly TopRight790 As New Phrase("TopRight790")
            Public Shared ReadOnly BermTop808 As New Phrase("BermTop808")
            Public Shared ReadOnly BermBottom810 As New Phrase("BermBottom810")
            Public Shared ReadOnly BaseCore866 As New Phrase("BaseCore866")
            Public Shared ReadOnly ToeProtrusion870 As New Phrase("ToeProtrusion870")
            Public Shared ReadOnly ToeProtrusion874 As New Phrase("ToeProtrusion874")
        End Class

        ''' <summary>The phrase of the index in the language (empty: the current one); its name, as no translations are held.</summary>
        Public Shared Function Translate(language As String, index As Integer) As String
            ' touching Phrases builds the catalogue before the first look-up
            If Phrases.StartingPoint Is Nothing OrElse index < 0 OrElse index >= All.Count Then Return ""
            Return All(index).Name
        End Function
    End Class

    ''' <summary>
    ''' The glossary of the program's tables: their font, and the labels and unit names of the slope
    ''' slice table. No texts are held, so each label is its own name.
    ''' </summary>
    Public Class g
        ''' <summary>The font family of the program's tables.</summary>
        Public Const Cambria As String = "Cambria"
        Public Const Slice_No As String = "Slice_No"
        Public Const stDistance As String = "stDistance"
        Public Const stDistance0 As String = "stDistance0"
        Public Const Y As String = "Y"
        Public Const Sj_ALPHA As String = "Sj_ALPHA"
        Public Const b As String = "b"
        Public Const Weight As String = "Weight"
        Public Const ru As String = "ru"
        Public Const PORE As String = "PORE"
        Public Const EFN As String = "EFN"
        Public Const ET As String = "ET"
        Public Const NFN As String = "NFN"
        Public Const BFL As String = "BFL"
        Public Const BFR As String = "BFR"
        Public Const TLF As String = "TLF"
        Public Const PTL As String = "PTL"
        Public Const PTR As String = "PTR"
        Public Const Width As String = "Width"
        Public Const X0 As String = "X0"
        Public Const ftdi As String = "ftdi"
        Public Const psf As String = "psf"
        Public Const psfdi As String = "psfdi"
        Public Const kpa As String = "kpa"
        Public Const kpadi As String = "kpadi"
        Public Const knm As String = "knm"
        Public Const knmdi As String = "knmdi"
        Public Const mdi As String = "mdi"
        Public Const mdash As String = "mdash"
    End Class

    ''' <summary>
    ''' Round kinds of the steel members of composite sections, as the program compares them with a
    ''' steel section's Type: CircularHollow is the pipe code the program's steel sections use (1; 0 is
    ''' an I-beam, 2 a box, 3 a channel). Those codes hold no solid round section, so Circular takes a
    ''' value none of them has.
    ''' </summary>
    Public Enum BiMaterialSectionType
        Circular = -1
        CircularHollow = 1
    End Enum

    Public Class DeepEx_Global
        Public Const pi As Double = Math.PI
    End Class

End Namespace

Namespace Global.DeepEx.HCCatalog

    ''' <summary>The helical catalogue's texts by number, through the hidden-strings stand-in.</summary>
    Public Class txt
        Private Const Key As String = "HCCatalog.txt"

        Private Shared Function Text(id As Integer) As String
            Return TextDecoder.Decode(Key, id)
        End Function

        Public Shared ReadOnly Property TXT13 As String
            Get
                Return Text(13)
            End Get
        End Property
        Public Shared ReadOnly Property TXT14 As String
            Get
                Return Text(14)
            End Get
        End Property
        Public Shared ReadOnly Property TXT15 As String
            Get
                Return Text(15)
            End Get
        End Property
        Public Shared ReadOnly Property TXT16 As String
            Get
                Return Text(16)
            End Get
        End Property
        Public Shared ReadOnly Property TXT17 As String
            Get
                Return Text(17)
            End Get
        End Property
        Public Shared ReadOnly Property TXT89 As String
            Get
                Return Text(89)
            End Get
        End Property
        Public Shared ReadOnly Property TXT167 As String
            Get
                Return Text(167)
            End Get
        End Property
        Public Shared ReadOnly Property TXT180 As String
            Get
                Return Text(180)
            End Get
        End Property
        Public Shared ReadOnly Property TXT226 As String
            Get
                Return Text(226)
            End Get
        End Property
        Public Shared ReadOnly Property TXT227 As String
            Get
                Return Text(227)
            End Get
        End Property
        Public Shared ReadOnly Property TXT267 As String
            Get
                Return Text(267)
            End Get
        End Property
    End Class

End Namespace
