Imports System.Xml

''' <summary>
''' Down Drag Session
''' </summary>
''' <remarks></remarks>
Partial Module DownDragModule

    ' The down drag steps, as the twin MOD_DownDrag takes them: the shaft springs above the neutral
    ' zone keep 1e-11 of their response (1 - kINCREMENT_FORCE), the default tolerance over 20 is its
    ' 5 %, and the trial depth starts 1 below the free length and steps 3 ft, or 1 m in the metric
    ' systems.
    Private Const kINCREMENT_FORCE As Double = 1 - 0.00000000001
    ''' <summary>
    ''' UnifiedMethod adds this to GWT.Lfree for the lowest starting depth, and uses it as the depth
    ''' step when UnitSystem exceeds 1.
    ''' </summary>
    Private Const kINCREMENT_Depth_Imperial As Double = 1
    Private Const RS_Settlement_Increment As Double = 3

#Region "Classes"

#Region "down drag"
    ''' <summary>
    ''' Plain settings holder. Its integer codes choose the branches of GenerateDownDragLoads and
    ''' SetGlobalSettlement. Clone copies the point list point by point, WriteToXML and ReadFromXML
    ''' store it under the named elements, and ModifyUnits converts lengths and settlements.
    ''' </summary>
    Public Class DownDragAnalysisSettings
        ''' <summary>
        ''' Expected to be one of AnalysisNone, AnalysisNeutralZone or AnalysisGlobalSettlement. Any
        ''' other value falls through GenerateDownDragLoads with a length of 0.
        ''' </summary>
        Public ANALYSIS_TYPE As Integer
        Public Const AnalysisNone As Integer = 0
        Public Const AnalysisNeutralZone As Integer = 1
        Public Const AnalysisGlobalSettlement As Integer = 2
        ''' <summary>
        ''' Read only when ANALYSIS_TYPE is AnalysisNeutralZone.
        ''' </summary>
        Public NeutralZoneDefinition As Integer
        Public Const NeutralZoneFromElevation As Integer = 0
        Public Const NeutralZoneFixedDepth As Integer = 1
        Public NeutralZoneElevation As Double '(elevation of NZ)
        Public Depth As Double '(to NZ)
        ''' <summary>
        ''' Only SettlementUserDefined triggers interpolation of SettlementPoints into dz_soil.
        ''' </summary>
        Public SettlementMode As Integer
        Public Const SettlementUserDefined As Integer = 0
        Public Const SettlementAutomatic As Integer = 1
        ''' <summary>
        ''' X is the distance from the head node and Y is the settlement. ModifyUnits scales them by
        ''' u.L and u.D respectively.
        ''' </summary>
        Public SettlementPoints As New List(Of GraphDrawing2.DataPoint)
        ''' <summary>
        ''' Starting trial depth for UnifiedMethod. It is raised to at least GWT.Lfree +
        ''' kINCREMENT_Depth_Imperial.
        ''' </summary>
        Public InitialDepth As Double
        ''' <summary>
        ''' UnifiedMethod reads this through HS_.DownDragSettings and divides it by 20 only when it
        ''' is positive.
        ''' </summary>
        Public Tolerance As Double = kINCREMENT_FORCE
        ' XML names of the settings (the element name is the one PileAnalysisSettings reads back).
        Private Const cDOWN_DRAG_ANALYSIS_SETTINGS As String = "DownDragAnalysisSettings"
        Private Const cID As String = "ID"
        Private Const C_cANALYSIS_TYPE As String = "ANALYSIS_TYPE"
        Private Const C_cNeutralZoneDefinition As String = "NeutralZoneDefinition"
        Private Const C_cEL As String = "EL"
        Private Const C_cDepth As String = "Depth"
        Private Const cDP As String = "DP"
        Private Const cP As String = "P"
        Private Const C_cInitialDepth As String = "InitialDepth"
        Private Const C_cTOL As String = "TOL"
        ''' <summary>
        ''' Each settlement point is rebuilt as a new DataPoint, so changing the copy's points
        ''' leaves this object's points unchanged.
        ''' </summary>
        Public Function Clone() As DownDragAnalysisSettings
            Dim copy As New DownDragAnalysisSettings
            copy.ANALYSIS_TYPE = Me.ANALYSIS_TYPE
            copy.NeutralZoneDefinition = Me.NeutralZoneDefinition
            copy.NeutralZoneElevation = Me.NeutralZoneElevation
            copy.Depth = Me.Depth
            copy.SettlementMode = Me.SettlementMode
            copy.InitialDepth = Me.InitialDepth
            copy.Tolerance = Me.Tolerance
            For Each p In Me.SettlementPoints
                copy.SettlementPoints.Add(New GraphDrawing2.DataPoint With {.X = p.X, .Y = p.Y})
            Next
            Return copy
        End Function
        ''' <summary>
        ''' Numbers are written through Visual Basic's implicit conversion to String, which uses the
        ''' current culture, as the implicit conversions in ReadFromXML do.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement(cDOWN_DRAG_ANALYSIS_SETTINGS)
            w.WriteAttributeString(cID, ID)
            w.WriteElementString(C_cANALYSIS_TYPE, ANALYSIS_TYPE)
            w.WriteElementString(C_cNeutralZoneDefinition, NeutralZoneDefinition)
            w.WriteElementString(C_cEL, NeutralZoneElevation)
            w.WriteElementString(C_cDepth, Depth)
            XmlStore.WriteDpointListToXML(w, SettlementPoints, cDP, cP)
            w.WriteElementString(C_cInitialDepth, InitialDepth)
            w.WriteElementString(C_cTOL, Tolerance)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Takes the child nodes of the settings element. Unknown element names are ignored, and
        ''' fields with no matching element keep their current values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As XmlNodeList)
            For Each xNode As XmlNode In xl
                Select Case xNode.LocalName
                    Case C_cANALYSIS_TYPE
                        ANALYSIS_TYPE = xNode.InnerText
                    Case C_cNeutralZoneDefinition
                        NeutralZoneDefinition = xNode.InnerText
                    Case C_cEL
                        NeutralZoneElevation = xNode.InnerText
                    Case C_cDepth
                        Depth = xNode.InnerText
                    Case cDP
                        XmlStore.ReadDpointListFromXML(xNode, SettlementPoints)
                    Case C_cInitialDepth
                        InitialDepth = xNode.InnerText
                    Case C_cTOL
                        Tolerance = xNode.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Scales lengths by u.L and settlements by u.D. Lengths are rounded to u.h decimals and
        ''' settlements to u.i + 1; Tolerance is left unchanged. For example, Depth 10.25 with u.L =
        ''' 0.5 gives 5.125, and Math.Round's round-half-to-even turns that into 5.12 when u.h = 2.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            'SettlementPoints multiply by L and D separately
            'modify depth, El and initial depth (multiply by u.L), round depth, El and initial depth
            Depth *= u.L
            NeutralZoneElevation *= u.L
            InitialDepth *= u.L
            If DoRound Then
                Depth = Math.Round(Depth, u.h)
                InitialDepth = Math.Round(InitialDepth, u.h)
                NeutralZoneElevation = Math.Round(NeutralZoneElevation, u.h)
            End If
            For Each p In SettlementPoints
                p.X *= u.L
                p.Y *= u.D
            Next
            If DoRound Then
                For Each p In SettlementPoints
                    p.X = Math.Round(p.X, u.h)
                    p.Y = Math.Round(p.Y, u.i + 1)
                Next
            End If
        End Sub
    End Class

#End Region

#End Region


End Module
