Partial Module PileAnalysisModule3

    Partial Public Class PileAnalysisSettings
        Public Const ExposureClassNone = 0, ExposureClassMild = 1, ExposureClassModerate = 2, ExposureClassSevere = 3
        Public Const FormulationDefault = 0, FormulationAlternate = 1

        ''' <summary>
        ''' Writes two rows per section of N into Data, advancing the ByRef row counter rr before
        ''' each row. For example, rr 4 with two sections fills rows 5 to 8 and returns rr as 8. The
        ''' second dimension of Data must already be that large.
        ''' </summary>
        Public Sub UpateSectionInfoNonHelical(ByRef i As Integer, ByRef Data(,) As String, ByRef rr As Integer, ByRef N As CodeTables.PileModel)

            For Tot As Integer = 1 To N.Sections.Count

                rr = rr + 1
                ' Bounds are rounded to three decimals before being joined into the label with the
                ' unit label and the section's first Name entry.
                Dim Li As Single = Math.Round(N.Sections(Tot - 1).LowerBound, 3), Lf As Single = Math.Round(N.Sections(Tot - 1).UpperBound, 3)
                Data(0, rr) = Li & "L=" & MOD_3D_Project.GeneralInfo().UnitLabel & Lf & "  ~" & CountryLookup.NonHelicalSections(N.Sections(Tot - 1).NonHelicalIndex).Name(0)
                Data(1, rr) = CountryLookup.NonHelicalSections(N.Sections(Tot - 1).NonHelicalIndex).BinaryImg
                rr = rr + 1
                ' The second row holds two further entries of the section's Name array.
                Data(0, rr) = CountryLookup.NonHelicalSections(N.Sections(Tot - 1).NonHelicalIndex).Name(3)
                Data(1, rr) = CountryLookup.NonHelicalSections(N.Sections(Tot - 1).NonHelicalIndex).Name(2)


            Next


        End Sub
        ''' <summary>
        ''' Runs only when PerformSettlementAnalysis is set. It looks for any layer whose SoilType
        ''' is not 5 and whose Model is not 1, and offers to set Model to 1 on every such layer.
        ''' </summary>
        Public Sub IntegrityTestSoilForPY(ByRef Soil_Layers As List(Of EarthPressure.SoilLayer2))
            If Not PerformSettlementAnalysis Then Exit Sub
            Dim Check_Py As Boolean
            For k As Integer = 0 To Soil_Layers.Count - 1
                If Not Soil_Layers(k).SoilType = 5 Then
                    If Soil_Layers(k).Model <> 1 Then
                        Check_Py = True
                        Exit For
                    End If
                End If
            Next

            ' While IsPileReversed is True, the bracketed term is always True, so the prompt
            ' appears exactly when a p-y layer exists and IsPileReversed is True.
            If Check_Py And CodeTables.IsPileReversed AndAlso Not (CodeTables.IsPileSorted And CodeTables.IsPileReversed = False) Then
                If MsgBox("In stand alone foundation analysis mode, lateral resistance calculation is not conducted. However, you assigned pY model on soil layers." & vbNewLine & "Press OK to clear all pu to pY models and Cancel to keep the assumed pY models.", MsgBoxStyle.YesNo, "Deep Foundation") = MsgBoxResult.Yes Then
                    For k As Integer = 0 To Soil_Layers.Count - 1
                        If Not Soil_Layers(k).SoilType = 5 Then
                            Soil_Layers(k).Model = 1
                        End If
                    Next
                End If

                ' IsPileReversed holds the user's answer on whether to show this warning again; a
                ' No answer turns off later prompts.
                CodeTables.IsPileSorted = True

                If MsgBox("Do you want to display this warning again?" & vbNewLine & "Press Ok for yes and Cancel for no.", MsgBoxStyle.YesNo, "Deep Foundation") = MsgBoxResult.Yes Then
                    CodeTables.IsPileReversed = True
                Else
                    CodeTables.IsPileReversed = False
                End If
            End If
        End Sub
        ''' <summary>
        ''' Starts True and turns False on any mismatch with RecommendedNHmethods. Friction from SPT
        ''' is compared only when it is recommended (1 or more, default -1), DFR only above 0.001,
        ''' and OCR estimation only when it is recommended but off in A. RecommendedNHmethods writes
        ''' DfrPrimary on this instance, so even this check changes it.
        ''' </summary>
        Public Function RecommendedNHmethodsAreSame(ByRef A As PileAnalysisSettings, ByRef PreloadedSamples As Boolean, ByRef OverridePreLoaded As Integer) As Boolean

            RecommendedNHmethodsAreSame = True
            Dim Recommended_Bearing_Capacity As Integer, Value1 As Boolean
            Dim Recommended_Adhesion_Mode As Integer, Recommended_Shaft_Friction_Method As Integer, Recommended_Soil_FrictionFromSPT As Integer
            Dim Recommended_DFR_for_Qc As Double
            RecommendedNHmethods(Recommended_Bearing_Capacity, Recommended_Adhesion_Mode, Recommended_Shaft_Friction_Method, Recommended_Soil_FrictionFromSPT, Value1, Recommended_DFR_for_Qc, PreloadedSamples, OverridePreLoaded)

            If Not Recommended_Bearing_Capacity = A.BearingCapacityFormulation Then RecommendedNHmethodsAreSame = False
            If Not Recommended_Shaft_Friction_Method = A.Shaft_Friction_Method Then RecommendedNHmethodsAreSame = False
            If Not Recommended_Adhesion_Mode = A.Adhesion.Adhesion_Mode Then RecommendedNHmethodsAreSame = False
            If Value1 And A.Soil_EstimateOCR_FromSPT = False Then RecommendedNHmethodsAreSame = False
            If Recommended_Soil_FrictionFromSPT >= 1 Then
                If Not Recommended_Soil_FrictionFromSPT = A.SoilFrictionFromSPT Then RecommendedNHmethodsAreSame = False
            End If
            ' With preloaded samples the recommended DFR keeps its default of 3, so A.DfrCurrent
            ' must equal 3 for a match.
            If Recommended_DFR_for_Qc > 0.001 Then
                If Not A.DfrCurrent = Recommended_DFR_for_Qc Then RecommendedNHmethodsAreSame = False
            End If
        End Function
        ''' <summary>
        ''' Writes the recommendations into A. OCR estimation is only ever switched on, never off,
        ''' and friction from SPT and DFR are left alone when not recommended.
        ''' </summary>
        Public Sub ApplyRecommendedNHmethods(ByRef A As PileAnalysisSettings, ByRef PreloadedSamples As Boolean, ByRef OverridePreLoaded As Integer)

            Dim Recommended_Bearing_Capacity As Integer, Value1 As Boolean
            Dim Recommended_Adhesion_Mode As Integer, Recommended_Shaft_Friction_Method As Integer, Recommended_Soil_FrictionFromSPT As Integer
            Dim Recommended_DFR_for_Qc As Double
            RecommendedNHmethods(Recommended_Bearing_Capacity, Recommended_Adhesion_Mode, Recommended_Shaft_Friction_Method, Recommended_Soil_FrictionFromSPT, Value1, Recommended_DFR_for_Qc, PreloadedSamples, OverridePreLoaded)
            A.BearingCapacityFormulation = Recommended_Bearing_Capacity
            A.Shaft_Friction_Method = Recommended_Shaft_Friction_Method
            A.Adhesion.Adhesion_Mode = Recommended_Adhesion_Mode
            If Recommended_Soil_FrictionFromSPT >= 1 Then A.SoilFrictionFromSPT = Recommended_Soil_FrictionFromSPT
            If Value1 Then A.Soil_EstimateOCR_FromSPT = True
            If Recommended_DFR_for_Qc > 0.001 Then
                A.DfrCurrent = Recommended_DFR_for_Qc
            End If
        End Sub
        ''' <summary>
        ''' Outputs that a branch does not set keep the caller's values. Both callers pass fresh
        ''' locals, so those are 0 or False. Preloaded samples take precedence over
        ''' OverridePreLoaded. An OverridePreLoaded value outside the listed cases leaves everything
        ''' but the two defaults untouched.
        ''' </summary>
        Public Sub RecommendedNHmethods(ByRef Recommended_Bearing_Capacity As Integer, ByRef Recommended_Adhesion_Mode As Integer, ByRef Recommended_Shaft_Friction_Method As Integer, ByRef Recommended_Soil_Friction_from_SPT As Integer, ByRef Recommended_Estimate_Ocr_From_SPT As Boolean, ByRef Recommended_DFR_for_Qc As Double, ByRef PreloadedSamples As Boolean, ByRef OverridePreLoaded As Integer)

            Recommended_Soil_Friction_from_SPT = -1
            Recommended_DFR_for_Qc = 3

            If PreloadedSamples Then
                Recommended_Bearing_Capacity = 0
                Recommended_Adhesion_Mode = 0
                Recommended_Shaft_Friction_Method = 1
                Exit Sub

            End If
            Select Case OverridePreLoaded
                Case 2
                    Recommended_Bearing_Capacity = 5
                    Recommended_Adhesion_Mode = 5
                    Recommended_Shaft_Friction_Method = 4
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(291)
                    DfrPrimary = BinaryResources.GetDouble(291)
                ' Only this case recommends friction angles and OCR estimation from SPT.
                Case 1
                    Recommended_Bearing_Capacity = 4
                    Recommended_Adhesion_Mode = 4
                    Recommended_Shaft_Friction_Method = 2
                    Recommended_Soil_Friction_from_SPT = 2
                    Recommended_Estimate_Ocr_From_SPT = True
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(88)
                    DfrPrimary = BinaryResources.GetDouble(291)
                Case 5
                    Recommended_Bearing_Capacity = 2
                    Recommended_Adhesion_Mode = 2
                    Recommended_Shaft_Friction_Method = 3
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(88)
                    DfrPrimary = BinaryResources.GetDouble(291)
                Case 6
                    Recommended_Bearing_Capacity = 2
                    Recommended_Adhesion_Mode = 2
                    Recommended_Shaft_Friction_Method = 6
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(88)
                    DfrPrimary = BinaryResources.GetDouble(291)
                Case 3
                    Recommended_Bearing_Capacity = 4
                    Recommended_Adhesion_Mode = 4
                    Recommended_Shaft_Friction_Method = 2
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(88)
                    DfrPrimary = BinaryResources.GetDouble(291)
                Case 4
                    Recommended_Bearing_Capacity = 4
                    Recommended_Adhesion_Mode = 4
                    Recommended_Shaft_Friction_Method = 2
                    Recommended_DFR_for_Qc = BinaryResources.GetDouble(88)
                    DfrPrimary = BinaryResources.GetDouble(291)

            End Select

        End Sub
        ''' <summary>
        ''' Forwards the three p-y multipliers unchanged to Multipliers.SetPYMult.
        ''' </summary>
        Public Sub SetPYMult(ByRef pY_mult_1 As Double, ByRef pY_mult_2 As Double, ByRef pY_mult_3 As Double)
            Multipliers.SetPYMult(pY_mult_1, pY_mult_2, pY_mult_3)
        End Sub

    End Class

End Module
