''' <summary>
''' Soil and pile codes of the layer (EarthPressure.SoilLayer2) routines. A class, not a module,
''' so that its names are only seen through the geo. qualifier the callers write.
''' </summary>
Public NotInheritable Class geo

    ''' <summary>
    ''' SoilLayer2.SoilType codes: 0 sand, 1 clay, 2 sand-silt as the soil module numbers them,
    ''' 3 gravel as the SPT preconsolidation routine reads it; silty sand takes the next code.
    ''' </summary>
    Public Enum SoilTypes As Integer
        Sand = 0
        Clay = 1
        SandSilt = 2
        Gravel = 3
        SiltSand = 4
    End Enum

End Class
