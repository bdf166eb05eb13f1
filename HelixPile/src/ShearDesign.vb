Partial Module ShearDesign
    ''' <summary>
    ''' Holds the shared state of the shear design module and the setup that runs before shear
    ''' checks. This includes the single ShearCalculator in DesignState and the IsActive switch
    ''' tested by the shear routines before they add formula lines. It also covers unit conversion
    ''' across all stored collections, default project creation, loading of localized labels, and
    ''' copying library sections into elements with code-based design strengths. The
    ''' Pass_Sections_to_* methods read SlabDesign.MaterialCodes at BarCount3, which
    ''' PassConcreteCodeSettings sets, so the code settings have to be passed first.
    ''' CreateDefaultProject copies BeamLabel, SlabLabel and CodeLabel into other fields, so those
    ''' copies are empty unless Public_String_Localization ran before it.
    ''' </summary>
    Public DesignState As New ShearCalculator()
    ''' <summary>
    ''' IsActive starts True; text appended to report strings does not depend on it, only the
    ''' builder lines do.
    ''' </summary>
    Public IsActive As Boolean = (True)
    Public Const ModeNone As Integer = (0)
    Public Const ModeFirst As Integer = (1)
    Public Const ModeSecond As Integer = (2)
    Public Const ModeThird As Integer = (3)
    Public Const ModeFourth As Integer = (4)
    Public Const ModeFifth As Integer = (5)
    Public Const ModeSixth As Integer = (6)
    Public Const ModeSeventh As Integer = (7)
    Public Const ModeEighth As Integer = (8)
    Public Const ModeNinth As Integer = (9)
    Public Const ModeTenth As Integer = (10)

    ''' <summary>
    ''' Applies a unit change to every stored collection in turn: both section lists, slabs, the two
    ''' bar-size lists, grades, element details and slab writers. For primary and secondary sections
    ''' only, when IfFlipZLocalAxes is True, each section is also matched to the closest bars of
    ''' CountryLookup.Rebars() using DesignState.ClosestBarIndex, after its own units have been
    ''' changed.
    ''' </summary>
    Public Sub ModifyUnits_RcSolver(ByRef Units As UnitConversions.UnitConversion, ByRef IsDefaultBS As Boolean, ByVal IfFlipZLocalAxes As Boolean)
        For Each element As SectionModule.ConcreteSection In SectionModule.PrimarySections
            element.ModifyUnits(Units, IsDefaultBS)
            If IfFlipZLocalAxes Then
                element.PassClosestUSbars(CountryLookup.Rebars(), DesignState.ClosestBarIndex)
            End If
        Next
        For Each element As SectionModule.ConcreteSection In SectionModule.SecondarySections
            element.ModifyUnits(Units, IsDefaultBS)
            If IfFlipZLocalAxes Then
                element.PassClosestUSbars(CountryLookup.Rebars(), DesignState.ClosestBarIndex)
            End If
        Next
        For Each element As SlabReinforcement.Slab In SlabReinforcement.Slabs
            element.ModifyUnits(Units, IsDefaultBS)
        Next
        For Each element As SectionXmlHelper.ConcreteElement In SectionModule.BarSizes
            element.ModifyUnits(Units, IsDefaultBS)
        Next
        For Each element As SectionXmlHelper.ConcreteElement In SectionModule.BarSizesMetric
            element.ModifyUnits(Units, IsDefaultBS)
        Next
        For Each element As JointStore.Joint In SectionModule.ConcreteGrades
            element.ModifyUnits(Units, IsDefaultBS)
        Next
        For Each element As SlabReinforcement.SlabPoint In SectionModule.ElementDetails
            element.ModifyUnits(Units, IsDefaultBS)
        Next
        For Each element As SlabReinforcement.RcSlab In SlabReinforcement.SlabWriters
            element.ModifyUnits(Units, IsDefaultBS)
        Next
    End Sub

    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Starts at a resource integer and is read through DesignState by ModifyUnits_RcSolver
        ''' when sections are matched to bars.
        ''' </summary>
        Public ClosestBarIndex As Integer = BinaryResources.GetInt(3)

        Public IsEnabled As Boolean = (False)
        Public IsSeismic As Boolean = (False)
        Public BarCount2 As Integer = (1)


        Public Description As String
        Public Const Bearing As Integer = (5)

        Public Label As String = ""

        Public UnitsText As String = ""

        Public RoundingDigits As String = ""

        Public RoundingFormat As String = ""

        Public HeaderText As String = ""

        Public FooterText As String = ""

        Public ReportText As String = ""

        Public CodeLabel As String = ""
        Public DisplayMode As Integer
        Public Code_Selected As Integer 'design method of the selected concrete code (ACI, EC2)
        Public CurrentConcreteCode As Integer 'index of the concrete code
        Public TS As Integer 'rebar size standard
        Public Code As Integer 'rebar mode

        Public Const ConcreteEC2 As Integer = (0)
        Public Const CodeOption1 As Integer = (1)
        Public Const CodeOption2 As Integer = (2)
        Public Const CodeOption3 As Integer = (3)
        Public Const CodeOption4 As Integer = (4)
        Public Const ConcreteModel As Integer = (0)
        Public Const ConcreteAndRebarModel As Integer = (1)
        Public Const BuckleRestrained As Integer = (2)
        Public UseLocalUnits As Boolean
        Public DampingValue As Double
        Public MinReinfOption As Integer
        Public ConcreteStrengthValue As Double
        Public Const LevelZero As Integer = (0)
        Public Const LevelOne As Integer = (1)
        Public Const LevelTwo As Integer = (2)
        Public Const LevelThree As Integer = (3)
        Public Const LevelFour As Integer = (4)
        Public Const AxialRebar As Double = (3)
        Public Const Stirrups As Double = (4)
        Public Const PunchingBottom As Double = (5)
        Public Const PunchingTop As Double = (6)
        Public Const ExtraRebar As Double = (7)
        Public SpectrumB As Integer
        Public Const LambdaNone As Integer = (0)
        Public Const Lambda As Integer = (1)
        Public SteelStrengthValue As Double
        Public StrengthOption As Integer
        Public Const RatioLow As Double = (0.16)
        Public Const RatioMid As Double = (0.24)
        Public Const RatioHigh As Double = (0.36)
        Public Const ConcretePrecastFib As Integer = (0)
        Public Const ConcretePrecastRusso As Integer = (1)
        Public Const ConcretePrecastSAP2000 As Integer = (2)
        Public FootingEqDepthMethod As Integer
        Public Const RegularBeamColumns As Integer = (0)
        Public Const PanelJoints As Integer = (1)
        Public Const PanelBeamSlab As Integer = (2)
        Public Const ImportedFromSector As Integer = (3)
        Public Const ImportedFromBeamColumn As Integer = (4)
        Public DiagramCombineFactors As Integer
        Public ImportBeamColumnAxial As Boolean

        Public AllowOverrideOfAxialForces As Boolean

        Public LastStatus As Integer

        Public Const AlignFirst As Integer = (0)
        Public Const AlignSecond As Integer = (1)
        Public Const AlignCenter As Integer = (2)

        Public BeamLabel As String = ""

        Public ColumnLabel As String = ""

        Public Caption1 As String = ""

        Public Caption2 As String = ""

        Public Const SlotIndex0 As Integer = (0)
        Public Const SlotIndex1 As Integer = (1)
        Public Const SlotIndex2 As Integer = (2)
        Public Const SlotIndex3 As Integer = (3)
        Public Const SlotIndex4 As Integer = (4)
        Public Const SlotIndex5 As Integer = (5)
        Public Const SlotIndex6 As Integer = (6)
        Public Const SlotIndex7 As Integer = (7)
        Public Const SlotIndex8 As Integer = (8)
        Public Const SlotIndex9 As Integer = (9)
        Public Const SlotIndex10 As Integer = (10)
        Public Const SlotIndex12 As Integer = (12)
        Public Const SlotIndex13 As Integer = (13)
        Public Const SlotIndex29 As Integer = (29)
        Public Const SlotIndex30 As Integer = (30)
        Public Const SlotIndex31 As Integer = (31)
        Public ActiveSlot As Integer

        Public SlabLabel As String = ""

        Public WallLabel As String = ""

        Public Caption3 As String = ""

        Public Caption4 As String = ""

        Public Caption5 As String = ""

        Public Notes As String = ""

        Public Caption6 As String = ""

        Public Caption7 As String = ""

        Public Caption8 As String = ""

        Public Caption9 As String = ""

        Public Caption10 As String = ""

        Public ReportTitle As String = ""

        Public Caption11 As String = ""

        Public Caption12 As String = ""

        Public Caption13 As String = ""

        Public Caption14 As String = ""

        Public Caption15 As String = ""

        Public Caption16 As String = ""

        Public Caption17 As String = ""
        Public ColumnsVr As Integer = (0)
        Public BeamsVr As Integer = (0)
        Public SlabsVr As Integer = (0)
        Public JointsVr As Integer = (0)
        Public NodesVr As Integer = (0)
        Public SectorsVr As Integer = (0)
        Public Const OutputTabular As Integer = (0)
        Public Const OutputFullScreen As Integer = (1)
        Public Const ResultOption0 As Integer = (0)
        Public Const ResultOption1 As Integer = (1)
        Public Const ResultOption2 As Integer = (2)
        Public Const ShearForce2 As Integer = (3)
        Public Const ShearForce3 As Integer = (4)
        Public Const AbsShearForce2 As Integer = (5)
        Public Const AbsShearForce3 As Integer = (6)
        Public Const AbsTorsionalMoment As Integer = (7)
        Public Const ResultOption8 As Integer = (8)
        Public Const ResultOption9 As Integer = (9)
        Public Const ResultOption10 As Integer = (10)

        Public CalculationLog As String

        Public ResultLog As String

        Public ReportPrimary As String

        Public ReportCritical As String

        Public ReportSecondary As String

        Public ShearReport As String

        ''' <summary>
        ''' Both safety factors take resource values when the calculator is constructed.
        ''' </summary>
        Public SafetyFactorA As Double = BinaryResources.GetDouble(101)
        Public SafetyFactorB As Double = BinaryResources.GetDouble(85)
        Public Const AlternateMode As Integer = (1)
        Public DefaultSuffix As String
        Public Const StandardRule As Integer = (0)
        Public Const EC8Rule As Integer = (1)
        Public IsCalculated As Boolean = (False)

        ''' <summary>
        ''' Maps the concrete code to LastStatus: GetInt(3) for ACI, 0 for EC2, and also 0 when
        ''' neither flag is set, because the local starts at 0. ACI wins if both flags are set.
        ''' N_Type goes to BarCount3, the index each Pass_Sections_to_* method uses into
        ''' SlabDesign.MaterialCodes.
        ''' </summary>
        Public Sub PassConcreteCodeSettings(ByRef N_Conc As ConcreteCodeDefaults.ConcreteCode, ByRef N_Type As Integer)


            Dim N_ConcreteCode As Integer
            If N_Conc.IsACI Then
                N_ConcreteCode = BinaryResources.GetInt(3)
            ElseIf N_Conc.IsEC2 Then
                N_ConcreteCode = 0
            End If
            LastStatus = N_ConcreteCode
            BarCount3 = N_Type
        End Sub
        ''' <summary>
        ''' Resets the project to defaults in a fixed order: code defaults and materials first, then
        ''' metric rebars, then the default beam and column sections built from ModelSteel's
        ''' Concrete and RebarSteel after SetDefaultMaterials has received ModelSteel, then slabs,
        ''' element lists, joints and nodes, and finally the scalar settings.
        ''' </summary>
        Public Sub CreateDefaultProject(ByRef ColId As Integer, ByRef ModelSteel As CountryLookup.ProjectModel)


            ConcreteCodeDefaults.SetDefaultConcreteCodes()
            MaterialRoutines.SetDefaultMaterials(ColId, ModelSteel)


            SlabDesign.SetUpMETRICrebars(CountryLookup.Rebars(), ColId)

            Dim N_TypeIntegerSeries = 1
            ' This section of type 1 is created only to call the default-setting methods, which
            ' fill the PrimarySections and SecondarySections arrays passed in.
            Dim defaultSection As New SectionModule.ConcreteSection(N_TypeIntegerSeries)


            defaultSection.SetDefaultConcreteSections_for_Beams(SectionModule.PrimarySections, ModelSteel.Concrete, ModelSteel.RebarSteel)
            defaultSection.SetDefaultConcreteSections_for_Columns(SectionModule.SecondarySections, ModelSteel.Concrete, ModelSteel.RebarSteel)

            Dim theNewSection As New SlabReinforcement.Slab()
            theNewSection.SetDefaultSlabSectionsRC(SlabReinforcement.Slabs)
            ' The element lists are filled using the current BeamsVr and ColumnsVr counters, which
            ' start at 0.
            SetDefaultBeams(SectionModule.BarSizes, BeamsVr)
            SetDefaultColumns(SectionModule.BarSizesMetric, ColumnsVr)
            Dim theNewSlab As New SlabReinforcement.RcSlab()
            theNewSlab.SetDefaultSlabs(SlabReinforcement.SlabWriters, SlabsVr)
            SlabReinforcement.SetDefaultSlabReinfStrings(SlabReinforcement.DefaultReinfStrings)
            SetDefaultJoints(SectionModule.ConcreteGrades, 0)
            SetDefaultProjectNodes(SectionModule.ElementDetails, 0)
            FootingEqDepthMethod = 0
            LastStatus = 0
            ' BarSize, BarSpacing and Description receive the label strings as they stand at this
            ' moment; without a prior Public_String_Localization call they are empty strings.
            BarSize = BeamLabel
            ActiveSlot = BinaryResources.GetInt(67)
            BarSpacing = SlabLabel
            ImportBeamColumnAxial = False : AllowOverrideOfAxialForces = False
            DiagramCombineFactors = 0
            BarCount = 0
            UseLocalUnits = True : IsEnabled = False
            Depth = BinaryResources.GetDouble(9)
            Depth2 = BinaryResources.GetDouble(IndexSeventeen)
            Width = BinaryResources.GetDouble(IndexSeventeen)
            DisplayMode = 0
            StrengthOption = 0
            SteelStrengthValue = BinaryResources.GetDouble(460)
            MinReinfOption = 0
            ConcreteStrengthValue = BinaryResources.GetDouble(43)
            ' DampingValue is derived from ConcreteStrengthValue, so that assignment must come
            ' first.
            DampingValue = Return_damping_EC8(ConcreteStrengthValue)
            Depth3 = BinaryResources.GetInt(45)
            Description = CodeLabel
            SpectrumB = 0
        End Sub
        ''' <summary>
        ''' Loads every display caption from the configuration text table by resource index, both
        ''' for this calculator and for the shared SlabReinforcement texts; the fields keep whatever
        ''' strings were loaded until it is called again.
        ''' </summary>
        Public Sub Public_String_Localization()

            Label = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2120))
            UnitsText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2801))
            RoundingDigits = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2802))
            RoundingFormat = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1365))
            HeaderText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1364))
            FooterText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2803))
            ReportText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2804))
            CodeLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2269))
            BeamLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2319))
            ColumnLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2069))
            SlabLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2102))
            WallLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1568))
            Caption3 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2805))
            Caption4 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2118))
            Caption5 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1366))
            Notes = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2806))
            Caption6 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2318))
            Caption7 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2632))
            Caption8 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(910))
            SlabReinforcement.DefaultOcoLabel = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2807))
            SlabReinforcement.NoteText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2808))
            SlabReinforcement.TitleText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2809))
            SlabReinforcement.HeaderText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2810))
            SlabReinforcement.FooterText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2281))
            SlabReinforcement.PrefixText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1362))
            SlabReinforcement.SuffixText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2811))
            SlabReinforcement.SeparatorText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2613))
            SlabReinforcement.ColumnText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2812))
            SlabReinforcement.RowText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2813))
            SlabReinforcement.EmptyText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2814))
            SlabReinforcement.FormatText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2815))
            SlabReinforcement.MarkerText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2816))
            SlabReinforcement.CaptionText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2631))
            SlabReinforcement.ValueText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(1692))
            SlabReinforcement.LabelText = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2817))

        End Sub
        ''' <summary>
        ''' Clamps the element's MaterialIndex to the last valid section and writes it back before
        ''' copying. Type 0 elements take PrimarySections as beams, type 1 elements take
        ''' SecondarySections as columns, and any other type is left untouched.
        ''' </summary>
        Public Sub Pass_Sections_used_to_Elements(ByRef KBElement As SectionXmlHelper.ConcreteElement, ByRef kprj As ProjectInfoHelper.ProjectInfo2)
            Select Case KBElement.Type
                Case 0
                    ' E.g. index 7 with five sections (upper bound 4) becomes 4; an index below 0
                    ' is not raised by Math.Min.
                    KBElement.MaterialIndex = Math.Min(KBElement.MaterialIndex, SectionModule.PrimarySections.GetUpperBound(0))
                    Pass_Sections_to_Beams(KBElement, KBElement.MaterialIndex, SectionModule.PrimarySections, kprj)
                Case 1
                    KBElement.MaterialIndex = Math.Min(KBElement.MaterialIndex, SectionModule.SecondarySections.GetUpperBound(0))

                    Pass_Sections_to_Columns(KBElement, KBElement.MaterialIndex, SectionModule.SecondarySections, kprj)
            End Select
        End Sub
        ''' <summary>
        ''' Rebuilds the member's ConcreteSections array and fills each slot with a new section
        ''' copied from sections(sectionIndex). It then sets each slot's design concrete strength
        ''' and design steel yield from the source strengths and the material code chosen by
        ''' BarCount3.
        ''' </summary>
        Public Sub Pass_Sections_to_Beams(ByRef KBMember As SectionXmlHelper.ConcreteElement, ByRef sectionIndex As Integer, ByRef sections() As SectionModule.ConcreteSection, ByRef kprj As ProjectInfoHelper.ProjectInfo2)
            ' Fck, Fck1 and Fck2 hold the code's gConc, TensionStrength and ShearLimit, passed to
            ' Return_Fcd in that order.
            Dim Fck As Double = SlabDesign.MaterialCodes(BarCount3).gConc
            Dim Fck1 As Double = SlabDesign.MaterialCodes(BarCount3).TensionStrength
            Dim Fck2 As Double = SlabDesign.MaterialCodes(BarCount3).ShearLimit
            Dim gSteel As Double = SlabDesign.MaterialCodes(BarCount3).gSteel
            ' ReDim without Preserve discards any sections the element held before; the array size
            ' and the loop bound both come from BinaryResources, and the loop needs the bound to
            ' stay within the array.
            ReDim KBMember.ConcreteSections(BinaryResources.GetInt(2) - 1)

            For jt As Integer = 0 To BinaryResources.GetInt(3)
                KBMember.ConcreteSections(jt) = New SectionModule.ConcreteSection(0)
                SectionModule.CopySections(sections(sectionIndex), KBMember.ConcreteSections(jt))
                KBMember.ConcreteSections(jt).ConcreteDesignStrength = Return_Fcd(sections(sectionIndex).ConcreteStrength, Fck, Fck1, Fck2)
                KBMember.ConcreteSections(jt).DesignSteelYield = Return_Fyd(SlabDesign.MaterialCodes(BarCount3), sections(sectionIndex).SteelYieldStrength, gSteel, kprj)
            Next
        End Sub
        ''' <summary>
        ''' Column version: new sections are created with type 1, and the loop fills slots 0 and 1.
        ''' </summary>
        Public Sub Pass_Sections_to_Columns(ByRef KBMember As SectionXmlHelper.ConcreteElement, ByRef sectionIndex As Integer, ByRef sections() As SectionModule.ConcreteSection, ByRef kprj As ProjectInfoHelper.ProjectInfo2)
            Dim Fck As Double = SlabDesign.MaterialCodes(BarCount3).gConc
            Dim Fck1 As Double = SlabDesign.MaterialCodes(BarCount3).TensionStrength
            Dim Fck2 As Double = SlabDesign.MaterialCodes(BarCount3).ShearLimit
            Dim gSteel As Double = SlabDesign.MaterialCodes(BarCount3).gSteel
            ' Slots beyond index 1, if the resource size makes any, stay Nothing.
            ReDim KBMember.ConcreteSections(BinaryResources.GetInt(3) - 1)

            For jt As Integer = 0 To 1
                KBMember.ConcreteSections(jt) = New SectionModule.ConcreteSection(1)
                SectionModule.CopySections(sections(sectionIndex), KBMember.ConcreteSections(jt))
                KBMember.ConcreteSections(jt).ConcreteDesignStrength = Return_Fcd(sections(sectionIndex).ConcreteStrength, Fck, Fck1, Fck2)
                KBMember.ConcreteSections(jt).DesignSteelYield = Return_Fyd(SlabDesign.MaterialCodes(BarCount3), sections(sectionIndex).SteelYieldStrength, gSteel, kprj)
            Next
        End Sub
        ''' <summary>
        ''' Slab version: it copies a Slab template into each entry of the slab's Sections array.
        ''' Return_Fcd_Slab and Return_Fyd_slab receive the slab and the slot index instead of a
        ''' section. The kprj argument here is a FractionBuilder, not project info.
        ''' </summary>
        Public Sub Pass_Sections_to_Slabs(ByRef KBMember As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef sections() As SlabReinforcement.Slab, ByRef kprj As FormulaFormatting.FractionBuilder)
            Dim Fck As Double = SlabDesign.MaterialCodes(BarCount3).gConc
            Dim Fck1 As Double = SlabDesign.MaterialCodes(BarCount3).TensionStrength
            Dim Fck2 As Double = SlabDesign.MaterialCodes(BarCount3).ShearLimit
            Dim gSteel As Double = SlabDesign.MaterialCodes(BarCount3).gSteel
            ReDim KBMember.Sections(BinaryResources.GetInt(IndexSixteen) - 1)

            For jt As Integer = 0 To BinaryResources.GetInt(IndexFifteen)
                KBMember.Sections(jt) = New SlabReinforcement.Slab()
                SlabReinforcement.Copy_Slab_Sections(sections(sectionIndex), KBMember.Sections(jt))
                KBMember.Sections(jt).DesignConcreteStrength = Return_Fcd_Slab(KBMember, jt, Fck, Fck1, Fck2)
                KBMember.Sections(jt).DesignSteelYield = Return_Fyd_slab(KBMember, jt, gSteel, kprj)
            Next
        End Sub
        Public Sub Pass_Sections_used_to_Slabs(ByRef KBMember As SlabReinforcement.RcSlab, ByRef kprj As FormulaFormatting.FractionBuilder)
            ' Clamps the slab's Group to the last index of SlabReinforcement.Slabs and stores it
            ' back before copying, as is done for elements.
            KBMember.Group = Math.Min(KBMember.Group, SlabReinforcement.Slabs.GetUpperBound(0))

            Pass_Sections_to_Slabs(KBMember, KBMember.Group, SlabReinforcement.Slabs, kprj)
        End Sub
        ''' <summary>
        ''' Gives the member one new SectionState per concrete section, so ConcreteSections must
        ''' already be allocated, as Pass_Sections_to_Beams or Pass_Sections_to_Columns do.
        ''' </summary>
        Public Sub Generate_DetailedSections(ByRef KBMember As SectionXmlHelper.ConcreteElement, ByRef sections() As SectionModule.ConcreteSection)

            ' If ConcreteSections is Nothing this call throws a NullReferenceException; otherwise
            ' any earlier DetailedSections are replaced by the ReDim.
            Dim Uba As Integer = KBMember.ConcreteSections.GetUpperBound(0)
            ReDim KBMember.DetailedSections(Uba)
            For jt As Integer = 0 To Uba
                KBMember.DetailedSections(jt) = New SectionAnalysis.SectionState
            Next
        End Sub
        ''' <summary>
        ''' Slab counterpart: BarGroups gets one new SectionState for each entry in Sections,
        ''' replacing any earlier groups.
        ''' </summary>
        Public Sub Generate_DetailedSections_slab(ByRef KBMember As SlabReinforcement.RcSlab, ByRef sections() As SlabReinforcement.Slab)

            Dim Uba As Integer = KBMember.Sections.GetUpperBound(0)
            ReDim KBMember.BarGroups(Uba)
            For jt As Integer = 0 To Uba
                KBMember.BarGroups(jt) = New SectionAnalysis.SectionState
            Next
        End Sub
        ''' <summary>
        ''' Returns the code's ShearLimit value as kt.
        ''' </summary>
        Public Function Return_kt(ByRef kprj As ProjectInfoHelper.ProjectInfo2, ByRef KccE As ConcreteCodeDefaults.ConcreteCode) As Double

            Return KccE.ShearLimit

        End Function
        ''' <summary>
        ''' The threshold 3.2 is inclusive: a gw of exactly 3.2 counts as top reinforcement.
        ''' </summary>
        Public Function Get_If_Top_Reinforcement(ByRef gw As Double) As Boolean
            If gw >= 3.2 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Converts the section strength to the unit at table index 1 with the DensityFactor ratio,
        ''' adds a resource constant there, and converts back; for UnitSystem 2 both ratios are 1,
        ''' so the result is the strength plus that constant.
        ''' </summary>
        Public Function Return_Fcm(ByRef kbm As SectionModule.ConcreteSection, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double


            Return ((kbm.ConcreteStrength * UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(1).DensityFactor) + BinaryResources.GetDouble(93)) * (UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor)

        End Function

        ''' <summary>
        ''' Return_FcKsi and Return_FcFromMPA both multiply by table(1) over the project entry, so
        ''' they return identical values; Return_FcMPA and Return_FcToKsi apply the inverse ratio
        ''' and undo them.
        ''' </summary>
        Public Shared Function Return_FcKsi(ByRef KEM_MPA_N As Double, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double
            Return KEM_MPA_N * UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor

        End Function
        ''' <summary>
        ''' E.g. with a project DensityFactor of 2 and a table(1) factor of 1, a value of 10 becomes
        ''' 20 here and 5 in Return_FcKsi.
        ''' </summary>
        Public Shared Function Return_FcMPA(ByRef KEM_MPA_N As Double, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double
            Return KEM_MPA_N * UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(1).DensityFactor

        End Function
        Public Shared Function Return_FcFromMPA(ByRef KEM_MPA_N As Double, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double
            Return KEM_MPA_N * UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor
        End Function
        Public Function Return_FcToKsi(ByRef KEM_Any_Unit_N As Double, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double
            Return KEM_Any_Unit_N * UnitConversions.MaterialTable(kprj.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(1).DensityFactor
        End Function
        ''' <summary>
        ''' Computes the mean tensile strength with one of two formulas chosen by the strength in
        ''' table-1 units, then converts the result to project units and rounds it.
        ''' </summary>
        Public Function Return_Fctm(ByRef MEMBER_N As SectionModule.ConcreteSection, ByRef NPROJECT As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fck_n As Double = (MEMBER_N.ConcreteStrength * UnitConversions.MaterialTable(NPROJECT.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(1).DensityFactor)
            Dim fcm As Double = Return_Fcm(MEMBER_N, NPROJECT)
            ' Return_Fcm already returns project units, so this line converts fcm into table-1
            ' units for the logarithmic formula.
            fcm = fcm * UnitConversions.MaterialTable(NPROJECT.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(1).DensityFactor
            Dim fctm As Double
            ' The choice compares the converted fck_n with a resource limit; values at or above
            ' the limit take the logarithmic branch.
            If fck_n < BinaryResources.GetDouble(87) Then
                ' The power law is applied to the section's stored ConcreteStrength with a
                ' resource coefficient and exponent.
                fctm = BinaryResources.GetDouble(5) * MEMBER_N.ConcreteStrength ^ BinaryResources.GetDouble(431)
            Else
                fctm = BinaryResources.GetDouble(IndexNineteen) * Math.Log(BinaryResources.GetDouble(9) + fcm / BinaryResources.GetDouble(85))
            End If


            ' Both branches end here, so the result is treated as table-1 units and converted to
            ' project units before rounding to GetInt(2) digits.
            fctm = fctm * UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(NPROJECT.UnitSystem - 1).DensityFactor
            fctm = Math.Round(fctm, BinaryResources.GetInt(2))
            Return fctm
        End Function
        ''' <summary>
        ''' A FlangeWidth of exactly 8 is overwritten with WebThickness on the passed section
        ''' itself, so the change persists for the caller.
        ''' </summary>
        Public Function Return_b(ByRef MB_N As SectionModule.ConcreteSection, ByRef If_T_Reinf As Boolean) As Double
            If MB_N.FlangeWidth = 8 Then
                MB_N.FlangeWidth = MB_N.WebThickness
            End If
            Dim bValue As Double
            ' With If_T_Reinf False, types 0, 1 and 3 return FlangeWidth and type 2 returns
            ' WebThickness; any other type returns 0.
            Select Case MB_N.Type
                Case 0, 1, 3
                    Select Case If_T_Reinf
                        Case True
                            If If_T_Reinf = 0 Then
                                bValue = MB_N.WebThickness
                            End If
                        Case False
                            bValue = MB_N.FlangeWidth
                    End Select
                Case 2
                    Select Case If_T_Reinf
                        Case True
                            If If_T_Reinf = 0 Then
                                bValue = MB_N.FlangeWidth
                            End If
                        Case False
                            bValue = MB_N.WebThickness
                    End Select
            End Select
            Return bValue
        End Function
        ''' <summary>
        ''' Design concrete strength is eta times alpha_cc times the section strength over gamma_Mc,
        ''' rounded; e.g. 1.0 × 0.85 × 30 / 1.5 = 17.
        ''' </summary>
        Public Function Return_Fcd(ByRef ConcreteC As SectionModule.ConcreteSection, ByRef gamma_Mc As Double, ByRef alpha_cc As Double, ByRef eta_Ec2_Alpha_1 As Double) As Double
            Dim Value = eta_Ec2_Alpha_1 * alpha_cc * ConcreteC.ConcreteStrength / gamma_Mc
            Return Math.Round(Value, BinaryResources.GetInt(2))
        End Function
        ''' <summary>
        ''' This overload also writes the value to kst as a fraction line with the project's Solvent
        ''' unit, and does so whether or not IsActive is set.
        ''' </summary>
        Public Function Return_Fcd(ByRef ConcreteC As SectionModule.ConcreteSection, ByRef gamma_Mc As Double, ByRef alpha_cc As Double, ByRef eta_Ec2_Alpha_1 As Double, ByRef kst As FormulaFormatting.FractionBuilder, ByRef kprj As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Value = eta_Ec2_Alpha_1 * alpha_cc * ConcreteC.ConcreteStrength / gamma_Mc
            ' The returned value is rounded to GetInt(IndexFifteen) digits while the displayed one
            ' is rounded to GetInt(2), so the report and the return value can differ.
            Value = Math.Round(Value, BinaryResources.GetInt(IndexFifteen))
            kst.Add_FractionTwoByOne("", "", "=", "", "", "", "", "", GeometryHelpers.ConfigTextNine, "", "", CStr(Math.Round(Value, BinaryResources.GetInt(2))), kprj.Solvent)
            Return Value
        End Function
    End Class
End Module
