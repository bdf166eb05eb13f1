Imports System.Xml

Partial Module SlabDesign

    ''' <summary>
    ''' Splits one rebar record out of text. The same position variable is passed by reference to
    ''' all four reads, so the fields must appear in this order: name, standard, diameter, steel
    ''' area. The last read uses the GetTextToCharNew form without a separator.
    ''' </summary>
    Public Sub RebarFromString(ByRef text$, ByRef bar As Rebar, ByRef separator$, ByRef position%)
        bar.Name = UnitConversions.GetTextToCharNew(text, position, separator)
        ' String.Replace changes every occurrence of the marker in the name, not only the leading
        ' one that the StartsWith test checks.
        If bar.Name.StartsWith("#") = True Then bar.Name = bar.Name.Replace("#", GeometryHelpers.ConfigTextTwo)
        If bar.Name.StartsWith("Φ") = True Then bar.Name = bar.Name.Replace("Φ", GeometryHelpers.ConfigTextTwo)
        bar.Standard = UnitConversions.GetTextToCharNew(text, position, separator)
        bar.Diameter = UnitConversions.GetTextToCharNew(text, position, separator)
        bar.SteelArea = UnitConversions.GetTextToCharNew(text, position)
        ' The tension flag comes from comparing a resource integer with zero. Names beginning with
        ' "Non-" then have it recomputed from a different resource integer.
        bar.IsTension = BinaryResources.GetInt(1) <> 0
        If bar.Name.StartsWith("Non-") = True Then bar.IsTension = BinaryResources.GetInt(0) <> 0
    End Sub

#Region "#A Units modefication"

    ''' <summary>
    ''' Returns at once on a Nothing array. Otherwise it hands each element in the loop range to the
    ''' single-bar overload. Because each element is passed by reference, the converted values land
    ''' back in the array itself.
    ''' </summary>
    Public Sub ModifyUnits_Rebar(ByRef items() As Rebar, ByRef converter As UnitConversions.UnitConversion, ByRef round As Boolean)
        If items Is Nothing Then Exit Sub
        ' Both the start index and the dimension passed to GetUpperBound come from the same
        ' resource integer. The step comes from another one, so the exact range depends on those
        ' stored values.
        For i As Integer = BinaryResources.GetInt(1) To items.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ModifyUnits_Rebar(items(i), converter, round)
        Next i
    End Sub
    ''' <summary>
    ''' Scales area and diameter by the converter's CrossSectionArea and D factors. For example, an
    ''' area of 2 with a factor of 100 becomes 200. The digit count used for rounding is the
    ''' converter's m or h value plus a resource offset.
    ''' </summary>
    Public Sub ModifyUnits_Rebar(ByRef item As Rebar, ByRef converter As UnitConversions.UnitConversion, ByRef round As Boolean)
        item.SteelArea *= converter.CrossSectionArea
        item.Diameter *= converter.D
        ' When round is not True, the scaled values stay unrounded.
        If round <> True Then Exit Sub
        ' Math.Round accepts 0 to 15 decimal digits, so converter.m plus the offset must stay in
        ' that range or the call throws.
        item.SteelArea = Math.Round(item.SteelArea, CInt(converter.m + BinaryResources.GetInt(3)))
        item.Diameter = Math.Round(item.Diameter, CInt(converter.h + BinaryResources.GetInt(0)))
    End Sub

#End Region

    ''' <summary>
    ''' Writes one element, named Rebar_steel unless the caller passes another name. It carries the
    ''' key as an attribute and four child elements: name, diameter, area and standard. The tag and
    ''' attribute names come from TextDecoder, and the readers below decode the same codes, so both
    ''' sides must stay paired.
    ''' </summary>
    Public Sub WriteRebarToXML(ByRef writer As XmlWriter, ByRef key$, ByRef bar As Rebar, Optional ByVal elementName$ = "Rebar_steel")
        writer.WriteStartElement(elementName) : writer.WriteAttributeString(TextDecoder.Decode("", 61447), key)
        writer.WriteElementString(TextDecoder.Decode("", 61457), bar.Name) : writer.WriteElementString(TextDecoder.Decode("", 63180), bar.Diameter)
        writer.WriteElementString(TextDecoder.Decode("", 63716), bar.SteelArea)
        writer.WriteElementString(TextDecoder.Decode("", 58515), CType(bar.Standard, String))
        ' Closes the element opened at the start, leaving the writer at the level it was on when
        ' the method was called.
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Children are matched by LocalName, so a namespace prefix does not matter. Unknown children
    ''' are skipped, and fields with no matching child keep their previous values. CDbl and CInt
    ''' throw on text they cannot convert. The key attribute is not read back.
    ''' </summary>
    Public Sub ReadRebarXML(ByRef node As XmlNode, ByRef bar As Rebar)
        'reads back what WriteRebarToXML writes
        For Each child As XmlNode In node.ChildNodes
            ' Select Case with non-constant cases evaluates them top to bottom and takes the first
            ' match. The decoded names are recomputed for every child.
            Select Case child.LocalName
                Case TextDecoder.Decode("", 61457) : bar.Name = child.InnerText
                Case TextDecoder.Decode("", 63180) : bar.Diameter = CDbl(child.InnerText)
                Case TextDecoder.Decode("", 63716) : bar.SteelArea = CDbl(child.InnerText)
                Case TextDecoder.Decode("", 58515) : bar.Standard = CInt(child.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads a bar as WriteRebarToXML writes it.
    ''' </summary>
    Public Sub ReadRebarsXML(ByRef node As XmlNode, ByRef bar As Rebar)
        ' Uses the same four decoded tag names and conversions as ReadRebarXML, so both readers
        ' accept the same element and fill the same fields.
        For Each x As XmlNode In node.ChildNodes
            Select Case x.LocalName
                Case TextDecoder.Decode("", 61457) : bar.Name = x.InnerText
                Case TextDecoder.Decode("", 63180) : bar.Diameter = CDbl(x.InnerText)
                Case TextDecoder.Decode("", 63716) : bar.SteelArea = CDbl(x.InnerText)
                Case TextDecoder.Decode("", 58515) : bar.Standard = CInt(x.InnerText)
            End Select
        Next
    End Sub

#Region "#B Slab"

    ''' <summary>
    ''' Returns a resource coefficient times width times height raised to a resource exponent.
    ''' Ieff_ConcRect uses this value as the gross second moment Ir and as the upper cap on its
    ''' result.
    ''' </summary>
    Public Function I_rect(ByVal width#, ByVal height#) As Double
        Return BinaryResources.GetDouble(304) * width * height ^ BinaryResources.GetDouble(43)
    End Function

    ''' <summary>
    ''' Flange area plus the web area below the flange: flangeWidth*flangeThickness + (height -
    ''' flangeThickness)*webThickness. For example, 1000, 200, 150 and 500 give 150000 + 350*200 =
    ''' 220000.
    ''' </summary>
    Public Function A_Tbeam(ByVal flangeWidth#, ByVal webThickness#, ByVal flangeThickness#, ByVal height#) As Double
        Return flangeWidth * flangeThickness + (height - flangeThickness) * webThickness
    End Function
    ''' <summary>
    ''' Uses only flangeWidth and height, in the same expression as I_rect, so the result equals
    ''' I_rect(flangeWidth, height) whatever the web and flange thicknesses are.
    ''' </summary>
    Public Function I_Tbeam(ByVal flangeWidth#, ByVal webThickness#, ByVal flangeThickness#, ByVal height#) As Double
        Return BinaryResources.GetDouble(304) * flangeWidth * height ^ BinaryResources.GetDouble(43)
    End Function

    ''' <summary>
    ''' Computes the flexural capacity of a rectangular section. A unit-converted copy of the
    ''' section is used to choose one tension and one compression bar layer. It solves a quadratic
    ''' for the neutral-axis depth cc, then checks steel and concrete strains against limits in up
    ''' to three passes to choose the forces. The resulting moment is converted back with the
    ''' converter's Moment factor and multiplied by factor. Any exception inside the Try leaves m at
    ''' its initial zero, so the function returns zero rather than failing.
    ''' </summary>
    Public Function Mn_Conc_Rect(ByRef section As SectionModule.ConcreteSection, ByVal isPositive As Boolean,
                            ByRef factor#, ByRef unitSystem As Integer) As Double
        Dim m As Double, u00 As SectionModule.ConcreteSection, me00 As UnitConversions.UnitConversion
        u00 = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        ' The converter is built whatever the unit system is, because its Moment factor is applied
        ' to the result at the end.
        me00 = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))

        ' All later work reads u00, so the unit conversion never alters the caller's section.
        section.Copy(u00)
        If unitSystem > BinaryResources.GetInt(0) Then u00.ModifyUnits(me00, BinaryResources.GetInt(1) <> 0)
        Try
            'Assume only 1 top and bot rebar mean
            Dim kc#, As1#, As2#, d1#, d2#, cc#
            ' kc is a resource constant divided by an expression in the square root of the
            ' concrete strength. It scales both the compression-steel reduction and the quadratic
            ' below.
            kc = BinaryResources.GetDouble(624) / (BinaryResources.GetDouble(3365) * Math.Sqrt(u00.ConcreteStrength * BinaryResources.GetDouble(86)) / BinaryResources.GetDouble(86))
            ' The single-layer flag is read from the caller's section; the copy carries the same
            ' value.
            If Not section.UseSingleLayer Then
                Select Case isPositive
                    Case True
                        ' The sign flag is turned into 0 or 1 and compared with a resource
                        ' integer. If they differ, As1, As2, d1 and d2 stay at zero for this
                        ' branch.
                        If If(isPositive, 1, 0) = BinaryResources.GetInt(0) Then
                            As1 = u00.RStop(BinaryResources.GetInt(1)).SteelArea : As2 = u00.RSbot(BinaryResources.GetInt(1)).SteelArea : d1 = u00.Height - u00.RStop(BinaryResources.GetInt(1)).CentreCoord : d2 = u00.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        End If
                    ' For the other sign, the bottom first layer gives the tension area As1, with
                    ' depth d1 measured as Height minus its CentreCoord. The top first layer gives
                    ' As2, with d2 equal to its own CentreCoord.
                    Case Else : As1 = u00.RSbot(BinaryResources.GetInt(1)).SteelArea : As2 = u00.RStop(BinaryResources.GetInt(1)).SteelArea : d1 = u00.Height - u00.RSbot(BinaryResources.GetInt(1)).CentreCoord : d2 = u00.RStop(BinaryResources.GetInt(1)).CentreCoord
                End Select
            Else
                ' With a single layer, only the top first layer is used as tension steel, and As2
                ' starts from a resource constant. The depths then swap between Height minus
                ' CentreCoord and CentreCoord depending on the sign.
                As1 = u00.RStop(BinaryResources.GetInt(1)).SteelArea : As2 = BinaryResources.GetDouble(8)
                Select Case isPositive
                    Case True
                        If If(isPositive, 1, 0) = BinaryResources.GetInt(0) Then
                            d1 = u00.Height - u00.RStop(BinaryResources.GetInt(1)).CentreCoord : d2 = u00.RStop(BinaryResources.GetInt(1)).CentreCoord
                        End If
                    Case Else : d2 = u00.Height - u00.RStop(BinaryResources.GetInt(1)).CentreCoord : d1 = u00.RStop(BinaryResources.GetInt(1)).CentreCoord
                End Select
            End If
            ' Reduces the compression steel area by the factor (kc - c)/kc, where c is a resource
            ' constant.
            As2 = As2 * (kc - BinaryResources.GetDouble(9)) / kc

            Dim After#, a11#, c0#, e0#, f0#, a2#, a3#, z0#, eys1#
            ' After is the discriminant of the neutral-axis quadratic. It combines the squared
            ' total steel term with the flange width times the depth-weighted steel sum d1*As1 +
            ' d2*As2.
            After = (BinaryResources.GetDouble(11) * kc * (As1 + As2)) ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15) * u00.FlangeWidth * BinaryResources.GetDouble(11) * kc * (d1 * As1 + d2 * As2)
            ' cc takes the plus-square-root solution, divided by a multiple of the flange width.
            cc = (BinaryResources.GetDouble(192) * kc * (As1 + As2) + Math.Sqrt(After)) / (BinaryResources.GetDouble(11) * u00.FlangeWidth)
            ' c0 is the yield strength divided by the same resource constant that forms kc's
            ' numerator. eys1 keeps this value because c0 is reassigned in later branches.
            c0 = u00.SteelYieldStrength / BinaryResources.GetDouble(624)
            ' a11 and a2 are the strains at cc and at the compression steel, scaled from c0 by
            ' similar triangles about the neutral axis at cc. If d1 equals cc, the division gives
            ' Infinity or NaN instead of throwing.
            eys1 = c0 : a11 = cc * c0 / (d1 - cc) : a2 = c0 * (cc - d2) / (d1 - cc)
            ' The Not(x <= y) form is also true when x is NaN, so a degenerate geometry falls into
            ' this first branch.
            If If(Not (a2 <= eys1), 1, 0) = BinaryResources.GetInt(1) And If(Not (a11 <= BinaryResources.GetDouble(1841)), 1, 0) = BinaryResources.GetInt(1) Then
                ' f0 is full yield of the tension steel. a3 is the compression steel force scaled
                ' by its strain ratio, e0 is a resource multiple of cc, and z0 is the concrete
                ' force scaled by a11 relative to its limit.
                f0 = As1 * u00.SteelYieldStrength : a3 = As2 * u00.SteelYieldStrength * a2 / eys1 : e0 = BinaryResources.GetDouble(251) * cc
                z0 = a11 / BinaryResources.GetDouble(1841) * (e0 * BinaryResources.GetDouble(251) * u00.ConcreteStrength * u00.FlangeWidth)
            Else
                ' Second pass: pins a11 at its limit and rederives the tension strain c0 and the
                ' compression-steel strain a2 from the same cc.
                a11 = BinaryResources.GetDouble(1841)
                c0 = a11 * (d1 - cc) / cc
                a2 = a11 * (cc - d2) / cc
                If If(Not (a2 <= eys1), 1, 0) = BinaryResources.GetInt(1) And If(Not (c0 <= eys1), 1, 0) = BinaryResources.GetInt(1) Then
                    f0 = c0 * As1 * u00.SteelYieldStrength / eys1
                    a3 = As2 * u00.SteelYieldStrength * a2 / eys1 : e0 = BinaryResources.GetDouble(251) * cc
                    z0 = a11 / BinaryResources.GetDouble(1841) * (e0 * BinaryResources.GetDouble(251) * u00.ConcreteStrength * u00.FlangeWidth)
                Else
                    ' Third pass: pins the compression-steel strain a2 at yield and rederives c0
                    ' and a11 from it.
                    a2 = eys1 : c0 = (d1 - cc) * a2 / (cc - d2) : a11 = cc * a2 / (cc - d2)
                    If If(Not (c0 <= eys1), 1, 0) = BinaryResources.GetInt(1) And If(Not (a11 <= BinaryResources.GetDouble(1841)), 1, 0) = BinaryResources.GetInt(1) Then
                        f0 = c0 * As1 * u00.SteelYieldStrength / eys1
                        a3 = As2 * u00.SteelYieldStrength * a2 / eys1 : e0 = BinaryResources.GetDouble(251) * cc
                        z0 = a11 / BinaryResources.GetDouble(1841) * (e0 * BinaryResources.GetDouble(251) * u00.ConcreteStrength * u00.FlangeWidth)
                    Else
                        ' Fallback: the tension steel yields, e0 becomes the depth at which the
                        ' concrete block balances f0, z0 equals f0, and a3 takes a resource
                        ' constant.
                        f0 = As1 * u00.SteelYieldStrength : e0 = f0 / (u00.FlangeWidth * BinaryResources.GetDouble(251) * u00.ConcreteStrength) : z0 = f0 : a3 = BinaryResources.GetDouble(8)
                    End If
                End If
            End If

            ' Sums the tension force times (d1 - cc), the compression steel force times (cc - d2),
            ' and the concrete force times cc minus a fraction of e0. The result is then divided
            ' by a resource constant.
            m = f0 * (d1 - cc) + (cc - d2) * a3 + z0 * (cc - e0 / BinaryResources.GetDouble(11))
            m /= BinaryResources.GetDouble(95)
        Catch
        End Try

        ' Converts back using the inverse of the converter's Moment factor.
        m *= BinaryResources.GetDouble(9) / me00.Moment
        Return factor * m
    End Function

    ''' <summary>
    ''' Multiplies a section area by Fs and divides by the project Scale raised to a resource power.
    ''' Shapes not listed below keep section.Area. Rect uses Height*FlangeWidth, and the flanged
    ''' shapes use A_Tbeam.
    ''' </summary>
    Public Function W_Slab(ByRef section As SectionModule.ConcreteSection, ByVal index%, ByRef info As ProjectInfoHelper.ProjectInfo2,
                           ByRef Fs#) As Double
        Dim Apl#, Fu#, Fs0# : Fu = Math.Pow(info.Scale, BinaryResources.GetDouble(11))
        Fs0 = Fs : Apl = section.Area
        Select Case section.Type
            Case SectionModule.SectionShape.Rect : Apl = section.Height * section.FlangeWidth
            Case SectionModule.SectionShape.T_beam, SectionModule.SectionShape.I_beam, SectionModule.SectionShape.L_reverse, SectionModule.SectionShape.CEE : Apl = A_Tbeam(section.FlangeWidth, section.WebThickness, section.FlangeThickness, section.Height)
        End Select
        Return Apl * Fs0 / Fu
    End Function

    ''' <summary>
    ''' Blends the gross second moment Ir with a cracked one, weighting by the ratio of Mcr to |v|
    ''' raised to a power, and caps the result at Ir. When unitSystem reaches the threshold, the
    ''' caller's section itself is converted in place, and the copy in k0 restores it at the label
    ''' below.
    ''' </summary>
    Public Function Ieff_ConcRect(ByRef section As SectionModule.ConcreteSection, ByVal kc#, ByVal v#,
                               ByRef unitSystem%, ByRef converter As UnitConversions.UnitConversion) As Double
        'assume using gross area for estimation'
        Dim Icr As Double, Icrb As Double, Ir As Double, k0 As SectionModule.ConcreteSection
        k0 = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        ' The saved copy must be taken before ModifyUnits. Without the later restore, the caller's
        ' section would stay in converted units.
        If unitSystem >= BinaryResources.GetInt(3) Then
            section.Copy(k0)
            kc *= converter.E : v *= converter.Moment
            section.ModifyUnits(converter, BinaryResources.GetInt(1) <> 0)
        End If
        Try
            'Code 318-08 16-7'
            I_RectBeamUncracked(section, kc, Icr)
            Ir = I_rect(section.FlangeWidth, section.Height)
            ' Mcr is Ir times an expression in the square root of the concrete strength, divided
            ' by a resource fraction of the height.
            Dim Mcr# : Mcr = Ir * Math.Sqrt(section.ConcreteStrength * BinaryResources.GetDouble(86)) * BinaryResources.GetDouble(245) / (BinaryResources.GetDouble(86) * section.Height / BinaryResources.GetDouble(11))
            ' In a single-line If, every statement after Then belongs to it. So the GoTo runs only
            ' in the uncracked case, and it still reaches the unit restore.
            If Math.Abs(v) <= Mcr Then Ieff_ConcRect = Ir : GoTo a2x
            Try
                ' The sign of v picks the cracked inertia with the neutral axis measured from the
                ' bottom or from the top.
                If v >= BinaryResources.GetDouble(8) Then Icrb = I_RectCrackBot(section, kc) Else Icrb = I_RectCrackTOP(section, kc)
                Ieff_ConcRect = (Mcr / Math.Abs(v)) ^ BinaryResources.GetDouble(43) * Ir + (BinaryResources.GetDouble(9) - (Mcr / Math.Abs(v)) ^ BinaryResources.GetDouble(43)) * Icrb
                Ieff_ConcRect = Math.Min(Ieff_ConcRect, Ir)
            Catch ex As Exception
                ' Any failure inside returns a resource constant rather than propagating. The
                ' restore at the label still runs.
                Ieff_ConcRect = BinaryResources.GetDouble(8)
            End Try
        Catch ex As Exception : Ieff_ConcRect = BinaryResources.GetDouble(8)
        End Try
' Restores the caller's section and rescales the inertia by the ratio of the two MaterialTable
' SecondMoment entries.
a2x:    If unitSystem >= BinaryResources.GetInt(3) Then
            k0.Copy(section)
            Ieff_ConcRect *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SecondMoment / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).SecondMoment
        End If
    End Function

    ''' <summary>
    ''' Builds a transformed section with modular ratio qw = modulus / ElasticModulus. Distances are
    ''' taken from the bottom face: the bottom bar sits at eb and the top bar at d - et. The
    ''' centroid is the first moment divided by the transformed area and is returned through the
    ''' ByRef argument. The result is the concrete second moment about that centroid plus
    ''' qw-weighted parallel-axis terms for both bars.
    ''' </summary>
    Public Function I_RectBeamUncracked(ByRef section As SectionModule.ConcreteSection, ByVal modulus#, ByRef centroid#) As Double
        'assume using gross area for estimation'
        Dim d#, bf#, et#, eb#, a1#, a2#, Icr_un#, area_tran#, Ir_un#, qw#
        'CONCRETE STRESS EVEN FIBRE'
        qw = modulus / section.ElasticModulus
        d = section.Height : bf = section.FlangeWidth : et = section.RStop(BinaryResources.GetInt(1)).CentreCoord : eb = section.RSbot(BinaryResources.GetInt(1)).CentreCoord
        a1 = section.RStop(BinaryResources.GetInt(1)).SteelArea : a2 = section.RSbot(BinaryResources.GetInt(1)).SteelArea
        Icr_un = bf * d * d / BinaryResources.GetDouble(11) + a1 * (qw - BinaryResources.GetDouble(9)) * (d - et) + a2 * (qw - BinaryResources.GetDouble(9)) * eb
        area_tran = bf * d + a1 * (qw - BinaryResources.GetDouble(9)) + a2 * (qw - BinaryResources.GetDouble(9))
        Try : centroid = Icr_un / area_tran
        Catch : centroid = d / BinaryResources.GetDouble(11) : End Try
        ' Adds the concrete halves above and below the centroid, each as bf times its height
        ' raised to a resource power over the same value.
        Ir_un = bf * centroid ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(43) + bf * (d - centroid) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(43)
        Return qw * (a2 * ((centroid - eb) ^ BinaryResources.GetDouble(11)) + a1 * ((d - et - centroid) ^ BinaryResources.GetDouble(11))) + Ir_un
    End Function

    Public Function M_CrackedRectBeam(ByRef section As SectionModule.ConcreteSection, ByVal ke#, ByVal er#) As Double
        Dim d#, Icrack#, Y0#
        ' d here is a cracking stress built from the square root of the concrete strength, not a
        ' depth.
        d = Math.Sqrt(section.ConcreteStrength * BinaryResources.GetDouble(86)) * BinaryResources.GetDouble(245) / BinaryResources.GetDouble(86)
        Icrack = I_RectBeamUncracked(section, ke, Y0)
        ' A non-negative er divides by the centroid distance Y0. A negative er divides by Height -
        ' Y0, the distance to the other face.
        If er >= BinaryResources.GetDouble(8) Then
            Try : M_CrackedRectBeam = Icrack * d / Y0 / BinaryResources.GetDouble(95) 'return in tm
            Catch : M_CrackedRectBeam = BinaryResources.GetDouble(8) : End Try
        Else
            Try : M_CrackedRectBeam = Icrack * d / (section.Height - Y0) / BinaryResources.GetDouble(95) 'return in tm
            Catch : M_CrackedRectBeam = BinaryResources.GetDouble(8) : End Try
        End If
    End Function

    ''' <summary>
    ''' Takes the larger root of the quadratic Solve_Quadratic builds from c1_crk, c01 and c1 as the
    ''' neutral-axis depth. The cracked inertia is the compression block plus transformed top and
    ''' bottom steel about that depth. If the solve fails or the root is below the resource
    ''' threshold, cqt keeps its default zero. Note that dt holds the flange width here, not a
    ''' depth.
    ''' </summary>
    Public Function I_RectCrackBot(ByRef section As SectionModule.ConcreteSection, ByVal kc#) As Double
        'assume only 1 top + bot rebar distributed evenly across
        Dim eb#, et#, db#, dt#, a1#, a2#, c01#, c1#, c1_crk#, qw#, Fu_c#, c2#, c3#,
            r1#, r2#, cqt#
        eb = section.RSbot(BinaryResources.GetInt(1)).CentreCoord : et = section.RStop(BinaryResources.GetInt(1)).CentreCoord : db = section.Height - eb : dt = section.FlangeWidth : a1 = section.RStop(BinaryResources.GetInt(1)).SteelArea
        a2 = section.RSbot(BinaryResources.GetInt(1)).SteelArea : qw = kc / section.ElasticModulus
        c1_crk = dt / BinaryResources.GetDouble(11) : c01 = (qw - BinaryResources.GetDouble(9)) * a1 + qw * a2
        c1 = -(qw - BinaryResources.GetDouble(9)) * et * a1 - qw * a2 * db
        If GeometryHelpers.Solve_Quadratic(r1, r2, c1_crk, c01, c1) Then
            r1 = Math.Max(r1, r2)
            If r1 >= BinaryResources.GetDouble(8) Then
                ' Compression block: width times r1 raised to a resource power, divided by the
                ' same value.
                Fu_c = dt * r1 ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(43)
                c2 = (qw - BinaryResources.GetDouble(9)) * a1 * (r1 - et) ^ BinaryResources.GetDouble(11)
                c3 = qw * a2 * (db - r1) ^ BinaryResources.GetDouble(11)
                cqt = Fu_c + c2 + c3
                cqt = Math.Max(cqt, BinaryResources.GetDouble(8))
            End If
        End If
        Return cqt
    End Function

    ''' <summary>
    ''' Mirror of I_RectCrackBot with the areas swapped. The bottom bar at eb is treated as
    ''' compression steel and the top bar area as tension steel. The tension depth db is still
    ''' Height minus the bottom bar's CentreCoord. The result is zero when the solve fails or the
    ''' root is below the threshold.
    ''' </summary>
    Public Function I_RectCrackTOP(ByRef section As SectionModule.ConcreteSection, ByVal kc#) As Double
        'assume only 1 top + bot rebar distributed evenly across 
        Dim eb#, et#, db#, bf#, a1#, a2#, c01#, c1#, c1_crk#, qw#, Fu_c#, c2#, c3#,
            r1#, r2#, cqt#
        eb = section.RSbot(BinaryResources.GetInt(1)).CentreCoord : et = section.RStop(BinaryResources.GetInt(1)).CentreCoord : db = section.Height - eb : bf = section.FlangeWidth : a1 = section.RSbot(BinaryResources.GetInt(1)).SteelArea
        a2 = section.RStop(BinaryResources.GetInt(1)).SteelArea : qw = kc / section.ElasticModulus
        c1_crk = bf / BinaryResources.GetDouble(11) : c01 = (qw - BinaryResources.GetDouble(9)) * a1 + qw * a2
        c1 = -(qw - BinaryResources.GetDouble(9)) * eb * a1 - qw * a2 * db
        If GeometryHelpers.Solve_Quadratic(r1, r2, c1_crk, c01, c1) Then
            r1 = Math.Max(r1, r2)
            If r1 >= BinaryResources.GetDouble(8) Then
                Fu_c = bf * r1 ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(43)
                c2 = (qw - BinaryResources.GetDouble(9)) * a1 * (r1 - eb) ^ BinaryResources.GetDouble(11)
                c3 = qw * a2 * (db - r1) ^ BinaryResources.GetDouble(11)
                cqt = Fu_c + c2 + c3
                cqt = Math.Max(cqt, BinaryResources.GetDouble(8))
            End If
        End If
        Return cqt
    End Function

    ''' <summary>
    ''' Force-weighted lever position measured from the bottom bar. The top steel force acts at
    ''' Height minus both bar coordinates. The concrete force acts at a resource fraction of Height
    ''' minus the bottom coordinate. Bottom steel adds only to the denominator, since its lever is
    ''' zero.
    ''' </summary>
    Public Function X_PLCentroid_Rect(ByRef section As SectionModule.ConcreteSection) As Double
        Dim Fyt#, Fyb#, Fc_fy#
        Fyt = section.RStop(BinaryResources.GetInt(1)).SteelArea * section.SteelYieldStrength
        Fyb = section.RSbot(BinaryResources.GetInt(1)).SteelArea * section.SteelYieldStrength
        Fc_fy = BinaryResources.GetDouble(251) * section.Height * section.FlangeWidth
        X_PLCentroid_Rect = (Fyt * (section.Height - section.RStop(BinaryResources.GetInt(1)).CentreCoord - section.RSbot(BinaryResources.GetInt(1)).CentreCoord) + Fc_fy * (section.Height / BinaryResources.GetDouble(11) - section.RSbot(BinaryResources.GetInt(1)).CentreCoord)) / (Fyt + Fc_fy + Fyb)
    End Function

    ''' <summary>
    ''' The neutral-axis depth C_PB is a ratio of resource constants and yield strength applied to
    ''' dt. It gives the concrete force Fc and the top steel force pt, whose strain is capped at eyt
    ''' by Math.Min. b_PB is Fc + pt minus the full bottom-steel yield force. Moments about
    ''' X_PLCentroid_Rect, divided by b_PB, give the eccentricity that is returned. m_PB receives
    ''' b_PB times that eccentricity over a resource constant.
    ''' </summary>
    Public Function eB_RectCol(ByRef section As SectionModule.ConcreteSection,
                               ByRef b_PB As Double,
                               ByRef m_PB As Double) As Double
        'assume only 1 top + bot rebar distributed evenly across array'
        Dim T0Ast As Double = section.RSbot(BinaryResources.GetInt(1)).SteelArea
        Dim Astc As Double = section.RStop(BinaryResources.GetInt(1)).SteelArea
        Dim pt As Double, Fc As Double
        Dim FyBc As Double = section.RSbot(BinaryResources.GetInt(1)).SteelArea * section.SteelYieldStrength
        Dim dt As Double = section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord
        Dim dc As Double = section.RStop(BinaryResources.GetInt(1)).CentreCoord
        Dim Dc_centroid As Double = X_PLCentroid_Rect(section)

        'determine ec
        'dt/Ec = C/0.003'
        Dim C_PB As Double, ec As Double
        Dim beta1 As Double = BinaryResources.GetDouble(251)
        Dim eyt As Double = section.SteelYieldStrength / BinaryResources.GetDouble(624)
        Dim E_bPC As Double = BinaryResources.GetDouble(624)
        'Determine location of neutral axis'
        'Only deal with rectangular section'
        C_PB = BinaryResources.GetDouble(4064) * dt / (section.SteelYieldStrength * BinaryResources.GetDouble(86) + BinaryResources.GetDouble(4064))
        ec = C_PB * beta1

        Fc = BinaryResources.GetDouble(251) * section.ConcreteStrength * section.FlangeWidth * beta1 * C_PB
        ' The top-steel strain grows with the distance between C_PB and the top bar. If the bar
        ' lies below C_PB the strain is negative, and Math.Min leaves it uncapped. The concrete
        ' displaced by the bar is subtracted.
        pt = Math.Min((C_PB - section.RStop(BinaryResources.GetInt(1)).CentreCoord) * BinaryResources.GetDouble(1841) / C_PB, eyt) * E_bPC * Astc - BinaryResources.GetDouble(251) * section.ConcreteStrength * Astc
        b_PB = Fc + pt - FyBc
        Dim C_moment As Double = Fc * (dt - ec / BinaryResources.GetDouble(11) - Dc_centroid)
        Dim T1_moment As Double = pt * (dt - dc - Dc_centroid)
        Dim T_moment As Double = FyBc * Dc_centroid
        'calcualte ex_centrixity
        Dim ex_M As Double = (C_moment + T1_moment + T_moment) / b_PB
        'Calculate moment'
        m_PB = b_PB * ex_M / BinaryResources.GetDouble(95)
        eB_RectCol = ex_M
    End Function

    ''' <summary>
    ''' Converts a copy of the section and the load values when unitSystem reaches the threshold.
    ''' The eccentricity yu comes from the unconverted b_c over m_c. Capacity comes from
    ''' Pn_RectConc, scaled by F_Conc of the returned strain, and is converted back. m_g receives
    ''' the scaled moment. On an exception, tty stays zero and m_g gets the converted input.
    ''' </summary>
    Public Function Pu_RectSlab(ByRef section As SectionModule.ConcreteSection, ByRef b_c#,
                                ByRef m_c#, ByRef m_g#, ByRef unitSystem%) As Double
        Dim X0 As UnitConversions.UnitConversion = Nothing, yu# = 0, es# = 0, tty# = 0, a0 As New SectionModule.ConcreteSection(BinaryResources.GetInt(1)), by#, mx#, cc#
        Dim Fc0 As Double = BinaryResources.GetDouble(247)
        Dim Fc1 As Double = BinaryResources.GetDouble(247)
        by = b_c : mx = m_g : cc = m_c
        ' X0 stays Nothing for lower unit systems. It is dereferenced only under the same
        ' condition.
        If unitSystem >= BinaryResources.GetInt(3) Then X0 = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
        section.Copy(a0)
        If unitSystem >= BinaryResources.GetInt(3) Then a0.ModifyUnits(X0, BinaryResources.GetInt(1) <> 0) : by *= X0.Moment : mx *= X0.Moment : cc *= X0.PoissonRatio
        Try
            X_PLCentroid_Rect(a0)
            ' When m_c is zero, yu keeps its initial zero unless b_c is also zero, in which case
            ' it takes a resource constant.
            If m_c <> BinaryResources.GetDouble(8) Then
                yu = b_c / m_c * BinaryResources.GetDouble(95)
            ElseIf m_c = BinaryResources.GetDouble(8) And b_c = BinaryResources.GetDouble(8) Then
                yu = BinaryResources.GetDouble(8)
            End If

            Dim cb# = Pn_RectConc(a0, yu, mx, es)
            ' F_Conc computes a value only for mode 0; for any other mode it returns its default
            ' zero. The same factor is applied to both the axial result and the moment.
            Fc0 = F_Conc(es, BinaryResources.GetInt(1)) : Fc1 = Fc0
            tty = cb * Fc0 : mx *= Fc1
        Catch
        End Try
        If unitSystem >= BinaryResources.GetInt(3) Then
            mx = mx * UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Moment / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).Moment
            tty *= (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).PoissonRatio)
        End If
        m_g = mx
        Return tty
    End Function

    Public Function Pn_RectConc(ByRef section As SectionModule.ConcreteSection, ByVal ex#, ByRef moment#, ByRef strain#) As Double
        Dim bx# = 0#, by# = 0#, cc#
        Dim P_I# = Pn_RegionI_RectConc(section)
        ' strain is reset so that only the Region III branch sets it to a resource constant.
        ' Region II writes its own value.
        strain = BinaryResources.GetDouble(8)
        Dim P_II_III# : cc = eB_RectCol(section, by, bx) 'mean load on that point'
        If ex < cc Then
            'limit at P3'
            P_II_III = Pn_RegionII_RectConc(section, ex, moment, strain)
            If P_II_III > P_I Then
                P_II_III = P_I
                moment = P_I * ex / BinaryResources.GetDouble(95)
            End If
        ElseIf ex > cc Then
            P_II_III = Pn_RegionIII_RectConc(section, ex, moment) : strain = BinaryResources.GetDouble(793)
            If P_II_III > P_I Then
                P_II_III = P_I
                moment = P_I * ex / BinaryResources.GetDouble(95)
            End If
        Else
            P_II_III = by
            moment = bx
        End If
        Pn_RectConc = P_II_III
    End Function

    ''' <summary>
    ''' Concrete on the net area plus steel at yield. For example, b=300, h=500, areas of 1000 and
    ''' 1000, f'c=30 and fy=400 give a resource coefficient times 30*148000, plus 400*2000 = 800000.
    ''' </summary>
    Public Function Pn_RegionI_RectConc(ByRef section As SectionModule.ConcreteSection) As Double
        Dim Pn# = BinaryResources.GetDouble(251)
        Dim Ag# = section.FlangeWidth * section.Height
        Pn_RegionI_RectConc = Pn * section.ConcreteStrength * (Ag - section.RSbot(BinaryResources.GetInt(1)).SteelArea - section.RStop(BinaryResources.GetInt(1)).SteelArea) + section.SteelYieldStrength *
            (section.RSbot(BinaryResources.GetInt(1)).SteelArea + section.RStop(BinaryResources.GetInt(1)).SteelArea)
    End Function

    Public Function Pn_RegionII_RectConc(ByRef section As SectionModule.ConcreteSection, ByRef ex#,
                                         ByRef moment#, ByRef strain#) As Double
        Dim a1def As Double = BinaryResources.GetDouble(1841), a2 As Double = BinaryResources.GetDouble(251), Cc As Double, Ts As Double
        Dim dt As Double = section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord
        Dim dc As Double = section.RStop(BinaryResources.GetInt(1)).CentreCoord
        Dim X_bar As Double, Fy As Double = BinaryResources.GetDouble(624), A_p As Double, G1 As Double, G2 As Double, failed As Boolean = BinaryResources.GetInt(1) <> 0,
            ZC As Double, P_PB As Double, G3 As Double, F1 As Double, lead As Double, cn As Double, Fs As Double
        Dim lower_lm As Double = BinaryResources.GetDouble(16)
        ' Overwrites the resource value held in a2 with the CONC_B1 factor for this concrete
        ' strength.
        a2 = CONC_B1(section.ConcreteStrength, BinaryResources.GetInt(0))
        X_bar = X_PLCentroid_Rect(section)
        'concrete crush PII'
        A_p = section.RStop(BinaryResources.GetInt(1)).SteelArea * (section.SteelYieldStrength - BinaryResources.GetDouble(251) * section.ConcreteStrength)
        G1 = A_p * (dt - dc - X_bar - ex)
        Cc = BinaryResources.GetDouble(251) * section.ConcreteStrength * a2 * section.FlangeWidth
        Ts = Fy * section.RSbot(BinaryResources.GetInt(1)).SteelArea * a1def * (X_bar + ex)
        'find Quadratic function'
        P_PB = -Cc * a2 / BinaryResources.GetDouble(11)
        F1 = dt - X_bar - ex
        G2 = Cc * F1
        G3 = G1 - Ts
        ZC = Ts * dt
        lead = P_PB
        ' After this division P_PB equals lead/lead, and the other three coefficients are scaled
        ' by the same value.
        P_PB /= lead
        G2 /= lead
        G3 /= lead
        ZC /= lead
        'Solve cubic function'
        lower_lm = Math.Max(lower_lm, dt / BinaryResources.GetDouble(476))
        cn = GeometryHelpers.CUBIC_Bisect(BinaryResources.GetDouble(8), dt, lower_lm, P_PB, G2, G3, ZC, failed)
        If failed = True Then
            strain = a1def * (dt - cn) / cn
            Dim confine1 As Boolean = strain > a1def And strain < BinaryResources.GetDouble(249)
            Fs = section.RSbot(BinaryResources.GetInt(1)).SteelArea * Fy * strain
            Pn_RegionII_RectConc = BinaryResources.GetDouble(251) * section.ConcreteStrength * a2 * section.FlangeWidth * cn + A_p - Fs
            moment = Pn_RegionII_RectConc * ex / BinaryResources.GetDouble(95)
        Else
            'here only for PNIII'
            Pn_RegionII_RectConc = Pn_RegionI_RectConc(section)
            moment = ex * Pn_RegionII_RectConc / BinaryResources.GetDouble(95)
        End If
    End Function

    ''' <summary>
    ''' Closed form for the larger eccentricity. It uses the strength ratio mM and steel ratios over
    ''' width*D_t, with rho_c from the bottom area and rho_t from the top. vg is clamped so the
    ''' square root never sees a negative value, which leaves Pu_ex = coefficient*f'c*b*D_t*vf in
    ''' that case.
    ''' </summary>
    Public Function Pn_RegionIII_RectConc(ByRef section As SectionModule.ConcreteSection, ByRef ex#, ByRef moment#) As Double
        Dim D_t As Double = section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord
        Dim D_C As Double = section.RStop(BinaryResources.GetInt(1)).CentreCoord
        Dim X_bar As Double = X_PLCentroid_Rect(section)
        Dim mM As Double = section.SteelYieldStrength / (BinaryResources.GetDouble(251) * section.ConcreteStrength), rho_c As Double = section.RSbot(BinaryResources.GetInt(1)).SteelArea / (section.FlangeWidth * D_t),
            rho_t As Double = section.RStop(BinaryResources.GetInt(1)).SteelArea / (section.FlangeWidth * D_t)
        Dim beta As Double = X_bar + ex
        Dim vf As Double = rho_t * (mM - BinaryResources.GetDouble(9)) - rho_c * mM + (BinaryResources.GetDouble(9) - beta / D_t)
        Dim vg As Double = (BinaryResources.GetDouble(9) - beta / D_t) ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11) * (beta / D_t * (rho_c * mM - rho_t * mM + rho_t) +
                                                    rho_t * (mM - BinaryResources.GetDouble(9)) * (BinaryResources.GetDouble(9) - D_C / D_t))
        Dim Pu_ex As Double = BinaryResources.GetDouble(251) * section.ConcreteStrength * section.FlangeWidth * D_t * (vf + Math.Sqrt(Math.Max(vg, BinaryResources.GetDouble(8))))
        moment = Pu_ex * ex / BinaryResources.GetDouble(95)
        Return Pu_ex
    End Function

    ''' <summary>
    ''' Moment capacity at a given axial load. The load is converted by the PoissonRatio factor and
    ''' rounded. If it exceeds the axial capacity RighT, a resource constant is returned. A
    ''' non-positive load uses pure flexure from Mn_Conc_Rect. Otherwise the eccentricity is stepped
    ''' up by piY until the capacity falls to the load, and the moment from the last step is
    ''' returned.
    ''' </summary>
    Public Function Mu_RectConc(ByRef section As SectionModule.ConcreteSection, ByVal load#, ByVal isPositive As Boolean,
                                ByRef unitSystem%, ByRef factor#) As Double
        Dim LefT# = load, RighT As Object, upX#, loX#, GetmaM#, aUG#
        Dim Fc0 As Double = BinaryResources.GetDouble(247), Fc1 As Double = BinaryResources.GetDouble(247), m_pure As Double, piY As Double,
            a0 As SectionModule.ConcreteSection, nM0 As UnitConversions.UnitConversion

        a0 = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        nM0 = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
        LefT *= nM0.PoissonRatio
        section.Copy(a0)
        a0.ModifyUnits(nM0, BinaryResources.GetInt(1) <> 0)
        LefT = Math.Round(LefT, BinaryResources.GetInt(2))
        Try
            m_pure = BinaryResources.GetDouble(249)
            RighT = Fc0 * Pn_RectConc(a0, BinaryResources.GetDouble(8), GetmaM, m_pure)
            ' RighT is an Object, so this comparison is resolved at run time. Exit Try skips both
            ' sign branches but still reaches the back-conversion.
            If LefT > RighT Then aUG = BinaryResources.GetDouble(8) : Exit Try
            If isPositive = True Then
                If LefT <= BinaryResources.GetDouble(8) Then
                    ' The unit argument passed is the resource integer that Mn_Conc_Rect compares
                    ' with a strict >, so a0, which is already converted, is not converted again.
                    aUG = Mn_Conc_Rect(a0, BinaryResources.GetInt(1) <> 0, factor, BinaryResources.GetInt(0))
                Else
                    upX = BinaryResources.GetDouble(8) : piY = BinaryResources.GetDouble(16) : loX = RighT
                    Do While LefT < loX
                        loX = Pn_RectConc(a0, upX, GetmaM, m_pure) : upX += piY
                        ' Stops the scan once the eccentricity passes a resource multiple of the
                        ' unconverted section height. GetmaM is then the moment from the last
                        ' call.
                        If upX > BinaryResources.GetDouble(88) * section.Height Then Exit Do
                    Loop : aUG = Fc1 * GetmaM
                End If
            End If

            If isPositive = False Then
                If LefT <= BinaryResources.GetDouble(8) Then
                    aUG = Mn_Conc_Rect(a0, BinaryResources.GetInt(0) <> 0, factor, BinaryResources.GetInt(0))
                Else
                    Dim ue11 As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
                    a0.Copy(ue11)
                    ' For the other sign, a copy has its top first layer replaced by the bottom
                    ' one, so both layers match the bottom bars during the scan.
                    ue11.RStop(BinaryResources.GetInt(1)) = a0.RSbot(BinaryResources.GetInt(1))
                    upX = BinaryResources.GetDouble(8) : piY = BinaryResources.GetDouble(16) : loX = RighT
                    Do While loX > LefT
                        loX = Pn_RectConc(ue11, upX, GetmaM, m_pure) : upX += piY
                        If upX > BinaryResources.GetDouble(88) * section.Height Then Exit Do
                    Loop : aUG = Fc1 * GetmaM
                End If
            End If
        Catch
        End Try
        aUG *= BinaryResources.GetDouble(9) / nM0.Moment

        Return aUG

    End Function

    ''' <summary>
    ''' In mode 0, strains at or below the lower threshold give one constant, strains between the
    ''' two thresholds give a linear function of strain, and strains at or above the upper threshold
    ''' give another constant. A NaN strain matches no branch and returns the default zero, as does
    ''' any mode other than 0.
    ''' </summary>
    Public Function F_Conc(ByVal strain As Double, ByVal mode As Integer) As Double
        Select Case mode
            Case 0
                If strain <= BinaryResources.GetDouble(679) Then
                    F_Conc = BinaryResources.GetDouble(58)
                ElseIf strain > BinaryResources.GetDouble(679) And strain < BinaryResources.GetDouble(249) Then
                    F_Conc = BinaryResources.GetDouble(188) + BinaryResources.GetDouble(1019) * strain
                ElseIf strain >= BinaryResources.GetDouble(249) Then
                    F_Conc = BinaryResources.GetDouble(247)
                End If
            Case BinaryResources.GetInt(0)
        End Select
    End Function

    Public Function CONC_B1(ByRef strength As Double, ByVal mode As Integer) As Double
        Dim fc As Double = strength
        ' A mode different from the resource integer first jumps to label 2, which rescales fc by
        ' the ratio of the two MaterialTable DensityFactor entries and then returns to label 1.
        ' Only the local copy fc changes, so the caller's strength is untouched even though it is
        ' passed ByRef.
        If mode <> BinaryResources.GetInt(0) Then GoTo 2
1:      If fc <= BinaryResources.GetDouble(15) Then
            CONC_B1 = BinaryResources.GetDouble(251)
        Else
            ' Above the threshold, the factor drops linearly with strength. Math.Max then keeps it
            ' at or above a resource floor.
            CONC_B1 = BinaryResources.GetDouble(251) - BinaryResources.GetDouble(69) * (fc * BinaryResources.GetDouble(86) - BinaryResources.GetDouble(1843)) / BinaryResources.GetDouble(86)
            CONC_B1 = Math.Max(CONC_B1, BinaryResources.GetDouble(58))
        End If
        GoTo 12
2:      fc = fc * UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(mode - BinaryResources.GetInt(0)).DensityFactor : GoTo 1
12:     Return CONC_B1
    End Function

#End Region

End Module
