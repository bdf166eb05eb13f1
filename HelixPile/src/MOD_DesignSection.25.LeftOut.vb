' Holds the design section's collections of piles, footings, loads and soil data, with mesh and
' view defaults, and the methods that use them. These draw lateral result diagrams for one pile
' side by side, each scaled so its range spans Width1 and shifted by a running OffsetX plus a
' fixed gap. They also build a boring trimmed to the ground surface at X, test whether lateral
' analysis is needed, factor undrained strength by code factors, set stage or pile options across
' many sections, and generate pile caps from a copy of the first support. Several methods index
' Supports(0), so they need at least one support.
Partial Module MOD_DesignSection
    Partial Public Class DesignSection

        Public SoilNails As New List(Of Object)
        Public LineLoads As New List(Of LineLoads.LineLoad)
        Public Surcharges As New List(Of MOD_Surcharges.Surcharge)
        Public Supports As New List(Of MOD_PileClass.Pile)
        Public LayerLines As New List(Of SurfaceLine)
        Public PorePressureLines As New List(Of SurfaceLine)
        Public CustomSoilLineTablePosition As Integer = -1

        Public iCritFoot As Integer = -1
        Public iCritFTpile As Integer = -1
        Public Soil_Equation As SoilModule.SoilSample = New SoilModule.SoilSample
        Public Footings As New List(Of MOD_Footings.Footing)
        Public SoilZones As New List(Of SoilZone)
        Public Soil_Changes As New List(Of SOIL_CHANGE)
        Public StoneColumns As New List(Of StoneColumn)
        Public SuProfileTags As New List(Of String)
        Public ConsequenceIndex As Integer = -1

        Public BridgeAnalysis As New BridgeAnalysis
        Public meshrefinement As Integer = 2
        Public userMesh As Boolean = False
        Public meshNpilePY As Integer = 50
        Public meshNpileFEM As Integer = 12
        Public meshSoilFEM As Double = 4
        Public meshraftFEM As Double = 1

        Public DeepFNDanalysisMode As Integer = 0
        Public UseDefaultPileAnalysisProfiles As Boolean = False
        Public ViewWidth As Double = 1 / 0.5
        Public currentDynaStep As Integer = -1
        Public showSoilFEM As Boolean = True
        Public userscale As Double = 1

        Public DCP_Index As Integer = -1

        Public Sub DrawLateralAnalysisResults(ByRef g As Graphics, ByRef MyN As Integer, ByRef SP As MOD_PileClass.Pile, ByRef MyDrawResults() As Boolean, ByRef MyG As GraphDrawing2.GraphSettings,
                                              ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Width1 As Double, ByRef OffX As Double, ByRef RES As HelicalPileResults, ByRef OptShowAxisType As Integer)
            Dim ScaleM As Double, ScaleV As Double, ScaleD As Double, ScaleH As Double, OffsetX As Double
            Dim Gap As Double = 20 / MyG.XScale

            'lateral soil reactions
            Dim Hmax As Double, Hmin As Double
            If MyDrawResults(0) Then
                SP.ReturnMaxMinHreact(MyN, Hmin, Hmax, RES.StressPoints(MyN))
                If Hmax - Hmin <> 0 Then ScaleH = -Width1 / (Hmax - Hmin) Else ScaleH = -1
                SP.Draw_Pile_LateralSoilReactions(g, MyN, RES.StressPoints(MyN), MyG, ScaleH, MyXo, MyYo, DrawResultsSettings(0).FillBrush, OffsetX, OptShowAxisType)
                MOD_PileResultsTracker.PileResultsTracking.SetFromHreaction(MyN, SP, MyG, ScaleH, MyXo, MyYo, OffsetX)
                OffsetX += -Math.Abs(Hmin) * ScaleH / MyG.XScale + Gap
            End If

            'wave loads
            Dim ScaleU As Double, WaveMin As Double, WaveMax As Double
            If MyDrawResults(51) Then
                If MyDrawResults(0) Then
                    ScaleH *= -1
                Else
                    LateralPileDrawing.DrawingSettings.SetMaxMinWaveAndFlowPressures(MyDrawResults(51), MyDrawResults(52), MyN, WaveMin, WaveMax, RES, OptShowAxisType)
                    If WaveMax - WaveMin <> 0 Then ScaleH = Width1 / (WaveMax - WaveMin) Else ScaleH = 1
                    Hmin = WaveMin
                End If
                SP.Draw_Pile_LateralWaveLoads(g, MyN, RES.StressPoints(MyN), MyG, ScaleH, MyXo, MyYo, DrawResultsSettings(51).FillBrush, OffsetX, OptShowAxisType)
                MOD_PileResultsTracker.PileResultsTracking.SetFromUwave(MyN, SP, MyG, ScaleH, MyXo, MyYo, OffsetX)
                OffsetX += -Math.Abs(Hmin) * ScaleH / MyG.XScale + Gap
            End If

            'flow loads
            Dim FlowMin As Double, FlowMax As Double
            If MyDrawResults(52) Then
                If MyDrawResults(0) Then
                    If Not MyDrawResults(51) Then ScaleH *= -1
                Else
                    LateralPileDrawing.DrawingSettings.SetMaxMinWaveAndFlowPressures(MyDrawResults(51), MyDrawResults(52), MyN, FlowMin, FlowMax, RES, OptShowAxisType)
                    If FlowMax - FlowMin <> 0 Then ScaleH = Width1 / (FlowMax - FlowMin) Else ScaleH = 1
                    Hmin = FlowMin
                End If
                SP.Draw_Pile_LateralFlowLoads(g, MyN, RES.StressPoints(MyN), MyG, ScaleH, MyXo, MyYo, DrawResultsSettings(52).FillBrush, OffsetX, OptShowAxisType)
                MOD_PileResultsTracker.PileResultsTracking.SetFromUFlow(MyN, SP, MyG, ScaleH, MyXo, MyYo, OffsetX)
                OffsetX += -Math.Abs(Hmin) * ScaleH / MyG.XScale + Gap
            End If

            'water pressures
            Dim Umax As Double
            If MyDrawResults(6) Then
                Umax = GeometryHelpers.Array_FindMax(RES.StressPoints(MyN).U)
                If Umax > 0 Then
                    ScaleU = Width1 / Umax
                    SP.Draw_Pile_WatePressures(g, MyN, RES.StressPoints(MyN), MyG, ScaleU, MyXo, MyYo, DrawResultsSettings(6).FillBrush, OffsetX, 0)
                    OffsetX += -Math.Abs(Umax) * ScaleU / MyG.XScale + Gap
                End If
            End If

            'moments
            Dim Mmax As Double, Mmin As Double
            If MyDrawResults(8) Then
                SP.ReturnMaxMinMomentXXbase(MyN, Mmin, Mmax, RES.StressPoints(MyN), Show_CapacityM)
                If OptShowAxisType = 1 Then SP.ReturnMaxMinMomentYY(MyN, Mmin, Mmax, RES.StressPoints(MyN), Show_CapacityM)
                If Mmax - Mmin <> 0 Then ScaleM = -Width1 / (Mmax - Mmin) Else ScaleM = -1
                If MyDrawResults(0) Then OffsetX += Math.Abs(Mmax * ScaleM / MyG.XScale)
                SP.Draw_Pile_Moments(g, MyN, RES.StressPoints(MyN), MyG, ScaleM, MyXo, MyYo, DrawResultsSettings(8).FillBrush, OffsetX, OptShowAxisType)
                If Show_CapacityM Then
                    SP.Draw_PileCap_Moment(g, MyN, RES.StressPoints(MyN), MyG, ScaleM, MyXo, MyYo, CType(Brushes.Red, SolidBrush), OffsetX, OptShowAxisType)
                End If
                MOD_PileResultsTracker.PileResultsTracking.SetFromMoment(MyN, SP, MyG, ScaleM, MyXo, MyYo, OffsetX)
                OffsetX += Mmin * ScaleM / MyG.XScale
            End If

            'shears
            Dim Vmax As Double, Vmin As Double
            If MyDrawResults(9) Then
                SP.ReturnMaxMinShear(MyN, Vmin, Vmax, RES.StressPoints(MyN), Show_CapacityV)
                If Vmax - Vmin <> 0 Then ScaleV = -Width1 / (Vmax - Vmin) Else ScaleV = -1
                OffsetX += -Math.Abs(Vmax) * ScaleV / MyG.XScale + Gap
                SP.Draw_Pile_Shears(g, MyN, RES.StressPoints(MyN), MyG, ScaleV, MyXo, MyYo, DrawResultsSettings(9).FillBrush, OffsetX, OptShowAxisType)
                If Show_CapacityV Then
                    SP.Draw_PileCap_Shear(g, MyN, RES.StressPoints(MyN), MyG, ScaleV, MyXo, MyYo, CType(Brushes.Brown, SolidBrush), OffsetX, OptShowAxisType)
                End If
                MOD_PileResultsTracker.PileResultsTracking.SetFromShear(MyN, SP, MyG, ScaleV, MyXo, MyYo, OffsetX)
                OffsetX += Vmin * ScaleV / MyG.XScale
            End If

            'lateral displacements
            Dim Dmax As Double, Dmin As Double
            If MyDrawResults(10) Then
                Select Case OptShowAxisType
                    Case 0
                        SP.ReturnMaxMinDX(MyN, Dmin, Dmax, RES.StressPoints(MyN))
                    Case 1
                        SP.ReturnMaxMinDy(MyN, Dmin, Dmax, RES.StressPoints(MyN))
                    Case 2
                        SP.ReturnMaxDxMax(MyN, Dmax, RES.StressPoints(MyN))
                End Select
                If Dmax - Dmin <> 0 Then ScaleD = -Width1 / (Dmax - Dmin) Else ScaleD = 1
                OffsetX += -Math.Abs(Dmax) * ScaleD / MyG.XScale + Gap
                SP.Draw_Pile_LateralDisplacements(g, MyN, RES.StressPoints(MyN), MyG, ScaleD, MyXo, MyYo, DrawResultsSettings(10).FillBrush, OffsetX, OptShowAxisType)
                OffsetX += Dmin * ScaleD / MyG.XScale
            End If

            'vertical displacements
            Dim DZmax As Double, DZmin As Double
            If MyDrawResults(49) Then
                SP.ReturnMaxMinDZ(MyN, DZmin, DZmax, RES.StressPoints(MyN))
                If DZmax - DZmin <> 0 Then ScaleD = -Width1 / (DZmax - DZmin) Else ScaleD = 1
                OffsetX += -Math.Abs(DZmax) * ScaleD / MyG.XScale + Gap
                SP.Draw_Pile_VerticalDisplacement(g, MyN, RES.StressPoints(MyN), MyG, ScaleD, MyXo, MyYo, DrawResultsSettings(49).FillBrush, OffsetX, OptShowAxisType)
                OffsetX += DZmin * ScaleD / MyG.XScale
            End If

            'rotations
            Dim RotMax As Double, RotMin As Double
            If MyDrawResults(50) Then
                Select Case OptShowAxisType
                    Case 0
                        SP.ReturnMaxMinRX(MyN, RotMin, RotMax, RES.StressPoints(MyN))
                    Case 1
                        SP.ReturnMaxMinRY(MyN, RotMin, RotMax, RES.StressPoints(MyN))
                    Case 2
                        SP.ReturnMaxRotMax(MyN, RotMax, RES.StressPoints(MyN))
                End Select
                If RotMax - RotMin <> 0 Then ScaleD = -Width1 / (RotMax - RotMin) Else ScaleD = 1
                OffsetX += -Math.Abs(RotMax) * ScaleD / MyG.XScale + Gap
                SP.Draw_Pile_LateralRotations(g, MyN, RES.StressPoints(MyN), MyG, ScaleD, MyXo, MyYo, DrawResultsSettings(50).FillBrush, OffsetX, OptShowAxisType)
                OffsetX += RotMin * ScaleD / MyG.XScale
            End If

            'axial load distribution
            Dim Pmax As Double, Pmin As Double, ScaleP As Double
            If MyDrawResults(42) Then
                SP.ReturnMaxMinP(MyN, Pmin, Pmax, RES.StressPoints(MyN), MyDrawResults(37))
                If Pmax - Pmin <> 0 Then ScaleP = -Width1 / (Pmax - Pmin) Else ScaleP = 1
                OffsetX += -Math.Abs(Pmax) * ScaleP / MyG.XScale + Gap
                SP.Draw_Pile_AxialLoadDistribution(g, MyN, RES.StressPoints(MyN), MyG, ScaleP, MyXo, MyYo, DrawResultsSettings(42).FillBrush, OffsetX, MyDrawResults(37))
            End If

            'side shear and Su or c
            Dim Smax As Double, Smin As Double
            If MyDrawResults(44) Or MyDrawResults(48) Then
                If MyDrawResults(44) Then SP.ReturnMaxMinSideShear(MyN, Smin, Smax, RES.StressPoints(MyN))
                Dim ScaleS As Double
                If MyDrawResults(48) Then
                    Dim PrevMin As Double = Smin
                    Dim PrevMax As Double = Smax
                    SP.ReturnMaxMinSuOrC(MyN, Smin, Smax, RES.StressPoints(MyN))
                    Smin = Math.Min(Smin, PrevMin)
                    Smax = Math.Max(Smax, PrevMax)
                End If
                Smax *= 1.25
                If Smax - Smin <> 0 Then ScaleS = Width1 / (Smax - Smin) Else ScaleS = 1
                OffsetX += Gap
                If MyDrawResults(48) Then SP.Draw_Pile_SuOrC(g, MyN, RES.StressPoints(MyN), MyG, ScaleS, MyXo, MyYo, DrawResultsSettings(48).FillBrush, OffsetX)
                If MyDrawResults(44) Then
                    SP.Draw_Pile_SideShear(g, MyN, RES.StressPoints(MyN), MyG, ScaleS, MyXo, MyYo, DrawResultsSettings(44).FillBrush, OffsetX)
                    MOD_PileResultsTracker.PileResultsTracking.SetFromSideShear(MyN, SP, MyG, ScaleS, MyXo, MyYo, OffsetX)
                End If
                OffsetX += Math.Abs(Smax - Smin) * ScaleS / MyG.XScale
            End If
        End Sub

        Public Sub New()
            CustomSoilLineTablePosition = 3
        End Sub

        Public Function BoringAtX(ByRef X As Double, ByRef MyN As Integer, ByRef MySoils As List(Of Soil)) As BoringHelpers.Boring


            Dim Baux As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            If UseCustomLineMode = False Then

                Dim MyB As BoringHelpers.Boring = MOD_3D_Project.Project3D.Borings(BoringIndex)
                MyB.CopyTo(Baux, False, False)
                Dim Z As Double = ModMain.Y_Surface(MyN, X, Stages(MyN))
                If Baux.Nlayers = 1 Then
                    Baux.Layers(1).EL = Z
                    Baux.Layers(0).EL = Z
                    Return Baux
                Else
                    If Z > Baux.Layers(2).EL Then
                        Baux.Layers(1).EL = Z
                        Baux.Layers(0).EL = Z
                        Return Baux
                    Else
                        For j = Baux.Nlayers To 2 Step -1
                            If Z <= Baux.EL(j) Then
                                Baux.Layers(j).EL = Z
                                Baux.Layers(0).EL = Z
                                For k = j - 1 To 1 Step -1
                                    Baux.Layers.RemoveAt(k)
                                Next 'k
                                Return Baux
                            End If
                        Next 'j
                    End If
                End If
            Else 'Custom UseCustomLines = True
                Dim MySurface As SurfaceLine = LayerLines(0)
                MySurface.GenerateEquivalentBoringAtX(MyN, X, Me, Baux, MySoils, MOD_3D_Project.Project3D)
            End If

            Return Baux
        End Function


        Public Function LateralAnalysisToBePerformed() As Boolean
            On Error GoTo L1
            Dim Result As Boolean

            For Each MyP As MOD_PileClass.Pile In Supports 'pile
                For i = 0 To MyP.MyLoads.HorizontalXPrimary.GetUpperBound(0)
                    If MyP.MyLoads.HorizontalXSecondary(i) <> 0 Or MyP.MyLoads.HorizontalXPrimary(i) <> 0 Then Result = True : Return Result
                Next i
                For i = 0 To MyP.MyLoads.HorizontalYPrimary.GetUpperBound(0)
                    If MyP.MyLoads.HorizontalYSecondary(i) <> 0 Or MyP.MyLoads.HorizontalYPrimary(i) <> 0 Then Result = True : Return Result
                Next i
            Next MyP

            For Each MyST In Stages
                If MyST.HelicalSettings.LateralAssume.AnalysisType = 1 Then Return True
            Next 'MyST

