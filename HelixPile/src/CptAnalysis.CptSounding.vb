Partial Module CptAnalysis
    Partial Public Class CptSounding
        Public Sub New()
        End Sub
        ''' <summary>
        ''' A new sounding whose Units record the unit system it is made in (the callers pass the
        ''' project's UnitSystem).
        ''' </summary>
        Public Sub New(ByVal UnitSystem As Integer)
            Units = CStr(UnitSystem)
        End Sub
    End Class
End Module
