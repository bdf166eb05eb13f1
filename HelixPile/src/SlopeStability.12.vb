''' <summary>
''' Builds the analysis input for one raker support of a strut. It derives an equivalent axial
''' stiffness per unit width from the strut's equivalent area, a divisor chosen from the brace
''' position, the support spacing and free length, and an optional stiffness factor and plane-angle
''' cosine. Alongside it works out per-width ultimate and prestress values. A readable calculation
''' note is written into the ByRef BCNode, and a single delimited record line is returned. Half and
''' full models order the record fields differently, and full-model heel-block rakers take their
''' stiffness from RakersAdjustAbyL_ForHeelblocks.
''' </summary>
Friend Module SlopeStability

    ''' <summary>
    ''' EleNode_ForMainStru indexes the Pult, Prestress and IsPrestressed collections of r. SecNod
    ''' is the prefix placed before every note segment and before the returned record.
    ''' </summary>
    Public Function PAR_GEN_ELPL_FromRakerHYD(name As String, mat As String, ByRef r As SoilReinforcement.Support, ByRef S As StrutModel.Strut, ByRef AxialNum As String, EleNode_ForMainStru As Integer, EleNode_Brace As Integer, ByRef ModelInfo As ProjectInfoHelper.ProjectInfo2,
                                              ByRef BCNode As String, ByRef SecNod As String, ByRef Combos As SummaryTableBuilder.DesignSection, ByRef IsSecondaryStructureConsidered As Boolean, ByRef IsHalfModel As Boolean, ByRef deep_reader As CountryLookup.ProjectModel) As String
        Dim st As String = ""
        Dim Aeq As Double, DemandDCRatio As Double, Rstar As Double = BinaryResources.GetDouble(305)
        ' Pult is negated and divided by spacing to give a per-width value; for example Pult 200
        ' over spacing 2 gives -100 before rounding. Division by a zero spacing yields Infinity or
        ' NaN, not an exception.
        Dim PrestressInMeter As Double = Math.Round(-r.Pult(EleNode_ForMainStru) / r.Spacing, BinaryResources.GetInt(16)), PermanetInMeter As Double = BinaryResources.GetDouble(8)
        Dim PrestressInMeterAfterCos As Double = Math.Round(r.Prestress(EleNode_ForMainStru) / r.Spacing, BinaryResources.GetInt(15))
        Dim PrestressedForceMagnitudeInRaker As Double = r.Prestress(EleNode_ForMainStru)
        ' A raker that is not prestressed reports a resource value for both prestress quantities
        ' instead of its Prestress entry.
        If r.IsPrestressed(EleNode_ForMainStru) = False Then
            PrestressInMeterAfterCos = BinaryResources.GetDouble(8)
            PrestressedForceMagnitudeInRaker = BinaryResources.GetDouble(8)
        End If
        ' The second test below also matches the equal case and runs afterwards, so for that case
        ' the span-based divisor replaces this one.
        If EleNode_Brace = BinaryResources.GetInt(3) Then
            Rstar = BinaryResources.GetDouble(236)
        End If
        If EleNode_Brace >= BinaryResources.GetInt(3) Then
            ' Rstar falls with ModelInfo.Span raised to a resource exponent; below the threshold
            ' it keeps the value from its declaration.
            Rstar = BinaryResources.GetDouble(9) / ModelInfo.Span ^ BinaryResources.GetDouble(11)
        End If
        ' The equivalent area depends on the free length and on the modulus E of one steel entry
        ' in deep_reader.
        Aeq = S.ReturnEquivalenArea(r.Lfree, deep_reader.Steel(BinaryResources.GetInt(1)).E)
        ' The ratio is Aeq over Rstar, then scaled inversely by spacing and by free length, so it
        ' becomes a stiffness per unit width of wall.
        DemandDCRatio = Aeq / Rstar
        DemandDCRatio *= BinaryResources.GetDouble(9) / r.Spacing
        DemandDCRatio *= BinaryResources.GetDouble(9) / r.Lfree
        DemandDCRatio = Math.Round(DemandDCRatio, BinaryResources.GetInt(21))
        Dim FComp As Double = CDbl(If(r.AdjustStiffness, 1, 0) > BinaryResources.GetInt(1)) / BinaryResources.GetDouble(88)
        ' Without stiffness adjustment FComp is replaced by a resource value, overriding the
        ' expression above.
        If r.AdjustStiffness = False Then
            FComp = BinaryResources.GetDouble(9)
        End If
        ' axialA and axialB stay Nothing unless the secondary structure is considered, and the &
        ' operator then treats them as empty text in the note.
        Dim axialA As String, axialB As String, CosIfMultiplied As Double = BinaryResources.GetDouble(9)
        If IsSecondaryStructureConsidered = True Then
            ' AnglePlane is scaled by the ratio of two resource values before Math.Cos, which
            ' expects radians. The cosine reduces both the stiffness and the after-cosine
            ' prestress.
            CosIfMultiplied = Math.Cos(r.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            DemandDCRatio = DemandDCRatio * CosIfMultiplied
            axialA = TextDecoder.Decode("", 63129) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59338) & CStr(Math.Round(r.AnglePlane, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62674)
            axialB = TextDecoder.Decode("", 58215) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62674)
            PrestressInMeterAfterCos = PrestressInMeterAfterCos * CosIfMultiplied
        End If

        ' FComp is applied last, after any cosine, so the note shows the fully factored ratio.
        DemandDCRatio = DemandDCRatio * FComp
        ' BCNode is rebuilt from SecNod here, so any text the caller passed in is discarded.
        BCNode = SecNod & TextDecoder.Decode("", 63578) & CStr(r.Elevation) & TextDecoder.Decode("", 60204) & mat & TextDecoder.Decode("", 62655)

        ' Both branches report the same values; they differ only in the two fixed text segments
        ' chosen for double or single members.
        If S.MainStrutSection.IsDoubleMember Then
            BCNode = BCNode & SecNod & TextDecoder.Decode("", 58636)

            BCNode = BCNode & SecNod & TextDecoder.Decode("", 59411) & Math.Round(FComp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63495) & axialB & TextDecoder.Decode("", 60842) & axialA & Math.Round(Aeq, BinaryResources.GetInt(15)) & ModelInfo.Texture & TextDecoder.Decode("", 57463) & Rstar & ModelInfo.Texture & TextDecoder.Decode("", 62766) & ModelInfo.Panel & TextDecoder.Decode("", 60743) & r.Spacing & TextDecoder.Decode("", 60731) & ModelInfo.Panel & TextDecoder.Decode("", 63495) & r.Lfree & TextDecoder.Decode("", 60731) & ModelInfo.Panel & TextDecoder.Decode("", 61910) & DemandDCRatio & TextDecoder.Decode("", 57468)

        Else
            BCNode = BCNode & SecNod & TextDecoder.Decode("", 59631)

            BCNode = BCNode & SecNod & TextDecoder.Decode("", 59411) & Math.Round(FComp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63495) & axialB & TextDecoder.Decode("", 60270) & axialA & Math.Round(Aeq, BinaryResources.GetInt(15)) & ModelInfo.Texture & TextDecoder.Decode("", 57463) & Rstar & ModelInfo.Texture & TextDecoder.Decode("", 62766) & ModelInfo.Panel & TextDecoder.Decode("", 60743) & r.Spacing & TextDecoder.Decode("", 60731) & ModelInfo.Panel & TextDecoder.Decode("", 63495) & r.Lfree & TextDecoder.Decode("", 60731) & ModelInfo.Panel & TextDecoder.Decode("", 61910) & DemandDCRatio & TextDecoder.Decode("", 57468)

        End If

        ' This segment reports PrestressInMeter before the elastic replacement below can change
        ' it.
        BCNode = BCNode & SecNod & TextDecoder.Decode("", 58050) & Math.Round(r.Pult(EleNode_ForMainStru), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61787) & r.Spacing & TextDecoder.Decode("", 59050) & Math.Round(PrestressInMeter, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60731) & ModelInfo.Material & TextDecoder.Decode("", 57463) & ModelInfo.Panel & TextDecoder.Decode("", 57468)

        BCNode = BCNode & SecNod & TextDecoder.Decode("", 63062) & axialB & TextDecoder.Decode("", 59207) & axialA & Math.Round(PrestressedForceMagnitudeInRaker, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60731) & ModelInfo.Material & TextDecoder.Decode("", 61787) & Math.Round(r.Spacing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60731) & ModelInfo.Panel & TextDecoder.Decode("", 59050) & PrestressInMeterAfterCos & TextDecoder.Decode("", 60731) & ModelInfo.Material & TextDecoder.Decode("", 57463) & ModelInfo.Panel & TextDecoder.Decode("", 57468)

        PermanetInMeter = -PrestressInMeter
        PermanetInMeter = BinaryResources.GetDouble(16)
        ' For elastic members PrestressInMeter is replaced after it has been reported, so the note
        ' and the returned record can show different values.
        If S.MainStrutSection.ModelAsElastic = True Then
            BCNode = BCNode & SecNod & TextDecoder.Decode("", 63185)
            PrestressInMeter = BinaryResources.GetDouble(797)
        End If
        ' Tension is allowed by mirroring the current PrestressInMeter, including the elastic
        ' replacement, because this test runs after the one above.
        If r.AllowTension = True Then
            BCNode = BCNode & SecNod & TextDecoder.Decode("", 57614)
            PermanetInMeter = -PrestressInMeter
        End If

        ' The cosine is applied to these two values only when the secondary structure is
        ' considered and the elastic flag, turned into 1 or 0, equals the resource integer.
        If IsSecondaryStructureConsidered And If(S.MainStrutSection.ModelAsElastic, 1, 0) = BinaryResources.GetInt(1) Then
            PermanetInMeter = PermanetInMeter * CosIfMultiplied
            PrestressInMeter = PrestressInMeter * CosIfMultiplied
        End If

        Dim AxialString As String = ""
        ' Slave rakers get an extra field appended before the record terminator.
        If r.IsSlave = True Then
            AxialString = TextDecoder.Decode("", 63397)
        End If

        ' adjustA is written in place of DemandDCRatio for half-model heel-block rakers, where no
        ' heel-block adjustment is computed.
        Dim adjustA As Double = BinaryResources.GetDouble(8)
        ' Half-model records place r.Angle before the two per-width values; full-model records
        ' place it last.
        If IsHalfModel = True Then
            If r.IsConnectedToHeelBlock Then
                st = SecNod & TextDecoder.Decode("", 60221) & name & TextDecoder.Decode("", 60731) & mat & TextDecoder.Decode("", 60731) & r.Elevation & TextDecoder.Decode("", 60731) & AxialNum & TextDecoder.Decode("", 60731) & adjustA & TextDecoder.Decode("", 60731) & PrestressInMeterAfterCos & TextDecoder.Decode("", 60731) & r.Angle & TextDecoder.Decode("", 60731) & PrestressInMeter & TextDecoder.Decode("", 60731) & PermanetInMeter & AxialString & TextDecoder.Decode("", 58706)
            Else
                st = SecNod & TextDecoder.Decode("", 60221) & name & TextDecoder.Decode("", 60731) & mat & TextDecoder.Decode("", 60731) & r.Elevation & TextDecoder.Decode("", 60731) & AxialNum & TextDecoder.Decode("", 60731) & DemandDCRatio & TextDecoder.Decode("", 60731) & PrestressInMeterAfterCos & TextDecoder.Decode("", 60731) & r.Angle & TextDecoder.Decode("", 60731) & PrestressInMeter & TextDecoder.Decode("", 60731) & PermanetInMeter & AxialString & TextDecoder.Decode("", 58706)
            End If
        Else
            If r.IsConnectedToHeelBlock Then
                ' The footing is looked up by r.HeelBlockConnectionIndex, so an index outside
                ' Combos.FootingList throws. The returned value replaces DemandDCRatio in the
                ' record.
                adjustA = RakersAdjustAbyL_ForHeelblocks(r, Combos.FootingList(r.HeelBlockConnectionIndex), DemandDCRatio, Combos, BCNode, SecNod, deep_reader)
                st = SecNod & TextDecoder.Decode("", 59205) & name & TextDecoder.Decode("", 60731) & mat & TextDecoder.Decode("", 60731) & r.Elevation & TextDecoder.Decode("", 60731) & AxialNum & TextDecoder.Decode("", 60731) & adjustA & TextDecoder.Decode("", 60731) & PrestressInMeterAfterCos & TextDecoder.Decode("", 60731) & PrestressInMeter & TextDecoder.Decode("", 60731) & PermanetInMeter & TextDecoder.Decode("", 60731) & r.Angle & AxialString & TextDecoder.Decode("", 58706)
            Else
                st = SecNod & TextDecoder.Decode("", 59205) & name & TextDecoder.Decode("", 60731) & mat & TextDecoder.Decode("", 60731) & r.Elevation & TextDecoder.Decode("", 60731) & AxialNum & TextDecoder.Decode("", 60731) & DemandDCRatio & TextDecoder.Decode("", 60731) & PrestressInMeterAfterCos & TextDecoder.Decode("", 60731) & PrestressInMeter & TextDecoder.Decode("", 60731) & PermanetInMeter & TextDecoder.Decode("", 60731) & r.Angle & AxialString & TextDecoder.Decode("", 58706)
            End If
        End If
        ' st stays empty only if none of the branches above ran; each of the four branches assigns
        ' it.
        Return st
    End Function

End Module
