Imports System.Math
Imports System.Linq

Partial Module SectionModule

    Partial Public Class PrestressParameters

        ''' <summary>
        ''' Fills the fields from the child elements of a prestress node, matching each one by local
        ''' name. Unknown names are ignored. Element text reaches each field through Visual Basic's
        ''' implicit conversion, so text that does not convert to a numeric field's type throws.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)
            For Each Node As Xml.XmlNode In Nodes
                Select Case Node.LocalName
                    Case "PrestressType" : PrestressType = Node.InnerText
                    Case "PrestressMatType" : PrestressMatType = Node.InnerText


                    Case "PrestressBarIndex" : PrestressBarIndex = Node.InnerText
                    Case "PrestressBarLayout" : PrestressBarLayout = Node.InnerText
                    Case "PrestressBar_cToOuter" : PrestressBar_cToOuter = Node.InnerText
                    Case "PrestressBar_spaceX" : BarDiameter = Node.InnerText
                    Case "PrestressBar_spaceY" : BarSpacing = Node.InnerText

                    Case "PrestressSet_NbarsX" : PrestressSet_NbarsX = Node.InnerText
                    Case "PrestressSet_NbarsY" : PrestressSet_NbarsY = Node.InnerText

                    Case "StrengthPercentAtJacking" : StrengthPercentAtJacking = Node.InnerText
                    Case "jackAtStressLimit" : jackAtStressLimit = Node.InnerText
                    Case "jackPercentage" : jackPercentage = Node.InnerText

                    Case "ti" : InitialStress = Node.InnerText
                    Case "td" : DesignStress = Node.InnerText
                    Case "tf" : FinalStress = Node.InnerText
                    Case "CE" : ConcreteEfficiency = Node.InnerText
                    Case "H" : Height = Node.InnerText

                    ' Each ReinforcementLayer element appends a new layer and fills that last
                    ' entry. Layers therefore build up in document order, after any layers already
                    ' in the list before the call.
                    Case "ReinforcementLayer" : Layers.Add(New ReinforcementLayer) : SteelBeamHelpers.ReadReinforcementLayerXML(Node, Layers(Layers.Count - 1))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Copies every setting onto S2 field by field. The layers are duplicated one at a time
        ''' with copyReinforcmentLayer and appended to S2.Layers, so they go after whatever S2
        ''' already holds.
        ''' </summary>
        Public Sub Copy(ByRef S2 As PrestressParameters)
            S2.PrestressType = PrestressType
            S2.PrestressMatType = PrestressMatType
            S2.PrestressBarIndex = PrestressBarIndex
            S2.PrestressBarLayout = PrestressBarLayout
            S2.PrestressBar_cToOuter = PrestressBar_cToOuter
            S2.BarDiameter = BarDiameter
            S2.BarSpacing = BarSpacing
            S2.PrestressSet_NbarsX = PrestressSet_NbarsX
            S2.PrestressSet_NbarsY = PrestressSet_NbarsY
            S2.StrengthPercentAtJacking = StrengthPercentAtJacking
            S2.jackAtStressLimit = jackAtStressLimit
            S2.jackPercentage = jackPercentage
            S2.InitialStress = InitialStress
            S2.FinalStress = FinalStress
            S2.DesignStress = DesignStress
            S2.ConcreteEfficiency = ConcreteEfficiency
            S2.Height = Height
            ' A Nothing layer list is skipped rather than copied, which leaves S2.Layers as it
            ' was.
            If Layers IsNot Nothing Then
                For j As Integer = 0 To Layers.Count - 1
                    Dim NewLayer As New ReinforcementLayer
                    NewLayer = copyReinforcmentLayer(Layers(j))
                    S2.Layers.Add(NewLayer)
                Next j
            End If
        End Sub

        ''' <summary>
        ''' Scales only lengths by the factor U.D: the three bar dimensions here and, in each layer,
        ''' the radius, covers and end coordinates. Each layer's bar is converted separately through
        ''' SlabDesign.ModifyUnits_Rebar. For example, with U.D = 1000 a BarSpacing of 0.15 becomes
        ''' 150, and it is then rounded to U.i decimals if DoRound is set.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            PrestressBar_cToOuter *= U.D
            BarDiameter *= U.D
            BarSpacing *= U.D
            ' Rounding applies only to these three prestress dimensions. Layer geometry is scaled
            ' but not rounded here, while DoRound is passed on so the bar conversion handles its
            ' own rounding.
            If DoRound Then
                PrestressBar_cToOuter = Round(PrestressBar_cToOuter, U.i)
                BarDiameter = Round(BarDiameter, U.i)
                BarSpacing = Round(BarSpacing, U.i)
            End If
            For Each Lay As ReinforcementLayer In Layers
                SlabDesign.ModifyUnits_Rebar(Lay.Bar, U, DoRound)
                Lay.Radius *= U.D
                Lay.Cover *= U.D
                Lay.ClearCover *= U.D
                Lay.cIsToOuter *= U.D
                Lay.X1 *= U.D
                Lay.X2 *= U.D
                Lay.Y1 *= U.D
                Lay.Y2 *= U.D
            Next
        End Sub

        ''' <summary>
        ''' Points every layer at the same bar, RB.Section, whatever bar each layer had before.
        ''' </summary>
        Public Sub ResetUserBars(ByRef RB As RebarUnits.UnitEntry)
            For Each RL As ReinforcementLayer In Layers
                RL.Bar = RB.Section
            Next
        End Sub
        ''' <summary>
        ''' Writes the settings as one record, with each value followed by the delimiter d. The
        ''' order is the one FromString reads back, so adding or moving a value here needs the same
        ''' change there. PrestressMatType is not written because FromString derives it from the bar
        ''' index.
        ''' </summary>
        Public Overloads Function ToString(ByRef bx As Double, ByRef d As String) As String
            Dim S As String = ""
            S &= CStr(PrestressType) & d
            S &= CStr(PrestressBarIndex) & d
            S &= CStr(PrestressBarLayout) & d
            S &= CStr(PrestressBar_cToOuter) & d


            S &= CStr(BarDiameter) & d
            S &= CStr(BarSpacing) & d
            S &= CStr(PrestressSet_NbarsX) & d
            S &= CStr(PrestressSet_NbarsY) & d


            S &= CStr(jackAtStressLimit) & d
            S &= CStr(jackPercentage) & d

            S &= CStr(InitialStress) & d
            S &= CStr(DesignStress) & d
            S &= CStr(FinalStress) & d
            S &= CStr(ConcreteEfficiency) & d
            S &= CStr(Height) & d


            ' The count is written as Count minus one, the upper index, so FromString can loop 0
            ' To n. Two layers write 1, and an empty list writes -1, which FromString reads as no
            ' layers.
            Dim nLayers As Integer = Layers.Count - 1
            S &= CStr(nLayers) & d
            ' Each layer appends its own delimited fields through ReinforcementLayer.ToString,
            ' with bx passed through.
            For Each Lay As ReinforcementLayer In Layers
                S &= Lay.ToString(bx, d)
            Next
            Return S
        End Function
        ''' <summary>
        ''' Rebuilds the settings from a record made by ToString, reading values in the same order.
        ''' k is passed ByRef to every read, so each value starts where the previous one stopped. On
        ''' return k lies past this record, ready for the caller's next read.
        ''' </summary>
        Public Sub FromString(ByRef txt As String, ByRef bx As Double, ByRef Nstr As String, ByRef k As Integer)

            ' Clearing first makes the layers read below replace the current ones rather than add
            ' to them.
            Layers.Clear()
            PrestressType = UnitConversions.GetTextToCharNew(txt, k)
            PrestressBarIndex = UnitConversions.GetTextToCharNew(txt, k)
            PrestressBarLayout = UnitConversions.GetTextToCharNew(txt, k)

            PrestressBar_cToOuter = UnitConversions.GetTextToCharNew(txt, k)
            BarDiameter = UnitConversions.GetTextToCharNew(txt, k)
            BarSpacing = UnitConversions.GetTextToCharNew(txt, k)

            PrestressSet_NbarsX = UnitConversions.GetTextToCharNew(txt, k)
            PrestressSet_NbarsY = UnitConversions.GetTextToCharNew(txt, k)

            ' The material type is not in the record. It is recomputed from the bar index, so this
            ' line must stay after PrestressBarIndex is read.
            PrestressMatType = ReturnPrestressMatOnBarIndex(PrestressBarIndex)

            jackAtStressLimit = UnitConversions.GetTextToCharNew(txt, k)
            jackPercentage = UnitConversions.GetTextToCharNew(txt, k)

            InitialStress = UnitConversions.GetTextToCharNew(txt, k)
            DesignStress = UnitConversions.GetTextToCharNew(txt, k)
            FinalStress = UnitConversions.GetTextToCharNew(txt, k)
            ConcreteEfficiency = UnitConversions.GetTextToCharNew(txt, k)
            Height = UnitConversions.GetTextToCharNew(txt, k)


            ' This is the upper index written by ToString: a value of 1 reads two layers, and -1
            ' reads none.
            Dim nLayers As Integer = UnitConversions.GetTextToCharNew(txt, k)
            If nLayers >= 0 Then

                For j As Integer = 0 To nLayers
                    Dim Lay As New ReinforcementLayer
                    Lay.FromString(txt, k, bx, Nstr)
                    Layers.Add(Lay)
                Next
            End If
        End Sub

    End Class

    Partial Public Class ConcreteSection

        ''' <summary>
        ''' Defaults to 0, and the constant below names the value 1. Copy carries this field to the
        ''' copy, but Matches does not compare it.
        ''' </summary>
        Public ClearanceType As Integer = 0
        Public Const ClearanceTypeVariable As Integer = 1 'clearance type

        ''' <summary>
        ''' Upper index of the bottom groups in RSbot. Copy sets it from RSbot's actual bound, and
        ''' Matches loops 0 To nLbot over both sections' RSbot arrays.
        ''' </summary>
        Public nLbot As Integer

        Public AxialLoads() As Double, BarDiametersY() As Double
        Public AxialLoad As Double, AxialOffset As Double
        ' The shear below which the section needs no shear reinforcement (the share of phi Vc that
        ' the ACI shear design tests Vu against); the critical lengths of a beam are read from it.
        Public StirrupFreeShear As Double

        ''' <summary>
        ''' Free-form bar layers. ReturnTotalLongBarArea and ReturnMaxBar use these instead of the
        ''' face groups whenever UseUserRebars is set.
        ''' </summary>
        Public UserRebars As New List(Of ReinforcementLayer)

        Public Tsection_InnerFlange As New ReinforcementLayer
        Public Tsection_Web2ndLayer As New ReinforcementLayer

        Public SteelBeams As New List(Of PositionedSteelBeam)

        ''' <summary>
        ''' Section type codes share one run of integer constants with other settings.
        ''' CircularDivisor is used as an index into BinaryResources.GetDouble when circular user
        ''' bars are built.
        ''' </summary>
        Public Const TypeRectangular As Integer = 0, TypeTee As Integer = 1, LengthDecimals As Integer = 2, AreaDecimals As Integer = 3, TypeDouble As Integer = 4, TypeAngle As Integer = 5
        Public Const TypeChannel As Integer = 6, StressDecimals As Integer = 7, InertiaDecimals As Integer = 8, TypeComposite As Integer = 9, InertiaCoefficient As Integer = 10, CircularDivisor As Integer = 11

        ''' <summary>
        ''' Read through PrestressType() and PrestressMatIndex() below, and duplicated into a copy
        ''' through PrestressParameters.Copy.
        ''' </summary>
        Public Prestress As New PrestressParameters

        Public Const SideLeft As Integer = 0
        Public Const SlabLayerMiddle As Integer = 1, SlabLayerBottom As Integer = 2

        Public HasFlangeLayer As Boolean

        Public UseSingleLayer As Boolean = False
        Public UseFiberReinforcement As Boolean = False
        Public ElasticModulusSteel As Double = 0
        ''' <summary>
        ''' SectionType 0 gives an enabled, unflipped section with a flange. Any other value gives a
        ''' disabled, flipped section with no flange and 10 stirrup legs instead of 5.
        ''' </summary>
        Public Sub New(ByRef SectionType As Integer)
            Name = "..."

            If SectionType = 0 Then
                Type = 0 : IsEnabled = True : IsFlipped = False
                ElasticModulus = 0
                MomentOfInertiaX = 0 : InertiaY = 0
                FlangeThickness = 0.1 : WebThickness = 0.1 : FlangeWidth = 1.0 : Height = 0.3 : Height = 0.1 : Area = WebThickness * Height : N_stirrup_legs = 5
            Else
                Type = 0 : IsEnabled = False : IsFlipped = True
                ElasticModulus = 0
                MomentOfInertiaX = 0 : InertiaY = 0
                FlangeThickness = 0 : WebThickness = 0.1 : FlangeWidth = 0
                Height = 0.3 : Height = 0.1 : Area = WebThickness * Height : N_stirrup_legs = 10
            End If


            omega = 0
            ' Each face array gets one element and is filled at once, because
            ' AddReinforcementLinesFromRect and ResetUserBarLinesFromGeneral read RStop(0)
            ' directly.
            ReDim RStop(0) : ReDim RSbot(0) : ReDim RSleft(0) : ReDim RSright(0)
            RStop(0) = New RebarGroup : RSbot(0) = New RebarGroup : RSleft(0) = New RebarGroup : RSright(0) = New RebarGroup
            RStop(0).CentreCoord = 0.06 : RSbot(0).CentreCoord = 0.06 : RSleft(0).CentreCoord = 0.06 : RSright(0).CentreCoord = 0.06
            Shear_Spacing = 0 : Shear_Spacing_Critical = 0
            ' Every face starts with the first entry of CountryLookup.Rebars, so that table must
            ' be loaded before a section is built.
            RStop(0).Bar = CountryLookup.Rebars(0) : RSbot(0).Bar = CountryLookup.Rebars(0) : RSleft(0).Bar = CountryLookup.Rebars(0) : RSright(0).Bar = CountryLookup.Rebars(0)
            Theta = 1.5707963267949 : Alpha = 0.174532925199433
            Position = 0 : reinf_pos = 0
            ReinforcementIsDefined = False
            UseMultipleLayers = False : nLtop = 0 : nLbot = 0
            Weight = 0

            ' Strengths are looked up in CountryLookup's concrete and rebar steel tables, so those
            ' tables must be ready too. The design values and limits start at 0.
            ConcreteStrength = CountryLookup.Concrete(ConcMatIndex).Fc : ConcreteDesignStrength = 0
            SteelYieldStrength = CountryLookup.RebarSteel(RebarMatIndex).Ft(0) : DesignSteelYield = 0 : Fall = 0 : Fmax = 0 : Mmax = 0
            ShearRebar = CountryLookup.Rebars(0)
            ShearSpacingVertical = 0
            ShearSpacingHorizontal = 0
            Sv_crit = 0
            Sh_crit = 0
            IsSpiral = False
            ConcMatIndex = 0
            RebarMatIndex = 0
            TreatAsSlab = False
        End Sub
        ''' <summary>
        ''' Both functions forward to the Prestress settings, so callers such as Matches and
        ''' ReturnTotalLongBarArea can query the section directly.
        ''' </summary>
        Public Function PrestressMatIndex() As Integer
            Return Prestress.PrestressMatIndex2
        End Function
        Public Function PrestressType() As Integer
            Return Prestress.PrestressType
        End Function
    End Class
End Module
