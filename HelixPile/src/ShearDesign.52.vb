Partial Module ShearDesign

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Wrapper that reports failure through Status instead of throwing. Status is cleared first
        ''' and set back to True only when the analysis call returns normally. Any exception is
        ''' caught and discarded, so a caller has to read Status to learn that the run failed.
        ''' </summary>
        Public Sub AnalyzeConcreteElementsForAllItems(ByRef RunShear As Boolean, ByRef RunComplete As Boolean, ByRef Status As Boolean, ByRef OutSec As FormulaFormatting.FractionBuilder, ByRef ConcMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material(), ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef SimpleStirrups As CountryLookup.ProjectModel)
            Status = False
            Try
                ' This eight-argument call resolves to the other overload because its third
                ' argument is the FractionBuilder, not a Boolean. The design code is taken from
                ' SlabDesign.MaterialCodes at index Me.BarCount3. The ByRef arguments are passed
                ' straight through, so changes the inner overload makes reach this method's
                ' caller.
                AnalyzeConcreteElementsForAllItems(RunShear, RunComplete, OutSec, SlabDesign.MaterialCodes(Me.BarCount3), ConcMat, RebarMat, In2ExcelUnitsClass, SimpleStirrups)

                ' Reached only when the call above completes without an exception.
                Status = True
            Catch ex As Exception

            End Try
        End Sub

        ' Passes the material strengths to the concrete sections and slabs, then designs the frame's beams and columns
        ' (longitudinal and shear reinforcement, detailed sections) by the code given.
        Public Sub AnalyzeConcreteElementsForAllItems(ByRef RunShear As Boolean, ByRef RunComplete As Boolean, ByRef OutSec As FormulaFormatting.FractionBuilder, ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef ConcMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material(), ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef SimpleStirrups As CountryLookup.ProjectModel)
            ' Each If(...) substitutes an empty array when the module-level array is Nothing, so
            ' the material loops simply run zero times for a missing group. Because If(...) is an
            ' expression, VB passes a temporary to the ByRef parameter, and the module fields are
            ' never reassigned here. Materials are pushed onto the items before the frame design
            ' below, so every section and slab already carries clamped material indices and
            ' strengths when it is designed.
            PassMaterialPropertiesToItems(If(SectionModule.PrimarySections, New SectionModule.ConcreteSection() {}), If(SectionModule.SecondarySections, New SectionModule.ConcreteSection() {}), If(SlabReinforcement.Slabs, New SlabReinforcement.Slab() {}), ConcMat, RebarMat)
            Calculate_Frame_EC8(RunShear, RunComplete, OutSec, ConcMat, RebarMat, In2ExcelUnitsClass, SimpleStirrups, Code)
        End Sub

        ''' <summary>
        ''' Both section arrays go through the same section routine, whatever the parameter names
        ''' suggest: the first and second parameters each receive a ConcreteSection array. The slab
        ''' array then goes through the slab routine. All three updates finish before the caller
        ''' continues.
        ''' </summary>
        Private Sub PassMaterialPropertiesToItems(ByRef RebarMaterial As SectionModule.ConcreteSection(), ByRef ConcreteMaterial As SectionModule.ConcreteSection(), ByRef SlabMaterial As SlabReinforcement.Slab(), ByRef ConcreteMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material())

            PassMaterialPropertiesToSections(RebarMaterial, ConcreteMat, RebarMat)
            PassMaterialPropertiesToSections(ConcreteMaterial, ConcreteMat, RebarMat)
            PassMaterialPropertiesToSlabSections(SlabMaterial, ConcreteMat, RebarMat)


        End Sub
        ''' <summary>
        ''' For every section, clamps its stored material indices into the bounds of the given
        ''' arrays and then copies the matching strengths onto it. Each array must hold at least one
        ''' material: an empty array gives an upper bound of -1, the index clamps to 0, and the
        ''' lookup then throws.
        ''' </summary>
        Private Sub PassMaterialPropertiesToSections(ByRef Sections As SectionModule.ConcreteSection(), ByRef ConcreteMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material())
            Dim RebarMaterial_Count As Integer = RebarMat.GetUpperBound(0)
            Dim ConcreteMaterial_Count As Integer = ConcreteMat.GetUpperBound(0)
            For Each q In Sections
                'RebarMaterial
                q.RebarMatIndex = Math.Max(Math.Min(q.RebarMatIndex, RebarMaterial_Count), 0)
                q.ConcMatIndex = Math.Max(Math.Min(q.ConcMatIndex, ConcreteMaterial_Count), 0)
                ' Strengths are read only after both indices are clamped, so these lookups stay
                ' inside the arrays whenever the arrays are non-empty.
                q.ConcreteStrength = ConcreteMat(q.ConcMatIndex).CompressiveStrength
                q.SteelYieldStrength = RebarMat(q.RebarMatIndex).BaseStrength
            Next
        End Sub
        ''' <summary>
        ''' Same clamping and copying as the section routine, but applied to slabs. The rebar
        ''' strength lands in SteelYield here rather than in SteelYieldStrength.
        ''' </summary>
        Private Sub PassMaterialPropertiesToSlabSections(ByRef SlabSections As SlabReinforcement.Slab(), ByRef ConcreteMat As MaterialRoutines.Material(), ByRef RebarMat As MaterialRoutines.Material())
            Dim RebarMaterial_Count As Integer = RebarMat.GetUpperBound(0)
            Dim ConcreteMaterial_Count As Integer = ConcreteMat.GetUpperBound(0)
            For Each q In SlabSections
                'RebarMaterial
                q.RebarMatIndex = Math.Max(Math.Min(q.RebarMatIndex, RebarMaterial_Count), 0)
                q.ConcMatIndex = Math.Max(Math.Min(q.ConcMatIndex, ConcreteMaterial_Count), 0)
                q.ConcreteStrength = ConcreteMat(q.ConcMatIndex).CompressiveStrength
                q.SteelYield = RebarMat(q.RebarMatIndex).BaseStrength
            Next
        End Sub

        ''' <summary>
        ''' Returns a section's shear capacity by dispatching on section kind and then on design
        ''' code. Sections with steel beams take the composite path. Otherwise GFRP sections
        ''' override the code choice, and the code flags are tried in the order ACI, EC2, AS3600,
        ''' CSA, IS456. The result is assigned to the function name, so a code that matches none of
        ''' the flags falls through and returns the Double default of 0. CapacityStress is forwarded
        ''' only on the GFRP path.
        ''' </summary>
        Public Function ConcreteSection_ConcreteShearStrengthStress(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                      ByRef Section_Forces As BeamLoadFunctions.BeamLoad, ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                      ByRef OutMessage As Double, ByVal Redesign As Boolean, ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean, ByRef CapacityStress As Double,
                                                      Optional ByRef Mpls As Double = 0, Optional ByRef Mpl As Double = 0) As Double
            If Sec.HasSteelBeams = False Then

                ' The GFRP check comes before any code flag, so a GFRP section never reaches the
                ' code-specific routines. Its material is looked up by Sec.GFRPmatIndex in the
                ' project's GFRP material list.
                If Sec.UseGFRP Then

                    Return GFRP_LRFD_ShearCapacity(Sec, CountryLookup.Project3D.GFRP_Materials(Sec.GFRPmatIndex), CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, False, False, CapacityStress)
                Else
                    If CodeType.IsACI Then
                        ConcreteSection_ConcreteShearStrengthStress = ACI_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)

                    ElseIf CodeType.IsEC2 Then

                        ' The EC2 routine receives only the axial force from Section_Forces. Shear
                        ' and moment components play no part in this branch.
                        ConcreteSection_ConcreteShearStrengthStress = EC2_Column_Shear_Capacity(Sec, isCircular, In2ExcelUnitsClass, CodeType, ForSav, HasDesignMoment, Section_Forces.AxialForce) 'not 100% sure this is correct !!!!!!!

                    ElseIf CodeType.IsAS3600 Or CodeType.IsAS3600_2018 Then

                        ConcreteSection_ConcreteShearStrengthStress = AS_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                                           HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)

                    ElseIf CodeType.IsCSA Then

                        ConcreteSection_ConcreteShearStrengthStress = CSA_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                           HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, Sec.HasFlangeLayer)
                    ElseIf CodeType.IsIS456 Then
                        ConcreteSection_ConcreteShearStrengthStress = IS456_2000_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
                    End If
                End If

            Else 'actually we must have allways CheckCompositeManual=true

                ' Composite sections pass the caller's Mpls and Mpl on to the base composite
                ' routine. That routine uses them to decide between interaction and steel-only
                ' capacity.
                ConcreteSection_ConcreteShearStrengthStress = CompositeShearCapacityEC4BASE(Sec, CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, Mpls, Mpl)

            End If
        End Function
        ''' <summary>
        ''' Same dispatch as ConcreteSection_ConcreteShearStrengthStress, except that each branch
        ''' returns directly. A code that matches no flag therefore reaches the final Return at the
        ''' end instead of leaving the function's default value.
        ''' </summary>
        Public Function ConcreteSection_ShearCapacity(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode,
                                                        ByRef ForSav As FormulaFormatting.FractionBuilder, ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                        ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                        ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                        ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef isCircular As Boolean, ByRef CapacityStress As Double,
                                                        Optional ByRef Mpls As Double = 0,
                                                        Optional ByRef Mpl As Double = 0) As Double

            If Sec.HasSteelBeams = False Then 'DO NOT ADD AN OPTION FOR FORCED 3 (Moment 3 capacity)

                If Sec.UseGFRP Then 'overwrite code
                    Return GFRP_LRFD_ShearCapacity(Sec, CountryLookup.Project3D.GFRP_Materials(Sec.GFRPmatIndex), CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, False, False, CapacityStress)
                Else 'overwrite code

                    If CodeType.IsACI Then
                        Return ACI_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                     HasDesignMoment, HasDesignMomentMajor,
                                                     OutMessage, Redesign, In2ExcelUnitsClass, isCircular)

                    ElseIf CodeType.IsEC2 Then
                        Return EC2_Column_Shear_Capacity(Sec, isCircular, In2ExcelUnitsClass, CodeType, ForSav, HasDesignMoment, Section_Forces.AxialForce) 'not 100% sure this is correct !!!!!!!


                    ElseIf CodeType.IsAS3600 Or CodeType.IsAS3600_2018 Then

                        Return AS_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                       HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)

                    ElseIf CodeType.IsCSA Then

                        Return CSA_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                           HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, Sec.HasFlangeLayer)

                    ElseIf CodeType.IsIS456 Then '\\change 2019  '\\change 2021

                        Return IS456_2000_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                       HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
                    End If
                End If
            Else 'actually we must have allways CheckCompositeManual=true
                Return CompositeShearCapacityEC4BASE(Sec, CodeType, ForSav,
                                                     Section_Forces, HasDesignMoment,
                                                     HasDesignMomentMajor, OutMessage, Redesign,
                                                     In2ExcelUnitsClass, isCircular, Mpls, Mpl)
            End If

            ' Reached only when the section is not composite, not GFRP, and its code matches none
            ' of the five flags. False converts to 0 as a Double.
            Return False
        End Function

        ''' <summary>
        ''' Returns only the concrete contribution to shear, chosen by code flag. Unlike the
        ''' capacity dispatchers, it does not check for steel beams or GFRP. For a code outside the
        ''' five flags it returns 0.
        ''' </summary>
        Public Function ConcreteSection_vc(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                        ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                        ByRef HasDesignMoment As Boolean,
                                                        ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef isCircular As Boolean, ByRef vc_stress As Double) As Double

            ' Declared without a value, so the False default is what the AS3600, CSA and IS456
            ' routines receive.
            Dim IsEnglish As Boolean
            If CodeType.IsACI Then
                ' The ACI concrete term is computed with the literal False in the English-units
                ' position rather than the IsEnglish local.
                Return ComputeConcreteShearStrength(Sec, CodeType, ForSav, False, In2ExcelUnitsClass, Section_Forces)


            ElseIf CodeType.IsEC2 Then
                Return EC2_vc(Sec, isCircular, In2ExcelUnitsClass, CodeType, ForSav, HasDesignMoment, Section_Forces.AxialForce) 'not 100% sure this is correct !!!!!!!

            ElseIf CodeType.IsAS3600 Or CodeType.IsAS3600_2018 Then
                ' The AS3600 concrete term uses MomentX and the absolute value of ShearX only.
                ' ShearY is ignored in this branch.
                Return ShearConcreteCapacity(Sec, CodeType, Section_Forces.AxialForce, Section_Forces.MomentX, ForSav, IsEnglish, In2ExcelUnitsClass, Math.Abs(Section_Forces.ShearX), isCircular)

            ElseIf CodeType.IsCSA Then
                Return CsaConcreteShearCapacity(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces)

            ElseIf CodeType.IsIS456 Then
                Return ConcreteShearCapacity(Sec, In2ExcelUnitsClass.UnitSystem, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass, isCircular, IsEnglish)

            End If
            Return 0
        End Function

        ''' <summary>
        ''' Adds a concrete shear term and the steel-beam shear term, with no moment interaction.
        ''' Each step writes a labelled line into ForSav, and every logged value is rounded to the
        ''' digit count the unit settings give.
        ''' </summary>
        Public Function CompositeShearCapacityByAddition(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                      ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                      ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                      ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                      ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean)
            Dim ConcretePart As Double
            ' Only ACI, EC2 and AS3600 set the concrete part. For CSA, IS456 or any other code,
            ' ConcretePart keeps its default of 0, and the result is the steel part alone.
            If CodeType.IsACI Then
                ConcretePart = ACI_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)

            ElseIf CodeType.IsEC2 Then
                ConcretePart = EC2_Column_Shear_Capacity(Sec, isCircular, In2ExcelUnitsClass, CodeType, ForSav, HasDesignMoment, Section_Forces.AxialForce) 'not 100% sure this is correct !!!!!!!

            ElseIf CodeType.IsAS3600 Or CodeType.IsAS3600_2018 Then

                ConcretePart = AS_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                   HasDesignMoment, HasDesignMomentMajor,
                                                   OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
            End If


            ' The steel shear value comes from the resource table and is logged before use. It is
            ' then passed ByRef into the steel routine.
            Dim CapacityByAddtition = BinaryResources.GetDouble(111)
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 62138) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62022), Math.Round(CapacityByAddtition, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60025))
            ' The steel capacity is summed over all steel beams in the section, each projected
            ' onto the section angle Sec.Theta.
            Dim SteelPart As Double = SteelBeam_ShearCaps(Sec, In2ExcelUnitsClass, CapacityByAddtition, Sec.Theta)
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 58117), TextDecoder.Decode("", 62764), Math.Round(SteelPart, In2ExcelUnitsClass.Style), In2ExcelUnitsClass.Material)
            ' The concrete variable is reused as the running total, so from here on it holds
            ' concrete plus steel.
            ConcretePart += SteelPart
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 62953), TextDecoder.Decode("", 60393), Math.Round(ConcretePart, In2ExcelUnitsClass.Style), In2ExcelUnitsClass.Material)

            Return ConcretePart

        End Function


        ''' <summary>
        ''' Composite shear capacity that computes the two plastic moment values on demand. When
        ''' Mpls and Mpl both equal the resource sentinel, two section-analysis passes produce them.
        ''' Because they are ByRef, the caller keeps the results, and a later call with those values
        ''' skips the analysis. Either way, the work then goes to the base composite routine.
        ''' </summary>
        Public Function CompositeShearCapacityEC4(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                      ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                      ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                      ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                      ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean,
                                                      ByRef Mpls As Double, ByRef Mpl As Double,
                                                      ByRef ConcreteMaterial As MaterialRoutines.Material(), ByRef RebarMaterial As MaterialRoutines.Material(), ByRef SimpleStirrups As CountryLookup.ProjectModel) As Double

            Dim M2, M3 As Single
            If Mpls = BinaryResources.GetDouble(8) And Mpl = BinaryResources.GetDouble(8) Then
                ' The material reduction factor is fetched once and shared by both envelope
                ' passes.
                Dim phi_MAT As Double = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
                Dim Axis_Forces1 = New SectionAnalysis.SectionState

                ' The section state is built from the section, materials and stirrup model before
                ' any envelope can be generated. The envelope and moment steps below depend on
                ' this order.
                Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                    True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)
                Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                              phi_MAT, In2ExcelUnitsClass, False, False, BinaryResources.GetDouble(8))
                Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
                ' Taking the smaller absolute moment about the two axes makes the weaker axis
                ' govern. For example, M2 = -120 and M3 = 80 give Mpl = 80.
                Mpl = Math.Min(Math.Abs(M2), Math.Abs(M3))

                ' The state is rebuilt with identical arguments, so the second envelope starts
                ' from the same input as the first. That pass differs only in its seventh
                ' GenerateEnvelope argument, True instead of False.
                Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                    True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)
                Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                              phi_MAT, In2ExcelUnitsClass, True, False, BinaryResources.GetDouble(8))
                Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
                ' The True pass feeds Mpls. Both values are now set, so a repeated call with these
                ' outputs takes the shortcut at the If above.
                Mpls = Math.Min(Math.Abs(M2), Math.Abs(M3))
            End If
            ' Mpl and Mpls are passed in the base routine's own parameter order.
            Return CompositeShearCapacityEC4BASE(Sec, CodeType, ForSav, Section_Forces, HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, Mpl, Mpls)

        End Function

        ''' <summary>
        ''' Always runs both section-analysis passes and overwrites Mpl and Mpls, with no sentinel
        ''' check. Both passes use False as the seventh envelope argument. The Mpl pass uses the
        ''' caller's phi_MAT, while the Mpls pass uses a factor taken from the resource table
        ''' instead.
        ''' </summary>
        Public Sub CompositeSectionSetMplMpls(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                              ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                              ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                              ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                              ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean,
                                              ByRef Mpl As Double, ByRef Mpls As Double, ByRef phi_MAT As Double,
                                              ByRef ConcreteMaterial As MaterialRoutines.Material(), ByRef RebarMaterial As MaterialRoutines.Material(), ByRef SimpleStirrups As CountryLookup.ProjectModel)
            Dim Axis_Forces1 = New SectionAnalysis.SectionState
            ' The moments are held as Single, so the results are rounded to single precision
            ' before they are stored in the Double outputs.
            Dim M2, M3, MplValue, MplsValue As Single

            Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)
            Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                          phi_MAT, In2ExcelUnitsClass, False, False, BinaryResources.GetDouble(8))
            Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
            MplValue = Math.Min(Math.Abs(M2), Math.Abs(M3))

            Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)
            ' Only the factor argument differs from the first pass, so any difference between
            ' MplValue and MplsValue comes from that factor alone.
            Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                          BinaryResources.GetDouble(3), In2ExcelUnitsClass, False, False, BinaryResources.GetDouble(8))
            Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
            MplsValue = Math.Min(Math.Abs(M2), Math.Abs(M3))

            ' The outputs are assigned only after both passes finish. If either pass throws, the
            ' caller's Mpl and Mpls stay unchanged.
            Mpl = MplValue
            Mpls = MplsValue
        End Sub

        ''' <summary>
        ''' Shared variant that needs no instance. It computes both plastic moments with the
        ''' material factor from the code settings. Here the pass with False as the seventh envelope
        ''' argument feeds Mpls, and the pass with True feeds Mpl.
        ''' </summary>
        Public Shared Sub GetMplsMpl(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef Mpls As Double, ByRef Mpl As Double,
                                                       ByRef ConcreteMaterial As MaterialRoutines.Material(), ByRef RebarMaterial As MaterialRoutines.Material(), ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef SimpleStirrups As CountryLookup.ProjectModel)
            Dim Axis_Forces1 = New SectionAnalysis.SectionState
            ' These are Double here, so unlike the instance variant the moments are not narrowed
            ' to Single.
            Dim M2, M3 As Double
            Dim phi_MAT As Double = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)

            Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)

            Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                          phi_MAT, In2ExcelUnitsClass, False, False, BinaryResources.GetDouble(8))
            Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
            ' The weaker of the two axis capacities is taken in absolute value, as in the other
            ' moment routines.
            Mpls = Math.Min(Math.Abs(M2), Math.Abs(M3))

            Axis_Forces1.SetFromConcreteSection(Sec, BinaryResources.GetDouble(8), True, True, True, 0,
                                                True, BinaryResources.GetInt(3), RebarMaterial, ConcreteMaterial, In2ExcelUnitsClass, SimpleStirrups)

            Axis_Forces1.GenerateEnvelope(ConcreteMaterial, RebarMaterial, Sec, CodeType,
                                          phi_MAT, In2ExcelUnitsClass, True, False, BinaryResources.GetDouble(8))
            Axis_Forces1.DetermineAllowableMomentsFromEnvelope(M2, M3, BinaryResources.GetDouble(8), True)
            Mpl = Math.Min(Math.Abs(M2), Math.Abs(M3))
        End Sub


        ''' <summary>
        ''' Composite shear capacity by EC4 interaction. A concrete capacity is chosen by code flag,
        ''' and the steel-beam shear is then computed and logged. When both plastic moment values
        ''' differ from the resource sentinel, the two are combined using the Mpl/Mpls ratio.
        ''' Otherwise only the steel part is returned.
        ''' </summary>
        Public Function CompositeShearCapacityEC4BASE(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                      ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                      ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                      ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                      ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean, ByRef Mpl As Double, ByRef Mpls As Double) As Double

            Dim ConcreteCapacity As Double

            ' Unlike the additive routine, this one also covers IS456 and CSA. For a code outside
            ' these five flags, ConcreteCapacity stays 0.
            If CodeType.IsACI Then
                ConcreteCapacity = ACI_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                   HasDesignMoment, HasDesignMomentMajor,
                                                   OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
            ElseIf CodeType.IsEC2 Then
                ConcreteCapacity = EC2_Column_Shear_Capacity(Sec, isCircular, In2ExcelUnitsClass, CodeType, ForSav, HasDesignMoment, Section_Forces.AxialForce) 'not 100% sure this is correct !!!!!!!

            ElseIf CodeType.IsAS3600 Or CodeType.IsAS3600_2018 Then
                ConcreteCapacity = AS_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                                   HasDesignMoment, HasDesignMomentMajor,
                                                   OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
            ElseIf CodeType.IsIS456 Then
                ConcreteCapacity = IS456_2000_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                       HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular)
            ElseIf CodeType.IsCSA Then
                ConcreteCapacity = CSA_BeamShearCapacity(Sec, CodeType, ForSav, Section_Forces,
                                       HasDesignMoment, HasDesignMomentMajor, OutMessage, Redesign, In2ExcelUnitsClass, isCircular, Sec.HasFlangeLayer)
            End If

            ' The steel shear input comes from the resource table and is logged before the steel
            ' routine uses it.
            Dim SteelBeam_Vn As Double = BinaryResources.GetDouble(111)
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 58209) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63640), Math.Round(SteelBeam_Vn, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57927))
            ' The steel shear is summed over every steel beam and projected onto Sec.Theta. It
            ' serves both as the lower bound and as the base of the interaction below.
            Dim SteelPart As Double = SteelBeam_ShearCaps(Sec, In2ExcelUnitsClass, SteelBeam_Vn, Sec.Theta)
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 60075), TextDecoder.Decode("", 63490), Math.Round(SteelPart, In2ExcelUnitsClass.Style), In2ExcelUnitsClass.Material)

            Dim CapacityByAddtition = SteelPart
            Dim ConcretePart As Double
            ' Both sentinel comparisons are evaluated, since And does not short-circuit.
            ' Interaction is used only when neither moment still holds the sentinel, which also
            ' keeps Mpl and Mpls out of the divisions when they were never computed.
            If (Mpl = BinaryResources.GetDouble(8)) = False And (Mpls = BinaryResources.GetDouble(8)) = False Then
                ' The interaction result is the larger of the steel part and the smaller of two
                ' candidates: the steel part scaled by Mpl/Mpls, and the concrete capacity scaled
                ' by a term built from Mpls/Mpl. For example, steel part 100, Mpl 300 and Mpls 200
                ' give a first candidate of 150. A concrete term of 130 then yields 130, while a
                ' concrete term of 90 yields the floor of 100.
                ConcretePart = Math.Max(CapacityByAddtition, Math.Min(CapacityByAddtition * Mpl / Mpls, ConcreteCapacity * (BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Mpls / Mpl))))
            Else
                ' This early return skips the final ForSav line, so the steel-only case logs no
                ' combined result.
                Return CapacityByAddtition
            End If

            ' Only the interaction result is logged here. The steel-only branch returned before
            ' reaching this line.
            ForSav.Add_SimpleEqual(TextDecoder.Decode("", 60411), TextDecoder.Decode("", 58442), Math.Round(ConcretePart, In2ExcelUnitsClass.Style), In2ExcelUnitsClass.Material)
            Return ConcretePart
        End Function

        ''' <summary>
        ''' Sums the shear capacity of every steel beam in a composite section, projected onto the
        ''' direction Theta. It returns 0 when the section has no steel beams or its list is
        ''' Nothing.
        ''' </summary>
        Public Function SteelBeam_ShearCaps(ByRef Sec As SectionModule.ConcreteSection, ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef SteelBeam_Vn As Double, ByRef Theta As Double) As Double
            ' False converts to 0, so the sum starts from 0.
            Dim ret As Double = False
            If Sec.HasSteelBeams Then
                If Sec.SteelBeams Is Nothing = False Then
                    Dim In2ExcelUnitsClass_Loc As SteelBeamXml.BeamCheckData
                    Dim Vn_i_tmp As New SteelDesignChecks.BeamChecker

                    'V3n
                    For ic = 0 To Sec.SteelBeams.Count - 1
                        ' One checker instance is reused for all beams. Each call fills the local
                        ' check data from the beam's steel section and yield strength, using the
                        ' same SteelBeam_Vn passed ByRef.
                        Vn_i_tmp.SteelBeam_SetGeneralShearCaps(In2ExcelUnitsClass_Loc, Sec.SteelBeams(ic).SteelSection, SteelBeam_Vn, Sec.SteelBeams(ic).SteelSection.Fy, In2ExcelUnitsClass)

                        ' The beam's stored rotation is scaled by a resource ratio and then
                        ' measured relative to Theta, so Rot is the beam's angle to the shear
                        ' direction.
                        Dim Rot As Double = (Sec.SteelBeams(ic).SteelSection.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Theta
                        ' The two results stored in Utilization and Deflection are weighted by the
                        ' cosine and sine of Rot. Each product is taken in absolute value so that
                        ' beams at different angles never cancel. At Rot = 0 a beam adds just
                        ' |Utilization|, and where the cosine is 0 it adds just |Deflection|.
                        ret += Math.Abs(In2ExcelUnitsClass_Loc.Utilization * Math.Cos(Rot)) + Math.Abs(In2ExcelUnitsClass_Loc.Deflection * Math.Sin(Rot))

                    Next
                End If
            End If
            Return ret
        End Function
        ''' <summary>
        ''' Adds the local check data's SlendernessRatio once per steel beam. It returns 0 when the
        ''' section has no steel beams or its list is Nothing.
        ''' </summary>
        Public Function SteelBeam_MomentCaps(ByRef Sec As SectionModule.ConcreteSection, ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef Theta3 As Double) As Double
            Dim ret As Double = False
            If Sec.HasSteelBeams Then
                If Sec.SteelBeams Is Nothing = False Then
                    Dim In2ExcelUnitsClass_Loc As SteelBeamXml.BeamCheckData
                    For ic = 0 To Sec.SteelBeams.Count - 1
                        ret += In2ExcelUnitsClass_Loc.SlendernessRatio
                    Next
                End If
            End If
            Return ret
        End Function

        Public Function AS_BeamShearCapacity(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                       ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                       ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                       ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                       ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean) As Double

            Dim Msg As String
            Dim IsEnglish As Boolean
            ' The two shear components are combined under a square root into one design shear,
            ' using an exponent from the resource table. This combined value feeds the rectangular
            ' branches only.
            Dim Vu As Double = Math.Sqrt((Section_Forces.ShearX ^ BinaryResources.GetDouble(DepthDivisor)) + (Section_Forces.ShearY ^ BinaryResources.GetDouble(DepthDivisor)))

            ' Section types outside 0, 1, 2 and 4 match no Case, and the function then returns its
            ' Double default of 0.
            Select Case Sec.Type
                Case 0
                    ' Both arms make the same call and pass isCircular through, so for type 0 the
                    ' flag reaches the rectangular routine unchanged.
                    If isCircular Then
                        Return AS_Vcap_Rect(Sec, CodeType, Section_Forces.AxialForce, Section_Forces.MomentX, ForSav, IsEnglish, In2ExcelUnitsClass, Vu, isCircular)
                    Else
                        Return AS_Vcap_Rect(Sec, CodeType, Section_Forces.AxialForce, Section_Forces.MomentX, ForSav, IsEnglish, In2ExcelUnitsClass, Vu, isCircular)
                    End If
                ' Types 1 and 2 always go through the rectangular routine with the circular flag
                ' forced to False.
                Case 1, 2 'HSS
                    Return AS_Vcap_Rect(Sec, CodeType, Section_Forces.AxialForce, Section_Forces.MomentX, ForSav, IsEnglish, In2ExcelUnitsClass, Vu, False)
                Case 4 'Circular
                    ' The circular-column routine takes ShearX and MomentX directly instead of the
                    ' combined Vu. It also receives the spiral flag and the redesign inputs.
                    Return AS_Vu_CIRCOL(Sec, Section_Forces.MomentX, Section_Forces.ShearX, Sec.IsSpiral, HasDesignMomentMajor, Msg, In2ExcelUnitsClass.UnitSystem, OutMessage, Redesign, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass)
            End Select
        End Function

        ''' <summary>
        ''' Picks the ACI-family shear capacity routine by section type and then by code index. The
        ''' code indices are read from the resource table and compared in Case order. A section type
        ''' that matches no Case returns the Double default of 0.
        ''' </summary>
        Public Function ACI_BeamShearCapacity(ByRef Sec As SectionModule.ConcreteSection, ByRef CodeType As ConcreteCodeDefaults.ConcreteCode, ByRef ForSav As FormulaFormatting.FractionBuilder,
                                                   ByRef Section_Forces As BeamLoadFunctions.BeamLoad,
                                                   ByRef HasDesignMoment As Boolean, ByRef HasDesignMomentMajor As Boolean,
                                                   ByRef OutMessage As Double, ByVal Redesign As Boolean,
                                                   ByRef In2ExcelUnitsClass As ProjectInfoHelper.ProjectInfo2, ByRef isCircular As Boolean) As Double
            Dim Msg As String
            Dim IsEnglish As Boolean
            Select Case Sec.Type
                Case 0
                    ' For type 0, the circular flag decides whether a code index outside the two
                    ' listed ones falls back to the slab routine. That routine receives no section
                    ' forces.
                    If isCircular Then
                        Select Case CodeType.Index
                            ' Both listed indices share the _19 rectangular routine. Here
                            ' isCircular is passed through, and it is True in this arm.
                            Case BinaryResources.GetInt(71), BinaryResources.GetInt(76)
                                Return ACI_Vcap_Rect_19(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces, isCircular)

                            Case Else
                                Return ACI_Vcap_Rect_Slab(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass)
                        End Select
                    Else
                        ' Non-circular type 0 sections follow exactly the same choice as types 1
                        ' and 2 below: the _19 routine for the two listed indices, and the plain
                        ' rectangular routine otherwise, both with the circular flag False.
                        Select Case CodeType.Index
                            Case BinaryResources.GetInt(71), BinaryResources.GetInt(76)
                                Return ACI_Vcap_Rect_19(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces, False)

                            Case Else
                                Return ACI_Vcap_Rect(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces, False)
                        End Select
                    End If

                Case 1, 2
                    Select Case CodeType.Index
                        Case BinaryResources.GetInt(71), BinaryResources.GetInt(76)
                            Return ACI_Vcap_Rect_19(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces, False)

                        Case Else
                            Return ACI_Vcap_Rect(Sec, CodeType, ForSav, IsEnglish, In2ExcelUnitsClass, Section_Forces, False)
                    End Select
                Case 4

                    ' Type 4 separates three indices. The index that shares the _19 routine in the
                    ' rectangular cases goes to an AREMA routine here. Any other index falls
                    ' through to the plain ACI circular routine.
                    Select Case CodeType.Index
                        Case BinaryResources.GetInt(71)
                            Return ACI_Vu_CIRCOL_19(Sec, Section_Forces.MomentX, Section_Forces.ShearX, Sec.IsSpiral, HasDesignMomentMajor, Msg,
                                                  In2ExcelUnitsClass.UnitSystem, OutMessage, Redesign, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass)

                        Case BinaryResources.GetInt(73)
                            Return AREMA_2015_Vu_CIRCOL(Sec, Section_Forces.MomentX, Section_Forces.ShearX, Sec.IsSpiral, HasDesignMomentMajor, Msg,
                                                  In2ExcelUnitsClass.UnitSystem, OutMessage, Redesign, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass)
                        Case BinaryResources.GetInt(76)
                            Return AREMA_2021_Vu_CIRCOL(Sec, Section_Forces.MomentX, Section_Forces.ShearX, Sec.IsSpiral, HasDesignMomentMajor, Msg,
                                                  In2ExcelUnitsClass.UnitSystem, OutMessage, Redesign, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass)
                        Case Else
                            ' Every type 4 routine gets the same argument list: MomentX, ShearX,
                            ' spiral flag, redesign inputs, axial force and unit settings.
                            Return ACI_Vu_CIRCOL(Sec, Section_Forces.MomentX, Section_Forces.ShearX, Sec.IsSpiral, HasDesignMomentMajor, Msg,
                                                  In2ExcelUnitsClass.UnitSystem, OutMessage, Redesign, CodeType, Section_Forces.AxialForce, HasDesignMoment, ForSav, In2ExcelUnitsClass)
                    End Select

            End Select
        End Function

    End Class

End Module
