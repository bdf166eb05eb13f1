Option Compare Text

Partial Module BoreholeImport

    Partial Public Class BoreholeRowExtractor
        ''' <summary>
        ''' Builds a soil layer for one borehole record from its geology code and optional
        ''' description. It seeds shared defaults on a new layer and, when GF carries a usable
        ''' Stress, derives total and effective vertical stress from GF.Stress, GF.Strain and
        ''' ZbotSegm. It then picks a parameter set with one large Select Case on the part of the
        ''' code before any bullet. Many branches refine that set through keyword tests on the
        ''' description or the lowered name, or through AdjustSoilForSecondaryCode, and several rock
        ''' branches share a scaling block at the label ApplyRockState, which another branch also
        ''' reaches by GoTo. After the switch, whole-description matches adjust strength, defaults
        ''' that depend on SoilType fill remaining gaps, and matching entries in sgm.ValueRanges are
        ''' applied last through ApplyParametersToSoil.
        ''' </summary>
        Public Shared Function CreateSoilFromCode(ByRef sgm As ProjectData2, CodeFull As String, ByRef GF As GeologyRecord, ZbotSegm As Double,
                                                  Optional _desciption_in As String = "", Optional _GeologyName As String = "") As EarthPressure.SoilLayer2

            ' code keeps the whole incoming string, including any bullet suffix. The main Select
            ' matches name, the part before the bullet, but the exact equality tests further down
            ' (the inner Select at 997, the checks at 978, 986 and 1347, and the ValueRanges
            ' lookups) compare against code. A code that carries a suffix can therefore enter a
            ' branch through name and still miss those exact tests.
            Dim code = CodeFull

            ' This layer is the working result for every branch except the estimation case at
            ' 1239, which replaces it with a clone. In that case all defaults, stresses and the
            ' known type set on this object are lost.
            Dim sl = New EarthPressure.SoilLayer2(True)
            sl.Name = $"{code}{If(String.IsNullOrEmpty(_desciption_in), "", $"{ChrW(8226)}{_desciption_in}")}"

            ' These defaults apply to every branch that does not assign the same property again.
            ' The switch only overwrites values; it never resets them, so a value left alone by a
            ' branch keeps the default set here.
            sl.Pref = BinaryResources.GetDouble(88)
            sl.EurRatio = BinaryResources.GetDouble(43)
            sl.PoissonRatio = BinaryResources.GetDouble(5)
            ' PYmodel starts at 0. Some branches set 15, 17 or 2, and the post-switch blocks for
            ' SoilType 3 and 16 overwrite it again whatever the branch chose.
            sl.PYmodel = 0
            sl.ModulusExponent = BinaryResources.GetDouble(17)
            sl.nHammer = BinaryResources.GetDouble(89)
            sl.OCR = BinaryResources.GetDouble(9)

            ' name is code cut at the first bullet, and it is the value the main Select matches.
            ' For example, "ΣΟ(•αμμώδης" becomes "ΣΟ(", so the description part after the bullet
            ' never affects which branch is picked. A code with no bullet is used unchanged.
            Dim name = code
            If name.Contains(ChrW(8226)) Then
                name = name.Substring(0, name.IndexOf(ChrW(8226)))
            End If

            ' G is the lowercased full layer name, so it holds both code and description.
            ' String.Contains and IndexOf are ordinal and ignore Option Compare Text, so
            ' lowercasing once here is what makes the many G.Contains tests independent of the
            ' input's letter case. Tests made on sl.Name, name or the raw description are not
            ' lowercased and stay case-sensitive.
            Dim G = sl.Name.ToLower

            'determine SVE
            If GF IsNot Nothing AndAlso GF.Stress.HasValue AndAlso GF.Stress.Value > BinaryResources.GetDouble(8) Then
                ' Zsurf starts as Stress plus GetDouble(60), using lifted Nullable arithmetic.
                ' When GF.Strain has a value, that value replaces Zsurf outright. Calling .Value
                ' is safe here because the If above already checked HasValue.
                Dim Zsurf As Double = (GF.Stress + BinaryResources.GetDouble(60)).Value
                Dim Zoffset As Double = GF.Stress.Value
                If GF.Strain.HasValue Then Zsurf = GF.Strain.Value
                Dim Zroof = Zsurf + GF.Stress

                ' The depth used for both stresses is Zroof scaled by GetDouble(17). It replaces
                ' the Stress value first stored in Zoffset.
                Zoffset = (BinaryResources.GetDouble(17) * Zroof).Value
                ' The total stress is linear in Zoffset, with GetDouble(318) as the factor.
                Dim ProceedingSigmaLithostatic = BinaryResources.GetDouble(318) * Zoffset
                ' The effective stress is the total minus GetDouble(85) times the larger of
                ' GetDouble(8) and (Zoffset − ZbotSegm). Trace: as long as Zoffset − ZbotSegm
                ' stays above GetDouble(8), the deduction grows with that difference. Once the
                ' difference drops below GetDouble(8), Math.Max pins the deduction at
                ' GetDouble(85)·GetDouble(8), so a segment bottom below Zoffset cannot push the
                ' deduction below that floor.
                Dim NewSigmaLithostatic = ProceedingSigmaLithostatic - BinaryResources.GetDouble(85) * Math.Max(BinaryResources.GetDouble(8), Zoffset - ZbotSegm)

                sl.SVeff = NewSigmaLithostatic
                sl.SVtot = ProceedingSigmaLithostatic
            End If

            ' The known-soil index is looked up from name before the switch, so branches that
            ' assign KnownSoilType (223, 274, 311, 859 and others) override this lookup. Branches
            ' that do not assign it keep it.
            sl.KnownSoilType = GetGeologyKnownSoil(name)

            ' forceScaling lets the two nested cases at 334 and 344 force the first scaling branch
            ' at ApplyRockState. Without it, that branch runs only when G contains its keyword.
            Dim forceScaling As Boolean = False

            ' Under Option Compare Text, Select Case compares name to each label
            ' case-insensitively and as a whole string, not as a substring. Labels are checked top
            ' to bottom, each TextDecoder.Decode label is evaluated as it is reached, and only the
            ' first matching Case runs. Any name that matches no label falls to Case Else at 1256.
            Select Case name
                ' This code gets a fixed SoilType 1 parameter set with no further refinement. Only
                ' the description matches after the switch and the default filling below can still
                ' change it.
                Case "ΣΟ+-"
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(367)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(487)
                    sl.ElasticModulus = BinaryResources.GetDouble(236)
                Case "ΣΟ("
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                    sl.ElasticModulus = BinaryResources.GetDouble(942)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)

                    ' The description is lowercased before the test, so a description containing
                    ' "αμμώδης" in any letter case switches cohesion to GetDouble(60). The rest of
                    ' this branch's parameters stay as set above.
                    If _desciption_in.ToLower.Contains("αμμώδης") Or _desciption_in.ToLower.Contains("Αμμώδης") Then
                        sl.Cohesion = BinaryResources.GetDouble(60)
                    End If

                    If name.Contains("ΠΡΩΗΝ") And name.Contains("αμμώδης") Then
                        sl.UndrainedShearStrength = BinaryResources.GetDouble(97)
                        sl.FrictionAngle = BinaryResources.GetDouble(97)
                        sl.SoilType = 0
                        sl.Cohesion = BinaryResources.GetDouble(8)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(487)
                        sl.ElasticModulus = BinaryResources.GetDouble(236)
                        sl.ModulusExponent = BinaryResources.GetDouble(92)
                    End If

                ' The kReese assigned here survives only if the final SoilType is none of 0, 2, 3
                ' or 15, because the post-switch blocks set kReese for those types.
                Case "Χ-Μ"
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(135)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                    sl.ElasticModulus = BinaryResources.GetDouble(1691)
                    sl.ModulusExponent = BinaryResources.GetDouble(111)
                    sl.kReese = BinaryResources.GetDouble(1691)

                    ' AdjustSoilForSecondaryCode receives the layer, the raw description and nine
                    ' branch-specific values. Its effect on sl is defined elsewhere; this branch
                    ' does no further work after the call.
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(135), BinaryResources.GetDouble(288), BinaryResources.GetDouble(306), BinaryResources.GetDouble(359), BinaryResources.GetDouble(87), BinaryResources.GetDouble(359), BinaryResources.GetDouble(3087), BinaryResources.GetDouble(3270), BinaryResources.GetDouble(1888))

                ' Three distinct codes share one parameter set and the same adjustment call.
                Case "Χ.Μ.", "ΕΛΛΗΝΟΓΕΝΕΣ", "ΡΙΟ(ΑΠΟΣΑΘΡΩΜΕΝΟ)"
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(135)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(318)
                    sl.ElasticModulus = BinaryResources.GetDouble(3174)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(135), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(1034), BinaryResources.GetDouble(359), BinaryResources.GetDouble(359), BinaryResources.GetDouble(316), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(942), BinaryResources.GetDouble(1888))

                    ' This test reads the layer's ToString text, not name or G, so what it matches
                    ' depends on how SoilLayer2 formats itself.
                    If sl.ToString.Contains("ψαμ") Then
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(487)
                    End If

                ' This decoded code starts from the same base set as the previous branch. It
                ' differs in the last value passed to AdjustSoilForSecondaryCode and in the
                ' follow-up tests below.
                Case TextDecoder.Decode("", 60655)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(135)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(318)
                    sl.ElasticModulus = BinaryResources.GetDouble(3174)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(135), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(1034), BinaryResources.GetDouble(359), BinaryResources.GetDouble(359), BinaryResources.GetDouble(288), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(942), BinaryResources.GetDouble(2742))

                    ' The match is made on name, the code part before the bullet, with an ordinal,
                    ' case-sensitive Contains.
                    If name.Contains("ψαμ") Then
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(487)
                    End If

                    If sl.SoilType = 2 Then
                        sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                        If _desciption_in.ToLower.Contains(TextDecoder.Decode("", 60355)) Then
                            sl.FrictionAngle = sl.FrictionAngle + BinaryResources.GetDouble(192)
                            sl.ElasticModulus = sl.ElasticModulus + BinaryResources.GetDouble(2805)
                        ElseIf _desciption_in.ToLower.Contains(TextDecoder.Decode("", 62001)) Then
                            sl.FrictionAngle = sl.FrictionAngle + BinaryResources.GetDouble(192)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(831)
                            sl.ElasticModulus = sl.ElasticModulus + BinaryResources.GetDouble(3271)
                        End If
                    End If

                Case TextDecoder.Decode("", 61883)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(135)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(318)
                    sl.ElasticModulus = BinaryResources.GetDouble(3174)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(195), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(1034), BinaryResources.GetDouble(115), BinaryResources.GetDouble(359), BinaryResources.GetDouble(316), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(942), BinaryResources.GetDouble(3272))

                    ' The lowercased description is computed once and reused by every keyword test
                    ' in this branch.
                    Dim lw = _desciption_in.ToLower
                    If lw.Contains(TextDecoder.Decode("", 59281)) Or lw.Contains(TextDecoder.Decode("", 63171)) Or lw.Contains(TextDecoder.Decode("", 63328)) Then
                        sl.FrictionAngle = BinaryResources.GetDouble(3273)
                        sl.eRF = BinaryResources.GetDouble(92)
                        sl.rF = BinaryResources.GetDouble(22)
                        sl.SoilType = 2
                        sl.Model = 3
                        sl.ElasticModulus = BinaryResources.GetDouble(1888)
                        sl.PYmodel = 0
                        ' These increments are added to the values just replaced, not to the base
                        ' set. For example, the friction angle becomes GetDouble(3273) +
                        ' GetDouble(43), and the unit weight becomes the current UnitWeightTotal +
                        ' GetDouble(11).
                        If lw.Contains(TextDecoder.Decode("", 58558)) Then
                            sl.FrictionAngle = sl.FrictionAngle + BinaryResources.GetDouble(43)
                            sl.UnitWeightTotal = sl.UnitWeightTotal + BinaryResources.GetDouble(11)
                            sl.ElasticModulus = BinaryResources.GetDouble(3274)
                        ElseIf lw.Contains(TextDecoder.Decode("", 60927)) Then
                            sl.FrictionAngle = sl.FrictionAngle + BinaryResources.GetDouble(43)
                            sl.UnitWeightTotal = sl.UnitWeightTotal + BinaryResources.GetDouble(11)
                            sl.ElasticModulus = BinaryResources.GetDouble(3275)
                        End If
                    End If

                ' This is the only early branch that starts from SoilType 0 and sets both cohesion
                ' and undrained strength. The follow-up block uses them only if the adjustment
                ' call leaves the type at 0.
                Case TextDecoder.Decode("", 61506)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(135)
                    sl.Cohesion = BinaryResources.GetDouble(60)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(87)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(3270)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(195), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(1034), BinaryResources.GetDouble(115), BinaryResources.GetDouble(359), BinaryResources.GetDouble(316), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(942), BinaryResources.GetDouble(3272))
                    If sl.SoilType = 0 Then
                        ' The floating-point equality is exact. Su is raised to GetDouble(99) only
                        ' when it still holds exactly GetDouble(91) after the adjustment; any
                        ' other value is kept.
                        If sl.UndrainedShearStrength = BinaryResources.GetDouble(91) Then
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(99)
                        End If
                        ' A name keyword then overrides Su and the modulus whatever the previous
                        ' test did, because it is checked after it.
                        If name.Contains(TextDecoder.Decode("", 63267)) Then
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(109)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                        End If
                    End If

                ' Two codes share this set, which has non-zero base cohesion and its own nine
                ' adjustment values.
                Case TextDecoder.Decode("", 62570), TextDecoder.Decode("", 57851)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(316)
                    sl.Cohesion = BinaryResources.GetDouble(96)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(3087)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(115), BinaryResources.GetDouble(367), BinaryResources.GetDouble(306), BinaryResources.GetDouble(359), BinaryResources.GetDouble(99), BinaryResources.GetDouble(324), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(1888))

                ' FrictionAngle and UndrainedShearStrength are assigned twice in this branch. The
                ' later assignments at 204 and 205 are the ones the keyword tests start from.
                Case TextDecoder.Decode("", 59687)
                    sl.SoilType = 15
                    sl.Model = 1
                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(87)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(512)
                    sl.UnitWeightDry = BinaryResources.GetDouble(487)
                    sl.ElasticModulus = BinaryResources.GetDouble(3276)
                    sl.MC = BinaryResources.GetDouble(367) 'natural water content
                    sl.PIindex = BinaryResources.GetDouble(309)
                    sl.InitialVoidRatio = BinaryResources.GetDouble(155)
                    sl.Cc = BinaryResources.GetDouble(286)
                    sl.OCR = BinaryResources.GetDouble(230)
                    sl.Cohesion = BinaryResources.GetDouble(97)
                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(88)

                    ' The two If blocks are independent. When G contains both keywords, the second
                    ' block's cohesion and friction win, while the undrained strength from the
                    ' first block stays.
                    If G.Contains(TextDecoder.Decode("", 63199)) Then
                        sl.Cohesion = BinaryResources.GetDouble(373)
                        sl.FrictionAngle = BinaryResources.GetDouble(3277)
                        sl.UndrainedShearStrength = BinaryResources.GetDouble(3278)
                    End If
                    ' This keyword also drops Model back to 0 and supplies its own modulus and
                    ' exponent.
                    If G.Contains(TextDecoder.Decode("", 57425)) Then
                        sl.Cohesion = BinaryResources.GetDouble(85)
                        sl.FrictionAngle = BinaryResources.GetDouble(3279)
                        sl.Model = 0
                        sl.ElasticModulus = BinaryResources.GetDouble(2742)
                        sl.ModulusExponent = BinaryResources.GetDouble(155)
                    End If

                    ' FRpeak copies the friction angle only after both keyword overrides, so it
                    ' always matches the final FrictionAngle chosen in this branch.
                    sl.FRpeak = sl.FrictionAngle

                Case TextDecoder.Decode("", 60605)
                    sl.KnownSoilType = 68

                    sl.SoilType = 15
                    sl.Model = 3 'Rock
                    sl.FrictionAngle = BinaryResources.GetDouble(359)
                    sl.Cohesion = BinaryResources.GetDouble(443)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(1888)
                    sl.ModulusExponent = BinaryResources.GetDouble(247)
                    sl.RatioErock_Side = BinaryResources.GetDouble(16)
                    sl.rF = BinaryResources.GetDouble(1)
                    sl.eRF = BinaryResources.GetDouble(43)
                    ' Within the With on G, the If/ElseIf chain applies at most one of three
                    ' parameter sets, the first keyword found. The uppercase test after it is
                    ' separate and can overwrite cohesion, friction and modulus from any of them.
                    With G
                        If .Contains(TextDecoder.Decode("", 61388)) Then
                            sl.Cohesion = BinaryResources.GetDouble(88)
                            sl.FrictionAngle = BinaryResources.GetDouble(359)
                            sl.ElasticModulus = BinaryResources.GetDouble(2742)
                            sl.rF = BinaryResources.GetDouble(155)
                            sl.eRF = BinaryResources.GetDouble(92)
                            sl.ModulusExponent = BinaryResources.GetDouble(2)
                        ElseIf .Contains(TextDecoder.Decode("", 59092)) Then
                            sl.Cohesion = BinaryResources.GetDouble(89)
                            sl.FrictionAngle = BinaryResources.GetDouble(359)
                            sl.ElasticModulus = BinaryResources.GetDouble(3087)
                            sl.rF = BinaryResources.GetDouble(155)
                            sl.eRF = BinaryResources.GetDouble(92)
                            sl.ModulusExponent = BinaryResources.GetDouble(199)
                        ElseIf .Contains(TextDecoder.Decode("", 57425)) Then
                            sl.Cohesion = BinaryResources.GetDouble(87)
                            sl.FrictionAngle = BinaryResources.GetDouble(359)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                            sl.rF = BinaryResources.GetDouble(155)
                            sl.eRF = BinaryResources.GetDouble(92)
                            sl.ModulusExponent = BinaryResources.GetDouble(17)
                        End If

                        ' G is lowercase, so it is uppercased again before this Contains. The
                        ' ordinal match therefore works against the uppercase form of the keyword.
                        If .ToUpper.Contains(TextDecoder.Decode("", 60801)) Then
                            sl.Cohesion = BinaryResources.GetDouble(85)
                            sl.FrictionAngle = BinaryResources.GetDouble(113)
                            sl.ElasticModulus = BinaryResources.GetDouble(942)
                            sl.Model = 0
                        End If
                    End With

                ' This fixed SoilType 1 set also pins the known-soil index.
                Case TextDecoder.Decode("", 58057)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(325)
                    sl.Cohesion = BinaryResources.GetDouble(60)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(318)
                    sl.ElasticModulus = BinaryResources.GetDouble(3280)
                    sl.KnownSoilType = 69

                ' FrictionAngle is written twice with the same resource value.
                Case TextDecoder.Decode("", 58529)
                    sl.SoilType = 16
                    sl.Model = 1

                    sl.FrictionAngle = BinaryResources.GetDouble(1048)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(1846)
                    sl.FrictionAngle = BinaryResources.GetDouble(1048)
                    sl.Cohesion = BinaryResources.GetDouble(309)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)

                ' Two codes share a base rock set with Model 3. The keyword chain below then picks
                ' at most one of three sub-types and records it in RockExactType (2, 15 or 81).
                ' The scaling block at ApplyRockState reads that value.
                Case TextDecoder.Decode("", 59656), TextDecoder.Decode("", 61437)
                    sl.SoilType = 15
                    sl.Model = 3
                    sl.FrictionAngle = BinaryResources.GetDouble(359)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(3174)
                    sl.Cohesion = BinaryResources.GetDouble(137)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                    sl.eRF = BinaryResources.GetDouble(92)
                    sl.rF = BinaryResources.GetDouble(2)

                    ' The first keyword wins over the other two because of the If/ElseIf chain. It
                    ' sets RockExactType 2 and known type 71, and makes all three bond values
                    ' equal.
                    If G.Contains(TextDecoder.Decode("", 59861)) Then
                        sl.Cohesion = BinaryResources.GetDouble(1882)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(1034)
                        sl.ElasticModulus = BinaryResources.GetDouble(2745)
                        sl.ModulusExponent = BinaryResources.GetDouble(155)
                        sl.SoilType = 16
                        sl.FrictionAngle = BinaryResources.GetDouble(288)
                        sl.RockQu = BinaryResources.GetDouble(871)
                        sl.Bond = BinaryResources.GetDouble(476)
                        sl.BondNails = BinaryResources.GetDouble(476)
                        sl.BondConcreteWalls = BinaryResources.GetDouble(476)
                        sl.RockExactType = 2
                        sl.RQD = BinaryResources.GetDouble(373)
                        sl.KnownSoilType = 71
                        ' A second keyword inside this sub-type raises RockQu, all three bond
                        ' values and cohesion together, so the bonds stay equal.
                        If G.Contains(TextDecoder.Decode("", 58284)) Then
                            sl.RockQu = BinaryResources.GetDouble(653)
                            sl.Bond = BinaryResources.GetDouble(443)
                            sl.BondNails = BinaryResources.GetDouble(443)
                            sl.BondConcreteWalls = BinaryResources.GetDouble(443)
                            sl.Cohesion = BinaryResources.GetDouble(476)
                        End If
                    ElseIf G.Contains(TextDecoder.Decode("", 57811)) Then
                        sl.Cohesion = BinaryResources.GetDouble(1882)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(1034)
                        sl.ElasticModulus = BinaryResources.GetDouble(2745)
                        sl.ModulusExponent = BinaryResources.GetDouble(155)
                        sl.FrictionAngle = BinaryResources.GetDouble(316)
                        sl.SoilType = 16
                        sl.RockQu = BinaryResources.GetDouble(871)
                        sl.Bond = BinaryResources.GetDouble(476)
                        sl.BondNails = BinaryResources.GetDouble(476)
                        sl.BondConcreteWalls = BinaryResources.GetDouble(476)
                        sl.RockExactType = 15
                        sl.RQD = BinaryResources.GetDouble(373)
                        sl.KnownSoilType = 73

                        ' This test uses sl.Name directly, not the lowercased G, so unlike most
                        ' keyword tests here it is case-sensitive.
                        If sl.Name.Contains(TextDecoder.Decode("", 62183)) Then
                            sl.SoilType = 0
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(324)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            sl.Cohesion = BinaryResources.GetDouble(97)
                            sl.FrictionAngle = BinaryResources.GetDouble(97)
                            sl.ElasticModulus = BinaryResources.GetDouble(2742)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            sl.Bond = BinaryResources.GetDouble(324)
                            ' Setting forceScaling makes the ApplyRockState block take its first
                            ' branch even if G lacks that branch's keyword. The Select on
                            ' RockExactType 15 inside that branch then runs on these SoilType 0
                            ' values.
                            forceScaling = True
                        ElseIf G.Contains("αμμώδης") AndAlso G.IndexOf("αμμώδης") < G.IndexOf(TextDecoder.Decode("", 57811)) Then
                            sl.SoilType = 0
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(324)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            sl.Cohesion = BinaryResources.GetDouble(97)
                            sl.FrictionAngle = BinaryResources.GetDouble(97)
                            sl.ElasticModulus = BinaryResources.GetDouble(2742)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            sl.Bond = BinaryResources.GetDouble(324)
                            forceScaling = True
                        End If
                    ElseIf G.Contains(TextDecoder.Decode("", 58852)) Then
                        sl.KnownSoilType = 74
                        sl.Cohesion = BinaryResources.GetDouble(86)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(113)
                        sl.FrictionAngle = BinaryResources.GetDouble(288)
                        sl.Cohesion = BinaryResources.GetDouble(1882)
                        sl.RockQu = BinaryResources.GetDouble(871)
                        sl.Bond = BinaryResources.GetDouble(898)
                        sl.BondNails = BinaryResources.GetDouble(898)
                        sl.ElasticModulus = BinaryResources.GetDouble(3281)
                        sl.BondConcreteWalls = BinaryResources.GetDouble(898)
                        sl.RockExactType = 81
                        sl.RQD = BinaryResources.GetDouble(373)
                    End If

