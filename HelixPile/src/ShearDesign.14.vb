Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Resource index used as a depth-ratio band boundary in Return_reduction_multiplier. It is
        ''' the upper bound of one band and the lower bound of the next.
        ''' </summary>
        Public Const IndexTwentyThree As Integer = 23
        ''' <summary>
        ''' Return mx demand in each direction; column is about y- axis; known that .b is positive
        ''' </summary>
        ''' <remarks>do nhay bi khong dang ke mo den ly do nay chi giu lai gia tri uoc tinh p-delta ma khong tinh them nhay bi(uu tien an toan thoi , chu k phai la kinh te), nhu vay khong can MM</remarks>
        Public Function Return_mmy_col(ByRef concreteSection As SectionModule.ConcreteSection, ByRef moment As Double, ByRef stiffness As Double, ByRef sectionWidth As Double, ByRef sectionDepth As Double, ByRef summary As String, ByRef writeDetails As Boolean, ByRef formula As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            ' For the IndexFifteen section type, the demand uses the same formula as
            ' Return_mm_circ_col, with sectionWidth in the place of fck. Only the other branch
            ' writes formula lines when writeDetails is set.
            Dim demand As Double
            If concreteSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                demand = Abs(moment * project.Scale) / (BinaryResources.GetDouble(397) * sectionWidth ^ BinaryResources.GetDouble(43) * sectionDepth * project.Ratio)
                summary = summary & TextDecoder.Decode("", 58026)
                summary = summary & TextDecoder.Decode("", 62064) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59319)
            Else
                ' For other types, the stiffness is raised to the resource exponent and multiplied
                ' by both dimensions. Return_mmz_col instead applies that exponent to
                ' sectionWidth, which is the only difference in the results of the two methods.
                demand = Abs(moment * project.Scale) / (stiffness ^ BinaryResources.GetDouble(DepthDivisor) * sectionWidth * sectionDepth * project.Ratio)
                summary = summary & TextDecoder.Decode("", 58026)
                summary = summary & TextDecoder.Decode("", 62620) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59319)
                ' writeDetails governs report output here, while the summary string grows on every
                ' call in both branches.
                If writeDetails Then
                    formula.Formulas.Add(TextDecoder.Decode("", 59958) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2875)) & TextDecoder.Decode("", 57718))
                    formula.Formulas.Add(TextDecoder.Decode("", 61983) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58101))
                End If
            End If
            Return demand
        End Function
        ''' <summary>
        ''' tinh moment qaunh yy (m)
        ''' </summary>
        ''' <remarks>do nhay bi khong dang ke mo den ly do nay chi giu lai gia tri uoc tinh p-delta ma khong tinh them nhay bi(uu tien an toan thoi , chu k phai la kinh te), nhu vay khong can MM</remarks>
        Public Function Return_mmz_col(ByRef concreteSection As SectionModule.ConcreteSection, ByRef moment As Double, ByRef stiffness As Double, ByRef sectionWidth As Double, ByRef sectionDepth As Double, ByRef summary As String, ByRef writeDetails As Boolean, ByRef formula As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            ' Mirrors Return_mmy_col: the absolute scaled moment is divided by a capacity-like
            ' product, and the value is rounded for text but returned unrounded.
            Dim demand As Double
            If concreteSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                demand = Abs(moment * project.Scale) / (BinaryResources.GetDouble(397) * sectionWidth ^ BinaryResources.GetDouble(43) * sectionDepth * project.Ratio)
                summary = summary & TextDecoder.Decode("", 59018)
                summary = summary & TextDecoder.Decode("", 60817) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62141)
            Else
                ' Here the exponent applies to sectionWidth and stiffness enters linearly.
                ' Swapping this expression with the one in Return_mmy_col would change which axis
                ' each method reports.
                demand = Abs(moment * project.Scale) / (stiffness * sectionWidth ^ BinaryResources.GetDouble(DepthDivisor) * sectionDepth * project.Ratio)
                summary = summary & TextDecoder.Decode("", 59018)
                summary = summary & TextDecoder.Decode("", 58321) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62141)
                If writeDetails Then
                    formula.Formulas.Add(TextDecoder.Decode("", 59412) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2875)) & TextDecoder.Decode("", 62584))
                    formula.Formulas.Add(TextDecoder.Decode("", 58173) & Round(demand, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60040))
                End If
            End If
            Return demand
        End Function
        ''' <summary>
        ''' The equation for calculation of soil reduction factor
        '''in ASCE 7 1983 (Page A-15 Vesic), and for round pile in a group was taken from Ref.4
        ''' </summary>
        Public Function Return_reduction_multiplier(ByRef factor As Double, ByRef depthRatio As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode) As Double
            ' The result starts at GetDouble(9). It keeps that value whenever the tension-strength
            ' test fails or no band below matches, for example when depthRatio is NaN.
            Return_reduction_multiplier = BinaryResources.GetDouble(9)
            ' Bands are evaluated only when the code's TensionStrength equals that same resource
            ' value GetDouble(9).
            If code.TensionStrength = BinaryResources.GetDouble(9) Then
                ' Select Case True takes the first band whose condition holds. Later bands are
                ' therefore reached only when every earlier one is false, and the order of the
                ' cases matters.
                Select Case True

                    ' Within each band, factor is compared with a band-specific resource
                    ' threshold. Below the threshold the lower multiplier is chosen, and otherwise
                    ' the default is kept.
                    Case depthRatio < BinaryResources.GetDouble(1864)
                        If factor < BinaryResources.GetDouble(BetaFactor) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(9)

                        End If
                    Case BinaryResources.GetDouble(827) <= depthRatio And depthRatio < BinaryResources.GetDouble(IndexSixteen)
                        If factor < BinaryResources.GetDouble(82) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(9)

                        End If
                    ' In this band the default multiplier applies regardless of factor.
                    Case BinaryResources.GetDouble(IndexSixteen) <= depthRatio And depthRatio < BinaryResources.GetDouble(286)
                        Return_reduction_multiplier = BinaryResources.GetDouble(9)
                    Case BinaryResources.GetDouble(286) <= depthRatio And depthRatio < BinaryResources.GetDouble(1)
                        If factor < BinaryResources.GetDouble(IndexSeventeen) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(9)

                        End If
                    Case BinaryResources.GetDouble(1) <= depthRatio And depthRatio < BinaryResources.GetDouble(103)
                        If factor < BinaryResources.GetDouble(247) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(9)

                        End If
                    Case BinaryResources.GetDouble(103) <= depthRatio And depthRatio < BinaryResources.GetDouble(IndexTwentyThree)
                        If factor < BinaryResources.GetDouble(BetaFactor) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(846)

                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        End If
                    ' This band includes its upper bound GetDouble(177), and the last band starts
                    ' strictly above it, so a depthRatio equal to that bound lands here.
                    Case BinaryResources.GetDouble(IndexTwentyThree) <= depthRatio And depthRatio <= BinaryResources.GetDouble(177)
                        If factor < BinaryResources.GetDouble(IndexSixteen) Then
                            ' When factor clears the threshold, nested ElseIf tests on depthRatio
                            ' select progressively larger-index resource multipliers. The first
                            ' matching sub-range wins.
                            Return_reduction_multiplier = BinaryResources.GetDouble(943)

                        ElseIf depthRatio < BinaryResources.GetDouble(5) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(1865)

                        ElseIf depthRatio < BinaryResources.GetDouble(111) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(846)
                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        End If

                    ' The last band has no upper bound. Its own factor threshold is GetDouble(82),
                    ' and its depthRatio sub-ranges are finer than those of the previous band.
                    Case depthRatio > BinaryResources.GetDouble(177)
                        If factor < BinaryResources.GetDouble(82) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(234)
                        ElseIf depthRatio < BinaryResources.GetDouble(5) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(943)

                        ElseIf depthRatio < BinaryResources.GetDouble(BetaFactor) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(1865)

                        ElseIf depthRatio < BinaryResources.GetDouble(155) Then
                            Return_reduction_multiplier = BinaryResources.GetDouble(846)
                        Else
                            Return_reduction_multiplier = BinaryResources.GetDouble(725)

                        End If
                End Select
            End If
        End Function

        Public Function Return_Omega_User(ByRef element As SectionXmlHelper.ConcreteElement, ByRef index As Integer, ByRef length1 As Double, ByRef length2 As Double, ByRef value1 As Double, ByRef value2 As Double, ByRef summary As String, ByRef formula As FormulaFormatting.FractionBuilder) As Double
            Dim omega As Double
            ' mode is passed with index and the other inputs into the FRM_Omega constructor.
            Dim mode As Integer = BinaryResources.GetInt(1)

            ' omega is passed into the form's constructor, and whatever value omega holds after
            ' construction is what this method reports and returns.
            Dim omegaForm As New HelixPile.FRM_Omega(mode, index, BinaryResources.GetInt(1), omega, value1, length1, length2, value2)

            summary = summary & TextDecoder.Decode("", 59520)
            summary = summary & TextDecoder.Decode("", 62078) & omega & TextDecoder.Decode("", 58366)

            ' The report lines depend on the shared IsActive flag. The summary text above is
            ' appended on every call.
            If IsActive Then
                formula.Formulas.Add(TextDecoder.Decode("", 59297) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2876)) & TextDecoder.Decode("", 63084))
                formula.Formulas.Add(TextDecoder.Decode("", 59297) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2877)) & omega & TextDecoder.Decode("", 63084))
            End If
            Return omega
        End Function

        ''' <summary>
        ''' Required reinforced area
        ''' </summary>
        Public Function Return_As_Rot_Req(ByRef concreteSection As SectionModule.ConcreteSection, ByRef factor As Double, ByRef sectionWidth As Double, ByRef sectionDepth As Double, ByRef numerator As Double, ByRef denominator As Double, ByRef summary As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef minimumRatio As Double, ByRef formula As FormulaFormatting.FractionBuilder) As Double
            ' The area is assigned to the function name, so that assignment is the value returned
            ' when the method ends.
            If concreteSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                ' For the IndexFifteen section type, the area is
                ' minimumRatio·factor·d·d·GetDouble(10), scaled by numerator/denominator, and
                ' sectionWidth is ignored. A zero denominator yields infinity or NaN.
                Return_As_Rot_Req = minimumRatio * factor * sectionDepth * sectionDepth * BinaryResources.GetDouble(10) * numerator / denominator
                summary = summary & TextDecoder.Decode("", 59608)
                summary = summary & TextDecoder.Decode("", 61134) & Round(Return_As_Rot_Req, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59386) & project.Texture & TextDecoder.Decode("", 60458)
            Else
                ' For other types, minimumRatio is not used and the area is
                ' factor·width·depth·numerator/denominator.
                Return_As_Rot_Req = factor * sectionWidth * sectionDepth * numerator / denominator
                summary = summary & TextDecoder.Decode("", 59608)
                summary = summary & TextDecoder.Decode("", 62890) & Round(Return_As_Rot_Req, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59386) & project.Texture & TextDecoder.Decode("", 60458)
            End If
            ' The unit label from project.Texture appears only in the summary. The report lines
            ' use their own decoded suffixes.
            If IsActive Then
                formula.Formulas.Add(TextDecoder.Decode("", 58115) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2878)) & TextDecoder.Decode("", 58105))
                ' The report rounds the IndexFifteen result to GetInt(2) places and other types to
                ' GetInt(3) places, while the summary uses GetInt(3) for both.
                If concreteSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                    Dim line As String = TextDecoder.Decode("", 61200)
                    line = line & TextDecoder.Decode("", 59203) & Round(Return_As_Rot_Req, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63704)
                    formula.Formulas.Add(line)
                Else
                    Dim line As String = TextDecoder.Decode("", 58768)
                    line = line & TextDecoder.Decode("", 59203) & Round(Return_As_Rot_Req, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63704)
                    formula.Formulas.Add(line)
                End If
            End If
        End Function

    End Class

End Module
