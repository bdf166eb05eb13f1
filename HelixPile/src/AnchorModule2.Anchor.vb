Partial Module AnchorModule2

    ''' <summary>
    ''' Deletes the 3D anchor at AnchorIndex. With ReDefine the anchors that crossed it forget it.
    ''' </summary>
    Public Sub Delete_Anchor3D(ByRef Anchors As List(Of Anchor), ByRef AnchorIndex As Integer, Optional ByVal ReDefine As Boolean = True)
        ' A missing list or an index outside the list leaves everything unchanged, so a stale
        ' selection index is harmless.
        If Anchors Is Nothing OrElse AnchorIndex < 0 OrElse AnchorIndex >= Anchors.Count Then Exit Sub
        ' The tag is read before RemoveAt, because after removal the same index refers to the
        ' following anchor or to none.
        Dim deletedTag As String = Anchors(AnchorIndex).Tag
        Anchors.RemoveAt(AnchorIndex)
        If ReDefine Then
            For Each a2 In Anchors
                ' List.Remove drops only the first occurrence of the tag from each list. Anchors
                ' whose list is Nothing are skipped.
                If a2.IntersectedAnchorTAGS IsNot Nothing Then a2.IntersectedAnchorTAGS.Remove(deletedTag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A tieback (anchor) of the 3D excavation model, or a rock bolt of a tunnel: it starts at a
    ''' waler, a bracing line, a wall item or a node (StartConnectionKind; 0 a waler or bracing
    ''' line, 4 a tunnel lining) and runs along DIR into the ground, with a free and a fixed length.
    ''' The 3D counterpart of the 2D SoilReinforcement and sibling of StrutHelpers.Strut.
    ''' </summary>
    Public Class Anchor

        Public Name As String = ""
        Public Tag As String = ""
        ''' <summary>
        ''' One flag per stage, indexed by stage number. The single default entry stands for every
        ''' stage, because the readers below clamp the stage to the last stored index.
        ''' </summary>
        Public IsActive() As Boolean = {True}
        Public UserActive As Boolean = True
        Public AutoGEN As Boolean
        ''' <summary>
        ''' Holds the per-stage results used below: FxST and FxEND at the two ends, AxialForces,
        ''' Pall and PallSTR.
        ''' </summary>
        Public MySupport As New SoilReinforcement.Support

        'connections
        Public StartConnectionKind As Integer
        Public EndConnectionKind As Integer
        ''' <summary>
        ''' Positions in the project's waler list, -1 for none. UseWale1 and UseWale2 test them
        ''' together with the connection kinds.
        ''' </summary>
        Public WS_Index1 As Integer = -1
        Public WS_Index2 As Integer = -1
        Public StartWalerTag As String = ""
        Public EndWalerTag As String = ""
        Public ConnectToBracingLineStart As Boolean
        Public ConnectToBracingLineEND As Boolean
        Public ConnectBracingLineTagStart As String = ""
        Public AttachToWallItemTag As String = ""
        ''' <summary>
        ''' Index into Project.Nodes, -1 for none. ReadjustForDeletedNode keeps it in step when
        ''' model nodes are removed.
        ''' </summary>
        Public StartNodeIndex As Integer = -1
        Public EndNodeIndex As Integer = -1
        ''' <summary>
        ''' Distances along the waler from its start node. DistanceFromStartWaleNode returns them as
        ''' stored.
        ''' </summary>
        Public StartOffset As Double
        Public EndOffset As Double

        'geometry
        Public X_START As New NodeTools.Node(False)
        Public X_END As New NodeTools.Node(False)
        ''' <summary>
        ''' DIR need not have unit length, because GetEndNodeFromDirectionVector divides by its
        ''' length.
        ''' </summary>
        Public DIR As New SlabReinforcement.SlabPoint
        Public DrawNodes() As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint() {}
        Public angleZ As Double         'inclination, degrees
        Public angleB As Double         'angle in plan, degrees
        Public Lfree As Double
        Public Lfix As Double
        Public InstallTolerance As Double   'installation deviation, percent of the length
        ''' <summary>
        ''' Tags of other anchors that this one crosses. Delete_Anchor3D removes a deleted anchor's
        ''' tag from these lists.
        ''' </summary>
        Public IntersectedAnchorTAGS As New List(Of String)

        'section and prestress
        Public TB_Index As Integer      'tieback section (Project.Slots)
        Public IsPrestressed As Boolean
        Public Prestress As Double

        'tunnel rock bolts
        Public TUNNEL_TAG As String = ""
        Public TUNNEL_LINESEGTAG As String = ""
        Public TUNNEL_CALCITEM_TAG As String = ""
        ''' <summary>
        ''' -1 while the anchor belongs to no tunnel calculation item.
        ''' </summary>
        Public TUNNEL_CALCITEM_INDEX As Integer = -1

        Public Sub New()
        End Sub

        Public Sub New(ByVal SetTag As Boolean, ByRef FoundationProject As CountryLookup.ProjectModel)
            ' The project's AnchorCount is passed ByRef, so SetTag moves it past the number just
            ' used. For example, a count of 7 gives the tag "AN3D_7" and leaves the count at 8.
            If SetTag Then Me.SetTag(FoundationProject.AnchorCount)
        End Sub

        Public Sub SetTag(ByRef CurrentSetRef As Integer)
            Me.Tag = "AN3D_" & CurrentSetRef
            ' The increment goes back to the caller's counter, so tags made only through this
            ' method never repeat.
            CurrentSetRef += 1
        End Sub

        ''' <summary>The anchor starts at a waler.</summary>
        Public Function UseWale1() As Boolean
            ' A start kind of 0 means a waler only while the bracing-line flag is off and a waler
            ' index is set. With the flag on, the head is on a bracing line instead.
            Return StartConnectionKind = 0 AndAlso Not ConnectToBracingLineStart AndAlso WS_Index1 >= 0
        End Function
        ''' <summary>The anchor ends at a waler (a tie between two walers).</summary>
        Public Function UseWale2() As Boolean
            ' Same test for the end: kind 0 with no bracing-line flag and a waler index of 0 or
            ' more.
            Return EndConnectionKind = 0 AndAlso Not ConnectToBracingLineEND AndAlso WS_Index2 >= 0
        End Function
        ''' <summary>The anchor's end is tied to a node of the model.</summary>
        Public Function UseNode2() As Boolean
            Return EndNodeIndex >= 0
        End Function

#Region "Stages"
        Public Sub AddStage(ByRef CurrentMaxStage As Integer)
            ' The array grows up to index CurrentMaxStage and each new stage copies the last
            ' stored state. For example, {T,F} with 4 becomes {T,F,F,F,F}. It never shrinks.
            Dim n As Integer = IsActive.GetUpperBound(0)
            If CurrentMaxStage <= n Then Exit Sub
            ReDim Preserve IsActive(CurrentMaxStage)
            ' An empty array has upper bound -1 and no state to copy, so its new entries stay
            ' False.
            If n >= 0 Then
                For i As Integer = n + 1 To CurrentMaxStage
                    IsActive(i) = IsActive(n)
                Next
            End If
        End Sub

        Public Sub DeleteStage(ByRef StageIndex As Integer)
            Dim n As Integer = IsActive.GetUpperBound(0)
            ' The check n = 0 keeps at least one entry, so an anchor never loses its last stage
            ' state. An index outside the array changes nothing.
            If n = 0 OrElse StageIndex < 0 OrElse StageIndex > n Then Exit Sub
            GeometryHelpers.Array_RemoveItem(IsActive, StageIndex)
        End Sub

        ''' <summary>Inserts a stage at StageIndex that copies the state of the stage there.</summary>
        Public Sub InsertStage(ByRef StageIndex As Integer, ByRef MaximumStageCount As Integer)
            ' AddStage runs first so the array already covers MaximumStageCount before one more
            ' slot is added for the insert.
            AddStage(MaximumStageCount)
            Dim n As Integer = IsActive.GetUpperBound(0)
            If StageIndex < 0 OrElse StageIndex > n Then Exit Sub
            ReDim Preserve IsActive(n + 1)
            ' The loop shifts entries from the end back to StageIndex + 1. For example, {T,F,T}
            ' with StageIndex 1 becomes {T,F,F,T}, so stages 1 and 2 both hold the old stage-1
            ' state.
            For i As Integer = n + 1 To StageIndex + 1 Step -1
                IsActive(i) = IsActive(i - 1)
            Next
        End Sub

        ''' <summary>Makes sure the anchor holds a state for every stage up to nmax.</summary>
        Public Sub RecheckStages(ByVal nmax As Integer)
            ' A null or empty array is reset to one active entry. AddStage then copies that True
            ' to every stage up to nmax.
            If IsActive Is Nothing OrElse IsActive.Length = 0 Then IsActive = {True}
            AddStage(nmax)
        End Sub

        Public Sub SetActive(ByVal FromStage As Integer, ByVal ToStage As Integer)
            SetState(FromStage, ToStage, True)
        End Sub
        Public Sub SetInActive(ByVal FromStage As Integer, ByVal ToStage As Integer)
            SetState(FromStage, ToStage, False)
        End Sub
        Private Sub SetState(ByVal FromStage As Integer, ByVal ToStage As Integer, ByVal State As Boolean)
            ' Growing the array to ToStage keeps the loop in bounds. A negative FromStage is
            ' clamped to 0, and a ToStage below FromStage changes nothing.
            If ToStage > IsActive.GetUpperBound(0) Then AddStage(ToStage)
            For i As Integer = Math.Max(FromStage, 0) To ToStage
                IsActive(i) = State
            Next
        End Sub

        ''' <summary>The stages where the anchor is active; with LastStage beyond the stored stages an active last stage runs on to it.</summary>
        Public Function ReturnListOfActiveStages(ByVal FirstStage As Integer, ByVal LastStage As Integer) As List(Of Integer)
            Dim stages As New List(Of Integer)
            Dim upper As Integer = IsActive.GetUpperBound(0)
            ' Stored stages are listed from FirstStage, clamped to 0. If the last stored entry is
            ' True, every stage after it up to LastStage is added too. For example, {F,T,T} with 0
            ' and 5 gives 1, 2, 3, 4, 5.
            For i As Integer = Math.Max(FirstStage, 0) To upper
                If IsActive(i) Then stages.Add(i)
            Next
            If upper >= 0 AndAlso IsActive(upper) Then
                For i As Integer = upper + 1 To LastStage
                    stages.Add(i)
                Next
            End If
            Return stages
        End Function

        Public Sub ResetActivationsFromWaler(ByRef waler As WalerAnalysis.Waler)
            If waler Is Nothing OrElse waler.IsActive Is Nothing Then Exit Sub
            ' A clone, so the anchor owns its own array and later SetActive calls on the anchor do
            ' not change the waler's states.
            IsActive = DirectCast(waler.IsActive.Clone(), Boolean())
        End Sub

        ''' <summary>The anchor acts in the stage: switched on by the user and active there (or, on a waler, while the waler is).</summary>
        Public Function SupportIsActive(ByVal StageN As Integer, ByRef MyWPList As List(Of WallModel.WallPerimeter), ByRef MyWaleList As List(Of WalerAnalysis.Waler),
                                        ByRef My_DS_BoreLocation() As SummaryTableBuilder.DesignSection) As Boolean
            If Not UserActive Then Return False
            ' Stages beyond the stored ones take the last stored state.
            Dim r As Boolean = IsActive(Math.Min(StageN, IsActive.GetUpperBound(0)))
            ' The waler's state replaces r only while the anchor itself is active. On a waler, the
            ' anchor therefore acts only where both are active. A waler with no states leaves r as
            ' it is.
            If r AndAlso UseWale1() AndAlso MyWaleList IsNot Nothing AndAlso WS_Index1 < MyWaleList.Count Then
                Dim w As WalerAnalysis.Waler = MyWaleList(WS_Index1)
                If w.IsActive IsNot Nothing AndAlso w.IsActive.Length > 0 Then r = w.IsActive(Math.Min(StageN, w.IsActive.GetUpperBound(0)))
            End If
            Return r
        End Function

        ''' <summary>The anchor's head lies at the elevation, within the tolerance.</summary>
        Public Function IsWithinElevation(ByVal Elevation As Double, ByVal Tolerance As Double) As Boolean
            ' The absolute value of Tolerance is used, so a negative tolerance works the same as a
            ' positive one.
            Return Math.Abs(X_START.Z - Elevation) <= Math.Abs(Tolerance)
        End Function
#End Region

#Region "Results"
        Public Sub ResetResults(ByVal NStages As Integer, ByRef Project As CountryLookup.ProjectModel)
            ' The per-stage arrays get NStages + 1 entries, stages 0 to NStages. FxST and FxEND
            ' are reallocated, which zeroes any forces stored before.
            SoilReinforcement.Redim_Support_Nstages(Me.MySupport, NStages, 0)
            ReDim Me.MySupport.FxEND(NStages)
            ReDim Me.MySupport.FxST(NStages)
        End Sub

        ''' <summary>
        ''' Tendon check of each active stage, as the 2D tieback check rates it: the allowable load of
        ''' the anchor's tieback section (Slots(TB_Index).TiebackFmax at the stage's FS_TiebackSTR)
        ''' against the stage's axial force (SoilReinforcement.Perform_SupportStressChecks).
        ''' </summary>
        Public Sub PerformStructuralChecks(ByRef AnchorIndex As Integer, ByRef Project As CountryLookup.ProjectModel)
            If TB_Index < 0 Then Exit Sub
            ' Only the first design section and its first wall supply the safety factors for every
            ' stage.
            Dim ds As SummaryTableBuilder.DesignSection = Project.DesignSections(0)
            Dim n As Integer = Me.IsActive.GetUpperBound(0)
            ' Results are reallocated only when Pall is missing or shorter than the stage list.
            ' That also zeroes FxST and FxEND before Pass_Fx_AndMaxMinVals reads them.
            If MySupport.Pall Is Nothing OrElse MySupport.Pall.GetUpperBound(0) < n Then ResetResults(n, Project)
            ' Axial forces come from the end forces first, because the stress check of each stage
            ' uses them.
            Pass_Fx_AndMaxMinVals()
            For k As Integer = 0 To n
                If Not Me.IsActive(k) Then Continue For
                ' Stage numbers above the design section's GetNumberOfStages() use that bound
                ' instead.
                Dim st As Integer = Math.Min(k, ds.GetNumberOfStages())
                ' The allowable load is the section's TiebackFmax at the stage's FS_TiebackSTR.
                ' Copying it into Pall makes the check compare the force with the tendon's
                ' structural capacity alone.
                MySupport.PallSTR(k) = Project.Slots(TB_Index).TiebackFmax(ds.ProjectInfo, ds.Walls(0).Stages(st).FS_TiebackSTR)
                MySupport.Pall(k) = MySupport.PallSTR(k)
                SoilReinforcement.Perform_SupportStressChecks(MySupport, k, False, True)
            Next
        End Sub

        ''' <summary>
        ''' The axial force of an anchor on a bracing line in a stage: the line's horizontal load
        ''' (BracingLine.IntegrateLoad) over the anchor's tributary part of the line, from half-way to
        ''' the previous braced position (or the line's start) to half-way to the next (or the line's
        ''' end), resolved along the anchor's inclination.
        ''' </summary>
        Public Function AnchorsLoadOnBracingLine(ByRef Stage As Integer, ByRef Anchors As List(Of Anchor), ByRef BracingLine As BracingModel.BracingLine, ByRef Nodes As List(Of NodeTools.Node), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Struts As List(Of StrutHelpers.Strut), ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef Project As CountryLookup.ProjectModel) As Double
            ' A line without nodes has no length and carries no load.
            If BracingLine.Nodes.Count = 0 Then Return 0
            ' Positions along the line are measured by plan X only. The line's ends are the X
            ' values of its first and last nodes.
            Dim x As Double = X_START.X
            Dim lineStart As Double = BracingLine.Nodes(0).X
            Dim lineEnd As Double = BracingLine.Nodes(BracingLine.Nodes.Count - 1).X
            Dim prevPos, nextPos As Double
            ShoringSupportModule.WalerSupportCalculations.BracedLinePositioning.BraceLineFindPreviousBracedPositionOnLine(Stage, BracingLine.Tag, x, Walers, Anchors, Struts, prevPos, lineStart, True)
            ShoringSupportModule.WalerSupportCalculations.BracedLinePositioning.BraceLineFindNextBracedPositionOnLine(Stage, BracingLine.Tag, lineEnd, x, Walers, Anchors, Struts, nextPos, True)
            ' The tributary strip runs half-way to each neighbour. For example, a head at x = 10
            ' with braced positions at 6 and 18 gives a strip from 8 to 14. Where the position
            ' found is not beyond x on that side, the strip runs to the line's start or end.
            Dim xl As Double = If(prevPos < x, 0.5 * (prevPos + x), lineStart)
            Dim xr As Double = If(nextPos > x, 0.5 * (x + nextPos), lineEnd)
            Dim H As Double = BracingLine.IntegrateLoad(DesignSections, Stage, xl, xr)
            ' The horizontal load is divided by the cosine of the inclination. At angleZ = 30
            ' degrees this gives H / 0.866, about 1.155 H. When the cosine is below 1e-6, H is
            ' returned unresolved so there is no division by almost zero.
            Dim c As Double = Math.Cos(angleZ * Math.PI / 180)
            If Math.Abs(c) < 0.000001 Then Return H
            Return H / c
        End Function

        ''' <summary>The axial force of each stage is the larger of the forces at the two ends.</summary>
        Public Sub Pass_Fx_AndMaxMinVals(Optional setalsominmax As Boolean = False)
            ' Each stage takes the larger magnitude of the two ends. For example, FxST = -40 and
            ' FxEND = 55 give 55. FxST, FxEND and AxialForces need at least as many entries as
            ' IsActive.
            For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                Me.MySupport.AxialForces(i) = Math.Max(Math.Abs(MySupport.FxST(i)), Math.Abs(MySupport.FxEND(i)))
            Next
            ' With setalsominmax, both end forces are overwritten by that positive magnitude, so
            ' their signs are lost.
            If setalsominmax Then
                For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                    Me.MySupport.FxST(i) = Me.MySupport.AxialForces(i)
                    Me.MySupport.FxEND(i) = Me.MySupport.AxialForces(i)
                Next
            End If
        End Sub
