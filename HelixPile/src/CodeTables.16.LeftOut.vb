Partial Module CodeTables
    Partial Public Class PileModel

        ''' <summary>
        ''' Sets the drawing box of pmx (Top, Bottom, Left, Right) around the pile. The box is built
        ''' from the head point CoordX, CoordZ, the total length Lfree + Lfix and Angle, padded by
        ''' an assumed radius, and the radius is then passed on to
        ''' DetermineLoadDrawingScaleForQuickSketch. Angle is multiplied by the ratio of two
        ''' resource constants before Sin and Cos, and both calls use the same ratio.
        ''' </summary>
        Public Sub SetProjectInfoForPile(ByRef pmx As ProjectInfoHelper.ProjectInfo2, ByRef title As Integer, ByRef plotinfo As SummaryTableBuilder.DesignSection)
            'at the moment since we do not have the pile body info here
            'so the only way here is to assume that the pile will have a perimeter as of a circular pile with surface area of 1.0 m2
            Dim pilerad = BinaryResources.GetDouble(85)
            ' The radius comes from a second resource constant when the project's UnitSystem
            ' exceeds a resource integer, so the padding follows the unit system.
            If CountryLookup.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then pilerad = BinaryResources.GetDouble(43)

            ' A1 holds the same value as pilerad. The bottom padding is A1 divided by another
            ' resource constant, unlike the full radius added on the other three sides.
            Dim A1 = pilerad

            ' Top depends only on the head elevation and the radius, because the inclined length
            ' is measured downward from CoordZ.
            pmx.Top = CoordZ + pilerad
            pmx.Bottom = CoordZ - (Lfree + Lfix) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - A1 / BinaryResources.GetDouble(11)
            ' Min and Max over the head edge and the tip edge keep both ends inside the box
            ' whichever way the pile leans. Example: CoordX 0, a length-times-Cos term of 5 and
            ' radius 0.5 give Left = Min(-0.5, -5.5) = -5.5 and Right = Max(0.5, -4.5) = 0.5.
            pmx.Left = Math.Min(CoordX - pilerad, CoordX - (Lfree + Lfix) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - pilerad)
            pmx.Right = Math.Max(CoordX + pilerad, CoordX - (Lfree + Lfix) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + pilerad)

            ' Both Boolean arguments come from comparing resource integers with zero, so they do
            ' not vary between calls.
            UnitConversions.DetermineLoadDrawingScaleForQuickSketch(title, plotinfo, pilerad, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
        End Sub

        ''' <summary>
        ''' Calls DetermineIntersectionpointOfPileWithSurface once per index of IsActive. Indices
        ''' run from BinaryResources.GetInt(1) up to the upper bound of the dimension that the same
        ''' resource value selects, so IsActive must be allocated before this runs.
        ''' </summary>
        Public Sub CalculateUnbracedLengths(ByRef plotinfo As SummaryTableBuilder.DesignSection)
            Dim nsoil As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            For nl = BinaryResources.GetInt(1) To nsoil
                DetermineIntersectionpointOfPileWithSurface(plotinfo, nl)
            Next nl
        End Sub

        ''' <summary>
        ''' Scales all eight components of dload in place by pileSpacing, including Offset and
        ''' Spacing and not only forces and moments. Calling it twice multiplies twice: AxialForce
        ''' 10 with pileSpacing 2.5 becomes 25, then 62.5.
        ''' </summary>
        Public Sub MultiplyBeamLoadsByFactor(ByRef dload As BeamLoadFunctions.BeamLoad, ByRef pileSpacing As Double)
            dload.MomentX *= pileSpacing
            dload.Offset *= pileSpacing
            dload.MomentY *= pileSpacing
            dload.Spacing *= pileSpacing
            dload.AxialForce *= pileSpacing
            dload.Torsion *= pileSpacing
            dload.ShearX *= pileSpacing
            dload.ShearY *= pileSpacing
        End Sub

        ''' <summary>
        ''' Fills BeamOptions for a steel beam check. The total length is Capacities(nbReinfmat)
        ''' raised to at least a resource minimum, and Lx, Ly and Lb all copy it, so the member is
        ''' checked over its full length on both axes. Kx, Ky and the remaining values come from
        ''' resource constants; only GoverningClause depends on Properties, as the text of
        ''' SteelCodeIndex. nbReinfmat must be a valid index into Capacities.
        ''' </summary>
        Public Sub PassBeamCheckOptions(ByRef BeamOptions As SteelBeamXml.BeamCheckData, ByRef nbReinfmat As Integer, ByRef Properties As SummaryTableBuilder.DesignSection)
            BeamOptions.Ltotal = Math.Max(Me.Capacities(nbReinfmat), BinaryResources.GetDouble(240))
            BeamOptions.Ly = BeamOptions.Ltotal
            BeamOptions.Lx = BeamOptions.Ltotal
            BeamOptions.Lb = BeamOptions.Ltotal
            BeamOptions.Kx = BinaryResources.GetDouble(9)
            BeamOptions.Ky = BinaryResources.GetDouble(9)
            BeamOptions.IsSwayFrame = BinaryResources.GetInt(1) <> 0
            BeamOptions.GoverningClause = CStr(Properties.SteelCodeIndex)
            BeamOptions.CheckCode = BinaryResources.GetInt(1)
            BeamOptions.IsBraced = BinaryResources.GetInt(1) <> 0
            BeamOptions.AppliedLoad = BinaryResources.GetDouble(8)
            BeamOptions.PhiFactor = BinaryResources.GetDouble(8)
            BeamOptions.Eccentricity = BinaryResources.GetDouble(9)
            BeamOptions.FlexuralCapacity = BinaryResources.GetDouble(9)
            BeamOptions.ShearCapacity = BinaryResources.GetDouble(9)
        End Sub

        ''' <summary>
        ''' Maps the install method, offset by a resource integer, together with the shaft options
        ''' to a pile type code. An offset method with no Case, or a PrecastTypeDriven that matches
        ''' neither inner arm, returns the starting value from BinaryResources.GetInt(1).
        ''' </summary>
        Public Function ReturnPileConcreteType(ByRef bRockSocketed As Boolean, ByRef shaft As SectionModule.ConcreteSection) As Integer
            Dim pileType As Integer = BinaryResources.GetInt(1)
            Select Case Me.PileInstallMethod - BinaryResources.GetInt(0)
                Case 1
                    Select Case Me.PrecastTypeDriven
                        Case 0
                            pileType = BinaryResources.GetInt(15)
                        Case BinaryResources.GetInt(0)
                            pileType = BinaryResources.GetInt(16)
                    End Select
                ' Cases 0, 3 and 2 share one rule. A rock-socketed shaft gets GetInt(18);
                ' otherwise the shaft gets GetInt(19), replaced by GetInt(17) when it has an
                ' external casing. The casing therefore only matters for shafts that are not rock
                ' socketed.
                Case 0
                    If bRockSocketed Then
                        pileType = BinaryResources.GetInt(18)
                    Else
                        pileType = BinaryResources.GetInt(19)
                        If shaft.HasExternalCasing Then pileType = BinaryResources.GetInt(17)
                    End If
                Case 3
                    If bRockSocketed Then
                        pileType = BinaryResources.GetInt(18)
                    Else
                        pileType = BinaryResources.GetInt(19)
                        If shaft.HasExternalCasing Then pileType = BinaryResources.GetInt(17)
                    End If
                Case 2
                    If bRockSocketed Then
                        pileType = BinaryResources.GetInt(18)
                    Else
                        pileType = BinaryResources.GetInt(19)
                        If shaft.HasExternalCasing Then pileType = BinaryResources.GetInt(17)
                    End If
                ' Cases 4 and 5 ignore both bRockSocketed and the casing.
                Case 4
                    pileType = BinaryResources.GetInt(19)
                Case 5
                    pileType = BinaryResources.GetInt(19)
            End Select
            Return pileType
        End Function

        ''' <summary>
        ''' Builds a string grid of stress-point values: the first index selects a field and the
        ''' second a column, and layer ir goes to column ir + nskip. stressTab is reset to Nothing
        ''' first and stays Nothing when the column count is below the resource threshold, so
        ''' callers must test it. Helical and non-helical piles use different row counts and field
        ''' sets. The rows at ids 1, 0, 3, 2, 15, 16 and 17 hold ZCoord through FrictionResistance
        ''' in both.
        ''' </summary>
        Public Sub GenerateStressPointTable(ByRef gamx As PileResultCopier.StressPoint, ByRef stressTab As String(,), ByRef inputData As Boolean, ByRef plotinfpm As ProjectInfoHelper.ProjectInfo2)
            stressTab = Nothing
            Dim nRows As Integer
            ' With no soil layers nRows is -1 and no data columns are written. Otherwise the upper
            ' bound is read along the dimension chosen by a resource value.
            If gamx.SoilLayers Is Nothing Then
                nRows = -1
            Else
                nRows = gamx.SoilLayers.GetUpperBound(BinaryResources.GetInt(1))
            End If
            Dim ir As Integer
            Dim j As Integer
            Dim nskip As Integer
            ' nskip reserves the header columns ahead of the data. Without input data it stays at
            ' the Integer default of 0, and the data column equals the layer index.
            If inputData Then
                nskip = BinaryResources.GetInt(3)
            End If
            ' The ReDim runs only when ntotColumns reaches GetInt(1). The field dimension is
            ' GetInt(25) - 1 for helical piles and GetInt(27) - 1 otherwise, and the column
            ' dimension is ntotColumns + GetInt(0) - 1.
            Dim ntotColumns As Integer = nRows + nskip
            If Me.IsHelical() Then
                If ntotColumns >= BinaryResources.GetInt(1) Then ReDim stressTab(BinaryResources.GetInt(25) - 1, ntotColumns + BinaryResources.GetInt(0) - 1)
            Else
                If ntotColumns >= BinaryResources.GetInt(1) Then ReDim stressTab(BinaryResources.GetInt(27) - 1, ntotColumns + BinaryResources.GetInt(0) - 1)
            End If

            ' The header fills two columns: labels at column GetInt(1), then, after j +=
            ' GetInt(0), a units column. Most unit cells wrap a plotinfpm unit (Panel, Grade,
            ' Finishing or Finish) between two decoded strings. Each header row id must stay
            ' paired with the data row id of the same field in the loops below.
            If inputData Then 'header for input data table
                If Me.IsHelical() Then
                    j = BinaryResources.GetInt(1)
                    stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 60230)
                    stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 62879)
                    stressTab(BinaryResources.GetInt(3), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59127)
                    stressTab(BinaryResources.GetInt(2), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61548)
                    stressTab(BinaryResources.GetInt(15), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61930)
                    stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 60689)
                    stressTab(BinaryResources.GetInt(17), j) = GeometryHelpers.ConfigTextTwo
                    stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 58511)
                    stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58906)
                    stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 57865)
                    stressTab(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 63457)
                    stressTab(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 61661)
                    stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = TextDecoder.Decode("", 57573)
                    stressTab(BinaryResources.GetInt(24), j) = TextDecoder.Decode("", 62896)
                    j += BinaryResources.GetInt(0)
                    stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58246)
                    stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 59424) + plotinfpm.Finishing + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 59424) + plotinfpm.Finish + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(24), j) = TextDecoder.Decode("", 59424) + plotinfpm.Finish + TextDecoder.Decode("", 58430)
                Else
                    ' The non-helical header adds rows 25 and 26 and uses different labels from
                    ' row id 18 on. These match its extra OverConsolidationRatio,
                    ' OverburdenIntensity and PileEccentricityRatio fields.
                    j = BinaryResources.GetInt(1)
                    stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 60230)
                    stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 62879)
                    stressTab(BinaryResources.GetInt(3), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59127)
                    stressTab(BinaryResources.GetInt(2), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61548)
                    stressTab(BinaryResources.GetInt(15), j) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61930)
                    stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 60689)
                    stressTab(BinaryResources.GetInt(17), j) = GeometryHelpers.ConfigTextTwo
                    stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 62929)
                    stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58575)
                    stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 58511)
                    stressTab(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 58906)
                    stressTab(BinaryResources.GetInt(22), j) = GeometryHelpers.ConfigTextEighteen & TextDecoder.Decode("", 60230)
                    stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = TextDecoder.Decode("", 59759)
                    stressTab(BinaryResources.GetInt(24), j) = TextDecoder.Decode("", 57865)
                    stressTab(BinaryResources.GetInt(25), j) = TextDecoder.Decode("", 61661)
                    stressTab(BinaryResources.GetInt(26), j) = TextDecoder.Decode("", 62999)
                    j += BinaryResources.GetInt(0)
                    stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58246)
                    stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 59335)
                    stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 59335)
                    stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 59424) + plotinfpm.Finishing + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 58246)
                    stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 62039) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(24), j) = TextDecoder.Decode("", 59424) + plotinfpm.Grade + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(25), j) = TextDecoder.Decode("", 59424) + plotinfpm.Finish + TextDecoder.Decode("", 58430)
                    stressTab(BinaryResources.GetInt(26), j) = TextDecoder.Decode("", 59424) + plotinfpm.Panel + TextDecoder.Decode("", 58430)
                End If

            End If

            ' Data rows start at index GetInt(1) of the layer arrays. Each value is rounded, then
            ' turned into text with CStr, which formats with the current culture.
            If nRows >= BinaryResources.GetInt(1) Then
                If Me.IsHelical() Then
                    For ir = BinaryResources.GetInt(1) To nRows
                        j = ir + nskip
                        stressTab(BinaryResources.GetInt(1), j) = CStr(Math.Round(gamx.ZCoord(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(0), j) = CStr(Math.Round(gamx.XCoord(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(3), j) = CStr(Math.Round(gamx.SVeff(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(2), j) = CStr(Math.Round(gamx.a(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(15), j) = CStr(Math.Round(gamx.SVtot(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(16), j) = CStr(Math.Round(gamx.PorePressure(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(17), j) = CStr(Math.Round(gamx.FrictionResistance(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(18), j) = CStr(Math.Round(gamx.q(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(19), j) = CStr(Math.Round(gamx.c(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(20), j) = CStr(Math.Round(gamx.d(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(21), j) = CStr(Math.Round(gamx.h(ir), BinaryResources.GetInt(2)))
                        ' gamx.i and gamx.l are rounded to plotinfpm.Alignment digits, not the
                        ' resource digit count used for the other fields.
                        stressTab(BinaryResources.GetInt(22), j) = CStr(Math.Round(gamx.i(ir), plotinfpm.Alignment))
                        stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = CStr(Math.Round(gamx.k(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(24), j) = CStr(Math.Round(gamx.l(ir), plotinfpm.Alignment))
                    Next ir
                    ' Helical piles stop here, so the non-helical loop below never overwrites
                    ' their rows with its different field set.
                    Exit Sub
                End If
                For ir = BinaryResources.GetInt(1) To nRows
                    j = ir + nskip
                    stressTab(BinaryResources.GetInt(1), j) = CStr(Math.Round(gamx.ZCoord(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(0), j) = CStr(Math.Round(gamx.XCoord(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(3), j) = CStr(Math.Round(gamx.SVeff(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(2), j) = CStr(Math.Round(gamx.a(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(15), j) = CStr(Math.Round(gamx.SVtot(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(16), j) = CStr(Math.Round(gamx.PorePressure(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(17), j) = CStr(Math.Round(gamx.FrictionResistance(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(18), j) = CStr(Math.Round(gamx.OverConsolidationRatio(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(19), j) = CStr(Math.Round(gamx.OverburdenIntensity(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(20), j) = CStr(Math.Round(gamx.q(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(21), j) = CStr(Math.Round(gamx.c(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(22), j) = CStr(Math.Round(gamx.aa(ir), BinaryResources.GetInt(2)))
                    ' gamx.z is rounded to plotinfpm.Alignment plus GetInt(3) digits. The sum must
                    ' stay within the 0 to 15 digits Math.Round accepts, or the call throws.
                    stressTab(BinaryResources.GetInt(CodeTables.PileModel.ColumnTwentyThree), j) = CStr(Math.Round(gamx.z(ir), plotinfpm.Alignment + BinaryResources.GetInt(3)))
                    stressTab(BinaryResources.GetInt(24), j) = CStr(Math.Round(gamx.d(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(25), j) = CStr(Math.Round(gamx.i(ir), plotinfpm.Alignment))
                    stressTab(BinaryResources.GetInt(26), j) = CStr(Math.Round(gamx.PileEccentricityRatio(ir), BinaryResources.GetInt(2)))
                Next ir
            End If
        End Sub

        ''' <summary>
        ''' Builds the table of lateral soil parameters per stress point, with the same column
        ''' layout as GenerateStressPointTable and GetInt(21) - 1 as the highest field index.
        ''' Besides the coordinates, each row shows only the parameter group used by that layer's
        ''' PYmodel and fills the other groups with one shared placeholder text.
        ''' </summary>
        Public Sub GenerateStressPointTableLateral(ByRef gamx As PileResultCopier.StressPoint, ByRef stressTab As String(,), ByRef inputData As Boolean, ByRef plotinfpm As ProjectInfoHelper.ProjectInfo2)
            stressTab = Nothing
            Dim nRows As Integer
            If gamx.SoilLayers Is Nothing Then
                nRows = -1
            Else
                nRows = gamx.SoilLayers.GetUpperBound(BinaryResources.GetInt(1))
            End If
            Dim ir As Integer
            Dim j As Integer
            Dim nskip As Integer
            If inputData Then
                nskip = BinaryResources.GetInt(3)
            End If
            Dim ntotColumns As Integer = nRows + nskip
            If ntotColumns >= BinaryResources.GetInt(1) Then ReDim stressTab(BinaryResources.GetInt(21) - 1, ntotColumns + BinaryResources.GetInt(0) - 1)

            If inputData Then 'header for input data table
                j = BinaryResources.GetInt(1)
                stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 58861)
                stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 58022)
                stressTab(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 60131)
                stressTab(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58103)
                stressTab(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58285)
                stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58418)
                stressTab(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 60695)
                stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 63594)
                stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 60759)
                stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 61090)

                j += BinaryResources.GetInt(0)
                stressTab(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 60218) + plotinfpm.Panel + TextDecoder.Decode("", 61748)
                stressTab(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 60218) + plotinfpm.Panel + TextDecoder.Decode("", 61748)
                stressTab(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 60131)
                stressTab(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58580)
                stressTab(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58580)
                stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58580)
                stressTab(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 60218) + plotinfpm.Additive + TextDecoder.Decode("", 61748)
                stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 63594)
                stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 62507)
                stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 60218) + plotinfpm.Grade + TextDecoder.Decode("", 61748)

            End If

            ' strPYCurve is declared outside the loop. For a PYmodel with no Case, the label left
            ' by the previous row is written again, and Nothing on the first row.
            Dim strPYCurve As String
            Dim bPYCurve3, bPYCurve4, bPYCurve5 As Boolean

            If nRows >= BinaryResources.GetInt(1) Then
                For ir = BinaryResources.GetInt(1) To nRows
                    j = ir + nskip
                    stressTab(BinaryResources.GetInt(1), j) = CStr(Math.Round(gamx.ZCoord(ir), BinaryResources.GetInt(2)))
                    stressTab(BinaryResources.GetInt(0), j) = CStr(Math.Round(gamx.XCoord(ir), BinaryResources.GetInt(2)))
                    ' All three group flags are reset from the same resource value on every row,
                    ' and only the matched Case then sets its own flag from GetInt(0). The If
                    ' blocks below write numbers for a True flag and the placeholder for a False
                    ' one.
                    bPYCurve3 = BinaryResources.GetInt(1) <> 0
                    bPYCurve4 = BinaryResources.GetInt(1) <> 0
                    bPYCurve5 = BinaryResources.GetInt(1) <> 0
                    ' Models 0, 1 and 2 set the group holding LateralValue2, LateralValue3 and
                    ' kReese. Models 6, 3 and 4 set e50. Model 5 sets Krm, RQD and RockQu. An
                    ' unlisted model leaves all three flags at their reset value.
                    Select Case gamx.SoilLayers(ir).PYmodel
                        Case 0
                            strPYCurve = TextDecoder.Decode("", 58176)
                            bPYCurve3 = BinaryResources.GetInt(0) <> 0
                        Case 1
                            strPYCurve = TextDecoder.Decode("", 59467)
                            bPYCurve3 = BinaryResources.GetInt(0) <> 0
                        Case 2
                            strPYCurve = TextDecoder.Decode("", 60030)
                            bPYCurve3 = BinaryResources.GetInt(0) <> 0
                        Case 6
                            strPYCurve = TextDecoder.Decode("", 59919)
                            bPYCurve4 = BinaryResources.GetInt(0) <> 0
                        Case 3
                            strPYCurve = TextDecoder.Decode("", 59359)
                            bPYCurve4 = BinaryResources.GetInt(0) <> 0
                        Case 4
                            strPYCurve = TextDecoder.Decode("", 60368)
                            bPYCurve4 = BinaryResources.GetInt(0) <> 0
                        Case 5
                            strPYCurve = TextDecoder.Decode("", 58171)
                            bPYCurve5 = BinaryResources.GetInt(0) <> 0
                    End Select
                    stressTab(BinaryResources.GetInt(3), j) = strPYCurve

                    If bPYCurve3 Then
                        stressTab(BinaryResources.GetInt(2), j) = CStr(Math.Round(gamx.LateralValue2(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(15), j) = CStr(Math.Round(gamx.LateralValue3(ir), BinaryResources.GetInt(2)))
                        stressTab(BinaryResources.GetInt(16), j) = CStr(Math.Round(gamx.SoilLayers(ir).kReese, BinaryResources.GetInt(2)))
                    Else
                        stressTab(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58580)
                        stressTab(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58580)
                        stressTab(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58580)
                    End If
                    If bPYCurve4 Then
                        stressTab(BinaryResources.GetInt(17), j) = CStr(Math.Round(gamx.SoilLayers(ir).e50, BinaryResources.GetInt(2)))
                    Else
                        stressTab(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58580)
                    End If
                    If bPYCurve5 Then
                        ' Krm is rounded to GetInt(17) digits and RQD to GetInt(3), unlike the
                        ' other fields.
                        stressTab(BinaryResources.GetInt(18), j) = CStr(Math.Round(gamx.SoilLayers(ir).Krm, BinaryResources.GetInt(17)))
                        stressTab(BinaryResources.GetInt(19), j) = CStr(Math.Round(gamx.SoilLayers(ir).RQD, BinaryResources.GetInt(3)))
                        stressTab(BinaryResources.GetInt(20), j) = CStr(Math.Round(gamx.SoilLayers(ir).RockQu, BinaryResources.GetInt(2)))
                    Else
                        stressTab(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 58580)
                        stressTab(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58580)
                        stressTab(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 58580)
                    End If
                Next ir
            End If
        End Sub

    End Class

End Module
