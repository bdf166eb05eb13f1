Partial Module SteelDesignChecks

    Partial Public Class BeamChecker



#Region "S16_19"

#Region "Cr"

        ''' <summary>
        ''' Writes each step of the compressive resistance into builder and returns the unrounded
        ''' Cr. Cr_fc and Cr_wlarge_cubic only choose and feed an extra displayed value. None of the
        ''' ByRef arguments is assigned here.
        ''' </summary>
        Public Function CompressiveResistance(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder, ByRef useHighExponent As Boolean, ByRef Cr_fc As Double, ByRef Cr_wlarge_cubic As Double) As Double

            With builder
                .Add_SimpleText(TextDecoder.Decode("", 57346))
            End With

            'Step 1: Decide Cr type
            Dim exponent As Double = BinaryResources.GetDouble(1615)
            ' The exponent n starts as GetDouble(1615) and switches to GetDouble(1616) under
            ' useHighExponent. The same flag is passed on to the Fe routine.
            If useHighExponent Then
                exponent = BinaryResources.GetDouble(1616)
                With builder
                    .Add_SimpleEqual(TextDecoder.Decode("", 59792), "", exponent, TextDecoder.Decode("", 57985))
                End With
            Else
                With builder
                    .Add_SimpleEqual(TextDecoder.Decode("", 59792), "", exponent, TextDecoder.Decode("", 61706))
                End With
            End If

            'Step 2: Calculate elastic buckling stress Fe
            Dim fe As Double = Me.CSA_S16_19_Cr_FlexTorsionalFe(section, checkData, info, builder, useHighExponent)

            ' λ = sqrt(Fy/fe). An fe of 0, which the Fe routine returns for section types outside
            ' its cases, makes λ infinite.
            Dim lambda As Double = System.Math.Sqrt(section.Fy / fe)

            With builder
                .Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", TextDecoder.Decode("λ ", 57577) & System.Math.Round(lambda, BinaryResources.GetInt(2)), TextDecoder.Decode("Table 8.1", 61459))
            End With

            'Step 3: Calculate Cr
            Dim ff_Y As Double

            ' Below GetDouble(8), only the Fy-based value is shown. Otherwise ff_W =
            ' A·Cr_fc/Cr_wlarge_cubic is shown first. Both branches compute ff_Y with the same
            ' expression, so the returned value does not depend on Cr_fc.
            If Cr_fc < BinaryResources.GetDouble(8) Then
                ' GetDouble(247)·Fy·A·Ratio divided by (GetDouble(9) + λ^(GetDouble(11)·n)) raised
                ' to GetDouble(9)/n. info.Ratio scales the result into the project's output units.
                ff_Y = BinaryResources.GetDouble(247) * section.Fy * section.A * info.Ratio / (BinaryResources.GetDouble(9) + lambda ^ (BinaryResources.GetDouble(11) * exponent)) ^ (BinaryResources.GetDouble(9) / exponent)

                With builder
                    .Add_SimpleEqual(TextDecoder.Decode("C_r", 63148), TextDecoder.Decode("=", 57658), TextDecoder.Decode("", 59367) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("= ", 58654) & System.Math.Round(ff_Y, info.Style) & info.Material)
                End With
            Else
                ' Used only for display. A zero Cr_wlarge_cubic gives an infinite or NaN value in
                ' the builder text but does not affect the return.
                Dim ff_W As Double = section.A * Cr_fc / Cr_wlarge_cubic
                With builder
                    .Add_TwoParameterFraction(TextDecoder.Decode("C_r", 63740), TextDecoder.Decode("=", 58977), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("π", 57931), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62143), System.Math.Round(ff_W, info.Precision), info.Texture)
                End With
                ff_Y = BinaryResources.GetDouble(247) * section.Fy * section.A * info.Ratio / (BinaryResources.GetDouble(9) + lambda ^ (BinaryResources.GetDouble(11) * exponent)) ^ (BinaryResources.GetDouble(9) / exponent)

                With builder
                    .Add_SimpleEqual(TextDecoder.Decode("C_r", 63148), TextDecoder.Decode("=", 57658), TextDecoder.Decode("", 58496) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("= ", 58654) & System.Math.Round(ff_Y, info.Style) & info.Material)
                End With
            End If
            ' Rounding to info.Style is applied only to the builder text. The caller gets full
            ' precision.
            Return ff_Y
        End Function

        ''' <summary>
        ''' Returns the elastic buckling stress used by CompressiveResistance. It is the smaller of
        ''' the flexural stresses about both axes and, for some section types, a torsional or
        ''' combined torsional stress. Each step is also written to builder.
        ''' </summary>
        Public Function CSA_S16_19_Cr_FlexTorsionalFe(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder, ByRef useHighExponent As Boolean) As Double

            '------------------------------------------------------------------------------
            '                                   Inputs
            '   A: Cross-sectional area (mm^2)
            '   rX, rY: Radius of gyration about the major and minor axis (mm)
            '   Lx, Ly: Unbraced length within plane and out-of-plane of bending
            '   Kx, Ky: K factors in plane and out-of-plane of bending
            '   Cw: Warping constant (mm^6)
            '   J: Saint-Venant torsional constant (mm^4)
            '   E: Young's Modulus of Structural steel (MPa)
            '------------------------------------------------------------------------------

            ' Step 1: Calculate slenderness ratio about the major and minor axis
            Dim slendernessX As Double = checkData.Kx * checkData.Lx * info.Scale / section.rX
            ' Lengths are multiplied by info.Scale before dividing by the radius of gyration,
            ' bringing Lx/Ly into the units of rX/rY.
            Dim slendernessY As Double = checkData.Ky * checkData.Ly * info.Scale / section.rY

            With builder
                .Add_FractionTwoByOne(TextDecoder.Decode("", 59393), TextDecoder.Decode("", 60104), TextDecoder.Decode("", 63488), TextDecoder.Decode("", 62230), "", TextDecoder.Decode("", 60209), TextDecoder.Decode("", 62230), "", TextDecoder.Decode("", 63676), TextDecoder.Decode("", 62230), "", System.Math.Round(slendernessX, BinaryResources.GetInt(2)), "")
                .Add_FractionTwoByOne(TextDecoder.Decode("", 59393), TextDecoder.Decode("", 60748), TextDecoder.Decode("", 63488), TextDecoder.Decode("", 62567), "", TextDecoder.Decode("", 60209), TextDecoder.Decode("", 62567), "", TextDecoder.Decode("", 63676), TextDecoder.Decode("", 62567), "", System.Math.Round(slendernessY, BinaryResources.GetInt(2)), "")
            End With

            ' Calculate Euler's buckling strength about the major and minor axis
            Dim feX As Double = BinaryResources.GetDouble(953) * section.E / slendernessX ^ BinaryResources.GetDouble(11)    'MPa
            ' fe = GetDouble(953)·E/slenderness^GetDouble(11). A zero slenderness gives +∞ for
            ' positive E, so that axis never wins the Min below.
            Dim feY As Double = BinaryResources.GetDouble(953) * section.E / slendernessY ^ BinaryResources.GetDouble(11)    'MPa
            With builder
                .Add_FractionTwoByOne(TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 61023), GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("L", 61963), TextDecoder.Decode("", 63145), "", "", TextDecoder.Decode("π", 59393), TextDecoder.Decode("Ε", 60865), TextDecoder.Decode("L", 61963), System.Math.Round(feX, info.Style), info.Solvent)
                .Add_FractionTwoByOne(TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 63282), GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("L", 61963), TextDecoder.Decode("", 63145), "", "", TextDecoder.Decode("π", 59393), TextDecoder.Decode("Ε", 61831), TextDecoder.Decode("L", 61963), System.Math.Round(feY, info.Style), info.Solvent)
            End With

            ' Step 3: Calculate Fe Flexure-Torsional buckling stress
            Dim r0Squared As Double = section.rX ^ BinaryResources.GetDouble(11) + section.rY ^ BinaryResources.GetDouble(11)    'mm^2
            ' The numerator is the same sum as r0Squared, so omega equals 1 whenever r0Squared is
            ' non-zero. The type-3 formula therefore uses 1 for omega.
            Dim omega As Double = (section.rX ^ BinaryResources.GetDouble(11) + section.rY ^ BinaryResources.GetDouble(11)) / r0Squared
            With builder
                .Add_TwoParameterAdd(TextDecoder.Decode("α", 60404), "", TextDecoder.Decode("r", 62332), "", TextDecoder.Decode("σ", 57821), "", System.Math.Round(r0Squared, info.Alignment), "")
                .Add_SimpleEqual(GeometryHelpers.ConfigTextEighteen, "", TextDecoder.Decode("α", 59833), TextDecoder.Decode("1", 61591))
            End With
            ' Derived from E by the constant ratio GetDouble(370)/GetDouble(327). It is used only
            ' in the torsional term feZ.
            Dim shearModulus As Double = section.E * BinaryResources.GetDouble(370) / BinaryResources.GetDouble(327)
            Dim feZ As Double
            Dim fe As Double
            ' Section types are matched against literal codes here. Any other type leaves fe at
            ' its default of 0.
            Select Case section.Type
                Case 0, 2
                    ' The torsional stress is the warping term over (Lb·Scale)², plus G·J, all
                    ' divided by A·r0Squared. Lb, not Lx or Ly, sets the torsional length.
                    feZ = (BinaryResources.GetDouble(953) * section.E * section.Cw / ((checkData.Lb * info.Scale) ^ BinaryResources.GetDouble(11)) + shearModulus * section.J) / (section.A * r0Squared)    'MPa
                    With builder
                        .Add_SimpleEqual(TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 59443), TextDecoder.Decode("", 61651) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58896) & System.Math.Round(feZ, info.Style), info.Solvent)
                    End With

                    fe = Math.Min(feX, feY)

                    With builder
                        .Add_TwoParameterMinComma(TextDecoder.Decode("Min(", 61122), TextDecoder.Decode("", 60550), TextDecoder.Decode(",", 61122), TextDecoder.Decode("F", 61023), TextDecoder.Decode("π", 61122), TextDecoder.Decode("", 63282), System.Math.Round(fe, info.Style), info.Solvent)
                    End With

                    ' Takes the minimum of all three stresses. For example, with feX = 400, feY =
                    ' 150 and feZ = 220, fe is 150.
                    fe = Math.Min(fe, feZ)

                    With builder
                        .Add_TwoParameterMinComma(TextDecoder.Decode("", 61122), TextDecoder.Decode(",", 60550), TextDecoder.Decode("", 61122), TextDecoder.Decode(",", 60550), TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 59443), System.Math.Round(fe, info.Style), info.Solvent)
                    End With
                Case 1, 5, 6, 7
                    fe = Math.Min(feX, feY)

                    With builder
                        .Add_TwoParameterMinComma(TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 60550), TextDecoder.Decode("Min(", 61122), TextDecoder.Decode("", 61023), TextDecoder.Decode(",", 61122), TextDecoder.Decode("", 63282), System.Math.Round(fe, info.Style), info.Solvent)
                    End With
                Case 3
                    feZ = (BinaryResources.GetDouble(953) * section.E * section.Cw / ((checkData.Lb * info.Scale) ^ BinaryResources.GetDouble(11)) + shearModulus * section.J) / (section.A * r0Squared)
                    ' The combined stress is (feY + feZ)/(GetDouble(11)·omega)·(GetDouble(9) −
                    ' √(GetDouble(9) − GetDouble(15)·feY·feZ·omega/(feY + feZ)^GetDouble(11))). If
                    ' the term under the root goes negative, Math.Sqrt gives NaN, and Math.Min
                    ' then returns NaN.
                    Dim feYZ As Double = (feY + feZ) / (BinaryResources.GetDouble(11) * omega) * (BinaryResources.GetDouble(9) - System.Math.Sqrt(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * feY * feZ * omega / (feY + feZ) ^ BinaryResources.GetDouble(11)))
                    With builder
                        .Add_SimpleEqual(TextDecoder.Decode("F", 61122), TextDecoder.Decode("π", 57633), TextDecoder.Decode("＝", 60014) & System.Math.Round(feYZ, info.Style), info.Solvent)
                    End With
                    ' For this type, feY is not used on its own. Only feX and the combined feYZ
                    ' compete.
                    fe = Math.Min(feX, feYZ)

                    With builder
                        .Add_TwoParameterMinComma(TextDecoder.Decode("Min(", 61122), TextDecoder.Decode("", 60550), TextDecoder.Decode(",", 61122), TextDecoder.Decode("F", 61023), TextDecoder.Decode("π", 61122), TextDecoder.Decode("π", 57633), System.Math.Round(fe, info.Style), info.Solvent)
                    End With
            End Select

            Return fe
        End Function

#End Region

#End Region

    End Class
End Module
