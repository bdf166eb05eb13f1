Partial Module SlopeStability


    ''' <summary>
    ''' Builds an elastoplastic support entry for a strut. Stiffness is the adjusted equivalent area
    ''' over a stage-dependent divisor, spacing and free length. Capacity and prestress are
    ''' expressed per spacing. prmGROUP receives the explanatory trace, and the returned string is
    ''' the master or slave record.
    ''' </summary>
    Public Function PAR_GEN_ELPL_FromHydStrut(ByVal prmDescription As String, ByVal prmProfile As String, ByRef prmSupPar As SoilReinforcement.Support,
                                                 ByRef prmSSOL As StrutModel.Strut, ByRef prmIDFORCE As String,
                                                 ByVal i As Integer, ByRef prmSUPDISPL As Double, ByVal prmStageisProp As Integer, ByRef prmIDMOD As ProjectInfoHelper.ProjectInfo2, ByRef prmGROUP As String, ByRef prmSlaveGroup As String, ByVal prmisMasterSupport As Boolean, ByRef prmDevEx As CountryLookup.ProjectModel) As String

        Dim aa As String = ""

        Dim sapLls As Double = BinaryResources.GetDouble(305)
        ' sapPi is the capacity per spacing with its sign flipped, so a positive Pult gives a
        ' negative value.
        Dim sapPi As Double = Math.Round(-prmSupPar.Pult(i) / prmSupPar.Spacing, BinaryResources.GetInt(16))


        Dim tensionLimit As Double = BinaryResources.GetDouble(8)

        ' Prestress is kept both per spacing and in total. Both become the resource value when the
        ' stage is not prestressed.
        Dim sapPresigeo As Double = Math.Round(prmSupPar.Prestress(i) / prmSupPar.Spacing, BinaryResources.GetInt(15))
        Dim sapPres As Double = prmSupPar.Prestress(i)

        If prmSupPar.IsPrestressed(i) = False Then
            sapPresigeo = BinaryResources.GetDouble(8)
            sapPres = BinaryResources.GetDouble(8)
        End If


        If prmStageisProp = BinaryResources.GetInt(3) Then sapLls = BinaryResources.GetDouble(236)
        If prmStageisProp >= BinaryResources.GetInt(3) Then sapLls = BinaryResources.GetDouble(9) / prmIDMOD.Span ^ BinaryResources.GetDouble(11)

        Dim reductionFactor As Double = prmSupPar.StiffAdjustPercent / BinaryResources.GetDouble(88)
        If prmSupPar.AdjustStiffness = False Then reductionFactor = BinaryResources.GetDouble(9)

        Dim eArea As Double = prmSSOL.ReturnEquivalenArea(prmSupPar.Lfree, prmDevEx.Steel(BinaryResources.GetInt(1)).E)

        ' Example: reductionFactor 0.8, eArea 4 and sapLls 1 give 3.2. Dividing by Spacing 2 gives
        ' 1.6, and by Lfree 10 gives 0.16, which is then rounded.
        Dim prop As Double = reductionFactor * eArea / sapLls


        prop *= BinaryResources.GetDouble(9) / prmSupPar.Spacing

        prop *= BinaryResources.GetDouble(9) / prmSupPar.Lfree


        prop = Math.Round(prop, BinaryResources.GetInt(21))

        ' Plain assignment, so anything already in prmGROUP is discarded before the trace is
        ' rebuilt.
        prmGROUP = prmSlaveGroup & TextDecoder.Decode("", 62134) & prmSupPar.Elevation & TextDecoder.Decode("", 62732) & prmProfile & TextDecoder.Decode("", 61719)

        'If this support is not a double member then
        If prmSSOL.MainStrutSection.IsDoubleMember = False Then

            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 61644)

            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 63108) & reductionFactor & TextDecoder.Decode("", 59428) & Math.Round(eArea, BinaryResources.GetInt(15)) & prmIDMOD.Texture & TextDecoder.Decode("", 57356) & sapLls & prmIDMOD.Texture & TextDecoder.Decode("", 60776) & prmIDMOD.Panel & TextDecoder.Decode("", 63249) & prmSupPar.Spacing & TextDecoder.Decode("", 57384) & prmIDMOD.Panel & TextDecoder.Decode("", 59337) & prmSupPar.Lfree & TextDecoder.Decode("", 57384) & prmIDMOD.Panel & TextDecoder.Decode("", 62360) & prop & TextDecoder.Decode("", 57962)

        Else
            ' Double members multiply prop by a resource factor after the rounding above, so this
            ' product is not re-rounded.
            prop *= BinaryResources.GetDouble(11)

            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 57469)

            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 61878) & reductionFactor & TextDecoder.Decode("", 59428) & Math.Round(eArea, BinaryResources.GetInt(15)) & prmIDMOD.Texture & TextDecoder.Decode("", 57356) & sapLls & prmIDMOD.Texture & TextDecoder.Decode("", 60776) & prmIDMOD.Panel & TextDecoder.Decode("", 63249) & prmSupPar.Spacing & TextDecoder.Decode("", 57384) & prmIDMOD.Panel & TextDecoder.Decode("", 59337) & prmSupPar.Lfree & TextDecoder.Decode("", 57384) & prmIDMOD.Panel & TextDecoder.Decode("", 62360) & prop & TextDecoder.Decode("", 57962)

        End If

        prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 61698) & Math.Round(prmSupPar.Pult(i), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60410) & prmSupPar.Spacing & TextDecoder.Decode("", 62942) & Math.Round(sapPi, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57384) & prmIDMOD.Material & TextDecoder.Decode("", 57356) & prmIDMOD.Panel & TextDecoder.Decode("", 57962)
        prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 62532) & Math.Round(sapPres, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57384) & prmIDMOD.Material & TextDecoder.Decode("", 60410) & Math.Round(prmSupPar.Spacing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57384) & prmIDMOD.Panel & TextDecoder.Decode("", 62942) & sapPresigeo & TextDecoder.Decode("", 57384) & prmIDMOD.Material & TextDecoder.Decode("", 57356) & prmIDMOD.Panel & TextDecoder.Decode("", 57962)

        If prmSupPar.AllowTension Then
            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 58713)
            ' With tension allowed, the limit is the positive capacity per spacing, the negation
            ' of sapPi.
            tensionLimit = -sapPi
        End If

        If prmSSOL.MainStrutSection.ModelAsElastic Then

            prmGROUP &= prmSlaveGroup & TextDecoder.Decode("", 60390)

            ' Elastic struts replace both the tension limit (only if tension is allowed) and the
            ' capacity with resource values.
            If prmSupPar.AllowTension = True Then tensionLimit = BinaryResources.GetDouble(246)
            sapPi = BinaryResources.GetDouble(797)

        End If

        Dim Slave As String = ""

        If prmSupPar.IsSlave Then
            Slave = TextDecoder.Decode("", 61435)
        End If

        ' The master record places prmSUPDISPL before capacity and tension limit; the slave record
        ' puts it last. Readers of either layout depend on this order.
        If prmisMasterSupport Then

            aa = prmSlaveGroup & TextDecoder.Decode("", 57487) & prmDescription & TextDecoder.Decode("", 57384) & prmProfile & TextDecoder.Decode("", 57384) & prmSupPar.Elevation & TextDecoder.Decode("", 57384) & prmIDFORCE & TextDecoder.Decode("", 57384) & prop & TextDecoder.Decode("", 57384) & sapPresigeo & TextDecoder.Decode("", 57384) & prmSUPDISPL & TextDecoder.Decode("", 57384) & sapPi & TextDecoder.Decode("", 57384) & tensionLimit & Slave & TextDecoder.Decode("", 57823)

        Else

            aa = prmSlaveGroup & TextDecoder.Decode("", 59741) & prmDescription & TextDecoder.Decode("", 57384) & prmProfile & TextDecoder.Decode("", 57384) & prmSupPar.Elevation & TextDecoder.Decode("", 57384) & prmIDFORCE & TextDecoder.Decode("", 57384) & prop & TextDecoder.Decode("", 57384) & sapPresigeo & TextDecoder.Decode("", 57384) & sapPi & TextDecoder.Decode("", 57384) & tensionLimit & TextDecoder.Decode("", 57384) & prmSUPDISPL & Slave & TextDecoder.Decode("", 57823)

        End If

        Return aa


    End Function


End Module
