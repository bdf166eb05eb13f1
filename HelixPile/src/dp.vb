' Codes that the slope checks name under dp.
Public Class dp
    ' a stage's slope category (StageSettings.SlopeCharacterize): 0 general, 1 excavation,
    ' 2 temporary, 3 permanent, 4 extreme earthquake, 5 extreme water, as the code case's
    ' FS_SlopeMinRequired_0General ... _5ExtremeWater number them
    Public Enum SlopeCharacterization
        Soil_00 = 0
        Soil_01 = 1
        Soil_02 = 2
        Soil_03 = 3
        Soil_04 = 4
        Soil_05 = 5
    End Enum
End Class
