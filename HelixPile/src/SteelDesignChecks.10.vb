Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns one interaction ratio for axial load plus bending about both axes. PuPn divides
        ''' the axial load by Beam.Pa. The two moment ratios divide by Beam.SlendernessRatio and
        ''' Beam.TorsionalDemand, which LRFD_3_BeamCheck fills with the strong-axis and weak-axis
        ''' moment capacities. Those three fields must be set before this is called. pFu_Strength
        ''' receives the decoded description of whichever branch was taken.
        ''' </summary>
        Public Function Check_SteelBeam_LRFD_2(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Beam As SteelBeamXml.BeamCheckData, ByRef Loads As SteelCodes.SteelCode, ByRef pFu_Strength As String, ByVal Pu As Double, ByVal Muxx As Double, ByVal Muyy As Double) As Double
            ' Taking the absolute value makes tension and compression give the same ratio. Because
            ' this is Double division, a zero Beam.Pa gives Infinity or NaN rather than an
            ' exception.
            Dim PuPn As Double = Math.Abs(Pu / Beam.Pa)
            Dim MuxMpx As Double = Math.Abs(Muxx) / Beam.SlendernessRatio
            Dim MuyMpy As Double = Math.Abs(Muyy) / Beam.TorsionalDemand
            ' Three branches depend on PuPn. The first test joins two negated comparisons of PuPn
            ' against resource thresholds, each compared with an integer resource. If that test
            ' fails, PuPn below the GetDouble(82) threshold takes the reduced-axial form, and
            ' every other value takes the plain sum.
            If (Not (PuPn >= BinaryResources.GetDouble(82))) = BinaryResources.GetInt(1) And (Not (PuPn <= BinaryResources.GetDouble(9))) = BinaryResources.GetInt(1) Then
                ' The full axial ratio is kept, and each moment ratio is scaled by the quotient of
                ' the GetDouble(93) and GetDouble(690) resource constants.
                Check_SteelBeam_LRFD_2 = PuPn + BinaryResources.GetDouble(93) * MuxMpx / BinaryResources.GetDouble(690) + BinaryResources.GetDouble(93) * MuyMpy / BinaryResources.GetDouble(690)
                pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Combined Method : ", 57395)
            ElseIf PuPn < BinaryResources.GetDouble(82) Then
                ' The axial ratio is divided by the GetDouble(11) constant, and the moment ratios
                ' are added unscaled.
                Check_SteelBeam_LRFD_2 = PuPn / BinaryResources.GetDouble(11) + MuxMpx + MuyMpy
                pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Combined Method : ", 62873)
            Else
                ' All three ratios are simply added together.
                Check_SteelBeam_LRFD_2 = PuPn + MuxMpx + MuyMpy
                pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Combined Method : ", 58133)
            End If
        End Function
        ''' <summary>
        ''' Builds the report text and fills Beam in a fixed order. First come stresses and header
        ''' text, then Check_KLR text, then compactness flags written into Sec. Next it computes the
        ''' axial capacity (Beam.ShearDemand and Beam.Pa) and the two moment capacities
        ''' (Beam.SlendernessRatio and Beam.TorsionalDemand). Last comes the combined ratio in
        ''' Beam.StressCheck. Later steps read fields set by earlier ones, so the order must be
        ''' kept. The finished string is returned through pOutHTML.
        ''' </summary>
        Public Sub LRFD_3_BeamCheck(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Loads As SteelCodes.SteelCode, ByRef PF As BeamLoadFunctions.BeamLoad, ByRef Beam As SteelBeamXml.BeamCheckData, ByRef pOutHTML As String)
            Dim PuAg As Double
            Dim Str As String = ""
            Dim Str_Loads As String = ""
            Dim ParameterStr As String = ""
            ' PuAg keeps its sign. Comparing it with the GetDouble(8) threshold later selects the
            ' compression or the tension capacity path.
            PuAg = PF.AxialForce / Sec.A
            ' Offset and Spacing magnitudes are added to the moment magnitudes before scaling, so
            ' opposite signs cannot cancel. For example, MomentX = -10 and Offset = 4 give 14
            ' before the resource factor and division by Sxx, not 6.
            Dim MuxxSxx As Double = (Math.Abs(PF.MomentX) + Math.Abs(PF.Offset)) * BinaryResources.GetDouble(95) / Sec.Sxx
            Dim MuyySyy As Double = (Math.Abs(PF.MomentY) + Math.Abs(PF.Spacing)) * BinaryResources.GetDouble(95) / Sec.Syy

            ' The type labels are tested independently: literal 0, GetInt(0), GetInt(3) and
            ' IsCustom. More than one label can therefore be appended.
            Str_Loads = TextDecoder.Decode("SteelBeam %Loads# : ", 58133) + Sec.Name + TextDecoder.Decode("  %Section# ", 62400)
            If Sec.Type = 0 Then Str_Loads = Str_Loads + TextDecoder.Decode(" %Type#: General Query Profile   ", 58416)
            If Sec.Type = BinaryResources.GetInt(0) Then Str_Loads = Str_Loads + TextDecoder.Decode(" %Type#: Tupular Pipe   ", 60180)
            If Sec.Type = BinaryResources.GetInt(3) Then Str_Loads = Str_Loads + TextDecoder.Decode(" %Type#: rectangular Pipe   ", 62738)
            If Sec.IsCustom Then Str_Loads = Str_Loads + TextDecoder.Decode(" %Type#: Custom Section   ", 61426)
            Str_Loads = Str_Loads + Sec.Section + TextDecoder.Decode("  ", 62400)
            ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
            ' The value printed after the first label is PF.Offset, rounded to GetInt(3) digits,
            ' and the value after the second is PF.Spacing, rounded to a whole number.
            Str_Loads = TextDecoder.Decode("%Axial Force# : ", 63056) & Math.Round(PF.Offset, BinaryResources.GetInt(3)) & TextDecoder.Decode(" %Major Shear#:", 57683) & Math.Round(PF.Spacing) & TextDecoder.Decode("%Loads# : ", 62769)
            ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
            Str_Loads = Check_KLR(Sec, PF, Beam)
            ParameterStr = ParameterStr + Str_Loads
            ' Sec's own flag fields are passed ByRef, so the classification is stored on Sec
            ' itself. This must happen before the Select blocks below and before Fu_Comp_LRFD_3,
            ' which read those flags. Math.Max stops PuAg from dropping below the GetDouble(8)
            ' value. The function's return value is not kept.
            LRFD_3_IsCompact(Sec, Math.Max(PuAg, BinaryResources.GetDouble(8)), Sec.WebIsCompact, Sec.WebIsCompactB, Sec.FlangeIsCompact, Sec.FlangeIsCompactB)

            ' Each flag maps codes 0, 1 and 2 to a label. Any other code matches no Case, so
            ' Str_Loads keeps its previous text and that text is appended again.
            If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Or Sec.IsCustom Or Sec.Type = BinaryResources.GetInt(21) Then
                Select Case Sec.WebIsCompact
                    Case 0 : Str_Loads = TextDecoder.Decode("%Web Non Compact for Bending#  ", 58993)
                    Case 1 : Str_Loads = TextDecoder.Decode("%Web Highly Compact for Bending# ", 57728)
                    Case 2 : Str_Loads = TextDecoder.Decode("%Web Compact for Bending# ", 58846)
                End Select
                ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
                Select Case Sec.WebIsCompactB
                    Case 0 : Str_Loads = TextDecoder.Decode("%Web Non Compact for Buckling# ", 57585)
                    Case 1 : Str_Loads = TextDecoder.Decode("%Web Highly Compact for Buckling# ", 58636)
                    Case 2 : Str_Loads = TextDecoder.Decode("%Web Compact for Buckling# ", 60278)
                End Select
                ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
                Select Case Sec.FlangeIsCompact
                    Case 0 : Str_Loads = TextDecoder.Decode("%Flange Non Compact for Bending# ", 63651)
                    Case 1 : Str_Loads = TextDecoder.Decode("%Flange Highly Compact for Bending# ", 59020)
                    Case 2 : Str_Loads = TextDecoder.Decode("%Flange Compact for Bending# ", 60693)
                End Select
                ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
                Select Case Sec.FlangeIsCompactB
                    Case 0 : Str_Loads = TextDecoder.Decode("%Flange Non Compact for Buckling# ", 59231)
                    Case 1 : Str_Loads = TextDecoder.Decode("%Flange Highly Compact for Buckling# ", 60053)
                    Case 2 : Str_Loads = TextDecoder.Decode("%Flange Compact for Buckling# ", 58209)
                End Select
                ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
            End If
            ' For this type, the single overall label depends on WebIsCompact alone.
            If (Sec.Type = BinaryResources.GetInt(0)) = True Then
                Select Case Sec.WebIsCompact
                    Case 0 : Str_Loads = TextDecoder.Decode("%Section is Non Compact# ", 58731)
                    Case 1 : Str_Loads = TextDecoder.Decode("%Section is Highly Compact# ", 63213)
                    Case 2 : Str_Loads = TextDecoder.Decode("%Section is Compact# ", 57798)
                End Select
                ParameterStr = ParameterStr + Str_Loads + TextDecoder.Decode(" %END# ", 62400)
            End If
            ' Both branches print the absolute value, so a tension stress appears as positive.
            If PuAg >= BinaryResources.GetDouble(8) Then
                ParameterStr = ParameterStr & TextDecoder.Decode("%PuAg# = ", 60739) & Math.Round(Math.Abs(PuAg), BinaryResources.GetInt(3)) & TextDecoder.Decode(" %ksi#. ", 62307)
            Else
                ParameterStr = ParameterStr & TextDecoder.Decode("%PuAg# = ", 62584) & Math.Round(Math.Abs(PuAg), BinaryResources.GetInt(3)) & TextDecoder.Decode(" %ksi#. ", 62307)
            End If
            ParameterStr = ParameterStr & TextDecoder.Decode("%MuxxSxx# = ", 61068) & Math.Round(Math.Abs(MuxxSxx), BinaryResources.GetInt(3)) & TextDecoder.Decode(" %ksi#. ", 62307)
            ParameterStr = ParameterStr & TextDecoder.Decode("%MuyySyy# = ", 63386) & Math.Round(Math.Abs(MuyySyy), BinaryResources.GetInt(3)) & TextDecoder.Decode(" %ksi#. ", 62307)
            ' In compression, Fu_Comp_LRFD_3 returns a stress and fills Str with its
            ' governing-formula text. In tension, Str stays empty for this line. In both paths Pa
            ' is that stress times area, and the combined check later uses Pa as the axial
            ' capacity.
            If PuAg >= BinaryResources.GetDouble(8) Then
                Beam.ShearDemand = Fu_Comp_LRFD_3(Sec, Beam, Loads, PuAg, Str)
                Beam.Pa = Beam.ShearDemand * Sec.A
                ParameterStr = ParameterStr & TextDecoder.Decode("%Pa# = ", 59652) & Math.Round(Beam.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode(" %kips# ", 62658) & Str & TextDecoder.Decode(" %END# ", 62400)
            Else
                Beam.ShearDemand = Fu_Tens_LRFD_3(Sec)
                Beam.Pa = Beam.ShearDemand * Sec.A
                ParameterStr = ParameterStr & TextDecoder.Decode("%Pa# = ", 59289) & Math.Round(Beam.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode(" %kips#. ", 60696)
            End If
            ' The strong-axis capacity is stored in SlendernessRatio, and Check_SteelBeam_LRFD_2
            ' reads that field as the strong-axis capacity. Str is overwritten with this call's
            ' description.
            Beam.SlendernessRatio = StrongAxisMomentCapacity(Sec, Beam, Loads, Str)
            ParameterStr = ParameterStr & TextDecoder.Decode("%mpx# = ", 61272) & Math.Round(Beam.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode(" %kipft# ", 59979) & Str & TextDecoder.Decode(" %END# ", 62400)
            ' The weak-axis capacity goes into TorsionalDemand, which is the divisor for the
            ' weak-axis moment ratio.
            Beam.TorsionalDemand = WeakAxisMomentCapacity(Sec, Beam, Loads, Str)
            ParameterStr = ParameterStr & TextDecoder.Decode("%mpy# = ", 63670) & Math.Round(Beam.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode(" %kipft# ", 59979) & Str & TextDecoder.Decode(" %END# ", 62400)
            ' The moments passed here are the raw summed magnitudes, without the GetDouble(95)
            ' factor used for MuxxSxx. The ratio is rounded to GetInt(2) digits before it is
            ' stored.
            Beam.StressCheck = Math.Round(Check_SteelBeam_LRFD_3(Sec, Beam, Loads, Str, PF.AxialForce, Math.Abs(PF.MomentX) + Math.Abs(PF.Offset), Math.Abs(PF.MomentY) + Math.Abs(PF.Spacing)), BinaryResources.GetInt(2))
            ' Only a ratio strictly above the GetDouble(9) threshold is reported as failure, so
            ' equality passes.
            If Beam.StressCheck > BinaryResources.GetDouble(9) Then
                Str_Loads = TextDecoder.Decode("1# %b.AISCFailure#", 60480)
            Else
                Str_Loads = TextDecoder.Decode("1# %b.AISCPassed#", 58262)
            End If
            ParameterStr = ParameterStr & TextDecoder.Decode(" check = ", 62927) & Beam.StressCheck & TextDecoder.Decode(" %<1.0# ", 60414) & Str_Loads & TextDecoder.Decode(" %customf ", 62865) & Str & TextDecoder.Decode(" %END# ", 62400)
            pOutHTML = ParameterStr
        End Sub
        ''' <summary>
        ''' Classifies width-to-thickness ratios and writes the codes through the ByRef arguments.
        ''' FlangeIsCompact and AxialIsCompact are preset, so types matched by neither block keep
        ''' those defaults. The two buckling codes are not preset and keep their incoming values for
        ''' such types. The function returns the larger of the two bending codes.
        ''' </summary>
        Public Function LRFD_3_IsCompact(ByRef Sec As SteelBeamXml.SteelBeamSection, ByVal PuAg As Double, ByRef AxialIsCompact As Integer, ByRef AxialIsCompactB As Integer, ByRef FlangeIsCompact As Integer, ByRef FlangeIsCompactB As Integer) As Integer
            FlangeIsCompact = BinaryResources.GetInt(1)
            AxialIsCompact = BinaryResources.GetInt(1)
            Dim A1 As Double
            Dim B1 As Double
            Dim B2 As Double
            Dim C1 As Double

            '  * If the section is not a tupular or a box section 
            If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Or Sec.IsCustom Or Sec.Type = BinaryResources.GetInt(21) Then
                ' A1 is flange width over a multiple of tf. Each limit below scales with (E/Fy)
                ' raised to the GetDouble(17) power, so a higher Fy lowers every limit.
                A1 = Sec.bf / (BinaryResources.GetDouble(11) * Sec.tf)
                B1 = BinaryResources.GetDouble(967) * (Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17)))
                If A1 <= B1 Then
                    FlangeIsCompact = BinaryResources.GetInt(1)
                Else
                    FlangeIsCompact = BinaryResources.GetInt(3)
                End If
                B1 = BinaryResources.GetDouble(968) * (Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17)))
                B2 = BinaryResources.GetDouble(893) * (Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17)))
                If A1 <= B1 Then
                    FlangeIsCompactB = BinaryResources.GetInt(1)
                ElseIf A1 > B1 And (Not (A1 <= B2)) = BinaryResources.GetInt(1) Then
                    FlangeIsCompactB = BinaryResources.GetInt(0)
                ElseIf A1 > B2 Then
                    FlangeIsCompactB = BinaryResources.GetInt(3)
                End If

                ' Web ratio is the clear depth (D minus a multiple of k) over tw. It is reused for
                ' both web codes.
                A1 = (Sec.D - Sec.k * BinaryResources.GetDouble(11)) / Sec.tw
                B1 = BinaryResources.GetDouble(969) * Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17))
                If A1 <= B1 Then
                    AxialIsCompact = BinaryResources.GetInt(1)
                Else
                    AxialIsCompact = BinaryResources.GetInt(3)
                End If
                B2 = BinaryResources.GetDouble(445) * (Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17)))
                B1 = BinaryResources.GetDouble(695) * (Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17)))
                If A1 <= B1 Then
                    AxialIsCompactB = BinaryResources.GetInt(1)
                ElseIf A1 > B1 And (Not (A1 <= B2)) = BinaryResources.GetInt(1) Then
                    AxialIsCompactB = BinaryResources.GetInt(0)
                ElseIf A1 > B2 Then
                    AxialIsCompactB = BinaryResources.GetInt(3)
                End If
            End If

            ' For pipe and box types, D/tP is compared against limits that are linear in E/Fy
            ' rather than powered. If the ratio exceeds the first limit, the bending codes keep
            ' their preset values.
            If (Sec.Type = BinaryResources.GetInt(0)) = True Or (Sec.Type = BinaryResources.GetInt(3)) = True Then
                A1 = Sec.D / Sec.tP
                B1 = BinaryResources.GetDouble(970) * Sec.E / Sec.Fy
                If A1 <= B1 Then
                    AxialIsCompact = BinaryResources.GetInt(0)
                    FlangeIsCompact = BinaryResources.GetInt(0)
                End If
                B1 = BinaryResources.GetDouble(827) * Sec.E / Sec.Fy
                C1 = BinaryResources.GetDouble(146) * Sec.E / Sec.Fy
                ' The Else catches A1 ≥ C1. The flange buckling code is then copied from the web
                ' code, so both always match for these types.
                If A1 <= B1 Then
                    AxialIsCompactB = BinaryResources.GetInt(1)
                ElseIf A1 > B1 And A1 < C1 Then
                    AxialIsCompactB = BinaryResources.GetInt(0)
                Else : AxialIsCompactB = BinaryResources.GetInt(3)
                End If
                FlangeIsCompactB = AxialIsCompactB
            End If
            Return System.Math.Max(AxialIsCompact, FlangeIsCompact)
        End Function
        ''' <summary>
        ''' Returns a design compressive stress. It takes a base value from the governing
        ''' slenderness, lowers it when a torsional form gives less, applies a web reduction for
        ''' I-type sections, and finally multiplies by a resource factor. The result in pFu_Strength
        ''' names the formula that last set Fu.
        ''' </summary>
        Public Function Fu_Comp_LRFD_3(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Beam As SteelBeamXml.BeamCheckData, ByRef PF As SteelCodes.SteelCode, ByVal Pu As Double, ByRef pFu_Strength As String) As Double
            ' this subroutine just define the governing case (flexural, tosional, or flexural-tosional
            Dim KLRx As Double = Beam.Kx * Beam.Lb * (BinaryResources.GetDouble(95)) / Sec.rX
            Dim KLRy As Double = Beam.Ky * Beam.Ly * (BinaryResources.GetDouble(95)) / Sec.rY
            ' The third slenderness reuses Kx and rX but with Lx, while the first uses Lb.
            Dim KLRz As Double = Beam.Kx * Beam.Lx * (BinaryResources.GetDouble(95)) / Sec.rX
            Dim KLR As Double = (System.Math.Max(System.Math.Max(KLRx, KLRy), KLRz))
            Dim Fe As Double
            ' Fe here is a slenderness limit compared directly with KLR, not a stress.
            Fe = BinaryResources.GetDouble(955) * System.Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17))
            Dim Fu As Double = 0.0
            ' At or below the limit, the power form scales Fy. Above it, the stress falls with the
            ' inverse square of KLR through the GetDouble(11) exponent.
            If KLR <= Fe Then
                Fu = Math.Pow(BinaryResources.GetDouble(956), BinaryResources.GetDouble(957) * (Sec.Fy / Sec.E) * KLR * KLR) * Sec.Fy
                pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Compression General Formula ", 61385)
            Else
                Fu = BinaryResources.GetDouble(958) * Sec.E / Math.Pow(KLR, BinaryResources.GetDouble(11))
                pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Flexural Buckling Formula ", 58766)
            End If
            Dim lam As Double
            Dim Fu1 As Double
            ' Both the block here and the one below compute the same lam and Fu1. When both run,
            ' the second passes its <= test on equality, so it only rewrites pFu_Strength.
            If (Sec.WebIsCompact > BinaryResources.GetInt(0)) = BinaryResources.GetInt(1) And (Sec.FlangeIsCompact > BinaryResources.GetInt(0)) = BinaryResources.GetInt(1) Then
                lam = KLR / BinaryResources.GetDouble(10) * Math.Pow((Sec.Fy / Sec.E), BinaryResources.GetDouble(17))
                If lam <= BinaryResources.GetDouble(83) Then
                    Fu1 = Math.Pow((BinaryResources.GetDouble(959)), (Math.Pow(lam, BinaryResources.GetDouble(11)))) * Sec.Fy
                    If Fu1 <= Fu Then
                        Fu = Fu1
                        pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Torsional Buckling Formula ", 59797)
                    End If
                Else
                    Fu1 = BinaryResources.GetDouble(960) / Math.Pow(lam, BinaryResources.GetDouble(11)) * Sec.Fy
                    If Fu1 <= Fu Then
                        Fu = Fu1
                        pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Torsional-Flexural Buckling Formula ", 60954)
                    End If
                End If
            End If
            ' This block runs if either flag is above GetInt(0). Fu only ever drops here, because
            ' Fu1 replaces it only when Fu1 is not larger.
            If Sec.WebIsCompact > BinaryResources.GetInt(0) Or Sec.FlangeIsCompact > BinaryResources.GetInt(0) Then
                lam = KLR / BinaryResources.GetDouble(10) * Math.Pow((Sec.Fy / Sec.E), BinaryResources.GetDouble(17))
                If lam <= BinaryResources.GetDouble(83) Then
                    Fu1 = Math.Pow((BinaryResources.GetDouble(959)), (Math.Pow(lam, BinaryResources.GetDouble(11)))) * Sec.Fy
                    If Fu1 <= Fu Then
                        Fu = Fu1
                        pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Torsional Buckling Formula ", 60064)
                    End If
                Else
                    Fu1 = BinaryResources.GetDouble(960) / Math.Pow(lam, BinaryResources.GetDouble(11)) * Sec.Fy
                    If Fu1 <= Fu Then
                        Fu = Fu1
                        pFu_Strength = TextDecoder.Decode("The Beam Strength is Determined using Torsional-Flexural Buckling Formula ", 60954)
                    End If
                End If
                If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Or Sec.IsCustom Or Sec.Type = BinaryResources.GetInt(21) Then
                    Dim lam0 As Double
                    Dim k1 As Double
                    lam0 = (Sec.D - BinaryResources.GetDouble(11) * Sec.k) / Sec.tw * Math.Sqrt(Sec.Fy / Sec.E)
                    ' k1 falls linearly as the web slenderness lam0 rises. It is applied to every
                    ' I-type section reaching this block, whether or not Fu1 replaced Fu.
                    k1 = (BinaryResources.GetDouble(9) - lam0 / (BinaryResources.GetDouble(445))) / BinaryResources.GetDouble(961)
                    Fu *= k1
                    pFu_Strength = pFu_Strength + TextDecoder.Decode("And the Non-Compact Web Formula ", 62929)
                End If
            End If

            ' The result is a stress; LRFD_3_BeamCheck multiplies it by Sec.A to get Pa.
            Fu_Comp_LRFD_3 = Fu * BinaryResources.GetDouble(251)
        End Function
        ''' <summary>
        ''' No return type is declared, so the function returns Object holding Fy times the resource
        ''' factor. The caller multiplies that value by area.
        ''' </summary>
        Public Function Fu_Tens_LRFD_3(ByRef Sec As SteelBeamXml.SteelBeamSection)
            Return Sec.Fy * (BinaryResources.GetDouble(247))
        End Function
    End Class
End Module