#End Region

#Region "Geometry and FEM"
        ''' <summary>The point at distance L from the head along DIR.</summary>
        Public Function GetEndNodeFromDirectionVector(ByVal L As Double) As NodeTools.Node
            ' DIR is scaled to unit length, so L is a true distance. For example, DIR (3, 0, -4)
            ' and L = 10 give the head plus (6, 0, -8). A zero DIR returns a copy of the head.
            Dim len As Double = Math.Sqrt(DIR.X ^ 2 + DIR.Y ^ 2 + DIR.Z ^ 2)
            Dim n As New NodeTools.Node(False) With {.X = X_START.X, .Y = X_START.Y, .Z = X_START.Z}
            If len > 0 Then
                n.X += DIR.X / len * L
                n.Y += DIR.Y / len * L
                n.Z += DIR.Z / len * L
            End If
            Return n
        End Function

        ''' <summary>The anchor's head and end points (X_START, X_END), as new nodes.</summary>
        Public Function GetStartEndNodes(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef Nodes As List(Of NodeTools.Node), ByVal Stage As Integer,
                                         ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Perimeters As List(Of WallModel.WallPerimeter),
                                         ByVal UseTags As Boolean, ByRef Project As CountryLookup.ProjectModel) As List(Of NodeTools.Node)
            ' New nodes are built, so callers can move them without shifting the anchor's own
            ' X_START and X_END.
            Dim s As New NodeTools.Node(False) With {.X = X_START.X, .Y = X_START.Y, .Z = X_START.Z}
            Dim e As New NodeTools.Node(False) With {.X = X_END.X, .Y = X_END.Y, .Z = X_END.Z}
            Return New List(Of NodeTools.Node) From {s, e}
        End Function

        ''' <summary>Plan angle of the anchor's axis, seen from its head (AtStart) or from its end, as StrutHelpers.Strut.MyAngle.</summary>
        Public Function MyAngle(ByRef Nodes As List(Of NodeTools.Node), ByRef Walers As List(Of WalerAnalysis.Waler), ByVal AtStart As Boolean) As Double
            If AtStart Then
                ' In the AtStart case the end point is passed first and the head second. The other
                ' case passes them the other way round.
                Return GeometryHelpers.FindAnglefromX(X_END.X, X_END.Y, X_START.X, X_START.Y)
            End If
            Return GeometryHelpers.FindAnglefromX(X_START.X, X_START.Y, X_END.X, X_END.Y)
        End Function

        ''' <summary>Elevation of the anchor's head.</summary>
        Public Function GetStartElev(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef Nodes As List(Of NodeTools.Node), ByVal Stage As Integer,
                                     ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Perimeters As List(Of WallModel.WallPerimeter),
                                     ByVal UseTags As Boolean, ByRef Project As CountryLookup.ProjectModel) As Double
            Return X_START.Z
        End Function

        ''' <summary>Distance along the waler from its start node to the anchor's head (AtStart) or end.</summary>
        Public Function DistanceFromStartWaleNode(ByRef Waler As WalerAnalysis.Waler, ByVal AtStart As Boolean, ByRef Nodes As List(Of NodeTools.Node),
                                                  ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeters As List(Of WallModel.WallPerimeter),
                                                  ByRef Walers As List(Of WalerAnalysis.Waler), ByVal Typology As Boolean) As Double
            ' The stored offsets are returned as they are. No geometry is recomputed from the
            ' waler or the nodes.
            Return If(AtStart, StartOffset, EndOffset)
        End Function

        ''' <summary>Tag of the model item that the anchor's head is tied to.</summary>
        Public Function getStartTagFEM(ByVal UseWallItem As Boolean, ByRef Project As CountryLookup.ProjectModel) As String
            ' Order of precedence: a wall item tag when UseWallItem is set, then for kind 0 the
            ' bracing line or waler tag. Other kinds use the wall item tag, then the tag of the
            ' start node if its index is in range, and "" otherwise.
            If UseWallItem AndAlso AttachToWallItemTag <> "" Then Return AttachToWallItemTag
            If StartConnectionKind = 0 Then
                If ConnectToBracingLineStart Then Return ConnectBracingLineTagStart
                Return StartWalerTag
            End If
            If AttachToWallItemTag <> "" Then Return AttachToWallItemTag
            If StartNodeIndex >= 0 AndAlso Project IsNot Nothing AndAlso Project.Nodes IsNot Nothing AndAlso StartNodeIndex < Project.Nodes.Count Then
                Return Project.Nodes(StartNodeIndex).TAG
            End If
            Return ""
        End Function

        ''' <summary>Tag of the model item that the anchor's end is tied to; "" where it ends in the ground.</summary>
        Public Function getEndTagFEM(ByVal UseWallItem As Boolean) As String
            ' Only a waler end gives a tag. Ends on a bracing line, at a node or in the ground
            ' give "".
            If EndConnectionKind = 0 AndAlso Not ConnectToBracingLineEND AndAlso EndWalerTag <> "" Then Return EndWalerTag
            Return ""
        End Function

        ''' <summary>Axial stiffness terms of the tendon (section TB_Index).</summary>
        Public Sub GetTiebackEAFEM3D(ByRef EA_No_Grout As Double, ByRef EA As Double)
            ' The values come from the global CountryLookup.Project3D, not from a project
            ' argument. TB_Index must be a valid index into its Slots.
            Dim prj = CountryLookup.Project3D
            EA_No_Grout = prj.Slots(TB_Index).Afree * prj.GeneralInfo.Span ^ 2
            Dim iRebarMat = prj.Slots(TB_Index).RebarMatIndex
            ' The modulus is divided by Span squared when UnitSystem is 1 or Finish equals
            ' Revision, and multiplied by Width otherwise. VB's Or evaluates both comparisons.
            If prj.GeneralInfo.UnitSystem = 1 Or prj.GeneralInfo.Finish = prj.GeneralInfo.Revision Then
                EA = prj.RebarSteel(iRebarMat).E / prj.GeneralInfo.Span ^ 2
            Else
                EA = prj.RebarSteel(iRebarMat).E * prj.GeneralInfo.Width
            End If
        End Sub

        ''' <summary>Area, modulus and inertia of the grouted body (section TB_Index).</summary>
        Public Sub GetTiebackEAgroutFEM3D(ByRef ConcretePartOnly As Double, ByRef Ec As Double, ByRef InJectionPartOnly As Double)
            Dim prj = CountryLookup.Project3D
            Dim x2 As Calculations.Tieback = prj.Slots(TB_Index)
            ' The tendon's modulus over the concrete's gives the modular ratio used to turn the
            ' tendon area into an equivalent concrete area.
            Dim ModularRatio As Double = x2.Efree / prj.Concrete(x2.ConcMatIndex).E
            ' Transformed area is the grout disc minus the tendon plus the tendon times the ratio.
            ' For example, Dfix = 0.15, Afree = 0.001 and a ratio of 10 give 0.017671 - 0.001 +
            ' 0.01 = 0.026671, then multiplied by Span squared.
            ConcretePartOnly = (Math.PI * x2.Dfix ^ 2 / 4 - x2.Afree + ModularRatio * x2.Afree) * prj.GeneralInfo.Span ^ 2
            If prj.GeneralInfo.UnitSystem = 1 Or prj.GeneralInfo.Finish = prj.GeneralInfo.Revision Then
                Ec = prj.Concrete(x2.ConcMatIndex).E / prj.GeneralInfo.Span ^ 2
            Else
                Ec = prj.Concrete(x2.ConcMatIndex).E * prj.GeneralInfo.Width
            End If
            ' Second moment of area of a solid circle, pi times d to the fourth over 64, taken
            ' with the diameter Dfix scaled by Span.
            InJectionPartOnly = (Math.PI * (x2.Dfix * prj.GeneralInfo.Span) ^ 4) / 64
        End Sub

        ''' <summary>The bracing line with the tag, from the wall segments of the perimeters.</summary>
        Public Function GetBracingLineByTag(ByRef BracingTag As String, ByRef WP As List(Of WallModel.WallPerimeter)) As BracingModel.BracingLine
            ' Returns the first match, searching by perimeter, then segment, then line. Nothing in
            ' the chain is skipped, and Nothing is returned when no tag matches.
            If WP Is Nothing Then Return Nothing
            For Each p In WP
                If p.SEGS Is Nothing Then Continue For
                For Each seg In p.SEGS
                    If seg.BracingLines Is Nothing Then Continue For
                    For Each b In seg.BracingLines
                        If b.Tag = BracingTag Then Return b
                    Next
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>Shifts the node indexes after the model node DeletedNode was removed.</summary>
        Public Sub ReadjustForDeletedNode(ByRef DeletedNode As Integer, ByRef UseEXC As Boolean, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of Anchor))
            ' This acts on the whole list passed in, not only on this anchor. With node 5 deleted,
            ' index 7 becomes 6, while 5, 3 and -1 stay as they are.
            If Anchors Is Nothing Then Exit Sub
            For Each a In Anchors
                If a.StartNodeIndex > DeletedNode Then a.StartNodeIndex -= 1
                If a.EndNodeIndex > DeletedNode Then a.EndNodeIndex -= 1
            Next
        End Sub

        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Lengths, offsets and points are scaled by U.L. Angles stay in degrees and DIR is
            ' left as it is, since only its direction is used.
            Lfree *= U.L : Lfix *= U.L
            StartOffset *= U.L : EndOffset *= U.L
            If DoRound Then
                ' Rounding to U.h decimals happens after scaling.
                Lfree = Math.Round(Lfree, U.h) : Lfix = Math.Round(Lfix, U.h)
                StartOffset = Math.Round(StartOffset, U.h) : EndOffset = Math.Round(EndOffset, U.h)
            End If
            X_START.ModifyUnits(U.L, DoRound)
            X_END.ModifyUnits(U.L, DoRound)
            If DrawNodes IsNot Nothing Then
                For Each p In DrawNodes
                    ' Each draw point gets the whole conversion object and applies it through its
                    ' own ModifyUnits.
                    If p IsNot Nothing Then p.ModifyUnits(U, DoRound)
                Next
            End If
        End Sub
