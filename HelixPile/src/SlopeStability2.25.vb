Partial Friend Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Decides whether nail and anchor stresses are calculated or only reviewed, logs a message
        ''' saying which, then passes the stage number and that choice to
        ''' DetermineStressRatiosOneStage on the slices. An empty list returns before any logging,
        ''' and an exception raised in this pass is caught here and ends it without reaching the
        ''' caller.
        ''' </summary>
        Public Shared Sub GenerateNailStressChecks(ByRef Slices As List(Of SoilNail), ByRef SectionNum As Integer, ByRef SDM As SummaryTableBuilder.DesignSection, ByRef Sett As SoilCodeDefaults.SoilCodeSet, ByRef bUseFEmobilizedForces As Boolean, ByRef SectIndex As Integer, ByRef SOA As SlopeSearchSettings, ByRef logger As FileUtilities.LogFile)
            If Slices.Count = 0 Then Exit Sub
            Try
                Dim i As Integer
                Dim bCalcNails As Boolean = True
                ' Calculation is switched off when mobilization is taken from the iteration, or
                ' when the design uses FE and the stage uses the beam method; AndAlso means
                ' Walls(1) is only read when UseFE is set.
                If SOA.SoilNails_CalculateMobilizationFromIteration = True Then bCalcNails = False
                If SDM.UseFE AndAlso SDM.Walls(1).Stages(SectionNum).UseBeamMethod Then bCalcNails = False
                Dim msg As String
                If bCalcNails = True Then
                    msg = TextDecoder.Decode("Generating", 61120)
                    msg &= "Nails and Anchor Stresses"
                Else
                    msg = TextDecoder.Decode("IterationReview", 57696)
                End If

                ' The logger is optional, so the message is only written when one is passed.
                If logger IsNot Nothing Then logger.WriteMSG(msg)

                ' The loop starts at index 1, so the entry at index 0 gets no stress-ratio call.
                For i = 1 To Slices.Count - 1
                    Slices(i).DetermineStressRatiosOneStage(SectionNum, bCalcNails)
                Next

            Catch ex As Exception

            End Try
        End Sub

        Public Function Return_MinSuggestedFS(ByRef Stat As SummaryTableBuilder.DesignSection, ByRef SOA As SlopeSearchSettings, ByRef Sett As SoilCodeDefaults.SoilCodeSet, ByRef Stage As Integer, ByRef SectNum As Integer, ByRef MinSusFSMSG As String, ByRef RsltMSG As String) As Double
            Dim SLTC As SoilCodeDefaults.SoilCodeCase = New SoilCodeDefaults.SoilCodeCase
            ' 1.1 is the value returned whenever the flag is false, the code case has no slope
            ' requirements, or the characterization matches none of the cases below.
            Dim Retrn As Double = 1.1
            Dim bCalcNails As Boolean = True
            SLTC = ReturnSlopeCodeCase(SectNum, Sett, Stage, Stat, SOA, bCalcNails)
            Dim ChkMsg As String
            If bCalcNails = True AndAlso SLTC.HasFSslopeRequirements = True Then
                Dim SLct As Integer = Stat.Walls(1).Stages(SectNum).SlopeCharacterize
                ' Each slope characterization picks its own minimum FS from the code case and
                ' builds the matching category text; ChkMsg is only assigned in these branches.
                Select Case SLct
                    Case dp.SlopeCharacterization.Soil_00 : Retrn = SLTC.FS_SlopeMinRequired_0General : ChkMsg = RsltMSG & "Category: General" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                    Case dp.SlopeCharacterization.Soil_01 : Retrn = SLTC.FS_SlopeMinRequired_1Excavate : ChkMsg = RsltMSG & "Category: Excavation" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                    Case dp.SlopeCharacterization.Soil_02 : Retrn = SLTC.FS_SlopeMinRequired_2Temporary : ChkMsg = RsltMSG & "Category: Temporary" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                    Case dp.SlopeCharacterization.Soil_03 : Retrn = SLTC.FS_SlopeMinRequired_3Permanent : ChkMsg = RsltMSG & "Category: Permanent" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                    Case dp.SlopeCharacterization.Soil_04 : Retrn = SLTC.FS_SlopeMinRequired_4ExtremeEQK : ChkMsg = RsltMSG & "Category: WithEarthquake" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                    Case dp.SlopeCharacterization.Soil_05 : Retrn = SLTC.FS_SlopeMinRequired_5ExtremeWater : ChkMsg = RsltMSG & "Category: Extreme" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                End Select
                ' For the General, Excavation and Temporary categories, an active earthquake
                ' overrides the value chosen above. This needs a nonzero EQ_ax, EQ_Use set, and a
                ' positive F_EQ and positive earthquake minimum in the code case. The value is
                ' replaced, not maxed: an Excavation minimum of 1.3 with an earthquake minimum of
                ' 1.1 returns 1.1.
                Select Case Stat.Walls(1).Stages(SectNum).SlopeCharacterize
                    Case dp.SlopeCharacterization.Soil_00, dp.SlopeCharacterization.Soil_01, dp.SlopeCharacterization.Soil_02
                        If Stat.Walls(1).Stages(SectNum).EQ_ax <> 0 And Stat.Walls(1).Stages(SectNum).EQ_Use = True Then
                            If SLTC.F_EQ > 0 AndAlso SLTC.FS_SlopeMinRequired_4ExtremeEQK > 0 Then
                                Retrn = SLTC.FS_SlopeMinRequired_4ExtremeEQK
                                ChkMsg = ChkMsg & RsltMSG & "Category: WithEarthquake" & ", Min FS Required = " & Math.Round(Retrn, 2) & ")"
                            End If
                        End If
                End Select
            End If
            ' Above the threshold BinaryResources.GetDouble(3), MinSusFSMSG is replaced by the
            ' category text. Otherwise the fixed suffix is appended to whatever the caller passed
            ' in.
            If Retrn > BinaryResources.GetDouble(3) Then MinSusFSMSG = ChkMsg Else MinSusFSMSG &= RsltMSG & "A.)"
            Return Retrn
        End Function

        ''' <summary>
        ''' Returns False at once when the slice array is Nothing. It first sums base factors from
        ''' each slice's force polygon and compares their ratio with MinFSreq. If that fails, it
        ''' scans a run of slices one by one and accepts the first whose own ratio exceeds MinFSreq.
        ''' </summary>
        Public Function BaseSliceChecksAreProper(ByRef DR_Slices() As Slice,
                                                 ByVal MinFSreq As Double,
                                                 ByRef SDM As ProjectInfoHelper.ProjectInfo2,
                                                 ByVal Is2Dimensional As Boolean) As Boolean
            Dim Checks As Boolean = False
            If DR_Slices Is Nothing Then Return Checks
            Dim CkF As Double
            Dim CKD As Double
            Dim WholeCkF As Double = BinaryResources.GetDouble(8)

            Dim lastSliceIdx As Integer = DR_Slices.GetUpperBound(0)
            ' The first slice of the summation range depends on DR_Side: GetInt(0) by default,
            ' GetInt(1) when DR_Side equals GetInt(0).
            Dim cnr As Integer = BinaryResources.GetInt(0)
            If Me.DR_Side = BinaryResources.GetInt(0) Then
                cnr = BinaryResources.GetInt(1)
                Dim CntrZ As Integer = lastSliceIdx - BinaryResources.GetInt(0)
            End If
            Dim MaxZvalue As Double = BinaryResources.GetDouble(8)
            Dim BsFctr As Double
            Dim BSFctr_AColumn As Double
            Dim SumBaseFctr As Double

            Dim Fctrs() As Double
            Dim AColumn() As Double

            If Is2Dimensional = False Then
                For j = cnr To lastSliceIdx
                    ' The output arrays are cleared before each call so that a Nothing result from
                    ' GenerateSliceForcePolygonPathNew can be detected.
                    Fctrs = Nothing : AColumn = Nothing
                    DR_Slices(j).GenerateSliceForcePolygonPathNew(DR_Slices(j), Fctrs, AColumn, SDM)
                    If Fctrs IsNot Nothing Then
                        ' The base factor is the first polygon entry minus the last; the A-column
                        ' factor is the absolute difference of the first two A-column entries.
                        BsFctr = Fctrs(0) - Fctrs(Fctrs.GetUpperBound(0))
                        BSFctr_AColumn = System.Math.Abs(AColumn(0) - AColumn(1))
                    End If
                    ' A slice whose A-column factor equals BinaryResources.GetDouble(8) adds to
                    ' neither sum.
                    If BSFctr_AColumn <> BinaryResources.GetDouble(8) Then
                        MaxZvalue += BsFctr
                        SumBaseFctr += BSFctr_AColumn
                    End If
                Next
            Else
                ' The 2D branch does the same summation but leaves out slices flagged IsBelowWall.
                For j = cnr To lastSliceIdx
                    If DR_Slices(j).IsBelowWall = False Then
                        Fctrs = Nothing : AColumn = Nothing
                        DR_Slices(j).GenerateSliceForcePolygonPathNew(DR_Slices(j), Fctrs, AColumn, SDM)
                        If Fctrs IsNot Nothing Then
                            BsFctr = Fctrs(0) - Fctrs(Fctrs.GetUpperBound(0))
                            BSFctr_AColumn = System.Math.Abs(AColumn(0) - AColumn(1))
                        End If
                        If BSFctr_AColumn <> BinaryResources.GetDouble(8) Then
                            MaxZvalue += BsFctr
                            SumBaseFctr += BSFctr_AColumn
                        End If
                    End If

                Next
            End If
            ' The guard avoids dividing by the GetDouble(8) value. For example, an accumulated
            ' base sum of 30 over an A-column sum of 20 gives 1.5, which passes a MinFSreq of 1.3.
            If SumBaseFctr <> BinaryResources.GetDouble(8) Then MaxZvalue = Math.Abs(MaxZvalue / SumBaseFctr)
            If MaxZvalue > MinFSreq Then
                Checks = True
            Else
                ' Instead of suggesting the MinRequuredFS, we will take the FirstSliceFS only 
                ' as the Minimum Suggested Value. Usually FirstVertical Plane will have the 
                ' Right transverse Shears for dry, and for wet, if the first slice goes to 
                ' negative, but the other bottom slices still have a positive shear failure
                ' Return the MinFSreq and apply only for the first trial slices. Otherwise
                ' we cannot use FirstSliceFS and it will be too many computations without resistance. 

                Dim LastSlice As Integer
                Dim LS_fctr As Integer = 0
                ' The fallback scan runs from GetUpperBound minus GetInt(0) up to the last slice
                ' when DR_Side is at most GetInt(1). Otherwise it runs from GetInt(1) to
                ' GetInt(0), stepping by GetInt(0).
                If DR_Side <= BinaryResources.GetInt(1) Then
                    LS_fctr = DR_Slices.GetUpperBound(0) - BinaryResources.GetInt(0)
                    LastSlice = DR_Slices.GetUpperBound(0)
                Else
                    LS_fctr = BinaryResources.GetInt(1)
                    LastSlice = BinaryResources.GetInt(0)
                End If

                Do Until LS_fctr > LastSlice
                    ' The slice's driving sum is its restoring force, plus area times the sine of
                    ' the base angle (in radians), plus ExtraLoadX, minus BottomShift.
                    CkF = DR_Slices(LS_fctr).RestoringForce + (DR_Slices(LS_fctr).Area * Math.Sin(DR_Slices(LS_fctr).BaseAngle)) + DR_Slices(LS_fctr).ExtraLoadX - DR_Slices(LS_fctr).BottomShift
                    ' The magnitude of EffectiveForce times cos(BaseAngle) is signed by the
                    ' slice's own DR_Side before being added.
                    CkF += (Math.Abs(DR_Slices(LS_fctr).EffectiveForce * System.Math.Cos(DR_Slices(LS_fctr).BaseAngle)) * DR_Slices(LS_fctr).DR_Side)
                    CKD = DR_Slices(LS_fctr).Heave
                    ' Heave is the divisor, so a slice whose Heave equals GetDouble(8) is skipped
                    ' rather than divided by.
                    If CKD <> BinaryResources.GetDouble(8) Then
                        WholeCkF = CkF / CKD
                        If WholeCkF > MinFSreq Then
                            Checks = True
                            Exit Do
                        End If
                    End If
                    LS_fctr += BinaryResources.GetInt(0)
                Loop
            End If
            Return Checks
        End Function

        ''' <summary>
        ''' The Approximation to keep the OriginalFactor for multiplying the Ystar into Original_FXunbalance
        ''' </summary>
        ''' <param name="DR_Slices"></param>
        ''' <param name="NewYstar"></param>
        ''' <param name="SDM"></param>
        Public Function CorrectionRebalanceSliceForceBalanceX(ByRef DR_Slices() As Slice,
                                                               ByRef NewYstar As Double,
                                                               ByRef SDM As ProjectInfoHelper.ProjectInfo2) As Double


            Dim DRslct As Integer
            ' GetDouble(9) is returned unchanged when the summed U·cos term is not greater than
            ' GetDouble(8).
            Dim Retrn As Double = BinaryResources.GetDouble(9)
            Dim lastSliceIdx As Integer = DR_Slices.GetUpperBound(0)
            Dim DR_HE(lastSliceIdx) As Double
            Dim DR_FXun(lastSliceIdx) As Double
            Dim DR_Ucosa(lastSliceIdx) As Double
            Dim sumNFXun As Double
            Dim sumNHE As Double
            Dim sumNUcosa As Double

            ' Every slice from index GetInt(1) adds its EffectiveForce·cos(Gap) to the
            ' denominator. A slice adds its unbalanced X force only when HorizontalDelta differs
            ' from GetDouble(8) and that force differs from NewYstar·U·cos rounded to a whole
            ' number.
            For DRslct = BinaryResources.GetInt(1) To lastSliceIdx
                DR_FXun(DRslct) = DR_Slices(DRslct).ForceXunbalance(SDM)
                DR_HE(DRslct) = DR_Slices(DRslct).HorizontalDelta
                DR_Ucosa(DRslct) = DR_Slices(DRslct).EffectiveForce * Math.Cos(DR_Slices(DRslct).Gap)
                ' Math.Round rounds midpoints to even by default, so NewYstar 0.5 with U·cos 5
                ' gives 2.5, which compares as 2.
                If DR_HE(DRslct) <> BinaryResources.GetDouble(8) And DR_FXun(DRslct) <> Math.Round(NewYstar * DR_Ucosa(DRslct)) Then
                    sumNHE += DR_HE(DRslct)
                    sumNFXun += DR_FXun(DRslct)
                End If
                sumNUcosa += DR_Ucosa(DRslct)
            Next
            ' The result equals 1 + sumFX/sumU: an included unbalance total of 12 over a U·cos sum
            ' of 40 returns 1.3.
            If sumNUcosa > BinaryResources.GetDouble(8) Then Retrn = (sumNFXun + sumNUcosa) / sumNUcosa
            Return Retrn
        End Function

        ''' <summary>
        ''' Same ratio as the X-balance correction, but only slices flagged IsBelowWall contribute
        ''' their unbalance.
        ''' </summary>
        Public Function CorrectionRebalanceSliceMobShear(ByRef DR_Slices() As Slice,
                                                          ByRef NewYstar As Double,
                                                         ByRef SDM As ProjectInfoHelper.ProjectInfo2) As Double
            Dim DRslct As Integer
            Dim Retrn As Double = BinaryResources.GetDouble(9)
            Dim lastSliceIdx As Integer = DR_Slices.GetUpperBound(0)
            Dim DR_HE(lastSliceIdx) As Double
            Dim DR_FXun(lastSliceIdx) As Double
            Dim DR_Ucosa(lastSliceIdx) As Double
            Dim sumNFXunMob As Double
            Dim sumNUcosa As Double

            For DRslct = BinaryResources.GetInt(1) To lastSliceIdx
                DR_FXun(DRslct) = DR_Slices(DRslct).ForceXunbalance(SDM)
                DR_Ucosa(DRslct) = DR_Slices(DRslct).EffectiveForce * Math.Cos(DR_Slices(DRslct).Gap)
                If DR_FXun(DRslct) <> Math.Round(NewYstar * DR_Ucosa(DRslct)) And DR_Slices(DRslct).IsBelowWall = True Then
                    sumNFXunMob += DR_FXun(DRslct)
                End If
                sumNUcosa += DR_Ucosa(DRslct)
            Next
            ' The ratio is also withheld when the below-wall unbalance sum equals GetDouble(8),
            ' leaving the GetDouble(9) default.
            If sumNUcosa > BinaryResources.GetDouble(8) And sumNFXunMob <> BinaryResources.GetDouble(8) Then Retrn = (sumNFXunMob + sumNUcosa) / sumNUcosa
            Return Retrn
        End Function


        Public Function GetMinElevation() As Double
            ' With no slices the fixed resource value GetDouble(2805) is returned instead of a
            ' searched elevation.
            If Me.Slices Is Nothing Then Return BinaryResources.GetDouble(2805)
            ' The search is seeded with the first slice's BottomLeftY but then compares
            ' BottomLevel, so the result never exceeds that seed. A seed of 10 with bottom levels
            ' 12 and 9 gives 9.
            Dim MinNodeElev As Double = Me.Slices(BinaryResources.GetInt(1)).BottomLeftY
            For Nindex As Integer = BinaryResources.GetInt(1) To Me.Slices.GetUpperBound(0)
                MinNodeElev = Math.Min(MinNodeElev, Me.Slices(Nindex).BottomLevel)
            Next
            Return MinNodeElev
        End Function

    End Class

End Module
