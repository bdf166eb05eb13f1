Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner


        ''' <summary>
        ''' Checks the bolts, the plate thickness, the welds and the bolt bearing of an 8-bolt tension base plate connection (LRFD)
        ''' </summary>
        Public Sub Check8TensionBasePlateBoltsLRFD(ByRef W1 As SteelConnection.ConnectionInput, d1 As Double, nb As Integer, gauge As Double, eh As Double, bf As Double, hs As Double, tp As Double, Fyp As Double, Bp As Double, Lp As Double, edge As Double, Nc As Double, tw As Double, tf As Double, Mu As Double, Pu As Double, Vx As Double, Vy As Double, Tu As Double, CWType As Double, ByRef Res As SteelConnection.ConnectionResults)
            ' The minimum weld size further down divides by Res.WeldStrengthStrut.Fexx, so this
            ' call comes first, before anything reads the weld strength results.
            WeldStrength(W1, Res)

            Dim fibn, Ab As Double

            ' Fnt is built only from the bolt diameter d1 and resource constants. It divides both
            ' the bolt tension and the bolt shear below, so ft and fv are forces taken per this
            ' diameter-based quantity.
            Dim Fnt As Double = BinaryResources.GetDouble(10) * d1 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            ' The moment is split over the lever arm Lp - edge, with its sign dropped by Math.Abs.
            ' When Lp equals edge this divides by zero and the force becomes infinite.
            fibn = Math.Abs(Mu) * BinaryResources.GetDouble(95) / (Lp - edge)
            ' bolt tension 
            Dim Acc As Double = eh
            ' The axial load's lever length is eh plus the smaller of plate width Bp and the
            ' pitch-related length Nc, scaled by a resource divisor.
            Dim accb As Double = Math.Min(Bp, Nc) / BinaryResources.GetDouble(43)
            Acc = accb + Acc

            ' The moment share and the axial share are each divided by the same resource divisor
            ' before being added. Both use absolute values, so opposite signs never reduce the
            ' total.
            fibn = (fibn / BinaryResources.GetDouble(11)) + (Math.Abs(Pu) * BinaryResources.GetDouble(95) / Acc) / BinaryResources.GetDouble(11)
            ' The torsion term is added only when Tu is below the resource threshold. Math.Abs
            ' keeps its contribution positive.
            If Tu < BinaryResources.GetDouble(8) Then fibn += Math.Abs(Tu) / BinaryResources.GetDouble(11)

            'Tension in the bolts
            Ab = fibn / BinaryResources.GetDouble(43)

            'shear on bolt
            Dim Vbolt As Double = (Vx ^ BinaryResources.GetDouble(11) + Vy ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(93)
            ' ft is computed from Ab, which at this point holds the bolt tension force from above
            ' and not a bolt area.
            Dim ft As Double = Ab / Fnt
            Dim fv As Double = Vbolt / Fnt
            Dim Ftmax As Double
            ' The shear limit depends only on the bolt count and a resource factor, and not on the
            ' tension.
            Dim Fvmax As Double = FShearBoltLRFD(nb, BinaryResources.GetDouble(234))
            Res.BasePlateRes.BoltShearStress = fv
            Res.BasePlateRes.BoltShearStressMax = Fvmax
            Res.BasePlateRes.BoltTensionStress = ft
            ' This placeholder tension limit stays in the results whenever the shear check fails,
            ' because the real limit is only computed inside the passing branch.
            Res.BasePlateRes.BoltTensionStressMax = BinaryResources.GetDouble(8)
            ' Shear is checked first because the allowable tension is a function of fv. Tension is
            ' only evaluated when the shear stress is within its limit, and an equal value passes.
            If fv <= Fvmax Then
                ' The plate thickness check below reassigns PlateMaterial.OK, so after the method
                ' returns this flag holds that later result and not the bolt result.
                W1.PlateMaterial.OK = True
                Ftmax = FTensionBoltLRFD(nb, fv, BinaryResources.GetDouble(234))
                Res.BasePlateRes.BoltTensionStressMax = Ftmax
                If Ftmax >= ft Then
                    W1.PlateMaterial.OK = True
                    Res.TextWarnings.Add(TextDecoder.Decode("", 63273) & Math.Round(ft, 2) & TextDecoder.Decode("", 61217) & Math.Round(Ftmax, 2) & TextDecoder.Decode("", 63524) & Math.Round(fv, 2) & TextDecoder.Decode("", 62339) & Math.Round(Fvmax, 2) & TextDecoder.Decode("", 61677))
                Else
                    W1.PlateMaterial.OK = False
                    Res.TextWarnings.Add(TextDecoder.Decode("", 62317) & Math.Round(ft, 2) & TextDecoder.Decode("", 61883) & Math.Round(Ftmax, 2) & TextDecoder.Decode("", 63524) & Math.Round(fv, 2) & TextDecoder.Decode("", 62339) & Math.Round(Fvmax, 2) & TextDecoder.Decode("", 61677))
                End If
            Else
                W1.PlateMaterial.OK = False
                Res.TextWarnings.Add(TextDecoder.Decode("", 59256) & Math.Round(fv, 2) & TextDecoder.Decode("", 63610) & Math.Round(Fvmax, 2) & TextDecoder.Decode("", 61677))
            End If
            '******************************************************
            Dim M As Double = Math.Min(hs, Nc + BinaryResources.GetDouble(9))
            ' M is the smallest of hs, Nc plus a resource offset, and Bp. It is the width that
            ' divides the required thickness, so a zero M leads to division by zero there.
            M = Math.Min(M, Bp)
            ' The coefficient depends on bolt count, weld type CWType and plate yield Fyp.
            Dim Co As Double = CaBasePlateBoltsLRFD(nb, CWType, Fyp)
            Dim ratio As Double = (Math.Min(Bp, Nc) / M) ^ BinaryResources.GetDouble(17)
            ' ecc is zero when edge is zero. It divides by zero when tw is zero or when Lp equals
            ' the resource-scaled edge.
            Dim ecc As Double = Math.Min(Nc, Bp) * edge / ((Lp - BinaryResources.GetDouble(11) * edge) * tw)
            Dim C As Double
            Dim Ccomp As Double = gauge
            '****************************************
            If Ccomp > BinaryResources.GetDouble(101) Then
                Res.TextWarnings.Add("The bolt spacing is greater than the limit set by AISC")
            End If
            ' C is the gauge reduced by a share of the bolt diameter and a share of the flange
            ' thickness. It can go negative for small gauges, which makes the C / d1 power term
            ' below undefined for fractional exponents.
            C = Ccomp - d1 / BinaryResources.GetDouble(15) - (BinaryResources.GetDouble(743) * tf)
            ' Mp is the product of the coefficient, the geometry ratios and the bolt tension Ab
            ' times the lever C. The factor GetDouble(15) appears once as a multiplier and once as
            ' a divisor, so those two cancel.
            Dim Mp As Double = Co * ratio * ecc ^ BinaryResources.GetDouble(430) * (C / d1) ^ BinaryResources.GetDouble(1) * Ab * BinaryResources.GetDouble(15) * C / BinaryResources.GetDouble(15)
            '************************************************************
            Dim tc As Double
            ' Tstress uses the diagonal between the plate width less the edge allowance and the
            ' gauge, scaled by a resource divisor.
            Dim Tstress As Double = ((Bp - BinaryResources.GetDouble(11) * eh) ^ BinaryResources.GetDouble(11) + Ccomp ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(3076)
            tc = (BinaryResources.GetDouble(15) * Mp * Tstress / (BinaryResources.GetDouble(247) * Fyp * M)) ^ BinaryResources.GetDouble(17)
            ' The required thickness is never allowed below this resource floor, even when Mp is
            ' zero.
            tc = Math.Max(tc, BinaryResources.GetDouble(17))
            ' Plates longer than the resource threshold get their required thickness multiplied by
            ' a resource factor.
            If Lp > BinaryResources.GetDouble(368) Then
                tc = BinaryResources.GetDouble(102) * tc
            End If
            '*************************************************
            If tc <= tp Then
                W1.PlateMaterial.OK = True
                Res.TextWarnings.Add("The required thickness of the base plate (" & Math.Round(tp, 3) & ") is lss than the provided thickness of the base plate (" & Math.Round(tc, 3) & ")")
            Else
                W1.PlateMaterial.OK = False
                Res.TextWarnings.Add("The required thickness of the base plate (" & Math.Round(tp, 3) & ") is greater than the provided thickness of the base plate (" & Math.Round(tc, 3) & ")")
            End If
            ' The required thickness is stored whether the check passes or fails.
            Res.BasePlateRes.Trequired = tc
            'calculate minimum size of the welds
            '**************************************
            Dim wmin As Double = (BinaryResources.GetDouble(247) * W1.SecondaryBeam.Fy * tw / (BinaryResources.GetDouble(11) * Res.WeldStrengthStrut.Fexx))
            ' The weld size is derived from the strut's yield, the web thickness and the weld
            ' metal Fexx. A weld that is too small only adds a warning and changes no OK flag.
            wmin = wmin / BinaryResources.GetDouble(487)
            If W1.ThroatThickness < wmin Then Res.TextWarnings.Add("The provided size of the transition weld (" & Math.Round(W1.ThroatThickness, 4) & ") is less than the required size of the transition weld (" & wmin & ")")
            Res.TweldsMin = wmin

            'Calculate the shear capacity of the 8T connection
            Dim Vymin As Double, Vscap As Double = (Vx ^ BinaryResources.GetDouble(11) + Vy ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)

            ' The arguments map by position: the resource value becomes Lc and is added to d1
            ' inside the callee, gauge becomes bs1, eh becomes Cvert, Fyp becomes Tst, Vx becomes
            ' Vst, Vy becomes Prequired and BoltPitch becomes NC.
            Vymin = RshearEndPlate8TBoltLRFD(hs, bf, tp, d1, BinaryResources.GetDouble(490), gauge, eh, Fyp, W1.PlateMaterial.Fu, Lp, edge, Vx, Vy, W1.PlateMaterial.BoltPitch)
            'check the capacity
            If Vymin >= Vscap Then
                Res.TextWarnings.Add("The bearing strength of the bolts (" & Math.Round(Vymin, 2) & ") is greater than the required shear (" & Math.Round(Vscap, 2) & ")")
                ' The bearing check below reassigns AnchorsOK, so this value is kept only if that
                ' check sets the same result.
                W1.PlateMaterial.AnchorsOK = True
            Else
                Res.TextWarnings.Add("The bearing strength of the bolts (" & Math.Round(Vymin, 2) & ") is less than the required shear (" & Math.Round(Vscap, 2) & ")")
                W1.PlateMaterial.AnchorsOK = False
            End If
            Res.BasePlateRes.Shear = Vscap : Res.BasePlateRes.ShearMax = Vymin
            'next check the bearing on the bolt holes
            '************************************************************
            Dim Pbrg8TEnd As Double
            ' lc is the smallest of four clear distances: the outer edge beyond the bolt group, a
            ' resource multiple of the gauge, the pitch, and the gap left inside Lp. Math.Abs
            ' keeps that last gap from going negative.
            Dim lc As Double = (bf - Lp) / BinaryResources.GetDouble(11) - gauge - W1.PlateMaterial.BoltPitch
            lc = Math.Min(lc, BinaryResources.GetDouble(11) * gauge)
            lc = Math.Min(lc, W1.PlateMaterial.BoltPitch)
            lc = Math.Min(lc, Math.Abs(Lp - BinaryResources.GetDouble(11) * (gauge + W1.PlateMaterial.BoltPitch)))
            Dim Sbolt8 As Double = hs - eh

            ' The bolt bearing capacity receives the per-bolt shear components, which are the
            ' total Vx and Vy divided by the same resource count used for Pinc8.
            Pbrg8TEnd = RBearingBoltLRFD(lc, Sbolt8, tp, d1, Fyp, W1.PlateMaterial.Fu, Vx / BinaryResources.GetDouble(487), Vy / BinaryResources.GetDouble(487))

            'see if the bolt can take the shear force
            Dim Pinc8 As Double = (Vx ^ BinaryResources.GetDouble(11) + Vy ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(487)

            Res.BasePlateRes.BoltBearing = Pinc8
            Res.BasePlateRes.BoltBearingMax = Pbrg8TEnd

            ' The check fails only when the capacity is strictly below the demand, so an equal
            ' value passes.
            If Pbrg8TEnd < Pinc8 Then
                Res.TextWarnings.Add("The bearing strength of the bolts (" & Math.Round(Pinc8, 2) & ") is less than the required strength (" & Math.Round(Pbrg8TEnd, 2) & ")")
                W1.PlateMaterial.AnchorsOK = False
            Else
                Res.TextWarnings.Add("The bearing strength of the bolts (" & Math.Round(Pinc8, 2) & ") is greater than the required strength (" & Math.Round(Pbrg8TEnd, 2) & ")")
                W1.PlateMaterial.AnchorsOK = True
            End If
        End Sub


        ''' <summary>
        ''' Shear capacity of the 8-bolt end plate connection (LRFD)
        ''' </summary>
        Function RshearEndPlate8TBoltLRFD(bs As Double, bf As Double, ts As Double, d1 As Double, Lc As Double, bs1 As Double, Cvert As Double, Tst As Double, Fup As Double, Lp As Double, h1 As Double, Vst As Double, Prequired As Double, NC As Double) As Double
            ' i runs over the eight bolt positions and j over the two vertical distances. Both
            ' arrays are sized (8,2), so index 0 is never used.
            Dim i, j As Integer
            '*******************************************************************************************
            Dim lex(8, 2), lmax(8, 2) As Double
            Dim Lv As Double
            ' nbhz converts the whole-plate block values to per-bolt values below. The final
            ' minimum is multiplied back by nbhz at the return.
            Dim nbhz As Integer = BinaryResources.GetInt(27)
            Dim Rndnhz As Double
            ' The hole enlargement Lc is added to d1 here. d1 is passed ByVal, so the caller's
            ' diameter is unchanged.
            d1 += Lc
            ' Only magnitudes are used. The four load cases below are chosen by comparing these
            ' magnitudes with the resource threshold GetDouble(8).
            Prequired = Math.Abs(Prequired)
            Vst = Math.Abs(Vst)

            ' The plate length is reduced by h1 before the bolt positions are laid out.
            Lp -= h1
            ' Bolts 1 to 4 form the group left of the centre strip. Each group steps start, +NC,
            ' +resource multiple of bs1, +NC.
            lex(1, 1) = (bf - Lp) / BinaryResources.GetDouble(11) - bs1 - NC 'start bolt
            lex(2, 1) = lex(1, 1) + NC 'first bolt
            lex(3, 1) = lex(2, 1) + BinaryResources.GetDouble(11) * bs1 ' second bolt
            lex(4, 1) = lex(3, 1) + NC 'end bolt

            ' Bolts 5 to 8 repeat the same spacing pattern, shifted right by the reduced plate
            ' length Lp.
            lex(5, 1) = (bf - Lp) / BinaryResources.GetDouble(11) + Lp - bs1 - NC 'start bolt
            lex(6, 1) = lex(5, 1) + NC 'first bolt
            lex(7, 1) = lex(6, 1) + BinaryResources.GetDouble(11) * bs1 ' second bolt
            lex(8, 1) = lex(7, 1) + NC 'end bolt
            ' Both columns get the same horizontal distance, so for lex only the row index i
            ' changes the value.
            For j = 1 To 8
                lex(j, 2) = lex(j, 1)
            Next j
            ' Lv is the vertical distance outside the Cvert band. lmax column 2 adds Cvert, so it
            ' gives the far edge.
            Lv = (bs - Cvert) / BinaryResources.GetDouble(11)


            For j = 1 To 8
                lmax(j, 1) = Lv
                lmax(j, 2) = Lv + Cvert
            Next j

            '*******************************************************
            Dim vbyc As Double = BinaryResources.GetDouble(247) * Tst * ts * Math.Min(BinaryResources.GetDouble(251) * bs, bs - BinaryResources.GetDouble(11) * d1)
            ' The whole-plate capacity across bs is shared evenly over nbhz bolts.
            vbyc /= nbhz

            ' This is the same block value across bf, but it subtracts a different resource
            ' multiple of the enlarged hole d1.
            Dim vbxc As Double = BinaryResources.GetDouble(247) * Tst * ts * Math.Min(BinaryResources.GetDouble(251) * bf, bf - BinaryResources.GetDouble(15) * d1)
            vbxc /= nbhz

            ' This is the seed for the running minimum. If no case branch runs, this resource
            ' value times nbhz is returned.
            Rndnhz = BinaryResources.GetDouble(485)
            Dim vby, lveh, llen, deltaax, deltaay, Mmom As Double

            ' This case runs when the longitudinal force meets or exceeds the threshold and the
            ' transverse force equals it. When both equal the threshold, only this case and the
            ' cap at 233 can apply.
            If Prequired >= BinaryResources.GetDouble(8) And Vst = BinaryResources.GetDouble(8) Then 'shear is zero e is given

                ' Mmom is overwritten for each j, and the minimum check sits after the inner loop,
                ' so only the j = 2 value of each row is compared.
                For i = 1 To 8
                    For j = 1 To 2
                        lveh = (ts * lmax(i, j))
                        llen = (ts * lex(i, j))
                        ' Each net length subtracts the index times d1, less d1 over the resource
                        ' divisor, from the thickness-scaled gross length.
                        deltaay = (lveh - (d1 * j - d1 / BinaryResources.GetDouble(11)))
                        deltaax = (llen - (d1 * i - d1 / BinaryResources.GetDouble(11)))
                        ' The combination is chosen by whether the vertical net length dominates
                        ' the scaled horizontal one. The value is divided by i * j, so later rows
                        ' and columns give smaller candidates.
                        If deltaay >= BinaryResources.GetDouble(111) * deltaax Then
                            Mmom = (BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * Tst * llen + (Fup * deltaay))) / (i * j)
                        Else
                            Mmom = (BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * Fup * deltaax + (Tst * lveh))) / (i * j)
                        End If
                    Next j
                    If Mmom < Rndnhz Then
                        Rndnhz = Mmom
                    End If
                Next i
            End If

            'long e given short e zero
            If Prequired = BinaryResources.GetDouble(8) And Vst > BinaryResources.GetDouble(8) Then
                For i = 1 To 8 'top row 
                    For j = 1 To 2 'numbers
                        ' This case swaps the roles of the two directions: lex feeds lveh, lmax
                        ' feeds llen, and the row index i now reduces deltaay.
                        lveh = (ts * lex(i, j))
                        llen = (ts * lmax(i, j))
                        deltaay = (lveh - (d1 * i - d1 / BinaryResources.GetDouble(11)))
                        deltaax = (llen - (d1 * j - d1 / BinaryResources.GetDouble(11)))

                        If deltaay >= BinaryResources.GetDouble(111) * deltaax Then
                            Mmom = (BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * Tst * llen + (Fup * deltaay))) / (i * j)
                        Else
                            Mmom = (BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * Fup * deltaax + (Tst * lveh))) / (i * j)
                        End If
                    Next j
                    If Mmom < Rndnhz Then
                        Rndnhz = Mmom
                    End If
                Next i
            End If

            If Prequired > BinaryResources.GetDouble(8) And Vst > BinaryResources.GetDouble(8) Then
                For i = 1 To 8 'top row 
                    For j = 1 To 2 'numbers
                        lveh = (ts * lmax(i, j))
                        llen = (ts * lex(i, j))
                        deltaay = (lveh - (d1 * j - d1 / BinaryResources.GetDouble(11)))
                        deltaax = (llen - (d1 * i - d1 / BinaryResources.GetDouble(11)))
                        ' With both forces present, each row's candidate is the smaller of a
                        ' yield-based value, which uses llen twice, and a fracture-based value.
                        Mmom = (BinaryResources.GetDouble(3074) * Tst * (llen + llen)) / (i * j)
                        vby = (BinaryResources.GetDouble(3075) * Fup * (deltaax + deltaay)) / (i * j)
                        Mmom = Math.Min(Mmom, vby)
                    Next j
                    If Mmom < Rndnhz Then
                        Rndnhz = Mmom
                    End If
                Next i
            End If

            ' The whole-plate caps apply per case. The condition uses a strict greater-than, so
            ' when Prequired equals the threshold the vbyc cap is skipped.
            If Prequired > BinaryResources.GetDouble(8) And Vst = BinaryResources.GetDouble(8) Then
                Rndnhz = Math.Min(Rndnhz, vbyc)
            End If

            If Prequired = BinaryResources.GetDouble(8) And Vst > BinaryResources.GetDouble(8) Then
                Rndnhz = Math.Min(vbxc, Rndnhz)
            End If

            'find maximum shear
            If Prequired > BinaryResources.GetDouble(8) And Vst > BinaryResources.GetDouble(8) Then
                Rndnhz = Math.Min(Rndnhz, vbxc)
                Rndnhz = Math.Min(Rndnhz, vbyc)
            End If

            ' The governing per-bolt value is scaled back to the full bolt group.
            Return Rndnhz * nbhz
        End Function


        ''' <summary>
        ''' Codes 1 to 4 map to the four bolt grade and thread designations. Any other code returns
        ''' "Error".
        ''' </summary>
        Public Function BoltDesignation(v As Integer) As String
            BoltDesignation = "Error"
            Select Case v
                Case Is = 1
                    BoltDesignation = "A325-N"
                Case Is = 2
                    BoltDesignation = "A325-X"
                Case Is = 3
                    BoltDesignation = "A490-N"
                Case Is = 4
                    BoltDesignation = "A490-X"
            End Select
        End Function

    End Class
End Module
