Imports System.Math
Imports Clipper2Lib

Partial Module SlopeStability


    ''' <summary>
    ''' Writes one text block per layer of VerticalLine, from 1 to Nlayers, and returns the joined
    ''' text. It also rewrites VectorLayer_arg so that slot i-1 holds layer i's SoilTypeIndex.
    ''' MatsList is indexed directly by SoilTypeIndex, so every layer's index must be valid for that
    ''' list. With no layers the loop is skipped and VectorLayer_arg is left as passed.
    ''' </summary>
    Public Function PAR_ADD_LAYERS(ByRef VerticalLine As BoringHelpers.Boring, ByRef GammaW As Double, ByRef MatsList As List(Of EarthPressure.SoilLayer2), ByRef plm_arg As Double, ByRef plM_rsl As Double, txt_sep As String, ByRef VectorLayer_arg() As Integer, ByVal caso As Integer, ByRef tipo_ As SoilCodeDefaults.SoilCodeCase, ByRef with_K_EL As Boolean, ByRef Setting As ProjectInfoHelper.ProjectInfo2, ByRef with_P1SCALED As Boolean, ByRef hide_FR As Boolean, ByRef fndMatName As String, ByRef MoveMapSett As StageListHelpers.StageSettings, ByRef bb As WallAnalysis.RetainingWall, ByRef F_Section As SummaryTableBuilder.DesignSection, ByRef layerCases As List(Of ProfileStore.Profile)) As String

        Dim tx As String = ""
        Dim e0 = VerticalLine.Layers(1).EL
        Dim i As Integer
        Dim vHP_el As Double
        Dim maxVs = ""
        Dim matTotLayers = VerticalLine.Nlayers()
        Dim MainMatId As Integer, factoredPhiDeg, factoredPhiRad, factoredKo As Double
        ' Divisor for the unit weights: a resource constant when caso is 1, 1 when caso is 2, and
        ' 1/Setting.Gap otherwise, which in effect multiplies the weights by Gap. The strength
        ' divisor is 1 in all three branches, so ShearStiffnessZ is written unscaled.
        Dim div_Faktor_to_consistem As Double = 1
        Dim div_strenght_to_consistem As Double = 1

        If caso = 1 Then
            div_Faktor_to_consistem = BinaryResources.GetDouble(86)
            div_strenght_to_consistem = 1
        ElseIf caso = 2 Then
            div_Faktor_to_consistem = 1
            div_strenght_to_consistem = 1
        Else
            ' A Gap of 0 makes this divisor infinite, and the three weights then print as 0.
            div_Faktor_to_consistem = 1 / Setting.Gap
            div_strenght_to_consistem = 1
        End If


        ' Indent unit, repeated one to three times to nest each layer's lines under its header.
        Dim mt = TextDecoder.Decode("", 58855)

        tx &= TextDecoder.Decode("", 62837) & VerticalLine.Name & TextDecoder.Decode("", 57963)

        For i = 1 To VerticalLine.Nlayers
            ' The top layer's elevation is raised to plm_arg when that is higher: plm_arg 2.0 with
            ' EL 1.5 prints 2.0. Deeper layers print their own EL.
            If i = 1 Then
                vHP_el = Max(plm_arg, VerticalLine.Layers(1).EL)
            Else
                vHP_el = VerticalLine.Layers(i).EL
            End If

            MainMatId = VerticalLine.Layers(i).SoilTypeIndex
            tx &= mt & TextDecoder.Decode("", 58208) & CStr(i) & TextDecoder.Decode("", 60631) & CStr(MainMatId) & TextDecoder.Decode("", 58495) & MatsList(MainMatId).Name & TextDecoder.Decode("", 57963)
            ' With hide_FR set, fndMatName is appended to the elevation line as an extra field.
            If Not hide_FR Then
                tx &= mt & mt & TextDecoder.Decode("", 59277) & txt_sep & CStr(i) & TextDecoder.Decode("", 61020) & CStr(vHP_el) & TextDecoder.Decode("", 57963)
            Else
                tx &= mt & mt & TextDecoder.Decode("", 59277) & txt_sep & CStr(i) & TextDecoder.Decode("", 61020) & CStr(vHP_el) & TextDecoder.Decode("", 61020) & fndMatName & TextDecoder.Decode("", 57963)
            End If

            ' ReDim Preserve grows the ByRef array by one slot each pass and keeps earlier
            ' entries, so the array ends with exactly Nlayers entries.
            ReDim Preserve VectorLayer_arg(i - 1)
            VectorLayer_arg(i - 1) = MainMatId
            ' Dry weight, submerged weight (total minus GammaW) and GammaW, each divided by the
            ' same caso-dependent divisor.
            tx &= mt & mt & mt & TextDecoder.Decode("", 58838) & CStr((MatsList(MainMatId).UnitWeightDry) / div_Faktor_to_consistem) & TextDecoder.Decode("", 61020) & CStr((MatsList(MainMatId).UnitWeightTotal - GammaW) / div_Faktor_to_consistem) & TextDecoder.Decode("", 61020) & CStr(GammaW / div_Faktor_to_consistem) & TextDecoder.Decode("", 57963)
            tx &= mt & mt & mt & PAR_ADD_SOILstrength(MatsList(MainMatId), caso, tipo_, with_K_EL, Setting, MoveMapSett, bb, VerticalLine, F_Section, i, layerCases)


            ' The factored angle is shown only when requested and F_Fr is not 1. Otherwise the
            ' stored KoNormallyConsolidated is printed.
            If with_P1SCALED And tipo_.F_Fr <> 1 Then

                factoredPhiDeg = MatsList(MainMatId).FrictionAngle

                factoredPhiRad = factoredPhiDeg * Math.PI / 180
                ' The factor divides tan(phi), not phi: phi 30° with F_Fr 1.25 turns 0.5774 into
                ' 0.4619, which is about 24.79°.
                factoredPhiRad = Math.Atan(Math.Tan(factoredPhiRad) / tipo_.F_Fr)

                factoredPhiDeg = factoredPhiRad * 180 / Math.PI

                ' Ko = 1 - sin(phi) using the factored angle, rounded to 4 places. For 24.79° this
                ' gives 1 - 0.4193 = 0.5807.
                factoredKo = Math.Round(1 - Math.Sin(factoredPhiRad), 4)

                tx &= mt & mt & mt & TextDecoder.Decode("", 63529) 'titolo
                tx &= mt & mt & mt & TextDecoder.Decode("", 58840) & CStr(Math.Round(MatsList(MainMatId).FrictionAngle, 3)) & TextDecoder.Decode("", 63163) & CStr(Math.Round(tipo_.F_Fr, 3)) & TextDecoder.Decode("", 58411) & CStr(Math.Round(factoredPhiDeg, 3)) & TextDecoder.Decode("", 62491) 'Phi value
                tx &= mt & mt & mt & TextDecoder.Decode("", 58617) & CStr(Math.Round(factoredPhiDeg, 3)) & TextDecoder.Decode("", 58411) & CStr(Math.Round(factoredKo, 4)) & TextDecoder.Decode("", 57963)
                tx &= mt & mt & mt & TextDecoder.Decode("", 63229) & CStr(Math.Round(factoredKo, 5)) & TextDecoder.Decode("", 61020) & CStr(MatsList(MainMatId).NormalisedOcr) & TextDecoder.Decode("", 59387) & CStr(VerticalLine.Layers(i).OCR) & TextDecoder.Decode("", 57963) 'Corrected

            Else
                tx &= mt & mt & mt & TextDecoder.Decode("", 63229) & CStr(Math.Round(MatsList(MainMatId).KoNormallyConsolidated, 6)) & TextDecoder.Decode("", 61020) & CStr(MatsList(MainMatId).NormalisedOcr) & TextDecoder.Decode("", 59387) & CStr(VerticalLine.Layers(i).OCR) & TextDecoder.Decode("", 57963) 'Corrected
            End If

            maxVs = PAR_ADD_SOILelastic(MatsList(MainMatId))
            tx &= mt & mt & mt & maxVs
            tx &= mt & mt & mt & TextDecoder.Decode("", 61870) & CStr(MatsList(MainMatId).ShearStiffnessZ / div_strenght_to_consistem) & TextDecoder.Decode("", 57963) 'Strength-z
            tx &= mt & mt & TextDecoder.Decode("", 61877)
            tx &= TextDecoder.Decode("", 57963)

        Next
        PAR_ADD_LAYERS = tx

    End Function


End Module
