Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer
        ''' <summary>
        ''' Calculates the structural axial design capacity of a pile section (timber, or concrete with steel members, reinforcement and prestress) and records each step in the calculation history.
        ''' </summary>
        ''' <returns>The design axial capacity of the pile.</returns>
        Public Function AxialCapacityWithPileSTRcodeConcTimb(ByRef Sapi As CountryLookup.ProjectModel, ByRef setting As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef Gu_Init As Integer,
                                       ByRef codeSet As BuildingCodeTables.CodeSet, ByRef LF As ProjectInfoHelper.ProjectInfo2, ByRef concreteSection As SectionModule.ConcreteSection, ByRef report As FormulaFormatting.FractionBuilder, ByRef Designed_Ref As Boolean,
                                       Optional Fallback_Deriv As Single = 0) As Double

            'add the short reference to the method
            report.Add_SimpleText(TextDecoder.Decode("", 62724) & codeSet.CodeName)

            ' Deriv_Cap is the running design capacity. Each share computed below is added into
            ' it, and the prestress step can also subtract from it. Only one of the timber and
            ' concrete paths runs, so it is built from zero by that single path before being
            ' returned.
            Dim Deriv_Cap As Double = 0
            ' TotalCap sums the areas of exterior steel members, not capacities. It is read only
            ' once, as one of the conditions that let the bore-down comparison run.
            Dim TotalCap As Double
            Dim Area As Double
            Dim LongBarArea As Double
            Dim ConcreteFc As Double
            ' Cap_bore_Deriv holds three different design stresses in turn: the timber stress,
            ' each interior steel member's stress, and the concrete stress of the bore-down
            ' comparison. Each use overwrites the previous value, so its meaning depends on where
            ' it is read.
            Dim Cap_bore_Deriv As Double
            Dim Cap_TotaR_Deriv As Double
            Dim tempCap As Double
            Dim PR_Down As Double
            Dim PRM_Down As Double
            ' CapBFR_Deriv collects only the interior steel members' shares. It feeds PRM_Down, so
            ' exterior members never appear in that alternative total.
            Dim CapBFR_Deriv As Double
            ' RebarCap keeps the longitudinal bar share so the bore-down total can reuse it
            ' without recomputing. It stays zero when the bar area does not pass its test.
            Dim RebarCap As Double
            Dim BoreDownCap As Double
            Dim NetArea As Double
            Dim ConcreteMat As Integer
            Dim MinConcLength As Double

            ' The section type selects one of two independent paths. The timber path uses only the
            ' timber material and the section height. The other path combines concrete, steel
            ' members, reinforcement and prestress.
            If concreteSection.Type = BinaryResources.GetInt(21) Then
                ' The timber area comes from the section height raised to a stored power and
                ' scaled by two stored coefficients. When Fallback_Deriv exceeds the stored
                ' threshold, the caller's value replaces this computed area outright.
                Dim Timber_Less_Than_Ground As Double = BinaryResources.GetDouble(10) * concreteSection.Height ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(1)
                If Fallback_Deriv > BinaryResources.GetFloat(20) Then
                    Timber_Less_Than_Ground = Fallback_Deriv
                End If

                ' Fc is taken first. It is replaced by an Ft entry when Gu_Init is below the
                ' stored threshold, so the load-case index decides which strength is turned into a
                ' design stress.
                ConcreteFc = Sapi.StructuralMaterials(concreteSection.TimberMatIndex).Fc
                If Gu_Init < BinaryResources.GetInt(1) Then
                    ConcreteFc = Sapi.StructuralMaterials(concreteSection.TimberMatIndex).Ft(BinaryResources.GetInt(1))
                End If

                ' The code set converts the raw strength into a design stress for this load case
                ' and writes its own steps into report. The section height is passed as the member
                ' size.
                Cap_bore_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, ConcreteFc, helicalPile, concreteSection.Height, BinaryResources.GetInt(20), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58291), report)

                ' When the returned stress equals the stored comparison value, the stress is
                ' rebuilt as a fixed multiple of Fc. It is reported under a different label and
                ' unit from the normal case, which rounds with one extra place.
                If Cap_bore_Deriv = BinaryResources.GetDouble(8) Then
                    Cap_bore_Deriv = BinaryResources.GetDouble(429) * Sapi.StructuralMaterials(concreteSection.TimberMatIndex).Fc
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58336), TextDecoder.Decode("", 58201), CStr(Math.Round(Cap_bore_Deriv, LF.Style)), LF.Material)
                Else
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58291), CStr(Math.Round(Cap_bore_Deriv, LF.Style + BinaryResources.GetInt(0))), LF.Solvent & TextDecoder.Decode("", 60377))
                End If

                ' When this setting is on, a wet-service factor is derived from the height, the
                ' current design stress and the calculator's Cf, and it multiplies the stress.
                ' Otherwise the report records a fixed factor line and the stress is left
                ' unchanged.
                If setting.TimberPilesUseCMI Then
                    Dim CMfactor As TimberDesignModule.DesignCalculator = New TimberDesignModule.DesignCalculator
                    Dim cf_val As Double = CMfactor.AASHTO_Cf
                    Dim Cmfact As Double = CMfactor.AASHTO_Cm_WetServiceFactorFco(concreteSection.Height, Cap_bore_Deriv, cf_val, LF)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 62015), TextDecoder.Decode("", 61664), CStr(Math.Round(Cmfact, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63699))
                    Cap_bore_Deriv = Cap_bore_Deriv * Cmfact
                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58291), TextDecoder.Decode("", 62015), TextDecoder.Decode("", 61664), TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58291), CStr(Math.Round(Cap_bore_Deriv, LF.Style + BinaryResources.GetInt(0))), LF.Solvent)
                Else
                    report.Add_SimpleEqual(TextDecoder.Decode("", 62015), TextDecoder.Decode("", 61664), TextDecoder.Decode("", 63188), TextDecoder.Decode("", 62534))
                End If

                report.Add_SimpleEqual(TextDecoder.Decode("", 62062), TextDecoder.Decode("", 57848), CStr(Math.Round(Timber_Less_Than_Ground, LF.Precision)), LF.Texture)
                ' Timber share = design stress × area × LF.Ratio. For example, a stress of 10, an
                ' area of 0.05 and a Ratio of 1 add 0.5 to a Deriv_Cap that was zero.
                Deriv_Cap = Deriv_Cap + (Cap_bore_Deriv * Timber_Less_Than_Ground * LF.Ratio)
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60963), TextDecoder.Decode("", 59923), TextDecoder.Decode("", 60232), TextDecoder.Decode("", 57848), TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58291), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Material)

            Else ' this is a concrete filled Devised pile
                ' The bar area is read first because the net concrete area is computed from it. It
                ' also later decides whether the reinforcement step runs.
                LongBarArea = concreteSection.ReturnTotalLongBarArea
                NetArea = concreteSection.ReturnNetConcreteArea(LongBarArea, Sapi)
                ' The concrete core adds its own share only when both tests pass: the Gu_Init test
                ' and a net area above the stored minimum. Otherwise the concrete can still enter
                ' through the bore-down comparison further down.
                If If(Gu_Init < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And NetArea > BinaryResources.GetDouble(8) Then

                    ' The diameter passed to the code set is the larger of the height and the
                    ' casing-plus-section diameter, so a casing can only enlarge it, never shrink
                    ' it.
                    Dim Concmaterialdiameter As Double = concreteSection.Height
                    If concreteSection.HasExternalCasing Then
                        Concmaterialdiameter = Math.Max(Concmaterialdiameter, concreteSection.ExternalCasingAndSectionDiameter)
                    End If
                    ' ReturnPileConcreteType derives the concrete type from the install method,
                    ' the precast flag and the casing. This type tells the code set which concrete
                    ' rules apply.
                    ConcreteMat = ReturnPileConcreteType(Designed_Ref, concreteSection, helicalPile)
                    Cap_TotaR_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, concreteSection.ConcreteStrength, helicalPile, Concmaterialdiameter, ConcreteMat, concreteSection.HasExternalCasing, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58623), report)

                    report.Add_SimpleEqual(TextDecoder.Decode("", 62111), TextDecoder.Decode("", 58980), CStr(Math.Round(NetArea, LF.Precision)), LF.Texture)

                    report.Add_SimpleEqual(TextDecoder.Decode("", 57745), TextDecoder.Decode("", 60175), CStr(Math.Round(Cap_TotaR_Deriv, LF.Style)), LF.Solvent)


                    ' Concrete share = design stress × net area × LF.Ratio. For example, a stress
                    ' of 20 on 0.1 with a Ratio of 1 adds 2. Steel members and reinforcement below
                    ' use the same product shape.
                    Deriv_Cap = Deriv_Cap + (Cap_TotaR_Deriv * NetArea * LF.Ratio)
                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58032), TextDecoder.Decode("", 61955), TextDecoder.Decode("", 60232), TextDecoder.Decode("", 58980), TextDecoder.Decode("", 63410), TextDecoder.Decode("", 60175), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Material)
                End If
                ' Members are processed only when the section reports steel members and their
                ' count passes the threshold. Each member is classed as exterior or interior and
                ' gets its own design stress from its Fy and depth D.
                If concreteSection.HasSteelBeams AndAlso concreteSection.SteelBeams.Count > BinaryResources.GetInt(1) Then
                    ' Only interior members pass the casing flag to the code set. Exterior members
                    ' pass a fixed flag, so a casing changes only interior member stresses.
                    Dim Designed_Ref2 As Boolean = concreteSection.HasExternalCasing
                    Dim ForI As Integer
                    ' Each report label is suffixed with ForI, which keeps every member's area,
                    ' stress and share separately identifiable in the report.
                    For ForI = BinaryResources.GetInt(1) To concreteSection.SteelBeams.Count - BinaryResources.GetInt(0)
                        If concreteSection.SteelBeams.Item(ForI).IsInterior = False Then
                            report.Add_SimpleText(TextDecoder.Decode("", 58128) & concreteSection.SteelBeams.Item(ForI).SteelSection.DES)
                            Cap_TotaR_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, concreteSection.SteelBeams.Item(ForI).SteelSection.Fy, helicalPile, concreteSection.SteelBeams.Item(ForI).SteelSection.D, BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 60397), report)
                            Area = concreteSection.SteelBeams.Item(ForI).SteelSection.A
                            ' Only exterior member areas are summed here, and this sum is what
                            ' gates the bore-down comparison later.
                            TotalCap = TotalCap + Area

                            report.Add_SimpleEqual(TextDecoder.Decode("", 63516), TextDecoder.Decode("", 63283) & ForI, CStr(Math.Round(Area, LF.Precision)), LF.Texture)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 60303), TextDecoder.Decode("", 63560) & ForI, CStr(Math.Round(Cap_TotaR_Deriv, LF.Style)), LF.Solvent)

                            tempCap = Cap_TotaR_Deriv * Area * LF.Ratio
                            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63712), TextDecoder.Decode("", 59021) & ForI, TextDecoder.Decode("", 60232), TextDecoder.Decode("", 63283) & ForI, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 63560) & ForI, CStr(Math.Round(tempCap, LF.Style)), LF.Material)
                            ' Exterior shares go into Deriv_Cap only, so they are absent from the
                            ' PRM_Down alternative.
                            Deriv_Cap = Deriv_Cap + (Cap_TotaR_Deriv * Area * LF.Ratio)
                        Else
                            report.Add_SimpleText(TextDecoder.Decode("", 57485) & concreteSection.SteelBeams.Item(ForI).SteelSection.DES)
                            Cap_bore_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, concreteSection.SteelBeams.Item(ForI).SteelSection.Fy, helicalPile, concreteSection.SteelBeams.Item(ForI).SteelSection.D, BinaryResources.GetInt(0), Designed_Ref2, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 63112), report)
                            Area = concreteSection.SteelBeams.Item(ForI).SteelSection.A
                            report.Add_SimpleEqual(TextDecoder.Decode("", 63516), TextDecoder.Decode("", 63283) & ForI, CStr(Math.Round(Area, LF.Precision)), LF.Texture)

                            report.Add_SimpleEqual(TextDecoder.Decode("", 60303), TextDecoder.Decode("", 63560) & ForI, CStr(Math.Round(Cap_bore_Deriv, LF.Style)), LF.Solvent)

                            tempCap = Cap_bore_Deriv * Area * LF.Ratio
                            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63712), TextDecoder.Decode("", 59021) & ForI, TextDecoder.Decode("", 60232), TextDecoder.Decode("", 63283) & ForI, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 63560) & ForI, CStr(Math.Round(tempCap, LF.Style)), LF.Material)

                            Deriv_Cap = Deriv_Cap + (Cap_bore_Deriv * Area * LF.Ratio)
                            ' Interior shares go into both Deriv_Cap and CapBFR_Deriv, so they
                            ' count in both totals that are compared later.
                            CapBFR_Deriv = CapBFR_Deriv + tempCap
                        End If

                        PR_Down = PR_Down + tempCap
                    Next
                End If

                'STEEL REINFORCEMENT IN CONCRETE PILE IF CONCRETE HAS MATERIAL
                If LongBarArea > BinaryResources.GetDouble(8) Then
                    ' The section height is passed as the member size when deriving the
                    ' reinforcement design stress from SteelYieldStrength.
                    MinConcLength = concreteSection.Height
                    Cap_TotaR_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, concreteSection.SteelYieldStrength, helicalPile, MinConcLength, BinaryResources.GetInt(2), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 61174), report)


                    report.Add_SimpleEqual(TextDecoder.Decode("", 63055), TextDecoder.Decode("", 61835), CStr(Math.Round(LongBarArea, LF.Precision)), LF.Texture)

                    report.Add_SimpleEqual(TextDecoder.Decode("", 59292), TextDecoder.Decode("", 58719), CStr(Math.Round(Cap_TotaR_Deriv, LF.Style)), LF.Solvent)

                    tempCap = Cap_TotaR_Deriv * LongBarArea * LF.Ratio

                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60933), TextDecoder.Decode("", 57721), TextDecoder.Decode("", 60232), TextDecoder.Decode("", 61835), TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58719), CStr(Math.Round(tempCap, LF.Style)), LF.Material)

                    ' RebarCap equals the share just added to Deriv_Cap, so both totals carry the
                    ' same reinforcement term.
                    RebarCap = tempCap
                    Deriv_Cap = Deriv_Cap + (Cap_TotaR_Deriv * LongBarArea * LF.Ratio)
                End If
                ' Reports Deriv_Cap as the sum of the concrete, steel member and reinforcement
                ' shares accumulated so far.
                report.Add_ThreeParameterAdd(TextDecoder.Decode("", 62779), TextDecoder.Decode("", 62957), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 63257), "", TextDecoder.Decode("", 63322), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 59366), "", TextDecoder.Decode("", 63322), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 59192), "", CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Material & TextDecoder.Decode("", 63634))

                ' The bore-down alternative needs three things: exterior steel area, net concrete
                ' area above the minimum, and Gu_Init above the threshold. It recomputes the
                ' concrete stress with a different material type and flag, so its concrete term
                ' can differ from the core share above.
                If TotalCap > BinaryResources.GetDouble(8) And NetArea > BinaryResources.GetDouble(8) And Gu_Init > BinaryResources.GetInt(1) Then
                    'BOR_down
                    Dim Concmaterialdiameter As Double = concreteSection.Height
                    If concreteSection.HasExternalCasing Then
                        Concmaterialdiameter = Math.Max(Concmaterialdiameter, concreteSection.ExternalCasingAndSectionDiameter)
                    End If

                    Cap_bore_Deriv = codeSet.ReturnDesignFy_Material(Gu_Init, LF, concreteSection.ConcreteStrength, helicalPile, Concmaterialdiameter, BinaryResources.GetInt(20), BinaryResources.GetInt(0) <> 0, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 58623), report)

                    report.Add_SimpleEqual(TextDecoder.Decode("", 57745), TextDecoder.Decode("", 60175), CStr(Math.Round(Cap_bore_Deriv, LF.Style)), LF.Solvent & TextDecoder.Decode("", 61709))

                    BoreDownCap = BoreDownCap + (Cap_bore_Deriv * NetArea * LF.Ratio)

                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58032), TextDecoder.Decode("", 63325), TextDecoder.Decode("", 60232), TextDecoder.Decode("", 58980), TextDecoder.Decode("", 63410), TextDecoder.Decode("", 60175), CStr(Math.Round(BoreDownCap, LF.Style)), LF.Material)

                    ' Alternative total = bore-down concrete + reinforcement + interior steel. For
                    ' example, 120 + 30 + 50 = 200, against a Deriv_Cap of 180 built from exterior
                    ' 100, interior 50 and reinforcement 30.
                    PRM_Down = BoreDownCap + RebarCap + CapBFR_Deriv
                    report.Add_ThreeParameterAdd(TextDecoder.Decode("", 60167), TextDecoder.Decode("", 59941), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 59637), "", TextDecoder.Decode("", 63322), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 57594), "", TextDecoder.Decode("", 63322), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 59192), "", CStr(Math.Round(PRM_Down, LF.Style)), LF.Material & TextDecoder.Decode("", 63634))

                    ' Taking the maximum means the bore-down alternative can only raise the
                    ' capacity, never lower it. In the example above, 200 replaces 180.
                    Deriv_Cap = System.Math.Max(Deriv_Cap, PRM_Down)
                    report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60326), TextDecoder.Decode("", 62973), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 62957), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 59941), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Solvent)

                End If

                ' here we need to provide the design capacity for prestress effects
                If concreteSection.PrestressType > BinaryResources.GetInt(1) Then
                    ' The prestress adjustment is applied after the concrete, steel and bore-down
                    ' totals are settled, so it acts on the final sum.
                    report.Add_SimpleText(TextDecoder.Decode("", 63336))
                    ' ForceAreatemp is simply the section height, passed as the member size to the
                    ' alpha lookup.
                    Dim ForceAreatemp As Double = concreteSection.Height
                    Dim PPForce As Double = concreteSection.returnTotalprestressForce
                    report.Add_SimpleEqual(TextDecoder.Decode("", 59727), TextDecoder.Decode("", 63632), CStr(Math.Round(PPForce, LF.Style)), TextDecoder.Decode("", 62535))

                    ' When Gu_Init is at or above the threshold, the whole prestress force is
                    ' subtracted. For example, 200 − 40 leaves 160.
                    If Gu_Init >= BinaryResources.GetInt(1) Then
                        Deriv_Cap = Deriv_Cap - PPForce
                        report.Add_TwoParameterSubtract(TextDecoder.Decode("", 60326), TextDecoder.Decode("", 62973), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 62957), TextDecoder.Decode("", 59727), TextDecoder.Decode("", 63632), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Solvent)
                    Else
                        ' Otherwise the code set supplies an alpha factor that scales a prestress
                        ' tension capacity, which is then added to Deriv_Cap.
                        Dim AlphaFactorPilePTR As Double = codeSet.ReturnDesignAlpha(Gu_Init, LF, concreteSection.SteelYieldStrength, helicalPile, ForceAreatemp, BinaryResources.GetInt(2), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 63410), TextDecoder.Decode("", 60079), report)

                        ' For this pile type the tension capacity is scaled by alpha with no
                        ' deduction. In the other branch the prestress force is deducted first, so
                        ' (90 − 40) × 0.8 adds 40.
                        If helicalPile.Type = BinaryResources.GetInt(3) Then
                            report.Add_SimpleText(TextDecoder.Decode("", 62454))
                            report.Add_SimpleText(TextDecoder.Decode("", 62374))
                            Dim PR As Double = concreteSection.ReturnTotalprestressTensionCap
                            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59838), TextDecoder.Decode("", 63492), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60079), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 57727), CStr(Math.Round(PR * AlphaFactorPilePTR, LF.Style)), LF.Material & TextDecoder.Decode("", 62012))

                            PR *= AlphaFactorPilePTR
                            Deriv_Cap = Deriv_Cap + (PR)
                            report.Add_TwoParameterAdd(TextDecoder.Decode("", 60326), TextDecoder.Decode("", 62973), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 62957), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 63492), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Solvent)
                        Else
                            report.Add_SimpleText(TextDecoder.Decode("", 62518))
                            Dim PR As Double = (concreteSection.ReturnTotalprestressTensionCap - PPForce)

                            report.Add_TwoParameterSubtract(TextDecoder.Decode("", 59838), TextDecoder.Decode("", 60502), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 57722), TextDecoder.Decode("", 59727), TextDecoder.Decode("", 61299), CStr(Math.Round(PR, LF.Style)), LF.Material & TextDecoder.Decode("", 62012))
                            PR *= AlphaFactorPilePTR

                            report.Add_TwoParameterSubtract(TextDecoder.Decode("", 59838), TextDecoder.Decode("", 58804), CStr(Math.Round(AlphaFactorPilePTR, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 59838), TextDecoder.Decode("", 60502), CStr(Math.Round(PR, LF.Style)), LF.Material)
                            Deriv_Cap = Deriv_Cap + (PR)

                            report.Add_TwoParameterAdd(TextDecoder.Decode("", 60326), TextDecoder.Decode("", 62973), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 62957), TextDecoder.Decode("", 59838), TextDecoder.Decode("", 58804), CStr(Math.Round(Deriv_Cap, LF.Style)), LF.Solvent)
                        End If
                    End If
                End If
            End If

            ' Only reported figures are rounded. The returned value keeps full precision.
            Return Deriv_Cap
        End Function

    End Class
End Module
