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


    ''' <summary>
    ''' Pile type codes of the Nordlund routines (Norlund_DeltaByFriction_for_PileType): 0 closed-end
    ''' pipe (steel) piles, 1 timber piles, 2 precast concrete piles. The wood and grooved-bottom
    ''' precast names stand for the timber and precast codes.
    ''' </summary>
    Public Enum PileType As Integer
        Steel_mat_sheet_d = 0
        Timber_d = 1
        Wood_d = 1
        concrete_precast_d = 2
        concrete_precast_grooveBottom_d = 2
    End Enum

    ''' <summary>DFRP and DFRC are percents of the friction angle (as the wall friction reads DFRP / 100).</summary>
    Public Const FACTDR As Double = 100
End Class
