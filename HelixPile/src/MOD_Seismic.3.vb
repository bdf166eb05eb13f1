Imports System.Drawing.Printing
Imports System.Data.SqlTypes
Imports netDxf.Header

Partial Module MOD_Seismic



    ''' Stage.EQ_Method values (the order the stage reports list them).
    Public Enum EQ_MethodEnum As Integer
        Semi_Rigid_Wall_Method_with_B = 0
        Richards_Shi_Method = 1
        Code_Method = 2
        User_Specified = 3
    End Enum
    ''' Stage.EQ_kFlag values: the water side of the seismic thrust (-1 automatic, as the equilibrium solver reads them).
    Public Enum EQ_Kflag As Integer
        Automatic = -1
        Impervious = 0
        Pervious = 1
    End Enum
End Module
