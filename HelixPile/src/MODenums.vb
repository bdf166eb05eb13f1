' Codes that the soil import routines name (the files import this module as MODenums).
Module MODenums
    ' the p-y model codes a soil holds (Soil/SoilLayer2.PYmodel): 3 stiff clay, 6 soft clay (Matlock);
    ' peat takes the Matlock soft clay curves too
    Public Enum PYmodels
        FieldStiffClay = 3
        Matlock1970SoftClay = 6
        PeatMatlock1970 = 6
    End Enum
End Module
