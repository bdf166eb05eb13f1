Option Explicit On
Imports System.Xml
Imports DeepEx
Imports ClipperLib
Partial Module MODsoils

    Public Sub WriteTimeHistoriesToXML(ByRef x As XmlWriter, ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        Dim m As Integer = TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
        ' Number is the upper index (Count - 1), not the count; an empty list writes -1 and no
        ' children.
        x.WriteElementString("Number", m)
        For I = 0 To m
            TimeHistoryMultiplierStore.TimeHistoryMultipliers(I).WriteToXML(x, I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub ReadTimeHistoriesFromXML(ByRef xL As XmlNode)
        ' Existing multipliers are dropped first. Each TimeHistory child adds one entry in
        ' document order, and the Number element is not consulted, so the list length equals the
        ' count of TimeHistory elements.
        TimeHistoryMultiplierStore.TimeHistoryMultipliers.Clear()
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "TimeHistory"
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Add(New timeHistoryMultiplier)
                    ' Last is the entry added on the line above, so each child fills its own new
                    ' multiplier.
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Last.ReadFromXML(x)
            End Select
        Next
    End Sub

    Public Sub WriteSoilsToXML(ByRef x As XmlWriter, ByRef s() As Soil, ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        ' GetUpperBound throws when s is Nothing; a zero-length array gives -1 and the loop body
        ' never runs.
        Dim m As Integer = s.GetUpperBound(0)
        ' Number is the upper index, not the count: three soils write 2 and an empty array writes
        ' -1. ReadSoilsFromXML sizes its array from this value, so it must stay the upper index.
        x.WriteElementString("Number", m)
        For I = 0 To m
            SoilToXML(x, s(I), I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub WriteSoilsToXML(ByRef x As XmlWriter, ByRef s As List(Of Soil), ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        Dim m As Integer = s.Count - 1
        ' Same upper-index rule as the array overload, so either reader accepts the output.
        x.WriteElementString("Number", m)
        For I = 0 To m
            SoilToXML(x, s(I), I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub ReadSoilsFromXML(ByRef xL As XmlNode, ByRef S() As Soil)

        ' S is reset first, so a node with no Number element leaves the caller with Nothing rather
        ' than soils from an earlier load.
        S = Nothing
        Dim I As Integer
        Dim M As Integer
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Number"
                    M = x.InnerText
                    ' Number holds the upper index, not the count, so ReDim S(M) makes M + 1 empty
                    ' slots, and a Number of -1 gives a zero-length array. ReDim drops anything
                    ' read before it, so Number must come before every Soil element, or S(I) below
                    ' is indexed on Nothing.
                    ReDim S(M)
                Case "Soil"
                    I = x.Attributes("ID").InnerText
                    ' The ID attribute picks the slot, so soils may appear in any order, but each
                    ' ID must lie between 0 and Number; an ID outside that range throws. The slot
                    ' passed in is still Nothing when this runs.
                    ReadSoilFromXML(x, S(I))
            End Select
        Next

    End Sub

    Public Sub ReadSoilsFromXML(ByRef xL As XmlNode, ByRef S As List(Of Soil))

        ' The list is emptied in place, so the caller keeps the same list object and any soils it
        ' held are dropped before reading.
        S.Clear()
        Dim I As Integer
        Dim M As Integer
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Number"
                    M = x.InnerText
                Case "Soil"
                    I = x.Attributes("ID").InnerText
                    S.Add(New Soil)
                    ' One entry is appended before S(I) is read, so this only lines up when Soil
                    ' elements appear in ID order starting at 0. The n-th Soil element, counting
                    ' from 0, must carry ID n, or its data lands in another entry or the index is
                    ' out of range.
                    ReadSoilFromXML(x, S(I))
            End Select
        Next

    End Sub

    Public Function Ko_MayneKullhawy_1982_Sands(ByRef OCR As Double, FR As Double, ByRef IsRAD As Boolean) As Double

        ' FR is ByVal, so the conversion to radians stays local and the caller's angle is
        ' untouched. OCR and IsRAD are ByRef but only read.
        If Not IsRAD Then FR *= Math.PI / 180
        ' FR is already in radians here, whatever IsRAD was.
        Dim Kp As Double = Rankine_Kp(FR, True)
        ' Ko = (1 - sin φ)·OCR^sin φ, capped at Kp. For φ = 30° and OCR = 4: 0.5 × 4^0.5 = 1.0.
        ' OCR = 1 reduces to 1 - sin φ. The cap matters only at high OCR; φ = 30° with OCR = 100
        ' gives 5.0 before it is applied.
        Return Math.Min((1 - Math.Sin(FR)) * OCR ^ Math.Sin(FR), Kp)

    End Function
    Public Function Ko_nOCR(ByRef MySL As Soil) As Double
        ' the soil at its own overconsolidation ratio
        Return Ko_nOCR(MySL, MySL.OCR)
    End Function

    Public Function Ko_nOCR(ByRef MySL As Soil, ByRef MyOCR As Double) As Double
        ' Ko = KoNC·OCR^nOCR. With KoNC = 0.5, nOCR = 0.5 and OCR = 4 the result is 1.0; OCR = 1
        ' returns KoNC unchanged. A negative OCR with a fractional nOCR gives NaN.
        Ko_nOCR = MySL.KoNC * MyOCR ^ MySL.nOCR
    End Function

    Public Function Estimate_IGM_FrictionAngle_FHWA_1999(ByRef N60 As Double, ByRef svi As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, IsDEg As Boolean) As Double

        ' ATMo is used as given for unit system 1 and rescaled for any higher system, so svi must
        ' be in the project's stress units for svi / ATMo to be dimensionless.
        Dim ATMo As Double = 2.12
        If MyI.UnitSystem > 1 Then
            ATMo *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
        End If

        ' tan φ = (N60 / (12.3 + 20.3·svi/ATMo))^0.34. For N60 = 30 and svi = ATMo: 30 / 32.6 =
        ' 0.920, raised to 0.34 gives 0.972, and atan gives 0.771 rad, about 44.2°. svi = 0 leaves
        ' a divisor of 12.3; a negative base, as from a negative N60, makes the power NaN.
        Estimate_IGM_FrictionAngle_FHWA_1999 = (N60 / (12.3 + 20.3 * svi / ATMo)) ^ 0.34

        ' The result of this line is in radians; it is converted only when IsDEg is set.
        Estimate_IGM_FrictionAngle_FHWA_1999 = Math.Atan(Estimate_IGM_FrictionAngle_FHWA_1999)
        If IsDEg Then Estimate_IGM_FrictionAngle_FHWA_1999 *= 180 / Math.PI

    End Function


    ''' <summary>
    ''' phiRAD must already be in radians; it is passed straight to Math.Sin.
    ''' </summary>
    Public Function Estimate_IGM_Koi_FHWA_1999(ByRef N60 As Double, ByRef svi As Double, ByVal phiRAD As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, IsDEg As Boolean) As Double

        ' Same unit rule as in Estimate_IGM_FrictionAngle_FHWA_1999: svi must be in the project's
        ' stress units.
        Dim ATMo As Double = 2.12
        If MyI.UnitSystem > 1 Then
            ATMo *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
        End If

        ' A zero or negative svi would divide by zero or raise a negative base, so 1 - sin φ is
        ' returned instead.
        If svi <= 0 Then Return (1 - Math.Sin(phiRAD))

        ' Ko = (1 - sin φ)·(0.2·ATMo·N60/svi)^sin φ. For φ = 30°, N60 = 20 and svi = ATMo: 0.2 ×
        ' 20 = 4, 4^0.5 = 2, times 0.5 gives 1.0. Unlike Ko_MayneKullhawy_1982_Sands, the result
        ' is not capped.
        Return (1 - Math.Sin(phiRAD)) * (0.2 * ATMo * N60 / svi) ^ Math.Sin(phiRAD)

    End Function

    ''' <summary>
    ''' SOIL CLASS DEFINITION
    ''' </summary>
    ''' <remarks>
    '''
    ''' The Soil Class includes all Soil Properties
    '''
    ''' </remarks>
    Partial Public Class Soil

        Public Shared NextSoilCounter As Integer = -1

        Public Name As String = "" '120906
        Public Description As String = "" '120906
        Public SoilType As Integer
        Public PYmodel As Integer
        Public FR As Double
        Public yAngle As Double
        Public c As Double
        Public Su As Double
        Public gt As Double
        Public gd As Double

        Public UseInVariation As Boolean = True
        Public Color As System.Drawing.Color
        Public Kx, Kz As Double

        'Rock Parameters
        Public RockQu As Double
        Public RockDoNotUseQu As Boolean
        Public RQD As Double
        Public Krm As Double
        Public Rock_JointsOpen As Boolean

        'FEM PARAMETERS
        Public Model As Integer
        Public IsDrained As Boolean
        Public IsUndrained As Boolean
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
        Public rEur As Double
        Public SimpleClayType As Integer
        Public Coefv As Double 'Defined as Qfs=SimpleCoefh*(SimpleCoefV + Sig'Vj)
        Public Coefh As Double
        Public Pa As Double
        Public rkur As Double
        Public qC As Double
        Public qS As Double
        Public qNK As Double
        Public MinSh As Double
        Public MinK As Double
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
        Public VAR_FR As Boolean
        Public VAR_C As Boolean
        Public VAR_Su As Boolean
        Public VAR_E As Boolean
        Public VAR_K As Boolean
        Public VAR_mE As Boolean
        Public VAR_Rur As Boolean
        Public Use_Percentages As Boolean
        Public Bond As Double
        Public UseParatieResistance As Boolean

        'NEW/FHWA based IGMs
        Public N60 As Double
        Public nSPT As Double
        Public D50 As Double
        Public DR As Double
        Public SVeff As Double
        Public SVtot As Double
        Public PIindex As Double
        Public FRcv As Double
        Public FRpeak As Double
        Public OCR As Double
        Public nHammer As Double
        Public PL As Double

        Public Ks_Nails As Double
        Public BondNails As Double

        Public D10 As Double
        Public D30 As Double
        Public D60 As Double
        Public Cu As Double
        Public Ccc As Double
        Public eVoid As Double
        Public gSolids As Double
        Public LLlimit As Double
        Public PLlimit As Double
        Public rF As Double
        Public eRF As Double
        Public qBearingULT As Double
        Public UseClaySVEslope As Boolean
        Public SuStart As Double
        Public fClaySVEslope As Double

        Public PercentFines As Double
        Public WellGradedPercent As Double

        Public RatioErock_Side As Double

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

        Public MC As Double
        Public REC As Double

        ''' <summary>
        ''' -1 is kept unless an ID is assigned or copied by Clone with CopyDatabaseIDS.
        ''' </summary>
        Public DatabaseID As Integer = -1
        Public ProjectID As Integer = -1

        Public RockStrengthModel As Integer
        ''' <summary>
        ''' Values for RockStrengthModel, whose default of 0 is RockStrength_C_PHI.
        ''' </summary>
        Public Const RockStrength_C_PHI As Integer = 0

        Public Const RockStrength_HoekBrown As Integer = 1
        Public Const RockStrength_HoekBrownGSI_1997 As Integer = 2
        Public Const RockStrength_HoekBrownGSI_2002 As Integer = 3
        Public Const RockStrength_HoekBrownGSI_2018 As Integer = 4

        Public FRu As Double

        Public GSI As Double
        Public Dhb As Double
        Public sci As Double
        Public mi As Double

        Public m_HB As Double
        Public s_HB As Double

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

        Public RFhs As Double = 0.9
        Public Go As Double
        Public g70 As Double

        Public SandCharacter As Integer = 0

        Public KnownSoilType As Integer = 0

        ' Strength Anisotropy
        Public AnisotropyModel As Integer = 0
        Public Const Anisotropy_Ignore As Integer = 0
        Public Const Anisotropy_Ellipse As Integer = 1
        Public Const Anisotropy_Discrete As Integer = 2

        Public AnisotropyRatio As Double = 1
        Public AnisotropyAngle As Double = 0
        Public AnistropyLayers As New List(Of StrengthAnisotropyLayer)

        ' Database FHWA
        Public SoilDescriptionFHWADFLT2 As Integer = 0
        Public SoilPlasticityDescribe As Integer = 0
        Public SoilDescriptionFHWADFLT2_FULL As Integer = 0
        Public SoilDescriptionFHWADFLT2_Secondary As Integer = 0
        Public USCS_Code As Integer = 0
        Public ASTMcode As Integer = 0

        Public Const SoilTypeFHWADFLT2_NotDefined As Integer = 0
        Public Const SoilTypeFHWADFLT2_Cohesive As Integer = 1
        Public Const SoilTypeFHWADFLT2_IntermediateGeomaterials As Integer = 2
        Public Const SoilTypeFHWADFLT2_NonCohesive As Integer = 3
        Public Const SoilTypeFHWADFLT2_Rock As Integer = 4
        Public Const SoilTypeFHWADFLT2_Variable As Integer = 5 'when database analysis is made and variable soil types oare encountered

        ''' <summary>
        ''' SoilType codes named by USCS group, as MapUSCSToASTMCode sets them (SW 0, CL 1, ML 2,
        ''' GW 3, rock 5). SP gets a code of its own so the callers' separate SW and SP cases stay.
        ''' </summary>
        Public Enum soilUSCS As Integer
            soilSW = 0
            soilCL = 1
            soilML = 2
            soilGW = 3
            soilBR = 5
            soilSP = 6
        End Enum
        ''' <summary>
        ''' PYmodel codes as the lateral routines read them (MOD_PyPile: 0 sand API, 1 sand Reese,
        ''' 2 silt Reese, 3 stiff clay without free water, 4 stiff clay with free water, 5 weak
        ''' rock, 6 soft clay Matlock).
        ''' </summary>
        Public Enum soilPY As Integer
            PyReese_Matlock1 = 1
            PyReese_Matlock2 = 2
            PyAbuHejleh = 5
            PySimple1 = 6
        End Enum
        ''' <summary>The same PYmodel codes under the names the CPT profiler uses.</summary>
        Public Enum PY_Model As Integer
            PY_API_SAND = 0
            PY_Welch_EPRI = 3
            PY_Liq_Lime = 5
            PY_API_SOFT_CLAY = 6
        End Enum
        ''' <summary>Model codes the FHWA import sets, numbered in the order it lists them.</summary>
        Public Enum soilModel As Integer
            Cohesionless = 0
            Rock = 1
        End Enum
        ''' <summary>Model code the CPT profiler sets.</summary>
        Public Enum PileModel As Integer
            PYmodified_CSMM = 0
        End Enum
        ''' <summary>ASTMcode values as MapUSCSToASTMCode sets them (SW well-graded sand 61).</summary>
        Public Enum ASTM As Integer
            Sand = 61
        End Enum

        ''' <summary>
        ''' Plasticity values pair with the Code and Desc constants by suffix.
        ''' </summary>
        Public Const SoilPlasticity_NA As Integer = 0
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

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns a new Soil with each field assigned below copied. DatabaseID and ProjectID stay
        ''' at -1 unless CopyDatabaseIDS is set, so by default the copy carries no stored-record
        ''' IDs. Any field not assigned here keeps its declared default in the copy, so a new field
        ''' must be added here to survive cloning.
        ''' </summary>
        Public Function Clone(Optional ByVal CopyDatabaseIDS As Boolean = False) As Soil
            Dim n As New Soil
            If CopyDatabaseIDS Then
                n.DatabaseID = Me.DatabaseID
                n.ProjectID = Me.ProjectID
            End If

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

            n.UnDrainedType = UnDrainedType

            n.BondConcreteWalls = BondConcreteWalls
            n.pPRES_DRY = pPRES_DRY
            n.pPRES_WET = pPRES_WET

            n.RFhs = RFhs
            n.Go = Go
            n.g70 = g70

            n.SandCharacter = SandCharacter

            n.KnownSoilType = KnownSoilType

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
