Partial Friend Module TunnelData
    ' Generic FE material type that names the lining items (ElementRecord2.name) of a tunnel section; no file numbers
    ' the types, so the lining takes the first
    Public Enum FEMMAterialTypeGeneric
        LiningID = 0
    End Enum

    ''' <summary>
    ''' Chooses the geometry builder from SHAPE_TYPE: 0 circular, 1 rectangular, 2 horseshoe, 3
    ''' oval. Any other value leaves the section, including its Geometry, untouched.
    ''' </summary>
    Friend Sub updategenericsection(ByRef section As TunnelSection)
        If section.SHAPE_TYPE = 2 Then
            UpdateHorseSHoeAnalysisSection(section)
        ElseIf section.SHAPE_TYPE = 1 Then
            UpdateRectAnalysisSection(section)
        ElseIf section.SHAPE_TYPE = 0 Then
            UpdateCircularAnalysisSection(section)
        ElseIf section.SHAPE_TYPE = 3 Then
            UpdateOvalAnalysisSection(section)
        End If
    End Sub
    ''' <summary>
    ''' Builds the geometry of a circle of the given radius, centred on the origin. It fills two
    ''' things: a lining ring (ExternalSections) that carries the lining element records, and a
    ''' matching area polygon (Areas and ExternalSegment). A radius of zero or less skips the whole
    ''' body, so any previous Geometry is kept.
    ''' </summary>
    Friend Sub UpdateCircularAnalysisSection(ByRef section As TunnelSection)
        If section.Radius > 0 Then


            Dim sections As New List(Of PolySection)
            Dim lining As New PolySection
            ' The number of points on the ring is read from a stored resource, and each point is
            ' spaced by 2π divided by that count.
            Dim noNodes As Integer = BinaryResources.GetInt(71)
            'outer ring----------------------------
            For i = 0 To noNodes - 1
                ' The angle is π/2 − 2πi/n, with x = R·cos and y = −R·sin. Node 0 is therefore at
                ' (0, −R), the bottom. At i = n/4 the angle is 0, giving (R, 0), and at i = n/2 it
                ' gives (0, R). The ring runs counter-clockwise through right, top and left.
                lining.Segment.Nodes.Add(New MeshNode(i, (section.Radius * System.Math.Cos(System.Math.PI / 2 - i / noNodes * 2 * System.Math.PI)), (-section.Radius * System.Math.Sin(System.Math.PI / 2 - i / noNodes * 2 * System.Math.PI)), 0))
            Next
            ' Repeats node 0's id and position (angle π/2, giving (0, −R)) so that the ring is
            ' closed.
            lining.Segment.Nodes.Add(New MeshNode(0, (section.Radius * System.Math.Cos(System.Math.PI / 2)), (-section.Radius * System.Math.Sin(System.Math.PI / 2)), 0))
            ' When initial properties exist, the initial lining record is added before the final
            ' one, so Items holds either one record (final only) or two (initial first, then
            ' final).
            If section.HAS_INITIAL_PROP Then
                lining.Items.Add(New ElementRecord2(FEMMAterialTypeGeneric.LiningID, section.LiningId_Initial))
            End If
            lining.Items.Add(New ElementRecord2(FEMMAterialTypeGeneric.LiningID, section.LiningId_final))

            sections.Add(lining)
            ' A new genericTunnelSection replaces any earlier geometry. Its Lmax is the radius.
            section.Geometry = New genericTunnelSection
            section.Geometry.Lmax = section.Radius
            section.Geometry.ExternalSections = sections

            ' The area polygon repeats the same points and the same closing node as the lining
            ' ring.
            Dim iPoly As New MeshPolySegment
            For i = 0 To noNodes - 1
                iPoly.Nodes.Add(New MeshNode(i, (section.Radius * System.Math.Cos(System.Math.PI / 2 - i / noNodes * 2 * System.Math.PI)), (-section.Radius * System.Math.Sin(System.Math.PI / 2 - i / noNodes * 2 * System.Math.PI)), 0))
            Next
            iPoly.Nodes.Add(New MeshNode(0, (section.Radius * System.Math.Cos(System.Math.PI / 2)), (-section.Radius * System.Math.Sin(System.Math.PI / 2)), 0))
            section.Geometry.Areas.Add(iPoly)
            section.Geometry.ExternalSegment = iPoly.copyme()


        End If
    End Sub
    ''' <summary>
    ''' Builds an ellipse with horizontal semi-axis a = RadiusHorizontal and vertical semi-axis b =
    ''' RadiusVertical, centred on the origin, in the same two parts as the circular builder. Both
    ''' radii must be positive, otherwise nothing changes. Only the wall lining record is added.
    ''' </summary>
    Friend Sub UpdateOvalAnalysisSection(ByRef section As TunnelSection)
        If (section.RadiusHorizontal > 0) And (section.RadiusVertical > 0) Then


            Dim sections As New List(Of PolySection)
            Dim lining As New PolySection
            Dim noNodes As Integer = BinaryResources.GetInt(71)
            'outer ring----------------------------
            For i = 0 To noNodes - 1
                ' This is the polar radius of an ellipse, r(θ) = a·b / √((b·cosθ)² + (a·sinθ)²),
                ' at θ = −2πi/n. For a = 3 and b = 2: at i = 0, r = 6/2 = 3, giving node (3, 0).
                ' At i = n/4, r = 6/√9 = 2, and x = 0, y = −2·sin(−π/2) = 2, so the top point is
                ' (0, 2).
                Dim rad As Double = section.RadiusHorizontal * section.RadiusVertical / System.Math.Sqrt(((section.RadiusVertical * System.Math.Cos((0 - i) * 2 * System.Math.PI / noNodes)) ^ 2 + (section.RadiusHorizontal * System.Math.Sin((0 - i) * 2 * System.Math.PI / noNodes)) ^ 2))
                lining.Segment.Nodes.Add(New MeshNode(i, (rad * System.Math.Cos((0 - i) / noNodes * 2 * System.Math.PI)), (-rad * System.Math.Sin((0 - i) / noNodes * 2 * System.Math.PI)), 0))
            Next
            ' At θ = 0 the radius reduces to a, so the closing node lands exactly on node 0 at (a,
            ' 0).
            Dim r As Double = section.RadiusHorizontal * section.RadiusVertical / System.Math.Sqrt(((section.RadiusVertical * System.Math.Cos(0)) ^ 2 + (section.RadiusHorizontal * System.Math.Sin(0)) ^ 2))
            lining.Segment.Nodes.Add(New MeshNode(0, (r * System.Math.Cos(0)), (-r * System.Math.Sin(0)), 0))
            lining.Items.Add(New ElementRecord2(FEMMAterialTypeGeneric.LiningID, section.LiningId_wall))
            sections.Add(lining)

            section.Geometry = New genericTunnelSection
            ' Lmax is the larger semi-axis. For a = 3 and b = 2 it is 3.
            section.Geometry.Lmax = System.Math.Max(section.RadiusVertical, section.RadiusHorizontal)
            section.Geometry.ExternalSections = sections

            Dim iPoly As New MeshPolySegment


            For i = 0 To noNodes - 1
                Dim rad As Double = section.RadiusHorizontal * section.RadiusVertical / System.Math.Sqrt(((section.RadiusVertical * System.Math.Cos((0 - i) * 2 * System.Math.PI / noNodes)) ^ 2 + (section.RadiusHorizontal * System.Math.Sin((0 - i) * 2 * System.Math.PI / noNodes)) ^ 2))
                iPoly.Nodes.Add(New MeshNode(i, (rad * System.Math.Cos((0 - i) / noNodes * 2 * System.Math.PI)), (-rad * System.Math.Sin((0 - i) / noNodes * 2 * System.Math.PI)), 0))
            Next
            r = section.RadiusHorizontal * section.RadiusVertical / System.Math.Sqrt(((section.RadiusVertical * System.Math.Cos(0)) ^ 2 + (section.RadiusHorizontal * System.Math.Sin(0)) ^ 2))
            iPoly.Nodes.Add(New MeshNode(0, (r * System.Math.Cos(0)), (-r * System.Math.Sin(0)), 0))
            section.Geometry.Areas.Add(iPoly)
            section.Geometry.ExternalSegment = iPoly.copyme()


        End If
    End Sub

    ''' <summary>
    ''' Builds a horseshoe from a flat base of width W = Width, vertical sides of height H = Height,
    ''' and a circular crown arc whose rise is Radius. Both Width and Height must be positive,
    ''' otherwise nothing changes.
    ''' </summary>
    Friend Sub UpdateHorseSHoeAnalysisSection(ByRef section As TunnelSection)
        If (section.Width > 0) And (section.Height > 0) Then


            Dim S As New List(Of PolySection)
            Dim L1 As New PolySection
            ' The lining outline starts with the base corners (−W/2, 0) and (W/2, 0), centred on x
            ' = 0.
            L1.Segment.Nodes.Add(New MeshNode(0, -section.Width / 2, 0, 0))
            L1.Segment.Nodes.Add(New MeshNode(1, section.Width / 2, 0, 0))

            Dim x1 As Double = section.Radius
            Dim y1 As Double = section.Width
            Dim y2 As Double = section.Height
            ' LC is the radius of the circle through a chord of length W with rise x1, from LC =
            ' W²/(8·x1) + x1/2. For W = 6 and x1 = 3, LC = 1.5 + 1.5 = 3, a semicircle. For W = 8
            ' and x1 = 2, LC = 4 + 1 = 5.
            Dim LC As Double = y1 ^ 2 / (8 * x1) + x1 / 2
            Dim xc As Double = 0
            ' The centre height is chosen so that the crown, at yc + LC, sits at H + x1. For W = 8
            ' and x1 = 2 the centre is at H − 3.
            Dim yc As Double = y2 + x1 - LC
            ' theta0 is half the angle the arc spans at the centre, so the arc runs from π/2 −
            ' theta0 to π/2 + theta0 and its ends land at (±W/2, H). For W = 8 and x1 = 2:
            ' atan2(3, 4) ≈ 0.6435, theta0 ≈ 0.927, and the end point is x = 5·cos(0.6435) = 4, y
            ' = H − 3 + 3 = H.
            Dim theta0 As Double = Math.PI / 2 - Math.Atan2(LC - x1, y1 / 2)
            ' The number of arc divisions comes from a stored resource. The loop below adds N + 1
            ' points, from the right wall top (i = 0) over the crown to the left wall top (i = N),
            ' with ids i + 3.
            Dim N As Double = BinaryResources.GetDouble(96)

            For i As Integer = 0 To N

                Dim x As Double = xc + LC * System.Math.Cos(Math.PI / 2 - theta0 + i / N * (2 * theta0))
                Dim y As Double = yc + LC * System.Math.Sin(Math.PI / 2 - theta0 + i / N * (2 * theta0))

                L1.Segment.Nodes.Add(New MeshNode(i + 3, x, y, 0))
            Next
            ' Returning to the first base corner closes the outline. The sides are then the
            ' straight links (W/2, 0)–(W/2, H) and (−W/2, H)–(−W/2, 0).
            L1.Segment.Nodes.Add(New MeshNode(0, -section.Width / 2, 0, 0))
            L1.Items.Add(New ElementRecord2(FEMMAterialTypeGeneric.LiningID, section.LiningId_base))
            S.Add(L1)

            section.Geometry = New genericTunnelSection
            ' Lmax is the smaller of the width and the crown height H + Radius. For W = 6, H = 4
            ' and Radius = 3 it is min(6, 7) = 6.
            section.Geometry.Lmax = System.Math.Min(y1, y2 + x1)
            section.Geometry.ExternalSections = S

            Dim iPoly As New MeshPolySegment
            ' Every x in the area polygon is shifted by −W/2, so it spans x from −W to 0 while the
            ' lining outline above spans −W/2 to W/2.
            iPoly.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))
            iPoly.Nodes.Add(New MeshNode(1, section.Width / 2 - section.Width / 2, 0, 0))
            iPoly.Nodes.Add(New MeshNode(2, section.Width / 2 - section.Width / 2, section.Height, 0))
            ' Only the interior arc points (1 to N − 1) are generated here. The arc ends at i = 0
            ' and i = N are exactly the shifted wall tops (0, H) and (−W, H), which are written
            ' separately.
            For i As Integer = 1 To N - 1
                Dim x As Double = xc + LC * System.Math.Cos(Math.PI / 2 - theta0 + i / N * (2 * theta0))
                Dim y As Double = yc + LC * System.Math.Sin(Math.PI / 2 - theta0 + i / N * (2 * theta0))

                iPoly.Nodes.Add(New MeshNode(2 + i, x - section.Width / 2, y, 0))
            Next
            ' The left wall top gets an id made from a stored resource value plus N.
            iPoly.Nodes.Add(New MeshNode(BinaryResources.GetDouble(43) + N, -section.Width / 2 - section.Width / 2, section.Height, 0))
            iPoly.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))
            section.Geometry.Areas.Add(iPoly)
            section.Geometry.ExternalSegment = iPoly.copyme()


        End If
    End Sub
    ''' <summary>
    ''' Builds a W × H rectangle with corners at x = −W and x = 0 and at y = 0 and y = H. The lining
    ''' outline and the area polygon use the same four corners, each closed by repeating node 0.
    ''' Width and Height must both be positive, otherwise nothing changes.
    ''' </summary>
    Friend Sub UpdateRectAnalysisSection(ByRef section As TunnelSection)
        If (section.Width > 0) And (section.Height > 0) Then
            Dim S As New List(Of PolySection)
            Dim L1 As New PolySection
            L1.Segment.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))
            L1.Segment.Nodes.Add(New MeshNode(1, section.Width / 2 - section.Width / 2, 0, 0))
            L1.Segment.Nodes.Add(New MeshNode(2, section.Width / 2 - section.Width / 2, section.Height, 0))
            L1.Segment.Nodes.Add(New MeshNode(3, -section.Width / 2 - section.Width / 2, section.Height, 0))
            L1.Segment.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))   'MAY BE REPEATED
            L1.Items.Add(New ElementRecord2(FEMMAterialTypeGeneric.LiningID, section.LiningId_base))
            S.Add(L1)
            section.Geometry = New genericTunnelSection
            ' Lmax is the mean of width and height. For W = 4 and H = 6 it is 5.
            section.Geometry.Lmax = (section.Width + section.Height) / 2
            section.Geometry.ExternalSections = S
            Dim iPoly As New MeshPolySegment
            iPoly.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))
            iPoly.Nodes.Add(New MeshNode(1, section.Width / 2 - section.Width / 2, 0, 0))
            iPoly.Nodes.Add(New MeshNode(2, section.Width / 2 - section.Width / 2, section.Height, 0))
            iPoly.Nodes.Add(New MeshNode(3, -section.Width / 2 - section.Width / 2, section.Height, 0))
            iPoly.Nodes.Add(New MeshNode(0, -section.Width / 2 - section.Width / 2, 0, 0))   'MAY BE REPEATED
            section.Geometry.Areas.Add(iPoly)
            section.Geometry.ExternalSegment = iPoly.copyme()


        End If
    End Sub
    ''' <summary>
    ''' For one support, gets the design factors once, then walks every stage in TunnelResults. For
    ''' each stage it finds the fire factor and runs the structural capacity check on each segment
    ''' result active for that support. Nothing happens when the list is empty.
    ''' </summary>
    Public Sub Update_TunnelDesign(ByVal supportIndex As Integer, ByRef TunnelResults As List(Of TunnelModel), ByRef selectedSPTOPTION As WallAnalysis.RetainingWall, ByRef _supportedSystemInfo As BoringHelpers.Boring, ByRef SelectedStage As Integer, ByRef INIT_WATER As List(Of EarthPressure.SoilLayer2), ByRef RESULTSC As SoilCodeDefaults.SoilCodeSet, ByRef RESULTS As SummaryTableBuilder.DesignSection, ByRef selectedTab_supportNumber As Integer, ByRef showTable As Boolean, ByRef showStaticDesignFactors As Boolean, ByRef MeshingStr As String, ByRef ActionsStr As String, ByRef optionsTE As CountryLookup.ProjectModel)

        If TunnelResults.Count <> 0 Then

            ' noST is the last stage index, so with three results the loop covers stages 0, 1 and
            ' 2.
            Dim noST As Integer = TunnelResults.Count - 1
            Dim mPhix As Double = 1
            Dim mpHiy As Double = 1
            Dim mpHiz As Double = 1
            Dim prestrdd As Boolean = False
            Dim strW As Double = BinaryResources.GetDouble(230)
            Dim sAf As Double = BinaryResources.GetDouble(51)
            Dim sAT As Double = 1
            Dim SLf_maxX As Double = 1
            Dim SLf_maxy As Double = 1
            Dim SSf_maxX As Double = 1
            Dim SSf_maxY As Double = 1
            Dim is_static As Boolean
            ' The locals above are defaults that are passed in for SetDesignFactorsForSupport to
            ' set for this support.
            SoilReinforcement.SetDesignFactorsForSupport(RESULTS, supportIndex, RESULTSC, mPhix, mpHiy, mpHiz, prestrdd, strW, sAf, sAT, SLf_maxX, SLf_maxy, SSf_maxX, SSf_maxY, is_static)


            For iStage As Integer = 0 To noST
                mPhix = 1
                ' Reset for each stage: mPhix is 1, or takes the mpHiz value when prestrdd is set.
                If prestrdd Then mPhix = mpHiz

                ' The fire factor Ot is 0 unless a FireOption is returned for this support and
                ' that option is active. In that case Ot takes the option's Factor.
                Dim stp As FireOption = FireOption.ReturnLastPropertiesAtStage(supportIndex, TunnelResults(iStage).FireOptions)
                Dim Ot As Double = 0
                If stp IsNot Nothing Then
                    If stp.IsActive Then
                        Ot = stp.Factor
                    End If
                End If
                ' Only segment results whose IsActive entry at index supportIndex is True are
                ' checked, each with a new FractionBuilder and the stage's fire factor.
                For i1 = 0 To TunnelResults(iStage).SegmentResults.Count - 1
                    If TunnelResults(iStage).SegmentResults(i1).IsActive(supportIndex) Then
                        CalculateStructuralCapacityWithCodesTunnel(supportIndex, RESULTS, TunnelResults(iStage).SegmentResults(i1), New FormulaFormatting.FractionBuilder, optionsTE, Ot)
                    End If

                Next


            Next

        End If

    End Sub
End Module
