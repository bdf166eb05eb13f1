''' <summary>
''' Holds WallSection, which stores one wall section's geometry together with its result arrays.
''' Most arrays are two-dimensional and indexed by element row and load combination, and
''' one-dimensional arrays hold per-element envelopes and per-combination extremes. RedimResults
''' sizes and clears those arrays, RedimXMLresults builds a grid of FractionBuilder objects for
''' formula output, and CopyTo copies geometry and a subset of results into another instance.
''' Calculate_Envelopes runs after the analysis has filled the arrays and scans them for moment and
''' shear envelopes, per-combination extremes, and moment and shear utilisation peaks with their
''' positions. Arrays must be sized before the analysis writes into them, and the formula grid must
''' exist before Calculate_Envelopes runs with output requested.
''' </summary>
Module WallAnalysis3

    Public Class WallSection

        Public X As Double
        Public Y As Double
        Public W As Double
        Public Top As Double
        Public Bot As Double
        Public SD_m_MaxTop As Double
        Public SD_m_MinBot As Double
        Public SD_N_MaxTop As Double
        Public SD_N_MinBot As Double
        Public HasPlateDesign As Boolean
        Public RequiredPlateDepth As Double
        Public RequiredDepthAfterPlates As Double
        Public MaxBendingUtilization As Double
        Public MaxShearUtilization As Double
        Public MaxCombinedUtilization As Double
        Public ForceSide1(,) As Double
        Public ForceSide2(,) As Double
        Public L As Double
        Public Thickness As Double
        Public Spacing As Double
        Public WallSectionIndex As Integer
        Public ElementLengths() As Double
        Public EL() As Double
        ''' <summary>
        ''' Cells set to True are skipped by the envelope, moment-utilisation and shear-utilisation
        ''' scans of Calculate_Envelopes; when this is Nothing, that method allocates it with every
        ''' cell False.
        ''' </summary>
        Public Excluded(,) As Boolean
        Public CapacityPositive(,) As Double
        Public CapacityNegative(,) As Double
        Public ReserveRatioPositive(,) As Double
        Public ReserveRatioNegative(,) As Double
        Public LevelLoads() As Double
        ''' <summary>
        ''' When the fast flag is set, Calculate_Envelopes raises a cell here to the moment
        ''' utilisation in StressCheckM whenever that is larger, and then reads its per-combination
        ''' and overall peaks from this array.
        ''' </summary>
        Public StressCheck(,) As Double
        Public StressCheckM(,) As Double
        Public StressCheckV(,) As Double
        Public Displacement(,) As Double
        ''' <summary>
        ''' Only when True does Calculate_Envelopes scan Displacement for overall and
        ''' per-combination extremes and the matching shear display extremes.
        ''' </summary>
        Public Is3D As Boolean = False
        Public Pressure(,) As Double
        Public Moment(,) As Double
        Public ShearI(,) As Double
        Public ShearJ(,) As Double
        Public Strain(,) As Double
        Public Curvature(,) As Double
        ''' <summary>
        ''' When True, Calculate_Envelopes also tracks the per-combination and overall maxima of
        ''' SecondaryMoment and SecondaryShear.
        ''' </summary>
        Public IncludeSecondary As Boolean
        Public SecondaryMoment(,) As Double
        Public SecondaryShear(,) As Double
        Public MaxSecondaryMoment() As Double
        Public MaxSecondaryMomentAll As Double
        Public MaxSecondaryShear() As Double
        Public MaxSecondaryShearAll As Double
        Public MaxPressure() As Double
        Public MaxMoment() As Double
        Public UpperShear() As Double
        Public LowerShear() As Double
        Public PressureRange() As Double
        Public MinMoment() As Double
        Public TopDeflection As Double
        Public BottomDeflection As Double
        Public MaxDeflectionRatio As Double
        Public MinDeflectionRatio As Double
        Public Pmax As Double
        Public PeakMoment As Double
        ''' <summary>
        ''' Calculate_Envelopes builds this starting from zero, so an entry is never below zero and
        ''' the matching NegativeEnvelope entry is never above zero; a row whose moments are all
        ''' negative keeps 0 here.
        ''' </summary>
        Public PositiveEnvelope() As Double
        Public NegativeEnvelope() As Double
        Public MaxShearI() As Double
        Public MaxShearJ() As Double
        Public MinShearI() As Double
        Public MinShearJ() As Double
        Public LoadFactorA As Double
        Public LoadFactorB As Double
        Public LoadFactorC As Double
        Public LoadFactorD As Double
        Public UpperShearI(,) As Double
        Public UpperShearJ(,) As Double
        ''' <summary>
        ''' After Calculate_Envelopes this holds the magnitude, a positive number, of the most
        ''' negative envelope value, with its row in MinMomentRow and its combination in
        ''' MinMomentColumn.
        ''' </summary>
        Public MaxNegativeMoment As Double
        ''' <summary>
        ''' After Calculate_Envelopes this holds the negated largest positive envelope value, so a
        ''' peak of 5 is stored as -5; its row and combination go to MaxMomentRow and
        ''' MaxMomentColumn.
        ''' </summary>
        Public MaxPositiveMoment As Double
        Public MinMomentRow As Integer
        Public MaxMomentRow As Integer
        Public PeakCapacityPositive As Double
        Public PeakCapacityNegative As Double
        Public MinShearEnvelope As Double
        Public MaxShearEnvelope As Double
        Public PeakReserveRatioPositive As Double
        Public PeakReserveRatioNegative As Double
        Public bb() As Integer
        Public bc() As Integer
        Public WorkingMomentA(,) As Double
        Public WorkingMomentB(,) As Double
        Public LevelSlabCount() As Integer
        Public MaxDisplacement As Double
        Public MinDisplacement As Double
        Public UseSlabs As Boolean
        Public UseCoupling As Boolean
        Public AxialLimit As Double
        Public ShearLimit As Double
        Public CouplingLimit As Double
        Public MomentLimit As Double
        Public IncludeFrames As Boolean
        Public FrameLimit As Double
        Public ConsiderTorsion As Boolean
        Public SlabIndex() As Integer
        Public SlabStress() As Double
        Public SlabMoment() As Double
        Public SlabShear() As Double
        Public SlabDeflection() As Double
        Public PeakShearAll As Double
        Public PeakReserveAll As Double
        Public PeakStressCheck As Double
        Public MaxStressMPerLevel() As Double
        Public MaxReservePerLevel() As Double
        Public MaxStressCheckPerLevel() As Double
        Public MaxShearColumn As Integer
        Public MaxReserveColumn As Integer
        Public StressPeakLevel As Integer
        Public ShearPeakRow As Integer
        Public ReservePeakRow As Integer
        Public ReservePeakLevel As Integer
        Public MinMomentColumn As Integer
        Public MaxMomentColumn As Integer
        Public LevelIsFixed() As Boolean
        Public LevelPressure() As Double
        Public LevelMoment() As Double
        Public LevelShearDemand() As Double
        Public LevelCapacity() As Double
        Public LevelDeflection() As Double
        Public LevelStress() As Double
        Public LevelReserve() As Double
        Public LevelBending() As Double
        Public LevelTorsion() As Double
        Public LevelAxial() As Double
        Public LevelSecondary() As Double
        Public PeakLevelValue As Double
        Public MaxNegativeMomentPerLevel() As Double
        Public MaxPositiveMomentPerLevel() As Double
        Public MaxShearPerLevel() As Double
        Public MinShearPerLevel() As Double
        Public MaxDisplacementPerLevel() As Double
        Public MinDisplacementPerLevel() As Double
        Public MaxShearDisplayPerLevel() As Double
        Public MinShearDisplayPerLevel() As Double
        Public LevelFlexure() As Double
        Public LevelShearRatio() As Double
        Public LevelCouplingMax() As Double
        Public LevelCouplingMin() As Double
        Public LevelTorsionMax() As Double
        Public LevelTorsionMin() As Double
        ''' <summary>
        ''' Calculate_Envelopes indexes this as (element row, load combination) and appends formula
        ''' lines to a cell only when output is requested.
        ''' </summary>
        Public MyXML(,) As FormulaFormatting.FractionBuilder
        Public ReportMode As Integer = 0
        Public ElementStiffness(,) As Double
        Public ElementStiffnessAlt(,) As Double
        Public ntf, cv, aa, ab, ac, ad, ae, an, ao, ar, [as], ax, ay, bk, bl, bm, bn, bp, bv, bw, bx, p, r, NormalAngle, Left, ClearDistance As Double
        Public cf, STAGECRITICAL, at, au As Integer
        Public bi, bj, bo, bq As Boolean
        Public cn(), co(), cp(), cq(), cr(), cs(), ct(), cu(), u(), v(), z(), o(), q(), s(), t(), br(), bs(), bt(), bu(), cw(), cx(), cy(), cz() As Double
        ' Per stage, the hoop force variation ratio beside z (named apart from the width W, which VB reads as the same name).
        Public wHoop() As Double
        Public pw4(), pw4d(), pw4Eff(), VConcrete(), VConcreteLim(), VConcreteComp(), UR(), UR_Arch(), VDirector(), FSb(), FSt(), BMS(), BVS() As Double
        Public h(), af(), ag(), DepthValues(), ElevationValues() As Double
        Public WaterIndexO(), WaterIndexP(), DivisionCount(), high_RES_idx(), low_RES_idx() As Integer
        Public SoilStressAp(,), SoilStressAq(,), disp_RES(,), del_RES(,), aq(,), ap(,) As Double

        ''' <summary>
        ''' Returns the upper bound of EL, so it throws if EL has not been allocated; RedimResults
        ''' keeps EL's contents while resizing it.
        ''' </summary>
        Public Function Nd() As Integer
            Return Me.EL.GetUpperBound(0)
        End Function

        Public Function GetElementUpperBound() As Integer
            Return Me.ElementLengths.GetUpperBound(0)
        End Function

        ''' <summary>
        ''' C is the upper index for levels or load combinations and W the upper index for element
        ''' rows; arrays are created as (0 To W, 0 To C), so each dimension holds one more entry
        ''' than its argument, for example W = 9 gives 10 rows.
        ''' </summary>
        Public Sub RedimResults(ByRef C As Integer, ByRef W As Integer)

            ' Only bb, bc, ElementLengths and EL use Preserve, so their existing values survive a
            ' resize, while every other array below is replaced by a new zero-filled one.
            ReDim Preserve Me.bb(0 To C)
            ReDim Preserve Me.bc(0 To C)
            ReDim Preserve Me.ElementLengths(0 To W)
            ReDim Preserve Me.EL(0 To W)
            ReDim Me.CapacityPositive(0 To W, 0 To C)
            ReDim Me.CapacityNegative(0 To W, 0 To C)
            ReDim Me.ReserveRatioPositive(0 To W, 0 To C)
            ReDim Me.ReserveRatioNegative(0 To W, 0 To C)
            ReDim Me.StressCheck(0 To W, 0 To C)
            ReDim Me.StressCheckM(0 To W, 0 To C)
            ReDim Me.StressCheckV(0 To W, 0 To C)
            ReDim Me.SecondaryMoment(0 To W, 0 To C)
            ReDim Me.SecondaryShear(0 To W, 0 To C)
            ReDim Me.MaxStressMPerLevel(0 To C)
            ReDim Me.MaxReservePerLevel(0 To C)
            ReDim Me.MaxStressCheckPerLevel(0 To C)
            ReDim Me.MaxNegativeMomentPerLevel(0 To C)
            ReDim Me.MaxPositiveMomentPerLevel(0 To C)
            ReDim Me.MaxShearPerLevel(0 To C)
            ReDim Me.MinShearPerLevel(0 To C)
            ReDim Me.MaxDisplacementPerLevel(0 To C)
            ReDim Me.MinDisplacementPerLevel(0 To C)
            ReDim Me.MaxShearDisplayPerLevel(0 To C)
            ReDim Me.MinShearDisplayPerLevel(0 To C)

            ReDim Me.Pressure(0 To W, 0 To C)
            ReDim Me.MaxPressure(0 To C)
            ReDim Me.MaxMoment(0 To C)
            ReDim Me.UpperShear(0 To C)
            ReDim Me.LowerShear(0 To C)
            ReDim Me.PressureRange(0 To C)
            ReDim Me.MinMoment(0 To C)
            ReDim Me.UpperShearI(0 To W, 0 To C)
            ReDim Me.UpperShearJ(0 To W, 0 To C)
            ReDim Me.ShearI(0 To W, 0 To C)
            ReDim Me.ShearJ(0 To W, 0 To C)
            ReDim Me.Moment(0 To W, 0 To C)
            ReDim Me.Displacement(0 To W, 0 To C)
            ReDim Me.Strain(0 To W, 0 To C)
            ReDim Me.Curvature(0 To W, 0 To C)

            ReDim Me.ElementStiffness(0 To W, 0 To C)
            ReDim Me.NegativeEnvelope(0 To W)
            ReDim Me.PositiveEnvelope(0 To W)
            ReDim Me.LevelLoads(0 To W)
            ' Both moment extremes start very low here; Calculate_Envelopes resets them to zero
            ' before its own scan.
            Me.MaxNegativeMoment = CDbl("-1.0E99")
            Me.MaxPositiveMoment = CDbl("-1.0E99")
            ReDim Me.LevelSecondary(0 To C)
            ReDim Me.LevelCapacity(0 To C)
            ReDim Me.LevelDeflection(0 To C)
            ReDim Me.LevelBending(0 To C)
            ReDim Me.LevelTorsion(0 To C)
            ReDim Me.LevelReserve(0 To C)
            ReDim Me.LevelStress(0 To C)
            ReDim Me.LevelAxial(0 To C)
            ReDim Me.SlabStress(0 To C)
            ReDim Me.SlabMoment(0 To C)
            ReDim Me.SlabShear(0 To C)
            ReDim Me.SlabDeflection(0 To C)
            ' These option flags and limits are reset on every call, so any settings made before
            ' calling this must be applied again afterwards.
            Me.UseSlabs = CBool(False)
            Me.UseCoupling = CBool(False)
            Me.AxialLimit = 0R
            Me.CouplingLimit = CDbl(-1)
            Me.MomentLimit = CDbl(-1)
            Me.IncludeFrames = CBool(False)
            Me.FrameLimit = CDbl(-1)
            Me.ConsiderTorsion = CBool(False)
            ReDim Me.LevelIsFixed(0 To C)
            ReDim Me.LevelShearDemand(0 To C)
            ReDim Me.LevelPressure(0 To C)
            ReDim Me.LevelMoment(0 To C)
            ' Besides arrays already handled above, this block creates SlabIndex,
            ' ElementStiffnessAlt, WorkingMomentA and WorkingMomentB, LevelSlabCount and the
            ' per-level and per-element groups at the end; since ReDim without Preserve clears, a
            ' caller sees all of them zeroed when the call returns.
            ReDim Preserve Me.bb(0 To C)
            ReDim Preserve Me.bc(0 To C)
            ReDim Preserve Me.ElementLengths(0 To W)
            ReDim Me.CapacityPositive(0 To W, 0 To C)
            ReDim Me.CapacityNegative(0 To W, 0 To C)
            ReDim Me.ReserveRatioPositive(0 To W, 0 To C)
            ReDim Me.ReserveRatioNegative(0 To W, 0 To C)
            ReDim Me.StressCheck(0 To W, 0 To C)
            ReDim Me.StressCheckM(0 To W, 0 To C)
            ReDim Me.StressCheckV(0 To W, 0 To C)
            ReDim Me.SecondaryMoment(0 To W, 0 To C)
            ReDim Me.SecondaryShear(0 To W, 0 To C)
            ReDim Me.MaxStressMPerLevel(0 To C)
            ReDim Me.MaxReservePerLevel(0 To C)
            ReDim Me.MaxStressCheckPerLevel(0 To C)
            ReDim Me.SlabIndex(0 To W)
            ReDim Me.Pressure(0 To W, 0 To C)
            ReDim Me.MaxPressure(0 To C)
            ReDim Me.MaxMoment(0 To C)
            ReDim Me.UpperShear(0 To C)
            ReDim Me.LowerShear(0 To C)
            ReDim Me.PressureRange(0 To C)
            ReDim Me.MinMoment(0 To C)
            ReDim Me.UpperShearI(0 To W, 0 To C)
            ReDim Me.UpperShearJ(0 To W, 0 To C)
            ReDim Me.ShearI(0 To W, 0 To C)
            ReDim Me.ShearJ(0 To W, 0 To C)
            ReDim Me.Strain(0 To W, 0 To C)
            ReDim Me.Curvature(0 To W, 0 To C)
            ReDim Me.Moment(0 To W, 0 To C)
            ReDim Me.Displacement(0 To W, 0 To C)
            ReDim Me.ElementStiffness(0 To W, 0 To C)
            ReDim Me.ElementStiffnessAlt(0 To W, 0 To C)
            ReDim Me.NegativeEnvelope(0 To W)
            ReDim Me.PositiveEnvelope(0 To W)
            ReDim Me.LevelLoads(0 To W)
            Me.MaxNegativeMoment = CDbl("-1.0E99")
            Me.MaxPositiveMoment = CDbl("-1.0E99")
            ReDim Me.LevelSecondary(0 To C)
            ReDim Me.LevelDeflection(0 To C)
            ReDim Me.LevelBending(0 To C)
            ReDim Me.LevelTorsion(0 To C)
            ReDim Me.LevelReserve(0 To C)
            ReDim Me.LevelStress(0 To C)
            ReDim Me.LevelAxial(0 To C)
            ReDim Me.SlabStress(0 To C)
            ReDim Me.SlabMoment(0 To C)
            ReDim Me.SlabShear(0 To C)
            ReDim Me.SlabDeflection(0 To C)
            Me.UseSlabs = CBool(False)
            Me.UseCoupling = CBool(False)
            Me.AxialLimit = 0R
            Me.CouplingLimit = CDbl(-1)
            Me.MomentLimit = CDbl(-1)
            Me.IncludeFrames = CBool(False)
            Me.FrameLimit = CDbl(-1)
            Me.ConsiderTorsion = CBool(False)
            ReDim Me.LevelIsFixed(0 To C)
            ReDim Me.LevelShearDemand(0 To C)
            ReDim Me.LevelPressure(0 To C)
            ReDim Me.LevelMoment(0 To C)
            ReDim Me.WorkingMomentA(0 To W, 0 To C)
            ReDim Me.WorkingMomentB(0 To W, 0 To C)
            ReDim Me.LevelSlabCount(0 To C)
            ' wHoop is sized together with the other per-level arrays, so its length always
            ' matches that of z.
            ReDim Me.cn(0 To C), Me.co(0 To C), Me.cp(0 To C), Me.cq(0 To C), Me.cr(0 To C), Me.cs(0 To C), Me.ct(0 To C), Me.cu(0 To C), Me.u(0 To C), Me.v(0 To C), Me.z(0 To C), Me.wHoop(0 To C), Me.o(0 To C), Me.q(0 To C), Me.s(0 To C), Me.t(0 To C)
            ReDim Me.br(0 To C), Me.bs(0 To C), Me.bt(0 To C), Me.bu(0 To C), Me.cw(0 To C), Me.cx(0 To C), Me.cy(0 To C), Me.cz(0 To C), Me.WaterIndexO(0 To C), Me.WaterIndexP(0 To C), Me.DivisionCount(0 To C), Me.high_RES_idx(0 To C), Me.low_RES_idx(0 To C)
            ReDim Me.pw4(0 To C), Me.pw4d(0 To C), Me.pw4Eff(0 To C), Me.VConcrete(0 To C), Me.VConcreteLim(0 To C), Me.VConcreteComp(0 To C), Me.UR(0 To C), Me.UR_Arch(0 To C), Me.VDirector(0 To C), Me.FSb(0 To C), Me.FSt(0 To C)
            ReDim Me.h(0 To W), Me.af(0 To W), Me.ag(0 To W)
            ReDim Me.SoilStressAp(0 To W, 0 To C), Me.SoilStressAq(0 To W, 0 To C), Me.disp_RES(0 To W, 0 To C), Me.del_RES(0 To W, 0 To C), Me.aq(0 To W, 0 To C), Me.ap(0 To W, 0 To C)
        End Sub

        ''' <summary>
        ''' Unlike RedimResults, this creates the grid as (0 To C, 0 To W); Calculate_Envelopes
        ''' indexes it as (element row, load combination), so the first argument has to cover the
        ''' element rows and the second the combinations.
        ''' </summary>
        Public Sub RedimXMLresults(ByRef C As Integer, ByRef W As Integer)
            ReDim Me.MyXML(0 To C, 0 To W)
            For J = 0 To W
                For I = 0 To C
                    ' Every cell gets its own FractionBuilder, so later Add calls on any cell
                    ' inside the grid never meet Nothing.
                    Me.MyXML(I, J) = New FormulaFormatting.FractionBuilder
                Next
            Next

        End Sub


        ''' <summary>
        ''' X, Spacing and WallSectionIndex are copied in every case, geometry only with
        ''' DoCopyCoordinates, and the listed result arrays only with DoCopyResults; arrays not
        ''' listed below, such as StressCheck, keep whatever RedimResults leaves in W2, which is
        ''' zeros.
        ''' </summary>
        Public Sub CopyTo(ByRef W2 As WallAnalysis3.WallSection, ByRef DoCopyResults As Boolean, ByRef DoCopyCoordinates As Boolean)

            ' Αντιγραφή των ιδιοτήτων της παρούσης ράβδου στη παρεχώμενη ράβδο.
            ' Εάν η ράβδος παρεχωρείται Nothing τότε θα αρχικοποιηθή (έρχεται byref)

            If W2 Is Nothing Then
                W2 = New WallAnalysis3.WallSection
            End If
            W2.X = Me.X
            W2.Spacing = Me.Spacing
            W2.WallSectionIndex = Me.WallSectionIndex
            If DoCopyCoordinates Then
                ' Η ποσοστιαία θέση.
                W2.Thickness = Me.Thickness
                W2.Top = Me.Top
                W2.X = Me.X
                W2.Y = Me.Y
                W2.L = Me.L
            End If

            Dim Load, LC As Integer
            Dim W, C As Integer
            If DoCopyResults Then
                Try
                    ' Redimension with the current dimensions.
                    C = Me.bb.GetUpperBound(0)
                    W = Me.ElementLengths.GetUpperBound(0)
                    ' Resizing W2 clears its result arrays and resets its flags and limits, so of
                    ' W2's earlier results only the preserved contents of EL survive, apart from
                    ' what is copied below.
                    W2.RedimResults(C, W)

                    For Load = 0 To W
                        W2.ElementLengths(Load) = Me.ElementLengths(Load)
                    Next

                    For LC = 0 To C
                        W2.bb(LC) = Me.bb(LC)
                        W2.bc(LC) = Me.bc(LC)
                    Next

                    ' PositiveEnvelope, NegativeEnvelope and LevelLoads are read up to the
                    ' ElementLengths bound, so the source must have them at least that long.
                    For Load = 0 To W
                        W2.PositiveEnvelope(Load) = Me.PositiveEnvelope(Load)
                        W2.NegativeEnvelope(Load) = Me.NegativeEnvelope(Load)
                        W2.LevelLoads(Load) = Me.LevelLoads(Load)
                        For LC = 0 To C
                            W2.Pressure(Load, LC) = Me.Pressure(Load, LC)
                            W2.Moment(Load, LC) = Me.Moment(Load, LC)
                            W2.Displacement(Load, LC) = Me.Displacement(Load, LC)
                            W2.ShearI(Load, LC) = Me.ShearI(Load, LC)
                            W2.ShearJ(Load, LC) = Me.ShearJ(Load, LC)
                            W2.Strain(Load, LC) = Me.Strain(Load, LC)
                            W2.Curvature(Load, LC) = Me.Curvature(Load, LC)
                            W2.CapacityPositive(Load, LC) = Me.CapacityPositive(Load, LC)
                            W2.CapacityNegative(Load, LC) = Me.CapacityNegative(Load, LC)
                            W2.ReserveRatioPositive(Load, LC) = Me.ReserveRatioPositive(Load, LC)
                            W2.ReserveRatioNegative(Load, LC) = Me.ReserveRatioNegative(Load, LC)
                        Next
                    Next

                    ' Among the scalar results only the moment peaks and their rows are copied;
                    ' W2's other peaks and combination indexes keep their earlier values.
                    W2.MaxNegativeMoment = Me.MaxNegativeMoment
                    W2.MaxPositiveMoment = Me.MaxPositiveMoment
                    W2.MinMomentRow = Me.MinMomentRow
                    W2.MaxMomentRow = Me.MaxMomentRow
                Catch exc As Exception
                    ' The message box title comes from ReportModule.SelectConfigTextByIndex(921);
                    ' the error is shown rather than raised, so the method returns normally after
                    ' a failure.
                    MsgBox(exc.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(921))
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Num_LoadCombs is used as the upper combination index, so combinations 0 through
        ''' Num_LoadCombs inclusive are scanned, and every result array needs at least that many
        ''' columns. pr_output adds formula lines to MyXML, FastIsFastOrAccurate lets the moment
        ''' utilisation raise StressCheck, and Info supplies the text appended to formatted numbers.
        ''' Messages, when given, receives log lines for each combination and for the final peaks.
        ''' </summary>
        Public Sub Calculate_Envelopes(ByRef Num_LoadCombs As Integer, ByRef pr_output As Boolean, ByVal FastIsFastOrAccurate As Boolean, ByRef Info As ProjectInfoHelper.ProjectInfo2, Optional ByRef Messages As FileUtilities.LogFile = Nothing)

            ' Held at True, so every exception caught in the envelope loop shows a message box.
            Dim SkipMessaging As Boolean = CBool(True)

            ' Subroutine to calculate the extreme results for either the shear or the moment.

            Dim C As Integer
            Dim D As Integer
            Dim F As Integer
            Dim G As Integer

            ' F is the element row bound taken from Moment, and it sizes every per-element
            ' envelope below.
            F = Me.Moment.GetUpperBound(0)
            G = Num_LoadCombs

            ' All peaks and their positions restart from zero, so the first value compared is
            ' zero, and a scan with only negative inputs leaves a maximum at zero.
            Me.MaxMomentRow = 0
            Me.MinMomentRow = 0
            Me.MaxNegativeMoment = 0R
            Me.MaxPositiveMoment = 0R
            Me.MaxMomentColumn = 0
            Me.MinMomentColumn = 0
            Me.PeakCapacityPositive = 0R
            Me.PeakCapacityNegative = 0R
            Me.PeakReserveRatioPositive = 0R
            Me.PeakReserveRatioNegative = 0R
            Me.MinShearEnvelope = 0R
            Me.MaxShearEnvelope = 0R
            Me.PeakStressCheck = 0R
            Me.PeakShearAll = 0R
            Me.PeakReserveAll = 0R
            Me.StressPeakLevel = 0
            Me.MaxShearColumn = 0
            Me.MaxReserveColumn = 0
            Me.ReservePeakLevel = 0
            Me.ShearPeakRow = 0
            Me.ReservePeakRow = 0

            Me.PeakMoment = 0R
            Me.Pmax = 0R
            Me.MaxSecondaryMomentAll = 0.0R
            Me.MaxSecondaryShearAll = 0.0R
            Me.MinDisplacement = 0.0R
            Me.MaxDisplacement = 0.0R

            F = Me.Moment.GetUpperBound(0)

            ' These are new zero-filled arrays, so envelopes from an earlier call are discarded
            ' rather than extended.
            ReDim Me.PositiveEnvelope(0 To F)
            ReDim Me.NegativeEnvelope(0 To F)
            ReDim Me.MaxShearI(0 To F)
            ReDim Me.MaxShearJ(0 To F)
            ReDim Me.MinShearI(0 To F)
            ReDim Me.MinShearJ(0 To F)

            ' The per-combination arrays are sized by G and replace the ones RedimResults made;
            ' StressCheck and the other two-dimensional arrays keep the sizing RedimResults gave
            ' them.
            ReDim Me.MaxNegativeMomentPerLevel(0 To G)
            ReDim Me.MaxPositiveMomentPerLevel(0 To G)
            ReDim Me.MaxShearPerLevel(0 To G)
            ReDim Me.MaxDisplacementPerLevel(0 To G)
            ReDim Me.MinDisplacementPerLevel(0 To G)
            ReDim Me.MaxShearDisplayPerLevel(0 To G)
            ReDim Me.MinShearDisplayPerLevel(0 To G)

            ReDim Me.MinShearPerLevel(0 To G)

            ReDim Me.MaxPressure(0 To G)
            ReDim Me.MaxMoment(0 To G)
            ReDim Me.LowerShear(0 To G)
            ReDim Me.UpperShear(0 To G)
            ReDim Me.MinMoment(0 To G)
            ReDim Me.PressureRange(0 To G)

            ReDim Me.MaxSecondaryMoment(0 To G)
            ReDim Me.MaxSecondaryShear(0 To G)
            ReDim Me.MaxStressCheckPerLevel(0 To G)
            ReDim Me.MaxStressMPerLevel(0 To G)
            ReDim Me.MaxReservePerLevel(0 To G)

            ReDim Me.UpperShear(0 To G)
            ReDim Me.LowerShear(0 To G)

            ' An existing Excluded is kept, and it is read below outside any Try, so it must cover
            ' at least rows 0 to F and combinations 0 to G, or the method stops with an exception.
            If Me.Excluded Is Nothing Then
                ReDim Me.Excluded(0 To F, 0 To G)
            End If

            Dim C2 As Integer
            Dim D2 As Integer
            Dim Element1 As Integer
            Dim Element2 As Integer

            Dim DPl As Double
            Dim DPr As Double
            Dim DSl As Double
            Dim DSr As Double
            Dim DSlmt As Double
            Dim DSrmt As Double
            Dim DSlmax As Double
            Dim DSrmax As Double

            Dim DSlemt As Double
            Dim DSremt As Double

            For LC = 0 To G
                ' Bars.
                For C = 0 To System.Math.Min(Me.Moment.GetUpperBound(0), Me.PositiveEnvelope.GetUpperBound(0))

                    If Not Me.Excluded(C, LC) Then

                        Try
                            ' Example for one row over two combinations with moments 5 and -3:
                            ' PositiveEnvelope becomes 5 and NegativeEnvelope becomes -3, while a
                            ' row with moments -2 and -4 keeps PositiveEnvelope at 0.
                            Me.PositiveEnvelope(C) = System.Math.Max(Me.PositiveEnvelope(C), Me.Moment(C, LC))
                            ' MaxPositiveMoment is stored negated, so its Abs is the largest
                            ' positive envelope so far; an envelope of 5 sets it to -5, and a
                            ' later 4 is not greater than 5, so it stays.
                            If Me.PositiveEnvelope(C) > System.Math.Abs(Me.MaxPositiveMoment) Then
                                Me.MaxMomentRow = C
                                Me.MaxPositiveMoment = -Me.PositiveEnvelope(C)
                                Me.MaxMomentColumn = LC
                            End If

                            ' Not Math.Abs To obtain the most negative
                            Me.NegativeEnvelope(C) = System.Math.Min(Me.NegativeEnvelope(C), Me.Moment(C, LC))
                            ' MaxNegativeMoment holds the magnitude, so an envelope of -3 sets it
                            ' to 3, and a later -2 is not below -3, so it stays.
                            If Me.NegativeEnvelope(C) < -Me.MaxNegativeMoment Then
                                Me.MaxNegativeMoment = -Me.NegativeEnvelope(C)
                                Me.MinMomentRow = C
                                Me.MinMomentColumn = LC
                            End If

                            ' For each combination, the first keeps the largest magnitude of
                            ' negative moment (zero or more) and the second the negated largest
                            ' positive moment (zero or less); moments 5 and -3 give 3 and -5.
                            If Me.MaxNegativeMomentPerLevel(LC) < -Me.Moment(C, LC) Then Me.MaxNegativeMomentPerLevel(LC) = -Me.Moment(C, LC)
                            If Me.MaxPositiveMomentPerLevel(LC) > -Me.Moment(C, LC) Then Me.MaxPositiveMomentPerLevel(LC) = -Me.Moment(C, LC)

                            ' The shear envelopes at both ends start from zero, so MaxShearI and
                            ' MaxShearJ are never negative and MinShearI and MinShearJ are never
                            ' positive.
                            Me.MaxShearI(C) = System.Math.Max(Me.MaxShearI(C), Me.ShearI(C, LC))
                            Me.MaxShearJ(C) = System.Math.Max(Me.MaxShearJ(C), Me.ShearJ(C, LC))

                            ' The overall maximum is updated only when one end of this row exceeds
                            ' it, and then it takes the larger of both ends.
                            If (Me.MaxShearEnvelope < Me.MaxShearI(C)) Or (Me.MaxShearEnvelope < Me.MaxShearJ(C)) Then
                                Me.MaxShearEnvelope = System.Math.Max(Me.MaxShearEnvelope, Me.MaxShearJ(C))
                                Me.MaxShearEnvelope = System.Math.Max(Me.MaxShearEnvelope, Me.MaxShearI(C))
                            End If

                            Me.MinShearI(C) = System.Math.Min(Me.MinShearI(C), Me.ShearI(C, LC))
                            Me.MinShearJ(C) = System.Math.Min(Me.MinShearJ(C), Me.ShearJ(C, LC))

                            If (Me.MinShearEnvelope > Me.MinShearI(C)) Or (Me.MinShearEnvelope > Me.MinShearJ(C)) Then
                                Me.MinShearEnvelope = System.Math.Min(Me.MinShearEnvelope, Me.MinShearJ(C))
                                Me.MinShearEnvelope = System.Math.Min(Me.MinShearEnvelope, Me.MinShearI(C))
                            End If

                            ' Both ends of every row feed a single per-combination maximum and
                            ' minimum of shear.
                            Me.MaxShearPerLevel(LC) = System.Math.Max(Me.ShearI(C, LC), Me.MaxShearPerLevel(LC))
                            Me.MaxShearPerLevel(LC) = System.Math.Max(Me.ShearJ(C, LC), Me.MaxShearPerLevel(LC))

                            Me.MinShearPerLevel(LC) = System.Math.Min(Me.ShearI(C, LC), Me.MinShearPerLevel(LC))
                            Me.MinShearPerLevel(LC) = System.Math.Min(Me.ShearJ(C, LC), Me.MinShearPerLevel(LC))


                        Catch exc As Exception
                            ' Any failure, such as an index past the bounds of ShearI or Moment,
                            ' shows a message, and the scan goes on with the next row.
                            If SkipMessaging Then MsgBox(exc.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(921))
                        End Try

                    End If

                    ' This block lies outside the Excluded check, so excluded rows still feed the
                    ' per-combination pressure, shear range and secondary maxima.
                    Try

                        ' Find the axial demands.
                        Me.MaxPressure(LC) = Math.Max(Me.Pressure(C, LC), Me.MaxPressure(LC))
                        Me.MaxMoment(LC) = Math.Max(Me.Pressure(C, LC), Me.MaxMoment(LC))

                        ' UpperShear and LowerShear take the extremes over both UpperShearI and
                        ' UpperShearJ, starting from zero.
                        Me.UpperShear(LC) = Math.Max(Me.UpperShearI(C, LC), Me.UpperShear(LC))
                        Me.LowerShear(LC) = Math.Min(Me.UpperShearI(C, LC), Me.LowerShear(LC))
                        Me.UpperShear(LC) = Math.Max(Me.UpperShearJ(C, LC), Me.UpperShear(LC))
                        Me.LowerShear(LC) = Math.Min(Me.UpperShearJ(C, LC), Me.LowerShear(LC))

                        If Me.IncludeSecondary Then
                            Me.MaxSecondaryMoment(LC) = Math.Max(Me.MaxSecondaryMoment(LC), Me.SecondaryMoment(C, LC))
                            Me.MaxSecondaryShear(LC) = Math.Max(Me.MaxSecondaryShear(LC), Me.SecondaryShear(C, LC))
                        End If
                    Catch exc As Exception
                        If SkipMessaging Then MsgBox(exc.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(921))
                    End Try

                Next

                ' After all rows of a combination are scanned, its maxima are folded into the
                ' overall Pmax and PeakMoment.
                Me.Pmax = System.Math.Max(Me.Pmax, Me.MaxPressure(LC))
                Me.PeakMoment = System.Math.Max(Me.PeakMoment, Me.MaxMoment(LC))
                If Messages IsNot Nothing Then
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Pmax=" + CStr(Pmax))
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Pmax=" + CStr(Me.PeakMoment))
                End If
                If Me.IncludeSecondary Then
                    Me.MaxSecondaryMomentAll = System.Math.Max(Me.MaxSecondaryMoment(LC), Me.MaxSecondaryMomentAll)
                    Me.MaxSecondaryShearAll = System.Math.Max(Me.MaxSecondaryShear(LC), Me.MaxSecondaryShearAll)
                End If
                If Messages IsNot Nothing Then
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Nx0max=" + CStr(Me.MaxNegativeMomentPerLevel(LC)))
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Nx0min=" + CStr(Me.MaxPositiveMomentPerLevel(LC)))
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Vymax=" + CStr(Me.MaxShearPerLevel(LC)))
                    Messages.WriteMSG("LC=" + CStr(LC) + ",Vmin=" + CStr(Me.MinShearPerLevel(LC)) + "<=1")
                End If
            Next

            ' Zero serves as the floor for demands and the threshold for ratios in both
            ' utilisation scans; the running maxima below (DSlmax, DSrmax, DFlmax, DFrmax and the
            ' position variables) are locals with no explicit initial value, so Visual Basic
            ' starts them at zero.
            Dim InitializeO As Double = 0.0R

            ' Find the maximum moment utilisation.
            For LC = 0 To G
                ' Bars
                For C = 0 To Me.Moment.GetUpperBound(0)

                    ' Unlike in the envelope scan, these reads are not wrapped in a Try, so
                    ' Moment, CapacityPositive and CapacityNegative must cover every row and
                    ' combination scanned.
                    If Not Me.Excluded(C, LC) Then

                        ' For any given moment at most one of DPl and DPr is nonzero: a moment of
                        ' 30 gives DPl = 30 and DPr = 0, and a moment of -30 gives DPl = 0 and DPr
                        ' = 30.
                        DPl = Math.Max(Me.Moment(C, LC), InitializeO)
                        DPr = Math.Max(-Me.Moment(C, LC), InitializeO)
                        DSl = Me.CapacityPositive(C, LC)
                        DSr = Me.CapacityNegative(C, LC)
                        DSlmt = InitializeO
                        If DPl <> InitializeO Then
                            ' Exists moment at the left end.
                            If DSl > InitializeO Then
                                DSlmt = DPl / DSl

                                ' MyXML(C, LC) is used outside any Try, so with pr_output set,
                                ' RedimXMLresults must already have created the grid with bounds
                                ' covering F and G; the line records demand, capacity and ratio
                                ' rounded to three places, with Info.Packaging appended to the
                                ' first two.
                                If pr_output Then
                                    With Me.MyXML(C, LC)
                                        Call .Add_TwoParameterFraction("P", "M", CStr(Math.Round(DPl, 3)) & Info.Packaging, "", CStr(Math.Round(DSl, 3)) & Info.Packaging, "", CStr(Math.Round(DSlmt, 3)), MaterialData.fr)
                                    End With
                                End If
                            Else
                                DSlmt = BinaryResources.GetDouble(88)
                            End If
                        End If

                        ' Find the maximum moment at the right end (J).
                        DSrmt = InitializeO
                        If DPr <> InitializeO Then
                            If DSr > InitializeO Then
                                DSrmt = DPr / DSr
                                If pr_output Then
                                    With Me.MyXML(C, LC)
                                        Call .Add_TwoParameterFraction("P", "M", CStr(Math.Round(DPr, 3)) & Info.Packaging, "", CStr(Math.Round(DSr, 3)) & Info.Packaging, "", CStr(Math.Round(DSrmt, 3)), MaterialData.fr)
                                    End With
                                End If
                            Else
                                DSrmt = BinaryResources.GetDouble(88)
                            End If
                        End If

                        ' Ties keep the first position found, since only a strictly larger ratio
                        ' replaces the peak; the capacity at the peak is kept along with it.
                        If DSlmt > DSlmax Then
                            DSlemt = DSl
                            DSlmax = DSlmt
                            Element1 = C
                            Element2 = LC
                        End If

                        ' Keep the Maximum employment only
                        If DSrmt > DSrmax Then
                            DSremt = DSr
                            DSrmax = DSrmt
                            C2 = C
                            D2 = LC
                        End If

                        Try
                            ' The moment utilisation is the larger of the two end ratios, so in
                            ' the example above StressCheckM becomes 0.5.
                            Me.StressCheckM(C, LC) = System.Math.Max(Math.Abs(DSlmt), System.Math.Abs(DSrmt))

                            ' Only in this mode can the moment ratio overwrite StressCheck;
                            ' otherwise this method only reads the StressCheck values the caller
                            ' stored.
                            If (FastIsFastOrAccurate = True) Then
                                If (Me.StressCheckM(C, LC) > Me.StressCheck(C, LC)) Then
                                    If pr_output Then
                                        With Me.MyXML(C, LC)
                                            Call .Add_SimpleEqual("Δi", "l", CStr(Math.Round(Me.StressCheck(C, LC), 3)), MaterialData.Texts.mm)
                                            Call .Add_SimpleEqual("Δi(De)", "l", CStr(Math.Round(Me.StressCheckM(C, LC), 3)), MaterialData.fr)
                                        End With
                                    End If

                                    Me.StressCheck(C, LC) = Me.StressCheckM(C, LC)
                                End If
                            End If

                        Catch exc As Exception
                        End Try

                        Try
                            ' Failures in these small blocks are swallowed without any message.
                            Me.MaxStressMPerLevel(LC) = Math.Max(Me.MaxStressMPerLevel(LC), Me.StressCheckM(C, LC))
                        Catch exc As Exception
                        End Try
                        Try
                            Me.MaxStressCheckPerLevel(LC) = Math.Max(Me.MaxStressCheckPerLevel(LC), Me.StressCheck(C, LC))
                        Catch exc As Exception
                        End Try

                        Try
                            ' StressPeakLevel records the combination holding the highest
                            ' StressCheck; the row of that peak is not kept.
                            If Me.StressCheck(C, LC) > Me.PeakStressCheck Then
                                Me.PeakStressCheck = Math.Max(Me.StressCheck(C, LC), Me.PeakStressCheck)
                                Me.StressPeakLevel = LC
                            End If
                        Catch exc As Exception
                        End Try

                    End If

                Next

            Next

            ' PeakShearAll receives the larger of the two moment utilisation peaks, and the
            ' position fields below follow whichever side wins, with a tie going to the DSrmax
            ' side.
            Me.PeakShearAll = Math.Max(System.Math.Abs(DSrmax), System.Math.Abs(DSlmax))

            If System.Math.Abs(DSrmax) < System.Math.Abs(DSlmax) Then
                Me.MaxShearColumn = Element2
                Me.ShearPeakRow = Element1
            Else
                Me.MaxShearColumn = D2
                Me.ShearPeakRow = C2
            End If

            ' When no ratio above zero was found on a side, that side's peak capacity falls back
            ' to the capacity read at the last cell visited.
            If DSrmax = InitializeO Then DSremt = DSr
            If DSlmax = InitializeO Then DSlemt = DSl
            Me.PeakCapacityPositive = DSlemt
            Me.PeakCapacityNegative = DSremt

            If Messages IsNot Nothing Then
                Messages.WriteMSG("Dnminl=" + CStr(Me.PeakCapacityPositive))
                Messages.WriteMSG("Dnminr=" + CStr(Me.PeakCapacityNegative))
            End If

            Dim maxV As Double
            Dim minV As Double
            Dim DFl As Double
            Dim DFr As Double
            Dim DFlmt As Double
            Dim DFrmt As Double
            Dim DFlmax As Double
            Dim DFrmax As Double
            Dim DFlmin As Double
            Dim DFrmin As Double
            Dim Element3 As Integer
            Dim Element4 As Integer
            Dim C3 As Integer
            Dim D3 As Integer

            ' Find the max shear utilisation at each end.
            For LC = 0 To G
                ' The shear utilisation scan runs over the same rows and combinations, comparing
                ' shear against ReserveRatioPositive and ReserveRatioNegative.
                For C = 0 To Me.Moment.GetUpperBound(0)
                    If Not Me.Excluded(C, LC) Then
                        ' Clamping to zero keeps minV at or below zero and maxV at or above zero;
                        ' ShearI = -12 and ShearJ = 8 give minV = -12 and maxV = 8, while ShearI =
                        ' 3 and ShearJ = 8 give minV = 0.
                        minV = Math.Min(Me.ShearI(C, LC), Me.ShearJ(C, LC))
                        maxV = Math.Max(Me.ShearI(C, LC), Me.ShearJ(C, LC))
                        minV = System.Math.Min(0, minV)
                        maxV = Math.Max(0, maxV)

                        ' Math.Min and Math.Max return NaN when either argument is NaN, so a NaN
                        ' in either end shear reaches both minV and maxV; each is then set to
                        ' zero, and ShearI for that cell is overwritten with zero.
                        If Double.IsNaN(minV) Then
                            minV = 0.0
                            Me.ShearI(C, LC) = 0.0
                        End If

                        If Double.IsNaN(maxV) Then
                            maxV = 0.0
                            Me.ShearI(C, LC) = 0.0
                        End If

                        DFl = Me.ReserveRatioPositive(C, LC)
                        DFr = Me.ReserveRatioNegative(C, LC)
                        DFlmt = InitializeO
                        ' The test is for a nonzero reserve rather than a positive one, and Abs
                        ' makes the ratio positive; minV = -12 with a reserve of 40 gives DFlmt =
                        ' 0.3, and a reserve of zero gives the value from
                        ' BinaryResources.GetDouble(88).
                        If minV <> InitializeO Then
                            If DFl <> InitializeO Then
                                DFlmt = System.Math.Abs((minV / (DFl)))
                            Else
                                DFlmt = BinaryResources.GetDouble(88)
                            End If
                        End If

                        ' Keep the Maximum employment only
                        If DFlmt > DFlmax Then
                            DFlmin = DFl
                            DFlmax = DFlmt
                            Element3 = C
                            Element4 = LC
                        End If


                        DFrmt = InitializeO
                        ' In the same way, maxV = 8 with a reserve of 20 gives DFrmt = 0.4.
                        If maxV <> InitializeO Then
                            If DFr <> InitializeO Then
                                DFrmt = System.Math.Abs((maxV / (DFr)))
                            Else
                                DFrmt = BinaryResources.GetDouble(88)
                            End If
                        End If

                        ' Keep the Maximum employment only
                        If DFrmt > DFrmax Then
                            DFrmin = DFr
                            DFrmax = DFrmt
                            C3 = C
                            D3 = LC
                        End If

                        Try
                            ' Continuing the example, StressCheckV becomes 0.4; the catch writes
                            ' the GetDouble(88) value only if the assignment itself fails.
                            Me.StressCheckV(C, LC) = Math.Max(DFlmt, DFrmt)
                        Catch exc As Exception
                            Me.StressCheckV(C, LC) = BinaryResources.GetDouble(88)

                        End Try

                        Try
                            ' MaxReservePerLevel therefore holds the highest shear utilisation for
                            ' each combination, not a reserve value.
                            Me.MaxReservePerLevel(LC) = Math.Max(Me.MaxReservePerLevel(LC), Me.StressCheckV(C, LC))
                        Catch exc As Exception

                        End Try
                    End If
                Next
            Next

            ' As with the moment peaks, the larger side decides the stored row and combination,
            ' with a tie going to the DFrmax side.
            Me.PeakReserveAll = Math.Max(System.Math.Abs(DFlmax), System.Math.Abs(DFrmax))

            If System.Math.Abs(DFrmax) < System.Math.Abs(DFlmax) Then
                Me.MaxReserveColumn = Element4
                Me.ReservePeakRow = Element3
            Else
                Me.MaxReserveColumn = D3
                Me.ReservePeakRow = C3
            End If

            ' DFrmin and DFlmin are replaced by the reserve values of the final cell visited
            ' whenever the ratios computed for that cell, DFrmt and DFlmt, are zero.
            If DFrmt = InitializeO Then DFrmin = DFr
            If DFlmt = InitializeO Then DFlmin = DFl

            Me.PeakReserveRatioPositive = DFlmin
            Me.PeakReserveRatioNegative = DFrmin
            If Messages IsNot Nothing Then Messages.WriteMSG("Vnminl=" + CStr(Me.PeakReserveRatioPositive))
            If Messages IsNot Nothing Then Messages.WriteMSG("Vnminr=" + CStr(Me.PeakReserveRatioNegative))
            If Messages IsNot Nothing Then Messages.WriteMSG("MaxStrCk=" + CStr(Me.PeakStressCheck) + "<=1")

            ' The displacement extremes are taken over all rows of Displacement without consulting
            ' Excluded.
            If Me.Is3D Then
                If Not IsNothing(Me.Displacement) Then
                    ' The overall extremes start at zero, so MaxDisplacement is never negative and
                    ' MinDisplacement is never positive.
                    For C = 0 To G
                        For D = 0 To Me.Displacement.GetUpperBound(0)
                            Me.MaxDisplacement = Math.Max(Me.MaxDisplacement, Me.Displacement(D, C))
                            Me.MinDisplacement = Math.Min(Me.MinDisplacement, Me.Displacement(D, C))
                        Next
                    Next

                    ' This loop reads ShearI and ShearJ over Displacement's rows, so both shear
                    ' arrays need at least as many rows as Displacement; the per-combination
                    ' display extremes also start at zero.
                    For C = 0 To G
                        For D = 0 To Me.Displacement.GetUpperBound(0)
                            If Me.MaxDisplacementPerLevel(C) < Me.Displacement(D, C) Then
                                Me.MaxDisplacementPerLevel(C) = Me.Displacement(D, C)
                            End If
                            If Me.MinDisplacementPerLevel(C) > Me.Displacement(D, C) Then
                                Me.MinDisplacementPerLevel(C) = Me.Displacement(D, C)
                            End If

                            Me.MaxShearDisplayPerLevel(C) = Math.Max(Me.ShearI(D, C), Me.MaxShearDisplayPerLevel(C))
                            Me.MaxShearDisplayPerLevel(C) = Math.Max(Me.ShearJ(D, C), Me.MaxShearDisplayPerLevel(C))
                            Me.MinShearDisplayPerLevel(C) = Math.Min(Me.ShearI(D, C), Me.MinShearDisplayPerLevel(C))
                            Me.MinShearDisplayPerLevel(C) = Math.Min(Me.ShearJ(D, C), Me.MinShearDisplayPerLevel(C))
                        Next
                    Next
                End If
            End If

        End Sub

    End Class

End Module
