Partial Module WallDesign
#Region "Vertical Flexural Capacity"

#Region "Plain Unreinforced Pile Wall - Vcapacity_PlainPileWall"

    ''' <summary>
    ''' Works out the vertical moment capacity Ms of an unreinforced pile section and records each
    ''' step of the working in Instr for the report. It then writes Ms into both reserve-ratio
    ''' arrays of CapRH at column iStep for every entry not flagged as excluded.
    ''' </summary>
    Public Sub Vcapacity_PlainPileWall(ByRef iStep As Integer, ByRef WW As Wall, ByRef i As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByRef CapRH As WallAnalysis3.WallSection, ByRef ShowReport As Boolean)
        Dim d As Integer
        Dim Zone As Double = BinaryResources.GetDouble(95)
        ' Zone scales the spacing and, when reinforcement is off, the wall width. It stays at the
        ' resource constant until i reaches GetInt(3), and from then on the project scale e.Scale
        ' is used instead.
        If i >= BinaryResources.GetInt(3) Then Zone = e.Scale
        Dim Sbar As Double = WW.S * Zone
        Dim H As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Height
        ' Without reinforcement the pile size comes from the wall width rather than the first
        ' diaphragm entry, so H and a = H / GetDouble(11) follow the same Zone scaling as Sbar.
        If WW.UseReinforcement = False Then H = WW.Width * Zone
        Dim a As Double = H / BinaryResources.GetDouble(11)
        Dim As_reinforce As Double
        Dim Ec As Double = CountryLookup.Project3D.Concrete(WW.ConcMatIndex).g
        Dim Ms As Double
        Dim WaterDensity As Double = FlowBoundaryHelpers.WaterSetDensity(BinaryResources.GetInt(1), e)
        Dim PileConcreteCracking As Boolean = CBool(BinaryResources.GetInt(1))
        Dim Fcu As Double = BinaryResources.GetDouble(251)
        Dim Plia As Double = BinaryResources.GetDouble(9)
        ' Both parts of the test must hold, so a mode of zero never enters whatever GetInt(0)
        ' returns. Inside, Fcu is always replaced. The cracking flag and the Plia factor change
        ' only when the concrete value Ec is below the water density times GetDouble(138).
        If WW.PlainConcreteCodeMode <> 0 AndAlso WW.PlainConcreteCodeMode = BinaryResources.GetInt(0) Then
            Fcu = BinaryResources.GetDouble(111)
            If Ec < WaterDensity * BinaryResources.GetDouble(138) Then
                PileConcreteCracking = CBool(BinaryResources.GetInt(0))
                Plia = BinaryResources.GetDouble(234)
            End If
        End If

        ' Vli is the strength from ShearStrengthAci318 multiplied by Plia, so the Plia choice
        ' above scales every capacity computed below.
        Dim Vli As Double = SlabDesign.ShearStrengthAci318(BinaryResources.GetInt(1), WW.Fc, Fcu, i, e, BinaryResources.GetInt(0) <> 0, ShowReport) * Plia
        Dim Instr As New FormulaFormatting.FractionBuilder
        Dim unit As String = ""

        Instr.Add_SimpleText(TextDecoder.Decode("", 62198) & GeometryHelpers.ConfigTextTwo)

        ' The cracking flag only chooses which pair of texts goes into the report; no number
        ' computed in this method depends on it.
        If PileConcreteCracking Then
            Instr.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, unit, TextDecoder.Decode("", 63385), TextDecoder.Decode("", 57699))
        Else
            Instr.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, unit, TextDecoder.Decode("", 58475), TextDecoder.Decode("", 58506))
        End If

        Instr.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58816), TextDecoder.Decode("", 60953), Math.Round(Fcu, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59540) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62341) & Math.Round(Vli, e.Style + BinaryResources.GetInt(3)), e.Material & TextDecoder.Decode("", 62094) & e.Finish & TextDecoder.Decode("", 59941))
        ' As_reinforce starts as the area of the first diaphragm entry; only the overlap branch
        ' below can lower it.
        As_reinforce = WW.Diaphragm(BinaryResources.GetInt(1)).Area
        ' The inline If turns the test "H greater than GetDouble(17) * Sbar" into 1 or 0, and that
        ' value is compared with GetInt(1). A match, or a WallType equal to GetInt(1), selects the
        ' full-area formula; otherwise the capacity is bounded by the overlap geometry.
        If If(Not (H <= BinaryResources.GetDouble(17) * Sbar), 1, 0) = BinaryResources.GetInt(1) Or WW.WallType = BinaryResources.GetInt(1) Then
            ' Full-area case: Ms is the area times Vli, divided by GetDouble(11), with no angle
            ' involved.
            Ms = As_reinforce * Vli / BinaryResources.GetDouble(11)
            Instr.Add_TwoParameterMultiply(TextDecoder.Decode("", 63540), TextDecoder.Decode("", 60982), TextDecoder.Decode("", 58951), TextDecoder.Decode("", 63422), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58816), TextDecoder.Decode("", 60953), CStr(Math.Round(Ms, e.Style + BinaryResources.GetInt(3))), e.Material & TextDecoder.Decode("", 62094) & e.Finish & TextDecoder.Decode("", 58375))
        Else
            ' Mq is an angle taken from the ratio of GetDouble(17) * Sbar to H. Math.Acos returns
            ' NaN for a ratio outside -1 to 1, and that NaN would carry through Y, ls and every
            ' later value.
            Dim Mq As Double = Math.Acos(BinaryResources.GetDouble(17) * Sbar / H)
            Instr.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61657), TextDecoder.Decode("", 62743) & Math.Round(GeometryHelpers.DEG(Mq), BinaryResources.GetInt(0)), TextDecoder.Decode("", 58741))
            ' Y scales a by sin(Mq) and GetDouble(11); it is zero when the ratio above is exactly
            ' 1, because Mq is then zero.
            Dim Y As Double = a * Math.Sin(Mq) * BinaryResources.GetDouble(11)
            Instr.Add_TwoParameterMultiply(TextDecoder.Decode("", 62049), TextDecoder.Decode("", 62461), TextDecoder.Decode("", 59898), "", TextDecoder.Decode("", 62496) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60244), "", CStr(Math.Round(Y, e.Alignment)), e.Finish & TextDecoder.Decode("", 59705))
            ' This first estimate of Ms is built from the length Y, Zone and Vli. It is only a
            ' candidate, because the area-based Mn below may turn out smaller.
            Ms = Y * Zone * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
            Instr.Add_TwoParameterMultiply(TextDecoder.Decode("", 63540), TextDecoder.Decode("", 62926), TextDecoder.Decode("", 62740) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58816), TextDecoder.Decode("", 62461), TextDecoder.Decode("", 62049), TextDecoder.Decode("", 62461), CStr(Math.Round(Ms, e.Style)), TextDecoder.Decode("", 63228))
            Dim Mn As Double = BinaryResources.GetDouble(8)
            ' ls has the shape of a circular-segment area, a squared times (Mq minus sin Mq cos
            ' Mq), scaled by the resource factors; it is zero at Mq = 0 and grows with Mq.
            Dim ls As Double = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(17) * a * a * Mq - BinaryResources.GetDouble(17) * a * Math.Cos(Mq) * a * Math.Sin(Mq))
            Instr.Add_SimpleEqual(TextDecoder.Decode("", 63018), TextDecoder.Decode("", 58090), TextDecoder.Decode("", 59343) & Math.Round(ls, e.Precision) & e.Texture, TextDecoder.Decode("", 62368))

            ' es is a power of a times GetDouble(10); the segment term is subtracted from it next.
            Dim es As Double = BinaryResources.GetDouble(10) * Math.Pow(a, BinaryResources.GetDouble(11))
            Instr.Add_SimpleEqual(TextDecoder.Decode("", 63018), TextDecoder.Decode("", 58623), Math.Round(es, e.Precision) & e.Texture, TextDecoder.Decode("", 61434))
            ' bloom is the area left after taking ls, scaled by GetDouble(15), away from
            ' GetDouble(11) times es.
            Dim bloom As Double = BinaryResources.GetDouble(11) * es - ls * BinaryResources.GetDouble(15)
            Instr.Add_TwoParameterSubtract(TextDecoder.Decode("", 63018), TextDecoder.Decode("", 62682), TextDecoder.Decode("", 59833), TextDecoder.Decode("", 58623), TextDecoder.Decode("", 57484), TextDecoder.Decode("", 58090), CStr(Math.Round(bloom, e.Precision)), e.Texture & TextDecoder.Decode("", 61219) & Math.Round(WW.S, BinaryResources.GetInt(2)) & e.Panel)
            Instr.Add_SimpleEqual(TextDecoder.Decode("", 63018), TextDecoder.Decode("", 63422), Math.Round(As_reinforce, e.Precision) & e.Texture, TextDecoder.Decode("", 59822))
            ' The minimum keeps the working area from ever exceeding the diaphragm area. For
            ' example, an area of 0.30 with a bloom of 0.25 uses 0.25.
            As_reinforce = Math.Min(As_reinforce, bloom)
            Instr.Add_TwoParameterMinComma(TextDecoder.Decode("", 63018), TextDecoder.Decode("", 62033), TextDecoder.Decode("", 63018), TextDecoder.Decode("", 63422), TextDecoder.Decode("", 63018), TextDecoder.Decode("", 62682), Math.Round(As_reinforce, e.Precision) & e.Texture, TextDecoder.Decode("", 60966))
            ' Mn multiplies the limited area by Vli directly, without the division by
            ' GetDouble(11) used in the full-area branch.
            Mn = As_reinforce * Vli
            Instr.Add_TwoParameterMultiply(TextDecoder.Decode("", 63540), TextDecoder.Decode("", 57971), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58816), TextDecoder.Decode("", 60953), TextDecoder.Decode("", 63018), TextDecoder.Decode("", 62033), CStr(Math.Round(Mn, e.Style)), e.Material & TextDecoder.Decode("", 62930))
            ' Ms ends as the smaller of the length-based and area-based values, so both checks
            ' bound the capacity.
            Ms = Math.Min(Mn, Ms)
            Instr.Add_TwoParameterMinComma(TextDecoder.Decode("", 63540), TextDecoder.Decode("", 60999), TextDecoder.Decode("", 63540), TextDecoder.Decode("", 62926), TextDecoder.Decode("", 63540), TextDecoder.Decode("", 57971), CStr(Math.Round(Ms, e.Style)), e.Material & TextDecoder.Decode("", 61991))
        End If
        ' d is the upper bound of dimension GetInt(1) of ReserveRatioPositive. The loop uses that
        ' same bound to index ReserveRatioNegative, Excluded and MyXML, so those must be at least
        ' as large.
        d = CapRH.ReserveRatioPositive.GetUpperBound(BinaryResources.GetInt(1))
        For Q As Integer = BinaryResources.GetInt(1) To d Step BinaryResources.GetInt(0)
            If CapRH.Excluded(Q, iStep) = False Then
                ' The same capacity goes into both the positive and negative arrays and overwrites
                ' whatever was stored there before.
                CapRH.ReserveRatioPositive(Q, iStep) = Ms
                CapRH.ReserveRatioNegative(Q, iStep) = Ms
                ' Every included entry gets the same formulas appended to its own list, so running
                ' this twice for one step adds the working twice.
                CapRH.MyXML(Q, iStep).Formulas.AddRange(Instr.Formulas)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Computes a capacity Qv for plain or secant piles, scales it by e.Ratio and divides it by the
    ''' given Ms. Each included entry of CapLH is then lowered to that value where it is smaller, so
    ''' a stored ratio is never raised; no report text is produced here.
    ''' </summary>
    Public Sub Vcapacity_PlainPileWall(ByRef iStep As Integer, ByRef WW As Wall, ByRef i As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByVal ShowReport As Boolean, ByVal Ms As Double, ByRef CapLH As WallAnalysis3.WallSection, ByVal Reduced As Boolean)
        Dim d As Integer
        Dim Zone As Double = BinaryResources.GetDouble(95)
        If i >= BinaryResources.GetInt(3) Then Zone = e.Scale
        Dim Sbar As Double = WW.S * Zone
        Dim H As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Height
        If WW.UseReinforcement = False Then H = WW.Width * Zone
        Dim a As Double = H / BinaryResources.GetDouble(11)
        Dim Ec As Double = CountryLookup.Project3D.Concrete(WW.ConcMatIndex).g
        Dim Qv As Double
        Dim WaterDensity As Double = FlowBoundaryHelpers.WaterSetDensity(BinaryResources.GetInt(1), e)
        Dim Plia As Double = BinaryResources.GetDouble(9)
        ' Unlike the first overload, only Plia depends on the mode and the Ec test here. Fcu is
        ' passed to ShearStrengthAci318 as GetDouble(111) in every case, and Reduced takes the
        ' place of the report flag.
        If WW.PlainConcreteCodeMode <> 0 AndAlso WW.PlainConcreteCodeMode = BinaryResources.GetInt(0) Then
            If Ec < WaterDensity * BinaryResources.GetDouble(138) Then
                Plia = BinaryResources.GetDouble(234)
            End If
        End If

        Dim Vli As Double = SlabDesign.ShearStrengthAci318(BinaryResources.GetInt(1), WW.Fc, BinaryResources.GetDouble(111), i, e, BinaryResources.GetInt(0) <> 0, Reduced) * Plia
        Dim Instr As New FormulaFormatting.FractionBuilder
        ' Art is the scaled spacing minus H. It is negative when H exceeds the scaled spacing, and
        ' several branches below test its sign or its size.
        Dim Art As Double = WW.S * Zone - H
        Dim As_reinforce As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Area
        ' When WallType equals GetInt(3) and Secant_MultipleEmptyPiles is set, this branch is
        ' taken first. A wall that also has Secant_EmptyPile_Different set therefore never reaches
        ' the second branch.
        If WW.WallType = BinaryResources.GetInt(3) And WW.Secant_MultipleEmptyPiles Then
            Dim ne As Double = H
            ' ne is the empty-pile size scaled by e.Scale when that size differs from the main
            ' pile; otherwise it is H.
            If WW.Secant_EmptyPile_Different Then ne = WW.Secant_EmptyPile_Size * e.Scale
            ' When Art is less than ne times the number of empty piles, the capacity comes from an
            ' angle; otherwise the full area is used. lis divides Art by Secant_NemptyPiles, so
            ' that count must be non-zero on this path.
            If Art < ne * WW.Secant_NemptyPiles Then
                Dim lis As Double = (ne / BinaryResources.GetDouble(11)) - (BinaryResources.GetDouble(17) * Art / WW.Secant_NemptyPiles)
                ' Math.Abs keeps the cosine argument non-negative, so Mq lies between 0 and pi/2
                ' while the argument is at most 1; above 1 the result is NaN.
                Dim Mq As Double = Math.Acos(Math.Abs((BinaryResources.GetDouble(17) * ne - lis) / ne))
                Qv = ne * Math.Sin(Mq) * e.Scale * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
            Else
                Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
            End If
        ElseIf WW.WallType = BinaryResources.GetInt(3) And WW.Secant_EmptyPile_Different Then
            ' The gap is compared in unscaled units, with H divided back by Zone. The difference
            ' is rounded to GetInt(2) places so that tiny floating-point remainders do not flip
            ' the test.
            If Math.Round(WW.S - (H / Zone) - WW.Secant_EmptyPile_Size, BinaryResources.GetInt(2)) > BinaryResources.GetDouble(8) Then
                ' Above the threshold the area is rebuilt from the empty-pile size alone, as
                ' GetDouble(231) times a power of its scaled size, and the full-area formula
                ' follows.
                As_reinforce = BinaryResources.GetDouble(231) * Math.Pow(WW.Secant_EmptyPile_Size * Zone, BinaryResources.GetDouble(11))
                Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
            Else
                Dim sfx As Double = WW.Secant_EmptyPile_Size * e.Scale * BinaryResources.GetDouble(17)
                ' The cosine argument combines the squares of a, GetDouble(17) * Sbar and sfx over
                ' a * Sbar. Math.Acos yields NaN if this falls outside -1 to 1.
                Dim Mq As Double = Math.Acos(((Math.Pow(a, BinaryResources.GetDouble(11)) + Math.Pow(BinaryResources.GetDouble(17) * Sbar, BinaryResources.GetDouble(11)) - Math.Pow(sfx, BinaryResources.GetDouble(11))) / (a * Sbar)))
                Dim Qd As Double = a * Math.Sin(Mq) * BinaryResources.GetDouble(11)
                ' Art is recomputed with the empty-pile size in place of H before it enters Qv.
                Art = WW.S * Zone - WW.Secant_EmptyPile_Size * e.Scale
                Qv = Qd * Art * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
            End If
        ElseIf If(Not (H <= BinaryResources.GetDouble(17) * Sbar), 1, 0) = BinaryResources.GetInt(1) Or WW.WallType = BinaryResources.GetInt(1) Then
            ' Same test and same full-area formula as in the first overload.
            Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
        ElseIf H > BinaryResources.GetDouble(17) * Sbar And If(Not (Art >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Then
            '------define vertical moment capacity-------
            Dim Mq As Double = Math.Acos(BinaryResources.GetDouble(17) * Sbar / H)
            ' This branch also needs the inline-If test of Art against GetDouble(8). If no branch
            ' matches, Qv keeps its default of zero, and the Math.Min below then sets every
            ' included ratio to at most zero.
            Qv = a * Math.Sin(Mq) * BinaryResources.GetDouble(11) * Art * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
        End If
        '------define capacity---------------
        Qv = Qv * e.Ratio / Ms
        ' Ms must be non-zero, because Qv is divided by it; in Double arithmetic a zero Ms gives
        ' Infinity or NaN instead of an error. Each included entry keeps the smaller of its
        ' current value and Qv, in both directions.
        Dim m As Integer = CapLH.ReserveRatioPositive.GetUpperBound(BinaryResources.GetInt(1))
        For d = BinaryResources.GetInt(1) To m Step BinaryResources.GetInt(0)
            If CapLH.Excluded(d, iStep) = False Then
                CapLH.ReserveRatioPositive(d, iStep) = Math.Min(Qv, CapLH.ReserveRatioPositive(d, iStep))
                CapLH.ReserveRatioNegative(d, iStep) = Math.Min(Qv, CapLH.ReserveRatioNegative(d, iStep))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same capacity branches as the overload above, with two differences. The concrete
    ''' strength comes from the project material table at index iCurve, and Vli is not multiplied by
    ''' a Plia factor.
    ''' </summary>
    Public Sub Vcapacity_PlainPileWall_DifferentUnreinforcedPile(ByRef iStep As Integer, ByRef WW As Wall, ByRef i As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByVal ShowReport As Boolean, ByVal Ms As Double, ByRef iCurve As Integer, ByRef CapLH As WallAnalysis3.WallSection, ByRef Project As CountryLookup.ProjectModel)
        Dim k As Integer
        Dim Zone As Double = BinaryResources.GetDouble(95)
        ' iCurve is clamped to the range from GetInt(1) to the table's upper bound, so a value
        ' below the range uses entry GetInt(1) and one past the end uses the last entry.
        Dim odz As Integer = Math.Max(iCurve, BinaryResources.GetInt(1))
        odz = Math.Min(odz, Project.Concrete.GetUpperBound(BinaryResources.GetInt(1)))
        Dim ocr As Double = Project.Concrete(odz).Fc
        If i >= BinaryResources.GetInt(3) Then Zone = e.Scale
        Dim Sbar As Double = WW.S * Zone
        Dim H As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Height
        If WW.UseReinforcement = False Then H = WW.Width * Zone
        Dim a As Double = H / BinaryResources.GetDouble(11)
        '--------define maximum moment capacity for plain pile--------------
        Dim Ec As Double = CountryLookup.Project3D.Concrete(WW.ConcMatIndex).g
        Dim Qv As Double
        Dim WaterDensity As Double = FlowBoundaryHelpers.WaterSetDensity(BinaryResources.GetInt(1), e)
        Dim Fcu As Double = BinaryResources.GetDouble(251)

        If WW.PlainConcreteCodeMode <> 0 AndAlso WW.PlainConcreteCodeMode = BinaryResources.GetInt(0) Then
            Fcu = BinaryResources.GetDouble(111)
        End If

        ' Both trailing flags are GetInt(0) <> 0 here, so neither ShowReport nor a reduced flag
        ' from the caller reaches ShearStrengthAci318.
        Dim Vli As Double = SlabDesign.ShearStrengthAci318(BinaryResources.GetInt(1), ocr, Fcu, i, e, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
        Dim Art As Double = WW.S * Zone - H
        Dim As_reinforce As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Area
        If WW.WallType = BinaryResources.GetInt(3) And WW.Secant_MultipleEmptyPiles Then
            Dim ne As Double = H
            If WW.Secant_EmptyPile_Different Then ne = WW.Secant_EmptyPile_Size * e.Scale
            If Art < ne * WW.Secant_NemptyPiles Then
                Dim lis As Double = (ne / BinaryResources.GetDouble(11)) - (BinaryResources.GetDouble(17) * Art / WW.Secant_NemptyPiles)
                Dim Mq As Double = Math.Acos(Math.Abs((BinaryResources.GetDouble(17) * ne - lis) / ne))
                Qv = ne * Math.Sin(Mq) * e.Scale * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
            Else
                Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
            End If
        ElseIf WW.WallType = BinaryResources.GetInt(3) And WW.Secant_EmptyPile_Different Then
            If Math.Round(WW.S - (H / Zone) - WW.Secant_EmptyPile_Size, BinaryResources.GetInt(2)) > BinaryResources.GetDouble(8) Then
                As_reinforce = BinaryResources.GetDouble(231) * Math.Pow(WW.Secant_EmptyPile_Size * Zone, BinaryResources.GetDouble(11))
                Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
            Else
                Dim sfx As Double = WW.Secant_EmptyPile_Size * e.Scale * BinaryResources.GetDouble(17)
                ' Here Mq is a length, not an angle: the scaled spacing minus H, divided by
                ' GetDouble(11). Qd then follows Pythagoras as sqrt(sfx² - Mq²) times
                ' GetDouble(11), which is NaN when Mq exceeds sfx.
                Dim Mq As Double = (WW.S * e.Scale - H) / BinaryResources.GetDouble(11)
                Dim Qd As Double = Math.Sqrt(Math.Pow(sfx, BinaryResources.GetDouble(11)) - Math.Pow(Mq, BinaryResources.GetDouble(11))) * BinaryResources.GetDouble(11)
                Art = WW.S * Zone - WW.Secant_EmptyPile_Size * e.Scale
                Qv = Qd * Art * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
            End If
        ElseIf If(Not (H <= BinaryResources.GetDouble(17) * Sbar), 1, 0) = BinaryResources.GetInt(1) Or WW.WallType = BinaryResources.GetInt(1) Then
            Qv = As_reinforce * Vli / BinaryResources.GetDouble(11)
        Else
            '------define vertical moment capacity-------
            Dim Mq As Double = Math.Acos(BinaryResources.GetDouble(17) * Sbar / H)
            ' Unlike the overload above, this last branch has no test on Art, so every case not
            ' caught earlier uses the angle formula.
            Qv = a * Math.Sin(Mq) * BinaryResources.GetDouble(11) * Art * Vli * BinaryResources.GetDouble(15) * BinaryResources.GetDouble(11)
        End If
        '------define capacity---------------
        Qv = Qv * e.Ratio / Ms
        ' Only lowers stored values: each included entry keeps min(Qv, current) for both the
        ' positive and negative ratios.
        Dim m As Integer = CapLH.ReserveRatioPositive.GetUpperBound(BinaryResources.GetInt(1))
        For k = BinaryResources.GetInt(1) To m Step BinaryResources.GetInt(0)
            If CapLH.Excluded(k, iStep) = False Then
                CapLH.ReserveRatioPositive(k, iStep) = Math.Min(Qv, CapLH.ReserveRatioPositive(k, iStep))
                CapLH.ReserveRatioNegative(k, iStep) = Math.Min(Qv, CapLH.ReserveRatioNegative(k, iStep))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Derives a capacity from the overlap of the end and interior pile circles found by
    ''' CalculateIntersectionSpanDistance. It writes that capacity, divided by Ms, to
    ''' ElementStiffness and the span of the overlap points to ElementStiffnessAlt for every
    ''' included entry at iStep. Unlike the methods above, these values overwrite what was stored
    ''' rather than lowering it.
    ''' </summary>
    Public Sub Vcapacity_SecantCheckLagging(ByRef iStep As Integer, ByRef WW As Wall, ByRef i As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByVal Ms As Double, ByRef iCurve As Integer, ByRef CapLH As WallAnalysis3.WallSection, ByRef Project As CountryLookup.ProjectModel)
        Dim q As Integer
        Dim Zone As Double = BinaryResources.GetDouble(95)
        Dim odz As Integer = Math.Max(iCurve, BinaryResources.GetInt(1))
        odz = Math.Min(odz, Project.Concrete.GetUpperBound(BinaryResources.GetInt(1)))
        Dim ocr As Double = Project.Concrete(odz).Fc
        If i >= BinaryResources.GetInt(3) Then Zone = e.Scale
        Dim H As Double = WW.Diaphragm(BinaryResources.GetInt(1)).Height
        If WW.UseReinforcement = False Then H = WW.Width * Zone
        '--------define maximum moment capacity for plain pile--------------
        Dim eml As Double = CountryLookup.Project3D.Concrete(WW.ConcMatIndex).g
        Dim WaterDensity As Double = FlowBoundaryHelpers.WaterSetDensity(BinaryResources.GetInt(1), e)
        Dim Fcu As Double = BinaryResources.GetDouble(251)
        If WW.PlainConcreteCodeMode <> 0 AndAlso WW.PlainConcreteCodeMode = BinaryResources.GetInt(0) Then
            Fcu = BinaryResources.GetDouble(111)
        End If

        Dim Vli As Double = SlabDesign.ShearStrengthAci318(BinaryResources.GetInt(1), ocr, Fcu, i, e, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
        Dim jqx As Double = H
        ' jqx is the diameter used for the interior circles: the empty-pile size scaled by e.Scale
        ' when it differs, otherwise H.
        If WW.Secant_EmptyPile_Different Then jqx = WW.Secant_EmptyPile_Size * e.Scale
        Dim val As Integer = BinaryResources.GetInt(0)
        ' The number of interior circles is GetInt(0) unless Secant_NemptyPiles is greater than
        ' that.
        If WW.Secant_NemptyPiles > BinaryResources.GetInt(0) Then val = WW.Secant_NemptyPiles
        ' End circles get diameter H and interior circles get jqx, spread evenly over the scaled
        ' spacing WW.S * Zone.
        Dim xVL As IntersectionSpanResult = CalculateIntersectionSpanDistance(WW.S * Zone, H, jqx, val)

        Dim Ds As Double
        ' IsValid requires at least three distinct intersection points. Without them Ds becomes
        ' GetDouble(8), and Spacing stays at the 0 set by CalculateIntersectionSpanDistance.
        If xVL.IsValid Then
            ' Ds takes the chord length stored at index GetInt(1) of Weights and multiplies it by
            ' e.Scale, GetDouble(11) and Vli.
            Ds = xVL.Weights(BinaryResources.GetInt(1)) * e.Scale * BinaryResources.GetDouble(11) * Vli
            ' The span is scaled by e.Span only in the valid case, but it is written to
            ' ElementStiffnessAlt in both cases.
            xVL.Spacing *= e.Span
        Else
            Ds = BinaryResources.GetDouble(8)
        End If
        ' Both outcomes are divided by Ms, so Ms must be non-zero.
        Ds = Ds / Ms
        Dim m As Integer = CapLH.ElementStiffness.GetUpperBound(BinaryResources.GetInt(1))
        For q = BinaryResources.GetInt(1) To m Step BinaryResources.GetInt(0)
            If CapLH.Excluded(q, iStep) = False Then
                CapLH.ElementStiffness(q, iStep) = Ds
                CapLH.ElementStiffnessAlt(q, iStep) = xVL.Spacing
            End If
        Next
    End Sub

#End Region

#End Region

End Module
