' Computes resisting moments that reinforcement and retaining walls add to a slip-surface
' stability check, and spreads some wall and tieback forces onto the slices of a `SlopeAnalysis`.
' `MSE_ReinfLEapproachMobLE` handles one reinforcement at a time. Depending on the reinforcement
' type, it either returns a moment or, in one tieback option, adds force components directly to
' the fields of the crossed slice. `MresistWalls` sums `M_FX_resist_Wall` over the walls active in
' a stage, and `M_FX_resist_Wall` scales its capacity by `FS_WallCapacity_Used`.
' `PlaceWallFZcomponentsOnSlices` uses `FZ_resist_Wall` to push a wall's vertical force onto the
' two neighbouring slices. A soil-nail facing sum and a pen-owning drawing overload complete the
' set.
Partial Module SlopeStability2
Partial Public Class SlopeAnalysis

    Public WallForce As Double
    Public EndPoint As GraphDrawing2.DataPoint

    ''' <summary>
    ''' Returns the moment of reinforcement `A` at stage `i` about slip centre `F`. Each `Exit
    ''' Function` returns the initial resource value unchanged. `A.Type` selects the model: 0 is
    ''' tieback-style via `EFF_Tieback`, 1 to 5 are checked against the slip mass's horizontal
    ''' extent, and 8 to 10 are capped by pullout capacity. Every branch produces a per-spacing
    ''' force `FxWall` and component factors that the common block at the end turns into a moment.
    ''' Some arguments, notably the slices of `FDC`, are modified in the tieback base-shear option.
    ''' </summary>
    Public Function MSE_ReinfLEapproachMobLE(ByRef A As SoilReinforcement.Support, ByRef FDC As SlopeAnalysis, ByRef ReinfTypeC As SlopeSearchSettings, ByRef i As Integer, ByRef FGeo As BoringHelpers.Boring, ByRef F As SlipPoint, ByRef l As Integer, ByRef GeoTol As Double, ByRef DoOneEGList As Integer, ByRef MyStages As List(Of EarthPressure.SoilLayer2), ByRef MyMaterials As SoilCodeDefaults.SoilCodeSet, ByRef MyProfile As SummaryTableBuilder.DesignSection, ByRef useSM As Boolean,
                                            ByRef irrSoil As Boolean, ByRef SlabSoil As CountryLookup.ProjectModel,
                                            Optional CheckForCappacityThrough_FR As Boolean = True) As Double
        Dim FxWallLimit As Double, FR As Double, FxTieback As Double, FyTieback As Double
        Dim InTiebackList As Integer
        Dim TB_Resist_Moment As Double
        Dim xFaceCC As Integer
        Dim BaseW As Double, BaseL As Double
        Dim LayerIndex As Integer
        Dim LastSlice As Double
        ' Every early `Exit Function` below returns this starting value.
        MSE_ReinfLEapproachMobLE = BinaryResources.GetDouble(8)
        ' Passed into `EFF_Tieback` and the MSE capacity routine. Its value afterwards decides
        ' whether a tieback's effect is computed from slice data or from the soil found at the
        ' tieback point.
        Dim Tieback_ActiveThere As Boolean = BinaryResources.GetInt(1) <> 0

        ' Nothing is computed unless the reinforcement is active in this stage and the search
        ' settings do not select the excluded support type.
        If A.IsActive(i) AndAlso ReinfTypeC.SUP_Type <> BinaryResources.GetInt(2) Then
            Dim BaseHVertSupport As Double
            Dim useSoilMassParams As Boolean
            Dim FSTRcomponent As Double = BinaryResources.GetDouble(8)
            Dim FxWall As Double = BinaryResources.GetDouble(8)
            ' `Tb` and `HW` are the left edge of the slice at the resource index and the right
            ' edge of the last slice. Together they bound the horizontal extent of the sliding
            ' mass that types 1 to 5 test `A.BaseOffset` against.
            LastSlice = FDC.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim Tb As Double = FDC.Slices(BinaryResources.GetInt(1)).LeftX
            Dim HW As Double = FDC.Slices(CInt(LastSlice)).RightX
            Dim FunctionOfGETFUcomponent As Double = BinaryResources.GetDouble(8)
            ' Controls whether the final moment assembly runs at all. Only the tieback base-shear
            ' option reassigns it.
            Dim NormalForceUpwards As Boolean = BinaryResources.GetInt(1) <> 0
            Select Case A.Type
                Case 0
                    ' `FxWallLimit`, `FR`, `FxTieback`, `FyTieback` and `InTiebackList` get no
                    ' other assignment on this path before use. Any value beyond their default
                    ' zero therefore comes back from this call.
                    FSTRcomponent = EFF_Tieback(i, A, FDC, FGeo, SlabSoil.Slots, FxWallLimit, FR, l, DoOneEGList, MyStages, MyMaterials, MyProfile, FxTieback, FyTieback, InTiebackList, Tieback_ActiveThere, useSM, irrSoil, SlabSoil)
                    FunctionOfGETFUcomponent = BinaryResources.GetDouble(9)
                    ' `SUP_Type` picks the force measure: axial force, allowable structural or
                    ' ultimate structural. The first two are capped by `FxWallLimit` and the last
                    ' by `FR`, then divided by spacing to give force per unit width.
                    Select Case ReinfTypeC.SUP_Type
                        Case 0
                            ' `Abs` lets a negatively signed axial force count by magnitude.
                            ' Example: an axial force of −120, a limit of 90 and a spacing of 1.5
                            ' give min(120, 90) / 1.5 = 60.
                            FxWall = Math.Min(Math.Abs(A.AxialForces(i)), FxWallLimit) / A.Spacing
                        Case 1
                            FxWall = Math.Min(A.PallSTR(i), FxWallLimit) / A.Spacing
                        Case 2
                            FxWall = Math.Min(A.PultSTR(i), FR) / A.Spacing
                    End Select

                    ' A tieback whose per-width force does not exceed the resource threshold adds
                    ' no moment and no slice forces.
                    If FxWall > BinaryResources.GetDouble(8) Then
                        If Tieback_ActiveThere = False Then
                            ' The slice at `InTiebackList` is where the tieback crosses the slip
                            ' surface. Its base angle offsets the resource constant to give the
                            ' angle argument passed on as `BaseHVertSupport`.
                            BaseHVertSupport = BinaryResources.GetDouble(10) - FDC.Slices(InTiebackList).BaseAngle
                            'MOMENT                       , Angle, Fx, FY ,x, y,DZ  , FR
                            If ReinfTypeC.Option_IncreaseBaseShearDueToTiebacks = False Then
                                ' The inclination `A.Angle` is scaled by the same ratio of two
                                ' resource constants wherever it enters Sin or Cos in this file.
                                ' Here the tieback force, its point, the slip centre and that
                                ' slice's friction angle produce a resisting moment.
                                TB_Resist_Moment = SlopeStability2.Moment_ForceShearAtSlice(FxWall, A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), FxTieback, FyTieback, F.X, F.Y, BaseHVertSupport, FDC.Slices(InTiebackList).FrictionAngle)
                                ' The optional tieback shear factor is capped by `Math.Min` with a
                                ' resource constant before scaling the moment.
                                If ReinfTypeC.UseFactorForTiebackShear Then TB_Resist_Moment *= Math.Min(ReinfTypeC.FactorTiebackShear, BinaryResources.GetDouble(9))
                            Else
                                ' In this option the tieback adds no moment, because
                                ' `TB_Resist_Moment` keeps its default. Instead the force is added
                                ' to fields of the crossed slice. The shear factor scales only the
                                ' uplift contribution, not the component sums that follow.
                                Dim FactorForSoilTiebackSeismic As Double = BinaryResources.GetDouble(9)
                                If ReinfTypeC.UseFactorForTiebackShear Then
                                    FactorForSoilTiebackSeismic = ReinfTypeC.FactorTiebackShear
                                End If
                                FDC.Slices(InTiebackList).UpliftForce += SlopeStability2.ForceShearAtSlice_DueToF(FactorForSoilTiebackSeismic * FxWall, A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), FxTieback, FyTieback, F.X, F.Y, BaseHVertSupport, FDC.Slices(InTiebackList).FrictionAngle)
                                ' Components use the inclination plus the slice's `Gap`. Example:
                                ' `FxWall` 60 with a combined angle whose sine is 0.5 and cosine
                                ' 0.866 adds 30 to `Cohesion3` and 51.96 to `Drag`.
                                FDC.Slices(InTiebackList).Cohesion3 += FxWall * Math.Sin(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + FDC.Slices(InTiebackList).Gap)

                                FDC.Slices(InTiebackList).Drag += FxWall * Math.Abs(Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + FDC.Slices(InTiebackList).Gap))
                                ' `HorizontalDelta` and `ExternalForceB` use the inclination
                                ' without `Gap`, so they can differ from the `Drag`/`Cohesion3`
                                ' split for the same force.
                                FDC.Slices(InTiebackList).HorizontalDelta += FxWall * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                FDC.Slices(InTiebackList).ExternalForceB += FxWall * Math.Sin(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                ' Overwriting the flag here decides whether the final moment
                                ' assembly still runs for this reinforcement.
                                NormalForceUpwards = BinaryResources.GetInt(0) <> 0
                                If ReinfTypeC.IgnoreTiebackNormalAtWall = False Then
                                    ' `xFaceCC` is both passed in and replaced by the return
                                    ' value. The wall-face normal step is skipped when
                                    ' `IgnoreTiebackNormalAtWall` is set.
                                    xFaceCC = PverticalTiebackSupportAtPointOfApplication(i, A, FDC, xFaceCC, MyProfile, InTiebackList)
                                End If
                            End If 'ReinfTypeC.Option_IncreaseBaseShearDueToTiebacks = False

                        Else
                            ' With `Tieback_ActiveThere` set, soil properties are looked up at the
                            ' tieback point rather than taken from a slice. The moment is formed
                            ' only when that soil's friction angle exceeds the resource threshold.
                            Dim SoilF_11 As EarthPressure.SoilLayer2
                            If InTiebackList = 0 Then
                                useSoilMassParams = UseSoilMassParameters(FxTieback, FyTieback)
                                SoilF_11 = UnitConversions.SoilAt_XYZ_DS(i, FxTieback, FyTieback, MyProfile, FGeo, MyStages, MyMaterials, BinaryResources.GetInt(0) <> 0, useSM, irrSoil, useSoilMassParams, SlabSoil.Slabs, SlabSoil, BinaryResources.GetDouble(8))
                                If SoilF_11.FrictionAngle > BinaryResources.GetDouble(8) Then
                                    TB_Resist_Moment = SlopeStability2.Moment_ForceShearAtSlice(FxWall, A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), FxTieback, FyTieback, F.X, F.Y, BinaryResources.GetDouble(12), SoilF_11.FrictionAngle)
                                End If
                            ElseIf InTiebackList > BinaryResources.GetInt(1) Then
                                useSoilMassParams = UseSoilMassParameters(FxTieback, FyTieback)
                                SoilF_11 = UnitConversions.SoilAt_XYZ_DS(i, FxTieback, FyTieback, MyProfile, FGeo, MyStages, MyMaterials, BinaryResources.GetInt(0) <> 0, useSM, irrSoil, useSoilMassParams, SlabSoil.Slabs, SlabSoil, BinaryResources.GetDouble(8))
                                If SoilF_11.FrictionAngle > BinaryResources.GetDouble(8) Then
                                    TB_Resist_Moment = SlopeStability2.Moment_ForceShearAtSlice(FxWall, A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), FxTieback, FyTieback, F.X, F.Y, BinaryResources.GetDouble(14), SoilF_11.FrictionAngle)
                                End If
                            End If
                        End If
                    End If
                    ' The tieback moment is taken by magnitude so that it always adds to
                    ' resistance in the final sum.
                    TB_Resist_Moment = Math.Abs(TB_Resist_Moment)

                ' Type 1 reads the sign of the inclination's cosine to tell which way the free
                ' length projects horizontally. It exits when `BaseOffset` or the free-length end
                ' `BaseOffset − Lfree·cos` falls beyond `Tb`/`HW`. Example: `BaseOffset` 12,
                ' `Lfree` 5 and cos 0.8 place the end at 8.
                Case 1
                    If Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) < BinaryResources.GetDouble(8) Then
                        If A.BaseOffset < Tb Then
                            Exit Function
                        ElseIf A.BaseOffset > HW Then
                            Exit Function
                        ElseIf (If(Not (A.BaseOffset >= Tb), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) <= HW), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        End If
                    Else
                        If A.BaseOffset > HW Then
                            Exit Function
                        ElseIf (If(Not (A.BaseOffset >= HW), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) >= Tb), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        ElseIf A.BaseOffset < Tb Then
                            Exit Function
                        End If
                    End If
                    ' Types 1 to 5 use fixed resource factors and an uncapped force. Unlike type
                    ' 0, no limit from `EFF_Tieback` applies, and the axial force keeps its sign.
                    FSTRcomponent = BinaryResources.GetDouble(9)
                    FunctionOfGETFUcomponent = BinaryResources.GetDouble(3)
                    Select Case ReinfTypeC.SUP_Type
                        Case 0
                            FxWall = A.AxialForces(i) / A.Spacing
                        Case 1
                            FxWall = A.PallSTR(i) / A.Spacing
                        Case 2
                            FxWall = A.PultSTR(i) / A.Spacing
                    End Select

                ' Type 2 checks both slip-mass bounds first. The inclination's sign then sets both
                ' the free-length test and which resource factor `FunctionOfGETFUcomponent` gets.
                Case 2
                    If A.BaseOffset < Tb Then
                        Exit Function
                    ElseIf A.BaseOffset > HW Then
                        Exit Function
                    End If
                    If Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) < BinaryResources.GetDouble(8) Then
                        If (If(Not (A.BaseOffset >= Tb), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) <= HW), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        End If
                        FunctionOfGETFUcomponent = BinaryResources.GetDouble(9)
                    Else
                        If (If(Not (A.BaseOffset >= HW), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) >= Tb), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        End If
                        FunctionOfGETFUcomponent = BinaryResources.GetDouble(3)
                    End If

                    FSTRcomponent = BinaryResources.GetDouble(9)
                    Select Case ReinfTypeC.SUP_Type
                        Case 0
                            FxWall = A.AxialForces(i) / A.Spacing
                        Case 1
                            FxWall = A.PallSTR(i) / A.Spacing
                        Case 2
                            FxWall = A.PultSTR(i) / A.Spacing
                    End Select

                ' Type 3 checks only one bound per orientation, plus the free-length end test,
                ' before taking the force.
                Case 3
                    If Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) < BinaryResources.GetDouble(8) Then
                        If A.BaseOffset < Tb Then
                            Exit Function
                        ElseIf (If(Not (A.BaseOffset >= Tb), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) <= HW), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        End If
                    Else
                        If A.BaseOffset > HW Then
                            Exit Function
                        ElseIf (If(Not (A.BaseOffset >= HW), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (A.BaseOffset - A.Lfree * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) >= Tb), 1, 0) = BinaryResources.GetInt(1)) Then
                            Exit Function
                        End If
                    End If
                    FunctionOfGETFUcomponent = BinaryResources.GetDouble(3)
                    FSTRcomponent = BinaryResources.GetDouble(9)
                    Select Case ReinfTypeC.SUP_Type
                        Case 0
                            FxWall = A.AxialForces(i) / A.Spacing
                        Case 1
                            FxWall = A.PallSTR(i) / A.Spacing
                        Case 2
                            FxWall = A.PultSTR(i) / A.Spacing
                    End Select

                ' Types 4 and 5 check only that `BaseOffset` lies within [`Tb`, `HW`]. They ignore
                ' `SUP_Type` and scale the axial force by `FSTRcomponent`.
                Case 4
                    If A.BaseOffset < Tb Then
                        Exit Function
                    ElseIf A.BaseOffset > HW Then
                        Exit Function
                    End If
                    FSTRcomponent = BinaryResources.GetDouble(9)
                    FunctionOfGETFUcomponent = BinaryResources.GetDouble(9)
                    FxWall = FSTRcomponent * A.AxialForces(i) / A.Spacing

                Case 5
                    If A.BaseOffset < Tb Then
                        Exit Function
                    ElseIf A.BaseOffset > HW Then
                        Exit Function
                    End If
                    FunctionOfGETFUcomponent = BinaryResources.GetDouble(9)
                    FSTRcomponent = BinaryResources.GetDouble(9)
                    FxWall = FSTRcomponent * A.AxialForces(i) / A.Spacing

                ' The MSE types act only when `CheckForCappacityThrough_FR` is set. Otherwise
                ' `FxWall` keeps its initial resource value.
                Case 8, 9, 10
                    If CheckForCappacityThrough_FR Then
                        FunctionOfGETFUcomponent = BinaryResources.GetDouble(9)
                        ' `PULLoutResist` is the pullout capacity from
                        ' `CAP_MSE_Reinforcement_Tension`, which also receives the tieback point,
                        ' slice index and active flag.
                        Dim PULLoutResist As Double = SlopeStability2.CAP_MSE_Reinforcement_Tension(i, A, FDC, FGeo, BaseW, BaseL, l, MyStages, MyMaterials, MyProfile, FxTieback, FyTieback, InTiebackList, Tieback_ActiveThere, LayerIndex)

                        ' A slice index below the resource threshold leaves `FxWall` at its
                        ' initial value.
                        If InTiebackList >= BinaryResources.GetInt(1) Then
                            Select Case ReinfTypeC.SUP_Type
                                Case 0
                                    FxWall = A.AxialForces(i)
                                    Dim Necessary_Forse As Double = PULLoutResist / A.ChildSupports(i).f(BinaryResources.GetInt(1))
                                Case 1
                                    FxWall = A.PallSTR(i)
                                    ' Allowable strength is capped by pullout capacity divided by
                                    ' the geotechnical factor. Example: `PallSTR` 40, pullout 90
                                    ' and `FS_GEO` 1.5 give min(40, 60) = 40, and a spacing of 2
                                    ' then gives 20.
                                    FxWall = Math.Min(FxWall, PULLoutResist / A.FS_GEO(i))
                                Case 2
                                    FxWall = A.PultSTR(i)
                                    ' The ultimate case caps by raw pullout capacity with no
                                    ' factor applied.
                                    FxWall = Math.Min(FxWall, PULLoutResist)
                            End Select
                            FxWall /= A.Spacing
                        End If
                    End If
            End Select

            ' The direct lever-arm moment is formed only when the reinforcement's elevation is
            ' within `GeoTol` of the slip centre's `Y`. `TB_Resist_Moment` is added either way.
            If NormalForceUpwards = False Then
                If Math.Abs(F.Y - A.Elevation) <= GeoTol Then
                    ' `l` is subtracted from a resource integer to scale the cosine-term factor.
                    FunctionOfGETFUcomponent *= (BinaryResources.GetInt(1) - l)
                    ' Sum of the horizontal component times the vertical arm and the vertical
                    ' component times the horizontal arm, with sign. Example: `F.X − BaseOffset` =
                    ' −4, `FxWall` 60 and sin 0.6 give +144 from the second term.
                    MSE_ReinfLEapproachMobLE = (F.Y - A.Elevation) * FunctionOfGETFUcomponent * FxWall * Math.Cos(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + -(F.X - A.BaseOffset) * FxWall * Math.Sin(A.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                End If
                MSE_ReinfLEapproachMobLE += TB_Resist_Moment
            End If 'NormalForceUpwards = False

        End If 'ActiveState
    End Function

    ''' <summary>
    ''' Sums wall resisting moments for stage `i` over every wall flagged active in that stage.
    ''' `MresistWB` is passed as the `FXres` output of each call, so afterwards it holds the value
    ''' from the last active wall only.
    ''' </summary>
    Public Function MresistWalls(ByRef i As Integer, ByVal IsCentral As Integer,
                                 ByRef ReinfTypeC As SlopeSearchSettings, ByRef FDC As SlopeAnalysis, ByRef F As SlipPoint, ByRef GeoTol As Double,
                                 ByRef myProfile As SummaryTableBuilder.DesignSection, ByRef MresistWB As Double, ByRef MyMaterials As SoilCodeDefaults.SoilCodeSet, ByRef FGeo As BoringHelpers.Boring, ByRef MyStages As List(Of EarthPressure.SoilLayer2),
                                 ByRef UseSM As Boolean, ByRef ShearConnectors As FileUtilities.LogFile, ByRef useSF As Boolean, ByRef MyWalls() As WallDesign.Wall, ByRef SlabSoil As CountryLookup.ProjectModel) As Double
        MresistWalls = 0.0#
        For iWall As Integer = BinaryResources.GetInt(1) To myProfile.GetNumberOfWalls() Step BinaryResources.GetInt(0)
            If myProfile.Walls(iWall).Stages(i).fa Then
                ' The wall's `Settings` object is passed as the wall solver. The two component
                ' factors and the normal-direction flag come from resource constants.
                MresistWalls += M_FX_resist_Wall(i, IsCentral, ReinfTypeC, FDC, myProfile.Walls(iWall).Settings, F, GeoTol, myProfile.Walls(iWall).Stages(i), myProfile, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetInt(0) <> 0, MresistWB, iWall, MyMaterials, FGeo, MyStages, UseSM, ShearConnectors, useSF, MyWalls, SlabSoil)
            End If 'is Wall active on slice I,Is
        Next

    End Function


    ''' <summary>
    ''' Finds where the slip base meets wall `MyX`, picks the wall's shear capacity at that node
    ''' and, when needed, integrates soil reaction down the wall. It returns the smaller force per
    ''' spacing times the arm to the slip centre. `FXres` returns that per-spacing force.
    ''' </summary>
    Public Function M_FX_resist_Wall(ByRef i As Integer, ByVal IsCentral As Integer, ByRef ReinfTypeC As SlopeSearchSettings, ByRef FDC As SlopeAnalysis, ByRef F As WallAnalysis.WallSolver, ByRef Fslip As SlipPoint, ByRef GeoTol As Double, ByRef WS As StageListHelpers.StageSettings, ByRef myProfile As SummaryTableBuilder.DesignSection, ByRef FunctionOfGETFUcomponent As Double, ByRef FSTRcomponent As Double, ByRef NormalForceUpwards As Boolean, ByRef FXres As Double, ByRef MyX As Integer, ByRef MyMaterials As SoilCodeDefaults.SoilCodeSet, ByRef FGeo As BoringHelpers.Boring, ByRef MyStages As List(Of EarthPressure.SoilLayer2), ByRef UseSM As Boolean, ByRef ShearConnectors As FileUtilities.LogFile, ByRef useSF As Boolean, ByRef MyWalls() As WallDesign.Wall, ByRef SlabSoil As CountryLookup.ProjectModel) As Double
        ' `FXres` is reset first so that an early miss reports the default rather than a previous
        ' wall's value.
        FXres = BinaryResources.GetDouble(8)
        Dim T As Double, i1 As Integer, iB As Integer, XB As Double, OK As Boolean, FXill As Double, varr1 As Double
        Dim varWall As Double, ShearFromSoilOnly As Boolean, SupportFound As Boolean
        ' `i1` keeps the first slice tagged with this wall. If none matches, `OK` stays false and
        ' both the result and `FXres` are zero.
        For i1 = BinaryResources.GetInt(1) To FDC.Slices.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If FDC.Slices(i1).WallIndex = MyX Then
                OK = BinaryResources.GetInt(0) <> 0
                Exit For
            End If
        Next
        If OK Then
            Dim WTac As Double = myProfile.Walls(MyX).Stages(i).WallTopActive
            Dim WBac As Double = myProfile.Walls(MyX).Stages(i).WallBottomActive
            ' `XB` is the base elevation of that slice. It is used both as the node search
            ' elevation and as the lower end of the moment arm.
            XB = FDC.Slices(i1).BottomLeftY
            ' The intersection must lie within the wall's active top and bottom for this stage,
            ' ends included.
            If Not (XB > WTac Or XB < WBac) Then
                iB = WallDesign.Find_iAtEL(F, XB)
                If iB >= BinaryResources.GetInt(1) Then
                    ' `IsCentral` compared with a resource integer selects the positive or
                    ' negative reserve ratio at node `iB`.
                    If IsCentral = BinaryResources.GetInt(0) Then
                        FXill = F.RES.ReserveRatioPositive(iB, i)
                    Else
                        FXill = F.RES.ReserveRatioNegative(iB, i)
                    End If
                    ' `varWall` scales the capacity; with `UseWallVult` it comes from
                    ' `FS_WallCapacity_Used`. Without `UseWallShear`, `ShearFromSoilOnly` makes
                    ' the final force come from the soil integral alone.
                    If ReinfTypeC.UseWallShear Then
                        varWall = BinaryResources.GetDouble(9)
                        If ReinfTypeC.UseWallVult Then
                            varWall = FS_WallCapacity_Used(DirectCast(myProfile.GetWallSection(MyX, SlabSoil), WallDesign.Wall), myProfile, i, MyMaterials)
                        End If 'A.UseWallShear
                    Else
                        varWall = BinaryResources.GetDouble(9)
                        ShearFromSoilOnly = BinaryResources.GetInt(0) <> 0
                    End If
                    FXill *= varWall
                    SupportFound = BinaryResources.GetInt(1) <> 0
                    ' `T` starts at the first node elevation. It is lowered to the lowest
                    ' elevation of any support active in this stage attached to the wall, counting
                    ' supports ending on it when `UseRightWall` is set. `i1` is reused here, but
                    ' `XB` already holds the slice data needed.
                    T = F.RES.EL(BinaryResources.GetInt(1))
                    If myProfile.Supports2.Count <> 0 Then
                        If myProfile.UseRightWall = False Then
                            For i1 = BinaryResources.GetInt(1) To myProfile.Supports2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                If myProfile.Supports2(i1).WallIndex = MyX AndAlso myProfile.Supports2(i1).IsActive(i) Then
                                    T = Math.Min(myProfile.Supports2(i1).Elevation, T)
                                    SupportFound = BinaryResources.GetInt(0) <> 0
                                End If
                            Next
                        Else
                            For i1 = BinaryResources.GetInt(1) To myProfile.Supports2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                If (myProfile.Supports2(i1).WallIndex = MyX Or myProfile.Supports2(i1).WallIndexEnd = MyX) AndAlso myProfile.Supports2(i1).IsActive(i) Then
                                    T = Math.Min(myProfile.Supports2(i1).Elevation, T)
                                    SupportFound = BinaryResources.GetInt(0) <> 0
                                End If
                            Next
                        End If
                    End If
                    ' When the intersection node sits at or above that lowest support, or ultimate
                    ' wall shear is forced, the capacity alone is used and no soil integration
                    ' runs.
                    If SupportFound AndAlso F.RES.EL(iB) >= T Then
                        T = FXill
                    ElseIf ReinfTypeC.ForceUltimateWallShear Then
                        T = FXill
                    Else
                        T = BinaryResources.GetDouble(8)
                        ' The per-node reaction arrays are sized from the solver's node count.
                        ' Integration runs from `iB` to `ivert`.
                        Dim Fxil(F.NodeCount() + BinaryResources.GetInt(0) - 1) As Double, wFXil(F.NodeCount() + BinaryResources.GetInt(0) - 1) As Double, Nxt As Double, ivert As Integer
                        ivert = F.NodeCount()
                        ' With calculated springs, integration runs to the last node. Otherwise it
                        ' stops at the node nearest the transfer-length elevation from
                        ' `WallTranferLength`.
                        If myProfile.UseSprings And myProfile.Walls(BinaryResources.GetInt(1)).Stages(i).SpringIsCalculated Then
                            ivert = F.NodeCount()
                        Else
                            Nxt = WallTranferLength(i, myProfile, MyX, XB, FGeo, MyStages, MyMaterials, UseSM, ShearConnectors, useSF, MyWalls, SlabSoil)
                            ivert = WallDesign.Find_iAtEL(F, Nxt)
                        End If
                        If myProfile.UseSprings And myProfile.Walls(BinaryResources.GetInt(1)).Stages(i).SpringIsCalculated Then
                            varr1 = BinaryResources.GetDouble(9)
                            ' `varr1` is replaced by the stage's `bu` value before it is passed to
                            ' the spring-result routine.
                            varr1 = myProfile.Walls(MyX).Stages(i).bu 'get resultant shear Force
                            For im As Integer = iB To ivert Step BinaryResources.GetInt(0)
                                ' Each node's `Fxil`/`wFXil` entries are handed to the placement
                                ' routine. They are summed below and would stay zero if it did not
                                ' set them.
                                SoilSpringSetup.Place_TotalWAtIwithFSres(i, F, im, Fxil(im), wFXil(im), F.RES.EL(F.RES.bb(i)), IsCentral, FunctionOfGETFUcomponent, FSTRcomponent, NormalForceUpwards, varr1)
                            Next
                        Else
                            For im As Integer = iB To ivert Step BinaryResources.GetInt(0)
                                SoilSpringSetup.Place_TotalWAtI(i, F, im, Fxil(im), wFXil(im), F.RES.EL(F.RES.bb(i)), IsCentral, FunctionOfGETFUcomponent, FSTRcomponent, NormalForceUpwards)
                            Next

                        End If
                        For i1 = iB To ivert - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            ' Each step adds factor × (`wFXil` at this node + `Fxil` at the next)
                            ' × elevation drop. Example: 10 and 14 over elevations 5 to 3 add 48
                            ' times the resource factor.
                            T += BinaryResources.GetDouble(17) * (wFXil(i1) + Fxil(i1 + BinaryResources.GetInt(0))) * (F.RES.EL(i1) - F.RES.EL(i1 + BinaryResources.GetInt(0)))
                        Next
                        ' Both branches take the magnitude, so the integral's sign never reaches
                        ' the result.
                        If IsCentral <= BinaryResources.GetInt(1) Then
                            T = Math.Abs(T)
                        Else
                            T = Math.Abs(T)
                        End If
                    End If
                    'calculate resistence Moment
                    If ShearFromSoilOnly = False Then
                        ' The wall's scaled capacity and the integrated soil reaction are
                        ' compared, and the smaller one is converted to force per spacing.
                        ' Example: capacity 80, `T` 50 and spacing 2 give 25.
                        FXill = Math.Min(FXill, T)
                        FXill /= F.Spacing
                    Else
                        FXill = T / F.Spacing
                    End If
                    ' The arm runs from the slip-centre `Y` down to the intersection elevation.
                    ' Example: 25 × (30 − 18) = 300.
                    M_FX_resist_Wall = FXill * (Fslip.Y - XB)
                End If
            End If
        End If
        FXres = FXill
    End Function

    ''' <summary>
    ''' Returns the factor applied to wall shear capacity for stage `i`. It starts from a resource
    ''' default and is overridden by the wall's own factor, then by the load case factor if that is
    ''' enabled. It returns early when the wall's concrete or steel design code flag is set.
    ''' Otherwise the wall type and steel code decide the result.
    ''' </summary>
    Public Function FS_WallCapacity_Used(ByRef Wall1 As WallDesign.Wall, ByRef FDC As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef MyStages As SoilCodeDefaults.SoilCodeSet) As Double
        Dim iStage As Integer, WasConsidered As Boolean, PusedFact As Double, STeelType As String
        iStage = i

        FS_WallCapacity_Used = BinaryResources.GetDouble(9)

        If FDC.Walls(BinaryResources.GetInt(1)).Stages(iStage).UseWallFS Then FS_WallCapacity_Used = FDC.Walls(BinaryResources.GetInt(1)).Stages(iStage).FS_STR_Wall
        ' The case-level factor is applied second, so it wins when both flags are on.
        If MyStages.Cases(BinaryResources.GetInt(1)).UseWallFS Then FS_WallCapacity_Used = MyStages.Cases(BinaryResources.GetInt(1)).F_Wall

        If WallDesign.WallUsesRConcrete(Wall1, WasConsidered, PusedFact, FDC.ProjectInfo, BinaryResources.GetInt(1)) Then
            If SlabDesign.MaterialCodes(FDC.ConcCodeIndex).g Then Return FS_WallCapacity_Used
        Else
            ' A `SteelOptimizer` is created only to ask whether the wall is steel and to look up
            ' its code record.
            Dim St1 As New SteelDesignModule.SteelOptimizer
            If St1.WallUsesSteel(Wall1, PusedFact, STeelType) Then
                If SteelCodes.CodeRecords(FDC.MySteelCode).m Then Return FS_WallCapacity_Used
            End If
        End If
        ' Only an unreinforced wall of type 0, 2 or 3 under steel code 0 changes the result. Every
        ' other path, including the type 1 and type 5 branches, returns the factor chosen above.
        Select Case Wall1.WallType
            Case 0, 2, 3
                If Not Wall1.UseReinforcement Then
                    Select Case FDC.MySteelCode

                        Case 1
                            Return FS_WallCapacity_Used
                        Case 2
                            Return FS_WallCapacity_Used
                        Case 3
                            Return FS_WallCapacity_Used
                        Case 4
                            Return FS_WallCapacity_Used
                        Case 5
                            Return FS_WallCapacity_Used
                        Case 0
                            ' This is the strength ratio of the code record at the resource index
                            ' to the section's current code. Example: strengths 345 and 250 give
                            ' 1.38.
                            FS_WallCapacity_Used = SteelCodes.CodeRecords(BinaryResources.GetInt(0)).Strength / SteelCodes.CodeRecords(FDC.MySteelCode).Strength
                            Return FS_WallCapacity_Used
                        Case Else
                            Return FS_WallCapacity_Used
                    End Select
                End If

            Case 1     'CIRCULAR
                Select Case FDC.MySteelCode

                    Case 1

                    Case 2

                    Case 3

                    Case 4

                    Case 5

                    Case 0
                        Dim Rv As Double = SteelCodes.CodeRecords(BinaryResources.GetInt(0)).Strength / SteelCodes.CodeRecords(FDC.MySteelCode).Strength

                    Case Else
                        Return FS_WallCapacity_Used
                End Select
            Case 5
                Select Case FDC.MySteelCode

                    Case 0
                    Case 1
                        Return FS_WallCapacity_Used
                    Case 2
                        Return FS_WallCapacity_Used
                    Case 3
                        Return FS_WallCapacity_Used
                    Case 4
                        Return FS_WallCapacity_Used
                    Case 5
                        Return FS_WallCapacity_Used
                    Case Else
                        Return FS_WallCapacity_Used
                End Select
                Dim Rv As Double = SteelCodes.CodeRecords(BinaryResources.GetInt(0)).Strength / SteelCodes.CodeRecords(FDC.MySteelCode).Strength

            Case 6
            Case 7
        End Select
    End Function

    ''' <summary>
    ''' Returns the wall's boundary stress at the node where the slip base crosses it, divided by
    ''' spacing. `XX` receives the first slice tagged with wall `IsCentral`, or −1 if there is none.
    ''' It is set even when the elevation check later fails. An inactive base wall returns the
    ''' resource default.
    ''' </summary>
    Public Function FZ_resist_Wall(ByRef i As Integer, ByRef a As SlopeAnalysis, ByRef F As WallAnalysis.WallSolver, ByRef FDC As SummaryTableBuilder.DesignSection, ByRef IsCentral As Integer, ByRef MyStages As SoilCodeDefaults.SoilCodeSet, ByRef XX As Integer) As Double
        Dim OK As Boolean, Yw As Double, Ymineq As Double
        XX = -1
        Dim i11 As Integer
        If FDC.BaseWallIsActive(IsCentral, i) = False Then
            FZ_resist_Wall = BinaryResources.GetDouble(8)
        Else
            FZ_resist_Wall = BinaryResources.GetDouble(8)
            Dim eq As Double, Xil As Integer
            For i11 = BinaryResources.GetInt(1) To a.Slices.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If a.Slices(i11).WallIndex = IsCentral Then
                    XX = i11
                    OK = BinaryResources.GetInt(0) <> 0
                    Exit For
                End If
            Next
            If OK Then
                ' Only the two resource-indexed walls supply active limits. Any other `IsCentral`
                ' leaves both at zero, so only an elevation of exactly zero passes.
                Select Case IsCentral
                    Case 0
                        Yw = FDC.Walls(BinaryResources.GetInt(1)).Stages(i).WallTopActive
                        Ymineq = FDC.Walls(BinaryResources.GetInt(1)).Stages(i).WallBottomActive
                    Case BinaryResources.GetInt(0)
                        Yw = FDC.Walls(BinaryResources.GetInt(0)).Stages(i).WallTopActive
                        Ymineq = FDC.Walls(BinaryResources.GetInt(0)).Stages(i).WallBottomActive
                End Select
                eq = a.Slices(i11).BottomLeftY
                If Not (eq > Yw Or eq < Ymineq) Then
                    Xil = WallDesign.Find_iAtEL(F, eq)
                    If Xil >= BinaryResources.GetInt(1) Then
                        ' `Find_iAtEL` must return a node at or above the resource threshold.
                        ' Otherwise the default stays.
                        FZ_resist_Wall = F.StressBd(Xil, i) / F.Spacing
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' For each wall active at stage `i`, gets its vertical force and its slice index. The force,
    ''' divided by a resource constant, is added to `ExternalForceB` of the slices on both sides
    ''' rather than the crossed slice itself.
    ''' </summary>
    Public Sub PlaceWallFZcomponentsOnSlices(ByRef i As Integer, ByRef a As SlopeAnalysis, ByRef FDC As SummaryTableBuilder.DesignSection, ByRef MyStages As SoilCodeDefaults.SoilCodeSet)
        Dim Lf As Double, XXil As Integer

        For IsCentral As Integer = BinaryResources.GetInt(1) To FDC.GetNumberOfWalls() Step BinaryResources.GetInt(0)
            If FDC.BaseWallIsActive(IsCentral, i) = False Then Continue For
            ' `XXil` is reset so that a wall with no matching slice cannot reuse the previous
            ' wall's index.
            XXil = -1
            Lf = FZ_resist_Wall(i, a, FDC.Walls(IsCentral).Settings, FDC, IsCentral, MyStages, XXil)
            ' Only strictly interior slices qualify, so both neighbours exist. A wall at the first
            ' or last slice adds nothing.
            If XXil > BinaryResources.GetInt(1) And XXil < a.Slices.GetUpperBound(BinaryResources.GetInt(1)) Then 'Place it to adjacent slice
                a.Slices(XXil - BinaryResources.GetInt(0)).ExternalForceB += Lf / BinaryResources.GetDouble(11)
                a.Slices(XXil + BinaryResources.GetInt(0)).ExternalForceB += Lf / BinaryResources.GetDouble(11)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sums each nail's `Mbishop_ResShear` for this analysis, stage and slip centre, then divides
    ''' by the load case resistance factor. With no nails, the result stays zero and no division
    ''' happens.
    ''' </summary>
    Public Function Mresist_SoilNailFacigns(ByRef FDC As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef F As SlipPoint, ByRef MyStages As SoilCodeDefaults.SoilCodeSet) As Double
        If FDC.Nails.Count <> 0 Then
            ' An exception from any nail ends the loop without error. The partial sum is kept and
            ' still divided.
            Try
                For c As Integer = BinaryResources.GetInt(1) To FDC.Nails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Mresist_SoilNailFacigns += FDC.Nails(c).Mbishop_ResShear(Me, i, F)
                Next
            Catch ex As Exception

            End Try
            Mresist_SoilNailFacigns /= MyStages.Cases(BinaryResources.GetInt(1)).F_RES
        End If
    End Function

    ''' <summary>
    ''' Creates the two pens, widens only `PenBlack`, delegates to the overload that takes pens, and
    ''' disposes both pens after drawing returns.
    ''' </summary>
    Public Sub Draw_SlipSlices(ByRef g As System.Drawing.Graphics, ByRef FDC As SlopeAnalysis, ByRef Gra As GraphDrawing2.GraphSettings, ByVal XA As Double, ByVal Y As Double,
                             ByRef DocolorAase As Boolean, ByRef DoColorTheta As Boolean, ByRef DocolorStresses As Boolean,
                             ByRef DoColorW As Boolean, ByRef DoColorSuMob As Boolean, ByRef DoColorWper As Boolean)
        Dim PenBlack As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black), PenBlue As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black)
        PenBlack.Width = BinaryResources.GetFloat(2)
        Draw_SlipSlices(g, FDC, Gra, XA, Y, DocolorAase, DoColorTheta, DocolorStresses, DoColorW, DoColorSuMob, DoColorWper, PenBlack, PenBlue)
        PenBlack.Dispose()
        PenBlue.Dispose()

    End Sub

End Class

End Module
