' Holds the redesign settings of a design section and drives the redesign of supports and wall
' reinforcement. RedesignSettings gets unit-system defaults from Reset_RedesignParameters and is
' rescaled in place by ModifyUnits_RedesignParameters. It is stored either as XML or as a
' delimited string, and RedesignToString and StringToRedesign must share that string's field
' order. RedesignSupport and RedesignSupportSingleDS choose a redesign routine by support type
' code, read the strut limits from the section's AnalysisSettings and reset them when STR_DPmax or
' STR_DPmin is zero. The two _All routines run them over every distinct support, then retry
' tiebacks geotechnically and collect a log. The wall routines find the critical moments of each
' segment and let the user pick a shear rebar and spacing for the wall with the lowest shear
' factor of safety.
Imports System.Xml

Module RedesignHelpers
    ' Project unit systems: 0 is the US one (kip, in), the Swiss kN-m one comes next; the
    ' metric systems above it take the metric rebars.
    Private Enum RedesignUnitSystem
        US_Kip_In = 0
        CH_KN_M = 1
    End Enum
    ' Support.Type codes as the support form lists them (0 tieback, 1 strut, 2 raker, 3 slab,
    ' 4 fixed, 5 spring, 6 wale support).
    Private Enum SupportEnum
        Tieback = 0
        Strut = 1
        Strut_Horizontal = 2
        RCslab = 3
        HingedCornerSouthEast = 4
        SpringedCornerSouthEast = 5
        WalerBeam = 6
    End Enum
    ' Support.StrutSectionType: 0 a steel section of the Corners list, 2 a concrete one.
    Private Enum StrutSupportSectionTypeEnum
        Steel = 0
        ConcreteSection = 2
    End Enum
    ' Wall.WallType codes as the wall export reads them (1 sheet pile, 4 diaphragm (RC) wall,
    ' 5 mixed wall); soil nail walls take the first code that list leaves free.
    Private Enum WallEnum
        SheetPile = 1
        RCWall = 4
        CompositeWall = 5
        SoilNails = 6
    End Enum

    ''' <summary>
    ''' Plain holder with public fields and no validation. A field added here must also be handled
    ''' in Copy, WriteToXML and ReadXML, or it is lost on save. If it belongs to the string format,
    ''' it must sit in the same position in both RedesignToString and StringToRedesign, or the
    ''' fields after it are read from the wrong text.
    ''' </summary>
    Public Class RedesignSettings
        ''' <summary>
        ''' Strut limits. RedesignSupport hands STR_KeepSame (in two parameter slots), STR_Dplus,
        ''' STR_Dminus, STR_DPmin, STR_DPmax, STR_DPs, STR_Tpmin, STR_Tpmax and STR_TP_DT to
        ''' Redesign_StrutSupports. A zero STR_DPmax or STR_DPmin makes the support routines reset
        ''' the whole object first.
        ''' </summary>
        Public STR_KeepSame As Boolean
        Public STR_Dplus As Double
        Public STR_Dminus As Double
        Public STR_DPmax As Double
        Public STR_DPmin As Double
        Public STR_DPs As Double
        Public STR_Tpmax As Double
        Public STR_Tpmin As Double
        Public STR_TP_DT As Double
        ''' <summary>
        ''' In this module only this initializer, Copy and ReadXML set it. Reset_RedesignParameters
        ''' leaves it alone, ModifyUnits_RedesignParameters does not scale it, and the string format
        ''' does not carry it, so an object filled from a string keeps the value it already had.
        ''' </summary>
        Public STR_KLR_MAX As Double = BinaryResources.GetDouble(137)
        'Stahlbetonplatten
        Public SLB_Dmax As Double
        Public SLB_DSslab As Double
        Public SLB_DS As Double
        Public SLB_Increase As Boolean
        Public SLB_Smax As Double
        Public SLB_Smin As Double
        Public SLB_MaxBar As SlabDesign.Rebar
        Public SLB_MinBar As SlabDesign.Rebar

        'Torkret
        Public TB_Lmax As Double
        Public TB_Lmin As Double
        Public TB_DL As Double
        Public TB_DX As Double

        'Slurry Walls
        Public WL_SLW_Increase As Boolean
        Public WL_SLW_Dmax As Double
        Public WL_SLW_DT As Double


        'Soldier Pile Walls
        Public WL_MaxBar As SlabDesign.Rebar
        Public WL_MinBar As SlabDesign.Rebar
        Public WL_SP_KeepWithinLimits As Boolean
        Public WL_SP_Dplus As Double
        Public WL_SP_Dminus As Double

        'Sheet Wall
        Public WL_SH_KeepSameMan As Boolean
        'Common
        Public Toe_FS As Double
        Public Toe_FS_Cantilever As Double
        Public Use_Toe_FS As Boolean
        Public Toe_DL As Double

        'Column
        Public IgnoreMinColumnReinforcement As Boolean = False
        ''' <summary>
        ''' Replaces the caller's variable with a new instance and copies every field into it one by
        ''' one. An object the variable pointed to before stays unchanged. The caller needs only a
        ''' declared variable, not an existing instance.
        ''' </summary>
        Public Sub Copy(ByRef v As RedesignSettings)
            v = New RedesignSettings
            v.STR_KeepSame = Me.STR_KeepSame
            v.STR_Dplus = Me.STR_Dplus
            v.STR_Dminus = Me.STR_Dminus
            v.STR_DPmax = Me.STR_DPmax
            v.STR_DPmin = Me.STR_DPmin
            v.STR_DPs = Me.STR_DPs
            v.STR_Tpmax = Me.STR_Tpmax
            v.STR_Tpmin = Me.STR_Tpmin
            v.STR_TP_DT = Me.STR_TP_DT
            v.STR_KLR_MAX = Me.STR_KLR_MAX

            v.SLB_Dmax = Me.SLB_Dmax
            v.SLB_DSslab = Me.SLB_DSslab
            v.SLB_DS = Me.SLB_DS
            v.SLB_Increase = Me.SLB_Increase
            v.SLB_Smax = Me.SLB_Smax
            v.SLB_Smin = Me.SLB_Smin
            v.SLB_MaxBar = Me.SLB_MaxBar
            v.SLB_MinBar = Me.SLB_MinBar

            v.TB_Lmax = Me.TB_Lmax
            v.TB_Lmin = Me.TB_Lmin
            v.TB_DL = Me.TB_DL
            v.TB_DX = Me.TB_DX

            v.WL_SLW_Increase = Me.WL_SLW_Increase
            v.WL_SLW_Dmax = Me.WL_SLW_Dmax
            v.WL_SLW_DT = Me.WL_SLW_DT
            v.WL_MaxBar = Me.WL_MaxBar
            v.WL_MinBar = Me.WL_MinBar
            v.WL_SP_KeepWithinLimits = Me.WL_SP_KeepWithinLimits
            v.WL_SP_Dplus = Me.WL_SP_Dplus
            v.WL_SP_Dminus = Me.WL_SP_Dminus
            v.WL_SH_KeepSameMan = Me.WL_SH_KeepSameMan
            v.Toe_FS = Me.Toe_FS
            v.Toe_FS_Cantilever = Me.Toe_FS_Cantilever
            v.Use_Toe_FS = Me.Use_Toe_FS
            v.Toe_DL = Me.Toe_DL
            v.IgnoreMinColumnReinforcement = Me.IgnoreMinColumnReinforcement
        End Sub

        ''' <summary>
        ''' Emits one element with an ID attribute, then one child element per field in the fixed
        ''' order below. Each value is converted with CStr, which formats under the current culture.
        ''' The four bars go through SlabDesign.WriteRebarToXML. The writer must be positioned where
        ''' an element may start, and the element is closed before returning, so several settings
        ''' can be written one after another.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("")
            w.WriteAttributeString("", ID)
            ' Booleans are written as True or False, numbers in the current culture's format.
            ' ReadXML must run under the same culture to parse them back.
            w.WriteElementString("", CStr(STR_KeepSame))
            w.WriteElementString("", CStr(STR_Dplus))
            w.WriteElementString("", CStr(STR_Dminus))
            w.WriteElementString("", CStr(STR_DPmax))
            w.WriteElementString("", CStr(STR_DPmin))
            w.WriteElementString("", CStr(STR_DPs))
            w.WriteElementString("", CStr(STR_Tpmax))
            w.WriteElementString("", CStr(STR_Tpmin))
            w.WriteElementString("", CStr(STR_TP_DT))
            w.WriteElementString("", CStr(STR_KLR_MAX))
            w.WriteElementString("", CStr(SLB_Dmax))
            w.WriteElementString("", CStr(SLB_DSslab))
            w.WriteElementString("", CStr(SLB_DS))
            w.WriteElementString("", CStr(SLB_Increase))
            w.WriteElementString("", CStr(SLB_Smax))
            w.WriteElementString("", CStr(SLB_Smin))
            ' Bars are written at the same place in the field order where ReadXML expects them,
            ' between SLB_Smin and TB_Lmax.
            SlabDesign.WriteRebarToXML(w, "", SLB_MaxBar, "")
            SlabDesign.WriteRebarToXML(w, "", SLB_MinBar, "")
            w.WriteElementString("", CStr(TB_Lmax))
            w.WriteElementString("", CStr(TB_Lmin))
            w.WriteElementString("", CStr(TB_DL))
            w.WriteElementString("", CStr(TB_DX))
            w.WriteElementString("", CStr(WL_SLW_Increase))
            w.WriteElementString("", CStr(WL_SLW_Dmax))
            w.WriteElementString("", CStr(WL_SLW_DT))
            SlabDesign.WriteRebarToXML(w, "", WL_MaxBar, "")
            SlabDesign.WriteRebarToXML(w, "", WL_MinBar, "")
            w.WriteElementString("", CStr(WL_SP_KeepWithinLimits))
            w.WriteElementString("", CStr(WL_SP_Dplus))
            w.WriteElementString("", CStr(WL_SP_Dminus))
            w.WriteElementString("", CStr(WL_SH_KeepSameMan))
            w.WriteElementString("", CStr(Toe_FS))
            w.WriteElementString("", CStr(Toe_FS_Cantilever))
            w.WriteElementString("", CStr(Use_Toe_FS))
            w.WriteElementString("", CStr(Toe_DL))
            w.WriteElementString("", CStr(IgnoreMinColumnReinforcement))
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Walks the given nodes and assigns each one to the field its LocalName selects. Fields
        ''' without a matching node keep their current values, so start from a fresh or reset
        ''' object. CBool and CDbl use the current culture and throw InvalidCastException on text
        ''' they cannot convert. Fields set from earlier nodes stay changed when that happens.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As XmlNodeList)
            For Each node As XmlNode In Nodes
                Select Case node.LocalName
                    Case ""
                        STR_KeepSame = CBool(node.InnerText)
                    Case ""
                        STR_Dplus = CDbl(node.InnerText)
                    Case ""
                        STR_Dminus = CDbl(node.InnerText)
                    Case ""
                        STR_DPmax = CDbl(node.InnerText)
                    Case ""
                        STR_DPmin = CDbl(node.InnerText)
                    Case ""
                        STR_DPs = CDbl(node.InnerText)
                    Case ""
                        STR_Tpmax = CDbl(node.InnerText)
                    Case ""
                        STR_Tpmin = CDbl(node.InnerText)
                    Case ""
                        STR_TP_DT = CDbl(node.InnerText)
                    Case ""
                        STR_KLR_MAX = CDbl(node.InnerText)
                    Case ""
                        SLB_Dmax = CDbl(node.InnerText)
                    Case ""
                        SLB_DSslab = CDbl(node.InnerText)
                    Case ""
                        SLB_DS = CDbl(node.InnerText)
                    Case ""
                        SLB_Increase = CBool(node.InnerText)
                    Case ""
                        SLB_Smax = CDbl(node.InnerText)
                    Case ""
                        SLB_Smin = CDbl(node.InnerText)
                    Case ""
                        ' Bar elements are parsed by SlabDesign.ReadRebarXML, the counterpart of
                        ' the WriteRebarToXML calls, rather than converted from InnerText.
                        SlabDesign.ReadRebarXML(node, SLB_MaxBar)
                    Case ""
                        SlabDesign.ReadRebarXML(node, SLB_MinBar)
                    Case ""
                        TB_Lmax = CDbl(node.InnerText)
                    Case ""
                        TB_Lmin = CDbl(node.InnerText)
                    Case ""
                        TB_DL = CDbl(node.InnerText)
                    Case ""
                        TB_DX = CDbl(node.InnerText)
                    Case ""
                        WL_SLW_Increase = CBool(node.InnerText)
                    Case ""
                        WL_SLW_Dmax = CDbl(node.InnerText)
                    Case ""
                        WL_SLW_DT = CDbl(node.InnerText)
                    Case ""
                        SlabDesign.ReadRebarXML(node, WL_MaxBar)
                    Case ""
                        SlabDesign.ReadRebarXML(node, WL_MinBar)
                    Case ""
                        WL_SP_KeepWithinLimits = CBool(node.InnerText)
                    Case ""
                        WL_SP_Dplus = CDbl(node.InnerText)
                    Case ""
                        WL_SP_Dminus = CDbl(node.InnerText)
                    Case ""
                        WL_SH_KeepSameMan = CBool(node.InnerText)
                    Case ""
                        Toe_FS = CDbl(node.InnerText)
                    Case ""
                        Toe_FS_Cantilever = CDbl(node.InnerText)
                    Case ""
                        Use_Toe_FS = CBool(node.InnerText)
                    Case ""
                        Toe_DL = CDbl(node.InnerText)
                    Case ""
                        IgnoreMinColumnReinforcement = CBool(node.InnerText)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Overwrites the settings with the defaults for ProjInfo.UnitSystem. Code 1 is tested before
    ''' code 0, and 'Is &gt; US_Kip_In' then catches every code from 2 up. A negative code matches
    ''' no branch, so only the two toe factors at the end get set. STR_KLR_MAX, Use_Toe_FS,
    ''' WL_SH_KeepSameMan and IgnoreMinColumnReinforcement are never touched and keep their values.
    ''' </summary>
    Public Sub Reset_RedesignParameters(ByRef a As RedesignSettings, ByVal ProjInfo As ProjectInfoHelper.ProjectInfo2)
        Select Case ProjInfo.UnitSystem
            Case RedesignUnitSystem.CH_KN_M
                a.STR_KeepSame = False
                ' Numeric defaults come from BinaryResources by index. STR_DPs and SLB_DSslab are
                ' the only literals in the branches for codes 0 and 1.
                a.STR_Dplus = BinaryResources.GetDouble(83)
                a.STR_Dminus = BinaryResources.GetDouble(83)
                a.STR_DPmax = BinaryResources.GetDouble(307)
                a.STR_DPmin = BinaryResources.GetDouble(95)
                a.STR_DPs = 2
                a.STR_Tpmax = BinaryResources.GetDouble(83)
                a.STR_Tpmin = BinaryResources.GetDouble(491)
                a.STR_TP_DT = BinaryResources.GetDouble(467)
                'Stahlbetonplatten
                a.SLB_Dmax = BinaryResources.GetDouble(195)
                a.SLB_DSslab = 2
                a.SLB_DS = BinaryResources.GetDouble(9)
                a.SLB_Increase = True
                a.SLB_Smax = BinaryResources.GetDouble(95)
                a.SLB_Smin = BinaryResources.GetDouble(15)
                'Torkret
                a.TB_Lmax = BinaryResources.GetDouble(87)
                a.TB_Lmin = BinaryResources.GetDouble(85)
                a.TB_DL = BinaryResources.GetDouble(60)
                a.TB_DX = BinaryResources.GetDouble(9)
                a.TB_DL = BinaryResources.GetDouble(60)
                'Slurry Walls
                a.WL_SLW_Increase = False
                a.WL_SLW_Dmax = BinaryResources.GetDouble(98)
                a.WL_SLW_DT = BinaryResources.GetDouble(92)
                'Soldier Pile Walls
                a.WL_SP_Dminus = BinaryResources.GetDouble(83)
                a.WL_SP_Dplus = BinaryResources.GetDouble(83)
                a.WL_SP_KeepWithinLimits = False
                a.Toe_DL = BinaryResources.GetDouble(9)
                ' Bars are looked up by display name in the current CountryLookup.Rebars() list,
                ' so each name must match an entry there. This branch uses the Ø names, the other
                ' two branches the # names.
                a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø20 [m=9.68kg/m ; A=9.42cm²]")
                a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=19.88kg/m ; A=24.13cm²]")

                a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "T6 Ø18 [m=2.83kg/m ; A=4.91cm²]")
                a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=19.88kg/m ; A=24.13cm²]")
            Case RedesignUnitSystem.US_Kip_In
                a.STR_KeepSame = False
                a.STR_Dplus = BinaryResources.GetDouble(15)
                a.STR_Dminus = BinaryResources.GetDouble(15)
                a.STR_DPmax = BinaryResources.GetDouble(198)
                a.STR_DPmin = BinaryResources.GetDouble(97)
                a.STR_DPs = 2
                a.STR_Tpmax = BinaryResources.GetDouble(15)
                a.STR_Tpmin = BinaryResources.GetDouble(9)
                a.STR_TP_DT = BinaryResources.GetDouble(1)
                'Stahlbetonplatten
                a.SLB_Dmax = BinaryResources.GetDouble(98)
                a.SLB_DSslab = 2
                a.SLB_DS = BinaryResources.GetDouble(9)
                a.SLB_Increase = True
                a.SLB_Smax = BinaryResources.GetDouble(195)
                a.SLB_Smin = BinaryResources.GetDouble(85)
                'Torkret
                a.TB_Lmax = BinaryResources.GetDouble(377)
                a.TB_Lmin = BinaryResources.GetDouble(15)
                a.TB_DL = BinaryResources.GetDouble(17)
                a.TB_DX = BinaryResources.GetDouble(1)
                a.Toe_DL = BinaryResources.GetDouble(9)
                'Slurry Walls
                a.WL_SLW_Increase = False
                a.WL_SLW_Dmax = BinaryResources.GetDouble(91)
                a.WL_SLW_DT = BinaryResources.GetDouble(85)
                'Soldier Pile Walls
                a.WL_SP_Dminus = BinaryResources.GetDouble(60)
                a.WL_SP_Dplus = BinaryResources.GetDouble(60)
                a.WL_SP_KeepWithinLimits = False
                a.Toe_DL = BinaryResources.GetDouble(17)
                a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.29lb/ft ; A=0.30in²]")
                a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#10(32mm) [m=3.90lb/ft ; A=1.18in²]")

                a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.29lb/ft ; A=0.30in²]")
                a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.43lb/ft ; A=2.79in²]")
            ' For codes from 2 up, the strut, slab and soldier pile values are the US numbers
            ' times ProjInfo.Scale divided by GetDouble(88). Doubling Scale doubles them: with
            ' Scale twice GetDouble(88), STR_DPs becomes 4. The Torkret, slurry wall and toe
            ' values are the US numbers unscaled.
            Case Is > RedesignUnitSystem.US_Kip_In
                'Steel Supports
                a.STR_KeepSame = False
                a.STR_Dplus = BinaryResources.GetDouble(15) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_Dminus = BinaryResources.GetDouble(15) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_DPmax = BinaryResources.GetDouble(198) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_DPmin = BinaryResources.GetDouble(97) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_DPs = 2 * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_Tpmax = BinaryResources.GetDouble(15) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_Tpmin = BinaryResources.GetDouble(9) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.STR_TP_DT = BinaryResources.GetDouble(1) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                'Stahlbetonplatten
                a.SLB_Dmax = BinaryResources.GetDouble(98) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.SLB_DSslab = 2 * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.SLB_DS = BinaryResources.GetDouble(9) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.SLB_Increase = True
                a.SLB_Smax = BinaryResources.GetDouble(195) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.SLB_Smin = BinaryResources.GetDouble(85) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                'Torkret
                a.TB_Lmax = BinaryResources.GetDouble(377)
                a.TB_Lmin = BinaryResources.GetDouble(15)
                a.TB_DL = BinaryResources.GetDouble(17)
                a.TB_DX = BinaryResources.GetDouble(1)
                a.Toe_DL = BinaryResources.GetDouble(17)
                'Slurry Walls
                a.WL_SLW_Increase = False
                a.WL_SLW_Dmax = BinaryResources.GetDouble(91)
                a.WL_SLW_DT = BinaryResources.GetDouble(85)
                'Soldier Pile Walls
                a.WL_SP_Dminus = BinaryResources.GetDouble(60) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.WL_SP_Dplus = BinaryResources.GetDouble(60) * ProjInfo.Scale / BinaryResources.GetDouble(88)
                a.WL_SP_KeepWithinLimits = False
                a.Toe_DL = BinaryResources.GetDouble(17)
                a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.29lb/ft ; A=0.30in²]")
                a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#10(32mm) [m=3.90lb/ft ; A=1.18in²]")
                a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.29lb/ft ; A=0.30in²]")
                a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.43lb/ft ; A=2.79in²]")

        End Select

        ' These run after the Select, so every code gets the same two toe factors, including one
        ' that no branch matches.
        a.Toe_FS = BinaryResources.GetDouble(52)
        a.Toe_FS_Cantilever = BinaryResources.GetDouble(83)

    End Sub

    ''' <summary>
    ''' Rescales the dimensional settings in place: section sizes by Cs_Active.Dx, bar areas by Dx
    ''' squared, and TB_Lmax, TB_Lmin, TB_DL and Toe_DL by Cs_Active.L. Each call multiplies again,
    ''' so it must run exactly once per change of units. Flags, the toe factors and STR_KLR_MAX are
    ''' not scaled.
    ''' </summary>
    Public Sub ModifyUnits_RedesignParameters(ByRef a As RedesignSettings, ByRef Cs_Active As UnitConversions.UnitConversion, ByRef ConvertValues As Boolean)
        a.STR_Dplus *= Cs_Active.Dx
        a.STR_Dminus *= Cs_Active.Dx
        a.STR_DPmax *= Cs_Active.Dx
        a.STR_DPmin *= Cs_Active.Dx
        a.STR_DPs *= Cs_Active.Dx
        a.STR_Tpmax *= Cs_Active.Dx
        a.STR_Tpmin *= Cs_Active.Dx
        a.STR_TP_DT *= Cs_Active.Dx
        'Stahlbetonplatten
        a.SLB_Dmax *= Cs_Active.Dx
        a.SLB_DSslab *= Cs_Active.Dx
        a.SLB_DS *= Cs_Active.Dx
        a.SLB_Smax *= Cs_Active.Dx
        a.SLB_Smin *= Cs_Active.Dx
        a.SLB_MaxBar.Diameter *= Cs_Active.Dx
        ' Area follows the square of the length factor: with Dx = 10, a bar of diameter 2 and area
        ' 3 becomes diameter 20 and area 300.
        a.SLB_MaxBar.SteelArea *= (Cs_Active.Dx ^ 2)
        a.SLB_MinBar.Diameter *= Cs_Active.Dx
        a.SLB_MinBar.SteelArea *= (Cs_Active.Dx ^ 2)

        'Torkret
        a.TB_Lmax *= Cs_Active.L
        a.TB_Lmin *= Cs_Active.L
        a.TB_DL *= Cs_Active.L
        ' TB_DX takes the section factor Dx, while the other three Torkret values take L.
        a.TB_DX *= Cs_Active.Dx

        'Slurry Walls
        a.WL_SLW_Dmax *= Cs_Active.Dx
        a.WL_SLW_DT *= Cs_Active.Dx

        'Soldier Pile Walls
        a.WL_MaxBar.Diameter *= Cs_Active.Dx
        a.WL_MaxBar.SteelArea *= (Cs_Active.Dx ^ 2)
        a.WL_MinBar.Diameter *= Cs_Active.Dx
        a.WL_MinBar.SteelArea *= (Cs_Active.Dx ^ 2)
        a.WL_SP_Dplus *= Cs_Active.Dx
        a.WL_SP_Dminus *= Cs_Active.Dx

        'Common
        a.Toe_DL *= Cs_Active.L
    End Sub

    ''' <summary>
    ''' Appends the settings to s as text, so existing content in s is kept. Fields within a group
    ''' are joined by Vt, each group ends with Pana, and the order is exactly the one
    ''' StringToRedesign reads. Values are converted by concatenation, so Booleans appear as True or
    ''' False and numbers in the current culture. m is compared with GetDouble(205) and
    ''' GetDouble(492) to decide whether the rebar block and the cantilever factor are written, and
    ''' the reader must be given the same m.
    ''' </summary>
    Public Sub RedesignToString(ByRef s As String, ByRef a As RedesignSettings, ByRef Vt As String, ByRef m As Double, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2)
        s += a.SLB_Dmax &
                    Vt & a.SLB_DS &
                    Vt & a.SLB_DSslab &
                    Vt & a.SLB_Increase &
                    Vt & a.SLB_Smax &
                    Vt & a.SLB_Smin &
                    Pana

        ' The nine strut fields form one group split over two statements. This statement ends with
        ' Vt, not Pana, so STR_Tpmax continues the same group.
        s += a.STR_Dminus &
                    Vt & a.STR_Dplus &
                    Vt & a.STR_DPmax &
                    Vt & a.STR_DPmin &
                    Vt & a.STR_DPs &
                    Vt & a.STR_KeepSame &
                    Vt & a.STR_TP_DT &
                    Vt
        s += a.STR_Tpmax &
                    Vt & a.STR_Tpmin &
                    Pana

        s += a.TB_DL &
                    Vt & a.TB_DX &
                    Vt & a.TB_Lmax &
                    Vt & a.TB_Lmin &
                    Pana

        ' Toe group of three fields. Toe_FS_Cantilever is not part of it; it is written at the
        ' very end, and only when m is at least GetDouble(492).
        s += a.Toe_DL &
        Vt & a.Toe_FS &
        Vt & a.Use_Toe_FS &
        Pana

        ' A group of one field, closed by Pana like the others, so the reader steps two characters
        ' past it.
        s += a.WL_SH_KeepSameMan & Pana

        s += a.WL_SLW_Dmax &
                    Vt & a.WL_SLW_DT &
                    Vt & a.WL_SLW_Increase &
                    Pana

        s += a.WL_SP_Dminus &
                    Vt & a.WL_SP_Dplus &
                    Vt & a.WL_SP_KeepWithinLimits &
                    Pana

        ' SlabDesign.RebarToString writes the bars in the order WL max, WL min, SLB max, SLB min,
        ' the order StringToRedesign reads back.
        If m >= BinaryResources.GetDouble(205) Then
            s += SlabDesign.RebarToString(a.WL_MaxBar, Vt)
            s += SlabDesign.RebarToString(a.WL_MinBar, Vt)
            s += SlabDesign.RebarToString(a.SLB_MaxBar, Vt)
            s += SlabDesign.RebarToString(a.SLB_MinBar, Vt)
        Else

            ' Below the threshold no bars are written. Instead the four bar fields of a are
            ' replaced by fixed defaults, so this writer changes a. Codes 2 and up get the Ø
            ' names; codes 0, 1 and negatives get the # names.
            Select Case ProjInfo.UnitSystem
                Case Is > RedesignUnitSystem.CH_KN_M
                    a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø20 [m=9.63kg/m ; A=9.42cm²] (Rebar Torkret)")
                    a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=19.98kg/m ; A=24.13cm²] (Rebar Torkret)")
                    a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "T6 Ø18 [m=2.89kg/m ; A=4.91cm²] (Rebar Torkret)")
                    a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=19.98kg/m ; A=24.13cm²] (Rebar Torkret)")
                Case Else
                    a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.29lb/ft ; A=0.30in²] (Rebar Torkret)")
                    a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.43lb/ft ; A=2.79in²] (Rebar Torkret)")
                    a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "T2 #6(19mm) [m=0.42lb/ft ; A=0.05in²] (Rebar Torkret)")
                    a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.43lb/ft ; A=2.79in²] (Rebar Torkret)")
            End Select

        End If
        If m >= BinaryResources.GetDouble(492) Then
            s += a.Toe_FS_Cantilever & Pana
        End If
    End Sub
    ''' <summary>
    ''' Parses settings from s starting at index i, in RedesignToString's field order, and returns
    ''' the index where parsing ended. N, the last index of s, limits each GetTextToChar search. y
    ''' is a working copy of i, so i itself does not move. Each field's text runs to the next Vt, or
    ''' to Pana for a group's last field, and y steps over the text plus one character for Vt or two
    ''' for Pana. Typed fields take the text by implicit conversion, which throws
    ''' InvalidCastException on text that is neither a number nor a Boolean.
    ''' </summary>
    Public Function StringToRedesign(ByRef s As String, ByRef i As Integer, ByRef a As RedesignSettings, ByRef Vt As String, ByRef m As Double, ByRef pi As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim vv As String
        Dim N As Integer = s.Length - 1
        Dim y = i
        ' The first four fields advance y by the length of the raw text vv, so any spelling of
        ' these values keeps the cursor aligned.
        vv = GetTextToChar(s, y, N, Vt, True)
        a.SLB_Dmax = vv
        y += vv.Length + 1
        vv = GetTextToChar(s, y, N, Vt, True)
        a.SLB_DS = vv
        y += vv.Length + 1
        vv = GetTextToChar(s, y, N, Vt, True)
        a.SLB_DSslab = vv
        y += vv.Length + 1
        vv = GetTextToChar(s, y, N, Vt, True)
        a.SLB_Increase = vv
        y += vv.Length + 1
        ' From here y advances by the length of the parsed value's ToString, not of the raw text,
        ' so each value must print back exactly as written. If the text were "2.50", SLB_Smax
        ' would become 2.5 and ToString would give "2.5". y would then move 4 instead of 5, and
        ' every later field would start one character early.
        a.SLB_Smax = GetTextToChar(s, y, N, Vt, True)
        vv = a.SLB_Smax.ToString
        y += vv.Length + 1
        a.SLB_Smin = GetTextToChar(s, y, N, Pana, True)
        vv = a.SLB_Smin.ToString
        y += vv.Length + 2

        a.STR_Dminus = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_Dminus.ToString
        y += vv.Length + 1
        a.STR_Dplus = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_Dplus.ToString
        y += vv.Length + 1
        a.STR_DPmax = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_DPmax.ToString
        y += vv.Length + 1
        a.STR_DPmin = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_DPmin.ToString
        y += vv.Length + 1
        a.STR_DPs = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_DPs.ToString
        y += vv.Length + 1
        a.STR_KeepSame = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_KeepSame.ToString
        y += vv.Length + 1
        a.STR_TP_DT = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_TP_DT.ToString
        y += vv.Length + 1
        a.STR_Tpmax = GetTextToChar(s, y, N, Vt, True)
        vv = a.STR_Tpmax.ToString
        y += vv.Length + 1
        a.STR_Tpmin = GetTextToChar(s, y, N, Pana, True)
        vv = a.STR_Tpmin.ToString
        y += vv.Length + 2

        ' Torkret group, read in the writer's order TB_DL, TB_DX, TB_Lmax, TB_Lmin. The last field
        ' ends at Pana.
        a.TB_DL = GetTextToChar(s, y, N, Vt, True)
        vv = a.TB_DL.ToString
        y += vv.Length + 1
        a.TB_DX = GetTextToChar(s, y, N, Vt, True)
        vv = a.TB_DX.ToString
        y += vv.Length + 1
        a.TB_Lmax = GetTextToChar(s, y, N, Vt, True)
        vv = a.TB_Lmax.ToString
        y += vv.Length + 1
        a.TB_Lmin = GetTextToChar(s, y, N, Pana, True)
        vv = a.TB_Lmin.ToString
        y += vv.Length + 2

        a.Toe_DL = GetTextToChar(s, y, N, Vt, True)
        vv = a.Toe_DL.ToString
        y += vv.Length + 1
        a.Toe_FS = GetTextToChar(s, y, N, Vt, True)
        vv = a.Toe_FS.ToString
        y += vv.Length + 1
        a.Use_Toe_FS = GetTextToChar(s, y, N, Pana, True)
        vv = a.Use_Toe_FS.ToString
        y += vv.Length + 2

        ' The single-field group is read up to Pana, so the step is two characters.
        a.WL_SH_KeepSameMan = GetTextToChar(s, y, N, Pana, True)
        vv = a.WL_SH_KeepSameMan.ToString
        y += vv.Length + 2

        a.WL_SLW_Dmax = GetTextToChar(s, y, N, Vt, True)
        vv = a.WL_SLW_Dmax.ToString
        y += vv.Length + 1
        a.WL_SLW_DT = GetTextToChar(s, y, N, Vt, True)
        vv = a.WL_SLW_DT.ToString
        y += vv.Length + 1
        a.WL_SLW_Increase = GetTextToChar(s, y, N, Pana, True)
        vv = a.WL_SLW_Increase.ToString
        y += vv.Length + 2
        a.WL_SP_Dminus = GetTextToChar(s, y, N, Vt, True)
        vv = a.WL_SP_Dminus.ToString
        y += vv.Length + 1
        a.WL_SP_Dplus = GetTextToChar(s, y, N, Vt, True)
        vv = a.WL_SP_Dplus.ToString
        y += vv.Length + 1
        a.WL_SP_KeepWithinLimits = GetTextToChar(s, y, N, Pana, True)
        vv = a.WL_SP_KeepWithinLimits.ToString
        y += vv.Length + 2

        ' Same threshold as the writer. At or above GetDouble(205) the four bars are parsed from
        ' the text in writer order. Otherwise none are read and defaults are set: the Ø names for
        ' code 1, the # names for every other code.
        If m >= BinaryResources.GetDouble(205) Then
            SlabDesign.RebarFromString(s, a.WL_MaxBar, Vt, y)
            SlabDesign.RebarFromString(s, a.WL_MinBar, Vt, y)
            SlabDesign.RebarFromString(s, a.SLB_MaxBar, Vt, y)
            SlabDesign.RebarFromString(s, a.SLB_MinBar, Vt, y)
        Else
            If pi.UnitSystem = RedesignUnitSystem.CH_KN_M Then
                a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø20 [m=9.82kg/m ; A=9.42cm²] (Rebar Torkret)")
                a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=20.37kg/m ; A=24.13cm²] (Rebar Torkret)")
                a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "T6 Ø18 [m=2.94kg/m ; A=4.91cm²] (Rebar Torkret)")
                a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3Ø32 [m=20.37kg/m ; A=24.13cm²] (Rebar Torkret)")
            Else
                a.WL_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "3#6(19mm) [m=1.31lb/ft ; A=0.30in²] (Rebar Torkret)")
                a.WL_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.58lb/ft ; A=2.79in²] (Rebar Torkret)")
                a.SLB_MinBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "T2 #6(19mm) [m=0.44lb/ft ; A=0.05in²] (Rebar Torkret)")
                a.SLB_MaxBar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#14(43mm) [m=8.58lb/ft ; A=2.79in²] (Rebar Torkret)")
            End If

        End If
        ' Toe_FS_Cantilever is first derived from the Toe_FS just parsed and raised to
        ' GetDouble(51) when at or below it, so Toe_FS must be read before this step. A Toe_FS
        ' above that floor is copied unchanged.
        a.Toe_FS_Cantilever = a.Toe_FS
        If a.Toe_FS_Cantilever <= BinaryResources.GetDouble(51) Then
            a.Toe_FS_Cantilever = BinaryResources.GetDouble(51)
        End If
        ' Strings at or above GetDouble(492) carry the factor as their last field, read up to a
        ' carriage return, and it replaces the derived value.
        If m >= BinaryResources.GetDouble(492) Then
            a.Toe_FS_Cantilever = UnitConversions.GetTextToCharNew(s, y, ChrW(13))
        End If

        Return y
    End Function

    ''' <summary>
    ''' Redesigns one support of section ActiveDS according to its Type code and appends the outcome
    ''' text to CritSectionString. With DoWarn False no dialog appears and every confirmation counts
    ''' as Yes, which is how the batch routine runs it. The reset check reads DesignSections, while
    ''' the strut and slab calls read AllProjectInfo.DesignSections. Callers therefore pass
    ''' AllProjectInfo.DesignSections so both refer to the same section. A type code without a case,
    ''' or a declined confirmation, leaves CritSectionString unchanged.
    ''' </summary>
    Public Sub RedesignSupport(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef ActiveDS As Integer, ByRef SupportID As Integer, ByRef DoRedesignBasedOnCriticalM As Boolean, ByRef CritSectionString As String, ByRef DoWarn As Boolean, ByRef AllProjectInfo As ProjectModel, ByVal doAutoColumn As Boolean)
        Dim msg As String = ""
        Dim snam As String = ""
        Dim MSGSelect As Integer
        Dim SupportType As Integer = DesignSections(ActiveDS).Supports2(SupportID).Type
        Dim SID_Display As Integer = SupportID
        ' A zero STR_DPmax or STR_DPmin is taken to mean the settings were never filled. The whole
        ' object is then reset to the defaults of the section's unit system before any redesign
        ' reads it.
        If DesignSections(ActiveDS).AnalysisSettings.STR_DPmax = 0 Or DesignSections(ActiveDS).AnalysisSettings.STR_DPmin = 0 Then
            Reset_RedesignParameters(DesignSections(ActiveDS).AnalysisSettings, DesignSections(ActiveDS).Geometry)
        End If
        Dim sid As Integer
        ' Starts as Nothing. VB string comparison treats Nothing as equal to an empty string, so a
        ' branch that never assigns it adds nothing at the end.
        Dim RedesignMessage As String
        Dim SlabSectionString, SlabRedesignMessage As String

        Select Case SupportType
            Case Is = SupportEnum.Tieback
                msg = "Redesign tieback support" & " """ & SupportID & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    ' MsgBox returns a MsgBoxResult that is kept in an Integer; only vbYes lets
                    ' the redesign proceed.
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                If MSGSelect = vbYes Then
                    ' Tieback redesign works on the section's first wall, its groundwater and the
                    ' boring selected by BoringIndex. RedesignMessage is passed in; if it holds
                    ' text afterwards, that text is shown when DoWarn is set and logged at the
                    ' end.
                    Calculations.Tieback.Redesign_TiebackSupportBase(SupportID, ActiveDS, AllProjectInfo.Slots, DesignSections(ActiveDS).Walls(0).MyWall, DesignSections(ActiveDS).Walls(0).GroundWater, AllProjectInfo.Borings(DesignSections(ActiveDS).BoringIndex), DesignSections(ActiveDS).Geometry, Nothing, Nothing, AllProjectInfo.Sleeves, ColumnList(0), DesignSections, RedesignMessage, AllProjectInfo)

                    If RedesignMessage <> "" Then
                        If DoWarn = True Then
                            MsgBox(RedesignMessage, MsgBoxStyle.OkOnly, AppTitle & " Number of critical slip points")
                        End If
                    End If
                End If
            Case Is = SupportEnum.Strut
                msg = "Redesign strut support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                ' The current section name is captured before the redesign can replace it: from
                ' Corners for steel struts, from Stiffeners for concrete ones. Any other
                ' StrutSectionType leaves snam empty.
                sid = DesignSections(ActiveDS).Supports2(SupportID).Index
                Select Case DesignSections(ActiveDS).Supports2(SupportID).StrutSectionType
                    Case StrutSupportSectionTypeEnum.Steel
                        snam = AllProjectInfo.Corners(sid).BeamData.Section
                    Case StrutSupportSectionTypeEnum.ConcreteSection
                        snam = AllProjectInfo.Stiffeners(sid).Name
                End Select

                If MSGSelect = vbYes Then
                    ' STR_KeepSame fills two parameter slots, and the other limits come from the
                    ' same AnalysisSettings. A False result is reported as "No Sections Found!".
                    If Redesign_StrutSupports(SID_Display, AllProjectInfo.DesignSections(ActiveDS).Supports2, AllProjectInfo.Corners, msg, CodeRecords(AllProjectInfo.DesignSections(ActiveDS).MySupportSteelCodeALL), AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_KeepSame, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_KeepSame, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Dplus, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Dminus, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPmin, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPmax, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPs, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Tpmin, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Tpmax, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_TP_DT, AllProjectInfo.DesignSections(ActiveDS).Geometry, AllProjectInfo.DesignSections, ActiveDS, AllProjectInfo, doAutoColumn) = False Then
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """ Failed"
                        msg += vbNewLine & "No Sections Found!"
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Failed")
                        End If
                    Else
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """"
                        msg &= vbNewLine & vbNewLine & "Previous Section: " & snam & """"
                        ' The new name is read after the call through the support's Index, so it
                        ' shows the section the redesign assigned.
                        msg &= vbNewLine & "New Section: " & AllProjectInfo.Corners(AllProjectInfo.DesignSections(ActiveDS).Supports2(SupportID).Index).BeamData.Section & """"
                        msg += vbNewLine & vbNewLine & "Go to strut report to see details."

                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                        End If

                    End If
                    RedesignMessage = msg
                End If
            ' Same flow as the strut case. The report line indexes Supports2 by SID_Display, which
            ' equals SupportID.
            Case Is = SupportEnum.Strut_Horizontal
                msg = "Redesign strut horizontal support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                sid = DesignSections(ActiveDS).Supports2(SupportID).Index
                Select Case DesignSections(ActiveDS).Supports2(SupportID).StrutSectionType
                    Case StrutSupportSectionTypeEnum.Steel
                        snam = AllProjectInfo.Corners(sid).BeamData.Section
                    Case StrutSupportSectionTypeEnum.ConcreteSection
                        snam = AllProjectInfo.Stiffeners(sid).Name
                End Select
                If MSGSelect = vbYes Then
                    If Redesign_StrutSupports(SID_Display, AllProjectInfo.DesignSections(ActiveDS).Supports2, AllProjectInfo.Corners, msg, CodeRecords(AllProjectInfo.DesignSections(ActiveDS).MySupportSteelCodeALL), AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_KeepSame, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_KeepSame, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Dplus, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Dminus, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPmin, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPmax, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_DPs, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Tpmin, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_Tpmax, AllProjectInfo.DesignSections(ActiveDS).AnalysisSettings.STR_TP_DT, AllProjectInfo.DesignSections(ActiveDS).Geometry, AllProjectInfo.DesignSections, ActiveDS, AllProjectInfo, doAutoColumn) = False Then
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """ Failed"
                        msg += vbNewLine & "No Sections Found!"
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Failed")
                        End If
                    Else
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """"
                        msg &= vbNewLine & vbNewLine & "Previous Section: " & snam & """"
                        msg &= vbNewLine & "New Section: " & AllProjectInfo.Corners(AllProjectInfo.DesignSections(ActiveDS).Supports2(SID_Display).Index).BeamData.Section & """"
                        msg += vbNewLine & vbNewLine & "Go to strut report to see details."
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                        End If

                    End If
                    RedesignMessage = msg
                End If
            Case Is = SupportEnum.RCslab
                msg = "Redesign concrete support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                If MSGSelect = vbYes Then
                    Try
                        ' Exceptions from the slab redesign are caught here and shown only when
                        ' DoWarn is set. RedesignMessage then stays unset, so the log gets no
                        ' entry for this support.
                        Dim sl As New StrutChecker
                        Dim ConcCodeIndex = DesignSections(ActiveDS).ConcCodeIndex

                        If sl.Redesign_SlabSupport(AllProjectInfo.DesignSections(ActiveDS).Supports2(SID_Display), AllProjectInfo.Slabs, msg, MaterialCodes(AllProjectInfo.DesignSections(ActiveDS).ConcCodeIndex), AllProjectInfo.DesignSections(ActiveDS).ConcCodeIndex, AllProjectInfo.DesignSections(ActiveDS).ProjectInfo.UnitSystem, AllProjectInfo.DesignSections, SupportID, ActiveDS, SlabSectionString, SlabRedesignMessage, AllProjectInfo) = False Then
                            msg = vbNewLine & "Redesign rc-slab support " & """" & SID_Display & """ Failed"

                            msg += vbNewLine & "Go to rc-slab report to see details."
                            If DoWarn = True Then
                                MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Failed")
                            End If
                        Else
                            ' On success the header is placed in front of whatever msg holds after
                            ' Redesign_SlabSupport returns.
                            msg = vbNewLine & "Redesign rc-slab support " & """" & SID_Display & """" & msg
                            If DoWarn = True Then
                                MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                            End If

                        End If
                        RedesignMessage = msg

                    Catch ex As Exception
                        If DoWarn = True Then
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support ERROR")
                        End If
                    End Try
                End If
            ' Corner supports with codes 4 and 5 are not redesigned; this case only produces the
            ' message.
            Case Is = SupportEnum.HingedCornerSouthEast
                msg = vbNewLine & "Default hinged corner support " & """" & SID_Display & """ can't be redesigned."
                If DoWarn = True Then
                    MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Corner Support")
                End If

                RedesignMessage = msg
            Case Is = SupportEnum.SpringedCornerSouthEast
                msg = vbNewLine & "Default springed corner support " & """" & SID_Display & """ can't be redesigned."
                If DoWarn = True Then
                    MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Corner Support")
                End If

                RedesignMessage = msg
            ' The waler optimizer runs without a confirmation and whatever DoWarn is, and msg is
            ' the text logged for it.
            Case Is = SupportEnum.WalerBeam
                msg = "System failure, company is bankrupt. Program has a few cents left, so Walerbeam Optimization is disabled."

                Dim optimizeWalerSupport As New WalerSupport()
                optimizeWalerSupport.OptimizeWalerSupport(DesignSections, ActiveDS, SID_Display, AllProjectInfo)

                RedesignMessage = msg
        End Select
        ' CritSectionString is appended to, not replaced, so messages from successive supports
        ' accumulate.
        If RedesignMessage <> "" Then
            CritSectionString &= RedesignMessage
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of RedesignSupport for a section passed directly. Struts are looked up and
    ''' redesigned in the Struts list instead of AllProjectInfo.Corners, and DoLessOptimization
    ''' takes the last slot of Redesign_StrutSupports. The slab and waler branches still index
    ''' AllProjectInfo.DesignSections with ActiveDS, so ActiveDS must be the position of that same
    ''' section.
    ''' </summary>
    Public Sub RedesignSupportSingleDS(ByRef ActiveSecondaryDataSection As SummaryTableBuilder.DesignSection, ByRef SupportID As Integer, ByRef DoRedesignBasedOnCriticalM As Boolean, ByRef CritSectionString As String, ByRef DoWarn As Boolean, ByRef AllProjectInfo As ProjectModel, ByRef Tiebacks() As Calculations.Tieback, ByRef Struts As List(Of StrutSection), ByRef ActiveDS As Integer, ByVal DoLessOptimization As Boolean)
        Dim SupportType As Integer = ActiveSecondaryDataSection.Supports2(SupportID).Type
        Dim MSGSelect As Integer
        Dim SID_Display As Integer = SupportID
        ' Same zero check and reset as in RedesignSupport, applied to the passed section.
        If ActiveSecondaryDataSection.AnalysisSettings.STR_DPmax = 0 Or ActiveSecondaryDataSection.AnalysisSettings.STR_DPmin = 0 Then
            Reset_RedesignParameters(ActiveSecondaryDataSection.AnalysisSettings, ActiveSecondaryDataSection.Geometry)
        End If
        Dim msg As String
        Dim snam As String
        Dim SupportIndex As Integer
        Dim RedesignMessage As String
        Dim SlabSectionString, SlabRedesignMessage As String

        Select Case SupportType
            Case Is = SupportEnum.Tieback
                msg = "Redesign tieback support" & " """ & SupportID & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                If MSGSelect = vbYes Then
                    Dim WallIndex = ActiveSecondaryDataSection.Supports2(SupportID).WallIndex
                    If RedesignMessage <> "" Then
                        If DoWarn = True Then
                            MsgBox(RedesignMessage, MsgBoxStyle.OkOnly, AppTitle & " Number of critical slip points")
                        End If
                    End If
                End If
            Case Is = SupportEnum.Strut
                msg = "Redesign strut support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                ' SupportIndex indexes Struts for steel struts and Stiffeners for concrete ones.
                SupportIndex = ActiveSecondaryDataSection.Supports2(SupportID).Index
                Select Case ActiveSecondaryDataSection.Supports2(SupportID).StrutSectionType
                    Case StrutSupportSectionTypeEnum.Steel
                        snam = Struts(SupportIndex).BeamData.Section
                    Case StrutSupportSectionTypeEnum.ConcreteSection
                        snam = AllProjectInfo.Stiffeners(SupportIndex).Name
                End Select

                If MSGSelect = vbYes Then
                    If Redesign_StrutSupports(SID_Display, ActiveSecondaryDataSection.Supports2, Struts, msg, CodeRecords(ActiveSecondaryDataSection.MySupportSteelCodeALL), ActiveSecondaryDataSection.AnalysisSettings.STR_KeepSame, ActiveSecondaryDataSection.AnalysisSettings.STR_KeepSame, ActiveSecondaryDataSection.AnalysisSettings.STR_Dplus, ActiveSecondaryDataSection.AnalysisSettings.STR_Dminus, ActiveSecondaryDataSection.AnalysisSettings.STR_DPmin, ActiveSecondaryDataSection.AnalysisSettings.STR_DPmax, ActiveSecondaryDataSection.AnalysisSettings.STR_DPs, ActiveSecondaryDataSection.AnalysisSettings.STR_Tpmin, ActiveSecondaryDataSection.AnalysisSettings.STR_Tpmax, ActiveSecondaryDataSection.AnalysisSettings.STR_TP_DT, ActiveSecondaryDataSection.Geometry, AllProjectInfo.DesignSections, ActiveDS, AllProjectInfo, DoLessOptimization) = False Then
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """ Failed"
                        msg += vbNewLine & "No Sections Found!"
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support")
                        End If
                    Else
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """"
                        msg &= vbNewLine & vbNewLine & "Previous Section: " & snam & """"
                        msg &= vbNewLine & "New Section: " & Struts(ActiveSecondaryDataSection.Supports2(SupportID).Index).BeamData.Section & """"
                        msg += vbNewLine & vbNewLine & "Go to strut report to see details."

                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                        End If

                    End If
                    RedesignMessage = msg
                End If
            Case Is = SupportEnum.Strut_Horizontal
                msg = "Redesign strut horizontal support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                SupportIndex = ActiveSecondaryDataSection.Supports2(SupportID).Index
                Select Case ActiveSecondaryDataSection.Supports2(SupportID).StrutSectionType
                    Case StrutSupportSectionTypeEnum.Steel
                        snam = Struts(SupportIndex).BeamData.Section
                    Case StrutSupportSectionTypeEnum.ConcreteSection
                        snam = AllProjectInfo.Stiffeners(SupportIndex).Name
                End Select

                If MSGSelect = vbYes Then
                    If Redesign_StrutSupports(SID_Display, ActiveSecondaryDataSection.Supports2, Struts, msg, CodeRecords(ActiveSecondaryDataSection.MySupportSteelCodeALL), ActiveSecondaryDataSection.AnalysisSettings.STR_KeepSame, ActiveSecondaryDataSection.AnalysisSettings.STR_KeepSame, ActiveSecondaryDataSection.AnalysisSettings.STR_Dplus, ActiveSecondaryDataSection.AnalysisSettings.STR_Dminus, ActiveSecondaryDataSection.AnalysisSettings.STR_DPmin, ActiveSecondaryDataSection.AnalysisSettings.STR_DPmax, ActiveSecondaryDataSection.AnalysisSettings.STR_DPs, ActiveSecondaryDataSection.AnalysisSettings.STR_Tpmin, ActiveSecondaryDataSection.AnalysisSettings.STR_Tpmax, ActiveSecondaryDataSection.AnalysisSettings.STR_TP_DT, ActiveSecondaryDataSection.Geometry, AllProjectInfo.DesignSections, ActiveDS, AllProjectInfo, DoLessOptimization) = False Then
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """ Failed"
                        msg += vbNewLine & "No Sections Found!"
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support")
                        End If
                    Else
                        msg = vbNewLine & "Redesign strut support " & """" & SID_Display & """"
                        msg &= vbNewLine & vbNewLine & "Previous Section: " & snam & """"
                        msg &= vbNewLine & "New Section: " & Struts(ActiveSecondaryDataSection.Supports2(SID_Display).Index).BeamData.Section & """"
                        msg += vbNewLine & vbNewLine & "Go to strut report to see details."
                        If DoWarn = True Then
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                        End If

                    End If
                    RedesignMessage = msg
                End If
            Case Is = SupportEnum.RCslab
                msg = "Redesign concrete support" & " """ & SID_Display & """"
                msg += vbNewLine & "This may take a while..."
                msg += vbNewLine & "Do you want to proceed?"
                If DoWarn = True Then
                    MSGSelect = MsgBox(msg, MsgBoxStyle.YesNo, AppTitle & " Redesign Support")
                Else
                    MSGSelect = MsgBoxResult.Yes
                End If
                If MSGSelect = vbYes Then
                    Try
                        Dim sl As New StrutChecker
                        Dim ConcCodeIndex = ActiveSecondaryDataSection.ConcCodeIndex
                        ' The passed section's support is redesigned, while the project's section
                        ' array and ActiveDS are handed on for the routine's own lookups.
                        If sl.Redesign_SlabSupport(ActiveSecondaryDataSection.Supports2(SID_Display), AllProjectInfo.Slabs, msg, MaterialCodes(ActiveSecondaryDataSection.ConcCodeIndex), ActiveSecondaryDataSection.ConcCodeIndex, ActiveSecondaryDataSection.ProjectInfo.UnitSystem, AllProjectInfo.DesignSections, SupportID, ActiveDS, SlabSectionString, SlabRedesignMessage, AllProjectInfo) = False Then
                            msg = vbNewLine & "Redesign rc-slab support " & """" & SID_Display & """ Failed"
                            msg += vbNewLine & "Go to rc-slab report to see details."
                            If DoWarn = True Then
                                MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support")
                            End If
                        Else
                            msg = vbNewLine & "Redesign rc-slab support " & """" & SID_Display & """" & msg
                            If DoWarn = True Then
                                MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support Complete")
                            End If

                        End If
                        RedesignMessage = msg

                    Catch ex As Exception
                        If DoWarn = True Then
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, AppTitle & " Redesign Support ERROR")
                        End If
                    End Try
                End If
            Case Is = SupportEnum.HingedCornerSouthEast
                msg = vbNewLine & "Default hinged corner support " & """" & SID_Display & """ can't be redesigned."
                If DoWarn = True Then
                    MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Corner Support")
                End If

                RedesignMessage = msg
            Case Is = SupportEnum.SpringedCornerSouthEast
                msg = vbNewLine & "Default springed corner support " & """" & SID_Display & """ can't be redesigned."
                If DoWarn = True Then
                    MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle & " Redesign Corner Support")
                End If

                RedesignMessage = msg
            ' Without "Is =", this Case matches the same code. The optimizer gets
            ' AllProjectInfo.DesignSections, not the passed section.
            Case SupportEnum.WalerBeam
                msg = "System failure, company is bankrupt. Program has a few cents left, so Walerbeam Optimization is disabled."

                Dim optimizeWalerSupport As New WalerSupport()
                optimizeWalerSupport.OptimizeWalerSupport(AllProjectInfo.DesignSections, ActiveDS, SID_Display, AllProjectInfo)

                RedesignMessage = msg
        End Select
        If RedesignMessage <> "" Then
            CritSectionString &= RedesignMessage
        End If
    End Sub
    ''' <summary>
    ''' Forwards to the stage-list overload with the stages of wall rStepIndex of SF.
    ''' </summary>
    Public Sub Redesign_Wall_DetCriticalFull(ByRef PARAM_R As WallSolver, ByRef SF As SummaryTableBuilder.DesignSection, ByRef rMe As Double(), ByRef rM As Double(), ByRef rPe As Double(), ByRef rP As Double(), ByRef rBL As Integer(), ByRef rBLe As Integer(), ByRef rBST As Integer(), ByRef rBSTe As Integer(), ByRef rSL As Integer(), ByRef rStepIndex As Integer, ByRef CurrentWall As Wall, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2)
        Redesign_Wall_DetCriticalFull(PARAM_R, SF.Walls(rStepIndex).Stages, rMe, rM, rPe, rP, rBL, rBLe, rBST, rBSTe, rSL, CurrentWall, MyGeneralInfo)
    End Sub

    ''' <summary>
    ''' Finds, for each wall segment, the node and stage of the governing positive and negative
    ''' moment. It returns their node index, stage index, pressure and absolute moment in the r
    ''' arrays, which are reallocated here. A reinforced concrete wall with UseMultipleSlabs has one
    ''' segment per Diaphragm entry; any other wall has one segment, handled by
    ''' Redesign_Wall_DetCritical. In the multi-slab scan the ratio of moment to capacity decides,
    ''' and the raw moment decides where the capacity is zero.
    ''' </summary>
    Public Sub Redesign_Wall_DetCriticalFull(ByRef PARAM_R As WallSolver, ByRef SE As List(Of StageSettings), ByRef rMe As Double(), ByRef rM As Double(), ByRef rPe As Double(), ByRef rP As Double(), ByRef rBL As Integer(), ByRef rBLe As Integer(), ByRef rBST As Integer(), ByRef rBSTe As Integer(), ByRef rSL As Integer(), ByRef CurrentWall As Wall, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2)
        Dim u, v, w As Integer
        Dim NumOfSegments As Integer = 0

        Dim UseMultipleSlabs As Boolean
        Dim Cup As Boolean
        Dim rLm As Double
        If WallUsesRConcrete(CurrentWall, Cup, rLm, MyGeneralInfo) Then
            If CurrentWall.UseMultipleSlabs Then
                NumOfSegments = CurrentWall.Diaphragm.GetUpperBound(0)
                UseMultipleSlabs = True
            End If
        End If

        ' One entry per segment, indices 0 to NumOfSegments; with a single segment every array has
        ' one element.
        ReDim rSL(NumOfSegments)

        Dim rMt(NumOfSegments) As Double
        Dim rPt(NumOfSegments) As Double
        Dim rMet(NumOfSegments) As Double
        Dim rPet(NumOfSegments) As Double
        Dim rBLt(NumOfSegments) As Integer
        Dim rSTt(NumOfSegments) As Integer
        Dim reBLt(NumOfSegments) As Integer
        Dim reSTt(NumOfSegments) As Integer
        Dim ret(NumOfSegments) As Double
        Dim rt(NumOfSegments) As Double


        ' Single-segment case: Redesign_Wall_DetCritical fills element 0 of each temporary array.
        If UseMultipleSlabs = False Then

            Redesign_Wall_DetCritical(PARAM_R, SE, rMet(0), rMt(0), rPet(0), rPt(0), 0, 0, rBLt(0), reBLt(0), rSTt(0), reSTt(0))


        Else
            ' Starts v at the slab index of the first node that has one (SlabIndex >= 0); if no
            ' node has one, v stays 0. The loop runs through NodeCount() inclusive, so the RES
            ' arrays need NodeCount()+1 entries.
            Dim c As Integer = PARAM_R.NodeCount()
            For u = 0 To c
                If PARAM_R.RES.SlabIndex(u) >= 0 Then
                    v = PARAM_R.RES.SlabIndex(u)
                    Exit For

                End If
            Next

            Dim ret0 As Double = 0

            c = PARAM_R.NodeCount()
            ' v only rises, so a node counts toward the highest slab index met so far. Nodes are
            ' therefore expected in order of ascending slab index. Every slab index must lie
            ' between 0 and the Diaphragm upper bound, or indexing the temporary arrays throws
            ' IndexOutOfRangeException.
            For u = 0 To c
                If PARAM_R.RES.SlabIndex(u) > v Then
                    v = PARAM_R.RES.SlabIndex(u)
                    rSL(v) = PARAM_R.RES.SlabIndex(u)

                End If
                ' The stage scan for a node stops at the first stage whose active range,
                ' WallBottomActive to WallTopActive, does not contain the node's elevation EL(u).
                For w = 0 To SE.Count - 1
                    If PARAM_R.RES.EL(u) > SE(w).WallTopActive Then
                        Exit For
                    Else
                        If PARAM_R.RES.EL(u) < SE(w).WallBottomActive Then
                            Exit For
                        End If
                    End If

                    ' The positive record keeps the largest moment-to-capacity ratio above 0,
                    ' guarded against division by zero. Moment 40 over capacity 80 gives 0.5,
                    ' which replaces a stored 0.3.
                    If PARAM_R.RES.CapacityPositive(u, w) <> 0 Then
                        ret0 = PARAM_R.RES.Moment(u, w) / PARAM_R.RES.CapacityPositive(u, w)
                        If ret0 > ret(v) Then
                            ret(v) = ret0
                            rBLt(v) = u
                            rSTt(v) = w
                            rPt(v) = PARAM_R.RES.Pressure(u, w)
                            rMt(v) = PARAM_R.RES.Moment(u, w)
                        End If
                    End If
                    ' The negative record keeps the most negative ratio, starting from 0. Moment
                    ' -30 over capacity 60 gives -0.5 and is taken; -30 over -60 gives +0.5 and is
                    ' not.
                    If PARAM_R.RES.CapacityNegative(u, w) <> 0 Then
                        ret0 = PARAM_R.RES.Moment(u, w) / PARAM_R.RES.CapacityNegative(u, w)
                        If ret0 < rt(v) Then
                            rt(v) = ret0
                            reBLt(v) = u
                            reSTt(v) = w
                            rPet(v) = PARAM_R.RES.Pressure(u, w)
                            rMet(v) = PARAM_R.RES.Moment(u, w)
                        End If
                    End If
                    ' Without a capacity the raw moment decides. It is compared with rMt(v), which
                    ' the ratio path also writes, so such a node must exceed the moment stored by
                    ' either path.
                    If PARAM_R.RES.CapacityPositive(u, w) = 0 Then
                        If PARAM_R.RES.Moment(u, w) > rMt(v) Then
                            rBLt(v) = u
                            rSTt(v) = w
                            rPt(v) = PARAM_R.RES.Pressure(u, w)
                            rMt(v) = PARAM_R.RES.Moment(u, w)
                        End If
                    End If
                    If PARAM_R.RES.CapacityNegative(u, w) = 0 Then
                        If PARAM_R.RES.Moment(u, w) < rMet(v) Then
                            reBLt(v) = u
                            reSTt(v) = w
                            rPet(v) = PARAM_R.RES.Pressure(u, w)
                            rMet(v) = PARAM_R.RES.Moment(u, w)
                        End If
                    End If
                Next w
            Next u

        End If


        ' Outputs are reallocated, replacing the arrays the caller passed. Moments are returned as
        ' absolute values, while pressures keep their sign.
        ReDim rBL(NumOfSegments)
        ReDim rBLe(NumOfSegments)
        ReDim rBST(NumOfSegments)
        ReDim rBSTe(NumOfSegments)
        ReDim rM(NumOfSegments)
        ReDim rMe(NumOfSegments)
        ReDim rP(NumOfSegments)
        ReDim rPe(NumOfSegments)
        For u = 0 To NumOfSegments

            rBL(u) = rBLt(u)
            rBST(u) = rSTt(u)
            rP(u) = rPt(u)
            rM(u) = Math.Abs(rMt(u))
            rBLe(u) = reBLt(u)
            rBSTe(u) = reSTt(u)
            rPe(u) = rPet(u)
            rMe(u) = Math.Abs(rMet(u))
        Next u
    End Sub

    ''' <summary>
    ''' Redesigns every distinct support of section ActiveDS without dialogs and logs the results,
    ''' then retries the tiebacks geotechnically. Supports are listed from s, but RedesignSupport
    ''' gets AllProjectInfo.DesignSections, so s should be AllProjectInfo.DesignSections(ActiveDS).
    ''' An empty support list returns at once and leaves LogString unchanged.
    ''' </summary>
    Public Sub Redesign_DesignSection_All(ByRef s As SummaryTableBuilder.DesignSection, ByRef ab As RedesignSettings, ByRef ActiveDS As Integer, ByRef LogString As String, ByRef AllProjectInfo As ProjectModel, ByVal doAutoColumn As Boolean)
        Dim rStageIndex(), rDesignSectionIndex() As Integer
        Dim rMessage As String = ""

        If s.Supports2.Count = 0 Then Exit Sub
        Dim n As Integer = s.Supports2.Count - 1
        Dim SupportTypes(n) As Integer
        Dim SupportDNumber(n), SupportNumber(n) As Integer
        Dim uu As Integer
        ' Parallel arrays per support: its position in Supports2, its type code, and the Index of
        ' the section record it uses.
        For uu = 0 To n
            SupportNumber(uu) = uu
            SupportTypes(uu) = s.Supports2(uu).Type
            SupportDNumber(uu) = s.Supports2(uu).Index
        Next uu
        Dim i, j, k As Integer
' Removes later supports whose Type and Index both match an earlier one, so each shared section is
' redesigned once, by the first support that uses it. A removal shortens the arrays, so the scan
' restarts at L0 from the current i; k starts at 0. Types 1,1,0 with Index 3,3,5 leave positions 0
' and 2.
L0:
        n = SupportTypes.GetUpperBound(0)
        For i = k To n - 1
            For j = i + 1 To n
                If SupportTypes(i) = SupportTypes(j) Then
                    If SupportDNumber(i) = SupportDNumber(j) Then
                        Array_RemoveItem(SupportTypes, j)
                        Array_RemoveItem(SupportNumber, j)
                        Array_RemoveItem(SupportDNumber, j)
                        k = i
                        GoTo L0

                    End If
                End If
            Next j
        Next i
        Dim qed As Double
        Dim Redesigned As Boolean
        n = SupportTypes.GetUpperBound(0)
        ' DoWarn False suppresses every dialog. rMessage is cleared before each call, so each log
        ' entry holds only that support's text.
        For uu = 0 To n
            rMessage = ""
            RedesignSupport(AllProjectInfo.DesignSections, ActiveDS, SupportNumber(uu), False, rMessage, False, AllProjectInfo, doAutoColumn)
            LogString += vbNewLine & "Support ID" & """" & SupportTypes(uu) & """"
            LogString += rMessage & vbNewLine
        Next uu
        LogString += rMessage


        ' Second pass over all supports, including those skipped above: tiebacks (type 0) with a
        ' negative WallIndexEnd get a geotechnical redesign. Any exception from it counts as not
        ' redesigned.
        n = s.Supports2.Count - 1
        For uu = 0 To n
            If s.Supports2(uu).Type = 0 And s.Supports2(uu).WallIndexEnd < 0 Then
                ' Lfix is kept from before the redesign so the log can show it next to the Lfix of
                ' each support the routine reports.
                qed = AllProjectInfo.DesignSections(ActiveDS).Supports2(uu).Lfix

                Try
                    Redesigned = Calculations.Tieback.Redesign_TiebackSupportGEO(uu, ActiveDS, AllProjectInfo.Slots, AllProjectInfo.Borings(AllProjectInfo.DesignSections(ActiveDS).BoringIndex), AllProjectInfo.GeneralInfo, rStageIndex, rDesignSectionIndex, AllProjectInfo.Sleeves, AllProjectInfo.DesignSections, True, True, AllProjectInfo)
                Catch ex As Exception
                    Redesigned = False
                End Try

                If Redesigned = True Then

                    ' One suggestion line per returned entry, naming the support at rStageIndex(z)
                    ' in section rDesignSectionIndex(z), the earlier Lfix rounded to 2 decimals,
                    ' and that support's current Lfix.
                    For z = 0 To rStageIndex.GetUpperBound(0)

                        LogString &= vbNewLine & "       (try increasing slab " & rStageIndex(z) & Pana & " from stage # " & rDesignSectionIndex(z) & " L = " & Math.Round(qed, 2) & AllProjectInfo.GeneralInfo.Panel & " " & AllProjectInfo.DesignSections(rDesignSectionIndex(z)).Supports2(rStageIndex(z)).Lfix & ")" & AllProjectInfo.GeneralInfo.Panel & vbNewLine
                    Next z
                End If
            End If
        Next uu

    End Sub
    ''' <summary>
    ''' Counterpart of Redesign_DesignSection_All for one passed section. It uses the same
    ''' de-duplication, then runs RedesignSupportSingleDS on s with the Tiebacks and Struts lists,
    ''' then the single-section geotechnical tieback routine, whose suggestions index s.Supports2
    ''' directly.
    ''' </summary>
    Public Sub Redesign_All_SupportsChangeSections(ByRef s As SummaryTableBuilder.DesignSection, ByRef ab As RedesignSettings, ByRef ActiveDS As Integer, ByRef LogString As String, ByRef AllProjectInfo As ProjectModel, ByRef Tiebacks() As Calculations.Tieback, ByRef Struts As List(Of StrutSection), ByVal DoLessOptimization As Boolean)
        Dim rMessage As String
        Dim rStageIndex() As Integer

        If s.Supports2.Count = 0 Then Exit Sub
        Dim n As Integer = s.Supports2.Count - 1
        Dim SupportTypes(n) As Integer
        Dim SupportDNumber(n), SupportNumber(n) As Integer
        Dim uu As Integer
        For uu = 0 To n
            SupportNumber(uu) = uu
            SupportTypes(uu) = s.Supports2(uu).Type
            SupportDNumber(uu) = s.Supports2(uu).Index
        Next uu
        Dim i, j, k As Integer
' Same de-duplication by Type and Index as in Redesign_DesignSection_All, restarting the scan
' after each removal.
L0:
        n = SupportTypes.GetUpperBound(0)
        For i = k To n - 1
            For j = i + 1 To n
                If SupportTypes(i) = SupportTypes(j) Then
                    If SupportDNumber(i) = SupportDNumber(j) Then
                        Array_RemoveItem(SupportTypes, j)
                        Array_RemoveItem(SupportNumber, j)
                        Array_RemoveItem(SupportDNumber, j)
                        k = i
                        GoTo L0

                    End If
                End If
            Next j
        Next i
        n = SupportTypes.GetUpperBound(0)
        Dim qed As Double
        Dim Redesigned As Boolean
        For uu = 0 To n
            rMessage = ""
            RedesignSupportSingleDS(s, SupportNumber(uu), False, rMessage, False, AllProjectInfo, Tiebacks, Struts, ActiveDS, DoLessOptimization)
            LogString += vbNewLine & "Support ID" & """" & SupportTypes(uu) & """"
            LogString += rMessage & vbNewLine
        Next uu
        LogString += rMessage


        n = s.Supports2.Count - 1
        For uu = 0 To n
            ' Same tieback selection: type 0 with a negative WallIndexEnd. Lfix is read from
            ' AllProjectInfo.DesignSections(ActiveDS), so ActiveDS should be the position of s.
            If s.Supports2(uu).Type = 0 And s.Supports2(uu).WallIndexEnd < 0 Then
                qed = AllProjectInfo.DesignSections(ActiveDS).Supports2(uu).Lfix

                Try
                    Redesigned = Calculations.Tieback.Redesign_TiebackSupportGEOSingleDS(uu, ActiveDS, Tiebacks, AllProjectInfo.Borings(s.BoringIndex), AllProjectInfo.GeneralInfo, rStageIndex, AllProjectInfo.Sleeves, s, True, True, AllProjectInfo)
                Catch ex As Exception
                    Redesigned = False
                End Try

                If Redesigned = True Then

                    For z = 0 To rStageIndex.GetUpperBound(0)
                        LogString &= vbNewLine & "       (try increasing slab " & rStageIndex(z) & " L = " & Math.Round(qed, 2) & AllProjectInfo.GeneralInfo.Panel & " " & s.Supports2(rStageIndex(z)).Lfix & Pana & ")" & AllProjectInfo.GeneralInfo.Panel & vbNewLine
                    Next z
                End If
            End If
        Next uu

    End Sub
    ' The walls whose shear reinforcement a redesign of wall StepIndex of section SectionIndex
    ' looks at: this wall (c1c, c1s; its shear factor of safety rM1 = capacity RES.bk over the
    ' shear RES.bl), and, when the redesign goes by the critical wall, every wall of every
    ' section that uses the same wall section (rBL section, rST wall, rOK: its factor of safety
    ' is at least 1), the one of lowest factor being c0sll, c0ssl (rM0). c0u counts them; c1sl
    ' is this wall's place in that list; cup0/cup1 say whether those walls' concrete is plain.
    ' cq, the critical stage of the results, is not needed: the factors are the walls' envelopes.
    Public Sub DetermineCriticalWallOrWallementShear(ByRef StepIndex As Integer, ByRef SectionIndex As Integer, ByRef DoRedesignBasedOnCriticalM As Boolean, ByRef cq As Integer, ByRef s() As SummaryTableBuilder.DesignSection, ByRef rBL() As Integer, ByRef rST() As Integer, ByRef rOK() As Boolean, ByRef rM1 As Double, ByRef c0sll As Integer, ByRef c0ssl As Integer, ByRef cup0 As Boolean, ByRef c0u As Integer, ByRef rM0 As Double, ByRef c1c As Integer, ByRef c1s As Integer, ByRef cup1 As Boolean, ByRef c1sl As Integer)
        ' This wall starts as both the current wall and the critical candidate; c1sl is set once
        ' the wall is added to the list.
        c1c = SectionIndex : c1s = StepIndex
        rM1 = WallShearFS(s(c1c).Walls(c1s).Settings)
        c0sll = c1c : c0ssl = c1s : rM0 = rM1 : c1sl = 0
        Dim rLm As Double
        ' cup1 comes from WallUsesRConcrete's second argument for this wall, and cup0 starts equal
        ' to it; the rLm result is not used here.
        WallUsesRConcrete(CType(s(c1c).GetWallSection(c1s, CountryLookup.Project3D), [Wall]), cup1, rLm, s(c1c).ProjectInfo)
        cup0 = cup1
        ' Walls are grouped by MyWall.MyWallIndex; only walls with the same value as this one are
        ' compared.
        Dim sectionOf As Integer = s(c1c).Walls(c1s).MyWall.MyWallIndex
        Dim bl As New List(Of Integer), st As New List(Of Integer), ok As New List(Of Boolean)
        For i As Integer = 0 To s.GetUpperBound(0)
            ' Empty slots in the section array are skipped.
            If s(i) Is Nothing Then Continue For
            For j As Integer = 0 To s(i).Walls.Count - 1
                Dim isThis As Boolean = (i = c1c AndAlso j = c1s)
                If Not isThis Then
                    ' Without DoRedesignBasedOnCriticalM only this wall passes, so the list holds
                    ' one entry and rM0 equals rM1.
                    If Not DoRedesignBasedOnCriticalM OrElse s(i).Walls(j).MyWall.MyWallIndex <> sectionOf Then Continue For
                End If
                Dim fs As Double = WallShearFS(s(i).Walls(j).Settings)
                If isThis Then c1sl = bl.Count
                bl.Add(i) : st.Add(j) : ok.Add(fs >= 1.0)
                ' A strict comparison starting from rM1 means a wall replaces the candidate only
                ' when it is weaker than every wall so far, so on a tie the earlier wall is kept,
                ' this one first. With this wall at 1.4 and another at 0.8, rM0 becomes 0.8 with
                ' that wall's indices.
                If fs < rM0 Then
                    rM0 = fs : c0sll = i : c0ssl = j
                    WallUsesRConcrete(CType(s(i).GetWallSection(j, CountryLookup.Project3D), [Wall]), cup0, rLm, s(i).ProjectInfo)
                End If
            Next
        Next
        ' The lists become arrays, replacing the caller's. c0u is their length, at least 1, since
        ' this wall is always added.
        rBL = bl.ToArray : rST = st.ToArray : rOK = ok.ToArray
        c0u = bl.Count
    End Sub

    ' Shear factor of safety of a wall: the shear capacity over the largest shear (Double.MaxValue
    ' when there is no shear).
    Private Function WallShearFS(ByRef wL As WallSolver) As Double
        ' Absolute values make the sign irrelevant: capacity 120 and shear -80 give 1.5. A missing
        ' solver or zero shear gives Double.MaxValue, so that wall never becomes the critical one.
        If wL Is Nothing OrElse Math.Abs(wL.RES.bl) <= 0 Then Return Double.MaxValue
        Return Math.Abs(wL.RES.bk / wL.RES.bl)
    End Function

    ''' <summary>
    ''' Picks the wall to redesign and hands it to the per-wall overload. The target is the critical
    ''' wall from DetermineCriticalWallOrWallementShear when its factor is lower than this wall's,
    ''' otherwise this wall. This wall's concrete decides whether anything happens. A wall that does
    ''' not use reinforced concrete is left alone with no message; one whose rLm is zero or negative
    ''' gets "Section with No Concrete.".
    ''' </summary>
    Public Sub Redesign_WallShearReinforcement(ByRef s() As SummaryTableBuilder.DesignSection, ByVal SectionIndex As Integer, ByRef StepIndex As Integer, ByRef DoRedesignBasedOnCriticalM As Boolean, ByRef RedesignMessage As String, ByRef AllProjectInfo As ProjectModel)
        Dim rBL(), rST() As Integer
        Dim rOK() As Boolean
        Dim rM1 As Double
        Dim c1sl As Integer
        Dim c1c As Integer
        Dim c1s As Integer
        Dim cup0 As Boolean
        Dim cup1 As Boolean
        Dim rM0 As Double
        Dim c0u As Integer
        Dim c0sll As Integer
        Dim c0ssl As Integer
        Dim cq As Integer = s(SectionIndex).Walls(StepIndex).Settings.RES.cf
        DetermineCriticalWallOrWallementShear(StepIndex, SectionIndex, DoRedesignBasedOnCriticalM, cq, s, rBL, rST, rOK, rM1, c0sll, c0ssl, cup0, c0u, rM0, c1c, c1s, cup1, c1sl)
        Dim rLm As Double
        Dim bi = CType(s(c1c).GetWallSection(c1s, AllProjectInfo), [Wall])
        Dim Cup As Boolean
        Dim usesRConcrete As Boolean = WallUsesRConcrete(bi, Cup, rLm, s(c1c).ProjectInfo)
        Dim C0Listsl As Integer = c1c
        Dim C0Lists As Integer = c1s
        ' Strictly lower: with DoRedesignBasedOnCriticalM False, rM0 equals rM1 and this wall
        ' stays the target.
        If rM0 < rM1 Then
            C0Listsl = c0sll
            C0Lists = c0ssl
        End If

        If usesRConcrete = True Then
            If rLm <= 0 Then
                RedesignMessage &= vbNewLine & "Section with No Concrete."
            Else
                bi = CType(s(C0Listsl).GetWallSection(C0Lists, AllProjectInfo), [Wall])
                Redesign_WallShearReinforcement(bi, s(C0Listsl).ProjectInfo, s(C0Listsl), C0Lists, RedesignMessage, s(C0Listsl).Walls(C0Lists).Settings, AllProjectInfo)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Offers combinations of shear rebar and vertical spacing for one wall and stores the user's
    ''' pick in the project's wall record. Types 1, 4 and 5 qualify only when reinforced and not
    ''' plain concrete; soil nails always qualify; other types return unchanged. The current
    ''' capacity sets a floor. Candidates are the spacings from RES.bn to RES.bm combined with bars
    ''' whose Diameter is at least RES.bp, and those whose steel per area exceeds the floor are
    ''' sorted and listed.
    ''' </summary>
    Public Sub Redesign_WallShearReinforcement(ByRef bi As [Wall], ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef CurrentSection As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer, ByRef RedesignMessage As String, ByRef wL As WallSolver, ByRef AllProjectInfo As ProjectModel)
        Dim DoRedesignShear As Boolean = False
        Select Case bi.WallType
            Case WallEnum.CompositeWall, WallEnum.RCWall, WallEnum.SheetPile 'Not SoilNails
                If bi.UseReinforcement And bi.UsePlainConcrete = False Then
                    DoRedesignShear = True
                End If
            Case WallEnum.SoilNails
                DoRedesignShear = True
        End Select

        If DoRedesignShear = True Then
            Dim Vl As Double = bi.Diaphragm(0).ShearRebar.SteelArea 'Cm2 Or IN2
            Dim Vtotal As Double = wL.RES.bl
            ' Current steel per area: doubled for types 1, 4 and 5, scaled by FlangeWidth over
            ' ShearSpacingHorizontal for soil nails, then divided by the vertical spacing times
            ' Span.
            Select Case bi.WallType

                Case WallEnum.CompositeWall, WallEnum.RCWall, WallEnum.SheetPile 'Not SoilNails
                    Vl *= 2
                Case WallEnum.SoilNails
                    DoRedesignShear = True
                    Vl *= bi.Diaphragm(0).FlangeWidth / bi.Diaphragm(0).ShearSpacingHorizontal 'Per M2 of Shortcrete or Per ft2 of shortcrete
            End Select
            Vl *= BinaryResources.GetDouble(9) / (bi.Diaphragm(0).ShearSpacingVertical * ProjInfo.Span) 'Second term change unit from cm2 to m2.
            Dim ShearStrength As Double = wL.RES.bw
            Dim DesignStrength As Double
            ' The required value is the current steel times RES.bw times GetDouble(493), but never
            ' below RES.bk. A candidate must exceed it strictly to be listed.
            DesignStrength = Vl * ShearStrength * BinaryResources.GetDouble(493)
            DesignStrength = Math.Max(DesignStrength, wL.RES.bk)
            Dim CDts As Double = wL.RES.bn
            Dim CDtE As Double = wL.RES.bm
            Dim i As Integer = 0
            Dim BarDT(3) As Double
            Dim candidateRebars(2) As SlabDesign.Rebar
            ' Code 1 takes its four spacings from resources. Other codes build them from fixed
            ' numbers times CF. The three candidate bars of each system are looked up by display
            ' name.
            If ProjInfo.UnitSystem = RedesignUnitSystem.CH_KN_M Then
                BarDT(0) = BinaryResources.GetDouble(15)
                BarDT(1) = BinaryResources.GetDouble(92)
                BarDT(2) = BinaryResources.GetDouble(93)
                BarDT(3) = BinaryResources.GetDouble(95)
                candidateRebars(0) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2Ø28 [m=9.87kg/m ; A=12.32cm²]")
                candidateRebars(1) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Ø30/20 [Q-212 ; 8.48cm²]")
                candidateRebars(2) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Ø34 [m=6.81kg/m ; A=9.08cm²]")
            Else
                ' CInt rounds to the nearest integer with ties to even, so a ratio of 2.5 gives CF
                ' 2 and 3.5 gives 4. With UnitSystem 2 both Dx values come from MaterialTable(1),
                ' so CF is 1.
                Dim CF As Integer = CInt(MaterialTable(1).Dx / MaterialTable(ProjInfo.UnitSystem - 1).Dx)
                BarDT(0) = 10 * CF
                BarDT(1) = BinaryResources.GetDouble(494) * CF
                BarDT(2) = 15 * CF
                BarDT(3) = BinaryResources.GetInt(76) * CF
                candidateRebars(0) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "2#8(25mm) [m=3.31lb/ft ; A=2.47in²]")
                candidateRebars(1) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "#4(13mm)/W10(W-D5) [m=0.02lb/ft ; A=0.10in²]")
                candidateRebars(2) = SlabDesign.RebarFrom(CountryLookup.Rebars(), "#5(16mm) [m=2.27lb/ft ; A=1.82in²]")
            End If
            Dim OptBarDT() As Double
            Dim OptModulus() As Double
            Dim OptRebars() As SlabDesign.Rebar
            Dim ModulusOFE As Double
            Dim ModulusOFEIndex As Integer = -1
            ' Four spacings times three bars give up to twelve candidates. Each one's steel per
            ' area is computed as for Vl, but with BarDT(i) as the vertical spacing.
            For i = 0 To BarDT.GetUpperBound(0)
                If BarDT(i) >= wL.RES.bn Then
                    If BarDT(i) <= wL.RES.bm Then
                        For kkk = 0 To candidateRebars.GetUpperBound(0)
                            If candidateRebars(kkk).Diameter >= wL.RES.bp Then

                                ModulusOFE = candidateRebars(kkk).SteelArea
                                Select Case bi.WallType
                                    Case WallEnum.CompositeWall, WallEnum.RCWall, WallEnum.SheetPile 'Not SoilNails
                                        ModulusOFE *= 2
                                    Case WallEnum.SoilNails
                                        DoRedesignShear = True
                                        ModulusOFE *= bi.Diaphragm(0).FlangeWidth / bi.Diaphragm(0).ShearSpacingHorizontal 'Per M2 of Shortcrete or Per ft2 of shortcrete
                                End Select

                                ModulusOFE *= BinaryResources.GetDouble(9) / (BarDT(i) * ProjInfo.Span) 'Second term change unit from cm2 to m2.
                                If ModulusOFE > DesignStrength Then
                                    ModulusOFEIndex += 1
                                    ' The arrays grow by one per kept candidate and stay parallel:
                                    ' spacing, bar and steel per area share an index.
                                    ReDim Preserve OptBarDT(ModulusOFEIndex), OptRebars(ModulusOFEIndex), OptModulus(ModulusOFEIndex)
                                    OptBarDT(ModulusOFEIndex) = BarDT(i)
                                    OptRebars(ModulusOFEIndex) = candidateRebars(kkk)
                                    OptModulus(ModulusOFEIndex) = ModulusOFE
                                End If


                            End If
                        Next

                    End If
                End If
            Next
            ' With no qualifying candidate, the wall and RedesignMessage stay unchanged.
            If ModulusOFEIndex >= 0 Then
                If ModulusOFEIndex > 0 Then
                    ' Exchange sort, ascending by steel per area, that moves spacing and bar
                    ' along, so the first option is the least steel that still qualifies.
                    For u = 0 To ModulusOFEIndex - 1
                        For v = u + 1 To ModulusOFEIndex
                            If OptModulus(v) < OptModulus(u) Then
                                SwapValues(OptModulus(u), OptModulus(v))
                                SwapValues(OptBarDT(u), OptBarDT(v))
                                Dim rxm = OptRebars(u) : OptRebars(u) = OptRebars(v) : OptRebars(v) = rxm
                            End If
                        Next
                    Next
                    ' At most 11 options, positions 0 to 10, are kept. When all twelve candidates
                    ' qualify, the one with the most steel is dropped.
                    If ModulusOFEIndex > 10 Then
                        ModulusOFEIndex = 10
                        ReDim Preserve OptModulus(10)
                        ReDim Preserve OptBarDT(10)
                        ReDim Preserve OptRebars(10)
                    End If
                End If
                Dim Select_Options_As_String(ModulusOFEIndex) As String
                Dim TempCnt As Integer = 0
                For TempCnt = 0 To ModulusOFEIndex
                    ' Each option's text gives the bar name, its area, the spacing rounded to 2
                    ' decimals and the steel per area rounded to GeneralInfo.Precision, with
                    ' GeneralInfo.Texture, Finish and Panel between them.
                    Select_Options_As_String(TempCnt) = "Bars = " & OptRebars(TempCnt).Name & Pana & "Ast = " & OptRebars(TempCnt).SteelArea & AllProjectInfo.GeneralInfo.Texture & "Resistance = " & Math.Round(OptBarDT(TempCnt), 2) & AllProjectInfo.GeneralInfo.Finish & Npa(101) & Math.Round(OptModulus(TempCnt), AllProjectInfo.GeneralInfo.Precision) & AllProjectInfo.GeneralInfo.Texture & Npa(102) & AllProjectInfo.GeneralInfo.Panel
                Next
                ' OptionIndex maps each position to itself, so mindesign is the position read from
                ' the form's MyVAL.
                Dim OptionIndex(ModulusOFEIndex) As Integer
                For TempCnt = 0 To ModulusOFEIndex
                    OptionIndex(TempCnt) = TempCnt
                Next
                ' The form receives the positions, the steel per area and the option texts, and
                ' its MyVAL is read right after construction.
                Dim Select_Frm As New HelixPile.FRM_OptimizeSlabsSelect(OptionIndex, OptModulus, Select_Options_As_String)
                Dim mindesign As Integer = OptionIndex(Select_Frm.MyVAL)
                ' The choice is written to AllProjectInfo.Walls at the section's MyWallIndex for
                ' StageIndex, not to bi, so the project's wall record changes.
                If mindesign >= 0 Then
                    AllProjectInfo.Walls(CurrentSection.MyWallIndex(StageIndex)).Diaphragm(0).ShearSpacingVertical = OptBarDT(mindesign)
                    AllProjectInfo.Walls(CurrentSection.MyWallIndex(StageIndex)).Diaphragm(0).ShearRebar = OptRebars(mindesign)
                    RedesignMessage &= Vn & "Wall with index """ & CurrentSection.MyWallIndex(StageIndex) & """ and Name =  """ & AllProjectInfo.Walls(CurrentSection.MyWallIndex(StageIndex)).Name & """  Had been optimized: "
                    RedesignMessage &= Vn & Math.Round(OptBarDT(mindesign), 2) & AllProjectInfo.GeneralInfo.Finish & Npa(105) & OptRebars(mindesign).Name & Npa(106)
                End If

            End If
        End If

    End Sub

    ' Ends a group of fields in the redesign settings string: RedesignToString writes it after each group, and
    ' StringToRedesign reads each group's last field up to it and steps over it with "y += vv.Length + 2" (two characters).
    Private Const Pana As String = vbCrLf
End Module
