Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Create hollow cylinder concrete section
    ''' </summary>
    Private Function CreateHollowCylinderConcreteSection(ByVal aFDN As PileRecord,
                                                ByVal aNSections As Integer,
                                                ByRef aConcreteLayerCounter As Integer,
                                                ByRef mMembers As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        Try
            Dim H As Double
            Dim D As Double

            ' The section is assembled in a fixed order: geometry first, then rebar, then
            ' material, and last the derived gross area and layer areas, because those two calls
            ' depend on everything set before them.
            Dim mSoilSection As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
            ' Provide some sensible geometry ...
            H = 2.0
            ' H becomes Height and D feeds the inner-diameter formula below. Both keep 2.0 when
            ' ExtraData is Nothing or holds no usable positive entries.
            D = 2.0

            ' if there is IntDiam and IntWall data, use them ...

            Dim valInt As Double?
            Dim valIntWall As Double?
            ' ExtraData may be Nothing, and each lookup is guarded by ContainsKey. CDbl on a
            ' present but non-numeric value throws, and the Catch below then returns Nothing.
            If aFDN.ExtraData IsNot Nothing Then

                If aFDN.ExtraData.ContainsKey("IntDiam") Then
                    valInt = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("IntDiam")), "in", "ft")
                    ' IntDiam is converted from inches to feet and doubled, so a converted 1.5
                    ' gives H = 3.0. A zero, negative or Nothing result leaves the default.
                    If valInt.HasValue AndAlso valInt.Value > 0.0 Then
                        H = valInt.Value * 2.0 'Diameter provided
                    End If
                End If

                If aFDN.ExtraData.ContainsKey("IntWall") Then
                    valIntWall = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("IntWall")), "in", "in")
                    ' A positive IntWall sets D to twice its converted value. Otherwise OutDiam,
                    ' if present and positive, is used instead.
                    If valIntWall.HasValue AndAlso valIntWall.Value > 0.0 Then
                        D = valIntWall.Value * 2.0
                    Else
                        If aFDN.ExtraData.ContainsKey("OutDiam") Then
                            Dim valOut = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("OutDiam")), "in", "in")
                            If valOut.HasValue AndAlso valOut.Value > 0.0 Then
                                ' With OutDiam, D = 0.5 × (H − 2 × OutDiam); for example, H = 3.0
                                ' and a converted OutDiam of 0.5 give D = 1.0. H here is whatever
                                ' the IntDiam step left, so IntDiam has to be read before this.
                                D = 0.5 * (H - valOut.Value * 2.0)
                            End If
                        End If
                    End If
                Else
                    ' This is the same OutDiam fallback as above, used when no IntWall key exists
                    ' at all.
                    If aFDN.ExtraData.ContainsKey("OutDiam") Then
                        Dim valOut = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("OutDiam")), "in", "in")
                        If valOut.HasValue AndAlso valOut.Value > 0.0 Then
                            D = 0.5 * (H - valOut.Value * 2.0)
                        End If
                    End If
                End If

            End If

            '... else, create a default (reasonable) circular reinforced concrete section
            mSoilSection.Height = H
            ' The inner diameter is H − 11·D, held at no less than 0.8·H. With the defaults H = 2
            ' and D = 2 the first term is −20, so Dinside = 1.6.
            mSoilSection.Dinside = System.Math.Max(H - 11.0 * D, 0.8 * H)
            mSoilSection.Type = 18
            ' The name reports H multiplied by 12, so the default H = 2.0 ends in "D=24in".
            mSoilSection.Name = String.Format("{0} D={1}in", GeometryHelpers.ConfigTextTwo, H * 12.0)

            ' Use 1 layer of longitudinal rebar
            mSoilSection.RStop(0).Position2 = 10
            ' The layer starts at 10 bars, the count held in Position2 that Areast may change
            ' below, using rebar-table entry 1 at CentreCoord 2.0.
            mSoilSection.RStop(0).CentreCoord = 2.0
            mSoilSection.RStop(0).Bar = CountryLookup.Rebars(1)

            ' Shear reinforcement
            mSoilSection.ShearSpacingVertical = 8.0
            ' Shear bars use rebar-table entry 2 at a vertical spacing of 8.0.
            mSoilSection.ShearRebar = CountryLookup.Rebars(2)

            ' Concrete properties
            mSoilSection.ConcMatIndex = SetFHWAConcreteMaterialFixed(aFDN, aConcreteLayerCounter, mMembers)


            ' Adjust longitudinal rebar configuration based on FHWA rebar inputs
            If aFDN.ExtraData IsNot Nothing Then

                ' Areast (total reinforcement area) is provided
                Dim valAreast As Double?
                If aFDN.ExtraData.ContainsKey("Areast") Then
                    valAreast = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("Areast")), "in2", "in2")
                    ' Areast changes the bar count only when both Areast and the default bar's
                    ' SteelArea are positive.
                    If valAreast.HasValue AndAlso valAreast.Value > 0.0 Then

                        ' Try to change the number of rebar
                        Dim tmpA = mSoilSection.RStop(0).Bar.SteelArea
                        If tmpA > 0.0 Then
                            ' The count is Areast divided by one bar's area, rounded by CInt (ties
                            ' go to even) and clamped to 15..42. For example, 10.0 / 0.5 gives 20
                            ' bars, 5.0 / 0.5 = 10 rises to 15, and 30.0 / 0.5 = 60 drops to 42,
                            ' so the default of 10 is replaced whenever this path runs.
                            mSoilSection.RStop(0).Position2 = System.Math.Max(15, System.Math.Min(42, CInt(valAreast.Value / tmpA)))
                        End If

                    End If
                End If

                ' Since FHWA rebar size is not enough to rank rebars of different type,
                ' the rebar diameter is not used
                Dim valSteelDiam As Double?
                ' SteelDiam is read and converted only so that a console message can report it as
                ' ignored; it changes nothing in the section.
                If aFDN.ExtraData.ContainsKey("SteelDiam") Then

                    ' Do not try to convert from in to Rebars type in this case;
                    ' rebars have webs and lugs and it's quite misleading to guess the area
                    ' only from a simple solid circular section

                    valSteelDiam = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aFDN.ExtraData("SteelDiam")), "in2", "m")
                    If valSteelDiam.HasValue AndAlso valSteelDiam.Value > 0.0 Then
                        Console.WriteLine(String.Format("SteelDiam: {0} input was ignored!", valSteelDiam.Value))
                    End If

                End If

            End If

            ' Gross area is computed after all geometry and rebar edits and before
            ' SetReinforcementLayerAreas. Any new change to Height, Dinside or the bar count must
            ' stay above these two calls.
            mSoilSection.Area = mSoilSection.ReturnGrossConcreteArea(0.0)
            mSoilSection.SetReinforcementLayerAreas()

            Return mSoilSection
        Catch ex As Exception
            Console.WriteLine(String.Format("CreateHollowCylinderConcreteSection: Exception -> {0}",
                                            ex.Message))
            ' Nothing tells the caller the build failed, and the partly filled local section is
            ' discarded.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a list of steel pipe sections, one per segment, each 1.0 wider than the one above.
    ''' Diameter is ConcreteGrade doubled (default 12 gives 24), wall thickness is Slump (default
    ''' 1), fill comes from Reinforcement, and length is Length divided by 12. The list exists
    ''' before the Try, so after an exception the sections already added are still returned.
    ''' </summary>
    Private Function CreateStepTaperPileFromFHWA(aFDN As PileRecord) As List(Of SectionModule.ConcreteSection)
        Dim aResults As New List(Of SectionModule.ConcreteSection)
        Try
            Dim diameter_in_inches = aFDN.ConcreteGrade.GetValueOrDefault(12.0) * 2.0
            Dim thickness_in_in = aFDN.Slump.GetValueOrDefault(1.0)
            ' IsConcrete is true for a Reinforcement value equal to CONCRETE in any letter case.
            Dim IsConcrete = aFDN.Reinforcement?.ToUpper = "CONCRETE"
            Dim FillInside = aFDN.Weight.GetValueOrDefault(0.0)
            Dim length_in_feet = aFDN.Length.GetValueOrDefault(0.0) / 12.0

            ' Without a positive length, it falls back to half the absolute difference of
            ' WallThickness and Capacity, so 30 and 10 give 10.
            If length_in_feet <= 0.0 Then
                length_in_feet = Math.Abs((aFDN.WallThickness.GetValueOrDefault(0.0) - aFDN.Capacity.GetValueOrDefault(0.0)) / 2.0)
            End If
            ' Locate all segments
            Dim n = CInt((length_in_feet / (5 - 2 * 0.5)))
            n = Math.Max(n, 1)
            Console.WriteLine(String.Format("Desired number of staggered elements: {0}, with input NSections: {1}", n, aFDN.PileGroup))
            Console.WriteLine(String.Format("Pile length: {0} ft", length_in_feet))
            Console.WriteLine(String.Format("Top Diameter: {0} inches", diameter_in_inches))
            Console.WriteLine(String.Format("Steel thickness: {0} in", thickness_in_in))
            Console.WriteLine(String.Format("Pile is concrete?: {0}", IsConcrete))

            For i = 1 To n
                Dim Tpile = New SectionModule.ConcreteSection(0) 'pile tube section with undefined concrete
                Dim SS = New SteelBeamXml.SteelBeamSection
                SS.Fy = CountryLookup.Steel(0).BaseStrength
                SS.E = CountryLookup.Steel(0).ElasticModulus
                ' Diameter grows by 1.0 per segment from the top value, so with the default 24 the
                ' segments are 24, 25, 26 and so on, while thickness stays constant.
                Dim diameter_in_feet = diameter_in_inches + (i - 1) * 1.0
                Dim thickness_in_feet = thickness_in_in
                SS.Name = "D" & Math.Round(diameter_in_feet, 1) & "xTh" & Math.Round(thickness_in_feet, 1)
                SS.tP = thickness_in_feet
                ' Fy and E are copied from the first steel material, and then
                ' CalculateSteelbeamPipe fills the pipe properties of SS from diameter and
                ' thickness.
                SteelBeamHelpers.CalculateSteelbeamPipe(SS, diameter_in_feet, thickness_in_feet)
                Tpile.SteelSecHasConc = IsConcrete
                ' Height is the diameter less 11 × thickness; for example, 24 − 11 × 1 = 13.
                Tpile.Height = diameter_in_feet - 11.0 * thickness_in_feet
                Dim FLS = New SectionModule.PositionedSteelBeam
                FLS.SteelSection = SS
                Tpile.SteelBeams = New List(Of SectionModule.PositionedSteelBeam)
                Tpile.SteelBeams.Add(FLS)
                ' Each section holds its pipe as a single positioned beam, with concrete material
                ' index 0 and type 20. The name repeats segment number, diameter and thickness,
                ' rounded to one decimal.
                Tpile.ConcMatIndex = 0
                Tpile.Type = 20
                Tpile.Name = String.Format("Pile Section {0}-D{1}Th{2}", i, Math.Round(diameter_in_feet, 1), Math.Round(thickness_in_feet, 1))
                aResults.Add(Tpile)
                Console.WriteLine(String.Format("Pile Section {0}-D:{1}Th:{2}", i, diameter_in_feet, thickness_in_feet))
            Next
        Catch ex As Exception
            Console.WriteLine(String.Format("CreateStepTaperPileFromFHWA {0}: Exception -> {1}", aFDN.PileGroup, ex.Message))
        End Try
        Return aResults
    End Function

    ''' <summary>
    ''' Create auger cast section
    ''' </summary>
    Private Function CreateAugerCastSectionEnhanced(ByVal aFDN As PileRecord,
                                          ByRef aConcreteLayerCounter As Integer,
                                          ByVal aNSections As Integer,
                                          ByRef mMembers As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        ' Builds a drilled-shaft section through CreateDrilledShaftSection with 3.0 as the last
        ' argument, then relabels it and reworks its main rebar layer. Here the counter comes
        ' before aNSections, the reverse of CreateHollowCylinderConcreteSection, so positional
        ' callers must follow this order. Nothing from the helper, or any exception, yields
        ' Nothing.
        Try
            Dim mSoilSection = CreateDrilledShaftSection(mMembers, aFDN, aNSections, aConcreteLayerCounter, 3.0)
            If mSoilSection IsNot Nothing Then

                ' Only occurrences of ConfigTextTwo inside the name are replaced; a name without
                ' it is kept unchanged.
                mSoilSection.Name = mSoilSection.Name.Replace(GeometryHelpers.ConfigTextTwo, "Auger Cast Pile")
                ' The bar count is divided by 3 using integer division and kept at 15 or more; for
                ' example, 48 → 16, and 30 → 10 → 15.
                mSoilSection.RStop(0).Position2 = System.Math.Max(15, CLng(mSoilSection.RStop(0).Position2) \ 3)
                mSoilSection.RStop(0).CentreCoord = 2.75
                ' Rebar entry 17 is used only when the table has at least 18 entries; otherwise
                ' the bar from the drilled-shaft section stays.
                If CountryLookup.Rebars().Length > 17 Then mSoilSection.RStop(0).Bar = CountryLookup.Rebars(17)

                Console.WriteLine(String.Format("Accept FHWA recommendation: {0}", mSoilSection.Name))

            End If

            Return mSoilSection
        Catch ex As Exception
            Console.WriteLine(String.Format("CreateAugerCastSectionFromFHWA: Exception -> {0}",
                                            ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Set timber material properties
    ''' <para>(a) returns the array index to the timber material, which is created or the first found timber material</para>
    ''' </summary>
    Private Function SetTimberMaterialProperties(ByRef a As Integer, ByRef mMembers As CountryLookup.ProjectModel) As Integer
        ' Returns the index of the first material whose name contains timber or wood in any case,
        ' leaving the counter a untouched. Otherwise it advances a, grows StructuralMaterials by
        ' one slot when a passes the end, and writes fixed timber values into slot a. Both a and
        ' mMembers are ByRef, so the caller sees the new counter and array.
        Try

            ' (a) Find timber material index (first)
            For i = 0 To mMembers.StructuralMaterials.GetUpperBound(0)
                If mMembers.StructuralMaterials(i).Name.ToLower.Contains("timber") OrElse
                   mMembers.StructuralMaterials(i).Name.ToLower.Contains("wood") Then

                    Return i

                End If
            Next

            ' (b) Otherwise add a new material
            a += 1
            ' Growth example: with materials 0..2 and a = 2, a becomes 3, the array is extended to
            ' index 3 holding a copy of material 2, and 3 is returned. If a still lies inside the
            ' array, the material already in that slot receives the timber values.
            If a > mMembers.StructuralMaterials.GetUpperBound(0) Then

                ' Create one more material
                Dim oldCount = mMembers.StructuralMaterials.GetUpperBound(0) + 1
                ReDim Preserve mMembers.StructuralMaterials(oldCount)
                MaterialRoutines.Copy_Material(mMembers.StructuralMaterials(oldCount - 1), mMembers.StructuralMaterials(oldCount))
                a = oldCount

            End If

            ' (c) Apply properties
            With mMembers.StructuralMaterials(a)
                .Name = "Timber"
                .CompressiveStrength = 4000
                .BaseStrength = 875
                .ShearStrength = 145
                .ElasticModulus = 1500000
                .SecondaryStrength = 12.0
                .PoissonRatio = 0.35
                ' These constants overwrite only the listed fields; every other field keeps the
                ' value copied from the previous last material when the array was grown.
                .UnitWeight = 2500.0
            End With

            Return a

        Catch ex As Exception
            Console.WriteLine(String.Format("SetTimberMaterialProperties: Exception -> {0}", ex.Message))
            ' On failure the returned index is held at 0 or above, even if the counter went
            ' negative.
            Return Math.Max(a, 0)
        End Try
    End Function

    ''' <summary>
    ''' Apply FHWA construction effects
    ''' </summary>
    Private Sub ApplyFHWAConstructionEffects(ByRef b As SummaryTableBuilder.DesignSection, ByVal ConstructionEffect As String)
        ' Edits only the first stage of the design section, matching the construction-effect text
        ' case-insensitively, and applies at most one branch. ConstructionEffect must not be
        ' Nothing, because ToLower is called on it unguarded and nothing here catches the error.
        Dim effect = ConstructionEffect.ToLower
        ' uncased has to be tested before cased, because any text containing uncased also contains
        ' cased; swapping the two tests would send uncased piles into the cased branch.
        If effect.Contains("uncased") Then
            b.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
            b.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
            b.Stages(0).GeneralInfo.mTipBaseResistance = 17 * 144
            b.Stages(0).GeneralInfo.mTipElasticResponse = 0.6
            b.Name &= " (Uncased)"
            Return
        End If
        ' Cased piles switch on disturbance effects and switch off the custom tip response, and
        ' the name stays unchanged.
        If effect.Contains("cased") Then
            b.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True
            b.Stages(0).GeneralInfo.ConsiderCustomTipResponse = False
            b.Stages(0).GeneralInfo.mTipBaseResistance = 0.1
            b.Stages(0).GeneralInfo.mTipElasticResponse = 0.1
            Return
        End If
        ' This branch is reached only when neither cased form appears, and both words must be
        ' present in either order, for example "Drilled Shaft" or "shaft, drilled".
        If effect.Contains("drilled") And effect.Contains("shaft") Then
            b.Stages(0).GeneralInfo.BearingCapacityFormulation = 17
            b.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
            b.Stages(0).GeneralInfo.mTipBaseResistance = 25.0 * 144
            b.Stages(0).GeneralInfo.mTipElasticResponse = 0.1
            b.Name &= " (Pressuremeter)"
        End If
    End Sub

    ''' <summary>
    ''' Set pile geometry data based on FHWA input data
    ''' </summary>
    Private Sub SetFHWAPileGeometryFixed(ByRef b As MOD_PileClass.Pile, a As PileRecord)

        ' Are both lengths given?
        If a.Length.HasValue And a.Embedment.HasValue Then
            ' Length feeds Lfix and Volume feeds Lfree. If Length is positive but smaller than
            ' Embedment, the two are swapped first so that Length is the larger one, and the swap
            ' writes into the record a.
            If a.Length < a.Embedment Then
                ' Swap the two values
                If a.Length > 0.0 Then
                    Dim t = a.Length.Value
                    Dim r = a.Embedment.Value
                    a.Length = r
                    a.Embedment = t
                End If
            End If
        End If

        'These data may include features above the GL
        If a.Length.HasValue Then
            ' Length is converted with the LBot rule to feet and sets Lfix only when the result is
            ' positive.
            Dim L1 = FieldConverter.ConvertFHWAFieldToDeepFND(a.Length, "LBot", "ft")
            If L1.HasValue AndAlso L1.Value > 0.0 Then
                b.MyPile.Lfix = L1.Value
                Console.WriteLine(String.Format("LBot: {0} ft -> {1} ft", a.Length, L1.Value))
            End If
        End If
        If a.Volume.HasValue Then
            Dim Ltop = FieldConverter.ConvertFHWAFieldToDeepFND(a.Volume, "LBot", "ft")
            If Ltop.HasValue AndAlso Ltop.Value > 0.0 Then
                b.MyPile.Lfree = Ltop.Value
                ' A positive Volume becomes Lfree and is subtracted from Lfix, so 20 and 3 give
                ' Lfix = 17. Without Volume, Lfree is 0.8 and Lfix is not reduced.
                b.MyPile.Lfix -= b.MyPile.Lfree
                Console.WriteLine(String.Format("ltop: {0} ft -> {1} ft", a.Volume, Ltop.Value))
            End If
        Else
            ' No free length given, set default
            b.MyPile.Lfree = 0.8
        End If

        ' Some more last-second controls
        If b.MyPile.Lfix <= 0.0 Then b.MyPile.Lfix = 8.0 'set a default dummy length
        ' Final bounds: a non-positive Lfix, such as 2 − 3 = −1, becomes 8.0, and a positive Lfix
        ' under 0.1 is raised to 0.1.
        If b.MyPile.Lfix < 0.1 Then b.MyPile.Lfix = 0.1

    End Sub

End Module
