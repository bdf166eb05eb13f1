Partial Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' The reference is scaled with the d fields of MaterialTable rows. Here epsilon is the
        ''' plain ratio p235 over pys rather than its square root, the three limits scale with that
        ''' ratio, and the report shows its square root. Example: pys twice p235 gives epsilon 0.5,
        ''' a displayed value of 0.71, and limits half the size of the resource constants.
        ''' </summary>
        Private Function BS5950_Classify_PipeBending(ByRef SC As SteelBeamXml.SteelBeamSection, ByRef pys As Double, ByRef unit As Integer, ByRef FO As FormulaFormatting.FractionBuilder, ByRef funit As ProjectInfoHelper.ProjectInfo2) As Integer
            '2-Classification of cross-sections (BS 5950:2000,page 27,Table 11 )
            '------------------------------------------------------
            'Steel grade and stress 
            Dim p235 As Double = BinaryResources.GetDouble(1045)
            ' The same unit-system test and row indexing as the other routines, but the scaling
            ' uses the d field.
            If unit <> BinaryResources.GetInt(3) Then
                p235 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unit - BinaryResources.GetInt(0)).d
            End If
            '------------------------------------------------------
            'Classify the cross-section
            Dim epsilon As Double = p235 / pys
            ' Returned unchanged only when the diameter ratio is at or below all three limits.
            Dim Classify As Integer = BinaryResources.GetInt(0)

            FO.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60206), "", "", TextDecoder.Decode("", 61417), TextDecoder.Decode("", 62037), "", Math.Round(Math.Sqrt(epsilon), BinaryResources.GetInt(2)), TextDecoder.Decode("", 61351), Math.Round(p235, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(pys, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' The limits are tested in the order plimit, elimit, rlimit, so the cascade depends on
            ' how they are ordered.
            Dim plimit As Double = BinaryResources.GetDouble(359) * epsilon
            Dim elimit As Double = BinaryResources.GetDouble(87) * epsilon
            Dim rlimit As Double = BinaryResources.GetDouble(109) * epsilon

            FO.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58647), TextDecoder.Decode("", 57368), TextDecoder.Decode("", 62520), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 57870), Math.Round(plimit, BinaryResources.GetInt(2)), "")
            FO.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62421), TextDecoder.Decode("", 57870), TextDecoder.Decode("", 61634), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 57870), Math.Round(elimit, BinaryResources.GetInt(2)), "")
            FO.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58535), TextDecoder.Decode("", 61831), TextDecoder.Decode("", 62909), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 57870), Math.Round(rlimit, BinaryResources.GetInt(2)), "")

            ' The ratio is diameter D over wall thickness tP. For example, D = 168.3 and tP = 5
            ' give 33.66. In the report it is rounded to funit.Alignment digits, while the limits
            ' are rounded to GetInt(2) digits.
            Dim e As Double = SC.D / SC.tP

            FO.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58471), "", TextDecoder.Decode("", 61825), "", "", TextDecoder.Decode("", 61187), TextDecoder.Decode("", 60461), "", Math.Round(e, funit.Alignment), TextDecoder.Decode("", 61351), Math.Round(SC.D, funit.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(SC.tP, funit.Alignment))

            ' Same three-step cascade as the web and flange routines: a direct test against one
            ' limit, plus an inline-If indicator for the next limit compared with
            ' BinaryResources.GetInt(1).
            If e > plimit And If(Not (e <= elimit), 1, 0) = BinaryResources.GetInt(1) Then
                Classify = BinaryResources.GetInt(3)
                FO.Add_SimpleText(TextDecoder.Decode("", 57834))
            ElseIf e > elimit And If(Not (e <= rlimit), 1, 0) = BinaryResources.GetInt(1) Then
                Classify = BinaryResources.GetInt(2)
                FO.Add_SimpleText(TextDecoder.Decode("", 60526))
            ElseIf e > rlimit Then
                ' Reached only when D over tP exceeds rlimit and both compound tests above failed.
                Classify = BinaryResources.GetInt(15)
                FO.Add_SimpleText(TextDecoder.Decode("", 61446))
            Else
                ' On fall-through Classify keeps GetInt(0).
                FO.Add_SimpleText(TextDecoder.Decode("", 59112))
            End If

            Return Classify

        End Function

        ''' <summary>
        ''' Uses the same plain-ratio epsilon as the bending routine but only one limit. The result
        ''' is either GetInt(15) or GetInt(2), never the initial value.
        ''' </summary>
        Private Function BS5950_Classify_PipeCompression(ByRef SC As SteelBeamXml.SteelBeamSection, ByRef pys As Double, ByRef unit As Integer, ByRef FO As FormulaFormatting.FractionBuilder, ByRef funit As ProjectInfoHelper.ProjectInfo2) As Integer
            '2-Classification of cross-sections (BS 5950:2000,page 27,Table 11 )
            '-----------------------------------------------------------------
            'Steel grade and stress 
            Dim p235 As Double = BinaryResources.GetDouble(1045)
            If unit <> BinaryResources.GetInt(3) Then
                p235 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unit - BinaryResources.GetInt(0)).d
            End If
            '------------------------------------------------------
            'Classify the cross-section
            Dim epsilon As Double = p235 / pys
            Dim Classify As Integer = BinaryResources.GetInt(0)

            FO.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60637), "", "", TextDecoder.Decode("", 60281), TextDecoder.Decode("", 61219), "", Math.Round(Math.Sqrt(epsilon), BinaryResources.GetInt(2)), TextDecoder.Decode("", 57525), Math.Round(p235, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(pys, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' The single limit uses constant GetDouble(324), which is the same constant the web
            ' routine uses for its first limit.
            Dim limit As Double = BinaryResources.GetDouble(324) * epsilon

            FO.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 61510), TextDecoder.Decode("", 60655), TextDecoder.Decode("", 60743), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61779), Math.Round(limit, BinaryResources.GetInt(2)), "")


            ' The ratio is D over tP, exactly as in the bending routine. The caller computes both
            ' ratios independently and keeps the larger class.
            Dim e As Double = SC.D / SC.tP

            FO.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58800), "", TextDecoder.Decode("", 61092), "", "", TextDecoder.Decode("", 61623), TextDecoder.Decode("", 59312), "", Math.Round(e, funit.Alignment), TextDecoder.Decode("", 57525), Math.Round(SC.D, funit.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(SC.tP, funit.Alignment))

            ' Strictly greater than the limit selects GetInt(15). Equal to the limit falls into
            ' the other branch.
            If e > limit Then
                Classify = BinaryResources.GetInt(15)
                FO.Add_SimpleText(TextDecoder.Decode("", 58706))
            Else
                Classify = BinaryResources.GetInt(2)
                FO.Add_SimpleText(TextDecoder.Decode("", 57560))
            End If

            Return Classify

        End Function

        ''' <summary>
        ''' Unlike the pipe routines, epsilon here is the square root of p235 over pys. The Rolled
        ''' argument, which receives the caller's Sec_RHS_CFS_Classify_As_CHS, picks between two
        ''' sets of constants. The web ratio T over tw then goes through the usual three-branch
        ''' cascade.
        ''' </summary>
        Private Function BS5950_Classify_RHS_WebClass(ByRef SC As SteelBeamXml.SteelBeamSection, ByRef pys As Double, ByRef unit As Integer, ByRef FO As FormulaFormatting.FractionBuilder, ByRef funit As ProjectInfoHelper.ProjectInfo2, ByRef Rolled As Boolean) As Integer
            '2-Classify the cross section of the web (BS 5950:2000,page 27,Table 11 )
            '------------------------------------------------------
            'Steel grade and stress 
            Dim p235 As Double = BinaryResources.GetDouble(1045)
            If unit <> BinaryResources.GetInt(3) Then
                ' Same scaling through the d field as the pipe routines.
                p235 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unit - BinaryResources.GetInt(0)).d
            End If
            '------------------------------------------------------
            Dim epsilon As Double = Math.Sqrt(p235 / pys)
            Dim Classify As Integer = BinaryResources.GetInt(0)
            '------------------------------------------------------

            FO.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 62574), "", "", TextDecoder.Decode("", 57524), TextDecoder.Decode("", 63415), "", Math.Round(epsilon, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60653), Math.Round(p235, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(pys, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            Dim plimit As Double
            Dim elimit As Double
            Dim rlimit As Double

            ' Rolled selects constants 1046, 89 and 1047. Otherwise 244, 324 and 99 are used. Each
            ' set writes its own report labels and trailing text.
            If Rolled = True Then

                plimit = BinaryResources.GetDouble(1046) * epsilon
                elimit = BinaryResources.GetDouble(89) * epsilon
                rlimit = BinaryResources.GetDouble(1047) * epsilon

                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 59079), TextDecoder.Decode("", 58344), TextDecoder.Decode("", 58020), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(plimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60138))
                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 63109), TextDecoder.Decode("", 63120), TextDecoder.Decode("", 62134), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(elimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60138))
                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 63585), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 61388), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(rlimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60138))


            Else
                plimit = BinaryResources.GetDouble(244) * epsilon
                elimit = BinaryResources.GetDouble(324) * epsilon
                rlimit = BinaryResources.GetDouble(99) * epsilon

                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 59079), TextDecoder.Decode("", 58344), TextDecoder.Decode("", 58380), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(plimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60124))
                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 63109), TextDecoder.Decode("", 63120), TextDecoder.Decode("", 60096), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(elimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60124))
                FO.Add_TwoParameterMultiply(TextDecoder.Decode("", 63585), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 63514), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(rlimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60124))
            End If

            ' Example: T = 200 and tw = 10 give c = 20, which is compared with the three
            ' epsilon-scaled limits chosen above.
            Dim c As Double = SC.T / SC.tw

            FO.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58738), "", TextDecoder.Decode("", 61606), "", "", TextDecoder.Decode("", 60619), TextDecoder.Decode("", 62625), "", Math.Round(c, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60653), Math.Round(SC.T, funit.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(SC.tw, funit.Alignment))

            ' Branch order and the inline-If indicator follow the same pattern as the other
            ' cascades. The first match wins.
            If c > plimit And If(Not (c <= elimit), 1, 0) = BinaryResources.GetInt(1) Then
                Classify = BinaryResources.GetInt(3)
                FO.Add_SimpleText(TextDecoder.Decode("", 58679))
            ElseIf c > elimit And If(Not (c <= rlimit), 1, 0) = BinaryResources.GetInt(1) Then
                Classify = BinaryResources.GetInt(2)
                FO.Add_SimpleText(TextDecoder.Decode("", 61831))
            ElseIf c > rlimit Then
                Classify = BinaryResources.GetInt(15)
                FO.Add_SimpleText(TextDecoder.Decode("", 63383))
            Else
                ' Classify stays at its initial value when c is at or below every limit.
                FO.Add_SimpleText(TextDecoder.Decode("", 60140))
            End If


            Return Classify

        End Function

    End Class

End Module
