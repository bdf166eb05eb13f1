Imports System.Math

Partial Friend Module EarthPressure

    Partial Public Class SoilLayer2

        'public functions
        Public Shared Function returnsoiltypedscription(
                       ByRef typeIndex As Integer) As String
            ' VB picks the first Case that matches, so ClaySoilType is tested after 0 and 2 and
            ' before 3 and 4; if that constant equals 0 or 2, the earlier literal case wins and
            ' the clay label is never reached.
            Select Case typeIndex
                Case 0
                    Return TextDecoder.Decode("", 61516)
                Case 2
                    Return TextDecoder.Decode("", 60313)
                Case ClaySoilType
                    Return TextDecoder.Decode("", 61999)
                Case 3
                    Return TextDecoder.Decode("", 63671)
                Case 4
                    Return TextDecoder.Decode("", 60286)
                ' Any index with no case, including negatives, gives an empty string rather than
                ' an error, so callers can show the result directly.
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Overwrites every listed property of this layer with a fixed preset read from the
        ''' resource tables by index, then converts units if needed; values already set on the layer
        ''' are lost.
        ''' </summary>
        Public Sub SetSoilToOrganicClay(ByRef options As ProjectInfoHelper.ProjectInfo2)
            ' A given resource index always yields the same value, so properties read from the
            ' same index start equal: FrictionAngle, ConstantVolumeFrictionAngle and
            ' InterfaceFriction (97), ShearStiffnessX and ShearStiffnessZ (241), ElasticModulus
            ' and Eoed (98), and Cohesion, yAngle and kReese (8).
            SoilType = BinaryResources.GetInt(0)
            Name = TextDecoder.Decode("", 57496)
            Description = TextDecoder.Decode("", 60995)
            Cohesion = BinaryResources.GetDouble(8)
            UndrainedShearStrength = BinaryResources.GetDouble(2117)
            FrictionAngle = BinaryResources.GetDouble(97)
            ConstantVolumeFrictionAngle = BinaryResources.GetDouble(97)
            FRpeak = BinaryResources.GetDouble(96)
            yAngle = BinaryResources.GetDouble(8)
            UnitWeightTotal = BinaryResources.GetDouble(1047)
            UnitWeightDry = BinaryResources.GetDouble(198)

            UseInVariation = BinaryResources.GetInt(0) <> 0
            ' Color is the one property set directly rather than read from resources.
            Color = Color.LightGreen
            ShearStiffnessX = BinaryResources.GetDouble(241)
            ShearStiffnessZ = BinaryResources.GetDouble(241)

            Model = BinaryResources.GetInt(0)
            IsDrained = BinaryResources.GetInt(0) <> 0
            IsUndrained = BinaryResources.GetInt(0) <> 0
            ElasticModulus = BinaryResources.GetDouble(98)
            ModulusExponent = BinaryResources.GetDouble(155)
            PoissonRatio = BinaryResources.GetDouble(23)
            PoissonRatioUnload = BinaryResources.GetDouble(82)
            Pref = BinaryResources.GetDouble(11)
            Eoed = BinaryResources.GetDouble(98)
            Cv = BinaryResources.GetDouble(88)
            Ch = BinaryResources.GetDouble(443)
            Cc = BinaryResources.GetDouble(17)
            Cr = BinaryResources.GetDouble(69)
            InitialVoidRatio = BinaryResources.GetDouble(83)

            PYmodel = BinaryResources.GetInt(17)
            kReese = BinaryResources.GetDouble(8)
            e50 = BinaryResources.GetDouble(456)

            InterfaceFriction = BinaryResources.GetDouble(97)
            Bond = BinaryResources.GetDouble(BondParameterId)

            ' The preset numbers are held in the unit system named by resource integer 0; only
            ' when the project uses another system is a convertor built from that system to the
            ' project's and applied to this layer in place.
            If options.UnitSystem <> BinaryResources.GetInt(0) Then
                Dim convertor As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), options.UnitSystem)
                ModifyUnits_Soil(Me, convertor, BinaryResources.GetInt(0) <> 0)
            End If

        End Sub
        ''' <summary>
        ''' Elliptical direction factor: the angle is measured from the anisotropy axis, and the
        ''' sine and cosine terms, the cosine one scaled by ratio, are raised to the resource
        ''' exponent, summed and square-rooted. Along the axis the sine term is zero, so the factor
        ''' depends on ratio alone; at a right angle to it the cosine term is nearly zero and the
        ''' factor is nearly 1.
        ''' </summary>
        Public Shared Function GetAnisotropicFactorEllipse(ByVal ratio As Double, ByVal angle As Double,
                                                           ByRef isRadians As Boolean, ByRef axisAngle As Double) As Double
            Dim factor As Double
            Dim relativeAngle As Double = angle
            ' axisAngle always goes through ToRadians whatever isRadians says, while angle is
            ' scaled by resource 242 only when isRadians is False, so the two inputs follow
            ' different unit rules.
            Dim axisRadians = GeometryHelpers.ToRadians(axisAngle)
            If Not isRadians Then
                relativeAngle *= BinaryResources.GetDouble(242)
            End If
            relativeAngle -= axisRadians

            factor = Sqrt((Sin(relativeAngle) ^ BinaryResources.GetDouble(11)) + ((ratio ^ BinaryResources.GetDouble(11)) * (Cos(relativeAngle) ^ BinaryResources.GetDouble(11))))
            Return factor
        End Function
        ''' <summary>
        ''' Changes this layer's strengths in place according to AnisotropyMode: mode 1 scales them
        ''' by the ellipse factor, mode 2 copies values from matching sublayer bands, and mode 0 or
        ''' any other value leaves them alone. Since the values are overwritten or multiplied, each
        ''' call must start from unadjusted properties, or a second call compounds the change.
        ''' </summary>
        Public Sub SetAdjustedStrength(ByVal angle As Double, ByRef isRadians As Boolean, ByVal stage As Integer)
            Dim mode = Me.AnisotropyMode
            Select Case mode
                Case 1
                    Dim factor = GetAnisotropicFactorEllipse(AnisotropyRatio, angle,
                                                                  isRadians, AnisotropyAngle)
                    Me.Cohesion *= factor
                    Me.UndrainedShearStrength *= factor
                    ' The tangent, not the angle, is scaled; Atan returns less than a right angle
                    ' for any factor, so the adjusted friction angle stays in range.
                    Dim tanValue = Tan(GeometryHelpers.ToRadians(FrictionAngle)) * factor
                    FrictionAngle = GeometryHelpers.DEG(Atan(tanValue))
                Case 2
                    ' Band ranges are checked in degrees, so a radian input is converted once
                    ' before the loop.
                    Dim angleDegrees = angle
                    If (isRadians) Then
                        angleDegrees = GeometryHelpers.DEG(angle)
                    End If
                    ' The loop does not stop at the first match; when several bands cover the
                    ' angle, the last one in SoilSublayers sets the final values.
                    For Each band In SoilSublayers
                        'now apply the strength over the yAngle interval in the list
                        If band.AppliesToAngle(angleDegrees) Then
                            ' Only the soil type equal to resource integer 0 gets stage-dependent
                            ' handling; every other type simply takes the band's AverageValue as
                            ' cohesion and FrictionRatio as friction angle.
                            If SoilType = BinaryResources.GetInt(0) Then
                                'assume for sand this is for stage 0
                                Select Case stage
                                    Case 0
                                        Cohesion = band.AverageValue
                                        FrictionAngle = band.FrictionRatio
                                        Continue For
                                    ' In stage 2 a drained layer takes both band values first; if
                                    ' it is also undrained, cohesion is then replaced by
                                    ' UndrainedShearStrength while the band friction angle stays.
                                    ' With neither flag set nothing changes, as for stages outside
                                    ' 0 to 3.
                                    Case 2

                                        'assume drained shear strength here for stage 2
                                        If IsDrained Then
                                            Cohesion = band.AverageValue
                                            FrictionAngle = band.FrictionRatio
                                        End If
                                        'apply undrained strength
                                        If IsUndrained Then
                                            Cohesion = UndrainedShearStrength
                                            Continue For
                                        End If
                                    ' Stages 1 and 3 replace cohesion only; the friction angle
                                    ' keeps whatever value it had before the call.
                                    Case 1
                                        'this is undrained parameters
                                        Cohesion = UndrainedShearStrength
                                        Continue For
                                    Case 3
                                        'this is intact parameters
                                        Cohesion = UndrainedShearStrength
                                        Continue For
                                End Select
                            Else
                                Cohesion = band.AverageValue
                                FrictionAngle = band.FrictionRatio
                            End If
                        End If
                    Next
                Case 0
                    'do nothing
            End Select

        End Sub

        ''' <summary>
        ''' Returns at the first soil whose mode equals resource integer 3; an empty list, or one
        ''' with no match, gives the flag from resource integer 1. The list is only read.
        ''' </summary>
        Public Shared Function SoilsHaveDiscreteAnisotropy(
                               ByRef soils As List(Of SoilLayer2)) As Boolean

            For Each soil In soils
                If soil.AnisotropyMode = BinaryResources.GetInt(3) Then
                    Return BinaryResources.GetInt(0) <> 0
                End If
            Next
            Return BinaryResources.GetInt(1) <> 0

        End Function

        ''' <summary>
        ''' Builds a text label from a per-type strength phrase and material name, then an optional
        ''' cohesion phrase, a known-soil-type description and a trailing marker when Description
        ''' holds a decoded keyword.
        ''' </summary>
        Public Function GeneralDescription(ByRef options As ProjectInfoHelper.ProjectInfo2) As String
            Dim result As String = ""
            'soil material
            Select Case SoilType
                ' The offset passed to ReturnStrengthDescriptionFromFrictionAngle differs by type
                ' (resources 8, 85, 192), so the same friction angle can be described differently
                ' for sand, silt-like and clay-like soils.
                Case 0
                    'sandy soil
                    result = ReturnStrengthDescriptionFromFrictionAngle(BinaryResources.GetDouble(8)) +
                                                                      TextDecoder.Decode("", 61744)
                    If Cohesion > BinaryResources.GetDouble(8) Then
                        result += TextDecoder.Decode("", 59386) & ReturnSandCohesionDesciption(options)
                    End If

                Case 2
                    result = ReturnStrengthDescriptionFromFrictionAngle(BinaryResources.GetDouble(85)) + TextDecoder.Decode("", 59556)
                    If Cohesion > BinaryResources.GetDouble(8) Then
                        result += TextDecoder.Decode("", 59386) & ReturnSandCohesionDesciption(options)
                    End If
                Case ClaySoilType
                    'clay
                    Dim parts(BinaryResources.GetInt(16) - 1) As String
                    parts(BinaryResources.GetInt(1)) = ReturnClayDesciptionFromSu(options)
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60930)
                    ' Round returns a Double that is converted to text implicitly; the decimal
                    ' count is the project Style plus resource integer 0.
                    parts(BinaryResources.GetInt(3)) = Round(UndrainedShearStrength, options.Style + BinaryResources.GetInt(0))
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59386)
                    parts(BinaryResources.GetInt(15)) = options.Thickness
                    result = String.Concat(parts)
                Case 3
                    'generic clay
                    result = ReturnStrengthDescriptionFromFrictionAngle(BinaryResources.GetDouble(192)) + TextDecoder.Decode("", 58367)
                Case 4
                    'gravel
                    result = ReturnStrengthDescriptionFromFrictionAngle(BinaryResources.GetDouble(8)) + TextDecoder.Decode("", 60167)
                    If Cohesion > BinaryResources.GetDouble(8) Then
                        result += TextDecoder.Decode("", 59386) & ReturnSandCohesionDesciption(options)
                    End If

                ' For rock, the layer's own Description is appended only when RockExactType
                ' exceeds resource integer 1.
                Case 5
                    'rock
                    result = TextDecoder.Decode("", 61162)
                    If RockExactType > BinaryResources.GetInt(1) Then result += TextDecoder.Decode("", 59386) & Description

            End Select

            'global soil type
            If KnownSoilType > BinaryResources.GetInt(1) Then result = result & TextDecoder.Decode("", 59386) & SoilTypeModule.SoilTypeCodes.ReturnDescription(KnownSoilType)

            ' ToLower is applied to Description only, so it must be non-null; the decoded keyword
            ' is matched as it stands.
            If Description.ToLower.Contains(TextDecoder.Decode("", 58592)) Then
                result += TextDecoder.Decode("", 63640)
            End If
            Return result
        End Function
        ''' <summary>
        ''' Consistency of a clay from its undrained strength, with the bands of MODsoils.Soil: below
        ''' 350 very soft, 500 soft, 800 medium stiff, 1500 stiff, 2500 very stiff, else hard (scaled
        ''' to the project's cohesion unit after the first system).
        ''' </summary>
        Public Function ReturnClayDesciptionFromSu(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String
            ' The cut arrays are rebuilt on each call, so unit scaling never accumulates. Bands
            ' are tested in ascending order with a strict less-than, so a boundary value goes to
            ' the higher band: Su = 500 fails 350 and 500, passes 800, and gives "medium stiff".
            ' SuDes has one more entry than SuCut, for values at or above the last cut.
            Dim SuCut() As Double = {350.0, 500.0, 800.0, 1500.0, 2500.0}
            Dim SuDes() As String = {"very soft", "soft", "medium stiff", "stiff", "very stiff", "hard"}
            If MyI.UnitSystem > 1 Then
                Dim CF As Double = ModMain.DetermineUnitConvertorCohesion(1, MyI.UnitSystem)
                For i As Integer = 0 To SuCut.GetUpperBound(0)
                    SuCut(i) *= CF
                Next i
            End If
            For i As Integer = 0 To SuCut.GetUpperBound(0)
                If UndrainedShearStrength < SuCut(i) Then Return SuDes(i)
            Next i
            Return SuDes(SuDes.GetUpperBound(0))
        End Function
        ''' <summary>
        ''' Cohesion bands as MODsoils.Soil has them: below 15 cohesionless, below 100 slightly
        ''' cohesive, below 200 cohesive, from 200 up very cohesive (the bands are scaled to the
        ''' project's cohesion unit after the first system).
        ''' </summary>
        Public Function ReturnSandCohesionDesciption(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String
            ' Four cuts map to four labels, so both 200 to 400 and 400 upward give "very
            ' cohesive". Cohesion 150 fails 15 and 100, passes 200, and gives "cohesive".
            Dim SuCut() As Double = {15.0, 100.0, 200.0, 400.0}
            Dim SuDes() As String = {"cohesionless", "slightly cohesive", "cohesive", "very cohesive"}
            If MyI.UnitSystem > 1 Then
                Dim CF As Double = ModMain.DetermineUnitConvertorCohesion(1, MyI.UnitSystem)
                For i As Integer = 0 To SuCut.GetUpperBound(0)
                    SuCut(i) *= CF
                Next i
            End If
            For i As Integer = 0 To SuCut.GetUpperBound(0)
                If Cohesion < SuCut(i) Then Return SuDes(i)
            Next i
            Return SuDes(SuDes.GetUpperBound(0))
        End Function
        ''' <summary>
        ''' Thresholds are tested in order with mixed operators: the second uses a strict less-than,
        ''' the others less-than-or-equal, so an angle exactly on the second threshold falls to the
        ''' third label. A positive offset lowers every threshold, moving a given angle into a later
        ''' band.
        ''' </summary>
        Public Function ReturnStrengthDescriptionFromFrictionAngle(Optional ByVal offset As Double = 0) As String
            If FrictionAngle <= BinaryResources.GetDouble(1048) - offset Then
                Return TextDecoder.Decode("", 60349)
            ElseIf FrictionAngle < BinaryResources.GetDouble(135) - offset Then
                Return TextDecoder.Decode("", 59442)
            ElseIf FrictionAngle <= BinaryResources.GetDouble(880) - offset Then
                Return TextDecoder.Decode("", 61290)
            ElseIf FrictionAngle <= BinaryResources.GetDouble(115) - offset Then
                Return TextDecoder.Decode("", 59193)
            Else
                Return TextDecoder.Decode("", 59995)
            End If
        End Function

        ''' <summary>
        ''' Grows or shrinks the list in place so that its last index matches newUpper; nothing
        ''' changes when they already match.
        ''' </summary>
        Public Shared Sub ResizeList(ByRef soils As List(Of SoilLayer2),
                              ByRef newUpper As Integer)
            Dim lastIndex = soils.Count - BinaryResources.GetInt(0)
            If newUpper <> lastIndex Then
                If newUpper > lastIndex Then
                    For i = lastIndex + BinaryResources.GetInt(0) To newUpper Step BinaryResources.GetInt(0)
                        Dim newSoil = New SoilLayer2(BinaryResources.GetInt(1) <> 0)
                        ' Each added entry is a clone of the entry at newUpper, its name suffixed
                        ' with decoded text and the loop index, so added names are distinct from
                        ' one another.
                        newSoil = soils(newUpper).Clone(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                        newSoil.Name &= TextDecoder.Decode("", 62725) & i
                        soils.Add(newSoil)
                    Next
                Else
                    ' Removal runs from the top index down so the indices still to be removed stay
                    ' valid after each RemoveAt.
                    For i = lastIndex To newUpper + BinaryResources.GetInt(0) Step -1
                        soils.RemoveAt(i)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Case-insensitive lookup that returns -1 for a Nothing list, one too short, or no match.
        ''' An exact name match anywhere in the list takes priority; only then, and only with a
        ''' non-empty suffix, is name plus decoded separator plus suffix tried. soilName must be
        ''' non-null for ToLower.
        ''' </summary>
        Public Shared Function returnIndexFromName(ByRef soils As List(Of SoilLayer2),
                             ByRef soilName As String,
                             Optional suffix As String = "") As Integer
            If soils Is Nothing Then Return -1
            If soils.Count <= BinaryResources.GetInt(0) Then Return -1
            For i = BinaryResources.GetInt(0) To soils.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If soils(i).Name.ToLower = soilName.ToLower Then Return i

            Next
            If suffix <> "" Then
                For i = BinaryResources.GetInt(0) To soils.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If soils(i).Name.ToLower = soilName.ToLower + TextDecoder.Decode("", 62652) + suffix.ToLower Then Return i
                Next
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Stage 1 gives the resource-0 flag; stage 2 gives it only when IsUndrained is set. Stage
        ''' 0, stage 2 without IsUndrained, and every other stage all fall through to the resource-1
        ''' flag.
        ''' </summary>
        Public Function IsUndrainedState(ByVal stage As Integer) As Boolean
            Select Case stage
                Case 0
                    Return BinaryResources.GetInt(1) <> 0
                Case 1
                    Return BinaryResources.GetInt(0) <> 0
                Case 2
                    If IsUndrained Then Return BinaryResources.GetInt(0) <> 0
            End Select

            Return BinaryResources.GetInt(1) <> 0


        End Function

    End Class


End Module
