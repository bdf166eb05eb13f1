' Computes a critical compressive stress for a steel member and returns it multiplied by
' code.Thickness. Along the way it appends a step-by-step text trace to tracer and sets
' DesignStatus to name the branch taken. Slenderness ratios built from effective lengths and radii
' of gyration are reduced to one governing ratio, which sets an elastic buckling stress. That
' stress feeds one of two critical-stress formulas, chosen by comparing the governing ratio with a
' limit derived from E/Fy. When either compactness flag is positive, a second pass redoes the
' limit and stress with a reduction factor taken from a width-to-thickness ratio that depends on
' the section type, and that pass overrides the first.
Partial Module SteelDesignChecks


    Partial Public Class BeamChecker

        ''' <summary>
        ''' Of the ByRef arguments, only DesignStatus and tracer are written. tracer must exist,
        ''' because Add is called on it unconditionally. If neither section.WebIsCompact nor
        ''' section.FlangeIsCompact is positive, no branch runs, so the result is zero and
        ''' DesignStatus keeps the caller's value.
        ''' </summary>
        Public Function Fu_Comp_AISC_360_10(ByRef section As SteelBeamXml.SteelBeamSection,
                                            ByRef checkData As SteelBeamXml.BeamCheckData,
                                            ByRef code As SteelCodes.SteelCode,
                                            PhiV As Double,
                                            ByRef DesignStatus As String, ByRef tracer As List(Of String)) As Double

            Dim Lmax As Double = Math.Max(Math.Max(checkData.Lx, checkData.Ly), checkData.Lb)

            Dim Lambda_Ecax As Double
            Dim Lambda_Ecay As Double
            Dim Lambda_EC As Double
            '--Step1: Determine the Elasic Buckling Stress
            Dim DesignCode As String = TextDecoder.Decode("", 58728)
            ' Lambda_EBT keeps the governing slenderness ratio for both passes; Lambda_EC is the
            ' limit it is compared against.
            Dim Lambda_EBT As Double
            Dim Lambda_TBr As Double
            tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))
            ' The x-axis ratio uses Lb, while Lambda_TBr below uses Lx with the same Kx and rX. A
            ' zero radius gives an infinite ratio rather than an exception, since this is Double
            ' division.
            Lambda_Ecax = checkData.Kx * checkData.Lb * BinaryResources.GetDouble(95) / section.rX
            Lambda_Ecay = checkData.Ky * checkData.Ly * BinaryResources.GetDouble(95) / section.rY
            Lambda_TBr = checkData.Kx * checkData.Lx * BinaryResources.GetDouble(95) / section.rX
            tracer.Add(TextDecoder.Decode("", 58481) & CStr(Math.Round(Lambda_Ecax, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63482))
            tracer.Add(TextDecoder.Decode("", 57889) & CStr(Math.Round(Lambda_Ecay, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63482))
            tracer.Add(TextDecoder.Decode("", 62541) & CStr(Math.Round(Lambda_TBr, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63482))
            '--Step2: Determine the Lateral-Torsional Buckling Stress
            Lambda_Ecax = Math.Max(Lambda_Ecax, Lambda_Ecay)
            Lambda_Ecax = Math.Max(Lambda_Ecax, Lambda_TBr)
            'Find Governing Lambda
            Lambda_EBT = Lambda_Ecax
            DesignCode = TextDecoder.Decode("", 57950) & CStr(Math.Round(Lambda_Ecax, BinaryResources.GetInt(2)))
            tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))
            DesignCode = TextDecoder.Decode("", 62345)
            tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))

            ' The limit grows with E/Fy, so a higher yield stress lowers it and pushes more
            ' members into the second formula.
            Lambda_EC = BinaryResources.GetDouble(955) * Math.Pow(section.E / section.Fy, BinaryResources.GetDouble(17))
            ' A larger governing ratio gives a smaller elastic stress; a zero ratio makes FE_EBT
            ' infinite.
            Dim FE_EBT As Double = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * section.E / Math.Pow(Lambda_EBT, BinaryResources.GetDouble(11))
            tracer.Add(TextDecoder.Decode("", 59764) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59582) & CStr(Math.Round(FE_EBT, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63003))

            ' FcrTBr has no initializer, so it stays zero unless one of the branches below assigns
            ' it.
            Dim FcrTBr As Double

            'Step3: Determine the Nominal Strength

            If (If(section.WebIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1)) And (If(section.FlangeIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1)) Then
                ' This first pass runs only when both flags are positive, and in that case the
                ' block further down also runs and overwrites FcrTBr and DesignStatus.
                tracer.Add(TextDecoder.Decode("", 60584) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63482))
                ' A ratio exactly equal to the limit takes the exponential formula.
                If Lambda_EBT <= Lambda_EC Then
                    DesignCode = TextDecoder.Decode("", 60613) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62533)

                    tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))
                    ' The stress depends only on Fy/FE_EBT; as FE_EBT grows very large the
                    ' exponent tends to zero and FcrTBr approaches Fy.
                    FcrTBr = Math.Pow(BinaryResources.GetDouble(959), section.Fy / FE_EBT) * section.Fy
                    tracer.Add(TextDecoder.Decode("", 61298) & CStr(Math.Round(FE_EBT, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58957))

                    DesignStatus = TextDecoder.Decode("", 58536)
                Else
                    DesignCode = TextDecoder.Decode("", 61441) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 59980)

                    tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))

                    ' This branch ignores Fy and scales directly with the elastic stress.
                    FcrTBr = BinaryResources.GetDouble(960) * FE_EBT

                    DesignCode = TextDecoder.Decode("", 62846) & CStr(Math.Round(FcrTBr, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58259)
                    tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))
                    DesignStatus = TextDecoder.Decode("", 59500)
                End If
            End If


            ' Or means this runs when either flag is positive, including when both are, so its
            ' result is the one returned.
            If (section.WebIsCompact > BinaryResources.GetInt(0)) Or (section.FlangeIsCompact > BinaryResources.GetInt(0)) Then
                DesignCode = TextDecoder.Decode("", 63582)
                tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))

                ' FlangeLimit starts at the same value as the unreduced branch, so it is defined
                ' before the ratio tests.
                Dim FlangeLimit As Double = BinaryResources.GetDouble(9)

                'Compact Flanges
                Dim lr1 As Double = BinaryResources.GetDouble(967) * Math.Sqrt(section.E / section.Fy)
                Dim mr1 As Double = BinaryResources.GetDouble(976) * Math.Sqrt(section.E / section.Fy)
                tracer.Add(TextDecoder.Decode("", 59948) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63265) & CStr(Math.Round(lr1, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63482))
                tracer.Add(TextDecoder.Decode("", 59948) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59146) & CStr(Math.Round(mr1, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63482))

                ' For section types not matched below, the member ratio Lambda_TBr stands in for
                ' the width-to-thickness ratio.
                Dim lambda_Flange As Double = Lambda_TBr

                If ((section.Type = BinaryResources.GetInt(1)) Or (section.Type = BinaryResources.GetInt(2)) Or (section.Type = BinaryResources.GetInt(21))) Then
                    'BOX
                    lambda_Flange = section.bf / section.tf
                    ' For example, bf 200 and tf 10 give a ratio of 20, which is what is traced
                    ' here.
                    DesignCode = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61673) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3)))
                    tracer.Add(TextDecoder.Decode("", 59948) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63494) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63482))
                ElseIf section.Type = BinaryResources.GetInt(0) Then
                    ' Pipe
                    lambda_Flange = section.D / section.tP
                    DesignCode = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62489) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3)))
                    tracer.Add(TextDecoder.Decode("", 59948) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62318) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63482))
                ElseIf section.Type = BinaryResources.GetInt(3) Then
                    ' The wall thickness, scaled by a constant, is subtracted from D before
                    ' dividing by tP.
                    lambda_Flange = (section.D - BinaryResources.GetDouble(15) * section.tP) / section.tP
                    DesignCode = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58783) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3)))
                    tracer.Add(TextDecoder.Decode("", 59948) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58926) & CStr(Math.Round(lambda_Flange, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63482))
                End If

                DesignCode = TextDecoder.Decode("", 59393)
                tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))

                ' There are three ranges: at or below lr1 there is no reduction, strictly between
                ' the bounds the factor falls linearly, and at or above mr1 it falls with a power
                ' of the ratio, so a ratio exactly equal to mr1 takes the last branch.
                If lambda_Flange <= lr1 Then
                    FlangeLimit = BinaryResources.GetDouble(9)
                    tracer.Add(TextDecoder.Decode("", 63548))
                ElseIf lambda_Flange > lr1 And lambda_Flange < mr1 Then
                    ' The factor falls linearly with lambda_Flange times sqrt(Fy/E).
                    FlangeLimit = BinaryResources.GetDouble(977) - BinaryResources.GetDouble(961) * lambda_Flange * Math.Sqrt(section.Fy / section.E)
                    DesignCode = TextDecoder.Decode("", 62604) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60099) & CStr(Math.Round(FlangeLimit, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60306)
                    tracer.Add(TextDecoder.Decode("", 63006) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61449) & CStr(Math.Round(FlangeLimit, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61960))
                Else
                    ' The factor drops as a power of lambda_Flange rises, and is inversely
                    ' proportional to Fy.
                    FlangeLimit = BinaryResources.GetDouble(972) * section.E / (section.Fy * Math.Pow(lambda_Flange, BinaryResources.GetDouble(11)))
                    tracer.Add(TextDecoder.Decode("", 59722) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63330) & CStr(Math.Round(FlangeLimit, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62427))
                End If

                ' The limit is recomputed with Fy scaled by FlangeLimit, so a factor below the
                ' unreduced value raises the limit and changes which formula applies.
                Lambda_EC = BinaryResources.GetDouble(955) * Math.Pow(section.E / (FlangeLimit * section.Fy), BinaryResources.GetDouble(17))

                tracer.Add(TextDecoder.Decode("", 61845) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63482))

                If Lambda_EBT <= Lambda_EC Then
                    DesignCode = TextDecoder.Decode("", 60613) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 60104)

                    tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))
                    ' This has the same form as the first pass, but FlangeLimit*Fy replaces Fy
                    ' both in the exponent and as the multiplier.
                    FcrTBr = FlangeLimit * Math.Pow(BinaryResources.GetDouble(959), FlangeLimit * section.Fy / FE_EBT) * section.Fy

                    tracer.Add(TextDecoder.Decode("", 62956) & CStr(Math.Round(FcrTBr, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 60435))

                    DesignStatus = TextDecoder.Decode("", 61114)
                Else
                    DesignCode = TextDecoder.Decode("", 61441) & CStr(Math.Round(Lambda_EC, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 61707)

                    tracer.Add(TextDecoder.Decode("", 59948) & DesignCode & TextDecoder.Decode("", 63482))

                    ' The elastic branch is unaffected by FlangeLimit and matches the first pass.
                    FcrTBr = BinaryResources.GetDouble(960) * FE_EBT

                    tracer.Add(TextDecoder.Decode("", 63300) & CStr(Math.Round(FcrTBr, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 57633))
                    DesignStatus = TextDecoder.Decode("", 59587)
                End If

            End If
            ' The trace records the multiplier and the product that is returned.
            tracer.Add(TextDecoder.Decode("", 58104) & CStr(Math.Round(code.Thickness, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61391) &
                       CStr(Math.Round(code.Thickness * FcrTBr, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 60984))
            ' The result scales linearly with code.Thickness, so a zero thickness returns zero
            ' whatever the stress.
            Return FcrTBr * code.Thickness
        End Function
    End Class
End Module
