Partial Module SteelDesignChecks

    Partial Public Class BeamChecker


#Region "STEEL CLASS"


#End Region

#Region "CLASIFICATION"

        Private Sub EC7_Classify_Section(ByRef Pu As SteelBeamXml.SteelBeamSection,
                                         ByRef uls As BeamLoadFunctions.BeamLoad,
                                         ByRef input As ProjectInfoHelper.ProjectInfo2,
                                         ByRef web_class As Integer,
                                         ByRef section_class As Integer,
                                         ByRef flange_class As Integer,
                                         ByRef report As FormulaFormatting.FractionBuilder,
                                         ByVal NA_code As SheetPileTools.SheetPileSection)

            Dim My_EC7 As Double
            Dim Mzz_EC7 As Double
            Dim fy As Double = Pu.Fy
            ' Design moments add uls.Offset and uls.Spacing to the raw moments, and every branch
            ' below tests these sums, not MomentX or MomentY alone; for example, MomentX 40 with
            ' Offset 5 gives My_EC7 45.
            My_EC7 = uls.MomentX + uls.Offset
            Mzz_EC7 = uls.MomentY + uls.Spacing
            Dim N_EC7 As Double = uls.AxialForce
            Dim online62 As Double
            ' Sheet-pile route: the threshold handed to the lookup starts as resource double 8 and
            ' is replaced by resource double 9 when the 3D project flag is active.
            If Pu.Type = BinaryResources.GetInt(20) Then
                report.Add_SimpleText(ChrW(&HF097))
                online62 = BinaryResources.GetDouble(8)
                If CountryLookup.Project3D.Active Then
                    online62 = BinaryResources.GetDouble(9)
                End If
                ' This call is made only for its side effects, since nothing it returns is kept
                ' before the class lookup.
                Call UnitConversions.DetermineUnitConvertorFy(input.UnitSystem, BinaryResources.GetInt(3))
                flange_class = GetEurocodeClassSheetPile(NA_code, fy, report, online62)
                ' Web, flange and section all take the one sheet-pile class, and Exit Sub skips
                ' the web and flange routines and the final Math.Max report line.
                web_class = flange_class
                section_class = flange_class
                Exit Sub
            End If
            'web
            If Pu.Type <> BinaryResources.GetInt(0) Then
                ' Each web branch compares My_EC7 and N_EC7 with resource double 8; in the first
                ' two, one comparison is turned into 1 or 0 by If and matched against resource int
                ' 1, so the order of these ElseIf tests decides which routine a load state
                ' reaches.
                If My_EC7 = BinaryResources.GetDouble(8) And If(N_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    report.Add_SimpleText(ChrW(&HF097))
                    ' Passing resource double 8 as NAFlanget makes the callee's NAFlanget >
                    ' GetDouble(8) test false, so the web is measured as Pu.T / Pu.tw.
                    web_class = EC7_Classify_WebClass_Compression(Pu, fy, input.UnitSystem, report, input, BinaryResources.GetDouble(8), ChrW(&HF097))

                ElseIf N_EC7 = BinaryResources.GetDouble(8) And If(My_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    report.Add_SimpleText(ChrW(&HF097))
                    ' The bending routine gets the same resource double 8 value, which keeps its
                    ' slenderness on Pu.T / Pu.tw as well.
                    web_class = EC7_Classify_WebClass_Bending(Pu, fy, input.UnitSystem, report, input, BinaryResources.GetDouble(8), ChrW(&HF097))
                ElseIf N_EC7 = BinaryResources.GetDouble(8) And My_EC7 = BinaryResources.GetDouble(8) Then
                    report.Add_SimpleText(ChrW(&HF097))
                    ' Fixed class resource int 0 is set with no slenderness check and no limits
                    ' written to the report.
                    web_class = BinaryResources.GetInt(0)
                Else
                    Dim ul As BeamLoadFunctions.BeamLoad
                    ' A fresh BeamLoad carries only the adjusted moments and the axial force, so
                    ' the combined routine reads the Offset and Spacing sums through MomentX and
                    ' MomentY rather than the raw values in uls; its other fields keep their
                    ' defaults.
                    ul = New BeamLoadFunctions.BeamLoad() : ul.MomentX = My_EC7 : ul.MomentY = Mzz_EC7 : ul.AxialForce = N_EC7
                    report.Add_SimpleText(ChrW(&HF097))
                    web_class = EC7_Classify_WebClass_CompressionAndBending(Pu, fy, input.UnitSystem, N_EC7, input, ul, report)
                End If

                ' Flange step: these branches test the minor-axis sum Mzz_EC7; types other than
                ' resource int 3 use the flange routines, while resource int 3 reuses the web
                ' routines with the flange thickness.
                If Pu.Type <> BinaryResources.GetInt(3) Then
                    If Mzz_EC7 = BinaryResources.GetDouble(8) And If(N_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                        ' Unlike the web branches, none of these flange calls writes the fixed
                        ' marker text to report first.
                        flange_class = EC7_Classify_FlangeClass_Compression(Pu, fy, input.UnitSystem, report)
                    ElseIf N_EC7 = BinaryResources.GetDouble(8) And If(Mzz_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                        ' The same weak-axis routine serves this branch and the final Else, and it
                        ' receives all three loads, Mzz_EC7, My_EC7 and N_EC7.
                        flange_class = EC7_Classify_FlangeWeakAxialAndBending(Pu, fy, Mzz_EC7, My_EC7, N_EC7, input, report)
                    ElseIf N_EC7 = BinaryResources.GetDouble(8) And My_EC7 = BinaryResources.GetDouble(8) Then
                        flange_class = BinaryResources.GetInt(0)
                    Else
                        flange_class = EC7_Classify_FlangeWeakAxialAndBending(Pu, fy, Mzz_EC7, My_EC7, N_EC7, input, report)
                    End If

                Else
                    If Mzz_EC7 = BinaryResources.GetDouble(8) And If(N_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                        report.Add_SimpleText(ChrW(&HF097))
                        ' When Pu.tf exceeds resource double 8, passing it as NAFlanget switches
                        ' the web routine to (Pu.bf - c·Pu.tf) / Pu.tf, where c is resource double
                        ' 11; with bf 200 and tf 10 that is 20 - c.
                        flange_class = EC7_Classify_WebClass_Compression(Pu, fy, input.UnitSystem, report, input, Pu.tf, ChrW(&HF097))
                    ElseIf N_EC7 = BinaryResources.GetDouble(8) And If(Mzz_EC7 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                        report.Add_SimpleText(ChrW(&HF097))
                        ' The bending routine applies the same flange-width ratio when Pu.tf is
                        ' greater than resource double 8.
                        flange_class = EC7_Classify_WebClass_Bending(Pu, fy, input.UnitSystem, report, input, Pu.tf, ChrW(&HF097))
                    ElseIf N_EC7 = BinaryResources.GetDouble(8) And Mzz_EC7 = BinaryResources.GetDouble(8) Then
                        report.Add_SimpleText(ChrW(&HF097))
                        flange_class = BinaryResources.GetInt(0)
                    Else
                        Dim ul As BeamLoadFunctions.BeamLoad
                        ' As in the web step, a new BeamLoad holds the adjusted loads for the
                        ' hollow-section combined routine.
                        ul = New BeamLoadFunctions.BeamLoad() : ul.MomentX = My_EC7 : ul.MomentY = Mzz_EC7 : ul.AxialForce = N_EC7
                        report.Add_SimpleText(ChrW(&HF097))
                        flange_class = EC7_Classify_FlangeHSClass_CompressionAndBending(Pu, fy, input.UnitSystem, N_EC7, input, ul, report)
                    End If

                End If
                ' The section class is the larger of the two results; flange_class 2 and web_class
                ' 3 give 3, and that number is then appended to the report text.
                section_class = Math.Max(flange_class, web_class)
                report.Add_SimpleText(ChrW(&HF097) & section_class)
            Else
                ' Pipe route: only section_class is assigned, so web_class and flange_class keep
                ' whatever the caller passed in.
                section_class = EC7_Classify_Pipe(Pu, fy, input.UnitSystem, report, input)
            End If
        End Sub
        ''' <summary>
        ''' Returns a class for a plate in pure compression and writes the derivation to report. A
        ''' reference stress, rescaled for the unit system, gives mysqrt = Sqrt(ref_stress / fy).
        ''' Three limits are fixed multiples of mysqrt, and the plate slenderness is compared
        ''' against them band by band. localString labels every report line, and NAFlanget chooses
        ''' between a web ratio and a flange-outstand ratio.
        ''' </summary>
        Private Function EC7_Classify_WebClass_Compression(ByRef Pu As SteelBeamXml.SteelBeamSection,
                                             ByRef fy As Double,
                                             ByRef system_unit As Integer,
                                             ByRef report As FormulaFormatting.FractionBuilder,
                                             ByRef input As ProjectInfoHelper.ProjectInfo2,
                                             Optional ByVal NAFlanget As Double = 0,
                                             Optional ByVal localString As String = "Web") As Integer
            'system_units
            Dim ref_stress As Double = BinaryResources.GetDouble(1017)
            ' Outside unit system resource int 3, the reference stress is multiplied by
            ' SectionModulus of the MaterialTable entry at resource int 0 divided by that of the
            ' entry indexed by system_unit minus resource int 0.
            If system_unit <> BinaryResources.GetInt(3) Then
                ref_stress *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(system_unit - BinaryResources.GetInt(0)).SectionModulus
            End If
            ' fy must be positive: a zero fy gives a non-finite quotient, and a negative quotient
            ' makes Math.Sqrt return NaN. NaN limits fail every band comparison, so the default
            ' class is returned.
            Dim mysqrt As Double = Math.Sqrt(ref_stress / fy)
            Dim Web_class_limit1 As Double
            Dim Web_class_limit2 As Double
            Dim Web_class_limit3 As Double
            report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve _
                                                            , "" _
                                                            , ChrW(&HF09A) _
                                                            , "" _
                                                            , "" _
                                                            , ChrW(&HF097) _
                                                            , TextDecoder.Decode("", 59712) _
                                                            , "" _
                                                            , CStr(Math.Round(mysqrt, BinaryResources.GetInt(2))) _
                                                            , ChrW(&HF098) _
                                                            , Math.Round(ref_stress, BinaryResources.GetInt(2)) _
                                                            , BinaryResources.GetDouble(8) _
                                                            , BinaryResources.GetDouble(8) _
                                                            , Math.Round(fy, BinaryResources.GetInt(2)) _
                                                            , BinaryResources.GetInt(0))
            ' The limits scale linearly with mysqrt: if mysqrt is 0.9, each limit is 0.9 times its
            ' resource coefficient at index 450, 115 or 651.
            Web_class_limit1 = BinaryResources.GetDouble(450) * mysqrt
            Web_class_limit2 = BinaryResources.GetDouble(115) * mysqrt
            Web_class_limit3 = BinaryResources.GetDouble(651) * mysqrt
            report.Add_TwoParameterMultiply(localString + ChrW(&HF09B),
                                            ChrW(&HF099),
                                            ChrW(&HF097),
                                            "",
                                            GeometryHelpers.ConfigTextTwelve,
                                            "",
                                            CStr(Math.Round(Web_class_limit1, BinaryResources.GetInt(2))),
                                            ChrW(&HF09C))
            report.Add_TwoParameterMultiply(localString + ChrW(&HF09D),
                                            ChrW(&HF09E),
                                            ChrW(&HF09F),
                                            "",
                                            GeometryHelpers.ConfigTextTwelve,
                                            "",
                                            CStr(Math.Round(Web_class_limit2, BinaryResources.GetInt(2))),
                                            ChrW(&HF09C))
            report.Add_TwoParameterMultiply(localString + ChrW(&HF0A0),
                                            ChrW(&HF0A1),
                                            ChrW(&HF0A2),
                                            "",
                                            GeometryHelpers.ConfigTextTwelve,
                                            "",
                                            CStr(Math.Round(Web_class_limit3, BinaryResources.GetInt(2))),
                                            ChrW(&HF09C))

            ' class calculation
            Dim web = Pu.T / Pu.tw
            ' When NAFlanget is above resource double 8, the ratio becomes (Pu.bf - c·NAFlanget) /
            ' NAFlanget, with c as resource double 11; otherwise it stays Pu.T / Pu.tw.
            If NAFlanget > BinaryResources.GetDouble(8) Then
                web = (Pu.bf - BinaryResources.GetDouble(11) * NAFlanget) / NAFlanget
                report.Add_TwoParameterFractionExtended(
                                                          ChrW(&HF0A5) _
                                                        , "" _
                                                        , ChrW(&HF097) _
                                                        , "" _
                                                        , "" _
                                                        , ChrW(&HF09B) _
                                                        , "" _
                                                        , "" _
                                                        , CStr(Math.Round(web, BinaryResources.GetInt(2))) _
                                                        , ChrW(&HF09C) _
                                                        , Math.Round(Pu.T, input.Alignment) _
                                                        , BinaryResources.GetDouble(9) _
                                                        , BinaryResources.GetDouble(9) _
                                                        , Math.Round(Pu.tw, input.Alignment))
            Else
                report.Add_TwoParameterFractionExtended(
                                                          ChrW(&HF0A3) _
                                                        , "" _
                                                        , ChrW(&HF097) _
                                                        , "" _
                                                        , "" _
                                                        , ChrW(&HF09B) _
                                                        , ChrW(&HF09A) _
                                                        , "" _
                                                        , CStr(Math.Round(web, BinaryResources.GetInt(2))) _
                                                        , ChrW(&HF09C) _
                                                        , Math.Round(Pu.T, input.Alignment) _
                                                        , BinaryResources.GetDouble(9) _
                                                        , BinaryResources.GetDouble(9) _
                                                        , Math.Round(Pu.tw, input.Alignment))


            End If




            ' The class starts at resource int 0 and stays there when the ratio is not above
            ' Web_class_limit1 or falls in none of the bands.
            Dim classweb As Integer = BinaryResources.GetInt(0)
            ' Bands are tested in order. Above limit1 and not above limit2 gives resource int 3,
            ' above limit2 and not above limit3 gives resource int 2, and above limit3 gives
            ' resource int 15. With limits 25, 35 and 40, a ratio of 30 lands in the first band.
            If web > Web_class_limit1 And If(Not (web <= Web_class_limit2), 1, 0) = BinaryResources.GetInt(1) Then
                classweb = BinaryResources.GetInt(3)
                ' The array's upper bound is resource int 16 minus one, and only five slots are
                ' filled; String.Concat joins them in index order, not assignment order, and
                ' treats the unset Nothing slots as empty.
                Dim parts(BinaryResources.GetInt(16) - 1) As String
                parts(BinaryResources.GetInt(1)) = ChrW(&HF0A6)
                parts(BinaryResources.GetInt(0)) = localString
                parts(BinaryResources.GetInt(3)) = ChrW(&HF0A7)
                parts(BinaryResources.GetInt(2)) = localString
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62663)
                report.Add_SimpleText(String.Concat(parts))
            ElseIf web > Web_class_limit2 And If(Not (web <= Web_class_limit3), 1, 0) = BinaryResources.GetInt(1) Then
                classweb = BinaryResources.GetInt(2)
                Dim parts(BinaryResources.GetInt(16) - 1) As String
                parts(BinaryResources.GetInt(1)) = ChrW(&HF0A8)
                parts(BinaryResources.GetInt(0)) = localString
                parts(BinaryResources.GetInt(3)) = ChrW(&HF0A9)
                parts(BinaryResources.GetInt(2)) = localString
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58164)
                report.Add_SimpleText(String.Concat(parts))
            ElseIf web > Web_class_limit3 Then
                classweb = BinaryResources.GetInt(15)
                Dim parts(BinaryResources.GetInt(16) - 1) As String
                parts(BinaryResources.GetInt(1)) = ChrW(&HF0AA)
                parts(BinaryResources.GetInt(0)) = localString
                parts(BinaryResources.GetInt(3)) = ChrW(&HF0AB)
                parts(BinaryResources.GetInt(2)) = localString
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57995)
                report.Add_SimpleText(String.Concat(parts))
            Else
                Dim parts(BinaryResources.GetInt(16) - 1) As String
                parts(BinaryResources.GetInt(1)) = ChrW(&HF0AC)
                parts(BinaryResources.GetInt(0)) = localString
                parts(BinaryResources.GetInt(3)) = ChrW(&HF0AD)
                parts(BinaryResources.GetInt(2)) = localString
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62608)
                report.Add_SimpleText(String.Concat(parts))

            End If
            Return classweb
        End Function



#End Region

    End Class


End Module
