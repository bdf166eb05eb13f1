Imports System.Xml

Partial Friend Module TunnelData

#Region "Classes"
    Partial Public Class TunnelModel

        'Main properties

        ''' <summary>Reads the properties of one tunnel instance from XML nodes</summary>
        Public Sub ReadXML(ByRef NodeWithChildren As XmlNodeList)
            ' Clearing the seven collections first makes a read into an existing model replace
            ' those lists instead of appending to them. GasketOffsets and FireOptions are filled
            ' by helper readers below and are not cleared here.
            Regions.Clear()
            StageParam.Clear()
            AltStageParam.Clear()
            ExtraStageParam.Clear()
            Rings.Clear()
            Trains.Clear()
            InternalLineLoads.Clear()
            ' Elements with names not listed below fall through the Select and are ignored. CDbl,
            ' CInt and CBool use the current culture and throw on malformed text, which aborts the
            ' read and leaves the lists partly filled.
            For Each Node As XmlNode In NodeWithChildren       ' Loop through attributes in the node
                Select Case Node.LocalName
                    Case "Name" : Name = Node.InnerText
                    Case "Tag" : Tag = Node.InnerText
                    Case "x" : CenterX = CDbl(Node.InnerText)
                    Case "z" : BaseElevation = CDbl(Node.InnerText)
                    Case "WaterBoundaries" : WaterBoundaries = CInt(Node.InnerText)
                    Case "Rinter" : Rinter = CDbl(Node.InnerText)
                    Case "SectionTag" : SectionTag = Node.InnerText
                    Case "TBM_PROFILE_TAG" : TBM_PROFILE_TAG = Node.InnerText
                    Case "CalculateCrackWidths" : CalculateCrackWidths = CBool(Node.InnerText)
                    ' Each repeated child element adds one object, so element order in the XML
                    ' becomes list order. The lookups below depend on that order, because ties on
                    ' stage number go to the earlier entry.
                    Case "TunnelModelRegion"
                        Dim bla As New TunnelModelRegion : bla.ReadFromXML(Node.ChildNodes) : Regions.Add(bla)
                    Case "StageParam"
                        Dim bla As New TunnelInstanceStageProperties : bla.ReadXML(Node.ChildNodes) : StageParam.Add(bla)
                    Case "StaticParam"
                        ' StaticParam elements feed ExtraStageParam, which drives the stiffness
                        ' lookup. StageConstructionParam elements feed AltStageParam, which drives
                        ' the volume loss, consolidation, permeability and drained-state lookups.
                        Dim bla As New TunnelInstanceStageProperties : bla.ReadXML(Node.ChildNodes) : ExtraStageParam.Add(bla)
                    Case "StageConstructionParam"
                        Dim bla As New TunnelInstanceStageProperties : bla.ReadXML(Node.ChildNodes) : AltStageParam.Add(bla)
                    Case "TunnelRings2D"
                        Dim bla As New SegmentalJointTools.TunnelRing2D : bla.ReadXML(Node.ChildNodes) : Rings.Add(bla)
                    Case "GasketOffsets" : XmlStore.ReadDoubleListFromXML(Node, GasketOffsets)
                    Case "GasketRelaxationPercent" : GasketRelaxationPercent = CDbl(Node.InnerText)
                    Case "GasketMaxDXSLS" : GasketMaxDXSLS = CDbl(Node.InnerText)
                    Case "SpecifyTrackBaseRotation" : SpecifyTrackBaseRotation = CBool(Node.InnerText)
                    Case "UserDefinedTrackBaseRotation" : UserDefinedTrackBaseRotation = CDbl(Node.InnerText)
                    ' Trains and FireOptions hand the whole child list to shared readers that fill
                    ' the given lists.
                    Case "Trains" : RailwayModel.StageHolder.ReadXMLlist(Node.ChildNodes, Trains)
                    Case "FireOptions" : FireOption.ReadXMLlist(Node.ChildNodes, FireOptions)
                    Case "MinSegmentOffsetDX" : MinSegmentOffsetDX = CDbl(Node.InnerText)
                    Case "InternalLineLoads"
                        Dim bla As New LineLoad : bla.ReadXML(Node.ChildNodes) : InternalLineLoads.Add(bla)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Hit test: true as soon as the point lies in any region's clip region. Regions without a
        ''' clip region can never match.
        ''' </summary>
        Public Function IsDetected(ByRef x As Integer, ByRef y As Integer) As Boolean
            For Each item In Regions
                If item.Parameters.ClipRegion IsNot Nothing Then
                    If item.Parameters.ClipRegion.IsVisible(x, y) Then Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the positions in TunnelList of every tunnel hit at the point, in list order.
        ''' Both an empty input and a miss give Nothing rather than an empty list, so callers must
        ''' test for Nothing. Example: with three tunnels where only the first and third are hit,
        ''' the result is {0, 2}.
        ''' </summary>
        Public Shared Function ReturnDetectedTunnelList(ByRef X_ As Integer, ByRef Y_ As Integer, ByRef TunnelList As List(Of TunnelModel)) As List(Of Integer)
            If TunnelList.Count = 0 Then Return Nothing
            Dim detected As New List(Of Integer)
            ' Starting at -1 lets the increment at the top of the loop give 0 for the first item,
            ' so current matches the list position.
            Dim current As Integer = -1
            For Each item In TunnelList
                current += 1
                If item.IsDetected(X_, Y_) Then detected.Add(current)
            Next
            If detected.Count > 0 Then Return detected
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects the indices of the regions that contain the point, then reorders them so lining
        ''' regions come first. Returns Nothing when no region is hit.
        ''' </summary>
        Public Function ListOfDetectedRegions(ByRef x_ As Integer, ByRef y_ As Integer) As List(Of Integer)
            Dim detected As New List(Of Integer)
            Dim current As Integer = -1
            For Each item In Regions
                current += 1
                If item.Parameters.ClipRegion IsNot Nothing Then
                    If item.Parameters.ClipRegion.IsVisible(x_, y_) Then detected.Add(current)
                End If
            Next
            PrioritizeLinings(detected)

            If detected.Count > 0 Then Return detected
            Return Nothing
        End Function

        ''' <summary>
        ''' Stable partition done in place: indices of regions with Type 0 or 1 move to the front,
        ''' all others follow, and each group keeps its original order. Example: {3, 1, 4} with
        ''' region types 2, 0, 1 becomes {1, 4, 3}.
        ''' </summary>
        Public Sub PrioritizeLinings(ByRef list As List(Of Integer))
            Dim L As New List(Of Integer)
            Dim G As New List(Of Integer)
            For i = 0 To list.Count - 1
                If Regions(list(i)).Type = 0 Or Regions(list(i)).Type = 1 Then
                    L.Add(list(i))
                Else
                    G.Add(list(i))
                End If

            Next
            list.Clear() : For i = 0 To L.Count - 1 : list.Add(L(i)) : Next : For i = 0 To G.Count - 1 : list.Add(G(i)) : Next
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Keeps the first entry for each StageNumber and ModelArea pair and drops later repeats.
        ''' After every removal it jumps back to the top, because For bounds are fixed on entry and
        ''' the removal shifts the indices. Example: (1,A), (2,A), (1,A) leaves (1,A), (2,A).
        ''' </summary>
        Public Sub RemoveDuplicateStageParameters()
duplicates:
            If StageParam.Count > 1 Then
                For i = 0 To StageParam.Count - 2
                    For j = i + 1 To StageParam.Count - 1
                        If StageParam(i).StageNumber = StageParam(j).StageNumber And StageParam(i).ModelArea = StageParam(j).ModelArea Then
                            StageParam.RemoveAt(j)
                            GoTo duplicates
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Exact match only, with no fallback to earlier stages. When several entries share stage
        ''' n, the first in list order wins. Returns Nothing if none matches.
        ''' </summary>
        Public Function ReturnStagePropertiesAtStage(ByRef n As Integer) As TunnelInstanceStageProperties
            For Each item In StageParam
                If item.StageNumber = n Then
                    Return item
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Picks the AltStageParam entry with the highest stage number not above N among those with
        ''' hasActivateContraction set and a nonzero SoilLossPercent. Only when none qualifies does
        ''' it fall back to StageParam, using the same stage and soil-loss filter without the
        ''' contraction flag. Example: qualifying stages 2 and 5 with N = 4 give the stage 2 entry's
        ''' Clone.
        ''' </summary>
        Public Function ReturnApplicableVolumeLossStageProp(ByRef N As Integer) As TunnelInstanceStageProperties
            Dim max As Integer = -1
            Dim actualMax As Integer = -1

            If AltStageParam IsNot Nothing Then
                If AltStageParam.Count <> 0 Then

                    For i = 0 To AltStageParam.Count - 1
                        If AltStageParam(i).hasActivateContraction Then
                            ' VB evaluates "a > N = False" as "(a > N) = False", that is a <= N.
                            ' "SoilLossPercent = 0 = False" means the soil loss is nonzero.
                            If AltStageParam(i).StageNumber > N = False And AltStageParam(i).SoilLossPercent = 0 = False Then
                                ' The strict comparison keeps the earliest index when two entries
                                ' share a stage number.
                                If AltStageParam(i).StageNumber > max Then max = AltStageParam(i).StageNumber : actualMax = i
                            End If
                        End If
                    Next
                    If actualMax >= 0 Then Return (AltStageParam(actualMax).Clone)
                End If
            End If

            If StageParam Is Nothing Then Return Nothing
            If StageParam.Count = 0 Then Return Nothing

            ' max and actualMax reach this loop still at -1, because the earlier loop sets them
            ' only together and returns as soon as it finds a match.
            For i = 0 To StageParam.Count - 1
                If StageParam(i).StageNumber > N = False And StageParam(i).SoilLossPercent = 0 = False Then
                    If StageParam(i).StageNumber > max Then max = StageParam(i).StageNumber : actualMax = i
                End If
            Next
            If actualMax >= 0 Then
                Return StageParam(actualMax).Clone
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns nf + 1 multipliers, one for each stage 0..nf. The first pass takes each stage's
        ''' joint-stiffness factor, or 1.0 when no ExtraStageParam entry applies. The second pass
        ''' multiplies in a fire reduction at each stage where an active fire option with a positive
        ''' Factor applies.
        ''' </summary>
        Public Function ReturnApplicableStiffnessAdjustmentFactorsForAllStages(ByRef nf As Integer, ByRef pp As SummaryTableBuilder.DesignSection, ByRef afp As CountryLookup.ProjectModel) As List(Of Double)
            Dim g As New List(Of Double)
            For i = 0 To nf
                Dim tu As TunnelData.TunnelInstanceStageProperties = ReturnApplicableStiffnessStageProp(i)
                If tu Is Nothing Then
                    g.Add(1.0)
                Else
                    g.Add(ReturnStiffnessAdjustment(tu))
                End If
            Next

            'Fire adjusted stiffness:
            For nn = 0 To nf
                Dim hh As FireOption = FireOption.ReturnLastPropertiesAtStage(nn, FireOptions)
                Dim heatedPerimeter As Double = 0
                If hh IsNot Nothing Then

                    If hh.IsActive And hh.Factor > 0 Then
                        heatedPerimeter = hh.Factor
                        Dim SegNum As Integer = 0
                        ' The segment result used is the last one if any region after the first
                        ' has DescriptionType 1, and the first one otherwise. Region 0 is never
                        ' examined.
                        If Regions.Count > 1 Then
                            For i = 1 To Regions.Count - 1
                                If Regions(i).DescriptionType = 1 Then
                                    SegNum = SegmentResults.Count - 1
                                    Exit For
                                End If
                            Next
                        End If

                        Dim FireAdjPerimeter As New FormulaFormatting.FractionBuilder

                        Dim Reduction As Double = TunnelData.ReturnFireAdjustedStiffnessMultiplier(nn, pp, SegmentResults(SegNum), FireAdjPerimeter, afp, heatedPerimeter)

                        ' The floor limits a fire reduction to at most 90 percent. Example: a
                        ' returned 1e-06 becomes 0.1, so a stage factor of 0.8 becomes 0.08
                        ' instead of practically zero.
                        Reduction = Math.Max(Reduction, 0.1) ' filter a reduction of 1e-06 or 0.00000000000000 appearing from nowhere

                        g(nn) *= Reduction

                    End If

                End If
            Next

            Return g
        End Function

        ''' <summary>
        ''' Mode 0 and unknown modes give 1, and mode 1 gives the user value. Mode 2 gives
        ''' min(StiffnessJointsPercent/100 + (15/Njoints)^0.33, 1). Example: 0 percent with 30
        ''' joints gives 0.5^0.33 ≈ 0.796, and the default 100 percent always caps at 1. With
        ''' Njoints = 0 the division yields infinity, so the result is 1.
        ''' </summary>
        Public Function ReturnStiffnessAdjustment(ByRef Rex As TunnelInstanceStageProperties) As Double
            Select Case Rex.StiffnessAdjustmentMode
                Case 0
                    Return 1
                Case 1
                    Return Rex.UserStiffnessAdjust
                Case 2
                    Return Math.Min(Rex.StiffnessJointsPercent / 100 + (15 / Rex.Njoints) ^ 0.33, 1)
                Case Else
                    Return 1
            End Select
        End Function

        ''' <summary>
        ''' Gathers the indices of ExtraStageParam entries with stage not above N and uses the value
        ''' that List_FindMAX returns for that index list directly as the index of the entry to
        ''' clone.
        ''' </summary>
        Public Function ReturnApplicableStiffnessStageProp(ByRef N As Integer) As TunnelInstanceStageProperties
            Dim max As Integer = -1

            If ExtraStageParam IsNot Nothing Then
                If ExtraStageParam.Count > 0 Then
                    Dim dummy As New List(Of Integer)
                    For i = 0 To ExtraStageParam.Count - 1
                        If ExtraStageParam(i).StageNumber <= N Then dummy.Add(i)
                    Next
                    If dummy.Count > 0 Then max = GeometryHelpers.List_FindMAX(dummy)
                    If max >= 0 Then
                        Return ExtraStageParam(max).Clone
                    End If
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' A tunnel counts as active at stage n if at least one of its regions is.
        ''' </summary>
        Public Function IsActive(ByRef n As Integer) As Boolean
            For Each item In Regions
                If item.IsActive(n) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same selection rule as the volume loss lookup: among AltStageParam entries flagged with
        ''' a user-defined consolidation time, it takes the one with the highest stage number not
        ''' above n. Returns Nothing when none qualifies.
        ''' </summary>
        Public Function ReturnApplicableConsolidationStageProp(ByRef n As Integer) As TunnelInstanceStageProperties
            ' Check the consolidation boolean to determine whether ConsolidationDuration is used or whether it should be determined from the total PartialDrainage duration
            If AltStageParam Is Nothing Then Return Nothing
            If AltStageParam.Count = 0 Then Return Nothing

            Dim max As Integer = -1
            Dim actualMax As Integer = -1

            For i = 0 To AltStageParam.Count - 1
                If AltStageParam(i).StageNumber > n = False And AltStageParam(i).HasUserDefinedConsolidationTime = True Then
                    If AltStageParam(i).StageNumber > max Then max = AltStageParam(i).StageNumber : actualMax = i
                End If
            Next

            If actualMax >= 0 Then
                Return AltStageParam(actualMax).Clone
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Among AltStageParam entries flagged with a user-specified permeability, takes the one
        ''' with the highest stage number not above n. Earlier entries win ties.
        ''' </summary>
        Public Function ReturnApplicablePermeabilityStageProp(ByRef n As Integer) As TunnelInstanceStageProperties
            If AltStageParam Is Nothing Then Return Nothing
            If AltStageParam.Count = 0 Then Return Nothing

            Dim max As Integer = -1
            Dim actualMax As Integer = -1

            For i = 0 To AltStageParam.Count - 1
                If AltStageParam(i).StageNumber > n = False And AltStageParam(i).HasUserSpecifiedPermeability = True Then
                    If AltStageParam(i).StageNumber > max Then max = AltStageParam(i).StageNumber : actualMax = i
                End If
            Next

            If actualMax >= 0 Then
                Return AltStageParam(actualMax).Clone
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Scans stages 0..n inclusive and returns the first stage at which any region is active.
        ''' Returns -1 if none is active through n.
        ''' </summary>
        Public Function GetFistStageActivated(ByRef n As Integer) As Integer
            For i = 0 To n

                If IsActive(i) = True Then Return i

            Next
            Return -1
        End Function

        ''' <summary>
        ''' Starts from the permeability of the tunnel section matching SectionTag. A permeability
        ''' stage entry applicable at N overrides it.
        ''' </summary>
        Public Function GetPermeabilityAtStage(ByRef N As Integer, ByRef sg As SummaryTableBuilder.DesignSection, ByRef Sections As List(Of TunnelData.TunnelSection)) As Double
            Dim K As Double = TunnelSection.ReturnBasedOnTag(SectionTag, Sections).Permeability 'default option

            Dim s As TunnelInstanceStageProperties = ReturnApplicablePermeabilityStageProp(N)
            If s IsNot Nothing Then K = s.Permeability

            Return K
        End Function

        ''' <summary>
        ''' Returns 0 when the start stage Nx is after N. Otherwise the value is the total stage
        ''' duration from Nx to N, replaced by the user consolidation time of an applicable entry at
        ''' N.
        ''' </summary>
        Public Function GetStageConsolidationTimeAtStage(ByRef Nx As Integer, ByRef N As Integer, ByRef sg As SummaryTableBuilder.DesignSection, ByRef Sections As List(Of TunnelData.TunnelSection)) As Double
            If Nx > N Then Return 0 'causality
            Dim Z As Double = sg.TotalStageDuration(Nx, N)

            Dim s As TunnelInstanceStageProperties = ReturnApplicableConsolidationStageProp(N)
            If s IsNot Nothing Then Z = s.ConsolidationTime
            Return Z
        End Function

        ''' <summary>
        ''' Returns True when no AltStageParam entry applies at stage n.
        ''' </summary>
        Public Function TreatAsPermeable(ByRef n As Integer) As Boolean
            Dim s = ReturnApplicableTreatAsDrainedStageProp(n)
            If s IsNot Nothing Then Return s.TreatAsPermeable
            Return True
        End Function

        ''' <summary>
        ''' Returns 0 when no entry applies, not the field default of 100.
        ''' </summary>
        Public Function TreatAsPermeableDrawDownPercent(ByRef n As Integer) As Double
            Dim s = ReturnApplicableTreatAsDrainedStageProp(n)
            If s IsNot Nothing Then Return s.DrawDownPercent
            Return 0
        End Function

        ''' <summary>
        ''' Only entries with TreatAsPermeable set are candidates. Among them, it takes the one with
        ''' the highest stage not above n.
        ''' </summary>
        Public Function ReturnApplicableTreatAsDrainedStageProp(ByRef n As Integer) As TunnelInstanceStageProperties
            If AltStageParam Is Nothing Then Return Nothing
            If AltStageParam.Count = 0 Then Return Nothing

            Dim max As Integer = -1
            Dim actualMax As Integer = -1

            For i = 0 To AltStageParam.Count - 1
                If AltStageParam(i).StageNumber > n = False And AltStageParam(i).TreatAsPermeable = True Then
                    If AltStageParam(i).StageNumber > max Then max = AltStageParam(i).StageNumber : actualMax = i
                End If
            Next

            If actualMax >= 0 Then
                Return AltStageParam(actualMax).Clone
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' The extent always includes CenterX, so with no regions GetMaxX and GetMinX both return
        ''' CenterX and the width is 0.
        ''' </summary>
        Public Function GetMaxX() As Double
            Dim maximum As Double = CenterX
            For Each mr In Regions
                maximum = Math.Max(maximum, mr.GetMaxX)
            Next
            Return maximum
        End Function

        Public Function GetMinX() As Double
            Dim minimum As Double = CenterX
            For Each mr In Regions
                minimum = Math.Min(minimum, mr.GetMinX)
            Next
            Return minimum
        End Function


#End Region

    End Class

#End Region

End Module