#End Region

#Region "Copy and lists"
        Public Sub CopyTo(ByRef A2 As Anchor, ByVal CopyTag As Boolean)
            ' A2 is replaced, not filled in, so the caller's variable ends up holding a new
            ' object. MemberwiseClone copies values and strings, but reference fields would still
            ' be shared, so each one is rebuilt below.
            A2 = DirectCast(Me.MemberwiseClone(), Anchor)
            ' Clearing the tag lets the caller give the copy a fresh one through SetTag. Otherwise
            ' tag lookups would meet two anchors with the same tag.
            If Not CopyTag Then A2.Tag = ""
            A2.IsActive = DirectCast(IsActive.Clone(), Boolean())
            A2.MySupport = New SoilReinforcement.Support
            SoilReinforcement.CopySupport(MySupport, A2.MySupport, False, True, True)
            A2.X_START = New NodeTools.Node(False) With {.X = X_START.X, .Y = X_START.Y, .Z = X_START.Z, .TAG = X_START.TAG, .Name = X_START.Name}
            A2.X_END = New NodeTools.Node(False) With {.X = X_END.X, .Y = X_END.Y, .Z = X_END.Z, .TAG = X_END.TAG, .Name = X_END.Name}
            A2.DIR = New SlabReinforcement.SlabPoint(DIR.X, DIR.Y, DIR.Z)
            If DrawNodes IsNot Nothing Then
                A2.DrawNodes = New SlabReinforcement.SlabPoint(DrawNodes.GetUpperBound(0)) {}
                For i As Integer = 0 To DrawNodes.GetUpperBound(0)
                    ' Null draw points stay null in the copy.
                    If DrawNodes(i) IsNot Nothing Then A2.DrawNodes(i) = DrawNodes(i).Clone()
                Next
            End If
            A2.IntersectedAnchorTAGS = New List(Of String)(IntersectedAnchorTAGS)
        End Sub

        Public Shared Function CloneList(ByRef T As List(Of Anchor)) As List(Of Anchor)
            ' A null input gives an empty list. Tags are kept, so each clone has the same tag as
            ' its original.
            Dim out As New List(Of Anchor)
            If T Is Nothing Then Return out
            For Each a In T
                Dim n As New Anchor
                a.CopyTo(n, True)
                out.Add(n)
            Next
            Return out
        End Function

        ''' <summary>
        ''' The anchors of a wall segment's tributary strip in a stage (as the walers and slabs of the
        ''' segment are found): active in the stage, of the given start connection kind (and wall item
        ''' tag, unless Tag is empty), with the head projecting between End1 and End2 in plan and lying
        ''' within the strip's width of that line. Their head elevations go to zCol (once each with
        ''' CheckIsUnique).
        ''' </summary>
        Public Shared Function ReturnListMatchingOnWallSegment(ByRef Anchors As List(Of Anchor), ByVal ConnectionKind As Integer, ByVal Tag As String, ByRef Stage As Integer, ByRef Segment As WallModel.WallSegment, ByRef End1 As NodeTools.Node, ByRef End2 As NodeTools.Node, ByRef Project As CountryLookup.ProjectModel, ByVal CheckIsUnique As Boolean, ByRef zCol As List(Of Double)) As List(Of Anchor)
            Dim OUT As New List(Of Anchor)
            ' The plan length of End1 to End2 is also the largest plan distance a head may lie
            ' from that line.
            Dim width As Double = GeometryHelpers.Node_DistancePlan(End1, End2)
            For Each a As Anchor In Anchors
                ' The stage is clamped to the last stored state, as in SupportIsActive.
                If Not a.IsActive(Math.Min(Stage, a.IsActive.GetUpperBound(0))) Then Continue For
                If a.StartConnectionKind <> ConnectionKind Then Continue For
                ' An empty Tag matches any wall item.
                If Tag <> "" AndAlso a.AttachToWallItemTag <> Tag Then Continue For
                Dim proj As New NodeTools.Node(False)
                ' Anchors for which FindProjectionPointToLineSegment returns False are skipped.
                If Not GeometryHelpers.FindProjectionPointToLineSegment(End1, End2, a.X_START, proj) Then Continue For
                If GeometryHelpers.Node_DistancePlan(a.X_START, proj) > width Then Continue For
                OUT.Add(a)
                ' CheckIsUnique compares elevations by exact Double equality, so two values that
                ' differ only by rounding are both added.
                If zCol IsNot Nothing AndAlso Not (CheckIsUnique AndAlso zCol.Contains(a.X_START.Z)) Then zCol.Add(a.X_START.Z)
            Next
            Return OUT
        End Function

        Public Shared Function ReturnFromTag(ByRef T As List(Of Anchor), ByRef Tag As String) As Anchor
            Dim i As Integer = ReturnIndexFromTag(T, Tag)
            If i < 0 Then Return Nothing
            Return T(i)
        End Function

        ''' <summary>
        ''' Returns the first anchor with the tag, or -1 for a null list or no match. ReturnFromTag
        ''' then gives Nothing.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef T As List(Of Anchor), ByRef Tag As String) As Integer
            If T Is Nothing Then Return -1
            For i As Integer = 0 To T.Count - 1
                If T(i).Tag = Tag Then Return i
            Next
            Return -1
        End Function

        ''' <summary>Removes the anchors whose waler or bracing line is no longer in the project.</summary>
        Public Shared Sub RemoveAnchorsThatAreNotAttached(ByRef Anchors As List(Of Anchor), ByRef Project As CountryLookup.ProjectModel)
            If Anchors Is Nothing Then Exit Sub
            ' The loop runs backwards, so RemoveAt never shifts anchors that have not been checked
            ' yet.
            For i As Integer = Anchors.Count - 1 To 0 Step -1
                Dim a As Anchor = Anchors(i)
                Dim attached As Boolean = True
                ' Only a kind-0 start is checked. Heads of other kinds count as attached.
                If a.StartConnectionKind = 0 Then
                    If a.ConnectToBracingLineStart Then
                        attached = a.GetBracingLineByTag(a.ConnectBracingLineTagStart, Project.WallPerimeters) IsNot Nothing
                    Else
                        attached = WalerAnalysis.Waler.ReturnFromTag(Project.Walers, a.StartWalerTag) IsNot Nothing
                    End If
                End If
                ' The end is checked only when it is a waler end with a tag.
                If attached AndAlso a.EndConnectionKind = 0 AndAlso a.EndWalerTag <> "" AndAlso Not a.ConnectToBracingLineEND Then
                    attached = WalerAnalysis.Waler.ReturnFromTag(Project.Walers, a.EndWalerTag) IsNot Nothing
                End If
                If Not attached Then Anchors.RemoveAt(i)
            Next
        End Sub

        Public Shared Sub SetTunnelTagsToList(ByRef T As List(Of Anchor), ByVal TunnelTag As String)
            ' Each of these setters gives every anchor in the list the same tunnel value,
            ' overwriting its own.
            For Each a In T : a.TUNNEL_TAG = TunnelTag : Next
        End Sub
        Public Shared Sub SetTunnelLineSegTagsToList(ByRef T As List(Of Anchor), ByVal LineSegTag As String)
            For Each a In T : a.TUNNEL_LINESEGTAG = LineSegTag : Next
        End Sub
        Public Shared Sub SetTunnelCaclItemTagsToList(ByRef T As List(Of Anchor), ByVal CalcItemTag As String)
            For Each a In T : a.TUNNEL_CALCITEM_TAG = CalcItemTag : Next
        End Sub
        Public Shared Sub SetTunnelCalcItemIndexToList(ByRef T As List(Of Anchor), ByVal CalcItemIndex As Integer)
            For Each a In T : a.TUNNEL_CALCITEM_INDEX = CalcItemIndex : Next
        End Sub
#End Region

#Region "XML"
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByVal ListName As String, ByVal ItemName As String, ByRef T As List(Of Anchor))
            ' The list element is written even for a null list, so reading it back gives an empty
            ' list.
            w.WriteStartElement(ListName)
            If T IsNot Nothing Then
                For Each a In T
                    a.WriteToXML(w, ItemName)
                Next
            End If
            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef T As List(Of Anchor))
            ' A null T gets a new list. An existing list is cleared, so its earlier anchors are
            ' replaced, not added to.
            If T Is Nothing Then T = New List(Of Anchor)
            T.Clear()
            For Each node As Xml.XmlNode In nodes
                Dim a As New Anchor
                ' Each item element's child elements are passed to ReadXML, which matches them by
                ' name.
                a.ReadXML(node.ChildNodes)
                T.Add(a)
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByVal ElementName As String)
            ' The invariant culture fixes the decimal point. A culture that writes commas as
            ' decimals would break the comma-joined points.
            Dim inv = Globalization.CultureInfo.InvariantCulture
            w.WriteStartElement(ElementName)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Tag", Tag)
            ' Stage flags are written as 1 and 0, e.g. {T,F,T} becomes "1,0,1".
            w.WriteElementString("IsActive", String.Join(",", IsActive.Select(Function(b) If(b, "1", "0"))))
            ' Boolean.ToString writes "True" or "False", which Boolean.Parse reads back in ReadXML
            ' and FromString.
            w.WriteElementString("UserActive", UserActive.ToString())
            w.WriteElementString("StartConnectionKind", StartConnectionKind.ToString(inv))
            w.WriteElementString("EndConnectionKind", EndConnectionKind.ToString(inv))
            w.WriteElementString("StartWalerTag", StartWalerTag)
            w.WriteElementString("EndWalerTag", EndWalerTag)
            w.WriteElementString("StartNodeIndex", StartNodeIndex.ToString(inv))
            w.WriteElementString("EndNodeIndex", EndNodeIndex.ToString(inv))
            w.WriteElementString("StartOffset", StartOffset.ToString(inv))
            w.WriteElementString("EndOffset", EndOffset.ToString(inv))
            w.WriteElementString("Start", String.Join(",", {X_START.X, X_START.Y, X_START.Z}.Select(Function(v) v.ToString(inv))))
            w.WriteElementString("End", String.Join(",", {X_END.X, X_END.Y, X_END.Z}.Select(Function(v) v.ToString(inv))))
            w.WriteElementString("Dir", String.Join(",", {DIR.X, DIR.Y, DIR.Z}.Select(Function(v) v.ToString(inv))))
            w.WriteElementString("angleZ", angleZ.ToString(inv))
            w.WriteElementString("angleB", angleB.ToString(inv))
            w.WriteElementString("Lfree", Lfree.ToString(inv))
            w.WriteElementString("Lfix", Lfix.ToString(inv))
            w.WriteElementString("TB_Index", TB_Index.ToString(inv))
            w.WriteElementString("IsPrestressed", IsPrestressed.ToString())
            w.WriteElementString("Prestress", Prestress.ToString(inv))
            w.WriteElementString("TunnelTag", TUNNEL_TAG)
            w.WriteElementString("TunnelLineSegTag", TUNNEL_LINESEGTAG)
            w.WriteElementString("TunnelCalcItemTag", TUNNEL_CALCITEM_TAG)
            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            ' Splits "x,y,z" into doubles. The Start, End and Dir cases read entries 0 to 2, so
            ' fewer than three values throw.
            Dim xyz = Function(s As String) s.Split(","c).Select(Function(v) Double.Parse(v, inv)).ToArray()
            ' Element order does not matter and unknown names are ignored. Fields without an
            ' element, such as WS_Index1, AttachToWallItemTag, InstallTolerance, DrawNodes and
            ' MySupport, keep the values they had.
            For Each n As Xml.XmlNode In nodes
                Dim t As String = n.InnerText
                Select Case n.Name
                    Case "Name" : Name = t
                    Case "Tag" : Tag = t
                    ' Any entry other than "1" reads as False.
                    Case "IsActive" : IsActive = t.Split(","c).Select(Function(v) v = "1").ToArray()
                    Case "UserActive" : UserActive = Boolean.Parse(t)
                    Case "StartConnectionKind" : StartConnectionKind = Integer.Parse(t, inv)
                    Case "EndConnectionKind" : EndConnectionKind = Integer.Parse(t, inv)
                    Case "StartWalerTag" : StartWalerTag = t
                    Case "EndWalerTag" : EndWalerTag = t
                    Case "StartNodeIndex" : StartNodeIndex = Integer.Parse(t, inv)
                    Case "EndNodeIndex" : EndNodeIndex = Integer.Parse(t, inv)
                    Case "StartOffset" : StartOffset = Double.Parse(t, inv)
                    Case "EndOffset" : EndOffset = Double.Parse(t, inv)
                    ' The point's coordinates are set in place, so any other reference to X_START
                    ' sees the new values.
                    Case "Start" : Dim v = xyz(t) : X_START.X = v(0) : X_START.Y = v(1) : X_START.Z = v(2)
                    Case "End" : Dim v = xyz(t) : X_END.X = v(0) : X_END.Y = v(1) : X_END.Z = v(2)
                    Case "Dir" : Dim v = xyz(t) : DIR = New SlabReinforcement.SlabPoint(v(0), v(1), v(2))
                    Case "angleZ" : angleZ = Double.Parse(t, inv)
                    Case "angleB" : angleB = Double.Parse(t, inv)
                    Case "Lfree" : Lfree = Double.Parse(t, inv)
                    Case "Lfix" : Lfix = Double.Parse(t, inv)
                    Case "TB_Index" : TB_Index = Integer.Parse(t, inv)
                    Case "IsPrestressed" : IsPrestressed = Boolean.Parse(t)
                    Case "Prestress" : Prestress = Double.Parse(t, inv)
                    Case "TunnelTag" : TUNNEL_TAG = t
                    Case "TunnelLineSegTag" : TUNNEL_LINESEGTAG = t
                    Case "TunnelCalcItemTag" : TUNNEL_CALCITEM_TAG = t
                End Select
            Next
        End Sub
#End Region

    End Class

End Module
