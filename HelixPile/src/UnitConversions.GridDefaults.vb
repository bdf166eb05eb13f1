Partial Module UnitConversions

    ' Metric section grid defaults (minor and major grid, m), the values ModMain.SetDefaultGlobal
    ' gives the same graph fields.
    Public Const DEFAULT_ZOOM_IN_M As Double = 10.0
    Public Const TD_VIEW_HEIGHT_IN_M As Double = 2.5

End Module
