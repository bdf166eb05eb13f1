''' <summary>
''' Derives the index properties and compression curve of a consolidation test specimen from its
''' weighings and deflection readings. CalculateAll drives the sequence: wet density from specimen
''' mass and volume, then water content from the moisture-can weights, then an initial void ratio
''' that assumes full saturation, then dry density. It then finds the strain and void ratio of every
''' reading, and finally the water content and dry density after loading from the last reading. It
''' stops early, leaving later results unchanged, when wet density or water content cannot be
''' computed.
''' </summary>
Friend Module ConsolidationTools
    Public Class ConsolidationCalculator
        ' Unit weight of water in the program's base (US) units, as MODwater.ResetWater starts it;
        ' other unit systems scale it by their gravity convertor.
        Private Const UnitWeightWater As Double = 62.4
        Public Shared Sub CalculateAll(ByRef CalcRawData As ConsolidationData.ConsolidationRawData, ByRef PrefsAr As ProjectInfoHelper.ProjectInfo2)
            ' Nothing here means a zero or negative volume or net mass, so no later result is
            ' written.
            Dim ddwet As Object = InitialWetDensity(CalcRawData, PrefsAr)
            If ddwet Is Nothing Then Exit Sub
            CalcRawData.Wet_Density = CDbl(ddwet)
            ' Passing False keeps the result as a decimal fraction, which VoidRatio and DryDensity
            ' need; only the stored Water_Content is turned into percent.
            Dim dWC As Object = WaterContent(CalcRawData, False)
            If dWC Is Nothing Then Exit Sub
            CalcRawData.Water_Content = CDbl(dWC * 100)
            ' Saturation 1 is assumed, so e0 = w·Gs; for example w = 0.30 and Gs = 2.70 give e0 =
            ' 0.81.
            Dim e0 As Double = VoidRatio(CalcRawData.Gs, dWC, 1)
            CalcRawData.VoidRatioInitial = e0
            Dim unitConversion As Double = UnitWeightWater
            If PrefsAr.UnitSystem > 1 Then
                unitConversion = UnitWeightWater * UnitConversions.DetermineUnitConvertor(3, PrefsAr.UnitSystem).Gravity
            End If
            ' With e0 = w·Gs the ratio term in DryDensity is zero, so the result is Gs·γw/(1 +
            ' e0); the example above gives 2.70 × 62.4 / 1.81 ≈ 93.1 in base units.
            CalcRawData.Dry_Density = DryDensity(dWC, CalcRawData.Gs, e0, unitConversion)

            ' Must run after VoidRatioInitial is set, because each reading's void ratio is derived
            ' from it.
            CalculateStrainsAndVoidRatios(CalcRawData, CalcRawData.VoidRatioInitial)

            If Not CalcRawData.Readings Is Nothing Then
                Dim dpth As Integer = CalcRawData.Readings.Count - 1
                ' The last reading stands for the end state; after-test water content is
                ' back-calculated as e/Gs, again assuming full saturation, rather than weighed.
                Dim eLast As Double = CalcRawData.Readings(dpth).VoidRatio
                CalcRawData.Water_Content_After = eLast / CalcRawData.Gs * 100
                CalcRawData.Dry_Density_After = DryDensity(CalcRawData.Water_Content_After / 100, CalcRawData.Gs, eLast, unitConversion)

            End If

        End Sub

        Public Shared Sub CalculateStrainsAndVoidRatios(ByRef CalcRawData As ConsolidationData.ConsolidationRawData, ByRef eLast As Object)
            Dim UnitMultiple As Double = CDbl(1)
            ' DeflectionUnits 0 scales readings by 0.001 before dividing by the specimen height;
            ' any other value uses them as read.
            If CalcRawData.DeflectionUnits = 0 Then UnitMultiple = CDbl(0.001)

            If CalcRawData.Readings Is Nothing Then Exit Sub
            For Each crd As ConsolidationData.ConsolidationReadingPT In CalcRawData.Readings
                ' Strain is taken against the initial height, not the current one.
                crd.Strain = crd.Cumulative_Deflection * UnitMultiple / CalcRawData.Height_mm
            Next

            If Not eLast Is Nothing Then
                For Each crd As ConsolidationData.ConsolidationReadingPT In CalcRawData.Readings
                    ' Equivalent to e = e0 − ε(1 + e0); with e0 = 0.81 and ε = 0.05 this gives
                    ' 0.7195. Passing Nothing leaves void ratios untouched while strains are still
                    ' updated.
                    crd.VoidRatio = CDbl((1 - crd.Strain) * eLast - crd.Strain)
                Next
            End If
        End Sub

        Public Shared Function SampleInitVolume(ByRef CalcRawData As ConsolidationData.ConsolidationRawData, ByRef PrefsAr As ProjectInfoHelper.ProjectInfo2) As Double
            Dim vol As Double
            If PrefsAr.UnitSystem = 1 Then
                ' Cylinder volume H·π·D²/4 times 1000; unit system 1 then multiplies by 0.001 and
                ' so keeps plain H·π·D²/4, e.g. H = 20 and D = 50 give about 39,270, while other
                ' systems keep the factor of 1000.
                vol = CalcRawData.Height_mm * Math.PI * CalcRawData.Diameter_mm ^ 2 / 4 * 1000
                vol = vol * 0.001
            Else
                vol = CalcRawData.Height_mm * Math.PI * CalcRawData.Diameter_mm ^ 2 / 4 * 1000
            End If
            Return vol
        End Function

        Public Shared Function InitialWetDensity(ByRef CalcRawData As ConsolidationData.ConsolidationRawData, ByRef PrefsAr As ProjectInfoHelper.ProjectInfo2) As Object
            Dim InitVolum As Double = SampleInitVolume(CalcRawData, PrefsAr)
            ' Net specimen mass is the specimen-plus-tare weighing minus the tare.
            Dim InitMass As Double = CalcRawData.Wt_Spec_tare - CalcRawData.Wt_Tare
            InitMass = convertGramsToWeight(InitMass, PrefsAr)
            ' Both values must be positive; the caller treats Nothing as a signal to stop.
            If InitVolum > 0 And InitMass > 0 Then
                Return InitMass / InitVolum
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function VoidRatio(ByRef Gs As Double, ByRef w As Double, ByRef Sr As Double) As Double
            Return w * Gs / Sr
        End Function

        Public Shared Function DryDensity(ByRef WContentDec As Double, ByRef Gs As Double, ByRef e As Double, ByRef UnitWeightWater As Double) As Double
            ' The ratio term is zero whenever e equals w·Gs, the saturated state CalculateAll
            ' passes in both of its calls.
            Dim ratio As Double = (e - WContentDec * Gs) / (CDbl(1) + e)
            Dim Sat As Double = Gs * (1 - ratio) * UnitWeightWater / (1 + WContentDec * Gs)
            Return Sat
        End Function

        Public Shared Function WaterContent(ByRef r As ConsolidationData.ConsolidationRawData, ByVal frac As Boolean) As Object
            ' Any missing weighing returns Nothing rather than a partial value.
            If r.WC_Wt_Wet Is Nothing Then Return Nothing
            If r.Wc_Wt_Tare Is Nothing Then Return Nothing
            If r.WC_Wt_Dry Is Nothing Then Return Nothing
            Dim DifWSoil As Double = CDbl(r.WC_Wt_Wet - r.Wc_Wt_Tare)
            Dim DifDSoil As Double = CDbl(r.WC_Wt_Dry - r.Wc_Wt_Tare)
            ' Rejects non-positive net weights and a dry weight above the wet one, so the fraction
            ' below lies between 0 and 1.
            If DifDSoil <= 0 Or DifWSoil <= 0 Then Return Nothing
            If DifWSoil < DifDSoil Then Return Nothing

            ' The water mass is divided by the net wet mass; e.g. net wet 120 and net dry 100 give
            ' 20/120 ≈ 0.167, or 16.7 with frac True.
            Dim wcFrac As Double = (DifWSoil - DifDSoil) / DifWSoil
            wcFrac = Math.Max(wcFrac, 0)
            If frac Then wcFrac = wcFrac * 100
            Return wcFrac
        End Function

        Public Shared Function convertGramsToWeight(ByRef inGrams As Double, ByRef PrefsAr As ProjectInfoHelper.ProjectInfo2) As Double
            ' Grams are divided by 1000; unit system 1 stops there, and higher systems are scaled
            ' by convertor category 1's gravity factor.
            Dim weight As Double = inGrams / 1000
            If PrefsAr.UnitSystem > 1 Then weight = weight * UnitConversions.DetermineUnitConvertor(1, PrefsAr.UnitSystem).Gravity
            Return weight
        End Function

        Public Shared Function TotalDensity(ByRef GwFrac As Double, ByRef Gs As Double, ByRef Void_Ratio As Double, ByRef UnitWtWater As Double) As Double
            Return (GwFrac + Gs * Void_Ratio) * UnitWtWater / (1 + Void_Ratio)
        End Function
    End Class
End Module
