Imports System.Math

Partial Module SteelBeamXml

    ''' <summary>
    ''' Computes a beam deflection from stiffness, span and load, writes the formula and its rounded
    ''' value to the report builder US, and returns the unrounded value. Each ByRef input is copied
    ''' into a local before any scaling, so the caller's MomIn, ElasticMod, BeamLength and Load come
    ''' back unchanged.
    ''' </summary>
    Public Function SimpleBeam_Deflection(ByRef MomIn As Double, ByRef ElasticMod As Double, ByRef BeamLength As Double, ByRef Load As Double, ByRef US As FormulaFormatting.FractionBuilder, ByRef FS As ProjectInfoHelper.ProjectInfo2) As Double

        'My Formula is from page 6-13 - Structural Formulas by Roark
        'See Portion of 'Formulas for maximum slope and deflection of beams' 
        'Beam #2 and Beam #5

        'Variables (Note US must be used for load because the inverse of I) and L**3 so cancel result in a delta in US)
        'd = 1/48 P L^3 / EI
        'Beam Length in US Units                = BeamLength        'inch
        'Elastic Modulus in US Units            = ElasticMod  'ksi
        'Moment of Inertia in US Units          = MomIn             'in^4
        'Point Load in US Units                 = Load              'lb

        Dim ans As Double
        ' Working copies of span, modulus, inertia and load. All scaling happens on these locals
        ' and never on the ByRef parameters.
        Dim BL, EM, MI, Ld As Double

        EM = ElasticMod
        MI = MomIn
        ' The span is multiplied by FS.Scale, while the load is divided by FS.Scale two lines
        ' below. The same project scale therefore acts in opposite directions on L and P.
        BL = BeamLength * FS.Scale
        Ld = Load

        ' The modulus is multiplied by FS.Ratio before it enters the denominator together with the
        ' moment of inertia.
        EM = EM * FS.Ratio
        ' The load is multiplied by resource value 9 and divided by FS.Scale. A zero FS.Scale
        ' would make Ld infinite and the deflection meaningless.
        Ld *= BinaryResources.GetDouble(9) / FS.Scale

        'Ans is in (ft)
        ans = BinaryResources.GetDouble(60) * Ld * BL ^ BinaryResources.GetDouble(15) / (BinaryResources.GetDouble(841) * EM * MI)


        ' The next statement (above the Return) computes ans as resource 60 times P times L raised
        ' to resource exponent 15, divided by resource 841 times E times I. The fraction shown
        ' here only labels that formula as P∙L³ over E∙I. The value is rounded to FS.Alignment
        ' digits for display only, and FS.Finish is passed to the builder as the unit text.
        US.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextTen, "Δ", "1", "",
                                            "P ∙ L", "3", "E ∙ I", "",
                                            CStr(Round(ans, FS.Alignment)), FS.Finish)
        ' Returns the full-precision deflection, not the rounded text. Callers comparing against
        ' limits therefore see no display rounding.
        Return ans
    End Function

    ''' <summary>
    ''' Fills a column-major text grid, where the first index is the column and the second is the
    ''' row, with one row per section in mList, and sets a width for each column. Row 0 holds the
    ''' headers and row 1 holds the units. Section rows start at the offset given by resource 3.
    ''' ReDim on both arrays discards whatever the caller passed in.
    ''' </summary>
    Public Sub GenerateSteelBeamTable(ByRef StringArray(,) As String, ByRef ColWidths() As Integer, ByRef mList As List(Of SteelBeamSection), ByRef UniqueSections As List(Of String), ByRef FS As ProjectInfoHelper.ProjectInfo2)
        ' The column count comes from resource 14. Every column index used below, up to resource
        ' 28, has to stay below that count, or the assignments throw.
        ReDim ColWidths(BinaryResources.GetInt(14) - 1)
        Dim NumOfSects As Integer, RowPlacement As Integer
        ' This holds the last index, not the count. An empty mList gives -1, the loop below never
        ' runs, and the grid keeps only its header and unit rows.
        NumOfSects = mList.Count - 1
        ' Widths are set per column, and the column order is the same as in the header row below.
        ' Columns that share a resource width value render the same size.
        ColWidths(0) = BinaryResources.GetInt(290)
        ColWidths(1) = BinaryResources.GetInt(364)
        ColWidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(80)
        ColWidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(80)
        ColWidths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(18)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(19)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(20)) = BinaryResources.GetInt(80)
        ColWidths(BinaryResources.GetInt(21)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(22)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(23)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(24)) = BinaryResources.GetInt(76)
        ColWidths(BinaryResources.GetInt(25)) = BinaryResources.GetInt(71)
        ColWidths(BinaryResources.GetInt(26)) = BinaryResources.GetInt(71)
        ColWidths(BinaryResources.GetInt(27)) = BinaryResources.GetInt(80)
        ColWidths(BinaryResources.GetInt(28)) = BinaryResources.GetInt(71)
        ' The row upper bound NumOfSects + resource 3 equals the RowPlacement of the last section,
        ' so each section gets exactly one row below the header rows.
        ReDim StringArray(BinaryResources.GetInt(14) - 1, NumOfSects + BinaryResources.GetInt(3))
        ' This header row pairs each column index with its label. A new column needs a width, a
        ' header, a unit string and data cells at the same index.
        StringArray(0, 0) = "Section"
        StringArray(1, 0) = "Sectional Designation"
        StringArray(BinaryResources.GetInt(3), 0) = "Wt. Per Length"
        StringArray(BinaryResources.GetInt(2), 0) = "Cross Sect. Area"
        StringArray(BinaryResources.GetInt(15), 0) = "Overall Height"
        StringArray(BinaryResources.GetInt(16), 0) = "Web Thickness"
        StringArray(BinaryResources.GetInt(17), 0) = "Flange Width"
        StringArray(BinaryResources.GetInt(18), 0) = "Flange Thickness"
        StringArray(BinaryResources.GetInt(19), 0) = "Distance k Designation"
        StringArray(BinaryResources.GetInt(20), 0) = "Moment of Inertia - Strong Axis"
        StringArray(BinaryResources.GetInt(21), 0) = "Section Modulus - Strong Axis"
        StringArray(BinaryResources.GetInt(22), 0) = "Radius of Gyration - Strong Axis"
        StringArray(BinaryResources.GetInt(23), 0) = "Moment of Inertia - Weak Axis"
        StringArray(BinaryResources.GetInt(24), 0) = "Section Modulus - Weak Axis"
        StringArray(BinaryResources.GetInt(25), 0) = "Radius of Gyration - Weak Axis"
        StringArray(BinaryResources.GetInt(26), 0) = "Radius of Gyration of effective compression flange, Where h0 = d - tf"
        StringArray(BinaryResources.GetInt(27), 0) = "Warping Constant"
        StringArray(BinaryResources.GetInt(28), 0) = "Specified Min. Yield Stress"
        ' This is the unit row. The first two columns stay empty, and every other cell joins
        ' "lb/ft  " with a unit string taken from FS and a trailing mark.
        StringArray(0, 1) = ""
        StringArray(1, 1) = ""
        StringArray(BinaryResources.GetInt(3), 1) = "lb/ft  " + FS.Pigment + "/"
        StringArray(BinaryResources.GetInt(2), 1) = "lb/ft  " + FS.Texture + "/"
        StringArray(BinaryResources.GetInt(15), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(16), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(17), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(18), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(19), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(20), 1) = "lb/ft  " + FS.Primer + "/"
        StringArray(BinaryResources.GetInt(21), 1) = "lb/ft  " + FS.Pattern + "/"
        StringArray(BinaryResources.GetInt(22), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(23), 1) = "lb/ft  " + FS.Primer + "/"
        StringArray(BinaryResources.GetInt(24), 1) = "lb/ft  " + FS.Pattern + "/"
        StringArray(BinaryResources.GetInt(25), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(26), 1) = "lb/ft  " + FS.Finish + "/"
        StringArray(BinaryResources.GetInt(27), 1) = "lb/ft  " + FS.Finish + "\u2076"
        StringArray(BinaryResources.GetInt(28), 1) = "lb/ft  " + FS.Solvent + "/"
        Dim i As Integer
        For i = 0 To NumOfSects
            ' Section i is written to row i plus the resource 3 offset, which keeps data rows
            ' below the header and unit rows.
            RowPlacement = i + BinaryResources.GetInt(3)
            ' The full I-shape layout is used for Type 0, for any custom section whatever its
            ' Type, and for the Type values equal to resources 3 and 21. Column 0 reads
            ' UniqueSections(i), so that list must hold at least mList.Count entries in the same
            ' order as mList.
            If mList(i).Type = 0 Or mList(i).IsCustom = True Or mList(i).Type = BinaryResources.GetInt(3) Or mList(i).Type = BinaryResources.GetInt(21) Then
                StringArray(0, RowPlacement) = UniqueSections(i)
                StringArray(1, RowPlacement) = mList(i).Section
                ' Each column rounds to its own number of digits: weight, depth, section moduli,
                ' warping constant and yield to one; inertias to whole numbers; the others to
                ' counts taken from resources.
                StringArray(BinaryResources.GetInt(3), RowPlacement) = Round(mList(i).W, 1).ToString
                StringArray(BinaryResources.GetInt(2), RowPlacement) = Round(mList(i).A, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(15), RowPlacement) = Round(mList(i).D, 1).ToString
                StringArray(BinaryResources.GetInt(16), RowPlacement) = Round(mList(i).tw, BinaryResources.GetInt(2)).ToString
                StringArray(BinaryResources.GetInt(17), RowPlacement) = Round(mList(i).bf, BinaryResources.GetInt(2)).ToString
                StringArray(BinaryResources.GetInt(18), RowPlacement) = Round(mList(i).tf, BinaryResources.GetInt(2)).ToString
                StringArray(BinaryResources.GetInt(19), RowPlacement) = Round(mList(i).k, BinaryResources.GetInt(2)).ToString
                StringArray(BinaryResources.GetInt(20), RowPlacement) = Round(mList(i).Ixx, 0).ToString
                StringArray(BinaryResources.GetInt(21), RowPlacement) = Round(mList(i).Sxx, 1).ToString
                StringArray(BinaryResources.GetInt(22), RowPlacement) = Round(mList(i).rX, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(23), RowPlacement) = Round(mList(i).Iyy, 0).ToString
                StringArray(BinaryResources.GetInt(24), RowPlacement) = Round(mList(i).Syy, 1).ToString
                StringArray(BinaryResources.GetInt(25), RowPlacement) = Round(mList(i).rY, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(26), RowPlacement) = Round(mList(i).rT, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(27), RowPlacement) = Round(mList(i).Cw, 1).ToString
                StringArray(BinaryResources.GetInt(28), RowPlacement) = Round(mList(i).Fy, 1).ToString
            ElseIf mList(i).Type = 1 Then
                ' For Type 1, column 0 shows the section Name instead of a UniqueSections entry.
                ' The web-thickness column shows tP rather than tw.
                StringArray(0, RowPlacement) = mList(i).Name
                StringArray(1, RowPlacement) = mList(i).Section
                StringArray(BinaryResources.GetInt(3), RowPlacement) = Round(mList(i).W, 1).ToString
                StringArray(BinaryResources.GetInt(2), RowPlacement) = Round(mList(i).A, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(15), RowPlacement) = Round(mList(i).D, 1).ToString
                StringArray(BinaryResources.GetInt(16), RowPlacement) = Round(mList(i).tP, BinaryResources.GetInt(2)).ToString
                ' Flange width, flange thickness and k have no value for this type and are left as
                ' empty strings.
                StringArray(BinaryResources.GetInt(17), RowPlacement) = ""
                StringArray(BinaryResources.GetInt(18), RowPlacement) = ""
                StringArray(BinaryResources.GetInt(19), RowPlacement) = ""
                StringArray(BinaryResources.GetInt(20), RowPlacement) = Round(mList(i).Ixx, 0).ToString
                StringArray(BinaryResources.GetInt(21), RowPlacement) = Round(mList(i).Sxx, 1).ToString
                StringArray(BinaryResources.GetInt(22), RowPlacement) = Round(mList(i).rX, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(23), RowPlacement) = Round(mList(i).Iyy, 0).ToString
                StringArray(BinaryResources.GetInt(24), RowPlacement) = Round(mList(i).Syy, 1).ToString
                StringArray(BinaryResources.GetInt(25), RowPlacement) = Round(mList(i).rY, BinaryResources.GetInt(3)).ToString
                StringArray(BinaryResources.GetInt(26), RowPlacement) = Round(mList(i).rT, BinaryResources.GetInt(3)).ToString
                ' The warping-constant cell is also empty for this type.
                StringArray(BinaryResources.GetInt(27), RowPlacement) = ""
                StringArray(BinaryResources.GetInt(28), RowPlacement) = Round(mList(i).Fy, 1).ToString
            Else
                Dim c As Integer
                ' For any other Type, only the property columns from resource 3 through resource
                ' 28 are blanked. Columns 0 and 1 are not written, so they keep the Nothing left
                ' by ReDim.
                For c = BinaryResources.GetInt(3) To BinaryResources.GetInt(28)
                    StringArray(c, RowPlacement) = ""
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds an "HSS&lt;OD&gt;X&lt;Thk&gt;" designation. When UnitSystem is 1, the values are
    ''' joined exactly as passed, with no rounding: OD 16 and Thk 0.5 give "HSS16X0.5", formatted by
    ''' the current culture. Any other system converts both values first and rounds them to one
    ''' decimal.
    ''' </summary>
    Public Function ConstructPipeDesignation(ByRef US As ProjectInfoHelper.ProjectInfo2, ByRef OD As Double, ByRef Thk As Double) As String
        'Note this is for creating an imperial section when performing a conversion from Metric to Imperial
        Dim ThisString As String
        ' These local copies keep the ByRef OD and Thk unchanged for the caller.
        Dim ODMetric As Double = OD
        Dim ThkMetric As Double = Thk

        ' Unit system 1 needs no conversion and returns at once.
        If US.UnitSystem = 1 Then
            ThisString = "HSS" & OD & "X" & Thk
            Return ThisString
        End If

        Dim ConvertFactor As UnitConversions.UnitConversion

        ' The converter maps from MaterialTable(UnitSystem - 1) to MaterialTable(1). UnitSystem
        ' must therefore be at least 1, since 0 would index the table at -1 and throw.
        ConvertFactor = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(US.UnitSystem - 1), UnitConversions.MaterialTable(1))
        ' Diameter and thickness are scaled by the same factor: the converter's Dx times resource
        ' 85.
        ODMetric *= ConvertFactor.Dx * BinaryResources.GetDouble(85)
        ThkMetric *= ConvertFactor.Dx * BinaryResources.GetDouble(85)

        ' Rounding to one decimal keeps the designation short. For example, 406.44 becomes 406.4
        ' and 12.7 stays 12.7.
        ODMetric = Round(ODMetric, 1)
        ThkMetric = Round(ThkMetric, 1)

        ThisString = "HSS" & ODMetric & "X" & ThkMetric
        Return ThisString 'Note to get the conversion, look at one of the HSS sections for inches on AISC and then try to look at the mm values
    End Function


    ''' <summary>
    ''' Normalises a typed pipe description and tries to read a diameter and a wall thickness from
    ''' it. A diameter or thickness that is not numeric exits early. Every path, early exits
    ''' included, ends with Sect.Section set to the Description exactly as typed.
    ''' </summary>
    Public Sub PipeSectionEnter(ByVal Description As String, ByVal FormatText As Boolean, ByRef Sect As SteelBeamSection, ByRef US As ProjectInfoHelper.ProjectInfo2)
        'Ex SC20X6.6  SC is looking for 20" Outer Diameter and 6.6mm wall thickness

        Dim Text As String
        Dim NewSectionName As String = "▲"

        ' Upper-casing lets a lower-case "x" or "mm" match the upper-case searches below.
        Dim SC As String = Description.ToUpper
        ' TrimEnd strips every trailing M, not just one, so "SC20X6.6MM" becomes "SC20X6.6". The
        ' appended ▲ is the end marker that the thickness scan later stops at.
        Dim NewText As String = SC.TrimEnd("M"c) + "▲"     'Sometimes the user adds an M on at the end, in reality the result should be 16X4 or something because that would be presented as 16mmX4mm
        Dim length As Integer = NewText.Length
        ' This line needs at least two characters. An empty Description leaves NewText as just
        ' "▲", and NewText(1) then throws.
        Dim FirstChar As String = NewText(0) & NewText(1)
        Dim L_Index As Integer = -1
        ' IndexOf returns -1 when there is no X, and the test on the next line rejects that case.
        L_Index = NewText.IndexOf("X")
        ' This requires an X that is not the first character, followed by more than resource 15
        ' characters before the end of NewText.
        If L_Index > 0 And L_Index < length - BinaryResources.GetInt(15) Then   'Somewhere around 5 characters after the X
            Text = NewText.Substring(L_Index + 1, length - L_Index - 1)
            Dim ThreeDigital As String
            Try
                ' An index past the end throws and the exception is swallowed, which leaves
                ' ThreeDigital as Nothing. StrComp compares Nothing as an empty string, so it
                ' matches neither code.
                ThreeDigital = NewText(L_Index + 1) & NewText(L_Index + BinaryResources.GetInt(3))
            Catch ex As Exception
            End Try

            If StrComp(ThreeDigital, "65", CompareMethod.Text) = 0 Or StrComp(ThreeDigital, "85", CompareMethod.Text) = 0 Then
                'Then the first space is the Tw and skip to the OD

            Else
                'In this case, the ODVariable should be a little larger than the twice the WebThk

            End If
        End If


        ' This picks where the diameter digits start: resource 3 by default, resource 2 for a
        ' "C200" prefix, and 1 for the third listed prefix. A later StartsWith test overrides an
        ' earlier one.
        If StrComp(FirstChar, "65", CompareMethod.Text) = 0 Or NewText.StartsWith("C200") Or NewText.StartsWith("\u00b9") Then


            L_Index = BinaryResources.GetInt(3)
            If NewText.StartsWith("C200") Then
                L_Index = BinaryResources.GetInt(2)
            End If
            If NewText.StartsWith("\u00b9") Then
                L_Index = 1
            End If

            ' The diameter text runs from L_Index up to "mm", with the search bounded by the full
            ' text length.
            Text = UnitConversions.GetTextToChar(NewText, L_Index, length, "mm", True)

            Dim ODVariable As Double
            Dim WebThk As Double
            ' A diameter that cannot be converted leaves the section named after the raw
            ' Description and stops without reading a thickness.
            Try
                ODVariable = CDbl(Text)
            Catch ex As Exception
                Sect.Section = Description
                Exit Sub
            End Try
            ' This skips the diameter digits plus one separator character, such as the X, so the
            ' thickness is read starting right after it.
            L_Index = L_Index + Text.Length + 1
            ' The thickness runs up to the ▲ marker appended earlier, which is why the marker is
            ' added even when the text already ends cleanly.
            Text = UnitConversions.GetTextToChar(NewText, L_Index, length, NewSectionName, True)
            Try
                WebThk = CDbl(Text)
            Catch ex As Exception
                Sect.Section = Description
                Exit Sub
            End Try

            If WebThk > ODVariable / BinaryResources.GetDouble(11) Then
            Else
                If US.UnitSystem = 1 Then
                    ODVariable = ODVariable / BinaryResources.GetDouble(744)
                    WebThk = WebThk / BinaryResources.GetDouble(744)

                Else
                    ODVariable = ODVariable / BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(US.UnitSystem - 1).Dx
                    WebThk = WebThk / BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(US.UnitSystem - 1).Dx
                End If

            End If


        ElseIf StrComp(FirstChar, "85", CompareMethod.Text) = 0 Then
            ' This branch always starts at resource 3 and has no special prefixes, unlike the
            ' branch above.
            L_Index = BinaryResources.GetInt(3)
            Text = UnitConversions.GetTextToChar(NewText, L_Index, length, "mm", True)
            Dim ODVariable, WebThk As Double
            Try
                ODVariable = CDbl(Text)
            Catch ex As Exception
                Sect.Section = Description
                Exit Sub
            End Try
            L_Index = L_Index + Text.Length + 1
            Text = UnitConversions.GetTextToChar(NewText, L_Index, length, NewSectionName, True)
            Try
                WebThk = CDbl(Text)
            Catch ex As Exception
                Sect.Section = Description
                Exit Sub
            End Try
            If WebThk > ODVariable / BinaryResources.GetDouble(11) Then 'Assume that we need at least 10X as much diameter as wall thickness
            Else
                If US.UnitSystem > 1 Then
                    ODVariable = ODVariable * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(US.UnitSystem - 1).Dx
                    WebThk = WebThk * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(US.UnitSystem - 1).Dx
                End If
            End If


        End If

        ' Section is the only field of Sect written in this routine. It keeps the caller's
        ' original casing, including any trailing M that was trimmed only for parsing.
        Sect.Section = Description

    End Sub
    ''' <summary>
    ''' Converts a section by multiplying each field by the factor for its dimension. Lengths use D,
    ''' areas use CrossSectionArea, second moments use SecondMoment, and elastic and plastic moduli
    ''' use SecondMoment / D, which is a length cubed. If D is 2 and SecondMoment is 16, Sxx scales
    ''' by 8. Running it twice applies the factors twice.
    ''' </summary>
    Public Sub ModifyUnits_SteelBeam(ByRef Sect As SteelBeamSection, ByVal StandardUnitSys As UnitConversions.UnitConversion, ByVal RoundIt As Boolean)
        'Note This function tends to ignore the current unit system of the section and assumes it is coming from DEEPEX's STANDARD unit system
        'The purpose of this function is to update the current unit system of the section to the StandardUnitSys
        Sect.bf *= StandardUnitSys.D
        Sect.D *= StandardUnitSys.D
        Sect.k *= StandardUnitSys.D
        Sect.rT *= StandardUnitSys.D
        Sect.rX *= StandardUnitSys.D
        Sect.rY *= StandardUnitSys.D
        Sect.T *= StandardUnitSys.D
        Sect.tf *= StandardUnitSys.D
        Sect.tP *= StandardUnitSys.D
        Sect.tw *= StandardUnitSys.D
        Sect.A *= StandardUnitSys.CrossSectionArea
        Sect.Fy *= StandardUnitSys.DensityFactor
        Sect.Ixx *= StandardUnitSys.SecondMoment
        Sect.Iyy *= StandardUnitSys.SecondMoment
        Sect.J *= StandardUnitSys.SecondMoment
        Sect.Sxx *= StandardUnitSys.SecondMoment / StandardUnitSys.D
        Sect.Syy *= StandardUnitSys.SecondMoment / StandardUnitSys.D
        Sect.Zxx *= StandardUnitSys.SecondMoment / StandardUnitSys.D
        Sect.Zyy *= StandardUnitSys.SecondMoment / StandardUnitSys.D
        Sect.W *= StandardUnitSys.Weight
        Sect.E *= StandardUnitSys.E
        ' The warping constant is scaled by D raised to the exponent in resource 92.
        Sect.Cw *= StandardUnitSys.D ^ BinaryResources.GetDouble(92)
        ' The moment capacities use the converter's Moment factor.
        Sect.ElasticMomentX *= StandardUnitSys.Moment
        Sect.ElasticMomentY *= StandardUnitSys.Moment
        Sect.PlasticMomentX *= StandardUnitSys.Moment
        Sect.PlasticMomentY *= StandardUnitSys.Moment
        Sect.Ac *= StandardUnitSys.CrossSectionArea
        Sect.FlexuralStiffness *= StandardUnitSys.CrossSectionArea
        Sect.DepthRatio *= StandardUnitSys.SecondMoment
        Sect.ElasticModulusRatio *= StandardUnitSys.SecondMoment
        Sect.Ec *= StandardUnitSys.DensityFactor
        Sect.FyRebar *= StandardUnitSys.DensityFactor
        Sect.ShearArea *= StandardUnitSys.DensityFactor
        ' Rounding applies only to geometric and section-property fields, each with its own digit
        ' count from the converter. Moments, Ac, stiffness, the ratios, Ec, FyRebar and ShearArea
        ' stay unrounded.
        If RoundIt = True Then
            Sect.bf = Round(Sect.bf, StandardUnitSys.i)
            Sect.D = Round(Sect.D, StandardUnitSys.i)
            Sect.k = Round(Sect.k, StandardUnitSys.i)
            Sect.rT = Round(Sect.rT, StandardUnitSys.i)
            Sect.rX = Round(Sect.rX, StandardUnitSys.i)
            Sect.rY = Round(Sect.rY, StandardUnitSys.i)
            Sect.T = Round(Sect.T, StandardUnitSys.i)
            Sect.tf = Round(Sect.tf, StandardUnitSys.i)
            Sect.tP = Round(Sect.tP, StandardUnitSys.i)
            Sect.tw = Round(Sect.tw, StandardUnitSys.i)
            Sect.A = Round(Sect.A, StandardUnitSys.m)
            ' The warping constant keeps r times resource 3 decimal places, which differs from the
            ' r digits used for the other second moments.
            Sect.Cw = Round(Sect.Cw, StandardUnitSys.r * BinaryResources.GetInt(3))
            Sect.Fy = Round(Sect.Fy, StandardUnitSys.n)
            Sect.Ixx = Round(Sect.Ixx, StandardUnitSys.r)
            Sect.Iyy = Round(Sect.Iyy, StandardUnitSys.r)
            Sect.J = Round(Sect.J, StandardUnitSys.r)
            Sect.Sxx = Round(Sect.Sxx, StandardUnitSys.Code11)
            Sect.Syy = Round(Sect.Syy, StandardUnitSys.Code11)
            Sect.Zxx = Round(Sect.Zxx, StandardUnitSys.Code11)
            Sect.Zyy = Round(Sect.Zyy, StandardUnitSys.Code11)
            Sect.W = Round(Sect.W, StandardUnitSys.t)
            Sect.E = Round(Sect.E, StandardUnitSys.ModulusDigits)
        End If
    End Sub


    ''' <summary>
    ''' Stores the pairing in both directions, with keys trimmed and upper-cased and values kept as
    ''' given. Assignment through the indexer overwrites existing keys, so a name that is registered
    ''' again takes its latest partner.
    ''' </summary>
    Private Sub AddHPPileMapping(ByVal imp As String, ByVal met As String)
        StringCache(imp.Trim().ToUpper()) = met
        StringCache(met.Trim().ToUpper()) = imp
    End Sub


    ''' <summary>
    ''' Fills the two-way name cache. Repeated imperial names keep only the last metric partner,
    ''' while every metric name still maps back. For example, HP8X36 ends up mapped to ISO203X128,
    ''' yet ISO203X130 and ISO203X126 both return HP8X36.
    ''' </summary>
    Public Sub InitializeHPPileNameDictionary()
        'This Dictionary is a pair or combinations
        'Need to convert from Imperial to Metric where I only know the imperial value at the start
        'Need to convert from Metric to Imperial where only the metric value is known initially as well
        AddHPPileMapping("HP10X42", "ISO254X146")
        AddHPPileMapping("HP8X36", "ISO203X130")
        AddHPPileMapping("HP14X89", "ISO356X202")
        AddHPPileMapping("HP12X84", "ISO305X190")
        AddHPPileMapping("HP10X57", "ISO254X166")
        AddHPPileMapping("HP12X74", "ISO305X188")
        AddHPPileMapping("HP8X36", "ISO203X126")
        AddHPPileMapping("HP12X89", "ISO305X200")
        AddHPPileMapping("HP14X89", "ISO356X196")
        AddHPPileMapping("HP14X117", "ISO356X256")
        AddHPPileMapping("HP13X73", "ISO330X182")
        AddHPPileMapping("HP12X63", "ISO305X172")
        AddHPPileMapping("HP8X36", "ISO203X128")
        AddHPPileMapping("HP10X42", "ISO254X140")
        AddHPPileMapping("HP14X89", "ISO356X216")
        AddHPPileMapping("HP12X53", "ISO305X170")
        AddHPPileMapping("HP10X57", "ISO254X180")
        AddHPPileMapping("HP14X73", "ISO356X182")
        AddHPPileMapping("HP14X73", "ISO356X186")
        AddHPPileMapping("HP12X74", "ISO305X202")
        AddHPPileMapping("HP12X63", "ISO305X176")
        AddHPPileMapping("HP14X73", "ISO356X172")
        AddHPPileMapping("HP14X117", "ISO356X250")
        AddHPPileMapping("HP14X89", "ISO356X204")
        ' The "?" entry maps to itself, so a lookup of "?" returns "?" rather than "UNK".
        AddHPPileMapping("?", "?")
    End Sub

    ''' <summary>
    ''' Fills the cache on first use, but only when it is completely empty. It returns the partner
    ''' name in either direction: " iso356x196 " gives "HP14X89", and "HP14X89" gives "ISO356X204",
    ''' its last registered partner.
    ''' </summary>
    Public Function GetImperialHPPileFromMetric(ByVal SectionTitle As String) As String
        If StringCache.Count = 0 Then
            InitializeHPPileNameDictionary()
        End If
        Dim v As String
        ' Trimming and upper-casing match the way keys were stored, so spacing and case in
        ' SectionTitle do not affect the lookup.
        v = SectionTitle.Trim().ToUpper()
        If StringCache.ContainsKey(v) Then
            ' Of the keys registered here, only "?" contains a question mark. Any other cached key
            ' containing one is answered with "UNK".
            If v.Contains("?") = False OrElse v = "?" Then
                GetImperialHPPileFromMetric = StringCache(v)
            Else
                GetImperialHPPileFromMetric = "UNK"
            End If
        Else

            ' Any name not in the cache gives "UNK" rather than an exception.
            GetImperialHPPileFromMetric = "UNK"
        End If
    End Function


End Module
