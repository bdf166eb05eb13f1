''' <summary>
''' Estimates tunnel and station construction costs and stores the settings that feed those
''' estimates. CostSettings keeps cost options and weights, writes them to XML and reads them back
''' by matching the same decoded element names. Tunnel cost starts at CostTunnel2008, which picks a
''' tunnel family and then a construction method. Each method computes a high and a low curve for
''' the size and interpolates between them at a curve position. Station cost takes a wall and a
''' boring from the project, fills a CostResult with wall and excavation quantities through
''' CostReports and CostStatics, and combines two of its factors.
''' </summary>
Module TunnelCostLibrary

    Public Class CostSettings

#Region "Constants"

        'AnalysisType
        Public Const AnalysisKindUnset As Integer = 0
        ''' <summary>
        ''' Each kind is a plain integer, so AnalysisType can hold any value; nothing in this class
        ''' checks it against these constants.
        ''' </summary>
        Public Const AnalysisKindSeismic As Integer = 1
        Public Const AnalysisKindStatic As Integer = 2
        Public Const AnalysisKindDynamic As Integer = 3
        Public Const AnalysisKindCustom As Integer = 4

        ''' <summary>
        ''' The values 0 to 3 are the same integers that the TunnelType Select Case in
        ''' CostTunnel2008 tests.
        ''' </summary>
        Public Const TunnelOptionZero As Integer = 0
        Public Const TunnelOptionOne As Integer = 1
        Public Const TunnelOptionTwo As Integer = 2
        Public Const TunnelOptionThree As Integer = 3

        Public Const CurveMethodDefault As Integer = 1

        Public Const LocationMethodZero As Integer = 0
        Public Const LocationMethodOne As Integer = 1

        Public Const CostMultiplierZero As Integer = 0
        Public Const CostMultiplierOne As Integer = 1

#End Region

#Region "Properties"

        ''' <summary>
        ''' Defaults for the fields below come from BinaryResources when a CostSettings is created;
        ''' ReadXML then overwrites only the fields whose elements it finds.
        ''' </summary>
        Public AnalysisType As Integer = BinaryResources.GetInt(1)
        Public CostCurveSelectionMethod As Integer = BinaryResources.GetInt(1)

        Public CostCurveUser As Double = BinaryResources.GetDouble(373)

        ''' <summary>
        ''' CostTunnelPerUnitLengthBase scales by this field, while CostCurveForTunnel uses its own
        ''' parameter of the same name instead.
        ''' </summary>
        Public InflationFactor As Double = BinaryResources.GetDouble(83)

        ''' <summary>
        ''' CostCurveForTunnel takes its geology and location weights as parameters rather than
        ''' reading these fields, so callers must pass them in.
        ''' </summary>
        Public WeighFactorGeology As Double = BinaryResources.GetDouble(103)
        Public WeighFactorMaterialCost As Double = BinaryResources.GetDouble(286)
        Public WeighFactorLaborEquipmentCost As Double = BinaryResources.GetDouble(17)

        ''' <summary>
        ''' Stored and serialized with the other settings; no cost function in this class reads it.
        ''' </summary>
        Public LocationCostMethod As Integer = BinaryResources.GetInt(1)
        Public LocationCostMultiplier As Double = BinaryResources.GetDouble(9)

#End Region

