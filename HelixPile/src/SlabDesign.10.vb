Partial Module SlabDesign

    ''' <summary>
    ''' Checks a plain-concrete section. The two candidates P1 and P2 are worked out only when fc
    ''' passes the resource threshold, and the smaller of them is returned. When Summary is given,
    ''' each step is also written to it.
    ''' </summary>
    Public Function PlainConcrete_Mcap(ByRef b As Double, ByRef fc As Double, ByRef vcap As Double, ByRef d As Double, ByRef dp As Double, ByRef Pu As Int32, ByRef unit As ProjectInfoHelper.ProjectInfo2, Optional Summary As FormulaFormatting.FractionBuilder = Nothing) As Double

        Dim ft As Double = BinaryResources.GetDouble(9)
        Dim E As Double = BinaryResources.GetDouble(9)

        ' The resource values these two locals were declared with are replaced here, so only the
        ' unit's Height×Width (ft) and Scale (E) affect the result.
        ft = unit.Height * unit.Width
        E = unit.Scale

        Dim P1, P2, Mcap As Double

        ' Example with ft = 3, b = 2, d = 4, dp = 1, vcap = 6 and fc = 3: P1 = 2×(12+2) = 28 and
        ' P2 = 2×(3−2) = 2. vcap/fc adds to the d term and subtracts from the dp term.
        If fc > BinaryResources.GetDouble(8) Then
            P1 = b * (ft * d + vcap / fc)
            P2 = b * (ft * dp - vcap / fc)

            If Summary IsNot Nothing Then
                Summary.Add_SimpleEqual(TextDecoder.Decode("", 62937), TextDecoder.Decode("", 60305), Math.Round(b, unit.Decimals), unit.Pattern & "²")
                Summary.Add_SimpleEqual(TextDecoder.Decode("", 58157), "", Math.Round(fc, unit.Precision), unit.Texture & TextDecoder.Decode("", 58291))
                Summary.Add_SimpleEqual(TextDecoder.Decode("", 59608), "", Math.Round(vcap, unit.Style), unit.Material & TextDecoder.Decode("", 58650))
                Summary.Add_SimpleEqual(TextDecoder.Decode("", 58904), TextDecoder.Decode("", 58756), TextDecoder.Decode("", 62758) & Math.Round(P1, unit.Flags) & unit.Packaging, TextDecoder.Decode("", 60048))
                Summary.Add_SimpleEqual(TextDecoder.Decode("", 58904), TextDecoder.Decode("", 61372), TextDecoder.Decode("", 59267) & Math.Round(P2, unit.Flags) & unit.Packaging, TextDecoder.Decode("", 63011))
            End If

            ' Each candidate is raised to at least the resource slot-8 value before the minimum is
            ' taken, so a negative P2 such as 2×(1−2) = −2 cannot become the capacity.
            P1 = Math.Max(P1, BinaryResources.GetDouble(8))
            P2 = Math.Max(P2, BinaryResources.GetDouble(8))
        End If

        ' If the fc branch was skipped, P1 and P2 still hold their zero defaults, so Mcap is 0,
        ' and the scaling below leaves it at 0.
        Mcap = Math.Min(P1, P2)
        ' When Pu reaches the integer resource, Mcap is multiplied by the slot-9 value divided by
        ' unit.Scale. This depends on E having been set from unit.Scale above.
        If Pu >= BinaryResources.GetInt(0) Then
            Mcap *= BinaryResources.GetDouble(9) / E
        End If

        If Summary IsNot Nothing Then
            Summary.Add_TwoParameterMinComma(TextDecoder.Decode("", 58904), TextDecoder.Decode("", 60165), TextDecoder.Decode("", 58904), TextDecoder.Decode("", 58756), TextDecoder.Decode("", 58904), TextDecoder.Decode("", 61372), Math.Round(P2, unit.Flags) & unit.Packaging, TextDecoder.Decode("", 63192))
        End If
        Return Mcap

    End Function

    ''' <summary>
    ''' Works out fibre values from moment and axial load and keeps the governing one. That value is
    ''' then divided by the unit ratio ft and scaled by the length Le.
    ''' </summary>
    Public Function PlainConcrete_McapMinFc(ByRef b As Double, ByRef hd As Double, ByRef Mapp As Double, ByRef Pu As Double, ByRef fc As Double, ByRef Pu_Direction As Int32, ByRef Le As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2) As Double

        Dim ft As Double = BinaryResources.GetDouble(9)
        Dim E As Double = BinaryResources.GetDouble(9)
        Dim A As Double = hd

        E = Unit.Scale
        ft = Unit.Width / Unit.Spacing

        Dim P1, P2 As Double
        Dim Mcap As Double

        ' When Mapp exactly equals the slot-8 value, axial load is ignored and the result is just
        ' Mapp divided by hd (copied into A).
        If Mapp = BinaryResources.GetDouble(8) Then
            P1 = Mapp / A

            Mcap = P1
        Else

            ' The axial part |Pu·E/b| is subtracted for one fibre and added for the other.
            ' Example: Pu = 10, E = 2, b = 4 gives 5. With Mapp = 12 and hd = 3 the moment part is
            ' 4, so P1 = −1 and P2 = 9.
            P1 = -Math.Abs(Pu * E / b) + Mapp / hd
            P2 = Math.Abs(Pu * E / b) + Mapp / hd

            ' A fibre value on the slot-8 side is made positive and divided by fc/slot-88. A value
            ' on the other side is kept as it is. A value equal to slot 8 gives slot 8.
            If P1 < BinaryResources.GetDouble(8) Then
                Mcap = Math.Abs(P1 / (fc / BinaryResources.GetDouble(88)))
            ElseIf P1 > BinaryResources.GetDouble(8) Then
                Mcap = P1
            Else
                Mcap = BinaryResources.GetDouble(8)
            End If

            ' P2 goes through the same three cases, but each result is combined with Math.Max. The
            ' larger of the two fibres therefore governs.
            If P2 < BinaryResources.GetDouble(8) Then
                Mcap = Math.Max(Math.Abs(P2 / (fc / BinaryResources.GetDouble(88))), Mcap)
            ElseIf P2 > BinaryResources.GetDouble(8) Then
                Mcap = Math.Max(P2, Mcap)
            Else
                Mcap = Math.Max(Mcap, BinaryResources.GetDouble(8))
            End If
        End If

        ' ft is Unit.Width / Unit.Spacing, set above. Multiplying by Le turns the per-unit value
        ' into one for the full length.
        Mcap = Mcap / ft
        Return Mcap * Le

    End Function

    ''' <summary>
    ''' Builds one bar array from two sources: the existing top bars and a new ring of bars spread
    ''' over the pipe wall. It then gets an axial capacity from CIRCOL_Pn and, depending on Mult, a
    ''' moment from CIRCOL_Mo. Agg_eB receives the axial value through ByRef.
    ''' </summary>
    Public Function Pipe_CIRCOL_Mult(ByRef sect As SlabReportHelpers.SlabData, ReinfStandard As Int32, ByRef Dsec As Double, ByRef Tp1 As Double, Mult As Double, IsSpiral As Boolean, plusSign As Double, rho_v As Double, ByRef Agg_eB As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2) As Double

        Dim frc_Pn As Double = BinaryResources.GetDouble(8)
        Dim Ntop As Int32 = sect.NRtop(BinaryResources.GetInt(1))
        Dim yt, y As Double
        Dim i, joe, Nr As Int32
        Dim SenBot As Int32
        Dim theta_o As Double
        ' area_old starts from slot 624. For standards at or above the integer-3 resource, it is
        ' rescaled by the ratio of two MaterialTable E values. The standard is used, offset, as
        ' the table index.
        Dim area_old As Double = BinaryResources.GetDouble(624)
        Dim PnFactor As Double = BinaryResources.GetDouble(2)
        Dim area, AstNew, Yinput As Double
        Dim PnNew As Double
        Dim EVstayNew, EBstayNew, ASSTAYNew As Double
        Dim Rebar(), RebarX(), RebarY() As Double
        Dim RebarNew(), RebarXNew(), RebarYNew() As Double

        If ReinfStandard >= BinaryResources.GetInt(3) Then
            area_old = BinaryResources.GetDouble(1738) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).E / UnitConversions.MaterialTable(ReinfStandard - BinaryResources.GetInt(0)).E
        End If

        ' y is the section depth less a multiple of the first top layer spacing. yt, derived from
        ' y, is the radius passed to CONC_COL_DetRebarXY. Yinput adds the bar diameter for the
        ' capacity calls.
        y = sect.D - BinaryResources.GetDouble(11) * sect.LayerSpacingsTop(BinaryResources.GetInt(1))
        yt = y / BinaryResources.GetDouble(11)
        Yinput = y + sect.TopRebars(BinaryResources.GetInt(1)).Diameter

        ' If this gate fails, no arrays are built. PnNew then stays 0, so Agg_eB returns 0 and
        ' frc_Pn keeps its slot-8 start value.
        If yt >= BinaryResources.GetDouble(8) Then

            ' Every existing bar gets the area of the first top bar. Their coordinates are filled
            ' on a circle of radius yt.
            SenBot = Ntop - BinaryResources.GetInt(0)
            If SenBot >= BinaryResources.GetInt(1) Then
                ReDim Rebar(SenBot), RebarX(SenBot), RebarY(SenBot)
                For i = BinaryResources.GetInt(1) To SenBot
                    Rebar(i) = sect.TopRebars(BinaryResources.GetInt(1)).SteelArea
                Next
                CONC_COL_DetRebarXY(RebarX, RebarY, Ntop, yt)
            End If

            ' The ring area comes from the outer and inner sizes Tp1 and Tp1 − k·Dsec. Nr =
            ' CInt(area/Dsec) rounds to the nearest integer. The area per new bar uses the count
            ' before Nr is reduced.
            area = BinaryResources.GetDouble(231) * (Tp1 ^ BinaryResources.GetDouble(11) - (Tp1 - BinaryResources.GetDouble(11) * Dsec) ^ BinaryResources.GetDouble(11))
            Nr = CInt(area / Dsec)
            AstNew = area / (Nr + BinaryResources.GetInt(0))

            Nr = Nr - BinaryResources.GetInt(0)
            ReDim RebarNew(Nr), RebarXNew(Nr), RebarYNew(Nr)
            For i = BinaryResources.GetInt(1) To Nr
                RebarNew(i) = AstNew
            Next
            CONC_COL_DetRebarXY(RebarXNew, RebarYNew, Nr, (Tp1 - Dsec) / BinaryResources.GetDouble(11))
            ' ReDim Preserve keeps the existing bars at the front. The arrays grow so the new ring
            ' fits after index SenBot.
            ReDim Preserve RebarX(SenBot + Nr + BinaryResources.GetInt(0)), RebarY(SenBot + Nr + BinaryResources.GetInt(0)), Rebar(SenBot + Nr + BinaryResources.GetInt(0))
            For i = SenBot + BinaryResources.GetInt(0) To SenBot + Nr

                ' At i = SenBot + offset, joe is zero, so the new bars are copied in order right
                ' after the existing ones.
                joe = i - SenBot - BinaryResources.GetInt(0)
                RebarX(i) = RebarXNew(joe)
                RebarY(i) = RebarYNew(joe)
                Rebar(i) = RebarNew(joe)
            Next

            y = Tp1 - BinaryResources.GetDouble(11) * Dsec

            ' Spiral confinement switches the axial factor from slot 2 to slot 234 before
            ' CIRCOL_Pn is scaled.
            If IsSpiral Then
                PnFactor = BinaryResources.GetDouble(234)
            End If
            PnNew = PnFactor * CIRCOL_Pn(Rebar, sect.D, Yinput, BinaryResources.GetDouble(83), IsSpiral, sect.Fy, sect.Fc, plusSign, rho_v, Unit)

            'computing phi_Mn
            If Mult > PnNew Then
                ' Demand above the factored axial capacity skips the moment work entirely and
                ' returns the slot-8 value times theta_o.
                frc_Pn = BinaryResources.GetDouble(8)
            Else

                ' CIRCOL_FindEB starts from area_old / sect.E. It receives the merged bar arrays
                ' and the inner ring radius y.
                EBstayNew = area_old / sect.E
                Call CIRCOL_FindEB(RebarX, RebarY, Rebar, y, sect.Fy, sect.Fc, area_old, EBstayNew, EVstayNew, ASSTAYNew)

                ' The moment from CIRCOL_Mo is used only when Mult equals the slot-8 value.
                ' Otherwise frc_Pn keeps its start value.
                If Mult = BinaryResources.GetDouble(8) Then
                    frc_Pn = CDbl(CIRCOL_Mo(RebarX, RebarY, Rebar, Yinput, sect.Fy, sect.Fc, area_old, sect.E, ReinfStandard, Unit))
                End If

            End If
        End If
        theta_o = BinaryResources.GetDouble(247)
        Agg_eB = PnNew
        Return frc_Pn * theta_o
    End Function

    ''' <summary>
    ''' Compares the required minimum shear reinforcement Pvmin with the supplied ratio Pv,
    ''' converted to the project's units. The results go into Summary and the coupling decision is
    ''' returned.
    ''' </summary>
    Public Function ShearCap_ExamineMinReinforcement(ByRef W As WallDesign.Wall, ByRef Pv As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Summary As WallAnalysis3.WallSection) As Boolean
        Dim UseRC As Boolean
        Dim Pvmin As Double
        Dim unitConverter As UnitConversions.UnitConversion
        Dim tmp As Double

        ' `And` does not short-circuit, so WallUsesRConcrete runs even when UseGFRP is False.
        ' Pvmin gets its value only through that call. With GFRP, the caller's Pv is overwritten
        ' by the GFRP minimum area over the spacing × span.
        If WallDesign.WallUsesRConcrete(W, UseRC, Pvmin, Unit) And W.UseGFRP Then Pv = CodeSettings.CodeSetting.MinShearReinfArea(W.Diaphragm(BinaryResources.GetInt(1)), CountryLookup.Project3D.GFRP_Materials(W.GFRPmatIndex), Unit) / (W.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical * Unit.Span)

        tmp = Pv

        ' Outside the integer-3 unit system, tmp is multiplied by the converter's
        ' CrossSectionArea/L. Pv itself stays unconverted.
        If Unit.UnitSystem <> BinaryResources.GetInt(3) Then
            unitConverter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(Unit.UnitSystem - BinaryResources.GetInt(0)))
            tmp *= unitConverter.CrossSectionArea / unitConverter.L
        End If

        ' For the slot-15 wall type, a diaphragm treated as a slab needs no check, so tmp drops to
        ' the slot-8 value. For other types, MomentLimit is set to the converter's D plus the
        ' shear bar diameter.
        Select Case W.WallType
            Case BinaryResources.GetInt(15)
                If W.Diaphragm(BinaryResources.GetInt(1)).TreatAsSlab Then tmp = BinaryResources.GetDouble(8)
            Case Else
                Dim b As Double = unitConverter.D
                b += W.Diaphragm(BinaryResources.GetInt(1)).ShearRebar.Diameter
                Summary.MomentLimit = b

        End Select
        Summary.AxialLimit = tmp

        Summary.ShearLimit = Pvmin
        ' Equality counts as needing a connector.
        If Pvmin >= tmp Then '>= minimum ASV required ... Yes a Connector needed
            Summary.UseCoupling = True
        Else    '<minimum ASV required ... Reinforcing area is too small so use min FRP
            Summary.UseCoupling = False
        End If
        ' UseSlabs is set on both paths.
        Summary.UseSlabs = True

        Return Summary.UseCoupling
    End Function

    ''' <summary>
    ''' Same check for diaphragm NoDiaphgram. It writes R.RES and also returns the converted ratio
    ''' and Pvmin through Pvmax and Pmin.
    ''' </summary>
    Public Function ShearCap_ExamineMinReinforcement(ByRef W As WallDesign.Wall, ByRef Pv As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef NoDiaphgram As Int32, ByRef Pmin As Double, ByRef Pvmax As Double, ByRef R As WallAnalysis.WallSolver) As Object
        Dim UseRC As Boolean
        Dim Pvmin As Double
        Dim unitConverter As UnitConversions.UnitConversion
        Dim tmp As Double

        WallDesign.WallUsesRConcrete(W, UseRC, Pvmin, Unit, NoDiaphgram)

        tmp = Pv

        If Unit.UnitSystem <> BinaryResources.GetInt(3) Then
            unitConverter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(Unit.UnitSystem - BinaryResources.GetInt(0)))
            tmp *= unitConverter.CrossSectionArea / unitConverter.L
        End If
        If W.WallType = BinaryResources.GetInt(15) Then
            If W.Diaphragm(NoDiaphgram).TreatAsSlab Then tmp = BinaryResources.GetDouble(8)
        End If
        R.RES.AxialLimit = tmp

        R.RES.ShearLimit = Pvmin

        Pvmax = tmp
        Pmin = Pvmin

        If Pvmin >= tmp Then '>= minimum ASV required ... Yes a Connector needed
            R.RES.UseCoupling = True

        Else    '<minimum ASV required ... Reinforcing area is too small so use min FRP
            R.RES.UseCoupling = False

        End If
        R.RES.UseSlabs = True

        ' The Boolean is returned boxed as Object, so callers must cast it.
        Return R.RES.UseCoupling
    End Function

    ''' <summary>
    ''' Same check, with results stored at slot Index of the WallElement arrays. This overload
    ''' always reads diaphragm 1.
    ''' </summary>
    Public Function ShearCap_ExamineMinReinforcement(ByRef Element As BeamDrawing.WallElement, ByRef Pv As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef W As WallDesign.Wall, ByRef Index As Int32) As Boolean
        Dim UseRC As Boolean
        Dim Pvmin As Double
        Dim unitConverter As UnitConversions.UnitConversion
        Dim tmp As Double

        WallDesign.WallUsesRConcrete(W, UseRC, Pvmin, Unit)

        tmp = Pv

        If Unit.UnitSystem <> BinaryResources.GetInt(3) Then
            unitConverter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(Unit.UnitSystem - BinaryResources.GetInt(0)))
            tmp *= unitConverter.CrossSectionArea / unitConverter.L
        End If
        If W.WallType = BinaryResources.GetInt(15) Then
            If W.Diaphragm(BinaryResources.GetInt(1)).TreatAsSlab Then tmp = BinaryResources.GetDouble(8)
        End If
        Element.Clearances(Index) = tmp

        Element.EndCapacity(Index) = Pvmin

        If Pvmin >= tmp Then '>= minimum ASV required ... Yes a Connector needed
            ' The connector decision is kept as a Double: the slot-3 value when needed, the slot-8
            ' value otherwise.
            Element.Anchors(Index) = BinaryResources.GetDouble(3)

        Else    '<minimum ASV required ... Reinforcing area is too small so use min FRP
            Element.Anchors(Index) = BinaryResources.GetDouble(8)

        End If
        Element.IsFixed(Index) = True

        ' Returns True when the stored value differs from slot 8. That matches the connector
        ' branch only if slots 3 and 8 hold different values.
        Return (Element.Anchors(Index) = BinaryResources.GetDouble(8)) = False
    End Function


    ''' <summary>
    ''' Checks the shear reinforcement a slab supplies (PvCapacity) against the converted required
    ''' ratio. PvminRequired and Pvmax return the two compared values.
    ''' </summary>
    Public Function ShearCapSlab_ExamineMinReinforcement(ByRef W As SectionModule.ConcreteSection, ByRef Pv As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Simply_Supported_Area_Velocity As Boolean,
                                                         ByRef Cantilevered_Area_Velocity As Boolean, ByRef PvminRequired As Double, ByRef Pvmax As Double) As Boolean
        Dim unitConverter As UnitConversions.UnitConversion
        Dim tmp As Double
        Dim PvCapacity As Double

        tmp = Pv

        ' If the shear bar area equals the slot-8 value, PvCapacity keeps its zero default. The
        ' check then passes only when tmp is at most 0.
        If W.ShearRebar.SteelArea <> BinaryResources.GetDouble(8) Then
            If Not Simply_Supported_Area_Velocity Then
                Try
                    ' Without the simply-supported flag, capacity is a multiple (slot 11) of one
                    ' bar's area over the vertical spacing × span. A failure in the Try leaves the
                    ' slot-8 value.
                    PvCapacity = BinaryResources.GetDouble(11) * W.ShearRebar.SteelArea / (W.ShearSpacingVertical * Unit.Span)
                Catch ex As Exception
                    PvCapacity = BinaryResources.GetDouble(8)
                End Try
            Else
                Try
                    ' With the flag, FlangeWidth / ShearSpacingHorizontal counts the bars across
                    ' the flange. Example: 1200/300 = 4 bars, area 100, vertical spacing 200, span
                    ' 1 gives 4×100/200 = 2.
                    PvCapacity = W.FlangeWidth / W.ShearSpacingHorizontal * W.ShearRebar.SteelArea / (W.ShearSpacingVertical * Unit.Span)
                Catch ex As Exception
                    PvCapacity = BinaryResources.GetDouble(8)
                End Try
            End If
        End If

        If Unit.UnitSystem <> BinaryResources.GetInt(3) Then
            unitConverter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(Unit.UnitSystem - BinaryResources.GetInt(0)))
            tmp *= unitConverter.CrossSectionArea / unitConverter.L
        End If


        ' The requirement is cleared only when both the simply-supported and the cantilevered
        ' flags are set.
        If Simply_Supported_Area_Velocity Then
            If Cantilevered_Area_Velocity Then
                tmp = BinaryResources.GetDouble(8)
            End If
        End If
        PvminRequired = tmp
        Pvmax = PvCapacity

        ' As in the wall checks, capacity equal to the requirement counts as sufficient.
        If PvCapacity >= tmp Then '>= minimum ASV required ... Yes a Connector needed
            ShearCapSlab_ExamineMinReinforcement = True

        Else    '<minimum ASV required ... Reinforcing area is too small so use min FRP
            ShearCapSlab_ExamineMinReinforcement = False

        End If
    End Function

    ''' <summary>
    ''' This is a value type, so changing a copy does not update the stored one. Modified copies
    ''' must be written back.
    ''' </summary>
    Public Structure DesignCode
        Dim Name As String
        Dim Label As String
        Dim IsFactored As Boolean
        Dim IsGoverning As Boolean
        Dim IsSlab As Boolean
        Dim BendingForce As Double
        Dim ShearForce As Double
        Dim AxialForce As Double
        Dim TensionForce As Double
    End Structure

    ''' <summary>
    ''' This is also a value type. A result taken from a list or array and then edited must be
    ''' assigned back.
    ''' </summary>
    Public Structure ConcreteCheckResults
        Dim Width As Double
        Dim Depth As Double
        Dim IsSeismic As Boolean
        Dim IsDesignChecked As Boolean
        Dim Position As Double
        Dim Lx, Ly As Double
        Dim Ltotal As Double
        Dim Kx, Ky As Double
        Dim StressCheck As Double
        Dim StressCheckM, StressCheckV As Double
        Dim Moment As Double
        Dim Shear As Double
        Dim Axial As Double
        Dim Pcap As Double
        Dim Eccentricity As Double
        Dim SlendernessRatio As Double
        Dim Deflection As Double
        Dim Stiffness As Double
        Dim Inertia As Double
        Dim Radius As Double
        Dim Ratio As Double
        Dim Spacing As Double
        Dim Demand As Double
        Dim Capacity As Double
        Dim Utilization As Double
        Dim IsBraced As Boolean
        Dim IsSlender As Boolean
        Dim IsOverstressed As Boolean
        Dim IsSafe As Boolean
        Dim IsReinforced As Boolean
        Dim Margin As Double
    End Structure

    ''' <summary>
    ''' Catalogue entry, with Diameter and SteelArea in the project's units. Standard groups the catalogue: 1
    ''' is US bars and wires, 2 metric, and 5 Chinese and threaded bars. IsTension marks wires.
    ''' </summary>
    Public Structure Rebar
        Dim Name As String
        Dim Diameter As Double
        Dim SteelArea As Double
        Dim Standard As Int32
        Dim IsTension As Boolean
    End Structure

End Module
