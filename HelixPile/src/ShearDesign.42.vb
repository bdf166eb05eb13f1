' Works out slab edge reinforcement spacing, a minimum slab thickness check and a slab shear
' capacity, and writes each step of the working into the FractionBuilder passed in. The edge
' routine uses Orient to pick one of two pairs of edges. For each edge it gets a value from
' As_req_slab and, only when that value is above a threshold, gets a permitted spacing from
' Return_Smax_slab_Place, rounds it down to a multiple of nom, stores it on the section and
' reports it. The thickness check divides the longer span by a constant and compares the section
' height with the result. The shear routine passes the result of ACI_318_2011_Shear_stress_vc to
' ACI_Return_PHI_Vc, so report lines appear in the order the values are computed.
Partial Module ShearDesign
    Partial Public Class ShearCalculator




        Public Sub ACI_Calculate_Reinf_For_edges(ByRef FemNode As SlabReinforcement.RcSlab, ByRef Orient As Integer, ByRef myFc As Double, ByRef My_unit As String, ByRef Unt As ProjectInfoHelper.ProjectInfo2, ByRef FileReference As ConcreteCodeDefaults.ConcreteCode, ByRef MyPattern As FormulaFormatting.FractionBuilder, ByRef Acc As Double, ByRef nom As Double, ByRef reports() As MaterialRoutines.Material)
            ' Each edge handled in a branch uses its own slot in Smax_calc and Slice, and Slice
            ' elements are passed ByRef so the called routines can fill them. Only the slots at
            ' GetInt(1) and GetInt(0) are used, one per edge.
            Dim Smax_calc(BinaryResources.GetInt(3) - 1) As Double
            Dim Smax_perm As Double
            Dim Slice(BinaryResources.GetInt(3) - 1) As Double

            ' An Orient that differs from DefaultMode and also from GetInt(0) matches neither
            ' branch, so no edge is computed, nothing is stored and nothing is reported.
            If Orient <> DefaultMode Then
                If Orient = BinaryResources.GetInt(0) Then
                    ' My_unit is ByRef and keeps growing. The second edge's suffix is added after
                    ' the first edge's, and the caller sees the combined string.
                    My_unit = My_unit & TextDecoder.Decode("", 58631)
                    MyPattern.Formulas.Add(TextDecoder.Decode("", 63286) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2920)) & TextDecoder.Decode("", 58291))
                    MyPattern.Formulas.Add(TextDecoder.Decode("", 63387))

                    'On the edge with positive Moment
                    Smax_calc(BinaryResources.GetInt(1)) = As_req_slab(FemNode, BinaryResources.GetInt(3), FemNode.MomentY(BinaryResources.GetInt(3)), myFc, My_unit, BinaryResources.GetInt(0) <> 0, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(1)), reports)
                    ' Only a Smax_calc above the threshold leads to a spacing. Otherwise a single
                    ' text line is reported and the section's LayerAreaX keeps whatever value it
                    ' had before.
                    If Smax_calc(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        Smax_perm = _
                            Return_Smax_slab_Place(FemNode, BinaryResources.GetInt(3), FemNode.Sections(BinaryResources.GetInt(3)).BottomRebars(BinaryResources.GetInt(1)), FemNode.MomentY(BinaryResources.GetInt(3)), myFc,
                                                   Smax_calc(BinaryResources.GetInt(1)), My_unit, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(1)), reports)
                        ' Int drops the fraction, so for positive values the stored spacing is
                        ' never more than the permitted one. For example, Smax_perm 0.237 with nom
                        ' 0.05 gives Int(4.74) = 4, so 0.20 is stored. nom must be nonzero for the
                        ' division to give a usable result.
                        FemNode.Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) = Int(Smax_perm / nom) * nom
                        ' The report takes the rounded value just stored, not Smax_perm, so the
                        ' reported spacing and the stored spacing always agree.
                        XML_report_AddSpacedReinforcement(TextDecoder.Decode("", 62487), FemNode.Sections(BinaryResources.GetInt(3)).BottomRebars(BinaryResources.GetInt(1)),
                                                          FemNode.Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)), MyPattern, Unt)
                    Else
                        MyPattern.Add_SimpleText(TextDecoder.Decode("", 61352))
                    End If
                    My_unit = My_unit & TextDecoder.Decode("", 59675)
                    MyPattern.Formulas.Add(TextDecoder.Decode("", 63286) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2922)) & TextDecoder.Decode("", 58291))
                    MyPattern.Formulas.Add(TextDecoder.Decode("", 63387))

                    'On the edge with Negative Moment
                    Smax_calc(BinaryResources.GetInt(0)) = As_req_slab(FemNode, BinaryResources.GetInt(0), FemNode.MomentY(BinaryResources.GetInt(1)), myFc, My_unit, BinaryResources.GetInt(0) <> 0, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(0)), reports)
                    ' Second edge of this orientation, following the same steps. It uses section
                    ' GetInt(0) and MomentY(GetInt(1)), and the same section index goes to all
                    ' three calls, so the stored spacing belongs to the section whose moment was
                    ' checked.
                    If Smax_calc(BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then
                        Smax_perm = _
                            Return_Smax_slab_Place(FemNode, BinaryResources.GetInt(0), FemNode.Sections(BinaryResources.GetInt(0)).BottomRebars(BinaryResources.GetInt(1)), FemNode.MomentY(BinaryResources.GetInt(1)), myFc, Smax_calc(BinaryResources.GetInt(0)),
                                                   My_unit, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(0)), reports)
                        FemNode.Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) = Int(Smax_perm / nom) * nom
                        XML_report_AddSpacedReinforcement(TextDecoder.Decode("", 63702), FemNode.Sections(BinaryResources.GetInt(0)).BottomRebars(BinaryResources.GetInt(1)),
                                                          FemNode.Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)), MyPattern, Unt)
                    Else
                        MyPattern.Add_SimpleText(TextDecoder.Decode("", 58049))
                    End If
                End If

            Else
                ' Other orientation, using MomentX with sections GetInt(2) and IndexFifteen. The
                ' edge order here is reversed compared with the first branch, which changes the
                ' order in which suffixes are added to My_unit.
                My_unit = My_unit & TextDecoder.Decode("", 63545)
                MyPattern.Formulas.Add(TextDecoder.Decode("", 63286) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2924)) & TextDecoder.Decode("", 58291))
                MyPattern.Formulas.Add(TextDecoder.Decode("", 63387))

                'On the edge with Negative Moment
                Smax_calc(BinaryResources.GetInt(1)) = As_req_slab(FemNode, BinaryResources.GetInt(2), FemNode.MomentX(BinaryResources.GetInt(1)), myFc, My_unit, BinaryResources.GetInt(0) <> 0, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(1)), reports)
                ' Same threshold rule as the other edges. When the value is not above it, the
                ' section at GetInt(2) is left unchanged.
                If Smax_calc(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                    Smax_perm = Return_Smax_slab_Place(FemNode, BinaryResources.GetInt(2), FemNode.Sections(BinaryResources.GetInt(2)).BottomRebars(BinaryResources.GetInt(1)), FemNode.MomentX(BinaryResources.GetInt(1)), myFc, Smax_calc(BinaryResources.GetInt(1)), My_unit, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(1)), reports)
                    FemNode.Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)) = Int(Smax_perm / nom) * nom
                    XML_report_AddSpacedReinforcement(TextDecoder.Decode("", 58691), FemNode.Sections(BinaryResources.GetInt(2)).BottomRebars(BinaryResources.GetInt(1)), FemNode.Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)), MyPattern, Unt)
                Else
                    MyPattern.Add_SimpleText(TextDecoder.Decode("", 60331))
                End If

                My_unit = My_unit & TextDecoder.Decode("", 60169)
                MyPattern.Formulas.Add(TextDecoder.Decode("", 63286) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2926)) & TextDecoder.Decode("", 58291))
                MyPattern.Formulas.Add(TextDecoder.Decode("", 63387))

                'On the edge with Positive Moment
                Smax_calc(BinaryResources.GetInt(0)) = As_req_slab(FemNode, BinaryResources.GetInt(IndexFifteen), FemNode.MomentX(BinaryResources.GetInt(3)), myFc, My_unit, BinaryResources.GetInt(0) <> 0, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(0)), reports)
                ' Last edge; its Smax_calc slot GetInt(0) is the same slot the negative-moment
                ' edge uses in the other branch.
                If Smax_calc(BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then
                    Smax_perm = _
                        Return_Smax_slab_Place(FemNode, BinaryResources.GetInt(IndexFifteen), FemNode.Sections(BinaryResources.GetInt(IndexFifteen)).BottomRebars(BinaryResources.GetInt(1)), FemNode.MomentX(BinaryResources.GetInt(3)), myFc, Smax_calc(BinaryResources.GetInt(0)),
                                               My_unit, Unt, FileReference, MyPattern, Slice(BinaryResources.GetInt(0)), reports)
                    ' Same round-down-to-nom rule as the other edges, applied to the section at
                    ' IndexFifteen.
                    FemNode.Sections(BinaryResources.GetInt(IndexFifteen)).LayerAreaX(BinaryResources.GetInt(1)) = Int(Smax_perm / nom) * nom
                    XML_report_AddSpacedReinforcement(TextDecoder.Decode("", 60759), FemNode.Sections(BinaryResources.GetInt(IndexFifteen)).BottomRebars(BinaryResources.GetInt(1)),
                                                      FemNode.Sections(BinaryResources.GetInt(IndexFifteen)).LayerAreaX(BinaryResources.GetInt(1)), MyPattern, Unt)
                Else
                    MyPattern.Add_SimpleText(TextDecoder.Decode("", 60970))
                End If

            End If


        End Sub

        ''' <summary>
        ''' Returns the computed thickness limit whether or not the section passes. The pass or fail
        ''' result exists only as report text, so a caller that needs it must compare the height
        ''' with the returned value itself.
        ''' </summary>
        Public Function ACI_Slab_MinSlabThickness(ByRef Panel As SlabReinforcement.RcSlab, ByRef unt As ProjectInfoHelper.ProjectInfo2, ByRef MyPattern As FormulaFormatting.FractionBuilder) As Double
            Dim SpanRef As Double
            Dim UnitRef As String
            Dim Temp As Double
            Dim Cover As Double

            ' The longer side governs. For example, LengthX 5 and LengthY 7 give SpanRef 7.
            SpanRef = Math.Max(Panel.LengthX, Panel.LengthY)
            MyPattern.Add_SimpleText(TextDecoder.Decode("", 61783))
            MyPattern.Add_SimpleEqual(TextDecoder.Decode("", 57472), TextDecoder.Decode("", 59405), CStr(Math.Round(SpanRef, BinaryResources.GetInt(2))), unt.Panel)
            Temp = BinaryResources.GetDouble(97)
            UnitRef = TextDecoder.Decode("", 62679)
            ' Cover holds the thickness limit that the height is compared with below. Multiplying
            ' by unt.Scale puts it in the same units as Section.Height.
            Cover = SpanRef / Temp * unt.Scale
            MyPattern.Add_TwoParameterFractionExtended(UnitRef & TextDecoder.Decode("", 62054), TextDecoder.Decode("", 63399), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 59405), "", Temp, "", "", CStr(Math.Round(Cover, unt.Alignment)), unt.Finish & TextDecoder.Decode("", 60211))
            ' The comparison is strict, so a height exactly equal to the limit takes the second
            ' branch. Only the section at GetInt(1) is checked.
            If Panel.Sections(BinaryResources.GetInt(1)).Height < Cover Then
                MyPattern.Add_SimpleEqual(TextDecoder.Decode("", 57985), TextDecoder.Decode("", 59957), CStr(Math.Round(Panel.Sections(BinaryResources.GetInt(1)).Height, unt.Alignment)), unt.Finish & TextDecoder.Decode("", 58726))
            Else
                MyPattern.Add_SimpleEqual(TextDecoder.Decode("", 57985), TextDecoder.Decode("", 59957), CStr(Math.Round(Panel.Sections(BinaryResources.GetInt(1)).Height, unt.Alignment)), unt.Finish & TextDecoder.Decode("", 58119))
            End If
            MyPattern.Add_SimpleText(TextDecoder.Decode("", 58342))
            ' The value is returned unrounded; only the reported figure is rounded to
            ' unt.Alignment.
            Return Cover
        End Function

        ''' <summary>
        ''' vc has to be computed before PHI_VC because ACI_Return_PHI_Vc takes it as input along
        ''' with the scaled span and My_file_refs.AllowShear.
        ''' </summary>
        Public Function ACI_Slab_ShearCap(ByRef Panel As SlabReinforcement.Slab, ByRef My_file_refs As ConcreteCodeDefaults.ConcreteCode, ByRef cut_true_false As Boolean, ByRef unt As ProjectInfoHelper.ProjectInfo2, ByRef MyPattern As FormulaFormatting.FractionBuilder) As Double
            Dim vc As Double
            Dim SpanRef As Double, PHI_VC As Double
            MyPattern.Add_SimpleText(TextDecoder.Decode("", 60306))
            ' The shorter offset governs. For example, OffsetX 0.2 and OffsetY 0.25 with Scale
            ' 1000 give SpanRef 200.
            SpanRef = unt.Scale * Math.Min(Panel.OffsetX, Panel.OffsetY)

            vc = ACI_318_2011_Shear_stress_vc(Panel.ConcreteStrength, MyPattern, unt)
            PHI_VC = ACI_Return_PHI_Vc(SpanRef, My_file_refs.AllowShear, vc, MyPattern, unt)
            ' Rounding to unt.Style affects only the reported text; the caller receives the
            ' full-precision PHI_VC.
            MyPattern.Add_SimpleEqual(TextDecoder.Decode("", 58679), TextDecoder.Decode("", 61011), CStr(Math.Round(PHI_VC, unt.Style)), unt.Material & TextDecoder.Decode("", 58108) & unt.Panel)
            Return PHI_VC
        End Function

    End Class

End Module
