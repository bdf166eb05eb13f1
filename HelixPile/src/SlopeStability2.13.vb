' Converts slope-search settings, single slip points and slip-surface result arrays into other
' units, optionally rounding them, and draws one slice's force polygon on a correlation graph
' picker. Each ModifyUnits routine multiplies its fields by factors from the UnitConversion first
' and rounds afterwards, only when asked. None of them records that scaling was done, so a second
' call scales again. GenerateSliceForcePolygon reads the SlopeSurfaceData arrays that
' ModifyUnits_SlopeSurface rescales, so its labels show whatever units those arrays hold when it
' is called.
Imports correlationControl

Partial Module SlopeStability2


    ''' <summary>
    ''' Every length field is multiplied by units.L, and ByRef hands the result back through the
    ''' caller's variable. For example, SliceWidth 10 with L 0.3048 becomes 3.048, and with rounding
    ''' at h = 2 it becomes 3.05.
    ''' </summary>
    Public Sub ModifyUnits_SlopeSearch(ByRef search As SlopeSearchSettings, units As UnitConversions.UnitConversion, roundValues As Boolean)
        search.SliceWidth *= units.L
        search.FinishRadiusEL *= units.L
        search.Rf_StrP *= units.L
        search.Rs_FromBot *= units.L
        search.Rs_FromSub *= units.L
        search.LeftX *= units.L
        search.RightX *= units.L
        search.BottomY *= units.L
        search.TopY *= units.L
        search.L3D_Ymin *= units.L
        search.L3D_Yplus *= units.L
        search.rSingle *= units.L
        search.AUTO_DXi *= units.L
        search.AUTO_DYi *= units.L
        search.AUTO_XLmax *= units.L
        search.AUTO_XLmin *= units.L
        search.AUTO_XRmax *= units.L
        search.AUTO_XRmin *= units.L

        ' Rounding runs only after all multiplications, so each field is rounded from its
        ' full-precision product. Math.Round's default midpoint rule rounds to the even digit.
        ' When roundValues is False, the scaled values keep full precision.
        If roundValues = True Then
            search.AUTO_DXi = Math.Round(search.AUTO_DXi, units.h)
            search.AUTO_DYi = Math.Round(search.AUTO_DYi, units.h)
            search.AUTO_XLmax = Math.Round(search.AUTO_XLmax, units.h)
            search.AUTO_XLmin = Math.Round(search.AUTO_XLmin, units.h)
            search.AUTO_XRmax = Math.Round(search.AUTO_XRmax, units.h)
            search.AUTO_XRmin = Math.Round(search.AUTO_XRmin, units.h)
            search.FinishRadiusEL = Math.Round(search.FinishRadiusEL, units.h)
            search.Rf_StrP = Math.Round(search.Rf_StrP, units.h)
            search.Rs_FromBot = Math.Round(search.Rs_FromBot, units.h)
            search.Rs_FromSub = Math.Round(search.Rs_FromSub, units.h)
            search.LeftX = Math.Round(search.LeftX, units.h)
            search.RightX = Math.Round(search.RightX, units.h)
            search.BottomY = Math.Round(search.BottomY, units.h)
            search.TopY = Math.Round(search.TopY, units.h)
            search.SliceWidth = Math.Round(search.SliceWidth, units.h)
            search.L3D_Ymin = Math.Round(search.L3D_Ymin, units.h)
            search.L3D_Yplus = Math.Round(search.L3D_Yplus, units.h)
            search.rSingle = Math.Round(search.rSingle, units.h)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same scale-then-optionally-round pattern as the search settings, for the two
    ''' coordinates of one point.
    ''' </summary>
    Public Sub ModifyUnits_SlopePoint(ByRef point As SlipPoint, units As UnitConversions.UnitConversion, roundValues As Boolean)
        point.X *= units.L
        point.Y *= units.L

        If roundValues = True Then
            point.X = Math.Round(point.X, units.h)
            point.Y = Math.Round(point.Y, units.h)
        End If
    End Sub

    Public Sub ModifyUnits_SlopeSurface(ByRef surface As SlopeSurfaceData, units As UnitConversions.UnitConversion, roundValues As Boolean)
        Dim i, j As Integer
        ' m is computed once from two factors of the conversion and applied only to the per-slice
        ' arrays in the second loop.
        Dim m As Double = units.PoissonRatio / units.L

        ' The bound comes from Abscissas alone, so every other node array must be at least as long
        ' or indexing throws. An empty Abscissas gives an upper bound of -1, and neither loop
        ' runs.
        j = surface.Abscissas.GetUpperBound(0)
        For i = 0 To j Step 1
            surface.Abscissas(i) *= units.L
            surface.Ordinates(i) *= units.L
            surface.Depths(i) *= units.L
            surface.Elevations(i) *= units.L
            surface.ShearStresses(i) *= units.L
            ' These three node arrays are scaled by SectionModulus instead of L, and later rounded
            ' to units.o digits instead of units.h.
            surface.NormalForces(i) *= units.SectionModulus
            surface.HorizontalLoads(i) *= units.SectionModulus
            surface.GravityLoads(i) *= units.SectionModulus
        Next i

        ' Per-slice arrays hold one entry fewer than the node arrays, one per gap between
        ' consecutive nodes. For example, 11 abscissas (indices 0..10) give slice indices 0..9.
        j = surface.Abscissas.GetUpperBound(0) - 1
        For i = 0 To j
            surface.Thicknesses(i) *= m
            surface.XCoordinates(i) *= m
            surface.YCoordinates(i) *= m
            surface.ZCoordinates(i) *= m
            surface.Offsets(i) *= m
            surface.Forces(i) *= m
            surface.AreaFactors(i) *= m
            surface.Bases(i) *= m
            ' SliceSpacings is the only per-slice array scaled by L rather than m. It is later
            ' rounded to units.h, like the node lengths.
            surface.SliceSpacings(i) *= units.L
        Next i

        If roundValues = True Then
            For i = 0 To surface.Abscissas.GetUpperBound(0)
                surface.Abscissas(i) = Math.Round(surface.Abscissas(i), units.h)
                surface.Ordinates(i) = Math.Round(surface.Ordinates(i), units.h)
                surface.Depths(i) = Math.Round(surface.Depths(i), units.h)
                surface.Elevations(i) = Math.Round(surface.Elevations(i), units.h)
                surface.ShearStresses(i) = Math.Round(surface.ShearStresses(i), units.h)
                surface.NormalForces(i) = Math.Round(surface.NormalForces(i), units.o)
                surface.HorizontalLoads(i) = Math.Round(surface.HorizontalLoads(i), units.o)
                surface.GravityLoads(i) = Math.Round(surface.GravityLoads(i), units.o)
            Next i

            ' Arrays scaled by m are rounded to units.rF digits, so each group of arrays keeps its
            ' own precision.
            For i = 0 To surface.Abscissas.GetUpperBound(0) - 1
                surface.Thicknesses(i) = Math.Round(surface.Thicknesses(i), units.rF)
                surface.XCoordinates(i) = Math.Round(surface.XCoordinates(i), units.rF)
                surface.YCoordinates(i) = Math.Round(surface.YCoordinates(i), units.rF)
                surface.ZCoordinates(i) = Math.Round(surface.ZCoordinates(i), units.rF)
                surface.Offsets(i) = Math.Round(surface.Offsets(i), units.rF)
                surface.Forces(i) = Math.Round(surface.Forces(i), units.rF)
                surface.AreaFactors(i) = Math.Round(surface.AreaFactors(i), units.rF)
                surface.Bases(i) = Math.Round(surface.Bases(i), units.rF)

                surface.SliceSpacings(i) = Math.Round(surface.SliceSpacings(i), units.h)
            Next i
        End If

    End Sub


    ''' <summary>
    ''' The polygon is a chain of line segments: most segments start where the previous one ended,
    ''' by copying x(1),y(1) into x(0),y(0). Components equal to zero are skipped, so the chain
    ''' simply continues from the last drawn point. sliceIndex+1 is also read, so node arrays need
    ''' that index.
    ''' </summary>
    Public Sub GenerateSliceForcePolygon(ByRef picker As correlationControl.CorrelationValuePicker, ByRef surface As SlopeSurfaceData, ByRef sliceIndex As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2)
        Dim x(1), y(1), bta, scl As Double
        Dim z As Integer
        ' Suffix added to most curve labels and to both axis titles so that curves from different
        ' material/panel runs can be told apart.
        Dim PanExtension As String = "  " & info.Material & "-" & info.Panel

        ' bta is the angle found from the points (Depths(i+1), ShearStresses(i+1)) and (Depths(i),
        ' Elevations(i)). It is used only to orient the X segment.
        bta = GeometryHelpers.FindAnglefromX(surface.Depths(sliceIndex + 1), surface.ShearStresses(sliceIndex + 1), surface.Depths(sliceIndex), surface.Elevations(sliceIndex))
        ' scl is used as an angle in radians: passed to Sin and Cos below and converted to degrees
        ' for the graph title.
        scl = surface.AngleSines(sliceIndex)

        ' The first segment always runs straight down from (0, Thickness) to the origin, whatever
        ' the slice values are.
        x(0) = 0
        y(0) = surface.Thicknesses(sliceIndex)
        x(1) = 0
        y(1) = 0
        Dim curvei As GraphCurve = New GraphCurve("Effective Shear Force (SS +): " & Math.Round(surface.Thicknesses(sliceIndex), 3) & PanExtension, Color.Violet, x, y)
        picker.addCurve(curvei)


        If Not surface.UnitWeights(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0)
            y(1) = y(0) - surface.UnitWeights(sliceIndex)
            curvei = New GraphCurve("Negative Difference from Effective Sh. Force [U] (SS +): " & Math.Round(surface.UnitWeights(sliceIndex), 3) & PanExtension, Color.Violet, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.Velocities(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) - surface.Velocities(sliceIndex)
            y(1) = y(0)
            curvei = New GraphCurve("Net Effectove Sh. Force [V] (SS +): " & Math.Round(surface.Velocities(sliceIndex), 3) & PanExtension, Color.Violet, x, y)
            picker.addCurve(curvei)
        End If


        ' The X segment does not continue the chain; it restarts at the origin and points along
        ' bta. Later segments continue from its end.
        If Not surface.XCoordinates(sliceIndex) = 0.0 Then
            x(0) = 0
            y(0) = 0
            x(1) = -surface.XCoordinates(sliceIndex) * Math.Sin(bta)
            y(1) = -surface.XCoordinates(sliceIndex) * Math.Cos(bta)
            curvei = New GraphCurve("Shear Force from Surface [X] (NS +): " & Math.Round(surface.XCoordinates(sliceIndex), 3) & PanExtension, Color.Blue, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.ZCoordinates(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(1) - surface.ZCoordinates(sliceIndex)
            y(1) = y(0)
            curvei = New GraphCurve("Difference from [X] due to Structural Factors [Z] (NS +):" & Math.Round(surface.ZCoordinates(sliceIndex), 3) & PanExtension, Color.LightBlue, x, y)
            picker.addCurve(curvei)
        End If


        ' Values at sliceIndex+1 are subtracted here, while the same arrays at sliceIndex are
        ' added further down, so both neighbouring entries appear in one polygon.
        If Not surface.Intercepts(sliceIndex + 1) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) - surface.Intercepts(sliceIndex + 1)
            y(1) = y(0)
            curvei = New GraphCurve("Differece from Remaining Friction [I] (NS +): " & Math.Round(surface.Intercepts(sliceIndex + 1), 3) & PanExtension, Color.BurlyWood, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.JointForces(sliceIndex + 1) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0)
            y(1) = y(0) - surface.JointForces(sliceIndex + 1)
            curvei = New GraphCurve("Difference from Base Cohesion [J] (NS +): " & Math.Round(surface.JointForces(sliceIndex + 1), 3) & PanExtension, Color.BurlyWood, x, y)
            picker.addCurve(curvei)
        End If


        ' The q segment is drawn even when Forces is zero, unlike the conditional components
        ' around it.
        x(0) = x(1)
        y(0) = y(1)
        x(1) = x(0) + surface.Forces(sliceIndex) * Math.Sin(surface.AngleSines(sliceIndex))
        y(1) = y(0) + surface.Forces(sliceIndex) * Math.Cos(surface.AngleSines(sliceIndex))
        curvei = New GraphCurve("Effective Shear Resistance from Base Resistance [q] (NS +): " & Math.Round(surface.Forces(sliceIndex), 3) & PanExtension, Color.Brown, x, y)
        picker.addCurve(curvei)

        If Not surface.YCoordinates(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) + surface.YCoordinates(sliceIndex)
            y(1) = y(0)
            curvei = New GraphCurve("Difference from [q] due to Structural Factors [Y] (NS +): " & Math.Round(surface.YCoordinates(sliceIndex), 3) & PanExtension, Color.Cyan, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.Intercepts(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) + surface.Intercepts(sliceIndex)
            y(1) = y(0)
            curvei = New GraphCurve("Remaining Friction [I] (SN +): " & Math.Round(surface.Intercepts(sliceIndex), 3) & PanExtension, Color.Brown, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.JointForces(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0)
            y(1) = y(0) + surface.JointForces(sliceIndex)
            curvei = New GraphCurve("Remaining Cohesion [J] (SN +): " & Math.Round(surface.JointForces(sliceIndex), 3) & PanExtension, Color.BurlyWood, x, y)
            picker.addCurve(curvei)
        End If

        x(0) = x(1)
        y(0) = y(1)

        ' Abs fixes the horizontal step's direction by DR_Side alone, while the vertical step
        ' takes signs from Offsets, sin(scl) and DR_Side. For example, Offsets 10, scl 0.5236
        ' (30°), DR_Side -1 moves x by -8.66 and y by +5.0.
        x(1) = x(0) + Math.Abs(surface.Offsets(sliceIndex) * Math.Cos(scl)) * surface.DR_Side
        y(1) = y(0) - surface.Offsets(sliceIndex) * Math.Sin(scl) * surface.DR_Side
        curvei = New GraphCurve("Inter-slice Force [o] (SN +): " & Math.Round(surface.Offsets(sliceIndex), 3), Color.Red, x, y)
        picker.addCurve(curvei)


        ' Only a positive Widths value is drawn here, whereas the other optional components are
        ' drawn whenever they are nonzero.
        If surface.Widths(sliceIndex) > 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) + surface.Widths(sliceIndex) * Math.Sin(scl)
            y(1) = y(0) + surface.Widths(sliceIndex) * Math.Cos(scl)
            curvei = New GraphCurve("Surcharge Load [w] (SN +): " & Math.Round(surface.Widths(sliceIndex), 3) & PanExtension, Color.Blue, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.AreaFactors(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0)
            y(1) = y(0) - surface.AreaFactors(sliceIndex)
            curvei = New GraphCurve("Difference from Surcharge due to Structural Factors [aa] (SN +): " & Math.Round(surface.AreaFactors(sliceIndex), 3) & PanExtension, Color.Orange, x, y)
            picker.addCurve(curvei)
        End If


        If Not surface.Bases(sliceIndex) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = x(0) + surface.Bases(sliceIndex)
            y(1) = y(0)
            curvei = New GraphCurve("Difference from Surcharge due to Structural Factors [ab] (NS +): " & Math.Round(surface.Bases(sliceIndex), 3) & PanExtension, Color.Orange, x, y)
            picker.addCurve(curvei)
        End If

        ' The closing segment runs horizontally back to x = 0 at the current height.
        If Not surface.DeltaPhi(z) = 0.0 Then
            x(0) = x(1)
            y(0) = y(1)
            x(1) = 0
            y(1) = y(0)
            curvei = New GraphCurve("Driving/Reisisitng Point Force [DP] (NS +): " & Math.Round(surface.DeltaPhi(sliceIndex), 3) & PanExtension, Color.Green, x, y)
            picker.addCurve(curvei)
        End If

        ' Titles are set after all curves are added. The graph title reports scl in degrees, so
        ' 0.5236 rad shows as 30.
        picker.XAxisTitle = "Slice x-Coordinate (Slope Length) " & PanExtension
        picker.YAxisTitle = "Slice Force Magnitude" & PanExtension
        picker.GraphTitle = "Slice " & sliceIndex & " Forces at " & Math.Round(scl * 180 / Math.PI, 2) & " Degree Inclination"
    End Sub


End Module
