Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Builds a text note for members whose slenderness exceeds a limit. It computes K·L·(unit
        ''' factor)/r separately for the x axis (Kx, Lx, rX) and the y axis (Ky, Ly, rY). The limit
        ''' depends on the sign of the axial force. The result is the concatenation of all notes
        ''' that apply.
        ''' </summary>
        Public Function Check_KLR_AASHTO_ALL(ByRef SteelSection As SteelBeamXml.SteelBeamSection, ByRef LoadCombination As BeamLoadFunctions.BeamLoad, ByRef Capacity As SteelBeamXml.BeamCheckData)
            Dim x As Double, y As Double, A As String = ""
            Try
                ' The length factor at resource 95 converts Lx and Ly to the units of rX and rY.
                ' The same factor recurs wherever a length or moment meets a section property in
                ' these checks.
                x = (Capacity.Kx * Capacity.Lx * BinaryResources.GetDouble(95)) / SteelSection.rX
                y = (Capacity.Ky * Capacity.Ly * BinaryResources.GetDouble(95)) / SteelSection.rY
            Catch ex As Exception
                ' If reading or combining the inputs throws, both ratios fall back to the resource
                ' 8 value. A note is appended, and the limit tests below still run on those
                ' fallback ratios.
                x = BinaryResources.GetDouble(8)
                y = BinaryResources.GetDouble(8)
                A &= TextDecoder.Decode("", 60241)
            End Try
            ' An axial force at or above the resource 8 threshold is tested against the resource
            ' 137 limit. Anything below is tested against the resource 443 limit.
            ' AASHTO_2000_LRFD_BeamCheck uses the same split to choose between its compression and
            ' tension paths.
            If LoadCombination.AxialForce >= BinaryResources.GetDouble(8) Then
                ' Each axis is reported on its own, so both notes appear when both ratios exceed
                ' the limit. The ratio is rounded to the number of decimals given by resource
                ' GetInt(0).
                If x > BinaryResources.GetDouble(137) Then
                    A &= TextDecoder.Decode("", 58546) & Math.Round(x, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62700)
                End If
                If y > BinaryResources.GetDouble(137) Then
                    A &= TextDecoder.Decode("", 57768) & Math.Round(y, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62700)
                End If
            Else

                If x > BinaryResources.GetDouble(443) Then
                    A &= TextDecoder.Decode("", 63678) & Math.Round(x, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59448)
                End If
                If y > BinaryResources.GetDouble(443) Then
                    A &= TextDecoder.Decode("", 63723) & Math.Round(y, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59448)
                End If
            End If
            ' A is only ever appended to. Nothing is added when neither ratio exceeds its limit
            ' and no exception occurred.
            Return A
        End Function

        ''' <summary>
        ''' Runs the full x/y bending-plus-axial check for one load combination and assembles a
        ''' readable report, which is handed back through Formula. It writes its results into
        ''' Capacity: Pa, ShearDemand, SlendernessRatio, TorsionalDemand and StressCheck. It also
        ''' writes into SteelSection through IsCompact.
        ''' </summary>
        Public Sub AASHTO_2000_LRFD_BeamCheck(ByRef SteelSection As SteelBeamXml.SteelBeamSection, ByRef LTB As SteelCodes.SteelCode, ByRef LoadCombination As BeamLoadFunctions.BeamLoad, ByRef Capacity As SteelBeamXml.BeamCheckData, ByRef Formula As String)

            Dim fa As Double, ISSDFCompact As String, Output As String, TempStr As String, fmxx As Double, fmyy As Double, MuX As Double
            Dim MuY As Double
            ' Offset and Spacing are added as extra moment magnitudes on the x and y axes. The
            ' same sums are recomputed for fmxx, fmyy and the final interaction call, so all of
            ' these must change together. Example: MomentX = −40 and Offset = 10 give MuX = 50.
            MuX = Math.Abs(LoadCombination.MomentX) + Math.Abs(LoadCombination.Offset)
            MuY = Math.Abs(LoadCombination.MomentY) + Math.Abs(LoadCombination.Spacing)
            ' A signed axial stress. Its sign, compared against the resource 8 threshold, picks
            ' the compression or tension path below.
            fa = LoadCombination.AxialForce / SteelSection.A
            fmxx = ((Math.Abs(LoadCombination.MomentX) + Math.Abs(LoadCombination.Offset)) * BinaryResources.GetDouble(95)) / SteelSection.Sxx
            fmyy = ((Math.Abs(LoadCombination.MomentY) + Math.Abs(LoadCombination.Spacing)) * BinaryResources.GetDouble(95)) / SteelSection.Syy
            ' Output starts as Nothing, which VB string concatenation treats as empty. The report
            ' is therefore built purely by appending lines.
            TempStr = TextDecoder.Decode("", 61543) & SteelSection.DES & TextDecoder.Decode("", 61426)
            If SteelSection.Type = 0 Then
                TempStr = TempStr & TextDecoder.Decode("", 63018)
            End If
            If SteelSection.Type = BinaryResources.GetInt(0) Then
                TempStr = TempStr & TextDecoder.Decode("", 61825)
            End If
            If SteelSection.Type = BinaryResources.GetInt(3) Then
                TempStr = TempStr & TextDecoder.Decode("", 59435)
            End If
            If SteelSection.IsCustom = True Then
                TempStr = TempStr & TextDecoder.Decode("", 63550)
            End If
            TempStr = TempStr & SteelSection.Section & TextDecoder.Decode("", 61426)
            Output = Output & TempStr & TextDecoder.Decode("", 61426)
            ' Offset is rounded to the decimals given by resource GetInt(3). Spacing uses
            ' Math.Round with no digit count, so it is shown as a whole number.
            TempStr = TextDecoder.Decode("", 58684) & Math.Round(LoadCombination.Offset, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59432) & Math.Round(LoadCombination.Spacing) & TextDecoder.Decode("", 59087)
            Output = Output & TempStr & TextDecoder.Decode("", 61426)
            ' The slenderness text here comes from Check_KLR, which is a separate method from
            ' Check_KLR_AASHTO_ALL above.
            TempStr = Check_KLR(SteelSection, LoadCombination, Capacity)
            Output = Output & TempStr
            ' This call must come before the compactness report and before MuX_AASHTO_2000_LRFD.
            ' It writes the Web/Flange flags, and possibly Fmax, into the section that the later
            ' capacity formulas read. A tensile fa is passed through Math.Max with the resource 8
            ' value, so a negative stress never reaches the compactness limits.
            AASHTO_2000_LRFD_IsCompact(SteelSection, Math.Max(fa, BinaryResources.GetDouble(8)), SteelSection.WebIsCompact, SteelSection.WebIsCompactB, SteelSection.FlangeIsCompact, SteelSection.FlangeIsCompactB)
            ' This type group, plus custom sections, is the same flange-and-web branch used by
            ' IsCompact and MuX. Here both the web and flange flags are reported.
            If SteelSection.Type = BinaryResources.GetInt(1) Or SteelSection.Type = BinaryResources.GetInt(2) Or SteelSection.IsCustom Or SteelSection.Type = BinaryResources.GetInt(21) Then
                Select Case SteelSection.WebIsCompact
                    Case 0
                        TempStr = TextDecoder.Decode("", 61920)
                    Case 1
                        TempStr = TextDecoder.Decode("", 61195)
                    Case 2
                        TempStr = TextDecoder.Decode("", 58177)
                End Select
                Output = Output & TempStr & TextDecoder.Decode("", 61426)
                Select Case SteelSection.FlangeIsCompact
                    Case 0
                        TempStr = TextDecoder.Decode("", 59050)
                    Case 1
                        TempStr = TextDecoder.Decode("", 62223)
                    Case 2
                        TempStr = TextDecoder.Decode("", 62327)
                End Select
                Output = Output & TempStr & TextDecoder.Decode("", 61426)
            End If
            ' For this type only the web flag is reported. The Select Case statements give text
            ' only for flag values 0, 1 and 2; any other value leaves the previous TempStr in
            ' place.
            If SteelSection.Type = BinaryResources.GetInt(0) Then
                Select Case SteelSection.WebIsCompact
                    Case 0
                        TempStr = TextDecoder.Decode("", 60044)
                    Case 1
                        TempStr = TextDecoder.Decode("", 63222)
                    Case 2
                        TempStr = TextDecoder.Decode("", 62062)
                End Select
                Output = Output & TempStr & TextDecoder.Decode("", 61426)
            End If
            ' Compression path. ShearDemand receives the factored axial stress capacity, and Pa
            ' turns it into a force by multiplying by the area. Check_SteelBeam_AASHTO_2000_LRFD
            ' later divides Pu by this Pa.
            If fa >= BinaryResources.GetDouble(8) Then
                Output = Output & TextDecoder.Decode("", 62897) & Math.Round(Math.Abs(fa), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63368)
            Else
                Output = Output & TextDecoder.Decode("", 59140) & Math.Round(Math.Abs(fa), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63368)
            End If
            Output = Output & TextDecoder.Decode("", 61611) & Math.Round(Math.Abs(fmxx), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63368)
            Output = Output & TextDecoder.Decode("", 60759) & Math.Round(Math.Abs(fmyy), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63368)
            If fa >= BinaryResources.GetDouble(8) Then
                ' ISSDFCompact is passed ByRef and overwritten by each capacity function. Every
                ' report line therefore prints the label set by the call just before it.
                Capacity.ShearDemand = Fu_AASHTO_2000_LRFD(SteelSection, Capacity, LTB, fa, ISSDFCompact)
                Capacity.Pa = Capacity.ShearDemand * SteelSection.A
                Output = Output & TextDecoder.Decode("", 58559) & Math.Round(Capacity.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62881) & ISSDFCompact & TextDecoder.Decode("", 61426)
            Else
                ' Tension path. The capacity is yield stress times a resistance factor and does
                ' not depend on slenderness.
                Capacity.ShearDemand = Fu_AASHTO_2000_LRFD_Tension(SteelSection)
                Capacity.Pa = Capacity.ShearDemand * SteelSection.A
                Output = Output & TextDecoder.Decode("", 59914) & Math.Round(Capacity.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61229)
            End If

            ' SlendernessRatio stores the x-axis moment capacity and TorsionalDemand stores the
            ' y-axis moment capacity. The interaction check reads both, so these calls must run
            ' before it. MuX temporarily scales SteelSection.Fy and restores it before returning.
            Capacity.SlendernessRatio = MuX_AASHTO_2000_LRFD(SteelSection, Capacity, LoadCombination.AxialForce, MuX, MuY, LTB, ISSDFCompact)
            Output = Output & TextDecoder.Decode("", 58939) & Math.Round(Capacity.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59113) & ISSDFCompact & TextDecoder.Decode("", 61426)
            Capacity.TorsionalDemand = MuY_AASHTO_2000_LRFD(SteelSection, Capacity, LTB, ISSDFCompact)
            Output = Output & TextDecoder.Decode("", 58132) & Math.Round(Capacity.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59113) & ISSDFCompact & TextDecoder.Decode("", 61426)
            ' The unity value is rounded to the decimals given by resource GetInt(2). Its
            ' ISSDFCompact label is the one Check_SteelBeam leaves behind.
            Capacity.StressCheck = Math.Round(Check_SteelBeam_AASHTO_2000_LRFD(SteelSection, Capacity, LTB, ISSDFCompact, LoadCombination.AxialForce, Math.Abs(LoadCombination.MomentX) + Math.Abs(LoadCombination.Offset), Math.Abs(LoadCombination.MomentY) + Math.Abs(LoadCombination.Spacing)), BinaryResources.GetInt(2))
            ' Comparing against the resource 9 value chooses which of the two verdict messages is
            ' shown.
            If Capacity.StressCheck > BinaryResources.GetDouble(9) Then
                TempStr = TextDecoder.Decode("", 60580)
            Else
                TempStr = TextDecoder.Decode("", 58169)
            End If
            Output = Output & TextDecoder.Decode("", 59661) & Capacity.StressCheck & TextDecoder.Decode("", 57914) & TempStr & TextDecoder.Decode("", 61551) & ISSDFCompact & TextDecoder.Decode("", 61426)
            ' Formula is the only way the finished report leaves this method.
            Formula = Output
        End Sub
        ''' <summary>
        ''' Classifies web and flange slenderness and writes the flags into the ByRef arguments. The
        ''' caller passes the section's own fields, so the flags land on SteelSection. It may also
        ''' lower SteelSection.Fmax. The return value is the larger of the two flags, and the caller
        ''' discards it.
        ''' </summary>
        Public Function AASHTO_2000_LRFD_IsCompact(ByRef SteelSection As SteelBeamXml.SteelBeamSection, fa As Double, ByRef WebIsCompact As Integer, ByRef WebIsCompactB As Integer, ByRef FlangeIsCompact As Integer, ByRef FlangeIsCompactB As Integer) As Integer
            ' Both flags start at the resource GetInt(1) value. A section type that matches
            ' neither branch below keeps that default.
            FlangeIsCompact = BinaryResources.GetInt(1)
            WebIsCompact = BinaryResources.GetInt(1)
            If SteelSection.Type = BinaryResources.GetInt(1) Or SteelSection.Type = BinaryResources.GetInt(2) Or SteelSection.IsCustom Or SteelSection.Type = BinaryResources.GetInt(21) Then
                Dim bf_2tf As Double = SteelSection.bf / SteelSection.tf
                ' Both limits scale with 1/√Fy, so a stronger steel gets a tighter limit. For
                ' example, raising Fy by a factor of 4 halves both limits.
                Dim flangeLimit As Double = BinaryResources.GetDouble(988) / Math.Sqrt(SteelSection.Fy)
                Dim D_tw As Double = SteelSection.D / SteelSection.tw
                If bf_2tf <= flangeLimit Then
                    FlangeIsCompact = BinaryResources.GetInt(1)
                Else
                    FlangeIsCompact = BinaryResources.GetInt(0)
                End If
                Dim webLimit As Double = BinaryResources.GetDouble(989) / Math.Sqrt(SteelSection.Fy)
                If D_tw <= webLimit Then
                    WebIsCompact = BinaryResources.GetInt(1)
                Else
                    WebIsCompact = BinaryResources.GetInt(0)
                End If
                ' The interaction rule applies only when both ratios exceed the same fraction of
                ' their own limits. In that case a combined measure, D/tw plus a weighted bf/tf,
                ' is compared against a third 1/√Fy limit.
                If bf_2tf > BinaryResources.GetDouble(43) * flangeLimit / BinaryResources.GetDouble(15) And D_tw > BinaryResources.GetDouble(43) * webLimit / BinaryResources.GetDouble(15) Then
                    Dim LHS As Double = D_tw + BinaryResources.GetDouble(990) * bf_2tf
                    Dim interactionLimit As Double = BinaryResources.GetDouble(991) / Math.Sqrt(SteelSection.Fy)
                    If LHS > interactionLimit Then
                        ' Fmax is lowered only in this case, and it never goes above Fy. Otherwise
                        ' Fmax keeps whatever value it already had. MuX_AASHTO_2000_LRFD later
                        ' uses Fmax both as the compact stress and as a cap.
                        SteelSection.Fmax = Math.Pow(BinaryResources.GetDouble(991) / LHS, BinaryResources.GetDouble(11))
                        SteelSection.Fmax = Math.Min(SteelSection.Fy, SteelSection.Fmax)
                    End If
                End If
            End If
            ' Round sections use the single ratio D/tP, compared against limits proportional to
            ' E/Fy.
            If SteelSection.Type = BinaryResources.GetInt(0) Or SteelSection.Type = BinaryResources.GetInt(3) Then
                Dim tR_tp As Double = SteelSection.D / SteelSection.tP
                Dim coupledLimit As Double = BinaryResources.GetDouble(970) * SteelSection.E / SteelSection.Fy
                If tR_tp <= coupledLimit Then
                    ' When D/tP is within the coupled limit, the web and flange flags are set
                    ' together, because the two plates cannot be classed apart.
                    WebIsCompact = BinaryResources.GetInt(0) 'HSS的翼板和腹板是耦合的
                    FlangeIsCompact = BinaryResources.GetInt(0)
                End If
                Dim compactLimit As Double = BinaryResources.GetDouble(827) * SteelSection.E / SteelSection.Fy
                Dim slenderLimit As Double = BinaryResources.GetDouble(146) * SteelSection.E / SteelSection.Fy
                ' This is a three-way classification. A ratio exactly equal to slenderLimit fails
                ' the strict "<" test and falls into the last class.
                If tR_tp <= compactLimit Then
                    WebIsCompactB = BinaryResources.GetInt(1)
                ElseIf tR_tp > compactLimit And tR_tp < slenderLimit Then
                    WebIsCompactB = BinaryResources.GetInt(0)
                Else
                    WebIsCompactB = BinaryResources.GetInt(3)
                End If
                ' The B flag of the flange simply mirrors that of the web for round sections.
                FlangeIsCompactB = WebIsCompactB

            End If
            Return Math.Max(WebIsCompact, FlangeIsCompact)
        End Function
        Public Function Fu_AASHTO_2000_LRFD(ByRef SteelSection As SteelBeamXml.SteelBeamSection, ByRef Capacity As SteelBeamXml.BeamCheckData, ByRef LTB As SteelCodes.SteelCode, fa As Double, ByRef ISSDFCompact As String) As Double
            Dim d As Double = Math.Max(Math.Max(Capacity.Lx, Capacity.Ly), Capacity.Lb)
            ' The governing ratio is the largest of three: Kx·Lb/rX, Ky·Ly/rY and Kx·Lx/rX.
            ' Example: candidates of 60, 85 and 72 give KL_r = 85.
            Dim KL_r As Double = (Capacity.Kx * Capacity.Lb * BinaryResources.GetDouble(95)) / SteelSection.rX 'KL/r指的是整个钢梁的KL/r,利用长Lb
            Dim KL_r2 As Double = (Capacity.Ky * Capacity.Ly * BinaryResources.GetDouble(95)) / SteelSection.rY
            Dim KL_r3 As Double = (Capacity.Kx * Capacity.Lx * BinaryResources.GetDouble(95)) / SteelSection.rX
            KL_r = Math.Max(Math.Max(KL_r, KL_r2), KL_r3)
            ' F8 = √(c·E/Fy) is the slenderness where the inelastic curve hands over to the
            ' elastic curve.
            Dim F8 As Double = Math.Sqrt(BinaryResources.GetDouble(951) * SteelSection.E / SteelSection.Fy)
            Dim Fu As Double
            If KL_r <= F8 Then
                ' Inelastic range. Fy is reduced by a term that grows with a power of KL_r and
                ' with Fy/E, and the label is set to match.
                Fu = SteelSection.Fy * (BinaryResources.GetDouble(9) - (SteelSection.Fy / (BinaryResources.GetDouble(987) * SteelSection.E) * Math.Pow(KL_r, BinaryResources.GetDouble(11))))
                ISSDFCompact = TextDecoder.Decode("", 62634)
            Else
                ' Elastic range. The stress is proportional to E and falls with a power of KL_r,
                ' independent of Fy.
                Fu = BinaryResources.GetDouble(953) * SteelSection.E / Math.Pow(KL_r, BinaryResources.GetDouble(11))
                ISSDFCompact = TextDecoder.Decode("", 58039)
            End If
            ' The result is a factored stress. The caller multiplies it by the area to obtain Pa.
            Return Fu * BinaryResources.GetDouble(251)
        End Function
        ''' <summary>
        ''' Returns the factored tensile yield stress, which is Fy times the resource 247 factor.
        ''' The caller multiplies it by the area.
        ''' </summary>
        Public Function Fu_AASHTO_2000_LRFD_Tension(ByRef SteelSection As SteelBeamXml.SteelBeamSection)
            Return SteelSection.Fy * BinaryResources.GetDouble(247)

        End Function
    End Class
End Module
