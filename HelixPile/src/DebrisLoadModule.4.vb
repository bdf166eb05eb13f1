Imports System.Math

Partial Friend Module DebrisLoadModule

    'Sediment

#Region "Sediment"

    Partial Public Class Context
        ' acceleration of gravity (m/s²) for the flood velocity and drag pressure formulas
        Private Const gravity As Double = 9.81
        ''' <summary>
        ''' gravity_metric is read only by the metric branches of WaterDragPressure and
        ''' WaterDragForce, while gravity feeds FloodVelocityCoastal and DebrisImpactSmallVessel.
        ''' Both hold the same value, so changing only one of them makes those two groups of
        ''' formulas disagree.
        ''' </summary>
        Private Const gravity_metric As Double = 9.81

        'Debris

#Region "Debris"

#Region "Coastal"

        ''' <summary>
        ''' Returns the coastal flood velocity FIL·√(G·Zdatum), capped at CvMax(riskcategory)·V_slr,
        ''' and appends each step to sCalculs. Any UnitSystem above zero switches G and V_slr to
        ''' their imperial values. Metric example: Zdatum = 4 and FIL = 0.5 give 0.5·√39.24 ≈ 3.13.
        ''' Risk category 0 gives a cap of 0.9·195 = 175.5, so 3.13 is returned. The ByRef
        ''' parameters are only read.
        ''' </summary>
        Public Shared Function FloodVelocityCoastal(ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef riskcategory As Integer, ByRef Zdatum As Double, ByRef sCalculs As FormulaFormatting.FractionBuilder, Optional ByVal FIL As Double = 0.5) As Double
            Dim G As Double = gravity
            Dim V_slr As Double = 195
            Dim V_max As Double
            If job.UnitSystem > 0 Then
                G = 32.2
                V_slr = 640
            End If
            With sCalculs
                ' The three inputs are logged before any arithmetic, so the report shows the G,
                ' V_slr and factor that were actually used.
                .Add_SimpleEqual("G", "=", Math.Round(G, 3), job.Panel & " (" & getC4_G & ")")
                .Add_SimpleEqual(getC5_Vslr, "=", Math.Round(V_slr, 3), job.Panel & " (" & getC5_Vslr & ")")
                .Add_SimpleEqual("GF", "=", Math.Round(FIL, 3), " " & getG)
            End With

            ' A negative Zdatum makes the square root NaN. Min then also returns NaN, so the
            ' caller gets NaN instead of the cap.
            Dim vbs As Double = FIL * Sqrt(G * Zdatum)
            With sCalculs
                .Add_ThreeParameterMergeExternalPower(getC4, "=", getA10, "=", " ", " ", "(", getG1, " * ", getC5_Vslr, ")", " ( ", ")", " ", " 1/2 ", " = ", Math.Round(vbs, 2), job.Panel & " (" & getC4 & ")")
            End With
            ' CvMax writes its own coefficient line to sCalculs, so this call has to stay between
            ' the velocity line and the cap line to keep the report in reading order.
            V_max = CvMax(riskcategory, sCalculs) * V_slr 'the value is incorporated in each dtermination function 
            With sCalculs
                .Add_TwoParameterMultiply(getC4, "=", getA10, "=", getC5_Vslr, "*", Math.Round(V_max, 2), job.Panel & " (" & getC4 & ")")
            End With
            'Debris velocity at the site of the structure is not allowed to gets greater than V_max, So:
            vbs = Min(vbs, V_max)
            With sCalculs
                .Add_TwoParameterMinComma(getC4, "", "", "=", getA10, ",", Math.Round(vbs, 2), job.Panel & " ( " & getC4 & " )")
            End With
            Return vbs
        End Function

        ''' <summary>
        ''' Maps risk categories 0–3 to a velocity multiplier and logs it. Any other value,
        ''' including a negative one, falls through to 0.9 with nothing logged. The four values
        ''' match the open-coast row in CMRI.
        ''' </summary>
        Public Shared Function CvMax(ByRef Riskcategory As Integer, ByRef scalculs As FormulaFormatting.FractionBuilder) As Double
            Select Case Riskcategory
                Case 0
                    scalculs.Add_SimpleEqual(getC01, "=", getA, "0.9")
                    Return 0.9
                Case 1
                    scalculs.Add_SimpleEqual(getC01, "=", getA, "1.34")
                    Return 1.34
                Case 2
                    scalculs.Add_SimpleEqual(getC01, "=", getA, "3.44")
                    Return 3.44
                Case 3
                    scalculs.Add_SimpleEqual(getC01, "=", getA, "2.52")
                    Return 2.52
                Case Else
                    Return 0.9
            End Select
        End Function

        ''' <summary>
        ''' Picks a multiplier from a four-entry table chosen by LocationTyppe and indexed by
        ''' Riskcategory. Category 0 returns 0.9 before the location is checked, and an unrecognised
        ''' location also returns 0.9. Example: category 2 at location 1 reads index 2 of {0.9,
        ''' 0.74, 1.34, 0.85}, which is 1.34. With a known location, a category outside 0–3 raises
        ''' ArgumentOutOfRangeException at the list indexer.
        ''' </summary>
        Public Shared Function CMRI(ByRef Riskcategory As Integer, ByVal LocationTyppe As Integer) As Double
            If Riskcategory = 0 Then Return 0.9

            Dim multipliers As New List(Of Double)

            Select Case LocationTyppe
                Case 0  'Open Coast
                    multipliers.Add(0.9)
                    multipliers.Add(1.34)
                    multipliers.Add(3.44)
                    multipliers.Add(2.52)

                Case 1  'Open Coast Barred

                    multipliers.Add(0.9)
                    multipliers.Add(0.74)
                    multipliers.Add(1.34)
                    multipliers.Add(0.85)

                Case 2 'Columbia River barred

                    multipliers.Add(0.9)
                    multipliers.Add(1.65)
                    multipliers.Add(0.84)
                    multipliers.Add(0.74)

                ' Location 3 fills the same four values as location 0, so the two give identical
                ' results.
                Case 3 'Missisipi

                    multipliers.Add(0.9)
                    multipliers.Add(1.34)
                    multipliers.Add(3.44)
                    multipliers.Add(2.52)

                Case Else
                    Return 0.9
            End Select
            Return multipliers(Riskcategory)
        End Function

        ''' <summary>
        ''' Still-water depth above the datum plus the sea-level-rise allowance. For SWEL_mri = 5,
        ''' Zdatum = 2 and DSLR = 0.5 the depth is 3.5. A negative result is returned unchanged.
        ''' </summary>
        Public Shared Function DesignStillwaterFloodDepth(ByRef SWEL_mri As Double, ByRef Zdatum As Double, ByRef DSLR As Double) As Double
            Return SWEL_mri - Zdatum + DSLR
        End Function

        ''' <summary>
        ''' Scales the 100-year surface height above Zdatum by CMRI and adds Dslr. Example: risk
        ''' category 1 at location 0 with SWEL100 = 5, Zdatum = 2 and Dslr = 0.5 gives 1.34·3 + 0.5
        ''' = 4.52.
        ''' </summary>
        Public Shared Function SWELmri(ByRef [structure] As DebrisLoadModule.FloodAnalysisSettings) As Double
            Return CMRI([structure].RiskCategory, [structure].LocationType) * ([structure].SWEL100 - [structure].Zdatum) + [structure].Dslr
        End Function

        ''' <summary>
        ''' Returns the closure ratio C_x. It is 2 at or below the lower shear bound and 8 at or
        ''' above the upper bound. Between the bounds it comes from Find_VALinBetweenX, given the
        ''' points (Smin, 2) and (Smax, 8). The bounds are logged first, so the report shows the
        ''' range the shear was compared against.
        ''' </summary>
        Public Shared Function Ccx_DebrisDamningClosureRatio(ByRef Shear As Double, ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef scalculs As FormulaFormatting.FractionBuilder) As Double
            Dim Smin As Double = 85
            Dim Smax As Double = 195
            If job.UnitSystem > 0 Then
                ' Any non-metric system scales both bounds by 15/2.54 ≈ 5.906, which makes them
                ' about 501.97 and 1151.57.
                Smin *= 15 / 2.54
                Smax *= 15 / 2.54
            End If

            'Ref: FEMA P-646, USAGE Nofe
            'This procedure shall not be applied if the base shear (F) is less than 85000kN (85000lb) or greater than 195000kN (195000lb)
            'Equations have been solved simultanionsly owing to give F_min=85 k and F_max=195k
            scalculs.Add_SimpleEqual("F_min", "=", Math.Round(Smin, 2), job.Panel)
            scalculs.Add_SimpleEqual("F_max", "=", Math.Round(Smax, 2), job.Panel)

            ' Both tests are inclusive, so a shear exactly equal to a bound takes that endpoint
            ' value and never reaches the interpolation.
            If Shear <= Smin Then
                scalculs.Add_SimpleEqual("C_x", "=", "V_min", "2.0")
                Return 2

            ElseIf Shear >= Smax Then
                scalculs.Add_SimpleEqual("C_x", "=", "V_max", "8")
                Return 8

            Else
                Dim Cx = GeometryHelpers.Find_VALinBetweenX(Shear, Smin, 2, Smax, 8)
                scalculs.Add_SimpleText("By equations solving simultanionsly and interpolation:")
                scalculs.Add_SimpleEqual("C_x", "=", Math.Round(Cx, 2), "F")
                Return Cx
            End If
        End Function

#End Region

#Region "Riverine"

        ''' <summary>
        ''' Computes the drag pressure 0.5·Pw·Mass_unit·V²·YW. In metric, Pw is
        ''' gravity_metric·TotalLoadingHeight/304.8, so a loading height of 304.8 gives Pw = 9.81.
        ''' With Mass_unit = 1 and V = 2 the result is 0.5·9.81·4·62.4 ≈ 1224.29. Other unit systems
        ''' use a fixed Pw and convert YW with the stress converter.
        ''' </summary>
        Public Shared Function WaterDragPressure(ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef V As Double, ByRef Mass_unit As Double, ByRef TotalLoadingHeight As Double, ByRef scalculs As FormulaFormatting.FractionBuilder, ByRef Kd As Double) As Double
            Dim Pw As Double
            Dim YW As Double = 0.9
            If job.UnitSystem = 0 Then
                Pw = gravity_metric * TotalLoadingHeight / 304.8D
                YW = 62.4
            Else
                Pw = 0.02445
                YW = 62.4
                YW *= UnitConversions.DetermineUnitConvertorStress(3, job.UnitSystem)
            End If

            Dim PdWater As Double = 0.5D * Pw * Mass_unit * V ^ 2 * YW
            ' A velocity of exactly 8 still returns the pressure, but writes no report lines.
            If V <> 8 Then
                With scalculs
                    .Add_SimpleEqual("V_f", " 6.0 (at channels when mean velocity of flow is known but the water surface depth of flow is unkown) and  8  (at coastal  when >1.83m (6.0 ft) depth of static or varying flood water), use " & Math.Round(Kd, 15), Math.Round(V, 2), job.Panel & " " & getV_f) 'ft/s
                    .Add_ThreeParameterMerge("Pw", "=" & Math.Round(Kd, 15), "0.5 * K_d * φ * V_f ^ 2 * Υ_w", "=", " 0.5 * ", "1.4 * ", "", " * ", "V_f", " ^ 2 * ", "", "=", "", " ", "", Math.Round(PdWater, job.Style + 0), job.Grade & " ") 'ft/s 
                End With
            End If
            Return PdWater
            'meant the force (lb)  exerted by 
            'debris laden (or not) and water stanation or flowing water 

        End Function

        ''' <summary>
        ''' Shapes 0 and 4 give 1.8. Shapes 1 and 5 give 2.04 when eccentrically connected and 1.2
        ''' when connected centrally. Every other shape, including an unknown one, gives 1.2.
        ''' </summary>
        Public Shared Function DragCoefficientSteelShape(ByRef ShapeType As Integer, ByVal EndConnEccentricity As Boolean) As Double
            Select Case ShapeType
                Case 0, 4
                    Return 1.8 'a highly turbulent region behind the bluff surface. 
                Case 1, 5 'smooth round surfaces
                    If EndConnEccentricity Then 'eccentrically connected
                        Return 2.04
                    Else 'centrally
                        Return 1.2
                    End If
                Case Else
                    Return 1.2
            End Select
        End Function

        ''' <summary>
        ''' For shape 0 the round-edge flag is tested first, so when both flags are set the result
        ''' is 2.04, not 4.9. Shapes 15, 18, 19 and 21 give 1.8, and all others give 1.2.
        ''' </summary>
        Public Shared Function DragCoefficientConcreteShape(ByRef ShapeType As Integer, ByVal oneEdgeRound As Boolean, ByVal Fillet As Boolean) As Double
            Select Case ShapeType
                Case 0
                    If oneEdgeRound Then
                        Return 2.04
                    End If
                    If Fillet Then
                        Return 4.9
                    End If
                    Return 1.2
                Case 15, 18, 19, 21
                    Return 1.8
                Case Else
                    Return 1.2
            End Select
        End Function

        ''' <summary>
        ''' A width-to-depth ratio at or below 0.95 gives 1.7, and one at or above 0.99 gives 1.2.
        ''' Ratios in between come from Find_VALinBetweenX with the points (0.95, 1.7) and (0.99,
        ''' 1.2). A zero depth with a positive width makes the ratio infinite, which yields 1.2.
        ''' </summary>
        Public Shared Function DragCoefficientRectlinearStructures(ByRef Width As Double, ByRef depth As Double) As Double
            Dim aspectratio As Double = Width / depth
            If aspectratio <= 0.95 Then
                Return 1.7
            ElseIf aspectratio >= 0.99 Then
                Return 1.2
            Else
                Return GeometryHelpers.Find_VALinBetweenX(aspectratio, 0.95, 1.7, 0.99, 1.2)
            End If

        End Function

        ''' <summary>
        ''' Uses the same Pw and unit weight as WaterDragPressure, then multiplies by Width and Kd.
        ''' For equal inputs the force is that pressure times Width·Kd, so width 2 and Kd 1.2 turn a
        ''' pressure of 1224.29 into about 2938.3. Nothing is written to the report.
        ''' </summary>
        Public Shared Function WaterDragForce(ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef V As Double, ByRef Mass_unit As Double, ByRef TotalLoadingHeight As Double, ByRef Width As Double, ByRef Kd As Double) As Double
            'Mean velocity of water flow is critical in  water flowing and may be derived by "Manning Equasion" locally by Local study and measurements, so is the water level depth  
            'Structural wall width  is usually perpendicular to the mean water flow

            Dim Pw As Double
            Dim Ywater As Double = 0.9
            If job.UnitSystem = 0 Then
                Pw = gravity_metric * TotalLoadingHeight / 304.8D
                Ywater = 62.4
            Else
                Pw = 0.02445
                Ywater = 62.4
                Ywater *= UnitConversions.DetermineUnitConvertorStress(3, job.UnitSystem)
            End If

            'Force = PdWater * Width of column row (b) 
            Dim Fw As Double = 0.5D * Pw * Ywater * Mass_unit * V ^ 2 * (Width * Kd)

            Return Fw

            '  Pw = Force(lb) exerted by  water stanation or flowing water (debris laden or not)
        End Function

