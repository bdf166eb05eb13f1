Partial Module TunnelData
    Partial Public Class LiningSegment 'General Surface Definition insitu or excavation or any surface cut from the existing terrain . MUCH MORE GENERAL
        ' 4 For Miscellaneous Layer

        Function Clone() As LiningSegment 'CLONE OF THE OUTER LINING MUST HAVE THREE GEOMORPHICS STATES EACH HAS ITS STAGE NUMBER
            ' Builds a copy whose outline and each cut are cloned through their own Clone methods,
            ' so later moves or stage edits on the copy do not reach this segment's perimeters.
            ' The centre line is copied through PlanPath.Clone only when one exists.
            Dim val As New LiningSegment
            val.Name = Name
            val.Type = Type
            val.Outline = Outline.Clone
            val.LiningSectionIndex = LiningSectionIndex
            For Each c In Cuts
                val.Cuts.Add(c.Clone)
            Next
            If LiningCenterLine IsNot Nothing Then
                val.LiningCenterLine = PlanPath.Clone(LiningCenterLine)
            End If
            Return val
        End Function

        ''' <summary>
        ''' Shifts every geometric part by the same offset: the outline plan, the optional centre
        ''' line and each cut plan, so their relative positions stay fixed. Stage lists are not
        ''' touched.
        ''' </summary>
        Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            Outline.Plan.Transpose(dx, dy, dz)
            If LiningCenterLine IsNot Nothing Then
                LiningCenterLine.Transpose(dx, dy, dz)
            End If

            For Each c In Cuts
                c.Plan.Transpose(dx, dy, dz)
            Next
        End Sub

        ''' <summary>
        ''' Passes the same angle and point Cp to the outline, each cut and the centre line if
        ''' present, so all parts are projected consistently with one another.
        ''' </summary>
        Public Sub ProjectToDirectionAngle(deg As Double, ByRef Cp As SlabReinforcement.SlabPoint)
            'INPUT RADIAN Deg MUST BE MEASURED FROM  +X AXIS
            Outline.ProjectToDirectionAngle(deg, Cp)
            For Each c In Cuts
                c.ProjectToDirectionAngle(deg, Cp)
            Next
            If LiningCenterLine IsNot Nothing Then LiningCenterLine.ProjectToDirectionAngle(deg, Cp)
        End Sub
        ''' <summary>
        ''' Passes the same target area, angle and point to the outline, every cut and the optional
        ''' centre line.
        ''' </summary>
        Sub Resize(ByRef Harea As Double, ByRef ang As Double, ByRef Cp As SlabReinforcement.SlabPoint)
            Outline.Resize(Harea, ang, Cp)
            For Each c In Cuts
                c.Resize(Harea, ang, Cp)
            Next
            If LiningCenterLine IsNot Nothing Then
                LiningCenterLine.Resize(Harea, ang, Cp)
            End If
        End Sub
        ''' <summary>
        ''' Chooses how stages are generated for this segment. n is the running stage counter shared
        ''' with the caller and comes back advanced past the stages used.
        ''' </summary>
        Sub SetStageSequence(ByRef n As Integer, method As Integer, SuperSetMethod As Boolean, PressureThisLayer As Double, ByRef UseVolumeLoss As Boolean, ByRef VolumeLos As Double, InstallTemplate As Integer, Optional Linings As TunnelStages.ConstructionStage = Nothing)
            Dim methodToUse = method
            ' This is a nested single-line If, so the Else belongs to the inner test. Method 1
            ' falls back to method 0 when no construction stage model is given. Any other method
            ' value passes through unchanged, and values other than 0 and 1 add no stages.
            If method = 1 Then If Linings IsNot Nothing Then methodToUse = 1 Else methodToUse = 0
            Select Case methodToUse
                Case 0
                    ' Trace for n = 3: the outline is excavated at stage 3 and, because True is
                    ' passed as SuperSetMethod, n moves to 4. The caller's SuperSetMethod flag is
                    ' passed on as the internal-pressure switch for this outline only.
                    AddExcavationStage(n, Outline, True, SuperSetMethod, PressureThisLayer, UseVolumeLoss, VolumeLos)
                    If Cuts.Count > 0 Then
                        For Each cut In Cuts
                            ' 1 = 0 evaluates to False, so cut excavations do not advance n and
                            ' carry no internal pressure. With n = 4 from the example, every cut
                            ' is excavated at stage 4.
                            AddExcavationStage(n, cut, 1 = 0, False, 0.0, UseVolumeLoss, VolumeLos)
                        Next
                    End If
                    ' The lining is activated at the same stage as the cuts (4 in the example),
                    ' and n then advances, returning 5 to the caller.
                    AddOuterLiningActivation(n, Outline, True)
                Case 1
                    AddStagesFromTunnelInstallTemplate(n, Linings, InstallTemplate)
                Case Else
                    'NO STAGES IN THE TURKISH METHOD
            End Select

        End Sub
        ''' <summary>
        ''' Appends one inactive (StageActiveState 0) entry numbered n to the perimeter. Pressure
        ''' and volume loss are written only when their switches are on; otherwise they keep the
        ''' Stage defaults. n is incremented only when SuperSetMethod is True, which lets callers
        ''' place several entries in one stage.
        ''' </summary>
        Sub AddExcavationStage(ByRef n As Integer, ByRef fc As ExtractionPerimeter, ByRef SuperSetMethod As Boolean, UseInternalPressure As Boolean, InternalPessureThisLayer As Double,
                               ByRef UseVolumeLoss As Boolean, ByRef VolumeLos As Double)
            'Stage Properties
            Dim newST As New StageFunctions.Stage
            newST.StageActiveState = 0
            newST.StageNumber = n
            If UseInternalPressure Then
                newST.UseInternalPressure = True
                newST.InternalPressure = InternalPessureThisLayer
            End If
            If UseVolumeLoss Then
                newST.UseVolumeLoss = True
                newST.VolumeLossPercent = VolumeLos
            End If
            fc.StageProperties.Add(newST)
            If SuperSetMethod Then n += 1
        End Sub
        ''' <summary>
        ''' Same pattern as AddExcavationStage, but the entry is marked active (state 1) and carries
        ''' no pressure or volume loss settings.
        ''' </summary>
        Sub AddOuterLiningActivation(ByRef n As Integer, ByRef fc As ExtractionPerimeter, ByRef SuperSetMethod As Boolean) 'TRANSLATES AN INITIAL STIFF FACE TO A DYNAMIC APPLIED STAGE ACTIVATION
            Dim newST As New StageFunctions.Stage
            newST.StageActiveState = 1
            newST.StageNumber = n
            fc.StageProperties.Add(newST)
            If SuperSetMethod Then n += 1
        End Sub
        ''' <summary>
        ''' Appends a plain inactive entry at stage n, used by the lining branch to switch a
        ''' perimeter off again. n advances under the same SuperSetMethod rule.
        ''' </summary>
        Sub AddOuterLiningInactive(ByRef n As Integer, ByRef fc As ExtractionPerimeter, ByRef SuperSetMethod As Boolean)
            Dim newST As New StageFunctions.Stage
            newST.StageActiveState = 0
            newST.StageNumber = n
            fc.StageProperties.Add(newST)
            If SuperSetMethod Then n += 1
        End Sub

        ''' <summary>
        ''' Builds stage entries for the outline and cuts from every region of the construction
        ''' stage model. Nothing happens when the model has no regions.
        ''' </summary>
        Sub AddStagesFromTunnelInstallTemplate(ByRef n As Integer, ByRef Model As TunnelStages.ConstructionStage, InstallTemplate As Integer)

            If Model.Geometry.Regions IsNot Nothing Then
                If Model.Geometry.Regions.Count > 0 Then
                    ' n is stepped back by one because SetActivationStagesForExtractionPerimeter
                    ' increments its counter before each stage, so the first region stage lands on
                    ' the original n. That method walks a local copy, so the calls in the loop do
                    ' not move n.
                    n += -1
                    'TakeCur count as the last set index, that set will not be installed else where 
                    'We dont have to do anything for that last. other returned ends sets are installed on the next sets to this last one
                    'Which gives the end sets activation n + 1 and so on
                    For j As Integer = 0 To Model.Geometry.Regions.Count - 1 Step 1
                        ' Region types 0 and 1 drive the outline as a lining (activation and
                        ' deactivation). The first region always does, and later ones only when
                        ' they have cuts. Types 2 and 3 drive the outline through the excavation
                        ' branch, and only when the region has no cuts. Other types leave the
                        ' outline alone.
                        Select Case Model.Geometry.Regions(j).Type
                            Case 0, 1 'DEFAULT
                                If j = 0 Then
                                    SetActivationStagesForExtractionPerimeter(Model.Geometry.Regions(j), Outline, n, Model.Nstages, False)
                                Else
                                    If Model.Geometry.Regions(j).Cuts.Count > 0 Then
                                        SetActivationStagesForExtractionPerimeter(Model.Geometry.Regions(j), Outline, n, Model.Nstages, False)
                                    End If
                                End If
                            Case 3
                                If Model.Geometry.Regions(j).Cuts.Count = 0 Then SetActivationStagesForExtractionPerimeter(Model.Geometry.Regions(j), Outline, n, Model.Nstages, True)
                            Case 2
                                If Model.Geometry.Regions(j).Cuts.Count = 0 Then SetActivationStagesForExtractionPerimeter(Model.Geometry.Regions(j), Outline, n, Model.Nstages, True)
                        End Select
                        ' Each cut index of the region is applied to the cut at the same position
                        ' in this segment's own Cuts list, always through the excavation branch.
                        If Model.Geometry.Regions(j).Cuts IsNot Nothing Then
                            If Model.Geometry.Regions(j).Cuts.Count > 0 Then
                                For i As Integer = 0 To Model.Geometry.Regions(j).Cuts.Count - 1 Step 1
                                    SetActivationStagesForExtractionPerimeter(Model.Geometry.Regions(j), Cuts(i), n, Model.Nstages, True)
                                Next
                            End If
                        End If
                    Next
                    ' Trace: with n = 5 on entry, stages are evaluated from 5 onwards and n leaves
                    ' as 4 + InstallTemplate. InstallTemplate therefore sets how far the counter
                    ' moves for the next segment.
                    n += InstallTemplate
                End If
            End If
        End Sub
        ''' <summary>
        ''' Single-region variant of the method above with the same rules, except that a region of
        ''' type 0 or 1 always drives the outline whatever its cut count. When thisItem is Nothing,
        ''' nothing is added and n is unchanged.
        ''' </summary>
        Sub AddStagesFromTunnelInstallTemplate(ByRef n As Integer, ByRef Model As TunnelStages.ConstructionStage, InstallTemplate As Integer, ByRef thisItem As TunnelModelRegion)
            If thisItem IsNot Nothing Then
                n += -1
                Select Case thisItem.Type
                    Case 0, 1 'DEFAULT
                        SetActivationStagesForExtractionPerimeter(thisItem, Outline, n, Model.Nstages, False)
                    Case 3
                        If thisItem.Cuts.Count = 0 Then SetActivationStagesForExtractionPerimeter(thisItem, Outline, n, Model.Nstages, True)
                    Case 2
                        If thisItem.Cuts.Count = 0 Then SetActivationStagesForExtractionPerimeter(thisItem, Outline, n, Model.Nstages, True)
                End Select
                If thisItem.Cuts IsNot Nothing Then
                    If thisItem.Cuts.Count > 0 Then
                        For i As Integer = 0 To thisItem.Cuts.Count - 1 Step 1
                            SetActivationStagesForExtractionPerimeter(thisItem, Cuts(i), n, Model.Nstages, True)
                        Next
                    End If
                End If
                ' Same counter arithmetic as the region loop: n returns as (n - 1) +
                ' InstallTemplate.
                n += InstallTemplate

            End If
        End Sub

        ''' <summary>
        ''' Turns a region's per-stage on/off list into stage entries on one perimeter. An entry is
        ''' added only where the required state differs from what the perimeter already has at that
        ''' stage. CurrentStageNo itself is never changed, because the walk uses a local counter.
        ''' </summary>
        Sub SetActivationStagesForExtractionPerimeter(ByRef thisTunnelModelRegion As TunnelModelRegion, ByRef thisCurve As ExtractionPerimeter, ByRef CurrentStageNo As Integer, ByRef ModelNstages As Integer, ByRef AllActivationAtFormerLayer As Boolean)
            ' Holds one Boolean per model stage; index 0 corresponds to stage CurrentStageNo + 1.
            Dim StageActiveState As List(Of Boolean) = thisTunnelModelRegion.ReturnListOfStageActive(ModelNstages)
            Dim stageiter As Integer = CurrentStageNo
            ' A perimeter without a list gets an empty one so entries can be appended below.
            If thisCurve.StageProperties Is Nothing Then
                thisCurve.StageProperties = New List(Of StageFunctions.Stage)
            End If
            ' In the excavation branch only switch-on transitions produce entries. Each is an
            ' excavation entry with no pressure, volume loss flagged on at 0 percent, and no
            ' counter advance. A later False never adds anything here.
            If AllActivationAtFormerLayer Then
                Dim UsePressure As Boolean = False
                Dim VolumeLoss As Double = 0.0
                Dim UseVolumeLoss As Boolean = True
                Dim PressureVal As Double = 0.0
                For iStage As Integer = 0 To StageActiveState.Count - 1 Step 1
                    Dim TF = StageActiveState(iStage)
                    stageiter += 1
                    ' Gets the last stage entry applicable at or before stageiter. Nothing means
                    ' the perimeter has no entry up to this stage yet.
                    Dim mystage = thisCurve.ReturnItemStageCondition(stageiter)
                    If mystage Is Nothing Then 'INACTIVE SINCE THE BEGNNING
                        ' With no earlier entry, an entry is added on a True at the first stage or
                        ' where the list turns from False to True, so a run of True values adds
                        ' one entry. Example: [False, True] from CurrentStageNo 4 adds nothing at
                        ' stage 5 and one entry at stage 6 when no entry applies up to 6.
                        If iStage = 0 Then
                            If TF Then AddExcavationStage(stageiter, thisCurve, 1 = 0, UsePressure, PressureVal, UseVolumeLoss, VolumeLoss)
                        Else
                            If TF Then
                                If StageActiveState(iStage - 1) = False Then
                                    AddExcavationStage(stageiter, thisCurve, 1 = 0, UsePressure, PressureVal, UseVolumeLoss, VolumeLoss)
                                End If
                            End If
                        End If
                    Else
                        ' An existing entry is compared through its own ReturnIsActiveState, with
                        ' the branch flag as argument. An entry is added only on a mismatch.
                        If TF = mystage.ReturnIsActiveState(AllActivationAtFormerLayer) Then
                            'ALREADY IN THE REQUIRED STATE
                        Else
                            If TF Then ' was inactive
                                AddExcavationStage(stageiter, thisCurve, 1 = 0, UsePressure, PressureVal, UseVolumeLoss, VolumeLoss)
                            End If
                        End If
                    End If
                Next
            Else
                ' In the lining branch both directions are recorded: an activation when the list
                ' turns True and an inactive entry when it turns False, so the lining can be
                ' installed and removed across stages.
                For iStage As Integer = 0 To StageActiveState.Count - 1 Step 1
                    Dim TF = StageActiveState(iStage)
                    stageiter += 1
                    Dim mystage = thisCurve.ReturnItemStageCondition(stageiter)
                    If mystage Is Nothing Then 'INACTIVE SINCE THE BEGNNING
                        If iStage = 0 Then
                            If TF Then AddOuterLiningActivation(stageiter, thisCurve, 1 = 0)
                        Else
                            If TF Then
                                If StageActiveState(iStage - 1) = False Then
                                    AddOuterLiningActivation(stageiter, thisCurve, 1 = 0)
                                End If
                            Else
                                ' A False after a True adds an inactive entry, but only while no
                                ' earlier entry applies. A False at index 0 adds nothing.
                                If StageActiveState(iStage - 1) Then
                                    AddOuterLiningInactive(stageiter, thisCurve, 1 = 0)
                                End If
                            End If
                        End If
                    Else
                        ' When the existing state disagrees with TF, the entry added at stageiter
                        ' matches TF, active or inactive.
                        If TF = mystage.ReturnIsActiveState(AllActivationAtFormerLayer) Then
                            'ALREADY IN THE REQUIRED STATE
                        Else
                            If TF Then
                                AddOuterLiningActivation(stageiter, thisCurve, 1 = 0)
                            Else
                                AddOuterLiningInactive(stageiter, thisCurve, 1 = 0)
                            End If
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the highest stage number across all segments in the list. It is 0 for an empty
        ''' list or when no segment has entries.
        ''' </summary>
        Public Shared Function ReturnMaxNumberOfStages(ByRef mc As List(Of LiningSegment)) As Integer
            'RETURNS MAX NUMBER OF STAGES IN THE LAYER LIST EACH LAYER HAS A SET OF STAGE INFO
            Dim val As Integer = 0
            For Each item In mc
                val = Math.Max(val, item.ReturnMaxNumberOfStages())
            Next
            Return val
        End Function
        ''' <summary>
        ''' Returns the largest StageNumber held by the outline or any cut. The centre line is not
        ''' considered.
        ''' </summary>
        Public Function ReturnMaxNumberOfStages() As Integer
            'RETURNS MAX NUMBER OF STAGES IN THE LAYER LIST EACH LAYER HAS A SET OF STAGE INFO
            Dim val As Integer = 0
            val = Math.Max(val, Outline.ReturnMaxNumberOfStages())
            val = Math.Max(val, ExtractionPerimeter.ReturnMaxNumberOfStages(Cuts))
            Return val
        End Function
        ''' <summary>
        ''' Returns the segments whose Type is listed in ValList, in input order. When
        ''' SortByCentroidElevation is set, they are ordered by the centroid value of each outline
        ''' from highest to lowest, through an insertion sort that keeps ZCentList parallel to the
        ''' result.
        ''' </summary>
        Public Shared Function ReturnListOfMatchingType(ByRef mc As List(Of LiningSegment), ByRef ValList As List(Of Integer), SortByCentroidElevation As Boolean) As List(Of LiningSegment)
            Dim val As New List(Of LiningSegment)
            If SortByCentroidElevation Then
                Dim ZCentList As New List(Of Double)
                For Each item In mc
                    If ValList.Contains(item.Type) Then
                        Dim tmpArea As Double, tmpCent As Double
                        GeometryHelpers.Region_Area_Centroid_XZ(item.Outline.Plan.Points, tmpArea, tmpCent)
                        If val.Count = 0 Then
                            val.Add(item) : ZCentList.Add(tmpCent)
                        Else
                            ' With a single entry so far, a tie goes after it. With two or more
                            ' entries, a value equal to the first goes in front.
                            If ZCentList.Count = 1 Then
                                If tmpCent > ZCentList(0) Then
                                    val.Insert(0, item) : ZCentList.Insert(0, tmpCent)
                                Else
                                    val.Add(item) : ZCentList.Add(tmpCent)
                                End If
                            Else
                                Dim N = ZCentList.Count - 1
                                If tmpCent >= ZCentList(0) Then
                                    val.Insert(0, item) : ZCentList.Insert(0, tmpCent)
                                ElseIf tmpCent < ZCentList(N) Then
                                    val.Add(item) : ZCentList.Add(tmpCent)
                                Else
                                    ' Finds the neighbours that bracket the new value and inserts
                                    ' between them; a value equal to an existing middle entry goes
                                    ' ahead of it. Example: centroids 2, 5, 3 give [2], then [5,
                                    ' 2], then 3 is inserted at index 1 for [5, 3, 2].
                                    For j As Integer = 1 To N Step 1
                                        If tmpCent < ZCentList(j - 1) And tmpCent >= ZCentList(j) Then
                                            val.Insert(j, item) : ZCentList.Insert(j, tmpCent)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                For Each item In mc
                    If ValList.Contains(item.Type) Then val.Add(item)
                Next
            End If

            Return val
        End Function
        ''' <summary>
        ''' Returns the centroid value from the same helper used for sorting above, computed from
        ''' the outline points only.
        ''' </summary>
        Public Function Return_OuterRegionCentroidElevation() As Double
            Dim tmpArea As Double, tmpCent As Double
            GeometryHelpers.Region_Area_Centroid_XZ(Outline.Plan.Points, tmpArea, tmpCent)
            Return tmpCent
        End Function
        ''' <summary>
        ''' Rotates the outline and cuts about bx by the difference between theta and the outline's
        ''' current plan angle, so the outline ends at theta whatever its start angle. For example,
        ''' a current angle of 0.2 and a theta of 0.5 rotate by 0.3. A nonzero Harea then resizes
        ''' all parts with angle 0. The centre line is not rotated here, but it is included in the
        ''' resize.
        ''' </summary>
        Public Sub RotateAndScaleToDirection(theta As Double, ByRef Harea As Double, ByRef bx As SlabReinforcement.SlabPoint)
            'Transforms the initial alignment set to a final alignment set 
            Dim dTh = theta - Outline.Plan.ReturnAngleXY()
            Outline.Plan.RotateInPlan(dTh, bx)
            For Each cut In Cuts
                cut.Plan.RotateInPlan(dTh, bx)
            Next
            If Harea <> 0.0 Then
                Resize(Harea, 0.0, bx)
            End If
        End Sub

    End Class
    ''' <summary>
    ''' Holds a plan path plus a list of stage entries describing, stage by stage, how this
    ''' perimeter is treated. The activation helpers below insert entries in stage-number order.
    ''' </summary>
    Public Class ExtractionPerimeter 'General Curve holding a List of Named Stage Proeprties
        Public Plan As New PlanPath 'Surface Definition, depreciate this to poly line
        Public TAG As String
        Public StageProperties As New List(Of StageFunctions.Stage) 'Supports Named Stage Values
        ''' <summary>
        ''' Copies both the plan and the stage list through their clone helpers, so the new
        ''' perimeter can be staged independently.
        ''' </summary>
        Function Clone() As ExtractionPerimeter
            Return New ExtractionPerimeter With
                   {
                .Plan = PlanPath.Clone(Plan),
                .TAG = TAG,
                .StageProperties = StageFunctions.Stage.CloneList(StageProperties)
                    }
        End Function
        ''' <summary>
        ''' Converts the plan, then scales each stage's pressures by u.SectionModulus and the
        ''' pressure gradients by u.Gravity. With DoRound, only the two pressures are rounded, to rF
        ''' + 1 decimals; gradients keep full precision.
        ''' </summary>
        Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            Plan.ModifyUnits(u, DoRound)
            For Each stagey In StageProperties
                stagey.InternalPressure *= u.SectionModulus
                stagey.facePressure *= u.SectionModulus
                stagey.InternalPressure_dp_dz *= u.Gravity
                stagey.facePressure_dp_dz *= u.Gravity
            Next
            If DoRound Then
                For Each stagey In StageProperties
                    stagey.InternalPressure = Math.Round(stagey.InternalPressure, u.rF + 1)
                    stagey.facePressure = Math.Round(stagey.facePressure, u.rF + 1)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Writes one element named GenName holding the ID attribute, a TAG child, the plan as PER
        ''' and the stage list as STP. ReadXML reads back the same child names.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef GenName As String)
            'Every Object is written as a New XML Element For excavation Classes this is in the stage properties 
            w.WriteStartElement(GenName)
            w.WriteAttributeString("{}ID", ID)
            w.WriteElementString("TAG", TAG)
            If Plan IsNot Nothing Then Plan.WriteToXML(w, "PER", "P")
            If StageProperties IsNot Nothing Then StageFunctions.Stage.WriteXMLlist(w, StageProperties, "STP")
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the stage list first, so reading twice does not duplicate entries. TAG and Plan
        ''' are replaced only if their child elements are present, and unknown children are ignored.
        ''' </summary>
        Sub ReadXML(ByRef Node As Xml.XmlNodeList)
            'At This point the current node is the element's ELEMENTNAME and then we can read the name of  our OBject
            StageProperties.Clear()
            For Each subnode As Xml.XmlNode In Node 'this reads All Children
                Select Case subnode.LocalName
                    Case "TAG"
                        TAG = subnode.InnerText
                    Case "PER"
                        Plan = New PlanPath
                        Plan.ReadXML(subnode)
                    Case "STP"
                        StageFunctions.Stage.ReadXMLlist(subnode.ChildNodes, StageProperties)
                End Select
            Next
        End Sub
        Sub Resize(ByRef Harea As Double, ByRef ang As Double, ByRef Cp As SlabReinforcement.SlabPoint)
            'Changes only the PER  alignment parameters, No change for AuxiliaryLiningCenterLine, stages values The ENBTIRE PER IS SCALED WRT Centroid TO 
            'obtain the same area and its angle to x axis to the desired ang
            Plan.Resize(Harea, ang, Cp)
        End Sub
        Sub ProjectToDirectionAngle(deg As Double, ByRef Cp As SlabReinforcement.SlabPoint)
            'ROTATES THE  PER WRT TO THE CENTROID ONLY PER,  AND all nodal values of thye its stages NODAL STAGE VALUES OF STAGE VALUES UNCHANGED
            If Plan IsNot Nothing Then
                Plan.ProjectToDirectionAngle(deg, Cp)
            End If
        End Sub
        ''' <summary>
        ''' Returns the highest stage number over a list of perimeters, or 0 when the list is empty.
        ''' </summary>
        Shared Function ReturnMaxNumberOfStages(ByRef fc As List(Of ExtractionPerimeter)) As Integer
            Dim val As Integer = 0
            For Each f In fc
                val = Math.Max(val, f.ReturnMaxNumberOfStages())
            Next
            Return val
        End Function
        ''' <summary>
        ''' Returns 0 for an empty stage list.
        ''' </summary>
        Function ReturnMaxNumberOfStages() As Integer
            'Highest StageIndex in the Stage Manager the PER not included because All Stages has no meaning for pure geometry
            Dim val As Integer = 0
            For Each st In StageProperties
                val = Math.Max(st.StageNumber, val)
            Next
            Return val
        End Function
        ''' <summary>
        ''' Returns the lowest Z among the plan points. An empty plan returns 0.0, which cannot be
        ''' told apart from a real elevation of 0.
        ''' </summary>
        Public Function FindMinElevation() As Double
            If Plan.Points.Count = 0 Then Return 0.0
            Dim val As Double = Plan.Points(0).Z
            For j As Integer = 0 To Plan.Points.Count - 1 Step 1
                val = Math.Min(val, Plan.Points(j).Z)
            Next
            Return val
        End Function
        ''' <summary>
        ''' Returns the highest Z among the plan points, with the same 0.0 result for an empty plan.
        ''' </summary>
        Public Function FindMaxElevation() As Double
            If Plan.Points.Count = 0 Then Return 0.0
            Dim val As Double = Plan.Points(0).Z
            For j As Integer = 0 To Plan.Points.Count - 1 Step 1
                val = Math.Max(val, Plan.Points(j).Z)
            Next
            Return val
        End Function
        ''' <summary>
        ''' Delegates to the stage helper with the whole list. Callers above treat a Nothing result
        ''' as no entry up to stage n.
        ''' </summary>
        Function ReturnItemStageCondition(ByRef n As Integer) As StageFunctions.Stage
            Return StageFunctions.Stage.ReturnItemLastApplicableUpToStage(StageProperties, n)
        End Function
        ''' <summary>
        ''' Copies plan coordinates into three arrays of equal length. An empty plan gives N = -1
        ''' and so three empty arrays.
        ''' </summary>
        Sub GeneratePointArrays(ByRef X() As Double, ByRef Y() As Double, ByRef Z() As Double)
            'RETURNS ARRAYS
            Dim N = Plan.Points.Count - 1
            ReDim X(0 To N), Y(0 To N), Z(0 To N)
            For j As Integer = 0 To N
                X(j) = Plan.Points(j).X
                Y(j) = Plan.Points(j).Y
                Z(j) = Plan.Points(j).Z
            Next
        End Sub
        ''' <summary>
        ''' Keeps every Dx-th point starting at index 0, so Dx must be positive. Example: 7 points
        ''' with Dx = 3 keep indices 0, 3 and 6. With 8 points, index 7 is dropped, because the
        ''' final point is kept only when its index is a multiple of Dx.
        ''' </summary>
        Sub GeneratePointArrays(ByRef X() As Double, ByRef Y() As Double, ByRef Z() As Double, ByRef Dx As Integer)
            'RETURNS SKIPS EVERY "DX" points In THIS MANNER
            Dim N = Plan.Points.Count - 1
            Dim xB As New List(Of Double), yB As New List(Of Double), zB As New List(Of Double)
            For j As Integer = 0 To N Step Dx
                xB.Add(Plan.Points(j).X) : yB.Add(Plan.Points(j).Y) : zB.Add(Plan.Points(j).Z)
            Next
            N = xB.Count - 1
            ReDim X(0 To N), Y(0 To N), Z(0 To N)
            For j As Integer = 0 To N
                X(j) = xB(j) : Y(j) = yB(j) : Z(j) = zB(j)
            Next
        End Sub
        ''' <summary>
        ''' Makes the perimeter active at stage n. An empty list gets a single active entry at n.
        ''' Otherwise nothing changes if the state applicable at n is already active. If the
        ''' applicable entry is numbered n, it is switched in place. Otherwise a clone of it is
        ''' numbered n, made active and inserted right after it, so settings such as pressures carry
        ''' over and the list stays in stage order.
        ''' </summary>
        Sub ActivateForStage(ByRef n As Integer, ByRef TF As Boolean)
            Dim prevST As StageFunctions.Stage
            If StageProperties.Count = 0 Then
                Dim newStage As New StageFunctions.Stage
                newStage.StageNumber = n
                newStage.StageActiveState = 1
                StageProperties.Add(newStage)
                Exit Sub
            Else
                Dim tmp = ReturnItemStageCondition(n)
                If tmp.ReturnIsActiveState(TF) = True Then
                    Exit Sub
                Else
                    'NOW IF WE HAVE NO STAGE PROPERTY MATCHING N WE ADD THA STACTIVEVE STAGE
                    prevST = StageFunctions.Stage.ReturnItemLastApplicableUpToStage(StageProperties, n)
                    'THIS MUST BE IN ANOTHER STAGE OTHERWISE IT CANT REACH HERE
                    If prevST.StageNumber = n Then
                        'THE PROPERTY IS DEFINED EXPLICITLY FOR THAT STAGE
                        prevST.StageActiveState = 1
                    Else
                        'WE CLONE THE LAST APPLICABLE UPTHE STAGE n AND ADD IT AS a 
                        Dim newProp As New StageFunctions.Stage
                        newProp = prevST.Clone
                        newProp.StageActiveState = 1
                        newProp.StageNumber = n
                        Dim index As Integer = StageFunctions.Stage.ReturnItemIndexApplicableUpToStage(StageProperties, n)

                        StageProperties.Insert(index + 1, newProp)
                    End If
                End If

            End If
        End Sub
        ''' <summary>
        ''' Mirror of ActivateForStage that makes the perimeter inactive at stage n under the same
        ''' rules.
        ''' </summary>
        Sub DeActivateForStage(ByRef n As Integer, ByRef TF As Boolean)
            Dim prevST As StageFunctions.Stage
            If StageProperties.Count = 0 Then

                Dim newStage As New StageFunctions.Stage
                newStage.StageNumber = n
                newStage.StageActiveState = 0
                StageProperties.Add(newStage)
                Exit Sub
            Else
                Dim tmp = ReturnItemStageCondition(n)
                If tmp.ReturnIsActiveState(TF) = False Then 'ALREADY INACTIVE
                    Exit Sub
                Else
                    'NOW IF WE HAVE NO STAGE PROPERTY MATCHING N WE ADD THA STACTIVEVE STAGE
                    prevST = StageFunctions.Stage.ReturnItemLastApplicableUpToStage(StageProperties, n)
                    'THIS MUST BE IN ANOTHER STAGE OTHERWISE IT CANT REACH HERE
                    If prevST.StageNumber = n Then
                        'THE PROPERTY IS DEFINED EXPLICITLY FOR THAT STAGE
                        prevST.StageActiveState = 0
                    Else
                        'WE CLONE THE LAST APPLICABLE UPTHE STAGE n AND ADD IT AS a 
                        Dim newProp As New StageFunctions.Stage
                        newProp = prevST.Clone
                        newProp.StageActiveState = 0
                        newProp.StageNumber = n
                        Dim index As Integer = StageFunctions.Stage.ReturnItemIndexApplicableUpToStage(StageProperties, n)
                        StageProperties.Insert(index + 1, newProp)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns cloned plan points with Y set to 0, a projection onto the XZ plane that leaves
        ''' the plan itself unchanged.
        ''' </summary>
        Function ReturnNode2D() As List(Of SlabReinforcement.SlabPoint)
            Dim val As New List(Of SlabReinforcement.SlabPoint)
            For Each pt In Plan.Points
                Dim val2 = pt.Clone
                val2.Y = 0.0
                val.Add(val2)
            Next
            Return val
        End Function

    End Class
    Partial Public Class FillerSettings
        Public IsTwoStage As Boolean
        ''' <summary>
        ''' Selects how GetZc and GetZc2 interpret Z, HTOTAL and H2. It is compared with
        ''' FromCenterline, FromInvertLevel and FromCrownLevel.
        ''' </summary>
        Public PositionDefinition As Integer = 0
        Public Const FromCenterline = 2
        Public HTOTAL As Double = 0.0
        Public H2 As Double = 0.0
        Public RTOP As Double = 0.0
        Public Z As Double
        Public ConcMatIndex1 As Integer
        Public ConcMatIndex2 As Integer
        ''' <summary>
        ''' Compared against opening constants such as RectangularBaseOpening. BaseOpenH and
        ''' BaseOpenW give that opening's size.
        ''' </summary>
        Public BaseOpeningType As Integer = 0
        'Base Opening
        Public Const RectangularBaseOpening = 1
        Public BaseOpenH As Double
        Public BaseOpenW As Double
        Public RotationDEG As Double = 0.0
        ''' <summary>
        ''' Copies every setting field. All of them are value types, so the copy is independent of
        ''' this instance.
        ''' </summary>
        Function Clone() As FillerSettings
            Return New FillerSettings With
                {
                .IsTwoStage = IsTwoStage,
                .PositionDefinition = PositionDefinition,
                .HTOTAL = HTOTAL,
                .H2 = H2,
                 .RTOP = RTOP,
                .Z = Z,
                .ConcMatIndex1 = ConcMatIndex1,
                .ConcMatIndex2 = ConcMatIndex2,
                .BaseOpeningType = BaseOpeningType,
                .BaseOpenH = BaseOpenH,
                .BaseOpenW = BaseOpenW,
                .RotationDEG = RotationDEG}
        End Function
        Sub getCenterPoints(ByRef Xc As List(Of Double), ByRef ycL As List(Of Double), ByRef Zc As List(Of Double), ByRef R1 As Double, ByRef R2 As Double, ByRef RadiusTop As Double)
        End Sub
        ''' <summary>
        ''' Returns a level chosen by PositionDefinition: FromCenterline returns Z as given,
        ''' FromInvertLevel returns HistoryH - HTOTAL, and FromCrownLevel returns HistoryH -
        ''' hDiaphragm + HTOTAL. Example: HistoryH 10, HTOTAL 2 and hDiaphragm 3 give 8 from the
        ''' invert and 9 from the crown. Any other value falls through to the Double default of 0.
        ''' </summary>
        Function GetZc(ByRef HistoryH As Double, ByRef hDiaphragm As Double) As Double 'MULTILINEAR BEAM ONLY
            If PositionDefinition = FromCenterline Then
                Return Z
            ElseIf PositionDefinition = FromInvertLevel Then ' THIS METHOD ASSUMES PREVIOUS SEGMENT TANGENET POINT IS ALREADY COMPUTED BUT NO HTOTAL AND CENTERS !
                Return HistoryH - HTOTAL
            ElseIf PositionDefinition = FromCrownLevel Then
                Return HistoryH - hDiaphragm + HTOTAL
            End If
        End Function
        ''' <summary>
        ''' Applies the same three rules using H2 in place of Z and HTOTAL. For example, HistoryH
        ''' 10, H2 1 and hDiaphragm 3 give 9 from the invert and 8 from the crown.
        ''' </summary>
        Function GetZc2(ByRef HistoryH As Double, ByRef hDiaphragm As Double) As Double 'MULTILINEAR BEAM ONLY
            If PositionDefinition = FromCenterline Then
                Return H2
            ElseIf PositionDefinition = FromInvertLevel Then ' THIS METHOD ASSUMES PREVIOUS SEGMENT TANGENET POINT IS ALREADY COMPUTED BUT NO HTOTAL AND CENTERS !
                Return HistoryH - H2
            ElseIf PositionDefinition = FromCrownLevel Then
                Return HistoryH - hDiaphragm + H2
            End If
        End Function
    End Class
End Module
