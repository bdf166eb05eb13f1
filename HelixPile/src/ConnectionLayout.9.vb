Imports DeepEx2
Imports DeepEx2.DE20._Types

Partial Friend Module ConnectionLayout

    Partial Public Class ConnectionRegenerator

        ''' <summary>
        ''' Finds or creates a cover plate for a strut connection and stores its tag on the
        ''' connection. Connections of any other STRUT_TAG_TYPE are left untouched. The plan sizes
        ''' come from the strut's corner profile, are raised to at least the connection beam's
        ''' dimensions, padded by one thickness step and rounded. A plate already in plates is
        ''' reused when ReturnListOfMatchingPlates finds one; otherwise a new plate is appended to
        ''' plates, so later calls with the same sizes can match it.
        ''' </summary>
        Public Shared Sub GenerateOrMatchStubCoverPlate(ByRef connection As SteelConnection, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef plates As List(Of SlopeStability2.BearingPlate), ByRef project As CountryLookup.ProjectModel, Optional thickness As Double = 0.0)

            'strut matched
            If connection.STRUT_TAG_TYPE = enMemberType.STRUT Then

                'go to strut
                Dim s = StrutHelpers.Strut.ReturnFromTag(project.Struts, connection.STRUT_TAG)

                'get profile
                Dim j = project.Corners(s.SP_Index).BeamData
                ' p1 and p2 are the two plan dimensions of the plate. They stay at zero when the
                ' profile type matches neither case below, so the connection beam's dimensions
                ' alone then set them.
                Dim p1 As Double
                Dim p2 As Double

                ' thickinches is the step used for padding, rounding and the fullN and tiltN
                ' widths. It starts as resource 15 and is replaced by resource 69 times info.Scale
                ' when UnitSystem exceeds resource integer 0.
                Dim thickinches As Double = BinaryResources.GetDouble(15)
                Dim coverplateNominalthick As Double = BinaryResources.GetDouble(9)

                If info.UnitSystem > BinaryResources.GetInt(0) Then
                    thickinches = BinaryResources.GetDouble(69) * info.Scale
                End If

                ' The rounding interval is the chosen step divided by resource 15, so on the
                ' scaled unit branch it follows info.Scale; fullN and tiltN below are fixed
                ' multiples of the same step.
                coverplateNominalthick = thickinches / BinaryResources.GetDouble(15)

                'get full plan width
                Dim fullN As Double = BinaryResources.GetDouble(17) * thickinches
                'tilt width
                Dim tiltN As Double = BinaryResources.GetDouble(50) * thickinches

                ' Profile type resource 0 uses depth D for both dimensions; type resource 3 pairs
                ' flange width bf with D, and IsFlat decides which of the two becomes p1.
                Select Case j.Type
                    Case BinaryResources.GetInt(0)
                        p1 = j.D
                        p2 = j.D
                    Case BinaryResources.GetInt(3)
                        If j.IsFlat Then
                            p1 = j.bf
                            p2 = j.D
                        Else
                            p1 = j.D
                            p2 = j.bf
                        End If
                End Select

                'consitder minimum stub dimensions
                Select Case connection.ConnectionBeamType
                    ' Beam type resource 0 compares p1 with the web thickness tw, other types
                    ' compare it with the flange width bf, and p2 is always at least the beam
                    ' depth D. Example: a profile depth of 300 and a connection beam D of 350 give
                    ' p2 = 350 before padding.
                    Case BinaryResources.GetInt(0)
                        p1 = Math.Max(p1, connection.Beam.tw)
                        p2 = Math.Max(p2, connection.Beam.D)
                    Case Else
                        p1 = Math.Max(p1, connection.Beam.bf)
                        p2 = Math.Max(p2, connection.Beam.D)
                End Select

                'add thickness offsets
                p1 += thickinches
                ' Both sizes are padded by one thickinches step before rounding, so the plate
                ' extends beyond the larger of profile and beam.
                p2 += thickinches

                'round up
                p1 = GeometryHelpers.RoundNumberUpToInterval(p1, coverplateNominalthick)
                ' p3 and p4 sit one thickinches step above the rounded p1 and p2, and the pairs
                ' (p1, p3) and (p2, p4) go to ReturnListOfMatchingPlates. Example: with a step of
                ' 10 and p1 rounded to 320, p3 is 330.
                Dim p3 = p1 + thickinches

                p2 = GeometryHelpers.RoundNumberUpToInterval(p2, coverplateNominalthick)
                Dim p4 = p2 + thickinches

                'get matching list
                Dim index = SlopeStability2.BearingPlate.ReturnListOfMatchingPlates(plates, p1, p3, p2, p4, fullN, tiltN)
                Dim cp As SlopeStability2.BearingPlate

                ' The list must be longer than resource index 1 before the element at that
                ' position is read, which keeps the index inside the list. A reused plate also has
                ' its ShapeType reset to the cover plate value.
                If index.Count > BinaryResources.GetInt(1) Then
                    'use relevant plate
                    cp = plates(index(BinaryResources.GetInt(1)))
                    cp.ShapeType = BinaryResources.GetInt(0)
                Else
                    'make new plate
                    cp = New SlopeStability2.BearingPlate(BinaryResources.GetInt(0) <> 0)
                    cp.Width = p1
                    cp.Btop = p2
                    ' The optional thickness wins when it is above resource 8; otherwise the strut
                    ' profile's tP is rounded to the same interval as the plan sizes.
                    If thickness > BinaryResources.GetDouble(8) Then
                        cp.Thickness = thickness
                    Else
                        cp.Thickness = GeometryHelpers.RoundNumberUpToInterval(j.tP, coverplateNominalthick)
                    End If

                    cp.ShapeType = BinaryResources.GetInt(0)
                    ' The name joins the rounded plan sizes and the thickness, so two plates
                    ' created with equal sizes get equal names; the connection keeps the tag, not
                    ' the name.
                    cp.Name = "CP" & p1 & "X" & p2 & "X" & cp.Thickness
                    plates.Add(cp)
                End If

                ' CoverPlateTag is set on both branches, linking the connection to either the
                ' reused or the new plate.
                connection.CoverPlateTag = cp.TAG

            End If
        End Sub

        ''' <summary>
        ''' Spreads a reference strut connection to every other strut connection whose strut uses an
        ''' imported section with the same SP_Index. It runs only when the reference strut is found
        ''' and is ImportFromSapDatabaseFile. For each match, CopyProperties is called with it and
        ''' its plan weld paths are reset. When the reference has stiffeners, SetStiffeners rebuilds
        ''' the match's stiffeners with the reference's stiffener thickness and weld.
        ''' </summary>
        Public Shared Sub MatchStrutConnections(ByRef connection As SteelConnection, ByRef connections As List(Of SteelConnection), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef plates As List(Of SlopeStability2.BearingPlate), ByRef project As CountryLookup.ProjectModel)

            'get strut defined
            Dim st = StrutHelpers.Strut.ReturnFromTag(project.Struts, connection.STRUT_TAG)
            If st Is Nothing Then
                Exit Sub
            End If

            If st.StrutSectionType = enSectionType.ImportFromSapDatabaseFile Then

                ' Each GoTo line2 below acts as Continue For. The loop skips the reference itself
                ' (same NAME), non-strut connections, struts that are not found, struts whose
                ' section is not imported, and struts with a different profile index.
                Dim spi = st.SP_Index

                'find matches
                For Each l As SteelConnection In connections


                    'id is not equal
                    If l.NAME = connection.NAME Then GoTo line2

                    'check strut
                    If l.STRUT_TAG_TYPE <> enMemberType.STRUT Then GoTo line2


                    ' A matched connection's strut is looked up by its own STRUT_TAG, so matching
                    ' compares section indices and not strut identity.
                    Dim std = StrutHelpers.Strut.ReturnFromTag(project.Struts, l.STRUT_TAG)
                    If std Is Nothing Then GoTo line2
                    If std.StrutSectionType <> enSectionType.ImportFromSapDatabaseFile Then GoTo line2


                    'check matched profile index
                    If std.SP_Index <> spi Then
                        GoTo line2
                    End If

                    'match properties
                    connection.CopyProperties(l)

                    'match alignment
                    SetWeldDrawingPathsPlan(l, project)

                    'valid referece
                    If connection.Stiffeners.Count > BinaryResources.GetInt(1) Then

                        Dim w = WalerAnalysis.Waler.ReturnFromTag(project.Walers, l.WALER_TAG)
                        ' inner is set only when the matched strut has GENERALTYPE 0, uses its
                        ' second wale, and the connection sits on that wale, that is, its
                        ' WALER_TAG equals project.Walers(WL2_Index).Tag. RegeneratePosition uses
                        ' the same test to pick the strut end.
                        Dim inner As Boolean = BinaryResources.GetInt(0) <> 0
                        Dim no As New List(Of String)

                        'inner or not depending on reference waler N2 index
                        If std.GENERALTYPE = 0 Then
                            If std.UseWaleN2 Then

                                If l.WALER_TAG = project.Walers(std.WL2_Index).Tag Then
                                    inner = BinaryResources.GetInt(1) <> 0
                                End If

                            End If
                        End If

                        'set the components (should be loaded as default already)
                        Dim maxstifflength As Double = BinaryResources.GetDouble(17) * (project.DesignLoads(w.WP_Index).BM.bf - project.DesignLoads(w.WP_Index).BM.tw)

                        ' maxstifflength is resource 17 times the waler beam's bf minus tw, read
                        ' from DesignLoads at the waler's WP_Index. With bf 300 and tw 12 it is
                        ' that factor times 288. The count check above guarantees that Stiffeners
                        ' has an element at index resource 1, and that element supplies T and
                        ' Weld.
                        SetStiffeners(l, w, std, project.WallPerimeters, project.Nodes, project.Connectors, inner, project.Walers, info, connection.Stiffeners(BinaryResources.GetInt(1)).T, connection.Stiffeners(BinaryResources.GetInt(1)).Weld, maxstifflength, project)

                    End If

line2:
                Next

            End If

        End Sub

        ''' <summary>
        ''' Waler counterpart of MatchStrutConnections. The reference's STRUT_TAG is looked up among
        ''' walers. A match needs STRUT_TAG_TYPE equal to resource integer 0, a found waler with an
        ''' imported section, and the same WL_Index. Each match gets CopyProperties and
        ''' SetWeldDrawingPathsPlan. When the reference has stiffeners, the match also gets
        ''' SetStiffenersWalerToWaler, using the reference stiffener's thickness and weld.
        ''' </summary>
        Public Shared Sub MatchWalerConnections(ByRef connection As SteelConnection, ByRef connections As List(Of SteelConnection), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef plates As List(Of SlopeStability2.BearingPlate), ByRef project As CountryLookup.ProjectModel)

            'get waler defined
            Dim st = WalerAnalysis.Waler.ReturnFromTag(project.Walers, connection.STRUT_TAG)
            If st Is Nothing Then
                Exit Sub
            End If

            If st.WalerSectionType = enSectionType.ImportFromSapDatabaseFile Then

                Dim spi = st.WL_Index

                'find matches
                For Each l As SteelConnection In connections


                    'id is not equal
                    If l.NAME = connection.NAME Then GoTo line1

                    'check waler
                    If l.STRUT_TAG_TYPE <> BinaryResources.GetInt(0) Then GoTo line1

                    Dim std = WalerAnalysis.Waler.ReturnFromTag(project.Walers, l.STRUT_TAG)

                    If std Is Nothing Then GoTo line1

                    If std.WalerSectionType <> enSectionType.ImportFromSapDatabaseFile Then GoTo line1

                    'check matched profile index
                    If std.WL_Index <> spi Then
                        GoTo line1
                    End If

                    'match properties
                    connection.CopyProperties(l)

                    'match alignment
                    SetWeldDrawingPathsPlan(l, project)

                    'valid referece
                    If connection.Stiffeners.Count > BinaryResources.GetInt(1) Then

                        ' w1 is the waler the matched connection sits on and std is the waler
                        ' named by its STRUT_TAG; both are passed to SetStiffenersWalerToWaler.
                        Dim w1 = WalerAnalysis.Waler.ReturnFromTag(project.Walers, l.WALER_TAG)
                        Dim no As New List(Of String)

                        Dim a1 = project.DesignLoads(w1.WP_Index).BM
                        Dim a2 = project.DesignLoads(w1.WP_Index).BM

                        'set the components (should be loaded as default already)
                        SetStiffenersWalerToWaler(w1, std, l, project.Nodes, project.Connectors, project.WallPerimeters, project.DesignLoads, project.GeneralInfo, connection.Stiffeners(BinaryResources.GetInt(1)).T, connection.Stiffeners(BinaryResources.GetInt(1)).Weld, project)

                    End If

