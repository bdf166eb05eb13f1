Partial Module ShearDesign


    Partial Class ShearCalculator


        ''' <summary>
        ''' fcd for the section at index s_count is sSteel × CompStep × ConcreteStrength /
        ''' gammaConc, rounded to three decimals; for example 1 × 0.85 × 30 / 1.5 gives 17.0. A
        ''' report line built around the rounded value is added to ocr.Formulas only when IsActive
        ''' is set. The returned value is the same either way.
        ''' </summary>
        Function Return_Fcd_with_string(ByRef common As SectionXmlHelper.ConcreteElement, ByRef s_count As Integer, ByRef gammaConc As Double, ByRef CompStep As Double,
                                        ByRef sSteel As Double, ByRef ocr As FormulaFormatting.FractionBuilder) As Double

            Dim fcd As Double

            fcd = sSteel * CompStep * common.ConcreteSections(s_count).ConcreteStrength / gammaConc
            fcd = Math.Round(fcd, 3)

            If IsActive Then

                Dim ocString As String = ZEA.Formation.Langify(HN, 3) & " = " & Math.Round(fcd, 3) & ZEA.Formation.Langify(HN, 4)

                ocr.Formulas.Add(ocString)

            End If

            Return fcd

        End Function
        ''' <summary>
        ''' Uses the same fcd formula and rounding, but takes the characteristic strength directly.
        ''' It needs no element or index and adds nothing to a report.
        ''' </summary>
        Function Return_Fcd(ByVal fconc As Double, ByRef gammaConc As Double,
                            ByRef CompStep As Double, ByRef sSteel As Double) As Double

            Dim fcd As Double

            fcd = sSteel * CompStep * fconc / gammaConc
            fcd = Math.Round(fcd, 3)

            Return fcd

        End Function
        ''' <summary>
        ''' Reads the yield strength from material.SteelYieldStrength and delegates to
        ''' Return_Fyd_base, so the code-specific factor rule there applies unchanged.
        ''' </summary>
        Function Return_Fyd(ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef material As SectionModule.ConcreteSection,
                            ByRef gammaSteel As Double, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double

            Return Return_Fyd_base(CurrentSpecs, material.SteelYieldStrength, gammaSteel, c_Code)

        End Function
        Function Return_Fyd(ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef fy As Double,
                                     ByRef gammaSteel As Double, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double

            Return Return_Fyd_base(CurrentSpecs, fy, gammaSteel, c_Code)

        End Function
        ''' <summary>
        ''' Divides yield by the partial factor with no code lookup and rounds to three decimals;
        ''' 500 / 1.15 gives 434.783.
        ''' </summary>
        Function Return_Fyd(ByRef sSteel As Double, ByRef gammaSteel As Double) As Double
            Return Math.Round(sSteel / gammaSteel, 3)
        End Function
        ''' <summary>
        ''' Shared core of the Return_Fyd overloads. The passed gammaSteel is used unless
        ''' CurrentSpecs.Index is 1; in that case Return_gammaSteel(fy, c_Code) supplies the factor
        ''' and overrides the argument. The result is fy / factor, rounded to three decimals.
        ''' </summary>
        Function Return_Fyd_base(ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef fy As Double, ByRef gammaSteel As Double, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double

            Dim gs As Double

            ' Working on a copy keeps the caller's ByRef gammaSteel unchanged when the Index 1
            ' branch replaces the factor.
            gs = gammaSteel

            If CurrentSpecs.Index = 1 Then
                gs = CurrentSpecs.Return_gammaSteel(fy, c_Code)
            End If

            Return Math.Round(fy / gs, 3)

        End Function
        ''' <summary>
        ''' Computes fyd through Return_Fyd_base and records it in ocr as a two-parameter fraction.
        ''' Unlike the other reporting members here, this one writes the fraction without checking
        ''' IsActive.
        ''' </summary>
        Function Return_Fyd(ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef fy As Double, ByRef gammaSteel As Double, ByRef ocr As FormulaFormatting.FractionBuilder, ByRef c_code As ProjectInfoHelper.ProjectInfo2) As Double

            'caclulate fyd 

            Dim fyd As Double = Return_Fyd_base(CurrentSpecs, fy, gammaSteel, c_code)

            'print the fyd

            Call ocr.Add_TwoParameterFraction(LNG.Get_Laced_Member_Str(1), ZEA.Formation.Langify(HN, 3),
                                              LNG.Get_Laced_Member_Str(1), LNG.Get_Laced_Member_Str(3),
                                              GeometryHelpers.ConfigTextNine, "=", Math.Round(fyd, 3), c_code.Solvent)

            Return fyd

        End Function
        ''' <summary>
        ''' Yield strength comes from the section at s_count. CompStep is passed in the gammaSteel
        ''' position of Return_Fyd_base, so it is the divisor unless CurrentSpecs.Index is 1.
        ''' </summary>
        Function Return_Fyd_with_string(ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef common As SectionXmlHelper.ConcreteElement, ByRef s_count As Integer, ByRef CompStep As Double, ByRef ocr As FormulaFormatting.FractionBuilder, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fyd As Double
            fyd = Return_Fyd_base(CurrentSpecs, common.ConcreteSections(s_count).SteelYieldStrength, CompStep, c_Code)

            If IsActive Then

                Dim ocString As String = "fYd= " & Math.Round(fyd, 3) & "=355/1.05"

                ocr.Formulas.Add(ocString)

            End If

            Return fyd
        End Function
        ''' <summary>
        ''' K = |NEd × Scale| / (b × d² × fcd × Ratio), with b from Return_b and d from Return_D.
        ''' For example, 1.2e8 over 300 × 450² × 17 × 1 = 1.03275e9 gives about 0.116. Besides
        ''' returning K, it sets ShearWall, which the callers here read to decide whether an area is
        ''' computed.
        ''' </summary>
        Function Return_K(ByRef Beam As SectionModule.ConcreteSection,
                          ByRef Beam_String As String,
                          ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode,
                          ByRef ShearWall As Boolean,
                          ByRef ocr As FormulaFormatting.FractionBuilder,
                          ByRef NEd As Double,
                          ByRef sSway As Boolean, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double


            Dim K As Double
            Dim fcd As Double
            Dim b As Double
            Dim d As Double


            fcd = Return_Fcd(Beam, CurrentSpecs.gConc, CurrentSpecs.TensionStrength, CurrentSpecs.ShearLimit)
            b = Return_b(Beam, sSway)
            d = Return_D(Beam)

            K = Math.Abs(NEd * c_Code.Scale) / (b * d ^ 2 * fcd * c_Code.Ratio)

            ' Trace text is appended to Beam_String on every call; only the ocr copy depends on
            ' IsActive.
            Beam_String = Beam_String & ZEA.Formation.Langify(HN, 39) & Math.Abs(NEd) & ZEA.Formation.Langify(HN, 40) &
             ZEA.Formation.Langify(HN, 41) & b & ZEA.Formation.Langify(HN, 48) & ZEA.Formation.Langify(HN, 42) & d &
            ZEA.Formation.Langify(HN, 43) & ZEA.Formation.Langify(HN, 47) & fcd & ")=" & Math.Round(K, 3) & " "

            If IsActive Then

                Dim ocString As String = ZEA.Formation.Langify(HN, 39)

                ocString = ocString & " " & Math.Abs(NEd) & ZEA.Formation.Langify(HN, 40) &
             ZEA.Formation.Langify(HN, 41) & b & ZEA.Formation.Langify(HN, 48) & ZEA.Formation.Langify(HN, 42) & d &
            ZEA.Formation.Langify(HN, 43) & ZEA.Formation.Langify(HN, 47) & fcd & ")=" & Math.Round(K, 3) & " "


                ocr.Formulas.Add(ocString)

            End If

            ' ShearWall is True only for 0 ≤ K ≤ 0.6, limits included. K = 0.116 gives True and K
            ' = 0.65 gives False.
            If (K < 0) Or (K > 0.6) Then
                ShearWall = False
            Else
                ShearWall = True
            End If

            Return K

        End Function
        ''' <summary>
        ''' Returns the Mxx of TopLoads item 0, 1 or 2, matching counter. Any other counter leaves
        ''' the Select and returns 0, the Double default.
        ''' </summary>
        Function Return_Beam_M(ByRef common As SectionXmlHelper.ConcreteElement, ByRef counter As Integer) As Double

            Select Case counter
                Case Is = 0
                    Return common.TopLoads.Item(0).Mxx
                Case Is = 1
                    Return common.TopLoads.Item(1).Mxx
                Case Is = 2
                    Return common.TopLoads.Item(2).Mxx
            End Select

        End Function
        ''' <summary>
        ''' d is the section height minus the CentreCoord of the first RStop entry; a height of 500
        ''' with a coordinate of 50 gives 450.
        ''' </summary>
        Function Return_D(ByRef common As SectionXmlHelper.ConcreteElement, ByRef counter As Integer) As Double

            Dim h As Double = common.ConcreteSections(counter).Height
            Dim cover As Double = common.ConcreteSections(counter).RStop(0).CentreCoord

            Return h - cover

        End Function
        Function Return_D(ByRef Beam As SectionModule.ConcreteSection) As Double

            Dim h As Double = Beam.Height
            Dim cover As Double = Beam.RStop(0).CentreCoord

            Return h - cover

        End Function
        ''' <summary>
        ''' Return_K sets ShearWall. Only when it is True is minFlex overwritten with 13.87K² −
        ''' 0.2105K + 0.126, rounded to three decimals; otherwise minFlex keeps the caller's value.
        ''' K = 0.1 gives about 0.244.
        ''' </summary>
        Sub Temp_Beam_longit_reinforcement_calc(ByRef Beam As SectionModule.ConcreteSection,
                                                ByRef minFlex As Double,
                                                ByRef Beam_String As String, ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode, ByRef ShearWall As Boolean, ByRef ocr As FormulaFormatting.FractionBuilder, ByRef NEd As Double, ByRef sSway As Boolean, ByRef c_Code As ProjectInfoHelper.ProjectInfo2)


            Dim K As Double


            K = Return_K(Beam, Beam_String, CurrentSpecs, ShearWall, ocr, NEd, sSway, c_Code)


            If ShearWall = True Then

                minFlex = 13.87 * K ^ 2 - 0.2105 * K + 0.126
                minFlex = Math.Round(minFlex, 3)

            End If


        End Sub
        ''' <summary>
        ''' For sections whose Type is not 4, the coefficient from
        ''' Temp_Beam_longit_reinforcement_calc becomes an area. For Type 4, Calc_As_col_req writes
        ''' the area straight into K. Both paths set ShearWall, and False returns 0 with no trace
        ''' text.
        ''' </summary>
        Function Return_As_calc(ByRef Beam As SectionModule.ConcreteSection,
                                ByRef Beam_string As String,
                                ByRef c_Code As ProjectInfoHelper.ProjectInfo2, ByRef CurrentSpecs As ConcreteCodeDefaults.ConcreteCode,
                                ByRef ShearWall As Boolean, ByRef ocr As FormulaFormatting.FractionBuilder,
                                ByRef NEd As Double,
                                ByRef sSway As Boolean, Optional ByVal Throw_error As Boolean = False) As Double

            'this function calculates the tension reinforcement on main axis

            Dim K As Double
            Dim fcd As Double
            Dim b As Double
            Dim d As Double
            Dim fyd As Double
            Dim As_calc As Double

            If Beam.Type <> 4 Then

                ' K is passed ByRef as minFlex, so afterwards it holds the quadratic coefficient
                ' rather than the ratio computed inside Return_K.
                Call Temp_Beam_longit_reinforcement_calc(Beam,
                                                         K,
                                                         Beam_string, CurrentSpecs, ShearWall, ocr, NEd, sSway, c_Code)


            Else

                Call Calc_As_col_req(Beam, K, Beam_string, c_Code, CurrentSpecs, ShearWall, ocr, 0, 0, NEd, 1, Throw_error)

            End If

            If ShearWall = False Then

                As_calc = 0

            Else

                ' This fcd uses AuxStrength, while Return_K used TensionStrength, so the two fcd
                ' values can differ.
                fcd = Return_Fcd(Beam, CurrentSpecs.gConc, CurrentSpecs.AuxStrength, CurrentSpecs.ShearLimit)
                b = Return_b(Beam, sSway)
                d = Return_D(Beam)
                fyd = Return_Fyd(CurrentSpecs, Beam, CurrentSpecs.gSteel, c_Code)

                If Beam.Type <> 4 Then

                    ' Coefficient 0.244, b = 300, d = 450, fcd = 17 and fyd = 434.783 give 0.244 ×
                    ' 300 × 450 × 17 / 434.783 ≈ 1288.
                    As_calc = K * b * d * fcd / fyd

                Else

                    As_calc = K

                End If

                ' IsACI is tested first, so ACI wins if both flags are set. EC2 scales by 9 /
                ' ShearLimit, and any other code leaves the area unscaled.
                If CurrentSpecs.IsACI Then

                    As_calc = As_calc * FormulaFormatting.AciAsFactor

                ElseIf CurrentSpecs.IsEC2 Then

                    As_calc = As_calc * (9 / CurrentSpecs.ShearLimit)

                End If

                As_calc = Math.Round(As_calc, 3)

                Beam_string = Beam_string & ZEA.Formation.Langify(HN, 56)

                Beam_string = Beam_string & " " & As_calc & "=" & c_Code.Texture &
                ZEA.Formation.Langify(HN, 58)

                If IsActive = True Then

                    ocr.Formulas.Add(ZEA.Formation.Langify(HN, 62) & "[" &
                    ReportModule.SelectConfigTextByIndex(9) & "]")

                    ocr.Formulas.Add(ZEA.Formation.Langify(HN, 61) & As_calc & ZEA.Formation.Langify(HN, 45))

                End If


            End If

            Return As_calc

        End Function
        ''' <summary>
        ''' As,min = 0.26 × fctm × b × d / fyk, rounded to three decimals; fctm 2.9, b 300, d 450
        ''' and fyk 500 give 203.58. fyk is the section's own yield strength, not a design value.
        ''' Trace text always reaches BeamString, but formulas reach _ocr only when IsActive is set.
        ''' </summary>
        Function Return_As_min_calc(ByRef Beam As SectionModule.ConcreteSection,
                                    ByRef BeamString As String, ByRef c_Code As ProjectInfoHelper.ProjectInfo2, ByRef _ocr As FormulaFormatting.FractionBuilder, ByRef sSway As Boolean) As Double

            Dim As_min As Double
            Dim b As Double
            Dim fyk As Double
            Dim fctm As Double
            Dim d As Double

            b = Return_b(Beam, sSway)
            fyk = Beam.SteelYieldStrength
            fctm = Return_Fctm(Beam, c_Code)
            d = Return_D(Beam)

            As_min = 0.26 * fctm * b * d / fyk
            As_min = Math.Round(As_min, 3)

            BeamString = BeamString & ZEA.Formation.Langify(HN, 86)

            BeamString = BeamString & " " & As_min & "=0.26" & c_Code.Texture &
            ZEA.Formation.Langify(HN, 87)

            If IsActive Then

                _ocr.Formulas.Add(ZEA.Formation.Langify(HN, 90) & "[" &
                    ReportModule.SelectConfigTextByIndex(9) & "]")
                _ocr.Formulas.Add(ZEA.Formation.Langify(HN, 89) & As_min & ZEA.Formation.Langify(HN, 88))

            End If

            Return_As_min_calc = As_min

        End Function
        ''' <summary>
        ''' Ratio is 0.26 × fctm / fyk rounded to three decimals, so fctm 2.9 and fyk 500 give
        ''' 0.001508, kept as 0.002. When sSway is True nothing runs and the Double default 0 is
        ''' returned.
        ''' </summary>
        Function Return_pmin(ByRef Beam As SectionModule.ConcreteSection, ByRef BeamString As String, ByRef _ocr As FormulaFormatting.FractionBuilder, ByRef ShearWall As Boolean, ByRef sSway As Boolean, ByRef c_Code As ProjectInfoHelper.ProjectInfo2) As Double

            Dim pmin As Double
            Dim b As Double
            Dim fyk As Double
            Dim fctm As Double
            Dim d As Double

            If Not sSway Then

                fyk = Beam.SteelYieldStrength
                fctm = Return_Fctm(Beam, c_Code)
                b = Return_b(Beam, ShearWall)
                d = Return_D(Beam)

                pmin = 0.26 * fctm / fyk
                pmin = Math.Round(pmin, 3)

                BeamString = BeamString & ZEA.Formation.Langify(HN, 86)

                BeamString = BeamString & " " & pmin & ZEA.Formation.Langify(HN, 90) &
                ZEA.Formation.Langify(HN, 88)

                If IsActive Then

                    _ocr.Formulas.Add(ZEA.Formation.Langify(HN, 98) & "[" &
                        ReportModule.SelectConfigTextByIndex(9) & "]")
                    _ocr.Formulas.Add(ZEA.Formation.Langify(HN, 97) & pmin & "]")

                End If

                Return_pmin = pmin

            End If

        End Function

    End Class


End Module
