Partial Module ShearDesign
    ' EC8 ground types A to E in the order the spectrum routines number them (ResponseSpectrum: 0 = A ...)
    Public Enum Spectrum_Soil_type
        A = 0
        B = 1
        C = 2
        D = 3
        E = 4
    End Enum
    ' main reinforcement direction of a slab (SlabReinforcement MainDirection/Direction, 0 when unset)
    Public Enum eDirection
        none = 0
        X = 1
        Y = 2
        All = 3
    End Enum
    ' EC8 elastic spectrum type 1 and type 2
    Public Enum Spectrum_Type
        Type_1 = 1
        Type_2 = 2
    End Enum

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Fills TB, TC, TD and S for one spectrum type and one ground type by writing into the
        ''' ByRef arguments; nothing is returned. Both selectors are Integers compared with the enum
        ''' values, so SpectrumType must be 1 or 2 and SoilType 0 to 4. Any other value matches no
        ''' Case and leaves all four outputs as the caller passed them, so callers cannot rely on
        ''' them being reset.
        ''' </summary>
        Public Sub Calculate_TB_TC_TD_S_Spectrum_parameters(ByRef SoilType As Integer, ByRef SpectrumType As Integer, ByRef TB As Double, ByRef TC As Double, ByRef TD As Double, ByRef S As Double)

            ' Select Case True runs the first Case whose comparison is True; the outer choice is
            ' the spectrum type, the inner one the ground type.
            Select Case True

                'TYPE  1
                Case SpectrumType = Spectrum_Type.Type_1
                    ' Type 1 table: TD is 2 s for every ground type, while S runs 1, 1.2, 1.15,
                    ' 1.35, 1.4 from A to E. For example, SpectrumType 1 with SoilType 3 (D) gives
                    ' TB 0.2, TC 0.8, TD 2 and S 1.35.
                    Select Case True
                        'SOIL PROPERTIES AND PARAMETERS
                        Case SoilType = Spectrum_Soil_type.A
                            TB = 0.15 '[sec]

                            TC = 0.4 '[sec]
                            TD = 2 '[sec]
                            S = 1 '[-]
                        Case SoilType = Spectrum_Soil_type.B
                            TB = 0.15 '[sec]

                            TC = 0.5 '[sec]
                            TD = 2 '[sec]
                            S = 1.2 '[-]

                        Case SoilType = Spectrum_Soil_type.C
                            TB = 0.2 '[sec]

                            TC = 0.6 '[sec]
                            TD = 2 '[sec]
                            S = 1.15 '[-]
                        Case SoilType = Spectrum_Soil_type.D
                            TB = 0.2 '[sec]

                            TC = 0.8 '[sec]
                            TD = 2 '[sec]
                            S = 1.35 '[-]
                        Case SoilType = Spectrum_Soil_type.E
                            TB = 0.15 '[sec]

                            TC = 0.5 '[sec]
                            TD = 2 '[sec]
                            S = 1.4 '[-]

                    End Select

                ' Type 2 table: TD is 1.2 s throughout, and TC is 0.25 s except on D (0.3 s); S
                ' peaks at 1.8 on D, so SpectrumType 2 with SoilType 3 gives TB 0.1, TC 0.3, TD
                ' 1.2 and S 1.8.
                Case SpectrumType = Spectrum_Type.Type_2
                    'TYPE 2
                    Select Case True
                        'SOIL PROPERTIES AND PARAMETERS
                        Case SoilType = Spectrum_Soil_type.A
                            TB = 0.05 '[sec]

                            TC = 0.25 '[sec]
                            TD = 1.2 '[sec]
                            S = 1 '[-]

                        Case SoilType = Spectrum_Soil_type.B
                            TB = 0.05 '[sec]

                            TC = 0.25 '[sec]
                            TD = 1.2 '[sec]
                            S = 1.35 '[-]

                        Case SoilType = Spectrum_Soil_type.C
                            TB = 0.1 '[sec]

                            TC = 0.25 '[sec]
                            TD = 1.2 '[sec]
                            S = 1.5 '[-]

                        Case SoilType = Spectrum_Soil_type.D
                            TB = 0.1 '[sec]

                            TC = 0.3 '[sec]
                            TD = 1.2 '[sec]
                            S = 1.8 '[-]

                        Case SoilType = Spectrum_Soil_type.E
                            TB = 0.05 '[sec]

                            TC = 0.25 '[sec]
                            TD = 1.2 '[sec]
                            S = 1.6 '[-]

                    End Select

            End Select
        End Sub

        ''' <summary>
        ''' Returns the damping correction sqrt(10 / (5 + damping)) with a lower bound of 0.55;
        ''' damping is an Integer but "/" divides in floating point, so damping 5 gives exactly 1.
        ''' </summary>
        Public Function Return_damping_EC8(ByRef damping As Integer) As Double


            ' Worked values: damping 10 gives sqrt(10/15) = 0.816; damping 28 gives sqrt(10/33) =
            ' 0.5505, just above the floor; from 29 upward sqrt(10/34) = 0.542 and below is lifted
            ' to 0.55. At -5 or less the denominator is zero or negative, giving infinity or NaN,
            ' and Math.Max passes NaN through.
            Return Math.Max(Math.Sqrt(10 / (5 + damping)), 0.55) '[-]

        End Function

        ''' <summary>
        ''' Computes a punching shear resistance and returns it as an Object, since the Function has
        ''' no As clause. CRdc, the ratio term uMPa and the size factor k are built in turn; the
        ''' resistance is the larger of the main expression and a minimum, then scaled by 1000,
        ''' converted out of unit system 3 when needed and multiplied by Span squared. All arguments
        ''' are ByRef, so any callee that writes through them reaches the caller's variables.
        ''' </summary>
        Public Function EC2_PunchingStrength(ByRef c1 As Double, ByRef c2 As Double, ByRef h_slab As Double, ByRef d As Double, ByRef dUnits As ProjectInfoHelper.ProjectInfo2, ByRef Concrete As ConcreteCodeDefaults.ConcreteCode, ByRef rebar As FormulaFormatting.FractionBuilder, ByRef Min_Fy As Double, ByRef Is_soil As Boolean, ByRef l_soil As Double)

            Dim CRdc As Double, VRd As Double
            Dim CRdc_Unit As String

            ' Is_soil selects the footing version of the CRdc routine; both versions receive the
            ' same safety factor, unit settings and report builder.
            If Is_soil = True Then
                CRdc = Return_CRDC_footings(Concrete.gConc, CRdc_Unit, dUnits, rebar)
            Else
                CRdc = Return_CRDC(Concrete.gConc, CRdc_Unit, dUnits, rebar)
            End If

            Dim u As Double, Fcd As Double, fywd As Double
            Dim vRd_max As Double, k As Double, fcd_MPa As Double, uMPa As Double, Ved As Double

            ' Fcd and fywd reach the resistance only through the cap 0.05 * Fcd / fywd below; with
            ' a positive Fcd, a fywd of 0 makes that cap infinite and leaves the 0.02 cap in
            ' control.
            Fcd = Return_Fcd(h_slab, Concrete.gConc, Concrete.TensionStrength, Concrete.ShearLimit)
            fywd = Return_Fyd_base(Concrete, d, Concrete.gSteel, dUnits)
            Return_FcMPA(Fcd, dUnits)
            Return_FcMPA(fywd, dUnits)
            fcd_MPa = Return_FcMPA(h_slab, dUnits)

            ' uMPa is the geometric mean of c1 and c2, then capped twice. For c1 = 0.01 and c2 =
            ' 0.016 the mean is 0.01265, under 0.02; with Fcd / fywd = 0.05 the second cap is
            ' 0.0025, which then wins.
            uMPa = Math.Sqrt(c1 * c2)

            uMPa = Math.Min(uMPa, 0.02)

            uMPa = Math.Min(0.05 * Fcd / fywd, uMPa)
            ' u is Min_Fy squared, times 10 for unit systems 3 and above and times 1000 below
            ' that; Min_Fy = 0.5 gives 2.5 in system 3 and 250 in system 1.
            u = Min_Fy
            If dUnits.UnitSystem >= 3 Then
                u *= Min_Fy * 10
            Else
                u *= Min_Fy * 1000
            End If
            ' Size factor from u: u = 250 gives 1 + sqrt(0.8) = 1.894. There is no upper cap, and
            ' u = 0 gives an infinite k.
            k = 1 + Math.Sqrt(200 / u)

            ' Fixed factor applied to the Ved term in the resistance sum below.
            vRd_max = 0.1
            ' Ved is l_soil divided by the project Ratio, then passed through the same
            ' Return_FcMPA routine used for fcd_MPa.
            Ved = l_soil / dUnits.Ratio
            Ved = Return_FcMPA(Ved, dUnits)
            VRd = CRdc * k * (100 * uMPa * fcd_MPa) ^ (1 / 3) + vRd_max * Ved 'EC2 (6.47)
            Dim vRdmin As Double, c_min As Double
            ' The minimum coefficient switches on u: 0.035 up to and including 800, 0.05 above it.
            If u <= 800 Then
                c_min = 0.035
            Else
                c_min = 0.05
            End If
            ' Lower bound: with u = 250, k = 1.894 and fcd_MPa = 25, vRdmin = 0.035 * 2.607 * 5 =
            ' 0.456.
            vRdmin = c_min * k ^ 1.5 * Math.Sqrt(fcd_MPa)

            ' When the main expression is smaller, the minimum is used instead.
            VRd = Math.Max(VRd, vRdmin)

            ' Scaled by 1000, then converted with the SectionModulus factor only when the project
            ' is not in system 3, so system 3 keeps the plain scaled value.
            VRd = VRd * 1000

            If dUnits.UnitSystem <> 3 Then
                Dim unitc As UnitConversions.UnitConversion
                unitc = UnitConversions.DetermineUnitConvertor(3, dUnits.UnitSystem)
                VRd = VRd * unitc.SectionModulus
            End If

            ' The value is multiplied by Span squared before returning, so a Span of 0 makes the
            ' result 0.
            VRd = VRd * dUnits.Span ^ 2

            Return VRd

        End Function

        ''' <summary>
        ''' Rebuilds the caller's beam array with ndof default beams. Because odram is ByRef, ReDim
        ''' replaces the caller's array and drops its earlier contents. Each beam gets the same
        ''' geometry, load containers and section copies that SetDefaultBeam builds for a single
        ''' beam, except that Label and Grade follow the index; the two routines need changing
        ''' together when defaults change.
        ''' </summary>
        Public Sub SetDefaultBeams(ByRef odram As SectionXmlHelper.ConcreteElement(), ByRef ndof As Integer)

            ' ReDim gives indexes 0 to ndof and the loop fills only 1 to ndof, so slot 0 stays
            ' Nothing; ndof = 0 gives one empty slot, ndof = -1 an empty array, and anything lower
            ' throws.
            ReDim odram(ndof)

            For i As Integer = 1 To ndof
                odram(i) = New SectionXmlHelper.ConcreteElement(1)
                ' Labels run b1, b2, ..., and Grade below takes the same index i.
                odram(i).Label = "b" & i
                odram(i).Type = 1
                ' Default span 4.3 m; the first-bar distances are 6.26 m at both ends, and the
                ' offsets and critical lengths are 0.
                odram(i).Length = 4.3 '[m]
                odram(i).L_first_bar_Start = 6.26 '[m]
                odram(i).L_first_bar_End = 6.26 '[m]
                odram(i).L_offser_Start = 0 '[m]
                odram(i).L_offset_End = 0 '[m]
                odram(i).Lcrit_Start = 0 '[m]
                odram(i).Lcrit_End = 0 '[m]

                odram(i).MaterialIndex = 0
                odram(i).Node_index1 = 1
                odram(i).Node_index2 = 0
                odram(i).StartNode = New SlabReinforcement.SlabPoint()
                odram(i).EndNode = New SlabReinforcement.SlabPoint()

                ' The beam lies on the X axis centred on the origin: Length 4.3 gives StartNode.X
                ' = -2.15 and EndNode.X = 2.15, with Y and Z zero. The nodes are computed from
                ' Length after it is set, so a new default length keeps them symmetric.
                odram(i).StartNode.X = -odram(i).Length / 2
                odram(i).EndNode.X = +odram(i).Length / 2
                odram(i).StartNode.Y = 0 '[m]
                odram(i).EndNode.Y = 0 '[m]

                odram(i).StartNode.Z = 0 '[m]
                odram(i).EndNode.Z = 0 '[m]

                odram(i).Loads_Defined = True
                odram(i).Parameter1 = 0 '[m]
                odram(i).Parameter2 = 0 '[m]
                odram(i).Parameter3 = 0 '[m]
                odram(i).IsFixed = True
                ' Each of the six load-case slots gets its own New ElementForces, so editing one
                ' beam's loads does not touch another's.
                odram(i).LoadCaseM = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseN = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseO = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseP = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseQ = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseR = New SectionXmlHelper.ElementForces()
                odram(i).SpacingValue = 0 '[m]
                odram(i).Is_Selected = True
                odram(i).Grade = i
                odram(i).Is_Active = True

                ' TopLoads and BottomLoads must already have indexes 1 to 3 from the
                ' ConcreteElement constructor; index 0 is left as the constructor made it.
                For j As Integer = 1 To 3
                    odram(i).TopLoads(j) = New SectionXmlHelper.ElementForces()
                    odram(i).BottomLoads(j) = New SectionXmlHelper.ElementForces()
                Next

                ' The first primary section is copied into ConcreteSections slots 1, 0 and 3 in
                ' that order, and slot 2 is not touched; SectionModule.PrimarySections(0) must
                ' exist before this runs.
                SectionModule.CopySections(SectionModule.PrimarySections(0), odram(i).ConcreteSections(1))
                SectionModule.CopySections(SectionModule.PrimarySections(0), odram(i).ConcreteSections(0))
                SectionModule.CopySections(SectionModule.PrimarySections(0), odram(i).ConcreteSections(3))

                ' Leaves MaterialTable as a one-by-one string table (indexes 0,0) rather than
                ' Nothing.
                odram(i).MaterialTable = New String(0, 0) {}
                odram(i).IsCalculated = True
            Next
        End Sub

        ''' <summary>
        ''' Builds one default beam named oName with the same values as each entry of
        ''' SetDefaultBeams, except that Grade is fixed at 1.
        ''' </summary>
        Public Sub SetDefaultBeam(ByRef odram As SectionXmlHelper.ConcreteElement, ByRef oName As String)

            ' Assigning a New element to the ByRef parameter replaces the caller's reference; the
            ' element the caller held before is not modified.
            odram = New SectionXmlHelper.ConcreteElement(1)
            odram.Label = oName
            odram.Type = 1
            odram.Length = 4.3 '[m]
            odram.L_first_bar_Start = 6.26 '[m]
            odram.L_first_bar_End = 6.26 '[m]
            odram.L_offser_Start = 0 '[m]
            odram.L_offset_End = 0 '[m]
            odram.Lcrit_Start = 0 '[m]
            odram.Lcrit_End = 0 '[m]

            odram.MaterialIndex = 0
            odram.Node_index1 = 1
            odram.Node_index2 = 0
            odram.StartNode = New SlabReinforcement.SlabPoint()
            odram.EndNode = New SlabReinforcement.SlabPoint()

            odram.StartNode.X = -odram.Length / 2
            odram.EndNode.X = +odram.Length / 2
            odram.StartNode.Y = 0 '[m]
            odram.EndNode.Y = 0 '[m]

            odram.StartNode.Z = 0 '[m]
            odram.EndNode.Z = 0 '[m]

            odram.Loads_Defined = True
            odram.Parameter1 = 0 '[m]
            odram.Parameter2 = 0 '[m]
            odram.Parameter3 = 0 '[m]
            odram.IsFixed = True
            odram.LoadCaseM = New SectionXmlHelper.ElementForces()
            odram.LoadCaseN = New SectionXmlHelper.ElementForces()
            odram.LoadCaseO = New SectionXmlHelper.ElementForces()
            odram.LoadCaseP = New SectionXmlHelper.ElementForces()
            odram.LoadCaseQ = New SectionXmlHelper.ElementForces()
            odram.LoadCaseR = New SectionXmlHelper.ElementForces()
            odram.SpacingValue = 0 '[m]
            odram.Is_Selected = True
            odram.Grade = 1
            odram.Is_Active = True

            For j As Integer = 1 To 3
                odram.TopLoads(j) = New SectionXmlHelper.ElementForces()
                odram.BottomLoads(j) = New SectionXmlHelper.ElementForces()
            Next

            SectionModule.CopySections(SectionModule.PrimarySections(0), odram.ConcreteSections(1))
            SectionModule.CopySections(SectionModule.PrimarySections(0), odram.ConcreteSections(0))
            SectionModule.CopySections(SectionModule.PrimarySections(0), odram.ConcreteSections(3))

            odram.MaterialTable = New String(0, 0) {}
            odram.IsCalculated = True
        End Sub

        ''' <summary>
        ''' Builds one default column named oName. Compared with SetDefaultBeam it sets Type 0 and
        ''' MaterialIndex 1, runs the member along Z instead of X, and gives it two fresh sections
        ''' instead of copies of the primary section.
        ''' </summary>
        Public Sub SetDefaultColumn(ByRef odram As SectionXmlHelper.ConcreteElement, ByRef oName As String)

            odram = New SectionXmlHelper.ConcreteElement(1)
            odram.Label = oName
            odram.Type = 0
            odram.Length = 4.3 '[m]
            odram.L_first_bar_Start = 6.26 '[m]
            odram.L_first_bar_End = 6.26 '[m]
            odram.L_offser_Start = 0 '[m]
            odram.L_offset_End = 0 '[m]
            odram.Lcrit_Start = 0 '[m]
            odram.Lcrit_End = 0 '[m]

            odram.MaterialIndex = 1
            odram.Node_index1 = 1
            odram.Node_index2 = 0
            odram.StartNode = New SlabReinforcement.SlabPoint()
            odram.EndNode = New SlabReinforcement.SlabPoint()

            ' Vertical member centred on the origin: Length 4.3 gives Z from -2.15 to 2.15, with X
            ' and Y zero.
            odram.StartNode.Z = -odram.Length / 2
            odram.EndNode.Z = +odram.Length / 2
            odram.StartNode.Y = 0 '[m]
            odram.EndNode.Y = 0 '[m]

            odram.StartNode.X = 0 '[m]
            odram.EndNode.X = 0 '[m]

            odram.Loads_Defined = True
            odram.Parameter1 = 0 '[m]
            odram.Parameter2 = 0 '[m]
            odram.Parameter3 = 0 '[m]
            odram.IsFixed = True
            odram.LoadCaseM = New SectionXmlHelper.ElementForces()
            odram.LoadCaseN = New SectionXmlHelper.ElementForces()
            odram.LoadCaseO = New SectionXmlHelper.ElementForces()
            odram.LoadCaseP = New SectionXmlHelper.ElementForces()
            odram.LoadCaseQ = New SectionXmlHelper.ElementForces()
            odram.LoadCaseR = New SectionXmlHelper.ElementForces()
            odram.Is_Selected = True
            odram.Grade = 1
            odram.Is_Active = True
            odram.SpacingValue = 0 '[m]

            ' As for beams, TopLoads and BottomLoads must have indexes 1 to 3.
            For j As Integer = 1 To 3
                odram.TopLoads(j) = New SectionXmlHelper.ElementForces()
                odram.BottomLoads(j) = New SectionXmlHelper.ElementForces()
            Next


            ' The section array is replaced by a new two-element array (indexes 0 and 1), each
            ' created with argument 0; PrimarySections is not read here.
            odram.ConcreteSections = {New SectionModule.ConcreteSection(0), New SectionModule.ConcreteSection(0)}


            odram.MaterialTable = New String(0, 0) {}
            odram.IsCalculated = True
        End Sub

        ''' <summary>
        ''' Rebuilds the caller's column array with ndof default columns labelled c1, c2, ... and
        ''' graded by index, leaving slot 0 Nothing as in SetDefaultBeams. Unlike SetDefaultColumn,
        ''' each element is constructed with argument 0 and only load slot 1 is filled.
        ''' </summary>
        Public Sub SetDefaultColumns(ByRef odram As SectionXmlHelper.ConcreteElement(), ByRef ndof As Integer)

            ReDim odram(ndof)

            For i As Integer = 1 To ndof
                odram(i) = New SectionXmlHelper.ConcreteElement(0)
                odram(i).Label = "c" & i
                odram(i).Type = 0
                odram(i).Length = 4.3 '[m]
                odram(i).L_first_bar_Start = 6.26 '[m]
                odram(i).L_first_bar_End = 6.26 '[m]
                odram(i).L_offser_Start = 0 '[m]
                odram(i).L_offset_End = 0 '[m]
                odram(i).Lcrit_Start = 0 '[m]
                odram(i).Lcrit_End = 0 '[m]

                odram(i).MaterialIndex = 1
                odram(i).Node_index1 = 1
                odram(i).Node_index2 = 0
                odram(i).StartNode = New SlabReinforcement.SlabPoint()
                odram(i).EndNode = New SlabReinforcement.SlabPoint()

                odram(i).StartNode.Z = -odram(i).Length / 2
                odram(i).EndNode.Z = +odram(i).Length / 2
                odram(i).StartNode.Y = 0 '[m]
                odram(i).EndNode.Y = 0 '[m]

                odram(i).StartNode.X = 0 '[m]
                odram(i).EndNode.X = 0 '[m]

                odram(i).Loads_Defined = True
                odram(i).Parameter1 = 0 '[m]
                odram(i).Parameter2 = 0 '[m]
                odram(i).Parameter3 = 0 '[m]
                odram(i).IsFixed = True
                odram(i).LoadCaseM = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseN = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseO = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseP = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseQ = New SectionXmlHelper.ElementForces()
                odram(i).LoadCaseR = New SectionXmlHelper.ElementForces()
                odram(i).Is_Selected = True
                odram(i).Grade = i
                odram(i).Is_Active = True
                odram(i).SpacingValue = 0 '[m]

                ' Only index 1 of TopLoads and BottomLoads gets an ElementForces object; any
                ' further slots keep whatever the constructor gave them.
                For j As Integer = 1 To 1
                    odram(i).TopLoads(j) = New SectionXmlHelper.ElementForces()
                    odram(i).BottomLoads(j) = New SectionXmlHelper.ElementForces()
                Next

                odram(i).ConcreteSections = {New SectionModule.ConcreteSection(0), New SectionModule.ConcreteSection(0)}

                odram(i).MaterialTable = New String(0, 0) {}
                odram(i).IsCalculated = True
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the caller's joint array with ndof joints named J1, J2, .... Each is external,
        ''' has one active primary and one active secondary bar entry with Number 1, a maximum bar
        ''' diameter of 0.016 m and a default position. Slot 0 stays Nothing.
        ''' </summary>
        Public Sub SetDefaultJoints(ByRef obj As JointStore.Joint(), ByRef ndof As Integer)

            ReDim obj(ndof)

            For i = 1 To ndof
                obj(i) = New JointStore.Joint()
                obj(i).Name = "J" & i
                obj(i).Is_External_joint = True
                ' BarEntry(1) {} allocates indexes 0 and 1; only index 1 is set, matching the
                ' 1-based use elsewhere in this file.
                obj(i).PrimaryBars = New JointStore.Joint.BarEntry(1) {}

                obj(i).PrimaryBars(1).Number = 1
                obj(i).PrimaryBars(1).IsActive = True


                obj(i).SecondaryBars = New JointStore.Joint.BarEntry(1) {}

                obj(i).SecondaryBars(1).IsActive = True
                obj(i).SecondaryBars(1).Number = 1

                obj(i).Max_bar_diameter = 0.016 '[m]

                obj(i).Position = New SlabReinforcement.SlabPoint()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the node array with ndof points at the origin. Slot 0 stays Nothing, and the
        ''' explicit zero assignments set every coordinate to 0 whatever the SlabPoint defaults are.
        ''' </summary>
        Public Sub SetDefaultProjectNodes(ByRef obj As SlabReinforcement.SlabPoint(), ByRef ndof As Integer)
            ReDim obj(ndof)

            For i As Integer = 1 To ndof
                obj(i) = New SlabReinforcement.SlabPoint
                obj(i).X = 0
                obj(i).Y = 0
                obj(i).Z = 0
            Next
        End Sub

        ''' <summary>
        ''' Returns True only when both tests hold: VRd is at most 0.5 * d * Tw, and VEd is at least
        ''' 0.6 scaled to the project's units. A larger VRd returns False whatever VEd is.
        ''' </summary>
        Public Function AS_ShearReinforcement_needed(ByRef VEd As Double, ByRef VRd As Double, ByRef Tw As Double, ByRef d As Double, ByRef dunits As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim paramx As Double
            ' paramx is the Dx of MaterialTable(1) over that of the project's system, looked up at
            ' UnitSystem - 1; for UnitSystem 2 it is 1, and UnitSystem 0 would index -1 and throw.
            paramx = UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(dunits.UnitSystem - 1).Dx

            ' Example: d = 0.5 and Tw = 0.3 give a limit of 0.075; VRd = 0.07 passes, and with
            ' paramx = 1, VEd = 0.7 returns True while VEd = 0.5 returns False.
            If VRd <= 0.5 * d * Tw Then
                If VEd >= 0.6 * paramx Then
                    AS_ShearReinforcement_needed = True
                Else
                    AS_ShearReinforcement_needed = False
                End If
            Else
                AS_ShearReinforcement_needed = False
            End If

        End Function

        ''' <summary>
        ''' Without shearSupp the answer is always False. With it, True means VEd exceeds
        ''' resultSpacing * VRd: for resultSpacing 0.5 and VRd 100 the limit is 50, so VEd 60 gives
        ''' True and VEd 50 gives False.
        ''' </summary>
        Public Function AS_MinimumShearReinf_needed(ByRef VEd As Double, ByRef VRd As Double, ByRef resultSpacing As Double, ByRef shearSupp As Boolean) As Boolean
            AS_MinimumShearReinf_needed = False

            If shearSupp Then
                If VEd <= resultSpacing * VRd Then
                    AS_MinimumShearReinf_needed = False
                Else
                    AS_MinimumShearReinf_needed = True
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the smaller of a depth-based spacing and a fixed cap scaled by paramx. The depth
        ''' is Height less the centre of the first top bar layer, times Ratio; supp switches both
        ''' the multiplier (0.5 or 1.5) and the cap (300 or 900).
        ''' </summary>
        Public Function AS_Max_Shear_Reinf_Spacing(ByRef obj As SectionModule.ConcreteSection, ByRef supp As Boolean, ByRef ops As ProjectInfoHelper.ProjectInfo2) As Double
            Dim paramx As Double = UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(ops.UnitSystem - 1).Dx

            If supp = False Then
                ' Example: Height 0.6, CentreCoord 0.05 and Ratio 1000 give 0.5 * 0.55 * 1000 =
                ' 275, below the cap of 300 when paramx = 1; with supp True it becomes min(825,
                ' 900) = 825.
                AS_Max_Shear_Reinf_Spacing = Math.Min(0.5 * (obj.Height - obj.RStop(1).CentreCoord) * ops.Ratio, 300 * paramx)
            Else
                AS_Max_Shear_Reinf_Spacing = Math.Min(1.5 * (obj.Height - obj.RStop(1).CentreCoord) * ops.Ratio, 900 * paramx)
            End If

        End Function

        ''' <summary>
        ''' Upper bound 0.2 * ConcreteStrength * bx * Ratio, where bx is a width times a depth
        ''' chosen by section Type and supp.
        ''' </summary>
        Public Function AS_Maximum_Shear_Strength(ByRef obj As SectionModule.ConcreteSection, ByRef ops As ProjectInfoHelper.ProjectInfo2, ByRef supp As Boolean) As Double
            Dim bx As Double
            ' Type 0 uses FlangeWidth, Type 6 uses 0.9 * Height squared with no bar layer, and
            ' every other type uses WebThickness; supp measures depth to the first bottom bar
            ' layer instead of the first top one.
            Select Case obj.Type

                Case 0
                    If supp = True Then
                        bx = obj.FlangeWidth * (obj.Height - obj.RSbot(1).CentreCoord)
                    Else
                        bx = obj.FlangeWidth * (obj.Height - obj.RStop(1).CentreCoord)
                    End If

                Case 6
                    bx = 0.9 * obj.Height ^ 2

                Case Else

                    If supp = True Then
                        bx = obj.WebThickness * (obj.Height - obj.RSbot(1).CentreCoord)
                    Else
                        bx = obj.WebThickness * (obj.Height - obj.RStop(1).CentreCoord)
                    End If
            End Select

            ' Example: Type 0, FlangeWidth 0.3, Height 0.6, top CentreCoord 0.05 and supp False
            ' give bx = 0.165; with ConcreteStrength 32 and Ratio 1 the result is 0.2 * 32 * 0.165
            ' = 1.056.
            AS_Maximum_Shear_Strength = 0.2 * obj.ConcreteStrength * bx * ops.Ratio

        End Function

#Region "AS3600_2018"

        ''' <summary>
        ''' Computes the concrete shear strength by the 2018 routine. It picks the shear area, depth
        ''' and tension steel from the section, gets a per-area strength from
        ''' AS3600_2018_Return_Vuc, and multiplies it by the shear area and Ratio. Ast is ByRef, so
        ''' the steel area chosen here is written back to the caller's variable.
        ''' </summary>
        Public Function AS3600_2018_BeamConcreteShearStrength(ByRef obj As SectionModule.ConcreteSection, ByRef Ned As Double, ByRef MEd As Double,
                                                    ByRef ReportLine As FormulaFormatting.FractionBuilder, ByRef showReport As Boolean,
                                                    ByRef ops As ProjectInfoHelper.ProjectInfo2, ByRef supp As Boolean, ByRef fctd As Double, ByRef Nrd_u As Double,
                                                    ByRef Med_shear As Double, ByRef VEd As Double,
                                                    ByRef Ast As Double) As Double
            Dim bx As Double
            Dim dv As Double
            Dim Ashear As Double

            Dim d_unitConvertion As Double = UnitConversions.MaterialTable(ops.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d

            ' Type 6 always takes the shear area with the below flag True and its depth from the
            ' first top layer, whatever supp is; other types follow supp for both the area and the
            ' layer.
            Select Case obj.Type
                Case 6
                    bx = 0.9 * (obj.Height - obj.RStop(1).CentreCoord) ^ 2
                    dv = obj.Height - obj.RStop(1).CentreCoord
                    Ashear = AS_ReturnConcreteShearArea(obj, True, ReportLine, ops)
                Case Else
                    Ashear = AS_ReturnConcreteShearArea(obj, supp, ReportLine, ops)

                    If supp = False Then
                        bx = obj.WebThickness * (obj.Height - obj.RStop(1).CentreCoord)
                        dv = obj.Height - obj.RStop(1).CentreCoord
                    Else
                        bx = obj.WebThickness * (obj.Height - obj.RSbot(1).CentreCoord)
                        dv = obj.Height - obj.RSbot(1).CentreCoord
                    End If

            End Select

            Dim NEd_Check As Double = Ned
            Dim AEd_check As Double = bx

            'changing Units

            If ops.UnitSystem <> 3 Then
                ' The axial force and area copies are scaled from the project's system to the
                ' MaterialTable entry at index 1; system 3 skips this step.
                Dim Changing_unit As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(ops.UnitSystem - 1), UnitConversions.MaterialTable(1))
                NEd_Check *= Changing_unit.PoissonRatio
                AEd_check *= Changing_unit.CrossSectionArea
            End If

            AEd_check *= 100
            ' ko is 0.9 * dv but never less than 0.72 * Height: dv 0.55 and Height 0.6 give
            ' max(0.495, 0.432) = 0.495.
            Dim ko As Double = 0.9 * dv
            ko = Math.Max(ko, 0.72 * obj.Height)

            ' Ast is the bar area times Position2 of the first layer on the side supp selects,
            ' bottom when True and top when False, for Type 6 and other types alike.
            If obj.Type = 6 Then
                If supp = False Then
                    Ast = obj.RStop(1).Bar.SteelArea * obj.RStop(1).Position2
                Else
                    Ast = obj.RSbot(1).Bar.SteelArea * obj.RSbot(1).Position2
                End If

            Else
                If supp = True Then
                    Ast = obj.RSbot(1).Bar.SteelArea * obj.RSbot(1).Position2
                Else
                    Ast = obj.RStop(1).Bar.SteelArea * obj.RStop(1).Position2
                End If

            End If
            ' Arguments bind by position: MEd goes in as Vu_Bv_x_dv, fctd as TheMomentUu, Ned as
            ' Nu, ko as Av, Ast as TheDv, Nrd_u as Bv, showReport as Below, Med_shear as
            ' AssigntheVstar and VEd as Vstar. So showReport also decides whether that routine
            ' writes its report lines.
            AS3600_2018_BeamConcreteShearStrength = AS3600_2018_Return_Vuc(obj.ConcreteStrength, ReportLine, ops, MEd, fctd, Ned, ko, Ast, Nrd_u, showReport, Med_shear, VEd)

            ' The per-area strength is multiplied by the shear area and Ratio before being
            ' reported, rounded to two places.
            AS3600_2018_BeamConcreteShearStrength *= Ashear * ops.Ratio
            If showReport = True Then
                ReportLine.Add_SimpleEqual("", "Vuc", CStr(Math.Round(AS3600_2018_BeamConcreteShearStrength, 2)), ops.Material)
            End If

        End Function
#End Region

        ''' <summary>
        ''' Computes the concrete shear strength by the earlier formula. It is a product of a depth
        ''' factor, an axial factor k1, k3 = 1, web width, depth, a capped cube root of the concrete
        ''' strength, Ratio, and the cube root of Ast / VRdc_area.
        ''' </summary>
        Public Function AS_BeamConcreteShearStrength(ByRef obj As SectionModule.ConcreteSection, ByRef Ned As Double, ByRef MED As Double, ByRef ReportLine As FormulaFormatting.FractionBuilder, ByRef showReport As Boolean, ByRef ops As ProjectInfoHelper.ProjectInfo2,
                                        ByRef supp As Boolean) As Double
            Dim VRds_factor As Double, k1 As Double, k3 As Double, VRdc_area As Double, fcv As Double, Ast As Double
            Dim coef_masonry As Double = 1
            Dim paramx As Double = UnitConversions.MaterialTable(ops.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d

            ' Only unit system 1 scales depth by 0.001 in the depth factor; every other system
            ' uses the depth as stored.
            If ops.UnitSystem = 1 Then coef_masonry = 0.001

            Dim d0 As Double, NEd_Check As Double, AEd_check As Double

            If obj.Type = 6 Then
                VRdc_area = 0.9 * (obj.Height - obj.RStop(1).CentreCoord) ^ 2
                VRds_factor = 1.1 * (1.6 - (obj.Height - obj.RStop(1).CentreCoord) * coef_masonry * ops.Span)
                d0 = obj.Height - obj.RStop(1).CentreCoord
                ' AS_ReturnConcreteShearArea is called here for the report lines it adds;
                ' VRdc_area is computed separately. Type 6 passes True for the below flag.
                AS_ReturnConcreteShearArea(obj, True, ReportLine, ops)
            Else
                AS_ReturnConcreteShearArea(obj, supp, ReportLine, ops)
                If supp = False Then
                    VRdc_area = obj.WebThickness * (obj.Height - obj.RStop(1).CentreCoord)
                    VRds_factor = 1.1 * (1.6 - (obj.Height - obj.RStop(1).CentreCoord) * coef_masonry * ops.Span)
                    d0 = obj.Height - obj.RStop(1).CentreCoord
                Else
                    VRdc_area = obj.WebThickness * (obj.Height - obj.RSbot(1).CentreCoord)
                    VRds_factor = 1.1 * (1.6 - (obj.Height - obj.RSbot(1).CentreCoord) * coef_masonry * ops.Span)
                    d0 = obj.Height - obj.RSbot(1).CentreCoord
                End If
            End If

            ' The depth factor is reported once before the 1.1 floor is applied and once after.
            If showReport = True Then
                ReportLine.Add_ThreeParameterMerge(GeometryHelpers.CaptionText, "", "", "", "", "", "", "", "", "", "", "", "", "", "", CStr(Math.Round(VRds_factor, 2)), "")
            End If

            ' Example: unit system 1, Span 1 and depth 550 give 1.1 * (1.6 - 0.55) = 1.155, which
            ' is kept; depth 700 gives 0.99, which is lifted to 1.1.
            VRds_factor = Math.Max(1.1, VRds_factor)

            If showReport = True Then
                ReportLine.Add_SimpleEqual(GeometryHelpers.CaptionText, "", CStr(Math.Round(VRds_factor, 2)), "")
            End If

            NEd_Check = Ned
            AEd_check = VRdc_area

            If ops.UnitSystem <> 3 Then
                Dim unitc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(ops.UnitSystem - 1), UnitConversions.MaterialTable(1))
                NEd_Check *= unitc.PoissonRatio
                AEd_check *= unitc.CrossSectionArea
            End If

            AEd_check *= 100

            ' k1 follows the sign of the raw Ned but uses the converted magnitude NEd_Check over
            ' AEd_check (area converted, times 100): zero gives 1, positive reduces it, negative
            ' raises it.
            If Ned = 0 Then
                k1 = 1
                If showReport = True Then
                    ReportLine.Add_SimpleEqual(GeometryHelpers.CaptionText, "k1", CStr(Math.Round(k1, 2)), "")
                End If
            ElseIf Ned > 0 Then
                ' Example: NEd_Check 350 and AEd_check 1000 give 1 - 350/3500 = 0.9. The report
                ' shows the value before the zero floor, so a large force can report a negative k1
                ' while 0 is used.
                k1 = 1 - Math.Abs(NEd_Check) / (3.5 * AEd_check)
                If showReport = True Then
                    ReportLine.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText, "k1", "", "", "", "Abs(Ned)", "", "0.25*Af*fyk", "", CStr(Math.Round(k1, 2)), "")
                End If
                k1 = Math.Max(k1, 0)
            Else
                ' Example: NEd_Check 1400 and AEd_check 1000 give 1 + 1400/14000 = 1.1; this
                ' branch has no upper cap.
                k1 = 1 + Math.Abs(NEd_Check) / (14 * AEd_check)
                If showReport = True Then
                    ReportLine.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText, "k1", "", "", "", "Abs(Ned)", "", "4*Ac*fyk", "", CStr(Math.Round(k1, 2)), "")
                End If
            End If

            k3 = 1
            If showReport = True Then
                ReportLine.Add_SimpleEqual(GeometryHelpers.CaptionText, "", CStr(Math.Round(k3, 2)), "")
            End If

            ' The strength is converted with paramx, capped at 64, cube-rooted and converted back
            ' by 1/paramx; with paramx 1, strength 32 gives 3.175 and strength 80 gives 64^(1/3) =
            ' 4.
            fcv = Math.Min(obj.ConcreteStrength * paramx, 64) ^ (1 / 3)
            fcv *= 1 / paramx

            ' Non-type-6 sections take tension steel from the side supp selects; Type 6 always
            ' uses the first bottom layer.
            If obj.Type <> 6 Then
                If supp = True Then
                    Ast = obj.RSbot(1).Bar.SteelArea * obj.RSbot(1).Position2
                Else
                    Ast = obj.RStop(1).Bar.SteelArea * obj.RStop(1).Position2
                End If
            Else
                Ast = obj.RSbot(1).Bar.SteelArea * obj.RSbot(1).Position2
            End If

            ' Ast / VRdc_area is the steel ratio against the area chosen above, and its cube root
            ' scales the whole product.
            AS_BeamConcreteShearStrength = VRds_factor * k1 * k3 * obj.WebThickness * d0 * fcv * ops.Ratio * (Ast / VRdc_area) ^ (1 / 3)

            If showReport = True Then
                ReportLine.Add_SimpleEqual("", "VRd", CStr(Math.Round(AS_BeamConcreteShearStrength, 2)), ops.Material)
            End If

        End Function

    End Class

End Module
