Partial Friend Module SlabDesign
    ''' <summary>
    ''' Returns, boxed as Object, whether a top-layer rebar design was adopted. The method copies
    ''' RCSection into a scratch section and tries every pairing of a bb value from the
    ''' thickMIN..thickMAX sweep with each bar in the allowed gRebar range. For each pairing it
    ''' checks steel limits and capacity and scores a combined ratio. It adopts the passing pairing
    ''' with the least top steel area. When nothing passes and IsSl is set, it deepens the section
    ''' and tries again.
    ''' </summary>
    Public Function Redesign_WallSlab_CIRcolTop(ByRef RCSection As SectionModule.ConcreteSection, ByVal Sv As Double, ByVal Sh As Double, ByRef gRoWaNeed As Double, ByRef gRoWaMax As Double, ByRef gRebar() As Rebar, ByVal thickMIN As Double, ByVal thickMAX As Double, ByVal thickStep As Double, ByVal IsSl As Boolean, ByVal fyMin As Double, ByVal fyMAX As Double, ByVal UnitSys As ProjectInfoHelper.ProjectInfo2, ByRef cMat() As MaterialRoutines.Material, ByRef rMat() As MaterialRoutines.Material) As Object
        ' HasChanged is the return value. It only takes the value set at adoption time when a
        ' candidate is written into DummySection, or when Sv hits the early-exit value.
        Dim HasChanged As Boolean = BinaryResources.GetInt(1) <> 0
        Dim NeedSh As Double = Sh
        ' DummySection is the working copy. RCSection is only overwritten by copying DummySection
        ' back at the end of a branch.
        Dim DummySection As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        Dim Barind As Integer
        Dim gRoWa As Double
        Dim EffDepth As Double
        Dim MinRo As Double
        Dim MuPu As Double
        Dim Mu_Pu As Double
        Dim Change_Thickness As Double
        Dim ObjectThicknessFunc As Double
        Dim imin As Integer
        Dim bb As Double
        Dim b As Integer
        Dim i As Integer
        Dim MinReinforcing As Double
        Dim MaxRebar As Double
        Dim Thickness() As Double
        Dim RebarCheck_OK() As Boolean
        Dim RebarCheck_DC() As Double
        Dim TRebarNumber() As Double
        Dim TRebar() As Rebar
        Dim ThicknessCheck_OK() As Boolean
        Dim NewUnitSys As UnitConversions.UnitConversion
        Dim NewUnitSystem As ProjectInfoHelper.ProjectInfo2
        Dim thick_StepConv, thick_Max_Conv As Double
        Dim UnitOfSys As Integer = UnitSys.UnitSystem
        ' By default the bar search spans the whole gRebar array. The two blocks below may narrow
        ' it from either end.
        Dim gRebarMin As Integer = BinaryResources.GetInt(1)
        Dim gRebarMax As Integer = gRebar.GetUpperBound(BinaryResources.GetInt(1))
        ' FcforCalc is read from the concrete material's UnitWeight. Only the converted-units
        ' branch uses it, scaled by the converter's Gravity factor.
        Dim FcforCalc As Double = cMat(RCSection.ConcMatIndex).UnitWeight
        ' The rebar material's ElasticModulus is passed unchanged to every CIRCOL_Mult call in
        ' both branches.
        Dim EcRebar As Double = rMat(RCSection.RebarMatIndex).ElasticModulus
        ' When a short prefix of the current top bar's name matches one decoded marker, the upper
        ' search bound is cut to the entry just before the first gRebar entry whose prefix matches
        ' the second marker.
        If RCSection.RStop(BinaryResources.GetInt(1)).Bar.Name.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59466) Then
            For b = BinaryResources.GetInt(1) To gRebarMax
                If gRebar(b).Name.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63351) Then
                    gRebarMax = b - BinaryResources.GetInt(0)
                    Exit For
                End If
            Next
        End If
        ' When the current top bar's prefix matches the second marker, the lower search bound
        ' moves to the first gRebar entry carrying that prefix. The search then starts inside that
        ' group.
        If RCSection.RStop(BinaryResources.GetInt(1)).Bar.Name.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63351) Then
            For b = BinaryResources.GetInt(1) To gRebarMax
                If gRebar(b).Name.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63351) Then
                    gRebarMin = b
                    Exit For
                End If
            Next
        End If
        Try
            ' When Sv equals this resource value, no design runs and RCSection is untouched.
            ' HasChanged still receives the same value the adoption step assigns.
            If Sv = BinaryResources.GetDouble(8) Then
                HasChanged = BinaryResources.GetInt(0) <> 0
            ElseIf UnitSys.UnitSystem = BinaryResources.GetInt(0) Then
                ' Copy writes into its argument, as the reverse call after the loop shows. Every
                ' candidate below mutates only DummySection.
                RCSection.Copy(DummySection)
                ' Each pass sweeps all candidates for the current Height. A pass ends the loop
                ' unless nothing was adopted and the height-growth rule below applies.
                Do While True
                    Change_Thickness = BinaryResources.GetDouble(8)
                    MinRo = DummySection.FlangeWidth / BinaryResources.GetDouble(95)
                    ' The demand term used both in Pu_RectSlab and in the ratio's second
                    ' component. It is fixed for the whole run because Sv and gRoWaNeed never
                    ' change here.
                    gRoWa = Sv * gRoWaNeed
                    ' EffDepth depends only on Height and the top layer centre coordinate. It is
                    ' recomputed once per pass because Height can grow between passes.
                    EffDepth = (DummySection.Height - BinaryResources.GetDouble(11) * DummySection.RStop(BinaryResources.GetInt(1)).CentreCoord) * BinaryResources.GetDouble(10)
                    ' Resetting Barind makes each pass rebuild the candidate arrays from the
                    ' start. After the sweep, Barind is the index of the last candidate stored.
                    Barind = -1
                    ' bb is the outer loop and bars are the inner one, so candidates are ordered
                    ' by bb first. For example, thickMIN 100, thickMAX 300 and thickStep 50 give
                    ' five bb values, and with four bars that makes twenty candidates per pass.
                    For bb = thickMIN To thickMAX Step thickStep
                        For b = gRebarMin To gRebarMax
                            DummySection.RStop(BinaryResources.GetInt(1)).Bar = gRebar(b)
                            ' The bar count is EffDepth divided by bb, rounded to a resource digit
                            ' count. The steel area is that count times one bar's area; for
                            ' example, a count of 7 with 200 per bar gives 1400.
                            DummySection.RStop(BinaryResources.GetInt(1)).Position2 = Math.Round(EffDepth / bb, BinaryResources.GetInt(1))
                            DummySection.RStop(BinaryResources.GetInt(1)).SteelArea = DummySection.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * DummySection.RStop(BinaryResources.GetInt(1)).Position2
                            ' The bottom layer's area is forced to the same resource value for
                            ' every candidate. This means the limit and capacity checks never see
                            ' a bottom layer left over from the previous pairing.
                            DummySection.RSbot(BinaryResources.GetInt(1)).SteelArea = BinaryResources.GetDouble(8)

                            ' Every pairing gets a slot, including ones rejected below. ReDim
                            ' Preserve grows all parallel arrays by one while keeping earlier
                            ' entries.
                            Barind = Barind + BinaryResources.GetInt(0)
                            ReDim Preserve Thickness(Barind)
                            ReDim Preserve RebarCheck_OK(Barind)
                            ReDim Preserve RebarCheck_DC(Barind)
                            ReDim Preserve TRebarNumber(Barind)
                            ReDim Preserve TRebar(Barind)
                            ReDim Preserve ThicknessCheck_OK(Barind)
                            TRebarNumber(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).Position2
                            TRebar(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).Bar
                            ' A bb smaller than a resource multiple of the bar diameter is
                            ' rejected before any checks. It is marked with the same flag the
                            ' exception handlers use. Its Thickness and ratio slots keep their
                            ' ReDim defaults, so only the flag keeps it out of the selection.
                            If bb < DummySection.RStop(BinaryResources.GetInt(1)).Bar.Diameter * BinaryResources.GetDouble(101) Then
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                GoTo NextOption
                            End If
                            'check Rebar
                            MinReinforcing = Concrete_Amin(BinaryResources.GetInt(1), DummySection)
                            ' In this branch, too little steel does not reject the candidate. It
                            ' only flips ThicknessCheck_OK, which switches the ratio formula below
                            ' and can trigger the warning after the loop.
                            If DummySection.RStop(BinaryResources.GetInt(1)).SteelArea < MinReinforcing Then ThicknessCheck_OK(Barind) = BinaryResources.GetInt(0) <> 0
                            MaxRebar = Concrete_Asmax_Comp(BinaryResources.GetInt(1), DummySection)
                            ' Too much steel rejects the candidate outright, using the same flag
                            ' and skip as the spacing rule.
                            If DummySection.RStop(BinaryResources.GetInt(1)).SteelArea > MaxRebar Then
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                GoTo NextOption
                            End If
                            Try
                                ' Capacity is evaluated only for this section Type. For other
                                ' types, the check flag keeps its array default and the ratio
                                ' below reuses MuPu and Mu_Pu from an earlier candidate.
                                If DummySection.Type = BinaryResources.GetInt(15) Then
                                    ' In this branch NeedSh always equals Sh, so both calls pass
                                    ' CIRCOL_Mult the same value. The branches differ only in
                                    ' whether Mu_Pu comes from Pu_RectSlab or a fixed resource
                                    ' value.
                                    If NeedSh <> BinaryResources.GetDouble(8) Then
                                        MuPu = CIRCOL_Mult(DummySection, UnitOfSys, NeedSh, DummySection.IsSpiral, DummySection.SteelYieldStrength, DummySection.ShearRebar.SteelArea, EcRebar, UnitSys)
                                        Mu_Pu = Pu_RectSlab(DummySection, gRoWa, NeedSh * gRoWaNeed, MuPu, BinaryResources.GetInt(0))
                                    Else
                                        MuPu = CIRCOL_Mult(DummySection, UnitOfSys, Sh, DummySection.IsSpiral, DummySection.SteelYieldStrength, DummySection.ShearRebar.SteelArea, EcRebar, UnitSys)
                                        Mu_Pu = BinaryResources.GetDouble(9)
                                    End If
                                    ' A candidate is accepted when Mu_Pu lies on the same side of
                                    ' the resource threshold as NeedSh. At or above the threshold
                                    ' it needs Mu_Pu at or above it, and below the threshold it
                                    ' needs Mu_Pu below it.
                                    If NeedSh >= BinaryResources.GetDouble(8) Then
                                        If Mu_Pu >= BinaryResources.GetDouble(8) Then
                                            RebarCheck_OK(Barind) = BinaryResources.GetInt(0) <> 0
                                        Else
                                            RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                        End If
                                    Else
                                        If Mu_Pu < BinaryResources.GetDouble(8) Then
                                            RebarCheck_OK(Barind) = BinaryResources.GetInt(0) <> 0
                                        Else
                                            RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any exception from the capacity routines resets Mu_Pu and marks
                                ' the candidate with the rejection flag.
                                Mu_Pu = BinaryResources.GetDouble(8)
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                            End Try
                            Try
                                If Not ThicknessCheck_OK(Barind) Then
                                    ' The ratio is the square root of the sum of two
                                    ' demand-over-capacity terms, each raised to a resource
                                    ' exponent. Floating division by zero yields Infinity or NaN
                                    ' instead of throwing, and either one fails a finite limit at
                                    ' selection.
                                    Change_Thickness = Math.Sqrt(((NeedSh * gRoWaNeed) / Mu_Pu) ^ BinaryResources.GetDouble(11) + (gRoWa / MuPu) ^ BinaryResources.GetDouble(11))
                                Else
                                    ' Candidates flagged for low steel have their second term
                                    ' scaled by a ratio of two resource factors before it is
                                    ' combined.
                                    Change_Thickness = Math.Sqrt(((NeedSh * gRoWaNeed) / Mu_Pu) ^ BinaryResources.GetDouble(11) + (BinaryResources.GetDouble(15) * gRoWa / (BinaryResources.GetDouble(43) * MuPu)) ^ BinaryResources.GetDouble(11))
                                End If
                                ' When both the ratio and the demand equal this resource value,
                                ' the ratio is replaced by another resource value, so it is not
                                ' left at that value.
                                If Change_Thickness = BinaryResources.GetDouble(8) And gRoWa = BinaryResources.GetDouble(8) Then Change_Thickness = BinaryResources.GetDouble(85)
                            Catch ex As Exception
                                ' If computing the ratio throws, the candidate is rejected and
                                ' given a fallback ratio. The assignments below still run.
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0 : Change_Thickness = BinaryResources.GetDouble(314)
                            End Try
                            ' The Thickness array holds the candidate's top steel area. This is
                            ' the quantity the selection below minimises.
                            Thickness(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).SteelArea
                            RebarCheck_DC(Barind) = Change_Thickness