L1:

            Return Result
        End Function

        Public Function LateralAnalysisToBePerformed(ByRef DS() As DesignSection) As Boolean
            For i = 0 To DS.GetUpperBound(0)
                If DS(i).LateralAnalysisToBePerformed Then Return True
            Next i
        End Function

        Public Function LateralAnalysisToBePerformed(ByRef MyN As Integer) As Boolean
            On Error GoTo L1
            Dim Result As Boolean

            For Each MyP As MOD_PileClass.Pile In Supports 'pile
                Dim N As Integer = Math.Min(MyP.MyLoads.HorizontalXPrimary.GetUpperBound(0), MyN)
                For i = 0 To MyP.MyLoads.HorizontalXPrimary.GetUpperBound(0)
                    If MyP.MyLoads.HorizontalXSecondary(N) <> 0 Or MyP.MyLoads.HorizontalXPrimary(N) <> 0 Then Result = True : Return Result
                Next i
            Next MyP
L1:

            Return Result
        End Function

        Public Function ReturnSurfaceAngleAtX(ByRef MyN As Integer, ByRef MyX1 As Double, ByRef MyX2 As Double) As Double
            On Error GoTo L0
            If MyX1 <> MyX2 Then
                Dim Z1 As Double = ModMain.Y_SurfaceGeneral(MyN, MyX1, Me)
                Dim Z2 As Double = ModMain.Y_SurfaceGeneral(MyN, MyX2, Me)
                Return Math.Atan((Z2 - Z1) / (MyX2 - MyX1))
            End If
