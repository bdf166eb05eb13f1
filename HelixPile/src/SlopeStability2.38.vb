Imports System.Math
Imports System.Windows.Forms

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis


#Region "Load factors modifications"

        'This function determines the appropriate load factor for slope stability.
        Public Function LoadFactorSlope_StripSurcharge(ByRef segment As Integer, ByRef seg As SurchargeCalculations.Surcharge, ByRef LoadCase As Integer,
                                                       ByRef ModifyLoadFactors As Boolean, ByRef Comb As SummaryTableBuilder.DesignSection, ByRef soil As SoilCodeDefaults.SoilCodeSet, ByRef SoilindexinSoilMatrix As Integer,
                                                       ByRef FoSPrime As String, ByRef SurfaceIndex As Integer, ByRef Hydrostatic As Boolean,
                                                       ByRef LoadFactorC As Double, ByRef CenterX As Double, ByRef CenterZ As Double) As Double
            Dim PrintString As String = Nothing
            Dim LoadFactorC_P_Qz_0 As Double = 1.0
            Dim LoadFactorIndex_Dummy_Int_1 As Integer = -1
            Dim LoadFactorC_P_Qz_05 As Double = 1.0
            Dim LoadFactor_C_0 As Double = 1.0
            Dim ComboIndex_dum_Int_2 As Integer
            Dim SoilType As String
            Dim DummyDouble1 As Double
            ' Clamps the segment number to the last stage index, so later stage lookups never pass
            ' the stored stages; for example, segment 4 with 3 stages reads stage 2.
            Dim LoadCaseCounter As Integer = Min(segment, seg.Stages.Count - 1)
            SoilType = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(seg.Type)
            Dim SegmentNormalForce_slope_05, SegmentNormalForce_1, SegmentTangentialForce_1, SlopeAngle, slopeLengthX As Double

            'Print all segment information
            If Not FootingLoadFactors.IsEnabled Then
                ' The value printed after "x =" comes from GetZ, and the value after "y=" comes
                ' from GetX.
                PrintString &= vbNewLine & "Segment " & segment & " | with Surcharge Load case " & LoadCase & " on top" & vbNewLine & "top left x = " & Round(seg.GetZ(0, LoadCaseCounter), 3) & ", y=" & Round(seg.GetX(0), 3) & ", Qx = " & Round(seg.GetStageX(0, LoadCaseCounter), 3) & ", Qy = " & Round(seg.GetStageZ(0, LoadCaseCounter), 3) & "."
                PrintString &= vbNewLine & "top right x = " & Round(seg.GetZ(1, LoadCaseCounter), 3) & ", y=" & Round(seg.GetX(1), 3) & ", Qx = " & Round(seg.GetStageX(1, LoadCaseCounter), 3) & ", Qy = " & Round(seg.GetStageZ(1, LoadCaseCounter), 3) & "."
            End If
            ' Resetting to 1 means that when ModifyLoadFactors is False both candidates, _0 and
            ' _05, remain 1.
            LoadFactorC_P_Qz_0 = 1.0

            'Load factor modifications that are not connected to load combinations
            If ModifyLoadFactors Then
                ' Both candidate factors are handed to SetSoilCaseLoadFactors for the surcharge
                ' type and the soil case SoilindexinSoilMatrix. The chosen factor defaults to the
                ' first candidate.
                SoilCodeDefaults.SetSoilCaseLoadFactors(seg.Type, soil.Cases(SoilindexinSoilMatrix), LoadFactorC_P_Qz_0, LoadFactorC_P_Qz_05, False, False)
            End If
            LoadFactor_C_0 = LoadFactorC_P_Qz_0

            'loadfactor combination modifications
            If Comb.UseLoadCombination And Comb.LoadCombinationIndex >= 0 Then
                Try ' Here the program detects if the load factors need to be adjusted based on the load combinations (optional)
                    ComboIndex_dum_Int_2 = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    LoadFactorIndex_Dummy_Int_1 = Comb.LoadCombinationIndex
                    ' An index past the last combination skips the Select and goes to the
                    ' geometric choice at 100.
                    If LoadFactorIndex_Dummy_Int_1 > ComboIndex_dum_Int_2 Then
                        If Not FootingLoadFactors.IsEnabled Then
                            PrintString &= vbNewLine & "Load combination " & Comb.LoadCombinationIndex & " exceeds Load combination maxindex= " & ComboIndex_dum_Int_2 & "."
                            PrintString &= " Surcharge change was applied not using load combination."
                        End If
                        GoTo 100
                    End If
                    ' The surcharge's factor in the combination decides the result. A value of -1
                    ' gives 0, 0 gives the first candidate and 1 gives the second, and each of
                    ' these jumps to 101, bypassing the geometry block but not the hydrostatic
                    ' division. A value of 2, or any other value, falls through to the geometric
                    ' choice.
                    Select Case FootingLoadFactors.LoadCombinations(LoadFactorIndex_Dummy_Int_1).SurchargeFactors(LoadCase).Factor
                        Case -1
                            LoadFactor_C_0 = 0
                            If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & "Surcharge is excluded according to loadcombination " & LoadFactorIndex_Dummy_Int_1 & "."
                            GoTo 101
                        Case 0
                            LoadFactor_C_0 = LoadFactorC_P_Qz_0
                            If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactorC_P_Qz load factor is applied according to loadcombination " & LoadFactorIndex_Dummy_Int_1 & ".  LoadFactorC_P_Qz = " & LoadFactor_C_0 & "."
                            GoTo 101
                        Case 1
                            LoadFactor_C_0 = LoadFactorC_P_Qz_05
                            If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactorC_P_Qz load factor is applied according to loadcombination " & LoadFactorIndex_Dummy_Int_1 & ".  LoadFactorC_P_Qz = " & LoadFactor_C_0 & "."
                            GoTo 101
                        Case 2
                            If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & "Surcharge is excluded according to loadcombination " & LoadFactorIndex_Dummy_Int_1 & "."
                    End Select


                Catch ex As Exception
                    If Not FootingLoadFactors.IsEnabled Then
                        PrintString &= vbNewLine & "Load combination " & Comb.LoadCombinationIndex & " is out of bounds -"
                        PrintString &= " Surcharge change was applied not using load combination."
                    End If
                End Try
            End If
