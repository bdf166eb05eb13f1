' Builds two outputs for the raker at index nr: a readable calculation trace and one definition
' record for an elastic-plastic element. The axial stiffness is the section area over a modulus
' term, divided by the raker spacing and free length. It is then scaled by the stiffness
' adjustment, by the cosine of the in-plane angle when ais is set, and by a factor for double
' members. The ultimate load and the prestress are normalised by spacing the same way. The trace
' is appended to the caller's PierType, each part prefixed with curwal, and the function returns
' the record, whose field order depends on AdjustAds.
Partial Friend Module SlopeStability

    Public Function PAR_GEN_ELPL_FromRaker(ByVal I As String, ByVal R As String, ByRef rakerp As SoilReinforcement.Support, ByRef ll As StrutFunctions.StrutSection, ByRef lbp As String, ByVal nr As Integer, ByVal H As Integer,
                                           ByRef rp As ProjectInfoHelper.ProjectInfo2, ByRef PierType As String, ByRef curwal As String, ByRef sfi As SummaryTableBuilder.DesignSection,
                                           ByRef ais As Boolean, ByRef AdjustAds As Boolean, ByRef ab As CountryLookup.ProjectModel) As String
        Dim def2 As String = ""

        Dim AxsN As Double

        '----------------------------------------------------------------
        Dim Est As Double = BinaryResources.GetDouble(305)
        ' The ultimate load per unit spacing is negated, so a positive Pult gives a negative
        ' limit. For example, Pult 120 over spacing 3 gives -40.
        Dim RakerLrho As Double = Math.Round(-rakerp.Pult(nr) / rakerp.Spacing, 5)
        Dim rakerElasticityMainAxis_RHS As Double = BinaryResources.GetDouble(8)
        ' Prestress per unit spacing, rounded to 4 places; prestress 30 over spacing 3 gives 10.
        ' Both prestress values are replaced below when the raker is not prestressed.
        Dim ElasticityRako_UnitLen As Double = Math.Round(rakerp.Prestress(nr) / rakerp.Spacing, 4)
        Dim ElasticityRako As Double = rakerp.Prestress(nr)

        If rakerp.IsPrestressed(nr) = False Then
            ElasticityRako_UnitLen = BinaryResources.GetDouble(8)
            ElasticityRako = BinaryResources.GetDouble(8)
        End If

        ' The stiffness factor comes from the stored percentage unless stiffness adjustment is
        ' switched off, in which case a fixed resource value is used.
        Dim SA As Double = rakerp.StiffAdjustPercent / BinaryResources.GetDouble(88)
        If rakerp.AdjustStiffness = False Then SA = BinaryResources.GetDouble(9)

        ' Est keeps resource 305 when H is below 2. For any H of 2 or more, the second assignment
        ' decides its value, which is derived from rp.Span.
        If H = 2 Then Est = BinaryResources.GetDouble(236)
        If H >= 2 Then
            Est = BinaryResources.GetDouble(9) / Math.Pow(rp.Span, BinaryResources.GetDouble(11))
        End If

        ' Area over Est, then divided by spacing and by free length, and rounded to 10 places
        ' before the later scaling.
        AxsN = ll.BeamData.A / Est
        AxsN *= BinaryResources.GetDouble(9) / rakerp.Spacing
        AxsN *= BinaryResources.GetDouble(9) / rakerp.Lfree
        AxsN = Math.Round(AxsN, 10)
        '----------------------------------------------------------------

        Dim rp0, rp1 As String
        Dim AxialLoadAdjust As Double = BinaryResources.GetDouble(9)

        ' rp0 and rp1 are assigned only here. When ais is False they stay Nothing, which VB
        ' concatenates as an empty string, so the trace simply omits the angle wording.
        If ais = True Then
            AxialLoadAdjust = Math.Cos(rakerp.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            AxsN = AxsN * AxialLoadAdjust
            rp0 = TextDecoder.Decode("", 58182) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59687) & Math.Round(rakerp.AnglePlane, 2) & TextDecoder.Decode("", 63142)
            rp1 = TextDecoder.Decode("", 62387) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 63142)
            ElasticityRako_UnitLen = ElasticityRako_UnitLen * AxialLoadAdjust
        End If

        ' The stiffness factor is applied after the angle scaling. The same AxsN is both printed
        ' in the trace and written to the record.
        AxsN = AxsN * SA

        PierType = curwal & TextDecoder.Decode("", 60704) & rakerp.Elevation & TextDecoder.Decode("", 63487) & R & TextDecoder.Decode("", 58604)

        ' The two trace branches share their layout and differ only in a few decoded fragments.
        If ll.IsDoubleMember = False Then

            PierType = PierType & curwal & TextDecoder.Decode("", 58891)
            PierType = PierType & curwal & TextDecoder.Decode("", 59798) & Math.Round(SA, 3) & TextDecoder.Decode("", 62069) & rp1 & TextDecoder.Decode("", 58906) & rp0 &
                Math.Round(ll.BeamData.A, 4) & rp.Texture & TextDecoder.Decode("", 60084) & Est & rp.Texture & TextDecoder.Decode("", 63418) & rp.Panel &
                TextDecoder.Decode("", 58929) & rakerp.Spacing & TextDecoder.Decode("", 58155) & rp.Panel & TextDecoder.Decode("", 62069) & rakerp.Lfree &
                TextDecoder.Decode("", 58155) & rp.Panel & TextDecoder.Decode("", 60648) & AxsN & TextDecoder.Decode("", 61802)

        Else

            ' For a double member, the extra factor is applied before the trace prints AxsN, so
            ' the printed and returned values agree.
            AxsN = AxsN * BinaryResources.GetDouble(11)

            PierType = PierType & curwal & TextDecoder.Decode("", 58551)
            PierType = PierType & curwal & TextDecoder.Decode("", 59798) & Math.Round(SA, 3) & TextDecoder.Decode("", 62069) & rp1 & TextDecoder.Decode("", 58157) & rp0 &
                Math.Round(ll.BeamData.A, 4) & rp.Texture & TextDecoder.Decode("", 60084) & Est & rp.Texture & TextDecoder.Decode("", 63418) & rp.Panel &
                TextDecoder.Decode("", 58929) & rakerp.Spacing & TextDecoder.Decode("", 58155) & rp.Panel & TextDecoder.Decode("", 62069) & rakerp.Lfree &
                TextDecoder.Decode("", 58155) & rp.Panel & TextDecoder.Decode("", 60648) & AxsN & TextDecoder.Decode("", 61802)

        End If

        ' The trace records Pult, the spacing and the per-spacing limit. The two parts after it
        ' record the prestress in the same layout.
        PierType = PierType & curwal & TextDecoder.Decode("", 61027) & Math.Round(rakerp.Pult(nr), 3) & TextDecoder.Decode("", 61821) & rakerp.Spacing &
            TextDecoder.Decode("", 60389) & Math.Round(RakerLrho, 3) & TextDecoder.Decode("", 58155) & rp.Material & TextDecoder.Decode("", 60084) & rp.Panel &
            TextDecoder.Decode("", 61802)

        PierType = PierType & curwal & TextDecoder.Decode("", 63291) & rp1 & TextDecoder.Decode("", 61021) & rp0 & Math.Round(ElasticityRako, 3) &
            TextDecoder.Decode("", 58155) & rp.Material & TextDecoder.Decode("", 61821) & Math.Round(rakerp.Spacing, 3) & TextDecoder.Decode("", 58155) & rp.Panel &
            TextDecoder.Decode("", 60389) & ElasticityRako_UnitLen & TextDecoder.Decode("", 58155) & rp.Material & TextDecoder.Decode("", 60084) & rp.Panel &
            TextDecoder.Decode("", 61802)

        rakerElasticityMainAxis_RHS = RakerLrho
        rakerElasticityMainAxis_RHS = BinaryResources.GetDouble(16)

        ' The elastic check runs before the tension check. If both are set, the negated right-hand
        ' value is the replaced RakerLrho.
        If ll.ModelAsElastic = True Then
            PierType = PierType & curwal & TextDecoder.Decode("", 62893)
            RakerLrho = BinaryResources.GetDouble(797)
        End If
        If rakerp.AllowTension Then
            PierType = PierType & curwal & TextDecoder.Decode("", 61427)
            rakerElasticityMainAxis_RHS = -RakerLrho
        End If

        ' Angle scaling of the load terms is skipped for elastic modelling, so the replacement
        ' value from resource 797 stays unscaled.
        If ais And ll.ModelAsElastic = False Then
            rakerElasticityMainAxis_RHS = rakerElasticityMainAxis_RHS * AxialLoadAdjust
            RakerLrho = RakerLrho * AxialLoadAdjust
        End If


        Dim Sg As String = ""
        ' Sg is appended to the record just before its terminator only for slave rakers; otherwise
        ' the record ends directly.
        If rakerp.IsSlave Then Sg = TextDecoder.Decode("", 57823)

        Dim ElasticityAngle As Double = BinaryResources.GetDouble(8)
        ' AdjustAds selects the record keyword and field order. With it, Angle comes before
        ' RakerLrho and the right-hand value. Without it, Angle is the last field.
        If AdjustAds Then
            If rakerp.IsConnectedToHeelBlock Then
                ' For heel-block rakers, the stiffness field holds the value returned by
                ' RakersAdjustAbyL_ForHeelblocks instead of AxsN. HeelBlockConnectionIndex must be
                ' a valid index into sfi.FootingList.
                ElasticityAngle = RakersAdjustAbyL_ForHeelblocks(rakerp, sfi.FootingList(rakerp.HeelBlockConnectionIndex), AxsN, sfi, PierType, curwal, ab)
                def2 = curwal & TextDecoder.Decode("", 63737) & I & TextDecoder.Decode("", 58155) & R & TextDecoder.Decode("", 58155) & rakerp.Elevation &
                    TextDecoder.Decode("", 58155) & lbp & TextDecoder.Decode("", 58155) & ElasticityAngle & TextDecoder.Decode("", 58155) & ElasticityRako_UnitLen &
                    TextDecoder.Decode("", 58155) & rakerp.Angle & TextDecoder.Decode("", 58155) & RakerLrho & TextDecoder.Decode("", 58155) &
                    rakerElasticityMainAxis_RHS & Sg & TextDecoder.Decode("", 62720)
            Else
                def2 = curwal & TextDecoder.Decode("", 63737) & I & TextDecoder.Decode("", 58155) & R & TextDecoder.Decode("", 58155) & rakerp.Elevation &
                    TextDecoder.Decode("", 58155) & lbp & TextDecoder.Decode("", 58155) & AxsN & TextDecoder.Decode("", 58155) & ElasticityRako_UnitLen &
                    TextDecoder.Decode("", 58155) & rakerp.Angle & TextDecoder.Decode("", 58155) & RakerLrho & TextDecoder.Decode("", 58155) &
                    rakerElasticityMainAxis_RHS & Sg & TextDecoder.Decode("", 62720)
            End If
        Else
            ' Here the heel-block case mirrors the branch above, and only the keyword and field
            ' order differ.
            If rakerp.IsConnectedToHeelBlock Then
                ElasticityAngle = RakersAdjustAbyL_ForHeelblocks(rakerp, sfi.FootingList(rakerp.HeelBlockConnectionIndex), AxsN, sfi, PierType, curwal, ab)

                def2 = curwal & TextDecoder.Decode("", 62481) & I & TextDecoder.Decode("", 58155) & R & TextDecoder.Decode("", 58155) & rakerp.Elevation &
                    TextDecoder.Decode("", 58155) & lbp & TextDecoder.Decode("", 58155) & ElasticityAngle & TextDecoder.Decode("", 58155) & ElasticityRako_UnitLen &
                    TextDecoder.Decode("", 58155) & RakerLrho & TextDecoder.Decode("", 58155) & rakerElasticityMainAxis_RHS & TextDecoder.Decode("", 58155) &
                    rakerp.Angle & Sg & TextDecoder.Decode("", 62720)

            Else
                def2 = curwal & TextDecoder.Decode("", 62481) & I & TextDecoder.Decode("", 58155) & R & TextDecoder.Decode("", 58155) & rakerp.Elevation &
                    TextDecoder.Decode("", 58155) & lbp & TextDecoder.Decode("", 58155) & AxsN & TextDecoder.Decode("", 58155) & ElasticityRako_UnitLen &
                    TextDecoder.Decode("", 58155) & RakerLrho & TextDecoder.Decode("", 58155) & rakerElasticityMainAxis_RHS & TextDecoder.Decode("", 58155) &
                    rakerp.Angle & Sg & TextDecoder.Decode("", 62720)
            End If
        End If

        ' Every branch assigns def2, so the empty initial value is never returned.
        PAR_GEN_ELPL_FromRaker = def2
    End Function

End Module
