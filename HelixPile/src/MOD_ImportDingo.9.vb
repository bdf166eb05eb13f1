' Turns the cyclic load test rows of a parsed table into typed results, using lenient parsers that
' turn blank or malformed numbers into Nothing instead of throwing. It also declares the data
' holders the import fills. These are a generic table of keyed rows, a whole-file container, and
' project, location, geology, piezometric, parameter and SPT records. The rows of a DingoDataTable
' are read by column key into DingoCyclicLoadTestResult objects. Parameter values stored as text
' can hold a single number or a "min-max" range, which the parameter class resolves into minimum,
' maximum or midpoint values.
Partial Module MOD_ImportDingo
    Partial Public Class DingoImporter
        ''' <summary>
        ''' Makes one candidate result per row. Each known column is copied only when the row has
        ''' that key, so a missing column leaves that property at its default. Numeric columns go
        ''' through the safe parsers, so one bad cell never aborts the whole import.
        ''' </summary>
        Private Function ExtractCyclicLoadTests(cyclTable As DingoDataTable) As List(Of DingoCyclicLoadTestResult)
            Dim result As New List(Of DingoCyclicLoadTestResult)()
            ' A missing or empty table gives back an empty list, never Nothing, so callers can
            ' loop over the result without a null check.
            If cyclTable Is Nothing OrElse cyclTable.Rows.Count = 0 Then
                Return result
            End If
            For Each row In cyclTable.Rows
                Dim cyclicTest As New DingoCyclicLoadTestResult()
                If row.ContainsKey("PILE_ID") Then cyclicTest.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then cyclicTest.TestId = row("PTST_ID")
                ' Integer parsing is stricter than the double columns below, so a cycle written as
                ' "3.0" ends up as Nothing.
                If row.ContainsKey("CYCL_CYCL") Then cyclicTest.CycleNumber = SafeParseInteger(row("CYCL_CYCL"))
                If row.ContainsKey("CYCL_LOAD") Then cyclicTest.Load = SafeParseDouble(row("CYCL_LOAD"))
                If row.ContainsKey("CYCL_SET") Then cyclicTest.Settlement = SafeParseDouble(row("CYCL_SET"))
                If row.ContainsKey("CYCL_TIME") Then cyclicTest.Time = SafeParseDouble(row("CYCL_TIME"))
                If row.ContainsKey("CYCL_REM") Then cyclicTest.Remarks = row("CYCL_REM")
                ' Only a row with no pile id, or an empty one, is dropped. A row missing its load,
                ' settlement or other fields is still kept.
                If cyclicTest.PileId IsNot Nothing AndAlso cyclicTest.PileId <> "" Then
                    result.Add(cyclicTest)
                End If
            Next
            Return result
        End Function
        ''' <summary>
        ''' Blank, whitespace-only or non-numeric text all give Nothing, so callers can tell "no
        ''' value" apart from a real zero.
        ''' </summary>
        Private Function SafeParseDouble(value As String) As Double?
            If String.IsNullOrWhiteSpace(value) Then
                Return Nothing
            End If
            Dim result As Double
            ' InvariantCulture with Float style means "12.5" and "1.2E3" parse on any machine,
            ' while "12,5" fails and gives Nothing.
            If Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, result) Then
                Return result
            End If
            Return Nothing
        End Function
        Private Function SafeParseInteger(value As String) As Integer?
            If String.IsNullOrWhiteSpace(value) Then
                Return Nothing
            End If
            Dim result As Integer
            ' This parse uses the current culture and plain integer style, so decimals such as
            ' "3.5" fail and give Nothing rather than being rounded.
            If Integer.TryParse(value, result) Then
                Return result
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Each row maps a column key such as PILE_ID to its raw text, which is the form
    ''' ExtractCyclicLoadTests reads by key.
    ''' </summary>
    Public Class DingoDataTable
        Public Property TableName As String
        Public Property Headers As String()
        Public Property FieldIds As String()
        Public Property Units As String()
        Public Property Rows As New List(Of Dictionary(Of String, String))()
    End Class

    ''' <summary>
    ''' Parameters and CPTPoints have no initializer, unlike the other lists, so they stay Nothing
    ''' until something assigns them.
    ''' </summary>
    Public Class DingoFile
        Public Property ProjectInfo As New DingoProjectInfo()
        Public Property Locations As New List(Of DingoLocation)()
        Public Property GeologyLayers As New List(Of GeologyLayer)()
        Public Property Piezometric As New List(Of DingoPiezometricHead)()
        Public Property Parameters As List(Of DingoParameter)
        Public Property SPTResults As New List(Of DingoSPTResult)()
        Public Property CPTPoints As List(Of CPTDataPointDingo)
        Public Property AtterbergLimits As New List(Of AtterbergLimit)()
        Public Property TriaxialTests As New List(Of DingoTriaxialTest)()
        Public Property Piles As New List(Of DingoPile)
        Public Property BoredPileDetails As New List(Of DingoBoredPileDetail)
        Public Property DrivenPileDetails As New List(Of DingoDrivenPileDetail)
        Public Property PileTests As New List(Of DingoPileTest)
        Public Property StaticLoadTests As New List(Of DingoStaticLoadTestResult)
        Public Property CyclicLoadTests As New List(Of DingoCyclicLoadTestResult)
    End Class

    Public Class DingoProjectInfo
        Public Property Id As String
        Public Property Name As String
        Public Property Location As String
        Public Property Year As String
        Public Property Remarks As String
        Public Property Reference As String
        Public Property GroundWaterLevel As Double?
    End Class

    Public Class DingoLocation
        Public Property Id As String
        Public Property Easting As String
        Public Property Northing As String
        Public Property GroundLevel As String
        Public Property FinalDepth As String
        Public Property Source As String
        Public Property Remarks As String
    End Class

    Public Class GeologyLayer
        Public Property LocationId As String
        Public Property TopDepth As Double?
        Public Property BaseDepth As Double?
        Public Property LegendCode As String
        Public Property GeologyCode As String
        Public Property Description As String
    End Class

    Public Class DingoPiezometricHead
        Public Property LocationId As String
        Public Property TopDepth As Double?
        Public Property SampleRef As String
        Public Property PiezometricHead As Double?
    End Class

    Public Class DingoParameter
        Public Property GeologyCode As String
        Public Property GeologyDescription As String
        Public Property BulkDensity As String
        Public Property Undrained As String
        Public Property CriticalState As String
        Public Property EffectiveAngle As String
        Public Property Consolidation As String
        Public Property SPTValue As String
        Public Property MoistureContent As String
        Public Property LiquidLimit As String
        Public Property PlasticityIndex As String
        Public Property UnconfinedCompression As String
        Public Property Location As String
        Public Property Remarks As String
        ''' <summary>
        ''' Any hyphen is treated as a range separator, and the text before the first hyphen is the
        ''' minimum. For example, "3-7" gives 3. "-5" splits into an empty first piece, so it gives
        ''' Nothing. Both branches parse with the current culture.
        ''' </summary>
        Public Function TryGetMinValue(paramValue As String) As Double?
            If String.IsNullOrEmpty(paramValue) Then Return Nothing

            ' Ha intervallum "min-max" formátumban van
            If paramValue.Contains("-") Then
                Dim parts = paramValue.Split("-"c)
                If parts.Length >= 1 Then
                    Dim minVal As Double = 0
                    If Double.TryParse(parts(0).Trim(), minVal) Then
                        Return minVal
                    End If
                End If
            Else
                ' Ha csak egy érték van
                Dim singleVal As Double = 0
                If Double.TryParse(paramValue.Trim(), singleVal) Then
                    Return singleVal
                End If
            End If

            Return Nothing
        End Function
        ''' <summary>
        ''' Only the piece after the first hyphen is used. "3-7" gives 7, and "1-2-3" gives 2. With
        ''' no hyphen, the single value is returned as both minimum and maximum.
        ''' </summary>
        Public Function TryGetMaxValue(paramValue As String) As Double?
            If String.IsNullOrEmpty(paramValue) Then Return Nothing

            ' Ha intervallum "min-max" formátumban van
            If paramValue.Contains("-") Then
                Dim parts = paramValue.Split("-"c)
                If parts.Length >= 2 Then
                    Dim maxVal As Double = 0
                    If Double.TryParse(parts(1).Trim(), maxVal) Then
                        Return maxVal
                    End If
                End If
            Else
                ' Ha csak egy érték van
                Dim singleVal As Double = 0
                If Double.TryParse(paramValue.Trim(), singleVal) Then
                    Return singleVal
                End If
            End If

            Return Nothing
        End Function
        ''' <summary>
        ''' When both ends parse, their midpoint is returned. "2-6" gives (2+6)/2 = 4, and "5" gives
        ''' 5. "4-" has an empty maximum, so it falls back to the minimum, 4. If neither end parses,
        ''' the result is Nothing.
        ''' </summary>
        Public Function TryGetAverageValue(paramValue As String) As Double?
            Dim minVal = TryGetMinValue(paramValue)
            Dim maxVal = TryGetMaxValue(paramValue)
            If minVal.HasValue AndAlso maxVal.HasValue Then
                Return (minVal.Value + maxVal.Value) / 2
            ElseIf minVal.HasValue Then
                Return minVal
            ElseIf maxVal.HasValue Then
                Return maxVal
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Depth and the blow counts are nullable, so a missing or unparsable SPT value stays apart
    ''' from a real zero.
    ''' </summary>
    Public Class DingoSPTResult
        Public Property LocationId As String
        Public Property Depth As Double?
        Public Property TestValue As Integer?
        Public Property CorrectedValue As Double?
        Public Property SeatingDrive As String
        Public Property MainDrive As String
        Public Property Remarks As String
    End Class

End Module