100:
            ' For wall segments, the sum of the two end stage-X values decides the factor. With
            ' SurfaceIndex ≤ 0, a sum ≥ 0 gives the first candidate and a negative sum gives the
            ' second. With SurfaceIndex > 0, a sum > 0 gives the second candidate and anything
            ' else gives the first. For example, end values 2 and -5 with SurfaceIndex 0 give -3
            ' and therefore the second candidate.
            If seg.IsOnWall Then
                DummyDouble1 = seg.GetStageX(0, LoadCaseCounter) + seg.GetStageX(1, LoadCaseCounter)
                If SurfaceIndex <= 0 Then
                    If DummyDouble1 >= 0 Then
                        LoadFactor_C_0 = LoadFactorC_P_Qz_0
                        If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactor_C_0 applied at wall with upward or no surcharge at segment=" & LoadFactor_C_0 & "."
                    Else
                        LoadFactor_C_0 = LoadFactorC_P_Qz_05
                        If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactor_C_05 applied at wall P with downward surcharge at segment=" & LoadFactor_C_0 & "."
                    End If
                Else
                    If DummyDouble1 > 0 Then
                        LoadFactor_C_0 = LoadFactorC_P_Qz_05
                        If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactor_C_05 applied at wall N with upward surcharge at segment=" & LoadFactor_C_0 & "."
                    Else
                        LoadFactor_C_0 = LoadFactorC_P_Qz_0
                        If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & SoilType & "|LoadFactor_C_0 applied at wall at N with no or downward surcharge at segment" & LoadFactor_C_0 & "."
                    End If
                End If

            Else

                ' Despite their names, these four variables hold the segment's mid-point X, its
                ' mid-point Z for the stage, and the mean stage X and stage Z load components.
                SegmentNormalForce_1 = (seg.GetX(0) + seg.GetX(1)) / 2
                SegmentTangentialForce_1 = (seg.GetZ(0, LoadCaseCounter) + seg.GetZ(1, LoadCaseCounter)) / 2
                SlopeAngle = (seg.GetStageX(0, LoadCaseCounter) + seg.GetStageX(1, LoadCaseCounter)) / 2
                slopeLengthX = (seg.GetStageZ(0, LoadCaseCounter) + seg.GetStageZ(1, LoadCaseCounter)) / 2
                ' Lever-arm product of the mean load about (CenterX, CenterZ), signed by
                ' SurfaceIndex. For example, CenterX 10, mid X 6, mean Z-load -2, CenterZ 8, mid Z
                ' 3 and mean X-load 1 give 4·(-2) + 5·1 = -3. SurfaceIndex 1 then yields the first
                ' candidate, and a SurfaceIndex of 0 forces a product of 0, which also selects the
                ' first candidate.
                SegmentNormalForce_slope_05 = (CenterX - SegmentNormalForce_1) * slopeLengthX + (CenterZ - SegmentTangentialForce_1) * SlopeAngle
                SegmentNormalForce_slope_05 *= SurfaceIndex

                If SegmentNormalForce_slope_05 <= 0 Then
                    LoadFactor_C_0 = LoadFactorC_P_Qz_0
                Else
                    LoadFactor_C_0 = LoadFactorC_P_Qz_05
                End If
            End If
101:
            ' SegmentNormalForce_slope_05 is reused to keep the factor before division for the log
            ' line. For example, 1.35 / 1.1 gives about 1.227. This step also runs for excluded
            ' surcharges, whose factor stays 0.
            If Hydrostatic Then 'This is for hydrostatic cases.
                SegmentNormalForce_slope_05 = LoadFactor_C_0
                LoadFactor_C_0 = SegmentNormalForce_slope_05 / LoadFactorC
                If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & "Hydrostatic force =  " & Round(SegmentNormalForce_slope_05, 3) & "  developed on base length = " & Round(LoadFactorC, 3) & " results in a new FoS =  " & Round(LoadFactor_C_0, 3) & "."
            End If
            If Not FootingLoadFactors.IsEnabled Then PrintString &= vbNewLine & "End of Segment " & LoadCase & "___________________________________"

            ' FoSPrime is passed ByRef and accumulates one block per segment call.
            FoSPrime &= PrintString
            Return LoadFactor_C_0
        End Function

#End Region

    End Class


End Module
