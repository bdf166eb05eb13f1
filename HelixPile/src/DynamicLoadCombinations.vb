''' <summary>
''' Holds load-combination data: a dynamic combination refers to one static combination, which keeps
''' two load values and a factor for each. The static combination's constructor sets these four
''' values.
''' </summary>
Public Class DynamicLoadCombination

    Public StaticCombo As StaticLoadCombination

End Class
Public Class StaticLoadCombination
    Dim q As Double
    Dim gLoad As Double
    Dim qLoadFactor As Double
    Dim gLoadFactor As Double
    Sub New(g1, q, gfactor, qfactor)
        Me.q = q
        gLoad = g1
        qLoadFactor = qfactor
        gLoadFactor = gfactor
    End Sub
    Sub DeckLoad()

    End Sub

End Class
Public Class DynaComboUserDefined
    Inherits DynamicLoadCombination
    Sub New(MotionUrl, dir)
    End Sub

End Class
