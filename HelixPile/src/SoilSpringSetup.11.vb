' Recomputes the soil spring values of one wall side for a given phase, rescaling each qualifying
' spring's Porosity and R by a factor built from its VoidRatio angle, a wall friction angle and
' its Cohesion, and appends a report for each zone. Drive_ReCALC_WallFriction picks the spring
' arrays by SectionType and walks them node by node, handing each qualifying spring to
' Drive_ReCalc_WallFrictionSoilSpring. The two share the last reported soil index through a ByRef
' integer, so a report block is written only when the zone changes or at the last node. Spring
' values are overwritten in place, so a second pass on the same phase rescales them again.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Only SectionType -1 (ActiveSpringsA/B) and 1 (PassiveSpringsA/B) do any work; any other
    ''' value returns with nothing changed. A spring is processed only if it is active in PhaseNo
    ''' and its VoidRatio for that phase is positive, so a zero angle leaves it untouched and adds
    ''' no report.
    ''' </summary>
    Public Sub Drive_ReCALC_WallFriction(ByVal PhaseNo As Integer, ByVal SectionType As Integer,
                                         ByRef STR As WallAnalysis.WallSolver, ByRef Results As StageListHelpers.StageSettings,
                                         ByRef TextToWrite As String, ByRef TextToWriteParam As String,
                                         ByRef Wave_Exists As Boolean,
                                         ByRef ProfileEquations As FormulaFormatting.FractionBuilder,
                                         ByRef STR_rpt As WallAnalysis.RetainingWall,
                                         ByRef SoilZones As List(Of EarthPressure.SoilLayer2),
                                         ByRef FileContent As ProjectInfoHelper.ProjectInfo2)

        Dim N As Integer
        ' Red holds the soil index of the last reported zone; -1 matches no List index, so the
        ' first processed spring always opens a report block.
        Dim Red As Integer = -1
        If SectionType = -1 Then
            Dim N1 As Integer = STR.NodeCount()
            N = 0
            ' N runs from 0 through NodeCount inclusive, and the spring at index NodeCount is the
            ' one for which the report is written whatever its zone.
            While N <= N1
                ' A and B springs at the same node share Red, so if they lie in different zones
                ' each one opens its own report block.
                If STR.ActiveSpringsA(N).IsActive(PhaseNo) Then
                    If STR.ActiveSpringsA(N).VoidRatio(PhaseNo) > 0 Then _
                            Drive_ReCalc_WallFrictionSoilSpring(STR.ActiveSpringsA(N), STR, PhaseNo, N, Red,
                                                                 TextToWrite, TextToWriteParam,
                                                                 Wave_Exists,
                                                                 ProfileEquations,
                                                                 "", STR_rpt, SoilZones, FileContent)
                End If
                If STR.ActiveSpringsB(N).IsActive(PhaseNo) Then
                    If STR.ActiveSpringsB(N).VoidRatio(PhaseNo) > 0 Then _
                             Drive_ReCalc_WallFrictionSoilSpring(STR.ActiveSpringsB(N), STR, PhaseNo, N, Red,
                                                                 TextToWrite, TextToWriteParam,
                                                                 Wave_Exists,
                                                                 ProfileEquations,
                                                                 "", STR_rpt, SoilZones, FileContent)
                End If
                N += 1
            End While
        End If
        If SectionType = 1 Then
            ' Resetting to -1 makes the passive walk open with a report block for its first zone.
            Red = -1
            Dim N1 As Integer = STR.NodeCount()
            N = 0
            While N <= N1
                If STR.PassiveSpringsA(N).IsActive(PhaseNo) Then
                    If STR.PassiveSpringsA(N).VoidRatio(PhaseNo) > 0 Then _
                            Drive_ReCalc_WallFrictionSoilSpring(STR.PassiveSpringsA(N), STR, PhaseNo, N, Red,
                                                                 TextToWrite, TextToWriteParam,
                                                                 Wave_Exists,
                                                                 ProfileEquations,
                                                                 "", STR_rpt, SoilZones, FileContent)
                End If
                If STR.PassiveSpringsB(N).IsActive(PhaseNo) Then
                    If STR.PassiveSpringsB(N).VoidRatio(PhaseNo) > 0 Then _
                            Drive_ReCalc_WallFrictionSoilSpring(STR.PassiveSpringsB(N), STR, PhaseNo, N, Red,
                                                                 TextToWrite, TextToWriteParam,
                                                                 Wave_Exists,
                                                                 ProfileEquations,
                                                                 "", STR_rpt, SoilZones, FileContent)
                End If
                N += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Works on one spring in place. VoidRatio is read as the angle delta in radians (the report
    ''' converts it with 180/π), then Porosity and R for PhaseNo are overwritten.
    ''' Previous_SoilZoneIdx changes only when a report block is written.
    ''' </summary>
    Public Sub Drive_ReCalc_WallFrictionSoilSpring(ByRef SOIL As SoilMath.SoilData2, ByRef STR As WallAnalysis.WallSolver, ByRef PhaseNo As Integer, ByRef wall_idx As Integer, ByRef Previous_SoilZoneIdx As Integer,
                                                   ByRef TextToWrite As String, ByRef TextToWriteParam As String, ByRef Wave_Exists As Boolean, ByRef ProfileEquations As FormulaFormatting.FractionBuilder, ByRef append As String,
                                                   ByRef STR_rpt As WallAnalysis.RetainingWall, ByRef SoilZones As List(Of EarthPressure.SoilLayer2), ByRef FileContent As ProjectInfoHelper.ProjectInfo2)

        'REPORT VARIABLES
        Dim REP_QuoteOfDeltaPhi As Double = 3 / 4

        ' WORKING VARIABLES
        Dim SingleQuote_Delta As Double = SOIL.VoidRatio(PhaseNo)
        Dim bottomL As Double = SOIL.R(PhaseNo)
        ' The old Porosity is kept because SOIL.Porosity is overwritten below and the R update
        ' needs both the old and the new value.
        Dim SingleQuote_P_Getta As Double = SOIL.Porosity(PhaseNo)

        Dim Ka_Delta As Double
        Dim K_Prime As Double
        Dim Kappa As Double
        Dim Cohes As Double

        ' Ka_Delta is the angle returned by Return_WallFriction for this delta and the 3/4 ratio,
        ' and is treated as radians like delta.
        Ka_Delta = Return_WallFriction(SingleQuote_Delta, STR_rpt, REP_QuoteOfDeltaPhi,,, STR_rpt.OptUseDifferentActiveDelta)

        'Calculate Param K,H
        Kappa = (1 - Math.Sin(SingleQuote_Delta)) / (1 + Math.Sin(SingleQuote_Delta))

        ' By Visual Basic precedence, cos²δ is divided by cos(Ka_Delta) times the squared bracket,
        ' and that quotient is then multiplied by cos(Ka_Delta). Kappa is (1 − sin δ)/(1 + sin δ):
        ' for δ = 30° it is 0.5/1.5 = 1/3, so Porosity 10 with K_Prime 0.3 and zero cohesion
        ' becomes 10·0.3·3 = 9. Math.Max keeps the new Porosity from going below zero when Cohes
        ' is negative.
        K_Prime = Math.Cos(SingleQuote_Delta) * Math.Cos(SingleQuote_Delta) / _
            (Math.Cos(Ka_Delta) * (1 + Math.Sqrt(Math.Sin(Ka_Delta + SingleQuote_Delta) * _
                                                 Math.Sin(SingleQuote_Delta) / _
        Math.Cos(Ka_Delta))) ^ 2) * Math.Cos(Ka_Delta)

        'Calculate Cohesion Pressure
        Cohes = 2 * SOIL.Cohesion(PhaseNo) * (K_Prime / Math.Sqrt(Kappa) - Math.Sqrt(K_Prime))

        'Calculate Total Q
        SOIL.Porosity(PhaseNo) = Math.Max(SingleQuote_P_Getta * K_Prime / Kappa + Cohes, 0)

        'Calculate Distributed Q
        If SingleQuote_P_Getta = 0 Then
            ' With an old Porosity of zero the new/old ratio is undefined, so R is scaled by
            ' K_Prime/Kappa alone and the cohesion term does not reach it.
            SOIL.R(PhaseNo) = bottomL * K_Prime / Kappa
        Else
            ' R takes the same ratio as Porosity, including the cohesion term and the zero clamp;
            ' with the numbers above, R = 4 becomes 4·9/10 = 3.6.
            SOIL.R(PhaseNo) = bottomL * SOIL.Porosity(PhaseNo) / SingleQuote_P_Getta
        End If


        'REPORT
        If Previous_SoilZoneIdx <> SOIL.SoilIndex(PhaseNo) Or wall_idx = STR.NodeCount() Then
            ' Consecutive springs in one zone produce a single block, and the values shown are
            ' those of the spring that opens it.
            TextToWrite &= ControlChars.NewLine
            ' SoilIndex is used directly as a List index, so it must lie within SoilZones or Item
            ' throws ArgumentOutOfRangeException.
            TextToWrite &= TextToWriteParam & ControlChars.NewLine & append & vbTab & "Soil ZOne: " & SoilZones.Item(SOIL.SoilIndex(PhaseNo)).Name & ControlChars.NewLine
            TextToWrite &= TextToWriteParam & vbTab & "Delta = " & Math.Round(SingleQuote_Delta * 180 / Math.PI, 2) & ControlChars.NewLine
            TextToWrite &= TextToWriteParam & vbTab & "Delta_Ka = " & Math.Round(Ka_Delta * 180 / Math.PI, 2) & ControlChars.NewLine
            TextToWrite &= TextToWriteParam & vbTab & "Kappa = " & Math.Round(Kappa, 3) & ControlChars.NewLine
            TextToWrite &= TextToWriteParam & vbTab & "K' = " & Math.Round(K_Prime, 3) & ControlChars.NewLine
            TextToWrite &= TextToWriteParam & vbTab & "Cohes = " & Math.Round(Cohes, 3) & ControlChars.NewLine
            ' Updating the ByRef index here is what suppresses repeat blocks for the following
            ' springs of the same zone.
            Previous_SoilZoneIdx = SOIL.SoilIndex(PhaseNo)


            ' With Wave_Exists set, the same quantities also go into ProfileEquations as formatted
            ' equations, headed by the elevation STR.RES.EL at this wall index and the zone name;
            ' angles are shown in degrees to two places.
            If Wave_Exists Then
                ProfileEquations.Add_SimpleText(TextDecoder.Decode("", 63699) & Math.Round(STR.RES.EL(wall_idx), 3) & FileContent.Panel & TextDecoder.Decode("", 63703) & SoilZones.Item(SOIL.SoilIndex(PhaseNo)).Name)
                ProfileEquations.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", Math.Round(SingleQuote_Delta * 180 / Math.PI, 2), TextDecoder.Decode("", 63531))
                ProfileEquations.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 59259), Math.Round(Ka_Delta * 180 / Math.PI, 2), TextDecoder.Decode("", 59266))
                ProfileEquations.Add_SimpleEqual(TextDecoder.Decode("", 62590), "", Math.Round(SOIL.Cohesion(PhaseNo), 3), FileContent.Grade & TextDecoder.Decode("", 62710))
                ProfileEquations.Add_SimpleEqual(TextDecoder.Decode("", 59498), TextDecoder.Decode("", 62584), Math.Round(Kappa, 3), TextDecoder.Decode("", 60933))
                ' Coulomb_Ka is called with the same delta, ratio and Ka_Delta together with
                ' ProfileEquations, so anything it adds lands between the Kappa line and the
                ' cohesion equation.
                EarthPressure.Coulomb_Ka(SingleQuote_Delta, REP_QuoteOfDeltaPhi, 0, Ka_Delta, True, True, ProfileEquations)
                ProfileEquations.Add_GenericEquations(TextDecoder.Decode("", 62590), TextDecoder.Decode("", 63737),
                                                      New String() {ProfileEquations.Return_OneParameter(TextDecoder.Decode("", 59544), "", ""),
                                                                    ProfileEquations.Return_TwoParameterFractionExtended(TextDecoder.Decode("", 59498), TextDecoder.Decode("", 62812), "", TextDecoder.Decode("", 59498), TextDecoder.Decode("", 62584), TextDecoder.Decode("", 60817)),
                                                                    ProfileEquations.Return_OneParameter(TextDecoder.Decode("", 58626), "", ""),
                                                                    ProfileEquations.Return_OneParameter(TextDecoder.Decode("", 58298), TextDecoder.Decode("", 62584), TextDecoder.Decode("", 60817)),
                                                                    ProfileEquations.Return_OneParameter(TextDecoder.Decode("", 62697), "", "")},
                                                      Math.Round(Cohes, 3), FileContent.Grade & TextDecoder.Decode("", 62798))
                ' The closing entry shows R for this phase as it stands after the rescaling above.
                ProfileEquations.Add_OneParameterMergeTwoParameterFraction _
                (GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63209), TextDecoder.Decode("", 62590), TextDecoder.Decode("", 63737), TextDecoder.Decode("", 59021),
                 GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 63716), TextDecoder.Decode("", 61288), TextDecoder.Decode("", 59498), TextDecoder.Decode("", 62584),
                 Math.Round(SOIL.R(PhaseNo), 3), FileContent.Grade)


            End If

        End If

    End Sub


End Module
