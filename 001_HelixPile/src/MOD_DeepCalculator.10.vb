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


        Public Shared Sub SetUp_SoilSpringStrengthsOneStage_CustomLine(ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef MyW As MOD_WallResults.WallResults, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions,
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
            Dim i As Integer = MyN

            Dim F_C As Double = 1
            Dim F_Su As Double = 1
            Dim Fs As Double
            Dim F_Fr As Double = 1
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
                Case 1
                    Try
                        For jj = 0 To MyW.Nd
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
                                MyW.SpLI(jj).InitialUndrained(MyN) = False
                                MyW.SpLJ(jj).InitialUndrained(MyN) = False
                            Else
                                MyW.SpLI(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                                MyW.SpLJ(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                            End If
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                                ' Only the value 1 is ever written to SoilType here. For other
                                ' soils SoilType(MyN) keeps whatever it already held.
                                MyW.SpLI(jj).SoilType(MyN) = 1
                                MyW.SpLJ(jj).SoilType(MyN) = 1
                                ' UndrainedAnalysis decides the strength of a type 1 soil. 0 keeps
                                ' the drained angle and divides c by F_C. 1 uses Su / F_Su with
                                ' zero friction for every type 1 soil. 2 does the same only for
                                ' soils flagged IsUndrained. 3 pairs Su / F_Su with the FRu angle
                                ' reduced through F_Su. Any other value leaves c and Fr as set
                                ' above. F_Su sits in the same divisor as ConvC, so the factor and
                                ' the unit change are applied together.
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
                                        ' The undrained angle FRu is reduced with F_Su, not F_Fr.
                                        Fr = Math.Atan(Tan(Soils(MyB.Layers(LayerIndx).SoilTypeIndex).FRu * Math.PI / 180) / F_Su)
                                        c = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UndrainedShearStrength / (ConvC * F_Su)

                                End Select

                            Else
                                ' Soils other than type 1 always have c divided by F_C. F_C is 1
                                ' unless a code applied above, and it must not be zero.
                                c = c / F_C

                            End If

                            ' SoilIndex holds the index into MySoils, not the position in
                            ' MyB.MyLayers.
                            MyW.SpLI(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            ' Fr and c are stored at slot i, which still equals MyN here.
                            MyW.SpLI(jj).Fr(i) = Fr
                            MyW.SpLI(jj).c(i) = c

                            MyW.SpLJ(jj).Fr(i) = Fr
                            MyW.SpLJ(jj).c(i) = c

                            MyW.SpLI(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.SpLI(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                            ' e50 is stored divided by 100, so an input of 2 becomes 0.02.
                            MyW.SpLI(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                            ' k = kReese × ProjectInfo.ConvC × ProjectInfo.ConvLD². With 0.001 and
                            ' 12, kReese = 500 gives 500 × 0.001 × 144 = 72.
                            MyW.SpLI(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                            ' OCR always goes to index 0, and fDM7 is a single value, so each
                            ' stage overwrites them, unlike the MyN-indexed arrays.
                            MyW.SpLI(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.SpLI(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                            MyW.SpLJ(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.SpLJ(jj).gT(MyN) = MyW.SpLI(jj).gT(MyN)
                            MyW.SpLJ(jj).gD(MyN) = MyW.SpLI(jj).gD(MyN)
                            MyW.SpLJ(jj).e50(MyN) = MyW.SpLI(jj).e50(MyN)
                            MyW.SpLJ(jj).k(MyN) = MyW.SpLI(jj).k(MyN)
                            MyW.SpLJ(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.SpLJ(jj).Ko(MyN) = MyW.SpLI(jj).Ko(MyN)

                            MyW.nPoissonI(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                            MyW.nPoissonJ(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                            MyW.SpLI(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                            MyW.SpLJ(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                            MyW.SpLI(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                            MyW.SpLJ(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        Next
                    Catch ex As Exception
                        ' An error inside the loop shows the exception and drops the remaining
                        ' nodes of this side. The method then carries on with the next side.
                        MsgBox(ex.ToString(), , lstr(5281))
                    End Try
                Case Is > 1
                    LayerIndx = 1
                    For jj = 0 To MyW.Nd

                        If LayerIndx + 1 <= Nlayers Then
                            If MyW.RES.EL(jj) < MyB.Layers(LayerIndx).EL And MyW.RES.EL(jj) > MyB.Layers(LayerIndx + 1).EL Then
                                LayerIndx = LayerIndx
                            End If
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
                            MyW.SpLJ(jj).InitialUndrained(MyN) = False
                        Else
                            MyW.SpLJ(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.SpLJ(jj).SoilType(MyN) = 1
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
                        MyW.SpLJ(jj).Fr(i) = Fr
                        MyW.SpLJ(jj).c(i) = c


                        MyW.SpLJ(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.SpLJ(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.SpLJ(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.SpLJ(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.SpLJ(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.SpLJ(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.SpLJ(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko

                        MyW.SpLJ(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                        MyW.SpLJ(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        MyW.nPoissonJ(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                    Next
                    LayerIndx = 1
                    For jj = 0 To MyW.Nd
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
                            MyW.SpLI(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.SpLI(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.SpLI(jj).SoilType(MyN) = 1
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

                        MyW.SpLI(jj).Fr(i) = Fr
                        MyW.SpLI(jj).c(i) = c

                        MyW.SpLI(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.SpLI(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.SpLI(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.SpLI(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.SpLI(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.SpLI(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.SpLI(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                        MyW.SpLI(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                        MyW.SpLI(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                        MyW.nPoissonI(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                    Next

            End Select

            '' Right side
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, MyB, MySoils, P3)

            ' MyB is rebuilt again before the right side, so Nlayers is read afresh.
            Nlayers = MyB.Nlayers


            Select Case Nlayers
                Case 1
                    Try
                        For jj = 0 To MyW.Nd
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
                                MyW.SpRI(jj).InitialUndrained(MyN) = False
                                MyW.SpRJ(jj).InitialUndrained(MyN) = False

                            Else
                                MyW.SpRI(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                                MyW.SpRJ(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                            End If
                            If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                                MyW.SpRI(jj).SoilType(MyN) = 1
                                MyW.SpRJ(jj).SoilType(MyN) = 1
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

                            MyW.SpRI(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.SpRI(jj).Fr(i) = Fr
                            MyW.SpRI(jj).c(i) = c


                            MyW.SpRJ(jj).Fr(i) = Fr
                            MyW.SpRJ(jj).c(i) = c


                            MyW.SpRI(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.SpRI(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                            MyW.SpRI(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                            MyW.SpRI(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                            MyW.SpRI(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.SpRI(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                            MyW.SpRJ(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                            MyW.SpRJ(jj).gT(MyN) = MyW.SpLI(jj).gT(MyN)
                            MyW.SpRJ(jj).gD(MyN) = MyW.SpLI(jj).gD(MyN)
                            MyW.SpRJ(jj).e50(MyN) = MyW.SpLI(jj).e50(MyN)
                            MyW.SpRJ(jj).k(MyN) = MyW.SpLI(jj).k(MyN)
                            MyW.SpRJ(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                            MyW.SpRJ(jj).Ko(MyN) = MyW.SpLI(jj).Ko(MyN)

                            MyW.nPoissonI(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio
                            MyW.nPoissonJ(jj) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).PoissonRatio

                            MyW.SpRI(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                            MyW.SpRJ(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction

                            MyW.SpRI(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                            MyW.SpRJ(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

                        Next
                    Catch ex As Exception
                        MsgBox(ex.ToString(), , lstr(5281))
                    End Try
                Case Is > 1
                    ' The right side uses the same two-pass walk as the left, filling SpRJ first
                    ' and then SpRI.
                    LayerIndx = 1

                    For jj = 0 To MyW.Nd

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
                            MyW.SpRJ(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.SpRJ(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.SpRJ(jj).SoilType(MyN) = 1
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
                        MyW.SpRJ(jj).Fr(i) = Fr
                        MyW.SpRJ(jj).c(i) = c

                        MyW.SpRJ(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.SpRJ(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.SpRJ(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.SpRJ(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)
                        MyW.SpRJ(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.SpRJ(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.SpRJ(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko

                        MyW.SpRJ(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                        MyW.SpRJ(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX
                    Next
                    LayerIndx = 1
                    For jj = 0 To MyW.Nd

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
                            MyW.SpRI(jj).InitialUndrained(MyN) = False

                        Else
                            MyW.SpRI(jj).InitialUndrained(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).IsUndrained
                        End If
                        If MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).SoilType = 1 Then

                            MyW.SpRI(jj).SoilType(MyN) = 1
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
                        MyW.SpRI(jj).Fr(i) = Fr
                        MyW.SpRI(jj).c(i) = c

                        MyW.SpRI(jj).SoilIndex(MyN) = MyB.Layers(LayerIndx).SoilTypeIndex
                        MyW.SpRI(jj).UnitWeightTotal(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.SpRI(jj).UnitWeightDry(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.SpRI(jj).e50(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).e50 / (100)

                        MyW.SpRI(jj).k(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).kReese / ConvC * ConvLD
                        MyW.SpRI(jj).OCR(0) = MyB.Layers(LayerIndx).OCR
                        MyW.SpRI(jj).Ko(MyN) = MyB.Layers(LayerIndx).Ko


                        MyW.SpRI(jj).fDM7 = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).InterfaceFriction
                        MyW.SpRI(jj).Kx(MyN) = MySoils(MyB.Layers(LayerIndx).SoilTypeIndex).ShearStiffnessX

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

            For jj = 0 To MyW.Nd
                If MyW.RES.EL(jj) < MySurface Then
                    MyW.SpLI(jj).IsActive(i) = True
                    MyW.SpLJ(jj).IsActive(i) = True
                End If
                If MyW.RES.EL(jj) > MySurface Then
                    MyW.SpLI(jj).IsActive(i) = False
                    MyW.SpLJ(jj).IsActive(i) = False
                End If
                If MyW.RES.EL(jj) = MyST.LeftSurface(MaxL).Y Then
                    MyW.SpLI(jj).IsActive(i) = False
                    MyW.SpLJ(jj).IsActive(i) = True
                End If

                If MyW.RES.EL(jj) < MySurface Then
                    MyW.SpRI(jj).IsActive(i) = True
                    MyW.SpRJ(jj).IsActive(i) = True
                End If
                If MyW.RES.EL(jj) > MySurface Then
                    MyW.SpRI(jj).IsActive(i) = False
                    MyW.SpRJ(jj).IsActive(i) = False
                End If
                If MyW.RES.EL(jj) = MySurface Then
                    MyW.SpRI(jj).IsActive(i) = False
                    MyW.SpRJ(jj).IsActive(i) = True
                End If

                ' The flags are cleared first, so only nodes strictly below the water level end up
                ' True, and a node exactly at the level counts as dry. The left side uses GWL and
                ' the right side GWLexc.
                MyW.SpLI(jj).IsSubmerged(i) = False
                MyW.SpLJ(jj).IsSubmerged(i) = False
                If MyW.RES.EL(jj) < GWL Then
                    MyW.SpLI(jj).IsSubmerged(i) = True
                    MyW.SpLJ(jj).IsSubmerged(i) = True
                End If
                MyW.SpRI(jj).IsSubmerged(i) = False
                MyW.SpRJ(jj).IsSubmerged(i) = False
                If MyW.RES.EL(jj) < GWLexc Then
                    MyW.SpRI(jj).IsSubmerged(i) = True
                    MyW.SpRJ(jj).IsSubmerged(i) = True
                End If
            Next
        End Sub


#End Region

    End Class
#End Region

End Module
