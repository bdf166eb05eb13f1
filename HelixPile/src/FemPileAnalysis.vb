' Holds two parts of the FemPileAnalysis module: switches that decide which result groups are
' shown and in what order, and a set of calculation inputs with defaults, unit scaling, copying
' and XML output. Every default value and every code tested against comes from a BinaryResources
' lookup rather than a literal, so what a setting means depends on what those lookups return.
' ResultViewFlags answers yes/no queries and builds an ordered list of result-type codes from its
' switches. CalculationInputs fills its settlement arrays when built, and can then be rescaled
' with ModifyUnits, duplicated with Clone or written out with WriteToXML. The two classes share no
' state.
Imports System.Math

Partial Module FemPileAnalysis

    ''' <summary>
    ''' Each Show field becomes True or False at construction by testing a looked-up integer against
    ''' zero, so every new instance starts from the same switch settings.
    ''' </summary>
    Public Class ResultViewFlags
        Public ShowSummary As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowDetails As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowCapacity As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowWarnings As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowFrictionCheck As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowSettlement As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowFlowResults As Boolean = BinaryResources.GetInt(1) <> 0
        ''' <summary>
        ''' InstallStage is the one integer in this class; ViewAnyResults compares it with a strict
        ''' greater-than and ViewStressCheckInstall with equality, each against a looked-up code.
        ''' </summary>
        Public InstallStage As Integer = BinaryResources.GetInt(1)
        Public ShowHydrokinetic As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowBuckling As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowLoadCase As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowDrag As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowSurge As Boolean = BinaryResources.GetInt(1) <> 0
        Public ShowWarningLog As Boolean = BinaryResources.GetInt(1) <> 0
        ''' <summary>
        ''' The body is empty because all state comes from the field initializers, which run before
        ''' it.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' ViewResults is evaluated first with its default arguments (flow counted, hydrokinetic
        ''' not), so it runs even when a later early return fires. The stage test and the
        ''' hydrokinetic, load case, drag, surge and warning-log switches are then checked in order.
        ''' The first hit returns the same looked-up value that ViewResults returns on a hit. If
        ''' nothing matches, the stored ViewResults answer is returned.
        ''' </summary>
        Public Function ViewAnyResults() As Boolean
            Dim viewtop As Boolean = ViewResults()
            ' Because the test is strict, a stage equal to the looked-up code does not take this
            ' early return.
            If InstallStage > BinaryResources.GetInt(1) Then Return BinaryResources.GetInt(0) <> 0
            If ShowHydrokinetic Then Return BinaryResources.GetInt(0) <> 0
            If ShowLoadCase Then Return BinaryResources.GetInt(0) <> 0
            If ShowDrag Then Return BinaryResources.GetInt(0) <> 0
            If ShowSurge Then Return BinaryResources.GetInt(0) <> 0

            If ShowWarningLog Then Return BinaryResources.GetInt(0) <> 0

            Return viewtop
        End Function
        ''' <summary>
        ''' Returns the looked-up value only when InstallStage equals the code. Any other stage
        ''' reaches End Function with no Return, so VB yields the Boolean default, False.
        ''' </summary>
        Public Function ViewStressCheckInstall() As Boolean
            If InstallStage = BinaryResources.GetInt(3) Then
                Return BinaryResources.GetInt(0) <> 0
            End If
        End Function
        ''' <summary>
        ''' Switches are tested in a fixed order and the first one set ends the search; for example,
        ''' with ShowSummary False and ShowDetails True it returns at the second test without
        ''' reading the rest. The optional parameters gate only the hydrokinetic and flow switches.
        ''' When no switch is set, it returns the fallback lookup at the end.
        ''' </summary>
        Public Function ViewResults(Optional includeFlow As Boolean = True, Optional includeHydrokinetic As Boolean = False) As Boolean
            If ShowSummary Then Return BinaryResources.GetInt(0) <> 0
            If ShowDetails Then Return BinaryResources.GetInt(0) <> 0
            If ShowFrictionCheck Then Return BinaryResources.GetInt(0) <> 0
            If ShowWarnings Then Return BinaryResources.GetInt(0) <> 0
            If ShowSettlement Then Return BinaryResources.GetInt(0) <> 0
            If ShowCapacity Then Return BinaryResources.GetInt(0) <> 0
            If ShowFrictionCheck Then Return BinaryResources.GetInt(0) <> 0
            If ShowBuckling Then Return BinaryResources.GetInt(0) <> 0
            ' The non-short-circuit And evaluates both operands, but both are plain Booleans, so
            ' the result matches AndAlso.
            If includeHydrokinetic And ShowHydrokinetic Then Return BinaryResources.GetInt(0) <> 0
            If includeFlow And ShowFlowResults Then Return BinaryResources.GetInt(0) <> 0

            Return BinaryResources.GetInt(1) <> 0
        End Function
        ''' <summary>
        ''' Adds one looked-up code per enabled switch in this order: summary, friction check,
        ''' capacity, settlement, flow, hydrokinetic, buckling, details. This order differs from
        ''' ViewResults, and callers reading by position get this one. For example, with only
        ''' ShowSummary and ShowBuckling set, the list holds the summary code and then the buckling
        ''' code. With nothing set it returns an empty list, never Nothing. ShowWarnings and the
        ''' switches used only by ViewAnyResults add no entry.
        ''' </summary>
        Public Function ViewResultTypes(Optional includeFlow As Boolean = True, Optional includeHydrokinetic As Boolean = False) As List(Of Integer)
            Dim ret As New List(Of Integer)

            If ShowSummary Then ret.Add(BinaryResources.GetInt(1))
            If ShowFrictionCheck Then ret.Add(BinaryResources.GetInt(0))
            If ShowCapacity Then ret.Add(BinaryResources.GetInt(3))
            If ShowSettlement Then ret.Add(BinaryResources.GetInt(2))
            If includeFlow And ShowFlowResults Then ret.Add(BinaryResources.GetInt(15))
            If includeHydrokinetic And ShowHydrokinetic Then ret.Add(BinaryResources.GetInt(16))
            If ShowBuckling Then ret.Add(BinaryResources.GetInt(17))


            If ShowDetails Then ret.Add(BinaryResources.GetInt(18))

            Return ret
        End Function
    End Class

    Partial Public Class CalculationInputs '' HYDRAULIC FRACTURE INPUT DATA.

        ''' <summary>
        ''' Each Integer mode field is followed by constants declared beside it; nothing in this
        ''' file compares a mode field against them.
        ''' </summary>
        Public OverburdenMode As Integer = BinaryResources.GetInt(1)
        Public Const BendingNone As Integer = 0
        Public Const OverburdenVariable As Integer = 1
        Public Const BendingCurved As Integer = 2

        Public StrengthMode As Integer = BinaryResources.GetInt(1)
        Public Const ModeDefault As Integer = 0
        Public Const ModeAlternate As Integer = 1
        Public Const DoubleDrag As Integer = 2

        Public StageIndex As Integer = BinaryResources.GetInt(1)
        Public Const FlagClear As Integer = 0
        Public Const HeadModeActive As Integer = 1
        Public AllowableFraction As Double = BinaryResources.GetDouble(17)

        ''' <summary>
        ''' Both factors are rounded at construction to a looked-up number of decimal places, so
        ''' they start at the rounded value rather than the raw lookup.
        ''' </summary>
        Public RpFactorSands As Double = Round(BinaryResources.GetDouble(431), BinaryResources.GetInt(2))
        Public RpFactorSilts As Double = Round(BinaryResources.GetDouble(431), BinaryResources.GetInt(2))
        Public RpFactorIntermediateGEO As Double = BinaryResources.GetDouble(17)
        Public RpFactorClays As Double = BinaryResources.GetDouble(17)
        Public FluidDensityFactor As Double = BinaryResources.GetDouble(3030)
        Public HeadPressure As Double = BinaryResources.GetDouble(8)
        Public BoreholeFactor As Double = BinaryResources.GetDouble(85)
        Public FS As Double = BinaryResources.GetDouble(83)
        Public ThrustCalcMode As Integer = BinaryResources.GetInt(1)
        Public PointMode As Integer = BinaryResources.GetInt(1)
        Public AdhesionMode As Integer = BinaryResources.GetInt(1)
        Public AdhesionPercent As Double = BinaryResources.GetDouble(87)
        Public DeltaPercent As Double = BinaryResources.GetDouble(291)
        Public TopArchingMode As Integer = BinaryResources.GetInt(1)
        Public Const LevelZero As Integer = 0
        Public Const FullTopArching As Integer = 1
        Public FluidDragResistance As Double = BinaryResources.GetDouble(237)
        Public KineticDragCalculationMode As Integer = BinaryResources.GetInt(0)
        Public Const CodeZero As Integer = 0
        Public Const CodeOne As Integer = 1

        Public FluidHydrokineticPressure As Double = BinaryResources.GetDouble(85)
        Public HydrokineticCalcMode As Integer = BinaryResources.GetInt(1)
        Public Const HydrokineticOff As Integer = 0
        Public Const HydrokineticOn As Integer = 1

        Public PipeWeightMethod As Integer = BinaryResources.GetInt(0)
        Public Const NoWeight As Integer = 0
        Public Const FirstRank As Integer = 1
        Public Const InstallationStressPartial As Integer = 2
        Public Const InstallationStressFull As Integer = 3

        Public PipePercentFilled As Double = BinaryResources.GetDouble(450)
        Public PipeUpliftMethod As Integer = BinaryResources.GetInt(1)
        Public Const InstallationStressOff As Integer = 0
        Public Const InstallationStressOn As Integer = 1
        Public Const DoubleUplift As Integer = 2

        Public InstallationStressCalculation As Integer = BinaryResources.GetInt(1)
        Public FracEquation As Integer = BinaryResources.GetInt(1)
        Public Const FracEquationBasic As Integer = 0
        Public Const FracEquationAdvanced As Integer = 1

        Public SettlementMode As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Both arrays use the same looked-up count as upper bound plus one, so they always have
        ''' equal length. SetDefaultSettlementFactors writes to looked-up indices, which must fall
        ''' inside that length or an IndexOutOfRangeException is raised.
        ''' </summary>
        Public SettlementFactors() As Double = New Double(BinaryResources.GetInt(17) - 1) {}
        Public PressureHistory() As Double = New Double(BinaryResources.GetInt(17) - 1) {}

        Public MudFlowRate As Double = BinaryResources.GetDouble(443)
        Public tFluid As Double = BinaryResources.GetDouble(95)
        Public FluidViscocity As Double = BinaryResources.GetDouble(97)
        Public HDPE_PHIallow_Install As Double = BinaryResources.GetDouble(22)
        Public HDPE_PHIallow_Operational As Double = BinaryResources.GetDouble(5)
        Public HDPE_InstallTimeHours As Double = BinaryResources.GetDouble(306)
        Public HDPE_DesignLife As Double = BinaryResources.GetDouble(87)
        Public HDPE_PcFS_Install As Double = BinaryResources.GetDouble(11)
        Public HDPE_PcFS_Operation As Double = BinaryResources.GetDouble(11)
        Public TemperatureCalc As Integer = BinaryResources.GetInt(1)
        Public InstallationTemperature As Double = BinaryResources.GetDouble(98)
        Public OperationalTemperature As Double = BinaryResources.GetDouble(105)

        ''' <summary>
        ''' Field initializers run before this body, so both arrays already exist when the defaults
        ''' are written.
        ''' </summary>
        Public Sub New()
            SetDefaultSettlementFactors()
        End Sub

        ''' <summary>
        ''' Passes each array to GeometryHelpers.ArraySetVal with a base value, then writes five
        ''' looked-up indices in each array. Because the per-index writes come last, those slots
        ''' hold their specific values when the method returns. Calling it again discards any edits
        ''' made to either array.
        ''' </summary>
        Public Sub SetDefaultSettlementFactors()
            GeometryHelpers.ArraySetVal(SettlementFactors, BinaryResources.GetDouble(383))
            GeometryHelpers.ArraySetVal(PressureHistory, BinaryResources.GetDouble(17))
            SettlementFactors(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
            PressureHistory(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(383)
            SettlementFactors(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(9)
            PressureHistory(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(383)
            SettlementFactors(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(11)
            PressureHistory(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9)
            SettlementFactors(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(17)
            PressureHistory(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(103)
            SettlementFactors(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(241)
            PressureHistory(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(241)
        End Sub

        ''' <summary>
        ''' Scales fields in place, so calling it twice applies the conversion twice. BoreholeFactor
        ''' scales by U.L and is then rounded, and the two pressure fields scale by U.PressureRatio.
        ''' MudFlowRate and tFluid change only when U2 or U1 is zero, each block using its own
        ''' looked-up factors. U1 and U2 are read here but never assigned. Fields not named here,
        ''' such as HeadPressure and the temperatures, keep their values.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef U1 As Integer, ByRef U2 As Integer)
            BoreholeFactor *= U.L
            ' Rounding follows the multiplication, so only the converted value is rounded, to a
            ' looked-up number of places.
            BoreholeFactor = Round(BoreholeFactor, BinaryResources.GetInt(2))
            FluidDragResistance *= U.PressureRatio
            FluidHydrokineticPressure *= U.PressureRatio

            If U2 = 0 Then
                MudFlowRate *= BinaryResources.GetDouble(3031)
                tFluid *= U.SectionModulus
                tFluid *= BinaryResources.GetDouble(314)
            End If

            ' When U1 and U2 are both zero, both blocks run: MudFlowRate gets both factors, and
            ' tFluid is multiplied by U.SectionModulus twice along with all four looked-up
            ' factors.
            If U1 = 0 Then
                MudFlowRate *= BinaryResources.GetDouble(3032)
                tFluid *= BinaryResources.GetDouble(240)
                tFluid *= BinaryResources.GetDouble(241)
                tFluid *= U.SectionModulus

            End If



        End Sub

        ''' <summary>
        ''' The return value is the function name itself. New runs the constructor, so the copy's
        ''' settlement arrays hold the defaults before any field is copied. Only the fields assigned
        ''' in the With block carry over from the source; everything else, including both arrays,
        ''' keeps what the new instance's initializers and constructor set. A field added to the
        ''' class must be added here to be copied.
        ''' </summary>
        Public Function Clone() As CalculationInputs
            Clone = New CalculationInputs
            With Clone
                .OverburdenMode = OverburdenMode
                .StrengthMode = StrengthMode
                .RpFactorClays = RpFactorClays
                .RpFactorSands = RpFactorSands
                .RpFactorSilts = RpFactorSilts
                .RpFactorIntermediateGEO = RpFactorIntermediateGEO
                .StageIndex = StageIndex
                .FluidDensityFactor = FluidDensityFactor
                .HeadPressure = HeadPressure
                .FS = FS
                .FracEquation = FracEquation
                .ThrustCalcMode = ThrustCalcMode
                .PointMode = PointMode
                .TopArchingMode = TopArchingMode
                .AdhesionMode = AdhesionMode
                .AdhesionPercent = AdhesionPercent
                .DeltaPercent = DeltaPercent
                .FluidDragResistance = FluidDragResistance
                .KineticDragCalculationMode = KineticDragCalculationMode
                .FluidHydrokineticPressure = FluidHydrokineticPressure
                .HydrokineticCalcMode = HydrokineticCalcMode
                .PipePercentFilled = PipePercentFilled
                .PipeWeightMethod = PipeWeightMethod
                .PipeUpliftMethod = PipeUpliftMethod
                .InstallationStressCalculation = InstallationStressCalculation
                .SettlementMode = SettlementMode
                .MudFlowRate = MudFlowRate
                .tFluid = tFluid
                .FluidViscocity = FluidViscocity
                .HDPE_PHIallow_Install = HDPE_PHIallow_Install
                .HDPE_PHIallow_Operational = HDPE_PHIallow_Operational

                .HDPE_InstallTimeHours = HDPE_InstallTimeHours
                .HDPE_DesignLife = HDPE_DesignLife
                .HDPE_PcFS_Install = HDPE_PcFS_Install
                .HDPE_PcFS_Operation = HDPE_PcFS_Operation

                .InstallationTemperature = InstallationTemperature
                .OperationalTemperature = OperationalTemperature
                .TemperatureCalc = TemperatureCalc

            End With
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME, with ID as an attribute named by Xmlid, and one child
        ''' element per listed field in call order. NameOf ties each tag to its field name, so
        ''' renaming a field renames its tag. Numeric values reach the String overload through VB's
        ''' implicit CStr conversion, which formats using the current culture. Neither array is
        ''' written.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ID As String,
                                          Optional GENNAME As String = "MicroTunnelHydraulicFractureCalculator")
            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(Xmlid, ID)
            w.WriteElementString(NameOf(OverburdenMode), OverburdenMode)
            w.WriteElementString(NameOf(StrengthMode), StrengthMode)
            w.WriteElementString(NameOf(RpFactorClays), RpFactorClays)
            w.WriteElementString(NameOf(RpFactorSands), RpFactorSands)
            w.WriteElementString(NameOf(RpFactorSilts), RpFactorSilts)
            w.WriteElementString(NameOf(RpFactorIntermediateGEO), RpFactorIntermediateGEO)
            w.WriteElementString(NameOf(FluidDensityFactor), FluidDensityFactor)
            w.WriteElementString(NameOf(HeadPressure), HeadPressure)
            w.WriteElementString(NameOf(FS), FS)
            w.WriteElementString(NameOf(FracEquation), FracEquation)
            w.WriteElementString(NameOf(ThrustCalcMode), ThrustCalcMode)
            w.WriteElementString(NameOf(PointMode), PointMode)
            w.WriteElementString(NameOf(TopArchingMode), TopArchingMode)
            w.WriteElementString(NameOf(AdhesionMode), AdhesionMode)
            w.WriteElementString(NameOf(AdhesionPercent), AdhesionPercent)
            w.WriteElementString(NameOf(DeltaPercent), DeltaPercent)
            w.WriteElementString(NameOf(FluidDragResistance), FluidDragResistance)
            w.WriteElementString(NameOf(KineticDragCalculationMode), KineticDragCalculationMode)
            w.WriteElementString(NameOf(FluidHydrokineticPressure), FluidHydrokineticPressure)
            w.WriteElementString(NameOf(HydrokineticCalcMode), HydrokineticCalcMode)
            w.WriteElementString(NameOf(PipePercentFilled), PipePercentFilled)
            w.WriteElementString(NameOf(PipeWeightMethod), PipeWeightMethod)
            w.WriteElementString(NameOf(PipeUpliftMethod), PipeUpliftMethod)
            w.WriteElementString(NameOf(InstallationStressCalculation), InstallationStressCalculation)
            w.WriteElementString(NameOf(SettlementMode), SettlementMode)
            w.WriteElementString(NameOf(MudFlowRate), MudFlowRate)
            w.WriteElementString(NameOf(tFluid), tFluid)
            w.WriteElementString(NameOf(FluidViscocity), FluidViscocity)
            w.WriteElementString(NameOf(HDPE_PHIallow_Install), HDPE_PHIallow_Install)
            w.WriteElementString(NameOf(HDPE_PHIallow_Operational), HDPE_PHIallow_Operational)
            w.WriteElementString(NameOf(HDPE_InstallTimeHours), HDPE_InstallTimeHours)
            w.WriteElementString(NameOf(HDPE_DesignLife), HDPE_DesignLife)
            w.WriteElementString(NameOf(HDPE_PcFS_Install), HDPE_PcFS_Install)
            w.WriteElementString(NameOf(HDPE_PcFS_Operation), HDPE_PcFS_Operation)
            w.WriteElementString(NameOf(InstallationTemperature), InstallationTemperature)
            w.WriteElementString(NameOf(OperationalTemperature), OperationalTemperature)
            w.WriteElementString(NameOf(TemperatureCalc), TemperatureCalc)


            ' Closes the GENNAME element opened at the start; without it, later writes on w would
            ' nest inside this element.
            w.WriteEndElement()

        End Sub
    End Class
End Module
