Namespace Global.DeepExLink

    Public Class Vertex
        Inherits DeepExEntity
    End Class

    Public Class WallItemDx
        Inherits DeepExEntity
    End Class

    Public Class HydraulicComponentDx
        Inherits DeepExEntity
    End Class

    Public Class ConcreteTypeDx
        Inherits DeepExEntity
    End Class

    Public Class WallSegmentDx
        Inherits DeepExEntity
    End Class

    Public Class BeamSectionDx
        Inherits DeepExEntity
    End Class

    Public Class WallTemplateDx
        Inherits DeepExEntity
    End Class

    Public Class BeamTypeDx
        Inherits DeepExEntity
    End Class

    Public Class DeepExProject
        Inherits DeepExEntity
    End Class

    Public Class WaleSegmentDx
        Inherits DeepExEntity
    End Class

    Public Class SupportDx
        Inherits DeepExEntity
    End Class

    Public Class SheetTypeDx
        Inherits DeepExEntity
    End Class

    Public Class Polyline3D
        Inherits DeepExEntity
    End Class

    Public Class WaleSectionDx
        Inherits DeepExEntity
    End Class

    Public Class LaggingTypeDx
        Inherits DeepExEntity
    End Class

    Public Class WallSectionDx
        Inherits DeepExEntity
    End Class

    Public Class WallPerimeterDx
        Inherits DeepExEntity
    End Class

    Public Class SurfaceSectionDx
        Inherits DeepExEntity
    End Class

    Public Class NodeDx
        Inherits DeepExEntity
    End Class

    Public Class BearingPlateDX
        Inherits DeepExEntity
    End Class

    Public Class RebarCollectionDx
        Inherits DeepExEntity
    End Class

    Public Class PolylineVertexDx
        Inherits DeepExEntity
    End Class

    Public Class FootingsDx
        Inherits DeepExEntity
    End Class

    Public Class WallSectionItemDx
        Inherits DeepExEntity
    End Class

    Public Class HydraulicSectionDx
        Inherits DeepExEntity
    End Class

    Public Class GraphDx
        Inherits DeepExEntity
    End Class

    Public Class GraphAxisDx
        Inherits DeepExEntity
    End Class

    Public Class TransformDx
        Inherits DeepExEntity
    End Class

    Public Class StrutConnector
        Inherits DeepExEntity
    End Class

    Public Class StageDx
        Inherits DeepExEntity
    End Class

    Public Class SlabTypeDx
        Inherits DeepExEntity
    End Class

    Public Class SiteModelDx
        Inherits DeepExEntity
    End Class

    Public Class RebarPositionedDx
        Inherits DeepExEntity
    End Class

    Public Class BuildingDx
        Inherits DeepExEntity
    End Class

    Public Class BracingLineDx
        Inherits DeepExEntity
    End Class

    Public Class FlexibleComponentDx
        Inherits DeepExEntity
    End Class

    Public Class SurfaceDx
        Inherits DeepExEntity
    End Class

    Public Class BoringDx
        Inherits DeepExEntity
    End Class

    Public Class TunnelNodeDx
        Inherits DeepExEntity
    End Class

    Public Class TunnelLineDx
        Inherits DeepExEntity
    End Class

    Public Class TunnelNetworkDx
        Inherits DeepExEntity
    End Class

    Public Class RebarShearPositionedDx
        Inherits DeepExEntity
    End Class

    Public Class SoilTypeDx
        Inherits DeepExEntity
    End Class

    Public Class SptPointDx
        Inherits DeepExEntity
    End Class

    Public Class SptRecordDx
        Inherits DeepExEntity
    End Class

End Namespace
