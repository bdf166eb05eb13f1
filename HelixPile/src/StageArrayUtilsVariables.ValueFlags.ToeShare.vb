Partial Module StageArrayUtils

    Partial Public Structure ValueFlags
        ' Percentage of the embedment below the wall toe (StageSettings.bl) over which
        ' CALTRANS_AdjustCantileverWallDisplacements adjusts the wall displacements.
        Dim f As Double
    End Structure

End Module
