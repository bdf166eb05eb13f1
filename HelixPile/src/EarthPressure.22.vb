' Adds soil-layer behaviour to SoilLayer2. GetEatSVE picks a stiffness from SpringType and a
' load-state flag. GetDensity turns unit weight into density according to the active unit system.
' AdjustSoilsMix blends one layer's properties toward another's through the shared weighting in
' AdjustProperty, and ResetKoForClaysIfZero fills an unset at-rest coefficient from KoJacky. The
' remaining members are stateless Select Case tables that translate between integer indices, short
' codes and display text for soil type, plasticity and primary descriptors. Option Compare Text
' makes every string comparison in the file, including each Select Case on codes, ignore letter
' case.
Option Compare Text

Partial Module EarthPressure
    Partial Public Class SoilLayer2



        ''' <summary>
        ''' Scales InterfaceFriction in GetEatSVE when SpringType is 2 and the flag is not the
        ''' loading value. AdjustSoilsMix neither blends nor copies it, so a blended layer keeps
        ''' a1's ratio.
        ''' </summary>
        Public KurRatio As Double


        ''' <summary>
        ''' Returns a stiffness for the current SpringType. When a1 equals
        ''' BinaryResources.GetDouble(9) it returns the base value; any other a1 multiplies that
        ''' value by EurRatio, or by KurRatio for type 2. A SpringType outside 0 to 3 matches no
        ''' Case, so the function ends without a Return and yields 0. Neither ByRef argument is
        ''' assigned.
        ''' </summary>
        Public Function GetEatSVE(ByRef a1 As Double, ByRef sp As Double) As Double
            Select Case SpringType

                Case 0
                    If a1 = BinaryResources.GetDouble(9) Then
                        Return ElasticModulus
                    Else
                        Return ElasticModulus * EurRatio
                    End If
                ' Stress-dependent stiffness is ElasticModulus times (sp / Pref) raised to
                ' ModulusExponent. For example, sp = 2 × Pref with an exponent of 0.5 multiplies
                ' the modulus by about 1.414. A zero Pref makes the ratio infinite or NaN under
                ' Double arithmetic instead of throwing.
                Case 1
                    If a1 = BinaryResources.GetDouble(9) Then
                        Return ElasticModulus * Math.Pow(sp / Pref, ModulusExponent)
                    Else
                        Return ElasticModulus * EurRatio * Math.Pow(sp / Pref, ModulusExponent)
                    End If


                ' Type 2 ignores sp and ElasticModulus and works only from InterfaceFriction,
                ' scaled by KurRatio rather than EurRatio.
                Case 2
                    If a1 = BinaryResources.GetDouble(9) Then
                        Return InterfaceFriction
                    Else
                        Return InterfaceFriction * KurRatio
                    End If
                ' Type 3 computes exactly the same values as type 1.
                Case 3
                    If a1 = BinaryResources.GetDouble(9) Then
                        Return ElasticModulus * Math.Pow(sp / Pref, ModulusExponent)
                    Else
                        Return ElasticModulus * EurRatio * Math.Pow(sp / Pref, ModulusExponent)
                    End If

            End Select
        End Function
        ''' <summary>
        ''' With no As clause the result is typed Object. The branch compares the project's
        ''' UnitSystem with BinaryResources.GetInt(0), then divides UnitWeightTotal times
        ''' GeneralInfo.v by one of two stored constants, so the density's units follow the active
        ''' system.
        ''' </summary>
        Public Function GetDensity()
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                Return UnitWeightTotal * CountryLookup.GeneralInfo.v / BinaryResources.GetDouble(1643)
            Else
                Return UnitWeightTotal * CountryLookup.GeneralInfo.v / BinaryResources.GetDouble(1642)
            End If
        End Function

        ''' <summary>
        ''' Blends a1 toward b1 in place by weight df, passing each numeric property through
        ''' AdjustProperty; b1 is only read. Properties not named here keep a1's values, for example
        ''' KurRatio, InterfaceFriction, Pref and ModulusExponent.
        ''' </summary>
        Public Shared Sub AdjustSoilsMix(ByRef a1 As EarthPressure.SoilLayer2, ByRef b1 As EarthPressure.SoilLayer2, ByRef df As Double, ByRef IsConsolidated As Boolean, ByRef IsRadian As Boolean, ByRef copySoilTypes As Boolean)


            a1.UnitWeightDry = EarthPressure.SoilLayer2.AdjustProperty(a1.UnitWeightDry, b1.UnitWeightDry, df)
            a1.UnitWeightTotal = EarthPressure.SoilLayer2.AdjustProperty(a1.UnitWeightTotal, b1.UnitWeightTotal, df)
            a1.Cohesion = EarthPressure.SoilLayer2.AdjustProperty(a1.Cohesion, b1.Cohesion, df)
            a1.ElasticModulus = EarthPressure.SoilLayer2.AdjustProperty(a1.ElasticModulus, b1.ElasticModulus, df)
            a1.EurRatio = EarthPressure.SoilLayer2.AdjustProperty(a1.EurRatio, b1.EurRatio, df)
            ' Friction angles are blended through their tangents, not directly. Averaging tan 30°
            ' (0.577) and tan 40° (0.839) gives 0.708, which is about 35.3° rather than 35°.
            ' IsConsolidated decides whether FrictionAngle is taken as already in radians (True)
            ' or as degrees converted first (False).
            If IsConsolidated Then
                Dim tanFirst As Double = Math.Tan(a1.FrictionAngle)
                Dim tanSecond As Double = Math.Tan(b1.FrictionAngle)
                Dim Tavg As Double = EarthPressure.SoilLayer2.AdjustProperty(tanFirst, tanSecond, df)

                ' Math.Atan returns radians, so FrictionAngle holds radians at this point on both
                ' branches.
                a1.FrictionAngle = Math.Atan(Tavg)
            Else
                Dim tanFirst As Double = Math.Tan(GeometryHelpers.ToRadians(a1.FrictionAngle))
                Dim tanSecond As Double = Math.Tan(GeometryHelpers.ToRadians(b1.FrictionAngle))
                Dim Tavg As Double = EarthPressure.SoilLayer2.AdjustProperty(tanFirst, tanSecond, df)

                a1.FrictionAngle = Math.Atan(Tavg)
            End If
            ' The angle is turned back into degrees only when IsRadian is False; with True it
            ' stays in radians. KoJacky always passes FrictionAngle through ToRadians, so it
            ' treats the stored value as degrees.
            If IsRadian = False Then

                a1.FrictionAngle = GeometryHelpers.DEG(a1.FrictionAngle)
            End If
            ' SoilType and SpringType are integer classifications, so they are copied from b1
            ' outright rather than blended, and only when copySoilTypes is set.
            If copySoilTypes Then
                a1.SoilType = b1.SoilType
                a1.SpringType = b1.SpringType
            End If
            a1.ShearStiffnessX = EarthPressure.SoilLayer2.AdjustProperty(a1.ShearStiffnessX, b1.ShearStiffnessX, df)
            a1.ShearStiffnessZ = EarthPressure.SoilLayer2.AdjustProperty(a1.ShearStiffnessZ, b1.ShearStiffnessZ, df)
            a1.PoissonRatio = EarthPressure.SoilLayer2.AdjustProperty(a1.PoissonRatio, b1.PoissonRatio, df)
            a1.qBearingULT = EarthPressure.SoilLayer2.AdjustProperty(a1.qBearingULT, b1.qBearingULT, df)
        End Sub

        ''' <summary>
        ''' Scales value1 by (BinaryResources.GetDouble(9) − ratio) and value2 by ratio, then sums
        ''' them. Every property blend in AdjustSoilsMix, including the tangent blend, goes through
        ''' here, so a change here alters all of them together.
        ''' </summary>
        Public Shared Function AdjustProperty(ByRef value1 As Double, ByRef value2 As Double, ByRef ratio As Double) As Double
            Return value1 * (BinaryResources.GetDouble(9) - ratio) + value2 * ratio
        End Function


        ''' <summary>
        ''' Applies the per-layer reset to each layer in list order. A Nothing list, or a Nothing
        ''' element, raises NullReferenceException from the For Each or from the call.
        ''' </summary>
        Public Shared Sub ResetKoForClaysIfZero(ByRef lista As List(Of EarthPressure.SoilLayer2))
            For Each s In lista
                s.ResetKoForClaysIfZero()
            Next
        End Sub


        ''' <summary>
        ''' Fills KoNormallyConsolidated only when SoilType equals BinaryResources.GetInt(0) and Ko
        ''' still equals the stored BinaryResources.GetDouble(8) value. Any other Ko is left as it
        ''' is.
        ''' </summary>
        Public Sub ResetKoForClaysIfZero()
            If Me.SoilType = BinaryResources.GetInt(0) Then
                If Me.KoNormallyConsolidated = BinaryResources.GetDouble(8) Then
                    Me.KoNormallyConsolidated = Me.KoJacky(BinaryResources.GetDouble(9))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds an at-rest coefficient from a stored constant minus the sine of FrictionAngle,
        ''' read as degrees. The result is then multiplied by g raised to NormalisedOcr; for
        ''' example, g = 4 with NormalisedOcr = 0.5 doubles the base value.
        ''' </summary>
        Public Function KoJacky(ByRef g As Double) As Double
            KoJacky = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(Me.FrictionAngle))
            ' For layers of the GetInt(0) soil type whose ConstantVolumeFrictionAngle exceeds the
            ' stored threshold, the constant-volume angle replaces FrictionAngle in the base
            ' value.
            If Me.SoilType = BinaryResources.GetInt(0) Then
                If Me.ConstantVolumeFrictionAngle > BinaryResources.GetDouble(8) Then
                    KoJacky = (BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(Me.ConstantVolumeFrictionAngle)))
                End If
            End If
            KoJacky *= Math.Pow(g, Me.NormalisedOcr)
        End Function

        '===============================================================================
        ' GetGeneralSoilTypeCodeFHWADFLT2
        ' Gets the general soil type code from numeric value (reverse conversion)
        '===============================================================================
        Public Shared Function GetGeneralSoilTypeCodeFHWADFLT2(i As Integer) As String
            ' Indices 0 to 5 map to six codes; any other index yields an empty string.
            Select Case i
                Case 0
                    Return ("SND")
                Case 1
                    Return ("SLT")
                Case 2
                    Return ("CLY")
                Case 3
                    Return ("GRV")
                Case 4
                    Return ("LIM")
                Case 5
                    Return ("CHK")
                Case Else
                    Return ("")
            End Select
        End Function

        ''' <summary>
        ''' Gets the general soil type description from numeric value
        ''' </summary>
        Public Shared Function GetGeneralSoilTypeDescriptionFHWADFLT2(i As Integer) As String
            ' Returns the short code itself, so the description and the code are identical for
            ' every index, including the empty string for out-of-range values.
            Return GetGeneralSoilTypeCodeFHWADFLT2(i)
        End Function

        ''' <summary>
        ''' Converts general soil type code to numeric value
        ''' </summary>
        Public Shared Function GetGeneralSoilTypeFromCodeFHWADFLT2(v As String) As Integer
            ' Trim removes surrounding spaces, and Option Compare Text makes the Case match ignore
            ' case, so " snd " returns 0. A Nothing argument throws on Trim. CHK and LIM return 15
            ' and 16, not small indices.
            Dim code As String = v.Trim()

            Select Case code
                Case ("SLT") : Return 1
                Case ("SND") : Return 0
                Case ("CLY") : Return 3
                Case ("GRV") : Return 2
                Case ("CHK") : Return 15
                Case ("LIM") : Return 16
                Case Else : Return -1 ' Invalid code
            End Select

        End Function

        Public Shared Function IsValidGeneralSoilTypeCodeFHWADFLT2(v As String) As Boolean
            ' Maps the lookup to 1 when the code is unknown (-1) and to 0 otherwise, then compares
            ' that with BinaryResources.GetInt(1). The result therefore depends on that stored
            ' value.
            Return If(GetGeneralSoilTypeFromCodeFHWADFLT2(v) = -1, 1, 0) = BinaryResources.GetInt(1)
        End Function

        ''' <summary>
        ''' Get list of all general soil type codes for FHWADFLT2
        ''' </summary>
        Public Shared Function GetAllGeneralSoilTypeCodesFHWADFLT2() As List(Of String)
            ' Builds a new list on each call, so a caller's changes to it never reach later calls.
            ' The order differs from the index order used by GetGeneralSoilTypeCodeFHWADFLT2.
            Return New List(Of String) From {"SLT", "SND", "GRV", "CHK", "LIM", "CLY"}
        End Function

        ''' <summary>
        ''' Gets soil plasticity code from numeric value (index-based)
        ''' 0 = None, 1 = Low, 2 = High
        ''' </summary>
        Public Shared Function GetSoilPlasticityCode(i As Integer) As String
            Select Case i
                Case 0
                    Return ("NP") ' None
                Case 1
                    Return ("LPL") ' Low
                Case 2
                    Return ("HPL") ' High
                Case Else
                    Return ("NP") ' default to None
            End Select
        End Function

        ''' <summary>
        ''' Gets soil plasticity description from numeric value (index-based)
        ''' 0 = Non-Plastic, 1 = Low-Plasticity, 2 = High-Plasticity
        ''' </summary>
        Public Shared Function GetSoilPlasticityDescription(i As Integer) As String
            Select Case i
                Case 0
                    Return ("Non-Plastic")
                Case 1
                    Return ("Low-Plasticity")
                Case 2
                    Return ("High-Plasticity")
                Case Else
                    Return ("Non-Plastic")
            End Select
        End Function

        ''' <summary>
        ''' Converts soil plasticity code to numeric index
        ''' </summary>
        Public Shared Function GetSoilPlasticityFromCode(v As String) As Integer
            ' The code is trimmed and upper-cased before matching. Any unrecognised code,
            ' including an empty string, falls to 1; for example, "xyz" gives 1. A Nothing
            ' argument throws.
            Select Case v.Trim().ToUpper()
                Case "NP" : Return 0
                Case "LPL" : Return 1
                Case "HPL" : Return 3
                Case Else : Return 1 ' default
            End Select
        End Function


        ''' <summary>
        ''' Gets soil plasticity description from FCode
        ''' if FCode does not valid then it would be set to LOW-PLASTICITY
        ''' </summary>
        Public Shared Function GetSoilPlasticityDescriptionFromCode(pltCode As String) As String
            ' Chains the code-to-index table into the index-to-description table. For example, "
            ' lpl " gives 1 and then "Low-Plasticity", and an unknown code also ends at
            ' "Low-Plasticity" through the default index 1.
            Dim index = GetSoilPlasticityFromCode(pltCode)
            Return GetSoilPlasticityDescription(index)
        End Function

        ''' <summary>
        ''' Converts primary descriptor to soil type numeric value
        ''' </summary>
        Public Shared Function ConvertPrimaryDescriptionToSoilType(Ec As Integer) As Integer
            ' Collapses each primary-descriptor index from 0 to 29 into one of six soil-type
            ' values read from BinaryResources. Every index in that range appears in exactly one
            ' Case; any index outside it yields GetInt(1), the same value as index 5.
            Select Case Ec
                Case 10, 18, 26 : Return BinaryResources.GetInt(1)
                Case 3, 9, 14, 19, 24 : Return BinaryResources.GetInt(0)
                Case 6, 11, 15, 21, 23 : Return BinaryResources.GetInt(3)
                Case 4, 8, 20, 25 : Return BinaryResources.GetInt(2)
                Case 2, 12, 17, 22, 27, 29 : Return BinaryResources.GetInt(16)
                Case 1, 7, 16, 28 : Return BinaryResources.GetInt(15)
                Case 5 : Return BinaryResources.GetInt(1)
                Case 0, 13 : Return BinaryResources.GetInt(15)
                Case Else : Return BinaryResources.GetInt(1)
            End Select
        End Function

        ''' <summary>
        ''' An instance method that reads no instance state. Indices outside 0 to 5 fall back to
        ''' "Cohesive-Fine", the same text as index 1.
        ''' </summary>
        Public Function GetSoilTypeDescription(i As Integer) As String
            Select Case i
                Case 0 : Return ("Frictional-Fine")
                Case 1 : Return ("Cohesive-Fine")
                Case 2 : Return ("Frictional-Coarse")
                Case 3 : Return ("Cohesive-Coarse")
                Case 4 : Return ("Rock")
                Case 5 : Return ("Other")
                Case Else : Return ("Cohesive-Fine")
            End Select

        End Function

        ''' <summary>
        ''' Gets soil description primary code from numeric value
        ''' </summary>
        Public Shared Function GetSoilDescriptionPrimaryCode(i As Integer) As String
            ' Indices 0 to 29 each have their own text. Any other value returns index 0's text, so
            ' an out-of-range input cannot be told apart from 0 by the result.
            Select Case i
                Case 0 : Return ("AASHTO-Method A1")
                Case 1 : Return ("AASHTO-Method A2")
                Case 2 : Return ("AASHTO-Method A4")
                Case 3 : Return ("AASHTO-Method A6")
                Case 4 : Return ("AASHTO-Method A7")
                Case 5 : Return ("DaeguSilty Clay")
                Case 6 : Return ("Sedimentary Rocks")
                Case 7 : Return ("Sandy Silt")
                Case 8 : Return ("Cr")
                Case 9 : Return ("Sc")
                Case 10 : Return ("Terzaghi-Vert")
                Case 11 : Return ("CK0UR, CS")
                Case 12 : Return ("Rocks - Others")
                Case 13 : Return ("Rocks-Hence Soft Rock")
                Case 14 : Return ("Igneous")
                Case 15 : Return ("CL, ML, OL, MH")
                Case 16 : Return ("Metamorphic")
                Case 17 : Return ("Weathered Rock")
                Case 18 : Return ("Terzagh-Vert2")
                Case 19 : Return ("CK0UR SC")
                Case 20 : Return ("E50CF")
                Case 21 : Return ("Suggested Simple")
                Case 22 : Return ("E_s Stiff Clay")
                Case 23 : Return ("Suggested Simple 2")
                Case 24 : Return ("CL-E50,FF")
                Case 25 : Return ("CL-Call, ML, E50,FF")
                Case 26 : Return ("Terzaghi-Vert3")
                Case 27 : Return ("Simple Stiff Clay")
                Case 28 : Return ("Sand")
                Case 29 : Return ("Simple Soft Rock")
                Case Else : Return ("AASHTO-Method A1")
            End Select
        End Function

        ''' <summary>
        ''' Covers the same 0 to 29 range as GetSoilDescriptionPrimaryCode, with the same fall-back
        ''' to index 0's text.
        ''' </summary>
        Public Shared Function GetSoilDescriptionPrimaryDescription(i As Integer) As String
            Select Case i
                Case 0 : Return ("Sand")
                Case 1 : Return ("Shelly Sand")
                Case 2 : Return ("Dr. of Pers. Soil")
                Case 3 : Return ("Turbidity")
                Case 4 : Return ("Z dearra (SiZesty Sata Prparty)")
                Case 5 : Return ("Granulated Gravel")
                Case 6 : Return ("Sand-Clay Mixture")
                Case 7 : Return ("Gray-Clay")
                Case 8 : Return ("Blue-Clay")
                Case 9 : Return ("Blue and Gray Clay")
                Case 10 : Return ("Robust bushes")
                Case 11 : Return ("Sand and Gravel")
                Case 12 : Return ("Sily Silty Hole")
                Case 13 : Return ("strongly Silty")
                Case 14 : Return ("Dolomite")
                Case 15 : Return ("Conglomerate")
                Case 16 : Return ("Shale")
                Case 17 : Return ("Sandstone")
                Case 18 : Return ("well-built rock")
                Case 19 : Return ("Sandy Silt")
                Case 20 : Return ("Petrified Sand")
                Case 21 : Return ("Swedish experience")
                Case 22 : Return ("Brown Sand")
                Case 23 : Return ("Vetrified Sand")
                Case 24 : Return ("Pea Gravel")
                Case 25 : Return ("Swap Sand")
                Case 26 : Return ("Batkafscharkif")
                Case 27 : Return ("ECSolid silty ground")
                Case 28 : Return ("Deep Marine Clay")
                Case 29 : Return ("soil sentiaki sandasta")
                Case Else : Return ("Sand")
            End Select
        End Function

    End Class

End Module
