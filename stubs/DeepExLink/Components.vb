' Part of the stand-in for the companion link library (DeepExLink): see Geometry.vb.
' This file: the parts that make up a wall template, a wale or a support (concrete, beams, sheets,
' lagging, rebars, hydraulic parts) and the list that holds them.

Namespace Global.DeepExLink

    ''' <summary>A part placed along its parent. The kinds are named for XML so a component list reads back.</summary>
    <Serializable>
    <Global.System.Xml.Serialization.XmlInclude(GetType(ConcreteTypeDx)), Global.System.Xml.Serialization.XmlInclude(GetType(BeamTypeDx)),
     Global.System.Xml.Serialization.XmlInclude(GetType(HydraulicComponentDx)), Global.System.Xml.Serialization.XmlInclude(GetType(LaggingTypeDx)),
     Global.System.Xml.Serialization.XmlInclude(GetType(SheetTypeDx)), Global.System.Xml.Serialization.XmlInclude(GetType(RebarCollectionDx)),
     Global.System.Xml.Serialization.XmlInclude(GetType(SlabTypeDx))>
    Public Class FlexibleComponentDx
        Inherits DeepExEntity
        Public Property DistanceFromStart As Double
        Public Property IsSecondary As Boolean
    End Class

    <Serializable>
    Public Class ConcreteTypeDx
        Inherits FlexibleComponentDx

        Public Enum ConcreteType
            Generic
            Polygon
        End Enum
        Public Property Type As Integer
        Public Property H As Double
        Public Property Bf As Double
        Public Property Tf As Double
        Public Property Tw As Double
        Public Property Dinside As Double
    End Class

    <Serializable>
    Public Class BeamTypeDx
        Inherits FlexibleComponentDx

        Public Enum BeamType
            IPE
            UNP
            Rectangular
            Circular
        End Enum

        Public Property Type As Integer
        Public Property SectionTag As String = ""
        Public Property Length As Double
        Public Property isLinear As Boolean
        Public Property isAnchoredAtStart As Boolean
        Public Property isAnchoredAtEnd As Boolean

        Public Function GetLength() As Double
            Return Length
        End Function

        ''' <summary>The beam section of SectionTag in the project database.</summary>
        Public Function GetSection() As BeamSectionDx
            If dbRef Is Nothing Then Return Nothing
            Return dbRef.GetBeamSectionByTag(SectionTag)
        End Function
    End Class

    <Serializable>
    Public Class HydraulicComponentDx
        Inherits FlexibleComponentDx

        Public Enum SteelComponentType
            Fix
            Adjustable
            Indicator
            JackConnector
            Rigid
        End Enum

        Public Property Type As Integer
        Public Property Length As Double
        Public Property LengthFull As Double
        Public Property isReverse As Boolean
        Public Property usePosition As Boolean
    End Class

    <Serializable>
    Public Class LaggingTypeDx
        Inherits FlexibleComponentDx

        Public Enum LaggingType
            Generic
        End Enum

        Public Property Type As Integer
        Public Property Length As Double
        Public Property Thickness As Double
    End Class

    <Serializable>
    Public Class SheetTypeDx
        Inherits FlexibleComponentDx
        Public Property Alpha As Double
        Public Property b As Double
        Public Property h As Double
        Public Property Tf As Double
        Public Property Tw As Double
        Public Property Designation As String = ""
        Public Property Shape As Integer
        Public Property Interlock As Integer
        Public Property HasPolyline As Boolean
        Public Property CustomGeneratorLine As Polyline3D
    End Class

    <Serializable>
    Public Class RebarPositionedDx
        Public Property Designation As String = ""
        Public Property Diameter As Double
        Public Property Position As New Vertex()
    End Class

    <Serializable>
    Public Class RebarShearPositionedDx
        Inherits RebarPositionedDx
    End Class

    <Serializable>
    Public Class RebarCollectionDx
        Inherits FlexibleComponentDx
        Public Property RebarItems As New List(Of RebarPositionedDx)
        Public Property RebarShearItems As New List(Of RebarShearPositionedDx)
    End Class

    ''' <summary>The parts of a template, wale or support, by kind.</summary>
    <Serializable>
    Public Class ComponentListDx
        Public Property ComponentList As New List(Of FlexibleComponentDx)

        Public Sub AddComponent(ByVal component As FlexibleComponentDx)
            ComponentList.Add(component)
        End Sub

        Public Function GetBeams() As List(Of BeamTypeDx)
            Return ComponentList.OfType(Of BeamTypeDx).ToList()
        End Function

        Public Function GetConcretes() As List(Of ConcreteTypeDx)
            Return ComponentList.OfType(Of ConcreteTypeDx).ToList()
        End Function

        Public Function GetHydraulicComponents() As List(Of HydraulicComponentDx)
            Return ComponentList.OfType(Of HydraulicComponentDx).ToList()
        End Function

        Public Function GetLaggings() As List(Of LaggingTypeDx)
            Return ComponentList.OfType(Of LaggingTypeDx).ToList()
        End Function

        Public Function GetRebars() As List(Of RebarCollectionDx)
            Return ComponentList.OfType(Of RebarCollectionDx).ToList()
        End Function

        Public Function GetSheetPiles() As List(Of SheetTypeDx)
            Return ComponentList.OfType(Of SheetTypeDx).ToList()
        End Function
    End Class

    ''' <summary>A steel section.</summary>
    <Serializable>
    Public Class BeamSectionDx
        Inherits DeepExEntity

        Public Enum SectionType
            Rectangular
        End Enum
        Public Property Type As Integer
        Public Property H As Double
        Public Property Bf As Double
        Public Property Tf As Double
        Public Property Tw As Double
        Public Property Tp As Double
    End Class

    <Serializable>
    Public Class StrutConnector
        Public Property Id As Integer
        Public Property Type As Integer
        Public Property B As Double
        Public Property D As Double
        Public Property tP As Double
        Public Property PlateCountStrut As Integer
        Public Property PlateCountWall As Integer
    End Class

    ''' <summary>A hydraulic strut section: its beams by type (1 main, 2 inner, 3 outer, 4 transition) and end connectors.</summary>
    <Serializable>
    Public Class HydraulicSectionDx
        Inherits DeepExEntity
        Public Property BeamMain As BeamSectionDx
        Public Property BeamInner As BeamSectionDx
        Public Property BeamOuter As BeamSectionDx
        Public Property BeamTransition As BeamSectionDx
        Public Property ConnectorStart As StrutConnector
        Public Property ConnectorEnd As StrutConnector

        Public Function GetBeamSectionByType(ByVal type As Integer) As BeamSectionDx
            Select Case type
                Case 1 : Return BeamMain
                Case 2 : Return BeamInner
                Case 3 : Return BeamOuter
                Case 4 : Return BeamTransition
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>The widest beam: its flange width when laid flat, else its height.</summary>
        Public Function GetMaxWidth(ByVal isFlat As Boolean) As Double
            Dim beams = {BeamMain, BeamInner, BeamOuter, BeamTransition}.Where(Function(b) b IsNot Nothing)
            If Not beams.Any() Then Return 0
            Return beams.Max(Function(b) If(isFlat, b.Bf, b.H))
        End Function
    End Class

    <Serializable>
    Public Class BearingPlateDX
        Inherits DeepExEntity
        Public Property b As Double
        Public Property h As Double
        Public Property t As Double
    End Class

End Namespace
