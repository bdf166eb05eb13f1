Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Sizes the stiffener only when VU3 is above a stored threshold; otherwise it returns with
        ''' MainPlate untouched and IsLocked left at the value set at the start. The steps run in
        ''' order: required area from VU3, then thickness from that area, then a slenderness cap,
        ''' then rounding up to a stock step, then a weld size from VU3 and the width. The results
        ''' go into noded.MainPlate and input.StiffStageSummary, and one summary line is added to
        ''' input.TextWarnings.
        ''' </summary>
        Public Sub AutoDesignDiagStiffenerASD(ByRef noded As SteelConnection.ConnectionInput, ByVal VU3 As Double, ByRef input As SteelConnection.ConnectionResults)

            Dim phix As Double
            Dim FyEndPl As Double = noded.Beam.Fy

            ' IsLocked is set before the threshold test. Inside the branch it is changed again
            ' only after the width has been computed.
            noded.IsLocked = CBool(BinaryResources.GetInt(1))

            Dim webDepth As Double
            Dim webWidth As Double
            Dim webThick As Double
            Dim weldreq As Double

            If (VU3 > BinaryResources.GetDouble(8)) Then


                Try
                    ' The width combines EffectiveDb with the beam depth less a multiple of the
                    ' flange thickness, each raised to a stored power, and the sum raised to
                    ' another stored power. If this throws, the exception is swallowed and
                    ' webWidth stays 0. The weld requirement at 47 then divides by zero, and for a
                    ' positive VU3 that Double division yields infinity rather than an error.
                    webWidth = (((EffectiveDb(noded, input)) ^ BinaryResources.GetDouble(11)) + ((noded.Beam.D - BinaryResources.GetDouble(11) * noded.Beam.tf) ^ BinaryResources.GetDouble(11))) ^ BinaryResources.GetDouble(17)
                Catch

                End Try


                noded.IsLocked = CBool(BinaryResources.GetInt(0))

                ' AstMin is stored on the results object, not in a local, so the report below and
                ' any later stage read the same required area. It is VU3 over a stored factor
                ' times the beam's Fy.
                input.StiffStageSummary.AstMin = VU3 / (BinaryResources.GetDouble(111) * FyEndPl)

                webDepth = noded.Stiffener().Height
                ' The thickness spreads the required area over the stiffener height taken from
                ' noded.Stiffener(), scaled by a stored factor.
                webThick = input.StiffStageSummary.AstMin / (BinaryResources.GetDouble(11) * webDepth)

                ' This is the slenderness cap. If depth over thickness exceeds lambdaD, the
                ' thickness is raised so the ratio equals lambdaD exactly. Example: depth 10 and
                ' thickness 0.2 give a ratio of 50; if lambdaD were 40, the thickness becomes
                ' 10/40 = 0.25.
                Dim DdivtMax As Double = webDepth / webThick
                ' lambdaD falls as the yield stress rises, because FyEndPl is raised to a stored
                ' power in the denominator.
                Dim lambdaD As Double = BinaryResources.GetDouble(201) / (FyEndPl ^ BinaryResources.GetDouble(17))
                If DdivtMax > lambdaD Then
                    webThick = webDepth / lambdaD
                End If
                ' Rounds the thickness up to the first step i / constant that is not below it.
                ' Reassigning i is how the loop is left at the first match. If no step reaches
                ' webThick, the unrounded value is kept.
                For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(27) Step 1
                    Dim TempThick As Double = (i / BinaryResources.GetDouble(93))
                    If TempThick >= webThick Then
                        webThick = TempThick
                        i = BinaryResources.GetInt(28)
                    End If
                Next

                ' The required weld size grows with VU3 and shrinks with the electrode strength
                ' Fexx and the stiffener width.
                weldreq = (VU3 / (input.WeldStrength.Fexx * webWidth * BinaryResources.GetDouble(15)))

                ' Uses the same round-up pattern as the thickness, but with its own step divisor
                ' and index range. A requirement above the largest step stays unrounded.
                For i = BinaryResources.GetInt(2) To BinaryResources.GetInt(23) Step 1
                    Dim Tempweld As Double = (i / BinaryResources.GetDouble(487))
                    If Tempweld >= weldreq Then
                        weldreq = Tempweld
                        i = BinaryResources.GetInt(24)
                    End If
                Next

                ' These assignments overwrite any width, thickness or weld already on MainPlate.
                ' Callers that read MainPlate after this call get the designed values.
                noded.MainPlate.Width = webWidth
                noded.MainPlate.T = webThick
                noded.MainPlate.Weld = weldreq

                ' phix is derived from depth times thickness times a stored factor. It is only
                ' used in the report text below.
                phix = webDepth * webThick * BinaryResources.GetDouble(11)

                ' All values are rounded for display only; the stored MainPlate values keep full
                ' precision. The three string pieces are joined and added as a single TextWarnings
                ' entry.
                Dim text As String = TextDecoder.Decode("", 62705) & Math.Round(input.StiffStageSummary.AstMin, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58280)
                text = text & TextDecoder.Decode("", 60193) & Math.Round(webWidth, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62532) & Math.Round(webDepth, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57958) & Math.Round(webThick, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58221) & Math.Round(weldreq, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57671)
                text = text & TextDecoder.Decode("", 62069) & Math.Round(phix, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59989)
                input.TextWarnings.Add(text)

            End If

        End Sub

        ''' <summary>
        ''' Routes the ASD end-plate work to one of six design or check routines, chosen by
        ''' SectionIndex, PlateLayout and PlateMaterial.b. The four projected section dimensions are
        ''' computed up front but only passed to the bolted routines. If IsRigid is false, nothing
        ''' is done and no warning is added.
        ''' </summary>
        Public Sub ASDEndPlateDesign(ByRef noded As SteelConnection.ConnectionInput, ByRef input As SteelConnection.ConnectionResults, ByRef componentforces As BeamLoadFunctions.BeamLoad)

            Dim MuStar As Double
            Dim VuStar As Double

            ' Each section dimension is divided by the cosine of an angle built from PlateGap or
            ' PlateOffset times a stored ratio. The angle is nonzero only when the matching
            ' stiffener flag is set; with the flag at zero or False the cosine is 1 and the
            ' dimension passes through unchanged. The sign from the negation does not change the
            ' cosine.
            Dim hcfl As Double = noded.SecondaryBeam.D / Math.Cos((-noded.HasWebStiffener) * noded.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim tcfl As Double = noded.SecondaryBeam.tf / Math.Cos((-noded.HasWebStiffener) * noded.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim hcfs As Double = noded.SecondaryBeam.bf / Math.Cos(-noded.HasFlangeStiffener * noded.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim tcfs As Double = noded.SecondaryBeam.tw / Math.Cos(-noded.HasFlangeStiffener * noded.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))


            ' The whole design runs only for rigid connections.
            If noded.IsRigid = CBool(1) Then


                'check strength and serviceability of end plate
                input.TextWarnings.Add(TextDecoder.Decode("", 59696))

                ' Only two SectionIndex values are handled here. The bolted layouts further down
                ' accept only the first of them.
                If (noded.SectionIndex = BinaryResources.GetInt(0) Or noded.SectionIndex = BinaryResources.GetInt(3)) Then 'bolts strong or weak axis direction


                    'end plate definitions
                    If (noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        ' The main and secondary moments swap with the axis. For the first index
                        ' MomentX is MuStar and MomentY is VuStar; for the other index it is the
                        ' reverse.
                        MuStar = componentforces.MomentX
                        VuStar = componentforces.MomentY
                    ElseIf (noded.SectionIndex = BinaryResources.GetInt(3)) Then
                        MuStar = componentforces.MomentY
                        VuStar = componentforces.MomentX
                    End If

                    ' PlateLayout picks welded, four-bolt or eight-bolt handling. PlateMaterial.b
                    ' picks auto-design or a check of the entered sizes. VB is case-insensitive,
                    ' so PlateMaterial.b is the same member as the PlateMaterial.B passed as an
                    ' argument. Values matched by no Case fall through without any action.
                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(0)) Then 'check/design for end plate geometry
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Auto Design for End Plate Geometry
                                ' Auto-design receives the plate's current W and B. Inside,
                                ' EndPlateSizeLimits may enlarge them on noded before any trial is
                                ' made.
                                AutoDesignWeldedEndPlateASD(noded, MuStar, VuStar, componentforces.ShearY, componentforces.ShearX, componentforces.AxialForce, noded.PlateMaterial.W, noded.PlateMaterial.B, input)
                            Case BinaryResources.GetInt(3) 'Check for inputted nominal end plate dimensions
                                ' The check path uses the T and Weld already stored on the plate
                                ' instead of searching for them.
                                CheckEndPlateWeldASD(noded, MuStar, VuStar, componentforces.ShearY, componentforces.ShearX, componentforces.AxialForce, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Weld, input)
                        End Select
                    End If

                    ' The bolted routines also receive the projected dimensions computed above and
                    ' the connection's ThroatThickness.
                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(3) And noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Design for bolt diameter and number
                                AutoDesign4TensionBasePlateBoltsASD(noded, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, input)
                            Case BinaryResources.GetInt(3) 'Check nominated bolt diameter and number
                                Check4TensionBasePlateBoltsASD(noded, noded.PlateMaterial.BoltDiameter, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, input)
                        End Select
                    End If

                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(2) And noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Design for bolt diameter and number
                                AutoDesign8TensionBasePlateBoltsASD(noded, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, input)
                            Case BinaryResources.GetInt(3) 'Check nominated bolt diameter and number
                                Check8TensionBasePlateBoltsASD(noded, noded.PlateMaterial.BoltDiameter, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, input)
                        End Select
                    End If


                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the same dispatch as the ASD routine, with three differences. It adds a
        ''' different opening warning, passes SidewayIs into the welded auto-design, and gives every
        ''' bolted routine the secondary beam's Fy as an extra argument.
        ''' </summary>
        Public Sub LRFDEndPlateDesign(ByRef noded As SteelConnection.ConnectionInput, ByRef input As SteelConnection.ConnectionResults, ByRef componentforces As BeamLoadFunctions.BeamLoad, ByRef SidewayIs As Boolean)

            Dim MuStar As Double
            Dim VuStar As Double

            Dim hcfl As Double = noded.SecondaryBeam.D / Math.Cos((-noded.HasWebStiffener) * noded.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim tcfl As Double = noded.SecondaryBeam.tf / Math.Cos((-noded.HasWebStiffener) * noded.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim hcfs As Double = noded.SecondaryBeam.bf / Math.Cos(-noded.HasFlangeStiffener * noded.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim tcfs As Double = noded.SecondaryBeam.tw / Math.Cos(-noded.HasFlangeStiffener * noded.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))


            If noded.IsRigid = CBool(1) Then

                'check strength and serviceability of end plate
                input.TextWarnings.Add(TextDecoder.Decode("", 63081))

                If (noded.SectionIndex = BinaryResources.GetInt(0) Or noded.SectionIndex = BinaryResources.GetInt(3)) Then 'bolts strong or weak axis direction


                    'end plate definitions
                    If (noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        MuStar = componentforces.MomentX
                        VuStar = componentforces.MomentY
                    ElseIf (noded.SectionIndex = BinaryResources.GetInt(3)) Then
                        MuStar = componentforces.MomentY
                        VuStar = componentforces.MomentX
                    End If

                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(0)) Then 'check/design for end plate geometry
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Auto Design for End Plate Geometry
                                ' SidewayIs is passed ByRef, so a flag the auto-design sets
                                ' reaches this method's caller.
                                AutoDesignWeldedEndPlateLRFD(noded, MuStar, VuStar, componentforces.ShearY, componentforces.ShearX, componentforces.AxialForce, noded.PlateMaterial.W, noded.PlateMaterial.B, input, SidewayIs)
                            Case BinaryResources.GetInt(3) 'Check for inputted nominal end plate dimensions
                                ' The welded check is given a stored Boolean here rather than
                                ' SidewayIs, so its result flag does not come back to the caller.
                                CheckEndPlateWeldLRFD(noded, MuStar, VuStar, componentforces.ShearY, componentforces.ShearX, componentforces.AxialForce, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Weld, input, CBool(BinaryResources.GetInt(1)))
                        End Select
                    End If


                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(3) And noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Design for bolt diameter and number
                                AutoDesign4TensionBasePlateBoltslRFD(noded, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, noded.SecondaryBeam.Fy, input)
                            Case BinaryResources.GetInt(3) 'Check nominated bolt diameter and number
                                Check4TensionBasePlateBoltsLRFD(noded, noded.PlateMaterial.BoltDiameter, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, noded.SecondaryBeam.Fy, input)
                        End Select
                    End If

                    If (noded.PlateMaterial.PlateLayout = BinaryResources.GetInt(2) And noded.SectionIndex = BinaryResources.GetInt(0)) Then
                        Select Case noded.PlateMaterial.b
                            Case BinaryResources.GetInt(0) 'Design for bolt diameter and number
                                AutoDesign8TensionBasePlateBoltsLRFD(noded, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, noded.SecondaryBeam.Fy, input)
                            Case BinaryResources.GetInt(3) 'Check nominated bolt diameter and number
                                Check8TensionBasePlateBoltsLRFD(noded, noded.PlateMaterial.BoltDiameter, noded.PlateMaterial.BoltGrade, noded.PlateMaterial.BoltDistance, noded.PlateMaterial.BoltGauge, noded.PlateMaterial.W, noded.PlateMaterial.B, noded.PlateMaterial.T, noded.PlateMaterial.Fy, noded.Beam.bf, hcfl, tcfl, hcfs, tcfs, noded.ThroatThickness, MuStar, VuStar, componentforces.ShearX, componentforces.ShearY, componentforces.AxialForce, noded.SecondaryBeam.Fy, input)
                        End Select
                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Runs a two-stage search. First it tries weld sizes from small to large until
        ''' CheckEndPlateWeldASD sets WeldsOK. Only then does it raise the plate thickness step by
        ''' step until PlateMaterial.OK is set. It depends on EndPlateSizeLimits running first so
        ''' every trial uses the enlarged W and B. It ends by adding one summary line of weld,
        ''' thickness and plate size.
        ''' </summary>
        Public Sub AutoDesignWeldedEndPlateASD(ByRef noded As SteelConnection.ConnectionInput, ByVal Mo As Double, ByVal Mi As Double, ByVal Vo As Double, ByVal Vi As Double, ByVal P As Double, ByVal W As Double, ByVal B As Double, ByRef input As SteelConnection.ConnectionResults)

            Dim text As String = ""
            Dim texta, textb As String

            Dim t As Double
            Dim alimit As Double


            EndPlateSizeLimits(noded)

            ' t starts at a stored value and only ever grows. Each weld trial keeps it at least
            ' one step above the trial weld size alimit.
            t = BinaryResources.GetDouble(17)
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(20) Step 1
                alimit = BinaryResources.GetDouble(3064) + BinaryResources.GetDouble(707) * i

                If (t < alimit + BinaryResources.GetDouble(490)) Then
                    t = alimit + BinaryResources.GetDouble(490)
                End If

                ' Every trial call sets the plate flags and adds its own warning lines. Failed
                ' trials therefore appear in TextWarnings ahead of the summary.
                CheckEndPlateWeldASD(noded, Mo, Mi, Vo, Vi, P, W, B, t, alimit, input)

                ' On success the weld message is kept and i is reassigned to leave the loop. While
                ' trials fail, texta and textb hold the latest failure messages.
                If (noded.PlateMaterial.WeldsOK = True) Then
                    texta = TextDecoder.Decode("", 59046) & Math.Round(noded.PlateMaterial.Weld, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59465)
                    texta = texta & TextDecoder.Decode("", 60970)
                    i = BinaryResources.GetInt(21)
                Else
                    texta = TextDecoder.Decode("", 61326) & Math.Round(noded.PlateMaterial.Weld, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59465)
                    texta = texta & TextDecoder.Decode("", 60970)
                    textb = TextDecoder.Decode("", 58202)
                    textb = textb & TextDecoder.Decode("", 60970)
                End If
            Next


            ' The thickness stage runs only if a passing weld was found; otherwise T is left
            ' unchanged and reported as it was.
            If (noded.PlateMaterial.WeldsOK = True) Then
                ' The thickness is incremented before each check, so the first thickness tested is
                ' t plus one step, not t. If no step passes, T keeps the last value tried.
                noded.PlateMaterial.T = t
                For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(76) Step 1
                    noded.PlateMaterial.T = noded.PlateMaterial.T + BinaryResources.GetDouble(490)
                    CheckEndPlateWeldASD(noded, Mo, Mi, Vo, Vi, P, W, B, noded.PlateMaterial.T, noded.PlateMaterial.Weld, input)

                    If (noded.PlateMaterial.OK = True) Then
                        textb = TextDecoder.Decode("", 60582) & Math.Round(noded.PlateMaterial.T, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59465)
                        i = BinaryResources.GetInt(43)
                    Else
                        textb = TextDecoder.Decode("", 59376) & Math.Round(noded.PlateMaterial.T, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59465)
                    End If
                Next
            End If

            ' If the weld stage never passed, textb still holds its failure message. If the
            ' thickness stage ran, it has overwritten textb.
            text = text & texta & textb

            ' W and B are reported with one rounding setting and T with another. All three are
            ' read back from noded, after any enlargement by EndPlateSizeLimits.
            text = text & TextDecoder.Decode("", 58967) & Math.Round(noded.PlateMaterial.W, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59169) & Math.Round(noded.PlateMaterial.B, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57789) & Math.Round(noded.PlateMaterial.T, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 59465)
            input.TextWarnings.Add(text)

        End Sub


    End Class
End Module
