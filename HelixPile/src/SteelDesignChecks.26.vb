Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Runs the AASHTO allowable-stress member check and returns its summary through message.
        ''' It computes the signed axial stress and the summed bending stresses, labels the section
        ''' and sets two compactness flags with ASD_IsCompact. It then stores the allowable axial
        ''' and bending stresses in DesignSectionMode and finishes with the interaction ratio. The
        ''' strength functions must run before Check_SteelBeam_AASHTO_ALL, because it divides by the
        ''' ShearDemand, MomentDemand and AxialDemand values they leave behind. No derivation lines
        ''' are written; AllWarnings goes only to ASD_IsCompact.
        ''' </summary>
        Public Sub AASHTO_ALL_BeamCheck(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef ModUnbraced As SteelCodes.SteelCode,
                                        ByRef Capacity_DiF As BeamLoadFunctions.BeamLoad, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData, ByRef message As String,
                                        ByRef AllWarnings As List(Of String))
            ' fa keeps its sign. Comparing it with GetDouble(8) picks the compression or tension
            ' path for both the printout and the allowable stress.
            Dim fa As Double = Capacity_DiF.AxialForce / prSection.A

            ' FaPhi is passed ByRef to Fa_Comp_AASHTO_ALL, FbX_AASHTO_ALL and FbY_AASHTO_ALL in
            ' turn, and each call overwrites it, so every printed label is the latest one.
            ' Check_SteelBeam_AASHTO_ALL overwrites it last with the label printed at the end.
            Dim FaPhi, ma, fullMessage As String

            ' Absolute moments are summed so that opposite signs add, then scaled by GetDouble(95)
            ' and divided by the section modulus. Check_SteelBeam_AASHTO_ALL repeats the same
            ' scaling.
            Dim FaFbX = (Abs(Capacity_DiF.MomentX) + Abs(Capacity_DiF.Offset)) * BinaryResources.GetDouble(95) / prSection.Sxx
            Dim FaFbY = (Abs(Capacity_DiF.MomentY) + Abs(Capacity_DiF.Spacing)) * BinaryResources.GetDouble(95) / prSection.Syy

            '---Get Section Name----
            ma = TextDecoder.Decode("y.Zj.cKUicOvy.8RBj", 58743) + prSection.DES + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            ' Types 0, 2 and 1 each add one label, and IsCustom adds its own independently. Type 3
            ' and the GetInt(21) type add none, though they take the I-shape route below.
            If prSection.Type = 0 Then
                ma += TextDecoder.Decode("", 57881)
            End If
            If prSection.Type = 2 Then
                ma += TextDecoder.Decode("", 63287)
            End If
            If prSection.Type = 1 Then
                ma += TextDecoder.Decode("", 63008)
            End If
            If prSection.IsCustom Then
                ma += TextDecoder.Decode("", 62643)
            End If
            ma = ma + prSection.Section + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            ' fullMessage starts as Nothing, which string concatenation treats as empty, so this
            ' first append begins the summary.
            fullMessage = fullMessage + ma + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            '------------------------

            ma = TextDecoder.Decode("", 58158) + CStr(Round(Capacity_DiF.Offset, 2)) + TextDecoder.Decode("", 62862) +
                 CStr(Round(Capacity_DiF.Spacing)) + TextDecoder.Decode("", 59866)
            fullMessage = fullMessage + ma + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)

            ' Flooring fa at GetDouble(8) means a tension member is classified as if it carried
            ' that floor stress.
            Dim PCompact As Double = System.Math.Max(fa, BinaryResources.GetDouble(8))
            ' ASD_IsCompact, not AASHTO_ALL_IsCompact, fills only WebIsCompact and FlangeIsCompact
            ' on prSection. Fa_Comp_AASHTO_ALL and the bending functions read those flags later.
            ASD_IsCompact(prSection, PCompact, prSection.WebIsCompact,
                          prSection.FlangeIsCompact, AllWarnings)

            ' I-shape-like types report web and flange classes. Each Select maps 0, 1 and 2 to its
            ' text, and any other code leaves ma unchanged.
            If (prSection.Type = 0 Or prSection.Type = 3 Or prSection.IsCustom Or prSection.Type = BinaryResources.GetInt(21)) Then
                Select Case prSection.WebIsCompact
                    Case 0
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 61451)
                    Case 1
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 62511)
                    Case 2
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 60893)
                End Select
                fullMessage = fullMessage + ma + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)

                Select Case prSection.FlangeIsCompact
                    Case 0
                        ma = TextDecoder.Decode("fTncV3EuVkWKSw==", 58864)
                    Case 1
                        ma = TextDecoder.Decode("fShN+Nmfa+1h5Q==", 62556)
                    Case 2
                        ma = TextDecoder.Decode("fTGusWgpPB4eCw==", 57350)
                End Select
                fullMessage = fullMessage + ma + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            End If


            ' Type 1 reports only the web flag, as its single wall class.
            If prSection.Type = 1 Then
                Select Case prSection.WebIsCompact
                    Case 0
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 57549)
                    Case 1
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 57783)
                    Case 2
                        ma = TextDecoder.Decode("nUj3PKaOQkiLn63A7F1/RDEwZAMH3CpLgGuD64Oe7DErciKrSFGD/D+CReTY/UsD", 57424)
                End Select
                fullMessage = fullMessage + ma + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            End If

            '-----------Check K L/r Slender-----------------------------
            ma = Check_KLR(prSection, Capacity_DiF, DesignSectionMode)
            ' The slenderness text from Check_KLR is appended as returned, with no separator
            ' added.
            fullMessage += ma



            '------Print fa----------
            If fa >= BinaryResources.GetDouble(8) Then
                ' The value is printed as Abs(fa), so the compression or tension wording carries
                ' the sign.
                fullMessage += TextDecoder.Decode("fTGAsGMwREqfQ14TUU7jNkIEHXeB", 59797) + CStr(Round(Abs(fa), 2)) +
                               TextDecoder.Decode("0gEa/BU7OQ==", 59843)
            Else
                fullMessage += TextDecoder.Decode("fTfK5iZ6oHuQ0kU=", 61767) + CStr(Round(Abs(fa), 2)) + TextDecoder.Decode("0gEa/BU7OQ==", 59843)
            End If

            ' Bending stresses are printed as absolute values rounded to two decimals.
            fullMessage += TextDecoder.Decode("fTrwOsc+sntypLVPph8A0kElKYE9HlJi9+/uyZ51BUgX", 62686) + CStr(Round(Abs(FaFbX), 2)) +
                           TextDecoder.Decode("0gEa/BU7OQ==", 59843)
            fullMessage += TextDecoder.Decode("fTm690NEaUjAOFNPpByOlgwgKYE9HlJi9+/uyZ51BUgX", 63627) + CStr(Round(Abs(FaFbY), 2)) +
                           TextDecoder.Decode("0gEa/BU7OQ==", 59843)

            '-----Normal Stress----
            If fa >= BinaryResources.GetDouble(8) Then
                ' In compression, the allowable axial stress comes from Fa_Comp_AASHTO_ALL with
                ' sfc set to GetDouble(19), the same divisor the interaction check applies to its
                ' Euler-type stresses. It is stored in ShearDemand as a stress and is not
                ' multiplied by the area as in the LRFD and AISC checks.
                DesignSectionMode.ShearDemand =
                    Fa_Comp_AASHTO_ALL(prSection, DesignSectionMode, ModUnbraced, BinaryResources.GetDouble(19), FaPhi)
                fullMessage += TextDecoder.Decode("gHWsv1j1j5CLlSDwk47jXkwFBH7/C1QbghcM31rE7VApbrvS+OgG2/dVLeDx+I9H", 58545) +
                               CStr(Round(DesignSectionMode.ShearDemand, 2)) + TextDecoder.Decode("V2QqnW2fZQ0MC3x9rDbezN7Pwf2mG/4xBoCR", 61735) +
                               FaPhi + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            Else
                ' In tension, the allowable stress is GetDouble(177) times Fy, and no formula
                ' label is printed.
                DesignSectionMode.ShearDemand = Fa_Tens_AASHTO_ALL(prSection, DesignSectionMode, ModUnbraced)
                fullMessage += TextDecoder.Decode("gHXshP9hshyj7DKkzK5EmQwAJdaXcsFcVHsaBO1+UZ4nmxDA", 57697) +
                               CStr(Round(DesignSectionMode.ShearDemand, 2)) + TextDecoder.Decode("vApWwAoanXl9E/AsQ6sDg55/", 61474)
            End If


            '-------Bending Stress---
            DesignSectionMode.MomentDemand = FbX_AASHTO_ALL(prSection, DesignSectionMode, ModUnbraced, FaPhi)

            ' MomentDemand, just set from FbX_AASHTO_ALL, is the major-axis allowable bending
            ' stress that the interaction check divides fbx by.
            fullMessage += TextDecoder.Decode("gHXs7D45bWnTntx+APXj1hsF+D5Vf9aLhTAoradFc6J+vQ==", 58891) +
                           CStr(Round(DesignSectionMode.MomentDemand, 2)) + TextDecoder.Decode("V2QqnW2fZQ0MC3x9rDbezN7Pwf2mG/4xBoCR", 61735) +
                           FaPhi + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)

            ' AxialDemand holds the minor-axis allowable bending stress from FbY_AASHTO_ALL, and
            ' the interaction check divides fby by it.
            DesignSectionMode.AxialDemand = FbY_AASHTO_ALL(prSection, DesignSectionMode, ModUnbraced, FaPhi)

            fullMessage += TextDecoder.Decode("gHXs7D45bWnTntx+APXj1uh4YAcIDUVFJ/9DokkP1b9s", 60166) +
                           CStr(Round(DesignSectionMode.AxialDemand, 2)) + TextDecoder.Decode("V2QqnW2fZQ0MC3x9rDbezN7Pwf2mG/4xBoCR", 61735) +
                           FaPhi + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)

            ' The check recomputes the stresses from the axial force and the summed absolute
            ' moments and returns a ratio, which is rounded here to three decimals.
            DesignSectionMode.StressCheck =
                Round(Check_SteelBeam_AASHTO_ALL(prSection, DesignSectionMode, ModUnbraced, FaPhi,
                                                 Capacity_DiF.AxialForce, Abs(Capacity_DiF.MomentX) + Abs(Capacity_DiF.Offset),
                                                 Abs(Capacity_DiF.MomentY) + Abs(Capacity_DiF.Spacing)), 3)

            ' Only a ratio strictly above GetDouble(9) selects the failing text.
            If DesignSectionMode.StressCheck > BinaryResources.GetDouble(9) Then
                ma = TextDecoder.Decode("hg==", 58576)
            Else
                ma = TextDecoder.Decode("hlg=", 59623)
            End If


            fullMessage += TextDecoder.Decode("fc/AsGMwREqfQ14TUU7jWU1On0O8gEnUSXMjyeEOXkoBsiv38QOnsVb9Afhv0fXB8i/fQ==", 60416) +
                           CStr(DesignSectionMode.StressCheck) + TextDecoder.Decode("", 63242) + ma +
                           TextDecoder.Decode("uY8aPAEMGoD61/Zg7hgNo0laiPi5", 62606) + FaPhi + TextDecoder.Decode("nVyQhfZQ4o8jqo7d", 59909)
            ' message is written only once, after the whole summary is built.
            message = fullMessage

        End Sub
        ''' <summary>
        ''' Classifies flange and web slenderness as 0, 1 or 2 on the flags passed ByRef and returns
        ''' the larger of the two, so web 1 and flange 2 return 2. Both flags start at 0, so section
        ''' types outside the two groups below come back as 0.
        ''' </summary>
        Public Function AASHTO_ALL_IsCompact _
       (ByRef prSection As SteelBeamXml.SteelBeamSection, ByVal fa As Double,
        ByRef WebIsCompact As Integer, ByRef FlangeIsCompact As Integer) As Integer

            FlangeIsCompact = 0

            WebIsCompact = 0

            Dim lambda As Double, lambdar As Double
            ' For I-shape-like sections, the flange ratio is bf over GetDouble(11) times tf. Its
            ' two limits are each a constant divided by Fy raised to GetDouble(17).
            If prSection.Type = 0 Or prSection.Type = 3 Or prSection.IsCustom Or prSection.Type = BinaryResources.GetInt(21) Then
                '----------------------CheckIs Compact------------------

                '----Local Buckling----
                '------Flanges
                lambda = prSection.bf / (BinaryResources.GetDouble(11) * prSection.tf)
                lambdar = BinaryResources.GetDouble(317) / prSection.Fy ^ BinaryResources.GetDouble(17)

                Dim lambdarG5 As Double = BinaryResources.GetDouble(201) / prSection.Fy ^ BinaryResources.GetDouble(17)

                ' The bands cover every value: lambda at or below lambdar gives 0, between the two
                ' limits gives 1, and above lambdarG5 gives 2.
                If lambda <= lambdar Then
                    FlangeIsCompact = 0
                ElseIf lambda > lambdar And lambda <= lambdarG5 Then
                    FlangeIsCompact = 1
                ElseIf (lambda > lambdarG5) Then
                    FlangeIsCompact = 2
                End If

                '------Web------

                lambda = (prSection.D - prSection.k * BinaryResources.GetDouble(11)) / prSection.tw
                ' Web slenderness is D minus GetDouble(11) times k, over tw. hMtw holds the axial
                ' stress ratio fa/Fy, and it selects which web limit applies.
                Dim hMtw As Double
                hMtw = fa / prSection.Fy
                ' At or below GetDouble(460), the limit varies linearly with fa/Fy, and this
                ' branch gives only 0 or 1.
                If hMtw <= BinaryResources.GetDouble(460) Then
                    lambdar = BinaryResources.GetDouble(935) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(936) * fa / prSection.Fy) /
                              prSection.Fy ^ BinaryResources.GetDouble(17)
                    If lambda <= lambdar Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 1
                    End If
                ElseIf hMtw > BinaryResources.GetDouble(460) Then
                    ' Above GetDouble(460), a fixed limit is tested first. Its result is then
                    ' replaced by the T over tw test, which can give 2.
                    lambdar = BinaryResources.GetDouble(937) / prSection.Fy ^ BinaryResources.GetDouble(17)

                    If lambda <= lambdar Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 1
                    End If

                    lambda = prSection.T / prSection.tw
                    lambdar = BinaryResources.GetDouble(938) / prSection.Fy ^ BinaryResources.GetDouble(17)

                    If lambda <= lambdar Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 2
                    End If
                End If
                '----------------------------
            End If

            ' Tubular and box sections compare D over tP with GetDouble(939) divided by Fy itself,
            ' not by a power of Fy as above.
            If prSection.Type = 1 Or prSection.Type = 2 Then

                lambda = prSection.D / prSection.tP
                lambdar = BinaryResources.GetDouble(939) / prSection.Fy
                If lambda <= lambdar Then
                    WebIsCompact = 0
                    FlangeIsCompact = 0
                End If

            End If
            ' Taking Max lets a caller use one number for the worse of the two classes.
            Return Max(WebIsCompact, FlangeIsCompact)

        End Function
        ''' <summary>
        ''' Returns the major-axis allowable bending stress as Object, since no return type is
        ''' declared, and sets message to a formula label. Types 0, 3, custom and GetInt(21) use a
        ''' lateral-torsional expression with the unbraced length. Tubes and boxes get
        ''' GetDouble(177) times Fy, whatever their web flag. Any other type returns 0 and leaves
        ''' message unchanged.
        ''' </summary>
        Public Function _
            FbX_AASHTO_ALL(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData,
                           ByRef ModUnbraced As SteelCodes.SteelCode, ByRef message As String)

            Dim Fbx As Double
            ' Lb is scaled by GetDouble(95), the same factor applied to moments elsewhere, before
            ' it enters the formula.
            Dim LbMax As Double = DesignSectionMode.Lb * BinaryResources.GetDouble(95)

            If prSection.Type = 0 Or prSection.Type = 3 Or prSection.IsCustom Or
               prSection.Type = BinaryResources.GetInt(21) Then

                Dim AcT As Double = prSection.bf * prSection.tf
                Dim LcC As Double = Min(BinaryResources.GetDouble(941) * prSection.bf / prSection.Fy ^ BinaryResources.GetDouble(17),
                                        BinaryResources.GetDouble(942) / (prSection.D * prSection.Fy / AcT)) / BinaryResources.GetDouble(95)

                ' The value from StrutFunctions.Iyc_Beam enters both the ratio Iyc over Sxc times
                ' the scaled length and the J over Iyc term under the square root.
                Dim Iyc As Double = StrutFunctions.Iyc_Beam(prSection.Iyy, prSection.A, prSection.tw, prSection.T, prSection.D,
                                                            prSection.k, prSection.bf)

                Dim Sxc As Double = prSection.Sxx
                ' Eccentricity multiplies the whole expression. The square root combines the J
                ' term with D over the length raised to GetDouble(11). The result is divided by
                ' GetDouble(86) and capped at GetDouble(177) times Fy. With Lb zero and a positive
                ' Eccentricity, the expression becomes infinite and Min returns the cap.
                Fbx = BinaryResources.GetDouble(984) * DesignSectionMode.Eccentricity * (Iyc / (Sxc * LbMax)) *
                      Sqrt(BinaryResources.GetDouble(985) * prSection.J / Iyc + BinaryResources.GetDouble(986) * (prSection.D / LbMax) ^ BinaryResources.GetDouble(11))
                Fbx = Fbx / BinaryResources.GetDouble(86)

                Fbx = Min(Fbx, BinaryResources.GetDouble(177) * prSection.Fy)
                message = TextDecoder.Decode("h3hnx+0=", 59102)
            End If

            If prSection.Type = 1 Or prSection.Type = 2 Then

                ' Both branches assign the same cap and label, so the web flag does not change the
                ' result here.
                If prSection.WebIsCompact = 0 Then
                    Fbx = BinaryResources.GetDouble(177) * prSection.Fy
                    message = TextDecoder.Decode("h3hnx+0=", 59102)
                Else
                    Fbx = BinaryResources.GetDouble(177) * prSection.Fy
                    message = TextDecoder.Decode("h3hnx+0=", 59102)
                End If
            End If

            '--------------------------------------------------------------------------
            '------------------------------------Fbx----------------------------------
            Return Fbx
        End Function

        ''' <summary>
        ''' Returns the minor-axis allowable bending stress as Object. It is GetDouble(177) times Fy
        ''' for I-shape-like, custom, tubular and box sections, each with the same label. Any other
        ''' type returns 0 and leaves message untouched.
        ''' </summary>
        Public Function _
            FbY_AASHTO_ALL(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData,
                           ByRef ModUnbraced As SteelCodes.SteelCode, ByRef message As String)

            '-------------------------------
            Dim FbY As Double

            If prSection.Type = 0 Or prSection.Type = 3 Or prSection.Type = BinaryResources.GetInt(21) Then
                FbY = BinaryResources.GetDouble(177) * prSection.Fy
                message = TextDecoder.Decode("h3Rjyo0=", 58281)
            End If
            If prSection.IsCustom Then
                FbY = BinaryResources.GetDouble(177) * prSection.Fy
                message = TextDecoder.Decode("h3Rjyo0=", 58281)
            End If

            If prSection.Type = 1 Or prSection.Type = 2 Then
                If prSection.WebIsCompact = 0 Then
                    FbY = BinaryResources.GetDouble(177) * prSection.Fy
                    message = TextDecoder.Decode("h3Rjyo0=", 58281)
                Else
                    FbY = BinaryResources.GetDouble(177) * prSection.Fy
                    message = TextDecoder.Decode("h3Rjyo0=", 58281)
                End If
            End If

            '--------------------------------------------------------------------------
            Return FbY
        End Function
        ''' <summary>
        ''' Returns the allowable compressive stress as Object and sets message to a formula label.
        ''' The slenderness comes from the y-axis only: Ky times Ly, scaled by GetDouble(95), over
        ''' rY, floored at zero by Max. Sections whose flags are at most 1 use a two-part curve
        ''' split at KlrG1; otherwise a web-slenderness formula applies. Types outside both groups
        ''' return 0.
        ''' </summary>
        Public Function _
            Fa_Comp_AASHTO_ALL(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData,
                               ByRef ModUnbraced As SteelCodes.SteelCode, ByVal sfc As Double, ByRef message As String)


            Dim KLr, lambdaY, lambdaX, tempKLr As Double
            Dim LxLy As Double = Max(Max(DesignSectionMode.Lx, DesignSectionMode.Ly), DesignSectionMode.Lb)
            KLr = 0
            lambdaY = (DesignSectionMode.Ky * DesignSectionMode.Ly * BinaryResources.GetDouble(95)) / prSection.rY
            lambdaX = (DesignSectionMode.Kx * DesignSectionMode.Lx * BinaryResources.GetDouble(95)) / prSection.rX
            KLr = Max(KLr, lambdaY)
            tempKLr = KLr
            Dim Fa As Double
            If prSection.Type = 0 Or prSection.Type = 3 Or prSection.IsCustom Or prSection.Type = BinaryResources.GetInt(21) Then
                'Member Stiffness Classification
                If prSection.WebIsCompact <= 1 And prSection.FlangeIsCompact <= 1 Then
                    ' KlrG1 is GetDouble(951) times E over Fy, raised to GetDouble(17). It is the
                    ' slenderness where the result switches from the Fy-based expression to the
                    ' one with E over KLr raised to GetDouble(11).
                    Dim KlrG1 As Double = Pow(BinaryResources.GetDouble(951) * prSection.E / (prSection.Fy), BinaryResources.GetDouble(17))
                    If tempKLr < KlrG1 Then
                        ' With KLr = 0, for example because Ky is zero, this reduces to Fy / sfc
                        ' times GetDouble(9).
                        Fa = prSection.Fy / sfc * (BinaryResources.GetDouble(9) - (tempKLr * tempKLr * prSection.Fy) / (BinaryResources.GetDouble(987) * prSection.E))
                        message = TextDecoder.Decode("g6stYw==", 60950)
                    Else
                        Fa = (BinaryResources.GetDouble(953) * prSection.E) / (sfc * tempKLr ^ BinaryResources.GetDouble(11))
                        message = TextDecoder.Decode("g6stYw==", 60950)
                    End If
                Else
                    ' For slender elements, the stress depends on the web ratio (D minus
                    ' GetDouble(11) times k, over tw) raised to GetDouble(11), and not on KLr or
                    ' sfc.
                    Dim LamdaA As Double = BinaryResources.GetDouble(9)
                    Dim LamdaR As Double = BinaryResources.GetDouble(286)
                    Fa = BinaryResources.GetDouble(895) * (BinaryResources.GetDouble(953) * prSection.E * LamdaA ^ BinaryResources.GetDouble(17) /
                          (BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) - LamdaR ^ BinaryResources.GetDouble(11)) *
                           Pow((prSection.D - BinaryResources.GetDouble(11) * prSection.k) / prSection.tw, BinaryResources.GetDouble(11))))
                    message = TextDecoder.Decode("g6ctY6aOGKc=", 61145)
                End If
            End If

            ' Tubes and boxes use only the web flag. Their slender formula takes D minus
            ' GetDouble(11) times tP, over tP, as the wall ratio.
            If prSection.Type = 1 Or prSection.Type = 2 Then
                If prSection.WebIsCompact <= 1 Then
                    Dim KlrG1 As Double = Pow(BinaryResources.GetDouble(951) * prSection.E / (prSection.Fy), BinaryResources.GetDouble(17))
                    If tempKLr < KlrG1 Then
                        Fa = prSection.Fy / sfc * (BinaryResources.GetDouble(9) - (tempKLr * tempKLr * prSection.Fy) / (BinaryResources.GetDouble(987) * prSection.E))
                        message = TextDecoder.Decode("g6stYw==", 60950)
                    Else
                        Fa = (BinaryResources.GetDouble(953) * prSection.E) / (sfc * tempKLr ^ BinaryResources.GetDouble(11))
                        message = TextDecoder.Decode("g6stYw==", 60950)
                    End If
                Else
                    Dim LamdaA As Double = BinaryResources.GetDouble(9)
                    Dim LamdaR As Double = BinaryResources.GetDouble(286)
                    Fa = BinaryResources.GetDouble(895) * (BinaryResources.GetDouble(953) * prSection.E * LamdaA ^ BinaryResources.GetDouble(17) /
                          (BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) - LamdaR ^ BinaryResources.GetDouble(11)) *
                           Pow((prSection.D - BinaryResources.GetDouble(11) * prSection.tP) / prSection.tP, BinaryResources.GetDouble(11))))
                    message = TextDecoder.Decode("g6ctone4eA==", 62086)
                End If
            End If
            Return Fa

        End Function
        ''' <summary>
        ''' The tension allowable stress is GetDouble(177) times Fy, the same cap used for bending.
        ''' </summary>
        Public Function Fa_Tens_AASHTO_ALL(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData,
                                           ByRef ModUnbraced As SteelCodes.SteelCode)
            Return BinaryResources.GetDouble(177) * prSection.Fy
        End Function
        ''' <summary>
        ''' Returns the interaction ratio and sets CIP to a formula label. Stresses are recomputed
        ''' from the raw force and moments with the same GetDouble(95) scaling. They are divided by
        ''' the stored allowables: ShearDemand for axial, MomentDemand and AxialDemand for the two
        ''' bending axes. Those values must therefore be filled first.
        ''' </summary>
        Public Function Check_SteelBeam_AASHTO_ALL _
       (ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef DesignSectionMode As SteelBeamXml.BeamCheckData, ByRef ModUnbraced As SteelCodes.SteelCode, ByRef CIP As String,
        ByVal pUz As Double,
        ByVal pMx As Double,
        ByVal pMy As Double) As Double

            Dim fa As Double = pUz / prSection.A
            Dim fbx As Double = Abs(pMx * BinaryResources.GetDouble(95) / prSection.Sxx) 'Bending Stress about X-axes
            Dim fby As Double = Abs(pMy * BinaryResources.GetDouble(95) / prSection.Syy)

            '----Axial Stress-----------

            '-------Bending Stress---
            Dim FiOverFa, f1, f2g, f3, FbsyOverMsy As Double


            ' In compression, when fa over the allowable is at most GetDouble(9), each bending
            ' term is scaled by FlexuralCapacity or ShearCapacity. It is then divided by
            ' GetDouble(9) minus fa over an Euler-type stress built from E, GetDouble(19) and that
            ' axis's KL/r. Above that ratio, a plain sum is used.
            If pUz >= BinaryResources.GetDouble(8) Then
                FiOverFa = fa / DesignSectionMode.ShearDemand
                If FiOverFa <= BinaryResources.GetDouble(9) Then
                    Dim Fe = BinaryResources.GetDouble(953) * prSection.E /
                             (BinaryResources.GetDouble(19) * (DesignSectionMode.Kx * DesignSectionMode.Lx * BinaryResources.GetDouble(95) / prSection.rX) ^
                              BinaryResources.GetDouble(11))
                    ' When fa over Fe equals GetDouble(9), the divisor is zero, so f1 becomes
                    ' infinite unless fbx is zero.
                    f1 = DesignSectionMode.FlexuralCapacity * fbx / ((BinaryResources.GetDouble(9) - fa / (Fe)) * DesignSectionMode.MomentDemand)
                    FbsyOverMsy = BinaryResources.GetDouble(953) * prSection.E /
                                  (BinaryResources.GetDouble(19) * (DesignSectionMode.Ky * DesignSectionMode.Ly * BinaryResources.GetDouble(95) / prSection.rY) ^
                                   BinaryResources.GetDouble(11))

                    f2g = DesignSectionMode.ShearCapacity * fby / ((BinaryResources.GetDouble(9) - fa / (FbsyOverMsy)) * DesignSectionMode.AxialDemand)

                    f3 = FiOverFa + f1 + f2g
                    CIP = TextDecoder.Decode("g8LENYyvuTE=", 60210)
                Else
                    f3 = FiOverFa + fbx / DesignSectionMode.MomentDemand + fby / DesignSectionMode.AxialDemand
                    CIP = TextDecoder.Decode("sNTIRmt3UBM=", 61089)
                End If
            End If

            ' In tension, the three ratios are added directly using Abs(fa). For example, fa =
            ' -0.6 with ShearDemand 1.2 gives 0.5; fbx 0.4 over MomentDemand 1.6 gives 0.25; and
            ' fby 0.1 over AxialDemand 0.8 gives 0.125, so f3 = 0.875.
            If fa < BinaryResources.GetDouble(8) Then
                f3 = Abs(fa) / DesignSectionMode.ShearDemand + fbx / DesignSectionMode.MomentDemand + fby / DesignSectionMode.AxialDemand
                CIP = TextDecoder.Decode("r+WnSmRyUw==", 62360)
            End If


            Return f3
        End Function

    End Class

End Module
