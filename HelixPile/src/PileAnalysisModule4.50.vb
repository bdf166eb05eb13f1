Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Turns the footing's stage loads into slab point loads according to `LoadType`. Type 0
        ''' applies the footing resultants, times `MyMultipler`, at the origin. Type 1 applies each
        ''' load's critical values at its own X and Y, plus its dynamic sub-loads. Type 2 applies
        ''' the unscaled resultants and then every sub-load, dynamic or not. Any other `LoadType`
        ''' adds nothing.
        ''' </summary>
        Public Sub PassPointLoadsToPileCapGroup(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef MySlabs As PileSlabAnalysis.SlabPileModel, ByRef MyMultipler As Double)

            Select Case myFooting.LoadType
                Case 0
                    ' pointload mult
                    Dim Fx As Double = myFooting.ShearX(iStage) * MyMultipler
                    Dim Fy As Double = myFooting.ShearY(iStage) * MyMultipler
                    ' The vertical force is the footing pressure with its sign flipped; the same
                    ' flip is used for the other load types below.
                    Dim Fz As Double = -myFooting.Pressures(iStage) * MyMultipler
                    Dim Mx As Double = myFooting.MomentX(iStage) * MyMultipler
                    Dim My As Double = myFooting.MomentY(iStage) * MyMultipler
                    Dim Mz As Double = myFooting.Torsion(iStage) * MyMultipler

                    MySlabs.Slab.addSlabPointLoad(Fx, Fy, Fz, My, Mx, Mz, 0, 0, False, 0)

                Case 1
                    ' In this case no torsion is passed; `Mz` stays zero for every point load
                    ' added, including the dynamic ones.
                    Dim Mz As Double = 0.0
                    For k As Integer = 0 To myFooting.MyLoads.Count - 1 Step 1
                        Dim Fz As Double = -myFooting.MyLoads(k).ReturnCriticalLoadAxial(iStage)
                        Dim Fy As Double = myFooting.MyLoads(k).ReturnCriticalLoadHorizontalyy(iStage)
                        Dim Fx As Double = myFooting.MyLoads(k).ReturnCriticalLoadHorizontalxx(iStage)
                        Dim Mx As Double = myFooting.MyLoads(k).MomentResults(iStage)
                        Dim My As Double = myFooting.MyLoads(k).ExtraResultsH(iStage)

                        ' Mult PointLoads
                        MySlabs.Slab.addSlabPointLoad(Fx, Fy, Fz, My, Mx, Mz, myFooting.MyLoads(k).X, myFooting.MyLoads(k).Y, False, 0)
                        'IMPORTANT additions for DYNAMIC
                        'add the earthquake dynamic effect
                        For s As Integer = 0 To myFooting.MyLoads(k).MyLoads.Count - 1
                            ' Only the sub-loads flagged as dynamic excitation are added as extra
                            ' point loads. They keep their multiplier id, so the slab can tell
                            ' them apart from the static load added just before.
                            If myFooting.MyLoads(k).MyLoads(s).isDynamicExcitation = True Then
                                Fx = myFooting.MyLoads(k).MyLoads(s).FX(iStage)
                                Fy = myFooting.MyLoads(k).MyLoads(s).FY(iStage)
                                Fz = -myFooting.MyLoads(k).MyLoads(s).FZ(iStage)
                                Mx = myFooting.MyLoads(k).MyLoads(s).Mx(iStage)
                                My = myFooting.MyLoads(k).MyLoads(s).My(iStage)
                                MySlabs.Slab.addSlabPointLoad(Fx, Fy, Fz, Mx, My, Mz, myFooting.MyLoads(k).X, myFooting.MyLoads(k).Y, myFooting.MyLoads(k).MyLoads(s).isDynamicExcitation, myFooting.MyLoads(k).MyLoads(s).excitationMultiplierId)
                            End If
                        Next
                    Next

                Case 2
                    ' Here the resultants are not multiplied, unlike load type 0.
                    Dim Fx As Double = myFooting.ShearX(iStage)
                    Dim Fy As Double = myFooting.ShearY(iStage)
                    Dim Fz As Double = -myFooting.Pressures(iStage)
                    Dim Mx As Double = myFooting.MomentX(iStage)
                    Dim My As Double = myFooting.MomentY(iStage)
                    Dim Mz As Double = myFooting.Torsion(iStage)
                    MySlabs.Slab.addSlabPointLoad(Fx, Fy, Fz, Mx, My, Mz, 0, 0, False, 0)

                    For k As Integer = 0 To myFooting.MyLoads.Count - 1 Step 1
                        ' Every sub-load of every load is added at its parent load's position,
                        ' each carrying its own dynamic flag and multiplier id.
                        For s As Integer = 0 To myFooting.MyLoads(k).MyLoads.Count - 1 Step 1
                            Fx = myFooting.MyLoads(k).MyLoads(s).FX(iStage)
                            Fy = myFooting.MyLoads(k).MyLoads(s).FY(iStage)
                            Fz = -myFooting.MyLoads(k).MyLoads(s).FZ(iStage)
                            Mx = myFooting.MyLoads(k).MyLoads(s).Mx(iStage)
                            My = myFooting.MyLoads(k).MyLoads(s).My(iStage)
                            MySlabs.Slab.addSlabPointLoad(Fx, Fy, Fz, Mx, My, Mz, myFooting.MyLoads(k).X, myFooting.MyLoads(k).Y, myFooting.MyLoads(k).MyLoads(s).isDynamicExcitation, myFooting.MyLoads(k).MyLoads(s).excitationMultiplierId)
                        Next
                    Next


            End Select
        End Sub


        ''' <summary>
        ''' The footing's area loads of the stage on the slab, as the 3D pile group model passes them: a full-area
        ''' pressure, or one on the load's outline turned and moved to the footing's place; then the
        ''' cap weight's excess over a factor of 1 when the load acts downwards.
        ''' </summary>
        Public Sub PassAreaLoadsToPileCapGroup(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef MySlabs As PileSlabAnalysis.SlabPileModel, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef POZ_DIRZ As Double)
            ' Area loads that are inactive in the stage are skipped. The pressure comes from the
            ' load's design value for the code set and the vertical direction sign.
            For j As Integer = 0 To myFooting.MyAreaLoads.Count - 1
                If myFooting.MyAreaLoads(j).IsActive(iStage) Then
                    Dim Load As Double = myFooting.MyAreaLoads(j).ReturnDesignPressure(iStage, tempUserCode, POZ_DIRZ)
                    If myFooting.MyAreaLoads(j).IsFullAreaLoad Then
                        MySlabs.slab.addSAreaLoad(Load, True)
                    Else
                        Dim AreaPerim As New SurfaceLineModule.SurfaceLine
                        myFooting.MyAreaLoads(j).Surface.Copy(AreaPerim)
                        ' The outline is turned about the local origin before it is moved. Moving
                        ' first would make it swing about the global origin instead of the
                        ' footing.
                        If myFooting.THETA <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(AreaPerim.Points, 0, 0, GeometryHelpers.ToRadians(myFooting.THETA))
                        ' The shift is `CenterX + Width` and `CenterY + Depth`.
                        GeometryHelpers.Move_Coordinates(AreaPerim.Points, myFooting.CenterX + myFooting.Width, myFooting.CenterY + myFooting.Depth)
                        MySlabs.slab.addSAreaLoad(Load, False, AreaPerim.Points)
                    End If
                End If
            Next
            ' Example: with `F_LP` at 1.2 and `POZ_DIRZ` at 1, an extra full-area pressure of 0.2
            ' times the cap weight pressure is added. With `F_LP` at 1.0 or below, nothing is
            ' added.
            If tempUserCode.Cases(0).F_LP > 1.0 AndAlso POZ_DIRZ = 1 Then
                Dim Load As Double = myFooting.returnWeightPressure * (tempUserCode.Cases(0).F_LP - 1.0)
                MySlabs.slab.addSAreaLoad(Load, True)
            End If
        End Sub

        ''' <summary>
        ''' The footing's line loads of the stage on the slab, their ends turned to global coordinates; each
        ''' force type takes the sign of its direction.
        ''' </summary>
        Public Sub PassLineLoadsToPileCapGroup(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef MySlabs As PileSlabAnalysis.SlabPileModel, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal POS_DIRX As Integer, ByVal POS_DIRY As Integer, ByRef POS_DIRZ As Integer)
            For ii As Integer = 0 To myFooting.MyLinearLoads.Count - 1
                ' A line load with no stage data is skipped, so the stage clamp below always has
                ' at least one entry.
                If myFooting.MyLinearLoads(ii).Stages.Count = 0 Then Continue For
                ' A load with fewer stages than the analysis keeps using its last one. For
                ' example, `iStage` 5 with 3 stages reads index 2.
                Dim iload As Integer = Math.Min(iStage, myFooting.MyLinearLoads(ii).Stages.Count - 1)
                If myFooting.MyLinearLoads(ii).Stages(iload).IsActive Then
                    Dim lx1 As Double = myFooting.MyLinearLoads(ii).StartX
                    Dim lx2 As Double = myFooting.MyLinearLoads(ii).EndX
                    Dim ly1 As Double = myFooting.MyLinearLoads(ii).StartY
                    Dim ly2 As Double = myFooting.MyLinearLoads(ii).EndY
                    ' Both ends are converted from the footing's local axes to global coordinates
                    ' before being passed to the slab.
                    myFooting.SetCoordinatesX1Y1toGlobal(lx1, ly1)
                    myFooting.SetCoordinatesX1Y1toGlobal(lx2, ly2)
                    ' Force types not listed in the Select keep a sign of 1.
                    Dim POS_DIR_FORCE As Integer = 1
                    Select Case myFooting.MyLinearLoads(ii).ForceType
                        ' Vertical forces and Y moments take the Z direction sign, Y lateral
                        ' forces and X moments take Y, and X lateral forces and torsion take X.
                        Case systematicFEMmodel3D.enumForceType.Vertical, systematicFEMmodel3D.enumForceType.MomentY
                            POS_DIR_FORCE = POS_DIRZ
                        Case systematicFEMmodel3D.enumForceType.LateralY, systematicFEMmodel3D.enumForceType.MomentX
                            POS_DIR_FORCE = POS_DIRY
                        Case systematicFEMmodel3D.enumForceType.LateralX, systematicFEMmodel3D.enumForceType.MomentTorsion
                            POS_DIR_FORCE = POS_DIRX
                    End Select
                    ' The two end intensities are design values from the code set, signed by the
                    ' chosen direction.
                    Dim S_Q1 As Double = myFooting.MyLinearLoads(ii).ReturnDesignLoadQ1(iload, tempUserCode, POS_DIR_FORCE)
                    Dim S_Q2 As Double = myFooting.MyLinearLoads(ii).ReturnDesignLoadQ2(iload, tempUserCode, POS_DIR_FORCE)
                    MySlabs.slab.addSlabLoad(myFooting.MyLinearLoads(ii).ForceType, S_Q1, S_Q2, lx1, ly1, lx2, ly2, myFooting.MyLinearLoads(ii).isDynamicExcitation, myFooting.MyLinearLoads(ii).excitationMultiplierId)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The loads of the footing's side walls (soil, wave and flood, and the wave uplift when asked) as line
        ''' loads on the slab.
        ''' </summary>
        Public Sub PassSideWallLoadsToPileCapGroup(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySlabs As PileSlabAnalysis.SlabPileModel, ByRef OptAddUpliftWave As Boolean)
            ' The side-wall line loads are generated fresh for each call from the footing and
            ' design section; a missing or empty list adds nothing.
            Dim LL As List(Of LinearLoadModule.LinearLoad) = SoilSpringSetup.MseCalculator.GeneratePerimeterWallLineLoadsFootings(myFooting, DS, True, OptAddUpliftWave)
            If LL Is Nothing OrElse LL.Count = 0 Then Exit Sub
            For ii As Integer = 0 To LL.Count - 1
                If LL(ii).Stages.Count = 0 Then Continue For
                Dim iload As Integer = Math.Min(iStage, LL(ii).Stages.Count - 1)
                If LL(ii).Stages(iload).IsActive Then
                    ' Unlike footing line loads, these stage values are passed as stored. No
                    ' design factor is applied, and the end coordinates are not converted.
                    MySlabs.slab.addSlabLoad(LL(ii).ForceType, LL(ii).Stages(iload).StartValue, LL(ii).Stages(iload).EndValue, LL(ii).StartX, LL(ii).StartY, LL(ii).EndX, LL(ii).EndY, LL(ii).isDynamicExcitation, LL(ii).excitationMultiplierId)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Turns on the slab's earthquake loading and stores the extra seismic moment factor and
        ''' the two horizontal factors. `Myslabs` is late-bound, so these members are resolved only
        ''' at run time.
        ''' </summary>
        Public Sub PassearthquakeLoadsToPileCapGroup(myFooting As FootingModule.Footing, ByRef Myslabs As Object, AdditionalSeismicMoment As Double, AdditionalSeismicHorizontalx As Double, AdditionalSeismichorizontaly As Double)

            Myslabs.Slab.Load_slab_earthquake = True

            Myslabs.Slab.slabADDEarthquakeFactor = AdditionalSeismicMoment
            Myslabs.Slab.slabADDEarthquakeFactorX = AdditionalSeismicHorizontalx
            Myslabs.Slab.slabADDEarthquakeFactorY = AdditionalSeismichorizontaly


        End Sub

        Public Sub Set3DgraphCapResults(ByRef myFooting As FootingModule.Footing)
            ' Every stage's stress point of every pile in the footing is interpolated for the 3D
            ' capacity display.
            For Each pile As FootingModule.FootingPile In myFooting.Piles
                For i As Integer = 0 To pile.Element.MyRes.StressPoints.GetUpperBound(0)
                    PileAnalysisModule2.PileModel.InterpolateStresspointfor3Dcapacities(70, pile.Element.MyRes.StressPoints(i))
                Next
            Next
        End Sub

        Public Sub PassSideWallSoilPointLoadsPileCapGroup(ByRef myfooting As FootingModule.Footing, ByRef iStage As Integer, ByRef mySlabs As Object)
            ' Soil point loads for the side walls are generated and, when any exist, appended to
            ' the slab through a late-bound call.
            Dim slabspringSW As New List(Of SlabPointLoad)
            Dim iMaxStageSlab As Integer
            iMaxStageSlab = Math.Min(iMaxStageSlab, myfooting.IsActive.GetUpperBound(0))

            slabspringSW = SoilSpringSetup.MseCalculator.GenerateSoilSlabSpringAtRestPointLoadFooting(iMaxStageSlab, myfooting)
            If Not slabspringSW Is Nothing AndAlso slabspringSW.Count <> 0 Then

                mySlabs.Slab.Load_slab_earthquake.AddRange(slabspringSW)

            End If
        End Sub

        Public Sub PassSideWallSoilspringsPileCapGroup(ByRef myfooting As FootingModule.Footing, ByRef iStage As Integer, ByRef listOfSoilSprings As List(Of EarthPressure.SoilLayer2), ByRef mySlabs As Object, ByRef IndexMonotonicSoilSpring As Integer)
            Dim iMaxStageSlab As Integer
            iMaxStageSlab = Math.Min(iMaxStageSlab, myfooting.IsActive.GetUpperBound(0))

            ' Side-wall soil springs are added to both the footing's spring list and the slab's
            ' spring list, so the two lists grow together.
            Dim slabspringSW As New List(Of slabSpring)
            slabspringSW = SoilSpringSetup.MseCalculator.GenerateSoilSlabSpringForFootingSideWalls(iMaxStageSlab, myfooting, listOfSoilSprings, IndexMonotonicSoilSpring)

            If Not slabspringSW Is Nothing AndAlso slabspringSW.Count <> 0 Then
                myfooting.SlabSprings.AddRange(slabspringSW)
                mySlabs.Slab.slabsprings.AddRange(slabspringSW)
            End If
        End Sub

        Public Sub PlaceAxialLoadFromMobilizedAxial(ByRef myFooting As FootingModule.Footing)
            For Each pile As FootingModule.FootingPile In myFooting.Piles
                PlaceAxialLoadFromMobilizedAxial(pile.Element.MyRes)
            Next
        End Sub

        ''' <summary>
        ''' Splits each stage's mobilized axial force at the first soil-resistance node into
        ''' compression and tension. For example, a `Paxial` of -12 gives `Fx` 0 and `FxTension`
        ''' -12, while 8 gives `Fx` 8 and `FxTension` 0.
        ''' </summary>
        Public Sub PlaceAxialLoadFromMobilizedAxial(ByRef myPile As MOD_HelicalPileResults.HelicalPileResults)
            Dim iEndStage As Integer = myPile.IsActive.GetUpperBound(0)

            ' Both arrays are resized to the pile's stage count, keeping their existing values
            ' before they are overwritten below.
            ReDim Preserve myPile.Fx(iEndStage)
            ReDim Preserve myPile.FxTension(iEndStage)
            For i As Integer = 0 To iEndStage
                If myPile.StressPoints(i).PYpileRES(0).Paxial >= 0 Then
                    myPile.Fx(i) = myPile.StressPoints(i).PYpileRES(0).Paxial
                    myPile.FxTension(i) = 0.0
                Else
                    myPile.Fx(i) = 0.0
                    myPile.FxTension(i) = myPile.StressPoints(i).PYpileRES(0).Paxial
                End If
            Next

        End Sub

        ''' <summary>
        ''' The list has `iNumberOfElements` + 1 entries because the loop bound is inclusive. For
        ''' example, 3 gives four copies of `myValue`.
        ''' </summary>
        Public Function ReturnListOfValues(ByRef iNumberOfElements As Integer, ByRef myValue As Double) As List(Of Double)

            Dim myList As New List(Of Double)
            For i As Integer = 0 To iNumberOfElements
                myList.Add(myValue)
            Next


            Return myList

        End Function
        ''' <summary>
        ''' Returns one lateral interaction factor per stage, from 0 to `iNumberOfStages` inclusive,
        ''' all computed at the same angle and offsets.
        ''' </summary>
        Public Function GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(ByRef myFooting As FootingModule.Footing, ByRef iNumberOfStages As Integer, ByRef iPileID As Integer, ByRef dx As Double, ByRef dy As Double, ByRef DefaultDiameter As Double, ByRef Spacing As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Angle As Double) As List(Of Double)
            Dim pinteractionfactor As Double
            Dim myList As New List(Of Double)
            For iStage As Integer = 0 To iNumberOfStages
                pinteractionfactor = GenerateLateralInteractionFactorForPilesAtStageSpecifiedAngle(myFooting, iStage, iPileID, dx, dy, DefaultDiameter, Spacing, projectInfo, Angle)
                myList.Add(pinteractionfactor)
            Next
            Return myList
        End Function

        Public Function GenerateLateralInteractionFactorForPilesAtStageSpecifiedAngle(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef iPileID As Integer, ByRef dx As Double, ByRef dy As Double, ByRef DefaultDiameter As Double, ByRef Spacing As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Angle As Double) As Double
            Dim pinteractionfactor As Double

            Dim iMaxiStage As Integer = iStage
            ' A stage beyond the footing's last active flag uses that last flag.
            iMaxiStage = Math.Min(iMaxiStage, myFooting.IsActive.GetUpperBound(0))
            If Not myFooting.IsActive(iMaxiStage) Then
                ' An inactive footing gets a factor of 1, so the pile's lateral response is left
                ' unchanged.
                pinteractionfactor = 1
            Else
                Dim myInteraction As New FootingPileAnalysis.PileGroupLoadCalculator

                ' A new calculator is created for each call and compares the chosen pile with the
                ' whole pile list at the given angle, spacing and diameter.
                pinteractionfactor = myInteraction.CalculateInteractionEffectBetweenPileAndPileList(myFooting.Piles(iPileID).Element.MyPile, myFooting.Piles, iPileID, Angle, dx, dy, DefaultDiameter, Spacing, projectInfo, CountryLookup.Project3D)
            End If

            Return pinteractionfactor
        End Function


        ''' <summary>
        ''' Splits each trigger moment series into XX and YY parts along the direction of the
        ''' footing's horizontal load in each stage. Stages with no horizontal load, or an inactive
        ''' footing, keep their existing XX and YY values.
        ''' </summary>
        Public Sub AdjustPileCapXXYYinteractionForTrueAngle(ByRef myFooting As FootingModule.Footing, ByRef triggerPointingMoments As LoadAnalysis.LoadSeries(), ByRef triggerPointingMomentsXX As LoadAnalysis.LoadSeries(), ByRef triggerPointingMomentsYY As LoadAnalysis.LoadSeries())

            Dim iMaxiStage As Integer = myFooting.IsActive.GetUpperBound(0)
            Dim myAngle As Double()
            Dim PileLoadFactor As Double()
            ReDim myAngle(iMaxiStage)
            ReDim PileLoadFactor(iMaxiStage)

            For iStage As Integer = 0 To iMaxiStage
                If myFooting.IsActive(iStage) Then
                    Dim iLoadX As Double = myFooting.GetLoadX(iStage, False)
                    Dim iLoadY As Double = myFooting.GetLoadY(iStage, False)
                    ' `PileLoadFactor` is the size of the horizontal load. For example, loads of 3
                    ' and 4 give 5.
                    PileLoadFactor(iStage) = Math.Sqrt(iLoadX ^ 2 + iLoadY ^ 2)

                    ' With no horizontal load, the angle is taken from a unit X load so it is
                    ' defined. The factor is set to 0, so the stage is skipped below.
                    If iLoadX = 0 And iLoadY = 0 Then
                        iLoadX = 1
                        PileLoadFactor(iStage) = 0
                    End If
                    myAngle(iStage) = GeometryHelpers.FindAnglefromX(iLoadX, iLoadY, 0.0, 0.0)


                End If

            Next

            If Not triggerPointingMoments Is Nothing Then

                For i As Integer = 0 To triggerPointingMoments.GetUpperBound(0)
                    For iStage As Integer = 0 To triggerPointingMoments(i).Values.Count - 1
                        If PileLoadFactor(iStage) > 0 Then
                            Dim dx As Double = triggerPointingMoments(i).Values(iStage) * Math.Cos(myAngle(iStage))
                            Dim dy As Double = triggerPointingMoments(i).Values(iStage) * Math.Sin(myAngle(iStage))
                            ' Each part is at least 25. For example, at an angle of 0 a moment of
                            ' 100 gives 100 for XX and 25 for YY.
                            triggerPointingMomentsXX(i).Values(iStage) = Math.Max(Math.Abs(dx), 25)
                            triggerPointingMomentsYY(i).Values(iStage) = Math.Max(Math.Abs(dy), 25)
                        End If
                    Next
                Next
            End If


        End Sub

        ''' <summary>
        ''' Works out structural checks for every footing pile in every stage. Section parameters
        ''' come first; then, for each pile, it builds a one-load group from the mobilized axial
        ''' forces, runs the code capacity checks stage by stage, and ends with ratios and critical
        ''' loads.
        ''' </summary>
        Public Sub CalculatePileCapsAndChecksAllStages(ByRef myFooting As FootingModule.Footing, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef probabilisticAnalysis As Boolean, ProbabilisticORSLS As Boolean, ByRef project As CountryLookup.ProjectModel)
            Dim msectionCheck As New PileAnalyzer
            Dim iNumberOfStages As Integer = designSection.GetNumberOfStages()
            ' The loop counts from 1 and reads index `iSect` - 1. External casing and empty shapes
            ' get no section parameters.
            For iSect As Integer = 1 To CountryLookup.NonHelicalSections().Count
                If Not (CountryLookup.NonHelicalSections(iSect - 1).shape = Shapes3D_constants.Shape3D_ExternalCasing Or CountryLookup.NonHelicalSections(iSect - 1).shape = Shapes3D_constants.Shape3D_Empty) Then

                    CountryLookup.NonHelicalSections(iSect - 1).CalculateSectionParameter(designSection.ConcCodeIndex)
                End If
            Next

            For i As Integer = 0 To myFooting.Piles.Count - 1
                Dim MemberNodeLoads As New Loads.LoadGroup
                Dim myPileHelicalAssumptionsList As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

                myPileHelicalAssumptionsList = SetPileGroupHelicalAssumptionsListForFTpile(myFooting.Piles(i), myFooting, designSection, probabilisticAnalysis)

                MemberNodeLoads.AddLoad(iNumberOfStages)
                MemberNodeLoads.ResizeResults(designSection)
                For jstage As Integer = 0 To iNumberOfStages
                    ' The axial force at the first soil-resistance node becomes the group's
                    ' vertical load. A non-negative value is stored as the primary axial load, a
                    ' negative one as the secondary.
                    MemberNodeLoads.MyLoads(0).VAL(jstage).FZ = myFooting.Piles(i).Element.MyRes.StressPoints(jstage).PYpileRES(0).Paxial
                    If MemberNodeLoads.MyLoads(0).FZ(jstage) >= 0 Then
                        myFooting.Piles(i).Element.MyRes.Fx(jstage) = MemberNodeLoads.MyLoads(0).FZ(jstage)
                        MemberNodeLoads.AxialPrimary(jstage) = MemberNodeLoads.MyLoads(0).FZ(jstage)
                    Else
                        myFooting.Piles(i).Element.MyRes.Fx(jstage) = 0.0
                        myFooting.Piles(i).Element.MyRes.FxTension(jstage) = MemberNodeLoads.MyLoads(0).FZ(jstage)
                        MemberNodeLoads.AxialSecondary(jstage) = MemberNodeLoads.MyLoads(0).FZ(jstage)
                    End If
                Next
                ' When the stage-0 soil code is off, all load combinations are worked out from the
                ' group before the capacity checks use it.
                If Not designSection.Stages(0).SoilCode_Use Then MemberNodeLoads.CalculateAllLoadsAllStages(designSection, -1)

                For jstage As Integer = 0 To iNumberOfStages
                    myFooting.Piles(i).Element.MyRes.Beta(jstage) = 0

                    msectionCheck.CalculateStructuralCapacityWithCodesStressPoints(jstage, myFooting.Piles(i).Element.MyPile, designSection, CountryLookup.HelicalAnchors(), myFooting.Piles(i).Element.MyRes.StressPoints(jstage), myPileHelicalAssumptionsList(jstage), myFooting.Piles(i).Element.MyRes, MemberNodeLoads, False, ProbabilisticORSLS, project)

                    ' A zero unfactored cracking capacity after the code check means the axial
                    ' structural capacity is set by the separate routine instead.
                    If myFooting.Piles(i).Element.MyRes.UNFACTOREDCRACKINGCapacity(jstage) = 0.0 Then

                        SetAxialStructuralCapacity(designSection, myFooting.Piles(i).Element.MyPile, myPileHelicalAssumptionsList(jstage), jstage, CountryLookup.HelicalAnchors(), myFooting.Piles(i).Element.MyRes.MyXML(jstage), myFooting.Piles(i).Element.MyRes, project)
                    End If

                    ' The critical structural check is chosen for each stage before the ratios are
                    ' computed over all stages.
                    myFooting.Piles(i).Element.MyRes.DetermineCriticalStructuralCheck(jstage)
                Next

                msectionCheck.CalculateRatiosAndPassLoads(MemberNodeLoads, myFooting.Piles(i).Element.MyRes.MyXML, designSection, True, myFooting.Piles(i).Element.MyPile, myFooting.Piles(i).Element.MyRes, myPileHelicalAssumptionsList, myFooting.Piles(i).Element.myLoadsTrap)
                msectionCheck.SetStressRatios_PYresponseList(designSection, myFooting.Piles(i).Element.MyRes, MemberNodeLoads)
                myFooting.Piles(i).Element.MyRes.DetermineCriticalLoadsAndStages()
            Next
        End Sub

        ''' <summary>
        ''' Works out shear capacity for the section held by a late-bound object. `mycg` is 3 for
        ''' ACI, 0 for EC2, and otherwise keeps its default of 0.
        ''' </summary>
        Public Function CalcShearCap(ByRef msection As Object, ByRef modelProjectSettings As ConcreteCodeDefaults.ConcreteCode, ByRef mysectionproperties As BeamLoadFunctions.BeamLoad, ByRef report As FormulaFormatting.FractionBuilder, ByRef ldisplayResults As Boolean, ByRef minputs As ProjectInfoHelper.ProjectInfo2, ByRef streampipe As Boolean, ByRef MyStressRatio As Double, ByRef Mystrain As Double, ByRef lcriticalSoils As Boolean, ByRef PileBuildingCasingExists As Boolean)
            Dim analysisconcrete As New ShearDesign.ShearCalculator
            Dim p As Integer = modelProjectSettings.Index
            Dim mycg As Integer
            If modelProjectSettings.IsACI Then
                mycg = 3
            ElseIf modelProjectSettings.IsEC2 Then
                mycg = 0
            End If
            analysisconcrete.Code_Selected = mycg
            analysisconcrete.CurrentConcreteCode = p
            Dim myelementrates As Double
            Dim myuseGFRP As Boolean
            Dim mylocHBS As Boolean
            Dim msectionL As SectionModule.ConcreteSection
            Dim myphimat As Double
            msectionL = New SectionModule.ConcreteSection(0)
            msectionL = msection.Section
            ' A section with no steel beams that uses GFRP sets the caller's casing flag through
            ' the ByRef argument; the flag is never cleared here.
            If msectionL.HasSteelBeams = False And msectionL.UseGFRP Then PileBuildingCasingExists = True
            msectionL.SetReinforcementLayerAreas()
            myphimat = CodeSettings.CodeSetting.Return_PHI_MAT(lcriticalSoils, True)
            If Not msectionL.HasExternalCasing Then
                ' An uncased section with `PrestressType` 0 is given a flange layer. Layer areas
                ' are then set again so they include the change.
                If msectionL.PrestressType = 0 Then
                    msectionL.HasFlangeLayer = True
                End If
            End If

            msectionL.SetReinforcementLayerAreas()
            Return analysisconcrete.ConcreteSection_ShearCapacity(msectionL, modelProjectSettings, report, mysectionproperties, ldisplayResults, myuseGFRP, myelementrates, mylocHBS, minputs, True, myphimat, Mystrain, MyStressRatio)
        End Function
        ''' <summary>
        ''' Same shear calculation as `CalcShearCap`, but it takes the concrete section directly
        ''' instead of reading it from a late-bound object.
        ''' </summary>
        Public Function CalcShearCapConcreteSection(ByRef msectionL As SectionModule.ConcreteSection, ByRef modelProjectSettings As ConcreteCodeDefaults.ConcreteCode, ByRef mysectionproperties As BeamLoadFunctions.BeamLoad, ByRef report As FormulaFormatting.FractionBuilder, ByRef ldisplayResults As Boolean, ByRef minputs As ProjectInfoHelper.ProjectInfo2, ByRef streampipe As Boolean, ByRef MyStressRatio As Double, ByRef Mystrain As Double, ByRef lcriticalSoils As Boolean, ByRef PileBuildingCasingExists As Boolean)
            Dim analysisconcrete As New ShearDesign.ShearCalculator
            Dim p As Integer = modelProjectSettings.Index
            Dim mycg As Integer
            If modelProjectSettings.IsACI Then
                mycg = 3
            ElseIf modelProjectSettings.IsEC2 Then
                mycg = 0
            End If
            analysisconcrete.Code_Selected = mycg
            analysisconcrete.CurrentConcreteCode = p
            If msectionL.HasSteelBeams = False And msectionL.UseGFRP Then PileBuildingCasingExists = True
            msectionL.SetReinforcementLayerAreas()
            Dim myelementrates As Double
            Dim myuseGFRP As Boolean
            Dim mylocHBS As Boolean
            Dim myphimat As Double = CodeSettings.CodeSetting.Return_PHI_MAT(lcriticalSoils, True)

            If Not msectionL.HasExternalCasing Then
                If msectionL.PrestressType = 0 Then
                    msectionL.HasFlangeLayer = True
                End If
            End If

            msectionL.SetReinforcementLayerAreas()
            Return analysisconcrete.ConcreteSection_ShearCapacity(msectionL, modelProjectSettings, report, mysectionproperties, ldisplayResults, myuseGFRP, myelementrates, mylocHBS, minputs, True, myphimat, Mystrain, MyStressRatio)
        End Function

        ''' <summary>
        ''' Fills in the combined lateral displacement for every stress point of every pile in the
        ''' list.
        ''' </summary>
        Public Sub SetPileCombinedDXallStages(ByRef pileList As List(Of FootingModule.FootingPile))
            For Each pile As FootingModule.FootingPile In pileList
                SetPileCombinedDXallStages(pile.Element.MyRes)
            Next
        End Sub
        Public Sub SetPileCombinedDXallStages(ByRef myPile As MOD_HelicalPileResults.HelicalPileResults)
            If Not myPile.StressPoints Is Nothing Then
                For iStage As Integer = 0 To myPile.StressPoints.GetUpperBound(0)
                    SetCombinedDX(myPile.StressPoints(iStage))
                Next
            End If
        End Sub
        ''' <summary>
        ''' `DxMax` is the resultant of the two lateral displacements at each node. For example,
        ''' `DX` 3 and `DY` 4 give 5.
        ''' </summary>
        Public Sub SetCombinedDX(ByRef stressPoint As MOD_HelicalPileResults.StressPoint)
            If Not stressPoint.PYpileRES Is Nothing Then
                For iSoilResistanceNode As Integer = 0 To stressPoint.PYpileRES.GetUpperBound(0)
                    stressPoint.PYpileRES(iSoilResistanceNode).DxMax = Math.Sqrt(stressPoint.PYpileRES(iSoilResistanceNode).DY ^ 2 + stressPoint.PYpileRES(iSoilResistanceNode).DX ^ 2)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Each pile combines its own stress-point results; this loop only visits the piles in
        ''' order.
        ''' </summary>
        Public Sub SetCombinedMomentsAllStages(ByRef pileList As List(Of FootingModule.FootingPile))
            For Each pile As FootingModule.FootingPile In pileList
                pile.Element.MyRes.SetCombinedStressPointResults()
            Next

        End Sub
        ''' <summary>
        ''' Returns one axial group factor per stage, from 0 to `iNumberOfStages` inclusive, using
        ''' the footing's vertical group mode.
        ''' </summary>
        Public Function GenerateAxialInteractionListForFootingPilesAllStages(ByRef myFooting As FootingModule.Footing, ByRef iNumberOfStages As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef iPileId As Integer, ByRef Model As SummaryTableBuilder.DesignSection, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel) As List(Of Double)


            Dim pinteractionfactor As Double
            Dim myList As New List(Of Double)
            For iStage As Integer = 0 To iNumberOfStages
                ' The factor starts at 1.0, so a mode not handled by the Select leaves the pile
                ' unaffected.
                pinteractionfactor = 1.0
                Select Case myFooting.VerticalGroupMode
                    Case FootingVerticalGroupMode.LinearTransfer
                        pinteractionfactor = GenerateAxialInteractionFactorForFootingPilesAtStage(myFooting, iStage, iPileId, projectInfo, project)
                    Case FootingVerticalGroupMode.SimpleNumerical
                        ' The simple numerical mode uses the pile's stored group factor, which is
                        ' the same for every stage.
                        pinteractionfactor = myFooting.Piles(iPileId).PyGroup.ThirdFactor
                    Case FootingVerticalGroupMode.PoulosApproximate
                        pinteractionfactor = GenerateAxialInteractionFactorForFootingPilesAtStagePoulos(myFooting, iStage, iPileId, projectInfo, Model, soilLayers, project)
                End Select

                myList.Add(pinteractionfactor)
            Next
            Return myList
        End Function
        Public Function GenerateAxialInteractionFactorForFootingPilesAtStageBearing(ByRef myFooting As FootingModule.Footing, ByRef iStage As Integer, ByRef iPileId As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel) As Double
            Dim pinteractionfactor As Double
            ' The stage is clamped to the footing's last active flag. An inactive footing gives 1;
            ' otherwise the bearing interaction with the other piles is computed.
            Dim iMaxiStage As Integer = Math.Min(myFooting.IsActive.GetUpperBound(0), iStage)
            If Not myFooting.IsActive(iMaxiStage) Then
                pinteractionfactor = 1
            Else
                pinteractionfactor = CalculateAxialInteractionEffectBetweenPileAndPileListBearing(myFooting.Piles(iPileId), myFooting.Piles, iPileId, projectInfo, project)
            End If

            Return pinteractionfactor
        End Function

    End Class

    ' Footing pile group options. No file gives their numbers: numbered in the order used here.
    Public Enum FootingVerticalGroupMode
        LinearTransfer
        SimpleNumerical
        PoulosApproximate
    End Enum
    Public Enum Shapes3D_constants
        Shape3D_ExternalCasing
        Shape3D_Empty
    End Enum
End Module
