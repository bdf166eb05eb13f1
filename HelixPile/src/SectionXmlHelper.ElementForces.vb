Partial Module SectionXmlHelper

    ''' <summary>
    ''' The internal forces of a concrete beam or column at one station or for one load case:
    ''' axial force, the two bending moments and the two shear forces, with the shear values
    ''' that the shear design reads at the element ends (c, odj) and from the gravity loads (phi).
    ''' </summary>
    Public Class ElementForces
        Public N As Double          'axial force
        Public Mxx As Double        'bending moment about the local x axis
        Public Myy As Double        'bending moment about the local y axis
        Public ShearY As Double     'shear force along the local y axis
        Public ShearZ As Double     'shear force along the local z axis
        Public c As Double          'design shear at the station
        Public odj As Double        'design shear of the opposite direction
        Public phi As Double        'shear from the gravity (non seismic) loads

        Public Sub New()
        End Sub

        ''' <summary>The axial force (the same value as N).</summary>
        Public Property AxialForce As Double
            Get
                Return N
            End Get
            Set(value As Double)
                N = value
            End Set
        End Property

        ''' <summary>
        ''' Inclination of the resultant bending moment vector from the local x axis,
        ''' in degrees when InDegrees is set, else in radians. LoadIndex names the load that
        ''' the value is for; this record holds one load, so it only tags the call.
        ''' </summary>
        Public Function ReturnMomentIncline(ByVal InDegrees As Boolean, ByVal LoadIndex As Integer) As Double
            Dim angle As Double = 0
            If Mxx <> 0 OrElse Myy <> 0 Then angle = Math.Atan2(Myy, Mxx)
            If InDegrees Then angle = angle * 180 / Math.PI
            Return angle
        End Function

        Public Function Clone() As ElementForces
            Return DirectCast(Me.MemberwiseClone(), ElementForces)
        End Function

    End Class

End Module
