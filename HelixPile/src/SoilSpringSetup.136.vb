' Adds the lateral pressure from one strip surcharge to the wall nodes of stage i, writing an
' optional step-by-step explanation through AW and log lines through ckW. For an active strip that
' is not on the wall, it first gets the factored load q0 from LoadFactor_StripSurcharge and stops
' if either end of a buried strip lies above the ground. It then picks the wall edge the strip
' acts on, from its x against RES.x and the wall width. Next it takes one of three paths: a
' uniform overburden increment added to the at-rest arrays, a StripMethod-specific routine
' (StripSurcharges_ApplyFromVerticalStressAndKa or
' EarthPressureCalculator.CalculateStripSurcharge), or a node-by-node SH_StripLoad pass that
' accumulates into SurchargeK and SurchargeL.
Partial Module SoilSpringSetup

    Partial Public Class MseCalculator
        ''' <summary>
        '''  Adds the lateral pressures of a strip surcharge to the wall nodes of a stage.
        ''' </summary>
        Public Shared Sub Calculate_StripSurcharge(ByVal i As Integer,
    ByRef INPUTS As WallAnalysis.WallSolver,
    ByRef _Stages As StageListHelpers.StageSettings,
    ByRef A_para As SummaryTableBuilder.DesignSection,
    ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
    ByRef CalcCode As Integer,
    ByRef Output As String,
    ByRef IRR_code As Integer,
    ByRef GW_Flow As Boolean,
    ByRef GAMMA_GW As Double,
    ByVal Compute_OverBurden_Surchage_Effect_For_SoilField_Only As Boolean,
    ByVal Force_Ancnr_No_Surcharge_Case As Boolean,
    ByRef Use_LoadFactors As Boolean,
    ByRef DoExplain As Boolean,
    ByRef AW As FormulaFormatting.FractionBuilder,
    ByRef StripMethod As Integer,
    ByRef BoringItem As BoringHelpers.Boring,
    ByRef nVerticalStressAeaLoad As List(Of EarthPressure.SoilLayer2),
    ByRef Soil_Stagem1 As SurchargeCalculations.Surcharge,
    ByRef stripno As Integer,
    ByRef FieldLoadFactor As Double,
    ByRef ckW As FileUtilities.LogFile,
    ByRef Formulas As CountryLookup.ProjectModel
)
            Dim StripEdgeX As Double
            Dim Y_Edge As Double
            Dim StripSurchargeFactor As Double

            Dim XX As GraphDrawing2.DataPoint

            Dim k As Integer
            Dim EL_st As Integer = -1

            Dim Step1, Step2 As Double

            Dim IsSurfaceLoad As Boolean

            ' vv is reused inside the node loop to carry each node's PressureAu and then
            ' PressureAv value into SH_StripLoad.
            Dim vv As Double = BinaryResources.GetDouble(103)

            Dim Y_Ground As Double

            Dim q0 As Double = BinaryResources.GetDouble(9)

            ' FieldFactor never falls below the resource value, even when the caller passes a
            ' smaller or negative FieldLoadFactor.
            Dim FieldFactor As Double = Math.Max(FieldLoadFactor, BinaryResources.GetDouble(8))

            Dim AppliedFieldFactor As Double

            ' len_st keeps this starting value unless the overburden path runs, and it is written
            ' to the closing log line either way.
            Dim len_st As Double = BinaryResources.GetDouble(8)

            Dim LoadFactorsFlag As Boolean = Use_LoadFactors

            Dim StripTopElev As Double

            Dim FIELD_DRIVE As Double = BinaryResources.GetDouble(9)

            Dim LoadFactorText As String

            ' MsgPrefix starts every ckW message this method writes, and it is also passed to
            ' LoadFactor_StripSurcharge.
            Dim MsgPrefix As String = TextDecoder.Decode("", 62350)

            Dim StripX As Double

            Dim CKBC As Boolean
            Dim CutOffAboveGWLCurElevation As Boolean
            Dim REALLY_Compute_OverBurden_Surchage_Effect_For_SoilField_Only As Boolean

            Dim FACT_vv As Double

            Dim MaxPressure As Double
            Dim MaxPressureElev As Double

            ' An inactive strip adds nothing, and only the closing log line is written for it.
            If Soil_Stagem1.IsActive(i) Then

                ' StripTopElev is the higher of the two end elevations; the SH_StripLoad loop uses
                ' it to limit which nodes receive pressure.
                StripTopElev = Math.Max(Soil_Stagem1.GetZ(BinaryResources.GetInt(1), i), Soil_Stagem1.GetZ(BinaryResources.GetInt(0), i))

                EL_st = BinaryResources.GetInt(1)

                LoadFactorText = ""

                ' A strip on the wall skips all pressure work here; control falls through to the
                ' closing log line.
                If Not Soil_Stagem1.IsOnWall Then

                    ' The explanation records both end x values, both end elevations and both
                    ' stage values of the strip, rounded to the resource digit count.
                    If DoExplain Then

                        AW.Add_SimpleText(TextDecoder.Decode("", 57429))
                        AW.Add_SimpleText(TextDecoder.Decode("", 59883) & stripno & TextDecoder.Decode("", 58632) & Soil_Stagem1.Name)

                        AW.Add_SimpleEqual(TextDecoder.Decode("", 61027), TextDecoder.Decode("", 59563), CStr(Math.Round(Soil_Stagem1.GetX(BinaryResources.GetInt(1)), BinaryResources.GetInt(2))), Formulas.GeneralInfo.pan)
                        AW.Add_SimpleEqual(TextDecoder.Decode("", 61027), TextDecoder.Decode("", 63425), CStr(Math.Round(Soil_Stagem1.GetX(BinaryResources.GetInt(0)), BinaryResources.GetInt(2))), Formulas.GeneralInfo.pan)

                        AW.Add_SimpleEqual(TextDecoder.Decode("", 58000), TextDecoder.Decode("", 59563), CStr(Math.Round(Soil_Stagem1.GetZ(BinaryResources.GetInt(1), i), BinaryResources.GetInt(2))), Formulas.GeneralInfo.pan)
                        AW.Add_SimpleEqual(TextDecoder.Decode("", 58000), TextDecoder.Decode("", 63425), CStr(Math.Round(Soil_Stagem1.GetZ(BinaryResources.GetInt(0), i), BinaryResources.GetInt(2))), Formulas.GeneralInfo.pan)

                        AW.Add_SimpleEqual(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 58174), CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(1), i), BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 57681))
                        AW.Add_SimpleEqual(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 59221), CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(0), i), BinaryResources.GetInt(2))), Formulas.GeneralInfo.pan & TextDecoder.Decode("", 60382))

                    End If

                    ' q0 is replaced by the factored strip load, and every later path scales by
                    ' it. LoadFactorText is cleared just before this call, and whatever text it
                    ' holds afterwards is added to Output and to the log.
                    q0 = LoadFactor_StripSurcharge(i, Soil_Stagem1, stripno, A_para, _Stages, CodeSet, CalcCode, LoadFactorText, IRR_code, GW_Flow, GAMMA_GW, MsgPrefix, DoExplain, AW)

                    ' This default is replaced only in the per-node path, when the strip is a
                    ' surface load and load factors are on.
                    AppliedFieldFactor = FieldFactor

                    Output = Output & LoadFactorText

                    If ckW IsNot Nothing Then
                        ckW.WriteMSG(MsgPrefix & LoadFactorText)
                    End If

                    If ckW IsNot Nothing Then
                        ckW.WriteMSG(MsgPrefix & TextDecoder.Decode("", 62245) & CStr(q0))
                    End If

                    If DoExplain Then
                        AW.Add_SimpleEqual(TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62193) & stripno, CStr(Math.Round(q0, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59504))
                    End If

                    ' A buried strip is checked against the ground at each end's own x. If that
                    ' end's elevation is more than the resource tolerance above the ground, the
                    ' strip is taken as not bearing on soil and the method returns before adding
                    ' anything. These early returns also skip the closing log line.
                    If Not Soil_Stagem1.IsSurface Then

                        Y_Ground = SurfaceCalculations.Y_SurfaceNoWalls(i, Soil_Stagem1.GetX(BinaryResources.GetInt(1)), _Stages)

                        If Soil_Stagem1.GetZ(BinaryResources.GetInt(1), i) > Y_Ground + BinaryResources.GetDouble(241) Then

                            If DoExplain Then
                                AW.Add_SimpleText(TextDecoder.Decode("", 58946) & CStr(Math.Round(Y_Ground, BinaryResources.GetInt(2))) & Formulas.GeneralInfo.pan & TextDecoder.Decode("", 57387))
                            End If

                            Return

                        End If

                    End If

                    ' The same test is made for the other end, so one end out of the ground is
                    ' enough to drop the whole strip.
                    If Not Soil_Stagem1.IsSurface Then

                        Y_Ground = SurfaceCalculations.Y_SurfaceNoWalls(i, Soil_Stagem1.GetX(BinaryResources.GetInt(0)), _Stages)

                        If Soil_Stagem1.GetZ(BinaryResources.GetInt(0), i) > Y_Ground + BinaryResources.GetDouble(241) Then

                            If DoExplain Then
                                AW.Add_SimpleText(TextDecoder.Decode("", 58946) & CStr(Math.Round(Y_Ground, BinaryResources.GetInt(2))) & Formulas.GeneralInfo.pan & TextDecoder.Decode("", 57387))
                            End If

                            Return

                        End If

                    End If

                    ' Only the first end's x decides which wall edge the strip loads.
                    StripX = Soil_Stagem1.GetX(BinaryResources.GetInt(1))

                    ' A strip at or left of RES.x acts on the left edge. Y_Edge is the ground
                    ' elevation there, and EL_st = -1 marks this side for the overburden path.
                    If StripX <= INPUTS.RES.x Then

                        StripEdgeX = INPUTS.RES.x
                        _Stages.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                        Y_Edge = SurfaceCalculations.Y_SurfaceNoWalls(StripEdgeX, _Stages)
                        StripSurchargeFactor = BinaryResources.GetDouble(9)
                        EL_st = -1

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 59155))
                        End If

                    ElseIf StripX >= INPUTS.RES.x + INPUTS.RES.W * BinaryResources.GetDouble(234) Then

                        StripEdgeX = INPUTS.RES.x + INPUTS.RES.W
                        Y_Edge = SurfaceCalculations.Y_SurfaceNoWalls(StripEdgeX, _Stages)
                        StripSurchargeFactor = BinaryResources.GetDouble(9)
                        EL_st = BinaryResources.GetInt(0)

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 59657))
                        End If

                    End If

                    ' XX.X stays fixed at the edge x for every node; XX.Y is set per node in the
                    ' SH_StripLoad loop.
                    XX.X = StripEdgeX

                    ' A surface field surcharge adds nothing when the caller forces the anchor
                    ' no-surcharge case.
                    If Soil_Stagem1.IsFieldSurcharge And Soil_Stagem1.IsSurface AndAlso Force_Ancnr_No_Surcharge_Case Then

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 59474))
                        End If

                        Return

                    End If

                    ' In overburden-only mode, a surface field surcharge becomes a single uniform
                    ' pressure on one side of the wall, and this path always returns before the
                    ' StripMethod dispatch.
                    If Compute_OverBurden_Surchage_Effect_For_SoilField_Only AndAlso (Soil_Stagem1.IsFieldSurcharge And Soil_Stagem1.IsSurface) Then

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 63701))
                        End If

                        ' FIELD_DRIVE is reset to its resource default, and the driving-earth
                        ' factor of the selected code case replaces it only when q0 and that
                        ' factor both differ from their resource values.
                        FIELD_DRIVE = BinaryResources.GetDouble(9)

                        If q0 <> BinaryResources.GetDouble(8) AndAlso CodeSet.Cases(BinaryResources.GetInt(1)).F_DriveEarth <> BinaryResources.GetDouble(9) Then

                            FIELD_DRIVE = CodeSet.Cases(BinaryResources.GetInt(1)).F_DriveEarth

                            If DoExplain Then

                                AW.Add_SimpleText(TextDecoder.Decode("", 59044))

                                ' The explanation shows the load with the driving factor divided
                                ' back out. For example, with q0 = 12.5 and F_DriveEarth = 1.25 it
                                ' shows 10.
                                AW.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62297), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62193) & stripno, "", TextDecoder.Decode("", 63082), TextDecoder.Decode("", 60637), "", CStr(Math.Round(q0 / FIELD_DRIVE, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62460), Math.Round(q0, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(FIELD_DRIVE, BinaryResources.GetInt(2)))

                            End If

                        End If

                        ' Left edge: len_st is the stage value of one strip end times q0 /
                        ' FIELD_DRIVE. For example, 0.4 × 12.5 / 1.25 = 4.
                        If EL_st = -1 Then

                            len_st = Soil_Stagem1.GetStageZ(BinaryResources.GetInt(0), i) * q0 / FIELD_DRIVE

                            If DoExplain Then

                                If FIELD_DRIVE <> BinaryResources.GetDouble(9) Then

                                    AW.Add_TwoParameterMultiply(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 60748), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62297), CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(0), i), BinaryResources.GetInt(2))), "", CStr(Math.Round(len_st, BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 57779))

                                Else

                                    AW.Add_TwoParameterMultiply(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 60748), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62193) & stripno, CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(0), i), BinaryResources.GetInt(2))), "", CStr(Math.Round(len_st, BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 57779))

                                End If

                            End If

                            ' A positive increment goes to every node at or below the edge ground
                            ' elevation, and a negative one goes to every node above it. A zero
                            ' result changes nothing. The increment is added to both AtRestV and
                            ' AtRestT, so their sums stay in step.
                            If len_st > BinaryResources.GetDouble(8) Then

                                If DoExplain Then
                                    AW.Add_SimpleEqual(TextDecoder.Decode("", 62073), TextDecoder.Decode("", 57429), CStr(Math.Round(Y_Edge, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57429))
                                End If

                                For k = BinaryResources.GetInt(1) To INPUTS.NodeCount() Step BinaryResources.GetInt(0)
                                    If INPUTS.RES.EL(k) <= Y_Edge Then
                                        INPUTS.AtRestV(k, i) += len_st
                                        INPUTS.AtRestT(k, i) += len_st
                                    End If
                                Next

                                Return

                            ElseIf len_st < BinaryResources.GetDouble(8) Then

                                If DoExplain Then
                                    AW.Add_SimpleEqual(TextDecoder.Decode("", 59637), TextDecoder.Decode("", 57429), CStr(Math.Round(Y_Edge, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57429))
                                End If

                                For k = BinaryResources.GetInt(1) To INPUTS.NodeCount() Step BinaryResources.GetInt(0)
                                    If INPUTS.RES.EL(k) > Y_Edge Then
                                        INPUTS.AtRestV(k, i) += len_st
                                        INPUTS.AtRestT(k, i) += len_st
                                    End If
                                Next

                            End If

                            Return

                        End If

                        ' Right edge: the other end's stage value is used, and the increment goes
                        ' to ResultsRa and AtRestU instead of the left-side arrays.
                        If EL_st = BinaryResources.GetInt(0) Then

                            len_st = Soil_Stagem1.GetStageZ(BinaryResources.GetInt(1), i) * q0 / FIELD_DRIVE

                            If DoExplain Then

                                If FIELD_DRIVE <> BinaryResources.GetDouble(9) Then

                                    AW.Add_TwoParameterMultiply(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 60748), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62297), CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(1), i), BinaryResources.GetInt(2))), "", CStr(Math.Round(len_st, BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 57779))

                                Else

                                    AW.Add_TwoParameterMultiply(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 60748), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62193) & stripno, CStr(Math.Round(Soil_Stagem1.GetStageZ(BinaryResources.GetInt(1), i), BinaryResources.GetInt(2))), "", CStr(Math.Round(len_st, BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 57779))

                                End If

                            End If

                            ' This uses the same sign rule as the left edge: positive at or below
                            ' Y_Edge, negative above it.
                            If len_st > BinaryResources.GetDouble(8) Then

                                If DoExplain Then
                                    AW.Add_SimpleEqual(TextDecoder.Decode("", 60399), TextDecoder.Decode("", 57429), CStr(Math.Round(Y_Edge, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57429))
                                End If

                                For k = BinaryResources.GetInt(1) To INPUTS.NodeCount() Step BinaryResources.GetInt(0)
                                    If INPUTS.RES.EL(k) <= Y_Edge Then
                                        INPUTS.ResultsRa(k, i) += len_st
                                        INPUTS.AtRestU(k, i) += len_st
                                    End If
                                Next

                                Return

                            ElseIf len_st < BinaryResources.GetDouble(8) Then

                                If DoExplain Then
                                    AW.Add_SimpleEqual(TextDecoder.Decode("", 60399), TextDecoder.Decode("", 57429), CStr(Math.Round(Y_Edge, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57429))
                                End If

                                For k = BinaryResources.GetInt(1) To INPUTS.NodeCount() Step BinaryResources.GetInt(0)
                                    If INPUTS.RES.EL(k) > Y_Edge Then
                                        INPUTS.ResultsRa(k, i) += len_st
                                        INPUTS.AtRestU(k, i) += len_st
                                    End If
                                Next

                            End If

                        End If

                        ' When the strip's x lies between the two edge thresholds, neither marker
                        ' test matches and this path adds nothing.
                        Return

                    End If

                    ' The first StripMethod group is chosen by comparing StripMethod with two
                    ' resource thresholds. Inside the group, CKBC and CutOffAboveGWLCurElevation
                    ' get their defaults and are then overridden for particular methods.
                    If StripMethod > BinaryResources.GetInt(1) And If(StripMethod > BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then

                        CKBC = CBool(BinaryResources.GetInt(0))

                        CutOffAboveGWLCurElevation = CBool(BinaryResources.GetInt(1))

                        If StripMethod = BinaryResources.GetInt(3) Or StripMethod = BinaryResources.GetInt(2) Then

                            CKBC = CBool(BinaryResources.GetInt(1))

                        End If

                        If StripMethod = BinaryResources.GetInt(15) Then

                            CutOffAboveGWLCurElevation = CBool(BinaryResources.GetInt(0))

                            CKBC = CBool(BinaryResources.GetInt(0))

                        End If

                        ' The explanation text depends only on the final CKBC flag.
                        If DoExplain Then

                            If CKBC Then

                                AW.Add_SimpleText(TextDecoder.Decode("", 59319))

                            Else

                                AW.Add_SimpleText(TextDecoder.Decode("", 61380))

                            End If

                        End If

                        ' This local flag, not the caller's overburden flag, is what the
                        ' vertical-stress routine receives; one method value turns it the other
                        ' way.
                        REALLY_Compute_OverBurden_Surchage_Effect_For_SoilField_Only = CBool(BinaryResources.GetInt(1))

                        If StripMethod = BinaryResources.GetInt(2) Then

                            REALLY_Compute_OverBurden_Surchage_Effect_For_SoilField_Only = CBool(BinaryResources.GetInt(0))

                        End If

                        ' This override comes after the explanation text above, so for this method
                        ' the explanation reflects the earlier CKBC value.
                        If StripMethod = BinaryResources.GetInt(16) Then

                            CKBC = CBool(BinaryResources.GetInt(1))

                        End If

                        ' The STRIP_BETA used here always comes from the stage at the resource
                        ' index, not from stage i.
                        StripSurcharges_ApplyFromVerticalStressAndKa(Soil_Stagem1, INPUTS, _Stages, A_para, i,
                                                                     A_para.Stages(BinaryResources.GetInt(1)).STRIP_BETA, q0, CKBC,
                                                                     REALLY_Compute_OverBurden_Surchage_Effect_For_SoilField_Only,
                                                                     SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), CutOffAboveGWLCurElevation,
                                                                     nVerticalStressAeaLoad, BoringItem, StripMethod, Formulas)

                    ElseIf StripMethod = BinaryResources.GetInt(17) Then

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 63241))
                        End If

                        ' This method hands all of the work to the earth-pressure module, passing
                        ' the factored q0.
                        EarthPressureModule.EarthPressureCalculator.CalculateStripSurcharge(Soil_Stagem1, i, IRR_code, _Stages, INPUTS, A_para, CodeSet, CalcCode, GW_Flow, GAMMA_GW, q0, Formulas)

                    ElseIf StripMethod = BinaryResources.GetInt(18) Then

                        If DoExplain Then
                            AW.Add_SimpleText(TextDecoder.Decode("", 60906))
                        End If

                        ' This method reuses the vertical-stress routine with fixed flag values in
                        ' place of the ones worked out above.
                        StripSurcharges_ApplyFromVerticalStressAndKa(Soil_Stagem1, INPUTS, _Stages, A_para, i,
                                                                     A_para.Stages(BinaryResources.GetInt(1)).STRIP_BETA, q0, CBool(BinaryResources.GetInt(1)),
                                                                     BinaryResources.GetDouble(3),
                                                                     SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)),
                                                                     nVerticalStressAeaLoad, BoringItem, StripMethod, Formulas)

                    Else

                        ' Default path: each node's surcharge comes from SH_StripLoad, evaluated
                        ' at the fixed edge x.
                        IsSurfaceLoad = Soil_Stagem1.IsSurface

                        ' For a surface strip with load factors on, AppliedFieldFactor is replaced
                        ' by the resource value, so the field factor shown in the explanation is
                        ' not the one used in Step1 and Step2.
                        If Soil_Stagem1.IsSurface And LoadFactorsFlag Then

                            AppliedFieldFactor = BinaryResources.GetDouble(9)

                            If DoExplain Then

                                AW.Add_SimpleText(TextDecoder.Decode("", 62335))

                                AW.Add_SimpleEqual(TextDecoder.Decode("", 59521), TextDecoder.Decode("", 62434), FieldFactor, TextDecoder.Decode("", 57475))

                            End If

                        End If

                        If DoExplain Then

                            If AppliedFieldFactor <> BinaryResources.GetDouble(9) Then

                                AW.Add_SimpleEqual(TextDecoder.Decode("", 59521), TextDecoder.Decode("", 62434), FieldFactor, TextDecoder.Decode("", 60046))

                            End If

                            ' The explained product uses FieldFactor, which can differ from the
                            ' AppliedFieldFactor used in the sums below.
                            AW.Add_TwoParameterMultiply(TextDecoder.Decode("", 60429), TextDecoder.Decode("", 58709), TextDecoder.Decode("", 63082), "", TextDecoder.Decode("", 60429), TextDecoder.Decode("", 62434), CStr(Math.Round(q0 * FieldFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57397))

                        End If

                        ' MaxPressure and MaxPressureElev serve only the explanation summary and
                        ' start from the resource floor and the first node's elevation.
                        MaxPressure = BinaryResources.GetDouble(8)

                        MaxPressureElev = INPUTS.RES.EL(BinaryResources.GetInt(1))

                        For k = BinaryResources.GetInt(1) To INPUTS.NodeCount() Step BinaryResources.GetInt(0)

                            XX.Y = INPUTS.RES.EL(k)

                            ' Each of the two tests yields 1 when the node lies above Y_Edge or,
                            ' respectively, above StripTopElev. Both results are compared with the
                            ' same resource integer to decide whether this node gets pressure.
                            If If(Not (INPUTS.RES.EL(k) <= Y_Edge), 1, 0) = BinaryResources.GetInt(1) And If(Not (INPUTS.RES.EL(k) <= StripTopElev), 1, 0) = BinaryResources.GetInt(1) Then

                                vv = INPUTS.PressureAu(k)

                                ' SH_StripLoad is called twice per node, once with PressureAu and
                                ' once with PressureAv, and each factor is scaled by
                                ' StripSurchargeFactor, q0 and AppliedFieldFactor. For example, a
                                ' factor of 0.3 with q0 = 10 and both other factors at 1 gives 3.
                                FACT_vv = SH_StripLoad(Soil_Stagem1, i, XX, vv, IsSurfaceLoad, _Stages, INPUTS, A_para, LoadFactorsFlag, Soil_Stagem1.CutOffAboveElevation, Formulas, BinaryResources.GetInt(1))

                                Step1 = StripSurchargeFactor * FACT_vv * q0 * AppliedFieldFactor

                                vv = INPUTS.PressureAv(k)

                                FACT_vv = SH_StripLoad(Soil_Stagem1, i, XX, vv, IsSurfaceLoad, _Stages, INPUTS, A_para, LoadFactorsFlag, Soil_Stagem1.CutOffAboveElevation, Formulas, BinaryResources.GetInt(1))

                                Step2 = StripSurchargeFactor * FACT_vv * q0 * AppliedFieldFactor

                                ' The larger magnitude of the two results is tracked with its node
                                ' elevation; the sign is dropped only for this summary.
                                If Math.Max(Math.Abs(Step2), Math.Abs(Step1)) > MaxPressure Then

                                    MaxPressure = Math.Max(Math.Abs(Step2), Math.Abs(Step1))

                                    MaxPressureElev = INPUTS.RES.EL(k)

                                End If

                                ' Results are added, not assigned, so several strips in the same
                                ' stage build up in SurchargeK and SurchargeL.
                                INPUTS.SurchargeK(k, i) = INPUTS.SurchargeK(k, i) + Step1

                                INPUTS.SurchargeL(k, i) = INPUTS.SurchargeL(k, i) + Step2

                            End If
                        Next

                        ' The summary line appears only if some node's magnitude exceeded the
                        ' resource floor.
                        If DoExplain AndAlso MaxPressure > BinaryResources.GetDouble(8) Then

                            AW.Add_SimpleText(TextDecoder.Decode("", 61432) & stripno & TextDecoder.Decode("", 58548) & Soil_Stagem1.Name & TextDecoder.Decode("", 63659))

                            AW.Add_SimpleEqual(TextDecoder.Decode("", 63562), TextDecoder.Decode("", 62194) & stripno & TextDecoder.Decode("", 61582) & CStr(Math.Round(MaxPressureElev, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59832), CStr(Math.Round(MaxPressure, BinaryResources.GetInt(2))), Formulas.GeneralInfo.c & TextDecoder.Decode("", 59003))

                        End If

                    End If

                End If

            End If

            ' This line is reached only for an inactive strip, a strip on the wall, or after the
            ' StripMethod dispatch; every earlier Return skips it. It logs the edge x, the last
            ' node elevation placed in XX.Y and len_st.
            If ckW IsNot Nothing Then
                ckW.WriteMSG(MsgPrefix & TextDecoder.Decode("", 63471) & stripno & TextDecoder.Decode("", 60055) & CStr(XX.X) & TextDecoder.Decode("", 61704) & stripno & TextDecoder.Decode("", 60055) & CStr(XX.Y) & TextDecoder.Decode("", 63452) & stripno & TextDecoder.Decode("", 61602) & CStr(len_st) & TextDecoder.Decode("", 60433))
            End If

        End Sub

    End Class
End Module
