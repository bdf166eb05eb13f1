' Computes a seismic passive earth pressure coefficient, either by a Coulomb-type Mononobe-Okabe
' expression or by Lancellotta's formula, and appends a report line to echo. Return_KpEQ converts
' friction to radians, settles pervious or impervious behaviour, picks the wall friction δ and
' calls the chosen formula with radians and horizontal projection both flagged. Both formulas take
' the seismic angle θ from ReturnThetaEQ and cap the surface slope and δ at the friction angle φ.
' When the math yields NaN, each substitutes a fallback value and a message. Any exception from
' the formula call sets EQisVALID False and returns 0.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator

        Public Shared Function Return_KpEQ(ByVal FR As Double, ByRef FRisRAD As Boolean, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double,
                        ByRef GW As Double, ByVal UseWallFrictionB As Boolean, ByRef ax As Double, ByRef ay As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, ByVal BetaWall As Double, ByRef AlphaSurface As Double, ByRef EQisVALID As Boolean, ByRef UseLancellotaB As Boolean,
                        ByRef echo As String, ByRef tempSpace As String, ByRef Winst As MOD_WallResults.WallInstance) As Double

            Dim AssignString, DeltaString As String
            Dim kp_eq As Double
            Dim MyDelta As Double
            Dim IsPervious As Boolean
            ' FR is passed ByVal, so the conversion is local. AlphaSurface and BetaWall are passed
            ' on as given and used as radians below, because IsRad is sent as True.
            If FRisRAD = False Then
                FR = FR * Math.PI / 180.0
            End If
            ' -1 defers to the EC8 permeability check on KxPerm. Any value other than -1, 0 or 1
            ' leaves IsPervious at False.
            Select Case MyPermeabilityCheck
                Case -1
                    IsPervious = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
                Case 1
                    IsPervious = True
                Case 0
                    IsPervious = False
            End Select
            MyDelta = 0.0
            If UseWallFrictionB = True Then
                ' Type 1 takes DFRP as a percent of φ, so 50 with φ = 30° gives 15°. Type 2 takes
                ' DFR in degrees. Other types, or UseWallFrictionB False, keep δ = 0.
                Select Case Winst.DFrictionType
                    Case 0
                        MyDelta = 0.0
                    Case 1
                        MyDelta = Winst.DFRP * FR / 100
                    Case 2
                        MyDelta = Winst.DFR * Math.PI / 180

                End Select
            End If
            Try
                If UseLancellotaB = False Then
                    ' DeltaString is set only by a NaN fallback inside the formula, and it is
                    ' appended to the KpEQ line below.
                    kp_eq = Coulomb_KpEQ(FR, AlphaSurface, BetaWall, MyDelta, True, True, ax, ay, IsSubmerged, MyPermeabilityCheck, KxPerm, GT, GD, GW, MyI, DeltaString)
                Else
                    kp_eq = Lancellota_KpEQ(FR, AlphaSurface, MyDelta, True, True, ax, ay, IsSubmerged, MyPermeabilityCheck, KxPerm, GT, GD, GW, MyI, IsPervious, DeltaString)
                End If
                EQisVALID = True
            Catch ex As Exception
                EQisVALID = False
                kp_eq = 0.0
            End Try

            echo = echo & tempSpace
            If IsPervious = True Then
                echo = echo & "*Layer treated as pervious. "
            Else
                echo = echo & "*Layer treated as impervious. "
            End If

            If UseLancellotaB = False Then
                ' Friction and surface slope are converted back to degrees for the report.
                echo = echo & "Kp Mononobe-Okabe: Friction = " & CStr(Math.Round(FR * 180 / Math.PI, 5)) & "deg, "
            Else
                echo = echo & "Kp Lancellotta: Friction = " & CStr(Math.Round(FR * 180 / Math.PI, 5)) & "deg, "
            End If
            echo = echo & " Alpha surface: " & CStr(Math.Round(AlphaSurface * 180 / Math.PI, 5)) & "deg, "
            echo = echo & " Ax= " & CStr(Math.Round(ax, 5)) & "g, Az= " & CStr(Math.Round(ay, 5)) & " g. "
            If IsSubmerged = True Then
                echo = echo & ", assumed submerged (below water)"
            Else
                echo = echo & ", assumed dry (above water)"
            End If
            If EQisVALID = False Then
                echo = echo & " KpEQ= 1, WARNING: EQUATION IS NOT VALID" & vbCrLf
            Else
                ' The added space separates the fallback message from the printed KpEQ value.
                If DeltaString <> "" Then
                    DeltaString = " " & DeltaString
                End If
                echo = echo & " KpEQ = " & CStr(Math.Round(kp_eq, 4)) & DeltaString & vbCrLf
            End If
            Return kp_eq
        End Function
        Public Shared Function Coulomb_KpEQ(ByRef MyFR As Double, ByRef Asur As Double, ByRef Awall As Double, ByRef DFR As Double, ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double,
                                                        ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempECHO As String) As Double


            Dim tempFR As Double = MyFR
            Dim tempAsur As Double = Asur
            Dim tempD As Double = DFR
            Dim tempTHETA As Double
            Dim tempAW As Double
            Dim tempkh As Double
            Dim tempKPeq As Double
            ' Permeability is worked out again here, from the same switch as in Return_KpEQ.
            Dim IsPervious As Boolean = True
            Select Case MyPermeabilityCheck
                Case -1
                    IsPervious = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
                Case 1
                    IsPervious = True
                Case 0
                    IsPervious = False
            End Select
            Try

                ' If θ cannot be computed, θ = 0 is used and the result falls back to the static
                ' coefficient.
                tempTHETA = ReturnThetaEQ(IsSubmerged, IsPervious, Ax, Ay, GT, GD, GW)
            Catch ex As Exception
                tempTHETA = 0.0
            End Try

            ' tempAW is 90° minus the wall angle, so a wall angle of π/2 makes tempAW zero. The
            ' branch below recomputes it when the wall angle is given in degrees.
            tempAW = 0.5 * Math.PI - Awall
            If IsRad = False Then
                tempAW = Math.PI / 2 - Awall * Math.PI / 180
                tempFR = tempFR * Math.PI / 180.0
                tempAsur = tempAsur * Math.PI / 180.0
                tempD = tempD * Math.PI / 180.0
            End If

            ' Limits the surface slope to the range −φ to φ and δ to at most φ before they enter
            ' the formula.
            If tempAsur < 0 Then
                tempAsur = Math.Max(tempAsur, -tempFR)
            Else
                tempAsur = Math.Min(tempAsur, tempFR)
            End If

            tempD = Math.Min(tempD, tempFR)

            ' As a check, tempAW = θ = δ = 0 with a level surface reduces this to cos²φ/(1−sinφ)²
            ' = (1+sinφ)/(1−sinφ), which is 3 for φ = 30°.
            tempKPeq = (Math.Cos(tempAW + tempFR - tempTHETA) ^ 2) / ((Math.Cos(tempAW) ^ 2) * (Math.Cos(tempTHETA) ^ 2) * Math.Cos(tempD - tempAW + tempTHETA) * (1 - Math.Sqrt(Math.Sin(tempFR + tempD) * Math.Sin(tempFR + tempAsur - tempTHETA) / (Math.Cos(tempD - tempAW + tempTHETA) * Math.Cos(tempAsur - tempAW)))) ^ 2)

            ' A NaN, for example from a negative value under the root, is replaced by 0.01 and an
            ' explanatory message is put in tempECHO.
            If (Double.IsNaN(tempKPeq) = True) Then
                tempKPeq = 0.01
                tempECHO = "* Seismic acceleration or other parameters result in a non-numeric value. Coulomb Kp equation may not be applicable"
            End If
            ' Vertical acceleration scales the coefficient by (1−Ay); Ay = 0.1 keeps 90 percent.
            If Ay <> 0.0 Then
                tempKPeq = tempKPeq * (1 - Ay)
            End If
            ' The horizontal component uses cos(δ − tempAW); with tempAW = 0 and δ = 15° the
            ' factor is about 0.966.
            If GetToHorizontal = True Then
                tempKPeq = tempKPeq * Math.Cos(-tempAW + tempD)
            End If
            Coulomb_KpEQ = tempKPeq
        End Function

        Public Shared Function Lancellota_KpEQ(ByRef MyFR As Double, ByRef Asur As Double, ByRef DFR As Double, ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double,
                                                        ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef IsPervious As Boolean, ByRef tempECHO As String) As Double

            Dim KpResult, tempAW As Double
            Dim tempFR As Double = MyFR
            Dim tempAsur As Double = Asur
            Dim tempD As Double = DFR
            Dim tempTHETA As Double
            Dim tempKPeq As Double
            ' IsPervious comes from the caller; MyPermeabilityCheck and KxPerm are not consulted
            ' in this function.
            Try
                tempTHETA = ReturnThetaEQ(IsSubmerged, IsPervious, Ax, Ay, GT, GD, GW)
            Catch ex As Exception
                tempTHETA = 0.0
            End Try

            If IsRad = False Then
                tempFR = tempFR * Math.PI / 180.0
                tempAsur = tempAsur * Math.PI / 180.0
                tempD = tempD * Math.PI / 180.0
            End If

            If tempAsur < 0 Then
                tempAsur = Math.Max(tempAsur, -tempFR)
            Else
                tempAsur = Math.Min(tempAsur, tempFR)
            End If

            tempD = Math.Min(tempD, tempFR)

            ' The exponent is (asin(sinδ/sinφ) + asin(sin(α−θ)/sinφ) + δ + α + θ)·tanφ, because δ
            ' + (α−θ) + 2θ collapses to δ + α + θ. With δ = α = θ = 0 the factor is 1.
            tempKPeq = Math.Exp(((Math.Asin(Math.Sin(tempD) / Math.Sin(tempFR))) + (Math.Asin(Math.Sin(tempAsur - tempTHETA) / Math.Sin(tempFR))) + (tempD + (tempAsur - tempTHETA) + (2 * tempTHETA))) * Math.Tan(tempFR))
            ' An asin argument beyond ±1 gives NaN; only this exponential factor is then replaced
            ' by 1.
            If (Double.IsNaN(tempKPeq) = True) Then
                tempKPeq = 1
            End If
            ' With δ = α = θ = 0 this gives (1+sinφ)/(1−sinφ), which is 3 for φ = 30°, the same
            ' check value as Coulomb_KpEQ.
            KpResult = Math.Cos(tempD) * (Math.Cos(tempD) + Math.Sqrt(Math.Sin(tempFR) ^ 2 - Math.Sin(tempD) ^ 2)) / (Math.Cos(tempAsur - tempTHETA) - Math.Sqrt(Math.Sin(tempFR) ^ 2 - Math.Sin(tempAsur - tempTHETA) ^ 2)) * tempKPeq
            If (Double.IsNaN(KpResult) = True) Then
                KpResult = 0.01
                tempECHO = "* Seismic acceleration or other parameters result in a non-numeric value. Lancellota Kp equation may not be applicable"
            End If

            ' Scales by the resultant of the accelerations, √((1−Ay)² + Ax²); Ax = 0.2 with Ay = 0
            ' gives about 1.0198.
            KpResult = KpResult * Math.Sqrt((1 - Ay) ^ 2 + Ax ^ 2)
            KpResult = KpResult * Math.Cos(tempAsur - tempTHETA)

            ' tempAW is never assigned in this function and stays 0, so this factor is 1/cos δ.
            If GetToHorizontal = False Then
                KpResult = KpResult * (1 / Math.Cos(-tempAW + tempD))
            End If
            Lancellota_KpEQ = KpResult
        End Function
        ''' <summary>
        ''' Returns θ in radians as the arctangent of Kh/(1−Kv). Below water, that ratio is scaled
        ''' by a unit-weight ratio. For example, Kh = 0.2 and Kv = 0 give 11.31° dry; with γt = 20
        ''' and γw = 10 the impervious ratio is 0.4, giving 21.80°; with γd = 16 the pervious ratio
        ''' is 0.32, giving 17.74°.
        ''' </summary>
        Public Shared Function ReturnThetaEQ(ByVal IsBelowWaterB As Boolean, ByRef IsPervious As Boolean, ByRef Kh As Double, ByRef Kv As Double, ByRef gammaTotal As Double,
                                    ByRef gammaDry As Double, ByRef gammaW As Double) As Double
            Dim Theta As Double
            If IsBelowWaterB = False Then
                ' Kv = 1 divides by zero and gives infinity in Double arithmetic, which Atan turns
                ' into π/2 rather than throwing.
                Theta = Kh / (1 - Kv)   'dry
            Else
                If IsPervious = False Then
                    Theta = gammaTotal / (gammaTotal - gammaW) * (Kh / (1 - Kv))   'submerged, impervious soils
                Else
                    Theta = gammaDry / (gammaTotal - gammaW) * (Kh / (1 - Kv))   'submerged, pervious soils
                End If
            End If
            ReturnThetaEQ = Math.Atan(Theta)    'atan
        End Function
    End Class
End Module
