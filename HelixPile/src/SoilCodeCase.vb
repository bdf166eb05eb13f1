' Holds a geotechnical design-code setup: a SoilCodeSet groups lists of SoilCodeCase objects, pile
' resistance factors, reinforcements and additional loads, and copies them element by element.
' Three XML readers fill FsOption and ValueRange objects by matching the local names of elements,
' and silently skip any name they do not know. SoilCodeCaseAdjustPHIresistances rescales one case
' in place by a default factor of safety. It divides some factors by that value and multiplies
' others by it.
Option Strict On
Option Explicit On
Imports System.Xml

Partial Friend Module SoilCodeDefaults
    Public Const MaxCodeCount As Integer = 41

    ''' <summary>
    ''' Despite the name, this reads from XML: it walks only the direct children of Node and parses
    ''' VAL_MAX and VAL_MIN into Target with CDbl. CDbl uses the current culture and throws
    ''' InvalidCastException on non-numeric text. A missing element leaves that bound unchanged, and
    ''' if an element repeats, the last one wins.
    ''' </summary>
    Public Sub ReadAASHTOLoadFactorToXML(ByRef Node As XmlNode, ByRef Target As ValueRange)
        For Each NODE_ As XmlNode In Node.ChildNodes
            Select Case NODE_.LocalName
                Case "VAL_MAX"
                    Target.ValMax = CDbl(NODE_.InnerText)
                Case "VAL_MIN"
                    Target.ValMin = CDbl(NODE_.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Walks the given node list itself, not its children, and hands each recognised element to
    ''' ReadFSoptionXML together with the matching FsRequirements field. Elements whose names are
    ''' not listed are ignored, so the fields they would set keep their previous values.
    ''' </summary>
    Public Sub ReadFSrequirementsXML(ByRef NodeList As XmlNodeList, ByRef Requirements As FsRequirements)
        For Each NODE As XmlNode In NodeList
            Select Case NODE.LocalName
                Case "FS_toe" : ReadFSoptionXML(NODE, Requirements.FS_toe)
                Case "FS_toe_Length" : ReadFSoptionXML(NODE, Requirements.FS_toe_Length)
                Case "FS_toe_Rotation" : ReadFSoptionXML(NODE, Requirements.FS_toe_Rotation)
                Case "FS_toe_Passive" : ReadFSoptionXML(NODE, Requirements.FS_toe_Passive)
                Case "FS_toe_Cantilever" : ReadFSoptionXML(NODE, Requirements.FS_toe_Cantilever)
                Case "FS_toe_Circular" : ReadFSoptionXML(NODE, Requirements.FS_toe_Circular)
                Case "FS_Basal" : ReadFSoptionXML(NODE, Requirements.FS_Basal)
                Case "FS_Basal_Prandtl" : ReadFSoptionXML(NODE, Requirements.FS_Basal_Prandtl)
                Case "FS_Basal_PrandtlCN" : ReadFSoptionXML(NODE, Requirements.FS_Basal_PrandtlCN)
                Case "FS_Basal_Circular" : ReadFSoptionXML(NODE, Requirements.FS_Basal_Circular)
                Case "FS_HYD" : ReadFSoptionXML(NODE, Requirements.FS_HYD)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads a single option element. VAL goes through CBool, which accepts "True"/"False" or
    ''' numeric text, where any nonzero number is True. FS_DriveActive is parsed with CDbl. Either
    ''' conversion throws on text it cannot convert.
    ''' </summary>
    Public Sub ReadFSoptionXML(ByRef Node As XmlNode, ByRef OptionValue As FsOption)
        For Each NODE_ As XmlNode In Node.ChildNodes
            Select Case NODE_.LocalName
                Case "VAL" : OptionValue.Enabled = CBool(NODE_.InnerText)
                Case "FS_DriveActive" : OptionValue.Value = CDbl(NODE_.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Mutates SC in place and leaves FSdefault unchanged. Resistance factors and minimum slope FS
    ''' values are divided by FSdefault, while the reinforcement FS values are multiplied by it.
    ''' Load factors such as F_LV, F_LP and F_EQ are not touched. Calling it twice applies the
    ''' scaling twice.
    ''' </summary>
    Public Sub SoilCodeCaseAdjustPHIresistances(ByRef SC As SoilCodeCase, ByRef FSdefault As Double)
        ' Floating-point division: FSdefault = 1.5 gives about 0.6667, so F_Fr = 1.2 becomes 0.8.
        ' FSdefault = 0 throws nothing; it gives +Infinity, which then propagates into every
        ' divided field.
        Dim FactorReduc As Double = 1.0 / FSdefault
        SC.F_Fr *= FactorReduc
        SC.F_C *= FactorReduc
        SC.F_Su *= FactorReduc
        SC.F_ANCH_T *= FactorReduc
        SC.F_ANCH_P *= FactorReduc
        SC.F_Wall *= FactorReduc
        SC.F_RES *= FactorReduc
        SC.F_Qskin *= FactorReduc
        SC.F_QskinNails *= FactorReduc
        SC.F_QskinNailsTests *= FactorReduc
        SC.F_FrNailM *= FactorReduc
        SC.F_CnailM *= FactorReduc
        SC.F_SuNailM *= FactorReduc
        SC.F_PL *= FactorReduc
        SC.F_EksB *= FactorReduc

        ' The slope, bearing, sliding and MSE bearing factors are scaled the same way as the
        ' resistance factors above.
        SC.F_Slope *= FactorReduc
        SC.F_Bearing *= FactorReduc
        SC.F_Sliding *= FactorReduc
        SC.F_BearingMSE *= FactorReduc

        ' The six required minimum slope FS values are divided as well. For example, a requirement
        ' of 1.5 with FSdefault = 1.5 becomes 1.0.
        SC.FS_SlopeMinRequired_0General *= FactorReduc
        SC.FS_SlopeMinRequired_1Excavate *= FactorReduc
        SC.FS_SlopeMinRequired_2Temporary *= FactorReduc
        SC.FS_SlopeMinRequired_3Permanent *= FactorReduc
        SC.FS_SlopeMinRequired_4ExtremeEQK *= FactorReduc
        SC.FS_SlopeMinRequired_5ExtremeWater *= FactorReduc

        ' This group is multiplied rather than divided. With FSdefault = 1.5, FS_SteelStrip_Static
        ' = 2.0 becomes 3.0.
        SC.FS_SteelStrip_Static *= FSdefault
        SC.FS_SteelStrip_Eq *= FSdefault
        'ADAUGATUL 20/08/2015
        SC.FS_SteelGrid_Static *= FSdefault
        SC.FS_SteelGrid_Eq *= FSdefault
        SC.FS_Geosynthetics_Static *= FSdefault
        SC.FS_Geosynthetics_Eq *= FSdefault
        ' CDbl(True) is -1 in Visual Basic, so True becomes -1 × FSdefault, and CBool turns any
        ' nonzero result back into True. The flag therefore stays True for any nonzero FSdefault,
        ' stays False when it was False, and becomes False when FSdefault is 0.
        SC.UseSoilReinf_FS_GEO = CBool(CDbl(SC.UseSoilReinf_FS_GEO) * FSdefault)
        SC.FS_SoilReinforcementGeo *= FSdefault
        SC.FS_SoilReinforcementGeo_EQ *= FSdefault
        ' The soil nail facing FS values go back to being divided, like the resistance factors.
        SC.FS_STR_SoilNailFacing *= FactorReduc
        SC.FS_STR_SoilNailFacingPermanent *= FactorReduc
    End Sub

    ''' <summary>
    ''' Container for one code: its cases, per-case pile resistance factors, reinforcement factors,
    ''' additional loads and code items. Every list is created by its field initializer, so none of
    ''' them is Nothing on a new instance.
    ''' </summary>
    Public Class SoilCodeSet
        Public Name As String
        Public Cases As New List(Of SoilCodeCase)
        Public PileResistanceCases As New List(Of PileResistanceFactors)
        Public IsActive6 As Boolean
        Public Reinforcements As New List(Of PileResistanceFactor)
        Public HasGeneralCodeMode As Boolean
        Public GeneralCodeMode As Integer
        Public DefaultCaseIndex As Integer = 0
        Public Const ModeNone As Integer = 0
        Public Const ModeFirst As Integer = 1
        Public Const ModeAll As Integer = 2
        Public Factors As New List(Of AdditionalLoad)
        Public UseDefaultFactor As Boolean = False
        Public CodeItems As New List(Of CodeItem)
        Public Options As New GammaFactors

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A negative CaseCount skips ResetCases, which leaves Cases empty.
        ''' </summary>
        Public Sub New(ByRef CaseCount As Integer)
            If CaseCount >= 0 Then
                ResetCases(CaseCount)
            End If
        End Sub

        ''' <summary>
        ''' Clears the existing cases before rebuilding the list. The loop bound is inclusive, so
        ''' CaseCount = 3 yields four fresh cases and the default of 0 yields one.
        ''' </summary>
        Public Sub ResetCases(Optional ByRef CaseCount As Integer = 0)
            Cases.Clear()
            For I As Integer = 0 To CaseCount
                Cases.Add(New SoilCodeCase)
            Next
        End Sub

        ''' <summary>
        ''' Uses the same inclusive bound as ResetCases, so a count of 2 creates three
        ''' PileResistanceFactors. Each one is built with the same LayerCount.
        ''' </summary>
        Public Sub RedimPileResistanceCases(ByVal CaseCount As Integer, ByRef LayerCount As Integer)
            PileResistanceCases.Clear()
            For I As Integer = 0 To CaseCount
                PileResistanceCases.Add(New PileResistanceFactors(LayerCount))
            Next
        End Sub

        ''' <summary>
        ''' Copies Name, IsActive6, HasGeneralCodeMode and GeneralCodeMode. It also appends each
        ''' element's own Clone for Cases, PileResistanceCases, Reinforcements and Factors. The new
        ''' set's lists start empty, so element order is preserved.
        ''' </summary>
        Public Function Clone() As SoilCodeSet
            Dim SCR2 As New SoilCodeSet
            With SCR2
                .Name = Name
                .IsActive6 = Me.IsActive6
                .HasGeneralCodeMode = HasGeneralCodeMode
                .GeneralCodeMode = Me.GeneralCodeMode
                For Each CASE_ In Cases
                    .Cases.Add(CASE_.Clone)
                Next
                For Each CASE_ In PileResistanceCases
                    .PileResistanceCases.Add(CASE_.Clone)
                Next
                For Each CASE_ In Me.Reinforcements
                    .Reinforcements.Add(CASE_.Clone)
                Next
                For Each LOAD In Me.Factors
                    .Factors.Add(LOAD.Clone)
                Next
            End With
            Return SCR2
        End Function
    End Class

    ''' <summary>
    ''' A named numeric value that SoilCodeSet keeps in its Factors list.
    ''' </summary>
    Public Class AdditionalLoad
        Public Name As String
        Public Value As Double
        Public Sub New()
        End Sub
        Public Function Clone() As AdditionalLoad
            ' Both members are copied. Sharing the Name string is harmless because .NET strings
            ' are immutable.
            Return New AdditionalLoad With {.Name = Name, .Value = Me.Value}
        End Function
        ''' <summary>
        ''' A Source of Nothing returns an empty list rather than Nothing, so callers can iterate
        ''' the result without checking it. A Nothing element inside Source would throw
        ''' NullReferenceException at LOAD.Clone.
        ''' </summary>
        Public Shared Function CloneList(ByRef Source As List(Of AdditionalLoad)) As List(Of AdditionalLoad)
            Dim B As New List(Of AdditionalLoad)
            If Source IsNot Nothing Then
                For Each LOAD In Source
                    B.Add(LOAD.Clone)
                Next
            End If
            Return B
        End Function
    End Class

    Partial Public Class SoilCodeCase
        Public Name As String
        Public Description As String
        ''' <summary>
        ''' F_Fr, F_C and F_Su are divided by SoilCodeCaseAdjustPHIresistances; F_LV through F_EQ,
        ''' listed next, are not.
        ''' </summary>
        Public F_Fr As Double
        Public F_C As Double
        Public F_Su As Double
        Public F_LV As Double
        Public F_LP As Double
        Public F_LVfavor As Double
        Public F_LPfavor As Double
        Public F_EQ As Double
        Public F_ANCH_T As Double
        Public F_ANCH_P As Double

        Public F_Wall As Double
#Region "HYDROTECHNICAL"
        ''' <summary>
        ''' Of these three hydrotechnical factors, only F_RES is rescaled by
        ''' SoilCodeCaseAdjustPHIresistances.
        ''' </summary>
        Public F_gSTAB As Double
        Public F_gDSTAB As Double
        Public F_RES As Double
#End Region
#Region "OTHER"
        Public F_WaterDR As Double
        Public F_WaterRES As Double
        Public F_HYDgSTAB As Double
        Public F_HYDgDST As Double
        Public F_DriveEarth As Double
#End Region
        Public UseWallFS As Boolean
        Public UseGlobalMultiplierInParatie As Boolean
        Public UseGlobalMultiplierInLEM As Boolean
        Public FEM_GlobalMultiplierMode As Integer
        Public FS_EffectActionsLEM As Double
        Public AllowFSgeoUSER As Boolean
        Public IsService As Boolean
        Public F_Qskin As Double
        Public F_QskinNails As Double
        Public F_QskinNailsTests As Double
        Public F_FrNailM As Double
        Public F_CnailM As Double
        Public F_SuNailM As Double
        Public F_PL As Double
        Public F_EksB As Double
        Public RcombPiles As Integer
        Public RcombHelical As Integer
        ''' <summary>
        ''' These four are divided alongside the resistance factors, but the gravity wall and
        ''' backfill factors below them are left unscaled.
        ''' </summary>
        Public F_Slope As Double
        Public F_Bearing As Double
        Public F_BearingMSE As Double
        Public F_Sliding As Double
        Public UseCustomGravityWallFactors As Boolean
        Public F_gWall_Bearing As Double
        Public F_gWall_Sliding As Double
        Public F_gBackFill_Bearing As Double
        Public F_gBackFill_Sliding As Double
        Public UseOnlyInSlope As Boolean
        Public UseInSlope As Boolean
        Public LinkCaseToSpecificSlopeCase As Boolean
        Public SlopeLinkCase As Integer
        Public UseFS_STR_Nails As Boolean
        Public FS_STR_NAILS As Double
        Public UseCustomFS_DriveActive As Boolean
        Public FS_DriveActive As Double
        Public UseCustomFS_DriveAtRest As Boolean
        Public FS_DriveAtRest As Double
        Public HasFSslopeRequirements As Boolean
        Public FS_SlopeMinRequired_0General As Double
        Public FS_SlopeMinRequired_1Excavate As Double
        Public FS_SlopeMinRequired_2Temporary As Double
        Public FS_SlopeMinRequired_3Permanent As Double
        Public FS_SlopeMinRequired_4ExtremeEQK As Double
        Public FS_SlopeMinRequired_5ExtremeWater As Double
        Public UseSoilReinf_FS As Boolean
        ''' <summary>
        ''' The steel strip, steel grid and geosynthetic FS values are multiplied by FSdefault
        ''' during adjustment, unlike the F_ factors.
        ''' </summary>
        Public FS_SteelStrip_Static As Double
        Public FS_SteelStrip_Eq As Double
        Public FS_SteelGrid_Static As Double
        Public FS_SteelGrid_Eq As Double
        Public FS_Geosynthetics_Static As Double
        Public FS_Geosynthetics_Eq As Double
        Public UseSoilReinf_FS_GEO As Boolean
        Public FS_SoilReinforcementGeo As Double
        Public FS_SoilReinforcementGeo_EQ As Double
        Public DivideRatEnd As Boolean
        Public UseFS_STR_SoinNailFacing As Boolean
        Public FS_STR_SoilNailFacing As Double
        Public FS_STR_SoilNailFacingPermanent As Double
        Public DoNotUseNetWaterMethod As Boolean
        Public UseSlopeFactorForTiebackShear As Boolean
        Public SlopeFactorForTiebackShear As Double
        Public IgnoreNormalTiebackAtWall As Boolean
        Public HasFSrecommendations As Boolean
        ''' <summary>
        ''' Created eagerly so a new case always has an FsRequirements instance to pass to
        ''' ReadFSrequirementsXML.
        ''' </summary>
        Public FSrecommend As New FsRequirements

#Region "AASHTO_LOADFACTORS"
        ''' <summary>
        ''' Every ValueRange in this region is created by its initializer, so
        ''' ReadAASHTOLoadFactorToXML can write ValMax and ValMin into it without a null check.
        ''' </summary>
        Public UseExtendedAASHTOdefinitions As Boolean
        Public FS_DeadLoad As New ValueRange
        Public FS_LiveLoad As New ValueRange
        Public FS_EQ As New ValueRange
        Public FS_CR As New ValueRange
        Public FS_DW As New ValueRange
        Public FS_DDRAG As New ValueRange
        Public FS_EH As New ValueRange
        Public FS_EL As New ValueRange
        Public FS_ES As New ValueRange
        Public FS_EV As New ValueRange
        Public FS_PS As New ValueRange
        Public FS_SH As New ValueRange
        Public FS_BR As New ValueRange
        Public FS_CE As New ValueRange
        Public FS_CT As New ValueRange
        Public FS_CV As New ValueRange
        Public FS_FR As New ValueRange
        Public FS_Other As New ValueRange
        Public FS_IM As New ValueRange
        Public FS_LS As New ValueRange
        Public FS_PL As New ValueRange
        Public FS_SE As New ValueRange
        Public FS_TG As New ValueRange
        Public FS_TU As New ValueRange
        Public FS_WA As New ValueRange
        Public FS_WL As New ValueRange
        Public FS_WS As New ValueRange

        Public HasExtendedBS_6349_definitions As Boolean

        Public FS_WT As New ValueRange
        Public FS_WV As New ValueRange
        Public FS_FA_T As New ValueRange
        Public FS_FA_C As New ValueRange
        Public FS_FA_L As New ValueRange
        Public FS_FA_B As New ValueRange
        Public FS_BT_D As New ValueRange
        Public FS_MR As New ValueRange
        Public FS_MR_E As New ValueRange
        Public FS_TH As New ValueRange
        ''' <summary>
        ''' In a multi-name declaration, As New gives each name its own separate ValueRange instance
        ''' rather than one shared object.
        ''' </summary>
        Public FS_ICA, FS_BL, FS_AccidentalEC7, FS_AS1170_Flp_WellDefined, FS_AS1170_Flp_NotWellDefined, FS_AS1170_FeU, FS_AS1170_Fe, FS_AS1170_FPND As New ValueRange
        Public HasAdditionalPHIforNonRedundantPiles As Boolean
        Public PHI_NON_REDUNDANT_PILES As Double
        Public FS_SNOW As New ValueRange
        Public FS_CRANE_LL As New ValueRange
        Public FS_CRANE_DL As New ValueRange
        Public UseAccidentalCombination As Boolean
        Public UseCustomAccidental As Boolean
        Public AccidentalFactor As Double
        Public FS_AccidentalPrimary As New ValueRange
        Public FS_AccidentalSecondary As New ValueRange
        Public HasAccidentalEC7 As Boolean
        Public FS_AccidentalTertiary As New ValueRange
        Public HasFloodFactor As Boolean
        Public FS_FLOOD_COASTAL As New ValueRange
        Public FS_FLOOD_NONCOASTAL As New ValueRange
#End Region
        ''' <summary>
        ''' These defaults make a new case neutral: overstress is off and its multiplier is 1.0.
        ''' </summary>
        Public HasOverstress As Boolean = False
        Public Overstress As Double = 1.0
        Public RiskBasedMethodForPileCapacity As Integer = 0
        Public HasAS1170Factors As Boolean = False
        Public FS_AS1170_FLOORS_DISTRIBUTED As New ValueRange
        Public FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER As New ValueRange
        Public FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT As New ValueRange
        Public FS_AS1170_ROOFS_DISTRIBUTED_OTHER As New ValueRange
        Public FS_AS1170_FLOORS_CONCENTRATED As New ValueRange
        Public FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC As New ValueRange
        Public FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT As New ValueRange
        Public FS_AS1170_ROOFS_CONCENTRATED_OTHER As New ValueRange
        Public FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES As New ValueRange
        Public FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT As New ValueRange
        ''' <summary>
        ''' Five general-purpose ranges, each with its own fresh instance like the named ranges
        ''' above.
        ''' </summary>
        Public FS_Additional1 As New ValueRange
        Public FS_Additional2 As New ValueRange
        Public FS_Additional3 As New ValueRange
        Public FS_Additional4 As New ValueRange
        Public FS_Additional5 As New ValueRange
    End Class
End Module
