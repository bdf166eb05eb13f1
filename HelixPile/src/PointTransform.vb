''' <summary>
''' Rotates a point in place about a given origin. It shifts the point so the origin sits at zero,
''' rotates about Z, then X, then Y using angles in radians, and shifts the point back.
''' </summary>
Module PointTransform
    Sub rotatePointLORNETIA(ByRef x, ByRef y, ByRef z, originX, originY, originZ, angleX, angleY, angleZ)
        'first translate to origin
        x -= originX
        y -= originY
        z -= originZ
        'rotate around Z
        If angleZ <> 0 Then
            ' Both new coordinates are worked out into temporaries before either is assigned, so
            ' each formula uses the old values. For example, angleZ = π/2 turns (1,0,0) into
            ' (0,1,0).
            Dim x_t As Single = x * Math.Cos(angleZ) - y * Math.Sin(angleZ)
            Dim y_t As Single = x * Math.Sin(angleZ) + y * Math.Cos(angleZ)
            x = x_t
            y = y_t
        End If

        'rotate around X
        If angleX <> 0 Then
            Dim y_t As Single = y * Math.Cos(angleX) - z * Math.Sin(angleX)
            Dim z_t As Single = y * Math.Sin(angleX) + z * Math.Cos(angleX)
            z = z_t
            y = y_t

        End If
        'rotate around Y
        If angleY <> 0 Then
            Dim z_t As Single = z * Math.Cos(angleY) - x * Math.Sin(angleY)
            Dim x_t As Single = z * Math.Sin(angleY) + x * Math.Cos(angleY)

            x = x_t
            z = z_t
        End If

        'translate back 
        x += originX
        y += originY
        z += originZ

    End Sub
End Module
