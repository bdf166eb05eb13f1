Partial Module BuildingCodeTables

    Partial Public Class CodeSet




        Public Const Mixed As Integer = 3
        Public Const Custom As Integer = 4

        ''' <summary>
        ''' Appends four tension rules to Entries without clearing the list first, so calling it
        ''' twice leaves duplicate rules. ReturnDesignFy_Material keeps the minimum over all
        ''' applicable rules, so duplicates leave the value unchanged but repeat the rows each rule
        ''' writes to the design table.
        ''' </summary>
        Private Sub Set_NYC_2022_StructuralSteel_Tension()
            Dim nyc_AASHTO_LRFD_8 As New CodeRule
            With nyc_AASHTO_LRFD_8
                .Describe = "Steel_HP piles, CFT, and Monotube Pile"
                .PileType.Add(BinaryResources.GetInt(2))
                .UnitSystem = BinaryResources.GetInt(0)
                ' A RequiredCategory of NotSet makes IsApplicable skip the install-method test, so
                ' this rule is not filtered by whatever installMethod the caller passes.
                .RequiredCategory = -1
                .MaterialType.Add(BinaryResources.GetInt(0))
                ' HasFyLimit and HasSecondFyLimit come from the same GetInt(1) comparison, so for
                ' this rule they are either both on or both off.
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(17)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .MinCoefficient = BinaryResources.GetDouble(3)
                ' Return_Fy reads ExtraFyLimit only when MinCoefficient equals
                ' BinaryResources.GetDouble(8). The value is held in this rule's UnitSystem and
                ' converted to the project's units there.
                .ExtraFyLimit = BinaryResources.GetDouble(135)
            End With
            Me.Entries.Add(nyc_AASHTO_LRFD_8)

            Dim nyc_AASHTO_LRFD_2 As New CodeRule
            With nyc_AASHTO_LRFD_2
                .Describe = TextDecoder.Decode("", 58161)
                .UnitSystem = BinaryResources.GetInt(0)
                .PileType.Add(BinaryResources.GetInt(1))
                .RequiredCategory = -1
                .MaterialType.Add(BinaryResources.GetInt(0))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(17)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .MinCoefficient = BinaryResources.GetDouble(3)
                .ExtraFyLimit = BinaryResources.GetDouble(135)
            End With
            Me.Entries.Add(nyc_AASHTO_LRFD_2)

            Dim nyc_AASHTO_LRFD_3 As New CodeRule
            With nyc_AASHTO_LRFD_3
                .Describe = "Steel_HP piles, Precast concrete (CIDH and Auger-Cast variation and at least 24"" in diameter), CFT, and Monotube Pile"
                ' A rule can list several pile-type codes. When the pile-type test in IsApplicable
                ' runs, a non-helical pile passes if any one of them equals its PileInstallMethod.
                .PileType.Add(BinaryResources.GetInt(2))
                .PileType.Add(BinaryResources.GetInt(3))
                .PileType.Add(BinaryResources.GetInt(16))
                .PileType.Add(BinaryResources.GetInt(17))
                .PileType.Add(BinaryResources.GetInt(0))
                .PileType.Add(BinaryResources.GetInt(15))
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = -1
                .MaterialType.Add(BinaryResources.GetInt(3))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(103)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                .MinCoefficient = BinaryResources.GetDouble(3)
                .ExtraFyLimit = BinaryResources.GetDouble(487)
            End With
            Me.Entries.Add(nyc_AASHTO_LRFD_3)

            Dim nyc_AASHTO_LRFD_13 As New CodeRule
            With nyc_AASHTO_LRFD_13
                .Describe = "All other pile and CFT"
                ' -1 is the entry IsApplicable looks for when pile.IsHelical() is True, so this
                ' rule can admit helical piles through the pile-type test.
                .PileType.Add(-1)
                .UnitSystem = BinaryResources.GetInt(0)
                .RequiredCategory = -1
                .MaterialType.Add(BinaryResources.GetInt(3))
                .HasFyLimit = BinaryResources.GetInt(1) <> 0
                .CapacityFactor = BinaryResources.GetDouble(111)
                .HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
                ' Unlike the three rules above, ExtraFyLimit is not assigned here, so it stays at
                ' the Double default of 0.
                .MinCoefficient = BinaryResources.GetDouble(8)
            End With
            Me.Entries.Add(nyc_AASHTO_LRFD_13)

        End Sub


        ''' <summary>
        ''' Rebuilds this set from scratch. Entries is cleared before the four builders below append
        ''' to it, so a second call replaces the rules rather than duplicating them. The rules and
        ''' their order come entirely from those calls.
        ''' </summary>
        Public Sub Set_AASHTO_LRFD9()
            Me.CodeName = "AASHTO LRFD-2017"
            Me.Entries.Clear()
            Me.Edition = BinaryResources.GetInt(0)

            Me.Set_AASHTO_LRFD6_DRIVEN_STEEL()
            Me.Set_AASHTO_LRFD6_CastInPlace()
            Me.Set_AASHTO_LRFD6_MICROPILE()
            Me.Set_AASHTO_LRFD6_Steel_NonDriven()
        End Sub

        ''' <summary>
        ''' Returns the governing yield strength for a pile. The running value starts at fy and is
        ''' lowered to each applicable rule's Return_Fy result, so applicable rules can only reduce
        ''' it. Example: fy = 50 with two applicable rules returning 30 and 25 gives Min(Min(50,
        ''' 30), 25) = 25. Each applicable rule also writes its working rows to myDesignFtable, in
        ''' Entries order.
        ''' </summary>
        Public Function ReturnDesignFy_Material(ByRef installMethod As Integer, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef fy As Double, ByRef pile As MOD_Helical.Helical_Pile, ByRef designValue As Double, ByRef pileMaterial As Integer, ByRef isAlternateSoil As Boolean, ByRef str_GeneralLimitStateTitle As String, ByRef str_GeneralDFDF As String, ByRef myDesignFtable As FormulaFormatting.FractionBuilder) As Double
            ReturnDesignFy_Material = fy

            ' Sdf starts False and is assigned only inside the applicable branch, so when no rule
            ' applies it stays False and triggers the fallback below.
            Dim Sdf As Boolean
            If Me.Entries.Count > BinaryResources.GetInt(1) Then
                ' The start index, end offset and step all come from BinaryResources, so which
                ' entries are visited is fixed by that stored data and not by literals in this
                ' code.
                For Di = BinaryResources.GetInt(1) To Me.Entries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Me.Entries(Di).IsApplicable(pile, installMethod, designValue, project, pileMaterial, isAlternateSoil) Then
                        Dim tempFy2 = Me.Entries(Di).Return_Fy(fy, project, myDesignFtable, str_GeneralLimitStateTitle, str_GeneralDFDF)

                        ReturnDesignFy_Material = Math.Min(ReturnDesignFy_Material, tempFy2)
                        Sdf = BinaryResources.GetInt(0) <> 0

                    End If

                Next
            End If

            ' This fallback overwrites the fy starting value too, so a pile with no matching rule
            ' does not keep its input strength.
            If Sdf = False Then ReturnDesignFy_Material = BinaryResources.GetDouble(8)


        End Function


        ''' <summary>
        ''' Returns the smallest ratio Return_Fy / fy over the applicable rules, starting from
        ''' BinaryResources.GetDouble(9). That start value is also the result when no rule applies,
        ''' since there is no separate fallback as in ReturnDesignFy_Material. Example: fy = 50 with
        ''' rules returning 40 and then 25 gives ratios 0.8 and then 0.5, and the result is the
        ''' smaller of 0.5 and the start value.
        ''' </summary>
        Public Function ReturnDesignAlpha(ByRef installMethod As Integer, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef fy As Double, ByRef pile As MOD_Helical.Helical_Pile, ByRef designValue As Double, ByRef pileMaterial As Integer, ByRef isAlternateSoil As Boolean, ByRef str_GeneralLimitStateTitle As String, ByRef str_GeneralDFDF As String, ByRef myDesignFtable As FormulaFormatting.FractionBuilder) As Double
            ReturnDesignAlpha = BinaryResources.GetDouble(9)
            If Me.Entries.Count > BinaryResources.GetInt(1) Then
                For Di = BinaryResources.GetInt(1) To Me.Entries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Me.Entries(Di).IsApplicable(pile, installMethod, designValue, project, pileMaterial, isAlternateSoil) Then
                        ' Return_Fy writes its own rows to myDesignFtable before the fraction row
                        ' below. fy is the divisor, so a zero fy yields an infinite or NaN ratio
                        ' under .NET floating-point rules.
                        ReturnDesignAlpha = Math.Min((Me.Entries(Di).Return_Fy(fy, project, myDesignFtable, str_GeneralLimitStateTitle, str_GeneralDFDF)) / fy, ReturnDesignAlpha)

                        ' The fraction row shows the running minimum, not this rule's own ratio.
                        ' The rounding to project.Style + GetInt(3) digits affects only the
                        ' display; the returned value keeps full precision.
                        myDesignFtable.Add_TwoParameterFraction(TextDecoder.Decode("", 58369) & GeometryHelpers.ConfigTextSeven, str_GeneralDFDF & TextDecoder.Decode("", 57815), str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 57815), str_GeneralLimitStateTitle, str_GeneralDFDF, CStr(Math.Round(ReturnDesignAlpha, project.Style + BinaryResources.GetInt(3))), TextDecoder.Decode("", 59763))


                    End If

                Next
            End If


        End Function

    End Class


    ''' <summary>
    ''' Plain data holder with public fields and no behaviour; CodeSet keeps a list of these in
    ''' Categories.
    ''' </summary>
    Public Class Category
        Public Describe As String
        Public IsEnabled As Boolean
        Public Threshold As Double
        Public IsSelected As Boolean
    End Class

    ''' <summary>
    ''' One rule of a design code. IsApplicable decides from the rule's match lists and bounds
    ''' whether it covers a given pile, and Return_Fy turns an input yield strength into the rule's
    ''' design value while logging each step. Limits are stored in the rule's own UnitSystem and are
    ''' converted only when the project uses a different one.
    ''' </summary>
    Public Class CodeRule
        Public Describe As String
        Public Label As String
        ''' <summary>
        ''' Pile-type codes this rule matches. Besides install-method codes it may hold -1, which
        ''' IsApplicable treats as matching helical piles.
        ''' </summary>
        Public PileType As New System.Collections.Generic.List(Of Integer)
        Public SecondaryPileTypes As New System.Collections.Generic.List(Of Integer)
        ''' <summary>
        ''' Compared with pile.PileDriveConditions only for piles whose PileInstallMethod equals
        ''' GetInt(3), and only when PileType also lists that code.
        ''' </summary>
        Public DriveConditions As Integer
        ''' <summary>
        ''' 0 or NotSet means no restriction; any other value must equal the installMethod argument
        ''' of IsApplicable.
        ''' </summary>
        Public RequiredCategory As Integer


        ''' <summary>
        ''' IsApplicable requires pileMaterial to be in this list, so an empty list sends every call
        ''' down the material-mismatch early exit.
        ''' </summary>
        Public MaterialType As New System.Collections.Generic.List(Of Integer)
        ''' <summary>
        ''' Set from the country default in the constructor and then overwritten by the rule
        ''' builders. All stored limits are read in this unit system.
        ''' </summary>
        Public UnitSystem As Integer
        ''' <summary>
        ''' Multiplier applied in Return_Fy after both Fy tests and before the ExtraFyLimit cap.
        ''' </summary>
        Public CapacityFactor As Double
        Public HasFyLimit As Boolean
        Public HasSecondFyLimit As Boolean
        ''' <summary>
        ''' Upper cap on fy, used by Return_Fy only when HasFyLimit is True.
        ''' </summary>
        Public FyLimit As Double
        Public AlphaLimit As Double
        Public ResistanceLimit As Double
        ''' <summary>
        ''' Return_Fy applies ExtraFyLimit only when this value equals BinaryResources.GetDouble(8).
        ''' </summary>
        Public MinCoefficient As Double
        Public ExtraFyLimit As Double

        ''' <summary>
        ''' Bounds on designValue checked by IsApplicable. A value at or below LowerLimit, or above
        ''' UpperLimit, takes the early exit, so the accepted range is (LowerLimit, UpperLimit].
        ''' Example: limits of 10 and 20 accept 20 but not 10 or 20.5. Each bound is checked only
        ''' while its Has flag is True.
        ''' </summary>
        Public HasUpperLimit As Boolean
        Public UpperLimit As Double

        Public HasLowerLimit As Boolean
        Public LowerLimit As Double

        Public Const NotSet As Integer = -1
        Public Const MatchAny As Integer = 0
        Public Const MatchSpecific As Integer = 1
        Public Const MatchExclusive As Integer = 2

        Public Const LevelNone As Integer = 0
        Public Const LevelLow As Integer = 1
        Public Const LevelHigh As Integer = 2

        Public RequiresHelical As Boolean
        Public ReducedLimit As Double
        Public IsReduced As Boolean

        Public IsDriven As Boolean
        Public DrivenLimit As Double
        Public IsCast As Boolean

        ''' <summary>
        ''' IsApplicable tests this list against the rule's own Primary, Alternate and Fallback
        ''' codes below, not against any soil value taken from the pile.
        ''' </summary>
        Public ExcludedSoilTypes As New System.Collections.Generic.List(Of Integer)
        Public PrimarySoilCode As Integer = BinaryResources.GetInt(1)
        Public AlternateSoilCode As Integer = BinaryResources.GetInt(0)
        Public FallbackSoilCode As Integer = BinaryResources.GetInt(3)

        Public ExcludedInstallMethods As New System.Collections.Generic.List(Of Integer)
        Public DisplayPrecision As Integer = BinaryResources.GetInt(1)
        Public DefaultInstallMethod As Integer = BinaryResources.GetInt(0)
        Public DefaultDriveCondition As Integer = BinaryResources.GetInt(3)

        Public IsDefaultRule As Boolean
        Public BaseCapacity As Double


        ''' <summary>
        ''' Every rule starts in the unit system from CountryLookup.GeneralInfo(); builders that
        ''' assign UnitSystem afterwards take precedence.
        ''' </summary>
        Public Sub New()
            Me.UnitSystem = CountryLookup.GeneralInfo().UnitSystem
        End Sub

        ''' <summary>
        ''' Runs a fixed sequence of tests (install method, soil codes, pile type, drive condition,
        ''' material, then the lower and upper bounds on designValue) and returns at the first one
        ''' that fails. The result starts from the GetInt(0)-based flag, and each failing test
        ''' stores the GetInt(1)-based flag before exiting.
        ''' </summary>
        Public Function IsApplicable(ByRef pile As MOD_Helical.Helical_Pile, ByRef installMethod As Integer, ByRef designValue As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef pileMaterial As Integer, ByRef isAlternateSoil As Boolean) As Boolean


            IsApplicable = BinaryResources.GetInt(0) <> 0


            If Me.RequiredCategory <> 0 AndAlso Me.RequiredCategory <> NotSet Then
                If installMethod <> Me.RequiredCategory Then

                    IsApplicable = BinaryResources.GetInt(1) <> 0

                    Exit Function
                End If
            End If

            ' The soil test runs only when the exclusion list has more than GetInt(1) items and
            ' does not contain PrimarySoilCode. Once it runs, alternate soil passes only if the
            ' list holds AlternateSoilCode but not FallbackSoilCode. Other soil passes only if the
            ' list lacks AlternateSoilCode but holds FallbackSoilCode.
            If Me.ExcludedSoilTypes.Count > BinaryResources.GetInt(1) Then
                If Not Me.ExcludedSoilTypes.Contains(Me.PrimarySoilCode) Then
                    If isAlternateSoil Then
                        If Not Me.ExcludedSoilTypes.Contains(Me.AlternateSoilCode) Then
                            IsApplicable = BinaryResources.GetInt(1) <> 0

                            Exit Function
                        Else
                            If Not Me.ExcludedSoilTypes.Contains(Me.FallbackSoilCode) Then
                            Else
                                IsApplicable = BinaryResources.GetInt(1) <> 0

                                Exit Function
                            End If
                        End If
                    Else
                        If Me.ExcludedSoilTypes.Contains(Me.AlternateSoilCode) Then
                            IsApplicable = BinaryResources.GetInt(1) <> 0

                            Exit Function
                        Else
                            If Not Me.ExcludedSoilTypes.Contains(Me.FallbackSoilCode) Then
                                IsApplicable = BinaryResources.GetInt(1) <> 0

                                Exit Function
                            End If

                        End If

                    End If

                End If

            End If

            ' Skipped when PileType has no more than GetInt(1) items or lists the GetInt(1) code.
            ' Otherwise a helical pile needs -1 in the list, and any other pile needs its
            ' PileInstallMethod in it.
            If Me.PileType.Count > BinaryResources.GetInt(1) Then
                If Not Me.PileType.Contains(BinaryResources.GetInt(1)) Then

                    If pile.IsHelical() Then
                        If Not Me.PileType.Contains(-1) Then

                            IsApplicable = BinaryResources.GetInt(1) <> 0

                            Exit Function
                        End If


                    Else

                        If Not Me.PileType.Contains(pile.PileInstallMethod) AndAlso Not Me.PileType.Contains(pile.PileInstallMethod) Then

                            IsApplicable = BinaryResources.GetInt(1) <> 0

                            Exit Function
                        End If

                    End If
                End If
            End If


            ' Drive conditions matter only for piles installed with the GetInt(3) method and only
            ' for rules listing that method; rules without it accept any drive condition.
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then
                If Me.PileType.Contains(BinaryResources.GetInt(3)) Then
                    If pile.PileDriveConditions <> Me.DriveConditions Then
                        IsApplicable = BinaryResources.GetInt(1) <> 0

                        Exit Function
                    End If
                End If
            End If


            ' Unlike PileType, this list has no wildcard entry: pileMaterial must appear in it
            ' exactly.
            If Not Me.MaterialType.Contains(pileMaterial) Then
                IsApplicable = BinaryResources.GetInt(1) <> 0

                Exit Function
            End If


            If Me.HasLowerLimit Then
                Dim lowerLimitValue As Double = Me.LowerLimit
                Dim checkedValue As Double = designValue
                ' designValue is moved into the rule's unit system by the ratio of the L entries
                ' of the two MaterialTable rows; the rule's own limits are not converted here.
                If project.UnitSystem <> Me.UnitSystem Then checkedValue *= UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).L
                ' The <= makes the lower bound exclusive, so a designValue exactly equal to
                ' LowerLimit is rejected.
                If checkedValue <= lowerLimitValue Then
                    IsApplicable = BinaryResources.GetInt(1) <> 0

                    Exit Function
                End If
            End If

            If Me.HasUpperLimit Then
                Dim upperLimitValue As Double = Me.UpperLimit
                Dim checkedValue2 As Double = designValue
                If project.UnitSystem <> Me.UnitSystem Then checkedValue2 *= UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).L
                ' The > keeps the upper bound inclusive. This is the last test, so it needs no
                ' Exit Function.
                If checkedValue2 > upperLimitValue Then
                    IsApplicable = BinaryResources.GetInt(1) <> 0
                End If
            End If


        End Function

        ''' <summary>
        ''' Produces the rule's design value from fy in four stages, writing one or more rows per
        ''' stage to myDesignFtable: cap at FyLimit, compare with the unit-converted current value,
        ''' scale by CapacityFactor, then cap at ExtraFyLimit. Example with matching units: fy = 60,
        ''' FyLimit = 50 and CapacityFactor = 0.5 give Min(60, 50) = 50, then 50 × 0.5 = 25. With
        ''' the extra cap active and ExtraFyLimit = 20, the result is 20. fy is read but never
        ''' assigned, although it is passed ByRef.
        ''' </summary>
        Public Function Return_Fy(ByRef fy As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef myDesignFtable As FormulaFormatting.FractionBuilder, ByRef str_GeneralLimitStateTitle As String, ByRef str_GeneralDFDF As String) As Double


            Return_Fy = fy


            ' Rows are rounded to project.Style + GetInt(3) digits for display only; the working
            ' value keeps full precision.
            myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 59674) & str_GeneralLimitStateTitle, str_GeneralDFDF, CStr(Math.Round(Return_Fy, project.Style + BinaryResources.GetInt(3))), project.Hardener)
            Dim tempFy As Double
            If Me.HasFyLimit = True Then

                tempFy = Me.FyLimit
                ' Limits are converted from the rule's units to the project's by a SectionModulus
                ' ratio, the opposite direction to the L conversion IsApplicable applies to
                ' designValue.
                If project.UnitSystem <> Me.UnitSystem Then tempFy *= UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).SectionModulus

                myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 63652) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 61283), CStr(Math.Round(tempFy, project.Style + BinaryResources.GetInt(3))), project.Hardener)

                Return_Fy = Math.Min(Return_Fy, (tempFy))

            End If

            Dim secondFy As Double
            If Me.HasSecondFyLimit = True Then

                ' secondFy is the current result converted by the same SectionModulus ratio. When
                ' the unit systems match it equals Return_Fy, so the reset below cannot happen.
                secondFy = Return_Fy
                If project.UnitSystem <> Me.UnitSystem Then secondFy *= UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).SectionModulus

                myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 60908) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 62087), CStr(Math.Round(secondFy, project.Style + BinaryResources.GetInt(3))), project.Hardener)

                If Return_Fy < secondFy Then
                    Return_Fy = BinaryResources.GetDouble(8)
                    myDesignFtable.Add_SimpleText(TextDecoder.Decode("", 60151))
                End If

            End If

            myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 62323) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 58074), CStr(Math.Round(Return_Fy, project.Style + BinaryResources.GetInt(3))), project.Hardener)

            ' CapacityFactor is applied after both Fy tests, so those caps act on the unscaled
            ' strength.
            Return_Fy = Return_Fy * Me.CapacityFactor

            ' The factor itself is shown to GetInt(2) digits, separately from the Style-based
            ' rounding used for the strengths.
            myDesignFtable.Add_TwoParameterMultiply(TextDecoder.Decode("", 59692) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 57805), CStr(Math.Round(Me.CapacityFactor, BinaryResources.GetInt(2))), "", str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 58074), CStr(Math.Round(Return_Fy, project.Style + BinaryResources.GetInt(3))), project.Hardener)

            ' The If(..., 1, 0) turns the equality into an integer so it can be compared with
            ' GetInt(1). ExtraFyLimit is then converted and used as a cap on the already scaled
            ' value.
            If If(Me.MinCoefficient = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                Dim extraFy As Double = Me.ExtraFyLimit
                If project.UnitSystem <> Me.UnitSystem Then extraFy *= UnitConversions.MaterialTable(Me.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).SectionModulus

                myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 59833) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 61619), CStr(Math.Round(extraFy, project.Style + BinaryResources.GetInt(3))), project.Hardener)

                Return_Fy = Math.Min(Return_Fy, extraFy)

                myDesignFtable.Add_SimpleEqual(TextDecoder.Decode("", 59692) & str_GeneralLimitStateTitle, str_GeneralDFDF & TextDecoder.Decode("", 57805), CStr(Math.Round(Return_Fy, project.Style + BinaryResources.GetInt(3))), project.Hardener)
            End If


            Return Return_Fy

        End Function

    End Class
End Module
