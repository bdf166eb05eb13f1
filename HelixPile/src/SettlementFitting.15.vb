Partial Friend Module SettlementFitting

    Partial Public Class SettlementFitness

#Region "Inputs"
        ''' <summary>
        ''' As a Structure, PlateauResult is copied on assignment, so changing a copy leaves the
        ''' original untouched.
        ''' </summary>
        Public Structure PlateauResult
            Public LayerId As Integer
            Public Depth As Double
            Public Thickness As Double
            Public Resistance As Double
            Public Modulus As Double
            Public IsActive As Boolean
            Public Rank As Integer
        End Structure
#End Region

#Region "Calibration Inputs"
        Public Class CptCandidate
            Public Values As Double()
            Public Property CPT_fs_PercentToUpper As Double         'fs is cone skin friction
            Public Property Layers As List(Of EarthPressure.SoilLayer2)

            Public Sub New(ByVal CnCount As Integer)
                CPT_fs_PercentToUpper = BinaryResources.GetDouble(87)
                ' ReDim takes the last index, not a length, so Values gets CnCount + 1 entries,
                ' all starting at the same resource value.
                ReDim Values(CnCount)
                For i = 0 To CnCount
                    Values(i) = BinaryResources.GetDouble(9)
                Next
                Layers = New List(Of EarthPressure.SoilLayer2)
            End Sub
            Public Function Clone() As CptCandidate
                ' Passing Values.Length − 1 gives the copy the same length and its own array. Its
                ' Layers is the fresh empty list from the constructor, not the original's layers.
                Dim newCal As New CptCandidate(Values.Length - 1)
                newCal.CPT_fs_PercentToUpper = CPT_fs_PercentToUpper
                For i = 0 To Values.Length - 1
                    newCal.Values(i) = Values(i)
                Next
                Return newCal
            End Function
        End Class
        ''' <summary>
        ''' Built like CptCandidate: m_CsCount is the last index of Values, and every value and both
        ''' tip parameters start at the same resource value.
        ''' </summary>
        Public Class OptimizationInput
            Public Values As Double()
            Public Property mTipBaseResistance As Double
            Public Property mTipElasticResponse As Double
            Public Property Members As List(Of EarthPressure.SoilLayer2)
            Public Function Clone() As OptimizationInput
                ' Values and both tip parameters are copied. Members stays the new empty list.
                Dim newCal As New OptimizationInput(Values.Length - 1)
                For i = 0 To Values.Length - 1
                    newCal.Values(i) = Values(i)
                Next
                newCal.mTipBaseResistance = mTipBaseResistance
                newCal.mTipElasticResponse = mTipElasticResponse
                Return newCal
            End Function
            Public Sub New(ByVal m_CsCount As Integer)
                mTipBaseResistance = BinaryResources.GetDouble(9)
                mTipElasticResponse = BinaryResources.GetDouble(9)
                ReDim Values(m_CsCount)
                For i = 0 To m_CsCount
                    Values(i) = BinaryResources.GetDouble(9)
                Next
                Members = New List(Of EarthPressure.SoilLayer2)
            End Sub
            ''' <summary>
            ''' Checks if all parameters are within their valid physical ranges
            ''' </summary>
            Public Function IsValid() As Boolean
                ' Every entry of Values and both tip parameters must lie in the closed range from
                ' resource 5 to resource 11. The first value outside it returns False.
                For i = 0 To Values.Length - 1
                    If Values(i) < BinaryResources.GetDouble(5) OrElse Values(i) > BinaryResources.GetDouble(11) Then Return False
                Next
                If mTipBaseResistance < BinaryResources.GetDouble(5) OrElse mTipBaseResistance > BinaryResources.GetDouble(11) Then Return False
                If mTipElasticResponse < BinaryResources.GetDouble(5) OrElse mTipElasticResponse > BinaryResources.GetDouble(11) Then Return False
                Return True
            End Function

            ''' <summary>
            ''' Clamps all parameters to valid physical ranges after mutation
            ''' </summary>
            Public Sub ClampToValidRange()
                ' Uses the same bounds as IsValid and pulls any value outside them to the nearer
                ' bound.
                For i = 0 To Values.Length - 1
                    Values(i) = Math.Max(BinaryResources.GetDouble(5), Math.Min(BinaryResources.GetDouble(11), Values(i)))
                Next
                mTipBaseResistance = Math.Max(BinaryResources.GetDouble(5), Math.Min(BinaryResources.GetDouble(11), mTipBaseResistance))
                mTipElasticResponse = Math.Max(BinaryResources.GetDouble(5), Math.Min(BinaryResources.GetDouble(11), mTipElasticResponse))
            End Sub
        End Class
