Partial Friend Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        '------------------BOLT PATTERN---------------------------------
        Public Sub Check4TensionBasePlateBoltsLRFD(ByRef input As SteelConnection.ConnectionInput, ByVal boltDiameter# _
, ByVal boltType As Integer, ByVal edgeDistance#, ByVal flangeWidth#, ByVal plateWidth#, ByVal plateLength# _
, ByVal allowedDeflection#, ByVal plateThickness#, ByVal basePlateThickness#, ByVal sectionDepth#, ByVal flangeThickness#, ByVal stiffenerThickness# _
, ByVal webThickness#, ByVal holeDiameter#, ByVal momentX#, ByVal momentY#, ByVal shearX#, ByVal shearY# _
, ByVal axialForce#, ByVal boltLength#, ByRef results As SteelConnection.ConnectionResults)

            Me.WeldStrength(input, results)

            'check distance for welding=============================================================
            Dim aa#
            Dim df#
            Dim fc#

            Dim q1p_max# = 0
            ' The weld-size limit is the thinner of the stiffener and the base plate. Exceeding it
            ' only appends a warning; it sets no OK flag and stops none of the checks that follow.
            If q1p_max > Math.Min(stiffenerThickness, basePlateThickness) Then
                results.TextWarnings.Add("The size of the weld, " & Math.Round(q1p_max, 2) & " has to be smaller than min. of " & Math.Min(stiffenerThickness, basePlateThickness) & " of the stiffener plate or base plate.")
            End If

            ' A warning is added only when the diameter lies strictly between the two bounds. The
            ' design goes on with the given diameter either way.
            If boltDiameter < BinaryResources.GetDouble(234) And boltDiameter > BinaryResources.GetDouble(83) Then
                results.TextWarnings.Add("Bolt diameter, " & boltDiameter & ", should be within ASTM A325 bolt range.")
            End If
            ' aa is the bolt area term: a constant times a power of boltDiameter, over another
            ' constant. TT and TT2 are both divided by it, so a zero diameter makes both stresses
            ' infinite, or NaN when the force is also zero.
            aa = BinaryResources.GetDouble(10) * boltDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)

            ' Math.Abs makes the check ignore the moment's sign. The lever arm is the depth less
            ' one flange thickness. A sectionDepth equal to flangeThickness divides by zero and
            ' gives an infinite y3 instead of an exception.
            Dim y3# = Math.Abs(momentX) * BinaryResources.GetDouble(95) / (sectionDepth - flangeThickness)
            Dim d1# = flangeWidth / BinaryResources.GetDouble(11)
            ' After the next step, d1 is the lever arm for momentY: a share of the flange width
            ' plus a share of the thinner of the base plate and the stiffener.
            Dim d2# = Math.Min(basePlateThickness, stiffenerThickness) / BinaryResources.GetDouble(43)
            d1 = d2 + d1
            ' df adds the momentX couple and the momentY couple, each divided by the same
            ' constant, to form the bolt tension demand.
            df = y3 / BinaryResources.GetDouble(11) + Math.Abs(momentY) * BinaryResources.GetDouble(95) / d1 / BinaryResources.GetDouble(11)
            ' The axial force adds to the demand only when it is below the threshold constant, and
            ' Math.Abs turns it into added tension. An axial value at or above the threshold adds
            ' nothing.
            If axialForce < BinaryResources.GetDouble(8) Then
                df += Math.Abs(axialForce) / BinaryResources.GetDouble(11)
            End If
            ' fc, derived from df, is the tension divided by the bolt area to give TT; it also
            ' feeds the prying term Ta below.
            fc = df / BinaryResources.GetDouble(11)

            ' A4 merges both shear components into one resultant before dividing by a constant.
            ' The bearing check below rebuilds the same expression into TT.
            Dim A4# = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)

            Dim TT# = fc / aa
            Dim TT2# = A4 / aa
            ' boltType is widened to Double here because FShearBoltLRFD compares it with Double
            ' constants. The same constant is the resistance factor for both the shear capacity
            ' and the tension capacity.
            Dim r1# = FShearBoltLRFD(boltType, BinaryResources.GetDouble(234))
            results.BasePlateRes.BoltShearStress = TT2
            results.BasePlateRes.BoltShearStressMax = r1
            results.BasePlateRes.BoltTensionStress = TT
            ' The tension limit is first stored as the threshold constant. It is replaced by the
            ' shear-reduced capacity only when the shear check passes, so after a shear failure
            ' this stored value remains.
            results.BasePlateRes.BoltTensionStressMax = BinaryResources.GetDouble(8)
            ' Shear is checked first because the allowed tension is reduced by the shear stress
            ' TT2. A shear failure skips the tension comparison entirely.
            If TT2 <= r1 Then

                ' Every check below overwrites input.PlateMaterial.OK, and the deflection check
                ' sets it on both of its branches. The value the caller sees therefore comes from
                ' the deflection check alone.
                input.PlateMaterial.OK = True

                ' TT1 is the tension capacity left after interaction with TT2; it is compared
                ' against the applied TT.
                Dim TT1# = FTensionBoltLRFD(boltType, TT2, BinaryResources.GetDouble(234))
                results.BasePlateRes.BoltTensionStressMax = TT1
                If TT1 >= TT Then
                    input.PlateMaterial.OK = True
                    results.TextWarnings.Add("Applied, " & Math.Round(TT, 2) & ", <= Allowed, " & Math.Round(TT1, 2) & ", unit tension stress after accounting on shear in the bolt, " & Math.Round(TT2, 2) & ", Allowable Shear Stress:" & Math.Round(r1, 2) & ".")
                Else
                    input.PlateMaterial.OK = False
                    results.TextWarnings.Add("Applied tension stress, " & Math.Round(TT, 2) & ", > Allowed, " & Math.Round(TT1, 2) & ", unit tension stress after accounting on shear in the bolt, " & Math.Round(TT2, 2) & ", Allowable Shear Stress:" & Math.Round(r1, 2) & ".")
                End If
            Else
                input.PlateMaterial.OK = False

                results.TextWarnings.Add("Applied bolt shear stress, " & Math.Round(TT2, 2) & ", > Allowable shear stress, " & Math.Round(r1, 2) & ".")
            End If

            '---------------------------------------------------------------------------------------------------
            'check tension in bolts

            Dim l1# = Math.Min(plateLength, stiffenerThickness + BinaryResources.GetDouble(9))
            ' l1 is the smallest of the plate length, the stiffener thickness plus a constant, and
            ' the base plate thickness. It is the effective length in the deflection denominator.
            l1 = Math.Min(l1, basePlateThickness)
            ' db depends on bolt type, bolt length and plate thickness. A bolt type outside the
            ' cases handled by CaBasePlateBoltsLRFD gives a non-finite factor.
            Dim db# = CaBasePlateBoltsLRFD(boltType, boltLength, plateThickness)
            Dim ab#

            ' FupBar relates the thinner plate times the flange thickness to the clear web area,
            ' which is the depth less the flange thicknesses, times the web thickness.
            Dim FupBar# = Math.Min(stiffenerThickness, basePlateThickness) * flangeThickness / ((sectionDepth - BinaryResources.GetDouble(11) * flangeThickness) * webThickness)
            ' S1 is the edge distance left after deducting part of the bolt diameter and part of
            ' the hole diameter. A negative S1 passes into Ta and deltaa unchecked.
            Dim S1# = edgeDistance - boltDiameter / BinaryResources.GetDouble(15) - BinaryResources.GetDouble(743) * holeDiameter
            Dim Ta# = db * ab * FupBar ^ BinaryResources.GetDouble(430) * (S1 / boltDiameter) ^ BinaryResources.GetDouble(1) * fc * BinaryResources.GetDouble(15) * S1 / BinaryResources.GetDouble(15)
            ' If plateThickness or l1 is zero, the denominator is zero and deltaa becomes
            ' infinite. The deflection check below then fails rather than throwing.
            Dim deltaa# = (BinaryResources.GetDouble(15) * Ta / (BinaryResources.GetDouble(247) * plateThickness * l1)) ^ BinaryResources.GetDouble(17)

            ' deltaa is floored at a constant before the depth amplification, so for deep sections
            ' the floor value itself is scaled up.
            deltaa = Math.Max(deltaa, BinaryResources.GetDouble(17))

            If sectionDepth > BinaryResources.GetDouble(368) Then deltaa *= BinaryResources.GetDouble(102)

            ' This comparison sets PlateMaterial.OK on both branches, replacing whatever the
            ' stress checks above left there.
            If deltaa <= allowedDeflection Then
                input.PlateMaterial.OK = True
                results.TextWarnings.Add("Allowed bolt deflection, " & Math.Round(allowedDeflection, 3) & ", >  calculated, " & Math.Round(deltaa, 3) & ", --> tension bolt")
            Else
                input.PlateMaterial.OK = False
                results.TextWarnings.Add("Allowed bolt deflection, " & Math.Round(allowedDeflection, 3) & ", =<  calculated, " & Math.Round(deltaa, 3) & ", --> tension bolt")
            End If
            ' Trequired receives the final deflection, after the floor and the depth factor.
            results.BasePlateRes.Trequired = deltaa

            ' bls is the minimum weld throat. It comes from the secondary beam yield strength, the
            ' web thickness and the weld metal strength Fexx, and is then divided by a conversion
            ' constant.
            Dim bls# = BinaryResources.GetDouble(247) * input.SecondaryBeam.Fy * webThickness / (BinaryResources.GetDouble(11) * results.WeldStrengthStrut.Fexx)
            bls /= BinaryResources.GetDouble(487)

            ' An undersized throat only adds a warning. The minimum is stored in results.TweldsMin
            ' whether the check passes or not.
            If input.ThroatThickness < bls Then
                results.TextWarnings.Add("Required size of the flange/web to base plate fillet weld, " & Math.Round(input.ThroatThickness, 4) & "cm > minimum allowed, " & bls & " of the stiffener plate or base plate.")
            End If
            results.TweldsMin = bls
            '--------------------------------------------------------------------------------

            Dim Vg# = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            ' Arguments bind by position. plateLength fills the callee's plateWidth, plateWidth
            ' fills its plateLength, allowedDeflection its plateThickness, boltDiameter its
            ' holeDiameter, edgeDistance its halfSpacing, flangeWidth its gauge and plateThickness
            ' its fy. shearX and shearY arrive as its shearY and shearX.
            Dim RNbrg_End# = Me.RshearEndPlate4TBoltLRFD(plateLength, plateWidth, allowedDeflection, boltDiameter, BinaryResources.GetDouble(490), edgeDistance, flangeWidth, plateThickness, input.PlateMaterial.Fu, sectionDepth, flangeThickness, shearX, shearY)
            ' The bearing check below sets AnchorsOK on both of its paths, so the final AnchorsOK
            ' reflects bolt bearing only.
            If RNbrg_End >= Vg Then
                results.TextWarnings.Add("Allowed shear, Vn, " & Math.Round(RNbrg_End, 2) & " >= applied shear stress, " & Math.Round(Vg, 2) & ".")
                input.PlateMaterial.AnchorsOK = True
            Else
                results.TextWarnings.Add("Allowed shear, Vn, " & Math.Round(RNbrg_End, 2) & " =< applied shear stress, " & Math.Round(Vg, 2) & ".")
                input.PlateMaterial.AnchorsOK = False

            End If
            results.BasePlateRes.Shear = Vg
            results.BasePlateRes.ShearMax = RNbrg_End
            '--------------------------------------------------------------------------------
            'check bolt bearing
            Dim RNbrg_End2#
            ' sEdge starts as the plate overhang beyond the section less the edge distance. It is
            ' then capped by a multiple of edgeDistance and by the absolute gap between the depth
            ' and that multiple, so the smallest of the three is used.
            Dim sEdge# = (plateWidth - sectionDepth) / BinaryResources.GetDouble(11) - edgeDistance
            sEdge = Math.Min(sEdge, BinaryResources.GetDouble(11) * edgeDistance)
            sEdge = Math.Min(sEdge, Math.Abs(sectionDepth - BinaryResources.GetDouble(11) * edgeDistance))
            ' s2, the plate length beyond the flange width, is the distance RBearingBoltLRFD
            ' measures along Y.
            Dim s2# = plateLength - flangeWidth
            ' Each shear component is divided by the same constant as A4 before the bearing
            ' calculation.
            RNbrg_End2 = RBearingBoltLRFD(sEdge, s2, allowedDeflection, boltDiameter, plateThickness, input.PlateMaterial.Fu, shearX / BinaryResources.GetDouble(93), shearY / BinaryResources.GetDouble(93))
            ' TT is reused for the bearing demand. From here on the earlier tension stress
            ' survives only in results.BasePlateRes.BoltTensionStress.
            TT = (shearX ^ BinaryResources.GetDouble(11) + shearY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)
            results.BasePlateRes.BoltBearing = TT
            results.BasePlateRes.BoltBearingMax = RNbrg_End2

            ' A bearing failure exits with AnchorsOK False; a pass falls through and sets it True.
            If RNbrg_End2 < TT Then
                results.TextWarnings.Add("The allowed bearing, " & Math.Round(TT, 2) & ", is smaller allowed bearing of bolt, " & Math.Round(RNbrg_End2, 2) & " of the stiffener plate or base plate.")
                input.PlateMaterial.AnchorsOK = False
                Exit Sub
            Else
                results.TextWarnings.Add("The allowed bearing, " & Math.Round(TT, 2) & ", is larger allowed bearing, " & Math.Round(RNbrg_End2, 2) & " of the stiffener plate or base plate.")
            End If
            input.PlateMaterial.AnchorsOK = True

        End Sub

        ''' <summary>
        ''' Bolt types 1 and 3 share one pair of constants, and types 2 and 4 share the other. Any
        ''' other type leaves d and ClVrY at zero, and dividing by d then gives an infinite or NaN
        ''' factor.
        ''' </summary>
        Public Function CaBasePlateBoltsLRFD(ByVal boltType As Integer, ByVal boltLength#, ByVal plateThickness#) As Double

            Dim d#
            Dim ClVrY As Double
            Select Case boltType
                Case 1, 3
                    d = BinaryResources.GetDouble(3072)
                    ClVrY = BinaryResources.GetDouble(697)

                Case 2, 4

                    d = BinaryResources.GetDouble(1036)
                    ClVrY = BinaryResources.GetDouble(698)
            End Select
            ' The result is a constant times a power of the grip (bolt length plus plate
            ' thickness) over d, times a power of ClVrY over a constant times plateThickness.
            Return BinaryResources.GetDouble(3073) * ((boltLength + plateThickness) * BinaryResources.GetDouble(17) / d) ^ BinaryResources.GetDouble(22) * (ClVrY / (BinaryResources.GetDouble(234) * plateThickness)) ^ BinaryResources.GetDouble(17)
        End Function

        ''' <summary>
        ''' Each type subtracts a shear-weighted term from a constant term. Types 1 and 3 share the
        ''' constant term and differ only in the shear weight, and so do types 2 and 4. An unknown
        ''' type leaves d at zero, so the capacity is zero.
        ''' </summary>
        Public Function FTensionBoltLRFD(ByVal boltType As Integer, ByVal shearStress#, ByVal resistanceFactor#) As Double
            Dim d# = 0

            Select Case boltType
                Case 1
                    d = BinaryResources.GetDouble(198) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(138) * shearStress ^ BinaryResources.GetDouble(11)
                    ' A difference below the threshold constant is replaced by that constant, so
                    ' the power is taken only of values at or above the threshold. High shear
                    ' therefore drives the tension capacity down to the threshold value.
                    d = If(d >= BinaryResources.GetDouble(8), d ^ BinaryResources.GetDouble(17), BinaryResources.GetDouble(8))
                Case 2
                    d = BinaryResources.GetDouble(704) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(705) * shearStress ^ BinaryResources.GetDouble(11)
                    d = If(d >= BinaryResources.GetDouble(8), d ^ BinaryResources.GetDouble(17), BinaryResources.GetDouble(8))
                Case 3
                    d = BinaryResources.GetDouble(198) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(706) * shearStress ^ BinaryResources.GetDouble(11)
                    d = If(d >= BinaryResources.GetDouble(8), d ^ BinaryResources.GetDouble(17), BinaryResources.GetDouble(8))
                Case 4
                    d = BinaryResources.GetDouble(704) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * shearStress ^ BinaryResources.GetDouble(11)
                    d = If(d >= BinaryResources.GetDouble(8), d ^ BinaryResources.GetDouble(17), BinaryResources.GetDouble(8))
            End Select

            ' The resistance factor is applied once, after the interaction expression.
            Return d * resistanceFactor

        End Function

        ''' <summary>
        ''' boltType is a Double and the Case labels are read at run time, so only exact equality
        ''' selects a stress. The first and fourth cases give the same stress. No match leaves d,
        ''' and so the result, at zero.
        ''' </summary>
        Public Function FShearBoltLRFD(ByVal boltType#, ByVal resistanceFactor#) As Double
            Dim d# = 0
            Select Case boltType
                Case BinaryResources.GetDouble(9)
                    d = BinaryResources.GetDouble(98)
                Case BinaryResources.GetDouble(11)
                    d = BinaryResources.GetDouble(373)
                Case BinaryResources.GetDouble(43)
                    d = BinaryResources.GetDouble(307)
                Case BinaryResources.GetDouble(15)
                    d = BinaryResources.GetDouble(98)

            End Select
            Return d * resistanceFactor

        End Function

    End Class
End Module
