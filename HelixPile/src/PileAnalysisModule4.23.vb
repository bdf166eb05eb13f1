Imports System.Math

Partial Module PileAnalysisModule4


    '''<summary> Class containing Overall Pile Analysis parameters which change from one analysis to the other.
    '''This approach means that only one instance of this class existsin the project</summary>
    Partial Public Class PileAnalyzer

#Region "Public Properties"

#End Region

#Region "Shaft and Tip Functions"

        ''' <summary>
        ''' Reurn Sum of CYLINDR CIRCUMFERENCE for GEO capacity. The Cylinder diameter is determined by element diameter
        ''' </summary>
        ''' <param name="ModelPileInfo"></param>
        ''' <param name="designSection"></param>
        ''' <param name="PileResults"></param>
        ''' <returns></returns>
        ''' <remarks>Although PileResults parameter logically should NOT be "Ref", 
        ''' I am forced to use it because calculation time over float is too long</remarks>
        Public Function Return_CylinderGEO(ByRef ModelPileInfo As MOD_Helical.Helical_Anchor,
                                               ByRef designSection As SummaryTableBuilder.DesignSection,
                                               ByRef PileResults As MOD_HelicalPileResults.StressPoint,
                                               ByRef pileModel As MOD_Helical.Helical_Pile) As Double

            Dim k As Integer
            Dim n As Integer
            Dim i As Integer
            Dim L() As Double
            Dim De() As Double
            Dim kkk As Integer
            Dim Pex() As Double
            Dim PexExt() As Double

            Dim DBase As Double
            Dim DexternalPipe As Double

            Dim Dgrout As Double
            Dim Lgrout As Double

            ' The result stays 0 when the pile has a single plate (upper bound 0), because all of
            ' the work below sits inside the n <> 0 branch.
            Return_CylinderGEO = 0

            ' n indexes the last plate. The distance table built below is treated as ascending, so
            ' plate n is expected to lie nearest the first stress point.
            n = pileModel.MyPlates.GetUpperBound(0)
            If n <> 0 Then
                If pileModel.MyPlates(n).IsVirtualPlate = True Then
                    ' A virtual last plate is left out of the cylinder when its 3D spacing from
                    ' the previous plate is more than five of its own diameters, scaled by
                    ' ProjectInfo.x. For example, with D = 0.3 and x = 1 the limit is 1.5, so a
                    ' spacing of 2.0 drops it. If n then falls to 0, the integration range
                    ' L(0)..L(n) collapses to a point.
                    If Sqrt((pileModel.MyPlates(n).X - pileModel.MyPlates(n - 1).X) ^ 2 + (pileModel.MyPlates(n).Z - pileModel.MyPlates(n - 1).Z) ^ 2 + (pileModel.MyPlates(n).Y - pileModel.MyPlates(n - 1).Y) ^ 2) > pileModel.MyPlates(n).D * 5 * designSection.ProjectInfo.x Then
                        n = n - 1
                    End If
                End If

                ' Pex and PexExt hold one entry per stress point (0..k). L and De hold one entry
                ' per kept plate (0..n).
                k = PileResults.Z.GetUpperBound(0)

                ReDim Pex(k)
                ReDim PexExt(k)
                ReDim L(n)
                ReDim De(n)

                ' DBase is the shaft's own diameter and is the floor for every stress point's
                ' cylinder diameter.
                DBase = ModelPileInfo.Dp * designSection.ProjectInfo.x
                Dgrout = 0
                DexternalPipe = 0
                If ModelPileInfo.HasExternalPipe Then
                    DexternalPipe = ModelPileInfo.ExternalPipe.Dp * designSection.ProjectInfo.x
                End If
                If pileModel.ShaftIsGrouted Then
                    Dgrout = Max(DBase, pileModel.ShaftGroutDiameter * designSection.ProjectInfo.x)
                End If
                ' External RC is checked after grouting, so RC.Height replaces any grout diameter
                ' even on a grouted shaft.
                If ModelPileInfo.HasExternalRC Then
                    Dgrout = ModelPileInfo.RC.Height * designSection.ProjectInfo.x
                End If

                ' The plate order is reversed (i = n - kkk), so plate n lands in slot 0. L(i) is
                ' the straight-line distance from the first stress point to that plate.
                For kkk = n To 0 Step -1
                    i = n - kkk
                    L(i) = Sqrt((PileResults.X(0) - pileModel.MyPlates(kkk).X) ^ 2 + (PileResults.Z(0) - pileModel.MyPlates(kkk).Z) ^ 2 + (PileResults.Y(0) - pileModel.MyPlates(kkk).Y) ^ 2)
                    De(i) = pileModel.MyPlates(kkk).D * designSection.ProjectInfo.x

                    ' **************************************************************************************************
                    Select Case pileModel.MyPlates(kkk).Shape
                        ' A square plate is turned into the circle of equal perimeter, 4·D/π. For
                        ' example, D = 0.3 gives about 0.382.
                        Case 1 'squared
                            De(i) = 4 * De(i) / PI

                        ' A rectangular plate uses perimeter (2·D + 2·B)/π in the same way. Shape
                        ' codes other than 1, 2 and 3 keep the plain scaled diameter.
                        Case 2 'Rectangular
                            De(i) = (2 * De(i) + 2 * pileModel.MyPlates(kkk).B * designSection.ProjectInfo.x) / PI

                        Case 3
                            De(i) = 2 * (pileModel.MyPlates(kkk).Bext + 0.917 * (pileModel.MyPlates(kkk).B + pileModel.MyPlates(kkk).Bext) * designSection.ProjectInfo.x) / PI

                    End Select
                Next

                ' Lgrout is the grouted length measured from the start: the distance of the last
                ' stress point minus ShaftGrout_Offset. For external RC it is replaced by
                ' Lexternal.
                Lgrout = 0
                If pileModel.ShaftIsGrouted And pileModel.ShaftGroutLimitLength Then
                    Lgrout = StressPointDistanceFromStart(k, PileResults) - pileModel.ShaftGrout_Offset
                End If
                If ModelPileInfo.HasExternalRC Then
                    Lgrout = pileModel.Lexternal
                End If

                'Find Pex() in METERS!!!
                For i = 0 To k
                    ' Each stress point gets an envelope diameter from the plate table. Points
                    ' before the first plate get DBase. A point at L(0) gets De(0); rounding to 15
                    ' digits absorbs floating noise in that comparison. Points at or past L(n) get
                    ' De(n). Points in between are read from L/De by Find_VALatX.
                    Pex(i) = StressPointDistanceFromStart(i, PileResults)
                    If Pex(i) < L(0) Then
                        PexExt(i) = DBase
                    ElseIf Round(Pex(i), 15) = Round(L(0), 15) Then
                        PexExt(i) = De(0)
                    ElseIf Pex(i) >= L(n) Then
                        PexExt(i) = De(n)
                    Else
                        Call GeometryHelpers.Find_VALatX(L, De, Pex(i), PexExt(i), 0)
                    End If
                    ' Minimum diameters are then applied in order: shaft base, external pipe
                    ' within Lexternal, then grout (within Lgrout only when ShaftGroutLimitLength
                    ' is set).
                    PexExt(i) = Max(PexExt(i), DBase)

                    If ModelPileInfo.HasExternalPipe AndAlso Pex(i) <= pileModel.Lexternal Then
                        PexExt(i) = Max(PexExt(i), DexternalPipe)
                    End If

                    If pileModel.ShaftIsGrouted Then
                        If pileModel.ShaftGroutLimitLength Then
                            If Pex(i) <= Lgrout Then
                                PexExt(i) = Max(PexExt(i), Dgrout)
                            End If
                        Else
                            PexExt(i) = Max(PexExt(i), Dgrout)
                        End If
                    End If

                    ' RC assigns rather than takes the maximum, so inside Lgrout it overrides
                    ' every earlier adjustment, including a larger plate.
                    If ModelPileInfo.HasExternalRC AndAlso Pex(i) <= Lgrout Then
                        PexExt(i) = Dgrout

                    End If

                    ' The stored cylinder diameter is the envelope diameter scaled by
                    ' ProjectInfo.z.
                    PileResults.D_Cylinder(i) = PexExt(i) * designSection.ProjectInfo.z
                Next i

                ' The end abscissas are forced to 0 and to the full length Lfix + Lfree so the
                ' integration table spans the whole pile. The last diameter is reset to the larger
                ' of the last plate and the base, which discards pipe, grout or RC adjustments at
                ' that point.
                Pex(0) = 0.0
                Pex(k) = pileModel.Lfix + pileModel.Lfree
                PexExt(k) = Max(De(n), DBase)
                PileResults.D_Cylinder(k) = PexExt(k) * designSection.ProjectInfo.z

                Dim sideFriction() As Double = New Double(k) {}
                Dim pex2() As Double = New Double(k) {}

                pex2(0) = 0.0

                ' pex2(i) is the angle FindAnglefromX returns for the segment between consecutive
                ' (distance, radius) points. pex2(0) stays 0.
                For i = 1 To k
                    pex2(i) = GeometryHelpers.FindAnglefromX(Pex(i - 1), PexExt(i - 1) / 2, Pex(i), PexExt(i) / 2)
                Next

                For i = 0 To k
                    ' Friction per unit length is the perimeter π·D times tf_cylinder, reduced by
                    ' |cos| of the surface angle. For example, D = 0.4 and tf = 50 on a straight
                    ' segment give about 62.8.
                    sideFriction(i) = PexExt(i) * PileResults.tf_cylinder(i) * PI * Abs(Cos(pex2(i)))
                Next

                ' Only the stretch between the outermost kept plates, L(0) to L(n), is integrated.
                ' Friction outside that span does not count toward this result.
                Return_CylinderGEO = GeometryHelpers.Integral_Array(Pex, sideFriction, L(0), L(n))
            End If

        End Function

        Public Function SetTipPlate_StrengthsNH(
                ByRef project As CountryLookup.ProjectModel,
                ByVal i3 As Integer,
                ByRef stageSettings As StageListHelpers.StageSettings,
                ByRef SoilParameters As Calculations.Tieback,
                ByRef ModelPileInfo As MOD_Helical.Helical_Pile,
                ByRef boringData As BoringHelpers.Boring,
                ByRef analysisOptions As FlowBoundaryHelpers.AnalysisOptions,
                ByVal ZoneCounter As Integer,
                ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                ByRef soilCodes As SoilCodeDefaults.SoilCodeSet,
                ByRef ro As SummaryTableBuilder.DesignSection,
                ByRef AtoCritical As Double,
                ByRef DisturbConst As Double,
                ByRef RembSoil As Double,
                ByRef NominalLoadRotated As Boolean,
                ByRef IsRemoldedParameters As Boolean,
                ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                ByRef PileFEMResults As MOD_HelicalPileResults.HelicalPileResults,
                Optional ByVal ULU_Reduction_Factor As Double = 1.0) As Double

            Dim Ntipb As Double
            Dim Alpha As Double

            ' This writes the friction setting back onto the pile model as a side effect, before
            ' any tip work.
            ModelPileInfo.IncludeShaftFriction = analysisSettings.IncludeShaftFriction
            Ntipb = Exp(PI * Tan(Alpha))

            Dim PileAngle As Double
            Dim PileAnglePlan As Double
            Dim pileBase_X As Double
            Dim pileBase_Z As Double
            Dim pileBase_Y As Double
            ' CurrentTipLoad is the divisor that turns ultimate tip capacity (CAPGEOULT) into
            ' CAPGEO. It starts as AtoCritical unless the soil-code branch below replaces it.
            Dim CurrentTipLoad As Double = AtoCritical

            ' RembSoil is a ByRef output. It is cleared first and set from CAPGEO at the end.
            RembSoil = 0

            ' Degrees are converted to radians as angle·2π/360; for example, 90° gives π/2.
            PileAngle = ModelPileInfo.Angle * PI * 2 / 360                                  'Angle is in DEG!
            Dim absAngle As Double = Tan(ModelPileInfo.Angle * PI * 2 / 360)
            PileAnglePlan = ModelPileInfo.AnglePlan * PI * 2 / 360

            ' The tip lies the full pile length Lfix + Lfree back from the head, along the
            ' direction set by inclination and plan angle. For a 90° inclination the cosines are
            ' 0, so the tip sits directly below the head with Z lowered by the full length.
            pileBase_X = ModelPileInfo.X - (ModelPileInfo.Lfix + ModelPileInfo.Lfree) * Cos(PileAngle) * Cos(PileAnglePlan)
            pileBase_Z = ModelPileInfo.Z - (ModelPileInfo.Lfix + ModelPileInfo.Lfree) * Sin(PileAngle)
            pileBase_Y = ModelPileInfo.Y - (ModelPileInfo.Lfix + ModelPileInfo.Lfree) * Cos(PileAngle) * Sin(PileAnglePlan)
            PileFEMResults.MyTipPlate.X = pileBase_X
            PileFEMResults.MyTipPlate.Z = pileBase_Z
            PileFEMResults.MyTipPlate.Y = pileBase_Y

            ' A belled tip takes the larger of the bell circle area and the last segment's section
            ' area, scaled by GeneralInfo.x². Its diameter is the larger of
            ' BelledDiam·GeneralInfo.z and the section base diameter.
            If ModelPileInfo.UseBelledCaisson Then
                PileFEMResults.MyTipPlate.Ah = Max(PI * ModelPileInfo.BelledDiam ^ 2 / 4, CDbl(CountryLookup.NonHelicalSections(ModelPileInfo.Li(ModelPileInfo.Li.Count - 1).NonHelicalIndex).Area(ModelPileInfo.PileTipIsPlugged) * CountryLookup.GeneralInfo.x ^ 2))
                PileFEMResults.MyTipPlate.D = Max(ModelPileInfo.BelledDiam * CountryLookup.GeneralInfo.z, CDbl(CountryLookup.NonHelicalSections(ModelPileInfo.Li(ModelPileInfo.Li.Count - 1).NonHelicalIndex).BaseDiam))

            Else
                ' Without a bell, the area comes from the section of the last Li segment, with
                ' PileTipIsPlugged passed to Area. The diameter is that section's BaseDiam.
                If ModelPileInfo.PileInstallMethod = 3 And ModelPileInfo.PileTipIsPlugged = True Then
                    PileFEMResults.MyTipPlate.Ah = CountryLookup.NonHelicalSections(ModelPileInfo.Li(ModelPileInfo.Li.Count - 1).NonHelicalIndex).Area(ModelPileInfo.PileTipIsPlugged) * CountryLookup.GeneralInfo.x ^ 2
                Else
                    PileFEMResults.MyTipPlate.Ah = CountryLookup.NonHelicalSections(ModelPileInfo.Li(ModelPileInfo.Li.Count - 1).NonHelicalIndex).Area(ModelPileInfo.PileTipIsPlugged) * CountryLookup.GeneralInfo.x ^ 2
                End If
                PileFEMResults.MyTipPlate.D = CountryLookup.NonHelicalSections(ModelPileInfo.Li(ModelPileInfo.Li.Count - 1).NonHelicalIndex).BaseDiam

            End If

            ' The tip geometry is mirrored onto the model's own tip plate, created if missing, so
            ' the model and the results carry the same position, diameter and area.
            If ModelPileInfo.MyTipPlate Is Nothing Then ModelPileInfo.MyTipPlate = New MOD_Helical.HelicPlatePositioned
            ModelPileInfo.MyTipPlate.D = PileFEMResults.MyTipPlate.D
            ModelPileInfo.MyTipPlate.Ah = PileFEMResults.MyTipPlate.Ah
            ModelPileInfo.MyTipPlate.X = PileFEMResults.MyTipPlate.X
            ModelPileInfo.MyTipPlate.Z = PileFEMResults.MyTipPlate.Z
            ModelPileInfo.MyTipPlate.Y = PileFEMResults.MyTipPlate.Y

            ' Pitch is zeroed because the tip is treated as a flat bearing plate, not a helix.
            PileFEMResults.MyTipPlate.Pitch = 0

            Dim TipPressure As Double

            If analysisSettings.IncludeTipResistance = True Then

                ' Ultimate tip capacity for stage i3 comes from CalculatePlateCapGEO_ULT.
                ' TipPressure is passed ByRef, and the calculation steps are written to the
                ' plate's MyXML for that stage.
                PileFEMResults.MyTipPlate.CAPGEOULT(i3) = CalculatePlateCapGEO_ULT(PileFEMResults.MyTipPlate, i3, stageSettings, analysisOptions, boringData, soilLayers, soilCodes, ro, NominalLoadRotated, ModelPileInfo, TipPressure, PileFEMResults.MyTipPlate.MyXML(i3), "", analysisSettings, ModelPileInfo, False, 1, project)

                ' With soil-code set 6 active and risk-based method 0, the divisor becomes 1 /
                ' Return_TipResist for the tip soil type, so CAPGEO = ULT × that factor. For
                ' example, a factor of 0.5 gives a divisor of 2. A factor of 0 makes the divisor
                ' infinite, which gives a CAPGEO of 0.
                If soilCodes.IsActive6 And soilCodes.Cases(0).RiskBasedMethodForPileCapacity = 0 Then
                    Dim itempSoilCodePileType As Integer = ro.Return_SoilCodePileType(i3, ro, ModelPileInfo.PileInstallMethod)

                    CurrentTipLoad = 1.0 / soilCodes.Reinforcements(itempSoilCodePileType).Return_TipResist(PileFEMResults.MyTipPlate.MySL(i3).SoilType, itempSoilCodePileType)

                    PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleEqual(" Value for 'q min'" & GeometryHelpers.ConfigTextNine, "q min =", CStr(Round(CurrentTipLoad, 2)), PileFEMResults.MyTipPlate.MySL(i3).Name)

                End If

                ' This is a preliminary CAPGEO. It is recomputed at the end after all multipliers
                ' change CAPGEOULT.
                PileFEMResults.MyTipPlate.CAPGEO(i3) = PileFEMResults.MyTipPlate.CAPGEOULT(i3) / CurrentTipLoad

                PileFEMResults.MyTipPlate.MyXML(i3).Add_TwoParameterFractionExtended("#",
                                                                            "\eta_{min}",
                                                                            ", ",
                                                                            "Q_{tip}",
                                                                            "",
                                                                            GeometryHelpers.ConfigTextNine,
                                                                            "/",
                                                                            "",
                                                                            CStr(Math.Round(PileFEMResults.MyTipPlate.CAPGEO(i3), CountryLookup.Project3D.GeneralInfo.RoundingDigits)),
                                                                            CountryLookup.GeneralInfo.b,
                                                                            Math.Round(PileFEMResults.MyTipPlate.CAPGEOULT(i3), CountryLookup.Project3D.GeneralInfo.RoundingDigits),
                                                                            0.0,
                                                                            0.0,
                                                                            Math.Round(CurrentTipLoad, 2))
            Else
                ' With tip resistance off, both capacities are zero, and the later multipliers
                ' leave them at zero.
                PileFEMResults.MyTipPlate.CAPGEO(i3) = 0.0
                PileFEMResults.MyTipPlate.CAPGEOULT(i3) = 0.0
            End If

            ' A custom tip response takes priority over disturbance effects. Its single factor
            ' scales both compression and tension ultimate capacity, and it is applied and
            ' reported only when it differs from 1.
            If analysisSettings.ConsiderCustomTipResponse Then

                Dim Multiply As Double = 1.0
                Dim MultiplyExt As Double = 1.0

                Multiply = analysisSettings.mTipBaseResistance
                MultiplyExt = analysisSettings.mTipBaseResistance

                If Multiply <> 1.0 Then
                    PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleText("User Defined Factor of tip load")
                    PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleEqual("Factor - initial", "f =", CStr(Round(Multiply, 2)), "")

                    Dim PreviousStrength As Double = PileFEMResults.MyTipPlate.CAPGEOULT(i3)
                    PileFEMResults.MyTipPlate.CAPGEOULT(i3) *= Multiply
                    PileFEMResults.MyTipPlate.CAPGEOULT_TENS(i3) *= MultiplyExt
                    PileFEMResults.MyTipPlate.MyXML(i3).Add_TwoParameterMultiply("#", "Q_{tip}", CStr(Round(PreviousStrength, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), "", "Factor - initial", "f =", CStr(Round(PileFEMResults.MyTipPlate.CAPGEOULT(i3), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                End If

            ElseIf analysisSettings.ConsiderDisturbanceEffects Then
                ' Disturbance factors come from PileHandler, with separate compression and tension
                ' values. The step is skipped when no handler exists and is applied when either
                ' factor differs from 1.
                If CodeTables.PileHandler IsNot Nothing Then
                    Dim Multiply As Double = 1.0
                    Dim MultiplyExt As Double = 1.0

                    Multiply = CodeTables.PileHandler.Return_Installation_Distrurbance(0)
                    MultiplyExt = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(0)

                    If Multiply <> 1.0 Or MultiplyExt <> 1.0 Then
                        PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleText("Installation Disturbance")
                        PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleEqual("Factor - initial", "f =", CStr(Round(Multiply, 2)), "")

                        ' we have less bearing capacity due to disturbance
                        PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleEqual("Factor - initial", "f_{INST}", CStr(Round(Multiply, 2)), "")

                        Dim PreviousStrength As Double = PileFEMResults.MyTipPlate.CAPGEOULT(i3)
                        PileFEMResults.MyTipPlate.CAPGEOULT(i3) *= Multiply
                        PileFEMResults.MyTipPlate.CAPGEOULT_TENS(i3) *= MultiplyExt
                        PileFEMResults.MyTipPlate.MyXML(i3).Add_TwoParameterMultiply("#", "Q_{tip}", CStr(Round(PreviousStrength, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), "", "Factor - initial", "f =", CStr(Round(PileFEMResults.MyTipPlate.CAPGEOULT(i3), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                    End If
                End If
            End If


            ' The ULU reduction is applied last, on top of any custom or disturbance factor, so
            ' factors compound. For example, 0.8 × 0.9 gives 0.72 of the base ultimate capacity.
            If ULU_Reduction_Factor <> 1.0 Then
                PileFEMResults.MyTipPlate.MyXML(i3).Add_SimpleEqual("f_{ULU}" & GeometryHelpers.ConfigTextTwo, "q min =", CStr(Round(ULU_Reduction_Factor, 2)), "")

                PileFEMResults.MyTipPlate.MyXML(i3).Add_TwoParameterMultiply("#", " \eta", GeometryHelpers.ConfigTextTwo, "q min =", "#", " \eta", CStr(Round(PileFEMResults.MyTipPlate.CAPGEOULT(i3) * ULU_Reduction_Factor, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)

                PileFEMResults.MyTipPlate.CAPGEOULT(i3) *= ULU_Reduction_Factor
                PileFEMResults.MyTipPlate.CAPGEOULT_TENS(i3) *= ULU_Reduction_Factor
            End If

            ' CAPGEO is recomputed from the final CAPGEOULT with the same divisor. That value is
            ' both stored in RembSoil and returned.
            If analysisSettings.IncludeTipResistance = True Then PileFEMResults.MyTipPlate.CAPGEO(i3) = PileFEMResults.MyTipPlate.CAPGEOULT(i3) / CurrentTipLoad
            RembSoil = PileFEMResults.MyTipPlate.CAPGEO(i3)
            SetTipPlate_StrengthsNH = RembSoil

        End Function

#End Region


    End Class

End Module
