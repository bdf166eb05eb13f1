Imports DeepEx
Imports System.Xml
Imports Newtonsoft.Json
Imports GroupBox = System.Windows.Forms.GroupBox

Partial Module SummaryTableBuilder

    ' Image indexes of the stage-assumption tree nodes; numbered in the order the routines below use them.
    Private Enum SAP_TreeNodeImageIndex
        ''' <summary>
        ''' Loading (0) marks the assumptions node and is also the base that the calculation-method
        ''' node adds its water-data mode to, so modes 1 to 4 land on indexes 1 to 4.
        ''' </summary>
        Loading = 0
        Spring_Active = 1
        SoilSpring = 2
        SoilLink = 3
        LineLoad_Active = 4
        LineLoad2_Active = 5
    End Enum

    ''' <summary>
    ''' Rebuilds the children of one stage node, reached as
    ''' Nodes(0).Nodes(row).Nodes(0).Nodes(stage). The assumptions node goes at position 0 and the
    ''' calculation-method node at position 1. Then come the supports, surcharges and line loads, in
    ''' that order, one node for each item whose state needs showing at this stage. The tags
    ''' "Assumptions_n", "CalculationMethod", "boundary_n", "surcharge_n" and "LineLoad_n" record
    ''' each node's kind and item index.
    ''' </summary>
    Public Sub Update_GenTreeStageAssumptions(ByRef tmpROWi As Integer, ByRef tmpSTGi As Integer, ByRef tmpDS() As DesignSection, ByRef myTree As TreeView)
        Dim myText As String
        Dim nodeImageIndex As Integer
        Try
            ' Children are removed from the last to the first, so each Remove leaves the indexes
            ' still to visit unchanged. Any exception while clearing, such as a missing row or
            ' stage node, is swallowed.
            For i = myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Count - 1 To 0 Step -1
                myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(i).Remove()
            Next
        Catch ex As Exception

        End Try
        Dim myStage = tmpDS(tmpROWi).Stages(tmpSTGi)
        ' Once the clearing loop has emptied the collection, this text becomes child 0, which the
        ' next three lines address directly.
        myText = GET_ClassicalAssumptions(myStage, "")
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Add(myText)
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(0).ImageIndex = SAP_TreeNodeImageIndex.Loading
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(0).SelectedImageIndex = SAP_TreeNodeImageIndex.Loading
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(0).Tag = "Assumptions_" & CStr(tmpSTGi)
        nodeImageIndex = SAP_TreeNodeImageIndex.Loading
        ' Each water-data mode from 1 to 4 picks one of two labels, chosen by whether
        ' UnitConversions.StageCount differs from 1. Its image index is Loading plus the mode, so
        ' mode 3 gives index 3. For any other mode, myText keeps the assumptions text from above
        ' and the image stays Loading.
        Select Case tmpDS(tmpROWi).Stages(tmpSTGi).WaterData.Mode
            Case Is = 1
                If UnitConversions.StageCount <> 1 Then
                    myText = "IPD/OT 2017 (AASHTO LRFD 2020)"
                Else
                    myText = "IPD/OT 2017 (AASHTO LRFD 2015)"
                End If
                nodeImageIndex = nodeImageIndex + 1
            Case Is = 2
                If UnitConversions.StageCount <> 1 Then
                    myText = "Ralnelor-LLC 1978 (AASHTO LRFD 2020)"
                Else
                    myText = "Ralnelor-LLC 1978 (AASHTO LRFD 2015)"
                End If
                nodeImageIndex = nodeImageIndex + 2
            Case Is = 3
                If UnitConversions.StageCount <> 1 Then
                    myText = "Lunne, et al. 2001 (AASHTO LRFD 2020)"
                Else
                    myText = "Lunne, et al. 2001 (AASHTO LRFD 2015)"
                End If

                nodeImageIndex = nodeImageIndex + 3
            Case Is = 4
                If UnitConversions.StageCount <> 1 Then
                    myText = "SHANSEP 1995 (AASHTO LRFD 2020)"
                Else
                    myText = "SHANSEP 1995 (AASHTO LRFD 2015)"
                End If
                nodeImageIndex = nodeImageIndex + 4
        End Select
        ' Z is rounded to two decimals for display, so 12.3456 reads "L_ref=12.35".
        myText = myText & ": L_ref=" & CStr(Math.Round(tmpDS(tmpROWi).Stages(tmpSTGi).WaterData.Z, 2))
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Add(myText)
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(1).ImageIndex = nodeImageIndex
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(1).SelectedImageIndex = nodeImageIndex
        myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(1).Tag = "CalculationMethod"

        'Add sections to tree
        Dim plyrTemp As Integer
        'Add supports
        Try
            ' Each group (supports, surcharges, line loads) has its own Try. An exception ends the
            ' rest of that group, but the following groups are still added. An item whose text
            ' comes back empty, or Nothing, which VB compares equal to "", gets no node.
            For plyrTemp = 0 To tmpDS(tmpROWi).Anchors3.Count - 1
                myText = ""
                myText = Get_SupportStageTreeText(tmpROWi, tmpSTGi, plyrTemp, tmpDS)
                If myText <> "" Then
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Add(myText)
                    nodeImageIndex = 0
                    ' An active support's image is Spring_Active plus its pile Type, so Type 0
                    ' gives 1 and Type 1 gives 2. An inactive support keeps index 0. It only gets
                    ' a node at a stage where it has just been disabled.
                    If tmpDS(tmpROWi).Anchors3(plyrTemp).MyPile.IsActive(tmpSTGi) = True Then nodeImageIndex = SAP_TreeNodeImageIndex.Spring_Active + tmpDS(tmpROWi).Anchors3(plyrTemp).MyPile.Type
                    ' The node just added is the last child, so its index is Count - 1. The
                    ' surcharge and line-load loops use the same pattern.
                    Dim upperBound = myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Count - 1
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).ImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).SelectedImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).Tag = "boundary_" & CStr(plyrTemp)
                    myText = ""
                End If
            Next plyrTemp
        Catch ex As Exception

        End Try
        'Add surcharges
        Try
            For plyrTemp = 0 To tmpDS(tmpROWi).Surcharges.Count - 1
                myText = ""
                myText = Get_SurchargeStageTreeText(tmpROWi, tmpSTGi, plyrTemp, tmpDS)
                If myText <> "" Then
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Add(myText)
                    nodeImageIndex = 0
                    ' An active surcharge gets SoilSpring when IsOnWall is set and SoilLink
                    ' otherwise. A surcharge listed because it was just disabled keeps index 0.
                    If tmpDS(tmpROWi).Surcharges(plyrTemp).Stages(tmpSTGi).IsActive = True Then
                        If tmpDS(tmpROWi).Surcharges(plyrTemp).IsOnWall Then
                            nodeImageIndex = SAP_TreeNodeImageIndex.SoilSpring
                        Else
                            nodeImageIndex = SAP_TreeNodeImageIndex.SoilLink
                        End If
                    End If
                    Dim upperBound = myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Count - 1
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).ImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).SelectedImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).Tag = "surcharge_" & CStr(plyrTemp)
                    myText = ""
                End If
            Next plyrTemp
        Catch ex As Exception

        End Try
        'Add lateral loads
        Try
            For plyrTemp = 0 To tmpDS(tmpROWi).LineLoads.Count - 1
                myText = ""
                myText = Get_LineLoadStageTreeText(tmpROWi, tmpSTGi, plyrTemp, tmpDS)
                If myText <> "" Then
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Add(myText)
                    nodeImageIndex = 0

                    ' Line loads follow the surcharge scheme: LineLoad_Active for loads on the
                    ' wall, LineLoad2_Active for the rest, and 0 for a load that was just
                    ' disabled.
                    If tmpDS(tmpROWi).LineLoads(plyrTemp).IsActive(tmpSTGi) = True Then
                        If tmpDS(tmpROWi).LineLoads(plyrTemp).IsOnWall Then
                            nodeImageIndex = SAP_TreeNodeImageIndex.LineLoad_Active
                        Else
                            nodeImageIndex = SAP_TreeNodeImageIndex.LineLoad2_Active
                        End If
                    End If
                    Dim upperBound = myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes.Count - 1
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).ImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).SelectedImageIndex = nodeImageIndex
                    myTree.Nodes(0).Nodes(tmpROWi).Nodes(0).Nodes(tmpSTGi).Nodes(upperBound).Tag = "LineLoad_" & CStr(plyrTemp)
                    myText = ""
                End If
            Next plyrTemp
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the support's line for a stage, or Nothing when none is needed. At stage 0 only
    ''' enabled supports are listed. At later stages a support is listed only when its IsActive flag
    ''' differs from the previous stage. For example, a support active at stages 0 and 1 and
    ''' inactive at 2 yields "ENABLED" at stage 0, nothing at 1 and "DISABLED" at 2. The spring
    ''' value Z is shown rounded to three decimals.
    ''' </summary>
    Public Function Get_SupportStageTreeText(ByRef rowI As Integer, ByRef stgI As Integer, ByRef boundaryI As Integer, ByRef mySTGarray() As DesignSection) As String
        Dim myText As String = ""
        ' Any exception, such as an index outside Anchors3 or outside the pile's IsActive flags,
        ' is swallowed and leaves the result empty.
        Try
            If stgI = 0 Then
                If mySTGarray(rowI).Anchors3(boundaryI).MyPile.IsActive(stgI) = True Then
                    myText = "run " & CStr(boundaryI) & ": ENABLED...k=" & CStr(Math.Round(mySTGarray(rowI).Anchors3(boundaryI).MyPile.Z, 3))
                End If
            Else
                myText = ""
                If mySTGarray(rowI).Anchors3(boundaryI).MyPile.IsActive(stgI) <> mySTGarray(rowI).Anchors3(boundaryI).MyPile.IsActive(stgI - 1) Then
                    If mySTGarray(rowI).Anchors3(boundaryI).MyPile.IsActive(stgI) = True Then
                        myText = "run " & CStr(boundaryI) & ": ENABLED...k=" & CStr(Math.Round(mySTGarray(rowI).Anchors3(boundaryI).MyPile.Z, 3))
                    Else
                        myText = "run " & CStr(boundaryI) & " DISABLED..."
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' When the text is empty the function ends without Return and yields Nothing, which the
        ' callers' <> "" test treats the same as an empty string.
        If myText <> "" Then Return myText
    End Function
    ''' <summary>
    ''' Labels the stage's water-data mode (1 to 4), choosing one of two texts by whether
    ''' UnitConversions.StageCount differs from 1. It then appends ": z=" with WaterData.Z rounded
    ''' to two decimals, so 4.567 becomes "z=4.57".
    ''' </summary>
    Public Function Get_WaterStageTreeText(ByRef rowI As Integer, ByRef stgI As Integer, ByRef boundaryI As Integer, ByRef mySTGarray() As DesignSection) As String

        Dim myText As String
        Dim nodeImageIndex As Integer = SAP_TreeNodeImageIndex.Loading
        Select Case mySTGarray(rowI).Stages(stgI).WaterData.Mode
            Case Is = 1
                If UnitConversions.StageCount <> 1 Then
                    myText = "Groundwater Table"
                Else
                    myText = "Legacy: RESLOAP"
                End If
                nodeImageIndex = nodeImageIndex + 1
            Case Is = 2
                If UnitConversions.StageCount <> 1 Then
                    myText = "Hydrostatic Table"
                Else
                    myText = "Legacy: ELSEPARATOR"
                End If
                nodeImageIndex = nodeImageIndex + 2
            Case Is = 3
                If UnitConversions.StageCount <> 1 Then
                    myText = "Seepage Analysis (to-be-defined...)"
                Else
                    myText = "Legacy: Seepage (to-be-defined...)"
                End If
                nodeImageIndex = nodeImageIndex + 3
            Case Is = 4
                If UnitConversions.StageCount <> 1 Then
                    myText = "Soil Movement (not yet implemented)"
                Else
                    myText = "Legacy: UploadedSinusoid (not yet implemented)"
                End If
                nodeImageIndex = nodeImageIndex + 4
        End Select
        myText = myText & ": z=" & CStr(Math.Round(mySTGarray(rowI).Stages(stgI).WaterData.Z, 2))
        If myText <> "" Then Return myText
    End Function
    ''' <summary>
    ''' Uses the same enabled/changed rule as supports, but the flag and values come from the
    ''' surcharge's own per-stage record: this stage's qZ1 and qX1, rounded to three decimals.
    ''' Enabled lines start with the bare index, while disabled ones read "surcharge n DISABLED...".
    ''' </summary>
    Public Function Get_SurchargeStageTreeText(ByRef rowI As Integer, ByRef stgI As Integer, ByRef surchargeI As Integer, ByRef mySTGarray() As DesignSection) As String
        Dim myText As String
        ' Stage 0 has no earlier stage to compare with, so only an active surcharge produces text.
        ' An inactive one leaves myText unassigned and the function returns Nothing.
        If stgI = 0 Then
            If mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).IsActive = True Then
                myText = CStr(surchargeI) & ": ENABLED... z=" & CStr(Math.Round(mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).qZ1, 3)) & ", x=" & CStr(Math.Round(mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).qX1, 3))
            End If
        Else
            myText = ""
            If mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).IsActive <> mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI - 1).IsActive Then
                If mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).IsActive = True Then
                    myText = CStr(surchargeI) & ": ENABLED... z=" & CStr(Math.Round(mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).qZ1, 3)) & ", x=" & CStr(Math.Round(mySTGarray(rowI).Surcharges(surchargeI).Stages(stgI).qX1, 3))
                Else
                    myText = "surcharge " & CStr(surchargeI) & " DISABLED..."
                End If
            End If
        End If
        If myText <> "" Then Return myText
    End Function
    ''' <summary>
    ''' Line loads keep per-stage data in arrays indexed by stage: IsActive(stg), PzLoads(stg) and
    ''' PxLoads(stg). The enabled/changed rule is the same as for surcharges. A load that becomes
    ''' active at stage 2 with PzLoads(2)=10.12345 reads "n: ENABLED... z=10.123, x=...".
    ''' </summary>
    Public Function Get_LineLoadStageTreeText(ByRef rowI As Integer, ByRef stgI As Integer, ByRef LineLoadI As Integer, ByRef mySTGarray() As DesignSection) As String
        Dim myText As String
        If stgI = 0 Then
            If mySTGarray(rowI).LineLoads(LineLoadI).IsActive(stgI) = True Then
                myText = CStr(LineLoadI) & ": ENABLED... z=" & CStr(Math.Round(mySTGarray(rowI).LineLoads(LineLoadI).PzLoads(stgI), 3)) & ", x=" & CStr(Math.Round(mySTGarray(rowI).LineLoads(LineLoadI).PxLoads(stgI), 3))
            End If
        Else
            myText = ""
            If mySTGarray(rowI).LineLoads(LineLoadI).IsActive(stgI) <> mySTGarray(rowI).LineLoads(LineLoadI).IsActive(stgI - 1) Then
                If mySTGarray(rowI).LineLoads(LineLoadI).IsActive(stgI) = True Then
                    myText = CStr(LineLoadI) & ": ENABLED... z=" & CStr(Math.Round(mySTGarray(rowI).LineLoads(LineLoadI).PzLoads(stgI), 3)) & ", x=" & CStr(Math.Round(mySTGarray(rowI).LineLoads(LineLoadI).PxLoads(stgI), 3))
                Else
                    myText = "Surcharge " & CStr(LineLoadI) & " DISABLED..."
                End If
            End If
        End If
        If myText <> "" Then Return myText
    End Function




    ''' <summary>
    ''' Writes the whole project as one "HelixPile" element, with the running application's version
    ''' as its Version attribute and one child block per part in the order below. It writes no
    ''' document declaration and does not close the writer, so the caller starts and ends the
    ''' document. GetFromXML picks children by element name, not by position.
    ''' </summary>
    Public Sub WriteProjectToXML(ByRef toXML As XmlWriter)
        'set the project info, run by row
        toXML.WriteStartElement("HelixPile")
        toXML.WriteAttributeString("Version", My.Application.Info.Version.ToString)
        ProjectInfoHelper.ProjectInfoToXML(toXML, CountryLookup.Project3D.GeneralInfo, "GeneralInfo", "General Info")
        BoringHelpers.Boring.WriteBoringsToXML(toXML, CountryLookup.Project3D.Borings, "Borings")
        WriteHelicalsectionsToXML(toXML, CountryLookup.HelicalAnchors, "Helicals")
        WritenNonHelicalsectionsToXML(toXML, CountryLookup.NonHelicalSections, "NonHelicals")

        EarthPressure.WriteSoilsToXML(toXML, CountryLookup.Project3D.Sleeves, "Soils")
        EarthPressure.WriteTimeHistoriesToXML(toXML, "TimeHistories")
        writeDeckSectionsToXml(toXML, AppState.DeckSections.sections, "sections")
        MaterialRoutines.MaterialsToXML(toXML, CountryLookup.Project3D.Concrete, "Concrete")
        MaterialRoutines.MaterialsToXML(toXML, CountryLookup.Project3D.RebarSteel, "RebarSteel")
        MaterialRoutines.MaterialsToXML(toXML, CountryLookup.Project3D.Steel, "Metal")
        MaterialRoutines.MaterialsToXML(toXML, CountryLookup.Project3D.StructuralMaterials, "OtherMaterials")
        MaterialLibrary.Laminate.WriteMaterialsToXML(toXML, CountryLookup.Project3D.GFRP_Materials)
        ' Project-wide SPT, CPT, DCP and load-test records are written through the first design
        ' section, so DesignSections(0) must exist at this point.
        WriteAllDesignSectionsToXML(toXML, CountryLookup.DesignSections(), "PierSectionPropertyRecords")
        CountryLookup.DesignSections(0).WriteAllSPTrecordsToXML(toXML)
        CountryLookup.DesignSections(0).WriteAllCPTrecordsToXML(toXML)
        CountryLookup.DesignSections(0).WriteAllDCPrecordsToXML(toXML)
        SptAnalysis.Analysis.WriteToXML(toXML, "PileAnalysisProfile")
        ' A fresh CriterionSettings (and below, a TorqueFactorProfile) is created only to call its
        ' writer; the data written are the shared CodeTables tables passed in.
        Dim settlementCriteria As New FailureCriteria.CriterionSettings
        settlementCriteria.WritePileSettlementAcceptanceToXML(toXML, CodeTables.PileSettlementCriteria, "PileSettlementAcceptance")
        ' The report template is written only when one is set, so a project without it simply
        ' lacks that element.
        If FRM_Reports.defaultTemplate IsNot Nothing Then
            FRM_Reports.defaultTemplate.writeXML(toXML)
        End If
        CountryLookup.DesignSections(0).WriteAllLoadTestrecordsToXML(toXML, CountryLookup.Project3D)
        CountryLookup.DesignSections(0).WriteAllLateralLoadTestrecordsToXML(toXML, CountryLookup.Project3D)
        Dim torqueProfile As New CodeTables.TorqueFactorProfile
        torqueProfile.WriteInstallationFactorsToXML(toXML, CodeTables.TorqueFactorProfiles, "InstallationFactors")
        CodeTables.PileHandler.WriteToXML(toXML, "PileDrivabilityOfSection")

        PileProfileModule.AnalysisProfile.WriteProfilesToXML(toXML, "PileAnalysisProfile", PileProfileModule.PileAnalysisProfiles)
        CountryLookup.Project3D.WriteToXML(toXML, "Family", SS.Port_Facility)
        ' Closes the "HelixPile" element opened at the top. Each writer above must leave its own
        ' elements balanced for the block to nest correctly.
        toXML.WriteEndElement() 'close project

    End Sub


End Module
