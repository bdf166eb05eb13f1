Imports System.Xml

Partial Module PileRiskModule
    Partial Public Class PileRiskRating

        ''' <summary>
        ''' Leaves every field at its declared initial value: RiskMethod at 0, which equals
        ''' AS2159Method, IsHighRedundancy at False, and the nine factor scores at the values their
        ''' declarations read from BinaryResources.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' A ChosenMethod below the threshold from BinaryResources.GetInt(1) is replaced by the
        ''' instance's RiskMethod, and any other value is used as given. Return_AverageRiskRating
        ''' opens with the same rule, so both methods resolve the same argument to the same method.
        ''' </summary>
        Public Function ReturnDescription(Optional ByVal ChosenMethod As Integer = -1) As String
            Dim EvalMethod As Integer
            If ChosenMethod < BinaryResources.GetInt(1) Then
                EvalMethod = RiskMethod
            Else
                EvalMethod = ChosenMethod
            End If

            ' Select Case takes the first arm that matches, so AS2159Method is tried before the
            ' code read from BinaryResources.GetInt(0). A method that matches neither gets an
            ' empty string rather than an error.
            Select Case EvalMethod
                Case AS2159Method
                    ReturnDescription = TextDecoder.Decode("PileRiskRating__#__Risk_Assessment_to_MA1_Table_A1_Relative_Cost_Guide", 62026)
                Case BinaryResources.GetInt(0)
                    ReturnDescription = TextDecoder.Decode("PileRiskRating__@__Risk_Assessment_to_MA1_Table_A2_Relative_Cost_Guide", 61009)
                Case Else
                    ReturnDescription = ""
            End Select
        End Function

        ''' <summary>
        ''' Builds an independent copy field by field. Every field is a value type (Integer, Boolean
        ''' or Double), so later edits to either instance never reach the other. A field added to
        ''' the class has to be added here, in WriteToXML and in ReadFromXML; otherwise clones and
        ''' saved files silently keep its default.
        ''' </summary>
        Public Function Clone() As PileRiskRating
            Clone = New PileRiskRating
            With Clone
                .RiskMethod = Me.RiskMethod
                .IsHighRedundancy = Me.IsHighRedundancy
                .GeologicalComplexity = Me.GeologicalComplexity
                .ExtendGroundInvestigation = Me.ExtendGroundInvestigation
                .AmountAndQualityOfGeotechnicalData = Me.AmountAndQualityOfGeotechnicalData
                .ExperienceWithSimilar = Me.ExperienceWithSimilar
                .MethodOfAssesmentGeotechParameters = Me.MethodOfAssesmentGeotechParameters
                .DesignAdoptedMethod = Me.DesignAdoptedMethod
                .MethodOfUtilizingInSituAndInstallation = Me.MethodOfUtilizingInSituAndInstallation
                .LevelOfConstructionControl = Me.LevelOfConstructionControl
                .LevelOfPerfomanceMonitoringAfterConstruction = Me.LevelOfPerfomanceMonitoringAfterConstruction
            End With
        End Function
        ''' <summary>
        ''' Returns the weighted factor average only when the resolved method equals the code from
        ''' BinaryResources.GetInt(0). Every other method gets the fixed value
        ''' BinaryResources.GetDouble(3), not a computed one. The method is resolved as in
        ''' ReturnDescription.
        ''' </summary>
        Public Function Return_AverageRiskRating(Optional ByVal ChosenMethod As Integer = -1) As Double
            Dim EvalMethod As Integer
            If ChosenMethod < BinaryResources.GetInt(1) Then
                EvalMethod = RiskMethod
            Else
                EvalMethod = ChosenMethod
            End If

            If EvalMethod = BinaryResources.GetInt(0) Then
                Return_AverageRiskRating = Return_AverageRiskRating_AS2159_Code()
            Else
                Return_AverageRiskRating = BinaryResources.GetDouble(3)
            End If


        End Function

        ''' <summary>
        ''' AS 2159 average risk rating: the nine factor scores weighted as the risk rating of the
        ''' helical settings (MOD_RiskRatingClass.PileRiskRating) weighs them.
        ''' </summary>
        Public Function Return_AverageRiskRating_AS2159_Code() As Double
            ' Weights line up by position with the scores below and total 14.5. The last factor
            ' counts at half weight and the fourth and sixth at single weight.
            Dim Weight() As Double = {2, 2, 2, 1, 2, 1, 2, 2, 0.5}
            ' This order must match Weight. It is also the order in which GenerateTable,
            ' EmbedTable and WriteToXML list the nine factors.
            Dim Score() As Double = {GeologicalComplexity, ExtendGroundInvestigation, AmountAndQualityOfGeotechnicalData,
                                     ExperienceWithSimilar, MethodOfAssesmentGeotechParameters, DesignAdoptedMethod,
                                     MethodOfUtilizingInSituAndInstallation, LevelOfConstructionControl, LevelOfPerfomanceMonitoringAfterConstruction}
            Dim sumResult As Double
            ' The loop follows Weight's bounds, so Score needs at least as many entries; both have
            ' nine. Worked example: all scores 3 except the last at 5 gives 3 × 14 + 0.5 × 5 =
            ' 44.5.
            For i As Integer = 0 To Weight.GetUpperBound(0)
                sumResult += Weight(i) * Score(i)
            Next
            ' Dividing by the weight total turns the sum into a weighted mean, so uniform scores
            ' return that score unchanged. If ArraySum gives the plain total, the example above
            ' yields 44.5 / 14.5 ≈ 3.07.
            Return sumResult / GeometryHelpers.ArraySum(Weight)
        End Function

        ''' <summary>
        ''' Writes one element carrying the ID, then one child element per field, each value turned
        ''' to text with CStr. CStr and the CDbl used on reading both follow the current culture, so
        ''' a Double round-trips only when both run under the same decimal separator.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            ' Element names come from TextDecoder.Decode. ReadFromXML matches incoming names
            ' against its own Decode calls, so both methods must produce the same name for each
            ' field, or that value is lost on reload.
            x.WriteStartElement(TextDecoder.Decode("PileRiskRating__<__Item", 62677))
            x.WriteStartAttribute(TextDecoder.Decode("PileRiskRating__~~__ID", 58419), ID)
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__J1__RiskMethod", 60293), CStr(RiskMethod))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__d1__IsHighRedundancy", 61295), CStr(IsHighRedundancy))

            x.WriteElementString(TextDecoder.Decode("PileRiskRating__x2__GeologicalComplexity", 60904), CStr(GeologicalComplexity))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__vJ__ExtendGroundInvestigation", 60491), CStr(ExtendGroundInvestigation))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__R3__AmountAndQualityOfGeotechnicalData", 62038), CStr(AmountAndQualityOfGeotechnicalData))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__8B__ExperienceWithSimilar", 61904), CStr(ExperienceWithSimilar))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__ld__MethodOfAssesmentGeotechParameters", 60742), CStr(MethodOfAssesmentGeotechParameters))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__^X__DesignAdoptedMethod", 63460), CStr(DesignAdoptedMethod))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__72__MethodOfUtilizingInSituAndInstallation", 58373), CStr(MethodOfUtilizingInSituAndInstallation))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__zf__LevelOfConstructionControl", 61028), CStr(LevelOfConstructionControl))
            x.WriteElementString(TextDecoder.Decode("PileRiskRating__tF__LevelOfPerfomanceMonitoringAfterConstruction", 57857), CStr(LevelOfPerfomanceMonitoringAfterConstruction))

            ' Closes only the element opened above; the caller owns the writer and any enclosing
            ' elements.
            x.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Assigns each field whose element name matches. Nodes with other names are skipped, and
        ''' fields with no matching node keep their current values, so a partial list leaves the
        ''' declared defaults in place.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As XmlNodeList)
            For Each xi As XmlNode In xl
                ' Each Case expression calls Decode afresh, so every node is compared against the
                ' names in order until one matches. Text that does not convert makes CInt, CBool
                ' or CDbl throw, which ends the read part-way with the earlier fields already
                ' assigned.
                Select Case xi.LocalName
                    Case TextDecoder.Decode("PileRiskRating__n2__RiskMethod", 62470)
                        RiskMethod = CInt(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__5I__IsHighRedundancy", 61303)
                        IsHighRedundancy = CBool(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__€)__GeologicalComplexity", 62463)
                        GeologicalComplexity = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__p3__ExtendGroundInvestigation", 60707)
                        ExtendGroundInvestigation = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__Te__AmountAndQualityOfGeotechnicalData", 63115)
                        AmountAndQualityOfGeotechnicalData = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__2D__ExperienceWithSimilar", 57609)
                        ExperienceWithSimilar = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__OU__MethodOfAssesmentGeotechParameters", 58820)
                        MethodOfAssesmentGeotechParameters = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__t0__DesignAdoptedMethod", 61802)
                        DesignAdoptedMethod = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__Lf__MethodOfUtilizingInSituAndInstallation", 61606)
                        MethodOfUtilizingInSituAndInstallation = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__l8__LevelOfConstructionControl", 61990)
                        LevelOfConstructionControl = CDbl(xi.InnerText)
                    Case TextDecoder.Decode("PileRiskRating__D5__LevelOfPerfomanceMonitoringAfterConstruction", 63683)
                        LevelOfPerfomanceMonitoringAfterConstruction = CDbl(xi.InnerText)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Maps a value to a result through banded thresholds read from BinaryResources. The two
        ''' branches test the same thresholds and differ only in the values they return, chosen by
        ''' CaseIsTypeB. x_dbl is passed ByRef but only read.
        ''' </summary>
        Public Shared Function PHI_gb_AS2159(ByRef x_dbl As Double, ByVal CaseIsTypeB As Boolean) As Double
            If CaseIsTypeB Then
                ' The first test that holds decides the result, and a value that passes no test
                ' falls to the final Else. VB's And evaluates both operands, so each ElseIf
                ' fetches all its thresholds even when the first comparison fails.
                If x_dbl <= BinaryResources.GetDouble(83) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(979)
                ElseIf x_dbl > BinaryResources.GetDouble(83) And If(Not (x_dbl <= BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(2)
                ElseIf x_dbl > BinaryResources.GetDouble(11) And If(Not (x_dbl <= BinaryResources.GetDouble(101)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(926)
                ElseIf x_dbl > BinaryResources.GetDouble(101) And If(Not (x_dbl <= BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(111)
                ElseIf x_dbl > BinaryResources.GetDouble(43) And If(Not (x_dbl <= BinaryResources.GetDouble(315)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(967)
                ElseIf x_dbl > BinaryResources.GetDouble(315) And If(Not (x_dbl <= BinaryResources.GetDouble(15)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(2780)
                ElseIf x_dbl > BinaryResources.GetDouble(15) And If(Not (x_dbl <= BinaryResources.GetDouble(503)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(17)
                Else
                    PHI_gb_AS2159 = BinaryResources.GetDouble(2781)
                End If
            Else
                ' This branch uses the same threshold sequence as the type B branch, so a changed
                ' band edge has to be changed in both branches to keep them aligned.
                If x_dbl <= BinaryResources.GetDouble(83) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(383)
                ElseIf x_dbl > BinaryResources.GetDouble(83) And If(Not (x_dbl <= BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(1609)
                ElseIf x_dbl > BinaryResources.GetDouble(11) And If(Not (x_dbl <= BinaryResources.GetDouble(101)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(967)
                ElseIf x_dbl > BinaryResources.GetDouble(101) And If(Not (x_dbl <= BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(909)
                ElseIf x_dbl > BinaryResources.GetDouble(43) And If(Not (x_dbl <= BinaryResources.GetDouble(315)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(188)
                ElseIf x_dbl > BinaryResources.GetDouble(315) And If(Not (x_dbl <= BinaryResources.GetDouble(15)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(23)
                ElseIf x_dbl > BinaryResources.GetDouble(15) And If(Not (x_dbl <= BinaryResources.GetDouble(503)), 1, 0) = BinaryResources.GetInt(1) Then
                    PHI_gb_AS2159 = BinaryResources.GetDouble(2782)
                Else
                    PHI_gb_AS2159 = BinaryResources.GetDouble(22)
                End If
            End If
        End Function
        ''' <summary>
        ''' Labels one value using the thresholds from GetDouble 83, 101, 315 and 503, a subset of
        ''' those in PHI_gb_AS2159, which gives five labels. GenerateTable and EmbedTable pass every
        ''' factor score through here as well.
        ''' </summary>
        Public Shared Function Return_RiskDescription(ByRef PHI_gb As Double) As String

            ' As in PHI_gb_AS2159, the first test that holds wins and anything left over takes the
            ' last label. NaN fails every comparison and also ends there.
            If PHI_gb <= BinaryResources.GetDouble(83) Then
                Return_RiskDescription = TextDecoder.Decode("PileRiskRating__Ww__Normal_NoHighRiskCases", 61618)
            ElseIf PHI_gb > BinaryResources.GetDouble(83) And If(Not (PHI_gb <= BinaryResources.GetDouble(101)), 1, 0) = BinaryResources.GetInt(1) Then
                Return_RiskDescription = TextDecoder.Decode("PileRiskRating__Wa__Average_NoHighOrExtremeRiskCases", 59388)
            ElseIf PHI_gb > BinaryResources.GetDouble(101) And If(Not (PHI_gb <= BinaryResources.GetDouble(315)), 1, 0) = BinaryResources.GetInt(1) Then
                Return_RiskDescription = TextDecoder.Decode("PileRiskRating__Ao__High_OneOrMoreHighOrExtremeRiskCases", 63528)
            ElseIf PHI_gb > BinaryResources.GetDouble(315) And If(Not (PHI_gb <= BinaryResources.GetDouble(503)), 1, 0) = BinaryResources.GetInt(1) Then
                Return_RiskDescription = TextDecoder.Decode("PileRiskRating__G1__Severe_63_HighOrExtremeCases", 59473)
            Else
                Return_RiskDescription = TextDecoder.Decode("PileRiskRating__s5__Extreme_MoreThanTwoHighOrExtremeCases", 57663)
            End If
        End Function

        ''' <summary>
        ''' Builds a fresh two-index string table. The first index picks the label cell or the value
        ''' cell, both given by BinaryResources codes, and the second index picks the row. Both
        ''' bounds come from BinaryResources, so the second must reach the last row x gets to below.
        ''' </summary>
        Public Function GenerateTable() As String(,)
            Dim s(BinaryResources.GetInt(3) - 1, BinaryResources.GetInt(21) - 1) As String
            s(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("PileRiskRating__$$__Tabulated_Risk_Assessment", 60526)
            s(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("PileRiskRating__CO__Item", 61833)
            ' x starts at 0, the Integer default, and advances by the same step before every
            ' factor row. Each row pairs a label with the score, a separator and the score's
            ' Return_RiskDescription label.
            Dim x As Integer
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__cx__Geological_Complexity", 59191)
            ' Value text is the score through CStr, then the separator, then the band label. With
            ' two String operands, + concatenates just as & does.
            s(BinaryResources.GetInt(0), x) = CStr(GeologicalComplexity) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(GeologicalComplexity)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__Uc__Extend_Ground_Investigation", 57432)
            s(BinaryResources.GetInt(0), x) = CStr(ExtendGroundInvestigation) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(ExtendGroundInvestigation)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__nv__Amount_and_Quality_of_Geotech_Data", 61799)
            s(BinaryResources.GetInt(0), x) = CStr(AmountAndQualityOfGeotechnicalData) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(AmountAndQualityOfGeotechnicalData)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__dq__Experience_with_Similiar", 58346)
            s(BinaryResources.GetInt(0), x) = CStr(ExperienceWithSimilar) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(ExperienceWithSimilar)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__C8__Method_of_Assessing_Geotech", 58987)
            s(BinaryResources.GetInt(0), x) = CStr(MethodOfAssesmentGeotechParameters) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(MethodOfAssesmentGeotechParameters)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__Xe__Design_Adopted_Method", 62086)
            s(BinaryResources.GetInt(0), x) = CStr(DesignAdoptedMethod) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(DesignAdoptedMethod)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating___F__Method_of_Utilizing_Insitu_or_Install", 61497)
            s(BinaryResources.GetInt(0), x) = CStr(MethodOfUtilizingInSituAndInstallation) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(MethodOfUtilizingInSituAndInstallation)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__^s__Level_of_Const_Control", 59295)
            s(BinaryResources.GetInt(0), x) = CStr(LevelOfConstructionControl) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(LevelOfConstructionControl)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__y2__Level_of_Perfo_monitor_after_Const", 63132)
            s(BinaryResources.GetInt(0), x) = CStr(LevelOfPerfomanceMonitoringAfterConstruction) + TextDecoder.Decode("PileRiskRating__$n__-", 63100) & Return_RiskDescription(LevelOfPerfomanceMonitoringAfterConstruction)

            ' The caller receives this array instance itself.
            GenerateTable = s
        End Function
        ''' <summary>
        ''' Writes a heading and the same nine factors into the caller's table, starting from the
        ''' caller's row counter. x is ByRef and advances before each write, so the heading lands
        ''' one step past the incoming x and, on return, x holds the last row written; the caller
        ''' can keep appending from there. s must already have room for ten more rows.
        ''' </summary>
        Public Sub EmbedTable(ByRef s(,) As String, ByRef x As Integer)

            x = x + BinaryResources.GetInt(0)
            ' Each label and separator here is decoded from its own key, separate from
            ' GenerateTable's keys, so renaming a factor in the output means editing both methods.
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__k7__Tabulated_Risk_Assessment", 63233)
            s(BinaryResources.GetInt(0), x) = TextDecoder.Decode("PileRiskRating__m4__Rating", 59258)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__x1__Geological_Complexity", 59824)
            s(BinaryResources.GetInt(0), x) = CStr(GeologicalComplexity) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(GeologicalComplexity)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__d2__Extend_Ground_Investigation", 63644)
            s(BinaryResources.GetInt(0), x) = CStr(ExtendGroundInvestigation) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(ExtendGroundInvestigation)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__US__Amount_and_Quality_of_Geotech_Data", 61669)
            s(BinaryResources.GetInt(0), x) = CStr(AmountAndQualityOfGeotechnicalData) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(AmountAndQualityOfGeotechnicalData)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__ow__Experience_with_Similiar", 58252)
            s(BinaryResources.GetInt(0), x) = CStr(ExperienceWithSimilar) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(ExperienceWithSimilar)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__6e__Method_of_Assessing_Geotech", 62360)
            s(BinaryResources.GetInt(0), x) = CStr(MethodOfAssesmentGeotechParameters) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(MethodOfAssesmentGeotechParameters)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__t9__Design_Adopted_Method", 58975)
            s(BinaryResources.GetInt(0), x) = CStr(DesignAdoptedMethod) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(DesignAdoptedMethod)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__o3__Method_of_Utilizing_Insitu_or_Install", 57860)
            s(BinaryResources.GetInt(0), x) = CStr(MethodOfUtilizingInSituAndInstallation) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(MethodOfUtilizingInSituAndInstallation)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__RM__Level_of_Const_Control", 63320)
            s(BinaryResources.GetInt(0), x) = CStr(LevelOfConstructionControl) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(LevelOfConstructionControl)
            x = x + BinaryResources.GetInt(0)
            s(BinaryResources.GetInt(1), x) = TextDecoder.Decode("PileRiskRating__za__Level_of_Perfo_monitor_after_Const", 58856)
            s(BinaryResources.GetInt(0), x) = CStr(LevelOfPerfomanceMonitoringAfterConstruction) + TextDecoder.Decode("PileRiskRating__hv__:", 61058) & Return_RiskDescription(LevelOfPerfomanceMonitoringAfterConstruction)


        End Sub


        ''' <summary>
        ''' Used whenever a caller passes no ChosenMethod at or above the threshold. It starts at 0,
        ''' the value of AS2159Method.
        ''' </summary>
        Public RiskMethod As Integer
        Public IsHighRedundancy As Boolean
        ''' <summary>
        ''' The two method codes are kept in RiskMethod and written to XML as integers.
        ''' </summary>
        Public Const AS2159Method As Integer = 0
        Public Const AlternativeMethod As Integer = 1
        ''' <summary>
        ''' The nine factor scores start from values read from BinaryResources. Their declaration
        ''' order is the order used by the average, the tables and the XML.
        ''' </summary>
        Public GeologicalComplexity As Double = BinaryResources.GetDouble(43)
        Public ExtendGroundInvestigation As Double = BinaryResources.GetDouble(43)
        Public AmountAndQualityOfGeotechnicalData As Double = BinaryResources.GetDouble(60)
        Public ExperienceWithSimilar As Double = BinaryResources.GetDouble(43)
        Public MethodOfAssesmentGeotechParameters As Double = BinaryResources.GetDouble(43)
        Public DesignAdoptedMethod As Double = BinaryResources.GetDouble(11)
        Public MethodOfUtilizingInSituAndInstallation As Double = BinaryResources.GetDouble(43)
        Public LevelOfConstructionControl As Double = BinaryResources.GetDouble(43)
        Public LevelOfPerfomanceMonitoringAfterConstruction As Double = BinaryResources.GetDouble(60)

    End Class
End Module
