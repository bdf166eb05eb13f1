Partial Module ShearDesign
    Partial Public Class ShearCalculator

        Public Function AREMA_2021_MaxShearReinforcementStrengthParallelBars(ByRef A_stir As Double, ByRef s As Double, ByRef A_stir_in2_ft As FormulaFormatting.FractionBuilder, ByRef ACI447_2_19_1_1_Word As ProjectInfoHelper.ProjectInfo2) As Double
            Dim maxAvf As Double = BinaryResources.GetDouble(43) * A_stir / s
            Call A_stir_in2_ft.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61208), TextDecoder.Decode("", 58157), TextDecoder.Decode("", 57980) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58965), TextDecoder.Decode("", 62624), "", GeometryHelpers.ConfigTextTwo, "", "", CStr(Math.Round(maxAvf, ACI447_2_19_1_1_Word.Style)), ACI447_2_19_1_1_Word.Material & TextDecoder.Decode("", 59785))

            AREMA_2021_MaxShearReinforcementStrengthParallelBars = maxAvf
        End Function
    End Class
End Module
