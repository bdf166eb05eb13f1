Partial Module MODsoils
    Partial Public Class Soil

        ''' <summary>
        ''' Shared, so one value serves every Soil instance. It starts at -1, and neither the
        ''' constructor nor Clone reads or changes it.
        ''' </summary>
        Public Shared NextSoilCounter As Integer = -1

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so code can read the name of a new Soil
        ''' before one is set. Clone copies the reference, which has no side effects because strings
        ''' are immutable.
        ''' </summary>
        Public Name As String = "" '120906
        Public Description As String = "" '120906
        ''' <summary>
        ''' An integer code with no range check in this class. For the SoilLayer2 record,
        ''' ReadSoilFromXML sets 0 for sand, 1 for clay, 2 for silt and 5 for rock from its Is
        ''' flags; a Soil stores whatever value it is given.
        ''' </summary>
        Public SoilType As Integer
        Public PYmodel As Integer
        ''' <summary>
        ''' ReadSoilFromXML reads elements with the same short names (FR, c, Su, gt, gd), but it
        ''' stores them in SoilLayer2 under FrictionAngle, Cohesion, UndrainedShearStrength,
        ''' UnitWeightTotal and UnitWeightDry.
        ''' </summary>
        Public FR As Double
        Public yAngle As Double
        Public c As Double
        Public Su As Double
        Public gt As Double
        Public gd As Double

        ''' <summary>
        ''' Unlike every other Boolean field in the class, this one starts True. Clone copies the
        ''' current value, so a clone of an untouched Soil also holds True.
        ''' </summary>
        Public UseInVariation As Boolean = True
        ''' <summary>
        ''' Has no initializer, so a new Soil holds the structure default, which equals Color.Empty,
        ''' until a color is assigned.
        ''' </summary>
        Public Color As System.Drawing.Color
        ''' <summary>
        ''' One statement declares both fields as Double, and each starts at 0. For the layer
        ''' record, ReadSoilFromXML fills ShearStiffnessX and ShearStiffnessZ from elements named Kx
        ''' and Kz.
        ''' </summary>
        Public Kx, Kz As Double

        'Rock Parameters
        Public RockQu As Double
        ''' <summary>
        ''' These fields start at 0 or False. When the file lacks them, ReadSoilFromXML gives a
        ''' layer RockQu 0, RockDoNotUseQu False, RQD 0 and Krm 0.0005. Of those four fields, a bare
        ''' Soil therefore differs from such a layer only in Krm.
        ''' </summary>
        Public RockDoNotUseQu As Boolean
        Public RQD As Double
        Public Krm As Double
        Public Rock_JointsOpen As Boolean

        'FEM PARAMETERS
        Public Model As Integer
        ''' <summary>
        ''' These are two separate flags, and Clone copies each one. Nothing in this class stops
        ''' both from being True or both from being False.
        ''' </summary>
        Public IsDrained As Boolean
        Public IsUndrained As Boolean
        ''' <summary>
        ''' E, Eu, m, v and vur all start at 0, so this class supplies no default stiffness or
        ''' Poisson ratio.
        ''' </summary>
        Public E As Double
        Public Eu As Double
        Public m As Double
        Public v As Double
        Public vur As Double
        Public Pref As Double
        Public Eoed As Double

        'PILE PARAMETERS
        Public Cv As Double
        Public Ch As Double
        Public Cc As Double
        Public Cr As Double
        Public e0 As Double
        ''' <summary>
        ''' Both start at 0 and stay there here. The layer reader, by contrast, replaces a zero e50
        ''' with 0.03 for clay, and a zero kReese with a unit-dependent value for types other than
        ''' clay and rock.
        ''' </summary>
        Public kReese As Double
        Public e50 As Double
        Public f As Double
        Public SpringType As Integer
        Public nOCR As Double
        Public KoNC As Double
        Public KaCV As Double
        Public KpCV As Double
        Public KaP As Double
        Public KpP As Double
        Public Kwu As Double
        ''' <summary>
        ''' Starts at 0. ReadSoilFromXML turns a missing layer ratio, or one at or below zero, into
        ''' 3. This class applies no such fallback, and Clone copies 0 unchanged.
        ''' </summary>
        Public rEur As Double
        Public SimpleClayType As Integer
        Public Coefv As Double 'Defined as Qfs=SimpleCoefh*(SimpleCoefV + Sig'Vj)
        Public Coefh As Double
        Public Pa As Double
        ''' <summary>
        ''' Clone assigns none of the fields declared from rkur through Use_Percentages. A clone
        ''' therefore holds 0 or False in rkur, qC, qS, qNK, MinSh, MinK and in each STD_, LIMm and
        ''' VAR_ field.
        ''' </summary>
        Public rkur As Double
        Public qC As Double
        Public qS As Double
        Public qNK As Double
        Public MinSh As Double
        Public MinK As Double
        ''' <summary>
        ''' The seven STD_ fields, the LIMmD_/LIMmU_ pairs and the seven VAR_ flags cover the same
        ''' quantities by suffix: Fr, c, Su, E, mE, K and Rur. Rur also has a third limit,
        ''' LIMmL_Rur.
        ''' </summary>
        Public STD_Fr As Double
        Public STD_c As Double
        Public STD_Su As Double
        Public STD_E As Double
        Public STD_mE As Double
        Public STD_K As Double
        Public STD_Rur As Double
        Public LIMmD_Fr As Double
        Public LIMmU_Fr As Double
        Public LIMmD_c As Double
        Public LIMmU_c As Double
        Public LIMmD_Su As Double
        Public LIMmU_Su As Double
        Public LIMmD_E As Double
        Public LIMmU_E As Double
        Public LIMmD_K As Double
        Public LIMmU_K As Double
        Public LIMmD_mE As Double
        Public LIMmU_mE As Double
        Public LIMmL_Rur As Double
        Public LIMmD_Rur As Double
        Public LIMmU_Rur As Double
        ''' <summary>
        ''' Every VAR_ flag starts False, so no quantity is marked as variable until one is set.
        ''' </summary>
        Public VAR_FR As Boolean
        Public VAR_C As Boolean
        Public VAR_Su As Boolean
        Public VAR_E As Boolean
        Public VAR_K As Boolean
        Public VAR_mE As Boolean
        Public VAR_Rur As Boolean
        Public Use_Percentages As Boolean
        ''' <summary>
        ''' Bond and UseParatieResistance start at 0 and False. Clone copies both of them, unlike
        ''' the statistics fields above them.
        ''' </summary>
        Public Bond As Double
        Public UseParatieResistance As Boolean

        'NEW/FHWA based IGMs
        Public N60 As Double
        ''' <summary>
        ''' N60 and nSPT are stored side by side, and this class never derives one from the other.
        ''' </summary>
        Public nSPT As Double
        Public D50 As Double
        Public DR As Double
        Public SVeff As Double
        Public SVtot As Double
        Public PIindex As Double
        Public FRcv As Double
        Public FRpeak As Double
        Public OCR As Double
        ''' <summary>
        ''' Like the other fields in this group, nHammer starts at 0 and is copied by Clone.
        ''' </summary>
        Public nHammer As Double
        Public PL As Double

        ''' <summary>
        ''' Both nail fields start at 0. Clone copies them.
        ''' </summary>
        Public Ks_Nails As Double
        Public BondNails As Double

        ''' <summary>
        ''' D10, D30 and D60 are stored as given. Cu and Ccc sit beside them, but this class does
        ''' not compute them from these diameters.
        ''' </summary>
        Public D10 As Double
        Public D30 As Double
        Public D60 As Double
        Public Cu As Double
        Public Ccc As Double
        Public eVoid As Double
        Public gSolids As Double
        Public LLlimit As Double
        Public PLlimit As Double
        ''' <summary>
        ''' rF and eRF both start at 0 on a Soil. When the file lacks them, the layer reader presets
        ''' 0.9 and 4.0 instead.
        ''' </summary>
        Public rF As Double
        Public eRF As Double
        Public qBearingULT As Double
        Public UseClaySVEslope As Boolean
        Public SuStart As Double
        Public fClaySVEslope As Double

        ''' <summary>
        ''' Both start at 0. The layer reader marks an absent value with -1, but on a Soil a 0 left
        ''' by the default cannot be told apart from a stored zero.
        ''' </summary>
        Public PercentFines As Double
        Public WellGradedPercent As Double

        ''' <summary>
        ''' Starts at 0 here. The layer reader defaults the same quantity to 0.25.
        ''' </summary>
        Public RatioErock_Side As Double

        ''' <summary>
        ''' Starts False. RatioResidualReduce, ePeak and eResidual start at 0 here, whereas the
        ''' layer reader presets them to 20, 1.5 and 4.
        ''' </summary>
        Public UseStrainSoftening As Boolean
        Public RatioResidualReduce As Double

        Public ePeak As Double
        Public eResidual As Double
        Public RockQuality As Integer
        Public RockType As Integer

        Public RockJoint_Thickness As Double
        Public RockJoint_Spacing As Double
        Public RockExactType As Integer
        Public PercentGravel As Double

        ''' <summary>
        ''' MC and REC start at 0, not at the -1 not-given marker that the layer reader uses.
        ''' </summary>
        Public MC As Double
        Public REC As Double

        ''' <summary>
        ''' -1 is kept unless an ID is assigned or copied by Clone with CopyDatabaseIDS.
        ''' </summary>
        Public DatabaseID As Integer = -1
        ''' <summary>
        ''' Starts at -1 like DatabaseID, and Clone treats it by the same rule: it is copied only
        ''' when CopyDatabaseIDS is True.
        ''' </summary>
        Public ProjectID As Integer = -1

        ''' <summary>
        ''' Holds one of the RockStrength_ constants below. Nothing in this class limits it to the
        ''' range 0 through 4.
        ''' </summary>
        Public RockStrengthModel As Integer
        ''' <summary>
        ''' Values for RockStrengthModel, whose default of 0 is RockStrength_C_PHI.
        ''' </summary>
        Public Const RockStrength_C_PHI As Integer = 0

        ''' <summary>
        ''' The Hoek-Brown variants take values 1 to 4 in order, so each one follows C_PHI at 0.
        ''' </summary>
        Public Const RockStrength_HoekBrown As Integer = 1
        Public Const RockStrength_HoekBrownGSI_1997 As Integer = 2
        Public Const RockStrength_HoekBrownGSI_2002 As Integer = 3
        Public Const RockStrength_HoekBrownGSI_2018 As Integer = 4

        Public FRu As Double

        ''' <summary>
        ''' GSI, Dhb, sci, mi, m_HB and s_HB all start at 0, and Clone copies all six of them.
        ''' </summary>
        Public GSI As Double
        Public Dhb As Double
        Public sci As Double
        Public mi As Double

        Public m_HB As Double
        Public s_HB As Double

        ''' <summary>
        ''' Starts False. Clone copies both this flag and FEMmodel, which starts at 0.
        ''' </summary>
        Public userDefinedFEMmodel As Boolean = False

        Public FEMmodel As Integer

        ''' <summary>
        ''' Defaults to undrainedType_B.
        ''' </summary>
        Public UnDrainedType As Integer = 1
        Public Const undrainedType_A As Integer = 0 'in this cases pore pressures are zero e.g., SAP analysis
        Public Const undrainedType_B As Integer = 1 'in this cases pore pressures are estimated from excess

        Public BondConcreteWalls As Double
        Public pPRES_DRY As Double
        Public pPRES_WET As Double

        ''' <summary>
        ''' One of only two Double fields with a non-zero initializer, the other being
        ''' AnisotropyRatio. A new Soil therefore holds 0.9 here, and Clone copies the current
        ''' value.
        ''' </summary>
        Public RFhs As Double = 0.9
        Public Go As Double
        Public g70 As Double

        ''' <summary>
        ''' The explicit initializer of 0 gives the same value the field would have without it. The
        ''' same holds for KnownSoilType.
        ''' </summary>
        Public SandCharacter As Integer = 0

        Public KnownSoilType As Integer = 0

        ' Strength Anisotropy
        Public AnisotropyModel As Integer = 0
        ''' <summary>
        ''' AnisotropyModel starts at 0, which is Anisotropy_Ignore. The other two values select the
        ''' ellipse or the discrete-layer mode.
        ''' </summary>
        Public Const Anisotropy_Ignore As Integer = 0
        Public Const Anisotropy_Ellipse As Integer = 1
        Public Const Anisotropy_Discrete As Integer = 2

        ''' <summary>
        ''' A ratio of 1 with an angle of 0 is the starting state of every new Soil, and of every
        ''' clone as well.
        ''' </summary>
        Public AnisotropyRatio As Double = 1
        Public AnisotropyAngle As Double = 0
        ''' <summary>
        ''' The initializer runs once per instance, so each Soil gets its own empty list. Assigning
        ''' another soil's list to this field would make both objects share one list.
        ''' </summary>
        Public AnistropyLayers As New List(Of StrengthAnisotropyLayer)

        ' Database FHWA
        Public SoilDescriptionFHWADFLT2 As Integer = 0
        ''' <summary>
        ''' These codes all start at 0. For SoilPlasticityDescribe, 0 equals SoilPlasticity_NA. The
        ''' layer reader fills the SoilLayer2 fields with these same names from elements with
        ''' matching names.
        ''' </summary>
        Public SoilPlasticityDescribe As Integer = 0
        Public SoilDescriptionFHWADFLT2_FULL As Integer = 0
        Public SoilDescriptionFHWADFLT2_Secondary As Integer = 0
        Public USCS_Code As Integer = 0
        ''' <summary>
        ''' ReadSoilFromXML reads no ASTMcode element, whereas it does read USCS_Code. Clone copies
        ''' both fields.
        ''' </summary>
        Public ASTMcode As Integer = 0

        ''' <summary>
        ''' Six consecutive codes, from 0 to 5, with NotDefined at 0.
        ''' </summary>
        Public Const SoilTypeFHWADFLT2_NotDefined As Integer = 0
        Public Const SoilTypeFHWADFLT2_Cohesive As Integer = 1
        Public Const SoilTypeFHWADFLT2_IntermediateGeomaterials As Integer = 2
        Public Const SoilTypeFHWADFLT2_NonCohesive As Integer = 3
        Public Const SoilTypeFHWADFLT2_Rock As Integer = 4
        Public Const SoilTypeFHWADFLT2_Variable As Integer = 5 'when database analysis is made and variable soil types oare encountered


        ''' <summary>
        ''' Plasticity values pair with the Code and Desc constants by suffix.
        ''' </summary>
        Public Const SoilPlasticity_NA As Integer = 0
        ''' <summary>
        ''' The integer, code and description constants share a suffix. For example,
        ''' SoilPlasticity_LP = 1 goes with "LP" and with "Low Plasticity (LL &lt; 50)".
        ''' </summary>
        Public Const SoilPlasticity_LP As Integer = 1
        Public Const SoilPlasticity_HP As Integer = 2
        Public Const SoilPlasticityCode_NA As String = "NA"
        Public Const SoilPlasticityCode_LP As String = "LP"
        Public Const SoilPlasticityCode_HP As String = "HP"

        Public Const SoilPlasticityDesc_NA As String = "Not Applicable"
        Public Const SoilPlasticityDesc_LP As String = "Low Plasticity (LL < 50)"
        Public Const SoilPlasticityDesc_HP As String = "High Plasticity (LL > 50)"


        ''' <summary>
        ''' Each primary value has a Code and a Desc constant below with the same suffix; keep the
        ''' three lists in step when adding an entry.
        ''' </summary>
        Public Const SoilDescriptionPrimary_UNK As Integer = 0
        ''' <summary>
        ''' The values run from 0 to 29 without gaps. After UNK they follow the alphabetical order
        ''' of their codes, so inserting a new entry in alphabetical order would shift every later
        ''' value.
        ''' </summary>
        Public Const SoilDescriptionPrimary_ASPH As Integer = 1
        Public Const SoilDescriptionPrimary_BAS As Integer = 2
        Public Const SoilDescriptionPrimary_CL As Integer = 3
        Public Const SoilDescriptionPrimary_CLGR As Integer = 4
        Public Const SoilDescriptionPrimary_CLSA As Integer = 5
        Public Const SoilDescriptionPrimary_CLSI As Integer = 6
        Public Const SoilDescriptionPrimary_CONC As Integer = 7
        Public Const SoilDescriptionPrimary_GR As Integer = 8
        Public Const SoilDescriptionPrimary_GRCL As Integer = 9
        Public Const SoilDescriptionPrimary_GRSA As Integer = 10
        Public Const SoilDescriptionPrimary_GRSI As Integer = 11
        Public Const SoilDescriptionPrimary_LMSTN As Integer = 12
        Public Const SoilDescriptionPrimary_NOSMP As Integer = 13
        Public Const SoilDescriptionPrimary_ORCL As Integer = 14
        Public Const SoilDescriptionPrimary_ORSI As Integer = 15
        Public Const SoilDescriptionPrimary_PT As Integer = 16
        Public Const SoilDescriptionPrimary_ROCK As Integer = 17
        Public Const SoilDescriptionPrimary_SA As Integer = 18
        Public Const SoilDescriptionPrimary_SACL As Integer = 19
        Public Const SoilDescriptionPrimary_SAGR As Integer = 20
        Public Const SoilDescriptionPrimary_SASI As Integer = 21
        Public Const SoilDescriptionPrimary_SASTN As Integer = 22
        Public Const SoilDescriptionPrimary_SI As Integer = 23
        Public Const SoilDescriptionPrimary_SICL As Integer = 24
        Public Const SoilDescriptionPrimary_SIGR As Integer = 25
        Public Const SoilDescriptionPrimary_SISA As Integer = 26
        Public Const SoilDescriptionPrimary_SISTN As Integer = 27
        Public Const SoilDescriptionPrimary_TRASH As Integer = 28
        Public Const SoilDescriptionPrimary_WROCK As Integer = 29

        ''' <summary>
        ''' Each code string equals its constant's suffix. For example, SoilDescriptionPrimary_CLSA
        ''' = 5 pairs with "CLSA" here and with "Clayey Sand" below.
        ''' </summary>
        Public Const SoilDescriptionPrimaryCode_UNK As String = "UNK"
        Public Const SoilDescriptionPrimaryCode_ASPH As String = "ASPH"
        Public Const SoilDescriptionPrimaryCode_BAS As String = "BAS"
        Public Const SoilDescriptionPrimaryCode_CL As String = "CL"
        Public Const SoilDescriptionPrimaryCode_CLGR As String = "CLGR"
        Public Const SoilDescriptionPrimaryCode_CLSA As String = "CLSA"
        Public Const SoilDescriptionPrimaryCode_CLSI As String = "CLSI"
        Public Const SoilDescriptionPrimaryCode_CONC As String = "CONC"
        Public Const SoilDescriptionPrimaryCode_GR As String = "GR"
        Public Const SoilDescriptionPrimaryCode_GRCL As String = "GRCL"
        Public Const SoilDescriptionPrimaryCode_GRSA As String = "GRSA"
        Public Const SoilDescriptionPrimaryCode_GRSI As String = "GRSI"
        Public Const SoilDescriptionPrimaryCode_LMSTN As String = "LMSTN"
        Public Const SoilDescriptionPrimaryCode_NOSMP As String = "NOSMP"
        Public Const SoilDescriptionPrimaryCode_ORCL As String = "ORCL"
        Public Const SoilDescriptionPrimaryCode_ORSI As String = "ORSI"
        Public Const SoilDescriptionPrimaryCode_PT As String = "PT"
        Public Const SoilDescriptionPrimaryCode_ROCK As String = "ROCK"
        Public Const SoilDescriptionPrimaryCode_SA As String = "SA"
        Public Const SoilDescriptionPrimaryCode_SACL As String = "SACL"
        Public Const SoilDescriptionPrimaryCode_SAGR As String = "SAGR"
        Public Const SoilDescriptionPrimaryCode_SASI As String = "SASI"
        Public Const SoilDescriptionPrimaryCode_SASTN As String = "SASTN"
        Public Const SoilDescriptionPrimaryCode_SI As String = "SI"
        Public Const SoilDescriptionPrimaryCode_SICL As String = "SICL"
        Public Const SoilDescriptionPrimaryCode_SIGR As String = "SIGR"
        Public Const SoilDescriptionPrimaryCode_SISA As String = "SISA"
        Public Const SoilDescriptionPrimaryCode_SISTN As String = "SISTN"
        Public Const SoilDescriptionPrimaryCode_TRASH As String = "TRASH"
        Public Const SoilDescriptionPrimaryCode_WROCK As String = "WROCK"

        ''' <summary>
        ''' These texts are the readable labels for the integer values above, matched to them by
        ''' suffix.
        ''' </summary>
        Public Const SoilDescriptionPrimaryDesc_UNK As String = "Unknown"
        Public Const SoilDescriptionPrimaryDesc_ASPH As String = "Asphalt"
        Public Const SoilDescriptionPrimaryDesc_BAS As String = "Basalt"
        Public Const SoilDescriptionPrimaryDesc_CL As String = "Clay"
        Public Const SoilDescriptionPrimaryDesc_CLGR As String = "Clayey Gravel"
        Public Const SoilDescriptionPrimaryDesc_CLSA As String = "Clayey Sand"
        Public Const SoilDescriptionPrimaryDesc_CLSI As String = "Clayey Silt"
        Public Const SoilDescriptionPrimaryDesc_CONC As String = "Concrete"
        Public Const SoilDescriptionPrimaryDesc_GR As String = "Gravel"
        Public Const SoilDescriptionPrimaryDesc_GRCL As String = "Gravelly Clay"
        Public Const SoilDescriptionPrimaryDesc_GRSA As String = "Gravelly Sand"
        Public Const SoilDescriptionPrimaryDesc_GRSI As String = "Gravelly Silt"
        Public Const SoilDescriptionPrimaryDesc_LMSTN As String = "Limestone"
        Public Const SoilDescriptionPrimaryDesc_NOSMP As String = "No Sample"
        Public Const SoilDescriptionPrimaryDesc_ORCL As String = "Organic Clay"
        Public Const SoilDescriptionPrimaryDesc_ORSI As String = "Organic Silt"
        Public Const SoilDescriptionPrimaryDesc_PT As String = "Peat"
        Public Const SoilDescriptionPrimaryDesc_ROCK As String = "Rock"
        Public Const SoilDescriptionPrimaryDesc_SA As String = "Sand"
        Public Const SoilDescriptionPrimaryDesc_SACL As String = "Sandy Clay"
        Public Const SoilDescriptionPrimaryDesc_SAGR As String = "Sandy Gravel"
        Public Const SoilDescriptionPrimaryDesc_SASI As String = "Sandy Silt"
        Public Const SoilDescriptionPrimaryDesc_SASTN As String = "Sandstone"
        Public Const SoilDescriptionPrimaryDesc_SI As String = "Silt"
        Public Const SoilDescriptionPrimaryDesc_SICL As String = "Silty Clay"
        Public Const SoilDescriptionPrimaryDesc_SIGR As String = "Silty Gravel"
        Public Const SoilDescriptionPrimaryDesc_SISA As String = "Silty Sand"
        Public Const SoilDescriptionPrimaryDesc_SISTN As String = "Siltstone"
        Public Const SoilDescriptionPrimaryDesc_TRASH As String = "Debris/Trash"
        Public Const SoilDescriptionPrimaryDesc_WROCK As String = "Weathered Rock"

        ''' <summary>
        ''' Keys match the SoilDescriptionSecondaryCode_ constants below. Lookups go by key, so the
        ''' listing order, with 1 before 0, carries no meaning.
        ''' </summary>
        Public Shared SoilDescriptionSecondaryTable As New Dictionary(Of Integer, (Code As String, Description As String)) From {
            {1, ("CEM", "Cemented")},
            {0, ("NA", "Not Applicable")},
            {2, ("WCL", "with Clay")},
            {3, ("WGR", "with Gravel")},
            {4, ("WOR", "with Organics")},
            {5, ("WSA", "with Sand")},
            {6, ("WSI", "with Silt")}
            }

#Region "SoilDescriptionSecondary_Constants"

        ''' <summary>
        ''' These values must stay equal to the keys of SoilDescriptionSecondaryTable.
        ''' </summary>
        Public Const SoilDescriptionSecondaryCode_NA As Integer = 0
        ''' <summary>
        ''' Example lookup: SoilDescriptionSecondaryTable(SoilDescriptionSecondaryCode_WSA) reads
        ''' key 5 and gives Code "WSA" and Description "with Sand". The Dictionary indexer throws
        ''' KeyNotFoundException for any key outside 0 to 6.
        ''' </summary>
        Public Const SoilDescriptionSecondaryCode_CEM As Integer = 1
        Public Const SoilDescriptionSecondaryCode_WCL As Integer = 2
        Public Const SoilDescriptionSecondaryCode_WGR As Integer = 3
        Public Const SoilDescriptionSecondaryCode_WOR As Integer = 4
        Public Const SoilDescriptionSecondaryCode_WSA As Integer = 5
        Public Const SoilDescriptionSecondaryCode_WSI As Integer = 6

#End Region


#Region "ASTM_CODES"

        ''' <summary>
        ''' Values for ASTMcode, whose default of 0 is ASTMcode_NotDefined.
        ''' </summary>
        Public Const ASTMcode_NotDefined As Integer = 0
        ''' <summary>
        ''' The values run from 1 to 66 without gaps, grouped by the leading group symbol, with the
        ''' "w_" variants following their base symbol.
        ''' </summary>
        Public Const ASTMcode_CH As Integer = 1
        Public Const ASTMcode_CH_w_gravel As Integer = 2
        Public Const ASTMcode_CH_w_sand As Integer = 3
        Public Const ASTMcode_CH_gravelly As Integer = 4
        Public Const ASTMcode_CH_gravelly_w_sand As Integer = 5
        Public Const ASTMcode_CH_sandy As Integer = 6
        Public Const ASTMcode_CH_sandy_w_gravel As Integer = 7
        Public Const ASTMcode_CL As Integer = 8
        Public Const ASTMcode_CL_w_gravel As Integer = 9
        Public Const ASTMcode_CL_w_sand As Integer = 10
        Public Const ASTMcode_CL_gravelly As Integer = 11
        Public Const ASTMcode_CL_gravelly_w_sand As Integer = 12
        Public Const ASTMcode_CL_sandy As Integer = 13
        Public Const ASTMcode_CL_sandy_w_gravel As Integer = 14
        Public Const ASTMcode_GC As Integer = 15
        Public Const ASTMcode_GC_w_sand As Integer = 16
        Public Const ASTMcode_GM As Integer = 17
        Public Const ASTMcode_GM_w_sand As Integer = 18
        Public Const ASTMcode_GP As Integer = 19
        Public Const ASTMcode_GP_w_sand As Integer = 20
        Public Const ASTMcode_GP_GC As Integer = 21
        Public Const ASTMcode_GP_GC_w_sand As Integer = 22
        Public Const ASTMcode_GP_GM As Integer = 23
        Public Const ASTMcode_GP_GM_w_sand As Integer = 24
        Public Const ASTMcode_GW As Integer = 25
        Public Const ASTMcode_GW_w_sand As Integer = 26
        Public Const ASTMcode_GW_GC As Integer = 27
        Public Const ASTMcode_GW_GC_w_sand As Integer = 28
        Public Const ASTMcode_GW_GM_w_silt As Integer = 29
        Public Const ASTMcode_GW_GM_w_silt_and_sand As Integer = 30
        Public Const ASTMcode_MH As Integer = 31
        Public Const ASTMcode_MH_w_gravel As Integer = 32
        Public Const ASTMcode_MH_w_sand As Integer = 33
        Public Const ASTMcode_MH_gravelly As Integer = 34
        Public Const ASTMcode_MH_gravelly_w_sand As Integer = 35
        Public Const ASTMcode_MH_sandy As Integer = 36
        Public Const ASTMcode_MH_sandy_w_gravel As Integer = 37
        Public Const ASTMcode_ML As Integer = 38
        Public Const ASTMcode_ML_w_gravel As Integer = 39
        Public Const ASTMcode_ML_w_sand As Integer = 40
        Public Const ASTMcode_ML_gravelly As Integer = 41
        Public Const ASTMcode_ML_gravelly_w_sand As Integer = 42
        Public Const ASTMcode_ML_sandy As Integer = 43
        Public Const ASTMcode_ML_sandy_w_gravel As Integer = 44
        Public Const ASTMcode_OL_OH As Integer = 45
        Public Const ASTMcode_OL_OH_w_gravel As Integer = 46
        Public Const ASTMcode_OL_OH_gravelly As Integer = 47
        Public Const ASTMcode_OL_OH_gravelly_w_sand As Integer = 48
        Public Const ASTMcode_OL_OH_sandy As Integer = 49
        Public Const ASTMcode_OL_OH_sandy_w_gravel As Integer = 50
        Public Const ASTMcode_SC As Integer = 51
        Public Const ASTMcode_SC_w_gravel As Integer = 52
        Public Const ASTMcode_SM As Integer = 53
        Public Const ASTMcode_SM_w_gravel As Integer = 54
        Public Const ASTMcode_SP As Integer = 55
        Public Const ASTMcode_SP_w_gravel As Integer = 56
        Public Const ASTMcode_SP_SC As Integer = 57
        Public Const ASTMcode_SP_SC_w_gravel As Integer = 58
        Public Const ASTMcode_SP_SM As Integer = 59
        Public Const ASTMcode_SP_SM_w_gravel As Integer = 60
        Public Const ASTMcode_SW As Integer = 61
        Public Const ASTMcode_SW_w_gravel As Integer = 62
        Public Const ASTMcode_SW_SC As Integer = 63
        Public Const ASTMcode_SW_SC_w_gravel As Integer = 64
        Public Const ASTMcode_SW_SM As Integer = 65
        Public Const ASTMcode_SW_SM_w_gravel As Integer = 66

