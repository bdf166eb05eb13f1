' Picks the load factor for one vehicle at one stage and appends a readable trace of how it was
' chosen to the caller's report. It starts from the favourable and unfavourable vehicle factors of
' the active code set. A load-combination setting can then pick the factor directly and skip the
' position test. Otherwise the vehicle's X position is compared with the end of the left surface,
' and the support count decides which side gets which factor. A limiting side finally divides the
' result by the transverse factor.
Partial Module FootingLoadFactors

    Function LoadFactor_Vehicle(ByRef conSerial As Integer,
                              ByRef conPoint As LoadCalculator.Vehicle,
                              ByRef lsi As Integer,
                              ByRef selectedLoadComb As SummaryTableBuilder.DesignSection,
                              ByRef selectedRailRoad As StageListHelpers.StageSettings,
                              ByRef selectedWeight As SoilCodeDefaults.SoilCodeSet,
                              ByRef si As Integer,
                              ByRef ComputationReport As String,
                              ByRef nSupports As Integer,
                              ByRef HasLimitingSide As Boolean,
                              ByRef TransverseFactor As Double) As Double
        Dim ComputationPath As String = ""
        ' All three factors start from the same resource value, so if neither code flag is set,
        ' both LiveLoadFactor and LimitingLoadFactor stay equal to it.
        Dim LiveLoadFactor As Double = BinaryResources.GetDouble(9)
        Dim LoadCombActiveFactorIndex As Integer = -1
        Dim LimitingLoadFactor As Double = BinaryResources.GetDouble(9)
        Dim LoadFactor As Double = BinaryResources.GetDouble(9)
        Dim FinishChainage As Double
        Dim inverter As Integer
        Dim FinishIndex As Integer
        Dim cx As String

        ' The index is capped at the upper bound of IsActive and then also used for ZCoords and
        ' XCoords, so those arrays must be at least that long; a negative conSerial is not raised
        ' and would make the indexing throw.
        inverter = Math.Min(conSerial, conPoint.IsActive.GetUpperBound(0))
        cx = " Cx = "

        ComputationPath += TextDecoder.Decode("", 60072)

        ComputationPath += TextDecoder.Decode("", 57596) &
                    conSerial & TextDecoder.Decode("", 58850) &
                    lsi & TextDecoder.Decode("", 57489) &
                    conPoint.name & TextDecoder.Decode("", 63150) &
                    Math.Round(conPoint.ZCoords(inverter), 3) & TextDecoder.Decode("", 60072)

        'Logging the load factors---------------
        If selectedRailRoad.SoilCode_Use Then
            LiveLoadFactor = selectedWeight.Cases(si).F_LV
            LimitingLoadFactor = selectedWeight.Cases(si).F_LVfavor
        ElseIf selectedRailRoad.UseMultipleCodes Then
            LiveLoadFactor = selectedWeight.Cases(si).F_LV
            LimitingLoadFactor = selectedWeight.Cases(si).F_LVfavor
        Else
            LiveLoadFactor = BinaryResources.GetDouble(9)
        End If

        LoadFactor = LiveLoadFactor

        ' This reads as (LoadCombinationIndex < 0) = False, that is, index >= 0; the
        ' non-short-circuit And evaluates both sides.
        If selectedLoadComb.UseLoadCombination And selectedLoadComb.LoadCombinationIndex < 0 = False Then
            Try

                Dim dx As Integer = LoadCombinations.GetUpperBound(0)
                LoadCombActiveFactorIndex = selectedLoadComb.LoadCombinationIndex

                ' An index past the end of LoadCombinations is only logged, and LoadFactor falls
                ' through to the position test below.
                If LoadCombActiveFactorIndex > dx Then
                    ComputationPath += TextDecoder.Decode("", 63315) & selectedLoadComb.LoadCombinationIndex & TextDecoder.Decode("", 62128) & dx & TextDecoder.Decode("", 60072)
                    ComputationPath += TextDecoder.Decode("", 57930)
                Else
                    ' Factor codes -1, 0 and 1 set the factor and jump past the position test;
                    ' code 2, or any other value, only logs and falls through.
                    Select Case LoadCombinations(LoadCombActiveFactorIndex).VehicleFactors(lsi).Factor
                        Case -1
                            LoadFactor = BinaryResources.GetDouble(8)
                            ComputationPath += TextDecoder.Decode("", 58746) & LoadCombActiveFactorIndex & TextDecoder.Decode("", 63097)
                            GoTo ApplyTransverse
                        Case 0
                            LoadFactor = LiveLoadFactor
                            ComputationPath += TextDecoder.Decode("", 58069) & cx & TextDecoder.Decode("", 58703) & LoadCombActiveFactorIndex & TextDecoder.Decode("", 61651) & LoadFactor & TextDecoder.Decode("", 60072)
                            GoTo ApplyTransverse
                        Case 1
                            LoadFactor = LimitingLoadFactor
                            ComputationPath += TextDecoder.Decode("", 63444) & cx & TextDecoder.Decode("", 58703) & LoadCombActiveFactorIndex & TextDecoder.Decode("", 61651) & LoadFactor & TextDecoder.Decode("", 60072)
                            GoTo ApplyTransverse
                        Case 2
                            ComputationPath += TextDecoder.Decode("", 62915) & LoadCombActiveFactorIndex & TextDecoder.Decode("", 58133)
                    End Select
                End If
            Catch ex As Exception
                ComputationPath += TextDecoder.Decode("", 63315) & selectedLoadComb.LoadCombinationIndex & TextDecoder.Decode("", 59060)
                ComputationPath += TextDecoder.Decode("", 57930)
            End Try
        End If
        '----------------------------------------
        FinishIndex = selectedRailRoad.LeftSurface.GetUpperBound(0)
        ' The last point of LeftSurface gives the finish chainage; an empty array would make this
        ' index throw.
        FinishChainage = selectedRailRoad.LeftSurface(FinishIndex).X

        ' With no supports, a vehicle at or before the finish chainage gets the live factor and
        ' one beyond it gets the limiting factor; with supports the mapping is reversed. For
        ' example, finish X = 40, vehicle X = 42, nSupports = 0 gives LimitingLoadFactor.
        If nSupports <= 0 Then
            If conPoint.XCoords(inverter) <= FinishChainage Then
                LoadFactor = LiveLoadFactor
                ComputationPath += TextDecoder.Decode("", 63259) & cx & TextDecoder.Decode("", 58304) & LoadFactor & TextDecoder.Decode("", 60072)
            Else
                LoadFactor = LimitingLoadFactor
                ComputationPath += TextDecoder.Decode("", 63378) & cx & TextDecoder.Decode("", 58304) & LoadFactor & TextDecoder.Decode("", 60072)
            End If
        Else
            If conPoint.XCoords(inverter) <= FinishChainage Then
                LoadFactor = LimitingLoadFactor
                ComputationPath += TextDecoder.Decode("", 61096) & cx & TextDecoder.Decode("", 58304) & LoadFactor & TextDecoder.Decode("", 60072)
            Else
                LoadFactor = LiveLoadFactor
                ComputationPath += TextDecoder.Decode("", 58749) & cx & TextDecoder.Decode("", 58304) & LoadFactor & TextDecoder.Decode("", 60072)
            End If
        End If

ApplyTransverse:
        ' Every branch reaches this label, including the GoTo jumps. For example, 1.5 / 1.25 =
        ' 1.2. A zero TransverseFactor yields Infinity or NaN under Double division rather than an
        ' exception.
        If HasLimitingSide Then
            Dim F As Double = LoadFactor
            LoadFactor = LoadFactor / TransverseFactor

            ComputationPath += "   F = " & Math.Round(F, 3) & " / " & Math.Round(TransverseFactor, 3) & " = " & Math.Round(LoadFactor, 3) & TextDecoder.Decode("", 60072)
        End If

        ComputationPath += "LoadFactor Vehicle" & "(" & lsi & ")= "

        ' The trace is appended and never replaces the report, so repeated calls build up text in
        ' the same string.
        ComputationReport = ComputationReport & ComputationPath

        Return LoadFactor
    End Function

End Module
