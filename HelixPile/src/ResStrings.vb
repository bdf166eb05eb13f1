''' <summary>
''' The column titles and unit labels of the nail result tables (SlopeStability2.70.vb). No
''' resource file held them; the texts are the ones the table's comments give, or the plain
''' words of their names.
''' </summary>
Module ResStrings
    Public Const strParameter As String = "Parameter"
    Public Const strSymbol As String = "Symbol"
    Public Const strUnit As String = "Unit"
    Public Const strUnitDistance As String = "Distance "
    Public Const strType As String = "Type"
    Public Const strAll As String = "All"
    Public Const strNone As String = "None"
    Public Const strIsActive As String = "Is Active"
    Public Const strT0 As String = "T0"
    Public Const strS As String = "S"
    Public Const strAxialPull As String = "Axial Pull"
    Public Const strX1 As String = "X1"
    Public Const strZ1 As String = "Z1"
    Public Const strX2 As String = "X2"
    Public Const strZ2 As String = "Z2"
    Public Const strUcorroded As String = "U-corroded"
    Public Const phl_title_Dugca_Bullet As String = "Bullet"
    Public Const phl_Unit_rate As String = "Rate"
    Public Const phl_Unit_null As String = "-"
    Public Const phl_DES_ColumnNameHeader As String = "Column"
    Public Const phl_GDD_nail As String = "Nail "
End Module
