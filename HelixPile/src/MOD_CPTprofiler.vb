''' <summary>
''' Groups CPT log points into layers of like soil and turns them into soil layers and borings for
''' pile analysis. SetFromCPTlog converts each sounding point into a CPTsoilProf held in CP.
''' SetSimilarSoilTypeLayers cuts CP into runs of one soil type, each a CPTprofiler whose AverageSL
''' averages its points. RemoveMergeOddLayers and SplitCPTclayProfiles then drop or merge thin runs
''' and split clay runs by Su. SetSoilTypesAndBoring writes one sounding's layers into a boring,
''' while SetSoilsAndBoringsMultCPTS matches layers across several soundings with ProfileMatches,
''' thickness-averages each match group into one soil and links the new borings to design sections.
''' </summary>
Module MOD_CPTprofiler

    ' This module analyze CPT data, and finds the the profiles of similar soil type
    '
    Public Class CPTprofiler
        ' the soil type codes of a soil layer (1 is clay, as ReturnOCR reads it)
        Public Enum Soil_Type
            Sand = 0
            ''' <summary>
            ''' Clay must stay 1, because LimitOCRvalue tests SoilType = 1 directly rather than
            ''' through this enum.
            ''' </summary>
            Clay = 1
            Silt = 2
            Gravel = 3
            IGM = 4
            Rock = 5
        End Enum
        ' To be used, first give the SOIL PROFILE list 
        ' then, Set RANGE
        '
        Public CP As New List(Of CPTsoilProf)
        ''' <summary>
        ''' Depth range of the points in CP. SetFromCPTlog, ResetDepths and SetSimilarSoilTypeLayers
        ''' set it from the first and last point, and Thickness and the layer description read it.
        ''' </summary>
        Public StartDepth As Double
        Public EndDepth As Double



        ''' <summary>
        ''' Averaged properties of the points in CP, filled by SetAverageSoilProperties.
        ''' ProfileMatches compares these, and the multi-CPT routine synthesizes them into shared
        ''' soils.
        ''' </summary>
        Public AverageSL As New EarthPressure.SoilLayer2
        ''' <summary>
        ''' Percent passed to SetWithNormalStatRange when SetSoilTypesAndBoring is asked to use the
        ''' normal distribution; it is divided by 100 there, so 20 becomes 0.2.
        ''' </summary>
        Public RANGE_PERCENT As Double = 20
        ''' <summary>
        ''' Percent Su band for splitting clay runs. It is divided by 100 before
        ''' SplitCPTclayProfiles, so 25 gives a tolerance of a quarter of the local average Su.
        ''' </summary>
        Public Su_Difference As Double = 25
        Public FR_Difference As Double = 2
        Public EliminateExtremeHighSuValues As Boolean
        ''' <summary>
        ''' When above zero, replaces the default thin-layer limit (1 for UnitSystem 1, 0.25
        ''' otherwise) used to drop or merge layers.
        ''' </summary>
        Public HlayerMax As Double
        ''' <summary>
        ''' When above zero, replaces twice the thin-layer limit as the least thickness a split clay
        ''' piece must have.
        ''' </summary>
        Public HsameLayer As Double

#Region "set up cpt profile and change soil layering and soil properties based on analyzing cpt results"
        ''' <summary>
        ''' Builds one boring per CPT, matches layers of like soil across CPTs, turns each match
        ''' group into a new soil appended to SL, adds the borings to B and links each CPT to a
        ''' design section. Nothing is appended to SL or B if building any CPT's profiles throws.
        ''' </summary>
        Public Sub SetSoilsAndBoringsMultCPTS(ByRef c As List(Of CptAnalysis.CptSounding), ByRef SL As List(Of EarthPressure.SoilLayer2), ByRef B As List(Of BoringHelpers.Boring), ByVal MATCH_TOL_SU As Double, ByRef MATCH_TOL_DEG As Double, ByRef MATCH_TOL_GAMMA As Double, ByRef DS() As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel)
            '
            Dim u As Integer = c.Count - 1
            Dim C1(u) As CPTprofilerList
            ' The first design section's water height is passed as gwater to every CPT's profile
            ' build.
            Dim MyWgamma As Double = DS(0).Water.Height
            '
            For i As Integer = 0 To u
                ' A failure on any sounding returns at once, before SL, B or DS are touched.
                Try
                    C1(i) = New CPTprofilerList
                    C1(i).c = SetCPSoilProfiles(c(i).CoordinateZ, c(i), MyWgamma, P3.GeneralInfo)
                    C1(i).ResetMatched()

                Catch ex As Exception
                    i = i
                    Return
                End Try
            Next


            Dim B1(u) As BoringHelpers.Boring
            For i As Integer = 0 To u
                ' Each boring starts with a single top layer at the sounding's ground elevation;
                ' the matched layers are appended later and sorted by elevation.
                B1(i) = New BoringHelpers.Boring(False)
                B1(i).Layers.Clear()
                B1(i).Name = c(i).Name
                B1(i).Layers.Add(New SoilLayer With {.EL = c(i).CoordinateZ})
                B1(i).Z = c(i).CoordinateZ
                ' Total depth is the end depth of the sounding's last log point.
                B1(i).TotalDepth = c(i).LogPoints(c(i).LogPoints.GetUpperBound(0)).EndDepth
            Next
            ' These four values go to ProfileMatches by position: Gtol as the unit weight
            ' fraction, Eps as the Su fraction, SUtol as the modulus fraction and FRtol as the
            ' friction band in degrees. With -1 the modulus check is skipped, since it runs only
            ' for a positive tolerance.
            Dim Gtol As Double = 0.025
            Dim FRtol As Double = 1.25
            Dim Eps As Double = 0.1
            Dim SUtol As Double = -1
            '
            Dim myL As List(Of CPTmatchLayer)
            myL = New List(Of CPTmatchLayer)
            ' Greedy grouping: each profile not yet matched seeds a new group and is compared with
            ' every unmatched profile of each later CPT. Comparisons are made against the seed,
            ' not the growing group, so one later CPT may add several profiles. Earlier CPTs are
            ' never revisited because their profiles were already seeded or claimed.
            For i1 As Integer = 0 To C1.GetUpperBound(0) - 1
                '
                For j1 As Integer = 0 To C1(i1).c.Count - 1
                    If C1(i1).IsMatched(j1) = False Then
                        '
                        Dim myN As New CPTmatchLayer
                        myN.v.Add(New CPT_profile_Index With {.CPT_Index = i1, .ProfileIndex = j1})
                        C1(i1).IsMatched(j1) = True
                        '
                        For P1 As Integer = i1 + 1 To C1.GetUpperBound(0)
                            For j2 As Integer = 0 To C1(P1).c.Count - 1
                                If C1(P1).IsMatched(j2) = False Then
                                    If ProfileMatches(C1(i1).c(j1), C1(P1).c(j2), Gtol, Eps, SUtol, FRtol) = True Then
                                        myN.v.Add(New CPT_profile_Index With {.CPT_Index = P1, .ProfileIndex = j2})
                                        C1(P1).IsMatched(j2) = True
                                    End If
                                End If
                            Next
                        Next
                        myL.Add(myN)
                    End If
                Next

            Next
            ' The outer loop stops before the last CPT, so any of its profiles that no earlier
            ' seed claimed become single-member groups here.
            If C1.GetUpperBound(0) > 0 Then
                Dim i1 As Integer = C1.GetUpperBound(0)
                For j1 As Integer = 0 To C1(i1).c.Count - 1
                    If C1(i1).IsMatched(j1) = False Then
                        '
                        Dim myN As New CPTmatchLayer
                        myN.v.Add(New CPT_profile_Index With {.CPT_Index = i1, .ProfileIndex = j1})
                        C1(i1).IsMatched(j1) = True
                        myL.Add(myN)
                    End If
                Next


            End If
            ''
            ' now set up soil type, average properties with limit of +- 2std dev
            Dim mySoils1 As New List(Of EarthPressure.SoilLayer2)
            Dim nsl As Integer = SL.Count - 1
            For Each N In myL
                If N.v.Count > 0 Then
                    Dim mySL11 As New EarthPressure.SoilLayer2

                    ' Group soil indices continue after the existing SL entries. Since mySoils1 is
                    ' appended to SL in the same order below, and every group holds at least its
                    ' seed, N.soilType equals the SL index the group's soil will get; e.g. with 3
                    ' soils in SL, the groups get 3, 4, 5 and so on.
                    nsl = nsl + 1
                    N.soilType = nsl
                    If N.v.Count > 1 Then
                        ' synthetize

                        Dim Soil1 As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2()
                        ' The first member's averaged soil is the template, so fields that
                        ' SynthesizeSoil does not average, such as soil type and model, come from
                        ' it.
                        Soil1 = C1(N.v(0).CPT_Index).c(N.v(0).ProfileIndex).AverageSL

                        Dim SoilSum As New EarthPressure.SoilLayer2
                        Dim thickTotal1 As Double = 0
                        Dim Deltha1 As Double = C1(N.v(0).CPT_Index).c(N.v(0).ProfileIndex).Thickness
                        ' SoilSum collects each property times thickness over all members, and
                        ' SynthesizeSoil divides by thickTotal1, giving a thickness-weighted mean;
                        ' e.g. friction angles 30 over 2 m and 36 over 4 m give (60 + 144) / 6 =
                        ' 34.
                        IntegrateSoilxThickness(SoilSum, Soil1, Deltha1)
                        thickTotal1 += C1(N.v(0).CPT_Index).c(N.v(0).ProfileIndex).Thickness
                        '
                        For i2 As Integer = 1 To N.v.Count - 1
                            Dim Deltha As Double = C1(N.v(i2).CPT_Index).c(N.v(i2).ProfileIndex).Thickness
                            IntegrateSoilxThickness(SoilSum, C1(N.v(i2).CPT_Index).c(N.v(i2).ProfileIndex).AverageSL, Deltha)
                            thickTotal1 += Deltha
                        Next
                        ' synthetize
                        mySL11 = SynthesizeSoil(Soil1, SoilSum, thickTotal1)

                    Else
                        ' one profile 
                        C1(N.v(0).CPT_Index).c(N.v(0).ProfileIndex).AverageSL.CopyTo(mySL11, False)
                    End If

                    mySoils1.Add(mySL11)
                End If
            Next
            '
            If mySoils1.Count = 0 Then Return
            '
            For i1 As Integer = 0 To mySoils1.Count - 1
                ' An empty entry is added first so that ns is the index this soil will get, used
                ' for its name and as the copy target.
                SL.Add(New EarthPressure.SoilLayer2())
                Dim ns As Integer = SL.Count - 1

                ' The name prefix marks the soil type: C for clay, G for gravel, M for silt and S
                ' for every other type; e.g. a clay that lands at index 4 is named C4.
                mySoils1(i1).Name = "S" & ns
                Select Case mySoils1(i1).SoilType
                    Case Soil_Type.Clay
                        mySoils1(i1).Name = "C" & ns
                    Case Soil_Type.Gravel
                        mySoils1(i1).Name = "G" & ns
                    Case Soil_Type.Silt
                        mySoils1(i1).Name = "M" & ns
                End Select
                ' The colour is chosen by position in this batch, not by SL index.
                mySoils1(i1).Color = GetAdjustedSystemColor(i1)
                mySoils1(i1).Description = " "
                '
                mySoils1(i1).CopyTo(SL(ns), False)
            Next
            ' set up boring from cpt profile
            For Each N In myL
                For Each l In N.v
                    Dim myLayerC As New SoilLayer
                    myLayerC.SoilTypeIndex = N.soilType
                    ' Ko grows from the normally consolidated value by OCR raised to
                    ' NormalisedOcr; e.g. 0.5 with OCR 4 and exponent 0.5 gives 1.0.
                    myLayerC.OCR = SL(N.soilType).OCR
                    myLayerC.Ko = SL(N.soilType).KoNormallyConsolidated * (myLayerC.OCR ^ SL(N.soilType).NormalisedOcr)
                    ' Layer top elevation is the sounding's ground elevation minus the profile's
                    ' start depth; e.g. Z 100 and start depth 3.2 give 96.8.
                    myLayerC.EL = B1(l.CPT_Index).Z - C1(l.CPT_Index).c(l.ProfileIndex).StartDepth
                    B1(l.CPT_Index).Layers.Add(myLayerC)
                Next
            Next
            '
            For Each Bor In B1
                ' Layers are appended group by group, not by depth, so each boring must be sorted
                ' before use.
                Bor.SortLayersBasedOnElevation()

            Next
            ' 
            Dim oldC As Integer = B.Count - 1
            B.AddRange(B1)
            ' set up design sections
            Dim u2 As Integer = c.Count - 1
            For i2 As Integer = 0 To u2
                Dim IsFound As Boolean = False
                ' An existing design section that already names this CPT index is relinked to the
                ' new boring and gets its first-stage water level reset.
                For j3 As Integer = 0 To DS.GetUpperBound(0)
                    If DS(j3).CPTindex = i2 Then
                        DS(j3).BoringIndex = oldC + 1 + i2 ' boring index
                        DS(j3).CPTindex = i2 ' cpt index
                        ' Water elevation is ground elevation minus water depth; e.g. 100 and 2.5
                        ' give 97.5.
                        DS(j3).Stages(0).WaterData.Z = c(i2).CoordinateZ - c(i2).WaterDepth
                        DS(j3).Stages(0).WaterData.PrimaryValue = DS(j3).Stages(0).WaterData.Z
                        '
                        IsFound = True
                        Exit For
                    End If
                Next
                If Not IsFound Then
                    ' set design section for new CPTs
                    MOD_DesignSection.ADD_DesignSection(DS, False)
                    Dim ds1 As SummaryTableBuilder.DesignSection
                    ds1 = DS(DS.GetUpperBound(0))
                    ds1.BoringIndex = oldC + 1 + i2 ' boring index
                    ds1.CPTindex = i2 ' cpt index
                    ds1.Stages(0).WaterData.Z = c(i2).CoordinateZ - c(i2).WaterDepth
                    ds1.Stages(0).WaterData.PrimaryValue = ds1.Stages(0).WaterData.Z
                    '
                    ds1.SetLevelSurface(c(i2).CoordinateZ, -1, 0, ds1.GetNumberOfStages())
                    ds1.Name = c(i2).Name
                End If
            Next


        End Sub

#End Region


#Region "compare profiles"
        ' compares cpt profiles, every percentage in limit P
        '

        ' compared two profiles based on average soil type and number of similar layers 
        Public Shared Function ProfileMatches(ByRef C1 As CPTprofiler, ByRef C2 As CPTprofiler, ByRef MATCH_GAMMA_P As Double, ByRef MATCH_SU_P As Double, ByRef MATCH_E_P As Double, ByRef MATCH_DEG As Double) As Boolean
            ' Returns False at the first failed check and True otherwise. Soil types must be
            ' equal; then unit weight, then Su for clay or friction angle for other soils, then
            ' elastic modulus are each tested only when their tolerance is positive. The unit
            ' weight, Su and modulus bands are fractions of C1's value, so swapping the arguments
            ' can change the outcome; the friction band is in degrees. With the multi-CPT values,
            ' a C1 unit weight of 18 gives a band of 0.45 and a C1 Su of 40 gives 4.
            Dim myBool As Boolean = True
            If C1.AverageSL.SoilType <> C2.AverageSL.SoilType Then Return False
            If MATCH_GAMMA_P > 0 Then
                '
                If VAL_IsWithinTolerance(C2.AverageSL.UnitWeightTotal, C1.AverageSL.UnitWeightTotal, C1.AverageSL.UnitWeightTotal * MATCH_GAMMA_P) = False Then
                    Return False
                End If
            End If
            '
            If C1.AverageSL.SoilType = Soil_Type.Clay Then
                ' compare su
                If MATCH_SU_P > 0 Then
                    If VAL_IsWithinTolerance(C2.AverageSL.UndrainedShearStrength, C1.AverageSL.UndrainedShearStrength, C1.AverageSL.UndrainedShearStrength * MATCH_SU_P) = False Then
                        Return False
                    End If
                End If
            Else
                ' compare friciton angle
                If MATCH_DEG > 0 Then
                    If VAL_IsWithinTolerance(C2.AverageSL.FrictionAngle, C1.AverageSL.FrictionAngle, MATCH_DEG) = False Then
                        Return False
                    End If
                End If
            End If
            If MATCH_E_P > 0 Then
                If VAL_IsWithinTolerance(C2.AverageSL.ElasticModulus, C1.AverageSL.ElasticModulus, C1.AverageSL.ElasticModulus * MATCH_E_P) = False Then
                    Return False
                End If
            End If
            '
            Return myBool
        End Function

        ' returns a cp profile starting from  CP
        '
        Public Function SetCPSoilProfiles(ByRef ELref As Double, ByRef C As CptAnalysis.CptSounding, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As List(Of CPTprofiler)
            '
            SetFromCPTlog(C, MyI)

            ' Runs the same layering pipeline as SetSoilTypesAndBoring but returns the profiles
            ' instead of writing soils. SetFromCPTlog fills CP, runs of one soil type become
            ' profiles, thin runs are merged or dropped, clay runs are split by Su, and thin
            ' pieces are dropped again.
            Dim s1 As New List(Of CPTprofiler)
            SetSimilarSoilTypeLayers(s1, MyI)
            ' Returns Nothing, not an empty list, when no log points survived conversion.
            If s1.Count = 0 Then Return Nothing
            ' Thin-layer limit: 1 for UnitSystem 1 and 0.25 for higher unit systems, unless
            ' HlayerMax overrides it.
            Dim Hmax As Double = 1 'm
            If MyI.UnitSystem > 1 Then Hmax = 0.25 ' ft
            If Me.HlayerMax > 0 Then Hmax = HlayerMax
            ' 
            Dim HmaxAbove As Double = Hmax * 3
            RemoveMergeOddLayers(s1, Hmax, HmaxAbove, gwater, MyI)
            '
            Dim Hmax1 As Double = Hmax * 2
            If Me.HsameLayer > 0 Then Hmax1 = HsameLayer
            SplitCPTclayProfiles(s1, Me.Su_Difference / 100, Hmax1, gwater, MyI)
            ' 
            RemoveMergeOddLayers(s1, Hmax)
            '
            Return s1
        End Function
#End Region

#Region "synthetize,integrate, limite soils parameters"

        ''' <summary>
        ''' Turns the sums of property times thickness from IntegrateSoilxThickness into
        ''' thickness-weighted means by dividing by THICKTOTAL, which must be non-zero. It starts
        ''' from a copy of slInit, so fields not averaged keep slInit's values.
        ''' </summary>
        Public Shared Function SynthesizeSoil(ByRef slInit As EarthPressure.SoilLayer2, ByRef slSUM As EarthPressure.SoilLayer2, ByRef THICKTOTAL As Double) As EarthPressure.SoilLayer2
            Dim s As New EarthPressure.SoilLayer2
            '
            slInit.CopyTo(s, False)
            s.FrictionAngle = slSUM.FrictionAngle / THICKTOTAL
            s.FRpeak = slSUM.FRpeak / THICKTOTAL
            s.ConstantVolumeFrictionAngle = slSUM.ConstantVolumeFrictionAngle / THICKTOTAL
            ' The constant-volume angle is derived from the averaged peak angle as atan(tan(peak)
            ' / 1.5); e.g. a peak of 35 gives atan(0.700 / 1.5), about 25.0 degrees.
            s.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(s.FRpeak * Math.PI / 180) / 1.5) * 180 / Math.PI
            s.ElasticModulus = slSUM.ElasticModulus / THICKTOTAL

            s.UndrainedShearStrength = slSUM.UndrainedShearStrength / THICKTOTAL

            s.Cohesion = slSUM.Cohesion / THICKTOTAL
            s.OCR = slSUM.OCR / THICKTOTAL
            s.KoNormallyConsolidated = slSUM.KoNormallyConsolidated / THICKTOTAL
            s.UnitWeightTotal = slSUM.UnitWeightTotal / THICKTOTAL
            s.UnitWeightDry = slSUM.UnitWeightDry / THICKTOTAL
            s.PoissonRatio = slSUM.PoissonRatio / THICKTOTAL
            s.VAR_C = CDbl(CBool(slSUM.VAR_C)) / THICKTOTAL
            s.VAR_Su = CDbl(CBool(slSUM.VAR_Su)) / THICKTOTAL
            s.VAR_FR = CDbl(CBool(slSUM.VAR_FR)) / THICKTOTAL
            s.VAR_E = CDbl(CBool(slSUM.VAR_E)) / THICKTOTAL
            '
            s.NormalisedOcr = slSUM.NormalisedOcr / THICKTOTAL
            ' The Rankine coefficients are recomputed from the averaged angles after the division.
            s.ActiveCoefficientCv = MODsoils.Rankine_Ka(s.ConstantVolumeFrictionAngle, False)
            s.RankineActiveCoefficient = MODsoils.Rankine_Ka(s.FRpeak, False)
            s.PassiveCoefficientCv = MODsoils.Rankine_Kp(s.ConstantVolumeFrictionAngle, False)
            s.RankinePassiveCoefficient = MODsoils.Rankine_Kp(s.FRpeak, False)
            '
            Return s
        End Function

        ''' <summary>
        ''' Adds each property of sl times thick into the running total MySL. It is called once per
        ''' group member, and the total then goes to SynthesizeSoil with the summed thickness.
        ''' </summary>
        Public Shared Sub IntegrateSoilxThickness(ByRef MySL As EarthPressure.SoilLayer2, ByRef sl As EarthPressure.SoilLayer2, ByRef thick As Double)
            '
            MySL.FrictionAngle += sl.FrictionAngle * thick
            MySL.FRpeak += sl.FRpeak * thick
            MySL.ConstantVolumeFrictionAngle += sl.ConstantVolumeFrictionAngle * thick ' stay away to avoid errrors
            MySL.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySL.FRpeak * Math.PI / 180) / 1.5) * 180 / Math.PI
            MySL.ElasticModulus += sl.ElasticModulus * thick
            MySL.UndrainedShearStrength += sl.UndrainedShearStrength * thick
            MySL.Cohesion += sl.Cohesion * thick
            MySL.OCR += sl.OCR * thick
            MySL.KoNormallyConsolidated += sl.KoNormallyConsolidated * thick
            MySL.UnitWeightTotal += sl.UnitWeightTotal * thick
            MySL.UnitWeightDry += sl.UnitWeightDry * thick
            MySL.PoissonRatio += sl.PoissonRatio * thick
            MySL.VAR_C += CDbl(CBool(sl.VAR_C)) * thick
            MySL.VAR_Su += CDbl(CBool(sl.VAR_Su)) * thick
            MySL.VAR_FR += CDbl(CBool(sl.VAR_FR)) * thick
            MySL.VAR_E += CDbl(CBool(sl.VAR_E)) * thick
            MySL.NormalisedOcr += sl.NormalisedOcr * thick
            MySL.ActiveCoefficientCv = MODsoils.Rankine_Ka(MySL.ConstantVolumeFrictionAngle, False)
            MySL.RankineActiveCoefficient = MODsoils.Rankine_Ka(MySL.FRpeak, False)
            MySL.PassiveCoefficientCv = MODsoils.Rankine_Kp(MySL.ConstantVolumeFrictionAngle, False)
            MySL.RankinePassiveCoefficient = MODsoils.Rankine_Kp(MySL.FRpeak, False)
            '
        End Sub
        ''' <summary>
        ''' Returns 8 for clay (type 1); for every other type it returns the MODsoils Rankine
        ''' passive coefficient of the friction angle.
        ''' </summary>
        Public Shared Function LimitOCRvalue(ByRef SL As EarthPressure.SoilLayer2) As Double
            Dim OCR As Double = 8
            If SL.SoilType = 1 Then Return OCR ' clay
            OCR = MODsoils.Rankine_Kp(SL.FrictionAngle, False)
            Return OCR
        End Function
