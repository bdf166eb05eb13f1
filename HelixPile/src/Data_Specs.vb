' The design parameters a redesign list of sections is ranked by.
Module Data_Specs
    ' uTonsSteel, the steel weight, for the waler redesign list (WalerAnalysis.31): the hidden number the
    ' other weight-sorted redesign lists hand SortListRedesignList in that place (SteelBeamXml.5, StrutHelpers.7).
    Public NotInheritable Class sgDesignParameterName
        Public Shared ReadOnly uTonsSteel As Integer = BinaryResources.GetInt(21)
    End Class
End Module
