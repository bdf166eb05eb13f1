Imports Microsoft.VisualBasic.ControlChars
Imports System.Math
Imports DevExpress.XtraPrinting.Native.WebClientUIControl
Imports HelixPile.Reports
Imports DeepExCloud
Imports DeepExLinkCsharp

Partial Module MOD_DeepCalculator

#Region "Deep Calculations"
    Partial Public Class DeepCalculatorSimple

#Region "Surcharge loads due to strip loadsN Calculation"


        ''' <summary>
        ''' Sets up one stage's soil springs along a wall from a boring rebuilt at the wall's x,
        ''' side by side. For the left side it regenerates MyB through the first surface line, finds
        ''' the layer at each node, and factors friction and cohesion by the stage's soil code and
        ''' undrained option. It then writes strength, unit weights, e50, k, OCR, Ko, interface
        ''' friction and Kx into ActiveSpringsA and ActiveSpringsB. The right side regenerates MyB
        ''' again and fills PassiveSpringsA and PassiveSpringsB the same way. Most per-stage arrays
        ''' are indexed by MyN and Fr and c by i. Finally IsActive and IsSubmerged are set at each
        ''' node from the ground surface and the two water levels.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage_CustomLine(ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions,
                                                            ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                            ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet,
                                                            ByRef DS As SummaryTableBuilder.DesignSection,
                                                            ByRef Windex As Integer, ByRef Winst As MOD_WallResults.WallInstance,
                                                            ByRef Soils As List(Of EarthPressure.SoilLayer2),
                                                            ByRef P3 As CountryLookup.ProjectModel)
            Dim jj As Integer
            ' MyLayers is read from index 1.
            Dim LayerIndx As Integer = 1
            Dim MyNp As Integer = 1
            Dim Nlayers As Integer = MyB.Nlayers
            ' i starts as the stage index MyN and addresses the Fr and c slots in every spring
            ' loop below. It is reassigned only after both sides are filled.
            Dim i As Integer = MyN

            ' F_C divides cohesion, F_Su divides undrained strength and the tangent of FRu, and
            ' F_Fr divides the tangent of the friction angle. A factor of 1 leaves the value as
            ' converted.
            Dim F_C As Double = 1
            Dim F_Su As Double = 1
            Dim Fs As Double
            Dim F_Fr As Double = 1
            ' c and Fr hold the current node's cohesion and friction angle in radians. They are
            ' recomputed at each node before being written, so nothing carries over from one node
            ' to the next.
            Dim c As Double
            Dim Fr As Double
            Dim ConvC As Double = 1000
            Dim ConvLD As Double = 12 * 12
            ' ConvC becomes the reciprocal of the project factor and ConvLD its square, replacing
            ' the starting values 1000 and 144. For example, ProjectInfo.ConvLD = 12 gives ConvLD
            ' = 144.
            ConvC = 1 / DS.ProjectInfo.ConvC
            ConvLD = Math.Pow(DS.ProjectInfo.ConvLD, 2)

            'get equivalent boring at first line
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, MyB, MySoils, P3)
            ' GenerateEquivalentBoringAtX rebuilds MyB at the wall's x, so the layer count must be
            ' read again after it. The value read at the start is overwritten.
            Nlayers = MyB.Nlayers
            ''Left Side
            'Set Active -passive pressures ad each depth nodes and elevations to the results variable

            Select Case Nlayers
                ' With a single layer, every node takes the layer at LayerIndx without any
                ' elevation test, and both ActiveSpringsA and ActiveSpringsB are filled in the
                ' same pass.
                Case 1
                    Try
                        ' The node range is inclusive, so every spring array and the MyW pressure
                        ' arrays must hold index NodeCount.
                        For jj = 0 To MyW.NodeCount
                            ' The factors are reset at every node, so a soil without
                            ' UseInVariation sees 1 and the divisions below leave its c and Fr
                            ' unreduced.
                            F_C = 1
                            F_Su = 1
                            F_Fr = 1
                            ' Dividing by ConvC multiplies by DS.ProjectInfo.ConvC, because ConvC
                            ' holds its reciprocal. With ProjectInfo.ConvC = 0.001, c = 25 becomes
                            ' 0.025.
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                            ' Code factors apply only to soils flagged UseInVariation. The stage's
                            ' single code is used when SoilCode_Use is on and UseMultipleCodes is
                            ' off. The ElseIf takes case 0 of UserSoilCode1 whenever
                            ' UseMultipleCodes is on, without looking at SoilCode_Use.
                            If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                                ' The built-in table is read at column SoilCode_Index and case
                                ' SoilCode_Case, so both must be valid positions in
                                ' SoilCodeDefaults.Columns and its Cases.
                                F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                                F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                                F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                                ' The factored friction angle is in radians, and F_Fr divides the
                                ' tangent, not the angle. Example: 30° with F_Fr = 1.25 gives
                                ' atan(0.5774 / 1.25) = atan(0.4619) ≈ 24.8°, or about 0.433 rad.
                                Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                            ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                                F_Su = UserSoilCode1.Cases(0).F_Su
                                F_C = UserSoilCode1.Cases(0).F_C
                                F_Fr = UserSoilCode1.Cases(0).F_Fr
                                ' As in the single-code branch, the factored angle reads
                                ' FrictionAngle from Soils, while cohesion and the unfactored
                                ' branch read MySoils. Both lists are indexed by the same
                                ' SoilTypeIndex, so they must hold the same soils in the same
                                ' order.
                                Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                            Else
                                ' Without a code, FR is only converted from degrees to radians,
                                ' for example 30° to 0.5236.
                                Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                            End If
                            ' InitialUndrained can be true only for SoilType 1. Every other type
                            ' is marked drained, whatever its IsUndrained flag says.
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                                ' InitialUndrained is stored per stage at MyN, so the flags
                                ' written for earlier stages stay as they were.
                                MyW.ActiveSpringsA(jj).InitialUndrained(MyN) = False
                                MyW.ActiveSpringsB(jj).InitialUndrained(MyN) = False
                            Else
                                ' For type 1 soils the flag copies IsUndrained whatever
                                ' UndrainedAnalysis option is chosen below, so the flag and the
                                ' strength model are set independently.
                                MyW.ActiveSpringsA(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                                MyW.ActiveSpringsB(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                            End If
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                                ' Only the value 1 is ever written to SoilType here. For other
                                ' soils SoilType(MyN) keeps whatever it already held.
                                MyW.ActiveSpringsA(jj).SoilType(MyN) = 1
                                MyW.ActiveSpringsB(jj).SoilType(MyN) = 1
                                ' UndrainedAnalysis decides the strength of a type 1 soil. 0 keeps
                                ' the drained angle and divides c by F_C. 1 uses Su / F_Su with
                                ' zero friction for every type 1 soil. 2 does the same only for
                                ' soils flagged IsUndrained. 3 pairs Su / F_Su with the FRu angle
                                ' reduced through F_Su. Any other value leaves c and Fr as set
                                ' above. F_Su sits in the same divisor as ConvC, so the factor and
                                ' the unit change are applied together.
                                Select Case MyST.UndrainedAnalysis

                                    Case 0 ' using C ang Frictions
                                        ' Example: with ProjectInfo.ConvC = 0.001 and F_C = 1.25,
                                        ' a cohesion of 500 becomes 0.5 when read above and 0.4
                                        ' here.
                                        c = c / F_C

                                    Case 1
                                        Fr = 0
                                        ' Example: ConvC is 1000 when ProjectInfo.ConvC = 0.001.
                                        ' With F_Su = 1.25, Su = 1000 gives 1000 / (1000 × 1.25) =
                                        ' 0.8, and the friction angle is dropped.
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                    Case 2
                                        ' A type 1 soil not flagged IsUndrained keeps c and Fr
                                        ' from the code step above. Unlike case 0, no F_C division
                                        ' follows.
                                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then

                                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                            Fr = 0
                                        Else
                                        End If
                                    Case 3
                                        ' The undrained angle FRu is reduced with F_Su, not F_Fr.
                                        Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                        ' Case 3 is the only undrained option that keeps a
                                        ' non-zero friction angle alongside Su.
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                                End Select

                            Else
                                ' Soils other than type 1 always have c divided by F_C. F_C is 1
                                ' unless a code applied above, and it must not be zero.
                                c = c / F_C

                            End If

                            ' SoilIndex holds the index into MySoils, not the position in
                            ' MyB.MyLayers.
                            MyW.ActiveSpringsA(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            ' Fr and c are stored at slot i, which still equals MyN here.
                            MyW.ActiveSpringsA(jj).Fr(i) = Fr
                            MyW.ActiveSpringsA(jj).c(i) = c

                            MyW.ActiveSpringsB(jj).Fr(i) = Fr
                            MyW.ActiveSpringsB(jj).c(i) = c

                            ' Unit weights are divided by ConvC like cohesion, so with
                            ' ProjectInfo.ConvC = 0.001 a total unit weight of 120 becomes 0.12.
                            MyW.ActiveSpringsA(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.ActiveSpringsA(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                            ' e50 is stored divided by 100, so an input of 2 becomes 0.02.
                            MyW.ActiveSpringsA(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                            ' k = kReese × ProjectInfo.ConvC × ProjectInfo.ConvLD². With 0.001 and
                            ' 12, kReese = 500 gives 500 × 0.001 × 144 = 72.
                            MyW.ActiveSpringsA(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                            ' OCR always goes to index 0, and fDM7 is a single value, so each
                            ' stage overwrites them, unlike the MyN-indexed arrays.
                            MyW.ActiveSpringsA(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            ' OCR and Ko come from the boring layer, not from the soil record, so
                            ' two layers of the same soil can carry different values.
                            MyW.ActiveSpringsA(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                            ' ActiveSpringsB copies gT, gD, e50, k and Ko from ActiveSpringsA at
                            ' the same node, so the A values must be written first. gT and gD are
                            ' not written on A in this method, so B receives whatever A already
                            ' held.
                            MyW.ActiveSpringsB(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.ActiveSpringsB(jj).gT(MyN) = MyW.ActiveSpringsA(jj).gT(MyN)
                            MyW.ActiveSpringsB(jj).gD(MyN) = MyW.ActiveSpringsA(jj).gD(MyN)
                            MyW.ActiveSpringsB(jj).e50(MyN) = MyW.ActiveSpringsA(jj).e50(MyN)
                            MyW.ActiveSpringsB(jj).k(MyN) = MyW.ActiveSpringsA(jj).k(MyN)
                            MyW.ActiveSpringsB(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.ActiveSpringsB(jj).Ko(MyN) = MyW.ActiveSpringsA(jj).Ko(MyN)

                            ' PressureAu and PressureAv take the soil's Poisson ratio at each
                            ' node. The right side can write them again later, and the last write
                            ' is the value kept.
                            MyW.PressureAu(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                            MyW.PressureAv(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                            ' InterfaceFriction is stored as given, with no unit conversion or
                            ' code factor.
                            MyW.ActiveSpringsA(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                            MyW.ActiveSpringsB(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                            ' Kx is copied without ConvC scaling, unlike the unit weights and k.
                            MyW.ActiveSpringsA(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                            MyW.ActiveSpringsB(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        Next
                    Catch ex As Exception
                        ' An error inside the loop shows the exception and drops the remaining
                        ' nodes of this side. The method then carries on with the next side.
                        MsgBox(ex.ToString(), , lstr(5281))
                    End Try
                ' With several layers, each side is filled in two walks down the nodes: the B
                ' springs first, then the A springs, and each walk restarts at layer 1. Because
                ' the index only moves down, nodes must be ordered from the top down, and it
                ' advances at most one layer per node.
                Case Is > 1
                    LayerIndx = 1
                    For jj = 0 To MyW.NodeCount

                        If LayerIndx + 1 <= Nlayers Then
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx).EL And MyW.RES.EL(jj) > MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx
                            End If
                            ' A node at or below the next layer's top moves into that layer.
                            ' Example: if layer 2 tops at -10, a node at -10 goes to layer 2 in
                            ' this walk.
                            If MyW.RES.EL(jj) <= MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx + 1
                            End If
                        Else
                        End If
                        ' Keeps the index on the last layer for nodes below the deepest layer top.
                        LayerIndx = Min(LayerIndx, Nlayers)
                        F_C = 1
                        F_Su = 1
                        F_Fr = 1
                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        ' The soil-code step matches the single-layer case but reads the layer
                        ' found by the walk, so the factors can change from node to node as the
                        ' soil changes.
                        If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                            F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                        ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                            F_Su = UserSoilCode1.Cases(0).F_Su
                            F_C = UserSoilCode1.Cases(0).F_C
                            F_Fr = UserSoilCode1.Cases(0).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)

                        Else
                            Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        End If
                        ' This walk writes only ActiveSpringsB, so its flags and strengths follow
                        ' the inclusive boundary test above.
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                            MyW.ActiveSpringsB(jj).InitialUndrained(MyN) = False
                        Else
                            MyW.ActiveSpringsB(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.ActiveSpringsB(jj).SoilType(MyN) = 1
                            Select Case MyST.UndrainedAnalysis

                                Case 0 ' using C ang Frictions
                                    c = c / F_C

                                Case 1
                                    Fr = 0
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (F_Su * ConvC)

                                Case 2
                                    If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then

                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (F_Su * ConvC)
                                        Fr = 0
                                    Else
                                    End If
                                Case 3
                                    Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (F_Su * ConvC)

                            End Select
                        Else
                            c = c / F_C
                        End If
                        MyW.ActiveSpringsB(jj).Fr(i) = Fr
                        MyW.ActiveSpringsB(jj).c(i) = c


                        MyW.ActiveSpringsB(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.ActiveSpringsB(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsB(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsB(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.ActiveSpringsB(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.ActiveSpringsB(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.ActiveSpringsB(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko

                        MyW.ActiveSpringsB(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                        MyW.ActiveSpringsB(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        ' In this case PressureAv comes from the B walk and PressureAu from the A
                        ' walk below. At a node exactly on a layer top the two can therefore hold
                        ' the ratios of different layers.
                        MyW.PressureAv(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                    Next
                    ' The A walk starts again at layer 1 and moves down only when a node lies
                    ' strictly below the next layer's top.
                    LayerIndx = 1
                    For jj = 0 To MyW.NodeCount
                        If LayerIndx + 1 <= Nlayers Then
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx).EL And MyW.RES.EL(jj) >= MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx
                            End If
                            ' Example: if layer 2 tops at -10, a node at -10 stays in layer 1 here
                            ' but went to layer 2 in the B walk. The A and B springs at that node
                            ' can therefore take different soils.
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx + 1
                            End If
                        Else
                            LayerIndx = LayerIndx
                        End If
                        LayerIndx = Min(LayerIndx, Nlayers)
                        F_C = 1
                        F_Su = 1
                        F_Fr = 1
                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                            F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                        ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                            F_Su = UserSoilCode1.Cases(0).F_Su
                            F_C = UserSoilCode1.Cases(0).F_C
                            F_Fr = UserSoilCode1.Cases(0).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)

                        Else
                            Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                            MyW.ActiveSpringsA(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.ActiveSpringsA(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.ActiveSpringsA(jj).SoilType(MyN) = 1
                            Select Case MyST.UndrainedAnalysis

                                Case 0 ' using C ang Frictions
                                    c = c / F_C

                                Case 1

                                    Fr = 0
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                Case 2
                                    If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                        Fr = 0
                                    Else

                                    End If
                                Case 3
                                    Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                            End Select
                        Else
                            c = c / F_C
                        End If

                        ' Fr and c for ActiveSpringsA go to slot i, as in the single-layer case,
                        ' while the other per-stage arrays use MyN.
                        MyW.ActiveSpringsA(jj).Fr(i) = Fr
                        MyW.ActiveSpringsA(jj).c(i) = c

                        MyW.ActiveSpringsA(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.ActiveSpringsA(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsA(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsA(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.ActiveSpringsA(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.ActiveSpringsA(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.ActiveSpringsA(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                        MyW.ActiveSpringsA(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                        MyW.ActiveSpringsA(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                        MyW.PressureAu(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                    Next

            End Select

            '' Right side
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, MyB, MySoils, P3)

            ' MyB is rebuilt again before the right side, so Nlayers is read afresh.
            Nlayers = MyB.Nlayers


            ' On the right, a single-layer boring again fills both passive spring sets in one pass
            ' without an elevation walk.
            Select Case Nlayers
                Case 1
                    Try
                        For jj = 0 To MyW.NodeCount
                            F_C = 1
                            F_Su = 1
                            F_Fr = 1
                            ' These reads use LayerIndx as it stands, so every node on this side
                            ' gets that one layer's properties.
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                            If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                                F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                                F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                                F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                                Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                            ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                                F_Su = UserSoilCode1.Cases(0).F_Su
                                F_C = UserSoilCode1.Cases(0).F_C
                                F_Fr = UserSoilCode1.Cases(0).F_Fr
                                Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                            Else
                                Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                            End If
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                                MyW.PassiveSpringsA(jj).InitialUndrained(MyN) = False
                                MyW.PassiveSpringsB(jj).InitialUndrained(MyN) = False

                            Else
                                MyW.PassiveSpringsA(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                                MyW.PassiveSpringsB(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                            End If
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                                ' Passive springs get SoilType 1 only for type 1 soils. Other
                                ' soils leave the slot at MyN as it was, as on the active side.
                                MyW.PassiveSpringsA(jj).SoilType(MyN) = 1
                                MyW.PassiveSpringsB(jj).SoilType(MyN) = 1
                                Select Case MyST.UndrainedAnalysis

                                    Case 0 ' using C ang Frictions
                                        c = c / F_C

                                    Case 1
                                        Fr = 0
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                    Case 2
                                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then
                                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                            Fr = 0
                                        Else
                                        End If
                                    Case 3
                                        Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                                End Select
                            Else
                                c = c / F_C

                            End If

                            ' SoilIndex is written here for PassiveSpringsA and further down for
                            ' PassiveSpringsB, both from the same layer.
                            MyW.PassiveSpringsA(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.PassiveSpringsA(jj).Fr(i) = Fr
                            MyW.PassiveSpringsA(jj).c(i) = c


                            MyW.PassiveSpringsB(jj).Fr(i) = Fr
                            MyW.PassiveSpringsB(jj).c(i) = c


                            MyW.PassiveSpringsA(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.PassiveSpringsA(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                            MyW.PassiveSpringsA(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                            MyW.PassiveSpringsA(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                            MyW.PassiveSpringsA(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.PassiveSpringsA(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                            MyW.PassiveSpringsB(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.PassiveSpringsB(jj).gT(MyN) = MyW.ActiveSpringsA(jj).gT(MyN)
                            MyW.PassiveSpringsB(jj).gD(MyN) = MyW.ActiveSpringsA(jj).gD(MyN)
                            MyW.PassiveSpringsB(jj).e50(MyN) = MyW.ActiveSpringsA(jj).e50(MyN)
                            MyW.PassiveSpringsB(jj).k(MyN) = MyW.ActiveSpringsA(jj).k(MyN)
                            MyW.PassiveSpringsB(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.PassiveSpringsB(jj).Ko(MyN) = MyW.ActiveSpringsA(jj).Ko(MyN)

                            ' These writes replace the Poisson ratios the left side stored at
                            ' every node. The multi-layer right walks do not write them, so in
                            ' that case the left-side values remain.
                            MyW.PressureAu(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                            MyW.PressureAv(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                            MyW.PassiveSpringsA(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                            MyW.PassiveSpringsB(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                            MyW.PassiveSpringsA(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                            MyW.PassiveSpringsB(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        Next
                    Catch ex As Exception
                        ' As on the left, the error is shown, the remaining right-side nodes are
                        ' skipped, and execution goes on to the flag loop below.
                        MsgBox(ex.ToString(), , lstr(5281))
                    End Try
                Case Is > 1
                    ' The right side uses the same two-pass walk as the left, filling SpRJ first
                    ' and then SpRI.
                    LayerIndx = 1

                    For jj = 0 To MyW.NodeCount

                        ' Right-side J walk; a node on a layer top goes to the lower layer, as on
                        ' the left.
                        If LayerIndx + 1 <= Nlayers Then
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx).EL And MyW.RES.EL(jj) > MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx
                            End If
                            If MyW.RES.EL(jj) <= MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx + 1
                            End If

                        Else
                            LayerIndx = LayerIndx
                        End If
                        LayerIndx = Min(LayerIndx, Nlayers)
                        F_C = 1
                        F_Su = 1
                        F_Fr = 1
                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                            F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                        ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                            F_Su = UserSoilCode1.Cases(0).F_Su
                            F_C = UserSoilCode1.Cases(0).F_C
                            F_Fr = UserSoilCode1.Cases(0).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                        Else
                            Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                            ' This walk writes only PassiveSpringsB and uses the inclusive
                            ' boundary test, like the left B walk.
                            MyW.PassiveSpringsB(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.PassiveSpringsB(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.PassiveSpringsB(jj).SoilType(MyN) = 1
                            Select Case MyST.UndrainedAnalysis

                                Case 0 ' using C ang Frictions
                                    c = c / F_C

                                Case 1
                                    Fr = 0
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (F_Su * ConvC)
                                Case 2
                                    If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (F_Su * ConvC)
                                        Fr = 0
                                    Else

                                    End If
                                Case 3
                                    Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                            End Select
                        Else
                            c = c / F_C
                        End If
                        MyW.PassiveSpringsB(jj).Fr(i) = Fr
                        MyW.PassiveSpringsB(jj).c(i) = c

                        MyW.PassiveSpringsB(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.PassiveSpringsB(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.PassiveSpringsB(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.PassiveSpringsB(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                        MyW.PassiveSpringsB(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.PassiveSpringsB(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.PassiveSpringsB(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko

                        MyW.PassiveSpringsB(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsB(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                    Next
                    ' The right A walk restarts at layer 1 and uses the strict test.
                    ' PassiveSpringsA therefore takes the upper layer at a node lying exactly on a
                    ' layer top.
                    LayerIndx = 1
                    For jj = 0 To MyW.NodeCount

                        If LayerIndx + 1 <= Nlayers Then
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx).EL And MyW.RES.EL(jj) >= MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx
                            End If
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx + 1
                            End If

                        Else
                            LayerIndx = LayerIndx
                        End If
                        LayerIndx = Min(LayerIndx, Nlayers)
                        F_C = 1
                        F_Su = 1
                        F_Fr = 1
                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        If MyST.SoilCode_Use And MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And (MyST.UseMultipleCodes = False) Then
                            F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
                            F_Fr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)
                        ElseIf MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UseInVariation And MyST.UseMultipleCodes Then

                            F_Su = UserSoilCode1.Cases(0).F_Su
                            F_C = UserSoilCode1.Cases(0).F_C
                            F_Fr = UserSoilCode1.Cases(0).F_Fr
                            Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180) / F_Fr)

                        Else
                            Fr = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).Cohesion / ConvC
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType <> 1 Then
                            MyW.PassiveSpringsA(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.PassiveSpringsA(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.PassiveSpringsA(jj).SoilType(MyN) = 1
                            Select Case MyST.UndrainedAnalysis

                                Case 0 ' using C ang Frictions
                                    c = c / F_C


                                Case 1

                                    Fr = 0
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                Case 2
                                    If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained Then
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)
                                        Fr = 0
                                    Else

                                    End If
                                Case 3
                                    Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                    c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                            End Select
                        Else
                            c = c / F_C
                        End If
                        MyW.PassiveSpringsA(jj).Fr(i) = Fr
                        MyW.PassiveSpringsA(jj).c(i) = c

                        MyW.PassiveSpringsA(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.PassiveSpringsA(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.PassiveSpringsA(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.PassiveSpringsA(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.PassiveSpringsA(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.PassiveSpringsA(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.PassiveSpringsA(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                        MyW.PassiveSpringsA(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsA(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                    Next

            End Select

            Try
                ' From here on i is the last index of DS.Soil_Changes rather than MyN, so IsActive
                ' and IsSubmerged below are written at that slot while Fr and c above went to slot
                ' MyN. If reading the count throws, the error is swallowed and i keeps the value
                ' MyN. An empty list makes i equal -1.
                i = DS.SoilChanges.Count - 1

            Catch ex As Exception

            End Try
            ' SurfaceL must hold at least one point. The Y of its last point is the level that
            ' left-side nodes are tested against for an exact match.
            Dim MaxL As Integer = MyST.LeftSurface.GetUpperBound(0)

            ' GWL governs the left (active) springs and GWLexc the right (passive) springs. They
            ' start from WaterData.Z and WaterData.PrimaryValue and are compared directly with
            ' node elevations.
            Dim GWL As Double
            Dim GWLexc As Double

            GWL = MyST.WaterData.Z
            GWLexc = MyST.WaterData.PrimaryValue

            ' With a custom water surface, both sides take the level of that surface at the wall's
            ' x, and Z and Zexc are not used.
            If MyST.WaterData.UseWaterLine Then

                GWL = MyST.WaterData.CustomSurface.Y_Surface(MyW.RES.x)

                GWLexc = MyST.WaterData.CustomSurface.Y_Surface(MyW.RES.x)
            End If

            ' This is the ground level at the wall's x for the stage. Nodes below it carry soil.
            Dim MySurface As Double = ModMain.Y_Surface(MyW.RES.x, MyST)

            ' The flags at slot i depend only on each node's elevation against the ground level
            ' and the water levels. Ties are exact comparisons of doubles, so a node matches a
            ' level only when the two values are identical.
            For jj = 0 To MyW.NodeCount
                ' Strictly below ground, both active springs are marked active.
                If MyW.RES.EL(jj) < MySurface Then
                    MyW.ActiveSpringsA(jj).IsActive(i) = True
                    MyW.ActiveSpringsB(jj).IsActive(i) = True
                End If
                ' A node exactly at MySurface fails both this test and the one above. Its active
                ' flags change only through the next test, which compares with the last
                ' LeftSurface point rather than MySurface, and otherwise keep what slot i already
                ' held.
                If MyW.RES.EL(jj) > MySurface Then
                    MyW.ActiveSpringsA(jj).IsActive(i) = False
                    MyW.ActiveSpringsB(jj).IsActive(i) = False
                End If
                ' At that exact level ActiveSpringsA is set inactive and ActiveSpringsB active, so
                ' of the pair only B is marked active at the surface node.
                If MyW.RES.EL(jj) = MyST.LeftSurface(MaxL).Y Then
                    MyW.ActiveSpringsA(jj).IsActive(i) = False
                    MyW.ActiveSpringsB(jj).IsActive(i) = True
                End If

                ' The passive flags use the same ground level MySurface as the active ones. This
                ' test has no separate right-side surface.
                If MyW.RES.EL(jj) < MySurface Then
                    MyW.PassiveSpringsA(jj).IsActive(i) = True
                    MyW.PassiveSpringsB(jj).IsActive(i) = True
                End If
                If MyW.RES.EL(jj) > MySurface Then
                    MyW.PassiveSpringsA(jj).IsActive(i) = False
                    MyW.PassiveSpringsB(jj).IsActive(i) = False
                End If
                ' On the passive side the tie is tested against MySurface itself, with the same
                ' split: A inactive and B active.
                If MyW.RES.EL(jj) = MySurface Then
                    MyW.PassiveSpringsA(jj).IsActive(i) = False
                    MyW.PassiveSpringsB(jj).IsActive(i) = True
                End If

                ' The flags are cleared first, so only nodes strictly below the water level end up
                ' True, and a node exactly at the level counts as dry. The left side uses GWL and
                ' the right side GWLexc.
                MyW.ActiveSpringsA(jj).IsSubmerged(i) = False
                MyW.ActiveSpringsB(jj).IsSubmerged(i) = False
                If MyW.RES.EL(jj) < GWL Then
                    MyW.ActiveSpringsA(jj).IsSubmerged(i) = True
                    MyW.ActiveSpringsB(jj).IsSubmerged(i) = True
                End If
                MyW.PassiveSpringsA(jj).IsSubmerged(i) = False
                MyW.PassiveSpringsB(jj).IsSubmerged(i) = False
                ' Right-side springs are submerged only below GWLexc. Without a custom water line,
                ' GWLexc is WaterData.PrimaryValue, so the two sides can have different water
                ' levels.
                If MyW.RES.EL(jj) < GWLexc Then
                    MyW.PassiveSpringsA(jj).IsSubmerged(i) = True
                    MyW.PassiveSpringsB(jj).IsSubmerged(i) = True
                End If
            Next
        End Sub


#End Region

    End Class
#End Region

End Module
