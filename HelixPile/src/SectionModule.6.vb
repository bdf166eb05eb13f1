Partial Module SectionModule

    Partial Public Class ConcreteSection
        'must be consistent with those defined in clsMaterialSectionManager.mgr_sections
        'any changes here must be synchronized there


        '----------------
        ' I section properties
        '----------------------
        'T-section properties
        '--------------------

        'Concrete section properties

        '-------------------------------------

        'define parameters to be used for axial forces
        'define parects position

        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Each stored quantity is multiplied in place by the factor in U for its dimension.
            ' The modulus takes U.E, both inertias take U.SecondMoment, the area takes
            ' U.CrossSectionArea, and every plate size, spacing or diameter takes U.D, so a new
            ' field must be paired with the factor of its own dimension.
            ElasticModulus *= U.E
            MomentOfInertiaX *= U.SecondMoment
            InertiaY *= U.SecondMoment
            Area *= U.CrossSectionArea
            FlangeThickness *= U.D 'flange
            WebThickness *= U.D 'web
            FlangeWidth *= U.D
            Height *= U.D
            Tsection_RBspace *= U.D
            Dinside *= U.D
            ' Rounding runs only when DoRound is set and only after scaling, each kind of value
            ' with its own digit count from U, so a rounded value may not come back exactly when
            ' converted the other way.
            If DoRound Then
                ElasticModulus = Math.Round(ElasticModulus, U.ModulusDigits)
                MomentOfInertiaX = Math.Round(MomentOfInertiaX, U.r)
                InertiaY = Math.Round(InertiaY, U.r)
                Area = Math.Round(Area, U.m)
                FlangeThickness = Math.Round(FlangeThickness, U.h)
                WebThickness = Math.Round(WebThickness, U.h)
                FlangeWidth = Math.Round(FlangeWidth, U.h)
                ' For example, if U.D were 1000, a Height of 0.386 would become 386 here and then
                ' be rounded to U.h decimal places.
                Height = Math.Round(Height, U.h)
                Tsection_RBspace = Math.Round(Tsection_RBspace, U.h)
                Dinside = Math.Round(Dinside, U.h)
            End If
            ' The T-section side bar goes through the shared rebar routine in SlabDesign, with the
            ' same factors and rounding flag as the section.
            SlabDesign.ModifyUnits_Rebar(Tsection_RBside, U, DoRound)
            ' RSbot, RStop, RSleft and RSright are arrays, so these calls resolve to the array
            ' overload below, which leaves a Nothing array alone and converts each group it holds.
            ModifyUnits_ReinforcementSet(RSbot, U, DoRound)
            ModifyUnits_ReinforcementSet(RStop, U, DoRound)
            ModifyUnits_ReinforcementSet(RSleft, U, DoRound)
            ModifyUnits_ReinforcementSet(RSright, U, DoRound)
            ' Unit weight takes a derived factor, the U.PoissonRatio factor divided by the U.L
            ' factor; with factors 10 and 2 the weight is multiplied by 5. This is Double
            ' arithmetic, so a zero U.L gives infinity or NaN rather than an exception.
            Weight *= U.PoissonRatio / U.L 'unit weight
            ' Strengths, forces and the moment below are scaled but never rounded here, whatever
            ' DoRound says.
            ConcreteStrength *= U.DensityFactor
            ConcreteDesignStrength *= U.DensityFactor
            SteelYieldStrength *= U.DensityFactor
            DesignSteelYield *= U.DensityFactor
            Fall *= U.PoissonRatio
            Fmax *= U.PoissonRatio
            Mmax *= U.Moment

            ' Shear reinforcement follows the same pattern as the longitudinal bars: the bar goes
            ' through the shared rebar routine, then its spacings take the length factor.
            SlabDesign.ModifyUnits_Rebar(ShearRebar, U, DoRound)
            ShearSpacingVertical *= U.D
            ShearSpacingHorizontal *= U.D
            ' The critical and general shear spacings are scaled like the vertical and horizontal
            ' ones but are left unrounded even when DoRound is set.
            Sv_crit *= U.D
            Sh_crit *= U.D
            Shear_Spacing *= U.D
            Shear_Spacing_Critical *= U.D
            If DoRound Then
                ShearSpacingVertical = Math.Round(ShearSpacingVertical, U.h)
                ShearSpacingHorizontal = Math.Round(ShearSpacingHorizontal, U.h)
            End If
            ' Both arrays are converted element by element by UnitConversions. Each call passes
            ' its own pair of values from U together with the section's rounding flag.
            UnitConversions.UnitsConvertArray(AxialLoads, U.Moment, U.q, DoRound)
            UnitConversions.UnitsConvertArray(BarDiametersY, U.PoissonRatio, U.rF, DoRound)
            AxialLoad *= U.PoissonRatio
            AxialOffset *= U.PoissonRatio

            'user rebars
            Dim i As Integer
            ' UserRebars may be Nothing, and then it is skipped. An empty list passes the check,
            ' but the loop then runs from 0 to -1 and does nothing.
            If UserRebars IsNot Nothing Then
                For i = 0 To UserRebars.Count - 1
                    SlabDesign.ModifyUnits_Rebar(UserRebars(i).Bar, U, DoRound)
                    UserRebars(i).Radius *= U.D
                    UserRebars(i).Cover *= U.D
                    ' The flag survives a numeric round trip. CInt(True) is -1, so True stays True
                    ' for any nonzero U.D, and False gives 0 and stays False; only a U.D of zero
                    ' would turn True into False.
                    UserRebars(i).cIsToOuter = (CInt(UserRebars(i).cIsToOuter) * U.D <> 0)
                    ' Both endpoints of each user bar are coordinates, so all four take the length
                    ' factor. Unlike Radius and Cover above, they are not rounded here.
                    UserRebars(i).X1 *= U.D
                    UserRebars(i).X2 *= U.D
                    UserRebars(i).Y1 *= U.D
                    UserRebars(i).Y2 *= U.D
                Next
            End If
            Dim j As Integer
            ' Steel beams are skipped when the collection is Nothing or empty. Otherwise each
            ' positioned beam is converted by ModifyUnits_SteelPositioned, which handles both its
            ' placement and its steel section.
            If SteelBeams IsNot Nothing Then
                If SteelBeams.Count > 0 Then
                    For j = 0 To SteelBeams.Count - 1
                        ModifyUnits_SteelPositioned(SteelBeams(j), U, DoRound)
                    Next
                End If
            End If
            ' The prestress data converts itself last, with the same factors and rounding flag as
            ' the rest of the section.
            Prestress.ModifyUnits(U, DoRound)
        End Sub

        ''' <summary>
        ''' Converts one bar group in place. The bar goes through SlabDesign; the steel area takes
        ''' the area factor and the centre coordinate and spacing take the length factor. Rounding
        ''' uses the same digit counts the section uses for areas (U.m) and lengths (U.h).
        ''' </summary>
        Public Sub ModifyUnits_ReinforcementSet(ByRef RS As RebarGroup, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            SlabDesign.ModifyUnits_Rebar(RS.Bar, U, DoRound)
            RS.SteelArea *= U.CrossSectionArea
            RS.CentreCoord *= U.D
            RS.Space *= U.D
            If DoRound Then
                RS.SteelArea = Math.Round(RS.SteelArea, U.m)
                RS.CentreCoord = Math.Round(RS.CentreCoord, U.h)
                RS.Space = Math.Round(RS.Space, U.h)
            End If

        End Sub
        ''' <summary>
        ''' A Nothing array is left untouched, and an empty one has upper bound -1, so the loop body
        ''' never runs. Each element is passed ByRef to the single-group overload, so the conversion
        ''' lands in the array itself.
        ''' </summary>
        Public Sub ModifyUnits_ReinforcementSet(ByRef RS As RebarGroup(), ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If RS Is Nothing Then Exit Sub
            Dim j As Integer
            For j = 0 To RS.GetUpperBound(0)
                ModifyUnits_ReinforcementSet(RS(j), U, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' Converts a positioned steel beam. Its centroid coordinates are lengths, scaled by U.D
        ''' and rounded to U.h places when DoRound is set, and its steel section is handed to
        ''' SteelBeamXml with the same arguments.
        ''' </summary>
        Public Sub ModifyUnits_SteelPositioned(ByRef Beam As PositionedSteelBeam, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Beam.CentroidX *= U.D
            Beam.CentroidY *= U.D
            If DoRound Then
                Beam.CentroidX = Math.Round(Beam.CentroidX, U.h)
                Beam.CentroidY = Math.Round(Beam.CentroidY, U.h)
            End If
            SteelBeamXml.ModifyUnits_SteelBeam(Beam.SteelSection, U, DoRound)

        End Sub

        ''' <summary>
        ''' Builds four fresh default beam sections, replacing whatever array the caller passed,
        ''' because ReDim without Preserve discards the old contents. Material values are copied
        ''' from ConcMat and RebarMat at the indices set below, so ConcMat must hold an element 0
        ''' and RebarMat an element 2 when this runs.
        ''' </summary>
        Public Sub SetDefaultConcreteSections_for_Beams(ByRef Sections As ConcreteSection(), ByRef ConcMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material())
            ReDim Sections(3)
            Dim i As Integer
            ' Every slot is first created with the same constructor argument and RebarMatIndex 1.
            ' Each shape block below then overwrites most fields, including RebarMatIndex, which
            ' every block sets to 2.
            For i = 0 To 3
                Sections(i) = New ConcreteSection(ConcreteSection.ClearanceTypeFixed)
                Sections(i).RebarMatIndex = 1
            Next
            'case of circular section
            Sections(ConcreteSection.ClearanceTypeFixed).Name = "circular"
            ' The circular and rectangular slots are addressed through ClearanceTypeFixed and
            ' ClearanceTypeVariable, while square and T use the literals 2 and 3. Those two
            ' constants must therefore name distinct slots other than 2 and 3, or a later block
            ' would overwrite an earlier one.
            Sections(ConcreteSection.ClearanceTypeFixed).Type = ConcreteSection.ClearanceTypeFixed
            Sections(ConcreteSection.ClearanceTypeFixed).IsEnabled = 1
            Sections(ConcreteSection.ClearanceTypeFixed).IsFlipped = 0
            Sections(ConcreteSection.ClearanceTypeFixed).ConcMatIndex = 0
            Sections(ConcreteSection.ClearanceTypeFixed).RebarMatIndex = 2
            ' The modulus and, further down, the compressive strength are read from ConcMat at
            ' ConcMatIndex, which is set to 0 just above. Moving the index assignment below these
            ' reads would make them use the constructor's index instead.
            Sections(ConcreteSection.ClearanceTypeFixed).ElasticModulus = ConcMat(Sections(ConcreteSection.ClearanceTypeFixed).ConcMatIndex).ElasticModulus 'E
            Sections(ConcreteSection.ClearanceTypeFixed).MomentOfInertiaX = 0
            Sections(ConcreteSection.ClearanceTypeFixed).InertiaY = 0
            Sections(ConcreteSection.ClearanceTypeFixed).FlangeThickness = 0
            Sections(ConcreteSection.ClearanceTypeFixed).WebThickness = 0.00391
            Sections(ConcreteSection.ClearanceTypeFixed).FlangeWidth = 0
            Sections(ConcreteSection.ClearanceTypeFixed).WebThickness = 0
            Sections(ConcreteSection.ClearanceTypeFixed).Height = 0.386
            ' The circular default is the only shape with a nonzero Area and nonzero vertical,
            ' horizontal and critical shear spacings. The other three shapes leave Area and those
            ' four spacings at 0.
            Sections(ConcreteSection.ClearanceTypeFixed).Area = 0.073812
            Sections(ConcreteSection.ClearanceTypeFixed).Position = 0
            Sections(ConcreteSection.ClearanceTypeFixed).reinf_pos = 0
            ' Each face gets a one-element group array whose group is created before its
            ' CentreCoord is set to 60. Top and bottom take CircularDivisor as Position2 and the
            ' sides take 0, the same pattern every shape repeats.
            ReDim Sections(ConcreteSection.ClearanceTypeFixed).RStop(0)
            Sections(ConcreteSection.ClearanceTypeFixed).RStop(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeFixed).RStop(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeFixed).RSbot(0)
            Sections(ConcreteSection.ClearanceTypeFixed).RSbot(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeFixed).RSbot(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeFixed).RSleft(0)
            Sections(ConcreteSection.ClearanceTypeFixed).RSleft(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeFixed).RSleft(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeFixed).RSright(0)
            Sections(ConcreteSection.ClearanceTypeFixed).RSright(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeFixed).RSright(0).CentreCoord = 60
            Sections(ConcreteSection.ClearanceTypeFixed).RStop(0).Position2 = ConcreteSection.CircularDivisor
            Sections(ConcreteSection.ClearanceTypeFixed).RSbot(0).Position2 = ConcreteSection.CircularDivisor
            Sections(ConcreteSection.ClearanceTypeFixed).RSleft(0).Position2 = 0
            Sections(ConcreteSection.ClearanceTypeFixed).RSright(0).Position2 = 0
            ' These bar choices are provisional for top, bottom and shear, because the loop at the
            ' end of the method replaces them by key lookup. The left and right groups keep table
            ' entry 25.
            Sections(ConcreteSection.ClearanceTypeFixed).RStop(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeFixed).RSbot(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeFixed).RSleft(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeFixed).RSright(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeFixed).ShearRebar = New SlabDesign.Rebar
            Sections(ConcreteSection.ClearanceTypeFixed).ShearRebar = CountryLookup.Rebars(23)
            Sections(ConcreteSection.ClearanceTypeFixed).Position = 0
            Sections(ConcreteSection.ClearanceTypeFixed).reinf_pos = 0
            ' Reinforcement starts as undefined, with one layer mode and zero top and bottom layer
            ' counts, identical for all four shapes.
            Sections(ConcreteSection.ClearanceTypeFixed).ReinforcementIsDefined = 0
            Sections(ConcreteSection.ClearanceTypeFixed).UseMultipleLayers = 0
            Sections(ConcreteSection.ClearanceTypeFixed).nLtop = 0
            Sections(ConcreteSection.ClearanceTypeFixed).nLbot = 0
            ' Weight, the design strengths, the forces and the moment all start at 0. Only the
            ' specified concrete and steel strengths are taken from the materials.
            Sections(ConcreteSection.ClearanceTypeFixed).Weight = 0
            Sections(ConcreteSection.ClearanceTypeFixed).ConcreteStrength = ConcMat(Sections(ConcreteSection.ClearanceTypeFixed).ConcMatIndex).CompressiveStrength  'specified ultimate strength
            Sections(ConcreteSection.ClearanceTypeFixed).ConcreteDesignStrength = 0
            ' Yield strength is the first entry of the Stresses array of the rebar material at
            ' RebarMatIndex, which is 2 at this point.
            Sections(ConcreteSection.ClearanceTypeFixed).SteelYieldStrength = RebarMat(Sections(ConcreteSection.ClearanceTypeFixed).RebarMatIndex).Stresses(0)  'specified guaranteed yield strength
            Sections(ConcreteSection.ClearanceTypeFixed).DesignSteelYield = 0
            Sections(ConcreteSection.ClearanceTypeFixed).Fall = 0
            Sections(ConcreteSection.ClearanceTypeFixed).Fmax = 0
            Sections(ConcreteSection.ClearanceTypeFixed).Mmax = 0
            Sections(ConcreteSection.ClearanceTypeFixed).ShearSpacingVertical = 0.085
            Sections(ConcreteSection.ClearanceTypeFixed).ShearSpacingHorizontal = 0.085
            Sections(ConcreteSection.ClearanceTypeFixed).Sv_crit = 0.085
            Sections(ConcreteSection.ClearanceTypeFixed).Sh_crit = 0.085
            Sections(ConcreteSection.ClearanceTypeFixed).IsSpiral = 0
            Sections(ConcreteSection.ClearanceTypeFixed).N_stirrup_legs = ConcreteSection.CircularDivisor
            ' Theta 0.108, Alpha 1, N_stirrup_legs equal to CircularDivisor, and Shear_Spacing and
            ' Shear_Spacing_Critical of 0.085 are shared by all four default shapes.
            Sections(ConcreteSection.ClearanceTypeFixed).Theta = 0.108
            Sections(ConcreteSection.ClearanceTypeFixed).Alpha = 1
            Sections(ConcreteSection.ClearanceTypeFixed).TreatAsSlab = 0
            Sections(ConcreteSection.ClearanceTypeFixed).Shear_Spacing = 0.085
            Sections(ConcreteSection.ClearanceTypeFixed).Shear_Spacing_Critical = 0.085

            'case of rectangualr section
            Sections(ConcreteSection.ClearanceTypeVariable).Name = "rectangular"
            ' The rectangular, square and T blocks write their type codes as the literals 1, 2 and
            ' 3, whereas the circular block uses ClearanceTypeFixed for both its slot and its
            ' type.
            Sections(ConcreteSection.ClearanceTypeVariable).Type = 1
            Sections(ConcreteSection.ClearanceTypeVariable).IsEnabled = 1
            Sections(ConcreteSection.ClearanceTypeVariable).IsFlipped = 0
            Sections(ConcreteSection.ClearanceTypeVariable).ConcMatIndex = 0
            Sections(ConcreteSection.ClearanceTypeVariable).RebarMatIndex = 2
            Sections(ConcreteSection.ClearanceTypeVariable).ElasticModulus = ConcMat(Sections(ConcreteSection.ClearanceTypeVariable).ConcMatIndex).ElasticModulus 'E
            Sections(ConcreteSection.ClearanceTypeVariable).MomentOfInertiaX = 0
            Sections(ConcreteSection.ClearanceTypeVariable).InertiaY = 0
            Sections(ConcreteSection.ClearanceTypeVariable).FlangeThickness = 0.09
            Sections(ConcreteSection.ClearanceTypeVariable).WebThickness = 0.00391
            Sections(ConcreteSection.ClearanceTypeVariable).FlangeWidth = 0.08
            Sections(ConcreteSection.ClearanceTypeVariable).WebThickness = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Height = 0.386
            Sections(ConcreteSection.ClearanceTypeVariable).Area = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Position = 0
            Sections(ConcreteSection.ClearanceTypeVariable).reinf_pos = 0
            ReDim Sections(ConcreteSection.ClearanceTypeVariable).RStop(0)
            Sections(ConcreteSection.ClearanceTypeVariable).RStop(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeVariable).RStop(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeVariable).RSbot(0)
            Sections(ConcreteSection.ClearanceTypeVariable).RSbot(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeVariable).RSbot(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeVariable).RSleft(0)
            Sections(ConcreteSection.ClearanceTypeVariable).RSleft(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeVariable).RSleft(0).CentreCoord = 60
            ReDim Sections(ConcreteSection.ClearanceTypeVariable).RSright(0)
            Sections(ConcreteSection.ClearanceTypeVariable).RSright(0) = New RebarGroup
            Sections(ConcreteSection.ClearanceTypeVariable).RSright(0).CentreCoord = 60
            Sections(ConcreteSection.ClearanceTypeVariable).RStop(0).Position2 = ConcreteSection.CircularDivisor
            Sections(ConcreteSection.ClearanceTypeVariable).RSbot(0).Position2 = ConcreteSection.CircularDivisor
            Sections(ConcreteSection.ClearanceTypeVariable).RSleft(0).Position2 = 0
            Sections(ConcreteSection.ClearanceTypeVariable).RSright(0).Position2 = 0
            Sections(ConcreteSection.ClearanceTypeVariable).RStop(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeVariable).RSbot(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeVariable).RSleft(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeVariable).RSright(0).Bar = CountryLookup.Rebars(25)
            Sections(ConcreteSection.ClearanceTypeVariable).ShearRebar = New SlabDesign.Rebar
            Sections(ConcreteSection.ClearanceTypeVariable).ShearRebar = CountryLookup.Rebars(23)
            Sections(ConcreteSection.ClearanceTypeVariable).Position = 0
            Sections(ConcreteSection.ClearanceTypeVariable).reinf_pos = 0
            Sections(ConcreteSection.ClearanceTypeVariable).ReinforcementIsDefined = 0
            Sections(ConcreteSection.ClearanceTypeVariable).UseMultipleLayers = 0
            Sections(ConcreteSection.ClearanceTypeVariable).nLtop = 0
            Sections(ConcreteSection.ClearanceTypeVariable).nLbot = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Weight = 0
            Sections(ConcreteSection.ClearanceTypeVariable).ConcreteStrength = ConcMat(Sections(ConcreteSection.ClearanceTypeVariable).ConcMatIndex).CompressiveStrength  'specified ultimate strength
            Sections(ConcreteSection.ClearanceTypeVariable).ConcreteDesignStrength = 0
            Sections(ConcreteSection.ClearanceTypeVariable).SteelYieldStrength = RebarMat(Sections(ConcreteSection.ClearanceTypeVariable).RebarMatIndex).Stresses(0)  'specified guaranteed yield strength
            Sections(ConcreteSection.ClearanceTypeVariable).DesignSteelYield = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Fall = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Fmax = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Mmax = 0
            Sections(ConcreteSection.ClearanceTypeVariable).ShearSpacingVertical = 0
            Sections(ConcreteSection.ClearanceTypeVariable).ShearSpacingHorizontal = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Sv_crit = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Sh_crit = 0
            Sections(ConcreteSection.ClearanceTypeVariable).IsSpiral = 0
            Sections(ConcreteSection.ClearanceTypeVariable).N_stirrup_legs = ConcreteSection.CircularDivisor
            Sections(ConcreteSection.ClearanceTypeVariable).Theta = 0.108
            Sections(ConcreteSection.ClearanceTypeVariable).Alpha = 1
            Sections(ConcreteSection.ClearanceTypeVariable).TreatAsSlab = 0
            Sections(ConcreteSection.ClearanceTypeVariable).Shear_Spacing = 0.085
            Sections(ConcreteSection.ClearanceTypeVariable).Shear_Spacing_Critical = 0.085

            'lcase of square section
            Sections(2).Name = "square"
            ' The square default matches the rectangular one in every field except its name, its
            ' type code and FlangeWidth, which here takes the 0.00391 value.
            Sections(2).Type = 2
            Sections(2).IsEnabled = 1
            Sections(2).IsFlipped = 0
            Sections(2).ConcMatIndex = 0
            Sections(2).RebarMatIndex = 2
            Sections(2).ElasticModulus = ConcMat(Sections(2).ConcMatIndex).ElasticModulus 'E
            Sections(2).MomentOfInertiaX = 0
            Sections(2).InertiaY = 0
            Sections(2).FlangeThickness = 0.09
            Sections(2).WebThickness = 0.00391
            Sections(2).FlangeWidth = 0.00391
            Sections(2).WebThickness = 0
            Sections(2).Height = 0.386
            Sections(2).Area = 0
            Sections(2).Position = 0
            Sections(2).reinf_pos = 0
            ReDim Sections(2).RStop(0)
            Sections(2).RStop(0) = New RebarGroup
            Sections(2).RStop(0).CentreCoord = 60
            ReDim Sections(2).RSbot(0)
            Sections(2).RSbot(0) = New RebarGroup
            Sections(2).RSbot(0).CentreCoord = 60
            ReDim Sections(2).RSleft(0)
            Sections(2).RSleft(0) = New RebarGroup
            Sections(2).RSleft(0).CentreCoord = 60
            ReDim Sections(2).RSright(0)
            Sections(2).RSright(0) = New RebarGroup
            Sections(2).RSright(0).CentreCoord = 60
            Sections(2).RStop(0).Position2 = ConcreteSection.CircularDivisor
            Sections(2).RSbot(0).Position2 = ConcreteSection.CircularDivisor
            Sections(2).RSleft(0).Position2 = 0
            Sections(2).RSright(0).Position2 = 0
            Sections(2).RStop(0).Bar = CountryLookup.Rebars(25)
            Sections(2).RSbot(0).Bar = CountryLookup.Rebars(25)
            Sections(2).RSleft(0).Bar = CountryLookup.Rebars(25)
            Sections(2).RSright(0).Bar = CountryLookup.Rebars(25)
            Sections(2).ShearRebar = New SlabDesign.Rebar
            Sections(2).ShearRebar = CountryLookup.Rebars(23)
            Sections(2).Position = 0
            Sections(2).reinf_pos = 0
            Sections(2).ReinforcementIsDefined = 0
            Sections(2).UseMultipleLayers = 0
            Sections(2).nLtop = 0
            Sections(2).nLbot = 0
            Sections(2).Weight = 0
            Sections(2).ConcreteStrength = ConcMat(Sections(2).ConcMatIndex).CompressiveStrength  'specified ultimate strength
            Sections(2).ConcreteDesignStrength = 0
            Sections(2).SteelYieldStrength = RebarMat(Sections(2).RebarMatIndex).Stresses(0)  'specified guaranteed yield strength
            Sections(2).DesignSteelYield = 0
            Sections(2).Fall = 0
            Sections(2).Fmax = 0
            Sections(2).Mmax = 0
            Sections(2).ShearSpacingVertical = 0
            Sections(2).ShearSpacingHorizontal = 0
            Sections(2).Sv_crit = 0
            Sections(2).Sh_crit = 0
            Sections(2).IsSpiral = 0
            Sections(2).N_stirrup_legs = ConcreteSection.CircularDivisor
            Sections(2).Theta = 0.108
            Sections(2).Alpha = 1
            Sections(2).TreatAsSlab = 0
            Sections(2).Shear_Spacing = 0.085
            Sections(2).Shear_Spacing_Critical = 0.085
            'case of T-section
            Sections(3).Name = "T"
            ' The T default repeats the rectangular geometry values under its own name and type
            ' code 3.
            Sections(3).Type = 3
            Sections(3).IsEnabled = 1
            Sections(3).IsFlipped = 0
            Sections(3).ConcMatIndex = 0
            Sections(3).RebarMatIndex = 2
            Sections(3).ElasticModulus = ConcMat(Sections(3).ConcMatIndex).ElasticModulus 'E
            Sections(3).MomentOfInertiaX = 0
            Sections(3).InertiaY = 0
            Sections(3).FlangeThickness = 0.09
            Sections(3).WebThickness = 0.00391
            Sections(3).FlangeWidth = 0.08
            Sections(3).WebThickness = 0
            Sections(3).Height = 0.386
            Sections(3).Area = 0
            Sections(3).Position = 0
            Sections(3).reinf_pos = 0
            ReDim Sections(3).RStop(0)
            Sections(3).RStop(0) = New RebarGroup
            Sections(3).RStop(0).CentreCoord = 60
            ReDim Sections(3).RSbot(0)
            Sections(3).RSbot(0) = New RebarGroup
            Sections(3).RSbot(0).CentreCoord = 60
            ReDim Sections(3).RSleft(0)
            Sections(3).RSleft(0).CentreCoord = 60
            ReDim Sections(3).RSright(0)
            Sections(3).RSright(0).CentreCoord = 60
            Sections(3).RStop(0).Position2 = ConcreteSection.CircularDivisor
            Sections(3).RSbot(0).Position2 = ConcreteSection.CircularDivisor
            Sections(3).RSleft(0).Position2 = 0
            Sections(3).RSright(0).Position2 = 0
            Sections(3).RStop(0).Bar = CountryLookup.Rebars(25)
            Sections(3).RSbot(0).Bar = CountryLookup.Rebars(25)
            Sections(3).RSleft(0).Bar = CountryLookup.Rebars(25)
            Sections(3).RSright(0).Bar = CountryLookup.Rebars(25)
            Sections(3).ShearRebar = New SlabDesign.Rebar
            Sections(3).ShearRebar = CountryLookup.Rebars(23)
            Sections(3).Position = 0
            Sections(3).reinf_pos = 0
            Sections(3).ReinforcementIsDefined = 0
            Sections(3).UseMultipleLayers = 0
            Sections(3).nLtop = 0
            Sections(3).nLbot = 0
            Sections(3).Weight = 0
            Sections(3).ConcreteStrength = ConcMat(Sections(3).ConcMatIndex).CompressiveStrength  'specified ultimate strength
            Sections(3).ConcreteDesignStrength = 0
            Sections(3).SteelYieldStrength = RebarMat(Sections(3).RebarMatIndex).Stresses(0)  'specified guaranteed yield strength
            Sections(3).DesignSteelYield = 0
            Sections(3).Fall = 0
            Sections(3).Fmax = 0
            Sections(3).Mmax = 0
            Sections(3).ShearSpacingVertical = 0
            Sections(3).ShearSpacingHorizontal = 0
            Sections(3).Sv_crit = 0
            Sections(3).Sh_crit = 0
            Sections(3).IsSpiral = 0
            Sections(3).N_stirrup_legs = ConcreteSection.CircularDivisor
            Sections(3).Theta = 0.108
            Sections(3).Alpha = 1
            Sections(3).TreatAsSlab = 0
            Sections(3).Shear_Spacing = 0.085
            Sections(3).Shear_Spacing_Critical = 0.085

            ' Two lookup keys are built, each a character read from BinaryResources followed by a
            ' fixed name, one for longitudinal bars and one for transverse bars.
            Dim ee As String = Chr(BinaryResources.GetInt(421)) & "longitudinal_rebars"
            Dim ff As String = Chr(BinaryResources.GetInt(421)) & "transverse_rebars"
            ' This loop runs after all four blocks, so for every shape the top bar, the bottom bar
            ' and the shear bar become whatever SlabDesign.RebarFrom finds in the country rebar
            ' table for these keys. The side groups keep the bars assigned earlier.
            For i = 0 To Sections.GetUpperBound(0)
                Sections(i).RStop(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), ee)
                Sections(i).RSbot(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), ee)
                Sections(i).ShearRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), ff)
                ' The stored rebar material index is clamped to the last index of RebarMat. With
                ' three or more materials it stays 2; with fewer it falls to the upper bound.
                Sections(i).RebarMatIndex = Math.Min(2, RebarMat.GetUpperBound(0))
            Next
        End Sub
    End Class

End Module
