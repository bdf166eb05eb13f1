' Converts sheet-pile and steel-strut section properties to another unit system, with optional
' rounding. It blends colours along a palette by a fractional position. It also works out the soil
' properties that apply at a point for a construction stage. SoilAt_XYZ_DS and SoilAt_XYZ choose
' which boring to query: the one given, a copy adjusted for soil zones, or an equivalent boring
' built from runs.SurfaceLines(GetInt(1)). They pass it to SoilAt_XYZ_BASE, which picks the layer
' under the point, applies the stage's undrained treatment and divides strengths by code factors.
' For matching clay layers the front ends then may overwrite cohesion with SoilSuAt_XYZ.
Partial Module UnitConversions

    ''' <summary>
    ''' Converts a sheet-pile section in place through the ByRef argument. Plate dimensions are
    ''' multiplied by newunits.D. Section values are multiplied by a factor divided by newunits.L,
    ''' so they convert as per-unit-L quantities. For example, with CrossSectionArea 100 and L 10,
    ''' Area is multiplied by 10. Mass uses newunits.Weight directly.
    ''' </summary>
    Public Sub ModifyUnits_SheetPile(ByRef sheet_pile As SheetPileTools.SheetPileSection, ByVal newunits As UnitConversion, ByVal doroundsheet As Boolean)
        sheet_pile.FlangeWidth *= newunits.D
        sheet_pile.Height *= newunits.D
        sheet_pile.Tf *= newunits.D
        sheet_pile.Tw *= newunits.D

        sheet_pile.Area *= newunits.CrossSectionArea / newunits.L
        sheet_pile.Ixx *= newunits.SecondMoment / newunits.L
        sheet_pile.Sxx *= newunits.EnergyFactor / newunits.L
        ' Zxx is converted only when it exceeds GetDouble(8); otherwise it stays as stored. The
        ' rounding step below repeats the same test on the converted value.
        If sheet_pile.Zxx > GetDouble(8) Then sheet_pile.Zxx *= newunits.EnergyFactor / newunits.L
        sheet_pile.Mass *= newunits.Weight

        ' Rounding runs only after every conversion, so each value is rounded in the new units.
        ' The digit count comes from the newunits field for that kind of quantity.
        If doroundsheet Then
            sheet_pile.FlangeWidth = Math.Round(sheet_pile.FlangeWidth, newunits.i)
            sheet_pile.Height = Math.Round(sheet_pile.Height, newunits.i)
            sheet_pile.Tf = Math.Round(sheet_pile.Tf, newunits.i)
            sheet_pile.Tw = Math.Round(sheet_pile.Tw, newunits.i)
            sheet_pile.Area = Math.Round(sheet_pile.Area, newunits.m)
            sheet_pile.Ixx = Math.Round(sheet_pile.Ixx, newunits.r)
            sheet_pile.Sxx = Math.Round(sheet_pile.Sxx, newunits.Code11)
            If sheet_pile.Zxx > GetDouble(8) Then sheet_pile.Zxx = Math.Round(sheet_pile.Zxx, newunits.Code11)
            sheet_pile.Mass = Math.Round(sheet_pile.Mass, newunits.t)
        End If

    End Sub

    ''' <summary>
    ''' Converts a strut section in place through the ByRef argument, using the same
    ''' scale-then-round pattern as the sheet-pile routine. Section moduli are multiplied by
    ''' SecondMoment / D, a second moment divided by a length. For example, with SecondMoment 10000
    ''' and D 10, Sxx is multiplied by 1000. UnbracedLength and Hspace use newunits.L rather than
    ''' newunits.D.
    ''' </summary>
    Public Sub ModifyUnits_SteelStrut(ByRef steel_strut As StrutFunctions.StrutSection, ByVal newunits As UnitConversion, ByVal doroundsteel As Boolean)
        steel_strut.BeamData.bf *= newunits.D
        steel_strut.BeamData.D *= newunits.D
        steel_strut.BeamData.k *= newunits.D
        steel_strut.BeamData.rT *= newunits.D
        steel_strut.BeamData.rX *= newunits.D
        steel_strut.BeamData.rY *= newunits.D
        steel_strut.BeamData.T *= newunits.D
        steel_strut.BeamData.tf *= newunits.D
        steel_strut.BeamData.tP *= newunits.D
        steel_strut.BeamData.tw *= newunits.D
        steel_strut.BeamData.A *= newunits.CrossSectionArea
        steel_strut.BeamData.Fy *= newunits.DensityFactor
        steel_strut.Fall *= newunits.PoissonRatio
        steel_strut.Fmax *= newunits.PoissonRatio

        steel_strut.BeamData.Ixx *= newunits.SecondMoment
        steel_strut.BeamData.Iyy *= newunits.SecondMoment
        steel_strut.BeamData.J *= newunits.SecondMoment
        steel_strut.BeamData.Sxx *= newunits.SecondMoment / newunits.D
        steel_strut.BeamData.Syy *= newunits.SecondMoment / newunits.D
        steel_strut.BeamData.Zxx *= newunits.SecondMoment / newunits.D
        steel_strut.BeamData.Zyy *= newunits.SecondMoment / newunits.D

        steel_strut.UnbracedLength *= newunits.L
        steel_strut.Hspace *= newunits.L

        steel_strut.BeamData.W *= newunits.Weight
        steel_strut.BeamData.E *= newunits.E
        ' The warping constant scales with newunits.D raised to the power GetDouble(92), not with
        ' a named factor.
        steel_strut.BeamData.Cw *= newunits.D ^ GetDouble(92)

        'round parameters to a specified display length
        If doroundsteel Then
            steel_strut.BeamData.bf = Math.Round(steel_strut.BeamData.bf, newunits.i)
            steel_strut.BeamData.D = Math.Round(steel_strut.BeamData.D, newunits.i)
            steel_strut.BeamData.k = Math.Round(steel_strut.BeamData.k, newunits.i)
            steel_strut.BeamData.rT = Math.Round(steel_strut.BeamData.rT, newunits.i)
            steel_strut.BeamData.rX = Math.Round(steel_strut.BeamData.rX, newunits.i)
            steel_strut.BeamData.rY = Math.Round(steel_strut.BeamData.rY, newunits.i)
            steel_strut.BeamData.T = Math.Round(steel_strut.BeamData.T, newunits.i)
            steel_strut.BeamData.tf = Math.Round(steel_strut.BeamData.tf, newunits.i)
            steel_strut.BeamData.tP = Math.Round(steel_strut.BeamData.tP, newunits.i)
            steel_strut.BeamData.tw = Math.Round(steel_strut.BeamData.tw, newunits.i)
            steel_strut.BeamData.A = Math.Round(steel_strut.BeamData.A, newunits.m)
            ' Cw is rounded to GetInt(0) digits, a fixed count, rather than to a newunits field as
            ' the other values are.
            steel_strut.BeamData.Cw = Math.Round(steel_strut.BeamData.Cw, GetInt(0))
            steel_strut.BeamData.Fy = Math.Round(steel_strut.BeamData.Fy, newunits.n)
            steel_strut.Fall = Math.Round(steel_strut.Fall, newunits.rF)
            steel_strut.Fmax = Math.Round(steel_strut.Fmax, newunits.rF)
            steel_strut.BeamData.Ixx = Math.Round(steel_strut.BeamData.Ixx, newunits.r)
            steel_strut.BeamData.Iyy = Math.Round(steel_strut.BeamData.Iyy, newunits.r)
            steel_strut.BeamData.J = Math.Round(steel_strut.BeamData.J, newunits.r)
            steel_strut.BeamData.Sxx = Math.Round(steel_strut.BeamData.Sxx, newunits.Code11)
            steel_strut.BeamData.Syy = Math.Round(steel_strut.BeamData.Syy, newunits.Code11)
            steel_strut.BeamData.Zxx = Math.Round(steel_strut.BeamData.Zxx, newunits.Code11)
            steel_strut.BeamData.Zyy = Math.Round(steel_strut.BeamData.Zyy, newunits.Code11)
            steel_strut.UnbracedLength = Math.Round(steel_strut.UnbracedLength, newunits.h)
            steel_strut.Hspace = Math.Round(steel_strut.Hspace, newunits.h)

            steel_strut.BeamData.W = Math.Round(steel_strut.BeamData.W, newunits.t)
            steel_strut.BeamData.E = Math.Round(steel_strut.BeamData.E, newunits.ModulusDigits)
        End If

    End Sub


    ''' <summary>
    ''' Maps a in the range GetDouble(8)..GetDouble(9) onto a built-in palette of GetInt(2) slots,
    ''' returning a colour blended between two neighbouring entries. Values at or beyond either end
    ''' return the end colour without interpolation.
    ''' </summary>
    Public Function interpolatedColor(ByVal a As Double) As Color
        'this interpolates through a database of "nice" colours...
        Dim predeterminedColours(GetInt(2) - 1) As Color

        predeterminedColours(GetInt(1)) = Color.FromArgb(GetInt(444), GetInt(1), GetInt(1), GetInt(444))
        predeterminedColours(GetInt(0)) = Color.FromArgb(GetInt(444), GetInt(1), GetInt(444), GetInt(1))
        predeterminedColours(GetInt(3)) = Color.FromArgb(GetInt(444), GetInt(444), GetInt(1), GetInt(1))

        'special cases
        If a <= GetDouble(8) Then
            interpolatedColor = predeterminedColours(predeterminedColours.GetLowerBound(GetInt(1)))
            Exit Function
        ElseIf a >= GetDouble(9) Then
            interpolatedColor = predeterminedColours(predeterminedColours.GetUpperBound(GetInt(1)))
            Exit Function
        End If

        'find bounding colours
        Dim bcid As Integer = CInt(Math.Floor(Convert.ToDecimal((predeterminedColours.GetUpperBound(GetInt(1)) - predeterminedColours.GetLowerBound(GetInt(1))) * a)) + Convert.ToDecimal(predeterminedColours.GetLowerBound(GetInt(1))))
        Dim bclower As Color = predeterminedColours(bcid)
        Dim bcupper As Color
        ' When bcid lands on the last entry there is no next colour, so both ends of the blend are
        ' the same colour.
        If bcid < predeterminedColours.GetUpperBound(GetInt(1)) Then
            bcupper = predeterminedColours(bcid + GetInt(0))
        Else
            bcupper = bclower
        End If
        'reduce to unit interval on the line between predetermeined colours
        Dim interv As Double = GetDouble(9) / (predeterminedColours.GetUpperBound(GetInt(1)) - predeterminedColours.GetLowerBound(GetInt(1)))
        While a >= interv
            a = a - interv
        End While
        a = a / interv

        'interpolate
        interpolatedColor = Color.FromArgb(GetInt(444), bcupper.R * a + bclower.R * (GetDouble(9) - a), bcupper.G * a + bclower.G * (GetDouble(9) - a), bcupper.B * a + bclower.B * (GetDouble(9) - a))
        Exit Function
    End Function
    ''' <summary>
    ''' Same interpolation as the built-in overload, but over a caller-supplied palette. A Nothing
    ''' or empty palette yields Color.Black. A palette whose length equals GetInt(0) returns its
    ''' lower-bound entry without blending.
    ''' </summary>
    Public Function interpolatedColor(ByVal a As Double, ByRef palette() As Color) As Color
        'this interpolates through a database of "nice" colours...
        If palette Is Nothing = True Then
            interpolatedColor = Color.Black
            Exit Function
        ElseIf palette.Length = 0 Then
            interpolatedColor = Color.Black
            Exit Function
        ElseIf palette.Length = GetInt(0) Then
            interpolatedColor = palette(palette.GetLowerBound(GetInt(1)))
            Exit Function
        End If

        'special cases
        If a <= GetDouble(8) Then
            interpolatedColor = palette(palette.GetLowerBound(GetInt(1)))
            Exit Function
        ElseIf a >= GetDouble(9) Then
            interpolatedColor = palette(palette.GetUpperBound(GetInt(1)))
            Exit Function
        End If

        'find bounding colours
        Dim bcid As Integer = CInt(Math.Floor(Convert.ToDecimal((palette.GetUpperBound(GetInt(1)) - palette.GetLowerBound(GetInt(1))) * a)) + Convert.ToDecimal(palette.GetLowerBound(GetInt(1))))
        Dim bclower As Color = palette(bcid)
        Dim bcupper As Color
        If bcid < palette.GetUpperBound(GetInt(1)) Then
            bcupper = palette(bcid + GetInt(0))
        Else
            bcupper = bclower
        End If
        'reduce to unit interval on the line between predetermeined colours
        Dim interv As Double = GetDouble(9) / (palette.GetUpperBound(GetInt(1)) - palette.GetLowerBound(GetInt(1)))
        While a >= interv
            a = a - interv
        End While
        a = a / interv

        'interpolate
        interpolatedColor = Color.FromArgb(GetInt(444), bcupper.R * a + bclower.R * (GetDouble(9) - a), bcupper.G * a + bclower.G * (GetDouble(9) - a), bcupper.B * a + bclower.B * (GetDouble(9) - a))
        Exit Function
    End Function

    ''' <summary>
    ''' Applies the stage's undrained treatment to one layer, writing into output_soil. Only layers
    ''' whose SoilType equals GetInt(0) are touched; other types leave output_soil unchanged. Index
    ''' 2 changes output only when the layer IsUndrained, and any index outside 0..3 changes
    ''' nothing. soil_variability_index is read but never modified.
    ''' </summary>
    Public Sub AdjustSoilForUndrainedState(ByRef soil_variability_index As Integer, ByRef input_soil As EarthPressure.SoilLayer2, ByRef output_soil As EarthPressure.SoilLayer2)

        If input_soil.SoilType <> GetInt(0) Then
            Exit Sub
        End If

        Select Case soil_variability_index
            Case 0 'base
                output_soil.Cohesion = input_soil.Cohesion
                output_soil.FrictionAngle = input_soil.FrictionAngle
            Case 1 'undrained
                output_soil.FrictionAngle = GetDouble(8)
                output_soil.Cohesion = input_soil.UndrainedShearStrength
            Case 2 'if it is undrained, only
                If input_soil.IsUndrained Then
                    output_soil.FrictionAngle = GetDouble(8)
                    output_soil.Cohesion = input_soil.UndrainedShearStrength
                End If
            Case 3 ' if it is undrained..
                output_soil.FrictionAngle = input_soil.FRu
                output_soil.Cohesion = input_soil.UndrainedShearStrength
            Case Else

        End Select

    End Sub
    ''' <summary>
    ''' Returns the soil at (x, y) for stage asi in a design section. All three branches have the
    ''' same shape and differ only in the boring they query. dosecondcheck selects an equivalent
    ''' boring generated at x. Otherwise, when soil zones exist, a zone-adjusted copy of ds_boring
    ''' is used, and when there are none, ds_boring itself. This calls the SoilAt_XYZ_BASE overload
    ''' that takes the design section.
    ''' </summary>
    Public Function SoilAt_XYZ_DS(ByRef asi As Integer, ByRef x As Double, ByRef y As Double, ByRef runs As SummaryTableBuilder.DesignSection, ByRef ds_boring As BoringHelpers.Boring, ByRef prof_boring As List(Of EarthPressure.SoilLayer2), ByRef Pgrid As SoilCodeDefaults.SoilCodeSet, ByRef doextandadjusted As Boolean, ByRef dosecondcheck As Boolean, ByRef doadjustundrained As Boolean, ByRef prajapati_cohesion As Boolean, ByRef GME As SectionModule.ConcreteSection(), ByRef stds As CountryLookup.ProjectModel, Optional ByVal cohesion_basement As Double = 0) As EarthPressure.SoilLayer2
        SoilAt_XYZ_DS = New EarthPressure.SoilLayer2(GetInt(1) <> 0)
        If dosecondcheck = False Then
            If runs.SoilZones.Count = 0 Then
                SoilAt_XYZ_DS = SoilAt_XYZ_BASE(asi, x, y, runs, ds_boring, prof_boring, Pgrid, doextandadjusted, doadjustundrained, prajapati_cohesion, stds, cohesion_basement)
                'see if we have stemp in use... and adjust for that too...
                If SoilAt_XYZ_DS.SoilType = GetInt(0) And SoilAt_XYZ_DS.UseClaySVEslope Then
                    ' The undrained-mode test reads the stage from runs.Walls(GetInt(1)), but the
                    ' Su call below uses the wall found at x. The support index is clamped with
                    ' Math.Min so that stages past the last support reuse the last support.
                    If runs.Walls(GetInt(1)).Stages(asi).UndrainedAnalysis <> GetInt(2) Then
                        Dim si As Integer = Math.Min(asi, runs.Supports.GetUpperBound(GetInt(1)))
                        Dim wi As Integer = runs.GetWallIndexAtX(x)
                        SoilAt_XYZ_DS.Cohesion = SoilSuAt_XYZ(asi, x, y, runs.Walls(wi).Stages(asi), ds_boring, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(si), SoilAt_XYZ_DS, runs, GME, stds)
                    End If
                End If

            Else
                ' Zones are applied to a fresh copy, so the caller's ds_boring is never the boring
                ' passed to AdjustBoringForZones.
                Dim ds_boring_0 As BoringHelpers.Boring = New BoringHelpers.Boring(GetInt(1) <> 0, GetInt(1) <> 0)
                ds_boring.CopyTo(ds_boring_0, GetInt(1) <> 0, GetInt(1) <> 0)
                SoilModel.SoilZone.AdjustBoringForZones(ds_boring_0, asi, x, prof_boring, runs.SoilZones)
                SoilAt_XYZ_DS = SoilAt_XYZ_BASE(asi, x, y, runs, ds_boring_0, prof_boring, Pgrid, doextandadjusted, doadjustundrained, prajapati_cohesion, stds, cohesion_basement)
                'see if we have stemp in use... and adjust for that too...
                If SoilAt_XYZ_DS.SoilType = GetInt(0) And SoilAt_XYZ_DS.UseClaySVEslope Then
                    If runs.Walls(GetInt(1)).Stages(asi).UndrainedAnalysis <> GetInt(2) Then
                        Dim si As Integer = Math.Min(asi, runs.Supports.GetUpperBound(GetInt(1)))
                        Dim wi As Integer = runs.GetWallIndexAtX(x)
                        SoilAt_XYZ_DS.Cohesion = SoilSuAt_XYZ(asi, x, y, runs.Walls(wi).Stages(asi), ds_boring_0, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(si), SoilAt_XYZ_DS, runs, GME, stds)
                    End If
                End If
            End If
        Else 'with the output bouring... we now use an equivalent boring if we are beyond the limits.... 

            Dim ds_boring_0 As BoringHelpers.Boring = New BoringHelpers.Boring(GetInt(1) <> 0, GetInt(1) <> 0)
            runs.SurfaceLines(GetInt(1)).GenerateEquivalentBoringAtX(asi, x, runs, ds_boring_0, prof_boring, stds)
            ' In this branch, zones are applied only when the zone count exceeds GetInt(1), while
            ' the other branches apply them whenever any zone exists.
            If runs.SoilZones.Count > GetInt(1) Then SoilModel.SoilZone.AdjustBoringForZones(ds_boring_0, asi, x, prof_boring, runs.SoilZones)
            SoilAt_XYZ_DS = SoilAt_XYZ_BASE(asi, x, y, runs, ds_boring_0, prof_boring, Pgrid, doextandadjusted, doadjustundrained, prajapati_cohesion, stds, cohesion_basement)
            'see if we have stemp in use... and adjust for that too...
            If SoilAt_XYZ_DS.SoilType = GetInt(0) And SoilAt_XYZ_DS.UseClaySVEslope Then
                If runs.Walls(GetInt(1)).Stages(asi).UndrainedAnalysis <> GetInt(2) Then
                    Dim si As Integer = Math.Min(asi, runs.Supports.GetUpperBound(GetInt(1)))
                    Dim wi As Integer = runs.GetWallIndexAtX(x)
                    SoilAt_XYZ_DS.Cohesion = SoilSuAt_XYZ(asi, x, y, runs.Walls(wi).Stages(asi), ds_boring_0, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(si), SoilAt_XYZ_DS, runs, GME, stds)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Stage-level counterpart of SoilAt_XYZ_DS that uses runi and wall directly. Here
    ''' doextandadjusted, not dosecondcheck, chooses the equivalent-boring branch. The Su override
    ''' is tested against runi.UndrainedAnalysis.
    ''' </summary>
    Public Function SoilAt_XYZ(ByVal asi As Integer, ByVal x As Double, ByVal y As Double, ByRef runi As StageListHelpers.StageSettings, ByRef ds_boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef prof_boring As List(Of EarthPressure.SoilLayer2), ByRef Pgrid As SoilCodeDefaults.SoilCodeSet, ByRef prajapati_cohesion As Boolean, ByRef runs As SummaryTableBuilder.DesignSection, ByRef doextandadjusted As Boolean, ByRef doadjustundrained As Boolean, ByRef dosecondcheck As Boolean, ByRef GME As SectionModule.ConcreteSection(), ByRef stds As CountryLookup.ProjectModel, Optional ByVal cohesion_basement As Double = 0) As EarthPressure.SoilLayer2
        SoilAt_XYZ = New EarthPressure.SoilLayer2(GetInt(1) <> 0)
        Dim a = Math.Min(asi, runs.Supports.GetUpperBound(GetInt(1)))
        If doextandadjusted = False Then
            If runs.SoilZones.Count = 0 Then
                ' Every call in this function uses the support at index a, the support for stage asi
                ' or the last support beyond it.
                SoilAt_XYZ = SoilAt_XYZ_BASE(asi, x, y, runi, ds_boring, wall, prof_boring, Pgrid, prajapati_cohesion, doadjustundrained, runs.Supports(a), runs, stds, cohesion_basement)
                If SoilAt_XYZ.SoilType = GetInt(0) And SoilAt_XYZ.UseClaySVEslope Then
                    If runi.UndrainedAnalysis <> GetInt(2) Then
                        SoilAt_XYZ.Cohesion = SoilSuAt_XYZ(asi, x, y, runi, ds_boring, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(a), SoilAt_XYZ, runs, GME, stds)
                    End If
                End If
            Else
                ' Works on a copy of ds_boring so that the zone adjustment is not applied to the
                ' caller's boring.
                Dim ds_boring_0 As BoringHelpers.Boring = New BoringHelpers.Boring(GetInt(1) <> 0, GetInt(1) <> 0)
                ds_boring.CopyTo(ds_boring_0, GetInt(1) <> 0, GetInt(1) <> 0)
                SoilModel.SoilZone.AdjustBoringForZones(ds_boring_0, asi, x, prof_boring, runs.SoilZones)
                SoilAt_XYZ = SoilAt_XYZ_BASE(asi, x, y, runi, ds_boring_0, wall, prof_boring, Pgrid, prajapati_cohesion, doadjustundrained, runs.Supports(a), runs, stds, cohesion_basement)
                If SoilAt_XYZ.SoilType = GetInt(0) And SoilAt_XYZ.UseClaySVEslope Then
                    If runi.UndrainedAnalysis <> GetInt(2) Then
                        SoilAt_XYZ.Cohesion = SoilSuAt_XYZ(asi, x, y, runi, ds_boring_0, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(a), SoilAt_XYZ, runs, GME, stds)
                    End If
                End If
            End If
        Else 'with the output bouring... we now use an equivalent boring if we are beyond the limits.... 
            Dim ds_boring_0 As BoringHelpers.Boring = New BoringHelpers.Boring(GetInt(1) <> 0, GetInt(1) <> 0)
            runs.SurfaceLines(GetInt(1)).GenerateEquivalentBoringAtX(asi, x, runs, ds_boring_0, prof_boring, stds)
            If runs.SoilZones.Count > GetInt(1) Then SoilModel.SoilZone.AdjustBoringForZones(ds_boring_0, asi, x, prof_boring, runs.SoilZones)
            SoilAt_XYZ = SoilAt_XYZ_BASE(asi, x, y, runi, ds_boring_0, wall, prof_boring, Pgrid, prajapati_cohesion, doadjustundrained, runs.Supports(a), runs, stds, cohesion_basement)
            If SoilAt_XYZ.SoilType = GetInt(0) And SoilAt_XYZ.UseClaySVEslope Then
                If runi.UndrainedAnalysis <> GetInt(2) Then
                    SoilAt_XYZ.Cohesion = SoilSuAt_XYZ(asi, x, y, runi, ds_boring_0, prof_boring, Pgrid, GetInt(0) <> 0, doadjustundrained, runs.Supports(a), SoilAt_XYZ, runs, GME, stds)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the soil at (x, y). It finds the layer under the point, copies its soil type, applies
    ''' the undrained treatment, then divides strengths by code partial factors. Cohesion, friction
    ''' angle and both unit weights start at GetDouble(8). A point above the ground surface skips
    ''' the layer lookup, so the factoring steps work on those starting values.
    ''' </summary>
    Public Function SoilAt_XYZ_BASE(ByVal asi As Integer, ByVal x As Double, ByVal y As Double, ByRef runi As StageListHelpers.StageSettings, ByRef ds_boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef prof_boring As List(Of EarthPressure.SoilLayer2), ByRef Pgrid As SoilCodeDefaults.SoilCodeSet, ByRef prajapati_cohesion As Boolean, ByRef doadjustundrained As Boolean, ByRef Wr As SlopeStability2.SlopeSearchSettings, ByRef runs As SummaryTableBuilder.DesignSection, ByRef stds As CountryLookup.ProjectModel, Optional ByVal cohesion_basement As Double = 0) As EarthPressure.SoilLayer2
        SoilAt_XYZ_BASE = New EarthPressure.SoilLayer2(GetInt(1) <> 0)
        SoilAt_XYZ_BASE.Cohesion = GetDouble(8)
        SoilAt_XYZ_BASE.FrictionAngle = GetDouble(8)
        SoilAt_XYZ_BASE.UnitWeightDry = GetDouble(8)
        SoilAt_XYZ_BASE.UnitWeightTotal = GetDouble(8)

        'GET SOIL PROPERTIES AT THE EXISTING INTERVAL
        Dim a As Integer
        ' elev is the ground surface at x for this stage. Only points at or below it take a
        ' layer's properties.
        Dim elev As Double = SurfaceCalculations.Y_Surface(asi, x, runi, wall, stds, GetInt(1) <> 0)

        Dim asimp As Integer
        ' If y is at or above the top of layer GetInt(0), that layer is used. Otherwise the loop
        ' assigns asimp for every layer whose EL is above y, so the last such layer wins. For
        ' example, with tops listed downward at 10, 5 and 0 and y = 3, the result is the layer
        ' whose top is 5.
        If y <= elev Then
            asimp = GetInt(0) 'base case as mud line is the default
            If y >= ds_boring.Layers(GetInt(0)).EL Then
            Else
                For a = GetInt(1) To ds_boring.Nlayers Step GetInt(0)
                    If y < ds_boring.Layers(a).EL Then asimp = a
                Next a
            End If

            ' The whole soil type record is copied first. Types other than GetInt(0) jump past the
            ' undrained cases and keep their drained values.
            prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).CopyTo(SoilAt_XYZ_BASE, GetInt(1) <> 0, GetInt(1) <> 0)
            If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).SoilType <> GetInt(0) Then GoTo PRESERVEREPORTEDFR
            'in the first order... automatically adjust them for undrained responses where appropriate
            Select Case runi.UndrainedAnalysis
                Case 0 'base
                    SoilAt_XYZ_BASE.Cohesion = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).Cohesion
                    SoilAt_XYZ_BASE.FrictionAngle = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).FrictionAngle
                    GoTo PRESERVEREPORTEDFR
                Case 1 'undrained
                    SoilAt_XYZ_BASE.FrictionAngle = GetDouble(8)
                    SoilAt_XYZ_BASE.Cohesion = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).UndrainedShearStrength
                    GoTo PRESERVEREPORTEDFR
                Case 2 'if it is undrained, only
                    If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).IsUndrained = True Then
                        SoilAt_XYZ_BASE.FrictionAngle = GetDouble(8)
                        SoilAt_XYZ_BASE.Cohesion = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).UndrainedShearStrength
                        GoTo PRESERVEREPORTEDFR
                    End If
                Case 3 ' if it is undrained..
                    SoilAt_XYZ_BASE.FrictionAngle = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).FRu
                    SoilAt_XYZ_BASE.Cohesion = prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).UndrainedShearStrength
                    GoTo PRESERVEREPORTEDFR
            End Select
PRESERVEREPORTEDFR:

            ' The anisotropic strength adjustment uses cohesion_basement and runs only for layers
            ' found below the surface.
            If SoilAt_XYZ_BASE.AnisotropyMode > GetInt(1) Then SoilAt_XYZ_BASE.SetAdjustedStrength(cohesion_basement, GetInt(0) <> 0, runi.UndrainedAnalysis)
        End If

        'APPLY STOCHASTIC MODIFICATIONS
        Dim _dfr As Double = Nothing
        Dim _dc As Double = Nothing
        Dim _dsu As Double = Nothing
        Dim _dcoh As Double = Nothing
        Dim usecodefactors As Boolean = True

        ' Factors from the stage's own soil code apply when the layer UseInVariation, the stage
        ' uses a soil code, and the 1/0 form of UseMultipleCodes equals GetInt(1). Failing that,
        ' usecodefactors turns off and the Pgrid branch below is used.
        If runi.UseMultipleCodes OrElse Not doadjustundrained Then
            If SoilAt_XYZ_BASE.UseInVariation And runi.SoilCode_Use And (If(runi.UseMultipleCodes, 1, 0) = GetInt(1)) Then
                _dc = GetDouble(9)
                _dsu = GetDouble(9)
                _dfr = GetDouble(9)
                _dcoh = GetDouble(9)
                _dfr = SoilCodeDefaults.Columns(runi.SoilCode_Index).Cases(runi.SoilCode_Case).F_Fr
                _dc = SoilCodeDefaults.Columns(runi.SoilCode_Index).Cases(runi.SoilCode_Case).F_C
                _dsu = SoilCodeDefaults.Columns(runi.SoilCode_Index).Cases(runi.SoilCode_Case).F_Su
            Else
                usecodefactors = False
            End If
        End If

        If usecodefactors Then
            ' When doadjustundrained is set, Wr's code factors replace any taken from the stage
            ' above, and the cohesion divisor is reset before it is chosen.
            If doadjustundrained Then
                _dcoh = GetDouble(9)
                _dfr = SoilCodeDefaults.Columns(Wr.SoilCode_Index).Cases(Wr.SoilCode_Case).F_Fr
                _dc = SoilCodeDefaults.Columns(Wr.SoilCode_Index).Cases(Wr.SoilCode_Case).F_C
                _dsu = SoilCodeDefaults.Columns(Wr.SoilCode_Index).Cases(Wr.SoilCode_Case).F_Su
            End If

            ' Picks the cohesion divisor from the same case table used for the undrained
            ' treatment: the Su factor where cohesion came from undrained strength, the c factor
            ' otherwise. FRu is divided by the Su factor and the other angles by the friction
            ' factor. Angles are factored through their tangent: a factor of 1.25 turns a tangent
            ' of 0.6 into 0.48, and the angle is rebuilt from that.
            If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).SoilType = GetInt(0) Then
                Select Case runi.UndrainedAnalysis
                    Case 0 'base
                        _dcoh = _dc
                    Case 1 'undrained
                        _dcoh = _dsu
                    Case 2 'if it is undrained, only
                        If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).IsUndrained = True Then
                            _dcoh = _dsu
                        Else
                            _dcoh = _dc
                        End If
                    Case 3 ' if it is undrained..
                        _dcoh = _dsu
                End Select

                SoilAt_XYZ_BASE.FRu = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRu * GetDouble(10) / GetDouble(90)) / _dsu) * GetDouble(90) / GetDouble(10)
                SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
                SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)

            Else
                _dcoh = _dc
                ' For layers of other types, the constant-volume and peak angles are rebuilt from
                ' the already-resolved FrictionAngle rather than from their own stored values.
                SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
                SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
            End If


            ' In mode 2, layers of type GetInt(0) have their main friction angle divided by the Su
            ' factor whether or not the layer IsUndrained.
            If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).SoilType = GetInt(0) And runi.UndrainedAnalysis = GetInt(2) Then _dfr = _dsu
            SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
            ' Cohesion is divided directly by the chosen factor. For example, cohesion 50 with a
            ' factor of 1.25 becomes 40.
            SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / _dcoh
        Else
            ' Without code factors, strengths are factored only when the layer UseInVariation and
            ' the stage uses multiple codes. The factors then come from Pgrid.Cases(GetInt(1)).
            ' Otherwise the strengths stay unfactored.
            If SoilAt_XYZ_BASE.UseInVariation And runi.UseMultipleCodes Then
                _dc = GetDouble(9)
                _dsu = GetDouble(9)
                _dfr = GetDouble(9)
                _dcoh = GetDouble(9)
                _dfr = Pgrid.Cases(GetInt(1)).F_Fr
                _dc = Pgrid.Cases(GetInt(1)).F_C
                _dsu = Pgrid.Cases(GetInt(1)).F_Su

                If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).SoilType = GetInt(0) Then
                    Select Case runi.UndrainedAnalysis
                        Case 0 'base
                            _dcoh = _dc
                        Case 1 'undrained
                            _dcoh = _dsu
                        Case 2 'if it is undrained, only
                            If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).IsUndrained = True Then
                                _dcoh = _dsu
                            Else
                                _dcoh = _dc
                            End If
                        Case 3 ' if it is undrained..
                            _dcoh = _dsu
                    End Select

                    SoilAt_XYZ_BASE.FRu = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRu * GetDouble(10) / GetDouble(90)) / _dsu) * GetDouble(90) / GetDouble(10)
                    SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
                    SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
                Else
                    _dcoh = _dc
                End If

                If prof_boring(ds_boring.Layers(asimp).SoilTypeIndex).SoilType = GetInt(0) And runi.UndrainedAnalysis = GetInt(2) Then _dfr = _dsu
                SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * GetDouble(10) / GetDouble(90)) / _dfr) * GetDouble(90) / GetDouble(10)
                SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / _dcoh
            End If
        End If

        ' The multiplier is applied after factoring, so it scales the already-factored friction,
        ' constant-volume and peak angles. Cohesion is not touched.
        If prajapati_cohesion Then
            SoilAt_XYZ_BASE.FrictionAngle *= GetDouble(242)
            SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle *= GetDouble(242)
            SoilAt_XYZ_BASE.FRpeak *= GetDouble(242)
        End If

    End Function
End Module
