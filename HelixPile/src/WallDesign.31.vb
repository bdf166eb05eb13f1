Partial Friend Module WallDesign


    Partial Public Class UserPlate

        ''' <summary>
        ''' Writes one element named GENNAME, with the given id as its "id" attribute and one child
        ''' element per plate property. The child tag names are the same ones ReadXML matches, so a
        ''' plate written here can be read back. Each numeric property goes through VB's implicit
        ''' conversion to String before it is written.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "Plate3Dproperties")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("id", ID)

            ' Child order does not matter to ReadXML, because it dispatches on each tag name and
            ' not on position.
            w.WriteElementString("d", Depth)
            w.WriteElementString("gamma", gamma)
            w.WriteElementString("E1", ElasticModulus1)
            w.WriteElementString("E2", ElasticModulus2)
            w.WriteElementString("G12", ShearModulus12)
            w.WriteElementString("G13", ShearModulus13)
            w.WriteElementString("G23", ShearModulus23)
            w.WriteElementString("v12", PoissonRatio12)
            w.WriteElementString("v", PoissonRatio)
            w.WriteElementString("A1", Area1)
            w.WriteElementString("A2", Area2)
            w.WriteElementString("A12", Area12)
            w.WriteElementString("A13", Area13)
            w.WriteElementString("A23", Area23)
            w.WriteElementString("I1", Inertia1)
            w.WriteElementString("I2", Inertia2)
            w.WriteElementString("I12", Inertia12)

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Expects the child nodes of an element written by WriteToXML and assigns each recognised
        ''' tag's InnerText to its property through implicit conversion. Unknown tags are skipped,
        ''' and a tag that is absent leaves the property's current value unchanged. If a tag
        ''' repeats, the last one wins. The id attribute is not read here.
        ''' </summary>
        Public Sub ReadXML(ByRef ls As Xml.XmlNodeList)

            For Each n As Xml.XmlNode In ls
                Select Case n.LocalName
                    Case "d" : Depth = n.InnerText
                    Case "gamma" : gamma = n.InnerText
                    Case "E1" : ElasticModulus1 = n.InnerText
                    Case "E2" : ElasticModulus2 = n.InnerText
                    Case "G12" : ShearModulus12 = n.InnerText
                    Case "G13" : ShearModulus13 = n.InnerText
                    Case "G23" : ShearModulus23 = n.InnerText
                    Case "v12" : PoissonRatio12 = n.InnerText
                    Case "v" : PoissonRatio = n.InnerText
                    Case "A1" : Area1 = n.InnerText
                    Case "A2" : Area2 = n.InnerText
                    Case "A12" : Area12 = n.InnerText
                    Case "A13" : Area13 = n.InnerText
                    Case "A23" : Area23 = n.InnerText
                    Case "I1" : Inertia1 = n.InnerText
                    Case "I2" : Inertia2 = n.InnerText
                    Case "I12" : Inertia12 = n.InnerText
                End Select
            Next
        End Sub

    End Class


    ''' <summary>
    ''' Builds UserPlate property sets for 3D plate elements from a wall section, a lagging, a
    ''' thickness with a material, or a lining section. The shared helpers at the end supply the
    ''' equivalent-modulus and shear-modulus formulas that every builder reuses.
    ''' </summary>
    Public Class PlateGenerator
        ' Wall.LagType: 0 timber, 1 concrete, 2 steel lagging (as the lagging export reads it).
        Private Enum LagSectionTypeEnum
            Timber = 0
            Concrete = 1
            Steel = 2
        End Enum


        ''' <summary>
        ''' Depth is the section width, and E1 is chosen so that a solid plate of that depth bends
        ''' like the wall. FEM3DMODE 0 derives the second-direction properties from the wall type, 1
        ''' takes them from user ratios on the section, and 2 replaces the whole plate with the
        ''' section's stored USERPLATE. Any other mode returns only the base properties, with no
        ''' shear moduli set.
        ''' </summary>
        Public Shared Function GeneratePlate3DfromWallSection(ByRef section As Wall, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel, ByRef label As String) As UserPlate
            Dim plate As New UserPlate
            plate.Depth = section.Width
            Dim modulus, thickness, concreteModulus, inertia, materialModulus, linearWeight As Double
            Dim materialName, thicknessNote As String
            SlopeStability.WINPARA_SetDefaultWallMaterial(section, 1, materialName, materialModulus, project.Concrete, project.Steel, True, project.StructuralMaterials, project.RebarSteel)
            modulus = materialModulus
            ' The thickness is computed before modulus is unit-scaled on the next line, so
            ' PAR_GEN_WALL_TH receives the unscaled material modulus.
            thickness = SlopeStability.PAR_GEN_WALL_TH(section, modulus, units.UnitSystem, units, label, thicknessNote, True, 1, Nothing, project, True)
            concreteModulus = project.Concrete(section.ConcMatIndex).ElasticModulus
            ' The single-line If applies both colon-joined statements to each branch, so both
            ' moduli always get the same factor. Their ratio, used for wall type 2, therefore does
            ' not depend on the unit system.
            If units.UnitSystem = SegmentalJointTools.eUnitSystem.IMP Then modulus *= BinaryResources.GetDouble(305) : concreteModulus *= BinaryResources.GetDouble(305) Else modulus *= units.Width : concreteModulus *= units.Width
            ' This is the inertia of the real thickness and is used only to derive E1; the inertia
            ' is then overwritten with the plate depth's own value. For example, thickness 0.5,
            ' Depth 1.0 and modulus 30000 give E1 = 30000 * 0.125 = 3750.
            inertia = thickness ^ 3 / 12.0#
            plate.ElasticModulus1 = ReturnEquivalentE(modulus, inertia, plate.Depth)
            ' Inertia1 belongs to the full plate depth. Combined with the reduced E1, it
            ' reproduces the wall's bending stiffness modulus * thickness^3 / 12.
            inertia = plate.Depth ^ 3 / 12.0#
            linearWeight = SeismicCalculations.EquilibriumSolver.Calculate_WallLinearWeight(section, units, project.Steel, project.Concrete, project.RebarSteel, project.StructuralMaterials)
            plate.gamma = linearWeight / plate.Depth 'per area
            ' Scaling by modulus/E1 keeps E1 * Area1 equal to modulus * axial area, so axial
            ' stiffness is preserved. For example, an axial area of 0.05 with modulus 30000 and E1
            ' 3750 gives Area1 = 0.4.
            plate.Area1 = WallAxialArea(section, units, project.Steel, project.Concrete, project.RebarSteel, project.RebarSteel) * modulus / plate.ElasticModulus1
            plate.PoissonRatio12 = BinaryResources.GetDouble(8)
            plate.PoissonRatio = BinaryResources.GetDouble(286)
            plate.Inertia1 = inertia
            ' These default divisors serve wall types 1 and 8 to 12. Case 12 resets three of them
            ' to 1 before it uses them. Wall types 0 and 3 read resource 88 directly, the same
            ' value i2Divisor holds.
            Dim i2Divisor, i12Divisor, a13Divisor, a23Divisor, sheetI12Divisor, sheetShearDivisor As Double

            i2Divisor = BinaryResources.GetDouble(88)
            i12Divisor = BinaryResources.GetDouble(195)
            a13Divisor = 6.0#
            a23Divisor = BinaryResources.GetDouble(97)
            sheetI12Divisor = BinaryResources.GetDouble(85)
            sheetShearDivisor = 3.0#
            Select Case section.FEM3DMODE
                Case 0
                    ' Each wall type reduces Inertia1 and Area1 by its own ratios. A WallType
                    ' without a case here leaves the second-direction properties as they were
                    ' before the common scaling below.
                    Select Case section.WallType
                        Case 0
                            ' For wall type 0, Inertia12 follows the reduced Inertia2, and Area12
                            ' and Area23 are not set in this branch.
                            plate.Inertia2 = plate.Inertia1 / BinaryResources.GetDouble(88)
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia2

                            plate.Area13 = plate.Area1 / BinaryResources.GetDouble(88)
                            plate.Area2 = plate.Area1 / BinaryResources.GetDouble(86)


                        ' Unlike types 8 to 11, Area2 here is divided by i2Divisor rather than
                        ' i12Divisor.
                        Case 1
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor

                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor
                            plate.Area2 = plate.Area1 / i2Divisor
                        Case 2
                            ' Half the width, converted by the concrete-to-wall modular ratio. For
                            ' example, Width 1.0 gives 0.5^3 / 12 ≈ 0.0104 before the ratio is
                            ' applied.
                            plate.Inertia2 = (section.Width / 2.0#) ^ 3 / 12.0# * concreteModulus / modulus
                            ' The cap keeps Inertia2 no larger than Inertia1 times a resource
                            ' constant.
                            plate.Inertia2 = Math.Min(plate.Inertia2, plate.Inertia1 * BinaryResources.GetDouble(16))
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / sheetI12Divisor

                            plate.Area12 = plate.Area1 / sheetShearDivisor
                            plate.Area13 = plate.Area1 / sheetShearDivisor
                            ' Area2 comes straight from the geometry here and does not scale
                            ' Area1.
                            plate.Area2 = section.Width / 2.0#

                        Case 3
                            plate.Inertia2 = plate.Inertia1 / BinaryResources.GetDouble(88)
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            ' Inertia12 is twice Inertia1 for this type, not a reduction.
                            plate.Inertia12 = plate.Inertia1 * 2.0#

                            plate.Area2 = plate.Area1 / BinaryResources.GetDouble(86)

                        Case 4
                            ' The second direction copies the first, so the E2/E1 scaling after
                            ' the switch leaves Area2 and Inertia2 unchanged.
                            plate.ElasticModulus2 = plate.ElasticModulus1
                            plate.Inertia2 = plate.Inertia1
                            plate.Inertia12 = plate.Inertia1

                            plate.Area2 = section.Width
                            plate.Area12 = plate.Area1
                            plate.Area13 = section.Width
                        Case 5
                            ' This ratio uses the unscaled concrete and steel moduli, both looked
                            ' up by index, so the units cancel.
                            plate.Inertia2 = section.Width ^ 3 / 12.0# * project.Concrete(section.ConcMatIndex).ElasticModulus / project.Steel(section.SteelMatIndex).ElasticModulus
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1
                            plate.Area2 = section.Width
                            plate.Area12 = section.Width
                            plate.Area13 = section.Width
                        ' Same as wall type 4, except that Area12 is set to Width instead of
                        ' Area1.
                        Case 6
                            plate.ElasticModulus2 = plate.ElasticModulus1
                            plate.Inertia2 = plate.Inertia1
                            plate.Inertia12 = plate.Inertia1
                            plate.Area2 = section.Width
                            plate.Area12 = section.Width
                            plate.Area13 = section.Width
                        ' Wall types 8 to 11 share identical formulas, with Area2 divided by
                        ' i12Divisor.
                        Case 8
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor


                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor
                            plate.Area2 = plate.Area1 / i12Divisor

                        Case 9
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor

                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor

                            plate.Area2 = plate.Area1 / i12Divisor
                        Case 10
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor


                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor
                            plate.Area2 = plate.Area1 / i12Divisor
                        Case 11
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor


                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor
                            plate.Area2 = plate.Area1 / i12Divisor
                        ' Same as wall types 8 to 11, but Inertia2, Area13 and Area23 are taken
                        ' undivided from the first direction.
                        Case 12
                            i2Divisor = 1.0#
                            a13Divisor = 1.0#
                            a23Divisor = 1.0#
                            plate.Inertia2 = plate.Inertia1 / i2Divisor
                            plate.ElasticModulus2 = ReturnEquivalentE(modulus, plate.Inertia2, plate.Depth)
                            plate.Inertia12 = plate.Inertia1 / i12Divisor


                            plate.Area13 = plate.Area1 / a13Divisor
                            plate.Area23 = plate.Area1 / a23Divisor
                            plate.Area2 = plate.Area1 / i12Divisor
                    End Select
                    ' Area2 and Inertia2 are scaled by E2/E1 so that each stiffness product is
                    ' expressed relative to E1. For example, E2 = E1 gives a ratio of 1 and no
                    ' change.
                    plate.Area2 *= plate.ElasticModulus2 / plate.ElasticModulus1
                    plate.Inertia2 *= plate.ElasticModulus2 / plate.ElasticModulus1
                    ' The shear moduli use the unit-scaled modulus, not E1. G23 reuses the 13
                    ' formula with Area23, so wall types that leave Area23 unset take whatever
                    ' value it already holds.
                    plate.ShearModulus12 = ComputeShearModulus12(modulus, plate.PoissonRatio, plate.Inertia12, plate.Depth)
                    plate.ShearModulus13 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area13, plate.Depth)
                    plate.ShearModulus23 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area23, plate.Depth)
                ' User ratios from the section are divided by resource 88. E2 is set equal to E1,
                ' so no E2/E1 rescaling is applied in this mode. Area2 and Area12 both take
                ' FEM3D_RATIOA13, and Area13 copies Area12.
                Case 1
                    plate.Inertia2 = plate.Inertia1 * section.FEM3D_RATIOI2 / BinaryResources.GetDouble(88)
                    plate.Inertia12 = plate.Inertia1 * section.FEM3D_RATIOI12 / BinaryResources.GetDouble(88)
                    plate.Area2 = plate.Area1 * section.FEM3D_RATIOA13 / BinaryResources.GetDouble(88)
                    plate.Area12 = plate.Area1 * section.FEM3D_RATIOA13 / BinaryResources.GetDouble(88)
                    plate.Area13 = plate.Area12
                    plate.Area23 = plate.Area1 * section.FEM3D_RATIOA23 / BinaryResources.GetDouble(88)
                    plate.ElasticModulus2 = plate.ElasticModulus1
                    plate.ShearModulus12 = ComputeShearModulus12(modulus, plate.PoissonRatio, plate.Inertia12, plate.Depth)
                    plate.ShearModulus13 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area13, plate.Depth)
                    plate.ShearModulus23 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area23, plate.Depth)


                Case 2
                    ' The clone replaces everything set above, including Depth, E1, gamma and
                    ' Area1.
                    plate = section.USERPLATE.Clone
            End Select


            Return plate
        End Function
        ''' <summary>
        ''' Builds an isotropic plate of the given thickness. Every area equals the thickness and
        ''' every inertia equals RectIxx with unit width. Because Area13 equals Depth, G13 reduces
        ''' to E / (2(1 + v)); for example, E = 200000 and v = 0.3 give about 76923.
        ''' </summary>
        Public Shared Function GeneratePlateFromThicknessAndMaterial(ByRef thickness As Double, ByRef material As MaterialRoutines.Material, ByRef units As ProjectInfoHelper.ProjectInfo2) As UserPlate
            Dim plate As New UserPlate
            Dim modulus As Double
            modulus = material.ElasticModulus
            ' The same unit factor as in the wall-section builder, so plates from either builder
            ' share one modulus scale.
            If units.UnitSystem = SegmentalJointTools.eUnitSystem.IMP Then modulus *= BinaryResources.GetDouble(305) Else modulus *= units.Width
            plate.Depth = thickness
            plate.ElasticModulus1 = modulus
            plate.ElasticModulus2 = modulus
            plate.PoissonRatio = material.PoissonRatio
            plate.PoissonRatio12 = plate.PoissonRatio
            plate.Area1 = thickness
            plate.Area2 = thickness
            plate.Inertia1 = SteelBeamXml.RectIxx(1.0#, thickness)
            plate.Inertia2 = plate.Inertia1
            plate.Inertia12 = plate.Inertia1
            plate.Area12 = plate.Area1
            plate.Area13 = plate.Area1
            plate.Area23 = plate.Area1
            plate.gamma = material.UnitWeight
            plate.ShearModulus12 = ComputeShearModulus12(modulus, plate.PoissonRatio, plate.Inertia12, plate.Depth)
            plate.ShearModulus13 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area13, plate.Depth)
            plate.ShearModulus23 = ComputeShearModulus13(modulus, plate.PoissonRatio, plate.Area23, plate.Depth)


            Return plate
        End Function
        ''' <summary>
        ''' The thickness comes from the lagging chosen by LagType, times project.GeneralInfo.x.
        ''' Timber uses the structural material at the lagging's Kind, concrete uses the concrete at
        ''' its section's ConcMatIndex, and steel uses Lag_SteelT with project.Steel(1). Any other
        ''' LagType returns Nothing, so callers must handle a missing plate.
        ''' </summary>
        Public Shared Function GenerateFromWallSectionLagging(ByRef section As Wall, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel) As UserPlate
            Dim t As Double
            Select Case section.LagType
                ' The literal 0 matches LagSectionTypeEnum.Timber.
                Case 0
                    t = project.TimberLaggings(section.LagIndex_Timber).Thickness * project.GeneralInfo.x
                    Return GeneratePlateFromThicknessAndMaterial(t, project.StructuralMaterials(project.TimberLaggings(section.LagIndex_Timber).Kind), units)
                Case LagSectionTypeEnum.Concrete
                    t = project.ConcreteLaggings(section.LagIndex_Conc).Section.Height * project.GeneralInfo.x
                    Return GeneratePlateFromThicknessAndMaterial(t, project.Concrete(project.ConcreteLaggings(section.LagIndex_Conc).Section.ConcMatIndex), units)
                Case LagSectionTypeEnum.Steel
                    t = section.Lag_SteelT * project.GeneralInfo.x
                    Return GeneratePlateFromThicknessAndMaterial(t, project.Steel(1), units)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Copies the lining's equivalent properties without any unit scaling. The shear moduli
        ''' therefore use the plate's own E1 rather than a scaled material modulus.
        ''' </summary>
        Public Shared Function GeneratePlate3DLiningSection(ByRef lining As HelixPile.LiningSection) As UserPlate
            Dim plate As New UserPlate
            plate.Depth = lining.HeightEq
            plate.ElasticModulus1 = lining.ElasticModulusEq
            plate.ElasticModulus2 = lining.ElasticModulusEq

            plate.PoissonRatio = BinaryResources.GetDouble(286)
            plate.PoissonRatio12 = plate.PoissonRatio
            plate.Inertia1 = lining.InertiaEq
            plate.Inertia2 = lining.InertiaEq
            plate.Inertia12 = plate.Inertia1
            plate.Area1 = lining.HeightEq
            plate.Area2 = plate.Area1
            plate.Area13 = plate.Area1
            plate.Area23 = plate.Area1
            plate.Area12 = plate.Area1
            plate.gamma = lining.SectionModulusEq
            plate.ShearModulus12 = ComputeShearModulus12(plate.ElasticModulus1, plate.PoissonRatio, plate.Inertia12, plate.Depth)
            plate.ShearModulus13 = ComputeShearModulus13(plate.ElasticModulus1, plate.PoissonRatio, plate.Area13, plate.Depth)
            plate.ShearModulus23 = ComputeShearModulus13(plate.ElasticModulus1, plate.PoissonRatio, plate.Area23, plate.Depth)


            Return plate
        End Function


        ''' <summary>
        ''' Returns the wall's axial area per unit of section.S. Each wall type computes an area,
        ''' most divide it by Scale squared, and the final line divides by S. For sheet types 1, 8,
        ''' 9 and 12, the multiplication and division by S cancel, leaving the sheet area over
        ''' Scale^2; for example, Sheet.Area 0.02, S 0.6 and Scale 1 return 0.02.
        ''' </summary>
        Public Shared Function WallAxialArea(ByRef section As Wall, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef steels() As MaterialRoutines.Material, ByRef concretes() As MaterialRoutines.Material, ByRef rebars() As MaterialRoutines.Material, ByRef otherRebars() As MaterialRoutines.Material) As Double
            Dim area, scaleSquared As Double
            ' Areas scale with the square of length, so squaring Scale converts section areas
            ' back.
            scaleSquared = units.Scale ^ 2

            Select Case section.WallType
                Case 0
                    Select Case section.WallTypeClassIndex
                        Case BinaryResources.GetInt(78)
                            area = BinaryResources.GetDouble(10) * section.Width ^ 2 / BinaryResources.GetDouble(15)
                        Case BinaryResources.GetInt(172)
                            area = section.Width ^ 2
                        Case Else
                            ' When both flags are set, the section's Beam area is used alone.
                            If section.UseReinforcement = True And section.UsePlainConcrete = True Then
                                area = section.Beam.A / scaleSquared
                            Else
                                Dim modularRatio As Double = concretes(section.ConcMatIndex).ElasticModulus / steels(section.SteelMatIndex).ElasticModulus
                                If section.UsePlainConcrete = True Then
                                    area = section.Diaphragm(1).Area / scaleSquared
                                Else
                                    ' The rebar area counted in the gross area is replaced by that
                                    ' area divided by Ec/Es. For example, area 0.5, rebar term
                                    ' 0.004 and ratio 0.15 give 0.5 - 0.004 + 0.0267 = 0.5227.
                                    area = (section.Diaphragm(1).Area - section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea + section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea / modularRatio) / scaleSquared
                                End If
                            End If
                    End Select

                Case 1
                    area = section.Sheet.Area * section.S / scaleSquared
                Case 2
                    Dim A_concrete, E_ratio, D, CenterToCenter, L As Double
                    Dim N As Integer
                    ' Lengths are multiplied by Scale here, so A_concrete is in section units and
                    ' the final division by Scale^2 converts it back.
                    If section.Secant_MultipleEmptyPiles = True Then
                        D = section.Width * units.Scale
                        L = D
                        N = section.Secant_NemptyPiles
                        If section.Secant_EmptyPile_Different = True Then L = section.Secant_EmptyPile_Size * units.Scale
                        CenterToCenter = section.S * units.Scale

                        ' L equals D unless the empty piles have their own size.
                        A_concrete = SecantWall_Area(D, L, CenterToCenter, N)
                    ElseIf section.Secant_EmptyPile_Different = True Then
                        Dim D0, D1 As Double
                        D0 = section.Width * units.Scale
                        D1 = section.Secant_EmptyPile_Size * units.Scale
                        CenterToCenter = section.S * units.Scale

                        A_concrete = SecantWall_Area(D0, D1, CenterToCenter, 0)
                    Else
                        ' Without the empty-pile options, the concrete area is twice the
                        ' intersecting-circle area of Diaphragm(1).Height at a centre distance of
                        ' S times a resource constant.
                        CenterToCenter = BinaryResources.GetDouble(17) * section.S * units.Scale
                        A_concrete = GeometryHelpers.Area_InteresectingCircles(section.Diaphragm(1).Height, CenterToCenter) * 2.0#
                    End If

                    ' E_ratio is Ec/Es. The composite branch multiplies concrete by it,
                    ' transforming concrete into steel, while the rebar branch divides steel by
                    ' it. For example, A_concrete 0.8, Beam.A 0.02 and E_ratio 0.15 give 0.78 *
                    ' 0.15 + 0.02 = 0.137.
                    E_ratio = concretes(section.ConcMatIndex).ElasticModulus / steels(section.SteelMatIndex).ElasticModulus
                    If section.UseReinforcement = True And section.UsePlainConcrete = True Then
                        area = ((A_concrete - section.Beam.A) * E_ratio + section.Beam.A) / scaleSquared
                    ElseIf section.UsePlainConcrete = True Then
                        area = A_concrete / scaleSquared
                    Else
                        area = (A_concrete - section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea + section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea / E_ratio) / scaleSquared
                    End If
                ' Same logic as the default class branch of wall type 0.
                Case 3
                    If section.UseReinforcement = True And section.UsePlainConcrete = True Then
                        area = section.Beam.A / scaleSquared
                    Else
                        Dim modularRatio As Double = concretes(section.ConcMatIndex).ElasticModulus / steels(section.SteelMatIndex).ElasticModulus
                        If section.UsePlainConcrete = True Then
                            area = section.Diaphragm(1).Area / scaleSquared
                        Else
                            area = (section.Diaphragm(1).Area - section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea + section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea / modularRatio) / scaleSquared
                        End If
                    End If
                Case 4
                    Dim modularRatio As Double = concretes(section.ConcMatIndex).ElasticModulus / steels(section.SteelMatIndex).ElasticModulus
                    ' Top and bottom rebar are both removed from the gross area and added back
                    ' divided by Ec/Es.
                    area = (section.Diaphragm(1).Area - section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea - section.Diaphragm(1).RSbot(1).Position2 * section.Diaphragm(1).RSbot(1).Bar.SteelArea + (section.Diaphragm(1).RStop(1).Position2 * section.Diaphragm(1).RStop(1).Bar.SteelArea + section.Diaphragm(1).RSbot(1).Position2 * section.Diaphragm(1).RSbot(1).Bar.SteelArea) / modularRatio) / scaleSquared
                Case 5
                    Dim modularRatio As Double = concretes(section.ConcMatIndex).ElasticModulus / steels(section.SteelMatIndex).ElasticModulus
                    ' Concrete net of Beam.A is multiplied by modularRatio, and Beam.A enters
                    ' multiplied by RStop(1).Position2.
                    area = ((section.Diaphragm(1).Area - section.Beam.A) * modularRatio + section.Diaphragm(1).RStop(1).Position2 * section.Beam.A) / scaleSquared
                Case 8

                    area = (section.CombinedSheet.Area * section.S) / scaleSquared
                Case 9
                    area = (section.MyBoxSheet.Primary.Area * section.S) / scaleSquared


                Case 10


                    ' This is the only branch with no Scale^2 division, so after the final
                    ' division by S it returns Width.
                    area = section.Width * section.S
                Case 11
                    ' Same as wall type 1, but with an extra resource divisor.
                    area = section.Sheet.Area * section.S / scaleSquared / BinaryResources.GetDouble(85)
                Case 12
                    area = section.CorrugatedSheet.Area * section.S / scaleSquared
            End Select
            ' Wall types without a case keep area = 0 and return 0. An S of zero makes this Double
            ' division yield Infinity or NaN rather than throw.
            Return area / section.S
        End Function
        ''' <summary>
        ''' Solves E_eq * h^3 / 12 = E * I, giving a depth-h solid section the bending stiffness E *
        ''' I. For example, E 30000, I 0.0104 and h 1 give about 3750. An h of 0 gives Infinity.
        ''' </summary>
        Public Shared Function ReturnEquivalentE(ByRef E As Double, ByRef I As Double, ByRef h As Double) As Double
            Return 12.0# * E * I / (h ^ 3)
        End Function
        ''' <summary>
        ''' When I = d^3 / 12, this reduces to E / (2(1 + v)). For example, E 2600 and v 0.3 give
        ''' 1000.
        ''' </summary>
        Public Shared Function ComputeShearModulus12(ByRef E As Double, ByRef v As Double, ByRef I As Double, ByRef d As Double) As Double
            Return 6.0# * E * I / ((1.0# + v) * d ^ 3)
        End Function
        ''' <summary>
        ''' When A = d, this reduces to the isotropic G = E / (2(1 + v)). Callers also use it for
        ''' G23.
        ''' </summary>
        Public Shared Function ComputeShearModulus13(ByRef E As Double, ByRef v As Double, ByRef A As Double, ByRef d As Double) As Double
            Return (E * A / (2.0# * (1.0# + v) * d))
        End Function
    End Class

    Partial Public Class PlateSupportData

        ''' <summary>
        ''' Span length per element, indexed 0 to Count, and filled by the span routines.
        ''' </summary>
        Public Lux() As Double
        ''' <summary>
        ''' Lower bound per element, indexed like Lux.
        ''' </summary>
        Public LowerBound() As Double
        ''' <summary>
        ''' A value below zero sends the span routines to the ground-surface fallback instead of
        ''' support-based spans.
        ''' </summary>
        Public ActiveCount As Integer = -1
        ''' <summary>
        ''' Element indices of the kept supports, sorted ascending, with the stage's bb appended as
        ''' the last entry.
        ''' </summary>
        Public ElevationIndices() As Integer
        ''' <summary>
        ''' Index into the support list for each entry of ElevationIndices. It stays one entry
        ''' shorter once bb is appended.
        ''' </summary>
        Public ElementIndices() As Integer
        Public nop As Integer

        ''' <summary>
        ''' The lower of the last left-surface Y and the first right-surface Y.
        ''' </summary>
        Public MinElevation As Double
        ''' <summary>
        ''' Element upper bound, so Lux and LowerBound have Count + 1 entries.
        ''' </summary>
        Public Count As Integer


    End Class

End Module
