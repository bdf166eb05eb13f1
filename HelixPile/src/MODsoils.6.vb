' Estimates soil parameters from field tests and other properties: SPT-based limit pressure,
' friction angle, preconsolidation stress, OCR, at-rest coefficient and overburden-corrected blow
' count, plus Reese subgrade modulus, e50 and stress-dependent modulus. It also gathers the soil
' indices used by design sections and rebuilds the default soil list. Each formula's constants are
' written for one reference unit system, and the result is scaled by a ratio of factors from
' ModMain.UnitConvert, which is indexed by UnitSystem minus one. Overloads taking a
' FractionBuilder compute the same value and also write a formula row. ResetSoils fills its
' literals first and converts units last.
Imports System.Xml.Serialization

Partial Module MODsoils

    ''' <summary>
    ''' Limit pressure is N divided by 20 for types 1 and 3, or by 15 for type 2, in the units of
    ''' unit system 2. For example, N 30 in clay gives 1.5 before any unit scaling.
    ''' </summary>
    Function EstimatePLfromSPT(ByRef Nspt As Double, ByRef MyU As Integer, ByVal SoilType As Integer) As Double
        Dim pl As Double
        Select Case SoilType
            Case 1  'CLAY
                pl = Nspt / 20
            Case 2  ' SILT
                pl = Nspt / 15
            Case 3 'SAND 
                pl = Nspt / 20
            Case 4  'GRAVEL
            Case Else

        End Select
        Dim mycoef As Double = 1
        ' Unit system 2 is the reference here, so other systems are scaled by the ratio of system
        ' 2's DensityFactor to their own.
        If MyU <> 2 Then
            mycoef = ModMain.UnitConvert(1).DensityFactor / ModMain.UnitConvert(MyU - 1).DensityFactor
            pl *= mycoef
        End If
        Return pl
    End Function


    ''' <summary>
    ''' Friction angle in degrees is 25 + 28·√(N60 / (0.048·σve)), capped at 55, with the vertical
    ''' effective stress first rescaled and multiplied by 1000. It is returned in radians when IsRad
    ''' is set.
    ''' </summary>
    Function EstimateFrictionFromSPT(ByRef N60 As Double, ByRef SVE1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsRad As Boolean) As Double

        ' On Error Resume Next makes any runtime error continue at the next statement, so the
        ' function still returns whatever fr holds at that point.
        On Error Resume Next

        'units
        Dim sve As Double = SVE1
        Const Patm As Double = 0.048
        ' Unit system 1 needs no scaling; for the others, the stress is multiplied by their
        ' SectionModulus factor divided by system 1's.
        If MyI.UnitSystem > 1 Then
            sve *= ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus / ModMain.UnitConvert(0).SectionModulus
        End If
        sve *= 1000

        ' Worked case in unit system 1: N60 10 and SVE1 0.5 give sve 500, 10/24 = 0.417, root
        ' 0.645, and 25 + 18.1 = 43.1 degrees. N60 0 gives exactly 25.
        Dim fr As Double = 25 + 28 * Math.Sqrt(N60 / (Patm * sve))
        ' The 55-degree ceiling is applied before the radian conversion, so in radians it is about
        ' 0.96.
        fr = Math.Min(fr, 55)

        If IsRad Then
            fr *= Math.PI / 180
        End If
        Return fr
    End Function

    ''' <summary>
    ''' Same calculation as the overload above. It also writes a φSPT row showing the formula, the
    ''' rounded Patm and the result in degrees, always before any radian conversion.
    ''' </summary>
    Function EstimateFrictionFromSPT(ByRef N60 As Double, ByRef SVE1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsRad As Boolean, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double

        On Error Resume Next

        'units
        Dim sve As Double = SVE1
        Const Patm As Double = 0.048
        If MyI.UnitSystem > 1 Then
            sve *= ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus / ModMain.UnitConvert(0).SectionModulus
        End If
        sve *= 1000

        Dim fr As Double = 25 + 28 * Math.Sqrt(N60 / (Patm * sve))
        fr = Math.Min(fr, 55)


        MyXL.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.GREEK_PHI, "SPT", "25 + 28", "", "", "N", "60", System.Math.Round(Patm, 4) & " " & GeometryHelpers.GREEK_Sigma, "ve", Math.Round(fr, 3), "deg but smaller than 55 deg")

        If IsRad Then
            fr *= Math.PI / 180
        End If
        Return fr
    End Function
    ''' <summary>
    ''' Triaxial-compression friction angle: atan of (N / (12.2 + 20.3·σve/Patm))^0.34, with Patm
    ''' 100 in unit system 2.
    ''' </summary>
    Function EstimateFrictionFromSPT_Ftc(ByRef N As Double, ByRef SVE1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsRad As Boolean) As Double
        Dim Patm As Double = 100
        ' For other unit systems, Patm is multiplied by system 2's SectionModulus factor over the
        ' project's factor, so σve/Patm uses the caller's stress units.
        If MyI.UnitSystem <> 2 Then
            Patm *= ModMain.UnitConvert(1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
        End If
        ' Example: N 20 and SVE1 100 with Patm 100 give a denominator of 32.5 and a ratio of
        ' 0.615. Raised to 0.34 this is 0.848, and atan gives about 40.3 degrees.
        Dim ft As Double = (N / (12.2 + 20.3 * SVE1 / Patm)) ^ 0.34
        ft = Math.Atan(ft)
        ' Math.Atan returns radians, so the conversion runs only when degrees are wanted. This is
        ' the opposite of the other friction estimates.
        If IsRad = False Then ft *= 180 / Math.PI
        Return ft
    End Function

    ''' <summary>
    ''' Same result as the overload above. It writes two rows: the intermediate ratio a1, taken
    ''' before the 0.34 exponent, and then φSPT.tc in degrees whatever IsRad says.
    ''' </summary>
    Function EstimateFrictionFromSPT_Ftc(ByRef N As Double, ByRef SVE1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsRad As Boolean, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double
        Dim Patm As Double = 100
        If MyI.UnitSystem <> 2 Then
            Patm *= ModMain.UnitConvert(1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
        End If
        Dim ft As Double = (N / (12.2 + 20.3 * SVE1 / Patm)) ^ 0.34

        MyXL.Add_FractionOneByTwo("a", "1", "N", "SPT", "", "12.2 + 20.3 " & GeometryHelpers.GREEK_Sigma, "ve", "", "/" & Math.Round(Patm, 3), "", "", Math.Round(N / (12.2 + 20.3 * SVE1 / Patm), 3), " ")
        ft = Math.Atan(ft)


        ' The displayed angle is computed from the radian value here, because ft is converted to
        ' degrees only after this row is written.
        MyXL.Add_ThreeParameterMerge(GeometryHelpers.GREEK_PHI, "SPT.tc", "atan[", "", "", "", "", "a", "1", "0.34", "", ")", "", "", "", Math.Round(ft * 180 / Math.PI, 2), " degrees (Triaxial compression eq)")
        If IsRad = False Then ft *= 180 / Math.PI

        Return ft

    End Function
    ''' <summary>
    ''' φ = 27.5 + 9.2·log10(N60) in degrees. For example, N60 10 gives 36.7 and N60 100 gives 45.9.
    ''' N60 must be positive, because Log10 of zero is negative infinity.
    ''' </summary>
    Function EstimateFrictionFromSPT_KullhawyChen_2007(ByRef N60 As Double, ByRef IsRAD As Boolean) As Double
        Dim fr As Double = 27.5 + 9.2 * System.Math.Log10(N60)
        If IsRAD Then fr *= Math.PI / 180
        Return fr
    End Function
    ''' <summary>
    ''' Same value as the overload above. It adds one formula row that shows the result in degrees,
    ''' before any radian conversion.
    ''' </summary>
    Function EstimateFrictionFromSPT_KullhawyChen_2007(ByRef N60 As Double, ByRef IsRAD As Boolean, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double
        Dim fr As Double = 27.5 + 9.2 * System.Math.Log10(N60)

        MyXL.Add_ThreeParameterMerge(GeometryHelpers.GREEK_PHI, "", "27.5", "", "", "+", "", "9.2 log(", "", "", "", "N", "60", "", ")", Math.Round(fr, 3), " deg, Kullhaway-Chen 2007")

        If IsRAD Then fr *= Math.PI / 180
        Return fr
    End Function


    ''' <summary>
    ''' Reese subgrade modulus k = 320·tan φ − 152.38, floored at 10. IsRAD is a Double here, and 0
    ''' means FR is in degrees.
    ''' </summary>
    Function Estimate_KreeseFromFrictionAngle(ByVal FR As Double, ByRef IsRAD As Double, ByRef MyU As Integer) As Double
        Dim Fr2 As Double = FR
        If IsRAD = 0 Then Fr2 *= Math.PI / 180
        ' Example: φ 34° gives 320·0.6745 − 152.38 = 63.5. φ 25° gives −3.2, which the floor
        ' raises to 10.
        Dim k As Double = 320 * Math.Tan(Fr2) - 152.38
        k = Math.Max(k, 10)
        ' The reference is unit system 1, and other systems scale by the ratio of its
        ' FrictionFactor to theirs.
        If MyU > 1 Then
            k *= ModMain.UnitConvert(0).FrictionFactor / ModMain.UnitConvert(MyU - 1).FrictionFactor
        End If
        Return k
    End Function

    ''' <summary>
    ''' Returns e50, the strain at half the peak strength, from undrained strength. Su is first
    ''' brought into unit-system-1 terms with the CohesionCoefficient ratio, then looked up against
    ''' a fixed table.
    ''' </summary>
    Function Estimate_e50_FromSu(ByRef Su As Double, ByRef MyU As Integer) As Double
        Dim su2 As Double = Su
        If MyU > 1 Then
            su2 *= ModMain.UnitConvert(0).CohesionCoefficient / ModMain.UnitConvert(MyU - 1).CohesionCoefficient
        End If
        Dim x(7) As Double
        Dim y(7) As Double

        ' The table holds 0.03 up to 200, falls through 0.02, 0.01, 0.007 and 0.005, and reaches
        ' 0.004 at 7250. It stays at 0.004 out to a huge last point, so very stiff clays still
        ' fall inside the table.
        x(0) = 0 : y(0) = 0.03
        x(1) = 200 : y(1) = 0.03
        x(2) = 500 : y(2) = 0.02
        x(3) = 800 : y(3) = 0.01
        x(4) = 1250 : y(4) = 0.007
        x(5) = 3000 : y(5) = 0.005
        x(6) = 7250 : y(6) = 0.004
        x(7) = 725000000.0 * 1000 : y(7) = 0.004


        Dim myLocatior As Integer = 0
        Dim y2 As Double
        ' If Find_VALatX reports failure, the soft-clay value 0.03 is used.
        If GeometryHelpers.Find_VALatX(x, y, su2, y2, myLocatior) = False Then y2 = 0.03

        Return y2
    End Function

    ''' <summary>
    ''' Chains two estimates: OCR from SPT-based preconsolidation stress, then Ko from that OCR and
    ''' the friction angle.
    ''' </summary>
    Function Estimate_KoOCR_FrictionalSoils_Mayne_SPT(ByRef N160 As Double, ByRef FR As Double, ByRef SL As EarthPressure.SoilLayer2, ByRef SVeff1 As Double, ByRef IsRAD As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim OCR As Double = Estimate_OCR_FrictionalSoils_Mayne_SPT(N160, SL, SVeff1, MyI)
        Return Ko_MayneKullhawy_1982_Sands(OCR, FR, IsRAD)
    End Function

    ''' <summary>
    ''' OCR is σ'p / σ'v, floored at 1 so that no layer counts as underconsolidated. If the
    ''' effective stress is zero or negative, the default 1 is returned and no division is done.
    ''' </summary>
    Function Estimate_OCR_FrictionalSoils_Mayne_SPT(ByRef N160 As Double, ByRef SL As EarthPressure.SoilLayer2, ByRef SVeff1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim OCR As Double = 1
        Dim sigmaP As Double = Estimate_SigmaPast_FromSPT(N160, SL)
        If SVeff1 > 0 Then
            OCR = sigmaP / SVeff1
            OCR = Math.Max(OCR, 1)
        End If
        Return OCR
    End Function
    ''' <summary>
    ''' Same as the layer overload, but takes the soil-type code directly.
    ''' </summary>
    Function Estimate_OCR_FrictionalSoils_Mayne_SPT(ByRef N160 As Double, ByRef SOILTYPE As Integer, ByRef SVeff1 As Double) As Double
        Dim OCR As Double = 1
        Dim sigmaP As Double = Estimate_SigmaPast_FromSPT(N160, SOILTYPE)
        If SVeff1 > 0 Then
            OCR = sigmaP / SVeff1
            OCR = Math.Max(OCR, 1)
        End If
        Return OCR
    End Function
    ''' <summary>
    ''' Uses only the layer's SoilType, so it matches the integer overload for the same type.
    ''' </summary>
    Function Estimate_SigmaPast_FromSPT(ByRef N160 As Double, ByRef SL As EarthPressure.SoilLayer2) As Double
        Return Estimate_SigmaPast_FromSPT(N160, SL.SoilType)
    End Function
    ''' <summary>
    ''' σ'p in unit-system-1 terms uses Patm 2.1162. Type 3 uses the linear gravel relation. Types 0
    ''' and 2 use 0.47·Patm·N^m, with m 0.6 for type 0 and 0.8 for type 2.
    ''' </summary>
    Function Estimate_SigmaPast_FromSPT(ByRef N160 As Double, ByRef SOILTYPE As Integer) As Double
        Dim patm As Double = 2.1162
        ' The unit system comes from the global project info, not from any argument passed by
        ' callers.
        If MOD_3D_Project.GeneralInfo().UnitSystem <> 1 Then
            patm *= ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
        End If
        Dim m As Double = 0.6

        If SOILTYPE = 2 Then
            m = 0.8
        End If

        If SOILTYPE = 3 Then
            Return Estimate_SigmaPast_FromSPT_Gravel(N160, patm)
        ElseIf SOILTYPE = 0 Or SOILTYPE = 2 Then
            Return Estimate_SigmaPast_FromSPT(N160, m, patm)
        End If

    End Function
    Function Estimate_SigmaPast_FromSPT(ByRef N160 As Double, ByRef m As Double, ByRef Patm As Double) As Double
        ' Example: N160 16 with m 0.6 gives 16^0.6 = 5.28, times 0.47·2.1162 = 0.995, which is
        ' about 5.25.
        Return 0.47 * Patm * N160 ^ m
    End Function
    Function Estimate_SigmaPast_FromSPT_Gravel(ByRef N160 As Double, ByRef Patm As Double) As Double
        ' Example: N160 20 gives 0.15·2.1162·20 = 6.35.
        Return 0.15 * Patm * N160
    End Function

    ''' <summary>
    ''' Overburden correction N1,60 = N60·(√(Pa/σ've))^Eta. Eta is 0.5 by default, giving a fourth
    ''' root, and 1 for type 1, giving a square root.
    ''' </summary>
    Function SPT_N1_60(ByRef SL As EarthPressure.SoilLayer2, ByRef N60 As Integer, ByRef SVeff1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Pa As Double = 2.1162 '1 atm = 2.1162 ksf = 101 kPa
        Dim Eta As Double = 0.5
        If SL.SoilType = 1 Then
            Eta = 1
        End If
        ' The floor stress is the dry unit weight times ConvG times 7.5. It keeps very shallow
        ' readings from being amplified without limit.
        Dim SVE100 As Double = SL.UnitWeightDry * MyI.ConvG * 7.5
        If MyI.UnitSystem <> 1 Then
            ' Pa and the floor are both scaled into the project's units with the same
            ' SectionModulus ratio, so their ratio does not depend on units.
            Pa *= ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
            SVE100 *= ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
        End If
        SVE100 = Math.Max(SVE100, SVeff1)
        ' Example, type 1 in unit system 1: σ've 2.0 above the floor gives √1.058 = 1.029, so N60
        ' 10 becomes 10.29.
        Return N60 * (Math.Sqrt(Pa / SVE100)) ^ Eta
    End Function
    ''' <summary>
    ''' Same correction, but the stress floor is fixed at 0.8625 in unit-system-1 terms instead of
    ''' being derived from a layer's unit weight.
    ''' </summary>
    Function SPT_N1_60(ByRef SOILTYP As Integer, ByRef N60 As Integer, ByRef SVeff1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Pa As Double = 2.1162 '1 atm = 2.1162 ksf = 101 kPa
        Dim Eta As Double = 0.5
        If SOILTYP = 1 Then
            Eta = 1
        End If
        Dim SVE100 As Double = 0.8625
        If MyI.UnitSystem <> 1 Then
            Pa *= ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
            SVE100 *= ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus
        End If
        SVE100 = Math.Max(SVE100, SVeff1)
        Return N60 * (Math.Sqrt(Pa / SVE100)) ^ Eta
    End Function
    ''' <summary>
    ''' Rock (type 5) and Model 0 use a constant modulus. Models 1 and 2 use E·(σ/Pref)^exponent.
    ''' Any other Model value leaves the result at 0.
    ''' </summary>
    Function SoilModel_ReturnE(ByRef s As EarthPressure.SoilLayer2, ByRef sv As Double, OptConsiderSide As Boolean) As Double
        Dim Esv As Double
        If s.SoilType = 5 Then
            Esv = s.ElasticModulus
        Else
            Select Case s.Model
                Case 0
                    Esv = s.ElasticModulus
                Case 1, 2
                    ' Example: E 300, σ 8, Pref 2 and exponent 0.5 give 300·2 = 600.
                    Esv = s.ElasticModulus * (sv / s.Pref) ^ s.ModulusExponent
            End Select
        End If
        ' The side-friction ratio applies only to rock, only when the caller asks for it, and only
        ' when the ratio is positive.
        If OptConsiderSide And s.SoilType = 5 AndAlso s.RatioErock_Side > 0 Then
            Esv *= s.RatioErock_Side
        End If
        Return Esv
    End Function

    ''' <summary>
    ''' Appends the soil indices of every design section into Iused, then removes duplicates and −1
    ''' entries.
    ''' </summary>
    Sub UsedSoilsInAllDesignSections(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef B As List(Of BoringHelpers.Boring), ByRef Iused() As Integer)
        Dim i As Integer = 0
        Do Until i > DS.GetUpperBound(0)
            UsedSoils(DS(i), B, Iused)
            i += 1
        Loop
        GeometryHelpers.Array_removeDuplicates(Iused)
        ' Walking from the end means that removing an entry does not shift any entry still to be
        ' checked.
        i = Iused.GetUpperBound(0)
        Do Until i < 0
            If Iused(i) = -1 Then GeometryHelpers.Array_RemoveItem(Iused, i)
            i -= 1
        Loop

    End Sub
    ''' <summary>
    ''' Grows Iused in place and appends the soil indices of one design section. A Nothing array
    ''' starts from an upper bound of −1.
    ''' </summary>
    Sub UsedSoils(ByRef DS As SummaryTableBuilder.DesignSection, ByRef B As List(Of BoringHelpers.Boring), ByRef Iused() As Integer)
        Dim ub1 As Integer
        If Iused Is Nothing Then
            ub1 = -1
        Else
            ub1 = Iused.GetUpperBound(0)
        End If
        Dim nL As Integer
        ' When custom line mode is off, or no surface lines exist, the section's boring layers are
        ' used. Otherwise its surface lines are used.
        If DS.UseCustomLineMode = False Or DS.SurfaceLines Is Nothing Then
            nL = B(DS.BoringIndex).Nlayers()
            ReDim Preserve Iused(ub1 + nL)
            ' Boring layers are read from 1 to nL. For example, three existing entries plus four
            ' layers resize Iused to upper bound 6 and fill slots 3 to 6.
            For i As Integer = 1 To nL
                Iused(ub1 + i) = B(DS.BoringIndex).MyLayerIndex(i)
            Next
        Else
            ' Surface lines are zero-based, so nL is Count − 1 and the array grows by nL + 1.
            nL = DS.SurfaceLines.Count - 1
            ReDim Preserve Iused(ub1 + nL + 1)
            For i As Integer = 0 To nL
                Iused(ub1 + i + 1) = DS.SurfaceLines(i).Index
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list as eight default soils at indices 0 to 7. It sets the module's soil count
    ''' and resets the instance counter, then writes values in unit-system-1 terms and converts them
    ''' to the project's unit system at the end.
    ''' </summary>
    Sub ResetSoils(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2))
        Nsoils = 7
        EarthPressure.SoilLayer2.InstanceCount = -1
        ' This must come before the loop, which writes to Soils(0) through Soils(7).
        Call EarthPressure.SoilLayer2.RedimPreserve(Soils, 7)
        For d As Integer = 0 To 7
            Soils(d) = New EarthPressure.SoilLayer2
            ' Each fresh soil gets its next database ID through SetNextDBIDNegative.
            Soils(d).SetNextDBIDNegative()
        Next

        ' Layer 1 fill
        Soils(1).SoilType = 0
        Soils(1).Name = "F"
        Soils(1).Description = "Miscellaneous fill"
        Soils(1).Cohesion = 0
        Soils(1).FrictionAngle = 30
        Soils(1).yAngle = 0
        Soils(1).UnitWeightTotal = 120
        Soils(1).UnitWeightDry = 120
        Soils(1).UseInVariation = False
        Soils(1).Color = System.Drawing.Color.Khaki
        Soils(1).ShearStiffnessX = 0.1
        Soils(1).ShearStiffnessZ = 0.1

        Soils(1).Model = DistributionShape.ConstantK
        Soils(1).IsDrained = True
        Soils(1).IsUndrained = False
        Soils(1).ElasticModulus = 300
        Soils(1).ModulusExponent = 0.5
        Soils(1).PoissonRatio = 0.35
        Soils(1).PoissonRatioUnload = 0.2
        Soils(1).Pref = 2
        Soils(1).Eoed = 300
        Soils(1).Cv = 100
        Soils(1).Ch = 300
        Soils(1).Cc = 0.5
        Soils(1).Cr = 0.05
        Soils(1).InitialVoidRatio = 0.5
        Soils(1).kReese = 30
        Soils(1).e50 = 0
        Soils(1).InterfaceFriction = 20
        Soils(1).Bond = 20

        ' Layer 2 fill
        Soils(0).SoilType = 1
        Soils(0).Name = "F"
        Soils(0).Description = "Miscellaneous fill"
        Soils(0).Cohesion = 0
        Soils(0).FrictionAngle = 30
        Soils(0).yAngle = 0
        Soils(0).UnitWeightTotal = 120
        Soils(0).UnitWeightDry = 120
        Soils(0).UseInVariation = False
        Soils(0).Color = System.Drawing.Color.Coral
        Soils(0).ShearStiffnessX = 0.01
        Soils(0).ShearStiffnessZ = 0.01 'cm/s
        Soils(0).Bond = 20
        Soils(0).Model = DistributionShape.ConstantK
        Soils(0).IsDrained = True
        Soils(0).IsUndrained = False
        Soils(0).ElasticModulus = 200
        Soils(0).ModulusExponent = 0.5
        Soils(0).PoissonRatio = 0.35
        Soils(0).PoissonRatioUnload = 0.2
        Soils(0).Pref = 2
        Soils(0).Eoed = 300
        Soils(0).Cv = 100
        Soils(0).Ch = 300
        Soils(0).Cc = 0.5
        Soils(0).Cr = 0.05
        Soils(0).InitialVoidRatio = 0.5
        Soils(0).kReese = 30
        Soils(0).e50 = 0.01
        Soils(0).InterfaceFriction = 20

        ' Layer 3 organic clay
        Soils(2).SoilType = 1
        Soils(2).Name = "O1"
        Soils(2).Description = "Soft organic clay/peat"
        Soils(2).Cohesion = 400
        Soils(2).FrictionAngle = 0
        Soils(2).yAngle = 0
        Soils(2).UnitWeightTotal = 105
        Soils(2).UnitWeightDry = 90
        Soils(2).UseInVariation = False
        Soils(2).Color = System.Drawing.Color.LightGreen
        Soils(2).ShearStiffnessX = 0.01
        Soils(2).ShearStiffnessZ = 0.01
        Soils(2).Model = DistributionShape.ConstantK
        Soils(2).IsDrained = True
        Soils(2).IsUndrained = True
        Soils(2).ElasticModulus = 60
        Soils(2).ModulusExponent = 0.5
        Soils(2).PoissonRatio = 0.45
        Soils(2).PoissonRatioUnload = 0.2
        Soils(2).Pref = 2
        Soils(2).Eoed = 60
        Soils(2).Cv = 100
        Soils(2).Ch = 300
        Soils(2).Cc = 0.5
        Soils(2).Cr = 0.05
        Soils(2).InitialVoidRatio = 1.5
        Soils(2).kReese = 0
        Soils(2).e50 = 0.02
        Soils(2).InterfaceFriction = 20
        Soils(2).Bond = 5

        ' Layer 4 (organic) silt
        Soils(3).SoilType = 2
        Soils(3).Name = "O2"
        Soils(3).Description = "Organic Silt"
        Soils(3).Cohesion = 0
        Soils(3).FrictionAngle = 28
        Soils(3).yAngle = 0
        Soils(3).UnitWeightTotal = 110
        Soils(3).UnitWeightDry = 100
        Soils(3).UseInVariation = False
        Soils(3).Color = System.Drawing.Color.Yellow
        Soils(3).ShearStiffnessX = 0.05
        Soils(3).ShearStiffnessZ = 0.05
        Soils(3).Model = DistributionShape.ConstantK
        Soils(3).IsDrained = False
        Soils(3).IsUndrained = True
        Soils(3).ElasticModulus = 150
        Soils(3).ModulusExponent = 0.5
        Soils(3).PoissonRatio = 0.35
        Soils(3).PoissonRatioUnload = 0.2
        Soils(3).Pref = 2
        Soils(3).Eoed = 150
        Soils(3).Cv = 100
        Soils(3).Ch = 300
        Soils(3).Cc = 0.5
        Soils(3).Cr = 0.05
        Soils(3).InitialVoidRatio = 1
        Soils(3).kReese = 30
        Soils(3).e50 = 0
        Soils(3).InterfaceFriction = 20
        Soils(3).Bond = 20

        ' Layer 5 sand
        Soils(4).SoilType = 0
        Soils(4).Name = "S1"
        Soils(4).Description = "Medium dense sand"
        Soils(4).Cohesion = 0
        Soils(4).FrictionAngle = 34
        Soils(4).yAngle = 0
        Soils(4).UnitWeightTotal = 125
        Soils(4).UnitWeightDry = 105
        Soils(4).UseInVariation = False
        Soils(4).Color = System.Drawing.Color.SandyBrown
        Soils(4).ShearStiffnessX = 0.01
        Soils(4).ShearStiffnessZ = 0.01 'cm/s
        Soils(4).Model = DistributionShape.ConstantK
        Soils(4).IsDrained = True
        Soils(4).IsUndrained = False
        Soils(4).ElasticModulus = 400
        Soils(4).ModulusExponent = 0.5
        Soils(4).PoissonRatio = 0.35
        Soils(4).PoissonRatioUnload = 0.2
        Soils(4).Pref = 2
        Soils(4).Eoed = 400
        Soils(4).Cv = 100
        Soils(4).Ch = 300
        Soils(4).Cc = 0.5
        Soils(4).Cr = 0.05
        Soils(4).InitialVoidRatio = 0.6
        Soils(4).kReese = 50
        Soils(4).e50 = 0
        Soils(4).InterfaceFriction = 30
        Soils(4).Bond = 30

        ' Layer 6 clay
        Soils(5).SoilType = 1
        Soils(5).Name = "V"
        Soils(5).Description = "Varved clay (glacial)"
        Soils(5).Cohesion = 300
        Soils(5).UndrainedShearStrength = 1500
        Soils(5).FrictionAngle = 28
        Soils(5).yAngle = 0
        Soils(5).UnitWeightTotal = 125
        Soils(5).UnitWeightDry = 105
        Soils(5).UseInVariation = False
        Soils(5).Color = System.Drawing.Color.Tan
        Soils(5).ShearStiffnessX = 0.001
        Soils(5).ShearStiffnessZ = 0.001 'cm/s
        Soils(5).Model = DistributionShape.ConstantK
        Soils(5).IsDrained = False
        Soils(5).IsUndrained = True
        Soils(5).ElasticModulus = 300
        Soils(5).ModulusExponent = 0.5
        Soils(5).PoissonRatio = 0.45
        Soils(5).PoissonRatioUnload = 0.2
        Soils(5).Pref = 2
        Soils(5).Eoed = 300
        Soils(5).Cv = 100
        Soils(5).Ch = 300
        Soils(5).Cc = 0.5
        Soils(5).Cr = 0.05
        Soils(5).InitialVoidRatio = 0.6
        Soils(5).kReese = 0
        Soils(5).e50 = 0.005
        Soils(5).InterfaceFriction = 30
        Soils(5).Bond = 30


        ' Layer 7 dense till
        Soils(6).SoilType = 0
        Soils(6).Name = "GT"
        Soils(6).Description = "Dense glacial till"
        Soils(6).Cohesion = 200
        Soils(6).FrictionAngle = 36
        Soils(6).yAngle = 0
        Soils(6).UnitWeightTotal = 130
        Soils(6).UnitWeightDry = 110
        Soils(6).UseInVariation = False
        Soils(6).Color = System.Drawing.Color.Teal
        Soils(6).ShearStiffnessX = 0.01
        Soils(6).ShearStiffnessZ = 0.01 'cm/s
        Soils(6).Model = DistributionShape.ConstantK
        Soils(6).IsDrained = True
        Soils(6).IsUndrained = False
        Soils(6).ElasticModulus = 300
        Soils(6).ModulusExponent = 0.5
        Soils(6).PoissonRatio = 0.45
        Soils(6).PoissonRatioUnload = 0.2
        Soils(6).Pref = 2
        Soils(6).Eoed = 300
        Soils(6).Cv = 100
        Soils(6).Ch = 300
        Soils(6).Cc = 0.5
        Soils(6).Cr = 0.05
        Soils(6).InitialVoidRatio = 0.6
        Soils(6).kReese = 100
        Soils(6).e50 = 0.005
        Soils(6).InterfaceFriction = 70
        Soils(6).Bond = 40

        ' Layer 8 rock
        Soils(7).SoilType = 5

        Soils(7).Name = "R"
        Soils(7).Description = "Bedrock (good condition)"
        Soils(7).Cohesion = 2000
        Soils(7).FrictionAngle = 30
        Soils(7).yAngle = 0
        Soils(7).UnitWeightTotal = 170
        Soils(7).UnitWeightDry = 160
        Soils(7).UseInVariation = False
        Soils(7).Color = System.Drawing.Color.LightGray
        Soils(7).ShearStiffnessX = 0.01
        Soils(7).ShearStiffnessZ = 0.01
        Soils(7).Model = DistributionShape.ConstantK
        Soils(7).IsDrained = True
        Soils(7).IsUndrained = False
        Soils(7).ElasticModulus = 10000
        Soils(7).ModulusExponent = 0.5
        Soils(7).PoissonRatio = 0.45
        Soils(7).PoissonRatioUnload = 0.2
        Soils(7).Pref = 2
        Soils(7).Eoed = 10000
        Soils(7).Cv = 100
        Soils(7).Ch = 300
        Soils(7).Cc = 0.5
        Soils(7).Cr = 0.05
        Soils(7).InitialVoidRatio = 0.2
        Soils(7).kReese = 300
        Soils(7).e50 = 0.001
        Soils(7).InterfaceFriction = 200
        Soils(7).Bond = 100

        ' Values derived from each soil's own inputs are filled in here, after all per-soil
        ' literals are set, so the derived values match them.
        For i As Integer = 0 To 7
            Soils(i).OCR = 1
            Soils(i).RankineActiveCoefficient = Rankine_Ka(Soils(i).FrictionAngle)
            Soils(i).RankinePassiveCoefficient = Rankine_Kp(Soils(i).FrictionAngle)
            ' The constant-volume coefficients use the friction angle minus yAngle. Every default
            ' has yAngle 0, so these equal the Rankine values.
            Soils(i).ActiveCoefficientCv = Rankine_Ka(Soils(i).FrictionAngle - Soils(i).yAngle)
            Soils(i).PassiveCoefficientCv = Rankine_Kp(Soils(i).FrictionAngle - Soils(i).yAngle)
            Soils(i).Coefh = 0.5
            Soils(i).Coefv = 0.5

            Soils(i).Kwu = Soils(i).InterfaceFriction
            Soils(i).NormalisedOcr = 0.5
            ' Normally consolidated Ko = 1 − sin φ. For example, φ 30 gives 0.5 and φ 34 gives
            ' 0.441.
            Soils(i).KoNormallyConsolidated = (1 - System.Math.Sin(Soils(i).FrictionAngle * Math.PI / 180))
            Soils(i).UseInVariation = True
            Soils(i).qNK = 15
            Soils(i).nSPT = 0
            Soils(i).qS = -1
            Soils(i).qC = -1
            Soils(i).MinK = 0
            Soils(i).MinSh = 0
            Soils(i).UseParatieResistance = False
            Soils(i).ConstantVolumeFrictionAngle = Soils(i).FrictionAngle
            Soils(i).FRpeak = Soils(i).FrictionAngle
            Soils(i).SVeff = -1
            Soils(i).SVtot = -1
            Soils(i).PIindex = -1
            Soils(i).N60 = -1
            Soils(i).nHammer = 65
            Soils(i).PL = -1
            Soils(i).Ks_Nails = Soils(i).InterfaceFriction
            Soils(i).SimpleClayType = 0
            ' The nail bond is the layer bond divided by 1.5. For example, sand's 30 gives 20.
            Soils(i).BondNails = Soils(i).Bond / 1.5
            Soils(i).D10 = -1 'mm
            Soils(i).D30 = -1
            Soils(i).D60 = -1
            Soils(i).Cu = 4
            Soils(i).Ccc = -1
            Soils(i).eVoid = -1
            Soils(i).gSolids = 2.7
            Soils(i).LLlimit = -1
            Soils(i).PLlimit = -1
            Soils(i).pPRES_DRY = 0.026
            Soils(i).pPRES_WET = 0.014
            Soils(i).EurRatio = 3
            Soils(i).rkur = 3
            Soils(i).UseClaySVEslope = False
            Soils(i).fClaySVEslope = 0
            Soils(i).SuStart = 0
            ' G0 = 4E / (2(1 + ν)) from the unconverted modulus. For example, E 300 and ν 0.35
            ' give 444.4.
            Soils(i).ShearModulusG0 = (4 * Soils(i).ElasticModulus) / (2 * (1 + Soils(i).PoissonRatio))
            Soils(i).Gamma70 = 0.0005
        Next
        ' Builds one converter from unit system 1 to the project's unit system and applies it to
        ' every soil.
        Dim myconvert As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyI.UnitSystem - 1))

        For i As Integer = 0 To Soils.Count - 1
            ModifyUnits_Soil(Soils(i), myconvert, True)
        Next
    End Sub
End Module
