' Rescales and checks the soil spring values of a WallAnalysis.WallSolver for one stage, one wall
' side at a time. Each routine works on the active side (position -1, ActiveSpringsA/B) or the
' passive side (position 1, PassiveSpringsA/B), and any other position value leaves the solver
' unchanged. RecheckSKo_ForWedgeSolution rescales spring Pressure by a cohesion-reduced stress and
' collects warnings. Resist_Kp and Resist_Ko fill each spring's R for a stage from Flow or
' Pressure. Resist_ReCALC_WallFriction passes each qualifying spring to a per-spring helper, then
' sets R at the last B spring to zero.
Imports System.Xml.Serialization
Imports System.Text.Json
Imports System.Text.Json.Serialization

Partial Friend Module SoilSpringSetup


    '29/05/2025=========================================================================================================
    Public Sub RecheckSKo_ForWedgeSolution(noE As Integer, PositionToCheck As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef WarnOrcut As String, ByRef warning As String)
        ' Recomputes the stress term F for each spring whose IsActive flag holds for stage noE.
        ' Where F is positive, it scales that spring's Pressure by Overburden / F and warns when
        ' rounded Porosity / F is not 1. The Stage argument is not read here.
        Dim noDB As Integer, k0 As Double, qp As Double, qa As Double, F As Double, ConsiderSoilIndex As Integer
        ' This general warning is added on every call, before any spring is checked, so WarnOrcut
        ' gets it even when no spring fails.
        WarnOrcut &= warning & " Please revise soil index to satify Ko * Sigma_v < sigma_p "
        ' Holds the soil index of the last spring that reached the warning check. A and B springs
        ' share it across all nodes, so a run of springs from one soil gives one message, and a
        ' soil that comes back after another soil is checked again.
        ConsiderSoilIndex = -1
        If PositionToCheck = -1 Then
            ' The loop starts at node 0, while the Resist_Kp and Resist_Ko loops start at node 1.
            For noDB = 0 To RES.NodeCount
                If RES.ActiveSpringsA(noDB).IsActive(noE) Then
                    qp = RES.ActiveSpringsA(noDB).VoidRatio(noE)
                    ' VoidRatio is used here as an angle in radians. For example, 0.5236 gives sin
                    ' 0.5, so k0 = 0.5 / 1.5 = 0.333.
                    k0 = (1 - Math.Sin(qp)) / (1 + Math.Sin(qp))
                    ' The stress is reduced by twice the cohesion times sqrt(k0). With AtRestV 60,
                    ' k0 0.333 and Cohesion 5: F = 20 - 2 * 5 * 0.577 = 14.23.
                    F = RES.AtRestV(noDB, noE) * k0 - 2 * RES.ActiveSpringsA(noDB).Cohesion(noE) * Math.Sqrt(k0)
                    ' Springs where cohesion cancels the stress (F of zero or less) are skipped,
                    ' so the division below never uses a zero or negative F.
                    If F > 0 Then
                        ' Continuing the example, Pressure is multiplied by Overburden / 14.23.
                        RES.ActiveSpringsA(noDB).Pressure(noE) = RES.ActiveSpringsA(noDB).Pressure(noE) * RES.ActiveSpringsA(noDB).Overburden(noE) / F
                        If RES.ActiveSpringsA(noDB).SoilIndex(noE) <> ConsiderSoilIndex Then
                            ' The ratio is rounded to three decimals so that tiny floating-point
                            ' differences from 1 do not raise a warning.
                            qa = Math.Round(RES.ActiveSpringsA(noDB).Porosity(noE) / F, 3)
                            If qa <> 1 Then
                                WarnOrcut &= warning & " Please revise soil index to satify Ko * Sigma_v < sigma_p (sigma_p of stage = =" & Math.Round(RES.RES.EL(noDB), 3) & " >  Ko * Sigma_v = " & Math.Round(qa, 3) & ")"
                            End If
                            ConsiderSoilIndex = RES.ActiveSpringsA(noDB).SoilIndex(noE)
                        End If
                    End If
                End If
                ' The B spring at the same node follows the same steps and uses the same AtRestV
                ' row.
                If RES.ActiveSpringsB(noDB).IsActive(noE) Then
                    qp = RES.ActiveSpringsB(noDB).VoidRatio(noE)
                    k0 = (1 - Math.Sin(qp)) / (1 + Math.Sin(qp))
                    F = RES.AtRestV(noDB, noE) * k0 - 2 * RES.ActiveSpringsB(noDB).Cohesion(noE) * Math.Sqrt(k0)
                    If F > 0 Then
                        RES.ActiveSpringsB(noDB).Pressure(noE) = RES.ActiveSpringsB(noDB).Pressure(noE) * RES.ActiveSpringsB(noDB).Overburden(noE) / F
                        If RES.ActiveSpringsB(noDB).SoilIndex(noE) <> ConsiderSoilIndex Then
                            qa = Math.Round(RES.ActiveSpringsB(noDB).Porosity(noE) / F, 3)
                            If qa <> 1 Then
                                WarnOrcut &= warning & " Please revise soil index to satify Ko * Sigma_v < sigma_p (sigma_p of stage = =" & Math.Round(RES.RES.EL(noDB), 3) & " >  Ko * Sigma_v = " & Math.Round(qa, 3) & ")"
                            End If
                            ConsiderSoilIndex = RES.ActiveSpringsB(noDB).SoilIndex(noE)
                        End If
                    End If
                End If
            Next
        End If


        '====================================================================
        If PositionToCheck = 1 Then
            ' The passive side repeats the active-side steps but takes its vertical stress from
            ' ResultsRa instead of AtRestV. ConsiderSoilIndex is not reset here, but only one side
            ' runs per call.
            For noDB = 0 To RES.NodeCount
                If RES.PassiveSpringsA(noDB).IsActive(noE) Then
                    qp = RES.PassiveSpringsA(noDB).VoidRatio(noE)
                    k0 = (1 - Math.Sin(qp)) / (1 + Math.Sin(qp))
                    F = RES.ResultsRa(noDB, noE) * k0 - 2 * RES.PassiveSpringsA(noDB).Cohesion(noE) * Math.Sqrt(k0)
                    If F > 0 Then
                        RES.PassiveSpringsA(noDB).Pressure(noE) = RES.PassiveSpringsA(noDB).Pressure(noE) * RES.PassiveSpringsA(noDB).Overburden(noE) / F
                        If RES.PassiveSpringsA(noDB).SoilIndex(noE) <> ConsiderSoilIndex Then
                            qa = Math.Round(RES.PassiveSpringsA(noDB).Porosity(noE) / F, 3)
                            If qa <> 1 Then
                                WarnOrcut &= warning & " Please revise soil index to satify Ko * Sigma_v < sigma_p (sigma_p of stage = =" & Math.Round(RES.RES.EL(noDB), 3) & " >  Ko * Sigma_v = " & Math.Round(qa, 3) & ")"
                            End If
                            ConsiderSoilIndex = RES.PassiveSpringsA(noDB).SoilIndex(noE)
                        End If
                    End If
                End If
                If RES.PassiveSpringsB(noDB).IsActive(noE) Then
                    qp = RES.PassiveSpringsB(noDB).VoidRatio(noE)
                    k0 = (1 - Math.Sin(qp)) / (1 + Math.Sin(qp))
                    F = RES.ResultsRa(noDB, noE) * k0 - 2 * RES.PassiveSpringsB(noDB).Cohesion(noE) * Math.Sqrt(k0)
                    If F > 0 Then
                        RES.PassiveSpringsB(noDB).Pressure(noE) = RES.PassiveSpringsB(noDB).Pressure(noE) * RES.PassiveSpringsB(noDB).Overburden(noE) / F
                        If RES.PassiveSpringsB(noDB).SoilIndex(noE) <> ConsiderSoilIndex Then
                            qa = Math.Round(RES.PassiveSpringsB(noDB).Porosity(noE) / F, 3)
                            If qa <> 1 Then
                                WarnOrcut &= warning & " Please revise soil index to satify Ko * Sigma_v < sigma_p (sigma_p of stage = =" & Math.Round(RES.RES.EL(noDB), 3) & " >  Ko * Sigma_v = " & Math.Round(qa, 3) & ")"
                            End If
                            ConsiderSoilIndex = RES.PassiveSpringsB(noDB).SoilIndex(noE)
                        End If
                    End If
                End If
                '======================================================================================================================================================================================
            Next
        End If
    End Sub


    ''' <summary>
    ''' Sets R for stage i on every spring of one side from the magnitude of its Flow, for nodes 1
    ''' to NodeCount.
    ''' </summary>
    Public Sub Resist_Kp(ByVal i As Integer, ByRef RES As WallAnalysis.WallSolver, position As Integer)
        Dim NodeNo As Integer
        If position = -1 Then
            For NodeNo = 1 To RES.NodeCount
                ' Negating the Boolean comparison gives 1 when IsActive exceeds 1 and 0 otherwise.
                ' So R becomes |Flow| for those springs and 0 for all others.
                RES.ActiveSpringsA(NodeNo).R(i) = Math.Abs((RES.ActiveSpringsA(NodeNo).Flow(i)) * -(RES.ActiveSpringsA(NodeNo).IsActive(i) > 1))
                RES.ActiveSpringsB(NodeNo).R(i) = Math.Abs((RES.ActiveSpringsB(NodeNo).Flow(i)) * -(RES.ActiveSpringsB(NodeNo).IsActive(i) > 1))
            Next
            ' Runs after the loop, so the last B spring's R is always 1, whatever the loop wrote
            ' there.
            RES.ActiveSpringsB(RES.NodeCount).R(i) = 1
        End If
        If position = 1 Then
            For NodeNo = 1 To RES.NodeCount
                RES.PassiveSpringsA(NodeNo).R(i) = Math.Abs((RES.PassiveSpringsA(NodeNo).Flow(i)) * -(RES.PassiveSpringsA(NodeNo).IsActive(i) > 1))
                RES.PassiveSpringsB(NodeNo).R(i) = Math.Abs((RES.PassiveSpringsB(NodeNo).Flow(i)) * -(RES.PassiveSpringsB(NodeNo).IsActive(i) > 1))
            Next
            RES.PassiveSpringsB(RES.NodeCount).R(i) = 1
        End If
    End Sub
    ''' <summary>
    ''' Works like the first overload but only on nodes fromNo to toNo. fromNo and toNo are read and
    ''' never changed.
    ''' </summary>
    Public Sub Resist_Kp(ByVal NoE As Integer, ByRef RES As WallAnalysis.WallSolver, position As Integer, ByRef fromNo As Integer, ByRef toNo As Integer) 'This function use to calculate resistance of pressure at stop for NL
        Dim NodeNo As Integer
        If position = -1 Then
            NodeNo = fromNo
            ' At the lower end node only the B spring is set.
            RES.ActiveSpringsB(NodeNo).R(NoE) = Math.Abs((RES.ActiveSpringsB(NodeNo).Flow(NoE)) * -(RES.ActiveSpringsB(NodeNo).IsActive(NoE) > 1))

            ' Interior nodes get both springs. When toNo is at most fromNo + 1, this loop does not
            ' run.
            For NodeNo = fromNo + 1 To toNo - 1
                RES.ActiveSpringsA(NodeNo).R(NoE) = Math.Abs((RES.ActiveSpringsA(NodeNo).Flow(NoE)) * -(RES.ActiveSpringsA(NodeNo).IsActive(NoE) > 1))
                RES.ActiveSpringsB(NodeNo).R(NoE) = Math.Abs((RES.ActiveSpringsB(NodeNo).Flow(NoE)) * -(RES.ActiveSpringsB(NodeNo).IsActive(NoE) > 1))
            Next
            NodeNo = toNo
            ' At the upper end node only the A spring is set. If fromNo equals toNo, both springs
            ' of that one node get R.
            RES.ActiveSpringsA(NodeNo).R(NoE) = Math.Abs((RES.ActiveSpringsA(NodeNo).Flow(NoE)) * -(RES.ActiveSpringsA(NodeNo).IsActive(NoE) > 1))

            ' The last B spring of the whole side is set to 1 even when toNo is below NodeCount.
            RES.ActiveSpringsB(RES.NodeCount).R(NoE) = 1
        End If
        ' The passive side uses the same end rules: B only at fromNo, A only at toNo.
        If position = 1 Then
            NodeNo = fromNo
            RES.PassiveSpringsB(NodeNo).R(NoE) = Math.Abs((RES.PassiveSpringsB(NodeNo).Flow(NoE)) * -(RES.PassiveSpringsB(NodeNo).IsActive(NoE) > 1))
            For NodeNo = fromNo + 1 To toNo - 1
                RES.PassiveSpringsA(NodeNo).R(NoE) = Math.Abs((RES.PassiveSpringsA(NodeNo).Flow(NoE)) * -(RES.PassiveSpringsA(NodeNo).IsActive(NoE) > 1))
                RES.PassiveSpringsB(NodeNo).R(NoE) = Math.Abs((RES.PassiveSpringsB(NodeNo).Flow(NoE)) * -(RES.PassiveSpringsB(NodeNo).IsActive(NoE) > 1))
            Next
            NodeNo = toNo
            RES.PassiveSpringsA(NodeNo).R(NoE) = Math.Abs((RES.PassiveSpringsA(NodeNo).Flow(NoE)) * -(RES.PassiveSpringsA(NodeNo).IsActive(NoE) > 1))
            RES.PassiveSpringsB(RES.NodeCount).R(NoE) = 1
        End If
    End Sub
    ''' <summary>
    ''' Like Resist_Kp, but builds R from Pressure scaled by SiV. For example, Pressure 12, SiV 0.5
    ''' and a mask of 1 give R = 6; a mask of 0 gives 0.
    ''' </summary>
    Public Sub Resist_Ko(ByVal i As Integer, ByRef RES As WallAnalysis.WallSolver, SiV As Double, position As Integer)
        Dim NodeNo As Integer
        If position = -1 Then
            For NodeNo = 1 To RES.NodeCount
                RES.ActiveSpringsA(NodeNo).R(i) = Math.Abs(RES.ActiveSpringsA(NodeNo).Pressure(i) * -(RES.ActiveSpringsA(NodeNo).IsActive(i) > 1) * SiV)
                RES.ActiveSpringsB(NodeNo).R(i) = Math.Abs(RES.ActiveSpringsB(NodeNo).Pressure(i) * -(RES.ActiveSpringsB(NodeNo).IsActive(i) > 1) * SiV)
            Next
            ' As in Resist_Kp, the last B spring's R is forced to 1 after the loop.
            RES.ActiveSpringsB(RES.NodeCount).R(i) = 1
        End If
        If position = 1 Then
            For NodeNo = 1 To RES.NodeCount
                RES.PassiveSpringsA(NodeNo).R(i) = Math.Abs(RES.PassiveSpringsA(NodeNo).Pressure(i) * -(RES.PassiveSpringsA(NodeNo).IsActive(i) > 1) * SiV)
                RES.PassiveSpringsB(NodeNo).R(i) = Math.Abs(RES.PassiveSpringsB(NodeNo).Pressure(i) * -(RES.PassiveSpringsB(NodeNo).IsActive(i) > 1) * SiV)
            Next
            RES.PassiveSpringsB(RES.NodeCount).R(i) = 1
        End If
    End Sub
    Public Sub Resist_ReCALC_WallFriction(NoE As Integer, position As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef WarnOrcut As String, ByRef warning As String, ByRef WallPressure As SoilCodeDefaults.SoilCodeSet, ByRef RECHECKR As Boolean, ByRef ReCal As FormulaFormatting.FractionBuilder, ByRef superF As WallAnalysis.RetainingWall,
                                                ByRef SoilMaterials As List(Of EarthPressure.SoilLayer2), ByRef SoilColor As ProjectInfoHelper.ProjectInfo2)
        ' EQX and EQY keep Double's default of 0 when Stage.EQ_Use is false, so the helper then
        ' gets no seismic input.
        Dim noDB As Integer, EQX As Double, EQY As Double, SM As Integer
        If Stage.EQ_Use Then
            ' Only a horizontal acceleration whose sign matches the side is kept. With EQ_ax 0.1,
            ' position 1 gives 0.1, while position -1 gives -0.1, which is clamped to 0.
            EQX = Math.Max(Stage.EQ_ax * position, 0)
            EQY = Stage.EQ_ay
            ' Both components are scaled by the factor of the first case in WallPressure.Cases,
            ' whatever case the stage uses.
            EQX *= WallPressure.Cases(0).F_EQ
            EQY *= WallPressure.Cases(0).F_EQ
        End If
        ' SM starts at -1 and is passed to the helper for each spring.
        SM = -1
        If RECHECKR Then
            ' Header lines go into ReCal only when RECHECKR is set; the helper also receives
            ' RECHECKR and ReCal.
            ReCal.Add_SimpleText("=================================================================")
            ReCal.Add_SimpleText("Recalculate soil resistance for stage (auto resolve FailSoil to change from Ea/Ep = Inf to Ea/Ep = finite)")
        End If
        If position = -1 Then
            ' Each side-A or side-B spring that is active for NoE and has a positive VoidRatio is
            ' passed to the helper, along with its node, the label "A", its AtRestV stress and
            ' side sign -1.
            For noDB = 0 To RES.NodeCount
                If RES.ActiveSpringsA(noDB).IsActive(NoE) Then
                    If RES.ActiveSpringsA(noDB).VoidRatio(NoE) > 0 Then
                        Resist_ReCALC_WallFriction_SoilSpring(RES.ActiveSpringsA(noDB), NoE, Stage, RES, SM, noDB, warning, WarnOrcut, EQX, EQY, RECHECKR, ReCal, "A",
                                RES.AtRestV(noDB, NoE), -1, superF, SoilMaterials, SoilColor)
                    End If
                End If
                If RES.ActiveSpringsB(noDB).IsActive(NoE) Then
                    If RES.ActiveSpringsB(noDB).VoidRatio(NoE) > 0 Then
                        Resist_ReCALC_WallFriction_SoilSpring(RES.ActiveSpringsB(noDB), NoE, Stage, RES, SM, noDB, warning, WarnOrcut, EQX, EQY, RECHECKR, ReCal, "A", RES.AtRestV(noDB, NoE), -1, superF, SoilMaterials, SoilColor)
                    End If
                End If
            Next
            ' Unlike Resist_Kp and Resist_Ko, this sets the last B spring's R to 0 after the
            ' helper calls.
            RES.ActiveSpringsB(RES.NodeCount).R(NoE) = 0
        End If
        ' Resetting SM makes the passive pass start from -1 too, whatever the active pass left in
        ' it.
        SM = -1
        If position = 1 Then
            For noDB = 0 To RES.NodeCount
                If RES.PassiveSpringsA(noDB).IsActive(NoE) Then
                    ' Passive springs are passed with the label "P", their ResultsRa stress and
                    ' side sign 1.
                    If RES.PassiveSpringsA(noDB).VoidRatio(NoE) > 0 Then Resist_ReCALC_WallFriction_SoilSpring(RES.PassiveSpringsA(noDB), NoE, Stage, RES, SM, noDB, warning, WarnOrcut, EQX, EQY, RECHECKR, ReCal, "P", RES.ResultsRa(noDB, NoE), 1, superF, SoilMaterials, SoilColor)
                End If
                If RES.PassiveSpringsB(noDB).IsActive(NoE) Then
                    If RES.PassiveSpringsB(noDB).VoidRatio(NoE) > 0 Then Resist_ReCALC_WallFriction_SoilSpring(RES.PassiveSpringsB(noDB), NoE, Stage, RES, SM, noDB, warning, WarnOrcut, EQX, EQY, RECHECKR, ReCal, "P", RES.ResultsRa(noDB, NoE), 1, superF, SoilMaterials, SoilColor)
                End If
            Next
            ' The last passive B spring's R is also set to 0 after the loop.
            RES.PassiveSpringsB(RES.NodeCount).R(NoE) = 0
        End If
    End Sub
End Module
