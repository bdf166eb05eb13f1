Imports MathNet.Numerics.LinearAlgebra
Imports DevExpress.XtraPrinting.Native.WebClientUIControl
Imports OpenTK.Graphics.OpenGL

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Designs one beam's longitudinal reinforcement. After the report heading,
        ''' Beams_Calculate_As_req runs for the top, middle and bottom section groups in that order,
        ''' passing the literal 0, 2 or 1 and the matching rebar spec held on this calculator. The
        ''' diameter limits, compressed-side reinforcement and minimum-diameter recheck are then
        ''' applied to the beam as a whole. Every zone uses the concrete code
        ''' SlabDesign.MaterialCodes(Me.BarCount3).
        ''' </summary>
        Public Sub Calculate_Beam_longitudinal_reinf_EC8(ByRef beam As SectionXmlHelper.ConcreteElement, ByRef sect As ConcreteCodeDefaults.ConcreteCode, ByRef calculate_second_layer As Boolean, ByRef pr As FormulaFormatting.FractionBuilder, ByRef Bars_Data As ProjectInfoHelper.ProjectInfo2) ' σχεδεσμεται η διατομη της δοκου

            Dim Longitudinal_Diameter As Double

            ' Any exception from the zone calculations or the follow-up steps is shown in a
            ' message box and swallowed, so Calculate_Frame_EC8 still goes on to generate detailed
            ' sections for this beam.
            Try


                pr.Formulas.Add(TextDecoder.Decode("", 59630))
                pr.Formulas.Add(TextDecoder.Decode("", 61406) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2939)) & beam.Label & TextDecoder.Decode("", 59162))
                pr.Formulas.Add(TextDecoder.Decode("", 61406) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2846)) & TextDecoder.Decode("", 59162))
                pr.Formulas.Add(TextDecoder.Decode("", 58393))
                pr.Formulas.Add(TextDecoder.Decode("", 61406) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2847)) & TextDecoder.Decode("", 59162))
                pr.Formulas.Add(TextDecoder.Decode("", 60567))


                Call Beams_Calculate_As_req(beam, 0, beam.TopSections, Me.TopRebarSpec, Bars_Data, SlabDesign.MaterialCodes(Me.BarCount3), calculate_second_layer, pr)
                pr.Formulas.Add(TextDecoder.Decode("", 59630))
                pr.Formulas.Add(TextDecoder.Decode("", 61406) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2848)) & TextDecoder.Decode("", 59162))

                pr.Formulas.Add(TextDecoder.Decode("", 60567))
                ' The middle zone is computed between top and bottom, so the report lists it
                ' second even though its code is 2.
                Call Beams_Calculate_As_req(beam, 2, beam.MidSections, Me.MidRebarSpec, Bars_Data, SlabDesign.MaterialCodes(Me.BarCount3), calculate_second_layer, pr)
                pr.Formulas.Add(TextDecoder.Decode("", 59630))
                pr.Formulas.Add(TextDecoder.Decode("", 61406) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2849)) & TextDecoder.Decode("", 59162))
                pr.Formulas.Add(TextDecoder.Decode("", 60539))
                Call Beams_Calculate_As_req(beam, 1, beam.BottomSections, Me.BottomRebarSpec, Bars_Data, SlabDesign.MaterialCodes(Me.BarCount3), calculate_second_layer, pr)

                ' These three steps run only after all three zones have been computed, since each
                ' takes the whole beam. Longitudinal_Diameter is handed only to the first of them.
                Call Find_maximum_minimum_Rebar_diameter_EC8(beam, Longitudinal_Diameter)
                Call pass_reinf_to_compressed_section(beam)
                Call Recheck_All_Sections_And_Pass_Minimum_Diameter_if_less_than_Minimum(beam)


            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        End Sub


        ''' <summary>
        ''' Runs the EC8 frame design in a fixed order. It prints the input data and designs the
        ''' beams. It then runs the capacity check at joints 0 and 1 and designs the columns
        ''' attached to each joint from the maxima returned. Finally it designs shear reinforcement
        ''' for all beams and then all columns. Column design at a joint depends on the values
        ''' Capacity_design_EC8_for_each_joint returns, so each joint check must precede the column
        ''' loops that use its results.
        ''' </summary>
        Public Sub Calculate_Frame_EC8(ByRef calculate_second_layer As Boolean, ByRef calculate_shear_links As Boolean, ByRef pr As FormulaFormatting.FractionBuilder, ByRef Beam_Moment_resisting_frames As MaterialRoutines.Material(), ByRef Column_Moment_resisting_frames As MaterialRoutines.Material(), ByRef Bars_Data As ProjectInfoHelper.ProjectInfo2, ByRef rtf As CountryLookup.ProjectModel, Optional ByVal code As ConcreteCodeDefaults.ConcreteCode = Nothing)

            Dim ly, ix, kz, p As Integer
            Dim c As New ConcreteCodeDefaults.ConcreteCode

            ' A code passed in explicitly overrides the default
            ' SlabDesign.MaterialCodes(Me.BarCount3); the New instance created above is replaced
            ' either way.
            c = If(code, SlabDesign.MaterialCodes(Me.BarCount3))
            Dim frame_Bars_Data As ProjectInfoHelper.ProjectInfo2
            Dim reinf_text As String
            Dim reinf_flag As Boolean
            Dim ceq_tm1, ceq_tm2, ceq_tm3, ceq_tm4 As Double
            Dim ext_Bars_Data, int_Bars_Data, check_joints As Boolean
            ' All four capacity results start from the same GetDouble(3) seed that
            ' Capacity_design_EC8_for_each_joint uses for its maxima and that the tests below
            ' compare against. A joint check that returns early therefore leaves them at the seed,
            ' and the top-column design for that joint is skipped.
            ceq_tm1 = BinaryResources.GetDouble(3)
            ceq_tm2 = BinaryResources.GetDouble(3)
            ceq_tm3 = BinaryResources.GetDouble(3)
            ceq_tm4 = BinaryResources.GetDouble(3)
            ext_Bars_Data = False
            int_Bars_Data = False
            check_joints = False
            ' check_joints is true only when DefaultJointIndex is 0. It is passed as the
            ' resistance option of the joint checks and to both shear routines.
            If JointStore.DefaultJointIndex = 0 Then
                check_joints = True
            End If
            ' frame_Bars_Data feeds the input report, the joint checks and column design, while
            ' beam design, detailing and shear take Bars_Data directly.
            frame_Bars_Data = Bars_Data

            Call Create_input_data_for_all_frame_objects(frame_Bars_Data, pr, c)

            If SectionModule.BarSizes IsNot Nothing Then ' υπαρχουν δοκοι 
                ly = SectionModule.BarSizes.GetUpperBound(0)
                ' When DefaultJointIndex is 1, only the first beam gets the full longitudinal
                ' design and detailing. The remaining beams get Generate_DetailedSectionsSimple
                ' from their first section's Type, with no longitudinal calculation. Any other
                ' value designs every beam fully.
                If JointStore.DefaultJointIndex <> 1 Then

                    For ix = 0 To ly Step 1
                        Call Calculate_Beam_longitudinal_reinf_EC8(SectionModule.BarSizes(ix), c, calculate_second_layer, pr, Bars_Data)
                        SectionModule.BarSizes(ix).Generate_DetailedSections(SectionModule.PrimarySections, 0, False, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                    Next

                Else

                    ix = 0
                    Call Calculate_Beam_longitudinal_reinf_EC8(SectionModule.BarSizes(ix), c, calculate_second_layer, pr, Bars_Data)
                    SectionModule.BarSizes(ix).Generate_DetailedSections(SectionModule.PrimarySections, 0, False, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                    If ly > 1 Then
                        For ix = 1 To ly Step 1
                            SectionModule.BarSizes(ix).Generate_DetailedSectionsSimple(SectionModule.BarSizes(ix).ConcreteSections(0).Type, False, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                        Next

                    End If

                End If

            End If
            If SectionModule.BarSizesMetric IsNot Nothing Then
                p = SectionModule.BarSizesMetric.GetUpperBound(0)

                ' For joint 0, the top and bottom maxima come back in ceq_tm1 and ceq_tm2 and the
                ' found flags in ext_Bars_Data and int_Bars_Data. calculate_second_layer and
                ' check_joints fill the omega and resistance option parameters.
                Capacity_design_EC8_for_each_joint(0, ceq_tm1, ceq_tm2, frame_Bars_Data, ext_Bars_Data, int_Bars_Data, c, calculate_second_layer, check_joints, pr)
                ' Columns starting at joint 0 are designed with ceq_tm1 only when some combination
                ' rose above the seed, whereas columns ending at joint 0 are designed with ceq_tm2
                ' unconditionally.
                If ceq_tm1 > BinaryResources.GetDouble(3) Then
                    For kz = 0 To p Step 1
                        If SectionModule.BarSizesMetric(kz).Node_index1 = 0 Then
                            ' The last argument is 0 for columns starting at the joint and 1 for
                            ' those ending there, matching the Node_index1 and Node_index2 tests.
                            Call Calculate_column_longitudinal_Reinf_EC8(SectionModule.BarSizesMetric(kz), ceq_tm1, c, calculate_second_layer, frame_Bars_Data, reinf_flag, reinf_text, 0, pr)
                            SectionModule.BarSizesMetric(kz).Generate_DetailedSections(SectionModule.SecondarySections, 2, True, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                        End If
                    Next
                End If

                For kz = 0 To p
                    If SectionModule.BarSizesMetric(kz).Node_index2 = 0 Then
                        Call Calculate_column_longitudinal_Reinf_EC8(SectionModule.BarSizesMetric(kz), ceq_tm2, c, calculate_second_layer, frame_Bars_Data, reinf_flag, reinf_text, 1, pr)
                        SectionModule.BarSizesMetric(kz).Generate_DetailedSections(SectionModule.SecondarySections, 2, True, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                    End If

                Next

                ' Joint 1 repeats the same sequence with ceq_tm3 and ceq_tm4, and this second call
                ' overwrites the found flags.
                Capacity_design_EC8_for_each_joint(1, ceq_tm3, ceq_tm4, frame_Bars_Data, ext_Bars_Data, int_Bars_Data, c, calculate_second_layer, check_joints, pr)
                If ceq_tm3 > BinaryResources.GetDouble(3) Then
                    For kz = 0 To p Step 1
                        If SectionModule.BarSizesMetric(kz).Node_index1 = 1 Then
                            Call Calculate_column_longitudinal_Reinf_EC8(SectionModule.BarSizesMetric(kz), ceq_tm3, c, calculate_second_layer, frame_Bars_Data, reinf_flag, reinf_text, 0, pr)
                            SectionModule.BarSizesMetric(kz).Generate_DetailedSections(SectionModule.SecondarySections, 2, True, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                        End If
                    Next
                End If

                For kz = 0 To p
                    If SectionModule.BarSizesMetric(kz).Node_index2 = 1 Then
                        Call Calculate_column_longitudinal_Reinf_EC8(SectionModule.BarSizesMetric(kz), ceq_tm4, c, calculate_second_layer, frame_Bars_Data, reinf_flag, reinf_text, 1, pr)
                        SectionModule.BarSizesMetric(kz).Generate_DetailedSections(SectionModule.SecondarySections, 2, True, calculate_shear_links, True, Me, Me.BarCountBottom, Me.BarCount3, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
                    End If

                Next

            End If

            ' Shear design runs last, over the whole beam and column arrays, after every
            ' longitudinal design above.
            Call Calculate_beams_shear_reinf_EC8(SectionModule.BarSizes, SectionModule.BarSizesMetric, calculate_second_layer, c, check_joints, pr, True, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)
            Call Calculate_shear_reinf_for_ALL_columns_EC8(SectionModule.BarSizesMetric, SectionModule.BarSizes, calculate_second_layer, c, check_joints, pr, Beam_Moment_resisting_frames, Column_Moment_resisting_frames, Bars_Data, rtf)

        End Sub

        ''' <summary>
        ''' Writes the design-input part of the report: the kt value, the code's material factors
        ''' and limits, every joint's name and position, and then each beam's and each column's
        ''' input through the single-element helpers. Each array's upper bound falls back to -1 when
        ''' the array is Nothing, so a missing list adds nothing.
        ''' </summary>
        Public Sub Create_input_data_for_all_frame_objects(ByRef Bars_Data As ProjectInfoHelper.ProjectInfo2, ByRef pr As FormulaFormatting.FractionBuilder, ByRef c As ConcreteCodeDefaults.ConcreteCode)
            Dim s1, z1, i, j As Integer
            Dim kt As Double
            ' kt is computed once here and is only printed.
            kt = Return_kt(Bars_Data, c)
            Dim lastGradeIndex As Integer
            ' These opening lines are written only when IsActive is false; everything after them
            ' is always written.
            If Not ShearDesign.IsActive Then ' Δεν εχει υποστει τροποποιηση
                pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2824)) & TextDecoder.Decode("", 59734))
                pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2825)) & TextDecoder.Decode("", 59734))
                pr.Formulas.Add(TextDecoder.Decode("", 58283))
            End If


            pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2827)) & Me.BarSize & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2828)) & Me.BarSpacing & TextDecoder.Decode("", 59734))

            pr.Formulas.Add(TextDecoder.Decode("", 60031) & c.gConc & TextDecoder.Decode("", 59734))
            pr.Formulas.Add(TextDecoder.Decode("", 57983) & c.gSteel & TextDecoder.Decode("", 59734))
            pr.Formulas.Add(TextDecoder.Decode("", 62539) & c.TensionStrength & TextDecoder.Decode("", 59734))
            pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2829)) & kt & TextDecoder.Decode("", 59734))
            pr.Formulas.Add(TextDecoder.Decode("", 62184) & c.MaxStrain & TextDecoder.Decode("", 59734))
            pr.Formulas.Add(TextDecoder.Decode("", 58283))

            ' Δεδομένα εντατικών μεγέθων 3Dframe

            Dim kax1 As Integer
            ' -1 marks an absent array, so the If tests below skip that section instead of
            ' touching Nothing.
            If SectionModule.ConcreteGrades IsNot Nothing Then
                z1 = SectionModule.ConcreteGrades.GetUpperBound(0)
            Else
                z1 = -1
            End If

            If SectionModule.BarSizes IsNot Nothing Then
                s1 = SectionModule.BarSizes.GetUpperBound(0)
            Else
                s1 = -1
            End If

            If SectionModule.BarSizesMetric IsNot Nothing Then
                kax1 = SectionModule.BarSizesMetric.GetUpperBound(0)
            Else
                kax1 = -1
            End If

            ' Writes the joint header, then one line per joint with its Name and its X, Y and Z
            ' position.
            If z1 > -1 Then
                pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2957)) & TextDecoder.Decode("", 61351)) : lastGradeIndex = z1
                For kx = 0 To lastGradeIndex

                    pr.Formulas.Add(TextDecoder.Decode("", 60632) & SectionModule.ConcreteGrades(kx).Name & TextDecoder.Decode("", 62433) & SectionModule.ConcreteGrades(kx).Position.X & TextDecoder.Decode("", 59514) & SectionModule.ConcreteGrades(kx).Position.Y & TextDecoder.Decode("", 63504) & SectionModule.ConcreteGrades(kx).Position.Z & TextDecoder.Decode("", 63137))
                Next
            End If
            If s1 > -1 Then
                For his = 0 To s1
                    pr.Formulas.Add(TextDecoder.Decode("", 58283))
                    pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2958)) & SectionModule.BarSizes(his).Label & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2959)) & TextDecoder.Decode("", 61351))
                    ' Bars_Data here is the frame_Bars_Data that Calculate_Frame_EC8 passes in,
                    ' and True is given as the third argument for beams and columns alike.
                    Call Create_input_data_string_for_Single_beam(SectionModule.BarSizes(his), Bars_Data, True, pr, c)

                Next
            End If
            If kax1 > -1 Then
                For his = 0 To kax1
                    pr.Formulas.Add(TextDecoder.Decode("", 58283))
                    pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2958)) & SectionModule.BarSizesMetric(his).Label & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2959)) & TextDecoder.Decode("", 61351))
                    Call Create_input_data_string_for_Single_Column(SectionModule.BarSizesMetric(his), Bars_Data, True, pr, c)

                Next

            End If

            ' The closing line ends the input section whether or not any joint, beam or column was
            ' listed.
            pr.Formulas.Add(TextDecoder.Decode("", 60632) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2843)) & TextDecoder.Decode("", 59734))


        End Sub

    End Class
End Module
