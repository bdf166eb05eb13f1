''' <summary>
''' Holds drawing settings: a dx/dy pair, an offset, a spacing and a precision that also has
''' separate X, Y and Z values. Setting Precision copies the same value into PrecisionX, PrecisionY
''' and PrecisionZ. Setting a single axis later does not change Precision. Set Precision first and
''' any per-axis overrides after it, because a later Precision write overwrites all three. The
''' constructor sets Precision to 1, so every axis starts at 1, and sets Spacing, dx and dy to 0.
''' </summary>
Friend Class DrawingLimits
	Private m_precision As Double
	Private m_dx, m_dy As Double
	Private m_offset As Double
	Private m_spacing As Double
	Private m_precisionX As Double
	Private m_precisionY As Double
	Private m_precisionZ As Double
	Public Property dx As Double
		Get
			Return m_dx
		End Get
		Set(value As Double)
			m_dx = value
		End Set
	End Property
    Public Property dy As Double
        Get
            Return m_dy
        End Get
        Set(value As Double)
            m_dy = value
        End Set
    End Property
    Public Property Offset As Double
        Get
            Return m_offset
        End Get
        Set(value As Double)
            m_offset = value
        End Set
    End Property
    Public Property Spacing As Double
        Get
            Return m_spacing
        End Get
        Set(value As Double)
            m_spacing = value
        End Set
    End Property
    Public Property Precision As Double
        Get
            Return m_precision
        End Get
        Set(value As Double)
            m_precision = value
            Me.PrecisionX = value
            Me.PrecisionY = value
            Me.PrecisionZ = value
        End Set
    End Property
	Public Property PrecisionX As Double
		Get
			Return m_precisionX
		End Get
		Set(value As Double)
			m_precisionX = value
		End Set
	End Property
    Public Property PrecisionY As Double
        Get
            Return m_precisionY
        End Get
        Set(value As Double)
            m_precisionY = value
        End Set
    End Property
	Public Property PrecisionZ As Double
		Get
			Return m_precisionZ
		End Get
		Set(value As Double)
			m_precisionZ = value
		End Set
	End Property
	Public Sub New()
		Me.Precision = 1
		Me.Spacing = 0
		Me.dx = 0
		Me.dy = 0
	End Sub
End Class
