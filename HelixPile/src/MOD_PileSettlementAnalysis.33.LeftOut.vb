' Computes the axial structural capacity of a pile section and writes each step to the formula
' builder passed as MyXML. Timber sections take an early-return path. Other sections add up terms
' for net concrete (compression only), each steel beam and the longitudinal reinforcement. The
' total may then be raised to the value found when the casing is ignored, and is finally adjusted
' for prestress. Every term is a stress from C.ReturnDesignFy_Material times an area times
' MyI.ConvFY, so all terms share one unit. The steel function returns the same product for a
' single beam section.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
#Region "Prestressed and Concrete Structural Pile Capacity"
        ''' <summary>
        ''' Can be used to calculate structural capacity for Timber, prescast reinforced and prestressed concrete steel and composite piles
        ''' </summary>
        ''' <param name="HA">Analysis settings</param>
        ''' <param name="SP">Helical pile</param>
        ''' <param name="LoadType">Load type</param>
        ''' <param name="C">Pile structural resistance factors</param>
        ''' <param name="MyI">Project information</param>
        ''' <param name="CSEC">Concrete section</param>
        ''' <param name="MyXML">Xml file for results</param>
        ''' <returns>Allowable concrete or composite pile load</returns>
        Public Function AxialCapacityWithPileSTRcodeConcTimb(ByRef HA As Helical_Analysis_Settings, ByRef SP As Helical_Pile, ByRef LoadType As Integer,
                                                             ByRef C As BuildingCodeTables.CodeSet, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef CSEC As ConcreteSection,
                                                             ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef IsConfinedByRock As Boolean, Optional ByVal Atapered As Single = 0) As Double
            Dim Fy As Double
            Dim PreStrIsDesigning As Boolean = False 'no allowed for prestress only, all load resistance outside of prestress
            Dim A As Double = 0
            Dim CheckMoreMaterials As Integer
            Dim Fco As Double
            Dim kf As Double
            Dim Cm As Double
            Dim PileShapeCorFactor As Double = 1

            Dim Fc, Cf, Fst, As1, AreaInt, Ry As Double
            Dim NoPrestressing As Double

            Dim Ainternal As Double
            Dim Awhole As Double
            Dim DefNomenFactor As Double
            Dim IsInternal As Boolean

            Dim Total, TotalIntOnly, C1 As Double

            Dim D As Double
            Dim Fy2 As Double
            Dim Fy3 As Double
            Dim A2 As Double = 0
            Dim Ry2 As Double = 0
            Dim TotAc As Double = 0
            Dim ConcFc As Double
            Dim ConcIncCap As Double = 0
            Dim Hexternal As Double 'Min or casing and section diameter

            ' The heading is written before any branch, so every path, including the timber early
            ' return, starts its report with the code name.
            MyXML.Add_SimpleText("Calculate axial structural pile capacity per " & C.CodeName)

            '.................................................timber
            If CSEC.Type = 10 Then
                ' Timber area is that of a solid circle whose diameter is CSEC.Height: a height of
                ' 300 gives π·300²·0.25 ≈ 70,686 in the section's area units.
                As1 = Math.PI * Math.Pow(CSEC.Height, 2) * 0.25
                If Atapered > 0 Then As1 = Atapered '//use if cross sectio is tapered, not used yet

                Fc = ModMain.Timber(CSEC.TimberMatIndex).Fc
                ' A negative LoadType swaps in the first tensile strength entry, so the same
                ' timber path serves uplift.
                If LoadType < 0 Then Fc = ModMain.Timber(CSEC.TimberMatIndex).Ft(0)
                ' A return of zero is taken below to mean that no timber design stress was given,
                ' and a fallback is used instead.
                Fy = C.ReturnDesignFy_Material(LoadType, MyI, Fc, SP, CSEC.Height, 9, False, "f", "c.timb.des", MyXML)

                If Fy = 0 Then
                    ' The fallback is based on the compressive Fc even when LoadType is negative:
                    ' an fc of 15 gives 4.95.
                    Fy = 0.33 * ModMain.Timber(CSEC.TimberMatIndex).Fc
                    MyXML.Add_SimpleEqual("Code does not prescribe a design stress for timber: use 0.33 fc, f", "c.timb", Math.Round(Fy, MyI.RoundF), MyI.UnitF)
                Else
                    MyXML.Add_SimpleEqual("f", "c.timb.des", Math.Round(Fy, MyI.RoundF + 1), MyI.UnitFy & " allowable axial timber strength with only Ckf factor")
                End If

                'and AASHTO factors  - only for section by section method...
                If HA.TimberPilesUseCMI Then
                    ' Cm scales the design stress only when HA.TimberPilesUseCMI is set. Otherwise
                    ' the report shows Cm = 1 and Fy is left unchanged.
                    Dim Mys As New TimberPileSTRdesign
                    ' The kf value from AASHTO_Cf is passed to the wet-service calculation
                    ' together with the diameter and the current Fy.
                    kf = Mys.AASHTO_Cf()
                    Cm = Mys.AASHTO_Cm_WetServiceFactorFco(CSEC.Height, Fy, kf, MyI)
                    MyXML.Add_SimpleEqual("C", "m", Math.Round(Cm, 3), " per table AASHTO 9th 8.4.4.3.1")
                    Fy = Cm * Fy
                    MyXML.Add_TwoParameterMultiply("f", "c.timb.des", "C", "m", "f", "c.timb.des", Math.Round(Fy, MyI.RoundF + 1), MyI.UnitFy)
                Else
                    MyXML.Add_SimpleEqual("C", "m", "1", " for timber piles")
                End If


                MyXML.Add_SimpleEqual("Timber pile section area A", "timb", Math.Round(As1, MyI.RoundA), MyI.UnitA)

                'allow strecc
                A += Fy * As1 * MyI.ConvFY ' all in

                ' A starts at zero, so here it holds only the timber term: Fy 5, area 70,686 and
                ' ConvFY 1 give 353,430.
                MyXML.Add_TwoParameterMultiply("Timber design capacity R", "STR.TIMB", "A", "timb", "f", "c.timb.des", Math.Round(A, MyI.RoundF), MyI.UnitF)

                ' Timber sections return here, so none of the concrete, steel, reinforcement or
                ' prestress steps below apply to them.
                Return A

            End If
            '.........................end of timber

            Dim RcAreaWL As Double = CSEC.ReturnTotalLongBarArea()
            ' RcAreaWL, found on the line above, is passed in to obtain the net concrete area. It
            ' is reused later as the reinforcement area.
            Dim Ac As Double = CSEC.ReturnNetConcreteArea(RcAreaWL, CountryLookup.Project3D)

            ' Hexternal is assigned only inside this block. The casing-ignored check later reuses
            ' it, but that check needs Ac > 0 and LoadType > 0, so it always sees the value set
            ' here.
            If LoadType >= 0 And Ac > 0 Then 'when uplift skip concrete resistance

                Hexternal = CSEC.Height
                ' With a casing, the larger of the section height and
                ' ExternalCasingAndSectionDiameter is passed as the size to the stress lookup.
                If CSEC.HasExternalCasing() Then Hexternal = Math.Max(Hexternal, CSEC.ExternalCasingAndSectionDiameter())

                ' The material selector depends on rock confinement, the section and the pile, so
                ' the same concrete strength can yield different design stresses.
                CheckMoreMaterials = ReturnPileConcreteType(IsConfinedByRock, CSEC, SP)

                Fy = C.ReturnDesignFy_Material(LoadType, MyI, CSEC.ConcreteStrength, SP, Hexternal, CheckMoreMaterials, CSEC.HasExternalCasing(), "f", "c", MyXML)

                MyXML.Add_SimpleEqual("Net concrete area A", "conc", Math.Round(Ac, MyI.RoundA), MyI.UnitA)
                MyXML.Add_SimpleEqual("Design concrete stress f", "c.des", Math.Round(Fy, MyI.RoundF), MyI.UnitFy)

                'allow strecc

                A += Fy * Ac * MyI.ConvFY ' all in

                ' A holds only the concrete term at this point, since timber returned earlier and
                ' A began at zero.
                MyXML.Add_TwoParameterMultiply("Concrete design capacity R", "STR.CONC", "A", "conc", "f", "c.des", Math.Round(A, MyI.RoundF), MyI.UnitF)
            End If

            'steel section, concrete filed piles
            If CSEC.HasSteelBeams AndAlso CSEC.SteelBeams.Count > 0 Then
                ' OptBeamIsExt is computed once and passed to every interior beam's stress lookup.
                ' Exterior beams always pass False.
                Dim OptBeamIsExt As Boolean = CSEC.HasExternalCasing()

                For i = 0 To CSEC.SteelBeams.Count - 1
                    ' Exterior beams add their area to TotAc, which later enables the
                    ' casing-ignored check. Interior beams add their capacity to TotalIntOnly,
                    ' which that check keeps.
                    If CSEC.SteelBeams(i).IsInterior = False Then
                        MyXML.Add_SimpleText("Structural strength for external steel section: " & CSEC.SteelBeams(i).SteelSection.DES)

                        ' Selector 2 is used for exterior beams and 1 for interior ones. These are
                        ' the same values AxialCapacityWithPileSTRcodeSteel passes for
                        ' OptBeamIsInt False and True.
                        Fy2 = C.ReturnDesignFy_Material(LoadType, MyI, CSEC.SteelBeams(i).SteelSection.Fy, SP, CSEC.SteelBeams(i).SteelSection.D, 2, False, "f", "y.ext", MyXML)

                        A2 = CSEC.SteelBeams(i).SteelSection.A

                        'allow strecc
                        TotAc += A2
                        ' The beam index is appended to each label so that reports for several
                        ' beams stay distinct.
                        MyXML.Add_SimpleEqual("Steel area A", "st." & i, Math.Round(A2, MyI.RoundA), MyI.UnitA)
                        MyXML.Add_SimpleEqual("Design steel stress f", "y.des." & i, Math.Round(Fy2, MyI.RoundF), MyI.UnitFy)

                        Ry2 = Fy2 * A2 * MyI.ConvFY

                        MyXML.Add_TwoParameterMultiply("Steel section capacity R", "STR.STL." & i, "A", "st." & i, "f", "y.des." & i, Math.Round(Ry2, MyI.RoundF), MyI.UnitF)

                        ' This is the same product as Ry2, so the reported beam capacity equals
                        ' what is added to A.
                        A += Fy2 * A2 * MyI.ConvFY

                    Else

                        MyXML.Add_SimpleText("Structural strength for internal steel section: " & CSEC.SteelBeams(i).SteelSection.DES)
                        Fy3 = C.ReturnDesignFy_Material(LoadType, MyI, CSEC.SteelBeams(i).SteelSection.Fy, SP, CSEC.SteelBeams(i).SteelSection.D, 1, OptBeamIsExt, "f", "y.int", MyXML)

                        A2 = CSEC.SteelBeams(i).SteelSection.A

                        'allow strecc

                        MyXML.Add_SimpleEqual("Steel area A", "st." & i, Math.Round(A2, MyI.RoundA), MyI.UnitA)
                        MyXML.Add_SimpleEqual("Design steel stress f", "y.des." & i, Math.Round(Fy3, MyI.RoundF), MyI.UnitFy)

                        Ry2 = Fy3 * A2 * MyI.ConvFY
                        MyXML.Add_TwoParameterMultiply("Steel section capacity R", "STR.STL." & i, "A", "st." & i, "f", "y.des." & i, Math.Round(Ry2, MyI.RoundF), MyI.UnitF)

                        A += Fy3 * A2 * MyI.ConvFY
                        ' Only interior beam capacities are collected here. Exterior steel is left
                        ' out of the casing-ignored sum.
                        TotalIntOnly += Ry2
                    End If
                    Total += Ry2
                Next

            End If
            ' Unlike the concrete term, reinforcement is added for any LoadType, including uplift.
            If RcAreaWL > 0 Then

                ''reinforcement

                Fy = C.ReturnDesignFy_Material(LoadType, MyI, CSEC.SteelYieldStrength, SP, CSEC.Height, 3, False, "f", "ry", MyXML)


                MyXML.Add_SimpleEqual("Reinforcement area A", "rb", Math.Round(RcAreaWL, MyI.RoundA), MyI.UnitA)
                MyXML.Add_SimpleEqual("Design rebar stress f", "ry.des", Math.Round(Fy, MyI.RoundF), MyI.UnitFy)

                'allow strecc

                Ry = Fy * RcAreaWL * MyI.ConvFY

                MyXML.Add_TwoParameterMultiply("Reinforcement capacity R", "STR.REB", "A", "rb", "f", "ry.des", Math.Round(Ry, MyI.RoundF), MyI.UnitF)

                ' C1 keeps the reinforcement term for the casing-ignored sum and stays zero when
                ' there are no bars.
                C1 = Ry

                A += Fy * RcAreaWL * MyI.ConvFY

            End If

            ' A now equals the sum of every term added above, shown as concrete plus steel plus
            ' rebar.
            MyXML.Add_ThreeParameterAdd("Total axial structural capacity R", "STR.CAP", "R", "STR.CONCRETE", "", "+", "R", "STR.STEEL", "", "+", "R", "STR.REBAR", "", Math.Round(A, MyI.RoundF), MyI.UnitF & ", design capacity per code")


            'in driven steel pile capacity of concrete pile can be increased - for 100% casing interaction only - if casing is ignored
            If TotAc > 0 And Ac > 0 And LoadType > 0 Then

                ' This block runs only with exterior steel area, positive concrete area and
                ' LoadType above zero, so LoadType 0 skips it even though it counts as compression
                ' above. The lookup is repeated with selector 9 and casing flag True to get the
                ' concrete stress used when the casing is not counted.
                ConcFc = C.ReturnDesignFy_Material(LoadType, MyI, CSEC.ConcreteStrength, SP, Hexternal, 9, True, "f", "c", MyXML)

                MyXML.Add_SimpleEqual("Design concrete stress f", "c.des", Math.Round(ConcFc, MyI.RoundF), MyI.UnitFy & " increased if casing is ignored")

                ConcIncCap += ConcFc * Ac * MyI.ConvFY

                MyXML.Add_TwoParameterMultiply("Concrete design capacity R", "STR.CONC.INC", "A", "conc", "f", "c.des", Math.Round(ConcIncCap, MyI.RoundF), MyI.UnitF)

                ' Cf drops the exterior steel and uses ConcIncCap as the concrete term: concrete
                ' 900, rebar 150 and interior steel 0 give 1,050. A then becomes the larger value,
                ' so A of 1,000 rises to 1,050.
                Cf = ConcIncCap + C1 + TotalIntOnly

                MyXML.Add_ThreeParameterAdd("Ingoring casing R", "STR.CAP.INC", "R", "STR.CONCRETE.INC", "", "+", "R", "STR.STEEL>INT", "", "+", "R", "STR.REBAR", "", Math.Round(Cf, MyI.RoundF), MyI.UnitF & ", design capacity per code")

                'max(code , ingoring casing)
                A = Math.Max(A, Cf)

                MyXML.Add_TwoParameterMaxComma("Structural capacity set as R", "STR.CAPf", "R", "STR.CAP", "R", "STR.CAP.INC", Math.Round(A, MyI.RoundF), MyI.UnitFy)

            End If

            'it is prestressed concrete, need to subtract prestress force
#Region "pr conc a steel exx"
            If CSEC.PrestressType() > 0 Then
                MyXML.Add_SimpleText("Section is prestressed:")

                ' D is set only for the prestress factor lookup in the tension branch.
                D = CSEC.Height
                Dim PrestressAllowableforce As Double = CSEC.returnTotalprestressForce()

                MyXML.Add_SimpleEqual("P", "pr", Math.Round(PrestressAllowableforce, MyI.RoundF), " total initial prestress force")

                If LoadType >= 0 Then 'compression

                    ' In compression the full prestress force is removed: A of 2,000 with Ppr of
                    ' 300 leaves 1,700.
                    A -= PrestressAllowableforce
                    MyXML.Add_TwoParameterSubtract("Structural capacity set as R", "STR.CAPf", "R", "STR.CAP", "P", "pr", Math.Round(A, MyI.RoundF), MyI.UnitFy)
                Else

                    ' NoPrestressing is the factor from ReturnDesignAlpha. It scales the prestress
                    ' tension capacity in both branches below.
                    NoPrestressing = C.ReturnDesignAlpha(LoadType, MyI, CSEC.SteelYieldStrength, SP, D, 3, False, "f", "y", MyXML)
                    ' When SP.Type is 2, the whole prestress tension capacity, scaled by the
                    ' factor, is added without subtracting the prestress force.
                    If SP.Type = 2 Then 'prestress only in driven piles
                        MyXML.Add_SimpleText("Pile is driven. Prestressing is internal and does not have to be substracted from capacity.")
                        MyXML.Add_SimpleText("For this reason, tensile capacity of reinforcement added to standard capacity")

                        Dim NetTensCap As Double = CSEC.ReturnTotalprestressTensionCap()
                        MyXML.Add_TwoParameterMultiply("R", "TN.PRESTRESSED", GeometryHelpers.GREEK_ALPHA, "y", "R", "PR.ULT.TENSION", Math.Round(NetTensCap * NoPrestressing, MyI.RoundF), MyI.UnitF & " net available ultimate prestress capacity")
                        NetTensCap *= NoPrestressing
                        A = A + NetTensCap

                        MyXML.Add_TwoParameterAdd("Structural capacity set as R", "STR.CAPf", "R", "STR.CAP", "R", "TN.PRESTRESSED", Math.Round(A, MyI.RoundF), MyI.UnitFy)
                    Else 'prestress in imploded or bored, standard substract of force is applied
                        MyXML.Add_SimpleText("Pile is not driven. Prestressing is external and needs to be substracted from tensile capacity")

                        ' For other pile types the force is subtracted first and the result is
                        ' then scaled: tension capacity 800, force 300 and factor 0.9 add 450 to
                        ' A.
                        Dim NetTensCap As Double = CSEC.ReturnTotalprestressTensionCap() - PrestressAllowableforce
                        MyXML.Add_TwoParameterSubtract("R", "TU.PRESTRESSED.NET", "R", "T.PR.ULT", "P", "PR", Math.Round(NetTensCap, MyI.RoundF), MyI.UnitF & " net available ultimate prestress capacity")
                        NetTensCap *= NoPrestressing
                        MyXML.Add_TwoParameterSubtract("R", "T.PRESTRESSED.NET", Math.Round(NoPrestressing, 3), "", "R", "TU.PRESTRESSED.NET", Math.Round(NetTensCap, MyI.RoundF), MyI.UnitF)
                        A = A + NetTensCap

                        MyXML.Add_TwoParameterAdd("Structural capacity set as R", "STR.CAPf", "R", "STR.CAP", "R", "T.PRESTRESSED.NET", Math.Round(A, MyI.RoundF), MyI.UnitFy)

                    End If
                End If
            End If
#End Region

            ' For tension, A holds the steel, reinforcement and any prestress terms. Concrete is
            ' never included, because both concrete blocks require a non-negative or positive
            ' LoadType.
            Return A 'return allowable concrete or composite pile load

        End Function

        ''' <summary>
        ''' Initial phase of method to calculate steel pile axial capacity - factor, area and alfa. It return Yield or Fail force
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcodeSteel(ByRef SP As Helical_Pile, ByRef LoadType As Integer, ByRef C As BuildingCodeTables.CodeSet, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef BM As SteelBeamXml.SteelBeamSection, ByRef OptBeamIsInt As Boolean,
                                                          ByRef MyXML As FormulaFormatting.FractionBuilder) As Double

            Dim Ry As Double
            Dim Fy As Double
            Dim TA As Double
            Dim y As Double
            ' Interior sections use selector 1 and others use 2, the same values the composite
            ' function uses for interior and exterior beams.
            Dim CheckInternalSection As Integer = 2
            If OptBeamIsInt = True Then CheckInternalSection = 1

            MyXML.Add_SimpleText("Calculate axial structural pile capacity per " & C.CodeName)

            'structural section

            y = BM.D

            ' The casing flag is always False here and BM.D is passed as the size. The returned
            ' stress times BM.A and ConvFY gives the capacity, for example 250 × 1,000 × 1 =
            ' 250,000.
            Fy = C.ReturnDesignFy_Material(LoadType, MyI, BM.Fy, SP, y, CheckInternalSection, False, "f", "y.ext", MyXML)

            TA = BM.A
            Ry += Fy * TA * MyI.ConvFY

            MyXML.Add_SimpleEqual("Steel area A", "st", Math.Round(TA, MyI.RoundA), MyI.UnitA)
            MyXML.Add_SimpleEqual("Design steel stress f", "y.des", Math.Round(Fy, MyI.RoundF), MyI.UnitFy)

            MyXML.Add_TwoParameterMultiply("Steel section capacity R", "STR.STL", "A", "st", "f", "y.des", Math.Round(Ry, MyI.RoundF), MyI.UnitF)
            ' No concrete, casing or prestress adjustment applies, so the returned value is the
            ' single product computed above.
            Return Ry

        End Function


#End Region

    End Class

End Module
