Imports System.Math

Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Fills every per-point array of z for one analysis step. All arrays are re-sized to the
        ''' same bound first, so one index always means one point. SetStressPointMesh then places
        ''' the points along the pile, and a loop over points GetInt(1) to zo looks up pore
        ''' pressure, effective and total vertical stress, the soil record, OCR, friction angle,
        ''' divided cohesion and floored bond at each point's X and Z.
        ''' </summary>
        Sub SetStressPointBasicProperties(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByVal zo As Integer, ByRef layerHint As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As MOD_HelicalPileResults.StressPoint, forNegativeResistance As Boolean, ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef ps_ As MOD_HelicalPileResults.HelicalPileResults, TrueDistributionSetMode As Boolean, legacyDrag As Double, ByRef project As CountryLookup.ProjectModel)

            ' ReDim without Preserve drops earlier contents, so these arrays restart at default
            ' values on every call. Each uses the bound zo + GetInt(0) - 1 so they stay
            ' index-aligned with the mesh.
            ReDim z.c(zo + GetInt(0) - 1) ' points along pile length (and depth below top of pile!!!)
            ReDim z.X(zo + GetInt(0) - 1)
            ReDim z.Y(zo + GetInt(0) - 1)
            ReDim z.Z(zo + GetInt(0) - 1)
            ReDim z.z(zo + GetInt(0) - 1)
            ReDim z.Omega(zo + GetInt(0) - 1)
            ReDim z.NHsectionID(zo + GetInt(0) - 1)
            ReDim z.HasExternalCasing(zo + GetInt(0) - 1)
            ReDim z.percentageL(zo + GetInt(0) - 1)
            ReDim z.Lid(zo + GetInt(0) - 1)
            ReDim z.PER(zo + GetInt(0) - 1)
            ReDim z.SHeff(zo + GetInt(0) - 1)
            ReDim z.SVeff(zo + GetInt(0) - 1)
            ReDim z.SVtot(zo + GetInt(0) - 1)
            ReDim z.fr(zo + GetInt(0) - 1)
            ReDim z.tf_shaft(zo + GetInt(0) - 1)
            ReDim z.tf_down(zo + GetInt(0) - 1)
            ReDim z.dyGlobal(zo + GetInt(0) - 1)
            ReDim z.tf_shaftForTorque(zo + GetInt(0) - 1)
            ReDim z.tf_cylinder(zo + GetInt(0) - 1)
            ReDim z.q(zo + GetInt(0) - 1)
            ReDim z.U(zo + GetInt(0) - 1)
            ReDim z.SL(zo + GetInt(0) - 1)
            ReDim z.OCR(zo + GetInt(0) - 1)
            Dim pileBetaAlpha As Double

            ' Preserve keeps any diameters and widths already stored, within the new bound, while
            ' the arrays above are cleared.
            ReDim Preserve z.D_Shaft(zo + GetInt(0) - 1)
            ReDim Preserve z.D_FINS(zo + GetInt(0) - 1)
            ReDim Preserve z.D_Cylinder(zo + GetInt(0) - 1)
            ReDim Preserve z.xWidth(zo + GetInt(0) - 1)
            ReDim Preserve z.yWidth(zo + GetInt(0) - 1)

            ReDim z.MyXML(zo + GetInt(0) - 1)
            ReDim z.PYpileRES(zo + GetInt(0) - 1)

            ReDim z.AxialSpring(zo + GetInt(0) - 1)
            ReDim z.AxialSpringTension(zo + GetInt(0) - 1)

            ReDim z.MySurfaceAng(zo + GetInt(0) - 1)
            ReDim z.KaLat(zo + GetInt(0) - 1)
            ReDim z.KhLat(zo + GetInt(0) - 1)
            ReDim z.KpLat(zo + GetInt(0) - 1)

            ReDim z.N60(zo + GetInt(0) - 1)
            ReDim z.N60(zo + GetInt(0) - 1)

            ReDim z.N60_NotDepthCorrected(zo + GetInt(0) - 1)
            ReDim z.Nspt(zo + GetInt(0) - 1)
            ReDim z.N10(zo + GetInt(0) - 1)

            ReDim z.dz_soil(zo + GetInt(0) - 1)
            ReDim z.uWaveX(zo + GetInt(0) - 1)
            ReDim z.uWaveY(zo + GetInt(0) - 1)
            ReDim z.uFlowX(zo + GetInt(0) - 1)
            ReDim z.uFlowY(zo + GetInt(0) - 1)
            ReDim z.FRADIAL(zo + GetInt(0) - 1)
            Dim nhLayerArray(zo + GetInt(0) - 1) As Double
            pileBetaAlpha = GetDouble(86)
            Dim Diameter As Double
            ' Diameter is picked by layerHint: code GetInt(0) uses the constant GetDouble(235),
            ' and any other code uses ProjectInfo.Offset, scaled by GetDouble(236) when the code
            ' is GetInt(16).
            If layerHint = GetInt(0) Then
                ' pileBetaAlpha is the divisor applied to each point's cohesion in the loop below.
                ' An Offset of zero gives a Double division result of Infinity or NaN rather than
                ' an exception.
                pileBetaAlpha = GetDouble(9) / designSection.ProjectInfo.Offset
                Diameter = GetDouble(235)
            Else
                pileBetaAlpha = GetDouble(9) / designSection.ProjectInfo.Offset
                Diameter = designSection.ProjectInfo.Offset
                If layerHint = GetInt(16) Then Diameter = designSection.ProjectInfo.Offset * GetDouble(236)
            End If
            Dim BORI As Double = helicalPile.Angle * GetDouble(10) / GetDouble(90)
            ' The mesh must be built before the loop because every lookup below reads z.X and z.Z,
            ' which the ReDim above has just reset.
            SetStressPointMesh(z, zo, helicalPile, legacyDrag, ps_)


            Dim PileQwaterBelowGWT As Double = SurfaceCalculations.Y_SurfaceGeneral(nodeStep, helicalPile.X, designSection)
            Dim i As Integer, j As Integer
            Dim waterElevation As Double
            Dim DistAboveGround As Integer
            Dim Water_u As Double
            Dim SV_E_zero As Double = 0
            Dim layerIndex As Integer

            ' When TrueDistributionSetMode is set, effective vertical stress is computed once at
            ' the first mesh point and subtracted from every point in the loop, so stresses are
            ' measured relative to that point. Otherwise SV_E_zero stays 0 and the values are
            ' absolute.
            If TrueDistributionSetMode Then
                i = GetInt(1)
                waterElevation = FlowBoundaryHelpers.Water_EL(nodeStep, z.X(i), designSection, DistAboveGround)
                Water_u = FlowBoundaryHelpers.Water_UatXYZ(nodeStep, designSection, z.X(i), z.Z(i), GetDouble(8), designSection.ProjectInfo)
                SV_E_zero = SurfaceCalculations.SVE(nodeStep, z.X(i), z.Z(i), waterElevation, Water_u, InputSoilData,
                                CBool(GetInt(1)), layerHint, layers, designSection,
                                CBool(GetInt(0)),
                                CBool(GetInt(1)),
                                SoilCodeDefaults.Columns(GetInt(1)),
                                CBool(GetInt(1)),
                                project)
            End If

            ' Any exception inside the loop ends it. Points not yet reached keep the defaults from
            ' the ReDim above: 0 for numbers and Nothing for objects.
            Try
                For i = GetInt(1) To zo Step GetInt(0) ' stressDeformationIncrements
                    z.N60_NotDepthCorrected(i) = GetDouble(3)
                    ' Each point gets a new FractionBuilder. DrilledPile_AdjustSideForBonds later
                    ' passes this instance to the Salman rock formula.
                    z.MyXML(i) = New FormulaFormatting.FractionBuilder
                    Dim water_EL_i As Double = z.Z(i)
                    ' Water elevation and pore pressure are re-evaluated at each point's own X and
                    ' Z, and the pore pressure is kept in z.U.
                    waterElevation = FlowBoundaryHelpers.Water_EL(nodeStep, z.X(i), designSection, DistAboveGround)
                    Water_u = FlowBoundaryHelpers.Water_UatXYZ(nodeStep, designSection, z.X(i), z.Z(i), GetDouble(8), designSection.ProjectInfo)
                    z.U(i) = Water_u

                    ' When the flag is set, an equivalent boring is generated at this point's X
                    ' before the stress and soil lookups, so it runs once per point.
                    If ShaftitoIsAcrossInterface Then
                        designSection.SurfaceLines(GetInt(1)).GenerateEquivalentBoringAtX(nodeStep, z.X(i), designSection, InputSoilData, layers, project)
                    End If

                    z.SVeff(i) = SurfaceCalculations.SVE(nodeStep, z.X(i), z.Z(i), waterElevation, Water_u, InputSoilData, CBool(GetInt(0)), layerHint, layers, designSection, CBool(GetInt(0)), CBool(GetInt(1)), SoilCodeDefaults.Columns(GetInt(1)), CBool(GetInt(1)), project) - SV_E_zero
                    ' Total vertical stress is effective stress plus pore pressure. For example,
                    ' SVeff 80 and u 20 give SVtot 100.
                    z.SVtot(i) = z.SVeff(i) + Water_u


                    z.SL(i) = UnitConversions.SoilAt_XYZ(nodeStep, z.X(i), z.Z(i), designSection, InputSoilData, layers, soilCodes, CBool(GetInt(1)), CBool(GetInt(1)), ShaftinoIsAcrossInterface, CBool(GetInt(1)), project)
                    ' The layer index is looked up separately from the soil record. It is used
                    ' only to pick the OCR.
                    layerIndex = UnitConversions.LayerAt_XYZ(nodeStep, z.X(i), z.Z(i), designSection.Stages(nodeStep), InputSoilData, designSection, CBool(GetInt(1)))

                    ' An index below GetInt(1) is treated as no layer found, and OCR falls back to
                    ' GetDouble(9).
                    If layerIndex >= GetInt(1) Then
                        z.OCR(i) = InputSoilData.OCR(layerIndex)
                    Else
                        z.OCR(i) = GetDouble(9)
                    End If

                    z.fr(i) = z.SL(i).FrictionAngle ' assign pardef information - friction angle and 'bond'
                    z.c(i) = z.SL(i).Cohesion / pileBetaAlpha

                    ' Max floors the stored bond at GetDouble(8), so a smaller bond is replaced by
                    ' that floor.
                    z.q(i) = Max(z.SL(i).Bond, GetDouble(8))
                Next
            Catch ex As Exception
                i = i
            End Try

        End Sub

        ''' <summary>
        ''' Returns an integer pile-type code with no declared return type, so the result is an
        ''' Object. Helical piles always get GetInt(1). For other piles, properties of
        ''' NonHelicalSections(i) are read late-bound through names decoded at run time. A member
        ''' that does not exist raises an exception from CallByName.
        ''' </summary>
        Function ReturnNorlundPileType(ByRef i As Integer, ByRef ignoreReductionOf_z As Boolean, ByRef formPile As MOD_Helical.Helical_Pile)
            If formPile.IsHelical Then
                Return GetInt(1)
            Else
                Dim sectionType As Object = CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 63694), CallType.Get)
                If sectionType = GetInt(2) Then
                    If CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 58015), CallType.Get) = GetInt(1) Then
                        Return GetInt(16)
                    Else
                        ' In this branch the result starts at GetInt(1). A PileTipPlugCondition of
                        ' 0 changes it to GetInt(16), and ignoreReductionOf_z returns GetInt(17)
                        ' regardless, so the last check wins.
                        ReturnNorlundPileType = GetInt(1)
                        If formPile.PileTipPlugCondition = 0 Then ReturnNorlundPileType = GetInt(16)
                        If ignoreReductionOf_z Then Return GetInt(17)
                    End If
                ElseIf sectionType = GetInt(15) Then
                    ' Section type GetInt(15) returns GetInt(0) before the third property is read.
                    Return GetInt(0)
                ElseIf CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 57790), CallType.Get) = GetInt(0) Then
                    Return GetInt(3)
                Else
                    Return GetInt(1)
                End If
            End If
        End Function

        ''' <summary>
        ''' Overwrites z.c and z.fr at rock points for drilled-type installs (methods GetInt(2),
        ''' GetInt(0) and GetInt(16)); any other install method leaves z unchanged. It reads z.SL
        ''' and z.MyXML, so SetStressPointBasicProperties must have filled them first. Which formula
        ''' replaces the values is chosen by analysisSettings.DrilledPile_MethodSideRock.
        ''' </summary>
        Sub DrilledPile_AdjustSideForBonds(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByVal zo As Integer, ByRef layerHint As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As MOD_HelicalPileResults.StressPoint, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef helicalPile As MOD_Helical.Helical_Pile)
            Dim i As Integer
            ' The loop bound comes from z.X, so the loop covers the same points the mesh created.
            Dim intervalStressPtUpperBound As Integer = z.X.GetUpperBound(GetInt(1))
            Dim Diameter As Double
            If helicalPile.PileInstallMethod = GetInt(2) Or helicalPile.PileInstallMethod = GetInt(0) Or helicalPile.PileInstallMethod = GetInt(16) Then
                ' Diameter follows the same layerHint rule as in SetStressPointBasicProperties.
                ' Only the bond-times-diameter cases below use it.
                If layerHint = GetInt(0) Then
                    Diameter = GetDouble(235)
                Else
                    Diameter = designSection.ProjectInfo.Offset
                    If layerHint = GetInt(16) Then Diameter = designSection.ProjectInfo.Offset * GetDouble(236)
                End If
                For i = GetInt(1) To intervalStressPtUpperBound Step GetInt(0)
                    Dim zi As Double = StressPointDistanceFromStart(i, z)
                    Dim lpi As Integer
                    ' Finds the pile segment in helicalPile.Li whose range contains this point's
                    ' distance zi. lpi is declared without an initializer inside the loop, and VB
                    ' keeps such locals across iterations. If no segment matches, the previous
                    ' point's segment index is reused (0 on the first point).
                    For j As Integer = GetInt(0) To helicalPile.Li.Count Step GetInt(0)
                        If helicalPile.Li(j - GetInt(0)).isWithIn(zi) Then
                            lpi = j - GetInt(0)
                            Exit For
                        End If
                    Next
                    ' Only points whose soil type is code GetInt(16) are adjusted.
                    If z.SL(i).SoilType = GetInt(16) Then
                        Dim IsRockBond As Boolean
                        ' Property codes GetInt(1) and GetInt(3) mark a rock bond, and GetInt(0)
                        ' marks none. Any other code leaves IsRockBond as it was from an earlier
                        ' point, because the block-level local keeps its value across iterations.
                        If CallByName(CountryLookup.NonHelicalSections(helicalPile.Li(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(1) Then
                            IsRockBond = CBool(GetInt(1))
                        ElseIf CallByName(CountryLookup.NonHelicalSections(helicalPile.Li(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(3) Then
                            IsRockBond = CBool(GetInt(1))
                        ElseIf CallByName(CountryLookup.NonHelicalSections(helicalPile.Li(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(0) Then
                            IsRockBond = CBool(GetInt(0))
                        End If

                        If IsRockBond Then
                            ' Case 0 keeps the cohesion and friction set by
                            ' SetStressPointBasicProperties. Every other case sets the friction
                            ' angle to GetDouble(8), so side resistance at these points comes from
                            ' z.c.
                            Select Case analysisSettings.DrilledPile_MethodSideRock
                                Case 0
                                    'NOTHING
                                Case 1
                                    IsRockBond = CBool(GetInt(0))
                                    z.c(i) = z.SL(i).Bond * Diameter
                                    z.fr(i) = GetDouble(8)
                                Case 2 ' FHWA-IF-99-015 1999
                                    IsRockBond = CBool(GetInt(0))
                                    Dim capacityMethods As New PileCapacityMethods.PileCapacity
                                    Dim Qu As Double = z.SL(i).RockQu
                                    ' The side value is computed from uniaxial strength, the
                                    ' configured C factor, RQD and the joints-open flag.
                                    Dim QSIDEfactor As Double = capacityMethods.FHWA_Rock_Fsn(Qu, analysisSettings.DrilledPile_Cfactor_Rock, CountryLookup.Project3D.GeneralInfo, z.SL(i).RQD, z.SL(i).Rock_JointsOpen)
                                    z.c(i) = QSIDEfactor
                                    z.fr(i) = GetDouble(8)
                                Case 3 ' RECO tool
                                    IsRockBond = CBool(GetInt(0))
                                    Dim capacityMethods As New PileCapacityMethods.PileCapacity
                                    Dim Qu As Double = z.SL(i).RockQu
                                    Dim fRecon As Double
                                    ' Concrete strength defaults to material GetInt(1). It is
                                    ' replaced by the section's own concrete when the decoded
                                    ' property returns a section. Any lookup error is swallowed,
                                    ' and the default is kept.
                                    Dim Kfc As Double = CountryLookup.Concrete(GetInt(1)).Fc
                                    Try
                                        Dim tempNH As SectionModule.ConcreteSection = CallByName(CountryLookup.NonHelicalSections(z.NHsectionID(i)), TextDecoder.Decode("", 58374), CallType.Get)
                                        If tempNH IsNot Nothing Then Kfc = CountryLookup.Concrete(tempNH.ConcMatIndex).Fc
                                    Catch ex As Exception
                                    End Try
                                    fRecon = capacityMethods.FHWA_1999_RockQside(z.SL(i).RQD, Qu, Kfc, z.SL(i).Rock_JointsOpen, CountryLookup.Project3D.GeneralInfo)
                                    z.c(i) = fRecon
                                    z.fr(i) = GetDouble(8)
                                Case 4 ' SALMAN 2024
                                    ' The bond-times-diameter value is set first as a fallback.
                                    ' The Salman result replaces it only when it is at least
                                    ' GetDouble(8).
                                    z.c(i) = z.SL(i).Bond * Diameter
                                    z.fr(i) = GetDouble(8)

                                    Dim DrillingRateExchange As Double = SoilFormulas.BearingFormulas.Fs_RockSalman2024FromQu(z.SL(i), z.SL(i).RQD, z.SL(i).REC, CountryLookup.Project3D.GeneralInfo, z.MyXML(i), analysisSettings.SalmanDontLimitTCPto2INCH)
                                    If DrillingRateExchange >= GetDouble(8) Then
                                        z.c(i) = DrillingRateExchange
                                    End If

                                Case 5
                                    IsRockBond = CBool(GetInt(0))
                                    z.c(i) = z.SL(i).Bond * Diameter
                                    z.fr(i) = GetDouble(8)
                                    ' Only rock of exact type GetInt(0), marked as limestone, uses
                                    ' the FDOT side-shear formula. Other rock keeps bond times
                                    ' diameter.
                                    If z.SL(i).RockExactType = GetInt(0) Then ' LIME STONE OPTION USED
                                        ' The SPT record index must lie between GetInt(1) and
                                        ' Count - GetInt(0) before any record is read.
                                        If designSection.SPTindex >= GetInt(1) AndAlso designSection.SPTindex <= CountryLookup.Project3D.SptRecords.Count - GetInt(0) Then
                                            ' Depth of the point below the top layer's elevation.
                                            ' Borehole values are looked up only for points below
                                            ' that top.
                                            Dim relElev_sp As Double = InputSoilData.Layers(GetInt(0)).EL - z.Z(i)

                                            If relElev_sp > GetDouble(8) Then
                                                CountryLookup.Project3D.SptRecords(designSection.SPTindex).GetRQDatDepth(relElev_sp)

                                                Dim InitialRECfromBH As Double = CountryLookup.Project3D.SptRecords(designSection.SPTindex).GetRECatDepth(relElev_sp)
                                                ' Recovery from the borehole replaces the soil
                                                ' record's REC only when it is positive, so a
                                                ' missing reading keeps the existing value.
                                                If InitialRECfromBH > GetDouble(8) Then z.SL(i).REC = InitialRECfromBH
                                            End If
                                        End If

                                        ' All three inputs must exceed GetDouble(8). Otherwise the
                                        ' bond-times-diameter value stays.
                                        If z.SL(i).RockQt > GetDouble(8) And z.SL(i).RockQu > GetDouble(8) And z.SL(i).REC > GetDouble(8) Then
                                            z.c(i) = FDOT_LimeStoneSideShear(z.SL(i).RockQt, z.SL(i).RockQu, z.SL(i).REC)
                                        End If
                                    End If

                            End Select
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Places points GetInt(1) to zo evenly on a straight line of length Lfix + Lfree, starting
        ''' at the pile head. The line's direction comes from helicalPile.Angle and legacyDrag, each
        ''' scaled by GetDouble(10) / GetDouble(90). One point is then moved exactly onto the Lfree
        ''' distance, and for helical piles one point per plate is moved onto that plate's distance,
        ''' so mesh nodes land on those boundaries.
        ''' </summary>
        Sub SetStressPointMesh(ByRef z As MOD_HelicalPileResults.StressPoint, ByRef zo As Integer, ByRef helicalPile As MOD_Helical.Helical_Pile, legacyDrag As Double, ByRef ps_ As MOD_HelicalPileResults.HelicalPileResults)
            Dim BORI As Double = helicalPile.Lfix + helicalPile.Lfree
            Dim beta As Double = helicalPile.Angle * GetDouble(10) / GetDouble(90)
            Dim gamma As Double = legacyDrag * GetDouble(10) / GetDouble(90)

            ' The head is stored first because every later coordinate is measured from z.X, z.Y
            ' and z.Z at index GetInt(1).
            z.X(GetInt(1)) = helicalPile.X
            z.Z(GetInt(1)) = helicalPile.Z
            z.Y(GetInt(1)) = helicalPile.Y
            Dim j As Integer
            For j = GetInt(1) To zo Step GetInt(0)
                ' The direction vector (cos β cos γ, sin β, cos β sin γ) has length 1, so point j
                ' lies BORI·j/zo from the head. For example, BORI 10, zo 20 and j 5 give 2.5 along
                ' the axis.
                z.X(j) = z.X(GetInt(1)) - BORI * Cos(beta) * Cos(gamma) * j / zo
                z.Z(j) = z.Z(GetInt(1)) - BORI * Sin(beta) * j / zo
                z.Y(j) = z.Y(GetInt(1)) - BORI * Cos(beta) * Sin(gamma) * j / zo
            Next

            Dim bi As Double, bj As Double
            ' Walks outward until a point reaches Lfree. An exact hit moves nothing. Otherwise the
            ' nearer of this point and the previous one, at distance bj, is moved onto Lfree, with
            ' ties going to this point. For example, with spacing 0.5 and Lfree 1.2, the points at
            ' 1.0 and 1.5 differ from Lfree by 0.2 and 0.3, so the 1.0 point moves.
            If helicalPile.Lfree > GetDouble(8) Then
                For j = GetInt(0) To zo Step GetInt(0)
                    bi = Sqrt(Pow((z.X(j) - z.X(GetInt(1))), GetDouble(11)) + Pow((z.Y(j) - z.Y(GetInt(1))), GetDouble(11)) + Pow((z.Z(j) - z.Z(GetInt(1))), GetDouble(11)))
                    If bi = helicalPile.Lfree Then
                        Exit For

                    ElseIf bi > helicalPile.Lfree Then
                        ' The first index has no previous point to compare against, so nothing is
                        ' moved there.
                        If j <= GetInt(0) Then Exit For
                        Dim shift_From_j_Minus_one As Integer
                        If Abs(bi - helicalPile.Lfree) <= Abs(bj - helicalPile.Lfree) Then
                            shift_From_j_Minus_one = j
                        Else
                            shift_From_j_Minus_one = j - GetInt(0)
                        End If

                        z.X(shift_From_j_Minus_one) = z.X(GetInt(1)) - helicalPile.Lfree * Cos(beta) * Cos(gamma)
                        z.Z(shift_From_j_Minus_one) = z.Z(GetInt(1)) - helicalPile.Lfree * Sin(beta)
                        z.Y(shift_From_j_Minus_one) = z.Y(GetInt(1)) - helicalPile.Lfree * Cos(beta) * Sin(gamma)
                        Exit For

                    End If
                    bj = bi
                Next

            End If

            ' For each plate, bi is the plate's distance from the head. The search finds the first
            ' point from index GetInt(3) whose distance aj reaches bi, and bc is the distance of
            ' the point before it. Points below GetInt(3) are never moved onto a plate.
            If helicalPile.IsHelical Then
                Dim aj As Double
                Dim bc As Double
                For l As Integer = GetInt(1) To ps_.MyPlates.GetUpperBound(GetInt(1)) Step GetInt(0)
                    bi = Sqrt(Pow((ps_.MyPlates(l).X - z.X(GetInt(1))), GetDouble(11)) + Pow((ps_.MyPlates(l).Y - z.Y(GetInt(1))), GetDouble(11)) + Pow((ps_.MyPlates(l).Z - z.Z(GetInt(1))), GetDouble(11)))
                    If zo >= GetInt(3) Then
                        For k As Integer = GetInt(3) To zo Step GetInt(0)
                            aj = Sqrt(Pow((z.X(k) - z.X(GetInt(1))), GetDouble(11)) + Pow((z.Y(k) - z.Y(GetInt(1))), GetDouble(11)) + Pow((z.Z(k) - z.Z(GetInt(1))), GetDouble(11)))
                            If aj >= bi Then
                                bc = Sqrt(Pow((z.X(k - GetInt(0)) - z.X(GetInt(1))), GetDouble(11)) + Pow((z.Y(k - GetInt(0)) - z.Y(GetInt(1))), GetDouble(11)) + Pow((z.Z(k - GetInt(0)) - z.Z(GetInt(1))), GetDouble(11)))
                                ' Before the last point, the previous point is moved when the gap
                                ' from it to the plate is no larger than the gap to the found
                                ' point. Otherwise the found point is moved.
                                If k < zo Then
                                    If Abs(bi - bc) <= Abs(aj - bc) Then
                                        z.X(k - GetInt(0)) = z.X(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                        z.Z(k - GetInt(0)) = z.Z(GetInt(1)) - bi * Sin(beta)
                                        z.Y(k - GetInt(0)) = z.Y(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                        Exit For
                                    Else
                                        z.X(k) = z.X(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                        z.Z(k) = z.Z(GetInt(1)) - bi * Sin(beta)
                                        z.Y(k) = z.Y(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                        Exit For
                                    End If
                                Else
                                    ' At the last point (the tip), the tip itself is never moved.
                                    ' If the plate matches it to GetInt(2) decimals nothing
                                    ' changes; otherwise the point before the tip is moved onto
                                    ' the plate.
                                    If Round(aj, GetInt(2)) = Round(bi, GetInt(2)) Then Exit For
                                    z.X(k - GetInt(0)) = z.X(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                    z.Z(k - GetInt(0)) = z.Z(GetInt(1)) - bi * Sin(beta)
                                    z.Y(k - GetInt(0)) = z.Y(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Clears the P-Y results by re-sizing without Preserve, using the same bound as
        ''' SetStressPointBasicProperties.
        ''' </summary>
        Sub ResetPYpileResults(ByRef z As MOD_HelicalPileResults.StressPoint, ByVal zo As Integer)
            ReDim z.PYpileRES(zo + GetInt(0) - 1)
        End Sub

        ''' <summary>
        ''' Computes, for each mesh point, a lateral stress coefficient and the horizontal effective
        ''' stress SVeff × KhLat. It reads SVeff, SL, N60, OCR and the mesh, so those must already
        ''' be set. In negative-resistance mode only the displaced-volume value is set and casing is
        ''' off. Otherwise section ID, casing, length share, Lid, perimeter, Omega and a pile-type
        ''' code are filled first, and they feed the coefficient.
        ''' </summary>
        Sub SetStressPointSHeffect(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As MOD_HelicalPileResults.StressPoint, forNegativeResistance As Boolean, ByRef indexOfLayerOfHeighestMovement As Integer, ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef loopIndex As Integer)

            Dim pileKey As Integer
            Dim layerHint As Integer
            Dim PileQwaterBelowGWT As Double = SurfaceCalculations.Y_SurfaceGeneral(nodeStep, helicalPile.X, designSection)
            Dim dispValue As Double
            Dim prevailCalcType As Boolean = CBool(GetInt(1))
            Dim NHpileLayerArray As New List(Of Boolean)
            Dim PileTipRL, lastRlincrement As Double
            If Not forNegativeResistance Then
                ' Builds one casing flag per non-helical section, starting from section index
                ' GetInt(1). A section whose decoded property returns Nothing gets
                ' CBool(GetInt(1)). The list is later indexed by each point's section ID.
                For k As Integer = GetInt(1) To CountryLookup.NonHelicalSections().Count - GetInt(0) Step GetInt(0)
                    Dim gmbMat As SectionModule.ConcreteSection = CallByName(CountryLookup.NonHelicalSections(k), TextDecoder.Decode("", 60555), CallType.Get)
                    If gmbMat IsNot Nothing Then
                        NHpileLayerArray.Add(gmbMat.HasExternalCasing)
                    Else
                        NHpileLayerArray.Add(CBool(GetInt(1)))
                    End If
                Next
            End If

            ' The upper index is kept in a Double, and lastRlincrement is the Z of the last mesh
            ' point, the tip.
            PileTipRL = z.Z.GetUpperBound(GetInt(1))
            lastRlincrement = z.Z(PileTipRL)
            For j As Integer = GetInt(1) To PileTipRL Step GetInt(0) ' stressDeformationIncrements
                ' Depth of the point below the ground surface at the pile's X. For example, a
                ' surface at 100 and Z at 92 give 8.
                dispValue = PileQwaterBelowGWT - z.Z(j)
                ' layerHint here is local and re-found at every point, unlike the ByRef hint in
                ' the other methods.
                layerHint = UnitConversions.LayerAt_XYZ(nodeStep, z.X(j), z.Z(j), designSection.Stages(nodeStep), InputSoilData, designSection, CBool(GetInt(1)))
                If forNegativeResistance Then
                    z.z(j) = setSoilDisplacedVolumeV(z, j, prevailCalcType, designSection.ProjectInfo)
                    z.HasExternalCasing(j) = CBool(GetInt(0))
                Else
                    z.NHsectionID(j) = setNHsectionIDS(z, j, designSection.ProjectInfo, helicalPile)
                    z.HasExternalCasing(j) = NHpileLayerArray(z.NHsectionID(j))
                    z.percentageL(j) = setPercentagesL(z, j, designSection.ProjectInfo, helicalPile)
                    z.Lid(j) = setLid(z, j, helicalPile.PileTipIsPlugged, designSection.ProjectInfo, helicalPile)
                    z.PER(j) = setPerimeterNH(z, j, designSection.ProjectInfo, helicalPile)
                    z.Omega(j) = setOmegaNH(z, j, designSection.ProjectInfo, helicalPile)
                    Dim ignoreRed_OF_z As Boolean
                    ' ignoreRed_OF_z has no initializer inside the loop, so it keeps its last
                    ' value on points where Omega does not exceed GetDouble(8).
                    If z.Omega(j) > GetDouble(8) Then ignoreRed_OF_z = CBool(GetInt(0))
                    pileKey = ReturnNorlundPileType(z.NHsectionID(j), ignoreRed_OF_z, helicalPile)

                    ' With adjustment method GetInt(3), a per-point copy of the plug flag is used,
                    ' so helicalPile.PileTipIsPlugged itself is unchanged. For pile code
                    ' GetInt(16) with a plugged tip, the copy is set to CBool(GetInt(1)) once the
                    ' point is more than Beam.D × Span × GetDouble(60) above the tip.
                    If analysisSettings.NorlandAdjustmentMethod = GetInt(3) Then
                        Dim probetip_isplugged As Boolean = helicalPile.PileTipIsPlugged
                        If pileKey = GetInt(16) Then
                            If z.Z(j) < GetDouble(2737) Then j = j
                            If probetip_isplugged Then
                                ' CType raises an InvalidCastException if the section at this ID
                                ' is not a BeamElement.
                                Dim OutOfTheGround As Double = (CType(CountryLookup.NonHelicalSections(z.NHsectionID(j)), BeamElement).Beam.D * designSection.ProjectInfo.Span)
                                If z.Z(j) - lastRlincrement > OutOfTheGround * GetDouble(60) Then
                                    probetip_isplugged = CBool(GetInt(1))
                                End If
                            End If
                        End If

                        z.z(j) = setSoilDisplacedVolumeVNH(z, j, probetip_isplugged, designSection.ProjectInfo, helicalPile)
                    Else
                        z.z(j) = setSoilDisplacedVolumeVNH(z, j, helicalPile.PileTipIsPlugged, designSection.ProjectInfo, helicalPile)
                    End If
                End If

                z.KhLat(j) = Set_StressPointLateralStress_K(analysisSettings, InputSoilData,
                layerHint, z.SL(j), z.N60(j), dispValue, z.z(j), z.Omega(j), pileKey,
                indexOfLayerOfHeighestMovement, z.OCR(j), z.SVeff(j), z.N60_NotDepthCorrected(j), helicalPile, z.HasExternalCasing(j), loopIndex)

                ' Horizontal effective stress scales vertical effective stress by the coefficient.
                ' For example, SVeff 50 and KhLat 0.8 give SHeff 40.
                z.SHeff(j) = z.SVeff(j) * z.KhLat(j)
            Next

        End Sub

    End Class

End Module
