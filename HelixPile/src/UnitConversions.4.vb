''' <summary>
''' DEEP FND MODULE
''' </summary>
Partial Module UnitConversions

#Region "UNITS_MODIFICATION"

    Public Sub ModifyUnitsNew(iu0 As Integer, iu As Integer, ByRef utot As UnitConversion(), ModifyValues As Boolean,
                              ByRef foundation As SummaryTableBuilder.DesignSection(), Optional ByVal InformUser As Boolean = True)

        'Module CHANGE UNITS
        'iunits: 0 is British and 1 is SI
        'updates the values to new unit values

        Dim MyUnit As UnitConversion

        Dim numstr As Integer
        Dim i, n As Integer

        ' MyUnit holds the factors between the old entry utot(iu0) and the new entry utot(iu).
        ' Every converter below reads only this object, so all groups scale the same way.
        MyUnit = DetermineUnitConvertor(utot(iu0), utot(iu))


        'tiebacks
        Try
            ' Each group sits in its own Try with an empty Catch, so an exception ends that
            ' group's loop where it occurs and the method moves on to the next group.
            ' GetUpperBound(0) of an empty array is -1, so the loop then does nothing.
            numstr = CountryLookup.Project3D.Slots.GetUpperBound(0)
            For i = 0 To numstr
                ModifyUnits_Tieback(CountryLookup.Project3D.Slots(i), MyUnit, ModifyValues)

            Next
        Catch ex As Exception

        End Try

        'soils
        Try
            ' Count - 1 is -1 for an empty list, so the loop body never runs.
            numstr = CountryLookup.Project3D.Sleeves.Count - 1
            For i = 0 To numstr
                EarthPressure.ModifyUnits_Soil(CountryLookup.Project3D.Sleeves(i), MyUnit, ModifyValues)

            Next
        Catch ex As Exception

        End Try


        'borings
        Try
            numstr = CountryLookup.Project3D.Borings.Count - 1
            For i = 0 To numstr

                ' The inner Try lets the remaining borings convert when one of them throws.
                Try
                    ModifyUnits_Layers(CountryLookup.Project3D.Borings(i), MyUnit, ModifyValues)

                Catch ex As Exception

                End Try


            Next

        Catch ex As Exception

        End Try

        'helicalPiles
        Try
            numstr = CountryLookup.HelicalAnchors.GetUpperBound(0)
            For i = 0 To numstr

                CountryLookup.HelicalAnchors(i).ModifyUnits(MyUnit, ModifyValues)
            Next
        Catch ex As Exception

        End Try

        Try
            For Each pil As PileFinModule.PileFinConfiguration In CountryLookup.Project3D.PileFinConfigs

                ' Pile fin configurations get only the D factor and the i rounding count, not the
                ' whole conversion object.
                pil.ModifyUnits(MyUnit.D, ModifyValues, MyUnit.i)
            Next
        Catch ex As Exception

        End Try


        Try
            numstr = CountryLookup.NonHelicalSections.Count
            ' Counting from 1 and indexing i - 1 covers entries 0 to Count - 1, the same range as
            ' the other loops.
            For i = 1 To numstr

                CountryLookup.NonHelicalSections(i - 1).ModifyUnits(MyUnit, ModifyValues)
            Next

        Catch ex As Exception

        End Try



        'load test records
        Try
            numstr = CountryLookup.Project3D.RebarUnitEntries.Count - 1
            For i = 0 To numstr

                CountryLookup.Project3D.RebarUnitEntries(i).ModifyUnits(MyUnit, ModifyValues)
            Next
        Catch ex As Exception

        End Try


        ' Each foundation section is converted in turn. The order of steps inside this loop
        ' matters, because later steps read values converted earlier in the same pass.
        Dim foundationub = foundation.GetUpperBound(0)
        For n = 0 To foundationub

            'modify stages and wall loads and reassign permissible 

            Dim stages = foundation(n).Stages()
            ' Stage conversion is outside any Try, so an exception here leaves this method.
            StageArrayUtils.ModifyUnits_Stage(stages, MyUnit, ModifyValues)

            Try
                For Each ftg In foundation(n).Footings
                    ftg.modifyunits(MyUnit, ModifyValues, foundation(n))
                Next
            Catch ex As Exception

            End Try

            Try
                For Each pctr In foundation(n).Anchors3
                    pctr.ModifyUnits(MyUnit, ModifyValues, foundation(n))
                Next
            Catch ex As Exception

            End Try

            Try
                ' Plate positions are rebuilt only after the loop above has converted every
                ' anchor, so they are generated from lengths in the new units.
                ' UpdateAllPlatePositions runs once per pile.
                For Each S As MOD_PileClass.Pile In foundation(n).Anchors3


                    S.MyPile.GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)

                    foundation(n).UpdateAllPlatePositions(True)
                Next

            Catch ex As Exception

            End Try


            Try
                numstr = foundation(n).Surcharges.Count - 1
                For i = 0 To numstr
                    foundation(n).Surcharges(i).ModifyUnits(MyUnit, ModifyValues)
                Next

            Catch ex As Exception

            End Try

            Try
                numstr = foundation(n).LineLoads.Count - 1
                For i = 0 To numstr
                    ModifyUnits_LineLoads(foundation(n).LineLoads(i), MyUnit, ModifyValues, foundation(n))

                Next
            Catch ex As Exception

            End Try


            Try
                FlowBoundaryHelpers.ModifyUnits_GroundWater(foundation(n).Water(), MyUnit, ModifyValues, foundation(n))
            Catch ex As Exception

            End Try

            Try
                If foundation(n).AlternateSurfaceLines IsNot Nothing Then
                    numstr = foundation(n).AlternateSurfaceLines.Count - 1
                    For i = 0 To numstr

                        foundation(n).AlternateSurfaceLines(i).ModifyUnits(MyUnit, ModifyValues)
                    Next
                End If

            Catch ex As Exception

            End Try

            'update flownets
            Dim nstages = foundation(n).Stages.Count - 1


            For ns = 0 To nstages
                ' Only stages that are both checked and calculated have their ReferenceFactors
                ' converted. Other stages keep theirs as they were.
                If foundation(n).Stages(ns).ck = True And foundation(n).Stages(ns).IsCalculated = True Then

                    Try

                        ModifyUnits_FlowNet(foundation(n).Stages(ns).ReferenceFactors, MyUnit, ModifyValues)


                    Catch ex As Exception

                    End Try

                End If
            Next

            ' Every result is marked as not calculated, so the section and each stage must be
            ' recomputed in the new units. The stage loop runs to GetNumberOfStages inclusive.
            foundation(n).IsCalculated = False

            Dim nst = foundation(n).GetNumberOfStages()
            For i = 0 To nst
                foundation(n).Stages(i).IsCalculated = False

            Next

            ' The stored unit system is one-based: iu = 0 becomes 1 and iu = 1 becomes 2. A stored
            ' value of 2 or more takes the first branch of the ground profile defaults below.
            foundation(n).Geometry.UnitSystem = iu + 1
            foundation(n).ProjectInfo.UnitSystem = iu + 1

            If foundation(n).Geometry.UnitSystem >= 2 Then
                foundation(n).GroundProfile.Offset = BinaryResources.GetDouble(11)
                foundation(n).GroundProfile.Spacing = BinaryResources.GetDouble(9)
                foundation(n).GroundProfile.MinValue = BinaryResources.GetDouble(11)
                foundation(n).GroundProfile.MaxValue = BinaryResources.GetDouble(9)
            Else
                ' With a stored system of 1, Offset and MinValue are both 0.3, and Spacing and
                ' MaxValue share a second value.
                foundation(n).GroundProfile.Offset = 0.3
                foundation(n).GroundProfile.Spacing = BinaryResources.GetDouble(60)
                foundation(n).GroundProfile.MinValue = 0.3
                foundation(n).GroundProfile.MaxValue = BinaryResources.GetDouble(60)
            End If
            foundation(n).Geometry.UnitSystem = iu + 1


            ' Both extents are scaled before ResetProjectInfo. Geometry is then set from
            ' ProjectInfo, so the reads of Geometry further down see ProjectInfo's converted
            ' values.
            ModifyUnits_ProjectInfo(foundation(n).Geometry, MyUnit, ModifyValues)
            ModifyUnits_ProjectInfo(foundation(n).ProjectInfo, MyUnit, ModifyValues)

            ResetProjectInfo(foundation(n).Geometry, foundation(n).Geometry.UnitSystem)
            ResetProjectInfo(foundation(n).ProjectInfo, foundation(n).Geometry.UnitSystem)
            foundation(n).Geometry = foundation(n).ProjectInfo


            ' The ground profile bounds copy the converted extents, so these lines must stay after
            ' the conversion and reset above.
            foundation(n).GroundProfile.Xmin = foundation(n).ProjectInfo.Left
            foundation(n).GroundProfile.Xmax = foundation(n).ProjectInfo.Right
            foundation(n).GroundProfile.Ymax = foundation(n).ProjectInfo.Top
            foundation(n).GroundProfile.Ymin = foundation(n).ProjectInfo.Bottom

            foundation(n).GroundProfile.XLabel = "Wall Properties " & foundation(n).Geometry.Panel & "(midspan)"
            foundation(n).GroundProfile.YLabel = "Wall Properties " & foundation(n).Geometry.Panel & "(midspan)"

            ' Stages are read again and rechecked against the converted project info.
            stages = foundation(n).Stages()
            Recheck_StagesDeepFND(stages, foundation(n).ProjectInfo, foundation(n), CountryLookup.Project3D)


            ' Every foundation takes its global defaults from foundation(0).Geometry. For n above
            ' 0, that entry was already converted in the first pass.
            SetDefaultGlobal(foundation(n).GroundProfile, foundation(0).Geometry)

            Try
                If foundation(n).SurfaceLines IsNot Nothing Then
                    numstr = foundation(n).SurfaceLines.Count - 1
                    For i = 0 To numstr
                        foundation(n).SurfaceLines(i).ModifyUnits(MyUnit, ModifyValues)
                    Next
                End If

            Catch ex As Exception

            End Try


        Next


        ''Update the other forms with the new units
        ModifyUnits_Materials(CountryLookup.Project3D.Concrete, MyUnit, ModifyValues)
        ' Material sets belong to the whole project, so they are converted once, after all
        ' foundations.
        ModifyUnits_Materials(CountryLookup.Project3D.Steel, MyUnit, ModifyValues)
        ModifyUnits_Materials(CountryLookup.Project3D.RebarSteel, MyUnit, ModifyValues)
        ModifyUnits_Materials(CountryLookup.Project3D.SupplementaryMaterials, MyUnit, ModifyValues)
        ModifyUnits_Materials(CountryLookup.Project3D.StructuralMaterials, MyUnit, ModifyValues)


        ' The project's general info is taken from the first foundation, so foundation needs at
        ' least one entry here.
        CountryLookup.Project3D.GeneralInfo = foundation(0).ProjectInfo
        ResetProjectInfo(CountryLookup.GeneralInfo(), iu + 1)

        Try
            SptAnalysis.Analysis.ModifyUnits(MyUnit)

        Catch ex As Exception

        End Try

        Try
            If CountryLookup.Project3D.SptRecords IsNot Nothing Then
                numstr = CountryLookup.Project3D.SptRecords.Count - 1
                For i = 0 To numstr
                    CountryLookup.Project3D.SptRecords(i).ConvertUnits(MyUnit, ModifyValues)
                Next
            End If
        Catch ex As Exception

        End Try

        Dim j As Integer
        Dim ubound As Integer

        Try
            ' Each record array is checked for Nothing before its upper bound is read.
            If CountryLookup.LoadTestRecords() IsNot Nothing Then
                ubound = CountryLookup.LoadTestRecords.GetUpperBound(0)
                For j = 0 To ubound
                    CountryLookup.LoadTestRecords(j).ModifyUnits(MyUnit, ModifyValues)
                Next
            End If
        Catch ex As Exception

        End Try

        Try
            If CountryLookup.LoadTestRecordsLat() IsNot Nothing Then
                ubound = CountryLookup.LoadTestRecordsLat.GetUpperBound(0)
                For j = 0 To ubound
                    CountryLookup.LoadTestRecordsLat(j).ModifyUnits(MyUnit, ModifyValues)
                Next
            End If
        Catch ex As Exception

        End Try

        Try
            If CodeTables.TorqueFactorProfiles IsNot Nothing Then
                ubound = CodeTables.TorqueFactorProfiles.GetUpperBound(0)
                For j = 0 To ubound
                    CodeTables.TorqueFactorProfiles(j).ModifyUnits(MyUnit, ModifyValues)
                Next
            End If
        Catch ex As Exception

        End Try


        ' ans stays False when InformUser is False, so without a prompt no wall value is changed.
        Dim ans As Boolean = False
        Dim mystr As String


        ' The two branches are exclusive. Converting to iu = 0 takes the first, and converting
        ' from 0 to any system above 0 takes the second. A change between two systems above 0
        ' prompts nothing.
        If iu = 0 Then
            'construct message string"
            mystr = "Would you like to recode the units to British?"

            If InformUser Then
                If MsgBox(mystr, vbYesNo, "CRACK WIDTH MODIFICATION") = vbYes Then
                    ans = True
                Else
                    ans = False
                End If
            End If

            If ans = True Then
                'loop through walls in each foundation and modify their crack width
                For n = 0 To foundation.GetUpperBound(0)
                    ' The wall loop runs to GetNumberOfWalls inclusive.
                    For workingWall As Integer = 0 To foundation(n).GetNumberOfWalls

                        foundation(n).Walls(workingWall).GroundWater.Height = BinaryResources.GetDouble(1737)


                    Next
                Next

            End If

        ElseIf iu0 = 0 And iu >= 1 Then
            'construct message string"
            mystr = "Would you like to scale the onvenctional material design Crack width to 0.3 mm? " &
                    "You can always modify it if this value is not representative of your case."

            If InformUser Then
                If MsgBox(mystr, vbYesNo, "CRACK WIDTH MODIFICATION") = vbYes Then
                    ans = True
                Else
                    ans = False
                End If
            End If

            If ans = True Then


                'loop through walls in each foundation and modify their crack width
                For n = 0 To foundation.GetUpperBound(0)
                    For workingWall As Integer = 0 To foundation(n).GetNumberOfWalls
                        ' The 0.3 value is scaled by the ratio of the Gravity entries for system 1
                        ' and system iu. With iu = 1 the ratio is 1 and the height is exactly 0.3.
                        foundation(n).Walls(workingWall).GroundWater.Height = 0.3 * MaterialTable(1).Gravity / MaterialTable(iu).Gravity
                    Next
                Next

            End If

        End If


        ' These two loops have no Try, so an exception from a geotextile or stone column reaches
        ' the caller.
        For Each gte In CountryLookup.Project3D.GeoTextiles
            gte.ModifyUnits_Geotextile(MyUnit, ModifyValues)
        Next


        For Each SC In CountryLookup.Project3D.StoneColumnSections
            SC.ModifyUnits(MyUnit, ModifyValues)
        Next
    End Sub

    ''' <summary>
    ''' Scales each tieback property in place by the factor for its kind of quantity. When
    ''' ModifyValues is set, it then rounds each one to the decimal count UnitConversion holds for
    ''' that kind.
    ''' </summary>
    Public Sub ModifyUnits_Tieback(ByRef tie As Calculations.Tieback, myunit As UnitConversion, ModifyValues As Boolean)


        With tie

            .Dfix *= myunit.Dx
            .Dinternal *= myunit.Dx
            .Dstrand *= myunit.Dx
            .Afree *= myunit.CrossSectionArea
            .Astrand *= myunit.CrossSectionArea
            .Afix *= myunit.CrossSectionArea
            ' Ixx takes the fourth power of the length factor Dx, so with Dx = 10 Ixx grows by
            ' 10,000.
            .Ixx *= myunit.Dx ^ 4
            .Sxx *= myunit.EnergyFactor
            .Efix *= myunit.E
            .Efree *= myunit.E
            .ConcreteStrength *= myunit.DensityFactor
            .YieldStrength *= myunit.DensityFactor
            .Pressure *= myunit.PressureRatio
            .Clim1 *= myunit.SectionModulus
            .Clim2 *= myunit.SectionModulus
            .Fall *= myunit.PoissonRatio
            .FallGEO *= myunit.PoissonRatio
            .Fmax *= myunit.PoissonRatio
            .FmaxGEO *= myunit.PoissonRatio

            If ModifyValues Then
                .Dfix = Math.Round(.Dfix, myunit.i)
                .Dinternal = Math.Round(.Dinternal, myunit.i)
                .Dstrand = Math.Round(.Dstrand, myunit.i)
                ' Afree keeps two more decimals than the other two areas. Pressure rounds to a
                ' fixed 2 decimals whatever the unit.
                .Afree = Math.Round(.Afree, myunit.m + 2)
                .Astrand = Math.Round(.Astrand, myunit.m)
                .Afix = Math.Round(.Afix, myunit.m)
                .Ixx = Math.Round(.Ixx, myunit.r + 2)
                .Sxx = Math.Round(.Sxx, myunit.Code11 + 2)
                .Efix = Math.Round(.Efix, myunit.ModulusDigits)
                .Efree = Math.Round(.Efree, myunit.ModulusDigits)
                .ConcreteStrength = Math.Round(.ConcreteStrength, myunit.n)
                .YieldStrength = Math.Round(.YieldStrength, myunit.n)
                .Pressure = Math.Round(.Pressure, 2)
                .Clim1 = Math.Round(.Clim1, myunit.o)
                .Clim2 = Math.Round(.Clim2, myunit.o)
                .Fall = Math.Round(.Fall, myunit.rF)
                .FallGEO = Math.Round(.FallGEO, myunit.rF)
                .Fmax = Math.Round(.Fmax, myunit.rF)
                .FmaxGEO = Math.Round(.FmaxGEO, myunit.rF)
            End If

        End With


    End Sub

    ''' <summary>
    ''' Each load array is indexed 0 To GetNumberOfStages, so PxLoads, PzLoads and ZPositions each
    ''' need that many entries plus one.
    ''' </summary>
    Public Sub ModifyUnits_LineLoads(ByRef wl As LineLoads.LineLoad, myunit As UnitConversion, ModifyValues As Boolean, ByRef foundation As SummaryTableBuilder.DesignSection)
        Dim nstg As Integer
        Dim j As Integer
        nstg = foundation.GetNumberOfStages

        With wl

            For j = 0 To nstg

                ' Loads are per unit length, so the PoissonRatio factor is divided by L. With
                ' PoissonRatio = 4 and L = 2, each load doubles.
                .PxLoads(j) *= (myunit.PoissonRatio / myunit.L)
                .PzLoads(j) *= (myunit.PoissonRatio / myunit.L)
                .ZPositions(j) *= (myunit.L)
            Next
            .XPosition *= (myunit.L)


            If ModifyValues Then
                For j = 0 To nstg

                    .PxLoads(j) = Math.Round(.PxLoads(j), 2)
                    .PzLoads(j) = Math.Round(.PzLoads(j), 2)
                    ' Stage positions keep one more decimal than XPosition.
                    .ZPositions(j) = Math.Round(.ZPositions(j), myunit.h + 1)
                Next
                .XPosition = Math.Round(.XPosition, myunit.h)

            End If

        End With
    End Sub


    ''' <summary>
    ''' Moves the boring's coordinates and layer elevations by the length factor. When ModifyValues
    ''' is set, it rounds them to a fixed 2 decimals.
    ''' </summary>
    Public Sub ModifyUnits_Layers(ByRef BR As BoringHelpers.Boring, ByVal myunit As UnitConversion, ModifyValues As Boolean)

        Dim numb As Integer
        Dim i As Integer

        numb = BR.Nlayers()

        BR.X *= myunit.L
        BR.Y *= myunit.L
        BR.Z *= myunit.L

        ' Layers are indexed from 1 to Nlayers, so entry 0 is not scaled here.
        For i = 1 To numb
            BR.Layers(i).EL *= myunit.L
        Next

        If ModifyValues Then

            For i = 1 To numb
                BR.Layers(i).EL = Math.Round(BR.EL(i), 2)
            Next
            BR.X = Math.Round(BR.X, 2)
            BR.Y = Math.Round(BR.Y, 2)
            BR.Z = Math.Round(BR.Z, 2)
        End If

    End Sub


    ''' <summary>
    ''' Scales every node of the two-dimensional grid in place, with both dimensions running from 0
    ''' to their upper bound.
    ''' </summary>
    Public Sub ModifyUnits_FlowNet(ByRef fna As FlowBoundaryHelpers.FlowNode(,), ByVal myunit As UnitConversion, ModifyValues As Boolean)

        Dim numbN As Integer
        Dim numbA As Integer

        Dim i As Integer
        Dim j As Integer

        numbN = UBound(fna, 1)
        numbA = UBound(fna, 2)

        For i = 0 To numbN
            For j = 0 To numbA

                fna(i, j).H *= myunit.L
                fna(i, j).Cohesion *= myunit.L
                fna(i, j).Azimuth *= myunit.L
                fna(i, j).Cross *= myunit.SectionModulus
                fna(i, j).kx *= myunit.Dx
                fna(i, j).ky *= myunit.Dx
                ' X and Y are scaled here but left unrounded below, unlike the other node values.
                fna(i, j).X *= myunit.L
                fna(i, j).Y *= myunit.L

            Next
        Next

        If ModifyValues Then

            For i = 0 To numbN
                For j = 0 To numbA
                    fna(i, j).H = Math.Round(fna(i, j).H, myunit.h)
                    fna(i, j).Cohesion = Math.Round(fna(i, j).Cohesion, myunit.h)
                    fna(i, j).Azimuth = Math.Round(fna(i, j).Azimuth, myunit.h)
                    fna(i, j).Cross = Math.Round(fna(i, j).Cross, myunit.o)
                    fna(i, j).kx = Math.Round(fna(i, j).kx, 20)
                    fna(i, j).ky = Math.Round(fna(i, j).ky, 20)
                Next
            Next


        End If


    End Sub

#End Region

#Region "UNITWORKS"
    ''' <summary>
    ''' Scales the four extents by the length factor and rounds them to a fixed 2 decimals when
    ''' ModifyValues is set. ModifyUnitsNew calls it on both Geometry and ProjectInfo of each
    ''' foundation before ResetProjectInfo.
    ''' </summary>
    Public Sub ModifyUnits_ProjectInfo(ByRef prf As ProjectInfoHelper.ProjectInfo2, ByVal myunit As UnitConversion, ModifyValues As Boolean)
        With prf

            .Left *= myunit.L
            .Right *= myunit.L
            .Top *= myunit.L
            .Bottom *= myunit.L

            If ModifyValues Then
                .Left = Math.Round(.Left, 2)
                .Right = Math.Round(.Right, 2)
                .Top = Math.Round(.Top, 2)
                .Bottom = Math.Round(.Bottom, 2)

            End If

        End With
    End Sub
#End Region


End Module
