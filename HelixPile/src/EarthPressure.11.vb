Partial Module EarthPressure
    ''' <summary>
    ''' Module-wide integer constants. ChoiceOne is also declared inside SoilLayer2 with the same
    ''' value 1, so code inside that class resolves the class's own constant.
    ''' </summary>
    Public Const DefaultCodeFour As Integer = 4, DefaultFive As Integer = 5, ChoiceOne As Integer = 1, KindZero As Integer = 0, KindThree As Integer = 3, KindFour As Integer = 4, KindFive As Integer = 5
    ''' <summary>
    ''' These are ids passed to BinaryResources, not values. Through GetInt, Fifteen to Eighteen,
    ''' DefaultUnitWeight and ElementCount20 pick the table rows for c, Su, E, k, Em and Rur; Fr
    ''' uses GetInt(2). StepFourteen picks the footnote font size through GetFloat. The row used is
    ''' whatever GetInt returns for the id, not the id's own number.
    ''' </summary>
    Public Const StepFourteen As Integer = 14, Fifteen As Integer = 15, Sixteen As Integer = 16, Seventeen As Integer = 17, Eighteen As Integer = 18, DefaultUnitWeight As Integer = 19, ElementCount20 As Integer = 20


    'Print Table with statistical Geotechnical Parameters
    Public Sub Print_SoilStatTable(ByRef Aa As SoilLayer2(), ByRef G_Point As Graphics, ByRef X As Integer, ByRef Y As Integer, ByVal Font1 As Font, ByVal Font2 As Font)

        ' The table holds display strings. The first index picks a row (title, use-in-variation
        ' flag, percentage flag, then one row per parameter). The second index picks a column:
        ' GetInt(1) holds the row captions, GetInt(0) the short symbols, and layer ii fills column
        ' ii + GetInt(0).
        Dim Aa_Tab_STR(,) As String, ii As Integer

        ' Aa is one-dimensional, so GetUpperBound only accepts dimension 0 here. Dimmax is the
        ' last layer index and drives both the loop and the footnote's vertical offset.
        Dim Dimmax As Integer = Aa.GetUpperBound(BinaryResources.GetInt(1))

        ReDim Aa_Tab_STR(BinaryResources.GetInt(ActiveEarthPressureRowIndex) - 1, Dimmax + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1)
        ' Only this second ReDim sets the final shape, because ReDim without Preserve replaces the
        ' array. Its column upper bound, Dimmax + 2·GetInt(0) − 1, has to hold the last layer
        ' column, Dimmax + GetInt(0).
        ReDim Aa_Tab_STR(BinaryResources.GetInt(ActiveEarthPressureRowIndex) - 1, Dimmax + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

        ' Column GetInt(1) carries the row captions, and the header text sits on the title row of
        ' that column.
        Aa_Tab_STR(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Geotechnical Parameters" 'Column Titles (L1)
        Aa_Tab_STR(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Parameter"
        Aa_Tab_STR(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Name"
        ' The seven parameter rows all get the same decoded caption, so they are told apart only
        ' by the symbol column filled next.
        Aa_Tab_STR(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(Fifteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(Sixteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(Seventeen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(Eighteen), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)
        Aa_Tab_STR(BinaryResources.GetInt(ElementCount20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59403)

        ' Column GetInt(0) holds the short symbols. Fr, c, Su, E, k, Em and Rur match the STD_,
        ' LIMmD_ and LIMmU_ field suffixes read in the loop, so renaming a row means changing both
        ' places.
        Aa_Tab_STR(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63657)
        Aa_Tab_STR(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62349)
        Aa_Tab_STR(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63657)
        Aa_Tab_STR(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = "Fr"
        Aa_Tab_STR(BinaryResources.GetInt(Fifteen), BinaryResources.GetInt(0)) = "c"
        Aa_Tab_STR(BinaryResources.GetInt(Sixteen), BinaryResources.GetInt(0)) = "Su"
        Aa_Tab_STR(BinaryResources.GetInt(Seventeen), BinaryResources.GetInt(0)) = "E"
        Aa_Tab_STR(BinaryResources.GetInt(Eighteen), BinaryResources.GetInt(0)) = "k"
        Aa_Tab_STR(BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(0)) = "Em"
        Aa_Tab_STR(BinaryResources.GetInt(ElementCount20), BinaryResources.GetInt(0)) = "Rur"

        Dim jj As Integer

        ' One column per layer, stepping by GetInt(0). Layers are read in array order, so the
        ' column order on the page follows Aa.
        For ii = BinaryResources.GetInt(0) To Dimmax Step BinaryResources.GetInt(0)

            ' After the loop, jj keeps the column of the last layer, and that value is handed to
            ' DrawTableGR.
            jj = ii + BinaryResources.GetInt(0)

            ' A layer with an empty Name shows N/A, so its header cell is never blank.
            If Aa(ii).Name <> "" Then Aa_Tab_STR(BinaryResources.GetInt(1), jj) = Aa(ii).Name Else Aa_Tab_STR(BinaryResources.GetInt(1), jj) = "N/A" 'Soil Name

            'Insert Soil Name
            If Aa(ii).UseInVariation = True Then Aa_Tab_STR(BinaryResources.GetInt(0), jj) = "Yes" Else Aa_Tab_STR(BinaryResources.GetInt(0), jj) = "No"
            'Define if it'll be used on statistical analysis
            If Aa(ii).Use_Percentages = True Then Aa_Tab_STR(BinaryResources.GetInt(3), jj) = "Yes" Else Aa_Tab_STR(BinaryResources.GetInt(3), jj) = "No"
            'Define if it'll be used Percentages
            If Aa(ii).UseInVariation = True Then

                ' Each cell reads 'STD±LIMmD÷LIMmU', with every value rounded to GetInt(3)
                ' decimals and joined in the default number format. With two decimals, STD 30.126,
                ' lower 2.5 and upper 35 would read '30.13±2.5÷35', because Math.Round keeps no
                ' trailing zeros.
                Aa_Tab_STR(BinaryResources.GetInt(2), jj) = Math.Round(Aa(ii).STD_Fr, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_Fr, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_Fr, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(Fifteen), jj) = Math.Round(Aa(ii).STD_c, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_c, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_c, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(Sixteen), jj) = Math.Round(Aa(ii).STD_Su, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_Su, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_Su, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(Seventeen), jj) = Math.Round(Aa(ii).STD_E, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_E, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_E, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(Eighteen), jj) = Math.Round(Aa(ii).STD_K, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_K, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_K, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(DefaultUnitWeight), jj) = Math.Round(Aa(ii).STD_mE, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_mE, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_mE, BinaryResources.GetInt(3))
                Aa_Tab_STR(BinaryResources.GetInt(ElementCount20), jj) = Math.Round(Aa(ii).STD_Rur, BinaryResources.GetInt(3)) & "±" & Math.Round(Aa(ii).LIMmD_Rur, BinaryResources.GetInt(3)) & "÷" & Math.Round(Aa(ii).LIMmU_Rur, BinaryResources.GetInt(3))

            Else

                ' Layers left out of the variation get '--' in every parameter row, so their
                ' columns keep the table's shape without numbers.
                Aa_Tab_STR(BinaryResources.GetInt(2), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(Fifteen), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(Sixteen), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(Seventeen), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(Eighteen), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(DefaultUnitWeight), jj) = "--"
                Aa_Tab_STR(BinaryResources.GetInt(ElementCount20), jj) = "--"

            End If
        Next ii

        ' X and Y reach this Sub by reference, so the footnote below uses Y as it stands after
        ' DrawTableGR returns. LineName is reused for the footnote text.
        Dim LineName As String = "Table 1 - General parameters (statistical)"
        'Define Name for the Table
        Call GraphDrawing2.DrawTableGR(G_Point, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), jj, BinaryResources.GetInt(0), X, Y, Aa_Tab_STR, BinaryResources.GetInt(0) <> 0, LineName, BinaryResources.GetInt(DefaultUnitWeight), BinaryResources.GetInt(316), Font1, Font2, BinaryResources.GetInt(1) <> 0)

        Dim blackBrush As New SolidBrush(Color.Black)
        ' The footnote uses the monospaced Consolas face. Its size comes from resource float
        ' StepFourteen and its style from GetInt(1) cast to FontStyle.
        Dim noteFont As New Font("Consolas", BinaryResources.GetFloat(StepFourteen), CType(BinaryResources.GetInt(1), FontStyle))
        LineName = "Each table with statistical values is from the same column"
        ' The note is placed (Dimmax + GetInt(2))·GetInt(42) below Y, so each extra layer pushes
        ' it down by one GetInt(42) step.
        G_Point.DrawString(LineName, noteFont, blackBrush, X, Y + (Dimmax + BinaryResources.GetInt(2)) * BinaryResources.GetInt(42))

    End Sub
    ''' <summary>
    ''' Converts a layer's stored values in place by multiplying each one by the matching factor of
    ''' the target unit system, then optionally rounds them to that system's digit counts. The
    ''' factors apply on every call, so calling it twice converts twice, and the caller must know
    ''' which system the layer is already in. Stress and modulus values share SectionModulus, unit
    ''' weights use Gravity, the two stiffnesses use L.
    ''' </summary>
    Public Sub ModifyUnits_Soil(ByRef Soil As SoilLayer2, ByVal Me_CurrentUnitSystem As UnitConversions.UnitConversion, ByVal DoRounding As Boolean)
        Soil.Cohesion *= Me_CurrentUnitSystem.CohesionCoefficient
        Soil.UndrainedShearStrength *= Me_CurrentUnitSystem.CohesionCoefficient
        Soil.UnitWeightDry *= Me_CurrentUnitSystem.Gravity
        Soil.UnitWeightTotal *= Me_CurrentUnitSystem.Gravity
        Soil.ShearStiffnessX *= Me_CurrentUnitSystem.L
        Soil.ShearStiffnessZ *= Me_CurrentUnitSystem.L
        Soil.Pa *= Me_CurrentUnitSystem.SectionModulus
        Soil.ElasticModulus *= Me_CurrentUnitSystem.SectionModulus
        Soil.Eu *= Me_CurrentUnitSystem.SectionModulus
        Soil.Pref *= Me_CurrentUnitSystem.SectionModulus
        Soil.RockQu *= Me_CurrentUnitSystem.SectionModulus
        Soil.RockQt *= Me_CurrentUnitSystem.SectionModulus
        Soil.qBearingULT *= Me_CurrentUnitSystem.SectionModulus

        ' InterfaceFriction, Kwu and Ks_Nails are scaled by the ratio SectionModulus / L rather
        ' than by a single factor.
        Soil.InterfaceFriction *= Me_CurrentUnitSystem.SectionModulus / Me_CurrentUnitSystem.L
        Soil.kReese *= Me_CurrentUnitSystem.FrictionFactor
        Soil.Kwu *= Me_CurrentUnitSystem.SectionModulus / Me_CurrentUnitSystem.L
        Soil.Ks_Nails *= Me_CurrentUnitSystem.SectionModulus / Me_CurrentUnitSystem.L
        Soil.Bond *= Me_CurrentUnitSystem.PressureRatio
        Soil.BondNails *= Me_CurrentUnitSystem.PressureRatio
        Soil.qC *= Me_CurrentUnitSystem.SectionModulus
        Soil.qS *= Me_CurrentUnitSystem.SectionModulus
        Soil.SVeff *= Me_CurrentUnitSystem.SectionModulus
        Soil.SVtot *= Me_CurrentUnitSystem.SectionModulus
        Soil.PL *= Me_CurrentUnitSystem.DensityFactor
        Soil.SuStart *= Me_CurrentUnitSystem.SectionModulus

        ' Joint dimensions use Dx. In the rounding block that follows, the two stiffnesses are
        ' rounded only when above GetDouble(Sixteen), so small values keep their precision.
        ' Ks_Nails and Kwu get a fixed GetInt(3) digits. RockQu, RockQt, qC, qS, SVeff, SVtot,
        ' InterfaceFriction, kReese and the joint values are not rounded.
        Soil.RockJoint_Thickness *= Me_CurrentUnitSystem.Dx
        Soil.RockJoint_Spacing *= Me_CurrentUnitSystem.Dx

        'Round values after modify their units
        If DoRounding = True Then
            'c
            Soil.Cohesion = Math.Round(Soil.Cohesion, Me_CurrentUnitSystem.o)
            'Su
            Soil.UndrainedShearStrength = Math.Round(Soil.UndrainedShearStrength, Me_CurrentUnitSystem.o)
            'Gd
            Soil.UnitWeightDry = Math.Round(Soil.UnitWeightDry, Me_CurrentUnitSystem.k)
            'Gt
            Soil.UnitWeightTotal = Math.Round(Soil.UnitWeightTotal, Me_CurrentUnitSystem.k)
            'Kx
            If Soil.ShearStiffnessX > BinaryResources.GetDouble(Sixteen) Then Soil.ShearStiffnessX = Math.Round(Soil.ShearStiffnessX, Me_CurrentUnitSystem.i)
            'Kz
            If Soil.ShearStiffnessZ > BinaryResources.GetDouble(Sixteen) Then Soil.ShearStiffnessZ = Math.Round(Soil.ShearStiffnessZ, Me_CurrentUnitSystem.i)
            'Pa
            Soil.Pa = Math.Round(Soil.Pa, Me_CurrentUnitSystem.o)
            'Pref
            Soil.Pref = Math.Round(Soil.Pref, Me_CurrentUnitSystem.o)
            'E
            Soil.ElasticModulus = Math.Round(Soil.ElasticModulus, Me_CurrentUnitSystem.o)
            'Eu
            Soil.Eu = Math.Round(Soil.Eu, Me_CurrentUnitSystem.o)
            'qBearingULT
            Soil.qBearingULT = Math.Round(Soil.qBearingULT, Me_CurrentUnitSystem.o)
            'Ks_Nails
            Soil.Ks_Nails = Math.Round(Soil.Ks_Nails, BinaryResources.GetInt(3))
            'Kwu
            Soil.Kwu = Math.Round(Soil.Kwu, BinaryResources.GetInt(3))
            'Bond
            Soil.Bond = Math.Round(Soil.Bond, Me_CurrentUnitSystem.n)
            'BondNails
            Soil.BondNails = Math.Round(Soil.BondNails, Me_CurrentUnitSystem.n)
            'PL
            Soil.PL = Math.Round(Soil.PL, Me_CurrentUnitSystem.n)
            'SuStart
            Soil.SuStart = Math.Round(Soil.SuStart, Me_CurrentUnitSystem.o)
        End If
    End Sub

End Module
