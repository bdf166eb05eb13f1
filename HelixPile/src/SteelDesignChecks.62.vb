Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "BS 5950 Classify"


        ''' <summary>
        ''' Picks a classification routine from Sec.Type and writes the results through the ByRef
        ''' outputs. Each called routine appends its working to the same Report, so the order of
        ''' calls here is the order of lines in the report. Web_Class and Flange_Class are assigned
        ''' only for the RHS and I/H-type cases. Section_Class is not touched for plate, solid bar
        ''' or any type not listed, so in those cases the caller sees whatever value it passed in.
        ''' </summary>
        Private Sub BS5950_Classify_Section(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef BSI_Applied_Moment_Load As BeamLoadFunctions.BeamLoad, ByRef Design_Code As ProjectInfoHelper.ProjectInfo2, ByRef Web_Class As Integer, ByRef Flange_Class As Integer, ByRef Section_Class As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Sec_Doubly_Sym_Along_Y_Axis As Boolean, ByRef Sec_RHS_CFS_Classify_As_CHS As Boolean)


            ' Each routine divides its reference strength by this Fy. Under Double arithmetic a
            ' zero Fy makes epsilon infinite, and the limits become infinite with it, so every
            ' ratio falls through to the last report branch and the initial class is kept.
            Dim Fy As Double = Sec.Fy
            ' P is the axial force of the load and is used only to choose between the two CHS
            ' paths below.
            Dim P As Double = BSI_Applied_Moment_Load.AxialForce

            Select Case Sec.Type

                Case SteelBeamXml.SectionType.CHS

                    ' The compression routine runs only when P equals the enum value
                    ' Axial_Compression. Both the compression and bending classes are then
                    ' computed, and the larger integer becomes Section_Class.
                    If P = BSI_ActionType.Axial_Compression Then
                        Section_Class = BS5950_Classify_PipeCompression(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                        Dim Pipe_Bending_Section_Class As Integer = BS5950_Classify_PipeBending(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                        ' Math.Max lets the combined result only stay at or rise above the
                        ' compression class. For example, if compression returns a smaller integer
                        ' than bending, the bending value is kept.
                        Section_Class = Math.Max(Section_Class, Pipe_Bending_Section_Class)
                    Else
                        ' Without that match, the CHS result comes from the bending routine alone,
                        ' and the compression working is not written to the report.
                        Section_Class = BS5950_Classify_PipeBending(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                    End If

                    Exit Select
                ' Plate and solid bar sections get no classification and no report lines, and all
                ' three class outputs keep their incoming values.
                Case SteelBeamXml.SectionType.Rectangular_plate_section, SteelBeamXml.SectionType.Solid_Square_bar
                    Exit Select
                Case SteelBeamXml.SectionType.RHS
                    ' Sec_RHS_CFS_Classify_As_CHS is passed to both RHS routines. The flange
                    ' routine reads it as its compression-or-bending switch and the web routine
                    ' reads it as its Rolled switch, and each uses it to pick a different set of
                    ' limit constants. The flange runs before the web here, so its working appears
                    ' first in the report.
                    Flange_Class = BS5950_Classify_RHS_FlangeClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code, Sec_RHS_CFS_Classify_As_CHS)
                    Web_Class = BS5950_Classify_RHS_WebClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code, Sec_RHS_CFS_Classify_As_CHS)
                    Section_Class = Math.Max(Flange_Class, Web_Class)

                    Exit Select
                Case SteelBeamXml.SectionType.I_Section_Welded, SteelBeamXml.SectionType.H_Section_Welded, SteelBeamXml.SectionType.Plate_Girder
                    Web_Class = BS5950_Classify_WebClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                    ' In the flange routine Sec_Doubly_Sym_Along_Y_Axis is tested before
                    ' Sec_RHS_CFS_Classify_As_CHS, so the doubly symmetric constants win when both
                    ' flags are true.
                    Flange_Class = BS5950_Classify_FlangeClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code, Sec_Doubly_Sym_Along_Y_Axis, Sec_RHS_CFS_Classify_As_CHS)
                    Section_Class = Math.Max(Flange_Class, Web_Class)
                    Exit Select
                ' Channels get a single class from one web-depth ratio, and Web_Class and
                ' Flange_Class are left unchanged.
                Case SteelBeamXml.SectionType.Channel_Welded
                    Section_Class = BS5950_Classify_ChannelClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                    Exit Select
                Case SteelBeamXml.SectionType.I_Section, SteelBeamXml.SectionType.H_Section
                    ' Same calls and order as the welded group, so the results match for the same
                    ' section data.
                    Web_Class = BS5950_Classify_WebClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                    Flange_Class = BS5950_Classify_FlangeClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code, Sec_Doubly_Sym_Along_Y_Axis, Sec_RHS_CFS_Classify_As_CHS)
                    Section_Class = Math.Max(Flange_Class, Web_Class)
                    Exit Select
                Case SteelBeamXml.SectionType.Channel
                    ' Same routine as welded channels, with no separate treatment for rolled
                    ' channels.
                    Section_Class = BS5950_Classify_ChannelClass(Sec, Fy, Design_Code.UnitSystem, Report, Design_Code)
                    Exit Select

            End Select

        End Sub

        ''' <summary>
        ''' Scales a reference strength into the project units, takes epsilon as its square root
        ''' over the yield strength, and builds three limits from resource constants times epsilon.
        ''' It then compares the web ratio T over tw against those limits in order. The initial
        ''' class is returned when the ratio is at or below all three.
        ''' </summary>
        Private Function BS5950_Classify_WebClass(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Sec_Fy As Double, ByRef UnitSystem As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Design_Code As ProjectInfoHelper.ProjectInfo2) As Integer

            'in 5950.1-Table-11 
            'applly to fabricated

            Dim SRF_SR235_7S_SR355_8S As Double = BinaryResources.GetDouble(1045)
            ' This starting value is returned only when none of the three branches below matches.
            Dim web_class As Integer = BinaryResources.GetInt(0)
            ' When the unit system differs from BinaryResources.GetInt(3), the reference is
            ' multiplied by the ratio of the E fields of two MaterialTable rows so that it is in
            ' the same units as Sec_Fy. UnitSystem minus GetInt(0) must be a valid index into
            ' MaterialTable.
            If UnitSystem <> BinaryResources.GetInt(3) Then

                SRF_SR235_7S_SR355_8S *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).E / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).E
            End If


            ' Example: if Sec_Fy is four times the scaled reference, epsilon is sqrt(0.25) = 0.5
            ' and every limit below is halved. If Sec_Fy equals the reference, epsilon is 1 and
            ' the constants are used unchanged.
            Dim loc_epsilon As Double = Math.Sqrt(SRF_SR235_7S_SR355_8S / Sec_Fy)
            'sr235grade
            Report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", _
                                                  ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11 & ConutryConstant.Str_Square_root, _
                                                   "", "", ConutryConstant.CV_19_05_Eps_S235_S275, ConutryConstant.CV_19_06_Eps_S255, "", Math.Round(loc_epsilon, BinaryResources.GetInt(2)) _
                                                  , ConutryConstant.CV_01_47, _
                                                  Math.Round(SRF_SR235_7S_SR355_8S, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Sec_Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' The three limits differ only in their resource constant. The cascade tests them in
            ' the order c, d, r1, so the decision relies on how they are ordered.
            Dim loc_c_over_t_sr235 As Double = BinaryResources.GetDouble(324) * loc_epsilon
            Dim loc_d_over_t_sr235 As Double = BinaryResources.GetDouble(88) * loc_epsilon
            Dim loc_r1_over_t_sr235 As Double = BinaryResources.GetDouble(99) * loc_epsilon
            'table 11

            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                           ConutryConstant.CV_09_19, ConutryConstant.CV_07_19, "", _
                                           GeometryHelpers.ConfigTextTwelve, "", Math.Round(loc_c_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)

            ' Report lines are written before the comparison, so each limit appears in the output
            ' whichever class is chosen.
            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                           ConutryConstant.CV_09_8, ConutryConstant.CV_07_31, "", _
                                           GeometryHelpers.ConfigTextTwelve, "", Math.Round(loc_d_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)

            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                          ConutryConstant.CV_09_10, ConutryConstant.CV_16_58, "", _
                                          GeometryHelpers.ConfigTextTwelve, "", Math.Round(loc_r1_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)

            ' The ratio is the section's T over the web thickness tw. For example, T = 400 and tw
            ' = 8 give 50. A zero tw gives an infinite ratio, which is larger than any finite
            ' limit.
            Dim Sec_d_over_t As Double = Sec.T / Sec.tw

            Report.Add_TwoParameterFractionExtended(ConutryConstant.CV_16_84, "", ConutryConstant.CV_07_29, "", "", ConutryConstant.CV_09_3, ConutryConstant.CV_09_8, _
                                                    "", Math.Round(Sec_d_over_t, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47, _
                                                    Math.Round(Sec.T, Design_Code.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Sec.tw, Design_Code.Alignment))


            'Final Section Class Determination

            If Sec_d_over_t > loc_c_over_t_sr235 And If(Not (Sec_d_over_t <= loc_d_over_t_sr235), 1, 0) = BinaryResources.GetInt(1) Then

                ' Each branch tests the ratio directly against one limit and against the next
                ' limit through an inline If. That If yields 1 when the ratio exceeds the next
                ' limit and 0 otherwise, and the result is compared with
                ' BinaryResources.GetInt(1). The branches are tried in order, and the first match
                ' sets the class and its single report line.
                web_class = BinaryResources.GetInt(3)
                Report.Add_SimpleText(ConutryConstant.CV_16_98)

            ElseIf Sec_d_over_t > loc_d_over_t_sr235 And If(Not (Sec_d_over_t <= loc_r1_over_t_sr235), 1, 0) = BinaryResources.GetInt(1) Then

                web_class = BinaryResources.GetInt(2)
                Report.Add_SimpleText(ConutryConstant.CV_16_99)

            ElseIf Sec_d_over_t > loc_r1_over_t_sr235 Then


                ' This last branch needs only the ratio to exceed loc_r1_over_t_sr235. It is
                ' reached only when both earlier compound tests have failed.
                web_class = BinaryResources.GetInt(15)

                Report.Add_SimpleText(ConutryConstant.CV_17_00)
            Else
                ' On fall-through web_class keeps the GetInt(0) value set at the start, and only
                ' this closing text is written.
                Report.Add_SimpleText(ConutryConstant.CV_17_01)
            End If


            Return web_class

        End Function
        ''' <summary>
        ''' Uses the same unit scaling and epsilon as the web routine, then picks one of three sets
        ''' of limit constants from the two flags. It compares a scaled bf over tf ratio with the
        ''' chosen limits using the same three-branch cascade.
        ''' </summary>
        Private Function BS5950_Classify_FlangeClass(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Sec_Fy As Double, ByRef UnitSystem As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Design_Code As ProjectInfoHelper.ProjectInfo2,
                                                     ByRef Sec_Doubly_Sym_Along_Y_Axis As Boolean, ByRef Sec_RHS_CFS_Classify_As_CHS As Boolean) As Integer

            'applly to fabricated

            Dim SRF_SR235_7S_SR355_8S As Double = BinaryResources.GetDouble(1045)
            Dim flange_class As Integer = BinaryResources.GetInt(0)
            If UnitSystem <> BinaryResources.GetInt(3) Then

                SRF_SR235_7S_SR355_8S *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).E / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).E
            End If

            Dim loc_epsilon As Double = Math.Sqrt(SRF_SR235_7S_SR355_8S / Sec_Fy)
            'sr235grade
            Report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11 & ConutryConstant.Str_Square_root, _
                                                    "", "", ConutryConstant.CV_20_06_Eps_355_S460, ConutryConstant.CV_20_07_Eps_415, "", Math.Round(loc_epsilon, BinaryResources.GetInt(2)) _
                                                    , ConutryConstant.CV_01_47, _
                                                    Math.Round(SRF_SR235_7S_SR355_8S, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Sec_Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))


            Dim c_over_t_sr235, d_over_t_sr235, r1_over_t_sr235 As Double


            ' The doubly symmetric flag is checked first, the RHS flag is used only when that flag
            ' is false, and otherwise the default set applies. Constant 690 appears as the second
            ' limit in the RHS set and as the first limit in the default set.
            If Sec_Doubly_Sym_Along_Y_Axis Then

                c_over_t_sr235 = BinaryResources.GetDouble(367) * loc_epsilon
                d_over_t_sr235 = BinaryResources.GetDouble(135) * loc_epsilon
                r1_over_t_sr235 = BinaryResources.GetDouble(359) * loc_epsilon
            ElseIf Sec_RHS_CFS_Classify_As_CHS Then
                c_over_t_sr235 = BinaryResources.GetDouble(93) * loc_epsilon
                d_over_t_sr235 = BinaryResources.GetDouble(690) * loc_epsilon
                r1_over_t_sr235 = BinaryResources.GetDouble(1022) * loc_epsilon
            Else

                c_over_t_sr235 = BinaryResources.GetDouble(690) * loc_epsilon
                d_over_t_sr235 = BinaryResources.GetDouble(85) * loc_epsilon
                r1_over_t_sr235 = BinaryResources.GetDouble(96) * loc_epsilon
            End If

            'table 11

            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                            ConutryConstant.CV_10_23, ConutryConstant.CV_11_78, "", _
                                            GeometryHelpers.ConfigTextTwelve, "", Math.Round(c_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)


            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                           ConutryConstant.CV_10_23, ConutryConstant.CV_07_48, "", _
                                           GeometryHelpers.ConfigTextTwelve, "", Math.Round(d_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)

            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, _
                                           ConutryConstant.CV_10_23, ConutryConstant.CV_07_19, "", _
                                           GeometryHelpers.ConfigTextTwelve, "", Math.Round(r1_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)

            ' The flange ratio is bf over tf multiplied by the resource constant GetDouble(17).
            ' For example, bf = 200 and tf = 10 give 20 times that constant. A zero tf gives an
            ' infinite ratio.
            Dim SF_SR355_8S As Double = BinaryResources.GetDouble(17) * Sec.bf / Sec.tf

            Report.Add_TwoParameterFractionExtended(ConutryConstant.CV_08_03, "", ConutryConstant.CV_07_29, ConutryConstant.CV_10_23, "", ConutryConstant.CV_08_67, ConutryConstant.CV_09_3, _
                                                    "", Math.Round(SF_SR355_8S, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47, _
                                                    Math.Round(Sec.T, Design_Code.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Sec.tw, Design_Code.Alignment))
            'Final Section Class Determination

            If SF_SR355_8S > c_over_t_sr235 And If(Not (SF_SR355_8S <= d_over_t_sr235), 1, 0) = BinaryResources.GetInt(1) Then

                ' Same pattern as the web cascade: the direct test is against c, and the inline-If
                ' test against d is compared with BinaryResources.GetInt(1).
                flange_class = BinaryResources.GetInt(3)
                Report.Add_SimpleText(ConutryConstant.CV_08_12)

            ElseIf SF_SR355_8S > d_over_t_sr235 And If(Not (SF_SR355_8S <= r1_over_t_sr235), 1, 0) = BinaryResources.GetInt(1) Then

                flange_class = BinaryResources.GetInt(2)
                Report.Add_SimpleText(ConutryConstant.CV_08_23)


            ElseIf SF_SR355_8S > r1_over_t_sr235 Then


                ' Reached only when the ratio exceeds r1 and both earlier compound tests failed.
                flange_class = BinaryResources.GetInt(15)
                Report.Add_SimpleText(ConutryConstant.CV_08_34)
            Else
                ' On fall-through flange_class stays at GetInt(0).
                Report.Add_SimpleText(ConutryConstant.CV_08_02)
            End If

            ' The caller combines this value with the web class through Math.Max.
            Return flange_class


        End Function

        'BS_Classify_Heir_Section
        Private Function BS5950_Classify_ChannelClass(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Sec_Fy As Double, ByRef UnitSystem As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Design_Code As ProjectInfoHelper.ProjectInfo2) As Integer

            ' The channel routine scales the reference strength and epsilon in the same way as the
            ' web and flange routines. It then uses one limit only and can return one of two class
            ' values.
            Dim SRF_SR235_7S_SR355_8S As Double = BinaryResources.GetDouble(1045)
            Dim web_class As Integer = BinaryResources.GetInt(0)
            If UnitSystem <> BinaryResources.GetInt(3) Then

                SRF_SR235_7S_SR355_8S *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).E / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).E
            End If

            ' Example: Sec_Fy equal to the scaled reference gives epsilon 1, so the single limit
            ' equals GetDouble(359).
            Dim loc_epsilon As Double = Math.Sqrt(SRF_SR235_7S_SR355_8S / Sec_Fy)
            'sr235grade
            Report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11 & ConutryConstant.Str_Square_root, _
                                                    "", "", ConutryConstant.CV_21_37, ConutryConstant.CV_21_38, "", Math.Round(loc_epsilon, BinaryResources.GetInt(2)) _
                                                    , ConutryConstant.CV_01_47, _
                                                    Math.Round(SRF_SR235_7S_SR355_8S, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Sec_Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))


            'Web design local Buckling

            Dim c_over_t_sr235 As Double = BinaryResources.GetDouble(359) * loc_epsilon

            Report.Add_TwoParameterMultiply(ConutryConstant.CV_06_05_Epsilon & ConutryConstant.CV_00_11, ConutryConstant.CV_12_56, _
                                            ConutryConstant.CV_08_84, "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(c_over_t_sr235, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47)


            'Final Section Class Determination

            Dim t_over_Tf_Cup As Double = Sec.T / Sec.tw
            ' t_over_Tf_Cup (T over tw) is the only ratio tested at the end. Web_Ratio repeats the
            ' same quotient, and the (T + bf) over tw ratio below is written to the report only.
            Report.Add_TwoParameterFractionExtended(ConutryConstant.CV_08_40, "", ConutryConstant.CV_12_75, ConutryConstant.CV_17_35, "", ConutryConstant.CV_17_35, ConutryConstant.CV_17_35, _
                                                    "", Math.Round(t_over_Tf_Cup, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47, _
                                                    Math.Round(Sec.bf, Design_Code.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Sec.tf, Design_Code.Alignment))
            Dim Web_Ratio As Double = Sec.T / Sec.tw
            Report.Add_TwoParameterFractionExtended(ConutryConstant.CV_08_40, "", ConutryConstant.CV_12_75, "", "", ConutryConstant.CV_17_35, ConutryConstant.CV_08_29, _
                                                    "", Math.Round(Web_Ratio, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47, _
                                                    Math.Round(Sec.T, Design_Code.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Sec.tw, Design_Code.Alignment))
            ' Example: T = 300, bf = 90 and tw = 6 give b_p_T = 390 and a ratio of 65, while T
            ' over tw is 50.
            Dim b_p_T As Double = (Sec.T + Sec.bf)
            Dim b_p_T_over_Tf_Cup As Double = b_p_T / Sec.tw

            Report.Add_TwoParameterFractionExtended(ConutryConstant.CV_16_84, "", ConutryConstant.CV_12_75, "", "", ConutryConstant.CV_17_35, ConutryConstant.CV_08_29, _
                                                    "", Math.Round(b_p_T_over_Tf_Cup, BinaryResources.GetInt(2)), ConutryConstant.CV_01_47, _
                                                    Math.Round(Sec.T, Design_Code.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Sec.tw, Design_Code.Alignment))
            ' There are only two outcomes: above the limit gives GetInt(15), and at or below gives
            ' GetInt(2). The initial GetInt(0) value is never returned from this routine.
            If t_over_Tf_Cup > c_over_t_sr235 Then

                web_class = BinaryResources.GetInt(15)
                Report.Add_SimpleText(ConutryConstant.CV_08_41)

            Else

                web_class = BinaryResources.GetInt(2)
                Report.Add_SimpleText(ConutryConstant.CV_08_42)
            End If

            Return web_class
        End Function
#End Region

        ''' <summary>
        ''' What the member carries, compared with the axial force: the classification takes the
        ''' compression branch for Axial_Compression. No file numbers it; it is the first value.
        ''' </summary>
        Private Enum BSI_ActionType
            Axial_Compression
        End Enum
    End Class

End Module
