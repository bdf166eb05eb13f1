' Fills in the soil strength and stiffness values for one stage on every wall node's four spring
' sets (active and passive, sides A and B), then marks each spring as active and/or submerged.
' Each node's soil comes from the boring layer that holds it, found through that layer's
' SoilTypeIndex. Cohesion and friction may be reduced by soil code factors, clay may be switched
' to undrained strength according to the stage's UndrainedAnalysis mode, and project unit factors
' convert the results. With one layer, a single pass fills all four sets; with several layers, one
' pass fills side B and a second pass fills side A. The strength writes use index n before n is
' replaced, so they must come ahead of the flag loop.
Imports System.Math
Imports DeepExCloud

Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple
        ''' <summary>
        ''' Expects every spring array on MyW to hold NodeCount + 1 entries, boring layers counted
        ''' from 1, and each layer's SoilTypeIndex to be a valid index into both MySoils and Soils.
        ''' MyN selects the stage whose per-stage arrays are written.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage_BASE(ByRef MyN As Integer,
                                            ByRef MyB As BoringHelpers.Boring,
                                            ByRef MyW As WallAnalysis.WallSolver,
                                            ByRef MyST As StageListHelpers.StageSettings,
                                            ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions,
                                            ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                            ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Windex As Integer, ByRef Winst As MOD_WallResults.WallInstance, ByRef Soils As List(Of EarthPressure.SoilLayer2))

            ' J is the 1-based boring layer index for the current node; n is the stage index used
            ' for the Fr, c, IsActive and IsSubmerged arrays.
            Dim n, nsoils, J As Integer
            ' The layer count picks the branch below; a count of zero or less matches no Case, so
            ' no strengths are written and only the flag loop runs.
            nsoils = MyB.Nlayers
            J = 1
            ' n equals MyN while strengths are written, and is replaced after the Select block.
            n = MyN

            Dim Response1 As MsgBoxResult
            Dim iD As Integer
            Dim MyStr As String
            Dim Scode As Double = 1
            Dim SUcode As Double = 1
            Dim FRcode As Double = 1
            Dim Fr As Double
            Dim c As Double
            ' These starting values are overwritten right away from the project conversion
            ' factors.
            Dim cF As Double = 1000.0
            Dim kF As Double = 144.0
            Dim EuF As Double
            ' Cohesion-type values are divided by cF, which means multiplying by ConvC; for
            ' example, ConvC = 0.001 gives cF = 1000, so a cohesion of 200 becomes 0.2.
            cF = 1 / DS.ProjectInfo.ConvC
            ' kF is the square of the length conversion factor and is used only to scale kReese
            ' into the stiffness k.
            kF = (DS.ProjectInfo.ConvLD) ^ 2

            Dim SurchargeY, WaterY, WaterYexc As Double
            Dim inew As Integer
            '=============================================================
            Select Case nsoils
                Case 1
                    'go through wall segments once
                    Try
                        ' The bound is inclusive, so nodes 0 through NodeCount are visited. With a
                        ' single layer, every node uses layer 1.
                        For iD = 0 To MyW.NodeCount
                            'get spring location index, soil type
                            J = 1

                            'soil code factors
                            Scode = 1
                            ' The factors are reset to 1 for each node, so a node that gets no
                            ' soil code leaves c and Fr unreduced by the later divisions.
                            SUcode = 1
                            FRcode = 1
                            ' c begins as the converted cohesion, unfactored; the clay and
                            ' non-clay steps below divide it or replace it.
                            c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                            If MyST.SoilCode_Use = True And MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = False Then 'subtracted initial conditions here, must add back in
                                ' The project soil code's column and case supply the partial
                                ' factors. Friction is reduced on its tangent: phi = 30° with
                                ' FRcode = 1.25 gives atan(0.5774 / 1.25) = atan(0.4619), about
                                ' 24.8°, stored in radians. The reduced angle is read from the
                                ' Soils list, not MySoils.
                                SUcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                                Scode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                                FRcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                                'do not want to muliply undrained phi or undrained su!!
                                Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                            ElseIf MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = True Then
                                'a batch, soil by soil code!
                                SUcode = UserSoilCode1.Cases(0).F_Su
                                Scode = UserSoilCode1.Cases(0).F_C
                                ' In batch mode with multiple codes, each soil marked
                                ' UseInVariation takes its factors from the first case of
                                ' UserSoilCode1, whatever the project code settings are.
                                FRcode = UserSoilCode1.Cases(0).F_Fr
                                Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                            Else
                                ' When neither code branch applies, friction is only converted to
                                ' radians. The factors stay 1, so the later division of c changes
                                ' nothing.
                                Fr = MySoils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180
                                c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                            End If

                            ' Only clay can start undrained; every other soil type forces
                            ' InitialUndrained to False on all four springs.
                            If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType <> MODsoils.SoilType.CLAY Then
                                MyW.ActiveSpringsA(iD).InitialUndrained(MyN) = False
                                MyW.PassiveSpringsA(iD).InitialUndrained(MyN) = False
                                MyW.ActiveSpringsB(iD).InitialUndrained(MyN) = False
                                MyW.PassiveSpringsB(iD).InitialUndrained(MyN) = False
                            Else
                                MyW.ActiveSpringsA(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                                MyW.PassiveSpringsA(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                                MyW.ActiveSpringsB(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                                MyW.PassiveSpringsB(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                            End If

                            ' SoilType is written only for clay nodes. For other soils, whatever
                            ' each spring already holds for this stage stays as it is.
                            If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType = MODsoils.SoilType.CLAY Then
                                MyW.ActiveSpringsA(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                                MyW.ActiveSpringsB(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                                MyW.PassiveSpringsA(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                                MyW.PassiveSpringsB(iD).SoilType(MyN) = MODsoils.SoilType.CLAY

                                ' The modes are 0 drained, 1 undrained, 2 mixed and 3 undrained
                                ' with friction. Any other value matches no Case, so clay keeps
                                ' its cohesion without the Scode division.
                                Select Case MyST.UndrainedAnalysis
                                    Case 0 'drained
                                        ' Drained clay keeps its friction angle, and its cohesion
                                        ' is divided by the code factor; for example, 0.2 / 1.25 =
                                        ' 0.16.
                                        c = c / Scode
                                    Case 1 'undrained
                                        Fr = 0.0#
                                        ' Undrained clay has no friction, and its cohesion becomes
                                        ' Su / (cF * SUcode); for example, Su = 600, cF = 1000 and
                                        ' SUcode = 1.5 give 0.4.
                                        c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (cF * SUcode))
                                    Case 2 'mixed
                                        ' In mixed mode, only clay flagged IsUndrained is switched
                                        ' to Su with zero friction. Drained clay in this mode
                                        ' keeps c without the Scode division.
                                        If MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained = True Then
                                            c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (cF * SUcode))
                                            Fr = 0.0#
                                        End If
                                    Case 3 '3=undrained assuming internal phi
                                        ' Mode 3 keeps the undrained friction angle FRu, reduced
                                        ' on its tangent by SUcode instead of FRcode, alongside
                                        ' the factored Su.
                                        Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FRu * PI / 180) / SUcode)
                                        c = MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (SUcode * cF)
                                End Select
                            Else
                                ' Non-clay soils always keep their friction and divide cohesion by
                                ' Scode, which stays 1 when no code applies.
                                c = c / Scode
                            End If

                            inew = 0 'inew is the index for initial conditions. There's only one set for each element
                            MyW.ActiveSpringsA(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                            ' The same Fr and c go to all four springs of this node, because one
                            ' layer serves both sides.
                            MyW.ActiveSpringsA(iD).Fr(n) = Fr
                            MyW.ActiveSpringsA(iD).c(n) = c

                            MyW.ActiveSpringsB(iD).Fr(n) = Fr
                            MyW.ActiveSpringsB(iD).c(n) = c
                            MyW.PassiveSpringsB(iD).Fr(n) = Fr
                            MyW.PassiveSpringsB(iD).c(n) = c
                            MyW.PassiveSpringsA(iD).Fr(n) = Fr
                            MyW.PassiveSpringsA(iD).c(n) = c
                            'densities
                            MyW.ActiveSpringsA(iD).UnitWeightTotal(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightTotal / cF
                            ' Unit weights are converted with cF, like cohesion, and are stored
                            ' only on ActiveSpringsA here.
                            MyW.ActiveSpringsA(iD).UnitWeightDry(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightDry / cF

                            'other stuff
                            MyW.ActiveSpringsA(iD).e50(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).e50 / 100.0#
                            ' k = kReese * ConvC * ConvLD². e50 on the line above is divided by
                            ' 100, so an input of 0.5 is stored as 0.005.
                            MyW.ActiveSpringsA(iD).k(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).kReese / cF * kF
                            ' OCR goes to slot 0, not to the stage slot, so each stage overwrites
                            ' the same entry.
                            MyW.ActiveSpringsA(iD).OCR(0) = MyB.Layers(J).OCR
                            MyW.ActiveSpringsA(iD).Ko(MyN) = MyB.Layers(J).Ko

                            MyW.ActiveSpringsB(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                            ' gT and gD are not computed by this routine. The other springs copy
                            ' whatever ActiveSpringsA already holds for this stage, and e50, k and
                            ' Ko are copied from the values just set.
                            MyW.ActiveSpringsB(iD).gT(MyN) = MyW.ActiveSpringsA(iD).gT(MyN)
                            MyW.ActiveSpringsB(iD).gD(MyN) = MyW.ActiveSpringsA(iD).gD(MyN)
                            MyW.ActiveSpringsB(iD).e50(MyN) = MyW.ActiveSpringsA(iD).e50(MyN)
                            MyW.ActiveSpringsB(iD).k(MyN) = MyW.ActiveSpringsA(iD).k(MyN)
                            MyW.ActiveSpringsB(iD).OCR(0) = MyB.Layers(J).OCR
                            MyW.ActiveSpringsB(iD).Ko(MyN) = MyW.ActiveSpringsA(iD).Ko(MyN)

                            MyW.PassiveSpringsB(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                            MyW.PassiveSpringsB(iD).gT(MyN) = MyW.ActiveSpringsA(iD).gT(MyN)
                            MyW.PassiveSpringsB(iD).gD(MyN) = MyW.ActiveSpringsA(iD).gD(MyN)
                            MyW.PassiveSpringsB(iD).e50(MyN) = MyW.ActiveSpringsA(iD).e50(MyN)
                            MyW.PassiveSpringsB(iD).k(MyN) = MyW.ActiveSpringsA(iD).k(MyN)
                            MyW.PassiveSpringsB(iD).OCR(0) = MyB.Layers(J).OCR
                            MyW.PassiveSpringsB(iD).Ko(MyN) = MyW.ActiveSpringsA(iD).Ko(MyN)

                            MyW.PassiveSpringsA(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                            MyW.PassiveSpringsA(iD).gT(MyN) = MyW.ActiveSpringsA(iD).gT(MyN)
                            MyW.PassiveSpringsA(iD).gD(MyN) = MyW.ActiveSpringsA(iD).gD(MyN)
                            MyW.PassiveSpringsA(iD).e50(MyN) = MyW.ActiveSpringsA(iD).e50(MyN)
                            MyW.PassiveSpringsA(iD).k(MyN) = MyW.ActiveSpringsA(iD).k(MyN)
                            MyW.PassiveSpringsA(iD).OCR(0) = MyB.Layers(J).OCR
                            MyW.PassiveSpringsA(iD).Ko(MyN) = MyW.ActiveSpringsA(iD).Ko(MyN)

                            ' Side A's Poisson ratio goes to PressureAu and side B's to
                            ' PressureAv; with one layer, both receive the same value.
                            MyW.PressureAu(iD) = MySoils(MyB.Layers(J).SoilTypeIndex).PoissonRatio
                            MyW.PressureAv(iD) = MySoils(MyB.Layers(J).SoilTypeIndex).PoissonRatio

                            ' Interface friction is a single value per spring, not a per-stage
                            ' array, so the latest stage's setup replaces it.
                            MyW.PassiveSpringsA(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                            MyW.PassiveSpringsB(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                            MyW.ActiveSpringsA(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                            MyW.ActiveSpringsB(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction

                            ' In this branch, only the active springs receive ShearStiffnessX.
                            MyW.ActiveSpringsA(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX
                            MyW.ActiveSpringsB(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX
                        Next iD
                    Catch ex As Exception
                        Dim mystr1 As String
                        mystr1 = ex.ToString
                        ' A failure at any node shows the exception text with a localized caption
                        ' and ends the loop. Nodes after the failing one keep their earlier
                        ' values, and the routine goes on to the flag loop.
                        MsgBox(mystr1, MsgBoxStyle.OkOnly, Reports.lstr(5281))
                    End Try

                ' With several layers, side B and side A are filled in separate passes. The passes
                ' differ only in which layer a node lying exactly on a layer boundary is assigned
                ' to. This branch has no exception handler.
                Case Is > 1
                    J = 1
                    ' Side B pass. J only moves downward, by at most one layer per node, so the
                    ' walk relies on RES.EL falling from node 0 onward.
                    For iD = 0 To MyW.NodeCount
                        'get spring location index, soil type
                        If (J + 1) <= nsoils Then
                            If MyW.RES.EL(iD) < MyB.Layers(J).EL And MyW.RES.EL(iD) > MyB.Layers(J + 1).EL Then
                                J = J
                            End If

                            ' The test is <=, so a node exactly at the top of the next layer goes
                            ' to that lower layer on side B. For example, with layer 2 topping at
                            ' EL 10, a node at 10 uses layer 2.
                            If MyW.RES.EL(iD) <= MyB.Layers(J + 1).EL Then
                                J = J + 1
                            End If
                        End If
                        ' The clamp keeps J within the boring's layers.
                        J = Min(J, nsoils)

                        'soil code factors
                        Scode = 1
                        SUcode = 1
                        FRcode = 1
                        ' The factoring and undrained logic below matches the single-layer branch,
                        ' applied to this node's layer.
                        c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                        If MyST.SoilCode_Use = True And MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = False Then 'subtracted initial conditions here, must add back in
                            SUcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            Scode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            FRcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr

                            'do not want to muliply undrained phi or undrained su!!
                            Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                        ElseIf MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = True Then
                            'a batch, soil by soil code!
                            SUcode = UserSoilCode1.Cases(0).F_Su
                            Scode = UserSoilCode1.Cases(0).F_C
                            FRcode = UserSoilCode1.Cases(0).F_Fr
                            Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                        Else
                            Fr = MySoils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180
                            c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                        End If

                        ' This pass sets InitialUndrained and SoilType only on the side B springs;
                        ' side A is handled in the second pass.
                        If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType <> MODsoils.SoilType.CLAY Then
                            MyW.ActiveSpringsB(iD).InitialUndrained(MyN) = False
                            MyW.PassiveSpringsB(iD).InitialUndrained(MyN) = False
                        Else
                            MyW.ActiveSpringsB(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                            MyW.PassiveSpringsB(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                        End If

                        If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType = MODsoils.SoilType.CLAY Then
                            MyW.ActiveSpringsB(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                            MyW.PassiveSpringsB(iD).SoilType(MyN) = MODsoils.SoilType.CLAY

                            Select Case MyST.UndrainedAnalysis
                                Case 0 'drained
                                    c = c / Scode
                                Case 1 'undrained
                                    Fr = 0.0#
                                    c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (SUcode * cF))
                                Case 2 'mixed
                                    If MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained = True Then
                                        c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (SUcode * cF))
                                        Fr = 0.0#
                                    End If
                                Case 3 '3=undrained assuming internal phi
                                    Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FRu * PI / 180) / SUcode)
                                    c = MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (SUcode * cF)
                            End Select
                        Else
                            c = c / Scode
                        End If

                        inew = 0 'inew is the index for initial conditions. There's only one set for each element

                        ' Fr and c go only to the side B springs here.
                        MyW.ActiveSpringsB(iD).Fr(n) = Fr
                        MyW.ActiveSpringsB(iD).c(n) = c
                        MyW.PassiveSpringsB(iD).Fr(n) = Fr
                        MyW.PassiveSpringsB(iD).c(n) = c

                        MyW.ActiveSpringsB(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                        ' Unit weights, e50 and k are set on ActiveSpringsB, and PassiveSpringsB
                        ' copies from it below.
                        MyW.ActiveSpringsB(iD).UnitWeightTotal(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightTotal / cF
                        MyW.ActiveSpringsB(iD).UnitWeightDry(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightDry / cF

                        MyW.ActiveSpringsB(iD).e50(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).e50 / 100.0#
                        MyW.ActiveSpringsB(iD).k(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).kReese / cF * kF

                        MyW.ActiveSpringsB(iD).OCR(0) = MyB.Layers(J).OCR
                        MyW.ActiveSpringsB(iD).Ko(MyN) = MyB.Layers(J).Ko

                        MyW.ActiveSpringsB(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                        MyW.ActiveSpringsB(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX

                        MyW.PassiveSpringsB(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                        ' gT and gD copy whatever ActiveSpringsB holds for this stage; this
                        ' routine does not compute them.
                        MyW.PassiveSpringsB(iD).gT(MyN) = MyW.ActiveSpringsB(iD).gT(MyN)
                        MyW.PassiveSpringsB(iD).gD(MyN) = MyW.ActiveSpringsB(iD).gD(MyN)
                        MyW.PassiveSpringsB(iD).e50(MyN) = MyW.ActiveSpringsB(iD).e50(MyN)
                        MyW.PassiveSpringsB(iD).k(MyN) = MyW.ActiveSpringsB(iD).k(MyN)
                        MyW.PassiveSpringsB(iD).OCR(0) = MyB.Layers(J).OCR
                        MyW.PassiveSpringsB(iD).Ko(MyN) = MyB.Layers(J).Ko

                        ' Side B writes only PressureAv; PressureAu is set by the side A pass.
                        MyW.PressureAv(iD) = MySoils(MyB.Layers(J).SoilTypeIndex).PoissonRatio
                        MyW.PassiveSpringsB(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsB(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX
                    Next iD
                    '=======================
                    J = 1
                    'go through wall segments once
                    For iD = 0 To MyW.NodeCount
                        'get spring location index, soil type
                        If (J + 1) <= nsoils Then
                            ' Side A pass, restarted at layer 1 for node 0.
                            If MyW.RES.EL(iD) < MyB.Layers(J).EL And MyW.RES.EL(iD) >= MyB.Layers(J + 1).EL Then
                                J = J
                            End If

                            ' The test is strict <, so a node exactly on the next layer's top
                            ' stays in the upper layer on side A. With layer 2 topping at EL 10, a
                            ' node at 10 uses layer 1 here and layer 2 on side B.
                            If MyW.RES.EL(iD) < MyB.Layers(J + 1).EL Then
                                J = J + 1
                            End If
                        End If
                        ' The clamp keeps J within the boring's layers, as on side B.
                        J = Min(J, nsoils)
                        'soil code factors
                        Scode = 1
                        SUcode = 1
                        FRcode = 1
                        c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                        If MyST.SoilCode_Use = True And MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = False Then 'subtracted initial conditions here, must add back in
                            SUcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            Scode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            FRcode = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                            'do not want to muliply undrained phi or undrained su!!
                            Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                        ElseIf MySoils(MyB.Layers(J).SoilTypeIndex).UseInVariation = True And MyST.UseMultipleCodes = True Then
                            'a batch, soil by soil code!
                            SUcode = UserSoilCode1.Cases(0).F_Su
                            Scode = UserSoilCode1.Cases(0).F_C
                            FRcode = UserSoilCode1.Cases(0).F_Fr
                            Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180) / FRcode)
                        Else
                            Fr = MySoils(MyB.Layers(J).SoilTypeIndex).FrictionAngle * PI / 180
                            c = MySoils(MyB.Layers(J).SoilTypeIndex).Cohesion / cF
                        End If

                        ' Only the side A springs receive InitialUndrained and SoilType in this
                        ' pass.
                        If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType <> MODsoils.SoilType.CLAY Then
                            MyW.ActiveSpringsA(iD).InitialUndrained(MyN) = False
                            MyW.PassiveSpringsA(iD).InitialUndrained(MyN) = False
                        Else
                            MyW.ActiveSpringsA(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                            MyW.PassiveSpringsA(iD).InitialUndrained(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained
                        End If

                        If MySoils(MyB.Layers(J).SoilTypeIndex).SoilType = MODsoils.SoilType.CLAY Then
                            MyW.ActiveSpringsA(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                            MyW.PassiveSpringsA(iD).SoilType(MyN) = MODsoils.SoilType.CLAY
                            Select Case MyST.UndrainedAnalysis
                                Case 0 'drained
                                    c = c / Scode
                                Case 1 'undrained
                                    Fr = 0.0#
                                    c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (cF * SUcode))
                                Case 2 'mixed
                                    If MySoils(MyB.Layers(J).SoilTypeIndex).IsUndrained = True Then
                                        c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (cF * SUcode))
                                        Fr = 0.0#
                                    End If
                                Case 3 'undrained with internal phi
                                    c = (MySoils(MyB.Layers(J).SoilTypeIndex).UndrainedShearStrength / (SUcode * cF))
                                    Fr = Atan(Tan(Soils(MyB.Layers(J).SoilTypeIndex).FRu * PI / 180) / SUcode)
                            End Select
                        Else
                            c = c / Scode
                        End If

                        inew = 0 'inew is the index for initial conditions. There's only one set for each element

                        ' n is still MyN here, so side A's strengths land in the same stage slot
                        ' as side B's.
                        MyW.ActiveSpringsA(iD).Fr(n) = Fr
                        MyW.ActiveSpringsA(iD).c(n) = c
                        MyW.PassiveSpringsA(iD).Fr(n) = Fr
                        MyW.PassiveSpringsA(iD).c(n) = c

                        MyW.ActiveSpringsA(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                        MyW.ActiveSpringsA(iD).UnitWeightTotal(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightTotal / cF
                        MyW.ActiveSpringsA(iD).UnitWeightDry(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).UnitWeightDry / cF

                        MyW.ActiveSpringsA(iD).e50(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).e50 / 100.0#
                        MyW.ActiveSpringsA(iD).k(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).kReese / cF * kF

                        MyW.ActiveSpringsA(iD).OCR(0) = MyB.Layers(J).OCR
                        MyW.ActiveSpringsA(iD).Ko(MyN) = MyB.Layers(J).Ko

                        MyW.ActiveSpringsA(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                        MyW.ActiveSpringsA(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX

                        MyW.PassiveSpringsA(iD).SoilIndex(MyN) = MyB.Layers(J).SoilTypeIndex
                        ' PassiveSpringsA copies gT, gD, e50 and k from ActiveSpringsA for this
                        ' stage.
                        MyW.PassiveSpringsA(iD).gT(MyN) = MyW.ActiveSpringsA(iD).gT(MyN)
                        MyW.PassiveSpringsA(iD).gD(MyN) = MyW.ActiveSpringsA(iD).gD(MyN)
                        MyW.PassiveSpringsA(iD).e50(MyN) = MyW.ActiveSpringsA(iD).e50(MyN)
                        MyW.PassiveSpringsA(iD).k(MyN) = MyW.ActiveSpringsA(iD).k(MyN)
                        MyW.PassiveSpringsA(iD).OCR(0) = MyB.Layers(J).OCR
                        MyW.PassiveSpringsA(iD).Ko(MyN) = MyB.Layers(J).Ko
                        ' PressureAu holds the Poisson ratio of the layer that side A assigns to
                        ' this node.
                        MyW.PressureAu(iD) = MySoils(MyB.Layers(J).SoilTypeIndex).PoissonRatio

                        MyW.PassiveSpringsA(iD).fDM7 = MySoils(MyB.Layers(J).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsA(iD).Kx(MyN) = MySoils(MyB.Layers(J).SoilTypeIndex).ShearStiffnessX
                    Next iD

            End Select


            Try
                ' From here on, n is the last index of DS.SoilChanges, and the flag arrays below
                ' use it. If the count cannot be read, the exception is swallowed and n stays MyN.
                n = DS.SoilChanges.Count - 1
            Catch ex As Exception

            End Try

            Dim ise As Integer = MyST.LeftSurface.GetUpperBound(0)
            ' Active springs are tested against WaterY and passive springs against WaterYexc, so
            ' the two sides can have different water levels.
            WaterY = MyST.WaterData.Z
            WaterYexc = MyST.WaterData.PrimaryValue
            If MyST.WaterData.UseWaterLine Then
                ' With a custom water line, both levels become that line's height at the wall's x
                ' position, so both sides share one level.
                WaterY = MyST.WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                WaterYexc = MyST.WaterData.CustomSurface.Y_Surface(MyW.RES.x)
            End If
            ' The surcharge surface height at the wall's x position decides which springs are
            ' below ground.
            SurchargeY = ModMain.Y_Surface(MyW.RES.x, MyST)
            ' Each node below the surface has all four springs turned on, and each node above it
            ' has them turned off.
            For iD = 0 To MyW.NodeCount
                If MyW.RES.EL(iD) < SurchargeY Then
                    MyW.ActiveSpringsA(iD).IsActive(n) = True
                    MyW.ActiveSpringsB(iD).IsActive(n) = True
                End If

                If MyW.RES.EL(iD) > SurchargeY Then
                    MyW.ActiveSpringsA(iD).IsActive(n) = False
                    MyW.ActiveSpringsB(iD).IsActive(n) = False
                End If

                ' A node exactly at the surface gets side A's spring turned off and side B's
                ' spring turned on.
                If MyW.RES.EL(iD) = SurchargeY Then
                    MyW.ActiveSpringsA(iD).IsActive(n) = False
                    MyW.ActiveSpringsB(iD).IsActive(n) = True
                End If
                '-
                If MyW.RES.EL(iD) < SurchargeY Then
                    MyW.PassiveSpringsA(iD).IsActive(n) = True
                    MyW.PassiveSpringsB(iD).IsActive(n) = True
                End If

                If MyW.RES.EL(iD) > SurchargeY Then
                    MyW.PassiveSpringsA(iD).IsActive(n) = False
                    MyW.PassiveSpringsB(iD).IsActive(n) = False
                End If

                ' The passive springs follow the same rule at the surface: side A off, side B on.
                If MyW.RES.EL(iD) = SurchargeY Then
                    MyW.PassiveSpringsA(iD).IsActive(n) = False
                    MyW.PassiveSpringsB(iD).IsActive(n) = True
                End If
                '=======================
                MyW.ActiveSpringsA(iD).IsSubmerged(n) = False
                ' The submerged flags are cleared first, so a node at or above the water level
                ' always ends up not submerged.
                MyW.ActiveSpringsB(iD).IsSubmerged(n) = False

                If MyW.RES.EL(iD) < WaterY Then
                    MyW.ActiveSpringsA(iD).IsSubmerged(n) = True
                    MyW.ActiveSpringsB(iD).IsSubmerged(n) = True
                End If
                '-
                MyW.PassiveSpringsA(iD).IsSubmerged(n) = False
                MyW.PassiveSpringsB(iD).IsSubmerged(n) = False

                ' Passive springs count as submerged only strictly below WaterYexc; a node exactly
                ' at that level is not submerged.
                If MyW.RES.EL(iD) < WaterYexc Then
                    MyW.PassiveSpringsA(iD).IsSubmerged(n) = True
                    MyW.PassiveSpringsB(iD).IsSubmerged(n) = True
                End If

            Next

        End Sub


    End Class

End Module
