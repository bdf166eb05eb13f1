' Turns a project JSON document into a flat array of per-pile records, one for each pile that has
' both sections and soil layers. TransformAll parses the text, hands the root to TransformObject
' and serializes either the whole array or one chosen record without indentation. TransformObject
' reads project-level values once, then walks groups and their piles. Into every record it copies
' those values beside a derived pile object (length, geometry, ratios) and a soil object built
' from SampleSoilSeries2's layer arrays plus SptRecordsToSeries' series. JSON lookups mostly go
' through the ToNum, ToDbl, ToInt, ToBool and ToStr helpers, which substitute defaults for
' missing, null or unparsable tokens instead of raising.
Imports System.Globalization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Holds no mutable module-level fields; each function works only from its arguments and the values
''' returned by TextDecoder and BinaryResources.
''' </summary>
Module PileDataTransformer

    Private Const Gravity As Double = 9.81

    ''' <summary>
    ''' An index of -1 (the default) or any lower value returns the whole array. A value of 0 or
    ''' more selects one record and must be below the record count, otherwise the JArray indexer
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function TransformAll(json As String, Optional index As Integer = -1) As String
        Dim records As JArray = TransformObject(JObject.Parse(json))
        ' Input with no qualifying piles returns Nothing rather than an empty JSON array string,
        ' so callers must check for Nothing.
        If records.Count > 0 Then
            If index > -1 Then
                ' These six lookups are evaluated only for their effect: a key absent from the
                ' chosen record gives Nothing, and calling ToString on it raises
                ' NullReferenceException, so a record lacking any of these keys stops the call
                ' before serialization.
                records(index)(TextDecoder.Decode("", 62829)).ToString()
                records(index)(TextDecoder.Decode("", 62318)).ToString()
                records(index)(TextDecoder.Decode("", 59427)).ToString()
                records(index)(TextDecoder.Decode("", 57689)).ToString()
                records(index)(TextDecoder.Decode("", 61629)).ToString()
                records(index)(TextDecoder.Decode("", 58859)).ToString()
            End If
            If index > -1 Then
                ' Formatting.None emits compact JSON with no whitespace between tokens.
                Return records(index).ToString(Formatting.None)
            Else
                Return records.ToString(Formatting.None)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an empty array, never Nothing, when the project object or its group array is
    ''' missing; TransformAll turns that empty array into Nothing.
    ''' </summary>
    Public Function TransformObject(root As JObject) As JArray
        Dim result As New JArray()
        ' TryCast makes a project value that is an array or a scalar behave the same as a missing
        ' one.
        Dim project As JObject = TryCast(root(TextDecoder.Decode("", 60431)), JObject)
        If project Is Nothing Then
            Return result
        End If

        ' PropCI tries each name in turn; whatever token it finds is attached to every record
        ' under the second name.
        Dim extra As JToken = PropCI(root, TextDecoder.Decode("", 61863), TextDecoder.Decode("", 61993))
        Dim groups As JArray = TryCast(project(TextDecoder.Decode("", 60113)), JArray)
        ' Read once and copied unchanged into every record built below.
        Dim projectValue1 As Double = CDbl(project(TextDecoder.Decode("", 63177)))
        Dim projectValue2 As Double = CDbl(project(TextDecoder.Decode("", 61073)))
        Dim projectText1 As String = CStr(project(TextDecoder.Decode("", 62966)))
        Dim projectText2 As String = CStr(project(TextDecoder.Decode("", 60192)))
        Dim projectText3 As String = CStr(project(TextDecoder.Decode("", 61696)))
        Dim projectText4 As String = CStr(project(TextDecoder.Decode("", 58712)))

        If groups Is Nothing Then
            Return result
        End If

        ' OfType(Of JObject) skips array entries that are not objects, here and for piles.
        For Each group As JObject In groups.OfType(Of JObject)()
            Dim piles As JArray = TryCast(group(TextDecoder.Decode("", 60235)), JArray)
            If piles IsNot Nothing Then
                For Each pile As JObject In piles.OfType(Of JObject)()
                    Dim details As JObject = TryCast(pile(TextDecoder.Decode("", 60411)), JObject)
                    ' Missing or non-array sections, info lists and soil layers become empty
                    ' arrays, so the emptiness test below handles absent and empty alike.
                    Dim sections As JArray = If(TryCast(details?(TextDecoder.Decode("", 62544)), JArray), New JArray())
                    Dim infoList As JArray = If(TryCast(pile(TextDecoder.Decode("", 60972)), JArray), New JArray())
                    Dim soilLayers As JArray = If(TryCast(pile(TextDecoder.Decode("", 62523)), JArray), New JArray())

                    ' Piles without at least one section and one soil layer produce no record;
                    ' this test is also what guarantees sections(0) exists further down.
                    If sections.Count <> 0 AndAlso soilLayers.Count <> 0 Then
                        ' Only the first info entry is used; an empty info list gives a fresh
                        ' empty object, so its lookups return Nothing and the defaults apply.
                        Dim info As JObject = If(infoList.Count > 0, TryCast(infoList(0), JObject), New JObject())
                        ' headLevel comes from the info entry if that key is present, otherwise
                        ' from the nested details value, otherwise 0; the two-argument If picks
                        ' the first token that is not Nothing.
                        Dim headLevel As Double = ToNum(If(info(TextDecoder.Decode("", 61528)), If(details IsNot Nothing, details(TextDecoder.Decode("", 58404))?(TextDecoder.Decode("", 58783)), Nothing)), 0)
                        Dim refLevel As Double = headLevel

                        ' refLevel starts as headLevel and is replaced by the nested details value
                        ' when that path exists and CDbl accepts its text; any failure, such as
                        ' missing details, keeps headLevel.
                        Try
                            refLevel = CDbl(details(TextDecoder.Decode("", 58404))(TextDecoder.Decode("", 58783)).ToString())
                        Catch ex As Exception
                        End Try

                        ' When the info entry has no tip value, tipLevel defaults to headLevel
                        ' offset by BinaryResources.GetDouble(485).
                        Dim tipLevel As Double = ToNum(info?(TextDecoder.Decode("", 62512))?(TextDecoder.Decode("", 57708)), headLevel + BinaryResources.GetDouble(485))
                        ' The sections list is non-empty here, so PileLengthFromSections returns
                        ' either a maximum or a sum.
                        Dim pileLength As Double = PileLengthFromSections(sections)
                        ' Only the first section's value is reported; later sections are also
                        ' ignored by the geometry below.
                        Dim sectionValue As Double = ToNum(sections(0)?(TextDecoder.Decode("", 63683))?(TextDecoder.Decode("", 63462)), 0)
                        Dim dimsText As String = ToStr(info?(TextDecoder.Decode("", 61629))?(TextDecoder.Decode("", 60045))?(TextDecoder.Decode("", 60654)))

                        Dim perimeter As Double
                        Dim area As Double
                        Dim diameter As Double
                        ' Any geometry failure, whether unparsable rectangle text or a
                        ' non-rectangular shape without a positive outer size, zeroes all three
                        ' values instead of dropping the pile.
                        Try
                            Dim geometry As (Double, Double, Double) = OuterPerimeterAndArea(TryCast(sections(0), JObject), dimsText)
                            perimeter = geometry.Item1
                            area = geometry.Item2
                            diameter = geometry.Item3
                        Catch ex As Exception
                            perimeter = 0
                            area = 0
                            diameter = 0
                        End Try

                        ' The explicit zero token keeps ToNum from ever receiving Nothing; a
                        ' missing path yields 0 either way.
                        Dim extraValue As Double = ToNum(If(info(TextDecoder.Decode("", 62827))?(TextDecoder.Decode("", 57350))?(TextDecoder.Decode("", 61858)), CType(0.0, JToken)), 0)
                        ' pileLength 15 and diameter 0.6 give 25; a zero diameter, as left by a
                        ' geometry failure, gives 0 instead of dividing by zero.
                        Dim lengthToDiameter As Double = If(diameter > 0, pileLength / diameter, 0.0)
                        ' ToBool accepts several spellings and falls back to False for missing or
                        ' unrecognized text.
                        Dim flagValue As Boolean = ToBool(details?(TextDecoder.Decode("", 57392))?(TextDecoder.Decode("", 63419)), False)
                        Dim areaValue As Double = If(flagValue, area, Math.Max(area, 0.0))
                        Dim detailText As String = ToStr(details?(TextDecoder.Decode("", 59928)))
                        ' Clamped at zero so a tip above the head never gives a negative
                        ' difference.
                        Dim levelDiff As Double = Math.Max(0.0, headLevel - tipLevel)
                        Dim zeroValue As Double = 0
                        ' A percentage of pile length: head 10, tip -5 and length 15 give a
                        ' difference of 15 and a ratio of 100; zero length gives 0.
                        Dim levelRatio As Double = If(pileLength > 0, levelDiff / pileLength * 100, 0.0)
                        Dim soilSeries As JObject = SampleSoilSeries2(soilLayers, headLevel, tipLevel, pileLength, refLevel)
                        ' A missing or non-object value under this key gives an empty series.
                        Dim sptSeries As JArray = SptRecordsToSeries(TryCast(pile(TextDecoder.Decode("", 57384)), JObject), pileLength)

                        Dim pileObj As New JObject() From {
                            {TextDecoder.Decode("", 63449), pileLength},
                            {TextDecoder.Decode("", 63462), sectionValue},
                            {TextDecoder.Decode("", 59595), areaValue},
                            {TextDecoder.Decode("", 58453), extraValue},
                            {TextDecoder.Decode("", 58733), perimeter},
                            {TextDecoder.Decode("", 58900), diameter},
                            {TextDecoder.Decode("", 63633), lengthToDiameter},
                            {TextDecoder.Decode("", 59928), detailText},
                            {TextDecoder.Decode("", 61506), flagValue},
                            {TextDecoder.Decode("", 63640), zeroValue},
                            {TextDecoder.Decode("", 60056), levelRatio}
                        }
                        ' The JObject copy constructor puts the series properties into a new
                        ' object, so adding the extra series below leaves soilSeries unchanged.
                        Dim soilObj As New JObject(soilSeries)
                        soilObj(TextDecoder.Decode("", 63512)) = sptSeries

                        ' Every record repeats the same project-level texts and values, so each
                        ' record stands on its own.
                        Dim record As New JObject() From {
                            {TextDecoder.Decode("", 61556), projectText1},
                            {TextDecoder.Decode("", 62708), projectText2},
                            {TextDecoder.Decode("", 62616), projectText3},
                            {TextDecoder.Decode("", 61604), projectText4},
                            {TextDecoder.Decode("", 59809), projectValue1},
                            {TextDecoder.Decode("", 63642), projectValue2},
                            {TextDecoder.Decode("", 63193), pileObj},
                            {TextDecoder.Decode("", 61255), soilObj}
                        }
                        ' Added only when PropCI found a token, so records from inputs without it
                        ' lack that key entirely.
                        If extra IsNot Nothing Then
                            record(TextDecoder.Decode("", 61993)) = extra
                        End If
                        ' Records are appended in group order, then in pile order within a group.
                        result.Add(record)
                    End If
                Next
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' JSON null and absent tokens both become an empty string; other tokens use JToken.ToString,
    ''' which gives the raw text of a string value but JSON text for objects and arrays.
    ''' </summary>
    Private Function ToStr(token As JToken) As String
        If token Is Nothing OrElse token.Type = JTokenType.Null Then
            Return String.Empty
        Else
            Return token.ToString()
        End If
    End Function

    ''' <summary>
    ''' Comparison is on trimmed, lower-cased text, so a JSON boolean token and a string pass
    ''' through the same checks; text matched by neither list nor Boolean.TryParse returns
    ''' defaultValue.
    ''' </summary>
    Private Function ToBool(token As JToken, Optional defaultValue As Boolean = False) As Boolean
        If token Is Nothing OrElse token.Type = JTokenType.Null Then
            Return defaultValue
        End If

        Dim text As String = token.ToString().Trim().ToLowerInvariant()
        ' Three decoded spellings map to True and three to False before the general parse is
        ' tried.
        If text = TextDecoder.Decode("", 59621) OrElse text = TextDecoder.Decode("", 62616) OrElse text = TextDecoder.Decode("", 63672) Then
            Return True
        ElseIf text = TextDecoder.Decode("", 59675) OrElse text = TextDecoder.Decode("", 63316) OrElse text = TextDecoder.Decode("", 59514) Then
            Return False
        Else
            Dim parsed As Boolean
            If Boolean.TryParse(text, parsed) Then
                Return parsed
            Else
                Return defaultValue
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike ToNum, this parses the text form of any token type, so a JSON boolean's text "True"
    ''' fails to parse and yields defaultValue rather than 1.
    ''' </summary>
    Private Function ToDbl(token As JToken, Optional defaultValue As Double = 0) As Double
        If token Is Nothing OrElse token.Type = JTokenType.Null Then
            Return defaultValue
        End If

        Dim text As String = token.ToString().Trim()
        ' Whitespace-only text also returns the default, because it is trimmed first.
        If text = "" Then
            Return defaultValue
        End If

        Dim parsed As Double
        ' Parsing uses the invariant culture, so the decimal separator is a period whatever the
        ' machine locale; the NumberStyles value from BinaryResources.GetInt(445) is shared with
        ' ToNum, ToInt and ParseCircDims.
        If Double.TryParse(text, CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' Divides by 100, so 40 becomes 0.4 and 250 becomes 2.5.
    ''' </summary>
    Private Function CmToM(value As Double) As Double
        Return value / 100
    End Function

    ''' <summary>
    ''' Text is lower-cased, two decoded substrings are removed, and the rest is split on the
    ''' character from BinaryResources.GetInt(38); the first two parts become width and height, each
    ''' divided by 100.
    ''' </summary>
    Private Function ParseRectDims(text As String) As (Double, Double)
        Dim cleaned As String = text.ToLowerInvariant().Replace(TextDecoder.Decode("", 59213), "").Replace(TextDecoder.Decode("", 63298), "")
        Dim parts As String() = cleaned.Split(ChrW(BinaryResources.GetInt(38)))
        ' Double.Parse throws on malformed text and parts(1) throws when no separator is present;
        ' OuterPerimeterAndArea lets these reach TransformObject, which zeroes the geometry.
        Dim width As Double = Double.Parse(parts(0), CultureInfo.InvariantCulture)
        Dim height As Double = Double.Parse(parts(1), CultureInfo.InvariantCulture)
        Return (CmToM(width), CmToM(height))
    End Function

    ''' <summary>
    ''' Returns outer and inner sizes divided by 100; blank text, or text with neither recognized
    ''' marker, returns (0, 0).
    ''' </summary>
    Private Function ParseCircDims(text As String) As (Double, Double)
        If String.IsNullOrWhiteSpace(text) Then
            Return (0.0, 0.0)
        End If

        Dim cleaned As String = text.Replace(TextDecoder.Decode("", 60149), "").ToLowerInvariant()
        Dim outer As Double = 0
        Dim inner As Double = 0

        ' With the first marker, the text is split on the character from
        ' BinaryResources.GetInt(259). Each part starting with a marker is parsed after skipping a
        ' fixed prefix length and removing a decoded substring.
        If cleaned.Contains(TextDecoder.Decode("", 59222)) Then
            Dim parts As String() = cleaned.Split(ChrW(BinaryResources.GetInt(259)))
            For Each part As String In parts
                If part.StartsWith(TextDecoder.Decode("", 59222)) Then
                    ' Double.TryParse sets its output to 0 on failure, so an unparsable part
                    ' resets outer to 0 even if an earlier part had set it.
                    If Double.TryParse(part.Substring(BinaryResources.GetInt(16)).Replace(TextDecoder.Decode("", 57404), ""), CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, outer) Then
                        outer /= 100
                    End If
                ElseIf part.StartsWith(TextDecoder.Decode("", 57911)) AndAlso Double.TryParse(part.Substring(BinaryResources.GetInt(15)).Replace(TextDecoder.Decode("", 57404), ""), CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, inner) Then
                    inner /= 100
                End If
            Next
        ElseIf cleaned.Contains(TextDecoder.Decode("", 62736)) Then
            Dim pos As Integer = cleaned.IndexOf(TextDecoder.Decode("", 62736))
            If pos >= 0 Then
                ' Skips exactly two characters past the start of the marker, then cuts the rest at
                ' the first occurrence of the decoded terminator before parsing; inner is always 0
                ' in this form.
                Dim rest As String = cleaned.Substring(pos + 2)
                If rest.Contains(TextDecoder.Decode("", 57404)) Then
                    rest = rest.Substring(0, rest.IndexOf(TextDecoder.Decode("", 57404)))
                End If
                Dim value As Double
                If Double.TryParse(rest, CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, value) Then
                    outer = value / 100
                End If
                inner = 0
            End If
        End If

        Return (outer, inner)
    End Function

    ''' <summary>
    ''' Takes the largest per-section length, dropping NaN values whether parsed or supplied by the
    ''' default BinaryResources.GetDouble(678); values 12 and 15 give 15. Only when none survives is
    ''' a second field summed, missing ones counting 0, so 4 and 6 give 10.
    ''' </summary>
    Private Function PileLengthFromSections(sections As JArray) As Double
        Dim lengths As List(Of Double) = sections.OfType(Of JObject)().Select(Function(sec) ToNum(sec?(TextDecoder.Decode("", 63178)), BinaryResources.GetDouble(678))).Where(Function(x) Not Double.IsNaN(x)).ToList()
        If lengths.Any() Then
            Return lengths.Max()
        Else
            Return sections.OfType(Of JObject)().Select(Function(sec) ToNum(sec?(TextDecoder.Decode("", 62469)), 0)).ToList().Sum()
        End If
    End Function

    ''' <summary>
    ''' Returns (perimeter, area, diameter). If the shape text contains the decoded marker, that
    ''' same shape text is parsed as rectangle dimensions; otherwise the outer size parsed from dims
    ''' is used as a circle diameter.
    ''' </summary>
    Private Function OuterPerimeterAndArea(section As JObject, dims As String) As (Double, Double, Double)
        Dim shape As String = ToStr(section?(TextDecoder.Decode("", 57667))?(TextDecoder.Decode("", 62702))).ToLowerInvariant()
        Dim outer As Double = 0
        Dim inner As Double = 0

        ' Parse errors in dims are swallowed, leaving outer at 0, which matters only for the
        ' circular branch.
        If Not String.IsNullOrWhiteSpace(dims) Then
            Try
                Dim parsed As (Double, Double) = ParseCircDims(dims)
                outer = parsed.Item1
                inner = parsed.Item2
            Catch ex As Exception
            End Try
        End If

        If shape.Contains(TextDecoder.Decode("", 57995)) Then
            Dim rectDims As (Double, Double) = ParseRectDims(ToStr(section?(TextDecoder.Decode("", 57667))?(TextDecoder.Decode("", 62702))))
            Dim width As Double = rectDims.Item1
            Dim height As Double = rectDims.Item2
            Dim rectArea As Double = width * height
            ' Diameter of the circle with the same area: 0.4 by 0.5 gives area 0.2, perimeter 1.8
            ' and diameter sqrt(0.8/π) ≈ 0.505.
            Dim equivalentDiameter As Double = Math.Sqrt(4 * rectArea / Math.PI)
            Dim rectPerimeter As Double = 2 * (width + height)
            Dim outerArea As Double = rectArea
            Return (rectPerimeter, outerArea, equivalentDiameter)
        Else
            ' A non-rectangular section without a positive outer size throws, with the message
            ' formatted from the decoded template using dims and shape.
            If outer <= 0 Then
                Throw New Exception(String.Format(TextDecoder.Decode("", 59113), dims, shape))
            End If
            ' Outer 0.6 gives area π·0.36/4 ≈ 0.283, perimeter ≈ 1.885 and diameter 0.6.
            Dim circleArea As Double = Math.PI * Math.Pow(outer, 2) / 4
            Dim outerArea As Double = circleArea
            Dim circlePerimeter As Double = Math.PI * outer
            Dim circleDiameter As Double = outer
            Return (circlePerimeter, outerArea, circleDiameter)
        End If
    End Function

    ''' <summary>
    ''' Treats the list as ordered from the highest top downward. Layer i spans from its own top,
    ''' inclusive, down to the next layer's top, exclusive; the last layer ends at
    ''' BinaryResources.GetDouble(243). With tops 10, 4 and -2, level 5 gives the first layer and
    ''' level 4 the second.
    ''' </summary>
    Private Function LayerAtElev(layers As List(Of JObject), level As Double) As JObject
        For i As Integer = 0 To layers.Count - 1
            Dim top As Double = ToDbl(layers(i)?(TextDecoder.Decode("", 60195)), BinaryResources.GetDouble(3181))
            Dim bottom As Double = If(i + 1 < layers.Count, ToDbl(layers(i + 1)?(TextDecoder.Decode("", 60195)), BinaryResources.GetDouble(243)), BinaryResources.GetDouble(243))
            If top >= level AndAlso level > bottom Then
                Return layers(i)
            End If
        Next

        ' When no span matched, a level above the first layer's top gets a new zero layer from
        ' MakeZeroSoilLayer and any other level gets the last layer; an empty list throws here on
        ' layers(0).
        If level > ToDbl(layers(0)?(TextDecoder.Decode("", 60195)), BinaryResources.GetDouble(3181)) Then
            Return MakeZeroSoilLayer(0, 0)
        Else
            Return layers.Last()
        End If
    End Function

    ''' <summary>
    ''' Returns 0 above topLevel. Otherwise it steps down from topLevel to level, adding unit weight
    ''' times thickness for each layer. It then subtracts BinaryResources.GetDouble(1642) times the
    ''' depth below waterLevel and clamps the result at 0.
    ''' </summary>
    Private Function EffectiveVerticalStressAtElev(layers As List(Of JObject), topLevel As Double, waterLevel As Double, level As Double) As Double
        If level > topLevel Then
            Return 0
        End If

        Dim stress As Double = 0
        Dim z As Double = topLevel
        Do While z > level
            ' Looks up the layer just below z, offset by BinaryResources.GetDouble(677); a missing
            ' unit weight defaults to BinaryResources.GetDouble(377).
            Dim layer As JObject = LayerAtElev(layers, z - BinaryResources.GetDouble(677))
            Dim unitWeight As Double = ToDbl(layer?(TextDecoder.Decode("", 62275))?(TextDecoder.Decode("", 60570)), BinaryResources.GetDouble(377))
            Dim layerIndex As Integer = layers.IndexOf(layer)
            ' The step ends at the following layer's boundary, but never below level. The zero
            ' layer from LayerAtElev is not in the list, so IndexOf gives -1 and the boundary
            ' falls back to BinaryResources.GetDouble(243).
            Dim nextZ As Double = Math.Max(If(layerIndex >= 0 AndAlso layerIndex + 1 < layers.Count, ToDbl(layers(layerIndex + 1)?(TextDecoder.Decode("", 61066)), BinaryResources.GetDouble(243)), BinaryResources.GetDouble(243)), level)
            Dim thickness As Double = z - nextZ
            ' Top 10, weight 18 above a boundary at 4 and weight 20 below it, with level 0, give
            ' 18·6 + 20·4 = 188 before water pressure is subtracted.
            stress += unitWeight * thickness
            z = nextZ
        Loop

        Dim waterPressure As Double = If(level < waterLevel, BinaryResources.GetDouble(1642) * (waterLevel - level), 0.0)
        Return Math.Max(stress - waterPressure, 0.0)
    End Function

    ''' <summary>
    ''' Produces one parallel array per output key, each with exactly one entry per layer object in
    ''' layer order; a Nothing layer list gives the same keys with empty arrays.
    ''' </summary>
    Private Function SampleSoilSeries2(soilLayers As JArray, headLevel As Double, tipLevel As Double, pileLength As Double, refLevel As Double) As JObject
        Dim levels As New JArray()
        Dim labels As New JArray()
        Dim texts1 As New JArray()
        Dim texts2 As New JArray()
        Dim groupA1 As New JArray()
        Dim groupA2 As New JArray()
        Dim groupA3 As New JArray()
        Dim props1 As New JArray()
        Dim groupB1 As New JArray()
        Dim layerVals1 As New JArray()
        Dim layerVals2 As New JArray()
        Dim groupB2 As New JArray()
        Dim layerVals3 As New JArray()
        Dim optInts As New JArray()
        Dim optTexts As New JArray()
        Dim optVals1 As New JArray()
        Dim optVals2 As New JArray()
        Dim optVals3 As New JArray()
        Dim groupD1 As New JArray()
        Dim groupD2 As New JArray()
        Dim groupD3 As New JArray()

        If soilLayers Is Nothing Then
            Return New JObject() From {
                {TextDecoder.Decode("", 59220), labels},
                {TextDecoder.Decode("", 61643), levels},
                {TextDecoder.Decode("", 59861), texts1},
                {TextDecoder.Decode("", 63078), texts2},
                {TextDecoder.Decode("", 58302), groupA1},
                {TextDecoder.Decode("", 63098), groupA2},
                {TextDecoder.Decode("", 59845), groupA3},
                {TextDecoder.Decode("", 62465), props1},
                {TextDecoder.Decode("", 63039), groupB1},
                {TextDecoder.Decode("", 61331), layerVals1},
                {TextDecoder.Decode("", 59151), layerVals2},
                {TextDecoder.Decode("", 57933), groupB2},
                {TextDecoder.Decode("", 58896), layerVals3},
                {TextDecoder.Decode("", 59083), optInts},
                {TextDecoder.Decode("", 61949), optTexts},
                {TextDecoder.Decode("", 58125), optVals1},
                {TextDecoder.Decode("", 59518), optVals2},
                {TextDecoder.Decode("", 58586), groupD1},
                {TextDecoder.Decode("", 61564), groupD2},
                {TextDecoder.Decode("", 57840), groupD3},
                {TextDecoder.Decode("", 62152), optVals3}
            }
        Else
            For Each layer As JObject In soilLayers.OfType(Of JObject)()
                ' Missing property groups are replaced by empty objects, so each lookup below
                ' returns Nothing, its default applies, and all arrays keep the same length.
                Dim props As JObject = TryCast(layer?(TextDecoder.Decode("", 59999)), JObject)
                If props Is Nothing Then
                    props = New JObject()
                End If
                Dim groupA As JObject = TryCast(props?(TextDecoder.Decode("", 60924)), JObject)
                If groupA Is Nothing Then
                    groupA = New JObject()
                End If
                Dim groupB As JObject = TryCast(props?(TextDecoder.Decode("", 59349)), JObject)
                If groupB Is Nothing Then
                    groupB = New JObject()
                End If
                Dim optGroup As JObject = TryCast(props?(TextDecoder.Decode("", 62782)), JObject)
                If optGroup Is Nothing Then
                    optGroup = New JObject()
                End If
                Dim groupD As JObject = TryCast(props?(TextDecoder.Decode("", 62392)), JObject)
                If groupD Is Nothing Then
                    groupD = New JObject()
                End If

                ' A layer counts as having the optional group only when this key is present and
                ' not JSON null; the same key also feeds optVals1.
                Dim hasOptional As Boolean = optGroup?(TextDecoder.Decode("", 58125)) IsNot Nothing AndAlso optGroup(TextDecoder.Decode("", 58125)).Type <> JTokenType.Null

                levels.Add(ToNum(layer?(TextDecoder.Decode("", 58963)), 0))
                Dim label As String = ToStr(props?(TextDecoder.Decode("", 59220)))
                ' An empty label falls back to the text also stored in texts2.
                If label = "" Then
                    label = ToStr(props?(TextDecoder.Decode("", 63078)))
                End If
                labels.Add(label)
                texts1.Add(ToStr(props?(TextDecoder.Decode("", 59861))))
                texts2.Add(ToStr(props?(TextDecoder.Decode("", 63078))))
                groupA1.Add(ToNum(groupA?(TextDecoder.Decode("", 60173)), 0))
                groupA2.Add(ToNum(groupA?(TextDecoder.Decode("", 57431)), 0))
                groupA3.Add(ToNum(groupA?(TextDecoder.Decode("", 59845)), 0))
                ' Defaults differ per array: several use 0, layerVals1 uses 1, and others take
                ' values from BinaryResources, so a missing value is not always 0.
                props1.Add(ToNum(props?(TextDecoder.Decode("", 59925)), BinaryResources.GetDouble(377)))
                groupB1.Add(ToNum(groupB?(TextDecoder.Decode("", 58074)), BinaryResources.GetDouble(942)))
                groupB2.Add(ToNum(groupB?(TextDecoder.Decode("", 59602)), 0))
                layerVals1.Add(ToNum(layer?(TextDecoder.Decode("", 61331)), 1))
                layerVals2.Add(ToNum(layer?(TextDecoder.Decode("", 59151)), BinaryResources.GetDouble(17)))
                layerVals3.Add(ToNum(layer?(TextDecoder.Decode("", 58896)), 0))

                ' An empty group gives -1 in all three arrays, which sets an absent group apart
                ' from a present one filled with the defaults from BinaryResources.GetDouble(3).
                If HasAnyProps(groupD) Then
                    groupD1.Add(ToNum(groupD?(TextDecoder.Decode("", 58586)), BinaryResources.GetDouble(3)))
                    groupD2.Add(ToNum(groupD?(TextDecoder.Decode("", 61564)), BinaryResources.GetDouble(3)))
                    groupD3.Add(ToNum(groupD?(TextDecoder.Decode("", 57840)), BinaryResources.GetDouble(3)))
                Else
                    groupD1.Add(-1)
                    groupD2.Add(-1)
                    groupD3.Add(-1)
                End If

                ' Without the optional value, every numeric optional array gets -1 and optTexts
                ' gets a decoded placeholder, keeping index alignment with the other arrays.
                If hasOptional Then
                    optInts.Add(ToInt(optGroup?(TextDecoder.Decode("", 59083)), 0))
                    optTexts.Add(ToStr(optGroup?(TextDecoder.Decode("", 61949))))
                    optVals1.Add(ToNum(optGroup?(TextDecoder.Decode("", 58125)), 0))
                    optVals3.Add(ToNum(optGroup?(TextDecoder.Decode("", 62152)), 0))
                    optVals2.Add(ToNum(optGroup?(TextDecoder.Decode("", 59518)), 0))
                Else
                    optInts.Add(-1)
                    optTexts.Add(TextDecoder.Decode("", 59153))
                    optVals1.Add(-1)
                    optVals2.Add(-1)
                    optVals3.Add(-1)
                End If
            Next

            Return New JObject() From {
                {TextDecoder.Decode("", 59220), labels},
                {TextDecoder.Decode("", 61643), levels},
                {TextDecoder.Decode("", 59861), texts1},
                {TextDecoder.Decode("", 63078), texts2},
                {TextDecoder.Decode("", 58302), groupA1},
                {TextDecoder.Decode("", 63098), groupA2},
                {TextDecoder.Decode("", 59845), groupA3},
                {TextDecoder.Decode("", 62465), props1},
                {TextDecoder.Decode("", 63039), groupB1},
                {TextDecoder.Decode("", 61331), layerVals1},
                {TextDecoder.Decode("", 59151), layerVals2},
                {TextDecoder.Decode("", 57933), groupB2},
                {TextDecoder.Decode("", 58896), layerVals3},
                {TextDecoder.Decode("", 59083), optInts},
                {TextDecoder.Decode("", 61949), optTexts},
                {TextDecoder.Decode("", 58125), optVals1},
                {TextDecoder.Decode("", 59518), optVals2},
                {TextDecoder.Decode("", 58586), groupD1},
                {TextDecoder.Decode("", 61564), groupD2},
                {TextDecoder.Decode("", 57840), groupD3},
                {TextDecoder.Decode("", 62152), optVals3}
            }
        End If
    End Function

    ''' <summary>
    ''' Integer tokens outside the Int32 range overflow in CInt and are caught, returning
    ''' defaultValue. Floats truncate toward zero, so 3.9 gives 3 and -3.9 gives -3; booleans give 1
    ''' or 0.
    ''' </summary>
    Private Function ToInt(token As JToken, Optional defaultValue As Integer = 0) As Integer
        If token Is Nothing OrElse token.Type = JTokenType.Null Then
            Return defaultValue
        End If

        Try
            Select Case token.Type
                Case JTokenType.Integer
                    Return CInt(token.Value(Of Long)())
                Case JTokenType.Float
                    Return CInt(Math.Truncate(token.Value(Of Double)()))
                Case JTokenType.Boolean
                    Return If(token.Value(Of Boolean)(), 1, 0)
                Case JTokenType.String
                    Dim text As String = token.Value(Of String)().Trim()
                    If text = "" Then
                        Return defaultValue
                    End If
                    Dim intValue As Integer
                    ' Strings are tried first as an integer with the style from
                    ' BinaryResources.GetInt(18), then as a double whose value is truncated toward
                    ' zero.
                    If Integer.TryParse(text, CType(BinaryResources.GetInt(18), NumberStyles), CultureInfo.InvariantCulture, intValue) Then
                        Return intValue
                    End If
                    Dim dblValue As Double
                    If Double.TryParse(text, CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, dblValue) Then
                        Return CInt(Math.Truncate(dblValue))
                    End If
                    Return defaultValue
                Case Else
                    Return defaultValue
            End Select
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Nothing and an object with no properties both return False.
    ''' </summary>
    Private Function HasAnyProps(obj As JObject) As Boolean
        If obj IsNot Nothing Then
            Return obj.Properties().Any()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each record becomes an object holding three values: its depth as a fraction of the reference
    ''' length, clamped to 0..1; the raw count; and the count scaled by energy over
    ''' BinaryResources.GetDouble(98). A missing energy takes that same value, so the scale is 1 and
    ''' both counts match.
    ''' </summary>
    Private Function SptRecordsToSeries(spt As JObject, pileLength As Double) As JArray
        Dim result As New JArray()
        If spt Is Nothing Then
            Return result
        End If

        Dim records As JArray = TryCast(spt(TextDecoder.Decode("", 63459)), JArray)
        If records Is Nothing Then
            Return result
        End If

        Dim energy As Double = ToDbl(spt(TextDecoder.Decode("", 58693)), BinaryResources.GetDouble(98))
        ' The reference length is the pile length, but never less than
        ' BinaryResources.GetDouble(807). With a reference of 20, depth 5 gives 0.25, depth 25
        ' gives 1 and a negative depth gives 0.
        Dim lengthRef As Double = If(pileLength > BinaryResources.GetDouble(807), pileLength, BinaryResources.GetDouble(807))

        For Each rec As JObject In records.OfType(Of JObject)()
            Dim depth As Double = ToDbl(rec(TextDecoder.Decode("", 62851)), 0)
            Dim relDepth As Double = Math.Max(0.0, Math.Min(1.0, depth / lengthRef))
            Dim blows As Double = ToDbl(rec(TextDecoder.Decode("", 61393)), 0)
            Dim correctedBlows As Double = blows * (energy / BinaryResources.GetDouble(98))
            result.Add(New JObject() From {
                {TextDecoder.Decode("", 61800), relDepth},
                {TextDecoder.Decode("", 59060), blows},
                {TextDecoder.Decode("", 57353), correctedBlows}
            })
        Next

        Return result
    End Function

    ''' <summary>
    ''' Copies at most two known keys, converted with ToDbl, and only when present; absent keys are
    ''' omitted rather than set to 0, and Nothing gives an empty object.
    ''' </summary>
    Private Function FitnessValues(obj As JObject) As JObject
        Dim result As New JObject()
        If obj Is Nothing Then
            Return result
        End If

        If obj.ContainsKey(TextDecoder.Decode("", 60033)) Then
            result(TextDecoder.Decode("", 60033)) = ToDbl(obj(TextDecoder.Decode("", 60033)), 0)
        End If
        Dim key As String = TextDecoder.Decode("", 62871)
        If obj.ContainsKey(key) Then
            result(key) = ToDbl(obj(key), 0)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Converts by token type: integers widen from Long, floats pass through, booleans become 1 or
    ''' 0, and strings are trimmed and parsed with the invariant culture; any other type, such as an
    ''' object or array, returns defaultValue.
    ''' </summary>
    Private Function ToNum(token As JToken, Optional defaultValue As Double = 0) As Double
        If token Is Nothing OrElse token.Type = JTokenType.Null Then
            Return defaultValue
        End If

        Select Case token.Type
            Case JTokenType.Integer
                Return token.Value(Of Long)()
            Case JTokenType.Float
                Return token.Value(Of Double)()
            Case JTokenType.Boolean
                Return If(token.Value(Of Boolean)(), 1.0, 0.0)
            Case JTokenType.String
                Dim text As String = token.Value(Of String)().Trim()
                If text = "" Then
                    Return defaultValue
                End If
                Dim parsed As Double
                If Double.TryParse(text, CType(BinaryResources.GetInt(445), NumberStyles), CultureInfo.InvariantCulture, parsed) Then
                    Return parsed
                End If
                Return defaultValue
        End Select

        Return defaultValue
    End Function

    ''' <summary>
    ''' Names are tried in the order given, each first as an exact key and then with the
    ''' StringComparison from BinaryResources.GetInt(16). The first hit wins; Nothing is returned
    ''' when obj is Nothing or no name matches.
    ''' </summary>
    Private Function PropCI(obj As JObject, ParamArray names As String()) As JToken
        If obj Is Nothing Then
            Return Nothing
        End If

        For Each lookupName As String In names
            Dim direct As JToken = obj(lookupName)
            If direct IsNot Nothing Then
                Return direct
            End If
            Dim match As JProperty = obj.Properties().FirstOrDefault(Function(pr) String.Equals(pr.Name, lookupName, CType(BinaryResources.GetInt(16), StringComparison)))
            If match IsNot Nothing Then
                Return match.Value
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a new object on every call, so a caller may change it without affecting other
    ''' results. Only id and value vary; all nested fields hold zero, empty-string or False
    ''' placeholders.
    ''' </summary>
    Public Function MakeZeroSoilLayer(Optional id As Integer = 0, Optional value As Double = 0) As JObject
        Return New JObject() From {
            {TextDecoder.Decode("", 58609), id},
            {TextDecoder.Decode("", 58573), value},
            {TextDecoder.Decode("", 61905), 0},
            {TextDecoder.Decode("", 57753), 0},
            {TextDecoder.Decode("", 63415), New JObject()},
            {TextDecoder.Decode("", 59002), New JObject() From {
                {TextDecoder.Decode("", 61650), ""},
                {TextDecoder.Decode("", 60859), ""},
                {TextDecoder.Decode("", 60564), 0},
                {TextDecoder.Decode("", 58386), ""},
                {TextDecoder.Decode("", 63327), New JObject() From {
                    {TextDecoder.Decode("", 60395), 0},
                    {TextDecoder.Decode("", 60994), 0},
                    {TextDecoder.Decode("", 57800), 0},
                    {TextDecoder.Decode("", 58595), 0},
                    {TextDecoder.Decode("", 57619), 0},
                    {TextDecoder.Decode("", 63332), 0},
                    {TextDecoder.Decode("", 59667), 0}
                }},
                {TextDecoder.Decode("", 59080), 0},
                {TextDecoder.Decode("", 57560), 0},
                {TextDecoder.Decode("", 60915), New JObject() From {
                    {TextDecoder.Decode("", 63348), 0},
                    {TextDecoder.Decode("", 62434), False},
                    {TextDecoder.Decode("", 62443), False},
                    {TextDecoder.Decode("", 62897), 0},
                    {TextDecoder.Decode("", 61917), 0},
                    {TextDecoder.Decode("", 62433), 0},
                    {TextDecoder.Decode("", 57390), 0},
                    {TextDecoder.Decode("", 57744), 0},
                    {TextDecoder.Decode("", 60957), 0},
                    {TextDecoder.Decode("", 60609), 0}
                }},
                {TextDecoder.Decode("", 57640), New JObject() From {
                    {TextDecoder.Decode("", 62650), 0},
                    {TextDecoder.Decode("", 58424), 0}
                }},
                {TextDecoder.Decode("", 57553), 0},
                {TextDecoder.Decode("", 58683), ""},
                {TextDecoder.Decode("", 62276), New JObject() From {
                    {TextDecoder.Decode("", 58965), 0},
                    {TextDecoder.Decode("", 58975), 0},
                    {TextDecoder.Decode("", 61021), 0},
                    {TextDecoder.Decode("", 59420), 0}
                }}
            }}
        }
    End Function

End Module