#End Region

#Region "Result structures"
        Public Structure PlateEntry
            Public Minimum As Double
            Public Maximum As Double
            Public Average As Double
            Public Spread As Double
            Public Total As Double
            Public Description As String
        End Structure
        ''' <summary>
        ''' Items holds a List reference, so copying a FitnessResult copies the reference and both
        ''' copies share one list.
        ''' </summary>
        Public Structure FitnessResult
            Public Low As Double
            Public High As Double
            Public Mean As Double
            Public Variance As Double
            Public Median As Double
            Public IsCompleted As Boolean
            Public IsValid2 As Boolean
            Public Label As String
            Public Items As List(Of PlateEntry)
        End Structure
        Public Structure LayerFlags
            Public Ratio As Double
            Public Limit As Double
            Public Offset As Double
            Public IsEnabled As Boolean
            Public IsLocked As Boolean
            Public IsVisible As Boolean
            Public IsDirty As Boolean
        End Structure
#End Region

#Region "private structures and classes"
        Private Class OptimizationResult2
            Public Property LowerBound As Double
            Public Property UpperBound As Double
            ''' <summary>
            ''' Step is bracketed because it is a reserved word in Visual Basic.
            ''' </summary>
            Public Property [Step] As Double
            Public Property Scale As Double
            Public Property Offset As Double
            Public Property Weight As Double
            Public Property Iterations As Integer
        End Class
        Private Class OptimizationResult
            Public Property Minimum As Double
            Public Property Maximum As Double
            Public Property Mean As Double
            Public Property Deviation As Double
            Public Property Lower As Double
            Public Property Upper As Double
            Public Property Weight As Double
            Public Property Count As Integer
        End Class
#End Region

#Region "Main Calibration Sub"
        ''' <summary>
        ''' The size of each E change comes from maxChangePct through the band table below. Its
        ''' multiplier strMultiply is fixed by isStrengthMutation, or drawn per record when that
        ''' argument is Nothing. Layer discovery follows MutateStrengthOnly rather than the
        ''' elevation scan of the other overload.
        ''' </summary>
        Private Sub MutateStiffnessOnly(ByVal soilList As List(Of EarthPressure.SoilLayer2), ByVal layers As BoringHelpers.Boring, ByVal designSection As SummaryTableBuilder.DesignSection, ByVal pointIndex As Integer, ByVal rnd As Random, ByVal mutationChance As Double, Optional ByVal isStrengthMutation As Boolean? = Nothing, Optional ByVal maxChangePct As Double = 0.15, Optional ByVal layersToSpecificallyMutate As List(Of Integer) = Nothing)
            Dim zGW As Double = designSection.Anchors3(0).Z
            Dim zBot As Double = designSection.Anchors3(0).Lfree + designSection.Anchors3(0).Lfix
            ' Z lies Lfree + Lfix below the first anchor's Z and is the depth of the second probe
            ' below.
            Dim Z As Double = zGW - zBot
            Dim useEnglish As Boolean = (designSection.ProjectInfo.UnitSystem = 1)

            'Bounds of the adjustment factor, chosen by the size of the allowed change
            Dim minAdjustFact As Double
            Dim maxAdjustFact As Double
            ' Bands are tested top down against maxChangePct, using the same thresholds as the
            ' epsilon bands of MutateStrengthOnly but different factor pairs.
            If maxChangePct > BinaryResources.GetDouble(17) Then
                minAdjustFact = BinaryResources.GetDouble(22) : maxAdjustFact = BinaryResources.GetDouble(111)
            ElseIf maxChangePct > BinaryResources.GetDouble(5) Then
                minAdjustFact = BinaryResources.GetDouble(5) : maxAdjustFact = BinaryResources.GetDouble(17)
            ElseIf maxChangePct > BinaryResources.GetDouble(286) Then
                minAdjustFact = BinaryResources.GetDouble(82) : maxAdjustFact = BinaryResources.GetDouble(103)
            ElseIf maxChangePct > BinaryResources.GetDouble(828) Then
                minAdjustFact = BinaryResources.GetDouble(16) : maxAdjustFact = BinaryResources.GetDouble(1)
            Else
                minAdjustFact = BinaryResources.GetDouble(69) : maxAdjustFact = BinaryResources.GetDouble(286)
            End If

            'Label of the kind of mutation done
            Dim mutationLabel As String
            ' Three labels cover True, False and Nothing.
            If isStrengthMutation.HasValue Then
                mutationLabel = If(isStrengthMutation.Value, TextDecoder.Decode("", 63065), TextDecoder.Decode("", 60228))
            Else
                mutationLabel = TextDecoder.Decode("", 63729)
            End If
            Console.WriteLine(String.Format(TextDecoder.Decode("", 57845), mutationLabel))
            ' The factor bounds are scaled by resource 88, the same factor the strength routine
            ' uses to print them as percentages.
            Console.WriteLine(String.Format(TextDecoder.Decode("", 58885), maxChangePct, minAdjustFact * BinaryResources.GetDouble(88), maxAdjustFact * BinaryResources.GetDouble(88)))

            Dim adjustmentFactor As Double
            Dim strMultiply As Double

            ' Records whose E changed in this call. It blocks a second change for repeated indices
            ' and feeds the final count.
            Dim soilsMutatedThisCPT As New HashSet(Of Integer)

            Dim UnitConvertor As Double
            ' Multiplies every E bound below, so one bound table serves either unit system.
            UnitConvertor = UnitConversions.DetermineUnitConvertorStress(1, designSection.ProjectInfo.UnitSystem)

            'Part 1. Identify the soil record(s) to change (the variable layersToMutate)
            Dim layersToMutate As New List(Of Integer)
            If layersToSpecificallyMutate IsNot Nothing Then
                layersToMutate.AddRange(layersToSpecificallyMutate)
            Else
                ' Both probes use X = resource 8 rather than 0.0. The first is a fixed resource
                ' distance below zGW; the second is at Z.
                Dim layerAbove = UnitConversions.LayerAt_XYZ_Simple(pointIndex, BinaryResources.GetDouble(8), zGW - BinaryResources.GetDouble(241), layers, designSection)
                If layerAbove >= 0 Then
                    layersToMutate.Add(layers.Layers(layerAbove).SoilTypeIndex)
                End If

                Dim layer = UnitConversions.LayerAt_XYZ_Simple(pointIndex, BinaryResources.GetDouble(8), Z, layers, designSection)
                If layer >= 0 Then
                    If Not layersToMutate.Contains(layers.Layers(layer).SoilTypeIndex) Then
                        layersToMutate.Add(layers.Layers(layer).SoilTypeIndex)
                    End If
                End If

                For j = 1 To layers.Layers.Count - 1
                    If (Not (layers.Layers(j).EL >= zGW)) = False And layers.Layers(j).EL < zGW AndAlso Not layersToMutate.Contains(layers.Layers(j).SoilTypeIndex) Then
                        layersToMutate.Add(layers.Layers(j).SoilTypeIndex)
                    End If
                Next
            End If
            'Part 2. Mutate (always mutate stiffness)
            For Each layerToMutate In layersToMutate
                ' Index 0 and out-of-range indices are skipped, as in MutateStrengthOnly.
                If layerToMutate > 0 AndAlso layerToMutate < soilList.Count Then
                    If soilList(layerToMutate).UseInVariation AndAlso
                   Not soilsMutatedThisCPT.Contains(layerToMutate) Then

                        ' This reset compares against resource 8 rather than a literal 0.
                        If soilList(layerToMutate).EurRatio = BinaryResources.GetDouble(8) Then soilList(layerToMutate).EurRatio = BinaryResources.GetDouble(43)
                        Dim s = soilList(layerToMutate)
                        ' One roll per record. strMultiply is then fixed for both the E and the
                        ' exponent change of that record.
                        If rnd.NextDouble <= mutationChance Then

                            If isStrengthMutation.HasValue Then
                                If isStrengthMutation.Value Then
                                    strMultiply = BinaryResources.GetDouble(9)
                                Else
                                    strMultiply = BinaryResources.GetDouble(3)
                                End If
                            Else
                                ' With isStrengthMutation left as Nothing, each record picks
                                ' between the two multipliers independently, so records in one
                                ' call can get different ones.
                                If rnd.NextDouble < BinaryResources.GetDouble(17) Then
                                    strMultiply = BinaryResources.GetDouble(3)
                                Else
                                    strMultiply = BinaryResources.GetDouble(9)
                                End If
                            End If

                            'Mutate the stiffness
                            If s.ElasticModulus > BinaryResources.GetDouble(8) Then
                                'Calculate Adjust Factor
                                adjustmentFactor = minAdjustFact + rnd.NextDouble * (maxAdjustFact - minAdjustFact)
                                ' eChange = E × a × strMultiply, with a uniform in [minAdjustFact,
                                ' maxAdjustFact). For example, E = 30000 becomes 30000 × (1 + a ×
                                ' strMultiply) before the clamp.
                                Dim eChange = s.ElasticModulus * adjustmentFactor * strMultiply
                                Dim newEVal = s.ElasticModulus + eChange

                                'Bounds of the stiffness by soil type
                                Dim minSpeedOfSound As Double
                                Dim maxSpeedOfSound As Double
                                ' Same per-type bound table as the other overload; type 4 and
                                ' unlisted types use Case Else.
                                Select Case s.SoilType
                                    Case 1
                                        minSpeedOfSound = BinaryResources.GetDouble(87) * UnitConvertor
                                        maxSpeedOfSound = BinaryResources.GetDouble(1673) * UnitConvertor
                                    Case 0, 2, 3
                                        minSpeedOfSound = BinaryResources.GetDouble(88) * UnitConvertor
                                        maxSpeedOfSound = BinaryResources.GetDouble(1695) * UnitConvertor
                                    Case 5
                                        minSpeedOfSound = BinaryResources.GetDouble(443) * UnitConvertor
                                        maxSpeedOfSound = BinaryResources.GetDouble(1696) * UnitConvertor
                                    Case Else
                                        minSpeedOfSound = BinaryResources.GetDouble(137) * UnitConvertor
                                        maxSpeedOfSound = BinaryResources.GetDouble(314) * UnitConvertor
                                End Select

                                Dim previousStiffness As Double = s.ElasticModulus
                                s.ElasticModulus = Math.Max(minSpeedOfSound, Math.Min(maxSpeedOfSound, newEVal))
                                ' Percentage actually applied after clamping, relative to the old
                                ' value. The guard above keeps the divisor greater than resource
                                ' 8.
                                Dim magn As Double = (s.ElasticModulus - previousStiffness) / previousStiffness * BinaryResources.GetDouble(88)
                                Console.WriteLine(String.Format("M: {0} (S-Wave) {1} Vs: {2:F1} to {3:F1} ({4:F1}%)", layerToMutate, s.Name, previousStiffness, s.ElasticModulus, magn))
                                soilsMutatedThisCPT.Add(layerToMutate)
                            End If

                            If s.ModulusExponent > BinaryResources.GetDouble(8) Then
                                If rnd.NextDouble < mutationChance * BinaryResources.GetDouble(5) Then
                                    ' The exponent step grows with maxChangePct but never drops
                                    ' below resource 9.
                                    Dim newMax As Double = Math.Max(BinaryResources.GetDouble(9), maxChangePct * BinaryResources.GetDouble(43))
                                    ' change = strMultiply × (c + u × d) × newMax, with c and d
                                    ' from resources 456 and 134. The result is clamped to the
                                    ' same exponent range as the other overload.
                                    Dim newChange = strMultiply * (BinaryResources.GetDouble(456) + rnd.NextDouble * BinaryResources.GetDouble(134)) * newMax
                                    Dim newPRVal = s.ModulusExponent + newChange
                                    s.ModulusExponent = Math.Max(BinaryResources.GetDouble(82), Math.Min(BinaryResources.GetDouble(9), newPRVal))
                                    Console.WriteLine(String.Format("M: {0} (PR) {1} V: {2:F3} to {3:F3}", layerToMutate, s.Name, newChange, s.ModulusExponent))
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Only E changes are counted here.
            If soilsMutatedThisCPT.Count = 0 Then
                Console.WriteLine("Zero Stiffness Mutations Occur.")
            Else

                Console.WriteLine(String.Format("{0} total S-Wave Velocity Mutations Occur.", soilsMutatedThisCPT.Count))
            End If
        End Sub

#End Region

    End Class

    Partial Public Class FitState
        ''' <summary>
        ''' _primaryLimit, _secondaryLimit and _tertiaryLimit back LowerSlopeTolerance,
        ''' SecondaryLimit and SlopeDeviationLimit respectively; the field names do not match the
        ''' property names.
        ''' </summary>
        Private _primaryLimit As Double
        Private _secondaryLimit As Double
        Private _tertiaryLimit As Double
        Private _multiplier As Double
        Private Const PlungeLoadFraction As Double = 0.4
        Private Const PlungeMinRatio As Double = 0.2
        Private Const SlopeEndFraction As Double = 0.4
        Private Const ShaftRatio As Double = 0.333
        Private Const _weightTwo As Double = 0.333
        Private Const _weightThree As Double = 0.333
        Private Const _defaultRatio As Double = 0.15

        ''' <summary>
        ''' Defaults are assigned through the properties, whose setters store them unchanged in the
        ''' backing fields.
        ''' </summary>
        Public Sub New()
            LowerSlopeTolerance = BinaryResources.GetDouble(69)
            SecondaryLimit = BinaryResources.GetDouble(134)
            SlopeDeviationLimit = BinaryResources.GetDouble(1697)
            Multiplier = BinaryResources.GetDouble(16)
        End Sub

        Public Property LowerSlopeTolerance As Double
            Get
                Return _primaryLimit
            End Get
            Set(ByVal value As Double)
                _primaryLimit = value
            End Set
        End Property

        Public Property SecondaryLimit As Double
            Get
                Return _secondaryLimit
            End Get
            Set(ByVal value As Double)
                _secondaryLimit = value
            End Set
        End Property

        Public Property SlopeDeviationLimit As Double
            Get
                Return _tertiaryLimit
            End Get
            Set(ByVal value As Double)
                _tertiaryLimit = value
            End Set
        End Property

        Public Property Multiplier As Double
            Get
                Return _multiplier
            End Get
            Set(ByVal value As Double)
                _multiplier = value
            End Set
        End Property
    End Class

End Module
