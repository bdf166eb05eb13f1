' Assigns per-stage soil strength, stiffness, activation and submergence values to a wall's spring
' sets for one boring and all construction stages. The entry routine builds an equivalent boring
' at the wall's x position from the first surface line. For each stage it copies that boring,
' adjusts the copy for soil zones, and passes it to the left-side routine; it then repeats this
' for the right side. Last, it sets the on/off and submerged flags from the stage's ground surface
' and water levels. Every value is written into the WallSolver's spring arrays, indexed by node
' and stage.
Partial Module MOD_DeepCalculator

    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' Fills the stage slots of both spring sets from a zone-adjusted boring, one stage at a
        ''' time, with left-side strengths first and right-side strengths second. It then sets
        ''' spring activation and submergence for every node and stage.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(ByVal MyB1 As BoringHelpers.Boring,
       ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
       ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet,
      ByRef DS As SummaryTableBuilder.DesignSection,
      ByRef CheckActivationsB As Boolean,
       ByRef Windex As Integer,
        ByRef Soils As List(Of EarthPressure.SoilLayer2),
        ByRef P3 As CountryLookup.ProjectModel)

            'we have now the information about layerlines but not about soilzones
            'we need to break the boring into layers which have a single sequence of lines on the left and a single sequence on the right

            Dim B As New BoringHelpers.Boring(False)
            ' B_Equiv holds the equivalent boring generated at the wall's x coordinate. B is the
            ' working copy that each stage overwrites and adjusts.
            Dim B_Equiv As New BoringHelpers.Boring(False)


            MyB1.CopyTo(B, False, False)
            B.Nlayers()

            Dim NumLL As Integer
            ' NumLL is the index of the last stage. With an empty stage list it is -1, and none of
            ' the stage loops run.
            NumLL = MyST.Count - 1

            Dim w As Integer
            Dim x As Double
            Dim y As Double

            Dim ConvC = 1 / DS.ProjectInfo.ConvC 'transform soil cohesion from kN/m2 to internal units (T/m2 or kN/m2)
            Dim ConvL As Double = DS.ProjectInfo.ConvLD
            Dim ConvkH As Double = ConvL ^ 2

            'for every layerline set up a series of equivalent borings and assign to
            'every subzone the cross section between lines reaching the boring.

            Dim LL As SurfaceLine

            LL = DS.SurfaceLines(0)
            ' The equivalent boring is built once, before the stage loop, because every stage
            ' starts again from a fresh copy of it.
            Call LL.GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, B_Equiv, MySoils, P3)

            For j As Integer = 0 To NumLL
                ' Copying B_Equiv back into B each stage keeps zone adjustments made for an
                ' earlier stage from carrying into later ones.
                B_Equiv.CopyTo(B, False, False)
                ' Applies the soil zones that belong to stage j at the wall's x position, so each
                ' stage can see a different layer sequence.
                SoilZone.AdjustBoringForZones(B, j, MyW.RES.x, MySoils, DS.SoilZones)
                ' Writes only slot j of the spring arrays, so stages can be filled in any order
                ' without overwriting each other.
                Call SetLeftSideSprings(B, j, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, P3.SuProfiles)
            Next j

            LL = DS.SurfaceLines(0)
            ' The equivalent boring is rebuilt with the same arguments before the right-side pass,
            ' so that pass starts from the same layering as the left side.
            Call LL.GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, B_Equiv, MySoils, P3)

            For j As Integer = 0 To NumLL
                B_Equiv.CopyTo(B, False, False)
                SoilZone.AdjustBoringForZones(B, j, MyW.RES.x, MySoils, DS.SoilZones)
                ' Same per-stage copy-adjust-fill sequence as the left side, but the right-side
                ' routine fills the spring values.
                Call SetRightSideSprings(B, j, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, P3.SuProfiles)
            Next j

            ' This loop runs after both sides have their strengths. It only sets flags and does
            ' not change any strength value.
            For j As Integer = 0 To NumLL
                ' w is the index of the last point on the stage's left surface. Its Y value is
                ' used in the tie test for active springs.
                w = MyST(j).LeftSurface.GetUpperBound(0)
                ' x is the water level used for active springs and y the level used for passive
                ' springs. With a custom water line, both are read from that line at the wall's x
                ' position, so both take the same value.
                x = MyST(j).WaterData.Z
                y = MyST(j).WaterData.PrimaryValue
                If MyST(j).WaterData.UseWaterLine Then
                    x = MyST(j).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                    y = MyST(j).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If
                ' Yl is the ground surface elevation at the wall for stage j. Nodes below it are
                ' embedded and nodes above it are free.
                Dim Yl As Double = ModMain.Y_SurfaceGeneral(j, MyW.RES.x, DS)
                For i As Integer = 0 To MyW.NodeCount
                    ' Activation is only rewritten when the flag is set. Otherwise the existing
                    ' on/off states are kept, but the submerged flags below are still recomputed.
                    If CheckActivationsB = True Then

                        ' Example: with Yl = 5, a node at EL 4 turns both active springs on, and a
                        ' node at EL 6 turns both off.
                        If MyW.RES.EL(i) < Yl Then
                            MyW.ActiveSpringsA(i).IsActive(j) = True
                            MyW.ActiveSpringsB(i).IsActive(j) = True
                        End If
                        If MyW.RES.EL(i) > Yl Then
                            MyW.ActiveSpringsA(i).IsActive(j) = False
                            MyW.ActiveSpringsB(i).IsActive(j) = False
                        End If
                        ' The active tie test compares against the last left-surface point, not
                        ' Yl, and runs after the < and > tests, so it overrides them. If EL equals
                        ' Yl but differs from that point, neither test fires and the active flags
                        ' keep their previous values.
                        If MyW.RES.EL(i) = MyST(j).LeftSurface(w).Y Then
                            MyW.ActiveSpringsA(i).IsActive(j) = False
                            MyW.ActiveSpringsB(i).IsActive(j) = True
                        End If
                        If MyW.RES.EL(i) < Yl Then
                            MyW.PassiveSpringsA(i).IsActive(j) = True
                            MyW.PassiveSpringsB(i).IsActive(j) = True
                        End If
                        If MyW.RES.EL(i) > Yl Then
                            MyW.PassiveSpringsA(i).IsActive(j) = False
                            MyW.PassiveSpringsB(i).IsActive(j) = False
                        End If
                        ' A node lying exactly on the surface gets spring A off and spring B on,
                        ' so only one side of that node carries passive resistance.
                        If MyW.RES.EL(i) = Yl Then
                            MyW.PassiveSpringsA(i).IsActive(j) = False
                            MyW.PassiveSpringsB(i).IsActive(j) = True
                        End If
                    End If

                    ' Each flag is reset and then set by a strict comparison, so a node exactly at
                    ' the water level counts as dry. Example: with x = 3, a node at EL 2.5 is
                    ' submerged and one at EL 3 is not.
                    MyW.ActiveSpringsA(i).IsSubmerged(j) = False
                    MyW.ActiveSpringsB(i).IsSubmerged(j) = False
                    If MyW.RES.EL(i) < x Then
                        MyW.ActiveSpringsA(i).IsSubmerged(j) = True
                        MyW.ActiveSpringsB(i).IsSubmerged(j) = True
                    End If
                    MyW.PassiveSpringsA(i).IsSubmerged(j) = False
                    MyW.PassiveSpringsB(i).IsSubmerged(j) = False
                    If MyW.RES.EL(i) < y Then
                        MyW.PassiveSpringsA(i).IsSubmerged(j) = True
                        MyW.PassiveSpringsB(i).IsSubmerged(j) = True
                    End If
                Next i
            Next j

        End Sub

        ''' <summary>
        ''' Fills stage MyN of the A and B spring arrays for every node from the boring layers. It
        ''' chooses factored friction and cohesion, undrained strength, unit weights, stiffness and
        ''' interface values for each node. Layers are indexed from 1. A single-layer boring fills A
        ''' and B together. A multi-layer boring uses two separate downward passes that differ only
        ''' in how they treat nodes lying on a layer boundary.
        ''' </summary>
        Public Shared Sub SetLeftSideSprings(ByRef MyB As BoringHelpers.Boring, ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SUPROFS As List(Of ProfileStore.Profile))

            Dim NumLinesL As Integer
            Dim UndrainedAnalysisOn As Boolean
            ' When the boring has no layers, no Case matches and the routine writes nothing.
            NumLinesL = MyB.Nlayers

            Dim i As Integer = 1
            Dim Fc, Fkp, FSu As Double
            Dim Phi As Double
            Dim CC As Double

            ' ConvC is the reciprocal of the project factor, so dividing a stress by ConvC
            ' multiplies it by that factor.
            Dim ConvC = 1 / DS.ProjectInfo.ConvC 'transform soil cohesion from kN/m2 to internal units (T/m2 or kN/m2)
            Dim ConvL As Double = DS.ProjectInfo.ConvLD
            Dim ConvkH As Double = ConvL ^ 2
            Dim HasSuProfiles As Boolean = False
            ' Su-profile adjustment is only attempted when the design section has at least one
            ' profile tag.
            If DS.SuProfileTags.Count > 0 Then HasSuProfiles = True

            ' These flags record that an undrained strength was used. They are never reset inside
            ' the node loops, so once set they stay set for every later node in that pass.
            Dim UsingSuProfile As Boolean = False
            Dim DeactivatedLayerLines As Boolean = False

            Select Case NumLinesL

                Case 1

                    ' Only the single-layer branch catches errors. An exception stops the node
                    ' loop, so later nodes keep whatever values they had before.
                    Try
                        ' The node loop includes NodeCount, so the spring arrays need NodeCount +
                        ' 1 entries.
                        For II As Integer = 0 To MyW.NodeCount
                            ' With one layer, every node takes layer 1 regardless of its
                            ' elevation.
                            MyW.ActiveSpringsA(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                            MyW.ActiveSpringsB(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                            MyW.ActiveSpringsA(II).LayerIndex(MyN) = 1
                            MyW.ActiveSpringsB(II).LayerIndex(MyN) = 1
                            ' Only soil type 1 can start as undrained. Every other type is forced
                            ' to drained.
                            If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType <> 1 Then
                                MyW.ActiveSpringsA(II).InitialUndrained(MyN) = False
                                MyW.ActiveSpringsB(II).InitialUndrained(MyN) = False
                            Else
                                MyW.ActiveSpringsA(II).InitialUndrained(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained
                                MyW.ActiveSpringsB(II).InitialUndrained(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained
                            End If
                            ' The factors default to 1, so an unfactored soil passes through the
                            ' division steps below unchanged.
                            Fc = 1
                            FSu = 1
                            Fkp = 1
                            CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                            ' The stage code factors apply only to soils marked for variation.
                            ' When a stage uses multiple codes, the first case of the user code
                            ' set is used instead.
                            If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                                FSu = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                                Fc = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                                Fkp = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                                ' The friction reduction acts on tan phi. Example: 30 degrees with
                                ' Fkp = 1.25 gives atan(0.5774 / 1.25) = atan(0.4619), about 24.8
                                ' degrees, stored in radians. The angle comes from Soils, not
                                ' MySoils.
                                Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                            ElseIf MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                                FSu = UserSoilCode1.Cases(0).F_Su
                                Fc = UserSoilCode1.Cases(0).F_C
                                Fkp = UserSoilCode1.Cases(0).F_Fr
                                Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                            Else
                                ' An unfactored angle is only converted to radians, and cohesion
                                ' is left unfactored.
                                Phi = MySoils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                            End If

                            If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 1 Then
                                MyW.ActiveSpringsA(II).SoilType(MyN) = 1
                                MyW.ActiveSpringsB(II).SoilType(MyN) = 1
                                ' The stage's undrained mode decides the strength for soil type 1.
                                ' Mode 0 is drained with factored cohesion. Mode 1 uses undrained
                                ' strength for all such soils. Mode 2 uses it only for soils
                                ' flagged undrained and otherwise keeps the values above
                                ' unchanged. Mode 3 uses FRu together with undrained strength.
                                Select Case MyST(MyN).UndrainedAnalysis
                                    Case 0
                                        CC = CC / Fc
                                    Case 1
                                        Phi = 0
                                        ' Example: an undrained strength of 70 with a project
                                        ' factor of 1 and FSu = 1.4 gives c = 70 / 1.4 = 50 and
                                        ' phi = 0.
                                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (ConvC * FSu)
                                        UndrainedAnalysisOn = True
                                    Case 2
                                        If MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained Then
                                            CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (ConvC * FSu)
                                            Phi = 0
                                            UndrainedAnalysisOn = True
                                        End If
                                    Case 3
                                        ' In mode 3, FSu reduces both tan(FRu) and the undrained
                                        ' strength.
                                        Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FRu * Math.PI / 180) / FSu)
                                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (FSu * ConvC)
                                End Select
                            Else
                                ' Other soil types always use drained cohesion divided by Fc.
                                CC = CC / Fc
                            End If

                            If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 5 Then
                                If MySoils(MyB.Layers(i).SoilTypeIndex).RockStrengthModel > 0 Then
                                    'convert from Hoek-Brown to Mohr-Coulomb
                                    Call HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(i).SoilTypeIndex),
                                                    MyW.AtRestV(II, MyN), FSu, Phi, CC)
                                End If
                            End If

                            MyW.ActiveSpringsA(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                            MyW.ActiveSpringsA(II).Fr(MyN) = Phi
                            MyW.ActiveSpringsA(II).c(MyN) = CC
                            MyW.ActiveSpringsB(II).Fr(MyN) = Phi
                            MyW.ActiveSpringsB(II).c(MyN) = CC

                            MyW.ActiveSpringsB(II).Bond(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).BondConcreteWalls
                            MyW.ActiveSpringsA(II).Bond(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).BondConcreteWalls
                            MyW.ActiveSpringsA(II).UnitWeightTotal(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.ActiveSpringsA(II).UnitWeightDry(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightDry / ConvC
                            ' e50 is divided by 100. The Reese modulus is scaled by the stress
                            ' factor and by the square of the length factor.
                            MyW.ActiveSpringsA(II).e50(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).e50 / 100
                            MyW.ActiveSpringsA(II).k(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).kReese / ConvC * ConvkH
                            ' OCR is stored in slot 0, not the stage slot, so each stage's call
                            ' overwrites it.
                            MyW.ActiveSpringsA(II).OCR(0) = MyB.Layers(i).OCR
                            MyW.ActiveSpringsA(II).Ko(MyN) = MyB.Layers(i).Ko

                            If HasSuProfiles Then
                                If UndrainedAnalysisOn = True Then
                                    ' The Su-profile adjustment is applied to spring A only.
                                    ' Spring B picks up A's members in the copy lines below.
                                    Call ModMain.AdjustForSoilSpringSuProfiles(MyW.ActiveSpringsA(II), MySoils(MyB.Layers(i).SoilTypeIndex), MyB.Layers(i).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(II), SUPROFS, FSu)
                                End If
                            End If

                            MyW.ActiveSpringsB(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                            ' These lines assign A's whole gT, gD, e50, k and Ko members to B, not
                            ' just slot MyN. Because they run after the Su-profile call, B gets
                            ' A's values as they stand at that point.
                            MyW.ActiveSpringsB(II).gT = MyW.ActiveSpringsA(II).gT
                            MyW.ActiveSpringsB(II).gD = MyW.ActiveSpringsA(II).gD
                            MyW.ActiveSpringsB(II).e50 = MyW.ActiveSpringsA(II).e50
                            MyW.ActiveSpringsB(II).k = MyW.ActiveSpringsA(II).k
                            MyW.ActiveSpringsB(II).OCR(0) = MyB.Layers(i).OCR
                            MyW.ActiveSpringsB(II).Ko = MyW.ActiveSpringsA(II).Ko

                            ' In this branch, both PressureAu and PressureAv receive the layer's
                            ' Poisson ratio.
                            MyW.PressureAu(II) = MySoils(MyB.Layers(i).SoilTypeIndex).PoissonRatio
                            MyW.PressureAv(II) = MySoils(MyB.Layers(i).SoilTypeIndex).PoissonRatio

                            MyW.ActiveSpringsA(II).fDM7 = MySoils(MyB.Layers(i).SoilTypeIndex).InterfaceFriction
                            MyW.ActiveSpringsB(II).fDM7 = MySoils(MyB.Layers(i).SoilTypeIndex).InterfaceFriction

                            MyW.ActiveSpringsA(II).Kx(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).ShearStiffnessZ
                            MyW.ActiveSpringsB(II).Kx(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).ShearStiffnessZ
                        Next II

                    Catch ex As Exception
                        ' The full exception text is shown with the title from lstr(5281). The
                        ' routine then returns normally.
                        Dim mystr As String = ex.ToString
                        MsgBox(mystr, 0, lstr(5281))

                    End Try

                ' With several layers, B springs and A springs are filled in separate passes. Each
                ' pass walks down the layers as the nodes are visited.
                Case Is > 1
                    i = 1
                    For II As Integer = 0 To MyW.NodeCount

                        ' i moves down at most one layer per node and never moves up, so nodes are
                        ' expected in order of falling elevation.
                        If (i + 1) <= NumLinesL Then
                            If MyW.RES.EL(II) < MyB.Layers(i).EL And MyW.RES.EL(II) > MyB.Layers(i + 1).EL Then i = i
                            ' The B pass uses <=, so a node exactly on a layer boundary takes the
                            ' lower layer. Example: with layer 2 starting at EL 5, a node at EL 5
                            ' is assigned layer 2 here.
                            If MyW.RES.EL(II) <= MyB.Layers(i + 1).EL Then i = i + 1
                        End If
                        ' The clamp keeps i within the last layer once the walk has passed the
                        ' bottom boundary.
                        i = Math.Min(i, NumLinesL)
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 1 Then
                            ' In this pass, B's initial undrained flag is only written for soil
                            ' type 1. For other types it keeps its previous value.
                            MyW.ActiveSpringsB(II).InitialUndrained(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained
                        End If
                        MyW.ActiveSpringsB(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                        MyW.ActiveSpringsB(II).LayerIndex(MyN) = i

                        Fc = 1
                        FSu = 1
                        Fkp = 1
                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                        ' Uses the same factor selection as the single-layer branch: stage code,
                        ' then user code set, then unfactored.
                        If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                            FSu = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                            Fc = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                            Fkp = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                            Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                        ElseIf MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                            FSu = UserSoilCode1.Cases(0).F_Su
                            Fc = UserSoilCode1.Cases(0).F_C
                            Fkp = UserSoilCode1.Cases(0).F_Fr
                            Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                        Else
                            Phi = MySoils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                        End If
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 1 Then
                            MyW.ActiveSpringsB(II).SoilType(MyN) = 1
                            ' Uses the same undrained modes as the single-layer branch. Case Else,
                            ' for any other mode value, leaves Phi and CC exactly as the factor
                            ' step set them.
                            Select Case MyST(MyN).UndrainedAnalysis
                                Case 0
                                    CC = CC / Fc
                                Case 1
                                    Phi = 0
                                    CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (FSu * ConvC)
                                    ' UsingSuProfile is the flag for the B pass.
                                    UsingSuProfile = True
                                Case 2
                                    If MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained Then
                                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (FSu * ConvC)
                                        Phi = 0
                                        UsingSuProfile = True
                                    End If
                                Case 3
                                    Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FRu * Math.PI / 180) / FSu)
                                    CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (FSu * ConvC)

                                Case Else

                            End Select
                        Else
                            CC = CC / Fc
                        End If
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 5 Then
                            If MySoils(MyB.Layers(i).SoilTypeIndex).RockStrengthModel > 0 Then
                                'convert from Hoek-Brown to Mohr-Coulomb
                                Call HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(i).SoilTypeIndex),
                                            MyW.AtRestV(II, MyN), FSu, Phi, CC)
                            End If
                        End If

                        MyW.ActiveSpringsB(II).Fr(MyN) = Phi
                        MyW.ActiveSpringsB(II).c(MyN) = CC

                        MyW.ActiveSpringsB(II).Bond(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).BondConcreteWalls

                        MyW.ActiveSpringsB(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex

                        MyW.ActiveSpringsB(II).UnitWeightTotal(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsB(II).UnitWeightDry(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsB(II).e50(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).e50 / 100
                        ' Uses the same unit conversions as the single-layer branch. OCR again
                        ' goes to slot 0.
                        MyW.ActiveSpringsB(II).k(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).kReese / ConvC * ConvkH
                        MyW.ActiveSpringsB(II).OCR(0) = MyB.Layers(i).OCR
                        MyW.ActiveSpringsB(II).Ko(MyN) = MyB.Layers(i).Ko

                        MyW.ActiveSpringsB(II).fDM7 = MySoils(MyB.Layers(i).SoilTypeIndex).InterfaceFriction
                        MyW.ActiveSpringsB(II).Kx(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).ShearStiffnessZ
                        ' Only PressureAv is set in this branch. It takes the Poisson ratio of the
                        ' layer chosen by the B walk.
                        MyW.PressureAv(II) = MySoils(MyB.Layers(i).SoilTypeIndex).PoissonRatio

                        If HasSuProfiles Then
                            If UsingSuProfile = True Then
                                ' Because the flag is never cleared, once an undrained layer has
                                ' been reached, every node below it in this pass also goes through
                                ' the Su-profile adjustment.
                                Call ModMain.AdjustForSoilSpringSuProfiles(MyW.ActiveSpringsB(II), MySoils(MyB.Layers(i).SoilTypeIndex), MyB.Layers(i).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(II), SUPROFS, FSu)
                            End If
                        End If

                    Next II

                    ' The A pass restarts the walk from the top layer.
                    i = 1
                    For II As Integer = 0 To MyW.NodeCount
                        If (i + 1) <= NumLinesL Then
                            If MyW.RES.EL(II) < MyB.Layers(i).EL And MyW.RES.EL(II) >= MyB.Layers(i + 1).EL Then i = i
                            ' The A pass uses a strict <, so a node on a boundary keeps the upper
                            ' layer. Example: with layer 2 starting at EL 5, a node at EL 5 stays
                            ' in layer 1, while its B spring is in layer 2.
                            If MyW.RES.EL(II) < MyB.Layers(i + 1).EL Then i = i + 1
                        End If

                        i = Math.Min(i, NumLinesL)

                        MyW.ActiveSpringsA(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex
                        MyW.ActiveSpringsA(II).LayerIndex(MyN) = i
                        ' Unlike the B pass, A's initial undrained flag is always written, and it
                        ' is False for any soil type other than 1.
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType <> 1 Then
                            MyW.ActiveSpringsA(II).InitialUndrained(MyN) = False
                        Else
                            MyW.ActiveSpringsA(II).InitialUndrained(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained
                        End If
                        Fc = 1
                        FSu = 1
                        Fkp = 1
                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                        If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                            FSu = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                            Fc = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                            Fkp = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                            Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                        ElseIf MySoils(MyB.Layers(i).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                            FSu = UserSoilCode1.Cases(0).F_Su
                            Fc = UserSoilCode1.Cases(0).F_C
                            Fkp = UserSoilCode1.Cases(0).F_Fr
                            Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Fkp)
                        Else
                            Phi = MySoils(MyB.Layers(i).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            CC = MySoils(MyB.Layers(i).SoilTypeIndex).Cohesion / ConvC
                        End If
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 1 Then
                            MyW.ActiveSpringsA(II).SoilType(MyN) = 1
                            Select Case MyST(MyN).UndrainedAnalysis
                                Case 0
                                    CC = CC / Fc
                                Case 1
                                    Phi = 0
                                    CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (ConvC * FSu)
                                    ' DeactivatedLayerLines serves as the undrained flag for the A
                                    ' pass, in the same way that UsingSuProfile does for the B
                                    ' pass.
                                    DeactivatedLayerLines = True
                                Case 2
                                    If MySoils(MyB.Layers(i).SoilTypeIndex).IsUndrained Then
                                        CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (ConvC * FSu)
                                        Phi = 0
                                        DeactivatedLayerLines = True
                                    End If
                                Case 3
                                    Phi = Math.Atan(Math.Tan(Soils(MyB.Layers(i).SoilTypeIndex).FRu * Math.PI / 180) / FSu)
                                    CC = MySoils(MyB.Layers(i).SoilTypeIndex).UndrainedShearStrength / (FSu * ConvC)

                                Case Else

                            End Select
                        Else
                            CC = CC / Fc
                        End If
                        If MySoils(MyB.Layers(i).SoilTypeIndex).SoilType = 5 Then
                            If MySoils(MyB.Layers(i).SoilTypeIndex).RockStrengthModel > 0 Then
                                'convert from Hoek-Brown to Mohr-Coulomb
                                Call HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(i).SoilTypeIndex),
                                            MyW.AtRestV(II, MyN), FSu, Phi, CC)
                            End If
                        End If

                        MyW.ActiveSpringsA(II).Fr(MyN) = Phi
                        MyW.ActiveSpringsA(II).c(MyN) = CC

                        MyW.ActiveSpringsA(II).Bond(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).BondConcreteWalls

                        MyW.ActiveSpringsA(II).SoilIndex(MyN) = MyB.Layers(i).SoilTypeIndex

                        MyW.ActiveSpringsA(II).UnitWeightTotal(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsA(II).UnitWeightDry(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsA(II).e50(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).e50 / 100
                        MyW.ActiveSpringsA(II).k(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).kReese / ConvC * ConvkH
                        MyW.ActiveSpringsA(II).OCR(0) = MyB.Layers(i).OCR
                        MyW.ActiveSpringsA(II).Ko(MyN) = MyB.Layers(i).Ko

                        MyW.ActiveSpringsA(II).fDM7 = MySoils(MyB.Layers(i).SoilTypeIndex).InterfaceFriction
                        MyW.ActiveSpringsA(II).Kx(MyN) = MySoils(MyB.Layers(i).SoilTypeIndex).ShearStiffnessZ

                        If HasSuProfiles Then
                            ' Only the A pass's own flag is checked here. The B pass's flag has no
                            ' effect on A springs.
                            If DeactivatedLayerLines = True Then
                                Call ModMain.AdjustForSoilSpringSuProfiles(MyW.ActiveSpringsA(II), MySoils(MyB.Layers(i).SoilTypeIndex), MyB.Layers(i).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(II), SUPROFS, FSu)
                            End If
                        End If


                    Next II
            End Select

        End Sub

    End Class

End Module