#End Region

        ''' <summary>
        ''' Field initializers run before this empty body. So -1 IDs, True UseInVariation, 0.9 RFhs,
        ''' UnDrainedType 1, AnisotropyRatio 1 and a fresh list are already in place, including for
        ''' the object that Clone builds.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns a new Soil with each field assigned below copied. DatabaseID and ProjectID stay
        ''' at -1 unless CopyDatabaseIDS is set, so by default the copy carries no stored-record
        ''' IDs. Any field not assigned here keeps its declared default in the copy, so a new field
        ''' must be added here to survive cloning.
        ''' </summary>
        Public Function Clone(Optional ByVal CopyDatabaseIDS As Boolean = False) As Soil
            ' Building the copy through New means that any field Clone skips keeps its declared
            ' default, not the value from the source.
            Dim n As New Soil
            ' With the default False, the copy keeps -1 in both IDs. This lets it be stored as a
            ' separate record without reusing the source's IDs.
            If CopyDatabaseIDS Then
                n.DatabaseID = Me.DatabaseID
                n.ProjectID = Me.ProjectID
            End If

            ' Strings and value-type fields copy without any shared state, so changing the copy
            ' never alters the source through these fields.
            n.Name = Name
            n.Description = Description '120906
            n.SoilType = SoilType
            n.PYmodel = PYmodel
            n.FR = FR
            n.yAngle = yAngle
            n.c = c
            n.Su = Su
            n.gt = gt
            n.gd = gd
            n.UseInVariation = UseInVariation

            ' Color is a structure, so the copy holds its own value.
            n.Color = Color

            n.Kx = Kx
            n.Kz = Kz

            n.RockQu = RockQu
            n.RockDoNotUseQu = RockDoNotUseQu
            n.RQD = RQD
            n.Krm = Krm
            n.Rock_JointsOpen = Rock_JointsOpen

            n.Model = Model
            n.SpringType = SpringType

            n.IsDrained = IsDrained
            n.IsUndrained = IsUndrained

            ' E through Eoed are copied as they stand, so a zero in the source remains zero in the
            ' copy.
            n.E = E
            n.Eu = Eu
            n.m = m
            n.v = v
            n.vur = vur
            n.Pref = Pref
            n.Eoed = Eoed

            n.Cv = Cv
            n.Ch = Ch
            n.Cc = Cc
            n.Cr = Cr
            n.e0 = e0
            n.kReese = kReese
            n.e50 = e50
            n.f = f
            n.SpringType = SpringType
            n.nOCR = nOCR
            n.KoNC = KoNC

            n.KaCV = KaCV
            n.KpCV = KpCV
            n.KaP = KaP
            n.KpP = KpP
            n.Kwu = Kwu
            ' The ratio is copied as it stands. Unlike the layer reader, Clone does not turn a
            ' zero or negative value into 3.
            n.rEur = rEur
            n.SimpleClayType = SimpleClayType
            n.Coefv = Coefv
            n.Coefh = Coefh
            n.Pa = Pa

            n.Bond = Bond
            n.UseParatieResistance = UseParatieResistance

            n.N60 = N60
            n.nSPT = nSPT
            n.D50 = D50
            n.DR = DR
            n.SVeff = SVeff
            n.SVtot = SVtot
            n.PIindex = PIindex
            n.FRcv = FRcv
            n.FRpeak = FRpeak
            n.OCR = OCR
            n.nHammer = nHammer
            n.PL = PL

            n.Ks_Nails = Ks_Nails
            n.BondNails = BondNails

            n.D10 = D10
            n.D30 = D30
            n.D60 = D60
            n.Cu = Cu
            n.Ccc = Ccc
            n.eVoid = eVoid
            n.gSolids = gSolids
            n.LLlimit = LLlimit
            n.PLlimit = PLlimit

            n.rF = rF
            n.eRF = eRF
            n.qBearingULT = qBearingULT

            n.UseClaySVEslope = UseClaySVEslope
            n.SuStart = SuStart
            n.fClaySVEslope = fClaySVEslope

            n.PercentFines = PercentFines
            n.WellGradedPercent = WellGradedPercent

            n.RatioErock_Side = RatioErock_Side

            n.UseStrainSoftening = UseStrainSoftening
            n.RatioResidualReduce = RatioResidualReduce

            n.ePeak = ePeak
            n.eResidual = eResidual
            n.RockQuality = RockQuality
            n.RockType = RockType

            n.RockJoint_Thickness = RockJoint_Thickness
            n.RockJoint_Spacing = RockJoint_Spacing
            n.RockExactType = RockExactType
            n.PercentGravel = PercentGravel

            n.MC = MC
            n.REC = REC

            ' The rock-strength and Hoek-Brown inputs are copied together, so a clone keeps the
            ' same strength model along with its parameters.
            n.RockStrengthModel = RockStrengthModel
            n.FRu = FRu

            n.GSI = GSI
            n.Dhb = Dhb
            n.sci = sci
            n.mi = mi

            n.m_HB = m_HB
            n.s_HB = s_HB

            n.userDefinedFEMmodel = userDefinedFEMmodel

            n.FEMmodel = FEMmodel

            ' The undrained type is copied explicitly. Without this line, a clone would fall back
            ' to undrainedType_B whatever the source held.
            n.UnDrainedType = UnDrainedType

            n.BondConcreteWalls = BondConcreteWalls
            n.pPRES_DRY = pPRES_DRY
            n.pPRES_WET = pPRES_WET

            n.RFhs = RFhs
            n.Go = Go
            n.g70 = g70

            n.SandCharacter = SandCharacter

            n.KnownSoilType = KnownSoilType

            ' The FHWA, plasticity, USCS and ASTM codes all copy across, so a clone keeps the same
            ' classification as its source.
            n.SoilDescriptionFHWADFLT2 = SoilDescriptionFHWADFLT2
            n.SoilPlasticityDescribe = SoilPlasticityDescribe
            n.SoilDescriptionFHWADFLT2_FULL = SoilDescriptionFHWADFLT2_FULL
            n.SoilDescriptionFHWADFLT2_Secondary = SoilDescriptionFHWADFLT2_Secondary
            n.USCS_Code = USCS_Code
            n.ASTMcode = ASTMcode

            ' AnistropyLayers is not assigned, so the copy starts with its own empty list and
            ' never shares the layers of the original; AnisotropyModel, AnisotropyRatio and
            ' AnisotropyAngle also come back at 0, 1 and 0.
            Return n

        End Function


    End Class
End Module
