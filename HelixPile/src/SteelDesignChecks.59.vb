Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Provides the slenderness, section-class, effective-modulus, combined-utilisation and
        ''' slenderness-limit routines used by the member check. The two slenderness functions turn
        ''' a width-to-thickness ratio into a value scaled by yield stress, with a base adjusted for
        ''' the unit system. AS4100_Check_Slenderness_Is_Compact compares those values with lower
        ''' and upper limits and picks the governing element; its outputs feed
        ''' AS4100_Return_Used_Section_Modulus, which chooses a modulus formula according to where
        ''' the slenderness falls. Check_SteelBeam_AS4100 adds three demand-to-capacity ratios.
        ''' Every routine also writes its working into the FractionBuilder it receives.
        ''' </summary>
        Public Function AS4100_Slenderness_Lamda_Pipe(ByRef Width As Double, ByRef Thickness As Double, ByRef Fy As Double, ByRef Unit_Metric As ProjectInfoHelper.ProjectInfo2, ByRef Par As FormulaFormatting.FractionBuilder) As Double
            Dim AS4100_Slenderness_Lamda_base As Double = BinaryResources.GetDouble(619)
            Par.Add_SimpleText(TextDecoder.Decode("", 57883))
            ' For any unit system other than the reference one, the base is rescaled by the ratio
            ' of two MaterialTable entries, so the result does not depend on the units Fy is given
            ' in.
            If Unit_Metric.UnitSystem <> BinaryResources.GetInt(3) Then
                AS4100_Slenderness_Lamda_base *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Unit_Metric.UnitSystem - BinaryResources.GetInt(0)).d
            End If
            ' Unlike the plate version, the Fy term here is not square-rooted. For example,
            ' Width/Thickness = 40 and Fy/base = 1.4 give 56. A zero Thickness gives Infinity or
            ' NaN under Double division.
            Dim AS4100_Slenderness_Lamda_value As Double = Width / Thickness * (Fy / AS4100_Slenderness_Lamda_base)
            Par.Add_FractionTwoByTwo(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59238), TextDecoder.Decode("", 61718), TextDecoder.Decode("", 63674), "", TextDecoder.Decode("", 58903), TextDecoder.Decode("", 62504), "", TextDecoder.Decode("", 59640), "", "", TextDecoder.Decode("", 59903), "", "", CStr(Math.Round(AS4100_Slenderness_Lamda_value, BinaryResources.GetInt(2))), "")
            Return AS4100_Slenderness_Lamda_value
        End Function
        ''' <summary>
        ''' Computes plate slenderness as width over thickness times the square root of Fy over the
        ''' unit-adjusted base. IsFlat only selects which heading text is written.
        ''' </summary>
        Public Function AS4100_Slenderness_Lamda(ByRef Width As Double, ByRef Thickness As Double, ByRef Fy As Double, ByRef Unit_Metric As ProjectInfoHelper.ProjectInfo2, ByRef Par As FormulaFormatting.FractionBuilder, ByRef IsFlat As Boolean) As Double
            Dim AS4100_Slenderness_Lamda_base As Double = BinaryResources.GetDouble(619)
            If IsFlat Then
                Par.Add_SimpleText(TextDecoder.Decode("", 58630))
            Else
                Par.Add_SimpleText(TextDecoder.Decode("", 63515))
            End If
            If Unit_Metric.UnitSystem <> BinaryResources.GetInt(3) Then
                AS4100_Slenderness_Lamda_base *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Unit_Metric.UnitSystem - BinaryResources.GetInt(0)).d
            End If
            ' For example, Width/Thickness = 10 and Fy/base = 1.44 give 10 × 1.2 = 12. The
            ' unrounded value is returned, and only the report shows it rounded.
            Dim AS4100_Slenderness_Lamda_value As Double = Width / Thickness * Math.Sqrt(Fy / AS4100_Slenderness_Lamda_base)
            Par.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63250), TextDecoder.Decode("", 58235), "", "", TextDecoder.Decode("", 61691), TextDecoder.Decode("", 58606), TextDecoder.Decode("", 58592), "", CStr(Math.Round(AS4100_Slenderness_Lamda_value, BinaryResources.GetInt(2))), "", BinaryResources.GetInt(0))
            Return AS4100_Slenderness_Lamda_value
        End Function
        ''' <summary>
        ''' Adds three ratios: N_Comp_N over N_Capacity, and Vy_N and Vz_N each over a resource
        ''' factor times the matching Shear_Area argument. The member check passes the axial force,
        ''' the two bending demands and the three capacities into these slots. The rounded sum is
        ''' reported and the raw sum is returned.
        ''' </summary>
        Public Function Check_SteelBeam_AS4100(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef CheckData As SteelBeamXml.BeamCheckData, ByRef Steel_Member As SteelCodes.SteelCode, ByVal N_Comp_N As Double, ByVal Vy_N As Double, ByVal Vz_N As Double, ByRef N_Capacity As Double, ByRef Shear_Area_Y As Double, ByRef Shear_Area_Z As Double, ByRef Par As FormulaFormatting.FractionBuilder) As Double
            Par.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59525), TextDecoder.Decode("", 57794), TextDecoder.Decode("", 63557))
            Math.Abs(N_Comp_N / Section.A)
            'axial
            Dim Check_For_N_Comp As Double = BinaryResources.GetDouble(8)
            Try
                Check_For_N_Comp = N_Comp_N / N_Capacity
            Catch : End Try
            Dim Check_For_Buckling_Y As Double = BinaryResources.GetDouble(8)
            Try
                Check_For_Buckling_Y = Vy_N / (BinaryResources.GetDouble(247) * Shear_Area_Y)
            Catch : End Try
            Dim Check_For_Buckling_Z As Double = BinaryResources.GetDouble(8)
            Try
                Check_For_Buckling_Z = Vz_N / (BinaryResources.GetDouble(247) * Shear_Area_Z)
            Catch : End Try
            ' For example, 100/400 = 0.25, 50/100 = 0.5 and 10/50 = 0.2 add up to 0.95, which is
            ' returned unrounded.
            Dim Check_Combined As Double = Check_For_N_Comp + Check_For_Buckling_Y + Check_For_Buckling_Z
            Dim Min_Rectengual_Shapes As String()
            Dim Szeq As String()
            Dim SyCheck As String()
            Dim SzCheck As String()
            Dim SReplaceZero As String()
            Dim SHint As String()
            Dim Shint2 As String()
            Dim SArgument As String()
            Dim SAnswers As String()
            ' Min_Rectengual_Shapes holds one formatted term per ratio. The part arrays passed to
            ' Return_FractionGeneric are created again before each term, so text from one term
            ' never leaks into the next.
            Min_Rectengual_Shapes = New String(BinaryResources.GetInt(2) - 1) {}
            SReplaceZero = New String(BinaryResources.GetInt(0) - 1) {}
            SyCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SArgument = New String(BinaryResources.GetInt(0) - 1) {}
            Szeq = New String(BinaryResources.GetInt(0) - 1) {}
            SHint = New String(BinaryResources.GetInt(0) - 1) {}
            SzCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SAnswers = New String(BinaryResources.GetInt(0) - 1) {}
            Shint2 = New String(BinaryResources.GetInt(0) - 1) {}
            SReplaceZero(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59916)
            SyCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60139)
            SHint(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59916)
            SzCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62972)
            ' The first slot holds the axial ratio. The next two hold the bending ratios and share
            ' the same prefix and hint text, differing only in their numerator and denominator
            ' labels.
            Min_Rectengual_Shapes(BinaryResources.GetInt(1)) = Par.Return_FractionGeneric("", "", Szeq, SReplaceZero, SyCheck, SArgument, Shint2, SHint, SzCheck, SAnswers)
            SReplaceZero = New String(BinaryResources.GetInt(0) - 1) {}
            SyCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SArgument = New String(BinaryResources.GetInt(0) - 1) {}
            Szeq = New String(BinaryResources.GetInt(0) - 1) {}
            SHint = New String(BinaryResources.GetInt(0) - 1) {}
            SzCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SAnswers = New String(BinaryResources.GetInt(0) - 1) {}
            Shint2 = New String(BinaryResources.GetInt(0) - 1) {}
            SReplaceZero(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59265)
            SyCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60804)
            SHint(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58110)
            SzCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59210)
            Min_Rectengual_Shapes(BinaryResources.GetInt(0)) = Par.Return_FractionGeneric(TextDecoder.Decode("", 57714), "", Szeq, SReplaceZero, SyCheck, SArgument, Shint2, SHint, SzCheck, SAnswers)
            SReplaceZero = New String(BinaryResources.GetInt(0) - 1) {}
            SyCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SArgument = New String(BinaryResources.GetInt(0) - 1) {}
            Szeq = New String(BinaryResources.GetInt(0) - 1) {}
            SHint = New String(BinaryResources.GetInt(0) - 1) {}
            SzCheck = New String(BinaryResources.GetInt(0) - 1) {}
            SAnswers = New String(BinaryResources.GetInt(0) - 1) {}
            Shint2 = New String(BinaryResources.GetInt(0) - 1) {}
            SReplaceZero(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59265)
            SyCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61576)
            SHint(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58110)
            SzCheck(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63281)
            Min_Rectengual_Shapes(BinaryResources.GetInt(3)) = Par.Return_FractionGeneric(TextDecoder.Decode("", 57714), "", Szeq, SReplaceZero, SyCheck, SArgument, Shint2, SHint, SzCheck, SAnswers)
            ' All three terms are written as one equation ending in the combined value rounded to
            ' a resource-defined number of places.
            Par.Add_GenericEquations(TextDecoder.Decode("", 63024), TextDecoder.Decode("", 62884), Min_Rectengual_Shapes, CStr(Math.Round(Check_Combined, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62733))
            Return Check_Combined
        End Function
        ''' <summary>
        ''' Classifies the section by comparing the slenderness of its governing element with a
        ''' lower and an upper limit, and writes that element's slenderness and limits to
        ''' Lamda_Used, Lamda_Lim_L and Lamda_Lim_U. Any section type not matched by either branch
        ''' leaves these locals at zero, so 0 &lt;= 0 puts it in the lowest class.
        ''' </summary>
        Public Function AS4100_Check_Slenderness_Is_Compact(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Fy As Double, ByRef Lamda_Used As Double, ByRef Lamda_Lim_L As Double, ByRef Lamda_Lim_U As Double, ByRef Section_ClassYY As Integer, ByRef Section_ClassZZ As Integer, ByRef Section_ClassBoth As Integer, ByRef Section_ClassAxial As Integer, ByRef Unit_Metric As ProjectInfoHelper.ProjectInfo2, ByRef Par As FormulaFormatting.FractionBuilder) As Integer
            Dim AS4100_Fy_bf_tf_Flat_lamda_lim_Class_L As Double
            Dim AS4100_Fy_bf_tf_Flat_lamda_lim_Class_U As Double
            Dim AS4100_Fz_bf_tf_Flat_lamda_lim_Class_L As Double
            Dim AS4100_Fz_bf_tf_Flat_lamda_lim_Class_U As Double
            Dim Flange_Slenderness_Lamda_Both As Double
            Dim Flange_Slenderness_Lamda_Both_L As Double
            Dim Flange_Slenderness_Lamda_Both_U As Double
            Dim AS4100_Slenderness_Lamda_ex As Double
            Dim AS4100_Slenderness_Lamda_ey As Double
            Dim tf As Double
            Dim tw As Double
            Dim hw_YY As Double
            Dim bf As Double
            Dim D_i As Double
            Dim t_i As Double
            ' For these section types, both the element measured with bf and tf and the element
            ' measured with hw_YY and tw are checked. The two limits calls use identical
            ' arguments.
            If Section.Type = BinaryResources.GetInt(1) Or Section.Type = BinaryResources.GetInt(2) Or Section.Type = BinaryResources.GetInt(3) Or Section.IsCustom Or Section.Type = BinaryResources.GetInt(21) Then
                tf = Section.tf
                tw = Section.tw
                bf = Section.bf
                ' The depth used for the second element is Section.D minus a resource multiple of
                ' tf.
                hw_YY = Section.D - BinaryResources.GetDouble(11) * tf
                AS4100_Slenderness_Lamda_ex = AS4100_Slenderness_Lamda(bf, tf, Fy, Unit_Metric, Par, BinaryResources.GetInt(0) <> 0)
                AS_Slenderness_Limits_Flat_Both_Edges_Sup_Uniform_Comp(Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, AS4100_Fy_bf_tf_Flat_lamda_lim_Class_L, AS4100_Fz_bf_tf_Flat_lamda_lim_Class_L)
                Dim Lamda_ex_limL As Double = AS4100_Slenderness_Lamda_ex / AS4100_Fz_bf_tf_Flat_lamda_lim_Class_L
                ' At or below the lower limit gives one class, and above the upper limit gives
                ' another. Anything above the lower limit and up to the upper limit inclusive
                ' falls to the Else class. `And` evaluates both sides, which does not matter here.
                If AS4100_Slenderness_Lamda_ex <= AS4100_Fy_bf_tf_Flat_lamda_lim_Class_L Then
                    Section_ClassBoth = BinaryResources.GetInt(1)
                ElseIf AS4100_Fy_bf_tf_Flat_lamda_lim_Class_L < AS4100_Slenderness_Lamda_ex And If(Not (AS4100_Slenderness_Lamda_ex <= AS4100_Fz_bf_tf_Flat_lamda_lim_Class_L), 1, 0) = BinaryResources.GetInt(1) Then
                    Section_ClassBoth = BinaryResources.GetInt(0)
                Else
                    Section_ClassBoth = BinaryResources.GetInt(3)
                End If
                AS4100_Slenderness_Lamda_ey = AS4100_Slenderness_Lamda(hw_YY, tw, Fy, Unit_Metric, Par, BinaryResources.GetInt(1) <> 0)
                AS_Slenderness_Limits_Flat_Both_Edges_Sup_Uniform_Comp(Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, AS4100_Fy_bf_tf_Flat_lamda_lim_Class_U, AS4100_Fz_bf_tf_Flat_lamda_lim_Class_U)
                Dim Lamda_ey_limU As Double = AS4100_Slenderness_Lamda_ey / AS4100_Fz_bf_tf_Flat_lamda_lim_Class_U
                If AS4100_Slenderness_Lamda_ey <= AS4100_Fy_bf_tf_Flat_lamda_lim_Class_U Then
                    Section_ClassYY = BinaryResources.GetInt(1)
                ElseIf AS4100_Fy_bf_tf_Flat_lamda_lim_Class_U < AS4100_Slenderness_Lamda_ey And If(Not (AS4100_Slenderness_Lamda_ey <= AS4100_Fz_bf_tf_Flat_lamda_lim_Class_U), 1, 0) = BinaryResources.GetInt(1) Then
                    Section_ClassYY = BinaryResources.GetInt(0)
                Else
                    Section_ClassYY = BinaryResources.GetInt(3)
                End If
                ' The element with the larger slenderness-to-upper-limit ratio governs. For
                ' example, 0.6 against 0.8 picks the second element, and a tie also picks it.
                If Lamda_ex_limL > Lamda_ey_limU Then
                    Flange_Slenderness_Lamda_Both_L = AS4100_Fy_bf_tf_Flat_lamda_lim_Class_L
                    Flange_Slenderness_Lamda_Both_U = AS4100_Fz_bf_tf_Flat_lamda_lim_Class_L
                    Flange_Slenderness_Lamda_Both = AS4100_Slenderness_Lamda_ex
                Else
                    Flange_Slenderness_Lamda_Both_L = AS4100_Fy_bf_tf_Flat_lamda_lim_Class_U
                    Flange_Slenderness_Lamda_Both_U = AS4100_Fz_bf_tf_Flat_lamda_lim_Class_U
                    Flange_Slenderness_Lamda_Both = AS4100_Slenderness_Lamda_ey
                End If
            End If
            ' For this type, Section.D and Section.tP go through the linear pipe slenderness and
            ' the circular-section limits instead.
            If Section.Type = BinaryResources.GetInt(0) Then
                D_i = Section.D
                t_i = Section.tP
                Flange_Slenderness_Lamda_Both = AS4100_Slenderness_Lamda_Pipe(D_i, t_i, Fy, Unit_Metric, Par)
                AS_Slenderness_Limits_Circular_Hollow_Sections(Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Flange_Slenderness_Lamda_Both_L, Flange_Slenderness_Lamda_Both_U)
            End If
            ' This block always runs and sets all four class outputs from the governing element,
            ' replacing the per-element classes set above. That is why all four outputs end up
            ' equal.
            If Flange_Slenderness_Lamda_Both <= Flange_Slenderness_Lamda_Both_L Then
                Section_ClassYY = BinaryResources.GetInt(1)
                Section_ClassBoth = BinaryResources.GetInt(1)
                Section_ClassZZ = BinaryResources.GetInt(1)
                Section_ClassAxial = BinaryResources.GetInt(1)
            ElseIf Flange_Slenderness_Lamda_Both_L < Flange_Slenderness_Lamda_Both And If(Not (Flange_Slenderness_Lamda_Both <= Flange_Slenderness_Lamda_Both_U), 1, 0) = BinaryResources.GetInt(1) Then
                Section_ClassYY = BinaryResources.GetInt(0)
                Section_ClassBoth = BinaryResources.GetInt(0)
                Section_ClassZZ = BinaryResources.GetInt(0)
                Section_ClassAxial = BinaryResources.GetInt(0)
            Else
                Section_ClassYY = BinaryResources.GetInt(3)
                Section_ClassBoth = BinaryResources.GetInt(3)
                Section_ClassZZ = BinaryResources.GetInt(3)
                Section_ClassAxial = BinaryResources.GetInt(3)
            End If
            Lamda_Used = Flange_Slenderness_Lamda_Both
            Lamda_Lim_L = Flange_Slenderness_Lamda_Both_L
            Lamda_Lim_U = Flange_Slenderness_Lamda_Both_U
            ' Because all four outputs are equal after the final block, the maximum is just that
            ' common class.
            Return Math.Max(Section_ClassBoth, Section_ClassYY)
        End Function
        ''' <summary>
        ''' Chooses the effective modulus from where Lamda_s sits relative to Lamda_sp and Lamda_sy.
        ''' The first two cases use the capped value min(S, factor × Z). The remaining cases scale Z
        ''' by Lamda_sy over Lamda_s in one of three shapes. Cond_16_5 is appended to every label so
        ''' the same routine can report either axis.
        ''' </summary>
        Public Function AS4100_Return_Used_Section_Modulus(ByRef Z As Double, ByRef S As Double, ByRef Lamda_s As Double, ByRef Lamda_sp As Double, ByRef Lamda_sy As Double, ByRef IsCircular As Boolean, ByRef IsSlenderFlat As Boolean, ByRef Par As FormulaFormatting.FractionBuilder, ByRef Cond_16_5 As String) As Double
            Dim Sxx_Real_244 As Double
            Dim Sxx_375 As Double
            Dim Sxx_value_246 As Double
            Dim L_uo As Double
            Dim L_against_torsion As Double
            Par.Add_SimpleText(TextDecoder.Decode("", 59726))
            ' At or below the lower limit, the result is the smaller of S and a resource multiple
            ' of Z.
            If Lamda_s <= Lamda_sp Then
                Sxx_375 = BinaryResources.GetDouble(83) * Z
                Par.Add_TwoParameterMultiply(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58135), TextDecoder.Decode("", 57996), "", TextDecoder.Decode("", 59225), Cond_16_5, CStr(Math.Round(Sxx_375, BinaryResources.GetInt(17))), "")
                Sxx_Real_244 = Math.Min(S, Sxx_375)
                ' Only a few indices of the part array are filled. String.Concat treats the empty
                ' slots as empty strings, so the slot order sets the order of the text.
                Dim Text_Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                Text_Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59883)
                Text_Parts(BinaryResources.GetInt(0)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57849)
                Text_Parts(BinaryResources.GetInt(2)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63254)
                Text_Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16)))
                Par.Add_SimpleText(String.Concat(Text_Parts))
            ElseIf Lamda_s > Lamda_sp And If(Not (Lamda_s <= Lamda_sy), 1, 0) = BinaryResources.GetInt(1) Then
                Sxx_375 = BinaryResources.GetDouble(83) * Z
                Sxx_value_246 = Math.Min(S, Sxx_375)
                Par.Add_TwoParameterMultiply(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58135), TextDecoder.Decode("", 57996), "", TextDecoder.Decode("", 59225), Cond_16_5, CStr(Math.Round(Sxx_375, BinaryResources.GetInt(17))), "")
                Dim Text_Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                Text_Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62200)
                Text_Parts(BinaryResources.GetInt(0)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57849)
                Text_Parts(BinaryResources.GetInt(2)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63254)
                Text_Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Sxx_value_246, BinaryResources.GetInt(16)))
                Par.Add_SimpleText(String.Concat(Text_Parts))
                ' For example, Z = 100, a capped value of 150, Lamda_sp = 10, Lamda_sy = 20 and
                ' Lamda_s = 25 give 100 + (-5/10) × 50 = 75.
                Sxx_Real_244 = Z + (Lamda_sy - Lamda_s) / (Lamda_sy - Lamda_sp) * (Sxx_value_246 - Z)
                Par.Add_OneParameterMergeFractionFourParamTimesTwoParamMerge(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58631) & Cond_16_5, TextDecoder.Decode("", 59225), TextDecoder.Decode("", 61394) & Cond_16_5, TextDecoder.Decode("", 58670), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), "", TextDecoder.Decode("", 63388), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61514), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), "", TextDecoder.Decode("", 63388), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59520), "", TextDecoder.Decode("", 61897), TextDecoder.Decode("", 60096), TextDecoder.Decode("", 63388), TextDecoder.Decode("", 59225), TextDecoder.Decode("", 61394) & Cond_16_5, CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16))), TextDecoder.Decode("", 59346))
                Dim Result_Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                Result_Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62766)
                Result_Parts(BinaryResources.GetInt(0)) = Cond_16_5
                Result_Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58371)
                Result_Parts(BinaryResources.GetInt(2)) = Cond_16_5
                Result_Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63254)
                Result_Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16)))
                Par.Add_SimpleText(String.Concat(Result_Parts))
            ElseIf IsCircular Then
                L_uo = Z * Math.Sqrt(Lamda_sy / Lamda_s)
                L_against_torsion = Z * (BinaryResources.GetDouble(11) * Lamda_sy / Lamda_s) ^ BinaryResources.GetDouble(11)
                Par.Add_OneParameterMergeTwoParameterFractionWithExponent(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58135) & Cond_16_5, TextDecoder.Decode("", 59225), TextDecoder.Decode("", 61394) & Cond_16_5, "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61514), CStr(Math.Round(L_uo, BinaryResources.GetInt(16))), "", TextDecoder.Decode("", 59362))
                Par.Add_OneParameterMergeTwoParameterFractionWithExponent(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 60917) & Cond_16_5, TextDecoder.Decode("", 59228), TextDecoder.Decode("", 61394) & Cond_16_5, "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61514), CStr(Math.Round(L_against_torsion, BinaryResources.GetInt(16))), "", TextDecoder.Decode("", 60917))
                Sxx_Real_244 = Math.Min(L_uo, L_against_torsion)
                Par.Add_TwoParameterMinComma(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58704) & Cond_16_5, TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58135), TextDecoder.Decode("", 61897), TextDecoder.Decode("", 60917), CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16))), TextDecoder.Decode("", 60232))
            ElseIf IsSlenderFlat Then
                Sxx_Real_244 = Z * Lamda_sy / Lamda_s
                Par.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58704) & Cond_16_5, TextDecoder.Decode("", 59225), TextDecoder.Decode("", 61394) & Cond_16_5, "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61514), CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16))), TextDecoder.Decode("", 62569))
            Else
                ' The default case raises Lamda_sy/Lamda_s to a resource exponent before
                ' multiplying by Z.
                Sxx_Real_244 = Z * (Lamda_sy / Lamda_s) ^ BinaryResources.GetDouble(11)
                Par.Add_OneParameterMergeTwoParameterFractionWithExponent(TextDecoder.Decode("", 61897), TextDecoder.Decode("", 58704) & Cond_16_5, TextDecoder.Decode("", 59225), TextDecoder.Decode("", 61394) & Cond_16_5, "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62995), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61514), CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16))), TextDecoder.Decode("", 63354), TextDecoder.Decode("", 60917))
                Dim Text_Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                Text_Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63217)
                Text_Parts(BinaryResources.GetInt(0)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58371)
                Text_Parts(BinaryResources.GetInt(2)) = Cond_16_5
                Text_Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63254)
                Text_Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Sxx_Real_244, BinaryResources.GetInt(16)))
                Par.Add_SimpleText(String.Concat(Text_Parts))
            End If
            Return Sxx_Real_244
        End Function

        ''' <summary>
        ''' Sets a pair of limit values that start at a resource default. The ColdForm block picks
        ''' values by Section.IsColdFormed, and the Weld block runs after it, so when both flags are
        ''' set the Weld values win.
        ''' </summary>
        Public Sub AS_Slenderness_Limits_Flat_One_Edge_Sup_Uniform_Comp(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef ColdForm As Boolean, ByRef Weld As Boolean, ByRef F_Y As Double, ByVal Fu_285 As Double)
            Dim F_Y_z_t_lim As Double = BinaryResources.GetDouble(9)
            Dim F_u_b_t_lim As Double = BinaryResources.GetDouble(9)
            If ColdForm Then
                If Section.IsColdFormed Then
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(96)
                Else
                    F_Y_z_t_lim = BinaryResources.GetDouble(690)
                    F_u_b_t_lim = BinaryResources.GetDouble(487)
                End If
            End If
            ' Both IsWelded outcomes give the same first limit; only the second limit depends on
            ' IsWelded.
            If Weld Then
                If Section.IsWelded Then
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(368)
                Else
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(96)
                End If
            End If
            F_Y = F_Y_z_t_lim
            Fu_285 = F_u_b_t_lim
        End Sub
        ''' <summary>
        ''' Has the same structure and precedence as the routine above, with different resource
        ''' values. In the Weld block both IsWelded outcomes give identical values.
        ''' </summary>
        Public Sub AS_Slenderness_Limits_Flat_One_Edge_Sup_Max_Comp_as_unsuported_edge(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef ColdForm As Boolean, ByRef Weld As Boolean, ByRef F_Y As Double, ByVal F_U As Double)
            Dim F_Y_z_t_lim As Double = BinaryResources.GetDouble(9)
            Dim F_u_b_t_lim As Double = BinaryResources.GetDouble(9)
            If ColdForm Then
                If Section.IsColdFormed Then
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(1034)
                Else
                    F_Y_z_t_lim = BinaryResources.GetDouble(690)
                    F_u_b_t_lim = BinaryResources.GetDouble(288)
                End If
            End If
            If Weld Then
                If Section.IsWelded Then
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(1034)
                Else
                    F_Y_z_t_lim = BinaryResources.GetDouble(93)
                    F_u_b_t_lim = BinaryResources.GetDouble(1034)
                End If
            End If
            F_Y = F_Y_z_t_lim
            F_U = F_u_b_t_lim
        End Sub
    End Class
End Module
