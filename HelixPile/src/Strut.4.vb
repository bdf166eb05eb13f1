' Tracks a strut's behaviour through construction stages and turns its stage data, geometry and
' section data into finite element inputs. Two pieces of per-stage state are shared by the
' methods: StageProperties, a list of stage records kept in ascending MyN order, and IsActive, a
' boolean array indexed by stage number. Writers grow IsActive and fill each new slot with the
' last stored state, and GetActiveState clamps out-of-range stages to that last slot, so a state
' persists forward until it is changed. The node and tag helpers for the FEM model resolve end
' points from walers, from connected struts found by tag, or through SetStartAndEndNodes. Shared
' helpers filter, compare or delete struts in project lists.
Partial Module StrutHelpers


    Partial Public Class Strut


        ''' <summary>
        ''' In exact mode this returns the first record whose MyN equals StageN. Otherwise it scans
        ''' backwards and returns the last record with MyN &lt;= StageN, which is the record still
        ''' in force at that stage. Example: with records for stages 0, 3 and 7, StageN 5 returns
        ''' the stage 3 record, and StageN 7 returns the stage 7 record.
        ''' </summary>
        Public Function GetStageProperties(ByRef StageN As Integer, ByVal SearchExact As Boolean) As SoilReinforcement.SupportStage
            ' An empty list returns Nothing in both modes, so callers must handle Nothing even
            ' when StageN is valid.
            If StageProperties.Count = 0 Then
                Return Nothing
            End If
            If SearchExact Then
                For Each s In StageProperties
                    If s.MyN = StageN Then
                        Return s
                    End If
                Next
            Else
                ' The backward scan gives the right answer only because AddNewStageProperties
                ' keeps the records in ascending MyN order. A StageN below the first record's MyN
                ' matches nothing and falls through to Nothing.
                For i = StageProperties.Count - 1 To 0 Step -1
                    Dim s As SoilReinforcement.SupportStage = StageProperties(i)
                    If s.MyN <= StageN Then
                        Return s
                    End If
                Next
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Keeps StageProperties ascending and unique on MyN. Before storing SP it stamps SP.MyN
        ''' with StageN. It appends SP when StageN is past the last record and replaces the record
        ''' when StageN already exists. Otherwise it inserts SP right after the last record with a
        ''' smaller MyN.
        ''' </summary>
        Public Sub AddNewStageProperties(ByRef StageN As Integer, ByRef SP As SoilReinforcement.SupportStage)
            ' The first record goes in as passed, so its MyN is whatever SP already carries.
            If Me.StageProperties.Count = 0 Then
                Me.StageProperties.Add(SP)
            Else
                Dim myLastIndex As Integer = Me.StageProperties.Count - 1
                Dim myLast As SoilReinforcement.SupportStage = Me.StageProperties(myLastIndex)
                ' This is the fast path for the usual case, where stages are added in increasing
                ' order.
                If StageN > myLast.MyN Then
                    SP.MyN = StageN
                    Me.StageProperties.Add(SP)
                Else
                    ' The replacement keeps the same slot index, so the ascending order is
                    ' unchanged.
                    For i = myLastIndex To 0 Step -1
                        Dim sp_check As SoilReinforcement.SupportStage = Me.StageProperties(i)
                        If sp_check.MyN = StageN Then
                            SP.MyN = StageN
                            Me.StageProperties(i) = SP.Clone
                            Exit Sub
                        End If
                    Next
                    ' Example: for records 0, 3 and 7 with StageN 5, the first loop finds no 5.
                    ' This loop stops at index 1 (MyN 3) and inserts at index 2, which gives 0, 3,
                    ' 5, 7. If StageN is below every stored MyN, neither loop matches and the list
                    ' is left unchanged.
                    For i = Me.StageProperties.Count - 1 To 0 Step -1
                        Dim sp_check As SoilReinforcement.SupportStage = Me.StageProperties(i)
                        If sp_check.MyN < StageN Then
                            SP.MyN = StageN
                            Me.StageProperties.Insert(i + 1, SP)
                            Exit Sub
                        End If
                    Next
                End If

            End If
        End Sub
        ''' <summary>
        ''' Classifies the change in active state between two stages. Both inactive or both active
        ''' give 0. Active before and inactive now gives 1, or the resource-defined code when the
        ''' strut was prestressed at the previous stage. Newly active also gives the
        ''' resource-defined code.
        ''' </summary>
        Public Function IsSameWithPrevious(ByRef Me_Stage As Integer, ByRef Prev_Stage As Integer) As Integer
            Dim meState As Boolean = ReturnIsActive(Me_Stage)
            Dim prevState As Boolean = ReturnIsActive(Prev_Stage)
            If (meState = False And prevState = False) Then
                Return 0
            ElseIf (meState = False And prevState) Then
                If IsPrestressed(Prev_Stage) Then
                    Return BinaryResources.GetInt(3)
                Else
                    Return 1
                End If
            ElseIf meState And prevState = False Then
                Return BinaryResources.GetInt(3)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Combines the per-strut codes with Math.Max, so the result is the largest change code of
        ''' any strut in the list. An empty list gives 0.
        ''' </summary>
        Public Shared Function IsSameWithPrevious(ByRef mList As List(Of Strut), ByRef Me_Stage As Integer, ByRef Prev_Stage As Integer) As Integer
            Dim res As Integer = 0
            For Each s In mList
                res = Math.Max(res, s.IsSameWithPrevious(Me_Stage, Prev_Stage))
            Next
            Return res
        End Function

        ''' <summary>
        ''' Fills the ByRef outputs with section and material values. StrutSectionType chooses the
        ''' source: 0 is a Corners beam, 1 is a Hangers main section, 2 is a Stiffeners item and 3
        ''' is a Slabs item, each indexed by SP_Index. The values are then rescaled by the project
        ''' Span and Ratio. Any other section type leaves A, E, inertias, J and Nu as passed in, but
        ''' they are still rescaled.
        ''' </summary>
        Public Sub SetFEMProperties(ByRef Pr As CountryLookup.ProjectModel, ByRef A_ST As Double, ByRef Ixx_ST As Double, ByRef Iyy_ST As Double, ByRef E_ST As Double, ByRef I_eq_ST As Double, ByRef J_ST As Double, ByRef Weight_ST As Double, ByRef Alpha As Double, ByRef Nu_ST As Double)

            Dim myLength As Double = Me.Return_Length(Pr)
            ''DEFAULT
            Alpha = BinaryResources.GetDouble(8)
            Select Case StrutSectionType
                Case 0
                    A_ST = Pr.Corners(SP_Index).BeamData.A
                    If Pr.Corners(SP_Index).IsDoubleMember Then
                        ' Only the area is doubled for a double member. Ixx, Iyy and J keep their
                        ' single-member values.
                        A_ST = A_ST * 2.0
                    End If
                    E_ST = Pr.Steel(Pr.Corners(SP_Index).SteelMatIndex).E
                    Ixx_ST = Pr.Corners(SP_Index).BeamData.Ixx
                    Iyy_ST = Pr.Corners(SP_Index).BeamData.Iyy
                    J_ST = Pr.Corners(SP_Index).BeamData.J
                    Nu_ST = Pr.Steel(Pr.Corners(SP_Index).SteelMatIndex).v
                    ' A Poisson's ratio at or below the resource threshold is replaced by a
                    ' resource default, so the shear modulus computed at the end always uses a
                    ' substituted value in that case.
                    If Nu_ST <= BinaryResources.GetDouble(8) Then Nu_ST = BinaryResources.GetDouble(286)
                    Select Case Pr.Corners(Me.SP_Index).BeamData.Type
                        ' Beam types 1 and the resource-defined type keep the default Alpha,
                        ' whatever their IsFlat flag says.
                        Case 1, BinaryResources.GetInt(16)

                        Case Else
                            If Pr.Corners(SP_Index).BeamData.IsFlat Then Alpha = BinaryResources.GetDouble(12)

                    End Select

                Case 1
                    A_ST = Pr.Hangers(SP_Index).MainStrutSection.BeamData.A
                    Pr.Hangers(Me.SP_Index).ReturnEquivalenArea(myLength, Pr.Hangers(SP_Index).MainStrutSection.BeamData.E)
                    E_ST = Pr.Hangers(SP_Index).MainStrutSection.BeamData.E

                    Ixx_ST = Pr.Hangers(SP_Index).MainStrutSection.BeamData.Ixx
                    Iyy_ST = Pr.Hangers(SP_Index).MainStrutSection.BeamData.Iyy
                    J_ST = Pr.Hangers(SP_Index).MainStrutSection.BeamData.J
                    ' Hangers take Poisson's ratio from the first steel material, not from a
                    ' material index on the section.
                    Nu_ST = Pr.Steel(0).v
                    If Nu_ST <= BinaryResources.GetDouble(8) Then Nu_ST = BinaryResources.GetDouble(286)

                Case 2
                    A_ST = Pr.Stiffeners(SP_Index).Area
                    E_ST = Pr.Stiffeners(SP_Index).ReturnE(Pr.GeneralInfo, Pr.StructuralMaterials)
                    Ixx_ST = Pr.Stiffeners(SP_Index).ReturnIxx
                    Iyy_ST = Pr.Stiffeners(SP_Index).ReturnIyy

                    ' No torsion constant is read for stiffeners. J is taken as the root sum of
                    ' squares of the two inertias, so for example Ixx 3 and Iyy 4 give J 5.
                    J_ST = Math.Sqrt(Ixx_ST ^ 2.0 + Iyy_ST ^ 2.0)
                    Nu_ST = Pr.StructuralMaterials(Pr.Stiffeners(SP_Index).TimbMatIndex).v
                    ' The timber fallback for Poisson's ratio uses a different resource entry from
                    ' the steel and concrete cases.
                    If Nu_ST <= BinaryResources.GetDouble(8) Then Nu_ST = BinaryResources.GetDouble(1)

                Case 3
                    A_ST = Pr.Slabs(Me.SP_Index).Area
                    E_ST = Pr.Concrete(Pr.Slabs(SP_Index).ConcMatIndex).E
                    Nu_ST = Pr.Concrete(Pr.Slabs(SP_Index).ConcMatIndex).v
                    Ixx_ST = Pr.Slabs(SP_Index).MomentOfInertiaX
                    Iyy_ST = Pr.Slabs(SP_Index).InertiaY
                    J_ST = Math.Sqrt(Ixx_ST ^ 2.0 + Iyy_ST ^ 2.0)
                    If Nu_ST <= BinaryResources.GetDouble(8) Then Nu_ST = BinaryResources.GetDouble(286)
            End Select

            ' The weight per unit length is read before the rescaling below, and it is not
            ' rescaled itself.
            Weight_ST = Me.Return_Weight_perunitlength_ForceUnits(Pr)

            '### Retouch S.I. 
            A_ST = A_ST * Pr.GeneralInfo.Span ^ 2.0
            ' Together with the area line above, this rescales the values. Area is multiplied by
            ' Span squared, the inertias and J by Span to the fourth, and E by Ratio over Span
            ' squared. Example: with Span 1000, an area of 0.01 becomes 10000.
            E_ST = E_ST * (Pr.GeneralInfo.Ratio / Pr.GeneralInfo.Span ^ 2.0)
            Ixx_ST = Ixx_ST * Pr.GeneralInfo.Span ^ 4.0
            Iyy_ST = Iyy_ST * Pr.GeneralInfo.Span ^ 4.0
            J_ST = J_ST * Pr.GeneralInfo.Span ^ 4.0
            ' Computed from the already rescaled E, this is the shear modulus E/(2(1+nu)). For
            ' example, E 200 and nu 0.25 give 80.
            I_eq_ST = E_ST / (2.0 * (1.0 + Nu_ST))
        End Sub

        ''' <summary>
        ''' Grows IsActive so that its upper bound reaches TotalNumber. Each new slot copies the
        ''' last stored state, and the array never shrinks. IsActive must already exist, because
        ''' GetUpperBound on Nothing throws.
        ''' </summary>
        Public Sub RecheckStages(ByRef TotalNumber As Integer)
            Dim LastOneUpperBound As Integer = Me.IsActive.GetUpperBound(0)

            If TotalNumber > LastOneUpperBound Then
                ReDim Preserve Me.IsActive(TotalNumber)
                For i = LastOneUpperBound + 1 To TotalNumber
                    Me.IsActive(i) = Me.IsActive(LastOneUpperBound)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Interpolates a node at fraction Perc between the first two plan nodes, working on the
        ''' clones that Clone returns. It returns Nothing when Find_NodeBetweenNodes reports
        ''' failure.
        ''' </summary>
        Public Function GetNodeAlongAxis(ByRef Perc As Double, ByRef Pr As CountryLookup.ProjectModel, ByVal GetClone As Boolean) As NodeTools.Node 'Returns "CLONNE" Not a real Node!
            Dim newNode As New NodeTools.Node(False)
            Dim Start As NodeTools.Node = PlanNodes(0).Clone(False)
            Dim EndNode As NodeTools.Node = PlanNodes(1).Clone(False)

            If Find_NodeBetweenNodes(Start, EndNode, Perc, newNode, GetClone) Then
                Return newNode
            Else
                Return Nothing
            End If
        End Function

        'Returns the active state of the strut (based on the status of last available stage)
        Public Function GetActiveState(ByRef CurrentStageNumber As Integer) As Boolean
            ' A strut with no stage array counts as active in every stage.
            If Me.IsActive Is Nothing Then
                Return True
            Else
                Dim bLastOneUpperBound As Integer = Me.IsActive.GetUpperBound(0)
                ' Stages past the stored range repeat the last stored state. For example, with
                ' slots 0 to 2, stage 5 reads slot 2.
                bLastOneUpperBound = Math.Min(CurrentStageNumber, bLastOneUpperBound)
                Return Me.IsActive(bLastOneUpperBound)
            End If
        End Function
        ''' <summary>
        ''' Returns the earliest stage from 0 to CurrentStageNumber in which the strut is active, or
        ''' -1 when there is none.
        ''' </summary>
        Public Function GetFirstActiveStage(ByRef CurrentStageNumber As Integer) As Integer
            For i = 0 To CurrentStageNumber
                If Me.GetActiveState(i) Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Returns the first inactive stage after the strut first becomes active. Example: states
        ''' False, True, True, False with current stage 3 give a first active stage of 1 and a
        ''' result of 3. The result is -1 if the strut never activates or stays active.
        ''' </summary>
        Public Function GetFirstDeactivatedStage(ByRef CurrentStageNumber As Integer) As Integer
            Dim FirstAtive As Integer = Me.GetFirstActiveStage(CurrentStageNumber)
            If FirstAtive < 0 Then Return -1
            For i = FirstAtive To CurrentStageNumber
                If Not Me.GetActiveState(i) Then Return i
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Makes sure IsActive covers both stage bounds, then sets every stage from FirstStageN to
        ''' LastStageN inclusive to NewState. Exceptions in either block are swallowed, so an
        ''' invalid index such as a negative stage ends the update silently.
        ''' </summary>
        Public Sub SetActiveState(ByRef FirstStageN As Integer, ByRef LastStageN As Integer, ByRef NewState As Boolean)
            Try
                If Me.IsActive Is Nothing Then
                    ' A freshly created array starts with all slots False, and the padding below
                    ' then copies a False last slot.
                    ReDim Me.IsActive(Math.Max(FirstStageN, LastStageN))

                End If


                Dim LastOneUpperBound As Integer = Me.IsActive.GetUpperBound(0)

                ' Growing works like RecheckStages: new slots inherit the state of the old last
                ' slot.
                If LastOneUpperBound < Math.Max(FirstStageN, LastStageN) Then
                    Dim ListCount As Integer = Math.Max(FirstStageN, LastStageN)
                    ReDim Preserve Me.IsActive(ListCount)
                    If LastOneUpperBound >= 0 Then
                        For i = LastOneUpperBound To ListCount
                            Me.IsActive(i) = Me.IsActive(LastOneUpperBound)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                ' If FirstStageN is greater than LastStageN, this loop does not run and no state
                ' changes.
                For i = FirstStageN To LastStageN
                    Me.IsActive(i) = NewState
                Next
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Builds the FEM start node according to GENERALTYPE. One resource-coded type takes the
        ''' start output of SetStartAndEndNodes. Another places the node on the strut named by
        ''' StartConnectionItemTag. Every other type uses the base node on waler WL1. It returns
        ''' Nothing if the connection tag is the strut's own tag or matches no strut.
        ''' </summary>
        Public Function getStartNodeFEM(ByRef Pr As CountryLookup.ProjectModel) As NodeTools.Node 'Returns "CLONNE" Not a real Node!
            Dim newNode As NodeTools.Node = Nothing
            Select Case Me.GENERALTYPE
                Case BinaryResources.GetInt(16)
                    Dim X1 As Double, Y1 As Double
                    SetStartAndEndNodes(newNode, New NodeTools.Node(False), Pr.Nodes, X1, Y1, Pr.WallPerimeters, Pr.Walers, False, CountryLookup.Project3D, False, False)
                Case BinaryResources.GetInt(2)
                    If Me.StartConnectionItemTag <> Me.Tag Then
                        Dim mis As Strut = ReturnFromTag(Pr.Struts, Me.StartConnectionItemTag)
                        If Not mis Is Nothing Then
                            newNode = New NodeTools.Node(False)
                            Dim actualNode1 As NodeTools.Node = New NodeTools.Node(False)
                            Dim actualNode2 As NodeTools.Node = New NodeTools.Node(False)
                            Dim X1 As Double, Y1 As Double
                            mis.SetStartAndEndNodes(actualNode1, actualNode2, Pr.Nodes, X1, Y1, Pr.WallPerimeters, Pr.Walers, False, Pr, False, False)
                            'Πρώτα βρίσκουμε το μήκος του ιστού.
                            Dim MyLength As Double = Node_DistancePlan(actualNode1, actualNode2)
                            ' The offset is a plan length along the connected strut. It is
                            ' measured from that strut's far end when OffsetStartFromEnd is set.
                            ' Example: for length 10 and OFFset1 2, the fraction is 0.8 from the
                            ' end or 0.2 from the start. Z is interpolated with the same fraction.
                            ' A zero plan length makes the fraction a Double infinity or NaN.
                            If Me.OffsetStartFromEnd Then
                                'offset Length = myLength-Offset1
                                newNode.X = actualNode1.X + (MyLength - Me.OFFset1) / MyLength * (actualNode2.X - actualNode1.X)
                                newNode.Y = actualNode1.Y + (MyLength - Me.OFFset1) / MyLength * (actualNode2.Y - actualNode1.Y)
                                newNode.Z = actualNode1.Z + (MyLength - Me.OFFset1) / MyLength * (actualNode2.Z - actualNode1.Z)
                            Else
                                newNode.X = actualNode1.X + Me.OFFset1 / MyLength * (actualNode2.X - actualNode1.X)
                                newNode.Y = actualNode1.Y + Me.OFFset1 / MyLength * (actualNode2.Y - actualNode1.Y)
                                newNode.Z = actualNode1.Z + Me.OFFset1 / MyLength * (actualNode2.Z - actualNode1.Z)
                            End If
                        End If
                    End If
                Case Else
                    newNode = Me.GetBaseNodeAtWaler(Pr.Walers(Me.WL1_Index), True, Pr.Nodes, Pr.Connectors, Pr.WallPerimeters, Pr.Walers)

            End Select
            Return newNode
        End Function
        ''' <summary>
        ''' This mirrors getEndNodeFEM's start-node counterpart, using OFFset2, OffsetFromEnd and
        ''' EndConnectionItemTag, and waler WL2 for the default case. Types 1, 4 and 5 go through
        ''' SetStartAndEndNodes. Because newNode starts as a new node, an unresolved connection
        ''' returns a default node rather than Nothing.
        ''' </summary>
        Public Function getEndNodeFEM(ByRef Pr As CountryLookup.ProjectModel) As NodeTools.Node 'Returns "CLONNE" Not a real Node!
            Dim newNode As New NodeTools.Node(False)


            Select Case Me.GENERALTYPE
                Case 1, 4, 5
                    Dim X1 As Double, Y1 As Double
                    SetStartAndEndNodes(New NodeTools.Node(False), newNode, Pr.Nodes, X1, Y1, Pr.WallPerimeters, Pr.Walers, False, CountryLookup.Project3D, False, False)
                Case 2, 3
                    If Me.EndConnectionItemTag <> Me.Tag Then
                        Dim mis As Strut = ReturnFromTag(Pr.Struts, Me.EndConnectionItemTag)
                        If Not mis Is Nothing Then
                            Dim actualNode1 As NodeTools.Node = New NodeTools.Node(False)
                            Dim actualNode2 As NodeTools.Node = New NodeTools.Node(False)
                            Dim X1 As Double, Y1 As Double
                            mis.SetStartAndEndNodes(actualNode1, actualNode2, Pr.Nodes, X1, Y1, Pr.WallPerimeters, Pr.Walers, False, Pr, False, False)
                            'Πρώτα βρίσκουμε το μήκος του ιστού.
                            Dim MyLength As Double = Node_DistancePlan(actualNode1, actualNode2)
                            ' Example: for a connected length 8 and OFFset2 2, the fraction is
                            ' 0.75 when measured from the end and 0.25 otherwise.
                            If Me.OffsetFromEnd Then
                                'offset Length = myLength-Offset1
                                newNode.X = actualNode1.X + (MyLength - Me.OFFset2) / MyLength * (actualNode2.X - actualNode1.X)
                                newNode.Y = actualNode1.Y + (MyLength - Me.OFFset2) / MyLength * (actualNode2.Y - actualNode1.Y)
                                newNode.Z = actualNode1.Z + (MyLength - Me.OFFset2) / MyLength * (actualNode2.Z - actualNode1.Z)
                            Else
                                ' offset Length = Offset1
                                newNode.X = actualNode1.X + Me.OFFset2 / MyLength * (actualNode2.X - actualNode1.X)
                                newNode.Y = actualNode1.Y + Me.OFFset2 / MyLength * (actualNode2.Y - actualNode1.Y)
                                newNode.Z = actualNode1.Z + Me.OFFset2 / MyLength * (actualNode2.Z - actualNode1.Z)
                            End If

                        End If
                    End If
                Case Else
                    newNode = Me.GetBaseNodeAtWaler(Pr.Walers(Me.WL2_Index), False, Pr.Nodes, Pr.Connectors, Pr.WallPerimeters, Pr.Walers)

            End Select
            Return newNode
        End Function
        ''' <summary>
        ''' Types 0, 1, 2 and 4 start at the WL1 waler tag, and type 3 starts at its start
        ''' connection tag. Any other type returns an empty string.
        ''' </summary>
        Public Function getStartTagForFEM() As String
            Select Case Me.GENERALTYPE
                Case 0
                    Return Me.WL1_TAG
                Case 1
                    Return Me.WL1_TAG
                Case 2
                    Return Me.WL1_TAG
                Case 3
                    Return Me.StartConnectionItemTag
                Case 4
                    Return Me.WL1_TAG
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Type 0 ends at the WL2 waler tag, and types 2 and 3 end at the end connection tag. Type
        ''' 1 uses the end connection tag only when ConnectEndItemType is 1. Type 4 with the
        ''' resource-coded connection type reaches the final Return and gives an empty string.
        ''' </summary>
        Public Function getEndTagForFEM() As String
            Select Case Me.GENERALTYPE
                Case 0
                    Return Me.WL2_TAG
                Case 1
                    Select Case Me.ConnectEndItemType
                        Case 0
                            Return ""
                        Case 1
                            Return Me.EndConnectionItemTag
                        Case Else
                            Return ""
                    End Select
                Case 2
                    Return Me.EndConnectionItemTag
                Case 3
                    Return Me.EndConnectionItemTag
                Case 4
                    If Me.ConnectEndItemType = BinaryResources.GetInt(2) Then
                        Dim mWP_Index As Integer = CountryLookup.Project3D.Walers(Me.WL1_Index).WP_Index
                    Else
                        Return Me.EndConnectionItemTag
                    End If
                Case Else
                    Return ""
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Copies IsActive into the caller's array, which must be at least as long. It then finds
        ''' the first active stage and reads that stage's exact properties record. When the record
        ''' exists, it outputs the prestress flag and force. Otherwise it leaves both outputs
        ''' untouched.
        ''' </summary>
        Public Sub getActivationPrestressFEM(ByRef ActivationStagesList() As Boolean, ByRef PrestressForce As Double, ByRef IsPrestressed As Boolean)
            Dim MyStagesUpperBound As Integer = Me.IsActive.GetUpperBound(0)
            Dim PrestressStageIndex As Integer = -1
            For i = 0 To MyStagesUpperBound
                ActivationStagesList(i) = Me.IsActive(i)
                If PrestressStageIndex < 0 And ActivationStagesList(i) Then PrestressStageIndex = i
            Next
            If PrestressStageIndex >= 0 Then
                ' The search is exact, so a record stored for an earlier stage number does not
                ' count, even though it would be in force under the non-exact lookup.
                Dim tStr As SoilReinforcement.SupportStage = GetStageProperties(PrestressStageIndex, True)
                If Not tStr Is Nothing Then
                    IsPrestressed = tStr.IsPrestressed
                    PrestressForce = tStr.Prestress
                    ' The force is always negative. For example, 150 and -150 both give -150.
                    PrestressForce = -Math.Abs(PrestressForce)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Gets both struts' end nodes at stage 0 and returns False unless both lists exist and
        ''' hold at least the resource-defined count. It then tests whether the segments between
        ''' each list's first two nodes intersect. The intersection point is not used.
        ''' </summary>
        Public Shared Function ItemsIntersectPlan(ByRef Strut1 As Strut, ByRef Strut2 As Strut, ByRef Pr As CountryLookup.ProjectModel) As Boolean
            Dim List1 As List(Of NodeTools.Node) = Strut1.GetStartEndNodes(0, Pr.Nodes, Pr.GeneralInfo, Pr.Walers, False, Pr, False, False)
            Dim List2 As List(Of NodeTools.Node) = Strut2.GetStartEndNodes(0, Pr.Nodes, Pr.GeneralInfo, Pr.Walers, False, Pr, False, False)
            If List1 Is Nothing Then
                Return False
            ElseIf List2 Is Nothing Then
                Return False
            ElseIf List1.Count < BinaryResources.GetInt(3) Then
                Return False
            ElseIf List2.Count < BinaryResources.GetInt(3) Then
                Return False

            End If
            Dim iPoint As New NodeTools.Node(False)
            Return LineSegmentsIntesect(List1(0), List1(1), List2(0), List2(1), iPoint)
        End Function

        ''' <summary>
        ''' Returns the plan distance between the two struts' stage-0 start nodes. It returns a
        ''' resource-defined value when either node list is missing or too short.
        ''' </summary>
        Public Shared Function DistanceStartPlanItems(ByRef Strut1 As Strut, ByRef Strut2 As Strut, ByRef Pr As CountryLookup.ProjectModel) As Double
            Dim List1 As List(Of NodeTools.Node) = Strut1.GetStartEndNodes(0, Pr.Nodes, Pr.GeneralInfo, Pr.Walers, False, Pr, False, False)
            Dim List2 As List(Of NodeTools.Node) = Strut2.GetStartEndNodes(0, Pr.Nodes, Pr.GeneralInfo, Pr.Walers, False, Pr, False, False)
            If List1 Is Nothing Then
                Return BinaryResources.GetDouble(3)
            ElseIf List2 Is Nothing Then
                Return BinaryResources.GetDouble(3)
            ElseIf List1.Count < BinaryResources.GetInt(3) Then
                Return BinaryResources.GetDouble(3)
            ElseIf List2.Count < BinaryResources.GetInt(3) Then
                Return BinaryResources.GetDouble(3)

            End If
            Return Node_DistancePlan(List1(0), List2(0))
        End Function

        ''' <summary>
        ''' Collects the indices of struts of the given GENERALTYPE attached to waler WL_Index at
        ''' either end. Because of the ElseIf, a strut attached at both ends is listed once.
        ''' </summary>
        Public Shared Function ReturnListFromCriteriaOnWaler(ByRef TYPE As Integer, ByRef WL_Index As Integer, ByRef mList As List(Of Strut)) As List(Of Integer)
            Dim myList As New List(Of Integer)
            For i = 0 To mList.Count - 1
                If mList(i).GENERALTYPE = TYPE Then
                    If mList(i).UseWaleN1 AndAlso mList(i).WL1_Index = WL_Index Then
                        myList.Add(i)
                    ElseIf mList(i).UseWaleN2 AndAlso mList(i).WL2_Index = WL_Index Then
                        myList.Add(i)
                    End If
                End If
            Next
            Return myList
        End Function

        ''' <summary>
        ''' Sorts Criteria in place, which changes the caller's list. It then removes items from the
        ''' highest index down, so each removal leaves the lower indices still pointing at their
        ''' original items. Example: criteria {3, 1} remove item 3, then item 1. A repeated index
        ''' removes two different items.
        ''' </summary>
        Public Shared Sub DeleteFromList(ByRef mList As List(Of Strut), ByRef Criteria As List(Of Integer))
            If Criteria Is Nothing Then Exit Sub
            If mList Is Nothing Then Exit Sub
            If Criteria.Count = 0 Then Exit Sub
            If mList.Count = 0 Then Exit Sub
            Criteria.Sort()

            For i = Criteria.Count - 1 To 0 Step -1
                mList.RemoveAt(Criteria(i))
            Next
        End Sub

        ''' <summary>
        ''' Takes the strut's first active stage and its end nodes at that stage. It gets the point
        ''' that ReturnDistanceFromStartNode associates with Mynode, then requires that point to lie
        ''' on the strut segment. It returns True when the plan distance from that point to Mynode
        ''' is at most Distance. A strut with no active stage returns False.
        ''' </summary>
        Public Function IsWithinDistanceFromNodePlan(ByRef Mynode As NodeTools.Node, ByRef Pr As CountryLookup.ProjectModel, ByRef IN_STR As Integer, Optional Distance As Double = 0.1) As Boolean
            Dim stages As List(Of Integer) = ReturnListOfActiveStages(False, 0)

            If stages Is Nothing Then
                Return False
            ElseIf stages.Count = 0 Then
                Return False
            End If
            Dim StrutStage As Integer = stages(0)
            Dim mListNodes As List(Of NodeTools.Node) = GetStartEndNodes(StrutStage, Pr.Nodes, Pr.GeneralInfo, Pr.Walers, True, Pr, False, False)

            Dim mpoint As New NodeTools.Node(False)
            ' A distance below the resource threshold rejects the node. The later checks use
            ' mpoint as passed through this call.
            If ReturnDistanceFromStartNode(Mynode, Pr, StrutStage, mpoint) < BinaryResources.GetDouble(8) Then Return False
            If Not PointBelongsToLine(mListNodes(0), mListNodes(1), mpoint, BinaryResources.GetInt(17)) Then Return False
            If Node_DistancePlan(mpoint, Mynode) <= Distance Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns the indices of all project struts within Distance of Mynode. An empty strut list
        ''' gives Nothing rather than an empty list.
        ''' </summary>
        Public Shared Function ListWithinDistanceFromNodePlan(ByRef Mynode As NodeTools.Node, ByRef Pr As CountryLookup.ProjectModel, ByRef IN_STR As Integer, Optional Distance As Double = 0.1) As List(Of Integer)

            If Pr.Struts.Count = 0 Then Return Nothing
            Dim myList As New List(Of Integer)
            For j = 0 To Pr.Struts.Count - 1
                If Pr.Struts(j).IsWithinDistanceFromNodePlan(Mynode, Pr, IN_STR, Distance) Then myList.Add(j)
            Next
            Return myList
        End Function
        ''' <summary>
        ''' Finds the ledger connection that matches this strut and its WL1 waler, then resolves the
        ''' wall start and end through SetStartAndEndNodes. It returns Nothing if the start cannot
        ''' be resolved. The result is a two-item list: the node from the second SetStartAndEndNodes
        ''' call, and the stub node placed along the wall.
        ''' </summary>
        Public Function GetStubStartEndCoordinate(ByRef Pr As CountryLookup.ProjectModel) As List(Of NodeTools.Node)
            Dim myConnectionItem As ConnectionLayout.SteelConnection = ConnectionLayout.SteelConnection.ReturnMatch(Pr.Ledgers, Me.Tag, Pr.Walers(Me.WL1_Index).Tag)
            Dim StubNode As New NodeTools.Node(False)
            Dim myWall_Start As New NodeTools.Node(False)
            Dim myWall_End As New NodeTools.Node(False)
            myWall_Start = Pr.Nodes(Me.StartNodeIndex).Clone(False)
            ' A negative EndNodeIndex leaves the wall end as a default new node, which then feeds
            ' the wall length below.
            If Me.EndNodeIndex >= 0 Then
                myWall_End = Pr.Nodes(Me.EndNodeIndex).Clone(False)
            End If

            Dim Non2 As Double = BinaryResources.GetDouble(8)
            Dim ANGLE2 As Double = BinaryResources.GetDouble(8)
            If Not Me.GENERALTYPE = BinaryResources.GetInt(2) Then
                If Me.UseWaleN1 Then
                    Dim myOffset1 As Double = Me.OFFset1
                End If
                If Me.UseWaleN2 Then
                    Dim myOffset2 As Double = Me.OFFset2
                End If
            End If
            ' Only the resource-coded type passes the WL1 waler's horizontal angle into
            ' SetStartAndEndNodes. Other types pass the resource default for both angle arguments.
            If Me.GENERALTYPE = BinaryResources.GetInt(15) Then
                Non2 = Pr.Walers(Me.WL1_Index).GetHorizontalAngleRAD(Pr.Nodes, Pr.Connectors, Pr.WallPerimeters, False)
                ANGLE2 = Non2
            End If

            Dim Succeed1 As Boolean, Succeed2 As Boolean
            SetStartAndEndNodes(myWall_Start, myWall_End, Pr.Nodes, Non2, ANGLE2, Pr.WallPerimeters, Pr.Walers, True, Pr, Succeed1, Succeed2)
            If Not Succeed1 Then Return Nothing

            Dim myAddStartV1 As New NodeTools.Node(False)
            Dim myAddStartV2 As New NodeTools.Node(False)
            If Succeed1 Or Succeed2 Then
                SetStartAndEndNodes(myAddStartV1, myAddStartV2, Pr.Nodes, Non2, ANGLE2, Pr.WallPerimeters, Pr.Walers, False, Pr, False, False)
            End If
            'Ready To Assign The StartNode and the End Node 
            Dim myWallLenght As Double = Node_DistancePlan(myWall_Start, myWall_End)
            ' For the resource-coded beam type the stub sits at the wall start. Otherwise it sits
            ' Stub_L times Span along the wall direction.
            If myConnectionItem.ConnectionBeamType = BinaryResources.GetInt(2) Then
                StubNode.X = myWall_Start.X
                StubNode.Y = myWall_Start.Y
                StubNode.Z = myWall_Start.Z
            Else
                ' Example: a wall length of 5000 with Stub_L 0.5 and Span 1000 gives a fraction of
                ' 500/5000 = 0.1. A zero wall length gives a Double infinity or NaN coordinate.
                StubNode.X = myWall_Start.X + myConnectionItem.Stub_L * Pr.GeneralInfo.Span / myWallLenght * (myWall_End.X - myWall_Start.X)
                StubNode.Y = myWall_Start.Y + myConnectionItem.Stub_L * Pr.GeneralInfo.Span / myWallLenght * (myWall_End.Y - myWall_Start.Y)
                StubNode.Z = myWall_Start.Z + myConnectionItem.Stub_L * Pr.GeneralInfo.Span / myWallLenght * (myWall_End.Z - myWall_Start.Z)

            End If
            Return New List(Of NodeTools.Node) From {myAddStartV1.Clone(False), StubNode.Clone(False)}
        End Function
    End Class
End Module
