' Copies per-case wall results into a solver's node-by-case result arrays, and turns section
' envelopes into moment check ratios and capacities for wall elements. Copy_Results_ToWall resizes
' the solver's result arrays. It then either transposes the supplied case-by-station tables onto
' them or resamples them by interpolation onto an evenly spaced set of node levels.
' Concrete_Pile_Mcapacity builds one concrete section per entry of T.Diaphragm and derives each
' section's allowable moments from its envelope. It then writes StressCheckM, StressCheck and the
' two capacity arrays of wa for each non-excluded element of one load block. A GFRP-limited path
' adds a cracking-moment bound to those ratios.
Imports System.Math

Partial Module WallDesign

#Region "Wall Spring"

    ''' <summary>
    ''' The input tables are indexed (case, station), and the solver arrays are filled as (node,
    ''' case). jSlab is the last station of waLEL, and jWall is the last case in wallM.
    ''' </summary>
    Public Sub Copy_Results_ToWall(ByRef A As WallAnalysis.WallSolver,
                                       ByRef wallM(,) As Double, ByRef waLEL() As Double, ByRef walviRC(,) As Double,
                                       ByRef walvjRC(,) As Double, ByRef walNRC(,) As Double,
                                       ByVal UpdateWallDimension As Boolean,
                             ByRef WallCases As List(Of StageListHelpers.StageSettings),
                             ByVal isEXCEL As Boolean,
                             ByRef Proj As SummaryTableBuilder.DesignSection, ByRef flag As Integer,
                             ByRef WallProj As WallAnalysis.RetainingWall, ByRef Corr As CountryLookup.ProjectModel)

        Dim jWall, iWall, j As Integer, jVI As Double
        Dim iSlab, jSlab As Integer
        Dim Load(), waLE(), WaLE_VI(), WaLE_VJ() As Double
        iSlab = 0
        ' jVI starts from a resource constant and is reused as the scratch value that each
        ' interpolation result passes through before being stored.
        jVI = BinaryResources.GetDouble(8)
        jWall = wallM.GetUpperBound(0)
        If UpdateWallDimension = True Then
            ' The cap is read before any ReDim below, so it limits the cases to the column count
            ' the solver's moment array had on entry.
            jWall = Min(A.RES.Moment.GetUpperBound(1), jWall)
        End If
        jSlab = waLEL.GetUpperBound(0)

        Dim WallVIEL(,), WallVJEL(,) As Double
        If isEXCEL = False Then
            ' The two capacity arrays are copied out before the redimension call and the resizes,
            ' and copied back afterwards, so the capacities present on entry are put back.
            Array_Copy(A.RES.CapacityPositive, WallVIEL, jSlab)
            Array_Copy(A.RES.CapacityNegative, WallVJEL, jSlab)
            RedimensionWallParameters(A, jWall, Proj, False, -1, flag, WallProj, Corr)
            ' Only ElementLengths keeps its contents. Every plain ReDim below gives a zero-filled
            ' (jSlab+1) by (jWall+1) array.
            ReDim Preserve A.RES.ElementLengths(jSlab)
            ReDim A.RES.Moment(jSlab, jWall)
            ReDim A.RES.Displacement(jSlab, jWall)
            ReDim A.RES.ShearI(jSlab, jWall)
            ReDim A.RES.ShearJ(jSlab, jWall)
            ReDim A.RES.Strain(jSlab, jWall)
            ReDim A.RES.Curvature(jSlab, jWall)
            ReDim A.DisplacementDx(jSlab, jWall)
            ReDim A.SoilStressAq(jSlab, jWall)
            Array_Copy(WallVIEL, A.RES.CapacityPositive, jSlab)
            Array_Copy(WallVJEL, A.RES.CapacityNegative, jSlab)

            ' This is a straight transpose with one solver node per input station. Displacement,
            ' Strain and Curvature keep the zeros from the ReDim, while DisplacementDx and
            ' SoilStressAq both receive walNRC.
            For iSlab = 0 To jSlab
                A.RES.ElementLengths(iSlab) = waLEL(iSlab)
                For j = 0 To jWall
                    A.RES.Moment(iSlab, j) = wallM(j, iSlab)
                    A.RES.ShearI(iSlab, j) = walviRC(j, iSlab)
                    A.RES.ShearJ(iSlab, j) = walvjRC(j, iSlab)
                    A.DisplacementDx(iSlab, j) = walNRC(j, iSlab)
                    A.SoilStressAq(iSlab, j) = walNRC(j, iSlab)
                Next j
            Next iSlab
        Else
            ' In this branch the node count comes from the solver rather than from the input, so
            ' the results are resampled onto the solver's own node levels.
            Dim jSlabWall As Integer = A.NodeCount()
            Dim WallVIEL_copy(,), WallVJEL_copy(,) As Double
            Array_Copy(A.RES.CapacityPositive, WallVIEL_copy, jSlabWall)
            Array_Copy(A.RES.CapacityNegative, WallVJEL_copy, jSlabWall)
            RedimensionWallParameters(A, jWall, Proj, False, -1, flag, WallProj, Corr)
            ReDim Preserve A.RES.ElementLengths(jSlabWall)
            ' The levels run evenly from waLEL(0) to waLEL(jSlab). For example, with waLEL(0)=10,
            ' waLEL(jSlab)=2 and jSlabWall=4, dEL=8 and the levels are 10, 8, 6, 4, 2.
            Dim dEL As Double = waLEL(0) - waLEL(jSlab)
            For j = 0 To jSlabWall
                A.RES.ElementLengths(j) = waLEL(0) - dEL * j / jSlabWall
            Next
            Array_Copy(WallVIEL_copy, A.RES.CapacityPositive, jSlabWall)
            Array_Copy(WallVJEL_copy, A.RES.CapacityNegative, jSlabWall)
            ReDim A.RES.Moment(jSlabWall, jWall)
            ReDim A.RES.Displacement(jSlabWall, jWall)
            ReDim A.RES.ShearI(jSlabWall, jWall)
            ReDim A.RES.ShearJ(jSlabWall, jWall)
            ReDim A.RES.Strain(jSlabWall, jWall)
            ReDim A.RES.Curvature(jSlabWall, jWall)
            ReDim A.DisplacementDx(jSlabWall, jWall)
            ' These scratch rows hold one case's column of each input table at a time.
            ReDim Load(jSlab)
            ReDim waLE(jSlab)
            ReDim WaLE_VI(jSlab)
            ReDim WaLE_VJ(jSlab)

            ' Each case is processed independently: its column is extracted, then every node level
            ' is evaluated against the input stations.
            For iWall = 0 To jWall
                For j = 0 To jSlab
                    Load(j) = wallM(iWall, j)
                    waLE(j) = walNRC(iWall, j)
                    WaLE_VI(j) = walviRC(iWall, j)
                    WaLE_VJ(j) = walvjRC(iWall, j)
                Next j
                ' The station index is reset to 0 for each case, so every case's search starts
                ' from the first input station.
                iSlab = 0
                For j = 0 To jSlabWall
                    ' After a True return, iSlab and iSlab+1 are used as the stations that bracket
                    ' the node level. On a False return the node keeps the zero left by the ReDim
                    ' for all four quantities.
                    If Find_VALatX(waLEL, Load, A.RES.ElementLengths(j), jVI, iSlab) = True Then
                        A.RES.Moment(j, iWall) = jVI
                        ' Shears and DisplacementDx are evaluated at the node level between the
                        ' two bracketing stations found by the moment lookup, reusing the same
                        ' iSlab.
                        jVI = Find_VALinBetweenX(A.RES.ElementLengths(j), waLEL(iSlab), WaLE_VI(iSlab), waLEL(iSlab + 1), WaLE_VI(iSlab + 1))
                        A.RES.ShearI(j, iWall) = jVI
                        jVI = Find_VALinBetweenX(A.RES.ElementLengths(j), waLEL(iSlab), WaLE_VJ(iSlab), waLEL(iSlab + 1), WaLE_VJ(iSlab + 1))
                        A.RES.ShearJ(j, iWall) = jVI
                        jVI = Find_VALinBetweenX(A.RES.ElementLengths(j), waLEL(iSlab), waLE(iSlab), waLEL(iSlab + 1), waLE(iSlab + 1))
                        A.DisplacementDx(j, iWall) = jVI
                    End If
                Next j
                'CHECK IF WE NEED TO DEACTIVATE BASE WALL STR ABOVE or below CURRENT WALL top/bottom
                Try
                    ' Any exception, including one from indexing an empty anchor collection, is
                    ' caught and discarded, so the remaining cases are still processed.
                    Proj.Anchors(0).DeactivateBaseWallSTRaboveCurrentWallTop(iWall, A, Proj.Anchors, flag)
                Catch ex As Exception
                End Try
            Next iWall
        End If
    End Sub

    ''' <summary>
    ''' Only column FEnblockIndex of wa's element arrays is written, and elements flagged Excluded
    ''' are left untouched. Each element reads its section's values through wa.SlabIndex(EN).
    ''' </summary>
    Public Sub Concrete_Pile_Mcapacity(ByVal FEnblockIndex As Integer,
                                    ByRef wa As WallAnalysis3.WallSection,
                                    ByVal MNblock() As Double, ByRef MuC() As MaterialRoutines.Material,
                                    ByRef MuT() As MaterialRoutines.Material, ByRef Proj As SummaryTableBuilder.DesignSection,
                                    ByRef DesignStandard As ConcreteCodeDefaults.ConcreteCode, ByRef DCR_Mmaxwall As Double, ByRef T As Wall, ByRef extractedRebar_D As Double,
                                    ByRef UseGFRP As Boolean, ByRef CC As ProjectInfoHelper.ProjectInfo2)
        Dim NewlyGeneratedConcreteSection As New ShearDesign.ShearCalculator
        Dim ConcCode As Integer = Proj.ConcCodeIndex
        Dim StandardIndex As Integer
        ' For any standard other than ACI, StandardIndex ends as 0.
        If DesignStandard.IsACI Then
            StandardIndex = BinaryResources.GetInt(3)
        ElseIf DesignStandard.IsEC2 Then
            StandardIndex = 0
        Else
            DesignStandard.IsCSA()
        End If
        NewlyGeneratedConcreteSection.LastStatus = StandardIndex
        NewlyGeneratedConcreteSection.BarCount3 = ConcCode
        ' The section, envelope and allowable moment arrays all have one entry per T.Diaphragm
        ' entry, and they are indexed by wa.SlabIndex.
        Dim jWall As Integer = T.Diaphragm.GetUpperBound(0)
        Dim rcontinuum(jWall) As SectionModule.ConcreteSection
        Dim BEnvelope(jWall) As SectionAnalysis.SectionState
        Dim MdcrAll(jWall), Mdncr(jWall) As Double
        Dim UsePileTopAsTheDesignReinforcingLevel As Integer = BinaryResources.GetInt(15)
        ' The resource-supplied reinforcing-level setting is forced to 0 for the wall type class
        ' matching this index.
        If T.WallTypeClassIndex = BinaryResources.GetInt(37) Then
            UsePileTopAsTheDesignReinforcingLevel = 0
        End If
        Set_Dummy_ConcreteSectionsFromWall(NewlyGeneratedConcreteSection, T, rcontinuum, ConcCode, False, UsePileTopAsTheDesignReinforcingLevel, False, CC)
        For iWall = 0 To jWall
            BEnvelope(iWall) = New SectionAnalysis.SectionState
            ' The envelope must be generated before its strains and capacities are copied into the
            ' section, because DetermineAllowableMomentsFromEnvelope reads them from there.
            BEnvelope(iWall).SetFromConcreteSection(rcontinuum(iWall), BinaryResources.GetDouble(8), True, True, True, 0, True, 1, MuC, MuT, CC)
            BEnvelope(iWall).GenerateEnvelope(MuT, MuC, rcontinuum(iWall), SlabDesign.MaterialCodes(ConcCode), extractedRebar_D, CC, False, False, BinaryResources.GetDouble(8))
            Array_Copy(BEnvelope(iWall).Strains, rcontinuum(iWall).AxialLoads, BinaryResources.GetDouble(3))
            Array_Copy(BEnvelope(iWall).Capacities, rcontinuum(iWall).BarDiametersY, BinaryResources.GetDouble(3))
            SectionModule.DetermineAllowableMomentsFromEnvelope(rcontinuum(iWall), MdcrAll(iWall), Mdncr(iWall), BinaryResources.GetDouble(8), True)
        Next
        ' GFRparameter is filled only when the wall uses GFRP and the UseGFRP argument is False.
        ' Otherwise it stays zero and GFRPApplied stays False, which selects the first branch.
        Dim GFRparameter() As Double = New Double(jWall) {}
        Dim GFRPApplied As Boolean
        If T.UseGFRP And UseGFRP = False Then
            For iWall = 0 To jWall
                GFRparameter(iWall) = CDbl(CodeSettings.CodeSetting.AASHTO_MinFactoredMoment_FromConcCracking(MuC, rcontinuum(iWall), Proj.ProjectInfo, BinaryResources.GetDouble(8)))
            Next
            GFRPApplied = True
        End If
        Dim Pnt, Mncomp, PosNeg, PosNegEndEccentricity As Double
        If GFRPApplied = False Then
            For EN = 0 To wa.GetElementUpperBound()
                If Not wa.Excluded(EN, FEnblockIndex) Then
                    ' mDCR and mddDCR_Center start as the section's two allowable moments from the
                    ' envelope pass.
                    Dim mDCR As Double = MdcrAll(wa.SlabIndex(EN)), mddDCR_Center As Double = Mdncr(wa.SlabIndex(EN))
                    wa.StressCheckM(EN, FEnblockIndex) = WALL_STR_CHECK(wa.Moment(EN, FEnblockIndex), mDCR, mddDCR_Center, DCR_Mmaxwall)
                    wa.StressCheck(EN, FEnblockIndex) = wa.StressCheckM(EN, FEnblockIndex) ''cap ratio of spring reaction by spring strength
                    ' When MNblock(EN) differs from the resource constant, the allowable moments
                    ' are recomputed for this element's load. A combined ratio Pnt3 is then
                    ' formed, and StressCheck becomes the larger of it and the moment-only ratio.
                    If MNblock(EN) <> BinaryResources.GetDouble(8) Then
                        Dim Pnt3 As Double

                        SectionModule.DetermineAllowableMomentsFromEnvelope(rcontinuum(wa.SlabIndex(EN)), mDCR, mddDCR_Center, MNblock(EN), True)
                        'STRENGTHASIS based on local positive/negative moment and Mnblock:strength as is/out of plane/
                        If wa.Moment(EN, FEnblockIndex) <> BinaryResources.GetDouble(8) Then
                            wa.StressCheckM(EN, FEnblockIndex) = WALL_STR_CHECK(wa.Moment(EN, FEnblockIndex), mDCR, mDCR, DCR_Mmaxwall)
                            rcontinuum(jWall).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(rcontinuum(wa.SlabIndex(EN)), Pnt, Mncomp, PosNeg, PosNegEndEccentricity, wa.Moment(EN, FEnblockIndex), MNblock(EN), False)
                            Try
                                ' Pnt3 is the magnitude of the demand pair (moment, MNblock) over
                                ' the magnitude of the capacity pair (Pnt, Mncomp), scaled by
                                ' DCR_Mmaxwall. The exponent comes from a resource value.
                                Pnt3 = DCR_Mmaxwall * Sqrt(wa.Moment(EN, FEnblockIndex) ^ BinaryResources.GetDouble(11) + MNblock(EN) ^ BinaryResources.GetDouble(11)) / Sqrt(Pnt ^ BinaryResources.GetDouble(11) + Mncomp ^ BinaryResources.GetDouble(11))
                            Catch ex As Exception
                                Pnt3 = BinaryResources.GetDouble(88)
                            End Try
                        Else
                            wa.StressCheckM(EN, FEnblockIndex) = BinaryResources.GetDouble(8)
                            rcontinuum(jWall).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(rcontinuum(wa.SlabIndex(EN)), Pnt, Mncomp, PosNeg, PosNegEndEccentricity, wa.Moment(EN, FEnblockIndex), MNblock(EN), False)
                            ' With the moment equal to the resource constant, only the MNblock
                            ' component is compared, against Pnt.
                            Pnt3 = DCR_Mmaxwall * Abs(MNblock(EN) / Pnt)
                        End If
                        wa.StressCheck(EN, FEnblockIndex) = Max(wa.StressCheckM(EN, FEnblockIndex), Pnt3)
                    End If
                    ' Capacities are stored as allowable moment over DCR_Mmaxwall. For example,
                    ' mDCR=120, mddDCR_Center=90 and DCR_Mmaxwall=1.2 give Negative 100 and
                    ' Positive 75 with user rebars. Without user rebars both are 100.
                    If rcontinuum(wa.SlabIndex(EN)).UseUserRebars = True Then
                        wa.CapacityNegative(EN, FEnblockIndex) = mDCR / DCR_Mmaxwall
                        wa.CapacityPositive(EN, FEnblockIndex) = mddDCR_Center / DCR_Mmaxwall
                    Else
                        wa.CapacityNegative(EN, FEnblockIndex) = mDCR / DCR_Mmaxwall
                        wa.CapacityPositive(EN, FEnblockIndex) = mDCR / DCR_Mmaxwall
                    End If
                End If
            Next EN
        Else
            For EN = 0 To wa.GetElementUpperBound()
                ' ThisFaceDCR equals DCR_Mmaxwall for each element at the start of its iteration.
                Dim ThisFaceDCR = DCR_Mmaxwall  'reset the ratio parameter per element
                If Not wa.Excluded(EN, FEnblockIndex) Then
                    Dim mDCR As Double = MdcrAll(wa.SlabIndex(EN)), mddDCR_Center As Double = Mdncr(wa.SlabIndex(EN))
                    If rcontinuum(wa.SlabIndex(EN)).UseUserRebars = True Then
                        wa.StressCheckM(EN, FEnblockIndex) = WALL_STR_CHECK(wa.Moment(EN, FEnblockIndex), mDCR, mddDCR_Center, ThisFaceDCR)
                    Else
                        wa.StressCheckM(EN, FEnblockIndex) = WALL_STR_CHECK(wa.Moment(EN, FEnblockIndex), mDCR, mDCR, ThisFaceDCR)
                    End If
                    wa.StressCheck(EN, FEnblockIndex) = wa.StressCheckM(EN, FEnblockIndex) ''cap ratio of spring reaction by spring strength
                    If MNblock(EN) <> BinaryResources.GetDouble(8) Then
                        Dim Pnt3 As Double
                        SectionModule.DetermineAllowableMomentsFromEnvelope(rcontinuum(wa.SlabIndex(EN)), mDCR, mddDCR_Center, MNblock(EN), True)
                        'STRENGTHASIS based on local positive/negative moment and Mnblock:strength as is/out of plane/
                        wa.StressCheckM(EN, FEnblockIndex) = WALL_STR_CHECK(wa.Moment(EN, FEnblockIndex), mDCR, mDCR, ThisFaceDCR)
                        rcontinuum(jWall).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(rcontinuum(wa.SlabIndex(EN)), Pnt, Mncomp, PosNeg, PosNegEndEccentricity, wa.Moment(EN, FEnblockIndex), MNblock(EN), False)
                        Try
                            ' Unlike the first branch, each component here is normalised by its
                            ' own capacity before combining: moment by Mncomp and MNblock by Pnt.
                            Pnt3 = DCR_Mmaxwall * Sqrt((wa.Moment(EN, FEnblockIndex) / Mncomp) ^ BinaryResources.GetDouble(11) + (MNblock(EN) / Pnt) ^ BinaryResources.GetDouble(11))
                        Catch ex As Exception
                            Pnt3 = BinaryResources.GetDouble(88)
                        End Try
                        wa.StressCheck(EN, FEnblockIndex) = Max(wa.StressCheckM(EN, FEnblockIndex), Pnt3)
                    End If
                    ' CapacityPositive here is still the value wa held before this element's
                    ' capacities are rewritten below. For example, GFRparameter=50,
                    ' CapacityPositive=120 and DCR_Mmaxwall=1.2 give a bound of Min(50, 100)=50. A
                    ' moment of 60 then gives ForcedCheck=1.2.
                    If Abs(wa.Moment(EN, FEnblockIndex)) > Min(GFRparameter(wa.SlabIndex(EN)), (wa.CapacityPositive(EN, FEnblockIndex) / DCR_Mmaxwall)) Then
                        Dim ForcedCheck As Double = Abs(wa.Moment(EN, FEnblockIndex)) / Min(GFRparameter(wa.SlabIndex(EN)), (wa.CapacityPositive(EN, FEnblockIndex) / DCR_Mmaxwall))
                        If Double.IsNaN(ForcedCheck) Then
                            ForcedCheck = BinaryResources.GetDouble(88)
                        End If
                        ' The forced ratio can only raise StressCheck, but it replaces
                        ' StressCheckM outright.
                        wa.StressCheck(EN, FEnblockIndex) = Max(wa.StressCheck(EN, FEnblockIndex), ForcedCheck)
                        wa.StressCheckM(EN, FEnblockIndex) = ForcedCheck
                    End If
                    ' This check runs after the positive one, so when both bounds are exceeded,
                    ' StressCheckM ends with the negative-side ratio.
                    If Abs(wa.Moment(EN, FEnblockIndex)) > Min(GFRparameter(wa.SlabIndex(EN)), (wa.CapacityNegative(EN, FEnblockIndex) / DCR_Mmaxwall)) Then
                        Dim ForcedCheck As Double = Abs(wa.Moment(EN, FEnblockIndex)) / Min(GFRparameter(wa.SlabIndex(EN)), (wa.CapacityNegative(EN, FEnblockIndex) / DCR_Mmaxwall))
                        If Double.IsNaN(ForcedCheck) Then
                            ForcedCheck = BinaryResources.GetDouble(88)
                        End If
                        wa.StressCheck(EN, FEnblockIndex) = Max(wa.StressCheck(EN, FEnblockIndex), ForcedCheck)
                        wa.StressCheckM(EN, FEnblockIndex) = ForcedCheck
                    End If
                    ' The capacities are written last, after both bound checks have read the
                    ' earlier values.
                    If rcontinuum(wa.SlabIndex(EN)).UseUserRebars = True Then
                        wa.CapacityNegative(EN, FEnblockIndex) = mDCR / ThisFaceDCR
                        wa.CapacityPositive(EN, FEnblockIndex) = mddDCR_Center / ThisFaceDCR
                    Else
                        wa.CapacityNegative(EN, FEnblockIndex) = mDCR / ThisFaceDCR
                        wa.CapacityPositive(EN, FEnblockIndex) = mDCR / ThisFaceDCR
                    End If
                End If
            Next EN
        End If
    End Sub

#End Region
End Module
