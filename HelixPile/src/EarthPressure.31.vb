' The nested code enums of the soil class, moved over from the older copy MODsoils.Soil.
Partial Module EarthPressure

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' SoilType codes named by USCS group, as MapUSCSToASTMCode sets them (SW 0, CL 1, ML 2,
        ''' GW 3, rock 5). SP gets a code of its own so the callers' separate SW and SP cases stay.
        ''' </summary>
        Public Enum soilUSCS As Integer
            soilSW = 0
            soilCL = 1
            soilML = 2
            soilGW = 3
            soilBR = 5
            soilSP = 6
        End Enum
        ''' <summary>
        ''' PYmodel codes as the lateral routines read them (MOD_PyPile: 0 sand API, 1 sand Reese,
        ''' 2 silt Reese, 3 stiff clay without free water, 4 stiff clay with free water, 5 weak
        ''' rock, 6 soft clay Matlock).
        ''' </summary>
        Public Enum soilPY As Integer
            PyReese_Matlock1 = 1
            PyReese_Matlock2 = 2
            PyAbuHejleh = 5
            PySimple1 = 6
        End Enum
        ''' <summary>The same PYmodel codes under the names the CPT profiler uses.</summary>
        Public Enum PY_Model As Integer
            PY_API_SAND = 0
            PY_Welch_EPRI = 3
            PY_Liq_Lime = 5
            PY_API_SOFT_CLAY = 6
        End Enum
        ''' <summary>Model codes the FHWA import sets, numbered in the order it lists them.</summary>
        Public Enum soilModel As Integer
            Cohesionless = 0
            Rock = 1
        End Enum
        ''' <summary>Model code the CPT profiler sets.</summary>
        Public Enum PileModel As Integer
            PYmodified_CSMM = 0
        End Enum
        ''' <summary>ASTMcode values as MapUSCSToASTMCode sets them (SW well-graded sand 61).</summary>
        Public Enum ASTM As Integer
            Sand = 61
        End Enum

    End Class

End Module
