Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Converts the section and loads to base units and gets a concrete stress from
        ''' AREMA_2015_Shear_stress_vc and a steel force from ACI_Vs_COL. It then applies an upper
        ''' steel check, spacing limits, an optional spiral-ratio check and a minimum-area check.
        ''' Failures are reported through IsNotOK, Tension_Control and Msg, and the spacing limit
        ''' through MaxbarSpacing. The capacity is returned in the caller's units.
        ''' </summary>
        Function AREMA_2015_Vu_CIRCOL(ByRef Section As ConcreteSection,
                                 ByVal Pu As Double,
                                 ByVal Vu_LC As Double,
                                 ByRef SeisMode As Boolean,
                                 ByRef IsNotOK As Boolean,
                                 ByRef Msg As String,
                                 ByVal UnitChoice As Integer,
                                 ByRef MaxbarSpacing As Double,
                                 ByRef Tension_Control As Boolean,
                                 ByRef ColTieInfo As ConcreteCode,
                                 ByVal Vu_DL As Double,
                                 ByRef IsSeismic As Boolean,
                                 ByRef ColShearForce As FractionBuilder,
                                 ByRef ResultTable As ProjectInfoHelper.ProjectInfo2) As Double

            ' SpacingLimit is assigned only where the demand exceeds the concrete share. On the
            ' other paths it keeps Double's default of 0, and that 0 reaches MaxbarSpacing. UC is
            ' set and read only under the same UnitChoice test.
            Dim SpacingLimit As Double
            Dim UC As UnitConversions.UnitConversion
            Dim Vs_SeismicOK As Double

            ' bSeis is the spacing checked against SpacingLimit. It is also the last argument to
            ' SpiralVolumetricRatio.
            Dim bSeis As Double = Section.ShearSpacingVertical

            ' ModifyUnits below converts only SectionTemp, which is filled through Section.Copy.
            ' Reads from Section itself (ShearRebar, Height) stay in the caller's units.
            Dim SectionTemp As New ConcreteSection(BinaryResources.GetInt(1))
            Section.Copy(SectionTemp)

            Dim av As Double = Section.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)

            Dim Ag As Double = SectionTemp.Area

            ' Each quantity is converted by its own UC factor: shears by PoissonRatio, Pu by
            ' Moment, spacing by Dx, and the two areas by CrossSectionArea. The return value and
            ' spacing are divided by PoissonRatio and Dx at the end.
            If UnitChoice >= BinaryResources.GetInt(3) Then
                UC = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UnitChoice - BinaryResources.GetInt(0)),
                                                            UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                SectionTemp.ModifyUnits(UC, BinaryResources.GetInt(1) <> 0)
                Vu_LC *= UC.PoissonRatio
                Vu_DL *= UC.PoissonRatio
                Pu *= UC.Moment
                bSeis *= UC.Dx
                av *= UC.CrossSectionArea
                Ag *= UC.CrossSectionArea
            End If

            ' Ag is capped by GetDouble(10)·Height^DepthDivisor/GetDouble(IndexFifteen), the same
            ' form SMax uses with EffDepth, but read from the unconverted Section's height.
            Ag = Min(Ag, BinaryResources.GetDouble(10) * Section.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen))

            ' Both phi factors come from ColTieInfo.AllowShear, so the concrete and steel
            ' contributions are reduced by the same factor.
            Dim PhiVc, PhiVs As Double
            PhiVc = ColTieInfo.AllowShear
            PhiVs = ColTieInfo.AllowShear

            Dim Fyh As Double
            Fyh = SectionTemp.SteelYieldStrength

            ColShearForce.Add_TwoParameterMultiply(TextDecoder.Decode("", 59166), TextDecoder.Decode("", 62557),
                                                   TextDecoder.Decode("", 60769), "", Section.ShearRebar.Name, "",
                                                   Round(av, BinaryResources.GetInt(IndexFifteen)),
                                                   TextDecoder.Decode("", 62852))
            ColShearForce.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62888),
                                          Round(PhiVc, BinaryResources.GetInt(2)), "")

            Dim EffDepth As Double
            ' Effective depth is the section height less DepthDivisor times the centre coordinate
            ' of RStop(GetInt(1)). The Math.Max below floors it at GetDouble(155)·Height when the
            ' bars sit far enough in to go below that.
            EffDepth = SectionTemp.Height - BinaryResources.GetDouble(DepthDivisor) * SectionTemp.RStop(BinaryResources.GetInt(1)).CentreCoord
            ColShearForce.Add_TwoParameterSubtract(TextDecoder.Decode("", 60791), TextDecoder.Decode("", 62888),
                                                   TextDecoder.Decode("", 61065), "", TextDecoder.Decode("", 60615), "",
                                                   Round(EffDepth, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61799))
            EffDepth = Max(EffDepth, BinaryResources.GetDouble(155) * SectionTemp.Height)
            ColShearForce.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60791), TextDecoder.Decode("", 62888),
                                                   TextDecoder.Decode("", 62603), "", TextDecoder.Decode("", 59083), "",
                                                   Round(EffDepth, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59363))

            Dim Vv As Double = SectionTemp.Return_ACI_pw(EffDepth)

            Dim SMax As Double = BinaryResources.GetDouble(10) * EffDepth ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)
            ColShearForce.Add_SimpleEqual(TextDecoder.Decode("", 62778), TextDecoder.Decode("", 57502),
                                          Round(SMax, BinaryResources.GetInt(3)), TextDecoder.Decode("", 62852))

            ' IsNoOutput is a freshly reset record passed to the helpers instead of ResultTable.
            ' The helpers' own unit-conversion tests therefore read its reset UnitSystem, not the
            ' caller's project.
            Dim IsNoOutput As ProjectInfoHelper.ProjectInfo2
            Dim Index As Integer = BinaryResources.GetInt(0)
            ProjectInfoHelper.ResetProjectInfo(IsNoOutput, Index)

            Dim Vc, Vn As Double
            ' By position, the helper receives Hc=ConcreteStrength, bw=av, h=GetDouble(8),
            ' Ec=Vu_DL, tTensionZone=Ag, Av0=Vv, fw=EffDepth, Nu=Pu and fPc=Vu_LC. The helper
            ' scales fPc in place, so Vu_LC holds that scaled value in the comparisons and
            ' messages below.
            Vc = AREMA_2015_Shear_stress_vc(SectionTemp.ConcreteStrength, ColShearForce, av, BinaryResources.GetDouble(8), Vu_DL,
                                            Ag, Vv, EffDepth, IsNoOutput, Pu, Vu_LC)
            ' Multiplying the stress by the capped Ag turns it into a force on the same basis as
            ' Vs and Vu_LC.
            Vn = PhiVc * Vc * Ag
            ColShearForce.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 63628),
                                                   Round(PhiVc, BinaryResources.GetInt(2)), "",
                                                   Round(Vc, BinaryResources.GetInt(2)), "",
                                                   Round(Vn, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58935))

            Dim Vs As Double = PhiVs * ACI_Vs_COL(bSeis, av, Fyh, EffDepth, SeisMode, ColShearForce)
            ColShearForce.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 57519),
                                                   Round(PhiVs, BinaryResources.GetInt(2)), "",
                                                   TextDecoder.Decode("", 59248), TextDecoder.Decode("", 57519),
                                                   Round(Vs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63638))

            Dim Vs_max As Double
            Vs_max = BinaryResources.GetDouble(IndexFifteen) * Sqrt(SectionTemp.ConcreteStrength * BinaryResources.GetDouble(86)) * SMax / BinaryResources.GetDouble(86)
            ACI_318_Shear_stress_MaxSteelForce(SectionTemp.ConcreteStrength, SMax, ColShearForce, IsNoOutput)

            Dim Vs_SeismicX As Double

            ' If steel exceeds DepthDivisor times Vs_max, the section fails at once. Vs_SeismicOK
            ' and SpacingLimit are never assigned on this path, so the method returns 0 and
            ' MaxbarSpacing becomes 0.
            If Vs > BinaryResources.GetDouble(DepthDivisor) * Vs_max Then
                IsNotOK = BinaryResources.GetInt(1) <> 0
                ColShearForce.Add_SimpleEqual(TextDecoder.Decode("", 57724) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248),
                                              TextDecoder.Decode("", 57519), Round(Vs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58760))
                ColShearForce.Add_SimpleText(TextDecoder.Decode("", 59350))
                Msg &= TextDecoder.Decode("", 59704)
            Else
                ' Provisional capacity. Every later path overwrites it except the one where av is
                ' below AvMin, which returns Vs + Vn unreduced.
                Vs_SeismicOK = Vs + Vn

                ' Spacing and area checks run only when the demand magnitude exceeds
                ' Vn/DepthDivisor. Otherwise the Else branch accepts the section with capacity Vs
                ' + Vn/DepthDivisor.
                If Abs(Vu_LC) > Vn / BinaryResources.GetDouble(DepthDivisor) Then
                    ColShearForce.Add_SimpleText(TextDecoder.Decode("", 63637) & Round(Vu_LC, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63739))

                    ' Required steel is the demand beyond the concrete share. The Math.Max below
                    ' floors it at GetDouble(69)·SMax, so a demand just above the threshold still
                    ' asks for that minimum.
                    Vs_SeismicX = Abs(Vu_LC) - Vn / BinaryResources.GetDouble(DepthDivisor)
                    ColShearForce.Add_TwoParameterSubtract(TextDecoder.Decode("", 59381), TextDecoder.Decode("", 59017),
                                                           TextDecoder.Decode("", 59248), TextDecoder.Decode("", 63069),
                                                           TextDecoder.Decode("", 58235) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248),
                                                           TextDecoder.Decode("", 63628), Round(Vs_SeismicX, BinaryResources.GetInt(2)),
                                                           TextDecoder.Decode("", 63638))
                    Vs_SeismicX = Max(Vs_SeismicX, BinaryResources.GetDouble(69) * SMax)
                    ColShearForce.Add_TwoParameterMaxComma(TextDecoder.Decode("", 59248), TextDecoder.Decode("", 62991),
                                                           TextDecoder.Decode("", 59248), TextDecoder.Decode("", 59017),
                                                           TextDecoder.Decode("", 60653), TextDecoder.Decode("", 63628),
                                                           Round(Vs_SeismicX, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63638))

                    ' The two spacing rules are chosen by required steel. Below Vs_max the limit
                    ' is min(EffDepth/DepthDivisor, GetDouble(306)); otherwise it is
                    ' min(EffDepth/GetDouble(IndexFifteen), GetDouble(95)). Both rules then run
                    ' the same seismic and spacing checks.
                    If Vs_SeismicX < Vs_max Then
                        SpacingLimit = Min(EffDepth / BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(306))
                        ColShearForce.Add_TwoParameterMinComma(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 57594),
                                                               TextDecoder.Decode("", 61834), "", TextDecoder.Decode("", 61176), "",
                                                               Round(SpacingLimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61698))

                        If SeisMode Then
                            ' Seismic mode recomputes EffDepth without the floor applied earlier.
                            ' This unfloored value is the one AREMA_AvMin receives later. bSeis
                            ' goes into SpiralVolumetricRatio's last parameter.
                            EffDepth = SectionTemp.Height - BinaryResources.GetDouble(DepthDivisor) * SectionTemp.RStop(BinaryResources.GetInt(1)).CentreCoord
                            Dim SpiralDCencore As Double = EffDepth - Sqrt(av / BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(IndexFifteen) / BinaryResources.GetDouble(10)
                            Dim Ap As Double = av * BinaryResources.GetDouble(IndexSeventeen)
                            Dim s As Double = SpiralVolumetricRatio(SpiralDCencore, EffDepth, Ap, bSeis)

                            ' The spiral-ratio check and the GetDouble(43) spacing cap apply only
                            ' when ColTieInfo.Index equals GetInt(73).
                            If ColTieInfo.Index = BinaryResources.GetInt(73) Then
                                SpacingLimit = Min(SpacingLimit, BinaryResources.GetDouble(43))
                                ColShearForce.Add_TwoParameterMinComma(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 57594),
                                                                       TextDecoder.Decode("", 57538), TextDecoder.Decode("", 57594),
                                                                       TextDecoder.Decode("", 58353), "",
                                                                       Round(SpacingLimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61698))
                                ' By position, RhoMin is computed from d0=Ag, dc=SMax,
                                ' rho=ConcreteStrength and fy=SteelYieldStrength.
                                Dim RhoMin As Double = AREMA_MinSpiralVolumeRatioUSunits(Ag, SMax, SectionTemp.ConcreteStrength, SectionTemp.SteelYieldStrength)
                                ColShearForce.Add_SimpleEqual(TextDecoder.Decode("", 58709), TextDecoder.Decode("", 60564),
                                                              Round(RhoMin, BinaryResources.GetInt(IndexSixteen)), TextDecoder.Decode("", 62744))
                                ' A spiral ratio below the minimum fails with zero capacity. The
                                ' jump skips the spacing and area checks, but SpacingLimit is
                                ' already set, so MaxbarSpacing still receives it.
                                If s < RhoMin Then
                                    IsNotOK = BinaryResources.GetInt(1) <> 0
                                    ColShearForce.Add_SimpleText(TextDecoder.Decode("", 61235))
                                    Vs_SeismicOK = BinaryResources.GetDouble(8)
                                    GoTo 1
                                End If
                            End If
                        End If

                        ' A spacing within the limit jumps straight to the minimum-area check. A
                        ' larger spacing fails with Tension_Control set and the reduced capacity
                        ' Vs + Vn/DepthDivisor, and this branch appends to Msg.
                        If Not bSeis > SpacingLimit Then GoTo 2

                        IsNotOK = BinaryResources.GetInt(1) <> 0
                        Tension_Control = BinaryResources.GetInt(1) <> 0
                        Vs_SeismicOK = Vs + Vn / BinaryResources.GetDouble(DepthDivisor)
                        Msg &= TextDecoder.Decode("", 59181)
                        ColShearForce.Add_SimpleText(TextDecoder.Decode("", 63045))
                        ColShearForce.Add_SimpleText(TextDecoder.Decode("", 59350))
                        GoTo 1
                    End If

                    SpacingLimit = Min(EffDepth / BinaryResources.GetDouble(IndexFifteen), BinaryResources.GetDouble(95))
                    ColShearForce.Add_TwoParameterMinComma(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 57594),
                                                           TextDecoder.Decode("", 62441), "", TextDecoder.Decode("", 58251), "",
                                                           Round(SpacingLimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61698))

                    If SeisMode Then
                        EffDepth = SectionTemp.Height - BinaryResources.GetDouble(DepthDivisor) * SectionTemp.RStop(BinaryResources.GetInt(1)).CentreCoord
                        Dim SpiralDCencore As Double = EffDepth - Sqrt(av / BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(IndexFifteen) / BinaryResources.GetDouble(10)
                        Dim Ap As Double = av * BinaryResources.GetDouble(IndexSeventeen)
                        Dim s As Double = SpiralVolumetricRatio(SpiralDCencore, EffDepth, Ap, bSeis)

                        If ColTieInfo.Index = BinaryResources.GetInt(73) Then
                            SpacingLimit = Min(SpacingLimit, BinaryResources.GetDouble(43))
                            ColShearForce.Add_TwoParameterMinComma(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 57594),
                                                                   TextDecoder.Decode("", 57538), TextDecoder.Decode("", 57594),
                                                                   TextDecoder.Decode("", 58353), "",
                                                                   Round(SpacingLimit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61698))
                            Dim RhoMin As Double = AREMA_MinSpiralVolumeRatioUSunits(Ag, SMax, SectionTemp.ConcreteStrength, SectionTemp.SteelYieldStrength)
                            ColShearForce.Add_SimpleEqual(TextDecoder.Decode("", 58709), TextDecoder.Decode("", 60564),
                                                          Round(RhoMin, BinaryResources.GetInt(IndexSixteen)), TextDecoder.Decode("", 62744))
                            If s < RhoMin Then
                                IsNotOK = BinaryResources.GetInt(1) <> 0
                                ColShearForce.Add_SimpleText(TextDecoder.Decode("", 61235))
                                Vs_SeismicOK = BinaryResources.GetDouble(8)
                                GoTo 1
                            End If
                        End If
                    End If

                    ' Same spacing failure as in the lower-demand branch, except that Msg is
                    ' assigned here, replacing any earlier text instead of appending.
                    If bSeis > SpacingLimit Then
                        IsNotOK = BinaryResources.GetInt(1) <> 0
                        Tension_Control = BinaryResources.GetInt(1) <> 0
                        Vs_SeismicOK = Vs + Vn / BinaryResources.GetDouble(DepthDivisor)
                        Msg = TextDecoder.Decode("", 58431)
                        ColShearForce.Add_SimpleText(TextDecoder.Decode("", 57810))
                        ColShearForce.Add_SimpleText(TextDecoder.Decode("", 59350))
                        GoTo 1
                    End If

2:
                    ' By position, AREMA_AvMin receives d=ConcreteStrength, rho=SMax, Aw=bSeis,
                    ' s=SteelYieldStrength, and EffDepth for both Vc and Av. memberType receives
                    ' SeisMode, which Visual Basic converts to -1 for True and 0 for False.
                    Dim AvMin As Double
                    AvMin = AREMA_AvMin(SectionTemp.ConcreteStrength, ColShearForce, SMax, ColTieInfo, bSeis,
                                        SectionTemp.SteelYieldStrength, EffDepth, EffDepth, IsNoOutput, SeisMode)

                    ' Falling short of AvMin sets IsNotOK and replaces Msg, but Vs_SeismicOK keeps
                    ' the provisional Vs + Vn.
                    If av < AvMin Then
                        IsNotOK = BinaryResources.GetInt(1) <> 0
                        ColShearForce.Add_SimpleText(TextDecoder.Decode("", 63699))
                        Msg = TextDecoder.Decode("", 59229)
                        IsNotOK = BinaryResources.GetInt(1) <> 0
                    Else
                        IsNotOK = BinaryResources.GetInt(0) <> 0
                        Vs_SeismicOK = Vs + Vn / BinaryResources.GetDouble(DepthDivisor)
                        ColShearForce.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 62335),
                                                          GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 57519),
                                                          TextDecoder.Decode("", 58235) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248),
                                                          TextDecoder.Decode("", 63628), Round(Vs_SeismicOK, BinaryResources.GetInt(2)),
                                                          TextDecoder.Decode("", 63638))
                    End If
                Else
                    ColShearForce.Add_SimpleText(TextDecoder.Decode("", 63637) & Round(Vu_LC, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58664))
                    Vs_SeismicOK = Vs + Vn / BinaryResources.GetDouble(DepthDivisor)
                    IsNotOK = BinaryResources.GetInt(0) <> 0
                    ColShearForce.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 62335),
                                                      TextDecoder.Decode("", 59248), TextDecoder.Decode("", 57519),
                                                      TextDecoder.Decode("", 62539), TextDecoder.Decode("", 63628),
                                                      Round(Vs_SeismicOK, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63638))
                End If
            End If

1:
            ' MaxbarSpacing takes SpacingLimit in base units, or 0 on the paths that never set it.
            MaxbarSpacing = SpacingLimit

            ' Back-conversion divides by the same UC factors used on entry. The report line that
            ' follows shows SpacingLimit before this conversion.
            If UnitChoice >= BinaryResources.GetInt(3) Then
                Vs_SeismicOK *= BinaryResources.GetDouble(9) / UC.PoissonRatio
                MaxbarSpacing = MaxbarSpacing * (BinaryResources.GetDouble(9) / UC.Dx)
                ColShearForce.Add_SimpleEqual(TextDecoder.Decode("", 63272), TextDecoder.Decode("", 57594),
                                              Round(SpacingLimit, ResultTable.Alignment), ResultTable.Finish)
                ColShearForce.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59248), TextDecoder.Decode("", 62335),
                                              Round(Vs_SeismicOK, BinaryResources.GetInt(2)), ResultTable.Material)
            End If

            Return Vs_SeismicOK
        End Function
    End Class

End Module