#Region "IO"

        ''' <summary>
        ''' Writes one element named GENNAME with ID as an attribute and one child element per
        ''' setting. Numbers are converted to text implicitly, so the output follows the current
        ''' culture's number format.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58125), ID)
            ' Every child name here must match the decoded name the same field uses in ReadXML, or
            ' the value will not load back.
            w.WriteElementString(TextDecoder.Decode("", 58388), AnalysisType)
            w.WriteElementString(TextDecoder.Decode("", 63020), CostCurveSelectionMethod)
            w.WriteElementString(TextDecoder.Decode("", 63245), CostCurveUser)
            w.WriteElementString(TextDecoder.Decode("", 62143), InflationFactor)
            w.WriteElementString(TextDecoder.Decode("", 60631), WeighFactorGeology)
            w.WriteElementString(TextDecoder.Decode("", 61936), WeighFactorMaterialCost)
            w.WriteElementString(TextDecoder.Decode("", 59911), WeighFactorLaborEquipmentCost)
            w.WriteElementString(TextDecoder.Decode("", 58514), LocationCostMethod)
            w.WriteElementString(TextDecoder.Decode("", 59116), LocationCostMultiplier)
            ' Closes the GENNAME element; the caller owns the writer and must flush or close it.
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Expects the child nodes of a settings element and ignores the ID attribute. Nodes with
        ''' unknown names are skipped, and fields whose node is missing keep their current value.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As System.Xml.XmlNodeList)
            For Each xmlS As System.Xml.XmlNode In Nodes
                ' LocalName ignores any namespace prefix, so prefixed elements still match.
                Dim NodeName As String = xmlS.LocalName
                Select Case NodeName
                    Case TextDecoder.Decode("", 58388)
                        ' InnerText is converted to the field's type implicitly; text that cannot
                        ' be parsed in the current culture throws an InvalidCastException and
                        ' stops the loop, leaving earlier fields already set.
                        AnalysisType = xmlS.InnerText
                    Case TextDecoder.Decode("", 63020)
                        CostCurveSelectionMethod = xmlS.InnerText
                    Case TextDecoder.Decode("", 63245)
                        CostCurveUser = xmlS.InnerText
                    Case TextDecoder.Decode("", 62143)
                        InflationFactor = xmlS.InnerText
                    Case TextDecoder.Decode("", 60631)
                        WeighFactorGeology = xmlS.InnerText
                    Case TextDecoder.Decode("", 61936)
                        WeighFactorMaterialCost = xmlS.InnerText
                    Case TextDecoder.Decode("", 59911)
                        WeighFactorLaborEquipmentCost = xmlS.InnerText
                    Case TextDecoder.Decode("", 58514)
                        LocationCostMethod = xmlS.InnerText
                    Case TextDecoder.Decode("", 59116)
                        LocationCostMultiplier = xmlS.InnerText
                End Select
            Next xmlS
        End Sub

#End Region

#Region "Cost Function"

        ''' <summary>
        ''' Converts the size to the curves' unit when needed, takes the base cost from
        ''' CostTunnel2008, scales it by a resource factor and by this instance's InflationFactor,
        ''' and converts the result back to a per-unit-length value in the project's units.
        ''' </summary>
        Public Function CostTunnelPerUnitLengthBase(ByRef TunnelSize As Double,
                                                    ByRef TunnelType As Integer,
                                                    ByRef ConstructionType As Integer,
                                                    ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2,
                                                    Optional SumpThickness As Double = 75) As Double

            ' A copy is used because TunnelSize is passed ByRef; converting it in place would
            ' change the caller's variable.
            Dim Answer As Double = TunnelSize

            If GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then Answer *= BinaryResources.GetDouble(448) 'meters to feet

            ' SumpThickness is passed through as CostTunnel2008's CurveRange, which sets the point
            ' between the low and high curves.
            Dim Cost As Double = CostTunnel2008(Answer, ConstructionType, TunnelType, SumpThickness) * BinaryResources.GetDouble(86)
            Cost *= Me.InflationFactor

            ' The cost is computed per foot, so multiplying by the feet-per-meter factor gives the
            ' cost per meter.
            If GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then Cost *= BinaryResources.GetDouble(448) 'to per meter
            Return Cost
        End Function

        ''' <summary>
        ''' Selects the tunnel family by TunnelType and returns that family's cost for the size. For
        ''' example, TunnelType 1 goes to the water functions with the given construction type and
        ''' CurveRange.
        ''' </summary>
        Public Shared Function CostTunnel2008(ByRef TunnelSize As Double,
                                              ByRef TunnelType As Integer,
                                              ByRef ConstructionType As Integer,
                                              Optional ByRef CurveRange As Double = 75) As Double


            Select Case TunnelType

                Case 0 'Subway tunnel
                    Return CostSubwayTunnels2008dollars(TunnelSize, ConstructionType, CurveRange)

                Case 2 'Highway Tunnel
                    Return CosthighwayTunnels2008dollars(TunnelSize, ConstructionType, CurveRange)

                Case 1 'Water
                    Return CostWaterTunnels2008dollars(TunnelSize, ConstructionType, CurveRange)

                Case 3 'Micro tunnel
                    ' The micro family ignores construction type and, here, takes a fixed resource
                    ' value as the curve position, so the CurveRange passed in does not affect
                    ' micro tunnels.
                    Return CostMicroTunnels2008dollars(TunnelSize, CurveRange, BinaryResources.GetDouble(324))

                ' An unknown TunnelType returns a fixed resource value instead of raising an
                ' error.
                Case Else
                    Return BinaryResources.GetDouble(3)
            End Select
        End Function

        ''' <summary>
        ''' Selects a water-tunnel construction method: 0 conventional, 1 mixed, 2 TBM hard rock, 3
        ''' TBM soft ground. Any other value returns -1, so callers get a negative cost rather than
        ''' an exception.
        ''' </summary>
        Public Shared Function CostWaterTunnels2008dollars(ByRef TunnelSize As Double, ByRef ConstructionType As Integer, Optional CurveRange As Double = 100) As Object
            Select Case ConstructionType

                Case 0
                    Return CostWaterTunnels2008dollars_Conventional(TunnelSize, CurveRange)

                Case 1
                    Return CostWaterTunnels2008dollars_Mixed(TunnelSize, CurveRange)

                Case 2
                    Return CostWaterTunnels2008dollars_TBM_HardRock(TunnelSize, CurveRange)

                Case 3
                    Return CostWaterTunnels2008dollars_TBM_SoftGround(TunnelSize, CurveRange)

                Case Else
                    Return -1
            End Select
        End Function

        ''' <summary>
        ''' Every band function follows this pattern: result = Low + (High - Low) * CurveRange / D.
        ''' CurveRange 0 gives the low curve and CurveRange equal to D gives the high curve. Values
        ''' outside that range extrapolate past either curve, because nothing clamps them.
        ''' </summary>
        Public Shared Function CostWaterTunnels2008dollars_Mixed(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostWaterTunnels2008dollars_HighMixed(TunnelSize)
            Dim Low As Double = CostWaterTunnels2008dollars_LowMixed(TunnelSize)

            ' The Object return type boxes the Double; the Double-typed callers convert it back
            ' implicitly.
            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        Public Shared Function CostWaterTunnels2008dollars_HighMixed(ByRef TunnelSize As Double) As Double
            'TYPE A
            Return (BinaryResources.GetDouble(245) + TunnelSize * BinaryResources.GetDouble(3100) / BinaryResources.GetDouble(3101))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_LowMixed(ByRef TunnelSize As Double) As Double
            'TYPE D
            Return (BinaryResources.GetDouble(60) + TunnelSize * BinaryResources.GetDouble(97) / BinaryResources.GetDouble(3102))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_Conventional(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostWaterTunnels2008dollars_HighConventional(TunnelSize)
            Dim Low As Double = CostWaterTunnels2008dollars_LowConventional(TunnelSize)
            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        Public Shared Function CostWaterTunnels2008dollars_HighConventional(ByRef TunnelSize As Double) As Double
            'TYPE C
            Return (BinaryResources.GetDouble(629) + TunnelSize * BinaryResources.GetDouble(3103) / BinaryResources.GetDouble(3104))
        End Function
        Public Shared Function CostWaterTunnels2008dollars_LowConventional(ByRef TunnelSize As Double) As Double
            'TYPE B
            Return (BinaryResources.GetDouble(83) + TunnelSize * BinaryResources.GetDouble(864) / BinaryResources.GetDouble(3102))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_TBM_SoftGround(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostWaterTunnels2008dollars_TBM_SoftGroundHigh(TunnelSize)
            Dim Low As Double = CostWaterTunnels2008dollars_TBM_SoftGroundLow(TunnelSize)
            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        ''' <summary>
        ''' No return type is declared, so this returns Object, and the band function converts it to
        ''' Double when assigning High.
        ''' </summary>
        Public Shared Function CostWaterTunnels2008dollars_TBM_SoftGroundHigh(ByRef TunnelSize As Double)
            'TYPE F
            Return (BinaryResources.GetDouble(3105) * TunnelSize ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(3106) * TunnelSize ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(3107) * TunnelSize ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(3108) * TunnelSize + BinaryResources.GetDouble(3109))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_TBM_SoftGroundLow(ByRef TunnelSize As Double)
            'TYPE E
            Return (BinaryResources.GetDouble(3110) * TunnelSize ^ BinaryResources.GetDouble(1034) + BinaryResources.GetDouble(3111) * TunnelSize - BinaryResources.GetDouble(3112))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_TBM_HardRock(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostWaterTunnels2008dollars_TBM_HardRockHigh(TunnelSize)
            Dim Low As Double = CostWaterTunnels2008dollars_TBM_HardRockLow(TunnelSize)
            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        ''' <summary>
        ''' An exponential curve in the size; it stays positive whenever its coefficient is
        ''' positive, even for size zero.
        ''' </summary>
        Public Shared Function CostWaterTunnels2008dollars_TBM_HardRockLow(ByRef TunnelSize As Double) As Double
            'TYPE H
            Return (BinaryResources.GetDouble(3113) * Math.Exp(BinaryResources.GetDouble(3114) * TunnelSize))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_TBM_HardRockHigh(ByRef TunnelSize As Double) As Double
            'TYPE G
            Return (BinaryResources.GetDouble(3115) * TunnelSize ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(3116) * TunnelSize - BinaryResources.GetDouble(1832))
        End Function

        ''' <summary>
        ''' Uses the same low/high interpolation as the other water methods, but with the micro
        ''' curves below.
        ''' </summary>
        Public Shared Function CostWaterTunnels2008dollars_MicroTunnel(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostWaterTunnels2008dollars_MicroHigh(TunnelSize)
            Dim Low As Double = CostWaterTunnels2008dollars_MicroLow(TunnelSize)
            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        Public Shared Function CostWaterTunnels2008dollars_MicroLow(ByRef TunnelSize As Double)
            'TYPE J
            Return (BinaryResources.GetDouble(4) + BinaryResources.GetDouble(100) * TunnelSize / BinaryResources.GetDouble(890))
        End Function

        Public Shared Function CostWaterTunnels2008dollars_MicroHigh(ByRef TunnelSize As Double)
            'TYPE I
            Return (BinaryResources.GetDouble(617) + BinaryResources.GetDouble(3117) * TunnelSize / BinaryResources.GetDouble(890))
        End Function

        ''' <summary>
        ''' Subway dispatch uses the same construction codes as the water dispatch (0 to 3), and any
        ''' other code also returns -1.
        ''' </summary>
        Public Shared Function CostSubwayTunnels2008dollars(ByRef TunnelSize As Double, ByRef ConstructionType As Integer, Optional CurveRange As Double = 100) As Object

            Select Case ConstructionType

                Case 0
                    Return CostSubwayTunnels2008dollars_Conventional(TunnelSize, CurveRange)

                Case 1
                    Return CostSubwayTunnels2008dollars_Mixed(TunnelSize, CurveRange)

                Case 2
                    Return CostSubwayTunnels2008dollars_TBM_Hard(TunnelSize, CurveRange)

                Case 3
                    Return CostSubwayTunnels2008dollars_TBM_Soft(TunnelSize, CurveRange)

                Case Else
                    Return -1
            End Select

        End Function

        Public Shared Function CostSubwayTunnels2008dollars_Mixed(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object

            Dim High As Double = CostSubwayTunnels2008dollars_MixedHigh(TunnelSize)
            Dim Low As Double = CostSubwayTunnels2008dollars_MixedLow(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)

        End Function

        ''' <summary>
        ''' A polynomial in the size with resource-driven exponents; it is not floored, so its sign
        ''' depends on the coefficients at the given size.
        ''' </summary>
        Public Shared Function CostSubwayTunnels2008dollars_MixedLow(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(3118) * TunnelSize ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(3119) * TunnelSize + BinaryResources.GetDouble(3120))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_MixedHigh(ByRef TunnelSize As Double) As Double
            ' Math.Max puts a floor under the high mixed curve, so very small sizes cannot drive
            ' it below that resource value.
            Return Math.Max((BinaryResources.GetDouble(3121) * TunnelSize ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(3122) * TunnelSize ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(3123) * TunnelSize - BinaryResources.GetDouble(3124)), BinaryResources.GetDouble(450))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_Conventional(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostSubwayTunnels2008dollars_ConventionalHigh(TunnelSize)
            Dim Low As Double = CostSubwayTunnels2008dollars_ConventionalLow(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)

        End Function

        Public Shared Function CostSubwayTunnels2008dollars_ConventionalHigh(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(96) + BinaryResources.GetDouble(288) * TunnelSize / BinaryResources.GetDouble(420))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_ConventionalLow(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(307) + BinaryResources.GetDouble(878) * TunnelSize / BinaryResources.GetDouble(3125))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_TBM_Hard(ByRef TunnelSize As Double, Optional CurveRange As Double = 100) As Object
            Dim High As Double = CostSubwayTunnels2008dollars_TBM_HardHigh(TunnelSize)
            Dim Low As Double = CostSubwayTunnels2008dollars_TBM_HardLow(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        ''' <summary>
        ''' The high and low TBM hard-rock curves share the same floor value, so below some size
        ''' both reach the floor and the band collapses to that value.
        ''' </summary>
        Public Shared Function CostSubwayTunnels2008dollars_TBM_HardHigh(ByRef TunnelSize As Double) As Double
            Return Math.Max((BinaryResources.GetDouble(3126) * TunnelSize ^ BinaryResources.GetDouble(3127)), BinaryResources.GetDouble(93))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_TBM_HardLow(ByRef TunnelSize As Double) As Double
            Return Math.Max((BinaryResources.GetDouble(3128) * TunnelSize ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(3129) * TunnelSize), BinaryResources.GetDouble(93))
        End Function

        ''' <summary>
        ''' The CurveRange default here is 80, unlike 100 for the other subway methods, but callers
        ''' going through CostSubwayTunnels2008dollars always pass their own value.
        ''' </summary>
        Public Shared Function CostSubwayTunnels2008dollars_TBM_Soft(ByRef TunnelSize As Double, Optional CurveRange As Double = 80) As Object
            Dim High As Double = CostSubwayTunnels2008dollars_TBM_SoftHigh(TunnelSize)
            Dim Low As Double = CostSubwayTunnels2008dollars_TBM_SoftLow(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_TBM_SoftHigh(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(307) + BinaryResources.GetDouble(651) * TunnelSize / BinaryResources.GetDouble(92))
        End Function

        Public Shared Function CostSubwayTunnels2008dollars_TBM_SoftLow(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(377) + BinaryResources.GetDouble(1034) * TunnelSize / BinaryResources.GetDouble(93))
        End Function

        ''' <summary>
        ''' ConstructionType is accepted only to match the other dispatch signatures; every call
        ''' goes to the conventional micro band.
        ''' </summary>
        Public Shared Function CostMicroTunnels2008dollars(ByRef TunnelSize As Double, ByRef ConstructionType As Integer, Optional CurveRange As Double = 80) As Double
            Return CostMicroTunnels2008dollars_Conventional(TunnelSize, CurveRange)
        End Function
        Public Shared Function CostMicroTunnels2008dollars_Conventional(ByRef TunnelSize As Double, Optional CurveRange As Double = 80) As Object
            Dim High As Double = CostMicroTunnels2008dollars_High(TunnelSize)
            Dim Low As Double = CostMicroTunnels2008dollars_Low(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        Public Shared Function CostMicroTunnels2008dollars_High(ByRef TunnelSize As Double) As Double
            ' The same resource value multiplies and divides the size here, so the slope term
            ' depends only on that ratio.
            Return (BinaryResources.GetDouble(3130) + BinaryResources.GetDouble(890) * TunnelSize / BinaryResources.GetDouble(890))
        End Function

        Public Shared Function CostMicroTunnels2008dollars_Low(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(52) + BinaryResources.GetDouble(3131) * TunnelSize / BinaryResources.GetDouble(890))
        End Function

        ''' <summary>
        ''' Only construction type 0 has highway-specific curves. Every other code, including
        ''' invalid ones, goes to the subway functions, which return -1 for codes outside 0 to 3.
        ''' </summary>
        Public Shared Function CosthighwayTunnels2008dollars(ByRef TunnelSize As Double, ByRef ConstructionType As Integer, Optional CurveRange As Double = 80) As Double
            Select Case ConstructionType
                Case 0
                    Return CostHighwayTunnels2008dollars_Conventional(TunnelSize, CurveRange)
                Case Else
                    Return CostSubwayTunnels2008dollars(TunnelSize, ConstructionType, CurveRange)
            End Select

        End Function

        ''' <summary>
        ''' Uses the same interpolation as the other families, between the highway high and low
        ''' curves.
        ''' </summary>
        Public Shared Function CostHighwayTunnels2008dollars_Conventional(ByRef TunnelSize As Double, Optional CurveRange As Double = 80) As Object
            Dim High As Double = CostHighwayTunnels2008dollars_High(TunnelSize)
            Dim Low As Double = CostHighwayTunnels2008dollars_Low(TunnelSize)

            Return Low + (High - Low) * CurveRange / BinaryResources.GetDouble(88)
        End Function

        ''' <summary>
        ''' The same line as CostMicroTunnels2008dollars_High, capped from above by Math.Min, so
        ''' large sizes flatten at that resource value.
        ''' </summary>
        Public Shared Function CostHighwayTunnels2008dollars_High(ByRef TunnelSize As Double) As Double
            Return Math.Min((BinaryResources.GetDouble(3130) + BinaryResources.GetDouble(890) * TunnelSize / BinaryResources.GetDouble(890)), BinaryResources.GetDouble(3132))
        End Function

        ''' <summary>
        ''' The same expression as CostMicroTunnels2008dollars_Low.
        ''' </summary>
        Public Shared Function CostHighwayTunnels2008dollars_Low(ByRef TunnelSize As Double) As Double
            Return (BinaryResources.GetDouble(52) + BinaryResources.GetDouble(3131) * TunnelSize / BinaryResources.GetDouble(890))
        End Function

        ''' <summary>
        ''' Adds three terms: a base curve scaled by the InflationFactor parameter (which hides the
        ''' field of the same name), a geology term times its weight, and a location term times its
        ''' weight. Each factor is shifted and scaled into an adjustment that cannot go below a
        ''' floor.
        ''' </summary>
        Public Function CostCurveForTunnel(ByRef TunnelType As Integer,
                                           ByRef ExcavationRadius As Double,
                                           ByRef InflationFactor As Double,
                                           ByRef GeologyFactor As Double,
                                           ByRef GeologyWeight As Double,
                                           ByRef CostsAroundTheWorldFactor As Double,
                                           ByRef CostsAroundTheWorldWeighting As Double) As Double
            ' TunnelType values other than 0 to 3 leave this resource default as the base curve
            ' value.
            Dim PR As Double = BinaryResources.GetDouble(87)
            Select Case TunnelType
                Case 2
                    PR = CostCurveTMBrock(ExcavationRadius)
                Case 3
                    PR = CostCurveTMBrock(ExcavationRadius)
                Case 0
                    PR = CostCurveMinedTunnels(ExcavationRadius)
                Case 1
                    ' Type 1 blends the mined and TBM rock curves by scaling their sum by one
                    ' resource factor.
                    PR = BinaryResources.GetDouble(17) * (CostCurveMinedTunnels(ExcavationRadius) + CostCurveTMBrock(ExcavationRadius))
            End Select


            ' The factor is divided by D, shifted by a constant, rescaled, and multiplied by D
            ' again, so a factor at the shift point gives zero before the floor is applied.
            Dim G1 As Double = BinaryResources.GetDouble(88) * ((GeologyFactor / BinaryResources.GetDouble(88)) - BinaryResources.GetDouble(247)) / BinaryResources.GetDouble(103)
            ' Floors the geology adjustment so a low GeologyFactor cannot reduce the cost through
            ' a negative term.
            G1 = Math.Max(G1, BinaryResources.GetDouble(8))

            'Costs All Around The World

            Dim G2 As Double = BinaryResources.GetDouble(88) * ((CostsAroundTheWorldFactor / BinaryResources.GetDouble(88)) - BinaryResources.GetDouble(247)) / BinaryResources.GetDouble(3133)
            G2 = Math.Max(G2, BinaryResources.GetDouble(8))

            ' The weights only scale the adjustments; the base curve is always included in full,
            ' scaled by the inflation factor.
            Return PR * InflationFactor + G1 * GeologyWeight + G2 * CostsAroundTheWorldWeighting

        End Function
        ''' <summary>
        ''' Clamps the radius with Max and then Min so the polynomial is only evaluated inside its
        ''' fitted range; inputs outside that range get the value at the nearest bound.
        ''' </summary>
        Public Function CostCurveTMBrock(ByRef ExcavationRadius As Double) As Double
            Dim X As Double = ExcavationRadius
            X = Math.Max(X, BinaryResources.GetDouble(85))
            X = Math.Min(X, BinaryResources.GetDouble(198))

            ' The polynomial shares its leading coefficient and all exponents with
            ' CostCurveMinedTunnels; only the lower coefficients differ. The result is divided by
            ' the same resource scale used in CostTunnelPerUnitLengthBase.
            Return (BinaryResources.GetDouble(3134) * X ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(3135) * X ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(3136) * X ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(3137) * X + BinaryResources.GetDouble(3138)) / BinaryResources.GetDouble(86)

        End Function

        ''' <summary>
        ''' Uses the same radius clamp as CostCurveTMBrock, so both curves cover the same range of
        ''' inputs.
        ''' </summary>
        Public Function CostCurveMinedTunnels(ByRef ExcavationRadius As Double) As Double
            Dim X As Double = ExcavationRadius
            X = Math.Max(X, BinaryResources.GetDouble(85))
            X = Math.Min(X, BinaryResources.GetDouble(198))

            Return (BinaryResources.GetDouble(3134) * X ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(3139) * X ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(3140) * X ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(3141) * X + BinaryResources.GetDouble(3142)) / BinaryResources.GetDouble(86)

        End Function

        ''' <summary>
        ''' Maps a location name to a cost adjustment. Matching is not case-sensitive because of
        ''' ToUpper, so "mexico" matches "MEXICO" and returns the first group's value. A Nothing
        ''' string throws a NullReferenceException at ToUpper.
        ''' </summary>
        Public Function ReturnInternationalCostAdjustment(ByRef LocationString As String) As Double

            ' ToUpper uses the current culture, so the decoded case labels must be upper case in
            ' that culture to match.
            Select Case LocationString.ToUpper
                Case "CARIBBEAN", "MEXICO", "GUATEMALA", "NICARAGUA", "COLUMBIA", "AFRICA"
                    Return BinaryResources.GetDouble(17)
                Case TextDecoder.Decode("", 62128)
                    Return BinaryResources.GetDouble(3143)
                Case TextDecoder.Decode("", 59229)
                    Return BinaryResources.GetDouble(3144)
                Case TextDecoder.Decode("", 59980)
                    Return BinaryResources.GetDouble(3145)
                Case TextDecoder.Decode("", 60781), TextDecoder.Decode("", 60401), TextDecoder.Decode("", 57934)
                    Return BinaryResources.GetDouble(3146)
            End Select

            ' An unrecognised location gives zero, meaning no adjustment; an empty string also
            ' ends up here unless a label decodes to it.
            Return 0

        End Function

        ''' <summary>
        ''' Builds a station's cost: picks the station's wall, copies a boring near the station,
        ''' works out the rock depth, fills wall quantities and excavation volumes into one
        ''' CostResult, and returns Factor7 times a spacing multiplier plus Factor84.
        ''' </summary>
        Public Function StationCostEstimate(ByRef StationBase As AlignmentModule.Station,
                                            ByRef Project As CountryLookup.ProjectModel,
                                            ByRef AccSpacingMethod As Integer) As Double
            Dim VolFolder As Double, CostFolder As Double
            ' CostFolder and VolFolder are passed here first, then used later as the starting cost
            ' and volume for the wall and excavation cost calls.
            CostReports.COST_SetInstallationMaterialFactors(Project.CostInputs(BinaryResources.GetInt(1)), CostFolder, VolFolder)
            Dim StationWallCharacteristics As WallDesign.Wall = GetStationWall(StationBase, Project)
            Dim StationBoring As New BoringHelpers.Boring(False, False)
            ' Copies the first boring into a new Boring so the project's borings are not changed
            ' by the quantity calculations.
            Project.Borings(BinaryResources.GetInt(0)).CopyTo(StationBoring, False, False)

            Dim nearList As List(Of Integer) = New List(Of Integer)
            nearList = Project.GetBoringListClosest(StationBase.PointOfRef.X, StationBase.PointOfRef.Y, BinaryResources.GetInt(0))
            ' The copy is replaced by an entry from the closest-boring list only when the list has
            ' more than that many entries; otherwise the first boring stays in place.
            If Not nearList Is Nothing AndAlso nearList.Count > BinaryResources.GetInt(1) Then Project.Borings(nearList(BinaryResources.GetInt(1))).CopyTo(StationBoring, False, False)

            Dim StationDepth As Double = StationBase.Depth
            ' A depth equal to that resource value means no depth was entered, so it is taken as
            ' the first layer's elevation minus the station base elevation.
            If StationDepth = BinaryResources.GetDouble(8) Then StationDepth = StationBoring.Layers(BinaryResources.GetInt(0)).EL - StationBase.EL_BASE
            ' The rock depth is a fixed fraction of the station depth set by a resource factor,
            ' not something read from the boring layers.
            Dim Rock_Depth As Double = StationDepth * BinaryResources.GetDouble(897)

            Dim StationPerimeter As Double = StationBase.ReturnPerimeterLength
            Dim stationVolumes As New CostReports.CostResult
            Dim stationLayer As New WallAnalysis.RetainingWall
            ' The retaining-wall layer runs from the station top down by the rock depth, so L is
            ' an elevation rather than a length.
            With stationLayer
                .Top = StationBase.TopElevation
                .L = .Top - Rock_Depth
            End With
            CostReports.Calculate_Wall_Quantities(StationWallCharacteristics, stationVolumes, Project.CostInputs(BinaryResources.GetInt(1)),
                                                  StationBoring, False, Project.GeneralInfo, StationBase.Depth, Nothing, Rock_Depth, False,
                                                  True, StationPerimeter, stationLayer, Project)

            Dim Cost As Double = CostFolder
            Dim VolToUse As Double = VolFolder

            ' Cost and VolToUse are copies, so this call does not change the folder values that
            ' AddExcavationVolumes receives next.
            CostReports.CalculateIndividualWallCosts(Cost, VolToUse, StationWallCharacteristics, Project.CostInputs(BinaryResources.GetInt(1)), stationVolumes, Project.GeneralInfo, Nothing, False, Rock_Depth)
            ' Adds excavation volumes to the same stationVolumes that the wall quantities went
            ' into, so the returned factors include both.
            AddExcavationVolumes(BinaryResources.GetInt(1), StationBase, StationBoring, stationVolumes, Project.CostInputs(BinaryResources.GetInt(1)), Project, CostFolder, VolFolder)

            Dim Multiplier As Double = BinaryResources.GetDouble(9)
            ' AccSpacingMethod 0 to 3 each pick their own resource multiplier; any other value
            ' keeps the default set just above.
            Select Case AccSpacingMethod
                Case 0
                    Multiplier = BinaryResources.GetDouble(85)
                Case 1
                    Multiplier = BinaryResources.GetDouble(15)
                Case 2
                    Multiplier = BinaryResources.GetDouble(11)
                Case 3
                    Multiplier = BinaryResources.GetDouble(83)
            End Select

            ' Only Factor7 is scaled by the spacing multiplier; Factor84 is added unscaled.
            Return stationVolumes.Factor7 * Multiplier + stationVolumes.Factor84

        End Function

        ''' <summary>
        ''' Chooses the wall a station uses based on WallTypeMode. Modes other than 0, 1 and 2
        ''' return Nothing, and that Nothing is passed on to the quantity calculations in
        ''' StationCostEstimate.
        ''' </summary>
        Public Function GetStationWall(ByRef StationBase As AlignmentModule.Station,
                                       ByRef project As CountryLookup.ProjectModel) As WallDesign.Wall

            Select Case StationBase.WallTypeMode
                Case 0
                    ' Mode 0 always uses the wall that the fixed design section's wall index
                    ' points to.
                    Return project.Walls(project.DesignSections(BinaryResources.GetInt(1)).MyWallIndex(BinaryResources.GetInt(1)))
                Case 1
                    ' Mode 1 returns the first wall whose WallType equals the station's user type;
                    ' if several match, the earlier one wins.
                    For Each w As WallDesign.Wall In project.Walls
                        If w.WallType = StationBase.WallTypeUser Then
                            Return w
                        End If
                    Next
                    ' With no match, mode 1 falls back to the design section's wall, as mode 0
                    ' does.
                    Return project.Walls(project.DesignSections(BinaryResources.GetInt(1)).MyWallIndex(BinaryResources.GetInt(1)))
                Case 2
                    Dim ww As WallDesign.Wall
                    For Each w As WallDesign.Wall In project.Walls
                        If w.WallType = StationBase.WallTypeUser Then
                            Return w
                        End If
                    Next
                    'write a new wall type
                    ww = New WallDesign.Wall
                    ' Mode 2 builds a new wall from a fixed project wall and gives it the user
                    ' type. The wall is returned but not added to project.Walls, so a later call
                    ' makes another copy.
                    WallDesign.CopyWallSection(project.Walls(BinaryResources.GetInt(1)), ww, True, True, True)
                    ww.WallType = StationBase.WallTypeUser
                    Return ww
            End Select

            ' Reached only when WallTypeMode is not 0, 1 or 2.
            Return Nothing

        End Function

        ''' <summary>
        ''' Adds soil, rock, expanded, compaction-grout and contaminated volumes for a station into
        ''' StationVolumes, converted to the project's units, then prices the excavation. Values are
        ''' added to what StationVolumes already holds, so calling twice counts the volumes twice.
        ''' </summary>
        Public Sub AddExcavationVolumes(ByRef DesignSection As Integer,
                                        ByRef StationBase As AlignmentModule.Station,
                                        ByRef StationBoringDataWithAverages As BoringHelpers.Boring,
                                        ByRef StationVolumes As CostReports.CostResult,
                                        ByRef wallCharacteristics As CostReports.CostInputs,
                                        ByRef Project As CountryLookup.ProjectModel,
                                        ByRef ExcavationCostFolder As Double,
                                        ByRef ExcavationVolumeFolder As Double)

            'excavation through soil and rock
            Dim ExcCostPerVolume As Double
            Dim StationVolume As New CostStatics.CostCalculator
            Dim Perimeter As Double = StationBase.ReturnPerimeterLength
            Dim RockExcavationVolume As Double
            ' Starts from the station depth; the rock volume is subtracted from it below.
            Dim SoilExcavationVolume As Double = StationBase.Depth
            Dim MCompactionGroutVolume As Double = BinaryResources.GetDouble(8)
            Dim UsedCompactionGroutVolume As Double
            MCompactionGroutVolume = Math.Max(MCompactionGroutVolume, BinaryResources.GetDouble(8))
            ' Rock volume is measured from the boring over the station's elevation range, from
            ' TopElevation down by Depth, around the station perimeter.
            RockExcavationVolume = StationVolume.VOL_RockUser(StationBoringDataWithAverages, StationBase.TopElevation, StationBase.TopElevation - StationBase.Depth,
                                                                        Perimeter, Project)
            ' The floor on the next line keeps the soil volume from going negative when the rock
            ' volume is larger than the starting depth value.
            SoilExcavationVolume -= RockExcavationVolume
            SoilExcavationVolume = Math.Max(SoilExcavationVolume, BinaryResources.GetDouble(8))
            ' Scales the total soil and rock volume by one plus VOL_EXP divided by D, so a VOL_EXP
            ' of zero leaves the total unchanged.
            Dim ExplosiveRockVolume As Double = (SoilExcavationVolume + RockExcavationVolume) * (BinaryResources.GetDouble(9) + wallCharacteristics.C_EXC.VOL_EXP / BinaryResources.GetDouble(88))
            ' Without Use_Mcompact the used grout volume stays at the Double default of zero.
            If wallCharacteristics.C_EXC.Use_Mcompact Then
                UsedCompactionGroutVolume = MCompactionGroutVolume
            End If

            Dim ContaminatedSoilVolume As Double

            ' ContaminationType 1 treats all excavated material as contaminated and 3 treats a CP
            ' share of it as contaminated. Any value not listed leaves the volume at zero.
            Select Case wallCharacteristics.C_EXC.ContaminationType
                Case 0
                    ContaminatedSoilVolume = BinaryResources.GetDouble(8)
                Case 1
                    ContaminatedSoilVolume = SoilExcavationVolume + RockExcavationVolume
                Case 3
                    ContaminatedSoilVolume = (SoilExcavationVolume + RockExcavationVolume) * wallCharacteristics.C_EXC.CP / BinaryResources.GetDouble(88)

            End Select

            ' All six volumes are converted together before being added, so StationVolumes
            ' accumulates values in a single unit.
            If Project.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                Dim Conversion As Double = BinaryResources.GetDouble(650)
                SoilExcavationVolume *= Conversion
                RockExcavationVolume *= Conversion
                ExplosiveRockVolume *= Conversion
                MCompactionGroutVolume *= Conversion
                UsedCompactionGroutVolume *= Conversion
                ContaminatedSoilVolume *= Conversion
            End If

            ' Each volume goes into its own CostResult factor, and Calculate_ExcavationCost reads
            ' them from StationVolumes.
            StationVolumes.Factor94 += MCompactionGroutVolume
            StationVolumes.Factor95 += UsedCompactionGroutVolume
            StationVolumes.Factor97 += ContaminatedSoilVolume
            StationVolumes.Factor93 += SoilExcavationVolume
            StationVolumes.Factor96 += RockExcavationVolume
            StationVolumes.Factor98 += ExplosiveRockVolume
            ' The cost per volume passed below is a fixed resource value, not one taken from
            ' wallCharacteristics.
            ExcCostPerVolume = BinaryResources.GetDouble(83)

            ' The folder values are passed on ByRef, so any change this call makes reaches the
            ' caller's variables.
            StationVolume.Calculate_ExcavationCost(StationVolumes, ExcavationCostFolder, ExcavationVolumeFolder, ExcCostPerVolume, wallCharacteristics, BinaryResources.GetDouble(43))

        End Sub

#End Region

    End Class

End Module
