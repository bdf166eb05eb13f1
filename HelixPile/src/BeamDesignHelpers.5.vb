' Computes three results, moment, reaction and shear, from a load and a span, choosing one of nine
' coefficient sets with an integer support code. Coefficients are read by index through
' BinaryResources.GetDouble, and log text is read through TextDecoder.Decode, so the numbers and
' messages are kept outside this code. Results go back through ByRef parameters, and each result
' can be written to a supplied log as it is computed. The reaction is scaled by one shared factor
' at the end, and the logged reaction applies that same factor in advance, so the log and the
' output agree.
Partial Module BeamDesignHelpers

    Partial Public Class LoadRecord

        ''' <summary>
        ''' For codes outside 0 to 8 no case matches, so moment and shear keep whatever values the
        ''' caller passed in, and only reaction is still rescaled at the end. Logger is only read,
        ''' never reassigned, despite being ByRef; passing Nothing turns logging off without
        ''' affecting the results.
        ''' </summary>
        Public Sub SolveUniformLoads(ByVal load As Double, ByVal span As Double, ByVal supportType As Integer, ByRef moment As Double, _
                                        ByRef reaction As Double, ByRef shear As Double, ByRef logger As FileUtilities.LogFile)

            ' Moment scales with load times span squared and shear with load times span, except
            ' where a case uses a fixed value. For load 2 and span 3, those products are 18 and 6,
            ' and doubling the span multiplies moment by four and shear by two.
            Select Case supportType
                Case 0
                    ' Case 0 divides by its tabled values instead of multiplying by them, and its
                    ' reaction is a fixed entry that does not depend on load or span.
                    moment = load * span * span / BinaryResources.GetDouble(93)
                    reaction = BinaryResources.GetDouble(8)
                    shear = load * span / BinaryResources.GetDouble(11)
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 60986) + CStr(moment))
                    ' The reaction is logged after multiplying by the same factor used at the end
                    ' of the method, so the logged figure matches the value returned; reaction
                    ' itself is not changed here.
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 62010) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 63260) + CStr(shear))
                Case 1
                    ' In cases 1 to 4, shear is also divided by a second tabled value. Case 1
                    ' reuses index 93, which case 0 uses as its moment divisor, so editing that
                    ' entry affects both cases.
                    moment = BinaryResources.GetDouble(827) * load * span * span
                    ' Index 467 supplies the reaction factor for cases 1 and 5 through 8, so
                    ' changing that entry changes all five; these cases also share the same
                    ' reaction log prefix key.
                    reaction = BinaryResources.GetDouble(467) * load * span * span
                    shear = BinaryResources.GetDouble(60) * load * span / BinaryResources.GetDouble(93)
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 59744) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58890) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58962) + CStr(shear))
                Case 2
                    moment = BinaryResources.GetDouble(828) * load * span * span
                    reaction = BinaryResources.GetDouble(16) * load * span * span
                    shear = BinaryResources.GetDouble(92) * load * span / BinaryResources.GetDouble(85)
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58672) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 63306) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58440) + CStr(shear))
                Case 3
                    moment = BinaryResources.GetDouble(829) * load * span * span
                    reaction = BinaryResources.GetDouble(830) * load * span * span
                    shear = BinaryResources.GetDouble(831) * load * span / BinaryResources.GetDouble(367)
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58868) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 62564) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 60661) + CStr(shear))
                Case 4
                    moment = BinaryResources.GetDouble(832) * load * span * span
                    reaction = BinaryResources.GetDouble(833) * load * span * span
                    shear = BinaryResources.GetDouble(113) * load * span / BinaryResources.GetDouble(115)
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 61062) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 62668) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 61037) + CStr(shear))
                Case 5
                    ' Case 5 sets moment to index 8, the same fixed entry that case 0 uses for its
                    ' reaction, so here moment ignores load and span. In cases 5 to 8, shear has
                    ' no divisor.
                    moment = BinaryResources.GetDouble(8)
                    reaction = BinaryResources.GetDouble(467) * load * span * span
                    shear = BinaryResources.GetDouble(17) * load * span
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 57856) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58890) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 62556) + CStr(shear))
                Case 6
                    moment = BinaryResources.GetDouble(834) * load * span * span
                    reaction = BinaryResources.GetDouble(467) * load * span * span
                    shear = BinaryResources.GetDouble(835) * load * span
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 59740) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58890) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58028) + CStr(shear))
                Case 7
                    moment = BinaryResources.GetDouble(69) * load * span * span
                    reaction = BinaryResources.GetDouble(467) * load * span * span
                    shear = BinaryResources.GetDouble(177) * load * span
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 62957) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58890) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 59787) + CStr(shear))

                Case 8
                    moment = BinaryResources.GetDouble(836) * load * span * span
                    reaction = BinaryResources.GetDouble(467) * load * span * span
                    shear = BinaryResources.GetDouble(837) * load * span
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 59620) + CStr(moment))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 58890) + CStr(reaction * BinaryResources.GetDouble(3)))
                    If Not logger Is Nothing Then logger.WriteMSG(TextDecoder.Decode("", 60837) + CStr(shear))

            End Select

            ' This scaling runs once, after the Select, on whatever reaction holds, including the
            ' caller's own value when no case matched. Moving it into the cases or repeating it
            ' would change the scale of every returned reaction.
            reaction = reaction * BinaryResources.GetDouble(3)
        End Sub

    End Class

End Module
