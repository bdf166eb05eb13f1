Partial Friend Module SectionModule

    Partial Public Class ConcreteSection

        ' Set by the shear-capacity routines for an internally post-tensioned section with no external casing.
        Public IsDrilledPile As Boolean

        '-Section Definitions------------------------------------------------------------
        '---------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------

        Public Const SlabLayerTop As Integer = 0

        Public Const ShearFactor As Integer = 3

        '-------------------------User Rebar --------------------------
        Public Sub UserRebarsFromString(ByRef bufferstring As String, ByRef pos As Integer, ByRef Element As ConcreteSection, ByRef iversion As Double, ByRef FileName As String)
            ' pos is passed ByRef, so every read here and in ReinforcementLayerFullFromString
            ' shares one cursor into bufferstring. The fields must therefore be read in exactly
            ' the order they were written, each ending at the delimiter character built from
            ' resource 24.
            Element.UseUserRebars = CBool(UnitConversions.GetTextToCharNew(bufferstring, pos, ChrW(BinaryResources.GetInt(24))))
            Dim rebarmax As Integer
            ' The layer count is read before any layer data because the loop below needs it to
            ' know how many layer records follow in the buffer.
            rebarmax = CInt(UnitConversions.GetTextToCharNew(bufferstring, pos, ChrW(BinaryResources.GetInt(24))))

            ' Clearing first means loading into a section that already holds user rebars replaces
            ' its layers rather than appending to them.
            Element.UserRebars.Clear()
            ' When the stored count is below the loop's lower bound, the list stays empty and no
            ' layer records are read from the buffer.
            If rebarmax >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To rebarmax Step BinaryResources.GetInt(0)
                    Dim r1 = New SectionModule.ReinforcementLayer()
                    Element.UserRebars.Add(r1)
                    ' Each layer is added to the list empty and then filled from the buffer.
                    ' Element.UserRebars(i) is an indexer, so VB passes a temporary ByRef and
                    ' writes it back through the indexer afterwards. The filled layer ends up in
                    ' the list whether ReinforcementLayer is a class or a structure.
                    ReinforcementLayerFullFromString(bufferstring, pos, Element.UserRebars(i), FileName)
                Next
            End If
        End Sub

        ''' <summary>
        ''' PLoad(i) and MajorLoad(i) form one load point, and the results go to retMx(i), retP(i)
        ''' and IUR(i) at the same index. The output arrays must reach at least PLoad's upper bound.
        ''' An exception anywhere in the loop ends it through the outer Try, so later points keep
        ''' whatever the caller left in them.
        ''' </summary>
        Public Sub UltimateMoments_STRChecksStageMultiplePoints(ByRef Sec As ConcreteSection, ByRef StrengthOutput As Boolean, ByRef PLoad() As Double, ByRef MajorLoad() As Double,
    ByRef retMx() As Double, ByRef retP() As Double, ByRef IUR() As Double)
            'Returns the ultimate capacities of the section for each load point as well as the instantaneous section unit usage ratio
            Dim InitAxial1, InitAxial2, InitMoment1, InitMoment2 As Object

            '-----------Recalculate Ultimate Design Strengths Section------------------------
            Try
                ' Reference capacities are taken once at the resource 8 value and held in Object
                ' variables. If either envelope call fails, its variables stay Nothing, and the
                ' CDbl calls in the loop turn Nothing into 0.
                DetermineAllowableAxialLoadFromEnvelope(Sec, InitAxial1, InitAxial2, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0)
            Catch ex As Exception
            End Try
            Try
                DetermineAllowableMomentsFromEnvelope(Sec, InitMoment1, InitMoment2, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
            Catch ex As Exception
            End Try
            '-----------Check stress for each load point------------------------
            Try
                Dim AxialCap1, AxialCap2, MomentCap2, MomentCap1, Pcap, Mcap, Ratio, MomentRatio As Double
                For i As Integer = BinaryResources.GetInt(1) To PLoad.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' The working capacities and ratios are reset from the reference values on
                    ' every point. Per-load capacities found for one point therefore never carry
                    ' into the next, and a point that skips the branch below reports the reference
                    ' capacities.
                    MomentCap2 = CDbl(InitMoment2)
                    MomentCap1 = CDbl(InitMoment1)
                    AxialCap2 = CDbl(InitAxial2)
                    AxialCap1 = CDbl(InitAxial1)
                    Pcap = AxialCap2
                    Mcap = MomentCap1
                    Ratio = BinaryResources.GetDouble(8)
                    MomentRatio = BinaryResources.GetDouble(8)
                    ' Each inner If turns an equality test of a load component against the
                    ' resource 8 value into 1 or 0, which is then compared with resource 1. Only
                    ' when this Or holds are load-specific capacities computed. Otherwise the
                    ' point is written with the reset values.
                    If If(PLoad(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(MajorLoad(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                        ' Without StrengthOutput, moment and axial capacities are found
                        ' independently at the point's own axial load and moment, and the
                        ' governing ratio is the larger of the two. With StrengthOutput, one
                        ' capacity point is taken along the load direction instead.
                        If Not StrengthOutput Then
                            Try
                                DetermineAllowableMomentsFromEnvelope(Sec, MomentCap1, MomentCap2, PLoad(i), BinaryResources.GetInt(0) <> 0)
                            Catch ex As Exception
                                ' A failed moment envelope lookup leaves both moment capacities at
                                ' the resource 8 value rather than aborting the whole point. The
                                ' ratio is then built from those values.
                                MomentCap2 = BinaryResources.GetDouble(8)
                                MomentCap1 = BinaryResources.GetDouble(8)
                            End Try
                            Try
                                DetermineAllowableAxialLoadFromEnvelope(Sec, AxialCap1, AxialCap2, MajorLoad(i), BinaryResources.GetInt(0) <> 0)
                            Catch ex As Exception
                                AxialCap1 = BinaryResources.GetDouble(8)
                                AxialCap2 = BinaryResources.GetDouble(8)
                            End Try
                            ' The sign test against the resource 8 value picks which side of the
                            ' envelope applies. A moment at or above it uses MomentCap1, otherwise
                            ' MomentCap2. Axial loads pick AxialCap2 or AxialCap1 the same way,
                            ' and Abs keeps Pcap a magnitude.
                            If MajorLoad(i) >= BinaryResources.GetDouble(8) Then Mcap = MomentCap1 Else Mcap = MomentCap2
                            If PLoad(i) >= BinaryResources.GetDouble(8) Then Pcap = System.Math.Abs(AxialCap2) Else Pcap = System.Math.Abs(AxialCap1)
                            Try
                                ' Both ratios are magnitudes, so their sign does not matter. For
                                ' example, PLoad 500 with Pcap 2000 gives 0.25, and MajorLoad 300
                                ' with Mcap 600 gives 0.5, so Ratio becomes 0.5.
                                Dim AxialRatio As Double = System.Math.Abs(PLoad(i) / Pcap)
                                MomentRatio = System.Math.Abs(MajorLoad(i) / Mcap)
                                Ratio = System.Math.Max(AxialRatio, MomentRatio)
                            Catch ex As Exception
                                ' Any exception while forming the ratios reports the resource 88
                                ' value as the usage ratio for this point.
                                Ratio = BinaryResources.GetDouble(88)
                            End Try
                        Else
                            ' Pcap and Mcap receive the capacity found along the direction of the
                            ' point's load. AxialCap1 and MomentCap2 are passed ByRef as well, so
                            ' this call may overwrite them.
                            DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(Sec, Pcap, Mcap, AxialCap1, MomentCap2, MajorLoad(i), PLoad(i), BinaryResources.GetInt(0) <> 0)
                            Try
                                ' The load point and the capacity point are each combined with the
                                ' same power (resource CircularDivisor) and Sqrt. The ratio
                                ' compares the two combined values, so a load lying exactly on the
                                ' capacity point gives the same value in numerator and
                                ' denominator.
                                Ratio = System.Math.Sqrt(MajorLoad(i) ^ BinaryResources.GetDouble(CircularDivisor) + PLoad(i) ^ BinaryResources.GetDouble(CircularDivisor)) / System.Math.Sqrt(Pcap ^ BinaryResources.GetDouble(CircularDivisor) + Mcap ^ BinaryResources.GetDouble(CircularDivisor))
                            Catch ex As Exception
                                Ratio = BinaryResources.GetDouble(88)
                            End Try
                        End If
                    End If
                    ' The results are written for every point, including those that skipped the
                    ' branch above, which report the reference capacities and the reset ratio.
                    retMx(i) = Mcap
                    retP(i) = Pcap
                    IUR(i) = Ratio
                Next
            Catch ex As Exception
            End Try
        End Sub

        '-----------------------END of User Rebars Section
        Public Sub SetUpUSbarsApproximate()
            'Sets up user's desired bar to an available bar (used for US imperial and metric users)
            If Not RStop Is Nothing Then
                ' Each top layer's bar is swapped for the matching bar, and the layer's SteelArea
                ' is rebuilt from the new bar. For example, a bar area of 284 with Position2 of 4
                ' gives 1136. Without this step the layer total would still reflect the old bar.
                For i = BinaryResources.GetInt(1) To RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    RStop(i).Bar = ReturnEquivalentUSbar(RStop(i).Bar)
                    RStop(i).SteelArea = RStop(i).Bar.SteelArea * RStop(i).Position2
                Next
            End If
            If Not RSbot Is Nothing Then
                For i = BinaryResources.GetInt(1) To RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    RSbot(i).Bar = ReturnEquivalentUSbar(RSbot(i).Bar)
                    RSbot(i).SteelArea = RSbot(i).Bar.SteelArea * RSbot(i).Position2
                Next
            End If
            ' The shear bar is only swapped when its area exceeds the resource 8 value, so a
            ' section whose shear bar area is at or below it keeps that bar.
            If ShearRebar.SteelArea > BinaryResources.GetDouble(8) Then ShearRebar = ReturnEquivalentUSbar(ShearRebar)
        End Sub

        ''' <summary>
        ''' Names that are Nothing, or that already start with the decoded prefix, return the input
        ''' bar unchanged. Otherwise the bar table is scanned in stored order, and the first entry
        ''' with that prefix whose area is at least the original wins. With L = 250 and candidate
        ''' areas 200, 284, 510 in that order, 284 is chosen. If none qualifies, the input bar is
        ''' returned.
        ''' </summary>
        Public Function ReturnEquivalentUSbar(ByRef bar As SlabDesign.Rebar) As SlabDesign.Rebar
            ReturnEquivalentUSbar = bar
            If Not bar.Name Is Nothing Then
                If Not bar.Name.StartsWith(TextDecoder.Decode("", 62215)) Then
                    Dim L As Double = bar.SteelArea
                    For i = BinaryResources.GetInt(1) To CountryLookup.Rebars().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If CountryLookup.Rebars(i).Name.StartsWith(TextDecoder.Decode("", 62215)) Then
                            If CountryLookup.Rebars(i).SteelArea >= L Then
                                ReturnEquivalentUSbar = CountryLookup.Rebars(i)
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        End Function
        ''' <summary>
        ''' This parameterless overload applies the single-bar rename below to every top and bottom
        ''' layer bar and to the shear bar.
        ''' </summary>
        Public Sub AdjustMetricRebarNameFtoPHI()
            If Not RStop Is Nothing Then
                For i = BinaryResources.GetInt(1) To RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    AdjustMetricRebarNameFtoPHI(RStop(i).Bar)
                Next
            End If
            If Not RSbot Is Nothing Then
                For i = BinaryResources.GetInt(1) To RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    AdjustMetricRebarNameFtoPHI(RSbot(i).Bar)
                Next
            End If
            ' As in SetUpUSbarsApproximate, the shear bar is only touched when its area is above
            ' the resource 8 value.
            If ShearRebar.SteelArea > BinaryResources.GetDouble(8) Then AdjustMetricRebarNameFtoPHI(ShearRebar)
        End Sub
        ''' <summary>
        ''' The bar is ByRef, so the renamed Name lands in the caller's bar. The StartsWith test
        ''' gates the change, but Replace then swaps every occurrence of the decoded text in the
        ''' name, not only the leading one.
        ''' </summary>
        Public Sub AdjustMetricRebarNameFtoPHI(ByRef bar As SlabDesign.Rebar)
            If Not bar.Name Is Nothing Then
                If bar.Name.StartsWith(TextDecoder.Decode("", 61979)) Then
                    bar.Name = bar.Name.Replace(TextDecoder.Decode("", 61979), GeometryHelpers.ConfigTextTwo)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Dimensions are scaled first and the derived Area and MomentOfInertiaX are recomputed
        ''' afterwards, since both read Height and FlangeWidth. For example, t = 0.6 with FS.Scale =
        ''' 1000 gives Height = 600. Type codes not listed in the Select keep their previous
        ''' FlangeWidth.
        ''' </summary>
        Public Sub Update_Section_PropertiesWall(ByRef t As Double, ByRef w As Double, ByRef rounding As Boolean, ByRef FS As ProjectInfoHelper.ProjectInfo2)
            'Updates section properties based on new given discrete dimensions (t,w) along with scale
            Height = t * FS.Scale
            ' Type 4 ties the width to the height, and type 0 also copies the width into
            ' WebThickness. The later area and inertia formulas for these types read those fields.
            Select Case Type
                Case 4
                    FlangeWidth = Height
                Case 1, 2, 3, 6
                    FlangeWidth = w * FS.Scale
                Case 0
                    FlangeWidth = w * FS.Scale : WebThickness = FlangeWidth
            End Select
            Area = Return_Area(rounding, FS)
            MomentOfInertiaX = Return_Ixx(rounding, FS)
        End Sub
        ''' <summary>
        ''' Each type code has its own area formula. Any type code not listed makes the function
        ''' return 0, the Double default. Rounding here uses fs.Precision, while Return_Ixx and
        ''' Return_Sxx round with FS.Rounding.
        ''' </summary>
        Public Function Return_Area(ByVal Round As Boolean, ByRef fs As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Type
                Case 4
                    Return_Area = BinaryResources.GetDouble(InertiaCoefficient) * Math.Pow(Height, BinaryResources.GetDouble(CircularDivisor)) / BinaryResources.GetDouble(15)
                Case 7
                    Return_Area = BinaryResources.GetDouble(231) * (Height ^ BinaryResources.GetDouble(CircularDivisor) - Dinside ^ BinaryResources.GetDouble(CircularDivisor))

                Case 8
                    Return_Area = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * Height * Math.Cos(BinaryResources.GetDouble(1858)) * Height * Math.Sin(BinaryResources.GetDouble(1858)))

                Case 1, 2, 3, 6
                    ' The flange strip and the web below it are summed. FlangeWidth 1000,
                    ' FlangeThickness 150, Height 600 and WebThickness 300 give 150000 + 450 × 300
                    ' = 285000.
                    Return_Area = FlangeWidth * FlangeThickness + (Height - FlangeThickness) * WebThickness
                Case 0
                    Return_Area = FlangeWidth * Height
            End Select
            If Round Then Return_Area = Math.Round(Return_Area, fs.Precision)
        End Function

        ''' <summary>
        ''' Types 7 and 8, like any other unlisted code, return 0, so MomentOfInertiaX is 0 for them
        ''' after Update_Section_PropertiesWall.
        ''' </summary>
        Public Function Return_Ixx(ByVal Round As Boolean, ByRef FS As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Type
                Case 4
                    Return_Ixx = StrutFunctions.PipeI(Height, BinaryResources.GetDouble(17) * Height, FS.Rounding)
                Case 1, 2, 3, 6
                    Return_Ixx = Tbeam_Ixx()
                Case 0
                    Return_Ixx = RectBeam_Ixx()
            End Select
            If Round Then Return_Ixx = Math.Round(Return_Ixx, FS.Rounding)
        End Function
        Public Function RectBeam_Ixx() As Double
            ' FlangeWidth times Height raised to the resource 43 power, divided by the resource 95
            ' value; the result depends only on these two fields.
            Return FlangeWidth * Math.Pow(Height, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
        End Function
        Public Function Tbeam_Ixx() As Double
            Return Return_I_for_T_Beam(Height, FlangeThickness, WebThickness, FlangeWidth)
        End Function

        ''' <summary>
        ''' IsRealSection is first set from one resource flag and switched to the other only when
        ''' the total area Bfl × t + (H − t) × Bw exceeds the resource 8 value. Otherwise the
        ''' function returns 0 without computing a centroid. With H 600, t 150, Bw 300 and Bfl 1000,
        ''' that area is 285000.
        ''' </summary>
        Private Function Return_y_for_T_Beam(ByRef H As Double, ByRef t As Double, ByRef Bw As Double, ByRef Bfl As Double, ByRef IsRealSection As Boolean) As Double
            'Does not calculate the centroid if the Area is not positive
            IsRealSection = BinaryResources.GetInt(1) <> 0 : Dim Ai As Double = H - t : Dim Sum_Ay As Double = Bfl * t + Ai * Bw  ' Sum of  (a  * y)
            If Sum_Ay > BinaryResources.GetDouble(8) Then Return_y_for_T_Beam = H - (System.Math.Pow(H, BinaryResources.GetDouble(CircularDivisor)) * Bw + System.Math.Pow(t, BinaryResources.GetDouble(CircularDivisor)) * (Bfl - Bw)) / (BinaryResources.GetDouble(CircularDivisor) * Sum_Ay) : IsRealSection = BinaryResources.GetInt(0) <> 0
        End Function

        'This formula also applies when a Tbeam is encased in concrete like a Trough Steel
        Private Function Return_I_for_T_Beam(ByRef H As Double, ByRef t As Double, ByRef Bw As Double, ByRef Bfl As Double) As Double
            ' The flag is filled in ByRef by Return_y_for_T_Beam and decides whether an inertia is
            ' computed at all.
            Dim IsRealSection As Boolean
            '--------------------Find y bar where it is the location of composite rectangle centroid
            Dim Ycgc As Double = Return_y_for_T_Beam(H, t, Bw, Bfl, IsRealSection)

            '--------------------Find I
            Dim Icx As Double
            ' Icx stays 0 unless the centroid routine flagged a usable section. The formula sums
            ' the web about the centroid and the full flange width above it, then removes the
            ' overhanging parts below the flange.
            If IsRealSection = True Then
                Icx = BinaryResources.GetDouble(430) * (Bw * (Ycgc ^ BinaryResources.GetDouble(43)) + Bfl * (H - Ycgc) ^ BinaryResources.GetDouble(43) - (Bfl - Bw) * (H - Ycgc - t) ^ BinaryResources.GetDouble(43))
            End If
            Return Icx
        End Function

        ''' <summary>
        ''' Type 4 delegates to the pipe routine, T types divide the T inertia by the centroid
        ''' distance, and type 0 divides the rectangular inertia by resource 17 times Height. Other
        ''' codes return 0.
        ''' </summary>
        Public Function Return_Sxx(ByVal Round As Boolean, ByRef FS As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Type
                Case 4
                    Return_Sxx = StrutFunctions.PipeSxx(Height, BinaryResources.GetDouble(17) * Height, FS.Rounding)
                Case 1, 2, 3, 6
                    Return_Sxx = Return_Sxx_for_T_Beam(Height, FlangeThickness, WebThickness, FlangeWidth)
                Case 0
                    Return_Sxx = RectBeam_Ixx() / (BinaryResources.GetDouble(17) * Height)
            End Select
            If Round Then Return_Sxx = Math.Round(Return_Sxx, FS.Rounding)

        End Function

        Private Function Return_Sxx_for_T_Beam(ByRef H As Double, ByRef t As Double, ByRef Bw As Double, ByRef Bfl As Double) As Double
            Dim IsRealSection As Boolean
            '--------------------Find y bar where it is the location of composite rectangle centroid
            Dim Ycgc As Double = Return_y_for_T_Beam(H, t, Bw, Bfl, IsRealSection)

            '--------------------Find I
            Dim Icx As Double
            If IsRealSection = True Then
                Icx = BinaryResources.GetDouble(430) * (Bw * (Ycgc ^ BinaryResources.GetDouble(43)) + Bfl * (H - Ycgc) ^ BinaryResources.GetDouble(43) - (Bfl - Bw) * (H - Ycgc - t) ^ BinaryResources.GetDouble(43))
                ' Icx is divided by Ycgc, so this is only reached when the centroid routine
                ' flagged the section as usable. In the other case the function returns the Double
                ' default of 0.
                Return_Sxx_for_T_Beam = Icx * (BinaryResources.GetDouble(9) / Ycgc)
            End If
        End Function

        ''' <summary>
        ''' Sections whose type equals resource 21 or 20, and sections without steel beams, are left
        ''' alone. Otherwise the first exterior beam of steel section type resource 0 may shrink the
        ''' section so its face lies on the inside of that casing.
        ''' </summary>
        Public Sub ResetBasedOnExternalCasing(ByVal const_set_to_handcalc As Boolean)
            If Not Type = BinaryResources.GetInt(21) AndAlso Not Type = BinaryResources.GetInt(20) AndAlso Me.HasSteelBeams Then

                '------------Check if the section face will be a tangent to the exterior casing and not further than that
                If Me.HasSteelBeams AndAlso Me.SteelBeams.Count <= BinaryResources.GetInt(1) Then Me.HasSteelBeams = BinaryResources.GetInt(1) <> 0
                If Me.SteelBeams.Count > BinaryResources.GetInt(1) Then
                    Dim D4 As Double
                    For j As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If Not Me.SteelBeams(j).IsInterior AndAlso Me.SteelBeams(j).SteelSection.Type = BinaryResources.GetInt(0) Then
                            ' D4 is the casing's outer D less resource CircularDivisor times its
                            ' wall tP, the size the concrete face is moved to.
                            D4 = Me.SteelBeams(j).SteelSection.D - BinaryResources.GetDouble(CircularDivisor) * Me.SteelBeams(j).SteelSection.tP
                            Dim IsAllowed As Boolean
                            ' In hand-calculation mode the change is only applied when D4 differs
                            ' from Height and the message box answer equals resource 17. Outside
                            ' that mode it is applied without asking. When D4 already equals
                            ' Height, IsAllowed keeps its default and the loop exits.
                            If const_set_to_handcalc Then
                                If Not D4 = Me.Height Then
                                    Dim answer As Integer = MsgBox(TextDecoder.Decode("", 58877) & TextDecoder.Decode("", 61039), CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 63537) & Me.Name & TextDecoder.Decode("", 57790))
                                    If answer = BinaryResources.GetInt(17) Then IsAllowed = BinaryResources.GetInt(0) <> 0
                                End If
                            Else
                                IsAllowed = BinaryResources.GetInt(0) <> 0
                            End If
                            If Not IsAllowed Then Exit For
                            ' Height must change before Area, because Area is recomputed from the
                            ' new Height. Exit For means only the first matching casing is used.
                            Me.Height = D4
                            Me.Area = BinaryResources.GetDouble(231) * Me.Height ^ BinaryResources.GetDouble(CircularDivisor)
                            Exit For
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' The result starts from the resource 1 flag, and type 21 returns it unchanged. In the
        ''' type 20 line the colon puts the second If inside the first Then, so the
        ''' concrete-beyond-steel check only runs when the first beam's steel type matches.
        ''' </summary>
        Public Function HasExternalCasing() As Boolean
            HasExternalCasing = BinaryResources.GetInt(1) <> 0
            If Not Type = BinaryResources.GetInt(21) Then
                If Type = BinaryResources.GetInt(20) Then
                    If Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = BinaryResources.GetInt(0) Then HasExternalCasing = BinaryResources.GetInt(0) <> 0 : If Me.SteelSecHasConc AndAlso Me.Height > Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D Then HasExternalCasing = BinaryResources.GetInt(1) <> 0

                ElseIf Me.HasSteelBeams AndAlso Me.SteelBeams.Count > BinaryResources.GetInt(1) Then  'like "g" cross section with steel
                    For j As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' For sections with several steel beams, any exterior beam of the matching
                        ' steel type whose D reaches the concrete Height sets the flag. Later
                        ' beams cannot clear it again.
                        If Me.SteelBeams(j).SteelSection.Type = BinaryResources.GetInt(0) AndAlso Not Me.SteelBeams(j).IsInterior AndAlso Me.SteelBeams(j).SteelSection.D >= Me.Height Then HasExternalCasing = BinaryResources.GetInt(0) <> 0
                    Next
                End If
            End If
        End Function
        ''' <summary>
        ''' The result defaults to the resource 3 value. For sections with steel beams it is the
        ''' largest of Height and the D of every exterior beam of the matching steel type. With
        ''' Height 500 and exterior D values 508 and 406, it returns 508.
        ''' </summary>
        Public Function ExternalCasingAndSectionDiameter() As Double
            'This function assesses reinforced Concrete filled steel sections mainly and must not be applied to circular encased concrete col as the inside bars diameter is unknown and different from external diameter value
            ExternalCasingAndSectionDiameter = BinaryResources.GetDouble(3)
            If Not Type = BinaryResources.GetInt(21) Then
                If Type = BinaryResources.GetInt(20) Then
                    If Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = BinaryResources.GetInt(0) Then
                        ExternalCasingAndSectionDiameter = Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D
                        If Me.SteelSecHasConc AndAlso Me.Height > Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D Then ExternalCasingAndSectionDiameter = Math.Max(Me.Height, ExternalCasingAndSectionDiameter)
                    End If
                ElseIf Me.HasSteelBeams Then 'like "g" cross section with steel
                    ExternalCasingAndSectionDiameter = Me.Height
                    If Me.SteelBeams.Count > BinaryResources.GetInt(1) Then
                        For j As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If Me.SteelBeams(j).SteelSection.Type = BinaryResources.GetInt(0) AndAlso Not Me.SteelBeams(j).IsInterior Then ExternalCasingAndSectionDiameter = Math.Max(ExternalCasingAndSectionDiameter, Me.SteelBeams(j).SteelSection.D)
                        Next
                    End If
                End If
            End If
        End Function

        Public Function ReturnReinforcementPercent() As Double
            'Returns the percent of reinforcement area to Gross Concrete Area- It is for Reinforced Concrete Only
            Try
                Dim Ast As Double = Me.ReturnTotalLongBarArea
                ' A copy is kept because ReturnGrossConcreteArea resets its ByRef argument to the
                ' resource 8 value, which would otherwise erase Ast before the division.
                Dim ByRefA As Double = Ast
                Dim Ac As Double = Me.ReturnGrossConcreteArea(Ast)
                ' The ratio is bar area over gross concrete area, scaled by the resource 88 value.
                ' For Ast 2000 and Ac 200000 the ratio is 0.01 before scaling. Any exception
                ' returns the resource 3 value instead.
                ReturnReinforcementPercent = BinaryResources.GetDouble(88) * (ByRefA / Ac)
            Catch ex As Exception
                ReturnReinforcementPercent = BinaryResources.GetDouble(3)
            End Try
        End Function

        ''' <summary>
        ''' Gross concrete area is found per type code. The bar area, and for steel sections the
        ''' interior steel area, is subtracted only when Round ends true. Round starts from one
        ''' resource flag and is set from another in the resource 20 case. ByRefAreaOfBars always
        ''' reports the bar area that was subtracted.
        ''' </summary>
        Public Function ReturnNetConcreteArea(ByRef ByRefAreaOfBars As Double, ByRef Group As CountryLookup.ProjectModel) As Double
            'Use this function to find the reinforcement area while internal indexes have been established otherwise use other function version
            '--------------------------Only Concrete Area determined here
            Dim Round As Boolean = BinaryResources.GetInt(0) <> 0
            ByRefAreaOfBars = BinaryResources.GetDouble(8)
            Select Case Type

                Case 0
                    ' A zero WebThickness is replaced by FlangeWidth on the section itself, so
                    ' this call changes the section's WebThickness for later code.
                    If Me.WebThickness = BinaryResources.GetDouble(8) Then Me.WebThickness = Me.FlangeWidth
                    ReturnNetConcreteArea = Height * WebThickness

                Case BinaryResources.GetInt(0), CInt(Section), BinaryResources.GetInt(3)
                    ' Full web depth plus the flange overhang. Height 600, WebThickness 300,
                    ' FlangeThickness 150 and FlangeWidth 1000 give 180000 + 105000 = 285000,
                    ' matching Return_Area for the same T.
                    ReturnNetConcreteArea = Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)
                Case BinaryResources.GetInt(2), BinaryResources.GetInt(17)
                    ReturnNetConcreteArea = Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)

                Case BinaryResources.GetInt(15)
                    ReturnNetConcreteArea = BinaryResources.GetDouble(231) * Math.Pow(Height, BinaryResources.GetDouble(CircularDivisor))
                Case BinaryResources.GetInt(16)
                    ReturnNetConcreteArea = Area

                Case BinaryResources.GetInt(18)    'Round Hollow Section
                    ' The Max keeps the area at or above the resource 8 value when Dinside is not
                    ' smaller than Height.
                    ReturnNetConcreteArea = BinaryResources.GetDouble(231) * Math.Max(Height ^ BinaryResources.GetDouble(CircularDivisor) - Dinside ^ BinaryResources.GetDouble(CircularDivisor), BinaryResources.GetDouble(8))

                Case BinaryResources.GetInt(19)
                    ReturnNetConcreteArea = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * Height * Math.Cos(BinaryResources.GetDouble(1858)) * Height * Math.Sin(BinaryResources.GetDouble(1858)))

                Case BinaryResources.GetInt(20)
                    If Me.SteelSecHasConc Then
                        ' Without SteelSecHasConc no area is assigned here, so the function starts
                        ' from 0 before any subtraction.
                        ReturnNetConcreteArea = Me.SteelSection_ExternalConcreteArea + Me.SteelSection_InternalConcreteArea
                    End If
                    Round = BinaryResources.GetInt(1) <> 0
            End Select

            If Round Then
                If Me.HasSteelBeams Then
                    If Me.SteelBeams.Count > BinaryResources.GetInt(1) Then
                        For i As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            ' Interior steel beams occupy concrete, so their areas come off the
                            ' net concrete area before the bar area is removed.
                            If Me.SteelBeams(i).IsInterior Then ReturnNetConcreteArea -= Me.SteelBeams(i).SteelSection.A
                        Next
                    End If
                    Dim s As New SectionAnalysis.SectionState  'This can become slow otherwise
                    Dim RA As Double
                    ' The bar total comes from a SectionState built from this section and the
                    ' Group materials, rather than from ReturnTotalLongBarArea. The result is then
                    ' clamped so it never drops below the resource 8 value.
                    s.SetFromConcreteSection(Me, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), Me.IsEnabled, BinaryResources.GetInt(0), Group.Concrete, Group.RebarSteel, Group.GeneralInfo, Group)
                    RA = s.ReturnReinforcementBarTotalArea
                    ByRefAreaOfBars = RA : ReturnNetConcreteArea -= RA : ReturnNetConcreteArea = Math.Max(ReturnNetConcreteArea, BinaryResources.GetDouble(8)) 'Other issue is that there are outer and inner bars and only one might be there!
                Else
                    ' Without steel beams the plain longitudinal bar total is subtracted, and the
                    ' same clamp applies.
                    ByRefAreaOfBars = Me.ReturnTotalLongBarArea
                    ReturnNetConcreteArea -= ByRefAreaOfBars : ReturnNetConcreteArea = Math.Max(ReturnNetConcreteArea, BinaryResources.GetDouble(8)) 'Should Not double the reinforcement area
                End If
            End If
        End Function

        ''' <summary>
        ''' The same steps as the overload above, but the Select uses literal type codes and the
        ''' SectionState is built from the given material arrays and CalcInfo instead of a project
        ''' model.
        ''' </summary>
        Public Function ReturnNetConcreteArea(ByRef ByRefAreaOfBars As Double, ByRef bmxs() As MaterialRoutines.Material, ByRef bmys() As MaterialRoutines.Material, ByRef CalcInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Use this function to find the reinforcement area while internal indexes have been established otherwise use other function version
            '--------------------------Only Concrete Area determined here
            Dim Round As Boolean = BinaryResources.GetInt(0) <> 0
            ByRefAreaOfBars = BinaryResources.GetDouble(8)
            Select Case Type

                Case 0
                    If Me.WebThickness = BinaryResources.GetDouble(8) Then Me.WebThickness = Me.FlangeWidth
                    ReturnNetConcreteArea = Height * WebThickness

                Case 1, 2
                    ReturnNetConcreteArea = Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)
                Case 3, 6
                    ReturnNetConcreteArea = Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)

                Case 4
                    ReturnNetConcreteArea = BinaryResources.GetDouble(231) * Math.Pow(Height, BinaryResources.GetDouble(CircularDivisor))
                Case 5
                    ReturnNetConcreteArea = Area

                Case 7    'Round Hollow Section
                    ReturnNetConcreteArea = BinaryResources.GetDouble(231) * Math.Max(Height ^ BinaryResources.GetDouble(CircularDivisor) - Dinside ^ BinaryResources.GetDouble(CircularDivisor), BinaryResources.GetDouble(8))

                Case 8
                    ReturnNetConcreteArea = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * Height * Math.Cos(BinaryResources.GetDouble(1858)) * Height * Math.Sin(BinaryResources.GetDouble(1858)))

                Case 9
                    If Me.SteelSecHasConc Then
                        ReturnNetConcreteArea = Me.SteelSection_ExternalConcreteArea + Me.SteelSection_InternalConcreteArea
                    End If
                    Round = BinaryResources.GetInt(1) <> 0
            End Select

            If Round Then
                If Me.HasSteelBeams Then
                    If Me.SteelBeams.Count > BinaryResources.GetInt(1) Then
                        For k As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If Me.SteelBeams(k).IsInterior Then ReturnNetConcreteArea -= Me.SteelBeams(k).SteelSection.A
                        Next
                    End If
                    Dim s As New SectionAnalysis.SectionState  'This might be slow
                    Dim RA As Double
                    s.SetFromConcreteSection(Me, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), Me.IsEnabled, BinaryResources.GetInt(0), bmxs, bmys, CalcInfo)
                    RA = s.ReturnReinforcementBarTotalArea
                    ByRefAreaOfBars = RA : ReturnNetConcreteArea -= RA : ReturnNetConcreteArea = Math.Max(ReturnNetConcreteArea, BinaryResources.GetDouble(8)) 'Other issue is that there are outer and inner bars and only one might be there!
                Else
                    ByRefAreaOfBars = Me.ReturnTotalLongBarArea
                    ReturnNetConcreteArea -= ByRefAreaOfBars : ReturnNetConcreteArea = Math.Max(ReturnNetConcreteArea, BinaryResources.GetDouble(8)) 'Should Not double the reinforcement area
                End If
            End If
        End Function

        ''' <summary>
        ''' Gross concrete area per type code with nothing subtracted. ByRefAreaOfBars is always
        ''' reset to the resource 8 value and never filled. An unlisted type, or a resource 20
        ''' section without concrete, returns 0.
        ''' </summary>
        Public Function ReturnGrossConcreteArea(Optional ByRef ByRefAreaOfBars As Double = 0) As Double
            'Use this function to find the reinforcement area while internal indexes have been established otherwise use other function version
            '--------------------------Only Concrete Area determined here
            ByRefAreaOfBars = BinaryResources.GetDouble(8)
            Select Case Type
                Case 0
                    If Me.WebThickness = BinaryResources.GetDouble(8) Then Me.WebThickness = Me.FlangeWidth
                    Return Height * WebThickness

                Case BinaryResources.GetInt(0), CInt(Section), BinaryResources.GetInt(3)
                    Return Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)
                Case BinaryResources.GetInt(2), BinaryResources.GetInt(17)
                    Return Height * (WebThickness) + FlangeThickness * (FlangeWidth - WebThickness)

                Case BinaryResources.GetInt(15)
                    Return BinaryResources.GetDouble(231) * Math.Pow(Height, BinaryResources.GetDouble(CircularDivisor))
                Case BinaryResources.GetInt(16)
                    Return Area

                Case BinaryResources.GetInt(18)    'Round Hollow Section
                    Return BinaryResources.GetDouble(231) * Math.Max(Height ^ BinaryResources.GetDouble(CircularDivisor) - Dinside ^ BinaryResources.GetDouble(CircularDivisor), BinaryResources.GetDouble(8))

                Case BinaryResources.GetInt(19)
                    Return BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * Height * Math.Cos(BinaryResources.GetDouble(1858)) * Height * Math.Sin(BinaryResources.GetDouble(1858)))

                Case BinaryResources.GetInt(20)
                    '--------------------------Only Concrete Area determined here
                    If Me.SteelSecHasConc Then
                        Return Me.SteelSection_ExternalConcreteArea + Me.SteelSection_InternalConcreteArea
                    End If
            End Select

        End Function
        ''' <summary>
        ''' The core is sized by the inside of the first beam's steel section, capped at Height so
        ''' it never exceeds the concrete outline. Other steel section types return 0.
        ''' </summary>
        Public Function SteelSection_InternalConcreteArea() As Double
            If Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = BinaryResources.GetInt(0) Then
                Return Math.Pow(Math.Min(Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D - BinaryResources.GetDouble(CircularDivisor) * Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.tP, Me.Height), BinaryResources.GetDouble(CircularDivisor)) * BinaryResources.GetDouble(InertiaCoefficient) * BinaryResources.GetDouble(1)
            End If
        End Function
        ''' <summary>
        ''' The concrete outline area is computed from Height. For the matching steel type, the
        ''' steel's D-based area is removed only when the concrete is larger than the steel. For
        ''' other shapes the steel area A is removed and the result clamped.
        ''' </summary>
        Public Function SteelSection_ExternalConcreteArea() As Double
            'Can be one of three steel sections encased in a concrete Which could be Rectangular another tube or not regular section like W Shape
            '---------------------For now only two cases are used one where the steel section is a Concrete filled circular Tube

            Dim CArea As Double = Math.Pow(Me.Height, BinaryResources.GetDouble(CircularDivisor)) * BinaryResources.GetDouble(InertiaCoefficient) * BinaryResources.GetDouble(1)
            If Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = BinaryResources.GetInt(0) Then
                If Me.Height > Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D Then CArea -= BinaryResources.GetDouble(231) * Math.Pow(Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D, BinaryResources.GetDouble(CircularDivisor))   ' If Height greater than the Steel Section
            Else  'For w shapes and others
                CArea -= Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.A : CArea = Math.Max(CArea, BinaryResources.GetDouble(8))
            End If
            Return CArea
        End Function
        '-------------------------------------------------------------


#Region "Strength Design and Forces-Used in Handcalculation Reports and "
        'This function is also used in Local Capacity Report and Mag Max
        Public Function GetEA(ByRef CalcInfo As ProjectInfoHelper.ProjectInfo2, ByRef Linearity As Integer, ByRef Group As CountryLookup.ProjectModel) As Object
            ' Axial stiffness is built as modulus times area for each material. Type 21 uses the
            ' timber material alone. Other types sum concrete, bars and steel beams, and the total
            ' is scaled by CalcInfo.Ratio before being returned boxed as Object.
            Dim My_EA_Factor, ConcComp, AllBars As Double
            '-------------- Provide Reinforcement Information for use in setting up Linear Stiffness
            Dim ByRefAreaOfBars As Double
            ' This call must come first, because it fills ByRefAreaOfBars, which the bar term
            ' below multiplies by the rebar modulus.
            Dim ConcArea = ReturnNetConcreteArea(ByRefAreaOfBars, Group)
            Dim AllSteelone, TempSteel As Double

            If Me.Type = BinaryResources.GetInt(21) Then
                My_EA_Factor = CountryLookup.Project3D.StructuralMaterials(Me.TimberMatIndex).ElasticModulus * Math.Pow(Me.Height, BinaryResources.GetDouble(CircularDivisor)) * BinaryResources.GetDouble(InertiaCoefficient) * BinaryResources.GetDouble(1)
            Else
                If Me.HasSteelBeams AndAlso Me.SteelBeams.Count > BinaryResources.GetInt(1) Then
                    ' AllSteelone sums A × E over every steel beam, and TempSteel over the
                    ' interior beams only, so AllSteelone − TempSteel is the exterior part.
                    For k As Integer = BinaryResources.GetInt(1) To SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        AllSteelone += SteelBeams(k).SteelSection.A * SteelBeams(k).SteelSection.E
                        If Me.SteelBeams(k).IsInterior Then TempSteel += SteelBeams(k).SteelSection.A * SteelBeams(k).SteelSection.E
                    Next
                End If
                ConcComp = CountryLookup.Concrete(ConcMatIndex).ElasticModulus * ConcArea
                AllBars = CountryLookup.RebarSteel(RebarMatIndex).ElasticModulus * ByRefAreaOfBars
                ' For the linear case the terms are simply added. Concrete E 30000 on area 280000
                ' gives 8.4e9, and bar E 200000 on 5000 gives 1.0e9, so without steel beams the
                ' sum is 9.4e9 before the ratio.
                If Linearity >= BinaryResources.GetInt(1) Then
                    My_EA_Factor = ConcComp + AllBars + AllSteelone
                Else
                    My_EA_Factor = AllBars + AllSteelone + BinaryResources.GetDouble(16) * ConcComp
                    ' Otherwise concrete is scaled by the resource 16 value. When bars are
                    ' present, steel contributes the larger of its interior part and the resource
                    ' 23 value times its exterior part, in place of the full steel sum.
                    If AllBars > BinaryResources.GetDouble(8) Then My_EA_Factor = AllBars + Math.Max(TempSteel, BinaryResources.GetDouble(23) * Math.Max(AllSteelone - TempSteel, BinaryResources.GetDouble(8))) + BinaryResources.GetDouble(16) * ConcComp
                End If
            End If
            My_EA_Factor *= CalcInfo.Ratio
            Return My_EA_Factor
        End Function

        Public Function GetWeight(ByRef CalcInfo As ProjectInfoHelper.ProjectInfo2, ByRef mc() As MaterialRoutines.Material, ByRef st() As MaterialRoutines.Material, ByRef Rebars() As MaterialRoutines.Material, ByRef BeamMat() As MaterialRoutines.Material) As Double
            Dim ConcArea, Ast_per_y, AS_Steel, Rad As Double
            ' Every bar and steel area below is weighed with the unit weight of the rebar material
            ' at index resource 1.
            Rad = Rebars(BinaryResources.GetInt(1)).UnitWeight  '------------------ Set rebars ------------
            '-------------------- Find gravity
            If Me.Type = BinaryResources.GetInt(20) Then
                ' The resource 20 branch uses the first beam's steel area and the concrete outside
                ' and inside it, and applies no Span scaling.
                AS_Steel += Me.SteelBeams(BinaryResources.GetInt(1)).SteelSection.A
                If Me.SteelSecHasConc Then
                    ConcArea = Me.SteelSection_ExternalConcreteArea + Me.SteelSection_InternalConcreteArea
                End If
            Else
                ' ReturnNetConcreteArea assigns Ast_per_y through its ByRef parameter. The value
                ' used afterwards is the bar area it subtracted, which is then scaled by Span
                ' raised to resource CircularDivisor.
                Ast_per_y = Me.ReturnTotalLongBarArea * CalcInfo.Span ^ BinaryResources.GetDouble(CircularDivisor)
                ConcArea = Me.ReturnNetConcreteArea(Ast_per_y, mc, BeamMat, CalcInfo)
                Ast_per_y *= CalcInfo.Span ^ BinaryResources.GetDouble(CircularDivisor)
                ConcArea *= CalcInfo.Span ^ BinaryResources.GetDouble(CircularDivisor)   'This modification is critical for Concrete Filled steel Tubes
                If Me.HasSteelBeams Then
                    ' All steel beam areas, interior and exterior, are summed and scaled by the
                    ' same Span factor as the concrete.
                    For j As Integer = BinaryResources.GetInt(1) To Me.SteelBeams.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        AS_Steel += Me.SteelBeams(j).SteelSection.A
                    Next
                    AS_Steel *= CalcInfo.Span ^ BinaryResources.GetDouble(CircularDivisor) ' Same scaling as the concrete area
                End If
            End If
            ' The weight is concrete unit weight times concrete area, plus bar and steel areas
            ' times the rebar unit weight.
            Return mc(ConcMatIndex).UnitWeight * ConcArea + Ast_per_y * Rad + AS_Steel * Rad
        End Function
#End Region

    End Class

End Module
