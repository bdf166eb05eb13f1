Partial Friend Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Required flexural steel for one combination. As_calc comes from Return_As_calc, limits
        ''' are chosen by instance.GeneralType, then a bar count and provided area follow. Results
        ''' are appended to reportText and instancias.Formulas. For combo index resource 0 the value
        ''' stays in As_calc and is_proper gates the limit checks; other combos write the limited
        ''' value to como_out. is_proper is both input and output, and some paths Exit Sub before
        ''' any bar is chosen.
        ''' </summary>
        Public Sub Beams_Calculate_As_req(ByRef beam_in_data As SectionXmlHelper.ConcreteElement, ByRef i_combo As Integer, ByRef como_out As Double, ByRef reportText As String, ByRef code_type As ProjectInfoHelper.ProjectInfo2, ByRef instance As ConcreteCodeDefaults.ConcreteCode, ByRef is_proper As Boolean, ByRef instancias As FormulaFormatting.FractionBuilder)
            Dim Ft, As_provided, As_calc, As_ec2_max, As_ec8_min As Double
            Dim selected_bar_num As Integer
            Dim Bar_Name As String
            Dim IsTension As Boolean
            ' IsTension is assigned only here or in the next test; otherwise it keeps the Boolean
            ' default False.
            If beam_in_data.BottomLoads(i_combo).Mxx < BinaryResources.GetDouble(8) Then
                IsTension = BinaryResources.GetInt(0) <> 0
            End If
            ' This test uses <= and applies only to combos at resource indices 1 and 3. It assigns
            ' the same value as above, so it only adds the equal-to-constant case for those
            ' combos.
            If (i_combo = BinaryResources.GetInt(1) Or i_combo = BinaryResources.GetInt(3)) AndAlso beam_in_data.BottomLoads(i_combo).Mxx <= BinaryResources.GetDouble(8) Then
                IsTension = BinaryResources.GetInt(0) <> 0
            End If
            If i_combo = BinaryResources.GetInt(0) Then
                ' is_proper goes to Return_As_calc by reference, so it can change before the If
                ' below reads it.
                As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                reportText &= ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 62379) & As_calc & TextDecoder.Decode("", 61750) & code_type.Texture & TextDecoder.Decode("", 61643)
                If is_proper Then
                    ' These Case labels are the literals 1, 0 and 3, while the branch for other
                    ' combos uses resource integers.
                    Select Case instance.GeneralType
                        Case 1
                            As_ec8_min = ACI_BeamMinReinforcement(As_provided, As_calc, beam_in_data.ConcreteSections(i_combo).ConcreteStrength, beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, beam_in_data.ConcreteSections(i_combo), instancias, IsTension, instance, code_type)
                            If As_ec8_min < As_calc Then
                                As_calc = As_ec8_min
                            End If
                        Case 0
                            As_ec2_max = EC2_Return_As_max(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            As_ec8_min = EC2_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            ' The minimum is applied first and the maximum checked after it, so a
                            ' minimum above the maximum also ends in the failure exit.
                            If As_ec8_min > As_calc Then
                                As_calc = As_ec8_min
                            End If
                            If As_calc > As_ec2_max Then
                                ' is_proper is set from resource integer 1, and Exit Sub leaves
                                ' before any bar count or provided-area line is written.
                                is_proper = BinaryResources.GetInt(1) <> 0
                                Exit Sub
                            End If

                        Case 3
                            As_ec8_min = AS3600_2018_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            If As_ec8_min > As_calc Then
                                As_calc = As_ec8_min
                            End If
                            If As_calc > As_ec2_max Then
                                is_proper = BinaryResources.GetInt(1) <> 0
                                Exit Sub
                            End If
                    End Select
                    instancias.Formulas.Add(TextDecoder.Decode("", 63510) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 58468) & As_calc & TextDecoder.Decode("", 62836))
                    ' Beams_Return_Number_of_placed_bars also stores the count in Position2 of the
                    ' chosen reinforcement row.
                    Beams_Return_Number_of_placed_bars(beam_in_data, i_combo, selected_bar_num, Ft, Bar_Name, As_calc, instance, instancias, code_type)
                    If selected_bar_num < beam_in_data.ConcreteSections(i_combo).N_stirrup_legs Then
                        selected_bar_num = CInt(beam_in_data.ConcreteSections(i_combo).N_stirrup_legs)
                    End If
                    ' Example: 4 bars of 201.06 each give 804.24, rounded to resource integer 2
                    ' decimals for the report.
                    As_provided = selected_bar_num * Ft
                    As_provided = System.Math.Round(As_provided, BinaryResources.GetInt(2))
                    reportText &= TextDecoder.Decode("", 60329) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 60083) & As_provided & TextDecoder.Decode("", 61750) & code_type.Texture & TextDecoder.Decode("", 58865)
                    instancias.Formulas.Add(TextDecoder.Decode("", 63510) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2845)) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 60083) & As_provided & TextDecoder.Decode("", 60072))
                End If
                ' The first-combo path always ends here, whether or not is_proper was set.
                Exit Sub
            Else
                ' If GeneralType matches neither label, como_out keeps the value the caller passed
                ' in and is still reported and used for bars.
                Select Case instance.GeneralType
                    Case BinaryResources.GetInt(0)
                        As_ec8_min = ACI_BeamMinReinforcement(As_provided, As_calc, beam_in_data.ConcreteSections(i_combo).ConcreteStrength, beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, beam_in_data.ConcreteSections(i_combo), instancias, IsTension, instance, code_type)
                        As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                        is_proper = BinaryResources.GetInt(0) <> 0
                        ' Math.Min then Math.Max applies the minimum last, so it wins over the
                        ' upper cap. With a cap above 500 and a minimum of 300, 500 stays 500 and
                        ' 200 becomes 300.
                        como_out = Math.Min(As_calc, As_ec2_max)
                        como_out = Math.Max(como_out, As_ec8_min)
                        como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))

                    Case BinaryResources.GetInt(2)
                        As_ec8_min = AS3600_2018_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                        As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                        ' is_proper is overwritten after Return_As_calc, whatever that call left
                        ' in it.
                        is_proper = BinaryResources.GetInt(0) <> 0
                        como_out = Math.Min(As_calc, As_ec2_max)
                        como_out = Math.Max(como_out, As_ec8_min)
                        como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))

                End Select


                reportText &= TextDecoder.Decode("", 59712) & como_out & code_type.Texture & TextDecoder.Decode("", 61643)
                instancias.Formulas.Add(TextDecoder.Decode("", 63510) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 58468) & como_out & TextDecoder.Decode("", 62836))
                ' Unlike the first-combo path, there is no stirrup-leg floor in this method;
                ' Beams_Return_Number_of_placed_bars applies that floor itself.
                Beams_Return_Number_of_placed_bars(beam_in_data, i_combo, selected_bar_num, Ft, Bar_Name, como_out, instance, instancias, code_type)
                As_provided = selected_bar_num * Ft
                As_provided = System.Math.Round(As_provided, BinaryResources.GetInt(2))
                reportText &= TextDecoder.Decode("", 60329) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 60083) & As_provided & TextDecoder.Decode("", 61750) & code_type.Texture & TextDecoder.Decode("", 58865)
                instancias.Formulas.Add(TextDecoder.Decode("", 63510) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2845)) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 60083) & As_provided & TextDecoder.Decode("", 60072))
            End If
        End Sub

        ''' <summary>
        ''' Follows the same flow as Beams_Calculate_As_req with its own report strings. For other
        ''' combos, however, case 0 branches on BarSize, and both case 0 and case 3 check is_proper
        ''' after Return_As_calc before limiting.
        ''' </summary>
        Public Sub ConcreteSection_Calculate_As_req(ByRef beam_in_data As SectionXmlHelper.ConcreteElement, ByRef i_combo As Integer, ByRef como_out As Double, ByRef reportText As String, ByRef code_type As ProjectInfoHelper.ProjectInfo2, ByRef instance As ConcreteCodeDefaults.ConcreteCode, ByRef is_proper As Boolean, ByRef instancias As FormulaFormatting.FractionBuilder)
            Dim Ft, As_provided, As_calc, As_ec2_max, As_ec8_min As Double
            Dim selected_bar_num As Integer
            Dim Bar_Name As String
            Dim IsTension As Boolean
            If beam_in_data.BottomLoads(i_combo).Mxx < BinaryResources.GetDouble(8) Then
                IsTension = BinaryResources.GetInt(0) <> 0
            End If
            If (i_combo = BinaryResources.GetInt(1) Or i_combo = BinaryResources.GetInt(3)) AndAlso beam_in_data.BottomLoads(i_combo).Mxx <= BinaryResources.GetDouble(8) Then
                IsTension = BinaryResources.GetInt(0) <> 0
            End If
            If i_combo = BinaryResources.GetInt(0) Then
                As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                reportText &= ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 63650) & As_calc & TextDecoder.Decode("", 61133) & code_type.Texture & TextDecoder.Decode("", 62992)
                If is_proper Then
                    Select Case instance.GeneralType
                        Case 1
                            As_ec8_min = ACI_BeamMinReinforcement(As_provided, As_calc, beam_in_data.ConcreteSections(i_combo).ConcreteStrength, beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, beam_in_data.ConcreteSections(i_combo), instancias, IsTension, instance, code_type)
                            If As_ec8_min < As_calc Then
                                As_calc = As_ec8_min
                            End If
                        Case 0
                            As_ec2_max = EC2_Return_As_max(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            As_ec8_min = EC2_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            If As_ec8_min > As_calc Then
                                As_calc = As_ec8_min
                            End If
                            If As_calc > As_ec2_max Then
                                is_proper = BinaryResources.GetInt(1) <> 0
                                Exit Sub
                            End If

                        Case 3
                            As_ec8_min = AS3600_2018_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                            If As_ec8_min > As_calc Then
                                As_calc = As_ec8_min
                            End If
                            If As_calc > As_ec2_max Then
                                is_proper = BinaryResources.GetInt(1) <> 0
                                Exit Sub
                            End If
                    End Select
                    instancias.Formulas.Add(TextDecoder.Decode("", 61613) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 62720) & As_calc & TextDecoder.Decode("", 62591))
                    Beams_Return_Number_of_placed_bars(beam_in_data, i_combo, selected_bar_num, Ft, Bar_Name, As_calc, instance, instancias, code_type)
                    If selected_bar_num < beam_in_data.ConcreteSections(i_combo).N_stirrup_legs Then
                        selected_bar_num = CInt(beam_in_data.ConcreteSections(i_combo).N_stirrup_legs)
                    End If
                    As_provided = selected_bar_num * Ft
                    As_provided = System.Math.Round(As_provided, BinaryResources.GetInt(2))
                    reportText &= TextDecoder.Decode("", 63350) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 58693) & As_provided & TextDecoder.Decode("", 61133) & code_type.Texture & TextDecoder.Decode("", 59190)
                    instancias.Formulas.Add(TextDecoder.Decode("", 61613) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2845)) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 58693) & As_provided & TextDecoder.Decode("", 63053))
                End If
                Exit Sub
            Else
                Select Case instance.GeneralType
                    Case 1
                        As_ec8_min = ACI_BeamMinReinforcement(As_provided, As_calc, beam_in_data.ConcreteSections(i_combo).ConcreteStrength, beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, beam_in_data.ConcreteSections(i_combo), instancias, IsTension, instance, code_type)
                        As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                        is_proper = BinaryResources.GetInt(0) <> 0
                        como_out = Math.Min(As_calc, As_ec2_max)
                        como_out = Math.Max(como_out, As_ec8_min)
                        como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))
                    Case 0
                        ' BarSize is compared as a string against resource integers 1 and 0 passed
                        ' through CStr. Any other value assigns nothing, and the report then shows
                        ' como_out as passed in.
                        Select Case BarSize
                            Case CStr(BinaryResources.GetInt(1))
                                As_ec2_max = EC2_Return_As_max(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                                As_ec8_min = EC2_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                                As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                                If is_proper Then
                                    ' Exceeding the maximum sets is_proper from resource integer 1
                                    ' and leaves without writing the required-area line.
                                    If As_calc > As_ec2_max Then
                                        is_proper = BinaryResources.GetInt(1) <> 0
                                        Exit Sub
                                    Else
                                        is_proper = BinaryResources.GetInt(0) <> 0
                                        como_out = Math.Min(As_calc, As_ec2_max)
                                        como_out = Math.Max(como_out, As_ec8_min)
                                        como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))
                                    End If
                                Else
                                    ' When Return_As_calc left is_proper False, the method exits
                                    ' with no report line and como_out unchanged.
                                    Exit Sub
                                End If
                            Case CStr(BinaryResources.GetInt(0))
                                ' This path computes the EC8 minimum, then runs
                                ' Calc_Final_pmin_EC8 and Calc_maximun_bar_diameter_for_Beam, all
                                ' before Return_As_calc.
                                As_ec8_min = Return_As_min_calc_EC8(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                                Calc_Final_pmin_EC8(beam_in_data.ConcreteSections(i_combo), As_ec8_min, instancias, IsTension)
                                Calc_maximun_bar_diameter_for_Beam(beam_in_data, SectionModule.BarSizesMetric, SectionModule.ConcreteGrades, instance, reportText, instancias, code_type)
                                As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                                If is_proper Then
                                    ' There is no upper cap on this path; the larger of As_calc
                                    ' and the EC8 minimum is kept.
                                    como_out = Math.Max(As_calc, As_ec8_min)
                                    como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))
                                Else
                                    Exit Sub
                                End If

                        End Select


                    Case 3
                        As_ec8_min = AS3600_2018_Return_As_min(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instancias, IsTension)
                        As_calc = Return_As_calc(beam_in_data.ConcreteSections(i_combo), reportText, code_type, instance, is_proper, instancias, beam_in_data.BottomLoads(i_combo).Mxx, IsTension, BinaryResources.GetInt(1) <> 0)
                        ' Same gate as the EC2 path: a False is_proper exits silently, and
                        ' exceeding the maximum fails.
                        If is_proper Then
                            If As_calc > As_ec2_max Then
                                is_proper = BinaryResources.GetInt(1) <> 0
                                Exit Sub
                            Else
                                is_proper = BinaryResources.GetInt(0) <> 0
                                como_out = Math.Min(As_calc, As_ec2_max)
                                como_out = Math.Max(como_out, As_ec8_min)
                                como_out = System.Math.Round(como_out, BinaryResources.GetInt(2))
                            End If
                        Else
                            Exit Sub
                        End If

                End Select


                ' All non-exiting branches converge here, so como_out must hold the final rounded
                ' area by this point.
                reportText &= TextDecoder.Decode("", 60729) & como_out & code_type.Texture & TextDecoder.Decode("", 62992)
                instancias.Formulas.Add(TextDecoder.Decode("", 61613) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 62720) & como_out & TextDecoder.Decode("", 62591))
                Beams_Return_Number_of_placed_bars(beam_in_data, i_combo, selected_bar_num, Ft, Bar_Name, como_out, instance, instancias, code_type)
                As_provided = selected_bar_num * Ft
                As_provided = System.Math.Round(As_provided, BinaryResources.GetInt(2))
                reportText &= TextDecoder.Decode("", 63350) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 58693) & As_provided & TextDecoder.Decode("", 61133) & code_type.Texture & TextDecoder.Decode("", 59190)
                instancias.Formulas.Add(TextDecoder.Decode("", 61613) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2845)) & selected_bar_num & Bar_Name & TextDecoder.Decode("", 58693) & As_provided & TextDecoder.Decode("", 63053))
            End If
        End Sub

        ''' <summary>
        ''' Decides the number of bars for calc_as. It first refreshes Flags(i_combo) from the top
        ''' load's Mxx, then takes the area and name from bottom or top row index 1 accordingly. The
        ''' area gives a rounded-up count; ACI codes may raise it to meet spacing, and the
        ''' stirrup-leg count is the floor. The result is returned through bar_num and also stored
        ''' in that row's Position2.
        ''' </summary>
        Public Sub Beams_Return_Number_of_placed_bars(ByRef beam_in_data As SectionXmlHelper.ConcreteElement, ByRef i_combo As Integer, ByRef bar_num As Integer, ByRef Ft As Double, ByRef BarName As String, ByRef calc_as As Double, ByRef instance As ConcreteCodeDefaults.ConcreteCode, ByRef instancias As FormulaFormatting.FractionBuilder,
                                      ByRef code_type As ProjectInfoHelper.ProjectInfo2)
            ' Flags(i_combo) is rewritten on every call, so it always reflects the latest top-load
            ' moment for this combo.
            beam_in_data.Flags(i_combo) = Get_If_Top_Reinforcement(beam_in_data.TopLoads(i_combo).Mxx)
            If beam_in_data.Flags(i_combo) = False Then
                Ft = beam_in_data.ConcreteSections(i_combo).RSbot(BinaryResources.GetInt(1)).Bar.SteelArea
                BarName = beam_in_data.ConcreteSections(i_combo).RSbot(BinaryResources.GetInt(1)).Bar.Name
            Else
                Ft = beam_in_data.ConcreteSections(i_combo).RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                BarName = beam_in_data.ConcreteSections(i_combo).RStop(BinaryResources.GetInt(1)).Bar.Name
            End If
            ' An Ft of zero makes rest infinite, and the later Integer assignment throws
            ' OverflowException.
            Dim rest As Double = calc_as / Ft
            ' A whole quotient is kept as is; otherwise resource constant 9 is added to its Int
            ' part. Int floors, so 3.0 stays 3 while 3.2 becomes 3 plus the constant.
            If Int(rest) = rest Then
                bar_num = Int(rest)
            Else
                bar_num = Int(rest) + BinaryResources.GetDouble(9)
            End If
            ' The spacing check runs only when instance.IsACI is set.
            If instance.IsACI Then
                'CUMPLEN CON LA SEPARACION
                Dim r_c, ACI_S As Double
                If beam_in_data.Flags(i_combo) = False Then
                    r_c = beam_in_data.ConcreteSections(i_combo).RSbot(BinaryResources.GetInt(1)).CentreCoord
                    ACI_S = ACI_MaxTensileBarSpacing(beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, r_c, beam_in_data.ConcreteSections(i_combo).RSbot(BinaryResources.GetInt(1)).Bar, instancias, code_type)
                Else
                    r_c = beam_in_data.ConcreteSections(i_combo).RStop(BinaryResources.GetInt(1)).CentreCoord
                    ACI_S = ACI_MaxTensileBarSpacing(beam_in_data.ConcreteSections(i_combo).SteelYieldStrength, r_c, beam_in_data.ConcreteSections(i_combo).RStop(BinaryResources.GetInt(1)).Bar, instancias, code_type)
                End If
                'primer calculo
                Dim rest2 As Double = (beam_in_data.ConcreteSections(i_combo).WebThickness - BinaryResources.GetDouble(DepthDivisor) * r_c) / ACI_S
                'redondear hacia arriba 
                If Int(rest2) <> rest2 Then
                    rest2 += BinaryResources.GetDouble(9)
                End If
                ' rest2 keeps its fraction after the addition, so assigning the Double from
                ' Math.Max back to the Integer bar_num rounds to nearest, with ties going to even.
                bar_num = Math.Max(bar_num, rest2)
            End If
            ' The count is never below N_stirrup_legs, whatever the area or spacing gave.
            If bar_num < beam_in_data.ConcreteSections(i_combo).N_stirrup_legs Then
                bar_num = beam_in_data.ConcreteSections(i_combo).N_stirrup_legs
            End If
            ' The count is stored in Position2 of the same row whose bar area set Ft.
            If beam_in_data.Flags(i_combo) = False Then
                beam_in_data.ConcreteSections(i_combo).RSbot(BinaryResources.GetInt(1)).Position2 = bar_num
            Else
                beam_in_data.ConcreteSections(i_combo).RStop(BinaryResources.GetInt(1)).Position2 = bar_num
            End If
        End Sub

    End Class

End Module