L0:
        End Function


        Public Sub ApplySameFShelicalToAllStages(ByRef tempFSshaft As Double, ByRef tempFSbearing As Double)
            For i = 0 To Stages.GetUpperBound(0)
                Stages(i).HelicalSettings.FS_HelicalShaft = tempFSshaft
                Stages(i).HelicalSettings.FS_HelicalBearing = tempFSbearing
            Next i
        End Sub
        Public Sub ApplySameFShelicalToAllStages(ByRef tempFSshaft As Double, ByRef tempFSbearing As Double, ByRef DS() As DesignSection)
            For i = 0 To DS.GetUpperBound(0)
                DS(i).ApplySameFShelicalToAllStages(tempFSshaft, tempFSbearing)
            Next i
        End Sub

        Public Sub ApplySamePileSectionToAll(ByRef MyIndx As Integer)
            If Supports Is Nothing = False Then
                For i = 0 To Supports.Count - 1
                    Supports(i).MyPile.Index = MyIndx
                Next i
            End If
        End Sub
        Public Sub ApplySamePileSectionToAll(ByRef MyIndx As Integer, ByRef DS() As DesignSection)
            For i = 0 To DS.GetUpperBound(0)
                DS(i).ApplySamePileSectionToAll(MyIndx)
            Next i
        End Sub

        Public Sub ApplyOptimizeDepthToAll(ByRef VAL As Boolean, ByRef DS() As DesignSection)
            For j = 0 To DS.GetUpperBound(0)
                For i = 0 To DS(j).Stages.GetUpperBound(0)
                    DS(j).Stages(i).HelicalSettings.PerformDepthAnalysis = VAL
                Next i
            Next j

        End Sub

        Public Function NHsettingsAreSuggested() As Boolean
            Dim result As Boolean = True
            For i = 0 To Stages.GetUpperBound(0)
                If Supports(0).MyPile.RecommendedNHmethodsAreSame(Stages(i).HelicalSettings) = False Then result = False : Exit For
            Next i
            Return result
        End Function

        Public Sub ApplyAxialGeoSuggestedSettings()
            For i = 0 To Stages.GetUpperBound(0)
                Supports(0).MyPile.ApplyRecommendedNHmethods(Stages(i).HelicalSettings)
            Next i
        End Sub

        Public Function UsesUserDefinedBearing() As Boolean
            Dim result As Boolean

            For i = 0 To Stages.GetUpperBound(0)
                If Stages(i).HelicalSettings.BearingCapacityFormulation = 6 Then result = True : Exit For
            Next i

            Return result
        End Function
        Public Function UsesUserDefinedBearing(ByRef DS() As DesignSection) As Boolean
            Dim result As Boolean

            For i = 0 To DS.GetUpperBound(0)
                If DS(i).UsesUserDefinedBearing Then result = True : Exit For
            Next i

            Return result
        End Function

        Public Function SoilSuAt_XYZ(ByVal MyN As Integer, ByVal X As Double, ByVal Z As Double, ByRef MyST As MOD_StageClass.Stage, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of Soil), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                     ByRef UseRadians As Boolean, ByRef UseSlopeSearchCode As Boolean, ByRef MySoil As Soil, ByRef DS As DesignSection) As Double

            Dim MyLayerIndex As Integer

            Dim Su As Double = MySoil.c

            If MyST.UndrainedAnalysis <> UstrengthOption.UseTopOFlayerSu Then
                Dim T As Double
                Dim SU1 As Double
                Dim updateAtStage As Integer = 0
                If DS.UpdateSuAtEveryStage = True Then updateAtStage = MyN

                Dim YS As Double = ModMain.Y_SurfaceGeneral(MyN, X, DS)

                If Z <= YS Then
                    Dim YW As Double = MODwater.Water_EL(MyN, X, DS, MyLayerIndex)
                    Dim Uat As Double
                    If Z < YW Then Uat = MODwater.Water_UatXYZ(MyN, DS, X, Z, Z, DS.ProjectInfo)
                    SU1 = ModMain.SVE(updateAtStage, X, Z, YW, Uat, MyB, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, tempUserCode, False, MOD_3D_Project.Project3D)

                    If MySoil.SoilType = MODsoils.SoilType.CLAY Then
                        Select Case MyST.UndrainedAnalysis
                            Case UstrengthOption.UseTopOFlayerSu
                                Su = MySoil.c

                            Case UstrengthOption.UseFixedFraction
                                T = SU1
                                Su = MySoil.SuStart + MySoil.fClaySVEslope * T / DS.ProjectInfo.ConvC
                                Su = Math.Min(Su, MySoil.Su)
                                Su = Math.Max(Su, 0)

                            Case UstrengthOption.InterpolateSUbetweenTopOfLayers
                                If MySoil.IsUndrained Then
                                    T = SU1
                                    Su = MySoil.SuStart + MySoil.fClaySVEslope * T / DS.ProjectInfo.ConvC
                                    Su = Math.Min(Su, MySoil.Su)
                                    Su = Math.Max(Su, 0)
                                End If
                        End Select
                    End If

                End If

