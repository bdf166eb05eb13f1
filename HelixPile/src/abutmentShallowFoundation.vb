''' <summary>
''' Holds three slab dimensions as public double fields.
''' </summary>
Public Class abutmentShallowFoundation
    Public SlabH As Double
    Public SlabB As Double
    Public SlabL As Double
End Class
