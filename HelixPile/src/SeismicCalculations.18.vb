Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Computes the seismic active coefficient by delegating to Mononobe_Kae and appends a text
        ''' trace of inputs and outcome to report, which is only ever extended. phi is taken ByVal,
        ''' so the conversion below never reaches the caller. success is set by Mononobe_Kae or by
        ''' the exception handler, and the return value is Mononobe_Kae's result, or resource value
        ''' 9 when it throws.
        ''' </summary>
        Public Shared Function Return_KaEQ(ByVal phi As Double, ByRef inRadians As Boolean, ByRef permeability As Double, ByRef gammaSat As Double, ByRef gammaDry As Double, ByRef gammaWater As Double, ByVal useWallFriction As Boolean, ByRef kh As Double, ByRef kv As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef belowWater As Boolean, ByRef perviousMode As Integer, ByVal wallAngle As Double, ByRef beta As Double, ByRef success As Boolean, ByRef report As String, ByRef header As String, ByRef extraOption As Boolean, ByRef formula As FormulaFormatting.FractionBuilder, ByRef wall As WallAnalysis.RetainingWall, ByRef stage As StageListHelpers.StageSettings) As Double
            Dim result As Double
            If Not inRadians Then
                ' When phi is not flagged as radians it is scaled by the ratio of resource values
                ' 10 and 90. The report lines below apply the inverse ratio, so phi is echoed in
                ' the caller's unit.
                phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End If
            Dim pervious As Boolean
            ' perviousMode -1 lets SoilIsDynamicallyPerviousEC8 decide from the permeability,
            ' while 1 and 0 force the answer. Any other value leaves pervious at its default
            ' False.
            Select Case perviousMode
                Case -1
                    pervious = SoilIsDynamicallyPerviousEC8(permeability, projectInfo)
                Case 1
                    pervious = True
                Case 0
                    pervious = False
            End Select

            ' Without wall friction deltaRad keeps resource value 8. With it, the stage derives
            ' the active friction angle from the already converted phi, so the conversion must run
            ' first.
            Dim deltaRad As Double = BinaryResources.GetDouble(8)
            If useWallFriction Then
                deltaRad = stage.Return_ActiveWallFrictionDeltaRAD(phi)
            End If

            ' The header and the echoed inputs are written before the calculation, so the trace
            ' shows them even when Mononobe_Kae fails.
            report &= header
            If pervious Then
                report &= TextDecoder.Decode("", 57637)
            Else
                report &= TextDecoder.Decode("", 57363)
            End If
            report &= TextDecoder.Decode("", 59287) & Math.Round(phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 5) & TextDecoder.Decode("", 58058)

            ' beta is never converted on entry, so it reaches Mononobe_Kae exactly as received.
            ' Only the report applies the inverse ratio to it.
            report &= TextDecoder.Decode("", 58579) & Math.Round(beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 5) & TextDecoder.Decode("", 58058)

            report &= TextDecoder.Decode("", 60266) & Math.Round(kh, 5) & TextDecoder.Decode("", 57869) & Math.Round(kv, 5) & TextDecoder.Decode("", 63116)

            If belowWater Then
                report &= TextDecoder.Decode("", 63340)
            Else
                report &= TextDecoder.Decode("", 62221)
            End If
            Try
                ' An exception is caught so that a failed evaluation still returns a number and
                ' the report still gets its closing line. Otherwise success comes from
                ' Mononobe_Kae through its ByRef parameter.
                result = Mononobe_Kae(kh, kv, pervious, belowWater, gammaSat, gammaDry, gammaWater, wallAngle, phi, deltaRad, beta, True, True, success, extraOption, formula)
            Catch ex As Exception
                success = False
                result = BinaryResources.GetDouble(9)
            End Try

            ' A False success, whether from Mononobe_Kae or from the handler, appends failure text
            ' instead of the coefficient rounded to four places.
            If Not success Then
                report &= TextDecoder.Decode("", 61614)
            Else
                report &= TextDecoder.Decode("", 57794) & Math.Round(result, 4) & TextDecoder.Decode("", 57767)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Computes the seismic passive coefficient with Coulomb_KpEQ or Lancellota_KpEQ, chosen by
        ''' useLancellotta, and appends a trace to report. Unlike Return_KaEQ, the calculation runs
        ''' before the header is written. success here depends only on whether an exception is
        ''' raised, and a failure returns resource value 8 rather than 9.
        ''' </summary>
        Public Shared Function Return_KpEQ(ByVal phi As Double, ByRef inRadians As Boolean, ByRef permeability As Double, ByRef gammaSat As Double, ByRef gammaDry As Double, ByRef gammaWater As Double, ByVal useWallFriction As Boolean, ByRef kh As Double, ByRef kv As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef belowWater As Boolean, ByRef perviousMode As Integer, ByVal wallAngle As Double, ByRef beta As Double, ByRef success As Boolean, ByRef useLancellotta As Boolean, ByRef report As String, ByRef header As String, ByRef wall As WallAnalysis.RetainingWall) As Double
            Dim result As Double
            Dim pervious As Boolean
            Dim note As String
            If Not inRadians Then
                phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End If

            Select Case perviousMode
                Case -1
                    pervious = SoilIsDynamicallyPerviousEC8(permeability, projectInfo)

                Case 1
                    pervious = True

                Case 0
                    pervious = False

            End Select

            ' Wall friction comes from the wall's own friction type, not from stage settings.
            ' PercentOfPhi takes DFRP times the converted phi over resource value 88. UserDefined
            ' scales DFR by the same ratio used for phi. None, or any type not listed, keeps
            ' resource value 8.
            Dim deltaRad As Double = BinaryResources.GetDouble(8)

            If useWallFriction Then
                Select Case wall.DFrictionType
                    Case WallAnalysis.DFrictionTypes.None
                        deltaRad = BinaryResources.GetDouble(8)

                    Case WallAnalysis.DFrictionTypes.PercentOfPhi
                        deltaRad = wall.DFRP * phi / BinaryResources.GetDouble(88)

                    Case WallAnalysis.DFrictionTypes.UserDefined
                        deltaRad = wall.DFR * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

                End Select
            End If

            Try
                If Not useLancellotta Then
                    ' Both routines get True for inRadians, because phi was converted above.
                    ' Coulomb_KpEQ resolves perviousness again from perviousMode, whereas
                    ' Lancellota_KpEQ uses the pervious flag computed here. Either routine may
                    ' fill note when its formula yields NaN.
                    result = Coulomb_KpEQ(phi, beta, wallAngle, deltaRad, True, True, kh, kv, belowWater, perviousMode, permeability, gammaSat, gammaDry, gammaWater, projectInfo, note)
                Else
                    result = Lancellota_KpEQ(phi, beta, deltaRad, True, True, kh, kv, belowWater, perviousMode, permeability, gammaSat, gammaDry, gammaWater, projectInfo, pervious, note)
                End If
                success = True
            Catch ex As Exception
                success = False
                result = BinaryResources.GetDouble(8)
            End Try

            ' The trace is written after the calculation so the result line can carry the
            ' routine's note. The label before phi differs between the two methods.
            report &= header
            If pervious Then
                report &= TextDecoder.Decode("", 61612)
            Else
                report &= TextDecoder.Decode("", 62224)
            End If

            If Not useLancellotta Then
                report &= TextDecoder.Decode("", 62500) & Math.Round(phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 5) & TextDecoder.Decode("", 63156)

            Else
                report &= TextDecoder.Decode("", 60041) & Math.Round(phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 5) & TextDecoder.Decode("", 63156)

            End If

            report &= TextDecoder.Decode("", 58285) & Math.Round(beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 5) & TextDecoder.Decode("", 63156)

            report &= TextDecoder.Decode("", 58969) & Math.Round(kh, 5) & TextDecoder.Decode("", 62915) & Math.Round(kv, 5) & TextDecoder.Decode("", 60859)

            If belowWater Then
                report &= TextDecoder.Decode("", 59786)
            Else
                report &= TextDecoder.Decode("", 60025)
            End If

            If Not success Then
                report &= TextDecoder.Decode("", 61223)
            Else
                ' A non-empty note gets a decoded prefix and is placed right after the rounded
                ' coefficient.
                If note <> "" Then note = TextDecoder.Decode("", 60050) & note

                report &= TextDecoder.Decode("", 58135) & Math.Round(result, 4) & note & TextDecoder.Decode("", 60373)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Evaluates a closed-form passive coefficient, using the angle theta from ReturnThetaEQ.
        ''' beta and delta are clamped against phi before the formula. A NaN result is replaced by
        ''' resource value 241 and explained in note. The value is then scaled by resource value 9
        ''' minus kv when kv is nonzero, and projected by cos(delta - wallRad) when the horizontal
        ''' component is asked for.
        ''' </summary>
        Public Shared Function Coulomb_KpEQ(ByRef phi As Double, ByRef beta As Double, ByRef wallAngle As Double, ByRef delta As Double, ByRef inRadians As Boolean, ByRef horizontalComponent As Boolean, ByRef kh As Double, ByRef kv As Double, ByRef belowWater As Boolean, ByRef perviousMode As Integer, ByRef permeability As Double, ByRef gammaSat As Double, ByRef gammaDry As Double, ByRef gammaWater As Double, ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef note As String) As Double
            Dim result As Double
            Dim wallRad As Double
            Dim phiRad As Double = phi
            Dim betaRad As Double = beta
            Dim deltaRad As Double = delta
            Dim thetaRad As Double

            ' pervious starts True, so an unrecognized perviousMode counts as pervious here. In
            ' the two callers above the same case counts as impervious.
            Dim pervious As Boolean = True
            Select Case perviousMode
                Case -1
                    pervious = SoilIsDynamicallyPerviousEC8(permeability, projectInfo)
                Case 1
                    pervious = True
                Case 0
                    pervious = False
            End Select

            Try
                ' Any exception from ReturnThetaEQ drops theta to resource value 8, so the formula
                ' still runs.
                thetaRad = ReturnThetaEQ(belowWater, pervious, kh, kv, gammaSat, gammaDry, gammaWater)
            Catch ex As Exception
                thetaRad = BinaryResources.GetDouble(8)
            End Try

            ' wallRad is resource value 12 minus the wall angle. When inputs are not radians the
            ' wall angle is scaled by the phi ratio, while phi, beta and delta are scaled by
            ' resource value 242 instead.
            wallRad = BinaryResources.GetDouble(12) - wallAngle

            If Not inRadians Then
                wallRad = BinaryResources.GetDouble(12) - wallAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                phiRad *= BinaryResources.GetDouble(242)
                betaRad *= BinaryResources.GetDouble(242)
                deltaRad *= BinaryResources.GetDouble(242)
            End If
            ' beta is clamped to the range -phi to phi, and delta is capped at phi. For example,
            ' with phi 0.5 a beta of -0.7 becomes -0.5, a beta of 0.7 becomes 0.5, and a delta of
            ' 0.6 becomes 0.5.
            If betaRad < BinaryResources.GetDouble(8) Then
                betaRad = Math.Max(betaRad, -phiRad)
            Else
                betaRad = Math.Min(betaRad, phiRad)
            End If
            deltaRad = Math.Min(deltaRad, phiRad)

            ' The numerator is cos(wallRad + phi - theta) raised to resource value 11. The
            ' denominator multiplies powers of cos(wallRad) and cos(theta), cos(delta - wallRad +
            ' theta), and a power of resource value 9 minus a square root. That root covers
            ' sin(phi + delta)·sin(phi + beta - theta) over cos(delta - wallRad + theta)·cos(beta
            ' - wallRad).
            result = Math.Cos(wallRad + phiRad - thetaRad) ^ BinaryResources.GetDouble(11) / (Math.Cos(wallRad) ^ BinaryResources.GetDouble(11) * Math.Cos(thetaRad) ^ BinaryResources.GetDouble(11) * Math.Cos(deltaRad - wallRad + thetaRad) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(phiRad + deltaRad) * Math.Sin(phiRad + betaRad - thetaRad) / (Math.Cos(deltaRad - wallRad + thetaRad) * Math.Cos(betaRad - wallRad)))) ^ BinaryResources.GetDouble(11))

            ' A negative value under Math.Sqrt gives NaN, not an exception, so this check is the
            ' only guard. It substitutes resource value 241 and records a note for the report.
            If Double.IsNaN(result) Then
                result = BinaryResources.GetDouble(241)
                note = TextDecoder.Decode("", 58640)
            End If

            If kv <> BinaryResources.GetDouble(8) Then result *= (BinaryResources.GetDouble(9) - kv)

            If horizontalComponent Then result *= Math.Cos(-wallRad + deltaRad)

            Return result
        End Function

        ''' <summary>
        ''' Computes the passive coefficient from a ratio of cosines and square roots times an
        ''' exponential factor. It uses the pervious flag supplied by the caller instead of
        ''' resolving it. Clamping and the NaN fallback mirror Coulomb_KpEQ. Here the seismic terms
        ''' enter as a factor built from kh and kv, then cos(beta - theta).
        ''' </summary>
        Public Shared Function Lancellota_KpEQ(ByRef phi As Double, ByRef beta As Double, ByRef delta As Double, ByRef inRadians As Boolean, ByRef horizontalComponent As Boolean, ByRef kh As Double, ByRef kv As Double, ByRef belowWater As Boolean, ByRef perviousMode As Integer, ByRef permeability As Double, ByRef gammaSat As Double, ByRef gammaDry As Double, ByRef gammaWater As Double, ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef pervious As Boolean, ByRef note As String) As Double
            Dim result As Double
            Dim wallRad As Double
            Dim phiRad As Double = phi
            Dim betaRad As Double = beta
            Dim deltaRad As Double = delta
            Dim thetaRad As Double
            Dim expFactor As Double

            Try
                thetaRad = ReturnThetaEQ(belowWater, pervious, kh, kv, gammaSat, gammaDry, gammaWater)
            Catch ex As Exception
                thetaRad = BinaryResources.GetDouble(8)
            End Try

            If Not inRadians Then
                phiRad *= BinaryResources.GetDouble(242)
                betaRad *= BinaryResources.GetDouble(242)
                deltaRad *= BinaryResources.GetDouble(242)
            End If
            If betaRad < BinaryResources.GetDouble(8) Then
                betaRad = Math.Max(betaRad, -phiRad)
            Else
                betaRad = Math.Min(betaRad, phiRad)
            End If
            deltaRad = Math.Min(deltaRad, phiRad)

            ' The exponent sums two arcsines, each dividing a sine by sin(phi), plus delta, beta -
            ' theta and resource value 11 times theta, all multiplied by tan(phi). Capping delta
            ' keeps the first ratio in range for positive angles. beta - theta is not clamped, so
            ' the second ratio can exceed 1, and Asin then gives NaN.
            expFactor = Math.Exp((Math.Asin(Math.Sin(deltaRad) / Math.Sin(phiRad)) + Math.Asin(Math.Sin(betaRad - thetaRad) / Math.Sin(phiRad)) + (deltaRad + (betaRad - thetaRad) + BinaryResources.GetDouble(11) * thetaRad)) * Math.Tan(phiRad))

            ' A NaN factor falls back to resource value 9, so only the main ratio below can
            ' trigger the note.
            If Double.IsNaN(expFactor) Then expFactor = BinaryResources.GetDouble(9)

            ' The numerator is cos(delta)·(cos(delta) + root of sin phi and sin delta, each raised
            ' to resource value 11, differenced). The denominator is cos(beta - theta) minus the
            ' matching root with beta - theta. Both roots need |sin| of the second angle not above
            ' sin(phi).
            result = Math.Cos(deltaRad) * (Math.Cos(deltaRad) + Math.Sqrt((Math.Sin(phiRad) ^ BinaryResources.GetDouble(11)) - Math.Sin(deltaRad) ^ BinaryResources.GetDouble(11))) / (Math.Cos(betaRad - thetaRad) - Math.Sqrt((Math.Sin(phiRad) ^ BinaryResources.GetDouble(11)) - Math.Sin(betaRad - thetaRad) ^ BinaryResources.GetDouble(11))) * expFactor

            If Double.IsNaN(result) Then
                result = BinaryResources.GetDouble(241)
                note = TextDecoder.Decode("", 62858)
            End If

            ' The coefficient is scaled by the square root of (resource value 9 - kv) and kh, each
            ' raised to resource value 11 and summed, and then by cos(beta - theta).
            result *= Math.Sqrt((BinaryResources.GetDouble(9) - kv) ^ BinaryResources.GetDouble(11) + kh ^ BinaryResources.GetDouble(11))

            result *= Math.Cos(betaRad - thetaRad)

            ' The horizontal component is the default output. The other case divides it back out
            ' by a cosine involving delta.
            If Not horizontalComponent Then
                result *= BinaryResources.GetDouble(9) / Math.Cos(-wallRad + deltaRad)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns theta as the arctangent of kh over (resource value 9 - kv). Below water that
        ''' ratio is multiplied by gammaSat (impervious) or gammaDry (pervious), divided by gammaSat
        ''' - gammaWater. Above water the unit weights and pervious are ignored. Equal gammaSat and
        ''' gammaWater give an infinite or NaN ratio instead of an exception, so callers' handlers
        ''' do not catch it.
        ''' </summary>
        Public Shared Function ReturnThetaEQ(ByVal belowWater As Boolean, ByRef pervious As Boolean, ByRef kh As Double, ByRef kv As Double, ByRef gammaSat As Double, ByRef gammaDry As Double, ByRef gammaWater As Double) As Double
            Dim tanTheta As Double
            If Not belowWater Then
                tanTheta = kh / (BinaryResources.GetDouble(9) - kv)
            Else
                If Not pervious Then
                    tanTheta = (gammaSat / (gammaSat - gammaWater) * (kh / (BinaryResources.GetDouble(9) - kv)))
                Else
                    tanTheta = (gammaDry / (gammaSat - gammaWater) * (kh / (BinaryResources.GetDouble(9) - kv)))
                End If
            End If
            Return Math.Atan(tanTheta)
        End Function
    End Class

End Module
