Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
#Region "Steel EC3 General"
#Region "Classifications of Cross-Section "
        ''' <summary>
        ''' Scales the reference with DensityFactor and takes c1 as sqrt(e over fy). The flag
        ''' chooses three limit constants, and the first two limits are then capped by web-dependent
        ''' values c6 and c7. bf over tf is compared with the result. SectionForm acts as the
        ''' unit-system index, and the caller passes UnitSystem into it.
        ''' </summary>
        Private Function BS5950_Classify_RHS_FlangeClass(ByRef _Section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef SectionForm As Integer, ByRef _ActionDisplay As FormulaFormatting.FractionBuilder, ByRef _option As ProjectInfoHelper.ProjectInfo2, ByVal Axial_Compression_or_Bending_moment_is_applied As Boolean) As Integer
            '''This method Determine the Section Classification for RHS or SHS Flange Under Compression
            '''     <param name="_Section">1: Section Profile</param>
            '''     <param name="fy">2: Yield Strength</param>
            '''     <param name="SectionForm">3: Section Form</param>
            '''     <param name="_ActionDisplay">4: Action Display Calculation </param>
            '''     <param name="_option">5: Number of Integer Format</param>

            Dim c1 As Double
            Dim c3 As Double
            Dim c4 As Double
            Dim c5 As Double
            Dim e As Double = BinaryResources.GetDouble(1045)
            Dim FlangeClass As Integer = BinaryResources.GetInt(0)

            ' When SectionForm differs from GetInt(3), e is multiplied by the ratio of the
            ' DensityFactor fields of two MaterialTable rows. SectionForm minus GetInt(0) must
            ' index a valid row.
            If SectionForm <> BinaryResources.GetInt(3) Then
                e = e * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(SectionForm - BinaryResources.GetInt(0)).DensityFactor)
            End If
            ' Example: fy four times e gives c1 = 0.5, halving every constant-based limit.
            c1 = Sqrt(e / fy)

            _ActionDisplay.Add_TwoParameterFractionExtendedWithRoot(
                GeometryHelpers.ConfigTextTwelve,
                "",
                TextDecoder.Decode("", 61548),
                "",
                "",
                TextDecoder.Decode("", 61379),
                TextDecoder.Decode("", 57408), "",
                CStr(Round(c1, BinaryResources.GetInt(2))),
                TextDecoder.Decode("", 60675),
                Round(e, BinaryResources.GetInt(2)),
                BinaryResources.GetDouble(8),
                BinaryResources.GetDouble(8),
                Round(fy, BinaryResources.GetInt(2)),
                BinaryResources.GetInt(0))


            ' When the flag is true, constants 1048, 367 and 316 are used. When it is false, the
            ' else path uses 367, 135 and 359, so constant 367 moves from the second limit to the
            ' first.
            If Axial_Compression_or_Bending_moment_is_applied Then
                c3 = BinaryResources.GetDouble(1048) * c1
                c4 = BinaryResources.GetDouble(367) * c1
                c5 = BinaryResources.GetDouble(316) * c1

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 59807), TextDecoder.Decode("", 61277), TextDecoder.Decode("", 57775), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60061), TextDecoder.Decode("", 60354), TextDecoder.Decode("", 63676), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c4, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60045), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 57466), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c5, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                ' c6 subtracts the web ratio D over tw from a scaled constant. For example, a
                ' scaled constant of 40 with D over tw = 30 gives c6 = 10. c7 subtracts D over tw
                ' multiplied by GetDouble(17). A slender web therefore lowers both caps.
                Dim c6 As Double = BinaryResources.GetDouble(1018) * c1 - _Section.D / _Section.tw
                Dim c7 As Double = BinaryResources.GetDouble(698) * c1 - BinaryResources.GetDouble(17) * _Section.D / _Section.tw

                ' These second report lines carry the same uncapped c3, c4 and c5 values as the
                ' first three, because capping happens after them.
                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 59807), TextDecoder.Decode("", 61277), TextDecoder.Decode("", 63676), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60061), TextDecoder.Decode("", 60354), TextDecoder.Decode("", 58586), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c4, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60045), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 58745), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c5, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))
                'Class 1
                If c3 > c6 Then
                    ' c3 becomes c6 only when c6 is smaller, so c3 ends as min(c3, c6). An extra
                    ' report line appears only when this capping actually happens.
                    c3 = c6
                    _ActionDisplay.Add_OneParameterMergeTwoParameterFraction(
                        TextDecoder.Decode("", 59903),
                        TextDecoder.Decode("", 61277),
                        TextDecoder.Decode("", 60782) & GeometryHelpers.ConfigTextTwelve, "",
                        TextDecoder.Decode("", 57878),
                        TextDecoder.Decode("", 61201),
                        "", TextDecoder.Decode("", 60963), TextDecoder.Decode("", 58001),
                        CStr(Round(c3, BinaryResources.GetInt(2))),
                        TextDecoder.Decode("", 58997))
                End If
                'Class 2
                If c4 > c7 Then
                    ' c4 is capped by c7 in the same way. c5 is never capped in either path.
                    c4 = c7
                    _ActionDisplay.Add_OneParameterMergeTwoParameterFraction(
                        TextDecoder.Decode("", 57873),
                        TextDecoder.Decode("", 60354),
                        TextDecoder.Decode("", 62214) & GeometryHelpers.ConfigTextTwelve, "",
                        TextDecoder.Decode("", 57878),
                        TextDecoder.Decode("", 60797),
                        "", TextDecoder.Decode("", 60963), TextDecoder.Decode("", 58001),
                        CStr(Round(c4, BinaryResources.GetInt(2))),
                        TextDecoder.Decode("", 58997))
                End If
            Else
                ' On the else path c6 and c7 use constants 324 and 376 instead of 1018 and 698,
                ' and the limits are reported only once.
                c3 = BinaryResources.GetDouble(367) * c1
                c4 = BinaryResources.GetDouble(135) * c1
                c5 = BinaryResources.GetDouble(359) * c1
                Dim c6 As Double = BinaryResources.GetDouble(324) * c1 - _Section.D / _Section.tw
                Dim c7 As Double = BinaryResources.GetDouble(376) * c1 - BinaryResources.GetDouble(17) * _Section.D / _Section.tw

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 59807), TextDecoder.Decode("", 61277), TextDecoder.Decode("", 63676), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60061), TextDecoder.Decode("", 60354), TextDecoder.Decode("", 58586), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c4, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))

                _ActionDisplay.Add_TwoParameterMultiply(
                TextDecoder.Decode("", 60045), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 58745), "",
                GeometryHelpers.ConfigTextTwelve, "",
                CStr(Round(c5, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58997))
                'Class 1
                If c3 > c6 Then
                    ' Same min rule as the other path, with its own report label text.
                    c3 = c6
                    _ActionDisplay.Add_OneParameterMergeTwoParameterFraction(
                        TextDecoder.Decode("", 59903),
                        TextDecoder.Decode("", 61277),
                        TextDecoder.Decode("", 62286) & GeometryHelpers.ConfigTextTwelve, "",
                        TextDecoder.Decode("", 57878),
                        TextDecoder.Decode("", 61201),
                        "", TextDecoder.Decode("", 60963), TextDecoder.Decode("", 58001),
                        CStr(Round(c3, BinaryResources.GetInt(2))),
                        TextDecoder.Decode("", 58997))
                End If
                'Class 2
                If c4 > c7 Then
                    c4 = c7
                    _ActionDisplay.Add_OneParameterMergeTwoParameterFraction(
                        TextDecoder.Decode("", 57873),
                        TextDecoder.Decode("", 60354),
                        TextDecoder.Decode("", 62357) & GeometryHelpers.ConfigTextTwelve, "",
                        TextDecoder.Decode("", 57878),
                        TextDecoder.Decode("", 60797),
                        "", TextDecoder.Decode("", 60963), TextDecoder.Decode("", 58001),
                        CStr(Round(c4, BinaryResources.GetInt(2))),
                        TextDecoder.Decode("", 58997))
                End If
            End If

            ' Example: bf = 100 and tf = 5 give c8 = 20. This is compared with the capped c3 and
            ' c4 and with the uncapped c5.
            Dim c8 As Double = _Section.bf / _Section.tf
            _ActionDisplay.Add_TwoParameterFractionExtended(
                TextDecoder.Decode("", 60483),
                "",
                TextDecoder.Decode("", 59599),
                "",
                "",
                TextDecoder.Decode("", 60963), TextDecoder.Decode("", 58019),
                "",
                CStr(Round(c8, BinaryResources.GetInt(2))),
                TextDecoder.Decode("", 60675),
                Round(_Section.bf, _option.Alignment),
                BinaryResources.GetDouble(9),
                BinaryResources.GetDouble(9),
                Round(_Section.tf, _option.Alignment))

            ' The cascade order and the inline-If indicator compared with
            ' BinaryResources.GetInt(1) match the other classification routines.
            If c8 > c3 And If(Not c8 <= c4, 1, 0) = BinaryResources.GetInt(1) Then
                FlangeClass = BinaryResources.GetInt(3)
                _ActionDisplay.Add_SimpleText(TextDecoder.Decode("", 57418))
            ElseIf c8 > c4 And If(Not c8 <= c5, 1, 0) = BinaryResources.GetInt(1) Then
                FlangeClass = BinaryResources.GetInt(2)
                _ActionDisplay.Add_SimpleText(TextDecoder.Decode("", 58834))
            ElseIf c8 > c5 Then
                FlangeClass = BinaryResources.GetInt(15)
                _ActionDisplay.Add_SimpleText(TextDecoder.Decode("", 61265))
            Else
                ' On fall-through FlangeClass keeps GetInt(0).
                _ActionDisplay.Add_SimpleText(TextDecoder.Decode("", 59315))
            End If
            Return FlangeClass
        End Function
        ''' <summary>
        ''' A class equal to GetInt(2) dispatches on the section type. A class below it uses Zxx,
        ''' and a class equal to GetInt(15) uses GetDouble(8). Any other class, or an unmatched
        ''' type, leaves Zxxeff at the Double default of 0. SectionForm is not read, and the helpers
        ''' receive _option.UnitSystem instead.
        ''' </summary>
        Private Function GetEffectiveZxx(ByRef _Section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef SectionForm As Integer, ByRef _ActionDisplay As FormulaFormatting.FractionBuilder, ByRef _option As ProjectInfoHelper.ProjectInfo2, ByRef _SectionClass As Integer, ByVal FlangeUnderCompression As Boolean, ByVal Axial_Compression_or_Bending_Moment_is_applied As Boolean) As Double
            '''This method Calculate the Effective Section Modulus 
            '''     <param name="_Section">1: Section Profile</param>
            '''     <param name="fy">2: Yield Strength</param>
            '''     <param name="SectionForm">3: Section Form</param>
            '''     <param name="_ActionDisplay">4: Action Display Calculation </param>
            '''     <param name="_option">5: Number of Integer Format</param>
            '''     <param name="_SectionClass">6: SectionClass</param>
            '''     <param name="FlangeUnderCompression">7: True=Checking with Upper Flange Under Compression / False= Checking with Lower Flange Under Compression</param>

            Dim Zxxeff As Double
            '---Effective Section Modulus
            If _SectionClass = BinaryResources.GetInt(2) Then
                ' Type is matched against the integer literals and BinaryResources.GetInt(21),
                ' which is evaluated at run time. Case 3 takes Sxx directly, with no helper call
                ' and no report lines.
                Select Case _Section.Type
                    Case 0
                        Zxxeff = BS5950_ZxEff_Isection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option, FlangeUnderCompression, Axial_Compression_or_Bending_Moment_is_applied)
                    Case 3
                        Zxxeff = _Section.Sxx
                    Case 1
                        Zxxeff = BS5950_ZxEff_CHSsection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option)
                    Case 2, BinaryResources.GetInt(21)
                        Zxxeff = BS5950_ZxEff_RSSsection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option)
                End Select
            ElseIf _SectionClass < BinaryResources.GetInt(2) Then
                ' Classes below GetInt(2) take the full Zxx without any calculation or report
                ' output.
                Zxxeff = _Section.Zxx
            ElseIf _SectionClass = BinaryResources.GetInt(15) Then
                ' This branch is reached only for a class exactly equal to GetInt(15).
                Zxxeff = BinaryResources.GetDouble(8)
            End If
            Return Zxxeff
        End Function
        ''' <summary>
        ''' Mirrors GetEffectiveZxx with Syy and Zyy. Here the two flags are ByRef, so any
        ''' assignment the I-section helper makes to them reaches the caller's variables.
        ''' </summary>
        Private Function GetEffectiveZyy(ByRef _Section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef SectionForm As Integer, ByRef _ActionDisplay As FormulaFormatting.FractionBuilder, ByRef _option As ProjectInfoHelper.ProjectInfo2, ByRef _SectionClass As Integer, ByRef FlangeUnderCompression As Boolean, ByRef Axial_Compression_or_Bending_Moment_is_applied As Boolean) As Double
            '''This method Calculate the Effective Section Modulus 
            '''     <param name="_Section">1: Section Profile</param>
            '''     <param name="fy">2: Yield Strength</param>
            '''     <param name="SectionForm">3: Section Form</param>
            '''     <param name="_ActionDisplay">4: Action Display Calculation </param>
            '''     <param name="_option">5: Number of Integer Format</param>
            '''     <param name="_SectionClass">6: SectionClass</param>
            '''     <param name="FlangeUnderCompression">7: True=Checking with Upper Flange Under Compression / False= Checking with Lower Flange Under Compression</param>
            Dim ZyyEff As Double

            '------Effective Section Modulus-----
            If _SectionClass = BinaryResources.GetInt(2) Then
                ' The same type dispatch as the x-axis version, with Case 3 taking Syy unchanged.
                Select Case _Section.Type
                    Case 0
                        ZyyEff = BS5950_ZyEff_Isection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option, FlangeUnderCompression, Axial_Compression_or_Bending_Moment_is_applied)
                    Case 3
                        ZyyEff = _Section.Syy
                    Case 1
                        ZyyEff = BS5950_ZyEff_CHSsection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option)
                    Case 2, BinaryResources.GetInt(21)
                        ZyyEff = BS5950_ZyEff_RSSsection_Class3(_Section, fy, _option.UnitSystem, _ActionDisplay, _option)
                End Select
            ElseIf _SectionClass < BinaryResources.GetInt(2) Then
                ' Classes below GetInt(2) use the full Zyy.
                ZyyEff = _Section.Zyy
            ElseIf _SectionClass = BinaryResources.GetInt(15) Then
                ZyyEff = BinaryResources.GetDouble(8)
            End If
            ' Returns 0 when the class matches none of the three tests, or when the type matches
            ' no Case.
            Return ZyyEff
        End Function
#End Region
#End Region
    End Class
End Module
