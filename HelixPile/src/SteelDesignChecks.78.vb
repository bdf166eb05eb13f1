' Computes an interaction ratio for a steel beam under axial force and bending about two axes,
' writes each intermediate value as a line into the caller's report, and returns that ratio. For
' non-composite sections it first reports section stresses. It then forms three demand-to-capacity
' ratios against values held in _Beam and picks one of three interaction formulas by comparing the
' axial ratio with resource thresholds. It finishes with a pass or fail line. The dominating-case
' label and DistanceOfUnbracedPoint go back to the caller through ByRef, and all coefficients,
' thresholds and report array positions come from BinaryResources lookups.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Appends lines to report in a fixed order and returns the interaction ratio. _Dominating
        ''' and DistanceOfUnbracedPoint are always overwritten as outputs, whatever values they held
        ''' on entry.
        ''' </summary>
        Public Function Check_SteelBeam_AISC_360_16(ByRef tii As SteelBeamXml.SteelBeamSection, ByRef _Beam As SteelBeamXml.BeamCheckData, ByRef _AnyCode As SteelCodes.SteelCode, ByRef _Dominating As String, _Ra As Double _
                                       , _Mux As Double, _Muy As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef DistanceOfUnbracedPoint As Double) As Double


            'parameters
            '------------------------------------------------------------
            '_Ra         ' AXial compresion Force from envelope 
            '_Mux         ' Bending About XX
            '_Muy          'Bending about YY

            report.Formulas.Add("Check Beam Subjected axial compression and Bending According AIS 360M-16")
            Dim fat As Double
            Dim fatx As Double
            Dim faty As Double

            ' These three stresses only feed report lines and never enter result, so composite
            ' sections skip them with no effect on the returned value. Dividing by a zero A, Sxx
            ' or Syy gives an infinite Double value, not an exception.
            If tii.IsComposite = False Then
                fat = System.Math.Abs(_Ra / tii.A)
                ' The moment is scaled by the resource factor GetDouble(95) before dividing by the
                ' section modulus.
                fatx = System.Math.Abs(_Mux * BinaryResources.GetDouble(95) / tii.Sxx)
                faty = System.Math.Abs(_Muy * BinaryResources.GetDouble(95) / tii.Syy)
                report.Formulas.Add("Pr=" & System.Math.Round(_Ra, BinaryResources.GetInt(3)) & "kN")
                report.Formulas.Add("Mux-ED=" & System.Math.Round(_Mux, BinaryResources.GetInt(3)) & "kN.m")
                report.Formulas.Add("Muy-ED=" & System.Math.Round(_Muy, BinaryResources.GetInt(3)) & "kN.m")

                ' The array's upper bound is GetInt(16) - 1, and each piece goes into the slot
                ' named by a GetInt index. String.Concat joins the pieces by slot index, not by
                ' assignment order, and any slot left unassigned adds nothing.
                Dim faParts(BinaryResources.GetInt(16) - 1) As String
                faParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57695)
                faParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                faParts(BinaryResources.GetInt(3)) = "fa.c="
                faParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(fat, BinaryResources.GetInt(2)))
                faParts(BinaryResources.GetInt(15)) = "MPa"
                report.Formulas.Add(String.Concat(faParts))

                Dim fbxParts(BinaryResources.GetInt(16) - 1) As String
                fbxParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57695)
                fbxParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                fbxParts(BinaryResources.GetInt(3)) = "fb.xx="
                fbxParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(fatx, BinaryResources.GetInt(2)))
                fbxParts(BinaryResources.GetInt(15)) = "Mpa"
                report.Formulas.Add(String.Concat(fbxParts))

                Dim fbyParts(BinaryResources.GetInt(16) - 1) As String
                fbyParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57695)
                fbyParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                fbyParts(BinaryResources.GetInt(3)) = "fb.yy="
                fbyParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(faty, BinaryResources.GetInt(2)))
                fbyParts(BinaryResources.GetInt(15)) = "Mpa"
                report.Formulas.Add(String.Concat(fbyParts))
            End If
            ' Each ratio divides the absolute demand by a capacity from _Beam. For example, _Ra =
            ' -150 with Pa = 500 gives fac = 0.3, and _Mux = 40 with SlendernessRatio = 80 gives
            ' fbxx = 0.5.
            Dim fac As Double = System.Math.Abs(_Ra / _Beam.Pa)
            Dim fbxx As Double = System.Math.Abs(_Mux) / _Beam.SlendernessRatio
            Dim fbyy As Double = System.Math.Abs(_Muy) / _Beam.TorsionalDemand
            'check

            DistanceOfUnbracedPoint = _Beam.SlendernessRatio

            ' Each report line shows the absolute demand, the capacity and the ratio, joined in
            ' GetInt slot order. At this point DistanceOfUnbracedPoint holds the SlendernessRatio
            ' default that the branches below may replace.
            Dim frcParts(BinaryResources.GetInt(20) - 1) As String
            frcParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58492)
            frcParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
            frcParts(BinaryResources.GetInt(3)) = "Frc="
            frcParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(System.Math.Abs(_Ra), BinaryResources.GetInt(3)))
            frcParts(BinaryResources.GetInt(15)) = "kN/"
            frcParts(BinaryResources.GetInt(16)) = CStr(System.Math.Round(_Beam.Pa, BinaryResources.GetInt(3)))
            frcParts(BinaryResources.GetInt(17)) = "kN="
            frcParts(BinaryResources.GetInt(18)) = CStr(System.Math.Round(fac, BinaryResources.GetInt(2)))
            frcParts(BinaryResources.GetInt(19)) = "%"
            report.Formulas.Add(String.Concat(frcParts))

            Dim frbxParts(BinaryResources.GetInt(20) - 1) As String
            frbxParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60147)
            frbxParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
            frbxParts(BinaryResources.GetInt(3)) = "Frbxx="
            frbxParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(System.Math.Abs(_Mux), BinaryResources.GetInt(3)))
            frbxParts(BinaryResources.GetInt(15)) = "kN.m/"
            frbxParts(BinaryResources.GetInt(16)) = CStr(System.Math.Round(_Beam.SlendernessRatio, BinaryResources.GetInt(3)))
            frbxParts(BinaryResources.GetInt(17)) = "kN.m="
            frbxParts(BinaryResources.GetInt(18)) = CStr(System.Math.Round(fbxx, BinaryResources.GetInt(2)))
            frbxParts(BinaryResources.GetInt(19)) = "%"
            report.Formulas.Add(String.Concat(frbxParts))

            Dim frbyParts(BinaryResources.GetInt(20) - 1) As String
            frbyParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62239)
            frbyParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
            frbyParts(BinaryResources.GetInt(3)) = "Frbyy="
            frbyParts(BinaryResources.GetInt(2)) = CStr(System.Math.Round(System.Math.Abs(_Muy), BinaryResources.GetInt(3)))
            frbyParts(BinaryResources.GetInt(15)) = "kN.m/"
            frbyParts(BinaryResources.GetInt(16)) = CStr(System.Math.Round(_Beam.TorsionalDemand, BinaryResources.GetInt(3)))
            frbyParts(BinaryResources.GetInt(17)) = "kN.m="
            frbyParts(BinaryResources.GetInt(18)) = CStr(System.Math.Round(fbyy, BinaryResources.GetInt(2)))
            frbyParts(BinaryResources.GetInt(19)) = "%"
            report.Formulas.Add(String.Concat(frbyParts))

            Dim result As Double
            ' Each If(...) maps a threshold comparison on fac to 1 or 0, and the first branch runs
            ' only when both mapped values equal GetInt(1). Otherwise the ElseIf catches fac
            ' strictly below GetDouble(82), and every remaining case, including a NaN fac, falls
            ' through to the final branch.
            If (If(Not (fac >= BinaryResources.GetDouble(82)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (fac <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1)) Then
                report.Formulas.Add("P/Pc=" & System.Math.Round(fac, BinaryResources.GetInt(2)) & ">=0.2")
                ' Both bending ratios get the same weight, GetDouble(93) / GetDouble(690), before
                ' being added to the unweighted axial ratio.
                result = fac + BinaryResources.GetDouble(93) * fbxx / BinaryResources.GetDouble(690) + BinaryResources.GetDouble(93) * fbyy / BinaryResources.GetDouble(690)

                report.Formulas.Add("Check=" & System.Math.Round(result, BinaryResources.GetInt(2)) & " <=1.0 Then")

                _Dominating = "Dominating in Tension"


                ' DistanceOfUnbracedPoint is replaced only when the axial and weighted minor-axis
                ' terms stay within GetDouble(9). The leftover margin is undone through the
                ' inverse weight and multiplied by SlendernessRatio.
                If fac + BinaryResources.GetDouble(93) * fbyy / BinaryResources.GetDouble(690) <= BinaryResources.GetDouble(9) Then
                    DistanceOfUnbracedPoint = BinaryResources.GetDouble(690) * (BinaryResources.GetDouble(9) - (fac - BinaryResources.GetDouble(93) * fbyy / BinaryResources.GetDouble(690))) / BinaryResources.GetDouble(93) * _Beam.SlendernessRatio
                End If

            ElseIf fac < BinaryResources.GetDouble(82) Then

                report.Formulas.Add("P/Pc=" & System.Math.Round(fac, BinaryResources.GetInt(2)) & "<0.2")
                ' Here the axial ratio is reduced by dividing by GetDouble(11), while both bending
                ' ratios are added unweighted.
                result = fac / BinaryResources.GetDouble(11) + fbxx + fbyy
                report.Formulas.Add("Check=" & System.Math.Round(result, BinaryResources.GetInt(2)) & " <=1.0 Then")
                _Dominating = "Dominating in Compression"

                ' The margin left after the GetDouble(17)-scaled axial term and the minor-axis
                ' term is multiplied by SlendernessRatio. The inequality is strict, so a zero
                ' margin keeps the default distance.
                If (BinaryResources.GetDouble(17) * fac + fbyy < BinaryResources.GetDouble(9)) Then
                    DistanceOfUnbracedPoint = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * fac - fbyy) * _Beam.SlendernessRatio
                End If
            Else
                ' This is a plain sum. With fac = 0.3, fbxx = 0.5 and fbyy = 0.1, it gives 0.9.
                result = fac + fbxx + fbyy
                report.Formulas.Add("P/Pc=" & System.Math.Round(fac, BinaryResources.GetInt(2)) & "<0.2")
                report.Formulas.Add("Check=" & System.Math.Round(result, BinaryResources.GetInt(2)) & " <=1.0 Then")
                _Dominating = "Dominating in Compression"
                If (fac + fbyy < BinaryResources.GetDouble(9)) Then
                    DistanceOfUnbracedPoint = (BinaryResources.GetDouble(9) - fac - fbyy) * _Beam.SlendernessRatio
                End If
            End If

            ' A result exactly equal to GetDouble(9) still counts as acceptable. Only the report
            ' text changes here; result itself is not altered.
            If result <= BinaryResources.GetDouble(9) Then
                report.Formulas.Add("Member Seems to be within Acceptable Range ")
            Else
                report.Formulas.Add("Member Does not meet requirment ")
            End If


            ' The ratio is returned whichever verdict was written, so callers must make their own
            ' comparison to act on it.
            Return result

        End Function

    End Class

End Module
