Imports System.Math

Partial Module SummaryTableBuilder
    ''' <summary>
    ''' Redesigns one wall section and returns the new Wall, or Nothing when no section is found. It
    ''' first finds the governing sections and their load results. If the critical modified section
    ''' uses reinforced concrete, it designs its first diaphragm. Otherwise it picks the critical
    ''' steel section, builds one factored load from whichever side has the larger stress check, and
    ''' sends it to the sheet pile, timber, beam or pipe optimiser according to the wall type. Each
    ''' outcome is appended to LogString. Project.AnalysisSettings is also changed, because the bar
    ''' limits are resolved again below.
    ''' </summary>
    Public Function RedesignWallNewSingleDS(ByRef No As Integer, ByRef Force As Integer,
                                          ByRef UseCriticalReaction As Boolean, ByRef CharaterGroup As Integer,
                                          ByRef Project As DesignSection, ByRef ShowMessages As Boolean,
                                          ByRef LogString As String, ByRef GF As ProjectModel,
                                          ByRef ShowOptimizerMessages As Boolean, ByVal Optimize As Integer) As Wall
        '
        Dim MessageString As String = ""
        Dim S As String = ""
        Dim ListOfMir As New List(Of Integer)
        Dim ListOfMirFlags As New List(Of Boolean)
        Dim SX, SXX As String
        Dim UseConcrete As Boolean = CByte(BinaryResources.GetInt(1)) <> 0
        ' OptimalWall is the working copy that each branch fills and changes. It is returned only
        ' when SectionFound is True, so a partly edited wall never reaches the caller.
        Dim OptimalWall As New Wall
        Dim I, j, K As Integer
        ' SectionFound alone decides the return value and whether lagging is optimised at the end.
        ' Branches that never assign it leave it False, which makes the function return Nothing.
        ' These include the concrete path when SeismicIndex has more than one element, and the
        ' empty wall-type case.
        Dim SectionFound As Boolean
        Dim UseDoubleAngle As Boolean
        Dim Lplus, Lminus As Double
        Dim CorrosionLoss As Double
        Dim WallNo As Integer

        Dim MaxRatio, MaxRatio2 As Double
        Dim CriticalSectionUnmodded, CriticalSectionModded, CriticalLoadCase, CriticalElevation As Integer
        Dim CriticalFlag, Disp As Boolean
        ' The ByRef outputs set everything that follows. CriticalSectionUnmodded and
        ' CriticalSectionModded choose the sections whose results and descriptions are used below.
        ' The other outputs are filled but not read again in this method.
        DetermineCriticalWallOrWallementSingleDS(No, UseCriticalReaction, CharaterGroup, Project, ListOfMir, ListOfMirFlags,
                                                 MaxRatio, CriticalSectionUnmodded, CriticalFlag, CriticalLoadCase, MaxRatio2,
                                                 CriticalSectionModded, Disp, CriticalElevation)

        Dim LCCsettings As New ShearCalculator
        'Hold Original User Defined Codes
        Dim TempCodes As SoilCodeSet
        Dim FS_STR_Wall As Double
        ' TempCodes is a scratch object. Each Return_TempUserCode call below overwrites it for one
        ' load case, so its contents only hold until the next call.
        TempCodes = New SoilCodeSet(BinaryResources.GetInt(1))
        ' FS_STR_Wall starts at the default from BinaryResources.GetDouble(9). Every load block
        ' below resets it to this default before applying any override, so a factor from one case
        ' does not carry into the next.
        FS_STR_Wall = BinaryResources.GetDouble(9)

        RETURN_WallStringSTR(CType(Project.GetWallSection(CriticalSectionUnmodded, GF), Wall), TextDecoder.Decode("", 59962),
                             Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSectionUnmodded,
                             BinaryResources.GetInt(0) <> 0, GF)
        ' SX holds the description of the critical modified section before redesign. Every success
        ' message below puts it first, so the message shows the old section and then the new one.
        SX = RETURN_WallStringSTR(CType(Project.GetWallSection(CriticalSectionModded, GF), Wall), TextDecoder.Decode("", 59962),
                                  Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSectionModded,
                                  BinaryResources.GetInt(0) <> 0, GF)

        Dim IsRConcreteLagging As Boolean
        Dim RConcreteThickness As Double
        ' The concrete-or-steel decision is made here from the critical modified section, and it
        ' replaces the value UseConcrete was given when declared.
        UseConcrete = WallUsesRConcrete(CType(Project.GetWallSection(CriticalSectionModded, GF), Wall), IsRConcreteLagging, RConcreteThickness, Project.ProjectInfo)

        Dim MuPlus(), MuMinus(), PuPlus(), PuMinus() As Double
        Dim ElevMinus(), ElevPlus(), CaseMinus(), CasePlus(), SeismicIndex() As Integer
        ' This fills the plus and minus moment, axial, elevation and case arrays for the modified
        ' section. The code below reads only the entry at index BinaryResources.GetInt(1) of each
        ' array as the governing value.
        Redesign_Wall_DetCriticalFull(Project.Walls(CriticalSectionModded).Settings, Project, MuPlus, MuMinus, PuPlus, PuMinus,
                                      ElevMinus, ElevPlus, CaseMinus, CasePlus, SeismicIndex, CriticalSectionModded,
                                      CType(Project.GetWallSection(CriticalSectionModded, GF), Wall), GF.GeneralInfo)

        ' With multiple codes in use, j takes the CodeIndex of the first included code and the
        ' loop stops there. With none included, or multiple codes off, j keeps its default of 0. j
        ' is the code index passed to every Return_TempUserCode call.
        If Project.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
            For I = BinaryResources.GetInt(1) To Project.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Project.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).Mult_CodesIsIncluded(I) Then
                    j = Project.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode(I).CodeIndex
                    Exit For
                End If
            Next
        End If
        '
        If UseConcrete Then
            ' The concrete code settings must be passed to LCCsettings before
            ' OptimizeConcreteSection runs, because the optimiser uses that same instance.
            LCCsettings.PassConcreteCodeSettings(SlabDesign.MaterialCodes(Project.ConcCodeIndex), Project.ConcCodeIndex)
            '
            Dim fs() As Double = New Double(BinaryResources.GetInt(3) - 1) {}
            Dim BgForces() As BeamLoad = New BeamLoad(BinaryResources.GetInt(3) - 1) {}
            ' The dummy arrays take the outputs that are not wanted from each of the next two
            ' calls. The minus-side arrays therefore come from the modified section and the
            ' plus-side arrays from the unmodified section, without one call overwriting the
            ' other.
            Dim DummyMoments(), DummyLoads() As Double
            Dim DummyElevations(), DummyCases() As Integer
            '
            Redesign_Wall_DetCriticalFull(Project.Walls(CriticalSectionModded).Settings, Project, DummyMoments, MuMinus, DummyLoads, PuMinus,
                                          ElevMinus, DummyElevations, CaseMinus, DummyCases, SeismicIndex, CriticalSectionModded,
                                          CType(Project.GetWallSection(CriticalSectionModded, GF), Wall), GF.GeneralInfo)
            Redesign_Wall_DetCriticalFull(Project.Walls(CriticalSectionUnmodded).Settings, Project, MuPlus, DummyMoments, PuPlus, DummyLoads,
                                          DummyElevations, ElevPlus, DummyCases, CasePlus, SeismicIndex, CriticalSectionUnmodded,
                                          CType(Project.GetWallSection(CriticalSectionUnmodded, GF), Wall), GF.GeneralInfo)

            ' The diaphragm is designed only when SeismicIndex has an upper bound of zero, meaning
            ' it holds a single element. Otherwise the whole concrete design is skipped.
            If SeismicIndex.GetUpperBound(BinaryResources.GetInt(1)) = 0 Then
                Dim DIA As New ConcreteSection(BinaryResources.GetInt(1))
                K = Project.MyWallIndex(CriticalSectionModded)
                ' OptimalWall starts as a copy of the GF wall that matches the modified section.
                ' Only its first diaphragm is replaced later, and only when the optimiser
                ' succeeds.
                CopyWallSection(GF.Walls(K), OptimalWall, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                '
                GF.Walls(K).Diaphragm(BinaryResources.GetInt(1)).Copy(DIA)
                Dim IsDiaCompression As Boolean
                ' Walls of the type from BinaryResources.GetInt(15) take one combination of
                ' compression flag and diaphragm type, and every other wall type takes the
                ' opposite pair. DIA.Type and IsDiaCompression always change together.
                If GF.Walls(K).WallType = BinaryResources.GetInt(15) Then
                    IsDiaCompression = BinaryResources.GetInt(1) <> 0
                    DIA.Type = BinaryResources.GetInt(1)
                Else
                    IsDiaCompression = BinaryResources.GetInt(0) <> 0
                    DIA.Type = BinaryResources.GetInt(15)
                End If
                '
                I = BinaryResources.GetInt(1)
                ' The first load entry carries the plus-side axial force and moment. The remaining
                ' components are set to the constant from BinaryResources.GetDouble(8).
                BgForces(I).AxialForce = PuPlus(BinaryResources.GetInt(1))
                BgForces(I).MomentX = MuPlus(BinaryResources.GetInt(1))
                BgForces(I).MomentY = BinaryResources.GetDouble(8)
                BgForces(I).Torsion = BinaryResources.GetDouble(8)
                BgForces(I).ShearX = BinaryResources.GetDouble(8)
                BgForces(I).ShearY = BinaryResources.GetDouble(8)
                ' The factor of safety is resolved in a fixed order: the default, then the stage
                ' override, then the user-code override, and the last one that applies wins. For
                ' example, a stage factor of 1.5 followed by a user-code F_Wall of 1.3 gives 1.3.
                FS_STR_Wall = BinaryResources.GetDouble(9)
                '
                If Project.Walls(BinaryResources.GetInt(1)).Stages(CasePlus(BinaryResources.GetInt(1))).UseWallFS Then
                    FS_STR_Wall = Project.Walls(BinaryResources.GetInt(1)).Stages(CasePlus(BinaryResources.GetInt(1))).FS_STR_Wall
                End If
                ' Return_TempUserCode loads TempCodes for this load case and code index j. The
                ' UseWallFS test that follows must come after this call, or it would read the
                ' previous case's codes.
                Project.Return_TempUserCode(CasePlus(BinaryResources.GetInt(1)), j, TempCodes)
                If TempCodes.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                    FS_STR_Wall = TempCodes.Cases(BinaryResources.GetInt(1)).F_Wall
                End If
                fs(BinaryResources.GetInt(1)) = FS_STR_Wall

                I = BinaryResources.GetInt(0)
                fs(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(9)
                BgForces(I).AxialForce = PuMinus(BinaryResources.GetInt(1))
                ' The second entry uses the negated minus-side moment, so the two entries carry
                ' moments of opposite sign to each other.
                BgForces(I).MomentX = -MuMinus(BinaryResources.GetInt(1))
                BgForces(I).MomentY = BinaryResources.GetDouble(8)
                BgForces(I).Torsion = BinaryResources.GetDouble(8)
                BgForces(I).ShearX = BinaryResources.GetDouble(8)
                BgForces(I).ShearY = BinaryResources.GetDouble(8)
                FS_STR_Wall = BinaryResources.GetDouble(9)
                If Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).UseWallFS Then
                    FS_STR_Wall = Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).FS_STR_Wall
                End If
                Project.Return_TempUserCode(CasePlus(BinaryResources.GetInt(1)), j, TempCodes)
                If TempCodes.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                    FS_STR_Wall = TempCodes.Cases(BinaryResources.GetInt(1)).F_Wall
                End If
                fs(BinaryResources.GetInt(0)) = FS_STR_Wall
                '
                Project.AnalysisSettings.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), Project.AnalysisSettings.WL_MinBar.Name)
                Project.AnalysisSettings.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), Project.AnalysisSettings.WL_MaxBar.Name)
                Dim TheMinBar As Double = Project.AnalysisSettings.WL_MinBar.Diameter 'User Defined Min Bar Size
                Dim TheMaxBar As Double = Project.AnalysisSettings.WL_MaxBar.Diameter 'User Defined Max Bar Size
                ' A maximum bar diameter equal to the constant from BinaryResources.GetDouble(8)
                ' is replaced by the diameter of the last entry in the rebar list.
                If TheMaxBar = BinaryResources.GetDouble(8) Then
                    TheMaxBar = CountryLookup.Rebars(CountryLookup.Rebars().GetUpperBound(BinaryResources.GetInt(1))).Diameter
                End If
                '
                Dim ConcreteMessage As String
                ' The optimiser is given both load entries with their matching fs factors and the
                ' bar range. It returns whether a design was found. On success DIA holds the
                ' design that is then copied into OptimalWall.
                SectionFound = LCCsettings.OptimizeConcreteSection(DIA, IsDiaCompression,
                                                                  SlabDesign.MaterialCodes(Project.ConcCodeIndex), Project.ConcCodeIndex,
                                                                  Project.ExamineHighSeismicReinfRequire, Project.ProjectInfo,
                                                                  BinaryResources.GetDouble(9), BinaryResources.GetInt(1) <> 0,
                                                                  fs, BgForces,
                                                                  TheMinBar, TheMaxBar,
                                                                  GF.RebarSteel, GF.Concrete, ConcreteMessage, Project.SizeStandard,
                                                                  BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                                                                  BinaryResources.GetInt(0), -1, BinaryResources.GetDouble(3),
                                                                  BinaryResources.GetInt(1) <> 0)
                '
                If SectionFound Then
                    ' Only the first diaphragm of OptimalWall is replaced, so the rest of the
                    ' copied wall stays as it was.
                    DIA.Copy(OptimalWall.Diaphragm(BinaryResources.GetInt(1)))
                    SXX = RETURN_WallStringSTR(CType(Project.GetWallSection(CriticalSectionModded, GF), Wall), TextDecoder.Decode("", 59962),
                                               Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSectionModded,
                                               BinaryResources.GetInt(0) <> 0, GF)
                    ' The message is built as a fixed prefix, the old description SX, a separator,
                    ' a fixed middle text, another separator, and the new description SXX.
                    S = TextDecoder.Decode("", 58620) & SX & TextDecoder.Decode("", 59962)
                    S += TextDecoder.Decode("", 57550)
                    S = S & TextDecoder.Decode("", 59962) & SXX
                    ' The message box appears only when ShowMessages is set, but the text is
                    ' appended to LogString either way.
                    If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 60036))
                Else
                    ' On failure a fixed message replaces S, and it is still logged below.
                    S = TextDecoder.Decode("", 62233)
                    If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 58552))
                End If
                LogString += S
            End If
        Else

            Dim SteelRatio As Double
            Dim CriticalSteelSection As Integer
            Dim SteelFlag As Boolean
            ' The steel path picks its own critical section. CriticalSteelSection sets the
            ' results, stages and GF wall used for the rest of this branch.
            DetermineCriticalWallOrWallementSingleDSsteelSEC(No, UseCriticalReaction, CharaterGroup, Project, ListOfMir, ListOfMirFlags,
                                                             SteelRatio, CriticalSteelSection, SteelFlag)
            ' Only when UseCriticalReaction is False are OptimalWall, the load arrays and the
            ' unbraced lengths recomputed for the steel section. Otherwise the arrays keep the
            ' values from the modified-section call above, and Lplus and Lminus keep their default
            ' of 0.
            If UseCriticalReaction = False Then
                CopyWallSection(CType(Project.GetWallSection(CriticalSteelSection, GF), Wall), OptimalWall,
                                BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                Redesign_Wall_DetCriticalFull(Project.Walls(CriticalSteelSection).Settings, Project, MuPlus, MuMinus, PuPlus, PuMinus,
                                              ElevMinus, ElevPlus, CaseMinus, CasePlus, SeismicIndex, CriticalSteelSection,
                                              OptimalWall, GF.GeneralInfo)
                ' Lplus and Lminus come back from this call, computed from the governing minus and
                ' plus cases and elevations. They become the member lengths set below.
                DetermineUnbracedLengthsAtWallElevation(Project, CriticalSteelSection,
                                                        CaseMinus(BinaryResources.GetInt(1)), CasePlus(BinaryResources.GetInt(1)),
                                                        ElevMinus(BinaryResources.GetInt(1)), ElevPlus(BinaryResources.GetInt(1)),
                                                        Lplus, Lminus, GF)
            End If

            Dim TypicalMember As New BeamLoad
            Dim OptimalBeam As New SteelBeamSection
            Dim SynchronizedLoadData As New BeamCheckData
            ' These are the check settings passed to every steel optimiser below. The length
            ' fields are filled later, once the governing side is known.
            With SynchronizedLoadData
                .AppliedLoad = BinaryResources.GetDouble(8)
                .PhiFactor = BinaryResources.GetDouble(8)
                .Eccentricity = BinaryResources.GetDouble(9)
                .FlexuralCapacity = BinaryResources.GetDouble(9)
                .ShearCapacity = BinaryResources.GetDouble(9)
                .Kx = BinaryResources.GetDouble(9)
                .Ky = BinaryResources.GetDouble(9)
                .IsBraced = BinaryResources.GetInt(1) <> 0
                .PhiFactor = BinaryResources.GetDouble(8)
                .IsSwayFrame = BinaryResources.GetInt(1) <> 0
            End With
            Dim SteelMatIndex As Integer
            Dim SheetOptimizer As New SteelOptimizer

            ' K maps the section index to its GF wall. The wall type, steel material and current
            ' beam all come from GF.Walls(K).
            K = Project.MyWallIndex(CriticalSteelSection)
            I = WallNo
            ' The stress checks at the governing minus and plus points decide which side's moment,
            ' axial force and shear become the design load.
            Dim StressCheck1 As Double = Project.Walls(CriticalSteelSection).Settings.RES.StressCheck(ElevMinus(BinaryResources.GetInt(1)), CaseMinus(BinaryResources.GetInt(1)))
            Dim StressCheck2 As Double = Project.Walls(CriticalSteelSection).Settings.RES.StressCheck(ElevPlus(BinaryResources.GetInt(1)), CasePlus(BinaryResources.GetInt(1)))
            ' A service-level code skips all factor-of-safety overrides below, so the moment is
            ' scaled only by the default. Timber walls take this flag from the timber code instead
            ' of the steel code.
            Dim OptimalIsService As Boolean = SteelCodes.CodeRecords(Project.SteelCodeIndex).IsService
            '
            If GF.Walls(K).WallType = BinaryResources.GetInt(21) Then
                OptimalIsService = TimberDesignModule.TimberDesignCodes(Project.ConcCodeUlt).IsService
            End If

            ' A strict greater-than is used, so equal stress checks send the design to the plus
            ' side in the Else branch.
            If StressCheck1 > StressCheck2 Then
                FS_STR_Wall = BinaryResources.GetDouble(9)
                ' With a strength-level code, the stage factor and then the user-code factor may
                ' replace the default, in that order.
                If Not OptimalIsService Then
                    If Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).UseWallFS Then
                        FS_STR_Wall = Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).FS_STR_Wall
                    End If
                    Project.Return_TempUserCode(CasePlus(BinaryResources.GetInt(1)), j, TempCodes)
                    If TempCodes.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                        FS_STR_Wall = TempCodes.Cases(BinaryResources.GetInt(1)).F_Wall
                    End If
                End If
                If Not OptimalIsService Then
                    If Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).UseWallFS Then
                        FS_STR_Wall = Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).FS_STR_Wall
                    End If
                    Project.Return_TempUserCode(CasePlus(BinaryResources.GetInt(1)), j, TempCodes)
                    If TempCodes.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                        FS_STR_Wall = TempCodes.Cases(BinaryResources.GetInt(1)).F_Wall
                    End If
                End If
                ' Only the moment is scaled by the factor of safety, and the axial force is used
                ' as it is. For example, MuMinus 120 with FS_STR_Wall 1.5 gives MomentX 180.
                TypicalMember.MomentX = MuMinus(BinaryResources.GetInt(1)) * FS_STR_Wall
                TypicalMember.MomentY = BinaryResources.GetDouble(8)
                TypicalMember.AxialForce = PuMinus(BinaryResources.GetInt(1))
                ' Shear is the larger magnitude of the two end shears at the governing point. For
                ' example, ShearI -40 and ShearJ 25 give ShearX 40.
                TypicalMember.ShearX = Max(Abs(Project.Walls(CriticalSteelSection).Settings.RES.ShearI(ElevMinus(BinaryResources.GetInt(1)), CaseMinus(BinaryResources.GetInt(1)))),
                                           Abs(Project.Walls(CriticalSteelSection).Settings.RES.ShearJ(ElevMinus(BinaryResources.GetInt(1)), CaseMinus(BinaryResources.GetInt(1)))))
                '
                If Lplus = BinaryResources.GetDouble(8) Then Lplus = BinaryResources.GetDouble(9)
                ' All four length fields get the same unbraced length. A length equal to the
                ' constant from BinaryResources.GetDouble(8) was replaced by the value from
                ' BinaryResources.GetDouble(9) just before.
                SynchronizedLoadData.Lb = Lplus
                SynchronizedLoadData.Lx = Lplus
                SynchronizedLoadData.Ly = Lplus
                SynchronizedLoadData.Ltotal = Lplus
            Else
                FS_STR_Wall = BinaryResources.GetDouble(9)
                ' UseDoubleAngle is assigned only in this branch. When the minus side governs, it
                ' keeps its default of False, which selects the first corrosion block in the sheet
                ' pile case.
                UseDoubleAngle = CByte(BinaryResources.GetInt(0)) <> 0
                If Not OptimalIsService Then
                    If Project.Walls(BinaryResources.GetInt(1)).Stages(CasePlus(BinaryResources.GetInt(1))).UseWallFS Then
                        FS_STR_Wall = Project.Walls(BinaryResources.GetInt(1)).Stages(CasePlus(BinaryResources.GetInt(1))).FS_STR_Wall
                    End If
                    Project.Return_TempUserCode(CasePlus(BinaryResources.GetInt(1)), j, TempCodes)
                    If TempCodes.Cases(BinaryResources.GetInt(1)).UseWallFS Then
                        FS_STR_Wall = TempCodes.Cases(BinaryResources.GetInt(1)).F_Wall
                    End If
                End If
                ' This mirrors the minus-side branch: the plus-side moment is scaled by the
                ' resolved factor, and the shear is the larger end magnitude at the plus point.
                TypicalMember.MomentX = MuPlus(BinaryResources.GetInt(1)) * FS_STR_Wall
                TypicalMember.MomentY = BinaryResources.GetDouble(8)
                TypicalMember.AxialForce = PuPlus(BinaryResources.GetInt(1))
                TypicalMember.ShearX = Max(Abs(Project.Walls(CriticalSteelSection).Settings.RES.ShearI(ElevPlus(BinaryResources.GetInt(1)), CasePlus(BinaryResources.GetInt(1)))),
                                           Abs(Project.Walls(CriticalSteelSection).Settings.RES.ShearJ(ElevPlus(BinaryResources.GetInt(1)), CasePlus(BinaryResources.GetInt(1)))))
                If Lminus = BinaryResources.GetDouble(8) Then Lminus = BinaryResources.GetDouble(9)
                SynchronizedLoadData.Lb = Lminus
                SynchronizedLoadData.Lx = Lminus
                SynchronizedLoadData.Ly = Lminus
                SynchronizedLoadData.Ltotal = Lminus
                '
            End If

            ' One setting controls both flags. When it is set, the beam and pipe depth range is
            ' kept around the current section instead of coming from the project minimum.
            Dim OptimizeSSout As Boolean = Project.AnalysisSettings.WL_SP_KeepWithinLimits
            Dim OptimizeSHout As Boolean = OptimizeSSout
            Dim SSDplus As Double = Project.AnalysisSettings.WL_SP_Dplus
            Dim SSDminus As Double = Project.AnalysisSettings.WL_SP_Dminus
            SteelMatIndex = GF.Walls(K).SteelMatIndex

            Dim MaterialString, RString As String
            MaterialString = SteelDesignModule.ReportFooter
            If UnitConversions.ShowRevision Then
                MaterialString = SteelDesignModule.ReportFooter
            End If
            ' RString labels the optimiser's reports with WallNo and the critical steel section,
            ' joined by a fixed separator.
            RString = CStr(WallNo) & TextDecoder.Decode("", 61420) & CStr(CriticalSteelSection)
            '
            Select Case GF.Walls(K).WallType
                ' Sheet pile walls are redesigned by SheetOptimizer. The starting section is the
                ' wall's current sheet, and manufacturer matching follows the project setting.
                Case BinaryResources.GetInt(0)
                    Dim SheetSection As New SheetPileSection
                    Dim KeepSameManufacturer As Boolean = Project.AnalysisSettings.WL_SH_KeepSameMan
                    Dim Manufacturer As String = GF.Walls(K).Sheet.Manufacturer
                    Dim Fractions As New FractionBuilder
                    SheetSection = GF.Walls(K).Sheet
                    ' Lb and Ly are replaced with the wall's own Lb. Lx and Ltotal keep the
                    ' governing unbraced length set above.
                    SynchronizedLoadData.Lb = GF.Walls(K).Lb
                    SynchronizedLoadData.Ly = GF.Walls(K).Lb

                    If Not UseDoubleAngle Then
                        ' The corrosion adjustment runs only when the selected stage examines
                        ' corrosion. CorrosionLoss is handed to it and then to the optimiser, and
                        ' it keeps its default of 0 when no corrosion is examined.
                        If Project.Walls(CriticalSteelSection).Stages(CaseMinus(BinaryResources.GetInt(1))).ShearSettings.ExamineCorrosion Then
                            Dim CorrodedSection As New SteelBeamSection
                            Dim Corrosion As CorrosionParameters = Project.Walls(BinaryResources.GetInt(1)).Stages(CaseMinus(BinaryResources.GetInt(1))).ShearSettings
                            Dim CorrosionFactor As Double = Corrosion.AdjustSheetBeamProperties(CorrodedSection,
                                                                                                Project.Walls(CriticalSteelSection).Settings.RES.EL(ElevMinus(BinaryResources.GetInt(1))),
                                                                                                Project.Walls(CriticalSteelSection).Stages(CaseMinus(BinaryResources.GetInt(1))),
                                                                                                CaseMinus(BinaryResources.GetInt(1)),
                                                                                                OptimalWall.Sheet, CorrosionLoss,
                                                                                                Project.Walls(CriticalSteelSection).MyWall.X,
                                                                                                Fractions, Project.ProjectInfo)
                        End If
                    ElseIf Project.Walls(CriticalSteelSection).Stages(CasePlus(BinaryResources.GetInt(1))).ShearSettings.ExamineCorrosion Then
                        Dim CorrodedSection As New SteelBeamSection
                        Dim Corrosion As CorrosionParameters = Project.Walls(CriticalSteelSection).Stages(CaseMinus(BinaryResources.GetInt(1))).ShearSettings
                        Dim CorrosionFactor As Double = Corrosion.AdjustSheetBeamProperties(CorrodedSection,
                                                                                            Project.Walls(CriticalSteelSection).Settings.RES.EL(ElevPlus(BinaryResources.GetInt(1))),
                                                                                            Project.Walls(CriticalSteelSection).Stages(CasePlus(BinaryResources.GetInt(1))),
                                                                                            CasePlus(BinaryResources.GetInt(1)),
                                                                                            OptimalWall.Sheet, CorrosionLoss,
                                                                                            Project.Walls(CriticalSteelSection).MyWall.X,
                                                                                            Fractions, Project.ProjectInfo)
                    End If

                    ' With no user-chosen sheet sections, the overload that takes the Optimize
                    ' integer is called. Otherwise the search is limited to
                    ' OptimizationSettings.SheetPileSections.
                    If OptimizationSettings.SheetPileSections.Count = 0 Then
                        SectionFound = SheetOptimizer.Optimize_Steel_SheetPile(SheetSection, TypicalMember, SynchronizedLoadData, MessageString,
                                                                               SteelCodes.CodeRecords(Project.SteelCodeIndex),
                                                                               KeepSameManufacturer,
                                                                               Manufacturer,
                                                                               Project.ProjectInfo.UnitSystem,
                                                                               Project.ProjectInfo,
                                                                               SteelMatIndex, BinaryResources.GetDouble(9),
                                                                               MaterialString, RString, CorrosionLoss,
                                                                               Project.Walls(CriticalSteelSection).MyWall.WallSpacing(),
                                                                               GF, ShowOptimizerMessages, Optimize)
                    Else
                        SectionFound = SheetOptimizer.Optimize_Steel_SheetPile(SheetSection, TypicalMember, SynchronizedLoadData, MessageString,
                                                                               SteelCodes.CodeRecords(Project.SteelCodeIndex),
                                                                               KeepSameManufacturer,
                                                                               Manufacturer,
                                                                               Project.ProjectInfo.UnitSystem,
                                                                               Project.ProjectInfo,
                                                                               SteelMatIndex, BinaryResources.GetDouble(9),
                                                                               MaterialString, RString, CorrosionLoss,
                                                                               Project.Walls(CriticalSteelSection).MyWall.WallSpacing(),
                                                                               GF, ShowOptimizerMessages, OptimizationSettings.SheetPileSections)
                    End If

                    If SectionFound Then
                        ' The optimised sheet is stored before SXX is built, so the new
                        ' description shows the redesigned section.
                        OptimalWall.Sheet = SheetSection
                        SXX = RETURN_WallStringSTR(OptimalWall, TextDecoder.Decode("", 59962),
                                                   Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSteelSection,
                                                   BinaryResources.GetInt(0) <> 0, GF)
                        S = TextDecoder.Decode("", 58620) & SX & TextDecoder.Decode("", 59962)
                        S += TextDecoder.Decode("", 58830)
                        S += SXX
                        If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 60036))
                    Else
                        S = TextDecoder.Decode("", 62233)
                        If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 58552))
                    End If
                    LogString += S
                ' This wall type has no redesign here, so SectionFound stays False and the
                ' function returns Nothing.
                Case BinaryResources.GetInt(19)
                Case BinaryResources.GetInt(21)
                    ' The timber redesign works on OptimalWall directly, and its result is turned
                    ' into SectionFound. The same Lx value is passed for both lengths.
                    If CBool(Redesign_Wall_TimberSheetPile(OptimalWall, CaseMinus(BinaryResources.GetInt(1)), ElevMinus(BinaryResources.GetInt(1)),
                                                           CasePlus(BinaryResources.GetInt(1)), ElevPlus(BinaryResources.GetInt(1)),
                                                           SynchronizedLoadData.Lx, SynchronizedLoadData.Lx, Project.ConcCodeUlt, Project.AnalysisSettings,
                                                           Project.ProjectInfo.UnitSystem, Project, CriticalSteelSection, Project.Walls(CriticalSteelSection).Settings,
                                                           BinaryResources.GetInt(0) <> 0, GF)) Then
                        SectionFound = True
                    Else
                        SectionFound = False
                    End If
                    If SectionFound Then
                        SXX = RETURN_WallStringSTR(CType(Project.GetWallSection(CriticalSteelSection, GF), Wall), TextDecoder.Decode("", 59962),
                                                   Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSteelSection,
                                                   BinaryResources.GetInt(0) <> 0, GF)
                        S = TextDecoder.Decode("", 58620) & SX & TextDecoder.Decode("", 59962)
                        S += TextDecoder.Decode("", 58830)
                        S += SXX
                        If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 60036))
                    Else
                        S = TextDecoder.Decode("", 62233)
                        If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 58552))
                    End If
                    LogString += S
                Case Else 'all other types of wall - REGULAR SYSTEM
                    '
                    OptimalBeam = GF.Walls(K).Beam
                    SynchronizedLoadData.Lb = GF.Walls(K).Lb
                    SynchronizedLoadData.Ly = GF.Walls(K).Lb
                    '
                    Dim SDplus As Double
                    Dim SDminus As Double
                    ' Without the keep-within-limits setting, the depth range runs from STR_DPmin
                    ' to STR_DPmin times the constant from BinaryResources.GetDouble(11). With it,
                    ' the range is the current depth plus or minus user offsets. For example, D
                    ' 300 with Dplus 50 and Dminus 20 gives 280 to 350.
                    If Not OptimizeSHout Then
                        SDminus = Project.AnalysisSettings.STR_DPmin
                        SDplus = SDminus * BinaryResources.GetDouble(11)
                    Else
                        SDplus = OptimalBeam.D + SSDplus
                        SDminus = OptimalBeam.D - SSDminus
                    End If
                    Dim Checker As New BeamChecker
                    Dim STR_Teq As Double

                    ' Beams of the two types from BinaryResources.GetInt(1) and GetInt(2) go to
                    ' the beam optimiser. For double channels, moment, axial force and shear are
                    ' first multiplied by the constant from BinaryResources.GetDouble(17).
                    If GF.Walls(K).Beam.Type = BinaryResources.GetInt(1) Or GF.Walls(K).Beam.Type = BinaryResources.GetInt(2) Then
                        If GF.Walls(K).UseDoubleChannel Then
                            TypicalMember.MomentX = TypicalMember.MomentX * BinaryResources.GetDouble(17)
                            TypicalMember.AxialForce = TypicalMember.AxialForce * BinaryResources.GetDouble(17)
                            TypicalMember.ShearX = TypicalMember.ShearX * BinaryResources.GetDouble(17)
                        End If
                        Dim WallDataList As List(Of Double)
                        ' The preferred size list for this wall type is passed to the beam
                        ' optimiser as WallDataList.
                        WallDataList = Project.Soils.ReturnPrefferedWallSizeArray(GF.Walls(K).WallType, BinaryResources.GetInt(1) <> 0, Project.ProjectInfo)
                        '
                        SectionFound = Checker.Optimize_Steel_Beam(OptimalBeam, TypicalMember, SynchronizedLoadData, MessageString,
                                                                   SteelCodes.CodeRecords(Project.SteelCodeIndex), OptimizeSSout,
                                                                   OptimizeSHout, SDplus, SDminus, Project.ProjectInfo.UnitSystem,
                                                                   Project.ProjectInfo, Project.SizeStandard,
                                                                   SteelMatIndex, BinaryResources.GetDouble(9),
                                                                   GF.Steel, Project.SteelCodeIndex, ShowOptimizerMessages,
                                                                   WallDataList, BinaryResources.GetDouble(3))
                    End If
                    ' Pipe sections take their diameter step and wall-thickness range from the
                    ' analysis settings. STR_Teq is passed to the pipe optimiser.
                    If GF.Walls(K).Beam.Type = BinaryResources.GetInt(0) Then
                        Dim DPs As Double = Project.AnalysisSettings.STR_DPs
                        Dim STR_Tpmin As Double = Project.AnalysisSettings.STR_Tpmin
                        Dim STR_Tpmax As Double = Project.AnalysisSettings.STR_Tpmax

                        ' The thickness flag starts from the value from BinaryResources.GetInt(0)
                        ' and is switched to the value from GetInt(1) when the depth limits are
                        ' kept.
                        Dim TeqEnableState As Boolean = BinaryResources.GetInt(0) <> 0
                        If OptimizeSHout = True Then TeqEnableState = BinaryResources.GetInt(1) <> 0

                        SectionFound = Checker.Optimize_Steel_Pipe(OptimalBeam, TypicalMember,
                                                                   SynchronizedLoadData, MessageString, SteelCodes.CodeRecords(Project.SteelCodeIndex),
                                                                   TeqEnableState, OptimizeSHout, SDplus, SDminus, DPs,
                                                                   STR_Tpmin, STR_Tpmax, STR_Teq, Project.ProjectInfo.UnitSystem,
                                                                   Project.ProjectInfo,
                                                                   SteelMatIndex, BinaryResources.GetDouble(9), MaterialString, RString, GF.Steel)
                    End If
                    If SectionFound Then
                        Dim Act As Double = GF.Walls(K).Sact
                        Dim Pass As Double = GF.Walls(K).Spass
                        Dim Spacing As Double = GF.Walls(K).S
                        Dim Water As Double = GF.Walls(K).Swater
                        '
                        Dim W As Double = GF.Walls(K).Width
                        Dim WB As Double = GF.Walls(K).Beam.D * Project.ProjectInfo.Span
                        Dim ActRatio, PassRatio As Double
                        '
                        If GF.Walls(K).WallType = 0 Then
                            If Round(WB, BinaryResources.GetInt(3)) = Round(W, BinaryResources.GetInt(3)) Then
                                ' ActRatio relates the current active spacing to SoldierPileSact,
                                ' and PassRatio is passive over active. For example, Act 2.0 with
                                ' SoldierPileSact 1.6 gives 1.25, and Pass 3.0 gives 1.5.
                                ActRatio = Act / SoldierPileSact(GF.Walls(K), Project.ProjectInfo)
                                PassRatio = Pass / Act
                            Else
                                ActRatio = Act / Act
                                PassRatio = Pass / Act
                            End If
                        End If

                        ' The optimised beam is stored first, because the width calculations below
                        ' read OptimalWall.Beam.
                        OptimalWall.Beam = OptimalBeam
                        Select Case GF.Walls(K).WallType
                            Case 0
                                ' When the beam fills the width, AutoDimSoldierPileWall
                                ' redistributes the spacings using the ratios. Otherwise the width
                                ' is set to a preferred size that fits the section.
                                If Round(WB, BinaryResources.GetInt(3)) = Round(W, BinaryResources.GetInt(3)) Then
                                    AutoDimSoldierPileWall(OptimalWall, Project.ProjectInfo, PassRatio, ActRatio)
                                Else
                                    Dim smallestWall As Double
                                    Dim smallestWall2 As Double
                                    Dim OptimalSize_As_List As List(Of Double)
                                    ' The preferred sizes are sorted before the lookup, so
                                    ' ReturnSmallestSizeThatFits searches them in ascending order.
                                    OptimalSize_As_List = Project.Soils.ReturnPrefferedWallSizeArray(BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, Project.ProjectInfo)
                                    '
                                    If OptimalSize_As_List IsNot Nothing Then
                                        OptimalSize_As_List.Sort()
                                        Select Case OptimalWall.Beam.Type
                                            Case 0, 3
                                                If OptimalWall.UseDoubleChannel Then
                                                    ' The depth and flange width are combined under Sqrt
                                                    ' and scaled by Span. For double channels, the
                                                    ' flange term is the flange width times the constant
                                                    ' from BinaryResources.GetDouble(11), plus
                                                    ' ChannelOffset.
                                                    smallestWall2 = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf * BinaryResources.GetDouble(11) + OptimalWall.ChannelOffset) ^ BinaryResources.GetDouble(11)) * Project.ProjectInfo.Span
                                                Else
                                                    smallestWall2 = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf ^ BinaryResources.GetDouble(11))) * Project.ProjectInfo.Span
                                                End If
                                            Case 2
                                                ' For beam types outside 0, 2 and 3, smallestWall2
                                                ' keeps its default of 0.
                                                smallestWall2 = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf ^ BinaryResources.GetDouble(11))) * Project.ProjectInfo.Span
                                        End Select
                                        If (smallestWall2 > BinaryResources.GetDouble(8)) Then
                                            ' A result not above the constant from
                                            ' BinaryResources.GetDouble(8) means no preferred size
                                            ' fits, and the wall's width and spacings are left
                                            ' unchanged.
                                            smallestWall = OptimizationSettings.ReturnSmallestSizeThatFits(smallestWall2, OptimalSize_As_List)
                                            If smallestWall > BinaryResources.GetDouble(8) Then
                                                OptimalWall.Width = smallestWall
                                                ' The order matters: S never falls below the width,
                                                ' and Swater takes the unscaled width before Sact is
                                                ' scaled. Spass is built from the already scaled
                                                ' Sact. For example, width 0.6, S 2.0, ActRatio 1.25
                                                ' and PassRatio 1.5 give Sact 0.75, Swater 0.6 and
                                                ' Spass 1.125.
                                                OptimalWall.S = Max(OptimalWall.Width, OptimalWall.S)
                                                OptimalWall.Sact = OptimalWall.Width
                                                OptimalWall.Swater = OptimalWall.Sact
                                                OptimalWall.Sact = Min(OptimalWall.S, OptimalWall.Sact * ActRatio)
                                                OptimalWall.Spass = Min(OptimalWall.S, OptimalWall.Sact * PassRatio)
                                            End If
                                        End If
                                    End If
                                End If

                            ' For this wall type the fitted preferred size becomes the width and
                            ' every spacing, so the ratios play no part.
                            Case 3
                                Dim OptimalSize_As_List As List(Of Double)
                                OptimalSize_As_List = Project.Soils.ReturnPrefferedWallSizeArray(BinaryResources.GetInt(2), BinaryResources.GetInt(1) <> 0, Project.ProjectInfo)
                                If OptimalSize_As_List IsNot Nothing Then
                                    OptimalSize_As_List.Sort()
                                    Dim bf_eff As Double
                                    ' For beam types outside 0, 2 and 3, bf_eff keeps its default
                                    ' of 0. It is then checked against the constant from
                                    ' BinaryResources.GetDouble(8) before any lookup.
                                    Select Case OptimalWall.Beam.Type
                                        Case 0, 3
                                            If OptimalWall.UseDoubleChannel Then
                                                bf_eff = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf * BinaryResources.GetDouble(11) + OptimalWall.ChannelOffset) ^ BinaryResources.GetDouble(11)) * Project.ProjectInfo.Span
                                            Else
                                                bf_eff = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf ^ BinaryResources.GetDouble(11))) * Project.ProjectInfo.Span
                                            End If
                                        Case 2
                                            bf_eff = Sqrt((OptimalWall.Beam.D ^ BinaryResources.GetDouble(11)) + (OptimalWall.Beam.bf ^ BinaryResources.GetDouble(11))) * Project.ProjectInfo.Span
                                    End Select
                                    If (bf_eff > BinaryResources.GetDouble(8)) Then
                                        Dim smallestWall As Double = OptimizationSettings.ReturnSmallestSizeThatFits(bf_eff, OptimalSize_As_List)
                                        If smallestWall > BinaryResources.GetDouble(8) Then
                                            OptimalWall.Width = smallestWall
                                            OptimalWall.S = smallestWall
                                            OptimalWall.Sact = smallestWall
                                            OptimalWall.Swater = OptimalWall.Sact
                                            OptimalWall.Spass = smallestWall
                                        End If
                                    End If
                                End If

                        End Select

                        ' SXX describes OptimalWall after the beam and width changes, so the
                        ' message compares the old section SX with the final design.
                        SXX = RETURN_WallStringSTR(OptimalWall, TextDecoder.Decode("", 59962),
                                                   Project.ProjectInfo.UnitSystem, Project.ProjectInfo, Project, CriticalSteelSection,
                                                   BinaryResources.GetInt(0) <> 0, GF)
                        S = TextDecoder.Decode("", 58620) & SX & TextDecoder.Decode("", 59962)
                        S += TextDecoder.Decode("", 58830)
                        S += SXX
                        '
                        If ShowMessages Then MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 60036))
                    Else
                        If ShowMessages Then
                            S = TextDecoder.Decode("", 62233)
                            MsgBox(S, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 58552))
                        End If

                    End If
                    LogString += S
            End Select
        End If

        If SectionFound Then
            ' The lagging thickness is optimised only after a successful redesign, and it works on
            ' the same OptimalWall that is returned.
            Call OptimizeLaggingThicknessDS(Project, No, ShowMessages, OptimalWall, GF, BinaryResources.GetInt(0) <> 0)
        End If
        '
        If SectionFound Then
            ' Only a found section is returned. Any failure returns Nothing, so callers must check
            ' for Nothing before using the result.
            Return OptimalWall
        Else
            Return Nothing
        End If

    End Function
End Module
