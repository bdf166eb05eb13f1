' Builds the fibre-section and material models of a pile shaft from the project's section data and
' adds them to the class's shared `materials` and `PileSections` lists. `nonlinearpilesNH` walks
' each length entry of a non-helical pile and sends it to a per-type builder, or to an elastic
' section when the type has no nonlinear builder here. `steelPipeInput`, `squareSolidInput` and
' `squareHollowInput` first create the materials, then a bare shaft section, then grouted,
' externally cased or reinforced-concrete variants; they also set the grout and external-length
' fields. Every builder converts lengths by `ConvDX` and moduli and stresses by a unit-dependent
' factor before passing them on. Later sections find their materials by the ids stored in
' `materials`, so those materials must be added first.
Partial Module MOD_PyPile
    Partial Public Class PyPile

        ''' <summary>
        ''' Adds one section per entry of `pile.Li`, in list order, so `PileSections` grows in step
        ''' with the pile's length entries. Section types 3, 0, 8, 1 and 2 get nonlinear sections;
        ''' any other type gets a linear elastic section.
        ''' </summary>
        Sub nonlinearpilesNH(ByRef pile As Helical_Pile)

            Dim nl As Integer = pile.Li.Count
            ' The loop counter is 1-based, so each lookup uses `i - 1`. An empty `Li` adds
            ' nothing.
            For i = 1 To nl
                Select Case ModMain.NonHelicalSections(pile.Li(i - 1).NonHelicalIndex).SectionType
                    Case 3 ' steel
                        steelSectionNh(pile, pile.Li(i - 1).NonHelicalIndex)
                    Case 0 ' concrete circular
                        ConcreteCirSectionNH(pile, pile.Li(i - 1).NonHelicalIndex)
                    Case 8 ' concrete circular hollow
                        ConcreteCirHollowSectionNH(pile, pile.Li(i - 1).NonHelicalIndex)

                    Case 1 ' concrete rectangular
                        ConcreteRectSectionNH(pile, pile.Li(i - 1).NonHelicalIndex)
                    Case 2 ' concrete octa
                        ConcreteOctaSectionNH(pile, pile.Li(i - 1).NonHelicalIndex)
                    Case Else
                        ' Only the 1-based position is passed, so `addLsec` must look up the same
                        ' entry again from the index alone.
                        addLsec(i)

                End Select
            Next

        End Sub
        ''' <summary>
        ''' Builds a linear elastic section for length entry `i` (1-based). It reads the entry from
        ''' the class's own `Li`, not from the pile passed to `nonlinearpilesNH`, so the two lists
        ''' must match for the right section to be used.
        ''' </summary>
        Sub addLsec(i)

            ' Passes four scale factors, `ConvDX`, `ConvDX^2` and `ConvDX^4` and a modulus factor,
            ' so the section can convert its own properties. For `ConvDX` = 1000 these are 1000,
            ' 1e6 and 1e12.
            Dim A As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
            Dim INER As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Dim D As Double = MOD_3D_Project.GeneralInfo.ConvDX
            Dim E As Double

            ' For unit systems 1, 3 and 5 the modulus factor comes from the length factor: with
            ' `ConvDX` = 1000, `E` = 1 / 1000^2 = 1e-6. For other systems it is taken directly
            ' from `ConvE`. The same rule is repeated in every builder below.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If

            ' The arguments go in the order (index, `INER`, `D`, `E`, `A`), which is not the order
            ' in which they were declared above.
            PileSections.Add(ModMain.NonHelicalSections(Li(i - 1).NonHelicalIndex).getElasticSection(i - 1, INER, D, E, A))
        End Sub

        ''' <summary>
        ''' Creates the materials and sections for a steel pipe shaft. Material ids are fixed,
        ''' 100001 to 100005, whichever options are on, so later sections can refer to 100004 and
        ''' 100005 directly. The positions in `materials` are also used as indices: 0 is the steel,
        ''' 1 the unconfined grout and 2 the confined grout. This holds only when `materials` is
        ''' empty on entry. Sections are added in a fixed order: bare pipe, grouted pipe, then the
        ''' external pipe or reinforced-concrete casing (with an optional RC-only section), then the
        ''' external-plus-grouted combination.
        ''' </summary>
        Sub steelPipeInput(ByRef section As Helical_Anchor, ByRef pile As Helical_Pile)


            Dim E As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If

            Dim D As Double = MOD_3D_Project.GeneralInfo.ConvDX
            ' Stresses use the same factor as moduli, because both are force per area.
            Dim N As Double = E
            materials.Add(New steel01)
            materials(materials.Count - 1).id = 100001
            ' The pipe steel is a `steel01` material made from the anchor's yield stress and
            ' modulus.
            materials(materials.Count - 1).inputsteel(section.Fy * N, section.E * E)

            ' A grouted shaft needs two grout materials: an unconfined one, and a confined one
            ' that takes the pipe steel's `Fy`, diameter and wall thickness as its confining
            ' inputs. Both use a peak strain of 0.002.
            If pile.ShaftIsGrouted Then
                materials.Add(New concPopovic)
                materials(materials.Count - 1).id = 100002
                materials(materials.Count - 1).inputconcrete(section.Fc * N, 0.002, section.Ec * E)
                materials.Add(New concLiangCir)
                materials(materials.Count - 1).id = 100003
                materials(materials.Count - 1).inputconfinedConcrete(section.Fc * N, 0.002, section.Ec * E, section.Fy * N, section.SectionType, section.Dp * D, section.Tp * D)
            End If
            ' The concrete and rebar for an external reinforced-concrete casing come from the
            ' global `Concrete` and `RebarSteel` tables, picked by the indices stored on
            ' `section.RC`.
            If section.HasExternalRC Then
                Dim Rm As Integer = section.RC.RebarMatIndex
                materials.Add(New concPopovic)
                materials(materials.Count - 1).id = 100004
                materials(materials.Count - 1).inputconcrete(ModMain.Concrete(section.RC.ConcMatIndex).Fc * N, 0.002, ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                materials.Add(New steel01)
                materials(materials.Count - 1).id = 100005
                ' The rebar steel is built from the table's `Fc` field, used here as its yield
                ' stress.
                materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(Rm).Fc * N, ModMain.RebarSteel(Rm).E * E)
            End If

            PileSections.Add(New SteelPipe)
            ' The bare pipe takes 0 for both concrete ids and for the grout, casing and
            ' external-pipe sizes. The inner diameter is `Dp - 2*Tp`, so for `Dp` = 0.1 and `Tp` =
            ' 0.005 it is 0.09 before scaling.
            PileSections(PileSections.Count - 1).inputSteelPipe(materials(0).id, 0, 0, (section.Dp - 2 * section.Tp) * D, section.Dp * D, section.E * E, 0, 0, 0, 0)

            If pile.ShaftIsGrouted Then
                groutS = pile.Lfree
                ' Grout runs from `Lfree` to `Lfree + Lfix - ShaftGrout_Offset`. For example,
                ' `Lfree` = 2, `Lfix` = 10 and offset = 1 give a grouted span from 2 to 11.
                groutF = pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset
                hasgrouting = 1
                PileSections.Add(New SteelPipe With {.GENERAL_TYPE = 2})
                ' Concrete ids are passed confined first (`materials(2)`) and then unconfined
                ' (`materials(1)`). The grout diameter sets the outer concrete size.
                PileSections(PileSections.Count - 1).inputSteelPipe(materials(0).id, materials(2).id, materials(1).id, (section.Dp - 2 * section.Tp) * D, section.Dp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, 0, 0)
            End If
            ' An external steel pipe takes priority over an RC casing when both flags are set.
            ' Either one starts at 0 and ends at `Lexternal`.
            If section.HasExternalPipe Then
                externalS = 0
                externalF = pile.Lexternal
                hasexternal = 1
                PileSections.Add(New SteelPipe With {.GENERAL_TYPE = 3})
                PileSections(PileSections.Count - 1).inputSteelPipe(materials(0).id, 0, 0, (section.Dp - 2 * section.Tp) * D, section.Dp * D, section.E * E, 0, 0, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)
            ElseIf section.HasExternalRC Then
                externalS = 0
                externalF = pile.Lexternal
                Dim cr As New concreteCirc With {.GENERAL_TYPE = 5}
                ' Only the first rebar layer, `RStop(0)`, is used. Its bar area is scaled by `D^2`
                ' because area is length squared. Id 100004 is given for both concrete arguments
                ' and 100005 for the rebar.
                cr.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                ' The inner steel pipe is added to the RC circle, so the type-5 section models the
                ' pipe inside its casing.
                cr.InputPipe(materials(0).id, section.Dp * D, section.Tp * D, section.E * E)
                cr.GENERAL_TYPE = 5

                PileSections.Add(cr)
                ' A positive `LrcONLY` adds a type-6 section. It has the same RC circle but no
                ' pipe, for the length where only concrete is present.
                If pile.LrcONLY > 0 Then
                    LrcONLY = pile.LrcONLY
                    Dim cr2 As New concreteCirc With {.GENERAL_TYPE = 6}
                    cr2.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                    cr2.GENERAL_TYPE = 6

                    PileSections.Add(cr2)
                End If
            End If
            ' When grouting is combined with a casing, one more section is added that holds the
            ' grout and the casing together. It uses the same concrete id order as the grouted
            ' pipe.
            If section.HasExternalPipe And pile.ShaftIsGrouted Then
                PileSections.Add(New SteelPipe With {.GENERAL_TYPE = 4})
                PileSections(PileSections.Count - 1).inputSteelPipe(materials(0).id, materials(2).id, materials(1).id, (section.Dp - 2 * section.Tp) * D, section.Dp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)
            ElseIf section.HasExternalRC And pile.ShaftIsGrouted Then
                ' This RC variant is the same circle-plus-pipe build as the type-5 section above,
                ' but its `GENERAL_TYPE` is left at whatever `concreteCirc` sets by default.
                Dim a As New concreteCirc
                a.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                a.InputPipe(materials(0).id, section.Dp * D, section.Tp * D, section.E * E)
                PileSections.Add(a)
            End If
        End Sub

        ''' <summary>
        ''' Builds the sections for a solid square steel bar, following the same order as
        ''' `steelPipeInput`. It differs in two ways: only one grout material is made, so
        ''' `materials(1)` is the only concrete id passed, and an RC casing gets a square steel
        ''' patch in place of a pipe. `materials(0)` is taken to be the steel added here, which
        ''' holds when `materials` is empty on entry.
        ''' </summary>
        Sub squareSolidInput(ByRef section As Helical_Anchor, ByRef pile As Helical_Pile)

            Dim E As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If

            Dim D As Double = MOD_3D_Project.GeneralInfo.ConvDX
            Dim N As Double = E
            materials.Add(New steel01)
            materials(materials.Count - 1).id = 100001
            materials(materials.Count - 1).inputsteel(section.Fy * N, section.E * E)

            If pile.ShaftIsGrouted Then
                materials.Add(New concPopovic)
                materials(materials.Count - 1).id = 100002
                materials(materials.Count - 1).inputconcrete(section.Fc * N, 0.002, section.Ec * E)

            End If

            PileSections.Add(New SteelSolidSquare)
            ' The arguments are the steel id, a concrete id, the side `Dp`, the steel modulus, the
            ' grout diameter, the grout modulus, and the external pipe's diameter and thickness.
            ' Zeros mean the part is absent.
            PileSections(PileSections.Count - 1).inputSteelSolidSquare(materials(0).id, 0, section.Dp * D, section.E * E, 0, 0, 0, 0)

            If pile.ShaftIsGrouted Then
                groutS = pile.Lfree
                groutF = pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset
                hasgrouting = 1
                PileSections.Add(New SteelSolidSquare)
                PileSections(PileSections.Count - 1).inputSteelSolidSquare(materials(0).id, materials(1).id, section.Dp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, 0, 0)
            End If

            If section.HasExternalPipe Then
                externalS = 0
                externalF = pile.Lexternal
                hasexternal = 1
                PileSections.Add(New SteelSolidSquare)
                PileSections(PileSections.Count - 1).inputSteelSolidSquare(materials(0).id, 0, section.Dp * D, section.E * E, 0, 0, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)

            ElseIf section.HasExternalRC Then
                externalS = 0
                externalF = pile.Lexternal
                ' Unlike `steelPipeInput`, this copies `LrcONLY` to the class whether or not it is
                ' positive.
                LrcONLY = pile.LrcONLY
                Dim cr As New concreteCirc With {.GENERAL_TYPE = 5}
                cr.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)

                Dim dd As Double = section.Dp * D

                ' The steel bar is modelled as a square patch from corner (-dd/2, -dd/2) to (dd/2,
                ' dd/2), centred on the section axis, with both counts set to 20.
                cr.InputSqPatch(materials(0).id, 20, 20, -dd / 2, -dd / 2, dd / 2, dd / 2)

                ' The steel's torsional stiffness is added to the section's `GJ` as `E/1.6 * 2.25
                ' * dd^4`. For a scaled modulus of 200e6 and `dd` = 0.05 this adds 1.25e8 *
                ' 1.40625e-5, about 1758.
                cr.GJ = cr.GJ + section.E * E / 1.6 * (2.25 * dd ^ 4)
                PileSections.Add(cr)
                If pile.LrcONLY > 0 Then
                    Dim cr2 As New concreteCirc With {.GENERAL_TYPE = 6}
                    cr2.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                    cr2.GENERAL_TYPE = 6

                    PileSections.Add(cr2)
                End If
            End If

            If section.HasExternalPipe And pile.ShaftIsGrouted Then
                PileSections.Add(New SteelSolidSquare)
                PileSections(PileSections.Count - 1).inputSteelSolidSquare(materials(0).id, materials(1).id, section.Dp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)

            ElseIf section.HasExternalRC And pile.ShaftIsGrouted Then
                ' This grouted RC variant repeats the square patch and the `GJ` increase from the
                ' casing section above, so both sections give the bar the same torsional
                ' stiffness.
                Dim a As New concreteCirc
                a.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)


                Dim dd As Double = section.Dp * D

                a.InputSqPatch(materials(0).id, 20, 20, -dd / 2, -dd / 2, dd / 2, dd / 2)

                a.GJ = a.GJ + section.E * E / 1.6 * (2.25 * dd ^ 4)
                PileSections.Add(a)


            End If

        End Sub

        ''' <summary>
        ''' Builds the sections for a hollow square steel tube. The layout of materials and sections
        ''' matches `steelPipeInput`, except that the confined grout uses the rectangular model
        ''' `ConcLiangRec` and an RC casing holds a hollow-square steel shape. The same precondition
        ''' applies: index 0 is the steel and indices 1 and 2 are the grout, which holds only when
        ''' `materials` is empty on entry.
        ''' </summary>
        Sub squareHollowInput(ByRef section As Helical_Anchor, ByRef pile As Helical_Pile)

            Dim E As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If

            Dim D As Double = MOD_3D_Project.GeneralInfo.ConvDX
            Dim N As Double = E
            materials.Add(New steel01)
            materials(materials.Count - 1).id = 100001
            materials(materials.Count - 1).inputsteel(section.Fy * N, section.E * E)

            If pile.ShaftIsGrouted Then
                materials.Add(New concPopovic)
                materials(materials.Count - 1).id = 100002
                materials(materials.Count - 1).inputconcrete(section.Fc * N, 0.002, section.Ec * E)
                ' The confining inputs are the tube's side `Dp` and wall `Tp`, passed in the same
                ' slots that a pipe uses for diameter and thickness.
                materials.Add(New ConcLiangRec)
                materials(materials.Count - 1).id = 100003
                materials(materials.Count - 1).inputconfinedConcrete(section.Fc * N, 0.002, section.Ec * E, section.Fy * N, section.SectionType, section.Dp * D, section.Tp * D)
            End If
            If section.HasExternalRC Then
                Dim Rm As Integer = section.RC.RebarMatIndex
                materials.Add(New concPopovic)
                materials(materials.Count - 1).id = 100004
                materials(materials.Count - 1).inputconcrete(ModMain.Concrete(section.RC.ConcMatIndex).Fc * N, 0.002, ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                materials.Add(New steel01)
                materials(materials.Count - 1).id = 100005
                materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(Rm).Fc * N, ModMain.RebarSteel(Rm).E * E)
            End If

            PileSections.Add(New SteelHollowSquare)
            ' The side length is passed once and the wall thickness separately, so the tube is
            ' always square.
            PileSections(PileSections.Count - 1).inputSteelHollowSquare(materials(0).id, 0, 0, section.Dp * D, section.Tp * D, section.E * E, 0, 0, 0, 0)

            If pile.ShaftIsGrouted Then
                groutS = pile.Lfree
                groutF = pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset
                hasgrouting = 1
                PileSections.Add(New SteelHollowSquare)
                ' The concrete ids come in the same order as for the grouted pipe, confined
                ' (`materials(2)`) before unconfined (`materials(1)`).
                PileSections(PileSections.Count - 1).inputSteelHollowSquare(materials(0).id, materials(2).id, materials(1).id, section.Dp * D, section.Tp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, 0, 0)
            End If
            If section.HasExternalPipe Then
                externalS = 0
                externalF = pile.Lexternal
                hasexternal = 1
                PileSections.Add(New SteelHollowSquare)
                PileSections(PileSections.Count - 1).inputSteelHollowSquare(materials(0).id, 0, 0, section.Dp * D, section.Tp * D, section.E * E, 0, 0, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)
            ElseIf section.HasExternalRC Then
                externalS = 0
                externalF = pile.Lexternal
                LrcONLY = pile.LrcONLY
                Dim cr As New concreteCirc With {.GENERAL_TYPE = 5}
                cr.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                ' `Dp` is passed for both width and height, which keeps the steel shape inside the
                ' RC circle square.
                cr.InputHS(materials(0).id, section.Dp * D, section.Dp * D, section.Tp * D, section.E * E)

                PileSections.Add(cr)
                If pile.LrcONLY > 0 Then
                    Dim cr2 As New concreteCirc With {.GENERAL_TYPE = 6}
                    cr2.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                    cr2.GENERAL_TYPE = 6

                    PileSections.Add(cr2)
                End If
            End If
            If section.HasExternalPipe And pile.ShaftIsGrouted Then
                PileSections.Add(New SteelHollowSquare With {.GENERAL_TYPE = 4})
                PileSections(PileSections.Count - 1).inputSteelHollowSquare(materials(0).id, materials(2).id, materials(1).id, section.Dp * D, section.Tp * D, section.E * E, pile.ShaftGroutDiameter * D, section.Ec * E, section.ExternalPipe.Dp * D, section.ExternalPipe.Tp * D)
            ElseIf section.HasExternalRC And pile.ShaftIsGrouted Then
                ' Unlike the matching pipe and solid branches, this combined grouted-RC section is
                ' tagged `GENERAL_TYPE` 1.
                Dim a As New concreteCirc With {.GENERAL_TYPE = 1}
                a.inputConcreteCircular(100004, 100004, 100005, section.RC.Height * D, section.RC.RStop(0).CentreCoord * D, section.RC.RStop(0).Position2, section.RC.RStop(0).Bar.SteelArea * (D ^ 2), ModMain.Concrete(section.RC.ConcMatIndex).E * E)
                a.InputHS(materials(0).id, section.Dp * D, section.Dp * D, section.Tp * D, section.E * E)
                PileSections.Add(a)

            End If
        End Sub


        ''' <summary>
        ''' Builds one nonlinear section for a rolled steel shape from the steel section table.
        ''' Unlike the helical builders, its material ids continue from the current list length
        ''' (100000 + `Count`). For example, with 5 materials already present, the steel gets
        ''' 100006, the grout 100007 and the third material 100008, so repeated calls never reuse an
        ''' id.
        ''' </summary>
        Sub steelSectionNh(pile, id)
            Dim A As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
            Dim INER As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Dim D As Double = MOD_3D_Project.GeneralInfo.ConvDX
            Dim E As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If
            Dim N As Double = E


            Dim d1 As SteelBeamXml.SteelBeamSection = ModMain.NonHelicalSections(id).getSteelSection
            ' `de` is the diameter of the concrete around the steel shape. It is scaled by `D`
            ' when each section is built.
            Dim de As Single = ModMain.NonHelicalSections(id).D
            Dim Icon As Integer = ModMain.NonHelicalSections(id).ConcreteId
            materials.Add(New steel01)
            ' Each id is computed right after its `Add`, so it equals 100000 plus the new
            ' element's 1-based position.
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputsteel(d1.Fy * N, d1.E * E)
            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(Icon).Fc * N, 0.002, ModMain.Concrete(Icon).E * E)

            ' Types 1, 2 and 0 are pipe, hollow square and I-beam. Each adds a third material, so
            ' `Count - 3`, `Count - 2` and `Count - 1` are, in that order, the steel, the first
            ' concrete and the third material. Any other type adds the two materials but no
            ' section.
            Select Case d1.Type
                Case 1

                    materials.Add(New concLiangCir)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputconfinedConcrete(ModMain.Concrete(Icon).Fc * N, 0.002, ModMain.Concrete(Icon).E * E, d1.Fy * N, d1.Type, d1.D * D, d1.tP * D)

                    PileSections.Add(New SteelPipe)
                    ' The pipe gets the confined concrete (`Count - 1`) before the unconfined one
                    ' (`Count - 2`), the same order the helical pipe builder uses.
                    PileSections(PileSections.Count - 1).inputSteelPipe(materials(materials.Count - 3).id, materials(materials.Count - 1).id, materials(materials.Count - 2).id, (d1.D - 2 * d1.tP) * D, d1.D * D, d1.E * E, de * D, ModMain.Concrete(Icon).E * E, 0, 0)
                Case 2
                    materials.Add(New ConcLiangRec)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputconfinedConcrete(ModMain.Concrete(Icon).Fc * N, 0.002, ModMain.Concrete(Icon).E * E, d1.Fy * N, d1.Type, d1.D * D, d1.tP * D)

                    PileSections.Add(New SteelHollowSquare)
                    ' The confining inputs for the hollow square are the shape's `D` and `tP`, and
                    ' it takes the same concrete order as the pipe case.
                    PileSections(PileSections.Count - 1).inputSteelHollowSquare(materials(materials.Count - 3).id, materials(materials.Count - 1).id, materials(materials.Count - 2).id, d1.D * D, d1.tP * D, d1.E * E, de * D, ModMain.Concrete(Icon).E * E, 0, 0)
                Case 0
                    materials.Add(New concPopovic)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputconcrete(ModMain.Concrete(Icon).Fc * N, 0.002, ModMain.Concrete(Icon).E * E)

                    PileSections.Add(New steelIbeam)
                    ' An I-beam has no confined core, so it receives two unconfined concrete ids
                    ' in list order, together with the table's `J` and `Iyy` passed unscaled.
                    PileSections(PileSections.Count - 1).inputSteelIbeam(materials(materials.Count - 3).id, materials(materials.Count - 2).id, materials(materials.Count - 1).id, d1.bf * D, d1.tf * D, d1.D * D, d1.tw * D, d1.E * E, d1.J, d1.Iyy, de * D, ModMain.Concrete(Icon).E * E)

            End Select
        End Sub


        ''' <summary>
        ''' Builds a circular stone-column section whose axial behaviour comes from the given
        ''' tension and compression springs. The section diameter is the argument `D` converted by
        ''' `ConvDX`.
        ''' </summary>
        Sub StoneCirSectionNH(pile, id, D, ByRef SpringTension, ByRef SpringComp)
            Dim A As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
            Dim INER As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Dim d11 As Double = MOD_3D_Project.GeneralInfo.ConvDX
            Dim E As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                E = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                E = MOD_3D_Project.GeneralInfo.ConvE
            End If

            materials.Add(New StoneColumnMultiLinear)
            materials(materials.Count - 1).id = 100000 + materials.Count

            ' The spring data is handed to the multilinear material as given, with no unit
            ' conversion.
            materials(materials.Count - 1).inputStoneColumn(SpringTension, SpringComp)

            PileSections.Add(New StoneColumnCirc)

            ' The column's modulus is set to one tenth of the first concrete's modulus, scaled by
            ' `E`. For example, a modulus of 30000 with a factor of 1 gives 3000.
            PileSections(PileSections.Count - 1).inputStoneCircular(materials(materials.Count - 1).id, D * d11, 0.1 * ModMain.Concrete(0).E * E)

        End Sub
    End Class
End Module
