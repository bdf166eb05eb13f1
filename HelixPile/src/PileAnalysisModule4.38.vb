Imports System.Math

Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

#Region "Classes: Stress check NH piles"
        Public Sub CalculateStructuralCapacityWithCodesStressPointNH(ByRef StageIndex As Integer, ByRef Pile As MOD_Helical.Helical_Pile, ByRef Design As SummaryTableBuilder.DesignSection, ByRef PileData As MOD_Helical.Helical_Anchor(), ByRef myXML As FormulaFormatting.FractionBuilder, ByRef PointResults As MOD_HelicalPileResults.StressPoint, ByRef StressPointIndex As Integer, ByVal CheckForBoundaryStresses As Boolean, ByRef Analysis As MOD_HelicalPileResults.HelicalPileResults, ByRef LoadComb As Loads.LoadGroup, ByRef GetCapOnly As Boolean, ByRef AXresult As Double(), ByRef MomentResult As Double(), ByRef Model As CountryLookup.ProjectModel)

            ' The stress point's distance from the pile start is found once and used twice: to
            ' pick the pile segment that contains it, and to place the point within a tapered
            ' segment.
            Dim StressPointLocation As Double = StressPointDistanceFromStart(StressPointIndex, Analysis.StressPoints(StageIndex))
            Dim SectionIndex As Integer
            Dim SectionIndexWithinPile As Integer = 0
            ' Segments are scanned in order and the first one whose isWithIn accepts the location
            ' wins. If none accepts it, SectionIndex and SectionIndexWithinPile both stay 0, so
            ' the first segment is used.
            For I = 1 To Pile.Li.Count
                If Pile.Li(I - 1).isWithIn(StressPointLocation) Then
                    SectionIndex = I - 1
                    SectionIndexWithinPile = Pile.Li(SectionIndex).NonHelicalIndex
                    Exit For
                End If
            Next
            If PointResults.Z(StressPointIndex) < 2746 Then
                StressPointIndex = StressPointIndex
            End If

            ' The sign of the primary axial load picks the route. A non-negative value is reported
            ' as is and PassLoadToBeamLoad copies AxialPrimary. A negative value is reported as a
            ' magnitude and AxialSecondary is copied instead. For example, -120 prints as 120 and
            ' selects the secondary axial force.
            Dim LoadQDL As Double = LoadComb.AxialPrimary(StageIndex)
            ' BeamLoadComb receives only AxialForce and MomentX from PassLoadToBeamLoad. Both
            ' branches then overwrite MomentX with the point's bottom moment, so the load group's
            ' moment never reaches the checks.
            Dim BeamLoadComb As BeamLoadFunctions.BeamLoad
            If LoadComb.AxialPrimary(StageIndex) >= 0 Then

                myXML.Add_SimpleText("Load Combination #" & StageIndex)
                myXML.Add_SimpleEqual("PYpile (Q,D,L)", "", Round(LoadQDL, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.Coating)
                PassLoadToBeamLoad(LoadComb, BeamLoadComb, StageIndex, False)

                BeamLoadComb.MomentX = PointResults.PYpileRES(StressPointIndex).MBOT_XX
            Else

                myXML.Add_SimpleText("Load Combination #" & StageIndex)
                myXML.Add_SimpleEqual("PYpile (Q,D,L)", "", Round(-LoadQDL, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.Coating)
                PassLoadToBeamLoad(LoadComb, BeamLoadComb, StageIndex, True)

                BeamLoadComb.MomentX = PointResults.PYpileRES(StressPointIndex).MBOT_XX
            End If
            ' The bending moments and shears come from the bottom values already stored for this
            ' point. If ResetLatStressPointResults ran without a later lateral analysis, all of
            ' these are zero.
            BeamLoadComb.MomentY = PointResults.PYpileRES(StressPointIndex).MBOT_YY
            BeamLoadComb.ShearX = PointResults.PYpileRES(StressPointIndex).VBOT_XX
            BeamLoadComb.ShearY = PointResults.PYpileRES(StressPointIndex).VBOT_YY

            ' With boundary checking on, the point's own axial force replaces the load-group axial
            ' force, both in LoadQDL and in the beam load that the section checks receive.
            If CheckForBoundaryStresses Then
                LoadQDL = PointResults.PYpileRES(StressPointIndex).Paxial
                BeamLoadComb.AxialForce = LoadQDL
            End If

            Dim Param As SteelBeamXml.BeamCheckData

            ' Steel route: the section lookup returns 3. It ends with Exit Sub, so the timber and
            ' concrete code below runs only for other results.
            If CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get) = 3 Then
                Dim BeamSection As SteelBeamXml.SteelBeamSection
                If Pile.Li(SectionIndex).IsTampered Then
                    ' TaperPosition counts increments from the segment's lower bound. For example,
                    ' lower bound 2, increment 0.5 and location 3 give 2. The lookup also receives
                    ' the previous section to build the tapered shape.
                    Dim TaperPosition As Double = (StressPointLocation - Pile.Li(SectionIndex).LowerBound) / Pile.Li(SectionIndex).Increment
                    BeamSection = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, TaperPosition, Pile.Li(SectionIndex).PreviousSection, False)
                Else
                    BeamSection = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get)
                End If

                ' The factor stays 1 unless the steel code is enabled and the stage uses the wall
                ' factor. When it applies, every load is multiplied by it before the check, and
                ' every capacity is divided by it afterwards.
                Dim FOS_STR_FoundationWall As Double = 1
                ' VB's And evaluates both operands here. The empty Then branch means the factor
                ' applies only when both conditions hold.
                If Not (SteelCodes.CodeRecords(Design.SteelCodeIndex).IsEnabled And Design.Stages(StageIndex).UseWallFS) Then
                Else
                    FOS_STR_FoundationWall = Design.Stages(StageIndex).FS_STR_Wall
                    MultiplyBeamLoadsByFactor(BeamLoadComb, FOS_STR_FoundationWall)
                    myXML.Add_SimpleEqual("Applied FS to Pile", "", Round(FOS_STR_FoundationWall, 3), " * F/S already considered in JPG equations")
                End If

                PassBeamCheckOptions(Param, StageIndex, Design, Analysis)

                Dim mySTXML As New FormulaFormatting.FractionBuilder

                '********* INTERCEPTION STRESS CHECK ************
                If BeamSection.Rotation <> 0 Then
                    Dim origMX As Double = BeamLoadComb.MomentX
                    BeamLoadComb.MomentX = origMX * Cos(BeamSection.Rotation * PI / 180)
                    BeamLoadComb.MomentY = origMX * Sin(BeamSection.Rotation * PI / 180)
                End If

                Dim UnitText As String
                Dim calc As New SteelDesignChecks.BeamChecker
                ' Analyze_SteelBeamComb fills Param and writes to the report. Mall_SteelBeam
                ' returns the X moment capacity directly. Every other capacity below is read from
                ' fields that these two calls leave in Param.
                calc.Analyze_SteelBeamComb(BeamSection, BeamLoadComb, Param, UnitText, SteelCodes.CodeRecords(Design.SteelCodeIndex), Design.ProjectInfo.UnitSystem, 0, False, myXML, Design.ProjectInfo)
                PointResults.PYpileRES(StressPointIndex).McapXX = calc.Mall_SteelBeam(BeamSection, SteelCodes.CodeRecords(Design.SteelCodeIndex), Param, BeamLoadComb.AxialForce, Design.ProjectInfo.UnitSystem, BeamLoadComb.MomentX, BeamLoadComb.MomentY, False, 0, myXML, BeamLoadComb.ShearX, Design.ProjectInfo, BeamLoadComb.ShearY)
                PointResults.PYpileRES(StressPointIndex).McapYY = Param.TorsionalDemand
                PointResults.PYpileRES(StressPointIndex).VcapXX = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapYY = Param.Deflection

                ' Top and bottom shear capacities take the same values, so this route keeps no
                ' separate end values.
                PointResults.PYpileRES(StressPointIndex).VcapTOP = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapBOT = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapTOPYY = Param.Deflection
                PointResults.PYpileRES(StressPointIndex).VcapBOTYY = Param.Deflection

                ' For a rotated section, each axis capacity becomes |a·cos| + |b·sin| of the two
                ' Param values. At 90° the X and Y moment capacities effectively swap, and so do
                ' the shear capacities.
                If Not BeamSection.Rotation = 0 Then
                    PointResults.PYpileRES(StressPointIndex).McapXX = Abs(Abs(Param.SlendernessRatio * Cos(BeamSection.Rotation * PI / 180)) + Abs(Param.TorsionalDemand * Sin(BeamSection.Rotation * PI / 180)))
                    PointResults.PYpileRES(StressPointIndex).VcapBOT = Abs(Abs(Param.Utilization * Cos(BeamSection.Rotation * PI / 180)) + Abs(Param.Deflection * Sin(BeamSection.Rotation * PI / 180)))
                    PointResults.PYpileRES(StressPointIndex).VcapTOP = PointResults.PYpileRES(StressPointIndex).VcapBOT
                    PointResults.PYpileRES(StressPointIndex).McapYY = Abs(Abs(Param.SlendernessRatio * Sin(BeamSection.Rotation * PI / 180)) + Abs(Param.TorsionalDemand * Cos(BeamSection.Rotation * PI / 180)))
                    PointResults.PYpileRES(StressPointIndex).VcapBOTYY = Abs(Abs(Param.Utilization * Sin(BeamSection.Rotation * PI / 180)) + Abs(Param.Deflection * Cos(BeamSection.Rotation * PI / 180)))
                    PointResults.PYpileRES(StressPointIndex).VcapTOPYY = PointResults.PYpileRES(StressPointIndex).VcapBOTYY
                End If

                PointResults.PYpileRES(StressPointIndex).Pcap = Param.Pa
                ' Dividing by the factor reports capacities on the unfactored load scale. For
                ' example, a factor of 1.5 turns Pcap 300 into 200.
                If Not FOS_STR_FoundationWall = 1 Then
                    PointResults.PYpileRES(StressPointIndex).McapXX *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).McapYY *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).Pcap *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapXX *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapYY *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapBOT *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapTOP *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapBOTYY *= 1 / FOS_STR_FoundationWall
                    PointResults.PYpileRES(StressPointIndex).VcapTOPYY *= 1 / FOS_STR_FoundationWall
                End If

                ' The shear ratio is |ShearX| / VcapXX. It is then raised to the Y ratio if that
                ' is larger. A zero capacity stores 99888 instead of dividing by zero. A zero
                ' VcapYY also overwrites a finite X ratio.
                If PointResults.PYpileRES(StressPointIndex).VcapXX <> 0 Then
                    PointResults.PYpileRES(StressPointIndex).StressCheckV = Abs(BeamLoadComb.ShearX) / PointResults.PYpileRES(StressPointIndex).VcapXX
                Else
                    PointResults.PYpileRES(StressPointIndex).StressCheckV = 99888
                End If
                If PointResults.PYpileRES(StressPointIndex).VcapYY <> 0 Then
                    PointResults.PYpileRES(StressPointIndex).StressCheckV = Max(PointResults.PYpileRES(StressPointIndex).StressCheckV, Abs(BeamLoadComb.ShearY) / PointResults.PYpileRES(StressPointIndex).VcapYY)
                Else
                    PointResults.PYpileRES(StressPointIndex).StressCheckV = 99888
                End If

                PointResults.PYpileRES(StressPointIndex).StressCheck = Param.StressCheck
                If Param.StressCheck > 1 Then
                    Param.StressCheck = Param.StressCheck
                End If
                ' The stage value only ever rises, taking the largest ratio over all stress points
                ' checked. Whatever it held before the first point acts as a floor.
                Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), Param.StressCheck)
                Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), Param.StressCheckV)
                Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), PointResults.PYpileRES(StressPointIndex).StressCheckV)
                Exit Sub
            End If

            ' Timber route: the section lookup returns 4. It also exits early, so the concrete
            ' code runs only when neither 3 nor 4 was returned.
            If CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get) = 4 Then
                Dim FOS_STR_Timber As Double = 1
                ' The wall factor applies here when the timber code's IsService is 0 and the stage
                ' uses the wall factor. Loads are scaled and capacities are later divided, as in
                ' the steel route.
                If TimberDesignModule.TimberDesignCodes(Design.ConcCodeUlt).IsService = 0 And Design.Stages(StageIndex).UseWallFS Then
                    FOS_STR_Timber = Design.Stages(StageIndex).FS_STR_Wall
                    MultiplyBeamLoadsByFactor(BeamLoadComb, FOS_STR_Timber)
                    myXML.Add_SimpleEqual("Applied FS to Pile", "", Round(FOS_STR_Timber, 3), " * F/S already considered in JPG equations")
                End If

                ' Both section values are narrowed to Single. The tip lookup additionally receives
                ' whether the pile tip is plugged. A tapered segment uses the same position
                ' formula as the steel route.
                Dim SectionProperty As Single
                Dim TipProperty As Single
                If Pile.Li(SectionIndex).IsTampered Then
                    Dim TaperPosition As Double = (StressPointLocation - Pile.Li(SectionIndex).LowerBound) / Pile.Li(SectionIndex).Increment
                    SectionProperty = CSng(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, TaperPosition, Pile.Li(SectionIndex).PreviousSection, False))
                    TipProperty = CSng(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, Pile.PileTipIsPlugged(), TaperPosition, Pile.Li(SectionIndex).PreviousSection, False))
                Else
                    SectionProperty = CSng(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get))
                    TipProperty = CSng(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, Pile.PileTipIsPlugged()))
                End If

                PassBeamCheckOptions(Param, StageIndex, Design, Analysis)
                Dim MaterialIndex As Integer = CInt(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get))
                ' The stage's duration factor is converted to Single and passed to Analyze in two
                ' argument positions.
                Dim DurationFactor As Single = CSng(Analysis.DurationFactors(StageIndex))
                Dim TimberCalc As New TimberDesignModule.DesignCalculator
                ' The timber report goes to this point's own MyXML entry, not to myXML. The
                ' results come back through Param.
                TimberCalc.Analyze(PointResults.MyXML(StressPointIndex), SectionProperty, TipProperty, DurationFactor, BeamLoadComb, Param, Design.ProjectInfo, Model.StructuralMaterials(MaterialIndex), TimberDesignModule.TimberDesignCodes(Design.ConcCodeUlt), SectionProperty, 0, DurationFactor, True, False, False, 0, 0)

                ' Moment capacities are stored as magnitudes, and the four shear capacities
                ' written here all take Utilization. The YY top and bottom shear fields are not
                ' written in this route and keep earlier values.
                PointResults.PYpileRES(StressPointIndex).McapXX = Abs(Param.SlendernessRatio)
                PointResults.PYpileRES(StressPointIndex).McapYY = Abs(Param.TorsionalDemand)
                PointResults.PYpileRES(StressPointIndex).Pcap = Param.Pa
                PointResults.PYpileRES(StressPointIndex).VcapXX = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapYY = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapTOP = Param.Utilization
                PointResults.PYpileRES(StressPointIndex).VcapBOT = Param.Utilization
                If Not FOS_STR_Timber = 1 Then
                    PointResults.PYpileRES(StressPointIndex).McapXX *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).McapYY *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).Pcap *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).VcapXX *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).VcapYY *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).VcapBOT *= 1 / FOS_STR_Timber
                    PointResults.PYpileRES(StressPointIndex).VcapTOP *= 1 / FOS_STR_Timber
                End If

                ' Only the flexural ratio feeds the stage maximum here. StressCheckV is not
                ' recomputed in this route.
                PointResults.PYpileRES(StressPointIndex).StressCheck = Param.StressCheck
                Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), Param.StressCheck)
                Exit Sub
            End If

            ' Concrete route, used for every other lookup result. The factor depends only on
            ' UseWallFS. Loads are not scaled; instead the factor is passed to the section checks
            ' and divides the shear capacity.
            Dim FOS_STR_Concrete As Double = 1
            If Design.Stages(StageIndex).UseWallFS Then
                FOS_STR_Concrete = Design.Stages(StageIndex).FS_STR_Wall
                myXML.Add_SimpleEqual("", "", Round(FOS_STR_Concrete, 3), "")
            End If

            ' Single-element arrays are used because the section check takes and returns arrays of
            ' loads.
            Dim ChecksX(0) As SlabDesign.ConcreteCheckResults
            Dim ChecksY(0) As SlabDesign.ConcreteCheckResults
            Dim LoadsX(0) As BeamLoadFunctions.BeamLoad
            Dim LoadsY(0) As BeamLoadFunctions.BeamLoad
            LoadsX(0) = BeamLoadComb
            ' Each axis takes the larger magnitude of top and bottom shear. For example, VTOP_XX
            ' -40 and VBOT_XX 25 give 40.
            LoadsX(0).ShearX = Max(Abs(PointResults.PYpileRES(StressPointIndex).VTOP_XX), Abs(PointResults.PYpileRES(StressPointIndex).VBOT_XX))
            LoadsX(0).ShearY = Max(Abs(PointResults.PYpileRES(StressPointIndex).VTOP_YY), Abs(PointResults.PYpileRES(StressPointIndex).VBOT_YY))
            ' Rounding to MomentDigits turns tiny moments into exact zeros. The final combination
            ' step tests for those zeros.
            LoadsX(0).MomentX = Round(LoadsX(0).MomentX, CountryLookup.Project3D.GeneralInfo.MomentDigits)
            ChecksX = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, LoadsX, FOS_STR_Concrete)

            ' The Y check reuses the X loads with moments and shears swapped. This lets the
            ' section's own X-direction check evaluate the other bending direction.
            LoadsY(0) = LoadsX(0)
            GeometryHelpers.SwapValues(LoadsY(0).MomentX, LoadsY(0).MomentY)
            GeometryHelpers.SwapValues(LoadsY(0).ShearX, LoadsY(0).ShearY)
            LoadsY(0).MomentX = Round(LoadsY(0).MomentX, CountryLookup.Project3D.GeneralInfo.MomentDigits)
            LoadsY(0).MomentY = Round(LoadsY(0).MomentY, CountryLookup.Project3D.GeneralInfo.MomentDigits)
            ' A zero shear in the swapped load is replaced by 0.001 before the Y check runs.
            If LoadsY(0).ShearX = 0 Then
                LoadsY(0).ShearX = 0.001
            End If

            Dim UseSameCheckForY As Boolean
            If CType(CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get), SectionModule.ConcreteSection).Type = 4 Then
                Dim Shape As SectionAnalysis.SectionState = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get)
                If Shape.Slices.Count = 0 And Shape.Rebars Is Nothing Then
                    UseSameCheckForY = True
                ElseIf Shape.Slices.Count = 0 Then
                    If Shape.Rebars Is Nothing Then
                        UseSameCheckForY = True
                    ElseIf Shape.Rebars.Count() <= 1 Then
                        UseSameCheckForY = True
                    End If
                End If
            End If

            If UseSameCheckForY Then
                ChecksY = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, LoadsY, FOS_STR_Concrete)
            Else
                ChecksY = CallByName(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), "", CallType.Get, LoadsY, FOS_STR_Concrete)
            End If

            ' Each axis moment capacity is the smaller of the two check fields, taken as a
            ' magnitude. Axial capacity comes from the X check only.
            PointResults.PYpileRES(StressPointIndex).McapXX = Abs(Min(ChecksX(0).SlendernessRatio, ChecksX(0).Eccentricity))
            PointResults.PYpileRES(StressPointIndex).McapYY = Abs(Min(ChecksY(0).SlendernessRatio, ChecksY(0).Eccentricity))
            PointResults.PYpileRES(StressPointIndex).Pcap = Abs(ChecksX(0).Pcap)

            Dim ShearXML As New FormulaFormatting.FractionBuilder
            Dim ShearFlag As Boolean
            ' The shear capacity uses the moment and axial arrays at the segment's
            ' NonHelicalIndex. It is divided by the factor and then copied into all six shear
            ' capacity fields.
            PointResults.PYpileRES(StressPointIndex).VcapXX = CalcShearCap(CountryLookup.NonHelicalSections(Pile.Li(SectionIndex).NonHelicalIndex), SlabDesign.MaterialCodes(Design.ConcCodeIndex), LoadsX(0), ShearXML, True, Design.ProjectInfo, GetCapOnly, MomentResult(SectionIndexWithinPile), AXresult(SectionIndexWithinPile), False, ShearFlag)
            PointResults.PYpileRES(StressPointIndex).VcapXX *= 1 / FOS_STR_Concrete
            PointResults.PYpileRES(StressPointIndex).VcapBOT = PointResults.PYpileRES(StressPointIndex).VcapXX
            PointResults.PYpileRES(StressPointIndex).VcapYY = PointResults.PYpileRES(StressPointIndex).VcapXX
            PointResults.PYpileRES(StressPointIndex).VcapBOTYY = PointResults.PYpileRES(StressPointIndex).VcapYY
            PointResults.PYpileRES(StressPointIndex).VcapTOP = PointResults.PYpileRES(StressPointIndex).VcapBOT
            PointResults.PYpileRES(StressPointIndex).VcapTOPYY = PointResults.PYpileRES(StressPointIndex).VcapBOTYY

            ' Example: ShearX 40 with capacity 80 gives 0.5, and ShearY 30 gives 0.375, so
            ' StressCheckV is 0.5. A zero capacity stores 99888 instead.
            If PointResults.PYpileRES(StressPointIndex).VcapXX <> 0 Then
                PointResults.PYpileRES(StressPointIndex).StressCheckV = Abs(LoadsX(0).ShearX) / PointResults.PYpileRES(StressPointIndex).VcapXX
            Else
                PointResults.PYpileRES(StressPointIndex).StressCheckV = 99888
            End If
            If PointResults.PYpileRES(StressPointIndex).VcapYY <> 0 Then
                PointResults.PYpileRES(StressPointIndex).StressCheckV = Max(PointResults.PYpileRES(StressPointIndex).StressCheckV, Abs(LoadsX(0).ShearY) / PointResults.PYpileRES(StressPointIndex).VcapYY)
            Else
                PointResults.PYpileRES(StressPointIndex).StressCheckV = 99888
            End If

            ' The Y-direction moment here is the original MomentY. If both moments round to zero,
            ' the larger of the two check ratios is taken. If only MomentY rounds to zero, the X
            ' ratio is used. Otherwise the two ratios are combined as a root-sum-square but never
            ' below the Y ratio; for example, 0.6 and 0.8 give 1.0.
            If Round(LoadsX(0).MomentX, 1) = 0 And Round(LoadsY(0).MomentX, 0) = 0 Then
                PointResults.PYpileRES(StressPointIndex).StressCheck = Max(ChecksX(0).StressCheck, ChecksY(0).StressCheck)
            ElseIf Round(LoadsY(0).MomentX, 1) = 0 Then
                PointResults.PYpileRES(StressPointIndex).StressCheck = ChecksX(0).StressCheck
            Else
                If LoadsX(0).MomentY <> 0 Then
                    PointResults.PYpileRES(StressPointIndex).StressCheck = Sqrt(ChecksX(0).StressCheck ^ 2 + ChecksY(0).StressCheck ^ 2)
                End If
                PointResults.PYpileRES(StressPointIndex).StressCheck = Max(PointResults.PYpileRES(StressPointIndex).StressCheck, ChecksY(0).StressCheck)
            End If

            If ChecksX(0).StressCheck > 1 Then
                StressPointIndex = StressPointIndex
            End If
            If Double.IsNaN(ChecksX(0).StressCheck) Then
                StressPointIndex = StressPointIndex
            End If
            ' The stage maximum takes the flexural and shear ratios of both direction checks, plus
            ' the combined point ratios.
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), ChecksX(0).StressCheck)
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), ChecksX(0).StressCheckV)
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), ChecksY(0).StressCheck)
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), ChecksY(0).StressCheckV)
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), PointResults.PYpileRES(StressPointIndex).StressCheck)
            Analysis.StressCheckSTR(StageIndex) = Max(Analysis.StressCheckSTR(StageIndex), PointResults.PYpileRES(StressPointIndex).StressCheckV)
            If Double.IsNaN(Analysis.StressCheckSTR(StageIndex)) Then
                StressPointIndex = StressPointIndex
            End If
            If Analysis.StressCheckSTR(StageIndex) > 1 Then
                StressPointIndex = StressPointIndex
            End If

        End Sub
#End Region

    End Class

End Module
