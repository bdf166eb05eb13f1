Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' محاسبه ضریب بار با توجه به نوع بار برای حالات گسیختگی مقاومت خاک
        ''' </summary>
        Function LoadFactorSlope_LineLoad(ByRef Layer As Integer, ByRef PL As LineLoads.LineLoad, ByRef iP As Integer,
                               ByRef lCase As SummaryTableBuilder.DesignSection, ByRef ConsiderLoadFactor As Boolean, ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef CodeNo As Integer, ByRef ResultLog As String,
                          ByRef Direction As Integer, ByRef ApplySafety As Boolean,
                          ByRef Safety As Double, ByRef Coordinate As Double, ByRef Elevation As Double) As Double

            ' LOG collects only this call's text and is appended to ResultLog once at the end, so
            ' each call adds exactly one block to the caller's log.
            Dim LOG As String = Nothing
            Dim SL As Double = 1

            Dim FactorIndex As Integer = -1
            Dim SR As Double = 1, SLF As Double = 1
            Dim MaxSLF As Integer
            Dim XRef As Double

            Dim lb As Integer
            ' Clamps the layer to the last index of PL.IsActive, so a layer past the stored stages
            ' reuses the last stage's position and loads; for example, Layer 5 with an upper bound
            ' of 2 reads index 2. ZPositions, PxLoads and PzLoads are indexed with the same lb.
            lb = Math.Min(Layer, PL.IsActive.GetUpperBound(0))

            Dim str As String = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(PL.Type)

            LOG &= vbCrLf
            LOG &= "Layer " & Layer & " => Line Load Number " & iP & " - Coordinate: " & Math.Round(PL.ZPositions(lb), 3) & " Px= " & Math.Round(PL.PxLoads(lb), 3) & " Pz= " & Math.Round(PL.PzLoads(lb), 3) & vbCrLf

            Dim LF As Double

            If ConsiderLoadFactor Then
                ' SL and SR go to SetSoilCaseLoadFactors together with the code case CodeNo and
                ' this load's type. When load factors are off, SL is set to 1 and SR keeps its
                ' initial 1, so every later choice yields 1 before the safety step.
                SoilCodeDefaults.SetSoilCaseLoadFactors(PL.Type, SoilCodes.Cases(CodeNo), SL, SR, False, False)
            Else
                SL = 1
            End If

            ' SLF defaults to SL, so any path that picks no factor still returns SL, possibly
            ' divided by Safety.
            SLF = SL

            If lCase.UseLoadCombination And lCase.LoadCombinationIndex >= 0 Then
                Try
                    ' If LoadCombinations is Nothing, GetUpperBound throws. The Catch then logs a
                    ' message and control falls through to the geometric choice below, the same as
                    ' for an index past the end.
                    MaxSLF = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    FactorIndex = lCase.LoadCombinationIndex
                    If FactorIndex <= MaxSLF Then

                        ' The line load's factor in the chosen combination decides the result. A
                        ' value of -1 gives 0, 0 gives SL and 1 gives SR, and each of these jumps
                        ' straight to line1, skipping the direction tests. A value of 2, or any
                        ' other value, falls through to the geometric choice. An iP outside
                        ' LineLoadFactors throws and is caught below.
                        Select Case FootingLoadFactors.LoadCombinations(FactorIndex).LineLoadFactors(iP).Factor
                            Case -1
                                SLF = 0
                                LOG &= "Line Load is Excluded by Load Combination #" & FactorIndex & vbCrLf
                                GoTo line1
                            Case 0
                                SLF = SL
                                LOG &= "LoadCode:" & str & vbCrLf & "Load Combination #" & FactorIndex & ": Line Load No# " & " is Sliding and Sliding factor = " & SLF & vbCrLf
                                GoTo line1
                            Case 1
                                SLF = SR
                                LOG &= "LoadCode:" & str & vbCrLf & "Load Combination #" & FactorIndex & ": Line Load No# " & " is Sliding and Sliding factor = " & SLF & vbCrLf
                                GoTo line1
                            Case 2

                                LOG &= "Load Combination #" & FactorIndex & ": Line Load No# " & " is Excluded from loading assessments!" & vbCrLf

                        End Select

                    Else
                        LOG &= "Combination #" & lCase.LoadCombinationIndex & " is not active!" & vbCrLf & "MaxLoadCombination:" & MaxSLF & vbCrLf
                        LOG &= "Load factors of the soil code are used."
                    End If

                Catch ex As Exception
                    LOG &= "Combination #" & lCase.LoadCombinationIndex & " is not active!" & vbCrLf
                    LOG &= "Load factors of the soil code are used."
                End Try


            End If


            ' Wall loads, and loads with a zero vertical component, are decided by the sign of Px.
            ' Any other load with a non-zero Pz goes to line4.
            If PL.IsOnWall Then
                LOG &= "Line load is resolved into two normal and parralel components!" & vbCrLf


            ElseIf PL.PzLoads(lb) <> 0 Then

                GoTo line4


            End If

            ' For Direction ≤ 1, Px ≥ 0 gives SL and a negative Px gives SR; for example, Px = -3
            ' gives SR. For Direction > 1 the mapping is reversed, and Px = 0 leaves SLF at its
            ' default.
            If Direction <= 1 Then

                If PL.PxLoads(lb) >= 0 Then
                    SLF = SL


                    LOG &= "X Direction LineLoad is sliding, and it stabilizes the forces @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf


                ElseIf PL.PxLoads(lb) < 0 Then

                    SLF = SR

                    LOG &= "X Direction LineLoad is sliding and it destabilizes the forces @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf

                End If

            Else

                If PL.PxLoads(lb) > 0 Then
                    SLF = SR

                    LOG &= "X Direction LineLoad is sliding and it destabilizes the forces @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf


                ElseIf PL.PxLoads(lb) < 0 Then

                    SLF = SL

                    LOG &= "X Direction LineLoad is sliding , So it is a stabilizing force @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf

                End If

            End If
            ' Skips the line4 block so that a factor chosen by the Px sign is not overwritten.
            GoTo line1


line4:
            ' Reached only for a non-wall load with a non-zero Pz. With no horizontal component,
            ' the side of Coordinate on which the load sits decides the factor.
            If PL.PxLoads(lb) = 0 Then

                XRef = Coordinate

                If Direction <= 1 Then

                    ' For example, with Coordinate 10, XPosition 8 and Direction 1, the load lies
                    ' at or left of XRef and gets SL. Direction > 1 swaps the two results.
                    If PL.XPosition <= XRef Then


                        SLF = SL

                        LOG &= "X Direction LineLoad is sliding and it destabilizes the forces @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf


                    Else

                        SLF = SR

                        LOG &= "X Direction LineLoad is sliding , So it is a stabilizing force @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf

                    End If
                Else


                    If PL.XPosition <= XRef Then
                        SLF = SR

                        LOG &= "X Direction LineLoad is sliding, and it stabilizes the forces @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf


                    Else
                        SLF = SL

                        LOG &= "X Direction LineLoad is sliding ,So it is a destabilizing force @ layer : " & str & vbCrLf & "LF Sliding =" & SLF & vbCrLf

                    End If

                End If

            ElseIf PL.PxLoads(lb) <> 0 And PL.PzLoads(lb) <> 0 Then

                ' Signed lever-arm product of the load about (Coordinate, Elevation), flipped by
                ' Direction. For example, Coordinate 10, X 4, Px 2, Elevation 5, Z 1 and Pz -1
                ' give 6·2 + 4·(-1) = 8. Direction 1 then yields SR, and Direction -1 yields -8,
                ' which gives SL.
                LF = (Coordinate - PL.XPosition) * PL.PxLoads(lb) + (Elevation - PL.ZPositions(lb)) * PL.PzLoads(lb)
                LF *= Direction

                ' A product of exactly zero counts as SL.
                If LF <= 0 Then
                    SLF = SL
                Else
                    SLF = SR
                End If

            End If

line1:


            ' LF is reused to keep the undivided factor for the log. For example, SLF 1.5 with
            ' Safety 1.2 gives 1.25. An excluded load stays 0, and because this is Double division
            ' a Safety of 0 produces an infinite or NaN value instead of an exception.
            If ApplySafety Then

                LF = SLF
                SLF /= Safety
                LOG &= vbCrLf & "LoadFactor (" & Math.Round(LF, 3) & ") was reduced by Safty (" & Math.Round(Safety, 3) & ") to Sliding LF = " & Math.Round(SLF, 3) & vbCrLf

            End If

            LOG &= vbCrLf & "Line Load# " & iP & " => " & vbCrLf

            ResultLog &= LOG

            Return SLF

        End Function

    End Class

End Module
