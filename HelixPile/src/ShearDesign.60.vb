Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator


#Region "Class Function"

        ''' <summary>
        ''' Calculates the crack width for one face and appends each intermediate value to Report.
        ''' It reads the chosen first layer's geometry and scales lengths, areas and stresses into
        ''' the report units. It then finds the mean tensile strength, steel stress, effective
        ''' tension area and ratio, and a strain difference with a lower bound. The maximum spacing
        ''' times that strain, times a constant, gives the width. CrackOK is set by comparing the
        ''' width with Wk_Limit.
        ''' </summary>
        Public Function EC7_CrackWidth(ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef CS_Bot_Plate As SectionModule.ConcreteSection, ByRef Crack_EffectiveHeight_Depth As Boolean, ByVal TopDirection As Boolean, ByRef StressRatio As Double, ByRef FinalFile As ProjectInfoHelper.ProjectInfo2, ByRef LongTerm As Boolean, ByRef Report As String, ByRef CrackOK As Boolean, ByRef Steel As MaterialRoutines.Material) As Double
            Dim CrackWidth As Double
            Dim fc As Double
            Dim fy As Double
            Dim fcm As Double
            Dim fctm As Double
            Dim fct_eff As Double
            Dim Sigma_s As Double
#Region "Code Properties"
            Dim k1 As Double
            Dim k2 As Double
            Dim k3 As Double
            Dim k4 As Double
            Dim kt As Double
#End Region
            ' Both multipliers start from the same BinaryResources value. They are replaced only
            ' for other unit systems, where dfX6 scales stresses and moduli and dfL scales
            ' lengths, with areas scaled by dfL raised to a power.
            Dim FNDunit_Multipler_dfX6 As Double = BinaryResources.GetDouble(9)
            Dim FNDunit_Multipler_dfL As Double = BinaryResources.GetDouble(9)

            fc = CS_Bot_Plate.ConcreteStrength
            fy = CS_Bot_Plate.SteelYieldStrength

            Dim D_z_eHEIGHT_DEPTH As Double
            Dim dz As Double
            Dim d_eHHEIGHT_DEPTH As Double
            Dim RSfy As Double
            Dim Ac_EFF As Double
            Dim As_Steel As Double
            Dim Ecm As Double = CS_Bot_Plate.ElasticModulus
            Dim ES As Double = Steel.ElasticModulus
            Dim Rho_EFF As Double
            Dim ES_per_Ecm As Double
            Dim Strain_diff_A As Double
            Dim Phi As Double

#Region "Convert to mm"
            ' Geometry is read only when Crack_EffectiveHeight_Depth is False. When it is True,
            ' width, depths, cover, diameter and steel area all keep their default 0.
            If Not Crack_EffectiveHeight_Depth Then
                ' D_z_eHEIGHT_DEPTH holds the flange width, dz the height, RSfy the chosen layer's
                ' centre coordinate and d_eHHEIGHT_DEPTH = dz − RSfy. For example, height 0.3 with
                ' centre 0.05 gives 0.25, which becomes 250 once scaled by Span 1000.
                D_z_eHEIGHT_DEPTH = CS_Bot_Plate.FlangeWidth
                dz = CS_Bot_Plate.Height
                If TopDirection Then
                    RSfy = CS_Bot_Plate.RStop(BinaryResources.GetInt(1)).CentreCoord
                    As_Steel = CS_Bot_Plate.RStop(BinaryResources.GetInt(1)).SteelArea
                    Phi = CS_Bot_Plate.RStop(BinaryResources.GetInt(1)).Bar.Diameter
                Else
                    RSfy = CS_Bot_Plate.RSbot(BinaryResources.GetInt(1)).CentreCoord
                    As_Steel = CS_Bot_Plate.RSbot(BinaryResources.GetInt(1)).SteelArea
                    Phi = CS_Bot_Plate.RSbot(BinaryResources.GetInt(1)).Bar.Diameter
                End If
                d_eHHEIGHT_DEPTH = dz - RSfy
                D_z_eHEIGHT_DEPTH *= FinalFile.Span
                d_eHHEIGHT_DEPTH *= FinalFile.Span
                dz *= FinalFile.Span
                RSfy *= FinalFile.Span
                Phi *= FinalFile.Span
                ' Lengths are multiplied by Span once. Steel area is multiplied by Span raised to
                ' a BinaryResources power, so it scales consistently with the lengths.
                As_Steel *= FinalFile.Span ^ BinaryResources.GetDouble(DepthDivisor)
            End If
