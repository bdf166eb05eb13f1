Option Strict Off
Option Explicit On

Partial Friend Module LoadTestHelpers

    Partial Public Class Correlations
        Partial Public Class SptAdjuster
            ''' <summary>
            ''' An SPT range: a typical value with its minimum and maximum. The constructor takes
            ''' them in the order typical, minimum, maximum.
            ''' </summary>
            Public Structure SptRange
                Sub New(ByVal typicalValue As Double, ByVal minValue As Double, ByVal maxValue As Double)
                    Me.Typical = typicalValue
                    Me.Min = minValue
                    Me.Max = maxValue
                End Sub
                ''' <summary>
                ''' These are plain public fields, so an SptRange that is declared but never
                ''' constructed has all three at 0.
                ''' </summary>
                Public Typical As Double
                Public Min As Double
                Public Max As Double
            End Structure
            ''' <summary>
            ''' The numeric values are set explicitly, so they stay fixed if members are added;
            ''' Unknown sits at 99, apart from the 0 to 3 run.
            ''' </summary>
            Public Enum CorrelationMode As Integer
                Standard = 0
                Iowa = 1
                Alternate = 2
                Modified = 3
                Unknown = 99
            End Enum
            ''' <summary>
            ''' Maps a soil description to an SPT range by testing decoded keywords against the
            ''' lowered description, branch by branch. The first branch whose test holds wins, so
            ''' reordering branches can change which range a description gets. A description that is
            ''' Nothing fails at ToLower with a NullReferenceException.
            ''' </summary>
            Private Shared Function GetIowaSPTRange(ByVal description As String) As SptRange

                ' Every path through the chain assigns result before Return, since the final Else
                ' covers whatever no branch matched.
                Dim result As SptRange
                Dim lowered As String = description.ToLower()
                ' Most branches need two keywords together. VB's And evaluates both Contains calls
                ' even when the first is False, which costs time but does not change the result.
                If lowered.Contains(TextDecoder.Decode("", 60678)) And lowered.Contains(TextDecoder.Decode("", 63253)) Then
                    result = New SptRange(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59858)) And lowered.Contains(TextDecoder.Decode("", 63253)) Then
                    result = New SptRange(BinaryResources.GetDouble(43), BinaryResources.GetDouble(11), BinaryResources.GetDouble(15))
                ElseIf lowered.Contains(TextDecoder.Decode("", 58870)) And lowered.Contains(TextDecoder.Decode("", 63253)) Then
                    result = New SptRange(BinaryResources.GetDouble(92), BinaryResources.GetDouble(15), BinaryResources.GetDouble(93))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 63253)) Then
                    result = New SptRange(BinaryResources.GetDouble(127), BinaryResources.GetDouble(94), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("", 58870)) And lowered.Contains(TextDecoder.Decode("", 58146)) And (If(lowered.Contains(TextDecoder.Decode("", 58379)), 1, 0) = BinaryResources.GetInt(1)) Then
                    result = New SptRange(BinaryResources.GetDouble(92), BinaryResources.GetDouble(43), BinaryResources.GetDouble(94))
                ElseIf lowered.Contains(TextDecoder.Decode("", 58870)) And lowered.Contains(TextDecoder.Decode("", 62243)) Then
                    result = New SptRange(BinaryResources.GetDouble(92), BinaryResources.GetDouble(15), BinaryResources.GetDouble(93))
                ElseIf lowered.Contains(TextDecoder.Decode("", 58870)) And lowered.Contains(TextDecoder.Decode("", 58052)) Then
                    result = New SptRange(BinaryResources.GetDouble(92), BinaryResources.GetDouble(15), BinaryResources.GetDouble(93))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59631)) Then
                    result = New SptRange(BinaryResources.GetDouble(93), BinaryResources.GetDouble(43), BinaryResources.GetDouble(1022))
                ElseIf lowered.Contains(TextDecoder.Decode("", 62246)) Then
                    result = New SptRange(BinaryResources.GetDouble(1022), BinaryResources.GetDouble(92), BinaryResources.GetDouble(97))
                ElseIf lowered.Contains(TextDecoder.Decode("", 61101)) Then
                    result = New SptRange(BinaryResources.GetDouble(96), BinaryResources.GetDouble(93), BinaryResources.GetDouble(1034))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59199)) Then
                    result = New SptRange(BinaryResources.GetDouble(97), BinaryResources.GetDouble(95), BinaryResources.GetDouble(367))
                ElseIf lowered.Contains(TextDecoder.Decode("", 60960)) Or lowered.Contains(TextDecoder.Decode("", 62443)) Then
                    result = New SptRange(BinaryResources.GetDouble(326), BinaryResources.GetDouble(127), BinaryResources.GetDouble(3147))
                ElseIf lowered.Contains(TextDecoder.Decode("", 62238)) Then
                    ' Typical and minimum come from the same stored value here, so this range has
                    ' no room below its typical value.
                    result = New SptRange(BinaryResources.GetDouble(359), BinaryResources.GetDouble(359), BinaryResources.GetDouble(3376))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 61670)) Then
                    result = New SptRange(BinaryResources.GetDouble(127), BinaryResources.GetDouble(94), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 63326)) Then
                    result = New SptRange(BinaryResources.GetDouble(95), BinaryResources.GetDouble(690), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 59198)) And (If(lowered.Contains(TextDecoder.Decode("", 61479)), 1, 0) = BinaryResources.GetInt(1)) Then
                    result = New SptRange(BinaryResources.GetDouble(127), BinaryResources.GetDouble(94), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 57751)) And (If(lowered.Contains(TextDecoder.Decode("", 61479)), 1, 0) = BinaryResources.GetInt(1)) Then
                    result = New SptRange(BinaryResources.GetDouble(1022), BinaryResources.GetDouble(690), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("", 59904)) And lowered.Contains(TextDecoder.Decode("", 60586)) And lowered.Contains(TextDecoder.Decode("", 59198)) Then
                    result = New SptRange(BinaryResources.GetDouble(368), BinaryResources.GetDouble(127), BinaryResources.GetDouble(831))
                ElseIf lowered.Contains(TextDecoder.Decode("", 60586)) And lowered.Contains(TextDecoder.Decode("", 59198)) And (If(lowered.Contains(TextDecoder.Decode("", 58145)), 1, 0) = BinaryResources.GetInt(1)) Then
                    result = New SptRange(BinaryResources.GetDouble(306), BinaryResources.GetDouble(831), BinaryResources.GetDouble(195))
                ElseIf lowered.Contains(TextDecoder.Decode("", 60586)) And lowered.Contains(TextDecoder.Decode("", 57751)) Then
                    result = New SptRange(BinaryResources.GetDouble(288), BinaryResources.GetDouble(96), BinaryResources.GetDouble(195))
                ElseIf lowered.Contains(TextDecoder.Decode("", 61156)) Or (lowered.Contains(TextDecoder.Decode("", 61165)) And lowered.Contains(TextDecoder.Decode("", 58002))) Then
                    result = New SptRange(BinaryResources.GetDouble(316), BinaryResources.GetDouble(316), BinaryResources.GetDouble(3376))
                Else
                    ' Descriptions the Iowa chain does not recognise get exactly what
                    ' GetStandardSPTRange returns for them.
                    result = GetStandardSPTRange(description)
                End If

                Return result

            End Function
            ''' <summary>
            ''' The standard table uses the same first-match-wins chain. A description that matches
            ''' no keyword gets the range built from resources 85, 60 and 96.
            ''' </summary>
            Private Shared Function GetStandardSPTRange(ByVal description As String) As SptRange

                Dim result As SptRange
                Dim lowered As String = description.ToLower()
                If lowered.Contains(TextDecoder.Decode("сцбчоч ьлвлв", 59565)) Then
                    result = New SptRange(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), BinaryResources.GetDouble(11))
                ElseIf lowered.Contains(TextDecoder.Decode("сцбчоч ьлвлв Щпчб", 63571)) Then
                    result = New SptRange(BinaryResources.GetDouble(11), BinaryResources.GetDouble(11), BinaryResources.GetDouble(15))
                ElseIf lowered.Contains(TextDecoder.Decode("жлщжц ьлвлв", 59085)) Or lowered.Contains(TextDecoder.Decode("жесй", 59913)) Then
                    result = New SptRange(BinaryResources.GetDouble(60), BinaryResources.GetDouble(15), BinaryResources.GetDouble(93))
                ElseIf lowered.Contains(TextDecoder.Decode("лчашлч", 63247)) Then
                    result = New SptRange(BinaryResources.GetDouble(95), BinaryResources.GetDouble(93), BinaryResources.GetDouble(96))
                ElseIf lowered.Contains(TextDecoder.Decode("лчшлч", 57383)) Then
                    result = New SptRange(BinaryResources.GetDouble(97), BinaryResources.GetDouble(96), BinaryResources.GetDouble(195))
                ElseIf lowered.Contains(TextDecoder.Decode("йомужй с", 62425)) Then
                    result = New SptRange(BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(3376))
                ElseIf lowered.Contains(TextDecoder.Decode("ганмтш", 60225)) Then
                    If lowered.Contains(TextDecoder.Decode("гтф.", 57662)) Then
                        result = New SptRange(BinaryResources.GetDouble(93), BinaryResources.GetDouble(15), BinaryResources.GetDouble(85))
                    ElseIf lowered.Contains(TextDecoder.Decode("лчшлч", 59085)) Then
                        result = New SptRange(BinaryResources.GetDouble(97), BinaryResources.GetDouble(85), BinaryResources.GetDouble(195))
                    ElseIf lowered.Contains(TextDecoder.Decode("йомужй", 59216)) Then
                        result = New SptRange(BinaryResources.GetDouble(359), BinaryResources.GetDouble(195), BinaryResources.GetDouble(87))
                    Else
                        result = New SptRange(BinaryResources.GetDouble(85), BinaryResources.GetDouble(60), BinaryResources.GetDouble(96))
                    End If
                Else
                    result = New SptRange(BinaryResources.GetDouble(85), BinaryResources.GetDouble(60), BinaryResources.GetDouble(96))
                End If

                Return result

            End Function
            ''' <summary>
            ''' Gives an Su value for the description. Every matched Iowa branch returns a fixed
            ''' stored value and ignores sptValue, so only descriptions that fall through to
            ''' GetStandardSuFromSPT get a result that depends on the count. Branches are tested in
            ''' order and the first match wins.
            ''' </summary>
            Private Shared Function GetIowaSuFromSPT(ByVal description As String, ByVal sptValue As Double) As Double

                Dim result As Double
                Dim lowered As String = description.ToLower()
                If lowered.Contains(TextDecoder.Decode("", 61098)) And lowered.Contains(TextDecoder.Decode("", 61426)) Then
                    result = BinaryResources.GetDouble(3377)
                ElseIf lowered.Contains(TextDecoder.Decode("", 63208)) And lowered.Contains(TextDecoder.Decode("", 61426)) Then
                    result = BinaryResources.GetDouble(874)
                ElseIf lowered.Contains(TextDecoder.Decode("", 59915)) And lowered.Contains(TextDecoder.Decode("", 61426)) Then
                    result = BinaryResources.GetDouble(3378)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 61426)) Then
                    result = BinaryResources.GetDouble(3379)
                ElseIf lowered.Contains(TextDecoder.Decode("", 59915)) And lowered.Contains(TextDecoder.Decode("", 60102)) Then
                    result = BinaryResources.GetDouble(3378)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 58445)) Then
                    result = BinaryResources.GetDouble(3380)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 60180)) Then
                    result = BinaryResources.GetDouble(3380)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 58240)) And (If(lowered.Contains(TextDecoder.Decode("", 60381)), 1, 0) = BinaryResources.GetInt(1)) Then
                    result = BinaryResources.GetDouble(3381)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 62400)) Then
                    result = BinaryResources.GetDouble(3381)
                ElseIf lowered.Contains(TextDecoder.Decode("", 61618)) And lowered.Contains(TextDecoder.Decode("", 58576)) And lowered.Contains(TextDecoder.Decode("", 58240)) Then
                    result = BinaryResources.GetDouble(3382)
                ElseIf lowered.Contains(TextDecoder.Decode("", 58576)) And lowered.Contains(TextDecoder.Decode("", 58240)) Then
                    result = BinaryResources.GetDouble(3382)
                Else
                    result = GetStandardSuFromSPT(description, sptValue)
                End If

                Return result

            End Function
            ''' <summary>
            ''' Linear in sptValue: the count is divided by one stored constant and multiplied by
            ''' another. Doubling sptValue therefore doubles the result, a zero count gives zero,
            ''' and description is not used.
            ''' </summary>
            Private Shared Function GetStandardSuFromSPT(ByVal description As String, ByVal sptValue As Double) As Double
                Return CDbl((sptValue / BinaryResources.GetDouble(864)) * BinaryResources.GetDouble(86))
            End Function
            ''' <summary>
            ''' Picks a branch by soilType keyword, then compares sptValue with that branch's upper
            ''' bounds in the order written. The first bound the value does not exceed names the
            ''' class, so a value exactly on a bound takes that bound's class, not the next one.
            ''' Values above every bound take the final Else class, and so does NaN, because it
            ''' fails every &lt;= test.
            ''' </summary>
            Private Shared Function GetIowaSoilClassification(ByVal sptValue As Double, ByVal soilType As String) As String

                Dim result As String
                Dim lowered As String = soilType.ToLower()
                If lowered.Contains(TextDecoder.Decode("серелоьфцжфч", 59586)) Then
                    If sptValue <= BinaryResources.GetDouble(9) Then
                        result = TextDecoder.Decode("юлжчйжлй,", 61689)
                    ElseIf sptValue <= BinaryResources.GetDouble(15) Then
                        result = TextDecoder.Decode("скчекчрр ыюимчлщ", 61699)
                    ElseIf sptValue <= BinaryResources.GetDouble(93) Then
                        result = TextDecoder.Decode("дпчфаимцф", 61220)
                    ElseIf sptValue <= BinaryResources.GetDouble(96) Then
                        result = TextDecoder.Decode("уцтлнимаб", 61281)
                    ElseIf sptValue <= BinaryResources.GetDouble(831) Then
                        result = TextDecoder.Decode("пюпглуфтзъ", 58548)
                    ElseIf sptValue <= BinaryResources.GetDouble(195) Then
                        result = TextDecoder.Decode("лчшлч", 63215)
                    Else
                        result = TextDecoder.Decode("йомужк", 59569)
                    End If
                ElseIf lowered.Contains(TextDecoder.Decode("даен хьоцьна фе наюиюлдб", 62759)) Then
                    If sptValue <= BinaryResources.GetDouble(1022) Then
                        result = TextDecoder.Decode("пюпглуфтзълсс", 59937)
                    ElseIf sptValue <= BinaryResources.GetDouble(97) Then
                        result = TextDecoder.Decode("йцдр", 61555)
                    ElseIf sptValue <= BinaryResources.GetDouble(1034) Then
                        result = TextDecoder.Decode("дпчфаимцф", 63235)
                    ElseIf sptValue <= BinaryResources.GetDouble(367) Then
                        result = TextDecoder.Decode("лоз", 58355)
                    ElseIf sptValue <= BinaryResources.GetDouble(3147) Then
                        result = TextDecoder.Decode("пюпгз", 58847)
                    Else
                        result = TextDecoder.Decode("щймкл", 60403)
                    End If
                Else
                    ' When neither keyword matches, soilType is returned as given, in its original
                    ' case rather than lowered.
                    result = soilType
                End If

                Return result

            End Function
            ''' <summary>
            ''' Same pattern as GetIowaSoilClassification, with its own keywords and bounds. Only
            ''' two soil keywords are recognised; anything else passes through unchanged.
            ''' </summary>
            Private Shared Function GetStandardSoilClassification(ByVal sptValue As Double, ByVal soilType As String) As String

                Dim result As String
                Dim lowered As String = soilType.ToLower()
                If lowered.Contains(TextDecoder.Decode("келсбшк лц наюымлхтчл", 60638)) Then
                    If sptValue <= BinaryResources.GetDouble(11) Then
                        result = TextDecoder.Decode("  скчекчрр... Щпчб", 61602)
                    ElseIf sptValue <= BinaryResources.GetDouble(15) Then
                        result = TextDecoder.Decode("Щгтзтиый", 59069)
                    ElseIf sptValue <= BinaryResources.GetDouble(93) Then
                        result = TextDecoder.Decode("слтапвл", 62051)
                    ElseIf sptValue <= BinaryResources.GetDouble(96) Then
                        result = TextDecoder.Decode("  дмйлт, пюдчйчбамлб", 61021)
                    ElseIf sptValue <= BinaryResources.GetDouble(195) Then
                        result = TextDecoder.Decode("уфтсбцг", 59408)
                    Else
                        result = TextDecoder.Decode("йомужг", 63182)
                    End If
                ElseIf lowered.Contains(TextDecoder.Decode("вздгфшл", 59879)) Then
                    If sptValue <= BinaryResources.GetDouble(85) Then
                        result = TextDecoder.Decode("тоабц, узхлгсу os альщопф узсколц", 57367)
                    ElseIf sptValue <= BinaryResources.GetDouble(195) Then
                        result = TextDecoder.Decode("рксвко", 60456)
                    ElseIf sptValue <= BinaryResources.GetDouble(87) Then
                        result = TextDecoder.Decode("общшкклнколмф, узсколмл го лбацкмц", 61340)
                    Else
                        result = TextDecoder.Decode("сотьскгб укйотгукмс", 63412)
                    End If
                Else
                    result = soilType
                End If

                Return result

            End Function
        End Class
    End Class

End Module
