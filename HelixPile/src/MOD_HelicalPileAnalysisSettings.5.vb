' Helpers of the helical pile analysis settings class that fill summary rows for non-helical
' sections, check soil layers for P-Y use when PerformSettlementAnalysis is on, and pick
' recommended method codes for non-helical piles from their install method. RecommendedNHmethods
' is the one source of those codes. RecommendedNHmethodsAreSame compares them with a settings
' object, and ApplyRecommendedNHmethods writes them into it. Both callers seed their locals with
' the object's current values, so outputs that RecommendedNHmethods leaves untouched count as
' unchanged. The two Ask flags keep their values between calls to IntegrityTestSoilForPY.
Partial Module MOD_HelicalPileAnalysisSettings
    Partial Public Class Helical_Analysis_Settings
        ' Whether IntegrityTestSoilForPY warns about linear elastic soil models; the user can turn it off.
        Public AskElasticityNL As Boolean = True
        ' Set once IntegrityTestSoilForPY has asked the question above.
        Public AskElasticityAsked As Boolean

#Region "settlement info for non-helical foundations"
        ''' <summary>
        ''' Adds two rows to S for each segment of H.Li. The first row holds the range, rounded to 2
        ''' decimals, with the unit and summary item 0, plus the section name. The second row holds
        ''' summary items 2 and 3. i is incremented before each write and returned by reference. For
        ''' example, i = 4 with three segments fills columns 5 to 10 and leaves i = 10, so the
        ''' second dimension of S must reach that far.
        ''' </summary>
        Public Sub UpateSectionInfoNonHelical(ByRef MyN As Integer, ByRef S(,) As String, ByRef i As Integer, ByRef H As Helical_Pile)

            Dim j As Integer
            For j = 1 To H.Li.Count
                i = i + 1
                Dim Li As Single = Math.Round(H.Li(j - 1).Li, 2)
                Dim Lf As Single = Math.Round(H.Li(j - 1).Lf, 2)
                S(0, i) = Li & "-" & Lf & MOD_3D_Project.GeneralInfo.UnitL & " " & ModMain.NonHelicalSections(H.Li(j - 1).NonHelicalIndex).quickSummary(0)
                S(1, i) = ModMain.NonHelicalSections(H.Li(j - 1).NonHelicalIndex).Name
                i = i + 1
                S(0, i) = ModMain.NonHelicalSections(H.Li(j - 1).NonHelicalIndex).quickSummary(2)
                S(1, i) = ModMain.NonHelicalSections(H.Li(j - 1).NonHelicalIndex).quickSummary(3)
            Next j
        End Sub
#End Region
#Region "other stuff"
        Public Sub IntegrityTestSoilForPY(ByRef SL As List(Of EarthPressure.SoilLayer2))
            Dim InconsistentLateralSoilModelTypes As Boolean
            Dim j As Integer
            If PerformSettlementAnalysis Then
                ' Starts at index 1, so SL(0) is never checked, and the loop below never changes
                ' it either.
                For j = 1 To SL.Count - 1
                    If SL(j).SoilType <> 5 And SL(j).Model <> 1 Then
                        InconsistentLateralSoilModelTypes = True
                        Exit For
                    End If
                Next
                If InconsistentLateralSoilModelTypes And AskElasticityNL = True Then
                    If AskElasticityAsked = False Or AskElasticityNL = True Then
                        ' Answering yes sets Model 1 on every layer from index 1 whose SoilType is
                        ' not 5, including layers already on model 1.
                        If MsgBox("Certain soil types that are not rock use a linear elasticicity soil model. With the exception of soft clays, such a model typically does not produce realistic P-Y response. Would you like to change all such soils to the exponential soil model?", vbYesNo, "DeepEX: Warning") = vbYes Then
                            For j = 1 To SL.Count - 1
                                If SL(j).SoilType <> 5 Then
                                    SL(j).Model = 1
                                End If
                            Next
                        End If
                        AskElasticityAsked = True
                        ' Answering no clears AskElasticityNL, so the test at the top skips both
                        ' prompts on later calls until the flag is set to True again.
                        If MsgBox("Would you like to show this warning again?", vbYesNo, "DeepEX: Warning") = vbYes Then
                            AskElasticityNL = True
                        Else
                            AskElasticityNL = False
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when every recommendation matches H. SPT_EQ and DFRconc come back as
        ''' -1 when there is no recommendation and are then skipped. The OCR flag counts only when
        ''' it is recommended and H has it off. Because RecommendedNHmethods runs on this instance,
        ''' even this check sets its DFRP. For example, install method 5 recommends 3, 3, 2 and 100,
        ''' so an H with Shaft_Friction_Method 6 gives False.
        ''' </summary>
        Public Function RecommendedNHmethodsAreSame(ByRef H As Helical_Analysis_Settings, ByRef IsHelicalB As Boolean, ByRef MyPileInstallMethod As Integer) As Boolean
            RecommendedNHmethodsAreSame = True
            Dim BearingCapacityFormulation As Integer = H.BearingCapacityFormulation
            Dim BC As Integer = H.MyTB.Adhesion_Mode
            Dim SF As Integer = H.Shaft_Friction_Method
            Dim SPT_EQ As Integer
            Dim OptEstimateOCRKoSPT As Boolean
            Dim DFRconc As Double

            RecommendedNHmethods(BearingCapacityFormulation, BC, SF, SPT_EQ, OptEstimateOCRKoSPT, DFRconc, IsHelicalB, MyPileInstallMethod)
            If BearingCapacityFormulation <> H.BearingCapacityFormulation Then RecommendedNHmethodsAreSame = False
            If SF <> H.Shaft_Friction_Method Then RecommendedNHmethodsAreSame = False
            If BC <> H.MyTB.Adhesion_Mode Then RecommendedNHmethodsAreSame = False
            If OptEstimateOCRKoSPT = True Then
                If H.Soil_EstimateOCR_FromSPT = False Then RecommendedNHmethodsAreSame = False
            End If
            If SPT_EQ >= 0 Then
                If SPT_EQ <> H.SoilFrictionFromSPT Then RecommendedNHmethodsAreSame = False
            End If
            If DFRconc > 0 Then
                If H.DFRC <> DFRconc Then RecommendedNHmethodsAreSame = False
            End If
        End Function

        ''' <summary>
        ''' Codes that are not recommended keep H's seeded values. The OCR estimate can only be
        ''' switched on here, never off, and DFRC changes only when a positive value comes back.
        ''' </summary>
        Public Sub ApplyRecommendedNHmethods(ByRef H As Helical_Analysis_Settings, ByRef IsHelicalB As Boolean, ByRef MyPileInstallMethod As Integer)
            Dim BearingCapacityFormulation As Integer = H.BearingCapacityFormulation
            Dim BC As Integer = H.MyTB.Adhesion_Mode
            Dim SF As Integer = H.Shaft_Friction_Method
            Dim SPT_EQ As Integer
            Dim OptEstimateOCRKoSPT As Boolean
            Dim DFRconc As Double 'design facotr capacity,ASD (Allowable strength deisgn)=1/DF or LRFD (Load resitance factor destgin)=phi
            RecommendedNHmethods(BearingCapacityFormulation, BC, SF, SPT_EQ, OptEstimateOCRKoSPT, DFRconc, IsHelicalB, MyPileInstallMethod)
            H.BearingCapacityFormulation = BearingCapacityFormulation
            H.Shaft_Friction_Method = SF
            H.MyTB.Adhesion_Mode = BC
            If SPT_EQ >= 0 Then H.SoilFrictionFromSPT = SPT_EQ
            If OptEstimateOCRKoSPT = True Then H.Soil_EstimateOCR_FromSPT = True
            If DFRconc > 0 Then H.DFRC = DFRconc
        End Sub

        ''' <summary>
        ''' SPT_EQ and DFRconc start at -1 to mean "no recommendation". OptEstimateOCRKoSPT is only
        ''' ever set to True, so otherwise the caller's value stands. Every known install code also
        ''' sets this instance's DFRP to 66.
        ''' </summary>
        Public Sub RecommendedNHmethods(ByRef BCform As Integer, ByRef Cmethod As Integer, ByRef SHmethod As Integer, ByRef SPT_EQ As Integer, ByRef OptEstimateOCRKoSPT As Boolean, ByRef DFRconc As Double, ByRef IsHelicalB As Boolean, ByRef MyPileInstallMethod As Integer)
            SPT_EQ = -1
            DFRconc = -1
            ' Non-helical piles get codes chosen by install method. An unlisted method exits with
            ' BCform, Cmethod and SHmethod as they were passed in.
            If IsHelicalB = False Then
                Select Case MyPileInstallMethod
                    Case 2 'battered
                        BCform = 5
                        Cmethod = 5
                        SHmethod = 4
                        DFRconc = 66
                        DFRP = 66
                    Case 1 'vibro
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3
                        SPT_EQ = 3
                        OptEstimateOCRKoSPT = True
                        DFRconc = 100
                        DFRP = 66
                    Case 5 'displacement
                        BCform = 3
                        Cmethod = 3
                        SHmethod = 2
                        DFRconc = 100
                        DFRP = 66
                    Case 6 'auger cast
                        BCform = 3
                        Cmethod = 3
                        SHmethod = 6
                        DFRconc = 100
                        DFRP = 66
                    Case 3 'vibro piles with gravel
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3
                        DFRconc = 100
                        DFRP = 66
                    Case 4 'jetted
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3
                        DFRconc = 100
                        DFRP = 66
                    Case Else
                        Exit Sub
                End Select
            Else
                ' Helical piles always get 0, 0 and 1, while SPT_EQ and DFRconc stay at -1 and
                ' DFRP is left alone.
                BCform = 0
                Cmethod = 0
                SHmethod = 1
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Passes all three values by reference to LateralAssume.SetPYMult, so any change it makes
        ''' reaches the caller.
        ''' </summary>
        Sub SetPYMult(ByRef Puser As Double, ByRef Yuser As Double, ByRef MyDepth As Double)
            LateralAssume.SetPYMult(Puser, Yuser, MyDepth)
        End Sub

    End Class
End Module
