Partial Module BeamDesignHelpers


    Partial Public Class WalerSupport






        ''' <summary>
        ''' Checks a waler support at one stage (index j) and writes the governing results back into
        ''' that stage's arrays. The steel routine builds three load cases from the stage moments,
        ''' anchor force and shears, shares them among the cap's beams, and checks each with a
        ''' BeamChecker. The concrete routine builds nine combinations and solves them through a
        ''' StrutChecker. Each keeps the case with the largest stress check, reads the class fields
        ''' Length and VerticalLength, and appends formula text to MyStage.MyXML(j).
        ''' IdentifyCriticalWalerSupport finds the governing copy of a waler across all design
        ''' sections, and ReturnMaxSTR picks which stress value to report.
        ''' </summary>
        Public Sub CalculateSteelCapHydraulicWaler(ByRef MyStage As SoilReinforcement.Support, ByRef j As Integer, ByRef Cap As BeamJackModule.JackBeam, ByRef SectionName As String, ByRef MyLoadComb As SteelCodes.SteelCode, ByRef MySteel() As MaterialRoutines.Material, ByRef MyGeneralInput As ProjectInfoHelper.ProjectInfo2, ByRef WalerTotalPreLoad As Double, _
                                                      ByVal SteelCheck As String, ByVal SteelDB As String, ByRef CriticalFailure As Boolean)

            ' LTApp is the number of beams that share the load. It stays 1 unless the cap uses
            ' multiple beams. In that case nBeams is clamped to at least 1, which also writes back
            ' to the caller's Cap, so the divisions by SectionsToCheck below never divide by zero.
            Dim LTApp As Integer = 1
            If Cap.UseMultipleBeams Then
                Cap.nBeams = Math.Max(Cap.nBeams, 1)
                LTApp = Cap.nBeams
            End If

            Dim k As Integer
            Dim CriticalSection As Integer

            Dim SectionsToCheck As Integer = LTApp

            ' n is the upper bound, so each array holds three cases: index 0 is the left-moment
            ' case, 1 is the primary-moment case with the self-weight term, and 2 is the
            ' right-moment case.
            Dim n = 2
            Dim Points(n + 0) As SteelBeamXml.SteelBeamSection
            Dim InputVariables(n + 0) As SteelBeamXml.BeamCheckData
            Dim Loads(n + 0) As BeamLoadFunctions.BeamLoad
            Dim FillChar(n + 0) As Integer
            Dim FillCharText(n + 0) As String
            Dim LineLoadDirection(n + 0) As Integer
            Dim MyXML(n + 0) As FormulaFormatting.FractionBuilder

            '########################################################
            'Set Values

            If MyLoadComb.IsService = True And MyLoadComb.HasLimit = False Then
                ' For a service combination without a limit, the preload factor is forced to 1.
                ' Because WalerTotalPreLoad is ByRef, the caller sees this change too.
                WalerTotalPreLoad = 1.0#
            End If


            For k = 0 To n

                ' Every case checks the same primary beam section and its E and Fy.
                Points(k) = Cap.PrimaryBeam
                Points(k).E = Cap.PrimaryBeam.E
                Points(k).Fy = Cap.PrimaryBeam.Fy


                FillCharText(k) = MaterialData.Braces & k
                FillChar(k) = 0
                LineLoadDirection(k) = k

                InputVariables(k).Kx = 1.0#
                InputVariables(k).Ky = 1.0#
                InputVariables(k).IsSwayFrame = False
                InputVariables(k).GoverningClause = CStr(MyLoadComb.Index)
                InputVariables(k).CheckCode = 0
                InputVariables(k).IsBraced = False
                InputVariables(k).AppliedLoad = 0
                InputVariables(k).PhiFactor = 0

                InputVariables(k).Eccentricity = 1.0#
                InputVariables(k).FlexuralCapacity = 1.0#
                InputVariables(k).ShearCapacity = 1.0#

                ' Name and Section are copied from Points(0), so all three cases carry the first
                ' point's label. The effective lengths come from the class fields: Lx and Ltotal
                ' use Length, and Ly and Lb use VerticalLength.
                Points(k).DES = MaterialData.Texts.Point & k
                Points(k).Name = Points(0).DES
                Points(k).Section = Points(0).Name
                InputVariables(k).Ltotal = Length
                InputVariables(k).Ly = VerticalLength
                InputVariables(k).Lx = Length
                InputVariables(k).Lb = VerticalLength

                'Set Xml object
                MyXML(k) = New FormulaFormatting.FractionBuilder
            Next

            'Assign Loads
            Dim p1t As Double = MyGeneralInput.Gap * Cap.PrimaryBeam.W * Math.Pow(VerticalLength, 3) / (1000.0 * 9.81)
            'Add Load Waler Top
            k = 1
            ' Each force is scaled by the preload factor and divided by the beam count. For
            ' example, with a factor of 1.2, two beams and MomentsPrimary(j) = 100, MomentX = 1.2
            ' × 100 / 2 = 60.
            Loads(k).MomentX = WalerTotalPreLoad * MyStage.MomentsPrimary(j) / SectionsToCheck
            ' MomentY is the weight term p1t, which grows with the cube of VerticalLength. Unlike
            ' the other forces, it is not divided among the beams.
            Loads(k).MomentY = WalerTotalPreLoad * p1t
            Loads(k).AxialForce = WalerTotalPreLoad * MyStage.Anchors(j) / SectionsToCheck
            Loads(k).ShearX = 0
            Loads(k).ShearY = 0

            ' Each case's formula text records the load case, the preload factor rounded to 3
            ' decimals, and the beam count.
            MyXML(k).Add_SimpleText(MaterialData.LoadCase)
            MyXML(k).Add_SimpleText(MaterialData.TotalPreLoad & Math.Round(WalerTotalPreLoad, 3))
            MyXML(k).Add_SimpleText(MaterialData.WalerNumber & Math.Round(SectionsToCheck, 0))
            'Add Load Moment Load
            k = 0
            ' Case 0 takes LeftMoments and uses AdhesionFactors as its shear. Case 2 below uses
            ' RightMoments and AuxValue6 in the same way.
            Loads(k).MomentX = WalerTotalPreLoad * MyStage.LeftMoments(j) / SectionsToCheck
            Loads(k).MomentY = 0
            Loads(k).AxialForce = WalerTotalPreLoad * MyStage.Anchors(j) / SectionsToCheck
            Loads(k).ShearX = WalerTotalPreLoad * MyStage.AdhesionFactors(j) / SectionsToCheck
            Loads(k).ShearY = 0

            MyXML(k).Add_SimpleText(MaterialData.LoadCase)
            MyXML(k).Add_SimpleText(MaterialData.TotalPreLoad & Math.Round(WalerTotalPreLoad, 3))
            MyXML(k).Add_SimpleText(MaterialData.WalerNumber & Math.Round(SectionsToCheck, 0))
            'Add Load Wall Reacy
            k = 2
            Loads(k).MomentX = WalerTotalPreLoad * MyStage.RightMoments(j) / SectionsToCheck
            Loads(k).MomentY = 0
            Loads(k).AxialForce = WalerTotalPreLoad * MyStage.Anchors(j) / SectionsToCheck
            Loads(k).ShearX = WalerTotalPreLoad * MyStage.AuxValue6(j) / SectionsToCheck
            Loads(k).ShearY = 0

            MyXML(k).Add_SimpleText(MaterialData.LoadCase)
            MyXML(k).Add_SimpleText(MaterialData.TotalPreLoad & Math.Round(WalerTotalPreLoad, 3))
            MyXML(k).Add_SimpleText(MaterialData.WalerNumber & Math.Round(SectionsToCheck, 0))


            'Steady Analysis
            Dim CheckSectionName As String
            Dim Utility As New SteelDesignChecks.BeamChecker


            ' The steps below read StressCheck, Utilization, Deflection, Pa, SlendernessRatio and
            ' TorsionalDemand from InputVariables, so this analysis of every case must run first.
            For k = 0 To Points.GetUpperBound(0)
                Utility.Analyze_SteelBeamComb(Points(k), Loads(k), InputVariables(k), CheckSectionName, MyLoadComb, MyGeneralInput.UnitSystem, FillChar(k), CriticalFailure, MyXML(k), MyGeneralInput, Nothing)
            Next


            ' The stage results are cleared before the governing case is written in.
            MyStage.StressCheck(j) = 0
            MyStage.UtilizationStr(j) = 0

            ' Per-beam results multiplied by the beam count give whole-cap values, and dividing by
            ' WalerPtUnitLoad removes the preload factor. For example, with Pa = 50 per beam, two
            ' beams and a factor of 1.25, PallSTR = 50 × 2 / 1.25 = 80 and PultSTR = 100.
            Dim WalerPtUnitLoad As Double = WalerTotalPreLoad

            If MyLoadComb.IsService = True And MyLoadComb.HasLimit = False Then
                WalerPtUnitLoad = 1.0#
            End If

            Dim BucklingType As Double
            ' The search starts from 0 and uses >=, so a tie goes to the later case. If every
            ' stress check is negative, case 0 stays critical.
            CriticalSection = 0
            For k = 0 To n
                If InputVariables(k).StressCheck >= BucklingType Then
                    CriticalSection = k
                    BucklingType = InputVariables(k).StressCheck
                End If
            Next

            'Stress Check
            MyStage.AuxValue9(j) = (InputVariables(0).Utilization * SectionsToCheck) / WalerPtUnitLoad
            ' AuxValue9 always takes case 0's utilization and AuxValue10 takes case 1's
            ' deflection, whichever case governs.
            MyStage.AuxValue10(j) = (InputVariables(1).Deflection * SectionsToCheck) / WalerPtUnitLoad

            ' StressCheck and UtilizationStr both receive the critical case's value.
            MyStage.StressCheck(j) = InputVariables(CriticalSection).StressCheck
            MyStage.UtilizationStr(j) = MyStage.StressCheck(j)
            MyStage.PallSTR(j) = (InputVariables(CriticalSection).Pa * SectionsToCheck) / WalerPtUnitLoad
            MyStage.PultSTR(j) = (InputVariables(CriticalSection).Pa * SectionsToCheck)
            MyStage.Pall(j) = MyStage.PallSTR(j)
            MyStage.Pult(j) = MyStage.PultSTR(j)
            ' Depths and AxialForces2 keep the whole-cap values with the preload factor included.
            ' LayerForces and OverloadValues hold the same quantities divided by WalerPtUnitLoad.
            MyStage.Depths(j) = InputVariables(CriticalSection).SlendernessRatio * SectionsToCheck
            MyStage.LayerForces(j) = (InputVariables(CriticalSection).SlendernessRatio * SectionsToCheck) / WalerPtUnitLoad

            MyStage.AxialForces2(j) = InputVariables(CriticalSection).TorsionalDemand * SectionsToCheck
            MyStage.OverloadValues(j) = (InputVariables(CriticalSection).TorsionalDemand * SectionsToCheck) / WalerPtUnitLoad

            MyStage.AuxValue4(j) = InputVariables(0).SlendernessRatio * SectionsToCheck


            ' The primary case's formula text is always kept. The left and right cases are added
            ' only when their driving moment is nonzero.
            MyStage.MyXML(j).Formulas.AddRange(MyXML(1).Formulas)
            If MyStage.LeftMoments(j) <> 0 Then
                MyStage.MyXML(j).Formulas.AddRange(MyXML(0).Formulas)
            End If
            If MyStage.RightMoments(j) <> 0 Then
                MyStage.MyXML(j).Formulas.AddRange(MyXML(2).Formulas)
            End If


        End Sub

        ''' <summary>
        ''' Checks a concrete wale section under nine combinations in three groups of three. The
        ''' groups are: the left moment with AuxValue7 shear, the primary moment with no shear, and
        ''' the left moment with the absolute AuxValue8 shear. Within each group, the axial force is
        ''' zero, the anchor force, and the anchor force times the preload factor.
        ''' </summary>
        Public Sub CalculateConcreteCap(ByRef MyStage As SoilReinforcement.Support, ByRef j As Integer, ByRef Cap As WaleSectionModule.WaleSection, ByRef SectionName As String, ByRef MyConcreteCode As ConcreteCodeDefaults.ConcreteCode, ByRef MyConcrete() As MaterialRoutines.Material, ByRef MyConcreteSLS() As MaterialRoutines.Material, ByRef MyGeneralInput As ProjectInfoHelper.ProjectInfo2, ByRef WalerTotalPreLoad As Double, ByRef nWall As SummaryTableBuilder.DesignSection, ByVal SteelCheck As String, ByVal SteelDB As String)

            Dim FrontBeam As SlabDesign.ConcreteCheckResults

            Dim k As Integer
            Dim n As Integer


            Dim ConstCurvatureFunction As Double = 1.0#
            Dim WallMassFactor As Double = nWall.Walls(0).Stages(j).DR_Side
            If MyStage.WallIndex = 1 Then
                WallMassFactor = nWall.Walls(1).Stages(j).DR_Side
            End If
            WallMassFactor = 1.0#

            If nWall.ShapeType = 2 Then
                If nWall.UseSprings Then
                    ConstCurvatureFunction = 1.0#
                    WallMassFactor = 1.0#
                End If
            End If


            ' With nstage = 8, the arrays hold combinations 0 to 8.
            Dim nstage = 8
            Dim Points(nstage + 0) As SteelBeamXml.SteelBeamSection
            Dim InputVariables(nstage + 0) As SlabDesign.ConcreteCheckResults
            Dim Loads(nstage + 0) As BeamLoadFunctions.BeamLoad

            Dim LoadName(nstage + 0) As String

            For k = 0 To nstage
                LoadName(k) = MaterialData.LoadCase & n

                ' Effective lengths come from the class fields Length and VerticalLength. Width
                ' and Depth start at zero.
                InputVariables(k).Ltotal = Length
                InputVariables(k).Ly = VerticalLength
                InputVariables(k).Lx = Length
                InputVariables(k).Kx = 1.0#
                InputVariables(k).Ky = 1.0#
                InputVariables(k).IsDesignChecked = False
                InputVariables(k).IsSeismic = False
                InputVariables(k).Width = 0
                InputVariables(k).Depth = 0

            Next


            '########################################################
            'Set Values
            Dim p1 As Double = Cap.SL.Area * (MyGeneralInput.Span ^ 3) * MyConcrete(Cap.ConcMatIndex).UnitWeight * (VerticalLength ^ 3) / (1000.0 * 9.81)

            'Assign Loads
            n = 0
            ' p1 is a self-weight term built from the section area, the cube of Span, the unit
            ' weight of the selected concrete, and the cube of VerticalLength. Every group applies
            ' it as MomentY, scaled by the preload factor.
            For n = 0 To 2
                Loads(n).MomentX = WalerTotalPreLoad * MyStage.LeftMoments(j)
                Loads(n).MomentY = WalerTotalPreLoad * p1
                Loads(n).ShearX = MyStage.AuxValue7(j)
            Next

            n = 0
            ' Axial forces are entered as negative values and made positive at the summary loop.
            ' For example, with Anchors(j) = 200 and a factor of 1.1, the three combinations get
            ' 0, 200 and 220.
            Loads(n).AxialForce = 0
            n += 1 'Lateral Load Decreased
            Loads(n).AxialForce = -MyStage.Anchors(j)
            n += 1 'Full Preload
            Loads(n).AxialForce = -MyStage.Anchors(j) * WalerTotalPreLoad

            For n = 3 To 5
                Loads(n).MomentX = WalerTotalPreLoad * MyStage.MomentsPrimary(j)
                Loads(n).MomentY = WalerTotalPreLoad * p1
            Next


            n = 3 'Normal Analysis
            Loads(n).AxialForce = 0
            n += 1 'Lateral Load Decreased
            Loads(n).AxialForce = -MyStage.Anchors(j)
            n += 1 'Full Preload
            Loads(n).AxialForce = -MyStage.Anchors(j) * WalerTotalPreLoad

            'Full Load due to PT
            For n = 6 To 8
                Loads(n).MomentX = WalerTotalPreLoad * MyStage.LeftMoments(j)
                Loads(n).MomentY = WalerTotalPreLoad * p1
                Loads(n).ShearX = Math.Abs(MyStage.AuxValue8(j))
            Next

            n = 6
            Loads(n).AxialForce = 0
            n += 1 'Lateral Load Decreased
            Loads(n).AxialForce = -MyStage.Anchors(j)
            n += 1 'Full Preload
            Loads(n).AxialForce = -MyStage.Anchors(j) * WalerTotalPreLoad


            'MyXML
            MyStage.MyXML(j).Add_SimpleText(MaterialData.LoadsOn1m & Math.Round(MyStage.Elevation, 3) & MaterialData.Texts.Stage & j)
            ' Records the stage elevation, the primary moment and the anchor reaction with their
            ' units before the combination lines.
            MyStage.MyXML(j).Add_SimpleEqual(MaterialData.SupportReaction, MaterialData.ApPreload, CStr(Math.Round(MyStage.MomentsPrimary(j), 3)), MyGeneralInput.Packaging)
            MyStage.MyXML(j).Add_SimpleEqual(MaterialData.SupportReaction, MaterialData.AsPreload, CStr(Math.Round(MyStage.Anchors(j), 3)), MyGeneralInput.Material)

            For n = 0 To Loads.GetUpperBound(0)
                ' MomentX is scaled by both factors. AxialForce is reduced to its magnitude before
                ' the solver sees it.
                Loads(n).MomentX *= ConstCurvatureFunction * WallMassFactor
                Loads(n).AxialForce = Math.Abs(Loads(n).AxialForce)
                MyStage.MyXML(j).Add_SimpleText(MaterialData.Combination & n & MaterialData.Mx & Math.Round(Loads(n).MomentX, 3) & MyGeneralInput.Packaging & MaterialData.Nx & Math.Round(Loads(n).AxialForce, 3) & MyGeneralInput.Material)
            Next

            'Solve Case
            Dim X As New SoilReinforcement.StrutChecker

            Dim CheckVCap As Boolean = False
            Dim CheckRCap As Boolean = False

            Dim Pa, Pu As Double

            ' The solver fills the capacity and check fields of every InputVariables entry and
            ' appends its own formula text to the stage.
            X.GenerateFiles_OneSlabGeneral(Cap.SL, False, False, Loads, FrontBeam, InputVariables, CheckVCap, CheckRCap, 1.0#, Pa, Pu, MyConcrete, MyConcreteSLS, MyConcreteCode, MyGeneralInput, SteelCheck, SteelDB, -1, nWall.ConcCodeIndex, MyStage.MyXML(j))

            Dim CriticalSection As Integer = 0
            Dim ucheck As Double
            For k = 0 To nstage

                ' Capacity results are divided by the preload factor, so they are reported per
                ' unit preload. A factor of zero would give infinite or NaN values.
                InputVariables(k).Pcap = InputVariables(k).Pcap / WalerTotalPreLoad
                InputVariables(k).SlendernessRatio = InputVariables(k).SlendernessRatio / WalerTotalPreLoad
                InputVariables(k).Eccentricity = InputVariables(k).Eccentricity / WalerTotalPreLoad
                InputVariables(k).Inertia = InputVariables(k).Inertia
                InputVariables(k).Radius = InputVariables(k).Radius

                ' ucheck starts at 0 and the test uses >=, so a tie goes to the later combination.
                If InputVariables(k).StressCheck >= ucheck Then
                    ucheck = InputVariables(k).StressCheck
                    CriticalSection = k
                End If


                MyStage.MyXML(j).Add_SimpleText(MaterialData.Combination & k & MaterialData.CapacityCheck & Math.Round(InputVariables(k).Pcap, 3) & MyGeneralInput.Material & MaterialData.Iteration & Math.Round(InputVariables(k).SlendernessRatio, 3) & MyGeneralInput.Packaging & MaterialData.Usage & Math.Round(InputVariables(k).Eccentricity, 3) & MyGeneralInput.Packaging & MaterialData.Texts.[As] & Math.Round(InputVariables(k).StressCheck, 3))
            Next

            MyStage.StressCheck(j) = InputVariables(CriticalSection).StressCheck

            ' Moment is the shear over the inertia for each combination. The guard tests only
            ' combination 0's inertia; when that is not positive, every combination gets 999.
            For k = 0 To nstage
                If InputVariables(0).Inertia > 0 Then
                    InputVariables(k).Moment = Math.Abs(Loads(k).ShearX / InputVariables(k).Inertia)
                Else
                    InputVariables(k).Moment = 999
                End If

                ' The final stress check is the larger of the critical combination's value and
                ' every combination's shear check StressCheckV.
                MyStage.StressCheck(j) = Math.Max(MyStage.StressCheck(j), InputVariables(k).StressCheckV)
            Next

            MyStage.UtilizationStr(j) = MyStage.StressCheck(j)
            ' Pall stays per unit preload, while Pult multiplies the factor back in. For example,
            ' a raw capacity of 300 with a factor of 1.5 gives Pall = 200 and Pult = 300.
            MyStage.Pall(j) = InputVariables(CriticalSection).Pcap
            MyStage.Pult(j) = InputVariables(CriticalSection).Pcap * WalerTotalPreLoad
            MyStage.PallSTR(j) = MyStage.Pall(j)
            MyStage.PultSTR(j) = InputVariables(CriticalSection).Pcap * WalerTotalPreLoad

            ' The sign of the critical combination's MomentX decides which field of combination 3
            ' feeds LayerForces and Depths. AuxValue4 takes the other field from combination 0.
            If Loads(CriticalSection).MomentX >= 0 Then
                MyStage.LayerForces(j) = InputVariables(3).SlendernessRatio
                MyStage.Depths(j) = InputVariables(3).SlendernessRatio * WalerTotalPreLoad
                MyStage.LayerForces(j) = InputVariables(3).SlendernessRatio
                MyStage.AuxValue4(j) = InputVariables(0).Eccentricity * WalerTotalPreLoad
            Else
                MyStage.LayerForces(j) = InputVariables(3).Eccentricity
                MyStage.Depths(j) = InputVariables(3).Eccentricity * WalerTotalPreLoad
                MyStage.AuxValue4(j) = InputVariables(0).SlendernessRatio * WalerTotalPreLoad
            End If

            ' AuxValue9 and AuxValue10 take the inertia values of combinations 0 and 6, the first
            ' of the unshifted-moment and AuxValue8-shear groups.
            MyStage.AuxValue9(j) = InputVariables(0).Inertia
            MyStage.AuxValue10(j) = InputVariables(6).Inertia

        End Sub


        ''' <summary>
        ''' Pcap = 1.25·E·Ratio·Area / (Db³·Scale³·Tb). For example, E = 200000, Ratio = 1, Area =
        ''' 10, Db = 2, Scale = 1 and Tb = 5 give 2,500,000 / 40 = 62500. A zero Db, Scale or Tb
        ''' gives an infinite result. The formula text is written only when a builder is passed,
        ''' rounded to Style decimals.
        ''' </summary>
        Public Function CircularRingBuckingCapacity(ByRef Area As Double, ByRef E As Double, ByRef Db As Double, ByRef Tb As Double, ByRef ConcParam As ProjectInfoHelper.ProjectInfo2, ByVal XmlCheckInput As FormulaFormatting.FractionBuilder) As Double
            'Set Pcap equation
            Dim Pcap As Double

            Pcap = (1.25 * E * ConcParam.Ratio * Area) / (Db ^ (3) * ConcParam.Scale ^ (3) * Tb)

            If XmlCheckInput IsNot Nothing Then

                With XmlCheckInput
                    .Add_FractionOneByTwo(MaterialData.Texts.Tb, MaterialData.Texts.Eq, MaterialData.Eu, MaterialData.Ea, "", MaterialData.GammaConc, "", MaterialData.Ba, MaterialData.DbSection, "", "", CStr(Math.Round(Pcap, ConcParam.Style)), MaterialData.Ec)
                End With
            End If


            Return Pcap
        End Function

        ''' <summary>
        ''' The waler ID is the Index of support ExcludeIndex in section CornerIndex. The search
        ''' covers type-6 supports with that ID in every calculated section that has supports,
        ''' across all stages, including inactive ones. It returns the section and support holding
        ''' the largest stress check.
        ''' </summary>
        Public Sub IdentifyCriticalWalerSupport(ByRef MySpacer() As SummaryTableBuilder.DesignSection, ByVal CornerIndex As Integer, ByVal ExcludeIndex As Integer, ByRef BoundaryIndex As Integer, ByRef SupportIndex As Integer)

            Dim WalerID As Integer = MySpacer(CornerIndex).Supports2(ExcludeIndex).Index

            ' CriticalSTR starts at 0 and the test is strict, so the first maximum wins. If no
            ' stress check exceeds 0, BoundaryIndex and SupportIndex keep the caller's values.
            Dim CriticalSTR As Double
            For iBoundary As Integer = 0 To MySpacer.GetUpperBound(0)
                If MySpacer(iBoundary).Supports2.Count <> 0 Then

                    If MySpacer(iBoundary).IsCalculated Then

                        For kSupport As Integer = 0 To MySpacer(iBoundary).Supports2.Count - 1
                            If MySpacer(iBoundary).Supports2(kSupport).Type = 6 And MySpacer(iBoundary).Supports2(kSupport).Index = WalerID Then


                                For iStage As Integer = 0 To MySpacer(iBoundary).Supports2(kSupport).IsActive.GetUpperBound(0)
                                    If MySpacer(iBoundary).Supports2(kSupport).StressCheck(iStage) > CriticalSTR Then
                                        CriticalSTR = MySpacer(iBoundary).Supports2(kSupport).StressCheck(iStage)
                                        BoundaryIndex = iBoundary
                                        SupportIndex = kSupport
                                    End If
                                Next

                            End If
                        Next

                    End If

                End If
            Next

        End Sub

        ''' <summary>
        ''' For a plate, the result is the larger of StressCheckMax and ForceFactorA. For bracing,
        ''' it is StressCheckMax. Otherwise it is the stress check of stage i. When both flags are
        ''' set, the plate case wins.
        ''' </summary>
        Public Function ReturnMaxSTR(ByRef i As Integer, ByRef MyStage As SoilReinforcement.Support, ByRef IsBracing As Boolean, ByRef IsPlate As Boolean) As Double

            If IsPlate Then
                ReturnMaxSTR = Math.Max(MyStage.StressCheckMax, MyStage.ForceFactorA)
            Else
                If IsBracing Then
                    ReturnMaxSTR = MyStage.StressCheckMax
                Else
                    ReturnMaxSTR = MyStage.StressCheck(i)
                End If
            End If

        End Function

    End Class

End Module
