' Builds a default soil layer from stored constants, picks a display color by soil type code,
' computes an at-rest lateral coefficient, and imports CPT and SPT borings from an FHWA project
' into the ProjectModel. The CPT import first settles one water depth for the whole site. It then
' turns each group of soil layers into a CptSounding whose log points are converted through
' FieldConverter, given pore pressure, cone and sleeve values, and passed to ProcessDataPoint with
' overburden stresses. The SPT import turns each group of soil tests into a BoringRecord of SPT
' points. Both write into the ByRef project: the CPT import replaces GS.CptRecords, while the SPT
' import appends to GS.SptRecords, which it does not create.
Partial Module SectionPropertyQueries


    ''' <summary>
    ''' The soil fields are filled from stored constants, then SetDefaultSoilProperties and
    ''' SetAnalysisParameters run in that order, so anything they assign replaces the constants. GS
    ''' is only passed through to the first helper.
    ''' </summary>
    Private Function CreateDefaultSoil(ByRef GS As ProjectModel) As EarthPressure.SoilLayer2


        ' The constructor argument is a Boolean from comparing two stored integers, so it is fixed
        ' by the resource table and not by any input.
        Dim DefaultSoil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> BinaryResources.GetInt(0))

        DefaultSoil.name = TextDecoder.Decode("", 63252)
        DefaultSoil.Description = TextDecoder.Decode("", 59961)


        DefaultSoil.SoilType = BinaryResources.GetInt(1)
        DefaultSoil.UnitWeightDry = BinaryResources.GetDouble(213)
        DefaultSoil.UnitWeightTotal = BinaryResources.GetDouble(571)
        DefaultSoil.ElasticModulus = BinaryResources.GetDouble(877)
        DefaultSoil.FrictionAngle = BinaryResources.GetDouble(30)
        DefaultSoil.ModulusExponent = BinaryResources.GetDouble(6)
        DefaultSoil.cElasticType = BinaryResources.GetInt(1)
        DefaultSoil.Phi2Su = BinaryResources.GetDouble(16)


        SetDefaultSoilProperties(DefaultSoil, GS)
        SetAnalysisParameters(DefaultSoil)

        ' The color is chosen last, from the final SoilType, so it also reflects any change the
        ' two helpers made to the type.
        DefaultSoil.Color = GetSoilTypeColor(DefaultSoil.SoilType)

        Return DefaultSoil

    End Function

    ''' <summary>
    ''' Codes 0 through 5 each get their own RGB triple, and any other code falls to Case Else.
    ''' Color.FromArgb with three arguments gives a fully opaque color and throws ArgumentException
    ''' if a component is outside 0 to 255.
    ''' </summary>
    Private Function GetSoilTypeColor(ByVal soilType As Integer) As Color
        Dim SoilColor As Color

        Select Case soilType

            Case 1
                SoilColor = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(900), BinaryResources.GetInt(286))
            Case 0
                SoilColor = Color.FromArgb(BinaryResources.GetInt(329), BinaryResources.GetInt(1525), BinaryResources.GetInt(434))
            Case 2
                SoilColor = Color.FromArgb(BinaryResources.GetInt(399), BinaryResources.GetInt(428), BinaryResources.GetInt(428))
            Case 3
                ' Cases 3, 5 and the fallback repeat one component index three times, so they give
                ' neutral grays of differing lightness.
                SoilColor = Color.FromArgb(BinaryResources.GetInt(300), BinaryResources.GetInt(300), BinaryResources.GetInt(300))
            Case 5
                SoilColor = Color.FromArgb(BinaryResources.GetInt(1082), BinaryResources.GetInt(1082), BinaryResources.GetInt(1082))
            Case 4
                SoilColor = Color.FromArgb(BinaryResources.GetInt(435), BinaryResources.GetInt(458), BinaryResources.GetInt(260))
            Case Else
                SoilColor = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(1530), BinaryResources.GetInt(1530))
        End Select

        Return SoilColor
    End Function


    ''' <summary>
    ''' Returns (stored constant − sin of the scaled friction angle) × OCR raised to a stored
    ''' exponent. An OCR of 1 makes the power term 1, so the result then depends on the friction
    ''' angle alone. An OCR of zero or below gives zero, infinity or NaN from Math.Pow, depending on
    ''' the exponent.
    ''' </summary>
    Private Function ComputeRestingLateralCoefficient(ByVal soil As EarthPressure.SoilLayer2, ByVal OCR As Double) As Double

        ' Math.Sin expects radians, so the friction angle is multiplied and divided by stored
        ' constants before the call.
        Dim phin1 As Double = Math.Sin(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

        Return (BinaryResources.GetDouble(9) - phin1) * Math.Pow(OCR, BinaryResources.GetDouble(17))


    End Function

    ''' <summary>
    ''' Existing CPT records are discarded, and one sounding is built per layer name. A failure
    ''' inside one sounding drops only that sounding, while a failure inside one layer's stress
    ''' processing drops only that processing step.
    ''' </summary>
    Private Sub ImportCPTDataFromFHWA(ByVal BHStruct As FhwaProject, ByRef GS As ProjectModel)

        ' Group points by Borehole ID
        Dim BoreHoleGroup = BHStruct.SoilLayers.GroupBy(Function(cp) cp.LayerName)

        GS.CptRecords = New List(Of CptAnalysis.CptSounding)

        ' The stored default stays unless a site value passes the threshold checks below. The
        ' boring-pressure average is used only when the depth still equals the default and more
        ' than a stored minimum count of converted pressures exist.
        Dim WaterDepth As Double = BinaryResources.GetDouble(43)
        If BHStruct.ProjectInfo.SiteArea IsNot Nothing Then
            If BHStruct.ProjectInfo.SiteArea < BinaryResources.GetDouble(8) Then
                WaterDepth = BHStruct.ProjectInfo.SiteArea.Value
            Else
                Dim WaterDepth1 = FieldConverter.ConvertFHWAFieldToDeepFND(BHStruct.ProjectInfo.SiteArea, TextDecoder.Decode("", 62652), TextDecoder.Decode("", 57396))
                If WaterDepth1 > BinaryResources.GetDouble(8) Then
                    WaterDepth = WaterDepth1.Value
                    Console.WriteLine(String.Format(TextDecoder.Decode("", 60371), WaterDepth))
                End If

                If WaterDepth = BinaryResources.GetDouble(43) AndAlso BHStruct.Borings IsNot Nothing AndAlso BHStruct.Borings.Count > BinaryResources.GetInt(1) Then
                    Dim aWT As New List(Of Double)
                    For Each bor In BHStruct.Borings
                        If bor.Pressure IsNot Nothing AndAlso bor.Pressure.Value > BinaryResources.GetDouble(8) Then
                            Dim aWT1 = FieldConverter.ConvertFHWAFieldToDeepFND(bor.Pressure, TextDecoder.Decode("", 58278), TextDecoder.Decode("", 57396))
                            If aWT1 IsNot Nothing Then aWT.Add(aWT1.Value)
                        End If

                    Next
                    If aWT.Count > BinaryResources.GetInt(1) Then
                        WaterDepth = aWT.Average
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 61668), WaterDepth))
                    End If

                End If
            End If
        End If


        ' The counter is raised once per group and is only reachable from the outer catch.
        Dim i As Integer = -1
        For Each Group In BoreHoleGroup

            ' An exception anywhere in this block skips the Add at the end, so the sounding is
            ' left out of CptRecords and the loop moves to the next group.
            Try
                'set the borings count to avoid skipping any borings later
                i += BinaryResources.GetInt(0)

                'Create a new borehole using Borehole ID
                Dim currentBH = New CptAnalysis.CptSounding(GS.GeneralInfo.UnitSystem)
                currentBH.Name = Group.Key
                ' Trailing characters of one stored code are trimmed. Two names that differ only
                ' by that suffix then share a name but remain separate soundings.
                currentBH.Name = currentBH.Name.TrimEnd(ChrW(BinaryResources.GetInt(77)))

                'use the global ground water depth for all Boreholes
                currentBH.WaterDepth = WaterDepth

                'Sort layers by depth
                Dim Layers = Group.OrderBy(Function(p) p.Depth).ToList()

                ' ReDim takes an upper bound, not a length, hence the −1 after the count
                ' adjustment.
                ReDim currentBH.LogPoints(Layers.Count - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

                currentBH.BearingCapacityFactor = BinaryResources.GetDouble(96)
                Dim oldDepth As Double = BinaryResources.GetDouble(8)
                ' With Layers sorted by ascending depth, iCount indexes the deepest layer read on
                ' the next line and is also the loop's end.
                Dim iCount As Integer = Layers.Count - BinaryResources.GetInt(0)
                Dim p1 = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(iCount).Depth, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 63546))

                Dim Ratio As Double = BinaryResources.GetDouble(9)
                If p1 IsNot Nothing Then
                    ' If the deepest converted depth exceeds a stored limit, Ratio changes, and
                    ' every depth of this sounding is multiplied by it further down. One deep
                    ' reading therefore rescales all its layers alike.
                    If p1.Value > BinaryResources.GetDouble(619) Then Ratio *= BinaryResources.GetDouble(16)
                End If

                ' QcPaRatio divides the converted pore-pressure, cone and sleeve readings below.
                ' It is chosen only when iCount exceeds a stored minimum.
                Dim QcPaRatio As Double = BinaryResources.GetDouble(86)
                If iCount > BinaryResources.GetInt(1) Then
                    ' Not binds looser than the comparisons, so this reads Not ((x >= t) = False),
                    ' which is simply x >= t.
                    If Not Layers(BinaryResources.GetInt(1)).SpecificGravity >= BinaryResources.GetDouble(984) = False Then
                        QcPaRatio = BinaryResources.GetDouble(236)
                    ElseIf Not Layers(BinaryResources.GetInt(1)).SpecificGravity >= BinaryResources.GetDouble(314) = False Then
                        QcPaRatio = BinaryResources.GetDouble(86)
                    End If
                    ' This check on a different layer runs after the first pair, so when it holds
                    ' it overrides their choice.
                    If Layers(BinaryResources.GetInt(0)).SpecificGravity < BinaryResources.GetDouble(871) Then
                        QcPaRatio = BinaryResources.GetDouble(9)
                    End If
                End If
                For L = BinaryResources.GetInt(1) To iCount Step BinaryResources.GetInt(0)
                    currentBH.LogPoints(L) = New CptAnalysis.SoilLayer2()
                    currentBH.LogPoints(L).Correlations = New CptAnalysis.CptSample()

                    ' When the conversion returns Nothing, the raw depth is divided by a stored
                    ' factor instead. Either way, Ratio is applied next.
                    Dim pz = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(L).Depth, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 63546))

                    Dim Depth As Double
                    If pz IsNot Nothing Then
                        Depth = pz.Value
                    Else
                        Depth = Layers(L).Depth / BinaryResources.GetDouble(86)
                    End If

                    Depth *= Ratio

                    ' Each log point starts where the previous one ended, which relies on the
                    ' ascending sort. The first starts at the stored initial depth.
                    currentBH.LogPoints(L).StartDepth = oldDepth
                    currentBH.LogPoints(L).EndDepth = Depth

                    'update oldDEpth
                    oldDepth = Depth

                    ' Pore pressure comes from the converted PlasticLimit divided by QcPaRatio,
                    ' else from the raw value, else hydrostatically from the water depth. For
                    ' example, Depth 12 and WaterDepth 4 give gw × 8.
                    If Layers(L).PlasticLimit IsNot Nothing Then
                        Dim UnitWeight = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(L).PlasticLimit, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 61999))
                        If (UnitWeight) IsNot Nothing Then
                            currentBH.LogPoints(L).Correlations.PoreWaterPressure = UnitWeight.Value / QcPaRatio
                        Else

                            ' A raw value above the stored factor is divided by it, and a smaller
                            ' one is kept unchanged.
                            If Layers(L).PlasticLimit.Value > BinaryResources.GetDouble(86) Then
                                currentBH.LogPoints(L).Correlations.PoreWaterPressure = Layers(L).PlasticLimit.Value / BinaryResources.GetDouble(86)
                            Else
                                currentBH.LogPoints(L).Correlations.PoreWaterPressure = Layers(L).PlasticLimit.Value
                            End If
                        End If
                    Else
                        If Depth > WaterDepth Then
                            'calcualte it from the water depth
                            Dim gw As Double = BinaryResources.GetDouble(85)
                            currentBH.LogPoints(L).Correlations.PoreWaterPressure = gw * (Depth - WaterDepth)
                            Console.WriteLine(String.Format(TextDecoder.Decode("", 62091), currentBH.LogPoints(L).Correlations.PoreWaterPressure, Depth, WaterDepth))
                        Else
                            currentBH.LogPoints(L).Correlations.PoreWaterPressure = BinaryResources.GetDouble(8)
                        End If

                    End If


                    ' Cone resistance prefers converted SpecificGravity and falls back to
                    ' Moisture. It must follow the pore-pressure step because the Moisture branch
                    ' subtracts pore pressure.
                    Dim QcPaH = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(L).SpecificGravity, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 61618))


                    If QcPaH IsNot Nothing Then
                        currentBH.LogPoints(L).Correlations.ConeResistance = QcPaH.Value / QcPaRatio

                    ElseIf Layers(L).Moisture IsNot Nothing Then
                        Dim QcPaV = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(L).Moisture, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 59145))
                        ' Qt is scaled first, and ConeResistance is then Qt minus a stored
                        ' coefficient times the pore pressure set above.
                        currentBH.LogPoints(L).Correlations.Qt = QcPaV.Value / QcPaRatio
                        currentBH.LogPoints(L).Correlations.ConeResistance = currentBH.LogPoints(L).Correlations.Qt - BinaryResources.GetDouble(82) * currentBH.LogPoints(L).Correlations.PoreWaterPressure

                    Else
                        'put a minimum value
                        currentBH.LogPoints(L).Correlations.ConeResistance = BinaryResources.GetDouble(8)
                        If Layers(L).SpecificGravity > BinaryResources.GetDouble(314) Then currentBH.LogPoints(L).Correlations.ConeResistance = QcPaH.Value / BinaryResources.GetDouble(86)
                    End If

                    ' A missing LiquidLimit throws to the outer catch, which drops the whole
                    ' sounding, not just this layer.
                    If Layers(L).LiquidLimit Is Nothing Then Throw New Exception()
                    Dim fk = FieldConverter.ConvertFHWAFieldToDeepFND(Layers(L).LiquidLimit, TextDecoder.Decode("", 61724), TextDecoder.Decode("", 61045))
                    If fk IsNot Nothing Then
                        currentBH.LogPoints(L).Correlations.SleeveFriction = fk.Value / QcPaRatio

                    Else
                        ' The fallback divides the Nullable value by QcPaRatio before taking
                        ' .Value.
                        currentBH.LogPoints(L).Correlations.SleeveFriction = (Layers(L).LiquidLimit / QcPaRatio).Value
                    End If

                    ' FrictionRatio is copied as is, without conversion or QcPaRatio.
                    If Layers(L).Density IsNot Nothing Then currentBH.LogPoints(L).Correlations.FrictionRatio = Layers(L).Density.Value


                    ' An exception in this block only logs the depth and message. The log point
                    ' stays in LogPoints without ProcessDataPoint having run.
                    Try
                        Dim Bil As Double = BinaryResources.GetDouble(318)
                        Dim Bilc As Double = BinaryResources.GetDouble(377)
                        Dim nw As Double = BinaryResources.GetDouble(85)

                        ' Bil becomes the average of the positive UnitWeightTotal values after
                        ' skipping a stored number of sleeves, and Bilc is Bil minus a stored
                        ' constant. This is recomputed for every layer but gives the same result
                        ' each time.
                        If GS.Sleeves IsNot Nothing AndAlso GS.Sleeves.Count > BinaryResources.GetInt(0) Then

                            Dim a As Double = BinaryResources.GetDouble(8)
                            Dim sl As Integer = BinaryResources.GetInt(1)
                            For Each l1 In GS.Sleeves.Skip(BinaryResources.GetInt(0))

                                If l1.UnitWeightTotal > BinaryResources.GetDouble(8) Then
                                    a += l1.UnitWeightTotal
                                    sl += BinaryResources.GetInt(0)
                                End If

                            Next
                            If sl > BinaryResources.GetInt(1) Then
                                Bil = a / sl
                                Bilc = Bil - BinaryResources.GetDouble(9)
                                Console.WriteLine(String.Format(TextDecoder.Decode("", 58431), Bil, Bilc))
                            End If

                        End If

                        'Calculating the temporary unit weight using stress method
                        Dim cctemp As Double

                        Dim lcc As Double

                        ' Above the water depth, total and effective stress are both Bilc × Depth.
                        ' Below it, total is Bilc × WaterDepth + Bil × (Depth − WaterDepth), and
                        ' effective subtracts nw × (Depth − WaterDepth). For example, WaterDepth 2
                        ' and Depth 5 give 2·Bilc + 3·Bil, less 3·nw.
                        If Depth <= WaterDepth Then
                            cctemp = Bilc * Depth
                            lcc = cctemp
                        Else
                            cctemp = (Bilc * (WaterDepth) + (Bil * (Depth - WaterDepth)))

                            Dim temp = (nw * (Depth - WaterDepth))
                            lcc = cctemp - temp
                        End If


                        ' The effective stress (lcc) is passed before the total stress (cctemp),
                        ' followed by the water weight and Bil.
                        currentBH.LogPoints(L).ProcessDataPoint(currentBH.LogPoints(L).Correlations, lcc, cctemp, GS.GeneralInfo, nw, Bil)


                    Catch ex As Exception
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 57946), Depth, ex.Message))

                    End Try
                Next

                ' The sounding is added only after every layer has been handled.
                GS.CptRecords.Add(currentBH)
                Console.WriteLine(String.Format(TextDecoder.Decode("", 60320), currentBH.Name, currentBH.LogPoints.Length, WaterDepth))

            Catch ex As Exception
                i = i


            End Try

        Next
        Console.WriteLine(String.Format(TextDecoder.Decode("", 59019), GS.CptRecords.Count))

    End Sub

    ''' <summary>
    ''' One BoringRecord is built per RunName with SPT points sorted by depth. The records are
    ''' appended to GS.SptRecords, which must already exist, or Add throws NullReferenceException.
    ''' </summary>
    Private Sub ImportSPTDataFromFHWA(ByVal BHStruct As FhwaProject, ByRef GS As ProjectModel)


        ' Group points by Borehole ID
        Dim BoreHoleGroup = BHStruct.SoilTests.GroupBy(Function(sp) sp.RunName)


        For Each Group In BoreHoleGroup

            'Create a new borehole using Borehole ID
            Dim currentBH As New SptAnalysis.BoringRecord()
            ' Unlike the CPT import, the group key is used untrimmed.
            currentBH.Name = Group.Key

            'Sort layers by depth
            Dim Layers = Group.OrderBy(Function(p) p.Depth).ToList()

            ReDim currentBH.Points(Layers.Count - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)


            'Fill SPT Points to the borehole
            For L = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                currentBH.Points(L) = New SptAnalysis.SPT_Point
                ' Depth is divided by a stored factor directly, without FieldConverter or a depth
                ' Ratio.
                currentBH.Points(L).Z = Layers(L).Depth / BinaryResources.GetDouble(86)
                currentBH.Points(L).SPT = Layers(L).PieceCount
                currentBH.Points(L).RQD = Layers(L).Rqd

                ' SPT1 and SPT2 fall back to PieceCount integer-divided (\) by a stored divisor.
                If Layers(L).FractureCount IsNot Nothing Then currentBH.Points(L).SPT1 = Layers(L).FractureCount.Value Else currentBH.Points(L).SPT1 = Layers(L).PieceCount \ BinaryResources.GetInt(2)
                If Layers(L).CoreLossCount IsNot Nothing Then currentBH.Points(L).SPT2 = Layers(L).CoreLossCount.Value Else currentBH.Points(L).SPT2 = Layers(L).PieceCount \ BinaryResources.GetInt(2)
                ' The SPT3 fallback takes whatever remains of PieceCount after SPT1 and SPT2, so
                ' in that case the three always sum to PieceCount.
                If Layers(L).WeatheringGrade IsNot Nothing Then currentBH.Points(L).SPT3 = Layers(L).WeatheringGrade.Value Else currentBH.Points(L).SPT3 = Layers(L).PieceCount - (currentBH.Points(L).SPT1 + currentBH.Points(L).SPT2)
            Next

            'Add borehole to general structure BH locations
            GS.SptRecords.Add(currentBH)
        Next
    End Sub


End Module
