Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes a three-term sum NDF = HF/FY + NT*GM*|AC|/AS2 + T*|UM|/N and writes it twice:
        ''' once as a symbolic equation and once with the rounded numbers substituted. HF keeps its
        ''' sign, while AC and UM enter as absolute values. A zero FY, AS2 or N gives infinity or
        ''' NaN rather than an exception.
        ''' </summary>
        Public Function IS800_Check9322_1(ByRef HF As Double, ByRef FY As Double, ByRef NT As Double, ByRef GM As Double, ByRef AC As Double, ByRef AS2 As Double, ByRef T As Double, ByRef UM As Double, ByRef N As Double, ByRef FR As FormulaFormatting.FractionBuilder, ByRef OP As ProjectInfoHelper.ProjectInfo2) As Double
            ' For example, HF 100 / FY 400 = 0.25, then NT 1 * GM 1.1 * |AC -50| / AS2 220 = 0.25,
            ' then T 1 * |UM 30| / N 120 = 0.25, so NDF = 0.75.
            Dim NDF As Double = HF / FY + NT * GM * Math.Abs(AC) / AS2 + T * Math.Abs(UM) / N

            ' Each term is rendered into its own slot at index GetInt(1), GetInt(0) or GetInt(3).
            ' The array length GetInt(2) must exceed all three indices, or the assignment throws
            ' IndexOutOfRangeException.
            Dim FRACTION(BinaryResources.GetInt(2) - 1) As String

            ' The values placed below show that Alpha_ holds numerator factors and Beta_ holds
            ' denominator factors. The T arrays carry companion text for the same index. The C and
            ' CT arrays are never filled here, so each call receives them with Nothing entries.
            Dim Alpha_, Beta_ As String()
            Dim AlphaT_, BetaT_ As String()
            Dim AlphaC_, BetaC_ As String()
            Dim AlphaCT_, BetaCT_ As String()

            ' The first term has a single factor above and a single factor below, both at index
            ' GetInt(1).
            Alpha_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(0) - 1) {}
            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62097)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62960)
            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62209)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61816)

            ' Only the first term passes empty text as its first argument. Terms two and three
            ' pass a decoded string in that position.
            FRACTION(BinaryResources.GetInt(1)) = FR.Return_FractionGeneric("", "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' The numerator arrays are reallocated to GetInt(2) because the second term has three
            ' numerator factors, at indices GetInt(1), GetInt(0) and GetInt(3).
            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62619)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57626)
            Alpha_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61729)
            AlphaT_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61829)
            Alpha_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60121)
            AlphaT_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63261)

            ' The denominator arrays are also reallocated rather than cleared, so no entry from
            ' the previous term carries into this one.
            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60121)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61816)

            FRACTION(BinaryResources.GetInt(0)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 63219), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' The third term has two numerator factors, at GetInt(1) and GetInt(0). The arrays are
            ' sized GetInt(3) to cover them.
            Alpha_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(3) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62889)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57952)
            Alpha_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60121)
            AlphaT_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60440)

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60121)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63013)

            FRACTION(BinaryResources.GetInt(3)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 63219), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' This emits the symbolic equation, with NDF rounded to GetInt(2) decimals for display
            ' only.
            FR.Add_GenericEquations(TextDecoder.Decode("", 58387), TextDecoder.Decode("", 57538), FRACTION, Math.Round(NDF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58812))

            '==========================================================================================================

            Alpha_ = New String(BinaryResources.GetInt(0) - 1) {}
            ' In the second pass, the same slots and array sizes are rebuilt with numbers in place
            ' of labels, and the T arrays stay empty.
            AlphaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(0) - 1) {}
            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            ' HF and FY are rounded to OP.Style decimals and OP.Material is appended. The &
            ' operator formats the number with the current culture.
            Alpha_(BinaryResources.GetInt(1)) = Math.Round(HF, OP.Style) & OP.Material
            Beta_(BinaryResources.GetInt(1)) = Math.Round(FY, OP.Style) & OP.Material

            FRACTION(BinaryResources.GetInt(1)) = FR.Return_FractionGeneric("", "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            ' Assigning a rounded Double to a String element relies on implicit conversion. NT and
            ' GM use GetInt(2) decimals, while AC uses OP.Flags decimals with OP.Packaging
            ' appended.
            Alpha_(BinaryResources.GetInt(1)) = Math.Round(NT, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(0)) = Math.Round(GM, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(3)) = Math.Round(AC, OP.Flags) & OP.Packaging

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            ' The single denominator factor AS2 follows the same OP.Flags/OP.Packaging formatting
            ' as AC.
            Beta_(BinaryResources.GetInt(1)) = Math.Round(AS2, OP.Flags) & OP.Packaging

            FRACTION(BinaryResources.GetInt(0)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 63219), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            Alpha_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(3) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(3) - 1) {}

            ' The third term's numbers are T and UM over N, mirroring the symbolic layout of the
            ' first pass.
            Alpha_(BinaryResources.GetInt(1)) = Math.Round(T, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(0)) = Math.Round(UM, OP.Flags) & OP.Packaging

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = Math.Round(N, OP.Flags) & OP.Packaging

            FRACTION(BinaryResources.GetInt(3)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 63219), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' The numeric equation uses a different leading label from the symbolic one but shows
            ' the same rounded NDF.
            FR.Add_GenericEquations(TextDecoder.Decode("", 63421), TextDecoder.Decode("", 57538), FRACTION, Math.Round(NDF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59557))

            ' The unrounded sum is returned, so callers comparing it against a limit see full
            ' precision.
            Return NDF
        End Function

        ''' <summary>
        ''' This variant has the same two-pass report as the first check. The second term gains the
        ''' constant GetDouble(111), and the third term gains the extra factor B1. All parameters
        ''' are only read.
        ''' </summary>
        Public Function IS800_Check9322_2(ByRef HF As Double, ByRef FY As Double, ByRef NT As Double, ByRef GM As Double, ByRef AC As Double, ByRef AS2 As Double, ByRef T As Double, ByRef UM As Double, ByRef N As Double, ByRef FR As FormulaFormatting.FractionBuilder, ByRef OP As ProjectInfoHelper.ProjectInfo2, ByRef B1 As Double) As Double
            ' For example, if the second term is zero, then HF 100 / FY 400 = 0.25, and T 1 * B1
            ' 0.9 * |UM 40| / N 120 = 0.3, giving NDF = 0.55.
            Dim NDF As Double = HF / FY + BinaryResources.GetDouble(111) * NT * GM * Math.Abs(AC) / AS2 + T * B1 * Math.Abs(UM) / N

            ' The slot indices and the array length are the same as in the first check, so the
            ' same rule holds: GetInt(2) must exceed every index used.
            Dim FRACTION(BinaryResources.GetInt(2) - 1) As String

            Dim Alpha_, Beta_ As String()
            Dim AlphaT_, BetaT_ As String()
            Dim AlphaC_, BetaC_ As String()
            Dim AlphaCT_, BetaCT_ As String()

            Alpha_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(0) - 1) {}
            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58942)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62447)
            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57894)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58540)

            FRACTION(BinaryResources.GetInt(1)) = FR.Return_FractionGeneric("", "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' Three numerator labels go into arrays of length GetInt(2).
            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60488)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60035)
            Alpha_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60173)
            AlphaT_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57740)
            Alpha_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61293)
            AlphaT_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62200)

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61293)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61410)

            FRACTION(BinaryResources.GetInt(0)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 59709), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' Here the third term also has three numerator factors, so its arrays are sized
            ' GetInt(2) rather than the GetInt(3) used in the first check.
            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62269)
            AlphaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62952)
            Alpha_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60173)
            AlphaT_(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63057)
            Alpha_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61293)
            AlphaT_(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59442)

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61293)
            BetaT_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58540)

            FRACTION(BinaryResources.GetInt(3)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 59709), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' The symbolic form is written first, with NDF rounded to GetInt(2) decimals.
            FR.Add_GenericEquations(TextDecoder.Decode("", 57710), TextDecoder.Decode("", 62311), FRACTION, Math.Round(NDF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63033))

            '==========================================================================================================

            Alpha_ = New String(BinaryResources.GetInt(0) - 1) {}
            ' The numeric pass starts with fresh first-term arrays, so nothing from the symbolic
            ' pass remains in them.
            AlphaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(0) - 1) {}
            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = Math.Round(HF, OP.Style) & OP.Material
            Beta_(BinaryResources.GetInt(1)) = Math.Round(FY, OP.Style) & OP.Material

            FRACTION(BinaryResources.GetInt(1)) = FR.Return_FractionGeneric("", "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            ' Unlike the first check, the printed numerator of the second term starts with fixed
            ' decoded text ahead of the rounded NT.
            Alpha_(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60205) & Math.Round(NT, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(0)) = Math.Round(GM, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(3)) = Math.Round(AC, OP.Flags) & OP.Packaging

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = Math.Round(AS2, OP.Flags) & OP.Packaging

            FRACTION(BinaryResources.GetInt(0)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 59709), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' This reallocation must stay at GetInt(2), because three numeric factors follow.
            Alpha_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaT_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaC_ = New String(BinaryResources.GetInt(2) - 1) {}
            AlphaCT_ = New String(BinaryResources.GetInt(2) - 1) {}

            Alpha_(BinaryResources.GetInt(1)) = Math.Round(T, BinaryResources.GetInt(2))
            ' B1 is printed with GetInt(2) decimals between T and UM, matching the order of the
            ' factors in NDF.
            Alpha_(BinaryResources.GetInt(0)) = Math.Round(B1, BinaryResources.GetInt(2))
            Alpha_(BinaryResources.GetInt(3)) = Math.Round(UM, OP.Flags) & OP.Packaging

            Beta_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaT_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaC_ = New String(BinaryResources.GetInt(0) - 1) {}
            BetaCT_ = New String(BinaryResources.GetInt(0) - 1) {}

            Beta_(BinaryResources.GetInt(1)) = Math.Round(N, OP.Flags) & OP.Packaging

            FRACTION(BinaryResources.GetInt(3)) = FR.Return_FractionGeneric(TextDecoder.Decode("", 59709), "", AlphaCT_, Alpha_, AlphaT_, AlphaC_, BetaCT_, Beta_, BetaT_, BetaC_)

            ' The numeric equation is written last, after the symbolic one.
            FR.Add_GenericEquations(TextDecoder.Decode("", 58583), TextDecoder.Decode("", 62311), FRACTION, Math.Round(NDF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63581))

            ' NDF is returned unrounded.
            Return NDF
        End Function
    End Class
End Module
