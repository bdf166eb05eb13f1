Partial Module SummaryTableBuilder

#Region "Manage Global"

    Public Const ModeFirst As Integer = 1, ModeSecond As Integer = 2, ModeThird As Integer = 3

    ''' <summary>
    ''' Copies a DesignSection's global settings, per-wall stage data, soil and support lists, loads
    ''' and footings from source into target. If target is Nothing, a new instance is created, and
    ''' since target is ByRef the caller receives it. Most lists are cleared and refilled through
    ''' each item's own Copy method. The whole body sits in one Try: an uncaught failure shows the
    ''' exception text in a message box and leaves target partly copied. Many sections also have
    ''' their own Try, which silently drops just that section.
    ''' </summary>
    Public Sub Copy_DesignSection(ByRef source As DesignSection, ByRef target As DesignSection, option1 As Boolean, option2 As Boolean, option3 As Boolean, option4 As Boolean, option5 As Boolean, option6 As Boolean, copyName As Boolean, skipStageCodes As Boolean, copyLoadCombination As Boolean, option7 As Boolean)

        Dim bw, bc, nr, bx As Integer

        Try

            If target Is Nothing Then target = New DesignSection
            If copyName Then target.Name = source.Name

            'default global values
            target.Geometry = source.ProjectInfo
            target.ProjectInfo = source.ProjectInfo
            ' SetDefaultGlobal runs on the target's GroundProfile and Geometry. Whatever it leaves
            ' in GroundProfile is then replaced by the source value on the next line.
            UnitConversions.SetDefaultGlobal(target.GroundProfile, target.Geometry)
            target.GroundProfile = source.GroundProfile
            target.OptionNoTension = source.OptionNoTension
            target.AngleFromY = source.AngleFromY
            target.Auto_Redesign_Supports = source.Auto_Redesign_Supports
            target.Auto_SoilKp = source.Auto_SoilKp
            target.Auto_SoilKp_Caquot = source.Auto_SoilKp_Caquot
            target.Auto_SoikKo_Paratie = source.Auto_SoikKo_Paratie
            target.UserDrivingSide = source.UserDrivingSide
            target.ProblemType = source.ProblemType
            target.BoringIndex = source.BoringIndex
            target.ConcCodeIndex = source.ConcCodeIndex
            target.MySupportConcCodeALL = source.MySupportConcCodeALL
            target.MySupportConcCodeULT = source.MySupportConcCodeULT
            target.MySteelCode = source.MySteelCode
            target.ConcCodeUlt = source.ConcCodeUlt
            target.ControlESP = source.ControlESP
            target.CopyParatieDirectory = source.CopyParatieDirectory
            target.UseDeepFoundation = source.UseDeepFoundation

            target.MySupportSteelCodeALL = source.MySupportSteelCodeALL
            target.MySupportSteelCodeULT = source.MySupportSteelCodeULT

            ' Options are copied into the existing target.Options object with CopyTo, not
            ' replaced. So target.Options must already exist.
            source.Options.CopyTo(target.Options)


            target.SizeStandard = source.SizeStandard
            target.UseSoilBonds = source.UseSoilBonds
            target.StackDiagramsTypeL = source.StackDiagramsTypeL
            target.StackDiagramsTypeR = source.StackDiagramsTypeR

            target.SteelCodeIndex = source.SteelCodeIndex
            target.ConcCodeIndex = source.ConcCodeIndex
            target.CopyParatieDirectory = source.CopyParatieDirectory

            target.DoNotPerformStructuralDesign = source.DoNotPerformStructuralDesign
            target.ExamineHighSeismicReinfRequire = source.ExamineHighSeismicReinfRequire

            ' The load combination choice is copied only on request. Otherwise target keeps its
            ' own UseLoadCombination and LoadCombinationIndex.
            If copyLoadCombination Then
                target.UseLoadCombination = source.UseLoadCombination
                target.LoadCombinationIndex = source.LoadCombinationIndex
            End If

            target.Crack_AllowWidth_LongTerm = source.Crack_AllowWidth_LongTerm
            target.Crack_AllowWidth_ShortTerm = source.Crack_AllowWidth_ShortTerm

            target.CustomSoilLineTablePosition = source.CustomSoilLineTablePosition

            target.UseCustomResultAxisElevation = source.UseCustomResultAxisElevation
            target.CustomAxisElevationDifference = source.CustomAxisElevationDifference
            target.TorqueFactorProfile = source.TorqueFactorProfile
            target.UseCpt = source.UseCpt
            target.CPTindex = source.CPTindex
            target.DeepFNDanalysisMode = source.DeepFNDanalysisMode
            'attention: tipo di modello diverso per calcolo col metodo P.Y
            target.ModelType = source.ModelType


            target.meshrefinement = source.meshrefinement
            target.userMesh = source.userMesh
            target.meshNpilePY = source.meshNpilePY
            target.meshNpileFEM = source.meshNpileFEM
            target.meshSoilFEM = source.meshSoilFEM
            target.meshraftFEM = source.meshraftFEM


            target.ViewWidth = source.ViewWidth
            target.ViewY = source.ViewY

            ' A fresh list is created before the tags are added, so later edits to either list do
            ' not reach the other.
            target.SuProfileTags = New List(Of String)
            target.SuProfileTags.AddRange(source.SuProfileTags)

            'change all public data
            Try
                target.UseCustomLineMode = source.UseCustomLineMode
                ' A missing source list clears the target's surface lines. Otherwise one new
                ' SurfaceLine is added per source line and filled by index bw through the source
                ' line's Copy. Any failure in this section is ignored, and the rest of the copy
                ' continues.
                If source.SurfaceLines Is Nothing Then
                    target.SurfaceLines.Clear()
                Else
                    bc = source.SurfaceLines.Count - 1
                    For bw = 0 To bc
                        target.SurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                        source.SurfaceLines(bw).Copy(source.SurfaceLines(bw), target.SurfaceLines(bw))
                    Next bw
                End If
            Catch ex As Exception

            End Try

            ' bc holds the highest source stage index. It also bounds the per-wall stage loop
            ' further down.
            bc = source.Stages().Count - 1

            ' Unless skipStageCodes is set, the target's own SoilCode_Index, SoilCode_Case and
            ' SoilCode_Use are saved per stage and written back. Extra stages inherit the last
            ' saved stage's values. Example: a target with 3 stages (bcbb 2) and a source with 5
            ' (bc 4) give bcmax 4. Stages 0–2 keep their own codes, and stages 3 and 4 get the
            ' codes of stage 2.
            If skipStageCodes = False Then

                'backup the code index and case to avoid their change in default global if they are not the same for the existing stage
                Dim bcbb As Integer
                Try
                    ' A target whose stage list cannot be counted yields bcbb -1, which skips the
                    ' save and restore entirely.
                    bcbb = target.Stages.Count - 1
                Catch ex As Exception
                    bcbb = -1
                End Try

                Dim tabbb(), casebb() As Integer, bcmax As Integer, usebb() As Boolean
                bcmax = Math.Max(bcbb, bc)
                ReDim tabbb(bcmax), casebb(bcmax), usebb(bcmax)

                If bcbb >= 0 Then
                    For bw = 0 To bcbb
                        ' A missing stage is created first. From the second stage on, it inherits
                        ' the previous stage's codes before those codes are saved.
                        If target.Stages(bw) Is Nothing Then
                            target.Walls(0).Stages(bw) = New StageListHelpers.StageSettings
                            'copy the previous stage code values
                            If bw > 0 Then
                                If target.Stages(bw - 1) IsNot Nothing Then
                                    target.Stages(bw).SoilCode_Index = target.Stages(bw - 1).SoilCode_Index
                                    target.Stages(bw).SoilCode_Case = target.Stages(bw - 1).SoilCode_Case
                                    target.Stages(bw).SoilCode_Use = target.Stages(bw - 1).SoilCode_Use
                                End If
                            End If
                        End If
                        tabbb(bw) = target.Stages(bw).SoilCode_Index
                        casebb(bw) = target.Stages(bw).SoilCode_Case
                        usebb(bw) = target.Stages(bw).SoilCode_Use
                    Next bw

                    ' Only the indices present in both target and source are restored here.
                    Dim mi As Integer
                    mi = Math.Min(bcbb, bc)
                    For bw = 0 To mi
                        If target.Stages(bw) Is Nothing Then
                            target.Walls(0).Stages(bw) = New StageListHelpers.StageSettings
                        End If
                        target.Stages(bw).SoilCode_Index = tabbb(bw)
                        target.Stages(bw).SoilCode_Case = casebb(bw)
                        target.Stages(bw).SoilCode_Use = usebb(bw)
                    Next bw
                    If bc > bcbb Then
                        'copy last stage code data because of definition of new stage
                        For bw = bcbb + 1 To bcmax
                            target.Stages(bw).SoilCode_Index = tabbb(bcbb)
                            target.Stages(bw).SoilCode_Case = casebb(bcbb)
                            target.Stages(bw).SoilCode_Use = usebb(bcbb)
                        Next bw
                    End If
                End If

            End If


            ' target.Walls is replaced by a new list. The loop bound is inclusive, so
            ' GetNumberOfWalls + 1 walls are created, each with bc + 1 new stages. source.Walls
            ' must have an entry for every such index.
            target.Walls = New List(Of StageHelpers.WallModel)
            For w As Integer = 0 To source.GetNumberOfWalls
                target.Walls.Add(New StageHelpers.WallModel)
                For bw = 0 To bc
                    target.Walls(w).Stages.Add(New StageListHelpers.StageSettings)

                    'copy stage names
                    Try
                        ' A stage whose name cannot be read keeps its default name instead of
                        ' stopping the copy.
                        target.Walls(w).Stages(bw).Name = source.Stages(bw).Name
                    Catch ex As Exception

                    End Try
                    ' Surfaces, methods and water data are copied stage by stage. skipStageCodes
                    ' is passed on to CopyStage_Methods.
                    UnitConversions.CopyStage_Surfaces(source.Walls(w).Stages(bw), target.Walls(w).Stages(bw), False)

                    'copy methods
                    UnitConversions.CopyStage_Methods(source.Walls(w).Stages(bw), target.Walls(w).Stages(bw), skipStageCodes, True, True)
                    source.Walls(w).Stages(bw).WaterData.CopyTo(target.Walls(w).Stages(bw).WaterData, True, True)
                Next bw
            Next w


            'copy surfaces
            Try
                ' Soil layers, ties and bearing layers each follow the same scheme. The array is
                ' reallocated to the source's upper bound, each entry gets a default pen if it has
                ' none, and then the entry is assigned the source entry, pen included. Any
                ' exception abandons the remaining entries of that section only.
                bc = source.SoilLayers.GetUpperBound(0)
                ReDim target.SoilLayers(bc)
                For bw = 0 To bc
                    If target.SoilLayers(bw).LinePen Is Nothing Then target.SoilLayers(bw).LinePen = New Drawing.Pen(Drawing.Color.Black)
                    target.SoilLayers(bw) = source.SoilLayers(bw)
                Next bw
            Catch ex As Exception

            End Try


            Try
                bc = source.Ties.GetUpperBound(0)
                ReDim target.Ties(bc)
                For bw = 0 To bc
                    If target.Ties(bw).LinePen Is Nothing Then target.Ties(bw).LinePen = New Drawing.Pen(Drawing.Color.LightGray)
                    target.Ties(bw) = source.Ties(bw)
                Next bw
            Catch ex As Exception

            End Try

            Try
                bc = source.BearingLayers.GetUpperBound(0)
                ReDim target.BearingLayers(bc)
                For bw = 0 To bc
                    If target.BearingLayers(bw).LinePen Is Nothing Then target.BearingLayers(bw).LinePen = New Drawing.Pen(Drawing.Color.Blue)
                    target.BearingLayers(bw) = source.BearingLayers(bw)
                Next bw
            Catch ex As Exception

            End Try

            'anchors
            Try
                ' Anchors are cleared and copied one by one. If any copy fails, the list is
                ' cleared again, so a failure leaves it empty rather than partial.
                target.Anchors3.Clear()
                bc = source.Anchors3.Count - 1
                For bw = 0 To bc
                    target.Anchors3.Add(New MOD_PileClass.Pile)
                    source.Anchors3(bw).Copy(target.Anchors3(bw), False, True)
                Next bw
            Catch ex As Exception
                target.Anchors3.Clear()
            End Try

            'surcharges
            bc = source.Surcharges.Count
            ' Surcharges have no Try of their own. A failed copy here goes to the outer handler
            ' and stops the rest of the copy.
            target.Surcharges.Clear()
            If source.Surcharges.Count > 0 Then
                Dim cm As SurchargeCalculations.Surcharge
                For bw = 0 To source.Surcharges.Count - 1
                    cm = New SurchargeCalculations.Surcharge
                    source.Surcharges(bw).Copy(cm)
                    target.Surcharges.Add(cm)
                Next bw
            End If
            'wales
            Try
                ' Line loads are copied through Copy(q, False) into new instances. A failure keeps
                ' whatever was added before it.
                target.LineLoads.Clear()
                bc = source.LineLoads.Count - 1

                For bw = 0 To bc
                    Dim q As LineLoads.LineLoad
                    q = New LineLoads.LineLoad
                    source.LineLoads(bw).Copy(q, False)
                    target.LineLoads.Add(q)
                Next bw
            Catch ex As Exception

            End Try

            'struts
            Try
                ' ActiveStages and SteelFlags are copied element by element, with both bounds
                ' taken from source. On any failure, including a source array that is Nothing, the
                ' target array is set to Nothing.
                nr = source.ActiveStages.GetUpperBound(0)
                bc = source.ActiveStages.GetUpperBound(1)
                ReDim target.ActiveStages(nr, bc)
                For bw = 0 To nr
                    For bx = 0 To bc
                        target.ActiveStages(bw, bx) = source.ActiveStages(bw, bx)
                    Next bx
                Next bw
            Catch ex As Exception
                Try
                    target.ActiveStages = Nothing
                Catch ex7 As Exception

                End Try

            End Try

            'subdivision beams
            Try
                nr = source.SteelFlags.GetUpperBound(0)
                bc = source.SteelFlags.GetUpperBound(1)
                ReDim target.SteelFlags(nr, bc)
                For bw = 0 To nr
                    For bx = 0 To bc
                        target.SteelFlags(bw, bx) = source.SteelFlags(bw, bx)
                    Next bx
                Next bw
            Catch ex As Exception
                Try
                    target.SteelFlags = Nothing
                Catch ex7 As Exception

                End Try

            End Try

            'footings
            Try
                target.Footings.Clear()


                ' Each footing is copied into a new Footing(True) instance. Failures are ignored
                ' and may leave a partial list.
                For Each p As FootingModule.Footing In source.Footings
                    Dim pf As New FootingModule.Footing(True)
                    p.Copy(pf, False, False)
                    target.Footings.Add(pf)
                Next p

            Catch ex As Exception

            End Try

            ' Nstages is the highest stage index; for example, 4 stages give 3. source is updated
            ' here as well as target.
            source.Nstages = source.Stages.Count - 1
            target.Nstages = source.Nstages

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub
    ''' <summary>
    ''' Fills a wall's derived material values from the material tables. By their use here, M
    ''' supplies steel, N concrete, Q rebar and s user-beam materials. Each index is clamped to the
    ''' table's upper bound with Math.Min, so an index of 7 against a five-entry table (upper bound
    ''' 4) reads entry 4. Negative indices are not clamped and throw. The first block has no Try, so
    ''' those errors reach the caller.
    ''' </summary>
    Public Sub PassWallMat(ByRef Pk As WallDesign.Wall, ByRef M As MaterialRoutines.Material(), ByRef N As MaterialRoutines.Material(), ByRef Q As MaterialRoutines.Material(), ByRef s As MaterialRoutines.Material())

        Dim i As Integer
        ' The clamped value stays in the local i, and Pk.SteelMatIndex itself is not changed. The
        ' first entry of Stresses serves as the yield strength for both the wall and its beam.
        i = Math.Min(M.GetUpperBound(0), Pk.SteelMatIndex)
        Pk.gSteel = M(i).UnitWeight
        Pk.Esteel = M(i).ElasticModulus
        Pk.FySteel = M(i).Stresses(0)
        Pk.Beam.Fy = M(i).Stresses(0)
        Pk.Beam.E = M(i).ElasticModulus

        Dim y As Integer
        ' The rebar index comes from the first diaphragm. Its clamped value is later written to
        ' every diaphragm.
        y = Math.Min(Q.GetUpperBound(0), Pk.Diaphragm(0).RebarMatIndex)
        Pk.FyRebar = Q(y).Stresses(0)

        ' i is reused for the clamped concrete index, which is also written back to every
        ' diaphragm.
        i = Math.Min(N.GetUpperBound(0), Pk.ConcMatIndex)
        Pk.Fc = N(i).CompressiveStrength
        Pk.gConc = N(i).UnitWeight
        Pk.FcTP = N(i).SecondaryStrength

        Pk.Econc = N(i).ElasticModulus

        'inserisci modulo elasticita'
        Try
            Dim j As Integer
            ' Propagates the wall's concrete and rebar values to every diaphragm. A failure stops
            ' at that diaphragm and leaves the later ones unchanged.
            For j = 0 To Pk.Diaphragm.GetUpperBound(0)
                Pk.Diaphragm(j).ConcMatIndex = i
                Pk.Diaphragm(j).ConcreteStrength = Pk.Fc
                Pk.Diaphragm(j).ElasticModulus = Pk.Econc
                Pk.Diaphragm(j).RebarMatIndex = y
                Pk.Diaphragm(j).SteelYieldStrength = Pk.FyRebar
            Next j
        Catch ex As Exception

        End Try

        'bug linked with data not passed correctly to the wall
        ' the cause is defautl global values

        Try

            'pass data to the secondary pile 
            Pk.SecondaryPile.ConcMatIndex = Pk.ConcMatIndex
            ' The secondary pile uses UnreinforcedConcMatIndex when it is 0 or more, and otherwise
            ' the wall's ConcMatIndex. Neither index is clamped here, so an out-of-range index
            ' skips the rest of this block through its Catch.
            If Pk.UnreinforcedConcMatIndex >= 0 Then Pk.SecondaryPile.ConcMatIndex = Pk.UnreinforcedConcMatIndex

            Pk.SecondaryPile.ConcreteStrength = N(Pk.SecondaryPile.ConcMatIndex).CompressiveStrength
            Pk.SecondaryPile.ElasticModulus = N(Pk.SecondaryPile.ConcMatIndex).ElasticModulus

            Pk.SecondaryPile.RebarMatIndex = Pk.Diaphragm(0).RebarMatIndex
            Pk.SecondaryPile.SteelYieldStrength = Pk.FyRebar

        Catch ex As Exception

        End Try


        'userbeam for walls
        Try
            Dim j As Integer
            ' Each user beam has its material index clamped and written back before the modulus is
            ' read from s.
            For j = 0 To Pk.UserBeams.GetUpperBound(0)
                Pk.UserBeams(j).UserMatIndex = Math.Min(Pk.UserBeams(j).UserMatIndex, s.GetUpperBound(0))
                Pk.UserBeams(j).ElasticModulus = s(Pk.UserBeams(j).UserMatIndex).ElasticModulus
            Next j
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs PassWallMat for each wall, each inside its own Try, so a failure affects only that
    ''' wall. For WallType 0 and the types given by BinaryResources.GetInt(3) and GetInt(2),
    ''' reinforced walls then copy ShearSpacingVertical into ShearSpacingHorizontal on every
    ''' diaphragm.
    ''' </summary>
    Public Sub PassWallMaterialsToWalls(ByRef Pk() As WallDesign.Wall, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material, ByRef Q() As MaterialRoutines.Material, ByRef s() As MaterialRoutines.Material)

        Dim i As Integer, d As Integer
        d = Pk.GetUpperBound(0)

        'set wall mat
        For i = 0 To d
            Try
                PassWallMat(Pk(i), M, N, Q, s)

                'for that flage new use reinforcement give that the
                'vertical rebar are conside as not present

                If Pk(i).WallType = 0 Or Pk(i).WallType = BinaryResources.GetInt(3) Or Pk(i).WallType = BinaryResources.GetInt(2) Then

                    If Pk(i).UseReinforcement Then

                        Dim j As Integer
                        For j = 0 To Pk(i).Diaphragm.GetUpperBound(0)
                            Pk(i).Diaphragm(j).ShearSpacingHorizontal = Pk(i).Diaphragm(j).ShearSpacingVertical
                        Next j

                    End If

                End If

            Catch ex As Exception

            End Try
        Next i
    End Sub

    ''' <summary>
    ''' Only Q is read. The clamped Rebar_mat_index selects the entry whose first stress becomes the
    ''' strip's Fy. The index itself is not written back.
    ''' </summary>
    Public Sub PassSteelStripMat(ByRef Pk As ReinforcementLists.SteelStrip, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material, ByRef Q() As MaterialRoutines.Material)
        Dim i As Integer
        i = Math.Min(Q.GetUpperBound(0), Pk.Rebar_mat_index)
        Pk.Fy = Q(i).Stresses(0)
    End Sub

    ''' <summary>
    ''' Each strip is processed in its own Try, so one failing strip does not stop the rest.
    ''' </summary>
    Public Sub PassSteelStripMaterialsToSteelStrips(ByRef Pk As List(Of ReinforcementLists.SteelStrip), ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material, ByRef Q() As MaterialRoutines.Material)


        Dim i As Integer, d As Integer
        d = Pk.Count - 1

        For i = 0 To d
            Try
                PassSteelStripMat(Pk(i), M, N, Q)
            Catch ex As Exception

            End Try
        Next i
    End Sub

    ''' <summary>
    ''' There is no Try here: an exception from one slab stops the loop and reaches the caller.
    ''' </summary>
    Public Sub PassMaterialsToSlabs(ByRef Pk() As SectionModule.ConcreteSection, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material)
        Dim i As Integer, d As Integer
        d = Pk.GetUpperBound(0)

        For i = 0 To d
            PassMaterialsToSlab(Pk(i), M, N)
        Next i
    End Sub

    ''' <summary>
    ''' For slabs, M is the concrete table and N the rebar table. The clamped indices are written
    ''' back to the section, and the rebar value comes from BaseStrength rather than Stresses(0).
    ''' </summary>
    Public Sub PassMaterialsToSlab(ByRef Pk As SectionModule.ConcreteSection, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material)

        Pk.ConcMatIndex = Math.Min(Pk.ConcMatIndex, M.GetUpperBound(0))
        Pk.RebarMatIndex = Math.Min(Pk.RebarMatIndex, N.GetUpperBound(0))

        Pk.ConcreteStrength = M(Pk.ConcMatIndex).CompressiveStrength
        Pk.ElasticModulus = M(Pk.ConcMatIndex).ElasticModulus
        Pk.SteelYieldStrength = N(Pk.RebarMatIndex).BaseStrength
    End Sub

    ''' <summary>
    ''' Like the slab loop, this loop has no Try, so one failing strut stops it.
    ''' </summary>
    Public Sub PassMaterialsToStruts(ByRef Pk() As StrutFunctions.StrutSection, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material)
        Dim i As Integer, d As Integer
        d = Pk.GetUpperBound(0)

        For i = 0 To d
            PassMaterialsToStrut(Pk(i), M, N)
        Next i
    End Sub
    ''' <summary>
    ''' For struts, M is concrete and N is steel. The clamped indices are stored back, and the
    ''' beam's Fy and E come from the steel entry's first stress and its modulus.
    ''' </summary>
    Public Sub PassMaterialsToStrut(ByRef Pk As StrutFunctions.StrutSection, ByRef M() As MaterialRoutines.Material, ByRef N() As MaterialRoutines.Material)

        Pk.ConcMatIndex = Math.Min(Pk.ConcMatIndex, M.GetUpperBound(0))
        Pk.SteelMatIndex = Math.Min(Pk.SteelMatIndex, N.GetUpperBound(0))

        Pk.FcConc = M(Pk.ConcMatIndex).CompressiveStrength
        Pk.Econc = M(Pk.ConcMatIndex).ElasticModulus
        Pk.BeamData.Fy = N(Pk.SteelMatIndex).Stresses(0)
        Pk.BeamData.E = N(Pk.SteelMatIndex).ElasticModulus

    End Sub

    ''' <summary>
    ''' Surface surcharges are drawn by DrawSurfaceSurcharge with pp.Stages. Surcharges that are
    ''' neither surface nor on the wall are drawn by DrawSurcharge in red. Surcharges on the wall
    ''' are not drawn here. Each item is drawn inside its own Try, so a failing one is skipped.
    ''' </summary>
    Public Sub DrawSurcharges(ByRef ep As System.Drawing.Graphics, uu As List(Of SurchargeCalculations.Surcharge), ByRef iii As List(Of StageListHelpers.StageSettings), ByVal cx As Integer, ByVal cy As Integer, ByVal j As Integer, ByRef vs As GraphDrawing2.GraphSettings, o1 As ProjectInfoHelper.ProjectInfo2, s As Double, ByRef pp As DesignSection, ByRef er As Boolean, ByRef e7 As Integer, ByRef usedFontx As Drawing.Font)

        Dim i As Integer
        For i = 0 To uu.Count - 1

            Try
                If uu.Item(i).IsSurface = True Then
                    DrawSurfaceSurcharge(ep, uu.Item(i), pp.Stages, cx, cy, j, vs, o1, s, er, e7, usedFontx)
                End If
                If uu.Item(i).IsSurface = False And uu.Item(i).IsOnWall = False Then



                    DrawSurcharge(ep, uu.Item(i), cx, cy, j, vs, o1, s, er, e7, usedFontx, Drawing.Color.Red)
                End If

            Catch ex As Exception

            End Try

        Next i


    End Sub


#End Region

End Module