line1:
                Next

            End If

        End Sub

        ''' <summary>
        ''' Repositions the connections in sg.Ledgers that sit on walerTag, have STRUT_TAG_TYPE zero
        ''' and name a strut that is found, by calling RegeneratePosition with the tilt angle taken
        ''' from resource 8.
        ''' </summary>
        Public Shared Sub RegenerateForMatchingWaleSegment(ByRef walerTag As String, ByRef sg As CountryLookup.ProjectModel)

            Dim defTiltHorHalf As Double = BinaryResources.GetDouble(8)

            'loop through coping regenerating strut connection per waler

            For Each la As SteelConnection In sg.Ledgers


                ' The numeric STRUT_TAG_TYPE is used as a Boolean in the next test, so any nonzero
                ' type jumps to line1 and only type zero reaches RegeneratePosition.
                If la.WALER_TAG = walerTag Then

                    'not a strut connection
                    If la.STRUT_TAG_TYPE Then
                        GoTo line1
                    End If

                    'strut
                    Dim st = StrutHelpers.Strut.ReturnFromTag(sg.Struts, la.STRUT_TAG)

                    If Not st Is Nothing Then

                        RegeneratePosition(la, sg, st, defTiltHorHalf)

                    End If

line1:

                End If

            Next

        End Sub

        ''' <summary>
        ''' Recomputes a strut connection's plan weld paths and components from the current waler
        ''' and strut geometry. It picks the strut end that bears on this waler (ni) and pulls that
        ''' point back along the strut by the thickness of the bearing plate attached at that end.
        ''' It then passes the waler angle, the shifted point and the unshifted copy to
        ''' SetWeldDrawingPathsPlan, and finally calls SetFromWalerAndStrut with the same ni.
        ''' </summary>
        Public Shared Sub RegeneratePosition(ByRef connection As SteelConnection, ByRef project As CountryLookup.ProjectModel, ByRef strut As StrutHelpers.Strut, ByRef tiltAngle As Double)

            ' An exception in any step below is caught and discarded, so the connection keeps
            ' whatever the completed calls had set and the loop in
            ' RegenerateForMatchingWaleSegment moves on to the next connection.
            Try

                'START REreferencing

                'check waler profile
                Dim w = WalerAnalysis.Waler.ReturnFromTag(project.Walers, connection.WALER_TAG)

                'get waler end nodes and left  right orientation
                Dim nodes1 = w.GetStartEndNodes(project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, BinaryResources.GetInt(0) <> 0)

                'get strut positioned left right and inclined properly
                Dim nodes2 As New List(Of NodeTools.Node)
                Dim ni As Boolean = BinaryResources.GetInt(0) <> 0

                'strut auto aligned to waler end nodes
                nodes2 = strut.GetStartEndNodes(BinaryResources.GetInt(1), project.Nodes, CountryLookup.Project3D.GeneralInfo, project.Walers, BinaryResources.GetInt(1) <> 0, project, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                Dim p1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

                'check for inner strut
                If strut.GENERALTYPE = 0 Then

                    If strut.UseWaleN2 Then

                        If connection.WALER_TAG = project.Walers(strut.WL2_Index).Tag Then
                            ni = BinaryResources.GetInt(1) <> 0
                        End If

                    End If

                End If

                ' ni selects the strut node at index resource 1, otherwise the node at index
                ' resource 0, as the end that meets this waler.
                If ni Then

                    'second is in
                    p1 = nodes2(BinaryResources.GetInt(1))

                Else

                    'first is in
                    p1 = nodes2(BinaryResources.GetInt(0))

                End If


                Dim r1 = nodes1(BinaryResources.GetInt(1))
                Dim r2 = nodes1(BinaryResources.GetInt(0))

                ' maref is the angle that FindAnglefromX gives from r1 to r2; it goes to
                ' SetWeldDrawingPathsPlan together with the waler.
                Dim maref As Double = GeometryHelpers.FindAnglefromX(r1, r2)

                nodes1(BinaryResources.GetInt(0)) = r2
                nodes1(BinaryResources.GetInt(1)) = r1

                Dim d1 = nodes2(BinaryResources.GetInt(1))
                Dim d2 = nodes2(BinaryResources.GetInt(0))

                ' mach is the strut's angle, found the same way, and sets the direction of the
                ' plate offset below.
                Dim mach As Double = GeometryHelpers.FindAnglefromX(d1, d2)

                nodes2(BinaryResources.GetInt(0)) = d2
                nodes2(BinaryResources.GetInt(1)) = d1

                'check if already has start or end tag references
                Dim is1 = p1.Clone(BinaryResources.GetInt(1) <> 0)

                ' is1 holds p1 before any plate offset, so SetWeldDrawingPathsPlan receives both
                ' the raw point and the shifted point. dispos is the plate thickness times Span,
                ' lengthened by 1/|cos(tiltAngle)|. Example: thickness 0.02 with Span 1000 gives
                ' 20 at tilt 0 and 40 at tilt π/3.
                Dim dispos As Double = 0.0

                If ni Then
                    ' The inner end uses the start plate and the other end uses the end plate. The
                    ' offset needs both a tag longer than resource integer 3 and a plate that is
                    ' found; otherwise p1 stays the raw strut node. The offset is negative along
                    ' mach and starts from the same node index chosen for p1.
                    If strut.AttachedStartPlateTag.Length > BinaryResources.GetInt(3) Then

                        'start tag
                        Dim cp = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, strut.AttachedStartPlateTag)

                        If Not cp Is Nothing Then

                            'offsetposition
                            dispos += (cp.Thickness * CountryLookup.Project3D.GeneralInfo.Span) / Math.Abs(Math.Cos(tiltAngle))

                            'reset
                            p1 = GeometryHelpers.OffSetNodeObj(nodes2(BinaryResources.GetInt(1)), -dispos, mach, BinaryResources.GetDouble(8))
                        End If

                    End If
                Else
                    If strut.AttachedEndPlateTag.Length > BinaryResources.GetInt(3) Then

                        'end tag
                        Dim cp = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, strut.AttachedEndPlateTag)

                        If Not cp Is Nothing Then

                            'offsetposition
                            dispos += (cp.Thickness * CountryLookup.Project3D.GeneralInfo.Span) / Math.Abs(Math.Cos(tiltAngle))

                            'reset
                            p1 = GeometryHelpers.OffSetNodeObj(nodes2(BinaryResources.GetInt(0)), -dispos, mach, BinaryResources.GetDouble(8))
                        End If

                    End If

                End If

                'get offset per cp
                SetWeldDrawingPathsPlan(connection, strut, tiltAngle, ni, CountryLookup.Project3D.GeneralInfo, maref, p1, w, is1, project)
                ' SetFromWalerAndStrut runs after the weld paths are placed and receives the same
                ' ni choice.
                SetFromWalerAndStrut(connection, w, strut, project.WallPerimeters, project.Nodes, project.Connectors, ni, BinaryResources.GetInt(1) <> 0, project.Walers, CountryLookup.Project3D.GeneralInfo, BinaryResources.GetInt(1) <> 0, project)

            Catch ex As Exception

            End Try

        End Sub

    End Class

    Partial Public Class ConnectionDrawer

        ''' <summary>
        ''' Draws a plan view of one connection for a report. The assigned waler is drawn over the
        ''' graph's full Y range. Then, depending on STRUT_TAG_TYPE, either a strut with any bearing
        ''' plate, cover plate and stub, or a second waler, is drawn off the waler face along
        ''' AngHOR. The copy aa is moved to the strut end or the waler-to-waler reference node and
        ''' rotated against the waler angle, and its components and weld notes are drawn. Nothing is
        ''' drawn when the waler tag is not found.
        ''' </summary>
        Public Shared Sub DrawForReport(ByRef connection As SteelConnection, ByRef gr As System.Drawing.Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef originX As Integer, ByRef originY As Integer, ByRef style As Integer, ByRef showAll As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, forPrint As Boolean, ByRef project As CountryLookup.ProjectModel)


            Dim an As Double
            Dim HasCP As Boolean

            'get the waler assigned to connection

            Dim w = WalerAnalysis.Waler.ReturnFromTag(project.Walers, connection.WALER_TAG)

            If w Is Nothing Then
                Exit Sub
            End If

            'get angle
            Dim Angx = w.GetHorizontalAngleRAD(project.Nodes, project.Connectors, project.WallPerimeters, BinaryResources.GetInt(1) <> 0)

            'waler profile
            Dim p = project.DesignLoads(w.WL_Index)

            Dim j4 As Double
            Dim j6 As Double

            'draw
            Dim n1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim n2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)


            ' n1 and n2 span settings.Ymin to Ymax, so the waler runs the full height of the
            ' drawing. sectionOffset is resource 17 times the waler depth D times Span.
            n1.Y = settings.Ymin
            n2.Y = settings.Ymax

            'scale
            Dim scale = settings.XScale

            'convert to mm for drawing
            Dim unitscale As Double = info.Span * scale

            'use full capping part
            Dim CappingHeight As Double = BinaryResources.GetDouble(198)

            'get full depth of section
            Dim sectionOffset As Double = BinaryResources.GetDouble(17) * project.DesignLoads(w.WL_Index).BM.D * info.Span


            'make local clone for uskeing to match native coordinates
            Dim aa As SteelConnection = connection.Clone(BinaryResources.GetInt(0) <> 0)

            'node for top and bottom of plate and tilt location
            Dim cp1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            ' cp1 is never moved and marks the start of the stub; cp2 is where the strut starts
            ' and is pushed past any plate or stub; tilt is the far end of the strut piece that is
            ' drawn.
            Dim cp2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim tilt As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

            ' VB runs only the first Case whose value matches, so the waler-to-waler branch below
            ' runs only when STRUT_TAG_TYPE equals resource integer 0 and that value is not 0.
            Select Case connection.STRUT_TAG_TYPE

                Case 0

                    'start point is waler face
                    n1.X = -sectionOffset
                    ' The waler is first drawn with its face at minus sectionOffset; n1 and n2
                    ' then move back to x = resource 8 for the strut side.
                    n2.X = -sectionOffset

                    'draw them on a path
                    Dim gp As New Drawing2D.GraphicsPath
                    PlanRenderer2.DrawPlan_Beam(gr, p.BM, originX, originY, settings, scale, unitscale, n1, n2, CappingHeight, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), gp, System.Drawing.Brushes.Transparent, BinaryResources.GetInt(0) <> 0)

                    'full depth

                    'start point is waler face
                    n1.X = BinaryResources.GetDouble(8)
                    n2.X = BinaryResources.GetDouble(8)

                    'get strut propertumn
                    Dim st = StrutHelpers.Strut.ReturnFromTag(project.Struts, connection.STRUT_TAG)

                    ' wy is the strut's plan width, and gap (resource 11 times wy) is the drawn
                    ' length of the strut beyond cp2.
                    Dim wy = st.PlanWidth(project)

                    'strut node
                    Dim sn_start As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

                    'get gap
                    Dim gap = wy * BinaryResources.GetDouble(11)
                    Dim angleRAD = -connection.AngHOR

                    Select Case connection.ConnectionBeamType

                        Case 0

                            'get plate if any
                            Dim cp As SlopeStability2.BearingPlate = Nothing

                            'get strut writing at this waleductor
                            If connection.IsAtStartOfStrut(st, project.Walers) Then

                                ' The plate at the strut end on this waler is taken from
                                ' AttachedStartPlateTag or AttachedEndPlateTag, as in
                                ' RegeneratePosition, but here a tag must be longer than resource
                                ' integer 2.
                                If st.AttachedStartPlateTag.Length > BinaryResources.GetInt(2) Then

                                    'get start plate
                                    cp = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, st.AttachedStartPlateTag)

                                End If

                            Else

                                If st.AttachedEndPlateTag.Length > BinaryResources.GetInt(2) Then

                                    'get end plate
                                    cp = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, st.AttachedEndPlateTag)

                                End If

                            End If

                            'if plate exists
                            If Not cp Is Nothing Then

                                'draw a plate
                                Dim p10 As New Drawing2D.GraphicsPath
                                cp.DrawPlan(gr, cp2, settings, originX, originY, info, BinaryResources.GetDouble(12), System.Drawing.Color.Yellow, p10)

                                'new gap
                                Dim grgap = cp.Thickness * info.Span
                                ' After the plate is drawn at cp2, cp2.X moves by the plate
                                ' thickness times Span, so the strut starts beyond the plate.
                                cp2.X += grgap

                            End If

                        ' Stub beam types replace wy with the connection beam depth times Span and
                        ' reset the strut rotation. Types 1 and 2 also take Stub_L as an, while
                        ' type 3 leaves an at zero.
                        Case 1, 2

                            HasCP = BinaryResources.GetInt(0) <> 0

                            an = connection.Stub_L
                            angleRAD = BinaryResources.GetDouble(8)
                            wy = connection.Beam.D * info.Span

                        Case 3

                            HasCP = BinaryResources.GetInt(0) <> 0
                            angleRAD = BinaryResources.GetDouble(8)
                            wy = connection.Beam.D * info.Span

                    End Select

                    '
                    Dim bru As New SolidBrush(Color.Transparent)
                    Dim pat As New Drawing2D.GraphicsPath

                    'cover plate
                    If HasCP Then

                        'full length
                        Dim cpl As Double = BinaryResources.GetDouble(8)
                        Dim coverPlate As SlopeStability2.BearingPlate = Nothing

                        ' Only beam type resource integer 2 looks up a cover plate. Without one,
                        ' cpl stays at the resource 8 value.
                        If connection.ConnectionBeamType = BinaryResources.GetInt(2) Then

                            coverPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(project.BearingPlates, connection.CoverPlateTag)

                            If Not coverPlate Is Nothing Then

                                cpl = coverPlate.Thickness

                            End If

                        End If

                        ' L1 reaches the stub end (sn_start) and L2 reaches the strut start (cp2),
                        ' each measured from cp1 along AngHOR and each with a skew term of
                        ' resource 17 times wy times tan|AngHOR| after ToRadians. At AngHOR 45 the
                        ' tangent is 1, so the skew term is resource 17 times wy. L1 adds an to
                        ' Stub_C and L2 adds cpl.
                        Dim L1 = (connection.Stub_C + an) * CountryLookup.Project3D.GeneralInfo.Span + BinaryResources.GetDouble(17) * wy * Math.Tan(Math.Abs(GeometryHelpers.ToRadians(connection.AngHOR)))
                        Dim L2 As Double

                        Select Case connection.ConnectionBeamType

                            Case 1, 2

                                L2 = (connection.Stub_C + cpl) * CountryLookup.Project3D.GeneralInfo.Span + BinaryResources.GetDouble(17) * wy * Math.Tan(Math.Abs(GeometryHelpers.ToRadians(connection.AngHOR)))

                            Case BinaryResources.GetInt(2)

                                L2 = (connection.Stub_C + cpl) * CountryLookup.Project3D.GeneralInfo.Span + BinaryResources.GetDouble(17) * wy * Math.Tan(Math.Abs(GeometryHelpers.ToRadians(connection.AngHOR)))

                        End Select

                        'get cover plate nodes
                        sn_start.X = cp1.X + L1 * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR))
                        sn_start.Y = cp1.Y + L1 * Math.Sin(GeometryHelpers.ToRadians(connection.AngHOR))

                        cp2.X = cp1.X + L2 * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR))
                        cp2.Y = cp1.Y + L2 * Math.Sin(GeometryHelpers.ToRadians(connection.AngHOR))


                        'waler
                        Dim a1 As Double = connection.AngHOR

                        'cover plate
                        PlanRenderer2.DrawPlan_Beam(gr, aa.Beam, originX, originY, settings, scale, unitscale, cp1, sn_start, BinaryResources.GetDouble(198), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, -a1, BinaryResources.GetDouble(8), pat, bru, BinaryResources.GetInt(1) <> 0)

                        ' The cover plate outline is drawn at the stub end sn_start, rotated by
                        ' resource 12 plus the connection angle.
                        If Not coverPlate Is Nothing Then

                            Dim p10 As New Drawing2D.GraphicsPath
                            coverPlate.DrawPlan(gr, sn_start, settings, originX, originY, info, BinaryResources.GetDouble(12) + GeometryHelpers.ToRadians(connection.AngHOR), System.Drawing.Color.Yellow, p10)

                        End If


                    End If

                    'offset start gap
                    tilt.X = cp2.X + gap * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR))
                    ' tilt sits gap beyond cp2 along AngHOR, and the strut profile is read from
                    ' Corners at the strut's SP_Index.
                    tilt.Y = cp2.Y + gap * Math.Sin(GeometryHelpers.ToRadians(connection.AngHOR))

                    Dim p4 = project.Corners(st.SP_Index).BeamData

                    'draw strut full
                    PlanRenderer2.DrawPlan_Beam(gr, p4, originX, originY, settings, scale, unitscale, cp2, tilt, BinaryResources.GetDouble(198), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, angleRAD, BinaryResources.GetDouble(8), pat, bru, BinaryResources.GetInt(1) <> 0)

                    'get strut nodes
                    Dim r = st.GetStartEndNodes(BinaryResources.GetInt(1), project.Nodes, info, project.Walers, BinaryResources.GetInt(1) <> 0, project, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                    'get direction waler to strut
                    Dim sn = New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

                    'same direction
                    If connection.IsAtStartOfStrut(st, project.Walers) Then
                        ' The strut node at this waler's end is cloned as sn. aa is then shifted
                        ' by minus sn and rotated by j10 (resource 12 minus the waler angle Angx),
                        ' which places its components in the drawing's frame.
                        sn = r(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
                    Else
                        sn = r(BinaryResources.GetInt(0)).Clone(BinaryResources.GetInt(1) <> 0)
                    End If


                    Dim j10 = BinaryResources.GetDouble(12) - Angx
                    aa.TransposeAndRotate(-sn.X, -sn.Y, sn, j10)

                    'draw the connection components

                    DrawConnectionPlan(aa, BinaryResources.GetInt(0) <> 0, gr, settings, originX, originY, style, BinaryResources.GetInt(1) <> 0, project.AllSectionsReset)

                    ' GenerateWeldNotes reads the transformed aa, so the notes line up with the
                    ' components just drawn.
                    Dim N = GenerateWeldNotes(aa, gr, settings, info, BinaryResources.GetInt(0) <> 0)
                    For Each v In N

                        v.Draw(gr, settings, originX, originY, Pens.Black)

                    Next

                Case BinaryResources.GetInt(0)

                    '>>>>>>>>>>>>>>>>>>>>>waler girder to connection

                    'note that actual positions of waler to strut conenctions are controlled by the position of the waler
                    Dim w2 = WalerAnalysis.Waler.ReturnFromTag(project.Walers, connection.STRUT_TAG)

                    'setup waler to waler connection
                    Dim sn As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

                    'if w2 is above w1
                    If w.EndNodeId() = w2.StartNodeId() Then

                        ' When w ends at w2's start node, the Ymax end n2 moves to a Y built from
                        ' w2's depth times cos AngHOR and w's depth times tan AngHOR, scaled by
                        ' Span, and j6 takes the angle. Otherwise the Ymin end n1 moves by the
                        ' mirrored expression and j4 takes the angle. j4 and j6 then become the
                        ' two angle arguments of DrawPlan_Beam.
                        n2.Y = (BinaryResources.GetDouble(8) + info.Span * (project.DesignLoads(w2.WL_Index).BM.D * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR)) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * project.DesignLoads(w.WL_Index).BM.D * Math.Tan(GeometryHelpers.ToRadians(connection.AngHOR))))
                        j6 = connection.AngHOR

                    Else

                        n1.Y = (BinaryResources.GetDouble(8) - info.Span * (project.DesignLoads(w2.WL_Index).BM.D * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR)) / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(17) * project.DesignLoads(w.WL_Index).BM.D * Math.Tan(GeometryHelpers.ToRadians(connection.AngHOR))))
                        j4 = connection.AngHOR


                    End If

                    'get connection

                    'references 2 waler and 2 strut
                    Dim bru As New SolidBrush(Color.Transparent)
                    Dim y = connection.AngHOR
                    n1.X = -sectionOffset
                    n2.X = -sectionOffset

                    Dim p3 As New Drawing2D.GraphicsPath
                    PlanRenderer2.DrawPlan_Beam(gr, p.BM, originX, originY, settings, scale, unitscale, n1, n2, CappingHeight, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, j4, j6, p3, System.Drawing.Brushes.Transparent, BinaryResources.GetInt(0) <> 0)

                    n1.X = BinaryResources.GetDouble(8)
                    n2.X = BinaryResources.GetDouble(8)

                    Dim p2 As New Drawing2D.GraphicsPath
                    ' Lshift is w2's depth times Span times resource 11, the drawn length of the
                    ' second waler beyond cp2.
                    Dim Lshift As Double = project.DesignLoads(w2.WL_Index).BM.D * info.Span * BinaryResources.GetDouble(11)

                    'get gap between waler faces
                    tilt.X = cp2.X + Lshift * Math.Cos(GeometryHelpers.ToRadians(connection.AngHOR))
                    tilt.Y = cp2.Y + Lshift * Math.Sin(GeometryHelpers.ToRadians(connection.AngHOR))

                    'get strut
                    PlanRenderer2.DrawPlan_Beam(gr, project.DesignLoads(w2.WL_Index).BM, originX, originY, settings, scale, unitscale, cp2, tilt, CappingHeight, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, -connection.AngHOR, BinaryResources.GetDouble(8), p2, bru, BinaryResources.GetInt(1) <> 0)

                    'get displaced strut profile (strut should be displaced in the same direction
                    Dim xn As Double = BinaryResources.GetDouble(12) - Angx

                    ' The reference node from WalerToWalerReferenceNode takes the place of the
                    ' strut end node, and the same shift and rotation as in the strut branch
                    ' follow.
                    sn = ConnectionRegenerator.WalerToWalerReferenceNode(w, w2, aa, project.Nodes, project.Connectors, project.WallPerimeters, project.DesignLoads, CountryLookup.Project3D.GeneralInfo, project)

                    'rotateobj
                    aa.TransposeAndRotate(-sn.X, -sn.Y, sn, xn)

                    'SET THE CONNECTION
                    DrawConnectionPlan(aa, BinaryResources.GetInt(0) <> 0, gr, settings, originX, originY, style, BinaryResources.GetInt(1) <> 0, project.AllSectionsReset)

                    Dim N = GenerateWeldNotes(aa, gr, settings, info, BinaryResources.GetInt(0) <> 0)

                    For Each v In N

                        v.Draw(gr, settings, originX, originY, Pens.Black)

                    Next


            End Select


        End Sub

        ''' <summary>
        ''' Builds one dimension note per strut weld whose SideIndex is 0, 1, 7 or 10. The offsets
        ''' are fractions of settings.Ymax, so they scale with the drawing height. SideIndex 1, 7
        ''' and 10 set opposite when the connection also has a weld on side resource 22, 20 or 15
        ''' respectively. reversed, rev1 and rev2 pass unchanged to Dimension2.SetFromWeldAndPath.
        ''' </summary>
        Public Shared Function GenerateWeldNotes(ByRef connection As SteelConnection, ByRef gr As System.Drawing.Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByVal reversed As Boolean) As List(Of Dimension2)

            Dim l As New List(Of Dimension2)

            Dim gap As Double = settings.Ymax / BinaryResources.GetDouble(83)
            Dim dimgap As Double = settings.Ymax / BinaryResources.GetDouble(101)
            Dim downscale As Double = settings.Ymax / BinaryResources.GetDouble(315)


            Dim rev1 As Double = BinaryResources.GetDouble(155) * settings.Ymax
            Dim rev2 As Double = BinaryResources.GetDouble(155) * settings.Ymin
            Dim st_ratio As Double = BinaryResources.GetDouble(3)

            ' st_ratio switches from resource 3 to resource 9 when AngHOR is below resource 8, and
            ' it scales only the SideIndex 10 gusset offset.
            If connection.AngHOR < BinaryResources.GetDouble(8) Then

                st_ratio = BinaryResources.GetDouble(9)

            End If


            For Each we In connection.StrutWelds

                Dim bo = BinaryResources.GetDouble(8)
                ' yy is gap for every weld; only bo and opposite vary with the side. SideIndex 7
                ' uses the same offset as SideIndex 1 with the sign reversed.
                Dim yy = gap
                Dim opposite As Boolean = BinaryResources.GetInt(1) <> 0

                Select Case we.SideIndex

                    Case 0

                        bo = gap

                    Case 1

                        bo = downscale

                        If connection.IncludesWeldOnSide(BinaryResources.GetInt(22)) Then
                            opposite = BinaryResources.GetInt(0) <> 0
                        End If

                    Case 7

                        bo = -downscale

                        If connection.IncludesWeldOnSide(BinaryResources.GetInt(20)) Then
                            opposite = BinaryResources.GetInt(0) <> 0
                        End If

                    Case 10
                        'gusset n1
                        bo = downscale * st_ratio
                        If connection.IncludesWeldOnSide(BinaryResources.GetInt(15)) Then
                            opposite = BinaryResources.GetInt(0) <> 0
                        End If

                    Case Else

                End Select

                ' Welds whose bo stayed at the resource 8 value, including every unlisted
                ' SideIndex, get no note.
                If bo <> BinaryResources.GetDouble(8) Then
                    l.Add(Dimension2.SetFromWeldAndPath(yy, bo, we, info, reversed, rev1, rev2, opposite))
                End If

            Next


            Return l


        End Function

    End Class


    ' Section and weld codes the connection layout compares with. No file gives their numbers:
    ' the members are numbered in the order the callers here use them.
    Public Enum WalerSectionTypes
        SHSmm
    End Enum
    ''' <summary>
    ''' The strut and waler matching above compares StrutSectionType and WalerSectionType with
    ''' ImportFromSapDatabaseFile, the only member declared here.
    ''' </summary>
    Public Enum enSectionType
        ImportFromSapDatabaseFile
    End Enum
    Public Enum WeldStrutIndexLocation
        WaleToWale
        WaleWebTop
        WaleBearingPlate
        WaleElevationLocation
    End Enum
    Public Enum SteelSectionType
        hh
        CHS
    End Enum
End Module
