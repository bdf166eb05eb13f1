' Turns a footing's point, line and area loads into finite-element loads on a slab, either the
' slab of a whole `FEfoundation3D` for every stage or a standalone `FEslab3D` for a single stage.
' Each entry method resolves the stage's loading directions and soil code set, then calls the
' point-, line- and area-load builders in that order. Every builder sizes its arrays 0..Nstages
' but fills one slot. The whole-foundation path writes the stage's own index, so each stage pass
' adds separate loads. The single-stage path always writes slot Nstages. Load collections are read
' from index 1, so entry 0 is never passed on.
Partial Friend Class FeModelImporter

#Region "3D Model Section"


    ''' <summary>
    ''' Adds every stage's loads to the foundation's slab. Each pass of the stage loop creates new
    ''' load objects rather than updating earlier ones, so calling it twice on the same foundation
    ''' adds the loads twice.
    ''' </summary>
    Friend Sub addPilegroupLoads(ByRef footing As FootingModule.Footing, ByRef design As SummaryTableBuilder.DesignSection, ByRef foundation As FEfoundation3D)
        For i As Integer = 1 To Me.Nstages
            Dim x As Double = 0 : Dim y As Double = 0 : Dim teta As Double = 0
            ' Fills teta, x and y for this stage. They are later handed to the line-load builder
            ' as its theta, X and Y directions.
            footing.GetPositiveLoadingDirections(i, design, teta, x, y)
            ' The set is reset to defaults before the design overwrites it with the stage's user
            ' code, so every stage starts from the same base values.
            Dim TempSoil As New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(TempSoil)
            design.Return_TempUserCode(i, design.Return_UserCodeIndex, TempSoil)
            ' The larger of the first case's F_LV and F_LP becomes the factor that the point-load
            ' builder receives. For example, 1.2 and 1.35 give 1.35.
            Dim SoilThickness As Double = Math.Max(TempSoil.Cases(1).F_LV, TempSoil.Cases(1).F_LP)
            ' When IsActive6 is set, this replaces the value above with the larger of the live-
            ' and dead-load ValMax values.
            If TempSoil.IsActive6 Then SoilThickness = Math.Max(TempSoil.Cases(1).FS_LiveLoad.ValMax, TempSoil.Cases(1).FS_DeadLoad.ValMax)
            ' For LoadType 1 each attached load recomputes all its stages before the point loads
            ' are built. Because this sits inside the stage loop, the recomputation is repeated on
            ' every pass.
            If footing.LoadType = 1 Then
                For Each LL In footing.MyLoads
                    LL.CalculateAllLoadsAllStages(design, -1)
                Next
            End If
            addPilegroupPointLoads(footing, i, SoilThickness, foundation)

            ' The Double directions go into Integer parameters, so they arrive rounded to whole
            ' numbers. For example, 0.6 becomes 1.
            PassLineLoadsToPileCapGroup(footing, i, foundation, TempSoil, x, y, teta)
            Dim IncludeUplift As Boolean
            If footing.UseSideWalls Then IncludeUplift = design.Stages(i).WaveSettings.FootingIncludeUplift
            ' Area loads use teta as their pressure angle. Nothing else from the direction call
            ' reaches them.
            PassAreaLoadsToPileCapGroup(footing, i, foundation, TempSoil, design, teta)
            If design.HasWaves(i, True) Or design.Stages(i).FloodSettings.CalculationMode > 1 Then
                For Each pile In footing.Piles
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Single-stage version of the method above, writing into a standalone slab. It runs the same
    ''' sequence for the one given stage.
    ''' </summary>
    Friend Sub addPilegroupLoadsPY(ByRef footing As FootingModule.Footing, ByRef design As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef slab As FEslab3D)
        Dim x As Double = 0 : Dim y As Double = 0 : Dim teta As Double = 0
        footing.GetPositiveLoadingDirections(stage, design, teta, x, y)
        Dim TempSoil As New SoilCodeDefaults.SoilCodeSet
        SoilCodeDefaults.Reset_SoilCode(TempSoil)
        design.Return_TempUserCode(stage, design.Return_UserCodeIndex, TempSoil)
        Dim SoilThickness As Double = Math.Max(TempSoil.Cases(1).F_LV, TempSoil.Cases(1).F_LP)
        If TempSoil.IsActive6 Then SoilThickness = Math.Max(TempSoil.Cases(1).FS_LiveLoad.ValMax, TempSoil.Cases(1).FS_DeadLoad.ValMax)
        If footing.LoadType = 1 Then
            For Each LL In footing.MyLoads
                LL.CalculateAllLoadsAllStages(design, -1)
            Next
        End If
        ' The PY point-load builder multiplies forces by this factor only for LoadType 0.
        addPilegroupPointLoadsPY(footing, stage, SoilThickness, slab)

        PassLineLoadsToPileCapGroupPY(footing, stage, slab, TempSoil, x, y, teta)
        Dim IncludeUplift As Boolean
        If footing.UseSideWalls Then IncludeUplift = design.Stages(stage).WaveSettings.FootingIncludeUplift
        PassAreaLoadsToPileCapGroupPY(footing, stage, slab, TempSoil, design, teta)
        If design.HasWaves(stage, True) Or design.Stages(stage).FloodSettings.CalculationMode > 1 Then
            For Each pile In footing.Piles
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one area load per area-load entry. Pressure is the only nonzero component, and it is
    ''' stored in the stage's Nstages slot.
    ''' </summary>
    Friend Sub PassAreaLoadsToPileCapGroupPY(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef slab As FEslab3D, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef design As SummaryTableBuilder.DesignSection, ByRef angle As Double)
        For ll = 1 To footing.MyAreaLoads.Count - 1
            ' Only the Nstages slot is set, holding the requested stage's values.
            Dim PressureIsActive(Me.Nstages) As Boolean
            Dim PressureArr(Me.Nstages) As Double
            PressureIsActive(Me.Nstages) = footing.MyAreaLoads.Item(ll).IsActive(stage)
            ' The pressure is computed for the requested stage with the stage's soil code and the
            ' loading angle. An inactive load still gets an area load here, flagged by
            ' PressureIsActive.
            PressureArr(Me.Nstages) = footing.MyAreaLoads.Item(ll).ReturnDesignPressure(stage, soilCode, angle)
            ' The same zero array is passed for all five unused components of the area load.
            Dim ZeroArray(Me.Nstages) As Double
            ' A full-area load takes the slab's own perimeter as its outline, so no geometry
            ' transform is needed.
            If footing.MyAreaLoads.Item(ll).IsFullAreaLoad Then
                slab.AddAreaLoad(New FEslabAreaload3D(slab.getPerimeter, ZeroArray, ZeroArray, PressureArr, ZeroArray, ZeroArray, ZeroArray, PressureIsActive, 1))
            Else
                Dim myLoadArea As New SurfaceLineModule.SurfaceLine
                ' The outline is copied so the rotation and move below do not alter the footing's
                ' stored surface.
                footing.MyAreaLoads.Item(ll).Surface.Copy(myLoadArea)
                'orientation according to footing
                If footing.THETA <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(myLoadArea.Points, 0, 0, GeometryHelpers.ToRadians(footing.THETA))
                'move to footing x,y position
                GeometryHelpers.Move_Coordinates(myLoadArea.Points, footing.CenterX + footing.Width, footing.CenterY + footing.Depth)

                Dim loadPerimeter As New List(Of FEnode3D)
                For Each nn As GraphDrawing2.DataPoint In myLoadArea.Points
                    ' Each outline vertex becomes a node at the slab's centroid height.
                    loadPerimeter.Add(New FEnode3D(0, nn.X, nn.Y, slab.CentroidZ, 0))
                Next
                slab.AddAreaLoad(New FEslabAreaload3D(loadPerimeter, ZeroArray, ZeroArray, PressureArr, ZeroArray, ZeroArray, ZeroArray, PressureIsActive, 1))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds each active line load to the slab for one stage. The stage's forces are placed in slot
    ''' Nstages, and the end points are at the footing's base elevation.
    ''' </summary>
    Friend Sub PassLineLoadsToPileCapGroupPY(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef slab As FEslab3D, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByVal directionX As Integer, ByVal directionY As Integer, ByRef directionTheta As Integer)
        ' Both ends of every line load get this Z, so the line load lies flat at the base level.
        Dim Level = (footing.BaseElevation)
        For l = 1 To footing.MyLinearLoads.Count - 1
            ' The stage is clamped to the load's last defined stage. For example, stage 4 on a
            ' load with Stages.Count 3 reads condition 2.
            Dim loadingconditionindex As Integer = Math.Min(stage, footing.MyLinearLoads.Item(l).Stages.Count - 1)
            Dim LoadIsPresent(Me.Nstages) As Boolean
            ' Presence is always set true here, because inactive loads are filtered out by the
            ' check below instead of being flagged.
            LoadIsPresent(Me.Nstages) = True
            If footing.MyLinearLoads.Item(l).IsActive(loadingconditionindex) Then
                Dim x1 As Double = footing.MyLinearLoads.Item(l).StartX
                Dim x2 As Double = footing.MyLinearLoads.Item(l).EndX
                Dim y1 As Double = footing.MyLinearLoads.Item(l).StartY
                Dim y2 As Double = footing.MyLinearLoads.Item(l).EndY
                ' The start and end points are passed through the footing's conversion to global
                ' coordinates before they are used for the slab load.
                footing.SetCoordinatesX1Y1toGlobal(x1, y1)
                footing.SetCoordinatesX1Y1toGlobal(x2, y2)

                Dim ForceVx1(Me.Nstages) As Double
                Dim ForceVx2(Me.Nstages) As Double
                Dim ForceVy1(Me.Nstages) As Double
                Dim ForceVy2(Me.Nstages) As Double
                Dim ForceP1(Me.Nstages) As Double
                Dim ForceP2(Me.Nstages) As Double

                ' The force type decides which pair of slots receives Q1 and Q2. Type 0 goes to
                ' the Vy slots with its sign flipped. Types 1 and 2 go to Vx, type 4 goes to Vy,
                ' and types 3 and 5 go to P. Every other slot stays zero, and any other type adds
                ' a line load with all forces zero.
                Dim dforcetmp As Double = 0
                'ftype= 0=Vx,1=Vy,2=L,3=B,4=H,5=P
                Select Case footing.MyLinearLoads.Item(l).ForceType
                    'vx
                    Case 0
                        ' The direction value handed to the load's Q1 and Q2 depends on the force
                        ' type: theta for types 0 and 5, Y for types 1 and 4, and X for types 2
                        ' and 3.
                        dforcetmp = directionTheta
                        ForceVy1(Me.Nstages) = -footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceVy2(Me.Nstages) = -footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                        'vy
                    Case 1
                        dforcetmp = directionY
                        ForceVx1(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceVx2(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                        'L
                    Case 2
                        dforcetmp = directionX
                        ForceVx1(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceVx2(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                        'B
                    Case 3
                        dforcetmp = directionX
                        ForceP1(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceP2(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                        'H
                    Case 4
                        dforcetmp = directionY
                        ForceVy1(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceVy2(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                        'P
                    Case 5
                        dforcetmp = directionTheta
                        ForceP1(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(loadingconditionindex, soilCode, dforcetmp)
                        ForceP2(Me.Nstages) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(loadingconditionindex, soilCode, dforcetmp)
                End Select

                ' Q1 applies at the start point and Q2 at the end point, one pair per component.
                slab.AddLineLoad(New FEslabLineLoad3D(x1, y1, Level, x2, y2, Level, ForceVx1, ForceVx2, ForceVy1, ForceVy2, ForceP1, ForceP2, LoadIsPresent, 1))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds point loads at slab centroid height for one stage. The LoadType selects between a
    ''' footing resultant, per-load critical values, or both. Any other LoadType adds nothing.
    ''' </summary>
    Friend Sub addPilegroupPointLoadsPY(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef factor As Double, ByRef slab As FEslab3D)
        Select Case footing.LoadType
            ' The footing resultant is scaled by the factor. For example, ShearX 10 with factor
            ' 1.35 gives 13.5.
            Case 0
                Dim ForceVx(Me.Nstages) As Double
                Dim ForceVy(Me.Nstages) As Double
                Dim ForceP(Me.Nstages) As Double
                Dim ForceM1(Me.Nstages) As Double
                Dim ForceM2(Me.Nstages) As Double
                Dim ForceMz(Me.Nstages) As Double
                ForceVx(Me.Nstages) = footing.ShearX(stage) * factor
                ForceVy(Me.Nstages) = footing.ShearY(stage) * factor
                ' The axial value is negated, the same sign flip applied to FZ and critical axial
                ' values below.
                ForceP(Me.Nstages) = -footing.Pressures(stage) * factor
                ForceM1(Me.Nstages) = footing.MomentX(stage) * factor
                ForceM2(Me.Nstages) = footing.MomentY(stage) * factor
                ForceMz(Me.Nstages) = footing.Torsion(stage) * factor
                Dim IsActive(Me.Nstages) As Boolean
                IsActive(Me.Nstages) = True
                ' The resultant is placed at CenterX+Width, CenterY+Depth, rounded to a digit
                ' count read from resources. It sits where the area-load outlines are moved to.
                Dim xLoad As Double = Math.Round(footing.CenterX + footing.Width, BinaryResources.GetInt(19))
                Dim yLoad As Double = Math.Round(footing.CenterY + footing.Depth, BinaryResources.GetInt(19))
                slab.AddPointLoad(New FEpointload3D(xLoad, yLoad, slab.CentroidZ, ForceVx, ForceVy, ForceP, ForceM1, ForceM2, ForceMz, IsActive))
            ' Each attached load contributes its critical values at its own converted position. Mz
            ' is left at zero.
            Case 1 'from big mesh
                For ll = 1 To footing.MyLoads.Count - 1
                    Dim Vx(Me.Nstages) As Double
                    Dim Vy(Me.Nstages) As Double
                    Dim P(Me.Nstages) As Double
                    Dim Mx(Me.Nstages) As Double
                    Dim My(Me.Nstages) As Double
                    Dim Mz(Me.Nstages) As Double
                    Dim IsActive(Me.Nstages) As Boolean
                    IsActive(Me.Nstages) = True
                    P(Me.Nstages) = -footing.MyLoads.Item(ll).ReturnCriticalLoadAxial(stage)
                    Vy(Me.Nstages) = footing.MyLoads.Item(ll).ReturnCriticalLoadHorizontalyy(stage)
                    Vx(Me.Nstages) = footing.MyLoads.Item(ll).ReturnCriticalLoadHorizontalxx(stage)
                    ' MomentResults feeds the X moment, and ExtraResultsH feeds the Y moment.
                    Mx(Me.Nstages) = footing.MyLoads.Item(ll).MomentResults(stage)
                    My(Me.Nstages) = footing.MyLoads.Item(ll).ExtraResultsH(stage)
                    Dim xLoad As Double = footing.MyLoads.Item(ll).X
                    Dim yLoad As Double = footing.MyLoads.Item(ll).Y
                    'move to footing x,y position
                    footing.SetCoordinatesX1Y1toGlobal(xLoad, yLoad)
                    ' The position is rounded after conversion, so the sub-loads below reuse the
                    ' rounded coordinates.
                    xLoad = Math.Round(xLoad, BinaryResources.GetInt(19))
                    yLoad = Math.Round(yLoad, BinaryResources.GetInt(19))
                    slab.AddPointLoad(New FEpointload3D(xLoad, yLoad, slab.CentroidZ, Vx, Vy, P, Mx, My, Mz, IsActive))
                    ' Only sub-loads flagged as dynamic excitation add an extra point load, at the
                    ' parent load's position.
                    For mm = 1 To footing.MyLoads.Item(ll).MyLoads.Count - 1
                        If footing.MyLoads.Item(ll).MyLoads(mm).isDynamicExcitation Then
                            ' Fresh arrays are made for each extra load, so the arrays already
                            ' given to earlier point loads are not written to here. The IsActive
                            ' array is shared.
                            Vx = New Double(Me.Nstages) {} : Vy = New Double(Me.Nstages) {} : P = New Double(Me.Nstages) {}
                            Mx = New Double(Me.Nstages) {} : My = New Double(Me.Nstages) {} : Mz = New Double(Me.Nstages) {}
                            Vx(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).FX(stage)
                            Vy(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).FY(stage)
                            P(Me.Nstages) = -footing.MyLoads.Item(ll).MyLoads(mm).FZ(stage)
                            Mx(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).Mx(stage)
                            My(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).My(stage)
                            slab.AddPointLoad(New FEpointload3D(xLoad, yLoad, slab.CentroidZ, Vx, Vy, P, Mx, My, Mz, IsActive))
                        End If
                    Next
                Next
            ' This case adds the unfactored footing resultant, then every sub-load of every
            ' attached load with no dynamic filter.
            Case 2
                Dim Vx(Me.Nstages) As Double
                Dim Vy(Me.Nstages) As Double
                Dim P(Me.Nstages) As Double
                Dim Mx(Me.Nstages) As Double
                Dim My(Me.Nstages) As Double
                Dim Mz(Me.Nstages) As Double
                Dim IsActive(Me.Nstages) As Boolean
                IsActive(Me.Nstages) = True
                ' This case does not apply the factor, unlike case 0.
                Vx(Me.Nstages) = footing.ShearX(stage)
                Vy(Me.Nstages) = footing.ShearY(stage)
                P(Me.Nstages) = -footing.Pressures(stage)
                Mx(Me.Nstages) = footing.MomentX(stage)
                My(Me.Nstages) = footing.MomentY(stage)
                Mz(Me.Nstages) = footing.Torsion(stage)
                Dim xLoad As Double = Math.Round(footing.CenterX + footing.Width, BinaryResources.GetInt(19))
                Dim yLoad As Double = Math.Round(footing.CenterY + footing.Depth, BinaryResources.GetInt(19))
                slab.AddPointLoad(New FEpointload3D(xLoad, yLoad, slab.CentroidZ, Vx, Vy, P, Mx, My, Mz, IsActive))
                For ll = 1 To footing.MyLoads.Count - 1
                    For mm = 1 To footing.MyLoads.Item(ll).MyLoads.Count - 1
                        Vx = New Double(Me.Nstages) {} : Vy = New Double(Me.Nstages) {} : P = New Double(Me.Nstages) {}
                        Mx = New Double(Me.Nstages) {} : My = New Double(Me.Nstages) {} : Mz = New Double(Me.Nstages) {}
                        Vx(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).FX(stage)
                        Vy(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).FY(stage)
                        P(Me.Nstages) = -footing.MyLoads.Item(ll).MyLoads(mm).FZ(stage)
                        Mx(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).Mx(stage)
                        My(Me.Nstages) = footing.MyLoads.Item(ll).MyLoads(mm).My(stage)

                        ' Each sub-load is placed at its parent load's position, so sub-loads of
                        ' one parent stack at a single point.
                        Dim xLoad2 As Double = footing.MyLoads.Item(ll).X
                        Dim yLoad2 As Double = footing.MyLoads.Item(ll).Y
                        'move to footing x,y position
                        footing.SetCoordinatesX1Y1toGlobal(xLoad2, yLoad2)
                        xLoad2 = Math.Round(xLoad2, BinaryResources.GetInt(19))
                        yLoad2 = Math.Round(yLoad2, BinaryResources.GetInt(19))
                        ' Mz stays zero for sub-loads, because only FX, FY, FZ, Mx and My are
                        ' read.
                        slab.AddPointLoad(New FEpointload3D(xLoad2, yLoad2, slab.CentroidZ, Vx, Vy, P, Mx, My, Mz, IsActive))
                    Next
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Whole-foundation version of the area loads. Pressure and activity are filled for the given
    ''' stage only, so each stage pass adds its own loads.
    ''' </summary>
    Friend Sub PassAreaLoadsToPileCapGroup(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef foundation As FEfoundation3D, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef design As SummaryTableBuilder.DesignSection, ByRef angle As Double)
        ' Area entries are handled as in the single-stage version, but the values go into slot
        ' `stage` and the loads are added to the foundation's slab.
        For ll = 1 To footing.MyAreaLoads.Count - 1
            Dim PressureIsActive(Me.Nstages) As Boolean
            Dim PressureArr(Me.Nstages) As Double
            For j As Integer = stage To stage
                PressureIsActive(j) = footing.MyAreaLoads.Item(ll).IsActive(j)
                PressureArr(j) = footing.MyAreaLoads.Item(ll).ReturnDesignPressure(j, soilCode, angle)
            Next
            Dim ZeroArray(Me.Nstages) As Double
            If footing.MyAreaLoads.Item(ll).IsFullAreaLoad Then
                ' A full-area load takes the foundation slab's perimeter as its outline.
                foundation.slab.AddAreaLoad(New FEslabAreaload3D(foundation.slab.getPerimeter, ZeroArray, ZeroArray, PressureArr, ZeroArray, ZeroArray, ZeroArray, PressureIsActive, 1))
            Else
                Dim myLoadArea As New SurfaceLineModule.SurfaceLine
                footing.MyAreaLoads.Item(ll).Surface.Copy(myLoadArea)
                'orientation according to footing
                If footing.THETA <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(myLoadArea.Points, 0, 0, GeometryHelpers.ToRadians(footing.THETA))
                'move to footing x,y position
                GeometryHelpers.Move_Coordinates(myLoadArea.Points, footing.CenterX + footing.Width, footing.CenterY + footing.Depth)

                Dim loadPerimeter As New List(Of FEnode3D)
                For Each nn As GraphDrawing2.DataPoint In myLoadArea.Points
                    ' The nodes use the foundation slab's centroid height.
                    loadPerimeter.Add(New FEnode3D(0, nn.X, nn.Y, foundation.slab.CentroidZ, 0))
                Next
                foundation.slab.AddAreaLoad(New FEslabAreaload3D(loadPerimeter, ZeroArray, ZeroArray, PressureArr, ZeroArray, ZeroArray, ZeroArray, PressureIsActive, 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Whole-foundation line loads. Activity and forces are filled for the given stage only, so
    ''' each stage pass adds its own loads.
    ''' </summary>
    Friend Sub PassLineLoadsToPileCapGroup(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef foundation As FEfoundation3D, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByVal directionX As Integer, ByVal directionY As Integer, ByRef directionTheta As Integer)
        ' Every line load lies at the footing's base elevation, as in the single-stage version.
        Dim Level = (footing.BaseElevation)
        ' Unlike the single-stage version, every entry is added to the slab, whether or not it is
        ' active. Its activity travels in LoadIsPresent.
        For l = 1 To footing.MyLinearLoads.Count - 1
            Dim loadingconditionindex As Integer = Math.Min(stage, footing.MyLinearLoads.Item(l).Stages.Count - 1)
            Dim LoadIsPresent(Me.Nstages) As Boolean
            ' Activity is read for this stage, so the slab sees the load only where it is active.
            For j As Integer = stage To stage
                LoadIsPresent(j) = footing.MyLinearLoads.Item(l).IsActive(j)
            Next
            Dim x1 As Double = footing.MyLinearLoads.Item(l).StartX
            Dim x2 As Double = footing.MyLinearLoads.Item(l).EndX
            Dim y1 As Double = footing.MyLinearLoads.Item(l).StartY
            Dim y2 As Double = footing.MyLinearLoads.Item(l).EndY
            ' Both ends are converted to global coordinates before the forces are computed.
            footing.SetCoordinatesX1Y1toGlobal(x1, y1)
            footing.SetCoordinatesX1Y1toGlobal(x2, y2)

            Dim ForceVx1(Me.Nstages) As Double
            Dim ForceVx2(Me.Nstages) As Double
            Dim ForceVy1(Me.Nstages) As Double
            Dim ForceVy2(Me.Nstages) As Double
            Dim ForceP1(Me.Nstages) As Double
            Dim ForceP2(Me.Nstages) As Double

            Dim dforcetmp As Double
            'ftype= 0=Vx,1=Vy,2=L,3=B,4=H,5=P
            For j As Integer = stage To stage
                ' The direction value is cleared, so a force type outside 0 to 5 leaves every slot
                ' at zero.
                dforcetmp = 0
                Select Case footing.MyLinearLoads.Item(l).ForceType
                    'vx
                    Case 0
                        dforcetmp = directionTheta
                        ' Type 0 fills the Vy slots with its sign flipped. The slot mapping
                        ' matches the single-stage version, but here Q1 and Q2 are evaluated at
                        ' the stage index itself.
                        ForceVy1(j) = -footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceVy2(j) = -footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                        'vy
                    Case 1
                        dforcetmp = directionY
                        ForceVx1(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceVx2(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                        'L
                    Case 2
                        dforcetmp = directionX
                        ForceVx1(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceVx2(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                        'B
                    Case 3
                        dforcetmp = directionX
                        ForceP1(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceP2(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                        'H
                    Case 4
                        dforcetmp = directionY
                        ForceVy1(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceVy2(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                        'P
                    Case 5
                        dforcetmp = directionTheta
                        ForceP1(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ1(j, soilCode, dforcetmp)
                        ForceP2(j) = footing.MyLinearLoads.Item(l).ReturnDesignLoadQ2(j, soilCode, dforcetmp)
                End Select
            Next
            ' One line load per entry, carrying this stage in its arrays.
            foundation.slab.AddLineLoad(New FEslabLineLoad3D(x1, y1, Level, x2, y2, Level, ForceVx1, ForceVx2, ForceVy1, _
                    ForceVy2, ForceP1, ForceP2, LoadIsPresent, 1))

        Next
    End Sub
#End Region

End Class
