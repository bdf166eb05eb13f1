Partial Module WallDesign

    'Calculates the Wall's EI, as a function of ShapeType and the Structure
    Public Function GetWallEI(ByRef GeneralInfo As CountryLookup.ProjectModel, ByRef pWall As Wall, ByRef iConc As Integer, ByRef RebarData() As MaterialRoutines.Material, ByRef ShoringRebarData() As MaterialRoutines.Material, ByRef pSection As SummaryTableBuilder.DesignSection, Optional ByRef b_Result_UnitWeight_Mg_m3 As Boolean = False) As Double
        Dim ShapeType As Integer = pSection.ShapeType
        Dim bLaggingContributionEI As Boolean = (pSection.ShapeType = 3) And (pSection.UseLimitState)

        Dim fwe As Double, EI As Double, S As String

        ' Wall types below 17 and type 20 use a factor of one. Type 19 takes the factor from the
        ' general wall routine, which also receives EI and the label text S. Types 17, 18 and any
        ' type above 20 leave fwe at its default of zero.
        If pWall.WallType < 17 Or pWall.WallType = 20 Then
            fwe = 1
        ElseIf pWall.WallType = 19 Then
            fwe = SlopeStability.PAR_GEN_WALL_TH(pWall, EI, pSection.ProjectInfo.UnitSystem, pSection.ProjectInfo, S, "Pct(EI) = ", b_Result_UnitWeight_Mg_m3, pSection.ShapeType, pSection.Walls(iConc).MyWall, GeneralInfo, pSection.UseLimitState)
        End If

        ' EI is scaled by Ratio times Scale squared. For example, Ratio 1 and Scale 2 multiply EI
        ' by 4.
        EI *= (pSection.ProjectInfo.Ratio * pSection.ProjectInfo.Scale ^ 2)

        ' VB applies the power first: the result is EI times (fwe raised to the resource constant
        ' at index 43), divided by the constant at index 95. A zero fwe therefore gives zero for a
        ' positive exponent.
        GetWallEI = EI * fwe ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95)

    End Function

    ''' <summary>
    ''' Gives each section whose ID is -1 a new ID above the current maximum, in array order. For
    ''' example, IDs {3, -1, 5, -1} become {3, 6, 5, 7}. If every ID is -1, the first one becomes 0.
    ''' An empty array leaves the loop unrun.
    ''' </summary>
    Public Sub ExamineWallSectionIDs(ByRef pWall() As Wall)

        Dim i As Integer

        Dim nMaxID As Integer = GetMaxWallSectionID(pWall)

        For i = 0 To pWall.GetUpperBound(0)

            If pWall(i).ID = -1 Then
                nMaxID += 1
                pWall(i).ID = nMaxID
            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the first section in pWall that matches pWall1 is at an index above
    ''' zero. A match at index 0, no match at all, or a Nothing array gives False. The assignment of
    ''' True below is always superseded by one of the Return statements.
    ''' </summary>
    Public Function WallSectionMatchingIndex(ByRef pWall1 As Wall, ByRef pWall() As Wall) As Boolean

        WallSectionMatchingIndex = True
        If (pWall Is Nothing) Then Return False

        Dim i As Integer

        'Find Matching Wall Index
        For i = 0 To pWall.GetUpperBound(0)
            ' Only the first match decides the result. If indices 0 and 2 both match, index 0 is
            ' found first and the function returns False.
            If WallSectionMatches(pWall1, pWall(i)) Then
                If i <> 0 Then
                    Exit For
                Else '*** Matches Index 0 Wall
                    Return False
                End If
            End If
        Next i
        ' When the loop finishes without Exit For, VB leaves i at one past the upper bound, which
        ' marks "no match found".
        If i > pWall.GetUpperBound(0) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Ensures the wall has a secondary pile section. It gets type 15 and a diameter taken either
    ''' from the first diaphragm's height or from the separate empty-pile size. Its area is then
    ''' recalculated from that diameter.
    ''' </summary>
    Public Sub SetSecondaryPileSection(ByRef pWall As Wall, ByRef pProjectInfo As ProjectInfoHelper.ProjectInfo2)

        If pWall.SecondaryPile Is Nothing Then
            pWall.SecondaryPile = New SectionModule.ConcreteSection(1)
            pWall.SecondaryPile.Name = ""
        End If

        pWall.SecondaryPile.Type = 15
        pWall.SecondaryPile.Height = pWall.Diaphragm(0).Height

        If pWall.Secant_EmptyPile_Different Then
            ' The separate size is scaled and rounded to Alignment decimal places. Math.Round
            ' throws if that digit count is outside 0 to 15.
            pWall.SecondaryPile.Height = Math.Round(pWall.Secant_EmptyPile_Size * pProjectInfo.Scale, pProjectInfo.Alignment)
        End If

        ' Circular area from the diameter: a height of 0.6 gives 0.6² × π / 4 ≈ 0.283.
        pWall.SecondaryPile.Area = pWall.SecondaryPile.Height ^ 2 * Math.PI / 4

    End Sub

    ''' <summary>
    ''' Checks secant pile load points for case column i. Each diaphragm section and the empty
    ''' (secondary) pile get interaction envelopes. Where a point has nonzero Capacity, the load is
    ''' split between pile and empty piles in proportion to their stiffness. The governing stress
    ''' ratios and capacities are written back into pDeepExLoads.
    ''' </summary>
    Public Sub SecantPile_2ndReinf_Mcapacity(ByVal i As Integer, ByRef pDeepExLoads As WallAnalysis3.WallSection, ByVal Capacity() As Double, ByRef aConcrete() As MaterialRoutines.Material, ByRef aSteel() As MaterialRoutines.Material, ByRef pSection As SummaryTableBuilder.DesignSection, ByRef pCodes As ConcreteCodeDefaults.ConcreteCode, ByRef Zr As Double, ByRef pWall As Wall, ByRef fStress_Cap As Double, ByRef GeneralInfo As CountryLookup.ProjectModel)

        Dim j As Integer
        Dim gP As New ShearDesign.ShearCalculator

        Dim PphiStruc_Comp As Integer = pSection.ConcCodeIndex

        Dim iCodeEnum As Integer
        ' ACI maps to 3 and EC2 to 0. Any other code leaves the default 0, the same as EC2.
        If pCodes.IsACI Then
            iCodeEnum = 3
        ElseIf pCodes.IsEC2 Then
            iCodeEnum = 0
        End If

        gP.LastStatus = iCodeEnum
        gP.BarCount3 = PphiStruc_Comp

        ' nSections is an upper bound, so each array below holds one entry per diaphragm section.
        Dim nSections As Integer = pWall.Diaphragm.GetUpperBound(0)
        Dim pConcreteSectionPileWall(nSections) As SectionModule.ConcreteSection

        Dim pLTConcreteSectionEnv(nSections) As SectionAnalysis.SectionState
        Dim Pz(nSections) As Double
        Dim Pz_2(nSections) As Double

        Dim aVoidLoad As Double, aVoidMoment As Double
        Dim UPhi_Pz As Double, UPhi_Mz As Double, UPhi_P2 As Double, UPhi_M2 As Double
        Dim UPhi_Pz_Empty As Double, UPhi_Mz_Empty As Double, UPhi_P2_Empty As Double, UPhi_M2_Empty As Double

        'Set Concrete Sections from Wall
        Call Set_Dummy_ConcreteSectionsFromWall(gP, pWall, pConcreteSectionPileWall, PphiStruc_Comp, False, 15, False, pSection.ProjectInfo)

        'Get Envelopes
        Dim pConcreteSectionEnv As New SectionAnalysis.SectionState

        ' Design concrete and steel strengths are set on the secondary pile before its envelope is
        ' built from that section below.
        pWall.SecondaryPile.ConcreteDesignStrength = gP.Return_Fcd(pWall.SecondaryPile.ConcreteStrength, SlabDesign.MaterialCodes(PphiStruc_Comp).gConc, SlabDesign.MaterialCodes(PphiStruc_Comp).TensionStrength, gP.Return_kt(GeneralInfo.GeneralInfo, SlabDesign.MaterialCodes(PphiStruc_Comp)))
        pWall.SecondaryPile.DesignSteelYield = gP.Return_Fyd(SlabDesign.MaterialCodes(PphiStruc_Comp), pWall.SecondaryPile.SteelYieldStrength, SlabDesign.MaterialCodes(PphiStruc_Comp).gSteel, pSection.ProjectInfo)

        pConcreteSectionEnv.SetFromConcreteSection(pWall.SecondaryPile, 0.0#, True, True, True, 0, True, 1, aConcrete, aSteel, pSection.ProjectInfo)
        pConcreteSectionEnv.GenerateEnvelope(aSteel, aConcrete, pWall.SecondaryPile, SlabDesign.MaterialCodes(PphiStruc_Comp), fStress_Cap, GeneralInfo.GeneralInfo, False, False, 0.0#)
        ' The envelope's strains and capacities are copied into the section's AxialLoads and
        ' BarDiametersY arrays before the section is passed to
        ' DetermineAllowableMomentsFromEnvelope.
        GeometryHelpers.Array_Copy(pConcreteSectionEnv.Strains, pWall.SecondaryPile.AxialLoads, BinaryResources.GetDouble(3))
        GeometryHelpers.Array_Copy(pConcreteSectionEnv.Capacities, pWall.SecondaryPile.BarDiametersY, BinaryResources.GetDouble(3))

        Dim aEmptyLoad As Double = 0 : Dim aEmptyMoment As Double = 0
        ' aEmptyLoad and aEmptyMoment receive the empty pile's allowable values at a zero load.
        ' They are added to every load point's start capacities below.
        SectionModule.DetermineAllowableMomentsFromEnvelope(pWall.SecondaryPile, aEmptyLoad, aEmptyMoment, 0.0#, True)

        'Redefine for Pile with STIFFNESS Contributions
        Dim pConcreteSection_MultiplePiles As Integer = 1
        ' EI_Pile is the first diaphragm's inertia times the modulus of the wall concrete.
        Dim EI_Pile As Double = pWall.Diaphragm(0).MomentOfInertiaX
        EI_Pile *= GeneralInfo.Concrete(pWall.ConcMatIndex).ElasticModulus
        Dim iConcMat As Integer = pWall.ConcMatIndex
        If pWall.UnreinforcedConcMatIndex >= 0 Then iConcMat = pWall.UnreinforcedConcMatIndex
        ' The empty pile's EI scales with diameter to the fourth power. It uses the unreinforced
        ' concrete material when one is set (index ≥ 0) and otherwise the wall concrete.
        Dim EI_EmptyPile As Double = BinaryResources.GetDouble(311) * pWall.SecondaryPile.Height ^ 4 * GeneralInfo.Concrete(iConcMat).ElasticModulus
        ' Load shares follow relative stiffness: EI_Pile 300 and EI_EmptyPile 100 give rPile 0.75
        ' and rEmptyPile 0.25.
        Dim rPile As Double = EI_Pile / (EI_Pile + EI_EmptyPile)
        Dim rEmptyPile As Double = 1 - rPile

        'Adjust Pu of empty pile based on multiple piles
        If pWall.Secant_MultipleEmptyPiles Then
            ' With several empty piles, their capacities are multiplied by the count. rEmptyPile
            ' becomes the share of one empty pile: EI 300 and two empty piles of 100 give rPile
            ' 300/500 = 0.6 and rEmptyPile 0.4/2 = 0.2 each.
            pConcreteSection_MultiplePiles = pWall.Secant_NemptyPiles
            aEmptyLoad *= pWall.Secant_NemptyPiles
            aEmptyMoment *= pWall.Secant_NemptyPiles
            rPile = EI_Pile / (EI_Pile + pWall.Secant_NemptyPiles * EI_EmptyPile)
            rEmptyPile = (1 - rPile) / pConcreteSection_MultiplePiles
        End If

        ' Each diaphragm section gets its own envelope. Pz(j) and Pz_2(j) receive its allowable
        ' values at zero load, indexed later through SlabIndex.
        For j = 0 To nSections
            pLTConcreteSectionEnv(j) = New SectionAnalysis.SectionState

            pLTConcreteSectionEnv(j).SetFromConcreteSection(pConcreteSectionPileWall(j), 0.0#, True, True, True, 0, True, 1, aConcrete, aSteel, GeneralInfo.GeneralInfo)
            pLTConcreteSectionEnv(j).GenerateEnvelope(aSteel, aConcrete, pConcreteSectionPileWall(j), SlabDesign.MaterialCodes(PphiStruc_Comp), fStress_Cap, GeneralInfo.GeneralInfo, False, False, 0.0#)
            GeometryHelpers.Array_Copy(pLTConcreteSectionEnv(j).Strains, pConcreteSectionPileWall(j).AxialLoads, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(pLTConcreteSectionEnv(j).Capacities, pConcreteSectionPileWall(j).BarDiametersY, BinaryResources.GetDouble(3))

            'Calculate Axial and Moment Capacities at Outside Edge
            Call SectionModule.DetermineAllowableMomentsFromEnvelope(pConcreteSectionPileWall(j), _
                                                       Pz(j),
                                                       Pz_2(j), 0.0#, True)
        Next
        ' Load points marked Excluded for column i are skipped and keep their previous check
        ' values.
        Dim nTotal_DeepExLoadPoints As Integer = pDeepExLoads.GetElementUpperBound()
        For j = 0 To nTotal_DeepExLoadPoints
            If Not pDeepExLoads.Excluded(j, i) Then

                'Handle NORMAL STR CASE
                Dim pdjStr_Start As Double = Pz(pDeepExLoads.SlabIndex(j)) + aEmptyLoad
                ' Start capacities combine the section at this point's SlabIndex with the empty
                ' pile's zero-load values.
                Dim pdjStrM_Start As Double = Pz_2(pDeepExLoads.SlabIndex(j)) + aEmptyMoment

                ' With user rebars the second capacity comes from Pz_2. Otherwise the first
                ' capacity is passed for both sides.
                If pConcreteSectionPileWall(pDeepExLoads.SlabIndex(j)).UseUserRebars Then
                    pDeepExLoads.StressCheckM(j, i) = WALL_STR_CHECK(pDeepExLoads.Moment(j, i), pdjStr_Start, pdjStrM_Start, Zr)
                Else
                    pDeepExLoads.StressCheckM(j, i) = WALL_STR_CHECK(pDeepExLoads.Moment(j, i), pdjStr_Start, pdjStr_Start, Zr)
                End If

                ' StressCheck starts equal to the moment check and is raised only in the
                ' nonzero-Capacity branch.
                pDeepExLoads.StressCheck(j, i) = pDeepExLoads.StressCheckM(j, i)

                ' For a nonzero Capacity the start values are recomputed for the pile's share,
                ' rPile × Capacity. The empty pile's values are taken at its own share, rEmptyPile
                ' × Capacity.
                If Capacity(j) <> 0 Then
                    'Get Allowable Moments in the Pile share only
                    Call SectionModule.DetermineAllowableMomentsFromEnvelope(pConcreteSectionPileWall(pDeepExLoads.SlabIndex(j)), _
                                                               pdjStr_Start, pdjStrM_Start, rPile * Capacity(j), True)

                    'Calculate Axial and Moment Capacities including Void Effects
                    Call SectionModule.DetermineAllowableMomentsFromEnvelope(pWall.SecondaryPile, aVoidLoad, aVoidMoment, rEmptyPile * Capacity(j), True)

                    'Calc Axial and Moment Loads including Void Contributions
                    pdjStr_Start += aVoidLoad * pConcreteSection_MultiplePiles
                    ' Void contributions are counted once per empty pile, so two empty piles
                    ' double aVoidLoad and aVoidMoment.
                    pdjStrM_Start += aVoidMoment * pConcreteSection_MultiplePiles

                    'Calc Stress Check Moment
                    Dim pdjStrLoad_VOIDED As Double = WALL_STR_CHECK(pDeepExLoads.Moment(j, i), pdjStr_Start, pdjStr_Start, Zr)
                    ' The voided moment check replaces the one set above and passes pdjStr_Start
                    ' for both sides.
                    pDeepExLoads.StressCheckM(j, i) = pdjStrLoad_VOIDED

                    ' Pile and empty pile are each loaded with their stiffness share of both
                    ' moment and Capacity. The returned capacity components are then summed.
                    Call pConcreteSectionPileWall(nSections).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(pConcreteSectionPileWall(pDeepExLoads.SlabIndex(j)), _
                                                                                                                    UPhi_Pz, UPhi_Mz, UPhi_P2, UPhi_M2, _
                                                                                                                    rPile * pDeepExLoads.Moment(j, i), rPile * Capacity(j), False)
                    Call pWall.SecondaryPile.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(pWall.SecondaryPile, _
                                                                                    UPhi_Pz_Empty, UPhi_Mz_Empty, UPhi_P2_Empty, UPhi_M2_Empty, _
                                                                                    rEmptyPile * pDeepExLoads.Moment(j, i), rEmptyPile * Capacity(j), False)

                    'Redefine the Loading
                    UPhi_Pz += UPhi_Pz_Empty * pConcreteSection_MultiplePiles
                    ' Only the Pz and Mz components are combined, with the empty pile's part
                    ' counted once per empty pile.
                    UPhi_Mz += UPhi_Mz_Empty * pConcreteSection_MultiplePiles

                    'Cacl Stress Check based on Combined Load Vector
                    Dim pStrLoadVector_VOIDED As Double
                    Try
                        ' The ratio is Zr times the load vector length over the capacity vector
                        ' length. Moment 30 and Capacity 40 give 50; against capacities (100, 0)
                        ' the result is 0.5 × Zr. Double division by a zero length gives infinity
                        ' or NaN rather than an exception. The Catch uses the resource constant at
                        ' index 88.
                        pStrLoadVector_VOIDED = Zr * Math.Sqrt(pDeepExLoads.Moment(j, i) ^ 2 + Capacity(j) ^ 2) / (Math.Sqrt(UPhi_Pz ^ 2 + UPhi_Mz ^ 2))
                    Catch ex As Exception
                        pStrLoadVector_VOIDED = BinaryResources.GetDouble(88)
                    End Try

                    ' The governing check is the larger of the voided moment check and the
                    ' load-vector check.
                    pDeepExLoads.StressCheck(j, i) = Math.Max(pDeepExLoads.StressCheckM(j, i), pStrLoadVector_VOIDED)
                End If

                ' Capacities are the start values divided by Zr. After the voided branch these
                ' values already include the void contributions. Without user rebars both sides
                ' use the first value.
                If pConcreteSectionPileWall(pDeepExLoads.SlabIndex(j)).UseUserRebars Then pDeepExLoads.CapacityNegative(j, i) = pdjStr_Start / Zr : pDeepExLoads.CapacityPositive(j, i) = pdjStrM_Start / Zr Else pDeepExLoads.CapacityNegative(j, i) = pdjStr_Start / Zr : pDeepExLoads.CapacityPositive(j, i) = pdjStr_Start / Zr

            End If
        Next j

    End Sub

    ''' <summary>
    ''' Case-insensitive search by Tag that returns the first matching section, or Nothing for a
    ''' Nothing tag or no match.
    ''' </summary>
    Public Function GetWallSectionByTag(ByRef pWall() As Wall, ByRef iTag As String) As Wall

        If iTag Is Nothing Then Return Nothing

        Dim i As Integer
        For i = 0 To pWall.GetUpperBound(0)
            If pWall(i).Tag.ToUpper = iTag.ToUpper Then Return pWall(i)
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Same search as GetWallSectionByTag but returns the index, with -1 for a Nothing tag or no
    ''' match.
    ''' </summary>
    Public Function GetWallSectionIndexByTag(ByRef pWall() As Wall, ByRef iTag As String) As Integer

        If iTag Is Nothing Then Return -1

        Dim i As Integer
        For i = 0 To pWall.GetUpperBound(0)
            If pWall(i).Tag.ToUpper = iTag.ToUpper Then Return i
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Builds a closed outline of a steel pile wall in zGrp. It clamps the left and right surface
    ''' levels to the pile's vertical extent and converts the model points to drawing coordinates
    ''' before adding the polygon.
    ''' </summary>
    Public Sub SteelPileWall_GenGRP(ByRef zGrp As Drawing2D.GraphicsPath, ByRef pZoneObject As WallAnalysis.RetainingWall, ByRef pBx As StageListHelpers.StageSettings, ByRef pSection As SummaryTableBuilder.DesignSection, ByRef Bx As Double, ByRef pProject As GraphDrawing2.GraphSettings, ByRef iL As Integer, ByRef I0 As Integer, ByRef pWall As Wall)


        'Create Pile Border
        Dim Ht As Double = pWall.Beam.D * pSection.ProjectInfo.Span
        Dim T As Double = pWall.Width

        'Set Number of Points
        Dim nPoints As Integer = 19

        Dim xPile(nPoints - 1) As Double
        Dim yPile(nPoints - 1) As Double
        Dim xMin As Double
        Dim xMax As Double

        'Set Pile points
        xPile(1) = Bx + 0.5 * (T - Ht) : yPile(1) = pZoneObject.Top
        ' Top points are centred on the wall width. Bx 0, width 1.0 and depth 0.6 place them at x
        ' 0.2 and x 0.8.
        xPile(18) = Bx + 0.5 * (T + Ht) : yPile(18) = pZoneObject.Top

        ' Reset clears any earlier figure so repeated calls do not accumulate polygons.
        zGrp.Reset()
        ' Despite their names, xMax and xMin hold the Y levels of the first right-surface point
        ' and last left-surface point.
        xMax = pBx.RightSurface(0).Y
        xMin = pBx.LeftSurface(pBx.LeftSurface.GetUpperBound(0)).Y

        ' Both levels are clamped into [Top − L, Top]. With Top 10 and L 8, a level of 12 becomes
        ' 10 and a level of 1 becomes 2.
        xMax = Math.Min(xMax, pZoneObject.Top)
        xMax = Math.Max(xMax, pZoneObject.Top - pZoneObject.L)
        xMin = Math.Min(xMin, pZoneObject.Top)
        xMin = Math.Max(xMin, pZoneObject.Top - pZoneObject.L)

        'Add Lower Left Corner
        yPile(0) = xMin : If xMin < pZoneObject.Top Then xPile(0) = xPile(1) Else xPile(0) = Bx
        ' When the left level is below the top, point 0 sits at the pile edge; otherwise it sits
        ' at the wall edge Bx.
        xPile(3) = Bx : yPile(3) = xMin

        'Add Upper Left Corner
        xPile(2) = Bx : yPile(2) = pZoneObject.Top - pZoneObject.L


        'Add Upper Right Corner
        xPile(15) = Bx + pWall.Width : yPile(15) = yPile(2)

        'Add Lower Right Corner
        xPile(16) = xPile(15) : yPile(16) = xMax
        ' The right side mirrors the left: below the top the point uses the pile edge, otherwise
        ' the wall edge.
        If xMax < pZoneObject.Top Then xPile(17) = xPile(18) Else xPile(17) = xPile(15)
        yPile(17) = xMax

        Dim p(nPoints - 1) As PointF
        ' GenPointsF converts the model arrays into drawing points using iL, I0 and the graph
        ' settings. AddPolygon then closes the shape.
        Call SummaryTableBuilder.GenPointsF(p, xPile, yPile, iL, I0, pProject)

        zGrp.AddPolygon(p)

    End Sub

    ''' <summary>
    ''' LagType 0 reads the timber lagging table, 1 the concrete lagging section height, and 2 the
    ''' steel thickness field. Any other type returns 0.
    ''' </summary>
    Public Function WallLaggingThick(ByRef pWall As Wall, ByRef pProject As CountryLookup.ProjectModel) As Double

        WallLaggingThick = 0
        Select Case pWall.LagType
            Case 0
                WallLaggingThick = pProject.TimberLaggings(pWall.LagIndex_Timber).Thickness
            Case 1
                WallLaggingThick = pProject.ConcreteLaggings(pWall.LagIndex_Conc).Section.Height
            Case 2
                WallLaggingThick = pWall.Lag_SteelT

        End Select
        Return WallLaggingThick

    End Function

    ''' <summary>
    ''' Returns -1 for an empty array or when every ID is -1, so the first ID assigned in
    ''' ExamineWallSectionIDs is 0.
    ''' </summary>
    Public Function GetMaxWallSectionID(ByRef pWall() As Wall) As Integer

        Dim i As Integer

        GetMaxWallSectionID = -1
        For i = 0 To pWall.GetUpperBound(0)
            GetMaxWallSectionID = Math.Max(GetMaxWallSectionID, pWall(i).ID)
        Next

    End Function

    ''' <summary>
    ''' Returns the stored spacing unchanged; pProject is not read.
    ''' </summary>
    Public Function SetActiveWallSpacing_CN_CODE(ByRef pWall As Wall, ByRef pProject As ProjectInfoHelper.ProjectInfo2) As Double

        'Return Result as a Function of Previous Designs
        Return pWall.S

    End Function

    ''' <summary>
    ''' Only wall type 0 gets a derived passive spacing. All other types return pWall.S.
    ''' </summary>
    Public Function SetPassiveWallSpacing_CN_CODE(ByRef pWall As Wall, ByRef pProject As ProjectInfoHelper.ProjectInfo2) As Double

        'Return Result as a Function of Previous Designs
        Dim S As Double = pWall.S

        If pWall.WallType = 0 Then
            Dim Lo As Double
            Dim bRelaxD_Width As Boolean

            'Set Passive Wall Width
            Dim W As Double

            W = pWall.Width 'This represents the passive width of the Wall without any lagging addendum in consideration

            ' Widths are compared after rounding to two decimals, so tiny floating differences do
            ' not switch the branch. An unreinforced beam at least as deep as the wall width uses
            ' its flange width. Otherwise the wall width is used, and the relaxation factor
            ' applies.
            If Not pWall.UseReinforcement Then
                If (Math.Round(pWall.Beam.D * pProject.Span, 2) >= Math.Round(W, 2)) Then
                    Lo = pWall.Beam.bf * pProject.Span
                Else
                    Lo = W
                    bRelaxD_Width = True
                End If
            Else
                Lo = W
                bRelaxD_Width = True
            End If

            Dim C1 As Double = 1 : Dim ScC1 As Double = BinaryResources.GetDouble(60)

            ' In unit system 1, the threshold C1 and the offset ScC1 are both scaled by the
            ' resource constant at index 310.
            If pProject.UnitSystem = 1 Then C1 = C1 * BinaryResources.GetDouble(310) : ScC1 = ScC1 * BinaryResources.GetDouble(310)

            ' Widths up to C1 are multiplied by the index-83 constant before the offset is added;
            ' wider ones get the offset alone.
            If Lo <= C1 Then
                S = BinaryResources.GetDouble(83) * Lo + ScC1
            Else
                S = Lo + ScC1
            End If

            ' The relaxation factor is the index-247 constant. The result is then capped so it
            ' never exceeds the wall's own spacing.
            If bRelaxD_Width Then S = S * BinaryResources.GetDouble(247)

            S = Math.Min(S, pWall.S)

        End If

        'Return Result
        Return S

    End Function

    ''' <summary>
    ''' Only types 0 and 3 can be trimmed, and only when reinforced, not plain concrete, and wider
    ''' (at two decimals) than the beam depth times span. Type 3 also needs IsCombined. The guards
    ''' above cover every other type, so the branches below always return.
    ''' </summary>
    Public Function TrimWall(ByRef pWall As Wall, ByRef pProject As ProjectInfoHelper.ProjectInfo2) As Boolean

        If (pWall.WallType <> 0) And (pWall.WallType <> 3) Then Return False
        If (Not pWall.UseReinforcement) Or (pWall.UsePlainConcrete) Then Return False
        If Math.Round(pWall.Width, 2) <= Math.Round(pWall.Beam.D * pProject.Span, 2) Then Return False

        If (pWall.WallType = 0) Then
            Return True
        ElseIf pWall.WallType = 3 Then
            Return pWall.IsCombined
        End If

    End Function

    ''' <summary>
    ''' Only LagType 0 reads Depth from the concrete lagging array at LagIndex_Conc; every other
    ''' type returns 0.
    ''' </summary>
    Public Function WallLaggingArchingAngle(ByRef pWall As Wall, ByRef pL() As LaggingDesign.ConcreteLagging) As Double

        WallLaggingArchingAngle = 0
        If pWall.LagType = 0 Then WallLaggingArchingAngle = pL(pWall.LagIndex_Conc).Depth
        Return WallLaggingArchingAngle

    End Function

    ''' <summary>
    ''' Returns whether the section counts as reinforced concrete. It also sets bPlainConcrete and
    ''' the shear reinforcement ratio for diaphragm iSection; types not listed stay not reinforced,
    ''' plain, with a ratio of 0.
    ''' </summary>
    Public Function WallUsesRConcrete(ByRef pWall As Wall, ByRef bPlainConcrete As Boolean, ByRef RhoShear As Double, ByRef pProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef iSection As Integer) As Boolean

        Dim bUsesRC As Boolean = False
        Dim bPlain As Boolean = True
        RhoShear = 0

        Select Case pWall.WallType
            Case 0, 2, 3
                If pWall.UseReinforcement And Not pWall.UsePlainConcrete Then
                    bUsesRC = True
                    bPlain = False
                    Try
                        ' Two legs of shear bar area over vertical spacing times span: area
                        ' 0.0001, spacing 0.2 and span 1 give 0.001. An exception while reading
                        ' the section, such as iSection outside the Diaphragm array, leaves the
                        ' ratio at 0.
                        RhoShear = 2 * pWall.Diaphragm(iSection).ShearRebar.SteelArea / (pWall.Diaphragm(iSection).ShearSpacingVertical * pProjectInfo.Span)
                    Catch ex As Exception
                        RhoShear = 0
                    End Try
                End If
            Case 1
                bUsesRC = False
            ' Type 4 is flagged reinforced and plain together.
            Case 4
                bUsesRC = True
                bPlain = True
                Try
                    ' The ratio is scaled by flange width over horizontal spacing, giving the
                    ' number of bar legs across the flange.
                    RhoShear = pWall.Diaphragm(iSection).FlangeWidth / pWall.Diaphragm(iSection).ShearSpacingHorizontal * pWall.Diaphragm(iSection).ShearRebar.SteelArea / (pWall.Diaphragm(iSection).ShearSpacingVertical * pProjectInfo.Span)
                Catch ex As Exception
                    RhoShear = 0
                End Try
            Case 5
                bUsesRC = False
        End Select

        bPlainConcrete = bPlain
        Return bUsesRC

    End Function

    ''' <summary>
    ''' Reshapes the cantilever wall's displacement profile in column I0 between a level bl below
    ''' the toe and the point where it meets the solver grid. The middle portion is realigned in two
    ''' pieces and scaled, then the column is written back.
    ''' </summary>
    Public Sub CALTRANS_AdjustCantileverWallDisplacements(ByRef pWall As StageListHelpers.StageSettings, ByRef pBxLine As WallAnalysis.WallSolver, ByRef nEnd As Integer, ByRef I0 As Integer)

        Dim I1 As Integer, j As Integer
        Dim I2 As Integer

        Dim pWallTipToeIndex As Integer = pBxLine.RES.bb(I0)
        Dim pWallTipToeEL As Double = pBxLine.RES.EL(pWallTipToeIndex)
        ' The toe index comes from RES.bb for this column, and iEL is bl below the toe elevation.
        Dim iEL As Double = pBxLine.RES.EL(pWallTipToeIndex) - pWall.bl

        I1 = Find_iAtEL(pBxLine, iEL)

        Dim EL_1Dp As Double

        ' A negative index means the elevation was not found on the grid, and the displacements
        ' are left unchanged.
        If I1 < 0 Then Exit Sub

        'Now adjust the Wall Displacements
        EL_1Dp = iEL + pWall.bl * (BinaryResources.GetDouble(88) - pWall.WedgeSettings.f) / BinaryResources.GetDouble(88)
        ' EL_1Dp, set just above, lies between iEL and the toe. With f equal to the index-88
        ' constant it equals iEL, and with f zero it equals the toe elevation.
        I2 = Find_iAtEL(pBxLine, EL_1Dp)
        Dim IMid As Integer

        'Calc Mid-Point
        IMid = Find_iAtEL(pBxLine, (EL_1Dp + iEL) / 2.0#)

        'Setup Wall to be Updated
        Dim i2Tip As Integer = pBxLine.RES.EL.GetUpperBound(0)
        ' Displacements are edited in a local copy and written back only at the end.
        Dim dX(i2Tip) As Double
        For j = 0 To i2Tip
            dX(j) = pBxLine.DisplacementDx(j, I0)
        Next

        ' The first realignment may alter the mid-point value, so it is saved and restored before
        ' the second realignment uses IMid as an end point.
        Dim pX As Double = dX(IMid)

        Call SoilSpringSetup.Reallign_DX(I0, pBxLine, IMid, I2, dX, 0.0#, 0.0#, False, True, False)

        'Restore the Mid-Point
        dX(IMid) = pX

        Call SoilSpringSetup.Reallign_DX(I0, pBxLine, I1, IMid, dX, 0.0#, 0.0#, False, False, False)

        ' Points from IMid to I1 are multiplied by the index-3 constant. The loop runs only when
        ' IMid is not past I1.
        For j = IMid To I1
            dX(j) *= BinaryResources.GetDouble(3)
        Next

        'Store the Wall Displacements
        For j = 0 To i2Tip
            pBxLine.DisplacementDx(j, I0) = dX(j)
        Next

    End Sub

    ''' <summary>
    ''' Anchored-wall version: it realigns the column at two points, zeroes everything past I1 and
    ''' writes back. It then finds where displacement first changes sign below the toe and reshapes
    ''' the span between that point and I1.
    ''' </summary>
    Public Sub CALTRANS_AdjustAnchWallDisplacements(ByRef pWall As StageListHelpers.StageSettings, ByRef pBxLine As WallAnalysis.WallSolver, ByRef nEnd As Integer, ByRef nStage As Integer, ByRef I0 As Integer)
        Dim I1 As Integer, j As Integer
        Dim I2 As Integer

        Dim pWallTipToeIndex As Integer = pBxLine.RES.bb(I0)
        Dim pWallTipToeEL As Double = pBxLine.RES.EL(pWallTipToeIndex)
        Dim iEL As Double = pBxLine.RES.EL(pWallTipToeIndex) - pWall.bl

        I1 = Find_iAtEL(pBxLine, iEL)
        ' EL_1Dp uses the same interpolation between iEL and the toe as the cantilever routine.
        Dim EL_1Dp As Double = iEL + pWall.bl * (BinaryResources.GetDouble(88) - pWall.WedgeSettings.f) / BinaryResources.GetDouble(88)
        I2 = Find_iAtEL(pBxLine, EL_1Dp)

        Dim i2Tip As Integer = pBxLine.RES.EL.GetUpperBound(0)

        Dim dX(i2Tip) As Double
        For j = 0 To i2Tip
            dX(j) = pBxLine.DisplacementDx(j, I0)
        Next j
        ' The two-point realignment uses I2 and the stage number on the local copy.
        Call SoilSpringSetup.Reallign_DX_AtTwoPoints(I0, pBxLine, I2, nStage, dX)

        ' Entries after I1 are set to zero.
        If I1 < dX.GetUpperBound(0) Then
            For j = I1 + 1 To dX.GetUpperBound(0) : dX(j) = 0 : Next
        End If

        'Store the Wall Displacements
        For j = 0 To i2Tip
            pBxLine.DisplacementDx(j, I0) = dX(j)
        Next

        Dim pxMax As Double, jMax As Integer
        pxMax = 0

        ' For nEnd ≤ 0 the search is for a positive-to-non-positive change below the toe.
        ' Otherwise it is for the reverse; pxMax takes the extreme value above the toe.
        If nEnd <= 0 Then
            For j = 0 To pWallTipToeIndex
                pxMax = Math.Max(pxMax, pBxLine.DisplacementDx(j, I0))
            Next

            jMax = -1

            For j = pWallTipToeIndex + 1 To i2Tip
                ' jMax is the first index below the toe where the sign flips; it stays -1 if no
                ' flip is found.
                If pBxLine.DisplacementDx(j, I0) <= 0 And pBxLine.DisplacementDx(j - 1, I0) > 0 Then jMax = j : Exit For
            Next

        Else

            For j = 0 To pWallTipToeIndex
                pxMax = Math.Min(pxMax, pBxLine.DisplacementDx(j, I0))
            Next

            jMax = -1

            For j = pWallTipToeIndex + 1 To i2Tip
                If pBxLine.DisplacementDx(j, I0) >= 0 And pBxLine.DisplacementDx(j - 1, I0) < 0 Then jMax = j : Exit For
            Next

        End If

        If jMax > 0 Then
            ' CInt rounds halves to even: indices 5 and 8 give 6, and 5 and 10 give 8.
            Dim IMid As Integer = CInt((jMax + I1) / 2)
            Dim d1 As Double = dX(IMid)
            Call SoilSpringSetup.Reallign_DX(I0, pBxLine, IMid, jMax, dX, 0.0#, 0.0#, False, True, False)
            dX(IMid) = d1

            Call SoilSpringSetup.Reallign_DX(I0, pBxLine, I1, IMid, dX, 0.0#, 0.0#, False, False, False)

            Dim WMagnify As Double = BinaryResources.GetDouble(3)
            Dim k As Integer
            For j = jMax To IMid
                dX(j) *= WMagnify
            Next j

            ' The mid-point is zeroed, then points past it take the negated values starting after
            ' jMax. With jMax 10, IMid 12 and I1 14, dX(13) becomes −dX(11) and dX(14) becomes
            ' −dX(12), which is now 0.
            k = jMax : dX(IMid) = 0
            For j = IMid + 1 To I1
                k += 1 : dX(j) = -dX(k)
            Next j

            'Store the Wall Displacements
            For j = jMax + 1 To I1
                ' Only indices after jMax up to I1 are rewritten; earlier ones keep the values
                ' stored above.
                pBxLine.DisplacementDx(j, I0) = dX(j)
            Next

        End If

    End Sub

End Module
