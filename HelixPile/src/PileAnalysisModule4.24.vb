Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Returns the summed design capacity for stage a and also leaves it in the ByRef n. The
        ''' torque branch caps the torque capacity by the plates' structural capacity. The other
        ''' branch positions a tip plate, then each helix and any external RC pass along the pile
        ''' axis. It writes geometry and capacities into both e and s and adds each design
        ''' compression value to n.
        ''' </summary>
        Public Function SetPlate_Strengths(ByVal a As Integer, ByRef b As StageListHelpers.StageSettings, ByRef c As MOD_Helical.Helical_Anchor, ByRef d As Calculations.Tieback, ByRef e As MOD_Helical.Helical_Pile, ByRef f As BoringHelpers.Boring, ByRef analysisOptions As FlowBoundaryHelpers.AnalysisOptions, ByVal h As Integer, ByRef i As List(Of EarthPressure.SoilLayer2), ByRef j As SoilCodeDefaults.SoilCodeSet, ByRef k As SummaryTableBuilder.DesignSection, ByRef l As Double, ByRef m As Double, ByRef n As Double, ByRef o As Boolean, ByRef p As Boolean, ByRef q As MOD_Helical.Helical_Pile, ByRef r As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef s As MOD_HelicalPileResults.HelicalPileResults, ByRef t As CountryLookup.ProjectModel, ByVal u As Boolean) As Double
            Dim AccumDepth As Double = 0.0
            ' pl is only constructed here, never filled from i. Its SoilType feeds the
            ' reinforcement tip-resistance lookup and its Name feeds the report label.
            Dim pl As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            ' Copy the shaft-friction flag onto the pile first, because e is handed to every plate
            ' capacity call below.
            e.IncludeShaftFriction = r.IncludeShaftFriction
            Dim ii As Double
            ' dblQPT is the divisor that turns an ultimate capacity into a design one. It starts
            ' as l and is swapped out whenever j.IsActive6 holds, and that value then carries on
            ' into the plate loop.
            Dim dblQPT As Double = l
            Dim pp, Adesnity, AhelixEffective As Double
            ' n is overwritten before any use, so whatever value the caller passed in is
            ' discarded.
            n = BinaryResources.GetDouble(8)
            pp = BinaryResources.GetDouble(8)
            Dim str As Double
            Dim str2nd As String

            ' The torque method needs both the settings flag and a helical pile; every other case
            ' takes the geometric branch.
            If r.UseTorqueRatingMethod = True And e.IsHelical() = True Then
                str2nd = "Helical Capacity Based On Shaft Axial Capacity or Vessel Torque Rating"

                ' Torque capacity is the anchor's kT times its torque rating, e.g. a kT of 9 and a
                ' rating of 5 give 45.
                pp = c.kT * c.TorqueRating
                Dim strdis2tip As Double

                ' With identical plates, the first plate's Qs is multiplied by the helix count,
                ' e.g. a Qs of 20 with Nhelix of 3 gives 60. Otherwise each plate's own Qs is
                ' summed.
                If c.UseDifferentPlates = False Then
                    strdis2tip = c.MyPlates(BinaryResources.GetInt(1)).Qs * c.Nhelix
                Else
                    ' The sum runs over plate indices from one resource-derived start to Count
                    ' minus another resource value, so it depends on how c.MyPlates is indexed.
                    For Jason = BinaryResources.GetInt(1) To c.MyPlates.Count - BinaryResources.GetInt(0)
                        strdis2tip += c.MyPlates(Jason).Qs
                    Next
                End If

                ' The smaller of the torque and structural capacities governs: with 45 and 60, pp
                ' becomes 45.
                pp = Math.Min(pp, strdis2tip)
                ' The design value is divided by l directly rather than by dblQPT, so the
                ' j.IsActive6 divisor never applies here; 45 with an l of 2 gives 22.5.
                n = pp / l
            Else
                ' Inclination and plan angle are scaled by a ratio of two resource constants
                ' before going to Math.Cos and Math.Sin, so they must end up in the unit those
                ' functions take.
                Dim bd As Double = e.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Dim bg As Double = e.AnglePlan * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

                'Top of the ground
                Dim ptx As Double = e.X - (e.Lfix + e.Lfree) * Math.Cos(bd) * Math.Cos(bg)
                ' Step back from the pile head by Lfix plus Lfree along the axis to reach the
                ' ground-top point. All later plate positions are measured from this point.
                Dim ptz As Double = e.Z - (e.Lfix + e.Lfree) * Math.Sin(bd)
                Dim pty As Double = e.Y - (e.Lfix + e.Lfree) * Math.Cos(bd) * Math.Sin(bg)
                s.MyTipPlate.X = ptx
                s.MyTipPlate.Z = ptz
                s.MyTipPlate.Y = pty

                If e.IsHelical() = True Then
                    ' For helical piles, the tip area is derived from the anchor's Dp after
                    ' scaling by GeneralInfo().x, and the tip diameter is Dp itself.
                    s.MyTipPlate.Ah = BinaryResources.GetDouble(231) * (c.Dp * CountryLookup.GeneralInfo().x) ^ BinaryResources.GetDouble(11)
                    s.MyTipPlate.D = c.Dp
                Else
                    If q.UseBelledCaisson = True Then
                        ' For a belled caisson, both area and diameter take the larger of the bell
                        ' value and the section value. The section comes from the last segment in
                        ' e.Li, located by Count minus a resource offset.
                        s.MyTipPlate.Ah = Math.Max(BinaryResources.GetDouble(10) * q.BelledDiam ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15), CDbl(CountryLookup.NonHelicalSections(e.Li(e.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex).PileAlphaMethod(e.PileTipIsPlugged()) * (CountryLookup.GeneralInfo().x ^ BinaryResources.GetDouble(11))))
                        s.MyTipPlate.D = Math.Max(q.BelledDiam, CDbl(CountryLookup.NonHelicalSections(e.Li(e.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex).Diam))
                    Else
                        ' Without a bell, area and diameter come straight from the last segment's
                        ' section. Here the plug state is read from q.
                        s.MyTipPlate.Ah = CountryLookup.NonHelicalSections(e.Li(e.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex).PileAlphaMethod(q.PileTipIsPlugged()) * (CountryLookup.GeneralInfo().x ^ BinaryResources.GetDouble(11))
                        s.MyTipPlate.D = CountryLookup.NonHelicalSections(e.Li(e.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex).Diam
                    End If
                End If
                ' The tip plate's pitch is reset to a resource value before the capacity call
                ' reads the plate.
                s.MyTipPlate.Pitch = BinaryResources.GetDouble(8)

                ' The tip only contributes when tip resistance is enabled. Otherwise both of its
                ' stage-a capacities are set to the resource value, so nothing from the tip is
                ' added to n.
                If r.IncludeTipResistance = True Then
                    Dim StrOption As String = TextDecoder.Decode("", 63652)
                    ' AccumDepth is still at its initial value here. The call also writes its
                    ' working into the tip plate's stage-a report.
                    s.MyTipPlate.CAPGEOULT(a) = CalculatePlateCapGEO_ULT(s.MyTipPlate, a, b, analysisOptions, f, i, j, k, o, e, AccumDepth, s.MyTipPlate.MyXML(a), StrOption, r, q, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), t)

                    If j.IsActive6 = True Then
                        ' The replacement divisor is a resource constant divided by the first
                        ' reinforcement's tip resistance for pl's soil type.
                        dblQPT = BinaryResources.GetDouble(9) / j.Reinforcements(BinaryResources.GetInt(0)).Return_TipResist(pl.SoilType, BinaryResources.GetInt(0))
                        ' The report line records l rounded, not the replacement divisor just
                        ' computed.
                        s.MyTipPlate.MyXML(a).Add_SimpleEqual("Equiv Tip Thickness" & GeometryHelpers.ConfigTextNine, "Worst Case", Math.Round(l, BinaryResources.GetInt(2)), "Under plate " & pl.Name)
                    End If
                    ' Design tip capacity is the ultimate capacity over the divisor, e.g. 120 over
                    ' 2 gives 60.
                    s.MyTipPlate.CAPGEO(a) = s.MyTipPlate.CAPGEOULT(a) / dblQPT
                    s.MyTipPlate.MyXML(a).Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63509), "Total KF", "Design KF", "New ", "", GeometryHelpers.ConfigTextNine, "QP", "", Math.Round(s.MyTipPlate.CAPGEO(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.GeneralInfo().b, Math.Round(s.MyTipPlate.CAPGEOULT(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(dblQPT, BinaryResources.GetInt(2)))

                    n = n + s.MyTipPlate.CAPGEO(a)
                Else
                    s.MyTipPlate.CAPGEO(a) = BinaryResources.GetDouble(8)
                    s.MyTipPlate.CAPGEOULT(a) = BinaryResources.GetDouble(8)
                End If
                ' The pile's tip plate is created only when it is missing, then its geometry is
                ' mirrored from the result's tip plate. This lets later readers of e see the same
                ' values as s.
                If e.MyTipPlate Is Nothing Then e.MyTipPlate = New MOD_Helical.HelicPlatePositioned
                e.MyTipPlate.D = s.MyTipPlate.D
                e.MyTipPlate.Ah = s.MyTipPlate.Ah
                e.MyTipPlate.X = s.MyTipPlate.X
                e.MyTipPlate.Z = s.MyTipPlate.Z
                e.MyTipPlate.Y = s.MyTipPlate.Y

                'Part A1 Vertical Capacity Starts
                If e.IsHelical() = True Then
                    str2nd = "Shaft Axial Compression Capacity Based On Plate Capacity"
                    If r.UseLimitingEffectiveStress = True Then
                        str2nd += ", Limiting to Effective Stress in Grouted Area."
                    End If

                    Dim xrun As Double
                    Dim yrun As Double
                    Dim zrun As Double

                    ' The first plate sits InitialOffset up the axis from the ground-top point.
                    ' yrun is built from the Z coordinate and zrun from the Y coordinate, and they
                    ' are written back to .Z and .Y to match.
                    xrun = ptx + c.InitialOffset * Math.Cos(bd) * Math.Cos(bg)
                    yrun = ptz + c.InitialOffset * Math.Sin(bd)
                    zrun = pty + c.InitialOffset * Math.Cos(bd) * Math.Sin(bg)

                    ' vbInital selects the entry of c.MyPlates to read. It only changes when
                    ' plates differ, so uniform anchors read every helix's properties from a
                    ' single entry.
                    Dim vbInital As Integer = BinaryResources.GetInt(1)
                    Dim intPassZmax As Integer = BinaryResources.GetInt(1)
                    ' One extra loop pass, for the external RC, is added only when u is set and
                    ' the anchor has an external RC.
                    If u = True And c.HasExternalRC = True Then
                        intPassZmax = BinaryResources.GetInt(0)
                    End If
                    Dim qTens As Double
                    ' Position, merge flag and RC flag are reset on each pass. qTens is declared
                    ' outside the loop and is not reset per pass in this method.
                    For vb = BinaryResources.GetInt(0) To c.Nhelix + intPassZmax
                        Dim vbIndex As Integer = vb - BinaryResources.GetInt(0)
                        ii = BinaryResources.GetDouble(8)
                        Dim LExtMerge As Boolean = BinaryResources.GetInt(1) <> 0
                        Dim IsRC As Boolean = BinaryResources.GetInt(1) <> 0
                        'Set the appropriate length
                        If vb > BinaryResources.GetInt(0) Then
                            If vb <= c.Nhelix Then
                                ' With differing plates, each helix steps on by the spacing S of
                                ' its own entry, so positions accumulate pass by pass. Uniform
                                ' plates are recomputed from the ground point instead.
                                If c.UseDifferentPlates = True Then
                                    vbInital = vb - BinaryResources.GetInt(0)
                                    str = c.MyPlates(vbInital).S
                                    xrun += str * Math.Cos(bd) * Math.Cos(bg)
                                    yrun += str * Math.Sin(bd)
                                    zrun += str * Math.Cos(bd) * Math.Sin(bg)
                                Else
                                    str = c.MyPlates(BinaryResources.GetInt(1)).S
                                    ' With an S of 3 and an InitialOffset of 1, a pass whose vb
                                    ' minus the resource offset is 2 lands 7 along the axis.
                                    xrun = ptx + ((str * (vb - BinaryResources.GetInt(0))) + c.InitialOffset) * Math.Cos(bd) * Math.Cos(bg)
                                    yrun = ptz + ((str * (vb - BinaryResources.GetInt(0))) + c.InitialOffset) * Math.Sin(bd)
                                    zrun = pty + ((str * (vb - BinaryResources.GetInt(0))) + c.InitialOffset) * Math.Cos(bd) * Math.Sin(bg)
                                End If
                            Else
                                ' Passes beyond Nhelix are the external RC. Their position is
                                ' measured back from the pile head by Lexternal rather than
                                ' forward from the ground point.
                                IsRC = BinaryResources.GetInt(0) <> 0
                                xrun = e.X - e.Lexternal * Math.Cos(bd) * Math.Cos(bg)
                                yrun = e.Z - e.Lexternal * Math.Sin(bd)
                                zrun = e.Y - e.Lexternal * Math.Cos(bd) * Math.Sin(bg)
                                If c.Nhelix + intPassZmax > BinaryResources.GetInt(0) Then
                                    ' Measure the straight-line distance from this plate to the
                                    ' previous one. If it reaches a resource multiple of the
                                    ' plate's scaled diameter, LExtMerge is set, and that later
                                    ' sets DoNotConsiderInCylinder on the result plate.
                                    Dim BaseRCP As Double = Math.Sqrt((e.MyPlates(vbIndex).X - e.MyPlates(vbIndex - BinaryResources.GetInt(0)).X) ^ BinaryResources.GetDouble(11) + (e.MyPlates(vbIndex).Y - e.MyPlates(vbIndex - BinaryResources.GetInt(0)).Y) ^ BinaryResources.GetDouble(11) + (e.MyPlates(vbIndex).Z - e.MyPlates(vbIndex - BinaryResources.GetInt(0)).Z) ^ BinaryResources.GetDouble(11))
                                    If BaseRCP >= BinaryResources.GetDouble(101) * e.MyPlates(vbIndex).D * CountryLookup.Project3D.GeneralInfo.x Then LExtMerge = BinaryResources.GetInt(0) <> 0
                                End If
                            End If
                        End If
                        ' Positions go to both e and s here, and s is re-copied from e further
                        ' down, so both must stay in step.
                        e.MyPlates(vbIndex).X = xrun
                        e.MyPlates(vbIndex).Z = yrun
                        e.MyPlates(vbIndex).Y = zrun
                        s.MyPlates(vbIndex).X = xrun
                        s.MyPlates(vbIndex).Z = yrun
                        s.MyPlates(vbIndex).Y = zrun

                        If IsRC = True Then
                            ' The RC pass uses the RC area scaled by the unit factor; helices use
                            ' the effective area of their c entry.
                            AhelixEffective = c.RC.Area * CountryLookup.Project3D.GeneralInfo.x ^ BinaryResources.GetDouble(11)
                        Else
                            AhelixEffective = c.MyPlates(vbInital).AhelixEffective
                        End If
                        Adesnity = AhelixEffective
                        ' ii is the grout area loss at the plate itself. Ilittle is the loss at a
                        ' position shifted by a fraction of the helix diameter.
                        ii = e.AreaLossDueToShaftGrout(c, s.MyPlates(vbIndex), BinaryResources.GetDouble(8))
                        Dim Ilittle As Double = e.AreaLossDueToShaftGrout(c, s.MyPlates(vbIndex), -c.MyPlates(vbInital).Dh * CountryLookup.GeneralInfo().x / BinaryResources.GetDouble(17))

                        s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 62961), "Helix No." & vbIndex + BinaryResources.GetInt(0), Math.Round(AhelixEffective, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & "Initial Area")

                        ' A loss at the plate itself reduces AhelixEffective outright, and
                        ' Adesnity follows it.
                        If ii > BinaryResources.GetDouble(8) Then
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 62961), "Section Not Suitable for Local Corrosion or Grout Requirement. Area (ft^2)", Math.Round(ii, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & "Total Area Deducted")
                            AhelixEffective -= ii
                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterSubtract(TextDecoder.Decode("", 62961), "Helix No." & vbIndex + BinaryResources.GetInt(0), TextDecoder.Decode("", 62961), "Helix No." & vbIndex + BinaryResources.GetInt(0), TextDecoder.Decode("", 62961), "Section Not Suitable for Local Corrosion or Grout Requirement. Area (ft^2)", Math.Round(AhelixEffective, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & "Deduct Total Effective Area")
                        End If
                        Adesnity = AhelixEffective
                        ' A loss found only at the shifted position reduces just Adesnity, floored
                        ' at a resource value. For example, an area of 2.0 and an Ilittle of 0.5
                        ' give 1.5, while AhelixEffective stays at 2.0.
                        If Ilittle > BinaryResources.GetDouble(8) And ii = BinaryResources.GetDouble(8) Then  'The section required Local Reinforcement and will get 2 capacities
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 62961), "Section Not Suitable for Local Corrosion or Grout Requirement. Area (ft^2)", Math.Round(Ilittle, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & "Total Area Deducted")
                            Adesnity = Math.Max(AhelixEffective - Ilittle, BinaryResources.GetDouble(8))

                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterSubtract(TextDecoder.Decode("", 62961), "Helix No." & vbIndex + BinaryResources.GetInt(0), "Reachs for the second capacity", "Helix No." & vbIndex + BinaryResources.GetInt(0), TextDecoder.Decode("", 62961), "Section Not Suitable for Local Corrosion or Grout Requirement. Area (ft^2)", Math.Round(Adesnity, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & "Deduct Total Effective Area into second Helix Capacity")
                        End If
                        ' Helices take thickness, diameter and pitch from their c entry. The RC
                        ' pass uses a resource thickness, the RC height as diameter, and a
                        ' resource pitch.
                        If IsRC = False Then
                            e.MyPlates(vbIndex).T = c.MyPlates(vbInital).Th
                            e.MyPlates(vbIndex).D = c.MyPlates(vbInital).Dh
                            e.MyPlates(vbIndex).Pitch = c.MyPlates(vbInital).Pitch
                        Else
                            e.MyPlates(vbIndex).T = BinaryResources.GetDouble(241)
                            e.MyPlates(vbIndex).D = c.RC.Height
                            e.MyPlates(vbIndex).Pitch = BinaryResources.GetDouble(8)
                        End If
                        ' Ah stores the area after the ii deduction only; the Ilittle reduction is
                        ' applied later as a ratio.
                        e.MyPlates(vbIndex).Ah = AhelixEffective

                        s.MyPlates(vbIndex).X = e.MyPlates(vbIndex).X
                        s.MyPlates(vbIndex).Y = e.MyPlates(vbIndex).Y
                        s.MyPlates(vbIndex).Z = e.MyPlates(vbIndex).Z

                        s.MyPlates(vbIndex).Ah = e.MyPlates(vbIndex).Ah
                        s.MyPlates(vbIndex).DoNotConsiderInCylinder = LExtMerge
                        s.MyPlates(vbIndex).D = e.MyPlates(vbIndex).D
                        s.MyPlates(vbIndex).T = e.MyPlates(vbIndex).T
                        s.MyPlates(vbIndex).Pitch = e.MyPlates(vbIndex).Pitch

                        Dim GonIfTIP As Boolean
                        ' GonIfTIP depends only on the clay disturbance-method setting, so it has
                        ' the same value on every pass.
                        If r.DistrubanceMethodHelical_Clays >= BinaryResources.GetInt(1) Then
                            GonIfTIP = BinaryResources.GetInt(0) <> 0
                        End If

                        Dim Ttip As Boolean = GonIfTIP
                        ' The first pass replaces the tip flag handed to the capacity routine with
                        ' a resource-derived value.
                        If vb = BinaryResources.GetInt(0) Then
                            Ttip = BinaryResources.GetInt(1) <> 0
                        End If

                        ' qComp is the ultimate compression capacity for this plate. The stage-a
                        ' report receives a label built from the plate number.
                        Dim qComp As Double = CalculatePlateCapGEO_ULT(s.MyPlates(vbIndex), a, b, analysisOptions, f, i, j, k, o, e, qTens, s.MyPlates(vbIndex).MyXML(a), TextDecoder.Decode("", 62904) & vbIndex + BinaryResources.GetInt(0), r, q, Ttip, BinaryResources.GetInt(1), t)
                        Dim qTensAlt As Double = qTens
                        ' For the first plate, with the disturbance method active, a second call
                        ' with the opposite flag and -1 gives a separate tension value. When
                        ' BearingCapEquation matches a resource code, that recomputed value
                        ' replaces qTens.
                        If GonIfTIP And vb = BinaryResources.GetInt(0) Then
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleText(TextDecoder.Decode("", 58505))
                            qTensAlt = CalculatePlateCapGEO_ULT(s.MyPlates(vbIndex), a, b, analysisOptions, f, i, j, k, o, e, qTens, s.MyPlates(vbIndex).MyXML(a), TextDecoder.Decode("", 62904) & vbIndex + BinaryResources.GetInt(0), r, q, BinaryResources.GetInt(0) <> 0, -1, t)
                        ElseIf r.BearingCapEquation = BinaryResources.GetInt(22) Then
                            qTensAlt = CalculatePlateCapGEO_ULT(s.MyPlates(vbIndex), a, b, analysisOptions, f, i, j, k, o, e, qTens, s.MyPlates(vbIndex).MyXML(a), TextDecoder.Decode("", 62904) & vbIndex + BinaryResources.GetInt(0), r, q, Ttip, -1, t)
                            qTens = qTensAlt
                        End If
                        ' When Adesnity is below the plate area, both tension values are scaled by
                        ' their ratio, e.g. 1.5 over 2.0 is 0.75, so 80 becomes 60. qComp is not
                        ' scaled.
                        If AhelixEffective > BinaryResources.GetDouble(8) And Adesnity < AhelixEffective Then
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 59904), TextDecoder.Decode("", 63312), Math.Round(Adesnity / AhelixEffective, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59693))
                            qTensAlt *= Adesnity / AhelixEffective
                            qTens *= Adesnity / AhelixEffective
                        End If
                        ' The RC pass overrides its tension capacity with a resource constant.
                        If IsRC = True Then
                            qTens = BinaryResources.GetDouble(811)
                            qTensAlt = qTens
                        End If

                        ' Disturbance factors are applied only when enabled and a PileHandler
                        ' exists. Per-plate compression and tension factors scale the stored
                        ' ultimate values, qComp, and a qTens rebuilt from qTensAlt.
                        If r.ConsiderDisturbanceEffects AndAlso CodeTables.PileHandler IsNot Nothing Then
                            Dim distComp As Double = BinaryResources.GetDouble(9)
                            Dim distTens As Double = BinaryResources.GetDouble(9)
                            distComp = CDbl(CodeTables.PileHandler.Return_Installation_Distrurbance(vbIndex))
                            distTens = CDbl(CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(vbIndex))
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleText(TextDecoder.Decode("", 62264))
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 60366), TextDecoder.Decode("", 63577), Math.Round(distComp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58240))
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 60366), TextDecoder.Decode("", 60047), Math.Round(distTens, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57531))
                            Dim origComp As Double = s.MyPlates(vbIndex).CAPGEOULT(a)
                            Dim origTens As Double = s.MyPlates(vbIndex).CAPGEOULT_TENS(a)
                            s.MyPlates(vbIndex).CAPGEOULT(a) *= distComp
                            s.MyPlates(vbIndex).CAPGEOULT_TENS(a) *= distTens
                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMultiply("Design KF", "Plate " & vbIndex + BinaryResources.GetInt(0) & TextDecoder.Decode("", 59531), Math.Round(origComp, CountryLookup.Project3D.GeneralInfo.RoundingDigits), "", TextDecoder.Decode("", 60366), TextDecoder.Decode("", 63577), Math.Round(s.MyPlates(vbIndex).CAPGEOULT(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMultiply("Design KF", "Plate " & vbIndex + BinaryResources.GetInt(0) & TextDecoder.Decode("", 60319), Math.Round(origTens, CountryLookup.Project3D.GeneralInfo.RoundingDigits), "", TextDecoder.Decode("", 60366), TextDecoder.Decode("", 60047), Math.Round(s.MyPlates(vbIndex).CAPGEOULT_TENS(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                            qComp *= distComp
                            qTens = qTensAlt * distTens
                        End If

                        ' The structural capacity starts as the plate's Qs and is multiplied by
                        ' the corrosion factor only when that factor differs from a resource
                        ' value.
                        s.MyPlates(vbIndex).CAPSTR(a) = c.MyPlates(vbInital).Qs
                        s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(TextDecoder.Decode("", 61048), TextDecoder.Decode("", 58036) & vbIndex + BinaryResources.GetInt(0), Math.Round(s.MyPlates(vbIndex).CAPSTR(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 62201))
                        Dim corrFactor As Double = AdjustPlateSTR_ForCorrosionLoss(a, s, c.MyPlates(vbInital))
                        If corrFactor <> BinaryResources.GetDouble(9) Then
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62453), Math.Round(corrFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58962))
                            s.MyPlates(vbIndex).CAPSTR(a) *= corrFactor
                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMultiply(TextDecoder.Decode("", 61048), TextDecoder.Decode("", 58036) & vbIndex + BinaryResources.GetInt(0), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62453), TextDecoder.Decode("", 61048), TextDecoder.Decode("", 58036) & vbIndex + BinaryResources.GetInt(0), Math.Round(s.MyPlates(vbIndex).CAPSTR(a), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 62201))
                        End If
                        ' Compression is capped by the Qs of the c entry, e.g. a geotechnical 60
                        ' against a Qs of 45 gives 45.
                        qComp = Math.Min(qComp, c.MyPlates(vbInital).Qs)
                        s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMinComma(TextDecoder.Decode("", 60615), TextDecoder.Decode("", 59330), TextDecoder.Decode("", 61048), TextDecoder.Decode("", 58036) & vbIndex + BinaryResources.GetInt(0), "Design KF", "Qcfs" & vbIndex + BinaryResources.GetInt(0) & TextDecoder.Decode("", 59872), Math.Round(qComp, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)

                        ' The uplift cone check runs only for the plate whose vbInital equals
                        ' Nhelix minus a resource offset, and only when a cone method is selected.
                        If r.UpliftConeMethod >= BinaryResources.GetInt(1) AndAlso vbInital = c.Nhelix - BinaryResources.GetInt(0) Then
                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleText("Axial Capacity using the Uplift Equation")

                            Dim coneWedgeResistance As Double
                            coneWedgeResistance = ConeWedgeWeightResistance(s.MyPlates(vbIndex), q, k, a, i, j, r, t)

                            If r.UpliftDiameterMethod > BinaryResources.GetInt(1) Then
                                s.MyPlates(vbIndex).MyXML(a).Add_SimpleText("Soil plug diameter is set equals to " & r.UpliftDiameterLimit & " times the axial maximum bearing.")
                            End If

                            s.MyPlates(vbIndex).MyXML(a).Add_SimpleEqual("Design KF", "Qtf", Math.Round(coneWedgeResistance, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b & "kips")
                            ' The cone resistance lowers the stored ultimate tension only when it
                            ' is smaller, and qTens takes the same minimum.
                            If coneWedgeResistance < qTens Then s.MyPlates(vbIndex).CAPGEOULT_TENS(a) = coneWedgeResistance
                            qTens = Math.Min(qTens, coneWedgeResistance)

                            s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMinComma("Design KF", "Qcfs" & vbIndex + BinaryResources.GetInt(0) & "rt", "Design KF", "Qcfs" & vbIndex + BinaryResources.GetInt(0) & "rt", "Design KF", "Qtf", Math.Round(qTens, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b & "MIN (Qtf, Qcfs) kips")
                        End If

                        ' Tension is then also capped by the plate's Qs.
                        qTens = Math.Min(qTens, c.MyPlates(vbInital).Qs)
                        s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterMinComma("np", TextDecoder.Decode("", 59330), TextDecoder.Decode("", 61048), TextDecoder.Decode("", 58036) & vbIndex + BinaryResources.GetInt(0), "Design KF", "Qcfs" & vbIndex + BinaryResources.GetInt(0) & "rt", Math.Round(qTens, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)

                        If j.IsActive6 = True Then
                            dblQPT = BinaryResources.GetDouble(9) / j.Reinforcements(BinaryResources.GetInt(0)).Return_TipResist(pl.SoilType, BinaryResources.GetInt(0))
                        End If
                        ' Both per-plate values go through the same divisor, e.g. 60 over 2 stores
                        ' 30.
                        Dim pinche As Double = qComp / dblQPT
                        Dim p44 As Double = qTens / dblQPT
                        s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61412), "Plate " & vbIndex + BinaryResources.GetInt(0) & " q", TextDecoder.Decode("", 62754), TextDecoder.Decode("", 59330), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61376), "", Math.Round(pinche, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b, Math.Round(qComp, CountryLookup.Project3D.GeneralInfo.RoundingDigits), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(dblQPT, BinaryResources.GetInt(2)))
                        s.MyPlates(vbIndex).MyXML(a).Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61412), "Plate " & vbIndex + BinaryResources.GetInt(0) & " q", TextDecoder.Decode("", 63436), TextDecoder.Decode("", 59330), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61376), "", Math.Round(p44, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b, Math.Round(qTens, CountryLookup.Project3D.GeneralInfo.RoundingDigits), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(dblQPT, BinaryResources.GetInt(2)))
                        s.MyPlates(vbIndex).CAPGEO(a) = pinche
                        s.MyPlates(vbIndex).CAPGEO_TENS(a) = p44
                        ' Only the design compression value is added to n; design tension stays on
                        ' the plate.
                        n = n + pinche
                    Next
                End If
            End If

            ' The same total is returned and left in n.
            Return n

        End Function

    End Class

End Module
