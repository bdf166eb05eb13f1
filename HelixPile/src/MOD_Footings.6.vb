Option Explicit On
Imports System.Math
Imports Elegant.Ui
Partial Module MOD_Footings


    ''' Footing.MaterialType: concrete (the default, 0) or steel.
    Private Enum Materials As Integer
        Concrete = 0
        Steel = 1
    End Enum
    ''' The steel code as the settlement analysis names it.
    Public Enum FootingMaterial As Integer
        Steal = Materials.Steel
    End Enum
End Module
