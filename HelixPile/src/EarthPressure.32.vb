' The angle test of a strength-anisotropy band, moved over from the older copy MODsoils.StrengthAnisotropyLayer.
Partial Module EarthPressure

    Partial Public Class AngleBand

        ''' <summary>
        ''' A direction counts when theta, or with IsEnabled also theta + 180, lies in
        ''' [FirstValue, SecondValue] inclusive. The range is taken as not wrapping past 360, so it
        ''' expects FirstValue &lt;= SecondValue.
        ''' </summary>
        Public Function AppliesToAngle(theta As Double) As Boolean
            ' Normalize the angle to be within [0, 360)
            theta = theta Mod 360
            ' VB Mod keeps the sign of the dividend, so -30 Mod 360 is -30 and this step turns it
            ' into 330.
            If theta < 0 Then theta += 360

            ' Check if theta is within the range [FirstValue, SecondValue]
            If theta >= Me.FirstValue AndAlso theta <= Me.SecondValue Then
                Return True
            End If

            ' If IsEnabled is true, check if theta + 180 falls within the range
            If Me.IsEnabled Then
                ' Example: theta = 200 with range 0 to 45 gives 380 Mod 360 = 20, which matches.
                Dim thetaPlus180 As Double = (theta + 180) Mod 360
                If thetaPlus180 >= Me.FirstValue AndAlso thetaPlus180 <= Me.SecondValue Then
                    Return True
                End If
            End If

            ' If neither condition is met, return False
            Return False
        End Function

    End Class

End Module
