' Schedules and costs the excavation of one stage, with up to four tasks (GRAN, OPT, SANS and INT)
' whose quantities come from the stage's PileLayerData fields co, cr, cp and ct. For each task,
' AUTO_SCHEDULE_EXCAVATION gets a mean crew productivity from CrewDensityEff. GET_PRODUCTIONRATES
' then turns it into per-shift quantities and rates through ProductionRate, and Schedule_Task
' walks the calendar until the quantity is met. GRAN, OPT and SANS run one after another, with
' each start taken from the previous finish. INT runs on its own timeline from the same start
' date. The idle gap between the two timelines is priced by Charge_Downtime. Task costs are
' written back into PileLayerData, and SUM_EXC_COSTS_1 later reads those fields to build per-stage
' totals and running totals across stages.
Partial Module ConstructionTeamXml

    Public Sub AUTO_SCHEDULE_EXCAVATION(ByRef au_frac As Double, ByRef stage As Integer, ByRef Excavs As List(Of StageListHelpers.StageSettings), ByRef wall As WallDesign.Wall, ByRef supports As List(Of SoilReinforcement.Support), ByRef th_ As ProjectInfoHelper.ProjectInfo2, ByRef ci_ As CostReports.CostInputs, ByRef wf As ConstructionTeam, ByRef START_EXC_DATE As Date, ByRef FINISH_EXC_DATE As Date, ByRef START_EXC_FINAL As Date, ByRef TOT_TIME_COST As Double, ByRef CHARGE_BTW As Integer, ByRef tot_time As Double)

        ' BGE and BtP index wf.Crews and that crew's SubCrews, as Charge_Downtime shows; each task
        ' block sets its own pair before calling CrewDensityEff and GET_PRODUCTIONRATES.
        Dim BGE As Integer
        Dim BtP As Integer
        Dim WPT As Integer
        Dim CREW_EFF As Double
        ' These per-shift quantities and rates are shared by all four task blocks, and each
        ' GET_PRODUCTIONRATES call overwrites only the shift types that are enabled in wf.
        Dim REG_PER_H As Double
        Dim SAT_PER_H As Double
        Dim SUN_PER_H As Double
        Dim REG_RATE As Double
        Dim SAT_RATE As Double
        Dim SUN_RATE As Double
        Dim rr4 As Double
        Dim HRS As Double
        Dim OPT_PER_H As Double
        Dim INT_PER_H As Double
        Dim SANS_PER_H As Double
        Dim GRAN_PER_H As Double
        Dim MEAN_TOT_PROD As Double
        Dim GRAN_COST As Double
        Dim OPT_COST As Double
        Dim SANS_COST As Double
        Dim INT_COST As Double

        Dim LF_OFFSET As Double
        'FINAL TIME FOR EACH SHIFT 

        Dim OPT_TIME As Date
        ' OPT_TIME and FT carry the chained GRAN, OPT, SANS timeline; INT_TIME and INT_FT carry
        ' the separate INT timeline. GRAN_FT, OPT_FT and INT_FINAL keep each task's finish for the
        ' downtime comparison further down.
        Dim INT_TIME As Date
        Dim GRAN_FT As Date
        Dim OPT_FT As Date
        Dim INT_FT As Date
        Dim INT_FINAL As Date
        Dim FT As Date

        Dim DTIME As Double

        ' LF_OFFSET is the gap inserted between chained tasks, added in the interval unit given by
        ' BinaryResources.GetInt(15).
        LF_OFFSET = BinaryResources.GetDouble(9)
        ' Every date starts at START_EXC_DATE, so a skipped task still leaves a defined finish.
        ' For example, with no INT quantity, INT_FT and INT_FINAL stay at the start date when the
        ' finish dates are compared.
        OPT_TIME = START_EXC_DATE
        FT = START_EXC_DATE
        GRAN_FT = START_EXC_DATE
        OPT_FT = START_EXC_DATE
        INT_FINAL = START_EXC_DATE
        INT_TIME = OPT_TIME
        INT_FT = OPT_TIME
        ' A quantity is copied only when it is above the BinaryResources.GetDouble(8) threshold;
        ' otherwise the local keeps VB's default of 0, and that task's block below is skipped.
        If Excavs(stage).PileLayerData.co > BinaryResources.GetDouble(8) Then
            GRAN_PER_H = Excavs(stage).PileLayerData.co
        End If
        If Excavs(stage).PileLayerData.cr > BinaryResources.GetDouble(8) Then
            OPT_PER_H = Excavs(stage).PileLayerData.cr
        End If
        If Excavs(stage).PileLayerData.cp > BinaryResources.GetDouble(8) Then
            SANS_PER_H = Excavs(stage).PileLayerData.cp
        End If
        If Excavs(stage).PileLayerData.ct > BinaryResources.GetDouble(8) Then
            INT_PER_H = Excavs(stage).PileLayerData.ct
        End If

        If GRAN_PER_H > BinaryResources.GetDouble(8) Then
            BGE = BinaryResources.GetInt(0)
            BtP = BinaryResources.GetInt(1)
            ' CrewDensityEff returns the mean productivity for this crew and subcrew; WPT and
            ' CREW_EFF are filled as side results and are not read again here.
            MEAN_TOT_PROD = CrewDensityEff(stage, BGE, BtP, wf, wall, Excavs, WPT, ci_, CREW_EFF, CBool(BinaryResources.GetInt(0)))
            ' A non-positive productivity stops the whole routine after a message box, so
            ' FINISH_EXC_DATE, START_EXC_FINAL, CHARGE_BTW and TOT_TIME_COST keep their incoming
            ' values. Tasks already costed keep their written cost fields.
            If MEAN_TOT_PROD <= BinaryResources.GetDouble(8) Then
                MsgBox("MEAN PRODUCTIVITY IS 0 DAYS/SHIFT. CHECK EXCAVATION LOAD DEFINITION", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle)
                Exit Sub
            End If
            GET_PRODUCTIONRATES(stage, BGE, BtP, MEAN_TOT_PROD, Excavs, wall, th_, ci_, wf, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, rr4, tot_time)
            ' Schedule_Task starts at OPT_TIME, writes the finish date into FT and the summed
            ' shift rates into HRS.
            Schedule_Task(ci_, GRAN_PER_H, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, OPT_TIME, FT, HRS)
            ' The cost is the rate sum scaled by au_frac; for example, HRS = 200 and au_frac = 0.5
            ' give GRAN_COST = 100, stored in cg.
            GRAN_COST = HRS * au_frac
            GRAN_FT = FT
            ' Moving OPT_TIME to the GRAN finish is what makes the next task start after this one.
            OPT_TIME = FT
            Excavs(stage).PileLayerData.cg = GRAN_COST
        End If
        If OPT_PER_H > BinaryResources.GetDouble(8) Then
            BGE = BinaryResources.GetInt(0)
            BtP = BinaryResources.GetInt(0)
            MEAN_TOT_PROD = CrewDensityEff(stage, BGE, BtP, wf, wall, Excavs, WPT, ci_, CREW_EFF, CBool(BinaryResources.GetInt(0)))
            If MEAN_TOT_PROD <= BinaryResources.GetDouble(8) Then
                MsgBox("MEAN PRODUCTIVITY IS 0 DAYS/SHIFT. CHECK EXCAVATION LOAD DEFINITION", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle)
                Exit Sub
            End If
            GET_PRODUCTIONRATES(stage, BGE, BtP, MEAN_TOT_PROD, Excavs, wall, th_, ci_, wf, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, rr4, tot_time)
            ' The LF_OFFSET gap is added only when GRAN actually ran, so OPT starting alone begins
            ' exactly at START_EXC_DATE.
            If GRAN_PER_H > BinaryResources.GetDouble(8) Then
                OPT_TIME = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), LF_OFFSET, OPT_TIME)
            End If

            Schedule_Task(ci_, OPT_PER_H, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, OPT_TIME, FT, HRS)
            OPT_COST = HRS * au_frac
            OPT_FT = FT
            OPT_TIME = FT

            Excavs(stage).PileLayerData.cl = OPT_COST

        End If
        ' SANS continues the chain from OPT_TIME, plus the gap if GRAN or OPT ran. It updates FT
        ' through Schedule_Task but does not touch OPT_FT or OPT_TIME, so the downtime checks
        ' below never see the SANS finish directly.
        If SANS_PER_H > BinaryResources.GetDouble(8) Then
            BGE = BinaryResources.GetInt(0)
            BtP = BinaryResources.GetInt(3)
            MEAN_TOT_PROD = CrewDensityEff(stage, BGE, BtP, wf, wall, Excavs, WPT, ci_, CREW_EFF, CBool(BinaryResources.GetInt(0)))
            If MEAN_TOT_PROD <= BinaryResources.GetDouble(8) Then
                MsgBox("MEAN PRODUCTIVITY IS 0 DAYS/SHIFT. CHECK EXCAVATION LOAD DEFINITION", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle)
                Exit Sub
            End If
            GET_PRODUCTIONRATES(stage, BGE, BtP, MEAN_TOT_PROD, Excavs, wall, th_, ci_, wf, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, rr4, tot_time)
            If GRAN_PER_H > BinaryResources.GetDouble(8) Or OPT_PER_H > BinaryResources.GetDouble(8) Then
                OPT_TIME = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), LF_OFFSET, OPT_TIME)
            End If
            Schedule_Task(ci_, SANS_PER_H, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, OPT_TIME, FT, HRS)
            SANS_COST = HRS * au_frac
            Excavs(stage).PileLayerData.cj = SANS_COST

        End If
        If INT_PER_H > BinaryResources.GetDouble(8) Or INT_PER_H > BinaryResources.GetDouble(8) Then
            BGE = BinaryResources.GetInt(0)
            BtP = BinaryResources.GetInt(2)
            MEAN_TOT_PROD = CrewDensityEff(stage, BGE, BtP, wf, wall, Excavs, WPT, ci_, CREW_EFF, CBool(BinaryResources.GetInt(0)))
            If MEAN_TOT_PROD <= BinaryResources.GetDouble(8) Then
                MsgBox("MEAN PRODUCTIVITY IS 0 DAYS/SHIFT. CHECK EXCAVATION LOAD DEFINITION", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle)
                Exit Sub
            End If

            GET_PRODUCTIONRATES(stage, BGE, BtP, MEAN_TOT_PROD, Excavs, wall, th_, ci_, wf, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, rr4, tot_time)
            ' INT is scheduled from INT_TIME, the original start, independent of the chained
            ' tasks, and its finish goes to INT_FT and then INT_FINAL.
            Schedule_Task(ci_, INT_PER_H, REG_PER_H, SAT_PER_H, SUN_PER_H, REG_RATE, SAT_RATE, SUN_RATE, INT_TIME, INT_FT, HRS)
            INT_COST = HRS * au_frac
            INT_FINAL = INT_FT
            Excavs(stage).PileLayerData.cn = INT_COST

        End If
        ' FINISH_EXC_DATE is chosen between the chained finish FT and the INT finish INT_FT by the
        ' result of DateTime.Compare.
        If DateTime.Compare(FT, INT_FT) > BinaryResources.GetInt(1) Then

            FINISH_EXC_DATE = FT

        Else

            FINISH_EXC_DATE = INT_FT

        End If


        Dim BTW As Integer

        ' BTW stays -1 when none of the three cases below applies, for example when only SANS or
        ' INT ran. Neither Select Case then matches: START_EXC_FINAL keeps its incoming value, and
        ' no cost field gets downtime.
        BTW = -1

        ' Only GRAN ran in the chain: downtime is charged over the gap between GRAN_FT and
        ' INT_FINAL, in whichever order they fall. The subcrew index passed differs by direction.
        If GRAN_PER_H > BinaryResources.GetDouble(8) And OPT_PER_H = BinaryResources.GetDouble(8) Then

            If DateTime.Compare(GRAN_FT, INT_FINAL) > BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(2), wf, INT_FINAL, GRAN_FT, DTIME)
                BTW = BinaryResources.GetInt(2)

            End If

            If DateTime.Compare(GRAN_FT, INT_FINAL) < BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(1), wf, GRAN_FT, INT_FINAL, DTIME)

                BTW = BinaryResources.GetInt(1)

            End If
        End If

        ' Only OPT ran in the chain, so OPT_FT is compared with the INT finish in the same way as
        ' the GRAN case.
        If GRAN_PER_H = BinaryResources.GetDouble(8) And OPT_PER_H > BinaryResources.GetDouble(8) Then

            If DateTime.Compare(OPT_FT, INT_FINAL) > BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(2), wf, INT_FINAL, OPT_FT, DTIME)

                BTW = BinaryResources.GetInt(2)
            End If

            If DateTime.Compare(OPT_FT, INT_FINAL) < BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(1), wf, OPT_FT, INT_FINAL, DTIME)

                BTW = BinaryResources.GetInt(0)
            End If
        End If

        ' Both GRAN and OPT ran; since OPT follows GRAN, OPT_FT is the chain's finish used against
        ' INT_FINAL.
        If GRAN_PER_H > BinaryResources.GetDouble(8) And OPT_PER_H > BinaryResources.GetDouble(8) Then

            If DateTime.Compare(OPT_FT, INT_FINAL) > BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(2), wf, INT_FINAL, OPT_FT, DTIME)

                BTW = BinaryResources.GetInt(2)

            End If

            If DateTime.Compare(OPT_FT, INT_FINAL) < BinaryResources.GetInt(1) Then

                Charge_Downtime(stage, au_frac, ci_, BGE, BinaryResources.GetInt(1), wf, OPT_FT, INT_FINAL, DTIME)

                BTW = BinaryResources.GetInt(0)

            End If
        End If

        ' CHARGE_BTW is returned to the caller and also selects which task's start and cost field
        ' receive the downtime below.
        CHARGE_BTW = BTW

        Select Case CHARGE_BTW

            Case 0
                START_EXC_FINAL = GRAN_FT
            Case 1
                START_EXC_FINAL = OPT_FT
            Case 3
                START_EXC_FINAL = INT_FINAL

        End Select
        ' When wf.EXC_ChargeDownTime is set, DTIME goes into TOT_TIME_COST and is added to the
        ' cost field of the task picked by CHARGE_BTW. DTIME is still 0 if Charge_Downtime was
        ' never called.
        If wf.EXC_ChargeDownTime Then

            TOT_TIME_COST = DTIME

            Select Case CHARGE_BTW

                Case 0
                    Excavs(stage).PileLayerData.cg += DTIME
                    TOT_TIME_COST = DTIME

                Case 1
                    Excavs(stage).PileLayerData.cl += DTIME
                    TOT_TIME_COST = DTIME

                Case 3
                    Excavs(stage).PileLayerData.cn += DTIME
                    TOT_TIME_COST = DTIME

            End Select

        Else

            ' With downtime charging off, TOT_TIME_COST is reset to the
            ' BinaryResources.GetDouble(8) value and no cost field changes.
            TOT_TIME_COST = BinaryResources.GetDouble(8)

        End If

    End Sub


    ''' <summary>
    ''' Steps a date forward from TIME1, adding each day's quantity to H and that day's rate to
    ''' RDSHIFT until H reaches QTY. It returns the end date in TIME2 and the rate sum in HRS. If
    ''' the three per-shift quantities sum to no more than the threshold, TIME2 and HRS keep the
    ''' values the caller passed in.
    ''' </summary>
    Public Sub Schedule_Task(ByRef ci_ As CostReports.CostInputs, ByRef QTY As Double, ByRef REG_PER_H As Double, ByVal SAT_PER_H As Double, ByVal SUN_PER_H As Double, ByRef REG_RATE As Double, ByRef SAT_RATE As Double, ByRef SUN_RATE As Double, ByRef TIME1 As Date, ByRef TIME2 As Date, ByRef HRS As Double)
        Dim H As Double
        Dim RDSHIFT As Double
        ' Total production rate sum of all production modes
        If REG_PER_H + SAT_PER_H + SUN_PER_H <= BinaryResources.GetDouble(8) Then
        Else
            Dim T1 As Date
            Dim REG_PER_I As Double
            Dim REG_RATE_I As Double
            ' REG_PER_I and REG_RATE_I are the regular quantity and rate scaled by
            ' BinaryResources.GetDouble(60). They are used on the weekday matched by the GetInt(0)
            ' case together with a time step of the same size.
            REG_PER_I = REG_PER_H * BinaryResources.GetDouble(60)
            REG_RATE_I = REG_RATE * BinaryResources.GetDouble(60)

            T1 = TIME1

            ' The loop body runs at least once, so even a QTY at or below zero advances the date
            ' one step and adds that step's rate. Example: QTY 100, REG_PER_H 30, REG_RATE 50 over
            ' four Case Else days gives H = 30, 60, 90, 120, and the loop stops with HRS = 200.
            Do
                Select Case T1.DayOfWeek

                    ' On a Sunday with no Sunday production, the date still advances but nothing
                    ' is accumulated, so the day is skipped.
                    Case DayOfWeek.Sunday
                        If SUN_PER_H > BinaryResources.GetDouble(8) Then
                            T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                            RDSHIFT = RDSHIFT + SUN_RATE
                            H = H + SUN_PER_H
                        Else
                            T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                        End If

                    Case CType(BinaryResources.GetInt(0), DayOfWeek)
                        If REG_PER_I > BinaryResources.GetDouble(8) Then
                            ' A scaled step is taken only while it leaves H below QTY; the step
                            ' that would reach QTY uses the unscaled regular quantity, rate and
                            ' BinaryResources.GetDouble(9) time step instead.
                            If H + REG_PER_I < QTY Then
                                T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(60), T1)
                                RDSHIFT = RDSHIFT + REG_RATE_I
                                H = H + REG_PER_I
                            Else
                                T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                                RDSHIFT = RDSHIFT + REG_RATE
                                H = H + REG_PER_H
                            End If
                        Else
                            T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(60), T1)
                        End If

                    ' The day matched by BinaryResources.GetInt(17) is handled like Sunday, using
                    ' the SAT_ pair.
                    Case CType(BinaryResources.GetInt(17), DayOfWeek)
                        If SAT_PER_H > BinaryResources.GetDouble(8) Then
                            T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                            RDSHIFT = RDSHIFT + SAT_RATE
                            H = H + SAT_PER_H
                        Else
                            T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                        End If

                    ' All other days always add the regular quantity and rate, with no check on
                    ' REG_PER_H.
                    Case Else
                        T1 = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T1)
                        RDSHIFT = RDSHIFT + REG_RATE
                        H = H + REG_PER_H

                End Select
            Loop While H < QTY
            ' HRS is a sum of per-step rates rather than elapsed time; callers multiply it by
            ' au_frac to get a cost.
            HRS = RDSHIFT
            TIME2 = T1

        End If

    End Sub



    ''' <summary>
    ''' Fills the quantity and rate pair for each shift type through ProductionRate, using one
    ''' excavation height for the stage. A shift type that is not enabled leaves its pair as passed
    ''' in, and LIFT_TIME receives ProductionRate's time output.
    ''' </summary>
    Public Sub GET_PRODUCTIONRATES(ByRef stage As Integer, ByRef BGE As Integer, ByRef BtP As Integer, ByRef PRDNSHIFTS As Double,
    ByRef Excavs As List(Of StageListHelpers.StageSettings), ByRef wall As WallDesign.Wall, ByRef th_ As ProjectInfoHelper.ProjectInfo2, ByRef ci_ As CostReports.CostInputs, ByRef wf As ConstructionTeam, ByRef REG_PER_H As Double, ByRef SAT_PER_H As Double, ByRef SUN_PER_H As Double,
    ByRef REG_RATE As Double, ByRef SAT_RATE As Double, ByRef SUN_RATE As Double, ByRef rr4 As Double, ByRef LIFT_TIME As Double)


        'REGULAR SHIFTS
        Dim EH As Double

        ' The excavation height is computed once and passed to every ProductionRate call.
        EH = SummaryTableBuilder.DesignSection.GetExcavationHeight(Excavs(stage))
        ' Regular shifts need SHIFTS_REG above the threshold. Saturday and Sunday shifts also need
        ' their SAT_WORK or SUN_WORK flag set, and each type passes its own selector from
        ' BinaryResources.
        If wf.SHIFTS_REG > BinaryResources.GetDouble(8) Then ProductionRate(stage, BGE, BtP, CBool(BinaryResources.GetInt(1)), wf, PRDNSHIFTS, wall, Excavs, ci_, th_, BinaryResources.GetInt(1), REG_PER_H, REG_RATE, rr4, LIFT_TIME, EH)

        'SAT_WORK SHIFTS
        If wf.SAT_WORK And wf.SHIFTS_SAT > BinaryResources.GetDouble(8) Then ProductionRate(stage, BGE, BtP, CBool(BinaryResources.GetInt(1)), wf, PRDNSHIFTS, wall, Excavs, ci_, th_, BinaryResources.GetInt(0), SAT_PER_H, SAT_RATE, rr4, LIFT_TIME, EH)

        'SUN-WORK SHIFTS
        If wf.SUN_WORK And wf.SHIFTS_SUN > BinaryResources.GetDouble(8) Then ProductionRate(stage, BGE, BtP, CBool(BinaryResources.GetInt(1)), wf, PRDNSHIFTS, wall, Excavs, ci_, th_, BinaryResources.GetInt(3), SUN_PER_H, SUN_RATE, rr4, LIFT_TIME, EH)

    End Sub

    ''' <summary>
    ''' Builds each stage's total cost and the running totals across stages, reading the cost fields
    ''' written by AUTO_SCHEDULE_EXCAVATION.
    ''' </summary>
    Public Sub SUM_EXC_COSTS_1(ByRef Excs As List(Of StageListHelpers.StageSettings), ByRef cband As CostReports.CostInputs)
        Dim I As Integer
        Dim OLD_IND As Integer

        ' Stages are visited in ascending order, so the previous stage's running totals are final
        ' before the current stage adds to them.
        For I = BinaryResources.GetInt(1) To Excs.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' Index 0 clears every per-stage and running field to the BinaryResources.GetDouble(8)
            ' value, giving the base the later stages accumulate onto.
            If I = 0 Then
                Excs(I).PileLayerData.cf = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.ch = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cj = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.ci = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.ck = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cm = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cg = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cl = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cn = BinaryResources.GetDouble(8)

                Excs(I).PileLayerData.bw = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.by = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.ca = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.bz = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cb = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cd = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.bx = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.cc = BinaryResources.GetDouble(8)
                Excs(I).PileLayerData.ce = BinaryResources.GetDouble(8)

            Else
                ' OLD_IND is the preceding stage whose running totals are carried forward.
                OLD_IND = I - BinaryResources.GetInt(0) ' OLD INDEX
                Excs(I).PileLayerData.ch = Excs(I).PileLayerData.cj + Excs(I).PileLayerData.ch
                ' cm is the GRAN plus OPT cost scaled by the selected MC entry less the
                ' GetDouble(9) value. For example, cg 10 and cl 20 with a factor of 0.2 give cm =
                ' 6.
                Excs(I).PileLayerData.cm = (Excs(I).PileLayerData.cg + Excs(I).PileLayerData.cl) * (cband.C_EXC.MC(cband.C_EXC.ContaminationM) - BinaryResources.GetDouble(9))

                ' cf is the stage total. With ch 5, ck 0, cg 10, cl 20, cm 6 and cn 4, it is 45;
                ' ci is not part of this sum.
                Excs(I).PileLayerData.cf = Excs(I).PileLayerData.ch + Excs(I).PileLayerData.ck + Excs(I).PileLayerData.cg + Excs(I).PileLayerData.cl + Excs(I).PileLayerData.cm + Excs(I).PileLayerData.cn 'TOTAL

                ' Each running field equals the previous stage's running value plus this stage's
                ' matching field; for example, bw = previous bw + cf.
                Excs(I).PileLayerData.bw = Excs(OLD_IND).PileLayerData.bw + Excs(I).PileLayerData.cf
                Excs(I).PileLayerData.by = Excs(OLD_IND).PileLayerData.by + Excs(I).PileLayerData.ch
                Excs(I).PileLayerData.ca = Excs(OLD_IND).PileLayerData.ca + Excs(I).PileLayerData.cj
                Excs(I).PileLayerData.bz = Excs(OLD_IND).PileLayerData.bz + Excs(I).PileLayerData.ci
                Excs(I).PileLayerData.cb = Excs(OLD_IND).PileLayerData.cb + Excs(I).PileLayerData.ck
                Excs(I).PileLayerData.cd = Excs(OLD_IND).PileLayerData.cd + Excs(I).PileLayerData.cm
                Excs(I).PileLayerData.bx = Excs(OLD_IND).PileLayerData.bx + Excs(I).PileLayerData.cg
                Excs(I).PileLayerData.cc = Excs(OLD_IND).PileLayerData.cc + Excs(I).PileLayerData.cl
                Excs(I).PileLayerData.ce = Excs(OLD_IND).PileLayerData.ce + Excs(I).PileLayerData.cn
            End If
        Next


    End Sub

    ''' <summary>
    ''' Prices idle time between T_START and T_END as the crew's production rate times the working
    ''' days in between, scaled by au_frac. The result goes into DTIME.
    ''' </summary>
    Public Sub Charge_Downtime(ByRef stage As Integer, ByRef au_frac As Double, ByRef ci_ As CostReports.CostInputs, ByRef BGE As Integer, ByRef BtP As Integer, ByRef wf As ConstructionTeam, ByRef T_START As Date, ByRef T_END As Date, ByRef DTIME As Double)
        ' UB is the upper bound of dimension BinaryResources.GetInt(1) of the subcrew's Resources
        ' array, chosen by BGE and BtP.
        Dim UB As Integer = wf.Crews(BGE).SubCrews(BtP).Resources.GetUpperBound(BinaryResources.GetInt(1))
        Dim I As Integer
        Dim DAYS As Integer
        Dim OFF_DAYS As Integer
        Dim PROD_SUM As Double = BinaryResources.GetDouble(8)
        Dim T As Date

        ' Only resources active in this stage count, each weighted by its count in the subcrew.
        For I = BinaryResources.GetInt(1) To UB Step BinaryResources.GetInt(0)
            If wf.Crews(BGE).SubCrews(BtP).Resources(I).IsActive(stage) Then
                PROD_SUM += wf.Crews(BGE).SubCrews(BtP).Resources(I).PROD * wf.Crews(BGE).SubCrews(BtP).Counts(I)
            End If
        Next
        ' The summed production is scaled by SHIFTS_REG, capped at the
        ' BinaryResources.GetDouble(9) value.
        PROD_SUM *= Math.Min(wf.SHIFTS_REG, BinaryResources.GetDouble(9))
        T = T_START
        ' DAYS is the whole-day difference of the OLE Automation dates; CInt rounds any fractional
        ' part to the nearest integer, with ties going to even.
        DAYS = CInt(T_END.ToOADate() - T_START.ToOADate())
        ' Days whose DayOfWeek matches GetInt(17) or GetInt(1) are counted as off days and removed
        ' from DAYS.
        Do While DateTime.Compare(T, T_END) <= BinaryResources.GetInt(1)
            If CInt(T.DayOfWeek) = BinaryResources.GetInt(17) Or CInt(T.DayOfWeek) = BinaryResources.GetInt(1) Then
                OFF_DAYS += BinaryResources.GetInt(0)
            End If
            T = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), T)
        Loop
        DAYS -= OFF_DAYS
        ' Example: PROD_SUM 12 with 10 days, 2 of them off, and au_frac 0.5 gives DTIME = 12 × 8 ×
        ' 0.5 = 48.
        DTIME = PROD_SUM * DAYS * au_frac
    End Sub

End Module
