' Picks a coefficient for a given Ts from one of three ranges split by two resource thresholds,
' and records the chosen value as one equation step in the supplied FractionBuilder. The lower and
' upper ranges compute the value through GeometryHelpers.Find_VALinBetweenX with different
' resource arguments, while the middle range uses a fixed resource value.
imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox


Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        ''' <summary>
        ''' Ts is passed ByRef but never reassigned here; stepOutput must not be Nothing, since
        ''' every branch calls Add_SimpleEqual on it exactly once.
        ''' </summary>
        Public Shared Function MSE_DTmax_AllenDiagramSteelStrips(ByRef Ts As Double, ByRef stepOutput As FormulaFormatting.FractionBuilder) As Double
            Dim Cests As Double

            ' Both comparisons are strict, so a Ts equal to either threshold takes the Else
            ' branch.
            If Ts < BinaryResources.GetDouble(2) _
        Then
                Dim Ts1 As Double = GeometryHelpers.Find_VALinBetweenX(Ts, BinaryResources.GetDouble(8), BinaryResources.GetDouble(82), BinaryResources.GetDouble(9), BinaryResources.GetDouble(2))
                ' Only the displayed value is rounded, to the digit count from resource integer 2;
                ' Cests keeps the unrounded Ts1.
                stepOutput.Add_SimpleEqual(TextDecoder.Decode("λ", 62893), TextDecoder.Decode("Ts", 59861),
                                           TextDecoder.Decode("", 60780) & Round(Ts1, BinaryResources.GetInt(2)), TextDecoder.Decode("( From Curve)", 58030))
                Cests = Ts1
            ElseIf Ts > BinaryResources.GetDouble(247) Then
                Dim Ts2 As Double = GeometryHelpers.Find_VALinBetweenX(Ts, BinaryResources.GetDouble(247), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(155))
                stepOutput.Add_SimpleEqual(TextDecoder.Decode("λ", 62893), TextDecoder.Decode("Ts", 59861),
                                           TextDecoder.Decode("", 58828) & Round(Ts2, BinaryResources.GetInt(2)), TextDecoder.Decode("( From Curve)", 58391))
                Cests = Ts2
            Else
                stepOutput.Add_SimpleEqual(TextDecoder.Decode("λ", 62893), TextDecoder.Decode("Ts", 59861),
                                           TextDecoder.Decode("", 61233), TextDecoder.Decode("Good!", 58082))
                ' This range ignores Ts and returns the same constant every time.
                Cests = BinaryResources.GetDouble(9)
            End If

            Return Cests
        End Function

    End Class
End Module
