' Builds and writes, for one analysis stage, a slab-on-piles model of a pile group, and computes
' the per-pile, per-stage group interaction factors that such a model consumes.
' CalculatePXPYlateralInteractionFactors and CalculatePZaxialInteractiorFactors fill arrays of
' LoadSeries indexed by pile, each Values list holding one factor per stage; the lateral ones come
' from GenerateLateralInteractionListForPilesAllStages and its per-stage helper.
' PerformPYAnalysisPilegroupLORNETIA reads such arrays at the pile index and at the stage index
' SerialKey, scales each pile's springs, and builds one pile model per pile. It then attaches the
' pile models and their plan coordinates to a new slab model on the footing, applies loads, mesh,
' material and optional raft springs, and writes the model file. The factor arrays must be filled
' before that method runs, and each must follow the order of theFooting.Piles.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Every per-pile argument (Piles, xlsSoils, LoadingGroups, TrapeziodalLoadingGroups and
        ''' the UserCode arrays) is read with the same loop index as theFooting.Piles, so each must
        ''' hold at least as many entries as the footing has piles. SerialKey indexes the stage in
        ''' every per-stage list. The method assigns a fresh SoilProfile to theFooting, so any slab
        ''' model left there by an earlier call is replaced.
        ''' </summary>
        Public Sub PerformPYAnalysisPilegroupLORNETIA(ByRef theFooting As FootingModule.Footing, ByRef OpenSeesModelName As String, ByRef SerialKey As Integer, ByRef BRAISmesh As HelixPile.NodeLORNETIA,
                                       ByRef nli As Integer, ByVal PerformLateralAnalysis As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Piles As List(Of FootingModule.FootingPile),
                                   ByRef xlsSoils As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef LoadingGroups As List(Of Loads.LoadGroup), ByRef TrapeziodalLoadingGroups As List(Of SummaryTableBuilder.LoadCalculator),
                                            ByRef UserCodePX() As LoadAnalysis.LoadSeries, ByRef UserCodePY() As LoadAnalysis.LoadSeries, ByRef UserCodePZ() As LoadAnalysis.LoadSeries, ByRef UserCodeMX_Plan() As LoadAnalysis.LoadSeries,
                                            ByRef UserCodeMY_Plan() As LoadAnalysis.LoadSeries, ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                        ByRef ProfileSummary As SoilStressUpdater.SettlementCalculator, ByRef LateralKpileCap As Double, ByRef TreatAsPileRaft As Boolean, ByRef NpileX As Integer, ByRef NpileY As Integer, ByRef Nslab_X As Integer, ByRef Nslab_Y As Integer, ByRef iStageLateral As Integer, ByRef RakIndex As Integer, ByRef iDirection As Integer, ByRef project As CountryLookup.ProjectModel)


            ' vPath and hPath are filled by GeneratePathPTS before the mesh is built, and the mesh
            ' nodes read them in reverse index order.
            Dim vPath() As Double
            Dim hPath() As Double
            ' Never assigned here, so it is passed to Water_EL at the Integer default of zero.
            Dim waterOption As Integer
            ' Never assigned here, so it reaches addraftpropertiesAtEachPT at the Double default
            ' of zero.
            Dim pileRaftK As Double

            ' Holds one model per pile in pile order; DefineSlabandPiles pairs entry i with entry
            ' i of the coordinate lists built below.
            Dim pileModels As New List(Of PileAnalysisModule2.PileModel)


            ' The redundancy flag is reset on each pile only when the pile count exceeds a
            ' resource threshold, and this happens before any pile model is built.
            If theFooting.Piles.Count > BinaryResources.GetInt(0) Then
                For lc1 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    theFooting.Piles(lc1).Element.MyPile.IsNotRedundant = BinaryResources.GetInt(0) <> 0
                Next
            End If



            ' The code set starts from defaults and is then filled by Return_TempUserCode for the
            ' current user code index; it supplies the earthquake factors, the load scale and the
            ' F_RES value passed to the model writer.
            Dim myCode As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(myCode)

            designSection.Return_TempUserCode(SerialKey, designSection.Return_UserCodeIndex(), myCode)


            ' These three stage values later decide whether earthquake loads are applied to the
            ' slab.
            Dim eqx As Double = designSection.Return_EQx(SerialKey, myCode)
            Dim eqy As Double = designSection.Return_EQy(SerialKey, myCode)
            Dim eqz As Double = designSection.Return_EQz(SerialKey, myCode)


            ' Runs once, before the per-pile loop, and only for footings treated as a pile raft.
            If theFooting.TreatAsPileRaft Then SetFreeLengthForInternalPilesAuto(SerialKey, theFooting, designSection, soilLayers, UserCodePY, project)
            For lc1 As Integer = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                ' Lateral p-y factors for this pile come from the UserCodePX series, scaled with
                ' the pile length.
                AdjustPYfactorsForLatAnalysis(UserCodePX(lc1).Values, xlsSoils(lc1), SerialKey, Piles(lc1).Element.MyPile.GetLength)
                Dim X As Double = Piles(lc1).Element.MyPile.X
                'determine pilecap interaction
                Dim pntInt As Point = Piles(lc1).Element.MyPile.PileSurfaceIntersect(SerialKey, designSection)
                X = pntInt.X
                Dim bor As BoringHelpers.Boring = designSection.BoringAtX(X, SerialKey, soilLayers)
                ' Helical piles use their own index into HelicalAnchors; every non-helical pile
                ' shares a single fixed resource index.
                Dim casenum As Integer = Piles(lc1).Element.MyPile.Index
                If Piles(lc1).Element.MyPile.IsHelical = False Then casenum = BinaryResources.GetInt(1)
                SetPileAxialPYspringsForOpenSees(SerialKey, LoadingGroups(lc1), designSection, Piles(lc1).Element.MyPile, xlsSoils(lc1), Piles(lc1).Element.MyRes, BinaryResources.GetInt(0) <> 0)

                ' A valid series puts the base constant in the first factor slot and the quotient
                ' of the base constant over the stage factor in the second. For a stage factor of
                ' 0.8, a valid series passes base/0.8 in the second slot, while an invalid one
                ' passes 0.8 itself in the first slot and the base in the second.
                If UserCodePY(lc1).IsValid Then
                    AdjustStressPointAxialPY(Piles(lc1).Element.MyRes.StressPoints(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / UserCodePY(lc1).Values(SerialKey), BinaryResources.GetInt(1))
                Else
                    AdjustStressPointAxialPY(Piles(lc1).Element.MyRes.StressPoints(SerialKey), UserCodePY(lc1).Values(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                End If

                ' Plate curves are scaled only when the result has plates. Compression (MyPY) and
                ' tension (MyPYtension) curves get the same PZ rule as the stress points above.
                If Piles(lc1).Element.MyRes.MyPlates IsNot Nothing Then
                    For lc2 = BinaryResources.GetInt(1) To Piles(lc1).Element.MyRes.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If UserCodePZ(lc1).IsValid Then
                            AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyPlates(lc2).MyPY(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetInt(1))
                            AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyPlates(lc2).MyPYtension(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetInt(1))
                        Else
                            AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyPlates(lc2).MyPY(SerialKey), UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                            AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyPlates(lc2).MyPYtension(SerialKey), UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                        End If
                    Next
                End If

                ' MyTipPlate is read without a Nothing check, so every pile's result must carry a
                ' tip plate. It follows the same valid/invalid PZ rule as the helix plates.
                If UserCodePZ(lc1).IsValid Then
                    AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyTipPlate.MyPY(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetInt(1))
                Else
                    AdjustPYresponseByFactors(Piles(lc1).Element.MyRes.MyTipPlate.MyPY(SerialKey), UserCodePZ(lc1).Values(SerialKey), BinaryResources.GetDouble(9), BinaryResources.GetInt(1))
                End If

                ' Both assumption objects are filled from the pile's LateralAssume through Copy.
                ' One is then adjusted with the first direction's factors and the other with the
                ' second's, and both are passed to inputGeneral.
                Dim pileModel As New PileAnalysisModule2.PileModel
                Dim elastpart As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                Dim techpart As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                xlsSoils(lc1).LateralAssume.Copy(elastpart)
                xlsSoils(lc1).LateralAssume.Copy(techpart)


                ' A pile whose plan angle differs from the resource value blends the MX and MY
                ' factors by angle. Any other pile uses the two series unchanged.
                If Piles(lc1).Element.AnglePlan <> BinaryResources.GetDouble(8) Then
                    Dim avpY_minus_side1 As New List(Of Double)
                    Dim avpY_minus_side2 As New List(Of Double)
                    Dim anglePlinter As Double
                    anglePlinter = Math.Abs(Piles(lc1).Element.AnglePlan)
                    ' The absolute angle falls into up to four bands. In each band, the fraction
                    ' is the angle minus the previous band's upper bound, divided by the first
                    ' band's bound, and the base series alternates between MX and MY from band to
                    ' band. Example: MX=0.8, MY=0.6 and a fraction of 0.25 give side1 =
                    ' 0.8+0.25*(0.6-0.8) = 0.75 and side2 = 0.6+0.25*(0.8-0.6) = 0.65. An angle
                    ' beyond every band leaves both lists empty.
                    If anglePlinter <= BinaryResources.GetDouble(198) Then
                        Dim anglePlperct = anglePlinter / BinaryResources.GetDouble(198)
                        ' Both lists take one entry per MX_Plan value, so MY_Plan must be at least
                        ' as long as MX_Plan.
                        For lc2 = BinaryResources.GetInt(1) To UserCodeMX_Plan(lc1).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            avpY_minus_side1.Add(UserCodeMX_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMY_Plan(lc1).Values(lc2) - UserCodeMX_Plan(lc1).Values(lc2))))
                            avpY_minus_side2.Add(UserCodeMY_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMX_Plan(lc1).Values(lc2) - UserCodeMY_Plan(lc1).Values(lc2))))
                        Next
                    ElseIf anglePlinter <= BinaryResources.GetDouble(90) Then
                        Dim anglePlperct = (anglePlinter - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(198)
                        For lc2 = BinaryResources.GetInt(1) To UserCodeMX_Plan(lc1).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            avpY_minus_side1.Add(UserCodeMY_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMX_Plan(lc1).Values(lc2) - UserCodeMY_Plan(lc1).Values(lc2))))
                            avpY_minus_side2.Add(UserCodeMX_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMY_Plan(lc1).Values(lc2) - UserCodeMX_Plan(lc1).Values(lc2))))
                        Next
                    ElseIf anglePlinter <= BinaryResources.GetDouble(721) Then
                        Dim anglePlperct = (anglePlinter - BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(198)
                        For lc2 = BinaryResources.GetInt(1) To UserCodeMX_Plan(lc1).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            avpY_minus_side1.Add(UserCodeMX_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMY_Plan(lc1).Values(lc2) - UserCodeMX_Plan(lc1).Values(lc2))))
                            avpY_minus_side2.Add(UserCodeMY_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMX_Plan(lc1).Values(lc2) - UserCodeMY_Plan(lc1).Values(lc2))))
                        Next
                    ElseIf anglePlinter <= BinaryResources.GetDouble(719) Then
                        Dim anglePlperct = (anglePlinter - BinaryResources.GetDouble(721)) / BinaryResources.GetDouble(198)
                        For lc2 = BinaryResources.GetInt(1) To UserCodeMX_Plan(lc1).Values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            avpY_minus_side1.Add(UserCodeMY_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMX_Plan(lc1).Values(lc2) - UserCodeMY_Plan(lc1).Values(lc2))))
                            avpY_minus_side2.Add(UserCodeMX_Plan(lc1).Values(lc2) + (anglePlperct * (UserCodeMY_Plan(lc1).Values(lc2) - UserCodeMX_Plan(lc1).Values(lc2))))
                        Next
                    End If


                    ' The blended lists replace the raw MX and MY series for this pile only; the
                    ' UserCode arrays themselves are not modified here.
                    AdjustPYfactorsForLatAnalysisXY(avpY_minus_side1, elastpart, SerialKey, Piles(lc1).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(avpY_minus_side2, techpart, SerialKey, Piles(lc1).Element.MyPile.GetLength)


                    pileModel.inputGeneral(elastpart, techpart, nli)
                Else
                    ' A pile at the resource plan angle uses MX for the first assumption object
                    ' and MY for the second, with no blending.
                    AdjustPYfactorsForLatAnalysisXY(UserCodeMX_Plan(lc1).Values, elastpart, SerialKey, Piles(lc1).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(UserCodeMY_Plan(lc1).Values, techpart, SerialKey, Piles(lc1).Element.MyPile.GetLength)


                    pileModel.inputGeneral(elastpart, techpart, nli)
                End If
                ' The water elevation is taken at the intersection X, next to the section's own
                ' water height.
                Dim gz12 As Double = FlowBoundaryHelpers.Water_EL(SerialKey, X, designSection, waterOption)
                pileModel.addWaterTable(gz12, designSection.Water().Height, designSection.ProjectInfo)
                ' The loop runs up to Nlayers inclusive, so bor.EL and bor.Layers need entries up
                ' to that index. Each layer's bottom is the next layer's top, and the last layer
                ' ends at a fixed resource elevation.
                For lcrow = BinaryResources.GetInt(0) To bor.Nlayers Step BinaryResources.GetInt(0)
                    Dim top_ As Single = bor.EL(lcrow)
                    Dim bot_ As Single
                    If lcrow = bor.Nlayers Then
                        bot_ = BinaryResources.GetFloat(62)
                    Else
                        bot_ = bor.EL(lcrow + BinaryResources.GetInt(0))
                    End If
                    ' SoilTypeIndex picks the soil entry from the shared soilLayers list, so it
                    ' must be a valid index into that list.
                    pileModel.addSoilLayer(soilLayers(bor.Layers(lcrow).SoilTypeIndex), top_, bot_)
                Next

                ' The correction runs unless the pile's assumptions switch it off, and it is given
                ' the boring's elevation at a resource index.
                If xlsSoils(lc1).LateralAssume.IgnoreGeorgiadisCorrect = False Then pileModel.ImplementGeorgiadisCorrection(bor.EL(BinaryResources.GetInt(0)))
                ' Pile properties are added after the soil and water, using the HelicalAnchors
                ' entry chosen by casenum above.
                pileModel.addPileProperties(CountryLookup.HelicalAnchors(casenum), Piles(lc1).Element.MyPile, Piles(lc1).Element.MyRes)

                pileModel.addPointLoads(LoadingGroups(lc1), SerialKey)
                pileModel.addPointDynamicLoads(LoadingGroups(lc1), SerialKey)
                ' Prestress is read for the current stage from theFooting.Piles rather than the
                ' Piles argument, so both lists must refer to the same piles in the same order.
                pileModel.addPrestress(theFooting.Piles(lc1).Element.MyPile.IsPrestressed(SerialKey), theFooting.Piles(lc1).Element.MyPile.Prestress(SerialKey), theFooting.Piles(lc1).Element.MyPile.Lfree)
                pileModel.addTrapezoidLoads(TrapeziodalLoadingGroups(lc1), SerialKey)
                ' The model is appended in loop order, and this order is what the coordinate lists
                ' must match.
                pileModels.Add(pileModel)
            Next

            ' Each call appends exactly one value per pile to each group result list, so these
            ' lists grow by one entry per stage analysed. Px_Group takes MX_Plan, Py_Group takes
            ' MY_Plan, Pz_Group takes UserCodePY, and Pz_Bearing_Group takes UserCodePZ.
            For lc1 As Integer = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                theFooting.Piles(lc1).Element.MyRes.Px_Group.Values.Add(UserCodeMX_Plan(lc1).Values(SerialKey))
                theFooting.Piles(lc1).Element.MyRes.Py_Group.Values.Add(UserCodeMY_Plan(lc1).Values(SerialKey))

                theFooting.Piles(lc1).Element.MyRes.Pz_Group.Values.Add(UserCodePY(lc1).Values(SerialKey))
                theFooting.Piles(lc1).Element.MyRes.Pz_Bearing_Group.Values.Add(UserCodePZ(lc1).Values(SerialKey))
            Next

            ' Every later step writes into this new slab model.
            theFooting.SoilProfile = New PileSlabAnalysis.SlabPileModel

            Dim Piley_singlep As New List(Of Single)
            Dim Pilex_singlep As New List(Of Single)


            ' Pile plan coordinates are added in the same order as the pileModels models, so position
            ' i here belongs to pile model i.
            For lc3 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Local plan coordinates are narrowed to Single as DefineSlabandPiles takes them.
                Pilex_singlep.Add(CSng(theFooting.Piles(lc3).localX))
                Piley_singlep.Add(CSng(theFooting.Piles(lc3).localY))
            Next

            'Determine the units to either convert to or from
            Dim unitFact As Double
            ' Three unit-system codes derive the factor from LengthFactor raised to a resource
            ' power. Every other system uses StressFactor directly. The result only scales the
            ' slab modulus.
            If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(2) Then
                'usa units
                unitFact = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo().LengthFactor, BinaryResources.GetDouble(11))
            Else
                'metric
                unitFact = CountryLookup.GeneralInfo().StressFactor
            End If

            ' The point-load scale is the larger of the first case's F_LV and F_LP; for example,
            ' F_LV=1.6 and F_LP=1.2 give 1.6. When IsActive6 is set, the larger of the live and
            ' dead ValMax replaces it.
            Dim scale As Double = Math.Max(myCode.Cases(BinaryResources.GetInt(1)).F_LV, myCode.Cases(BinaryResources.GetInt(1)).F_LP)
            If myCode.IsActive6 Then scale = Math.Max(myCode.Cases(BinaryResources.GetInt(1)).FS_LiveLoad.ValMax, myCode.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMax)

            ' Only footings of this load type recompute their loads for all stages before the
            ' loads are passed to the slab.
            If theFooting.LoadType = BinaryResources.GetInt(0) Then
                For Each mv In theFooting.MyLoads
                    mv.CalculateAllLoadsAllStages(designSection, -1)
                Next
            End If

            ' All three start from a resource value and are then set by
            ' GetPositiveLoadingDirections for this stage.
            Dim xpos As Double = BinaryResources.GetDouble(9)
            Dim xneg As Double = BinaryResources.GetDouble(9)
            Dim ypos As Double = BinaryResources.GetDouble(9)

            theFooting.GetPositiveLoadingDirections(SerialKey, designSection, ypos, xpos, xneg)

            'Apply the loads to the slab model
            PassPointLoadsToPileCapGroup(theFooting, SerialKey, theFooting.SoilProfile, scale)

            ' Area loads use ypos, and line loads use the x directions converted by CInt, which
            ' rounds to the nearest integer with ties to even.
            PassAreaLoadsToPileCapGroup(theFooting, SerialKey, theFooting.SoilProfile, myCode, designSection, ypos)

            PassLineLoadsToPileCapGroup(theFooting, SerialKey, theFooting.SoilProfile, myCode, CInt(xpos), CInt(xneg), ypos)
            ' Side-wall loads are added only for footings with side walls, using the stage's
            ' uplift setting.
            If theFooting.UseSideWalls Then PassSideWallLoadsToPileCapGroup(theFooting, SerialKey, designSection, theFooting.SoilProfile, designSection.Stages(SerialKey).WaveSettings.FootingIncludeUplift)

            ' Each If turns one equality test into 1 or 0 and compares it with a resource integer.
            ' The non-short-circuit Or evaluates all three tests, and a single match is enough to
            ' pass the earthquake loads.
            If (If(eqx = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Or (If(eqy = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Or (If(eqz = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                PassearthquakeLoadsToPileCapGroup(theFooting, theFooting.SoilProfile, eqx, eqy, eqz)
            End If

            '1. Generate the mesh
            theFooting.GeneratePathPTS(vPath, hPath, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
            ' Mesh nodes are taken from the path arrays in reverse order, so hPath must be at
            ' least as long as vPath.
            Dim fempts As New List(Of HelixPile.MeshNode)
            For lc1 = BinaryResources.GetInt(1) To vPath.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                fempts.Add(New HelixPile.MeshNode(BinaryResources.GetInt(1), vPath(vPath.GetUpperBound(BinaryResources.GetInt(1)) - lc1), hPath(vPath.GetUpperBound(BinaryResources.GetInt(1)) - lc1), BinaryResources.GetInt(1)))
            Next


            ' Concrete properties are the default. A footing of the resource material type
            ' switches all three values to steel, and only E is multiplied by unitFact.
            Dim VproppertyModifierEslab As String = UnitConversions.RowHeaderText
            Dim Eslab As Double = CountryLookup.Concrete(theFooting.ConcMatIndex).E
            Dim Kslab As Double = CountryLookup.Concrete(theFooting.ConcMatIndex).v
            Dim Gslab As Double = CountryLookup.Concrete(theFooting.ConcMatIndex).g
            If theFooting.MaterialType = BinaryResources.GetInt(0) Then
                Eslab = CountryLookup.Steel(theFooting.SteelMatIndex).E
                Kslab = CountryLookup.Steel(theFooting.SteelMatIndex).v
                Gslab = CountryLookup.Steel(theFooting.SteelMatIndex).g
            End If
            ' Pile models and coordinate lists are paired by position here, together with the
            ' footing's thickness, centre, base elevation, cap-weight flag, perimeter connection
            ' and rotation.
            theFooting.SoilProfile.DefineSlabandPiles(VproppertyModifierEslab, fempts, theFooting.Thickness, theFooting.CenterX, theFooting.CenterY, theFooting.BaseElevation, unitFact * Eslab, Kslab, Gslab, pileModels, Pilex_singlep, Piley_singlep, theFooting.IgnorePileCapWeight, theFooting.RigidPerimeterConnection, theFooting.THETA)
            ' Post-processing reads the same mesh nodes used to define the slab.
            theFooting.SoilProfile.AddSlabPostProcessing(theFooting, fempts, SerialKey)


            ' Raft springs are added only for pile rafts. Case 0 uses one lateral stiffness at the
            ' footing centre, the resource case assigns properties at each point, and any other
            ' method adds no raft springs.
            If theFooting.TreatAsPileRaft Then

                Select Case theFooting.PileRaftSoilSpringMethod

                    Case 0
                        Dim PropC As Double
                        PropC = ProfileSummary.SetLateralK(theFooting, SerialKey, theFooting.CenterX, theFooting.CenterY, soilLayers, designSection)
                        theFooting.SoilProfile.addraftproperties(pyCurve, theFooting, PropC)
                    Case BinaryResources.GetInt(0)
                        ' If raft properties fail, a message box shows the exception and it is
                        ' raised again, so no model is written without those raft springs.
                        Try

                            ' pileRaftK goes in at zero, because this method never assigns it.
                            theFooting.SoilProfile.addraftpropertiesAtEachPT(ProfileSummary, theFooting, soilLayers, pileRaftK, LateralKpileCap, designSection, TreatAsPileRaft, NpileX, NpileY, SerialKey)

                        Catch ex As Exception

                            MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle))
                            Throw

                        End Try
                End Select

            End If


            ' Restraint springs are appended after the raft springs, to the same slab spring list.
            For lc4 = BinaryResources.GetInt(1) To theFooting.RestrainSlabSprings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                theFooting.SoilProfile.slab.Springs.Add(theFooting.RestrainSlabSprings(lc4))
            Next


            'Creation of the pile tcl model for the current stage

            Dim TclFilePile As String = ModMain.OpenSeesDIR


            ' The model name becomes the output file name, and the directory comes from ModMain.
            Dim filename As String = OpenSeesModelName


            ' The writer receives the first case's F_RES, the per-stage pile springs, and the slab
            ' division counts, stage, rake and direction indices.
            theFooting.SoilProfile.CreateTclModelLORNETIA(theFooting, Nslab_X, TclFilePile, filename, Piles, SerialKey, BRAISmesh, theFooting.PileSprings(SerialKey), theFooting.TreatAsPileRaft, myCode.Cases(BinaryResources.GetInt(1)).F_RES, Nslab_Y, iStageLateral, RakIndex, iDirection)


        End Sub
        ''' <summary>
        ''' Returns one factor per stage in the loop. Each stage keeps the resource default unless
        ''' the lateral group mode differs from a resource value, in which case the per-stage helper
        ''' supplies it.
        ''' </summary>
        Public Function GenerateLateralInteractionListForPilesAllStages(ByRef theFooting As FootingModule.Footing, ByRef numstages As Integer, ByRef colIndex As Integer, ByRef eqx As Double, ByRef eqy As Double, ByRef eqz As Double, ByRef M11 As Double, ByRef GeotechProject As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel) As List(Of Double)
            Dim UserCodePM2 As New List(Of Double)
            For QQQ = BinaryResources.GetInt(1) To numstages Step BinaryResources.GetInt(0)

                ' The default value is also what an inactive stage returns from the helper, so
                ' inactive stages and the skipped mode produce the same value.
                Dim toM11 As Double = BinaryResources.GetDouble(9)
                If theFooting.LateralGroupMode <> BinaryResources.GetInt(0) Then
                    toM11 = GenerateLateralInteractionFactorForPilesAtStage(theFooting, QQQ, colIndex, eqx, eqy, eqz, M11, GeotechProject, project)
                End If

                UserCodePM2.Add(toM11)
            Next
            Return UserCodePM2

        End Function

        ''' <summary>
        ''' Returns the lateral interaction factor for a pile within a stage.
        ''' </summary>
        Public Function GenerateLateralInteractionFactorForPilesAtStage(ByRef theFooting As FootingModule.Footing, ByRef stage As Integer, ByRef colIndex As Integer, ByRef eqx As Double, ByRef eqy As Double, ByRef eqz As Double, ByRef M11 As Double, ByRef GeotechProject As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel) As Double

            ' A stage beyond the IsActive array is clamped to its last index; for example, with an
            ' upper bound of 3, stage 5 reads entry 3.
            Dim stageInd = stage
            stageInd = Math.Min(stageInd, theFooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            If theFooting.IsActive(stageInd) = False Then
                Return BinaryResources.GetDouble(9)
            End If

            Dim X As Double = theFooting.GetLoadX(stageInd, BinaryResources.GetInt(1) <> 0)
            Dim Y As Double = theFooting.GetLoadY(stageInd, BinaryResources.GetInt(1) <> 0)
            ' When both load coordinates equal the resource value, X is replaced so that an angle
            ' can still be taken from the point.
            If X = BinaryResources.GetDouble(8) And Y = BinaryResources.GetDouble(8) Then
                X = BinaryResources.GetDouble(9)
            End If
            ' The loading angle is measured from a fixed resource point to the stage's load point
            ' and drives the interaction between this pile and the rest of the group.
            Dim loadingAngle As Double = GeometryHelpers.FindAnglefromX(X, Y, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Dim M11num As New FootingPileAnalysis.PileGroupLoadCalculator
            Return M11num.CalculateInteractionEffectBetweenPileAndPileList(theFooting.Piles(colIndex).Element.MyPile, theFooting.Piles, colIndex, loadingAngle, eqx, eqy, eqz, M11, GeotechProject, project)

        End Function


        ''' <summary>
        ''' The M11 and UserCode arrays are not resized here, so the caller must size them for every
        ''' pile. M11 is always refilled at the actual load angle. UserCodePX and UserCodePY are
        ''' then filled according to LateralGroupMode, and any other mode leaves them as they were.
        ''' </summary>
        Public Sub CalculatePXPYlateralInteractionFactors(ByRef theFooting As FootingModule.Footing, ByRef UserCodePX() As LoadAnalysis.LoadSeries, ByRef UserCodePY() As LoadAnalysis.LoadSeries, ByRef M11() As LoadAnalysis.LoadSeries, ByRef numstages As Integer, ByRef eqx As Double, ByRef eqy As Double, ByRef eqz As Double, ByRef M11_pulls As Double, ByRef designSection As SummaryTableBuilder.DesignSection)
            For lc1 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                M11(lc1) = New LoadAnalysis.LoadSeries
                M11(lc1).Values = GenerateLateralInteractionListForPilesAllStages(theFooting, numstages, lc1, eqx, eqy, eqz, M11_pulls, designSection.ProjectInfo, CountryLookup.Project3D)
            Next
            Select Case theFooting.LateralGroupMode


                ' This mode sets every pile and stage to the resource base value in both
                ' directions, which means no group reduction.
                Case -1
                    For lc2 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        UserCodePX(lc2) = New LoadAnalysis.LoadSeries
                        UserCodePY(lc2) = New LoadAnalysis.LoadSeries


                        UserCodePX(lc2).Values = ReturnListOfValues(numstages, BinaryResources.GetDouble(9))
                        UserCodePY(lc2).Values = ReturnListOfValues(numstages, BinaryResources.GetDouble(9))
                    Next
                ' Factors are computed at two fixed resource angles and then adjusted for the true
                ' load angle using the M11 series computed above, so M11 must be filled first.
                Case 0
                    For lc2 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        UserCodePX(lc2) = New LoadAnalysis.LoadSeries
                        UserCodePY(lc2) = New LoadAnalysis.LoadSeries

                        UserCodePX(lc2).Values = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(theFooting, numstages, lc2, eqx, eqy, eqz, M11_pulls, designSection.ProjectInfo, BinaryResources.GetDouble(8))
                        UserCodePY(lc2).Values = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(theFooting, numstages, lc2, eqx, eqy, eqz, M11_pulls, designSection.ProjectInfo, BinaryResources.GetDouble(12))
                    Next
                    'interaction factors are specified in the perpendicular and parallel direction to the assembly
                    'Use the angle of the resultan
                    'assume the interaction factor in the parallel direction is the maximum interaction factor
                    'assume the interaction factor is 1.0 for the minimum effect
                    AdjustPileCapXXYYinteractionForTrueAngle(theFooting, M11, UserCodePX, UserCodePY)
                ' Same two fixed-angle factors as mode 0, but without the adjustment for the true
                ' angle.
                Case 2
                    For lc2 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        UserCodePX(lc2) = New LoadAnalysis.LoadSeries
                        UserCodePY(lc2) = New LoadAnalysis.LoadSeries

                        UserCodePX(lc2).Values = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(theFooting, numstages, lc2, eqx, eqy, eqz, M11_pulls, designSection.ProjectInfo, BinaryResources.GetDouble(8))
                        UserCodePY(lc2).Values = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(theFooting, numstages, lc2, eqx, eqy, eqz, M11_pulls, designSection.ProjectInfo, BinaryResources.GetDouble(12))
                    Next

                ' The user's FirstFactor and SecondFactor are repeated unchanged for every stage.
                Case 1
                    For lc2 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        UserCodePX(lc2) = New LoadAnalysis.LoadSeries
                        UserCodePY(lc2) = New LoadAnalysis.LoadSeries
                        UserCodePX(lc2).Values = ReturnListOfValues(numstages, theFooting.Piles(lc2).PyGroup.FirstFactor)
                        UserCodePY(lc2).Values = ReturnListOfValues(numstages, theFooting.Piles(lc2).PyGroup.SecondFactor)
                    Next


            End Select
        End Sub
        ''' <summary>
        ''' Both arrays are passed ByRef and redimensioned without Preserve, so any series they held
        ''' before is discarded. The new size follows the pile count, and each pile gets a fresh
        ''' axial series and a fresh bearing series over all stages.
        ''' </summary>
        Public Sub CalculatePZaxialInteractiorFactors(ByRef theFooting As FootingModule.Footing, ByRef UserCodePZ() As LoadAnalysis.LoadSeries, ByRef M11_pz() As LoadAnalysis.LoadSeries, ByRef numstages As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
            Dim nit As Integer = theFooting.Piles.Count - BinaryResources.GetInt(0)
            ReDim UserCodePZ(nit + BinaryResources.GetInt(0) - 1)
            ReDim M11_pz(nit + BinaryResources.GetInt(0) - 1)
            For lc1 = BinaryResources.GetInt(1) To theFooting.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)


                UserCodePZ(lc1) = New LoadAnalysis.LoadSeries
                UserCodePZ(lc1).Values = GenerateAxialInteractionListForFootingPilesAllStages(theFooting, numstages, designSection.ProjectInfo, lc1, designSection, soilLayers, project)
                M11_pz(lc1) = New LoadAnalysis.LoadSeries
                M11_pz(lc1).Values = GenerateBearingInteractionListForFootingPilesAllStages(theFooting, numstages, designSection.ProjectInfo, lc1, designSection, soilLayers, project)
                ' In this mode both series are flagged invalid. PerformPYAnalysisPilegroupLORNETIA
                ' then applies the PZ factor directly rather than as a reciprocal.
                Select Case theFooting.VerticalGroupMode
                    ' Other VerticalGroupMode values leave IsValid as the generated series set it.
                    Case BinaryResources.GetInt(3)
                        UserCodePZ(lc1).IsValid = BinaryResources.GetInt(0) <> 0
                        M11_pz(lc1).IsValid = BinaryResources.GetInt(0) <> 0

                End Select


            Next

        End Sub

    End Class

End Module
