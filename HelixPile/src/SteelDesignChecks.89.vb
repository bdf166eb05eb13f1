Imports System.Math


Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Computes a compression buckling strength with the same steps as HK_pbuckingStress8_1.
        ''' The factor n comes from the buckling curve index returned by BS5950_ReturnBucklingCurve
        ''' rather than from a welded flag. The caller supplies Lamda. The function has no As
        ''' clause, so it returns Object holding the Double Pra.
        ''' </summary>
        Public Function HK_CompressiveBucklingStrenthPC(ByRef A As SteelBeamXml.SteelBeamSection,
                                                        ByRef E As Double,
                                                        ByRef Fy As Double,
                                                        ByRef Code As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef verbose As Boolean,
                                                        ByRef Rpt As FormulaFormatting.FractionBuilder,
                                                        ByRef Lamda As Double)

            ' The curve index must be fetched first because n depends on it. The call also
            ' receives Rpt and verbose, so any lines it writes appear before the ones below.
            Dim BLC As Integer = Me.BS5950_ReturnBucklingCurve(A, Fy, verbose, Code, Rpt, A.IsWelded, A.IsColdFormed)
            Dim tab As String = ""

            ' tab is filled only when verbose is True and is passed as a report fragment;
            ' otherwise those fragments are empty.
            If verbose = True Then
                tab = TextDecoder.Decode("", 63487)
            End If

            ' If BLC is outside 0 to 4, n keeps this resource 8 default and curve stays Nothing.
            ' VB concatenation treats Nothing as empty, so the report then reads "from " with no
            ' label.
            Dim n As Double = BinaryResources.GetDouble(8)
            Dim curve As String
            Select Case BLC
                Case 0
                    curve = " (a curve)"
                    n = BinaryResources.GetDouble(239)
                Case 1
                    curve = " (b curve)"
                    n = BinaryResources.GetDouble(11)
                Case 2
                    curve = " (c curve)"
                    n = BinaryResources.GetDouble(315)
                Case 3
                    n = BinaryResources.GetDouble(1602)
                    curve = " (d curve)"
                Case 4
                    curve = " (o curve)"
                    n = BinaryResources.GetDouble(93)
            End Select

            ''--------------------------- H&K --------------------------------
            Rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "",
                                     n, "from " & curve)

            ' Same form as limitSlenderness in HK_pbuckingStress8_1, but with the resource at
            ' index 82 as the multiplier.
            Dim lamda_a As Double = BinaryResources.GetDouble(82) * Sqrt(BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * E / Fy)

            Rpt.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne,
                              TextDecoder.Decode("", 57597), TextDecoder.Decode("", 58959) & GeometryHelpers.SecondaryLabel,
                              "", "", TextDecoder.Decode("", 63400), "",
                              TextDecoder.Decode("", 57776), TextDecoder.Decode("", 63487),
                              Round(lamda_a, BinaryResources.GetInt(2)),
                              TextDecoder.Decode("", 62382), TextDecoder.Decode("", 57658))

            ' For the same excess of Lamda over lamda_a, a curve with a larger n gives a larger
            ' zz.
            Dim zz As Double = n * (Lamda - lamda_a) / BinaryResources.GetDouble(86)
            Rpt.Add_ThreeParameterMerge(TextDecoder.Decode("", 59130), "", TextDecoder.Decode("", 62387) & GeometryHelpers.ConfigTextSeven,
                              "", "", "", TextDecoder.Decode("", 60575), GeometryHelpers.ConfigTextOne,
                              tab, "", TextDecoder.Decode("", 58741), GeometryHelpers.ConfigTextOne,
                              TextDecoder.Decode("", 57597), "", TextDecoder.Decode("", 58749),
                              Round(zz, BinaryResources.GetInt(17)), "")



            ' The lower bound is resource 8, the same value n defaults to. The unclamped zz has
            ' already been reported above, so both values appear.
            zz = Max(zz, BinaryResources.GetDouble(8))
            Rpt.Add_TwoParameterMaxComma(TextDecoder.Decode("", 59130), "", TextDecoder.Decode("", 59130), "",
                              TextDecoder.Decode("", 57597), "",
                              Round(zz, BinaryResources.GetInt(17)), "")

            ' Same form as eulerStress in HK_pbuckingStress8_1. A zero Lamda gives Infinity.
            Dim NN As Double = BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * E / Lamda ^ BinaryResources.GetDouble(11)
            Rpt.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 62688), TextDecoder.Decode("", 59005), TextDecoder.Decode("", 63400), "", "",
                              GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 62526), GeometryHelpers.ConfigTextOne,
                              tab, TextDecoder.Decode("", 62526),
                              Round(NN, Code.Style), Code.Solvent & TextDecoder.Decode("", 61489),
                              Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(11),
                              Round(BinaryResources.GetDouble(10), BinaryResources.GetInt(15)), BinaryResources.GetDouble(11),
                              Round(Lamda, BinaryResources.GetInt(2)))


            ' Pr is the only place zz reaches the result, through (zz + resource 9) × NN.
            Dim Pr As Double = (Fy + (zz + BinaryResources.GetDouble(9)) * NN) / BinaryResources.GetDouble(11)
            Rpt.Add_FractionTwoByOne(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61406), TextDecoder.Decode("", 57776),
                              TextDecoder.Decode("", 63487), "", TextDecoder.Decode("", 61342), TextDecoder.Decode("", 59005),
                              "", TextDecoder.Decode("", 62526), "", "",
                              Round(Pr, Code.Style), Code.Solvent & TextDecoder.Decode("", 61604))
            ' Same closed form as bendingStrength: a negative radicand makes Sqrt return NaN. The
            ' returned Pra is unrounded.
            Dim Pra As Double = NN * Fy / (Pr + Sqrt(Pr ^ BinaryResources.GetDouble(11) - NN * Fy))
            Rpt.Add_FractionTwoByTwo(TextDecoder.Decode("", 62688), TextDecoder.Decode("", 61406), TextDecoder.Decode("", 62688), TextDecoder.Decode("", 59005),
                              "", TextDecoder.Decode("", 57776), TextDecoder.Decode("", 63487), "",
                              GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61406), "",
                              TextDecoder.Decode("", 61446) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63017),
                              "", "", Round(Pra, Code.Style + BinaryResources.GetInt(0)), TextDecoder.Decode("", 61523))


            Return Pra
        End Function

        ''' <summary>
        ''' Runs a full section check in order: classification, axial resistance, strong-axis
        ''' bending, weak-axis bending, then a combined stress check, with each result stored on
        ''' blc. Msg is set at the end from the stress ratio. The order matters because blc is
        ''' passed along to each later step after the earlier ones have filled it.
        ''' </summary>
        Public Sub CSA_S16_19_BeamCheck(ByRef A As SteelBeamXml.SteelBeamSection,
                                                 ByRef B As SteelCodes.SteelCode,
                                                 ByRef ForceData As BeamLoadFunctions.BeamLoad,
                                                 ByRef blc As SteelBeamXml.BeamCheckData,
                                                 ByRef Msg As String,
                                                 ByRef Rpt As FormulaFormatting.FractionBuilder,
                                                 ByRef verbose As ProjectInfoHelper.ProjectInfo2)

            If Msg = Nothing Then Msg = "CSA S16-19 Steel section check. "

            ' Offset and Spacing are added before the magnitude is taken. For example, MomentX −50
            ' with Offset 10 gives −40, which becomes Mx 40.
            Dim Mx As Double = ForceData.MomentX + ForceData.Offset
            Dim My As Double = ForceData.MomentY + ForceData.Spacing

            Mx = Math.Abs(Mx)
            My = Math.Abs(My)
            ' P keeps its sign. It picks the compression or tension path and is passed signed to
            ' classification and to the stress check.
            Dim P = ForceData.AxialForce


            Dim xx As String = TextDecoder.Decode("", 63335) & A.DES & TextDecoder.Decode("", 60204)

            ' The label matches A.Type against the sType values; IsCustom adds its own label
            ' independently of the type.
            If A.Type = sType.Pipe Then xx &= ", Pipe"
            If A.Type = sType.SHS Then xx &= ", Square Hollow Section (SHS)"
            If A.Type = sType.RHS Then xx &= ", Rectangular Hollow Section (RHS)"
            If A.IsCustom Then xx &= ", Custom section (User define)"

            Rpt.Add_SimpleText(xx)

            xx &= A.Section & TextDecoder.Decode("", 60204)


            ' Both start at -1111 and are passed with Rpt to CSA_S16_19_IsCompact and then to
            ' CompressiveResistance. The tension path does not use them.
            Dim bf As Double = -1111
            Dim HSS_f As Double = -1111
            Dim compactClass = CSA_S16_19_IsCompact(A, A.WebIsCompact, A.FlangeIsCompact, Rpt, verbose,
                                            Mx, My, P, B, bf, HSS_f)
            Dim NeedKrx As Double


            ' Pipes report a single class taken from WebIsCompact; every other type reports web
            ' and flange classes separately.
            If A.Type <> sType.Pipe Then
                Rpt.Add_SimpleText("Web Class = " & A.WebIsCompact)
                Rpt.Add_SimpleText("Flange Class = " & A.FlangeIsCompact)
            End If

            If A.Type = sType.Pipe Then
                Rpt.Add_SimpleText("Class = " & A.WebIsCompact)
            End If

            ' A zero axial force takes the compression path.
            If P >= 0 Then
                ''------------------------- check compresive ---------------------------------
                blc.Pa = CompressiveResistance(A, blc, verbose, Rpt, A.IsWelded, bf, HSS_f)

            Else
                ''----------------------------Tension --------------------------------
                blc.ShearDemand = A.Fy * B.Yield
                ' Tension resistance is A.Fy × B.Yield × area. The stress is kept in
                ' blc.ShearDemand and the force in blc.Pa.
                blc.Pa = blc.ShearDemand * A.A

                Rpt.Add_TwoParameterMultiply("Tr", "=",
                                             GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60008), "",
                                             TextDecoder.Decode("", 60682), TextDecoder.Decode("", 60185),
                                      Round(blc.Pa, verbose.Style), verbose.Material & TextDecoder.Decode("", 61337))
            End If

            ''bending about strong Axis
            blc.SlendernessRatio = CalculateBendingResistance(A, blc, compactClass, verbose, Rpt)


            ''bending about Weak Axis
            blc.TorsionalDemand = ComputeMomentResistanceReport(A, blc, compactClass, verbose, Rpt)

            ''stress check 
            blc.StressCheck = CSA_S16_19_StressCheck(A, blc, Mx, My, P, ForceData, Rpt,
                                                     compactClass, verbose, NeedKrx)

            ' blc.SlendernessRatio holds the strong-axis bending result while
            ' CSA_S16_19_StressCheck runs, then is replaced here. NeedKrx starts at the Double
            ' default of zero and is passed to that call.
            blc.SlendernessRatio = NeedKrx


            ' A ratio of exactly 1 counts as passing. Either branch overwrites whatever Msg held
            ' before.
            If blc.StressCheck > 1 Then
                Msg = "Compression Buckling Fail"
            Else
                Msg = "Compression Buckling Ok"
            End If

        End Sub

    End Class
    ''' <summary>Hollow section kinds of SteelBeamSection.Type (1 pipe as the section readers set it)</summary>
    Private Enum sType
        Pipe = 1
        SHS = 4
        RHS = 5
    End Enum
End Module
