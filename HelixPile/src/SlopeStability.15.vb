Partial Module SlopeStability

#Region "ELPL Input File"
    ''' <summary>
    ''' Builds one ELPL record for reinforcement row reinfIndex from two parts. The first part is a
    ''' per-unit-width capacity and bond force. The second is a spring value that spreads the axial
    ''' stiffness EA (chosen by Ninput.Type) over spacing and effective length. oBuilder is rebuilt
    ''' as a readable trace of the quantities used, and the data line is the return value.
    ''' </summary>
    Public Function PAR_GEN_ELPL_FromSoilReinforcement(ByVal BaseStage As String, ByVal ElplStage As String, ByRef Ninput As SoilReinforcement.Support,
                                                   ByRef MaterialCount As String, ByVal reinfIndex As Integer, ByRef uni As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef oBuilder As String, ByRef indent As String, ByVal FW As Boolean, ByRef Sections As CountryLookup.ProjectModel,
                                                   ByRef Yo As Double) As String

        Dim EA As Double
        ' ym starts from a resource value. Unit system 2 replaces it with another resource value,
        ' and systems above 2 derive it from uni.Span raised to a resource exponent, so only
        ' systems below 2 keep this one.
        Dim ym As Double = BinaryResources.GetDouble(305), Ke As Double = 0
        Dim stif As Double
        Dim Tbond As Double
        Dim Lgeo As Double

        ' Lgeo is the smaller of the geotechnical and structural ultimate capacities per unit
        ' spacing, e.g. PultGEO 120, PultSTR 90 and Spacing 3 give 30.
        Lgeo = Math.Min(Ninput.PultGEO(reinfIndex), Ninput.PultSTR(reinfIndex)) / Ninput.Spacing
        Tbond = Ninput.Prestress(reinfIndex) / Ninput.Spacing
        stif = Ninput.Prestress(reinfIndex)
        ' Without prestress at this index both stif and Tbond become 0, so Lgeo is the only force
        ' still carried into the record.
        If Ninput.IsPrestressed(reinfIndex) = False Then
            stif = 0
            Tbond = 0
        End If
        ' Plain assignment: oBuilder starts over here and every later line appends to it, so any
        ' text a caller left in it is dropped.
        oBuilder = indent & "MATERIAL Ni2     " & Ninput.Elevation & "," & ElplStage & TextDecoder.Decode("", 62932)
        '=================================================
        If uni.UnitSystem = 2 Then
            ym = BinaryResources.GetDouble(236)
        End If
        If uni.UnitSystem > 2 Then
            ym = 1 / uni.Span ^ BinaryResources.GetDouble(11)
        End If
        '=================================================
        Dim actualSoilInteractionForceUnit As Double, forceAmplifier As Double, RangeMessage As String = ""
        ' Slave rows get " *" right after the angle in the returned line.
        If Ninput.IsSlave Then RangeMessage = " *"
        Dim stiffFactor As Double
        'we need to figure out what type of reinf we have
        Select Case Ninput.Type
            ' A Type other than 8, 9 or 10 leaves EA at 0, which makes forceAmplifier 0 and writes
            ' no EA line to the trace.
            Case 8 'strip
                EA = Sections.SteelStrips(Ninput.Index).GetArea * Sections.SteelStrips(Ninput.Index).E / (Yo * ym)
                oBuilder &= indent & "EA=" & Math.Round(EA, uni.Precision)
                actualSoilInteractionForceUnit = Sections.SteelStrips(Ninput.Index).E
            Case 9 'rebar
                Dim LbarCalibrated As Double
                ' The counted length is the smaller of AnchorLimit and Spacing, with a 0 minimum
                ' falling back to Spacing: AnchorLimit 0 and Spacing 2 give 2, while AnchorLimit
                ' 1.5 gives 1.5.
                LbarCalibrated = System.Math.Min(Ninput.AnchorLimit, Ninput.Spacing)
                If LbarCalibrated = 0 Then LbarCalibrated = Ninput.Spacing

                EA = Sections.Connections(Ninput.Index).J * LbarCalibrated / (uni.Ratio * Yo)

                oBuilder &= indent & "EA=" & Math.Round(EA, uni.Precision)
                actualSoilInteractionForceUnit = Yo
            Case 10 'geotextile
                Dim LGeoCalibrated As Double
                LGeoCalibrated = System.Math.Min(Ninput.AnchorLimit, Ninput.Spacing)
                If LGeoCalibrated = 0 Then LGeoCalibrated = Ninput.Spacing

                EA = Sections.GeoTextiles(Ninput.Index).J * LGeoCalibrated / (uni.Ratio * Yo)

                oBuilder &= indent & "EA=" & Math.Round(EA, uni.Precision)
                actualSoilInteractionForceUnit = Yo
        End Select
        '=================================================
        forceAmplifier = EA / Ninput.Spacing
        forceAmplifier *= 1 / (Ninput.Lfree + Ninput.Rfix * Ninput.Lfix / 100)
        ' The percentage only applies when AdjustStiffness is set, e.g. 80 turns 30 into 24;
        ' otherwise the factor is 1.
        stiffFactor = Ninput.StiffAdjustPercent / 100
        If Ninput.AdjustStiffness = False Then stiffFactor = 1
        forceAmplifier *= stiffFactor
        oBuilder &= indent & "$ATTN: COMPOSITE stiffness was in error -- corrected on 9/5/14, QRS"
        ' Trace line that echoes the stiffness factor, EA, actualSoilInteractionForceUnit, ym, Yo,
        ' Spacing, Lfree, Rfix, Lfix and the resulting forceAmplifier with unit labels from uni,
        ' so the spring value can be rechecked by hand.
        oBuilder &= indent & TextDecoder.Decode("", 57374) & Math.Round(stiffFactor, 3) &
            TextDecoder.Decode("", 63329) & Math.Round(EA, 4) & uni.Texture &
            TextDecoder.Decode("", 63329) & Math.Round(actualSoilInteractionForceUnit, uni.Style) & uni.Solvent &
            TextDecoder.Decode("", 63709) & ym & uni.Texture &
            TextDecoder.Decode("", 59794) & uni.Panel &
            TextDecoder.Decode("", 62238) & Math.Round(Yo, uni.Style) & uni.Solvent &
            TextDecoder.Decode("", 61108) & Ninput.Spacing &
            TextDecoder.Decode("", 61108) & uni.Panel &
            TextDecoder.Decode("", 62599) & Ninput.Lfree &
            TextDecoder.Decode("", 61108) & uni.Panel &
            TextDecoder.Decode("", 62799) & Ninput.Rfix &
            TextDecoder.Decode("", 63329) & Ninput.Lfix &
            TextDecoder.Decode("", 61108) & uni.Panel &
            TextDecoder.Decode("", 60210) & forceAmplifier &
            TextDecoder.Decode("", 63121)
        oBuilder &= indent & TextDecoder.Decode("", 57930) & Math.Round(Ninput.PultGEO(reinfIndex), 3) &
            TextDecoder.Decode("", 61609) & Math.Round(Ninput.PultSTR(reinfIndex), 3) &
            TextDecoder.Decode("", 59357) & Ninput.Spacing &
            TextDecoder.Decode("", 62369) & Math.Round(Lgeo, 3) &
            TextDecoder.Decode("", 61108) & uni.Material &
            TextDecoder.Decode("", 63709) & uni.Panel &
            TextDecoder.Decode("", 63121)
        oBuilder &= indent & TextDecoder.Decode("", 58005) & Math.Round(stif, 3) &
            TextDecoder.Decode("", 61108) & uni.Material &
            TextDecoder.Decode("", 62621) & Math.Round(Ninput.Spacing, 3) &
            TextDecoder.Decode("", 61108) & uni.Panel &
            TextDecoder.Decode("", 62369) & Tbond &
            TextDecoder.Decode("", 61108) & uni.Material &
            TextDecoder.Decode("", 63709) & uni.Panel &
            TextDecoder.Decode("", 63121)

        ' Record field order: BaseStage, ElplStage, Elevation, MaterialCount, forceAmplifier
        ' unrounded, Tbond, Ke, Lgeo, Angle, then the slave marker; Tbond, Ke and Lgeo are rounded
        ' to 3 decimals.
        Return TextDecoder.Decode("", 61407) & BaseStage &
            TextDecoder.Decode("", 61108) & ElplStage &
            TextDecoder.Decode("", 61108) & Ninput.Elevation &
            TextDecoder.Decode("", 61108) & MaterialCount &
            TextDecoder.Decode("", 61108) & forceAmplifier &
            TextDecoder.Decode("", 61108) & Math.Round(Tbond, 3) &
            TextDecoder.Decode("", 61108) & Math.Round(Ke, 3) &
            TextDecoder.Decode("", 61108) & Math.Round(Lgeo, 3) &
            TextDecoder.Decode("", 61108) & Ninput.Angle & RangeMessage &
            TextDecoder.Decode("", 61613)
    End Function

#End Region

End Module
