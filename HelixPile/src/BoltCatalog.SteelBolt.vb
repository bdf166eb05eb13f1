Partial Module BoltCatalog
    Partial Public Class SteelBolt
        ''' <summary> Fy to Fu ratio of a bolt given by its Fu alone, as the cope-corner check sets Fy from Fu. </summary>
        Public ReadOnly Property kfytofu As Double
            Get
                Return BinaryResources.GetDouble(155)
            End Get
        End Property
        ''' <summary> Yield strength of an eye bolt, a hidden number read under its name (stubs/HiddenNumbers). </summary>
        Public ReadOnly Property EYEBOLT_Fy As Double
            Get
                Return SteelNumberNames.EYEBOLT_Fy
            End Get
        End Property
    End Class
End Module
