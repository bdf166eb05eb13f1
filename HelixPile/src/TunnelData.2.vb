Partial Module TunnelData

    ''' <summary>
    ''' Computes capacities and utilisation ratios at every point z of st for stage i and writes
    ''' them into st's (z, i) arrays. The branch is chosen by the lining section's type: 0 and 1 use
    ''' a concrete interaction envelope, 3 and 5 run a steel beam check, and 6 copies values from
    ''' STRcheck. Any other type writes no per-point values. In every case the method then rebuilds
    ''' this stage's maxima from the (z, i) arrays.
    ''' </summary>
    Public Sub CalculateStructuralCapacityWithCodesTunnel(ByRef i As Integer, ByRef Design As SummaryTableBuilder.DesignSection, ByRef st As HelixPile.TunnelSegmentResults, ByRef DesignLog As FormulaFormatting.FractionBuilder, ByRef MC As CountryLookup.ProjectModel, Optional ByVal FireDuration As Double = 0.0)

        Dim P1 As BeamLoadFunctions.BeamLoad
        Dim STRcheck As SteelBeamXml.BeamCheckData

        STRcheck.IsLocalBuckling = Design.IsSeismic(i)

        ' The stage maxima are zeroed here so that the Math.Max accumulation at the end starts
        ' from 0 for this stage and does not keep a value from an earlier call.
        st.StressCheckMaxMST(i) = 0
        st.StressCheckMaxPST(i) = 0


        STRcheck.IsLocalBuckling = False
        ' IsLocalBuckling ends up True only when the stage enables EQ_Use and at least one of
        ' EQ_ax or EQ_ay is nonzero. Otherwise it stays False.
        If Design.Walls(0).Stages(i).EQ_Use Then
            If Design.Walls(0).Stages(i).EQ_ax <> 0 Or Design.Walls(0).Stages(i).EQ_ay <> 0 Then
                Try
                    STRcheck.IsLocalBuckling = True
                Catch ex As Exception
                End Try
            End If

        End If

        ' The lining section's type picks the branch below. A type with no matching Case leaves
        ' the per-point arrays as they were.
        Dim SecIndex As Integer = MC.LiningSections(st.sectionId).type



        Select Case SecIndex
            Case 0, 1

                ' IsDesignSection records that a fire-modified rebar material was appended to
                ' MC.RebarSteel, so the array can be shrunk back once the envelope has been built.
                Dim IsDesignSection As Boolean = False
                Dim ConcreteSection As SectionModule.ConcreteSection = MC.LiningSections(st.sectionId).getconcreteSection()
                Dim BendingCalcAtMaterial As New SectionAnalysis.SectionState
                Dim ConcCodeIndex As Integer = MC.DesignSections(0).ConcCodeIndex
                Dim MainReinfMatIndex As Integer = ConcreteSection.RebarMatIndex
                Dim MatIndex As Integer

                'FIRE ADJUSTED SECTION
                If FireDuration > 0 Then
                    ' db starts at 1.0 and goes into the reduction routine. The value it holds
                    ' afterwards is logged and later scales the copied rebar strength.
                    Dim fire As New ShearDesign.ShearCalculator
                    Dim db As Double = 1.0
                    Dim rv As Double = ConcreteSection.Height
                    ConcreteSection = fire.EC2_Fire_SimplifiedReducedSectionRECT(FireDuration, ConcreteSection, Design.ProjectInfo, True, db)
                    Try
                        ' The thickness lost to fire is the original height minus the reduced
                        ' height. For example, 400 reduced to 370 gives 30. Any error while
                        ' storing it is swallowed, so the design still continues.
                        st.TlossFire(i) = rv - ConcreteSection.Height
                    Catch ex As Exception
                    End Try

                    IsDesignSection = True

                    DesignLog.Add_SimpleText("" & CStr(FireDuration) & "")
                    DesignLog.Add_SimpleEqual("", "", CStr(Math.Round(ConcreteSection.Height, Design.ProjectInfo.Alignment)), Design.ProjectInfo.Finish)

                    'Add modified design

                    MatIndex = MC.RebarSteel.GetUpperBound(0)
                    ' One empty slot is appended, and the original rebar material is copied into
                    ' it. Scaling the copy by db leaves the original material's strength unchanged
                    ' for other sections.
                    ReDim Preserve MC.RebarSteel(MatIndex + 1) 'add empty

                    'copy original
                    MaterialRoutines.Copy_Material(MC.RebarSteel(MainReinfMatIndex), MC.RebarSteel(MatIndex + 1))
                    DesignLog.Add_SimpleEqual("", "", CStr(Math.Round(db, 2)), "")

                    MC.RebarSteel(MatIndex + 1).BaseStrength *= db
                    DesignLog.Add_SimpleEqual("", "", CStr(Math.Round(MC.RebarSteel(MatIndex + 1).BaseStrength, Design.ProjectInfo.Style)), Design.ProjectInfo.Solvent)


                    ' The reduced section now points at the scaled copy, so the envelope below
                    ' uses the fire-reduced steel strength.
                    ConcreteSection.RebarMatIndex = MatIndex + 1
                End If


                'PM DIAGRAMS

                ConcreteSection.SetFcFy(MC.Concrete, MC.RebarSteel)
                ' Material strengths are set on the section and passed on as design values before
                ' the envelope is generated. The envelope reads both from the section.
                ConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(ConcCodeIndex))


                BendingCalcAtMaterial.SetFromConcreteSection(ConcreteSection, 0.0, True, True, True, 0, True, 1, MC.Concrete, MC.RebarSteel, MC.GeneralInfo)
                BendingCalcAtMaterial.GenerateEnvelope(MC.RebarSteel, MC.Concrete, ConcreteSection, SlabDesign.MaterialCodes(MC.DesignSections(0).ConcCodeIndex), 1.0, MC.GeneralInfo, False, False, 0.0)


                'If design section is fire, remove that entry and go back to original
                If IsDesignSection Then
                    ' The array is truncated back to its original upper bound, which drops the
                    ' fire copy. This has to stay after GenerateEnvelope, which still reads the
                    ' copy through ConcreteSection.RebarMatIndex.
                    ReDim Preserve MC.RebarSteel(MatIndex)
                End If


                Dim ix As Integer = st.x.GetUpperBound(0)
                ' When the last point has zero axial force but the first does not, the last point
                ' takes the first point's axial force, and its Mi takes the value of its own Mj.
                If st.Ni(ix, i) = 0.0 And st.Ni(0, i) <> 0 Then
                    st.Ni(ix, i) = st.Ni(0, i)
                    st.Mi(ix, i) = st.Mj(ix, i)
                End If



                For z = 0 To ix
                    Dim fDouble As Double = 1

                    If Design.Walls(0).Stages(i).UseWallFS = True Then
                        fDouble = Design.Walls(0).Stages(i).FS_STR_Wall
                        DesignLog.Add_SimpleEqual("Factor Of Safety for (WALL) Structural Strength LSD:", "Design Wall FOS", CStr(Math.Round(fDouble, 2)), "")
                    End If



                    Dim DesForce(0) As SlabDesign.ConcreteCheckResults
                    Dim Demand(0) As BeamLoadFunctions.BeamLoad
                    Demand(0) = P1


                    ' Values in st are per unit length. Multiplying by FlangeWidth *
                    ' MC.GeneralInfo.x gives totals for the section. For example, Mi = 50 with
                    ' FlangeWidth 1.0 and x 1.5 gives a moment of 75.
                    Demand(0).MomentX = st.Mi(z, i) * (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)
                    Demand(0).AxialForce = st.Ni(z, i) * (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)

                    ' Shear uses the larger magnitude of the two end values, so |Qi| = 20 and |Qj|
                    ' = 35 gives 35 before scaling.
                    Demand(0).ShearX = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i))) * (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)
                    Demand(0).ShearY = 0

                    ' fDouble is 1 unless the stage uses the wall factor of safety, in which case
                    ' that factor is handed to the envelope check.
                    DesForce = BendingCalcAtMaterial.GetChecks(Demand, fDouble)

                    ' Each result is divided by the same width factor used above, so capacities
                    ' are stored per unit length, like the input forces.
                    st.McapL(z, i) = Math.Abs(DesForce(0).Eccentricity) / (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)
                    st.McapR(z, i) = Math.Abs(DesForce(0).SlendernessRatio) / (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)
                    st.Pcap(z, i) = Math.Abs(DesForce(0).Pcap) / (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)


                    Dim DesignLogShear As New FormulaFormatting.FractionBuilder
                    Dim Sets As New SoilCodeDefaults.SoilCodeSet
                    ' The stage's temporary code set is loaded so that the first case's IsService
                    ' flag can select the material factor inside CalcShearCap.
                    Design.Return_TempUserCode(i, Sets)
                    Dim IsService As Boolean = Sets.Cases(0).IsService
                    Dim ShearInPlane As Boolean
                    ' The shear capacity is computed with IsLRFD False and then converted to a
                    ' per-unit-length value. Top and bottom capacities are stored as equal.
                    st.VcapBOT(z, i) = CalcShearCap(ConcreteSection, SlabDesign.MaterialCodes(Design.ConcCodeIndex), Demand(0), DesignLogShear, False, Design.ProjectInfo, IsService, ShearInPlane) / (ConcreteSection.FlangeWidth * MC.GeneralInfo.x)
                    st.VcapTOP(z, i) = st.VcapBOT(z, i)
                    ' The ratio is the larger end shear over the capacity; for example, 30 / 120
                    ' gives 0.25. A zero capacity stores 9999.9 instead, so that the point
                    ' dominates the stage maxima rather than causing a division by zero.
                    If st.VcapBOT(z, i) <> 0.0 Then
                        st.StressCheckV(z, i) = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i))) / (st.VcapBOT(z, i))
                    Else
                        st.StressCheckV(z, i) = 9999.9
                    End If


                    st.StressCheck(z, i) = DesForce(0).StressCheck

                    ' For concrete, the moment and axial checks both take the single combined
                    ' check returned by the envelope.
                    st.StressCheckM(z, i) = st.StressCheck(z, i)
                    st.StressCheckP(z, i) = st.StressCheck(z, i)

                Next



            Case 3
                Dim SteelSection As SteelBeamXml.SteelBeamSection = MC.LiningSections(st.sectionId).getSteelSection()

                Dim T As New SoilCodeDefaults.SoilCodeSet
                Design.Return_TempUserCode(i, T)
                Dim uls As Boolean = T.Cases(0).IsService

                ' Overstress settings come from the first case of the stage's temporary code set.
                ' Effective-length factors and lengths are then set to 1 for a non-sway member.
                Design.SetBeamCheckOverstress(T.Cases(0), STRcheck)
                STRcheck.Kx = 1.0
                STRcheck.Ky = 1.0
                STRcheck.Lb = 1.0
                STRcheck.IsSwayFrame = False
                Dim LengthX As Double = 1.0
                STRcheck.Lx = LengthX
                STRcheck.Ly = 1.0


                Dim ix As Integer = st.x.GetUpperBound(0)
                For z = 0 To ix

                    ' For steel, loads are taken per unit length without width scaling, and shear
                    ' again uses the larger end magnitude.
                    P1.MomentX = st.Mi(z, i)
                    P1.AxialForce = st.Ni(z, i)
                    P1.ShearX = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i)))
                    P1.ShearY = 0

                    Dim fDouble As Double = 1
                    ' The wall factor of safety scales moment, axial force and shear only when the
                    ' selected steel code record is enabled and the stage uses the wall factor.
                    If SteelCodes.CodeRecords(Design.SteelCodeIndex).IsEnabled And Design.Walls(0).Stages(i).UseWallFS = True Then
                        fDouble = Design.Walls(0).Stages(i).FS_STR_Wall
                        P1.MomentX *= fDouble
                        P1.AxialForce *= fDouble
                        P1.ShearX *= fDouble
                        DesignLog.Add_SimpleEqual("Factor Of Safety for (WALL) Structural Strength LSD:", "Design Wall FOS", CStr(Math.Round(fDouble, 2)), "")
                    End If


                    Dim DLog As New FormulaFormatting.FractionBuilder

                    ' A rotated section splits the moment by the rotation in degrees. For example,
                    ' 100 at 30° becomes 86.6 about X and 50 about Y.
                    If SteelSection.Rotation <> 0 Then
                        Dim t1 As Double = P1.MomentX
                        P1.MomentX = t1 * Math.Cos(SteelSection.Rotation * Math.PI / 180)
                        P1.MomentY = t1 * Math.Sin(SteelSection.Rotation * Math.PI / 180)
                    End If


                    Dim tt As New SteelDesignChecks.BeamChecker
                    Dim Msg As String
                    ' Analyze_SteelBeamComb writes its results into STRcheck, and the assignments
                    ' below copy those fields into st as they stand.
                    tt.Analyze_SteelBeamComb(SteelSection, P1, STRcheck, Msg, SteelCodes.CodeRecords(Design.SteelCodeIndex), Design.ProjectInfo.UnitSystem, 0, False, DesignLog, MC.GeneralInfo, Nothing)

                    st.McapL(z, i) = STRcheck.SlendernessRatio
                    st.McapR(z, i) = STRcheck.SlendernessRatio
                    st.VcapTOP(z, i) = STRcheck.Utilization
                    st.VcapBOT(z, i) = STRcheck.Utilization
                    st.Pcap(z, i) = STRcheck.Pa

                    st.StressCheck(z, i) = STRcheck.StressCheck
                    st.StressCheckM(z, i) = STRcheck.StressCheck
                    st.StressCheckV(z, i) = STRcheck.StressCheckV


                Next


            Case 5
                Dim SteelSection As SteelBeamXml.SteelBeamSection = MC.LiningSections(st.sectionId).getSteelSection()

                Dim T As New SoilCodeDefaults.SoilCodeSet
                Design.Return_TempUserCode(i, T)
                Dim uls As Boolean = T.Cases(0).IsService

                Design.SetBeamCheckOverstress(T.Cases(0), STRcheck)


                ' The lining section is assigned to a LaggedSteelRibSection. Its Srib, multiplied
                ' by MC.GeneralInfo.x, is the divisor that turns the steel results into per-unit
                ' values.
                Dim N As LaggedSteelRibSection = MC.LiningSections(st.sectionId)

                Dim CircArea As Double = N.Srib * MC.GeneralInfo.x


                ' LengthX is the length of the polyline through the (x, y) points. For example,
                ' points (0,0) and (3,4) give 5.
                Dim LengthX As Double = 0.0
                Dim ix As Integer = st.x.GetUpperBound(0)
                For z = 1 To ix
                    LengthX += Math.Sqrt((st.x(z) - st.x(z - 1)) ^ 2 + (st.y(z) - st.y(z - 1)) ^ 2)
                Next


                For z = 0 To st.x.GetUpperBound(0)
                    P1.MomentX = st.Mi(z, i)
                    P1.AxialForce = st.Ni(z, i)
                    P1.ShearX = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i)))
                    P1.ShearY = 0

                    ' Defaults are Lb = Ly = UnbracedLengthB and Lx = 2.75 * Lb.
                    ' UnbracedLengthType 0 replaces Lx with the full polyline length, and 1 takes
                    ' Ly from UnbracedLengthY. Ltotal always follows the final Lx.
                    STRcheck.Lb = N.UnbracedLengthB
                    STRcheck.Ly = N.UnbracedLengthB
                    STRcheck.Lx = STRcheck.Lb * 2.75


                    Select Case N.UnbracedLengthType
                        Case 0
                            STRcheck.Lx = LengthX
                        Case 1
                            STRcheck.Lb = N.UnbracedLengthB
                            STRcheck.Ly = N.UnbracedLengthY
                    End Select
                    STRcheck.Ltotal = STRcheck.Lx


                    Dim fDouble As Double = 1
                    If SteelCodes.CodeRecords(Design.SteelCodeIndex).IsEnabled And Design.Walls(0).Stages(i).UseWallFS = True Then
                        fDouble = Design.Walls(0).Stages(i).FS_STR_Wall
                        P1.MomentX *= fDouble
                        P1.AxialForce *= fDouble
                        P1.ShearX *= fDouble
                        DesignLog.Add_SimpleEqual("Factor Of Safety for (WALL) Structural Strength LSD:", "Design Wall FOS", CStr(Math.Round(fDouble, 2)), "")
                    End If


                    Dim DLog As New FormulaFormatting.FractionBuilder

                    If SteelSection.Rotation <> 0 Then
                        Dim t1 As Double = P1.MomentX
                        P1.MomentX = t1 * Math.Cos(SteelSection.Rotation * Math.PI / 180)
                        P1.MomentY = t1 * Math.Sin(SteelSection.Rotation * Math.PI / 180)
                    End If


                    Dim tt As New SteelDesignChecks.BeamChecker
                    Dim Msgg As String
                    tt.Analyze_SteelBeamComb(SteelSection, P1, STRcheck, Msgg, SteelCodes.CodeRecords(Design.SteelCodeIndex), Design.ProjectInfo.UnitSystem, 0, False, DesignLog, MC.GeneralInfo, Nothing)

                    ' The results are divided by CircArea and by fDouble. This returns per-unit
                    ' values and removes the factor applied to the loads, so ratios are computed
                    ' against unfactored capacity.
                    st.McapL(z, i) = STRcheck.SlendernessRatio / CircArea / fDouble
                    st.McapR(z, i) = st.McapL(z, i)
                    st.Pcap(z, i) = STRcheck.Pa / CircArea / fDouble
                    st.VcapBOT(z, i) = STRcheck.Utilization / fDouble
                    st.VcapTOP(z, i) = st.VcapBOT(z, i)
                    ' The same rule as the concrete branch applies: the larger end shear over the
                    ' capacity, with 9999.9 stored when the capacity is zero.
                    If st.VcapBOT(z, i) <> 0.0 Then
                        st.StressCheckV(z, i) = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i))) / (st.VcapBOT(z, i))
                    Else
                        st.StressCheckV(z, i) = 9999.9
                    End If


                    st.StressCheck(z, i) = STRcheck.StressCheck


                Next


            Case 6
                MC.LiningSections(st.sectionId).GetCorrugatedSheet()

                Dim Length As Double = 0.0
                Dim ix As Integer = st.x.GetUpperBound(0)
                For z = 1 To ix
                    Length += Math.Sqrt((st.x(z) - st.x(z - 1)) ^ 2 + (st.y(z) - st.y(z - 1)) ^ 2)
                Next

                Dim Wx As Double = GeometryHelpers.Array_FindMax(st.x) - GeometryHelpers.Array_FindMin(st.x)
                Dim Wy As Double = GeometryHelpers.Array_FindMax(st.y) - GeometryHelpers.Array_FindMin(st.y)


                Dim Width As Double = Math.Max(Wx, Wy)


                ' For this type, the loads and wall factor of safety are set on P1. The capacity
                ' fields are read from STRcheck's current values and divided by fDouble.
                For z = 0 To st.x.GetUpperBound(0)
                    P1.MomentX = st.Mi(z, i)
                    P1.AxialForce = st.Ni(z, i)
                    P1.ShearX = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i)))
                    P1.ShearY = 0

                    STRcheck.Lb = 1.0
                    STRcheck.Ly = 1.0
                    STRcheck.Lx = STRcheck.Lb * 2.75


                    STRcheck.Ltotal = STRcheck.Lx
                    Dim fDouble As Double = 1
                    If SteelCodes.CodeRecords(Design.SteelCodeIndex).IsEnabled And Design.Walls(0).Stages(i).UseWallFS = True Then
                        fDouble = Design.Walls(0).Stages(i).FS_STR_Wall
                        P1.MomentX *= fDouble
                        P1.AxialForce *= fDouble
                        P1.ShearX *= fDouble
                        DesignLog.Add_SimpleEqual("Factor Of Safety for (WALL) Structural Strength LSD:", "Design Wall FOS", CStr(Math.Round(fDouble, 2)), "")
                    End If

                    Dim DLog As New FormulaFormatting.FractionBuilder

                    st.McapL(z, i) = STRcheck.SlendernessRatio / fDouble
                    st.McapR(z, i) = st.McapL(z, i)
                    st.Pcap(z, i) = STRcheck.Pa / fDouble
                    st.VcapBOT(z, i) = STRcheck.Utilization / fDouble
                    st.VcapTOP(z, i) = st.VcapBOT(z, i)
                    If st.VcapBOT(z, i) <> 0.0 Then
                        st.StressCheckV(z, i) = Math.Max(Math.Abs(st.Qi(z, i)), Math.Abs(st.Qj(z, i))) / (st.VcapBOT(z, i))
                    Else
                        st.StressCheckV(z, i) = 9999.9
                    End If


                    st.StressCheck(z, i) = STRcheck.StressCheck


                Next

        End Select


        ' StressCheckMax is reset and then holds the larger of this stage's moment and axial
        ' maxima. The shear maximum is tracked separately in StressCheckMaxV and is not folded
        ' into StressCheckMax.
        st.StressCheckMax = 0.0
        For zz = 0 To st.StressCheckM.GetUpperBound(0)
            st.StressCheckMaxMST(i) = Math.Max(st.StressCheckMaxMST(i), st.StressCheckM(zz, i))
            st.StressCheckMaxPST(i) = Math.Max(st.StressCheckMaxPST(i), st.StressCheckP(zz, i))
            st.StressCheckMaxV(i) = Math.Max(st.StressCheckMaxV(i), st.StressCheckV(zz, i))

            st.StressCheckMax = Math.Max(st.StressCheckMaxMST(i), st.StressCheckMax)
            st.StressCheckMax = Math.Max(st.StressCheckMaxPST(i), st.StressCheckMax)

        Next

    End Sub

    ''' <summary>
    ''' Returns the squared ratio of fire-reduced height to original height for the section's
    ''' concrete, or 1.0 when the lining has no concrete section. For example, 400 reduced to 360
    ''' gives 0.81.
    ''' </summary>
    Public Function ReturnFireAdjustedStiffnessMultiplier(ByRef i As Integer, ByRef Design As SummaryTableBuilder.DesignSection, ByRef st As HelixPile.TunnelSegmentResults, ByRef DesignLog As FormulaFormatting.FractionBuilder, ByRef MC As CountryLookup.ProjectModel, Optional ByVal FireDuration As Double = 0.0) As Double
        Dim ConcreteSection As SectionModule.ConcreteSection = MC.LiningSections(st.sectionId).getconcreteSection()
        If ConcreteSection Is Nothing Then
            Return 1.0
        End If

        Dim fire As New ShearDesign.ShearCalculator
        Dim db As Double = 1.0
        Dim rv As Double = ConcreteSection.Height
        ConcreteSection = fire.EC2_Fire_SimplifiedReducedSectionRECT(FireDuration, ConcreteSection, Design.ProjectInfo, True, db)

        Return (ConcreteSection.Height / rv) ^ 2

    End Function




    ''' <summary>
    ''' Prepares a shear calculator for the code family and returns the concrete section's shear
    ''' capacity for the given demand. An ACI code sets 3 in LastStatus, EC2 sets 0, and any other
    ''' code leaves the Integer default of 0. The material factor comes from Return_PHI_MAT using
    ''' uls.
    ''' </summary>
    Public Function CalcShearCap(ByRef ConcSection As SectionModule.ConcreteSection, ByRef CodeSection As ConcreteCodeDefaults.ConcreteCode, ByRef Demand As BeamLoadFunctions.BeamLoad, ByRef DesignLog As FormulaFormatting.FractionBuilder, ByRef IsLRFD As Boolean, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef uls As Boolean, ByRef CalcShearInPlaneOfBending As Boolean)


        Dim Sc1 As New ShearDesign.ShearCalculator
        Dim DesianCodeIndex As Integer = CodeSection.Index

        Dim CodeType As Integer
        If CodeSection.IsACI() Then
            CodeType = 3
        ElseIf CodeSection.IsEC2() Then
            CodeType = 0
        End If
        Sc1.LastStatus = CodeType

        Sc1.BarCount3 = DesianCodeIndex


        ' CalcShearInPlaneOfBending is set to True for a GFRP section without steel beams. This
        ' method never sets it to False, so the caller's value is kept otherwise.
        If ConcSection.HasSteelBeams = False And ConcSection.UseGFRP Then
            CalcShearInPlaneOfBending = True
        End If


        'Reinforcement Layer Areas are unknown so first we need to assign them
        ConcSection.SetReinforcementLayerAreas()


        Return Sc1.ConcreteSection_ShearCapacity(ConcSection, CodeSection, DesignLog, Demand, IsLRFD, False, 0.0, False, ProjectInfo, False, CodeSettings.CodeSetting.Return_PHI_MAT(uls, True), 0.0, 0.0)

    End Function


End Module
