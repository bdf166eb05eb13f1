Option Explicit On

''' <summary>
''' Holds the settlement damage analyzer, the damage record it fills, the per-stage node arrays and
''' the building that owns them. Building.PerformDamageAssesment passes one stage's arrays to
''' DamageAnalyzer.Analyze, which writes the strains, crack values and category indices into that
''' stage's DamageResult.
''' </summary>
Module DamageModule

    Public UseLegacyMode As Boolean = True

    ''' <summary>
    ''' Library for building settlement analysis
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class DamageAnalyzer

        ''' <summary>
        ''' The three status codes are matched against each entry of FD in SetDamageCategories. 0
        ''' runs the crack-width check, 1 the cording check and 2 the hogging check.
        ''' </summary>
        Public Const StatusNone As Integer = 0
        Public Const StatusPartial As Integer = 1
        Public Const StatusFull As Integer = 2

        ''' <summary>
        ''' Method of the damage assessment
        ''' </summary>
        Public MethodSelector As Integer
        ''' <summary>
        ''' This is the only MethodSelector value that Analyze dispatches on. An Integer field
        ''' starts at 0, so a new analyzer runs Boone2001_Methodology unless MethodSelector is
        ''' changed.
        ''' </summary>
        Public Const ModeDefault As Integer = 0

        Public UseAlternateCase As Boolean
        Public SoilDensity As Double
        Public FoundationDepth As Double

        ''' <summary>
        ''' Categories 0 to 5 are the values that the category functions return and that
        ''' DamageCategoryNames is indexed by. Crack width can return all six, hogging 0 to 4, and
        ''' cording 4, 3, 2 or 0.
        ''' </summary>
        Public Const DamageNone As Integer = 0
        Public Const DamageSlight As Integer = 1
        Public Const DamageModerate As Integer = 2
        Public Const DamageSevere As Integer = 3
        Public Const DamageVerySevere As Integer = 4
        Public Const DamageCollapse As Integer = 5

        ''' <summary>
        ''' There is one display name per category 0 to 5, in category order.
        ''' ReturnDamageCatDescribe indexes this array directly with the stored category.
        ''' </summary>
        Public DamageCategoryNames() As String = {TextDecoder.Decode("", 62618), TextDecoder.Decode("", 60182), TextDecoder.Decode("", 61893),
                                                  TextDecoder.Decode("", 60847), TextDecoder.Decode("", 62582), TextDecoder.Decode("", 60419)}

        ''' <summary>
        ''' These codes are compared with IWdeflectionratio in Boone2001_Methodology to choose how
        ''' gammaAve and the strained length LamdaS are formed.
        ''' </summary>
        Public Const ReturnNone As Integer = 0
        Public Const ReturnShort As Integer = 1
        Public Const ReturnLong As Integer = 2

        ''' <summary>
        ''' Analyze damage categorisation, and finally updates the damage indexes of the stage
        ''' </summary>
        Public Sub Analyze(ByRef L As Double, ByRef x() As Double, ByRef s() As Double, ByRef E As Double, ByRef DB As Double, ByRef Dc As Double,
                           ByRef t As Double, ByRef IWdeflectionratio As Integer, ByRef eCrit As Double,
                           ByRef BLD As DamageResult, ByRef GEO As StageResult, ByRef gs As ProjectInfoHelper.ProjectInfo2, ByRef FD As List(Of Integer), ByRef data() As NodeTools.Node)

            ' Any MethodSelector other than ModeDefault skips the strain computation. The reset
            ' and categorisation below still run, using whatever values the damage record already
            ' holds.
            Select Case MethodSelector

                Case ModeDefault
                    Boone2001_Methodology(L, x, s, E, DB, Dc, t, IWdeflectionratio, eCrit, BLD, GEO, gs, data)

            End Select


            ' Every index is reset to -1, which ReturnDamageCatDescribe treats as "no category".
            ' If FD is Nothing or empty the indices stay at -1. The categorisation reads
            ' GEO.Damage, so the methodology's output only counts here when BLD and GEO.Damage are
            ' the same object, as they are when PerformDamageAssesment calls this.
            GEO.Damage.DamageIndex_BoscardinCording = -1
            GEO.Damage.DamageIndex_Cr = -1
            GEO.Damage.DamageIndex_Hogging = -1
            GEO.Damage.DamageIndexMax = -1

            ' The Nothing test comes first because FD.Count would fail on a null list.
            If Not FD Is Nothing Then
                If FD.Count > 0 Then
                    Call SetDamageCategories(GEO.Damage, gs, FD, IWdeflectionratio)

                End If
            End If

        End Sub


        ''' <summary>
        ''' Uses Boone 2001 methodology to set the damage assessment based on settlement profile
        ''' </summary>
        Public Sub Boone2001_Methodology(ByRef L As Double, ByRef x() As Double, ByRef s() As Double,
                   ByRef E As Double, ByRef DB As Double, ByRef Dc As Double, ByRef t As Double, ByRef IWdeflectionratio As Integer, ByRef eCrit As Double,
                   ByRef BLD As DamageResult, ByRef GEO As StageResult, ByRef gs As ProjectInfoHelper.ProjectInfo2, ByRef data() As NodeTools.Node)

            ' DBmax is the peak of the Height array. It is stored later as HorizontalStrain and
            ' drives the cording and hogging checks.
            Dim DBmax As Double
            Dim CornerLOC As Integer

            DBmax = GeometryHelpers.Array_FindMax(GEO.Height)
            ' CornerLOC is the last node index. The two wall ends are node 0 and node CornerLOC,
            ' and the code below picks which end is the start (LOC1) and which is the finish
            ' (LOC2).
            CornerLOC = GEO.Settlement.GetUpperBound(0)
            Dim LOC1 As Integer = 0
            Dim LOC2 As Integer = CornerLOC
            Dim dc1 As Double = GEO.Settlement(0)   'Top
            Dim dc2 As Double = GEO.Settlement(CornerLOC)   'BOT
            Dim IsLeftCorner As Boolean = True
            Dim BC As Double
            ' When both end settlements are equal, the ends are ordered by offset: if the last
            ' node has the smaller offset, it becomes the start.
            If GEO.Settlement(0) = GEO.Settlement(CornerLOC) Then
                If GEO.NodeOffset(CornerLOC) < GEO.NodeOffset(0) Then
                    IsLeftCorner = False
                End If
            Else
                ' The offset tolerance comes from a resource value, and a different one is used
                ' when the unit system code is above 1.
                Dim VTL_ToleranceMM As Double = BinaryResources.GetDouble(15)
                If gs.UnitSystem > 1 Then
                    VTL_ToleranceMM = BinaryResources.GetDouble(83)
                End If
                ' When the end offsets fall within tolerance of each other, offset cannot order
                ' them, so the end with the larger settlement becomes the start. Otherwise the end
                ' with the smaller offset becomes the start.
                If GeometryHelpers.VAL_IsWithinTolerance(GEO.NodeOffset(CornerLOC), GEO.NodeOffset(0), VTL_ToleranceMM) Then
                    If GEO.Settlement(0) < GEO.Settlement(CornerLOC) Then
                        IsLeftCorner = False
                    End If
                ElseIf GEO.NodeOffset(CornerLOC) < GEO.NodeOffset(0) Then
                    IsLeftCorner = False

                End If
            End If

            ' The end settlements and indices are swapped so that dc1 and LOC1 always refer to the
            ' chosen start. gammaMAT and the ReturnShort case depend on this order for their sign.
            If Not IsLeftCorner Then
                dc1 = GEO.Settlement(CornerLOC)
                dc2 = GEO.Settlement(0)
                LOC2 = 0
                LOC1 = CornerLOC
            End If
            ' BC is the chord slope between the end settlements over E, the wall length passed in.
            ' BL = E / |cos(atan(BC))| is the same as E·sqrt(1 + BC²), the length along the tilted
            ' chord. For example, a 0.03 settlement difference over E = 10 gives BC = 0.003 and BL
            ' ≈ 10.000045.
            BC = (dc2 - dc1) / E
            Dim BL As Double = E / System.Math.Abs(System.Math.Cos(System.Math.Atan(BC)))

            ' ULSmax is the largest curvature value in the stage. Beta = ULSmax / BL is later used
            ' as the deflection ratio for the cording and hogging categories.
            Dim ULSmax As Double = GeometryHelpers.Array_FindMax(GEO.Curvature)
            Dim Dbeta As Double = ULSmax * BinaryResources.GetDouble(15) / BL
            BLD.Beta = ULSmax / BL

            ' Beta_I and DBetaI are reduced by the same factor, 1 + k·t²/BL², where k is a
            ' resource value. A thicker t relative to BL lowers both. For example, with t = BL the
            ' divisor is 1 + k.
            Dim Beta_I As Double = ULSmax / (1.0 + BinaryResources.GetDouble(3193) * Math.Pow(t, 2) / Math.Pow(BL, 2))
            Dim DBetaI As Double = Dbeta / (1.0 + BinaryResources.GetDouble(3193) * Math.Pow(t, 2) / Math.Pow(BL, 2))
            ' OutOfY is the curvature left after removing both reduced parts, and gammaMax is its
            ' angle.
            Dim OutOfY As Double = ULSmax - Beta_I - DBetaI
            Dim gammaMax As Double = Math.Atan(OutOfY)
            Dim Rh0 As Double
            Dim RhRatio As Double
            ' Rh0 and RhRatio are only computed when OutOfY is nonzero. Otherwise they keep their
            ' default 0, and HoggingTOTAL reduces to gammaMAT alone.
            If OutOfY <> 0 Then
                Rh0 = BL / (2 * Math.Sin(Math.Atan(DBetaI)))
                RhRatio = t / (2 * Rh0)
            End If

            'MATERIAL SHEAR STRAIN
            Dim gammaMAT As Double = (GEO.Rotation(LOC1) - GEO.Rotation(LOC2)) / BL

            'Hogging or Sagging
            Dim HoggingTOTAL As Double = RhRatio + gammaMAT
            'Deflection angle
            Dim gammaDEFangle As Double = Math.Atan(gammaMax / gammaMAT) / 2
            Dim gammaAve As Double
            Dim LamdaS As Double

            ' ReturnNone and ReturnLong both halve gammaMax, but ReturnLong lets LamdaS reach the
            ' full BL instead of half. ReturnShort builds gammaAve from the end settlement
            ' difference over E and subtracts the start node's strain. Any other value leaves
            ' gammaAve and LamdaS at 0, so DeltaS_Def becomes 0.
            Select Case IWdeflectionratio
                Case ReturnNone
                    gammaAve = gammaMax / 2
                    ' Math.Min is taken before Math.Abs. A negative candidate, such as t / sin of
                    ' a negative angle, therefore wins the minimum and is then made positive.
                    LamdaS = Math.Min(0.5 * BL / Math.Cos(gammaDEFangle), t / Math.Sin(gammaDEFangle))
                    LamdaS = Math.Abs(LamdaS)
                Case ReturnShort
                    gammaAve = BinaryResources.GetDouble(83) * (GEO.Settlement(LOC1) - GEO.Settlement(LOC2)) / E
                    gammaAve = gammaAve + -GEO.Strain(LOC1)
                    LamdaS = Math.Min(0.5 * BL / Math.Cos(gammaDEFangle), t / Math.Sin(gammaDEFangle))
                    LamdaS = Math.Abs(LamdaS)
                Case ReturnLong
                    gammaAve = gammaMax / 2
                    LamdaS = Math.Min(BL / Math.Cos(gammaDEFangle), t / Math.Sin(gammaDEFangle))
                    LamdaS = Math.Abs(LamdaS)
            End Select


            ' gammaTOT is the larger root of x² − h·x − g²/4 = 0, with h = HoggingTOTAL and g =
            ' gammaAve. For example, h = 0.001 and g = 0.002 give 0.0005 + sqrt(0.00000025 +
            ' 0.000001) ≈ 0.001618.
            Dim gammaTOT As Double = 0.5 * HoggingTOTAL + Math.Sqrt(Math.Pow(0.5 * HoggingTOTAL, 2) + Math.Pow(0.5 * gammaAve, 2))
            ' Only the strain above eCrit counts, and it is clamped at 0 and then multiplied by a
            ' length. For example, HoggingTOTAL = 0.002, eCrit = 0.001 and BL = 10 give
            ' DeltaSTOTAL = 0.01. DeltaS_Def uses gammaTOT and LamdaS in the same way.
            Dim DeltaSTOTAL As Double = Math.Max(HoggingTOTAL - eCrit, 0.0) * BL
            Dim DeltaS_Def As Double = Math.Max(gammaTOT - eCrit, 0.0) * LamdaS
            ' Math.Max returns NaN when either argument is NaN, so the clamp above does not remove
            ' NaN. These explicit tests set such results to 0.
            If Double.IsNaN(DeltaS_Def) Then DeltaS_Def = 0.0
            If Double.IsNaN(DeltaSTOTAL) Then DeltaSTOTAL = 0.0
            BLD.PlanStrain = gammaTOT
            BLD.TotalStrain = HoggingTOTAL
            ' HorizontalStrain receives the peak Height value, not a strain computed here. The
            ' category functions read it as the horizontal strain.
            BLD.HorizontalStrain = DBmax
            BLD.gammaAve = gammaAve
            BLD.gammaMax = gammaMax
            BLD.MidStrain = RhRatio
            ' Cp and Ct are scaled by gs.Scale. CrPmax and CrTmax are then derived from them with
            ' the same resource divisor, and the larger of those two feeds the crack-width
            ' category.
            BLD.Cp = DeltaS_Def * gs.Scale
            BLD.Ct = DeltaSTOTAL * gs.Scale

            BLD.CrPmax = BLD.Cp * 2 / BinaryResources.GetDouble(43)

            BLD.CrTmax = BLD.Ct * 2 / BinaryResources.GetDouble(43)

        End Sub

        ''' <summary>
        ''' Updates the damage categories in BLD
        ''' </summary>
        ''' <param name="BLD"></param>
        ''' <param name="FD"></param>
        Public Sub SetDamageCategories(ByRef BLD As DamageResult, ByRef gs As ProjectInfoHelper.ProjectInfo2,
                                       ByRef FD As List(Of Integer), Optional ByVal IWdeflectionratio As Integer = 0)
            ' The indices are reset on every call, so categories from an earlier run never
            ' survive. DamageIndexMax starts at -1 and is raised by each check that runs.
            BLD.DamageIndex_BoscardinCording = -1
            BLD.DamageIndex_Cr = -1
            BLD.DamageIndex_Hogging = -1
            BLD.DamageIndexMax = -1
            If FD.Count > 0 Then
                ' Each FD entry triggers one check, and codes outside 0 to 2 are ignored. A
                ' repeated code recomputes the same index, so duplicates do not change the result.
                For k = 0 To FD.Count - 1
                    Select Case FD(k)
                        Case StatusNone
                            ' Crack width is judged on the larger of the two crack measures.
                            BLD.DamageIndex_Cr = CrackWidthDamageCategory(System.Math.Max(BLD.CrPmax, BLD.CrTmax), gs)
                            BLD.DamageIndexMax = System.Math.Max(BLD.DamageIndexMax, BLD.DamageIndex_Cr)
                        Case StatusPartial
                            ' The cording and hogging checks only run when IWdeflectionratio is 0.
                            ' PerformDamageAssesment passes WallType here, so for any other wall
                            ' type only the crack-width index can be set.
                            If IWdeflectionratio = 0 Then
                                ' Cording takes the horizontal strain and the smaller magnitude of
                                ' Beta and gammaMax as its deflection ratio.
                                BLD.DamageIndex_BoscardinCording = DamageCategoryBoscardingCording(BLD.HorizontalStrain, System.Math.Min(System.Math.Abs(BLD.Beta), System.Math.Abs(BLD.gammaMax)))
                                BLD.DamageIndexMax = System.Math.Max(BLD.DamageIndexMax, BLD.DamageIndex_BoscardinCording)
                            End If
                        Case StatusFull
                            If IWdeflectionratio = 0 Then
                                ' Math.Max(Math.Abs(-Beta), 0) is simply |Beta|, so hogging uses
                                ' the magnitude of the deflection ratio whatever its sign.
                                BLD.DamageIndex_Hogging = DamageCategoryHoggingBurland1997(BLD.HorizontalStrain, System.Math.Max(System.Math.Abs(-BLD.Beta), 0.0))
                                BLD.DamageIndexMax = System.Math.Max(BLD.DamageIndexMax, BLD.DamageIndex_Hogging)
                            End If
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Crack width damage category
        ''' </summary>
        ''' <param name="eT">Crack width</param>
        ''' <remarks></remarks>
        Public Function CrackWidthDamageCategory(ByRef eT As Double, ByRef gs As ProjectInfoHelper.ProjectInfo2) As Integer

            ' There are five ascending thresholds, giving six categories. A width at or below
            ' threshold i is category i, and anything above the last threshold is category 5.
            Dim categories As Integer = 5
            Dim values(categories - 1) As Double
            values(0) = BinaryResources.GetDouble(241)
            values(1) = BinaryResources.GetDouble(16)
            values(2) = 0.5
            values(3) = BinaryResources.GetDouble(83)
            values(4) = BinaryResources.GetDouble(101)

            ' Unit system code 2 maps to MaterialTable index 1, which is the numerator of CV.
            ' Skipping that case is therefore the same as applying CV = 1. Every other unit system
            ' scales all five thresholds by the ratio of the two Dx entries.
            If gs.UnitSystem <> 2 Then
                Dim CV As Double = UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(gs.UnitSystem - 1).Dx
                GeometryHelpers.Array_Multiply(values, CV)
            End If


            ' A value above the largest threshold returns 5 without scanning.
            If eT > values(categories - 1) Then
                Return categories
            End If

            ' The first threshold that eT does not exceed gives the category. For example, eT
            ' equal to values(1) returns 1. A NaN eT fails every comparison and falls through to
            ' category 5.
            For i = 0 To values.GetUpperBound(0)
                If eT <= values(i) Then
                    Return i
                End If
            Next
            Return categories
        End Function


        ''' <summary>
        ''' The boundary of damage category LimNo (0 to 3: limiting tensile strains of 0.05, 0.075,
        ''' 0.15 and 0.3 %) in the plane of horizontal strain (damagevalue) and deflection ratio
        ''' (crackvalue) for a hogging masonry wall of L/H = 1 with E/G = 2.6 and the neutral axis at
        ''' its lower edge: the smaller of the deflection ratios at which the bending strain or the
        ''' diagonal strain, each added to the horizontal strain (Poisson's ratio 0.3), reaches the
        ''' limit. Strains as fractions when AsFraction, else in percent; horizontal strain rises
        ''' from 0 to the limit.
        ''' </summary>
        Public Sub Set_BurlandHogging(ByVal LimNo As Integer, ByRef damagevalue() As Double, ByRef crackvalue() As Double, ByVal AsFraction As Boolean)
            Dim limits() As Double = {0.0005, 0.00075, 0.0015, 0.003}
            ' LimNo is clamped to 0 to 3. A negative value uses the first limit and anything above
            ' 3 uses the last.
            Dim eLim As Double = limits(Math.Max(0, Math.Min(LimNo, limits.GetUpperBound(0))))
            Const LoverH As Double = 1.0, EoverG As Double = 2.6, nu As Double = 0.3
            ' Deep beam with the neutral axis at the lower edge (t = H, I = H^3 / 3).
            Dim bendingFactor As Double = LoverH / 12 + EoverG / (2 * LoverH)
            Dim shearFactor As Double = 1 + LoverH ^ 2 / (6 * EoverG)
            Const n As Integer = 20
            ' n = 20 gives 21 points, from eh = 0 to eh = eLim in steps of eLim/20. Both arrays
            ' are reallocated, so earlier contents are discarded.
            ReDim damagevalue(n)
            ReDim crackvalue(n)
            Dim scale As Double = If(AsFraction, 1.0, 100.0)
            For i As Integer = 0 To n
                Dim eh As Double = eLim * i / n
                ' At eh = 0 the bending bound is 1.3833·eLim and the diagonal bound is
                ' 1.0641·eLim, so the curve starts at the diagonal value. For eLim = 0.003 that is
                ' about 0.00319 as a fraction.
                Dim bending As Double = bendingFactor * Math.Max(eLim - eh, 0)
                ' With nu = 0.3, a = eLim − 0.35·eh and the subtracted term is (0.65·eh)². At eh =
                ' eLim both equal 0.65·eLim, so ed and the bending bound both reach 0 and the
                ' curve ends at zero deflection ratio.
                Dim a As Double = eLim - eh * (1 - nu) / 2
                Dim ed As Double = Math.Sqrt(Math.Max(a * a - (eh * (1 + nu) / 2) ^ 2, 0))
                Dim diagonal As Double = shearFactor * ed
                damagevalue(i) = eh * scale
                crackvalue(i) = Math.Min(bending, diagonal) * scale
            Next
        End Sub

        ''' <summary>
        ''' Hogging damage caused by cracking in plaster, rendered masonry and block walling due to settlement at the scale of angular distortions.
        ''' A categorisation of building response to settlement in the form of cracking is proposed which is used to develop relationships between
        ''' building response to anticipated settlement profiles on masonry buildings [Burland 1997]
        ''' </summary>
        ''' <param name="DBmax">Differential Settlement [m or mm]</param>
        ''' <param name="DB">Deflection Ratio []</param>
        Public Function DamageCategoryHoggingBurland1997(ByRef DBmax As Double, ByRef DB As Double) As Integer

            ' The category starts at 4 and is lowered as each stricter curve fails to be exceeded.
            Dim palette As Integer = 4
            Dim damagevalue(), crackvalue() As Double
            Dim DBlimit As Double
            ' A horizontal strain beyond the resource limit returns 4 without consulting the
            ' curves.
            If Math.Abs(DBmax) > BinaryResources.GetDouble(1841) Then
                Return palette
            End If

            ' The curves are built as fractions, so DBmax and DB must be fractions too.
            ' Find_VALatX receives the curve with DBmax as the horizontal-strain position and
            ' returns DBlimit, the curve's deflection-ratio bound at that strain.
            Set_BurlandHogging(3, damagevalue, crackvalue, True)
            GeometryHelpers.Find_VALatX(damagevalue, crackvalue, DBmax, DBlimit, 0)
            ' A deflection ratio above the limit-3 curve is category 4. Each later block uses a
            ' lower limit curve and a lower category, and the first curve that DB exceeds fixes
            ' the result.
            If DB > DBlimit Then
                Return palette
            End If

            Set_BurlandHogging(2, damagevalue, crackvalue, True)
            palette = 3
            GeometryHelpers.Find_VALatX(damagevalue, crackvalue, DBmax, DBlimit, 0)
            If DB > DBlimit Then
                Return palette
            End If

            Set_BurlandHogging(1, damagevalue, crackvalue, True)
            palette = 2
            GeometryHelpers.Find_VALatX(damagevalue, crackvalue, DBmax, DBlimit, 0)
            If DB > DBlimit Then
                Return palette
            End If

            Set_BurlandHogging(2, damagevalue, crackvalue, True)
            palette = 1
            GeometryHelpers.Find_VALatX(damagevalue, crackvalue, DBmax, DBlimit, 0)
            If DB > DBlimit Then
                Return palette
            End If

            ' A deflection ratio on or below every tested curve is category 0.
            Return 0

        End Function


        ''' <summary>
        ''' Cording = fractures and tearing caused by high variations in the horizontal strains in the wall base, where it is affixed to a building's foundation
        ''' </summary>
        ''' <param name="DBmax">Differential Settlement [m or mm]</param>
        ''' <param name="DB">Deflection Ratio []</param>
        ''' <remarks></remarks>
        Public Function DamageCategoryBoscardingCording(ByRef DBmax As Double, ByRef DB As Double) As Integer

            ' The function's result starts at 4, and each block below returns as soon as a test
            ' succeeds.
            DamageCategoryBoscardingCording = 4
            Dim DBlim As Double

            ' The deflection ratio DB is passed as the callee's first argument, so the curve is
            ' evaluated at DB and returns the horizontal-strain bound there. The curve's extent is
            ' written back into DBlim.
            Dim valuemax As Double = Set_BoscardingCordingVAL(DB, DBlim, 4)
            If DB > DB Then Return 4
            ' A horizontal strain above the bound gives category 4. When DB lies beyond the
            ' curve's extent the bound is 0, so any positive horizontal strain lands here.
            If DBmax > valuemax Then Return 4

            ' The same test is repeated on successively smaller curves for categories 3 and 2.
            valuemax = Set_BoscardingCordingVAL(DB, DBlim, 3)
            If DB > DB Then Return 3
            If DBmax > valuemax Then Return 3

            valuemax = Set_BoscardingCordingVAL(DB, DBlim, 2)
            If DB > DB Then Return 2
            If DBmax > valuemax Then Return 2

            valuemax = Set_BoscardingCordingVAL(DB, DBlim, 0)
            If DB > DB Then Return 0

            ' A horizontal strain within all three curves gives category 0, so this check yields
            ' 4, 3, 2 or 0.
            DamageCategoryBoscardingCording = 0

        End Function

        ''' <summary>
        ''' The value is a quarter ellipse: Limit2 at x = 0, falling to 0 at x = Limit1, and 0
        ''' beyond. For example, x = Limit1/2 gives Limit2·sqrt(0.75) ≈ 0.866·Limit2. Limit1 is
        ''' always written back through DB so callers learn the curve's extent.
        ''' </summary>
        Public Function Set_BoscardingCordingVAL(ByRef DBmax As Double, ByRef DB As Double, ByRef LimNo As Integer) As Double

            Dim Limit1 As Double
            Dim Limit2 As Double

            Set_BoscardingCordingVAL = 0.0#
            ' Only LimNo values 4, 3, 2 and 0 select a resource pair. Any other value leaves both
            ' limits at 0.
            Select Case LimNo
                Case 4
                    Limit1 = BinaryResources.GetDouble(3194)
                    Limit2 = BinaryResources.GetDouble(1841)
                Case 3
                    Limit1 = BinaryResources.GetDouble(3195)
                    Limit2 = BinaryResources.GetDouble(240)
                Case 2
                    Limit1 = BinaryResources.GetDouble(3196)
                    Limit2 = BinaryResources.GetDouble(3197)
                Case 0
                    Limit1 = BinaryResources.GetDouble(3198)
                    Limit2 = BinaryResources.GetDouble(454)
            End Select

            ' Math.Abs mirrors negative inputs, and Math.Max keeps the root argument from going
            ' negative. An x below −Limit1 therefore gives 0 rather than NaN.
            If DBmax <= Limit1 Then
                Set_BoscardingCordingVAL = Limit2 * Math.Sqrt(Math.Max(1 - Math.Pow(Math.Abs(DBmax) / Limit1, 2), 0.0))
            End If
            DB = Limit1
        End Function


        ''' <summary>
        ''' This fills n + 1 plot points along one cording curve. For example, n = 4 gives x = 0,
        ''' 0.25, 0.5, 0.75 and 1 times Limit1.
        ''' </summary>
        Public Sub Set_BoscardinCordingCategoryLine(ByRef LimNo As Integer, ByRef LaserDistMM() As Double, ByRef LaserValMM() As Double, ByRef n As Integer)

            Dim DB, DBmax As Double

            DBmax = 0.0#
            ' Evaluating at x = 0 gives the curve's peak Limit2 and stores the curve's extent
            ' Limit1 in DB. The interior points need that extent.
            DBmax = Set_BoscardingCordingVAL(DBmax, DB, LimNo)

            ReDim LaserDistMM(n)
            ReDim LaserValMM(n)
            ' The first point is (0, Limit2), since ReDim leaves LaserDistMM(0) at 0. The last
            ' value stays at 0 from ReDim, which matches the ellipse at x = Limit1. With n = 0 the
            ' single point becomes (Limit1, Limit2).
            LaserValMM(0) = DBmax

            For i = 1 To n - 1
                LaserDistMM(i) = i * DB / n
                LaserValMM(i) = Set_BoscardingCordingVAL(LaserDistMM(i), DB, LimNo)
            Next
            LaserDistMM(n) = DB
        End Sub

        ''' <summary>
        ''' An index of -1, the "not assessed" marker, returns the default text. Indices 0 to 5
        ''' return the matching name from DamageCategoryNames.
        ''' </summary>
        Public Function ReturnDamageCatDescribe(ByRef tIndex As Integer) As String
            ReturnDamageCatDescribe = TextDecoder.Decode("", 58851)
            If tIndex >= 0 Then
                ReturnDamageCatDescribe = DamageCategoryNames(tIndex)
            End If
        End Function


    End Class

    ''' <summary>
    ''' BLDG settlement damage assesment items
    ''' </summary>
    Public Class DamageResult

#Region " BLDG SETTLEMENT DAMAGE DATA "
        ''' <summary>
        ''' HorizontalStrain holds the peak Height value set by the methodology. Beta is peak
        ''' curvature over chord length. Cp and Ct are the scaled excess-strain lengths, and CrPmax
        ''' and CrTmax are derived from them for the crack-width category.
        ''' </summary>
        Public HorizontalStrain As Double
        Public TotalStrain As Double
        Public PlanStrain As Double
        Public MidStrain As Double
        Public Beta As Double
        Public ROToutOfPlane As Double
        Public Cp As Double
        Public Ct As Double
        Public gammaMax As Double
        Public gammaAve As Double
        Public CrPmax As Double
        Public CrTmax As Double

        ''' <summary>
        ''' Damage category as per MASONRY building settlement
        ''' </summary>
        Public DamageIndex_Cr As Integer
        ''' <summary>
        ''' The index fields hold -1 when a check did not run, and 0 to 5 otherwise. DamageIndexMax
        ''' is the largest index that any check produced.
        ''' </summary>
        Public DamageIndex_Hogging As Integer
        Public DamageIndex_BoscardinCording As Integer
        Public DamageIndexMax As Integer

        Public UnitAreaCostAverage As Double
        Public UnitAreaCost95percent As Double
        Public TotalCostAverageMax As Double
        Public TotalCost95percentMax As Double

        ''' <summary>
        ''' Maximum settlement 
        ''' </summary>
        ''' <remarks></remarks>
        Public DZmax As Double

#End Region

        ''' <summary>
        ''' The wrapper element is written even when lst is Nothing. Each item's ID attribute is its
        ''' zero-based position in the list.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef lst As List(Of DamageResult), Optional ByRef GENNAME As String = "Building_SettlementDamageList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 63544), TextDecoder.Decode("", 58617))

            Dim i As Integer = -1
            If lst IsNot Nothing Then
                For Each ds In lst
                    i += 1
                    ds.WriteToXML(w, i, TextDecoder.Decode("", 63172))

                Next

            End If
            w.WriteEndElement()

        End Sub

        Public Shared Sub ReadXMLlist(ByRef w As Xml.XmlNodeList, ByRef lst As List(Of DamageResult))
            ' lst is always replaced by a new list. Only child nodes whose local name matches
            ' become entries, each read from its own children, and other nodes are skipped.
            lst = New List(Of DamageResult)
            For Each n As System.Xml.XmlNode In w
                Select Case n.LocalName
                    Case TextDecoder.Decode("", 63038)
                        Dim ds As New DamageResult
                        ds.ReadXML(n.ChildNodes)
                        lst.Add(ds)
                End Select
            Next

        End Sub


        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "Building_SettlementDamage")

            ' Values are written with CStr, which formats with the current culture. ReadXML parses
            ' with CDbl, so a file reads back correctly only under a compatible culture.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 61372), ID)

            w.WriteElementString(TextDecoder.Decode("", 61797), CStr(HorizontalStrain))
            w.WriteElementString(TextDecoder.Decode("", 59597), CStr(TotalStrain))
            w.WriteElementString(TextDecoder.Decode("", 63327), CStr(PlanStrain))
            w.WriteElementString(TextDecoder.Decode("", 61197), CStr(MidStrain))
            w.WriteElementString(TextDecoder.Decode("", 58141), CStr(Beta))
            w.WriteElementString(TextDecoder.Decode("", 61891), CStr(ROToutOfPlane))
            w.WriteElementString(TextDecoder.Decode("", 57633), CStr(Cp))
            w.WriteElementString(TextDecoder.Decode("", 60948), CStr(Ct))

            w.WriteElementString(TextDecoder.Decode("", 60457), CStr(gammaMax))
            w.WriteElementString(TextDecoder.Decode("", 59011), CStr(gammaAve))
            w.WriteElementString(TextDecoder.Decode("", 61230), CStr(CrPmax))
            w.WriteElementString(TextDecoder.Decode("", 63195), CStr(CrTmax))

            w.WriteElementString(TextDecoder.Decode("", 57938), CStr(DamageIndex_Cr))
            w.WriteElementString(TextDecoder.Decode("", 59308), CStr(DamageIndex_Hogging))
            w.WriteElementString(TextDecoder.Decode("", 62393), CStr(DamageIndex_BoscardinCording))
            w.WriteElementString(TextDecoder.Decode("", 63365), CStr(DamageIndexMax))
            w.WriteElementString(TextDecoder.Decode("", 59022), CStr(UnitAreaCostAverage))
            w.WriteElementString(TextDecoder.Decode("", 62582), CStr(UnitAreaCost95percent))
            w.WriteElementString(TextDecoder.Decode("", 60633), CStr(TotalCostAverageMax))
            w.WriteElementString(TextDecoder.Decode("", 57402), CStr(TotalCost95percentMax))
            w.WriteElementString(TextDecoder.Decode("", 61797), CStr(DZmax))

            w.WriteEndElement()

        End Sub

        Public Sub ReadXML(ByRef ex As Xml.XmlNodeList)

            ' Each child element sets the field that matches its name. Unknown names are ignored,
            ' missing ones leave the field unchanged, and non-numeric text makes CDbl or CInt
            ' throw.
            For Each n As System.Xml.XmlNode In ex
                Select Case n.LocalName
                    Case TextDecoder.Decode("", 58432)
                        HorizontalStrain = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 61702)
                        TotalStrain = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 59883)
                        PlanStrain = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 61686)
                        MidStrain = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 59506)
                        Beta = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 63045)
                        ROToutOfPlane = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 57860)
                        Cp = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 61916)
                        Ct = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 59404)
                        gammaMax = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 62115)
                        gammaAve = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 58923)
                        CrPmax = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 58987)
                        CrTmax = CDbl(n.InnerText)

                    Case TextDecoder.Decode("", 58745)
                        DamageIndex_Cr = CInt(n.InnerText)
                    Case TextDecoder.Decode("", 57811)
                        DamageIndex_Hogging = CInt(n.InnerText)
                    Case TextDecoder.Decode("", 62097)
                        DamageIndex_BoscardinCording = CInt(n.InnerText)
                    Case TextDecoder.Decode("", 61561)
                        DamageIndexMax = CInt(n.InnerText)

                    Case TextDecoder.Decode("", 62052)
                        UnitAreaCostAverage = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 60242)
                        UnitAreaCost95percent = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 59665)
                        TotalCostAverageMax = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 57851)
                        TotalCost95percentMax = CDbl(n.InnerText)
                    Case TextDecoder.Decode("", 61995)
                        DZmax = CDbl(n.InnerText)
                End Select
            Next

        End Sub


    End Class

    ''' <summary>
    ''' All arrays are parallel, one entry per node, and resetStageResults sizes them to the same
    ''' upper bound. Damage receives that stage's assessment.
    ''' </summary>
    Public Class StageResult
        Public NodeDistance As Double()
        Public NodeOffset As Double()
        Public NodeElevation As Double()
        Public Stress As Double()
        Public Strain As Double()
        Public Rotation As Double()
        Public Settlement As Double()
        Public Curvature As Double()
        Public Deflection As Double()
        Public Height As Double()
        Public Slope As Double()
        Public Tilt As Double()
        Public Gradient As Double()

        Public Damage As New DamageResult

        ''' <summary>
        ''' A missing settlement array counts as a maximum of 0.
        ''' </summary>
        Public Function ReturnMaxSettlement() As Double
            If Settlement Is Nothing Then
                ReturnMaxSettlement = 0.0#
            Else
                ReturnMaxSettlement = GeometryHelpers.Array_FindMax(Settlement)
            End If
        End Function
    End Class

    Public Class Building
        ''' <summary>
        ''' Nodes stays Nothing after the parameterless constructor until ResetPoints or
        ''' SetCoordinates sizes it. The stage arrays must later match its upper bound.
        ''' </summary>
        Public Nodes() As NodeTools.Node

        ''' <summary>
        ''' RES holds one StageResult per stage. ResetStages rebuilds it with WallType + 1 entries.
        ''' </summary>
        Public RES As List(Of StageResult)
        Public Index As Integer
        Public DamageLimit As Double
        Public WallLength As Double
        Public FoundationWidth As Double
        Public SoilUnitWeight As Double
        Public Describe As String

        Public WallType As Integer
        Public IsLocationType As Integer
        Public LoadBearingType As Integer

        ''' <summary>
        ''' eCrit is taken from a resource value and passed to Analyze as the strain below which no
        ''' excess length is counted.
        ''' </summary>
        Public eCrit As Double = BinaryResources.GetDouble(1841)

        Public MatCritIndex As Integer = -1
        Public DZmax As Double = 0.0#

        Public Sub New()
            RES = New List(Of StageResult)
        End Sub


        Public Sub New(ByVal p As Integer)
            RES = New List(Of StageResult)
            Call ResetPoints(p)
        End Sub

        ''' <summary>
        ''' The running maximum starts at 0, so an empty RES or all-negative settlements return 0.
        ''' </summary>
        Public Function ReturnMaxSettlement() As Double
            ReturnMaxSettlement = 0.0#
            For Each r In RES
                ReturnMaxSettlement = System.Math.Max(ReturnMaxSettlement, r.ReturnMaxSettlement)
            Next
        End Function

        ''' <summary>
        ''' The order matters. SetCoordinates sizes Nodes using DB as the node spacing, then
        ''' ResetStages sizes every stage array to the same upper bound, and only then is
        ''' DamageLimit stored.
        ''' </summary>
        Public Sub SetAll(ByRef WallType As Integer, ByRef DB As Double, ByRef X1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z As Double, ByRef DXmin As Double)
            Call SetCoordinates(X1, y1, x2, y2, z, DB)
            Dim p As Integer = Nodes.GetUpperBound(0)
            Call ResetStages(WallType, p)
            DamageLimit = DXmin
        End Sub

        Public Sub ResetPoints(ByRef p As Integer)
            ReDim Nodes(p)
        End Sub

        Public Sub ResetPoints(ByRef DXmin As Double, ByRef L As Double)
            ' The node count is the length over the spacing, but never below 1. CInt rounds half
            ' to even, so a length of 10 at 0.5 spacing gives p = 20 (21 nodes), while a ratio of
            ' 2.5 gives p = 2.
            Dim p As Integer = CInt(Math.Max(Math.Abs(L) / DXmin, 1.0))
            Call ResetPoints(p)
        End Sub

        Public Sub ResetStages(ByRef WallType As Integer, ByVal p As Integer)


            ' The stages are rebuilt from scratch with WallType + 1 entries, each holding zeroed
            ' arrays of size p. A WallType of -1 leaves RES empty.
            RES.Clear()
            DZmax = 0.0#
            For i = 0 To WallType
                Dim rs_s As New StageResult
                RES.Add(rs_s)
                Call resetStageResults(p, RES(i))

            Next i

        End Sub


        Private Sub resetStageResults(ByVal p As Integer, ByRef rs_s As StageResult)
            ReDim rs_s.NodeDistance(p)
            ReDim rs_s.NodeOffset(p)
            ReDim rs_s.NodeElevation(p)
            ReDim rs_s.Stress(p)
            ReDim rs_s.Strain(p)
            ReDim rs_s.Rotation(p)
            ReDim rs_s.Settlement(p)
            ReDim rs_s.Curvature(p)
            ReDim rs_s.Deflection(p)
            ReDim rs_s.Height(p)
            ReDim rs_s.Slope(p)
            ReDim rs_s.Tilt(p)
            ReDim rs_s.Gradient(p)
        End Sub

        ''' <summary>
        ''' The wall's start, end and base elevation are used with the default spacing of 0.5.
        ''' </summary>
        Public Sub SetCoordinates(ByRef NCR As BuildingModel.Wall2)
            Call SetCoordinates(NCR.StartX, NCR.StartY, NCR.EndX, NCR.EndY, NCR.BaseElevation)
        End Sub

        ''' <summary>
        ''' Sets the default COORDINATES of the analysis points
        ''' </summary>
        ''' <param name="xB1">START X coordinate</param>
        ''' <param name="yB1">START Y coordinate</param>
        ''' <param name="xB2">END X coordinate</param>
        ''' <param name="yB2">END Y coordinate</param>
        ''' <remarks></remarks>
        Public Sub SetCoordinates(ByRef xB1 As Double, ByRef yB1 As Double, ByRef xB2 As Double, ByRef yB2 As Double,
                                  ByRef zB As Double, Optional ByVal DXmin As Double = 0.5)
            ' Only the plan length is measured; Z is set to the same base elevation for every
            ' node.
            Dim BLDNGwidth As Double = Math.Sqrt((xB1 - xB2) ^ 2 + (yB1 - yB2) ^ 2)
            Call ResetPoints(DXmin, BLDNGwidth)
            Dim i As Integer
            Dim p = Nodes.GetUpperBound(0)
            For i = 0 To p
                ' Nodes are spaced evenly from the start point (i = 0) to the end point (i = p).
                ' ResetPoints guarantees p ≥ 1, so the division is defined.
                Nodes(i).X = xB1 + (xB2 - xB1) * i / p
                Nodes(i).Y = yB1 + (yB2 - yB1) * i / p
                Nodes(i).Z = zB
            Next

        End Sub

        Public Sub SetStageResultXvals(ByRef RES As StageResult, Optional ByVal delt As Double = 0.0#, Optional ByVal xo As Double = 0.0#, Optional ByVal yo As Double = 0.0#)
            Dim i As Integer
            Dim p = Nodes.GetUpperBound(0)

            ' When |cos(delt)| rounds to 1 at three decimals, no rotation is applied and the
            ' offset is the absolute X distance from xo. For example, delt = 0.02 gives cos ≈
            ' 0.9998, which rounds to 1.
            If Math.Round(Math.Abs(Math.Cos(delt)), 3) = 1.0# Then
                For i = 0 To p
                    RES.NodeDistance(i) = GeometryHelpers.Node_DistancePlan(Nodes(0), Nodes(i))
                    RES.NodeOffset(i) = Math.Abs(Nodes(i).X - xo)
                    RES.NodeElevation(i) = Nodes(i).Y
                Next
                Exit Sub

            End If
            ' Otherwise each node is rotated about (xo, yo) by −delt and the rotated X and Y are
            ' stored. These offsets keep their sign, unlike the unrotated branch.
            For i = 0 To p
                Dim xn As Double = Nodes(i).X
                Dim yn As Double = Nodes(i).Y
                GeometryHelpers.Rotate_Coordinates(xn, yn, xo, yo, -delt)
                RES.NodeDistance(i) = GeometryHelpers.Node_DistancePlan(Nodes(0), Nodes(i))
                RES.NodeOffset(i) = xn
                RES.NodeElevation(i) = yn
            Next

        End Sub

        ''' <summary>
        ''' Offsets become plan distances from the first node, and elevations are set to 0.
        ''' </summary>
        Public Sub SetXYfromWallFromNodes(ByRef RES As StageResult)
            Dim i As Integer
            Dim p = Nodes.GetUpperBound(0)
            For i = 0 To p
                RES.NodeOffset(i) = GeometryHelpers.Node_DistancePlan(Nodes(0), Nodes(i))
                RES.NodeElevation(i) = 0.0#
            Next
        End Sub


        Public Sub PerformDamageAssesment(ByRef WallType As Integer, ByRef RES As StageResult,
                                          ByRef gs As ProjectInfoHelper.ProjectInfo2, ByRef FD As List(Of Integer))
            Dim DA As New DamageAnalyzer

            ' The two end offsets are compared, and after any swap xmin holds the larger and xmax
            ' the smaller.
            Dim xmin As Double = RES.NodeOffset(0)
            Dim xmax As Double = RES.NodeOffset(RES.NodeOffset.GetUpperBound(0))
            If xmin < xmax Then
                Call GeometryHelpers.SwapValues(xmin, xmax)
            End If

            ' Argument mapping: L is the first node's Z, E is WallLength, t is SoilUnitWeight and
            ' IWdeflectionratio is WallType. BLD is RES.Damage, the same object Analyze
            ' categorises. Nodes and the stage arrays must already be sized and filled.
            DA.Analyze(Nodes(0).Z, RES.NodeOffset, RES.Settlement, WallLength, xmin, xmax, SoilUnitWeight, WallType, eCrit, RES.Damage, RES, gs, FD, Nodes)

        End Sub


        ''' <summary>
        ''' The fold starts from indices of -1 and doubles of 0. An empty RES therefore returns that
        ''' neutral record, and negative values never rise above 0. Cost fields and DZmax are not
        ''' carried over.
        ''' </summary>
        Public Function SetMaxBLDGsettlementDamage() As DamageResult
            SetMaxBLDGsettlementDamage = New DamageResult

            SetMaxBLDGsettlementDamage.DamageIndex_BoscardinCording = -1
            SetMaxBLDGsettlementDamage.DamageIndex_Cr = -1
            SetMaxBLDGsettlementDamage.DamageIndex_Hogging = -1
            SetMaxBLDGsettlementDamage.DamageIndexMax = -1

            For i = 0 To RES.Count - 1
                SetMaxBLDGsettlementDamage = SetMaxBLDGsettlementDamage(SetMaxBLDGsettlementDamage, RES(i).Damage)
            Next

        End Function

        ''' <summary>
        ''' A new record is returned each time and neither input is changed. Each numeric field
        ''' takes the larger of the two values. ROToutOfPlane keeps the value with the larger
        ''' magnitude, sign included, and a tie takes m's value.
        ''' </summary>
        Public Function SetMaxBLDGsettlementDamage(ByVal m0 As DamageResult, ByRef m As DamageResult) As DamageResult
            SetMaxBLDGsettlementDamage = New DamageResult

            SetMaxBLDGsettlementDamage.Beta = Math.Max(m0.Beta, m.Beta)
            SetMaxBLDGsettlementDamage.Cp = Math.Max(m0.Cp, m.Cp)
            SetMaxBLDGsettlementDamage.Ct = Math.Max(m0.Ct, m.Ct)
            SetMaxBLDGsettlementDamage.CrPmax = Math.Max(m0.CrPmax, m.CrPmax)
            SetMaxBLDGsettlementDamage.CrTmax = Math.Max(m0.CrTmax, m.CrTmax)
            SetMaxBLDGsettlementDamage.HorizontalStrain = Math.Max(m0.HorizontalStrain, m.HorizontalStrain)
            SetMaxBLDGsettlementDamage.MidStrain = Math.Max(m0.MidStrain, m.MidStrain)
            SetMaxBLDGsettlementDamage.PlanStrain = Math.Max(m0.PlanStrain, m.PlanStrain)
            SetMaxBLDGsettlementDamage.TotalStrain = Math.Max(m0.TotalStrain, m.TotalStrain)
            SetMaxBLDGsettlementDamage.gammaAve = Math.Max(m0.gammaAve, m.gammaAve)
            SetMaxBLDGsettlementDamage.gammaMax = Math.Max(m0.gammaMax, m.gammaMax)

            SetMaxBLDGsettlementDamage.DamageIndex_BoscardinCording = Math.Max(m0.DamageIndex_BoscardinCording, m.DamageIndex_BoscardinCording)
            SetMaxBLDGsettlementDamage.DamageIndex_Cr = Math.Max(m0.DamageIndex_Cr, m.DamageIndex_Cr)
            SetMaxBLDGsettlementDamage.DamageIndexMax = Math.Max(m0.DamageIndexMax, m.DamageIndexMax)
            SetMaxBLDGsettlementDamage.DamageIndex_Hogging = Math.Max(m0.DamageIndex_Hogging, m.DamageIndex_Hogging)

            If Math.Abs(m0.ROToutOfPlane) > Math.Abs(m.ROToutOfPlane) Then
                SetMaxBLDGsettlementDamage.ROToutOfPlane = m0.ROToutOfPlane
            Else
                SetMaxBLDGsettlementDamage.ROToutOfPlane = m.ROToutOfPlane
            End If
        End Function

        ''' <summary>
        ''' The table is indexed (field row, column), with 16 field rows and one column per stage.
        ''' When DoMaxLine is True there is an extra leading column of captions.
        ''' </summary>
        Public Function GenerateDamageMaxSummaryTableAllStages(ByRef gs As ProjectInfoHelper.ProjectInfo2, Optional ByVal DoMaxLine As Boolean = True) As String(,)
            Dim Z As Integer = -1
            Dim m As Integer = RES.Count - 1
            Dim DA As New DamageAnalyzer

            If DoMaxLine Then m += 1

            ReDim GenerateDamageMaxSummaryTableAllStages(15, m)
            Dim tbl = GenerateDamageMaxSummaryTableAllStages ' the table is filled through tbl: GenerateDamageMaxSummaryTableAllStages(i, j) would call the function

            If DoMaxLine Then
                Z += 1
                tbl(0, Z) = TextDecoder.Decode("", 60874)
                tbl(1, Z) = GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 61643)
                tbl(2, Z) = GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 62166)
                tbl(3, Z) = GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 61238)
                tbl(4, Z) = GeometryHelpers.CaptionText
                tbl(5, Z) = GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 63112)
                tbl(6, Z) = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 58383)
                tbl(7, Z) = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 58605)
                tbl(8, Z) = TextDecoder.Decode("", 61027) & gs.Finish & TextDecoder.Decode("", 61702)
                tbl(9, Z) = TextDecoder.Decode("", 62343) & gs.Finish & TextDecoder.Decode("", 61702)
                tbl(10, Z) = TextDecoder.Decode("", 61175) & gs.Finish & TextDecoder.Decode("", 61702)
                tbl(11, Z) = TextDecoder.Decode("", 62411) & gs.Finish & TextDecoder.Decode("", 61702)
                tbl(12, Z) = TextDecoder.Decode("", 59739)
                tbl(13, Z) = TextDecoder.Decode("", 60166)
                tbl(14, Z) = TextDecoder.Decode("", 60087)
                tbl(15, Z) = TextDecoder.Decode("", 62029)
            End If


            ' Z continues from the caption column, so stage i lands in column i, or in column i +
            ' 1 when captions are present.
            For i = 0 To RES.Count - 1

                Z += 1
                tbl(0, Z) = TextDecoder.Decode("", 60585) & i
                ' Strain values are rounded to 6 decimals. Crack and length values use
                ' gs.Alignment + 1 decimals. Both are converted to text when stored in the String
                ' table.
                tbl(1, Z) = Math.Round(RES(i).Damage.HorizontalStrain, 6)
                tbl(2, Z) = Math.Round(RES(i).Damage.TotalStrain, 6)
                tbl(3, Z) = Math.Round(RES(i).Damage.PlanStrain, 6)
                tbl(4, Z) = Math.Round(RES(i).Damage.Beta, 6)
                tbl(5, Z) = Math.Round(RES(i).Damage.ROToutOfPlane, 6)
                tbl(6, Z) = Math.Round(RES(i).Damage.gammaMax, 6)
                tbl(7, Z) = Math.Round(RES(i).Damage.gammaAve, 6)
                tbl(8, Z) = Math.Round(RES(i).Damage.Cp, gs.Alignment + 1)
                tbl(9, Z) = Math.Round(RES(i).Damage.Ct, gs.Alignment + 1)
                tbl(10, Z) = Math.Round(RES(i).Damage.CrPmax, gs.Alignment + 1)
                tbl(11, Z) = Math.Round(RES(i).Damage.CrTmax, gs.Alignment + 1)
                ' Categories are shown as names, and a -1 index shows the default text.
                tbl(12, Z) = DA.ReturnDamageCatDescribe(RES(i).Damage.DamageIndexMax)
                tbl(13, Z) = DA.ReturnDamageCatDescribe(RES(i).Damage.DamageIndex_Cr)
                tbl(14, Z) = DA.ReturnDamageCatDescribe(RES(i).Damage.DamageIndex_BoscardinCording)
                tbl(15, Z) = DA.ReturnDamageCatDescribe(RES(i).Damage.DamageIndex_Hogging)

            Next i

        End Function

        ''' <summary>
        ''' An empty list sums to 0.
        ''' </summary>
        Private Function SumList(ByRef lst As List(Of Double)) As Double
            SumList = 0.0#
            If lst.Count > 0 Then
                For j = 0 To lst.Count - 1
                    SumList += lst(j)
                Next
            End If
        End Function
    End Class

End Module