#End Region

            If FinalFile.UnitSystem <> BinaryResources.GetInt(3) Then
                ' Each factor is the ratio of the MaterialTable entry for the current UnitSystem
                ' to a fixed entry. The d column is used for stresses and moduli, and the L column
                ' for lengths.
                FNDunit_Multipler_dfX6 = UnitConversions.MaterialTable(FinalFile.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
                FNDunit_Multipler_dfL = UnitConversions.MaterialTable(FinalFile.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L
                Ecm *= FNDunit_Multipler_dfX6
                ES *= FNDunit_Multipler_dfX6
                fc *= FNDunit_Multipler_dfX6
                fy *= FNDunit_Multipler_dfX6
                D_z_eHEIGHT_DEPTH *= FNDunit_Multipler_dfL
                d_eHHEIGHT_DEPTH *= FNDunit_Multipler_dfL
                dz *= FNDunit_Multipler_dfL
                RSfy *= FNDunit_Multipler_dfL
                Phi *= FNDunit_Multipler_dfL
                As_Steel *= FNDunit_Multipler_dfL ^ BinaryResources.GetDouble(DepthDivisor)
            End If

            Dim Sr_max As Double
            Dim Wk_Limit As Double
            Dim Crack_ME As String = ""

            Crack_ME = Crack_ME & TextDecoder.Decode("", 62244) & D_z_eHEIGHT_DEPTH & TextDecoder.Decode("", 57897)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 60867) & d_eHHEIGHT_DEPTH & TextDecoder.Decode("", 57897)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 59393) & dz & TextDecoder.Decode("", 57897)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 62396) & RSfy & TextDecoder.Decode("", 57897)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 61465) & Phi & TextDecoder.Decode("", 57897)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 63011) & As_Steel & TextDecoder.Decode("", 59727)

            ' fcm is fc plus a fixed BinaryResources offset and is used both in the report and in
            ' the upper-strength formula.
            fcm = fc + BinaryResources.GetDouble(93)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 61360) & fcm & TextDecoder.Decode("", 62660)

            ' The strength fc is compared with a BinaryResources limit. At or below it, fctm is a
            ' constant times fc raised to a power; above it, fctm uses the logarithm of a constant
            ' plus fcm over a divisor. Either way fct_eff takes the same value.
            If fc <= BinaryResources.GetDouble(87) Then
                fctm = BinaryResources.GetDouble(5) * fc ^ BinaryResources.GetDouble(431)
                Crack_ME = Crack_ME & TextDecoder.Decode("", 63520) & fctm & TextDecoder.Decode("", 58307)
            Else
                fctm = BinaryResources.GetDouble(IndexNineteen) * Math.Log(BinaryResources.GetDouble(9) + fcm / BinaryResources.GetDouble(85))
                Crack_ME = Crack_ME & TextDecoder.Decode("", 59240) & fctm & TextDecoder.Decode("", 58750)
            End If
            fct_eff = fctm
            Crack_ME &= TextDecoder.Decode("", 60371)

            ' For example, StressRatio 0.6, SteelAreaFactor 1.0 and fy 500 give a steel stress of
            ' 300 in the converted units.
            Sigma_s = StressRatio * Code.SteelAreaFactor * fy
            Crack_ME = Crack_ME & TextDecoder.Decode("", 59034) & Sigma_s & TextDecoder.Decode("", 60274)

            ' Because dz − d_eHHEIGHT_DEPTH equals RSfy, this is a BinaryResources factor times
            ' width times the layer's centre distance. Width 1000 and RSfy 50 give 50,000 times
            ' that factor.
            Ac_EFF = BinaryResources.GetDouble(101) * D_z_eHEIGHT_DEPTH * (dz - d_eHHEIGHT_DEPTH)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 62593) & Ac_EFF & TextDecoder.Decode("", 58236)

            ' This is steel area over effective area; 500 over 50,000 gives 0.01. A small ratio
            ' increases both the strain reduction term and the spacing term below.
            Rho_EFF = As_Steel / Ac_EFF
            Crack_ME = Crack_ME & TextDecoder.Decode("", 60778) & Rho_EFF & TextDecoder.Decode("", 57573)

            ES_per_Ecm = ES / Ecm
            Crack_ME = Crack_ME & TextDecoder.Decode("", 60896) & ES_per_Ecm & TextDecoder.Decode("", 57973)

            ' LongTerm chooses the Code's long-term or short-term kt. Only the label text after
            ' the value differs between the two report lines.
            If LongTerm Then
                kt = Code.LongTermStress
                Crack_ME = Crack_ME & TextDecoder.Decode("", 62307) & kt & TextDecoder.Decode("", 58794)
            Else
                kt = Code.ShortTermStress
                Crack_ME = Crack_ME & TextDecoder.Decode("", 62307) & kt & TextDecoder.Decode("", 58920)
            End If
            Crack_ME &= TextDecoder.Decode("", 57573)

            ' The steel stress is reduced by kt × fct_eff / Rho_EFF × (a constant plus Es/Ecm ×
            ' Rho_EFF), and the result is divided by Es.
            Strain_diff_A = (Sigma_s - kt * fct_eff / Rho_EFF * (BinaryResources.GetDouble(9) + ES_per_Ecm * Rho_EFF)) / ES
            Crack_ME &= TextDecoder.Decode("", 62623)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 59810) & Strain_diff_A & TextDecoder.Decode("", 57573)

            ' The lower bound is a BinaryResources factor times σs/Es. When the first strain is
            ' smaller it is raised to this bound and reported again with the new value.
            Dim Strain_diff_B As Double = BinaryResources.GetDouble(111) * Sigma_s / ES
            Crack_ME = Crack_ME & TextDecoder.Decode("", 57679) & Strain_diff_B & TextDecoder.Decode("", 57573)

            If Strain_diff_A < Strain_diff_B Then
                Strain_diff_A = Strain_diff_B
                Crack_ME = Crack_ME & TextDecoder.Decode("", 59810) & Strain_diff_A & TextDecoder.Decode("", 57573)
            End If
            Crack_ME &= TextDecoder.Decode("", 57573)

            k1 = Code.ShrinkageK1
            k2 = Code.ShrinkageK2
            k3 = Code.ShrinkageK3
            k4 = Code.ShrinkageK4
            Crack_ME = Crack_ME & TextDecoder.Decode("", 63637) & k1 & TextDecoder.Decode("", 57573)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 62759) & k2 & TextDecoder.Decode("", 57573)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 60004) & k3 & TextDecoder.Decode("", 57573)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 59650) & k4 & TextDecoder.Decode("", 57573)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 57896) & RSfy & TextDecoder.Decode("", 63549)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 57484) & Phi & TextDecoder.Decode("", 58768)

