Partial Module BeamDesignHelpers
    Partial Public Class LoadRecord

        ''' <summary>
        ''' For each load step, builds two check cases that share axial and shear forces but take
        ''' their moments from different arrays. It runs the steel checker on every case, then, for
        ''' each active step, keeps the worse case and writes its results back into the record's
        ''' step arrays. nBeams is a class field used both to split the forces and to scale the
        ''' results at the end, so both use the same beam count. Steps are numbered from 1, so entry
        ''' 0 of the step arrays is neither read nor written here.
        ''' </summary>
        Public Sub CalculateSteelCap(ByRef jackBeam As BeamJackModule.JackBeam, ByRef title As String, ByRef code As SteelCodes.SteelCode, ByRef materials() As MaterialRoutines.Material, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef factors() As Double, ByVal text1 As String, ByVal text2 As String, ByRef singleBeam As Boolean)

            ' nBeams is only recomputed when multiple beams are in use; otherwise it keeps
            ' whatever value the record already holds.
            If jackBeam.UseMultipleBeams = True Then

                ' Math.Max keeps the count at 1 or more, so a jack beam with nBeams of 0 or less
                ' still divides the forces by 1 instead of 0.
                nBeams = Math.Max(jackBeam.nBeams, 1)

                If code.HasLimit = True Then
                    ' With a code that has a limit and singleBeam set, one beam takes the full
                    ' step forces, overriding the count just taken from the jack beam.
                    If singleBeam = True Then
                        nBeams = 1
                    End If
                End If

            End If

            Dim arrBeamProperties() As SteelBeamXml.SteelBeamSection
            Dim arrBeamGeomProperties() As SteelBeamXml.BeamCheckData
            Dim arrInternalForces() As BeamLoadFunctions.BeamLoad
            Dim arrDesignOutCode() As String
            Dim arrMaterialIndexes() As Integer
            Dim arrDesignIndeces() As Integer

            Dim indexB, indexC, indexE, indexEnd As Integer
            ' The upper bound of IsActive sets the number of steps for every array indexed by step
            ' here, so MomentX, factors, Bearings and the other step arrays must reach at least
            ' this bound.
            indexEnd = IsActive.GetUpperBound(0)

            ' Each step gets three slots: 3i and 3i+1 are filled below and 3i+2 keeps its default.
            ' Example: indexEnd = 4 gives nLength = 14, so the arrays run 0..14 and step 4 uses
            ' slots 12 and 13.
            Dim nLength As Integer = 3 * (indexEnd + 1) - 1

            ReDim arrBeamProperties(nLength), arrBeamGeomProperties(nLength), arrInternalForces(nLength)
            ReDim arrMaterialIndexes(nLength), arrDesignIndeces(nLength)
            ReDim arrDesignOutCode(nLength)
            Dim arrReinforcement(nLength) As FormulaFormatting.FractionBuilder

            Dim j1 As Integer = indexEnd
            Dim DefaultBetaAngle As String
            Dim bc As SteelDesignChecks.BeamChecker
            ' In each step the first case (slot 3i) takes MomentX and MomentY as its moments, and
            ' the second (slot 3i+1) takes LeftWallLoad and Curvatures; both share the axial force
            ' and the two shears.
            For index1 = 1 To j1

                indexC = index1 * 3
                arrBeamProperties(indexC) = jackBeam.PrimaryBeam
                arrBeamProperties(indexC).E = jackBeam.PrimaryBeam.E
                arrBeamProperties(indexC).Fy = jackBeam.PrimaryBeam.Fy
                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrMaterialIndexes(indexC) = 1
                arrDesignIndeces(indexC) = indexC
                ' For a service-level code with a limit, the step factor is overwritten with 1 in
                ' the caller's array. The forces below then stay unfactored, and the caller also
                ' sees 1 in that entry afterwards.
                If code.IsService = True And code.HasLimit = True Then
                    factors(index1) = 1
                End If
                ' Each force is factored and split evenly over the beams. Example: factor 1.35,
                ' MomentX 200 and nBeams 2 give 1.35 × 200 / 2 = 135 for this case.
                arrInternalForces(indexC).MomentX = factors(index1) * MomentX(index1) / nBeams
                arrInternalForces(indexC).MomentY = factors(index1) * MomentY(index1) / nBeams
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / nBeams
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / nBeams

                ' ShearY comes from Bearings and ShearX from NormalForces; the second case below
                ' uses the same mapping.
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / nBeams
                '
                arrBeamGeomProperties(indexC).Ltotal = Ltotal
                ' The first case uses the record's own lengths, with Lb equal to the unbraced Y
                ' length and both effective-length factors at 1. The remaining flags and factors
                ' are fixed at 1 or True for every step.
                arrBeamGeomProperties(indexC).Ly = LunbracedY
                arrBeamGeomProperties(indexC).Lx = LoadX
                arrBeamGeomProperties(indexC).Lb = LunbracedY
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsSwayFrame = CBool(1)
                arrBeamGeomProperties(indexC).GoverningClause = code.Index
                arrBeamGeomProperties(indexC).CheckCode = 1
                arrBeamGeomProperties(indexC).IsBraced = CBool(1)    'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).AppliedLoad = 1
                arrBeamGeomProperties(indexC).PhiFactor = 1     'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).Eccentricity = 1
                arrBeamGeomProperties(indexC).FlexuralCapacity = 1
                arrBeamGeomProperties(indexC).ShearCapacity = 1
                ' DES carries the slot number, for example "Sec6" for step 2. Name and Section are
                ' then read from slot index1, not from the slot being filled.
                arrBeamProperties(indexC).DES = "Sec" & indexC
                arrBeamProperties(indexC).Name = arrBeamProperties(index1).DES
                arrBeamProperties(indexC).Section = arrBeamProperties(index1).Name
                arrReinforcement(indexC) = New FormulaFormatting.FractionBuilder

                ' Second case of the same step, identical to the first except for its moments and
                ' its lengths.
                indexC = indexC + 1
                arrBeamProperties(indexC) = jackBeam.PrimaryBeam
                arrBeamProperties(indexC).E = jackBeam.PrimaryBeam.E
                arrBeamProperties(indexC).Fy = jackBeam.PrimaryBeam.Fy
                arrMaterialIndexes(indexC) = 1
                arrDesignIndeces(indexC) = indexC
                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrInternalForces(indexC).MomentX = factors(index1) * Me.LeftWallLoad(index1) / nBeams
                arrInternalForces(indexC).MomentY = factors(index1) * Me.Curvatures(index1) / nBeams
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / nBeams
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / nBeams
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / nBeams

                ' All four lengths of this case come from the same BinaryResources.GetDouble(17)
                ' value rather than from the record's lengths.
                arrBeamGeomProperties(indexC).Ltotal = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Ly = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Lx = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Lb = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsSwayFrame = CBool(1)
                arrBeamGeomProperties(indexC).GoverningClause = code.Index
                arrBeamGeomProperties(indexC).CheckCode = 1
                arrBeamGeomProperties(indexC).IsBraced = CBool(1)
                arrBeamGeomProperties(indexC).AppliedLoad = 1
                arrBeamGeomProperties(indexC).PhiFactor = 1   'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).Eccentricity = 1
                arrBeamGeomProperties(indexC).FlexuralCapacity = 1
                arrBeamGeomProperties(indexC).ShearCapacity = 1
                arrBeamProperties(indexC).DES = "Sec" & indexC
                arrBeamProperties(indexC).Name = arrBeamProperties(index1).DES
                arrBeamProperties(indexC).Section = arrBeamProperties(index1).Name
                arrReinforcement(indexC) = New FormulaFormatting.FractionBuilder
            Next
            ' One checker instance is created here and reused for every slot.
            bc = New SteelDesignChecks.BeamChecker
            ' The loop covers every slot from 1 up to nLength, including the 3i+2 slots and slots
            ' 1 and 2, which the loop above leaves at their defaults. The results read below
            ' (StressCheck, Pa, SlendernessRatio and the rest) are never set in this method, so
            ' they rely on this call filling arrBeamGeomProperties.
            For index1 = 1 To arrBeamProperties.GetUpperBound(0)
                bc.Analyze_SteelBeamComb(arrBeamProperties(index1), arrInternalForces(index1), arrBeamGeomProperties(index1), DefaultBetaAngle, code, project.UnitSystem, arrMaterialIndexes(index1), singleBeam, arrReinforcement(index1), project, Nothing)
            Next

            Dim Sp As Double
            For idx = 1 To indexEnd
                ' Only active steps are evaluated. Inactive steps get zero for all three ratios
                ' and keep whatever capacity values they already had.
                If IsActive(idx) = True Then   'Monosection
                    ' Sp undoes the load factor on the results. It is 1 for a service code with a
                    ' limit, matching the factor forced to 1 above.
                    Sp = factors(idx)
                    If code.IsService = True And code.HasLimit = True Then
                        Sp = 1
                    End If
                    ' The pair for step idx sits at slots 3·idx and 3·idx+1, the same slots the
                    ' building loop filled.
                    indexB = idx * 3
                    indexC = indexB + 1

                    ' The governing case is the one with the larger StressCheck; on a tie the
                    ' first (MomentX) case wins.
                    If arrBeamGeomProperties(indexB).StressCheck >= arrBeamGeomProperties(indexC).StressCheck Then
                        indexE = indexB
                    Else
                        indexE = indexC
                    End If
                    ' Results of the governing case are then scaled from one beam at factored
                    ' level to the whole group at unfactored level by multiplying by nBeams and
                    ' dividing by Sp. Example: Pa 500, nBeams 2 and Sp 1.35 give about 740.7 for
                    ' AxialCapacity.
                    StressCheck(idx) = arrBeamGeomProperties(indexE).StressCheck
                    '
                    '
                    Me.AxialCapacity(idx) = arrBeamGeomProperties(indexE).Pa * nBeams / Sp
                    Me.Curvature(idx) = arrBeamGeomProperties(indexE).SlendernessRatio * nBeams / Sp 'Here the design is based on the M capacity, so it should not be multiplied by f()
                    Me.BottomLoad(idx) = arrBeamGeomProperties(indexE).TorsionalDemand * nBeams / Sp 'Here the design is based on the M capacity, so it should not be multiplied by f()
                    Me.Load(idx) = arrBeamGeomProperties(indexE).Utilization * nBeams / Sp
                    Me.Radius(idx) = arrBeamGeomProperties(indexE).Deflection * nBeams / Sp

                    ' Each ratio is the absolute step moment divided by the matching value of the
                    ' governing case, with 999 used when that value is zero. Example: MomentX 100
                    ' over Curvature 250 gives 0.4, but a zero BottomLoad leaves sngM2 at 999, so
                    ' StressCheckM becomes 999.
                    Dim sngM1 As Double = 999
                    Dim sngM2 As Double = 999
                    If Me.Curvature(idx) <> 0 Then
                        sngM1 = Math.Abs(MomentX(idx) / Me.Curvature(idx))
                    End If
                    If Me.BottomLoad(idx) <> 0 Then
                        sngM2 = Math.Abs(MomentY(idx) / Me.BottomLoad(idx))
                    End If
                    StressCheckM(idx) = Math.Max(sngM1, sngM2)

                    ' The shear ratio picks its own governing case, which may differ from the one
                    ' chosen for StressCheck.
                    If arrBeamGeomProperties(indexB).StressCheckV >= arrBeamGeomProperties(indexC).StressCheckV Then
                        indexE = indexB
                    Else
                        indexE = indexC
                    End If
                    StressCheckV(idx) = arrBeamGeomProperties(indexE).StressCheckV
                Else
                    ' Zeroing the ratios marks the step as unchecked for anything reading these
                    ' arrays later.
                    StressCheck(idx) = 0
                    StressCheckM(idx) = 0
                    StressCheckV(idx) = 0
                End If
            Next

        End Sub

        ''' <summary>
        ''' Concrete variant that builds the same two cases per step, but without dividing the
        ''' forces by a beam count and with MomentX negated. All slots go to a single
        ''' GenerateFiles_OneSlabGeneral call. Afterwards each active step's results are divided by
        ''' its factor, stored in BeamChecks and reduced to the step's ratios.
        ''' </summary>
        Public Sub CalculateConcreteCap(ByRef section As WaleSectionModule.WaleSection, ByRef title As String, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef materials() As MaterialRoutines.Material, ByRef materials2() As MaterialRoutines.Material, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef factors() As Double, ByRef design As SummaryTableBuilder.DesignSection,
                                      ByVal text1 As String, ByVal text2 As String)
            Dim arrBeamProperties() As SteelBeamXml.SteelBeamSection
            Dim arrBeamGeomProperties() As SlabDesign.ConcreteCheckResults
            Dim arrInternalForces() As BeamLoadFunctions.BeamLoad
            Dim arrDesignOutCode() As String
            Dim arrMaterialIndexes() As Integer
            Dim arrDesignIndeces() As Integer

            Dim indexB, indexC, indexD, indexEnd As Integer
            indexEnd = IsActive.GetUpperBound(0)

            Dim nLength As Integer = 3 * (indexEnd + 1) - 1
            ReDim arrBeamProperties(nLength), arrBeamGeomProperties(nLength), arrInternalForces(nLength)
            ReDim arrMaterialIndexes(nLength), arrDesignIndeces(nLength)
            ReDim arrDesignOutCode(nLength)

            Dim j1 As Integer

            j1 = indexEnd

            Dim Pcap, Dcap As Double
            Dim SlabCheck As SlabDesign.ConcreteCheckResults

            For index1 = 1 To j1

                indexC = index1 * 3
                arrBeamProperties(indexC) = section.BM
                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrMaterialIndexes(indexC) = section.SteelMatIndex
                arrDesignIndeces(indexC) = indexC


                ' MomentX is passed with its sign flipped, while the other forces keep their sign.
                ' Division by 1 leaves each value as factor × force.
                arrInternalForces(indexC).MomentX = -factors(index1) * MomentX(index1) / 1
                arrInternalForces(indexC).MomentY = factors(index1) * MomentY(index1) / 1
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / 1
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / 1
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / 1
                '
                arrBeamGeomProperties(indexC).Ltotal = Ltotal
                ' Both cases mark the result as design-checked and seismic and start Width and
                ' Depth at 1.
                arrBeamGeomProperties(indexC).Ly = LunbracedY
                arrBeamGeomProperties(indexC).Lx = LoadX
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsDesignChecked = CBool(1)
                arrBeamGeomProperties(indexC).IsSeismic = CBool(1)
                arrBeamGeomProperties(indexC).Width = 1
                arrBeamGeomProperties(indexC).Depth = 1
                '
                indexC = indexC + 1
                ' The second case takes its moments from LeftWallLoad and Curvatures and the first
                ' from MomentX and MomentY, as in the steel method.
                arrBeamProperties(indexC) = section.BM
                arrMaterialIndexes(indexC) = section.SteelMatIndex
                arrDesignIndeces(indexC) = indexC
                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrInternalForces(indexC).MomentX = -factors(index1) * Me.LeftWallLoad(index1) / 1
                arrInternalForces(indexC).MomentY = factors(index1) * Me.Curvatures(index1) / 1
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / 1
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / 1
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / 1
                '
                arrBeamGeomProperties(indexC).Ltotal = BinaryResources.GetDouble(17)
                ' The second case's lengths come from BinaryResources.GetDouble(17), as in the
                ' steel method; this result type has no Lb field set.
                arrBeamGeomProperties(indexC).Ly = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Lx = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsDesignChecked = CBool(1)
                arrBeamGeomProperties(indexC).IsSeismic = CBool(1)
                arrBeamGeomProperties(indexC).Width = 1
                arrBeamGeomProperties(indexC).Depth = 1

            Next
            '
            '
            Dim zz As New FormulaFormatting.FractionBuilder
            Dim br2 As New SoilReinforcement.StrutChecker

            ' The slab routine receives all the arrays at once, including the slots the loop left
            ' at their defaults. The per-step loop below reads its results back from
            ' arrBeamGeomProperties, with Pcap and Dcap passed in as locals.
            Call br2.GenerateFiles_OneSlabGeneral(section.SL, CBool(True), CBool(1), arrInternalForces, SlabCheck, arrBeamGeomProperties, False, False, 1, Pcap, Dcap, materials, materials2, code, project, text1, text2, True, design.ConcCodeIndex, zz)

            For idx = 1 To indexEnd
                ' Active steps use slots 3·idx and 3·idx+1; inactive ones are zeroed in the Else
                ' branch.
                If IsActive(idx) = True Then
                    indexB = idx * 3
                    indexC = indexB + 1
                    ' Results are divided by the step factor to return them to unfactored level.
                    ' Example: Pcap 900 with factor 1.5 becomes 600. A factor of 0 gives Infinity
                    ' or NaN in Double arithmetic rather than raising an error.
                    arrBeamGeomProperties(indexB).Pcap = arrBeamGeomProperties(indexB).Pcap / factors(idx)
                    arrBeamGeomProperties(indexB).SlendernessRatio = arrBeamGeomProperties(indexB).SlendernessRatio / factors(idx)
                    arrBeamGeomProperties(indexB).Eccentricity = arrBeamGeomProperties(indexB).Eccentricity / factors(idx)
                    arrBeamGeomProperties(indexB).Inertia = arrBeamGeomProperties(indexB).Inertia / factors(idx)
                    arrBeamGeomProperties(indexB).Radius = arrBeamGeomProperties(indexB).Radius / factors(idx)


                    arrBeamGeomProperties(indexC).Pcap = arrBeamGeomProperties(indexC).Pcap / factors(idx)
                    arrBeamGeomProperties(indexC).SlendernessRatio = arrBeamGeomProperties(indexC).SlendernessRatio / factors(idx)
                    arrBeamGeomProperties(indexC).Eccentricity = arrBeamGeomProperties(indexC).Eccentricity / factors(idx)
                    arrBeamGeomProperties(indexC).Inertia = arrBeamGeomProperties(indexC).Inertia / factors(idx)
                    arrBeamGeomProperties(indexC).Radius = arrBeamGeomProperties(indexC).Radius / factors(idx)

                    ' Row 1 of BeamChecks holds the first (MomentX) case and row 0 holds the
                    ' second (LeftWallLoad) case.
                    Me.BeamChecks(1, idx) = arrBeamGeomProperties(indexB)
                    Me.BeamChecks(0, idx) = arrBeamGeomProperties(indexC)

                    If arrBeamGeomProperties(indexB).StressCheck >= arrBeamGeomProperties(indexC).StressCheck Then
                        indexD = indexB
                    Else
                        indexD = indexC
                    End If
                    StressCheck(idx) = arrBeamGeomProperties(indexD).StressCheck
                    ' Unlike the steel and timber methods, StressCheckV here is the larger Moment
                    ' value of the two cases, not the StressCheckV of a governing case.
                    StressCheckV(idx) = Math.Max(arrBeamGeomProperties(indexB).Moment, arrBeamGeomProperties(indexC).Moment)

                    ' AxialCapacity and Curvature were already unfactored by the divisions above.
                    ' Stiffness was not, so it is divided by the factor here.
                    Me.AxialCapacity(idx) = arrBeamGeomProperties(indexD).Pcap
                    Me.Curvature(idx) = arrBeamGeomProperties(indexD).SlendernessRatio
                    Me.BottomLoad(idx) = arrBeamGeomProperties(indexD).Stiffness / factors(idx)
                    ' Both ratios divide by Curvature, and sngM2 keeps its sign, so a negative
                    ' MomentY gives a negative ratio and Math.Max returns sngM1. Example: MomentX
                    ' 50, MomentY -20 and Curvature 100 give 0.5 and -0.2, so StressCheckM is 0.5.
                    ' With Curvature 0 both stay at 999.
                    Dim sngM1 As Double = 999
                    Dim sngM2 As Double = 999
                    If Me.Curvature(idx) <> 0 Then
                        sngM1 = Math.Abs(MomentX(idx) / Me.Curvature(idx))
                    End If
                    If Me.Curvature(idx) <> 0 Then
                        sngM2 = MomentY(idx) / Me.Curvature(idx)
                    End If
                    StressCheckM(idx) = Math.Max(sngM1, sngM2)
                    ' StressCheck is raised to StressCheckM when that is larger, so the 999
                    ' fallback for a zero Curvature also becomes the step's StressCheck.
                    StressCheck(idx) = Math.Max(StressCheck(idx), StressCheckM(idx))
                Else
                    StressCheck(idx) = 0
                    StressCheckM(idx) = 0
                    StressCheckV(idx) = 0
                End If

            Next

        End Sub
        ''' <summary>
        ''' Timber variant of the steel method, with the same two cases per step and the same
        ''' reduction. Each slot is checked by DesignCalculator.AnalyzePost using its step's fire
        ''' flag. The beam count is the record's nBeams as it stands, without the clamping done in
        ''' CalculateSteelCap.
        ''' </summary>
        Public Sub CalculateTimberCap(ByRef timber As TimberSectionLibrary.TimberSection, ByRef title As String, ByRef code As TimberDesignModule.TimberDesignCode, ByRef materials() As MaterialRoutines.Material, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef factors() As Double, ByRef checkFire() As Boolean)
            Dim arrBeamGeomProperties() As SteelBeamXml.BeamCheckData
            Dim arrInternalForces() As BeamLoadFunctions.BeamLoad
            Dim arrDesignOutCode() As String
            Dim indexB, indexC, indexE, indexEnd As Integer
            indexEnd = IsActive.GetUpperBound(0)
            Dim nLength As Integer = 3 * (indexEnd + 1) - 1
            ReDim arrBeamGeomProperties(nLength), arrInternalForces(nLength)
            ReDim arrDesignOutCode(nLength)
            Dim arrReinforcement(nLength) As FormulaFormatting.FractionBuilder
            ' Each slot carries its step's fire flag, so both cases of a step are checked with or
            ' without fire together.
            Dim arrCheckfire(nLength) As Boolean
            Dim j1 As Integer
            j1 = indexEnd

            For index1 = 1 To j1

                indexC = index1 * 3
                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrCheckfire(indexC) = checkFire(index1)

                ' Any service code forces the factor to 1 here, whether or not it has a limit.
                If code.IsService = True Then
                    factors(index1) = 1
                End If


                ' Me.nBeams is not clamped here, and VB "/" is floating-point division, so a count
                ' of 0 gives Infinity or NaN rather than an error.
                arrInternalForces(indexC).MomentX = factors(index1) * MomentX(index1) / Me.nBeams
                arrInternalForces(indexC).MomentY = factors(index1) * MomentY(index1) / Me.nBeams
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / Me.nBeams
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / Me.nBeams
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / Me.nBeams
                '
                arrBeamGeomProperties(indexC).Ltotal = Ltotal
                arrBeamGeomProperties(indexC).Ly = LunbracedY
                arrBeamGeomProperties(indexC).Lx = LoadX
                arrBeamGeomProperties(indexC).Lb = LunbracedY
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsSwayFrame = CBool(1)
                arrBeamGeomProperties(indexC).IsBraced = CBool(1)    'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).AppliedLoad = 1
                arrBeamGeomProperties(indexC).PhiFactor = 1     'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).Eccentricity = 1
                arrBeamGeomProperties(indexC).FlexuralCapacity = 1
                arrBeamGeomProperties(indexC).ShearCapacity = 1
                arrReinforcement(indexC) = New FormulaFormatting.FractionBuilder

                indexC = indexC + 1

                arrDesignOutCode(indexC) = "Not Checked" & index1
                arrCheckfire(indexC) = checkFire(index1)
                arrInternalForces(indexC).MomentX = factors(index1) * Me.LeftWallLoad(index1) / Me.nBeams
                arrInternalForces(indexC).MomentY = factors(index1) * Me.Curvatures(index1) / Me.nBeams
                arrInternalForces(indexC).AxialForce = factors(index1) * AxialForce(index1) / Me.nBeams
                arrInternalForces(indexC).ShearX = factors(index1) * NormalForces(index1) / Me.nBeams
                arrInternalForces(indexC).ShearY = factors(index1) * Bearings(index1) / Me.nBeams

                arrBeamGeomProperties(indexC).Ltotal = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Ly = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Lx = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Lb = BinaryResources.GetDouble(17)
                arrBeamGeomProperties(indexC).Kx = 1
                arrBeamGeomProperties(indexC).Ky = 1
                arrBeamGeomProperties(indexC).IsSwayFrame = CBool(1)
                arrBeamGeomProperties(indexC).IsBraced = CBool(1)
                arrBeamGeomProperties(indexC).AppliedLoad = 1
                arrBeamGeomProperties(indexC).PhiFactor = 1   'This line has been added for Italian Practice
                arrBeamGeomProperties(indexC).Eccentricity = 1
                arrBeamGeomProperties(indexC).FlexuralCapacity = 1
                arrBeamGeomProperties(indexC).ShearCapacity = 1
                arrReinforcement(indexC) = New FormulaFormatting.FractionBuilder
            Next
            Dim bc As New TimberDesignModule.DesignCalculator
            ' Every slot from 1 to nLength is analysed, the same range as the steel loop.
            For index1 = 1 To nLength
                ' The material is picked once through timber.TimbMatIndex and is the same for
                ' every slot.
                bc.AnalyzePost(timber, arrInternalForces(index1), arrBeamGeomProperties(index1), project, materials(timber.TimbMatIndex), code, CBool(1), arrCheckfire(index1), arrReinforcement(index1))
            Next

            For idx = 1 To indexEnd
                If IsActive(idx) = True Then   'Monosection
                    ' Sp is 1 for any service code, matching the factor forced to 1 above. Results
                    ' are then scaled by nBeams / Sp as in the steel method; example: Utilization
                    ' 0.8, nBeams 3 and Sp 1.5 give 1.6 for Load.
                    Dim Sp As Double = factors(idx)
                    If code.IsService = True Then
                        Sp = 1
                    End If
                    indexB = idx * 3
                    indexC = indexB + 1
                    ' On equal StressCheck values the first (MomentX) case governs.
                    If arrBeamGeomProperties(indexB).StressCheck >= arrBeamGeomProperties(indexC).StressCheck Then
                        indexE = indexB
                    Else
                        indexE = indexC
                    End If
                    StressCheck(idx) = arrBeamGeomProperties(indexE).StressCheck
                    Me.AxialCapacity(idx) = arrBeamGeomProperties(indexE).Pa * nBeams / Sp
                    Me.Curvature(idx) = arrBeamGeomProperties(indexE).SlendernessRatio * nBeams / Sp 'Here the design is based on the M capacity, so it should not be multiplied by f()
                    Me.BottomLoad(idx) = arrBeamGeomProperties(indexE).TorsionalDemand * nBeams / Sp 'Here the design is based on the M capacity, so it should not be multiplied by f()
                    Me.Load(idx) = arrBeamGeomProperties(indexE).Utilization * nBeams / Sp
                    Me.Radius(idx) = arrBeamGeomProperties(indexE).Deflection * nBeams / Sp
                    ' As in the steel method, 999 stands in when the divisor is zero, and the
                    ' larger ratio becomes StressCheckM.
                    Dim sngM1 As Double = 999
                    Dim sngM2 As Double = 999
                    If Me.Curvature(idx) <> 0 Then
                        sngM1 = Math.Abs(MomentX(idx) / Me.Curvature(idx))
                    End If
                    If Me.BottomLoad(idx) <> 0 Then
                        sngM2 = Math.Abs(MomentY(idx) / Me.BottomLoad(idx))
                    End If
                    StressCheckM(idx) = Math.Max(sngM1, sngM2)

                    ' The shear ratio picks its own governing case, independently of the
                    ' StressCheck choice above.
                    If arrBeamGeomProperties(indexB).StressCheckV >= arrBeamGeomProperties(indexC).StressCheckV Then
                        indexE = indexB
                    Else
                        indexE = indexC
                    End If
                    StressCheckV(idx) = arrBeamGeomProperties(indexE).StressCheckV
                Else
                    StressCheck(idx) = 0
                    StressCheckM(idx) = 0
                    StressCheckV(idx) = 0
                End If
            Next

        End Sub

        ''' <summary>
        ''' Dispatches on WalerSectionType: 1 and 2 use the rectangular-section rule, and 0 uses the
        ''' overload for the waler at position Index. Any other value returns 0, the default of a
        ''' Double function whose name is never assigned.
        ''' </summary>
        Public Function Find_Angle(ByRef design As SummaryTableBuilder.DesignSection, ByRef walers As List(Of WaleSectionModule.WaleSection)) As Double

            Select Case WalerSectionType
                Case 1
                    Find_Angle = FindAngle_RectSection(design)
                Case 0
                    ' walers(Index) throws ArgumentOutOfRangeException when Index is outside the
                    ' list.
                    Return Find_Angle(design, walers(Index))
                Case 2
                    Find_Angle = FindAngle_RectSection(design)
            End Select

        End Function

        ''' <summary>
        ''' Returns an angle in degrees for the support at Supportindex, handling only a waler of
        ''' Type 0; other types fall back to FindAngle_RectSection. The result starts from the
        ''' support angle or the waler's Beta. It is then replaced or shifted by the support's Type,
        ''' the wall settings and whether the waler is a channel.
        ''' </summary>
        Public Function Find_Angle(ByRef design As SummaryTableBuilder.DesignSection, ByRef waler As WaleSectionModule.WaleSection) As Double

            Dim idx As Integer = Supportindex
            Dim sngAngle, sngAngleRad, sngCosAngle As Double
            ' sngAngleRad always comes from the support angle, while sngCosAngle below comes from
            ' the starting angle, which is Beta when Auto_Angle is off. Case 0 tests sngCosAngle;
            ' the other cases test the cosine of sngAngleRad.
            sngAngleRad = design.Supports2(idx).Angle * Math.PI / 180
            If waler.Type = 0 Then
                If waler.Auto_Angle = True Then
                    sngAngle = design.Supports2(idx).Angle
                Else
                    sngAngle = waler.Beta
                End If
                sngCosAngle = Math.Cos(sngAngle * Math.PI / 180)
                Select Case design.Supports2(idx).Type
                    Case 0                                               'Kantiga kopsi  Perpendicular to support
                        ' The wall sub-case applies only with UseRightWall set and both wall
                        ' indices equal and below 1. It then sets 90 for Wallindex 0 and 0 for any
                        ' other value.
                        If design.UseRightWall = True And
                         design.Supports2(idx).WallIndex < 1 And
                         design.Supports2(idx).WallIndexEnd < 1 And
                         design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                sngAngle = 90
                            Else
                                sngAngle = 0
                            End If
                            ' A channel that is not in a multiple-beam group with a positive count
                            ' gets 360 - 163 = 197 for either cosine sign.
                            If waler.IsChannel = True Then
                                If waler.UseMultipleBeams = True And waler.nBeams > 0 Then
                                    Exit Select
                                Else
                                    If sngCosAngle > 0 Then
                                        sngAngle = 360 - 163
                                        Exit Select
                                    Else
                                        sngAngle = 360 - 163
                                        Exit Select
                                    End If
                                End If
                            End If
                        Else
                            ' Multiple beams with a nonzero count keep the starting angle
                            ' unchanged.
                            If waler.UseMultipleBeams = True And waler.nBeams <> 0 Then     'Number of HEA or IPE
                                Exit Select
                            Else
                                ' Non-channel sections get 0 for a positive cosine and 90
                                ' otherwise. Example: Beta 120 with Auto_Angle off has cosine
                                ' -0.5, so the result is 90.
                                If waler.IsChannel = False Then
                                    If sngCosAngle > 0 Then
                                        sngAngle = 0
                                    Else
                                        sngAngle = 90
                                    End If
                                    Exit Select
                                Else
                                    If waler.UseMultipleBeams = True And waler.nBeams > 0 Then
                                        If sngCosAngle > 0 Then
                                            sngAngle = sngAngle - 193
                                        Else
                                            sngAngle = sngAngle - 193
                                        End If
                                    Else
                                        ' Channels get 197 for a positive cosine and 360 - 167 =
                                        ' 193 otherwise.
                                        If sngCosAngle > 0 Then
                                            sngAngle = 360 - 163
                                        Else
                                            sngAngle = 360 - 167
                                        End If
                                        Exit Select
                                    End If
                                End If
                            End If
                        End If
                    Case 1                                               'Me gonia klisi  yy design
                        ' Case 1 starts 90 below the support angle. Example: support angle 30
                        ' gives -60, and a channel outside a zero-count group then adds 197 for
                        ' 137.
                        sngAngle = design.Supports2(idx).Angle - 90
                        If design.UseRightWall = True Then
                            If design.Supports2(idx).WallIndex < 1 And
                             design.Supports2(idx).WallIndexEnd < 1 And
                             design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                                ' In the wall sub-case the mapping is the reverse of Case 0:
                                ' Wallindex 0 gives 0, and any other value gives 90.
                                If Wallindex = 0 Then
                                    sngAngle = 0
                                Else
                                    sngAngle = 90
                                End If
                                If waler.IsChannel = True Then
                                    ' The empty branch leaves the angle unchanged for multiple
                                    ' beams with a count of 0; every other channel gets 197 added.
                                    If waler.UseMultipleBeams = True And waler.nBeams = 0 Then      'number of  HEA 
                                    Else
                                        If Math.Cos(sngAngleRad) > 0 Then
                                            sngAngle = sngAngle + (360 - 163)
                                        Else
                                            sngAngle = sngAngle + (360 - 163)
                                        End If
                                    End If
                                End If
                            Else
                                If waler.IsChannel = True Then
                                    If waler.UseMultipleBeams = True And waler.nBeams = 0 Then      'number of  HEA 
                                    Else
                                        If Math.Cos(sngAngleRad) > 0 Then
                                            sngAngle = sngAngle + (360 - 163)
                                        Else
                                            sngAngle = sngAngle + (360 - 163)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Without UseRightWall, a channel adds 193 when the support angle's
                            ' cosine is positive and 197 otherwise.
                            If waler.IsChannel = True Then
                                If waler.UseMultipleBeams = True And waler.nBeams = 0 Then          'number of  HEA 
                                Else
                                    If Math.Cos(sngAngleRad) > 0 Then
                                        sngAngle = sngAngle + (360 - 167)
                                    Else
                                        sngAngle = sngAngle + (360 - 163)
                                    End If
                                End If
                            End If
                        End If
                    Case 2
                        ' Case 2 gives 90 for a positive cosine and 0 otherwise; a channel then
                        ' adds 197, giving 287 or 197.
                        If Math.Cos(sngAngleRad) > 0 Then
                            sngAngle = 90
                        Else
                            sngAngle = 0
                        End If
                        If waler.IsChannel = True Then
                            If waler.UseMultipleBeams = True And waler.nBeams = 0 Then              'number of  HEA 
                            Else
                                If Math.Cos(sngAngleRad) > 0 Then
                                    sngAngle = sngAngle + (360 - 163)
                                Else
                                    sngAngle = sngAngle + (360 - 163)
                                End If
                            End If
                        End If
                    Case 3                                               'Ano gonia klisi
                        ' Case 3 uses the same cosine rule, then the wall sub-case can override
                        ' it; no channel shift is applied.
                        If Math.Cos(sngAngleRad) > 0 Then
                            sngAngle = 90
                        Else
                            sngAngle = 0
                        End If
                        If design.UseRightWall = True And design.Supports2(idx).WallIndex < 1 And design.Supports2(idx).WallIndexEnd < 1 And design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                sngAngle = 0
                            Else
                                sngAngle = 90
                            End If
                        End If
                    Case 4
                        ' Case 4 uses the cosine rule alone, for every waler.
                        If Math.Cos(sngAngleRad) > 0 Then
                            sngAngle = 90
                        Else
                            sngAngle = 0
                        End If
                    Case 5
                        ' Case 5, like any Type value not listed, keeps the starting angle.
                        sngAngle = sngAngle
                End Select

            Else
                Return FindAngle_RectSection(design)
            End If

            Return sngAngle

        End Function

        ''' <summary>
        ''' Returns 0 or 90 for the support at Supportindex in every case. Type values outside 0..5
        ''' never assign the function name, so they get its default of 0. Types 0 and 5 share one
        ''' rule, Types 1 and 3 share its mirror image, and Types 2 and 4 use the cosine alone.
        ''' </summary>
        Private Function FindAngle_RectSection(ByRef design As SummaryTableBuilder.DesignSection) As Double
            Dim idx As Integer
            idx = Supportindex

            ' The cosine sign decides most results. A 90-degree angle gives a tiny positive cosine
            ' in floating point and counts as positive, while 270 gives a tiny negative one.
            Dim sngAngleRad As Double = design.Supports2(idx).Angle * Math.PI / 180
            Select Case design.Supports2(idx).Type
                Case 0    'Kantiga kopsi  normal
                    ' UseRightWall and the wall test are joined with Or here. Either UseRightWall
                    ' set or WallIndexEnd below -1 sends the support to the cosine rule; only
                    ' otherwise does the equal-wall-index test choose by Wallindex. Example: angle
                    ' 120 has cosine -0.5, so Type 0 returns 90.
                    If design.UseRightWall = True Or design.Supports2(idx).WallIndexEnd < -1 Then
                        If Math.Cos(sngAngleRad) > 0 Then
                            FindAngle_RectSection = 0
                        Else
                            FindAngle_RectSection = 90
                        End If
                    Else
                        If design.Supports2(idx).WallIndex < 1 And
                           design.Supports2(idx).WallIndexEnd < 1 And
                           design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                FindAngle_RectSection = 90
                            Else
                                FindAngle_RectSection = 0
                            End If
                        Else
                            If Math.Cos(sngAngleRad) > 0 Then
                                FindAngle_RectSection = 0
                            Else
                                FindAngle_RectSection = 90
                            End If
                        End If
                    End If
                Case 1
                    ' Type 1 mirrors Type 0: a positive cosine gives 90, and in the wall sub-case
                    ' Wallindex 0 gives 0.
                    If design.UseRightWall = True Or design.Supports2(idx).WallIndexEnd < -1 Then
                        If Math.Cos(sngAngleRad) > 0 Then
                            FindAngle_RectSection = 90
                        Else
                            FindAngle_RectSection = 0
                        End If
                    Else
                        If design.Supports2(idx).WallIndex < 1 And
                           design.Supports2(idx).WallIndexEnd < 1 And
                           design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                FindAngle_RectSection = 0
                            Else
                                FindAngle_RectSection = 90
                            End If
                        Else
                            If Math.Cos(sngAngleRad) > 0 Then
                                FindAngle_RectSection = 90
                            Else
                                FindAngle_RectSection = 0
                            End If
                        End If
                    End If
                Case 2
                    ' Type 2 ignores the wall settings entirely.
                    If Math.Cos(sngAngleRad) > 0 Then
                        FindAngle_RectSection = 90
                    Else
                        FindAngle_RectSection = 0
                    End If
                Case 3
                    ' Type 3 follows exactly the same rule as Type 1.
                    If design.UseRightWall = True Or design.Supports2(idx).WallIndexEnd < -1 Then
                        If Math.Cos(sngAngleRad) > 0 Then
                            FindAngle_RectSection = 90
                        Else
                            FindAngle_RectSection = 0
                        End If
                    Else
                        If design.Supports2(idx).WallIndex < 1 And
                           design.Supports2(idx).WallIndexEnd < 1 And
                           design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                FindAngle_RectSection = 0
                            Else
                                FindAngle_RectSection = 90
                            End If
                        Else
                            If Math.Cos(sngAngleRad) > 0 Then
                                FindAngle_RectSection = 90
                            Else
                                FindAngle_RectSection = 0
                            End If
                        End If
                    End If
                Case 4
                    ' Type 4 gives the same result as Type 2.
                    If Math.Cos(sngAngleRad) > 0 Then
                        FindAngle_RectSection = 90
                    Else
                        FindAngle_RectSection = 0
                    End If
                Case 5
                    ' Type 5 follows exactly the same rule as Type 0.
                    If design.UseRightWall = True Or design.Supports2(idx).WallIndexEnd < -1 Then
                        If Math.Cos(sngAngleRad) > 0 Then
                            FindAngle_RectSection = 0
                        Else
                            FindAngle_RectSection = 90
                        End If
                    Else
                        If design.Supports2(idx).WallIndex < 1 And
                           design.Supports2(idx).WallIndexEnd < 1 And
                           design.Supports2(idx).WallIndex = design.Supports2(idx).WallIndexEnd Then
                            If Wallindex = 0 Then
                                FindAngle_RectSection = 90
                            Else
                                FindAngle_RectSection = 0
                            End If
                        Else
                            If Math.Cos(sngAngleRad) > 0 Then
                                FindAngle_RectSection = 0
                            Else
                                FindAngle_RectSection = 90
                            End If
                        End If
                    End If

            End Select


        End Function

    End Class

End Module
