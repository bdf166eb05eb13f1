Partial Module BasalFootingCalculator
    ''' <summary>
    ''' Computes averaged vertical stresses on both sides of the wall at elevation DR_Active and
    ''' returns them through the last four ByRef doubles. RightActiveThird and LeftActiveThird
    ''' receive the averaged stresses, and LeftActiveThird also includes a strip water term.
    ''' RightActiveSECOND and LeftActiveSECOND receive the water pressures. VerticalStressMethod
    ''' decides which physical side feeds which output. N is the head difference passed by the
    ''' caller and scales both the strip width and the sampling offsets.
    ''' </summary>
    Private Sub SetVerticalStressesForBasal(ByRef VerticalStressMethod As Integer, ByRef DR_Active As Double, ByRef PlacementSetUniqueID As Integer, ByRef DragResistance As StageListHelpers.StageSettings, ByRef MW As SummaryTableBuilder.DesignSection, ByRef RES As WallAnalysis.WallSolver, ByRef N As Double, ByRef SOIL As BoringHelpers.Boring, ByRef COGS As List(Of EarthPressure.SoilLayer2), ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef SGamma_Active As Double, ByRef S_ESTELA As Double, ByRef OUT As FormulaFormatting.FractionBuilder, ByRef CheckOutBool As Boolean, ByRef OutOfPlane3DBasalRightActiveThird As Double, ByRef OutOfPlane3DBasalLeftActiveThird As Double, ByRef OutOfPlane3DBasalRightActiveSECOND As Double, ByRef OutOfPlane3DBasalLeftActiveSECOND As Double, ByRef DR_FromTop_toTerrain As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)
        Dim EsteladoActive As Double
        Dim ShukhlaActive As Double
        Dim GeneralActive As Double
        Dim GeneralProjectedActive As Double
        Dim ShukhlaProjectedActive As Double
        Dim EsteladoProjectedActive As Double

        ' This single-slice analysis exists only to obtain the water force on the base of a strip
        ' next to the wall.
        Dim OutOfPlane3DBasalFailure As New SlopeStability2.SlopeAnalysis
        Dim OutOfPlane3DBasalLeftActiveFIRST As Double
        Dim OutOfPlane3DBasalRightActiveFIRST As Double
        Dim OutOfPlane3DBasalLeftActive As Double
        Dim SliceFlag As Integer

        Dim bExtended As Double
        ' Only the two listed cases assign anything. For any other value, the six stresses and
        ' bExtended stay zero, so both Third outputs become zero and the SECOND outputs keep the
        ' caller's values.
        Select Case VerticalStressMethod
            Case -1
                ReDim OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(0) - 1)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)) = New SlopeStability2.Slice(BinaryResources.GetInt(1))
                OutOfPlane3DBasalFailure.SetOutOfPlane3Dlimits(PlacementSetUniqueID, DR_FromTop_toTerrain, MW, MW.Supports(BinaryResources.GetInt(1)), Project)

                ' SetOutOfPlane3Dlimits must run first: BottomElevation and CenterY are read right
                ' after it and passed on to Qy_Slice.
                OutOfPlane3DBasalLeftActiveFIRST = OutOfPlane3DBasalFailure.BottomElevation
                OutOfPlane3DBasalRightActiveFIRST = OutOfPlane3DBasalFailure.CenterY
                ' The strip runs from the wall's X toward the left, with a width of
                ' GetDouble(2)*N. Its edge heads are the ground surface at each edge, and its base
                ' sits at DR_Active.
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftX = DR_FromTop_toTerrain.X - BinaryResources.GetDouble(2) * N
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightX = DR_FromTop_toTerrain.X
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftHead = SurfaceCalculations.Y_SurfaceGeneral(PlacementSetUniqueID, OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftX, MW, Project)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightHead = SurfaceCalculations.Y_SurfaceGeneral(PlacementSetUniqueID, OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightX, MW, Project)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomLeftY = DR_Active
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomLevel = DR_Active

                ' Qy_Slice computes the slice loads, including the BottomWaterForce read next.
                OutOfPlane3DBasalFailure.Qy_Slice(PlacementSetUniqueID, OutOfPlane3DBasalLeftActiveFIRST, OutOfPlane3DBasalRightActiveFIRST, OutOfPlane3DBasalFailure, MW.Supports(BinaryResources.GetInt(1)), MW, Codes, DragResistance.DR_Side, SliceFlag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), BinaryResources.GetInt(1) <> 0, Nothing, Project)

                ' The water force is divided by the strip width to give a per-width value. For
                ' example, a force of 60 on a strip 12 wide gives 5. A zero N makes this a
                ' division by zero.
                bExtended = OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomWaterForce / (BinaryResources.GetDouble(2) * N)

                ' This side is sampled at the wall X and at offsets of Abs(N) and
                ' GetDouble(17)*Abs(N) away from the wall, using SGamma_Active. The other side is
                ' sampled past WallWidth using S_ESTELA, with one boolean argument flipped.
                GeneralActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X, DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                EsteladoActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X - BinaryResources.GetDouble(17) * Math.Abs(N), DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                ShukhlaActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X - Math.Abs(N), DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                GeneralProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth(), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                EsteladoProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth() + BinaryResources.GetDouble(17) * Math.Abs(N), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                ShukhlaProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth() + Math.Abs(N), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                ' The water pressures are read at the solver's stored water indexes for this
                ' placement set.
                OutOfPlane3DBasalRightActiveSECOND = RES.WaterPressureO(RES.RES.WaterIndexO(PlacementSetUniqueID), PlacementSetUniqueID)
                OutOfPlane3DBasalLeftActiveSECOND = RES.WaterPressureP(RES.RES.WaterIndexP(PlacementSetUniqueID), PlacementSetUniqueID)
            ' This branch mirrors the one above. The strip starts at the first right-surface X and
            ' extends to the right, the sides feeding the Active and Projected values are swapped,
            ' and the two water pressures go to the opposite outputs.
            Case BinaryResources.GetInt(0)
                ReDim OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(0) - 1)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)) = New SlopeStability2.Slice(BinaryResources.GetInt(1))
                OutOfPlane3DBasalFailure.SetOutOfPlane3Dlimits(PlacementSetUniqueID, DR_FromTop_toTerrain, MW, MW.Supports(BinaryResources.GetInt(1)), Project)

                OutOfPlane3DBasalLeftActiveFIRST = OutOfPlane3DBasalFailure.BottomElevation
                OutOfPlane3DBasalRightActiveFIRST = OutOfPlane3DBasalFailure.CenterY
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftX = DragResistance.RightSurface(BinaryResources.GetInt(1)).X
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightX = DragResistance.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(2) * N
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftHead = SurfaceCalculations.Y_SurfaceGeneral(PlacementSetUniqueID, OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).LeftX, MW, Project)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightHead = SurfaceCalculations.Y_SurfaceGeneral(PlacementSetUniqueID, OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).RightX, MW, Project)
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomLeftY = DR_Active
                OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomLevel = DR_Active
                OutOfPlane3DBasalFailure.Qy_Slice(PlacementSetUniqueID, OutOfPlane3DBasalLeftActiveFIRST, OutOfPlane3DBasalRightActiveFIRST, OutOfPlane3DBasalFailure, MW.Supports(BinaryResources.GetInt(1)), MW, Codes, DragResistance.DR_Side, SliceFlag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), BinaryResources.GetInt(1) <> 0, Nothing, Project)

                bExtended = OutOfPlane3DBasalFailure.Slices(BinaryResources.GetInt(1)).BottomWaterForce / (BinaryResources.GetDouble(2) * N)

                GeneralActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth(), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                EsteladoActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth() + BinaryResources.GetDouble(17) * Math.Abs(N), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                ShukhlaActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X + DR_FromTop_toTerrain.WallWidth() + Math.Abs(N), DR_Active, S_ESTELA, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                GeneralProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X, DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                EsteladoProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X - BinaryResources.GetDouble(17) * Math.Abs(N), DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                ShukhlaProjectedActive = SurfaceCalculations.SVE(Project.Slabs, PlacementSetUniqueID, DR_FromTop_toTerrain.X - Math.Abs(N), DR_Active, SGamma_Active, BinaryResources.GetDouble(8), DragResistance, SOIL, DR_FromTop_toTerrain, BinaryResources.GetInt(0) <> 0, ProjectInfo.UnitSystem, COGS, MW, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(0) <> 0, Project)
                OutOfPlane3DBasalLeftActiveSECOND = RES.WaterPressureO(RES.RES.WaterIndexO(PlacementSetUniqueID), PlacementSetUniqueID)
                OutOfPlane3DBasalRightActiveSECOND = RES.WaterPressureP(RES.RES.WaterIndexP(PlacementSetUniqueID), PlacementSetUniqueID)
        End Select
        ' Each side's three samples are summed and divided by a table constant. Only the left
        ' result adds bExtended, so the water term enters one output only.
        OutOfPlane3DBasalRightActiveThird = (GeneralProjectedActive + EsteladoProjectedActive + ShukhlaProjectedActive) / BinaryResources.GetDouble(43)
        OutOfPlane3DBasalLeftActiveThird = (GeneralActive + EsteladoActive + ShukhlaActive) / BinaryResources.GetDouble(43) + bExtended
        ' OutOfPlane3DBasalLeftActive is the left average without bExtended and is used only in
        ' the report lines.
        OutOfPlane3DBasalLeftActive = (GeneralActive + EsteladoActive + ShukhlaActive) / BinaryResources.GetDouble(43)
        ' The report lines are built from text decoded at runtime. They do not change any output
        ' value.
        If CheckOutBool Then
            OUT.Add_SimpleText(TextDecoder.Decode("Eπ_3D=", 60750))
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 59966), CStr(Math.Round(GeneralActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 59299), CStr(Math.Round(EsteladoActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 61274), CStr(Math.Round(ShukhlaActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58831), CStr(Math.Round(OutOfPlane3DBasalLeftActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(TextDecoder.Decode("E7_3D=", 58552), TextDecoder.Decode("Active:=", 61172), CStr(Math.Round(bExtended, BinaryResources.GetInt(2))), ProjectInfo.Grade & TextDecoder.Decode("kN/m2", 61111))
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 59713), CStr(Math.Round(OutOfPlane3DBasalLeftActiveThird, BinaryResources.GetInt(2))), ProjectInfo.Grade & TextDecoder.Decode("kN/m", 59009))

            OUT.Add_SimpleText(TextDecoder.Decode("Sapr_3D=", 57686))
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 58977), CStr(Math.Round(GeneralProjectedActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 62561), CStr(Math.Round(EsteladoProjectedActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 63457), CStr(Math.Round(ShukhlaProjectedActive, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("Active:=", 62634), CStr(Math.Round(OutOfPlane3DBasalRightActiveThird, BinaryResources.GetInt(2))), ProjectInfo.Grade)

        End If
        If DragResistance.WaterData.UseLining = True Then
        End If

        If CheckOutBool Then
            OUT.Add_SimpleEqual(TextDecoder.Decode("Utau_sur=1/3*ToBase=", 60807), TextDecoder.Decode("Active:=", 61373), CStr(Math.Round(OutOfPlane3DBasalRightActiveSECOND, BinaryResources.GetInt(2))), ProjectInfo.Grade)
            OUT.Add_SimpleEqual(TextDecoder.Decode("Utau_sur=1/3*ToBase=", 60807), TextDecoder.Decode("Active:=", 62134), CStr(Math.Round(OutOfPlane3DBasalLeftActiveSECOND, BinaryResources.GetInt(2))), ProjectInfo.Grade)
        End If
    End Sub
    ''' <summary>
    ''' Builds a single circular slip surface for the wall ReinforcemenStringId and returns its
    ''' factor of safety. The circle is centred at (x1, Toptrial) with a radius that reaches the
    ''' active wall bottom. The surface is sliced, loaded and solved by the method matching the
    ''' stage's analysis type. When CheckSkipStab is set, the result is also copied into the stage's
    ''' Basal.
    ''' </summary>
    Public Function Calculate_BasalFSIndex_CircularSlope(ByRef Project As CountryLookup.ProjectModel, ByRef placementsetuniqueid As Integer, ByRef RES As WallAnalysis.WallSolver, ByVal SOIL As BoringHelpers.Boring, ByRef DR_FromTop_toTerrain As StageListHelpers.StageSettings, ByRef DR_plus1_3D As StageListHelpers.StageSettings, ByRef Emphasis As FlowBoundaryHelpers.AnalysisOptions, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef COGS As List(Of EarthPressure.SoilLayer2), ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef MW As SummaryTableBuilder.DesignSection, ByRef maxY As Double, ByRef OutOfPlaneCheck As Boolean, ByRef ReportResultString As String, ByRef ReportTypeString As String, ByRef UseCustomPotentialFailurePlane As Boolean, ByRef W As FormulaFormatting.FractionBuilder, ByRef ReinforcemenStringId As Integer, Optional ByVal CheckSkipStab As Boolean = False) As Double
        Dim SlipCenter As SlopeStability2.SlipPoint

        Dim SearchInfo As SlopeStability2.SlopeSearchSettings

        Dim loopReinforcemenStrings As Integer
        Dim LoopReinforcemenStringsLast As Integer = -1

        Dim LoopReinforcemenStringsArray() As Double
        Dim yPOINT As Double


        Dim PotentialFailurePlane As SlopeStability2.SlopeAnalysis

        Dim H As Double
        Dim ye As Double
        Dim x1 As Double
        Dim GeneratedSection As SurfaceLineModule.SurfaceLine
        Dim OutOfPlane3DBasalLeftActive As Double
        Dim OutOfPlane3DBasalRightActive As Double

        Dim x_TotalxArray() As Double
        Dim y_totalyArray() As Double

        ' This collects the elevations of supports that are active in this placement set and
        ' attached at either end to the wall ReinforcemenStringId. LoopReinforcemenStringsLast
        ' starts at -1 and advances by GetInt(0) for each match, and the array grows to fit it.
        If MW.Supports2.Count <> 0 Then
            For loopReinforcemenStrings = BinaryResources.GetInt(1) To MW.Supports2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If MW.Supports2(loopReinforcemenStrings).IsActive(placementsetuniqueid) Then
                    If MW.Supports2(loopReinforcemenStrings).WallIndex = ReinforcemenStringId Or MW.Supports2(loopReinforcemenStrings).WallIndexEnd = ReinforcemenStringId Then
                        LoopReinforcemenStringsLast += BinaryResources.GetInt(0)
                        ReDim Preserve LoopReinforcemenStringsArray(LoopReinforcemenStringsLast + BinaryResources.GetInt(0) - 1)
                        LoopReinforcemenStringsArray(LoopReinforcemenStringsLast) = MW.Supports2(loopReinforcemenStrings).Elevation
                    End If
                End If
            Next loopReinforcemenStrings
        End If

        Dim loopToptrial As Double
        Dim Toptrial As Double
        ' loopToptrial is the higher and yPOINT the lower of the two ground levels at the wall,
        ' and H is their difference. For example, levels of 8 and 3 give H 5 and yPOINT 3.
        loopToptrial = Math.Max(DR_FromTop_toTerrain.LeftSurface(DR_FromTop_toTerrain.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, DR_FromTop_toTerrain.RightSurface(BinaryResources.GetInt(1)).Y)
        yPOINT = Math.Min(DR_FromTop_toTerrain.LeftSurface(DR_FromTop_toTerrain.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, DR_FromTop_toTerrain.RightSurface(BinaryResources.GetInt(1)).Y)

        H = loopToptrial - yPOINT
        ' With matching supports, the centre height is the lowest support elevation, but never
        ' below the lower ground. For example, supports at 6 and 2 with yPOINT 3 give min 2, then
        ' max 3.
        If LoopReinforcemenStringsLast >= BinaryResources.GetInt(1) Then
            Toptrial = GeometryHelpers.Array_FindMin(LoopReinforcemenStringsArray)
            Toptrial = Math.Max(Toptrial, yPOINT)
        Else
            Toptrial = yPOINT
        End If

        ' The centre X is the first right-surface point when DR_Side is at most GetInt(1);
        ' otherwise it is the solver's x.
        If DR_FromTop_toTerrain.DR_Side <= BinaryResources.GetInt(1) Then
            x1 = DR_FromTop_toTerrain.RightSurface(BinaryResources.GetInt(1)).X
        Else
            x1 = RES.RES.x
        End If

        Dim LoopOverBasal As Double
        ' This is the vertical distance from the centre down to the active wall bottom, used as
        ' the radius. For example, Toptrial 3 and a wall bottom of -9 give 12.
        LoopOverBasal = Toptrial - DR_FromTop_toTerrain.WallBottomActive
        PotentialFailurePlane = New SlopeStability2.SlopeAnalysis
        ' This is an exact floating-point comparison with a table value. When it holds, the factor
        ' of safety is set directly and no slip surface is built.
        If H = BinaryResources.GetDouble(8) Then
            PotentialFailurePlane.FactorOfSafety = BinaryResources.GetDouble(86)
        Else
            ' The search settings are copied from the first support entry and then partly
            ' overridden below. The copy must come first, or the overrides would be lost.
            SlopeStability2.CopySlopeSearch(MW.Supports(BinaryResources.GetInt(1)), SearchInfo, BinaryResources.GetInt(1) <> 0)

            SearchInfo.UseCustomSoilCode = BinaryResources.GetInt(1) <> 0
            SearchInfo.Type = MW.Walls(BinaryResources.GetInt(1)).Stages(placementsetuniqueid).AnalysisType
            SearchInfo.UseUserSurface = BinaryResources.GetInt(0) <> 0
            ' The slice width is the smaller of the radius divided by GetDouble(195) and
            ' GetDouble(17), so deep circles do not get wide slices.
            SearchInfo.SliceWidth = Math.Min(LoopOverBasal / BinaryResources.GetDouble(195), BinaryResources.GetDouble(17))
            SearchInfo.nMIN = BinaryResources.GetDouble(195)
            SearchInfo.nIter = BinaryResources.GetInt(861)
            SearchInfo.Tolerance = BinaryResources.GetDouble(241)
            SlipCenter.X = x1
            SlipCenter.Y = Toptrial
            Dim loopDR_SideplanBarDR_Side As Integer
            loopDR_SideplanBarDR_Side = DR_FromTop_toTerrain.DR_Side
            Dim XcircleArray() As Double
            Dim YcircleArray() As Double
            Dim ZcircleArray() As Double
            ' The circle's coordinates are returned in the X, Y and Z arrays through ByRef.
            ' InsertWall_PointsForWalls then adds wall points to those same arrays.
            SlopeStability2.GenerateSimpleCircleSlip(placementsetuniqueid,
                                        XcircleArray, YcircleArray, ZcircleArray, SearchInfo,
                                        DR_FromTop_toTerrain, x1, Toptrial, LoopOverBasal, loopDR_SideplanBarDR_Side,
                                        MW, Project)

            SlopeStability2.InsertWall_PointsForWalls(XcircleArray, YcircleArray, ZcircleArray, SearchInfo, x1, Toptrial, LoopOverBasal, loopDR_SideplanBarDR_Side, MW, BinaryResources.GetInt(0) <> 0,
                                         BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            ' The radius is enlarged only after the points are generated, so the stored Radius
            ' differs from the one used to build the circle's points.
            LoopOverBasal = LoopOverBasal + BinaryResources.GetDouble(1)

            PotentialFailurePlane.Radius = LoopOverBasal
            PotentialFailurePlane.DR_Side = DR_FromTop_toTerrain.DR_Side

            GeneratedSection = New SurfaceLineModule.SurfaceLine
            ' The circle's points become a surface line, which SetSlices receives as
            ' GeneratedSection.
            GeneratedSection.GenerateFromXYvalues(XcircleArray, YcircleArray, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            ' The limits come from the wall indexed by ReinforcemenStringId. BottomElevation and
            ' CenterY are captured immediately and handed to the solver calls below.
            PotentialFailurePlane.SetOutOfPlane3Dlimits(placementsetuniqueid, MW.Walls(ReinforcemenStringId).MyWall, MW, SearchInfo, Project)
            OutOfPlane3DBasalLeftActive = PotentialFailurePlane.BottomElevation
            OutOfPlane3DBasalRightActive = PotentialFailurePlane.CenterY
            ' This fills the ground surface arrays consumed by SetSlices.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(placementsetuniqueid, MW, x_TotalxArray, y_totalyArray, BinaryResources.GetInt(0) <> 0)

            PotentialFailurePlane.SetSlices(placementsetuniqueid, loopDR_SideplanBarDR_Side, MW, SOIL, COGS, SearchInfo, SlipCenter, ye, ReinforcemenStringId, Codes, BinaryResources.GetInt(1) <> 0, x_TotalxArray, y_totalyArray, MW.UseCustomLineMode, Nothing, Nothing, BinaryResources.GetDouble(195), BinaryResources.GetDouble(98), GeneratedSection, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Project, BinaryResources.GetInt(1) <> 0)
            ' DR_Side is assigned again after slicing and before loads are applied, so Qy_Slice
            ' and the solver use the stage's side.
            PotentialFailurePlane.DR_Side = DR_FromTop_toTerrain.DR_Side
            PotentialFailurePlane.Qy_Slice(placementsetuniqueid, PotentialFailurePlane.BottomElevation, PotentialFailurePlane.CenterY, PotentialFailurePlane, SearchInfo, MW, Codes, DR_FromTop_toTerrain.DR_Side, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), BinaryResources.GetInt(0) <> 0, SlipCenter, Project)
            ' Types 0 and 1 use Bishop, 2 and 3 use Morgenstern-Price with opposite flags, and 4
            ' uses the ordinary method. Any other type runs no solver, and the factor of safety
            ' stays as slicing left it.
            Select Case SearchInfo.Type
                Case 0, 1
                    PotentialFailurePlane.Slope_Bishop(placementsetuniqueid, MW, PotentialFailurePlane, SearchInfo, SOIL, DR_FromTop_toTerrain.DR_Side, SlipCenter, OutOfPlane3DBasalLeftActive, OutOfPlane3DBasalRightActive, MW.ProjectInfo.UnitSystem, COGS, Codes)
                Case 2
                    PotentialFailurePlane.Slope_MorgensternPrice(placementsetuniqueid, MW, PotentialFailurePlane, SearchInfo, SOIL, DR_FromTop_toTerrain.DR_Side, SlipCenter, OutOfPlane3DBasalLeftActive, OutOfPlane3DBasalRightActive, MW.ProjectInfo.UnitSystem, COGS, Codes, BinaryResources.GetInt(1) <> 0)
                Case 3
                    PotentialFailurePlane.Slope_MorgensternPrice(placementsetuniqueid, MW, PotentialFailurePlane, SearchInfo, SOIL, DR_FromTop_toTerrain.DR_Side, SlipCenter, OutOfPlane3DBasalLeftActive, OutOfPlane3DBasalRightActive, MW.ProjectInfo.UnitSystem, COGS, Codes, BinaryResources.GetInt(0) <> 0)
                Case 4
                    PotentialFailurePlane.Slope_Ordinary(placementsetuniqueid, MW, PotentialFailurePlane, SearchInfo, SOIL, DR_FromTop_toTerrain.DR_Side, SlipCenter, OutOfPlane3DBasalLeftActive, OutOfPlane3DBasalRightActive, MW.ProjectInfo.UnitSystem, COGS, Codes)
            End Select

            ' Both the analysis values and its slices are copied into a fresh Basal object on the
            ' stage.
            If CheckSkipStab = True Then
                DR_FromTop_toTerrain.Basal = New SlopeStability2.SlopeAnalysis
                PotentialFailurePlane.Copy(PotentialFailurePlane, DR_FromTop_toTerrain.Basal)
                PotentialFailurePlane.CopySlices(PotentialFailurePlane, DR_FromTop_toTerrain.Basal)
            End If
        End If
        ' On the early path this is the table value set above; otherwise it is the solver's
        ' result.
        Return PotentialFailurePlane.FactorOfSafety
    End Function
End Module