#End Region

        ''' <summary>
        ''' Takes the absolute value, so the result is the same whichever of the two depths is
        ''' larger.
        ''' </summary>
        Public Function Thickness() As Double
            Return Math.Abs(EndDepth - StartDepth)
        End Function

        ''' <summary>
        ''' Builds layers from one sounding with the same pipeline as SetCPSoilProfiles, appends
        ''' each layer's averaged soil to SL and writes one boring layer per soil into MyB. Soil
        ''' indices are SL positions, so ResetSoils, which first passes 0 to RedimPreserve, changes
        ''' where the new soils land. SL and MyB are left untouched when the log yields no layers.
        ''' </summary>
        Public Sub SetSoilTypesAndBoring(ByRef ELref As Double, ByRef SL As List(Of EarthPressure.SoilLayer2), ByRef C As CptAnalysis.CptSounding, ByRef MyB As BoringHelpers.Boring, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByVal ResetSoils As Boolean = False, Optional ByVal SetFromNormalDist As Boolean = False)
            Dim s1 As New List(Of CPTprofiler)
            '
            SetFromCPTlog(C, MyI)
            SetSimilarSoilTypeLayers(s1, MyI)

            If s1.Count = 0 Then Return
            Dim Hmax As Double = 1 'm
            If MyI.UnitSystem > 1 Then Hmax = 0.25 ' ft
            If Me.HlayerMax > 0 Then Hmax = HlayerMax
            ' 
            Dim HmaxAbove As Double = Hmax * 3
            RemoveMergeOddLayers(s1, Hmax, HmaxAbove, gwater, MyI)
            '
            Dim Hmax1 As Double = Hmax * 2
            If Me.HsameLayer > 0 Then Hmax1 = HsameLayer
            SplitCPTclayProfiles(s1, Me.Su_Difference / 100, Hmax1, gwater, MyI)
            ' 
            RemoveMergeOddLayers(s1, Hmax)
            ' 
            MyB.Layers.Clear()
            ' A blank first layer is kept ahead of the soil layers; the sort below orders all of
            ' them by elevation.
            MyB.Layers.Add(New SoilLayer())
            Dim myS As New List(Of EarthPressure.SoilLayer2)
            If ResetSoils Then
                EarthPressure.SoilLayer2.RedimPreserve(SL, 0)
            End If
            '
            For i As Integer = 0 To s1.Count - 1
                Dim l As New SoilLayer
                Dim ns As Integer = SL.Count - 1
                SL.Add(New EarthPressure.SoilLayer2())
                ' Each layer's average becomes a new soil at the end of SL. With SetFromNormalDist
                ' it is replaced by the value at the RANGE_PERCENT level of its distribution.
                s1(i).AverageSL.CopyTo(SL(SL.Count - 1), False)
                If SetFromNormalDist Then
                    SL(SL.Count - 1) = SetWithNormalStatRange(SL(SL.Count - 1), RANGE_PERCENT)
                End If
                ' The index suffix keeps names unique; e.g. a clay named CL stored at index 5
                ' becomes CL-5.
                SL(SL.Count - 1).Name = SL(SL.Count - 1).Name & "-" & SL.Count - 1
                SL(SL.Count - 1).Color = GetSystemColor(SL.Count - 1)
                ' Elevation is rounded to one decimal; e.g. ELref 100 and start depth 3.27 give
                ' 96.7.
                l.EL = Math.Round(ELref - s1(i).StartDepth, 1)
                l.SoilTypeIndex = SL.Count - 1
                ' An OCR below 1 is raised to 1 before Ko is derived from it.
                l.OCR = Math.Max(s1(i).AverageSL.OCR, 1)
                l.Ko = s1(i).AverageSL.KoNormallyConsolidated * (l.OCR ^ s1(i).AverageSL.NormalisedOcr)
                MyB.Layers.Add(l)
            Next
            MyB.SortLayersBasedOnElevation()
            MyB.Z = ELref
            '
        End Sub
        '
        Public Sub SetFromCPTlog(ByRef C As CptAnalysis.CptSounding, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByVal IsRad As Boolean = False, Optional ByVal OptAdjustE As Boolean = True, Optional ByVal AdjustKoOCR As Boolean = True)
            ' 
            ' assume that K0 is the mean 
            CP.Clear()
            ' Each log point with SBTn above zero becomes a CPTsoilProf with properties from
            ' AdjustSoilProp. Points at zero or below, and points whose conversion throws, are
            ' skipped, so CP can have depth gaps and can end up empty.
            For i As Integer = 0 To C.LogPoints.GetUpperBound(0)
                ' 0 or below wic is sand as default??
                '
                If C.LogPoints(i).SBTn > 0 Then
                    Try
                        Dim CPt1 As New CPTsoilProf
                        C.LogPoints(i).AdjustSoilProp(CPt1.SL, MyI, IsRad, OptAdjustE, AdjustKoOCR)

                        ' Clay points are set undrained, with Eu equal to the elastic modulus and
                        ' zero cohesion; other soils get an exponent of 0.4 on the modulus.
                        If CPt1.SL.SoilType = Soil_Type.Clay Then
                            CPt1.SL.IsUndrained = True
                            CPt1.SL.IsDrained = False
                            CPt1.SL.Coefh = 0
                            CPt1.SL.Coefv = 1
                            CPt1.SL.ModulusExponent = 1
                            CPt1.SL.Eu = CPt1.SL.ElasticModulus
                            CPt1.SL.Cohesion = 0
                        Else
                            CPt1.SL.Coefh = 1
                            CPt1.SL.Coefv = 0
                            CPt1.SL.ModulusExponent = 0.4
                        End If
                        '' C to Pa
                        ' set sp  MyI
                        CPt1.SL.Cohesion *= 1 / MyI.ConvC
                        ' Su, like the cohesion above, is divided by the project's ConvC factor
                        ' after the soil type settings, so the zero cohesion of clay stays zero.
                        CPt1.SL.UndrainedShearStrength *= 1 / MyI.ConvC
                        ' IMPORTANT
                        ' FOR CPT SOILS 1=VS SOILS 2=LIMIT DIFFERENCE

                        CPt1.SL.Model = EarthPressure.SoilLayer2.PileModel.PYmodified_CSMM
                        CPt1.SL.SpringType = CPt1.SL.SpringType
                        CPt1.SL.EurRatio = 3


                        ' for Bond calcilation
                        '
                        Dim R As Integer = 1
                        ' R and nType select the estimate variants: 1 and 1 by default, 3 and 2
                        ' for clay. Gravel and silt scale the bond by 1.45 and 0.7.
                        Dim nType As Integer = 1
                        Dim BondEstimate As Double = 1
                        If CPt1.SL.SoilType = Soil_Type.Clay Then
                            R = 3 '   undrained shear strength Su (psf), rodriquez and Byrant (1999). 
                            nType = 2 'SPT measurement taken directly at a depth near the base of the pile,(Brown et al., 1989; Horvath et al., 1983
                        ElseIf CPt1.SL.SoilType = Soil_Type.Gravel Then
                            BondEstimate = 1.45 ' senso factor
                        ElseIf CPt1.SL.SoilType = Soil_Type.Silt Then
                            BondEstimate = 0.7 ' senso factor
                        End If

                        ' The bond comes from the point's mean N60: first a PL estimate from
                        ' MODsoils, then the Bustamante bond from PL, scaled by the soil factor.
                        Dim mySPT As Double = C.LogPoints(i).MeanN60
                        ' Applying equations
                        Dim PL As Double = MODsoils.EstimatePLfromSPT(mySPT, MyI.UnitSystem, nType)
                        CPt1.SL.Bond = BondEstimate * MODsoils.Soil_EST_BondPL_Bustamante(PL, MyI.UnitSystem, R)
                        CPt1.StartDepth = C.LogPoints(i).StartDepth
                        CPt1.EndDepth = C.LogPoints(i).EndDepth
                        '     
                        CP.Add(CPt1)
                    Catch ex As Exception
                    End Try
                End If

            Next
            '
            If CP.Count > 0 Then
                ' Profiler depths follow the first and last kept points; with none kept they keep
                ' their former values.
                StartDepth = CP(0).StartDepth
                EndDepth = CP(CP.Count - 1).EndDepth
            End If

        End Sub