NextOption:
                        Next
                    Next
                    'Check slab thickness Change Criterion
                    ObjectThicknessFunc = BinaryResources.GetDouble(320)
                    For i = BinaryResources.GetInt(1) To Barind
                        If RebarCheck_OK(i) And RebarCheck_DC(i) <= BinaryResources.GetDouble(9) Then
                            If Thickness(i) < ObjectThicknessFunc Then
                                ' Every improvement is written straight into DummySection, so
                                ' after the scan it holds the last and best one. Area and count
                                ' are rounded to a resource digit count.
                                DummySection.RStop(BinaryResources.GetInt(1)).Bar = TRebar(i)
                                DummySection.RStop(BinaryResources.GetInt(1)).SteelArea = Math.Round(Thickness(i), BinaryResources.GetInt(2))
                                DummySection.RStop(BinaryResources.GetInt(1)).Position2 = Math.Round(TRebarNumber(i), BinaryResources.GetInt(2))
                                HasChanged = BinaryResources.GetInt(0) <> 0
                                ObjectThicknessFunc = Thickness(i)
                                ' imin remembers the adopted candidate so the warning after the
                                ' loop can read its ThicknessCheck_OK flag.
                                imin = i
                            End If
                        End If
                    Next

                    ' Only when no candidate was adopted does Height grow, here by fyMAX until it
                    ' reaches fyMin. Area is recomputed from the new Height. For example, Height
                    ' 200, fyMin 400 and fyMAX 50 give passes at 200, 250, 300, 350 and 400, then
                    ' stop.
                    If HasChanged = False And IsSl AndAlso DummySection.Height < fyMin Then
                        DummySection.Height = DummySection.Height + fyMAX
                        DummySection.Area = BinaryResources.GetDouble(10) * DummySection.Height ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
                    Else
                        Exit Do
                    End If
                Loop
                If HasChanged Then
                    ' The warning fires when the adopted candidate was the low-steel kind. The
                    ' design is still copied back.
                    If ThicknessCheck_OK(imin) Then MsgBox("There may be Node(s) with Unsufficient thicknesses ", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & " Input Warnings")
                    DummySection.Copy(RCSection)
                End If
            ElseIf UnitSys.UnitSystem >= BinaryResources.GetInt(3) Then
                NewUnitSys = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UnitSys.UnitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                ' NewUnitSystem is reset here and used in place of UnitSys in this branch's
                ' CIRCOL_Mult calls.
                ProjectInfoHelper.ResetProjectInfo(NewUnitSystem, BinaryResources.GetInt(0))
                ' The height step and limit are divided by the converter's D factor. NeedSh and Sv
                ' are scaled by the PoissonRatio and Moment factors as named, while Sh is not
                ' scaled.
                thick_StepConv = fyMAX / NewUnitSys.D
                thick_Max_Conv = fyMin / NewUnitSys.D
                NeedSh *= NewUnitSys.PoissonRatio
                Sv *= NewUnitSys.Moment
                RCSection.Copy(DummySection)
                ' ModifyUnits converts the stored values of the scratch copy only. RCSection stays
                ' in project units until the final copy.
                DummySection.ModifyUnits(NewUnitSys, BinaryResources.GetInt(1) <> 0)
                Do While True
                    Change_Thickness = W_Slab(DummySection, BinaryResources.GetInt(0), UnitSys, FcforCalc * NewUnitSys.Gravity)
                    gRoWa = Sv * gRoWaNeed
                    EffDepth = (DummySection.Height - BinaryResources.GetDouble(11) * DummySection.RStop(BinaryResources.GetInt(1)).CentreCoord) * BinaryResources.GetDouble(10)
                    Barind = -1
                    ' The sweep and array bookkeeping mirror the direct-units branch. This branch
                    ' has no ThicknessCheck_OK bookkeeping and no imin.
                    For bb = thickMIN To thickMAX Step thickStep
                        For b = gRebarMin To gRebarMax
                            DummySection.RStop(BinaryResources.GetInt(1)).Bar = gRebar(b)
                            DummySection.RStop(BinaryResources.GetInt(1)).Position2 = Math.Round(EffDepth / bb, BinaryResources.GetInt(1))
                            DummySection.RStop(BinaryResources.GetInt(1)).SteelArea = DummySection.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * DummySection.RStop(BinaryResources.GetInt(1)).Position2
                            DummySection.RSbot(BinaryResources.GetInt(1)).SteelArea = BinaryResources.GetDouble(8)

                            Barind = Barind + BinaryResources.GetInt(0)
                            ReDim Preserve Thickness(Barind)
                            ReDim Preserve RebarCheck_OK(Barind)
                            ReDim Preserve RebarCheck_DC(Barind)
                            ReDim Preserve TRebarNumber(Barind)
                            ReDim Preserve TRebar(Barind)
                            TRebarNumber(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).Position2
                            TRebar(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).Bar

                            'check Rebar
                            MinReinforcing = Concrete_Amin(BinaryResources.GetInt(1), DummySection)
                            ' In this branch, too little steel rejects the candidate outright
                            ' instead of just flagging it. Every stored candidate therefore uses
                            ' the single ratio formula.
                            If DummySection.RStop(BinaryResources.GetInt(1)).SteelArea < MinReinforcing Then
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                GoTo NextRebar
                            End If
                            MaxRebar = Concrete_Asmax_Comp(BinaryResources.GetInt(1), DummySection)
                            If DummySection.RStop(BinaryResources.GetInt(1)).SteelArea > MaxRebar Then
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                GoTo NextRebar
                            End If
                            Try
                                If NeedSh <> BinaryResources.GetDouble(8) Then
                                    MuPu = CIRCOL_Mult(DummySection, UnitOfSys, NeedSh, DummySection.IsSpiral, DummySection.SteelYieldStrength, DummySection.ShearRebar.SteelArea, EcRebar, NewUnitSystem)
                                    Mu_Pu = Pu_RectSlab(DummySection, gRoWa, NeedSh * gRoWaNeed, MuPu, BinaryResources.GetInt(0))
                                Else
                                    MuPu = CIRCOL_Mult(DummySection, UnitOfSys, Sh, DummySection.IsSpiral, DummySection.SteelYieldStrength, DummySection.ShearRebar.SteelArea, EcRebar, NewUnitSystem)
                                    Mu_Pu = BinaryResources.GetDouble(9)
                                End If
                                ' The upper case uses a strict comparison here. A Mu_Pu exactly at
                                ' the threshold is rejected here but accepted in the direct-units
                                ' branch.
                                If NeedSh >= BinaryResources.GetDouble(8) Then
                                    If Mu_Pu > BinaryResources.GetDouble(8) Then
                                        RebarCheck_OK(Barind) = BinaryResources.GetInt(0) <> 0
                                    Else
                                        RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                    End If
                                Else
                                    If Mu_Pu < BinaryResources.GetDouble(8) Then
                                        RebarCheck_OK(Barind) = BinaryResources.GetInt(0) <> 0
                                    Else
                                        RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                    End If
                                End If
                            Catch ex As Exception
                                Mu_Pu = BinaryResources.GetDouble(8)
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                            End Try
                            Try
                                Change_Thickness = Math.Sqrt(((NeedSh * gRoWaNeed) / Mu_Pu) ^ BinaryResources.GetDouble(11) + (gRoWa / MuPu) ^ BinaryResources.GetDouble(11))
                            Catch ex As Exception
                                RebarCheck_OK(Barind) = BinaryResources.GetInt(1) <> 0
                                Change_Thickness = BinaryResources.GetDouble(314)
                            End Try
                            Thickness(Barind) = DummySection.RStop(BinaryResources.GetInt(1)).SteelArea
                            RebarCheck_DC(Barind) = Change_Thickness
