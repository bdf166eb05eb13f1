Option Explicit On
Partial Module SlopeStability
    Public Function PAR_GEN_WALL_I(ByRef wa As WallDesign.Wall, ByRef SoilIndex As Integer, ByRef x As Double, ByRef r As ProjectInfoHelper.ProjectInfo2, ByRef log As String, ByRef indent As String, ByRef UseEffectiveDepth As Boolean, ByRef gi As CountryLookup.ProjectModel) As Double
        ' Starting values come from the resource table. h2 is a multiplier carried into every Es
        ' product, and Inspacing feeds only the pile-offset terms.
        Dim h2 As Double = BinaryResources.GetDouble(892)
        Dim Inspacing As Double = BinaryResources.GetDouble(95)
        Dim Es As Double = BinaryResources.GetDouble(8)
        Dim Inspacing2 As Double = BinaryResources.GetDouble(8)
        Dim I_eff As Double
        Dim Emat1 As String = Nothing
        Dim Emat2 As String = Nothing
        Dim strE, strI As String
        ' I1 scales the flange width and Ixx passed to Ieff_SecantWall. It is reset before each
        ' use.
        Dim I1 As Double = BinaryResources.GetDouble(9)

        If SoilIndex = BinaryResources.GetInt(3) Then
            h2 = BinaryResources.GetDouble(480)
            Inspacing = BinaryResources.GetDouble(88)
        End If

        ' At and above the threshold index this block runs after the one above and replaces both
        ' values. h2 becomes r.Depth times r.Span raised to a resource exponent, rounded, and
        ' Inspacing becomes a resource constant divided by r.Span. A zero r.Span makes Inspacing
        ' non-finite.
        If SoilIndex >= BinaryResources.GetInt(3) Then
            h2 = Math.Round(r.Depth * r.Span ^ BinaryResources.GetDouble(15), BinaryResources.GetInt(26))
            Inspacing = BinaryResources.GetDouble(9) / r.Span
        End If

        ' Unit suffixes appended to every modulus (strE) and inertia (strI) text written to the
        ' log.
        strE = TextDecoder.Decode("", 61651) & r.Hardener
        strI = TextDecoder.Decode("", 61651) & r.Primer

        ' Each WallType branch starts by assigning log rather than appending to it, so text passed
        ' in by the caller is discarded. WallType 10 has no such assignment and keeps that text.
        ' When FootingLoadFactors.IsEnabled is True, log is never touched.
        If wa.WallType = 0 Then
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 58065)
            ' Timber class matched by resource index. Emat2 is the section inertia from wa.Width
            ' scaled by gi.GeneralInfo.Scale, and Es multiplies that same expression by the
            ' material's E and h2, so the logged inertia and Es come from one formula.
            If wa.WallTypeClassIndex = BinaryResources.GetInt(78) Then
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61188) & wa.Width & gi.GeneralInfo.Panel & TextDecoder.Decode("", 59646)
                Emat1 = Math.Round(gi.StructuralMaterials(wa.TimberMatIndex).E, BinaryResources.GetInt(2)) & strE
                Emat2 = Math.Round(BinaryResources.GetDouble(10) * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244), gi.GeneralInfo.Rounding) & strI
                Es = BinaryResources.GetDouble(10) * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244) * gi.StructuralMaterials(wa.TimberMatIndex).E * h2

                ' Ipile is a second section property, used only in the pile-offset term.
                Dim Ipile As Double = BinaryResources.GetDouble(1) * (BinaryResources.GetDouble(10) * wa.Width ^ BinaryResources.GetDouble(11)) * gi.GeneralInfo.Scale ^ BinaryResources.GetDouble(11)

                ' A rigid pile offset adds PileOffsetStiffnessFactor/c · Ipile · E · h2 ·
                ' (PileOffset·Inspacing/c2)^c2 to Es, where c and c2 are resource constants. Emat2
                ' is then rewritten as Es/(wa.Esteel·h2), so the logged inertia includes the
                ' offset contribution.
                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * Ipile * gi.StructuralMaterials(wa.TimberMatIndex).E * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 62705) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(Ipile, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & gi.StructuralMaterials(wa.TimberMatIndex).E & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Esteel * h2), BinaryResources.GetInt(19)))
                End If
            ElseIf wa.WallTypeClassIndex = BinaryResources.GetInt(172) Then
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60904) & wa.Width & gi.GeneralInfo.Panel & TextDecoder.Decode("", 62175)
                Emat1 = Math.Round(gi.StructuralMaterials(wa.TimberMatIndex).E, BinaryResources.GetInt(2)) & strE
                Emat2 = Math.Round((wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(95), gi.GeneralInfo.Rounding) & strI
                Es = (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(95) * gi.StructuralMaterials(wa.TimberMatIndex).E * h2

                Dim Ipile As Double = wa.Width ^ BinaryResources.GetDouble(11) * gi.GeneralInfo.Scale ^ BinaryResources.GetDouble(11)
                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * Ipile * gi.StructuralMaterials(wa.TimberMatIndex).E * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 62705) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(Ipile, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & gi.StructuralMaterials(wa.TimberMatIndex).E & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Esteel * h2), BinaryResources.GetInt(19)))
                End If
            ElseIf Not wa.UseReinforcement Then
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59105)
                Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
                Emat2 = Math.Round(wa.Beam.Ixx, BinaryResources.GetInt(2)) & strI
                Es = wa.Beam.Ixx * wa.Esteel * h2
                If wa.Beam.Type = BinaryResources.GetInt(2) And wa.UseDoubleChannel Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 57762) & Emat2 & TextDecoder.Decode("", 59819)
                    Emat2 = Math.Round(wa.Beam.Ixx * BinaryResources.GetDouble(11), BinaryResources.GetInt(2)) & strI
                    Es *= BinaryResources.GetDouble(11)
                End If

                If wa.Beam.Type = BinaryResources.GetInt(1) And wa.UseDoubleChannel Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61022) & Emat2 & TextDecoder.Decode("", 59819)
                    Emat2 = Math.Round(wa.Beam.Ixx * BinaryResources.GetDouble(11), BinaryResources.GetInt(2)) & strI
                    Es *= BinaryResources.GetDouble(11)
                End If

                ' In this branch the offset term uses the beam area wa.Beam.A in place of an
                ' inertia, with Esteel as the modulus.
                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * wa.Beam.A * wa.Esteel * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 59401) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(wa.Beam.A, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & wa.Esteel & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Esteel * h2), BinaryResources.GetInt(19)))
                End If
            Else
                ' Reinforced and plain-concrete cases both set Es = Econc · first diaphragm
                ' MomentOfInertiaX · h2, and both show Econc as the modulus.
                If Not wa.UsePlainConcrete Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 58553)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                Else
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60487)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                End If

                ' The offset term uses the diaphragm Area and Econc, and Emat2 becomes
                ' Es/(Econc·h2).
                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * wa.Diaphragm(BinaryResources.GetInt(1)).Area * wa.Econc * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 59520) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).Area, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & wa.Econc & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Econc * h2), BinaryResources.GetInt(19)))
                End If
            End If
        ElseIf wa.WallType = 1 Then
            ' Sheet wall: Es = Ixx · Esteel · S · h2. Because Es is divided by wa.S at the end, S
            ' cancels and the result is Ixx · Esteel · h2 / (x·r.Depth).
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 58192)
            Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.Sheet.Ixx, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 62569) & r.Panel & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 61736) & Math.Round(wa.Sheet.Ixx * wa.S, BinaryResources.GetInt(2)) & strI
            Es = wa.Sheet.Ixx * wa.Esteel * wa.S * h2

        ElseIf wa.WallType = 2 Then
            ' Secant-type wall. Without reinforcement the inertia comes from
            ' WallDesign.Ieff_SecantWall for beam types other than BinaryResources.GetInt(0), and
            ' from Ixx alone for that type. With reinforcement the diaphragm block below sets all
            ' three values.
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 59413)
            If Not wa.UseReinforcement Then
                If wa.Beam.Type <> BinaryResources.GetInt(0) Then
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 59064)
                        log &= TextDecoder.Decode("", 58561) & Math.Round(wa.ConcreteEffectI, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61873)
                    End If
                    Dim Bmin As Double = BinaryResources.GetDouble(8)
                    Dim Bz As Double = wa.Beam.D * r.Span 'convert the section depth to global position

                    ' When the beam depth Bz is below wa.Width, Bmin = sqrt(Width² − Bz²)·Scale,
                    ' computed through acos and sin. For example, Width 1.0 and Bz 0.6 give a =
                    ' 0.9273 rad and Bmin = 0.8·Scale. Otherwise Bmin falls back to a resource
                    ' constant.
                    If Bz < wa.Width Then
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 57998) & Math.Round(wa.Beam.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61651) & r.Finish & TextDecoder.Decode("", 59819)
                        Dim a As Double = Math.Acos(Bz / wa.Width)
                        'minimum beam distance
                        Bmin = Math.Sin(a) * wa.Width * r.Scale
                        If Not FootingLoadFactors.IsEnabled Then
                            log &= TextDecoder.Decode("", 63516) & Math.Round(a * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58656)
                            log &= TextDecoder.Decode("", 59783) & Math.Round(Bmin, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61651) & r.Finish & TextDecoder.Decode("", 59819)
                        End If
                    Else
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59473)
                        Bmin = BinaryResources.GetDouble(8)
                    End If

                    Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
                    I1 = BinaryResources.GetDouble(9)
                    ' For double channels, I1 takes a resource factor that scales both bf and Ixx
                    ' in the call below. The Emat2 set here only reaches the log, because I_eff
                    ' replaces it afterwards.
                    If wa.Beam.Type = BinaryResources.GetInt(2) And wa.UseDoubleChannel Then
                        Emat2 = Math.Round(wa.Beam.Ixx * BinaryResources.GetDouble(11), BinaryResources.GetInt(2)) & strI
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60216) & Emat2 & TextDecoder.Decode("", 59819)
                        I1 = BinaryResources.GetDouble(11)
                    End If

                    If wa.Beam.Type = BinaryResources.GetInt(1) And wa.UseDoubleChannel Then
                        Emat2 = Math.Round(wa.Beam.Ixx * BinaryResources.GetDouble(11), BinaryResources.GetInt(2)) & strI
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61068) & Emat2 & TextDecoder.Decode("", 59819)
                        I1 = BinaryResources.GetDouble(11)
                    End If

                    ' The effective inertia of the composite section replaces Emat2 and gives Es =
                    ' Esteel · I_eff · h2.
                    I_eff = WallDesign.Ieff_SecantWall(Bmin, wa.Beam.D, wa.Beam.tf, wa.Beam.bf * I1, wa.Beam.Ixx * I1, wa.Beam.A, wa.Beam.tw, wa.Beam.E, wa.Econc, wa.Fc, BinaryResources.GetDouble(8), SoilIndex, wa.ConcreteEffectI, wa.UseCover, wa.Width * r.Scale)

                    Emat2 = Math.Round(I_eff, BinaryResources.GetInt(2)) & strI
                    Es = wa.Esteel * I_eff * h2
                Else
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 63021)
                    Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Beam.Ixx, BinaryResources.GetInt(2)) & strI
                    Es = wa.Beam.Ixx * wa.Esteel * h2
                End If

            End If
            ' The unreinforced block above is skipped when UseReinforcement is set, so here Emat1,
            ' Emat2 and Es come only from Econc and the first diaphragm.
            If wa.UseReinforcement Then
                If Not wa.UsePlainConcrete Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 58553)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                Else
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60487)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                End If
            End If

            ' A secondary pile adds stiffness on top of the Es set above. It uses
            ' UnreinforcedConcMatIndex when that reaches the resource threshold, and ConcMatIndex
            ' otherwise.
            If wa.HasReinforcedSecondaryPile Then
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59618)
                Dim ConcIndex As Integer = wa.ConcMatIndex
                If wa.UnreinforcedConcMatIndex >= BinaryResources.GetInt(1) Then
                    ConcIndex = wa.UnreinforcedConcMatIndex
                End If
                Dim Econc1 As Double = gi.Concrete(ConcIndex).E
                'just add the stiffness of the secondary pile
                Dim Istiff As Double = BinaryResources.GetDouble(2) * Econc1 * BinaryResources.GetDouble(10) * (wa.SecondaryPile.Height ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244)) * h2
                ' Multiple empty piles scale the added term by their count: 3 piles triple Istiff,
                ' and a count of 0 removes it.
                If wa.Secant_MultipleEmptyPiles Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 62792) & wa.Secant_NemptyPiles & TextDecoder.Decode("", 59191)
                    Istiff *= wa.Secant_NemptyPiles
                End If
                Es += Istiff
            End If
        ElseIf wa.WallType = 3 Then
            ' Second secant-type layout. TribElevT starts as the smaller of wa.S and bf plus a
            ' resource multiple of D. It is recomputed for beam types other than
            ' BinaryResources.GetInt(0).
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 59413)
            Dim TribElevT As Double = wa.S
            Dim Dz As Double = wa.Beam.bf + BinaryResources.GetDouble(11) * wa.Beam.D
            TribElevT = Math.Min(TribElevT, Dz)

            If Not wa.UseReinforcement Then
                If wa.Beam.Type <> BinaryResources.GetInt(0) Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59064)
                    Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59064)
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 58561) & Math.Round(wa.ConcreteEffectI, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61873)

                    TribElevT = BinaryResources.GetDouble(8)
                    Dz = wa.Beam.D * r.Span 'convert the section depth to global position

                    ' Uses the same chord rule as the previous wall type, then caps the result at
                    ' wa.Beam.bf. A chord of 0.8·Scale with bf 0.3 therefore yields 0.3.
                    If Dz < wa.Width Then
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 57998) & Math.Round(wa.Beam.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61651) & r.Finish & TextDecoder.Decode("", 59819)
                        Dim a As Double = Math.Acos(Dz / wa.Width)
                        'minimum beam distance
                        TribElevT = Math.Sin(a) * wa.Width * r.Scale
                        If Not FootingLoadFactors.IsEnabled Then
                            log &= TextDecoder.Decode("", 63516) & Math.Round(a * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58656)
                            log &= TextDecoder.Decode("", 63739) & Math.Round(TribElevT, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57836) & Math.Round(wa.Beam.bf, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62189) & r.Finish & TextDecoder.Decode("", 59819)
                        End If
                        'check against the flange width
                        TribElevT = Math.Min(wa.Beam.bf, TribElevT)
                    Else
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59473)
                        TribElevT = BinaryResources.GetDouble(8)
                    End If
                    I1 = BinaryResources.GetDouble(9)
                    If wa.Beam.Type = BinaryResources.GetInt(2) And wa.UseDoubleChannel Then
                        Emat2 = Math.Round(wa.Beam.Ixx * BinaryResources.GetDouble(11), BinaryResources.GetInt(2)) & strI
                        If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60216) & Emat2 & TextDecoder.Decode("", 59819)
                        I1 = BinaryResources.GetDouble(11)
                    End If

                    ' Same Ieff_SecantWall call as the other secant type, with the capped
                    ' TribElevT in place of Bmin.
                    I_eff = WallDesign.Ieff_SecantWall(TribElevT, wa.Beam.D, wa.Beam.tf, wa.Beam.bf * I1, wa.Beam.Ixx * I1, wa.Beam.A, wa.Beam.tw, wa.Beam.E, wa.Econc, wa.Fc, BinaryResources.GetDouble(8), SoilIndex, wa.ConcreteEffectI, wa.UseCover, wa.Width * r.Scale)

                    Emat2 = Math.Round(I_eff, BinaryResources.GetInt(2)) & strI
                    Es = wa.Esteel * I_eff * h2

                Else
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60977) & Math.Round(wa.ConcreteEffectI, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61873)
                    Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Beam.Ixx, BinaryResources.GetInt(2)) & strI
                    Es = wa.Beam.Ixx * wa.Esteel * h2
                End If

                ' Unlike the previous secant type, the beam-area offset term is applied after both
                ' beam-type paths of the unreinforced case.
                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * wa.Beam.A * wa.Esteel * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 59401) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(wa.Beam.A, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & wa.Esteel & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Esteel * h2), BinaryResources.GetInt(19)))
                End If
            End If
            ' With reinforcement, the diaphragm values replace the steel ones, and the offset term
            ' uses the diaphragm Area and Econc.
            If wa.UseReinforcement Then
                If Not wa.UsePlainConcrete Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 58553)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                Else
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 60487)
                    Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
                    Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
                    Es = wa.Econc * wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * h2
                End If

                If wa.UsePileOffset And wa.PileOffsetRigidBehavior Then
                    Inspacing2 = wa.PileOffsetStiffnessFactor / BinaryResources.GetDouble(88) * wa.Diaphragm(BinaryResources.GetInt(1)).Area * wa.Econc * h2 * (wa.PileOffset * Inspacing / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    If Not FootingLoadFactors.IsEnabled Then
                        log &= TextDecoder.Decode("", 59520) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                        log &= TextDecoder.Decode("", 58465) & wa.PileOffsetStiffnessFactor & TextDecoder.Decode("", 57790) & Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).Area, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Texture & TextDecoder.Decode("", 60122) & Math.Round(wa.PileOffset, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 58464) & Inspacing & TextDecoder.Decode("", 57581) & wa.Econc & TextDecoder.Decode("", 58464) & h2 & TextDecoder.Decode("", 61354) & Math.Round(Inspacing2, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59819)
                    End If
                    Es += Inspacing2
                    Emat2 = CStr(Math.Round(Es / (wa.Econc * h2), BinaryResources.GetInt(19)))
                End If
            End If
        ElseIf wa.WallType = 4 Then
            ' Diaphragm-only wall: Es = MomentOfInertiaX · Econc · h2.
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 62614)
            Emat1 = Math.Round(wa.Econc, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX, BinaryResources.GetInt(2)) & strI
            Es = wa.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX * wa.Econc * h2
        ElseIf wa.WallType = 5 Then
            If Not FootingLoadFactors.IsEnabled Then
                log = TextDecoder.Decode("", 60106)
                log &= TextDecoder.Decode("", 58561) & Math.Round(wa.ConcreteEffectI, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61873)
            End If
            Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.Beam.Ixx, BinaryResources.GetInt(2)) & strI
            If wa.UseDoubleChannel Then Emat2 = CStr(CDbl(Emat2) * BinaryResources.GetDouble(11))
            ' Overwrites Height, FlangeWidth and Area of the first diaphragm in the caller's wa,
            ' deriving them from Width and S. Any later reader of wa sees this geometry.
            wa.Diaphragm(BinaryResources.GetInt(1)).Height = wa.Width * r.Scale
            wa.Diaphragm(BinaryResources.GetInt(1)).FlangeWidth = wa.S * r.Scale
            wa.Diaphragm(BinaryResources.GetInt(1)).Area = wa.Diaphragm(BinaryResources.GetInt(1)).Height * wa.Diaphragm(BinaryResources.GetInt(1)).FlangeWidth
            ' Es is steel Ixx·Esteel plus a concrete term, all times h2. The concrete term is
            ' ConcreteEffectI over a resource constant, times FlangeWidth·Height^k over another
            ' constant, times Econc.
            Es = h2 * (wa.Beam.Ixx * wa.Esteel + wa.ConcreteEffectI / BinaryResources.GetDouble(88) * (wa.Diaphragm(BinaryResources.GetInt(1)).FlangeWidth * wa.Diaphragm(BinaryResources.GetInt(1)).Height ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95)) * wa.Econc)
        ElseIf wa.WallType = 8 Then
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 62502)
            Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
            ' Without effective depth, the combined sheet's Ixx times S is used. With it, the beam
            ' Ixx times BF is used, where BF takes a resource factor only for double channels of
            ' type BinaryResources.GetInt(1). In the beam case Es has no S factor, so the final
            ' division by wa.S leaves it per unit of S.
            If Not UseEffectiveDepth Then
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 62552)
                Emat2 = Math.Round(wa.CombinedSheet.Ixx, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 62569) & r.Panel & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 61736) & Math.Round(wa.CombinedSheet.Ixx * wa.S, BinaryResources.GetInt(2)) & strI
                Es = wa.CombinedSheet.Ixx * wa.Esteel * wa.S * h2
                ' The matched class adds a concrete term scaled by Econc/Esteel and by
                ' ConcreteEffectI over a resource constant.
                If wa.WallTypeClassIndex = BinaryResources.GetInt(173) Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61199) & wa.ConcreteEffectI & TextDecoder.Decode("", 57780)
                    Es += wa.Diaphragm(BinaryResources.GetInt(1)).Height ^ BinaryResources.GetDouble(15) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(244) * wa.Econc / wa.Esteel * wa.ConcreteEffectI / BinaryResources.GetDouble(88) * h2
                End If
            Else
                If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 59484)
                Dim BF As Double = BinaryResources.GetDouble(9)
                If wa.Beam.Type = BinaryResources.GetInt(1) And wa.UseDoubleChannel Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61264)
                    BF = BinaryResources.GetDouble(11)
                End If
                Emat2 = BF & TextDecoder.Decode("", 61406) & Math.Round(wa.Beam.Ixx, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 61736) & Math.Round(wa.Beam.Ixx * BF, BinaryResources.GetInt(2)) & strI
                Es = wa.Beam.Ixx * BF * wa.Esteel * h2
                If wa.WallTypeClassIndex = BinaryResources.GetInt(173) Then
                    If Not FootingLoadFactors.IsEnabled Then log &= TextDecoder.Decode("", 61199) & wa.ConcreteEffectI & TextDecoder.Decode("", 57780)
                    Es += wa.Diaphragm(BinaryResources.GetInt(1)).Height ^ BinaryResources.GetDouble(15) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(244) * wa.Econc / wa.Esteel * wa.ConcreteEffectI / BinaryResources.GetDouble(88) * h2
                End If
            End If
        ElseIf wa.WallType = 9 Then
            ' Box sheet wall: Primary.Ixx · Esteel · S · h2. S again cancels in the final
            ' division.
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 63464)
            Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.MyBoxSheet.Primary.Ixx, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 62569) & r.Panel & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 61736) & Math.Round(wa.MyBoxSheet.Primary.Ixx * wa.S, BinaryResources.GetInt(2)) & strI
            Es = wa.MyBoxSheet.Primary.Ixx * wa.Esteel * wa.S * h2
        ElseIf wa.WallType = 10 Then
            ' The matched class takes E from gi.Steel by SteelMatIndex, and any other class takes
            ' it from gi.StructuralMaterials by TimberMatIndex. The section inertia formula is the
            ' same in both cases.
            If wa.WallTypeClassIndex = BinaryResources.GetInt(174) Then
                Emat1 = Math.Round(gi.Steel(wa.SteelMatIndex).E, BinaryResources.GetInt(2)) & strE
                Emat2 = Math.Round(wa.S * gi.GeneralInfo.Scale * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95), gi.GeneralInfo.Rounding) & strI
                Es = wa.S * gi.GeneralInfo.Scale * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) * gi.Steel(wa.SteelMatIndex).E * h2
            Else
                Emat1 = Math.Round(gi.StructuralMaterials(wa.TimberMatIndex).E, BinaryResources.GetInt(2)) & strE
                Emat2 = Math.Round(wa.S * gi.GeneralInfo.Scale * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95), gi.GeneralInfo.Rounding) & strI
                Es = wa.S * gi.GeneralInfo.Scale * (wa.Width * gi.GeneralInfo.Scale) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) * gi.StructuralMaterials(wa.TimberMatIndex).E * h2
            End If

        ElseIf wa.WallType = 11 Then
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 58814)
            Emat1 = Math.Round(wa.Esteel, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.Sheet.Ixx, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 62569) & r.Panel & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 61736) & Math.Round(wa.Sheet.Ixx * wa.S, BinaryResources.GetInt(2)) & strI
            Es = wa.Sheet.Ixx * wa.SheetPile.ElasticModulus * wa.S * h2

        ElseIf wa.WallType = 12 Then
            If Not FootingLoadFactors.IsEnabled Then log = TextDecoder.Decode("", 58192)
            Emat1 = Math.Round(wa.CorrugatedSheet.ElasticModulus, BinaryResources.GetInt(2)) & strE
            Emat2 = Math.Round(wa.CorrugatedSheet.MomentOfInertiaXX, BinaryResources.GetInt(16)) & TextDecoder.Decode("", 61651) & r.Primer & TextDecoder.Decode("", 62569) & r.Panel & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 61651) & r.Panel & TextDecoder.Decode("", 61736) & Math.Round(wa.CorrugatedSheet.MomentOfInertiaXX * wa.S, BinaryResources.GetInt(2)) & strI
            Es = wa.CorrugatedSheet.MomentOfInertiaXX * wa.CorrugatedSheet.ElasticModulus * wa.S * h2
        End If

        ' Normalises Es by x·r.Depth and then by wa.S. For example, Es 1000 with x 2, Depth 5 and
        ' S 0.5 gives 1000/10 = 100, then 200. A zero x, r.Depth or wa.S gives a non-finite Double
        ' rather than an exception.
        Es /= x * r.Depth
        Es /= wa.S

        ' The indent is placed before the branch text and before each formula line appended here.
        If Not FootingLoadFactors.IsEnabled Then
            log = indent & log
            log &= indent & TextDecoder.Decode("", 61379) & Emat1 & TextDecoder.Decode("", 59597) & Emat2 & TextDecoder.Decode("", 59819)
            log &= indent & TextDecoder.Decode("", 60557)
            log &= indent & TextDecoder.Decode("", 62376) & Emat1 & TextDecoder.Decode("", 61406) & Emat2 & TextDecoder.Decode("", 61406) & h2 & TextDecoder.Decode("", 61084) & Math.Round(x, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61406) & r.Depth & TextDecoder.Decode("", 61406) & wa.S & TextDecoder.Decode("", 60692) & Math.Round(Es, BinaryResources.GetInt(16))
            log &= indent & TextDecoder.Decode("", 62615) & r.Panel & TextDecoder.Decode("", 59345) & r.Panel & TextDecoder.Decode("", 61061)
        End If

        ' Returns the normalised Es. The working text goes back to the caller through the ByRef
        ' log.
        Return Es
    End Function
End Module
