Partial Module SteelDesignChecks
    ''' <summary>
    ''' Clase de EVVATEC
    ''' </summary>
    ''' <remarks>No modificar</remarks>
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Metodo de ASD
        ''' </summary>
        Public Function Fa_Tens_ASD(ByRef acero As SteelBeamXml.SteelBeamSection, ByRef Perno As SteelBeamXml.BeamCheckData, ByRef Armadura As SteelCodes.SteelCode)
            Return BinaryResources.GetDouble(111) * acero.Fy
        End Function

        ''' <summary>
        ''' Check para elementos a tension
        ''' </summary>
        ''' <remarks>modificar por los especialistas</remarks>
        Public Function Check_SteelBeam_ASD(ByRef acero As SteelBeamXml.SteelBeamSection, ByRef Perno As SteelBeamXml.BeamCheckData, ByRef Armadura As SteelCodes.SteelCode, ByRef CM As String, T As Double, Mx As Double, My As Double, ByRef Report As List(Of String), ByRef PR As Double) As Double
            ' Axial stress keeps the sign of T, and later tests use that sign to pick a branch.
            ' For example, T=30 and A=10 give Fa=3, reported as "Fa=30/10=3". With Double
            ' division, a zero area gives infinity or NaN instead of throwing.
            Dim Fa As Double = T / acero.A
            Dim txt As String = "Fa=" & Math.Round(T, 3) & "/" & Math.Round(acero.A, 2) & "=" & Math.Round(Fa, 2) & TextDecoder.Decode("", 60226)
            Dim Ratio As Double = 0
            Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
            ' The bending stress is the absolute moment scaled by resource value 95 over the
            ' section modulus, so fbx and fby are never negative whatever the moment sign. The
            ' report line shows the unscaled moment.
            Dim fbx As Double = Math.Abs(Mx * BinaryResources.GetDouble(95) / acero.Sxx)
            txt = "Fbx=" & Math.Round(Mx, 2) & "/" & Math.Round(acero.Sxx, 2) & "=" & Math.Round(fbx, 2) & TextDecoder.Decode("", 60226)
            Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
            Dim fby As Double = Math.Abs(My * BinaryResources.GetDouble(95) / acero.Syy)
            txt = "Fby=" & Math.Round(My, 2) & "/" & Math.Round(acero.Syy, 2) & "=" & Math.Round(fby, 2) & TextDecoder.Decode("", 60226)
            Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))

            ' PR is an output that starts as the slenderness ratio from the check data. It is
            ' overwritten only inside the branches below, and only when their remaining-capacity
            ' test holds; otherwise the caller gets the slenderness ratio back.
            PR = Perno.SlendernessRatio

            ' The interaction cases run only when T is at least resource value 8. The separate
            ' test on Fa near the end can still replace the Ratio and CM they set.
            If (T >= BinaryResources.GetDouble(8)) Then
                ' PR1 is the axial stress over ShearDemand. It is the axial utilization that
                ' chooses among the three cases below.
                Dim PR1 As Double = Fa / Perno.ShearDemand
                txt = "f1=" & Math.Round(PR1, 3)

                ' This is the middle case: PR1 between resource values 286 and 9, both inclusive.
                ' And evaluates both comparisons.
                If ((PR1 >= BinaryResources.GetDouble(286)) = True And (PR1 <= BinaryResources.GetDouble(9)) = True) Then
                    ' Fex is coefficient 933 times E, divided by coefficient 113 times the x
                    ' slenderness raised to power 11. The x slenderness is Kx times Lx, scaled by
                    ' 95, over rX.
                    Dim Fex As Double = BinaryResources.GetDouble(933) * acero.E / (BinaryResources.GetDouble(113) * (Perno.Kx * Perno.Lx * BinaryResources.GetDouble(95) / acero.rX) ^ BinaryResources.GetDouble(11))
                    ' The x bending term is amplified by dividing by (value 9 minus Fa/Fex). As
                    ' Fa/Fex approaches value 9, the denominator shrinks and the term grows
                    ' without bound.
                    Dim PR2x As Double = Perno.FlexuralCapacity * fbx / ((BinaryResources.GetDouble(9) - (Fa) / Fex) * Perno.MomentDemand)
                    txt = "f2x=" & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63237) & Math.Round(Fex, 2) & TextDecoder.Decode("", 59871)
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                    Dim Fey As Double = BinaryResources.GetDouble(933) * acero.E / (BinaryResources.GetDouble(113) * (Perno.Ky * Perno.Ly * BinaryResources.GetDouble(95) / acero.rY) ^ BinaryResources.GetDouble(11))
                    ' The y term mirrors the x term but uses ShearCapacity and AxialDemand in
                    ' place of FlexuralCapacity and MomentDemand.
                    Dim PR3y As Double = Perno.ShearCapacity * fby / ((BinaryResources.GetDouble(9) - (Fa) / Fey) * Perno.AxialDemand)
                    txt = "f2y=" & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59840) & Math.Round(Fey, 2) & TextDecoder.Decode("", 59871)
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                    ' CM is a ByRef label that tells the caller which case set the Ratio.
                    Ratio = PR1 + PR2x + PR3y
                    CM = "INTERACION PURA"
                    txt = "PR=F1+F2x+F3y"
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                    txt = "PR=" & Math.Round(Ratio, 3)
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))

                    ' pr4 is a second, unamplified interaction. It uses the value-111 allowable
                    ' for axial stress and the plain bending stresses, and the larger of pr4 and
                    ' the amplified sum becomes the Ratio.
                    Dim pr4 As Double = (Fa / (BinaryResources.GetDouble(111) * acero.Fy)) + (fbx / Perno.MomentDemand) + (fby / Perno.AxialDemand)
                    txt = TextDecoder.Decode("", 61627)
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                    txt = "F4=" & Math.Round(pr4, 3)
                    Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))

                    If (pr4 > Ratio) Then
                        Ratio = pr4

                        txt = "PR=F4=" & Math.Round(Ratio, 3)
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                        CM = "DOMINA FLEXION"

                        ' When pr4 governs, PR is the share left after the axial and y terms,
                        ' turned back into moment units by Sxx over value 95. This undoes the
                        ' scaling used to build fbx.
                        If (Fa / (BinaryResources.GetDouble(111) * acero.Fy) + fby / Perno.AxialDemand < BinaryResources.GetDouble(9)) Then
                            PR = (BinaryResources.GetDouble(9) - Fa / (BinaryResources.GetDouble(111) * acero.Fy) - fby / Perno.AxialDemand) * acero.Sxx / BinaryResources.GetDouble(95)
                        End If

                    Else
                        ' When the amplified sum governs, PR inverts the x term. It is the x
                        ' moment that would make PR2x exactly fill what remains after PR1 and
                        ' PR3y.
                        If (PR1 + PR3y < BinaryResources.GetDouble(9)) Then
                            PR = (BinaryResources.GetDouble(9) - PR1 - PR3y) * ((BinaryResources.GetDouble(9) - Fa / Fex) * Perno.MomentDemand) * acero.Sxx / Perno.FlexuralCapacity / BinaryResources.GetDouble(95)
                        End If
                    End If

                Else
                    ' Below the lower bound, the same amplified sum is used without the pr4
                    ' comparison, and CM gets a different label.
                    If (PR1 < BinaryResources.GetDouble(286)) Then
                        txt = "F1<286"
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                        Dim Fex As Double = BinaryResources.GetDouble(933) * acero.E / (BinaryResources.GetDouble(113) * (Perno.Kx * Perno.Lx * BinaryResources.GetDouble(95) / acero.rX) ^ BinaryResources.GetDouble(11))
                        Dim PR2x As Double = Perno.FlexuralCapacity * fbx / ((BinaryResources.GetDouble(9) - (Fa) / Fex) * Perno.MomentDemand)
                        txt = "f2x=" & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63237) & Math.Round(Fex, 2) & TextDecoder.Decode("", 59871)
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                        Dim Fey As Double = BinaryResources.GetDouble(933) * acero.E / (BinaryResources.GetDouble(113) * (Perno.Ky * Perno.Ly * BinaryResources.GetDouble(95) / acero.rY) ^ BinaryResources.GetDouble(11))
                        Dim PR3y As Double = Perno.ShearCapacity * fby / ((BinaryResources.GetDouble(9) - (Fa) / Fey) * Perno.AxialDemand)
                        txt = "f2y=" & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59840) & Math.Round(Fey, 2) & TextDecoder.Decode("", 59871)
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                        Ratio = PR1 + PR2x + PR3y
                        CM = "PERNO CONTROLA"
                        txt = "PR=" & Math.Round(Ratio, 3)
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))

                        If (PR1 + PR3y < BinaryResources.GetDouble(9)) Then
                            PR = (BinaryResources.GetDouble(9) - PR1 - PR3y) * ((BinaryResources.GetDouble(9) - Fa / Fex) * Perno.MomentDemand) * acero.Sxx / Perno.FlexuralCapacity / BinaryResources.GetDouble(95)
                        End If

                    Else
                        ' This branch is reached when PR1 is above value 9, or when PR1 is NaN,
                        ' for example zero Fa over zero ShearDemand, since both range tests are
                        ' then false. The terms are added linearly, with no amplification.
                        Ratio = PR1 + fbx / Perno.MomentDemand + fby / Perno.MomentDemand
                        CM = "ACERO CONTROLA"
                        txt = CM & Math.Round(Ratio, 3)
                        Report.Add(TextDecoder.Decode("", 61530) & txt & TextDecoder.Decode("", 58634))
                        ' PR here is the remaining share times Sxx over value 95, with no
                        ' amplification factor.
                        If (PR1 + fby / Perno.MomentDemand < BinaryResources.GetDouble(9)) Then
                            PR = (BinaryResources.GetDouble(9) - PR1 - fby / Perno.MomentDemand) * acero.Sxx / BinaryResources.GetDouble(95)
                        End If
                    End If

                End If
            End If

            ' This is a separate test, not an Else. When Fa is below value 8, it replaces any
            ' Ratio set above, using the magnitude of Fa, and relabels CM; PR keeps whatever value
            ' it already has.
            If (Fa < BinaryResources.GetDouble(8)) Then
                Ratio = Math.Abs(Fa) / Perno.ShearDemand + fbx / Perno.MomentDemand + fby / Perno.MomentDemand
                CM = "ACERO CONTROLA"
            End If

            ' The caller reads the returned Ratio together with the ByRef CM, PR and Report. Ratio
            ' stays 0 if no block assigned it.
            Return Ratio
        End Function

        ''' <summary>
        ''' Chequear steel beam considerando KlR
        ''' </summary>
        Public Function Check_KLR(ByRef perfil As SteelBeamXml.SteelBeamSection, ByRef frame As BeamLoadFunctions.BeamLoad, ByRef Perno As SteelBeamXml.BeamCheckData) As String
            ' The result is a string of semicolon-terminated warnings; an empty string means no
            ' limit was exceeded.
            Dim sr, sr2 As Double
            Dim warning As String = ""
            ' Double division by a zero rX or rY gives infinity rather than an exception, so that
            ' case reaches the limit tests below. The catch only sees exceptions raised while
            ' reading the members.
            Try
                sr = Perno.Kx * Perno.Lx * BinaryResources.GetDouble(95) / perfil.rX
                sr2 = Perno.Ky * Perno.Ly * BinaryResources.GetDouble(95) / perfil.rY
            Catch ex As Exception
                sr = BinaryResources.GetDouble(8)
                sr2 = BinaryResources.GetDouble(8)
                warning += "r=0 en el acero seleccionado;"
            End Try

            ' The sign of the axial force chooses the limit: value 137 when it is at least value
            ' 8, and value 443 otherwise. Each axis is tested on its own, so both warnings can be
            ' appended.
            If frame.AxialForce >= BinaryResources.GetDouble(8) Then
                If sr > BinaryResources.GetDouble(137) Then
                    warning += "KL/r=" & Math.Round(sr, 1) & ">137;"
                End If

                If sr2 > BinaryResources.GetDouble(137) Then
                    warning += "K'L'/r=" & Math.Round(sr2, 1) & ">137;"
                End If
            Else
                If sr > BinaryResources.GetDouble(443) Then
                    warning += "KL/r=" & Math.Round(sr, 1) & ">443;"
                End If

                If sr2 > BinaryResources.GetDouble(443) Then
                    warning += "K'L'/r=" & Math.Round(sr2, 1) & ">443;"
                End If
            End If

            Return warning
        End Function

    End Class
End Module