#Region "split profiles based on similar soil type"
        ' identified similar soil type layers
        Public Sub SetSimilarSoilTypeLayers(ByRef SLP As List(Of CPTprofiler), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' Clears SLP, then cuts CP into runs of equal soil type, each a CPTprofiler with its
            ' own averaged soil; e.g. types Sand, Sand, Clay, Clay, Clay, Sand give runs 0 to 1, 2
            ' to 4 and 5 to 5.
            SLP.Clear()
            Dim I1 As Integer
            Try

                For I1 = 0 To CP.Count - 1
                    Dim I2 As Integer = FindNextLastSimilarSLtype(I1)
                    Dim My_SL As New CPTprofiler

                    My_SL.StartDepth = CP(I1).StartDepth
                    ' Depths are set before averaging because SetAverageSoilProperties puts them
                    ' into the description.
                    My_SL.EndDepth = CP(I2).EndDepth
                    For i7 As Integer = I1 To I2
                        My_SL.CP.Add(CP(i7))
                    Next
                    My_SL.AverageSL = My_SL.SetAverageSoilProperties(MyI)
                    ' 
                    SLP.Add(My_SL)
                    ' Jumping to the run's last index lets Next move on to the first point of the
                    ' next run.
                    I1 = I2
                Next
            Catch ex As Exception
                I1 = I1
            End Try
        End Sub

        ''' <summary>
        ''' Drops every layer except the first whose thickness is at or below Hmax; no other layer
        ''' takes over its depth range. It runs from the end so that removals do not shift the
        ''' indices still to visit.
        ''' </summary>
        Public Sub RemoveMergeOddLayers(ByRef SLP As List(Of CPTprofiler), ByRef Hmax As Double)
            If SLP.Count > 1 Then
                For i1 As Integer = SLP.Count - 1 To 1 Step -1

                    If SLP(i1).Thickness <= Hmax Then
                        ' layer too small
                        If SLP.Count > 1 Then SLP.RemoveAt(i1)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Like the two-argument form, but a thin layer is merged into the layer before it when
        ''' that one is no thicker than HmaxAbove, with the average recomputed; otherwise it is
        ''' simply dropped. The first layer is never removed.
        ''' </summary>
        Public Sub RemoveMergeOddLayers(ByRef SLP As List(Of CPTprofiler), ByRef Hmax As Double, ByRef HmaxAbove As Double, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            If SLP.Count > 1 Then
                For i1 As Integer = SLP.Count - 1 To 1 Step -1

                    If SLP(i1).Thickness <= Hmax Then
                        ' layer too small
                        If SLP.Count > 1 And i1 >= 1 Then
                            ' merge layer to previous, if previous is small
                            If SLP(i1 - 1).Thickness <= HmaxAbove Then SLP(i1 - 1) = MergeCPTprofilers(SLP(i1 - 1), SLP(i1), gwater, MyI, True)
                            SLP.RemoveAt(i1)
                        End If
                    End If
                Next
            End If

        End Sub


        ''' <summary>
        ''' Returns the index of the last point in the run of equal soil type that starts at i1;
        ''' e.g. types Sand, Sand, Clay from i1 = 0 give 1, and a run that reaches the end gives
        ''' CP.Count - 1.
        ''' </summary>
        Public Function FindNextLastSimilarSLtype(ByRef i1 As Integer) As Integer
            Dim I2 As Integer = i1
            If i1 = CP.Count - 1 Then Return i1
            '
            For i3 As Integer = i1 + 1 To CP.Count - 1
                If CP(i3).SL.SoilType <> CP(i1).SL.SoilType Then
                    I2 = i3 - 1
                    GoTo 100
                End If
            Next
            I2 = CP.Count - 1
100:        Return I2
        End Function

        ''' <summary>
        ''' Combines the points of two profiles into a new one. The profile with the larger start
        ''' depth contributes all its points first, and the other's points are kept only if they
        ''' start no deeper than that profile's last end depth. The depth range runs from the first
        ''' profile's start to the other's end. With ResetAverage, the average is rebuilt from the
        ''' combined points, and when clay is involved, cohesion and friction come from the clay
        ''' weighting helpers and the soil type from the other profile.
        ''' </summary>
        Public Function MergeCPTprofilers(ByRef SL1 As CPTprofiler, ByRef SL2 As CPTprofiler, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByRef ResetAverage As Boolean = False) As CPTprofiler
            Dim SLC As New CPTprofiler
            Dim L1 As Double

            If SL1.StartDepth > SL2.StartDepth Then
                SLC.CP.AddRange(SL1.CP)
                L1 = SL1.CP(SL1.CP.Count - 1).EndDepth
                For i As Integer = 0 To SL2.CP.Count - 1
                    If SL2.CP(i).StartDepth <= L1 Then SLC.CP.Add(SL2.CP(i))
                Next
                SLC.StartDepth = SL1.StartDepth
                SLC.EndDepth = SL2.EndDepth
            Else
                SLC.CP.AddRange(SL2.CP)
                L1 = SL2.CP(SL2.CP.Count - 1).EndDepth
                For i As Integer = 0 To SL1.CP.Count - 1
                    If SL1.CP(i).StartDepth <= L1 Then SLC.CP.Add(SL1.CP(i))
                Next
                SLC.StartDepth = SL2.StartDepth
                SLC.EndDepth = SL1.EndDepth
            End If
            If ResetAverage Then
                SLC.AverageSL = SLC.SetAverageSoilProperties(MyI)
                ' If both profiles are clay, both blocks run, and the second one sets the values
                ' last.
                If SL1.AverageSL.SoilType = Soil_Type.Clay Or SL2.AverageSL.SoilType = Soil_Type.Clay Then
                    ' clay
                    If SL1.AverageSL.SoilType = Soil_Type.Clay Then
                        SLC.AverageSL.Cohesion = AverageSLclayC(SL1, SL2)
                        SLC.AverageSL.SoilType = SL2.AverageSL.SoilType
                        SLC.AverageSL.FrictionAngle = AverageSLclayPHI(SL1, SL2)
                    End If
                    If SL2.AverageSL.SoilType = Soil_Type.Clay Then
                        SLC.AverageSL.Cohesion = AverageSLclayC(SL2, SL1)
                        SLC.AverageSL.SoilType = SL1.AverageSL.SoilType
                        SLC.AverageSL.FrictionAngle = AverageSLclayPHI(SL2, SL1)
                    End If
                End If
            End If
            ' MODsoils.ResetSoilsToRankine runs on every result, whether averaged or not.
            MODsoils.ResetSoilsToRankine(SLC.AverageSL)
            Return SLC
        End Function

        ''' <summary>
        ''' Thickness-weighted cohesion in which the clay side counts with half its Su; e.g. clay Su
        ''' 50 over 2 and non-clay cohesion 0 over 1 give (0.5 x 50 x 2 + 0) / 3, about 16.7.
        ''' </summary>
        Public Function AverageSLclayC(ByRef SLclay As CPTprofiler, ByRef SLnonclay As CPTprofiler) As Double
            Return (0.5 * SLclay.AverageSL.UndrainedShearStrength * Math.Abs(SLclay.EndDepth - SLclay.StartDepth) + SLnonclay.AverageSL.Cohesion * Math.Abs(SLnonclay.EndDepth - SLnonclay.StartDepth)) / (Math.Abs(SLclay.EndDepth - SLclay.StartDepth) + Math.Abs(SLnonclay.EndDepth - SLnonclay.StartDepth))
        End Function

        ''' <summary>
        ''' Thickness-weighted friction angle in which the clay side counts with a quarter of its
        ''' angle; e.g. clay 20 over 2 and sand 32 over 1 give (0.25 x 20 x 2 + 32) / 3 = 14.
        ''' </summary>
        Public Function AverageSLclayPHI(ByRef SLclay As CPTprofiler, ByRef SLnonclay As CPTprofiler) As Double
            Return (0.25 * SLclay.AverageSL.FrictionAngle * Math.Abs(SLclay.EndDepth - SLclay.StartDepth) + SLnonclay.AverageSL.FrictionAngle * Math.Abs(SLnonclay.EndDepth - SLnonclay.StartDepth)) / (Math.Abs(SLclay.EndDepth - SLclay.StartDepth) + Math.Abs(SLnonclay.EndDepth - SLnonclay.StartDepth))
        End Function



        ''' <summary>
        ''' Replaces each clay profile by its Su pieces when splitting gives more than one. Walking
        ''' from the end keeps the inserted pieces from shifting indices still to visit.
        ''' </summary>
        Public Sub SplitCPTclayProfiles(ByRef SLP As List(Of CPTprofiler), ByRef SuDiffSTD As Double, ByRef Hmax As Double, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            For i As Integer = SLP.Count - 1 To 0 Step -1
                If SLP(i).AverageSL.SoilType = Soil_Type.Clay Then
                    Dim SLP1 As New List(Of CPTprofiler)
                    SLP1 = SLP(i).SplitCPTclayProfile(SuDiffSTD, Hmax, gwater, MyI)
                    If SLP1.Count > 1 Then
                        SLP.RemoveAt(i)
                        SLP.InsertRange(i, SLP1)
                    End If
                End If
            Next

        End Sub
        '
        ' split cpt clay profiles based on average std.dev of su for diff su layers
        ' merge all layers with total height less the Hmax
        Public Function SplitCPTclayProfile(ByRef SuDiffSTD As Double, ByRef Hmax As Double, ByRef gwater As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As List(Of CPTprofiler)
            ' Splits this clay run where Su leaves a band of SuDiffSTD times the local window
            ' average, and keeps only pieces at least Hmax thick.
            Dim SLP As New List(Of CPTprofiler)
            ' find upper and lower Su deviation values based on total Su average 
            Dim nThick As Integer = Hmax / (CP(0).EndDepth - CP(0).StartDepth)
            nThick = Math.Max(nThick, 2)
            ''
            If nThick > 0 Then
                Dim SuAve As Double = AverageSL.UndrainedShearStrength
                Dim nMax As Integer = CP.Count - 1
                ' set up list with average thickness Su 
                Dim mySUave As New List(Of Double)
                Dim mySUs As New List(Of Double)
                ' a large number
                Dim SuMax As Double = 300 '  unknown soil
                If MyI.UnitSystem > 1 Then SuMax = gwater * 1.5

                For i As Integer = 0 To nMax
                    ' Points without a positive Su take SuMax in their place.
                    If CP(i).SL.UndrainedShearStrength > 0 Then
                        mySUs.Add(CP(i).SL.UndrainedShearStrength)
                    Else
                        mySUs.Add(SuMax)
                    End If
                Next
                '
                Dim s1 As Double
                Dim s2 As Integer
                Dim c1 As Integer

                ' Forward windows give one average per start index i1, over points i1 to i1 +
                ' nThick, capped at the last point.
                For i1 As Integer = 0 To Math.Max(nMax - nThick, 0)
                    Dim i2 As Integer = mySUs.Count - 1
                    i2 = Math.Min(i1 + nThick, i2)
                    s1 = List_FindAverage(mySUs, i1, i2)
                    mySUave.Add(s1)
                Next
                '
                For i1 As Integer = nMax To Math.Max(nMax - nThick + 1, 1) Step -1
                    s1 = List_FindAverage(mySUs, Math.Max(i1 - nThick, 0), i1)
                    If s1 > 0 Then
                        mySUave.Add(s1)
                    End If
                Next
                ' split cpt profile
                c1 = 0
                nMax = mySUave.Count - 1
                Dim c2 As Integer
                Dim c3 As Integer
                Dim s3 As Double
                For i1 As Integer = 0 To nMax
                    Try
                        ' The band half-width comes from the current window average; e.g. an
                        ' average of 40 with SuDiffSTD 0.25 gives 10. c2 is the last window still
                        ' in the band from i1, and c3 is the last point from c2 whose Su stays in
                        ' it.
                        s3 = mySUave(i1) * SuDiffSTD
                        c2 = ListFindLastNextNumberWithinRange(mySUave, i1, mySUave(i1), s3)
                        c3 = ListFindLastNextNumberWithinRange(mySUs, c2, mySUave(i1), s3)
                        '
                        Dim ProfilerX As New CPTprofiler
                        ' A piece from c1 to c3 is kept only when it is at least Hmax thick;
                        ' otherwise c1 stays, so the next piece starts at the same point and
                        ' absorbs the thin stretch.
                        ProfilerX = SetFromExisting(c1, c3, MyI)
                        ProfilerX.ResetDepths()
                        If ProfilerX.Thickness >= Hmax Then
                            SLP.Add(ProfilerX)
                            ' start a next one
                            c1 = c3 + 1
                        End If
                        '
                        i1 = c3
                        ' Next continues after c3, and reaching the last window stops the scan.
                        If i1 = nMax Then
                            Exit For
                        End If
                    Catch ex As Exception
                        i1 = i1
                    End Try
                Next
            End If

            '
            If SLP.Count > 0 Then
                Dim cLast As Integer = SLP.Count - 1
                ' The last piece's end depth is set to this run's own end depth.
                SLP(cLast).EndDepth = Me.EndDepth
            End If

            Return SLP
        End Function

        ''' <summary>
        ''' Builds a profiler from copies of points i1 to i2 and averages them. Its depths are not
        ''' set here, so the caller runs ResetDepths, as SplitCPTclayProfile does.
        ''' </summary>
        Public Function SetFromExisting(ByRef i1 As Integer, ByRef i2 As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As CPTprofiler
            Dim SL1 As New CPTprofiler

            For i3 As Integer = i1 To i2
                Dim SL As New CPTsoilProf
                Me.CP(i3).Copy(SL)
                SL1.CP.Add(SL)
            Next
            SL1.AverageSL = SL1.SetAverageSoilProperties(MyI)

            Return SL1
        End Function

        ''' <summary>
        ''' Returns the index just before the first entry after i1 that is not within TOL of VALave,
        ''' or the last index when every later entry passes; e.g. if entry 2 is the first to fail
        ''' from i1 = 0, the result is 1.
        ''' </summary>
        Public Function ListFindLastNextNumberWithinRange(ByRef L As List(Of Double), ByRef i1 As Integer, ByRef VALave As Double, ByRef TOL As Double) As Integer
            Dim I2 As Integer = i1
            ' 
set_loop:
            For i As Integer = i1 + 1 To L.Count - 1
                If VAL_IsWithinTolerance(L(i), VALave, TOL) = False Then
                    I2 = i - 1
                    GoTo set_end
                End If
            Next
            I2 = L.Count - 1
set_end:
            Return I2
        End Function

        ''' <summary>
        ''' Sets the depth range from the first and last point of CP; an empty CP leaves it
        ''' unchanged.
        ''' </summary>
        Public Sub ResetDepths()
            If CP.Count > 0 Then
                StartDepth = CP(0).StartDepth
                EndDepth = CP(CP.Count - 1).EndDepth
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Starts from a copy of the middle point's soil, so soil type, model and other fields that
        ''' are not averaged come from that point. It then overwrites the main properties with
        ''' unweighted means over all points, so CP must not be empty.
        ''' </summary>
        Public Function SetAverageSoilProperties(ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional DoRound As Boolean = True) As EarthPressure.SoilLayer2
            Dim SL As New EarthPressure.SoilLayer2

            Dim nMax As Integer = CP.Count - 1
            ' same number as to middle of the profile
            nMax = nMax / 2
            CP(nMax).SL.CopyTo(SL, False)
            SL.FrictionAngle = ReturnAveragePHI()
            SL.FRpeak = ReturnAveragePHIpeak()
            SL.ConstantVolumeFrictionAngle = ReturnAveragePHIcv()
            ' The constant-volume angle is first derived from the peak angle; for soils other than
            ' clay it is then replaced by the mean friction angle.
            SL.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SL.FRpeak * Math.PI / 180) / 1.5) * 180 / Math.PI
            SL.ElasticModulus = ReturnAverageE()
            SL.UndrainedShearStrength = ReturnAverageSu()
            SL.Cohesion = ReturnAverageC()
            SL.OCR = ReturnAverageOCR()
            SL.KoNormallyConsolidated = ReturnAverageKoNC()
            SL.UnitWeightTotal = ReturnAverageGT()
            SL.UnitWeightDry = ReturnAverageGD()
            SL.PoissonRatio = ReturnAverageV()
            If SL.SoilType <> Soil_Type.Clay Then
                ' gravel , sand or silt -- set Fcv equal to peak
                SL.ConstantVolumeFrictionAngle = SL.FrictionAngle
                SL.FRpeak = SL.FRpeak
            End If
            If DoRound Then
                SL.FrictionAngle = Math.Round(SL.FrictionAngle, 1)
                SL.ConstantVolumeFrictionAngle = Math.Round(SL.ConstantVolumeFrictionAngle, 1)
                SL.FRpeak = Math.Round(SL.FRpeak, 1)
                SL.UnitWeightDry = Math.Round(SL.UnitWeightDry, 1)
                SL.UnitWeightTotal = Math.Round(SL.UnitWeightTotal, 1)
                ' Su and cohesion are rounded to the project's RoundF digits, angles and unit
                ' weights to 1 decimal, the modulus to whole units and OCR to 2 decimals.
                SL.UndrainedShearStrength = Math.Round(SL.UndrainedShearStrength, MyI.RoundF)
                SL.Cohesion = Math.Round(SL.Cohesion, MyI.RoundF)
                SL.ElasticModulus = Math.Round(SL.ElasticModulus, 0)
                SL.OCR = Math.Round(SL.OCR, 2)
            End If
            '
            SL.ActiveCoefficientCv = MODsoils.Rankine_Ka(SL.ConstantVolumeFrictionAngle, False)
            SL.RankineActiveCoefficient = MODsoils.Rankine_Ka(SL.FRpeak, False)
            SL.PassiveCoefficientCv = MODsoils.Rankine_Kp(SL.ConstantVolumeFrictionAngle, False)
            SL.RankinePassiveCoefficient = MODsoils.Rankine_Kp(SL.FRpeak, False)
            ' standard deviation of the GOOD properties
            ' setting standard deviation
            SL.VAR_C = CBool(ReturnStandardDevC())
            SL.VAR_Su = CBool(ReturnStandardDevSu())
            SL.VAR_FR = CBool(ReturnStandardDevPHI())
            SL.VAR_E = CBool(ReturnStandardDevE()) '' JUST SET TRUE OR NOT TRUE OR CONSTANT
            '
            SL.Krm = 0.00005
            SL.kReese = 20
            If MyI.UnitSystem > 1 Then
                SL.kReese = 8000 ' lb/in3
            End If
            Dim SType As String
            Dim Sname As String
            ' PYmodel
            Select Case SL.SoilType
                Case Soil_Type.Sand
                    SType = "Sand"
                    Sname = "S"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_API_SAND
                Case Soil_Type.Silt
                    SType = "Silt"
                    Sname = "ML"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_Welch_EPRI
                Case Soil_Type.IGM
                    SType = "IGM"
                    Sname = "IGM"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_API_SAND
                Case Soil_Type.Gravel
                    SType = "Gravel"
                    Sname = "GR"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_API_SAND
                Case Soil_Type.Rock
                    SType = "Rock"
                    Sname = "R"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_Liq_Lime
                Case Soil_Type.Clay
                    SType = "Clay"
                    Sname = "CL"
                    SL.PYmodel = EarthPressure.SoilLayer2.PY_Model.PY_API_SOFT_CLAY
                    SL.e50 = 0.02
            End Select
            SL.Name = Sname
            ' The description uses this profiler's current depths, rounded to 2 decimals; e.g.
            ' Clay, from depth 1.5 to 4.25.
            SL.Description = SType & ", from depth " & Math.Round(StartDepth, 2) & " to " & Math.Round(EndDepth, 2)
            '
            Return SL
        End Function

        ''' <summary>
        ''' Returns a clone of MySL with friction angle, cohesion, modulus and, for clay, Su
        ''' replaced by what xAtCumulativeDensityFunction returns for the property, its VAR value
        ''' and RANGE_PERCENT over 100. Negative friction, cohesion and modulus results are raised
        ''' to 0.
        ''' </summary>
        Public Function SetWithNormalStatRange(ByRef MySL As EarthPressure.SoilLayer2, ByRef RANGE_PERCENT As Double) As EarthPressure.SoilLayer2
            Dim SL As EarthPressure.SoilLayer2 = MySL.Clone(False)
            '
            Dim FilterP As Double = RANGE_PERCENT / 100

            SL.FrictionAngle = xAtCumulativeDensityFunction(MySL.FrictionAngle, MySL.VAR_FR, FilterP)
            SL.FrictionAngle = Math.Max(SL.FrictionAngle, 0)
            SL.Cohesion = xAtCumulativeDensityFunction(SL.Cohesion, MySL.VAR_C, FilterP)
            SL.Cohesion = Math.Max(SL.Cohesion, 0)
            If SL.SoilType = Soil_Type.Clay Then
                SL.UndrainedShearStrength = xAtCumulativeDensityFunction(SL.UndrainedShearStrength, MySL.VAR_Su, FilterP)
                SL.UndrainedShearStrength = Math.Max(SL.UndrainedShearStrength, SL.UndrainedShearStrength / 3)
            End If
            ' using cu /3 for upper values for err on the side of safety
            SL.ElasticModulus = xAtCumulativeDensityFunction(SL.ElasticModulus, MySL.VAR_E, FilterP)
            SL.ElasticModulus = Math.Max(SL.ElasticModulus, 0)

            Return SL
        End Function
        '
#Region "set up soil average and std deviation properties"
        ''' <summary>
        ''' The Return functions each build a list of one property over every point in CP and hand
        ''' it to List_FindAverage or GetStandardDeviation; each point counts equally, whatever its
        ''' thickness.
        ''' </summary>
        Public Function ReturnAveragePHI() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.FrictionAngle)
            Next
            Return List_FindAverage(my1)
        End Function

        ''' <summary>
        ''' Feeds the VAR_FR flag in SetAverageSoilProperties.
        ''' </summary>
        Public Function ReturnStandardDevPHI() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.FrictionAngle)
            Next
            Return GetStandardDeviation(my1)
        End Function


        ''' <summary>
        ''' SetAverageSoilProperties overwrites this result with the value derived from the peak
        ''' angle.
        ''' </summary>
        Public Function ReturnAveragePHIcv() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.ConstantVolumeFrictionAngle)
            Next
            Return List_FindAverage(my1)
        End Function

        Public Function ReturnAveragePHIpeak() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.FRpeak)
            Next
            Return List_FindAverage(my1)
        End Function

        Public Function ReturnAverageGT() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.UnitWeightTotal)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageGD() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.UnitWeightDry)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageE() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.ElasticModulus)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageOCR() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.OCR)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageKoNC() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.KoNormallyConsolidated)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageSu() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.UndrainedShearStrength)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageC() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.Cohesion)
            Next
            Return List_FindAverage(my1)
        End Function
        Public Function ReturnAverageV() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.PoissonRatio)
            Next
            Return List_FindAverage(my1)
        End Function

        '
        '
        Public Function ReturnStandardDevC() As Double
            ' Spread of cohesion over the points, feeding the VAR_C flag.
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.Cohesion)
            Next
            Return GetStandardDeviation(my1)
        End Function
        Public Function ReturnStandardDevSu() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.UndrainedShearStrength)
            Next
            Return GetStandardDeviation(my1)
        End Function
        Public Function ReturnStandardDevE() As Double
            Dim my1 As New List(Of Double)
            For i As Integer = 0 To CP.Count - 1
                my1.Add(CP(i).SL.ElasticModulus)
            Next
            Return GetStandardDeviation(my1)
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Profiles of one sounding, with a parallel IsMatched flag per profile for the greedy
    ''' cross-CPT grouping; ResetMatched must be called after c is filled.
    ''' </summary>
    Public Class CPTprofilerList
        Public c As New List(Of CPTprofiler)
        Public IsMatched() As Boolean
        Public Sub ResetMatched()
            Dim n As Integer = c.Count - 1
            If n >= 0 Then
                ' ReDim without Preserve gives a fresh array of False values, one per profile.
                ReDim IsMatched(n)
            Else
                IsMatched = Nothing
            End If
            '
        End Sub
    End Class
    ''' <summary>
    ''' One log interval of a sounding: its converted soil, its depth range and an SBT index.
    ''' </summary>
    Public Class CPTsoilProf
        Public SL As New EarthPressure.SoilLayer2
        Public StartDepth As Double
        Public EndDepth As Double
        Public SBTNtype As Integer ' index of the SBT
        Public Sub Copy(ByRef C2 As CPTsoilProf)
            ' A Nothing target is replaced by a new instance, and since C2 is ByRef, the caller's
            ' variable receives it.
            If C2 Is Nothing Then C2 = New CPTsoilProf
            SL.CopyTo(C2.SL, False)
            C2.StartDepth = StartDepth
            C2.EndDepth = EndDepth
            C2.SBTNtype = SBTNtype
        End Sub
    End Class

    ''' <summary>
    ''' Profiles from several soundings judged alike, with the SL index of the soil built for them;
    ''' the index is -1 until assigned.
    ''' </summary>
    Public Class CPTmatchLayer
        Public v As New List(Of CPT_profile_Index)

        Public soilType As Integer = -1 ' index of the SBT
    End Class
    ''' <summary>
    ''' Locates one profile by the sounding's index in the CPT list and the profile's index within
    ''' that sounding's list.
    ''' </summary>
    Public Structure CPT_profile_Index
        Public CPT_Index As Integer
        Public ProfileIndex As Integer
    End Structure
End Module
