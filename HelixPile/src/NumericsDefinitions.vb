' Angle constants of the soil spring set-up: an angle in degrees times rad / _180 is in radians; PIO4 is pi over 4.
Public Class NumericsDefinitions
    Public Const rad As Double = Math.PI
    Public Const _180 As Double = 180
    Public Const PIO4 As Double = Math.PI / 4
End Class