' Control arrives here by falling through from the keyword chain above or by the GoTo at 1177. In
' both paths RockExactType and forceScaling hold whatever was set before. The If/ElseIf chain runs
' at most one branch, the first whose condition holds.
ApplyRockState:
                    ' The first branch multiplies cohesion, modulus and RockQu by GetDouble(16)
                    ' and friction by GetDouble(2), and fixes RQD. The per-type Select that
                    ' follows can then overwrite these scaled values. Bond is not scaled in this
                    ' branch, unlike the branches at 655 and 663.
                    If forceScaling OrElse G.Contains(TextDecoder.Decode("", 57614)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(16)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(2)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(16)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(16)
                        sl.RQD = BinaryResources.GetDouble(97)
                        ' Only the RockExactType values 2, 15 and 81 have follow-up rules. Any
                        ' other value keeps the scaled values unchanged.
                        Select Case sl.RockExactType
                            Case 2
                                ' For type 2, cohesion gets one more factor, GetDouble(1), before
                                ' the keyword rules. Type 15 skips this step.
                                sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(1)
                                If G.Contains(TextDecoder.Decode("", 61632)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(87)
                                    sl.FrictionAngle = BinaryResources.GetDouble(1875)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Bond = BinaryResources.GetDouble(324)
                                ElseIf G.Contains(TextDecoder.Decode("", 63310)) Or G.Contains(TextDecoder.Decode("", 63499)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = Math.Min(BinaryResources.GetDouble(91), sl.Cohesion)
                                    sl.FrictionAngle = Math.Min(BinaryResources.GetDouble(97), sl.FrictionAngle)
                                    sl.Bond = BinaryResources.GetDouble(88)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Model = 0
                                ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(3282)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Model = 0
                                    sl.Bond = BinaryResources.GetDouble(99)
                                ElseIf G.Contains(TextDecoder.Decode("", 59092)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.SoilType = 15
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                End If
                                ' This second If chain is separate from the first one, so it can
                                ' overwrite cohesion, friction and bond set a few lines above. It
                                ' applies when either of its keywords is also in G.
                                If G.Contains(TextDecoder.Decode("", 59481)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(98)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.SoilType = 15
                                    sl.Bond = BinaryResources.GetDouble(88)
                                ElseIf G.Contains(TextDecoder.Decode("", 61398)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(324)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.Bond = BinaryResources.GetDouble(99)
                                End If

                            ' Type 15 repeats the type 2 rules except three points: no extra
                            ' cohesion factor, one keyword instead of two at 427, and no bond
                            ' assignment in that arm.
                            Case 15
                                If G.Contains(TextDecoder.Decode("", 61632)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(87)
                                    sl.FrictionAngle = BinaryResources.GetDouble(1875)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Bond = BinaryResources.GetDouble(324)
                                ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = Math.Min(BinaryResources.GetDouble(91), sl.Cohesion)
                                    sl.FrictionAngle = Math.Min(BinaryResources.GetDouble(97), sl.FrictionAngle)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Model = 0
                                ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(3282)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Model = 0
                                    sl.Bond = BinaryResources.GetDouble(99)
                                ElseIf G.Contains(TextDecoder.Decode("", 59092)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.SoilType = 15
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                End If
                                If G.Contains(TextDecoder.Decode("", 59481)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(98)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.SoilType = 15
                                    sl.Bond = BinaryResources.GetDouble(88)
                                ElseIf G.Contains(TextDecoder.Decode("", 61398)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(324)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.Bond = BinaryResources.GetDouble(99)
                                End If

                            ' Type 81 uses lower caps (GetDouble(99) and GetDouble(113)) and has
                            ' no second If chain. It has two extra arms that turn the layer into
                            ' SoilType 16 with their own RockQu, bond and RQD.
                            Case 81
                                If G.Contains(TextDecoder.Decode("", 61632)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(97)
                                    sl.FrictionAngle = BinaryResources.GetDouble(97)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Bond = BinaryResources.GetDouble(324)
                                ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = Math.Min(BinaryResources.GetDouble(99), sl.Cohesion)
                                    sl.FrictionAngle = Math.Min(BinaryResources.GetDouble(113), sl.FrictionAngle)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Model = 0
                                ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(3282)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Model = 0
                                    sl.Bond = BinaryResources.GetDouble(99)
                                ElseIf G.Contains(TextDecoder.Decode("", 57482)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.Cohesion = BinaryResources.GetDouble(898)
                                    sl.Bond = BinaryResources.GetDouble(674)
                                    sl.RockQu = BinaryResources.GetDouble(871)
                                    sl.SoilType = 16
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.RQD = BinaryResources.GetDouble(89)
                                ElseIf G.Contains(TextDecoder.Decode("", 59092)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.Cohesion = BinaryResources.GetDouble(674)
                                    sl.Bond = BinaryResources.GetDouble(443)
                                    sl.RockQu = BinaryResources.GetDouble(653)
                                    sl.SoilType = 16
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                End If
                        End Select

                    ElseIf G.Contains(TextDecoder.Decode("", 59270)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(82)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(155)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(82)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(82)
                        sl.RQD = BinaryResources.GetDouble(195)

                        Select Case sl.RockExactType
                            Case 2
                                sl.KnownSoilType = 71
                                ' The nested If picks between three parameter sets depending on
                                ' which of two other keywords also appear. The Else arm covers the
                                ' case where neither appears.
                                If G.Contains(TextDecoder.Decode("", 61632)) Then
                                    If G.Contains(TextDecoder.Decode("", 59988)) Then
                                        sl.SoilType = 15
                                        sl.Cohesion = BinaryResources.GetDouble(3282)
                                        sl.FrictionAngle = BinaryResources.GetDouble(288)
                                        sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                        sl.ModulusExponent = BinaryResources.GetDouble(17)
                                        sl.Model = 0
                                        sl.Bond = BinaryResources.GetDouble(99)
                                    ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                                        sl.SoilType = 15
                                        sl.Cohesion = Math.Min(BinaryResources.GetDouble(90), sl.Cohesion)
                                        sl.FrictionAngle = BinaryResources.GetDouble(288)
                                        sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                        sl.Model = 0
                                        sl.ModulusExponent = BinaryResources.GetDouble(17)
                                        sl.Bond = BinaryResources.GetDouble(88)
                                    Else
                                        sl.SoilType = 15
                                        sl.Cohesion = BinaryResources.GetDouble(87)
                                        sl.FrictionAngle = BinaryResources.GetDouble(1875)
                                        sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                        sl.ModulusExponent = BinaryResources.GetDouble(17)
                                        sl.Bond = BinaryResources.GetDouble(324)
                                    End If
                                ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = Math.Min(BinaryResources.GetDouble(90), sl.Cohesion)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.Model = 0
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Bond = BinaryResources.GetDouble(88)
                                ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(3282)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Model = 0
                                    sl.Bond = BinaryResources.GetDouble(99)
                                End If

                                ' As in the first branch, this separate chain can overwrite the
                                ' values just chosen. Here the cohesion values are GetDouble(317)
                                ' and GetDouble(2873), with friction from GetDouble(1034).
                                If G.Contains(TextDecoder.Decode("", 59481)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(317)
                                    sl.SoilType = 15
                                    sl.Bond = BinaryResources.GetDouble(88)
                                    sl.FrictionAngle = BinaryResources.GetDouble(1034)
                                ElseIf G.Contains(TextDecoder.Decode("", 61398)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(2873)
                                    sl.FrictionAngle = BinaryResources.GetDouble(1034)
                                    sl.Bond = BinaryResources.GetDouble(99)
                                End If

                            ' Type 81 here mirrors the type 81 rules in the first branch. It
                            ' differs in the friction for the first keyword, in the bond for the
                            ' third, and in an extra arm at 593.
                            Case 81
                                If G.Contains(TextDecoder.Decode("", 61632)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = BinaryResources.GetDouble(97)
                                    sl.FrictionAngle = BinaryResources.GetDouble(137)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Bond = BinaryResources.GetDouble(324)
                                ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                                    sl.SoilType = 15
                                    sl.Cohesion = Math.Min(BinaryResources.GetDouble(99), sl.Cohesion)
                                    sl.FrictionAngle = Math.Min(BinaryResources.GetDouble(113), sl.FrictionAngle)
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                                    sl.Model = 0
                                ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                                    sl.Cohesion = BinaryResources.GetDouble(3282)
                                    sl.FrictionAngle = BinaryResources.GetDouble(288)
                                    sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.Model = 0
                                    sl.Bond = BinaryResources.GetDouble(137)
                                ElseIf G.Contains(TextDecoder.Decode("", 57482)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.Cohesion = BinaryResources.GetDouble(898)
                                    sl.Bond = BinaryResources.GetDouble(674)
                                    sl.RockQu = BinaryResources.GetDouble(871)
                                    sl.SoilType = 16
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.RQD = BinaryResources.GetDouble(89)
                                ElseIf G.Contains(TextDecoder.Decode("", 60368)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(3272)
                                    sl.Cohesion = BinaryResources.GetDouble(674)
                                    sl.Bond = BinaryResources.GetDouble(443)
                                    sl.RockQu = BinaryResources.GetDouble(898)
                                    sl.SoilType = 16
                                    sl.ModulusExponent = BinaryResources.GetDouble(2)
                                    sl.Model = 0
                                    sl.RQD = BinaryResources.GetDouble(87)
                                ElseIf G.Contains(TextDecoder.Decode("", 59092)) Then
                                    sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                    sl.Cohesion = BinaryResources.GetDouble(674)
                                    sl.Bond = BinaryResources.GetDouble(443)
                                    sl.RockQu = BinaryResources.GetDouble(653)
                                    sl.SoilType = 16
                                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                                    sl.RQD = BinaryResources.GetDouble(87)
                                End If
                        End Select

                    ElseIf G.Contains(TextDecoder.Decode("", 61632)) Then
                        sl.RQD = BinaryResources.GetDouble(8)
                        Select Case sl.RockExactType
                            Case 2
                                sl.SoilType = 15
                                sl.Cohesion = BinaryResources.GetDouble(87)
                                sl.FrictionAngle = BinaryResources.GetDouble(1875)
                                sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                sl.ModulusExponent = BinaryResources.GetDouble(17)
                                sl.Bond = BinaryResources.GetDouble(324)
                            Case 81
                                sl.SoilType = 15
                                sl.Cohesion = BinaryResources.GetDouble(97)
                                sl.FrictionAngle = BinaryResources.GetDouble(288)
                                sl.ElasticModulus = BinaryResources.GetDouble(2742)
                                sl.ModulusExponent = BinaryResources.GetDouble(17)
                                sl.Bond = BinaryResources.GetDouble(97)
                        End Select

                    ElseIf G.Contains(TextDecoder.Decode("", 63310)) Then
                        Select Case sl.RockExactType
                            Case 2
                                sl.SoilType = 15
                                sl.Cohesion = BinaryResources.GetDouble(619)
                                sl.FrictionAngle = BinaryResources.GetDouble(1034)
                                sl.ModulusExponent = BinaryResources.GetDouble(17)
                                sl.ElasticModulus = BinaryResources.GetDouble(1888)
                                sl.Bond = BinaryResources.GetDouble(3283)
                                sl.RockQu = BinaryResources.GetDouble(874)
                        End Select

                    ElseIf G.Contains(TextDecoder.Decode("", 59988)) Then
                        Select Case sl.RockExactType
                            Case 2
                                sl.SoilType = 15
                                sl.Cohesion = BinaryResources.GetDouble(2117)
                                sl.FrictionAngle = BinaryResources.GetDouble(288)
                                sl.ElasticModulus = BinaryResources.GetDouble(3274)
                                sl.ModulusExponent = BinaryResources.GetDouble(17)
                                sl.Bond = BinaryResources.GetDouble(91)
                        End Select

                    ElseIf G.Contains(TextDecoder.Decode("", 57482)) Or G.Contains(TextDecoder.Decode("", 63053)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(17)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(247)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(17)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(17)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(17)
                        sl.RQD = BinaryResources.GetDouble(87)

                    ElseIf G.Contains(TextDecoder.Decode("", 61388)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(2)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(247)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(2)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(2)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(2)
                        sl.RQD = BinaryResources.GetDouble(373)

                    ElseIf G.Contains(TextDecoder.Decode("", 57425)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(16)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(17)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(5)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(5)
                        sl.RQD = BinaryResources.GetDouble(97)

                    ElseIf G.Contains(TextDecoder.Decode("", 61525)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(247)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(9)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(247)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(247)
                        sl.RQD = BinaryResources.GetDouble(198)

                    ElseIf G.Contains(TextDecoder.Decode("", 60106)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(155)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(247)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(155)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(155)
                        sl.RQD = BinaryResources.GetDouble(324)
                    End If

                Case TextDecoder.Decode("", 57992)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(97)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(359)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                    sl.ElasticModulus = BinaryResources.GetDouble(1612)
                    sl.FrictionAngle = BinaryResources.GetDouble(367)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.PYmodel = 17
                    sl.ModulusExponent = BinaryResources.GetDouble(155)

                ' This set carries its own e50 and void ratio. The e50 default at 1313 therefore
                ' does not apply unless the value equals GetDouble(8).
                Case TextDecoder.Decode("", 61187)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(137)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(512)
                    sl.ElasticModulus = BinaryResources.GetDouble(1888)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.PYmodel = 15
                    sl.e50 = BinaryResources.GetDouble(241)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    sl.InitialVoidRatio = BinaryResources.GetDouble(161)

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(359), BinaryResources.GetDouble(90), BinaryResources.GetDouble(98), BinaryResources.GetDouble(3280), BinaryResources.GetDouble(3280), BinaryResources.GetDouble(1888))
                    ' After the adjustment call, at most one keyword set in G replaces cohesion,
                    ' Su and modulus, the first found in If/ElseIf order. Without a match, the
                    ' adjusted values stay.
                    With G
                        If .Contains(TextDecoder.Decode("", 61388)) Then
                            sl.Cohesion = BinaryResources.GetDouble(60)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(88)
                            sl.ElasticModulus = BinaryResources.GetDouble(3272)
                        ElseIf .Contains(TextDecoder.Decode("", 59092)) Then
                            sl.Cohesion = BinaryResources.GetDouble(15)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(324)
                            sl.ElasticModulus = BinaryResources.GetDouble(3280)
                        ElseIf .Contains(TextDecoder.Decode("", 57425)) Then
                            sl.Cohesion = BinaryResources.GetDouble(43)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(89)
                            sl.ElasticModulus = BinaryResources.GetDouble(942)
                        End If
                    End With

                ' OCR is assigned twice with the same resource value. The liquid and plastic
                ' limit, water content and plasticity index set here are not touched again later
                ' in this method.
                Case TextDecoder.Decode("", 57969)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(2875)
                    sl.ConstantVolumeFrictionAngle = BinaryResources.GetDouble(450)
                    sl.FRpeak = BinaryResources.GetDouble(2875)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(619)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(3284)
                    sl.ElasticModulus = BinaryResources.GetDouble(3285)
                    sl.Cohesion = BinaryResources.GetDouble(96)
                    sl.PYmodel = 15
                    sl.e50 = BinaryResources.GetDouble(241)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    sl.InitialVoidRatio = BinaryResources.GetDouble(111)
                    sl.OCR = BinaryResources.GetDouble(11)

                    sl.LLlimit = BinaryResources.GetDouble(3286)
                    sl.MC = BinaryResources.GetDouble(97)
                    sl.PLlimit = BinaryResources.GetDouble(645)
                    sl.PIindex = BinaryResources.GetDouble(195)
                    sl.OCR = BinaryResources.GetDouble(11)

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(359), BinaryResources.GetDouble(628), BinaryResources.GetDouble(98), BinaryResources.GetDouble(3280), BinaryResources.GetDouble(3087), BinaryResources.GetDouble(1888))
                    With G
                        If .Contains(TextDecoder.Decode("", 61388)) Then
                            sl.Cohesion = BinaryResources.GetDouble(85)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(91)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                        ElseIf .Contains(TextDecoder.Decode("", 59092)) Then
                            sl.Cohesion = BinaryResources.GetDouble(245)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(324)
                            sl.ElasticModulus = BinaryResources.GetDouble(3270)
                        ElseIf .Contains(TextDecoder.Decode("", 57425)) Then
                            sl.Cohesion = BinaryResources.GetDouble(60)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(88)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                        End If
                        ' This extra Su increment applies only if the layer is still SoilType 0
                        ' after adjustment and G contains any of three keywords. It adds to
                        ' whichever Su the keyword chain above left, so a chain override plus this
                        ' test gives override + GetDouble(137).
                        If sl.SoilType = 0 AndAlso (.Contains(TextDecoder.Decode("", 57408)) Or .Contains(TextDecoder.Decode("", 60843)) Or .Contains(TextDecoder.Decode("", 60106))) Then
                            sl.UndrainedShearStrength = sl.UndrainedShearStrength + BinaryResources.GetDouble(137)
                        End If
                    End With

                ' This set shares its adjustment values and keyword chain with the previous branch
                ' but has no extra Su increment.
                Case TextDecoder.Decode("", 60968)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(628)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(512)
                    sl.ElasticModulus = BinaryResources.GetDouble(3272)
                    sl.Cohesion = BinaryResources.GetDouble(96)
                    sl.PYmodel = 15
                    sl.e50 = BinaryResources.GetDouble(241)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    sl.InitialVoidRatio = BinaryResources.GetDouble(111)
                    sl.OCR = BinaryResources.GetDouble(11)

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(359), BinaryResources.GetDouble(628), BinaryResources.GetDouble(98), BinaryResources.GetDouble(3280), BinaryResources.GetDouble(3087), BinaryResources.GetDouble(1888))
                    With G
                        If .Contains(TextDecoder.Decode("", 61388)) Then
                            sl.Cohesion = BinaryResources.GetDouble(85)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(91)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                        ElseIf .Contains(TextDecoder.Decode("", 59092)) Then
                            sl.Cohesion = BinaryResources.GetDouble(245)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(324)
                            sl.ElasticModulus = BinaryResources.GetDouble(3270)
                        ElseIf .Contains(TextDecoder.Decode("", 57425)) Then
                            sl.Cohesion = BinaryResources.GetDouble(60)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(88)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                        End If
                    End With

                ' PYmodel 2 and e50 are set here. The post-switch default for e50 therefore only
                ' applies if this value equals GetDouble(8).
                Case TextDecoder.Decode("", 62609)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(1034)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(91)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(3272)
                    sl.FrictionAngle = BinaryResources.GetDouble(97)
                    sl.FRpeak = BinaryResources.GetDouble(97)
                    sl.ConstantVolumeFrictionAngle = BinaryResources.GetDouble(901)
                    sl.Cohesion = BinaryResources.GetDouble(85)
                    sl.PYmodel = 2
                    sl.e50 = BinaryResources.GetDouble(241)

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(367), BinaryResources.GetDouble(195), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(359), BinaryResources.GetDouble(91), BinaryResources.GetDouble(98), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))
                    ' The rules below apply only if AdjustSoilForSecondaryCode left SoilType at 0.
                    ' The known type 19 is set only on that path.
                    If sl.SoilType = 0 Then
                        sl.KnownSoilType = 19
                        ' This test runs on the raw description without lowercasing, so it is
                        ' case-sensitive. Math.Min lowers Su to at most GetDouble(89) and never
                        ' raises it.
                        If _desciption_in.Contains(TextDecoder.Decode("", 57409)) Then
                            sl.UndrainedShearStrength = Math.Min(sl.UndrainedShearStrength, BinaryResources.GetDouble(89))
                        End If
                        ' This keyword replaces the index properties and Su with a full fixed set.
                        ' It also turns off the clay slope option while giving its start and
                        ' factor.
                        If G.Contains(TextDecoder.Decode("", 57841)) Then
                            sl.UnitWeightTotal = BinaryResources.GetDouble(3287)
                            sl.MC = BinaryResources.GetDouble(3147)
                            sl.LLlimit = BinaryResources.GetDouble(3288)
                            sl.PLlimit = BinaryResources.GetDouble(195)
                            sl.PIindex = BinaryResources.GetDouble(613)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(663)
                            sl.UseClaySVEslope = False
                            sl.SuStart = BinaryResources.GetDouble(87)
                            sl.fClaySVEslope = BinaryResources.GetDouble(17)
                            sl.FRpeak = BinaryResources.GetDouble(97)
                            sl.Cohesion = BinaryResources.GetDouble(60)
                        End If
                    End If

                ' This is a fixed SoilType 16 set with Model 1 and no further refinement. RockQu
                ' is filled from cohesion after the switch if it still equals GetDouble(8).
                Case TextDecoder.Decode("", 62979)
                    sl.SoilType = 16
                    sl.Model = 1
                    sl.FrictionAngle = BinaryResources.GetDouble(651)
                    sl.Cohesion = BinaryResources.GetDouble(443)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(306)
                    sl.ElasticModulus = BinaryResources.GetDouble(3276)

                ' The order of the follow-ups matters. The SoilType 16 fix runs first, then the
                ' name test can turn the layer to SoilType 1, which then skips the SoilType 0
                ' block.
                Case TextDecoder.Decode("", 59261)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(316)
                    sl.Cohesion = BinaryResources.GetDouble(11)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(3272)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                    sl.KnownSoilType = 66

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(619), BinaryResources.GetDouble(99), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))

                    ' If the adjustment left SoilType 16, cohesion is capped at GetDouble(619) and
                    ' the modulus is replaced.
                    If sl.SoilType = 16 Then
                        sl.Cohesion = Math.Min(sl.Cohesion, BinaryResources.GetDouble(619))
                        sl.Model = 1
                        sl.ElasticModulus = BinaryResources.GetDouble(3276)
                    End If
                    ' sl.Name is tested case-sensitively here. A match sets SoilType 1 but keeps
                    ' the Model and values chosen so far.
                    If sl.Name.Contains(TextDecoder.Decode("", 58563)) Then
                        sl.SoilType = 1
                    End If
                    ' Each description test lowercases the description again. The first arm wins
                    ' over the second because of ElseIf, and the name test at 897 can then
                    ' override cohesion and friction in either case.
                    If sl.SoilType = 0 Then
                        If _desciption_in.ToLower.Contains(TextDecoder.Decode("", 58558)) Then
                            sl.Cohesion = BinaryResources.GetDouble(8)
                            sl.FrictionAngle = BinaryResources.GetDouble(325)
                            sl.ElasticModulus = BinaryResources.GetDouble(3174)
                            sl.ModulusExponent = BinaryResources.GetDouble(17)
                            sl.EurRatio = BinaryResources.GetDouble(15)
                            sl.OCR = BinaryResources.GetDouble(239)
                            If _desciption_in.ToLower.Contains(TextDecoder.Decode("", 59857)) Then
                                sl.Cohesion = BinaryResources.GetDouble(9)
                            End If
                        ElseIf _desciption_in.ToLower.Contains(TextDecoder.Decode("", 60272)) Then
                            sl.FrictionAngle = BinaryResources.GetDouble(325)
                            sl.ElasticModulus = BinaryResources.GetDouble(3272)
                            sl.ModulusExponent = BinaryResources.GetDouble(17)
                            sl.Cohesion = BinaryResources.GetDouble(8)
                            sl.EurRatio = BinaryResources.GetDouble(15)
                            sl.OCR = BinaryResources.GetDouble(239)
                            If _desciption_in.ToLower.Contains(TextDecoder.Decode("", 58558)) Then
                                sl.FrictionAngle = BinaryResources.GetDouble(651)
                                sl.ElasticModulus = BinaryResources.GetDouble(3289)
                            ElseIf _desciption_in.ToLower.Contains(TextDecoder.Decode("", 60927)) Then
                                sl.FrictionAngle = BinaryResources.GetDouble(115)
                                sl.ElasticModulus = BinaryResources.GetDouble(3285)
                            End If
                        End If
                        If sl.Name.Contains(TextDecoder.Decode("", 60483)) Then
                            sl.Cohesion = BinaryResources.GetDouble(195)
                            sl.FrictionAngle = BinaryResources.GetDouble(651)
                        End If
                    End If

                ' Three codes start as SoilType 16. Two name keywords can replace the bond, RockQu
                ' and stiffness, and the later one wins if both are present.
                Case TextDecoder.Decode("", 63699), TextDecoder.Decode("", 61912), TextDecoder.Decode("", 62408)
                    sl.SoilType = 16
                    sl.Model = 1
                    sl.FrictionAngle = BinaryResources.GetDouble(115)
                    sl.Cohesion = BinaryResources.GetDouble(619)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(2745)

                    If name.Contains(TextDecoder.Decode("", 57937)) Then
                        sl.Cohesion = BinaryResources.GetDouble(3290)
                        sl.Bond = BinaryResources.GetDouble(619)
                        sl.RockQu = BinaryResources.GetDouble(1037)
                        sl.ElasticModulus = BinaryResources.GetDouble(3291)
                        sl.FrictionAngle = BinaryResources.GetDouble(195)
                    End If

                    If name.Contains(TextDecoder.Decode("", 59861)) Then
                        sl.Cohesion = BinaryResources.GetDouble(88)
                        sl.Bond = BinaryResources.GetDouble(619)
                        sl.RockQu = BinaryResources.GetDouble(476)
                        sl.ElasticModulus = BinaryResources.GetDouble(1846)
                        sl.FrictionAngle = BinaryResources.GetDouble(1048)
                    End If

                    ' Unlike the ApplyRockState branches, these scale Bond too. In the first two
                    ' arms they also set friction to a fixed value instead of scaling it, and
                    ' RockQu gets a factor different from cohesion's.
                    If G.Contains(TextDecoder.Decode("", 57614)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(16)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(16)
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(16)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(82)
                    ElseIf G.Contains(TextDecoder.Decode("", 59270)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(82)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(5)
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(82)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(82)
                    ElseIf G.Contains(TextDecoder.Decode("", 61388)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(2)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(155)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(82)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(2)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(2)
                    ElseIf G.Contains(TextDecoder.Decode("", 57425)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(5)
                        sl.RockQu = sl.RockQu * BinaryResources.GetDouble(5)
                        sl.FrictionAngle = sl.FrictionAngle * BinaryResources.GetDouble(2)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(5)
                        sl.Bond = sl.Bond * BinaryResources.GetDouble(103)
                    End If

                    ' The wall and nail bonds are copied after scaling, so all three bond values
                    ' end equal in this branch.
                    sl.BondConcreteWalls = sl.Bond
                    sl.BondNails = sl.Bond

                ' Five codes share one SoilType 16 set. Two of them get exact-match overrides
                ' below, checked against the full code.
                Case TextDecoder.Decode("", 58760), TextDecoder.Decode("", 61340), TextDecoder.Decode("", 60811), TextDecoder.Decode("", 60468), TextDecoder.Decode("", 62518)
                    sl.Model = 1
                    sl.SoilType = 16
                    sl.FrictionAngle = BinaryResources.GetDouble(115)
                    sl.Cohesion = BinaryResources.GetDouble(443)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(2745)

                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(450), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(674), BinaryResources.GetDouble(99), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))

                    ' The test checks the lowercased description or the lowercased full code, so a
                    ' code carrying "αμμώδης" after its bullet also qualifies.
                    If _desciption_in.ToLower.Contains("αμμώδης") Or code.ToLower.Contains("αμμώδης") Then
                        sl.SoilType = 0
                        sl.Model = 0
                        ' Exact floating-point checks: Su and the modulus are replaced only while
                        ' they still equal their base values. Values changed by the adjustment
                        ' call are kept.
                        If sl.UndrainedShearStrength = BinaryResources.GetDouble(8) Then sl.UndrainedShearStrength = BinaryResources.GetDouble(99)
                        If sl.ElasticModulus = BinaryResources.GetDouble(2745) Then sl.ElasticModulus = BinaryResources.GetDouble(3269)

                        sl.Model = 0
                        sl.ModulusExponent = BinaryResources.GetDouble(9)
                        sl.FrictionAngle = BinaryResources.GetDouble(450)
                        sl.KnownSoilType = 262
                    End If

                    ' This equality uses Option Compare Text on the whole code. A code like
                    ' "<label>•extra" enters this branch through name but fails this test.
                    If code = TextDecoder.Decode("", 60468) Then
                        sl.SoilType = 16
                        sl.Model = 1 'hs
                        sl.Cohesion = BinaryResources.GetDouble(2117)
                        sl.FrictionAngle = BinaryResources.GetDouble(359)
                        sl.KnownSoilType = 306
                    End If

                    ' As with the test above, only a bare code qualifies. Since this test comes
                    ' after the "αμμώδης" block, its values override that block for the same
                    ' layer.
                    If code = TextDecoder.Decode("", 62518) Then
                        sl.SoilType = 0
                        sl.UndrainedShearStrength = BinaryResources.GetDouble(88)
                        sl.ElasticModulus = BinaryResources.GetDouble(3280)

                        sl.Model = 0
                        sl.ModulusExponent = BinaryResources.GetDouble(155)
                        sl.KnownSoilType = 304
                    End If

                ' Inside this branch a second Select matches the full code, not name. A code with
                ' a bullet suffix always falls to the inner Case Else.
                Case TextDecoder.Decode("", 61509)
                    Select Case code
                        Case TextDecoder.Decode("", 58744)
                            sl.SoilType = 0
                            sl.Model = 0
                            sl.Cohesion = BinaryResources.GetDouble(85)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(137)
                            sl.FrictionAngle = BinaryResources.GetDouble(1048)
                            sl.ConstantVolumeFrictionAngle = BinaryResources.GetDouble(195)
                            sl.FRpeak = BinaryResources.GetDouble(1048)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                            sl.ElasticModulus = BinaryResources.GetDouble(3285)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(657), BinaryResources.GetDouble(1604), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))
                            sl.KnownSoilType = 75

                        Case TextDecoder.Decode("", 62090)
                            sl.SoilType = 0
                            sl.KnownSoilType = 76
                            sl.Model = 0
                            sl.Cohesion = BinaryResources.GetDouble(85)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(619)
                            sl.FrictionAngle = BinaryResources.GetDouble(195)
                            sl.FRpeak = BinaryResources.GetDouble(195)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                            sl.ElasticModulus = BinaryResources.GetDouble(3285)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(3283), BinaryResources.GetDouble(723), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))

                        Case TextDecoder.Decode("", 62963)
                            sl.SoilType = 0
                            sl.KnownSoilType = 43
                            sl.Model = 0
                            sl.Cohesion = BinaryResources.GetDouble(97)
                            sl.UndrainedShearStrength = BinaryResources.GetDouble(443)
                            sl.FrictionAngle = BinaryResources.GetDouble(306)
                            sl.FRpeak = BinaryResources.GetDouble(306)
                            sl.ConstantVolumeFrictionAngle = BinaryResources.GetDouble(135)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                            sl.ElasticModulus = BinaryResources.GetDouble(3285)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(619), BinaryResources.GetDouble(99), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))
                            ' The Su, modulus and OCR override runs only while the layer is still
                            ' SoilType 0 after adjustment and the lowercased description holds the
                            ' keyword.
                            If sl.SoilType = 0 AndAlso _desciption_in.ToLower.Contains(TextDecoder.Decode("", 60843)) Then
                                sl.UndrainedShearStrength = BinaryResources.GetDouble(674)
                                sl.ElasticModulus = BinaryResources.GetDouble(3292)
                                sl.ModulusExponent = BinaryResources.GetDouble(155)
                                sl.OCR = BinaryResources.GetDouble(239)
                            End If

                        ' The default starts as SoilType 16 and can switch to SoilType 1 through a
                        ' case-sensitive description test before the adjustment call. After the
                        ' call, the SoilType checks below fix Model and OCR.
                        Case Else
                            sl.SoilType = 16
                            sl.Model = 1
                            sl.FrictionAngle = BinaryResources.GetDouble(115)
                            sl.Cohesion = BinaryResources.GetDouble(619)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                            sl.ElasticModulus = BinaryResources.GetDouble(2745)
                            If _desciption_in.Contains(TextDecoder.Decode("", 58563)) Then
                                sl.KnownSoilType = 77
                                sl.SoilType = 1
                                sl.Model = 0
                                sl.FrictionAngle = BinaryResources.GetDouble(115)
                                sl.Cohesion = BinaryResources.GetDouble(97)
                                sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                                sl.ElasticModulus = BinaryResources.GetDouble(3292)
                                sl.ModulusExponent = BinaryResources.GetDouble(17)
                            End If
                            AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(619), BinaryResources.GetDouble(99), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))
                            If sl.SoilType = 2 Then
                                sl.Model = 3
                                sl.Cohesion = BinaryResources.GetDouble(9)
                                sl.FrictionAngle = BinaryResources.GetDouble(359)
                                sl.ModulusExponent = BinaryResources.GetDouble(111)
                                sl.eRF = BinaryResources.GetDouble(92)
                                sl.ElasticModulus = BinaryResources.GetDouble(3087)
                                sl.ModulusExponent = BinaryResources.GetDouble(247)
                                sl.rF = BinaryResources.GetDouble(247)
                            End If
                            If sl.SoilType = 0 Then
                                sl.Cohesion = BinaryResources.GetDouble(9)
                                sl.Model = 0
                                sl.OCR = BinaryResources.GetDouble(239)
                            End If
                            ' A SoilType 0 layer passes both this test and the previous one. OCR
                            ' ends at the same value either way.
                            If sl.SoilType = 0 Or sl.SoilType = 1 Then
                                sl.Model = 0
                                sl.OCR = BinaryResources.GetDouble(239)
                            End If
                            If sl.SoilType = 0 AndAlso _desciption_in.ToLower.Contains(TextDecoder.Decode("", 60843)) Then
                                sl.UndrainedShearStrength = BinaryResources.GetDouble(674)
                                sl.ElasticModulus = BinaryResources.GetDouble(3292)
                                sl.ModulusExponent = BinaryResources.GetDouble(155)
                                sl.OCR = BinaryResources.GetDouble(239)
                            End If
                    End Select

                ' This label uses the same decoded code as the inner case at 1025, but it is
                ' matched against name. It is reached only when name itself matches, and its
                ' friction and peak friction differ from that inner case.
                Case TextDecoder.Decode("", 62963)
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.Cohesion = BinaryResources.GetDouble(97)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(443)
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.FRpeak = BinaryResources.GetDouble(195)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(326)
                    sl.ElasticModulus = BinaryResources.GetDouble(3285)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    sl.KnownSoilType = 43
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(316), BinaryResources.GetDouble(195), BinaryResources.GetDouble(367), BinaryResources.GetDouble(651), BinaryResources.GetDouble(619), BinaryResources.GetDouble(99), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(3272), BinaryResources.GetDouble(1888))

                ' KnownSoilType 77 is also used by the inner Case Else at 1053 for a different
                ' parameter set.
                Case TextDecoder.Decode("", 58327)
                    sl.KnownSoilType = 77
                    sl.SoilType = 2
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(651)
                    sl.Cohesion = BinaryResources.GetDouble(60)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(91)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(512)
                    sl.ElasticModulus = BinaryResources.GetDouble(3285)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)

                ' Two codes share a fixed SoilType 1 set with no refinement.
                Case TextDecoder.Decode("", 59225), TextDecoder.Decode("", 62006)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                    sl.ElasticModulus = BinaryResources.GetDouble(1691)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)

                Case TextDecoder.Decode("", 59763)
                    sl.SoilType = 1
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(367)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(377)
                    sl.FrictionAngle = BinaryResources.GetDouble(367)
                    sl.ElasticModulus = BinaryResources.GetDouble(942)
                    sl.Model = 0
                    sl.ModulusExponent = BinaryResources.GetDouble(17)

                ' Starting at SoilType 2 means kReese is later set from GetDouble(3270) unless the
                ' adjustment changes the type.
                Case TextDecoder.Decode("", 58449), TextDecoder.Decode("", 59002)
                    sl.SoilType = 2
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(115)
                    sl.Cohesion = BinaryResources.GetDouble(8)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(3087)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                    AdjustSoilForSecondaryCode(sl, _desciption_in, BinaryResources.GetDouble(135), BinaryResources.GetDouble(1048), BinaryResources.GetDouble(1034), BinaryResources.GetDouble(359), BinaryResources.GetDouble(359), BinaryResources.GetDouble(316), BinaryResources.GetDouble(3174), BinaryResources.GetDouble(942), BinaryResources.GetDouble(1888))

                ' The base set matches the rock branch at 287. The later steps differ: a long
                ' description leads into the shared scaling block, and shorter ones get a local
                ' keyword check.
                Case TextDecoder.Decode("", 61704)
                    sl.SoilType = 15
                    sl.Model = 3
                    sl.FrictionAngle = BinaryResources.GetDouble(359)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                    sl.ElasticModulus = BinaryResources.GetDouble(3174)
                    sl.Cohesion = BinaryResources.GetDouble(137)
                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                    sl.eRF = BinaryResources.GetDouble(92)
                    sl.rF = BinaryResources.GetDouble(2)

                    If G.Contains(TextDecoder.Decode("", 59861)) Then
                        sl.KnownSoilType = 261
                        ' The test is on raw length. For a description of 24 or more characters,
                        ' with G containing the keyword, the layer takes the type 2 rock set and
                        ' then jumps to ApplyRockState.
                        If _desciption_in.Length > 23 Then
                            sl.Cohesion = BinaryResources.GetDouble(653)
                            sl.UnitWeightTotal = BinaryResources.GetDouble(97)
                            sl.ElasticModulus = BinaryResources.GetDouble(3293)
                            sl.ModulusExponent = BinaryResources.GetDouble(155)
                            sl.SoilType = 16
                            sl.FrictionAngle = BinaryResources.GetDouble(288)
                            sl.RockQu = BinaryResources.GetDouble(871)
                            sl.Bond = BinaryResources.GetDouble(476)
                            sl.BondNails = BinaryResources.GetDouble(476)
                            sl.BondConcreteWalls = BinaryResources.GetDouble(476)
                            sl.RockExactType = 2
                            sl.RQD = BinaryResources.GetDouble(373)
                            If G.Contains(TextDecoder.Decode("", 58284)) Then
                                sl.RockQu = BinaryResources.GetDouble(653)
                                sl.Bond = BinaryResources.GetDouble(443)
                                sl.BondNails = BinaryResources.GetDouble(443)
                                sl.BondConcreteWalls = BinaryResources.GetDouble(443)
                                sl.Cohesion = BinaryResources.GetDouble(476)
                            End If
                            GoTo ApplyRockState
                        End If
                    End If

                    If G.Contains(TextDecoder.Decode("", 57811)) Then
                        sl.KnownSoilType = 174
                        sl.Cohesion = BinaryResources.GetDouble(1882)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(1034)
                        sl.ElasticModulus = BinaryResources.GetDouble(2745)
                        sl.ModulusExponent = BinaryResources.GetDouble(155)
                        sl.SoilType = 16
                        sl.RockQu = BinaryResources.GetDouble(871)
                        sl.Bond = BinaryResources.GetDouble(476)
                        sl.BondNails = BinaryResources.GetDouble(476)
                        sl.BondConcreteWalls = BinaryResources.GetDouble(476)
                        sl.RockExactType = 15
                    End If

                    ' At most one factor applies, the first keyword found. Friction is set to a
                    ' fixed value rather than scaled, and RockQu and Bond are not scaled here.
                    If G.Contains(TextDecoder.Decode("", 57614)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(16)
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(16)
                    ElseIf G.Contains(TextDecoder.Decode("", 59270)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(82)
                        sl.FrictionAngle = BinaryResources.GetDouble(367)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(82)
                    ElseIf G.Contains(TextDecoder.Decode("", 61388)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(2)
                        sl.FrictionAngle = BinaryResources.GetDouble(359)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(2)
                    ElseIf G.Contains(TextDecoder.Decode("", 57425)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(5)
                        sl.FrictionAngle = BinaryResources.GetDouble(359)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(5)
                    End If

                Case TextDecoder.Decode("", 62811)
                    sl.SoilType = 15
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(1048)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(1034)
                    sl.ElasticModulus = BinaryResources.GetDouble(3294)
                    sl.Cohesion = BinaryResources.GetDouble(3295)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)
                    sl.eRF = BinaryResources.GetDouble(43)
                    sl.rF = BinaryResources.GetDouble(247)

                    ' Unlike the other rock branches, these keywords are searched only in the
                    ' lowercased description, not in G, so a keyword inside the code part never
                    ' triggers them.
                    Dim lw = _desciption_in.ToLower
                    If lw.Contains(TextDecoder.Decode("", 57614)) Then
                        sl.Cohesion = BinaryResources.GetDouble(88)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(103)
                    ElseIf lw.Contains(TextDecoder.Decode("", 59270)) Then
                        sl.Cohesion = BinaryResources.GetDouble(91)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(17)
                    ElseIf lw.Contains(TextDecoder.Decode("", 61632)) Then
                        sl.Cohesion = BinaryResources.GetDouble(87)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(1)
                    ElseIf lw.Contains(TextDecoder.Decode("", 61388)) Then
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(234)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(234)
                    End If

                ' Nine codes use an estimated layer instead of fixed values. GF and GF.Stress must
                ' be set on this path: GF.Description is read without a null check, and .Value on
                ' an empty Nullable throws InvalidOperationException.
                Case TextDecoder.Decode("", 58563), TextDecoder.Decode("", 58708), TextDecoder.Decode("", 58797),
                     TextDecoder.Decode("", 58116), TextDecoder.Decode("", 62223), TextDecoder.Decode("", 62183),
                     TextDecoder.Decode("", 62564), TextDecoder.Decode("", 60529), TextDecoder.Decode("", 63006)
                    Dim est = New EarthPressure.SoilLayer2(True)
                    ' The classification reads GF.Description, not _desciption_in, so the layer's
                    ' own description argument plays no part in the estimate.
                    Dim soilClass = LoadTestHelpers.KeywordMatcher.ClassifySoil(GF.Description)
                    ' N is GF.Stress divided by GetDouble(448) and multiplied by GetDouble(1010),
                    ' using lifted Nullable arithmetic before .Value.
                    Dim N As Double = (GF.Stress / BinaryResources.GetDouble(448) * BinaryResources.GetDouble(1010)).Value
                    LoadTestHelpers.KeywordMatcher.EstimateSoilProperties(est, soilClass, est.N60, N)

                    est.Color = LoadTestHelpers.Correlations.GetColorFromDescription(GF.Description, est.SoilType)

                    ' The units of the estimated layer are converted before it is cloned into the
                    ' result, so every value the clone carries is already in the converted units.
                    Dim units = UnitConversions.DetermineUnitConvertor(0, 3)
                    EarthPressure.ModifyUnits_Soil(est, units, False)
                    ' sl now refers to the clone. Defaults, stresses and KnownSoilType set before
                    ' the switch are gone unless the clone has them.
                    sl = est.Clone(True, True)
                    sl.Description = GF.Description

                    sl.Name = $"{code}{If(String.IsNullOrEmpty(_desciption_in), "", $"{ChrW(8226)}{_desciption_in}")}"

                ' The fallback is a SoilType 0 set. Two keyword pairs in G can change Su, and the
                ' second pair wins if G contains keywords from both.
                Case Else
                    sl.SoilType = 0
                    sl.Model = 0
                    sl.FrictionAngle = BinaryResources.GetDouble(195)
                    sl.Cohesion = BinaryResources.GetDouble(9)
                    sl.UndrainedShearStrength = BinaryResources.GetDouble(88)
                    sl.UnitWeightTotal = BinaryResources.GetDouble(318)
                    sl.ElasticModulus = BinaryResources.GetDouble(3270)
                    sl.Pref = BinaryResources.GetDouble(88)
                    sl.ModulusExponent = BinaryResources.GetDouble(155)

                    If G.ToLower.Contains(TextDecoder.Decode("", 57481)) Or
                        G.ToLower.Contains(TextDecoder.Decode("", 57956)) Then
                        sl.UndrainedShearStrength = BinaryResources.GetDouble(359)
                    End If

                    If G.ToLower.Contains(TextDecoder.Decode("", 57940)) Or G.ToLower.Contains(TextDecoder.Decode("", 58064)) Then
                        sl.UndrainedShearStrength = BinaryResources.GetDouble(85)
                    End If

            End Select
            ' Under Option Compare Text these Cases need the whole description to equal the label,
            ' ignoring case, not just contain it. A description with extra words matches none of
            ' them.
            If Not String.IsNullOrEmpty(_desciption_in) Then
                Select Case _desciption_in

                    ' The friction angle and unit weight are reduced by fixed amounts while
                    ' cohesion and modulus are scaled. This applies on top of whatever the branch
                    ' produced.
                    Case "ΑΚΑΝΟΝΙΣΤΑ"
                        sl.FrictionAngle = sl.FrictionAngle - BinaryResources.GetDouble(43)
                        sl.Cohesion = sl.Cohesion * BinaryResources.GetDouble(111)
                        sl.ElasticModulus = sl.ElasticModulus * BinaryResources.GetDouble(17)
                        sl.UnitWeightTotal = sl.UnitWeightTotal - BinaryResources.GetDouble(9)

                    Case "Καλή"

                        ' Math.Min only caps: a friction angle or cohesion already below
                        ' GetDouble(195) or GetDouble(97) is kept.
                        sl.FrictionAngle = Math.Min(sl.FrictionAngle, BinaryResources.GetDouble(195))
                        sl.Cohesion = Math.Min(sl.Cohesion, BinaryResources.GetDouble(97))
                    Case "Ελεγχόμενες"
                        sl.Cohesion = BinaryResources.GetDouble(8)
                    Case "ΜΕ ΠΟΛΛΕΣ ΥΠΟΛΟΙΠΕΣ"
                        sl.FrictionAngle = BinaryResources.GetDouble(97)
                        sl.Cohesion = BinaryResources.GetDouble(8)
                        sl.UnitWeightTotal = BinaryResources.GetDouble(96)
                        sl.ElasticModulus = BinaryResources.GetDouble(1690)
                End Select
            End If

            ' Ko for the normally consolidated state is GetDouble(9) minus the sine of the final
            ' friction angle, which is converted from degrees. It must come after the switch and
            ' the description adjustments so it uses the final angle.
            sl.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(sl.FrictionAngle))
            sl.NormalisedOcr = BinaryResources.GetDouble(155)

            ' These two lines copy from the final values and replace any UnitWeightDry or
            ' ConstantVolumeFrictionAngle that a branch assigned, such as those at 196, 739 and
            ' 817.
            sl.UnitWeightDry = sl.UnitWeightTotal
            sl.ConstantVolumeFrictionAngle = sl.FrictionAngle
            ' Krm gets one fixed value for every soil type.
            sl.Krm = BinaryResources.GetDouble(817)
            If sl.SoilType = 0 Then
                ' The exact equality means the fallback applies only when FRpeak is still at
                ' GetDouble(8). Branches that set FRpeak keep their value.
                If sl.FRpeak = BinaryResources.GetDouble(8) Then
                    sl.FRpeak = Math.Round(GeometryHelpers.DEG(Math.Atan(GeometryHelpers.ToRadians(sl.ConstantVolumeFrictionAngle) / BinaryResources.GetDouble(83))), 0)
                End If

                sl.IsUndrained = False
                sl.IsDrained = True
                ' The e50 default only fills a value still at GetDouble(8) and keeps e50 values
                ' set by the branches at 714, 746, 786 and 820.
                If sl.e50 = BinaryResources.GetDouble(8) Then
                    sl.e50 = BinaryResources.GetDouble(456)
                End If
            End If
            If sl.SoilType = 0 Then
                ' kReese is overwritten for SoilType 0 whatever a branch set, and the exponent is
                ' defaulted only when it equals GetDouble(8).
                sl.kReese = BinaryResources.GetDouble(236)
                If sl.ModulusExponent = BinaryResources.GetDouble(8) Then
                    sl.ModulusExponent = BinaryResources.GetDouble(17)
                End If
            End If
            If sl.SoilType = 15 Then
                sl.kReese = BinaryResources.GetDouble(1691)
                If sl.ModulusExponent = BinaryResources.GetDouble(8) Then sl.ModulusExponent = BinaryResources.GetDouble(17)
            End If
            If sl.SoilType = 2 Then
                sl.kReese = BinaryResources.GetDouble(3270)
                If sl.ModulusExponent = BinaryResources.GetDouble(8) Then sl.ModulusExponent = BinaryResources.GetDouble(17)
            End If

            ' No branch above assigns SoilType 3 directly, so this block applies only when a value
            ' from the constructor, a helper call or the estimated clone is 3. It then also forces
            ' PYmodel 3.
            If sl.SoilType = 3 Then
                sl.kReese = BinaryResources.GetDouble(1673)

                sl.PYmodel = 3
                If sl.ModulusExponent = BinaryResources.GetDouble(8) Then sl.ModulusExponent = BinaryResources.GetDouble(2)
            End If

            If sl.SoilType = 16 Then
                ' When RockQu is still at GetDouble(8), it is derived from cohesion. For example,
                ' a cohesion c gives RockQu = GetDouble(11)·c.
                If sl.RockQu = BinaryResources.GetDouble(8) Then
                    sl.RockQu = BinaryResources.GetDouble(11) * sl.Cohesion
                End If

                ' Every SoilType 16 layer ends with PYmodel 16, replacing any model set in the
                ' switch.
                sl.PYmodel = 16
            End If

            ' For this full code, Math.Max raises any negative Model to 0 and leaves Model
            ' unchanged otherwise.
            If code = TextDecoder.Decode("", 59656) Then
                sl.Model = Math.Max(0, sl.Model)
            End If
            ' The X shear stiffness depends only on whether the final SoilType is 0, and Z is
            ' derived from X by the factor GetDouble(5).
            sl.ShearStiffnessX = If(sl.SoilType = 0, BinaryResources.GetDouble(455), BinaryResources.GetDouble(480))
            sl.ShearStiffnessZ = sl.ShearStiffnessX * BinaryResources.GetDouble(5)
            ' The colour always comes from the full code. This also replaces the colour estimated
            ' in the branch at 1247.
            sl.Color = GetGeologyColor(code)

            ' Project overrides apply only when sgm has more than one value range. A single entry
            ' or an empty list leaves the layer as built above.
            If sgm IsNot Nothing AndAlso sgm.ValueRanges IsNot Nothing AndAlso sgm.ValueRanges.Count > 1 Then
                If Not String.IsNullOrEmpty(_GeologyName) Then

                    ' _GeologyName only turns this lookup on; the match itself compares Test with
                    ' code. Only the first matching entry is used.
                    Dim withT = sgm.ValueRanges.Where(Function(_new) _new.Test = code).FirstOrDefault()

                    If withT IsNot Nothing Then
                        ApplyParametersToSoil(sl, withT, sgm.StrengthPoints, sgm)
                    End If
                End If
                If Not String.IsNullOrEmpty(code) Then
                    ' The second lookup needs code to be non-empty and takes the first entry whose
                    ' Location is Nothing. It runs after the first lookup, so its
                    ' ApplyParametersToSoil call comes last when both match.
                    Dim withG = sgm.ValueRanges.Where(Function(_new) _new.Location Is Nothing And _new.Test = code).FirstOrDefault()
                    If withG IsNot Nothing Then
                        ApplyParametersToSoil(sl, withG, sgm.StrengthPoints, sgm)
                    End If
                End If
            End If

            Return sl

        End Function

    End Class

End Module
