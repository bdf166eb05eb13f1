Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


#Region "Flexural And Torsional Buckling Of Composite Members"
        ''' <summary>
        ''' Returns a width-to-thickness ratio and appends it to ComponentData. For Type GetInt(3),
        ''' which the code labels I-shape, the web ratio is the depth less GetDouble(11) flange
        ''' thicknesses, over the web thickness. The flange ratio is the flange width less
        ''' GetDouble(11) web thicknesses, over the flange thickness. Any other type gives D over tP
        ''' and ignores bInquiringWeb.
        ''' </summary>
        Public Function AISC_360_22_LamdaComposite(ByRef SectionParameter As SteelBeamXml.SteelBeamSection, bInquiringWeb As Boolean, ByRef ComponentData As FormulaFormatting.FractionBuilder) As Double
            Dim RealValue As Double
            'I-Shape
            If SectionParameter.Type = BinaryResources.GetInt(3) Then
                'Web
                If bInquiringWeb = True Then
                    ' A zero thickness yields an infinite Double rather than an exception, and the
                    ' ratio is returned as it is.
                    RealValue = ((SectionParameter.D - BinaryResources.GetDouble(11) * SectionParameter.tf) / SectionParameter.tw)
                    ' The limit shown in the report is fixed wording. The function makes no
                    ' comparison against it, and callers receive only the raw ratio.
                    ComponentData.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, "λ", "", "", "", "", "", "", "", "", "", Round(RealValue, BinaryResources.GetInt(2)), "≤ 3.76⋅(E/Fy)^0.5")
                Else
                    'Flange
                    RealValue = ((SectionParameter.bf - BinaryResources.GetDouble(11) * SectionParameter.tw) / (SectionParameter.tf))
                    ComponentData.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, "λ", "", "", "", "", "", "", "", "", "", Round(RealValue, BinaryResources.GetInt(2)), "≤ 3.76⋅(E/Fy)^0.5")
                End If
            Else
                'Pipe shape
                RealValue = SectionParameter.D / SectionParameter.tP

                ' For example, in this branch D of 300 and tP of 10 are reported and returned as
                ' 30. The report rounds to GetInt(2) digits, but the return value is not rounded.
                ComponentData.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "λ", "", "", "", "", Round(RealValue, BinaryResources.GetInt(2)), "< 0.11*(E/Fy)")

            End If
            Return RealValue
        End Function
        ''' <summary>
        ''' Returns the compression limit named LamdaP. For Type GetInt(3) it is a stored
        ''' coefficient times the square root of E/Fy; for other types it is a different coefficient
        ''' times E/Fy itself. For example, E of 29000 and Fy of 50 give E/Fy of 580, and its root,
        ''' about 24.08, is what the I-shape coefficient multiplies.
        ''' </summary>
        Public Function AISC_360_22_Composite_LamdaP_Compression(ByRef SectionParameter As SteelBeamXml.SteelBeamSection, ByRef ComponentData As FormulaFormatting.FractionBuilder) As Double
            Dim RealValue As Double

            If SectionParameter.Type = BinaryResources.GetInt(3) Then
                RealValue = (BinaryResources.GetDouble(1593) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))
                ' The exponent variant of the report call is used where the value depends on a
                ' square root. Limits that are linear in E/Fy use the plain fraction variant
                ' below.
                ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                            "", "", "",
                                                                                            "", "", "",
                                                                                            "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                            "")
            Else
                RealValue = (BinaryResources.GetDouble(286) * SectionParameter.E / SectionParameter.Fy)
                ComponentData.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, "λ",
                                                                                            "", "", "",
                                                                                            "", "", "",
                                                                                            "", Round(RealValue, BinaryResources.GetInt(2)), "")
            End If
            Return RealValue
        End Function
        ''' <summary>
        ''' This has the same structure as the LamdaP compression function but uses other
        ''' coefficients. The I-shape coefficient GetDouble(43) is also used for the web in
        ''' AISC_360_22_Composite_LamdaP_Bending and for the flange in
        ''' AISC_360_22_Composite_LamdaR_Bending, so changing that stored value moves all three
        ''' limits.
        ''' </summary>
        Public Function AISC_360_22_Composite_LamdaR_Compression(ByRef SectionParameter As SteelBeamXml.SteelBeamSection, ByRef ComponentData As FormulaFormatting.FractionBuilder) As Double

            Dim RealValue As Double
            If SectionParameter.Type = BinaryResources.GetInt(3) Then
                RealValue = (BinaryResources.GetDouble(43) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))
                ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                                "", "", "",
                                                                                                "", "", "",
                                                                                                "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                                "")
            Else
                ' For other types the limit is linear in E/Fy, so doubling Fy halves it. The
                ' square-root form above falls only by a factor of about 1.41 for the same change.
                RealValue = (BinaryResources.GetDouble(1592) * SectionParameter.E / SectionParameter.Fy)
                ComponentData.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, "λ",
                                                                                            "", "", "",
                                                                                            "", "", "",
                                                                                            "", Round(RealValue, BinaryResources.GetInt(2)), "")

            End If
            Return RealValue
        End Function

        ''' <summary>
        ''' Returns the bending limit named LamdaP. For the I-shape, the web uses GetDouble(43) and
        ''' the flange uses GetDouble(1593), each times the root of E/Fy. Other types use
        ''' GetDouble(1010) times E/Fy and ignore bInquiringWeb.
        ''' </summary>
        Public Function AISC_360_22_Composite_LamdaP_Bending(ByRef SectionParameter As SteelBeamXml.SteelBeamSection, bInquiringWeb As Boolean, ByRef ComponentData As FormulaFormatting.FractionBuilder) As Double
            Dim RealValue As Double
            If SectionParameter.Type = BinaryResources.GetInt(3) Then
                If bInquiringWeb = True Then
                    RealValue = (BinaryResources.GetDouble(43) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))

                    ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                                "", "", "",
                                                                                                "", "", "",
                                                                                                "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                                "")
                Else
                    ' This coefficient and root term are the ones
                    ' AISC_360_22_Composite_LamdaP_Compression uses for the I-shape, so the flange
                    ' bending limit equals that compression limit.
                    RealValue = (BinaryResources.GetDouble(1593) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))
                    ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                                                "", "", "",
                                                                                                                "", "", "",
                                                                                                                "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                                                "")
                End If
            Else
                ' The web and flange requests give the same value here because the flag is not
                ' read in this branch.
                RealValue = (BinaryResources.GetDouble(1010) * SectionParameter.E / SectionParameter.Fy)
                ComponentData.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, "λ",
                                                                                            "", "", "",
                                                                                            "", "", "",
                                                                                            "", Round(RealValue, BinaryResources.GetInt(2)), "")
            End If
            Return RealValue
        End Function
        ''' <summary>
        ''' Returns the bending limit named LamdaR, built like the LamdaP bending function. The web
        ''' uses GetDouble(445), the flange uses GetDouble(43), and other types use GetDouble(146)
        ''' times E/Fy.
        ''' </summary>
        Public Function AISC_360_22_Composite_LamdaR_Bending(ByRef SectionParameter As SteelBeamXml.SteelBeamSection, bInquiringWeb As Boolean, ByRef ComponentData As FormulaFormatting.FractionBuilder) As Double
            Dim RealValue As Double
            If SectionParameter.Type = BinaryResources.GetInt(3) Then
                If bInquiringWeb = True Then
                    RealValue = (BinaryResources.GetDouble(445) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))
                    ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                                "", "", "",
                                                                                                "", "", "",
                                                                                                "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                                "")
                Else
                    ' This flange value equals the web value of
                    ' AISC_360_22_Composite_LamdaP_Bending, since both use GetDouble(43) with the
                    ' same root term.
                    RealValue = (BinaryResources.GetDouble(43) * Math.Sqrt(SectionParameter.E / SectionParameter.Fy))
                    ComponentData.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, "λ",
                                                                                                "", "", "",
                                                                                                "", "", "",
                                                                                                "", Round(RealValue, BinaryResources.GetInt(2)), "",
                                                                                                "")
                End If

            Else
                ' Other types again ignore bInquiringWeb, so web and flange requests return the
                ' same number.
                RealValue = (BinaryResources.GetDouble(146) * SectionParameter.E / SectionParameter.Fy)
                ComponentData.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, "λ",
                                                                                            "", "", "",
                                                                                            "", "", "",
                                                                                            "", Round(RealValue, BinaryResources.GetInt(2)), "")
            End If
            ' Only the unrounded value is returned; ComponentData shows it rounded to GetInt(2)
            ' digits.
            Return RealValue
        End Function

#End Region

    End Class
End Module
