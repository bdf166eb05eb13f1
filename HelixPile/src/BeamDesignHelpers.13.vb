Partial Module BeamDesignHelpers
    Partial Public Class WalerSupport

        ''' <summary>
        ''' Rebuilds WALES from saved text: it discards one leading token, reads the entry count,
        ''' then adds and parses one WalerSupport per loop step, each FromString call moving the
        ''' shared CharIndex forward. SigFigs is passed as the version value that FromString
        ''' compares with 7.2. One more token is consumed after the entries so CharIndex ends past
        ''' this block. Each new support is parsed at list position i, so the loop's start index
        ''' must line up with the freshly cleared list.
        ''' </summary>
        Sub WaleSupportsFromString(ByRef WALES As List(Of WalerSupport), ByRef AllText As String, ByRef CharIndex As Integer, ByRef SigFigs As Double, ByRef SepChar As String)
            Dim i, icnt As Integer
            UnitConversions.GetTextToCharNew(AllText, CharIndex, ChrW(BinaryResources.GetInt(24)))
            icnt = CInt(UnitConversions.GetTextToCharNew(AllText, CharIndex, ChrW(BinaryResources.GetInt(24))))
            WALES.Clear()
            If icnt >= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To icnt Step BinaryResources.GetInt(0)
                    WALES.Add(New WalerSupport)
                    WALES(i).FromString(AllText, SepChar, SigFigs, CharIndex)
                Next
            End If
            UnitConversions.GetTextToCharNew(AllText, CharIndex, ChrW(BinaryResources.GetInt(24)))

        End Sub
        ''' <summary>
        ''' Effective width of the selected section: the beam depth D for Type 0 sections or the
        ''' slab Height for the other matched type, scaled by Span. An unmatched section type gives
        ''' zero.
        ''' </summary>
        Function WaleSupportEffectiveWidth(ByRef Sections As List(Of WaleSectionModule.WaleSection), ByRef AS_Soil As ProjectInfoHelper.ProjectInfo2) As Double
            Dim EffWidth As Double
            Select Case Sections(SectionIndex).Type

                Case 0
                    EffWidth = Sections(SectionIndex).BM.D
                Case BinaryResources.GetInt(0)
                    EffWidth = Sections(SectionIndex).SL.Height

            End Select
            Return EffWidth * AS_Soil.Span
        End Function

        ''' <summary>
        ''' Returns Length unchanged when RadiusType matches the first test. For RadiusType 0 it
        ''' caps the arc length against a multiple of SupportRadius and converts it to an angular
        ''' spacing with Asin. It then rounds the number N of spacings that fit in the full constant
        ''' and returns the chord-like value built from the evened spacing QF. Any other RadiusType
        ''' returns the Double default of zero.
        ''' </summary>
        Function DetermineLengthForCircularWaler(ByRef DS As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer, ByRef SP As SoilReinforcement.Support, ByRef SupportRadius As Double) As Double

            If RadiusType = BinaryResources.GetInt(0) Then Return Length

            If RadiusType = 0 Then

                Dim ARC_LENGTH As Double = Length
                Dim CTC_2 As Double
                Dim N As Integer
                Dim QF As Double

                ARC_LENGTH = System.Math.Min(ARC_LENGTH, BinaryResources.GetDouble(10) * SupportRadius / BinaryResources.GetDouble(92))

                CTC_2 = BinaryResources.GetDouble(11) * Math.Asin(BinaryResources.GetDouble(17) * ARC_LENGTH / SupportRadius)
                ' CInt rounds to the nearest integer with ties to even, so QF on the next line is
                ' the full constant split into N equal parts, generally a little different from
                ' CTC_2.
                N = CInt(BinaryResources.GetDouble(397) / CTC_2)
                QF = BinaryResources.GetDouble(397) / N

                Return BinaryResources.GetDouble(11) * SupportRadius * Math.Sin(QF / BinaryResources.GetDouble(11))
            End If

        End Function
        ''' <summary>
        ''' For the matching ShapeType the width comes from the support's distance to a wall face
        ''' rather than from Width. DIST_RIGHT and DIST_LEFT measure from SP.BaseOffset either to
        ''' ProjectInfo.Right or to the first left-surface point, depending on each wall's DR_Side.
        ''' The result is picked by SP.WallIndex. B_Override is returned only for other shapes or
        ''' when WallIndex matches neither case, so the two-wall override is reached only in that
        ''' last situation.
        ''' </summary>
        Function DetermineAutoWidthForBoxWaler(ByRef DS As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer, ByRef SP As SoilReinforcement.Support) As Double

            Dim B_Override As Double = Width

            If DS.ShapeType = BinaryResources.GetInt(0) Then
                Dim DIST_RIGHT, DIST_LEFT As Double


                If DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).DR_Side <= BinaryResources.GetInt(1) Then
                    DIST_RIGHT = DS.ProjectInfo.Right - SP.BaseOffset
                Else
                    DIST_RIGHT = SP.BaseOffset - DS.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
                End If

                ' With a single wall DIST_LEFT stays zero, so a support whose WallIndex selects
                ' the left value gets a width of zero.
                If DS.GetNumberOfWalls > BinaryResources.GetInt(1) Then

                    If DS.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).DR_Side <= BinaryResources.GetInt(1) Then
                        DIST_LEFT = DS.ProjectInfo.Right - SP.BaseOffset
                    Else
                        DIST_LEFT = SP.BaseOffset - DS.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
                    End If

                    If (DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).DR_Side < BinaryResources.GetInt(1)) And (DS.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).DR_Side > BinaryResources.GetInt(1)) Then
                        B_Override = Math.Abs(DS.Walls(BinaryResources.GetInt(0)).MyWall.X + DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).RightSurface(BinaryResources.GetInt(1)).X)
                    End If
                End If

                Select Case SP.WallIndex
                    Case 0
                        Return DIST_RIGHT
                    Case BinaryResources.GetInt(0)
                        Return DIST_LEFT
                End Select

            End If

            Return B_Override
        End Function
        ''' <summary>
        ''' Same wall-distance logic as DetermineAutoWidthForBoxWaler, used here as the automatic
        ''' radius. When the two walls have opposite DR_Side settings, the distance for the
        ''' support's own wall is replaced by its absolute offset from PD_X. PD_X is the sum of the
        ''' two wall positions divided by a resource constant, and both opposite orders run the same
        ''' replacement. A WallIndex matching neither case returns zero.
        ''' </summary>
        Function DetermineAutoEffectiveRadiusCircularWaler(ByRef DS As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer, ByRef SP As SoilReinforcement.Support) As Double
            Dim DistR, PD_X, DistL As Double

            If DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).DR_Side <= BinaryResources.GetInt(1) Then
                DistR = DS.ProjectInfo.Right - SP.BaseOffset
            Else
                DistR = SP.BaseOffset - DS.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
            End If

            If DS.GetNumberOfWalls > BinaryResources.GetInt(1) Then

                If DS.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).DR_Side <= BinaryResources.GetInt(1) Then
                    DistL = DS.ProjectInfo.Right - SP.BaseOffset
                Else
                    DistL = SP.BaseOffset - DS.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
                End If

                If (DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).DR_Side < BinaryResources.GetInt(1)) And (DS.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).DR_Side > BinaryResources.GetInt(1)) Then
                    PD_X = (DS.Walls(BinaryResources.GetInt(0)).MyWall.X + DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).RightSurface(BinaryResources.GetInt(1)).X) / BinaryResources.GetDouble(11)
                    Select Case SP.WallIndex
                        Case 0
                            DistR = Math.Abs(PD_X - SP.BaseOffset)
                        Case BinaryResources.GetInt(0)
                            DistL = Math.Abs(SP.BaseOffset - PD_X)
                    End Select
                End If
                If (DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).DR_Side > BinaryResources.GetInt(1)) And (DS.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).DR_Side < BinaryResources.GetInt(1)) Then
                    PD_X = (DS.Walls(BinaryResources.GetInt(0)).MyWall.X + DS.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).RightSurface(BinaryResources.GetInt(1)).X) / BinaryResources.GetDouble(11)
                    Select Case SP.WallIndex
                        Case 0
                            DistR = Math.Abs(PD_X - SP.BaseOffset)
                        Case BinaryResources.GetInt(0)
                            DistL = Math.Abs(SP.BaseOffset - PD_X)
                    End Select
                End If
            End If

            Select Case SP.WallIndex
                Case 0
                    Return DistR
                Case BinaryResources.GetInt(0)
                    Return DistL
            End Select


        End Function
        ''' <summary>
        ''' Axial force carried by the waler. Type 0 scales the support force by the_B over a
        ''' constant. Type 1 spreads supports at N equal angular steps QF, gives each the
        ''' chord-based force SUP_Force, and sums the absolute sine components before dividing by a
        ''' constant. Type 2 multiplies and divides by the same resource value, so it reduces to
        ''' the_Radius·force, for example 5 × 100 = 500. Other types return zero.
        ''' </summary>
        Function CalculateAxialForce(ByRef Sp As SoilReinforcement.Support, ByRef SupportIndex As Integer, ByRef the_B As Double, ByRef the_L As Double, ByRef the_Radius As Double) As Double
            Select Case Me.Type
                Case 0
                    Return the_B * Sp.AxialForces(SupportIndex) / BinaryResources.GetDouble(11)

                Case 1
                    Dim ARC_LENGTH As Double
                    Dim CTC_2 As Double
                    Dim N As Integer
                    Dim QF As Double
                    Dim SumSP_FORCE As Double
                    Dim SUP_Force As Double
                    Dim SP_ANG As Double
                    Dim i As Integer

                    ARC_LENGTH = Math.Min(the_L, BinaryResources.GetDouble(10) * the_Radius * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92))

                    CTC_2 = BinaryResources.GetDouble(11) * Math.Asin(BinaryResources.GetDouble(17) * ARC_LENGTH / the_Radius)
                    N = CInt(BinaryResources.GetDouble(397) / CTC_2)
                    QF = BinaryResources.GetDouble(397) / N

                    SUP_Force = BinaryResources.GetDouble(11) * the_Radius * Math.Sin(QF / BinaryResources.GetDouble(11)) * Sp.AxialForces(SupportIndex)

                    SumSP_FORCE = BinaryResources.GetDouble(8)
                    ' SP_ANG is in radians for Math.Sin. Taking the absolute value makes supports
                    ' on both halves add rather than cancel.
                    For i = BinaryResources.GetInt(1) To N Step BinaryResources.GetInt(0)
                        SP_ANG = QF * i
                        SumSP_FORCE += Math.Abs(Math.Sin(SP_ANG)) * SUP_Force
                    Next
                    Return SumSP_FORCE / BinaryResources.GetDouble(15)

                Case 2
                    Return the_Radius * BinaryResources.GetDouble(11) * Sp.AxialForces(SupportIndex) / BinaryResources.GetDouble(11)

            End Select
        End Function
        ''' <summary>
        ''' Fills Ltotal, B and R (all ByRef) from this support's Length, Width and Radius, then
        ''' overrides them per Type using the automatic geometry helpers, with SupportIndex passed
        ''' as their WallIndex argument. For Type 1 the radius is resolved first because the
        ''' circular length is computed from it. Type 2 sets Ltotal to a resource constant.
        ''' </summary>
        Sub SetDimensions(ByRef Ltotal As Double, ByRef B As Double, ByRef R As Double, ByRef SupportIndex As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Sup As SoilReinforcement.Support)
            Ltotal = Length
            B = Width
            R = Radius
            Select Case Me.Type
                Case 0

                    If DS.ShapeType = BinaryResources.GetInt(0) Then
                        Ltotal = DS.Depth2
                        B = DetermineAutoWidthForBoxWaler(DS, SupportIndex, Sup)

                    End If

                Case 1
                    If RadiusType = 0 Then
                        R = DetermineAutoEffectiveRadiusCircularWaler(DS, SupportIndex, Sup)

                    End If
                    Ltotal = DetermineLengthForCircularWaler(DS, SupportIndex, Sup, R)
                Case 2
                    If RadiusType = 0 Then
                        R = DetermineAutoEffectiveRadiusCircularWaler(DS, SupportIndex, Sup)
                    End If
                    Ltotal = BinaryResources.GetDouble(8)

            End Select
        End Sub
        ''' <summary>
        ''' Derives the axial force and moments for one active support and stores them in SP's
        ''' per-support arrays; inactive supports are left untouched. Ltotal comes from the caller
        ''' and only multiplies the stored moments at the end.
        ''' </summary>
        Sub CalculateSupportLoadsAndMoments(ByRef SP As SoilReinforcement.Support, ByRef SupportIndex As Integer, ByRef the_Sections As List(Of WaleSectionModule.WaleSection), ByRef Ltotal As Double, ByRef ds As SummaryTableBuilder.DesignSection)
            Dim Fx_Axial, M33, M22_Left, M22_Right, M22_RightNeg, L_Effective, R_Effective, B_Effective As Double
            If SP.IsActive(SupportIndex) = False Then Exit Sub
            L_Effective = Length
            B_Effective = Width
            R_Effective = Radius
            Dim Lmax As Double = BinaryResources.GetDouble(397) * R_Effective / BinaryResources.GetDouble(92)
            If L_Effective > Lmax Then L_Effective = Lmax
            ' SetDimensions overwrites all three effective values ByRef, starting again from
            ' Length, Width and Radius before making its Type-specific changes.
            SetDimensions(L_Effective, B_Effective, R_Effective, SupportIndex, ds, SP)

            ' Fx_Axial feeds both the eccentricity moment below and SP.Anchors at the end, which
            ' CalculateSteelCap later reads as the axial load.
            Fx_Axial = CalculateAxialForce(SP, SupportIndex, B_Effective, L_Effective, R_Effective)

            ' Waler types other than the one compared here get moments from the support force and
            ' effective length. BendingType 0 has no M33 and a positive M22_Left; the other
            ' matched type has a negative M33 plus a positive M22_Left, each with its own resource
            ' denominator. M22_Right is the end shear F·L over a constant, and M22_RightNeg is its
            ' mirror.
            If Me.Type <> BinaryResources.GetInt(3) Then
                Select Case BendingType
                    Case 0
                        M33 = BinaryResources.GetDouble(8)
                        M22_Left = SP.AxialForces(SupportIndex) * Math.Pow(L_Effective, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
                        M22_Right = SP.AxialForces(SupportIndex) * L_Effective / BinaryResources.GetDouble(11)
                        M22_RightNeg = -M22_Right
                    Case BinaryResources.GetInt(0)
                        M33 = -SP.AxialForces(SupportIndex) * Math.Pow(L_Effective, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(95)
                        M22_Left = SP.AxialForces(SupportIndex) * Math.Pow(L_Effective, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(306)
                        M22_Right = SP.AxialForces(SupportIndex) * L_Effective / BinaryResources.GetDouble(11)
                        M22_RightNeg = -M22_Right
                End Select


                Dim m_22_ecc As Double = FindEccentricityMomentsXX(Fx_Axial, the_Sections, ds.ProjectInfo)


                ' The eccentricity moment always increases the magnitude of M22_Left while keeping
                ' its sign: with m_22_ecc = ±2, 10 becomes 12 and −10 becomes −12. For the second
                ' bending type M33 moves the opposite way, so a negative M33 paired with a
                ' positive M22_Left grows more negative.
                Select Case BendingType
                    Case 0
                        If M22_Left >= BinaryResources.GetDouble(8) Then
                            M22_Left += Math.Abs(m_22_ecc)
                        Else
                            M22_Left += -Math.Abs(m_22_ecc)
                        End If

                    Case BinaryResources.GetInt(0)

                        If M22_Left >= BinaryResources.GetDouble(8) Then
                            M33 += -Math.Abs(m_22_ecc)
                            M22_Left += Math.Abs(m_22_ecc)
                        Else
                            M33 += Math.Abs(m_22_ecc)
                            M22_Left += -Math.Abs(m_22_ecc)
                        End If
                End Select

            Else
                ' This type takes no span moments. Instead, b_FACTOR is an angle from
                ' VerticalLength over the radius and MAX_M33 is the resulting offset (constant −
                ' cos b)·R. Its product with the axial force is added to M22_Left, which starts at
                ' zero, while M33 and both shears stay zero.
                Dim b_FACTOR As Double = ((Me.VerticalLength * BinaryResources.GetDouble(17)) / (BinaryResources.GetDouble(397) * R_Effective))
                Dim MAX_M33 As Double = (BinaryResources.GetDouble(9) - Math.Cos(b_FACTOR)) * R_Effective
                Dim littleb As Double = Math.Abs(Fx_Axial * MAX_M33)
                M22_Left += littleb
            End If
            ' Results go into general-purpose Support arrays whose slots CalculateSteelCap reads
            ' back: MomentsPrimary, LeftMoments, RightMoments, AdhesionFactors (positive shear)
            ' and AuxValue6 (negative shear). Changing which slot holds which value means changing
            ' both methods. The AuxValue entries hold the same values multiplied by Ltotal.
            SP.LeftMoments(SupportIndex) = M33
            SP.RightMoments(SupportIndex) = M33
            SP.MomentsPrimary(SupportIndex) = M22_Left
            SP.AuxValue2(SupportIndex) = M33 * Ltotal
            SP.AuxValue3(SupportIndex) = M33 * Ltotal
            SP.MomentsPrimary(SupportIndex) = M22_Left
            SP.AuxValue1(SupportIndex) = M22_Left * Ltotal
            SP.AdhesionFactors(SupportIndex) = M22_Right
            SP.AuxValue6(SupportIndex) = M22_RightNeg
            SP.AuxValue7(SupportIndex) = M22_Right * Ltotal
            SP.AuxValue8(SupportIndex) = M22_RightNeg * Ltotal


            ' Anchors is allocated on first use from IsActive's upper bound before the axial force
            ' is stored at SupportIndex.
            If SP.Anchors Is Nothing Then ReDim SP.Anchors(SP.IsActive.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
            SP.Anchors(SupportIndex) = Fx_Axial


        End Sub
        ''' <summary>
        ''' Eccentric moment: section depth (D or Height) times eccPercent over a constant, raised
        ''' to at least eccMin, scaled by Span, then multiplied by the axial force. An unmatched
        ''' section type leaves the depth term at zero, so eccMin alone applies.
        ''' </summary>
        Function FindEccentricityMomentsXX(ByRef Fx_Axial As Double, ByRef the_Sections As List(Of WaleSectionModule.WaleSection), ByRef BasicI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim EccD As Double
            Select Case the_Sections(SectionIndex).Type
                Case 0
                    EccD = the_Sections(SectionIndex).BM.D * eccPercent / BinaryResources.GetDouble(88)
                Case BinaryResources.GetInt(0)
                    EccD = the_Sections(SectionIndex).SL.Height * eccPercent / BinaryResources.GetDouble(88)

            End Select
            EccD = Math.Max(EccD, eccMin)
            EccD *= BasicI.Span

            Return EccD * Fx_Axial
        End Function
        ''' <summary>
        ''' Builds the load-case label LC and hands the check to the routine matching the section:
        ''' steel, concrete, or the jack beam at HSWs(SectionIndex) when UseHydraulicWalers is set.
        ''' String.Concat treats the unfilled LCParts slots as empty strings. Prefix and ComboError
        ''' are passed without being assigned here, and the steel path passes Mat for both of
        ''' CalculateSteelCap's material arrays.
        ''' </summary>
        Sub CalculateCapacity(ByRef S As SoilReinforcement.Support, ByRef Sections As List(Of WaleSectionModule.WaleSection), ByRef SupportIndex As Integer, ByRef NumWales As Integer, ByRef BeamNumber As Integer, ByRef WalerOpt As SteelCodes.SteelCode, ByRef ConcCode As ConcreteCodeDefaults.ConcreteCode, ByRef CMC() As MaterialRoutines.Material, ByRef Mat() As MaterialRoutines.Material, ByRef SMC() As MaterialRoutines.Material, ByRef AS_Soil As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DefaultSF As Double, ByRef HSWs As List(Of BeamJackModule.JackBeam))

            Dim LCParts(BinaryResources.GetInt(16) - 1) As String
            LCParts(BinaryResources.GetInt(1)) = CStr(NumWales)
            LCParts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60197)
            LCParts(BinaryResources.GetInt(3)) = CStr(BeamNumber)
            LCParts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61256)
            LCParts(BinaryResources.GetInt(15)) = CStr(SupportIndex)
            Dim Prefix As String
            Dim LC As String = String.Concat(LCParts)
            Dim positiveMoment As Boolean
            Dim ComboError As String

            If Not UseHydraulicWalers Then
                ' positiveMoment is set only for multiple channel beams with one specific beam
                ' count; otherwise it keeps its False default.
                If Sections(SectionIndex).Type = 0 AndAlso (Sections(SectionIndex).IsChannel And Sections(SectionIndex).UseMultipleBeams) AndAlso Sections(SectionIndex).nBeams = BinaryResources.GetInt(3) Then
                    positiveMoment = BinaryResources.GetInt(0) <> 0
                End If
                ' Each branch exits immediately, so at most one capacity routine runs. A section
                ' type matching neither check falls through, and nothing is computed.
                If Sections(SectionIndex).Type = 0 Then
                    CalculateSteelCap(S, SupportIndex, Sections(SectionIndex), ComboError, WalerOpt, Mat, AS_Soil, DefaultSF, Prefix, LC, positiveMoment, Mat, DS)
                    Exit Sub
                End If
                If Sections(SectionIndex).Type = BinaryResources.GetInt(0) Then
                    CalculateConcreteCap(S, SupportIndex, Sections(SectionIndex), ComboError, ConcCode, CMC, SMC, AS_Soil, DefaultSF, DS, Prefix, LC)
                    Exit Sub
                End If
            Else
                CalculateSteelCapHydraulicWaler(S, SupportIndex, HSWs(SectionIndex), ComboError, WalerOpt, Mat, AS_Soil, DefaultSF, Prefix, LC, positiveMoment)
            End If

        End Sub
        ''' <summary>
        ''' Runs nCases steel beam checks for one support. Each is a copy of the section beam with E
        ''' and Fy from SMC, loaded with factored per-beam forces from the arrays written by
        ''' CalculateSupportLoadsAndMoments. The case with the highest StressCheck governs, and its
        ''' per-beam capacities are multiplied back by NUM_PILE into the support's result arrays.
        ''' The type compared at the end is also checked against circular ring buckling.
        ''' </summary>
        Sub CalculateSteelCap(ByRef S As SoilReinforcement.Support, ByRef SupportIndex As Integer, ByRef WaleSec As WaleSectionModule.WaleSection, ByRef ComboError As String, ByRef WalerOpt As SteelCodes.SteelCode, ByRef Mat() As MaterialRoutines.Material, ByRef AS_Soil As ProjectInfoHelper.ProjectInfo2, ByRef DefaultSF As Double, ByVal Prefix As String, ByVal LC As String, ByRef positiveMoment As Boolean, ByRef SMC() As MaterialRoutines.Material, ByRef DS As SummaryTableBuilder.DesignSection)

            Dim Beams() As SteelBeamXml.SteelBeamSection
            Dim STR_CAP() As SteelBeamXml.BeamCheckData
            Dim BM_Analysis_Type() As BeamLoadFunctions.BeamLoad
            Dim Story_Arr() As String
            Dim mat_index_O(), Beam_Num() As Integer
            ' Loads are divided by NUM_PILE so each beam is checked for its share, and capacities
            ' are multiplied back afterwards; with nBeams = 2, a moment of 100 becomes 50 per
            ' beam. nBeams is raised to at least the resource minimum, and because the section is
            ' passed ByRef, that change stays on it.
            Dim NUM_PILE As Integer = BinaryResources.GetInt(0)
            If WaleSec.UseMultipleBeams Then
                WaleSec.nBeams = Math.Max(WaleSec.nBeams, BinaryResources.GetInt(0))
                NUM_PILE = WaleSec.nBeams
            End If
            Dim Pcurrent, Ip, nCases, MMax_index As Integer
            nCases = BinaryResources.GetInt(3)
            ReDim Beams(nCases + BinaryResources.GetInt(0) - 1)
            ReDim STR_CAP(nCases + BinaryResources.GetInt(0) - 1)
            ReDim BM_Analysis_Type(nCases + BinaryResources.GetInt(0) - 1)
            ReDim mat_index_O(nCases + BinaryResources.GetInt(0) - 1)
            ReDim Beam_Num(nCases + BinaryResources.GetInt(0) - 1)
            ReDim Story_Arr(nCases + BinaryResources.GetInt(0) - 1)
            Dim Story_STR(nCases + BinaryResources.GetInt(0) - 1) As FormulaFormatting.FractionBuilder

            ' DefaultSF is ByRef, so replacing it for service checks also changes the caller's
            ' value for any later use.
            If WalerOpt.IsService Then
                DefaultSF = BinaryResources.GetDouble(9)
            End If

            Dim w_Kips_In As Double
            Dim CheckMessage As String
            Dim Checker As SteelDesignChecks.BeamChecker
            Dim StressCheckNorm, Mmax As Double

            For Ip = BinaryResources.GetInt(1) To nCases Step BinaryResources.GetInt(0)
                Beams(Ip) = WaleSec.BM
                Beams(Ip).E = SMC(WaleSec.SteelMatIndex).ElasticModulus
                Beams(Ip).Fy = SMC(WaleSec.SteelMatIndex).Stresses(BinaryResources.GetInt(1))
                Story_Arr(Ip) = TextDecoder.Decode("", 59763) & CStr(Ip)
                mat_index_O(Ip) = WaleSec.SteelMatIndex
                Beam_Num(Ip) = Ip
                STR_CAP(Ip).Kx = BinaryResources.GetDouble(9)
                STR_CAP(Ip).Ky = BinaryResources.GetDouble(9)
                STR_CAP(Ip).IsSwayFrame = BinaryResources.GetInt(1) <> 0
                STR_CAP(Ip).GoverningClause = CStr(WalerOpt.Index)
                STR_CAP(Ip).CheckCode = WaleSec.SteelMatIndex
                STR_CAP(Ip).IsBraced = BinaryResources.GetInt(1) <> 0
                STR_CAP(Ip).AppliedLoad = BinaryResources.GetDouble(8)
                STR_CAP(Ip).PhiFactor = BinaryResources.GetDouble(8)
                STR_CAP(Ip).Eccentricity = BinaryResources.GetDouble(9)
                STR_CAP(Ip).FlexuralCapacity = BinaryResources.GetDouble(9)
                STR_CAP(Ip).ShearCapacity = BinaryResources.GetDouble(9)
                Beams(Ip).DES = TextDecoder.Decode("", 63521) & CStr(Ip)
                Beams(Ip).Name = Beams(Pcurrent).DES
                Beams(Ip).Section = Beams(Pcurrent).Name
                STR_CAP(Ip).Ltotal = Length
                STR_CAP(Ip).Ly = VerticalLength
                STR_CAP(Ip).Lx = Length
                STR_CAP(Ip).Lb = VerticalLength

                Story_STR(Ip) = New FormulaFormatting.FractionBuilder
            Next

            ' Self-weight moment from Gap, the beam's unit weight W and VerticalLength, applied as
            ' MomentY in the first case only.
            w_Kips_In = AS_Soil.Gap * WaleSec.BM.W * Math.Pow(VerticalLength, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
            ' The three cases share the same factored axial force. The first uses MomentsPrimary
            ' with self-weight and no shear, the second LeftMoments with the AdhesionFactors
            ' shear, and the third RightMoments with the AuxValue6 shear. Each case also gets a
            ' report heading plus the factor and beam count.
            Pcurrent = BinaryResources.GetInt(0)
            BM_Analysis_Type(Pcurrent).MomentX = DefaultSF * S.MomentsPrimary(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).MomentY = DefaultSF * w_Kips_In
            BM_Analysis_Type(Pcurrent).AxialForce = DefaultSF * S.Anchors(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).ShearX = BinaryResources.GetDouble(8)
            BM_Analysis_Type(Pcurrent).ShearY = BinaryResources.GetDouble(8)
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 57982))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 63016) & Math.Round(DefaultSF, BinaryResources.GetInt(2)))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 58488) & Math.Round(CDec(NUM_PILE), BinaryResources.GetInt(1)))
            Pcurrent = BinaryResources.GetInt(1)
            BM_Analysis_Type(Pcurrent).MomentX = DefaultSF * S.LeftMoments(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).MomentY = BinaryResources.GetDouble(8)
            BM_Analysis_Type(Pcurrent).AxialForce = DefaultSF * S.Anchors(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).ShearX = DefaultSF * S.AdhesionFactors(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).ShearY = BinaryResources.GetDouble(8)
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 61607))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 63016) & Math.Round(DefaultSF, BinaryResources.GetInt(2)))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 58488) & Math.Round(CDec(NUM_PILE), BinaryResources.GetInt(1)))
            Pcurrent = BinaryResources.GetInt(3)
            BM_Analysis_Type(Pcurrent).MomentX = DefaultSF * S.RightMoments(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).MomentY = BinaryResources.GetDouble(8)
            BM_Analysis_Type(Pcurrent).AxialForce = DefaultSF * S.Anchors(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).ShearX = DefaultSF * S.AuxValue6(SupportIndex) / NUM_PILE
            BM_Analysis_Type(Pcurrent).ShearY = BinaryResources.GetDouble(8)
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 57576))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 63016) & Math.Round(DefaultSF, BinaryResources.GetInt(2)))
            Story_STR(Pcurrent).Add_SimpleText(TextDecoder.Decode("", 58488) & Math.Round(CDec(NUM_PILE), BinaryResources.GetInt(1)))

            Checker = New SteelDesignChecks.BeamChecker

            ' The StressCheck, Utilization, Pa, SlendernessRatio and TorsionalDemand values read
            ' below come from STR_CAP after these calls.
            For Pcurrent = BinaryResources.GetInt(1) To Beams.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Checker.Analyze_SteelBeamComb(Beams(Pcurrent), BM_Analysis_Type(Pcurrent), STR_CAP(Pcurrent), CheckMessage, WalerOpt, AS_Soil.UnitSystem, mat_index_O(Pcurrent), positiveMoment, Story_STR(Pcurrent), AS_Soil, Nothing)
            Next

            S.StressCheck(SupportIndex) = BinaryResources.GetDouble(8)
            S.UtilizationStr(SupportIndex) = BinaryResources.GetDouble(8)

            ' StressCheckNorm divides the allowable results below. It is DefaultSF unless a
            ' service code with the matching Label flag uses a resource constant instead.
            StressCheckNorm = DefaultSF
            If WalerOpt.IsService And (If(WalerOpt.Label, 1, 0) = BinaryResources.GetInt(1)) Then
                StressCheckNorm = BinaryResources.GetDouble(9)
            End If

            ' Mmax starts at zero and >= lets a later equal value win, so if every StressCheck is
            ' negative, the first case index stays.
            MMax_index = BinaryResources.GetInt(1)
            For Pcurrent = BinaryResources.GetInt(1) To nCases Step BinaryResources.GetInt(0)
                If STR_CAP(Pcurrent).StressCheck >= Mmax Then
                    MMax_index = Pcurrent
                    Mmax = STR_CAP(Pcurrent).StressCheck
                End If
            Next

            ' Per-beam results are scaled to the whole waler by NUM_PILE, and allowable values are
            ' also divided by StressCheckNorm. Pa = 200 with 2 beams and a norm of 1.5 gives
            ' PultSTR = 400 and PallSTR ≈ 266.7.
            S.AuxValue9(SupportIndex) = STR_CAP(BinaryResources.GetInt(1)).Utilization * NUM_PILE / StressCheckNorm
            S.AuxValue10(SupportIndex) = STR_CAP(BinaryResources.GetInt(0)).Deflection * NUM_PILE / StressCheckNorm
            S.StressCheck(SupportIndex) = STR_CAP(MMax_index).StressCheck
            S.UtilizationStr(SupportIndex) = S.StressCheck(SupportIndex)
            S.PallSTR(SupportIndex) = STR_CAP(MMax_index).Pa * NUM_PILE / StressCheckNorm
            S.PultSTR(SupportIndex) = STR_CAP(MMax_index).Pa * NUM_PILE
            'set the max pall and pult, independent of service or strength
            S.Pall(SupportIndex) = S.PallSTR(SupportIndex)
            S.Pult(SupportIndex) = S.PultSTR(SupportIndex)
            S.Depths(SupportIndex) = STR_CAP(MMax_index).SlendernessRatio * NUM_PILE
            S.Elevations(SupportIndex) = STR_CAP(MMax_index).SlendernessRatio * NUM_PILE / StressCheckNorm
            S.AxialForces2(SupportIndex) = STR_CAP(MMax_index).TorsionalDemand * NUM_PILE
            S.OverloadValues(SupportIndex) = STR_CAP(MMax_index).TorsionalDemand * NUM_PILE / StressCheckNorm
            S.AuxValue4(SupportIndex) = STR_CAP(BinaryResources.GetInt(1)).SlendernessRatio * NUM_PILE
            ' The first case's formulas are always added to the report, and the other two only
            ' when their moment is non-zero, so a waler with zero M33 shows a single case.
            S.MyXML(SupportIndex).Formulas.AddRange(Story_STR(BinaryResources.GetInt(0)).Formulas)


            If S.LeftMoments(SupportIndex) <> BinaryResources.GetDouble(8) Then
                S.MyXML(SupportIndex).Formulas.AddRange(Story_STR(BinaryResources.GetInt(1)).Formulas)
            End If
            If S.RightMoments(SupportIndex) <> BinaryResources.GetDouble(8) Then
                S.MyXML(SupportIndex).Formulas.AddRange(Story_STR(BinaryResources.GetInt(3)).Formulas)
            End If

            Dim Ltotal, B, R As Double
            ' For the type compared here, SetDimensions recomputes the radius, and ring buckling
            ' is checked with the combined Ixx of all beams. If that capacity is below PultSTR it
            ' replaces PultSTR, and PallSTR is capped at buckling times WalerOpt.Thickness for
            ' service codes or buckling over StressCheckNorm otherwise. Both branches return
            ' early.
            If Me.Type = BinaryResources.GetInt(3) Then
                SetDimensions(Ltotal, B, R, SupportIndex, DS, S)

                Dim RingBuckling_P As Double
                RingBuckling_P = Me.CircularRingBuckingCapacity(WaleSec.BM.Ixx * NUM_PILE, Mat(WaleSec.SteelMatIndex).ElasticModulus, R, BinaryResources.GetDouble(9), AS_Soil, S.MyXML(SupportIndex))
                If RingBuckling_P < S.PultSTR(SupportIndex) Then
                    S.MyXML(SupportIndex).Add_SimpleText(TextDecoder.Decode("", 60319))
                    If WalerOpt.IsService Then
                        S.PultSTR(SupportIndex) = RingBuckling_P
                        S.PallSTR(SupportIndex) = Math.Min(S.PallSTR(SupportIndex), RingBuckling_P * WalerOpt.Thickness)
                        Exit Sub
                    End If
                    S.PultSTR(SupportIndex) = RingBuckling_P
                    S.PallSTR(SupportIndex) = Math.Min(S.PallSTR(SupportIndex), RingBuckling_P / StressCheckNorm)
                    Exit Sub
                End If
                S.MyXML(SupportIndex).Add_SimpleText(TextDecoder.Decode("", 60947))

            End If

        End Sub
    End Class

End Module
