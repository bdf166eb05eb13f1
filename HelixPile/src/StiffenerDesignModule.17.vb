Partial Module StiffenerDesignModule

    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Check and Design 8T bolts BASE PLATES connection per ASD
        ''' </summary>
        Public Sub Check8TensionBasePlateBoltsASD(ByRef connection As SteelConnection.ConnectionInput, ByVal boltDiameter As Double, ByVal boltType As Integer, ByVal boltToFlange As Double, ByVal gage As Double, ByVal plateHeight As Double,
                                               ByVal plateWidth As Double, ByVal plateThickness As Double, ByVal plateFy As Double, ByVal beamFlangeWidth As Double, ByVal beamDepth As Double, ByVal flangeThickness As Double,
                                               ByVal supportWidth As Double, ByVal webThickness As Double, ByVal weldSize As Double, ByVal moment As Double, ByVal secondaryMoment As Double,
                                               ByVal shearX As Double, ByVal shearY As Double, ByVal axialForce As Double, ByRef results As SteelConnection.ConnectionResults)

            ' flangeForce gathers the tension from moment, secondary moment and axial load before
            ' it is divided per bolt.
            Dim flangeForce As Double, boltTension As Double
            ' Bolt area is a resource-scaled power of boltDiameter; every stress below divides by
            ' it, so a zero diameter makes them infinite.
            Dim boltArea As Double = BinaryResources.GetDouble(10) * boltDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)

            ' The moment is taken by magnitude and divided by beamDepth less one flange thickness,
            ' which is the distance between the flange mid-thicknesses. Equal depth and flange
            ' thickness divide by zero.
            flangeForce = Math.Abs(moment) * BinaryResources.GetDouble(95) / (beamDepth - flangeThickness)

            ' demand first serves as the lever arm for the secondary moment, built from gage and
            ' the narrower of flange and support width. Later it is reused for the bolt tension
            ' stress and then for the bearing force.
            Dim demand As Double = gage / BinaryResources.GetDouble(11)

            Dim shearStress As Double = Math.Min(beamFlangeWidth, supportWidth) / BinaryResources.GetDouble(43)

            demand = shearStress + demand

            flangeForce = flangeForce / BinaryResources.GetDouble(11) + Math.Abs(secondaryMoment) * BinaryResources.GetDouble(95) / demand / BinaryResources.GetDouble(11)
            ' The axial force adds to the flange force by magnitude, and only when it is below the
            ' resource threshold, so axialForce's sign convention decides whether it counts.
            If axialForce < BinaryResources.GetDouble(8) Then
                flangeForce = flangeForce + Math.Abs(axialForce) / BinaryResources.GetDouble(11)
            End If

            boltTension = flangeForce / BinaryResources.GetDouble(43)

            ' shearX and shearY are combined in the same form as resultantShear below, then
            ' divided by a constant, unlike resultantShear.
            Dim shearForce As Double = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)

            demand = boltTension / boltArea

            shearStress = shearForce / boltArea

            'Check Shear on 8T Bolts
            Dim allowableTension As Double
            ' Both allowables come from bolt-type functions. The tension allowable depends on the
            ' actual shear stress, so it is computed only when shear passes.
            Dim allowableShear As Double = FShearBoltASD(boltType)

            results.BasePlateRes.BoltShearStress = shearStress
            results.BasePlateRes.BoltShearStressMax = allowableShear
            results.BasePlateRes.BoltTensionStress = demand
            ' If shear fails, BoltTensionStressMax keeps this resource value rather than an
            ' allowable from FTensionBoltASD.
            results.BasePlateRes.BoltTensionStressMax = BinaryResources.GetDouble(8)

            If shearStress <= allowableShear Then
                ' The plate-thickness check assigns OK again further down, so the caller sees only
                ' that result. The bolt outcomes survive only as warnings and BasePlateRes values.
                connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                allowableTension = FTensionBoltASD(boltType, shearStress)
                results.BasePlateRes.BoltTensionStressMax = allowableTension

                If allowableTension >= demand Then
                    connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                    results.TextWarnings.Add(TextDecoder.Decode("", 59273) & CStr(Math.Round(demand, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 60920) & CStr(Math.Round(allowableTension, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 62985) & CStr(Math.Round(shearStress, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 63573) & CStr(Math.Round(allowableShear, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 57375))
                Else
                    connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                    results.TextWarnings.Add(TextDecoder.Decode("", 60502) & CStr(Math.Round(demand, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 61725) & CStr(Math.Round(allowableTension, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 62985) & CStr(Math.Round(shearStress, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 63573) & CStr(Math.Round(allowableShear, BinaryResources.GetInt(3))) &
                                             TextDecoder.Decode("", 57375))
                End If
            Else
                connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                results.TextWarnings.Add(TextDecoder.Decode("", 57837) & CStr(Math.Round(shearStress, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 59651) & CStr(Math.Round(allowableShear, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 57375))
            End If

            'Determine thickness of base plate due to prying action
            Dim effectiveWidth As Double = Math.Min(plateWidth, supportWidth + BinaryResources.GetDouble(9))

            ' The effective width is the smallest of the plate width, the support width plus an
            ' allowance, and the beam flange width.
            effectiveWidth = Math.Min(effectiveWidth, beamFlangeWidth)

            Dim alpha As Double

            ' alpha switches between two resource values depending on whether plateFy is below a
            ' threshold.
            If plateFy < BinaryResources.GetDouble(87) Then
                alpha = BinaryResources.GetDouble(1032)
            Else
                alpha = BinaryResources.GetDouble(102)
            End If

            Dim widthFactor As Double = (Math.Min(beamFlangeWidth, supportWidth) / effectiveWidth) ^ BinaryResources.GetDouble(17)
            ' areaRatio compares the flange area, taken over the narrower width, with the area of
            ' the web between the flanges.
            Dim areaRatio As Double = Math.Min(supportWidth, beamFlangeWidth) * flangeThickness / ((beamDepth - BinaryResources.GetDouble(11) * flangeThickness) * webThickness)

            Dim effectiveDistance As Double

            Dim flangeDistance As Double = boltToFlange

            ' A bolt-to-flange distance over the limit only adds a warning; the thickness is still
            ' computed with that distance.
            If flangeDistance > BinaryResources.GetDouble(101) Then
                results.TextWarnings.Add(TextDecoder.Decode("", 60101))
            End If

            ' The prying arm removes part of the bolt diameter and a fraction of the weld size
            ' from the bolt distance. Nothing keeps it from going negative.
            effectiveDistance = flangeDistance - boltDiameter / BinaryResources.GetDouble(15) - BinaryResources.GetDouble(743) * weldSize

            ' The bending moment is the product of alpha, the width and area factors, the
            ' arm-to-diameter ratio, the per-bolt tension and the arm. The multiply and divide by
            ' the same constant cancel out.
            Dim plateMoment As Double = alpha * widthFactor * areaRatio ^ BinaryResources.GetDouble(430) * (effectiveDistance / boltDiameter) ^ BinaryResources.GetDouble(1) * boltTension * BinaryResources.GetDouble(15) * effectiveDistance / BinaryResources.GetDouble(15)

            Dim requiredThickness As Double = (BinaryResources.GetDouble(92) * plateMoment / (BinaryResources.GetDouble(234) * plateFy * effectiveWidth)) ^ BinaryResources.GetDouble(17)

            ' The required thickness is scaled again by a factor built from beamFlangeWidth less a
            ' multiple of gage and from flangeDistance, combined in the same form as the shear
            ' resultants.
            requiredThickness = (((beamFlangeWidth - BinaryResources.GetDouble(11) * gage) ^ BinaryResources.GetDouble(11) + flangeDistance ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(60)) ^ BinaryResources.GetDouble(17) * requiredThickness

            requiredThickness = Math.Max(requiredThickness, BinaryResources.GetDouble(17))

            ' Beams deeper than the limit get a further multiplier on the required thickness.
            If beamDepth > BinaryResources.GetDouble(368) Then requiredThickness = BinaryResources.GetDouble(102) * requiredThickness

            ' This is the last assignment of OK in this method.
            If requiredThickness <= plateThickness Then
                connection.PlateMaterial.OK = BinaryResources.GetInt(0) <> 0
                results.TextWarnings.Add(TextDecoder.Decode("", 60630) & CStr(Math.Round(plateThickness, BinaryResources.GetInt(2))) &
                                         TextDecoder.Decode("", 62859) & CStr(Math.Round(requiredThickness, BinaryResources.GetInt(2))) &
                                         TextDecoder.Decode("", 61217))
            Else
                connection.PlateMaterial.OK = BinaryResources.GetInt(1) <> 0
                results.TextWarnings.Add(TextDecoder.Decode("", 62526) & CStr(Math.Round(plateThickness, BinaryResources.GetInt(2))) &
                                         TextDecoder.Decode("", 58720) & CStr(Math.Round(requiredThickness, BinaryResources.GetInt(2))) &
                                         TextDecoder.Decode("", 61217))
            End If

            results.BasePlateRes.Trequired = requiredThickness

            'Determine weld strength
            Dim minWeld As Double = BinaryResources.GetDouble(111) * connection.SecondaryBeam.Fy * webThickness / (BinaryResources.GetDouble(11) * results.WeldStrength.FEXX)

            ' This uses the same scaling as Tweld in AutoDesign8TensionBasePlateBoltsASD, but
            ' webThickness drives it instead of the tension load. Here ThroatThickness is only
            ' reported against it, never changed.
            minWeld = minWeld / BinaryResources.GetDouble(487)

            If connection.ThroatThickness < minWeld Then
                results.TextWarnings.Add(TextDecoder.Decode("", 61481) & CStr(Math.Round(connection.ThroatThickness, BinaryResources.GetInt(15))) &
                                         TextDecoder.Decode("", 62820) & CStr(minWeld) &
                                         TextDecoder.Decode("", 60189))
            End If

            results.TweldsMin = Math.Max(results.TweldsMin, minWeld)

            'Check shear on the base plate
            Dim shearCapacity As Double
            ' resultantShear is not divided by a constant, so the full force is compared with the
            ' plate capacity.
            Dim resultantShear As Double = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)

            ' The hole clearance is a fixed resource value. PlateMaterial.BoltPitch and Fu must be
            ' set before this check runs.
            shearCapacity = RshearEndPlate8TBoltASD(plateWidth, plateHeight, plateThickness, boltDiameter, BinaryResources.GetDouble(490), boltToFlange, gage, plateFy, connection.PlateMaterial.Fu, beamDepth, flangeThickness, shearX, shearY, connection.PlateMaterial.BoltPitch)

            If shearCapacity >= resultantShear Then
                results.TextWarnings.Add(TextDecoder.Decode("", 61135) & CStr(Math.Round(shearCapacity, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 62172) & CStr(Math.Round(resultantShear, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 60252))
                ' This AnchorsOK value is overwritten by the bearing check below, so on return it
                ' reflects bearing only.
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(0) <> 0
            Else
                results.TextWarnings.Add(TextDecoder.Decode("", 61454) & CStr(Math.Round(shearCapacity, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 62777) & CStr(Math.Round(resultantShear, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 60252))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(1) <> 0
            End If

            results.BasePlateRes.Shear = resultantShear
            results.BasePlateRes.ShearMax = shearCapacity

            'Check bearing strength of bolt and base plate
            Dim bearingCapacity As Double
            ' The clear distance starts in the same form as the first row position in
            ' RshearEndPlate8TBoltASD. It is then capped by a multiple of boltToFlange, by the
            ' pitch, and by the gap between the inner rows across the depth. Math.Abs keeps that
            ' last term positive.
            Dim clearDistance As Double = (plateHeight - beamDepth) / BinaryResources.GetDouble(11) - boltToFlange - connection.PlateMaterial.BoltPitch

            clearDistance = Math.Min(clearDistance, BinaryResources.GetDouble(11) * boltToFlange)

            clearDistance = Math.Min(clearDistance, connection.PlateMaterial.BoltPitch)

            clearDistance = Math.Min(clearDistance, Math.Abs(beamDepth - BinaryResources.GetDouble(11) * (boltToFlange + connection.PlateMaterial.BoltPitch)))

            Dim edgeWidth As Double = plateWidth - gage

            ' The shear components are scaled by the same divisor as demand below, so capacity and
            ' demand are in matching units.
            bearingCapacity = RBearingBoltASD(clearDistance, edgeWidth, plateThickness, boltDiameter, plateFy, connection.PlateMaterial.Fu, shearX / BinaryResources.GetDouble(487), shearY / BinaryResources.GetDouble(487))

            ' demand now holds the bearing force, replacing the tension stress already stored in
            ' BasePlateRes.
            demand = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(487)

            results.BasePlateRes.BoltBearing = demand
            results.BasePlateRes.BoltBearingMax = bearingCapacity

            If bearingCapacity < demand Then
                results.TextWarnings.Add(TextDecoder.Decode("", 58264) & CStr(Math.Round(demand, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 60670) & CStr(Math.Round(bearingCapacity, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 57445))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(1) <> 0
            Else
                results.TextWarnings.Add(TextDecoder.Decode("", 59618) & CStr(Math.Round(demand, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 63156) & CStr(Math.Round(bearingCapacity, BinaryResources.GetInt(3))) &
                                         TextDecoder.Decode("", 57445))
                connection.PlateMaterial.AnchorsOK = BinaryResources.GetInt(0) <> 0
            End If
        End Sub

        ''' <summary>
        ''' Returns a plate shear capacity as the smallest of per-position values computed on a grid
        ''' of bolt coordinates. Depending on which shear components are nonzero, net-section
        ''' capacities in x and y also enter the minimum. All values are worked per segment and
        ''' multiplied back by the segment count at the end.
        ''' </summary>
        Public Function RshearEndPlate8TBoltASD(ByVal plateWidth As Double, ByVal plateHeight As Double, ByVal plateThickness As Double, ByVal diameter As Double, ByVal holeClearance As Double,
                                                ByVal boltToFlange As Double, ByVal gage As Double, ByVal plateFy As Double, ByVal ultimateStress As Double, ByVal beamDepth As Double,
                                                ByVal flangeThickness As Double, ByVal shearX As Double, ByVal shearY As Double, ByVal boltPitch As Double) As Double

            Dim index, row, col As Integer
            Dim factorX, factorY As Double
            Dim yCoord(BinaryResources.GetInt(20) - 1, BinaryResources.GetInt(2) - 1) As Double
            Dim xCoord(BinaryResources.GetInt(20) - 1, BinaryResources.GetInt(2) - 1) As Double
            Dim edgeOffset As Double
            Dim segments As Integer = BinaryResources.GetInt(27)
            Dim value, capacityX, capacityY As Double
            Dim minimum As Double = BinaryResources.GetDouble(8)

            ' From here on, diameter is the hole size: the bolt diameter plus the clearance.
            diameter = diameter + holeClearance
            ' Only magnitudes matter after this point.
            shearY = Math.Abs(shearY)
            shearX = Math.Abs(shearX)

            ' The direction carrying shear gets one factor and the other direction another. If
            ' none of the three conditions holds, both factors stay at zero, the Double default.
            If If(shearY >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1) And shearX = BinaryResources.GetDouble(8) Then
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

            ' beamDepth now means the distance between flange mid-thicknesses, which positions the
            ' lower bolt group.
            beamDepth = beamDepth - flangeThickness

            ' Eight row heights are measured from the plate edge, with the upper group offset
            ' above the top flange. The lower group repeats the same spacing from the bottom
            ' flange position. Within each group, rows step by the pitch, then by a multiple of
            ' boltToFlange across the flange, then by the pitch again.
            yCoord(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = (plateHeight - beamDepth) / BinaryResources.GetDouble(11) - boltToFlange - boltPitch
            yCoord(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + boltPitch
            yCoord(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) + BinaryResources.GetDouble(11) * boltToFlange
            yCoord(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) + boltPitch
            yCoord(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = (plateHeight - beamDepth) / BinaryResources.GetDouble(11) + beamDepth - boltToFlange - boltPitch
            yCoord(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) + boltPitch
            yCoord(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) + BinaryResources.GetDouble(11) * boltToFlange
            yCoord(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = yCoord(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) + boltPitch

            ' The second coordinate column copies the first, since both bolt lines share the same
            ' row heights.
            index = BinaryResources.GetInt(0)
            Do
                yCoord(index, BinaryResources.GetInt(3)) = yCoord(index, BinaryResources.GetInt(0))
                index = index + BinaryResources.GetInt(0)
            Loop While index <= BinaryResources.GetInt(19)

            ' The two bolt lines sit gage apart, the first offset from the plate edge by the width
            ' left over.
            edgeOffset = (plateWidth - gage) / BinaryResources.GetDouble(11)

            index = BinaryResources.GetInt(0)
            Do
                xCoord(index, BinaryResources.GetInt(0)) = edgeOffset
                xCoord(index, BinaryResources.GetInt(3)) = edgeOffset + gage
                index = index + BinaryResources.GetInt(0)
            Loop While index <= BinaryResources.GetInt(19)

            ' Net sections are the gross plate dimension less a multiple of the hole size. Each is
            ' divided by segments so it compares directly with the per-segment values.
            capacityY = BinaryResources.GetDouble(17) * ultimateStress * plateThickness * (plateWidth - BinaryResources.GetDouble(11) * diameter) / segments
            capacityX = BinaryResources.GetDouble(17) * ultimateStress * plateThickness * (plateHeight - BinaryResources.GetDouble(15) * diameter) / segments

            ' minimum is reseeded from a resource value, replacing its value at declaration.
            minimum = BinaryResources.GetDouble(485)

            row = BinaryResources.GetInt(0)
            Do
                col = BinaryResources.GetInt(0)
                Do
                    ' Each value takes a bolt's coordinates, removes hole width in proportion to
                    ' its row and column index, weights the result by the direction factors, and
                    ' divides by row times col.
                    value = plateThickness * ultimateStress * (factorX * (yCoord(row, col) - diameter * row + diameter / BinaryResources.GetDouble(11) + factorY) + factorY * (xCoord(row, col) - diameter * col + diameter / BinaryResources.GetDouble(11))) / (row * col)
                    col = col + BinaryResources.GetInt(0)
                Loop While col <= BinaryResources.GetInt(3)

                If value < minimum Then
                    minimum = value
                End If

                row = row + BinaryResources.GetInt(0)
            Loop While row <= BinaryResources.GetInt(19)

            ' Net-section limits apply only in the directions carrying shear; with no shear at
            ' all, the minimum comes from the grid values alone.
            If shearY > BinaryResources.GetDouble(8) And shearX = BinaryResources.GetDouble(8) Then
                minimum = Math.Min(minimum, capacityY)
            End If

            If shearY = BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                minimum = Math.Min(capacityX, minimum)
            End If

            If shearY > BinaryResources.GetDouble(8) And shearX > BinaryResources.GetDouble(8) Then
                minimum = Math.Min(minimum, capacityX)
                minimum = Math.Min(minimum, capacityY)
            End If

            ' Multiplying by segments undoes the earlier per-segment division.
            Return minimum * segments
        End Function

    End Class

End Module
