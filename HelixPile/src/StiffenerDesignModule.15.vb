Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Checks one trial of bolts and plate in sequence: bolt tension from the two moments and
        ''' the axial force, bolt shear, the tension allowance reduced by shear, required plate
        ''' thickness, minimum weld size, plate shear capacity and bolt bearing. PlateMaterial.OK is
        ''' written by the bolt check and then overwritten by the thickness check, so its final
        ''' value follows the thickness check. AnchorsOK is written by the shear check and then by
        ''' the bearing check, so the bearing result wins. Every step appends to
        ''' results.TextWarnings, so repeated trials accumulate messages.
        ''' </summary>
        Public Sub Check4TensionBasePlateBoltsASD(ByRef connection As SteelConnection.ConnectionInput, boltDiameter As Double, boltGrade As Integer, boltDistance As Double, boltGauge As Double, plateWidth As Double, plateLength As Double, plateThickness As Double, plateFy As Double, stiffenerWidth As Double, columnDepth As Double, flangeThickness As Double, flangeWidth As Double, webThickness As Double, weldSize As Double, momentMajor As Double, momentMinor As Double, shearX As Double, shearY As Double, axialForce As Double, ByRef results As SteelConnection.ConnectionResults)
            ' results.WeldStrength.Fexx is read further down for the minimum weld size, so this
            ' call comes first.
            WeldStrength(connection, results)
            Dim boltForce, boltTension As Double
            ' The bolt area is a constant times the diameter raised to a constant power, divided
            ' by a further constant; all three are read from BinaryResources by index.
            Dim boltArea As Double = BinaryResources.GetDouble(10) * boltDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            ' The major moment becomes a flange force when divided by columnDepth minus
            ' flangeThickness, the distance between flange centres. Abs makes the sign of the
            ' moment irrelevant.
            boltForce = Math.Abs(momentMajor) * BinaryResources.GetDouble(95) / (columnDepth - flangeThickness)
            ' Here ftAct is only the divisor for the minor moment, built from the gauge and the
            ' narrower of the stiffener and flange widths. It is reassigned to the tension stress
            ' further down.
            Dim ftAct As Double = boltGauge / BinaryResources.GetDouble(11)
            Dim fvAct As Double = Math.Min(stiffenerWidth, flangeWidth) / BinaryResources.GetDouble(43)
            ftAct = fvAct + ftAct
            ' The major- and minor-moment forces are each divided by the same constant at index
            ' 11.
            boltForce = boltForce / BinaryResources.GetDouble(11) + Math.Abs(momentMinor) * BinaryResources.GetDouble(95) / ftAct / BinaryResources.GetDouble(11)
            ' Axial force is added, as its absolute value, only when it is below the constant at
            ' index 8. Axial force at or above that value adds no bolt tension.
            If axialForce < BinaryResources.GetDouble(8) Then
                boltForce += Math.Abs(axialForce) / BinaryResources.GetDouble(11)
            End If
            boltTension = boltForce / BinaryResources.GetDouble(11)
            ' The shear is the resultant of the two components, divided by the constant at index
            ' 93, which also divides the bearing forces below.
            Dim shearPerBolt As Double = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)
            ftAct = boltTension / boltArea
            fvAct = shearPerBolt / boltArea
            Dim ftAllow As Double
            ' A grade that FShearBoltASD does not match returns 0, so any shear stress above zero
            ' fails and the tension check is skipped.
            Dim fvAllow As Double = FShearBoltASD(boltGrade)
            results.BasePlateRes.BoltShearStress = fvAct
            results.BasePlateRes.BoltShearStressMax = fvAllow
            results.BasePlateRes.BoltTensionStress = ftAct
            ' This limit stays in results only when shear fails; otherwise the shear-reduced
            ' allowance replaces it.
            results.BasePlateRes.BoltTensionStressMax = BinaryResources.GetDouble(8)
            ' Tension is checked only after shear passes, because the tension allowance depends on
            ' the actual shear stress.
            If fvAct <= fvAllow Then
                connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                ftAllow = FTensionBoltASD(boltGrade, fvAct)
                results.BasePlateRes.BoltTensionStressMax = ftAllow
                If ftAllow >= ftAct Then
                    connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                    ' Each message is assembled by writing text fragments and rounded values into
                    ' slots of an array whose size and positions come from BinaryResources, then
                    ' joined with String.Concat. Slots that are never written are Nothing and add
                    ' no text.
                    Dim parts As String() = New String(BinaryResources.GetInt(20) - 1) {}
                    parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60177)
                    parts(BinaryResources.GetInt(0)) = CStr(Math.Round(ftAct, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59505)
                    parts(BinaryResources.GetInt(2)) = CStr(Math.Round(ftAllow, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57917)
                    parts(BinaryResources.GetInt(16)) = CStr(Math.Round(fvAct, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 57646)
                    parts(BinaryResources.GetInt(18)) = CStr(Math.Round(fvAllow, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 62905)
                    results.TextWarnings.Add(String.Concat(parts))
                Else
                    connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                    Dim parts As String() = New String(BinaryResources.GetInt(20) - 1) {}
                    parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57674)
                    parts(BinaryResources.GetInt(0)) = CStr(Math.Round(ftAct, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62775)
                    parts(BinaryResources.GetInt(2)) = CStr(Math.Round(ftAllow, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57917)
                    parts(BinaryResources.GetInt(16)) = CStr(Math.Round(fvAct, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 57646)
                    parts(BinaryResources.GetInt(18)) = CStr(Math.Round(fvAllow, BinaryResources.GetInt(3)))
                    parts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 62905)
                    results.TextWarnings.Add(String.Concat(parts))
                End If
            Else
                connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57867)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(fvAct, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61312)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(fvAllow, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62905)
                results.TextWarnings.Add(String.Concat(parts))
            End If
            ' The effective plate length is the least of the plate length, the flange width plus a
            ' constant, and the stiffener width.
            Dim effLength As Double = Math.Min(plateLength, flangeWidth + BinaryResources.GetDouble(9))
            effLength = Math.Min(effLength, stiffenerWidth)
            Dim coefficient As Double
            ' Plates below the yield threshold at index 87 take the coefficient at index 1032, and
            ' all others the one at index 102, which also scales tRequired for deep columns below.
            If plateFy < BinaryResources.GetDouble(87) Then
                coefficient = BinaryResources.GetDouble(1032)
            Else
                coefficient = BinaryResources.GetDouble(102)
            End If
            Dim widthRatio As Double = (Math.Min(stiffenerWidth, flangeWidth) / effLength) ^ BinaryResources.GetDouble(17)
            ' stiffnessRatio compares a flange area (the narrower width times flange thickness)
            ' with a web area (the depth less a multiple of flange thickness, times web
            ' thickness).
            Dim stiffnessRatio As Double = Math.Min(flangeWidth, stiffenerWidth) * flangeThickness / ((columnDepth - BinaryResources.GetDouble(11) * flangeThickness) * webThickness)
            ' The lever arm is the bolt distance less a fraction of the bolt diameter and a
            ' multiple of the weld size.
            Dim leverArm As Double = boltDistance - boltDiameter / BinaryResources.GetDouble(15) - BinaryResources.GetDouble(743) * weldSize
            ' The moment is the product of the coefficient, the width ratio, a power of the
            ' stiffness ratio, the lever-arm-to-diameter ratio, the bolt tension and the lever
            ' arm. It is multiplied and then divided by the same constant at index 15, which
            ' leaves its value unchanged.
            Dim plateMoment As Double = coefficient * widthRatio * stiffnessRatio ^ BinaryResources.GetDouble(430) * (leverArm / boltDiameter) ^ BinaryResources.GetDouble(1) * boltTension * BinaryResources.GetDouble(15) * leverArm / BinaryResources.GetDouble(15)
            ' The required thickness comes from the plate moment over plateFy times the effective
            ' length, scaled by two constants and raised to the exponent at index 17.
            Dim tRequired As Double = (BinaryResources.GetDouble(92) * plateMoment / (BinaryResources.GetDouble(234) * plateFy * effLength)) ^ BinaryResources.GetDouble(17)
            ' tRequired never drops below the constant at index 17, so small moments still return
            ' that floor.
            tRequired = Math.Max(tRequired, BinaryResources.GetDouble(17))
            ' Columns deeper than the constant at index 368 have the required thickness scaled by
            ' the constant at index 102.
            If columnDepth > BinaryResources.GetDouble(368) Then
                tRequired = BinaryResources.GetDouble(102) * tRequired
            End If
            ' This comparison sets the final value of PlateMaterial.OK, replacing whatever the
            ' bolt checks stored.
            If tRequired <= plateThickness Then
                connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58132)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(plateThickness, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61245)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(tRequired, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63115)
                results.TextWarnings.Add(String.Concat(parts))
            Else
                connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57757)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(plateThickness, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61350)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(tRequired, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63115)
                results.TextWarnings.Add(String.Concat(parts))
            End If
            ' Trequired is stored after both branches, so callers can read it even when the plate
            ' fails.
            results.BasePlateRes.Trequired = tRequired
            ' The minimum weld size comes from the secondary beam yield, the web thickness and the
            ' electrode strength Fexx, and is then divided by the constant at index 487.
            Dim weldMin As Double = BinaryResources.GetDouble(111) * connection.SecondaryBeam.Fy * webThickness / (BinaryResources.GetDouble(11) * results.WeldStrength.Fexx)
            weldMin /= BinaryResources.GetDouble(487)
            ' A short weld only adds a warning: neither OK nor AnchorsOK changes here, and
            ' ThroatThickness is not raised.
            If connection.ThroatThickness < weldMin Then
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61172)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(connection.ThroatThickness, BinaryResources.GetInt(15)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59309)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(weldMin, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60435)
                results.TextWarnings.Add(String.Concat(parts))
            End If
            results.TweldsMin = Math.Max(results.TweldsMin, weldMin)
            results.TweldsMin = weldMin
            Dim shearCapacity As Double
            ' Unlike shearPerBolt, this demand is the full resultant. That matches
            ' RshearEndPlate4TBoltASD, which multiplies its least capacity back by the bolt count.
            Dim shearDemand As Double = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            ' The bolt diameter is passed as the hole diameter, and the clearance constant is
            ' added inside the call.
            shearCapacity = RshearEndPlate4TBoltASD(plateLength, plateWidth, plateThickness, boltDiameter, BinaryResources.GetDouble(490), boltDistance, boltGauge, plateFy, connection.PlateMaterial.Fu, columnDepth, flangeThickness, shearX, shearY)
            ' The AnchorsOK value set here is provisional; the bearing check below overwrites it
            ' on both of its paths.
            If shearCapacity >= shearDemand Then
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58264)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(shearCapacity, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60920)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(shearDemand, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57827)
                results.TextWarnings.Add(String.Concat(parts))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(0) <> 0
            Else
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57423)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(shearCapacity, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58910)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(shearDemand, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57827)
                results.TextWarnings.Add(String.Concat(parts))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(1) <> 0
            End If
            results.BasePlateRes.Shear = shearDemand
            results.BasePlateRes.ShearMax = shearCapacity
            Dim bearingCapacity As Double
            ' edgeClear starts as the plate width beyond the column, divided by the constant at
            ' index 11, less the bolt distance. It is then capped by a multiple of the bolt
            ' distance and by the absolute gap between the column depth and that multiple.
            Dim edgeClear As Double = (plateWidth - columnDepth) / BinaryResources.GetDouble(11) - boltDistance
            edgeClear = Math.Min(edgeClear, BinaryResources.GetDouble(11) * boltDistance)
            edgeClear = Math.Min(edgeClear, Math.Abs(columnDepth - BinaryResources.GetDouble(11) * boltDistance))
            ' edgeDistance is what is left of the plate length after the bolt gauge.
            Dim edgeDistance As Double = plateLength - boltGauge
            ' Both forces are divided by the same constant at index 93 that divides shearPerBolt.
            bearingCapacity = RBearingBoltASD(edgeClear, edgeDistance, plateThickness, boltDiameter, plateFy, connection.PlateMaterial.Fu, shearX / BinaryResources.GetDouble(93), shearY / BinaryResources.GetDouble(93))
            ' ftAct is reused for the shear resultant used in bearing; it no longer holds the
            ' tension stress stored earlier in results.
            ftAct = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)
            results.BasePlateRes.BoltBearing = ftAct
            results.BasePlateRes.BoltBearingMax = bearingCapacity
            ' A bearing failure returns at once, so the passing message and the flag below are
            ' skipped.
            If bearingCapacity < ftAct Then
                Dim parts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61187)
                parts(BinaryResources.GetInt(0)) = CStr(Math.Round(ftAct, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60726)
                parts(BinaryResources.GetInt(2)) = CStr(Math.Round(bearingCapacity, BinaryResources.GetInt(3)))
                parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63231)
                results.TextWarnings.Add(String.Concat(parts))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(1) <> 0
                Return
            End If
            Dim bearingParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            bearingParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63512)
            bearingParts(BinaryResources.GetInt(0)) = CStr(Math.Round(ftAct, BinaryResources.GetInt(3)))
            bearingParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58943)
            bearingParts(BinaryResources.GetInt(2)) = CStr(Math.Round(bearingCapacity, BinaryResources.GetInt(3)))
            bearingParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63231)
            results.TextWarnings.Add(String.Concat(bearingParts))
            connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(0) <> 0
        End Sub

        ''' <summary>
        ''' Tension allowance reduced by shear. For each of four grades, a base value raised to a
        ''' power, less a factor times shearStress raised to the same power, is formed. A result
        ''' below the floor constant is replaced by the floor; otherwise it is raised to the
        ''' exponent at index 17. The grade is offset by GetInt(0) before matching, and grades
        ''' outside the four cases return 0.
        ''' </summary>
        Public Function FTensionBoltASD(boltGrade As Integer, shearStress As Double) As Double
            Dim stress As Double = 0
            Select Case boltGrade - BinaryResources.GetInt(0)
                Case 0
                    stress = BinaryResources.GetDouble(697) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(696) * shearStress ^ BinaryResources.GetDouble(11)
                    ' The floor is tested before the exponent is applied, so a large shear drives
                    ' the allowance to the floor instead of through the power.
                    If stress >= BinaryResources.GetDouble(8) Then
                        stress = stress ^ BinaryResources.GetDouble(17)
                    Else
                        stress = BinaryResources.GetDouble(8)
                    End If
                Case 1
                    stress = BinaryResources.GetDouble(698) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(699) * shearStress ^ BinaryResources.GetDouble(11)
                    If stress >= BinaryResources.GetDouble(8) Then
                        stress = stress ^ BinaryResources.GetDouble(17)
                    Else
                        stress = BinaryResources.GetDouble(8)
                    End If
                Case 2
                    stress = BinaryResources.GetDouble(697) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(700) * shearStress ^ BinaryResources.GetDouble(11)
                    If stress >= BinaryResources.GetDouble(8) Then
                        stress = stress ^ BinaryResources.GetDouble(17)
                    Else
                        stress = BinaryResources.GetDouble(8)
                    End If
                Case 3
                    stress = BinaryResources.GetDouble(698) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(695) * shearStress ^ BinaryResources.GetDouble(11)
                    If stress >= BinaryResources.GetDouble(8) Then
                        stress = stress ^ BinaryResources.GetDouble(17)
                    Else
                        stress = BinaryResources.GetDouble(8)
                    End If
            End Select
            Return stress
        End Function

        ''' <summary>
        ''' The integer grade is widened to Double and matched against the constants in order;
        ''' Select Case takes the first equal one. An unmatched grade returns 0, which fails any
        ''' positive shear stress in the caller.
        ''' </summary>
        Public Function FShearBoltASD(boltGrade As Double) As Double
            Dim stress As Double = 0
            Select Case boltGrade
                Case BinaryResources.GetDouble(9)
                    stress = BinaryResources.GetDouble(195)
                Case BinaryResources.GetDouble(11)
                    stress = BinaryResources.GetDouble(359)
                Case BinaryResources.GetDouble(43)
                    stress = BinaryResources.GetDouble(326)
                Case BinaryResources.GetDouble(15)
                    stress = BinaryResources.GetDouble(367)
            End Select
            Return stress
        End Function

        ''' <summary>
        ''' Shear capacity of the plate around the bolt group. Bolt positions are placed in xCoords
        ''' and yCoords, and a capacity per position is computed with direction factors chosen by
        ''' which shear components are nonzero. The least capacity is kept, compared with
        ''' net-section capacities across the width and along the length, and multiplied by the bolt
        ''' count. When no direction branch matches, factorX and factorY keep their default 0.
        ''' </summary>
        Public Function RshearEndPlate4TBoltASD(plateLength As Double, plateWidth As Double, plateThickness As Double, holeDiameter As Double, holeClearance As Double, boltDistance As Double, boltGauge As Double, plateFy As Double, plateFu As Double, columnDepth As Double, flangeThickness As Double, shearX As Double, shearY As Double) As Double
            Dim idx, row, col As Integer
            Dim factorX, factorY As Double
            Dim xCoords As Double(,) = New Double(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(2) - 1) {}
            Dim yCoords As Double(,) = New Double(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(2) - 1) {}
            Dim yEdge As Double
            Dim nBolts As Integer = BinaryResources.GetInt(19)
            Dim capacity, capacityX, capacityY As Double
            Dim minCapacity As Double = BinaryResources.GetDouble(8)
            ' holeDiameter is ByVal, so adding the clearance affects only this call.
            holeDiameter += holeClearance
            ' Abs makes the direction branches depend only on which components are nonzero, not on
            ' their sign.
            shearY = Math.Abs(shearY)
            shearX = Math.Abs(shearX)
            If (If(Not (shearY >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) And shearX = BinaryResources.GetDouble(8) Then
                factorX = BinaryResources.GetDouble(5)
                factorY = BinaryResources.GetDouble(17)
            End If
            If shearY = BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                factorX = BinaryResources.GetDouble(17)
                factorY = BinaryResources.GetDouble(5)
            End If
            If shearY > BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                factorX = BinaryResources.GetDouble(5)
                factorY = BinaryResources.GetDouble(5)
            End If
            ' columnDepth is ByVal, so subtracting the flange thickness changes only the local
            ' bolt spacing, not the caller's value.
            columnDepth -= flangeThickness
            ' The first x position is the plate overhang beyond the column less the bolt distance.
            ' The next lies a multiple of the bolt distance further in, and the far pair lies one
            ' reduced column depth beyond each. Every x value is copied into the second slot so
            ' that both positions in a row share it.
            xCoords(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = (plateWidth - columnDepth) / BinaryResources.GetDouble(11) - boltDistance
            xCoords(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = xCoords(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + BinaryResources.GetDouble(11) * boltDistance
            xCoords(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) = xCoords(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            xCoords(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) = xCoords(BinaryResources.GetInt(3), BinaryResources.GetInt(0))
            xCoords(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = xCoords(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + columnDepth
            xCoords(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = xCoords(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) + columnDepth
            xCoords(BinaryResources.GetInt(2), BinaryResources.GetInt(3)) = xCoords(BinaryResources.GetInt(2), BinaryResources.GetInt(0))
            xCoords(BinaryResources.GetInt(15), BinaryResources.GetInt(3)) = xCoords(BinaryResources.GetInt(15), BinaryResources.GetInt(0))
            ' The y edge is the plate length left after the gauge, divided by the constant at
            ' index 11. The loop gives each row this edge and the edge plus the gauge.
            yEdge = (plateLength - boltGauge) / BinaryResources.GetDouble(11)
            idx = BinaryResources.GetInt(0)
            Do
                yCoords(idx, BinaryResources.GetInt(0)) = yEdge
                yCoords(idx, BinaryResources.GetInt(3)) = yEdge + boltGauge
                idx = idx + BinaryResources.GetInt(0)
            Loop While idx <= BinaryResources.GetInt(15)
            ' The net-section capacities along the length and across the width are divided by
            ' nBolts so they compare with the per-position values; the final multiply by nBolts
            ' restores a total.
            capacityY = BinaryResources.GetDouble(17) * plateFu * plateThickness * (plateLength - BinaryResources.GetDouble(11) * holeDiameter) / nBolts
            capacityX = BinaryResources.GetDouble(17) * plateFu * plateThickness * (plateWidth - BinaryResources.GetDouble(15) * holeDiameter) / nBolts
            ' minCapacity starts from the constant at index 485, and any computed capacity below
            ' it replaces it.
            minCapacity = BinaryResources.GetDouble(485)
            row = BinaryResources.GetInt(0)
            Do
                col = BinaryResources.GetInt(0)
                Do
                    ' Each capacity is thickness times Fu times the factored x and y distances,
                    ' each less the holes up to that position plus half a hole, divided by
                    ' row·col.
                    capacity = plateThickness * plateFu * (factorX * (xCoords(row, col) - holeDiameter * row + holeDiameter / BinaryResources.GetDouble(11) + factorY) + factorY * (yCoords(row, col) - holeDiameter * col + holeDiameter / BinaryResources.GetDouble(11))) / (row * col)
                    col = col + BinaryResources.GetInt(0)
                Loop While col <= BinaryResources.GetInt(3)
                If capacity < minCapacity Then
                    minCapacity = capacity
                End If
                row = row + BinaryResources.GetInt(0)
            Loop While row <= BinaryResources.GetInt(15)
            ' The net-section limits apply only in the direction that carries shear: length for
            ' shearY alone, width for shearX alone, and both when both act.
            If shearY > BinaryResources.GetDouble(8) And shearX = BinaryResources.GetDouble(8) Then
                minCapacity = Math.Min(minCapacity, capacityY)
            End If
            If shearY = BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                minCapacity = Math.Min(capacityX, minCapacity)
            End If
            If shearY > BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                minCapacity = Math.Min(minCapacity, capacityX)
                minCapacity = Math.Min(minCapacity, capacityY)
            End If
            Return minCapacity * nBolts
        End Function

        ''' <summary>
        ''' Bearing capacity of one bolt. The angle of the force from the x axis picks the clear
        ''' distance, which is capped by edgeClear. Clear distance times Fu is capped at a constant
        ''' times Fu, then multiplied by thickness and diameter. If both forces are zero,
        ''' forceX/result is NaN, every comparison with it is false, and edgeClear is used.
        ''' </summary>
        Public Function RBearingBoltASD(edgeClear As Double, edgeDistance As Double, plateThickness As Double, boltDiameter As Double, plateFy As Double, plateFu As Double, forceX As Double, forceY As Double) As Double
            Dim angle, clearDistance As Double
            Dim result As Double = (forceX ^ BinaryResources.GetDouble(11) + forceY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            angle = Math.Acos(forceX / result)
            If angle > BinaryResources.GetDouble(8) Then
                ' Dividing by |sin| measures the distance to the edge along the line of the force.
                ' With forceY=0 the angle is 0, so for a positive edgeDistance this gives
                ' infinity, which the cap below turns into edgeClear.
                clearDistance = edgeDistance / Math.Abs(Math.Sin(angle))
            Else
                clearDistance = edgeClear
            End If
            If clearDistance > edgeClear Then
                clearDistance = edgeClear
            End If
            result = clearDistance * plateFu
            ' The bearing per unit thickness and diameter never exceeds the constant at index 51
            ' times Fu, however large the clear distance.
            result = Math.Min(result, BinaryResources.GetDouble(51) * plateFu)
            result = result * plateThickness * boltDiameter
            Return result
        End Function
    End Class
End Module
