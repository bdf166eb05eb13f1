' Computes a stress distribution along one RT section line of a wall for one load case, writes it
' into that line's sy and st arrays, and hands the resulting zone bounds and peak value back to
' the caller. It derives a value s from nT (taken from sNy2) and from how far nVi lies from XZero.
' It then picks one of two distributions: one that assigns values to both ends of the given range,
' or one that assigns a peak over a reduced zone whose anchored end depends on the load case
' index. When an oTB builder is passed, each step is also written to it as text; with Nothing the
' calculation runs silently. All constants are read from BinaryResources by index.
Partial Module WallStressCalculator

    ''' <summary>
    ''' All arguments are ByRef. At the end sRTx1, sRTx2 and sNy1 are overwritten, so the caller's
    ''' variables receive the new zone bounds and phi2. StressTensor's sy and st arrays are changed
    ''' in place in column LoadcaseStressIndex, while sNy2 is only read.
    ''' </summary>
    Public Function Calc_RT_Wall_BaseStressesOnRTLine(ByRef LoadcaseStressIndex As Integer,
                                               ByRef StressTensor As SectionGeometry.RtLine,
                                               ByRef LoadCaseIndex As Integer,
                                               ByRef XZero As Double,
                                               ByRef nVi As Double,
                                               ByRef nStufenbreite As Double,
                                               ByRef sRTx1 As Double,
                                               ByRef sRTx2 As Double,
                                               ByRef sNy1 As Double,
                                               ByRef sNy2 As Double,
                                               ByRef oTB As FormulaFormatting.FractionBuilder,
                                               ByRef oUnit As ProjectInfoHelper.ProjectInfo2) As Double
        Dim nHo As Double
        Dim s As Double
        Dim nT As Double
        Dim nYA As Double
        Dim nYB As Double
        Dim bI2 As Integer
        Dim sRTy As Double
        ' nHo is read from the same resource index, GetDouble(9), that appears inside the phi
        ' formulas, and every phi below is divided by it.
        nHo = BinaryResources.GetDouble(9)
        Dim phi1 As Double
        Dim phi2 As Double
        Dim phiLeft As Double
        Dim phiRight As Double

        If Not oTB Is Nothing Then oTB.Add_SimpleText("")
        If Not oTB Is Nothing Then oTB.Add_SimpleText("Bemessung der Wand in der Biege- und Normalkraftebene (Schnitt RT->RT)")
        If Not oTB Is Nothing Then oTB.Add_SimpleText("Stufe: " & sRTx1 & "*" & sRTx2)
        If Not oTB Is Nothing Then oTB.Add_SimpleText("Mindest-Biegeschlankheit = " & Math.Round(nHo, BinaryResources.GetInt(2)) & oUnit.Panel & " ")
        ' nT is a divisor in s, in the branch thresholds and in the phi formulas; an nT of zero
        ' gives infinite or NaN results under Double division rather than raising an exception.
        nT = sNy2
        If Not oTB Is Nothing Then oTB.Add_SimpleText("nt = " & Math.Round(nT, BinaryResources.GetInt(2)) & oUnit.Panel)
        ' The zone starts as the caller's full range sRTx1..sRTx2, and only the one-ended branches
        ' below move one of its ends.
        nYB = sRTx2
        nYA = sRTx1
        ' Example: with nVi = 5, XZero = 1 and nStufenbreite = 2 the subtracted term is 2, so s
        ' equals nT divided by resource value 11, minus 2.
        s = nT / BinaryResources.GetDouble(11) - (nVi - XZero) / nStufenbreite
        ' s is clamped from below at -nT/GetDouble(92), the same bound used as the lower limit in
        ' the branch tests; the value before clamping is logged.
        If s < -nT / BinaryResources.GetDouble(92) Then
            If Not oTB Is Nothing Then oTB.Add_SimpleText("nYB-Wert geändert: " & Math.Round(s, BinaryResources.GetInt(2)))
            s = -nT / BinaryResources.GetDouble(92)
        End If
        If Not oTB Is Nothing Then oTB.Add_SimpleText("nYB = " & Math.Round(s, BinaryResources.GetInt(2)))

        ' The two outer branches use the same formulas but mirror which end of the range the zone
        ' is anchored to and which side receives phi1.
        If LoadCaseIndex <= BinaryResources.GetInt(1) Then
            If Not oTB Is Nothing Then oTB.Add_SimpleText("Ausnahme gilt nur für Lastfall 1")
            ' Each comparison is turned into 1 or 0 and checked against GetInt(1); this branch
            ' computes a value for each end, with s shifting the two in opposite directions.
            If (If(Not (s <= nT / BinaryResources.GetDouble(92)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (s >= -nT / BinaryResources.GetDouble(92)), 1, 0) = BinaryResources.GetInt(1)) Then
                ' phi1 and phi2 differ only in the sign of the s term, so their mean is
                ' nStufenbreite/nT*GetDouble(9)/nHo; here phi2 goes to the left end and phi1 to
                ' the right, the reverse of the other outer branch.
                phi1 = nStufenbreite / nT * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * s / nT) / nHo
                phi2 = nStufenbreite / nT * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * s / nT) / nHo
                phiLeft = phi2
                phiRight = phi1
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.A: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(mGh+) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(mGh-) = " & Math.Round(phi2, BinaryResources.GetInt(2)))
            ElseIf s > nT / BinaryResources.GetDouble(92) Then
                phi1 = BinaryResources.GetDouble(15) * nStufenbreite / (BinaryResources.GetDouble(43) * (nT - BinaryResources.GetDouble(11) * s)) / nHo
                phi2 = BinaryResources.GetDouble(8)
                sRTy = BinaryResources.GetDouble(11) * nStufenbreite / phi1 / nHo
                nYB = sRTx2
                ' The zone keeps its right end at sRTx2. Example: with sRTx2 = 10 and sRTy = 3,
                ' nYA becomes 7, so only points from 7 to 10 receive interpolated values and the
                ' rest get GetDouble(8).
                nYA = nYB - sRTy
                phiLeft = phi2
                phiRight = phi1
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.B: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(unten) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(oben) = " & phi2)
            Else
                ' Math.Abs(s) is used because s may be negative here; this case anchors the zone
                ' at the left end sRTx1 and extends it to the right by sRTy.
                phi1 = BinaryResources.GetDouble(15) * nStufenbreite / (BinaryResources.GetDouble(43) * (nT - BinaryResources.GetDouble(11) * Math.Abs(s))) / nHo
                phi2 = BinaryResources.GetDouble(8)
                nYA = sRTx1
                sRTy = nStufenbreite / (BinaryResources.GetDouble(11) * phi1) / nHo
                nYB = nYA + sRTy
                phiLeft = phi1
                phiRight = phi2
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.B: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(oben) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(oben) = " & phi2)
            End If
        Else
            ' Load case indices above GetInt(1) take this branch. The two-ended case puts phi1 on
            ' the left, and the one-ended cases anchor the zone at the opposite ends from the
            ' branch above.
            If Not oTB Is Nothing Then oTB.Add_SimpleText("neue Verteilung")
            If (If(Not (s <= nT / BinaryResources.GetDouble(92)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (s >= -nT / BinaryResources.GetDouble(92)), 1, 0) = BinaryResources.GetInt(1)) Then
                phi1 = nStufenbreite / nT * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * s / nT) / nHo
                phi2 = nStufenbreite / nT * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * s / nT) / nHo
                phiLeft = phi1
                phiRight = phi2
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.A: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(mGh+) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(mGh-) = " & Math.Round(phi2, BinaryResources.GetInt(2)))
            ElseIf s > nT / BinaryResources.GetDouble(92) Then
                phi1 = BinaryResources.GetDouble(15) * nStufenbreite / (BinaryResources.GetDouble(43) * (nT - BinaryResources.GetDouble(11) * s)) / nHo
                phi2 = BinaryResources.GetDouble(8)
                ' This mirrors the matching case above: the zone starts at sRTx1 and grows to the
                ' right, with the peak phi1 at the left end.
                nYA = sRTx1
                sRTy = BinaryResources.GetDouble(11) * nStufenbreite / phi1 / nHo
                nYB = nYA + sRTy
                phiLeft = phi1
                phiRight = phi2
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.B: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(unten) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(oben) = " & phi2)
            Else
                phi1 = BinaryResources.GetDouble(15) * nStufenbreite / (BinaryResources.GetDouble(43) * (nT - BinaryResources.GetDouble(11) * Math.Abs(s))) / nHo
                phi2 = BinaryResources.GetDouble(8)
                ' Here the zone ends at sRTx2 and reaches sRTy to the left, with phi1 at the right
                ' end.
                nYB = sRTx2
                sRTy = BinaryResources.GetDouble(11) * nStufenbreite / phi1 / nHo
                nYA = sRTx2 - sRTy
                phiRight = phi1
                phiLeft = phi2
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Bsp.B: " & "RTX1: " & nYA & "  RTX2: " & nYB)
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(unten) = " & Math.Round(phi1, BinaryResources.GetInt(2)))
                If Not oTB Is Nothing Then oTB.Add_SimpleText("Lastfall phi(oben) = " & phi2)
            End If
        End If
        ' An exception while filling the arrays ends the loop. Points already written keep their
        ' new values, and the code after the Try still writes back the bounds and returns.
        Try
            ' With no xp array no stresses are written, but the bounds and the return value are
            ' still produced.
            If StressTensor.xp Is Nothing = False Then
                bI2 = StressTensor.xp.GetUpperBound(BinaryResources.GetInt(1))
                ' A line whose first and last positions are equal is left untouched.
                If StressTensor.xp(BinaryResources.GetInt(1)) <> StressTensor.xp(bI2) Then
                    For I As Integer = BinaryResources.GetInt(1) To bI2 Step BinaryResources.GetInt(0)
                        ' Points inside nYA..nYB get the value Find_VALinBetweenX returns for
                        ' them, given phiLeft at nYA and phiRight at nYB; sy and st receive the
                        ' same value.
                        If (If(Not (StressTensor.xp(I) >= nYA), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (StressTensor.xp(I) <= nYB), 1, 0) = BinaryResources.GetInt(1)) Then
                            sRTy = GeometryHelpers.Find_VALinBetweenX(StressTensor.xp(I), nYA, phiLeft, nYB, phiRight)
                            StressTensor.sy(I, LoadcaseStressIndex) = sRTy
                            StressTensor.st(I, LoadcaseStressIndex) = sRTy
                        Else
                            ' Points outside the zone are set to GetDouble(8), so every point the
                            ' loop visits is overwritten in this load case column.
                            StressTensor.sy(I, LoadcaseStressIndex) = BinaryResources.GetDouble(8)
                            StressTensor.st(I, LoadcaseStressIndex) = BinaryResources.GetDouble(8)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        ' Writing the zone back through the ByRef parameters lets the caller see which part of the
        ' range carries stress.
        sRTx1 = nYA
        sRTx2 = nYB
        ' sNy1 always receives phi2, whichever side phi2 was placed on.
        sNy1 = phi2
        ' The return value is the larger of the two end values, which is the peak of the
        ' distribution.
        Calc_RT_Wall_BaseStressesOnRTLine = Math.Max(phiLeft, phiRight)
    End Function
End Module
