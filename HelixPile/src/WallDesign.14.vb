Imports System.Math

Partial Module WallDesign


#Region "Retaing Wall Optimization"

    ''' <summary>
    ''' Checks the wall's current soldier pile beam twice and keeps the check with the higher
    ''' StressCheck. The first check uses the forces at Lateral_Node under loadcase; the second uses
    ''' the forces at Axial_Node indexed by Lateral_Load_Node. The governing load and check data
    ''' then go to SteelBeamXml.Optimize_Steel_Beam, and its Boolean result is returned.
    ''' </summary>
    Public Function Redesign_SoldierPileWall(ByRef Wal As Wall, loadcase As Integer, ByVal Lateral_Node As Integer, ByVal Lateral_Load_Node As Integer, ByVal Axial_Node As Integer, ByVal Axial_Force As Double, ByVal Axial_Load As Double, ByVal Group As Integer, OK As RedesignHelpers.RedesignSettings, ByRef K As Integer, ByRef EnvelopeVariableCalculationMethod As ProjectInfoHelper.ProjectInfo2, ByRef ShadowReactionNumber As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef Project As CountryLookup.ProjectModel, ByRef OptSettings As PileOptimizer.OptimizationSettings, ByRef Section As SummaryTableBuilder.DesignSection, ByRef StoryIndex As Integer) As Boolean

        Dim ZTR As New SteelDesignChecks.BeamChecker
        Dim ZSF As New FormulaFormatting.FractionBuilder
        ' SBEAM is the wall's current beam section. It is used in both checks, passed to the
        ' optimizer, and written back to the wall only when the optimizer succeeds.
        Dim SBEAM As SteelBeamXml.SteelBeamSection = (Wal.Beam)
        Dim GBX As New SteelBeamXml.BeamCheckData
        ' Each check object starts from the same resource values for Kx, Ky, capacities and
        ' eccentricity, with PhiFactor at zero, before lengths and overstress are applied.
        GBX.Kx = BinaryResources.GetDouble(9)
        GBX.Ky = BinaryResources.GetDouble(9)
        GBX.FlexuralCapacity = BinaryResources.GetDouble(9)
        GBX.ShearCapacity = BinaryResources.GetDouble(9)
        GBX.Eccentricity = BinaryResources.GetDouble(9)
        GBX.AppliedLoad = BinaryResources.GetDouble(198)
        GBX.PhiFactor = 0

        GBX.Lx = Axial_Force
        GBX.Ly = Wal.Lb
        ' Lb is the larger of the wall's Lb and Axial_Force. For example, Wal.Lb = 3 and
        ' Axial_Force = 5 give Lb = 5, so the check never uses a length shorter than the wall's
        ' own Lb.
        GBX.Lb = Max(Wal.Lb, Axial_Force)
        GBX.IsSwayFrame = False
        GBX.IsLocalBuckling = Section.IsSeismic(loadcase)
        Dim INPUT_S_TEMP As New SoilCodeDefaults.SoilCodeSet

        ' Return_TempUserCode fills INPUT_S_TEMP for this load case and story, and only its first
        ' case sets the overstress on GBX. The code set must therefore be filled before
        ' SetBeamCheckOverstress reads it.
        Section.Return_TempUserCode(loadcase, StoryIndex, INPUT_S_TEMP)
        Section.SetBeamCheckOverstress(INPUT_S_TEMP.Cases(0), GBX)

        ' The moment is taken as an absolute value so its sign cannot lower the check. The axial
        ' force comes from the solver's Pressure result at the same node and case.
        Dim PER2 As New BeamLoadFunctions.BeamLoad With {.MomentX = Abs(Solver.RES.Moment(Lateral_Node, loadcase)), .AxialForce = Solver.RES.Pressure(Lateral_Node, loadcase)}
        Dim SSS As String = Nothing
        ' The analysis leaves its result in GBX, whose StressCheck is compared below. SSS receives
        ' the text output and is not read again in this method.
        ZTR.Analyze_SteelBeamComb(SBEAM, PER2, GBX, SSS, SteelCodes.CodeRecords(Group), K, Wal.SteelMatIndex, Wal.UseDoubleChannel, ZSF, EnvelopeVariableCalculationMethod, Nothing)

        Dim GBX2 As New SteelBeamXml.BeamCheckData With {.Kx = BinaryResources.GetDouble(9), .Ky = BinaryResources.GetDouble(9), .FlexuralCapacity = BinaryResources.GetDouble(9), .ShearCapacity = BinaryResources.GetDouble(9), .Eccentricity = BinaryResources.GetDouble(9), .AppliedLoad = BinaryResources.GetDouble(198), .PhiFactor = 0}

        GBX2.Lx = Axial_Load
        GBX2.Ly = Wal.Lb
        GBX2.Lb = Max(Wal.Lb, Axial_Load)
        GBX2.IsSwayFrame = False
        ' In the second check Lateral_Load_Node sits in the case position: it picks the seismic
        ' flag here and the result column of Moment and Pressure below.
        GBX2.IsLocalBuckling = Section.IsSeismic(Lateral_Load_Node)
        Dim INPUT_S As New SoilCodeDefaults.SoilCodeSet

        Section.Return_TempUserCode(loadcase, StoryIndex, INPUT_S)
        Section.SetBeamCheckOverstress(INPUT_S.Cases(0), GBX2)
        Dim PER3 As New BeamLoadFunctions.BeamLoad With {.MomentX = Abs(Solver.RES.Moment(Axial_Node, Lateral_Load_Node)), .AxialForce = Solver.RES.Pressure(Axial_Node, Lateral_Load_Node)}

        Dim SSS2 As String = Nothing
        ZTR.Analyze_SteelBeamComb(SBEAM, PER3, GBX2, SSS2, SteelCodes.CodeRecords(Group), K, Wal.SteelMatIndex, Wal.UseDoubleChannel, ZSF, EnvelopeVariableCalculationMethod, Nothing)
        Dim SBEAM_Governing As SteelBeamXml.BeamCheckData
        Dim PER_Governing As BeamLoadFunctions.BeamLoad
        ' Ties go to the second check. For example, a StressCheck of 0.82 in both picks GBX2 and
        ' PER3.
        If GBX2.StressCheck >= GBX.StressCheck Then

            SBEAM_Governing = GBX2
            PER_Governing = PER3
        Else

            SBEAM_Governing = GBX

            PER_Governing = PER2
        End If
        ' The preferred size list from the optimization settings is passed unchanged to the
        ' optimizer in both branches below.
        Dim T_list As List(Of Double) = OptSettings.ReturnPrefferedWallSizeArray(0, True, EnvelopeVariableCalculationMethod)

        Dim String_Title As String
        Dim SSS3 As String = Nothing
        ' With no configured soldier pile sections, the optimizer is called with SSS3 in the
        ' section argument. Otherwise it searches the SoldierPileSections list instead.
        If PileOptimizer.OptimizationSettings.SoldierPileSections.Count = 0 Then
            Redesign_SoldierPileWall = SteelBeamXml.Optimize_Steel_Beam(SBEAM, PER_Governing, SBEAM_Governing, SSS3, SteelCodes.CodeRecords(Group), OK.WL_SP_KeepWithinLimits, OK.WL_SP_KeepWithinLimits, OK.WL_SP_Dplus, OK.WL_SP_Dminus, K, EnvelopeVariableCalculationMethod, ShadowReactionNumber, Wal.SteelMatIndex, Wal.UseDoubleChannel, 0, String_Title & Wal.Name, Project.Steel, T_list, BinaryResources.GetDouble(3), False)

        Else
            Redesign_SoldierPileWall = SteelBeamXml.Optimize_Steel_Beam(SBEAM, PER_Governing, SBEAM_Governing, PileOptimizer.OptimizationSettings.SoldierPileSections, SteelCodes.CodeRecords(Group), OK.WL_SP_KeepWithinLimits, OK.WL_SP_KeepWithinLimits, OK.WL_SP_Dplus, OK.WL_SP_Dminus, K, EnvelopeVariableCalculationMethod, ShadowReactionNumber, Wal.SteelMatIndex, Wal.UseDoubleChannel, 0, String_Title & Wal.Name, Project.Steel, T_list, BinaryResources.GetDouble(3))
        End If

        ' After a failed search Wal.Beam keeps its previous section.
        If Redesign_SoldierPileWall Then

            Wal.Beam = (SBEAM)
        End If

    End Function

    ''' <summary>
    ''' Follows the same two-check pattern for a sheet pile. The wall's sheet is first converted to
    ''' a beam section, corrosion may reduce that section's properties, and the governing load
    ''' together with a thickness loss Mt2 goes to Optimize_Sheet_Pile.
    ''' </summary>
    Public Function Redesign_Wall_SheetPile(ByRef Wal As Wall, loadcase As Integer, ByVal Lateral_Node As Integer, ByVal Lateral_Load_Node As Integer, ByVal Axial_Node As Integer, ByVal Axial_Force As Double, ByVal Axial_Load As Double, ByVal Group As Integer, OK As RedesignHelpers.RedesignSettings, ByRef K As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef sheetcomb As Integer, ByRef Solver As WallAnalysis.WallSolver, StoryIndex As Integer, Optional ByVal N As Integer = -1)


        Dim Z0 As New SteelDesignChecks.BeamChecker
        Dim SBEAM As SteelBeamXml.SteelBeamSection
        Dim SSS As String = ""
        Dim SSS2 As String = ""
        Dim String_Tile As String = ""
        Dim ZSF As New FormulaFormatting.FractionBuilder
        Dim sheet As SheetPileTools.SheetPileSection = (Wal.Sheet)
        ' Transfer_Sheet_To_Beam fills SBEAM from the sheet using Wal.Esteel, Wal.FySteel, K and
        ' Wal.S. Every check after this works on SBEAM, not on the sheet record.
        SheetPileTools.Transfer_Sheet_To_Beam(sheet,
                   SBEAM,
                   Wal.Esteel, Wal.FySteel, K, Wal.S)


        Dim GBX As New SteelBeamXml.BeamCheckData
        GBX.Kx = BinaryResources.GetDouble(9)
        GBX.Ky = BinaryResources.GetDouble(9)
        GBX.FlexuralCapacity = BinaryResources.GetDouble(9)
        GBX.ShearCapacity = BinaryResources.GetDouble(9)
        GBX.Eccentricity = BinaryResources.GetDouble(9)
        GBX.AppliedLoad = BinaryResources.GetDouble(198)
        GBX.PhiFactor = 0

        GBX.Lx = Axial_Force
        ' Unlike the soldier pile checks, Ly and Lb are zero here, so Lx is the only length that
        ' reaches the check.
        GBX.Ly = 0
        GBX.Lb = 0
        GBX.IsSwayFrame = False

        Dim INPUT_S_TEMP As New SoilCodeDefaults.SoilCodeSet

        Section.Return_TempUserCode(loadcase, StoryIndex, INPUT_S_TEMP)
        Section.SetBeamCheckOverstress(INPUT_S_TEMP.Cases(0), GBX)
        Dim PER2 As New BeamLoadFunctions.BeamLoad With {.MomentX = Abs(Solver.RES.Moment(Lateral_Node, loadcase)), .AxialForce = Solver.RES.Pressure(Lateral_Node, loadcase)}

        Dim sheeterror As Double
        Dim sheeterror2 As Double
        Dim Mt As Double
        Dim Mt_Axial As Double


        ' sheeterror starts at the sheet's nominal Tf and changes only when corrosion is examined.
        ' When it is not examined, Mt stays zero, and zero later turns off the per-candidate
        ' reduction in Optimize_Sheet_Pile.
        sheeterror = Wal.Sheet.Tf
        'Can be changed due to corrosion
        If Section.Walls(0).Stages(loadcase).ShearSettings.ExamineCorrosion Then
            ' The call receives SBEAM, the elevation of Lateral_Node and the stage of wall
            ' sheetcomb. Its return value replaces sheeterror, and Mt is read afterwards as the
            ' thickness loss.
            sheeterror = Section.Walls(0).Stages(loadcase).ShearSettings.AdjustSheetBeamProperties(SBEAM, Solver.RES.EL(Lateral_Node), Section.Walls(sheetcomb).Stages(loadcase), loadcase, Wal.Sheet, Mt, Section.Walls(0).MyWall.X, ZSF, Section.ProjectInfo)
        End If


        ' The check runs with UseDoubleChannel fixed to False and the project info from Section,
        ' whereas the soldier pile path uses the wall's own double-channel setting.
        Z0.Analyze_SteelBeamComb(SBEAM, PER2, GBX, SSS, SteelCodes.CodeRecords(Group), K, Wal.SteelMatIndex, False, ZSF, Section.ProjectInfo, Nothing)


        Dim GBX2 As New SteelBeamXml.BeamCheckData
        GBX2.Kx = BinaryResources.GetDouble(9)
        GBX2.Ky = BinaryResources.GetDouble(9)
        GBX2.FlexuralCapacity = BinaryResources.GetDouble(9)
        GBX2.ShearCapacity = BinaryResources.GetDouble(9)
        GBX2.Eccentricity = BinaryResources.GetDouble(9)
        GBX2.AppliedLoad = BinaryResources.GetDouble(198)
        GBX2.PhiFactor = 0

        GBX2.Lx = Axial_Load
        GBX2.Ly = 0
        GBX2.Lb = 0
        GBX2.IsSwayFrame = False
        Dim INPUT_S As New SoilCodeDefaults.SoilCodeSet

        Section.Return_TempUserCode(loadcase, StoryIndex, INPUT_S)
        Section.SetBeamCheckOverstress(INPUT_S.Cases(0), GBX2)

        Dim PER3 As New BeamLoadFunctions.BeamLoad With {.MomentX = Abs(Solver.RES.Moment(Axial_Node, Lateral_Load_Node)), .AxialForce = Solver.RES.Pressure(Axial_Node, Lateral_Load_Node)}


        sheeterror2 = Wal.Sheet.Tf

        'Can be changed due to corrosion
        If Section.Walls(0).Stages(Lateral_Load_Node).ShearSettings.ExamineCorrosion Then
            ' The second corrosion step uses Lateral_Load_Node as the stage index and the
            ' elevation of Axial_Node, and leaves its loss in Mt_Axial.
            sheeterror2 = Section.Walls(0).Stages(Lateral_Load_Node).ShearSettings.AdjustSheetBeamProperties(SBEAM, Solver.RES.EL(Axial_Node), Section.Walls(sheetcomb).Stages(Lateral_Load_Node), Lateral_Load_Node, Wal.Sheet, Mt_Axial, Section.Walls(0).MyWall.X, ZSF, Section.ProjectInfo)
        End If

        Z0.Analyze_SteelBeamComb(SBEAM, PER3, GBX2, SSS2, SteelCodes.CodeRecords(Group), K, Wal.SteelMatIndex, False, ZSF, Section.ProjectInfo, Nothing)
        Dim SBEAM_Governing As SteelBeamXml.BeamCheckData
        Dim PER_Governing As BeamLoadFunctions.BeamLoad
        Dim Mt2 As Double

        ' The governing pair is chosen by the higher StressCheck, with ties going to the second
        ' check, as in the soldier pile redesign.
        If GBX2.StressCheck >= GBX.StressCheck Then
            SBEAM_Governing = GBX2
            PER_Governing = PER3
            Mt2 = Mt
        Else
            SBEAM_Governing = GBX

            PER_Governing = PER2

            Mt2 = Mt_Axial

        End If


        ' An empty SheetPileSections list selects the overload that loads candidates from the
        ' database, filtered by N. Otherwise the configured list is searched and N is not used.
        If PileOptimizer.OptimizationSettings.SheetPileSections.Count = 0 Then
            Redesign_Wall_SheetPile = Optimize_Sheet_Pile(Wal, Wal.Sheet, PER_Governing, SBEAM_Governing, String_Tile, SteelCodes.CodeRecords(Group), OK.WL_SH_KeepSameMan, K, Mt2, Section.ProjectInfo, N)
        Else
            Redesign_Wall_SheetPile = Optimize_Sheet_Pile(Wal, Wal.Sheet, PER_Governing, SBEAM_Governing, String_Tile, SteelCodes.CodeRecords(Group), OK.WL_SH_KeepSameMan, K, Mt2, Section.ProjectInfo, PileOptimizer.OptimizationSettings.SheetPileSections)

        End If

        ' Wal.Sheet is passed ByRef to the optimizer, so on success the chosen section has already
        ' been written back to the wall. Wal.Beam is then set from SBEAM.
        If Redesign_Wall_SheetPile Then

            Wal.Beam = (SBEAM)
        End If

    End Function

    ''' <summary>
    ''' Scans sheet pile candidates from the database and checks each against the governing load
    ''' PER. It keeps the lightest candidate whose StressCheck is no greater than
    ''' BinaryResources.GetDouble(9). When CHECK is True and the current sheet has a manufacturer,
    ''' only that manufacturer's sections are tried. On success Sheet is replaced and True is
    ''' returned, and SBEAM and RM hold the chosen section's check results.
    ''' </summary>
    Public Function Optimize_Sheet_Pile(ByRef Wal As Wall, ByRef Sheet As SheetPileTools.SheetPileSection, ByRef PER As BeamLoadFunctions.BeamLoad, ByRef SBEAM As SteelBeamXml.BeamCheckData, ByRef RM As String, ByRef Srv As SteelCodes.SteelCode, CHECK As Boolean, ByRef K As Integer, ByRef Mt As Double, ByRef EnvelopeVariableCalculationMethod As ProjectInfoHelper.ProjectInfo2, Optional ByVal N As Integer = -1) As Boolean


        Dim ZC As New SteelDesignChecks.BeamChecker
        Dim i As Integer
        Dim N2 As Integer
        Dim ManufacturerName As String
        Dim ITEMS As New List(Of String)
        Dim THICKS As New List(Of Double)
        Dim WEIGHTS As New List(Of Double)
        Dim AREAS As New List(Of Double)
        Dim MANUFACTURERS As New List(Of String)
        Dim STRESSES() As Double
        Dim PANR() As Boolean
        Dim FOUND As Boolean = False
        Dim Zsf As New FormulaFormatting.FractionBuilder
        Dim SBEAM1 As SteelBeamXml.SteelBeamSection
        Dim param As SheetPileTools.SheetPileSection
        ' Reading Manufacturer from a sheet that is Nothing throws. The catch maps that case to
        ' "--", which sends the code into the unfiltered search below.
        Try
            ManufacturerName = Sheet.Manufacturer
        Catch ex As Exception
            ManufacturerName = "--"
        End Try

        ' Fills five parallel lists with one entry per database section, in the project's unit
        ' system. ITEMS holds the names used to load each section.
        SheetPileTools.UpdateSheetPileListFromDatabase_ARRAY(ITEMS, MANUFACTURERS, THICKS, AREAS, WEIGHTS, EnvelopeVariableCalculationMethod.UnitSystem, N)

        'Determine cases if optimization will take place.
        N2 = ITEMS.Count - 1
        ' STRESSES and PANR are sized to the item count and start at 0 and False. Any entry whose
        ' PANR stays False can never be selected later.
        ReDim STRESSES(N2)
        ReDim PANR(N2)
        SBEAM1 = Nothing
        param = Nothing
        N2 = N2 - 1
        If CHECK = False Or ManufacturerName = "--" Then


            For i = 0 To N2
                SheetPileTools.GetSheetPileFromDatabase(ITEMS(i), param, EnvelopeVariableCalculationMethod.UnitSystem, True, -1)

                SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)
                ' Mt is a thickness loss. A section whose Tf is not larger than Mt is skipped and
                ' keeps PANR False; otherwise its beam properties are reduced. For example, Tf =
                ' 8.5 and Mt = 2 reduce the thickness to 6.5 out of 8.5, while Mt = 9 skips that
                ' section.
                If Mt > 0 Then
                    If Mt >= param.Tf Then
                        Continue For
                    End If
                    Dim Corrosion As New SheetPileDesign.CorrosionParameters
                    Corrosion.AdjustBeamProperties(SBEAM1, param.Tf - Mt, param.Tf, Zsf, EnvelopeVariableCalculationMethod)
                End If

                ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

                ' In the unfiltered search, AREAS and WEIGHTS are overwritten with the converted
                ' beam's A and W, so the weight comparison below uses beam values. The filtered
                ' search keeps the database values.
                AREAS(i) = SBEAM1.A
                WEIGHTS(i) = SBEAM1.W
                STRESSES(i) = SBEAM.StressCheck
                PANR(i) = True

            Next

        Else
            'Search of an appropriate sheet that can carry the loads
            For i = 0 To N2
                ' Manufacturer names are compared without regard to case by upper-casing both
                ' sides. Sections that do not match are marked False and never analysed.
                If MANUFACTURERS.Item(i).ToUpper = ManufacturerName.ToUpper Then


                    SheetPileTools.GetSheetPileFromDatabase(ITEMS(i), param, EnvelopeVariableCalculationMethod.UnitSystem, True, -1)

                    SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)

                    If Mt > 0 Then
                        If Mt >= param.Tf Then
                            Continue For
                        End If
                        Dim Corrosion As New SheetPileDesign.CorrosionParameters
                        Corrosion.AdjustBeamProperties(SBEAM1, param.Tf - Mt, param.Tf, Zsf, EnvelopeVariableCalculationMethod)
                    End If
                    'Main loop
                    ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

                    STRESSES(i) = SBEAM.StressCheck
                    PANR(i) = True
                Else
                    PANR(i) = False
                End If

            Next
        End If

        ' The lightest passing section wins. m starts from resource value 252, so a candidate
        ' heavier than that is never chosen. Because the test is <=, equal weights go to the later
        ' index: passing weights 60, 45 and 45 end with k0 = 2.
        Dim m As Double = BinaryResources.GetDouble(252)
        Dim k0 As Integer = -1

        For k1 = 0 To N2

            If PANR(k1) And STRESSES(k1) <= BinaryResources.GetDouble(9) Then

                ' An exception during the weight comparison is swallowed, and that candidate is
                ' not selected.
                Try
                    If WEIGHTS(k1) <= m Then


                        m = WEIGHTS(k1)

                        k0 = k1
                    End If
                Catch ex As Exception
                End Try
            End If

        Next

        ' The chosen section is reloaded and analysed again, so SBEAM and RM describe it rather
        ' than the last candidate tried in the loop.
        If k0 >= 0 Then
            'Beam's properties including stresses and displacesements

            SheetPileTools.GetSheetPileFromDatabase(ITEMS(k0), param, EnvelopeVariableCalculationMethod.UnitSystem, True, -1)
            SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)

            ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

            Sheet = param
            FOUND = True


        End If


        Return FOUND


    End Function
    ''' <summary>
    ''' Uses the same selection rule as the database overload, but takes candidates from the
    ''' caller's HEAD list. Each section comes straight from HEAD instead of being loaded by name;
    ''' THICKS takes Height and WEIGHTS takes Mass.
    ''' </summary>
    Public Function Optimize_Sheet_Pile(ByRef Wal As Wall, ByRef Sheet As SheetPileTools.SheetPileSection, ByRef PER As BeamLoadFunctions.BeamLoad, ByRef SBEAM As SteelBeamXml.BeamCheckData, ByRef RM As String, ByRef Srv As SteelCodes.SteelCode, CHECK As Boolean, ByRef K As Integer, ByRef Mt As Double, ByRef EnvelopeVariableCalculationMethod As ProjectInfoHelper.ProjectInfo2, ByRef HEAD As List(Of SheetPileTools.SheetPileSection)) As Boolean


        Dim ZC As New SteelDesignChecks.BeamChecker
        Dim i As Integer
        Dim N2 As Integer
        Dim Mana As String
        Dim ITEMS As New List(Of String)
        Dim THICKS As New List(Of Double)
        Dim WEIGHTS As New List(Of Double)
        Dim AREAS As New List(Of Double)
        Dim MANUFACTURERS As New List(Of String)
        Dim STRESSES() As Double
        Dim PANR() As Boolean
        Dim FOUND As Boolean = False
        Dim Zsf As New FormulaFormatting.FractionBuilder
        Dim SBEAM1 As SteelBeamXml.SteelBeamSection
        Dim param As SheetPileTools.SheetPileSection
        Try
            Mana = Sheet.Manufacturer
        Catch ex As Exception
            Mana = "--"
        End Try


        For i = 0 To HEAD.Count - 1
            ITEMS.Add(HEAD(i).Designation)
            THICKS.Add(HEAD(i).Height)
            WEIGHTS.Add(HEAD(i).Mass)
            AREAS.Add(HEAD(i).Area)
            MANUFACTURERS.Add(HEAD(i).Manufacturer)
        Next

        'Determine cases if optimization will take place.
        N2 = ITEMS.Count - 1
        ReDim STRESSES(N2)
        ReDim PANR(N2)
        SBEAM1 = Nothing
        N2 = N2 - 1
        If CHECK = False Or Mana = "--" Then


            For i = 0 To N2
                ' param is the HEAD entry itself, and Transfer_Sheet_To_Beam reads it into SBEAM1.
                param = HEAD(i)
                SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)
                If Mt > 0 Then
                    If Mt >= param.Tf Then
                        Continue For
                    End If
                    Dim Corrosion As New SheetPileDesign.CorrosionParameters
                    Corrosion.AdjustBeamProperties(SBEAM1, param.Tf - Mt, param.Tf, Zsf, EnvelopeVariableCalculationMethod)
                End If

                ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

                ' As in the database overload, AREAS and WEIGHTS are replaced by the converted
                ' beam's A and W only in the unfiltered branch.
                AREAS(i) = SBEAM1.A
                WEIGHTS(i) = SBEAM1.W
                STRESSES(i) = SBEAM.StressCheck
                PANR(i) = True

            Next

        Else
            'Search of an appropriate sheet that can carry the loads
            For i = 0 To N2
                If MANUFACTURERS.Item(i).ToUpper = Mana.ToUpper Then

                    param = HEAD(i)

                    SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)

                    If Mt > 0 Then
                        If Mt >= param.Tf Then
                            Continue For
                        End If
                        Dim Corrosion As New SheetPileDesign.CorrosionParameters
                        Corrosion.AdjustBeamProperties(SBEAM1, param.Tf - Mt, param.Tf, Zsf, EnvelopeVariableCalculationMethod)
                    End If
                    'Main loop
                    ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

                    STRESSES(i) = SBEAM.StressCheck
                    PANR(i) = True
                Else
                    PANR(i) = False
                End If

            Next
        End If

        ' The same lightest-passing rule applies here, with equal weights going to the later
        ' index.
        Dim m As Double = BinaryResources.GetDouble(252)
        Dim k0 As Integer = -1

        For k1 = 0 To N2

            If PANR(k1) And STRESSES(k1) <= BinaryResources.GetDouble(9) Then

                Try
                    If WEIGHTS(k1) <= m Then


                        m = WEIGHTS(k1)

                        k0 = k1
                    End If
                Catch ex As Exception
                End Try
            End If

        Next

        If k0 >= 0 Then
            'Beam's properties including stresses and displacesements

            param = HEAD(k0)
            SheetPileTools.Transfer_Sheet_To_Beam(param, SBEAM1, Wal.Esteel, Wal.FySteel, K, Wal.S)

            ZC.Analyze_SteelBeamComb(SBEAM1, PER, SBEAM, RM, Srv, K, Wal.SteelMatIndex, False, Zsf, EnvelopeVariableCalculationMethod, Nothing)

            ' Sheet receives the chosen HEAD entry, and SBEAM holds the results of the last
            ' analysis.
            Sheet = param
            FOUND = True


        End If


        Return FOUND


    End Function
    ''' <summary>
    ''' Lists the sheet pile sections the database overload of Optimize_Sheet_Pile would consider,
    ''' without running any stress check. It returns every listed section when CHECK is False or Pro
    ''' has no readable manufacturer, and otherwise only the sections from Pro's manufacturer.
    ''' </summary>
    Public Function ReturnListOfSheetpiles(ByRef Pro As SheetPileTools.SheetPileSection, CHECK As Boolean, ByRef EnvelopeVariableCalculationMethod As ProjectInfoHelper.ProjectInfo2, Optional ByVal N As Integer = -1) As List(Of SheetPileTools.SheetPileSection)

        Dim SheetPiles As New List(Of SheetPileTools.SheetPileSection)
        Dim ZC As New SteelDesignChecks.BeamChecker
        Dim i As Integer
        Dim N2 As Integer
        Dim Mana As String
        Dim ITEMS As New List(Of String)
        Dim Height As New List(Of Double)
        Dim WEIGHTS As New List(Of Double)
        Dim AREAS As New List(Of Double)
        Dim MANUFACTURERS As New List(Of String)
        Dim STRESSES() As Double
        Dim s As SheetPileTools.SheetPileSection


        Try
            Mana = Pro.Manufacturer
        Catch ex As Exception
            Mana = "--"
        End Try

        ' The same database lists are filled as in Optimize_Sheet_Pile, so the N filter and unit
        ' system match between the two methods.
        SheetPileTools.UpdateSheetPileListFromDatabase_ARRAY(ITEMS, MANUFACTURERS, Height, AREAS, WEIGHTS, EnvelopeVariableCalculationMethod.UnitSystem, N)

        'Determine cases if optimization will take place.
        N2 = ITEMS.Count - 1
        ReDim STRESSES(N2)

        N2 = N2 - 1
        If CHECK = False Or Mana = "--" Then


            For i = 0 To N2
                ' s is reset to Nothing before each load so the loader is never handed the section
                ' from the previous pass.
                s = Nothing
                SheetPileTools.GetSheetPileFromDatabase(ITEMS(i), s, EnvelopeVariableCalculationMethod.UnitSystem, True, -1)

                SheetPiles.Add(s)
            Next

        Else
            'Search of an appropriate sheet that can carry the loads
            For i = 0 To N2
                ' The manufacturer match ignores case, as in Optimize_Sheet_Pile.
                If MANUFACTURERS.Item(i).ToUpper = Mana.ToUpper Then
                    ' sh is declared inside the loop and starts as Nothing on each pass, which has
                    ' the same effect as resetting s in the other branch.
                    Dim sh As SheetPileTools.SheetPileSection = Nothing

                    SheetPileTools.GetSheetPileFromDatabase(ITEMS(i), sh, EnvelopeVariableCalculationMethod.UnitSystem, True, -1)

                    SheetPiles.Add(sh)
                End If

            Next

        End If

        Return SheetPiles

    End Function

#End Region


End Module
