' Builds analysis sections for non-helical concrete piles. Each routine reads one entry of
' ModMain.NonHelicalSections by id and converts its dimensions and material values with factors
' from MOD_3D_Project.GeneralInfo. It then appends one rebar steel and two concrete materials to
' materials, and one concrete section to PileSections that refers to those materials by id. When
' the entry has steel beams, each beam gets its own steel material and is attached to the section
' just appended. Material ids and all lookups of freshly added items come from the current Count,
' so nothing may add to these lists between an Add and the lookups that follow it.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Partial Module MOD_PyPile

    Partial Public Class PyPile


        ''' <summary>
        ''' Builds a solid circular concrete section for entry id. Materials are added first, then
        ''' the section that refers to them, then any positioned steel beams on that section; all
        ''' input comes from the ModMain tables.
        ''' </summary>
        Sub ConcreteCirSectionNH(pile, id)
            Dim I4, A2, L, F, Es As Double
            Dim i As Integer

            'Conversions for the correct analysis
            I4 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 4)
            ' Powers of the length factor: L scales lengths, A2 scales areas and I4 scales the
            ' torsion constant J. With ConvDX = 10, L = 10, A2 = 100 and I4 = 10000.
            A2 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            L = MOD_3D_Project.GeneralInfo.ConvDX
            ' For unit systems 1, 3 and 5 the stress factor is the inverse square of the length
            ' factor, so ConvDX = 10 gives F = 0.01. Any other system takes ConvE unchanged.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                F = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Else
                F = MOD_3D_Project.GeneralInfo.ConvE
            End If
            ' Strengths and moduli share one factor, so Fc, Fy and E are all multiplied by the
            ' same F.
            Es = F

            ' Each length read here is multiplied by L, and the bar area by A2, before it reaches
            ' the section. Nlongs is a count and is passed unscaled.
            Dim D As Single = ModMain.NonHelicalSections(id).D
            Dim ConcreId As Integer = ModMain.NonHelicalSections(id).ConcreteId
            Dim SteelRebarId As Integer = ModMain.NonHelicalSections(id).SteelRebarId
            Dim AlongD As Single = ModMain.NonHelicalSections(id).Along
            Dim CoverD As Single = ModMain.NonHelicalSections(id).hc
            Dim Nlongs As Single = ModMain.NonHelicalSections(id).Nlong

            materials.Add(New steel01)
            ' The id is set after Add, so it is 100000 plus the new Count. An empty list gives
            ' 100001, the next add 100002, and so on, which keeps ids distinct while the list only
            ' grows.
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * Es, ModMain.RebarSteel(SteelRebarId).E * F) 'Inputs the selected rebar steel

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            ' Both concrete materials receive the same strength, a fixed 0.002 strain argument and
            ' the same modulus.
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            ' After the three adds, Count - 1 is the second concrete, Count - 2 the first concrete
            ' and Count - 3 the rebar steel. The argument order relies on that add order, so
            ' reordering the Adds above would swap the material roles in the section.
            PileSections.Add(New concreteCirc)
            PileSections(PileSections.Count - 1).inputConcreteCircular(materials(materials.Count - 1).id, materials(materials.Count - 2).id, materials(materials.Count - 3).id, D * L, CoverD * L, Nlongs, AlongD * A2, ModMain.Concrete(ConcreId).E * F)    'Inputs the selected section//CHECKED

            ' Beams are attached to PileSections(Count - 1), which must still be the section added
            ' just above.
            If ModMain.NonHelicalSections(id).hasSteelBeams Then
                ' PositionedBeams is indexed from zero, hence i - 1. A count of zero runs no
                ' iterations and leaves the section without beams.
                For i = 1 To ModMain.NonHelicalSections(id).PositionedBeams.count

                    Dim SB As SteelBeamXml.SteelBeamSection
                    SB = ModMain.NonHelicalSections(id).PositionedBeams(i - 1).BM

                    ' Each beam gets a new steel material built from its yield stress and modulus.
                    ' The section then refers to it through materials(Count - 1).
                    materials.Add(New steel01)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputsteel(SB.Fy * Es, SB.E * F) 'Steel for postion beam

                    ' A Type other than 0, 1 or 2 still adds the steel material above but attaches
                    ' no beam to the section.
                    If SB.Type = 0 Then 'I-Beam
                        ' I-beam plate dimensions scale by L. J is a fourth-power length quantity,
                        ' so it scales by I4.
                        PileSections(PileSections.Count - 1).InputIbeam(materials(materials.Count - 1).id, SB.bf * L, SB.D * L, SB.tw * L, SB.tf * L, SB.E * F, SB.J * I4) ' Inputs the selected beam//CHECKED
                    ElseIf SB.Type = 1 Then 'Checks if it is Pipe
                        PileSections(PileSections.Count - 1).InputPipe(materials(materials.Count - 1).id, SB.D * L, SB.tP * L, SB.E * F)  'Inputs Pipe//CHECKED
                    ElseIf SB.Type = 2 Then 'Checks if it is hollow section
                        ' The hollow section receives SB.D for both of its first two dimensions
                        ' and tP as wall thickness, all scaled by L.
                        PileSections(PileSections.Count - 1).InputHS(materials(materials.Count - 1).id, SB.D * L, SB.D * L, SB.tP * L, SB.E * F)  'Inputs hollow section//CHECKED
                    End If
                Next
            End If

        End Sub


        ''' <summary>
        ''' Follows the same steps as ConcreteCirSectionNH for a hollow circular section. It also
        ''' reads D0, which is passed ahead of D, with both scaled by L.
        ''' </summary>
        Sub ConcreteCirHollowSectionNH(pile, id)
            Dim I4, A2, L, F, Es As Double
            Dim i As Integer

            'Conversions for the correct analysis
            I4 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 4)
            A2 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            L = MOD_3D_Project.GeneralInfo.ConvDX
            ' Same unit rule as the solid section: for systems 1, 3 and 5, F is 1 / ConvDX ^ 2;
            ' otherwise F is ConvE.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                F = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Else
                F = MOD_3D_Project.GeneralInfo.ConvE
            End If
            Es = F

            Dim D As Single = ModMain.NonHelicalSections(id).D
            Dim ConcreId As Integer = ModMain.NonHelicalSections(id).ConcreteId
            Dim SteelRebarId As Integer = ModMain.NonHelicalSections(id).SteelRebarId
            Dim AlongD As Single = ModMain.NonHelicalSections(id).Along
            Dim CoverD As Single = ModMain.NonHelicalSections(id).hc
            Dim Nlongs As Single = ModMain.NonHelicalSections(id).Nlong
            Dim D0 As Single = ModMain.NonHelicalSections(id).D0

            materials.Add(New steel01)
            ' Same id rule as above: 100000 plus the Count after the Add.
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * Es, ModMain.RebarSteel(SteelRebarId).E * F) 'Inputs the selected rebar steel

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            PileSections.Add(New ConcreteCirHollow)
            ' ConcreteCirHollow takes the three material ids in the same order as the solid
            ' section: second concrete, first concrete, then rebar steel.
            PileSections(PileSections.Count - 1).inputConcreteCircularHollow(materials(materials.Count - 1).id, materials(materials.Count - 2).id, materials(materials.Count - 3).id, D0 * L, D * L, CoverD * L, Nlongs, AlongD * A2, ModMain.Concrete(ConcreId).E * F)    'Inputs the selected section//CHECKED

            ' Beams go onto the hollow section just added, and each beam gets its own steel
            ' material, as in the solid routine.
            If ModMain.NonHelicalSections(id).hasSteelBeams Then
                For i = 1 To ModMain.NonHelicalSections(id).PositionedBeams.count

                    Dim SB As SteelBeamXml.SteelBeamSection
                    SB = ModMain.NonHelicalSections(id).PositionedBeams(i - 1).BM

                    materials.Add(New steel01)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputsteel(SB.Fy * Es, SB.E * F) 'Steel for postion beam

                    If SB.Type = 0 Then 'I-Beam
                        ' J scales by I4 while the I-beam plate dimensions scale by L.
                        PileSections(PileSections.Count - 1).InputIbeam(materials(materials.Count - 1).id, SB.bf * L, SB.D * L, SB.tw * L, SB.tf * L, SB.E * F, SB.J * I4) ' Inputs the selected beam//CHECKED
                    ElseIf SB.Type = 1 Then 'Checks if it is Pipe
                        PileSections(PileSections.Count - 1).InputPipe(materials(materials.Count - 1).id, SB.D * L, SB.tP * L, SB.E * F)  'Inputs Pipe//CHECKED
                    ElseIf SB.Type = 2 Then 'Checks if it is hollow section
                        PileSections(PileSections.Count - 1).InputHS(materials(materials.Count - 1).id, SB.D * L, SB.D * L, SB.tP * L, SB.E * F)  'Inputs hollow section//CHECKED
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds a rectangular concrete section. W and H become width b and depth d, and the top
        ''' and bottom bar diameters are converted to bar areas.
        ''' </summary>
        Sub ConcreteRectSectionNH(pile, id)
            Dim I4, A2, L, F, Es As Double
            Dim i As Integer

            'Conversions for the correct analysis
            I4 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 4)
            A2 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            ' The same three factors as the circular routines: L for lengths, A2 for areas and I4
            ' for J.
            L = MOD_3D_Project.GeneralInfo.ConvDX
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                F = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Else
                F = MOD_3D_Project.GeneralInfo.ConvE
            End If
            Es = F

            Dim b As Single = ModMain.NonHelicalSections(id).W
            Dim d As Single = ModMain.NonHelicalSections(id).H
            Dim ConcreId As Integer = ModMain.NonHelicalSections(id).ConcreteId
            Dim SteelRebarId As Integer = ModMain.NonHelicalSections(id).SteelRebarId
            Dim AlongD As Single = ModMain.NonHelicalSections(id).hcH
            Dim CoverD As Single = ModMain.NonHelicalSections(id).NlongTop
            Dim NlongsBot As Single = ModMain.NonHelicalSections(id).NlongBottom
            ' Bar area from diameter is pi times d squared over four. A diameter of 20 gives about
            ' 314.16, which is later multiplied by A2. The result is held in a Single.
            Dim AlongD2 As Single = ModMain.NonHelicalSections(id).DlongTop ^ 2 * Math.PI / 4
            Dim AlongD3 As Single = ModMain.NonHelicalSections(id).DlongBottom ^ 2 * Math.PI / 4

            materials.Add(New steel01)
            ' Id is 100000 plus the Count after this Add, matching the other routines.
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * Es, ModMain.RebarSteel(SteelRebarId).E * F) 'Inputs the selected rebar steel

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            PileSections.Add(New ConcreteRec)
            ' Width, depth and AlongD scale by L, and the bar area scales by A2. CoverD is passed
            ' unscaled, and a literal 0 fills the argument after it. The three material ids again
            ' depend on the add order above.
            PileSections(PileSections.Count - 1).inputConcreteRectangular(materials(materials.Count - 1).id, materials(materials.Count - 2).id, materials(materials.Count - 3).id, b * L, d * L, AlongD * L, CoverD, 0, AlongD2 * A2, ModMain.Concrete(ConcreId).E * F)   'Inputs the selected section//CHECKED

            ' Beams attach to the rectangular section just added. An entry without steel beams
            ' ends here with one section and three new materials.
            If ModMain.NonHelicalSections(id).hasSteelBeams Then
                For i = 1 To ModMain.NonHelicalSections(id).PositionedBeams.count

                    Dim SB As SteelBeamXml.SteelBeamSection
                    SB = ModMain.NonHelicalSections(id).PositionedBeams(i - 1).BM

                    materials.Add(New steel01)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputsteel(SB.Fy * Es, SB.E * F) 'Steel for postion beam

                    If SB.Type = 0 Then 'I-Beam
                        ' I-beam plate dimensions scale by L and J by I4, as in the circular
                        ' routines.
                        PileSections(PileSections.Count - 1).InputIbeam(materials(materials.Count - 1).id, SB.bf * L, SB.D * L, SB.tw * L, SB.tf * L, SB.E * F, SB.J * I4) ' Inputs the selected beam//CHECKED
                    ElseIf SB.Type = 1 Then 'Checks if it is Pipe
                        PileSections(PileSections.Count - 1).InputPipe(materials(materials.Count - 1).id, SB.D * L, SB.tP * L, SB.E * F)  'Inputs Pipe//CHECKED
                    ElseIf SB.Type = 2 Then 'Checks if it is hollow section
                        ' Hollow beam sections repeat SB.D for both dimensions.
                        PileSections(PileSections.Count - 1).InputHS(materials(materials.Count - 1).id, SB.D * L, SB.D * L, SB.tP * L, SB.E * F)  'Inputs hollow section//CHECKED
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Reads the same fields as ConcreteCirSectionNH and builds a concreteCirc section from
        ''' them with the same arguments. For the same entry, its result matches the solid circular
        ''' routine.
        ''' </summary>
        Sub ConcreteOctaSectionNH(pile, id)
            Dim I4, A2, L, F, Es As Double
            Dim i As Integer

            'Conversions for the correct analysis
            I4 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 4)
            A2 = (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            L = MOD_3D_Project.GeneralInfo.ConvDX
            ' Unit systems 1, 3 and 5 derive F from ConvDX; all others use ConvE.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                F = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Else
                F = MOD_3D_Project.GeneralInfo.ConvE
            End If
            Es = F

            Dim D As Single = ModMain.NonHelicalSections(id).D
            Dim ConcreId As Integer = ModMain.NonHelicalSections(id).ConcreteId
            Dim SteelRebarId As Integer = ModMain.NonHelicalSections(id).SteelRebarId
            Dim AlongD As Single = ModMain.NonHelicalSections(id).Along
            Dim CoverD As Single = ModMain.NonHelicalSections(id).hc
            Dim Nlongs As Single = ModMain.NonHelicalSections(id).Nlong

            materials.Add(New steel01)
            ' Id is 100000 plus the new Count, so three adds on a list of five items yield ids
            ' 100006, 100007 and 100008.
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * Es, ModMain.RebarSteel(SteelRebarId).E * F) 'Inputs the selected rebar steel

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            materials.Add(New concPopovic)
            materials(materials.Count - 1).id = 100000 + materials.Count
            materials(materials.Count - 1).inputconcrete(ModMain.Concrete(ConcreId).Fc * Es, 0.002, ModMain.Concrete(ConcreId).E * F) 'Inputs the selected concrete

            PileSections.Add(New concreteCirc)
            ' Count - 1, Count - 2 and Count - 3 pick the second concrete, the first concrete and
            ' the rebar steel just added.
            PileSections(PileSections.Count - 1).inputConcreteCircular(materials(materials.Count - 1).id, materials(materials.Count - 2).id, materials(materials.Count - 3).id, D * L, CoverD * L, Nlongs, AlongD * A2, ModMain.Concrete(ConcreId).E * F)    'Inputs the selected section//CHECKED

            If ModMain.NonHelicalSections(id).hasSteelBeams Then
                ' Beams are added one by one from index 0, each with its own new steel material,
                ' onto this section.
                For i = 1 To ModMain.NonHelicalSections(id).PositionedBeams.count

                    Dim SB As SteelBeamXml.SteelBeamSection
                    SB = ModMain.NonHelicalSections(id).PositionedBeams(i - 1).BM

                    materials.Add(New steel01)
                    materials(materials.Count - 1).id = 100000 + materials.Count
                    materials(materials.Count - 1).inputsteel(SB.Fy * Es, SB.E * F) 'Steel for postion beam

                    If SB.Type = 0 Then 'I-Beam
                        PileSections(PileSections.Count - 1).InputIbeam(materials(materials.Count - 1).id, SB.bf * L, SB.D * L, SB.tw * L, SB.tf * L, SB.E * F, SB.J * I4) ' Inputs the selected beam//CHECKED
                    ElseIf SB.Type = 1 Then 'Checks if it is Pipe
                        PileSections(PileSections.Count - 1).InputPipe(materials(materials.Count - 1).id, SB.D * L, SB.tP * L, SB.E * F)  'Inputs Pipe//CHECKED
                    ElseIf SB.Type = 2 Then 'Checks if it is hollow section
                        ' As in the other routines, a hollow beam receives SB.D twice and tP as
                        ' its thickness, all scaled by L.
                        PileSections(PileSections.Count - 1).InputHS(materials(materials.Count - 1).id, SB.D * L, SB.D * L, SB.tP * L, SB.E * F)  'Inputs hollow section//CHECKED
                    End If
                Next
            End If
        End Sub


    End Class

End Module