NextRebar:
                        Next
                    Next
                    'Check slab thickness Change Criterion
                    ObjectThicknessFunc = BinaryResources.GetDouble(320)
                    ' The selection rule is identical to the direct-units branch: the accepted
                    ' candidate with the least steel within the ratio limit, with earlier
                    ' candidates winning ties.
                    For i = BinaryResources.GetInt(1) To Barind
                        If RebarCheck_OK(i) And RebarCheck_DC(i) <= BinaryResources.GetDouble(9) Then
                            If Thickness(i) < ObjectThicknessFunc Then
                                DummySection.RStop(BinaryResources.GetInt(1)).Bar = TRebar(i)
                                DummySection.RStop(BinaryResources.GetInt(1)).SteelArea = Math.Round(Thickness(i), BinaryResources.GetInt(2))
                                DummySection.RStop(BinaryResources.GetInt(1)).Position2 = Math.Round(TRebarNumber(i), BinaryResources.GetInt(2))
                                HasChanged = BinaryResources.GetInt(0) <> 0
                                ObjectThicknessFunc = Thickness(i)
                            End If
                        End If
                    Next

                    ' The height-growth rule works in converted units, using the step and limit
                    ' derived from fyMAX and fyMin.
                    If HasChanged = False And IsSl AndAlso DummySection.Height < thick_Max_Conv Then
                        DummySection.Height = DummySection.Height + thick_StepConv
                        DummySection.Area = BinaryResources.GetDouble(10) * DummySection.Height ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
                    Else
                        Exit Do
                    End If
                Loop
                ' The converter is rebuilt in reverse so DummySection returns to project units. A
                ' failure here is reported, and the copy below still runs.
                Try
                    NewUnitSys = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(UnitSys.UnitSystem - BinaryResources.GetInt(0)))
                    DummySection.ModifyUnits(NewUnitSys, BinaryResources.GetInt(1) <> 0)
                Catch ex As Exception
                    MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 58811))
                End Try
                Try
                    ' The copy back happens whether or not a candidate was adopted. RCSection
                    ' therefore always receives the round-tripped section in this branch.
                    DummySection.Copy(RCSection)
                Catch ex As Exception
                    MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 59455))
                End Try
            End If
        Catch ex As Exception
            ' Any other error is reported, and the method returns HasChanged as it stood when the
            ' error occurred.
            MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 57832))
        End Try
        Return HasChanged
    End Function
    ''' <summary>
    ''' Draws a section outline of Height by FlangeWidth at pixel origin (XG, YG), optionally
    ''' rotated by Theta. Shear rebar is drawn as lines across the depth, then every top and bottom
    ''' layer is drawn as rows of bar symbols spaced across the width. All geometry is computed in
    ''' section units and multiplied by Lengthscale only when converted to pixels.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef g As Graphics, ByRef RCsection As SectionModule.ConcreteSection, ByRef Theta As Double, ByRef XG As Integer, ByRef YG As Integer, ByRef Lengthscale As Double, ByRef SectColor As Color, ByRef UnitSys As ProjectInfoHelper.ProjectInfo2)
        Dim i As Integer, ix(BinaryResources.GetInt(15) - 1) As Integer, iy(BinaryResources.GetInt(15) - 1) As Integer
        Dim distv, disth As Double
        Dim x2, x3, yy, yyy, dia As Integer
        Dim dist1, dist2, dist3, dist4 As Double
        Dim SolidBrush As New SolidBrush(SectColor)
        Dim FlangPen As New Pen(Color.Black)
        Dim FlangePath As New Drawing2D.GraphicsPath
        ' Hscale takes a resource default. Unit codes at or above the threshold use the project's
        ' own Scale instead.
        Dim Hscale As Double = BinaryResources.GetDouble(95)
        If UnitSys.UnitSystem >= BinaryResources.GetInt(3) Then Hscale = UnitSys.Scale
        Dim Bscale As Double = Lengthscale / Hscale
        Dim RotationAngle As Double
        Dim Xr(BinaryResources.GetInt(15) - 1) As Double
        Dim yr(BinaryResources.GetInt(15) - 1) As Double
        ' The four corners sit at two resource fractions of Height and FlangeWidth. They are
        ' ordered so that consecutive entries form the rectangle's edges.
        Xr(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * RCsection.Height
        Xr(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * RCsection.Height
        Xr(BinaryResources.GetInt(3)) = Xr(BinaryResources.GetInt(0))
        Xr(BinaryResources.GetInt(2)) = Xr(BinaryResources.GetInt(1))
        yr(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * RCsection.FlangeWidth
        yr(BinaryResources.GetInt(0)) = yr(BinaryResources.GetInt(1))
        yr(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * RCsection.FlangeWidth
        yr(BinaryResources.GetInt(2)) = yr(BinaryResources.GetInt(3))
        ' Rotation is applied to the corner arrays in section units before pixel conversion. The
        ' same RotationAngle is reused for every bar position below.
        If Theta <> BinaryResources.GetDouble(8) Then
            RotationAngle = Theta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(Xr, yr, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), RotationAngle)
        End If

        ' The first corner seeds the path. The loop adds an edge to each remaining corner, and the
        ' final AddLine closes back to the first.
        i = BinaryResources.GetInt(1)
        ix(i) = CInt(XG + Xr(i) * Lengthscale)
        iy(i) = CInt(YG + yr(i) * Lengthscale)
        Dim width As Integer = CInt(RCsection.FlangeWidth * Lengthscale)
        Dim Hheight As Integer = CInt(RCsection.Height * Lengthscale)
        Dim x1 As Integer = ix(i)
        Dim y1 As Integer = iy(i)
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(2)
            ix(i) = CInt(XG + Xr(i) * Lengthscale)
            iy(i) = CInt(YG + yr(i) * Lengthscale)
            FlangePath.AddLine(x1, y1, ix(i), iy(i))
            x1 = ix(i)
            y1 = iy(i)
        Next i
        FlangePath.AddLine(x1, y1, ix(BinaryResources.GetInt(1)), iy(BinaryResources.GetInt(1)))
        g.FillPath(SolidBrush, FlangePath)
        g.DrawPath(FlangPen, FlangePath)
        ' Shear lines are drawn only when spacing and bar area exceed the resource value and the
        ' spacing exceeds a resource multiple of the diameter. Positive spacing is what lets the
        ' stepping loop below terminate.
        If RCsection.ShearSpacingHorizontal > BinaryResources.GetDouble(8) And RCsection.ShearRebar.SteelArea > BinaryResources.GetDouble(8) And RCsection.ShearSpacingHorizontal > BinaryResources.GetDouble(43) * RCsection.ShearRebar.Diameter Then
            dia = CInt(RCsection.ShearRebar.Diameter * Lengthscale)
            ' Bars thinner than the pixel threshold are skipped. Otherwise the pen width equals
            ' the bar diameter in pixels.
            If dia > BinaryResources.GetInt(1) Then
                FlangPen.Color = Color.DarkGray
                FlangPen.Width = dia
                distv = RCsection.ShearSpacingHorizontal
                ' The first line is offset from one width edge by half a spacing step plus half a
                ' bar diameter. The loop then steps by the spacing toward the other edge until it
                ' passes the lower width fraction.
                disth = BinaryResources.GetDouble(17) * RCsection.FlangeWidth - BinaryResources.GetDouble(17) * distv + RCsection.ShearRebar.Diameter / BinaryResources.GetDouble(11)
                x3 = CInt(XG - (BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RStop(BinaryResources.GetInt(1)).CentreCoord) * Lengthscale)
                x2 = CInt(XG + (BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RSbot(BinaryResources.GetInt(1)).CentreCoord) * Lengthscale)
                Do While disth > BinaryResources.GetDouble(392) * RCsection.FlangeWidth
                    yy = CInt(YG + disth * Lengthscale)
                    dist1 = -(BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RStop(BinaryResources.GetInt(1)).CentreCoord)
                    dist2 = disth
                    yyy = CInt(YG + disth * Lengthscale)
                    dist3 = BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RSbot(BinaryResources.GetInt(1)).CentreCoord
                    dist4 = disth
                    ' With rotation, both endpoint offsets are rotated in section units and then
                    ' converted to pixels. Without rotation, the precomputed pixel x values are
                    ' used as they are.
                    If Theta <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(dist1, dist2, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), RotationAngle)
                        x2 = CInt(XG + dist1 * Lengthscale)
                        yy = CInt(YG + dist2 * Lengthscale)
                        GeometryHelpers.Rotate_Coordinates(dist3, dist4, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), RotationAngle)
                        x3 = CInt(XG + dist3 * Lengthscale)
                        yyy = CInt(YG + dist4 * Lengthscale)
                    End If
                    g.DrawLine(FlangPen, x2, yy, x3, yyy)
                    disth += -distv
                Loop
            End If
        End If
        ' A top layer is drawn only when its count lies strictly between the resource bounds and
        ' the width is positive. The upper bound caps how many symbols the loop can draw.
        For i = BinaryResources.GetInt(1) To RCsection.RStop.GetUpperBound(BinaryResources.GetInt(1))
            If RCsection.RStop(i).Position2 > BinaryResources.GetDouble(8) And RCsection.FlangeWidth > BinaryResources.GetDouble(8) And RCsection.RStop(i).Position2 < BinaryResources.GetDouble(137) Then
                ' The spacing is the width divided by the count. For example, FlangeWidth 1000
                ' with Position2 5 gives 200, and the first bar sits half a step in from the edge.
                distv = RCsection.FlangeWidth / RCsection.RStop(i).Position2
                disth = BinaryResources.GetDouble(17) * RCsection.FlangeWidth - BinaryResources.GetDouble(17) * distv
                ' Top bars sit at the top face offset inward by the layer's CentreCoord.
                x2 = CInt(XG - (BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RStop(i).CentreCoord) * Lengthscale)
                Do While disth > BinaryResources.GetDouble(392) * RCsection.FlangeWidth
                    yy = CInt(YG + disth * Lengthscale)
                    dist1 = -(BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RStop(i).CentreCoord)
                    dist2 = disth
                    If Theta <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(dist1, dist2, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), RotationAngle)
                        x2 = CInt(XG + dist1 * Lengthscale)
                        yy = CInt(YG + dist2 * Lengthscale)
                    End If
                    ' Draw_Rebar renders each bar symbol at its computed pixel point with the
                    ' layer's own Bar.
                    Draw_Rebar(g, RCsection.RStop(i).Bar, x2, yy, Lengthscale, Color.Black)
                    disth -= distv
                Loop
            End If
        Next
        ' Bottom layers repeat the top-layer rule. Their x position is measured from the opposite
        ' face, so the sign of the depth offset is reversed.
        For i = BinaryResources.GetInt(1) To RCsection.RSbot.GetUpperBound(BinaryResources.GetInt(1))
            If RCsection.RSbot(i).Position2 > BinaryResources.GetDouble(8) And RCsection.FlangeWidth > BinaryResources.GetDouble(8) And RCsection.RSbot(i).Position2 < BinaryResources.GetDouble(137) Then
                distv = RCsection.FlangeWidth / RCsection.RSbot(i).Position2
                disth = BinaryResources.GetDouble(17) * RCsection.FlangeWidth - BinaryResources.GetDouble(17) * distv
                x3 = CInt(XG + (BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RSbot(i).CentreCoord) * Lengthscale)
                Do While disth > BinaryResources.GetDouble(392) * RCsection.FlangeWidth
                    yy = CInt(YG + disth * Lengthscale)
                    dist1 = BinaryResources.GetDouble(17) * RCsection.Height - RCsection.RSbot(i).CentreCoord
                    dist2 = disth
                    If Theta <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(dist1, dist2, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), RotationAngle)
                        x3 = CInt(XG + dist1 * Lengthscale)
                        yy = CInt(YG + dist2 * Lengthscale)
                    End If

                    Draw_Rebar(g, RCsection.RSbot(i).Bar, x3, yy, Lengthscale, Color.Black)
                    disth -= distv
                Loop
            End If
        Next
        ' Only the brush, pen and path created here are disposed. The caller's Graphics object is
        ' left open.
        SolidBrush.Dispose()
        FlangPen.Dispose()
        FlangePath.Dispose()
    End Sub
End Module
