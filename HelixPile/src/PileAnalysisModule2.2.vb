Partial Module PileAnalysisModule2
    Partial Public Class PileModel
#Region "NH VARIABLES"
#End Region
#Region "Friend MEMBERS"
#End Region
#Region "Friend FUNCTIONS"
        ''' <summary>
        ''' Fills _materials and _sections for a circular steel shaft, adding to whatever the lists
        ''' already hold. Materials are added first because the section calls below read material
        ''' ids back out of _materials by position. Which extra materials and sections are added
        ''' depends on pile.ShaftIsGrouted, anchor.HasExternalPipe and anchor.HasExternalRC. The
        ''' grouted and external branches also set model fields (_freeLength, _groutedLength,
        ''' SubStepCount, MaxMtop, _externalLength, StepCount, LrcONLY), which otherwise keep their
        ''' earlier values.
        ''' </summary>
        Public Sub steelPipeInput(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Dim esf1 As Double, esf2 As Double
            ' esf1 scales stress-like inputs such as strengths and moduli. If UnitSystem equals
            ' any of three resource values, esf1 comes from the length factor: a resource constant
            ' divided by GeneralInfo.x raised to a resource exponent. Otherwise GeneralInfo.s is
            ' used as is. Or does not short-circuit, so all three comparisons are always
            ' evaluated.
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then esf1 = BinaryResources.GetDouble(9) / System.Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else esf1 = CountryLookup.GeneralInfo.s
            ' esf2 scales lengths (diameters, thicknesses, heights). pp is a copy of esf1, so
            ' strengths and moduli always share one factor. For example, with esf1 = 2, Fy = 50
            ' and E = 200 the steel receives 100 and 400.
            esf2 = CountryLookup.GeneralInfo.x
            Dim pp As Double = esf1
            'Define the materials
            _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2624)
            ' The steel material is created whatever the flags are, and it is the first material
            ' this call adds. The section calls below refer to it by a fixed position in
            ' _materials rather than by searching the list.
            _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(anchor.Fy * pp, anchor.E * esf1) 'steel
            ' Grout gets two models that share the same grout strength, modulus and middle
            ' resource argument: a plain concPopovic entry and a concLiangCir confined entry.
            If pile.ShaftIsGrouted = True Then
                _materials.Add(New concPopovic) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2625)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(anchor.Fc * pp, BinaryResources.GetDouble(679), anchor.Ec * esf1) 'grout
                _materials.Add(New concLiangCir) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2626)
                ' The confined model also takes the steel yield, anchor.SectionType and the scaled
                ' outer diameter and wall thickness, so the confinement it represents depends on
                ' the tube that encloses the grout.
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconfinedConcrete(anchor.Fc * pp, BinaryResources.GetDouble(679), anchor.Ec * esf1, anchor.Fy * pp, anchor.SectionType, anchor.Dp * esf2, anchor.Tp * esf2) 'confined grout
            End If
            ' The external reinforced-concrete materials come from the CountryLookup.Concrete and
            ' CountryLookup.RebarSteel tables, at the indices stored on anchor.RC. Their ids are
            ' the same resource values the concreteCirc sections below pass to
            ' inputConcreteCircular, which is how those sections find them.
            If anchor.HasExternalRC = True Then
                _materials.Add(New concPopovic()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2627)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(CountryLookup.Concrete(anchor.RC.ConcMatIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1) 'concrete
                _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2628)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(CountryLookup.RebarSteel(anchor.RC.RebarMatIndex).Fc * pp, CountryLookup.RebarSteel(anchor.RC.RebarMatIndex).E * esf1) 'rebar
            End If
            'Define the sections
            _sections.Add(New SteelPipe()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelPipe(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), BinaryResources.GetInt(1), (anchor.Dp - BinaryResources.GetDouble(11) * anchor.Tp) * esf2, anchor.Dp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            ' In the grouted branch, _groutedLength is the free length plus the fixed length minus
            ' the grout offset, converted to Single. For Lfree = 3, Lfix = 5 and ShaftGrout_Offset
            ' = 0.5 it is 7.5. The section added next combines steel, confined grout and plain
            ' grout. It also takes the grout diameter and grout modulus, so the composite
            ' stiffness includes the grout.
            If pile.ShaftIsGrouted = True Then
                'ASSUMPTION: Mixed free_and_fixed length pile is always considered to have grout
                ' for the the fixed part of the section: confined section
                'For the free part of the section, if shaft is not grouted: only steel is considered in the moment capacity section
                'For the free part of the section, if shaft is grouted: confined section is the moment capacity section
                'Force capacity of the section: the envelope of three sections (grout alone, concrete alone, and grout+concrete+steel) in each translational direction
                'In terms of interaction between the torsion and axial capacity, each capacity section in torion is paired with the counterpart section in axial capacity
                _freeLength = pile.Lfree : _groutedLength = CSng(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset) : SubStepCount = BinaryResources.GetInt(0)
                ' The three material ids are read from fixed positions in _materials, so the order
                ' of the Add calls above decides which material fills each slot. Adding a material
                ' earlier, or calling this method after other materials are already in the list,
                ' changes what the section points at.
                _sections.Add(New SteelPipe() With {.MaterialTag = BinaryResources.GetInt(3)}) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelPipe(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(3)).id, _materials(BinaryResources.GetInt(0)).id, (anchor.Dp - BinaryResources.GetDouble(11) * anchor.Tp) * esf2, anchor.Dp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            ' The external-pipe and external-RC branches exclude each other: if both flags are
            ' set, only the pipe branch runs. Both branches set MaxMtop and _externalLength, but
            ' only the pipe branch resets StepCount.
            If anchor.HasExternalPipe = True Then
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal : StepCount = BinaryResources.GetInt(0)
                ' This is the same core pipe as the base section, with the scaled external pipe
                ' diameter and thickness in the last two slots. The grout slots get the same
                ' resource value the base section uses for them.
                _sections.Add(New SteelPipe() With {.MaterialTag = BinaryResources.GetInt(2)}) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelPipe(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), BinaryResources.GetInt(1), (anchor.Dp - BinaryResources.GetDouble(11) * anchor.Tp) * esf2, anchor.Dp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
            ElseIf anchor.HasExternalRC = True Then
                ' The RC jacket is a concreteCirc built from the RC height and from the
                ' reinforcement stop at a fixed index: its centre coordinate, its Position2, and
                ' its bar area. The bar area is scaled by esf2 raised to a resource exponent
                ' rather than by esf2 alone, because it is an area, not a length.
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal
                Dim sect As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(16)}
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                ' InputPipe puts the steel core inside the same concreteCirc, so one section
                ' carries the jacket, its bars and the pipe.
                sect.InputPipe(_materials(BinaryResources.GetInt(1)).id, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1) : sect.MaterialTag = BinaryResources.GetInt(16) : _sections.Add(sect)
                'Add RC:: reinforced concrete for skin friction./ RC:: outermost section
                If pile.LrcONLY > BinaryResources.GetDouble(8) Then
                    LrcONLY = pile.LrcONLY
                    'Add RC only:: reinforced concrete for skin friction.
                    Dim sect2 As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(17)}
                    sect2.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                    sect2.MaterialTag = BinaryResources.GetInt(17) : _sections.Add(sect2)
                End If
            End If
            ' When a sleeve or jacket exists together with grout, a final section combining all
            ' parts is added. In the pipe case it gets steel, confined grout and plain grout ids
            ' together with the external pipe size, and Exit Sub then returns. Like Or, And
            ' evaluates both sides.
            If anchor.HasExternalPipe = True And pile.ShaftIsGrouted = True Then
                _sections.Add(New SteelPipe() With {.MaterialTag = BinaryResources.GetInt(15)})
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelPipe(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(3)).id, _materials(BinaryResources.GetInt(0)).id, (anchor.Dp - BinaryResources.GetDouble(11) * anchor.Tp) * esf2, anchor.Dp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
                Exit Sub
            ElseIf anchor.HasExternalRC = True And pile.ShaftIsGrouted = True Then
                ' For RC plus grout, this concreteCirc repeats the jacket inputs and adds the
                ' steel core through InputPipe. No MaterialTag is assigned to it in this method.
                Dim sect As New concreteCirc()
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                sect.InputPipe(_materials(BinaryResources.GetInt(1)).id, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1) : _sections.Add(sect)
            End If
        End Sub
        ''' <summary>
        ''' Follows the same flow as steelPipeInput, but for a solid square bar. Grout gets only the
        ''' plain concPopovic model, and no external RC materials are created. In the RC branch the
        ''' bar is embedded as a square steel patch with an added stiffness term, and LrcONLY is
        ''' copied whenever that branch runs.
        ''' </summary>
        Public Sub squareSolidInput(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Dim esf1 As Double, esf2 As Double
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then esf1 = BinaryResources.GetDouble(9) / System.Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else esf1 = CountryLookup.GeneralInfo.s
            esf2 = CountryLookup.GeneralInfo.x
            Dim pp As Double = esf1
            'Define the materials
            _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2624)
            _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(anchor.Fy * pp, anchor.E * esf1) 'steel
            ' Only the plain grout model is added for a solid bar, so a grouted solid section
            ' refers to two materials instead of three.
            If pile.ShaftIsGrouted = True Then
                _materials.Add(New concPopovic) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2625)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(anchor.Fc * pp, BinaryResources.GetDouble(679), anchor.Ec * esf1) 'grout
            End If
            'Define the sections
            _sections.Add(New SteelSolidSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelSolidSquare(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), anchor.Dp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            ' The grouted solid section takes the steel and grout ids from fixed positions in
            ' _materials, plus the scaled grout diameter and the grout modulus. _groutedLength
            ' follows the same rule as for pipes: free plus fixed length, minus the offset.
            If pile.ShaftIsGrouted = True Then
                'ASSUMPTION: Mixed free_and_fixed length pile is always considered to have grout
                ' for the the fixed part of the section: confined section
                'For the free part of the section, if shaft is not grouted: only steel is considered in the moment capacity section
                'For the free part of the section, if shaft is grouted: confined section is the moment capacity section
                'Force capacity of the section: the envelope of three sections (grout alone, concrete alone, and grout+concrete+steel) in each translational direction
                'In terms of interaction between the torsion and axial capacity, each capacity section in torion is paired with the counterpart section in axial capacity
                _freeLength = pile.Lfree : _groutedLength = CSng(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset) : SubStepCount = BinaryResources.GetInt(0)
                _sections.Add(New SteelSolidSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelSolidSquare(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(0)).id, anchor.Dp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            If anchor.HasExternalPipe = True Then
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal : StepCount = BinaryResources.GetInt(0)
                ' The external pipe is passed as the last two arguments around the same solid
                ' core, and the grout slots keep the base-section resource value.
                _sections.Add(New SteelSolidSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelSolidSquare(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), anchor.Dp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
            ElseIf anchor.HasExternalRC = True Then
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal
                LrcONLY = pile.LrcONLY
                Dim sect As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(16)}
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                ' The solid core is placed inside the concrete section as a square patch that runs
                ' from -esfx/k to +esfx/k on both axes, where esfx is the scaled bar width and k a
                ' resource divisor. The same resource count is passed for both directions. The
                ' core's flexural contribution is then added to _momentOfInertia: the scaled steel
                ' modulus over a resource divisor, times a resource multiple of esfx raised to a
                ' resource power.
                Dim esfx As Double = anchor.Dp * esf2 : sect.InputSqPatch(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(42), BinaryResources.GetInt(42), -esfx / BinaryResources.GetDouble(11), -esfx / BinaryResources.GetDouble(11), esfx / BinaryResources.GetDouble(11), esfx / BinaryResources.GetDouble(11)) : sect._momentOfInertia = sect._momentOfInertia + anchor.E * esf1 / BinaryResources.GetDouble(230) * (BinaryResources.GetDouble(138) * esfx ^ BinaryResources.GetDouble(15)) : _sections.Add(sect)
                'Add RC only:: reinforced concrete for skin friction.
                If pile.LrcONLY > BinaryResources.GetDouble(8) Then
                    Dim sect2 As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(17)}
                    sect2.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                    sect2.MaterialTag = BinaryResources.GetInt(17) : _sections.Add(sect2)
                End If
            End If
            ' When the sleeve and grout are both present, this combined solid section takes steel
            ' and grout ids, the grout diameter and modulus, and the external pipe size, then
            ' returns.
            If anchor.HasExternalPipe = True And pile.ShaftIsGrouted = True Then
                _sections.Add(New SteelSolidSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelSolidSquare(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(0)).id, anchor.Dp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
                Exit Sub
            ElseIf anchor.HasExternalRC = True And pile.ShaftIsGrouted = True Then
                Dim sect As New concreteCirc()
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                ' This repeats the core patch and the stiffness addition from the jacket-only
                ' case, for the jacket section used when grout is also present.
                Dim esfx As Double = anchor.Dp * esf2 : sect.InputSqPatch(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(42), BinaryResources.GetInt(42), -esfx / BinaryResources.GetDouble(11), -esfx / BinaryResources.GetDouble(11), esfx / BinaryResources.GetDouble(11), esfx / BinaryResources.GetDouble(11)) : sect._momentOfInertia = sect._momentOfInertia + anchor.E * esf1 / BinaryResources.GetDouble(230) * (BinaryResources.GetDouble(138) * esfx ^ BinaryResources.GetDouble(15)) : _sections.Add(sect)
            End If
        End Sub
        ''' <summary>
        ''' Follows the same flow as steelPipeInput, but for a hollow square tube.
        ''' inputSteelHollowSquare takes the outer width and wall thickness directly rather than an
        ''' inner and outer diameter pair. The confined grout uses ConcLiangRec. In the RC branch
        ''' the tube is embedded with InputHS, and LrcONLY is copied whenever that branch runs.
        ''' </summary>
        Public Sub squareHollowInput(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Dim esf1 As Double, esf2 As Double
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then esf1 = BinaryResources.GetDouble(9) / System.Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else esf1 = CountryLookup.GeneralInfo.s
            esf2 = CountryLookup.GeneralInfo.x
            Dim pp As Double = esf1
            'Define the materials
            _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2624)
            _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(anchor.Fy * pp, anchor.E * esf1) 'steel
            If pile.ShaftIsGrouted = True Then
                _materials.Add(New concPopovic) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2625)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(anchor.Fc * pp, BinaryResources.GetDouble(679), anchor.Ec * esf1) 'grout 
                ' ConcLiangRec takes the same argument list as the circular confined model,
                ' including anchor.SectionType and the scaled width and wall thickness.
                _materials.Add(New ConcLiangRec) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2626)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconfinedConcrete(anchor.Fc * pp, BinaryResources.GetDouble(679), anchor.Ec * esf1, anchor.Fy * pp, anchor.SectionType, anchor.Dp * esf2, anchor.Tp * esf2) 'confined grout
            End If
            If anchor.HasExternalRC = True Then
                _materials.Add(New concPopovic()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2627)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(CountryLookup.Concrete(anchor.RC.ConcMatIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1) 'concrete
                _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(2628)
                _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(CountryLookup.RebarSteel(anchor.RC.RebarMatIndex).Fc * pp, CountryLookup.RebarSteel(anchor.RC.RebarMatIndex).E * esf1) 'rebar
            End If
            'Define the sections
            _sections.Add(New SteelHollowSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelHollowSquare(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), BinaryResources.GetInt(1), anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            If pile.ShaftIsGrouted = True Then
                'ASSUMPTION: Mixed free_and_fixed length pile is always considered to have grout
                ' for the the fixed part of the section: confined section
                'For the free part of the section, if shaft is not grouted: only steel is considered in the moment capacity section
                'For the free part of the section, if shaft is grouted: confined section is the moment capacity section
                'Force capacity of the section: the envelope of three sections (grout alone, concrete alone, and grout+concrete+steel) in each translational direction
                'In terms of interaction between the torsion and axial capacity, each capacity section in torion is paired with the counterpart section in axial capacity         
                _freeLength = pile.Lfree : _groutedLength = CSng(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset) : SubStepCount = BinaryResources.GetInt(0)
                ' The grouted tube section reads steel, confined grout and plain grout ids from
                ' the same fixed positions as the pipe version, so it depends on the same Add
                ' order.
                _sections.Add(New SteelHollowSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelHollowSquare(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(3)).id, _materials(BinaryResources.GetInt(0)).id, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            If anchor.HasExternalPipe = True Then
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal : StepCount = BinaryResources.GetInt(0)
                _sections.Add(New SteelHollowSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelHollowSquare(_materials(BinaryResources.GetInt(1)).id, BinaryResources.GetInt(1), BinaryResources.GetInt(1), anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1), anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
            ElseIf anchor.HasExternalRC = True Then
                MaxMtop = BinaryResources.GetFloat(20) : _externalLength = pile.Lexternal
                LrcONLY = pile.LrcONLY
                Dim sect As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(16)}
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                ' InputHS receives the scaled width twice, once for each side of the square tube,
                ' followed by the wall thickness and the scaled steel modulus.
                sect.InputHS(_materials(BinaryResources.GetInt(1)).id, anchor.Dp * esf2, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1) : _sections.Add(sect)
                'Add RC only:: reinforced concrete for skin friction.
                If pile.LrcONLY > BinaryResources.GetDouble(8) Then
                    Dim sect2 As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(17)}
                    sect2.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                    sect2.MaterialTag = BinaryResources.GetInt(17) : _sections.Add(sect2)
                End If
            End If
            If anchor.HasExternalPipe = True And pile.ShaftIsGrouted = True Then
                _sections.Add(New SteelHollowSquare() With {.MaterialTag = BinaryResources.GetInt(15)})
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelHollowSquare(_materials(BinaryResources.GetInt(1)).id, _materials(BinaryResources.GetInt(3)).id, _materials(BinaryResources.GetInt(0)).id, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1, pile.ShaftGroutDiameter * esf2, anchor.Ec * esf1, anchor.ExternalPipe.Dp * esf2, anchor.ExternalPipe.Tp * esf2)
                Exit Sub
            ElseIf anchor.HasExternalRC = True And pile.ShaftIsGrouted = True Then
                ' Unlike the matching pipe branch, this grouted RC section is given a MaterialTag
                ' when it is created.
                Dim sect As New concreteCirc() With {.MaterialTag = BinaryResources.GetInt(0)}
                sect.inputConcreteCircular(BinaryResources.GetInt(2627), BinaryResources.GetInt(2627), BinaryResources.GetInt(2628), anchor.RC.Height * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).CentreCoord * esf2, anchor.RC.RStop(BinaryResources.GetInt(1)).Position2, anchor.RC.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * System.Math.Pow(esf2, BinaryResources.GetDouble(11)), CountryLookup.Concrete(anchor.RC.ConcMatIndex).E * esf1)
                sect.InputHS(_materials(BinaryResources.GetInt(1)).id, anchor.Dp * esf2, anchor.Dp * esf2, anchor.Tp * esf2, anchor.E * esf1) : _sections.Add(sect)
            End If
        End Sub
        '--------------------------------------------------------------------------------------
        Public Sub steelSectionNh(ByVal context As Object, ByVal sectionIndex As Object)
            ' Builds materials and one section for a non-helical section chosen by sectionIndex
            ' from CountryLookup.NonHelicalSections. Unlike the helical routines, material ids are
            ' computed from the list size, and sections find materials by offsets from the end of
            ' _materials. This keeps the links correct even when the list already holds other
            ' materials.
            Dim esf1 As Double, esf2 As Double = CountryLookup.GeneralInfo.x
            'SI system
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then esf1 = BinaryResources.GetDouble(9) / System.Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else esf1 = CountryLookup.GeneralInfo.s
            Dim pp As Double = esf1
            'Define the materials
            Dim nhSection As SteelBeamXml.SteelBeamSection = CType(CallByName(CountryLookup.NonHelicalSections(sectionIndex), TextDecoder.Decode("", 59596), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}), SteelBeamXml.SteelBeamSection)
            Dim groutDiameter As Single = CSng(CallByName(CountryLookup.NonHelicalSections(sectionIndex), TextDecoder.Decode("", 62644), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
            Dim concreteIndex As Integer = CInt(CallByName(CountryLookup.NonHelicalSections(sectionIndex), TextDecoder.Decode("", 62256), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
            ' Each id is a resource base plus _materials.Count taken after the Add, so materials
            ' added one after another get consecutive ids. Steel and plain concrete are always
            ' added before the type switch.
            _materials.Add(New steel01()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputsteel(nhSection.Fy * pp, nhSection.E * esf1)
            _materials.Add(New concPopovic) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(CountryLookup.Concrete(concreteIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(concreteIndex).E * esf1)
            ' Type selects the shape. Any value other than the three cases adds no section,
            ' leaving only the steel and concrete materials in the list.
            Select Case nhSection.Type
                Case 1 ' circular
                    _materials.Add(New concLiangCir) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputconfinedConcrete(CountryLookup.Concrete(concreteIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(concreteIndex).E * esf1, nhSection.Fy * pp, nhSection.Type, nhSection.D * esf2, nhSection.tP * esf2)
                    ' Offsets counted back from the end of _materials choose among the three
                    ' materials just added, so their relative add order must be kept. The inner
                    ' diameter is D less a resource multiple of tP, and both are scaled by esf2.
                    _sections.Add(New SteelPipe()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelPipe(_materials(_materials.Count - BinaryResources.GetInt(2)).id, _materials(_materials.Count - BinaryResources.GetInt(0)).id, _materials(_materials.Count - BinaryResources.GetInt(3)).id, (nhSection.D - BinaryResources.GetDouble(11) * nhSection.tP) * esf2, nhSection.D * esf2, nhSection.E * esf1, groutDiameter * esf2, CountryLookup.Concrete(concreteIndex).E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                Case 2 ' rectangular
                    _materials.Add(New ConcLiangRec) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputconfinedConcrete(CountryLookup.Concrete(concreteIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(concreteIndex).E * esf1, nhSection.Fy * pp, nhSection.Type, nhSection.D * esf2, nhSection.tP * esf2)
                    ' The rectangular case mirrors the circular one, with ConcLiangRec and a
                    ' hollow square section that takes D and tP directly.
                    _sections.Add(New SteelHollowSquare()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelHollowSquare(_materials(_materials.Count - BinaryResources.GetInt(2)).id, _materials(_materials.Count - BinaryResources.GetInt(0)).id, _materials(_materials.Count - BinaryResources.GetInt(3)).id, nhSection.D * esf2, nhSection.tP * esf2, nhSection.E * esf1, groutDiameter * esf2, CountryLookup.Concrete(concreteIndex).E * esf1, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                Case 0 'i-beam
                    _materials.Add(New concPopovic) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputconcrete(CountryLookup.Concrete(concreteIndex).Fc * pp, BinaryResources.GetDouble(679), CountryLookup.Concrete(concreteIndex).E * esf1)
                    ' The I-beam case adds a second plain concPopovic instead of a confined model.
                    ' It passes flange and web sizes scaled by esf2, while J and Iyy are passed
                    ' with no scaling.
                    _sections.Add(New steelIbeam()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputSteelIbeam(_materials(_materials.Count - BinaryResources.GetInt(2)).id, _materials(_materials.Count - BinaryResources.GetInt(3)).id, _materials(_materials.Count - BinaryResources.GetInt(0)).id, nhSection.bf * esf2, nhSection.tf * esf2, nhSection.D * esf2, nhSection.tw * esf2, nhSection.E * esf1, nhSection.J, nhSection.Iyy, groutDiameter * esf2, CountryLookup.Concrete(concreteIndex).E * esf1)
            End Select
        End Sub
        ''' <summary>
        ''' Adds a stone-column material built from the rValues and etValues arrays, then a circular
        ''' section that uses it. The diameter is multiplied by esf2 through late binding on Object
        ''' and then converted with CDbl.
        ''' </summary>
        Public Sub StoneCirSectionNH(ByVal pile As Object, ByVal layer As Object, ByVal diameter As Object, ByRef rValues As Object, ByRef etValues As Object)
            Dim esf1 As Double, esf2 As Double = CountryLookup.GeneralInfo.x
            'SI system
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then esf1 = BinaryResources.GetDouble(9) / System.Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else esf1 = CountryLookup.GeneralInfo.s
            'Define the materials
            _materials.Add(New StoneColumnMultiLinear()) : _materials(_materials.Count - BinaryResources.GetInt(0)).id = BinaryResources.GetInt(719) + _materials.Count : _materials(_materials.Count - BinaryResources.GetInt(0)).inputStoneColumn(rValues, etValues)
            ' The section modulus is a resource multiple of the Concrete table entry at a fixed
            ' index, scaled by esf1. It is not read from the stone-column material just added.
            _sections.Add(New StoneColumnCirc()) : _sections(_sections.Count - BinaryResources.GetInt(0)).inputStoneCircular(_materials(_materials.Count - BinaryResources.GetInt(0)).id, CDbl(diameter * esf2), BinaryResources.GetDouble(16) * CountryLookup.Concrete(BinaryResources.GetInt(1)).E * esf1)
        End Sub
#End Region
    End Class
End Module
