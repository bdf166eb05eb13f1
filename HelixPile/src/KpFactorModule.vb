''' <summary>
''' Adjusts a coefficient Kp for wall inclination using eight fitted DM7 Fig. 5 curves of Kp against
''' Phi. Adjust_Kp_InclinedWall can rescale both angles and turns the wall angle into an inclination
''' before passing control to Adjust_Kp_InclinedWall_Base. That method scales the given Kp by the
''' ratio of the curve value interpolated at the inclination to the zero-inclination curve value.
''' The interpolation picks two neighbouring curve indices, and DM7KpInclined_BASE sends each index
''' to its curve function. Each curve sums powers of Phi with coefficients from BinaryResources, so
''' every result depends on those stored values.
''' </summary>
Module KpFactorModule

    Partial Public Class InclinedWallKpCalculator

        ''' <summary>
        ''' Phi and WallAngle are copied into locals before scaling, so the caller's variables stay
        ''' unchanged despite ByRef; with ConvertAngles false both pass through as given.
        ''' </summary>
        Public Function Adjust_Kp_InclinedWall(ByRef Kp As Double, ByRef Phi As Double, ByRef WallAngle As Double, ByRef ConvertAngles As Boolean) As Double
            Dim angle As Double = WallAngle
            Dim phiValue As Double = Phi
            If ConvertAngles Then
                phiValue *= BinaryResources.GetDouble(194)
                angle *= BinaryResources.GetDouble(194)
            End If
            ' The inclination is a stored constant minus the wall angle, which may have been
            ' scaled, so the Base method and the curve lookup never see WallAngle directly.
            Dim inclination As Double = BinaryResources.GetDouble(198) - angle
            Return Adjust_Kp_InclinedWall_Base(Kp, phiValue, inclination)
        End Function

        ''' <summary>
        ''' Returns Kp times the ratio of the inclined-curve value to the zero-inclination curve at
        ''' the same Phi; for Inclination 0 the position is 3 with fraction 0, the ratio is 1 and Kp
        ''' comes back unchanged.
        ''' </summary>
        Public Function Adjust_Kp_InclinedWall_Base(ByRef Kp As Double, ByRef Phi As Double, ByRef Inclination As Double) As Double
            Dim kpVertical As Double = DM7KpInclinedFig5_Zero(Phi)
            Dim kpInclined As Double = Caquot_Kp_InclinedWall_HorizontalSurface(Phi, Inclination)
            Return Kp * kpInclined / kpVertical
        End Function

        ''' <summary>
        ''' Kp of a wall inclined by Inclination degrees behind a horizontal surface, read from the
        ''' DM7 Fig. 5 curves (-30° to +40° in steps of 10°, curve index 0 to 7): linear between the
        ''' two neighbouring curves, the end curve outside that range.
        ''' </summary>
        Public Function Caquot_Kp_InclinedWall_HorizontalSurface(ByRef Phi As Double, ByRef Inclination As Double) As Double
            ' Maps Inclination to a fractional curve index clamped to 0..7; for Inclination 15,
            ' (15+30)/10 gives 4.5, and -50 clamps to 0.
            Dim position As Double = Math.Max(0.0, Math.Min(7.0, (Inclination + 30.0) / 10.0))
            Dim lower As Integer = CInt(Math.Floor(position))
            ' Capping upper at 7 keeps the index inside the Select Case; at position 7
            ' (Inclination 40 or more) lower and upper both equal 7.
            Dim upper As Integer = Math.Min(lower + 1, 7)
            Dim kpLower As Double = DM7KpInclined_BASE(lower, Phi)
            ' Returning early avoids evaluating a second curve when both indices coincide.
            If upper = lower Then Return kpLower
            Dim kpUpper As Double = DM7KpInclined_BASE(upper, Phi)
            ' Linear blend by the fractional part; at position 4.5 the result lies halfway between
            ' curve 4 and curve 5.
            Return kpLower + (kpUpper - kpLower) * (position - lower)
        End Function

        ''' <summary>
        ''' An index outside 0..7 falls through the Select Case and returns 0, but the interpolation
        ''' only ever passes 0..7.
        ''' </summary>
        Private Function DM7KpInclined_BASE(ByRef CurveIndex As Integer, ByRef Phi As Double) As Double
            Dim res As Double
            Select Case CurveIndex
                Case 0
                    res = DM7KpInclinedFig5_Minus30(Phi)
                Case 1
                    res = DM7KpInclinedFig5_Minus20(Phi)
                Case 2
                    res = DM7KpInclinedFig5_Minus10(Phi)
                Case 3
                    res = DM7KpInclinedFig5_Zero(Phi)
                Case 4
                    res = DM7KpInclinedFig5_Plus10(Phi)
                Case 5
                    res = DM7KpInclinedFig5_Plus20(Phi)
                Case 6
                    res = DM7KpInclinedFig5_Plus30(Phi)
                Case 7
                    res = DM7KpInclinedFig5_Plus40(Phi)
            End Select
            Return res
        End Function

        ''' <summary>
        ''' Every curve function shares this form: three power terms using the shared exponents at
        ''' resources 15, 43 and 11, a linear term and a constant, all divided by resource 236; only
        ''' the five coefficient indices differ per curve.
        ''' </summary>
        Public Function DM7KpInclinedFig5_Minus30(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(749) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(750) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(751) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(752) * x + BinaryResources.GetDouble(753)) / BinaryResources.GetDouble(236)
        End Function

        Public Function DM7KpInclinedFig5_Minus20(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(754) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(755) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(756) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(757) * x + BinaryResources.GetDouble(758)) / BinaryResources.GetDouble(236)
        End Function

        Public Function DM7KpInclinedFig5_Minus10(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(759) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(760) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(761) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(762) * x + BinaryResources.GetDouble(763)) / BinaryResources.GetDouble(236)
        End Function

        ''' <summary>
        ''' Also serves as the reference divisor in Adjust_Kp_InclinedWall_Base, so a change here
        ''' shifts every adjusted result.
        ''' </summary>
        Public Function DM7KpInclinedFig5_Zero(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(764) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(765) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(766) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(767) * x + BinaryResources.GetDouble(768)) / BinaryResources.GetDouble(236)
        End Function

        Public Function DM7KpInclinedFig5_Plus10(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(769) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(770) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(771) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(772) * x + BinaryResources.GetDouble(773)) / BinaryResources.GetDouble(236)
        End Function

        Public Function DM7KpInclinedFig5_Plus20(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(774) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(775) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(776) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(777) * x + BinaryResources.GetDouble(778)) / BinaryResources.GetDouble(236)
        End Function

        Public Function DM7KpInclinedFig5_Plus30(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(779) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(780) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(781) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(782) * x + BinaryResources.GetDouble(783)) / BinaryResources.GetDouble(236)
        End Function

        ''' <summary>
        ''' Curve index 7, used for every Inclination of 40 and above because of the clamp.
        ''' </summary>
        Public Function DM7KpInclinedFig5_Plus40(ByRef Phi As Double) As Double
            Dim x As Double = Phi
            Return (BinaryResources.GetDouble(784) * x ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(785) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(786) * x ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(787) * x + BinaryResources.GetDouble(788)) / BinaryResources.GetDouble(236)
        End Function

    End Class

End Module
