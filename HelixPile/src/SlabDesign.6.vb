Imports System.Math

Partial Module SlabDesign

    'REDESIGN CONCRETE SECTIONS TO CUMPLE DESIGN CRITERIA ACI318
    Function Redesign_WallSlab_Top(ByRef ConcSection As SectionModule.ConcreteSection, ByVal SectionType As Double, ByVal BarLayerType As Double, ByRef Clearence As Double, ByRef cover As Double, ByRef Reinforcement() As Rebar, ByVal cldb1 As Double, ByVal cldb2 As Double, ByVal Pu As Double, ByVal design As Boolean, ByVal di As Double, ByVal gi As Double, ByVal UnitsIndex As ProjectInfoHelper.ProjectInfo2, ByRef Materials() As MaterialRoutines.Material, ByRef Proyect As CountryLookup.ProjectModel) As Object

        ' Sizes the top bar layer of a wall or slab section. Each bar in range is tried at each
        ' spacing from cldb1 to cldb2 in steps of Pu, and the passing candidate with least steel
        ' goes into ConcSection. While design is True and nothing passes, height grows by gi up to
        ' di. SectionType times Clearence gives the design moment. index_min remembers the winner
        ' for the under-minimum warning.
        Dim index_min As Integer
        ' Nu is read as the axial force in every capacity call and ratio term. Mn and Pn receive
        ' the current candidate's capacities.
        Dim Mn, Pn, Nu As Double
        ' These are parallel per-candidate arrays indexed by step_index: AstQ holds steel area,
        ' MuQ the combined ratio, AuQ the bar count, MRu the bar, TensionCondition the pass flag
        ' and PRu the under-minimum flag.
        Dim AstQ(), MuQ(), AuQ() As Double
        Dim TensionCondition(), PRu() As Boolean
        Dim MRu() As Rebar
        Dim SProyectInfo As ProjectInfoHelper.ProjectInfo2

        Dim Success As Boolean = False
        ' ConcSCube is the working copy. ConcSection changes only when ConcSCube is copied back
        ' into it.
        Dim ConcSCube As New SectionModule.ConcreteSection(0)
        Dim conc_index As Integer = Proyect.DesignSections(0).ConcCodeIndex

        Try
            Dim UnitWeight As Double
            UnitWeight = Materials(ConcSection.ConcMatIndex).UnitWeight

            ' A zero moment needs no redesign, so the existing bars are kept and True is returned.
            If SectionType = 0 Then
                Success = True
                Return Success
            End If

            Dim cycle_layer As Integer = 0
            Dim cycle_rebar As Integer = Reinforcement.GetUpperBound(0)

            ' If the top bar's name starts with the tested string, the upper end of the range is
            ' cut to just before the first bar whose name also starts with it.
            If ConcSection.RStop(0).Bar.Name.Substring(0, 1) = "" Then  'vexiltor de haber reacero en la primera capa
                For b2 = 0 To cycle_rebar
                    If Reinforcement(b2).Name.Substring(0, 1) = "" Then
                        cycle_rebar = b2 - 1
                        Exit For
                    End If
                Next
            End If

            Dim cycle_layer2 As Integer

            ' Under the same test, the lower end moves to the first matching bar, searching only
            ' within the already trimmed range.
            If ConcSection.RStop(0).Bar.Name.Substring(0, 1) = "" Then  'vexiltor de haber reacero en la primera capa
                cycle_layer2 = cycle_rebar
                For b2 = cycle_layer To cycle_layer2
                    If Reinforcement(b2).Name.Substring(0, 1) = "" Then
                        cycle_layer = b2
                        Exit For
                    End If
                Next
            End If

            Dim Ratio, AstMin, Mu_design, cdef, amin, asmax As Double

            ' Case 1 sizes in the project's own units. The other case converts to the base units
            ' of table entry 0, sizes, then converts back.
            Select Case UnitsIndex.UnitSystem
                Case 1
                    ConcSection.Copy(ConcSCube)
                    ' Each pass rebuilds the candidate list at the current height. The loop exits
                    ' on success, when design is False, or once height reaches di.
                    Do While True
                        'II. Mu del diagrama de iteraccion adimensional
                        Ratio = 0
                        Mu_design = SectionType * Clearence
                        Dim step_index As Integer
                        step_index = -1

                        ' Spacing is the outer loop and bar the inner one. For example, spacings
                        ' 10, 15 and 20 with 2 bars give step_index 0 to 5.
                        For cdef = cldb1 To cldb2 Step Pu

                            For a2 = cycle_layer To cycle_rebar
                                ConcSCube.RStop(0).Bar = Reinforcement(a2)
                                ' Steel area is bar area times FlangeWidth over spacing, and the
                                ' bar count is FlangeWidth over spacing. For example, area 0.79,
                                ' width 100 and spacing 25 give 3.16 and 4 bars.
                                ConcSCube.RStop(0).SteelArea = ConcSCube.RStop(0).Bar.SteelArea * ConcSCube.FlangeWidth / cdef
                                ConcSCube.RStop(0).Position2 = ConcSCube.FlangeWidth / cdef

                                step_index = step_index + 1
                                ' The arrays grow together, so one step_index addresses the same
                                ' candidate in each.
                                ReDim Preserve AstQ(step_index), TensionCondition(step_index)
                                ReDim Preserve MuQ(step_index), AuQ(step_index)
                                ReDim Preserve MRu(step_index), PRu(step_index)

                                AuQ(step_index) = ConcSCube.RStop(0).Position2
                                MRu(step_index) = ConcSCube.RStop(0).Bar

                                ' Spacing narrower than 2.5 bar diameters is rejected; for
                                ' example, a bar of diameter 1.0 needs a spacing of at least 2.5.
                                If cdef < ConcSCube.RStop(0).Bar.Diameter * 2.5 Then
                                    TensionCondition(step_index) = False

                                Else

                                    'proofing minimmum amin
                                    amin = Concrete_Amin(0, ConcSCube)

                                    ' Steel below the minimum is only flagged in PRu. The
                                    ' candidate stays in play, but the moment term of its ratio is
                                    ' amplified below.
                                    If ConcSCube.RStop(0).SteelArea < amin Then
                                        PRu(step_index) = True
                                    End If

                                    'proofing asmax
                                    asmax = Concrete_Asmax_Comp(0, ConcSCube)
                                    If ConcSCube.RStop(0).SteelArea + ConcSCube.RStop(0).SteelArea > asmax Then
                                        TensionCondition(step_index) = False

                                    Else

                                        Try

                                            ' Capacities are computed only for Type 0 sections.
                                            If ConcSCube.Type = 0 Then

                                                ' With nonzero Nu, the flexural capacity at the
                                                ' factored axial load feeds the axial capacity
                                                ' check. With zero Nu, only Mn is computed and Pn is
                                                ' set to 1, so the axial term of the ratio becomes
                                                ' zero.
                                                If Nu <> 0 Then
                                                    Mn = Mu_RectConc(ConcSCube, Nu * Clearence, False, 1, MaterialCodes(conc_index).AllowBending)
                                                    Pn = Pu_RectSlab(ConcSCube, Mu_design, Nu * Clearence, Mn, 1)

                                                Else
                                                    'Se toman por defecto las resistencias sin restar phi_i
                                                    Mn = Mn_Conc_Rect(ConcSCube, True, MaterialCodes(conc_index).AllowBending, 1)
                                                    Pn = 1

                                                End If

                                                ' A pass needs Pn to match the sign of Nu: a
                                                ' non-negative Pn for non-negative Nu, a negative Pn
                                                ' for negative Nu.
                                                If Nu >= 0 Then
                                                    If Pn >= 0 Then
                                                        TensionCondition(step_index) = True
                                                    Else
                                                        TensionCondition(step_index) = False
                                                    End If
                                                ElseIf Pn < 0 Then
                                                    TensionCondition(step_index) = True
                                                Else
                                                    TensionCondition(step_index) = False
                                                End If

                                            End If
                                        Catch ex As Exception
                                            Pn = 0
                                            TensionCondition(step_index) = False

                                        End Try

                                        Try

                                            If Not PRu(step_index) Then
                                                ' Ratio is the root of the summed squared usages.
                                                ' With Nu zero it reduces to Mu_design / Mn; for
                                                ' example, 40 / 50 = 0.8 passes the limit of 1.
                                                Ratio = Sqrt((Nu * Clearence / Pn) ^ 2 + (Mu_design / Mn) ^ 2)
                                            Else
                                                ' For under-minimum candidates the moment term is
                                                ' scaled by 5/3, so the same 40 / 50 case gives 1.33
                                                ' and fails.
                                                Ratio = Sqrt((Nu * Clearence / Pn) ^ 2 + (5 * Mu_design / (3 * Mn)) ^ 2)
                                            End If

                                        Catch ex As Exception
                                            TensionCondition(step_index) = False

                                            ' NaN fails the "<= 1" test below, so this candidate
                                            ' can never be chosen. The same holds when Nu and Pn
                                            ' are both zero, since 0 / 0 gives NaN.
                                            Ratio = System.Double.NaN

                                        End Try
                                        AstQ(step_index) = ConcSCube.RStop(0).SteelArea
                                        MuQ(step_index) = Ratio

                                    End If
                                End If

                            Next
                        Next

                        'IV. Determinar cuantia necesaria para ello

                        AstMin = 100000

                        ' Among passing candidates with a ratio of at most 1, the smallest steel
                        ' area wins. The search starts from a ceiling of 100000, and the strict
                        ' comparison keeps the earliest candidate on ties.
                        For ii = 0 To step_index
                            If TensionCondition(ii) And MuQ(ii) <= 1 Then

                                If AstQ(ii) < AstMin Then   'si hay varias alternativas se coge le de menor area de refuerzo

                                    ConcSCube.RStop(0).Bar = MRu(ii)
                                    ' Area and count are stored rounded to 2 decimals, while
                                    ' AstMin keeps the unrounded value for later comparisons.
                                    ConcSCube.RStop(0).SteelArea = Round(AstQ(ii), 2)
                                    ConcSCube.RStop(0).Position2 = Round(AuQ(ii), 2)
                                    Success = True
                                    AstMin = AstQ(ii)
                                    index_min = ii

                                End If
                            End If
                        Next

                        ' The section thickens only when nothing passed, design is True and height
                        ' is under di. For example, height 20, gi 5 and di 30 give passes at 20,
                        ' 25 and 30.
                        If (Not Success And design) AndAlso ConcSCube.Height < di Then
                            ConcSCube.Height = ConcSCube.Height + gi
                        Else
                            Exit Do
                        End If

                    Loop
                    If Success Then
                        ' When the chosen candidate was flagged under minimum steel, a warning is
                        ' shown before the result is copied.
                        If PRu(index_min) Then
                            MsgBox(("PRu"), , UnitConversions.AppTitle & " - Warning: Column Designed for single axial force Pu")

                        End If

                        ' In this case, only a successful design replaces ConcSection.
                        ConcSCube.Copy(ConcSection)
                    End If

                ' This case serves unit systems at or above a stored threshold.
                Case Is >= BinaryResources.GetInt(3)

                    Dim UnitConvert As UnitConversions.UnitConversion
                    Dim cldb2b, cldb1b As Double

                    ' The converter maps project units to table entry 0. gi and di go through Dx,
                    ' Nu through the PoissonRatio factor and the moment through the Moment factor,
                    ' while cldb1, cldb2 and Pu are used as given.
                    UnitConvert = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UnitsIndex.UnitSystem - 1), UnitConversions.MaterialTable(0)) 'convertir unidades'
                    ProjectInfoHelper.ResetProjectInfo(SProyectInfo, 1)
                    cldb1b = gi / UnitConvert.Dx
                    cldb2b = di / UnitConvert.Dx
                    Nu *= UnitConvert.PoissonRatio
                    SectionType *= UnitConvert.Moment

                    ConcSection.Copy(ConcSCube)
                    ' The working copy is converted in place, so every check runs in base units.
                    ConcSCube.ModifyUnits(UnitConvert, False)

                    Do While True

                        ' W_Slab gets the unit weight scaled by the converter's Gravity factor.
                        ' Each candidate that reaches the strength checks overwrites Ratio.
                        Ratio = W_Slab(ConcSCube, 1, UnitsIndex, UnitWeight * UnitConvert.Gravity)
                        Mu_design = SectionType * Clearence
                        Dim step_index As Integer
                        step_index = -1

                        For cdef = cldb1 To cldb2 Step Pu

                            For a2 = cycle_layer To cycle_rebar
                                ConcSCube.RStop(0).Bar = Reinforcement(a2)
                                ConcSCube.RStop(0).SteelArea = ConcSCube.RStop(0).Bar.SteelArea * ConcSCube.FlangeWidth / cdef
                                ConcSCube.RStop(0).Position2 = ConcSCube.FlangeWidth / cdef

                                step_index = step_index + 1
                                ReDim Preserve AstQ(step_index), TensionCondition(step_index)
                                ReDim Preserve MuQ(step_index), AuQ(step_index)
                                ReDim Preserve MRu(step_index)

                                AuQ(step_index) = ConcSCube.RStop(0).Position2
                                MRu(step_index) = ConcSCube.RStop(0).Bar

                                'proofing minimmum amin
                                amin = Concrete_Amin(0, ConcSCube)

                                ' This case has no bar-spacing test, and steel below the minimum
                                ' is rejected outright. So PRu is not grown here and no warning
                                ' follows.
                                If ConcSCube.RStop(0).SteelArea < amin Then
                                    TensionCondition(step_index) = False

                                Else

                                    'proofing asmax
                                    asmax = Concrete_Asmax_Comp(0, ConcSCube)
                                    If ConcSCube.RStop(0).SteelArea + ConcSCube.RStop(0).SteelArea > asmax Then
                                        TensionCondition(step_index) = False

                                    Else

                                        Try

                                            If ConcSCube.Type = 0 Then

                                                If Nu <> 0 Then
                                                    Mn = Mu_RectConc(ConcSCube, Nu * Clearence, False, 1, MaterialCodes(conc_index).AllowBending)
                                                    Pn = Pu_RectSlab(ConcSCube, Mu_design, Nu * Clearence, Mn, 1)

                                                Else
                                                    'Se toman por defecto las resistencias sin restar phi_i
                                                    Mn = Mn_Conc_Rect(ConcSCube, True, MaterialCodes(conc_index).AllowBending, 1)
                                                    Pn = 1

                                                End If

                                                If Nu >= 0 Then
                                                    ' A zero Pn under non-negative Nu fails here,
                                                    ' whereas Case 1 accepts it.
                                                    If Pn > 0 Then
                                                        TensionCondition(step_index) = True
                                                    Else
                                                        TensionCondition(step_index) = False
                                                    End If
                                                ElseIf Pn < 0 Then
                                                    TensionCondition(step_index) = True
                                                Else
                                                    TensionCondition(step_index) = False
                                                End If

                                            End If
                                        Catch ex As Exception
                                            Pn = 0
                                            TensionCondition(step_index) = False

                                        End Try

                                        Try
                                            ' There is no 5/3 factor here, since under-minimum
                                            ' candidates never reach this point.
                                            Ratio = Sqrt((Nu * Clearence / Pn) ^ 2 + (Mu_design / Mn) ^ 2)

                                        Catch ex As Exception
                                            TensionCondition(step_index) = False

                                            Ratio = System.Double.NaN

                                        End Try
                                        AstQ(step_index) = ConcSCube.RStop(0).SteelArea
                                        MuQ(step_index) = Ratio

                                    End If
                                End If

                            Next
                        Next

                        ' This is the same smallest-area selection, except that index_min is not
                        ' recorded.
                        AstMin = 100000

                        For ii = 0 To step_index
                            If TensionCondition(ii) And MuQ(ii) <= 1 Then

                                If AstQ(ii) < AstMin Then   'si hay varias alternativas se coge le de menor area de refuerzo

                                    ConcSCube.RStop(0).Bar = MRu(ii)
                                    ConcSCube.RStop(0).SteelArea = Round(AstQ(ii), 2)
                                    ConcSCube.RStop(0).Position2 = Round(AuQ(ii), 2)
                                    Success = True
                                    AstMin = AstQ(ii)

                                End If
                            End If
                        Next

                        ' Thickening uses the converted height step and limit.
                        If (Not Success And design) AndAlso ConcSCube.Height < cldb2b Then
                            ConcSCube.Height = ConcSCube.Height + cldb1b
                        Else
                            Exit Do
                        End If

                    Loop

                    Try
                        ' This converts back to project units. A failure is shown, and the copy
                        ' below still runs.
                        UnitConvert = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(UnitsIndex.UnitSystem - 1)) 'convertir unidades'
                        ConcSCube.ModifyUnits(UnitConvert, False)
                    Catch ex As Exception
                        MsgBox(ex.ToString, , UnitConversions.AppTitle & " - Error: Redesign_WallSlab_Top units")
                    End Try

                    Try
                        ' Unlike Case 1, the section is copied back even when no design passed.
                        ConcSCube.Copy(ConcSection)
                    Catch ex As Exception
                        MsgBox(ex.ToString, , UnitConversions.AppTitle & " - Error: Redesign_WallSlab_Top copy")
                    End Try

            End Select

        Catch ex As Exception
            ' Any failure is shown to the user, and Success is returned as it stood.
            MsgBox(ex.ToString, , UnitConversions.AppTitle & " - Error: ReDesign_RectConcWall")

        End Try

        Return Success
    End Function

End Module
