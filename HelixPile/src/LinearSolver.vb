''' <summary>
''' Solves a small linear relation for share, ratio and remainder, writing all three back through
''' ByRef parameters; coefficients come from numbered constants in BinaryResources.
''' </summary>
Friend Module LinearSolver

    Friend Sub loadReturn(ByRef total As Double, ByRef coefficient As Double, ByRef reference As Double, ByRef target As Double, ByRef remainder As Double, ByRef share As Double, ByRef ratio As Double)
        Dim numerator As Double = (BinaryResources.GetDouble(43) * target - reference * total)
        Dim denominator As Double = (-coefficient * total / BinaryResources.GetDouble(11) + reference)

        ' A zero denominator gives Infinity or NaN, not an exception.
        share = numerator / denominator
        ' Needs share from the line above.
        ratio = (BinaryResources.GetDouble(11) * reference - share * coefficient) / total
        remainder = total - share
    End Sub

End Module
