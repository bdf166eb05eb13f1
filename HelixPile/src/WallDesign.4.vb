Partial Module WallDesign


    ''' <summary>
    ''' Computes one plain-concrete moment capacity for every combination row j in column i. It
    ''' takes section properties from one diaphragm of pWall and picks a tensile rupture stress and
    ''' an allowed compressive stress according to pWall.PlainConcreteCodeMode. The derivation lines
    ''' are built once in GutR and copied into each combination's MyXML before
    ''' SlabDesign.PlainConcrete_Mcap adds its own steps.
    ''' </summary>
    Public Sub Mcapacity_PlainWall(ByRef i As Integer, ByRef Combinations As WallAnalysis3.WallSection, ByRef n_degs As Integer, ByRef modCon As ProjectInfoHelper.ProjectInfo2, ByRef pWall As Wall, ByRef myReport As FormulaFormatting.FractionBuilder)

        ' The empty Catch swallows any exception. Capacities already written for earlier rows stay
        ' as they are, and later rows keep whatever values they held before the call.
        Try
            Dim ConcreteTensileRupture As Double
            Dim j As Integer

            '℗: preparation of some parameters

            Dim Ixx As Double = pWall.Diaphragm(BinaryResources.GetInt(1)).MomentOfInertiaX / (pWall.Diaphragm(BinaryResources.GetInt(1)).Height * BinaryResources.GetDouble(17))
            Dim Area As Double = pWall.Diaphragm(BinaryResources.GetInt(1)).Area
            ' CompressionAllowed starts at pWall.Fc. Only the strength-design branch scales it;
            ' the other branch reports and uses Fc unchanged.
            Dim CompressionAllowed As Double = pWall.Fc

            ' GutR stays empty when myReport is Nothing, so the AddRange in the loop then copies
            ' nothing.
            Dim GutR As New FormulaFormatting.FractionBuilder


            If pWall.PlainConcreteCodeMode = BinaryResources.GetInt(0) Then  '℗: ACI Strength Design

                ' Despite its name, fc holds the concrete material's UnitWeight, which is compared
                ' against a multiple of the water density below.
                Dim fc As Double = CountryLookup.Project3D.Concrete(pWall.ConcMatIndex).UnitWeight

                Dim WaterDensity As Double = FlowBoundaryHelpers.WaterSetDensity(BinaryResources.GetInt(1), modCon)

                ' myReport is passed into ACI_318_fcTension so that call can write its own steps.
                ' The same resource factor multiplies both this rupture stress and
                ' CompressionAllowed at 28.
                ConcreteTensileRupture = BinaryResources.GetDouble(111) * ShearDesign.ShearCalculator.ACI_318_fcTension(pWall.Fc, modCon, myReport)

                CompressionAllowed *= BinaryResources.GetDouble(111)

                ' CompRestrain only selects which text pair is written at 44 or 46. It is cleared
                ' when the unit-weight test at 32 succeeds.
                Dim CompRestrain As Boolean = CBool(BinaryResources.GetInt(1))

                ' When the concrete unit weight is below WaterDensity times a resource factor,
                ' both stresses get one further common factor. For example, if that factor were
                ' 0.75, a rupture stress of 0.4 would become 0.3.
                If fc < (WaterDensity * BinaryResources.GetDouble(138)) Then
                    ConcreteTensileRupture *= BinaryResources.GetDouble(234)
                    CompressionAllowed *= BinaryResources.GetDouble(234)
                    CompRestrain = CBool(BinaryResources.GetInt(0))
                End If


                If Not myReport Is Nothing Then

                    GutR.Add_SimpleText(TextDecoder.Decode("", 60294) & GeometryHelpers.ConfigTextTwo)

                    If (CompRestrain) Then
                        ' This line goes to myReport itself rather than GutR, so it appears once
                        ' in the main report instead of once per combination.
                        myReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", TextDecoder.Decode("", 61414), TextDecoder.Decode("", 59822))
                    Else
                        myReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", TextDecoder.Decode("", 63702), TextDecoder.Decode("", 61903))
                    End If

                    ' Rounding to modCon.Style plus an offset affects only the displayed text. The
                    ' loop below uses the unrounded stresses.
                    GutR.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62340), TextDecoder.Decode("", 63741), TextDecoder.Decode("", 63092) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59182) & Math.Round(ConcreteTensileRupture, modCon.Style + BinaryResources.GetInt(0)), modCon.Solvent)

                    GutR.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62340), TextDecoder.Decode("", 62706), TextDecoder.Decode("", 63092) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61572) & Math.Round(CompressionAllowed, modCon.Style + BinaryResources.GetInt(0)), modCon.Solvent)

                End If

            Else  '℗: Filled Composite Wall/ simple pcx/Pcc ratio 

                ' In this mode the rupture stress is Fc times the ratio FcTP / GetDouble(88), and
                ' that ratio is shown rounded in the report line at 63. For example, a ratio of
                ' 0.1 with Fc = 30 gives 3.
                ConcreteTensileRupture = pWall.FcTP * pWall.Fc / BinaryResources.GetDouble(88)

                If Not myReport Is Nothing Then

                    GutR.Add_SimpleText(TextDecoder.Decode("", 62572))

                    GutR.Add_SimpleEqual(TextDecoder.Decode("", 62340), TextDecoder.Decode("", 63741),
                                         Math.Round(pWall.FcTP / BinaryResources.GetDouble(88), BinaryResources.GetInt(3)) &
                                         TextDecoder.Decode("", 61572) & Math.Round(ConcreteTensileRupture, modCon.Style + BinaryResources.GetInt(0)), modCon.Solvent)

                    GutR.Add_SimpleEqual(TextDecoder.Decode("", 62340), TextDecoder.Decode("", 62706), CStr(Math.Round(CompressionAllowed, modCon.Style + BinaryResources.GetInt(0))), modCon.Solvent)

                End If

            End If


            ' The bounds come from CapacityPositive, so Pressure, MyXML and CapacityNegative must
            ' hold at least as many rows as CapacityPositive for column i.
            For j = BinaryResources.GetInt(1) To Combinations.CapacityPositive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                Combinations.MyXML(j, i).Formulas.AddRange(GutR.Formulas)

                ' Each row's Pressure(j, i) is evaluated with the same Ixx, Area and stresses, and
                ' PlainConcrete_Mcap records its working into that row's MyXML.
                Dim reinfConcCapacityMoment As Double = SlabDesign.PlainConcrete_Mcap(Ixx, Area, Combinations.Pressure(j, i), ConcreteTensileRupture, CompressionAllowed, n_degs, modCon, Combinations.MyXML(j, i))

                ' The plain section is treated alike in both bending directions, so one value
                ' fills both capacity arrays.
                Combinations.CapacityPositive(j, i) = reinfConcCapacityMoment
                Combinations.CapacityNegative(j, i) = reinfConcCapacityMoment

            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts a sheet-pile section into a custom SteelBeamSection for a strip of width Length.
    ''' Per-length properties (Area, Ixx, Sxx, Mass) are multiplied by Length, and properties about
    ''' the other axis are copied from the strong axis. E and Fy come from the caller and are not
    ''' read from the pile.
    ''' </summary>
    Public Function ReturnEquivalentBeamFromSheetPile(ByRef shp As SheetPileTools.SheetPileSection, ByRef E As Double, ByRef Fy As Double, ByRef Length As Double, ByRef modcon As ProjectInfoHelper.ProjectInfo2, Optional ByVal ComputePlasticZ As Boolean = False) As SteelBeamXml.SteelBeamSection

        Dim newS As New SteelBeamXml.SteelBeamSection

        newS.Type = BinaryResources.GetInt(0)

        newS.IsCustom = CBool(BinaryResources.GetInt(1))


        newS.A = shp.Area * Length
        newS.bf = shp.FlangeWidth * BinaryResources.GetDouble(199)
        newS.tf = shp.Tf

        ' When Tf equals the resource value GetDouble(8), the thickness is estimated as Area /
        ' (GetDouble(83) × modcon.Scale). The same fallback is used for tP at 116 and tw at 168.
        If shp.Tf = BinaryResources.GetDouble(8) Then

            newS.tf = shp.Area / (BinaryResources.GetDouble(83) * modcon.Scale)
        End If


        newS.D = shp.Height


        newS.T = newS.D - BinaryResources.GetDouble(11) * newS.tf
        newS.tP = shp.Tf

        If shp.Tf = BinaryResources.GetDouble(8) Then

            newS.tP = shp.Area / (BinaryResources.GetDouble(83) * modcon.Scale)
        End If


        newS.E = E
        newS.Ixx = shp.Ixx * Length
        newS.Iyy = newS.Ixx
        ' J is recomputed identically at 173, after the other properties are set.
        newS.J = newS.Ixx * BinaryResources.GetDouble(11)
        newS.E = E
        newS.IsComposite = CBool(BinaryResources.GetInt(1))

        newS.W = BinaryResources.GetDouble(8)
        ' Zxx defaults to the elastic modulus Sxx × Length. When ComputePlasticZ is set, the
        ' plastic value from shp.Zxx or SheetPilePlasticSectionModulus replaces it without the
        ' Length multiplier.
        newS.Zxx = shp.Sxx * Length

        If ComputePlasticZ = True Then
            If shp.Zxx <= BinaryResources.GetDouble(8) Then
                newS.Zxx = SheetPileTools.SheetPilePlasticSectionModulus(shp, modcon)
            Else
                newS.Zxx = shp.Zxx
            End If
        End If
        newS.Zyy = newS.Zxx

        newS.Fy = Fy


        newS.k = newS.tf

        ' The warping constant is a resource constant times Length. For unit systems at or above
        ' GetInt(3), it is rescaled by the ratio of two MaterialTable Dx factors raised to a
        ' resource power.
        newS.Cw = BinaryResources.GetDouble(246) * Length

        If modcon.UnitSystem >= BinaryResources.GetInt(3) Then
            newS.Cw *= ((UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(modcon.UnitSystem - BinaryResources.GetInt(0)).Dx) ^ BinaryResources.GetDouble(92))
        End If

        Try
            ' The Length factors cancel here, so the radius of gyration comes straight from the
            ' pile's per-length Ixx and Area. rY and rT reuse this value.
            newS.rX = Math.Sqrt(shp.Ixx / shp.Area)

        Catch ex As Exception
            newS.rX = BinaryResources.GetDouble(8)
        End Try
        newS.rY = newS.rX

        newS.rT = newS.rX

        newS.Sxx = shp.Sxx * Length
        newS.Syy = shp.Sxx * Length


        newS.tf = shp.Tf
        newS.tw = shp.Tw
        If newS.tw = BinaryResources.GetDouble(8) Then
            newS.tw = shp.Area / (BinaryResources.GetDouble(83) * modcon.Scale)
        End If
        ' This replaces the GetDouble(8) placeholder that W was given at 129.
        newS.W = shp.Mass * Length

        newS.J = BinaryResources.GetDouble(11) * newS.Ixx


        Return newS

    End Function

    ''' <summary>
    ''' Fills the concrete-core data of a filled steel section, then sets its elastic and plastic
    ''' moments. With checkFiresistance, two envelope runs on a copy of the core produce the
    ''' concrete moments cFcp/cFcm and cFtp/cFtm, which are returned ByRef. Otherwise, when
    ''' ReducedCompositeSection is set, those caller-supplied values are added to steel-only
    ''' moments.
    ''' </summary>
    Public Sub AdjustSteelBeamPropertiesForFilledRC(ByRef secS As SteelBeamXml.SteelBeamSection, ByRef secConS As SectionModule.ConcreteSection, ByRef Concrete() As MaterialRoutines.Material, ByRef Rebar() As MaterialRoutines.Material, ByRef modCon As ProjectInfoHelper.ProjectInfo2, ByVal checkFiresistance As Boolean, ByRef concStress As ConcreteCodeDefaults.ConcreteCode, ByRef cFcp As Double, ByRef cFcm As Double, ByRef cFtp As Double, ByRef cFtm As Double, ByVal ReducedCompositeSection As Boolean, ByVal Neglect As Boolean)

        secConS.Height = secS.D - secS.tP * BinaryResources.GetDouble(11)

        ' The core area is a resource constant times the square of the core height, where the core
        ' height is D minus a multiple of tP.
        secConS.Area = BinaryResources.GetDouble(231) * secConS.Height ^ BinaryResources.GetDouble(11)


        ' Several secS fields carry core data: FlexuralStiffness holds the total longitudinal bar
        ' area, ShearArea the concrete compressive strength, and WarpingRatio the rebar modulus.
        secS.FlexuralStiffness = secConS.ReturnTotalLongBarArea

        secS.Ac = secConS.ReturnNetConcreteArea(secS.FlexuralStiffness, Concrete, Rebar, modCon)
        secS.ShearArea = Concrete(secConS.ConcMatIndex).CompressiveStrength
        secS.Ec = Concrete(secConS.ConcMatIndex).ElasticModulus
        secS.WarpingRatio = Rebar(secConS.RebarMatIndex).ElasticModulus
        secS.FyRebar = Rebar(secConS.RebarMatIndex).BaseStrength

        If checkFiresistance Then

            Dim ConstSteeL As Double

            ' Whatever value is assigned first is overwritten in both branches. Allowable-stress
            ' codes divide by AllowBending, and strength design divides by GetDouble(9) / gSteel.
            ConstSteeL = BinaryResources.GetDouble(247)
            If Not concStress.UsesStrengthDesign Then
                ConstSteeL = concStress.AllowBending
            Else


                ConstSteeL = BinaryResources.GetDouble(9) / concStress.gSteel

            End If


            Dim Mo1, Mo11 As Double
            Dim Moment_pKRSPlus, Moment_KRSmPl2 As Double




            Dim vs1, vs2 As Double
            Dim plst As SteelBeamXml.SteelBeamSection = secS
            Dim secPieces As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            ' The analysis runs on secPieces, a copy made through Copy, so the called routine's
            ' Pass_Fcd_Fyd acts on the copy and not on secConS.
            secConS.Copy(secPieces)
            Dim NoConrfo As Boolean = CBool(BinaryResources.GetInt(0))

            Dim Mutimate As Double = BinaryResources.GetDouble(8)
            Dim ploCurve As Boolean = CBool(BinaryResources.GetInt(0))
            Dim stressesCompound As Boolean = CBool(BinaryResources.GetInt(0))
            Dim totalNinety As Boolean = CBool(BinaryResources.GetInt(0))
            Dim failureMode As Integer = BinaryResources.GetInt(0)
            ' NoConrfo is passed into the modeUsed slot, so plastic moments are computed only when
            ' it is False. That matches the Else branch at 242, which is the only place that reads
            ' them.
            ConcreteWallSectionGetElasticPlasticStrengthsAtZeroAxial(secPieces, Mutimate, ploCurve, stressesCompound, totalNinety, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(0)), failureMode, Concrete, Rebar, modCon, concStress, Mo1, Mo11, Moment_pKRSPlus, Moment_KRSmPl2, NoConrfo)


            ' fm takes the signed smaller moment, while cFcp and cFcm keep magnitudes per
            ' direction. For example, Mo1 = -120, Mo11 = 80 and ConstSteeL = 2 give fm = -60, cFcp
            ' = 60 and cFcm = 40.
            Dim fm As Double = Math.Min(Mo1, Mo11) / ConstSteeL
            cFcp = Math.Abs(Mo1 / ConstSteeL)
            cFcm = Math.Abs(Mo11 / ConstSteeL)
            If NoConrfo Then

                vs1 = fm

                ' When NoConrfo is set, the steel shell's Sxx·Fy and Zxx·Fy, converted by
                ' Ratio/Scale, are added to the concrete result.
                fm += (plst.Sxx * plst.Fy * modCon.Ratio / modCon.Scale)
                vs1 += (plst.Zxx * plst.Fy * modCon.Ratio / modCon.Scale)

            Else

                vs1 = Math.Min(Moment_pKRSPlus, Moment_KRSmPl2) / ConstSteeL

            End If



            secS.PlasticMomentX = vs1
            secS.ElasticMomentX = fm
            Mutimate = BinaryResources.GetDouble(198)
            ploCurve = CBool(BinaryResources.GetInt(0))

            stressesCompound = CBool(BinaryResources.GetInt(0))
            totalNinety = CBool(BinaryResources.GetInt(0))
            failureMode = BinaryResources.GetInt(0)

            ' The second run differs only in alp (GetDouble(198)). Its results fill the Y moments
            ' and cFtp/cFtm, and the steel terms at 270–271 use Syy and Zyy.
            ConcreteWallSectionGetElasticPlasticStrengthsAtZeroAxial(secPieces, Mutimate, ploCurve, stressesCompound, totalNinety, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(0)), failureMode, Concrete, Rebar, modCon, concStress, Mo1, Mo11, Moment_pKRSPlus, Moment_KRSmPl2, NoConrfo)


            Dim fM0 As Double = Math.Min(Mo1, Mo11) / ConstSteeL

            Dim fM0Pa As Double = Math.Min(Moment_pKRSPlus, Moment_KRSmPl2) / ConstSteeL
            cFtp = Math.Abs(Mo1 / ConstSteeL)
            cFtm = Math.Abs(Mo11 / ConstSteeL)

            If NoConrfo Then

                vs2 = fM0

                fM0 += (plst.Syy * plst.Fy * modCon.Ratio / modCon.Scale)
                vs2 += (plst.Zyy * plst.Fy * modCon.Ratio / modCon.Scale)

            Else

                vs2 = Math.Min(Moment_pKRSPlus, Moment_KRSmPl2) / ConstSteeL

            End If


            secS.PlasticMomentY = vs2
            secS.ElasticMomentY = fM0

        Else

            ' Without the fire check, secS moments change only in this branch, and they rely on cF
            ' values from an earlier call.
            If ReducedCompositeSection Then

                Dim fm As Double = 0

                Dim vs1 As Double = 0

                fm += (secS.Sxx * secS.Fy * modCon.Ratio / modCon.Scale)

                vs1 += (secS.Zxx * secS.Fy * modCon.Ratio / modCon.Scale)

                secS.PlasticMomentX = vs1
                secS.ElasticMomentX = fm

                ' When Neglect is False, the smaller concrete contribution is added. When it is
                ' True, If(Neglect, 1, 0) equals 1, and comparing that with GetInt(1) picks cFcp
                ' or cFcm.
                If Not Neglect Then

                    secS.PlasticMomentX += Math.Min(cFcp, cFcm)

                    secS.ElasticMomentX += Math.Min(cFcp, cFcm)

                ElseIf If(Neglect, 1, 0) > BinaryResources.GetInt(1) Then

                    secS.PlasticMomentX += cFcp

                    secS.ElasticMomentX += cFcp

                Else

                    secS.PlasticMomentX += cFcm

                    secS.ElasticMomentX += cFcm

                End If

                Dim f As Double = 0

                Dim vs2 As Double = 0

                ' The Y moments are built from Sxx and Zxx here, the same steel terms as X, with
                ' cFtp or cFtm added.
                f += (secS.Sxx * secS.Fy * modCon.Ratio / modCon.Scale)

                vs2 += (secS.Zxx * secS.Fy * modCon.Ratio / modCon.Scale)

                secS.PlasticMomentY = vs2
                secS.ElasticMomentY = f


                If Not Neglect Then

                    secS.PlasticMomentY += Math.Min(cFtp, cFtm)

                    secS.ElasticMomentY += Math.Min(cFtp, cFtm)

                ElseIf If(Neglect, 1, 0) > BinaryResources.GetInt(1) Then

                    secS.PlasticMomentY += cFtp

                    secS.ElasticMomentY += cFtp

                Else

                    secS.PlasticMomentY += cFtm

                    secS.ElasticMomentY += cFtm

                End If
                ' Both flags are cleared only in this branch, after the combined moments are
                ' stored.
                secS.IsSeismic = CBool(BinaryResources.GetInt(0))
                secS.IsComposite = CBool(BinaryResources.GetInt(0))

            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a SectionState for secCon with factor alp and generates its envelope. It then reads
    ''' the allowable moments for the two directions into Mpz and Mpz1. Plastic strengths go into
    ''' Mpp and Mpp1 only when modeUsed is False; otherwise those arguments keep their incoming
    ''' values.
    ''' </summary>
    Public Sub ConcreteWallSectionGetElasticPlasticStrengthsAtZeroAxial(ByRef secCon As SectionModule.ConcreteSection, ByRef alp As Double, ByRef checkfiresist As Boolean _
                                                                                                , ByRef failureMode1 As Boolean, ByRef singleBendingMode As Boolean, ByRef failureModeEnd As Integer _
                                                                                                , ByRef CenteredBoundary As Boolean, ByRef oPlasticDirection As Integer, ByRef Concrete() As MaterialRoutines.Material, ByRef Rebar() As MaterialRoutines.Material, ByRef modCon As ProjectInfoHelper.ProjectInfo2, ByRef concStress As ConcreteCodeDefaults.ConcreteCode _
                                                                                                , ByRef Mpz As Double, ByRef Mpz1 As Double, ByRef Mpp As Double, ByRef Mpp1 As Double, Optional ByVal modeUsed As Boolean = True)


        '℗: This subroutine constructs an elastic envelope. Then, from this envelope, computes the allowable moment strengths in both directions.
        '℗: If desired, it also computes the plastic moment strengths.


        Dim newPos As New SectionAnalysis.SectionState


        ' This runs before the state is built, so anything it sets on secCon from concStress is in
        ' place when SetFromConcreteSection and GenerateEnvelope read the section.
        secCon.Pass_Fcd_Fyd(concStress)

        newPos.SetFromConcreteSection(secCon, alp, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(0)), BinaryResources.GetInt(0), Concrete, Rebar, modCon)

        ' coSt03 is passed to both GenerateEnvelope and ReturnPlasticMomentStrengths, so both use
        ' the same value.
        Dim coSt03 As Double = BinaryResources.GetDouble(58)

        newPos.GenerateEnvelope(Rebar, Concrete, secCon,
             concStress, coSt03, modCon, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8))


        '℗: In the following code, the allowable moment strengths (for both directions) of the section will be extracted from the envelope.
        newPos.DetermineAllowableMomentsFromEnvelope(Mpz, Mpz1, BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)))

        ' modeUsed defaults to True, so the plastic pass is skipped unless the caller passes
        ' False.
        If modeUsed = False Then
            newPos.ReturnPlasticMomentStrengths(Rebar, Concrete, secCon,
                                           concStress, coSt03, modCon, Mpp, Mpp1, CBool(BinaryResources.GetInt(1)))
        End If

    End Sub





End Module