#Region "Find Crack Width"
            ' For example, k3 3.4, RSfy 50, k1 0.8, k2 0.5, k4 0.425, Phi 16 and Rho_EFF 0.01 give
            ' 170 + 272 = 442.
            Sr_max = k3 * RSfy + k1 * k2 * k4 * Phi / Rho_EFF
            Crack_ME = Crack_ME & TextDecoder.Decode("", 59522) & Sr_max & TextDecoder.Decode("", 58768)

            ' Sr_max 442 with a strain of 0.0009 gives 0.3978 before the fixed BinaryResources
            ' multiplier is applied.
            CrackWidth = Sr_max * Strain_diff_A
            CrackWidth *= BinaryResources.GetDouble(86)
            Crack_ME = Crack_ME & TextDecoder.Decode("", 61830) & CrackWidth & TextDecoder.Decode("", 60015)
#End Region

            ' The comparison is less-than-or-equal, so a width exactly at Wk_Limit still sets
            ' CrackOK from the passing branch.
            If CrackWidth <= Wk_Limit Then
                CrackOK = BinaryResources.GetInt(0) <> 0
                Crack_ME = Crack_ME & TextDecoder.Decode("", 61742) & Wk_Limit & TextDecoder.Decode("", 62237)
            Else
                CrackOK = BinaryResources.GetInt(1) <> 0
                Crack_ME = Crack_ME & TextDecoder.Decode("", 60052) & Wk_Limit & TextDecoder.Decode("", 61446)
            End If

            ' Crack_ME is appended to the caller's Report rather than replacing it, so repeated
            ' calls build up their text.
            Report = Report & Crack_ME
            Return CrackWidth
        End Function

        ''' <summary>
        ''' Builds a fire-reduced copy of the section. Height drops by the thickness loss for
        ''' FireTime and the Area is rescaled. The exposed face's rebar centres move by the same
        ''' loss. SteelStrengthRatio receives the strength ratio for the hottest exposed layer, and
        ''' the reduced geometry is returned as NewSection.
        ''' </summary>
        Public Function EC2_Fire_SimplifiedReducedSectionRECT(ByRef FireTime As Double, ByRef OriginalSection As SectionModule.ConcreteSection, ByRef FinalFile As ProjectInfoHelper.ProjectInfo2, ByVal BottomExposed As Boolean, ByRef SteelStrengthRatio As Double) As SectionModule.ConcreteSection
            Dim ThicknessLoss As Double = EC2_SlabThicknessLoss(FireTime, OriginalSection.Height, FinalFile)
            Dim NewSection As SectionModule.ConcreteSection
            Dim MaxTemperature As Double

            NewSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            OriginalSection.Copy(NewSection)
            NewSection.Height = NewSection.Height - ThicknessLoss
            NewSection.Area *= OriginalSection.Area * NewSection.Height / OriginalSection.Height

            ' MaxTemperature starts from a BinaryResources value. If the exposed face has no rebar
            ' groups, the strength ratio comes from that starting value.
            MaxTemperature = BinaryResources.GetDouble(8)
            If BottomExposed Then
                For Each RS As SectionModule.RebarGroup In NewSection.RSbot
                    ' The temperature is read before CentreCoord is shifted, so each layer's
                    ' temperature uses its original distance from the face.
                    MaxTemperature = Math.Max(EC2_TemperatureProfileSlabCelcius(FireTime, RS.CentreCoord, FinalFile), MaxTemperature)
                    RS.CentreCoord -= ThicknessLoss
                Next
            Else
                For Each RS As SectionModule.RebarGroup In NewSection.RStop
                    MaxTemperature = Math.Max(EC2_TemperatureProfileSlabCelcius(FireTime, RS.CentreCoord, FinalFile), MaxTemperature)
                    RS.CentreCoord -= ThicknessLoss
                Next
            End If

            SteelStrengthRatio = EC2_SteelStrengthAtTemperatureRatio(MaxTemperature)
            Return NewSection
        End Function

        ''' <summary>
        ''' Returns the thickness lost after FireTime, looking up the loss curves at the slab depth
        ''' capped at MaxDepth. Times at or beyond the outer bounds use a single curve with a
        ''' fallback when the lookup fails. Times in between use two bracketing curves and pass both
        ''' losses to Find_VALinBetweenX with their times.
        ''' </summary>
        Public Function EC2_SlabThicknessLoss(ByRef FireTime As Double, ByRef Thickness As Double, ByRef FinalFile As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ThicknessLoss As Double
            Dim MaxDepth As Double

            ' MaxDepth is a fixed constant for one unit system and a constant times Scale
            ' otherwise. CheckDepth is the smaller of MaxDepth and Thickness, so thick slabs are
            ' read at the cap.
            If FinalFile.UnitSystem = BinaryResources.GetInt(0) Then
                MaxDepth = BinaryResources.GetDouble(1892)
            Else
                MaxDepth = BinaryResources.GetDouble(5) * FinalFile.Scale
            End If

            Dim CheckDepth As Double = Math.Min(MaxDepth, Thickness)
            Dim CurveUpper As New List(Of GraphDrawing2.DataPoint)
            Dim CurveLower As New List(Of GraphDrawing2.DataPoint)
            Dim LossValue As Double
            Dim TimeUpper As Double
            Dim TimeLower As Double
            Dim LossUpper As Double
            Dim LossLower As Double
            Dim StartIndex As Integer

            If FireTime >= BinaryResources.GetDouble(802) Then
                CurveUpper = EC2_SlabsReduceT240(FinalFile)
                StartIndex = BinaryResources.GetInt(1)
                ' If the lookup fails at the upper time bound, the loss falls back to a
                ' BinaryResources fraction of the full Thickness. At the lower bound the fallback
                ' is a fixed value instead.
                If GeometryHelpers.Find_VALatX(CurveUpper, CheckDepth, LossValue, StartIndex) Then
                    ThicknessLoss = LossValue
                Else
                    ThicknessLoss = BinaryResources.GetDouble(247) * Thickness
                End If
            ElseIf FireTime <= BinaryResources.GetDouble(195) Then
                CurveUpper = EC2_SlabsReduceT30(FinalFile)
                StartIndex = BinaryResources.GetInt(1)
                If GeometryHelpers.Find_VALatX(CurveUpper, CheckDepth, LossValue, StartIndex) Then
                    ThicknessLoss = LossValue
                Else
                    ThicknessLoss = BinaryResources.GetDouble(8)
                End If
            Else
                ' Each band includes its lower time and excludes its upper one. A FireTime equal
                ' to a band boundary therefore uses the pair of curves for which it is the lower
                ' time.
                If FireTime < BinaryResources.GetDouble(802) And FireTime >= BinaryResources.GetDouble(90) Then
                    TimeUpper = BinaryResources.GetDouble(802)
                    TimeLower = BinaryResources.GetDouble(90)
                    CurveUpper = EC2_SlabsReduceT240(FinalFile)
                    CurveLower = EC2_SlabsReduceT180(FinalFile)
                End If
                If FireTime < BinaryResources.GetDouble(90) And FireTime >= BinaryResources.GetDouble(99) Then
                    TimeUpper = BinaryResources.GetDouble(90)
                    TimeLower = BinaryResources.GetDouble(99)
                    CurveUpper = EC2_SlabsReduceT180(FinalFile)
                    CurveLower = EC2_SlabsReduceT120(FinalFile)
                End If
                If FireTime < BinaryResources.GetDouble(99) And FireTime >= BinaryResources.GetDouble(198) Then
                    TimeUpper = BinaryResources.GetDouble(99)
                    TimeLower = BinaryResources.GetDouble(198)
                    CurveUpper = EC2_SlabsReduceT120(FinalFile)
                    CurveLower = EC2_SlabsReduceT90(FinalFile)
                End If
                If FireTime < BinaryResources.GetDouble(198) And FireTime >= BinaryResources.GetDouble(98) Then
                    TimeUpper = BinaryResources.GetDouble(198)
                    TimeLower = BinaryResources.GetDouble(98)
                    CurveUpper = EC2_SlabsReduceT90(FinalFile)
                    CurveLower = EC2_SlabsReduceT60(FinalFile)
                End If
                If FireTime < BinaryResources.GetDouble(98) And FireTime >= BinaryResources.GetDouble(195) Then
                    TimeUpper = BinaryResources.GetDouble(98)
                    TimeLower = BinaryResources.GetDouble(195)
                    CurveUpper = EC2_SlabsReduceT60(FinalFile)
                    CurveLower = EC2_SlabsReduceT30(FinalFile)
                End If

                ' StartIndex is reset before each lookup so the two curve searches start from the
                ' same index, whatever the previous call did with it. Only these interpolating
                ' lookups ignore Find_VALatX's result.
                StartIndex = BinaryResources.GetInt(1)
                GeometryHelpers.Find_VALatX(CurveUpper, CheckDepth, LossUpper, StartIndex)
                StartIndex = BinaryResources.GetInt(1)
                GeometryHelpers.Find_VALatX(CurveLower, CheckDepth, LossLower, StartIndex)
                LossValue = GeometryHelpers.Find_VALinBetweenX(FireTime, TimeUpper, LossUpper, TimeLower, LossLower)
                ThicknessLoss = LossValue
            End If

            Return ThicknessLoss
        End Function

        ''' <summary>
        ''' Returns a new list of depth (X) and loss (Y) points; the lookups search X with
        ''' CheckDepth and read Y. Both coordinates use the same Factor: a fixed constant for one
        ''' unit system, otherwise a constant times Span. This curve has 12 points, and its last X
        ''' matches the last X of the other curves.
        ''' </summary>
        Public Function EC2_SlabsReduceT240(ByRef FinalFile As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim Points As New List(Of GraphDrawing2.DataPoint)
            Dim Factor As Double = BinaryResources.GetDouble(241)
            If FinalFile.UnitSystem = BinaryResources.GetInt(0) Then
                Factor = BinaryResources.GetDouble(1893)
            Else
                Factor *= FinalFile.Span
            End If
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1894) * Factor, .Y = BinaryResources.GetDouble(1895) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1896) * Factor, .Y = BinaryResources.GetDouble(1897) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1898) * Factor, .Y = BinaryResources.GetDouble(1899) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1900) * Factor, .Y = BinaryResources.GetDouble(359) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1901) * Factor, .Y = BinaryResources.GetDouble(1902) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1903) * Factor, .Y = BinaryResources.GetDouble(1904) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1905) * Factor, .Y = BinaryResources.GetDouble(1906) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1907) * Factor, .Y = BinaryResources.GetDouble(1908) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1909) * Factor, .Y = BinaryResources.GetDouble(1910) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1911) * Factor, .Y = BinaryResources.GetDouble(1912) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1913) * Factor, .Y = BinaryResources.GetDouble(1914) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * Factor, .Y = BinaryResources.GetDouble(1915) * Factor})
            Return Points
        End Function

        ''' <summary>
        ''' This curve has the same layout and scaling as the other loss curves but 11 points. Its
        ''' final depth uses the same BinaryResources entry as the others, so all curves end at one
        ''' common depth.
        ''' </summary>
        Public Function EC2_SlabsReduceT180(ByRef FinalFile As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim Points As New List(Of GraphDrawing2.DataPoint)
            Dim Factor As Double = BinaryResources.GetDouble(241)
            If FinalFile.UnitSystem = BinaryResources.GetInt(0) Then
                Factor = BinaryResources.GetDouble(1893)
            Else
                Factor *= FinalFile.Span
            End If
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1916) * Factor, .Y = BinaryResources.GetDouble(1917) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1918) * Factor, .Y = BinaryResources.GetDouble(1919) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1920) * Factor, .Y = BinaryResources.GetDouble(1921) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1922) * Factor, .Y = BinaryResources.GetDouble(1923) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1924) * Factor, .Y = BinaryResources.GetDouble(1925) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1926) * Factor, .Y = BinaryResources.GetDouble(1927) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1928) * Factor, .Y = BinaryResources.GetDouble(1929) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1930) * Factor, .Y = BinaryResources.GetDouble(1931) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1932) * Factor, .Y = BinaryResources.GetDouble(1933) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1934) * Factor, .Y = BinaryResources.GetDouble(1935) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * Factor, .Y = BinaryResources.GetDouble(1936) * Factor})
            Return Points
        End Function

        ''' <summary>
        ''' This curve has 10 points with the same Factor scaling. Like the other curves, it is
        ''' rebuilt on every call, so callers may modify the returned list freely.
        ''' </summary>
        Public Function EC2_SlabsReduceT120(ByRef FinalFile As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim Points As New List(Of GraphDrawing2.DataPoint)
            Dim Factor As Double = BinaryResources.GetDouble(241)
            If FinalFile.UnitSystem = BinaryResources.GetInt(0) Then
                Factor = BinaryResources.GetDouble(1893)
            Else
                Factor *= FinalFile.Span
            End If
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1937) * Factor, .Y = BinaryResources.GetDouble(1938) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1939) * Factor, .Y = BinaryResources.GetDouble(1940) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1941) * Factor, .Y = BinaryResources.GetDouble(1942) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1943) * Factor, .Y = BinaryResources.GetDouble(1944) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1945) * Factor, .Y = BinaryResources.GetDouble(1946) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1947) * Factor, .Y = BinaryResources.GetDouble(1948) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1949) * Factor, .Y = BinaryResources.GetDouble(1950) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1951) * Factor, .Y = BinaryResources.GetDouble(1952) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1953) * Factor, .Y = BinaryResources.GetDouble(1954) * Factor})
            Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * Factor, .Y = BinaryResources.GetDouble(1955) * Factor})
            Return Points
        End Function
#End Region

    End Class

End Module
