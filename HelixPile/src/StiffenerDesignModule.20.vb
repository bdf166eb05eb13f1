Imports M = System.Math

Partial Friend Module StiffenerDesignModule
    ''' <summary>
    ''' Class for anchor bolts under tension LRFD
    ''' </summary>
    Partial Public Class StiffenerDesigner

        ' Constants

        ''' <summary>
        ''' Method for calculating shear strength of a four bolts pattern LRFD
        ''' </summary>
        ''' <returns>Shear strength of the bolt pattern</returns>
        Public Function RshearEndPlate4TBoltLRFD(plateWidth As Double, plateLength As Double, plateThickness As Double, holeDiameter As Double, holeClearance As Double, halfSpacing As Double, gauge As Double, fy As Double, fu As Double, pitch As Double, pitchReduction As Double, shearY As Double, shearX As Double) As Double
            Dim i, k, j As Integer
            ' STenHi holds, for each bolt row and column, a distance along the plate length; SVc2
            ' holds a distance across the width. Both are sized by constants, and any cell not
            ' assigned below stays zero.
            Dim STenHi(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(2) - 1) As Double
            Dim SVc2(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(2) - 1) As Double
            Dim x0 As Double
            ' Rconvert divides RnX and RnY and multiplies the returned minimum. The gross limits
            ' therefore end in their original scale, while block-shear values are multiplied by
            ' it.
            Dim Rconvert As Integer = BinaryResources.GetInt(19)
            Dim PhiRn, RnY, RnX As Double
            Dim PhiRnMin As Double = BinaryResources.GetDouble(8)

            ' Clearance is added once at the top, so every net-area deduction below uses the
            ' enlarged hole.
            holeDiameter += holeClearance
            ' From here only magnitudes matter. The branches below choose a path by which
            ' component is zero or positive.
            shearX = M.Abs(shearX)
            shearY = M.Abs(shearY)
            ' pitch is reduced before it positions the rows, so both the row distances and the
            ' spread between rows use the reduced value.
            pitch -= pitchReduction

            ' The first row's distance centres the reduced pitch on the plate length, then steps
            ' back by halfSpacing. The next entry adds a multiple of halfSpacing, and the pitch
            ' offset gives the remaining rows.
            STenHi(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = (plateLength - pitch) / BinaryResources.GetDouble(11) - halfSpacing
            STenHi(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = STenHi(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + BinaryResources.GetDouble(11) * halfSpacing
            ' Each second-column entry copies the first column, so bolts in one row share their
            ' distance along the length.
            STenHi(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) = STenHi(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            STenHi(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) = STenHi(BinaryResources.GetInt(3), BinaryResources.GetInt(0))
            STenHi(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = STenHi(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + pitch
            STenHi(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = STenHi(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) + pitch
            STenHi(BinaryResources.GetInt(2), BinaryResources.GetInt(3)) = STenHi(BinaryResources.GetInt(2), BinaryResources.GetInt(0))
            STenHi(BinaryResources.GetInt(15), BinaryResources.GetInt(3)) = STenHi(BinaryResources.GetInt(15), BinaryResources.GetInt(0))

            ' x0 centres the gauge on the plate width. Every row gets its first column at x0 and
            ' its second at x0 plus the gauge.
            x0 = (plateWidth - gauge) / BinaryResources.GetDouble(11)
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(15)
                SVc2(i, BinaryResources.GetInt(0)) = x0
                SVc2(i, BinaryResources.GetInt(3)) = x0 + gauge
            Next i

            ' RnX and RnY are gross-section limits across the width and along the length. Each
            ' takes the smaller of a fraction of the dimension and the dimension less a multiple
            ' of the hole diameter, multiplies by fy and thickness, and is scaled down by
            ' Rconvert.
            RnX = BinaryResources.GetDouble(247) * fy * plateThickness * M.Min(BinaryResources.GetDouble(251) * plateWidth, plateWidth - BinaryResources.GetDouble(11) * holeDiameter) / Rconvert
            RnY = BinaryResources.GetDouble(247) * fy * plateThickness * M.Min(BinaryResources.GetDouble(251) * plateLength, plateLength - BinaryResources.GetDouble(15) * holeDiameter) / Rconvert
            ' The minimum starts from a constant, so the block-shear loops and the gross limits
            ' can only lower it.
            PhiRnMin = BinaryResources.GetDouble(485)

            Dim PhiRnAlt, An1, An2, Ag1, Ag2 As Double
            ' X-only shear: the SVc2 distances give area Ag1 and the STenHi distances give Ag2.
            ' Each net area deducts holes counted by the column index or the row index.
            If shearX >= BinaryResources.GetDouble(8) And shearY = BinaryResources.GetDouble(8) Then
                For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(15)
                    For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(3)
                        Ag1 = plateThickness * SVc2(k, j)
                        Ag2 = plateThickness * STenHi(k, j)
                        An1 = Ag1 - (holeDiameter * j - holeDiameter / BinaryResources.GetDouble(11))
                        An2 = Ag2 - (holeDiameter * k - holeDiameter / BinaryResources.GetDouble(11))
                        ' Comparing An1 with a constant times An2 decides which area is paired
                        ' with fu and which with fy; exactly one of the two expressions is used
                        ' per cell.
                        If An1 >= BinaryResources.GetDouble(111) * An2 Then
                            PhiRn = BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * fy * Ag2 + fu * An1) / (k * j)
                        Else
                            PhiRn = BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * fu * An2 + fy * Ag1) / (k * j)
                        End If
                    Next j
                    ' The minimum test sits after the inner loop, so for each k only the PhiRn
                    ' from the last j is compared.
                    If PhiRn < PhiRnMin Then PhiRnMin = PhiRn
                Next k
            End If

            ' Y-only shear mirrors the block above, with the roles of STenHi and SVc2 swapped.
            If shearX = BinaryResources.GetDouble(8) And shearY > BinaryResources.GetDouble(8) Then
                For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(15)
                    For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(3)
                        Ag1 = plateThickness * STenHi(k, j)
                        Ag2 = plateThickness * SVc2(k, j)
                        An1 = Ag1 - (holeDiameter * k - holeDiameter / BinaryResources.GetDouble(11))
                        An2 = Ag2 - (holeDiameter * j - holeDiameter / BinaryResources.GetDouble(11))
                        If An1 >= BinaryResources.GetDouble(111) * An2 Then
                            PhiRn = BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * fy * Ag2 + fu * An1) / (k * j)
                        Else
                            PhiRn = BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(111) * fu * An2 + fy * Ag1) / (k * j)
                        End If
                    Next j
                    If PhiRn < PhiRnMin Then PhiRnMin = PhiRn
                Next k
            End If

            ' With both components positive, each cell takes the lower of a yield expression and a
            ' rupture expression.
            If shearX > BinaryResources.GetDouble(8) And shearY > BinaryResources.GetDouble(8) Then
                For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(15)
                    For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(3)
                        Ag1 = plateThickness * SVc2(k, j)
                        Ag2 = plateThickness * STenHi(k, j)
                        An1 = Ag1 - (holeDiameter * j - holeDiameter / BinaryResources.GetDouble(11))
                        An2 = Ag2 - (holeDiameter * k - holeDiameter / BinaryResources.GetDouble(11))
                        PhiRn = BinaryResources.GetDouble(3074) * fy * (Ag2 + Ag2) / (k * j)
                        PhiRnAlt = BinaryResources.GetDouble(3075) * fu * (An2 + An1) / (k * j)
                        PhiRn = M.Min(PhiRn, PhiRnAlt)
                    Next j
                    If PhiRn < PhiRnMin Then PhiRnMin = PhiRn
                Next k
            End If

            ' The gross limit for a direction applies only when that direction carries shear: X
            ' alone uses RnX, Y alone uses RnY, and both use the lower of the two. The X-only loop
            ' above tests shearX with >=, while this test uses >.
            If shearX > BinaryResources.GetDouble(8) And shearY = BinaryResources.GetDouble(8) Then
                PhiRnMin = M.Min(PhiRnMin, RnX)
            End If
            If shearX = BinaryResources.GetDouble(8) And shearY > BinaryResources.GetDouble(8) Then
                PhiRnMin = M.Min(RnY, PhiRnMin)
            End If
            If shearX > BinaryResources.GetDouble(8) And shearY > BinaryResources.GetDouble(8) Then
                PhiRnMin = M.Min(PhiRnMin, RnY)
                PhiRnMin = M.Min(PhiRnMin, RnX)
            End If
            ' Multiplying by Rconvert undoes the scale that was applied to RnX and RnY.
            Return PhiRnMin * Rconvert
        End Function

        ''' <summary>
        ''' Method for calculating bolt bearing strength LRFD
        ''' </summary>
        ''' <returns>Bearing strength of bolts</returns>
        Public Function RBearingBoltLRFD(edgeX As Double, edgeY As Double, Nc As Double, db As Double, SDb As Double, fup As Double, forceX As Double, forceY As Double) As Double
            Dim the, Rn As Double
            ' tmpComp first holds the resultant force. If both components are zero, forceX /
            ' tmpComp is 0/0, Acos returns NaN, the comparison below is false and Rn falls back to
            ' edgeX.
            Dim tmpComp As Double = (forceX ^ BinaryResources.GetDouble(11) + forceY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)

            ' Acos returns an angle from 0 to pi, measured from the X direction.
            the = M.Acos(forceX / tmpComp)

            ' In this branch the distance is measured along the force line to the Y edge. For a
            ' force along Y, Sin is 1, so Rn is edgeY itself.
            If the > BinaryResources.GetDouble(8) Then
                Rn = edgeY / M.Abs(M.Sin(the))
            Else
                Rn = edgeX
            End If
            ' Whatever the angle, the distance never exceeds edgeX.
            If Rn > edgeX Then Rn = edgeX
            ' Part of the bolt diameter is deducted to leave the clear distance.
            Rn = Rn - db / BinaryResources.GetDouble(11)
            tmpComp = Rn * fup
            ' The clear-distance strength is capped at a multiple of fup, then scaled by Nc and
            ' the diameter db.
            tmpComp = M.Min(tmpComp, BinaryResources.GetDouble(11) * fup)
            tmpComp = tmpComp * Nc * db
            Return tmpComp
        End Function


        Public Sub AutoDesign8TensionBasePlateBoltsLRFD(ByRef con As SteelConnection.ConnectionInput, _
                            ByVal alternative As Integer, _
                            ByVal db As Double, _
                            ByVal concreteCapA1 As Double, _
                            ByVal dbo As Double, _
                            ByVal Ldt As Double, _
                            ByVal ecc As Double, _
                            ByVal wb As Double, _
                            ByVal dCol As Double, _
                            ByVal tfangleeff As Double, _
                            ByVal twangleeff As Double, _
                            ByVal wc As Double, _
                            ByVal p8 As Double, _
                            ByVal sshelper As Double, _
                            ByVal pbot As Double, _
                            ByVal Dbot As Double, _
                            ByVal LrQ As Double, _
                            ByVal ar As Double, _
                            ByVal br As Double, _
                            ByRef Chk As SteelConnection.ConnectionResults)
            ' The search below tries bolt diameters first, then plate thicknesses, then extra
            ' thickness for anchors, re-running Check8TensionBasePlateBoltsLRFD each time and
            ' reading con.PlateMaterial flags after each call.
            Dim i As Integer
            Dim Nd, tp As Double
            Dim sn As String = ""
            Dim sn1 As String = ""
            Dim sn2 As String = ""
            Dim sn3 As String = ""
            Dim weldMin As Double
            Dim sn4 As String

            ' alternative selects the label for the message. Values outside the four cases leave
            ' sn3 empty.
            Select Case alternative - BinaryResources.GetInt(0)
                Case 0
                    sn3 = TextDecoder.Decode("", 59546)
                Case 1
                    sn3 = TextDecoder.Decode("", 63634)
                Case 2
                    sn3 = TextDecoder.Decode("", 59084)
                Case 3
                    sn3 = TextDecoder.Decode("", 59843)
            End Select

            ' The plate thickness is held at a starting constant while bolt diameters are
            ' searched.
            tp = BinaryResources.GetDouble(17)
            ' Diameters step up linearly with i. On success the loop index is moved to another
            ' constant. When the loop ends, Nd holds whichever diameter was tried last, which is
            ' the last one tried even if no trial passed.
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(17)
                Nd = BinaryResources.GetDouble(234) + i * BinaryResources.GetDouble(467)
                Check8TensionBasePlateBoltsLRFD(con, Nd, alternative, db, concreteCapA1, dbo, Ldt, tp, ecc, twangleeff, dCol, tfangleeff, twangleeff, wc, p8, sshelper, pbot, Dbot, LrQ, ar, br, Chk)
                If con.PlateMaterial.OK Then
                    sn1 = TextDecoder.Decode("", 59917) & sn3 & TextDecoder.Decode("", 61267) & CStr(Nd) & TextDecoder.Decode("", 58108)
                    sn1 &= TextDecoder.Decode("", 57739)
                    i = BinaryResources.GetInt(18)
                Else
                    sn1 = TextDecoder.Decode("", 61250) & sn3 & TextDecoder.Decode("", 61267) & CStr(Nd) & TextDecoder.Decode("", 58108)
                    sn1 &= TextDecoder.Decode("", 57739)
                End If
            Next i

            ' The thickness search uses the diameter chosen above, and tp grows by a constant step
            ' for each i. A passing trial moves the index the same way.
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(21)
                tp = BinaryResources.GetDouble(17) + BinaryResources.GetDouble(1) * i
                Check8TensionBasePlateBoltsLRFD(con, Nd, alternative, db, concreteCapA1, dbo, Ldt, tp, ecc, twangleeff, dCol, tfangleeff, twangleeff, wc, p8, sshelper, pbot, Dbot, LrQ, ar, br, Chk)
                If con.PlateMaterial.OK Then
                    sn2 = TextDecoder.Decode("", 61064) & CStr(tp) & TextDecoder.Decode("", 62831)
                    sn2 &= TextDecoder.Decode("", 57739)
                    i = BinaryResources.GetInt(22)
                Else
                    sn2 = TextDecoder.Decode("", 61115) & CStr(tp) & TextDecoder.Decode("", 62831)
                    sn2 &= TextDecoder.Decode("", 57739)
                End If
            Next i

            ' weldMin follows the same expression as the minimum throat in
            ' Check4TensionBasePlateBoltsLRFD, with wc as the thickness term.
            weldMin = BinaryResources.GetDouble(247) * con.SecondaryBeam.Fy * wc / (BinaryResources.GetDouble(11) * Chk.WeldStrengthStrut.Fexx)
            weldMin /= BinaryResources.GetDouble(487)
            If con.ThroatThickness < weldMin Then
                ' An undersized throat is raised: it is converted, increased by a constant,
                ' rounded and converted back, so the stored value sits on the rounding grid.
                con.ThroatThickness = M.Round(weldMin * BinaryResources.GetDouble(487) + BinaryResources.GetDouble(17), BinaryResources.GetInt(1)) / BinaryResources.GetDouble(487)
                sn3 = sn3 & TextDecoder.Decode("", 57477) & CStr(M.Round(weldMin, BinaryResources.GetInt(15))) & TextDecoder.Decode("", 60102) & CStr(con.ThroatThickness) & TextDecoder.Decode("", 62831)
                sn3 &= TextDecoder.Decode("", 57739)
            End If
            ' TweldsMin keeps the larger of any earlier minimum and this one.
            Chk.TweldsMin = M.Max(Chk.TweldsMin, weldMin)

            sn4 = ""
            ' Extra thickness is added only if the last trial of the thickness search left
            ' AnchorsOK False. tp continues upward from where that search stopped.
            If Not con.PlateMaterial.AnchorsOK Then
                For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(19)
                    tp += BinaryResources.GetDouble(1)
                    Check8TensionBasePlateBoltsLRFD(con, Nd, alternative, db, concreteCapA1, dbo, Ldt, tp, ecc, twangleeff, dCol, tfangleeff, twangleeff, wc, p8, sshelper, pbot, Dbot, LrQ, ar, br, Chk)
                    If con.PlateMaterial.AnchorsOK Then
                        sn4 = ""
                        i = BinaryResources.GetInt(20)
                    Else
                        sn4 = TextDecoder.Decode("", 58361)
                    End If
                Next i
            End If

            ' sn starts empty, so the warning joins the diameter, thickness, weld and anchor parts
            ' in that order.
            sn = sn & sn1 & sn2 & sn3 & sn4
            Chk.TextWarnings.Add(sn)
            con.PlateMaterial.T = tp
            con.PlateMaterial.BoltDiameter = Nd
            ' The final check runs again with the chosen diameter and thickness, so Chk reflects
            ' those sizes rather than the last trial.
            Check8TensionBasePlateBoltsLRFD(con, Nd, alternative, db, concreteCapA1, dbo, Ldt, tp, ecc, twangleeff, dCol, tfangleeff, twangleeff, wc, p8, sshelper, pbot, Dbot, LrQ, ar, br, Chk)
            ' Nbear becomes tfangleeff plus the final plate thickness.
            Chk.Nbear = tfangleeff + tp
        End Sub
    End Class
End Module
