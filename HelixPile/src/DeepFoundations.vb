' Codes of the deep foundation soil records that the FHWA import sets.
Public Class DeepFoundations
    ' the spring type a soil holds (SoilLayer2.SpringType, read by GetEatSVE): 0 constant modulus
    ' (sands and gravels), 1 modulus growing with stress, 2 interface friction (clays)
    Public Enum LateralSpringType
        eTZmodCohesionless = 0
        eBilinearSand = 1
        eTZsmithPYsand = 2
    End Enum
End Class
