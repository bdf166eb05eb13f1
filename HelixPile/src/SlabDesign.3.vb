Imports System.Math

Partial Friend Module SlabDesign

    ''' <summary>
    ''' Returns the concrete shear capacity of a rectangular or plate section for the given moment,
    ''' shear and axial load. fc is multiplied by GetDouble(86) here and the final capacity is
    ''' divided by the same factor, so every formula in between works in that scaled stress unit.
    ''' Any exception inside the calculation, such as a missing reinforcement layer, is caught, and
    ''' the result becomes GetDouble(8) divided by that factor.
    ''' </summary>
    Public Function Vconc_Cap_Rect(ByRef xsect As SectionModule.ConcreteSection, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double, ByRef Vu As Double,
                                   ByRef Nu As Double, ByVal metricequations As Boolean, ByVal IsPlate As Boolean) As Double
        ' COMPUTE Concrete cap for rectangular section
        'Av  : shear reinforcement
        'Sv  : spacing of shear reinforcement
        'Mu  : bending moment
        'Vu  : shear force
        'Nu  : compressive axial load(-ve value if its tension)
        Dim VdM As Double = 0
        Dim fc As Double = xsect.ConcreteStrength * BinaryResources.GetDouble(86)
        Dim Ast, eb, v, Ash, pc, Vmag, Mabs, Z, Vc, Vcap As Double
        Try
            v = xsect.Height
            ' For these three section types the shear width is set equal to the height. Because
            ' xsect is passed ByRef, this FlangeWidth change stays on the caller's section after
            ' the call returns.
            If xsect.Type = BinaryResources.GetInt(15) Or xsect.Type = BinaryResources.GetInt(18) Or xsect.Type = BinaryResources.GetInt(19) Then xsect.FlangeWidth = xsect.Height 'Shear in a concrete section is usually considered over the shear width taken as "bh"
            ' The sign of Vu chooses the tension layer. At or above GetDouble(8) the first bottom
            ' layer is used, otherwise the first top layer. eb is the depth from the top face to
            ' that layer, and Ast is that layer's steel over width times eb.
            If Vu >= BinaryResources.GetDouble(8) Then
                eb = xsect.Height - xsect.RSbot(BinaryResources.GetInt(1)).CentreCoord
                Ast = xsect.RSbot(BinaryResources.GetInt(1)).SteelArea / (xsect.FlangeWidth * eb)
            Else
                eb = xsect.Height - xsect.RStop(BinaryResources.GetInt(1)).CentreCoord
                Ast = xsect.RStop(BinaryResources.GetInt(1)).SteelArea / (xsect.FlangeWidth * eb)
            End If
            ' Ash, the width times eb, is the shear area that every capacity formula below
            ' multiplies. pc, the width times the full height, is the gross area used in the
            ' axial-load terms.
            Ash = xsect.FlangeWidth * eb
            pc = xsect.FlangeWidth * xsect.Height 'Gross area
            ' For plates, the gross area comes from xsect.Area and eb is always measured to the
            ' bottom layer. Ast uses the top layer's steel over that gross area, whatever the sign
            ' of Vu.
            If IsPlate Then
                pc = xsect.Area
                eb = xsect.Height - xsect.RSbot(BinaryResources.GetInt(1)).CentreCoord
                Ast = xsect.RStop(BinaryResources.GetInt(1)).SteelArea / pc
            End If
            Mabs = Abs(Mu) * BinaryResources.GetDouble(95)
            Vmag = Abs(Vu)
            ' This Vc is the upper bound applied at the end. Whatever branch runs below, the
            ' returned value never exceeds Vc unless the axial branch replaces it.
            Vc = BinaryResources.GetDouble(315) * Sqrt(fc) * Ash
            ' Only the metric path takes moment and axial load into account. Otherwise the
            ' capacity is a single term in the square root of fc times Ash.
            If metricequations Then
                ' When Nu reaches a threshold scaled by fc and Ash, moment interaction is
                ' considered. Below it, the final Else applies the axial formula with a floor.
                If Nu >= BinaryResources.GetDouble(680) * fc * Ash Then
                    If Mabs <> BinaryResources.GetDouble(8) Then
                        ' This inner branch is entered only when Nu equals GetDouble(8). Any other
                        ' Nu with a non-matching Mabs goes to the Else branch, which uses the
                        ' plain moment ratio.
                        If metricequations And (If(Nu = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                            If Nu >= BinaryResources.GetDouble(8) Then
                                ' Z reduces the moment by the axial force times a lever arm built
                                ' from the height v and eb. When Z falls to GetDouble(8) or below,
                                ' the ratio Vmag·eb/Z is not formed and the axial-enhanced formula
                                ' is used instead.
                                Z = Mabs - Nu * (BinaryResources.GetDouble(15) * v - eb) / BinaryResources.GetDouble(93)
                                ' This assignment replaces the earlier upper bound with one that
                                ' grows with axial stress over pc. It is the cap applied by the
                                ' final Min.
                                Vc = BinaryResources.GetDouble(315) * Sqrt(fc) * Ash * Sqrt(BinaryResources.GetDouble(9) + Nu * BinaryResources.GetDouble(86) / (BinaryResources.GetDouble(476) * pc))
                                If Z <= BinaryResources.GetDouble(8) Then
                                    Vcap = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Nu * BinaryResources.GetDouble(86) / (BinaryResources.GetDouble(653) * pc)) * Sqrt(fc) * Ash
                                Else
                                    ' On this path VdM is used uncapped, unlike the plain-moment
                                    ' branch further down.
                                    VdM = Vmag * eb / Z
                                    Vcap = (BinaryResources.GetDouble(1014) * Sqrt(fc) + BinaryResources.GetDouble(1882) * Ast * VdM) * Ash
                                End If
                            Else
                                ' VdM still holds its initial 0 on this path, so the steel-ratio
                                ' term adds nothing and only the square-root term remains.
                                Vcap = (BinaryResources.GetDouble(1014) * Sqrt(fc) + BinaryResources.GetDouble(1882) * Ast * VdM) * Ash
                            End If
                        Else
                            ' VdM is the shear-span ratio Vmag·eb/Mabs, capped at GetDouble(9).
                            ' For example, Vmag = 50, eb = 0.4 and Mabs = 10 give 2 before the
                            ' cap.
                            VdM = Vmag * eb / Mabs
                            VdM = Min(VdM, BinaryResources.GetDouble(9))
                            Vcap = (BinaryResources.GetDouble(1014) * Sqrt(fc) + BinaryResources.GetDouble(1882) * Ast * VdM) * Ash
                        End If
                    ElseIf Nu = BinaryResources.GetDouble(8) Then
                        Vcap = BinaryResources.GetDouble(11) * Sqrt(fc) * Ash
                    ElseIf Nu > BinaryResources.GetDouble(8) Then
                        Vcap = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Nu * BinaryResources.GetDouble(86) / (BinaryResources.GetDouble(653) * pc)) * Sqrt(fc) * Ash
                    Else
                        Vcap = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Nu * BinaryResources.GetDouble(86) / (BinaryResources.GetDouble(476) * pc)) * Sqrt(fc) * Ash
                        ' The Max floor keeps a large opposite-sign Nu from pushing the capacity
                        ' below GetDouble(8).
                        Vcap = Max(Vcap, BinaryResources.GetDouble(8))
                    End If
                Else
                    ' This uses the same formula and floor as the branch above and applies
                    ' whenever Nu is under the threshold tested at the top of the metric path.
                    Vcap = BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Nu * BinaryResources.GetDouble(86) / (BinaryResources.GetDouble(476) * pc)) * Sqrt(fc) * Ash
                    Vcap = Max(Vcap, BinaryResources.GetDouble(8))
                End If
            Else ' notmetricequation
                Vcap = BinaryResources.GetDouble(11) * Sqrt(fc) * Ash
            End If
            ' The final cap. For example, if the branch gives 1.2·Vc, the result is Vc.
            Vcap = Min(Vcap, Vc)
        Catch ex As Exception
            Vcap = BinaryResources.GetDouble(8)
        End Try
        Return Vcap / BinaryResources.GetDouble(86)
    End Function

    ''' <summary>
    ''' Computes the design shear capacity of a column section and checks transverse bar spacing.
    ''' The section is copied, and for unit systems at or above GetInt(3) the copy and the loads are
    ''' converted with one UnitConversion before any formula runs. Capacity and MaxSpacing are
    ''' converted back at the end. Every path writes Fails. SpacingExceeded is written only when a
    ''' spacing limit is broken, so the caller must initialise it.
    ''' </summary>
    Public Function Vu_CIRCOL(ByRef xsect As SectionModule.ConcreteSection, ByVal Mu As Double, ByVal Vu As Double, ByRef Spiral As Boolean, ByRef Fails As Boolean,
                              ByRef Message As String, ByVal UnitSystem As Integer, ByRef MaxSpacing As Double, ByRef SpacingExceeded As Boolean,
                              ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByVal Nu As Double, ByRef metricequations As Boolean) As Double
        Dim sLimit As Double = 0
        Dim conv As UnitConversions.UnitConversion = Nothing
        Dim capacity As Double = 0
        Dim phiV, Av, area As Double
        Dim s As Double = xsect.ShearSpacingVertical
        Dim dEff, VsMax As Double
        Dim sect As SectionModule.ConcreteSection
        Dim fy, Vs, Vc As Double
        Dim one As Integer = BinaryResources.GetInt(1)
        ' ModifyUnits acts on sect, the object filled by xsect.Copy, so xsect keeps its units.
        ' ShearRebar and ShearSpacingVertical are still read from the unconverted xsect, and that
        ' is why s and Av get their own conversion below.
        sect = New SectionModule.ConcreteSection(one)
        xsect.Copy(sect)
        Av = xsect.ShearRebar.SteelArea * BinaryResources.GetDouble(11)
        Dim flag As Boolean
        If UnitSystem >= BinaryResources.GetInt(3) Then
            conv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
            flag = BinaryResources.GetInt(1) <> 0
            sect.ModifyUnits(conv, flag)
            ' Force, moment, length and area each use their own conv factor. conv.PoissonRatio
            ' scales both Vu and Nu, and the same factor is used to return the capacity at the
            ' end.
            Vu *= conv.PoissonRatio
            Nu *= conv.PoissonRatio
            Mu *= conv.Moment
            s *= conv.Dx
            Av *= conv.CrossSectionArea
        End If
        ' The same Code.AllowShear factor reduces both the concrete and the steel contributions.
        phiV = Code.AllowShear
        Dim phiS As Double = Code.AllowShear
        fy = sect.SteelYieldStrength
        fy = Min(fy, BinaryResources.GetDouble(98))
        ' The concrete part comes from the rectangular routine applied to the converted copy. Any
        ' FlangeWidth change that routine makes therefore lands on sect, not on the caller's
        ' xsect.
        Vc = phiV * Vconc_Cap_Rect(sect, Av, s, Mu, Vu, Nu, metricequations, BinaryResources.GetInt(0) <> 0)
        ' dEff is the height less a multiple of the top layer's centre coordinate, floored at a
        ' fixed fraction of Height. The area computed from dEff alone serves both the VsMax limit
        ' and the minimum demand term.
        dEff = sect.Height - BinaryResources.GetDouble(11) * sect.RStop(BinaryResources.GetInt(1)).CentreCoord
        dEff = Max(dEff, BinaryResources.GetDouble(155) * sect.Height)
        area = BinaryResources.GetDouble(10) * Pow(dEff, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
        ' spiralFlag is 0 or -1, set by comparing Spiral (taken as 1 or 0) against GetInt(1).
        ' Vs_COL uses the straight formula when the flag equals GetDouble(8). Spiral is then
        ' rewritten from the same flag, so the caller sees the choice that was used.
        Dim spiralFlag As Double = -If(CUInt(If(Spiral, 1, 0)) > CUInt(BinaryResources.GetInt(1)), 1, 0)
        Dim VsNominal As Double = Vs_COL(s, Av, fy, dEff, spiralFlag)
        Spiral = (If(spiralFlag = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
        Vs = phiS * VsNominal
        ' VsMax takes the root of the concrete strength in the scaled unit and then divides that
        ' scaling back out, giving a limit in the same units as Vs.
        VsMax = BinaryResources.GetDouble(15) * Sqrt(sect.ConcreteStrength * BinaryResources.GetDouble(86)) * area / BinaryResources.GetDouble(86)
        ' If the steel shear exceeds a multiple of VsMax, the section fails outright. Capacity
        ' stays at its initial 0, no spacing check runs, and MaxSpacing is reported as 0.
        If Vs > BinaryResources.GetDouble(11) * VsMax Then
            Fails = BinaryResources.GetInt(1) <> 0
            Message = Message & TextDecoder.Decode("", 63312)
        Else
            capacity = Vs + Vc
            ' When |Vu| exceeds Vc over GetDouble(11), spacing is checked against a limit chosen
            ' by whether the required steel shear, floored at GetDouble(69) times area, stays
            ' below VsMax. A broken limit sets Fails and SpacingExceeded and appends a message. On
            ' every path here, capacity is Vs plus Vc over GetDouble(11), whether or not the
            ' spacing passes.
            If Abs(Vu) > Vc / BinaryResources.GetDouble(11) Then
                If Max(Abs(Vu) - Vc / BinaryResources.GetDouble(11), BinaryResources.GetDouble(69) * area) < VsMax Then
                    sLimit = Min(dEff / BinaryResources.GetDouble(11), BinaryResources.GetDouble(306))
                    If s > sLimit Then
                        Fails = BinaryResources.GetInt(1) <> 0
                        SpacingExceeded = BinaryResources.GetInt(1) <> 0
                        capacity = Vs + Vc / BinaryResources.GetDouble(11)
                        Message = Message & TextDecoder.Decode("", 62590)
                    Else
                        Fails = BinaryResources.GetInt(0) <> 0
                        capacity = Vs + Vc / BinaryResources.GetDouble(11)
                    End If
                Else
                    sLimit = Min(dEff / BinaryResources.GetDouble(15), BinaryResources.GetDouble(95))
                    If s > sLimit Then
                        Fails = BinaryResources.GetInt(1) <> 0
                        SpacingExceeded = BinaryResources.GetInt(1) <> 0
                        capacity = Vs + Vc / BinaryResources.GetDouble(11)
                        Message = Message & TextDecoder.Decode("", 59879)
                    Else
                        Fails = BinaryResources.GetInt(0) <> 0
                        capacity = Vs + Vc / BinaryResources.GetDouble(11)
                    End If
                End If
            Else
                ' For small shear no spacing limit applies, so sLimit and MaxSpacing stay 0.
                capacity = Vs + Vc / BinaryResources.GetDouble(11)
                Fails = BinaryResources.GetInt(0) <> 0
            End If
        End If
        MaxSpacing = sLimit
        If UnitSystem >= BinaryResources.GetInt(3) Then
            ' Capacity and MaxSpacing are divided by the same conv.PoissonRatio and conv.Dx
            ' factors that scaled Vu and s on the way in.
            capacity *= BinaryResources.GetDouble(9) / conv.PoissonRatio
            MaxSpacing = MaxSpacing * (BinaryResources.GetDouble(9) / conv.Dx)
        End If
        Return capacity
    End Function

    ''' <summary>
    ''' Returns the concrete shear capacity of a circular section without axial load. It works in
    ''' the scaled unit like the rectangular routine, and returns GetDouble(8) over that factor if
    ''' anything throws.
    ''' </summary>
    Public Function Vconc_Cap_CIRC(ByRef xsect As SectionModule.ConcreteSection, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double, ByRef Vu As Double) As Double
        Dim fc As Double = xsect.ConcreteStrength * BinaryResources.GetDouble(86)
        Dim Ast, eb, area, Vmag, Mabs, Vc, Vcap As Double
        Try
            ' eb is floored, and area is derived from eb, by the same expressions as in Vu_CIRCOL.
            ' The two routines therefore agree on the shear area for a given section.
            eb = xsect.Height - BinaryResources.GetDouble(11) * xsect.RStop(BinaryResources.GetInt(1)).CentreCoord
            eb = Max(eb, BinaryResources.GetDouble(155) * xsect.Height)
            area = BinaryResources.GetDouble(10) * Pow(eb, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
            ' Ast is the bottom layer's steel over that derived area, whatever the sign of Vu.
            Ast = xsect.RSbot(BinaryResources.GetInt(1)).SteelArea / area
            Mabs = Abs(Mu) * BinaryResources.GetDouble(95)
            Vmag = Abs(Vu)
            ' The cap Vc is based on FlangeWidth times eb, while Vcap is based on the derived
            ' area, so the two terms rest on different areas.
            Vc = BinaryResources.GetDouble(315) * Sqrt(fc) * xsect.FlangeWidth * eb
            ' When Mabs equals GetDouble(8), the moment ratio is not formed and the cap itself is
            ' returned. Otherwise Vmag·eb/Mabs enters uncapped, and only the final Min limits the
            ' result.
            If Mabs <> BinaryResources.GetDouble(8) Then
                Vcap = (BinaryResources.GetDouble(1014) * Sqrt(fc) + BinaryResources.GetDouble(1882) * Ast * (Vmag * eb / Mabs)) * area
            Else
                Vcap = Vc
            End If
            Vcap = Min(Vcap, Vc)
        Catch ex As Exception
            Vcap = BinaryResources.GetDouble(8)
        End Try
        Return Vcap / BinaryResources.GetDouble(86)
    End Function

    ''' <summary>
    ''' Returns the steel shear from transverse bars. When Spiral equals GetDouble(8), Vs =
    ''' Av·fy·d/Sv; for example, Av = 200, fy = 400, d = 500 and Sv = 100 give 200·400·500/100 =
    ''' 400000. Otherwise the bars are treated as inclined at theta = Atan(GetDouble(17)·Sv/d), and
    ''' the same product is multiplied by sin θ + cos θ.
    ''' </summary>
    Public Function Vs_COL(ByRef Sv As Double, ByRef Av As Double, ByRef fy As Double, ByRef d As Double, ByRef Spiral As Double) As Double
        Dim theta, Vs As Double
        If Spiral = BinaryResources.GetDouble(8) Then
            Vs = Av * fy * d / Sv
        Else
            theta = Atan(BinaryResources.GetDouble(17) * Sv / d)
            Vs = Av * fy * (Sin(theta) + Cos(theta)) * d / Sv
        End If
        Return Vs
    End Function

    ''' <summary>
    ''' Returns the one-way slab shear capacity in the section's own units: a concrete term plus a
    ''' stirrup term, capped by VcMax. The sign of Mu picks the bottom or top tension layer for eb.
    ''' fy is capped at GetDouble(1888) in the scaled unit.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef xsect As SectionModule.ConcreteSection, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double) As Double
        Dim fc As Double = xsect.ConcreteStrength * BinaryResources.GetDouble(86)
        Dim fy As Double = xsect.SteelYieldStrength * BinaryResources.GetDouble(86)
        fy = Min(fy, BinaryResources.GetDouble(1888))
        Dim eb, rho, VcMax, Vc, Vcap As Double
        Dim Vs As Double = 0
        Try
            If Mu >= BinaryResources.GetDouble(8) Then
                eb = xsect.Height - xsect.RSbot(BinaryResources.GetInt(1)).CentreCoord
                rho = xsect.RSbot(BinaryResources.GetInt(1)).SteelArea / (xsect.FlangeWidth * eb)
            Else
                eb = xsect.Height - xsect.RStop(BinaryResources.GetInt(1)).CentreCoord
                rho = xsect.RStop(BinaryResources.GetInt(1)).SteelArea / (xsect.FlangeWidth * eb)
            End If
            VcMax = BinaryResources.GetDouble(92) * Sqrt(fc) * xsect.FlangeWidth * eb
            Vc = BinaryResources.GetDouble(11) * Sqrt(fc) * xsect.FlangeWidth * eb
            ' Stirrups count only when both Sv and Av exceed GetDouble(8), which also keeps Sv out
            ' of the divisor otherwise. With no stirrups, Vcap is Vc alone, still under the cap.
            If Sv > BinaryResources.GetDouble(8) And Av > BinaryResources.GetDouble(8) Then
                Vs = Av * fy * eb / Sv
            End If
            Vcap = Vs + Vc
            ' For example, if Vs + Vc comes to 1.3·VcMax, the result is VcMax.
            Vcap = Min(Vcap, VcMax)
        Catch ex As Exception
            Vcap = BinaryResources.GetDouble(8)
        End Try
        Return Vcap / BinaryResources.GetDouble(86)
    End Function

    ''' <summary>
    ''' Uses the same slab formula as the overload above, but on a copy converted for unit systems
    ''' at or above GetInt(3). The result is divided by the scale factor and then by
    ''' conv.PoissonRatio, to match the caller's force units.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef xsect As SectionModule.ConcreteSection, ByRef Av As Double, ByRef Sv As Double, ByRef Mu As Double, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim unitSys As Integer
        Dim fc, fy, eb, rho, VcMax, Vc, Vcap As Double
        Dim Vs As Double = 0
        Dim sect As SectionModule.ConcreteSection
        Dim avConv, svConv As Double
        Dim conv As UnitConversions.UnitConversion = Nothing
        Dim one As Integer = BinaryResources.GetInt(1)
        sect = New SectionModule.ConcreteSection(one)
        avConv = Av
        svConv = Sv
        xsect.Copy(sect)
        Try
            If ProjInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                unitSys = ProjInfo.UnitSystem
                conv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                Dim flag As Boolean = BinaryResources.GetInt(1) <> 0
                sect.ModifyUnits(conv, flag)
                ' Sv and Av are scaled by the ratio of the Dx and CrossSectionArea entries of the
                ' two MaterialTable rows, not through conv.
                svConv *= UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx
                avConv *= UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea
            End If
            fc = sect.ConcreteStrength * BinaryResources.GetDouble(86)
            fy = sect.SteelYieldStrength * BinaryResources.GetDouble(86)
            If Mu >= BinaryResources.GetDouble(8) Then
                eb = sect.Height - sect.RSbot(BinaryResources.GetInt(1)).CentreCoord
                rho = sect.RSbot(BinaryResources.GetInt(1)).SteelArea / (sect.FlangeWidth * eb)
            Else
                eb = sect.Height - sect.RStop(BinaryResources.GetInt(1)).CentreCoord
                rho = sect.RStop(BinaryResources.GetInt(1)).SteelArea / (sect.FlangeWidth * eb)
            End If
            VcMax = BinaryResources.GetDouble(92) * Sqrt(fc) * sect.FlangeWidth * eb
            Vc = BinaryResources.GetDouble(11) * Sqrt(fc) * sect.FlangeWidth * eb
            ' The stirrup term is skipped when the caller's xsect uses a single layer, even if Av
            ' and Sv are positive.
            If Not xsect.UseSingleLayer AndAlso (svConv > BinaryResources.GetDouble(8) And avConv > BinaryResources.GetDouble(8)) Then
                Vs = avConv * fy * eb / svConv
            End If
            Vcap = Vs + Vc
            Vcap = Min(Vcap, VcMax)
        Catch ex As Exception
            Vcap = BinaryResources.GetDouble(8)
        End Try
        Vcap /= BinaryResources.GetDouble(86)
        If ProjInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            Vcap *= BinaryResources.GetDouble(9) / conv.PoissonRatio
        End If
        Return Vcap
    End Function

    ''' <summary>
    ''' This overload takes Av and Sv from the section itself. Sv is ShearSpacingVertical, and Av is
    ''' the shear bar area spread over FlangeWidth by ShearSpacingHorizontal. The conversion and
    ''' capacity steps then follow the previous overload.
    ''' </summary>
    Public Function Vconc_Cap_Slab(ByRef xsect As SectionModule.ConcreteSection, ByRef Mu As Double, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim unitSys As Integer
        Dim fc, fy, eb, rho, VcMax, Vc, Vcap As Double
        Dim Vs As Double = 0
        Dim sect As SectionModule.ConcreteSection
        Dim avConv, svConv As Double
        Dim conv As UnitConversions.UnitConversion = Nothing
        Dim one As Integer = BinaryResources.GetInt(1)
        sect = New SectionModule.ConcreteSection(one)
        avConv = BinaryResources.GetDouble(8)
        svConv = xsect.ShearSpacingVertical
        Try
            ' If this throws, avConv falls back to GetDouble(8), which fails the Av test below.
            ' The capacity is then the concrete term alone.
            avConv = xsect.ShearRebar.SteelArea * xsect.FlangeWidth / xsect.ShearSpacingHorizontal
        Catch ex As Exception
            avConv = BinaryResources.GetDouble(8)
        End Try
        xsect.Copy(sect)
        Try
            If ProjInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                unitSys = ProjInfo.UnitSystem
                conv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                Dim flag As Boolean = BinaryResources.GetInt(1) <> 0
                sect.ModifyUnits(conv, flag)
                svConv *= UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx
                avConv *= UnitConversions.MaterialTable(unitSys - BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea
            End If
            fc = sect.ConcreteStrength * BinaryResources.GetDouble(86)
            fy = sect.SteelYieldStrength * BinaryResources.GetDouble(86)
            ' fy is capped at GetDouble(1888), as in the first overload.
            fy = Min(fy, BinaryResources.GetDouble(1888))
            If Mu >= BinaryResources.GetDouble(8) Then
                eb = sect.Height - sect.RSbot(BinaryResources.GetInt(1)).CentreCoord
                rho = sect.RSbot(BinaryResources.GetInt(1)).SteelArea / (sect.FlangeWidth * eb)
            Else
                eb = sect.Height - sect.RStop(BinaryResources.GetInt(1)).CentreCoord
                rho = sect.RStop(BinaryResources.GetInt(1)).SteelArea / (sect.FlangeWidth * eb)
            End If
            VcMax = BinaryResources.GetDouble(92) * Sqrt(fc) * sect.FlangeWidth * eb
            Vc = BinaryResources.GetDouble(11) * Sqrt(fc) * sect.FlangeWidth * eb
            If svConv > BinaryResources.GetDouble(8) And avConv > BinaryResources.GetDouble(8) Then
                Vs = avConv * fy * eb / svConv
            End If
            Vcap = Vs + Vc
            Vcap = Min(Vcap, VcMax)
        Catch ex As Exception
            Vcap = BinaryResources.GetDouble(8)
        End Try
        Vcap /= BinaryResources.GetDouble(86)
        If ProjInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            Vcap *= BinaryResources.GetDouble(9) / conv.PoissonRatio
        End If
        Return Vcap
    End Function

    ''' <summary>
    ''' Only IDcode 0 computes a value; any other code returns 0, since the Ratio multiplier cannot
    ''' change 0. For code 0, fc is scaled by d, which is GetDouble(86) at the base level and
    ''' otherwise adjusted by the DensityFactor ratio of two MaterialTable rows. Levels matching
    ''' neither test keep the default. The result is divided back by GetDouble(86) and, for
    ''' converted levels, by the inverse DensityFactor ratio.
    ''' </summary>
    Public Function ShearStrengthAci318(ByRef IDcode As Integer, ByRef fc As Double, ByRef Ac As Double, ByRef DimensionLevel As Integer, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByVal IsHighStrenghtConcrete As Boolean, Optional ByVal RatherUseCapacityofSingle_Column_or_Wall As Boolean = False) As Double
        Dim fcterm As Double = fc
        Dim fv As Double = 0
        Dim d As Double = BinaryResources.GetDouble(86)
        Select Case IDcode
            Case 0
                If DimensionLevel = BinaryResources.GetInt(0) Then
                    d = BinaryResources.GetDouble(86)
                ElseIf DimensionLevel >= BinaryResources.GetInt(3) Then
                    d = BinaryResources.GetDouble(86) * UnitConversions.MaterialTable(DimensionLevel - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor
                End If
                fcterm *= d
                ' For a single column or wall, the coefficient GetDouble(15)/GetDouble(43)
                ' replaces GetDouble(11).
                If RatherUseCapacityofSingle_Column_or_Wall Then
                    fv = Ac * BinaryResources.GetDouble(15) * Sqrt(fcterm) / BinaryResources.GetDouble(43)
                Else
                    fv = Ac * BinaryResources.GetDouble(11) * Sqrt(fcterm)
                End If
                fv = fv / BinaryResources.GetDouble(86)
                If DimensionLevel >= BinaryResources.GetInt(3) Then
                    fv *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(DimensionLevel - BinaryResources.GetInt(0)).DensityFactor
                End If
        End Select
        ' For high-strength concrete, the project Ratio scales the strength after unit conversion.
        If IsHighStrenghtConcrete Then fv *= ProjInfo.Ratio
        Return fv
    End Function

    ''' <summary>
    ''' Returns minimum steel as the larger of a root-fc expression and a fixed-stress expression,
    ''' both using b.Area and the scaled fy. Codes other than 0 return 0. Redesign_Slab rejects
    ''' candidates whose bottom steel falls below this value.
    ''' </summary>
    Public Function Concrete_Amin(ByVal SpecCode As Integer, ByVal b As SectionModule.ConcreteSection) As Double
        Dim Amin As Double = 0
        Dim Amin4 As Double, Amin5 As Double
        Select Case SpecCode
            Case 0
                Amin4 = BinaryResources.GetDouble(43) * Sqrt(b.ConcreteStrength * BinaryResources.GetDouble(86)) * b.Area / (b.SteelYieldStrength * BinaryResources.GetDouble(86))
                Amin5 = BinaryResources.GetDouble(137) * b.Area / (BinaryResources.GetDouble(86) * b.SteelYieldStrength)
                Amin = Max(Amin4, Amin5)
        End Select
        Return Amin
    End Function

    ''' <summary>
    ''' Returns maximum steel as GetDouble(434) times Area for code 0, and 0 otherwise.
    ''' Redesign_Slab rejects candidates whose top plus bottom steel exceeds this value.
    ''' </summary>
    Public Function Concrete_Asmax_Comp(ByVal SpecCode As Integer, ByVal xsect As SectionModule.ConcreteSection) As Double
        Dim AsMaxCmp As Double = 0
        Select Case SpecCode
            Case Is = 0
                AsMaxCmp = BinaryResources.GetDouble(434) * xsect.Area
        End Select
        Return AsMaxCmp
    End Function

    ''' <summary>
    ''' Returns a minimum shrinkage reinforcement ratio and writes MaxSpacing through ByRef. IDcode
    ''' values other than 0 without code settings return 0 and leave MaxSpacing untouched.
    ''' </summary>
    Public Function ShrinkageReinforcementRatio(ByRef IDcode As Integer, ByRef fy As Double, ByRef thickness As Double, ByRef UnitSystem As Integer, ByRef MaxSpacing As Double,
                                                ByRef UseCodeSettings As Boolean, ByRef Lam As MaterialLibrary.Laminate, ByRef Bar As Rebar, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim ratio As Double = 0
        Dim fyConv As Double = fy
        Dim flag As Boolean
        Dim conv As UnitConversions.UnitConversion
        Dim baseSystem As Integer
        If UseCodeSettings Then
            flag = BinaryResources.GetInt(0) <> 0
            ' With code settings, the ratio comes from CodeSettings for the laminate and bar.
            ' MaxSpacing is set to GetDouble(377) in the base system and then converted to
            ' UnitSystem with the Dx factor.
            ratio = CodeSettings.CodeSetting.MinShringageReinf(Lam, Bar, flag, ProjInfo)
            MaxSpacing = BinaryResources.GetDouble(377)
            If UnitSystem <> BinaryResources.GetInt(0) Then
                baseSystem = BinaryResources.GetInt(0)
                conv = UnitConversions.DetermineUnitConvertor(baseSystem, UnitSystem)
                MaxSpacing = MaxSpacing * conv.Dx
            End If
        Else
            Select Case IDcode
                Case 0
                    Dim toBase As UnitConversions.UnitConversion
                    Dim targetSystem As Integer
                    If UnitSystem <> BinaryResources.GetInt(0) Then
                        targetSystem = BinaryResources.GetInt(0)
                        toBase = UnitConversions.DetermineUnitConvertor(UnitSystem, targetSystem)
                        ' Only the copy fyConv is converted to the base system via DensityFactor,
                        ' so the caller's fy is unchanged.
                        fyConv *= toBase.DensityFactor
                    End If
                    ' Below the GetDouble(98) threshold, a fixed ratio is returned and MaxSpacing
                    ' keeps the caller's value. Above it, the ratio falls as fy rises but never
                    ' goes below GetDouble(2966).
                    If fyConv < BinaryResources.GetDouble(98) Then
                        ratio = BinaryResources.GetDouble(679)
                    Else
                        ratio = BinaryResources.GetDouble(1881) / fyConv
                        ratio = Max(ratio, BinaryResources.GetDouble(2966))
                        MaxSpacing = BinaryResources.GetDouble(377)
                        If UnitSystem <> BinaryResources.GetInt(0) Then
                            targetSystem = BinaryResources.GetInt(0)
                            Dim fromBase As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(targetSystem, UnitSystem)
                            MaxSpacing = MaxSpacing * fromBase.Dx
                        End If
                    End If
            End Select
        End If
        Return ratio
    End Function

End Module
