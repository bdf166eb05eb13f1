Partial Module StageArrayUtils

    Partial Public Structure ValueFlags
        ' Turns on the CALTRANS wall displacement adjustment over the toe embedment share f
        ' (CALTRANS_AdjustCantileverWallDisplacements, CALTRANS_AdjustAnchWallDisplacements).
        Dim e As Boolean
    End Structure

End Module
