' Computes, for one wall stage, the ratio of an accumulated resisting resultant to a driving
' resultant at the toe, and returns it. It also reports both resultants through Fdrive and Fresist
' and a depth through Uw_aiHtot, and appends a report to Text and, when b_iFR is set, to
' formulariofsToe. Place_SidePres and Place_SidePresRES are called first, and then per-node arrays
' are summed down the wall from node xTB+1 to the active bottom node. The sign of that sum and the
' sign of hA choose the formula. A last scan finds the first node whose running sum reaches a
' threshold and sets the depth from it.
Partial Module SoilSpringSetup

    Public Function FS_Toe_MULTI_PAS(ByVal edt As Integer, ByRef wallSolver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByVal ixMAX As Integer, ByVal ixMIN As Integer, ByRef pvR() As Double, ByVal hOT As Double, ByVal hA As Double, ByVal xTB As Integer, ByRef Uw_aiHtot As Double, ByRef Uw_aiFO As Double, ByRef Uw_aiFR As Double, ByRef PassTPRES_controll As Boolean, ByRef Fdrive As Double, ByRef Fresist As Double, ByRef Text As String, ByRef ES As String, ByRef b_iFR As Boolean, ByRef formulariofsToe As FormulaFormatting.FractionBuilder, ByRef check As Boolean, ByRef Uw_WAH As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef prjInfo As ProjectInfoHelper.ProjectInfo2, Optional ByVal SF As Double = 0) As Double

        Dim Uw_aiFSr As Double
        Dim hAextra As Double
        ' The height passed to both pressure-placement calls starts at hOT and is lowered to
        ' wall.ELpass only when the wall has UseElPass set; Math.Min means a larger ELpass never
        ' raises it.
        Dim hAMAX As Double = hOT
        If wall.UseElPass = True Then
            hAMAX = Math.Min(hAMAX, wall.ELpass)
        End If

        Dim i As Integer
        Dim ip As Integer
        Dim Uw_aiFRsum As Double
        Dim Uw_aiFO0() As Double
        ' Every per-node array below is declared with upper bound NodeCount, so valid indices run
        ' from 0 to NodeCount inclusive; Uw_ELactv and xTB must fall inside that range or the
        ' loops index out of bounds.
        Dim NumberOfElements As Integer = wallSolver.NodeCount()
        Dim Uw_aiFOr(NumberOfElements) As Double
        Dim Uw_aiUTC(NumberOfElements) As Double
        Dim Uw_aiFOdxr(NumberOfElements) As Double
        Dim Uw_aiFRdxr(NumberOfElements) As Double
        Dim Uw_aiUHC(NumberOfElements) As Double
        Dim Uw_aiFOmin(NumberOfElements) As Double
        ' Uw_aiFO0 is the running sum that drives every branch. Its entries at or below xTB are
        ' never written by the loops, so they stay zero and act as the starting value of the sum.
        ReDim Uw_aiFO0(NumberOfElements)
        Dim Uw_aiFRs(NumberOfElements) As Double

        ' Uw_ELactv is the node index matching the stage's active wall bottom. Every summation
        ' loop stops at it, and its entry in Uw_aiFO0 is the total used in all the ratios.
        Dim Uw_ELactv As Integer = WallDesign.Find_iAtEL(wallSolver, stage.WallBottomActive)
        Dim Uw_aiFWr() As Double
        Dim dH_FO_FR As Double
        Dim disOTo As Double
        Dim disOTn As Double
        Dim Uw_aieHTOT As Double
        Dim hL As Double

        ' When formula output is on, the heading goes in before any number is built, so the
        ' formula lines that follow come after it.
        If b_iFR = True Then
            formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 62488))
        End If
        ' dH_FO_FR scales each elevation step in the summation loops and the depth results.
        ' Dividing by ReturnWallInclinedCosSine(wall) makes it depend on the wall's inclination,
        ' so a change there changes every increment.
        dH_FO_FR = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(wall)

        ' ixMAX picks the side. With -1, hA keeps its sign and Place_SidePresRES gets direction 1.
        ' With any other value, hA is negated and the direction is -1. Later branches test ixMAX
        ' only against -1 and 1.
        If ixMAX = -1 Then

            ' The four arrays Uw_aiFOr, Uw_aiUTC, Uw_aiFOdxr and Uw_aiFRdxr are passed in zeroed,
            ' and the summation loops read them afterwards. Both calls must therefore come before
            ' those loops.
            Place_SidePres(edt, wallSolver, Uw_aiFOr, Uw_aiUTC, hAMAX, ixMAX, ixMAX, Uw_aiFO, Uw_aiFR, PassTPRES_controll, check)
            Place_SidePresRES(edt, wallSolver, Uw_aiFOdxr, Uw_aiFRdxr, hAMAX, 1, ixMAX, Uw_aiFO, Uw_aiFR, PassTPRES_controll, check)
            ' Splits each pvR entry from 0 to Uw_ELactv into its non-negative part in Uw_aiUHC and
            ' its non-positive part in Uw_aiFOmin, leaving pvR itself unchanged.
            For i = 0 To Uw_ELactv
                Uw_aiUHC(i) = Math.Max(pvR(i), 0)
                Uw_aiFOmin(i) = Math.Min(pvR(i), 0)
            Next
            ' Builds the running sum one elevation step at a time, from node i-1 to node i. The
            ' bracket combines Uw_aiFRdxr and Uw_aiUTC at node i with Uw_aiFOdxr and Uw_aiFOr at
            ' node i-1. It is scaled by dH_FO_FR and the elevation drop, divided by GetDouble(11),
            ' and pvR(i) is added. Example: bracket 10, dH_FO_FR 1, drop 0.5 and pvR(i) 2 give an
            ' increment of 5 / GetDouble(11) + 2. xTB must be at least 0 so that i-1 is a valid
            ' index.
            For i = xTB + 1 To Uw_ELactv
                Uw_aiFO0(i) = Uw_aiFO0(i - 1) + (Uw_aiFRdxr(i) - Uw_aiUTC(i) + (Uw_aiFOdxr(i - 1) - Uw_aiFOr(i - 1))) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11) + pvR(i)
            Next

        Else

            ' hA is passed ByVal, so this sign flip is local. From here on, a positive hA on this
            ' side means the caller passed a negative value, and all later sign tests see the
            ' flipped value.
            hA = -hA

            Place_SidePres(edt, wallSolver, Uw_aiFOr, Uw_aiUTC, hAMAX, ixMAX, ixMAX, Uw_aiFO, Uw_aiFR, PassTPRES_controll, check)
            ' Same placement as the other side, except Place_SidePresRES receives direction -1
            ' instead of 1.
            Place_SidePresRES(edt, wallSolver, Uw_aiFOdxr, Uw_aiFRdxr, hAMAX, -1, ixMAX, Uw_aiFO, Uw_aiFR, PassTPRES_controll, check)

            For i = 0 To Uw_ELactv
                Uw_aiUHC(i) = Math.Max(pvR(i), 0)
                Uw_aiFOmin(i) = Math.Min(pvR(i), 0)
            Next

            ' Same running-sum formula as the other side. Only the arrays filled by the placement
            ' calls differ.
            For i = xTB + 1 To Uw_ELactv
                Uw_aiFO0(i) = Uw_aiFO0(i - 1) + (Uw_aiFRdxr(i) - Uw_aiUTC(i) + (Uw_aiFOdxr(i - 1) - Uw_aiFOr(i - 1))) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11) + pvR(i)
            Next

        End If

        ' The report and ratio selection run inside this Try. Any exception raised here is
        ' discarded by the empty Catch. Execution then goes on to the depth scan with whatever
        ' Uw_aiFSr, Fdrive, Fresist and hAextra held at that point; Uw_aiFSr is 0 if it was never
        ' assigned.
        Try

            ' Fdrive and Fresist are reset so that a branch which does not assign them returns 0
            ' instead of the caller's old value.
            Fdrive = 0
            Fresist = 0

            Text &= ES & TextDecoder.Decode("", 60862) & wallSolver.Spacing & TextDecoder.Decode("", 62488) & prjInfo.Panel & TextDecoder.Decode("", 63362)

            ' The spacing line is always appended to Text, but the matching formula entry is added
            ' only when b_iFR is set. The same Text-always and formula-only-if-flagged split holds
            ' in every branch below.
            If b_iFR = True Then
                formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60559), TextDecoder.Decode("", 60980), CStr(Math.Round(wallSolver.Spacing, 3)), prjInfo.Panel)
            End If

            ' A positive total at the active bottom selects the branches in which the running sum
            ' is compared with hA alone. A zero or negative total goes to the Else part, which
            ' rebuilds the sums without the subtracted terms.
            If Uw_aiFO0(Uw_ELactv) > 0 Then
                ' The hA > 0 branches for ixMAX -1 and 1 compute the same result. When ixMAX is
                ' neither -1 nor 1 and hA is positive, only the final Else matches, and the ratio
                ' becomes GetDouble(86).
                If hA > 0 And ixMAX = -1 Then

                    ' The ratio adds Uw_WAH to the accumulated total and divides by hA. Example:
                    ' total 12, Uw_WAH 3 and hA 5 give (12 + 3) / 5 = 3. Fresist keeps the total
                    ' without Uw_WAH.
                    Uw_aiFSr = (Uw_aiFO0(Uw_ELactv) + Uw_WAH) / hA
                    Fdrive = hA
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    Text &= ES & TextDecoder.Decode("", 61420) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 61033) & Math.Round(wallSolver.RES.EL(xTB), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 58652) & Math.Round(hA, 3) & TextDecoder.Decode("", 62488) & prjInfo.Material & TextDecoder.Decode("", 60878) & Math.Round(hA / wallSolver.Spacing, 3) & prjInfo.Material & TextDecoder.Decode("", 61248) & prjInfo.Panel & TextDecoder.Decode("", 63362)

                    ' The zero and non-zero Uw_WAH cases differ only in the report text. When
                    ' Uw_WAH is non-zero, an extra line shows its value before the ratio line.
                    If Uw_WAH = 0 Then
                        Text &= ES & TextDecoder.Decode("", 60823) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 61248) & Math.Round(Fdrive, 3) & TextDecoder.Decode("", 60878) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    Else
                        Text &= ES & TextDecoder.Decode("", 59160) & Math.Round(Uw_WAH, 3) & prjInfo.Material & TextDecoder.Decode("", 58863)
                        Text &= ES & TextDecoder.Decode("", 58558) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 61248) & Math.Round(Fdrive, 3) & TextDecoder.Decode("", 60878) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    End If

                    ' The formula entries follow the computation in order: active bottom
                    ' elevation, spacing, hA, Fresist, both divided by spacing, and then the
                    ' ratio. When Uw_WAH is non-zero, its sum with the total is shown as its own
                    ' step.
                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60992), TextDecoder.Decode("", 61292), CStr(Math.Round(wallSolver.RES.EL(Uw_ELactv), 3)), prjInfo.Panel)
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 61413) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        formulariofsToe.Add_TwoParameterSubtract(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61897), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60628), CStr(Math.Round(Fresist, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58372) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 59317), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), TextDecoder.Decode("", 58136), "", CStr(Math.Round(hA / wallSolver.Spacing, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60544) & prjInfo.Panel)
                        formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62993), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), TextDecoder.Decode("", 58136), "", CStr(Math.Round(Fresist / wallSolver.Spacing, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60544) & prjInfo.Panel)
                        If Uw_WAH = 0 Then
                            formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62989), TextDecoder.Decode("", 60126), CStr(Math.Round(Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterAdd(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60126), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), CStr(Math.Round(Uw_aiFO0(Uw_ELactv) + Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        End If
                    End If

                ElseIf hA > 0 And ixMAX = 1 Then

                    ' Reached when ixMAX is 1 and the caller's hA was negative, because hA was
                    ' negated above. The computation matches the ixMAX = -1 branch.
                    Uw_aiFSr = (Uw_aiFO0(Uw_ELactv) + Uw_WAH) / hA
                    Fdrive = hA
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    Text &= ES & TextDecoder.Decode("", 61420) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 61033) & Math.Round(wallSolver.RES.EL(xTB), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 58652) & Math.Round(hA, 3) & TextDecoder.Decode("", 62488) & prjInfo.Material & TextDecoder.Decode("", 60878) & Math.Round(hA / wallSolver.Spacing, 3) & prjInfo.Material & TextDecoder.Decode("", 61248) & prjInfo.Panel & TextDecoder.Decode("", 63362)

                    If Uw_WAH = 0 Then
                        Text &= ES & TextDecoder.Decode("", 60823) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 61248) & Math.Round(Fdrive, 3) & TextDecoder.Decode("", 60878) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    Else
                        Text &= ES & TextDecoder.Decode("", 59160) & Math.Round(Uw_WAH, 3) & prjInfo.Material & TextDecoder.Decode("", 58863)
                        Text &= ES & TextDecoder.Decode("", 58558) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 61248) & Math.Round(Fdrive, 3) & TextDecoder.Decode("", 60878) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    End If

                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60992), TextDecoder.Decode("", 61292), CStr(Math.Round(wallSolver.RES.EL(Uw_ELactv), 3)), prjInfo.Panel)
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 61413) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), CStr(Math.Round(Fresist, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58372) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 59317), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), TextDecoder.Decode("", 58136), "", CStr(Math.Round(hA / wallSolver.Spacing, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60544) & prjInfo.Panel)
                        formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62993), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), TextDecoder.Decode("", 58136), "", CStr(Math.Round(Fresist / wallSolver.Spacing, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60544) & prjInfo.Panel)
                        If Uw_WAH = 0 Then
                            formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62989), TextDecoder.Decode("", 60126), CStr(Math.Round(Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterAdd(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60126), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), CStr(Math.Round(Uw_aiFO0(Uw_ELactv) + Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61699), CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        End If
                    End If

                ElseIf hA = 0 And (Uw_aiFO0(Uw_ELactv) = 0) = False Then

                    ' With hA equal to zero there is no divisor. The ratio takes the fixed value
                    ' GetDouble(86), Fresist records the total, and Fdrive stays 0. Inside the
                    ' positive-total branch, the test against a zero total always passes.
                    Uw_aiFSr = BinaryResources.GetDouble(86)
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    Text &= ES & TextDecoder.Decode("", 62367) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text = Text & ES & TextDecoder.Decode("", 58199)

                    ' The formula shows the ratio as text instead of a computed fraction, because
                    ' no driving value exists to divide by.
                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 61237))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 63722), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 63225), TextDecoder.Decode("", 59893))
                    End If

                ElseIf hA < 0 Then

                    ' A negative hA here discards the sum built before the Try and starts again
                    ' from zero for nodes 0 to Uw_ELactv, splitting the terms into a resisting sum
                    ' and a separate driving sum.
                    For i = 0 To Uw_ELactv
                        Uw_aiFO0(i) = 0
                    Next
                    Uw_aiFRsum = 0
                    ' The resisting sum in Uw_aiFO0 uses only Uw_aiFRdxr at node i and Uw_aiFOdxr
                    ' at node i-1. The driving sum uses Uw_aiUTC and Uw_aiFOr, both at node i-1,
                    ' plus pvR(i). Both use the same step scale as the earlier loop.
                    For i = xTB + 1 To Uw_ELactv
                        Uw_aiFO0(i) = Uw_aiFO0(i - 1) + (Uw_aiFRdxr(i) + Uw_aiFOdxr(i - 1)) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11)
                        Uw_aiFRsum = Uw_aiFRsum + (Uw_aiUTC(i - 1) + Uw_aiFOr(i - 1)) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11) + pvR(i)
                        ' Uw_aiFRs keeps the driving sum at every node, so the scan below can
                        ' compare both sums node by node and not only at the bottom.
                        Uw_aiFRs(i) = Uw_aiFRsum
                    Next

                    ' The ratio is computed only when the driving sum is positive. Otherwise it
                    ' takes GetDouble(86), and Fdrive stays at its reset value of 0.
                    If Uw_aiFRsum > 0 Then
                        Uw_aiFSr = Uw_aiFO0(Uw_ELactv) / Uw_aiFRsum
                        Fdrive = Uw_aiFRsum
                    Else
                        Uw_aiFSr = BinaryResources.GetDouble(86)
                    End If
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61115), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 61830))
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 57857) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 63018) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & prjInfo.Panel)
                        ' The comparison against GetDouble(86) tells whether the ratio was
                        ' actually computed. If it was not, the formula shows the text ratio
                        ' instead of a fraction.
                        If Uw_aiFSr <> BinaryResources.GetDouble(86) Then
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), CStr(Math.Round(Fdrive, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62091), CStr(Math.Round(Fresist, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 59749))
                            formulariofsToe.Add_TwoParameterFraction(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62091), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 63722), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 63225), TextDecoder.Decode("", 63689))
                        End If
                    End If

                    ' Scans from the node after wallSolver.RES.bb(edt) down to the active bottom
                    ' for the first node where the resisting sum reaches the driving sum. At that
                    ' node the depth is dH_FO_FR times the elevation drop from node bb(edt), and
                    ' the method returns at once without running the later scan.
                    For ip = wallSolver.RES.bb(edt) + 1 To Uw_ELactv
                        If Uw_aiFO0(ip) >= Uw_aiFRs(ip) Then
                            Uw_aiHtot = dH_FO_FR * (wallSolver.RES.EL(wallSolver.RES.bb(edt)) - wallSolver.RES.EL(ip))
                            If b_iFR = True Then
                                formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62353), TextDecoder.Decode("", 59108), CStr(Math.Round(Uw_aiHtot, 3)), prjInfo.Panel & TextDecoder.Decode("", 61500))
                            End If
                            Return Uw_aiFSr
                        End If
                    Next
                    ' If no node satisfies the test, the depth is set to GetDouble(3). Control
                    ' then reaches the scan after the Try, which can overwrite it when the ratio
                    ' is positive.
                    Uw_aiHtot = BinaryResources.GetDouble(3)

                Else
                    ' Reached only when hA is positive but ixMAX is neither -1 nor 1, or when hA
                    ' is not a number. In either case the ratio takes the fixed value
                    ' GetDouble(86).
                    Uw_aiFSr = BinaryResources.GetDouble(86)
                End If

            Else

                ' ReDim without Preserve discards the earlier sum. Uw_aiFO0 and the new Uw_aiFWr
                ' both run from 0 to Uw_ELactv, and every entry starts at zero.
                ReDim Uw_aiFO0(Uw_ELactv)
                ReDim Uw_aiFWr(Uw_ELactv)
                ' Builds the resisting sum from Uw_aiFRdxr and Uw_aiFOdxr. Uw_aiFWr collects
                ' Uw_aiUTC at node i and Uw_aiFOr at node i-1, plus pvR(i), with the same step
                ' scale.
                For i = xTB + 1 To Uw_ELactv
                    Uw_aiFO0(i) = Uw_aiFO0(i - 1) + (Uw_aiFRdxr(i) + Uw_aiFOdxr(i - 1)) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11)
                    Uw_aiFWr(i) = Uw_aiFWr(i - 1) + (Uw_aiUTC(i) + Uw_aiFOr(i - 1)) * dH_FO_FR * (wallSolver.RES.EL(i - 1) - wallSolver.RES.EL(i)) / BinaryResources.GetDouble(11) + pvR(i)
                Next

                If hA > 0 And ixMAX = -1 Then

                    ' For positive hA the driving side is hA plus the Uw_aiFWr total. Example:
                    ' total 6, Uw_WAH 0, hA 5 and Uw_aiFWr total 7 give 6 / 12 = 0.5.
                    Uw_aiFSr = (Uw_aiFO0(Uw_ELactv) + Uw_WAH) / (hA + Uw_aiFWr(Uw_ELactv))
                    ' Setting hAextra to hA doubles the threshold used by the depth scan after the
                    ' Try, making it 2 * hA; hA 5 gives a threshold of 10.
                    hAextra = hA
                    Fdrive = hA + Uw_aiFWr(Uw_ELactv)
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    ' The report lists the active bottom elevation, the resisting total from xTB,
                    ' hA, the Uw_aiFWr total, and then the ratio. The zero and non-zero Uw_WAH
                    ' versions differ only in the wording of the ratio line.
                    Text &= ES & TextDecoder.Decode("", 61420) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 58926) & Math.Round(wallSolver.RES.EL(xTB), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFO0(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 62488) & Math.Round(hA, 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 59718) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)

                    If Uw_WAH = 0 Then
                        Text &= ES & TextDecoder.Decode("", 60439) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 59227) & Math.Round(hA, 3) & TextDecoder.Decode("", 62294) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    Else
                        Text &= ES & TextDecoder.Decode("", 61605) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 59227) & Math.Round(hA, 3) & TextDecoder.Decode("", 62294) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    End If

                    ' Formula entries show hA, the Uw_aiFWr total and the resisting total
                    ' separately, and end with a fraction whose denominator is their sum. Uw_WAH
                    ' adds one step for its value and another for its sum with the resisting
                    ' total.
                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60992), TextDecoder.Decode("", 61292), CStr(Math.Round(wallSolver.RES.EL(Uw_ELactv), 3)), prjInfo.Panel)
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60217))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), CStr(Math.Round(Uw_aiFWr(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58151))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), CStr(Math.Round(Uw_aiFO0(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58372) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        If Uw_WAH = 0 Then
                            formulariofsToe.Add_FractionOneByTwo(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62989), TextDecoder.Decode("", 60126), CStr(Math.Round(Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterAdd(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61329), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60126), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), CStr(Math.Round(Uw_aiFO0(Uw_ELactv) + Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_FractionOneByTwo(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62720), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        End If
                    End If

                ElseIf hA > 0 And ixMAX = 1 Then

                    ' Same computation and threshold as the ixMAX = -1 branch. It is reached when
                    ' ixMAX is 1 and the caller's hA was negative.
                    Uw_aiFSr = (Uw_aiFO0(Uw_ELactv) + Uw_WAH) / (hA + Uw_aiFWr(Uw_ELactv))
                    hAextra = hA
                    Fdrive = hA + Uw_aiFWr(Uw_ELactv)
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    Text &= ES & TextDecoder.Decode("", 61420) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 58926) & Math.Round(wallSolver.RES.EL(xTB), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFO0(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 62488) & Math.Round(hA, 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 59718) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)

                    If Uw_WAH = 0 Then
                        Text &= ES & TextDecoder.Decode("", 60439) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 59227) & Math.Round(hA, 3) & TextDecoder.Decode("", 62294) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    Else
                        Text &= ES & TextDecoder.Decode("", 61605) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 59227) & Math.Round(hA, 3) & TextDecoder.Decode("", 62294) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)
                    End If

                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60992), TextDecoder.Decode("", 61292), CStr(Math.Round(wallSolver.RES.EL(Uw_ELactv), 3)), prjInfo.Panel)
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60217))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), CStr(Math.Round(Uw_aiFWr(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58151))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), CStr(Math.Round(Uw_aiFO0(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58372) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        If Uw_WAH = 0 Then
                            formulariofsToe.Add_FractionOneByTwo(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62989), TextDecoder.Decode("", 60126), CStr(Math.Round(Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterAdd(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61329), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60126), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 58021), CStr(Math.Round(Uw_aiFO0(Uw_ELactv) + Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_FractionOneByTwo(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62720), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        End If
                    End If

                ElseIf hA = 0 And (Uw_aiFO0(Uw_ELactv) = 0) = False Then

                    ' With hA zero and a non-zero total, the ratio takes GetDouble(86) and Fdrive
                    ' stays 0. With hA zero and a zero total, no branch matches, and the ratio
                    ' stays 0.
                    Uw_aiFSr = BinaryResources.GetDouble(86)
                    Fresist = Uw_aiFO0(Uw_ELactv)

                    Text &= ES & TextDecoder.Decode("", 62367) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text = Text & ES & TextDecoder.Decode("", 58199)

                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 61237))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 63722), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 63225), TextDecoder.Decode("", 59893))
                    End If

                ElseIf hA < 0 Then

                    ' A negative hA moves to the resisting side as its magnitude, and the Uw_aiFWr
                    ' total alone is the divisor. Example: total 4, hA -2, Uw_WAH 0 and Uw_aiFWr
                    ' total 3 give (4 + 2) / 3 = 2.
                    Uw_aiFSr = (Uw_aiFO0(Uw_ELactv) + Math.Abs(hA) + Uw_WAH) / Uw_aiFWr(Uw_ELactv)
                    ' hAextra is the negation of hA, so hA + hAextra is zero. The depth scan then
                    ' stops at the first node whose resisting sum is at least 0, and it skips the
                    ' interpolation.
                    hAextra = -hA
                    Fdrive = Uw_aiFWr(Uw_ELactv)
                    Fresist = Uw_aiFO0(Uw_ELactv) + Math.Abs(hA)

                    Text &= ES & TextDecoder.Decode("", 61420) & Math.Round(wallSolver.RES.EL(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 58926) & Math.Round(wallSolver.RES.EL(xTB), 3) & TextDecoder.Decode("", 61652) & Math.Round(Uw_aiFO0(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 61233) & Math.Round(hA, 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 59718) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 63362)
                    Text &= ES & TextDecoder.Decode("", 57821) & Math.Round(Fresist, 3) & TextDecoder.Decode("", 62294) & Math.Round(hA, 3) & TextDecoder.Decode("", 61105) & Math.Round(Uw_aiFWr(Uw_ELactv), 3) & TextDecoder.Decode("", 60878) & Math.Round(Uw_aiFSr, 3) & TextDecoder.Decode("", 63362)

                    ' The formula entries use Add_FractionTwoByOne, with two numerator terms over
                    ' the Uw_aiFWr total. When Uw_WAH is non-zero, the numerator's first term is
                    ' the combined value.
                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 60992), TextDecoder.Decode("", 61292), CStr(Math.Round(wallSolver.RES.EL(Uw_ELactv), 3)), prjInfo.Panel)
                        formulariofsToe.Add_SimpleText(TextDecoder.Decode("", 63362) & Math.Round(wallSolver.Spacing, 3) & prjInfo.Panel)
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61490), CStr(Math.Round(hA, prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 60217))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), CStr(Math.Round(Uw_aiFWr(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58151))
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), CStr(Math.Round(Uw_aiFO0(Uw_ELactv), prjInfo.Style)), prjInfo.Material & TextDecoder.Decode("", 58372) & Math.Round(wallSolver.RES.EL(xTB), 3) & prjInfo.Panel & TextDecoder.Decode("", 62058))
                        If Uw_WAH = 0 Then
                            formulariofsToe.Add_FractionTwoByOne(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), "", TextDecoder.Decode("", 59561), "", "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        Else
                            formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62989), TextDecoder.Decode("", 60126), CStr(Math.Round(Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_TwoParameterAdd(TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61329), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60126), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 60210), CStr(Math.Round(Uw_aiFO0(Uw_ELactv) + Uw_WAH, prjInfo.Style)), prjInfo.Material)
                            formulariofsToe.Add_FractionTwoByOne(TextDecoder.Decode("", 61873), TextDecoder.Decode("", 62762), TextDecoder.Decode("", 61294), TextDecoder.Decode("", 61329), "", TextDecoder.Decode("", 59561), "", "", TextDecoder.Decode("", 61294), TextDecoder.Decode("", 62297), "", CStr(Math.Round(Uw_aiFSr, 3)), TextDecoder.Decode("", 62488))
                        End If
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

        ' The depth scan runs only for a positive ratio. A zero ratio, whether from no matching
        ' branch or an unset value after an exception, leaves Uw_aiHtot as the caller passed it.
        If Uw_aiFSr > 0 Then

            ' Unlike the scan inside the negative-hA branch, this one starts at node bb(edt)
            ' itself. It stops at the first node whose resisting sum reaches the threshold hA +
            ' hAextra, which is hA in the positive-total branches where hAextra stays 0.
            For ip = wallSolver.RES.bb(edt) To Uw_ELactv
                If Uw_aiFO0(ip) >= hA + hAextra Then
                    ' This first estimate is the plain elevation drop from node bb(edt), without
                    ' the dH_FO_FR scale. It is kept only when the interpolation below is skipped.
                    Uw_aiHtot = wallSolver.RES.EL(wallSolver.RES.bb(edt)) - wallSolver.RES.EL(ip)

                    ' Interpolation needs a non-zero threshold to divide by, and a previous node
                    ' at ip - 1. Otherwise the plain elevation drop stands.
                    If Math.Abs(hA + hAextra) > 0 AndAlso ip > 0 Then
                        ' hL is the scaled depth of the previous node. disOTn and disOTo are the
                        ' fractions of the threshold reached at the previous and current node.
                        ' Example: threshold 10, previous sum 8 and current sum 12 give 0.8 and
                        ' 1.2.
                        hL = (wallSolver.RES.EL(wallSolver.RES.bb(edt)) - wallSolver.RES.EL(ip - 1)) * dH_FO_FR
                        disOTn = Math.Abs(Uw_aiFO0(ip - 1) / (hA + hAextra))
                        disOTo = Math.Abs(Uw_aiFO0(ip) / (hA + hAextra))
                        ' The two fractions and the two depths, the scaled previous one and the
                        ' unscaled current one, are passed with GetDouble(9) to
                        ' Find_VALinBetweenX. Its result replaces the depth.
                        Uw_aieHTOT = GeometryHelpers.Find_VALinBetweenX(BinaryResources.GetDouble(9), disOTn, hL, disOTo, Uw_aiHtot)
                        Uw_aiHtot = Uw_aieHTOT
                    End If

                    If b_iFR = True Then
                        formulariofsToe.Add_SimpleEqual(TextDecoder.Decode("", 62353), TextDecoder.Decode("", 59108), CStr(Math.Round(Uw_aiHtot, 3)), prjInfo.Panel & TextDecoder.Decode("", 61500))
                    End If

                    Return Uw_aiFSr
                End If
            Next
            ' If no node from bb(edt) to the active bottom reaches the threshold, the depth is set
            ' to GetDouble(3).
            Uw_aiHtot = BinaryResources.GetDouble(3)
        End If

        ' Returns the ratio chosen in the Try. It is 0 if no branch assigned it, or GetDouble(86)
        ' where no divisor was available.
        Return Uw_aiFSr
    End Function

End Module
