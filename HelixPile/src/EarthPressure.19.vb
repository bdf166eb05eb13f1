Imports System.Security
Imports DevExpress.XtraReports.UI

Partial Module EarthPressure


    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Writes the layer as one XML element: the caller's id becomes an attribute, and each
        ''' property becomes its own child element. The caller owns the writer and must have it
        ''' positioned where an element is allowed. This method neither flushes nor closes the
        ''' writer. Although w is passed ByRef, the method only writes through it and never assigns
        ''' it, so the caller's variable still refers to the same writer afterwards.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, id As String)

            ' Opens the layer's wrapper element. Every later call nests inside it until the single
            ' WriteEndElement at the bottom, so an exception from any write in between leaves this
            ' element open in the output.
            w.WriteStartElement(TextDecoder.Decode("", 59250))

            ' The id attribute has to be written right after the start element and before the
            ' first child. XmlWriter refuses attributes once element content has begun, so moving
            ' this line below any WriteElementString would raise an InvalidOperationException.
            w.WriteAttributeString(TextDecoder.Decode("", 57962), id)
            ' Each emitted tag depends only on what TextDecoder.Decode returns for its arguments,
            ' never on the property name. Renaming a property leaves the XML unchanged, and the
            ' elements appear in exactly the order of these calls.
            w.WriteElementString(TextDecoder.Decode("", 61755), Name)
            w.WriteElementString(TextDecoder.Decode("", 61779), Description)
            w.WriteElementString(TextDecoder.Decode("", 60984), DatabaseID)
            w.WriteElementString(TextDecoder.Decode("", 58601), ProjectID)
            w.WriteElementString(TextDecoder.Decode("", 62043), SoilType)
            ' Any value that is not already a String reaches WriteElementString through Visual
            ' Basic's implicit conversion to String, which formats numbers with the current
            ' culture. If this property is a Double, a value of 32.5 is written as 32,5 on a
            ' machine whose decimal separator is a comma.
            w.WriteElementString(TextDecoder.Decode("", 62851), FrictionAngle)
            w.WriteElementString(TextDecoder.Decode("", 60646), FRu)
            w.WriteElementString(TextDecoder.Decode("", 60053), yAngle)
            w.WriteElementString(TextDecoder.Decode("", 62692), Cohesion)
            w.WriteElementString(TextDecoder.Decode("", 62586), UndrainedShearStrength)
            w.WriteElementString(TextDecoder.Decode("", 63160), UnitWeightTotal)
            w.WriteElementString(TextDecoder.Decode("", 59683), UnitWeightDry)


            ' If a flag is Boolean, the same implicit conversion writes it as the text True or
            ' False.
            w.WriteElementString(TextDecoder.Decode("", 60192), UseInVariation)
            ' The colour is stored as the single signed 32-bit integer returned by ToArgb, which
            ' packs the alpha, red, green and blue bytes. Opaque red (alpha 255, red 255, green 0,
            ' blue 0) is 0xFFFF0000, which prints as -65536, so negative numbers are normal in
            ' this element.
            w.WriteElementString(TextDecoder.Decode("", 58710), Color.ToArgb)

            w.WriteElementString(TextDecoder.Decode("", 62787), ShearStiffnessX)
            w.WriteElementString(TextDecoder.Decode("", 63406), ShearStiffnessZ)


            ' The three model entries are written independently. No choice among them is made
            ' here, so each is stored exactly as currently held, including an empty user-defined
            ' name.
            w.WriteElementString(TextDecoder.Decode("", 61060), Model)
            w.WriteElementString(TextDecoder.Decode("", 57436), userDefinedFEMmodel) 'user defined name, or leave empty
            w.WriteElementString(TextDecoder.Decode("", 61724), FEMmodel) 'for ETABS output

            ' Both drainage flags are stored, rather than one being derived from the other, so a
            ' layer that has both or neither set is saved that way too.
            w.WriteElementString(TextDecoder.Decode("", 62924), IsDrained)
            w.WriteElementString(TextDecoder.Decode("", 59360), IsUndrained)

            ' The stiffness block starts here: index, moduli, exponent, Poisson ratios and
            ' reference pressure. Each is written as its current property value, with no unit
            ' conversion in this method.
            w.WriteElementString(TextDecoder.Decode("", 59273), FemModelIndex)
            w.WriteElementString(TextDecoder.Decode("", 59060), ElasticModulus) 'normally this value is calculated as E_MPa = E*PaAtm
            w.WriteElementString(TextDecoder.Decode("", 59031), Eu)
            w.WriteElementString(TextDecoder.Decode("", 59037), ModulusExponent)
            w.WriteElementString(TextDecoder.Decode("", 59097), PoissonRatio)
            w.WriteElementString(TextDecoder.Decode("", 60254), PoissonRatioUnload)
            w.WriteElementString(TextDecoder.Decode("", 61848), Pref)

            ' The consolidation values are grouped here. Each is a separate element, so inserting
            ' a new one only adds an element and leaves the other tags untouched.
            w.WriteElementString(TextDecoder.Decode("", 60257), Eoed)
            w.WriteElementString(TextDecoder.Decode("", 62823), Cv)
            w.WriteElementString(TextDecoder.Decode("", 61286), Ch)
            w.WriteElementString(TextDecoder.Decode("", 58374), Cc)
            w.WriteElementString(TextDecoder.Decode("", 57851), Cr)
            w.WriteElementString(TextDecoder.Decode("", 59296), InitialVoidRatio)

            w.WriteElementString(TextDecoder.Decode("", 62341), kReese)
            w.WriteElementString(TextDecoder.Decode("", 58998), e50)

            w.WriteElementString(TextDecoder.Decode("", 61334), InterfaceFriction)
            w.WriteElementString(TextDecoder.Decode("", 61860), SpringType)
            '-----spring option----
            '============================================================
            'P-Y SAND/CLAY Model
            '============================================================
            w.WriteElementString(TextDecoder.Decode("", 57929), NormalisedOcr)
            ' Only stored values are written. The relations in the trailing comments are not
            ' evaluated here, so a property that was edited without being recomputed is saved with
            ' its edited value.
            w.WriteElementString(TextDecoder.Decode("", 62753), KoNormallyConsolidated) '=1-SinPhi
            w.WriteElementString(TextDecoder.Decode("", 62502), ActiveCoefficientCv) 'Ka=tan(45-phi/2)^2
            w.WriteElementString(TextDecoder.Decode("", 58452), PassiveCoefficientCv) 'Kp=tan(45+phi/2)^2

            ' The Rankine coefficients are saved separately from the constant-volume Ka and Kp
            ' above, so both sets are kept even when they differ.
            w.WriteElementString(TextDecoder.Decode("", 58213), RankineActiveCoefficient)
            w.WriteElementString(TextDecoder.Decode("", 61441), RankinePassiveCoefficient)
            w.WriteElementString(TextDecoder.Decode("", 57471), Kwu) 'Winkler parameter for undrained condition
            w.WriteElementString(TextDecoder.Decode("", 61514), EurRatio)

            w.WriteElementString(TextDecoder.Decode("", 59802), SimpleClayType)

            w.WriteElementString(TextDecoder.Decode("", 57429), Coefv)
            w.WriteElementString(TextDecoder.Decode("", 59592), Coefh)

            ' Pa is written into every layer element, so each saved layer carries its own
            ' atmospheric pressure value next to the properties expressed relative to it.
            w.WriteElementString(TextDecoder.Decode("", 63694), Pa) 'kPa, atmospheric pressure
            w.WriteElementString(TextDecoder.Decode("", 58619), KurRatio)
            w.WriteElementString(TextDecoder.Decode("", 60831), nSPT) 'SPT CORRECTED
            '============================================================================================
            w.WriteElementString(TextDecoder.Decode("", 62433), qC)
            w.WriteElementString(TextDecoder.Decode("", 60263), qS)
            w.WriteElementString(TextDecoder.Decode("", 61357), qNK) 'Nk

            ' Bounds are written without range checks, so a minimum larger than its maximum is
            ' saved unchanged.
            w.WriteElementString(TextDecoder.Decode("", 61939), nSPTmin)
            w.WriteElementString(TextDecoder.Decode("", 61924), nSPTmax)
            w.WriteElementString(TextDecoder.Decode("", 57649), MinSh)
            w.WriteElementString(TextDecoder.Decode("", 58658), MinK)

            ' The STD_, LIMm and VAR_ groups are written whatever value UseInVariation holds, so
            ' these variation settings are kept in the file even when the flag is off.
            w.WriteElementString(TextDecoder.Decode("", 63409), STD_Fr)
            w.WriteElementString(TextDecoder.Decode("", 60985), STD_c)
            w.WriteElementString(TextDecoder.Decode("", 62516), STD_Su)
            w.WriteElementString(TextDecoder.Decode("", 61713), STD_E)
            w.WriteElementString(TextDecoder.Decode("", 57581), STD_mE)
            w.WriteElementString(TextDecoder.Decode("", 63100), STD_K)
            w.WriteElementString(TextDecoder.Decode("", 59074), STD_Rur)

            w.WriteElementString(TextDecoder.Decode("", 59230), LIMmD_Fr)
            w.WriteElementString(TextDecoder.Decode("", 60040), LIMmU_Fr)
            w.WriteElementString(TextDecoder.Decode("", 57359), LIMmD_c)
            w.WriteElementString(TextDecoder.Decode("", 59317), LIMmU_Su)
            w.WriteElementString(TextDecoder.Decode("", 58926), LIMmD_Su)
            w.WriteElementString(TextDecoder.Decode("", 59718), LIMmU_Su)
            w.WriteElementString(TextDecoder.Decode("", 61949), LIMmD_E)
            w.WriteElementString(TextDecoder.Decode("", 57718), LIMmU_E)
            w.WriteElementString(TextDecoder.Decode("", 63592), LIMmD_K)
            w.WriteElementString(TextDecoder.Decode("", 62013), LIMmU_K)
            w.WriteElementString(TextDecoder.Decode("", 57911), LIMmD_mE)
            w.WriteElementString(TextDecoder.Decode("", 60421), LIMmU_mE)
            w.WriteElementString(TextDecoder.Decode("", 61683), LIMmL_Rur) 'limite inferiore
            w.WriteElementString(TextDecoder.Decode("", 60447), LIMmD_Rur) 'default limiti prefissati
            w.WriteElementString(TextDecoder.Decode("", 61143), LIMmU_Rur) 'default limiti prefissati

            w.WriteElementString(TextDecoder.Decode("", 60656), VAR_FR) 'variazione angolo di attrito
            w.WriteElementString(TextDecoder.Decode("", 58105), VAR_C)
            w.WriteElementString(TextDecoder.Decode("", 61800), VAR_Su)
            w.WriteElementString(TextDecoder.Decode("", 62126), VAR_E) 'variazione E
            w.WriteElementString(TextDecoder.Decode("", 63343), VAR_K)
            w.WriteElementString(TextDecoder.Decode("", 63463), VAR_mE)
            w.WriteElementString(TextDecoder.Decode("", 57871), VAR_Rur)

            w.WriteElementString(TextDecoder.Decode("", 58029), Use_Percentages)
            w.WriteElementString(TextDecoder.Decode("", 59567), Bond)
            w.WriteElementString(TextDecoder.Decode("", 61800), UseParatieResistance)

            '-------------------------------------------------------------------
            'PILE DRIVABILITY
            '-------------------------------------------------------------------
            w.WriteElementString(TextDecoder.Decode("", 57968), N60)
            w.WriteElementString(TextDecoder.Decode("", 62799), D50)
            w.WriteElementString(TextDecoder.Decode("", 59589), DR)

            '------------
            'overburden
            '------------
            w.WriteElementString(TextDecoder.Decode("", 59604), SVeff)
            ' Effective and total vertical stress are both stored, rather than one being
            ' recomputed from the other, so the file keeps whichever pair the layer currently
            ' holds.
            w.WriteElementString(TextDecoder.Decode("", 58716), SVtot)
            w.WriteElementString(TextDecoder.Decode("", 60919), PIindex)
            w.WriteElementString(TextDecoder.Decode("", 60099), ConstantVolumeFrictionAngle)
            w.WriteElementString(TextDecoder.Decode("", 60109), FRpeak)
            w.WriteElementString(TextDecoder.Decode("", 60467), OCR)
            w.WriteElementString(TextDecoder.Decode("", 62067), nHammer)
            w.WriteElementString(TextDecoder.Decode("", 57575), PL)
            w.WriteElementString(TextDecoder.Decode("", 61840), Ks_Nails)
            w.WriteElementString(TextDecoder.Decode("", 57670), BondNails)
            w.WriteElementString(TextDecoder.Decode("", 59163), D10)
            w.WriteElementString(TextDecoder.Decode("", 61199), D30)
            w.WriteElementString(TextDecoder.Decode("", 58833), D60)
            w.WriteElementString(TextDecoder.Decode("", 59770), Cu)
            w.WriteElementString(TextDecoder.Decode("", 62336), Ccc)
            w.WriteElementString(TextDecoder.Decode("", 57477), eVoid)
            w.WriteElementString(TextDecoder.Decode("", 58277), gSolids)
            w.WriteElementString(TextDecoder.Decode("", 62664), LLlimit)
            w.WriteElementString(TextDecoder.Decode("", 62961), PLlimit)
            w.WriteElementString(TextDecoder.Decode("", 61653), BondConcreteWalls)
            w.WriteElementString(TextDecoder.Decode("", 60275), pPRES_DRY)
            w.WriteElementString(TextDecoder.Decode("", 62734), pPRES_WET)
            ' The clay stress-slope option is stored as a flag plus its start value and slope
            ' factor. All three are written whether or not the flag is set.
            w.WriteElementString(TextDecoder.Decode("", 60425), UseClaySVEslope)
            w.WriteElementString(TextDecoder.Decode("", 58607), SuStart)
            w.WriteElementString(TextDecoder.Decode("", 60395), fClaySVEslope)
            w.WriteElementString(TextDecoder.Decode("", 58525), RelativeFactorHS)
            w.WriteElementString(TextDecoder.Decode("", 62986), ShearModulusG0)
            w.WriteElementString(TextDecoder.Decode("", 62609), Gamma70)
            w.WriteElementString(TextDecoder.Decode("", 60296), PYmodel)
            w.WriteElementString(TextDecoder.Decode("", 58440), PercentFines)
            w.WriteElementString(TextDecoder.Decode("", 62101), WellGradedPercent)
            w.WriteElementString(TextDecoder.Decode("", 61357), RatioErock_Side)
            w.WriteElementString(TextDecoder.Decode("", 62288), RockQu)
            w.WriteElementString(TextDecoder.Decode("", 60872), RQD)
            w.WriteElementString(TextDecoder.Decode("", 60361), Rock_JointsOpen)
            ' The strain-softening inputs (flag, residual ratio, peak and residual strains) are
            ' written unconditionally, like every other option group in this method.
            w.WriteElementString(TextDecoder.Decode("", 57437), UseStrainSoftening)
            w.WriteElementString(TextDecoder.Decode("", 58928), RatioResidualReduce)
            w.WriteElementString(TextDecoder.Decode("", 62353), ePeak)
            w.WriteElementString(TextDecoder.Decode("", 57393), eResidual)
            w.WriteElementString(TextDecoder.Decode("", 59212), qBearingULT)
            w.WriteElementString(TextDecoder.Decode("", 57850), eRF)
            w.WriteElementString(TextDecoder.Decode("", 58472), rF)
            w.WriteElementString(TextDecoder.Decode("", 59682), Krm)
            w.WriteElementString(TextDecoder.Decode("", 63498), SandCharacter)
            w.WriteElementString(TextDecoder.Decode("", 58158), KnownSoilType)
            'Rock Mass Strength
            w.WriteElementString(TextDecoder.Decode("", 61487), RockStrengthModel)
            '-------------------------------------------------------------------------------
            w.WriteElementString(TextDecoder.Decode("", 59789), GeologicalStrengthIndex)
            w.WriteElementString(TextDecoder.Decode("", 60053), yAngle)
            '-------------------------------------------------------------------------------
            w.WriteElementString(TextDecoder.Decode("", 61288), HoekBrownMi)
            w.WriteElementString(TextDecoder.Decode("", 62408), HoekBrownDisturbance)
            '-------------------------------------------------------------------------------
            w.WriteElementString(TextDecoder.Decode("", 61041), IntactStrength)

            w.WriteElementString(TextDecoder.Decode("", 59276), DilationAngle)
            w.WriteElementString(TextDecoder.Decode("", 61165), FactorJ)
            ' The descriptive text fields come last. XmlWriter escapes reserved characters such as
            ' < and & in element values, so free text is written as entities rather than as
            ' markup.
            w.WriteElementString(TextDecoder.Decode("", 62970), SoilDescriptionFHWADFLT2) 'CONTIENE COLORE+TEXTURA+STRUTTURA
            w.WriteElementString(TextDecoder.Decode("", 58080), SoilPlasticityDescribe) 'VALUTARE LA PLASTICITA' DEL TERRENO SECONDO USCS
            w.WriteElementString(TextDecoder.Decode("", 60213), SoilDescriptionFHWADFLT2_FULL) 'DESCRIZIONE GENERALE
            w.WriteElementString(TextDecoder.Decode("", 57409), SoilDescriptionFHWADFLT2_Secondary) 'DESCRIPTION ON MATERIAL PHYSICAL PROPERTIES
            w.WriteElementString(TextDecoder.Decode("", 59583), USCS_Code)

            ' Closes the wrapper opened at the top. Without this call, the caller's next write
            ' would nest inside this layer's element instead of following it.
            w.WriteEndElement()

        End Sub

    End Class


End Module
