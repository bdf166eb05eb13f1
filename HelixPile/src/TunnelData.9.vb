Option Strict Off
Option Explicit On

Partial Module TunnelData
	' Attribute keys of the XML that the classes of this module write; the writers name them only here, so each value is its name.
	Private Class class_XMLkeywords
		Public Const NodeID As String = "NodeID"
	End Class

	Partial Public Class TunnelInstanceStageProperties

		''' <summary>
		''' Writes one element named GENNAME, with the NodeID attribute set to ID and one child
		''' element per stage property. Option Strict Off lets numeric and Boolean values go
		''' straight into WriteElementString, converted to text implicitly. The child names must
		''' stay the same as the Case labels in ReadXML, or the value is silently skipped on load.
		''' </summary>
		Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "TunnelInstanceStageProperties")
			w.WriteStartElement(GENNAME)
			w.WriteAttributeString(class_XMLkeywords.NodeID, ID)
			w.WriteElementString("_Stage", StageNumber)
			w.WriteElementString("_IsActive", IsActive)
			w.WriteElementString("_ModelArea", ModelArea)
			w.WriteElementString("_hasActivateContraction", hasActivateContraction)
			w.WriteElementString("_hasPartialDeactivation", hasPartialDeactivation)
			w.WriteElementString("_InternalPressure", InternalPressure)
			w.WriteElementString("_SoilLossPercent", SoilLossPercent)
			' PorePressureRatio is stored under the short tag "_a", and ReadXML maps "_a" back to
			' the same property.
			w.WriteElementString("_a", PorePressureRatio)
			w.WriteElementString("_HasUserSpecifiedPermeability", HasUserSpecifiedPermeability)
			w.WriteElementString("_Permeability", Permeability)
			w.WriteElementString("_HasUserDefinedConsolidationTime", HasUserDefinedConsolidationTime)
			w.WriteElementString("_ConsolidationTime", ConsolidationTime)
			w.WriteElementString("_TreatAsPermeable", TreatAsPermeable)
			w.WriteElementString("_DrawDownPercent", DrawDownPercent)
			w.WriteElementString("_StiffnessAdjustmentMode", StiffnessAdjustmentMode)
			w.WriteElementString("_Njoints", Njoints)
			w.WriteElementString("_StiffnessJointsPercent", StiffnessJointsPercent)
			w.WriteElementString("_UserStiffnessAdjust", UserStiffnessAdjust)
			w.WriteEndElement()
		End Sub
		''' <summary>
		''' Matches each child node by its local name, so the order of the children does not matter.
		''' Unknown names are ignored, and a property with no matching child keeps its current
		''' value. InnerText is converted implicitly to the property's type, so text that cannot
		''' convert (for example "abc" for a number) raises an exception and stops the read part way
		''' through.
		''' </summary>
		Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
			For Each el As Xml.XmlNode In nodes
				Select Case el.LocalName
				Case "_Stage"
					StageNumber = el.InnerText
				Case "_IsActive"
					IsActive = el.InnerText
				Case "_ModelArea"
					ModelArea = el.InnerText
				Case "_hasActivateContraction"
					hasActivateContraction = el.InnerText
				Case "_hasPartialDeactivation"
					hasPartialDeactivation = el.InnerText
				Case "_InternalPressure"
					InternalPressure = el.InnerText
				Case "_SoilLossPercent"
					SoilLossPercent = el.InnerText
				Case "_a"
					PorePressureRatio = el.InnerText
				Case "_HasUserSpecifiedPermeability"
					HasUserSpecifiedPermeability = el.InnerText
				Case "_Permeability"
					Permeability = el.InnerText
				Case "_HasUserDefinedConsolidationTime"
					HasUserDefinedConsolidationTime = el.InnerText
				Case "_ConsolidationTime"
					ConsolidationTime = el.InnerText
				Case "_TreatAsPermeable"
					TreatAsPermeable = el.InnerText
				Case "_DrawDownPercent"
					DrawDownPercent = el.InnerText
				Case "_StiffnessAdjustmentMode"
					StiffnessAdjustmentMode = el.InnerText
				Case "_Njoints"
					Njoints = el.InnerText
				Case "_StiffnessJointsPercent"
					StiffnessJointsPercent = el.InnerText
				Case "_UserStiffnessAdjust"
					UserStiffnessAdjust = el.InnerText
				End Select
			Next
		End Sub
		''' <summary>
		''' Builds a new instance with an object initializer that copies the same properties
		''' WriteToXML stores. A property added to the class must also be added here, in WriteToXML
		''' and in ReadXML, or it is lost on copy or save.
		''' </summary>
		Public Function Clone() As TunnelInstanceStageProperties
			Return New TunnelInstanceStageProperties With {.StageNumber = Me.StageNumber, .IsActive = Me.IsActive, .ModelArea = Me.ModelArea _
				, .hasPartialDeactivation = Me.hasPartialDeactivation, .hasActivateContraction = Me.hasActivateContraction _
				, .InternalPressure = Me.InternalPressure, .SoilLossPercent = Me.SoilLossPercent, .PorePressureRatio = Me.PorePressureRatio _
				, .HasUserSpecifiedPermeability = Me.HasUserSpecifiedPermeability, .Permeability = Me.Permeability _
				, .HasUserDefinedConsolidationTime = Me.HasUserDefinedConsolidationTime, .ConsolidationTime = Me.ConsolidationTime _
				, .TreatAsPermeable = Me.TreatAsPermeable, .DrawDownPercent = Me.DrawDownPercent, .StiffnessAdjustmentMode = Me.StiffnessAdjustmentMode _
				, .Njoints = Me.Njoints, .StiffnessJointsPercent = Me.StiffnessJointsPercent, .UserStiffnessAdjust = Me.UserStiffnessAdjust}
		End Function
		''' <summary>
		''' Returns Nothing for a Nothing list and a new empty list for an empty one. Otherwise it
		''' clones each element in order, so the result never shares instances with the input.
		''' </summary>
		Public Shared Function CloneList(ByRef lst As List(Of TunnelInstanceStageProperties)) As List(Of TunnelInstanceStageProperties)
			If lst Is Nothing Then Return Nothing
			Dim result = New List(Of TunnelInstanceStageProperties)
			For Each el In lst
				result.Add(el.Clone())
			Next
			Return result
		End Function
	End Class
	Partial Public Class TunnelModelRegion
		'This class defines a user-specified Tunnel Excavation Stage
		Public Description As String
		''' <summary>
		''' Outer outline of the region. It starts as an empty Path2, so ModifyUnits, Clone and
		''' WriteToXML can use it without a null check.
		''' </summary>
		Public Boundary As Path2 = New Path2
		''' <summary>
		''' Optional. Clone and WriteToXML both test it for Nothing, and it is written only when
		''' present.
		''' </summary>
		Public CenterLine As Path2
		Public Cuts As New List(Of Path2)
		''' <summary>
		''' Holds one of the Type* constants below (0 to 4). These codes are separate from the
		''' SHAPE_TYPE codes used by updategenericsection.
		''' </summary>
		Public [Type] As Integer
		Public MatIndex As Integer
		Public ListOfActiveStages As New List(Of Integer)
		''' <summary>
		''' Defaults to -1, and Clone and WriteToXML carry the value through unchanged.
		''' </summary>
		Public LiningSectionIndex As Integer = -1
		Public Const TypeCircular As Integer = 0
		Public Const TypePipe As Integer = 1
		Public Const TypeFill As Integer = 2
		Public Const TypeBox As Integer = 3
		Public Const TypeHorseShoe As Integer = 4
		Public DescriptionType As Integer
		Public Const DescriptionNone As Integer = 0
		Public Const DescriptionShort As Integer = 1
		Public Const DescriptionLong As Integer = 2
		Public Const DescriptionCustom As Integer = 3
		Public Parameters As PathDetection.PathShape = New PathDetection.PathShape
		''' <summary>
		''' Converts the boundary and every cut path in place, using the same unit conversion and
		''' rounding flag for each.
		''' </summary>
		Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
			Me.Boundary.ModifyUnits(U, DoRound)
			For Each cut As Path2 In Cuts
				cut.ModifyUnits(U, DoRound)
			Next
		End Sub
		''' <summary>
		''' Clones Boundary, each cut and CenterLine (only when it is set), so the copy owns its own
		''' paths. The stage indices are Integers added to the copy's own list, so later edits to
		''' either list do not affect the other.
		''' </summary>
		Public Function Clone() As TunnelModelRegion
			Dim result As New TunnelModelRegion
			result.Boundary = Me.Boundary.Clone
			For Each el In Me.Cuts
				result.Cuts.Add(el.Clone)
			Next
			result.Type = Me.Type
			result.MatIndex = Me.MatIndex
			result.Description = Me.Description
			result.MatIndex = Me.MatIndex
			result.LiningSectionIndex = Me.LiningSectionIndex
			result.DescriptionType = Me.DescriptionType
			result.ListOfActiveStages.AddRange(Me.ListOfActiveStages)
			If Not Me.CenterLine Is Nothing Then result.CenterLine = Me.CenterLine.Clone
			Return result
		End Function
		''' <summary>
		''' Writes a fixed element named "TunnelModelRegion" with a NodeID attribute. The scalar
		''' fields come first, then the boundary under "Area", then CenterLine only if it is set, so
		''' a reader must treat CenterLine as optional. After that come the cuts, and last the stage
		''' list with one "StageIndex" entry per stage.
		''' </summary>
		Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
			w.WriteStartElement("TunnelModelRegion")
			w.WriteAttributeString(class_XMLkeywords.NodeID, ID)
			w.WriteElementString("_Type", [Type])
			w.WriteElementString("_MatIndex", MatIndex)
			w.WriteElementString("_Description", Description)
			w.WriteElementString("_DescriptionType", DescriptionType)
			w.WriteElementString("_LiningSectionIndex", LiningSectionIndex)
			Boundary.WriteToXML(w, "Area", "Area")
			If Not CenterLine Is Nothing Then CenterLine.WriteToXML(w, "CenterLine", "CenterLine")
			' k starts at -1 and is incremented before use, so the cuts get IDs "0", "1", "2" and
			' so on in list order. The assignment back from GENNAME converts the same text to the
			' same number, so k is unchanged by it.
			Dim k As Integer = -1
			For Each el In Cuts
				k += 1
				Dim GENNAME As String = k
				el.WriteToXML(w, GENNAME, "Cuts")
				k = GENNAME
			Next
			XmlStore.WriteIntegerListToXML(w, "ListOfActiveStages", ListOfActiveStages, "StageIndex")
			w.WriteEndElement()
		End Sub
	End Class
End Module
