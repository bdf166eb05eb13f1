' Sets a floor on the surcharge stored on the wall's soil springs for one stage step, using the
' soil at the main support level. A load q is built from that soil's dry unit weight, a unit
' factor and the project gap. SurchargeOnSpringFromKaSV turns q into a surcharge for each spring
' from iSur to iExc, and the results are written in place on the solver. Nothing changes unless
' the excavation level is at or below the active wall top.
Imports System.Windows.Forms
Imports System.Math
Imports System.Numerics

Module ExcavationSurcharge

    ''' <summary>
    ''' 纽约市《DEP支护结构设计与施工安全标准》
    ''' </summary>
    Public Sub NYC_DEP_MinSurcharge(ByRef Ws As StageListHelpers.StageSettings, ByRef Soil As WallAnalysis.WallSolver,
                                    ByRef iStep As Integer,
                                    ByRef Soe As ProjectInfoHelper.ProjectInfo2, ByRef lSoilProperty As List(Of EarthPressure.SoilLayer2), ByRef _DefaultSetup As WallAnalysis.RetainingWall)
        '单位（kN,m）
        Dim gw As Double = BinaryResources.GetDouble(43)
        ' Scales the weight factor when the project's unit system code is above the stored
        ' threshold, so q matches the soil unit weights.
        If Soe.UnitSystem > BinaryResources.GetInt(0) Then gw *= BinaryResources.GetDouble(448)
        '获取Ws主支撑标高上、下的土编号，用这个土来施加附加静止土压力
        Dim iSur As Integer = WallDesign.Find_iSur(Soil, Ws)
        ' Clamps the support index to a lower bound before it indexes the spring arrays.
        iSur = Math.Max(iSur, BinaryResources.GetInt(1))
        '根据墙的前后侧确定上标高位置的土
        Dim iSoil As Integer = BinaryResources.GetInt(0)
        ' The side code decides which spring row supplies the soil layer; a code that matches
        ' neither case leaves iSoil at its initial value.
        Select Case Ws.DR_Side
            Case -1 To -1 + BinaryResources.GetInt(0) '前侧为正
                iSoil = Soil.ActiveSpringsB(iSur).SoilIndex(iStep)
            Case BinaryResources.GetInt(0)
                iSoil = Soil.PassiveSpringsB(iSur).SoilIndex(iStep)
        End Select
        ' Unit weight × factor × gap; for example, a weight of 18, gw of 1 and Gap of 2 give q =
        ' 36.
        Dim q As Double = lSoilProperty(iSoil).UnitWeightDry * gw * Soe.Gap
        Dim iExc As Integer = WallDesign.Find_iExc(Soil, Ws)

        If Ws.GetExcavationLevel <= Ws.WallTopActive Then
            'Ws标高被开挖之前
            'Ka=Ko
            '前侧
            If Ws.DR_Side <= BinaryResources.GetInt(1) Then
                ' Max keeps any larger surcharge already set, so this call only raises the value.
                Soil.SurchargeL(iSur, iStep) = Max(Soil.SurchargeL(iSur, iStep),
                                                  SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.ActiveSpringsB(iSur), iStep, q, _DefaultSetup))
                ' Updates both spring rows between the support and the excavation; after the loop,
                ' iExc itself gets only its A-row value.
                For ix = iSur + BinaryResources.GetInt(0) To iExc - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    '主支撑及滞后的支撑
                    Soil.SurchargeK(ix, iStep) = Max(Soil.SurchargeK(ix, iStep),
                                                  SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.ActiveSpringsA(ix), iStep, q, _DefaultSetup))
                    Soil.SurchargeL(ix, iStep) = Max(Soil.SurchargeL(ix, iStep),
                                                    SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.ActiveSpringsB(ix), iStep, q, _DefaultSetup))
                Next
                '主支撑以下的第一层弹簧
                Soil.SurchargeK(iExc, iStep) = Max(Soil.SurchargeK(iExc, iStep),
                                                  SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.ActiveSpringsA(iExc), iStep, q, _DefaultSetup))
            Else
                '后侧
                Soil.SurchargeL(iSur, iStep) = Min(Soil.SurchargeL(iSur, iStep),
                                                       -SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.PassiveSpringsB(iSur), iStep, q, _DefaultSetup))
                For ix = iSur + BinaryResources.GetInt(0) To iExc - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Back-side values are negative, so Min keeps the larger magnitude, in the
                    ' same way as Max on the front side.
                    Soil.SurchargeK(ix, iStep) = Min(Soil.SurchargeK(ix, iStep),
                                                      -SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.PassiveSpringsA(ix), iStep, q, _DefaultSetup))
                    Soil.SurchargeL(ix, iStep) = Min(Soil.SurchargeL(ix, iStep),
                                                        -SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.PassiveSpringsB(ix), iStep, q, _DefaultSetup))
                Next
                '主支撑以下的第一层弹簧
                Soil.SurchargeK(iExc, iStep) = Min(Soil.SurchargeK(iExc, iStep),
                                              -SurchargeCalculations.SurchargeOnSpringFromKaSV(Soil.PassiveSpringsA(iExc), iStep, q, _DefaultSetup))

            End If
        End If

    End Sub
End Module
