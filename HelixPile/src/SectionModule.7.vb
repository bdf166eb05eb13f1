Partial Module SectionModule
    Partial Class ConcreteSection



        Public Sub SetDefaultConcreteSections_for_Columns(ByRef Sections As ConcreteSection(), ByRef ConcreteLib As MaterialRoutines.Material(), ByRef steelLib As MaterialRoutines.Material())

            ' ReDim without Preserve discards whatever sections the caller passed in. Because
            ' Sections is ByRef, the caller's variable ends up holding this new array, and the
            ' defaults never merge with earlier data.
            ReDim Sections(BinaryResources.GetInt(3) - 1)
            ' Only the slots from the key 1 lookup to the key 0 lookup get a ConcreteSection. The
            ' With blocks and the closing loop dereference slots by index, so each slot they touch
            ' has to be created here first.
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Sections(i) = New ConcreteSection(BinaryResources.GetInt(0))
            Next


            ' Slot of the first default section. The second block addresses its slot through the
            ' key 0 lookup directly.
            Dim columnIndex As Integer = BinaryResources.GetInt(1)

            ' Every member access in this block applies to Sections(columnIndex). The second block
            ' below repeats the same sequence for another slot, with some different lookup keys.
            With Sections(columnIndex)
                .Name = ""
                .Type = BinaryResources.GetInt(1)
                .IsEnabled = BinaryResources.GetInt(1) <> 0

                .IsFlipped = BinaryResources.GetInt(0) <> 0

                ' Both material indexes must be set before the library reads below.
                ' ElasticModulus, ConcreteStrength and SteelYieldStrength are all taken from
                ' ConcreteLib and steelLib at these indexes, and an index outside a library raises
                ' IndexOutOfRangeException.
                .ConcMatIndex = BinaryResources.GetInt(1)
                .RebarMatIndex = BinaryResources.GetInt(1)

                ' Taken from the concrete library entry at call time rather than from the resource
                ' lookups.
                .ElasticModulus = ConcreteLib(.ConcMatIndex).ElasticModulus

                .MomentOfInertiaX = BinaryResources.GetDouble(8)
                .InertiaY = BinaryResources.GetDouble(8)
                .FlangeThickness = BinaryResources.GetDouble(8)

                .WebThickness = BinaryResources.GetDouble(8)

                .FlangeWidth = BinaryResources.GetDouble(98)
                ' This second assignment to WebThickness replaces the value written a few lines
                ' above, so only this lookup decides the default.
                .WebThickness = BinaryResources.GetDouble(8)
                .Height = BinaryResources.GetDouble(98)
                .Area = BinaryResources.GetDouble(1856)
                .Position = BinaryResources.GetInt(1)
                .reinf_pos = BinaryResources.GetInt(1)


                ' Each face array is resized without Preserve. One lookup key picks the slot for
                ' all four faces, so the top, bottom, left and right groups share the same index,
                ' which the closing loop reads again.
                ReDim .RStop(BinaryResources.GetInt(0) - 1)
                .RStop(BinaryResources.GetInt(1)) = New RebarGroup
                .RStop(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSbot(BinaryResources.GetInt(0) - 1)
                .RSbot(BinaryResources.GetInt(1)) = New RebarGroup
                .RSbot(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSleft(BinaryResources.GetInt(0) - 1)
                .RSleft(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSright(BinaryResources.GetInt(0) - 1)
                .RSright(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)

                .RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSleft(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSright(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)

                ' Face bars come from the country rebar table by a fixed index. The closing loop
                ' replaces the top and bottom bars again by name, so only the left and right bars
                ' keep this choice.
                .RStop(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSbot(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSleft(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSright(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))

                ' The new Rebar is replaced by the table entry on the next line, so only that
                ' entry is kept.
                .ShearRebar = New SlabDesign.Rebar
                .ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(23))

                ' Position and reinf_pos are written again, with the same lookup keys used before
                ' the bar setup.
                .Position = BinaryResources.GetInt(1)
                .reinf_pos = BinaryResources.GetInt(1)

                .ReinforcementIsDefined = BinaryResources.GetInt(1) <> 0
                .UseMultipleLayers = BinaryResources.GetInt(1) <> 0

                .nLtop = BinaryResources.GetInt(1)
                .nLbot = BinaryResources.GetInt(1)


                .Weight = BinaryResources.GetDouble(8)
                .ConcreteStrength = ConcreteLib(.ConcMatIndex).CompressiveStrength
                .ConcreteDesignStrength = BinaryResources.GetDouble(8)
                ' The yield strength is one entry of the chosen steel material's Stresses array,
                ' picked by the key 1 lookup. It therefore depends on RebarMatIndex as set above,
                ' not on the value the closing loop later clamps it to.
                .SteelYieldStrength = steelLib(.RebarMatIndex).Stresses(BinaryResources.GetInt(1))
                .DesignSteelYield = BinaryResources.GetDouble(8)
                .Fall = BinaryResources.GetDouble(8)
                .Fmax = BinaryResources.GetDouble(8)
                .Mmax = BinaryResources.GetDouble(8)

                .ShearSpacingVertical = BinaryResources.GetDouble(8)
                .ShearSpacingHorizontal = BinaryResources.GetDouble(8)
                .Sv_crit = BinaryResources.GetDouble(8)
                .Sh_crit = BinaryResources.GetDouble(8)

                .IsSpiral = BinaryResources.GetInt(1) <> 0

                ' Only this first section gets N_stirrup_legs. The second block leaves that field
                ' untouched.
                .N_stirrup_legs = BinaryResources.GetDouble(15)

                .TreatAsSlab = BinaryResources.GetInt(1) <> 0

                .Shear_Spacing = BinaryResources.GetDouble(85)
                .Shear_Spacing_Critical = BinaryResources.GetDouble(85)


            End With


            ' The key 0 lookup is the upper end of the creation loop, so this slot is one of the
            ' sections created above. Its Type comes from key 15, the value the closing loop tests
            ' before raising the top Position2.
            With Sections(BinaryResources.GetInt(0))
                .Name = ""
                .Type = BinaryResources.GetInt(15)
                .IsEnabled = BinaryResources.GetInt(1) <> 0

                .IsFlipped = BinaryResources.GetInt(0) <> 0
                .ConcMatIndex = BinaryResources.GetInt(1)
                .RebarMatIndex = BinaryResources.GetInt(1)

                .ElasticModulus = ConcreteLib(.ConcMatIndex).ElasticModulus

                .MomentOfInertiaX = BinaryResources.GetDouble(8)
                .InertiaY = BinaryResources.GetDouble(8)
                .FlangeThickness = BinaryResources.GetDouble(8)

                .WebThickness = BinaryResources.GetDouble(8)

                .FlangeWidth = BinaryResources.GetDouble(8)
                .WebThickness = BinaryResources.GetDouble(8)
                .Height = BinaryResources.GetDouble(359)
                .Area = BinaryResources.GetDouble(8)
                .Position = BinaryResources.GetInt(1)
                .reinf_pos = BinaryResources.GetInt(1)


                ReDim .RStop(BinaryResources.GetInt(0) - 1)
                .RStop(BinaryResources.GetInt(1)) = New RebarGroup
                .RStop(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSbot(BinaryResources.GetInt(0) - 1)
                .RSbot(BinaryResources.GetInt(1)) = New RebarGroup
                .RSbot(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSleft(BinaryResources.GetInt(0) - 1)
                .RSleft(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)
                ReDim .RSright(BinaryResources.GetInt(0) - 1)
                .RSright(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(60)

                .RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSleft(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
                .RSright(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)

                .RStop(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSbot(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSleft(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))
                .RSright(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(25))

                .ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(23))

                .Position = BinaryResources.GetInt(1)
                .reinf_pos = BinaryResources.GetInt(1)

                .ReinforcementIsDefined = BinaryResources.GetInt(1) <> 0
                .UseMultipleLayers = BinaryResources.GetInt(1) <> 0

                .nLtop = BinaryResources.GetInt(1)
                .nLbot = BinaryResources.GetInt(1)


                .Weight = BinaryResources.GetDouble(8)
                .ConcreteStrength = ConcreteLib(.ConcMatIndex).CompressiveStrength
                .ConcreteDesignStrength = BinaryResources.GetDouble(8)
                .SteelYieldStrength = steelLib(.RebarMatIndex).Stresses(BinaryResources.GetInt(1))
                .DesignSteelYield = BinaryResources.GetDouble(8)
                .Fall = BinaryResources.GetDouble(8)
                .Fmax = BinaryResources.GetDouble(8)
                .Mmax = BinaryResources.GetDouble(8)

                .ShearSpacingVertical = BinaryResources.GetDouble(8)
                .ShearSpacingHorizontal = BinaryResources.GetDouble(8)
                .Sv_crit = BinaryResources.GetDouble(8)
                .Sh_crit = BinaryResources.GetDouble(8)

                .IsSpiral = BinaryResources.GetInt(1) <> 0

                .TreatAsSlab = BinaryResources.GetInt(1) <> 0

                .Shear_Spacing = BinaryResources.GetDouble(85)
                .Shear_Spacing_Critical = BinaryResources.GetDouble(85)


            End With

            ' Two default bar names are built from one character code plus a numeric suffix.
            ' RebarFrom looks each name up in the country rebar table, so the suffixes decide
            ' which top, bottom and shear bars the closing loop installs.
            Dim tmp_Rebar As String = Chr(BinaryResources.GetInt(421)) + "65"
            Dim tmp_Rebar_Ring As String = Chr(BinaryResources.GetInt(421)) + "70"

            ' Walks every slot from the key 1 lookup up to the array's upper bound, so it also
            ' reaches slots the With blocks did not fill. The values it writes override those
            ' blocks.
            For i As Integer = BinaryResources.GetInt(1) To Sections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Sections(i).RStop(BinaryResources.GetInt(1)).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), tmp_Rebar)
                Sections(i).RSbot(BinaryResources.GetInt(1)).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), tmp_Rebar)
                Sections(i).ShearRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), tmp_Rebar_Ring)

                ' Top and bottom Position2 are reset to the key 11 value for every section,
                ' replacing what the With blocks set.
                Sections(i).RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)


                ' Only sections whose Type equals the key 15 value, which the second block
                ' assigns, get a floor on the top Position2. Math.Max keeps the larger of the
                ' reset value and the key 92 value, so the floor can only raise it: a reset value
                ' of 30 against a floor of 40 becomes 40, while 50 stays 50.
                If Sections(i).Type = BinaryResources.GetInt(15) Then Sections(i).RStop(BinaryResources.GetInt(1)).Position2 = Math.Max(Sections(i).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetDouble(92))

                Sections(i).RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
                ' Math.Min keeps RebarMatIndex within steelLib. For example, a lookup value of 5
                ' with a two-entry library (upper bound 1) becomes 1, and an empty library's upper
                ' bound of -1 becomes the index. SteelYieldStrength was read earlier with the
                ' unclamped index and is not read again here.
                Sections(i).RebarMatIndex = Math.Min(BinaryResources.GetInt(3), steelLib.GetUpperBound(BinaryResources.GetInt(1)))
            Next


        End Sub

        ''' <summary>
        ''' Scans barLib in index order and returns the first bar of standard unitsCode whose
        ''' diameter is at least bar's diameter; bars of other standards are skipped. For a 14 bar
        ''' and that standard's diameters listed as 10, 12, 16, 20, it returns 16. Exit For stops at
        ''' the first match, so the result is the smallest sufficient bar only when each standard's
        ''' bars are listed by ascending diameter.
        ''' </summary>
        Public Function ReturnClosestBar(ByRef bar As SlabDesign.Rebar, ByRef barLib() As SlabDesign.Rebar, ByRef unitsCode As Integer) As SlabDesign.Rebar

            ' Starting from bar means the caller gets bar back when no entry of the standard is
            ' large enough.
            Dim closestBar As New SlabDesign.Rebar
            closestBar = bar

            For j As Integer = BinaryResources.GetInt(1) To barLib.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If barLib(j).Standard = unitsCode Then

                    If barLib(j).Diameter >= bar.Diameter Then

                        closestBar = barLib(j)
                        Exit For

                    End If


                End If

            Next

            Return closestBar

        End Function
        ' Replaces each bar of the section (the four faces, the shear bar, the user layers) by the
        ' closest bar of standard unitsCode in barLib, as ReturnClosestBar picks it.
        Public Sub PassClosestUSbars(ByRef barLib() As SlabDesign.Rebar, ByRef unitsCode As Integer)
            ' With no library, every bar stays as it is.
            If barLib Is Nothing Then Exit Sub
            ' The four face arrays go into one jagged array so a single loop covers them. A face
            ' that is Nothing, or a slot in it that is Nothing, is skipped.
            For Each face() As RebarGroup In New RebarGroup()() {RStop, RSbot, RSleft, RSright}
                If face Is Nothing Then Continue For
                For Each grp As RebarGroup In face
                    If grp IsNot Nothing Then grp.Bar = ReturnClosestBar(grp.Bar, barLib, unitsCode)
                Next
            Next
            ShearRebar = ReturnClosestBar(ShearRebar, barLib, unitsCode)
            ' Each layer's Bar is changed through the layer reference, so the UserRebars list
            ' itself is not modified while For Each enumerates it.
            For Each layer As ReinforcementLayer In UserRebars
                layer.Bar = ReturnClosestBar(layer.Bar, barLib, unitsCode)
            Next
        End Sub
        ''' <summary>
        ''' Rounds the four main dimensions, plus the top face's CentreCoord at the key 1 slot, to
        ''' the digit count given by the key 1 lookup. Area, the inertias and the other faces'
        ''' coordinates are neither recomputed nor rounded. Math.Round uses banker's rounding by
        ''' default, so at zero digits 12.5 becomes 12 and 13.5 becomes 14.
        ''' </summary>
        Public Sub RoundSectionToZeroDecimals()
            Me.FlangeThickness = Math.Round(FlangeThickness, BinaryResources.GetInt(1))
            Me.WebThickness = Math.Round(WebThickness, BinaryResources.GetInt(1))
            Me.FlangeWidth = Math.Round(FlangeWidth, BinaryResources.GetInt(1))
            Me.Height = Math.Round(Height, BinaryResources.GetInt(1))

            Me.RStop(BinaryResources.GetInt(1)).CentreCoord = Math.Round(Me.RStop(BinaryResources.GetInt(1)).CentreCoord, BinaryResources.GetInt(1))

        End Sub

        ''' <summary>
        ''' Passes the section's AxialLoads and BarDiametersY arrays and the axial load Nu to
        ''' GeometryHelpers.Inter_ClosedPath_Y, which reports success and fills the two local
        ''' moments. The outputs receive those moments only on success. On failure or any exception,
        ''' both get the key 8 fallback and the exception is dropped, so callers cannot tell a
        ''' failure from a genuine result of that value.
        ''' </summary>
        Public Sub DetermineAllowableMomentsFromEnvelope(ByRef section As ConcreteSection, ByRef Mu_90 As Double, ByRef Mu_0 As Double, ByRef Nu As Double, Optional ByRef MakeAbsolute As Boolean = False)


            Dim Mu_0_loc As Double
            Dim Mu_90_loc As Double
            ' IsOK starts False, so when the call throws, the absolute-value step at the end is
            ' skipped.
            Dim IsOK As Boolean = False

            Try
                IsOK = GeometryHelpers.Inter_ClosedPath_Y(section.AxialLoads, section.BarDiametersY, Mu_0_loc, Mu_90_loc, Nu)
                If IsOK Then
                    Mu_90 = Mu_90_loc
                    Mu_0 = Mu_0_loc
                Else

                    Mu_90 = BinaryResources.GetDouble(8)
                    Mu_0 = BinaryResources.GetDouble(8)

                End If


            Catch ex As Exception

                Mu_90 = BinaryResources.GetDouble(8)
                Mu_0 = BinaryResources.GetDouble(8)

            End Try


            ' Abs runs only after a successful intersection, so the fallback values from the
            ' failure paths are never altered.
            If MakeAbsolute And IsOK Then

                Mu_90 = Math.Abs(Mu_90)
                Mu_0 = Math.Abs(Mu_0)

            End If



        End Sub

        ''' <summary>
        ''' Same pattern as the moment lookup, but Inter_ClosedPath_X is given Mu_90 and returns the
        ''' two axial loads into Pc and Pt. On failure or any exception, both get the key 8 fallback
        ''' and the exception is dropped.
        ''' </summary>
        Public Sub DetermineAllowableAxialLoadFromEnvelope(ByRef section As ConcreteSection, ByRef Pc As Double, ByRef Pt As Double, ByRef Mu_90 As Double, Optional ByRef MakeAbsolute As Boolean = False)


            Dim Pc_loc As Double
            Dim pt_loc As Double
            Dim IsOK As Boolean = False

            Try
                IsOK = GeometryHelpers.Inter_ClosedPath_X(section.AxialLoads, section.BarDiametersY, Pc_loc, pt_loc, Mu_90)
                If IsOK Then
                    Pt = pt_loc
                    Pc = Pc_loc
                Else

                    Pc = BinaryResources.GetDouble(8)
                    Pt = BinaryResources.GetDouble(8)

                End If


            Catch ex As Exception

                Pc = BinaryResources.GetDouble(8)
                Pt = BinaryResources.GetDouble(8)

            End Try


            If MakeAbsolute And IsOK Then

                Pc = Math.Abs(Pc)
                Pt = Math.Abs(Pt)

            End If



        End Sub


        ''' <summary>
        ''' Copies the envelope into xg and yg, then gets the angle of the load vector (Nu, Mu_0)
        ''' from GeometryHelpers.FindAnglefromX. Path_Vector_Intesect intersects a vector at that
        ''' angle with the copied path, and the resulting point goes to Pc and Mu_90_c. A second
        ''' intersection at a shifted angle can fill Pt and Mu_90_t.
        ''' </summary>
        Public Sub DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(ByRef section As ConcreteSection,
                                                                              ByRef Pc As Double,
                                                                              ByRef Mu_90_c As Double,
                                                                              ByRef Pt As Double,
                                                                              ByRef Mu_90_t As Double,
                                                                              ByRef Nu As Double,
                                                                              ByRef Mu_0 As Double,
                                                                              ByRef MakeAbsolute As Boolean)


            Dim P_loc As Double
            Dim Mu_90_loc As Double
            Dim alpha As Double
            Dim IsOK As Boolean = False
            Dim xg() As Double = Nothing
            Dim yg() As Double = Nothing
            Try
                ' num_of_pts is the envelope's upper bound, not its count. The copies are sized
                ' from it, and the loop copies each index from the key 1 lookup through
                ' num_of_pts.
                Dim num_of_pts As Integer = section.AxialLoads.GetUpperBound(BinaryResources.GetInt(1))
                ReDim xg(num_of_pts + BinaryResources.GetInt(0) - 1)
                ReDim yg(num_of_pts + BinaryResources.GetInt(0) - 1)

                For i As Integer = BinaryResources.GetInt(1) To num_of_pts Step BinaryResources.GetInt(0)
                    xg(i) = section.AxialLoads(i)
                    yg(i) = section.BarDiametersY(i)
                Next
                yg(num_of_pts) = yg(BinaryResources.GetInt(1))

                alpha = GeometryHelpers.FindAnglefromX(Nu, Mu_0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                ' Mu_90_loc and P_loc are used only when the call reports success. Otherwise Pc
                ' and Mu_90_c get the key 8 fallback.
                IsOK = GeometryHelpers.Path_Vector_Intesect(xg, yg, Mu_90_loc, P_loc, alpha, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                If IsOK Then

                    Mu_90_c = Mu_90_loc
                    Pc = P_loc

                Else

                    Pc = BinaryResources.GetDouble(8)
                    Mu_90_c = BinaryResources.GetDouble(8)

                End If


            Catch ex As Exception

                Pc = BinaryResources.GetDouble(8)
                Mu_90_c = BinaryResources.GetDouble(8)

            End Try

            ' Here MakeAbsolute applies no Math.Abs; it only decides whether the second
            ' intersection runs. That intersection also requires the first to have succeeded,
            ' which guarantees that xg and yg were built inside the first Try. When it is skipped,
            ' Pt and Mu_90_t keep the caller's values.
            If MakeAbsolute And IsOK Then

                ' The angle is shifted by the key 10 value and the same path is intersected again.
                ' The result goes to Pt and Mu_90_t, with the key 8 fallback on failure or
                ' exception.
                alpha += BinaryResources.GetDouble(10)
                Try

                    IsOK = GeometryHelpers.Path_Vector_Intesect(xg, yg, Mu_90_loc, P_loc, alpha, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    If IsOK Then

                        Mu_90_t = Mu_90_loc
                        Pt = P_loc

                    Else

                        Pt = BinaryResources.GetDouble(8)
                        Mu_90_t = BinaryResources.GetDouble(8)

                    End If


                Catch ex As Exception

                    Pt = BinaryResources.GetDouble(8)
                    Mu_90_t = BinaryResources.GetDouble(8)

                End Try


            End If



        End Sub

    End Class


End Module
