''' <summary>
''' Defines a bolt record with geometry, area, strengths and a grade code, together with the
''' capacity formulas, catalog builders, unit scaling and XML round-trip that work on it. Catalog
''' builders append new SteelBolt objects to a caller's list. Capacity methods then read Fu, Ast and
''' ASTM_Type from a bolt, and FTensionBoltULT delegates to FTensionBoltLRFD while BS_EN1993_Check
''' calls BS_EN1993_Ftrd and BS_EN1993_Fvrd before combining their results. Unit handling throughout
''' indexes UnitConversions.MaterialTable with Project.UnitSystem - 1, and UnitSystem 0 means no
''' conversion. Every report method appends lines to the shared Processor in call order, so calling
''' methods in a different order changes the printed sequence.
''' </summary>
Module BoltCatalog

    ''' <summary>
    ''' All fields are public and mutable. Any new field must also be added to Clone, WriteToXML,
    ''' ReadFromXML and, if it carries units, ModifyUnits, or it will be lost on copy, save or
    ''' conversion.
    ''' </summary>
    Public Class SteelBolt
        ''' <summary>
        ''' Starts empty. SetDefaultASTMbolts and SetDefaultUSbarSize build it from the grade or
        ''' rebar name, and ReadFromXML overwrites it.
        ''' </summary>
        Public Name As String = ""

        ''' <summary>
        ''' Geometry defaults come from the resource table, so a bolt made with New and never filled
        ''' still has nonzero sizes. Ast, Fy and Fu start at zero, so every formula that multiplies
        ''' by them returns zero until they are set.
        ''' </summary>
        Public Diam As Double = BinaryResources.GetDouble(9)
        Public HeadDiam As Double = BinaryResources.GetDouble(83)
        Public HeadThick As Double = BinaryResources.GetDouble(17)

        ''' <summary>
        ''' Bar area. SetDefaultASTMbolts derives it from the unscaled diameter and then scales it
        ''' by the area ratio. SetDefaultUSbarSize copies it from the rebar record. ModifyUnits
        ''' scales it by the area factor.
        ''' </summary>
        Public Ast As Double
        Public Fy As Double
        Public Fu As Double

        ''' <summary>
        ''' Holds one of BoltType0 through BoltType7. Values above BoltType0 route FTensionBoltULT
        ''' through the LRFD table, and 0 (or a negative value) takes the direct Fu formula.
        ''' </summary>
        Public ASTM_Type As Integer

        ''' <summary>
        ''' Copies field by field into a fresh instance. All fields are numbers or a String, which
        ''' is immutable, so later edits to the copy never reach the original.
        ''' </summary>
        Public Function Clone() As SteelBolt
            Dim bb As New SteelBolt

            bb.Name = Me.Name
            bb.Diam = Me.Diam
            bb.HeadDiam = Me.HeadDiam
            bb.HeadThick = Me.HeadThick

            bb.Ast = Me.Ast
            bb.Fy = Me.Fy
            bb.Fu = Me.Fu

            bb.ASTM_Type = Me.ASTM_Type

            Return bb
        End Function

        ''' <summary> Bar area from the diameter, by the relation SetDefaultASTMbolts uses. </summary>
        Public Function ComputeBoltAst_FromD() As Double
            ' Uses the same expression as SetDefaultASTMbolts. There it is applied before the
            ' diameter is multiplied by _Dec, so on a catalog bolt with a nonzero UnitSystem this
            ' result is computed from the scaled Diam and need not equal the stored Ast.
            Return BinaryResources.GetDouble(231) * Diam ^ BinaryResources.GetDouble(11)
        End Function
        ''' <summary> Hex head width across flats from the diameter, as SetDefaultASTMbolts sets it. </summary>
        Public Function ComputeHexHeadWidthAcrossFlats_FromD() As Double
            ' Same fixed offset over Diam that SetDefaultASTMbolts applies before scaling. The
            ' offset does not depend on the unit system.
            Return Diam + BinaryResources.GetDouble(17)
        End Function
        ''' <summary> Hex head thickness, as SetDefaultASTMbolts sets it. </summary>
        Public Function ComputeHexHeadThickness_FromD() As Double
            ' Ignores Diam entirely and returns the same resource value SetDefaultASTMbolts gives
            ' every head.
            Return BinaryResources.GetDouble(9)
        End Function

        ''' <summary>
        ''' Grade codes compared against ASTM_Type. Return_ASTM_DES maps 1–7 to names, and
        ''' FTensionBoltASD and FTensionBoltLRFD each select a constant set per code.
        ''' </summary>
        Public Const BoltType0 As Integer = 0
        Public Const BoltType1 As Integer = 1
        Public Const BoltType2 As Integer = 2
        Public Const BoltType3 As Integer = 3
        Public Const BoltType4 As Integer = 4
        Public Const BoltType5 As Integer = 5
        Public Const BoltType6 As Integer = 6
        Public Const BoltType7 As Integer = 7

        ''' <summary>
        ''' For graded bolts, the LRFD stress times Tension is multiplied by Ast and an area-unit
        ''' ratio, then by a ratio of PoissonRatio entries, and both the intermediate and final
        ''' values are logged. Ungraded bolts use Ast·Height·Fu·factor·Width with no unit scaling.
        ''' Processor and Project are ByRef but never reassigned.
        ''' </summary>
        Public Function FTensionBoltULT(ByRef Processor As FormulaFormatting.FractionBuilder,
                                        ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double

            Dim T As Double
            ' The factor defaults to resource 234, and only BoltType5 replaces it with resource
            ' 247. The ungraded branch reads resource 234 directly, so it gets the same value.
            Dim Tension As Double = BinaryResources.GetDouble(234)

            If Me.ASTM_Type > BoltType0 Then

                If Me.ASTM_Type = BoltType5 Then
                    Tension = BinaryResources.GetDouble(247)
                End If

                ' Math.Max(UnitSystem - 1, 0) makes UnitSystem 0 and 1 both read table entry 0, so
                ' the area ratio is exactly 1 for them, and a negative UnitSystem is clamped
                ' instead of indexing out of range.
                T = Me.FTensionBoltLRFD(Me.ASTM_Type, BinaryResources.GetDouble(8), Tension, Processor, Project) * Me.Ast * UnitConversions.MaterialTable(Math.Max(Project.UnitSystem - 1, 0)).CrossSectionArea / UnitConversions.MaterialTable(0).CrossSectionArea

                ' Logged before the PoissonRatio scaling and rounded to 2 decimals. The second
                ' line below shows the scaled value with Project.Style decimals.
                Processor.Add_SimpleEqual("", "BOLT:", "" & Math.Round(T, 2), "")
                Dim _F As Double
                ' Uses the same clamped index, so for UnitSystem 0 or 1 this factor is 1 and T is
                ' unchanged.
                _F = UnitConversions.MaterialTable(0).PoissonRatio / UnitConversions.MaterialTable(Math.Max(Project.UnitSystem - 1, 0)).PoissonRatio

                T *= _F  'pasamos a unidades originales
                Processor.Add_SimpleEqual("", "BOLT:", Math.Round(T, Project.Style), Project.Material)

            Else

                ' Reached for ASTM_Type 0 or any negative code. With Fu still at its default of
                ' zero the result is zero.
                T = Me.Ast * Project.Height * Me.Fu * BinaryResources.GetDouble(234) * Project.Width

                Processor.Add_SimpleEqual("", "BOLT:", "" & Math.Round(T, Project.Style), Project.Material)

            End If

            Return T

        End Function

        ''' <summary>
        ''' Codes 0 and anything outside 1–7 fall through every case and give an empty string, so
        ''' SetDefaultASTMbolts would name such a bolt with just "-" and the diameter. The ByRef
        ''' argument is only read.
        ''' </summary>
        Public Function Return_ASTM_DES(ByRef ASTM_TYPE As Integer)

            Dim s As String = ""

            ' Cases are listed out of numeric order. Each constant maps to exactly one
            ' description, so the order has no effect.
            Select Case ASTM_TYPE
                Case BoltType3 : s = "ASTM A325 Type 1"
                Case BoltType1 : s = "ASTM A307 Grade B"
                Case BoltType4 : s = "ASTM A325 Type 2"
                Case BoltType2 : s = "ASTM A490 Type 1"
                Case BoltType5 : s = "ASTM A325 Type 3 (Galvanized)"
                Case BoltType6 : s = "ASTM A490 Type 1 (Galvanized)"
                Case BoltType7 : s = "ASTM A490 Type 2"
            End Select

            Return s

        End Function

        ''' <summary>
        ''' Each code computes A^p − B·RND^p with the exponent taken from resource 11 and its own A
        ''' and B. A value at or above the resource 8 threshold is then raised to the resource 17
        ''' power, and anything lower is replaced by the threshold. No area factor is applied. A
        ''' code with no case, such as 8, leaves FV at its default of 0.
        ''' </summary>
        Public Function FTensionBoltASD(ByVal ASTM_TYPE As Integer, ByVal RND As Double) As Double

            'Tension
            Dim FV As Double

            Select Case ASTM_TYPE

                Case BoltType0
                    ' Only BoltType0 depends on the bolt, through Fy scaled by resource 111. The
                    ' other codes use fixed resource constants, so their Fy and Fu have no effect
                    ' here.
                    FV = (BinaryResources.GetDouble(111) * Me.Fy) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(696) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                Case BoltType1
                    FV = BinaryResources.GetDouble(697) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(696) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                Case BoltType2
                    FV = BinaryResources.GetDouble(698) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(699) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                Case BoltType3
                    FV = BinaryResources.GetDouble(697) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(700) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                Case BoltType4
                    FV = BinaryResources.GetDouble(698) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(695) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                ' BoltType5 and BoltType6 share one constant pair and therefore always give the
                ' same result for a given RND.
                Case BoltType5, BoltType6
                    FV = BinaryResources.GetDouble(701) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(700) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
                Case BoltType7
                    FV = BinaryResources.GetDouble(702) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(700) * RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then FV = FV ^ BinaryResources.GetDouble(17) Else FV = BinaryResources.GetDouble(8)
            End Select


            Return FV

        End Function

        ''' <summary>
        ''' Type_Shear is a Double matched by exact equality against resource values, top to bottom,
        ''' and the first match wins. A caller must pass the exact stored value. Any other value
        ''' returns 0.
        ''' </summary>
        Public Function FShearBoltASD(ByVal Type_Shear As Double) As Double
            'Para corte
            Dim FShear As Double

            Select Case Type_Shear

                Case BinaryResources.GetDouble(8)
                    ' This is the only case that depends on the bolt, as Fu times resource 22. The
                    ' remaining cases return fixed resource values.
                    FShear = Me.Fu * BinaryResources.GetDouble(22)
                Case BinaryResources.GetDouble(9)
                    FShear = BinaryResources.GetDouble(195)
                Case BinaryResources.GetDouble(11)
                    FShear = BinaryResources.GetDouble(359)
                Case BinaryResources.GetDouble(43)
                    FShear = BinaryResources.GetDouble(326)
                Case BinaryResources.GetDouble(15)
                    FShear = BinaryResources.GetDouble(367)
                Case BinaryResources.GetDouble(60)
                    FShear = BinaryResources.GetDouble(306)
                Case BinaryResources.GetDouble(92)
                    FShear = BinaryResources.GetDouble(377)
                Case BinaryResources.GetDouble(94)
                    FShear = BinaryResources.GetDouble(325)

            End Select

            Return FShear

        End Function

        ''' <summary>
        ''' Converts Fu and RND into table-0 units, evaluates the per-code formula while logging,
        ''' then converts FV back and multiplies it by Tension. Project.UnitSystem - 1 is used
        ''' unclamped here, but only inside UnitSystem &gt; 0, so UnitSystem must not exceed the
        ''' table length.
        ''' </summary>
        Public Function FTensionBoltLRFD(ByVal ASTM_TYPE As Integer,
                                         ByVal RND As Double,
                                         ByVal Tension As Double,
                                         ByRef Processor As FormulaFormatting.FractionBuilder,
                                         ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double
            'Tension
            Dim FV As Double

            ' Local copies keep Me.Fu and the caller's RND unchanged by the unit scaling below.
            Dim _Fu = Me.Fu
            Dim _RND = RND

            ' Both values are multiplied by DensityFactor[UnitSystem-1]/DensityFactor[0], and the
            ' inverse ratio is applied to FV after the Select. The stress is therefore returned in
            ' the project's units. For UnitSystem 0 both steps are skipped.
            If Project.UnitSystem > 0 Then
                _RND *= UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
                _Fu *= UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
            End If

            Select Case ASTM_TYPE

                Case BoltType0
                    ' BoltType0 alone has no threshold clamp, no power step and no Formulas line.
                    ' Its FV goes straight to the summary, unlike every other code.
                    FV = _Fu ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * _RND ^ BinaryResources.GetDouble(11)
                Case BoltType1
                    ' Codes 1 through 4 first log Ast with Project.Precision decimals and the
                    ' Project.Texture suffix. Codes 0 and 5–7 skip this line.
                    Processor.Add_SimpleText("Area of treaded Part = " & Math.Round(Me.Ast, Project.Precision) & Project.Texture)
                    FV = BinaryResources.GetDouble(198) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(138) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        ' The BoltType1 formula line omits the "Pn = Fnt_Ab" prefix that codes 2,
                        ' 3, 4 and 7 write.
                        Processor.Formulas.Add("" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If
                Case BoltType2
                    Processor.Add_SimpleText("Area of treaded Part = " & Math.Round(Me.Ast, Project.Precision) & Project.Texture)
                    FV = BinaryResources.GetDouble(704) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(705) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fnt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If
                Case BoltType3
                    Processor.Add_SimpleText("Area of treaded Part = " & Math.Round(Me.Ast, Project.Precision) & Project.Texture)
                    FV = BinaryResources.GetDouble(198) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(706) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fnt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If

                Case BoltType4
                    Processor.Add_SimpleText("Area of treaded Part = " & Math.Round(Me.Ast, Project.Precision) & Project.Texture)
                    FV = BinaryResources.GetDouble(704) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fnt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If
                ' BoltType5 and BoltType6 run identical code with resource 98 and log the Fntxt
                ' label. They differ only through the Tension factor FTensionBoltULT picks.
                Case BoltType5
                    FV = BinaryResources.GetDouble(98) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fntxt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If

                Case BoltType6
                    FV = BinaryResources.GetDouble(98) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fntxt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If

                Case BoltType7
                    FV = BinaryResources.GetDouble(198) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(703) * _RND ^ BinaryResources.GetDouble(11)
                    If FV >= BinaryResources.GetDouble(8) Then
                        FV = FV ^ BinaryResources.GetDouble(17)
                        Processor.Formulas.Add("Pn = Fnt_Ab" & GeometryHelpers.ConfigTextFour & "" & Math.Round(FV, 2) & "")
                    Else
                        FV = BinaryResources.GetDouble(8)
                        Processor.Add_SimpleEqual("", "R", 0, "")
                    End If

            End Select

            ' Logged for every code, including an unmatched one where FV is still 0. The values
            ' shown are in table-0 units because the back-conversion comes after this line.
            Dim Txt As String = Math.Round(Tension, 3) & "f'nt = " & Math.Round(FV, 2) & "--->>>>  Rnbolt= " & Math.Round(FV * Tension, 2)
            Processor.Add_SimpleEqual("BOLT:", "R", Txt, "")

            If Project.UnitSystem > 0 Then 'pasamos a unidades originales
                ' Reverses the scaling applied at the start, so FV returns to the project's units
                ' before Tension multiplies it.
                FV *= UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
            End If

            Return FV * Tension

        End Function

        ''' <summary>
        ''' This overload has no case for resource 8, the Fu-based entry in FShearBoltASD and in the
        ''' three-argument overload, so that value returns 0 here. It applies RND but no unit
        ''' conversion.
        ''' </summary>
        Public Function FShearBoltLRFD(ByVal Type_Shear As Double, ByVal RND As Double) As Double

            'Para corte
            Dim FShear As Double

            Select Case Type_Shear

                Case BinaryResources.GetDouble(9)
                    FShear = BinaryResources.GetDouble(98)

                Case BinaryResources.GetDouble(11)
                    FShear = BinaryResources.GetDouble(373)
                Case BinaryResources.GetDouble(43)
                    FShear = BinaryResources.GetDouble(307)
                Case BinaryResources.GetDouble(15)
                    FShear = BinaryResources.GetDouble(98)
                Case BinaryResources.GetDouble(60)
                    FShear = BinaryResources.GetDouble(325)
                Case BinaryResources.GetDouble(92)
                    FShear = BinaryResources.GetDouble(377)
                Case BinaryResources.GetDouble(94)
                    FShear = BinaryResources.GetDouble(698)

            End Select

            Return FShear * RND

        End Function
        ''' <summary>
        ''' The table matches the two-argument overload, plus a Fu-based case. Every fixed-value
        ''' case also multiplies by DensityFactor[0]/DensityFactor[UnitSystem-1] when UnitSystem
        ''' &gt; 0. The Fu-based case keeps the default factor, and an unmatched Type_Shear returns
        ''' 0.
        ''' </summary>
        Public Function FShearBoltLRFD(ByVal Type_Shear As Double, ByVal RND As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double

            'Para corte
            Dim FShear As Double
            ' Default multiplier used when UnitSystem is 0 or the Fu-based case is taken.
            Dim PresDecon As Double = BinaryResources.GetDouble(9)

            Select Case Type_Shear

                Case BinaryResources.GetDouble(8) 'Fu del Acero
                    FShear = BinaryResources.GetDouble(111) * Me.Fu
                Case BinaryResources.GetDouble(9)
                    FShear = BinaryResources.GetDouble(98)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(11)
                    FShear = BinaryResources.GetDouble(373)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(43)
                    FShear = BinaryResources.GetDouble(307)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(15)
                    FShear = BinaryResources.GetDouble(98)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(60)
                    FShear = BinaryResources.GetDouble(325)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(92)
                    FShear = BinaryResources.GetDouble(377)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If
                Case BinaryResources.GetDouble(94)
                    FShear = BinaryResources.GetDouble(698)
                    If Project.UnitSystem > 0 Then
                        PresDecon = UnitConversions.MaterialTable(0).DensityFactor / UnitConversions.MaterialTable(Project.UnitSystem - 1).DensityFactor
                    End If

            End Select

            Return FShear * RND * PresDecon

        End Function
        ''' <summary>
        ''' Appends to Lis without clearing it. The order is seven rebar-based entries tagged
        ''' BoltType5, then eight ASTM entries each for BoltType3, BoltType4 and BoltType6, 31 in
        ''' total. Calling it twice duplicates every entry.
        ''' </summary>
        Public Shared Sub SetDefaultAllAstmBolts(ByRef Lis As List(Of SteelBolt), ByRef Project As ProjectInfoHelper.ProjectInfo2)

            SteelBolt.SetDefaultUSbarSize(Lis, BoltType5, Project)
            SteelBolt.SetDefaultASTMbolts(Lis, BoltType3, Project)
            SteelBolt.SetDefaultASTMbolts(Lis, BoltType4, Project)
            SteelBolt.SetDefaultASTMbolts(Lis, BoltType6, Project)

        End Sub

        ''' <summary>
        ''' Builds eight bolts whose diameter starts at resource 707 and rises by resource 467 per
        ''' step, so i = 0 gives the base and i = 7 gives base + 7·step. Head sizes, area and name
        ''' are computed on that unscaled diameter, then lengths are scaled by _Dec and area by
        ''' _Area. Fy and Fu stay zero.
        ''' </summary>
        Public Shared Sub SetDefaultASTMbolts(ByRef Lis As List(Of SteelBolt), ByRef ASTM_Type As Integer, Project As ProjectInfoHelper.ProjectInfo2)

            Dim _Dec As Double = BinaryResources.GetDouble(9)
            Dim _Area As Double = BinaryResources.GetDouble(9)

            If Project.UnitSystem > 0 Then
                ' Length and area ratios from table entry 0 to the project's entry. With
                ' UnitSystem 0 both keep their resource 9 default.
                _Dec = UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(Project.UnitSystem - 1).Dx
                _Area = UnitConversions.MaterialTable(0).CrossSectionArea / UnitConversions.MaterialTable(Project.UnitSystem - 1).CrossSectionArea
            End If

            For i = 0 To 7
                Dim x As New SteelBolt
                '-----------------------------------------------
                x.Diam = BinaryResources.GetDouble(707) + BinaryResources.GetDouble(467) * i

                x.HeadDiam = x.Diam + BinaryResources.GetDouble(17)
                x.HeadThick = BinaryResources.GetDouble(9)
                'Area of the bar
                x.Ast = BinaryResources.GetDouble(231) * x.Diam ^ BinaryResources.GetDouble(11)
                '-----------------------------------------------

                x.ASTM_Type = ASTM_Type
                ' The name is built before the diameter is scaled, so it always shows the unscaled
                ' catalog diameter whatever the unit system.
                x.Name = x.Return_ASTM_DES(ASTM_Type) & "-" & x.Diam & ""

                x.Diam *= _Dec
                x.HeadDiam *= _Dec
                x.HeadThick *= _Dec

                x.Ast *= _Area

                Lis.Add(x)
            Next

        End Sub

        ''' <summary>
        ''' Looks up seven rebar sizes, No.3 to No.9, and copies their name, diameter and steel area
        ''' as returned, without scaling. Only the head offsets are divided by _Dec and rounded to 3
        ''' decimals, so they follow the unit system while Diam and Ast follow the rebar data. Fy
        ''' and Fu stay zero.
        ''' </summary>
        Public Shared Sub SetDefaultUSbarSize(ByRef Lis As List(Of SteelBolt), ByRef ASTM_Type As Integer, Project As ProjectInfoHelper.ProjectInfo2)

            Dim _Dec As Double = BinaryResources.GetDouble(9)
            Dim _Area As Double

            If Project.UnitSystem > 0 Then
                _Dec = UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(Project.UnitSystem - 1).Dx
                _Area = UnitConversions.MaterialTable(0).CrossSectionArea / UnitConversions.MaterialTable(Project.UnitSystem - 1).CrossSectionArea
            End If

            Dim barraName() As String = {"No.3", "No.4", "No.5", "No.6", "No.7", "No.8", "No.9"}

            ' Index advances in step with i from 0 to 6, which exactly covers the seven entries of
            ' barraName.
            Dim Index = -1
            For i = 0 To 6

                Dim x As New SteelBolt
                Index += 1
                ' Each size is looked up by name from the rebar list CountryLookup.Rebars()
                ' returns. The fields read below come straight from that record.
                Dim pSc1 = SlabDesign.RebarFrom(CountryLookup.Rebars(), barraName(Index))
                '-----------------------------------------------
                x.Name = pSc1.Name & " Db=" & Math.Round(pSc1.Diameter, 3) & Project.Finish
                x.Diam = pSc1.Diameter
                x.HeadDiam = x.Diam + Math.Round(BinaryResources.GetDouble(17) / _Dec, 3)
                x.HeadThick = Math.Round(BinaryResources.GetDouble(9) / _Dec, 3)
                'Area of the bar
                x.Ast = pSc1.SteelArea
                '-----------------------------------------------

                x.ASTM_Type = ASTM_Type

                Lis.Add(x)
            Next

        End Sub

        ''' <summary>
        ''' Writes one wrapper element carrying the ID attribute, then one "SteelBolt" child per
        ''' list entry, with its zero-based position passed as the child's ID text. ReadXMLlist
        ''' expects the node list of these children, not the wrapper itself.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef x As Xml.XmlWriter, ByRef Lis As List(Of SteelBolt), ByRef ID As String, Optional ByRef GENNAME As String = "SteelBoltList")

            x.WriteStartElement(GENNAME)

            x.WriteAttributeString("ID", ID)

            Dim i = -1

            For Each v In Lis
                i += 1
                v.WriteToXML(x, i, "SteelBolt")
            Next

            x.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Only children named "SteelBolt" are read, and any other node is skipped. Bolts are
        ''' appended to lis without clearing it, in document order.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef Elementos As Xml.XmlNodeList, ByRef lis As List(Of SteelBolt))

            For Each node As Xml.XmlNode In Elementos

                Select Case node.LocalName

                    Case "SteelBolt"

                        Dim BOLT As New SteelBolt
                        BOLT.ReadFromXML(node)
                        lis.Add(BOLT)


                End Select

            Next

        End Sub

        ''' <summary>
        ''' Each field goes into a child element through implicit conversion to text. ReadFromXML
        ''' reads them back by the same element names, so a name changed here must also change in
        ''' its Case label.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "SteelBolt")

            x.WriteStartElement(GENNAME)

            x.WriteAttributeString("ID", ID)

            x.WriteElementString("Name", Me.Name)

            x.WriteElementString("Diam", Me.Diam)
            x.WriteElementString("HeadDiam", Me.HeadDiam)
            x.WriteElementString("HeadThick", Me.HeadThick)

            x.WriteElementString("Ast", Me.Ast)

            x.WriteElementString("Fy", Me.Fy)
            x.WriteElementString("Fu", Me.Fu)

            x.WriteElementString("ASTM_Type", Me.ASTM_Type)

            x.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Matches children by name, in any order. A missing element leaves the field at its
        ''' initializer value, and unknown elements are ignored. InnerText is converted implicitly,
        ''' so non-numeric text in a numeric element raises InvalidCastException.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x1 As Xml.XmlNode)

            For Each node As Xml.XmlNode In x1.ChildNodes

                Select Case node.LocalName

                    Case "Name" : Me.Name = node.InnerText

                    Case "Diam" : Me.Diam = node.InnerText
                    Case "HeadDiam" : Me.HeadDiam = node.InnerText
                    Case "HeadThick" : Me.HeadThick = node.InnerText

                    Case "Ast" : Me.Ast = node.InnerText

                    Case "Fy" : Me.Fy = node.InnerText
                    Case "Fu" : Me.Fu = node.InnerText

                    Case "ASTM_Type" : Me.ASTM_Type = node.InnerText

                End Select

            Next

        End Sub


        ''' <summary>
        ''' Scales values in place, so calling it twice applies the factors twice. Area, lengths and
        ''' strengths each use their own factor from u. Name and ASTM_Type are untouched, and
        ''' rounding happens only after all scaling.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            Me.Ast *= u.CrossSectionArea

            Me.Diam *= u.D
            Me.HeadDiam *= u.D
            Me.HeadThick *= u.D

            Me.Fy *= u.DensityFactor
            Me.Fu *= u.DensityFactor

            If DoRound Then

                Me.Ast = Math.Round(Me.Ast, u.m + 1)

                Me.Diam = Math.Round(Me.Diam, u.i + 1)
                Me.HeadDiam = Math.Round(Me.HeadDiam, u.i + 1)
                Me.HeadThick = Math.Round(Me.HeadThick, u.i + 1)

                Me.Fy = Math.Round(Me.Fy, u.n)
                Me.Fu = Math.Round(Me.Fu, u.n)

            End If

        End Sub

        ''' <summary>
        ''' Multiplies resource 147 by Fu, Ast and Project.Ratio, then divides by bh.Tolerance. A
        ''' zero Tolerance gives Infinity through Double division rather than an exception. The
        ''' result is also logged.
        ''' </summary>
        Public Function BS_EN1993_Ftrd(ByRef Project As ProjectInfoHelper.ProjectInfo2, ByRef bh As SteelCodes.SteelCode, ByRef Processor As FormulaFormatting.FractionBuilder) As Double

            Dim Results As Double

            Results = BinaryResources.GetDouble(147) * Me.Fu * Me.Ast * Project.Ratio / bh.Tolerance

            Processor.Add_FractionTwoByOne("", "Ft", "", "ft = ", "", "kNm", "Ft = 0.63 Fub ", "", GeometryHelpers.ConfigTextNine, "xAsb x ", "",
                                           Math.Round(Results, Project.Style + 1), Project.Solvent & "")

            Return Results

        End Function

        ''' <summary>
        ''' Same shape as BS_EN1993_Ftrd but with resource 111 as the leading factor, so the two
        ''' results differ only by that constant ratio.
        ''' </summary>
        Public Function BS_EN1993_Fvrd(ByRef Project As ProjectInfoHelper.ProjectInfo2, ByRef bh As SteelCodes.SteelCode, ByRef Processor As FormulaFormatting.FractionBuilder) As Double

            Dim Results As Double

            Results = BinaryResources.GetDouble(111) * Me.Fu * Me.Ast * Project.Ratio / bh.Tolerance

            Processor.Add_FractionTwoByOne("", "Fv", "", "Fv", "", "Tonf", "Fv = 0.63 Fub ", "", GeometryHelpers.ConfigTextNine, "xAsb x ", "",
                                           Math.Round(Results, Project.Style + 1), Project.Solvent & "")

            Return Results

        End Function


        ''' <summary>
        ''' Logs Ftrd and Fvrd first, then the ratios. Ft/Ftrd becomes β, and Aux adds Fv/Fvrd to Ft
        ''' over resource 83 times Ftrd. R2 is the larger of the two. For example, β = 0.5 and Aux =
        ''' 0.7 give R2 = 0.7 and take the reduced-capacity branch. Ft and Fv are only read.
        ''' </summary>
        Public Function BS_EN1993_Check(ByRef Project As ProjectInfoHelper.ProjectInfo2, ByRef bh As SteelCodes.SteelCode,
                                     ByRef Ft As Double, ByRef Fv As Double,
                                     ByRef Results As Double, ByRef Processor As FormulaFormatting.FractionBuilder) As Double

            Dim _Uti As Double = BinaryResources.GetDouble(8)

            '1st ----------------------------------------------------------------
            '1st Ft
            Dim Ftrd = Me.BS_EN1993_Ftrd(Project, bh, Processor)
            Dim Fvrd = Me.BS_EN1993_Fvrd(Project, bh, Processor)

            ' When Ft is below the threshold, β keeps its initial resource 8 value and the log
            ' line gets an empty value. Aux below is computed either way.
            If Ft >= BinaryResources.GetDouble(8) Then
                _Uti = Ft / Ftrd

                Processor.Add_FractionSimple("", "β", "", "", "Ft", "", "", "", "Ftrd", "", "", Math.Round(_Uti, 3), "")
            Else
                Processor.Add_SimpleEqual("", "β", "", "")
            End If


            Dim Aux As Double = Fv / Fvrd + Ft / (BinaryResources.GetDouble(83) * Ftrd)

            Processor.Add_OneParameterMergeTwoParameterFraction("", "Aux", "", "", "FT", "", "Fv", "", "Fvrd", Math.Round(Aux, 3), "")


            'Elemento 2--------------------------------------------
            Dim UtiFtFv As Double = System.Math.Abs(Fv) / Fvrd

            Processor.Add_FractionSimple("", "Fv / Fvrd", "", "", "Fv", "", "", "", "Fvrd", "", "", Math.Round(UtiFtFv, 3), "")
            'comp 1 - 2 ------------------------------------
            Dim R2 As Double = System.Math.Max(Aux, _Uti)

            Processor.Add_TwoParameterMaxComma("", "R2", "", "Aux", "", "β", Math.Round(R2, 3), "")


            ' A tie goes to this branch. Otherwise the capacity is reduced by the shear ratio and
            ' floored at the resource 8 value, so Results never falls below it.
            If _Uti >= Aux Then
                Results = Ftrd

                Processor.Add_SimpleEqual("", "Fvbs", Math.Round(Results, Project.Style + 1), Project.Material & "")
            Else
                Results = (BinaryResources.GetDouble(9) - UtiFtFv) * BinaryResources.GetDouble(52) * Ftrd
                Results = Math.Max(Results, BinaryResources.GetDouble(8))

                Processor.Add_ThreeParameterMerge("", "Fvbs", "", "Ftrd", "", "", "0.9", "|Fv / Fvrd|", "", "", "8.1", "", "(0.9 - |Fv / Fvrd|)", "", "Ftrd", Math.Round(Results, Project.Style + 1), Project.Material & "")

            End If

            'Comp 2 - 3 -----------------------------
            Dim R3 As Double = System.Math.Max(R2, UtiFtFv)

            Processor.Add_TwoParameterMaxComma("", "R3", "", "R2", "", "Fv / Fvrd", Math.Round(R3, 3), "")

            ' The value returned is R2, while the selected capacity goes back through Results. R3
            ' is only written to Processor.
            Return R2

        End Function

    End Class
End Module
