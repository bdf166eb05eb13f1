' Builds a staged three-dimensional finite-element model of a soil box with pile caps and
' free-standing piles, writes it as an OpenSees Tcl script, and reads the results back for
' plotting. Calls must follow this order. First set the box with addBoxDimensions, then add stage
' and soil surfaces, pile groups and single piles; each pile group's footing loads are converted
' stage by stage into slab loads. Then call GenerateMesh to run Gmsh, ConstructModel to filter the
' soil nodes and elements and mark their per-stage activity, RecordModelOPENSEES to write the
' script, runAnalysisOPENSEES, and finally importOutputOPENSEES. The Tcl recorders, the result
' readers and the graphics builders all share the soil node and element lists and their contiguous
' 1-based ids, and they index results by list position. Every OpenSees writer prints to file
' number 1, so they only produce output while RecordModelOPENSEES holds that file open.
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_Footings
Imports HelixPile.GeometryHelpers
Imports HelixPile.ModBorings
Imports HelixPile.ModMain
Imports HelixPile.MODSoils
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MOD_BoringClass
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_HelicalPileResults
Imports OpenTK
Imports OpenTK.Graphics.OpenGL

''' <summary>
''' Keeps the soil box, stage and layer surfaces, pile groups, single piles and the meshed soil of
''' one model. The Tcl file handle and the ModMain result selectors used for plotting are global
''' rather than per instance.
''' </summary>
Public Class systematicFEMmodel3D
    ' the lateral analysis kinds of LateralPileAnalysisAssumptions.AnalysisType
    Public Enum enumAnalysisTypeFEM3D
        ''' <summary>
        ''' The values come from the assumption constants, so a stage's LateralAssume.AnalysisType
        ''' can be compared directly against these members in recordStagesOPENSEES.
        ''' </summary>
        PushOver = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_PushOver
        Dynamic = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_Dynamic
    End Enum
    ' the footing's LoadingMode: 0 one resultant at the cap centre, 1 the loads of each group at
    ' their own points (recalculated for all stages), 2 both together
    Public Enum enumLoading
        ''' <summary>
        ''' The numbers must match the footing's LoadType, which addPilegroupPointLoads switches on.
        ''' </summary>
        SimpleLoading = 0
        FullLoading = 1
        CombinedLoading = 2
    End Enum
    ' LinearLoad.ForceType: 0 vertical (z), 1 lateral x, 2 lateral y, then the moments
    Public Enum enumForceType
        ''' <summary>
        ''' The order matches the LinearLoad.ForceType values. PassLineLoadsToPileCapGroup maps each
        ''' of them to one sign multiplier.
        ''' </summary>
        Vertical = 0
        LateralX = 1
        LateralY = 2
        MomentX = 3
        MomentY = 4
        MomentTorsion = 5
    End Enum
    ''' <summary>
    ''' Must be assigned before loads are added or the model is built, because every stage loop
    ''' reads its stage count and stage data from it.
    ''' </summary>
    Friend DS As SummaryTableBuilder.DesignSection
    ''' <summary>
    ''' Corners of the rectangular soil box, set through addBoxDimensions. They serve as mesh
    ''' bounds, surface extents, boundary-constraint coordinates and the basis of the deformation
    ''' scale.
    ''' </summary>
    Public boxXi As Double
    Public boxYi As Double
    Public boxZi As Double
    Public boxXf As Double
    Public boxYf As Double
    Public boxZf As Double

    ''' <summary>
    ''' Geometric tolerance passed to the ConstructModel calls of the pile groups and piles.
    ''' </summary>
    Dim TolLength As Double = 0.001
    ''' <summary>
    ''' Created by createMeshinput. GenerateMesh, ConstructSoilModel and the graphics that read
    ''' lsoil all depend on it existing.
    ''' </summary>
    Dim Mesh3D As Gmsh3D
    Public meshorder As Integer = 1
    ''' <summary>
    ''' One surface per stage, indexed by stage number. A point above a stage's surface is inactive
    ''' in that stage, so the activity loops need at least DS.Nstages + 1 entries here.
    ''' </summary>
    Public StageSurfaces As New List(Of FEsurface3D)
    ''' <summary>
    ''' Layer boundaries only add mesh surfaces. Soil properties are looked up from the borings
    ''' instead.
    ''' </summary>
    Public soilLayers As New List(Of FEsurface3D)
    Public WaterTables As New List(Of FEsurface3D)
    ''' <summary>
    ''' Each pile group carries a slab plus its piles; the Piles list holds free-standing piles
    ''' added through addPile.
    ''' </summary>
    Public pilegroups As New List(Of FEpilegroup3D)
    Public Piles As New List(Of FEpile3D)
    Dim nodes As New List(Of FEnode3D)
    ''' <summary>
    ''' Soil nodes kept by ConstructSoilModel, with ids 1..n in list order. The Tcl recorders loop
    ''' over that id range, and the result readers map file line k to list index k - 1.
    ''' </summary>
    Dim soilNodes As New List(Of FEnode3D)
    ''' <summary>
    ''' Soil tetrahedra with ElementId 1..m in list order. Their node ids are soil node ids, not
    ''' Gmsh ids.
    ''' </summary>
    Dim soilElements As New List(Of FElinearTetrahedral3D)
    ''' <summary>
    ''' Stores the plan corners and the base elevation. Call this first, because
    ''' createSurfacePlainStrain and createSurfacePlainStrainConstant read boxXi, boxXf, boxYi and
    ''' boxYf.
    ''' </summary>
    Public Sub addBoxDimensions(ByRef xi As Double, ByRef yi As Double, ByRef zi As Double, ByRef xf As Double, ByRef yf As Double)
        boxXi = xi
        boxYi = yi
        boxZi = zi
        boxXf = xf
        boxYf = yf

    End Sub
    ''' <summary>
    ''' Extrudes an x–z profile across the full box width from boxYi to boxYf, giving a surface that
    ''' is identical in every y section.
    ''' </summary>
    Public Function createSurfacePlainStrain(ByVal x As List(Of Double), ByVal z As List(Of Double))
        Dim s As New FEsurface3D
        s.addPlainStrainSurface(x, z, boxYi, boxYf)
        Return s
    End Function

    ''' <summary>
    ''' Builds a horizontal surface at elevation z over the whole box. For example, z = -3 gives the
    ''' two profile points (boxXi, -3) and (boxXf, -3).
    ''' </summary>
    Public Function createSurfacePlainStrainConstant(ByVal z As Double)
        Dim x As New List(Of Double)
        Dim zz As New List(Of Double)
        x.Add(boxXi)
        x.Add(boxXf)
        zz.Add(z)
        zz.Add(z)
        Dim s As New FEsurface3D
        s.addPlainStrainSurface(x, zz, boxYi, boxYf)
        Return s
    End Function
    ''' <summary>
    ''' Adds a free-standing pile placed at the pile's own X, Y and Z with its inclination, plan
    ''' angle and length; headfix sets the head fixity.
    ''' </summary>
    Friend Sub addPile(ByRef F As MOD_PileClass.Pile, ByVal headfix As Boolean)
        Piles.Add(New FEpile3D(F, F.MyPile.X, F.MyPile.Y, F.MyPile.Z, F.MyPile.Angle, F.MyPile.AnglePlan, F.MyPile.Li, headfix))
    End Sub
    ''' <summary>
    ''' Converts a footing into a pile group in these steps: the outline becomes the slab, each
    ''' footing pile becomes a pile at the cap base elevation, loads are added for every stage, the
    ''' mesh is refined, and the stage-based result arrays are sized.
    ''' </summary>
    Friend Sub addPilegroup(ByRef F As FootingModule.Footing)
        Dim PilegroupNew As New FEpilegroup3D(F.PilesAreFixed)

        Dim XX() As Double
        Dim ZZ() As Double
        ' Fills XX and ZZ with the cap outline points. ZZ is used as the plan y coordinate below.
        F.GeneratePathPTS(XX, ZZ, True, False)

        Dim circleNodes As New List(Of MeshNode3D)

        ' packing of slab
        For j = 0 To XX.GetUpperBound(0)
            circleNodes.Add(New MeshNode3D(0, XX(XX.GetUpperBound(0) - j), ZZ(XX.GetUpperBound(0) - j), F.BaseElevation))
        Next
        ' Conversion factor applied to the concrete modulus. For unit system 1 it is replaced by 1
        ' / ConvDX^2; for example, ConvDX = 12 gives 1/144.
        Dim Gmod As Double = (MOD_3D_Project.GeneralInfo.ConvE)
        If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
            Gmod = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
        End If

        ' The slab takes the concrete properties at the footing's material index, the cap centre
        ' and thickness, and the footing's cap-weight and pile-raft options.
        PilegroupNew.slab = New FEfoundationslab3D(circleNodes, DS, F.CenterX, F.CenterY, F.BaseElevation, F.Thickness, ModMain.Concrete(F.ConcMatIndex).E * Gmod, ModMain.Concrete(F.ConcMatIndex).v, ModMain.Concrete(F.ConcMatIndex).g, F.IgnorePileCapWeight, F.TreatAsPileRaft)
        ' Define the piles 

        ' adding the piles to the design section
        For j = 0 To F.Piles.Count - 1
            ' Footing piles are created with head fixity False, while the group itself receives
            ' the footing's PilesAreFixed flag.
            PilegroupNew.piles.Add(New FEpile3D(F.Piles(j).Element, F.Piles(j).Element.X, F.Piles(j).Element.Y(), F.BaseElevation, F.Piles(j).Element.Angle(), F.Piles(j).Element.AnglePlan(), F.Piles(j).Element.MyPile.Li, False))
        Next
        ' Loads are attached before the group is listed; mesh refinement then runs on the listed
        ' group once its slab and piles exist.
        addPilegroupLoads(F, PilegroupNew)
        pilegroups.Add(PilegroupNew)
        pilegroups.Last.editMeshRefinement(DS)

        DKlegacyRedim(F)
    End Sub

    ''' <summary>
    ''' Resizes each footing pile's stage-based input and result arrays to the current stage count,
    ''' then copies the footing's per-stage activity into the results.
    ''' </summary>
    Friend Sub DKlegacyRedim(ByRef F As FootingModule.Footing)

        Dim nstages As Integer = DS.GetNumberOfStages
        ' first generate the pile and critical results for the piles 
        For j = 0 To F.Piles.Count - 1
            ' Tip-plate results are resized first, then the pile input data and the results, which
            ' are sized by the pile's plate count.
            F.Piles(j).Element.MyRes.MyTipPlate.RedimStages(nstages)

            F.Piles(j).Element.MyPile.Redim_InputDataNstages(nstages, True)
            F.Piles(j).Element.MyPile.IsNotRedundant = True
            Dim nPlates As Integer = F.Piles(j).Element.nPlates
            F.Piles(j).Element.MyRes.Redim_ResultsNstages(nstages, False, nPlates)
            ' The upper bound is inclusive: stages run from 0 to nstages, so the IsActive arrays
            ' must hold nstages + 1 entries.
            For i = 0 To nstages
                F.Piles(j).Element.MyRes.IsActive(i) = F.IsActive(i)
            Next
        Next


    End Sub

    ''' <summary>
    ''' Runs once for every stage from 0 to Nstages and pushes all footing loads of that stage onto
    ''' the slab. The loads are resultant or point loads, line loads, optional side-wall loads and
    ''' area loads, plus wave or flow handling for the piles.
    ''' </summary>
    Friend Sub addPilegroupLoads(ByRef F As FootingModule.Footing, ByRef pilegroup As FEpilegroup3D)

        Dim nst As Integer = DS.Nstages
        ' start from always sStage 0, since at this stage the structures existisgs
        For iST1 = 0 To nst
            ' The sign multipliers start at +1; GetPositiveLoadingDirections may change them for
            ' the stage, and they are handed to the design-load routines below.
            Dim POS_DIRX As Double = 1
            Dim POS_DIRY As Double = 1
            Dim POS_DIRZ As Double = 1

            F.GetPositiveLoadingDirections(iST1, DS, POS_DIRZ, POS_DIRX, POS_DIRY)


            ' A fresh code set is reset and then filled for this stage, so factors from a previous
            ' stage never carry over.
            Dim Tempusercode As New SoilCodeDefaults.SoilCodeSet
            Reset_SoilCode(Tempusercode)
            DS.Return_TempUserCode(iST1, DS.Return_UserCodeIndex, Tempusercode)
            ' The point-load factor is the larger of the two case-0 factors, so 1.2 and 1.6 give
            ' 1.6. When IsActive6 is set, the larger of the live-load and dead-load ValMax values
            ' is used instead.
            Dim FS_A As Double = Math.Max(Tempusercode.Cases(0).F_LV, Tempusercode.Cases(0).F_LP)
            If Tempusercode.IsActive6 Then
                FS_A = Math.Max(Tempusercode.Cases(0).FS_LiveLoad.ValMax, Tempusercode.Cases(0).FS_DeadLoad.ValMax)
            End If
            ' Full loading needs every load group's per-stage critical values recalculated before
            ' addPilegroupPointLoads reads them.
            If F.LoadType = enumLoading.FullLoading Then
                For Each L In F.MyLoads
                    L.CalculateAllLoadsAllStages(DS)
                Next
            End If

            ' add the point loads at the pile
            addPilegroupPointLoads(F, iST1, FS_A, pilegroup)

            ' add the line loads
            PassLineLoadsToPileCapGroup(F, iST1, pilegroup, Tempusercode, POS_DIRX, POS_DIRY, POS_DIRZ)

            ' add the wall loads
            If F.UseSideWalls Then
                PassSideWallLoadsToPileCapGroup(F, iST1, DS, pilegroup, DS.Stages(iST1).WaveSettings.FootingIncludeUplift)
            End If

            ' add the area loads
            PassAreaLoadsToPileCapGroup(F, iST1, pilegroup, Tempusercode, DS, POS_DIRZ)
            ' Wave and flow handling runs when the stage has waves or a flood calculation mode
            ' above 0.
            If DS.HasWaves(iST1, True) = True Or DS.Stages(iST1).FloodSettings.CalculationMode > 0 Then
                For Each p In F.Piles
                    addWaveFlowLoadsToPile(p, iST1)
                Next
            End If

        Next

    End Sub
    ''' <summary>
    ''' Adds the pressure of each active area load to the slab, then adds extra cap self-weight when
    ''' the load factor exceeds 1.
    ''' </summary>
    Friend Sub PassAreaLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST1 As Integer, ByRef pilegroup As FEpilegroup3D, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef POZ_DIRZ As Double)
        For j = 0 To F.MyAreaLoads.Count - 1

            ' Clamps the stage to the last stage the load defines; for example, a load with 2
            ' stages used at stage 4 takes its stage 1.
            Dim iload As Integer = Math.Min(iST1, F.MyAreaLoads(j).Stages.Count - 1)
            If F.MyAreaLoads(j).Stages(iload).IsActive Then
                Dim Load As Double = F.MyAreaLoads(j).ReturnDesignPressure(iload, tempUserCode, POZ_DIRZ)
                ' Full-area loads need no outline, while the others pass their outline in global
                ' coordinates. Note that the two addSAreaLoad overloads take the flag and the
                ' value in different order.
                If F.MyAreaLoads(j).IsFullAreaLoad Then
                    pilegroup.slab.addSAreaLoad(iST1, Load, F.MyAreaLoads(j).IsFullAreaLoad)
                Else
                    Dim AreaPerim As New SurfaceLine
                    ' Works on a copy so the footing's own outline stays in local coordinates.
                    F.MyAreaLoads(j).Surface.Copy(AreaPerim)

                    ' Rotates about the local origin by THETA degrees before translating; swapping
                    ' these two steps would place the outline elsewhere.
                    If F.THETA <> 0 Then Rotate_CoordinatesMult(AreaPerim.Points, 0, 0, ToRadians(F.THETA))

                    ' Shifts by (CenterX + Width, CenterY + Depth), the same offset used for the
                    ' simple-loading resultant point.
                    Move_Coordinates(AreaPerim.Points, F.CenterX + F.Width, F.CenterY + F.Depth)

                    pilegroup.slab.addSAreaLoad(iST1, F.MyAreaLoads(j).IsFullAreaLoad, Load, AreaPerim)
                End If


            End If
        Next
        ' Only when the vertical multiplier is +1, adds the weight pressure times the factor's
        ' excess over 1 as a full-area load. For example, a weight pressure of 10 with F_LP 1.3
        ' gives 3.
        If tempUserCode.Cases(0).F_LP > 1.0 AndAlso POZ_DIRZ = 1 Then
            Dim Load As Double = F.returnWeightPressure * (tempUserCode.Cases(0).F_LP - 1.0)
            pilegroup.slab.addSAreaLoad(iST1, Load, True)
        End If

    End Sub
    ''' <summary>
    ''' Turns each active line load into a slab line load at the slab elevation. Endpoints are
    ''' converted from footing-local to global coordinates, and the design intensities are taken
    ''' with the sign multiplier of the load's force type.
    ''' </summary>
    Friend Sub PassLineLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST1 As Integer, ByRef pilegroup As FEpilegroup3D, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal POS_DIRX As Integer, ByVal POS_DIRY As Integer, ByRef POS_DIRZ As Integer)

        For ii = 0 To F.MyLinearLoads.Count - 1
            ' Uses the same stage clamping as the area loads.
            Dim iload As Integer = Math.Min(iST1, F.MyLinearLoads(ii).Stages.Count - 1)
            If F.MyLinearLoads(ii).Stages.Count - 1 >= iload Then
                If F.MyLinearLoads(ii).Stages(iload).IsActive Then
                    ' change the line load array from local coordinates of the footing to global

                    Dim lx1 As Double = F.MyLinearLoads(ii).StartX
                    Dim lx2 As Double = F.MyLinearLoads(ii).EndX
                    Dim ly1 As Double = F.MyLinearLoads(ii).StartY
                    Dim ly2 As Double = F.MyLinearLoads(ii).EndY


                    F.SetCoordinatesX1Y1toGlobal(lx1, ly1)
                    F.SetCoordinatesX1Y1toGlobal(lx2, ly2)
                    ' Mapping: Vertical and MomentY use Z, LateralY and MomentX use Y, LateralX
                    ' and MomentTorsion use X; any other type keeps +1.
                    Dim POS_DIR_FORCE As Double = 1.0
                    If F.MyLinearLoads(ii).ForceType = enumForceType.Vertical Then
                        POS_DIR_FORCE = POS_DIRZ
                    ElseIf F.MyLinearLoads(ii).ForceType = enumForceType.LateralY Then
                        POS_DIR_FORCE = POS_DIRY
                    ElseIf F.MyLinearLoads(ii).ForceType = enumForceType.LateralX Then
                        POS_DIR_FORCE = POS_DIRX
                    ElseIf F.MyLinearLoads(ii).ForceType = enumForceType.MomentTorsion Then
                        POS_DIR_FORCE = POS_DIRX
                    ElseIf F.MyLinearLoads(ii).ForceType = enumForceType.MomentX Then
                        POS_DIR_FORCE = POS_DIRY
                    ElseIf F.MyLinearLoads(ii).ForceType = enumForceType.MomentY Then
                        POS_DIR_FORCE = POS_DIRZ
                    End If


                    ' Start and end intensities are factored separately, so a trapezoidal load
                    ' keeps its shape.
                    Dim S_Q1 As Double = F.MyLinearLoads(ii).ReturnDesignLoadQ1(iload, tempUserCode, POS_DIR_FORCE)
                    Dim S_Q2 As Double = F.MyLinearLoads(ii).ReturnDesignLoadQ2(iload, tempUserCode, POS_DIR_FORCE)
                    ' Both ends sit at slab.zc. The dynamic flag and the multiplier id travel with
                    ' the load for the dynamic patterns.
                    pilegroup.slab.addSlabLoad(iload, F.MyLinearLoads(ii).ForceType, S_Q1, S_Q2, lx1, ly1, pilegroup.slab.zc, lx2, ly2, pilegroup.slab.zc, F.MyLinearLoads(ii).isDynamicExcitation, F.MyLinearLoads(ii).excitationMultiplierId)

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds concentrated loads according to LoadType. Simple loading applies factored resultants at
    ''' one point. Full loading applies each load group's critical values at the group's own point,
    ''' plus any dynamic excitation sub-loads. Combined loading applies the unfactored resultants
    ''' plus every sub-load.
    ''' </summary>
    Friend Sub addPilegroupPointLoads(ByRef F As FootingModule.Footing, ByRef ist As Integer, ByRef FS_LL As Double, ByRef pilegroup As FEpilegroup3D)
        Dim LX As Double
        Dim LY As Double
        Dim LN As Double
        Dim Mx As Double
        Dim My As Double
        Dim T As Double
        Select Case F.LoadType
            Case enumLoading.SimpleLoading

                LX = F.ShearX(ist) * FS_LL ' must be considered that this is positive when convex side is toward the pressuer
                LY = F.ShearY(ist) * FS_LL ' must be considered that this is positive when convex side is toward the pressuer
                LN = -F.Pressures(ist) * FS_LL ' - is needed cause of the coordinate system of the pile = z donwward
                Mx = F.MomentX(ist) * FS_LL
                My = F.MomentY(ist) * FS_LL
                T = F.Torsion(ist) * FS_LL
                ' The argument order puts My before Mx. The point is the shifted cap centre, and
                ' the load is static with multiplier 0.
                pilegroup.slab.addSlabPointLoad(ist, LX, LY, LN, My, Mx, T, F.CenterX + F.Width, F.CenterY + F.Depth, False, 0)
            Case enumLoading.FullLoading
                ' first generate the pile and critical results for the piles 
                Dim slabxx As Double
                Dim slabyy As Double
                Dim slabaxial As Double
                Dim slabmx As Double
                Dim slabmy As Double
                Dim totalslabmy As Double = 0

                ' Torsion is passed as 0 for every full-loading group, because totalslabmy is
                ' never changed.
                For iLd = 0 To F.MyLoads.Count - 1
                    slabaxial = -F.MyLoads(iLd).ReturnCriticalLoadAxial(ist)
                    slabyy = F.MyLoads(iLd).ReturnCriticalLoadHorizontalyy(ist)
                    slabxx = F.MyLoads(iLd).ReturnCriticalLoadHorizontalxx(ist)
                    slabmx = F.MyLoads(iLd).MomentResults(ist)
                    slabmy = F.MyLoads(iLd).ExtraResultsH(ist)
                    Dim gslabx As Double = F.MyLoads(iLd).X
                    Dim gslaby As Double = F.MyLoads(iLd).Y
                    ' Group points are stored local to the footing and are converted to global
                    ' before use.
                    F.SetCoordinatesX1Y1toGlobal(gslabx, gslaby)
                    pilegroup.slab.addSlabPointLoad(ist, slabxx, slabyy, slabaxial, slabmy, slabmx, totalslabmy, gslabx, gslaby, False, 0)
                    ' add the excitation forces if any
                    For ii = 0 To F.MyLoads(iLd).MyLoads.Count - 1
                        If F.MyLoads(iLd).MyLoads(ii).isDynamicExcitation Then
                            slabxx = F.MyLoads(iLd).MyLoads(ii).FX(ist)
                            slabyy = F.MyLoads(iLd).MyLoads(ii).FY(ist)
                            slabaxial = -F.MyLoads(iLd).MyLoads(ii).FZ(ist)
                            slabmx = F.MyLoads(iLd).MyLoads(ii).Mx(ist)
                            slabmy = F.MyLoads(iLd).MyLoads(ii).My(ist)
                            pilegroup.slab.addSlabPointLoad(ist, slabxx, slabyy, slabaxial, slabmx, slabmy, totalslabmy, gslabx, gslaby, F.MyLoads(iLd).MyLoads(ii).isDynamicExcitation, F.MyLoads(iLd).MyLoads(ii).excitationMultiplierId)

                        End If

                    Next
                Next
            ' Combined loading puts the resultant in unfactored at (0, 0), then adds each sub-load
            ' at its group point. The resultant torsion T is passed with every sub-load.
            Case enumLoading.CombinedLoading
                LX = F.ShearX(ist)
                LY = F.ShearY(ist)
                LN = -F.Pressures(ist)
                Mx = F.MomentX(ist)
                My = F.MomentY(ist)
                T = F.Torsion(ist)
                pilegroup.slab.addSlabPointLoad(ist, LX, LY, LN, Mx, My, T, 0, 0, False, 0)
                For iLd = 0 To F.MyLoads.Count - 1
                    For ii = 0 To F.MyLoads(iLd).MyLoads.Count - 1
                        LX = F.MyLoads(iLd).MyLoads(ii).FX(ist)
                        LY = F.MyLoads(iLd).MyLoads(ii).FY(ist)
                        LN = -F.MyLoads(iLd).MyLoads(ii).FZ(ist)
                        Mx = F.MyLoads(iLd).MyLoads(ii).Mx(ist)
                        My = F.MyLoads(iLd).MyLoads(ii).My(ist)
                        Dim gslabx As Double = F.MyLoads(iLd).X
                        Dim gslaby As Double = F.MyLoads(iLd).Y
                        F.SetCoordinatesX1Y1toGlobal(gslabx, gslaby)
                        pilegroup.slab.addSlabPointLoad(ist, LX, LY, LN, Mx, My, T, gslabx, gslaby, F.MyLoads(iLd).MyLoads(ii).isDynamicExcitation, F.MyLoads(iLd).MyLoads(ii).excitationMultiplierId)
                    Next
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Generates the perimeter wall line loads for the footing and adds each active one to the slab
    ''' at slab elevation. It uses the stored stage start and end values without further factoring,
    ''' and the coordinates exactly as generated.
    ''' </summary>
    Friend Sub PassSideWallLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P As FEpilegroup3D, ByRef OptAddUpliftWave As Boolean)

        Dim LL As List(Of LinearLoadModule.LinearLoad) = SoilSpringSetup.MseCalculator.GeneratePerimeterWallLineLoadsFootings(F, DS, True, OptAddUpliftWave)

        ' Nothing is added when the footing yields no wall loads.
        If LL.Count = 0 Then Exit Sub
        For ii = 0 To LL.Count - 1
            ' Clamps the stage the same way as for the footing's own line loads.
            Dim iload As Integer = Math.Min(iST1, LL(ii).Stages.Count - 1)
            If LL(ii).Stages.Count - 1 >= iload Then
                If LL(ii).Stages(iload).IsActive Then


                    Dim lx1 As Double = LL(ii).StartX
                    Dim lx2 As Double = LL(ii).EndX
                    Dim ly1 As Double = LL(ii).StartY
                    Dim ly2 As Double = LL(ii).EndY
                    Dim S_Q1 As Double = LL(ii).Stages(iload).StartValue
                    Dim S_Q2 As Double = LL(ii).Stages(iload).EndValue
                    P.slab.addSlabLoad(iload, LL(ii).ForceType, S_Q1, S_Q2, lx1, ly1, P.slab.zc, lx2, ly2, P.slab.zc, LL(ii).isDynamicExcitation, LL(ii).excitationMultiplierId)

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Walks the pile's stress points for the stage. For each point with a nonzero wave or flow
    ''' component, it sums wave and flow per direction and derives a tributary depth DH around that
    ''' point.
    ''' </summary>
    Friend Sub addWaveFlowLoadsToPile(ByRef p As FootingModule.FootingPile, ByRef STG As Integer)

        ' Piles without results are skipped.
        If p.Element.MyRes IsNot Nothing Then
            ' Stops one point before the end, so index i + 1 is always valid.
            For i = 0 To p.Element.MyRes.StressPoints(STG).Z.GetUpperBound(0) - 1

                If p.Element.MyRes.StressPoints(STG).uWaveX(i) <> 0 Or p.Element.MyRes.StressPoints(STG).uWaveY(i) <> 0 Or p.Element.MyRes.StressPoints(STG).uFlowX(i) <> 0 Or p.Element.MyRes.StressPoints(STG).uFlowY(i) <> 0 Then

                    Dim uwx As Double = p.Element.MyRes.StressPoints(STG).uWaveX(i) + p.Element.MyRes.StressPoints(STG).uFlowX(i)
                    Dim uwy As Double = p.Element.MyRes.StressPoints(STG).uWaveY(i) + p.Element.MyRes.StressPoints(STG).uFlowY(i)
                    Dim uwx_i1 As Double = p.Element.MyRes.StressPoints(STG).uWaveX(i + 1) + p.Element.MyRes.StressPoints(STG).uFlowX(i + 1)
                    Dim uwy_i1 As Double = p.Element.MyRes.StressPoints(STG).uWaveY(i + 1) + p.Element.MyRes.StressPoints(STG).uFlowY(i + 1)
                    Dim qUw As Double
                    Dim DH As Double = 0
                    ' The first point gets half the interval to the next point; for example, Z
                    ' values 10 and 9 give DH = 0.5.
                    If i = 0 Then
                        DH = 0.5 * (p.Element.MyRes.StressPoints(STG).Z(i) - p.Element.MyRes.StressPoints(STG).Z(i + 1))
                        qUw = uwy * DH
                    Else
                        ' An interior point takes half the span from the previous point to the
                        ' next when the next point is also loaded, so Z values 10, 9 and 8 give 1.
                        ' Otherwise it takes half the span from the previous point to itself.
                        If uwx_i1 <> 0 Or uwy_i1 <> 0 Then
                            DH = 0.5 * (p.Element.MyRes.StressPoints(STG).Z(i - 1) - p.Element.MyRes.StressPoints(STG).Z(i + 1))
                        Else
                            DH = 0.5 * (p.Element.MyRes.StressPoints(STG).Z(i - 1) - p.Element.MyRes.StressPoints(STG).Z(i))
                        End If

                        Dim qUx As Double = uwx * DH
                        qUw = uwy * DH
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' The order is fixed: build the geometry, write MeshInput.geo, run Gmsh in that directory,
    ''' then read the mesh it produced.
    ''' </summary>
    Public Sub GenerateMesh()
        createMeshinput()

        Mesh3D.outMesh(MOD_DesignSection.GMSHdirectory & "\MeshInput.geo")
        Mesh3D.rungmsh3D(MOD_DesignSection.GMSHdirectory)
        Mesh3D.ReadMesh(MOD_DesignSection.GMSHdirectory)

    End Sub
    ''' <summary>
    ''' The box top is the highest stage surface or slab, so cap slabs above the ground still lie
    ''' inside the meshed box.
    ''' </summary>
    Public Sub createMeshinput()
        Dim top As Double = calculateTop()

        Mesh3D = New Gmsh3D(boxXi, boxYi, boxZi, boxXf, boxYf, top, DS)
        ' Every quad of every stage surface and soil layer becomes a planar surface for Gmsh.
        For istage = 0 To StageSurfaces.Count - 1
            For ii = 0 To StageSurfaces(istage).meshQuads.Count - 1
                Mesh3D.addplanarsurface(StageSurfaces(istage).meshQuads(ii))
            Next
        Next
        For isoil = 0 To soilLayers.Count - 1
            For ii = 0 To soilLayers(isoil).meshQuads.Count - 1
                Mesh3D.addplanarsurface(soilLayers(isoil).meshQuads(ii))
            Next
        Next
        ' Pile groups and single piles add their own geometry after the surfaces.
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).addMesh(Mesh3D, DS)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).addMesh(Mesh3D)
        Next
    End Sub

    ''' <summary>
    ''' Starts from -10000000 so that any surface or slab wins; with no surfaces and no groups, that
    ''' value is returned.
    ''' </summary>
    Public Function calculateTop()
        Dim top As Double = -10000000
        For i = 0 To StageSurfaces.Count - 1
            top = Math.Max(top, StageSurfaces(i).calculateTop)
        Next
        For i = 0 To pilegroups.Count - 1
            top = Math.Max(top, pilegroups(i).slab.zc)
        Next
        Return top
    End Function
    ''' <summary>
    ''' Requires Mesh3D from GenerateMesh. The soil is built first, and its node and element counts
    ''' become the offsets, so structural nodes and elements are numbered after the soil.
    ''' </summary>
    Public Sub ConstructModel()
        ConstructSoilModel()
        Dim nodeoffset As Integer = soilNodes.Count

        Dim soileleoffset As Integer = soilElements.Count
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).ConstructModel(Mesh3D, soilNodes, nodeoffset, soileleoffset, TolLength, DS)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).ConstructModel(Mesh3D, soilNodes, nodeoffset, soileleoffset, TolLength, DS)
        Next
        ' Activity is defined last because it needs the final soil lists.
        DefineNodeActivity()
        DefineElementActivity()

    End Sub
    ''' <summary>
    ''' Keeps the Gmsh nodes and tetrahedra that lie on or below at least one stage surface,
    ''' renumbers them compactly, and gives each kept element a material, a body force and stiffness
    ''' values.
    ''' </summary>
    Public Sub ConstructSoilModel()
        ' Maps each Gmsh node index to a soil node index; -100 marks a rejected node.
        ReDim SoilMeshBinary(Mesh3D.nodes.Count - 1)
        For i = 0 To SoilMeshBinary.Count - 1
            SoilMeshBinary(i) = -100
        Next
        Dim soilnodeid As Integer = 0


        ' A node is kept as soon as one stage surface does not have it above, meaning it is soil
        ' in at least one stage.
        For i = 0 To Mesh3D.nodes.Count - 1
            Dim notRejected As Boolean = False
            For j = 0 To StageSurfaces.Count - 1
                If StageSurfaces(j).pointaboveSurface(Mesh3D.nodes(i).x, Mesh3D.nodes(i).y, Mesh3D.nodes(i).z) = False Then
                    notRejected = True
                    Exit For
                End If
            Next
            ' determine if its free soil nodes from the various stages
            If notRejected = True Then
                ' Soil ids are 1-based and contiguous: the kth kept node gets id k.
                SoilMeshBinary(i) = soilnodeid
                soilNodes.Add(New FEnode3D(soilnodeid + 1, Mesh3D.nodes(i).x, Mesh3D.nodes(i).y, Mesh3D.nodes(i).z))
                soilNodes.Last.Ndof = 3
                soilnodeid = soilnodeid + 1
            End If
        Next
        ' Elements are tested at their centroid with the same rule as the nodes.
        For i = 0 To Mesh3D.TetraLinearElements.Count - 1
            Dim notRejected As Boolean = False
            For j = 0 To StageSurfaces.Count - 1
                If StageSurfaces(j).pointaboveSurface(Mesh3D.TetraLinearElements(i).CentroidX, Mesh3D.TetraLinearElements(i).CentroidY, Mesh3D.TetraLinearElements(i).CentroidZ) = False Then
                    notRejected = True
                    Exit For
                End If
            Next

            If notRejected = True Then
                ' The copied nodes are renumbered from 1-based Gmsh ids to soil ids. For example,
                ' Gmsh node 5 kept as the 3rd soil node has SoilMeshBinary(4) = 2 and becomes id
                ' 3.
                soilElements.Add(New FElinearTetrahedral3D(Mesh3D.TetraLinearElements(i).Node1.copyme, Mesh3D.TetraLinearElements(i).Node2.copyme, Mesh3D.TetraLinearElements(i).Node3.copyme, Mesh3D.TetraLinearElements(i).Node4.copyme))
                soilElements.Last.Node1.id = SoilMeshBinary(soilElements.Last.Node1.id - 1) + 1
                soilElements.Last.Node2.id = SoilMeshBinary(soilElements.Last.Node2.id - 1) + 1
                soilElements.Last.Node3.id = SoilMeshBinary(soilElements.Last.Node3.id - 1) + 1
                soilElements.Last.Node4.id = SoilMeshBinary(soilElements.Last.Node4.id - 1) + 1
                ' now allocate the specific properties for the soil

                Dim matId As Integer = -1

                ' Searches the stages from 0 upward and stops at the first stage where the
                ' centroid's x and z give a soil id above 0.
                For std = 0 To DS.Nstages
                    Dim TheBoring As BoringHelpers.Boring
                    TheBoring = DS.BoringAtX(soilElements.Last.CentroidX, std, MOD_3D_Project.Project3D.Sleeves)



                    matId = ModMain.soilIDAt_XYZ(std, soilElements.Last.CentroidX, soilElements.Last.CentroidZ, DS.Stages(std), TheBoring, DS, False)
                    If matId > 0 Then Exit For
                Next

                ' Properties come from the project soil list at index matId.
                Dim prop As EarthPressure.SoilLayer2 = MOD_3D_Project.Project3D.Sleeves(matId)

                soilElements.Last.MaterialId = matId
                ' Negative so the body force acts toward -z; the unit weight is scaled by ConvG.
                soilElements.Last.WeightZ = -prop.UnitWeightTotal * MOD_3D_Project.GeneralInfo.ConvG
                ' Both horizontal values use ShearStiffnessX, and the vertical one uses
                ' ShearStiffnessZ, each scaled by 3600 * 24 = 86400.
                soilElements.Last.StiffnessX = prop.ShearStiffnessX * 3600 * 24
                soilElements.Last.StiffnessY = prop.ShearStiffnessX * 3600 * 24
                soilElements.Last.StiffnessZ = prop.ShearStiffnessZ * 3600 * 24
                ' ElementId equals the list count after adding, so ids run 1..m in list order.
                soilElements.Last.ElementId = soilElements.Count

            End If
        Next

    End Sub
    ''' <summary>
    ''' Active gets indices 0..Nstages. A node is active in a stage unless it lies above that
    ''' stage's surface.
    ''' </summary>
    Public Sub DefineNodeActivity()

        For i = 0 To soilNodes.Count - 1
            ReDim soilNodes(i).Active(DS.Nstages)
        Next
        For istage = 0 To DS.Nstages
            For i = 0 To soilNodes.Count - 1
                If StageSurfaces(istage).pointaboveSurface(soilNodes(i).x, soilNodes(i).y, soilNodes(i).z) Then
                    soilNodes(i).Active(istage) = False
                Else
                    soilNodes(i).Active(istage) = True
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Uses the same rule as the nodes, tested at the element centroid, so an element can be
    ''' inactive while some of its nodes stay active.
    ''' </summary>
    Public Sub DefineElementActivity()

        For i = 0 To soilElements.Count - 1
            ReDim soilElements(i).Active(DS.Nstages)
        Next
        For istage = 0 To DS.Nstages
            For i = 0 To soilElements.Count - 1
                If StageSurfaces(istage).pointaboveSurface(soilElements(i).CentroidX, soilElements(i).CentroidY, soilElements(i).CentroidZ) Then
                    soilElements(i).Active(istage) = False
                Else
                    soilElements(i).Active(istage) = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Soil wireframe and fill are drawn only when model checking is on; pile groups and piles are
    ''' always drawn.
    ''' </summary>
    Public Sub render3DFEM()

        If DS.UseModelCheck Then
            If graphicObjects3dSoil.Count > 0 Then
                For i = 0 To graphicObjects3dSoil.Count - 1
                    graphicObjects3dSoil(i).drawWire()
                    graphicObjects3dSoil(i).drawgraphicsAuto()
                Next
            End If
        End If
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).render3DFEM()
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).rendergraphics()
        Next

    End Sub
    ''' <summary>
    ''' Draws overlay colour bars in pixel coordinates: one for the selected soil result and, when a
    ''' slab result is chosen, one for the slab.
    ''' </summary>
    Public Sub render2Dcomponents(ByRef glcontrol1 As OpenTK.GLControl)

        ' render the color bars of the selected state variables for plotting
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0, glcontrol1.Width, 0, glcontrol1.Height, -1, 1) ' use pixels as units


        ' -1 means no soil result is selected. Otherwise the bar spans that result's minimum and
        ' maximum.
        If SoilFEMresults > -1 Then
            Dim coloBAr As colorbarGraphics3d


            coloBAr = New colorbarGraphics3d(Arial14, SoilResults.getDesctiption(SoilFEMresults, CountryLookup.Project3D), SoilResults.getminValue(SoilFEMresults), SoilResults.getmaxValue(SoilFEMresults), 0.05 * glcontrol1.Width, 0.05 * glcontrol1.Width, 80, 180)
            ' Results 0, 1, 2 and 8 are reversed, matching the indices coloured with the reversed
            ' flag in updateSoilGraphics.
            If SoilFEMresults = 2 Or SoilFEMresults = 1 Or SoilFEMresults = 0 Or SoilFEMresults = 8 Then coloBAr.reversebarvalues = True
            coloBAr.renderColorbar()
            ' Text is drawn from a texture, so texturing is enabled only around it.
            GL.Enable(EnableCap.Texture2D)
            coloBAr.rendertext()
            GL.Disable(EnableCap.Texture2D)
        End If
        ' The slab bar spans the smallest minimum and largest maximum over all pile groups,
        ' starting from group 0.
        If SLabFEMresults > 0 And pilegroups.Count > 0 Then
            Dim coloBAr As colorbarGraphics3d
            Dim descripton As String = pilegroups(0).slab.PileCapResults.getDesctiption
            Dim smin As Double = pilegroups(0).slab.PileCapResults.getminValue
            Dim smax As Double = pilegroups(0).slab.PileCapResults.getmaxValue
            For ipgroup = 1 To pilegroups.Count - 1
                smin = Math.Min(smin, pilegroups(ipgroup).slab.PileCapResults.getminValue)
                smax = Math.Max(smax, pilegroups(ipgroup).slab.PileCapResults.getmaxValue)
            Next


            coloBAr = New colorbarGraphics3d(Arial14, descripton, smin, smax, 0.05 * glcontrol1.Width, 0.05 * glcontrol1.Width, 80, 180)
            If SLabFEMresults = 3 Then coloBAr.reversebarvalues = True
            coloBAr.renderColorbar()
            GL.Enable(EnableCap.Texture2D)
            coloBAr.rendertext()
            GL.Disable(EnableCap.Texture2D)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all graphics for one stage. The soil object list is cleared first so that repeated
    ''' calls do not pile up objects.
    ''' </summary>
    Public Sub updateGraphics3DFEM(ByVal Stg As Integer)
        graphicObjects3dSoil.Clear()
        Dim ShowResults As Boolean = True
        updateSoilGraphics(ShowResults, Stg)

        For i = 0 To pilegroups.Count - 1
            pilegroups(i).updateGraphics3DFEM(Stg)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).updateGraphics(True, Stg)
        Next
    End Sub
    ''' <summary>
    ''' Same as updateGraphics3DFEM, except that nodes are moved by scale times their result
    ''' displacements.
    ''' </summary>
    Public Sub updateGraphics3DFEMdeformed(ByVal Stg As Integer, ByVal scale As Double)
        graphicObjects3dSoil.Clear()
        Dim ShowResults As Boolean = True
        updateSoilGraphicsDeformed(ShowResults, Stg, scale)
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).updateGraphics3DFEMDeformed(Stg, scale)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).updateGraphicsdeformed(True, Stg, scale)
        Next

    End Sub

    ''' <summary>
    ''' Returns a factor that draws the largest absolute displacement component at 5% of the domain
    ''' size. For example, a domain of 40 and a largest displacement of 0.02 give 100; the result is
    ''' 0 when all displacements are zero.
    ''' </summary>
    Public Function getScale()
        Dim domain As Double = Math.Max(Math.Abs(boxZi - boxZi), Math.Max(Math.Abs(boxXi - boxXf), Math.Abs(boxYi - boxYf)))
        Dim Dmax As Double = 0

        Dmax = Math.Max(Dmax, Math.Max(Math.Abs(SoilResults.Dxmin), Math.Abs(SoilResults.Dxmax)))
        Dmax = Math.Max(Dmax, Math.Max(Math.Abs(SoilResults.Dymin), Math.Abs(SoilResults.Dymax)))
        Dmax = Math.Max(Dmax, Math.Max(Math.Abs(SoilResults.Dzmin), Math.Abs(SoilResults.Dzmax)))
        If Dmax = 0 Then
            Return 0
        Else
            Return 0.05 * domain / Dmax
        End If

    End Function
    ''' <summary>
    ''' Builds one indexed mesh for the soil: a vertex, colour and texture coordinate per node, four
    ''' triangles and six edges per tetrahedron, then a small box for each node in nodefreelist.
    ''' </summary>
    Public Sub updateSoilGraphics(ByRef ShowResults As Boolean, ByRef stg As Integer)
        Dim soilgraphics As New GraphicsObjectInt
        ' -1 selects plot type 0, which uses material colours; any result index selects plot type
        ' 1.
        If ModMain.SoilFEMresults = -1 Then
            soilgraphics.PlotGraphicsType = 0
        Else
            soilgraphics.PlotGraphicsType = 1
        End If

        soilgraphics.renderingStyle = 1


        ' Lookup from node id to vertex index. It is sized by the last node's id, which is the
        ' largest because ids increase with list order.
        Dim idboest(soilNodes(soilNodes.Count - 1).id) As Integer
        soilgraphics.vertices = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.Wirevertices = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.colors = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.texcoords = New Single(2 * soilNodes.Count - 1) {}
        Dim ii As Integer = 0
        Dim jj As Integer
        For i = 0 To soilNodes.Count - 1
            soilgraphics.vertices(ii) = CType(soilNodes(i).x, Single)
            soilgraphics.vertices(ii + 1) = CType(soilNodes(i).y, Single)
            soilgraphics.vertices(ii + 2) = CType(soilNodes(i).z, Single)
            soilgraphics.Wirevertices(ii) = CType(soilNodes(i).x, Single)
            soilgraphics.Wirevertices(ii + 1) = CType(soilNodes(i).y, Single)
            soilgraphics.Wirevertices(ii + 2) = CType(soilNodes(i).z, Single)
            ii += 3
            idboest(soilNodes(i).id) = i
        Next
        ii = 0
        jj = 0
        For i = 0 To soilNodes.Count - 1
            Dim coloUR As System.Drawing.Color
            Dim colRelativeValue As Double
            Dim iiSoil As Integer

            ' Result arrays are indexed by node position, so they must hold one value per soil
            ' node.
            If ModMain.SoilFEMresults = 0 Then
                coloUR = Coloring.getColor(SoilResults.sxx(i), SoilResults.sxxmin, SoilResults.sxxmax, True)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.sxx(i), SoilResults.sxxmin, SoilResults.sxxmax, True)

            ElseIf ModMain.SoilFEMresults = 1 Then
                coloUR = Coloring.getColor(SoilResults.syy(i), SoilResults.syymin, SoilResults.syymax, True)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.syy(i), SoilResults.syymin, SoilResults.syymax, True)
            ElseIf ModMain.SoilFEMresults = 2 Then
                coloUR = Coloring.getColor(SoilResults.szz(i), SoilResults.szzmin, SoilResults.szzmax, True)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.szz(i), SoilResults.szzmin, SoilResults.szzmax, True)
            ElseIf ModMain.SoilFEMresults = 3 Then
                coloUR = Coloring.getColor(SoilResults.txy(i), SoilResults.txymin, SoilResults.txymax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.txy(i), SoilResults.txymin, SoilResults.txymax, False)

            ElseIf ModMain.SoilFEMresults = 4 Then
                coloUR = Coloring.getColor(SoilResults.txz(i), SoilResults.txzmin, SoilResults.txzmax, False)

                colRelativeValue = Coloring.getColorBarPosition(SoilResults.txz(i), SoilResults.txzmin, SoilResults.txzmax, False)
            ElseIf ModMain.SoilFEMresults = 5 Then
                coloUR = Coloring.getColor(SoilResults.tyz(i), SoilResults.tyzmin, SoilResults.tyzmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.tyz(i), SoilResults.tyzmin, SoilResults.tyzmax, False)
            ElseIf ModMain.SoilFEMresults = 6 Then
                coloUR = Coloring.getColor(SoilResults.Dx(i), SoilResults.Dxmin, SoilResults.Dxmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dx(i), SoilResults.Dxmin, SoilResults.Dxmax, False)
            ElseIf ModMain.SoilFEMresults = 7 Then
                coloUR = Coloring.getColor(SoilResults.Dy(i), SoilResults.Dymin, SoilResults.Dymax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dy(i), SoilResults.Dymin, SoilResults.Dymax, False)
            ElseIf ModMain.SoilFEMresults = 8 Then
                coloUR = Coloring.getColor(SoilResults.Dz(i), SoilResults.Dzmin, SoilResults.Dzmax, True)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dz(i), SoilResults.Dzmin, SoilResults.Dzmax, True)
            Else


                ' first thing first. each boring will be different depending on the soil profile. 
                Dim TheBoring As BoringHelpers.Boring
                ' With no result selected, each node takes the colour of the soil found at its x
                ' and z for the stage; a non-positive id falls back to soil 1.
                TheBoring = DS.BoringAtX(soilNodes(i).x, stg, MOD_3D_Project.Project3D.Sleeves)
                ' based on the x coordinate of node find where it intersects with the soil medium center line and then find the soil it has crossed


                iiSoil = ModMain.soilIDAt_XYZ(stg, soilNodes(i).x, soilNodes(i).z, DS.Stages(stg), TheBoring, DS, False)
                If iiSoil > 0 Then
                    coloUR = MOD_3D_Project.Project3D.Sleeves(iiSoil).Color
                Else
                    coloUR = MOD_3D_Project.Project3D.Sleeves(1).Color

                End If
            End If

            ' found the value to get the color
            soilgraphics.colors(ii) = CType(coloUR.R / 255, Single)
            soilgraphics.colors(ii + 1) = CType(coloUR.G / 255, Single)
            soilgraphics.colors(ii + 2) = CType(coloUR.B / 255, Single)
            ' The texture coordinate is clamped to 0.01..0.99 so lookups stay inside the bar
            ' texture; for example, -0.2 becomes 0.01.
            soilgraphics.texcoords(jj) = Math.Min(Math.Max(colRelativeValue, 0.01), 0.99)
            soilgraphics.texcoords(jj + 1) = 1
            ii += 3
            jj += 2
        Next
        ' Each tetrahedron gives four triangles, with node orders 1-2-3, 1-4-2, 1-4-3 and 4-2-3.
        soilgraphics.indices = New Integer((12 * soilElements.Count) - 1) {}
        ii = 0
        For i = 0 To soilElements.Count - 1
            soilgraphics.indices(ii) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 1) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 2) = idboest(soilElements(i).Node3.id)
            soilgraphics.indices(ii + 3) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 4) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 5) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 6) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 7) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 8) = idboest(soilElements(i).Node3.id)
            soilgraphics.indices(ii + 9) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 10) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 11) = idboest(soilElements(i).Node3.id)
            ii += 12
        Next

        soilgraphics.Wirecolors = New Single(3 * soilNodes.Count - 1) {}
        ' The twelve wire indices per element are the six tetrahedron edges, written as pairs.
        soilgraphics.Wireindices = New Integer((12 * soilElements.Count) - 1) {}

        ii = 0
        For i = 0 To soilElements.Count - 1

            soilgraphics.Wireindices(ii) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 1) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 2) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 3) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 4) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 5) = idboest(soilElements(i).Node4.id)
            soilgraphics.Wireindices(ii + 6) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 7) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 8) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 9) = idboest(soilElements(i).Node4.id)
            soilgraphics.Wireindices(ii + 10) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 11) = idboest(soilElements(i).Node4.id)
            ii += 12
        Next
        graphicObjects3dSoil.Add(soilgraphics)
        ' Each free node is marked with a box one twentieth of the mesh soil length in size.
        For i = 0 To nodefreelist.Count - 1
            Dim node1 As New GraphicsObjectInt
            node1.createBox(nodefreelist(i).x, nodefreelist(i).y, nodefreelist(i).z, Mesh3D.lsoil / 20)
            graphicObjects3dSoil.Add(node1)

        Next
    End Sub

    ''' <summary>
    ''' Same as updateSoilGraphics, except that each vertex is moved by deformscale times its
    ''' displacement and every result colour lookup uses the non-reversed flag.
    ''' </summary>
    Public Sub updateSoilGraphicsDeformed(ByRef ShowResults As Boolean, ByRef stg As Integer, ByRef deformscale As Double)
        Dim soilgraphics As New GraphicsObjectInt
        If ModMain.SoilFEMresults = -1 Then
            soilgraphics.PlotGraphicsType = 0
        Else
            soilgraphics.PlotGraphicsType = 1
        End If

        soilgraphics.renderingStyle = 1
        Dim idboest(soilNodes(soilNodes.Count - 1).id) As Integer
        soilgraphics.vertices = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.Wirevertices = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.colors = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.texcoords = New Single(2 * soilNodes.Count - 1) {}
        Dim ii As Integer = 0
        Dim jj As Integer

        For i = 0 To soilNodes.Count - 1
            soilgraphics.vertices(ii) = CType(soilNodes(i).x + deformscale * SoilResults.Dx(i), Single)
            soilgraphics.vertices(ii + 1) = CType(soilNodes(i).y + deformscale * SoilResults.Dy(i), Single)
            soilgraphics.vertices(ii + 2) = CType(soilNodes(i).z + deformscale * SoilResults.Dz(i), Single)
            soilgraphics.Wirevertices(ii) = CType(soilNodes(i).x + deformscale * SoilResults.Dx(i), Single)
            soilgraphics.Wirevertices(ii + 1) = CType(soilNodes(i).y + deformscale * SoilResults.Dy(i), Single)
            soilgraphics.Wirevertices(ii + 2) = CType(soilNodes(i).z + deformscale * SoilResults.Dz(i), Single)
            ii += 3
            idboest(soilNodes(i).id) = i
        Next
        ii = 0
        jj = 0
        For i = 0 To soilNodes.Count - 1
            Dim coloUR As System.Drawing.Color
            Dim colRelativeValue As Double
            Dim iiSoil As Integer
            If ModMain.SoilFEMresults = 0 Then
                coloUR = Coloring.getColor(SoilResults.sxx(i), SoilResults.sxxmin, SoilResults.sxxmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.sxx(i), SoilResults.sxxmin, SoilResults.sxxmax, False)
            ElseIf ModMain.SoilFEMresults = 1 Then
                coloUR = Coloring.getColor(SoilResults.syy(i), SoilResults.syymin, SoilResults.syymax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.syy(i), SoilResults.syymin, SoilResults.syymax, False)
            ElseIf ModMain.SoilFEMresults = 2 Then
                coloUR = Coloring.getColor(SoilResults.szz(i), SoilResults.szzmin, SoilResults.szzmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.szz(i), SoilResults.szzmin, SoilResults.szzmax, False)
            ElseIf ModMain.SoilFEMresults = 3 Then
                coloUR = Coloring.getColor(SoilResults.txy(i), SoilResults.txymin, SoilResults.txymax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.txy(i), SoilResults.txymin, SoilResults.txymax, False)
            ElseIf ModMain.SoilFEMresults = 4 Then
                coloUR = Coloring.getColor(SoilResults.txz(i), SoilResults.txzmin, SoilResults.txzmax, False)
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.txz(i), SoilResults.txzmin, SoilResults.txzmax, False)
            ElseIf ModMain.SoilFEMresults = 5 Then
                coloUR = Coloring.getColor(SoilResults.tyz(i), SoilResults.tyzmin, SoilResults.tyzmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.tyz(i), SoilResults.tyzmin, SoilResults.tyzmax, False)
            ElseIf ModMain.SoilFEMresults = 6 Then
                coloUR = Coloring.getColor(SoilResults.Dx(i), SoilResults.Dxmin, SoilResults.Dxmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dx(i), SoilResults.Dxmin, SoilResults.Dxmax, False)
            ElseIf ModMain.SoilFEMresults = 7 Then
                coloUR = Coloring.getColor(SoilResults.Dy(i), SoilResults.Dymin, SoilResults.Dymax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dy(i), SoilResults.Dymin, SoilResults.Dymax, False)
            ElseIf ModMain.SoilFEMresults = 8 Then
                coloUR = Coloring.getColor(SoilResults.Dz(i), SoilResults.Dzmin, SoilResults.Dzmax, False)
                coloUR = Color.White
                colRelativeValue = Coloring.getColorBarPosition(SoilResults.Dz(i), SoilResults.Dzmin, SoilResults.Dzmax, False)

            Else
                ' first thing first. each boring will be different depending on the soil profile. 
                Dim TheBoring As BoringHelpers.Boring
                TheBoring = DS.BoringAtX(soilNodes(i).x, stg, MOD_3D_Project.Project3D.Sleeves)
                ' based on the x coordinate of node find where it intersects with the soil medium center line and then find the soil it has crossed

                iiSoil = ModMain.soilIDAt_XYZ(stg, soilNodes(i).x, soilNodes(i).z, DS.Stages(stg), TheBoring, DS, False)
                If iiSoil > 0 Then
                    coloUR = MOD_3D_Project.Project3D.Sleeves(iiSoil).Color
                Else
                    coloUR = MOD_3D_Project.Project3D.Sleeves(1).Color

                End If
            End If

            ' found the value to get the color
            soilgraphics.colors(ii) = CType(coloUR.R / 255, Single)
            soilgraphics.colors(ii + 1) = CType(coloUR.G / 255, Single)
            soilgraphics.colors(ii + 2) = CType(coloUR.B / 255, Single)
            soilgraphics.texcoords(jj) = Math.Min(Math.Max(colRelativeValue, 0.01), 0.99)
            soilgraphics.texcoords(jj + 1) = 1
            ii += 3
            jj += 2
        Next
        soilgraphics.indices = New Integer((12 * soilElements.Count) - 1) {}
        ii = 0
        For i = 0 To soilElements.Count - 1
            soilgraphics.indices(ii) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 1) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 2) = idboest(soilElements(i).Node3.id)
            soilgraphics.indices(ii + 3) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 4) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 5) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 6) = idboest(soilElements(i).Node1.id)
            soilgraphics.indices(ii + 7) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 8) = idboest(soilElements(i).Node3.id)
            soilgraphics.indices(ii + 9) = idboest(soilElements(i).Node4.id)
            soilgraphics.indices(ii + 10) = idboest(soilElements(i).Node2.id)
            soilgraphics.indices(ii + 11) = idboest(soilElements(i).Node3.id)
            ii += 12
        Next
        soilgraphics.Wirecolors = New Single(3 * soilNodes.Count - 1) {}
        soilgraphics.Wireindices = New Integer((12 * soilElements.Count) - 1) {}
        ii = 0
        For i = 0 To soilElements.Count - 1
            soilgraphics.Wireindices(ii) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 1) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 2) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 3) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 4) = idboest(soilElements(i).Node1.id)
            soilgraphics.Wireindices(ii + 5) = idboest(soilElements(i).Node4.id)
            soilgraphics.Wireindices(ii + 6) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 7) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 8) = idboest(soilElements(i).Node2.id)
            soilgraphics.Wireindices(ii + 9) = idboest(soilElements(i).Node4.id)
            soilgraphics.Wireindices(ii + 10) = idboest(soilElements(i).Node3.id)
            soilgraphics.Wireindices(ii + 11) = idboest(soilElements(i).Node4.id)
            ii += 12
        Next
        graphicObjects3dSoil.Add(soilgraphics)
        For i = 0 To nodefreelist.Count - 1
            Dim node1 As New GraphicsObjectInt
            node1.createBox(nodefreelist(i).x, nodefreelist(i).y, nodefreelist(i).z, Mesh3D.lsoil / 20)
            graphicObjects3dSoil.Add(node1)

        Next
    End Sub

    ''' <summary>
    ''' Filled by ConstructSoilModel and only read while renumbering element nodes.
    ''' </summary>
    Private SoilMeshBinary() As Integer
    ''' <summary>
    ''' Nodes drawn as boxes in the soil graphics.
    ''' </summary>
    Public nodefreelist As New List(Of FEnode3D)

    Private graphicObjects3dSoil As New List(Of GraphicsObjectInt)
    ''' <summary>
    ''' Holds per-node displacements and node stresses with their ranges.
    ''' importOutputSoilMediumOPENSEES fills it; the graphics builders and getScale read it.
    ''' </summary>
    Private SoilResults As New soilMediumResults3D
    ''' <summary>
    ''' Writes the whole Tcl script to tclSaveDir &amp; tclfileName &amp; ".tcl" through file number
    ''' 1, which every record writer prints to.
    ''' </summary>
    Public Sub RecordModelOPENSEES(ByVal tclSaveDir As String, ByVal tclfileName As String)

        Dim linearprobfilename As String = tclSaveDir & tclfileName & ".tcl"
        Try
            ' Closes file 1 in case a previous run left it open; any error from doing so is
            ' ignored.
            FileClose(1)
        Catch ex As Exception
        End Try

        FileOpen(1, linearprobfilename, OpenMode.Output)
        PrintLine(1, "model BasicBuilder -ndm 3 -ndf 3")        'dims, max-no.dof.per.node
        PrintLine(1, "uniaxialMaterial Elastic 10000001 0.0001")
        recordMaterialsOPENSEES()
        recordStagesOPENSEES(tclSaveDir, tclfileName)
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Each time history is written with tag i + 1.
    ''' </summary>
    Public Sub recordTimehistoriesOPENSEES(ByRef tclsavedir As String)
        For i = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
            TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).recordOpensees(i + 1, tclsavedir)
        Next
    End Sub
    ''' <summary>
    ''' Writes one nD material per project soil, starting at index 1. The tag is the soil index, so
    ''' an element's material id points straight at it.
    ''' </summary>
    Public Sub recordMaterialsOPENSEES()
        PrintLine(1, "")
        PrintLine(1, "#ND materials")

        Dim iend As Integer = MOD_3D_Project.Project3D.Sleeves.Count

        ' lading those spesific sections
        For istd = 1 To iend - 1
            If MOD_3D_Project.Project3D.Sleeves(istd).Model = 0 Then ' Drucker Prager
                Dim alpha As Double = 1.0
                Dim E As Double = MOD_3D_Project.Project3D.Sleeves(istd).ElasticModulus
                Dim v As Double = MOD_3D_Project.Project3D.Sleeves(istd).PoissonRatio
                ' Bulk and shear moduli from E and v: for example, E = 30000 and v = 0.3 give K =
                ' 25000 and G of about 11538.
                Dim K As Double = E / 3 / (1 - 2 * v)
                Dim G As Double = E / 2 / (1 + v)
                Dim c As Double = MOD_3D_Project.Project3D.Sleeves(istd).Cohesion
                ' Converts degrees to radians.
                Dim FR As Double = (MOD_3D_Project.Project3D.Sleeves(istd).FrictionAngle) / 360 * 2 * Math.PI
                ' The second angle is the larger of min(10, friction angle) and the peak angle
                ' minus the constant-volume angle. For example, 30, 36 and 32 give max(10, 4) = 10
                ' degrees.
                Dim FR_pre_Failure As Double = Math.Max(Math.Min(10, MOD_3D_Project.Project3D.Sleeves(istd).FrictionAngle), MOD_3D_Project.Project3D.Sleeves(istd).FRpeak - MOD_3D_Project.Project3D.Sleeves(istd).ConstantVolumeFrictionAngle) / 360 * 2 * Math.PI
                Dim DP1 As Double
                Dim DP2 As Double
                Dim DP3 As Double
                ' Frictionless soil uses twice the cohesion and zero for both pressure terms.
                If FR = 0 Then
                    DP1 = c * 2.0
                    DP2 = 0.0
                    DP3 = 0.0
                Else
                    ' With alpha = 1, c = 10 and 30 degrees: DP1 = 60 × 0.866 / 1.414 / 2.5 ≈
                    ' 14.7, and DP2 = 1.414 / 1.732 / 2.5 ≈ 0.327.
                    DP1 = 6.0 * c * Math.Cos(FR) / Math.Sqrt(2) / (3.0 - alpha * Math.Sin(FR))
                    DP2 = 2.0 * Math.Sqrt(2) * Math.Sin(FR) / Math.Sqrt(3.0) / (3.0 - alpha * Math.Sin(FR))
                    DP3 = 2.0 * Math.Sqrt(2) * Math.Sin(FR_pre_Failure) / Math.Sqrt(3.0) / (3.0 - alpha * Math.Sin(FR_pre_Failure))
                End If
                PrintLine(1, "nDMaterial DruckerPrager " & istd & " " & K & " " & G & " " & DP1 & " " & DP2 & " " & DP3 & " 0 0 0 0 0 0 0")
            ElseIf MOD_3D_Project.Project3D.Sleeves(istd).Model = 1 Or MOD_3D_Project.Project3D.Sleeves(istd).Model = 2 Then 'HSS
                ' These multiyield models receive twice the stored modulus.
                Dim E As Double = MOD_3D_Project.Project3D.Sleeves(istd).ElasticModulus * 2.0
                Dim v As Double = MOD_3D_Project.Project3D.Sleeves(istd).PoissonRatio
                Dim KK As Double = E / 3 / (1 - 2 * v)
                Dim G As Double = E / 2 / (1 + v)
                Dim c As Double = MOD_3D_Project.Project3D.Sleeves(istd).Cohesion
                Dim FR As Double = (MOD_3D_Project.Project3D.Sleeves(istd).FrictionAngle) / 360 * 2 * Math.PI
                Dim Pref As Double = MOD_3D_Project.Project3D.Sleeves(istd).Pref
                Dim m As Double = MOD_3D_Project.Project3D.Sleeves(istd).ModulusExponent
                ' Zero friction uses the pressure-independent model with cohesion as the strength.
                ' Undrained soil of type 1 uses its undrained shear strength. All other soils use
                ' the pressure-dependent model with fixed trailing parameters.
                If FR = 0 Then
                    PrintLine(1, "nDMaterial PressureIndependMultiYield " & istd & " " & 3 & " 0 " & " " & G & " " & KK & " " & c & " " & 0.1 & " ")
                Else
                    If MOD_3D_Project.Project3D.Sleeves(istd).SoilType = 1 And MOD_3D_Project.Project3D.Sleeves(istd).IsUndrained = True Then
                        PrintLine(1, "nDMaterial PressureIndependMultiYield " & istd & " " & 3 & " 0 " & " " & G & " " & KK & " " & MOD_3D_Project.Project3D.Sleeves(istd).UndrainedShearStrength & " " & 0.1 & " ")
                    Else ' For  sandy material: input parameters (1)-(11)
                        Dim peakShearStrain As Double = 0.07
                        Dim refPress As Double = 0.4
                        Dim pressDependCoe As Double = 2.0

                        ' The friction angle is written in degrees here; the radian value FR is
                        ' only used for the zero test.
                        PrintLine(1, "nDMaterial PressureDependMultiYield " & istd & " " & 3 & " 0 " & " " & G & " " & KK & " " & MOD_3D_Project.Project3D.Sleeves(istd).FrictionAngle & " " & 0.1 & " " & Pref & " " & m & "  27 " & peakShearStrain & " " & refPress & " " & pressDependCoe & " 0 0 0 20 0.6 0.9 0.02 0.7 101 " & c)
                    End If

                End If
            ElseIf MOD_3D_Project.Project3D.Sleeves(istd).Model = 3 Then ' elastic isotropic
                ' Elastic soils pass E, v and a zero density.
                PrintLine(1, "nDMaterial ElasticIsotropic " & istd & " " & MOD_3D_Project.Project3D.Sleeves(istd).ElasticModulus & " " & MOD_3D_Project.Project3D.Sleeves(istd).PoissonRatio & " " & 0)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Stage 0 writes every active node. Later stages write only nodes that become active and
    ''' remove those that become inactive, so a node active in stage 1 but not in stage 2 is removed
    ''' at stage 2, while unchanged nodes emit nothing.
    ''' </summary>
    Public Sub recordsoilNodesOPENSEES(ByRef stg As Integer)
        PrintLine(1, "")
        PrintLine(1, "####### soil Nodes #######")

        For i = 0 To soilNodes.Count - 1
            If soilNodes(i).Active(stg) = True And stg = 0 Then
                soilNodes(i).recordOpensees()
            ElseIf stg > 0 Then
                If soilNodes(i).Active(stg) = True And soilNodes(i).Active(stg - 1) = False Then
                    soilNodes(i).recordOpensees()
                ElseIf soilNodes(i).Active(stg) = False And soilNodes(i).Active(stg - 1) = True Then

                    soilNodes(i).deleteOpensees()
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Applies the same incremental rule as the nodes to the soil elements.
    ''' </summary>
    Public Sub recordsoilElementsOPENSEES(ByRef stg As Integer)
        PrintLine(1, "")
        PrintLine(1, "#Soil elements")
        For i = 0 To soilElements.Count - 1
            If soilElements(i).Active(stg) = True And stg = 0 Then
                soilElements(i).recordOpensees()
            ElseIf stg > 0 Then
                If soilElements(i).Active(stg) = True And soilElements(i).Active(stg - 1) = False Then
                    soilElements(i).recordOpensees()
                ElseIf stg > 0 And soilElements(i).Active(stg) = False And soilElements(i).Active(stg - 1) = True Then

                    soilElements(i).deleteOpensees()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The base is fixed in all three translations. The x faces fix only x and the y faces only y,
    ''' so the side faces can still move vertically.
    ''' </summary>
    Public Sub recordConstraintsOPENSEES()
        PrintLine(1, "")
        PrintLine(1, "## Soil medium boundaries##")
        PrintLine(1, "fixZ " & boxZi & " 1 1 1 0 0 0")
        PrintLine(1, "fixX " & boxXi & " 1 0 0 0 0 0")
        PrintLine(1, "fixX " & boxXf & " 1 0 0 0 0 0")
        PrintLine(1, "fixY " & boxYi & " 0 1 0 0 0 0")
        PrintLine(1, "fixY " & boxYf & " 0 1 0 0 0 0")
    End Sub

    ''' <summary>
    ''' Writes the full stage sequence: greenfield gravity, the structures, stage 0 loads and static
    ''' analysis, and an optional pushover or dynamic analysis. Then, for each later stage, it
    ''' writes the soil changes, constraints, loads and analyses, with result files after every
    ''' analysis.
    ''' </summary>
    Public Sub recordStagesOPENSEES(ByRef tclSaveDir As String, ByRef tclfileName As String)

        ' Please note each stage should be started as a new model if loading condition changed!!
        Dim linearprobfilename As String = tclSaveDir & tclfileName & ".tcl"
        'make it start from stage zero and generate all solutions with the green field conditions

        Dim LateralAssum As LateralPileAnalysisAssumptions = DS.Stages(0).GeneralInfo.LateralAssume


        ' 1. Green Field conditions
        recordGreenFieldConditionsOpenseeS(linearprobfilename)
        ' Greenfield displacements go to dispSoilFEMGF.txt, which the importer subtracts from
        ' every later stage.
        recordResultsSoilmediumOPENSEES(tclSaveDir, "GF")

        ' now define the node and element ids to start from and increment
        PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")        'dims, max-no.dof.per.node

        ' The total node count of soil, slabs, piles and helices is passed to the structure
        ' element writers as nodeCi.
        Dim nodeCi As Integer = CType(getnumNodesOPENSEES(), Integer)
        Dim elementoffeset As Integer = 1

        ' record the pile structures
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).recordNodesOPENSEES()
            pilegroups(i).recordElementsOPENSEES(nodeCi, elementoffeset)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).recordNodesOpensees()
            Piles(i).recordElementsOpensees(nodeCi, elementoffeset)
        Next

        ' record the load patterns of the static case
        recordLoadPatternsOPENSEES(0)
        'record Static analysis
        OpenSeesOperator.recordStaticANalysisFullFEM(LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, 1)
        'record soil displacements and stresses as output
        recordResultsSoilmediumOPENSEES(tclSaveDir, 0)

        ' pilegroup after analysis
        recordPilegroupResultsOPENSEES(tclSaveDir, 0)

        ' pile after analysis
        recordPileResultsOPENSEES(tclSaveDir, 0)
        'if is pushover 
        If LateralAssum.AnalysisType = enumAnalysisTypeFEM3D.PushOver Then

            ' Pushover runs on top of the stage's static loads. Its results are written under the
            ' same stage id, so they overwrite the static result files.
            recordPushoverAnalysisOpensees(tclSaveDir, 0, LateralAssum)

            ' record the respond of the soil medium
            recordResultsSoilmediumOPENSEES(tclSaveDir, 0)
            ' pilegroup after analysis
            recordPilegroupResultsOPENSEES(tclSaveDir, 0)
            ' record the respond of the pile member
            recordPileResultsOPENSEES(tclSaveDir, 0)
        ElseIf LateralAssum.AnalysisType = enumAnalysisTypeFEM3D.Dynamic Then
            ' Dynamic analysis writes the time histories, the excitation patterns and the
            ' transient steps with per-step result files. The excitation patterns are then removed
            ' so the next stage starts without them.
            recordTimehistoriesOPENSEES(tclSaveDir)
            recordLoadPatternsDynamicOPENSEES(0)
            recordDynamicANalysisOPENSEES(tclSaveDir, 0, LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, LateralAssum.DYN_dt, LateralAssum.DYN_N)
            ' delete all dynamic loading of this stage 
            deleteLoadPatternsDynamicOPENSEES(0)
        End If
        '# delete all loading of this stage 
        deleteLoadPatternsOPENSEES(0)
        ' record every stage (this is not incremental loading)
        For istg = 1 To DS.Nstages
            ' Each stage reads its own analysis assumptions.
            LateralAssum = DS.Stages(istg).GeneralInfo.LateralAssume
            ' Soil changes are written before the constraints, so nodes added in this stage on the
            ' box faces are also constrained.
            recordsoilNodesOPENSEES(istg)
            recordsoilElementsOPENSEES(istg)
            recordConstraintsOPENSEES()
            ' Stage loads use pattern tag stage + 2 and are removed after the stage, so one
            ' stage's loads never add to the next stage's.
            recordLoadPatternsOPENSEES(istg)

            ' A static analysis follows every stage's load pattern, using that stage's tolerance
            ' settings.
            OpenSeesOperator.recordStaticANalysisFullFEM(LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, 1)

            ' results after analysis
            recordResultsSoilmediumOPENSEES(tclSaveDir, istg)
            ' record the respond of the pilegroup
            recordPilegroupResultsOPENSEES(tclSaveDir, istg)
            ' record the respond of the pile member
            recordPileResultsOPENSEES(tclSaveDir, istg)

            If LateralAssum.AnalysisType = enumAnalysisTypeFEM3D.PushOver Then

                recordPushoverAnalysisOpensees(tclSaveDir, istg, LateralAssum)

                ' record the respond of the soil medium
                recordResultsSoilmediumOPENSEES(tclSaveDir, istg)
                ' record the respond of the pilegroup
                recordPilegroupResultsOPENSEES(tclSaveDir, istg)
                ' record the respond of the pile member
                recordPileResultsOPENSEES(tclSaveDir, istg)
            ElseIf LateralAssum.AnalysisType = enumAnalysisTypeFEM3D.Dynamic Then
                recordTimehistoriesOPENSEES(tclSaveDir)
                recordLoadPatternsDynamicOPENSEES(istg)
                recordDynamicANalysisOPENSEES(tclSaveDir, istg, LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, LateralAssum.DYN_dt, LateralAssum.DYN_N)
                ' delete all dynamic loading of this stage 
                deleteLoadPatternsDynamicOPENSEES(istg)
            End If
            'delete the load pattern
            deleteLoadPatternsOPENSEES(istg)
        Next

    End Sub

    ''' <summary>
    ''' Builds the stage 0 soil and applies self-weight as pattern 1. It analyses with the
    ''' multiyield soils in their elastic stage, then switches them to plastic and analyses again.
    ''' </summary>
    Public Sub recordGreenFieldConditionsOpenseeS(ByRef tclSaveDir As String)
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "## Greenfield conditions Analysis##")
        '1. soil medium nodes
        recordsoilNodesOPENSEES(0)
        '2. soil medium elements
        recordsoilElementsOPENSEES(0)
        recordConstraintsOPENSEES()

        ' activate the plasticity conditions
        Dim iend As Integer = MOD_3D_Project.Project3D.Sleeves.Count

        For istd = 1 To iend - 1
            If MOD_3D_Project.Project3D.Sleeves(istd).Model = 1 Or MOD_3D_Project.Project3D.Sleeves(istd).Model = 2 Then 'HSS
                ' updateMaterialStage 0 keeps model 1 and 2 soils elastic for the gravity step.
                PrintLine(1, "updateMaterialStage -material " & istd & " -stage 0")
            End If
        Next
        ' 4 - record the soil medium weight
        PrintLine(1, "pattern	Plain 1 Linear {")

        For i = 0 To soilElements.Count - 1
            ' Only elements active in stage 0 carry weight.
            If soilElements(i).Active(0) = True Then soilElements(i).recordBodyloadOpensees()
        Next
        PrintLine(1, "}")
        ' Both greenfield analyses use the stage 0 tolerance settings.
        Dim LateralAssum As LateralPileAnalysisAssumptions = DS.Stages(0).GeneralInfo.LateralAssume
        OpenSeesOperator.recordStaticANalysisFullFEM(LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, 1)

        ' Manage the HSS stresses
        For istd = 1 To iend - 1
            If MOD_3D_Project.Project3D.Sleeves(istd).Model = 1 Or MOD_3D_Project.Project3D.Sleeves(istd).Model = 2 Then 'HSS
                ' Switches the same soils to plastic behaviour; the second analysis settles the
                ' stresses under it.
                PrintLine(1, "updateMaterialStage -material " & istd & " -stage 1")
            End If
        Next
        OpenSeesOperator.recordStaticANalysisFullFEM(LateralAssum.UseCustomTolerance, LateralAssum.CustomTolerancePercent, 1)

    End Sub
    ''' <summary>
    ''' stgid is used as text, so a caller passing 0 produces the file suffix 0.
    ''' </summary>
    Public Sub recordPilegroupResultsOPENSEES(ByRef tclsavedir As String, ByRef stgid As String)
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).recordResultsOPENSEES(i, tclsavedir, stgid)
        Next
    End Sub
    Public Sub recordPileResultsOPENSEES(ByRef tclsavedir As String, ByRef stgid As String)
        For i = 0 To Piles.Count - 1
            Piles(i).recordResultsOPENSEES(i, -1, tclsavedir, stgid)
        Next
    End Sub
    ''' <summary>
    ''' Writes Tcl loops that dump nodeDisp for every id from the first to the last soil node, and
    ''' the stresses of every soil element id. Both loops rely on the ids being contiguous.
    ''' </summary>
    Public Sub recordResultsSoilmediumOPENSEES(ByRef tclsaveDir As String, ByRef stgId As String)
        ' adding displacement recorder 

        PrintLine(1, "set Disp  [ open " & Chr(34) & tclsaveDir.Replace("\", "/") & "dispSoilFEM" & stgId & ".txt" & Chr(34) & " w+]")
        PrintLine(1, "for {set i " & soilNodes(0).id & "} {$i < " & soilNodes.Last.id + 1 & "} {incr i} {")
        PrintLine(1, "puts $Disp [nodeDisp $i]")
        PrintLine(1, "}")
        PrintLine(1, "close $Disp")
        ' adding stresses recorder
        PrintLine(1, "set stress  [ open " & Chr(34) & tclsaveDir.Replace("\", "/") & "stressSoilFEM" & stgId & ".txt" & Chr(34) & " w+]")
        ' The bound is last id + 1 because the Tcl loop stops before it.
        PrintLine(1, "for {set i " & soilElements(0).ElementId & "} {$i < " & soilElements.Last.ElementId + 1 & "} {incr i} {")

        PrintLine(1, "puts $stress [eleResponse $i  stresses]")
        PrintLine(1, "}")
        PrintLine(1, "close $stress")

    End Sub

    ''' <summary>
    ''' Runs the written script through OpenSeesOperator.
    ''' </summary>
    Public Sub runAnalysisOPENSEES(ByVal tclSaveDir As String, ByVal tclfileName As String)
        Dim ExitCode As Integer
        OpenSeesOperator.RunTclFEM(tclSaveDir, tclfileName, ExitCode)
    End Sub
    ''' <summary>
    ''' Writes a transient Newmark analysis with Nsteps = int(dt × N / dt) steps and a retry chain
    ''' for each step; every step writes its own result files.
    ''' </summary>
    Public Sub recordDynamicANalysisOPENSEES(ByRef tclsavedir As String, ByRef stg As Integer, ByRef UseCustomTol As Boolean, ByRef CustomTol As Double, ByVal dt As Double, ByVal dtnumber As Integer)

        Dim SstCustomTol As String
        'if the solution does not work with the normal tolerance update test tolerance else keep trying again with linesearch
        If UseCustomTol Then
            ' Converts the percent tolerance to a fraction with invariant culture, so 5 becomes
            ' 0.05 with a dot separator.
            SstCustomTol = (CustomTol / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            PrintLine(1, "test NormUnbalance  " & SstCustomTol & " 1 1;")
        Else
            PrintLine(1, "test NormUnbalance 2.e-2 1 1;")

        End If
        PrintLine(1, "set DtAnalysis	 " & dt & ";")
        PrintLine(1, "set TmaxAnalysis [expr " & dtnumber * dt & " ]")
        PrintLine(1, " ")
        PrintLine(1, " ")
        PrintLine(1, "set Tol 1.e-3; ")
        PrintLine(1, "set maxNumIter 100;  ")
        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system UmfPack")
        PrintLine(1, "algorithm KrylovNewton -iterate ""initial"" -increment ""initial""  -maxDim 100")
        ' Newmark with gamma 0.5 and beta 0.25, the average-acceleration scheme.
        PrintLine(1, "integrator Newmark 0.5 0.25 ")
        PrintLine(1, "analysis Transient")
        PrintLine(1, " set Nsteps [expr int($TmaxAnalysis/$DtAnalysis)];")
        PrintLine(1, "for {set tid 0} {$tid < $Nsteps} {incr tid} {")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis];")
        PrintLine(1, "puts $tid")
        ' On failure the step is retried with a looser tolerance and 10 iterations, then with
        ' NewtonLineSearch; the loop stops if the step still fails.
        PrintLine(1, "if {$ok != 0} {      ;")
        PrintLine(1, "set Tol 2.e-2; ")
        PrintLine(1, "set maxNumIter 10;")
        PrintLine(1, "test  NormUnbalance $Tol $maxNumIter  0")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "if {$ok != 0}  {")
        PrintLine(1, "algorithm NewtonLineSearch .8")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "}")
        PrintLine(1, "#if {$ok != 0} {")
        PrintLine(1, "#algorithm Newton -initial")
        PrintLine(1, "#Set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "#}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, " break")
        PrintLine(1, "}")
        PrintLine(1, "}; ")
        ' Tcl expands $tid in the suffix, so each step writes files such as
        ' dispSoilFEMstg2dyn5.txt.
        recordResultsSoilmediumOPENSEES(tclsavedir, "stg" & stg & "dyn$tid")
        recordPilegroupResultsOPENSEES(tclsavedir, "stg" & stg & "dyn$tid")
        recordPileResultsOPENSEES(tclsavedir, "stg" & stg & "dyn$tid")
        PrintLine(1, "}")
        ' record exit code for analysis
        PrintLine(1, "set ExitCode  [ open " & Chr(34) & "ExitCode.txt" & Chr(34) & " w+]")
        PrintLine(1, "puts $ExitCode  $ok")
        PrintLine(1, "close $ExitCode")
        PrintLine(1, "loadConst -time 0.0")        '# maintain constant gravity loads and reset time to zero

    End Sub
    ''' <summary>
    ''' Picks the control node, writes the displacement history to disphist.out scaled by ConvDX
    ''' with one target per line, then writes the displacement-controlled loop.
    ''' </summary>
    Friend Sub recordPushoverAnalysisOpensees(ByRef tclsaveDir As String, ByRef stg As String, ByRef lateralinfo As LateralPileAnalysisAssumptions)
        ' NOTE: DIR accourdingly to pushover direcition 0= X, 1=Y, 2=Z,3 =XX,4=YY,5=ZZ

        'First thing first determine the control node for the push over analysis. For pilegroups this is the node 1 of the slab. For piles in the ground this is the node 1 of the pile
        Dim ControlNodeid As Integer
        ' The control node is the first slab node of the first group, or failing that, the first
        ' node of the first single pile.
        If pilegroups.Count > 0 Then
            ControlNodeid = pilegroups(0).slab.getNode(0, 0)
        ElseIf Piles.Count > 0 Then
            ControlNodeid = Piles(0).pilenodes(0).id
        End If

        ' Records the control node's displacement in the pushover DOF, converted to 1-based
        ' numbering.
        PrintLine(1, "recorder Node -file " & tclsaveDir.Replace("\", "/") & "PushoverOut.out -time -node " & ControlNodeid & " -dof " & lateralinfo.PushoverDOF + 1 & " disp ")
        FileOpen(2, tclsaveDir & "disphist.out", OpenMode.Output)
        For i = 1 To lateralinfo.DX.GetUpperBound(0) + 1
            PrintLine(2, lateralinfo.DX(i - 1) * MOD_3D_Project.GeneralInfo.ConvDX)
        Next
        FileClose(2)
        ' The step count passed is the number of targets in DX.
        recordPushoverANalysisOpesnees(ControlNodeid, lateralinfo.PushoverDOF + 1, lateralinfo.DX.GetUpperBound(0) + 1, lateralinfo.PushoverDOF, lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent, tclsaveDir)

    End Sub
    ''' <summary>
    ''' Writes Tcl that reads the displacement targets, applies a unit reference load at the control
    ''' node in direction dir as pattern 200000, and steps the control DOF to each target in turn.
    ''' </summary>
    Public Sub recordPushoverANalysisOpesnees(ByVal ControlNodeid As Object, ByVal ControlDOf As Object, ByVal numofSteps As Object, ByVal dir As Object, ByVal SetTol As Object, ByVal Tol As Object, ByRef tclsavedir As Object)

        ' record the ID of the node where the information about disp should be pulled 
        PrintLine(1, "set IDctrlNode " & ControlNodeid)
        PrintLine(1, "set IDctrlDOF " & ControlDOf)
        ' record the Dstep data
        PrintLine(1, "set filename " & Chr(34) & tclsavedir.Replace("\", "/") & "DispHist.out" & Chr(34))
        PrintLine(1, "set dispID [open $filename r];")
        PrintLine(1, "set disp_hist [read $dispID]")
        PrintLine(1, "close $dispID")
        PrintLine(1, "set lengthDisp [llength $disp_hist]")
        PrintLine(1, "")

        ' record the load applying

        PrintLine(1, "pattern Plain 200000 Linear {; ")
        ' dir values 0 to 5 select one of the six node DOFs for the unit load; any other value
        ' writes an empty pattern.
        If dir = 0 Then
            PrintLine(1, "load $IDctrlNode 1 0.0 0.0 0 0 0")
        ElseIf dir = 1 Then
            PrintLine(1, "load $IDctrlNode 0 1 0.0 0 0 0")
        ElseIf dir = 2 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 1 0 0 0")
        ElseIf dir = 3 Then
            PrintLine(1, "load $IDctrlNode 0 0 0 1 0 0")
        ElseIf dir = 4 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 0 0 1 0")
        ElseIf dir = 5 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 0 0 0 1")
        End If
        PrintLine(1, "}")

        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "set zeroD 0")
        PrintLine(1, "set D0 0.0")
        PrintLine(1, "set fid 1")
        PrintLine(1, "foreach Dstep $disp_hist {")

        PrintLine(1, "set D1 $Dstep")
        ' Each increment is the difference from the previous target, so targets 0.01 and 0.03 give
        ' increments of 0.01 and then 0.02.
        PrintLine(1, "set Dincr [expr $D1 - $D0]")
        PrintLine(1, "integrator DisplacementControl $IDctrlNode $IDctrlDOF $Dincr")
        PrintLine(1, "set Tol 1.e-10;                        ")
        PrintLine(1, "set maxNumIter 6;              ")
        PrintLine(1, "set TestType EnergyIncr ;	")

        PrintLine(1, "set algorithmType NewtonLineSearch")
        PrintLine(1, "analysis Static")
        PrintLine(1, "# ----------------------------------------------first analyze command------------------------")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "# ----------------------------------------------if convergence failure-------------------------")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "# if analysis fails, we try some other stuff")


        ' A step that fails makes the script return -1.
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "return -1")
        PrintLine(1, "}; # end if")
        PrintLine(1, "}; # end if")
        PrintLine(1, "set D0 $D1; # move to next step")

        ' After each step, the element forces of the first single pile go to stressPile1.txt,
        ' stressPile2.txt and so on through $fid.
        If Piles.Count > 0 Then
            PrintLine(1, "set stressPile  [ open " & Chr(34) & "stressPile" & "$fid" & ".txt" & Chr(34) & " w+]")
            PrintLine(1, "for {set i " & Piles(0).pileElements(0).eleid & "} {$i < " & Piles(0).pileElements.Last.eleid + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPile")
        End If
        PrintLine(1, "set fid [expr {$fid+1}];")
        PrintLine(1, "}; # end Dstep")
        PrintLine(1, "")
        ' The reference pattern is removed so that later stages start without it.
        PrintLine(1, "remove loadPattern 200000")


    End Sub
    ''' <summary>
    ''' Waits for the pushover output and the first pile-stress file, then reads them through
    ''' getPushoverFY into PY. It then deletes stressPile1 to stressPileN, with N = PY.Length, and
    ''' the pushover output, so PY must have one entry per written stress file.
    ''' </summary>
    Friend Sub GetResultspushover3DfemSingle(ByVal tclsavedir As String, ByRef PY() As LateralPilePushOverResult, ByRef pushdir As Integer)
        DefaultLog.WriteMSG("j.1 Read Pushover results: " & tclsavedir & "PushOver.out")

        ModMain.WaitFileToOpen(tclsavedir & "PushOverOut.out", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsavedir & "PushOverOut.out", 0.1, 1.5)

        DefaultLog.WriteMSG("j.1 Read pile stresses: " & tclsavedir & "stressPile.txt")
        ModMain.WaitFileToOpen(tclsavedir & "stressPile" & 1 & ".txt", 0.1, 2.5)
        ModMain.WaitIfFileExists(tclsavedir & "stressPile" & 1 & ".txt", 0.1, 2.5)


        OpenSeesOperator.getPushoverFY(tclsavedir, PY, pushdir)
        For ii = 1 To PY.Length
            My.Computer.FileSystem.DeleteFile(tclsavedir & "stressPile" & ii & ".txt")
        Next
        My.Computer.FileSystem.DeleteFile(tclsavedir & "PushoverOut.out")

    End Sub
    ''' <summary>
    ''' Imports the soil first, then the groups by index, then the piles, matching the file names
    ''' written for the same stage id.
    ''' </summary>
    Public Sub importOutputOPENSEES(ByRef tclsaveDir As String, ByRef stg As String)
        importOutputSoilMediumOPENSEES(tclsaveDir, stg)
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).importOutputOPENSEES(i, tclsaveDir, stg)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).importResultsOPENSEES(i, -1, tclsaveDir, stg)
        Next

    End Sub

    ''' <summary>
    ''' Reads the stage's soil displacements, subtracts the greenfield ones line by line and scales
    ''' by ConvLD. It then reads six stress components per element and converts them to node values.
    ''' </summary>
    Public Sub importOutputSoilMediumOPENSEES(ByRef tclsaveDir As String, ByRef stgID As String)

        ''get displacements
        SoilResults.Dx.Clear()
        SoilResults.Dy.Clear()
        SoilResults.Dz.Clear()
        Dim filename As String = tclsaveDir & "dispSoilFEM" & stgID & ".txt"
        ModMain.WaitFileToOpen(tclsaveDir & "dispSoilFEM" & stgID & ".txt", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsaveDir & "dispSoilFEM" & stgID & ".txt", 0.1, 1.5)
        Dim file As New IO.StreamReader(filename)
        Dim line() As String
        Dim ii As Integer = 0
        Do Until file.EndOfStream
            line = file.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
            ' Line k of the file belongs to node id k and is stored at list index k - 1.
            SoilResults.Dx.Add(CDbl(line(0)) * MOD_3D_Project.GeneralInfo.ConvLD)
            SoilResults.Dy.Add(CDbl(line(1)) * MOD_3D_Project.GeneralInfo.ConvLD)
            SoilResults.Dz.Add(CDbl(line(2)) * MOD_3D_Project.GeneralInfo.ConvLD)

            ii += 1
        Loop
        file.Dispose()
        ModMain.WaitFileToOpen(tclsaveDir & "dispSoilFEMGF.txt", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsaveDir & "dispSoilFEMGF.txt", 0.1, 1.5)
        filename = tclsaveDir & "dispSoilFEMGF.txt"
        file = New IO.StreamReader(filename)
        ii = 0
        Do Until file.EndOfStream
            line = file.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
            ' Makes displacements relative to greenfield: a stage value of -0.012 and a greenfield
            ' value of -0.010 give -0.002. The greenfield file must list the same nodes in the
            ' same order.
            SoilResults.Dx(ii) -= CDbl(line(0)) * MOD_3D_Project.GeneralInfo.ConvLD
            SoilResults.Dy(ii) -= CDbl(line(1)) * MOD_3D_Project.GeneralInfo.ConvLD
            SoilResults.Dz(ii) -= CDbl(line(2)) * MOD_3D_Project.GeneralInfo.ConvLD
            ii += 1
        Loop
        file.Dispose()
        SoilResults.getDuMinMax()

        ''get stresses
        ModMain.WaitFileToOpen(tclsaveDir & "stressSoilFEM" & stgID & ".txt", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsaveDir & "stressSoilFEM" & stgID & ".txt", 0.1, 1.5)

        filename = tclsaveDir & "stressSoilFEM" & stgID & ".txt"
        file = New IO.StreamReader(filename)
        ii = 0
        Do Until file.EndOfStream
            line = file.ReadLine.Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
            ' Only the first stress slot is filled, with components read in the order xx, yy, zz,
            ' xy, yz, zx; the file needs one line per soil element.
            For j = 0 To 0
                soilElements(ii).StressXX(j) = CDbl(line(6 * j))
                soilElements(ii).StressYY(j) = CDbl(line(6 * j + 1))
                soilElements(ii).StressZZ(j) = CDbl(line(6 * j + 2))

                soilElements(ii).StressXY(j) = CDbl(line(6 * j + 3))
                soilElements(ii).StressYZ(j) = CDbl(line(6 * j + 4))
                soilElements(ii).StressZX(j) = CDbl(line(6 * j + 5))

            Next

            ii += 1
        Loop
        file.Dispose()
        ' Element stresses are turned into node values before the ranges are computed, because the
        ' plots index stresses by node.
        SoilResults.SmoothingStresses(soilNodes, soilElements)

        SoilResults.getStressMinMax()
    End Sub

    ''' <summary>
    ''' Stage s uses pattern tag s + 2, since tag 1 holds gravity; stage 3, for example, uses tag 5.
    ''' </summary>
    Public Sub recordLoadPatternsOPENSEES(ByRef stg As Integer)
        'parse pile for opensees
        PrintLine(1, "pattern	Plain " & stg + 2 & " Linear {")

        For i = 0 To pilegroups.Count - 1
            pilegroups(i).recordLoadsOPENSEES(stg)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).recordLoadsOPENSEES(stg, False)
        Next

        PrintLine(1, "}")
    End Sub
    ''' <summary>
    ''' Both this routine and the delete routine start the pile groups from ptid 10000, so they walk
    ''' the same sequence of pattern ids.
    ''' </summary>
    Public Sub recordLoadPatternsDynamicOPENSEES(ByRef stg As Integer)
        Dim ptid As Integer = 10000
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).recordDynamicLoadsOPENSEES(stg, ptid)
        Next
    End Sub
    Public Sub deleteLoadPatternsOPENSEES(ByRef stg As Integer)
        ' delete the load pattern , so as to record another one for the next stage
        PrintLine(1, "remove loadPattern " & stg + 2)
    End Sub

    Public Sub deleteLoadPatternsDynamicOPENSEES(ByRef stg As Integer)
        Dim ptid As Integer = 10000
        For i = 0 To pilegroups.Count - 1
            pilegroups(i).deleteDynamicLoadsOPENSEES(stg, ptid)
        Next
    End Sub

    ''' <summary>
    ''' Counts the soil nodes plus every slab, pile and helix node of the groups and single piles;
    ''' helix nodes count only for helical piles. recordStagesOPENSEES uses the total as nodeCi for
    ''' the structure element writers.
    ''' </summary>
    Function getnumNodesOPENSEES() As Object
        Dim nodecounter As Integer = soilNodes.Count

        For i = 0 To pilegroups.Count - 1
            ' counting the nodes in the pile slab
            nodecounter += pilegroups(i).slab.slabnodes.Count
            For ii = 0 To pilegroups(i).piles.Count - 1
                nodecounter += pilegroups(i).piles(ii).pilenodes.Count

                'counting the nodes of the helices
                If pilegroups(i).piles(ii).Mypile.isHelical Then
                    For ihel = 0 To pilegroups(i).piles(ii).Plates.Count - 1
                        nodecounter += pilegroups(i).piles(ii).Plates(ihel).helixnodes.Count
                    Next
                End If
            Next
        Next
        For ii = 0 To Piles.Count - 1
            nodecounter += Piles(ii).pilenodes.Count
            If Piles(ii).Mypile.isHelical Then
                For ihel = 0 To Piles(ii).Plates.Count - 1
                    nodecounter += Piles(ii).Plates(ihel).helixnodes.Count
                Next
            End If
        Next

        Return nodecounter
    End Function
End Class