#End Region

#Region "Adjust"
        Public Shared Sub AdjustVesselImpactLoad(ByRef Pathgeom As DebrisLoadModule.FloodAnalysisSettings, ByRef Fi As Double, ByRef qualified_wallwidth As Integer, ByRef surf As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer, ByRef typeV As Integer, ByRef Scalculs As FormulaFormatting.FractionBuilder)

            ' Mode 0 leaves at once, so the line-load scan below runs only for the other impact
            ' modes.
            If Pathgeom.DebrisImpactMode = 0 Then Exit Sub
            For Each Vcl In surf.LineLoads
                If Vcl.Type = 26 And Vcl.IsOnWall Then
                    If Vcl.WallIndex = qualified_wallwidth Then 'wallindex is the list index of qualified walls (even covered by veg foliage) (see function CreateWallsPieceForVegetationDrag)
                        Exit Sub
                    End If
                End If
            Next

        End Sub
#End Region

#Region "Common"

        ''' <summary>
        ''' Chooses the impact force by PathGeom.DebrisImpactMode. Mode 0 returns a fixed 8 and mode
        ''' 1 the small-vessel force. Modes 2 and 3 use the detailed equation, with mode 2 taking
        ''' weight and stiffness from the typical table and mode 3 from the stored settings. A mode
        ''' outside 0–3 returns 0. In modes 2 and 3, isSmallDebrisLaiden is rewritten for the
        ''' caller.
        ''' </summary>
        Public Shared Function DebrisImpactLoad(ByRef PathGeom As DebrisLoadModule.FloodAnalysisSettings, ByRef Designvelocity As Double, ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef sCalculs As FormulaFormatting.FractionBuilder, ByRef d_s As Double, ByRef isSmallDebrisLaiden As Boolean) As Double
            Dim df As Double
            Select Case PathGeom.DebrisImpactMode
                Case 0
                    sCalculs.Add_SimpleText("User specified debris impact load ")
                    df = 8
                Case 1
                    sCalculs.Add_SimpleText("Default input: Small debris impact impact load (E1)")
                    df = DebrisImpactSmallVessel(job, sCalculs)
                Case 2
                    sCalculs.Add_SimpleText("Detailed estimates Buoyant debris ")
                    Dim Vmax = GetFloodVelocityMax(PathGeom, Designvelocity, job, sCalculs)
                    Dim d_ed = Cr_DebrisDepthCoefficient(Designvelocity, job)
                    Dim Cs As Double = Cs_DebrisVelocityStagnationCoeff(d_s, isSmallDebrisLaiden, job)
                    ' The flag becomes True exactly when the stagnation coefficient comes back as
                    ' 8, so the caller can see which branch Cs took.
                    isSmallDebrisLaiden = Cs = 8
                    sCalculs.Add_SimpleEqual("C_r", " = ", Math.Round(d_ed, 2), " (" & getD4 & ")")
                    sCalculs.Add_SimpleEqual("C_r", " = ", Math.Round(d_ed, 2), " (" & "Table 4-2" & ")")
                    ' PathGeom's fields are passed ByRef, so the typical weight and stiffness are
                    ' written back into the settings object, replacing any values stored there.
                    ' For non-metric units these are the converted values.
                    SetTypicalMinimumDebrisProperties(PathGeom.Wdebris, PathGeom.Ke_debris, PathGeom.DebrisASCETYPE, job, sCalculs)
                    df = DebrisImpactDetailedEQ(Vmax, PathGeom.Wdebris, d_ed, Cs, PathGeom.Ke_debris, job, sCalculs)
                Case 3
                    sCalculs.Add_SimpleText("User specified defined impact demand ")
                    Dim Vmax = GetFloodVelocityMax(PathGeom, Designvelocity, job, sCalculs)

                    Dim d_ed = Cr_DebrisDepthCoefficient(Designvelocity, job)
                    Dim Cs As Double = Cs_DebrisVelocityStagnationCoeff(d_s, isSmallDebrisLaiden, job)
                    isSmallDebrisLaiden = Cs = 8
                    ' Local copies are used, so the stored user values are reported and used
                    ' without being altered.
                    Dim Wdebris As Double = PathGeom.Wdebris
                    Dim Ke As Double = PathGeom.Ke_debris
                    sCalculs.Add_SimpleEqual("C_r", " = ", Math.Round(d_ed, 2), " (" & getD4 & ")")
                    sCalculs.Add_SimpleEqual("C_r", " = ", Math.Round(d_ed, 2), " (" & "Table 4-2" & ")")
                    sCalculs.Add_SimpleEqual("W_debris", "=", Math.Round(Wdebris, job.Style), job.Material & " (kN)")
                    sCalculs.Add_SimpleEqual("K_e_debris", "=", Math.Round(Ke, job.Style + 1), job.Material & " * " & job.Panel & "(kN/m)")
                    df = DebrisImpactDetailedEQ(Vmax, Wdebris, d_ed, Cs, Ke, job, sCalculs)
            End Select
            Return df
        End Function

        ''' <summary>
        ''' Returns 1000·gravity·(1.2/1.5) = 7848 in metric. Other unit systems multiply this by the
        ''' force converter. The report line is labelled kN in every unit system.
        ''' </summary>
        Public Shared Function DebrisImpactSmallVessel(ByRef job As ProjectInfoHelper.ProjectInfo2, ByRef scalculs As FormulaFormatting.FractionBuilder) As Double
            Dim VesselDebrisDesignImpactForce As Double = 1000 * gravity * (1.2 / 1.5)
            If job.UnitSystem > 0 Then
                VesselDebrisDesignImpactForce *= UnitConversions.DetermineUnitConvertorForce(0, job.UnitSystem)
            End If
            With scalculs
                .Add_SimpleEqual("F_impact", "=", Math.Round(VesselDebrisDesignImpactForce, job.Style), " (kN)")
            End With
            Return VesselDebrisDesignImpactForce
        End Function

#End Region 'CommonUsed

#End Region 'Debris

    End Class

#End Region

End Module
