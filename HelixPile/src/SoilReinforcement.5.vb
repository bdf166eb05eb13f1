Partial Module SoilReinforcement

    ''' <summary>
    ''' Designs one support for one stage j, following the same type dispatch as
    ''' Update_SupportDesign. The factors are read through SetDesignFactorsForSupport, this stage's
    ''' result slots are reset, then the support is checked by type or zeroed when inactive. UseFE
    ''' chooses between the FE and non-FE slab moment routines for Type 3.
    ''' </summary>
    Public Sub UpdateSingleSupportDesign(ByRef sup As Support, ByRef j As Integer, ByRef wall As WallAnalysis.RetainingWall, _
                                         ByRef boring As BoringHelpers.Boring, ByRef m As Integer, ByRef waleList As List(Of EarthPressure.SoilLayer2), _
                                         ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef k As Integer, _
                                         ByRef UseNewQs As Boolean, ByRef secondaryAdded As Boolean, ByRef FileResultsPath As String, _
                                         ByRef ResultsPath As String, ByRef model As CountryLookup.ProjectModel, Optional ByVal UseFE As Boolean = False)

        Dim stg As Integer
        Dim name As String

        ' Every one of these starting values is reassigned by SetDesignFactorsForSupport before it
        ' is read. limitstates is the exception: it starts False and changes only in the code-set
        ' branch.
        Dim fs As Double = BinaryResources.GetDouble(9)
        Dim FS_Perm As Double = BinaryResources.GetDouble(9)
        Dim FS_Temp As Double = BinaryResources.GetDouble(9)
        Dim UsePermanentSettings As Boolean = False
        Dim Su As Double = BinaryResources.GetDouble(230)
        Dim Su_D As Double = BinaryResources.GetDouble(51)
        Dim Mu_u As Double = BinaryResources.GetDouble(9)
        Dim Mu_p As Double = BinaryResources.GetDouble(9)
        Dim FS_sliding As Double = BinaryResources.GetDouble(9)
        Dim Mu_L As Double = BinaryResources.GetDouble(9)
        Dim FS_STR_WALE As Double = BinaryResources.GetDouble(9)
        Dim limitstates As Boolean

        ' Outputs map by position: fs→Fr, FS_Perm→Fa (the F_ANCH_T value), FS_Temp→Fs (the
        ' F_ANCH_P value), UsePermanentSettings→apd, Su→Fm1, Su_D→FM2, Mu_u→FM3, Mu_p→FM4,
        ' FS_sliding→FMt1, Mu_L→Fq1, FS_STR_WALE→Fq2, limitstates→Ftotref. A Boolean passed to a
        ' Double ByRef parameter becomes True only if it ends up nonzero.
        SetDesignFactorsForSupport(designSection, j, codeSet, fs, FS_Perm, FS_Temp, _
                                UsePermanentSettings, Su, Su_D, Mu_u, Mu_p, FS_sliding, Mu_L, FS_STR_WALE, limitstates)

        ' Clears this stage's formula record so the design writes a fresh report. MyXML(j) must
        ' already exist.
        sup.MyXML(j).Formulas.Clear()

        ' AuxValue11 is created on demand with IsActive's upper bound.
        If sup.AuxValue11 Is Nothing Then ReDim Preserve sup.AuxValue11(sup.IsActive.GetUpperBound(0))

        sup.AuxValue11(j) = 0.0#
        ' Starting ratios from the resource table. Only Types 6 and 7 overwrite them.
        sup.SubgradeReactions(j) = BinaryResources.GetDouble(3)
        sup.UtilizationStr(j) = BinaryResources.GetDouble(3)
        sup.StressCheck(j) = 0.0#

        If sup.StageLabel1 Is Nothing Then ReDim Preserve sup.StageLabel1(sup.IsActive.GetUpperBound(0))

        If sup.StageLabel2 Is Nothing Then ReDim Preserve sup.StageLabel2(sup.IsActive.GetUpperBound(0))
        sup.StageLabel1(j) = ""
        sup.StageLabel2(j) = ""

        If sup.IsActive(j) Then

            ' fs is reset to 0 and stays 0 unless code factors are in use. Type 3 later passes (fs
            ' > 1) as a flag, so with code factors off that flag is False.
            fs = 0.0#
            name = ""

            ' Non-permanent supports take FS_Perm, which holds the F_ANCH_T value, and permanent
            ' ones take FS_Temp, which holds the F_ANCH_P value.
            If UsePermanentSettings Then
                If sup.IsPermanent = False Then
                    fs = FS_Perm
                    name = "L3.2 Permanent FS_str = " & Math.Round(fs, 2)
                Else
                    fs = FS_Temp
                    name = "L3.2 Permanent FS_str = " & Math.Round(fs, 2)
                End If
            End If

            ' The same type codes as Update_SupportDesign. Unlisted types keep only the resets
            ' above.
            Select Case sup.Type

                Case 0
                    'Tieback
                    Dim tbk As New StrutChecker
                    tbk.PerformTiebackChecks(sup, stg, j, designSection, FS_sliding, codeSet, secondaryAdded, fs, Mu_p, Mu_L, _
                                             wall, waleList, boring, UseNewQs, _
                                             FileResultsPath, ResultsPath, name, CountryLookup.Project3D)
                Case 1
                    'Independent strut
                    Dim strut As New StrutChecker
                    ' Strut and raker checks receive limitstates and the code-set wall factor
                    ' FS_STR_WALE.
                    strut.PerformStrutSTRchecks(sup, j, stg, designSection, limitstates, FS_STR_WALE, model)

                Case 2
                    'Raker
                    Dim strut As New StrutChecker
                    strut.PerformRakerSTRchecks(sup, j, stg, designSection, limitstates, FS_STR_WALE, model)

                Case 3
                    'Slab Support

                    sup.ResultsExist(j) = False
                    ' The wall FS here starts at 0. The stage's FS_STR_Wall replaces it when
                    ' enabled, and FS_STR_WALE replaces that when limitstates is set. For example,
                    ' stage FS 1.4 with limitstates off gives 1.4.
                    sup.AuxValue11(j) = 0
                    Dim FS_STR As Double = 0.0#
                    If designSection.Walls(0).Stages(j).UseWallFS = True Then FS_STR = designSection.Walls(0).Stages(j).FS_STR_Wall
                    If limitstates Then FS_STR = FS_STR_WALE
                    sup.FS_ULT(j) = FS_STR

                    ' The optional UseFE argument, not the section's FE setting, picks the
                    ' routine. It defaults to the non-FE one.
                    If UseFE = False Then
                        SlabSupportFactoredMomentsShears(sup, j, model.Slabs(sup.Index), Su, Su_D, designSection.ProjectInfo, model.Slabs, model.Concrete)
                    Else
                        SlabSupportFactoredMomentsShearsFEM(sup, j, model.Slabs(sup.Index), Su, Su_D, designSection.ProjectInfo, model.Concrete)
                    End If


                    Dim checker As New StrutChecker
                    ' The flag argument is True only when fs exceeds 1, e.g. fs 1.35 gives True
                    ' and fs 0 gives False.
                    checker.GenerateFiles_SlabSupportOneStage(designSection, stg, model.Concrete, model.RebarSteel, SlabDesign.MaterialCodes(designSection.ConcCodeIndex), FileResultsPath, m, ResultsPath, j, (fs > 1), FS_STR, sup.MyXML(j), model.Slabs, sup)


                Case 4
                    'Pullout
                    sup.ResultsExist(j) = False

                    ' Types 4 and 5 zero their capacities and primary moment and leave
                    ' ResultsExist False.
                    sup.PultGEO(j) = 0
                    sup.PallGEO(j) = 0
                    sup.PallSTR(j) = 0
                    sup.PultSTR(j) = 0
                    sup.StressCheck(j) = 0
                    sup.MomentsPrimary(j) = 0

                Case 5
                    'Pullout
                    sup.ResultsExist(j) = False

                    sup.PultGEO(j) = 0
                    sup.PallGEO(j) = 0
                    sup.PallSTR(j) = 0
                    sup.PultSTR(j) = 0
                    sup.StressCheck(j) = 0
                    sup.MomentsPrimary(j) = 0


                Case 6
                    'Pullout
                    sup.ResultsExist(j) = False

                    ' Type 6 zeroes everything, including UtilizationStr, then sets the wall FS
                    ' with the same precedence as Type 3. Loads and moments must be computed
                    ' before the capacity.
                    sup.PultGEO(j) = 0
                    sup.PallGEO(j) = 0
                    sup.PallSTR(j) = 0
                    sup.PultSTR(j) = 0
                    sup.StressCheck(j) = 0
                    sup.UtilizationStr(j) = 0
                    sup.MomentsPrimary(j) = 0
                    Dim FS_STR As Double = 0.0#
                    If designSection.Walls(0).Stages(j).UseWallFS = True Then FS_STR = designSection.Walls(0).Stages(j).FS_STR_Wall
                    If limitstates Then FS_STR = FS_STR_WALE
                    sup.FS_ULT(j) = FS_STR

                    BeamDesignHelpers.Entries(sup.Index).CalculateSupportLoadsAndMoments(sup, j, model.DesignLoads, FS_STR, designSection)

                    'Determine the strength of the pullout for a given FS_str
                    BeamDesignHelpers.Entries(sup.Index).CalculateCapacity(sup, model.DesignLoads, j, k, stg, SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL), SlabDesign.MaterialCodes(designSection.ConcCodeIndex), model.Concrete, model.Steel, model.RebarSteel, designSection.ProjectInfo, designSection, FS_STR, model.Connectors2)

                Case 7
                    'Pile walls
                    Dim stage As Integer = -designSection.Walls(sup.WallIndex).Stages(j).DR_Side
                    Dim LAP = PileAnalysisModule.PileAnalyzer.PerformSupportPileAnalysisOneStage(designSection, sup, waleList, j, designSection.UseFE(), model, stage)

                    ' The geotechnical capacities are always taken from the compression results,
                    ' whatever the sign of the axial force.
                    sup.PallGEO(j) = LAP.PallGEO(j)
                    sup.PultGEO(j) = LAP.PultGEO(j)
                    sup.PultSTR(j) = LAP.PultSTR(j)
                    sup.PallSTR(j) = LAP.PallSTR(j)
                    sup.StressCheck(j) = LAP.StressCheck(j)
                    sup.SubgradeReactions(j) = LAP.StressCheckGEO(j)
                    sup.UtilizationStr(j) = LAP.StressCheckSTR(j)
                    sup.ResultsExist(j) = LAP.ResultsExist(j)

                    'Copy results so that graphs are built accordingly
                    LAP.CopyStageResults(sup.AnchorData, j)

                Case 8
                    ' Types 8 to 10 share one capacity routine, which writes into this stage's
                    ' formula record, and then set ResultsExist False.
                    sup.SetSoilReinforcementCapacities(j, designSection, codeSet, model, boring, sup.MyXML(j))

                    sup.ResultsExist(j) = False

                Case 9

                    sup.SetSoilReinforcementCapacities(j, designSection, codeSet, model, boring, sup.MyXML(j))

                    sup.ResultsExist(j) = False

                Case 10

                    sup.SetSoilReinforcementCapacities(j, designSection, codeSet, model, boring, sup.MyXML(j))

                    sup.ResultsExist(j) = False

            End Select


        Else

            ' Inactive supports get their capacities, forces and anchor count for this stage
            ' zeroed. ResultsExist is left unchanged.
            sup.Pall(j) = 0
            sup.Pult(j) = 0
            sup.PultGEO(j) = 0
            sup.PallGEO(j) = 0
            sup.PallSTR(j) = 0
            sup.PultSTR(j) = 0
            sup.StressCheck(j) = 0
            sup.MomentsPrimary(j) = 0
            sup.LayerForces(j) = 0
            sup.Depths(j) = 0
            sup.OverloadValues(j) = 0
            sup.AxialForces2(j) = 0
            sup.Anchors(j) = 0
        End If


    End Sub

    ''' <summary>
    ''' Normalises the end-wall index of each support according to tieX. With tieX 0 every support
    ''' loses its end wall (-1). With tieX 1, a support on wall 0 or wall 1 whose end wall equals
    ''' its start wall loses it, e.g. WallIndex 1 with WallIndexEnd 1 becomes -1, while 0 to 1 is
    ''' kept. Any other tieX changes nothing, and exceptions are ignored.
    ''' </summary>
    Public Sub Check_Support_WallIndexes(ByRef sup As List(Of Support), ByRef tieX As Integer)


        If sup.Count = 0 Then Exit Sub

        Dim k As Integer

        Try

            If tieX = 0 Then

                For k = 0 To sup.Count - 1
                    sup(k).WallIndexEnd = -1
                Next

            ElseIf tieX = 1 Then

                Dim c As Integer = 0
                For k = 0 To sup.Count - 1
                    If sup(k).WallIndex = c Then
                        If sup(k).WallIndexEnd = c Then sup(k).WallIndexEnd = -1
                    End If

                Next

                c = 1

                For k = 0 To sup.Count - 1
                    If sup(k).WallIndex = c Then
                        If sup(k).WallIndexEnd = c Then sup(k).WallIndexEnd = -1
                    End If
                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the clear span of a strut running between two walls. The result is nonzero only when
    ''' the section uses the right wall, the support is Type 1 and both wall indexes are 0 or more;
    ''' otherwise both ends stay 0 and the result is 0. The ends start from BaseOffset and Lfree and
    ''' are then moved to the face positions of the wale beams. A failed beam lookup leaves the
    ''' previous value in place.
    ''' </summary>
    Public Function StrutClearLength(ByRef s As Support, ByRef y As SummaryTableBuilder.DesignSection) As Double

        Dim Xstart As Double = 0.0#
        Dim XEnd As Double = 0.0#

        If y.UseRightWall = True Then

            If s.Type = 1 Then
                If s.WallIndex > -1 Then
                    If s.WallIndexEnd > -1 Then

                        ' Nonzero angle: the span runs right from BaseOffset. A start wale
                        ' replaces the start with its face and shifts the end by the same amount.
                        ' For example, BaseOffset 2, Lfree 10 and face 2.5 give 2.5 to 12; an
                        ' end-wale face of 11.8 then gives a length of 9.3.
                        Xstart = s.BaseOffset
                        XEnd = s.BaseOffset + s.Lfree

                        If s.Angle <> 0.0# Then

                            'Try to obtain the exact values down in the LH (left hand) side of the angle
                            Try
                                If s.WaleBeamIndex >= 0 Then
                                    Xstart = y.Beams(s.WaleBeamIndex).tempXface
                                    XEnd = Xstart + s.Lfree - (y.Beams(s.WaleBeamIndex).tempXface - s.BaseOffset)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                If s.WaleBeamIndexEnd >= 0 Then
                                    XEnd = y.Beams(s.WaleBeamIndexEnd).tempXface
                                End If
                            Catch ex As Exception
                            End Try

                        Else

                            ' Zero angle: the span runs left from BaseOffset. The start wale's
                            ' face becomes the end and the start moves by the same amount, and an
                            ' end wale's face becomes the start.
                            Xstart = s.BaseOffset - s.Lfree
                            XEnd = s.BaseOffset

                            Try
                                If s.WaleBeamIndex >= 0 Then
                                    XEnd = (y.Beams(s.WaleBeamIndex).tempXface)
                                    Xstart = Xstart - (s.BaseOffset - y.Beams(s.WaleBeamIndex).tempXface)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                If s.WaleBeamIndexEnd >= 0 Then
                                    Xstart = y.Beams(s.WaleBeamIndexEnd).tempXface
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                    End If
                End If
            End If

        End If

        ' Absolute value, so the result does not depend on which end lies further left.
        Return Math.Abs(XEnd - Xstart)

    End Function

    ''' <summary>
    ''' Prepares and runs the steel check of a strut for stage j. With GEO, it sets the member
    ''' lengths, bracing and PhiFactor. With STR, it builds the design load from axial force,
    ''' self-weight moments, eccentricity moments and accidental load. Section properties are then
    ''' copied in, the member is analysed, and a double-member result is scaled afterwards.
    ''' </summary>
    Public Sub Check_Steel_Strut(ByVal j As Integer, ByRef b As SteelBeamXml.BeamCheckData, ByRef osu As BeamLoadFunctions.BeamLoad, ByRef s As Support, _
                                 ByRef Coef1 As StrutFunctions.StrutSection, ByRef f As SteelCodes.SteelCode, ByVal GEO As Boolean, ByVal STR As Boolean, _
                                 ByRef ErrMsg As String, ByRef stage As Integer, ByRef k As Integer, _
                                 ByRef ocrSingle As ProjectInfoHelper.ProjectInfo2, ByRef UseNewQs As Boolean, ByRef y As SummaryTableBuilder.DesignSection, ByRef inp As FormulaFormatting.FractionBuilder, _
                                 ByRef secondaryAdded As Boolean, ByRef BetaTReplacement As Double)

        If GEO = True Then

            ' Uses Lfree unless the clear length between wall faces is positive.
            Dim Length As Double = s.Lfree
            If StrutClearLength(s, y) > 0 Then Length = StrutClearLength(s, y)
            b.AppliedLoad = 0
            b.PhiFactor = 0
            b.Eccentricity = 0
            b.FlexuralCapacity = 0
            b.ShearCapacity = 0
            b.Kx = 0
            b.Ky = 0

            b.Lb = Length
            b.Lx = Length
            b.Ly = Length


            b.IsBraced = False
            b.IsSwayFrame = False

            ' Custom unbraced lengths swap only at a rotation of 180, where Lx takes LuH and Ly
            ' takes LuV. Lb is always the smaller value, e.g. LuV 6 and LuH 4 give Lb 4.
            If s.UseCustomUnbraced = True Then

                If Coef1.BeamData.Rotation = 0 Then
                    b.Lx = s.LuV
                    b.Ly = s.LuH
                    b.Lb = Math.Min(s.LuV, s.LuH)
                ElseIf Coef1.BeamData.Rotation = 180 Then
                    b.Lx = s.LuH
                    b.Ly = s.LuV
                    b.Lb = Math.Min(s.LuV, s.LuH)
                Else
                    b.Lx = s.LuV
                    b.Ly = s.LuH
                    b.Lb = Math.Min(s.LuV, s.LuH)
                End If

            End If

            ' PhiFactor is 180 only for flat sections of Type 1, 2 or 3; all other sections get 0.
            If Coef1.BeamData.Type = 1 Or Coef1.BeamData.Type = 2 Or Coef1.BeamData.Type = 3 Then
                If Coef1.BeamData.IsFlat = True Then
                    b.PhiFactor = 180
                Else
                    b.PhiFactor = 0
                End If
            Else
                b.PhiFactor = 0
            End If


        End If

        ' The section's W is scaled by ocrSingle.Radius before it is passed to DL_Moments.
        Dim w As Double = Coef1.BeamData.W
        w = w * ocrSingle.Radius
        Dim Bi As New SteelBeamXml.SteelBeamSection
        If STR = True Then


            ' The axial force is the larger of the basic force plus the scaled thermal force and
            ' the stored axial force. For example, 100 + 20 × 0.5 = 110 against 95 gives 110.
            osu.AxialForce = Math.Max(s.FxBasic(j) + s.Pthermal(j) * BetaTReplacement, s.AxialForces(j))

            If y.UseFE() Then osu.AxialForce = Math.Max(osu.AxialForce, s.ReturnFmax(j, True))

            osu.MomentX = 0.0#
            osu.MomentY = 0.0#
            osu.Offset = 0.0#
            osu.Spacing = 0.0#

            SteelBeamXml.DL_Moments(b, w, osu.Offset, osu.Spacing)

            ' The values DL_Moments leaves in Offset and Spacing are scaled by the code's Weight.
            ' A formula line is recorded only when Weight is not 1.
            osu.Offset *= f.Weight
            osu.Spacing *= f.Weight

            If f.Weight <> 1.0# Then
                inp.Add_SimpleEqual("Plastic moment factor", "m", Math.Round(f.Weight, 2), TextDecoder.Decode("", 63120))
            End If

            ' The primary moment is stored here, before any eccentricity moment is added to
            ' Offset, so it excludes that moment.
            If Coef1.BeamData.Rotation = 0.0# Then
                s.MomentsPrimary(j) = osu.Offset
            Else
                s.MomentsPrimary(j) = osu.Spacing
            End If


            osu.ShearX = 0
            osu.ShearY = 0
            osu.Torsion = 0

            If secondaryAdded = True Then
                inp.Add_SimpleText("Waler beam has eccentricity influence in addition to viewing it as a pinned support")

                ' The eccentricity is the larger of the computed one and MinEccentricity when that
                ' is nonzero. The moment M = |e × Span × P| is added to Offset, e.g. 0.05 × 1 ×
                ' 200 = 10.
                Dim Bemin1 = StrutCenterSettlement(b.Lx, Coef1, inp, ocrSingle)

                Dim Bemin3 As Double = s.MinEccentricity

                If Bemin3 <> 0.0# Then
                    inp.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 58075), Math.Round(s.MinEccentricity, ocrSingle.Alignment), ocrSingle.Coating & TextDecoder.Decode("", 63220))
                    Bemin1 = Math.Max(Bemin1, Bemin3)
                    inp.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextTen, "L_free_x/300", GeometryHelpers.ConfigTextTen, "200", GeometryHelpers.ConfigTextTen, "E<sub>min</sub>", Math.Round(Bemin1, ocrSingle.Alignment), ocrSingle.Coating)
                End If


                Dim M As Double = Math.Abs(Bemin1 * ocrSingle.Span * osu.AxialForce)
                osu.Offset += M
                inp.Add_TwoParameterMultiply("M_{0.25}", "P_{dx}", GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 57878), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 57362), Math.Round(M, ocrSingle.Flags), ocrSingle.Finishing)
                inp.Add_SimpleEqual("Total moment", TextDecoder.Decode("", 59381), Math.Round(osu.Offset, 2), ocrSingle.Finishing)

                ' A nonzero MinEccentricityY sets MomentY to P × |eY × Span|.
                If s.MinEccentricityY <> 0.0# Then
                    osu.MomentY = (osu.AxialForce) * Math.Abs(s.MinEccentricityY * ocrSingle.Span)
                    inp.Add_SimpleEqual("<i>e</i><sub>mino</sub>" & GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 60120), Math.Round(s.MinEccentricityY, ocrSingle.Alignment), ocrSingle.Coating)
                    inp.Add_TwoParameterMultiply("M_{09}", "P_{d9}", GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 60120), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 57362), Math.Round(M, ocrSingle.Flags), ocrSingle.Finishing & TextDecoder.Decode("", 63626))
                End If
            End If


            ' The accidental load is added after all other load terms.
            Add_AccidentalLoadFromSupport(osu, b, s, j, inp, BetaTReplacement, ocrSingle)

        End If

        Bi.A = Coef1.BeamData.A
        Bi.bf = Coef1.BeamData.bf
        Bi.Cw = Coef1.BeamData.Cw
        Bi.D = Coef1.BeamData.D
        Bi.E = Coef1.BeamData.E
        Bi.Fy = Coef1.BeamData.Fy
        Bi.Type = Coef1.BeamData.Type
        Bi.IsCustom = Coef1.BeamData.IsCustom
        Bi.IsFlat = Coef1.BeamData.IsFlat
        Bi.Ixx = Coef1.BeamData.Ixx
        Bi.Iyy = Coef1.BeamData.Iyy
        Bi.J = Coef1.BeamData.J
        Bi.k = Coef1.BeamData.k
        Bi.rT = Coef1.BeamData.rT
        Bi.rX = Coef1.BeamData.rX
        Bi.rY = Coef1.BeamData.rY
        Bi.Section = Coef1.BeamData.Section
        Bi.Sxx = Coef1.BeamData.Sxx
        Bi.Syy = Coef1.BeamData.Syy
        Bi.T = Coef1.BeamData.T
        Bi.tf = Coef1.BeamData.tf
        Bi.tP = Coef1.BeamData.tP
        Bi.tw = Coef1.BeamData.tw
        Bi.W = Coef1.BeamData.W
        Bi.Zxx = Coef1.BeamData.Zxx
        Bi.Zyy = Coef1.BeamData.Zyy
        Bi.DES = Coef1.BeamData.DES
        Bi.Section = Coef1.BeamData.Section

        ' For a double member, the axial load is scaled by a resource factor before analysis. A
        ' braced flange replaces Lb with UnbracedLength, overriding any custom value set above.
        If Coef1.IsDoubleMember Then
            inp.Add_SimpleEqual("Axial Load", TextDecoder.Decode("", 61136), Math.Round(osu.AxialForce, ocrSingle.Style), ocrSingle.Material)
            osu.AxialForce *= BinaryResources.GetDouble(17)
            inp.Add_TwoParameterMultiply("Axial load for two members", "Y", TextDecoder.Decode("", 63159), "", TextDecoder.Decode("", 63465), TextDecoder.Decode("", 61136), Math.Round(osu.AxialForce, ocrSingle.Style), ocrSingle.Material)

            If Coef1.FlangeIsBraced Then
                b.Lb = Coef1.UnbracedLength
            End If
        End If


        Dim secondary = New SteelDesignChecks.BeamChecker
        secondary.Analyze_SteelBeamComb(Bi, osu, b, ErrMsg, f, stage, Coef1.SteelMatIndex, UseNewQs, inp, ocrSingle, Nothing)


        If Coef1.IsDoubleMember Then

            inp.Add_SimpleEqual("Axial, two members", TextDecoder.Decode("", 58993), Math.Round(b.Pa, ocrSingle.Style), ocrSingle.Material)
            ' The axial capacity returned by the analysis is scaled by a resource factor only for
            ' double members.
            b.Pa *= BinaryResources.GetDouble(11)
            inp.Add_TwoParameterMultiply(TextDecoder.Decode("", 57961), TextDecoder.Decode("", 58666), TextDecoder.Decode("", 61136), "", TextDecoder.Decode("", 63465), TextDecoder.Decode("", 58993), Math.Round(b.Pa, ocrSingle.Style), ocrSingle.Material)

        End If

        ' The stage is left marked without results after the check.
        s.ResultsExist(j) = False

    End Sub

End Module
