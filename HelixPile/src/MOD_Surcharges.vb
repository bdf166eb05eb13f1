''' <summary>
''' Holds integer codes 0 through 4, one constant for each elasticity equation choice.
''' </summary>
Module MOD_Surcharges
    Public Const ElasticityEquation_Default = 0
    Public Const ElasticityEquation_Boussinesq = 1
    Public Const ElasticityEquation_Terzaghi = 2
    Public Const ElasticityEquation_DB33T1008_2014 = 3
    Public Const ElasticityEquation_AREMA = 4


End Module
