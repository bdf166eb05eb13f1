Imports CBIOS4NET.STAAD_V22
Imports CBIOS4NET.ETABS2018
Imports DeepEx2.Bib

Partial Module PileAnalysisModule2
    Partial Public Class PileModel
        ' GeneralInfo.UnitSystem numbers whose rebar takes the 7850 density, as the twin section routines
        ' of MOD_PyPile.3 test them (1, 5 and 3, in the callers' order b, g, s).
        Private Enum eUnitSystemTypes
            b = 1
            s = 3
            g = 5
        End Enum

        ''' <summary>
        ''' Appends three materials to _materials (a Steel01, then two concPopovic) and one
        ''' concreteCirc to _sections, then optionally attaches steel profiles to that section;
        ''' sectionIndex selects the CountryLookup.NonHelicalSections entry. The section finds its
        ''' materials by position from the end of the list, so the three material additions must
        ''' stay in this order.
        ''' </summary>
        Public Sub ConcreteCirSectionNH(owner As Object, sectionIndex As Object)
            ' Scale factors built from GeneralInfo x: k = x^3 (applied to J), kk = x^1.5 (applied
            ' to RebarX) and m = x (applied to lengths). For x = 4 they are 64, 8 and 4.
            Dim k As Double = CountryLookup.GeneralInfo().x ^ 3
            Dim kk As Double = CountryLookup.GeneralInfo().x ^ 1.5
            Dim m As Double = CountryLookup.GeneralInfo().x
            Dim rebarDensity As Double
            ' For UnitSystem 1, 3 or 5 the factor is 7850 / x^1.5, e.g. 7850 for x = 1 and 7850 /
            ' 8 = 981.25 for x = 4; any other unit system takes GeneralInfo s unchanged. The same
            ' value also scales every modulus below.
            If CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.b Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.g Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.s Then
                rebarDensity = 7850 / CountryLookup.GeneralInfo().x ^ 1.5
            Else
                rebarDensity = CountryLookup.GeneralInfo().s
            End If
            ' c holds the same value and multiplies the strengths (Fc, Fy), while rebarDensity
            ' multiplies the moduli (E), so both always scale by one factor.
            Dim c As Double = rebarDensity
            Dim dia As Single = CountryLookup.NonHelicalSections(sectionIndex).Dia
            Dim concrete_index As Integer = CountryLookup.NonHelicalSections(sectionIndex).ConcreteMaterial
            Dim barMat As Integer = CountryLookup.NonHelicalSections(sectionIndex).RebarMaterial
            Dim RebarX As Single = CountryLookup.NonHelicalSections(sectionIndex).RebarX
            Dim coverThickness As Single = CountryLookup.NonHelicalSections(sectionIndex).Cover
            Dim Rebar_Step As Single = CountryLookup.NonHelicalSections(sectionIndex).Rebar_Step
            ' Ids are 1000 plus the list count after the Add, so on an empty list the steel gets
            ' 1001 and the two concretes 1002 and 1003. Nothing here clears _materials, so later
            ' calls keep raising the ids.
            Me._materials.Add(New HelixPile.Steel01())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputsteel(CountryLookup.RebarSteel(barMat).Fc * c, CountryLookup.RebarSteel(barMat).E * rebarDensity)
            ' Two identical concPopovic materials are built from the same Concrete entry, each
            ' with 750 (1500 / 2) as the second argument.
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._sections.Add(New HelixPile.concreteCirc())
            ' Arguments go last concrete id, steel id (Count - 3), first concrete id (Count - 2).
            ' Diameter and cover are scaled by m, RebarX by kk, and Rebar_Step is passed unscaled.
            Me._sections.Last().inputConcreteCircular(Me._materials.Last().id, Me._materials(Me._materials.Count - 3).id, Me._materials(Me._materials.Count - 2).id, dia * m, coverThickness * m, Rebar_Step, RebarX * kk, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            ' Each profile gets its own Steel01 material and is attached to _sections.Last(),
            ' which is the section added just above. An empty NonHelicalSectionDef runs no
            ' iterations.
            If CountryLookup.NonHelicalSections(sectionIndex).SectionProfile Then
                For j As Integer = 1 To CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef.Count
                    Dim profile_section As SteelBeamXml.SteelBeamSection = CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef(j - 1).Profile
                    Me._materials.Add(New HelixPile.Steel01())
                    Me._materials.Last().id = 1000 + Me._materials.Count
                    Me._materials.Last().inputsteel(profile_section.Fy * c, profile_section.E * rebarDensity)
                    ' Type 0 adds an I-beam with J scaled by k, 1 adds a pipe, and 3 adds a hollow
                    ' shape with D for both outer sides. For any other Type the material is still
                    ' added but no shape is attached.
                    If profile_section.Type = 0 Then
                        Me._sections.Last().InputIbeam(Me._materials.Last().id, profile_section.bf * m, profile_section.D * m, profile_section.tw * m, profile_section.tf * m, profile_section.E * rebarDensity, profile_section.J * k)
                    ElseIf profile_section.Type = 1 Then
                        Me._sections.Last().InputPipe(Me._materials.Last().id, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    ElseIf profile_section.Type = 3 Then
                        Me._sections.Last().InputHS(Me._materials.Last().id, profile_section.D * m, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same material sequence and id scheme as ConcreteCirSectionNH, but builds a
        ''' ConcreteCirHollow that also takes the entry's Thickness.
        ''' </summary>
        Public Sub ConcreteCirHollowSectionNH(owner As Object, sectionIndex As Object)
            Dim k As Double = CountryLookup.GeneralInfo().x ^ 3
            Dim kk As Double = CountryLookup.GeneralInfo().x ^ 1.5
            Dim m As Double = CountryLookup.GeneralInfo().x
            Dim rebarDensity As Double
            If CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.b Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.g Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.s Then
                rebarDensity = 7850 / CountryLookup.GeneralInfo().x ^ 1.5
            Else
                rebarDensity = CountryLookup.GeneralInfo().s
            End If
            Dim c As Double = rebarDensity
            Dim dia As Single = CountryLookup.NonHelicalSections(sectionIndex).Dia
            Dim concrete_index As Integer = CountryLookup.NonHelicalSections(sectionIndex).ConcreteMaterial
            Dim barMat As Integer = CountryLookup.NonHelicalSections(sectionIndex).RebarMaterial
            Dim RebarX As Single = CountryLookup.NonHelicalSections(sectionIndex).RebarX
            Dim coverThickness As Single = CountryLookup.NonHelicalSections(sectionIndex).Cover
            Dim Rebar_Step As Single = CountryLookup.NonHelicalSections(sectionIndex).Rebar_Step
            Dim thickness As Single = CountryLookup.NonHelicalSections(sectionIndex).Thickness
            Me._materials.Add(New HelixPile.Steel01())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputsteel(CountryLookup.RebarSteel(barMat).Fc * c, CountryLookup.RebarSteel(barMat).E * rebarDensity)
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._sections.Add(New HelixPile.ConcreteCirHollow())
            ' Thickness comes before the diameter in this call; it and the cover are scaled by m
            ' like the diameter.
            Me._sections.Last().inputConcreteCircularHollow(Me._materials.Last().id, Me._materials(Me._materials.Count - 3).id, Me._materials(Me._materials.Count - 2).id, thickness * m, dia * m, coverThickness * m, Rebar_Step, RebarX * kk, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            If CountryLookup.NonHelicalSections(sectionIndex).SectionProfile Then
                For j As Integer = 1 To CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef.Count
                    Dim profile_section As SteelBeamXml.SteelBeamSection = CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef(j - 1).Profile
                    Me._materials.Add(New HelixPile.Steel01())
                    Me._materials.Last().id = 1000 + Me._materials.Count
                    Me._materials.Last().inputsteel(profile_section.Fy * c, profile_section.E * rebarDensity)
                    If profile_section.Type = 0 Then
                        Me._sections.Last().InputIbeam(Me._materials.Last().id, profile_section.bf * m, profile_section.D * m, profile_section.tw * m, profile_section.tf * m, profile_section.E * rebarDensity, profile_section.J * k)
                    ElseIf profile_section.Type = 1 Then
                        Me._sections.Last().InputPipe(Me._materials.Last().id, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    ElseIf profile_section.Type = 3 Then
                        Me._sections.Last().InputHS(Me._materials.Last().id, profile_section.D * m, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same material sequence as the circular routines, but builds a ConcreteRec. Here Dia is
        ''' read as the width, Length as the length and ShowOption as the angle.
        ''' </summary>
        Public Sub ConcreteRectSectionNH(owner As Object, sectionIndex As Object)
            Dim k As Double = CountryLookup.GeneralInfo().x ^ 3
            Dim kk As Double = CountryLookup.GeneralInfo().x ^ 1.5
            Dim m As Double = CountryLookup.GeneralInfo().x
            Dim rebarDensity As Double
            If CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.b Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.g Or CountryLookup.GeneralInfo().UnitSystem = eUnitSystemTypes.s Then
                rebarDensity = 7850 / CountryLookup.GeneralInfo().x ^ 1.5
            Else
                rebarDensity = CountryLookup.GeneralInfo().s
            End If
            Dim c As Double = rebarDensity
            Dim width As Single = CountryLookup.NonHelicalSections(sectionIndex).Dia
            Dim length As Single = CountryLookup.NonHelicalSections(sectionIndex).Length
            Dim concrete_index As Integer = CountryLookup.NonHelicalSections(sectionIndex).ConcreteMaterial
            Dim barMat As Integer = CountryLookup.NonHelicalSections(sectionIndex).RebarMaterial
            Dim coverThickness As Single = CountryLookup.NonHelicalSections(sectionIndex).Cover
            Dim Angle As Single = CountryLookup.NonHelicalSections(sectionIndex).ShowOption
            Dim Rebar_Step As Single = CountryLookup.NonHelicalSections(sectionIndex).Rebar_Step
            ' The rebar counts come from AV and AN cubed, times 1000, halved. For example AV = 0.1
            ' gives 0.001 * 1000 / 2 = 0.5, and the result is stored as Single.
            Dim No_rebar_width As Single = CountryLookup.NonHelicalSections(sectionIndex).AV ^ 3 * 1000.0 / 2
            Dim No_rebar_length As Single = CountryLookup.NonHelicalSections(sectionIndex).AN ^ 3 * 1000.0 / 2
            Me._materials.Add(New HelixPile.Steel01())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputsteel(CountryLookup.RebarSteel(barMat).Fc * c, CountryLookup.RebarSteel(barMat).E * rebarDensity)
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._materials.Add(New HelixPile.concPopovic())
            Me._materials.Last().id = 1000 + Me._materials.Count
            Me._materials.Last().inputconcrete(CountryLookup.Concrete(concrete_index).Fc * c, 1500 / 2, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            Me._sections.Add(New HelixPile.ConcreteRec())
            ' Width, length and cover are scaled by m. Angle goes in unscaled, 0 goes in the slot
            ' after it, and only the width-based rebar value is passed, multiplied by kk.
            Me._sections.Last().inputConcreteRectangular(Me._materials.Last().id, Me._materials(Me._materials.Count - 3).id, Me._materials(Me._materials.Count - 2).id, width * m, length * m, coverThickness * m, Angle, 0, No_rebar_width * kk, CountryLookup.Concrete(concrete_index).E * rebarDensity)
            If CountryLookup.NonHelicalSections(sectionIndex).SectionProfile Then
                For j As Integer = 1 To CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef.Count
                    Dim profile_section As SteelBeamXml.SteelBeamSection = CountryLookup.NonHelicalSections(sectionIndex).NonHelicalSectionDef(j - 1).Profile
                    Me._materials.Add(New HelixPile.Steel01())
                    Me._materials.Last().id = 1000 + Me._materials.Count
                    Me._materials.Last().inputsteel(profile_section.Fy * c, profile_section.E * rebarDensity)
                    If profile_section.Type = 0 Then
                        Me._sections.Last().InputIbeam(Me._materials.Last().id, profile_section.bf * m, profile_section.D * m, profile_section.tw * m, profile_section.tf * m, profile_section.E * rebarDensity, profile_section.J * k)
                    ElseIf profile_section.Type = 1 Then
                        Me._sections.Last().InputPipe(Me._materials.Last().id, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    ElseIf profile_section.Type = 3 Then
                        Me._sections.Last().InputHS(Me._materials.Last().id, profile_section.D * m, profile_section.D * m, profile_section.tP * m, profile_section.E * rebarDensity)
                    End If
                Next
            End If
        End Sub
    End Class

End Module