L0:
                Dim F_Su As Double
                Dim FsuModfactor As Double
                Dim FsuOther As Double

                If MyST.UseMultipleCodes = True OrElse UseSlopeSearchCode = False Then
                    If MySoil.UseInVariation And MyST.SoilCode_Use And MyST.UseMultipleCodes = False Then
                        F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                    Else
                        GoTo L2
                    End If
                End If

                FsuModfactor = 1
                If MySoil.SoilType = MODsoils.SoilType.CLAY Then
                    Select Case MyST.UndrainedAnalysis
                        Case UstrengthOption.UseTopOFlayerSu
                            Su /= FsuModfactor

                        Case UstrengthOption.UseFixedFraction
                            Su /= F_Su

                        Case UstrengthOption.InterpolateSUbetweenTopOfLayers
                            If MySoil.IsUndrained Then Su /= F_Su
                    End Select
                End If

                GoTo L4
L2:
                If MySoil.UseInVariation And MyST.UseMultipleCodes = True Then
                    FsuModfactor = 1
                    F_Su = tempUserCode.Cases(0).F_Su
                    If MySoil.SoilType = MODsoils.SoilType.CLAY Then
                        Select Case MyST.UndrainedAnalysis
                            Case UstrengthOption.UseTopOFlayerSu
                                Su /= FsuModfactor

                            Case UstrengthOption.UseFixedFraction
                                Su /= F_Su

                            Case UstrengthOption.InterpolateSUbetweenTopOfLayers
                                If MySoil.IsUndrained Then Su /= F_Su
                        End Select
                    Else
                        Su /= FsuOther
                    End If
                End If
            End If
