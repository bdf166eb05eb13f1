' Computes a combined axial and biaxial bending utilization ratio for a beam section and writes
' the matching equations into a FractionBuilder report. CSA_S16_19_StressCheck divides Pf by
' CornerForces_.Pa, Mfx by CornerForces_.SlendernessRatio and Mfy by
' CornerForces_.TorsionalDemand. It then weights and sums these ratios with a formula chosen by
' the sign of Pf, by FrObject.Type and by WorkingStress. Alongside the utilization it derives
' r_crit, the Mfx capacity left once the other weighted terms are subtracted from 1, and passes it
' back through the ByRef t_crit. Report entries are added in the same order the values are
' computed, so moving a step also moves its equation in the report.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns the governing utilization and writes r_crit into t_crit. Of the ByRef
        ''' parameters, only t_crit is reassigned; Report changes only through its Add_ calls. A
        ''' zero divisor in CornerForces_ gives Infinity or NaN under Double arithmetic rather than
        ''' an exception.
        ''' </summary>
        Public Function CSA_S16_19_StressCheck(ByRef FrObject As SteelBeamXml.SteelBeamSection, ByRef CornerForces_ As SteelBeamXml.BeamCheckData, ByRef Mfx As Double, ByRef Mfy As Double, ByRef Pf As Double, ByRef CSA As BeamLoadFunctions.BeamLoad, ByRef Report As FormulaFormatting.FractionBuilder, ByRef WorkingStress As Integer, ByRef PSAstd As ProjectInfoHelper.ProjectInfo2, ByRef t_crit As Double) As Double
            Dim utilz, r_crit As Double
            Dim utilA, utilB, utilC As Double
            Dim slenderness, beta As Double
            Dim r_critB, utilMax As Double

            ' Zero axial force takes this branch as well; only a strictly negative Pf reaches the
            ' Else branch.
            If Pf >= 0 Then
                Report.Add_SimpleText(TextDecoder.Decode("", 60741))
                ' This first check ignores axial force and simply adds the two moment ratios. For
                ' example, Mfx/SlendernessRatio = 0.4 and Mfy/TorsionalDemand = 0.3 give utilA =
                ' 0.7.
                utilA = Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                ' The remaining x-moment capacity is whatever share of 1 the y-moment term leaves,
                ' floored at 0 so an overstressed y-axis cannot make it negative. With the numbers
                ' above, r_crit = 0.7 × SlendernessRatio.
                r_crit = Math.Max(1 - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio

                'Report fractions
                Dim fractions(1) As String
                ' Each one-element array is passed as one slot of a fraction's numerator or
                ' denominator. Slots that are never filled hold Nothing.
                Dim numA(0), numB(0), numC(0), numPre(0), denA(0), denB(0), denC(0), denPre(0) As String
                ReDim numA(0)
                ReDim numB(0)
                ReDim numC(0)
                ReDim numPre(0)
                numA(0) = TextDecoder.Decode("", 62885)
                numB(0) = TextDecoder.Decode("", 60823)
                ' ReDim without Preserve gives fresh empty denominator arrays before they are
                ' refilled. The numerator arrays are only overwritten in place before the second
                ' fraction.
                ReDim denA(0)
                ReDim denB(0)
                ReDim denC(0)
                ReDim denPre(0)
                denA(0) = TextDecoder.Decode("", 62885)
                denB(0) = TextDecoder.Decode("", 59986)
                fractions(0) = Report.Return_FractionGeneric("", "", numPre, numA, numB, numC, denPre, denA, denB, denC)
                numA(0) = TextDecoder.Decode("", 62885)
                numB(0) = TextDecoder.Decode("", 62851)
                ReDim denA(0)
                ReDim denB(0)
                ReDim denC(0)
                ReDim denPre(0)
                denA(0) = TextDecoder.Decode("", 62885)
                denB(0) = TextDecoder.Decode("", 61299)
                fractions(1) = Report.Return_FractionGeneric(TextDecoder.Decode("", 62835), "", numPre, numA, numB, numC, denPre, denA, denB, denC)
                ' utilA is rounded to three decimals for display only; the unrounded value is kept
                ' for the comparisons below.
                Report.Add_GenericEquations(TextDecoder.Decode("", 60534), TextDecoder.Decode("", 62684), fractions, Math.Round(utilA, 3), TextDecoder.Decode("", 63010))

                ' Types 0 and 3, type 2 and type 1 each have their own weighting for WorkingStress
                ' 1 or 2. For WorkingStress 3 or 4 they all use the plain unweighted sum, and so
                ' do types 5, 6 and any other type.
                Select Case FrObject.Type
                    Case 0, 3
                        Select Case WorkingStress
                            Case 1, 2
                                Report.Add_SimpleText(TextDecoder.Decode("", 62320))
                                ' The slenderness value is Ly·Ky scaled by PSAstd.Scale and
                                ' divided by rY. For example, Ly = 3, Ky = 1, Scale = 1000 and rY
                                ' = 50 give 60.
                                slenderness = CornerForces_.Ly * CornerForces_.Ky * PSAstd.Scale / FrObject.rY
                                Report.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62851), TextDecoder.Decode("", 60500), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 61171), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62340), TextDecoder.Decode("", 62851), "", Math.Round(slenderness, 3), TextDecoder.Decode("", 61679))
                                ' beta grows linearly with slenderness and is capped at 0.85.
                                ' Slenderness 0.5 gives 0.6 + 0.2 = 0.8, while the 60 above gives
                                ' 24.6, which is capped to 0.85.
                                beta = Math.Min(0.6 + 0.4 * slenderness, 0.85)
                                ' The x-moment ratio is weighted by 0.85 and the y-moment ratio by
                                ' beta, with the full axial ratio added on top.
                                utilB = Math.Abs(Pf / CornerForces_.Pa) + 0.85 * Math.Abs(Mfx / CornerForces_.SlendernessRatio) + beta * Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                Report.Add_TwoParameterAdd(GeometryHelpers.CaptionText, "", TextDecoder.Decode("", 60110), "", TextDecoder.Decode("", 61659) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62851), Math.Round(beta, 3), TextDecoder.Decode("", 63086))
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62972), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, GeometryHelpers.CaptionText & TextDecoder.Decode("", 57584), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                                If utilB > utilA Then
                                    r_crit = Math.Max(1 - beta * Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio / 0.85
                                End If
                                ' The reported utilization for this case is the larger of the
                                ' moment-only and axial-inclusive checks.
                                utilz = Math.Max(utilA, utilB)
                                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 62181), "", TextDecoder.Decode("", 62181), TextDecoder.Decode("", 62684), TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), Math.Round(utilz, 3), "")
                            Case 3, 4
                                Report.Add_SimpleText(TextDecoder.Decode("", 62636))
                                ' This is an unweighted sum of all three ratios. For example, 0.2
                                ' + 0.4 + 0.3 = 0.9.
                                utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                ' Both the axial and y-moment terms come out of the remaining x
                                ' capacity. With the numbers above, (1 − 0.2 − 0.3) ×
                                ' SlendernessRatio = 0.5 × SlendernessRatio.
                                r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa) - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), "", "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                        End Select

                    Case 2
                        Select Case WorkingStress
                            Case 1, 2
                                Report.Add_SimpleText(TextDecoder.Decode("", 62320))
                                utilB = Math.Abs(Pf / CornerForces_.Pa) + 0.85 * Math.Abs(Mfx / CornerForces_.SlendernessRatio) + BinaryResources.GetDouble(17) * Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62972), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 60732), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                                utilC = Math.Abs(Pf / CornerForces_.Pa) + BinaryResources.GetDouble(17) * Math.Abs(Mfx / CornerForces_.SlendernessRatio) + 0.85 * Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 58390), "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 60732), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62972), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                                ' The r_crit formula follows whichever of utilB and utilC is
                                ' larger, dividing by the weight that Mfx carries in that check.
                                ' On a tie the utilB form is used.
                                If utilB >= utilC Then
                                    r_critB = Math.Max(1 - BinaryResources.GetDouble(17) * Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio / 0.85
                                Else
                                    r_critB = Math.Max(1 - 0.85 * Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio / BinaryResources.GetDouble(17)
                                End If
                                utilMax = Math.Max(utilB, utilC)
                                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61600), TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), TextDecoder.Decode("", 62181), TextDecoder.Decode("", 58390), Math.Round(utilz, 3), "")
                                If utilMax > utilA Then
                                    r_crit = r_critB
                                End If
                                utilz = Math.Max(utilz, utilMax)
                                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 62181), "", TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61600), TextDecoder.Decode("", 62181), "", Math.Round(utilz, 3), "")
                            Case 3, 4
                                Report.Add_SimpleText(TextDecoder.Decode("", 62636))
                                ' Same unweighted three-term sum and remaining-capacity formula as
                                ' the types 0 and 3 case for WorkingStress 3 or 4.
                                utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa) - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), "", "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                        End Select

                    Case 1
                        Select Case WorkingStress
                            Case 1, 2
                                Report.Add_SimpleText(TextDecoder.Decode("", 57612))
                                ' This case folds both moments into one resultant before dividing
                                ' by SlendernessRatio. For example, Mfx = 3 and Mfy = 4 give √(9 +
                                ' 16) = 5.
                                Report.Add_SimpleEqual(TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60770), TextDecoder.Decode("", 58685), "")
                                'Resultant moment
                                utilB = Math.Abs(Pf / CornerForces_.Pa) + 0.85 * Math.Sqrt(Math.Pow(Mfx, 2) + Math.Pow(Mfy, 2)) / CornerForces_.SlendernessRatio
                                If utilB > utilA Then
                                    ' Because Mfy is already inside the resultant, only the axial
                                    ' ratio is subtracted here before dividing by the 0.85 moment
                                    ' weight.
                                    r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio / 0.85
                                End If
                                Report.Add_TwoFractionsAddSubtract(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62972), TextDecoder.Decode("", 60770), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                                utilz = Math.Max(utilB, utilz)
                                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 62181), "", TextDecoder.Decode("", 62181), "", TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61376), Math.Round(utilz, 3), "")
                            Case 3, 4
                                Report.Add_SimpleText(TextDecoder.Decode("", 57824))
                                ' WorkingStress 3 or 4 falls back to the unweighted three-term
                                ' sum, just like the other section types.
                                utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                                r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa) - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio
                                Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), "", "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                        End Select

                    Case 5, 6
                        ' Types 5 and 6 ignore WorkingStress and always use the unweighted sum
                        ' with its own heading text.
                        Report.Add_SimpleText(TextDecoder.Decode("", 58749))
                        utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                        r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa) - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio
                        Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), "", "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))

                    Case Else
                        ' Any unlisted type uses the same unweighted formula but adds no heading
                        ' text before its equation.
                        utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                        r_crit = Math.Max(1 - Math.Abs(Pf / CornerForces_.Pa) - Math.Abs(Mfy / CornerForces_.TorsionalDemand), 0) * CornerForces_.SlendernessRatio
                        Report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62181), "", "", 0, TextDecoder.Decode("", 62598), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 62598), TextDecoder.Decode("", 62340), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 60823), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 59986), "", TextDecoder.Decode("", 62835), 0, TextDecoder.Decode("", 62885), TextDecoder.Decode("", 62851), "", TextDecoder.Decode("", 62885), TextDecoder.Decode("", 61299), "", Math.Round(utilz, 3), TextDecoder.Decode("", 63151))
                End Select

            Else
                Dim useSimple As Boolean = True
                Report.Add_SimpleText(TextDecoder.Decode("", 60879))
                If FrObject.Type = 0 AndAlso WorkingStress <= 2 Then
                    useSimple = False
                    utilA = Math.Abs(Pf / CornerForces_.Pa) + 0.85 * Math.Abs(Mfx / CornerForces_.SlendernessRatio) + 0.6 * Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                    If utilA > utilz Then
                        r_crit = Math.Max(1 - 0.6 * Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio / 0.85
                    End If
                    utilz = Math.Max(utilA, utilz)
                End If
                If useSimple Then
                    ' Sections other than type 0, or WorkingStress above 2, take the plain sum of
                    ' the three absolute ratios.
                    utilz = Math.Abs(Pf / CornerForces_.Pa) + Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand)
                    r_crit = Math.Max(1 - Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf / CornerForces_.Pa), 0) * CornerForces_.SlendernessRatio
                End If

                'Plastic modulus for class 1 and 2 sections
                Dim modulus As Double = FrObject.Sxx
                ' WorkingStress 1 or 2 uses Zxx in place of Sxx for the axial-to-moment conversion
                ' below.
                If WorkingStress <= 2 Then
                    modulus = FrObject.Zxx
                End If
                ' The axial force is turned into an equivalent x-moment ratio: |Pf|·modulus/A
                ' divided by |SlendernessRatio·Scale·A|. For example, Pf = 100, modulus = 200, A =
                ' 10 and SlendernessRatio·Scale = 4000 give 20000/40000 = 0.5.
                utilB = Math.Abs(Mfx / CornerForces_.SlendernessRatio) + Math.Abs(Mfy / CornerForces_.TorsionalDemand) + Math.Abs(Pf) * modulus / Math.Abs(CornerForces_.SlendernessRatio * PSAstd.Scale * FrObject.A)
                ' r_crit switches to this form only when the converted-axial check strictly
                ' exceeds the earlier result. The converted axial term is then subtracted along
                ' with the y-moment ratio.
                If utilB > utilz Then
                    r_crit = Math.Max(1 - Math.Abs(Mfy / CornerForces_.TorsionalDemand) - Math.Abs(Pf) * modulus / Math.Abs(CornerForces_.SlendernessRatio * PSAstd.Scale * FrObject.A), 0) * CornerForces_.SlendernessRatio
                End If
                ' The Else branch reports the larger of the direct axial check and the
                ' converted-axial check.
                utilz = Math.Max(utilz, utilB)
            End If

            ' t_crit receives r_crit from whichever check governed last, in the same units as
            ' CornerForces_.SlendernessRatio.
            t_crit = r_crit
            Return utilz
        End Function

    End Class
End Module
