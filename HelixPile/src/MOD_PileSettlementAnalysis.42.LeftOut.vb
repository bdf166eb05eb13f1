' Computes pile-group results for footings: shear capacity of pile concrete sections, combined
' lateral drift and moments per stress point, stage-by-stage axial and bearing interaction
' (efficiency) factors, and critical summary envelopes. The interaction path runs from a per-stage
' list builder, through a per-stage wrapper that returns 1.0 for inactive stages, to a
' pile-versus-group routine that sums pairwise effects. Pairwise effects come either from
' overlapping influence circles (six times a pile diameter) or from a Poulos-type elastic factor
' built from soil layers. The envelope routines fold per-plot or per-footing extremes into one
' AxialCapacityTotals.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        ' The outer material of a section (getExternalMaterial): 0 a steel beam outside, 1
        ' concrete, 2 the timber section.
        Private NotInheritable Class GenericSectionElement
            Public Enum Materials
                Steel = 0
                Concrete = 1
                Timber = 2
            End Enum
        End Class
        ''' <summary>
        ''' Runs the 3D capacity interpolation on every stress point of every pile in the footing,
        ''' passing the fixed value 40 each time; the results stay in the stress points.
        ''' </summary>
        Public Sub Set3DgraphCapResults(ByRef F As FootingModule.Footing)
            For Each P In F.Piles
                For j As Integer = 0 To P.Element.MyRes.StressPoints.GetUpperBound(0)
                    PileAnalysisModule2.PileModel.InterpolateStresspointfor3Dcapacities(40, P.Element.MyRes.StressPoints(j))
                Next
            Next

        End Sub
        ''' <summary>
        ''' Shear capacity for a section obtained late-bound from NH.getConcreteSection; the result
        ''' is whatever ShearCalculator.ConcreteSection_ShearCapacity returns.
        ''' </summary>
        Public Function CalcShearCap(ByRef NH As Object, ByRef CC As ConcreteCode, ByRef MyL As BeamLoad, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef OptIncludeAxial As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecalcMPLmpls As Boolean, ByRef MPLwithoutConcrete As Double, ByRef MPLwithConcrete As Double, ByRef IsSLS As Boolean, ByRef UsedGFRP As Boolean)
            Dim myRCsolver As New ShearDesign.ShearCalculator
            Dim myCode As Integer = CC.Index
            Dim Code_Selected As Integer
            ' Code_Selected stays 0 when the code is neither ACI nor EC2; CurrentConcreteCode
            ' always receives the code's Index.
            If CC.IsACI Then
                Code_Selected = ASDdesignMethod.ACI
            ElseIf CC.IsEC2 Then
                Code_Selected = ASDdesignMethod.EC2
            End If
            myRCsolver.Code_Selected = Code_Selected
            myRCsolver.CurrentConcreteCode = myCode
            Dim Myphi As Double
            Dim NposAxial As Boolean
            Dim IsELU As Boolean
            Dim MyConcreteSection = New ConcreteSection(GENum.NewRC)
            MyConcreteSection = NH.getConcreteSection
            ' UsedGFRP is only ever set to True here, never reset, so the caller must initialise
            ' it before the call and can OR it across several sections.
            If MyConcreteSection.HasSteelBeams = False And MyConcreteSection.UseGFRP = True Then UsedGFRP = True
            MyConcreteSection.SetReinforcementLayerAreas()
            ' Material factor for GFRP, chosen by the SLS flag, handed on to the shear solver.
            Dim PHI_GFRPI_fcd As Double = GFRP_DesignCode.Return_PHI_MAT(IsSLS, True)
            ' Sections without an external casing that are internally post-tensioned are flagged
            ' as drilled piles before the capacity call, so the solver treats them that way.
            If Not MyConcreteSection.HasExternalCasing() AndAlso MyConcreteSection.PrestressType() = Cls_Prestress_Section.type.post_tension_internal Then
                MyConcreteSection.IsDrilledPile = True
            End If
            MyConcreteSection.SetReinforcementLayerAreas()
            ' Myphi, NposAxial and IsELU go in at their default values (0 and False); the MPL
            ' values travel in the opposite order to this method's parameter list.
            Return myRCsolver.ConcreteSection_ShearCapacity(MyConcreteSection, CC, MyXML, MyL, OptIncludeAxial, NposAxial, Myphi, IsELU, MyI, False, PHI_GFRPI_fcd, MPLwithConcrete, MPLwithoutConcrete)
        End Function
        ''' <summary>
        ''' Same steps as CalcShearCap, but on a section the caller passes in, so the layer areas
        ''' and the IsDrilledPile flag are set on the caller's own object.
        ''' </summary>
        Public Function CalcShearCapConcreteSection(ByRef MyC As ConcreteSection, ByRef CC As ConcreteCode, ByRef MyL As BeamLoad, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef OptIncludeAxial As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecalcMPLmpls As Boolean, ByRef MPLwithoutConcrete As Double, ByRef MPLwithConcrete As Double, ByRef IsSLS As Boolean, ByRef UsedGFRP As Boolean)
            Dim myRCsolver As New ShearDesign.ShearCalculator
            Dim myCode As Integer = CC.Index
            Dim Code_Selected As Integer
            If CC.IsACI Then
                Code_Selected = ASDdesignMethod.ACI
            ElseIf CC.IsEC2 Then
                Code_Selected = ASDdesignMethod.EC2
            End If
            myRCsolver.Code_Selected = Code_Selected
            myRCsolver.CurrentConcreteCode = myCode
            ' As above, UsedGFRP only turns True for GFRP sections without steel beams and is
            ' never cleared.
            If MyC.HasSteelBeams = False And MyC.UseGFRP = True Then UsedGFRP = True
            MyC.SetReinforcementLayerAreas()
            Dim Myphi As Double
            Dim NposAxial As Boolean
            Dim IsELU As Boolean
            Dim PHI_GFRPI_fcd As Double = GFRP_DesignCode.Return_PHI_MAT(IsSLS, True)
            If Not MyC.HasExternalCasing() AndAlso MyC.PrestressType() = Cls_Prestress_Section.type.post_tension_internal Then
                MyC.IsDrilledPile = True
            End If
            MyC.SetReinforcementLayerAreas()
            Return myRCsolver.ConcreteSection_ShearCapacity(MyC, CC, MyXML, MyL, OptIncludeAxial, NposAxial, Myphi, IsELU, MyI, False, PHI_GFRPI_fcd, MPLwithConcrete, MPLwithoutConcrete)
        End Function
        ''' <summary>
        ''' Applies SetCombinedDX to every stress point of every pile in the list.
        ''' </summary>
        Public Sub SetPileCombinedDXallStages(ByRef PL As List(Of FootingModule.FootingPile))
            For Each P In PL
                SetPileCombinedDXallStages(P.Element.MyRes)
            Next
        End Sub
        Public Sub SetPileCombinedDXallStages(ByRef R As HelicalPileResults)
            ' Piles with no stress points are skipped rather than failing.
            If R.StressPoints IsNot Nothing Then
                For i = 0 To R.StressPoints.GetUpperBound(0)
                    SetCombinedDX(R.StressPoints(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Combines the two horizontal drift components of each stage into one resultant drift.
        ''' </summary>
        Public Sub SetCombinedDX(ByRef S As MOD_HelicalPileResults.StressPoint)

            'set total drift at a pile
            If S.PYpileRES IsNot Nothing Then
                For jStage = 0 To S.PYpileRES.GetUpperBound(0)
                    ' Vector magnitude per stage, e.g. DX = 3 and DY = 4 give DxMax = 5; stages
                    ' with no PY results are left alone.
                    S.PYpileRES(jStage).DxMax = Math.Sqrt((S.PYpileRES(jStage).DY ^ 2 + S.PYpileRES(jStage).DX ^ 2))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Delegates to each pile's results object to combine its stress-point moments.
        ''' </summary>
        Public Sub SetCombinedMomentsAllStages(ByRef PL As List(Of FootingModule.FootingPile))
            For Each MyP In PL
                MyP.Element.MyRes.SetCombinedStressPointResults()
            Next
        End Sub
        ''' <summary>
        ''' Returns one factor per stage from 0 to nStages inclusive, so the list holds nStages + 1
        ''' entries; the footing's VerticalGroupMode picks the method.
        ''' </summary>
        Public Function GenerateAxialInteractionListForFootingPilesAllStages(ByRef F As FootingModule.Footing, ByRef nStages As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef iPile As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As List(Of Double)
            'this function sets the inteaction coefficient stage by stage
            'accounting for the active pile at its stage and the loads the inactive ones.
            Dim R As New List(Of Double)
            For jStages = 0 To nStages
                Dim myInteraction As Double = 1.0R
                ' Any mode not listed leaves the factor at 1.0, meaning no group reduction.
                Select Case F.VerticalGroupMode
                    Case FootingGroupMode.Group_using_Z
                        myInteraction = GenerateAxialInteractionFactorForFootingPilesAtStage(F, jStages, iPile, MyI)
                    Case FootingGroupMode.User_defined_py_pz
                        myInteraction = F.Piles(jStages).PyGroup.ThirdFactor
                    Case FootingGroupMode.Poulos_elastic_theory
                        ' Poulos mode uses the elastic soil-based factor, which needs the design
                        ' section and soil list to locate the boring under the pile.
                        myInteraction = GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(F, jStages, iPile, MyI, DS, Soils)
                End Select
                R.Add(myInteraction)
            Next
            Return R
        End Function
        ''' <summary>
        ''' Stage wrapper for the bearing-location variant: inactive stages give 1.0, active ones
        ''' compare this pile's tip position with all others.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStageBearing(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'bearing interaction is not capped at the length of only concrete follw the bearing length
            Dim i As Integer = Math.Min(F.IsActive.GetUpperBound(0), MyN1)
            If F.IsActive(i) = False Then Return 1.0R
            Return CalculateAxialInteractionEffectBetweenPileAndPileListBearing(F.Piles(iPile), F.Piles, iPile, MyI)
        End Function
        ''' <summary>
        ''' Starts from 1.0 and subtracts each neighbour's loss (1 - dx), skipping the pile itself
        ''' by index, e.g. two neighbours with dx = 0.9586 give 1 - 2 × 0.0414 = 0.917.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileListBearing(ByRef P2 As FootingModule.FootingPile, ByRef P1 As List(Of FootingModule.FootingPile), ByRef iPignore As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Zinteraction As Double = 1.0R
            ' A lone pile (or empty list) has no neighbours, so the factor is 1.0.
            If P1.Count <= 1 Then Return Zinteraction
            For i = 0 To P1.Count - 1
                If i <> iPignore Then
                    Dim dx As Double = CalculateAxialInteractionEffectBetweenTwoPiles_PileBearing(P1(i), P2, MyI)
                    Zinteraction += (-(1.0R - dx))
                End If
            Next
            ' Floors the group factor at 0.2, so crowded groups never fall below 20 % efficiency.
            Zinteraction = Math.Max(Zinteraction, 0.2)
            Return Zinteraction
        End Function
        ''' <summary>
        ''' Stage wrapper for the head-position variant; it passes the pile's own index so it is
        ''' excluded from its neighbours.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStage(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim i As Integer = Math.Min(F.IsActive.GetUpperBound(0), MyN1)
            If F.IsActive(i) = False Then Return 1.0R
            Return CalculateAxialInteractionEffectBetweenPileAndPileList(F.Piles(iPile).Element.MyPile, F.Piles, iPile, MyI)
        End Function
        ''' <summary>
        ''' Stage wrapper for the Poulos variant; the unclamped stage number goes on to locate the
        ''' ground surface and boring.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As Double
            Dim i As Integer = Math.Min(F.IsActive.GetUpperBound(0), MyN1)
            If F.IsActive(i) = False Then Return 1.0R
            Return CalculateAxialInteractionEffectBetweenPileAndPileListPOULOS(MyN1, F.Piles(iPile).Element.MyPile, F.Piles, iPile, MyI, DS, Soils)
        End Function
        ''' <summary>
        ''' One head-position factor per pile, in list order, each computed against the whole list
        ''' with that pile excluded; no stage activity is checked.
        ''' </summary>
        Public Function GenerateAxialInteractionFactorsForFootingPiles(ByRef P As List(Of FootingModule.FootingPile), ByRef MyI As ProjectInfoHelper.ProjectInfo2) As List(Of Double)
            Dim Zinteraction As New List(Of Double)
            For i = 0 To P.Count - 1
                Zinteraction.Add(CalculateAxialInteractionEffectBetweenPileAndPileList(P(i).Element.MyPile, P, i, MyI))
            Next
            Return Zinteraction
        End Function
        ''' <summary>
        ''' Same subtractive sum and 0.2 floor as the bearing version, but with circles centred at
        ''' pile heads.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileList(ByRef P2 As Helical_Pile, ByRef P1 As List(Of FootingModule.FootingPile), ByRef iPignore As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Zinteraction As Double = 1.0R
            If P1.Count <= 1 Then Return Zinteraction
            For i = 0 To P1.Count - 1
                If i <> iPignore Then
                    Dim dx As Double = CalculateAxialInteractionEffectBetweenTwoPiles(P1(i).Element.MyPile, P2, MyI)
                    Zinteraction += (-(1.0R - dx))
                End If
            Next
            Zinteraction = Math.Max(Zinteraction, 0.2)
            Return Zinteraction
        End Function
        ''' <summary>
        ''' Poulos-type factor: each neighbour's elastic interaction is summed, then the efficiency
        ''' is taken as 1 / (1 + sum).
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenPileAndPileListPOULOS(ByRef ist As Integer, ByRef P2 As Helical_Pile, ByRef P1 As List(Of FootingModule.FootingPile), ByRef iPignore As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As Double
            Dim Zinteraction As Double = 1.0R
            If P1.Count <= 1 Then Return Zinteraction
            Dim PD As New poulosDavis
            ' Reset to 0 because here the loop accumulates interaction terms, not losses from 1.0.
            Zinteraction = 0.0R
            For i = 0 To P1.Count - 1
                If i <> iPignore Then
                    ' Slenderness of the neighbour as its total length over its basic diameter,
                    ' e.g. 12 / 0.3 = 40.
                    Dim L As Double = (P1(i).Element.MyPile.Lfree + P1(i).Element.MyPile.Lfix) / P1(i).Element.MyPile.GetDiameterBasic(0, MyI)
                    ' Plan centre spacing over the neighbour's basic diameter, e.g. 0.9 / 0.3 = 3.
                    Dim S As Double = Math.Sqrt(((P2.X - P1(i).Element.MyPile.X) ^ 2 + (P2.Y - P1(i).Element.MyPile.Y) ^ 2)) / P1(i).Element.MyPile.GetDiameterBasic(0, MyI)
                    ' Depth term is at least the pile length, so after division by that length it
                    ' is never below 1.
                    Dim Z As Double = Math.Max(P2.Z - MyI.Bottom, P2.Lfix + P2.Lfree)
                    Dim EsAvegare As Double = 0
                    Dim VsAvegare As Double = 0
                    Dim Esbearing As Double = 0
                    ' re-calculate lateral length to top of ground        
                    Dim myXif As Double = P2.X
                    ' The point where the pile meets the ground surface at this stage fixes the X
                    ' used to pick the boring; Y plays no part in the choice.
                    Dim myPS As Point = P2.PileSurfaceIntersect(ist, DS)
                    myXif = myPS.X
                    Dim myB As BoringHelpers.Boring = DS.BoringAtX(myXif, ist, Soils)
                    ' Layers are 1-based; EL(j) is the top of layer j and EL(j+1) is the bottom of
                    ' layer j.
                    For jLayer = 1 To myB.Nlayers()
                        Dim Linlayer As Double = 0
                        Dim Lind As Double = P2.Lfree + P2.Lfix
                        Dim ELtop As Single
                        Dim ELbottom As Single
                        ' The last layer has no lower boundary, so a very deep bottom makes it
                        ' reach below any pile tip.
                        If jLayer = myB.Nlayers() Then
                            ELtop = myB.EL(jLayer)
                            ELbottom = -1.0E+05
                        Else
                            ELtop = myB.EL(jLayer)
                            ELbottom = myB.EL(jLayer + 1)
                        End If

                        ' Fraction of the pile length inside the layer when the layer lies wholly
                        ' within the pile span, e.g. head 0, length 10, layer -2 to -6 gives 0.4.
                        If ELtop <= P2.Z And ELbottom >= P2.Z - Lind Then
                            Linlayer = (ELtop - ELbottom) / Lind
                        ElseIf ELtop <= P2.Z And ELbottom < P2.Z - Lind Then
                            ' Layer continues below the tip: only the part above the tip counts,
                            ' e.g. layer -8 to -100000 with tip -10 gives 0.2.
                            Linlayer = (ELtop - (P2.Z - Lind)) / Lind
                        ElseIf ELtop > P2.Z And ELbottom >= P2.Z - Lind Then
                            ' Layer starts above the pile head: only the part below the head
                            ' counts, e.g. layer 1 to -3 with head 0 gives 0.3.
                            Linlayer = ((P2.Z - ELbottom)) / Lind
                        End If

                        ' Poisson ratio and modulus are averaged over the pile length, weighted by
                        ' each layer's fraction.
                        VsAvegare = VsAvegare + Linlayer * Soils(myB.Layers(jLayer).SoilTypeIndex).PoissonRatio
                        EsAvegare = EsAvegare + Linlayer * Soils(myB.Layers(jLayer).SoilTypeIndex).ElasticModulus
                        ' The modulus of the layer that holds the pile tip becomes the
                        ' bearing-stratum modulus.
                        If ELtop >= P2.Z - Lind And ELbottom < P2.Z - Lind Then Esbearing = Soils(myB.Layers(jLayer).SoilTypeIndex).ElasticModulus
                    Next
                    Dim ConvEPositive As Double
                    ' SI unit systems scale the stored modulus by 1 / ConvDX², the others by
                    ' ConvE, before it is divided by the soil modulus.
                    If (MOD_3D_Project.GeneralInfo.UnitSystem = Units.SI Or MOD_3D_Project.GeneralInfo.UnitSystem = Units.SItm Or MOD_3D_Project.GeneralInfo.UnitSystem = Units.SIcm) Then
                        ConvEPositive = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2 'convert from Kg/cm2  to Kn/cm2
                    Else
                        ConvEPositive = MOD_3D_Project.GeneralInfo.ConvE 'convert from Kg/cm2  to Kn/cm2
                    End If
                    Dim Ep As Double
                    ' Pile stiffness ratio: helical piles use the first steel modulus; other piles
                    ' use the modulus of their outer material from the first segment's section.
                    If P2.IsHelical Then
                        Ep = ConvEPositive * ModMain.Steel(0).E / EsAvegare
                    Else
                        ' Outer material codes match the Materials enum; any other code leaves Ep
                        ' at 0.
                        Dim ptyp = ModMain.NonHelicalSections(P2.Li(0).NonHelicalIndex).getExternalMaterial
                        If ptyp = GenericSectionElement.Materials.Steel Then
                            Ep = ConvEPositive * ModMain.Steel(0).E / EsAvegare
                        ElseIf ptyp = GenericSectionElement.Materials.Concrete Then
                            Ep = ConvEPositive * ModMain.Concrete(0).E / EsAvegare
                        ElseIf ptyp = GenericSectionElement.Materials.Timber Then
                            Ep = ConvEPositive * ModMain.Timber(0).E / EsAvegare
                        End If
                    End If

                    ' The depth is passed as a ratio to pile length, and the bearing modulus as a
                    ' ratio to the average modulus; the denominator is held to at least 1.
                    Zinteraction += PD.getInteraction(L, S, Ep, Z / (P2.Lfix + P2.Lfree), VsAvegare, Esbearing / Math.Max(1, EsAvegare))
                End If
            Next
            ' Adds the pile's own contribution of 1, so e.g. two neighbours at 0.3 each give 1.6
            ' and an efficiency of 0.625.
            Zinteraction += 1
            Zinteraction = 1.0R / Zinteraction
            ' The efficiency is floored at 0.01.
            Zinteraction = Math.Max(Zinteraction, 1 / 100)

            Return Zinteraction
        End Function
        ''' <summary>
        ''' Pairwise factor from the overlap of influence circles around the two pile heads.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenTwoPiles(ByRef P1 As Helical_Pile, ByRef P2 As Helical_Pile, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'interaction between pile 1 and pile 2
            Dim D1 As Double = P1.GetDiameterBasic(0, MyI) * 6
            Dim D2 As Double = P2.GetDiameterBasic(0, MyI) * 6
            Dim Ainter As Double = GeometryHelpers.Area_InteresectionCircles(D1, D2, P1.X, P1.Y, P2.X, P2.Y)
            ' No overlap means no interaction, so the factor is 1.0 and the caller subtracts
            ' nothing.
            If Ainter = 0 Then Return 1.0R
            Dim A2 As Double = Math.PI / 4 * (D2 ^ 2)
            Dim dx As Double = (A2 - Ainter) / A2
            ' Log fit on the free fraction of pile 2's zone, e.g. 30 % overlap gives 0.1162 ×
            ' ln(0.7) + 1 ≈ 0.959.
            dx = 0.1162 * Math.Log(dx) + 1
            Return (dx)
        End Function
        ''' <summary>
        ''' Same overlap fit as the head version, but with circles centred at the plan position of
        ''' each pile's tip.
        ''' </summary>
        Public Function CalculateAxialInteractionEffectBetweenTwoPiles_PileBearing(ByRef P1 As FootingModule.FootingPile, ByRef P2 As FootingModule.FootingPile, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'interaction between pile 1 and pile 2 based on bearing length 
            Dim i As Integer = 0
            ' Non-helical piles take the diameter of their last segment; a belled caisson uses its
            ' bell diameter directly, without the factor of six.
            If P1.Element.IsHelical = False Then i = P1.Element.MyPile.Li.Count - 1
            Dim D1 As Double = P1.Element.MyPile.GetDiameterBasic(i, MyI) * 6
            If P1.Element.IsHelical = False AndAlso P1.Element.MyPile.UseBelledCaisson Then D1 = P1.Element.MyPile.BelledDiam
            If P2.Element.IsHelical = False Then i = P2.Element.MyPile.Li.Count - 1
            Dim D2 As Double = P2.Element.MyPile.GetDiameterBasic(i, MyI) * 6
            If P2.Element.IsHelical = False AndAlso P2.Element.MyPile.UseBelledCaisson Then D2 = P2.Element.MyPile.BelledDiam
            'get bearing location of pile 1
            Dim X1 As Double = P1.Element.MyPile.X
            Dim Y1 As Double = P1.Element.MyPile.Y
            ' Angle 90 means vertical, so there is no offset; otherwise the tip moves horizontally
            ' by -length × cos(Angle) along AnglePlan, e.g. length 10 at 60° and plan 0° shifts X
            ' by -5.
            If P1.Element.MyPile.Angle <> 90 Then
                Dim Lx As Double = -P1.Element.MyPile.GetLength() * Math.Cos(ToRadians(P1.Element.MyPile.Angle))
                X1 += Lx * Math.Cos(ToRadians(P1.Element.MyPile.AnglePlan))
                Y1 += Lx * Math.Sin(ToRadians(P1.Element.MyPile.AnglePlan))
            End If
            Dim X2 As Double = P2.Element.MyPile.X
            Dim Y2 As Double = P2.Element.MyPile.Y
            If P2.Element.MyPile.Angle <> 90 Then
                Dim Lx As Double = -P2.Element.MyPile.GetLength() * Math.Cos(ToRadians(P2.Element.MyPile.Angle))
                X2 += Lx * Math.Cos(ToRadians(P2.Element.MyPile.AnglePlan))
                Y2 += Lx * Math.Sin(ToRadians(P2.Element.MyPile.AnglePlan))
            End If
            ' Overlap is measured at the tip positions, so battered piles that spread apart at
            ' depth interact less than their heads would suggest.
            Dim Ainter As Double = GeometryHelpers.Area_InteresectionCircles(D1, D2, X1, Y1, X2, Y2)

            If Ainter = 0 Then Return 1.0R
            Dim A2 As Double = Math.PI / 4 * (D2 ^ 2)
            Dim dx As Double = (A2 - Ainter) / A2
            dx = 0.1162 * Math.Log(dx) + 1
            Return (dx)
        End Function

        ''' <summary>
        ''' Same stage loop as the axial list; only Group_using_Z changes, using the tip-position
        ''' factor.
        ''' </summary>
        Public Function GenerateBearingInteractionListForFootingPilesAllStages(ByRef F As FootingModule.Footing, ByRef nStages As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef iPile As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2)) As List(Of Double)
            'this function sets the inteaction coefficient stage by stage
            'accounting for the active pile at its stage and the loads the inactive ones.
            Dim R As New List(Of Double)
            For jStages = 0 To nStages
                Dim myInteraction As Double = 1.0R
                Select Case F.VerticalGroupMode
                    Case FootingGroupMode.Group_using_Z
                        myInteraction = GenerateAxialInteractionFactorForFootingPilesAtStageBearing(F, jStages, iPile, MyI)
                    Case FootingGroupMode.User_defined_py_pz
                        myInteraction = F.Piles(jStages).PyGroup.ThirdFactor
                    Case FootingGroupMode.Poulos_elastic_theory
                        myInteraction = GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(F, jStages, iPile, MyI, DS, Soils)
                End Select
                R.Add(myInteraction)
            Next
            Return R
        End Function
        ''' <summary>
        ''' Stage wrapper using bearing diameters; it uses the same clamping and returns 1.0 when
        ''' the stage is inactive.
        ''' </summary>
        Public Function GenerateBearinglInteractionFactorForFootingPilesAtStage(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim i As Integer = Math.Min(F.IsActive.GetUpperBound(0), MyN1)
            If F.IsActive(i) = False Then Return 1.0R
            Return CalculateBearingInteractionEffectBetweenPileAndPileList(F.Piles(iPile).Element.MyPile, F.Piles, iPile, MyI)
        End Function
        ''' <summary>
        ''' Subtractive sum with a 0.2 floor, as in the axial versions, using the bearing-diameter
        ''' pairwise factor.
        ''' </summary>
        Public Function CalculateBearingInteractionEffectBetweenPileAndPileList(ByRef P2 As Helical_Pile, ByRef P1 As List(Of FootingModule.FootingPile), ByRef iPignore As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Zinteraction As Double = 1.0R
            If P1.Count <= 1 Then Return Zinteraction
            For i = 0 To P1.Count - 1
                If i <> iPignore Then
                    Dim dx As Double = CalculateBearingInteractionEffectBetweenTwoPiles(P1(i).Element.MyPile, P2, MyI)
                    Zinteraction += (-(1.0R - dx))
                End If
            Next
            Zinteraction = Math.Max(Zinteraction, 0.2)
            Return Zinteraction
        End Function
        ''' <summary>
        ''' Influence circles are six times the bearing diameter at segment 0 and sit at the pile
        ''' heads; otherwise the steps match the axial fit.
        ''' </summary>
        Public Function CalculateBearingInteractionEffectBetweenTwoPiles(ByRef P1 As Helical_Pile, ByRef P2 As Helical_Pile, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'interaction between pile 1 and pile 2
            Dim D1 As Double = P1.GetBearingDiameterBasic(0, MyI) * 6
            Dim D2 As Double = P2.GetBearingDiameterBasic(0, MyI) * 6
            Dim Ainter As Double = GeometryHelpers.Area_InteresectionCircles(D1, D2, P1.X, P1.Y, P2.X, P2.Y)
            If Ainter = 0 Then Return 1.0R
            Dim A2 As Double = Math.PI / 4 * (D2 ^ 2)
            Dim dx As Double = (A2 - Ainter) / A2
            dx = 0.1162 * Math.Log(dx) + 1
            Return (dx)
        End Function
        ''' <summary>
        ''' Rebuilds P as a new totals object, then folds every plot's maxima and minima into it;
        ''' the caller receives the new instance through ByRef.
        ''' </summary>
        Public Sub SetCriticalSummaryResults(ByRef P As DeformationPlotHelpers.AxialCapacityTotals, ByRef RL As List(Of DeformationPlotHelpers.DeformationPlot))
            P = New DeformationPlotHelpers.AxialCapacityTotals
            For Each R As DeformationPlotHelpers.DeformationPlot In RL
                P.Dmax = Math.Max(P.Dmax, R.Dmax)
                P.Dxmax = Math.Max(P.Dxmax, R.Dxmax)
                ' Minima compare against whatever the new totals object starts with, so they only
                ' drop below that starting value.
                P.MinDx = Math.Min(P.MinDx, R.Dxmin)
                P.Dymax = Math.Max(P.Dymax, R.Dymax)
                P.MinDy = Math.Min(P.MinDy, R.Dymin)
                P.MaxDz = Math.Max(P.MaxDz, R.AgMax)
                P.MinDz = Math.Min(P.MinDz, R.AgMin)
                P.MaxStrain = Math.Max(P.MaxStrain, R.AoMax)
                P.MinStrain = Math.Min(P.MinStrain, R.AoMin)
                P.MaxPressure = Math.Max(P.MaxPressure, R.ApMax)
                P.MinPressure = Math.Min(P.MinPressure, R.ApMin)
                P.MaxMomentX = Math.Max(P.MaxMomentX, R.MaxMomentX)
                P.MinMomentX = Math.Min(P.MinMomentX, R.MinMomentX)
                P.MaxMomentY = Math.Max(P.MaxMomentY, R.MaxMomentY)
                P.MinMomentY = Math.Min(P.MinMomentY, R.MinMomentY)
                P.MaxSlabLoad = Math.Max(P.MaxSlabLoad, R.ArMax)
                P.MinSlabLoad = Math.Min(P.MinSlabLoad, R.ArMin)
                P.MaxSlabStress = Math.Max(P.MaxSlabStress, R.AsMax)
                P.MinSlabStress = Math.Min(P.MinSlabStress, R.AsMin)
                P.MaxReaction = Math.Max(P.MaxReaction, R.AkMax)
                P.MinReaction = Math.Min(P.MinReaction, R.AkMin)
            Next

        End Sub
        ''' <summary>
        ''' Envelope across footings of their already-summarised axial totals; the reaction fields
        ''' are not carried into the result.
        ''' </summary>
        Public Shared Function GetPileCapCriticalSummary(ByRef FT As List(Of FootingModule.Footing)) As DeformationPlotHelpers.AxialCapacityTotals
            Dim Pret As New DeformationPlotHelpers.AxialCapacityTotals
            For Each ft1 In FT
                Dim R As DeformationPlotHelpers.AxialCapacityTotals = ft1.RES.Axial
                Pret.Dmax = Math.Max(Pret.Dmax, R.Dmax)
                Pret.Dxmax = Math.Max(Pret.Dxmax, R.Dxmax)
                Pret.MinDx = Math.Min(Pret.MinDx, R.MinDx)
                Pret.Dymax = Math.Max(Pret.Dymax, R.Dymax)
                Pret.MinDy = Math.Min(Pret.MinDy, R.MinDy)
                Pret.MaxDz = Math.Max(Pret.MaxDz, R.MaxDz)
                Pret.MinDz = Math.Min(Pret.MinDz, R.MinDz)
                Pret.MaxStrain = Math.Max(Pret.MaxStrain, R.MaxStrain)
                Pret.MinStrain = Math.Min(Pret.MinStrain, R.MinStrain)
                Pret.MaxPressure = Math.Max(Pret.MaxPressure, R.MaxPressure)
                Pret.MinPressure = Math.Min(Pret.MinPressure, R.MinPressure)
                Pret.MaxMomentX = Math.Max(Pret.MaxMomentX, R.MaxMomentX)
                Pret.MinMomentX = Math.Min(Pret.MinMomentX, R.MinMomentX)
                Pret.MaxMomentY = Math.Max(Pret.MaxMomentY, R.MaxMomentY)
                Pret.MinMomentY = Math.Min(Pret.MinMomentY, R.MinMomentY)
                Pret.MaxSlabLoad = Math.Max(Pret.MaxSlabLoad, R.MaxSlabLoad)
                Pret.MinSlabLoad = Math.Min(Pret.MinSlabLoad, R.MinSlabLoad)
                Pret.MaxSlabStress = Math.Max(Pret.MaxSlabStress, R.MaxSlabStress)
                Pret.MinSlabStress = Math.Min(Pret.MinSlabStress, R.MinSlabStress)
            Next
            Return Pret
        End Function
        ''' <summary>
        ''' Refreshes the reported lateral results of each pile; an exception on one pile is
        ''' swallowed so the remaining piles are still processed.
        ''' </summary>
        Public Sub SummarizeCriticalLateralPileResultsFooting(ByRef FT As FootingModule.Footing)
            For Each P In FT.Piles
                Try
                    P.Element.MyRes.UpdateAlllateralReported(Nothing, False)
                Catch ex As Exception
                End Try
            Next

        End Sub

        ' ConcreteSection(SectionType) for a new reinforced concrete section: 0, the rectangular
        ' defaults (the PileAnalyzer twin builds the same section with 0).
        Private Enum GENum As Integer
            NewRC = 0
        End Enum

        ' PrestressParameters.PrestressType codes: 0 the internally post-tensioned section (the
        ' PileAnalyzer twin and the wall design test the same guard, no external casing, with 0).
        Private Class Cls_Prestress_Section
            Public Enum type As Integer
                post_tension_internal = 0
            End Enum
        End Class
    End Class
End Module
