Partial Module MOD_Helical
    Partial Public Class Helical_Pile
        ''' <summary>Cleared by the main form's torque/profile check box for every design section it applies to.</summary>
        Public CalculateTorqueCapacityWithFactorLimit As Boolean
    End Class
End Module
