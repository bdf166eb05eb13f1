Imports System.Math

Partial Module SlopeStability

    ''' <summary>
    ''' Builds the spring parameter text for a soil layer from its SpringType, joining values with
    ''' "/" after "k=". Linear and Jang produce the same two-value form. Elastic and
    ''' HyperbolicIncrease add the directional coefficients, reference pressure and exponent.
    ''' Inelastic uses interface friction and rkur.
    ''' </summary>
    Public Function PAR_ADD_SOILelastic(ByRef Layer As EarthPressure.SoilLayer2) As String
        Dim par As String = ""
        Select Case Layer.SpringType
            Case eSpringType.Linear
                par = "k=" & Layer.ElasticModulus & "/" & Layer.EurRatio
            Case eSpringType.Elastic, eSpringType.HyperbolicIncrease
                par = "k=" & Layer.ElasticModulus & "/" & Layer.EurRatio & "/" & Layer.Coefv & "/" & Layer.Coefh & "/" & Layer.Pref & "/" & Layer.ModulusExponent
            Case eSpringType.Inelastic
                par = "k=" & Layer.InterfaceFriction & "/" & Layer.rkur
            Case eSpringType.Jang
                par = "k=" & Layer.ElasticModulus & "/" & Layer.EurRatio
        End Select
        ' The Select has no Case Else, so any unlisted spring type leaves par empty. The function
        ' then returns Nothing rather than an empty string, and callers must handle Nothing.
        If par <> "" Then
            par = par & " kip/ft/in"
            Return par
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Produces two "(k=…)" entries: steel modulus under WallName and concrete modulus under
    ''' WallName &amp; "_C", each multiplied by tk. tk is the default resource value, a second
    ''' resource value when AnalysisType is 0, or projInfo.Width when AnalysisType is above 2. For
    ''' example, Width 2 and Esteel 29000 give "(k=&lt;name&gt;&lt;tab&gt;58000/in/ft)".
    ''' </summary>
    Public Function PAR_ADD_MAT(ByRef WallData As WallDesign.Wall, ByRef projInfo As ProjectInfoHelper.ProjectInfo2, ByRef WallName As String, ByVal AnalysisType As Integer) As String
        Dim tk As Double = BinaryResources.GetDouble(86)
        If AnalysisType = 0 Then tk = BinaryResources.GetDouble(305)
        If AnalysisType > 2 Then tk = projInfo.Width
        PAR_ADD_MAT = "(k=" & WallName & vbTab & WallData.Esteel * tk & "/in/ft)"
        PAR_ADD_MAT = PAR_ADD_MAT & "(k=" & WallName & "_C" & vbTab & WallData.Econc * tk & "/in/ft)"

        Return PAR_ADD_MAT
    End Function

    ''' <summary>Base spring methods of a support (BaseSpringMethod, the index of its combo box)</summary>
    Private Enum eMainSpringConstant
        ''' <summary>
        ''' Only BaseSpringMethod values above Tributary trigger the subgrade-spring stiffness
        ''' change in PAR_GEN_SLAB.
        ''' </summary>
        Tributary = 0
    End Enum
    ''' <summary>
    ''' Converts a slab support section into an effective area and inertia per unit spacing, scaled
    ''' by the modulus ratio E/grade. It appends an explanatory trace to o unless
    ''' FootingLoadFactors.IsEnabled. It returns one line carrying the slab name, elevation, SpName,
    ''' area, inertia, weight and an optional slave tag.
    ''' </summary>
    Public Function PAR_GEN_SLAB(ByRef SlabName As String, ByRef Sup As SoilReinforcement.Support,
                           ByRef Section As SectionModule.ConcreteSection, ByVal MomentID As Integer, ByVal IsInner As Boolean,
                           ByVal SpName As String, ByVal grade As Double, ByVal AnalysisType As Integer,
                               ByRef projInfo As ProjectInfoHelper.ProjectInfo2, ByRef o As String,
                               ByRef Ident As String, ByRef gp As SummaryTableBuilder.DesignSection, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef Project As CountryLookup.ProjectModel) As String
        Dim EffSlabThk As Double = BinaryResources.GetDouble(305)
        Dim EffSlabInertia As Double = BinaryResources.GetDouble(891)
        ' The divisors depend on AnalysisType. Above 2 they are 1/Span^2 and 1/Span^4, so dividing
        ' by them multiplies area by Span^2 and inertia by Span^4. This is the same scaling
        ' SLAB_SUPPORT_A and SLAB_SUPPORT_I apply in DesignMode. Example: Span 2 gives divisors
        ' 0.25 and 0.0625, so area ×4 and inertia ×16.
        If AnalysisType = 2 Then
            EffSlabThk = BinaryResources.GetDouble(236)
            EffSlabInertia = BinaryResources.GetDouble(308)
        End If
        If AnalysisType > 2 Then
            EffSlabThk = 1 / projInfo.Span ^ 2
            EffSlabInertia = 1 / projInfo.Span ^ 4
        End If
        Dim EffColumnInertia As Double
        ' Example: I=100, inertia divisor 1, Spacing 2, E/grade 2 gives 100/1/2*2 = 100.
        EffColumnInertia = (Section.MomentOfInertiaX / EffSlabInertia / Sup.Spacing) * (Section.ElasticModulus / grade)
        Dim EffColumnArea As Double = (Section.Area / EffSlabThk / Sup.Spacing) * (Section.ElasticModulus / grade)
        ' MomentEffective is a percentage, so 0 removes all bending stiffness and 50 halves it.
        EffColumnInertia = EffColumnInertia * (Sup.MomentEffective / 100)
        ' The stiffness adjustment is applied to the area only; the inertia is not scaled by it.
        Dim StiffAdjustValue As Double = Sup.StiffAdjustPercent / 100
        If Sup.AdjustStiffness = False Then StiffAdjustValue = 1
        EffColumnArea = EffColumnArea * StiffAdjustValue
        If Not FootingLoadFactors.IsEnabled Then
            o = Ident & TextDecoder.Decode("", 63420) & Sup.Elevation & TextDecoder.Decode("", 58422) & projInfo.Panel & TextDecoder.Decode("", 57900) & Section.Name & TextDecoder.Decode("", 63715)
            o = o & Ident & TextDecoder.Decode("", 60556)
            o = o & Ident & " = (" & Round(StiffAdjustValue, 3) & "*" & Round(Section.Area, 4) & projInfo.Texture & " / " & EffSlabThk & projInfo.Texture &
                TextDecoder.Decode("", 62378) & projInfo.Panel & TextDecoder.Decode("", 61523) & Sup.Spacing & TextDecoder.Decode("", 58422) & projInfo.Panel &
                "*" & Section.ElasticModulus & TextDecoder.Decode("", 58422) & projInfo.Hardener & " / " & grade & projInfo.Hardener &
                TextDecoder.Decode("", 63399) & Round(EffColumnArea, 6) & TextDecoder.Decode("", 58422) & projInfo.Panel & TextDecoder.Decode("", 59705) & projInfo.Panel & TextDecoder.Decode("", 63715)
        End If
        Dim ColumnWx As Double
        ColumnWx = Section.Weight
        ' Inner supports carry no bending stiffness. Because later steps only multiply
        ' EffColumnInertia, it stays zero.
        If IsInner = True Then
            EffColumnInertia = 0
            If Not FootingLoadFactors.IsEnabled Then o = o & Ident & TextDecoder.Decode("", 59153)
        Else
            If Not FootingLoadFactors.IsEnabled Then
                o = o & Ident & TextDecoder.Decode("", 61953) & Section.MomentOfInertiaX & projInfo.Primer & " / " & EffSlabInertia & projInfo.Primer &
                    TextDecoder.Decode("", 62378) & Sup.Spacing & TextDecoder.Decode("", 58422) & projInfo.Panel & "*" & Section.ElasticModulus &
                    TextDecoder.Decode("", 58422) & projInfo.Hardener & " / " & grade & projInfo.Hardener & TextDecoder.Decode("", 61112) & Sup.MomentEffective &
                    TextDecoder.Decode("", 59817) & EffColumnInertia & projInfo.Panel & TextDecoder.Decode("", 58422) & projInfo.Panel & TextDecoder.Decode("", 60933) & projInfo.Panel & TextDecoder.Decode("", 63715)
            End If
        End If
        ' With no effective moment, the weight term is dropped as well.
        If Sup.MomentEffective = 0 Then
            ColumnWx = 0
        End If
        If Not FootingLoadFactors.IsEnabled Then
            o = o & Ident & TextDecoder.Decode("", 63344) & Sup.LiveLoads(MomentID) & TextDecoder.Decode("", 61843) & Round(Section.Weight, 3) & TextDecoder.Decode("", 61166) & Round(Section.FlangeWidth, 3) & projInfo.Finish & TextDecoder.Decode("", 63715)
            If Not ColumnWx = 0 Then
                ' Spreads the section weight by flange width and span over the spacing. Example:
                ' Weight 0.05, FlangeWidth 1, Span 1, Spacing 2 gives 0.025.
                ColumnWx = ColumnWx * Section.FlangeWidth * projInfo.Span / Sup.Spacing
                o = o & Ident & TextDecoder.Decode("", 58748) & Round(Section.Weight, 3) & TextDecoder.Decode("", 62043) & Round(Section.FlangeWidth * projInfo.Span, 3) & projInfo.Panel &
                    TextDecoder.Decode("", 62616) & Round(Sup.Spacing, 3) & projInfo.Panel & TextDecoder.Decode("", 58294) & Round(ColumnWx, 5) & TextDecoder.Decode("", 63715)
            End If
            o = o & TextDecoder.Decode("", 62623) & Round(Sup.LiveLoads(MomentID) + ColumnWx, 5) & TextDecoder.Decode("", 57781)
            If Sup.MomentEffective = 0 Then
                o = o & Ident & TextDecoder.Decode("", 57360)
            End If
        End If
        Dim dt As String = Nothing
        ' Uses only the first soil layer flagged TreatSlabAsPlug; the loop exits after it. Kv
        ' comes from the support's base subgrade modulus. The returned multiplier scales the
        ' inertia, while dt receives the explanatory text.
        If Sup.MomentEffective > 0 And Sup.BaseSpringMethod > eMainSpringConstant.Tributary Then
            For SoilLayerID As Integer = 0 To Sup.TreatSlabAsPlug.GetUpperBound(0)
                If Sup.TreatSlabAsPlug(SoilLayerID) = True Then
                    Dim L_beam As Double = Sup.Lfree
                    If Sup.UseCustomUnbraced Then
                        ' With a custom unbraced length, the beam length is capped at twice LuV.
                        L_beam = Min(L_beam, Sup.LuV * 2)
                    End If
                    Dim Kv As Double = Sup.ReturnBaseSubgradeModulus(SoilLayerID, gp, Layers, Project.Slabs, Project.Borings, Project)

                    Dim mult As Double = Sup.SlabStiffnessChangeForSubgradeReactionSprings(Section, L_beam, Kv, projInfo, dt, Ident)

                    EffColumnInertia = EffColumnInertia * mult
                    ' The inertia has already been multiplied, so leaving here skips only the
                    ' text.
                    If FootingLoadFactors.IsEnabled Then Exit For
                    o = o & dt
                    o = o & Ident & TextDecoder.Decode("", 59514) & Round(mult, 3) & TextDecoder.Decode("", 63642) & Round(EffColumnInertia, 4) & TextDecoder.Decode("", 63715)
                    Exit For
                End If
            Next
        End If
        If Sup.MomentEffective > 0 Then
            ' Any plug-flagged layer removes the weight term entirely.
            For SoilLayerID As Integer = 0 To Sup.TreatSlabAsPlug.GetUpperBound(0)
                If Sup.TreatSlabAsPlug(SoilLayerID) = True Then
                    ColumnWx = 0
                    o = o & Ident & TextDecoder.Decode("", 58055)
                    Exit For
                End If
            Next
        End If
        Dim SlaveLang As String = ""
        If Sup.IsSlave Then SlaveLang = " (Slave)"
        ' Fields are joined in a fixed order: slab name, elevation, SpName, area, inertia, rounded
        ' weight, then the slave marker.
        PAR_GEN_SLAB = Ident & TextDecoder.Decode("", 60295) & SlabName & TextDecoder.Decode("", 58422) & Sup.Elevation & TextDecoder.Decode("", 58422) & SpName &
            TextDecoder.Decode("", 58422) & EffColumnArea & TextDecoder.Decode("", 58422) & EffColumnInertia & TextDecoder.Decode("", 58422) & Round(ColumnWx, 5) & SlaveLang & TextDecoder.Decode("", 59618)
    End Function
    ''' <summary>
    ''' Area per unit spacing, multiplied by StiffAdjustPercent/100 only when AdjustStiffness is
    ''' set. DesignMode adds Span^2. Example: Area 10, Spacing 2, 50% gives 2.5; with Span 2 in
    ''' DesignMode it gives 10.
    ''' </summary>
    Public Function SLAB_SUPPORT_A(ByRef Sup As SoilReinforcement.Support, ByRef Section As SectionModule.ConcreteSection, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal DesignMode As Boolean) As Double
        SLAB_SUPPORT_A = Section.Area / Sup.Spacing
        Dim mult As Double = Sup.StiffAdjustPercent / 100
        If Sup.AdjustStiffness = False Then mult = 1
        SLAB_SUPPORT_A = SLAB_SUPPORT_A * mult
        If DesignMode Then SLAB_SUPPORT_A = SLAB_SUPPORT_A * Info.Span ^ 2
    End Function
    ''' <summary>
    ''' Always uses the DesignMode area, so Span^2 is included before E and Info.Ratio are applied.
    ''' </summary>
    Public Function SLAB_SUPPORT_EA(ByRef Sup As SoilReinforcement.Support, ByRef Section As SectionModule.ConcreteSection, ByRef Info As ProjectInfoHelper.ProjectInfo2) As Double
        SLAB_SUPPORT_EA = SLAB_SUPPORT_A(Sup, Section, Info, True) * Section.ElasticModulus * Info.Ratio
    End Function
    ''' <summary>
    ''' No stiffness adjustment or MomentEffective percentage is applied here; only spacing and, in
    ''' DesignMode, Span^4.
    ''' </summary>
    Public Function SLAB_SUPPORT_I(ByRef Sup As SoilReinforcement.Support, ByRef Section As SectionModule.ConcreteSection, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal DesignMode As Boolean) As Double
        If DesignMode Then
            SLAB_SUPPORT_I = Section.MomentOfInertiaX * Info.Span ^ 4 / Sup.Spacing
        Else
            SLAB_SUPPORT_I = Section.MomentOfInertiaX / Sup.Spacing
        End If
    End Function
    Public Function SLAB_SUPPORT_EI(ByRef Sup As SoilReinforcement.Support, ByRef Section As SectionModule.ConcreteSection, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal DesignMode As Boolean) As Double
        If DesignMode Then
            SLAB_SUPPORT_EI = SLAB_SUPPORT_I(Sup, Section, Info, True) * Section.ElasticModulus * Info.Ratio * Info.Span ^ 2
        Else
            SLAB_SUPPORT_EI = SLAB_SUPPORT_I(Sup, Section, Info, True) * Section.ElasticModulus * Info.Ratio * Info.Scale ^ 2
        End If
    End Function

    ''' <summary>Soil spring laws of SoilLayer2.SpringType</summary>
    Private Enum eSpringType
        ''' <summary>
        ''' Values are compared with SoilLayer2.SpringType in PAR_ADD_SOILelastic; any other value
        ''' yields no parameter text.
        ''' </summary>
        Linear = 0
        Elastic = 1
        HyperbolicIncrease = 2
        Inelastic = 3
        Jang = 4
    End Enum
End Module
