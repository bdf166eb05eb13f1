' Turns numeric layer codes and measured strength values into display text for soil layers: type
' and p-y model labels, per-type short names, and strength-based descriptions. It also caps
' undrained shear strength against a reference list of layers. The shared methods work on a
' List(Of SoilLayer2) starting at index 1 and change the layer objects in place, so callers see
' the new names and strengths through the same list. The label text comes from the gr resource
' members, and strength thresholds are applied after scaling by factors from UnitConversions.
Imports System.Math

Partial Friend Module EarthPressure

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Maps soil type codes 0 through 5 to their own labels; any other code, including
        ''' negatives, gets the gru_LF_16 label.
        ''' </summary>
        Private Function GetSoilTypeName(ByVal XSoil As Integer) As String
            Select Case XSoil
                Case 0
                    GetSoilTypeName = gr.gru_LF_7
                Case 1
                    GetSoilTypeName = gr.gru_LF_8
                Case 2
                    GetSoilTypeName = gr.gru_LF_9
                Case 3
                    GetSoilTypeName = gr.gru_LF_10
                Case 4
                    GetSoilTypeName = gr.gru_LF_11
                Case 5
                    GetSoilTypeName = gr.gru_LF_12

                Case Else
                    GetSoilTypeName = gr.gru_LF_16
            End Select
        End Function

        ''' <summary>
        ''' Maps p-y model codes 0 through 6 to their own labels; any other code falls back to
        ''' gru_LF_17.
        ''' </summary>
        Private Function GetPYModelName(ByVal XPYModel As Integer) As String
            Select Case XPYModel
                Case 0
                    GetPYModelName = gr.gru_LF_18
                Case 1
                    GetPYModelName = gr.gru_LF_19
                Case 2
                    GetPYModelName = gr.gru_LF_20
                Case 3
                    GetPYModelName = gr.gru_LF_21
                Case 4
                    GetPYModelName = gr.gru_LF_22
                Case 5
                    GetPYModelName = gr.gru_LF_23
                Case 6
                    GetPYModelName = gr.gru_LF_24

                Case Else
                    GetPYModelName = gr.gru_LF_17
            End Select
        End Function


        ''' <summary>
        ''' Each soil type keeps its own running counter, so two sand layers at indices 1 and 3 get
        ''' suffixes 1 and 2. A counter advances for every layer of its type, even when that layer's
        ''' name is short enough to stay unchanged.
        ''' </summary>
        Public Shared Sub SimplifyLongSoilNames(ByRef SoilData As List(Of SoilLayer2))

            Dim SandIDX As Integer = 0
            Dim SoftClayIDX As Integer = 0
            Dim StiffClayIDX As Integer = 0
            Dim ClayShaleIDX As Integer = 0
            Dim WeakRockIDX As Integer = 0
            Dim RockIDX As Integer = 0


            ' Index 0 is skipped, so only layers from index 1 onward are counted and renamed.
            For i = 1 To SoilData.Count - 1

                Dim XSoil As SoilLayer2 = SoilData(i)
                Dim OldName As String = XSoil.Name
                ' A soil type outside 0 to 5 keeps this default prefix with no number after it.
                Dim shortname As String = gr.gru_LF_13

                Select Case XSoil.SoilType

                    Case 0
                        SandIDX += 1
                        shortname = gr.gru_LF_13 & SandIDX
                    Case 1
                        StiffClayIDX += 1
                        shortname = gr.gru_LF_15 & StiffClayIDX
                    Case 2
                        SoftClayIDX += 1
                        shortname = gr.gru_LF_14 & SoftClayIDX
                    Case 4
                        WeakRockIDX += 1
                        ' Types 3, 4 and 5 get only the bare counter as their short name, with no
                        ' prefix.
                        shortname = "" & WeakRockIDX
                    Case 3
                        ClayShaleIDX += 1
                        shortname = "" & ClayShaleIDX
                    Case 5
                        RockIDX += 1
                        shortname = "" & RockIDX
                End Select

                ' Only names longer than 17 characters are rewritten: the text before the first
                ' comma is kept and " ( " plus the short name is appended. A long name with no
                ' comma keeps its whole text before the suffix.
                If XSoil.Name.Length > 17 Then

                    Dim NewName() As String = XSoil.Name.Split(",")

                    If NewName IsNot Nothing Then
                        XSoil.Name = NewName(0) & " ( " & shortname
                    End If

                End If

            Next


        End Sub
        ''' <summary>
        ''' Picks a description label from the layer's type code and one strength property. Each
        ''' band is half-open, including its lower bound and excluding its upper bound, so a value
        ''' exactly on a boundary goes to the higher band. Unknown type codes return the gr_txt256
        ''' label.
        ''' </summary>
        Public Shared Function GetSoilDescriptionFromParameters(ByVal XSoilType As Integer,
                                                    XSoilData As SoilLayer2,
                                                    ByRef INF As ProjectInfoHelper.ProjectInfo2) As String

            Dim SoilDescription As String = ""

            ' This factor from the project's unit system scales undrained shear strength and rock
            ' Qu before they are compared with the fixed thresholds below. Friction angle and RQD
            ' are compared unscaled.
            Dim MultiToKPa As Double = UnitConversions.DetermineUnitConvertorStress(INF.UnitSystem, UnitConversions.AtmosphericPressure)

            Select Case XSoilType

                Case 0
                    If XSoilData.FrictionAngle < 1.0 Then
                        SoilDescription = gr.gr_txt222
                    ElseIf XSoilData.FrictionAngle >= 1.0 And XSoilData.FrictionAngle < 5.0 Then
                        SoilDescription = gr.gr_txt223
                    ElseIf XSoilData.FrictionAngle >= 5.0 And XSoilData.FrictionAngle < 12.5 Then
                        SoilDescription = gr.gr_txt224
                    ElseIf XSoilData.FrictionAngle >= 12.5 And XSoilData.FrictionAngle < 70 Then
                        SoilDescription = gr.gr_txt225
                    Else
                        SoilDescription = gr.gr_txt226
                    End If

                Case 1

                    ' For example, a scaled strength of 30 falls in the 25 to 50 band and returns
                    ' gr_txt228. A scaled strength of 4000 or more returns an empty string.
                    Dim tempsu As Double = XSoilData.UndrainedShearStrength * MultiToKPa

                    If tempsu < 25.0 Then
                        SoilDescription = gr.gr_txt227
                    ElseIf tempsu >= 25.0 And tempsu < 50.0 Then
                        SoilDescription = gr.gr_txt228
                    ElseIf tempsu >= 50.0 And tempsu < 500 Then
                        SoilDescription = gr.gr_txt229
                    ElseIf tempsu >= 500 And tempsu < 2000 Then
                        SoilDescription = gr.gr_txt230
                    ElseIf tempsu >= 2000 And tempsu < 4000.0 Then
                        SoilDescription = gr.gr_txt231
                    Else
                        SoilDescription = ""
                    End If


                Case 2

                    If XSoilData.FrictionAngle < 0.5 Then
                        SoilDescription = gr.gr_txt232
                    ElseIf XSoilData.FrictionAngle >= 0.5 And XSoilData.FrictionAngle < 5.0 Then
                        SoilDescription = gr.gr_txt233
                    ElseIf XSoilData.FrictionAngle >= 5.0 And XSoilData.FrictionAngle < 15.0 Then
                        SoilDescription = gr.gr_txt234
                    ElseIf XSoilData.FrictionAngle >= 15.0 And XSoilData.FrictionAngle < 45.0 Then
                        SoilDescription = gr.gr_txt235
                    Else
                        SoilDescription = gr.gr_txt236
                    End If

                Case 3

                    If XSoilData.FrictionAngle < 5.0 Then
                        SoilDescription = gr.gr_txt237
                    ElseIf XSoilData.FrictionAngle >= 5.0 And XSoilData.FrictionAngle < 12.5 Then
                        SoilDescription = gr.gr_txt238
                    ElseIf XSoilData.FrictionAngle >= 12.5 And XSoilData.FrictionAngle < 60.0 Then
                        SoilDescription = gr.gr_txt239
                    Else
                        SoilDescription = gr.gr_txt240
                    End If

                Case 4

                    If XSoilData.FrictionAngle < 5.0 Then
                        SoilDescription = ""
                    ElseIf XSoilData.FrictionAngle >= 5.0 And XSoilData.FrictionAngle < 45.0 Then
                        SoilDescription = ""
                    ElseIf XSoilData.FrictionAngle >= 45.0 And XSoilData.FrictionAngle < 60.0 Then
                        SoilDescription = ""
                    Else
                        SoilDescription = ""
                    End If

                Case 5

                    ' RQD is tried first, but only when it is above 8. At exactly 8 or below, the
                    ' code moves on to Qu.
                    If XSoilData.RQD > 8.0 Then
                        If XSoilData.RQD < 25.0 Then
                            SoilDescription = gr.gr_txt241
                        ElseIf XSoilData.RQD >= 25.0 And XSoilData.RQD < 50.0 Then
                            SoilDescription = gr.gr_txt242
                        ElseIf XSoilData.RQD >= 50.0 And XSoilData.RQD < 75.0 Then
                            SoilDescription = gr.gr_txt222
                        ElseIf XSoilData.RQD >= 75.0 And XSoilData.RQD < 90.0 Then
                            SoilDescription = gr.gr_txt244
                        Else
                            SoilDescription = gr.gr_txt245
                        End If
                    Else

                        ' The test against 8 uses the raw RockQu, while the bands below use the
                        ' scaled value. A raw value just over 8 can therefore land in any band,
                        ' depending on the factor.
                        If XSoilData.RockQu > 8.0 Then
                            Dim tempqu As Double = XSoilData.RockQu * MultiToKPa

                            If tempqu < 9.0 Then
                                SoilDescription = gr.gr_txt246
                            ElseIf tempqu >= 9.0 And tempqu < 50.0 Then
                                SoilDescription = gr.gr_txt247
                            ElseIf tempqu >= 50.0 And tempqu < 200.0 Then
                                SoilDescription = gr.gr_txt248
                            ElseIf tempqu >= 200.0 And tempqu < 1000.0 Then
                                SoilDescription = gr.gr_txt249
                            ElseIf tempqu >= 1000.0 And tempqu < 10000.0 Then
                                SoilDescription = gr.gr_txt250
                            Else
                                SoilDescription = gr.gr_txt251
                            End If

                        Else
                            'Default if no value for RQD or Qu
                            If XSoilData.FrictionAngle < 45.0 Then
                                SoilDescription = gr.gr_txt252
                            ElseIf XSoilData.FrictionAngle >= 45.0 And XSoilData.FrictionAngle < 60.0 Then
                                SoilDescription = gr.gr_txt253
                            ElseIf XSoilData.FrictionAngle >= 60.0 And XSoilData.FrictionAngle < 100.0 Then
                                SoilDescription = gr.gr_txt254
                            Else
                                SoilDescription = gr.gr_txt255
                            End If

                        End If

                    End If

                Case Else
                    SoilDescription = gr.gr_txt256
            End Select

            GetSoilDescriptionFromParameters = SoilDescription

        End Function

        ''' <summary>
        ''' Caps NewValue at OriginalValue raised by the fractional tolerance but never raises it.
        ''' With original 50, tolerance 0.2 and new 70, the result is min(60, 70) = 60; with new 55
        ''' it stays 55. The ByRef arguments are only read.
        ''' </summary>
        Public Shared Function LimitPositiveValueToWithinToleranceMax(ByRef OriginalValue As Double,
                                                                       ByRef ToleranceMax As Double,
                                                                       ByRef NewValue As Double) As Double

            LimitPositiveValueToWithinToleranceMax = Min(OriginalValue * (1.0 + ToleranceMax), NewValue)

        End Function

        ''' <summary>
        ''' Requires SoilDataLimited to have at least as many entries as SoilDataOriginal, since the
        ''' same index reads both lists. Index 0 is skipped.
        ''' </summary>
        Public Shared Sub LimitSuforOriginalValues(ByRef SoilDataOriginal As List(Of SoilLayer2),
                             ByRef SoilDataLimited As List(Of SoilLayer2),
                             ByRef ToleranceMax As Double)

            For i = 1 To SoilDataOriginal.Count - 1

                ' Only layers whose type code is 1 in both lists are capped; every other layer
                ' keeps its limited value unchanged.
                If (SoilDataOriginal(i).SoilType = 1 And SoilDataLimited(i).SoilType = 1) Then

                    ' The capped value is written straight into the layer object held by
                    ' SoilDataLimited.
                    SoilDataLimited(i).UndrainedShearStrength = LimitPositiveValueToWithinToleranceMax(SoilDataOriginal(i).UndrainedShearStrength,
                                                                                      ToleranceMax,
                                                                                      SoilDataLimited(i).UndrainedShearStrength)
                End If

            Next

        End Sub
        ''' <summary>
        ''' Converts Su with the cohesion factor unless SoilUnit is already 1, then checks inclusive
        ''' upper bounds in order and returns the label of the first one that holds.
        ''' </summary>
        Public Shared Function ReturnStandardClayDescriptionFromSu(ByRef Su As Double,
                                                                ByRef SoilUnit As Integer) As String

            Dim SuKPa As Double = Su

            If SoilUnit <> 1 Then
                ' The factor comes from DetermineUnitConvertorCohesion with 1 as the target unit,
                ' so later comparisons are made in unit system 1.
                SuKPa *= UnitConversions.DetermineUnitConvertorCohesion(SoilUnit, 1)
            End If

            ' Bounds are inclusive: exactly 91 returns gr_txt257, and 100 passes this test but
            ' meets the 443 test and returns gr_txt258.
            If SuKPa <= 91.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt257

            ElseIf SuKPa <= 443 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt258

            ElseIf SuKPa <= 660.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt259

            ElseIf SuKPa <= 3264.0 Then
                ' Tracing the order: a value above 660 and up to 3264 returns gr_txt260. A value
                ' above 3264 fails this test and every later one, since each later bound is
                ' smaller, so it ends at the final Else and gr_txt272.
                ReturnStandardClayDescriptionFromSu = gr.gr_txt260

            ElseIf SuKPa <= 9.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt261

            ElseIf SuKPa <= 2920.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt262

            ElseIf SuKPa <= 1685.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt263

            ElseIf SuKPa <= 653.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt264

            ElseIf SuKPa <= 1882.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt258

            ElseIf SuKPa <= 871.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt266

            ElseIf SuKPa <= 1843.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt267

            ElseIf SuKPa <= 50.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt268

            ElseIf SuKPa <= 2963.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt269

            ElseIf SuKPa <= 1673.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt270

            ElseIf SuKPa <= 236.0 Then
                ReturnStandardClayDescriptionFromSu = gr.gr_txt271

            Else
                ReturnStandardClayDescriptionFromSu = gr.gr_txt272

            End If


        End Function

    End Class

End Module
