Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Each cut of s becomes an FEslabHole3D on slab. Its plan X and Y are kept and every Z is set
    ''' to slabcoordinate.
    ''' </summary>
    Sub importHolesonSlab(ByRef s As SlabHelpers.Slab, ByRef slab As FEslab3D, ByRef slabcoordinate As Double)
        Dim I, n, m As Integer
        Dim x(), y(), z() As Double
        For m = 0 To s.Cuts.Count - 1
            Dim Pts As List(Of SlabReinforcement.SlabPoint) = s.Cuts(m).Outline.Plan.Points
            For n = 0 To Pts.Count - 1
                ' The point is replaced in Pts with the same X and Y but Z forced to the slab
                ' elevation.
                Pts(n) = New SlabReinforcement.SlabPoint(Pts(n).X, Pts(n).Y, slabcoordinate)
            Next

            ' There is one flag for each stage 0..Nstages. A stage whose condition is Nothing
            ' keeps the default False.
            Dim isActive(Nstages) As Boolean
            For I = 0 To Nstages
                Dim cc As StageFunctions.Stage = s.Cuts(m).Outline.ReturnItemStageCondition(I)
                If cc IsNot Nothing Then
                    isActive(I) = cc.ReturnIsActiveState(False)
                End If
            Next

            ' ReDim without Preserve allocates new arrays for each cut, so holes already added
            ' keep their own coordinate arrays.
            ReDim x(s.Cuts(m).Outline.Plan.Points.Count - 1)
            ReDim y(s.Cuts(m).Outline.Plan.Points.Count - 1)
            ReDim z(s.Cuts(m).Outline.Plan.Points.Count - 1)
            For n = 0 To s.Cuts(m).Outline.Plan.Points.Count - 1
                x(n) = Pts(n).X
                y(n) = Pts(n).Y
                z(n) = Pts(n).Z
            Next
            slab.SlabHoles.Add(New FEslabHole3D(x, y, z, isActive))
        Next
    End Sub
    ''' <summary>
    ''' Builds per-stage magnitudes in Nx and passes them in the component slot chosen by Direction.
    ''' Ny is never written, so it supplies zeros for every other slot. Full-area loads reuse the
    ''' slab perimeter and mesh triangles. Partial loads get their own perimeter at the slab
    ''' elevation, numbered on from nodenumber.
    ''' </summary>
    Sub AddFEslabAreaLoad3D(ByRef slab As FEslab3D, ByRef al As WallAreaLoadModule.WallAreaLoadItem, ByRef slabcoordinate As Double, ByRef nodenumber As Integer, ByRef loadunit As SoilCodeDefaults.SoilCodeSet, ByRef Nstages As Integer, ByRef s As SlabHelpers.Slab)
        ' The loads are meshed with the slab's own refinement.
        Dim defaultSlabThickness As Double = slab.MeshRefinement

        Dim Nx(Nstages) As Double
        Dim Ny(Nstages) As Double

        ' Direction 0 negates the pressure and passes it in the third slot. Example: design
        ' pressure 10 at stage i gives Nx(i) = -10 there. Direction 1 gives +10 in the first slot,
        ' and Direction 2 gives +10 in the second.
        Dim lf As Double = 1 'Node Location and global Coordinate.
        If al.Load.Direction = 0 Then
            lf = -1 'this is the only one that changes sign when moving from one node coordinate to another
        End If
        For i = 0 To Nstages
            Dim Lnode As Double = 1
            ' The stage index is clamped to the top index of slab.isActive. Example: with flags
            ' for stages 0..1, stage 3 reads index 1.
            Dim slabIndex As Integer = Math.Min(i, slab.isActive.GetUpperBound(0))
            ' A stage where the load or the slab is inactive keeps Nx(i) at 0.
            If al.Load.IsActive(i) And s.IsActive(slabIndex) Then
                Nx(i) = Lnode * lf * al.Load.ReturnDesignPressure(i, loadunit, 1)
            End If
        Next
        ' The activity flags use the same condition as the magnitudes above.
        Dim isActive(Nstages) As Boolean
        For i = 0 To Nstages
            Dim slabIndex As Integer = Math.Min(i, slab.isActive.GetUpperBound(0))
            If al.Load.IsActive(i) And s.IsActive(slabIndex) Then
                isActive(i) = True
            End If

        Next
        ' A Direction outside 0..2 adds no area load.
        If al.Load.IsFullAreaLoad Then
            Select Case al.Load.Direction
                Case 0
                    slab.arealoads.Add(New FEslabAreaload3D(slab.getPerimeter, Ny, Ny, Nx, Ny, Ny, Ny, isActive, slab.meshTriangles, defaultSlabThickness))
                Case 1
                    slab.arealoads.Add(New FEslabAreaload3D(slab.getPerimeter, Nx, Ny, Ny, Ny, Ny, Ny, isActive, slab.meshTriangles, defaultSlabThickness))
                Case 2
                    slab.arealoads.Add(New FEslabAreaload3D(slab.getPerimeter, Ny, Nx, Ny, Ny, Ny, Ny, isActive, slab.meshTriangles, defaultSlabThickness))
            End Select
        Else
            Dim Perimeter As New List(Of FEnode3D)
            For Each nn As GraphDrawing2.DataPoint In al.Load.Surface.Points
                ' nodenumber is ByRef, so the caller's counter advances by one for each surface
                ' point.
                nodenumber += 1
                Perimeter.Add(New FEnode3D(nodenumber, nn.X, nn.Y, slabcoordinate, 0))
            Next
            Select Case al.Load.Direction
                Case 0
                    slab.arealoads.Add(New FEslabAreaload3D(Perimeter, Ny, Ny, Nx, Ny, Ny, Ny, isActive, defaultSlabThickness))

                Case 1

                    slab.arealoads.Add(New FEslabAreaload3D(Perimeter, Nx, Ny, Ny, Ny, Ny, Ny, isActive, defaultSlabThickness))
                Case 2
                    slab.arealoads.Add(New FEslabAreaload3D(Perimeter, Ny, Nx, Ny, Ny, Ny, Ny, isActive, defaultSlabThickness))

            End Select

        End If
    End Sub
    ''' <summary>
    ''' ForceType picks which of the six component slots carries Nx: 1 first, 3 second, 0 third, 2
    ''' fourth, 4 fifth, 5 sixth. Ny fills the others with zeros. Both line ends are placed at
    ''' slabcoordinate. Any other ForceType adds nothing.
    ''' </summary>
    Sub AddFEslabLinearLoad3D(ByRef slab As FEslab3D, ByRef ll As LinearLoadModule.LinearLoad, ByRef slabcoordinate As Double, ByRef nodenumber As Integer, ByRef loadunit As SoilCodeDefaults.SoilCodeSet, ByRef Nstages As Integer, ByRef s As SlabHelpers.Slab)
        ' The loads are meshed with the slab's own refinement.
        Dim defaultSlabThickness As Double = slab.MeshRefinement
        Dim Nx(Nstages) As Double
        Dim Ny(Nstages) As Double

        Dim lf As Double = 1 'Node Location and global Coordinate.
        ' Types 0 and 2 are negated. Example: StartValue 5 with ForceType 2 puts -5 in the fourth
        ' slot.
        If ll.ForceType = 0 Or ll.ForceType = 2 Then
            lf = -1 'this is the only one that changes sign when moving from one node coordinate to another
        End If

        For i = 0 To Me.Nstages
            ' Only each stage's StartValue is read, giving one magnitude per stage.
            Nx(i) = lf * ll.Stages(i).StartValue
        Next


        Dim isActive(Nstages) As Boolean
        ' A stage is active only when both the line load and the slab are active, with the slab
        ' index clamped as for area loads.
        For i = 0 To Nstages   'Feed-in wether is active during this stage or not.
            Dim slabIndex As Integer = Math.Min(i, slab.isActive.GetUpperBound(0))
            If ll.IsActive(i) And s.IsActive(slabIndex) Then
                isActive(i) = True
            End If

        Next

        Select Case ll.ForceType
            Case 1
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Nx, Ny, Ny, Ny, Ny, Ny, isActive, defaultSlabThickness))
            Case 3
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Ny, Nx, Ny, Ny, Ny, Ny, isActive, defaultSlabThickness))
            Case 0
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Ny, Ny, Nx, Ny, Ny, Ny, isActive, defaultSlabThickness))
            Case 2
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Ny, Ny, Ny, Nx, Ny, Ny, isActive, defaultSlabThickness))
            Case 4
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Ny, Ny, Ny, Ny, Nx, Ny, isActive, defaultSlabThickness))
            Case 5
                slab.AddLineLoad(New FEslabLineLoad3D(ll.StartX, ll.StartY, slabcoordinate, ll.EndX, ll.EndY, slabcoordinate, Ny, Ny, Ny, Ny, Ny, Nx, isActive, defaultSlabThickness))
        End Select

    End Sub
    ''' <summary>
    ''' Adds one point load at (l.X, l.Y) at the slab elevation, with six per-stage components.
    ''' Unlike area and line loads, its activity depends on the slab alone.
    ''' </summary>
    Sub AddFEslabPointLoad3D(ByRef slab As FEslab3D, ByRef l As Loads.LoadGroup, ByRef slabcoordinate As Double, ByRef nodenumber As Integer, ByRef loadunit As SoilCodeDefaults.SoilCodeSet, ByRef Nstages As Integer, ByRef s As SlabHelpers.Slab)
        Dim Fx(Nstages) As Double
        Dim Fy(Nstages) As Double
        Dim Fz(Nstages) As Double
        Dim Mx(Nstages) As Double
        Dim My(Nstages) As Double
        Dim Mz(Nstages) As Double
        ' Runs before the per-stage result arrays of l are read below.
        l.CalculateAllLoadsAllStages(CountryLookup.Project3D.DesignSections(0), Nstages)

        For i = 0 To Nstages

            ' Each horizontal component takes whichever of primary or secondary has the larger
            ' magnitude, keeping its sign. Ties go to secondary. Example: primary -8 and secondary
            ' 5 give Fx = -8.
            If Math.Abs(l.HorizontalXPrimary(i)) > Math.Abs(l.HorizontalXSecondary(i)) Then
                Fx(i) = l.HorizontalXPrimary(i)
            Else
                Fx(i) = l.HorizontalXSecondary(i)
            End If
            If Math.Abs(l.HorizontalYPrimary(i)) > Math.Abs(l.HorizontalYSecondary(i)) Then
                Fy(i) = l.HorizontalYPrimary(i)
            Else
                Fy(i) = l.HorizontalYSecondary(i)
            End If

            ' Fz takes AxialPrimary with its sign reversed.
            If Math.Abs(l.AxialPrimary(i)) > Math.Abs(l.AxialPrimary(i)) Then
                Fz(i) = -l.AxialPrimary(i)
            Else
                Fz(i) = -l.AxialPrimary(i)
            End If

            ' Mx takes ExtraResultsH with its sign reversed. My and Mz take MomentResults and
            ' ExtraResultsI unchanged.
            Mx(i) = -l.ExtraResultsH(i)
            My(i) = l.MomentResults(i)
            Mz(i) = l.ExtraResultsI(i)

        Next
        Dim isActive(Nstages) As Boolean
        For i = 0 To Nstages   'Feed-in wether is active during this stage or not.
            Dim slabIndex As Integer = Math.Min(i, slab.isActive.GetUpperBound(0))
            If s.IsActive(slabIndex) Then
                isActive(i) = True
            End If

        Next
        slab.AddPointLoad(New FEpointload3D(l.X, l.Y, slabcoordinate, Fx, Fy, Fz, Mx, My, Mz, isActive))
    End Sub
    ''' <summary>
    ''' The project's slabs (DesignSectionLinks) as FE shells: each slab's perimeter at its top elevation,
    ''' its section's thickness (Height times Span, as the export takes it) and concrete, meshed with the
    ''' model's slab refinement, then its openings and its area, line and point loads; fenodenumber
    ''' numbers the perimeter nodes on, as for the basement walls.
    ''' </summary>
    Sub ImportSlabs(ByRef Nstages As Integer, ByRef fenodenumber As Integer, ByRef loadunit As SoilCodeDefaults.SoilCodeSet)
        For Each s As SlabHelpers.Slab In Project.DesignSectionLinks
            ' Links whose section or perimeter index lies outside the project lists are skipped.
            If s.SL_Index < 0 OrElse s.SL_Index > Project.Slabs.GetUpperBound(0) Then Continue For
            If s.PER_Index < 0 OrElse s.PER_Index >= Project.Perimeters.Count Then Continue For
            Dim section As SectionModule.ConcreteSection = Project.Slabs(s.SL_Index)
            Dim z As Double = s.GetTopElevation(Project.TopoSurfaces, Project.DesignSections, Project)
            Dim feNodeList As New List(Of FEnode3D)
            For Each v As DeepExLink.Vertex In ProjectExportHelpers.ModelExporter.PerimeterToVertexList(Project.Perimeters(s.PER_Index), Project)
                fenodenumber += 1
                feNodeList.Add(New FEnode3D(fenodenumber, v.x, v.y, z, 0))
            Next
            ' A perimeter with fewer than three vertices is skipped. The node numbers already
            ' taken for it stay used.
            If feNodeList.Count < 3 Then Continue For
            Dim isActive(Nstages) As Boolean
            For st = 0 To Nstages
                ' A slab with no activity array is active in every stage. A shorter array repeats
                ' its last entry for later stages.
                isActive(st) = s.IsActive Is Nothing OrElse s.IsActive(Math.Min(st, s.IsActive.GetUpperBound(0)))
            Next
            ' Example: Height 0.25 and Span 2 give a thickness h of 0.5.
            Dim h As Double = section.Height * Project.GeneralInfo.Span
            Dim PW As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlateFromThicknessAndMaterial(h, Project.Concrete(section.ConcMatIndex), Project.GeneralInfo)
            ' The two direction vectors are global X and Y, matching a horizontal shell.
            Dim slab As New FEslab3D(s.Tag, feNodeList, h, PW, Project.ModelProperties.cref_Slab, isActive, False, New Double() {1, 0, 0}, New Double() {0, 1, 0})
            ' Holes go in before any loads. fenodenumber is passed on, so partial area-load nodes
            ' continue the numbering after the perimeter nodes.
            importHolesonSlab(s, slab, z)
            For Each al In s.MyAreaLoads
                AddFEslabAreaLoad3D(slab, al, z, fenodenumber, loadunit, Nstages, s)
            Next
            For Each ll In s.MyLinearLoads
                AddFEslabLinearLoad3D(slab, ll, z, fenodenumber, loadunit, Nstages, s)
            Next
            For Each lg In s.MyLoadGroups
                AddFEslabPointLoad3D(slab, lg, z, fenodenumber, loadunit, Nstages, s)
            Next
            ' The shell is added to Slabs only after all its holes and loads are attached.
            Slabs.Add(slab)
        Next
    End Sub
    ''' <summary>
    ''' Builds a wall shell from the node list returned by bw.GetFEMnodes. It then links the shell
    ''' to the slabs named by its bottom and top connectors.
    ''' </summary>
    Sub ImportBasementWallConnectedToSlabs(ByRef bw As BasementWallModule.BasementWall, ByRef Nstages As Integer, ByRef fenodenumber As Integer)
        Dim fenodes As List(Of SlabReinforcement.SlabPoint) = bw.GetFEMnodes(Me.Project)
        Dim feNodeList As New List(Of FEnode3D)

        Dim m_istart As Integer
        m_istart = fenodes.Count - 1

        Dim E As Double = Me.Project.Concrete(bw.ConcMatIndex).E
        If Me.Project.GeneralInfo.UnitSystem = 1 Then 'in deepex, the slabs are always with the unit system = 0 whatever is the main unit system.

            E = E / (Me.Project.GeneralInfo.x ^ 2)
        Else
            E = E * Me.Project.GeneralInfo.s

        End If
        ' This value goes in the constructor slot where the other shells pass a value derived from
        ' cref_Slab.
        Dim RelaxedSigmaSc As Double = -25000 * Me.Project.ModelProperties.cref_Slab
        ' There is one flag for each stage 0..Nstages, copied from the wall's own activity.
        Dim isActive(Nstages) As Boolean
        For ST = 0 To Nstages
            isActive(ST) = bw.IsActive(ST)
        Next

        fenodenumber += 1

        ' The plan length normalises the direction vector passed to the shell, as in
        ' ImportBasementWalls.
        Dim Horizontaldistancebetween2points As Double = GeometryHelpers.Node_DistancePlan(bw.StartNode, bw.EndNode)
        For i = 0 To m_istart
            fenodenumber += i
            ' The nodes keep the order and coordinates of GetFEMnodes. fenodenumber is ByRef, so
            ' the caller sees the last number used.
            feNodeList.Add(New FEnode3D(fenodenumber, fenodes(i).X, fenodes(i).Y, fenodes(i).Z, 0))
        Next

        Dim PW As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlateFromThicknessAndMaterial(bw.THICK, Me.Project.Concrete(bw.ConcMatIndex), Me.Project.GeneralInfo)
        walls.Add(New FEslab3D(bw.TAG, feNodeList, bw.THICK, PW, RelaxedSigmaSc, isActive, False, New Double() {0, 0, 0, 1}, New Double() {(bw.EndNode.X - bw.StartNode.X) / Horizontaldistancebetween2points, (bw.EndNode.Y - bw.StartNode.Y) / Horizontaldistancebetween2points, 0, 0}))

        Dim idx As Integer = Me.walls.Count - 1

        ' Together with the two literals, all six stiffness slots of each connection get 500.
        Dim ffdis As Double = 500
        Dim fdis As Double = 500
        ' Only a connector whose ItemIndex is 80 is looked up, by name, among DesignSectionLinks.
        ' A name that is not found adds no connection.
        If bw.ConnectionBot.ItemIndex = 80 Then
            Dim flor As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(Me.Project.DesignSectionLinks, bw.ConnectionBot.ItemName)
            If flor IsNot Nothing Then
                walls(idx).addSlabToSlabConnection(flor.Tag, 3, 500.0, 500.0, ffdis, fdis, fdis, fdis)
            End If
        End If
        If bw.ConnectionTop.ItemIndex = 80 Then
            Dim flor As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(Me.Project.DesignSectionLinks, bw.ConnectionTop.ItemName)
            If flor IsNot Nothing Then
                walls(idx).addSlabToSlabConnection(flor.Tag, 3, 500.0, 500.0, ffdis, fdis, fdis, fdis)
            End If
        End If
    End Sub
    ''' <summary>
    ''' DesignLoads(i) of Type 0 is drawn from its BM section and Type 1 from its SL section, with
    ''' sizes scaled by GeneralInfo.x. Anything unmatched falls through to a 1×1 green rectangle.
    ''' </summary>
    Function getWalerSectionTo3Dgraphics(ByRef i As Integer) As Graphics3DbeamSection
        If Me.Project.DesignLoads(i).Type = 0 Then
            ' Degrees are converted to radians. Example: 90 gives about 1.571, and with the 0.1
            ' offset the shape gets about 1.471.
            Dim ang As Double = Me.Project.DesignLoads(i).BM.Rotation / 360 * 2 * Math.PI
            If Me.Project.DesignLoads(i).BM.Type = 0 Then
                Return New Gr3D_Ibeam(Me.Project.DesignLoads(i).BM.bf * Me.Project.GeneralInfo.x,
                                      Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x,
                                      Me.Project.DesignLoads(i).BM.tf * Me.Project.GeneralInfo.x,
                                      Me.Project.DesignLoads(i).BM.tw * Me.Project.GeneralInfo.x,
                                      -0.1 + ang, System.Drawing.Color.IndianRed)
            ElseIf Me.Project.DesignLoads(i).BM.Type = 3 Then
                Return New Gr3D_rectangular(Me.Project.DesignLoads(i).BM.bf * Me.Project.GeneralInfo.x,
                               Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x,
                               -0.1 + ang, Color.IndianRed)
            ElseIf Me.Project.DesignLoads(i).BM.Type = 6 Then
                Return New Gr3D_rectangular(Me.Project.DesignLoads(i).BM.bf * Me.Project.GeneralInfo.x,
                               Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x,
                               -0.1 + ang, Color.IndianRed)
            End If
            'Equivalent with concrete type
        ElseIf Me.Project.DesignLoads(i).Type = 1 Then
            If Me.Project.DesignLoads(i).SL.Type = 0 Then

                ' Concrete sections use flange width by height, with a fixed 0.1 offset and no
                ' rotation.
                Return New Gr3D_rectangular(Me.Project.DesignLoads(i).SL.FlangeWidth * Me.Project.GeneralInfo.x,
                                          Me.Project.DesignLoads(i).SL.Height * Me.Project.GeneralInfo.x,
                                          -0.1, System.Drawing.Color.LightGray)
            End If
        End If
        Return New Gr3D_rectangular(1, 1, 0.1, Color.Green)
    End Function
    ''' <summary>
    ''' The depth is D for section types 0, 1 and any other BM type, and bf for types 3 and 6.
    ''' Concrete sections use SL.Height. A DesignLoads Type other than 0 or 1 reaches the end
    ''' without a Return, so the Double default 0 is returned.
    ''' </summary>
    Function getWalerDepth(ByRef i As Integer) As Double
        If Me.Project.DesignLoads(i).Type = 0 Then
            If Me.Project.DesignLoads(i).BM.Type = 0 Then
                Return Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x
            ElseIf Me.Project.DesignLoads(i).BM.Type = 3 Then
                Return Me.Project.DesignLoads(i).BM.bf * Me.Project.GeneralInfo.x
            ElseIf Me.Project.DesignLoads(i).BM.Type = 6 Then
                Return Me.Project.DesignLoads(i).BM.bf * Me.Project.GeneralInfo.x
            ElseIf Me.Project.DesignLoads(i).BM.Type = 1 Then
                Return Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x
            Else
                Return Me.Project.DesignLoads(i).BM.D * Me.Project.GeneralInfo.x
            End If
            'Equivalent with concrete type
        ElseIf Me.Project.DesignLoads(i).Type = 1 Then
            Return Me.Project.DesignLoads(i).SL.Height * Me.Project.GeneralInfo.x
        End If
    End Function
    ''' <summary>
    ''' Type selects the source list: 0 Corners, 1 Hangers' main strut, 2 Project3D Stiffeners, 3
    ''' Project3D Slabs. Any other Type gives a 1×1 green rectangle with thickness as its third
    ''' argument.
    ''' </summary>
    Function geStrutSectionTo3Dgraphics(ByRef Type As Integer, ByRef i As Integer, ByRef thickness As Double) As Graphics3DbeamSection

        Select Case Type
            Case 0
                Return getStrutSteelBeam(Me.Project.Corners(i).BeamData, Color.IndianRed)

            Case 1
                Return getStrutSteelBeam(Me.Project.Hangers(i).MainStrutSection.BeamData, Me.Project.Hangers(i).MainStrutSection.MyColor)
            Case 2
                Return GetTimberSectionGraphics(CountryLookup.Project3D.Stiffeners(i), Color.SaddleBrown)
            Case 3
                Return GetConcreteSectionGraphics(CountryLookup.Project3D.Slabs(i), Color.LightGray)
            Case Else
                Return New Gr3D_rectangular(1, 1, thickness, Color.Green)
        End Select

    End Function
    ''' <summary>
    ''' Section type 0 is an I-beam, types 2, 3 and 6 are bf×D rectangles, and types 1 and 5 are
    ''' circles of diameter D. All sizes are scaled by GeneralInfo.x and Rotation is converted to
    ''' radians. Any other type reaches the end without a Return and yields Nothing.
    ''' </summary>
    Function getStrutSteelBeam(ByRef S As SteelBeamXml.SteelBeamSection, ByRef aColor As System.Drawing.Color) As Graphics3DbeamSection
        Select Case S.Type
            Case 0
                Return New Gr3D_Ibeam(S.bf * Me.Project.GeneralInfo.x,
                           S.D * Me.Project.GeneralInfo.x,
                           S.tf * Me.Project.GeneralInfo.x,
                           S.tw * Me.Project.GeneralInfo.x,
                           S.Rotation / 360 * 2 * Math.PI, aColor)

            Case 2
                Return New Gr3D_rectangular(S.bf * Me.Project.GeneralInfo.x,
                               S.D * Me.Project.GeneralInfo.x,
                               S.Rotation / 360 * 2 * Math.PI, aColor)
            Case 3
                Return New Gr3D_rectangular(S.bf * Me.Project.GeneralInfo.x,
                              S.D * Me.Project.GeneralInfo.x,
                              S.Rotation / 360 * 2 * Math.PI, aColor)
            Case 1, 5
                Return New Gr3D_Circle(S.D * Me.Project.GeneralInfo.x, 0.1, aColor)
            Case 6
                Return New Gr3D_rectangular(S.bf * Me.Project.GeneralInfo.x, S.D * Me.Project.GeneralInfo.x, S.Rotation / 360 * 2 * Math.PI, aColor)
        End Select
    End Function
    ''' <summary>
    ''' SectionType 0 is a Depth×Breadth rectangle. Every other type is drawn as a circle of
    ''' diameter Depth.
    ''' </summary>
    Function GetTimberSectionGraphics(ByRef S As TimberSectionLibrary.TimberSection, ByRef aColor As System.Drawing.Color) As Graphics3DbeamSection
        Select Case S.SectionType
            Case 0
                Return New Gr3D_rectangular(S.Depth * Me.Project.GeneralInfo.x, S.Breadth * Me.Project.GeneralInfo.x, 0.1, aColor)
            Case Else
                Return New Gr3D_Circle(S.Depth * Me.Project.GeneralInfo.x, 0.1, aColor)
        End Select
    End Function
    ''' <summary>
    ''' All three branches build the same Height×FlangeWidth light-gray rectangle with a 0.1 offset.
    ''' </summary>
    Function GetConcreteSectionGraphics(ByRef S As SectionModule.ConcreteSection, ByRef aColor As System.Drawing.Color) As Graphics3DbeamSection
        Select Case S.Type
            Case 0
                Return New Gr3D_rectangular(S.Height * Me.Project.GeneralInfo.x, S.FlangeWidth * Me.Project.GeneralInfo.x, 0.1, Color.LightGray)
            Case 1
                Return New Gr3D_rectangular(S.Height * Me.Project.GeneralInfo.x, S.FlangeWidth * Me.Project.GeneralInfo.x, 0.1, Color.LightGray)
            Case Else
                Return New Gr3D_rectangular(S.Height * Me.Project.GeneralInfo.x, S.FlangeWidth * Me.Project.GeneralInfo.x, 0.1, Color.LightGray)
        End Select

    End Function

    Sub ImportBuildings()
    End Sub
    Sub ImportBuildingsDK(ByRef macronodes As Integer)
    End Sub

    Function ImportBuildingDeepEX(ByRef b As BuildingModel.Building, ByRef buildingtag As String, ByRef numnodes As Integer) As FEbuilding3D

    End Function
    'FUNCTION IS OBSOLETE
    Sub ImportExtrudedStructuresDK(ByRef numberOfNodes As Integer)
        ' The counter advances for every structure, including those outside the model box. Tags
        ' therefore follow the position in ExtrudedStructures, e.g. "EO0" and "EO2" if the second
        ' one is outside.
        Dim extrusionnumber As Integer = -1
        For Each E As BuildingDamageAnalysis.Building In Me.Project.ExtrudedStructures
            extrusionnumber += 1
            If E.IsWithinBoxLimits(Me.Project.ModelProperties.Xmin, Me.Project.ModelProperties.Xmax, Me.Project.ModelProperties.Ymin, Me.Project.ModelProperties.Ymax) Then
                Me.Buildings.Add(ImportExtrudedStructureDeepEX(E, "EO" + CStr(extrusionnumber), numberOfNodes))
            End If
        Next
    End Sub
    'FUNCTION IS OBSOLETE
    Function ImportExtrudedStructureDeepEX(ByRef E As BuildingDamageAnalysis.Building, ByRef ExtrusionTag As String, ByRef numberofnodes As Integer) As FEbuilding3D

    End Function


    ''' <summary>
    ''' Each footing is tagged tag0 &amp; "PL" &amp; its list position. Example: tag0 "F" makes the
    ''' third footing "FPL2". Footings that import as Nothing are skipped, but they still use up
    ''' their index.
    ''' </summary>
    Sub ImportFootings3D(ByRef theListOfPiles As List(Of FootingModule.Footing), ByRef tag0 As String, ByRef nodenumber As Integer)
        Dim index = -1
        For Each f As FootingModule.Footing In theListOfPiles
            index += 1
            Dim fetype As FEfoundation3D = ImportFooting3DDeepEX(f, tag0 + "PL" + CStr(index), nodenumber)
            If fetype IsNot Nothing Then
                Me.Foundations.Add(fetype)
            End If
        Next
    End Sub
End Class
