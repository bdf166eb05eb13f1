' Fills the soil-spring arrays held by XSPR for index i. For each node it finds the matching layer
' of the equivalent boring at the solver's x position, picks partial factors from the selected
' soil code, and writes friction, cohesion, unit weights, stiffness and flags into the active and
' passive spring sets A and B. The order is fixed: build the boring, fill ActiveSprings, build the
' boring again, fill PassiveSprings, then set the IsActive and v flags from the ground surface and
' water levels. With no layers, one layer record serves every node and both sides together. With
' layers, side B and side A are filled in separate passes that differ only in which layer a node
' lying exactly on a layer top is given.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Every result is written into arrays inside XSPR, indexed by node number from 1 to
        ''' NodeCount and by i or j, so those arrays must already cover these indices. SRD is passed
        ''' ByRef to the boring builder and read back after each call.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage_CustomLine(ByRef i As Integer, ByRef SRD As BoringHelpers.Boring, ByRef XSPR As WallAnalysis.WallSolver, ByRef LD As StageListHelpers.StageSettings, ByRef SOES As FlowBoundaryHelpers.AnalysisOptions, ByRef SP_User As List(Of EarthPressure.SoilLayer2), ByRef SC As SoilCodeDefaults.SoilCodeSet, ByRef SID As SummaryTableBuilder.DesignSection, ByRef CountStages As Integer, ByRef Wall As WallAnalysis.RetainingWall, ByRef SP_Reference As List(Of EarthPressure.SoilLayer2), ByRef go As CountryLookup.ProjectModel)
            Dim layer As Integer, j As Integer
            Dim NlayR As Integer
            ' NR is the index into SRD.Layers of the layer given to the current node. It starts at
            ' record 0 and only grows as node elevations reach the next layer's EL.
            Dim NR As Integer = 0
            NlayR = SRD.Nlayers()
            ' e and c are written at j, which equals i until j is reassigned from SID.SoilChanges
            ' near the end of the method.
            j = i
            ' The partial factors default to 1.0 so that dividing by them changes nothing when no
            ' soil code applies. Each node resets them to 1.0 before the code check, so a factor
            ' from one node never carries over to the next.
            Dim F_Su As Double = 1.0
            Dim F_C As Double = 1.0
            Dim F_Fr_Geogrid As Double = 1.0
            Dim FR As Double
            Dim C_Value As Double
            Dim Length_Correction_Factor As Double = 0.8
            Dim Length_Correction_Factor_Ep As Double = 0.8
            ' Length_Correction_Factor is 1/w, so every division by it multiplies by w: with w = 2
            ' the factor is 0.5 and a cohesion of 10 becomes 20. A w of zero makes the factor
            ' infinite, and every value divided by it becomes zero.
            Length_Correction_Factor = 1.0 / SID.ProjectInfo.w
            ' This z-cubed factor is only used to scale kReese: with z = 2 it is 8, so a kReese of
            ' 100 with w = 2 becomes 100 / 0.5 * 8 = 1600.
            Length_Correction_Factor_Ep = Math.Pow(SID.ProjectInfo.z, 3)

            ' SRD goes ByRef into this call, and the layer count is read again right after it, so
            ' the branch below works on the boring as it stands once the call returns.
            SID.SurfaceLines(1).GenerateEquivalentBoringAtX(i, XSPR.RES.x, SID, SRD, SP_User, go)


            NlayR = SRD.Nlayers()
            ' With no layers, the same layer record is used for every node. With layers, each node
            ' is matched to a layer by elevation. A negative count matches neither case and leaves
            ' the active springs as they were.
            Select Case NlayR

                Case Is = 0
                    ' An exception stops filling at the failing node and is shown in a message
                    ' box. Execution then goes on to the passive section, and later nodes keep
                    ' whatever values they held before.
                    Try

                        For layer = 1 To XSPR.NodeCount
                            F_Su = 1.0
                            F_C = 1.0
                            F_Fr_Geogrid = 1.0
                            ' This is the drained starting cohesion, already scaled by w. The code
                            ' branch and the undrained rules below may replace it or divide it by
                            ' a factor.
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor

                            ' There are three sources for the factors. The first is the soil-code
                            ' table column and case chosen in LD, used when soil codes are on, the
                            ' layer varies and UseMultipleCodes is exactly 1. The second is the
                            ' first case of SC, used when that test fails but the layer varies and
                            ' UseMultipleCodes is nonzero. Otherwise no factors are applied. In
                            ' the first two branches FR comes from the reference soil, not the
                            ' user soil.
                            If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                                F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                                F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                                F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                                ' Friction is reduced through its tangent and kept in radians. A
                                ' reference angle of 30 degrees with F_Fr 1.25 gives atan(0.5774 /
                                ' 1.25) = atan(0.4619), about 24.8 degrees or 0.433 rad.
                                FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                            ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                                F_Su = SC.Cases(1).F_Su
                                F_C = SC.Cases(1).F_C
                                F_Fr_Geogrid = SC.Cases(1).F_Fr
                                FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                            Else
                                ' Without code factors FR is the user angle converted to radians
                                ' with no reduction, and cohesion is recomputed exactly as in its
                                ' starting value.
                                FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                                C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                            End If
                            ' nqq is True whenever SoilType is nonzero. For SoilType 0 it copies
                            ' the layer's IsUndrained flag.
                            If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                                XSPR.ActiveSpringsA(layer).nqq(i) = True
                                XSPR.ActiveSpringsB(layer).nqq(i) = True
                            Else
                                XSPR.ActiveSpringsA(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                                XSPR.ActiveSpringsB(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                            End If

                            ' Only SoilType 0 layers get the undrained treatment and have
                            ' SoilType(i) set to 0 here. For other types SoilType(i) is not
                            ' written by this method.
                            If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                                XSPR.ActiveSpringsA(layer).SoilType(i) = 0
                                XSPR.ActiveSpringsB(layer).SoilType(i) = 0
                                ' UndrainedAnalysis chooses the strength model. 0 keeps friction
                                ' and divides cohesion by F_C. 1 zeroes friction and uses
                                ' undrained strength. 2 does the same as 1 only for layers flagged
                                ' undrained, and otherwise keeps FR and C_Value as computed above.
                                ' 3 uses the reference FRu angle reduced by F_Su together with
                                ' undrained strength. Any other value leaves both unchanged.
                                Select Case LD.UndrainedAnalysis
                                    Case Is = 0
                                        C_Value = C_Value / F_C
                                    Case Is = 1
                                        FR = 0.0
                                        ' Undrained strength is scaled by w and divided by F_Su in
                                        ' one step: Su 50 with w 1 and F_Su 1.4 gives 50 / 1.4,
                                        ' about 35.7.
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                    Case Is = 2
                                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)
                                            FR = 0.0
                                        End If

                                    Case Is = 3
                                        ' This is the same tangent reduction used for friction,
                                        ' but applied to FRu with F_Su as the divisor, so a larger
                                        ' F_Su flattens the angle.
                                        FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                End Select

                            Else
                                ' Nonzero soil types take the drained cohesion divided by F_C.
                                ' With no code factors F_C is 1.0, so the value passes through
                                ' unchanged.
                                C_Value = C_Value / F_C

                            End If
                            ' Friction and cohesion go in at index j, while the per-soil
                            ' properties that follow go in at index i.
                            XSPR.ActiveSpringsA(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                            XSPR.ActiveSpringsA(layer).e(j) = FR
                            XSPR.ActiveSpringsA(layer).c(j) = C_Value
                            XSPR.ActiveSpringsB(layer).e(j) = FR
                            XSPR.ActiveSpringsB(layer).c(j) = C_Value
                            ' Both unit weights are scaled by w in the same way as cohesion.
                            XSPR.ActiveSpringsA(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                            XSPR.ActiveSpringsA(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                            ' e50 is stored divided by 100, so an input of 0.7 is stored as 0.007.
                            XSPR.ActiveSpringsA(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                            ' kReese is scaled by w through the correction factor and then by z
                            ' cubed; with w = 2 and z = 2 a value of 100 becomes 1600.
                            XSPR.ActiveSpringsA(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                            XSPR.ActiveSpringsA(layer).OCR(1) = SRD.Layers(NR).OCR
                            XSPR.ActiveSpringsA(layer).Ko(i) = SRD.Layers(NR).Ko

                            ' Side B gets the same soil index and copies f, g, e50, k and Ko from
                            ' side A, so side A must be filled first in this branch.
                            XSPR.ActiveSpringsB(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                            XSPR.ActiveSpringsB(layer).f(i) = XSPR.ActiveSpringsA(layer).f(i)
                            XSPR.ActiveSpringsB(layer).g(i) = XSPR.ActiveSpringsA(layer).g(i)
                            XSPR.ActiveSpringsB(layer).e50(i) = XSPR.ActiveSpringsA(layer).e50(i)
                            XSPR.ActiveSpringsB(layer).k(i) = XSPR.ActiveSpringsA(layer).k(i)
                            XSPR.ActiveSpringsB(layer).OCR(1) = SRD.Layers(NR).OCR
                            XSPR.ActiveSpringsB(layer).Ko(i) = XSPR.ActiveSpringsA(layer).Ko(i)

                            ' Both PressureAu and PressureAv take the same Poisson ratio here,
                            ' because one layer record serves both sides.
                            XSPR.PressureAu(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio
                            XSPR.PressureAv(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio
                            ' The member i of each spring set is a single value, not an array, so
                            ' each node keeps only the InterfaceFriction of the layer last written
                            ' to it.
                            XSPR.ActiveSpringsA(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                            XSPR.ActiveSpringsB(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                            XSPR.ActiveSpringsA(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                            XSPR.ActiveSpringsB(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                        Next layer


                    Catch ex As Exception
                        MsgBox(ex.ToString, 1, ReportModule.SelectConfigTextByIndex(904))
                    End Try

                ' With layers present, side B and side A are filled in two separate passes over
                ' the nodes. Each pass restarts NR at 0, so each side tracks its own layer index.
                Case Is > 0
                    NR = 0
                    ' NR moves to the next layer when the node elevation is at or below that
                    ' layer's EL, and never by more than one step per node. With Layers(0).EL 10
                    ' and Layers(1).EL 5, nodes at 10, 8, 5 and 3 get NR 0, 0, 1 and 1.
                    For layer = 1 To XSPR.NodeCount

                        ' This guard keeps Layers(NR + 1) in range, which means Layers holds
                        ' entries up to index NlayR.
                        If NR + 1 <= NlayR Then
                            If XSPR.RES.EL(layer) < SRD.Layers(NR).EL And XSPR.RES.EL(layer) > SRD.Layers(NR + 1).EL Then
                                NR = NR
                            End If
                            ' The test is inclusive, so on side B a node sitting exactly on a
                            ' layer top already belongs to the lower layer.
                            If XSPR.RES.EL(layer) <= SRD.Layers(NR + 1).EL Then NR = NR + 1
                        End If
                        ' The clamp keeps NR at or below NlayR, the highest index the guard above
                        ' lets the loop read.
                        NR = Math.Min(NR, NlayR)

                        F_Su = 1.0
                        F_C = 1.0
                        F_Fr_Geogrid = 1.0
                        ' Cohesion start value, factor choice and undrained rules follow the
                        ' no-layer scheme, now applied to the layer NR found for this node.
                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor

                        If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                            F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                            F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                            ' F_Fr here comes from the table column and case selected in LD, so
                            ' different stages can reduce the same reference angle differently.
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                            F_Su = SC.Cases(1).F_Su
                            F_C = SC.Cases(1).F_C
                            F_Fr_Geogrid = SC.Cases(1).F_Fr
                            ' Only case 1 of SC is read in this branch, whatever case LD selects.
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        Else
                            FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        End If
                        ' Only ActiveSpringsB is written in this pass; ActiveSpringsA gets its
                        ' values in the next pass.
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                            XSPR.ActiveSpringsB(layer).nqq(i) = True
                        Else
                            XSPR.ActiveSpringsB(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                        End If

                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                            XSPR.ActiveSpringsB(layer).SoilType(i) = 0
                            Select Case LD.UndrainedAnalysis
                                Case Is = 0
                                    C_Value = C_Value / F_C

                                Case Is = 1
                                    FR = 0.0
                                    ' The factor order here is F_Su times the correction factor.
                                    ' The product is the same as in the other passes, so the
                                    ' result matches.
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (F_Su * Length_Correction_Factor)

                                Case Is = 2
                                    If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (F_Su * Length_Correction_Factor)
                                        FR = 0.0
                                    End If

                                Case Is = 3
                                    ' A reference FRu of 0 gives FR = atan(0) = 0, the same result
                                    ' as cases 1 and 2.
                                    FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (F_Su * Length_Correction_Factor)

                            End Select
                        Else
                            C_Value = C_Value / F_C
                        End If

                        ' Side B values come from this node's own layer, so at a boundary node
                        ' they can differ from the side A values.
                        XSPR.ActiveSpringsB(layer).e(j) = FR
                        XSPR.ActiveSpringsB(layer).c(j) = C_Value
                        XSPR.ActiveSpringsB(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                        XSPR.ActiveSpringsB(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                        XSPR.ActiveSpringsB(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                        XSPR.ActiveSpringsB(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                        XSPR.ActiveSpringsB(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                        XSPR.ActiveSpringsB(layer).OCR(1) = SRD.Layers(NR).OCR
                        XSPR.ActiveSpringsB(layer).Ko(i) = SRD.Layers(NR).Ko
                        XSPR.ActiveSpringsB(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                        XSPR.ActiveSpringsB(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                        ' PressureAv takes the Poisson ratio of the side B layer. PressureAu is
                        ' set from the side A layer in the next pass.
                        XSPR.PressureAv(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio


                    Next layer
                    ' The second pass restarts at the top layer and fills side A.
                    NR = 0
                    For layer = 1 To XSPR.NodeCount

                        If NR + 1 <= NlayR Then
                            If XSPR.RES.EL(layer) < SRD.Layers(NR).EL And XSPR.RES.EL(layer) >= SRD.Layers(NR + 1).EL = False Then
                                NR = NR
                            End If
                            ' The test is strict, so a node exactly on a layer top stays with the
                            ' upper layer on side A. In the example above, the node at 5 gets NR 0
                            ' here but NR 1 on side B.
                            If XSPR.RES.EL(layer) < SRD.Layers(NR + 1).EL Then NR = NR + 1
                        End If
                        NR = Math.Min(NR, NlayR)

                        F_Su = 1.0
                        F_C = 1.0
                        F_Fr_Geogrid = 1.0
                        ' Cohesion start value, factor choice and undrained handling follow the
                        ' same rules as the side B pass, reapplied to the side A layer.
                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor

                        If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                            F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                            F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                            F_Su = SC.Cases(1).F_Su
                            F_C = SC.Cases(1).F_C
                            F_Fr_Geogrid = SC.Cases(1).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        Else
                            FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        End If
                        ' nqq on side A follows the same SoilType and IsUndrained rule used for
                        ' side B.
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                            XSPR.ActiveSpringsA(layer).nqq(i) = True
                        Else
                            XSPR.ActiveSpringsA(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                        End If

                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                            XSPR.ActiveSpringsA(layer).SoilType(i) = 0
                            Select Case LD.UndrainedAnalysis
                                Case Is = 0
                                    C_Value = C_Value / F_C

                                Case Is = 1
                                    FR = 0.0
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                Case Is = 2
                                    If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)
                                        FR = 0.0
                                    End If

                                Case Is = 3
                                    FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                            End Select
                        Else
                            C_Value = C_Value / F_C

                        End If
                        ' Unlike the no-layer branch, side A takes every property directly from
                        ' SP_User and SRD rather than copying from another side.
                        XSPR.ActiveSpringsA(layer).e(j) = FR
                        XSPR.ActiveSpringsA(layer).c(j) = C_Value
                        XSPR.ActiveSpringsA(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                        XSPR.ActiveSpringsA(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                        XSPR.ActiveSpringsA(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                        XSPR.ActiveSpringsA(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                        XSPR.ActiveSpringsA(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                        XSPR.ActiveSpringsA(layer).OCR(1) = SRD.Layers(NR).OCR
                        XSPR.ActiveSpringsA(layer).Ko(i) = SRD.Layers(NR).Ko
                        XSPR.ActiveSpringsA(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                        XSPR.ActiveSpringsA(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX

                        ' PressureAu reflects the layer chosen by the strict boundary test, so at
                        ' a boundary node it can differ from PressureAv.
                        XSPR.PressureAu(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio
                    Next layer


            End Select

            ' The boring is built again at the same x before the passive springs, and the layer
            ' count that follows decides the passive branch on its own.
            SID.SurfaceLines(1).GenerateEquivalentBoringAtX(i, XSPR.RES.x, SID, SRD, SP_User, go)

            NlayR = SRD.Nlayers()
            ' Passive springs repeat the active scheme. The no-layer case fills both sides for
            ' each node, and the layered case fills side B and then side A in separate passes.
            Select Case NlayR

                Case Is = 0
                    ' Errors are reported as in the active section, and nodes after the failing
                    ' one keep their earlier passive values.
                    Try
                        For layer = 1 To XSPR.NodeCount
                            F_Su = 1.0
                            F_C = 1.0
                            F_Fr_Geogrid = 1.0
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor

                            If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                                F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                                F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                                F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                                FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                            ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                                F_Su = SC.Cases(1).F_Su
                                F_C = SC.Cases(1).F_C
                                F_Fr_Geogrid = SC.Cases(1).F_Fr
                                FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                            Else
                                FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                                C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                            End If
                            ' Both passive sides get the same nqq rule, applied to the same layer.
                            If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                                XSPR.PassiveSpringsA(layer).nqq(i) = True
                                XSPR.PassiveSpringsB(layer).nqq(i) = True
                            Else
                                XSPR.PassiveSpringsA(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                                XSPR.PassiveSpringsB(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                            End If
                            If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                                XSPR.PassiveSpringsA(layer).SoilType(i) = 0
                                XSPR.PassiveSpringsB(layer).SoilType(i) = 0
                                Select Case LD.UndrainedAnalysis
                                    Case Is = 0
                                        C_Value = C_Value / F_C

                                    Case Is = 1
                                        FR = 0.0
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                    Case Is = 2
                                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)
                                            FR = 0.0
                                        End If

                                    Case Is = 3
                                        FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                End Select

                            Else
                                C_Value = C_Value / F_C

                            End If

                            ' Passive friction and cohesion use the same indexing as the active
                            ' springs: e and c at j, other properties at i.
                            XSPR.PassiveSpringsA(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                            XSPR.PassiveSpringsA(layer).e(j) = FR
                            XSPR.PassiveSpringsA(layer).c(j) = C_Value
                            XSPR.PassiveSpringsB(layer).e(j) = FR
                            XSPR.PassiveSpringsB(layer).c(j) = C_Value

                            XSPR.PassiveSpringsA(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                            XSPR.PassiveSpringsA(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                            XSPR.PassiveSpringsA(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                            XSPR.PassiveSpringsA(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                            XSPR.PassiveSpringsA(layer).OCR(1) = SRD.Layers(NR).OCR
                            XSPR.PassiveSpringsA(layer).Ko(i) = SRD.Layers(NR).Ko

                            XSPR.PassiveSpringsB(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                            XSPR.PassiveSpringsB(layer).f(i) = XSPR.ActiveSpringsA(layer).f(i)
                            XSPR.PassiveSpringsB(layer).g(i) = XSPR.ActiveSpringsA(layer).g(i)
                            XSPR.PassiveSpringsB(layer).e50(i) = XSPR.ActiveSpringsA(layer).e50(i)
                            XSPR.PassiveSpringsB(layer).k(i) = XSPR.ActiveSpringsA(layer).k(i)
                            XSPR.PassiveSpringsB(layer).OCR(1) = SRD.Layers(NR).OCR
                            XSPR.PassiveSpringsB(layer).Ko(i) = XSPR.ActiveSpringsA(layer).Ko(i)

                            ' The Poisson ratios are written again here, replacing the values the
                            ' active section set for each node this loop reaches.
                            XSPR.PressureAu(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio
                            XSPR.PressureAv(layer) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).PoissonRatio
                            XSPR.PassiveSpringsA(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                            XSPR.PassiveSpringsB(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction

                            ' Both passive sides receive the same ShearStiffnessX, because one
                            ' layer record serves every node here.
                            XSPR.PassiveSpringsA(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                            XSPR.PassiveSpringsB(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                        Next layer

                    Catch ex As Exception
                        MsgBox(ex.ToString, 1, ReportModule.SelectConfigTextByIndex(904))
                    End Try

                ' This layered passive case fills side B first with the inclusive boundary test,
                ' then side A with the strict test, each starting from the top layer.
                Case Is > 0
                    NR = 0
                    For layer = 1 To XSPR.NodeCount
                        If NR + 1 <= NlayR Then
                            If XSPR.RES.EL(layer) < SRD.Layers(NR).EL And XSPR.RES.EL(layer) > SRD.Layers(NR + 1).EL Then
                                NR = NR
                            End If
                            ' A node at or below the next layer top moves passive side B down to
                            ' that layer.
                            If XSPR.RES.EL(layer) <= SRD.Layers(NR + 1).EL Then NR = NR + 1
                        End If
                        NR = Math.Min(NR, NlayR)
                        F_Su = 1.0
                        F_C = 1.0
                        F_Fr_Geogrid = 1.0
                        ' The factor and strength logic below matches the active passes, so
                        ' passive and active values agree for the same layer and settings.
                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                            F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                            F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                            F_Su = SC.Cases(1).F_Su
                            F_C = SC.Cases(1).F_C
                            F_Fr_Geogrid = SC.Cases(1).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        Else
                            FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        End If
                        ' Only the flags and values of PassiveSpringsB change in this pass.
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                            XSPR.PassiveSpringsB(layer).nqq(i) = True
                        Else
                            XSPR.PassiveSpringsB(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                        End If
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                            XSPR.PassiveSpringsB(layer).SoilType(i) = 0
                            Select Case LD.UndrainedAnalysis
                                Case Is = 0
                                    C_Value = C_Value / F_C

                                Case Is = 1
                                    FR = 0.0
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                Case Is = 2

                                    If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)
                                        FR = 0.0
                                    End If

                                Case Is = 3
                                    FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                            End Select
                        Else
                            C_Value = C_Value / F_C

                        End If
                        ' In this pass FR and C_Value go only to side B; side A is filled by the
                        ' following loop.
                        XSPR.PassiveSpringsB(layer).e(j) = FR
                        XSPR.PassiveSpringsB(layer).c(j) = C_Value
                        XSPR.PassiveSpringsB(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                        XSPR.PassiveSpringsB(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                        XSPR.PassiveSpringsB(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                        XSPR.PassiveSpringsB(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                        XSPR.PassiveSpringsB(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                        XSPR.PassiveSpringsB(layer).OCR(1) = SRD.Layers(NR).OCR
                        XSPR.PassiveSpringsB(layer).Ko(i) = SRD.Layers(NR).Ko
                        XSPR.PassiveSpringsB(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                        XSPR.PassiveSpringsB(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX


                    Next layer

                    ' Passive side A pass. The layered passive branch never writes PressureAu or
                    ' PressureAv, so those keep the values from the active section.
                    NR = 0
                    For layer = 1 To XSPR.NodeCount
                        If NR + 1 <= NlayR Then
                            If XSPR.RES.EL(layer) < SRD.Layers(NR).EL And XSPR.RES.EL(layer) >= SRD.Layers(NR + 1).EL = False Then
                                NR = NR
                            End If
                            ' The strict test mirrors the active side A pass, so both A sides
                            ' assign boundary nodes to the same layer.
                            If XSPR.RES.EL(layer) < SRD.Layers(NR + 1).EL Then NR = NR + 1
                        End If
                        NR = Math.Min(NR, NlayR)
                        F_Su = 1.0
                        F_C = 1.0
                        F_Fr_Geogrid = 1.0
                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        If LD.SoilCode_Use And SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes = 1 Then
                            F_Su = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Su
                            F_C = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_C
                            F_Fr_Geogrid = SoilCodeDefaults.Columns(LD.SoilCode_Index).Cases(LD.SoilCode_Case).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        ElseIf SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UseInVariation And LD.UseMultipleCodes Then
                            F_Su = SC.Cases(1).F_Su
                            F_C = SC.Cases(1).F_C
                            F_Fr_Geogrid = SC.Cases(1).F_Fr
                            FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0) / F_Fr_Geogrid)
                        Else
                            FR = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).FrictionAngle * Math.PI / 180.0
                            C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).Cohesion / Length_Correction_Factor
                        End If
                        ' nqq for passive side A follows the same SoilType and IsUndrained rule as
                        ' every other pass.
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType <> 0 Then
                            XSPR.PassiveSpringsA(layer).nqq(i) = True
                        Else
                            XSPR.PassiveSpringsA(layer).nqq(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained
                        End If
                        If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).SoilType = 0 Then
                            XSPR.PassiveSpringsA(layer).SoilType(i) = 0

                            Select Case LD.UndrainedAnalysis
                                Case Is = 0
                                    C_Value = C_Value / F_C

                                Case Is = 1
                                    FR = 0.0
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                                Case Is = 2
                                    If SP_User.Item(SRD.Layers(NR).SoilTypeIndex).IsUndrained Then
                                        C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)
                                        FR = 0.0
                                    End If

                                Case Is = 3

                                    FR = Math.Atan(Math.Tan(SP_Reference.Item(SRD.Layers(NR).SoilTypeIndex).FRu * Math.PI / 180.0) / F_Su)
                                    C_Value = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UndrainedShearStrength / (Length_Correction_Factor * F_Su)

                            End Select
                        Else
                            C_Value = C_Value / F_C

                        End If
                        ' After this pass both passive sides hold values for every node from 1 to
                        ' NodeCount.
                        XSPR.PassiveSpringsA(layer).e(j) = FR
                        XSPR.PassiveSpringsA(layer).c(j) = C_Value
                        XSPR.PassiveSpringsA(layer).SoilIndex(i) = SRD.Layers(NR).SoilTypeIndex
                        XSPR.PassiveSpringsA(layer).f(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightTotal / Length_Correction_Factor
                        XSPR.PassiveSpringsA(layer).g(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).UnitWeightDry / Length_Correction_Factor
                        XSPR.PassiveSpringsA(layer).e50(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).e50 / 100.0
                        XSPR.PassiveSpringsA(layer).k(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).kReese / Length_Correction_Factor * Length_Correction_Factor_Ep
                        XSPR.PassiveSpringsA(layer).OCR(1) = SRD.Layers(NR).OCR
                        XSPR.PassiveSpringsA(layer).Ko(i) = SRD.Layers(NR).Ko
                        XSPR.PassiveSpringsA(layer).i = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).InterfaceFriction
                        XSPR.PassiveSpringsA(layer).Kx(i) = SP_User.Item(SRD.Layers(NR).SoilTypeIndex).ShearStiffnessX
                    Next layer
            End Select

            ' j is moved to the last index of SID.SoilChanges, so the IsActive and v flags below
            ' are written at that index rather than at i. If reading the count throws, the empty
            ' handler leaves j equal to i. An empty list gives j = -1.
            Try
                j = SID.SoilChanges.Count - 1
            Catch ex As Exception

            End Try


            ' This is the index of the last point of LD.LeftSurface; its Y is compared with node
            ' elevations in the active flag test.
            Dim lastLeftSurfaceIndex As Integer = LD.LeftSurface.GetUpperBound(0)
            ' The water levels for the active and passive sides come from fixed values in
            ' WaterData. When UseWaterLine is set, both are taken from the custom water surface at
            ' the solver's x and so are equal.
            Dim Y_WLL As Double = LD.WaterData.Z
            Dim Y_W0L As Double = LD.WaterData.PrimaryValue
            If LD.WaterData.UseWaterLine Then
                Y_WLL = LD.WaterData.CustomSurface.Y_Surface(XSPR.RES.x)
                Y_W0L = LD.WaterData.CustomSurface.Y_Surface(XSPR.RES.x)
            End If
            ' This ground surface elevation at x, taken without walls, splits nodes into those
            ' above and below the ground for the IsActive flags.
            Dim Y_S0 As Double = SurfaceCalculations.Y_SurfaceNoWalls((XSPR.RES.x), LD)

            For layer = 1 To XSPR.NodeCount


                ' For the active flags, both sides are off below the ground surface and both are
                ' on above it. These two tests leave a node exactly at Y_S0 unchanged.
                If XSPR.RES.EL(layer) < Y_S0 Then

                    XSPR.ActiveSpringsA(layer).IsActive(j) = False
                    XSPR.ActiveSpringsB(layer).IsActive(j) = False
                End If
                If XSPR.RES.EL(layer) > Y_S0 Then
                    XSPR.ActiveSpringsA(layer).IsActive(j) = True
                    XSPR.ActiveSpringsB(layer).IsActive(j) = True
                End If
                ' A node exactly at the last LeftSurface Y is handled last, so it ends with side A
                ' on and side B off, even if a test above set both sides.
                If XSPR.RES.EL(layer) = LD.LeftSurface(lastLeftSurfaceIndex).Y Then
                    XSPR.ActiveSpringsA(layer).IsActive(j) = True
                    XSPR.ActiveSpringsB(layer).IsActive(j) = False
                End If


                ' The passive flags use the same above and below rule against Y_S0.
                If XSPR.RES.EL(layer) < Y_S0 Then

                    XSPR.PassiveSpringsA(layer).IsActive(j) = False
                    XSPR.PassiveSpringsB(layer).IsActive(j) = False
                End If
                If XSPR.RES.EL(layer) > Y_S0 Then
                    XSPR.PassiveSpringsA(layer).IsActive(j) = True
                    XSPR.PassiveSpringsB(layer).IsActive(j) = True
                End If
                ' At exactly Y_S0, passive side A is on and side B is off. Unlike the active tie
                ' test, this one compares against Y_S0 itself.
                If XSPR.RES.EL(layer) = Y_S0 Then
                    XSPR.PassiveSpringsA(layer).IsActive(j) = True
                    XSPR.PassiveSpringsB(layer).IsActive(j) = False
                End If


                ' v starts True for each node and turns False only when the node lies strictly
                ' below the water level, so a node exactly at the level stays True. With water at
                ' 4, nodes at 5, 4 and 3 get True, True and False.
                XSPR.ActiveSpringsA(layer).v(j) = True
                XSPR.ActiveSpringsB(layer).v(j) = True
                If XSPR.RES.EL(layer) < Y_WLL Then
                    XSPR.ActiveSpringsA(layer).v(j) = False
                    XSPR.ActiveSpringsB(layer).v(j) = False
                End If
                ' The passive sides use Y_W0L. With UseWaterLine set it equals Y_WLL, so both
                ' sides get the same v for every node.
                XSPR.PassiveSpringsA(layer).v(j) = True
                XSPR.PassiveSpringsB(layer).v(j) = True
                If XSPR.RES.EL(layer) < Y_W0L Then
                    XSPR.PassiveSpringsA(layer).v(j) = False
                    XSPR.PassiveSpringsB(layer).v(j) = False
                End If

            Next layer

        End Sub
    End Class
End Module
