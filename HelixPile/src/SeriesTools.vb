''' <summary>
''' This Variable stores Values
''' </summary>
''' <remarks></remarks>
Module SeriesTools

    Public Class DataPoint
        ''' <summary>
        ''' The number read by FindMax, FindMin, FindAverage and FindStandardDeviation; Clone copies
        ''' it, but a CloneBasic result leaves it at zero.
        ''' </summary>
        Public VAL As Double   'Default Value 
        ''' <summary>
        ''' Created with every instance, so Clone can read and append to Formulas without first
        ''' creating a builder; Clone copies its lines only when asked to.
        ''' </summary>
        Public MyXML As New FormulaFormatting.FractionBuilder

        ''' <summary>
        ''' Each InputValue is matched by its Type against the input indices used by
        ''' ReturnConversionFactor, ReturnUnits and ReturnRoundDigits; ReturnInputValByType returns
        ''' the first entry of a given Type, so a later entry with the same Type is never found
        ''' there.
        ''' </summary>
        Public Inputs As New List(Of InputValue)

        ''' <summary>
        ''' The three offsets and Thickness are lengths: ModifyUnits multiplies all four by u.L and
        ''' rounds them together.
        ''' </summary>
        Public OffsetX As Double
        Public OffsetY As Double
        Public OffsetZ As Double
        Public Thickness As Double
        ''' <summary>
        ''' Category and Mode start at -1 rather than zero, so a fresh instance differs from one
        ''' assigned code 0; CloneBasic copies Category, but its result keeps Mode at -1.
        ''' </summary>
        Public Category As Integer = -1
        Public ItemType As Integer
        Public Mode As Integer = -1

        ''' <summary>
        ''' Copied by both Clone and CloneBasic.
        ''' </summary>
        Public BoringIndex As Integer


        '=============================================================================================================
        Public Const Slot0 As Integer = 0
        Public Const Slot1 As Integer = 1
        Public Const Slot2 As Integer = 2
        Public Const Slot3 As Integer = 3
        Public Const Slot4 As Integer = 4
        Public Const Slot5 As Integer = 5
        Public Const Slot6 As Integer = 6
        Public Const Slot7 As Integer = 7
        Public Const Slot8 As Integer = 8
        Public Const Slot9 As Integer = 9
        Public Const Slot10 As Integer = 10
        Public Const Slot11 As Integer = 11
        Public Const Slot12 As Integer = 12
        Public Const Slot13 As Integer = 13
        Public Const Slot14 As Integer = 14
        Public Const Slot15 As Integer = 15
        Public Const Slot16 As Integer = 16
        Public Const Slot17 As Integer = 17
        Public Const Slot18 As Integer = 18
        Public Const Slot19 As Integer = 19
        Public Const Slot20 As Integer = 20
        Public Const Slot21 As Integer = 21
        Public Const Slot22 As Integer = 22
        ''' <summary>
        ''' Slot22Alias shares the value 22 with Slot22, so the Slot names cover 0 to 22, the same
        ''' range as the cases in ReturnItemType and ReturnItemTypeUnits.
        ''' </summary>
        Public Const Slot22Alias As Integer = 22


        '=============================================================================================================
        Public Const Kind0 As Integer = 0
        Public Const Kind1 As Integer = 1
        Public Const Kind2 As Integer = 2
        Public Const Kind3 As Integer = 3
        Public Const Kind4 As Integer = 4
        Public Const Kind5 As Integer = 5
        Public Const Kind6 As Integer = 6
        Public Const Kind7 As Integer = 7
        Public Const Kind8 As Integer = 8
        Public Const Kind9 As Integer = 9
        Public Const Kind10 As Integer = 10
        Public Const Kind11 As Integer = 11
        Public Const Kind12 As Integer = 12
        Public Const Kind13 As Integer = 13
        Public Const Kind14 As Integer = 14
        Public Const Kind15 As Integer = 15
        Public Const Kind16 As Integer = 16
        Public Const Kind17 As Integer = 17
        Public Const Kind18 As Integer = 18
        Public Const Kind19 As Integer = 19
        Public Const Kind20 As Integer = 20
        Public Const Kind21 As Integer = 21
        Public Const Kind22 As Integer = 22
        Public Const Kind23 As Integer = 23
        Public Const Kind24 As Integer = 24
        Public Const Kind25 As Integer = 25
        Public Const Kind26 As Integer = 26
        Public Const Kind27 As Integer = 27
        Public Const Kind28 As Integer = 28
        Public Const Kind29 As Integer = 29
        Public Const Kind30 As Integer = 30
        Public Const Kind31 As Integer = 31
        Public Const Kind32 As Integer = 32
        Public Const Kind33 As Integer = 33
        Public Const Kind34 As Integer = 34
        Public Const Kind35 As Integer = 35
        Public Const Kind36 As Integer = 36
        Public Const Kind37 As Integer = 37
        Public Const Kind38 As Integer = 38
        Public Const Kind39 As Integer = 39
        Public Const Kind40 As Integer = 40
        Public Const Kind41 As Integer = 41
        Public Const Kind42 As Integer = 42
        Public Const Kind43 As Integer = 43
        Public Const Kind44 As Integer = 44
        Public Const Kind45 As Integer = 45
        ''' <summary>
        ''' Kind45Alias shares 45 with Kind45; the Kind names span 0 to 45, the range of input
        ''' indices handled by ReturnInputDBname, GetInputDescription and the other per-index
        ''' lookups.
        ''' </summary>
        Public Const Kind45Alias As Integer = 45


        '-----------------------------------

        Public Shared Function FindMax(ByRef points As List(Of DataPoint)) As Double

            ' The fallback BinaryResources.GetDouble(678) is returned when the list holds fewer
            ' than BinaryResources.GetInt(1) items; otherwise the element at index GetInt(1) seeds
            ' the running maximum and the loop widens it. The list is passed ByRef but never
            ' reassigned here.
            Dim result As Double = BinaryResources.GetDouble(678)

            If points.Count < BinaryResources.GetInt(1) Then Return result

            ' Seeding from an element rather than from the fallback keeps the fallback out of the
            ' comparison, so it cannot win over real values.
            result = points(BinaryResources.GetInt(1)).VAL

            ' Start, end and step all come from BinaryResources; the end bound is Count minus
            ' GetInt(0), so the last index visited depends on that value. Math.Max returns NaN if
            ' either argument is NaN, so one NaN VAL makes the result NaN from then on.
            For i As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                result = Math.Max(result, points(i).VAL)
            Next

            Return result

        End Function

        ''' <summary>
        ''' Mirror of FindMax using Math.Min: same fallback, same length guard, same seed index and
        ''' loop bounds, so a change to one belongs in both.
        ''' </summary>
        Public Shared Function FindMin(ByRef points As List(Of DataPoint)) As Double

            Dim result As Double = BinaryResources.GetDouble(678)

            If points.Count < BinaryResources.GetInt(1) Then Return result

            result = points(BinaryResources.GetInt(1)).VAL

            For i As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' As in FindMax, Math.Min returns NaN if either argument is NaN, so a single NaN
                ' VAL carries through to the result.
                result = Math.Min(result, points(i).VAL)
            Next

            Return result

        End Function

        ''' <summary>
        ''' For a list that is too short, returns the same fallback as FindMax and FindMin;
        ''' otherwise sums VAL over the loop range and divides by points.Count.
        ''' </summary>
        Public Shared Function FindAverage(ByRef points As List(Of DataPoint)) As Double

            Dim result As Double = BinaryResources.GetDouble(678)

            If points.Count < BinaryResources.GetInt(1) Then Return result

            ' Once the list is long enough, the running sum restarts from
            ' BinaryResources.GetDouble(8), so that value, not the fallback, is the base of the
            ' total.
            result = BinaryResources.GetDouble(8)

            For i As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                result += points(i).VAL
            Next

            ' The divisor is the full Count, not the number of iterations; the two agree only when
            ' the loop visits every element. With every element visited and a base adding nothing,
            ' values 2, 4 and 9 give 15 / 3 = 5.
            result /= points.Count

            Return result

        End Function

        ''' <summary>
        ''' Takes the mean from the caller, such as FindAverage's result for the same list. There is
        ''' no length guard here, so the list must be long enough for the loop range. Each visited
        ''' element adds Math.Sqrt of (VAL - average) raised to BinaryResources.GetDouble(11), and
        ''' the sum is divided by last + GetInt(0).
        ''' </summary>
        Public Shared Function FindStandardDeviation(ByRef points As List(Of DataPoint), ByRef average As Double) As Double

            ' last is the final loop index; the divisor adds GetInt(0) back to it, tying the
            ' divisor to the loop bounds rather than to Count.
            Dim last As Integer = points.Count - BinaryResources.GetInt(0)
            ' sum starts at zero because Visual Basic initialises a local Double to its default.
            Dim sum As Double

            For i As Integer = BinaryResources.GetInt(1) To last Step BinaryResources.GetInt(0)
                sum += Math.Sqrt((points(i).VAL - average) ^ BinaryResources.GetDouble(11))
            Next

            Return sum / (last + BinaryResources.GetInt(0))

        End Function

        ''' <summary>
        ''' Builds a new DataPoint carrying every scalar field and its own Inputs list. InputValue
        ''' is a Structure, so each Add stores a copy, and changing an Amount in the clone leaves
        ''' the source alone. Formula lines go into the new object's own FractionBuilder only when
        ''' copyXml is True.
        ''' </summary>
        Public Function Clone(ByVal copyXml As Boolean) As DataPoint

            Dim result As New DataPoint
            result.VAL = VAL
            result.OffsetX = Me.OffsetX
            result.OffsetY = Me.OffsetY
            result.OffsetZ = Me.OffsetZ
            result.Thickness = Me.Thickness
            result.Category = Me.Category
            result.ItemType = Me.ItemType
            result.Mode = Me.Mode
            result.BoringIndex = BoringIndex

            ' Adding entry by entry, instead of assigning the list, keeps the two objects from
            ' sharing one List instance.
            For Each invl As InputValue In Inputs
                result.Inputs.Add(invl)
            Next

            If copyXml Then
                ' Strings are immutable, so appending the same lines is enough to keep the copy
                ' unaffected by later edits to the source's Formulas list.
                For Each line As String In MyXML.Formulas
                    result.MyXML.Formulas.Add(line)
                Next
            End If

            Return result

        End Function

        ''' <summary>
        ''' Copies only the offsets, Thickness, Category and BoringIndex. VAL, ItemType, Inputs and
        ''' formulas keep their new-object state, and Mode stays -1. For a point with VAL 7 and two
        ''' inputs, the result has VAL 0 and an empty Inputs list.
        ''' </summary>
        Public Function CloneBasic() As DataPoint
            Return New DataPoint With {.OffsetX = Me.OffsetX, .OffsetY = Me.OffsetY, .OffsetZ = Me.OffsetZ, .Thickness = Me.Thickness, .Category = Me.Category, .BoringIndex = BoringIndex}
        End Function

        ''' <summary>
        ''' Maps an input index to a name built by TextDecoder.Decode with a per-index key. Indices
        ''' without a case, which include 26 and anything outside 0 to 45, return Nothing rather
        ''' than an empty string, so callers must handle Nothing. Cases 31 and 41 use the same key
        ''' and return the same text.
        ''' </summary>
        Shared Function ReturnInputDBname(ByRef index As Integer) As String


            Select Case index
                Case 0
                    Return TextDecoder.Decode("", 60560)
                Case 1
                    Return TextDecoder.Decode("", 60042)
                Case 2
                    Return TextDecoder.Decode("", 61833)
                Case 3
                    Return TextDecoder.Decode("", 61893)
                Case 4
                    Return TextDecoder.Decode("", 58726)
                Case 5
                    Return TextDecoder.Decode("", 61301)
                Case 6
                    Return TextDecoder.Decode("", 61638)
                Case 7
                    Return TextDecoder.Decode("", 59756)
                Case 8
                    Return TextDecoder.Decode("", 62992)
                Case 9
                    Return TextDecoder.Decode("", 62414)
                Case 10
                    Return TextDecoder.Decode("", 59483)
                Case 11
                    Return TextDecoder.Decode("", 59729)
                Case 12
                    Return TextDecoder.Decode("", 63186)
                Case 13
                    Return TextDecoder.Decode("", 57688)
                Case 14
                    Return TextDecoder.Decode("", 58749)
                Case 15
                    Return TextDecoder.Decode("", 59189)
                Case 16
                    Return TextDecoder.Decode("", 57700)
                Case 17
                    Return TextDecoder.Decode("", 60991)
                Case 18
                    Return TextDecoder.Decode("", 59062)
                Case 19
                    Return TextDecoder.Decode("", 59180)
                Case 20
                    Return TextDecoder.Decode("", 60849)
                Case 21
                    Return TextDecoder.Decode("", 59493)
                Case 22
                    Return TextDecoder.Decode("", 63423)
                Case 23
                    Return TextDecoder.Decode("", 60106)
                Case 24
                    Return TextDecoder.Decode("", 63086)
                Case 25
                    Return TextDecoder.Decode("", 57657)
                Case 27
                    Return TextDecoder.Decode("", 61023)
                Case 28
                    Return TextDecoder.Decode("", 62214)
                Case 29
                    Return TextDecoder.Decode("", 62735)
                Case 30
                    Return TextDecoder.Decode("", 60305)
                Case 31
                    Return TextDecoder.Decode("", 60664)
                Case 32
                    Return TextDecoder.Decode("", 60874)
                Case 33
                    Return TextDecoder.Decode("", 60146)
                Case 34
                    Return TextDecoder.Decode("", 58352)
                Case 35
                    Return TextDecoder.Decode("", 61712)
                Case 36
                    Return TextDecoder.Decode("", 61330)
                Case 37
                    Return TextDecoder.Decode("", 62754)
                Case 38
                    Return TextDecoder.Decode("", 58921)
                Case 39
                    Return TextDecoder.Decode("", 63141)
                Case 40
                    Return TextDecoder.Decode("", 60759)
                Case 41
                    Return TextDecoder.Decode("", 60664)
                Case 42
                    Return TextDecoder.Decode("", 57633)
                Case 43
                    Return TextDecoder.Decode("", 58160)
                Case 44
                    Return TextDecoder.Decode("", 61556)
                Case 45
                    Return TextDecoder.Decode("", 59662)

            End Select

            Return Nothing

        End Function

        ''' <summary>
        ''' Returns a description for an input index from one of two tables: MyIname True selects
        ''' the first, False the second. Both tables share many entries and return an empty string
        ''' for unknown indices, unlike ReturnInputDBname, which returns Nothing. Some entries join
        ''' GeometryHelpers.ConfigText values with decoded text, so they depend on those values at
        ''' call time.
        ''' </summary>
        Shared Function GetInputDescription(ByRef index As Integer, MyIname As Boolean) As String

            ' Every case in this branch returns, Case Else included, so the second Select runs
            ' only when MyIname is False.
            If MyIname Then

                Select Case index

                    Case 0 : Return TextDecoder.Decode("", 58069)
                    Case 1 : Return TextDecoder.Decode("", 60253)
                    Case 2 : Return TextDecoder.Decode("", 60920)
                    Case 3 : Return TextDecoder.Decode("", 58215)
                    Case 4 : Return GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59086)
                    Case 5 : Return GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 63534)
                    Case 6 : Return TextDecoder.Decode("", 59772)
                    Case 7 : Return TextDecoder.Decode("", 63521)
                    Case 8 : Return TextDecoder.Decode("", 61454)
                    Case 9 : Return TextDecoder.Decode("", 57837)
                    Case 10 : Return TextDecoder.Decode("", 63549)
                    Case 11 : Return GeometryHelpers.ConfigTextTwo
                    Case 12 : Return TextDecoder.Decode("", 61904)
                    Case 13 : Return TextDecoder.Decode("", 58909)
                    Case 14 : Return TextDecoder.Decode("", 58114)
                    Case 15 : Return TextDecoder.Decode("", 60366)
                    Case 16 : Return TextDecoder.Decode("", 59324)
                    Case 17 : Return TextDecoder.Decode("", 63061)
                    Case 18 : Return TextDecoder.Decode("", 58190)
                    Case 19 : Return GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 60683)
                    Case 20 : Return GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 62884)
                    Case 21 : Return TextDecoder.Decode("", 62999)
                    Case 22 : Return GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 62890)
                    Case 23 : Return GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 58454)
                    Case 24 : Return GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59611)
                    Case 25 : Return TextDecoder.Decode("", 59839)
                    Case 26 : Return TextDecoder.Decode("", 61041)
                    Case 27 : Return TextDecoder.Decode("", 63415)
                    Case 28 : Return TextDecoder.Decode("", 63732)
                    Case 29 : Return TextDecoder.Decode("", 62319)
                    Case 30 : Return TextDecoder.Decode("", 57429)
                    Case 31 : Return TextDecoder.Decode("", 61253)
                    Case 32 : Return TextDecoder.Decode("", 59878)
                    Case 33 : Return TextDecoder.Decode("", 62628)
                    Case 34 : Return TextDecoder.Decode("", 62775)
                    Case 35 : Return TextDecoder.Decode("", 63526)
                    Case 36 : Return TextDecoder.Decode("", 63158)
                    Case 37 : Return TextDecoder.Decode("", 57449)
                    Case 38 : Return TextDecoder.Decode("", 57815)
                    Case 39 : Return TextDecoder.Decode("", 62810)
                    Case 40 : Return TextDecoder.Decode("", 61588)
                    Case 41 : Return TextDecoder.Decode("", 61236)
                    Case 42 : Return TextDecoder.Decode("", 60320)
                    Case 43 : Return TextDecoder.Decode("", 57372) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 63276)
                    Case 44 : Return TextDecoder.Decode("", 60633)
                    Case 45 : Return TextDecoder.Decode("", 62534)


                    Case Else : Return ""
                End Select
            End If
            ' In this table, entries 19, 20, 22, 23 and 24 put a decoded prefix before the
            ' GeometryHelpers text that the first table starts with; entry 24 also ends with
            ' different text.
            Select Case index

                Case 0 : Return TextDecoder.Decode("", 58069)
                Case 1 : Return TextDecoder.Decode("", 60253)
                Case 2 : Return TextDecoder.Decode("", 60920)
                Case 3 : Return TextDecoder.Decode("", 62268)
                Case 4 : Return GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59086)
                Case 5 : Return GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 63534)
                Case 6 : Return TextDecoder.Decode("", 59772)
                Case 7 : Return TextDecoder.Decode("", 58181)
                Case 8 : Return TextDecoder.Decode("", 63583)
                Case 9 : Return TextDecoder.Decode("", 57837)
                Case 10 : Return TextDecoder.Decode("", 63549)
                Case 11 : Return GeometryHelpers.ConfigTextTwo
                Case 12 : Return TextDecoder.Decode("", 57541)
                Case 13 : Return TextDecoder.Decode("", 61346)
                Case 14 : Return TextDecoder.Decode("", 63360)
                Case 15 : Return TextDecoder.Decode("", 58954)
                Case 16 : Return TextDecoder.Decode("", 58081)
                Case 17 : Return TextDecoder.Decode("", 63126)
                Case 18 : Return TextDecoder.Decode("", 63632)
                Case 19 : Return TextDecoder.Decode("", 60106) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 60683)
                Case 20 : Return TextDecoder.Decode("", 61168) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 62884)
                Case 21 : Return TextDecoder.Decode("", 63091)
                Case 22 : Return TextDecoder.Decode("", 57509) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 62890)
                Case 23 : Return TextDecoder.Decode("", 61569) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 58454)
                Case 24 : Return TextDecoder.Decode("", 61129) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 62967)
                Case 25 : Return TextDecoder.Decode("", 58831)
                Case 26 : Return TextDecoder.Decode("", 62861)
                Case 27 : Return TextDecoder.Decode("", 62203)
                Case 28 : Return TextDecoder.Decode("", 58737)
                Case 29 : Return TextDecoder.Decode("", 60923)
                Case 30 : Return TextDecoder.Decode("", 58895)
                Case 31 : Return TextDecoder.Decode("", 63049)
                Case 32 : Return TextDecoder.Decode("", 63088)
                Case 33 : Return TextDecoder.Decode("", 63117)
                Case 34 : Return TextDecoder.Decode("", 60719)
                Case 35 : Return TextDecoder.Decode("", 58215)
                Case 36 : Return TextDecoder.Decode("", 60664)
                Case 37 : Return TextDecoder.Decode("", 63681)
                Case 38 : Return TextDecoder.Decode("", 61368)
                Case 39 : Return TextDecoder.Decode("", 59359)
                Case 40 : Return TextDecoder.Decode("", 58268)
                Case 41 : Return TextDecoder.Decode("", 62429)
                Case 42 : Return TextDecoder.Decode("", 60087)
                Case 43 : Return TextDecoder.Decode("", 61360)
                Case 44 : Return TextDecoder.Decode("", 57853)
                Case 45 : Return TextDecoder.Decode("", 57354)


                Case Else : Return ""
            End Select

        End Function

        ''' <summary>
        ''' Gives the rounding digit count for an input index. Most entries are fixed
        ''' BinaryResources values. Entries 4, 5, 16 and 21 add BinaryResources.GetInt(3) to the
        ''' project's GeneralInfo.RoundingDigits, and 22 to 24 use RoundingDigits alone, so these
        ''' follow the current project setting. Unlisted indices get BinaryResources.GetInt(21).
        ''' </summary>
        Shared Function ReturnRoundDigits(ByRef index As Integer) As Integer
            Select Case index
                Case 0 : Return BinaryResources.GetInt(3)
                Case 1 : Return BinaryResources.GetInt(3)
                Case 2 : Return BinaryResources.GetInt(3)
                Case 3 : Return BinaryResources.GetInt(3)
                Case 11 : Return BinaryResources.GetInt(3)
                ' Reads the current project's RoundingDigits on every call rather than caching it,
                ' so a change to that setting shows up at once.
                Case 4 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)
                Case 5 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)
                Case 6 : Return BinaryResources.GetInt(2)
                Case 7 : Return BinaryResources.GetInt(0)
                Case 13 : Return BinaryResources.GetInt(0)
                Case 8 : Return BinaryResources.GetInt(0)
                Case 9 : Return BinaryResources.GetInt(3)
                Case 10 : Return BinaryResources.GetInt(3)
                Case 12 : Return BinaryResources.GetInt(2)
                Case 14 : Return BinaryResources.GetInt(2)
                Case 15 : Return BinaryResources.GetInt(3)
                Case 16 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)
                Case 17 : Return BinaryResources.GetInt(0)
                Case 18 : Return BinaryResources.GetInt(0)
                Case 19 : Return BinaryResources.GetInt(15)
                Case 20 : Return BinaryResources.GetInt(15)
                Case 21 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)
                Case 22 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits
                Case 23 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits
                Case 24 : Return CountryLookup.Project3D.GeneralInfo.RoundingDigits
                Case 25 : Return BinaryResources.GetInt(3)
                Case 26 : Return BinaryResources.GetInt(2)
                Case 38 : Return BinaryResources.GetInt(1)
                Case 39 : Return BinaryResources.GetInt(3)
                Case 40 : Return BinaryResources.GetInt(3)
                ' Cases 41 and 45 convert decoded text with CInt, which throws
                ' InvalidCastException if the text is not numeric.
                Case 41 : Return CInt(TextDecoder.Decode("", 61461))
                Case 42 : Return BinaryResources.GetInt(2)
                Case 43 : Return BinaryResources.GetInt(15)
                Case 44 : Return BinaryResources.GetInt(15)
                Case 45 : Return CInt(TextDecoder.Decode("", 60257))

                Case Else : Return BinaryResources.GetInt(21)
            End Select
        End Function

        ''' <summary>
        ''' Returns the unit label for an input index from the project's settings in units. Some
        ''' cases return a field of units such as Grade, Panel, Solvent, Thickness or Coating, and
        ''' others return fixed decoded text. Indices 0, 1, 9 and 10 choose between two texts by
        ''' units.UnitSystem. Index 38 and any unlisted index, such as 26 or 42 to 44, return an
        ''' empty string.
        ''' </summary>
        Shared Function ReturnUnits(ByRef index As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2) As String

            Select Case index

                Case 0, 1, 9, 10
                    ' Only a UnitSystem equal to BinaryResources.GetInt(0) takes the first text;
                    ' every other value takes the second.
                    If units.UnitSystem = BinaryResources.GetInt(0) Then
                        Return TextDecoder.Decode("", 63387)
                    Else
                        Return TextDecoder.Decode("", 60931)
                    End If

                Case 2 : Return TextDecoder.Decode("", 63397)
                Case 3 : Return TextDecoder.Decode("", 60074)
                Case 11 : Return TextDecoder.Decode("", 59194)
                Case 4, 5 : Return units.Grade
                Case 6 : Return units.Panel
                Case 7, 13, 8 : Return TextDecoder.Decode("", 60074)
                Case 12 : Return units.Solvent
                Case 14 : Return TextDecoder.Decode("", 63397)
                Case 15 : Return TextDecoder.Decode("", 59501)
                Case 16 : Return units.Thickness
                Case 17, 18 : Return TextDecoder.Decode("", 61954)
                Case 19, 20 : Return TextDecoder.Decode("", 60074)
                Case 21 : Return units.Thickness
                Case 22, 23, 24 : Return units.Coating
                Case 25 : Return TextDecoder.Decode("", 60074)
                Case 27 : Return TextDecoder.Decode("", 60074)
                Case 28 : Return TextDecoder.Decode("", 60074)
                Case 29 : Return TextDecoder.Decode("", 60074)
                Case 30 : Return TextDecoder.Decode("", 60074)
                Case 31 : Return TextDecoder.Decode("", 60074)
                Case 32 : Return TextDecoder.Decode("", 60074)
                Case 33 : Return TextDecoder.Decode("", 60074)
                Case 34 : Return TextDecoder.Decode("", 60074)
                Case 35 : Return TextDecoder.Decode("", 60074)
                Case 36 : Return TextDecoder.Decode("", 60074)
                Case 37 : Return TextDecoder.Decode("", 60074)
                Case 38 : Return ""
                Case 39 : Return TextDecoder.Decode("", 57757)
                Case 40 : Return TextDecoder.Decode("", 57757)
                Case 41 : Return units.Grade
                Case 45
                    ' Index 45 appends decoded text to the Panel unit, matching
                    ' ReturnConversionFactor, which raises u.L to a power for this index instead
                    ' of using it directly.
                    Return units.Panel & TextDecoder.Decode("", 61618)
                Case Else : Return ""

            End Select

        End Function

        ''' <summary>
        ''' Instance shortcut that looks up this point's own ItemType in the shared ReturnItemType
        ''' table.
        ''' </summary>
        Function ReturnItemType() As String
            Return ReturnItemType(Me.ItemType)
        End Function

        ''' <summary>
        ''' Gives the multiplier ModifyUnits applies to an input's Amount. Indices tied to a
        ''' quantity return the matching UnitConversion member, such as SectionModulus for 4 and 5,
        ''' L for 6 or D for 22 to 24. The rest, including any unlisted index, return
        ''' BinaryResources.GetDouble(9). For an input of type 6 with Amount 3 and u.L 2,
        ''' ModifyUnits stores 6.
        ''' </summary>
        Shared Function ReturnConversionFactor(ByRef index As Integer, ByRef u As UnitConversions.UnitConversion) As Double

            ' r is the Case Else result and is the same value several explicit cases return, so
            ' listing an index with GetDouble(9) or leaving it out gives the same factor.
            Dim r As Double = BinaryResources.GetDouble(9)

            Select Case index

                Case 2 : Return BinaryResources.GetDouble(9)
                Case 3 : Return BinaryResources.GetDouble(9)
                Case 11 : Return BinaryResources.GetDouble(9)
                Case 4, 5 : Return u.SectionModulus
                Case 6 : Return u.L
                Case 12 : Return u.DensityFactor
                Case 14 : Return BinaryResources.GetDouble(9)
                Case 15 : Return BinaryResources.GetDouble(9)
                Case 16 : Return u.CohesionCoefficient
                Case 17 : Return BinaryResources.GetDouble(9)
                Case 18 : Return u.DensityFactor
                Case 19, 20 : Return BinaryResources.GetDouble(9)
                Case 21 : Return u.CohesionCoefficient
                Case 22, 23, 24 : Return u.D
                Case 25 : Return BinaryResources.GetDouble(9)
                ' CDbl on decoded text throws InvalidCastException if the text is not a number,
                ' and it parses with the current culture's decimal separator.
                Case 41 : Return CDbl(TextDecoder.Decode("", 63262))

                ' Raises the length factor u.L to BinaryResources.GetDouble(11), the same exponent
                ' FindStandardDeviation uses, rather than returning L directly.
                Case 45 : Return u.L ^ BinaryResources.GetDouble(11)
                Case Else : Return r

            End Select

        End Function

        ''' <summary>
        ''' Maps an item type code from 0 to 22 to a label, some built from
        ''' GeometryHelpers.ConfigText values plus decoded text; any other code returns an empty
        ''' string.
        ''' </summary>
        Shared Function ReturnItemType(ByRef index As Integer) As String

            Select Case index

                Case 0 : Return GeometryHelpers.ConfigTextTwo
                Case 1 : Return TextDecoder.Decode("", 62713)
                Case 2 : Return GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 57817)
                Case 3 : Return TextDecoder.Decode("", 60641)
                Case 4 : Return TextDecoder.Decode("", 62129)
                Case 5 : Return TextDecoder.Decode("", 57937)
                Case 6 : Return GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 58834)
                Case 7 : Return TextDecoder.Decode("", 57550)
                Case 8 : Return TextDecoder.Decode("", 58848)
                Case 9 : Return TextDecoder.Decode("", 61762)
                Case 10 : Return GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59044)
                Case 11 : Return TextDecoder.Decode("", 60837)
                Case 12 : Return TextDecoder.Decode("", 61158)
                Case 13 : Return TextDecoder.Decode("", 63236)
                Case 14 : Return TextDecoder.Decode("", 59604)
                Case 15 : Return TextDecoder.Decode("", 62387)
                Case 16 : Return TextDecoder.Decode("", 61885)
                Case 17 : Return TextDecoder.Decode("", 61602)
                Case 18 : Return TextDecoder.Decode("", 61876)
                Case 19 : Return TextDecoder.Decode("", 59582)
                Case 20 : Return TextDecoder.Decode("", 57819)
                Case 21 : Return TextDecoder.Decode("", 62543)
                Case 22 : Return TextDecoder.Decode("", 58655)
                Case Else : Return ""
            End Select

        End Function

        ''' <summary>
        ''' Unit label for an item type code. The parameter order is units first and index second,
        ''' the reverse of ReturnUnits. Code 7 gives decoded text when units.UnitSystem equals
        ''' BinaryResources.GetInt(0) and the Grade unit otherwise, the same UnitSystem test
        ''' ReturnUnits uses.
        ''' </summary>
        Shared Function ReturnItemTypeUnits(ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef index As Integer) As String


            Select Case index

                Case 0 : Return TextDecoder.Decode("", 62890)
                Case 1 : Return units.Thickness
                Case 2 : Return units.Coating
                Case 3 : Return units.Thickness
                Case 4 : Return units.Grade
                Case 5 : Return TextDecoder.Decode("", 63147)
                Case 6 : Return TextDecoder.Decode("", 63216)
                Case 7 : Return If(units.UnitSystem = BinaryResources.GetInt(0), TextDecoder.Decode("", 62853), units.Grade)
                Case 8 : Return TextDecoder.Decode("", 63216)
                Case 9 : Return units.Finishing
                Case 10 : Return units.Grade
                Case 11 : Return TextDecoder.Decode("", 63216)
                Case 12 : Return TextDecoder.Decode("", 63216)
                Case 13 : Return TextDecoder.Decode("", 63216)
                Case 14 : Return TextDecoder.Decode("", 62680)
                Case 15 : Return TextDecoder.Decode("", 63216)
                Case 16 : Return TextDecoder.Decode("", 63216)
                Case 17 : Return TextDecoder.Decode("", 63216)
                Case 18 : Return TextDecoder.Decode("", 63147)
                Case 19 : Return TextDecoder.Decode("", 63216)
                Case 20 : Return TextDecoder.Decode("", 63216)
                Case 21 : Return units.Grade
                Case 22 : Return units.Panel & TextDecoder.Decode("", 58000)
                Case Else : Return ""
            End Select

        End Function

        ''' <summary>
        ''' Returns the first entry in Inputs whose Type equals index. When none matches, the
        ''' function's own return variable comes back with Type -1 and Amount 0. For Inputs of types
        ''' 4 and 12, asking for 7 gives Type -1 and Amount 0. The result is a Structure copy, so
        ''' changing it does not change Inputs.
        ''' </summary>
        Function ReturnInputValByType(ByRef index As Integer) As InputValue

            ' Setting Type on the implicit return variable first makes the no-match result
            ' recognisable; without it, an absent input would look like one of Type 0.
            ReturnInputValByType.Type = -1

            For Each vl As InputValue In Me.Inputs

                If vl.Type = index Then Return vl

            Next

        End Function


        ''' <summary>
        ''' Converts this point to other units. The four length fields are multiplied by u.L and,
        ''' when DoRound is set, rounded to u.h decimal places. Each input Amount is then multiplied
        ''' by the factor ReturnConversionFactor gives for its Type. A second call converts again,
        ''' compounding the factors. For OffsetX 1.2346 with u.L 10 and u.h 2, the result is 12.35.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            OffsetX *= u.L
            OffsetY *= u.L
            OffsetZ *= u.L
            Thickness *= u.L

            Dim MyConv As Double

            ' Rounding comes after scaling, so u.h applies to the converted values; Math.Round
            ' defaults to banker's rounding, so exact halves go to the even digit.
            If DoRound Then
                OffsetX = Math.Round(OffsetX, u.h)
                OffsetY = Math.Round(OffsetY, u.h)
                OffsetZ = Math.Round(OffsetZ, u.h)
                Thickness = Math.Round(Thickness, u.h)
            End If

            ' An index loop is used instead of For Each because each changed structure has to be
            ' written back by position.
            For i As Integer = 0 To Me.Inputs.Count - 1

                ' Reading a Structure from a List gives a copy, so invl is changed locally and
                ' then stored back.
                Dim invl As InputValue = Me.Inputs(i)

                MyConv = ReturnConversionFactor(invl.Type, u)

                invl.Amount *= MyConv

                ' Without this write-back, the multiplied Amount would be lost, because the list
                ' would still hold the old copy.
                Me.Inputs(i) = invl

            Next

        End Sub

    End Class

    ''' <summary>
    ''' A typed amount. Type is the input index the per-index lookups take, and Amount is the value
    ''' ModifyUnits scales. As a Structure, it is copied on assignment, when read from a List and
    ''' when added to one.
    ''' </summary>
    Public Structure InputValue
        Public Amount As Double
        Public Type As Integer
    End Structure
End Module
