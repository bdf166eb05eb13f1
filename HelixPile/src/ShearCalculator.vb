Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Scales the stirrup area by a resource factor and divides by the spacing s, so halving s
        ''' doubles the result; an s of zero gives an infinite Double rather than an exception.
        ''' </summary>
        Public Function AREMA_2021_MaxShearReinforcementStrengthParallelBars(ByRef A_stir As Double, ByRef s As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim maxAvf As Double = BinaryResources.GetDouble(43) * A_stir / s
            ' Only the report copy is rounded, to projectInfo.Style decimals; the returned value
            ' keeps full precision.
            Call report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61208), TextDecoder.Decode("", 58157), TextDecoder.Decode("", 57980) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58965), TextDecoder.Decode("", 62624), "", GeometryHelpers.ConfigTextTwo, "", "", CStr(Math.Round(maxAvf, projectInfo.Style)), projectInfo.Material & TextDecoder.Decode("", 59785))

            AREMA_2021_MaxShearReinforcementStrengthParallelBars = maxAvf
        End Function
    End Class
End Module
