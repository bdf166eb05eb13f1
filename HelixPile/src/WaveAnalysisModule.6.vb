Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Computes the base wave pressures and the related water levels for one stage of a design
        ''' section and returns them through the ByRef arguments, with methodNu choosing how they
        ''' are worked out. Shared setup first finds the seabed level beside the footing, the
        ''' still-water depth, the water unit weight, the wave angle in radians and a wave length.
        ''' On one method number it also swaps methodNu for the result of PROVERBS_METHOD. A Select
        ''' on methodNu then runs one branch built on the Goda_/Takahashi_ helpers, Qwh_Allsop,
        ''' Qwh_Cuomo_2010, ReturnCP_ASCE7 or, by default, SetSainFlouValues; each branch sets P1,
        ''' P3, Pu and the levels and appends its working to the formula builder f1. Two class flags
        ''' can finally overwrite and then scale PuLandward, and a methodNu of zero leaves every
        ''' output as the caller passed it.
        ''' </summary>
        Public Sub GenerateWavePressureBaseValues(ByRef Stage As Integer,
                                                  ByRef designSection As SummaryTableBuilder.DesignSection,
                                                  ByRef Footing As FootingModule.Footing,
                                                  ByRef SwlLevel As Double,
                                                  ByRef MoundTopLevel As Double,
                                                  ByRef f1 As FormulaFormatting.FractionBuilder,
                                                  ByRef SideSign As Integer,
                                                  ByRef EtaStarLevel As Double,
                                                  ByRef HcLevel As Double,
                                                  ByRef SeabedLevel As Double,
                                                  ByRef P1 As Double,
                                                  ByRef P3 As Double,
                                                  ByRef SainflouP3 As Double,
                                                  ByRef HwLevel As Double,
                                                  methodNu As Integer,
                                                  ByRef P2Bottom As Double,
                                                  ByRef Pu As Double,
                                                  ByRef PuLandward As Double)

            ' With methodNu zero no branch runs, so all ByRef outputs return with the values the
            ' caller supplied; a caller that reads them afterwards must have set them beforehand.
            If methodNu <> 0 Then

                ' Stage indexes designSection.Stages directly, so it must be a valid stage index.
                ' stageMargins supplies the LeftSurface profile points used to clamp the land
                ' point and to measure slopes.
                Dim stageMargins As StageListHelpers.StageSettings = designSection.Stages(Stage)
                ' The vector direction defaults to ReferenceDepth and is replaced by a resource
                ' angle only when Side matches the resource integer below. It decides which
                ' footing extreme points ReturnMinMaxPTSatVector returns.
                Dim vectorAngle As Double = ReferenceDepth
                Dim pointsList As List(Of SlabReinforcement.SlabPoint)
                Dim surfaceLevel, waterDepth, waterUnitWeight, betaRad, waveLen As Double
                Dim designMethodSide As Integer

                Select Case Me.Side
                    Case BinaryResources.GetInt(3)
                        vectorAngle = BinaryResources.GetDouble(90)
                End Select

                ' pointsList holds the footing's extreme points along that vector. Its entries at
                ' the two resource indexes serve as the footing edges, for the seabed level and as
                ' the starting point of the land point on each side.
                pointsList = Footing.ReturnMinMaxPTSatVector(vectorAngle)
                ' The ground level under one extreme point becomes the seabed level, and that
                ' level sets waterDepth for every branch.
                surfaceLevel = SurfaceCalculations.Y_SurfaceNoWalls(Stage, pointsList(BinaryResources.GetInt(1)).X, designSection.Stages(Stage))
                SurfaceCalculations.Y_SurfaceNoWalls(Stage, pointsList(BinaryResources.GetInt(0)).X, designSection.Stages(Stage))
                ' SeabedLevel is written before any branch runs, so the caller receives it even
                ' when the Cuomo branch exits early.
                SeabedLevel = surfaceLevel
                ' This is the still-water depth at the footing. For example, SWL 3.0 and a seabed
                ' at -7.0 give 10.0. It is reused as depthAtToe, in the Takahashi terms and as the
                ' depth for the other branches.
                waterDepth = SwlLevel - SeabedLevel
                ' The unit weight of water is the product of the section water Height and
                ' ProjectInfo.Gap. It is passed to, or multiplied into, every pressure computed
                ' below.
                waterUnitWeight = designSection.Water().Height * designSection.ProjectInfo.Gap
                ' BETA is stored in degrees and converted once here. betaRad feeds nStar, p1 and
                ' the cosine term of Pu.
                betaRad = GeometryHelpers.ToRadians(BETA)
                ' The wave length comes from the method selected by WaveLengthMethod and drives
                ' the land-point offset and the alpha and Takahashi terms. The Cuomo branch and
                ' the second ASCE branch use the WaveLength field or their own length instead.
                waveLen = ReturnWaveLength(WaveLengthMethod, designSection.ProjectInfo, f1)

                ' This side flag is passed to the Sainflou helpers. It keeps the seaward setting
                ' unless the PROVERBS path below overrides it.
                designMethodSide = DesignMethod_Seaward

                ' For this resource method number, PROVERBS_METHOD (which also receives
                ' pointsList) picks the working method. Its return value replaces methodNu for the
                ' Select below, and the side flag switches to the resource value.
                If methodNu = BinaryResources.GetInt(20) Then
                    methodNu = PROVERBS_METHOD(Stage, designSection, Footing, SwlLevel, MoundTopLevel, f1, SideSign, pointsList)
                    designMethodSide = BinaryResources.GetInt(0)

                    ' A result below the resource threshold only triggers a message box. Execution
                    ' continues with that returned value, so the Select below still runs on it.
                    If methodNu < BinaryResources.GetInt(1) Then
                        MsgBox(TextDecoder.Decode("", 60731), BinaryResources.GetInt(1), UnitConversions.AppTitle & TextDecoder.Decode("", 60944))
                    End If
                End If

                ' The angle and depth lines are written only when a formula builder exists.
                ' Math.Round affects only the displayed numbers; the computed values keep full
                ' precision.
                If f1 IsNot Nothing Then
                    f1.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(BETA, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58019))
                    f1.Add_SimpleEqual(TextDecoder.Decode("", 61760),
                                       TextDecoder.Decode("", 60256),
                                       Math.Round(waterDepth, BinaryResources.GetInt(2)),
                                       designSection.ProjectInfo.Panel)
                End If

                ' Branches are selected on methodNu offset by a resource integer, so Case 0 and
                ' Case 1 cover that integer and the next one. The inner Select writes the heading
                ' for two resource method numbers.
                Select Case methodNu - BinaryResources.GetInt(17)
                    Case 0, 1

                        Select Case methodNu
                            Case BinaryResources.GetInt(17) : f1.Add_SimpleText(TextDecoder.Decode("", 62941))
                            Case BinaryResources.GetInt(18) : f1.Add_SimpleText(TextDecoder.Decode("", 61642))
                        End Select

                        ' The incident wave height is used throughout this branch: in nStar,
                        ' alpha2, alphaI0, p1, ho, the Sainflou values, Pu and HwLevel.
                        Dim hincValue As Double = Return_Hinc(f1, designSection.ProjectInfo)

                        ' The default lambda factors come from the class fields. They may be
                        ' replaced below when a rubble mound rises above still water.
                        Dim lamda1 As Double = Goda_l1
                        Dim lamda2 As Double = Goda_l2
                        Dim lamda3 As Double = Goda_l3

                        f1.Add_SimpleText(TextDecoder.Decode("", 61512))
                        f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60807), lamda1, TextDecoder.Decode("", 58054))
                        f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59103), lamda2, TextDecoder.Decode("", 58054))
                        f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61258), lamda3, TextDecoder.Decode("", 58054))

                        ' nStar is computed with the default lamda1, before any rubble-mound
                        ' replacement, so that replacement never changes EtaStarLevel.
                        Dim nStar As Double = Goda_nStar(betaRad, lamda1, hincValue, f1)
                        ' landFactor scales waveLen to set how far the land point lies from the
                        ' footing edge. seaFactor scales Hs for the further step out to the sea
                        ' point.
                        Dim landFactor As Double = BinaryResources.GetDouble(101)
                        Dim seaFactor As Double = BinaryResources.GetDouble(60)
                        ' This is the height of still water above the mound top, and it is
                        ' negative when the mound top is above SWL. It feeds alpha2.
                        Dim levelDifference As Double = SwlLevel - MoundTopLevel
                        Dim depthAtToe As Double = waterDepth
                        ' The last LeftSurface index, taken with the resource dimension argument,
                        ' marks the far end of the ground profile used for clamping on the
                        ' non-negative side.
                        Dim lastIndex As Integer = stageMargins.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                        Dim landPointX, seaPointX As Double

                        ' SideSign -1 steps toward smaller X; any other value steps toward larger
                        ' X. Example: an edge at X 50 with landFactor*waveLen 30 gives 20. If the
                        ' profile point at the resource index is at 25, the land point is clamped
                        ' to 25, and with seaFactor*Hs 4 the sea point becomes 21. Only the land
                        ' point is clamped, so the sea point can lie past the profile end.
                        If SideSign = -1 Then
                            landPointX = pointsList(BinaryResources.GetInt(1)).X
                            seaPointX = landPointX
                            landPointX -= landFactor * waveLen
                            landPointX = Math.Max(landPointX, stageMargins.LeftSurface(BinaryResources.GetInt(1)).X)
                            seaPointX = landPointX - seaFactor * Hs
                        Else
                            ' The mirrored steps apply here, and Math.Min against the last profile
                            ' point keeps the land point within the profile.
                            landPointX = pointsList(BinaryResources.GetInt(0)).X
                            seaPointX = landPointX
                            landPointX += landFactor * waveLen
                            landPointX = Math.Min(landPointX, stageMargins.LeftSurface(lastIndex).X)
                            seaPointX = landPointX + seaFactor * Hs
                        End If

                        f1.Add_SimpleEqual(TextDecoder.Decode("", 59563), TextDecoder.Decode("", 59834), Math.Round(landPointX, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & TextDecoder.Decode("", 58094))
                        f1.Add_SimpleEqual(TextDecoder.Decode("", 59563), TextDecoder.Decode("", 59908), Math.Round(seaPointX, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & TextDecoder.Decode("", 63326))

                        ' The ground level at the land point comes from Y_Surface on the whole
                        ' section, not from the no-walls variant used for the seabed.
                        Dim surfaceAtLand As Double = SurfaceCalculations.Y_Surface(Stage, landPointX, designSection)

                        f1.Add_SimpleEqual(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60881),
                                           Math.Round(surfaceAtLand, BinaryResources.GetInt(2)),
                                           designSection.ProjectInfo.Panel & TextDecoder.Decode("", 60857))

                        Dim depthAtLand As Double = waterDepth
                        ' This is the depth over the land point, and it drives alpha2, the
                        ' rubble-mound lambda1, the Takahashi terms and ho. For example, SWL 3.0
                        ' over ground at 1.0 gives 2.0.
                        depthAtLand = SwlLevel - surfaceAtLand

                        ' The depth at the sea point feeds alpha1 and alpha3.
                        Dim surfaceAtSea As Double = SurfaceCalculations.Y_Surface(Stage, seaPointX, designSection)
                        Dim depthAtSea As Double = SwlLevel - surfaceAtSea

                        f1.Add_TwoParameterSubtract(TextDecoder.Decode("", 58407), TextDecoder.Decode("", 60563), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 58193),
                                                    TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60881),
                                                    Math.Round(depthAtLand, BinaryResources.GetInt(2)),
                                                    designSection.ProjectInfo.Panel & TextDecoder.Decode("", 60857))

                        ' The lambdas are replaced only when three conditions hold: the mound top
                        ' is above SWL, SWL is above the ground at the land point, and
                        ' RubbleMoundReductions matches the resource value. Otherwise the defaults
                        ' stay.
                        If MoundTopLevel > SwlLevel And SwlLevel > surfaceAtLand Then
                            If RubbleMoundReductions = BinaryResources.GetInt(0) Then
                                f1.Add_SimpleText(TextDecoder.Decode("", 61082))
                                lamda1 = RoubleMount_Lamda1_Takahashi(hincValue, depthAtLand, f1)
                                ' lamda3 takes the default lamda1 value, so on this path Pu uses
                                ' that value instead of Goda_l3.
                                lamda3 = Goda_l1
                                lamda2 = RoubleMount_Lamda2_Takahashi()
                                f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60807), lamda1, TextDecoder.Decode("", 58054))
                                f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59103), lamda2, TextDecoder.Decode("", 59131))
                                f1.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61258), lamda3, TextDecoder.Decode("", 58459))
                            End If
                        End If

                        ' alpha1 and alpha3 use the sea-point depth, and alpha3 also uses the toe
                        ' depth. alpha2 uses the land-point depth, the incident height and
                        ' levelDifference.
                        Dim alpha1 As Double = Goda_a1(depthAtSea, waveLen, f1)
                        Dim alpha2 As Double = Goda_a2(depthAtLand, hincValue, levelDifference, f1)
                        Dim alpha3 As Double = Goda_a3(depthAtSea, depthAtToe, waveLen, f1)

                        ' alphaStar is alpha2 unless the Takahashi path below raises it.
                        Dim alphaStar As Double = alpha2

                        ' For this method number, terms based on berm width are added. alphaStar
                        ' becomes the larger of alpha2 and alphaI1, so it never falls below
                        ' alpha2; for example, 0.3 and 0.45 give 0.45.
                        If methodNu = BinaryResources.GetInt(18) Then
                            ' The berm top width is measured on this side, relative to the footing
                            ' centre X.
                            Dim bermWidthTop As Double = Return_BermWidthTop(Stage, stageMargins, SideSign, Footing.CenterX)

                            ' alphaI0 relates the incident height to the toe depth. alphaI below
                            ' uses the same helper to relate the land depth to the toe depth.
                            Dim alphaI0 As Double = Takahashi_alpha_i0(hincValue, waterDepth)
                            Dim d11 As Double = Takahashi_d11(bermWidthTop, waveLen, depthAtLand, waterDepth)
                            ' d1 comes from d11, which combines the berm width and the wave length
                            ' with the land and toe depths.
                            Dim d1 As Double = Takahashi_d1(d11)
                            Takahashi_d22(bermWidthTop, waveLen, depthAtLand, waterDepth)
                            Dim alphaI As Double = Takahashi_alpha_i0(depthAtLand, waterDepth)
                            ' alphaI1 is the helper result from alphaI and d1, scaled by alphaI0.
                            Dim alphaI1 As Double = Takahash_alpha_i1(alphaI, d1) * alphaI0

                            alphaStar = Math.Max(alpha2, alphaI1)
                        End If

                        ' p3Value is p1 scaled by alpha3; for example, p1 50 with alpha3 0.8 gives
                        ' 40.
                        Dim p1Value As Double = Goda_p1(betaRad, lamda1, alpha1, lamda2, alphaStar, hincValue, waterUnitWeight)
                        Dim p3Value As Double = alpha3 * p1Value

                        If f1 IsNot Nothing Then
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 59900), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61258),
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 60807),
                                                        Math.Round(p3Value, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade)
                        End If

                        ' ho depends on DesignMethod, the incident height, WaveHeight, the land
                        ' depth, the wave length and the toe depth. It sets HcLevel and raises
                        ' HwLevel.
                        Dim hoValue As Double = Return_ho(DesignMethod, hincValue, depthAtLand, WaveHeight, waveLen, f1, waterDepth, designSection.ProjectInfo)

                        ' The Sainflou-style P3 and the bottom pressure are computed alongside the
                        ' Goda-type values, using the side flag chosen above. P2Bottom later
                        ' becomes PuLandward.
                        SainflouP3 = SainFlou_p3(waterUnitWeight, hoValue, hincValue, designMethodSide, f1, designSection.ProjectInfo, TextDecoder.Decode("", 59900))
                        ' P1 and P3 carry the unrounded values of this branch, while the Sainflou
                        ' P3 is returned separately in SainflouP3.
                        P3 = p3Value
                        P2Bottom = SailFlou_p2bot_seaward(waterUnitWeight, p3Value, hincValue, waterDepth, waveLen, designMethodSide, f1, designSection.ProjectInfo, TextDecoder.Decode("", 61760))
                        P1 = p1Value
                        ' All levels are measured from SWL. For example, SWL 3.0 with nStar 2.5,
                        ' ho 1.0 and hinc 4.0 gives EtaStarLevel 5.5, HcLevel 4.0 and HwLevel 0.0.
                        EtaStarLevel = SwlLevel + nStar
                        HcLevel = SwlLevel + hoValue
                        HwLevel = SwlLevel - hincValue + hoValue
                        ' Pu is a resource factor times (a resource constant plus cos beta), times
                        ' lamda3, alpha1, alpha3, the unit weight and hinc. It uses the possibly
                        ' replaced lamda3 together with alpha1 and alpha3, not alphaStar.
                        Pu = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + Math.Cos(betaRad)) * lamda3 * alpha1 * alpha3 * waterUnitWeight * hincValue
                        PuLandward = P2Bottom

                        ' Results are echoed only when f1 exists. Pressures are rounded to
                        ' ProjectInfo.Style plus a resource offset, and levels to a fixed resource
                        ' count of decimals.
                        If f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                               Math.Round(P3, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                               designSection.ProjectInfo.Grade & TextDecoder.Decode("", 62020))
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069),
                                               Math.Round(P1, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                               designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61330))
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60374),
                                                   Math.Round(EtaStarLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 58407), TextDecoder.Decode("", 59900),
                                                   Math.Round(HcLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_ThreeParameterMerge(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 61258), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                       "", TextDecoder.Decode("", 58679), "", TextDecoder.Decode("", 58407),
                                                       TextDecoder.Decode("", 61760), "", TextDecoder.Decode("", 59657), TextDecoder.Decode("", 58407),
                                                       TextDecoder.Decode("", 59900), "", "",
                                                       Math.Round(HwLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_ThreeParameterMerge(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387),
                                                       TextDecoder.Decode("", 59365) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62556) & GeometryHelpers.ConfigTextOne,
                                                       TextDecoder.Decode("", 61258), "", "", "",
                                                       GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63149) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60968),
                                                       TextDecoder.Decode("", 60256), "", "", TextDecoder.Decode("", 62794), TextDecoder.Decode("", 61760), "", "",
                                                       Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                       designSection.ProjectInfo.Grade)
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 58001),
                                                        Math.Round(PuLandward, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 58033))
                        End If

                    Case 2

                        ' In this branch SetSainFlouValues runs first. Whatever it leaves in P1,
                        ' P3, EtaStarLevel and HcLevel is overwritten below, while SainflouP3,
                        ' HwLevel and P2Bottom stay as the helper leaves them.
                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 62838))
                        End If

                        SetSainFlouValues(waterUnitWeight, stageMargins, designSection, Stage, Footing, waveLen, SwlLevel, waterDepth,
                                          EtaStarLevel, HcLevel, SeabedLevel, P1, P3, SainflouP3, HwLevel, f1,
                                          designMethodSide, P2Bottom, pointsList)

                        ' The ground slope is taken from two profile points. They lie at the start
                        ' of the profile when SideSign is at most the resource integer and near
                        ' the last point otherwise, and the slope is the absolute rise over the
                        ' run between them.
                        Dim slope As Double
                        If SideSign <= BinaryResources.GetInt(1) Then
                            slope = Math.Abs(stageMargins.LeftSurface(BinaryResources.GetInt(0)).Y - stageMargins.LeftSurface(BinaryResources.GetInt(1)).Y) /
                                    (stageMargins.LeftSurface(BinaryResources.GetInt(0)).X - stageMargins.LeftSurface(BinaryResources.GetInt(1)).X)
                        Else
                            Dim lastPoint As Integer = stageMargins.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                            slope = Math.Abs(stageMargins.LeftSurface(lastPoint).Y - stageMargins.LeftSurface(lastPoint - BinaryResources.GetInt(0)).Y) /
                                    (stageMargins.LeftSurface(lastPoint).X - stageMargins.LeftSurface(lastPoint - BinaryResources.GetInt(0)).X)
                        End If

                        f1.Add_SimpleEqual(TextDecoder.Decode("", 59138), TextDecoder.Decode("", 58569), Math.Round(slope, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57771))

                        ' The horizontal wave force comes from the slope, the unit weight, Hsi and
                        ' the toe depth.
                        Dim qw1 As Double = Qwh_Allsop(slope, waterUnitWeight, Hsi, waterDepth, f1)
                        ' An nStar built the Goda way with the default lambda1 gives the height of
                        ' the pressure diagram above SWL.
                        Dim hincGoda As Double = Return_Hinc(f1, designSection.ProjectInfo)
                        Dim nStarGoda As Double = Goda_nStar(betaRad, Goda_l1, hincGoda, f1)

                        ' P1 spreads the force qw1 over a height built from nStarGoda and
                        ' waterDepth; for example, qw1 300 over a denominator of 15 gives 20.
                        P1 = qw1 / (BinaryResources.GetDouble(17) * nStarGoda + BinaryResources.GetDouble(2980) * waterDepth)
                        EtaStarLevel = SwlLevel + nStarGoda
                        ' HcLevel is SWL itself here. P3 is a resource multiple of P1, and Pu
                        ' equals P3.
                        HcLevel = SwlLevel
                        P3 = BinaryResources.GetDouble(23) * P1
                        Pu = P3
                        ' PuLandward takes P2Bottom as left by SetSainFlouValues.
                        PuLandward = P2Bottom

                        If f1 IsNot Nothing Then
                            f1.Add_FractionOneByTwo(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069), TextDecoder.Decode("", 57781), TextDecoder.Decode("", 61136),
                                                    "", TextDecoder.Decode("", 58393), TextDecoder.Decode("", 60374), "",
                                                    TextDecoder.Decode("", 62901), TextDecoder.Decode("", 60256), "",
                                                    Math.Round(P1, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                    designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61330))
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60374),
                                                   Math.Round(EtaStarLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 63525), "",
                                                   Math.Round(HcLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891), TextDecoder.Decode("", 59839), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069),
                                                        Math.Round(P3, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 62020))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                        Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61437))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 58001),
                                                        Math.Round(PuLandward, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 57507))
                        End If

                    Case 4
                        ' SetSainFlouValues runs before the checks below, so the early exits still
                        ' return its results. Those exits also skip the PuLandward adjustments
                        ' that follow the Select.
                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 62698))
                        End If

                        SetSainFlouValues(waterUnitWeight, stageMargins, designSection, Stage, Footing, waveLen, SwlLevel, waterDepth,
                                          EtaStarLevel, HcLevel, SeabedLevel, P1, P3, SainflouP3, HwLevel, f1,
                                          designMethodSide, P2Bottom, pointsList)

                        ' The valid depth range comes from resource constants. When UnitSystem
                        ' matches the resource value, both bounds are scaled by the same resource
                        ' factor so they convert together.
                        Dim depthMin As Double = BinaryResources.GetDouble(4)
                        Dim depthMax As Double = BinaryResources.GetDouble(17)

                        If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                            depthMin *= BinaryResources.GetDouble(310)
                            depthMax *= BinaryResources.GetDouble(310)
                        End If

                        ' Each bound is tested by negating the comparison into a 0/1 flag that is
                        ' checked against a resource integer. When the check holds, the depth is
                        ' reported and the method returns, leaving the outputs as
                        ' SetSainFlouValues left them.
                        If If(Not (waterDepth >= depthMin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (waterDepth <= depthMax), 1, 0) = BinaryResources.GetInt(1) Then
                            If f1 IsNot Nothing Then
                                f1.Add_SimpleEqual(TextDecoder.Decode("", 61760), TextDecoder.Decode("", 60256), Math.Round(waterDepth, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                                f1.Add_SimpleText(TextDecoder.Decode("", 58677))
                            End If

                            Exit Sub
                        End If

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 59194), TextDecoder.Decode("", 61751), Math.Round(Tavg, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60587))
                        End If

                        ' The same flag pattern checks Tavg against two resource bounds, one of
                        ' them selected by PowerExponent. A failing period also returns early.
                        If If(Not (Tavg <= BinaryResources.GetDouble(PowerExponent)), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Tavg >= BinaryResources.GetDouble(2981)), 1, 0) = BinaryResources.GetInt(1) Then
                            If f1 IsNot Nothing Then
                                f1.Add_SimpleText(TextDecoder.Decode("", 62141))
                            End If

                            Exit Sub
                        End If

                        ' l6Value uses the WaveLength and Hmo fields, not the local waveLen. It is
                        ' WaveLength over a resource constant, times the arctangent of Hmo over a
                        ' resource multiple of WaveLength.
                        Dim l6Value As Double = WaveLength / BinaryResources.GetDouble(397) * Math.Atan(Hmo / (BinaryResources.GetDouble(2816) * WaveLength))

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 62794), TextDecoder.Decode("", 57821), Math.Round(l6Value, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58407), TextDecoder.Decode("", 60563), TextDecoder.Decode("", 57767), TextDecoder.Decode("", 60229),
                                                                         TextDecoder.Decode("", 60423) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59012),
                                                                         TextDecoder.Decode("", 62794), TextDecoder.Decode("", 57821), TextDecoder.Decode("", 62134), TextDecoder.Decode("", 60229),
                                                                         Math.Round(l6Value, BinaryResources.GetInt(2)),
                                                                         designSection.ProjectInfo.Panel)
                        End If

                        ' The reduction factor comes from the Cuomo helper and uses Cr together
                        ' with the values above.
                        Dim cuomoFactor As Double = Qwh_Cuomo_2010(waterUnitWeight, l6Value, waterDepth, Hmo, WaveLength, Cr, f1)

                        ' pressureTop reduces to a resource multiple of Hmo plus a resource
                        ' multiple of waterDepth, because waterDepth cancels in the first term.
                        ' The range check above has already confined waterDepth to its bounds
                        ' before this division.
                        Dim pressureTop As Double = waterDepth * (BinaryResources.GetDouble(2982) * Hmo / waterDepth + BinaryResources.GetDouble(1028))
                        Dim crestHeight As Double = BinaryResources.GetDouble(83) * Hmo
                        ' The reduced pressure is pressureTop times the factor; for example, 12
                        ' times 0.6 gives 7.2.
                        Dim pressureReduced As Double = pressureTop * cuomoFactor
                        ' P3 is Hmo times the unit weight here, and Pu is set equal to it below.
                        P3 = Hmo * waterUnitWeight

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 57767), TextDecoder.Decode("", 58695),
                                               TextDecoder.Decode("", 60788) & Math.Round(pressureTop, BinaryResources.GetInt(2)),
                                               designSection.ProjectInfo.Panel & TextDecoder.Decode("", 60941))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60374), TextDecoder.Decode("", 61256), "",
                                                        TextDecoder.Decode("", 62794), TextDecoder.Decode("", 57821),
                                                        Math.Round(crestHeight, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 61746), TextDecoder.Decode("", 58801), TextDecoder.Decode("", 57767), TextDecoder.Decode("", 58695),
                                                        TextDecoder.Decode("", 57781), TextDecoder.Decode("", 61136),
                                                        Math.Round(pressureReduced, BinaryResources.GetInt(2)), designSection.ProjectInfo.Packaging)
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891), TextDecoder.Decode("", 62794), TextDecoder.Decode("", 57821),
                                                        TextDecoder.Decode("", 60698), TextDecoder.Decode("", 60256),
                                                        Math.Round(P3, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 62020))
                        End If

                        ' The working values and P1 go to LinearSolver.loadReturn, along with a
                        ' level of waterDepth plus a resource multiple of Hmo. The P1 reported
                        ' below is whatever P1 holds after that call.
                        LinearSolver.loadReturn(pressureTop, Hmo, cuomoFactor, pressureReduced, waterDepth + BinaryResources.GetDouble(82) * Hmo, crestHeight, P1)
                        ' EtaStarLevel sits crestHeight above SWL, and HcLevel sits the same
                        ' resource multiple of Hmo above SWL that the loadReturn level uses. This
                        ' branch does not assign PuLandward.
                        EtaStarLevel = SwlLevel + crestHeight
                        HcLevel = SwlLevel + BinaryResources.GetDouble(82) * Hmo
                        Pu = P3

                        If f1 IsNot Nothing Then
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60374),
                                                   Math.Round(EtaStarLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 62188), TextDecoder.Decode("", 57821),
                                                   Math.Round(HcLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069),
                                               Math.Round(P1, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                               designSection.ProjectInfo.Grade & TextDecoder.Decode("", 63268))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                        Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61437))
                        End If

                    Case 5
                        ' Levels and pressures here scale with waterDepth. P3 is a resource factor
                        ' times the depth and unit weight, and P1 adds cp times the depth and unit
                        ' weight. For example, depth 10, unit weight 10 and cp 2.8 put P1 280
                        ' above P3. PuLandward is not assigned here.
                        EtaStarLevel = SwlLevel + BinaryResources.GetDouble(51) * waterDepth
                        HcLevel = SwlLevel
                        Dim cpValue As Double = ReturnCP_ASCE7()
                        P1 = (BinaryResources.GetDouble(51) + cpValue) * waterDepth * waterUnitWeight
                        P3 = BinaryResources.GetDouble(51) * waterDepth * waterUnitWeight
                        Pu = P3

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 59989))
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 59470), TextDecoder.Decode("", 60256),
                                                   Math.Round(EtaStarLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 58054), TextDecoder.Decode("", 58054),
                                                   Math.Round(HcLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58239), TextDecoder.Decode("", 58785), Math.Round(cpValue, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57591))
                            f1.Add_ThreeParameterMerge(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069), TextDecoder.Decode("", 61218), TextDecoder.Decode("", 58785),
                                                       "", TextDecoder.Decode("", 62120), "", TextDecoder.Decode("", 61760),
                                                       TextDecoder.Decode("", 60256), "", "", TextDecoder.Decode("", 60698),
                                                       TextDecoder.Decode("", 60256), "", TextDecoder.Decode("", 60520),
                                                       Math.Round(P1, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                       designSection.ProjectInfo.Grade)
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891), TextDecoder.Decode("", 59470), TextDecoder.Decode("", 60256),
                                                        TextDecoder.Decode("", 60698), TextDecoder.Decode("", 60256),
                                                        Math.Round(P3, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 62020))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                        Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61437))
                        End If

                    Case 6
                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 57524))
                        End If

                        ' The incident height comes from the same helper as the Goda-type branch
                        ' and places EtaStarLevel directly above SWL. HcLevel is SWL, and cpAsce
                        ' is only shown in the working.
                        Dim hincAsce As Double = Return_Hinc(f1, designSection.ProjectInfo)
                        EtaStarLevel = SwlLevel + hincAsce
                        HcLevel = SwlLevel
                        Dim cpAsce As Double = ReturnCP_ASCE7()
                        Dim waveLenAsce As Double = WaveLength

                        ' The WaveLength field is kept unless it equals the resource value or
                        ' WaveLengthMethod exceeds the resource integer. In either case
                        ' WaveLength_ASCE7_22 computes the length from the depth and PeakPeriod.
                        If waveLenAsce = BinaryResources.GetDouble(8) Or WaveLengthMethod > BinaryResources.GetInt(1) Then
                            waveLenAsce = WaveLength_ASCE7_22(designSection.ProjectInfo, waterDepth, PeakPeriod)
                        End If

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 62794), TextDecoder.Decode("", 57821), TextDecoder.Decode("", 63525), TextDecoder.Decode("", 59341))
                        End If

                        ' breakingFactor starts at one resource constant and switches to another
                        ' when isASCEbreakingWave is set. It is added directly into the P1
                        ' bracket.
                        Dim breakingFactor As Double = BinaryResources.GetDouble(8)
                        If isASCEbreakingWave Then
                            breakingFactor = BinaryResources.GetDouble(155)
                            If f1 IsNot Nothing Then
                                f1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60374), TextDecoder.Decode("", 57404), TextDecoder.Decode("", 62517))
                            End If
                        ElseIf f1 IsNot Nothing Then
                            f1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60374), TextDecoder.Decode("", 63525), TextDecoder.Decode("", 60306))
                        End If

                        ' P1 is Hs times the unit weight times a bracket. The bracket is a
                        ' resource constant, plus a resource multiple of (x over sinh x) raised to
                        ' a resource power, plus breakingFactor, where x is a resource multiple of
                        ' depth over length.
                        P1 = (BinaryResources.GetDouble(111) + BinaryResources.GetDouble(17) *
                              Math.Pow(BinaryResources.GetDouble(2855) * waterDepth / waveLenAsce / GeometryHelpers.sinh(BinaryResources.GetDouble(2855) * waterDepth / waveLenAsce),
                                       BinaryResources.GetDouble(PowerExponent)) + breakingFactor) * Hs * waterUnitWeight
                        ' P3 divides P1 by a hyperbolic cosine, which is at least one, so P3 is
                        ' never larger in size than P1. Pu equals P3, and PuLandward is not
                        ' assigned.
                        P3 = P1 / Math.Cosh(BinaryResources.GetDouble(397) * waterDepth / waveLenAsce)
                        Pu = P3

                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 59694))
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 60002), TextDecoder.Decode("", 60374),
                                                   Math.Round(EtaStarLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_TwoParameterAdd(TextDecoder.Decode("", 57674), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57674), TextDecoder.Decode("", 60256),
                                                   TextDecoder.Decode("", 62188), TextDecoder.Decode("", 57821),
                                                   Math.Round(HcLevel, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58239), TextDecoder.Decode("", 58785), Math.Round(cpAsce, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57591))
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 57767), TextDecoder.Decode("", 60229), Math.Round(waveLenAsce, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                            f1.Add_SimpleEqual(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069),
                                               TextDecoder.Decode("", 57572) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59731) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62356) &
                                               Math.Round(P1, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                               designSection.ProjectInfo.Grade & TextDecoder.Decode("", 59011))
                            f1.Add_FractionOneByTwo(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891), TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61069),
                                                    "", TextDecoder.Decode("", 62164) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62520),
                                                    TextDecoder.Decode("", 60256), "", TextDecoder.Decode("", 60087), "", "",
                                                    Math.Round(P3, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                    designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61957))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                        Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61437))
                        End If

                    ' In the default branch all Sainflou outputs come from SetSainFlouValues. Pu
                    ' then takes P3, and PuLandward takes P2Bottom.
                    Case Else
                        If f1 IsNot Nothing Then
                            f1.Add_SimpleText(TextDecoder.Decode("", 58474))
                        End If

                        SetSainFlouValues(waterUnitWeight, stageMargins, designSection, Stage, Footing, waveLen, SwlLevel, waterDepth,
                                          EtaStarLevel, HcLevel, SeabedLevel, P1, P3, SainflouP3, HwLevel, f1,
                                          designMethodSide, P2Bottom, pointsList)
                        Pu = P3
                        PuLandward = P2Bottom

                        If f1 IsNot Nothing Then
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57387), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                        Math.Round(Pu, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 61437))
                            f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336), TextDecoder.Decode("", 58054), "",
                                                        TextDecoder.Decode("", 58785), TextDecoder.Decode("", 58001),
                                                        Math.Round(PuLandward, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                        designSection.ProjectInfo.Grade & TextDecoder.Decode("", 57507))
                        End If

                End Select

                ' This step runs after any branch that did not exit early. It replaces PuLandward
                ' with P3, overriding either P2Bottom or the caller's value.
                If LowWaveBaseUplift_UseLandwardValue Then
                    ' P3 here is whatever the chosen branch left; on the Goda-type path, for
                    ' example, it is alpha3 times p1.
                    PuLandward = P3
                    If f1 IsNot Nothing Then
                        f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336), TextDecoder.Decode("", 58054), "",
                                                    TextDecoder.Decode("", 58785), TextDecoder.Decode("", 57891),
                                                    Math.Round(PuLandward, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                    designSection.ProjectInfo.Grade & TextDecoder.Decode("", 62202))
                    End If
                End If

                ' The scaling runs after the replacement above, so it applies to whichever value
                ' PuLandward then holds; for example, P3 40 with lowWaveAdjust 0.5 gives 20.
                If UseLowWaveAdjustment Then
                    PuLandward = PuLandward * lowWaveAdjust
                    f1.Add_TwoParameterMultiply(TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336),
                                                Math.Round(lowWaveAdjust, BinaryResources.GetInt(2)), "",
                                                TextDecoder.Decode("", 58785), TextDecoder.Decode("", 61336),
                                                Math.Round(PuLandward, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                designSection.ProjectInfo.Grade & TextDecoder.Decode("", 60338))
                End If

            End If

        End Sub

    End Class

End Module
