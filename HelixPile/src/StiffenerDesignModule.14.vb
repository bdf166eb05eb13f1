Imports System.Math

Partial Module StiffenerDesignModule

    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Checks the end-plate weld group and then the plate itself under factored loads. The weld
        ''' stress combines bending and shear with a 1.5-power interaction, adds a capped axial
        ''' term, and is compared with the least of three capacities. The plate bending stress from
        ''' StressinBasePlateWeld is then compared with 0.9·Fy. Flags on CON.PlateMaterial and
        ''' figures in Res.BasePlateRes are written along the way, and every path adds a text
        ''' warning.
        ''' </summary>
        Public Sub CheckEndPlateWeldLRFD(ByRef CON As SteelConnection.ConnectionInput, ByVal Mu As Double, ByVal Vu As Double, ByVal Tu As Double, ByVal Ve As Double, ByVal NData As Double, ByVal tw As Double, ByVal h As Double, ByVal tf As Double, ByVal j As Double, ByRef Res As SteelConnection.ConnectionResults, ByRef UseStudAnchors As Boolean)
            Dim phi As Double = phi_vonmises
            ' Stud anchors replace the resistance factor outright with 0.75 rather than scaling
            ' phi_vonmises. The same flag later raises the plate allowable by 20%.
            If UseStudAnchors = True Then phi = 0.75
            ' OK starts true so that the later steps only have to clear it; a failed weld check
            ' clears it straight away.
            CON.PlateMaterial.OK = True
            Dim bfc As Double = CON.Beam.bf
            Dim hc As Double = h
            ' Several beams side by side are treated as one wide section: the flange width is
            ' multiplied by the count, and the plates between the beams are taken off the depth.
            ' Example: bf=200, nBeams=3, PlateThickness=10 and h=500 give bfc=600 and hc=480.
            If CON.UseMultipleBeams = True Then
                bfc = CON.Beam.bf * CON.nBeams
                hc -= (CON.nBeams - 1) * CON.PlateThickness
            End If
            Dim Fnw As Double
            ' Every branch, Case Else included, yields 490·phi, so the designation does not change
            ' Fnw here; the two Min calls below decide the capacity.
            Select Case CON.WeldDesignation
                Case 0 'E7018
                    Fnw = 490 * phi
                Case 1 'E7018
                    Fnw = 490 * phi
                Case Else
                    Fnw = 490 * phi
            End Select
            ' Fnw ends as the smallest of the three limits. Example: phi=0.75, Fexx=480 and Fy=350
            ' give 367.5, 216 and 157.5, so Fnw=157.5.
            Fnw = Min(Fnw, phi * 0.6 * Res.WeldStrength.Fexx)
            Fnw = Min(Fnw, phi * 0.6 * CON.Beam.Fy)
            Dim Sx As Double = SxxWeldsEndPlate(tw, hc, bfc, j)
            Dim Sy As Double = SyyWeldsEndPlate(tw, h, bfc, j)
            Dim fby As Double = FBendingPlateWeld(Mu, Vu, Sx, Sy)
            Dim fv As Double = FshearPlateWeld(Vu, Mu, tw, tf, bfc, j)
            Dim ft As Double
            ' The axial term is capped at 8 only from above. NData=5 gives 5 and NData=12 gives 8,
            ' but NData=-20 gives 20, because the cap applies only to values of 8 or more.
            If NData < 8 Then
                ft = Abs(NData)
            Else
                ft = 8
            End If
            ' The 1.5-power sum lies between the larger of the two stresses and their plain sum.
            ' Example: fby=fv=100 gives 2000^(2/3) ≈ 158.7, and ft is then added on top.
            Dim fs As Double = (fby ^ 1.5 + fv ^ 1.5) ^ (1 / 1.5) + ft
            If fs > Fnw Then
                CON.PlateMaterial.WeldsOK = False
                CON.PlateMaterial.OK = False
                Res.TextWarnings.Add(TextDecoder.Decode("", 61492) & Math.Round(j, 3) & TextDecoder.Decode("", 62425) & Math.Round(fs / Fnw, 3))
            Else
                CON.PlateMaterial.WeldsOK = True
                Res.TextWarnings.Add(TextDecoder.Decode("", 61978) & Math.Round(j, 3) & TextDecoder.Decode("", 57498) & Math.Round(fs / Fnw, 3))
            End If
            ' The weld figures are stored whether or not the weld passed, so Res always carries
            ' the last computed ratio.
            Res.BasePlateRes.WeldStress = fs
            Res.BasePlateRes.WeldsStressMax = Fnw
            Res.BasePlateRes.WeldStressRatio = fs / Fnw
            ' Example: Fy=250 gives FBp=225, or 270 with stud anchors.
            Dim FBp As Double = 0.9 * CON.PlateMaterial.Fy
            If UseStudAnchors = True Then FBp *= 1.2
            Dim FpWeldx As Double = StressinBasePlateWeld(CON, hc, tw, Vu, fs, j, bfc)
            Res.BasePlateRes.BendingStress = FpWeldx
            Res.BasePlateRes.BendingStressMax = FBp
            ' Exiting here skips the final branch. A plate-thickness failure therefore leaves
            ' WeldsOK as the weld check set it and reports only the plate message.
            If FpWeldx > FBp Then
                CON.PlateMaterial.OK = False
                Res.TextWarnings.Add("The plate thickness " & j & " is not satisfactory.<br>Required: " & Math.Round(FpWeldx, 3) & "MPa <br>Allowable: " & Math.Round(FBp, 3) & "MPa")
                Exit Sub
            End If
            ' The plate has passed by this point, so the overall result follows the weld result
            ' computed above.
            If CON.PlateMaterial.WeldsOK = True Then
                CON.PlateMaterial.OK = True
                Res.TextWarnings.Add("The plate thickness " & tf & " is OK. Use BL=" & Math.Round(j, 3) & "<br>The demand capacity ratio is " & Math.Round(FpWeldx / FBp, 3))
            Else
                CON.PlateMaterial.OK = False
                Res.TextWarnings.Add("The plate thickness " & Math.Round(j, 3) & " is not satisfactory.<br>Required: " & Math.Round(FpWeldx, 3) & "MPa <br>Allowable: " & Math.Round(FBp, 3) & "MPa")
            End If
        End Sub
        ''' <summary>
        ''' Both moments are scaled by 1,000,000 before division by their section moduli, and
        ''' absolute values are taken, so the two bending stresses add regardless of sign. Example:
        ''' Mx=10, Sx=200000 and My=0 give 50.
        ''' </summary>
        Public Function FBendingPlateWeld(ByVal Mx As Double, ByVal My As Double, ByVal Sx As Double, ByVal Sy As Double) As Double
            Dim qx As Double = Abs(Mx * 1000000) / Sx
            Dim qy As Double = Abs(My * 1000000 / Sy)
            Return qx + qy
        End Function
        ''' <summary>
        ''' tf is capped at bfc before the perimeter 2·(tf+tw) is formed, and the resultant of Vu
        ''' and Tu is spread over that perimeter times j. Example: Vu=30, Tu=40, tf=10, tw=5 and j=6
        ''' give 50/(30·6) ≈ 0.278.
        ''' </summary>
        Public Function FshearPlateWeld(ByVal Vu As Double, ByVal Tu As Double, ByVal tw As Double, ByVal tf As Double, ByVal bfc As Double, ByVal j As Double) As Double
            tf = Min(tf, bfc)
            Dim hp As Double = (tf + tw) * 2
            Return (Vu ^ 2 + Tu ^ 2) ^ (1 / 2) / (hp * j)
        End Function
        ''' <summary>
        ''' The returned modulus is built from tw and j, with tw/2 as the distance to the extreme
        ''' fibre.
        ''' </summary>
        Public Function SxxWeldsEndPlate(ByVal tw As Double, ByVal Hc As Double, ByVal bfc As Double, ByVal j As Double) As Double
            Hc = Min(Hc, bfc)
            Return (3 * j * tw ^ 3 * 2 + (3 * tw * j ^ 3 + (tw / 2) ^ 2 * tw * j) * 2) / (tw / 2)
        End Function
        ''' <summary>
        ''' The modulus about the other axis uses Hc both in its terms and as the fibre distance
        ''' Hc/2, so it grows quickly with depth.
        ''' </summary>
        Public Function SyyWeldsEndPlate(ByVal tw As Double, ByVal Hc As Double, ByVal bfc As Double, ByVal j As Double) As Double
            Return (2 * (3 * j * Hc ^ 3) + (3 * tw * j ^ 3 + tw * j * (Hc / 2) ^ 2) * 2) / (Hc / 2)
        End Function
        ''' <summary>
        ''' Estimates the plate bending stress near the welds. Projecting widths W and h are found
        ''' from bearing lengths, and the weld stress fv acting over bft·W·h gives a moment. The two
        ''' resulting stresses are combined with the same 1.5-power rule as the weld check and
        ''' scaled by the fixed yield value 36.
        ''' </summary>
        Public Function StressinBasePlateWeld(ByRef CON As SteelConnection.ConnectionInput, ByVal Hc As Double, ByVal bfc As Double, ByVal Vu As Double, ByVal fv As Double, ByVal j As Double, ByVal bft As Double) As Double
            Dim FyPlate As Double = 36
            Dim W As Double
            Dim h As Double
            ' In Visual Basic, CInt of True is -1 and CInt of False is 0, so the angle is either 0
            ' or minus PlateGap degrees; cosine is even, so the sign does not matter. Example:
            ' D=300 and PlateGap=60 with a web stiffener give 300/0.5=600.
            Dim BearingX As Double = CON.Beam.D / Cos(CInt(CON.HasWebStiffener) * CON.PlateGap * PI / 180)
            Dim BearingY As Double = CON.Beam.bf / Cos(CInt(CON.HasFlangeStiffener) * CON.PlateOffset * PI / 180)
            If CON.UseMultipleBeams = True Then
                ' Beams side by side add their bearing lengths plus the plates between them.
                BearingX = BearingX * CON.nBeams + CON.PlateThickness * (CON.nBeams - 1)
            End If
            ' Only SectionIndex 0 and 3 set W and h. Any other index leaves both at zero, and the
            ' 0.5 floor below then applies.
            If Vu >= bfc Then
                Select Case CON.SectionIndex
                    Case 0
                        W = (Hc - BearingX) / 2
                        h = (Vu - 9 * BearingY) / 2
                    Case 3
                        W = (Vu - BearingX) / 2
                        h = (Hc - 9 * BearingY) / 2
                End Select
            Else
                Select Case CON.SectionIndex
                    Case 0
                        W = (Hc - BearingX) / 2
                        h = 4 * bfc
                    Case 3
                        W = Abs(bfc - BearingX) / 2
                        h = Abs(Hc - 9 * BearingY) / 2
                End Select
            End If
            ' The 0.5 floor keeps W and h positive, so the divisions by h and W below never see
            ' zero, and negative projections from the subtractions are not carried forward.
            If W < 0.5 Then W = 0.5
            If h < 0.5 Then h = 0.5
            ' MvY and MvX use the same expression, 1.5·fv·bft·W·h; only the divisor below differs,
            ' h for one and W for the other.
            Dim MvY As Double = fv * bft * W * h + fv * bft * W * h / 2
            Dim MvX As Double = fv * bft * W * h + fv * bft * W * h / 2
            Dim fv1 As Double = MvX / ((bft * h / 2) ^ (1 / 2) * h / 46)
            Dim fh1 As Double = MvY / ((bft * h / 2) ^ (1 / 2) * W / 46)
            Return (fv1 ^ 1.5 + fh1 ^ 1.5) ^ (1 / 1.5) * FyPlate
        End Function
        ''' <summary>
        ''' Bearing length for the plate. Section 0 uses the flange thickness over the
        ''' stiffener-angle cosine plus 11·BLP; section 3 uses one sixth of the flange width over
        ''' the cosine plus BLP. The layout cases give identical results, and any other section or
        ''' layout returns 0. Example: tf=12, no web stiffener and BLP=10 give 12+110=122.
        ''' </summary>
        Public Function NbearBasePlate(ByRef CON As SteelConnection.ConnectionInput, ByVal BLP As Double) As Double
            Dim Nbearint As Double
            If CON.SectionIndex = 0 Then
                Select Case CON.PlateMaterial.PlateLayout
                    Case 0, 1
                        Nbearint = CON.Beam.tf / Cos(CInt(CON.HasWebStiffener) * CON.PlateGap * PI / 180)
                        Nbearint += 2 * 5.5 * BLP
                    Case 2
                        Nbearint = CON.Beam.tf / Cos(CInt(CON.HasWebStiffener) * CON.PlateGap * PI / 180)
                        Nbearint += 2 * 5.5 * BLP
                End Select
            End If
            If CON.SectionIndex = 3 Then
                Select Case CON.PlateMaterial.PlateLayout
                    Case 0, 1
                        Nbearint = CON.Beam.bf / (6 * Cos(CInt(CON.HasFlangeStiffener) * CON.PlateOffset * PI / 180))
                        Nbearint += BLP
                    Case 2
                        Nbearint = CON.Beam.bf / (6 * Cos(CInt(CON.HasFlangeStiffener) * CON.PlateOffset * PI / 180))
                        Nbearint += BLP
                End Select
            End If
            Return Nbearint
        End Function
        ''' <summary>
        ''' Sizes the plate by trial. Thickness is found first at width 0.5, then width with that
        ''' thickness, then more width only if the anchor checks failed. Each trial calls
        ''' Check4TensionBasePlateBoltsASD and reads the flags it sets. The chosen values are stored
        ''' in CON.PlateMaterial, a summary is added, and a last check runs with the final sizes.
        ''' </summary>
        Public Sub AutoDesign4TensionBasePlateBoltsASD(ByRef CON As SteelConnection.ConnectionInput, ByVal tmin As Integer, ByVal Fv As Double, ByVal Pu As Double,
                                                    ByVal Mu As Double, ByVal Vu As Double, ByVal Tu As Double, ByVal hgp As Double, ByVal tw As Double, ByVal bft As Double,
                                                    ByVal tf As Double, ByVal phiW As Double, ByVal d As Double, ByVal Ix As Double, ByVal Iy As Double, ByVal bft1 As Double,
                                                    ByVal bft2 As Double, ByVal y1 As Double, ByRef Res As SteelConnection.ConnectionResults)

            Dim tbpt As Double
            Dim j1 As Double
            Dim AsTB As String = ""
            Dim As4TB As String = ""
            Dim As5TB As String = ""
            Dim tBase As String = ""
            ' A tmin outside 1 to 4 leaves the label prefix empty.
            Select Case tmin
                Case 1
                    tBase = "1/4 in = "
                Case 2
                    tBase = "3/8 in = "
                Case 3
                    tBase = "1/2 in = "
                Case 4
                    tBase = "5/8 in = "
            End Select
            j1 = 0.5
            Dim i As Integer
            'Calculation of Base Plate Thickness
            For i = 0 To 7
                ' Trials run 0.6875, 0.875, … up to 2.0 in steps of 0.1875. If none passes, tbpt
                ' stays at 2.0 and the message reads "Required".
                tbpt = 0.6875 + i * 0.1875
                Check4TensionBasePlateBoltsASD(CON, tbpt, tmin, Fv, Pu, Mu, Vu, j1, Tu, tf, tw, bft, tf, phiW, d, Ix, Iy, bft1, bft2, y1, Res)
                If CON.PlateMaterial.OK = True Then
                    As4TB = "Use base plate thickness: " & tBase & "t = " & tbpt & " in, "
                    As4TB &= "<br>"
                    ' Setting i past the upper bound ends the For loop at Next, so tbpt keeps the
                    ' passing value.
                    i = 19
                Else
                    As4TB = "Required base plate thickness: " & tBase & "t = " & tbpt & " in, "
                    As4TB &= "<br>"
                End If
            Next
            'Calculation of Base Plate Width
            For i = 0 To 19
                ' Width trials run from 0.5 to 2.875 in steps of 0.125, with the thickness fixed
                ' by the loop above.
                j1 = 0.5 + 0.125 * i
                Check4TensionBasePlateBoltsASD(CON, tbpt, tmin, Fv, Pu, Mu, Vu, j1, Tu, tf, tw, bft, tf, phiW, d, Ix, Iy, bft1, bft2, y1, Res)
                If CON.PlateMaterial.OK = True Then
                    As5TB = "Use base plate width = " & j1 & " in"
                    As5TB &= "<br>"
                    i = 20
                Else
                    As5TB = "Increase base plate width = " & j1 & " in"
                    As5TB &= "<br>"
                End If
            Next
            'Calculate the pl.min values
            'The dimensions of footing were entered by the user so they are fixed
            Dim plmintb As Double 'in
            ' Example: SecondaryBeam.Fy=50, phiW=0.75 and Fexx=70 give 28.125/140 ≈ 0.2009, which
            ' becomes 1.411 after the division by 0.1424.
            plmintb = 0.75 * CON.SecondaryBeam.Fy * phiW / (2 * Res.WeldStrength.Fexx)
            plmintb = plmintb / 0.1424
            If CON.ThroatThickness < plmintb Then
                ' Multiplying by 0.1424 undoes the division. Then 0.5 is added and Round, which
                ' rounds midpoints to even, gives a whole number that is divided by 0.1424 again.
                ' For the example above, 0.7009 rounds to 1, so ThroatThickness becomes about
                ' 7.022.
                CON.ThroatThickness = Round(plmintb * 0.1424 + 0.5, 0) / 0.1424
                tBase = tBase & "Required base plate length = " & Round(plmintb, 4) & " in, Base plate length is used = " & CON.ThroatThickness & " in"
                tBase &= "<br>"
            End If
            Dim AsBPL As String = ""

            'Check if the selected bolt is OK
            If CON.PlateMaterial.AnchorsOK = False Then
                For i = 0 To 19
                    j1 = j1 + 0.125
                    Check4TensionBasePlateBoltsASD(CON, tbpt, tmin, Fv, Pu, Mu, Vu, j1, Tu, tf, tw, bft, tf, phiW, d, Ix, Iy, bft1, bft2, y1, Res)
                    If CON.PlateMaterial.AnchorsOK = True Then
                        AsBPL = ""
                        i = 20
                    Else
                        AsBPL = "Increase base plate length, stress (Q) more than 0.9F<sub>y, plate</sub><br>"
                    End If
                Next
            End If
            ' The width goes into PlateMaterial.T and the thickness into
            ' PlateMaterial.BoltDiameter, so code that reads those fields gets these sizes.
            CON.PlateMaterial.T = j1
            CON.PlateMaterial.BoltDiameter = tbpt
            AsTB = AsTB & As4TB & As5TB & tBase & AsBPL
            Res.TextWarnings.Add(AsTB)
            ' The rerun comes after the summary, so its messages follow it in TextWarnings, and
            ' the flags and Res figures match the final sizes.
            Check4TensionBasePlateBoltsASD(CON, tbpt, tmin, Fv, Pu, Mu, Vu, j1, Tu, tf, tw, bft, tf, phiW, d, Ix, Iy, bft1, bft2, y1, Res)
            ' Example: bft=8 and j1=1.25 give Nbear=9.25.
            Res.Nbear = bft + j1
        End Sub
    End Class
End Module
