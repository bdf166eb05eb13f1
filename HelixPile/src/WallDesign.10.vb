Partial Module WallDesign

    ''' <summary>
    ''' Gives every element of the stage that is not excluded the same positive and negative moment
    ''' capacity, so the check does not depend on the moment's sign. That capacity is a resource
    ''' double multiplied by wall.S. StressCheck is then worked out from the element's moment, and
    ''' each element's MyXML gets the builder's formulas plus one fraction or text entry.
    ''' </summary>
    Public Sub CorrugatedSheet_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef design As SummaryTableBuilder.DesignSection, ByRef factor As Double, ByRef wall As Wall)
        Dim ii As Integer
        Dim RebarArea As Double
        Dim builder As New FormulaFormatting.FractionBuilder

        design.IsSeismic(stage)

        RebarArea = BinaryResources.GetDouble(8)
        ' The capacity grows linearly with wall.S. For example, a wall.S of 2 gives twice the
        ' unscaled resource value for every element.
        RebarArea = RebarArea * wall.S

        ' Excluded elements are skipped entirely, so their capacities, ratios and XML keep
        ' whatever an earlier pass stored.
        For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) = False Then
                ' Both signs get the same value, so a hogging and a sagging moment of equal size
                ' give the same ratio.
                section.CapacityPositive(ii, stage) = RebarArea
                section.CapacityNegative(ii, stage) = RebarArea

                ' The builder's formula list goes into this element's XML before the fraction or
                ' text entry below, so the entries appear in that order.
                section.MyXML(ii, stage).Formulas.AddRange(builder.Formulas)
                ' RebarArea is the same resource double scaled by wall.S, so wall.S alone decides
                ' this branch. Every element of one call takes the same branch.
                If RebarArea > BinaryResources.GetDouble(8) Then
                    ' The ratio is the absolute moment over the capacity. For example, a moment of
                    ' -30 against a capacity of 15 gives 2.
                    section.StressCheck(ii, stage) = Math.Abs(section.Moment(ii, stage)) / RebarArea
                    ' Records the rounded ratio, moment, wall.S and capacity. The ratio and wall.S
                    ' are rounded to a resource count of decimals; the moment and capacity use
                    ' design.ProjectInfo.Flags.
                    section.MyXML(ii, stage).Add_FractionOneByTwoExtended("", "", "", "", "", "", "", "", "", "", "", Math.Round(section.StressCheck(ii, stage), BinaryResources.GetInt(2)), design.ProjectInfo.Packaging, Math.Round(section.Moment(ii, stage), design.ProjectInfo.Flags), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(wall.S, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(RebarArea, design.ProjectInfo.Flags))
                Else
                    ' StressCheck here is CDbl of a Boolean comparison. In Visual Basic that
                    ' yields -1 when the absolute moment equals the resource value and 0
                    ' otherwise.
                    section.StressCheck(ii, stage) = CDbl(Math.Abs(section.Moment(ii, stage)) = BinaryResources.GetDouble(85))
                    section.MyXML(ii, stage).Add_SimpleText("")
                End If

                ' StressCheckM keeps the moment ratio apart from the shear ratio StressCheckV,
                ' which Update_WallCapacity_V sets.
                section.StressCheckM(ii, stage) = section.StressCheck(ii, stage)


            End If
        Next ii


    End Sub

    ''' <summary>
    ''' Moment capacity of a steel sheet pile wall (wall.Sheet) for every element of stage stage:
    ''' the sheet is taken as a beam (Transfer_Sheet_To_Beam, as Optimize_Sheet_Pile takes it) and
    ''' its allowable moment under the element's axial load and moment is the one the steel checker
    ''' gives (Mall_SteelBeam, with the design's steel code), the same in both directions; StressCheck
    ''' is the moment over it, as CorrugatedSheet_Mcapacity sets it. The caller divides by the wall
    ''' factor afterwards (Mcap_DIVIDE).
    ''' </summary>
    Public Sub SHEETWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData, ByRef retWall As WallAnalysis.RetainingWall)
        Dim beam As New SteelBeamXml.SteelBeamSection
        ' The same unit system drives both the sheet-to-beam conversion and every checker call, so
        ' the section and the checks share units.
        Dim unitSystem As Integer = design.ProjectInfo.UnitSystem
        ' The sheet becomes a beam section once, before the loop, using the steel modulus, yield,
        ' unit system and wall.S. The section is the same for every element.
        SheetPileTools.Transfer_Sheet_To_Beam(wall.Sheet, beam, wall.Esteel, wall.FySteel, unitSystem, wall.S)
        Dim checker As New SteelDesignChecks.BeamChecker
        ' The steel code record is picked by design.MySteelCode and handed unchanged to every
        ' element's check.
        Dim code As SteelCodes.SteelCode = SteelCodes.CodeRecords(design.MySteelCode)
        Dim Mcap, axial, shearX, shearY As Double
        Dim tryAgain As Boolean
        ' shearX, shearY, tryAgain and slenderElements are declared once and passed to every
        ' checker call in the loop.
        Dim slenderElements As Integer
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            ' A new BeamCheckData for each element keeps one element's check data out of the next
            ' one's check.
            Dim check As New SteelBeamXml.BeamCheckData
            axial = 0
            ' The axial load is read only when the array exists and reaches index ii; otherwise it
            ' is 0. For example, with an upper bound of 5, element 7 is checked with no axial
            ' load.
            If axialLoads IsNot Nothing AndAlso ii <= axialLoads.GetUpperBound(0) Then axial = axialLoads(ii)
            ' The checker gets the absolute moment and writes its working into the element's XML.
            ' The absolute value of its result is used as the capacity for both signs.
            Mcap = Math.Abs(checker.Mall_SteelBeam(beam, code, check, axial, unitSystem, Math.Abs(section.Moment(ii, stage)), 0, tryAgain, slenderElements, section.MyXML(ii, stage), shearX, design.ProjectInfo, shearY, wall.Sheet))
            section.CapacityPositive(ii, stage) = Mcap
            section.CapacityNegative(ii, stage) = Mcap
            ' The ratio is updated only for a positive capacity. With a zero capacity there is no
            ' division, and StressCheck keeps its earlier value, which the next line copies.
            If Mcap > 0 Then section.StressCheck(ii, stage) = Math.Abs(section.Moment(ii, stage)) / Mcap
            section.StressCheckM(ii, stage) = section.StressCheck(ii, stage)
        Next
    End Sub

    ''' <summary>
    ''' Allowable moment of a steel member taken as a beam, for every element of stage stage, as
    ''' SHEETWALL_Mcapacity takes it: Mall_SteelBeam with the design's steel code under the element's
    ''' axial load and moment, the same in both directions. Returns the capacities by element.
    ''' </summary>
    Private Function SteelMember_Mcapacities(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByRef beam As SteelBeamXml.SteelBeamSection, ByVal sheet As SheetPileTools.SheetPileSection) As Double()
        ' Built the same way as in SHEETWALL_Mcapacity. The difference is that the sheet passed to
        ' the checker comes from the caller: Nothing for a plain beam, the section itself for
        ' sheet-type walls.
        Dim unitSystem As Integer = design.ProjectInfo.UnitSystem
        Dim checker As New SteelDesignChecks.BeamChecker
        Dim code As SteelCodes.SteelCode = SteelCodes.CodeRecords(design.MySteelCode)
        Dim axial, shearX, shearY As Double
        Dim tryAgain As Boolean
        Dim slenderElements As Integer
        ' The array is sized to the element upper bound so indices match element numbers. Entries
        ' for excluded elements stay at the Double default of 0.
        Dim Mcap(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            Dim check As New SteelBeamXml.BeamCheckData
            axial = 0
            ' Same guard as the sheet wall: a missing or short axialLoads array gives an axial
            ' load of 0 for the elements it does not reach.
            If axialLoads IsNot Nothing AndAlso ii <= axialLoads.GetUpperBound(0) Then axial = axialLoads(ii)
            ' The absolute value is stored, so a negative checker result still yields a positive
            ' capacity.
            Mcap(ii) = Math.Abs(checker.Mall_SteelBeam(beam, code, check, axial, unitSystem, Math.Abs(section.Moment(ii, stage)), 0, tryAgain, slenderElements, section.MyXML(ii, stage), shearX, design.ProjectInfo, shearY, sheet))
        Next
        ' The returned array is indexed like the section's elements, and SetWallMcapacities reads
        ' it with the same loop bounds.
        Return Mcap
    End Function

    ''' <summary>
    ''' Sets the capacities of stage stage to Mcap (positive) and McapNeg (negative) by element and
    ''' StressCheck to the moment over the capacity of its side (WALL_STR_CHECK with factor 1, NaN
    ''' where that side has no capacity), as SHEETWALL_Mcapacity and CorrugatedSheet_Mcapacity set them.
    ''' </summary>
    Private Sub SetWallMcapacities(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef Mcap() As Double, ByRef McapNeg() As Double)
        ' Passing 1 as the factor to WALL_STR_CHECK leaves the ratio unscaled; any wall factor is
        ' applied elsewhere.
        Dim one As Double = 1
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            ' Excluded elements are not written, so the zero entries their callers leave in Mcap
            ' never reach the section.
            If section.Excluded(ii, stage) Then Continue For
            section.CapacityPositive(ii, stage) = Mcap(ii)
            section.CapacityNegative(ii, stage) = McapNeg(ii)
            section.StressCheck(ii, stage) = WALL_STR_CHECK(section.Moment(ii, stage), Mcap(ii), McapNeg(ii), one)
            section.StressCheckM(ii, stage) = section.StressCheck(ii, stage)
        Next
    End Sub

    ''' <summary>
    ''' Moment capacity of a soldier pile wall whose piles are steel beams (wall.Beam): the beam's
    ''' allowable moment from the steel checker, as SHEETWALL_Mcapacity does for a sheet.
    ''' </summary>
    Public Sub SPWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData)
        ' A soldier pile beam has no sheet, so Nothing is passed as the sheet. The same array
        ' serves both signs, making the capacity symmetric.
        Dim Mcap() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, wall.Beam, Nothing)
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a contiguous/secant pile wall or a twin pile wall without reinforcement,
    ''' whose bending member is the steel beam set in each pile (wall.Beam): as SPWALL_Mcapacity.
    ''' </summary>
    Public Sub SPTC_WALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData)
        ' The same call and symmetric use as the soldier pile beam wall; only the surrounding wall
        ' type differs.
        Dim Mcap() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, wall.Beam, Nothing)
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a combined sheet pile wall (king piles with sheets): the combined system
    ''' section (wall.CombinedSheet, the section its weight and stiffness are taken from) turned into a
    ''' beam and checked as SHEETWALL_Mcapacity checks wall.Sheet.
    ''' </summary>
    Public Sub COMBINEDSHEETWALL_Mcapacity(ByVal stage As Integer, ByRef wall As Wall, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef section As WallAnalysis3.WallSection, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData, ByRef retWall As WallAnalysis.RetainingWall)
        Dim beam As New SteelBeamXml.SteelBeamSection
        ' The combined section is converted with the same steel modulus, yield and wall.S that the
        ' single sheet wall uses.
        SheetPileTools.Transfer_Sheet_To_Beam(wall.CombinedSheet, beam, wall.Esteel, wall.FySteel, design.ProjectInfo.UnitSystem, wall.S)
        ' Unlike the beam walls, the combined section is also passed as the sheet, so the checker
        ' receives both the beam and its sheet form.
        Dim Mcap() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, beam, wall.CombinedSheet)
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a steel plate wall: no capacity helper exists for a plate anywhere, so the
    ''' plate (thickness wall.Width, one unit of width per wall.S) is taken as a flat sheet section and
    ''' checked as SHEETWALL_Mcapacity checks a sheet (the nearest type).
    ''' </summary>
    Public Sub STEELPLATEWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData, ByRef retWall As WallAnalysis.RetainingWall)
        Dim scale As Double = design.ProjectInfo.Scale
        ' The plate thickness is wall.Width in the project's scale.
        Dim t As Double = wall.Width * scale
        Dim plate As New SheetPileTools.SheetPileSection
        plate.Height = t
        plate.Tf = t
        ' Height, flange and web thickness are all the plate thickness, describing a solid
        ' rectangle with no separate web.
        plate.Tw = t
        ' The width is one scale unit, so the section properties below are for a strip of that
        ' width.
        plate.FlangeWidth = scale
        plate.Area = t * scale
        ' The rectangular section formulas use width b equal to scale: I = b·t³/12, S = b·t²/6 and
        ' Z = b·t²/4. For t = 0.02 and scale 1, Ixx is about 6.67e-7, Sxx is about 6.67e-5 and Zxx
        ' is 1e-4, so Zxx/Sxx is 1.5.
        plate.Ixx = scale * t ^ 3 / 12
        plate.Sxx = scale * t ^ 2 / 6
        plate.Zxx = scale * t ^ 2 / 4
        Dim beam As New SteelBeamXml.SteelBeamSection
        ' The flat section goes through the same conversion as a rolled sheet, with wall.S passed
        ' in as for the other sheet walls.
        SheetPileTools.Transfer_Sheet_To_Beam(plate, beam, wall.Esteel, wall.FySteel, design.ProjectInfo.UnitSystem, wall.S)
        Dim Mcap() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, beam, plate)
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a vinyl sheet pile wall: the allowable moment of the vinyl section per unit
    ''' width (wall.SheetPile.Mallow) over the wall width wall.S, as VvinylSheetPile_Wall takes Vallow.
    ''' </summary>
    Public Sub VinylSHEETWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal useWallAxial As Boolean, ByRef axialLoads() As Double, ByVal unitSystem As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef support As PlateSupportData)
        ' The array is sized to the element upper bound to match SetWallMcapacities' indexing.
        Dim Mcap(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            ' Every element gets the same capacity, excluded ones included, but SetWallMcapacities
            ' skips the excluded ones. For example, Mallow 5 and wall.S 2 give 10 for each
            ' element.
            Mcap(ii) = wall.SheetPile.Mallow * wall.S
        Next
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a timber member of depth d and width b (rectangular) or diameter d (round):
    ''' the bending strength of the timber code (DesignCalculator.ReturnFb, as the summary table takes
    ''' it) times the section modulus (DesignCalculator.Mn_Section).
    ''' </summary>
    Private Function Timber_Mcapacity(ByRef project As CountryLookup.ProjectModel, ByRef design As SummaryTableBuilder.DesignSection, ByRef wall As Wall, ByVal d As Double, ByVal b As Double, ByVal isRound As Boolean, ByRef xml As FormulaFormatting.FractionBuilder) As Double
        Dim calc As New TimberDesignModule.DesignCalculator
        Dim info As ProjectInfoHelper.ProjectInfo2 = design.ProjectInfo
        ' The timber code is indexed by design.ConcCodeUlt.
        Dim code As TimberDesignModule.TimberDesignCode = TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt)
        Dim scale As Double = info.Scale
        ' The bending strength depends on the depth d and on the material at wall.TimberMatIndex.
        ' The result is converted with CDbl before use.
        Dim fb As Double = CDbl(calc.ReturnFb(d, info, project.StructuralMaterials(wall.TimberMatIndex), code, scale, 0, True, False, False, 3, 1))
        Dim modulus As Double
        If isRound Then
            ' Round section modulus πd³/32. For d = 0.3 that is about 0.00265.
            modulus = Math.PI * d ^ 3 / 32
        Else
            ' Rectangular section modulus b·d²/6. For b = 1 and d = 0.1 that is about 0.00167.
            modulus = b * d ^ 2 / 6
        End If
        ' Mn_Section combines the strength and modulus into the capacity and writes its working
        ' into xml with an empty label.
        Return calc.Mn_Section(fb, modulus, info, xml, "")
    End Function

    ''' <summary>
    ''' Moment capacity of a soldier pile wall whose piles are timber: round piles of diameter
    ''' wall.Width, or square ones (isSquare) of side wall.Width, one per wall.S.
    ''' </summary>
    Public Sub SPWALLtimber_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef project As CountryLookup.ProjectModel, ByVal isSquare As Boolean, ByRef support As PlateSupportData)
        ' The pile size is wall.Width in the project's scale, used as both depth and width.
        Dim d As Double = wall.Width * design.ProjectInfo.Scale
        Dim Mcap(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            ' Passing d twice makes a square pile's modulus d³/6. isRound is the negation of
            ' isSquare, so anything not square is treated as round.
            Mcap(ii) = Timber_Mcapacity(project, design, wall, d, d, Not isSquare, section.MyXML(ii, stage))
        Next
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a timber sheet (net) wall: a rectangular timber board of thickness
    ''' wall.Width over the wall width wall.S.
    ''' </summary>
    Public Sub TIMBERSHEETWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef project As CountryLookup.ProjectModel, ByRef support As PlateSupportData)
        ' Depth is the board thickness and width is wall.S, both in the project's scale.
        Dim scale As Double = design.ProjectInfo.Scale
        Dim Mcap(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            ' For a thickness of 0.05 and a width of 1, the modulus is 1·0.05²/6, about 4.17e-4,
            ' which Timber_Mcapacity multiplies by the bending strength.
            Mcap(ii) = Timber_Mcapacity(project, design, wall, wall.Width * scale, wall.S * scale, False, section.MyXML(ii, stage))
        Next
        SetWallMcapacities(stage, section, Mcap, Mcap)
    End Sub

    ''' <summary>
    ''' Moment capacity of a secant wall with steel beams in the primary piles and reinforced secondary
    ''' piles: the beam's allowable moment (as SPWALL_Mcapacity) plus the secondary pile's allowable
    ''' moments from its interaction envelope, taken as SecantPile_2ndReinf_Mcapacity takes them.
    ''' </summary>
    Public Sub SECANT_BEAM_REINF_WALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef aConcrete() As MaterialRoutines.Material, ByRef aSteel() As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef wall As Wall, ByRef fStress_Cap As Double, ByRef project As CountryLookup.ProjectModel, ByRef support As PlateSupportData)
        ' The primary piles' beam capacities per element come first; the secondary pile's moments
        ' are added below.
        Dim McapBeam() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, wall.Beam, Nothing)
        Dim gP As New ShearDesign.ShearCalculator
        Dim codeIndex As Integer = design.ConcCodeIndex
        ' Writes the design concrete strength onto wall.SecondaryPile. It uses the characteristic
        ' strength, the code's material factor and tension strength, and a kt value from the
        ' project's general info. The wall object keeps this value after the call.
        wall.SecondaryPile.ConcreteDesignStrength = gP.Return_Fcd(wall.SecondaryPile.ConcreteStrength, SlabDesign.MaterialCodes(codeIndex).gConc, SlabDesign.MaterialCodes(codeIndex).TensionStrength, gP.Return_kt(project.GeneralInfo, SlabDesign.MaterialCodes(codeIndex)))
        ' Writes the design steel yield the same way, from the code's steel factor and the pile's
        ' characteristic yield.
        wall.SecondaryPile.DesignSteelYield = gP.Return_Fyd(SlabDesign.MaterialCodes(codeIndex), wall.SecondaryPile.SteelYieldStrength, SlabDesign.MaterialCodes(codeIndex).gSteel, design.ProjectInfo)
        Dim env As New SectionAnalysis.SectionState
        ' The section state is built from the secondary pile after its design strengths are set,
        ' so the envelope uses the factored values.
        env.SetFromConcreteSection(wall.SecondaryPile, 0.0#, True, True, True, 0, True, 1, aConcrete, aSteel, design.ProjectInfo)
        ' fStress_Cap and the code are passed into the envelope generation, so they affect the
        ' secondary pile's envelope and its allowable moments.
        env.GenerateEnvelope(aSteel, aConcrete, wall.SecondaryPile, code, fStress_Cap, project.GeneralInfo, False, False, 0.0#)
        ' The envelope's strains and capacities are copied into fields of wall.SecondaryPile. This
        ' way the pile handed to DetermineAllowableMomentsFromEnvelope carries this envelope's
        ' arrays.
        GeometryHelpers.Array_Copy(env.Strains, wall.SecondaryPile.AxialLoads, BinaryResources.GetDouble(3))
        GeometryHelpers.Array_Copy(env.Capacities, wall.SecondaryPile.BarDiametersY, BinaryResources.GetDouble(3))
        Dim secondaryPos As Double = 0, secondaryNeg As Double = 0
        ' The positive and negative allowable moments of one secondary pile start at 0 and are
        ' filled by the call.
        SectionModule.DetermineAllowableMomentsFromEnvelope(wall.SecondaryPile, secondaryPos, secondaryNeg, 0.0#, True)
        If wall.Secant_MultipleEmptyPiles Then
            ' With several empty piles, both moments are multiplied by their number. For example,
            ' 120 with three piles becomes 360.
            secondaryPos *= wall.Secant_NemptyPiles
            secondaryNeg *= wall.Secant_NemptyPiles
        End If
        Dim Mcap(section.GetElementUpperBound()) As Double, McapNeg(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            ' Absolute values are added, so a negative secondary moment still raises the capacity.
            ' For example, a beam capacity of 200 plus |-360| gives 560. Excluded elements keep a
            ' beam part of 0.
            Mcap(ii) = McapBeam(ii) + Math.Abs(secondaryPos)
            McapNeg(ii) = McapBeam(ii) + Math.Abs(secondaryNeg)
        Next
        ' Positive and negative capacities differ here, so StressCheck uses the side matching the
        ' moment's sign.
        SetWallMcapacities(stage, section, Mcap, McapNeg)
    End Sub

    ''' <summary>
    ''' Moment capacity of a combined sheet pile wall filled with reinforced concrete: the concrete
    ''' fill's allowable moments (its sections wall.Diaphragm by Concrete_Pile_Mcapacity) plus the
    ''' steel combined section's (as COMBINEDSHEETWALL_Mcapacity takes them); StressCheck is then the
    ''' moment over the sum on its side.
    ''' </summary>
    Public Sub COMBINEDSHEETWALL_FILLED_RC_Mcapacity_RCSOLVER(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal axialLoads() As Double, ByVal wallIndex As Integer, ByRef concretes() As MaterialRoutines.Material, ByRef rebars() As MaterialRoutines.Material, ByRef design As SummaryTableBuilder.DesignSection, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef factor As Double, ByRef wall As Wall, ByRef fStress_Cap As Double, ByRef isService As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef steels() As MaterialRoutines.Material)
        ' The loop below reads section.CapacityPositive and CapacityNegative as the concrete part,
        ' so this call must run before the sum.
        Concrete_Pile_Mcapacity(stage, section, axialLoads, concretes, rebars, design, code, factor, wall, fStress_Cap, isService, info)
        Dim beam As New SteelBeamXml.SteelBeamSection
        ' The steel part uses info.UnitSystem, the same project info passed to the concrete
        ' calculation.
        SheetPileTools.Transfer_Sheet_To_Beam(wall.CombinedSheet, beam, wall.Esteel, wall.FySteel, info.UnitSystem, wall.S)
        Dim McapSteel() As Double = SteelMember_Mcapacities(stage, section, axialLoads, design, beam, wall.CombinedSheet)
        Dim Mcap(section.GetElementUpperBound()) As Double, McapNeg(section.GetElementUpperBound()) As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            ' Concrete and steel parts are added per side. For example, 300 of concrete and 150 of
            ' steel give 450.
            Mcap(ii) = section.CapacityPositive(ii, stage) + McapSteel(ii)
            McapNeg(ii) = section.CapacityNegative(ii, stage) + McapSteel(ii)
        Next
        ' The stored capacities are replaced with the sums, so the concrete-only values are not
        ' kept on the section afterwards.
        SetWallMcapacities(stage, section, Mcap, McapNeg)
    End Sub

    ''' <summary>
    ''' The same for the steel codes that take the section solver: the design's concrete code and the
    ''' material factor the caller's other branches take (Return_PHI_MAT of the code case).
    ''' </summary>
    Public Sub COMBINEDSHEETWALL_FILLED_RC_Mcapacity(ByVal stage As Integer, ByRef wall As Wall, ByRef settings As StageListHelpers.StageSettings, ByRef supports As List(Of SoilReinforcement.Support), ByRef axialLoads() As Double, ByVal unitSystem As Integer, ByVal wallIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef section As WallAnalysis3.WallSection, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef concretes() As MaterialRoutines.Material, ByRef rebars() As MaterialRoutines.Material)
        Dim isService As Boolean = codeCase.IsService
        ' The material factor comes from Return_PHI_MAT for this code case's service flag and a
        ' resource-derived Boolean.
        Dim phiSagging As Double = CodeSettings.CodeSetting.Return_PHI_MAT(isService, BinaryResources.GetInt(0) <> 0)
        ' The factor goes in as fStress_Cap, with the concrete code picked by design.ConcCodeIndex
        ' and Nothing for the steel materials.
        COMBINEDSHEETWALL_FILLED_RC_Mcapacity_RCSOLVER(stage, section, axialLoads, wallIndex, concretes, rebars, design, SlabDesign.MaterialCodes(design.ConcCodeIndex), factor, wall, phiSagging, isService, design.ProjectInfo, Nothing)
    End Sub

    ''' <summary>
    ''' Fills each element's shear capacities (ReserveRatioPositive and ReserveRatioNegative) for
    ''' the stage. It dispatches on wall.WallType to a wall-specific routine, divides by the factor
    ''' when applyFactor holds and the governing code is not a service code, then runs the spacing
    ''' checks and sets StressCheckV. With skipDesign, or WallType 7, the dispatch falls through to
    ''' the retaining wall routine. Every path ends at ShearSpacingCheck.
    ''' </summary>
    Public Sub Update_WallCapacity_V(ByRef wall As Wall, ByRef Vallow() As Double, ByVal stage As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByVal wallIndex As Integer, ByRef applyFactor As Boolean, ByVal factor As Double, ByRef codeIndex As Integer, ByRef section As WallAnalysis3.WallSection, ByRef skipDesign As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef solver As WallAnalysis.WallSolver)
        Dim checkStrut As Boolean
        Dim minSpacing As Double
        Dim ii As Integer
        Dim spacingChecked As Boolean = CBool(BinaryResources.GetInt(1))
        Dim RequiresCheckSpacing As Boolean = CBool(BinaryResources.GetInt(1))
        Dim shearFactor As Double
        Dim codeSet As New SoilCodeDefaults.SoilCodeSet
        ' The design stage is capped at the number of stages. For example, stage 7 of a five-stage
        ' design reads stage 5's settings.
        Dim DesignLcase = Math.Min(stage, design.GetNumberOfStages())
        design.Return_TempUserCode(DesignLcase, codeSet)

        ' The service flag comes from one case of the stage's code set and is passed to the
        ' concrete and GFRP routines below.
        Dim ServiceCombination As Boolean = codeSet.Cases(BinaryResources.GetInt(1)).IsService
        Dim unitSystem As Integer = design.ProjectInfo.UnitSystem

        If Not skipDesign Then
            checkStrut = CBool(BinaryResources.GetInt(1))
            ' The spacing requirement starts from the code's seismic test; several branches below
            ' overwrite it.
            RequiresCheckSpacing = SlabDesign.MaterialCodes(codeIndex).ExamineIfHighSeismicApplies(design, design.Walls(wallIndex).Stages(DesignLcase))

            section.UseSlabs = CBool(BinaryResources.GetInt(1))

            Select Case wall.WallType
                ' An empty case, so WallType 7 leaves the Select and reaches the retaining wall
                ' routine after End If.
                Case 7

                Case 8
                    GoTo VV2

                Case 9
                    GoTo VBox

                Case 10
                    GoTo V8

                Case 12
                    GoTo VV3

                Case 0
                    ' Within WallType 0, this class index selects timber piles, then unreinforced
                    ' steel piles, then reinforced or plain concrete piles.
                    If wall.WallTypeClassIndex = BinaryResources.GetInt(78) Then
                        VSPtimber_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(1)))

                        If applyFactor = True Then
                            ' Timber walls check IsService on the timber code chosen by
                            ' ConcCodeUlt; steel walls below check the steel code instead.
                            If TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt).IsService = False Then
                                ' When the factor equals the resource value, the division and its
                                ' XML entry are skipped.
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    ElseIf wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    Else
                        ' The shear factor starts as factor. For reinforced piles,
                        ' FS_Wall_Shear_GFRP may replace it before any division.
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            ' Reinforced piles clear the spacing requirement set from the seismic
                            ' test.
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
                        Else
                            ' Plain concrete piles keep shearFactor equal to factor, and the
                            ' spacing requirement is left as the seismic test set it.
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        ' Concrete piles divide without checking a code's IsService; only
                        ' applyFactor and the factor value decide.
                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo ShearSpacingCheck

                Case 1
                    VSheetPile_Wall(wall, stage, unitSystem, design, section, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            If factor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo ShearSpacingCheck

                ' Vinyl sheets receive the factor as an argument instead of a division afterwards.
                ' It stays the resource value unless applyFactor holds and the steel code is not a
                ' service code.
                Case 11
                    'vinyl sheetpile
                    Dim vinylFlag As Boolean = CBool(BinaryResources.GetInt(0))
                    Dim vinylFactor As Double = BinaryResources.GetDouble(9)
                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            vinylFactor = factor
                        End If
                    End If
                    VvinylSheetPile_Wall(wall, stage, unitSystem, design, section, vinylFlag, vinylFactor)
                    GoTo ShearSpacingCheck

                Case 2
                    If wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        ' For unreinforced walls, the reinforced secondary pile is evaluated after
                        ' the primary beam and before the division, so both are divided together.
                        If wall.HasReinforcedSecondaryPile Then
                            VSP_SECANT_SECONDARY(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), CBool(BinaryResources.GetInt(1)), section, ServiceCombination)
                        End If

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If

                        ' The lagging check and the checkStrut reset sit on one single-line If, so
                        ' checkStrut changes only when the check runs with no warnings.
                        If design.HasWarnings = False Then Vcapacity_SecantCheckLagging(stage, wall, design.ProjectInfo.UnitSystem, design.ProjectInfo, factor, design.ConcCodeIndex, section, project) : checkStrut = CBool(BinaryResources.GetInt(0))
                    Else
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)

                            If wall.HasReinforcedSecondaryPile Then
                                VSP_SECANT_SECONDARY(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), CBool(BinaryResources.GetInt(1)), section, ServiceCombination)
                            ElseIf wall.UnreinforcedConcMatIndex >= BinaryResources.GetInt(1) Then
                                If design.HasWarnings = False Then Vcapacity_SecantCheckLagging(stage, wall, design.ProjectInfo.UnitSystem, design.ProjectInfo, factor, design.ConcCodeIndex, section, project) : checkStrut = CBool(BinaryResources.GetInt(0))
                            End If
                        Else
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo ShearSpacingCheck

                ' The same structure as WallType 2, minus the secondary pile and the lagging
                ' check, so checkStrut keeps its earlier value.
                Case 3
                    If wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    Else
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                        Else
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo ShearSpacingCheck

                Case 4
                    ' Diaphragm walls always use the GFRP-adjusted factor and have no plain
                    ' concrete branch.
                    shearFactor = factor

                    shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)


                    VSP_DIAPHRAGM_RECT(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, section, ServiceCombination)

                    If applyFactor = True Then
                        If shearFactor <> BinaryResources.GetDouble(9) Then
                            Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                        End If
                    End If
                    ' The spacing requirement is cleared after the diaphragm calculation.
                    RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                    GoTo ShearSpacingCheck

                Case 5
                    VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            If factor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo ShearSpacingCheck

                Case Else
                    ' No capacity routine runs. The ratios below use whatever reserve values the
                    ' section already holds.
                    GoTo ShearSpacingCheck
            End Select
        End If

        ' Reached only with skipDesign or WallType 7, since every other case jumps away.
        shearFactor = factor
        shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
        ' The retaining wall routine is the only place Vallow is used. It also gets the tie rods
        ' of design.Walls(wallIndex).
        WallStressCalculator.Vcapacity_RetainingWall(section, Vallow, stage, unitSystem, design, design.Walls(wallIndex).TieRods, SlabDesign.MaterialCodes(design.ConcCodeIndex), project)

        If applyFactor = True Then
            If shearFactor <> BinaryResources.GetDouble(9) Then
                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
            End If
        End If

        GoTo ShearSpacingCheck


' Combined sheet pile walls follow the usual steel gate and choose the spacing requirement from
' the class index.
VV2:
        'Combined sheetpile wall
        VCombinedSheetPile_Wall(wall, stage, unitSystem, design, section, design.Walls(wallIndex).MyWall)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                If factor <> BinaryResources.GetDouble(9) Then
                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                End If
            End If
        End If
        If wall.WallTypeClassIndex = BinaryResources.GetInt(173) Then
            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
        Else
            RequiresCheckSpacing = CBool(BinaryResources.GetInt(1))
        End If

        GoTo ShearSpacingCheck
' Box sheet piles follow the same steel gate. RequiresCheckSpacing keeps the value from the
' seismic test.
VBox:
        VBoxSheetPile_Wall(wall, stage, unitSystem, design, section)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                If factor <> BinaryResources.GetDouble(9) Then
                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                End If
            End If
        End If
        GoTo ShearSpacingCheck
V8:
        ' Steel plate nets are told apart from timber nets by class index. The plate branch gates
        ' on SteelCodes.CodeRecords(design.SteelCodeIndex).
        If wall.WallTypeClassIndex = BinaryResources.GetInt(174) Then
            VSPsteelPlate_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(0)))
            If applyFactor = True Then
                If SteelCodes.CodeRecords(design.SteelCodeIndex).IsService = False Then
                    If factor <> BinaryResources.GetDouble(9) Then
                        Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                    End If
                End If
            End If
        Else
            'timber net wall
            VSPtimber_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(0)))
            If applyFactor = True Then
                If TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt).IsService = False Then
                    If factor <> BinaryResources.GetDouble(9) Then
                        Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                    End If
                End If
            End If
        End If
        GoTo ShearSpacingCheck
' As with vinyl, the corrugated wall takes its factor as an argument.
VV3:
        'Corrugated wall
        Dim corrugatedFactor As Double = BinaryResources.GetDouble(9)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                corrugatedFactor = factor
            End If
        End If
        VcorrugatedSheetPile_Wall(wall, stage, design, section, corrugatedFactor)


' Every branch arrives here. Exceptions from the spacing checks are caught so the ratio
' calculation still runs.
ShearSpacingCheck:
        Try

            If RequiresCheckSpacing Then
                SlabDesign.ShearCap_ExamineMinReinforcement(wall, minSpacing, design.ProjectInfo, section)
                'Do check for max and min spacing
                Call WallDesignChecks.WallChecks.ExamineWallShearSpacing(wall, design.ProjectInfo, spacingChecked, SlabDesign.MaterialCodes(design.ConcCodeIndex), section)
            End If
        Catch ex As Exception

        End Try

        Try
            'stress ratio definition
            Dim ha, vd As Double

            ' ha and vd are reset for each element, so one element's ratios never carry over to
            ' the next.
            For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()

                ha = BinaryResources.GetDouble(3)
                vd = BinaryResources.GetDouble(3)

                Try
                    If section.ShearI(ii, stage) <= BinaryResources.GetDouble(8) Then
                        ha = Math.Abs(section.ShearI(ii, stage) / section.ReserveRatioPositive(ii, stage))
                    ElseIf section.ShearI(ii, stage) > BinaryResources.GetDouble(8) Then
                        ha = Math.Abs(section.ShearI(ii, stage) / section.ReserveRatioNegative(ii, stage))
                    End If

                    ' End J is handled the same way, using ShearJ.
                    If section.ShearJ(ii, stage) <= BinaryResources.GetDouble(8) Then
                        vd = Math.Abs(section.ShearJ(ii, stage) / section.ReserveRatioPositive(ii, stage))
                    ElseIf section.ShearJ(ii, stage) > BinaryResources.GetDouble(8) Then
                        vd = Math.Abs(section.ShearJ(ii, stage) / section.ReserveRatioNegative(ii, stage))
                    End If


                    'stress ratio
                    If (Not (vd >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1)) And (Not (ha >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1)) Then
                        section.StressCheckV(ii, stage) = Math.Max(ha, vd)
                    ElseIf vd >= BinaryResources.GetDouble(8) Then
                        section.StressCheckV(ii, stage) = vd
                    ElseIf ha >= BinaryResources.GetDouble(8) Then
                        section.StressCheckV(ii, stage) = ha
                    Else
                        'No shear
                        section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)

                        ' Elements whose ElementLengths value lies above MyWall.Top or below Top
                        ' minus L get a different value. For example, with Top 0 and L 10,
                        ' positions 2 and -12 both take the resource value set here.
                        If section.ElementLengths(ii) > design.Walls(wallIndex).MyWall.Top Or section.ElementLengths(ii) < design.Walls(wallIndex).MyWall.Top - design.Walls(wallIndex).MyWall.L Then
                            section.StressCheckV(ii, stage) = BinaryResources.GetDouble(8)
                        End If
                    End If
                Catch

                    ' A failure for one element sets its ratio to the resource value and lets the
                    ' loop continue.
                    section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)

                End Try
            Next ii
        Catch

        End Try


        'Check if there is a 3-points strut
        Try
            ' The strut check needs a solver, a matching WallType, a matching HasWarnings and a
            ' checkStrut that no branch cleared.
            If solver IsNot Nothing Then
                If wall.WallType = BinaryResources.GetInt(3) And design.HasWarnings = CBool(BinaryResources.GetInt(1)) And checkStrut Then
                    For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
                        If section.Excluded(ii, stage) = False Then
                            ' The larger absolute nodal stress is multiplied by
                            ' ElementStiffnessAlt and divided by wall.S. For example, stresses of
                            ' 12 and -20, a value of 3 and wall.S 2 give 30.
                            Dim Vstrut As Double = Math.Max(Math.Abs(solver.NodalStressE(ii, stage)), Math.Abs(solver.NodalStressF(ii, stage))) * section.ElementStiffnessAlt(ii, stage) / wall.S
                            If section.ElementStiffness(ii, stage) > BinaryResources.GetDouble(8) Then
                                Dim Vratio As Double = Vstrut / section.ElementStiffness(ii, stage)
                                ' The strut ratio only raises the shear ratio. For example, 30/60
                                ' = 0.5 replaces 0.4, but 0.3 would not.
                                section.StressCheckV(ii, stage) = Math.Max(section.StressCheckV(ii, stage), Vratio)
                            Else
                                section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)
                            End If
                        End If
                    Next
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Returns factor unchanged unless the first diaphragm section has steel beams and GFRP is
    ''' used; then it returns a resource value.
    ''' </summary>
    Public Function FS_Wall_Shear_GFRP(ByRef wall As Wall, ByRef factor As Double, ByRef serviceValue As Double) As Double
        Dim result As Double = factor
        ' And does not short-circuit, so wall.Diaphragm is indexed even when UseGFRP is False and
        ' must have that element.
        If wall.Diaphragm(BinaryResources.GetInt(1)).HasSteelBeams = CBool(BinaryResources.GetInt(1)) And wall.UseGFRP Then
            result = BinaryResources.GetDouble(9)
        End If
        Return result

    End Function
    ''' <summary>
    ''' With GFRP, the result depends only on whether serviceValue equals a resource value.
    ''' Otherwise factor is returned as given.
    ''' </summary>
    Public Function FS_Wall_Moment_GFRP(ByRef wall As Wall, ByRef factor As Double, ByRef serviceValue As Double) As Double
        If wall.UseGFRP Then
            If serviceValue = BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(250)
            Else
                Return BinaryResources.GetDouble(9)
            End If
        Else
            Return factor
        End If

    End Function

    ''' <summary>
    ''' Divides both reserve values of every element, excluded ones included. For example, 90
    ''' divided by 1.5 becomes 60. A factor of 0 gives infinite or NaN results under Double
    ''' arithmetic.
    ''' </summary>
    Public Sub Vcap_DIVIDE(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal factor As Double)
        Dim ii As Integer
        For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            section.ReserveRatioPositive(ii, stage) = section.ReserveRatioPositive(ii, stage) / factor
            section.ReserveRatioNegative(ii, stage) = section.ReserveRatioNegative(ii, stage) / factor
        Next ii
    End Sub

    Public Sub Vcap_DIVIDE(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal factor As Double, ByRef AddEntry As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2)
        If AddEntry = True Then
            Dim ii As Integer
            Dim BeforeSF As Double
            Dim LOC = section.ReserveRatioPositive.GetUpperBound(BinaryResources.GetInt(1))
            For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()

                ' Keeps the undivided positive value so the entry can show the value before and
                ' after the factor.
                BeforeSF = section.ReserveRatioPositive(ii, stage)
                section.ReserveRatioPositive(ii, stage) = section.ReserveRatioPositive(ii, stage) / factor
                section.ReserveRatioNegative(ii, stage) = section.ReserveRatioNegative(ii, stage) / factor

                With section.MyXML(ii, stage)
                    ' Only the positive side goes into the entry, with the factor rounded to a
                    ' resource count of decimals.
                    .Add_TwoParameterFractionExtended("", "", "", "", "", "", "", "", Math.Round(section.ReserveRatioPositive(ii, stage), info.Style), info.Material, Math.Round(BeforeSF, info.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(factor, BinaryResources.GetInt(2)))
                End With


            Next ii
        Else
            ' Without an entry, the plain overload performs the same division.
            Call Vcap_DIVIDE(stage, section, factor)
        End If

    End Sub

    ''' <summary>
    ''' Computes concrete shear capacities per solver node into solver.RES, using either the slab or
    ''' the rectangular formula. Results are scaled by code.AllowShear and the unit factor sw. The
    ''' diaphragm section is re-copied whenever a node's slab index changes.
    ''' </summary>
    Public Sub Vcapacity_SlurryWall(ByRef solver As WallAnalysis.WallSolver, Vallow() As Double, ByVal stage As Integer, ByVal factor As Double, ByVal unitSystem As Integer, ByVal useRect As Boolean, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef wall As Wall)

        Dim ii As Integer
        Dim ix, jp, Vot As Double
        Dim vf As SectionModule.ConcreteSection
        Dim sw, Mut, Puu, Vot2, Rf As Double
        Dim iww As UnitConversions.UnitConversion
        Dim Amed, Smed As Double
        Dim slabIndex As Integer

        vf = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))

        ' sw, Mut and Puu default to one resource value and change only for unit systems at or
        ' above the threshold below.
        sw = BinaryResources.GetDouble(9)
        Mut = BinaryResources.GetDouble(9)
        Puu = BinaryResources.GetDouble(9)
        Rf = code.AllowShear

        ' The first diaphragm section is copied into vf, so changing units on vf leaves the wall's
        ' section as stored.
        wall.Diaphragm(BinaryResources.GetInt(1)).Copy(vf)

        If unitSystem >= BinaryResources.GetInt(3) Then
            iww = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
            vf.ModifyUnits(iww, CBool(BinaryResources.GetInt(1)))

            ' Shears and pressures go in multiplied by Puu, and the capacity comes out multiplied
            ' by sw, which divides by the same field. Both conversions therefore use one converter
            ' value.
            sw = BinaryResources.GetDouble(9) / iww.PoissonRatio
            Puu = iww.PoissonRatio
            ' Moments use the converter's own moment factor.
            Mut = iww.Moment

        End If

        If vf.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then
            ' The steel area is spread over the flange width by the horizontal spacing. For
            ' example, 1.13 × 100 / 20 = 5.65. Otherwise Amed keeps its default of 0.
            Amed = vf.ShearRebar.SteelArea * vf.FlangeWidth / vf.ShearSpacingHorizontal
        End If
        Smed = vf.ShearSpacingVertical

        ' The starting slab index is read from the node at the same resource index as the
        ' diaphragm copied above, so the section is re-copied only when a node's slab differs.
        slabIndex = solver.RES.SlabIndex(BinaryResources.GetInt(1))


        ' This loop runs to solver.NodeCount() and indexes solver.RES, not a WallSection.
        For ii = BinaryResources.GetInt(1) To solver.NodeCount()
            If solver.RES.Excluded(ii, stage) = False Then

                ' Vot is the larger absolute end shear. For ShearI -50 and ShearJ 30, Vot is 50,
                ' ratioI is 1 and ratioJ is 0.6.
                Vot = Math.Max(Math.Abs(solver.RES.ShearI(ii, stage)), Math.Abs(solver.RES.ShearJ(ii, stage)))
                If Vot > BinaryResources.GetDouble(8) Then
                    Dim ratioI = Math.Abs(solver.RES.ShearI(ii, stage)) / Vot
                    Dim ratioJ = Math.Abs(solver.RES.ShearJ(ii, stage)) / Vot
                    ' The chosen end's shear keeps its sign, and that shear is passed to the
                    ' capacity formulas.
                    If ratioI = BinaryResources.GetDouble(9) Then
                        ix = solver.RES.ShearI(ii, stage)
                    Else
                        ix = solver.RES.ShearJ(ii, stage)
                    End If
                Else
                    ' A shear not above the threshold is replaced by the resource value.
                    ix = BinaryResources.GetDouble(8)
                End If


                jp = solver.RES.Moment(ii, stage)
                Vot2 = solver.RES.Pressure(ii, stage)

                ' On a new slab index, the section is copied, converted and its shear steel
                ' recomputed, with Amed reset first so an earlier slab's value cannot remain.
                If solver.RES.SlabIndex(ii) <> slabIndex Then
                    slabIndex = solver.RES.SlabIndex(ii)
                    wall.Diaphragm(slabIndex).Copy(vf)
                    ' iww is assigned only under the same unit condition, so it is used only when
                    ' it was set above.
                    If unitSystem >= BinaryResources.GetInt(3) Then vf.ModifyUnits(iww, CBool(BinaryResources.GetInt(1)))
                    Amed = BinaryResources.GetDouble(8)
                    If vf.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then
                        Amed = vf.ShearRebar.SteelArea * vf.FlangeWidth / vf.ShearSpacingHorizontal
                    End If
                    Smed = vf.ShearSpacingVertical
                End If


                ' The slab formula takes only the shear. The rectangular one also takes the moment
                ' and pressure, each converted.
                If useRect = False Then
                    solver.RES.ReserveRatioPositive(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Slab(vf, Amed, Smed, Puu * ix)
                    ' Positive and negative capacities get the same value, because the formula
                    ' arguments do not depend on the shear's direction.
                    solver.RES.ReserveRatioNegative(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Slab(vf, Amed, Smed, Puu * ix)


                Else
                    solver.RES.ReserveRatioPositive(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Rect(vf, Amed, Smed, jp * Mut, Puu * ix, Puu * Vot2, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                    solver.RES.ReserveRatioNegative(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Rect(vf, Amed, Smed, jp * Mut, Puu * ix, Puu * Vot2, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                End If

            End If
        Next ii

    End Sub

End Module
