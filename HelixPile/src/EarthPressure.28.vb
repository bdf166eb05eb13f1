Partial Module EarthPressure

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Generates soil data in JSON format for inclusion in reports.
        ''' </summary>
        ''' <returns>A dictionary of soil data</returns>
        Public Function GenerateSoilJSON(ByRef id As Integer) As Dictionary(Of String, Object)

            Dim _dictionarySoil As New Dictionary(Of String, Object)

            'Add soil initial properties
            _dictionarySoil.Add("Nome", Name.Replace("—", " ").Replace(",", "").Replace(",", "").Replace(";", "").Replace(":", ""))
            ' As with the name above, em dashes become spaces and commas, semicolons and colons
            ' are removed. Replace is called directly on Description, so a Description of Nothing
            ' raises a NullReferenceException here.
            _dictionarySoil.Add("Descrizione", Description.Replace("—", " ").Replace(",", "").Replace(",", "").Replace(";", "").Replace(":", ""))
            _dictionarySoil.Add("TipoTerreno", SoilType)
            ' The name returned by GetSoilTypeName is cleaned in the same way as Name and
            ' Description, while the numeric SoilType is stored unchanged.
            _dictionarySoil.Add("TipoTerrenoNome", GetSoilTypeName(SoilType).Replace("—", " ").Replace(",", "").Replace(",", "").Replace(";", "").Replace(":", ""))
            If USCS_Code > 1 Then _dictionarySoil.Add("USCS_Code", USCS_Code)
            If ColorCode > 1 Then _dictionarySoil.Add("W0", ColorCode)

            ' Aggiunta delle proprietà del modello drenato
            Dim drainedData As New Dictionary(Of String, Object) From {
                {"Fr", FrictionAngle},
                {"Y", yAngle},
                {"c'", Cohesion},
                {"Su", UndrainedShearStrength}
           }

            ' Optional values follow one rule throughout this method: zero or a negative value
            ' means "not set" and the key is omitted. Consumers must therefore treat a missing key
            ' as absent, not as zero.
            If OCR > 0 Then drainedData.Add("OCR", OCR)
            If DR > 0 Then drainedData.Add("DR", DR)
            ' MinSh and MinK are written only for soil type 0. The slope pair is nested inside the
            ' same test, so UseClaySVEslope has no effect on the output for any other soil type.
            If SoilType = 0 Then
                drainedData.Add("MinSh", MinSh)
                drainedData.Add("MinK", MinK)
                If UseClaySVEslope Then
                    drainedData.Add("SuStart", SuStart)
                    drainedData.Add("fClaySVEslope", fClaySVEslope)
                End If
            End If

            ' Aggiunta strainsoftening 
            If UseStrainSoftening = True Then
                ' The strain-softening values go into a child dictionary of Double stored under
                ' DrainedData, not at the top level. All three are written together whenever the
                ' flag is set, whatever their values.
                Dim _DictionaryStrainSoftening As New Dictionary(Of String, Double) From {
                {"RatioResidualReduce", RatioResidualReduce},
                {"ePeak", ePeak},
                {"eResidual", eResidual}
                }

                drainedData.Add("StrainSoftening", _DictionaryStrainSoftening)
            End If

            ' Aggiunta delle proprietà del modello drenato al dictionarySoil
            _dictionarySoil.Add("DrainedData", drainedData)

            _dictionarySoil.Add("LoadStiffness", UnitWeightTotal)

            _dictionarySoil.Add("DisplacementStiffness", UnitWeightDry)

            ' Aggiunta delle proprietà elastiche al dictionarySoil
            Dim elasticData As New Dictionary(Of String, Object) From {
                {"Model", Model},
                {"IsDrained", IsDrained},
                {"IsUndrained", IsUndrained},
                {"E", ElasticModulus},
                {"Eu", Eu},
                {"v", PoissonRatio},
                {"vur", PoissonRatioUnload}
            }

            ' A Model above 1 adds the entries m, Pref and Eoed. Model values of 0 or 1 write only
            ' the basic elastic set. The same test later decides whether e50 is written.
            If Model > 1 Then   ' Aggiunta delle proprietà edometriche
                elasticData.Add("m", ModulusExponent)
                elasticData.Add("Pref", Pref)
                elasticData.Add("Eoed", Eoed)
            End If

            ' Aggiunta delle proprietà elastiche small strain al dictionarySoil
            If ShearModulusG0 > 0 Then
                ' A positive ShearModulusG0 alone switches on this group. Gamma70 and
                ' RelativeFactorHS are then written with it even when they are zero.
                elasticData.Add("Go", ShearModulusG0)
                elasticData.Add("g70", Gamma70)
                elasticData.Add("RFhs", RelativeFactorHS)
            End If

            ' Aggiunta delle proprietà elastiche al dictionarySoil
            _dictionarySoil.Add("ElasticData", elasticData)

            ' Aggiunta delle proprietà consolidation al dictionarySoil
            Dim _dictionaryConsolidation As New Dictionary(Of String, Double)

            ' Each consolidation coefficient is added only when positive, so the group lists just
            ' the coefficients that hold a value.
            If Cv > 0 Then _dictionaryConsolidation.Add("Cv", Cv)
            If Ch > 0 Then _dictionaryConsolidation.Add("Ch", Ch)
            If Cc > 0 Then _dictionaryConsolidation.Add("Cc", Cc)
            If Cr > 0 Then _dictionaryConsolidation.Add("Cr", Cr)
            If InitialVoidRatio > 0 Then _dictionaryConsolidation.Add("e0", InitialVoidRatio)

            If _dictionaryConsolidation.Count > 1 Then _dictionarySoil.Add("ConsolidationData", _dictionaryConsolidation)

            ' Aggiunta delle proprietà permability al dictionarySoil
            Dim _dictionaryPermability As New Dictionary(Of String, Double) From {
                {"Kx", ShearStiffnessX},
                {"Kz", ShearStiffnessZ}
            }
            _dictionarySoil.Add("Permability", _dictionaryPermability)

            ' Aggiunta delle proprietà pyModel 
            _dictionarySoil.Add("PYmodel", PYmodel)
            ' The numeric PYmodel and its name from GetPYModelName are both stored, so the label
            ' travels alongside the code.
            _dictionarySoil.Add("PYmodelName", GetPYModelName(PYmodel))

            ' Aggiunta delle proprietà pySpringsMODEL
            Dim _dictionaryPyModel As New Dictionary(Of String, Object) From {
                {"SpringType", SpringType}
            }
            If Model > 1 Then
                _dictionaryPyModel.Add("e50", e50)
            End If
            ' kReese and kP are written for every model, unlike e50, which needs a Model above 1.
            _dictionaryPyModel.Add("kReese", kReese)
            _dictionaryPyModel.Add("kP", InterfaceFriction)
            _dictionarySoil.Add("PYspringsData", _dictionaryPyModel)

            ' Aggiunta delle proprietà NSPT,qc e qs
            Dim _dictionaryProprieta As New Dictionary(Of String, Object)
            If N60 > 0 Then _dictionaryProprieta.Add("N60", N60)
            If nSPT > 0 Then _dictionaryProprieta.Add("nSPT", nSPT)
            ' Unlike the neighbouring fields, the SPT range bounds are kept when they are zero, so
            ' a range starting at 0 still appears. Only a negative bound is left out.
            If nSPTmin >= 0 Then _dictionaryProprieta.Add("nSPT range min.", nSPTmin)
            If nSPTmax >= 0 Then _dictionaryProprieta.Add("nSPTrange max.", nSPTmax)
            If qC > 0 Then _dictionaryProprieta.Add("qc", qC)
            If qS > 0 Then _dictionaryProprieta.Add("qs", qS)
            If qNK > 0 Then _dictionaryProprieta.Add("qnk", qNK)
            If PL > 0 Then _dictionaryProprieta.Add("PL", PL)

            ' Aggiunta delle proprieta granulometriche
            Dim _dictionaryGranulometry As New Dictionary(Of String, Object)
            ' The grain-size data is nested inside the geotechnical properties dictionary, not at
            ' the top level. Its Cc key is separate from the consolidation Cc because the two live
            ' in different dictionaries.
            If D10 > 0 Then _dictionaryGranulometry.Add("D10", D10)
            If D30 > 0 Then _dictionaryGranulometry.Add("D30", D30)
            If D50 > 0 Then _dictionaryGranulometry.Add("D50", D50)
            If D60 > 0 Then _dictionaryGranulometry.Add("D60", D60)
            If Cu > 0 Then _dictionaryGranulometry.Add("Chilby", Cu)
            If Ccc > 0 Then _dictionaryGranulometry.Add("Cc", Ccc)
            If PercentFines > 0 Then _dictionaryGranulometry.Add("PercentualeFini", PercentFines)
            If PercentGravel > 0 Then _dictionaryGranulometry.Add("PercentualeGhiaia", PercentGravel)
            If _dictionaryGranulometry.Count > 1 Then _dictionaryProprieta.Add("Granulometria", _dictionaryGranulometry)

            ' Aggiunta delle proprieta LL e PL
            Dim _dictionaryLimit As New Dictionary(Of String, Object)
            If PIindex > 0 Then _dictionaryLimit.Add(TextDecoder.Decode("", 59036), PIindex)
            If LLlimit > 0 Then _dictionaryLimit.Add("LL", LLlimit)
            If PLlimit > 0 Then _dictionaryLimit.Add("PL", PLlimit)
            If MC > 0 Then _dictionaryLimit.Add("MC", MC)
            If _dictionaryLimit.Count > 1 Then _dictionaryProprieta.Add("ProprietaLimiti", _dictionaryLimit)


            If _dictionaryProprieta.Count > 1 Then _dictionarySoil.Add("ProprietaGeotecniche", _dictionaryProprieta)

            ' Aggiunta delle proprietà roccia
            If SoilType = MODsoils.SoilType.ROCK2 Or SoilType = MODsoils.SoilType.ROCK1 Then 'se è roccia

                ' Aggiunta delle proprietà roccia
                Dim _DictionaryPropRoccia As New Dictionary(Of String, Object) From {
                {"RockType", RockExactType},
                {"RockTypeName", GetRockTypeName(RockExactType)},
                {"RockQuality", RockQuality},
                {"RQD", RQD},
                {"REC", REC},
                {"Qu", RockQu},
                {"Krm", Krm},
                {"JointsOpen", Rock_JointsOpen}
                }

                ' For rock layers, every entry of the initializer above is always written, even
                ' when zero. Joint spacing and thickness are the only optional entries.
                If RockJoint_Spacing > 0 Then _DictionaryPropRoccia.Add("JointsSpacing", RockJoint_Spacing)
                If RockJoint_Thickness > 0 Then _DictionaryPropRoccia.Add("JointsThickness", RockJoint_Thickness)

                ' MC is also written to the limits dictionary when positive, so a rock layer with
                ' a moisture content reports it in both groups.
                If MC > 0 Then _DictionaryPropRoccia.Add("MC", MC)

                'Other Rock Properties
                If RockStrengthModel > 1 Then
                    ' Strength-model parameters are added only when RockStrengthModel is above 1.
                    ' They are nested under RockStrengthParameter inside the Rock group.
                    Dim _DictionaryRockType As New Dictionary(Of String, Object)
                    _DictionaryRockType.Add("Model", RockStrengthModel)
                    _DictionaryRockType.Add("GSI", GeologicalStrengthIndex)
                    _DictionaryRockType.Add("Dhb", HoekBrownDisturbance)
                    _DictionaryRockType.Add("sci", IntactStrength)
                    _DictionaryRockType.Add("mi", HoekBrownMi)
                    _DictionaryRockType.Add("Hook-Brown_c", DilationAngle)
                    _DictionaryRockType.Add("Hook-Brown_Fr", FactorJ)
                    _DictionaryPropRoccia.Add("RockStrengthParameter", _DictionaryRockType)
                End If

                ' The Rock group exists only when SoilType is ROCK1 or ROCK2.
                _dictionarySoil.Add("Rock", _DictionaryPropRoccia)
            End If

            'Aggiunta delle proprietà per l'interfaccia e thin layers
            Dim _dictionaryBondProperties As New Dictionary(Of String, Double)
            If Bond > 0 Then _dictionaryBondProperties.Add("RockQuality", Bond)
            If BondNails > 0 Then _dictionaryBondProperties.Add("BondNailsGrout", BondNails)
            If BondConcreteWalls > 0 Then _dictionaryBondProperties.Add("BondConcrete", BondConcreteWalls)
            If _dictionaryBondProperties.Count > 1 Then _dictionarySoil.Add("BondData", _dictionaryBondProperties)

            'Aggiunta delle proprietà per le variazioni
            If UseInVariation = True Then
                ' Variation data is written only when UseInVariation is set. Each VAR_ flag then
                ' adds a child keyed by the same name the property uses in DrainedData or
                ' ElasticData (Fr, c', Su, E), holding its STD, LimmD and LimmU values.
                Dim _dictionaryVariationProperties As New Dictionary(Of String, Object)

                If VAR_FR = True Then
                    ' Each block declares its own dictionary inside its If, so every property gets
                    ' a fresh instance. Sharing one instance would make all the variation entries
                    ' point at the same values.
                    Dim _dictionaryStdPars As New Dictionary(Of String, Double)
                    _dictionaryStdPars.Add("STD", STD_Fr)
                    _dictionaryStdPars.Add("LimmD", LIMmD_Fr)
                    _dictionaryStdPars.Add("LimmU", LIMmU_Fr)
                    _dictionaryVariationProperties.Add("Fr", _dictionaryStdPars)
                End If

                If VAR_C = True Then
                    Dim _dictionaryStdPars As New Dictionary(Of String, Double)
                    _dictionaryStdPars.Add("STD", STD_c)
                    _dictionaryStdPars.Add("LimmD", LIMmD_c)
                    _dictionaryStdPars.Add("LimmU", LIMmU_c)
                    _dictionaryVariationProperties.Add("c'", _dictionaryStdPars)
                End If

                If VAR_Su = True Then
                    Dim _dictionaryStdPars As New Dictionary(Of String, Double)
                    _dictionaryStdPars.Add("STD", STD_Su)
                    _dictionaryStdPars.Add("LimmD", LIMmD_Su)
                    _dictionaryStdPars.Add("LimmU", LIMmU_Su)
                    _dictionaryVariationProperties.Add("Su", _dictionaryStdPars)
                End If

                If VAR_E = True Then
                    Dim _dictionaryStdPars As New Dictionary(Of String, Double)
                    _dictionaryStdPars.Add("STD", STD_E)
                    _dictionaryStdPars.Add("LimmD", LIMmD_E)
                    _dictionaryStdPars.Add("LimmU", LIMmU_E)
                    _dictionaryVariationProperties.Add("E", _dictionaryStdPars)
                End If

                If _dictionaryVariationProperties.Count > 1 Then _dictionarySoil.Add("VariationProperties", _dictionaryVariationProperties)

            End If

            ' The caller receives the root dictionary. The child dictionaries inside it are the
            ' objects built above, not copies.
            Return _dictionarySoil

        End Function
    End Class
End Module
