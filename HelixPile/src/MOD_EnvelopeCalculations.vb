''' <summary>
''' Holds the two pressure arrays of an apparent pressure envelope.
''' </summary>
Module MOD_EnvelopeCalculations
    Public Class ApparentPressureEnvelope
        Public PressI As Double()
        Public PressJ As Double()
    End Class

End Module
