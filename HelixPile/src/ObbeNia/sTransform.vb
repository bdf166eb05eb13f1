' Holds translation offsets, a rotation value and scale factors for three axes. Setting the
' uniform scale property writes all three per-axis scales, but setting one axis afterwards leaves
' scale unchanged, so scale then no longer matches the axes.
Namespace ObbeNia
Class sTransform

    Private _scale As Double
    Private _dx As Double
    Private _dy As Double
    Private _dz As Double
    Private _rot As Double
    Public Property dx As Double
        Get
            Return _dx
        End Get
        Set(value As Double)
            _dx = value
        End Set
    End Property
    Public Property dy As Double
        Get
            Return _dy
        End Get
        Set(value As Double)
            _dy = value
        End Set
    End Property
    Public Property dz As Double
        Get
            Return _dz
        End Get
        Set(value As Double)
            _dz = value
        End Set
    End Property
    Public Property rot As Double
        Get
            Return _rot
        End Get
        Set(value As Double)
            _rot = value
        End Set
    End Property
    Public Property scale As Double
        Get
            Return _scale
        End Get
        Set(value As Double)
            _scale = value
            ' The per-axis scales are written through their properties, overwriting any earlier
            ' non-uniform values.
            scaleX = value
            scaleY = value
            scaleZ = value
        End Set
    End Property
    Private _scaleX As Double
    Private _scaleY As Double
    Private _scaleZ As Double
    Public Property scaleX As Double
        Get
            Return _scaleX
        End Get
        Set(value As Double)
            _scaleX = value
        End Set
    End Property
    Public Property scaleY As Double
        Get
            Return _scaleY
        End Get
        Set(value As Double)
            _scaleY = value
        End Set
    End Property
    Public Property scaleZ As Double
        Get
            Return _scaleZ
        End Get
        Set(value As Double)
            _scaleZ = value
        End Set
    End Property
    Public Sub New()
        ' Setting scale to 1 also sets all three axis scales to 1; dz is not assigned and keeps
        ' the Double default of 0.
        scale = 1.0
        rot = 0.0
        dx = 0.0
        dy = 0.0
    End Sub

End Class
End Namespace
