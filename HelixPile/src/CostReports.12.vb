' Rescales a CostInputs record in place and drives the per-stage cost calculation for a design
' section. Scaling uses either a ratio between two currencies or factors derived from a
' UnitConversion. Convert_Cost_Data_Currency and ModifyUnits_Cost_Data both take the record ByRef
' and multiply a fixed list of fields. When doRound is True, each then passes the same record to
' Round_COST_DATA, so rounding always comes after scaling. ModifyUnits_Cost_Data also overwrites
' UnitSystem, which its own choice of factors reads first.
' COST_PerformAllCalculationsForDesignSectionBase walks the section's stages, running
' Calculate_StageCost for each and then setting that stage's CostFlag.
Partial Friend Module CostReports

    ''' <summary>
    ''' Multiplies the listed fields of aa_Type by the ratio of B_Currency.CurveValue to
    ''' A_Currency.CurveValue. For example, CurveValue 0.8 for A and 1.2 for B gives FACT 1.5, so a
    ''' value of 200 becomes 300. The factor comes only from the two arguments; aa_Type.CUR is
    ''' overwritten, not read.
    ''' </summary>
    Public Sub Convert_Cost_Data_Currency(ByRef A_Currency As Currency, ByRef B_Currency As Currency, ByRef aa_Type As CostInputs, ByVal doRound As Boolean)

        Dim FACT As Double

        ' This is Double division, so an A_Currency.CurveValue of zero gives Infinity or NaN
        ' instead of an exception, and that value spreads into every scaled field. Converting back
        ' with the arguments swapped applies the reciprocal factor, up to floating-point error and
        ' any rounding done in between.
        FACT = B_Currency.CurveValue / A_Currency.CurveValue

        ' FACT is already computed, so replacing CUR here cannot change the ratio. CUR is the only
        ' field that is set rather than scaled.
        aa_Type.CUR = B_Currency
        'Diaphragm Wall Cost
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)) * FACT
        ' Length fields of C_WALL such as SP_ST_D and SW_ST_D are not touched by the currency
        ' factor; only ModifyUnits_Cost_Data scales them.
        aa_Type.C_WALL.SW_Trench_SOIL = aa_Type.C_WALL.SW_Trench_SOIL * FACT
        aa_Type.C_WALL.SW_Trench_ROCK = aa_Type.C_WALL.SW_Trench_ROCK * FACT

        'Tension Bar Cost
        aa_Type.C_TB.grout_MAT = aa_Type.C_TB.grout_MAT * FACT
        aa_Type.C_TB.grout_INST = aa_Type.C_TB.grout_INST * FACT
        aa_Type.C_TB.RC(BinaryResources.GetInt(0)) = aa_Type.C_TB.RC(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_TB.RC(BinaryResources.GetInt(1)) = aa_Type.C_TB.RC(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_TB.RC(BinaryResources.GetInt(3)) = aa_Type.C_TB.RC(BinaryResources.GetInt(3)) * FACT
        aa_Type.C_TB.SC(BinaryResources.GetInt(1)) = aa_Type.C_TB.SC(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_TB.SC(BinaryResources.GetInt(0)) = aa_Type.C_TB.SC(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_TB.SC(BinaryResources.GetInt(3)) = aa_Type.C_TB.SC(BinaryResources.GetInt(3)) * FACT
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)) * FACT
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)) * FACT
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)) * FACT
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)) * FACT

        'Transversal Bracing Cost
        aa_Type.C_STR.StrutRateA = aa_Type.C_STR.StrutRateA * FACT
        aa_Type.C_STR.INST = aa_Type.C_STR.INST * FACT

        aa_Type.C_STR.StrutRateB = aa_Type.C_STR.StrutRateB * FACT
        aa_Type.C_STR.INST = aa_Type.C_STR.INST * FACT

        'Concrete Slab Cost
        aa_Type.C_SLB.C_MAT = aa_Type.C_SLB.C_MAT * FACT
        aa_Type.C_SLB.C_INST = aa_Type.C_SLB.C_INST * FACT

        aa_Type.C_SLB.R_MAT = aa_Type.C_SLB.R_MAT * FACT
        aa_Type.C_SLB.R_INST = aa_Type.C_SLB.R_INST * FACT

        'Wale Cost
        aa_Type.C_WALE.WaleRateA = aa_Type.C_WALE.WaleRateA * FACT
        aa_Type.C_WALE.INST = aa_Type.C_WALE.INST * FACT

        aa_Type.C_WALE.WaleRateB = aa_Type.C_WALE.WaleRateB * FACT
        'Excavation cost
        aa_Type.C_EXC.B_M = aa_Type.C_EXC.B_M * FACT
        aa_Type.C_EXC.B_L = aa_Type.C_EXC.B_L * FACT
        aa_Type.C_EXC.C_M = aa_Type.C_EXC.C_M * FACT
        aa_Type.C_EXC.C_L = aa_Type.C_EXC.C_L * FACT
        aa_Type.C_EXC.S_L = aa_Type.C_EXC.S_L * FACT
        aa_Type.C_EXC.R_L = aa_Type.C_EXC.R_L * FACT

        aa_Type.C_EXC.H_E = aa_Type.C_EXC.H_E * FACT

        'Water control cost
        aa_Type.C_WTR.Wells_MAT = aa_Type.C_WTR.Wells_MAT * FACT
        aa_Type.C_WTR.Wells_INST = aa_Type.C_WTR.Wells_INST * FACT
        aa_Type.C_WTR.Pumps_INST = aa_Type.C_WTR.Pumps_INST * FACT

        aa_Type.C_WALL.SP_Lagging_M = aa_Type.C_WALL.SP_Lagging_M * FACT
        aa_Type.C_WALL.SP_Lagging_I = aa_Type.C_WALL.SP_Lagging_I * FACT
        aa_Type.C_WALL.SW_Tremie_MAT = aa_Type.C_WALL.SW_Tremie_MAT * FACT
        aa_Type.C_WALL.SW_Tremie_INST = aa_Type.C_WALL.SW_Tremie_INST * FACT

        aa_Type.C_TB.Header = aa_Type.C_TB.Header * FACT

        ' Rounding runs once, on the converted values, so the multiplication itself works on
        ' unrounded inputs.
        If doRound = True Then
            Round_COST_DATA(aa_Type)
        End If

    End Sub

    ''' <summary>
    ''' Convert cost data to a new unit system
    ''' </summary>
    ''' <param name="aa_Type">Cost data to be modified</param>
    ''' <param name="doRound">True to round numbers</param>
    ''' <param name="UnitConv">Unit conversion data</param>
    ''' <param name="UnitNewSystem">New Unit System</param>
    Public Sub ModifyUnits_Cost_Data(ByRef aa_Type As CostInputs, ByVal doRound As Boolean, ByRef UnitConv As UnitConversions.UnitConversion, ByRef UnitNewSystem As Integer)

        ' The factors form families. FACT and fact_CUB divide by UnitConv.L raised to
        ' GetDouble(43), Lfact divides by UnitConv.L once, and fact_area divides by L raised to
        ' GetDouble(11). Lengthfact and Dxfact instead multiply by UnitConv.L and UnitConv.Dx.
        ' Fields scaled by the dividing factors therefore move opposite to fields scaled by
        ' Lengthfact: doubling UnitConv.L halves Lfact and doubles Lengthfact.
        Dim FACT As Double
        Dim fact_CUB As Double
        Dim fact_Lin_Reinf As Double
        Dim fact_area As Double
        Dim fact_stress As Double
        Dim facum_vol_lin As Double
        Dim Lfact As Double
        Dim Lengthfact As Double
        Dim Dxfact As Double

        '*********************************     CALCULATE UNIT TRANSFORMATION FACTORs   *********************************

        FACT = BinaryResources.GetDouble(9) / UnitConv.L ^ BinaryResources.GetDouble(43)
        Lfact = BinaryResources.GetDouble(9) / UnitConv.L
        Lengthfact = UnitConv.L

        '--- Fact quantities ---
        fact_CUB = BinaryResources.GetDouble(9) / UnitConv.L ^ BinaryResources.GetDouble(43)
        ' These are defaults for three of the four factors the branches override. When neither
        ' branch applies, fact_Lin_Reinf, fact_stress and facum_vol_lin all stay at GetDouble(9),
        ' independent of UnitConv.
        fact_Lin_Reinf = BinaryResources.GetDouble(9)

        '--- Fact lenghts ---
        Dxfact = UnitConv.Dx
        fact_area = BinaryResources.GetDouble(9) / UnitConv.L ^ BinaryResources.GetDouble(11)
        fact_stress = BinaryResources.GetDouble(9)
        facum_vol_lin = BinaryResources.GetDouble(9)

        ' The inline If turns UnitNewSystem < GetInt(3) into 1 or 0 and compares that with
        ' GetInt(1); VB's And evaluates both operands. This branch needs the record's current
        ' UnitSystem to equal GetInt(0), while the next branch needs it to be greater than
        ' GetInt(0), so at most one of the two runs.
        If If(UnitNewSystem < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) And aa_Type.UnitSystem = BinaryResources.GetInt(0) Then

            ' This branch divides the base cubic factor by GetDouble(645). The opposite branch
            ' divides the L power term by the same constant, which multiplies the base by it, so
            ' the two directions apply reciprocal adjustments to fact_CUB.
            fact_CUB = BinaryResources.GetDouble(9) / (UnitConv.L ^ BinaryResources.GetDouble(43) * BinaryResources.GetDouble(645))
            fact_Lin_Reinf = BinaryResources.GetDouble(646)
            facum_vol_lin = BinaryResources.GetDouble(647) / UnitConv.L
            fact_stress = BinaryResources.GetDouble(648)
        End If

        ' This is the reverse direction: the target is GetInt(0) and the record is currently above
        ' it. Compared with the branch above, the constants for facum_vol_lin and fact_stress are
        ' swapped (GetDouble(648) and GetDouble(647)), and fact_Lin_Reinf uses GetDouble(649)
        ' instead of GetDouble(646).
        If UnitNewSystem = BinaryResources.GetInt(0) And aa_Type.UnitSystem > BinaryResources.GetInt(0) Then

            fact_CUB = BinaryResources.GetDouble(9) / (UnitConv.L ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(645))
            fact_Lin_Reinf = BinaryResources.GetDouble(649)
            facum_vol_lin = BinaryResources.GetDouble(648) / UnitConv.L
            fact_stress = BinaryResources.GetDouble(647)
        End If

        ' This line must stay after both conditions, because they read the old UnitSystem; setting
        ' it earlier would make the branch choice compare the new system with itself. The method
        ' has no early return when the system is unchanged, so a repeat call with the same
        ' UnitNewSystem rescales every field again using the base factors.
        aa_Type.UnitSystem = UnitNewSystem
        '-----------------------------CONVERT DATA-------------------------

        'Diaphragm Wall Cost
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)) * Lfact
        aa_Type.C_WALL.SP_ST_D = aa_Type.C_WALL.SP_ST_D * Dxfact
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)) * Lfact
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) * fact_Lin_Reinf
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)) * fact_Lin_Reinf
        aa_Type.C_WALL.SHP_ST_D = aa_Type.C_WALL.SHP_ST_D * Lengthfact
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) * fact_Lin_Reinf
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)) * fact_Lin_Reinf
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)) = aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)) * Lfact
        aa_Type.C_WALL.SCP_ST_D = aa_Type.C_WALL.SCP_ST_D * Dxfact
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)) = aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)) * Lfact
        aa_Type.C_WALL.SW_Trench_SOIL = aa_Type.C_WALL.SW_Trench_SOIL * fact_CUB
        aa_Type.C_WALL.SW_ST_D = aa_Type.C_WALL.SW_ST_D * Lengthfact
        aa_Type.C_WALL.SW_Trench_ROCK = aa_Type.C_WALL.SW_Trench_ROCK * fact_CUB

        'Tension Bar Cost
        aa_Type.C_TB.grout_MAT = aa_Type.C_TB.grout_MAT * FACT
        aa_Type.C_TB.grout_INST = aa_Type.C_TB.grout_INST * FACT
        ' The RC and SC slots scale with Lfact, but the Strand_MAT slots scale with fact_stress.
        ' Outside both branches, fact_stress is the constant GetDouble(9) whatever UnitConv.L is.
        aa_Type.C_TB.RC(BinaryResources.GetInt(0)) = aa_Type.C_TB.RC(BinaryResources.GetInt(0)) * Lfact
        aa_Type.C_TB.ST_D = aa_Type.C_TB.ST_D * Dxfact
        aa_Type.C_TB.RC(BinaryResources.GetInt(1)) = aa_Type.C_TB.RC(BinaryResources.GetInt(1)) * Lfact
        aa_Type.C_TB.RC(BinaryResources.GetInt(3)) = aa_Type.C_TB.RC(BinaryResources.GetInt(3)) * Lfact
        aa_Type.C_TB.SC(BinaryResources.GetInt(1)) = aa_Type.C_TB.SC(BinaryResources.GetInt(1)) * Lfact
        aa_Type.C_TB.SC(BinaryResources.GetInt(0)) = aa_Type.C_TB.SC(BinaryResources.GetInt(0)) * Lfact
        aa_Type.C_TB.SC(BinaryResources.GetInt(3)) = aa_Type.C_TB.SC(BinaryResources.GetInt(3)) * Lfact
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)) * fact_stress
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)) * fact_stress
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)) * fact_stress
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)) = aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)) * fact_stress

        'Transversal Bracing Cost
        aa_Type.C_STR.StrutRateA = aa_Type.C_STR.StrutRateA * fact_Lin_Reinf
        aa_Type.C_STR.INST = aa_Type.C_STR.INST * fact_Lin_Reinf
        aa_Type.C_STR.StrutRateB = aa_Type.C_STR.StrutRateB * fact_Lin_Reinf
        aa_Type.C_STR.INST = aa_Type.C_STR.INST * fact_Lin_Reinf

        'Concrete Slab Cost
        aa_Type.C_SLB.C_MAT = aa_Type.C_SLB.C_MAT * fact_CUB
        aa_Type.C_SLB.C_INST = aa_Type.C_SLB.C_INST * fact_CUB

        aa_Type.C_SLB.R_MAT = aa_Type.C_SLB.R_MAT * fact_Lin_Reinf
        aa_Type.C_SLB.R_INST = aa_Type.C_SLB.R_INST * fact_Lin_Reinf

        'Wale Cost
        aa_Type.C_WALE.WaleRateA = aa_Type.C_WALE.WaleRateA * fact_Lin_Reinf
        aa_Type.C_WALE.INST = aa_Type.C_WALE.INST * fact_Lin_Reinf
        aa_Type.C_WALE.WaleRateB = aa_Type.C_WALE.WaleRateB * fact_Lin_Reinf

        'Excavation cost
        aa_Type.C_EXC.B_M = aa_Type.C_EXC.B_M * fact_CUB
        aa_Type.C_EXC.B_L = aa_Type.C_EXC.B_L * fact_CUB
        aa_Type.C_EXC.C_M = aa_Type.C_EXC.C_M * fact_CUB
        aa_Type.C_EXC.C_L = aa_Type.C_EXC.C_L * fact_CUB
        aa_Type.C_EXC.S_L = aa_Type.C_EXC.S_L * fact_CUB
        aa_Type.C_EXC.ST_D = aa_Type.C_EXC.ST_D * Lengthfact
        aa_Type.C_EXC.R_L = aa_Type.C_EXC.R_L * fact_CUB
        aa_Type.C_EXC.H_E = aa_Type.C_EXC.H_E * fact_CUB

        'Water control cost
        aa_Type.C_WTR.Wells_MAT = aa_Type.C_WTR.Wells_MAT * Lfact
        aa_Type.C_WTR.Wells_INST = aa_Type.C_WTR.Wells_INST * Lfact
        aa_Type.C_WTR.Wells_ST_D = aa_Type.C_WTR.Wells_ST_D * Lengthfact

        aa_Type.C_WALL.SP_Lagging_M = aa_Type.C_WALL.SP_Lagging_M * fact_area
        aa_Type.C_WALL.SP_Lagging_I = aa_Type.C_WALL.SP_Lagging_I * fact_area
        aa_Type.C_WALL.SW_Tremie_MAT = aa_Type.C_WALL.SW_Tremie_MAT * fact_CUB
        aa_Type.C_WALL.SW_Tremie_INST = aa_Type.C_WALL.SW_Tremie_INST * fact_CUB

        ' WaleRateD is the only field scaled by facum_vol_lin. In both branches that factor is a
        ' constant divided by UnitConv.L.
        aa_Type.C_WALE.WaleRateD = aa_Type.C_WALE.WaleRateD * facum_vol_lin

        aa_Type.C_WTR.Wells_SP = aa_Type.C_WTR.Wells_SP * Lengthfact

        aa_Type.C_EXC.D1 = aa_Type.C_EXC.D1 * Lengthfact
        aa_Type.C_EXC.D2 = aa_Type.C_EXC.D2 * Lengthfact
        ' Exc_L, Exc_PER and Exc_Lsup sit directly on the record rather than in a cost group, and
        ' they follow plain length scaling.
        aa_Type.Exc_L = aa_Type.Exc_L * Lengthfact
        aa_Type.Exc_PER = aa_Type.Exc_PER * Lengthfact
        aa_Type.Exc_Lsup = aa_Type.Exc_Lsup * Lengthfact

        If doRound = True Then
            Round_COST_DATA(aa_Type)
        End If

    End Sub

    ''' <summary>
    ''' Round cost data numerical values
    ''' </summary>
    Public Sub Round_COST_DATA(ByRef aa_Type As CostInputs)
        ' roundValue is the number of decimal places passed to Math.Round, which must lie between
        ' 0 and 15 or the call throws ArgumentOutOfRangeException. Math.Round(Double, Integer)
        ' rounds midpoints to the even digit, so at one decimal 0.25 becomes 0.2 and 0.75 becomes
        ' 0.8. The fields and their order match those scaled by ModifyUnits_Cost_Data, so a field
        ' added there needs a matching line here.
        Dim roundValue As Integer = BinaryResources.GetInt(3)
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_WALL.SP_ST_D = Math.Round(aa_Type.C_WALL.SP_ST_D, roundValue)
        aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_WALL.SP_INST(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_WALL.SHP_ST_D = Math.Round(aa_Type.C_WALL.SHP_ST_D, roundValue)
        aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_WALL.SHP_MAT(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_WALL.SHP_INST(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_WALL.SCP_ST_D = Math.Round(aa_Type.C_WALL.SCP_ST_D, roundValue)
        aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_WALL.SCP_INST(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_WALL.SW_Trench_SOIL = Math.Round(aa_Type.C_WALL.SW_Trench_SOIL, roundValue)
        aa_Type.C_WALL.SW_ST_D = Math.Round(aa_Type.C_WALL.SW_ST_D, roundValue)
        aa_Type.C_WALL.SW_Trench_ROCK = Math.Round(aa_Type.C_WALL.SW_Trench_ROCK, roundValue)
        aa_Type.C_TB.grout_MAT = Math.Round(aa_Type.C_TB.grout_MAT, roundValue)
        aa_Type.C_TB.grout_INST = Math.Round(aa_Type.C_TB.grout_INST, roundValue)
        aa_Type.C_TB.RC(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_TB.RC(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_TB.ST_D = Math.Round(aa_Type.C_TB.ST_D, roundValue)
        aa_Type.C_TB.RC(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_TB.RC(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_TB.RC(BinaryResources.GetInt(3)) = Math.Round(aa_Type.C_TB.RC(BinaryResources.GetInt(3)), roundValue)
        aa_Type.C_TB.SC(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_TB.SC(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_TB.SC(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_TB.SC(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_TB.SC(BinaryResources.GetInt(3)) = Math.Round(aa_Type.C_TB.SC(BinaryResources.GetInt(3)), roundValue)
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)) = Math.Round(aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(1)), roundValue)
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)) = Math.Round(aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(0)), roundValue)
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)) = Math.Round(aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(3)), roundValue)
        aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)) = Math.Round(aa_Type.C_TB.Strand_MAT(BinaryResources.GetInt(2)), roundValue)
        aa_Type.C_STR.StrutRateA = Math.Round(aa_Type.C_STR.StrutRateA, roundValue)
        aa_Type.C_STR.INST = Math.Round(aa_Type.C_STR.INST, roundValue)
        aa_Type.C_STR.StrutRateB = Math.Round(aa_Type.C_STR.StrutRateB, roundValue)
        aa_Type.C_STR.INST = Math.Round(aa_Type.C_STR.INST, roundValue)
        aa_Type.C_SLB.C_MAT = Math.Round(aa_Type.C_SLB.C_MAT, roundValue)
        aa_Type.C_SLB.C_INST = Math.Round(aa_Type.C_SLB.C_INST, roundValue)
        aa_Type.C_SLB.R_MAT = Math.Round(aa_Type.C_SLB.R_MAT, roundValue)
        aa_Type.C_SLB.R_INST = Math.Round(aa_Type.C_SLB.R_INST, roundValue)
        aa_Type.C_WALE.WaleRateA = Math.Round(aa_Type.C_WALE.WaleRateA, roundValue)
        aa_Type.C_WALE.INST = Math.Round(aa_Type.C_WALE.INST, roundValue)
        aa_Type.C_WALE.WaleRateB = Math.Round(aa_Type.C_WALE.WaleRateB, roundValue)
        aa_Type.C_EXC.B_M = Math.Round(aa_Type.C_EXC.B_M, roundValue)
        aa_Type.C_EXC.B_L = Math.Round(aa_Type.C_EXC.B_L, roundValue)
        aa_Type.C_EXC.C_M = Math.Round(aa_Type.C_EXC.C_M, roundValue)
        aa_Type.C_EXC.C_L = Math.Round(aa_Type.C_EXC.C_L, roundValue)
        aa_Type.C_EXC.S_L = Math.Round(aa_Type.C_EXC.S_L, roundValue)
        aa_Type.C_EXC.ST_D = Math.Round(aa_Type.C_EXC.ST_D, roundValue)
        aa_Type.C_EXC.R_L = Math.Round(aa_Type.C_EXC.R_L, roundValue)
        aa_Type.C_EXC.H_E = Math.Round(aa_Type.C_EXC.H_E, roundValue)
        aa_Type.C_WTR.Wells_MAT = Math.Round(aa_Type.C_WTR.Wells_MAT, roundValue)
        aa_Type.C_WTR.Wells_INST = Math.Round(aa_Type.C_WTR.Wells_INST, roundValue)
        aa_Type.C_WTR.Wells_ST_D = Math.Round(aa_Type.C_WTR.Wells_ST_D, roundValue)
        aa_Type.C_WALL.SP_Lagging_M = Math.Round(aa_Type.C_WALL.SP_Lagging_M, roundValue)
        aa_Type.C_WALL.SP_Lagging_I = Math.Round(aa_Type.C_WALL.SP_Lagging_I, roundValue)
        aa_Type.C_WALL.SW_Tremie_MAT = Math.Round(aa_Type.C_WALL.SW_Tremie_MAT, roundValue)
        aa_Type.C_WALL.SW_Tremie_INST = Math.Round(aa_Type.C_WALL.SW_Tremie_INST, roundValue)
        aa_Type.C_WALE.WaleRateD = Math.Round(aa_Type.C_WALE.WaleRateD, roundValue)
        aa_Type.C_WTR.Wells_SP = Math.Round(aa_Type.C_WTR.Wells_SP, roundValue)
        aa_Type.C_EXC.D1 = Math.Round(aa_Type.C_EXC.D1, roundValue)
        aa_Type.C_EXC.D2 = Math.Round(aa_Type.C_EXC.D2, roundValue)
        aa_Type.Exc_L = Math.Round(aa_Type.Exc_L, roundValue)
        aa_Type.Exc_PER = Math.Round(aa_Type.Exc_PER, roundValue)
        aa_Type.Exc_Lsup = Math.Round(aa_Type.Exc_Lsup, roundValue)
    End Sub

    ''' <summary>
    ''' Allocates new arrays on Target, sized from BinaryResources counts, then assigns Source to
    ''' Target. Because Target is ByRef, the caller's variable receives that assignment.
    ''' </summary>
    Public Sub Copy_Cost(ByRef Source As CostInputs, ByRef Target As CostInputs)

        Target.C_WALL.SP_INST = New Double(BinaryResources.GetInt(3) - 1) {}
        Target.C_WALL.SHP_MAT = New Double(BinaryResources.GetInt(3) - 1) {}
        Target.C_WALL.SHP_INST = New Double(BinaryResources.GetInt(3) - 1) {}
        Target.C_WALL.SCP_INST = New Double(BinaryResources.GetInt(3) - 1) {}
        Target.C_TB.RC = New Double(BinaryResources.GetInt(2) - 1) {}
        Target.C_TB.SC = New Double(BinaryResources.GetInt(2) - 1) {}
        Target.C_TB.Strand_MAT = New Double(BinaryResources.GetInt(15) - 1) {}

        Target = Source
    End Sub

    ''' <summary>
    ''' Runs the stage cost calculation for the section's stages, from index GetInt(1) up to
    ''' GetNumberOfStages() in steps of GetInt(0). Each call receives the section's wall at index
    ''' GetInt(1) with its stages and groundwater, the section's supports, the boring selected by
    ''' Section.BoringIndex, and one cost-input entry from the project.
    ''' </summary>
    Public Sub COST_PerformAllCalculationsForDesignSectionBase(ByRef Section As SummaryTableBuilder.DesignSection, ByRef Soil_Layers As List(Of EarthPressure.SoilLayer2), ByRef Project As CountryLookup.ProjectModel, ByRef Struts As List(Of StrutFunctions.StrutSection), ByRef Tiebacks As Calculations.Tieback(), ByRef Wall As WallDesign.Wall)
        Try
            ' VB evaluates GetNumberOfStages() only once, when the loop starts, so stages added
            ' during the loop are not visited.
            For stageIndex As Integer = BinaryResources.GetInt(1) To Section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                Calculate_StageCost(stageIndex, Section.Walls(BinaryResources.GetInt(1)).Stages, Section.Supports2, Section.Walls(BinaryResources.GetInt(1)).GroundWater, Project.Borings(Section.BoringIndex), Project.CostInputs(BinaryResources.GetInt(1)), Section.ProjectInfo, Section, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), Project, Struts, Tiebacks, Wall)
                ' CostFlag is written only after Calculate_StageCost returns for that stage. If
                ' any call throws, including an out-of-range BoringIndex lookup, the Catch ends
                ' the loop without a message. That stage and every later one keep their previous
                ' CostFlag, and the caller sees no exception.
                Section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).CostFlag = BinaryResources.GetInt(0) <> 0
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
