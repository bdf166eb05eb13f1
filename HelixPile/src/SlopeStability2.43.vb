Partial Module SlopeStability2


    Partial Class SlopeAnalysis


        ''' <summary>
        ''' Picks the factor for one vehicle load and logs the reasoning into Current_Result, then
        ''' computes the vertical forces on the two end faces of a slice set and stores them on
        ''' those slices. The vehicle factor starts from the surcharge pair in SurcLL. The section's
        ''' load combination may fix it; otherwise it is chosen by comparing the vehicle's X at the
        ''' clamped slice index with dx. When the flag is set, it is finally divided by
        ''' LoadFactorSlopeGeneral. MomentForces_VerticalEndSoilForces calls
        ''' Calc_Tvertical_EndSlice, which dispatches on VER_Type to the end-face integrators; it
        ''' then writes the results that differ from the reset value into the end slices and sums
        ''' their moments about ER.X into DrivingSideHelper.
        ''' </summary>
        Public Function LoadFactorSlope_Vehicle(ByRef iSlice As Integer, ByRef LoadBlock As LoadCalculator.Vehicle, ByRef iVehicle As Integer,
                                                ByRef Options As SummaryTableBuilder.DesignSection, ByRef bSurcharge As Boolean, ByRef SurcLL As SoilCodeDefaults.SoilCodeSet, ByRef iLL As Integer,
                                                ByRef Current_Result As String,
                                                ByRef iLS As Integer,
                                                ByRef bLoadFactorSlopeGeneral As Boolean, ByRef LoadFactorSlopeGeneral As Double, ByRef dx As Double) As Double

            ' Never initialised; VB string concatenation treats a Nothing string as empty, so the
            ' first &= starts the text normally.
            Dim message As String

            Dim LDsrg As Double = BinaryResources.GetDouble(9)
            Dim iloadcombo As Integer = -1
            Dim k As Double = BinaryResources.GetDouble(9)
            Dim kf As Double = BinaryResources.GetDouble(9)
            Dim xi As Double

            ' Clamps iSlice to IsActive's upper bound so the ZCoords and XCoords reads use at most
            ' that index; the unclamped iSlice still goes into the message.
            Dim [iS] As Integer = Math.Min(iSlice, LoadBlock.IsActive.GetUpperBound(BinaryResources.GetInt(1)))


            ' str is inserted into every message that reports a chosen factor.
            Dim str As String = TextDecoder.Decode("", 61244)
            message &= TextDecoder.Decode("", 62792)
            message = message & TextDecoder.Decode("", 59000) & iSlice & TextDecoder.Decode("", 59447) & iVehicle & TextDecoder.Decode("", 58301) & LoadBlock.name & TextDecoder.Decode("", 63039) & Math.Round(LoadBlock.ZCoords([iS]), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62792)

            ' Without a surcharge, LDsrg and kf both keep their GetDouble(9) defaults, so the
            ' position rule cannot tell the two sides apart.
            If bSurcharge Then
                LDsrg = SurcLL.Cases(iLL).F_LV
                kf = SurcLL.Cases(iLL).F_LVfavor
            Else
                LDsrg = BinaryResources.GetDouble(9)
            End If
            k = LDsrg

            Dim kUnscaled As Double
            Dim iUpperLimit As Integer
            ' The combination branch runs only when combinations are enabled and the index is at
            ' least GetInt(1); otherwise control falls straight into Label1.
            If Options.UseLoadCombination And Options.LoadCombinationIndex >= BinaryResources.GetInt(1) Then
                Try
                    iUpperLimit = FootingLoadFactors.LoadCombinations.GetUpperBound(BinaryResources.GetInt(1))
                    iloadcombo = Options.LoadCombinationIndex
                    ' An out-of-range index writes two message parts and jumps to the position
                    ' rule, the same place a caught exception or factor 2 ends up.
                    If iloadcombo > iUpperLimit Then
                        message = message & TextDecoder.Decode("", 59400) & Options.LoadCombinationIndex & TextDecoder.Decode("", 61559) & iUpperLimit & TextDecoder.Decode("", 62792)
                        message &= TextDecoder.Decode("", 61606)
                        GoTo Label1
                    End If

                    ' Factors -1, 0 and 1 set k and jump to Label2, bypassing the position rule;
                    ' factor 2 and any unlisted value leave the Select and reach Label1 by falling
                    ' through.
                    Select Case FootingLoadFactors.LoadCombinations(iloadcombo).VehicleFactors(iVehicle).Factor
                        Case (-1)
                            k = BinaryResources.GetDouble(8)
                            message = message & TextDecoder.Decode("", 57364) & iloadcombo & TextDecoder.Decode("", 59567)
                            GoTo Label2
                        Case (0)
                            k = LDsrg
                            message = message & TextDecoder.Decode("", 60244) & str & TextDecoder.Decode("", 63287) & iloadcombo & TextDecoder.Decode("", 62693) & k & TextDecoder.Decode("", 62792)
                            GoTo Label2
                        Case (1)
                            k = kf
                            message = message & TextDecoder.Decode("", 58233) & str & TextDecoder.Decode("", 63287) & iloadcombo & TextDecoder.Decode("", 62693) & k & TextDecoder.Decode("", 62792)
                            GoTo Label2
                        Case (2)
                            message = message & TextDecoder.Decode("", 61517) & iloadcombo & TextDecoder.Decode("", 61431)
                    End Select

                Catch ex As Exception

                    message = message & TextDecoder.Decode("", 59400) & Options.LoadCombinationIndex & TextDecoder.Decode("", 58727)
                    message &= TextDecoder.Decode("", 61606)

                End Try
            End If

' The position rule is reached only when no combination factor was applied.
Label1:
            xi = dx

            ' With iLS at or below GetInt(1), vehicles at or left of dx get LDsrg and those to the
            ' right get kf; a larger iLS swaps them. Example: dx 10 and vehicle X 12 give kf when
            ' iLS is at or below GetInt(1), and LDsrg when iLS exceeds it.
            If iLS <= BinaryResources.GetInt(1) Then
                If LoadBlock.XCoords([iS]) <= xi Then
                    k = LDsrg
                    message = message & TextDecoder.Decode("", 59564) & str & TextDecoder.Decode("", 60904) & k & TextDecoder.Decode("", 62792)
                Else
                    k = kf
                    message = message & TextDecoder.Decode("", 63147) & str & TextDecoder.Decode("", 60904) & k & TextDecoder.Decode("", 62792)
                End If
            Else
                If LoadBlock.XCoords([iS]) <= xi Then
                    k = kf
                    message = message & TextDecoder.Decode("", 63378) & str & TextDecoder.Decode("", 60904) & k & TextDecoder.Decode("", 62792)
                Else
                    k = LDsrg
                    message = message & TextDecoder.Decode("", 59860) & str & TextDecoder.Decode("", 60904) & k & TextDecoder.Decode("", 62792)
                End If
            End If

' Both paths meet here, so the general factor divides combination-fixed and position-chosen values
' alike; a LoadFactorSlopeGeneral of zero gives Infinity or NaN rather than an exception.
Label2:
            If bLoadFactorSlopeGeneral Then
                kUnscaled = k
                k /= LoadFactorSlopeGeneral
                message = message & TextDecoder.Decode("", 58339) & Math.Round(kUnscaled, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62205) & Math.Round(LoadFactorSlopeGeneral, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58279) & Math.Round(k, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62792)
            End If

            ' Assigning the function name sets the return value without leaving the function, so
            ' the closing message is still built and appended.
            LoadFactorSlope_Vehicle = k

            message = message & TextDecoder.Decode("", 60232) & iVehicle & TextDecoder.Decode("", 63080)

            ' Appends to the caller's text, so repeated calls accumulate one block each.
            Current_Result = Current_Result & message

        End Function

        ''' <summary>
        ''' Fills DR's end-slice force fields from Calc_Tvertical_EndSlice and records the combined
        ''' moment of the two tension values about ER.X in DR.DrivingSideHelper; the side selection
        ''' depends on DR_Side, passed on as iSide.
        ''' </summary>
        Public Sub MomentForces_VerticalEndSoilForces(ByRef sl As SlopeSearchSettings, ByRef FlexibleMatReinfLayers As StageListHelpers.StageSettings, ByVal is1 As Integer, ByRef DR As SlopeAnalysis,
                                                      ByRef xc As FlowBoundaryHelpers.AnalysisOptions, ByRef NC As BoringHelpers.Boring, ByRef Sumforce_To_Moment_Stabilizing As WallAnalysis.RetainingWall,
                                                      ByRef ESA_Curves As List(Of EarthPressure.SoilLayer2), ByRef Proj As SoilCodeDefaults.SoilCodeSet, ByRef Opt As SummaryTableBuilder.DesignSection,
                                                      ByRef bVerbose As Boolean, ByRef SliceComputations_Verbose As Boolean, ByRef ER As SlipPoint, ByRef dll As WallAnalysis.WallSolver, ByRef DR_LS As CountryLookup.ProjectModel)

            ' isr is the last slice, whose right face forms the right end of the slice set.
            Dim isr As Integer = DR.Slices.GetUpperBound(BinaryResources.GetInt(1))

            Dim v5 As Double
            Dim T5 As Double
            Dim T6 As Double
            Dim V6 As Double

            ' The output order matters: v5 receives the left-face tension, T5 the right-face
            ' tension and T6 the left-face soil force.
            Calc_Tvertical_EndSlice(sl, FlexibleMatReinfLayers, is1, DR_Side, DR, xc, NC, Sumforce_To_Moment_Stabilizing, v5, T5, T6, V6, Opt.ProjectInfo.UnitSystem, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)

            ' Only values differing from the GetDouble(8) reset written by Calc_Tvertical_EndSlice
            ' update a slice, so an end with nothing computed keeps its existing fields.
            If v5 <> BinaryResources.GetDouble(8) Or T6 <> BinaryResources.GetDouble(8) Then
                DR.Slices(BinaryResources.GetInt(1)).ExtraLoadX = T6
                DR.Slices(BinaryResources.GetInt(1)).InterSliceForceLeft = v5
                ' Chi sits above BottomLeftY by the face height divided by GetDouble(43); for
                ' example, bottom 2 and head 8 give 2 + 6 / GetDouble(43).
                DR.Slices(BinaryResources.GetInt(1)).Chi = DR.Slices(BinaryResources.GetInt(1)).BottomLeftY + (DR.Slices(BinaryResources.GetInt(1)).LeftHead - DR.Slices(BinaryResources.GetInt(1)).BottomLeftY) / BinaryResources.GetDouble(43)
            End If

            If T5 <> BinaryResources.GetDouble(8) Or V6 <> BinaryResources.GetDouble(8) Then
                DR.Slices(isr).BottomShift = V6
                DR.Slices(isr).LeftLoad = T5
                ' Psi uses the same construction on the last slice's right face, from BottomLevel
                ' up to RightHead.
                DR.Slices(isr).Psi = DR.Slices(isr).BottomLevel + (DR.Slices(isr).RightHead - DR.Slices(isr).BottomLevel) / BinaryResources.GetDouble(43)
            End If

            ' Each end tension is multiplied by its horizontal distance from ER.X and taken as a
            ' magnitude before summing, so neither the lever arm's sign nor the force's sign can
            ' cancel the other. Example: v5 10, ER.X 12 and LeftX 2 give 100; T5 4 with RightX 20
            ' gives 32; the total is 132.
            DR.DrivingSideHelper = Math.Abs(v5 * (ER.X - DR.Slices(BinaryResources.GetInt(1)).LeftX)) + Math.Abs(T5 * (ER.X - DR.Slices(isr).RightX))

        End Sub

        ''' <summary>
        ''' Resets the four outputs, then, by VER_Type, integrates tension (Tvertical_EndSlice) and
        ''' soil force (FLATvertical_EndSliceSoil) from bottom to head over the left face of slice
        ''' GetInt(1), the right face of the last slice, or both, using v.VER_Ndiv steps.
        ''' </summary>
        Public Sub Calc_Tvertical_EndSlice(ByRef v As SlopeSearchSettings, ByRef FlexibleMatReinfLayers As StageListHelpers.StageSettings, ByVal is1 As Integer, ByRef iSide As Integer, ByRef DR As SlopeAnalysis,
                                           ByRef xc As FlowBoundaryHelpers.AnalysisOptions, ByRef NC As BoringHelpers.Boring, ByRef Sumforce_To_Moment_Stabilizing As WallAnalysis.RetainingWall, ByRef Tvertical_Cumulative_LCS As Double,
                                           ByRef Tvertical_Cumulative_RCS As Double, ByRef Tvertical_Cumulative_LCSsoil As Double, ByVal RCSsoil As Double, ByRef iunit As Integer,
                                           ByRef ESA_Curves As List(Of EarthPressure.SoilLayer2), ByRef Proj As SoilCodeDefaults.SoilCodeSet, ByRef Opt As SummaryTableBuilder.DesignSection, ByRef bVerbose As Boolean, ByRef SliceComputations_Verbose As Boolean,
                                           ByRef dll As WallAnalysis.WallSolver, ByRef DR_LS As CountryLookup.ProjectModel)

            ' Resetting first means Generic, an unmatched VER_Type, a skipped side, or a face
            ' whose head is not above its bottom all report GetDouble(8).
            Tvertical_Cumulative_LCS = BinaryResources.GetDouble(8)
            Tvertical_Cumulative_RCS = BinaryResources.GetDouble(8)
            Tvertical_Cumulative_LCSsoil = BinaryResources.GetDouble(8)
            RCSsoil = BinaryResources.GetDouble(8)

            Dim isr As Integer

            Select Case v.VER_Type

                Case (Vertical_Type.Generic) 'Generic

                    Tvertical_Cumulative_LCS = BinaryResources.GetDouble(8)
                    Tvertical_Cumulative_RCS = BinaryResources.GetDouble(8)

                Case (Vertical_Type.Rigid) 'Rigid

                    ' In the Rigid case, both ends are computed when the tension crack is off;
                    ' when it is on, DR_Side above GetInt(1) computes only the left end and any
                    ' other value only the right end. This branch reads DR_Side itself, not iSide,
                    ' and passes GetInt(1) as the Kp mode.
                    If DR_Side > BinaryResources.GetInt(1) OrElse Not v.UseTensionCrack Then
                        ' A face is integrated only when its head is strictly above its bottom,
                        ' which keeps the integration step positive for a positive VER_Ndiv.
                        If DR.Slices(BinaryResources.GetInt(1)).LeftHead > DR.Slices(BinaryResources.GetInt(1)).BottomLeftY Then
                            'Calculate the tension at the end over the Y calculation slices
                            Tvertical_Cumulative_LCS = Tvertical_EndSlice(BinaryResources.GetInt(1), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                            'Calculate the rigid vert slice force over the X calculation slices
                            Tvertical_Cumulative_LCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(1), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                        Else
                            Tvertical_Cumulative_LCS = BinaryResources.GetDouble(8)
                            Tvertical_Cumulative_LCSsoil = BinaryResources.GetDouble(8)
                        End If
                    End If

                    'Calculate the Tension at the End Slice (right side)
                    If DR_Side <= BinaryResources.GetInt(1) OrElse Not v.UseTensionCrack Then
                        isr = DR.Slices.GetUpperBound(BinaryResources.GetInt(1))
                        If DR.Slices(isr).RightHead > DR.Slices(isr).BottomLevel Then
                            Tvertical_Cumulative_RCS = Tvertical_EndSlice(BinaryResources.GetInt(1), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                            RCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(1), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                        Else
                            Tvertical_Cumulative_RCS = BinaryResources.GetDouble(8)
                            RCSsoil = BinaryResources.GetDouble(8)
                        End If
                    End If

                Case (Vertical_Type.Flextensible) 'Flexible

                    ' In the Flexible case with iSide -1, the right end is always integrated with
                    ' Kp mode GetInt(3), and the left end only when the tension crack is off, with
                    ' mode GetInt(0). Exit Sub stops the general flexible path below from
                    ' overwriting these results.
                    If iSide = -1 Then

                        If Not v.UseTensionCrack Then
                            If DR.Slices(BinaryResources.GetInt(1)).LeftHead > DR.Slices(BinaryResources.GetInt(1)).BottomLeftY Then
                                'Calculate the tension at the end over the Y calculation slices
                                Tvertical_Cumulative_LCS = Tvertical_EndSlice(BinaryResources.GetInt(0), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                                'Calculate the rigid vert slice force over the X calculation slices
                                Tvertical_Cumulative_LCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(0), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                            Else
                                Tvertical_Cumulative_LCS = BinaryResources.GetDouble(8)
                                Tvertical_Cumulative_LCSsoil = BinaryResources.GetDouble(8)
                            End If
                        End If

                        isr = DR.Slices.GetUpperBound(BinaryResources.GetInt(1))
                        If DR.Slices(isr).RightHead > DR.Slices(isr).BottomLevel Then
                            Tvertical_Cumulative_RCS = Tvertical_EndSlice(BinaryResources.GetInt(3), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)

                            RCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(3), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                        Else
                            Tvertical_Cumulative_RCS = BinaryResources.GetDouble(8)
                            RCSsoil = BinaryResources.GetDouble(8)
                        End If
                        Exit Sub
                    End If

                    ' For any other iSide the roles swap: the left end is always integrated with
                    ' mode GetInt(3), and the right end, only when the tension crack is off, with
                    ' mode GetInt(0).
                    If DR.Slices(BinaryResources.GetInt(1)).LeftHead > DR.Slices(BinaryResources.GetInt(1)).BottomLeftY Then
                        'Calculate the tension at the end over the Y calculation slices
                        Tvertical_Cumulative_LCS = Tvertical_EndSlice(BinaryResources.GetInt(3), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                        'Calculate the rigid vert slice force over the X calculation slices
                        Tvertical_Cumulative_LCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(3), FlexibleMatReinfLayers, is1, DR.Slices(BinaryResources.GetInt(1)).LeftX, DR.Slices(BinaryResources.GetInt(1)).BottomLeftY, DR.Slices(BinaryResources.GetInt(1)).LeftHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                    Else
                        Tvertical_Cumulative_LCS = BinaryResources.GetDouble(8)
                        Tvertical_Cumulative_LCSsoil = BinaryResources.GetDouble(8)
                    End If

                    If Not v.UseTensionCrack Then
                        isr = DR.Slices.GetUpperBound(BinaryResources.GetInt(1))
                        If DR.Slices(isr).RightHead > DR.Slices(isr).BottomLevel Then
                            Tvertical_Cumulative_RCS = Tvertical_EndSlice(BinaryResources.GetInt(0), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                            'Calculate the rigid vert slice force over the X calculation slices
                            RCSsoil = FLATvertical_EndSliceSoil(BinaryResources.GetInt(0), FlexibleMatReinfLayers, is1, DR.Slices(isr).RightX, DR.Slices(isr).BottomLevel, DR.Slices(isr).RightHead, v.VER_Ndiv, xc, NC, Sumforce_To_Moment_Stabilizing, iunit, ESA_Curves, Proj, Opt, bVerbose, SliceComputations_Verbose, dll, DR_LS)
                        Else
                            Tvertical_Cumulative_RCS = BinaryResources.GetDouble(8)
                            RCSsoil = BinaryResources.GetDouble(8)
                        End If
                    End If

            End Select
        End Sub

    End Class

    ' SlopeSearchSettings.VER_Type, the vertical-slice model; no file numbers them, so they follow the order
    ' the slice routine lists them.
    Public Enum Vertical_Type
        Generic = 0
        Rigid = 1
        ''' <summary>
        ''' Selects the branch of Calc_Tvertical_EndSlice where iSide decides which end is always
        ''' integrated.
        ''' </summary>
        Flextensible = 2
    End Enum
End Module
