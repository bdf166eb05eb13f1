' Building records are saved to and loaded from XML elements named "OneBh". ReadXMLlist walks a
' node list, builds a Building from the children of each "OneBh" node, passes the project info
' through to ReadFromXML, and appends the result. SaveToXML writes one Building as a "OneBh"
' element: its scalar settings become child text elements, followed by the nested wall list and
' any result blocks that are set. The qMax value is written by every building and, on reading, is
' computed from the list only when it is still zero.
Imports System.Xml

Partial Friend Module BuildingDamageAnalysis
    Partial Public Class Building

        Public Shared Sub ReadXMLlist(ByRef XMLs As XmlNodeList, ByRef BHlist As List(Of Building), ByRef pMtrlMgr As ProjectInfoHelper.ProjectInfo2, Optional ByVal ClearList As Boolean = True)
            ' With ClearList False, the buildings read here are appended after the entries already
            ' in the list.
            If ClearList Then BHlist.Clear()
            For Each X As XmlNode In XMLs
                ' Nodes with any other local name are skipped without error.
                Select Case X.LocalName
                    Case "OneBh"
                        Dim Bh As New Building
                        Bh.ReadFromXML(X.ChildNodes, pMtrlMgr)
                        BHlist.Add(Bh)
                End Select
            Next
            If BHlist IsNot Nothing Then
                ' qMax is not read from an instance, so a nonzero value left from an earlier load
                ' is kept; only a zero value is recomputed from the whole list.
                If qMax = 0 Then SetQmax(BHlist)
            End If
        End Sub
        Public Sub SaveToXML(ByRef xmlWrite As XmlWriter, ByRef sng As String)
            xmlWrite.WriteStartElement("OneBh")
            xmlWrite.WriteStartAttribute("sng", sng)
            xmlWrite.WriteElementString("Name", Me.Name)
            xmlWrite.WriteElementString("GoogleID", Me.GoogleID)
            ' CStr formats numbers with the current culture, so reading must parse them with the
            ' same decimal separator.
            xmlWrite.WriteElementString("BaseEL", CStr(Me.BaseEL))
            xmlWrite.WriteElementString("Tslab", CStr(Me.Tslab))
            xmlWrite.WriteElementString("qLL", CStr(Me.LiveLoad))
            xmlWrite.WriteElementString("qDL", CStr(Me.DeadLoad))
            xmlWrite.WriteElementString("Hfloor", CStr(Me.Hfloor))
            xmlWrite.WriteElementString("gWall", CStr(Me.gWall))
            xmlWrite.WriteElementString("tWall", CStr(Me.tWall))
            ' The same qMax value is repeated in every saved building.
            xmlWrite.WriteElementString("qMax", CStr(qMax))
            xmlWrite.WriteElementString("TopEL", CStr(Me.TopEL))
            XmlStore.WriteNode3ToXML(xmlWrite, Me.AveLocation, "AveLocation", "Ave_Location")
            xmlWrite.WriteElementString("Radius", CStr(Me.Radius))
            xmlWrite.WriteElementString("Deactivate", CStr(Me.Deactivate))
            xmlWrite.WriteElementString("KeepExternalWalls", CStr(Me.KeepExternalWalls))
            ' The mesh is stored as one serialized text value rather than as child elements.
            xmlWrite.WriteElementString("InputMesh", CStr(ReturnMeshSerializedForSave()))
            xmlWrite.WriteElementString("UseUserSpecifiedFootingPressure", CStr(Me.UseUserSpecifiedFootingPressure))
            xmlWrite.WriteElementString("UseUserSpecifiedSlabPressure", CStr(Me.UseUserSpecifiedSlabPressure))
            xmlWrite.WriteElementString("BasementH", CStr(Me.BasementH))
            xmlWrite.WriteElementString("qFOOT", CStr(Me.qFOOT))
            xmlWrite.WriteElementString("qSLAB", CStr(Me.qSLAB))
            xmlWrite.WriteElementString("BuildingType", CStr(Me.BuildingType))
            xmlWrite.WriteElementString("DamageAnalysisMode", CStr(Me.DamageAnalysisMode))
            xmlWrite.WriteElementString("DSindex", CStr(Me.DSindex))
            xmlWrite.WriteElementString("eCrit", CStr(Me.eCrit))
            xmlWrite.WriteElementString("ExtWallCritMatIndex", CStr(Me.ExtWallCritMatIndex))
            Wall2.WriteListToXML(xmlWrite, Me.Walls, "Walls")
            ' Each result block is left out when it is Nothing, so a reader must accept files
            ' without these elements.
            If Me.CategoryScore IsNot Nothing Then
                Me.CategoryScore.WriteToXML(xmlWrite, "BuildingScoreClassification", "ScoreClassification")
            End If
            If Me.BasicDisplacementLimits IsNot Nothing Then
                Me.BasicDisplacementLimits.WriteToXML(xmlWrite, "EN_549frankenBHparams", "Basic_Displacement_Limits")
            End If
            If Me.StrainActionLimits IsNot Nothing Then
                Me.StrainActionLimits.WriteToXML(xmlWrite, "EN_549frankenBHparams", "StrainBasedAction")
            End If
            If Me.WallDamageSummary IsNot Nothing Then
                Me.WallDamageSummary.WriteToXML(xmlWrite, "WallDamageSummary", "WallDamage")
            End If
            If Me.DamageStageCosts IsNot Nothing Then
                BuildingDamageCosts.CostAtStrain.WriteXMLlist(xmlWrite, Me.DamageStageCosts, "DamageStageCosts")
            End If

            ' This closes "OneBh", so every nested writer above must leave its own elements
            ' balanced.
            xmlWrite.WriteEndElement()
        End Sub

    End Class


End Module
