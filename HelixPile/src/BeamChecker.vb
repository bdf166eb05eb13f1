' Works out two shear quantities for a steel beam check and writes each step into a formula trace
' as it goes. One function picks a shear area formula from the section's numeric Type. The other
' turns a shear force and a reference force into a reduction factor for moment capacity. Both
' append to a FractionBuilder that the caller passes in, so calling them one after another builds
' one running calculation record. Coefficients come from BinaryResources and trace labels come
' from TextDecoder.
Partial Module SteelDesignChecks
Partial Public Class BeamChecker


    Public Const ClassOne As Integer = 1
    Public Const ClassTwo As Integer = 2
    Public Const ClassThree As Integer = 3


#Region "Shear Checks"

    Private Function BS5950_ShearArea_Avy(ByRef fc As SteelBeamXml.SteelBeamSection,
                                            ByRef calcTracer As FormulaFormatting.FractionBuilder,
                                            ByRef db As ProjectInfoHelper.ProjectInfo2) As Double
        ' Left at zero when fc.Type matches no case, so an unrecognised type returns a zero area
        ' and adds nothing to the trace.
        Dim Avy As Double
        ' Cases are tested top to bottom, so the case keyed on BinaryResources.GetInt(21) applies
        ' only to a Type that 0, 3 or 2 have not already caught, and it would shadow Case 1 if the
        ' two values were equal.
        Select Case fc.Type
            Case 0
                ' Types 0 and 3 use the same formula, A less T times tw; for example, A 50, T 2
                ' and tw 1.5 give 47.
                Avy = fc.A - fc.T * fc.tw
                ' The trace shows Avy rounded to db.Precision places, while the function returns
                ' the unrounded value.
                calcTracer.Add_TwoParameterSubtract(TextDecoder.Decode("", 61689), TextDecoder.Decode("", 57824), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61367), TextDecoder.Decode("", 59247), TextDecoder.Decode("", 59281), CStr(Math.Round(Avy, db.Precision)), TextDecoder.Decode("", 60398))

            Case 3
                Avy = fc.A - fc.T * fc.tw
                calcTracer.Add_TwoParameterSubtract(TextDecoder.Decode("", 61689), TextDecoder.Decode("", 57824), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61367), TextDecoder.Decode("", 59247), TextDecoder.Decode("", 59281), CStr(Math.Round(Avy, db.Precision)), TextDecoder.Decode("", 60398))

            Case 2
                ' Takes the bf share of A out of bf plus D; for example, A 60, bf 20 and D 40 give
                ' 20. A zero denominator gives a non-finite Double rather than an exception.
                Avy = fc.A * fc.bf / (fc.bf + fc.D)
                calcTracer.Add_TwoParameterFraction(TextDecoder.Decode("", 63348), TextDecoder.Decode("", 57824), TextDecoder.Decode("", 62543), TextDecoder.Decode("", 61367), TextDecoder.Decode("", 62667), TextDecoder.Decode("", 57572), CStr(Math.Round(Avy, db.Precision)), "")

            Case BinaryResources.GetInt(21)
                ' Same form as types 0 and 3, but the T times tw term is scaled by a resource
                ' coefficient.
                Avy = fc.A - BinaryResources.GetDouble(11) * fc.T * fc.tw
                calcTracer.Add_TwoParameterSubtract(TextDecoder.Decode("", 61689), TextDecoder.Decode("", 57824), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61367), TextDecoder.Decode("", 60685), TextDecoder.Decode("", 59281), CStr(Math.Round(Avy, db.Precision)), TextDecoder.Decode("", 60398))

            Case 1
                ' Scales A by the ratio of two resource coefficients, with no thickness term.
                Avy = BinaryResources.GetDouble(11) * fc.A / BinaryResources.GetDouble(10)
                calcTracer.Add_TwoParameterMultiply(TextDecoder.Decode("", 60199), TextDecoder.Decode("", 62646), TextDecoder.Decode("", 61755), "", TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61367), CStr(Math.Round(Avy, db.Precision)), "")

        End Select

        Return Avy
    End Function
    '-----------------------------------------------------------
    Private Function BS5950_ReductionInMomentCap_DueToShear(ByRef Vc As Double,
                                                      ByRef Vtr As Double,
                                                      ByRef calcTracer As FormulaFormatting.FractionBuilder,
                                                            ByRef Anno As String) As Double
        ' Seeded with the same resource value the low-shear branch assigns, so delta is set on
        ' both paths before it is returned.
        Dim delta As Double = BinaryResources.GetDouble(8)
        ' The heading text is written before either branch, so every call introduces the check in
        ' the trace.
        calcTracer.Add_SimpleText(TextDecoder.Decode("", 57588))
        ' When Vc is at most a resource multiple of Vtr, delta keeps its starting value; otherwise
        ' it is computed from the ratio Vc/Vtr.
        If Vc <= BinaryResources.GetDouble(111) * Vtr Then
            delta = BinaryResources.GetDouble(8)
            calcTracer.Add_TwoParameterMultiply(TextDecoder.Decode("", 60649), TextDecoder.Decode("", 62731) & Anno, TextDecoder.Decode("", 60956), "", TextDecoder.Decode("", 62756), TextDecoder.Decode("", 63426) & Anno, CStr(BinaryResources.GetInt(1)), "")

        Else
            ' Vtr is used as a divisor only in this branch, where the scaled ratio is offset and
            ' then raised to a resource power.
            delta = (BinaryResources.GetDouble(11) * Vc / Vtr - BinaryResources.GetDouble(9)) ^ BinaryResources.GetDouble(11)
            ' Anno is appended to the force labels so that repeated calls label their forces
            ' distinctly, and delta is rounded to a resource-given number of places rather than
            ' db.Precision.
            calcTracer.Add_ParenthesesTwoParameterFractionMergeParameterParPower(TextDecoder.Decode("", 58427), TextDecoder.Decode("", 63426) & Anno, TextDecoder.Decode("", 62276), TextDecoder.Decode("", 62731) & Anno, "", TextDecoder.Decode("", 62756), TextDecoder.Decode("", 63426) & Anno, "", TextDecoder.Decode("", 62533), TextDecoder.Decode("", 59169), "", TextDecoder.Decode("", 59515),
                                                                                                          CStr(Math.Round(delta, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61035))
        End If

        Return delta
    End Function
#End Region


End Class
End Module
