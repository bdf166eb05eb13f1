' Holds a colour-ramp helper and a pile risk rating record. getColor and getColorBarPosition
' normalise a value between a minimum and a maximum, either to a blue-to-red colour or to a 0–1
' position, and can flip the ramp. PileRiskRating keeps nine factor scores and a method selector.
' Its weighted average feeds the shared lookups that turn it into a resistance factor and a verbal
' band. The same fields are copied by Clone, written and read as XML elements, and laid out as
' two-row string tables, so any new field has to be added to every one of these.
Imports DeepEx

Module Coloring

    Public Sub getColorFromValue(ByVal Smax, ByVal Smin, ByVal S)
    End Sub
    ''' <summary>
    ''' Splits a hue range of 4 × 255 = 1020 into four 255-wide segments: blue to cyan, cyan to
    ''' green, green to yellow, then yellow to red. For example, value 5 with min 0 and max 10 gives
    ''' a hue of 510, which falls in the second segment as RGB (0, 255, 0). Values outside min..max
    ''' push a channel outside 0..255, which Color.FromArgb rejects. The untyped parameters are
    ''' Object, so this arithmetic is late-bound.
    ''' </summary>
    Friend Function getColor(ByVal value, ByVal min, ByVal max, Optional ByVal reverse = False)
        Dim colorRange As Integer = (255 * 4)
        Dim clr As New Color
        Dim Max_Min As Double = max - min
        ' A zero span would divide by zero, so it becomes 1; every value equal to min then maps to
        ' hue 0, which is pure blue.
        If Max_Min = 0 Then
            Max_Min = 1
        End If
        Dim Hue = ((value - min) * colorRange) / Max_Min
        If CBool(reverse) = True Then
            ' Mirrors the hue so that min maps to red and max maps to blue.
            Hue = Math.Round(colorRange - Hue, 3)
        End If
        If Hue <= 255 Then
            clr = Color.FromArgb(0, Int(Hue), 255)
        Else
            If Hue <= (255 * 2) Then
                clr = Color.FromArgb(0, 255, 255 - Int(Hue - 255))
            Else
                If Hue <= (255 * 3) Then
                    clr = Color.FromArgb(Int(Hue - 255 * 2), 255, 0)
                Else
                    clr = Color.FromArgb(255, 255 - Int(Hue - 255 * 3), 0)
                End If
            End If
        End If
        Return clr
    End Function
    ''' <summary>
    ''' Gives the same normalised fraction that getColor uses for its hue, with the same zero-span
    ''' guard. For example, value 7.5 between 0 and 10 gives 0.75, or 0.25 when reversed.
    ''' </summary>
    Friend Function getColorBarPosition(ByVal value, ByVal min, ByVal max, Optional ByVal reverse = False)
        Dim Max_Min As Double = max - min
        If Max_Min = 0 Then
            Max_Min = 1
        End If

        If CBool(reverse) = True Then
            Return 1 - (value - min) / (Max_Min)
        Else
            Return (value - min) / (Max_Min)
        End If

    End Function
End Module

Module MOD_RiskRatingClass

    ''' <summary>
    ''' Holds nine risk factor scores on a 1–5 scale. RiskMethod decides how the scores are
    ''' averaged, and IsHighRedundancy picks which resistance factor column PHI_gb_AS2159 reads.
    ''' </summary>
    Public Class PileRiskRating
        ''' <summary>
        ''' Compared against the two constants below; any other value gives an empty description and
        ''' an average of -1.
        ''' </summary>
        Public RiskMethod As Integer
        Public IsHighRedundancy As Boolean
        Public Const RiskMethod_None = 0
        Public Const Risk_Method_AS2159_2009 = 1

        ''' <summary>
        ''' The defaults are used until ReadFromXML or the caller overwrites them; with these
        ''' defaults the AS2159 average comes to about 3.28.
        ''' </summary>
        Public GeologicalComplexity As Double = 3
        Public ExtendGroundInvestigation As Double = 3
        Public AmountAndQualityOfGeotechnicalData As Double = 5
        Public ExperienceWithSimilar As Double = 3
        Public MethodOfAssesmentGeotechParameters As Double = 3
        Public DesignAdoptedMethod As Double = 2
        Public MethodOfUtilizingInSituAndInstallation As Double = 3
        Public LevelOfConstructionControl As Double = 3
        Public LevelOfPerfomanceMonitoringAfterConstruction As Double = 5

        ''' <summary>
        ''' A non-negative OverrideMethod replaces RiskMethod for this call only, so a caller can
        ''' describe a method without changing the stored selection.
        ''' </summary>
        Public Overloads Function ReturnDescription(Optional OverrideMethod As Integer = -1) As String
            Dim xMethod As Integer = RiskMethod
            If OverrideMethod >= 0 Then xMethod = OverrideMethod

            Select Case xMethod
                Case RiskMethod_None
                    Return "Not selected"
                Case Risk_Method_AS2159_2009
                    Return "AS 2159-2009"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Copies all eleven instance fields one by one, so the new object shares nothing with the
        ''' original.
        ''' </summary>
        Public Function Clone() As PileRiskRating
            Dim prr As New PileRiskRating
            prr.RiskMethod = RiskMethod
            prr.IsHighRedundancy = IsHighRedundancy
            prr.GeologicalComplexity = GeologicalComplexity
            prr.ExtendGroundInvestigation = ExtendGroundInvestigation
            prr.AmountAndQualityOfGeotechnicalData = AmountAndQualityOfGeotechnicalData
            prr.ExperienceWithSimilar = ExperienceWithSimilar
            prr.MethodOfAssesmentGeotechParameters = MethodOfAssesmentGeotechParameters
            prr.DesignAdoptedMethod = DesignAdoptedMethod
            prr.MethodOfUtilizingInSituAndInstallation = MethodOfUtilizingInSituAndInstallation
            prr.LevelOfConstructionControl = LevelOfConstructionControl
            prr.LevelOfPerfomanceMonitoringAfterConstruction = LevelOfPerfomanceMonitoringAfterConstruction
            Return prr

        End Function
        ''' <summary>
        ''' Returns -1 for RiskMethod_None and for unknown methods; callers have to treat a negative
        ''' result as "no rating" before they pass it to PHI_gb_AS2159.
        ''' </summary>
        Public Function Return_AverageRiskRating(Optional OverrideMethod As Integer = -1) As Double
            Dim xMethod As Integer = RiskMethod
            If OverrideMethod >= 0 Then xMethod = OverrideMethod

            Select Case xMethod
                Case Risk_Method_AS2159_2009
                    Return Return_AverageRiskRating_AS2159_Code()
            End Select
            Return -1
        End Function
        Public Function Return_AverageRiskRating_AS2159_Code() As Double
            ' The weights are in the same order as the factor fields below, and Weight(i) pairs
            ' with the i-th factor. With these weights the defaults sum to 6+6+10+3+6+2+6+6+2.5 =
            ' 47.5.
            Dim Weight() As Double = {2, 2, 2, 1, 2, 1, 2, 2, 0.5}
            Dim sumResult As Double
            Dim percTemp As Double
            Dim weightSum As Double

            ''Sum of weight vector
            weightSum = GeometryHelpers.ArraySum(Weight)

            'Geological Complexity
            percTemp = Weight(0)
            sumResult = sumResult + (percTemp * GeologicalComplexity)

            'Extent Ground Investigation
            percTemp = Weight(1)
            sumResult = sumResult + (percTemp * ExtendGroundInvestigation)

            'Amount And Quality OfGeotechnical Data
            percTemp = Weight(2)
            sumResult = sumResult + (percTemp * AmountAndQualityOfGeotechnicalData)

            'Experience With Similar
            percTemp = Weight(3)
            sumResult = sumResult + (percTemp * ExperienceWithSimilar)

            'Method Of AssesmentGeotech Parameters
            percTemp = Weight(4)
            sumResult = sumResult + (percTemp * MethodOfAssesmentGeotechParameters)

            'Design AdoptedMethod
            percTemp = Weight(5)
            sumResult = sumResult + (percTemp * DesignAdoptedMethod)

            'Method Of UtilizingInSitu And Installation
            percTemp = Weight(6)
            sumResult = sumResult + (percTemp * MethodOfUtilizingInSituAndInstallation)

            'Level Of ConstructionControl
            percTemp = Weight(7)
            sumResult = sumResult + (percTemp * LevelOfConstructionControl)

            'Level Of PerfomanceMonitoring After Construction
            percTemp = Weight(8)
            sumResult = sumResult + (percTemp * LevelOfPerfomanceMonitoringAfterConstruction)

            ' Dividing by the weight total (14.5) keeps the result on the 1–5 factor scale: 47.5 /
            ' 14.5 ≈ 3.28.
            sumResult = sumResult / weightSum
            Return sumResult
        End Function
        ''' <summary>
        ''' Writes one child element per field, named exactly as ReadFromXML expects; values go
        ''' through implicit string conversion, so booleans appear as True or False.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("PileRiskRating")
            x.WriteStartAttribute("ID", ID)

            x.WriteElementString("RiskMethod", RiskMethod)
            x.WriteElementString("IsHighRedundancy", IsHighRedundancy)
            x.WriteElementString("GeologicalComplexity", GeologicalComplexity)
            x.WriteElementString("ExtendGroundInvestigation", ExtendGroundInvestigation)
            x.WriteElementString("AmountAndQualityOfGeotechnicalData", AmountAndQualityOfGeotechnicalData)
            x.WriteElementString("ExperienceWithSimilar", ExperienceWithSimilar)
            x.WriteElementString("MethodOfAssesmentGeotechParameters", MethodOfAssesmentGeotechParameters)
            x.WriteElementString("DesignAdoptedMethod", DesignAdoptedMethod)
            x.WriteElementString("MethodOfUtilizingInSituAndInstallation", MethodOfUtilizingInSituAndInstallation)
            x.WriteElementString("LevelOfConstructionControl", LevelOfConstructionControl)
            x.WriteElementString("LevelOfPerfomanceMonitoringAfterConstruction", LevelOfPerfomanceMonitoringAfterConstruction)

            x.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches child nodes by local name and assigns the text through implicit conversion.
        ''' Names it does not know are ignored, and missing elements leave the current values
        ''' unchanged. Text that cannot convert raises a cast error partway through, so fields that
        ''' were already read keep their new values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
            For Each x As Xml.XmlNode In xl
                Select Case x.LocalName
                    Case "RiskMethod" : RiskMethod = x.InnerText
                    Case "IsHighRedundancy" : IsHighRedundancy = x.InnerText
                    Case "GeologicalComplexity" : GeologicalComplexity = x.InnerText
                    Case "ExtendGroundInvestigation" : ExtendGroundInvestigation = x.InnerText
                    Case "AmountAndQualityOfGeotechnicalData" : AmountAndQualityOfGeotechnicalData = x.InnerText
                    Case "ExperienceWithSimilar" : ExperienceWithSimilar = x.InnerText
                    Case "MethodOfAssesmentGeotechParameters" : MethodOfAssesmentGeotechParameters = x.InnerText
                    Case "DesignAdoptedMethod" : DesignAdoptedMethod = x.InnerText
                    Case "MethodOfUtilizingInSituAndInstallation" : MethodOfUtilizingInSituAndInstallation = x.InnerText
                    Case "LevelOfConstructionControl" : LevelOfConstructionControl = x.InnerText
                    Case "LevelOfPerfomanceMonitoringAfterConstruction" : LevelOfPerfomanceMonitoringAfterConstruction = x.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Maps an average risk rating to a factor in half-unit bands, each closed at the top. High
        ''' redundancy gives the larger factor in every band. For example, 3.28 falls in the band
        ''' above 3 and up to 3.5, giving 0.56 with high redundancy and 0.48 without. Anything above
        ''' 4.5 takes the last value.
        ''' </summary>
        Public Shared Function PHI_gb_AS2159(ByRef ARR As Double, ByVal IsHighRedundancy As Boolean) As Double
            If IsHighRedundancy Then
                If ARR <= 1.5 Then
                    Return 0.76
                ElseIf ARR > 1.5 And ARR <= 2 Then
                    Return 0.7
                ElseIf ARR > 2 And ARR <= 2.5 Then
                    Return 0.64
                ElseIf ARR > 2.5 And ARR <= 3 Then
                    Return 0.6
                ElseIf ARR > 3 And ARR <= 3.5 Then
                    Return 0.56
                ElseIf ARR > 3.5 And ARR <= 4 Then
                    Return 0.53
                ElseIf ARR > 4 And ARR <= 4.5 Then
                    Return 0.5
                Else
                    Return 0.47
                End If
            Else
                If ARR <= 1.5 Then
                    Return 0.67
                ElseIf ARR > 1.5 And ARR <= 2 Then
                    Return 0.61
                ElseIf ARR > 2 And ARR <= 2.5 Then
                    Return 0.56
                ElseIf ARR > 2.5 And ARR <= 3 Then
                    Return 0.52
                ElseIf ARR > 3 And ARR <= 3.5 Then
                    Return 0.48
                ElseIf ARR > 3.5 And ARR <= 4 Then
                    Return 0.45
                ElseIf ARR > 4 And ARR <= 4.5 Then
                    Return 0.42
                Else
                    Return 0.4
                End If
            End If


        End Function
        ''' <summary>
        ''' Uses one-unit bands centred on the integer scores, so a score of 3 reads "Moderate" and
        ''' 2.5 still reads "Low"; any value that fails every test falls through to "Very high".
        ''' </summary>
        Public Shared Function Return_RiskDescription(ByRef ARR As Double) As String
            If ARR <= 1.5 Then
                Return "Very low"
            ElseIf ARR > 1.5 And ARR <= 2.5 Then
                Return "Low"
            ElseIf ARR > 2.5 And ARR <= 3.5 Then
                Return "Moderate"
            ElseIf ARR > 3.5 And ARR <= 4.5 Then
                Return "High"
            Else
                Return "Very high"
            End If

        End Function
        ''' <summary>
        ''' Builds a 2 × 10 array where row 0 holds labels and row 1 holds values. Column 0 is the
        ''' header, and columns 1 to 9 hold the factors in weight order, each written as the score
        ''' and its band, for example "5: Very high".
        ''' </summary>
        Public Function GenerateTable() As String(,)
            Dim s(1, 9) As String
            s(0, 0) = "Risk factor"
            s(1, 0) = "Risk (1-5)"
            Dim i As Integer

            i += 1
            s(0, i) = "Geological complexity"
            s(1, i) = CStr(GeologicalComplexity) + ": " + Return_RiskDescription(GeologicalComplexity)

            i += 1
            s(0, i) = "Extend geo investigation"
            s(1, i) = CStr(ExtendGroundInvestigation) + ": " + Return_RiskDescription(ExtendGroundInvestigation)

            i += 1
            s(0, i) = "Amount/quality geo invest."
            s(1, i) = CStr(AmountAndQualityOfGeotechnicalData) + ": " + Return_RiskDescription(AmountAndQualityOfGeotechnicalData)

            i += 1
            s(0, i) = "Similar design experience"
            s(1, i) = CStr(ExperienceWithSimilar) + ": " + Return_RiskDescription(ExperienceWithSimilar)

            i += 1
            s(0, i) = "Assesment geo parameters"
            s(1, i) = CStr(MethodOfAssesmentGeotechParameters) + ": " + Return_RiskDescription(MethodOfAssesmentGeotechParameters)

            i += 1
            s(0, i) = "Design method"
            s(1, i) = CStr(DesignAdoptedMethod) + ": " + Return_RiskDescription(DesignAdoptedMethod)

            i += 1
            s(0, i) = "Insitu data/installation"
            s(1, i) = CStr(MethodOfUtilizingInSituAndInstallation) + ": " + Return_RiskDescription(MethodOfUtilizingInSituAndInstallation)

            i += 1
            s(0, i) = "Construction control"
            s(1, i) = CStr(LevelOfConstructionControl) + ": " + Return_RiskDescription(LevelOfConstructionControl)

            i += 1
            s(0, i) = "Performance monitoring"
            s(1, i) = CStr(LevelOfPerfomanceMonitoringAfterConstruction) + ": " + Return_RiskDescription(LevelOfPerfomanceMonitoringAfterConstruction)

            Return s
        End Function
        ''' <summary>
        ''' Writes the same header and nine factor columns into a caller's array, starting just
        ''' after index i. On return, i points at the last column written. For example, i = 4 fills
        ''' columns 5 to 14 and leaves i at 14. The array must have at least i + 11 columns, or
        ''' indexing fails partway through.
        ''' </summary>
        Public Sub EmbedTable(ByRef s(,) As String, ByRef i As Integer)

            i += 1
            s(0, i) = "Risk factor"
            s(1, i) = "Risk (1-5)"

            i += 1
            s(0, i) = "Geological complexity"
            s(1, i) = CStr(GeologicalComplexity) + ": " + Return_RiskDescription(GeologicalComplexity)

            i += 1
            s(0, i) = "Extend geo investigation"
            s(1, i) = CStr(ExtendGroundInvestigation) + ": " + Return_RiskDescription(ExtendGroundInvestigation)

            i += 1
            s(0, i) = "Amount/quality geo invest."
            s(1, i) = CStr(AmountAndQualityOfGeotechnicalData) + ": " + Return_RiskDescription(AmountAndQualityOfGeotechnicalData)

            i += 1
            s(0, i) = "Similar design experience"
            s(1, i) = CStr(ExperienceWithSimilar) + ": " + Return_RiskDescription(ExperienceWithSimilar)

            i += 1
            s(0, i) = "Assesment geo parameters"
            s(1, i) = CStr(MethodOfAssesmentGeotechParameters) + ": " + Return_RiskDescription(MethodOfAssesmentGeotechParameters)

            i += 1
            s(0, i) = "Design method"
            s(1, i) = CStr(DesignAdoptedMethod) + ": " + Return_RiskDescription(DesignAdoptedMethod)

            i += 1
            s(0, i) = "Insitu data/installation"
            s(1, i) = CStr(MethodOfUtilizingInSituAndInstallation) + ": " + Return_RiskDescription(MethodOfUtilizingInSituAndInstallation)

            i += 1
            s(0, i) = "Construction control"
            s(1, i) = CStr(LevelOfConstructionControl) + ": " + Return_RiskDescription(LevelOfConstructionControl)

            i += 1
            s(0, i) = "Performance monitoring"
            s(1, i) = CStr(LevelOfPerfomanceMonitoringAfterConstruction) + ": " + Return_RiskDescription(LevelOfPerfomanceMonitoringAfterConstruction)
        End Sub

    End Class
End Module
