Partial Module WallDesign
    ' File versions the user-beam and tolerance records changed at, the line end they close
    ' with (the readers step over its two characters), and pi for the hoop buckling formulas.
    Private Const createVersion_8_7 As Double = 8.7
    Private Const createVersion_9_1 As Double = 9.1
    Private Const createVersion_12_0 As Double = 12.0
    Private Const NewLineChar As String = vbCrLf
    ''' <summary>
    ''' The writers close records with NewLineChar and the readers stop at lineChar. Both are
    ''' vbCrLf, and they must stay equal, or the two characters the readers step over will no longer
    ''' match what was written.
    ''' </summary>
    Private Const lineChar As String = vbCrLf
    Private Const PI_Number As Double = Math.PI
    ' The hoop factor of safety of a stage without hoop buckling (the 100 the stages are reset to),
    ' which the corrugated search starts from, and gravity for the metric hoop load.
    Private Const maxFoSHoopSymmetry As Double = 100.0
    Private Const g_acceleration As Double = 9.81
    ' The zero-level tolerance in mm (the 3.0 the SI default sets, converted for other unit
    ' systems), the thin ring's moment of inertia per unit thickness and radius cubed (pi), and
    ' the Euler factor (pi squared) of the hoop buckling load.
    Private Const ToleranceOfZerolevel_mm As Double = 3.0
    Private Const linear_to_angular_moment_of_inertia As Double = PI_Number
    ''' <summary>
    ''' Pi squared is built from PI_Number, so with pi at about 3.1416 the Euler factor is about
    ''' 9.8696.
    ''' </summary>
    Private Const stability_factor As Double = PI_Number * PI_Number
    ' No file gives these two values: the spacing a wall without section (PileRakers) takes when
    ' its spacings are all equal, and the allowed hoop force variation in the bracing (kN/m),
    ' both taken as 1.
    Private Const minimum_value_of_S_for_NullWalls As Double = 1.0
    Private Const allowable_ForceVariation_inBracing_kN_m As Double = 1.0
    ' Design section shape codes (ShapeType 3: the section with springs whose hoop results the
    ' summary table reads, as SummaryTableBuilder.14 and FRM_ModSupport test it).
    Private Enum ShapeCodes
        DesignSection = 3
    End Enum
    ''' <summary>
    ''' Convert a user defined beam to string
    ''' </summary>
    ''' <param name="Text">text to be converted</param>
    ''' <param name="UserBeam">user beam to be converted</param>
    ''' <param name="SepTxt">string separator</param>
    ''' <remarks>used to save a UserBeam to txt</remarks>
    Public Sub UserBeamToString(ByRef Text As String, ByRef UserBeam As UnitConversions.UserBeam, ByRef SepTxt As String, ByRef Vers As Double)
        'v12.0
        Text = Text & UserBeam.Ztop & SepTxt & UserBeam.Zbot & SepTxt & UserBeam.ElasticModulus & SepTxt
        ' Files of version 12.0 and later carry UserMatIndex and Thickness between ElasticModulus
        ' and MomentOfInertia. StringToUserBeam tests the same version, so a record written with
        ' one Vers must be read back with the same Vers, or every later field shifts.
        If Vers >= createVersion_12_0 Then Text = Text & UserBeam.UserMatIndex & SepTxt & UserBeam.Thickness & SepTxt
        ' The record ends with the two-character line end, which StringToUserBeam skips with its
        ' final step of two.
        Text = Text & UserBeam.MomentOfInertia & SepTxt & UserBeam.ERC1 & SepTxt & UserBeam.ERC2 & NewLineChar
    End Sub
    ''' <summary>
    ''' Reads a user defined beam, from a string
    ''' </summary>
    ''' <param name="s">string</param>
    ''' <param name="PosStart">starting position to read from input string</param>
    ''' <param name="UserBeam">User Beam to be filled by the function</param>
    ''' <param name="Vers">Version number</param>
    ''' <param name="sepTxt">string separator</param>
    ''' <returns>the ending position from the input string after reading a user beam</returns>
    ''' <remarks>Used to read a user beam from a txt</remarks>
    Public Function StringToUserBeam(ByRef s As String, ByVal PosStart As Integer, ByRef UserBeam As UnitConversions.UserBeam, ByVal Vers As Double, ByRef sepTxt As String) As Integer
        Dim i As Integer
        Dim txt As String = ""
        ' The last index of s is passed on to GetTextToChar as the limit of each read.
        Dim nch As Integer = s.Length - 1
        i = PosStart
        txt = GetTextToChar(s, i, nch, sepTxt, True)
        UserBeam.Ztop = CDbl(txt)
        ' Each field moves i past the returned text plus one separator character. For example,
        ' with PosStart 0, a Ztop of "10.5" and a one-character separator, i becomes 5, the first
        ' character of Zbot.
        i += txt.Length + 1
        txt = GetTextToChar(s, i, nch, sepTxt, True)
        UserBeam.Zbot = CDbl(txt)
        i += txt.Length + 1
        txt = GetTextToChar(s, i, nch, sepTxt, True)
        UserBeam.ElasticModulus = CDbl(txt)
        i += txt.Length + 1

        If Vers <= createVersion_9_1 Then UserBeam.UserMatIndex = 0

        If Vers >= createVersion_12_0 Then
            txt = GetTextToChar(s, i, nch, sepTxt, True)
            UserBeam.UserMatIndex = CInt(txt)
            ' A negative material index read from the file is clamped to 0, so files holding -1
            ' load with index 0.
            UserBeam.UserMatIndex = System.Math.Max(UserBeam.UserMatIndex, 0)
            i += txt.Length + 1
            txt = GetTextToChar(s, i, nch, sepTxt, True)
            UserBeam.Thickness = CDbl(txt)
            i += txt.Length + 1
        Else
            ' Older files have no material index or thickness fields, so both take defaults and i
            ' is left on the MomentOfInertia field.
            UserBeam.UserMatIndex = 0
            UserBeam.Thickness = zero
        End If

        txt = GetTextToChar(s, i, nch, sepTxt, True)
        UserBeam.MomentOfInertia = CDbl(txt)
        i += txt.Length + 1
        txt = GetTextToChar(s, i, nch, sepTxt, True)
        ' ERC1 and ERC2 go through CInt, so a fractional value in the file is rounded to a whole
        ' number.
        UserBeam.ERC1 = CInt(txt)
        i += txt.Length + 1
        ' The last field ends at the line end rather than at sepTxt. Adding 2 steps over the CR
        ' and LF, so the returned position is the start of the next record.
        txt = GetTextToChar(s, i, nch, lineChar, True)
        UserBeam.ERC2 = CInt(txt)
        i += txt.Length + 2

        Return i
    End Function
    Public Sub ModifyUnits_Wall(ByRef Wall() As Wall, ByRef UnitsOld As UnitConversions.UnitConversion, ByVal Rounding As Boolean, ByRef GeneralInfo As SummaryTableBuilder.DesignSection)
        ' Converts every wall in place. An empty array has upper bound -1, so nothing runs.
        For i = 0 To Wall.GetUpperBound(0)
            ModifyUnits_OneWall(Wall(i), UnitsOld, Rounding)
        Next
    End Sub
    ''' <summary>
    ''' Each stored quantity is multiplied by the UnitsOld factor for its dimension: lengths by L,
    ''' strengths by DensityFactor, moduli by E, and unit weights by SectionModulus divided by L.
    ''' Values are then optionally rounded. Calling it twice converts twice.
    ''' </summary>
    Public Sub ModifyUnits_OneWall(ByRef Wall As Wall, ByRef UnitsOld As UnitConversions.UnitConversion, ByVal Rounding As Boolean)
        Wall.Lb *= UnitsOld.L
        Wall.S *= UnitsOld.L
        Wall.Sact *= UnitsOld.L
        Wall.Spass *= UnitsOld.L
        Wall.Swater *= UnitsOld.L
        Wall.Width *= UnitsOld.L
        Wall.Fc *= UnitsOld.DensityFactor
        Wall.FyRebar *= UnitsOld.DensityFactor
        Wall.FySteel *= UnitsOld.DensityFactor
        Wall.Esteel *= UnitsOld.E
        Wall.Econc *= UnitsOld.E
        Wall.PileOffset *= UnitsOld.L
        Wall.ChannelOffset *= UnitsOld.Dx
        Wall.gConc *= UnitsOld.SectionModulus / UnitsOld.L
        Wall.gSteel *= UnitsOld.SectionModulus / UnitsOld.L
        Wall.Secant_EmptyPile_Size *= UnitsOld.L
        ' Only a positive permeability is scaled, so zero or negative values pass through
        ' unchanged.
        If Wall.Permeability > zero Then Wall.Permeability *= UnitsOld.L
        ' If Offsets is Nothing, GetUpperBound throws and the catch skips the whole loop. An
        ' exception partway through leaves the earlier offsets converted and the later ones not.
        Try
            For j = 0 To Wall.Offsets.GetUpperBound(0)
                Wall.Offsets(j) *= UnitsOld.L
                If Rounding Then Wall.Offsets(j) = System.Math.Round(Wall.Offsets(j), UnitsOld.h)
            Next
        Catch ex As Exception
        End Try
        ' Rounding precision comes from the digit counts held in UnitsOld (h for lengths, n for
        ' strengths, ModulusDigits for moduli, j for ChannelOffset). The unit weights always keep
        ' 4 decimals.
        If Rounding Then
            Wall.Fc = System.Math.Round(Wall.Fc, UnitsOld.n)
            Wall.Lb = System.Math.Round(Wall.Lb, UnitsOld.h)
            Wall.S = System.Math.Round(Wall.S, UnitsOld.h)
            Wall.Sact = System.Math.Round(Wall.Sact, UnitsOld.h)
            Wall.Spass = System.Math.Round(Wall.Spass, UnitsOld.h)
            Wall.Swater = System.Math.Round(Wall.Swater, UnitsOld.h)
            Wall.Width = System.Math.Round(Wall.Width, UnitsOld.h)
            Wall.FyRebar = System.Math.Round(Wall.FyRebar, UnitsOld.n)
            Wall.FySteel = System.Math.Round(Wall.FySteel, UnitsOld.n)
            Wall.Esteel = System.Math.Round(Wall.Esteel, UnitsOld.ModulusDigits)
            Wall.Econc = System.Math.Round(Wall.Econc, UnitsOld.ModulusDigits)
            Wall.gSteel = System.Math.Round(Wall.gSteel, 4)
            Wall.gConc = System.Math.Round(Wall.gConc, 4)
            Wall.PileOffset = System.Math.Round(Wall.PileOffset, UnitsOld.h)
            Wall.ChannelOffset = System.Math.Round(Wall.ChannelOffset, UnitsOld.j)
            Wall.Secant_EmptyPile_Size = System.Math.Round(Wall.Secant_EmptyPile_Size, UnitsOld.h)
        End If
        Try
            For i = 0 To Wall.Diaphragm.GetUpperBound(0)
                ' Diaphragms, steel beam and sheet piles are converted without rounding. Only
                ' SheetPile and Lag_Settings below receive the caller's Rounding flag.
                Wall.Diaphragm(i).ModifyUnits(UnitsOld, False)
            Next
        Catch ex As Exception
        End Try
        ModifyUnits_SteelBeam(Wall.Beam, UnitsOld, False)
        ModifyUnits_SheetPile(Wall.Sheet, UnitsOld, False)
        ModifyUnits_SheetPile(Wall.CombinedSheet, UnitsOld, False)
        CombinedSheetPileAddData_ModifyUnits(UnitsOld, Wall.CombinedSheetData, False)
        Wall.SheetPile.ModifyUnits(UnitsOld, Rounding)
        Try
            Wall.Lag_Settings.ModifyUnits(UnitsOld, Rounding)
        Catch ex As Exception
        End Try
        Try
            ' User beams are converted without rounding. ElasticModulus uses DensityFactor, the
            ' same factor as the wall strengths, and MomentOfInertia uses SecondMoment.
            For i = 0 To Wall.UserBeams.GetUpperBound(0)
                Wall.UserBeams(i).ElasticModulus *= UnitsOld.DensityFactor
                Wall.UserBeams(i).Zbot *= UnitsOld.L
                Wall.UserBeams(i).Ztop *= UnitsOld.L
                Wall.UserBeams(i).MomentOfInertia *= UnitsOld.SecondMoment
                Wall.UserBeams(i).Thickness *= UnitsOld.L
            Next
        Catch ex As Exception
        End Try
        If Wall.WallType = WallTypes.PileRakers Then
            ' The comparison runs after conversion and rounding. For example, S = Sact = Spass =
            ' 2.5 sets all four spacings, Swater included, to 1, whatever Swater held.
            If Wall.S = Wall.Sact And Wall.S = Wall.Spass Then
                Wall.S = minimum_value_of_S_for_NullWalls
                Wall.Sact = minimum_value_of_S_for_NullWalls
                Wall.Spass = minimum_value_of_S_for_NullWalls
                Wall.Swater = minimum_value_of_S_for_NullWalls
            End If
        End If
    End Sub
    ''' <summary>
    ''' Modify wall results units
    ''' </summary>
    ''' <param name="RES">wall results</param>
    ''' <param name="UnitsOld">old units</param>
    ''' <param name="Rounding">rounding</param>
    Public Sub ModifyUnits_WallResults(ByRef RES As WallAnalysis.WallSolver, ByVal Stage_Number As Integer, ByVal UnitsOld As UnitConversions.UnitConversion, ByVal Rounding As Boolean)
        ' Both loops are inclusive, so Stage_Number and NodeCount() must be valid last indices of
        ' every result array. Values are scaled in place, and a second call scales them again.
        For i = 0 To Stage_Number
            For Jp = 0 To RES.NodeCount()
                RES.DisplacementDx(Jp, i) *= UnitsOld.Dx
                RES.SoilStressAq(Jp, i) *= UnitsOld.Dx
                RES.PassivePressureQ(Jp, i) *= UnitsOld.L
                RES.PassivePressureR(Jp, i) *= UnitsOld.L
                RES.RES.Moment(Jp, i) *= UnitsOld.Moment
                RES.RES.CapacityPositive(Jp, i) *= UnitsOld.Moment
                RES.RES.CapacityNegative(Jp, i) *= UnitsOld.Moment
                RES.SurchargeK(Jp, i) *= UnitsOld.SectionModulus
                RES.SurchargeL(Jp, i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsA(Jp).n(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsA(Jp).p(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsA(Jp).q(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsA(Jp).Sv(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsA(Jp).R(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsB(Jp).n(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsB(Jp).p(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsB(Jp).q(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsB(Jp).Sv(i) *= UnitsOld.SectionModulus
                RES.ActiveSpringsB(Jp).R(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsA(Jp).n(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsA(Jp).p(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsA(Jp).q(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsA(Jp).Sv(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsA(Jp).R(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsB(Jp).n(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsB(Jp).p(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsB(Jp).q(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsB(Jp).Sv(i) *= UnitsOld.SectionModulus
                RES.PassiveSpringsB(Jp).R(i) *= UnitsOld.SectionModulus
                RES.AtRestV(Jp, i) *= UnitsOld.SectionModulus
                RES.ResultsRa(Jp, i) *= UnitsOld.SectionModulus
                RES.AtRestT(Jp, i) *= UnitsOld.SectionModulus
                RES.AtRestU(Jp, i) *= UnitsOld.SectionModulus
                RES.PoreWaterI(Jp, i) *= UnitsOld.SectionModulus
                RES.PoreWaterJ(Jp, i) *= UnitsOld.SectionModulus
                RES.EarthquakeAc(Jp, i) *= UnitsOld.SectionModulus
                RES.EarthquakeAd(Jp, i) *= UnitsOld.SectionModulus
                ' Shear and reserve ratio arrays use the PoissonRatio factor, while the pressures
                ' and spring values above use SectionModulus.
                RES.RES.ShearI(Jp, i) *= UnitsOld.PoissonRatio
                RES.RES.ShearJ(Jp, i) *= UnitsOld.PoissonRatio
                RES.RES.ReserveRatioPositive(Jp, i) *= UnitsOld.PoissonRatio
                RES.RES.ReserveRatioNegative(Jp, i) *= UnitsOld.PoissonRatio
                RES.WaterPressureO(Jp, i) *= UnitsOld.SectionModulus
                RES.WaterPressureP(Jp, i) *= UnitsOld.SectionModulus
            Next
        Next
    End Sub
    Public Sub CalculateBucklingHoop_DesignSection(ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef MessageLog As FileUtilities.LogFile, ByRef StageConstruction As CountryLookup.ProjectModel)
        ' Hoop checks run only for shape code 3 with springs enabled. Any other section goes to
        ' the Else branch, which clears the hoop results for all stages.
        If GeneralInfo.ShapeType = ShapeCodes.DesignSection And GeneralInfo.UseSprings Then
            For i = 0 To GeneralInfo.GetNumberOfStages
                GeneralInfo.Walls(0).Stages(i).fr = False
                ' Each stage is cleared first: fr false, fs 100, z and wHoop zero. A stage whose
                ' springs are not calculated therefore keeps these cleared values.
                GeneralInfo.Walls(0).Settings.RES.z(i) = zero
                GeneralInfo.Walls(0).Settings.RES.wHoop(i) = zero
                GeneralInfo.Walls(0).Stages(i).fs = maxFoSHoopSymmetry
                ' aa through ad are set back to zero on every pass of the stage loop, before the
                ' stage's values are folded in.
                GeneralInfo.Walls(0).Settings.RES.aa = zero
                GeneralInfo.Walls(0).Settings.RES.ab = zero
                GeneralInfo.Walls(0).Settings.RES.ac = zero
                GeneralInfo.Walls(0).Settings.RES.ad = zero
                If GeneralInfo.Walls(0).Stages(i).SpringIsCalculated = True Then
                    If GeneralInfo.Walls(0).Stages(i).fa Then
                        ' Settings is passed as the solver, so the wHoop(i) and z(i) that
                        ' Calculate_MinFShoop writes into its RES.RES are the same entries read
                        ' just below. u(i) goes in by value; v(i) goes in by reference.
                        Call Calculate_MinFShoop(CType(GeneralInfo.GetWallSection(0, StageConstruction), Wall), MessageLog, i, GeneralInfo.Walls(0).Stages(i), GeneralInfo.Walls(0).Settings.RES.u(i), GeneralInfo.Walls(0).Settings.RES.v(i), GeneralInfo.Walls(0).Settings.RES.L, GeneralInfo.Walls(0).Settings, GeneralInfo.Walls(0).MyWall, StageConstruction)
                        ' The fold starts from zero, so aa and ac never drop below zero and ab and
                        ' ad never rise above it. For example, u(i) = -3 leaves aa at 0.
                        GeneralInfo.Walls(0).Settings.RES.aa = System.Math.Max(GeneralInfo.Walls(0).Settings.RES.aa, GeneralInfo.Walls(0).Settings.RES.u(i))
                        GeneralInfo.Walls(0).Settings.RES.ab = System.Math.Min(GeneralInfo.Walls(0).Settings.RES.ab, GeneralInfo.Walls(0).Settings.RES.v(i))
                        GeneralInfo.Walls(0).Settings.RES.ac = System.Math.Max(GeneralInfo.Walls(0).Settings.RES.ac, GeneralInfo.Walls(0).Settings.RES.wHoop(i))
                        GeneralInfo.Walls(0).Settings.RES.ad = System.Math.Min(GeneralInfo.Walls(0).Settings.RES.ad, GeneralInfo.Walls(0).Settings.RES.z(i))
                    End If
                    If GeneralInfo.Anchors.Count <> 0 Then
                        For j = 0 To GeneralInfo.Anchors.Count - 1
                            If GeneralInfo.Anchors(j).IsActive(i) Then
                                Dim ztop = GeneralInfo.Anchors(j).Top
                                Dim zbot = GeneralInfo.Anchors(j).Bottom
                                GeneralInfo.Anchors(j).ComputeHoopStresses(i, StageConstruction.Walls, MessageLog, GeneralInfo.Walls(0).Stages(i), GeneralInfo.Walls(0).MyWall, StageConstruction, GeneralInfo.Walls(0).Settings)
                                ' The first buckled anchor in a stage with fr still false takes
                                ' over fs, and later ones keep the minimum. With fr false and
                                ' anchor values 3.1 then 1.8, fs ends at 1.8. If
                                ' Calculate_MinFShoop already set fr, the anchors compete with its
                                ' value.
                                If GeneralInfo.Anchors(j).Buckled(i) Then
                                    If GeneralInfo.Walls(0).Stages(i).fr Then
                                        GeneralInfo.Walls(0).Stages(i).fs = System.Math.Min(GeneralInfo.Walls(0).Stages(i).fs, GeneralInfo.Anchors(j).BucklingStresses(i))
                                    Else
                                        GeneralInfo.Walls(0).Stages(i).fr = True
                                        GeneralInfo.Walls(0).Stages(i).fs = GeneralInfo.Anchors(j).BucklingStresses(i)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' The combined ratios are passed on only after every stage has been processed.
            Call HoopCheck_PassStressToCombinedRatios(GeneralInfo, StageConstruction)
        Else
            GeneralInfo.Walls(0).Settings.RES.aa = zero
            GeneralInfo.Walls(0).Settings.RES.ab = zero
            GeneralInfo.Walls(0).Settings.RES.ac = zero
            GeneralInfo.Walls(0).Settings.RES.ad = zero
            For i = 0 To GeneralInfo.GetNumberOfStages
                GeneralInfo.Walls(0).Stages(i).fr = False
                GeneralInfo.Walls(0).Stages(i).fs = maxFoSHoopSymmetry
                GeneralInfo.Walls(0).Settings.RES.z(i) = zero
                GeneralInfo.Walls(0).Settings.RES.wHoop(i) = zero
            Next
        End If
    End Sub
    Public Sub SetDefaultWallTolerances(ByRef ToleranceResults As UnitConversions.ProfilePoint, ByRef UnitsNew As ProjectInfoHelper.ProjectInfo2)
        ToleranceResults.SoilIndex = 0
        ToleranceResults.Pressure = ToleranceOfZerolevel_mm
        ' Elevation gets the same 100 as the default hoop factor of safety, and SoilIndex starts
        ' at 0.
        ToleranceResults.Elevation = maxFoSHoopSymmetry
        ' For unit systems above si, the 3.0 default is rescaled by the ratio of the si table's Dx
        ' to the Dx of table entry UnitSystem - 1. SI projects keep 3.0 as it is.
        If UnitsNew.UnitSystem > SegmentalJointTools.eUnitSystem.si Then ToleranceResults.Pressure = ToleranceOfZerolevel_mm * UnitConversions.MaterialTable(SegmentalJointTools.eUnitSystem.si).Dx / UnitConversions.MaterialTable(UnitsNew.UnitSystem - 1).Dx
    End Sub
    Public Sub ModifyUnits_ToleranceLimits(ByRef ToleranceResults As UnitConversions.ProfilePoint, ByRef UnitsNew As UnitConversions.UnitConversion, ByRef Rounding As Boolean)
        ' Only Pressure is converted, by the Dx factor and rounded to j digits; SoilIndex and
        ' Elevation are left as they are.
        ToleranceResults.Pressure *= UnitsNew.Dx
        If Rounding Then ToleranceResults.Pressure = System.Math.Round(ToleranceResults.Pressure, UnitsNew.j)
    End Sub
    Public Function HOOP_Buckling_Load(ByVal Q As Double, ByVal R As Double, ByVal Lo As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
        ' Returns pi squared times Q times J over Lo squared, with J = pi R cubed. For example, SI
        ' with Q = 1, R = 2 and Lo = 4 gives J ≈ 25.13, Q = 9.81, and a result of about 152.1. An
        ' Lo of zero gives an infinite or NaN Double rather than an exception.
        Dim J As Double = linear_to_angular_moment_of_inertia * R ^ 3
        If GeneralInfo.UnitSystem = SegmentalJointTools.eUnitSystem.si Then
            Q *= g_acceleration
        Else
            Q *= GeneralInfo.Width
        End If
        Return stability_factor * Q * J / Lo ^ 2
    End Function
    ''' <summary>
    ''' Return the critical stress of a corrugated pipe, according to aashto code
    ''' </summary>
    ''' <param name="E">elasticity modulus</param>
    ''' <param name="rx">radio of girathion</param>
    ''' <param name="Lo">perimeter</param>
    ''' <param name="GeneralInfo">general info</param>
    ''' <param name="Ang">angle of the section axis</param>
    ''' <param name="FySkin">yield stress of the corrugated sheet section</param>
    ''' <param name="A">area</param>
    ''' <param name="Fu">allowable maximum stress of the corrugated sheet section</param>
    Public Function Hoop_BucklingLoadAASHTO(ByVal E As Double, ByVal rx As Double, ByVal Lo As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Ang As Double, ByRef FySkin As Double, ByRef A As Double, ByRef Fu As Double) As Double
        Dim c = 0.58
        ' The coefficient halves to 0.29 when the axis angle is at most 45 degrees.
        If Ang <= 45.0 Then c = 0.29
        Dim rc As Double = 2.0 * Lo * GeneralInfo.Scale
        ' rc is compared with ra to choose a formula. For example, E = 200000, FySkin = 250, rx =
        ' 10 and c = 0.58 give ra ≈ 1222.4. An rc of 2000 then takes the elastic branch: c·rc/rx =
        ' 116, and Fc = 0.5·pi·200000/13456 ≈ 23.35.
        Dim ra = rx / c * System.Math.Sqrt(2.0 * PI_Number * E / FySkin)
        Dim Fc As Double
        If rc < ra Then
            Fc = FySkin - Fu ^ 2 / (4.0 * PI_Number * E) * (c * rc / rx) ^ 2
        Else
            Fc = 0.5 * PI_Number * E / (c * rc / rx) ^ 2
        End If
        ' The stress is capped at FySkin, then scaled by the area and GeneralInfo.Ratio to give a
        ' load.
        Fc = System.Math.Min(FySkin, Fc)
        Return Fc * A * GeneralInfo.Ratio
    End Function
    ''' <summary>
    ''' Sets the stage's fs and fr from the buckling load over the largest compression. Non-secant
    ''' walls use HOOP_Buckling_Load; secant walls scan the nodes with the corrugated-sheet formula.
    ''' When MinLdc is negative it also writes wHoop and z for the stage.
    ''' </summary>
    Public Sub Calculate_MinFShoop(ByRef MyWall As Wall, ByRef MessageLog As FileUtilities.LogFile, ByRef Stage_Number As Integer, ByRef Hoop As StageListHelpers.StageSettings, ByVal MaxLdc As Double, ByRef MinLdc As Double, ByRef Diameter As Double, ByRef RES As WallAnalysis.WallSolver, ByRef WallGeometry As WallAnalysis.RetainingWall, ByRef GeneralInfo As CountryLookup.ProjectModel)
        Dim Q As Double
        Dim FoS As Double
        Dim Pc As Double
        ' Log messages are written only when a log is supplied, so a Nothing log just skips them.
        If MessageLog IsNot Nothing Then MessageLog.WriteMSG(HoopCheck_ComputeHoop)
        Dim L As Double = MyWall.Width
        If Not MessageLog Is Nothing Then MessageLog.WriteStageNumber(Stage_Number, GeneralInfo)
        If Not MessageLog Is Nothing Then MessageLog.WriteMSG(HoopCheck_MaxLdc & CStr(System.Math.Round(L, 3)) & GeneralInfo.GeneralInfo.Panel)
        ' Lo is the distance from the first left surface point to the midpoint of the wall's X and
        ' the first right surface point.
        Dim Lo As Double = (WallGeometry.X + Hoop.RightSurface(0).X) / 2.0 - Hoop.LeftSurface(0).X
        If MyWall.WallType <> WallTypes.Secant Then
            L = System.Math.Max(L, zero)
            Pc = HOOP_Buckling_Load(Q:=Q, R:=L, Lo:=Lo, GeneralInfo:=GeneralInfo.GeneralInfo)
            ' PileRakers walls leave with fr false before fs is touched, so fs keeps the value the
            ' caller set.
            If MyWall.WallType = WallTypes.PileRakers Then
                Hoop.fr = False
                Exit Sub
            End If
            If MinLdc < zero Then
                If Pc > zero Then
                    ' For example, Pc = 150 and MinLdc = -50 give a FoS of 3.0. A Pc of zero or
                    ' less gives 0.
                    FoS = Pc / Math.Abs(MinLdc)
                Else
                    FoS = zero
                End If
                Hoop.fs = FoS
                Hoop.fr = True
                Dim MaxLimit_Allowed_Force As Double = allowable_ForceVariation_inBracing_kN_m
                If GeneralInfo.GeneralInfo.UnitSystem = SegmentalJointTools.eUnitSystem.si Then
                    ' In SI the allowed force is divided by Scale squared; otherwise it is divided
                    ' by Width.
                    MaxLimit_Allowed_Force = allowable_ForceVariation_inBracing_kN_m / GeneralInfo.GeneralInfo.Scale ^ 2
                Else
                    MaxLimit_Allowed_Force = allowable_ForceVariation_inBracing_kN_m / GeneralInfo.GeneralInfo.Width
                End If
                'compute additional results
                If L > zero Then
                    ' Both values are skipped when L is zero, which avoids division by zero. With
                    ' an allowed force of 1, MaxLdc = 20, MinLdc = -50 and L = 2.5, wHoop becomes
                    ' 8 and z becomes -20.
                    RES.RES.wHoop(Stage_Number) = MaxLimit_Allowed_Force * MaxLdc / L
                    RES.RES.z(Stage_Number) = MaxLimit_Allowed_Force * MinLdc / L
                End If
            Else
                Hoop.fs = maxFoSHoopSymmetry
                Hoop.fr = False
            End If
        Else
            Dim PcCorrugated As Double = maxFoSHoopSymmetry
            Dim FoS2 As Double = maxFoSHoopSymmetry
            FoS = maxFoSHoopSymmetry
            For ip = 0 To RES.NodeCount()
                ' The scan stops at the first excluded node, so nodes after it are never checked,
                ' even if they are included again.
                If RES.RES.Excluded(ip, Stage_Number) Then Exit For
                ' The section angle comes from the node's ActiveSpringsB entry, converted with
                ' DEG. The effective area is Area times PercentEffective over 100.
                PcCorrugated = Hoop_BucklingLoadAASHTO(MyWall.CorrugatedSheet.ElasticModulus, MyWall.CorrugatedSheet.RadiusOfGyrationX, Lo, GeneralInfo.GeneralInfo, GeometryHelpers.DEG(RES.ActiveSpringsB(ip).e(Stage_Number)), MyWall.CorrugatedSheet.FySkin, MyWall.CorrugatedSheet.Area * MyWall.CorrugatedSheet.PercentEffective / 100.0, MyWall.CorrugatedSheet.UltimateStrength)
                ' Only compressive (negative) aq values count. A node with aq = -40 and a load of
                ' 120 gives 3.0, which replaces the starting 100. That cap means FoS never exceeds
                ' 100.
                If Math.Abs(System.Math.Min(RES.RES.aq(ip, Stage_Number), zero)) <> zero Then
                    FoS2 = PcCorrugated / Math.Abs(System.Math.Min(RES.RES.aq(ip, Stage_Number), zero))
                    If FoS2 < FoS Then
                        Pc = PcCorrugated
                        FoS = FoS2
                    End If
                End If
            Next
            If MinLdc < zero Then
                Hoop.fs = FoS
                Hoop.fr = True
                Dim MaxLimit_Allowed_Force As Double = allowable_ForceVariation_inBracing_kN_m
                If GeneralInfo.GeneralInfo.UnitSystem = SegmentalJointTools.eUnitSystem.si Then
                    MaxLimit_Allowed_Force = allowable_ForceVariation_inBracing_kN_m / GeneralInfo.GeneralInfo.Scale ^ 2
                Else
                    MaxLimit_Allowed_Force = allowable_ForceVariation_inBracing_kN_m / GeneralInfo.GeneralInfo.Width
                End If
                'compute additional results
                If L > zero Then
                    RES.RES.wHoop(Stage_Number) = MaxLimit_Allowed_Force * MaxLdc / L
                    RES.RES.z(Stage_Number) = MaxLimit_Allowed_Force * MinLdc / L
                End If
            Else
                Hoop.fs = maxFoSHoopSymmetry
                Hoop.fr = False
            End If
        End If
    End Sub
    Public Function ToleranceLimitsToString(ByRef ToleranceResults As UnitConversions.ProfilePoint, ByRef txt As String, ByRef vers As Double) As String
        ' Writes SoilIndex, Pressure and Elevation separated by txt and closed by the line end, in
        ' the order StringToToleranceLimits reads them.
        Return ToleranceResults.SoilIndex & txt & ToleranceResults.Pressure & txt & ToleranceResults.Elevation & lineChar
    End Function
    Public Sub StringToToleranceLimits(ByRef s As String, ByRef ToleranceResults As UnitConversions.ProfilePoint, ByRef txt As String, ByRef vers As Double, ByRef i As Integer, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
        ' Files up to version 8.7 have no tolerance record, so defaults are applied and nothing is
        ' read from s.
        If vers <= createVersion_8_7 Then
            SetDefaultWallTolerances(ToleranceResults, GeneralInfo)
        Else
            ToleranceResults.SoilIndex = UnitConversions.GetTextToCharNew(s, i, txt)
            ToleranceResults.Pressure = UnitConversions.GetTextToCharNew(s, i, txt)
            ' CChar takes the first character of lineChar, so the last field is read up to the
            ' carriage return.
            ToleranceResults.Elevation = UnitConversions.GetTextToCharNew(s, i, CChar(lineChar))
        End If
    End Sub
End Module