L4:
            Return Su
        End Function


        Public Function GetNumberOfStages() As Integer
            Return Stages.GetUpperBound(0)
        End Function


        Public Function PileCapWizard(ByRef MyShape As Integer, ByRef r1 As Double, ByRef Bx As Double, ByRef By As Double, ByRef z As Double, ByRef nx As Integer, ByRef ny As Integer,
                                      ByRef Champher As Double, ByRef SpaceFactor As Double, ByRef Xcap As Double, ByRef Ycap As Double, ByRef UseDSpile As Boolean, ByRef PileL As Double, ByRef GenPileType As Integer, ByRef HelIndx As Integer,
                                      ByRef NonHelxInteger As Integer, UsePileSpacingB As Boolean) As MOD_Footings.Footing
            Dim MyFooting As MOD_Footings.Footing
            Dim m As Double = 1.5
            If ProjectInfo.UnitSystem > 1 Then m = 1.5 / 3
            Dim MyP As MOD_PileClass.Pile = New MOD_PileClass.Pile
            Supports(0).Copy(MyP, True, True)
            If UseDSpile = False Then
                Select Case GenPileType
                    Case 1
                        MyP.MyPile.Index = HelIndx
                        MyP.MyPile.GeneralType = 1
                    Case 0
                        MyP.MyPile.GeneralType = 0
                        MyP.MyPile.Index = NonHelxInteger
                        If MyP.MyPile.Li.Count > 0 Then
                            For k = MyP.MyPile.Li.Count - 1 To 1 Step -1
                                MyP.MyPile.Li.RemoveAt(k)
                            Next k
                        End If
                        MyP.MyPile.Li(0).Lf = PileL
                        MyP.MyPile.Li(0).NonHelicalIndex = NonHelxInteger
                        MyP.MyPile.Lfix = PileL - 1
                        MyP.MyPile.Lfree = 1
                    Case 2
                        MyP.MyPile.GeneralType = 2
                        MyP.MyPile.Index = NonHelxInteger
                        If MyP.MyPile.Li.Count > 0 Then
                            For k = MyP.MyPile.Li.Count - 1 To 1 Step -1
                                MyP.MyPile.Li.RemoveAt(k)
                            Next k
                        End If
                        MyP.MyPile.Li(0).Lf = PileL
                        MyP.MyPile.Li(0).NonHelicalIndex = NonHelxInteger
                        MyP.MyPile.Lfix = PileL - 1
                        MyP.MyPile.Lfree = 1

                End Select
            End If

            Select Case MyShape
                Case 0 'Rectangular Pile Cap
                    If UsePileSpacingB = False Then
                        MyFooting = GenRectPileCapFixedDimensions(nx, ny, Bx, By, MyP.MyPile)
                    Else
                        MyFooting = GenRectPileCapIfNotExists(nx, ny, SpaceFactor, MyP.MyPile)
                    End If
                    MyFooting.Shape = 0

                Case 1 'Circular Pile Cap
                    Dim D As Double = 2 * r1
                    MyFooting = GenPileCapCircular(D, SpaceFactor, m, MyP.MyPile, Xcap, Ycap)
                    MyFooting.Shape = 1

                Case 2 'Triangular Pile Cap
                    MyFooting = GenPileCapTriangular(Bx, By, Champher, MyP.MyPile, Xcap, Ycap)
                    MyFooting.Shape = 2

            End Select
            For Each MyPilecap As MOD_Footings.FootingPile In MyFooting.Piles
                If MyPilecap.MyPile.IsHelical Then MyPilecap.MyPile.MyPile.GeneratePlatePositions(True)
            Next MyPilecap


            MyFooting.z = z
            MyFooting.ResetPileXYZ()
            Return MyFooting
        End Function
        Public Sub AddPileCapIfNotExists(ByRef nX As Integer, ByRef ny As Integer)
            Dim MyFooting As MOD_Footings.Footing
            If Footings.Count <= 0 Then
                MyFooting = GenRectPileCapIfNotExists(3, 3, 3, Supports(0).MyPile)
                Footings.Add(MyFooting)
            End If
        End Sub
    End Class
End Module
