''' <summary>
''' Holds pile group and load combination records, plus an FHWA-style calculator for side and tip
''' resistance factors in clays, sands and silts. Every threshold, coefficient and cap is read by
''' index from BinaryResources, so each result depends entirely on that table. Most methods come as
''' pairs: the overload taking ProjectInfo2 builds a unit factor from the unit system and a ratio of
''' MaterialTable SectionModulus values, then calls the overload that works on plain numbers. The K
''' methods divide a beta-type factor, or the side resistance fs, by a tangent of the friction
''' angle, and the beta methods are clamped to resource bounds. No state is shared between calls;
''' nothing in this file reads or fills PileGroups.
''' </summary>
Module PileData
    ''' <summary>
    ''' Public module-level array that other code must allocate and fill; it is Nothing until then.
    ''' </summary>
    Public PileGroups() As PileGroup

    Public Class PileGroup
        Public Const PileTypeNone As Integer = 0
        Public Const PileTypeDriven As Integer = 1
        Public Const PileTypeBored As Integer = 2
        Public NAME As String = TextDecoder.Decode("", 58922)
        Public Diameter As Double
        Public Length As Double
        Public TipArea As Double
        Public ShaftArea As Double
        Public Width As Double
        Public ShapeType As Integer
        Public MaterialType As Integer
        Public Layers() As SectionLayer
        Public IsDriven As Boolean

        ''' <summary>
        ''' Depth fields are stored independently; nothing here keeps Thickness equal to BottomDepth
        ''' minus TopDepth, so callers must set all three consistently.
        ''' </summary>
        Structure SectionLayer
            Public TopDepth As Double
            Public BottomDepth As Double
            Public Thickness As Double
            Public Lfree As Double
            Public SoilType As Integer
        End Structure

    End Class

    ''' <summary>
    ''' One load case: an axial load, two shear components, the LoadGroup it belongs to and the
    ''' helical piles it acts on.
    ''' </summary>
    Public Class LoadCombination
        Public NAME As String
        Public AxialLoad As Double
        Public ShearX As Double
        Public ShearY As Double
        Public Group As Loads.LoadGroup

        Public Piles() As MOD_Helical.Helical_Pile
    End Class

End Module

Module FhwaPileCapacity

    Public Class FhwaCalculator


        ''' <summary>
        ''' FHWA (1997) AXIONAL ADHESION: Clay
        ''' </summary>
        ''' <param name="a">UNDRAINED SHEAR STRENGTH Su</param>
        Function FHWA_adhesion_alpha(ByRef a As Double, ByRef b As ProjectInfoHelper.ProjectInfo2) As Double
            ' Starts from a resource base factor and, for any unit system other than the GetInt(0)
            ' one, rescales it by the SectionModulus ratio of two MaterialTable entries, the
            ' second chosen by UnitSystem offset by GetInt(0).
            Dim UnitFactor_ As Double = BinaryResources.GetDouble(19)
            If b.UnitSystem <> BinaryResources.GetInt(0) Then UnitFactor_ *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(b.UnitSystem - BinaryResources.GetInt(0)).SectionModulus


            Return FHWA_adhesion_alpha(a, UnitFactor_)
        End Function
        ''' <summary>
        ''' Normalises Su (a) by the unit factor (b) and maps the ratio to alpha piecewise: a fixed
        ''' upper value up to the lower threshold, a fixed floor above the upper threshold, and a
        ''' straight-line decrease in between.
        ''' </summary>
        Function FHWA_adhesion_alpha(ByRef a As Double, ByRef b As Double) As Double
            Dim c As Double = BinaryResources.GetDouble(177)
            ' With b equal to zero and a positive, the ratio is positive infinity and falls into
            ' the floor branch.
            Dim r As Double = a / b

            If r <= BinaryResources.GetDouble(83) Then
                c = BinaryResources.GetDouble(177)
            ElseIf r > BinaryResources.GetDouble(101) Then
                c = BinaryResources.GetDouble(23)
            Else
                ' Alpha falls linearly from the upper value as r passes the lower threshold, with
                ' slope GetDouble(16)/GetDouble(9); Math.Max stops it dropping below the same
                ' floor used above the upper threshold.
                c = BinaryResources.GetDouble(177) - BinaryResources.GetDouble(16) * (r - BinaryResources.GetDouble(83)) / BinaryResources.GetDouble(9)
                c = Math.Max(c, BinaryResources.GetDouble(23))
            End If

            Return c
        End Function

        ''' <summary>
        ''' FHWA (1997) Nc CLAYS
        ''' </summary>
        ''' <param name="a">Short-term Su</param>
        ''' <param name="b">Long-term Su</param>
        ''' <param name="c">Plasticity Index</param>
        ''' <param name="d">engine unit</param>
        Public Function NcFactorByUnits(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As ProjectInfoHelper.ProjectInfo2) As Double
            ' Same unit-factor construction as the alpha overload, but it starts from a different
            ' resource base and tests the unit system against GetInt(3).
            Dim UnitFactor_ As Double = BinaryResources.GetDouble(861)
            If d.UnitSystem <> BinaryResources.GetInt(3) Then UnitFactor_ *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(d.UnitSystem - BinaryResources.GetInt(0)).SectionModulus


            Return NcFactor(a, b, c, UnitFactor_)
        End Function

        ''' <summary>
        ''' Returns a default Nc unless the long-term Su ratio is low and b is above the resource
        ''' threshold; then Nc follows a logarithm of short-term over scaled long-term Su.
        ''' Low-plasticity soils get an extra multiplier.
        ''' </summary>
        Public Function NcFactor(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double) As Double
            Dim q As Double = BinaryResources.GetDouble(690)
            Dim r As Double = b / d
            Dim s As Double

            ' c is the plasticity index; the same resource value serves both as this cut-off and
            ' as the multiplier on b inside the logarithm.
            If c >= BinaryResources.GetDouble(43) Then
                If b / d < BinaryResources.GetDouble(11) And b > BinaryResources.GetDouble(8) Then
                    s = a / (BinaryResources.GetDouble(43) * b)
                    ' A short-term Su (a) of zero makes Math.Log return negative infinity, which
                    ' carries straight into q.
                    q = BinaryResources.GetDouble(447) * (Math.Log(s) + BinaryResources.GetDouble(9))
                End If
            Else
                If b / d < BinaryResources.GetDouble(11) And b > BinaryResources.GetDouble(8) Then
                    s = a / (BinaryResources.GetDouble(43) * b)
                    q = BinaryResources.GetDouble(447) * (Math.Log(s) + BinaryResources.GetDouble(9))
                End If
                ' Applied to whichever q was reached, the default or the logarithmic one, and
                ' scaled linearly with the plasticity index.
                q *= BinaryResources.GetDouble(431) * (BinaryResources.GetDouble(9) + c / BinaryResources.GetDouble(92))
            End If

            Return q
        End Function


        ''' <summary>
        ''' FHWA (1997) Beta SANDS
        ''' </summary>
        ''' <param name="a">STANDARD PENETRATION TEST N</param>
        Public Function FHWA_Bsands_Nspt(ByRef a As Double, ByRef b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2) As Double
            ' B1 is a copy of b, so the caller's value is not changed by the unit scaling below,
            ' although b is passed ByRef.
            Dim r As Double
            Dim B1 As Double = b
            If c.UnitSystem > BinaryResources.GetInt(0) Then
                B1 *= BinaryResources.GetDouble(310)
            End If
            ' At or above the N threshold beta depends only on B1 through a power term; below it
            ' the same expression is scaled by a/GetDouble(96), so beta rises linearly from zero
            ' with N.
            If a >= BinaryResources.GetDouble(96) Then
                r = BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * B1 ^ BinaryResources.GetDouble(17)
            Else
                r = a / BinaryResources.GetDouble(96) * (BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * B1 ^ BinaryResources.GetDouble(17))
            End If
            ' Math.Max runs first and Math.Min last, so the upper bound wins if the resource
            ' bounds ever cross.
            r = Math.Max(r, BinaryResources.GetDouble(1))
            r = Math.Min(r, BinaryResources.GetDouble(51))
            Return r


        End Function
        ''' <summary>
        ''' FHWA (1997) Horizontal Stress Coefficient SANDS
        ''' </summary>
        ''' <param name="a">STANDARD PENETRATION TEST N</param>
        ''' <param name="d">Frictional Angle (rad)</param>
        Public Function FHWA_Ksands_Nspt(ByRef a As Double, ByRef b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As Double) As Double
            ' d is in radians; d of zero gives a tangent of zero and an infinite K.
            Return FHWA_Bsands_Nspt(a, b, c) / Math.Tan(d)
        End Function

        ''' <summary>
        ''' FHWA NHI-05-111 Table 6-5
        ''' </summary>
        ''' <param name="a">Soil parameters</param>
        ''' <param name="b">STANDARD PENETRATION TEST N (sands)</param>
        ''' <remarks>R5.5.11-38</remarks>
        Public Function FHWA_KsandsSilts_Alt(ByRef a As EarthPressure.SoilLayer2, ByRef b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As Double, ByRef e As Boolean)
            ' No return type is declared, so the Double result is returned as Object.
            Dim Bss As Double = FHWA_BsandsSilts_Alt(a, b, c, d)
            ' When e is False, the friction angle is scaled by GetDouble(10)/GetDouble(90) before
            ' its tangent is taken.
            If e Then
                Return Bss / Math.Tan(a.FrictionAngle)
            Else
                Return Bss / Math.Tan(a.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            End If


        End Function

        ''' <summary>
        ''' FHWA NHI-05-111 Table 6-5
        ''' </summary>
        ''' <param name="a">Soil parameters</param>
        ''' <param name="b">STANDARD PENETRATION TEST N (sands)</param>
        ''' <remarks>R5.5.11-38</remarks>
        Public Function FHWA_BsandsSilts_Alt(ByRef a As EarthPressure.SoilLayer2, ByRef b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As Double)
            ' Applies unit handling around the two-argument beta and then caps beta times d at a
            ' limit that depends on the unit system.
            Dim Bss1 As Double
            Dim B1 As Double = b
            Dim Bs_limit As Double = BinaryResources.GetDouble(137)

            ' Only for the GetInt(0) unit system: B1 is rescaled and the limit is replaced by a
            ' different resource value, before the SectionModulus scaling below is considered.
            If c.UnitSystem = BinaryResources.GetInt(0) Then
                B1 = b * BinaryResources.GetDouble(448)
                Bs_limit = BinaryResources.GetDouble(15)
            End If

            If c.UnitSystem > BinaryResources.GetInt(3) Then
                Bs_limit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(c.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If
            Bss1 = FHWA_BsandsSilts_Alt(a, B1)

            ' If beta times d exceeds the limit, beta is reduced to limit/d, so the product equals
            ' the limit exactly.
            If Bss1 * d > Bs_limit Then
                Return Bs_limit / d
            Else
                Return Bss1
            End If

        End Function


        ''' <summary>
        ''' FHWA NHI-05-111 Table 6-5
        ''' </summary>
        ''' <param name="a">Soil parameters</param>
        ''' <param name="b">STANDARD PENETRATION TEST N (sands)</param>
        ''' <remarks>R5.5.11-38</remarks>
        Public Function FHWA_BsandsSilts_Alt(ByRef a As EarthPressure.SoilLayer2, ByRef b As Double) As Double
            ' Beta is a power law in b; for SoilType GetInt(3) both the coefficient and the
            ' exponent are swapped for other resource values.
            Dim r As Double = BinaryResources.GetDouble(4285) * b ^ BinaryResources.GetDouble(4286)
            If a.SoilType = BinaryResources.GetInt(3) Then r = BinaryResources.GetDouble(705) * b ^ BinaryResources.GetDouble(4287)

            ' Clamped to the resource range, with the upper bound applied last.
            r = Math.Max(BinaryResources.GetDouble(82), r)
            r = Math.Min(BinaryResources.GetDouble(101), r)
            Return r

        End Function


        ''' <summary>
        ''' FHWA horizontal stress coefficient from N60 (sands and silts)
        ''' </summary>
        ''' <param name="a">ADJUSTED STANDARD PENETRATION N60</param>
        ''' <param name="b">Soil parameters</param>
        ''' <param name="c">Program unit system</param>
        ''' <param name="d">Default coefficient</param>
        ''' <param name="e">Vertical effective stress</param>
        ''' <param name="f">Friction angle used as given</param>
        Public Function FHWA_DDpiles_KsandsSilts_n60(ByRef a As Double, ByRef b As EarthPressure.SoilLayer2, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As Double, ByRef e As Double, ByRef f As Boolean) As Double
            ' Kss keeps the default d unless the layer's SoilType matches GetInt(1) or GetInt(3)
            ' and the effective stress e is above the resource threshold.
            Dim Kss As Double = d
            If b.SoilType = BinaryResources.GetInt(1) Or b.SoilType = BinaryResources.GetInt(3) Then
                ' fs is computed whenever the soil type matches, even when e later fails its test
                ' and fs goes unused.
                Dim fs As Double = FHWA_DDpiles_fs_N60_SandsSilts(a, c, b.PercentFines, b.SoilType, b.WellGradedPercent)
                If e > BinaryResources.GetDouble(8) Then
                    Dim phi As Double = b.FrictionAngle
                    If Not f Then
                        ' When f is False, the friction angle is scaled by a resource factor
                        ' before it is used.
                        phi *= BinaryResources.GetDouble(242)
                    End If
                    ' Kss is fs divided by tan(phi) times e, then limited to the Rankine passive
                    ' coefficient for the same phi.
                    Kss = fs / (Math.Tan(phi) * e)
                    Kss = Math.Min(Kss, EarthPressure.Rankine_Kp(phi, CBool(BinaryResources.GetInt(0))))
                End If
            End If
            Return Kss
        End Function


        ''' <summary>
        ''' FHWA PENETRATION RESISTANCE (fs)
        ''' </summary>
        ''' <param name="a">ADJUSTED STANDARD PENETRATION N60</param>
        ''' <param name="b">Program unit system</param>
        ''' <param name="c">Percent finer than 0.075 mm sieve</param>
        ''' <param name="d">Soil Type</param>
        ''' <param name="e">Well graded sandy soil percent</param>
        Public Function FHWA_DDpiles_fs_N60_SandsSilts(ByRef a As Double, ByRef b As ProjectInfoHelper.ProjectInfo2, ByRef c As Double, ByRef d As Integer, ByRef e As Double) As Double

            ' k2 is the slope on N60, k1 the intercept and k3 the cap of a capped linear fs
            ' relation.
            Dim k1 As Double = BinaryResources.GetDouble(9)
            Dim k2 As Double = BinaryResources.GetDouble(16)
            Dim k3 As Double = BinaryResources.GetDouble(620)


            Dim j As Double = Math.Min(a, BinaryResources.GetDouble(87))

            ' Above the fines threshold the intercept drops to GetDouble(8). Otherwise the
            ' well-graded percent, floored at GetDouble(8), is divided by GetDouble(88) and capped
            ' at GetDouble(9); this fraction scales k1 and raises k3.
            If c > BinaryResources.GetDouble(85) Then
                k1 = BinaryResources.GetDouble(8)
            Else
                k1 *= Math.Min(Math.Max(e, BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(88), BinaryResources.GetDouble(9))
                k3 = BinaryResources.GetDouble(894) + Math.Min(Math.Max(e, BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(88), BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(4288)


            End If

            ' For unit systems above GetInt(0), all three coefficients get the same
            ' SectionModulus-ratio factor, so the linear form and cap keep their shape.
            If b.UnitSystem > BinaryResources.GetInt(0) Then
                Dim unitFactor_ As Double = UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(b.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                k2 *= unitFactor_
                k3 *= unitFactor_
                k1 *= unitFactor_
            End If

            ' The raw N60 (a) is used here, so the result grows linearly with N60 until it reaches
            ' k3.
            Return Math.Min((k2 * a) + k1, k3)

        End Function
        ''' <summary>
        ''' FHWA Q-BEARING
        ''' </summary>
        ''' <param name="a">ADJUSTED STANDARD PENETRATION N60</param>
        ''' <param name="b">Program unit system</param>
        ''' <param name="c">Soil parameters</param>
        Public Function FHWA_DDpiles_Qbearing_N60_SandsSilts(ByRef a As Double, ByRef b As ProjectInfoHelper.ProjectInfo2, ByRef c As EarthPressure.SoilLayer2) As Double
            ' Unpacks the layer's fines, soil type and well-graded percent and delegates to the
            ' scalar overload.
            Return FHWA_DDpiles_Qbearing_N60_SandsSilts(a, b, c.PercentFines, c.SoilType, c.WellGradedPercent)
        End Function
        ''' <summary>
        ''' FHWA Q-BEARING
        ''' </summary>
        ''' <param name="a">ADJUSTED STANDARD PENETRATION N60</param>
        ''' <param name="b">Program unit system</param>
        ''' <param name="c">PercentFines</param>
        ''' <param name="d">Soil Type</param>
        ''' <param name="e">WellGradedPercent</param>
        Public Function FHWA_DDpiles_Qbearing_N60_SandsSilts(ByRef a As Double, ByRef b As ProjectInfoHelper.ProjectInfo2, ByRef c As Double, ByRef d As Integer, ByRef e As Double) As Double

            ' Same capped linear scheme as fs, with its own resource coefficients; GetDouble(367)
            ' is both the default intercept and the factor that raises the cap.
            Dim k1 As Double = BinaryResources.GetDouble(367)
            Dim k2 As Double = BinaryResources.GetDouble(968)
            Dim k3 As Double = BinaryResources.GetDouble(2714)


            Dim j As Double = Math.Min(a, BinaryResources.GetDouble(87))

            If c > BinaryResources.GetDouble(85) Then
                k1 = BinaryResources.GetDouble(8)
            Else
                k1 *= Math.Min(Math.Max(e, BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(88), BinaryResources.GetDouble(9))
                ' The cap starts at GetDouble(91) and grows with the well-graded fraction, capped
                ' as in fs.
                k3 = BinaryResources.GetDouble(91) + Math.Min(Math.Max(e, BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(88), BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(367)
            End If

            If b.UnitSystem > BinaryResources.GetInt(0) Then
                Dim unitFactor_ As Double = UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(b.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                k2 *= unitFactor_
                k3 *= unitFactor_
                k1 *= unitFactor_
            End If
            ' Tip resistance grows linearly with the raw N60 (a) until it reaches the cap k3.
            Return Math.Min((k2 * a) + k1, k3)
        End Function
    End Class

End Module
