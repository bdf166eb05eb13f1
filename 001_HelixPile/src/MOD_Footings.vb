Partial Module MOD_Footings

    Partial Public Class Footing
        Public id As Integer ' id of footing (in list of footings)
        Public Name As String
        Public TAG As String
        'Footing is comprised with a connecting pile cap and group of piles FootingPile()

        Public MaterialType As Integer = 0
        Public Const MAT_CONC As Integer = 0
        Public Const MAT_STEEL As Integer = 1

        Public zg As Double
        Public ConcMatIndex As Integer 'Conc material
        Public RebarMatIndex As Integer 'Re bar material
        Public T As Double
        Public r, chamfer As Double ' Radius and chamfer
        Public Dx, Dy As Double 'Diameter (shape of circle)
        Public nMin As Double 'number of sides (min)
        Public Dyw As Double 'Diameter in water
        Public Shape As Integer
        Public Const Shape_Rect As Integer = 0
        Public Const Shape_CIRC As Integer = 1
        Public Const Shape_TRIANGLE As Integer = 2
        Public Const Shape_HEX As Integer = 3
        Public Const Shape_OCT As Integer = 4
        Public Const Shape_USER As Integer = 5
        ''' The Shape codes by name.
        Public Enum FootingGeometry As Integer
            Rectangular = Shape_Rect
            Circular = Shape_CIRC
            Triangle = Shape_TRIANGLE
        End Enum
        ''' <summary>
        ''' IsActive, P, the loads and the load flags are indexed by stage. Footings_RecheckStages
        ''' resizes them together.
        ''' </summary>
        Public IsActive() As Boolean
        Public IsSurface As Boolean
        Public TreatAsPointLoad() As Boolean 'Average load within the footing is treated as a load located at the center
        Public AverageLoad() As Boolean 'Average load within the footing
        Public Vx() As Double 'Unitary values
        Public Vy() As Double 'Unitary values
        Public Mx() As Double
        Public Myy() As Double
        Public Torsion() As Double
        Public WallIndex As Integer


        ' SLOPESTABM6 OPTIONS -------------------------------
        Public ElasticityEquation As Integer 'Choose elasicity equation. Not applicable when using matrix solution
        Public DetectPath As PathDetection.PathShape
        Public DetectPathPlan As PathDetection.PathShape
        '-----------------------------------------------------
        Public Piles As New List(Of FootingPile)
        Public RES As New DeformationPlotHelpers.PileCapResults
        ' DESIGN OPTIONS
        Public PilesAreFixed As Boolean
        Public PileCapLatLoadSharePercent As Double
        Public LoadingMode As Integer = 0
        Public Const LoadingModeType_OneLoad As Integer = 0
        Public Const LoadingModeType_LoadGroups As Integer = 1
        Public MyLoads As New List(Of Loads.LoadGroup) ' Used for multiple load cases (up to 12 and up to 10 loading groups
        Public LateralGroupMode As Integer = 0
        Public VerticalGroupMode As Integer = 0
        Public Const GroupMode_Ignore As Integer = -1
        Public Const GrouMode_Default As Integer = 0
        Public Const GroupMode_UserIndividual As Integer = 1
        ''' <summary>
        ''' These three constants share the value 2. Which meaning applies depends on whether it is
        ''' stored in LateralGroupMode or VerticalGroupMode.
        ''' </summary>
        Public Const GroupMode_PoulosDavisFloating As Integer = 2
        Public Const GroupMode_LateralXYindendent As Integer = 2
        Public Const GroupMode_VerticalSingle As Integer = 2
        Public TreatAsPileRaft As Boolean
        Public IgnorePileCapWeight As Boolean
        Public RigidPerimeterConnection As Boolean = False
        Public PileRaftPileMethod As Integer
        Public Const PileRaftPileMethod_Default As Integer = 0
        Public Const PileRaftPileMethod_GroupMultiplies As Integer = 1
        Public PileRaftSoilSpringMethod As Integer = 0
        Public PileRaftLateralResMethod As Integer = 0
        Public Const PileRaftSoilSpringMethod_Center As Integer = 0
        Public Const PileRaftSoilSpringMethod_AtEachPT As Integer = 1
        Public RunTimeSidewallSprings As New List(Of slabSpring)
        Public RestrainSlabSprings As New List(Of slabSpring)
        Public pilegroupAnalysis As MOD_PyPileGroup.Pilegroup 'PyPile pilegroup object
        Public CapMeshResults As New List(Of DeformationPlotHelpers.DeformationPlot)
        Public CapMeshResultsDyn As New List(Of List(Of DeformationPlotHelpers.DeformationPlot))
        Public soilMeshResults As New List(Of DeformationPlotHelpers.PileGraphicsData)
        Public UserPerimeter As New SurfaceLineModule.SurfaceLine
        Public MyAreaLoads As New List(Of MOD_AreaLoad.AreaLoad)
        Public MyLinearLoads As New List(Of LinearLoadModule.LinearLoad)
        '--------------- Graphics objects
        ' Loads
        Private graphicObjectsLoads As New List(Of GraphicsObjectInt)
        Private graphicObjectsLoadswords As New List(Of text3D)
        '>>>>>>>>>>>>> Slab
        Private graphicObjectsSlab As New List(Of GraphicsObjectInt)
        Private graphicsObjectsSlabReinf As New List(Of GraphicsObjectInt)
        ''' <summary>
        ''' Shared flags apply to the drawing of every footing.
        ''' </summary>
        Public Shared ShowTopReinforcementBars As Boolean = False
        Public Shared ShowBottomReinforcementBars As Boolean = False
        Public Shared ShowReinforcementNames As Boolean = True
        Public Shared ShowPunchingChecks As Boolean = False
        Public Shared ShowPunchingChecksTensionOnly As Boolean = False

        Private graphicObjects3dSoil As New List(Of GraphicsObjectInt)
        '-----------------Design optimization -----------------
        Public SlabStrips As New List(Of StripModel.SlabStrip)
        Public PreferredReinforcements As New StripModel.PreferredReinforcements
        '----------------------------SLab checks
        Public TreatAsSlab As Boolean = True 'determines if the footing is designed as slab + flexure
        Public RAT_MAX_STR As Double = 0 'Max strength value (used for the plot)
        Public RAT_MAX_STR_MOMENT As Double = 0 'Max strength value for flexure
        Public RAT_MAX_STR_SHEAR As Double = 0 'Max strength for two way shear
        Public PunchingResults As New StripModel.SummaryTableBuilder 'Punching shear results
        Public SteelMatIndex As Integer = 0 ' Only valid if footing is steel
        ' Perimeter walls
        Public UseSideWalls As Boolean = False
        Public Hwalls As Double = 3 ' height of walls
        Public Twalls As Double = 2  ' thickness of walls
        Public SideWalls As New List(Of PerimeterWall)

        Public FlowDirectionCalcRAD As Double() ' Used when inclined piles are present in a cap

        Public Sub New(Optional ByVal OptionSetTag As Boolean = False)
            Name = "New Footing"
            TAG = " "
        End Sub
        ''' <summary>
        ''' With no side walls, or a negative Hwalls, the top is the cap top z + T. For example, z =
        ''' 10, T = 2 and Hwalls = 3 give 15.
        ''' </summary>
        Public Function GetSideWallElevationTOP() As Double
            'Top of sidewalls (if walls are above the cap, this is measured at the top of the cap)
            If UseSideWalls = False Then
                Return z + T
            ElseIf Hwalls >= 0 Then
                Return z + T + Hwalls
            Else
                Return z + T
            End If
        End Function
        ''' <summary>
        ''' With no side walls, or a non-negative Hwalls, the bottom is the cap elevation z.
        ''' </summary>
        Public Function GetSideWallElevationBOTTOM() As Double
            'Bottom of sidewalls (if walls are above the cap, this is the elevation at the bottom of the cap)
            If UseSideWalls = False Then
                Return z
            ElseIf Hwalls >= 0 Then
                Return z
            Else
                Return z - Hwalls
            End If
        End Function
    End Class
    Public Footings As New List(Of Footing)

    Sub Draw_Footings(ByRef g As Drawing.Graphics, ByRef FF As List(Of Footing), ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ConsiderYlims As Boolean, y1Min As Double, y1Max As Double)
        Dim i As Integer
        For i = 0 To FF.Count - 1


            With FF(i)
                ' draw the footing plan view
                FF(i).DrawOnRotatedAxis(g, MyG.XScale, MyG.YScale, MyG, MyN, Xo, Yo, MyI, True, True, DS.AngleFromY, 0, 0)
                ' draw the piles as if they were following the plan view
                If FF(i).IsActive(MyN) = True And FF(i).Piles.Count > 0 Then
                    FF(i).DrawSideViewPiles(g, MyG, MyN, Xo, Yo, MyI, ModMain.NonHelicalSections, ModMain.HelicalAnchors, ModMain.ShowTransparentModel, ModMain.ShowTransparentLevel, ModMain.MyFontSmall, 0, ConsiderYlims, y1Min, y1Max, False)

                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Returns the vertical force a footing puts on the slice spanning x1..x2 and y1..y2. It
    ''' returns 0 when the footing is inactive in stage MyN or when any step throws.
    ''' </summary>
    Function P_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef zB1 As Double, ByRef zB2 As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim FX As Double = 0
        Dim L1, X5, Y5 As Double
        If F1.IsActive(MyN) = True Then
            Dim P1 As Double
            ' Pressure is the stage's vertical load spread evenly over the rectangular footprint,
            ' so Bx and By must be nonzero. For example, P = 200 on a 2 x 2 footprint gives 50 per
            ' unit area.
            P1 = F1.P(MyN) / (F1.Bx * F1.By) 'check

            Try
                If F1.IsSurface = True Then
                    ' For a surface footing, the full pressure acts on the overlap with the slice,
                    ' whatever the slice base elevation.
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' the load will be reported as a load line in the cross section's plane
                    FX = P1 * L1 ' if the invetigated slice lies within the footring
                ElseIf ModMain.Y_SurfaceGeneral(MyN, F1.x, DS) >= F1.z Then ' the load will be reported as a location in the cross section's plane
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' if the invetigated slice lies within the footring
                    If L1 > 0 Then
                        Dim x0 As Double = F1.x + F1.Bx / 2
                        Dim x9 As Double = F1.x - F1.Bx / 2
                        ' A footing below both base points of the slice adds nothing. One at or
                        ' above the higher base point adds its full overlap load.
                        If F1.z >= Math.Min(zB1, zB2) Then
                            If zB1 = zB2 And F1.z >= zB1 Then
                                FX = L1 * P1
                            ElseIf F1.z >= Math.Max(zB1, zB2) Then
                                FX = L1 * P1
                            Else
                                If LinesIntersect(x0, F1.z, 0, x1, zB1, x2, zB2, X5, Y5) = True Then ' the footing lies between these two points
                                    If zB1 > zB2 Then
                                        If X5 < x0 Then
                                            If x9 <= x0 And x0 > X5 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                ' Only the part of the footing width beyond the
                                                ' intersection X5 is loaded onto the slice. For
                                                ' example, with x9 = 0, x0 = 4, x1 = 1, x2 = 3 and
                                                ' X5 = 2, the fraction is (3 - 2) / (3 - 1) = 0.5 of
                                                ' P1 * L1.
                                                FX = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                            End If
                                        End If
                                    ElseIf zB1 < zB2 Then
                                        If X5 > x9 Then
                                            If X5 > x9 And X5 <= x0 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                FX = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        Return FX
    End Function
    Sub Qy_footings(ByRef MyN As Integer, ByRef S As SlopeStability2.SlopeSurfaceData, ByRef DS As SummaryTableBuilder.DesignSection, ByRef F1 As List(Of Footing), ByRef y1 As Double, ByRef y2 As Double, ModifyToLinear As Boolean, ByRef LFP As Double, ByRef P3 As CountryLookup.ProjectModel)
        If F1.Count = 0 Then Exit Sub
        Dim i, J As Integer
        Dim UB As Integer = S.Abscissas.GetUpperBound(0)
        Dim I2 As Integer = F1.Count - 1
        ' UB + 1 slice boundaries give UB slices, one entry each.
        Dim FX((UB - 1)) As Double

        For J = 0 To I2
            For i = 0 To UB - 1
                Try
                    ' The load factor applies to every footing. A throw in one slice leaves that
                    ' slice's total as it was, and the loop goes on.
                    FX(i) = FX(i) + LFP * P_FootingWithinSlice(F1(J), MyN, y1, y2, S.Abscissas(i), S.Abscissas(i + 1), DS, S.Ordinates(i), S.Ordinates(i + 1), P3)
                Catch ex As Exception
                End Try
            Next
        Next J
        If ModifyToLinear = True Then
            For i = 0 To UB - 1
                ' Dividing by the section width turns the force into a load per unit width, so y1
                ' and y2 must differ.
                Dim dy As Double = Math.Abs(y2 - y1)
                FX(i) = FX(i) / dy
            Next
        End If
        For i = 0 To UB - 1
            ' This adds to the existing Qy, so calling it twice on the same surface counts the
            ' footings twice.
            S.GravityLoads(i) += FX(i)
        Next
    End Sub

    Public Function MP_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef ST As MOD_StageClass.Stage, ByRef myW As WallInstance, ByRef zB1 As Double, ByRef zB2 As Double, ByRef xC As Double, ByRef zC As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim Mp As Double = 0
        Dim L1, Xf1, Xf2 As Double
        Dim X5, Y5 As Double
        Dim x0, x9 As Double
        If F1.IsActive(MyN) = True Then
            x0 = F1.x + F1.Bx / 2
            x9 = F1.x - F1.Bx / 2
            Dim P1 As Double
            P1 = F1.P(MyN) / (F1.Bx * F1.By)
            Try
                If F1.IsSurface = True Then
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' the load will be reported as a load line in the cross section's plane
                    ' Mp holds a force until the return, where it is multiplied by the arm.
                    Mp = P1 * L1 ' if the invetigated slice lies within the footing
                    Xf1 = Math.Min(x0, x2)
                    Xf2 = Math.Max(x9, x1)
                ElseIf ModMain.Y_Surface(MyN, F1.x, ST) >= F1.z Then ' the load will be reported as a location in the cross section's plane
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' if the invetigated slice lies within the footing
                    If L1 > 0 Then
                        If F1.z >= Math.Min(zB1, zB2) Then
                            If zB1 = zB2 And F1.z >= zB1 Then
                                Mp = L1 * P1
                                Xf1 = Math.Min(x0, x2)
                                Xf2 = Math.Max(x9, x1)
                            Else
                                If LinesIntersect(x0, F1.z, 0, x1, zB1, x2, zB2, X5, Y5) = True Then ' the footiong lies between these two points
                                    If zB1 > zB2 Then
                                        If X5 < x0 Then
                                            If x9 <= x0 And x0 > X5 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                Mp = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                                Xf1 = Math.Min(x0, x2)
                                                Xf2 = Math.Max(x9, X5)
                                            End If
                                        End If
                                    ElseIf zB1 < zB2 Then
                                        If X5 > x9 Then
                                            If X5 <= x0 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                Mp = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                                Xf1 = Math.Min(X5, x2)
                                                Xf2 = Math.Max(x9, x1)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        ' The moment arm runs from xC to the middle of the loaded width. For example, xC = 10, Xf1
        ' = 4 and Xf2 = 2 give an arm of 7. Whenever Xf1 and Xf2 are left at 0, Mp is also 0, so
        ' the result is 0.
        Dim Delta_X As Double = xC - (Xf1 + Xf2) / 2
        Return Mp * Delta_X
    End Function
    ''' <summary>
    ''' Later footings shift down one index. An out-of-range n is ignored without notice.
    ''' </summary>
    Public Sub EraseFooting(ByRef F As List(Of Footing), ByVal n As Integer)
        Try
            F.RemoveAt(n)
        Catch ex As Exception
        End Try
    End Sub
    Sub Footings_RecheckStages(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef F As List(Of Footing))
        If F Is Nothing = True Then Exit Sub
        Dim maxNstages As Integer = -1
        Dim i, J As Integer
        Dim NStart As Integer = -1
        Dim Nst1 As Integer
        ' The strict comparison picks the first section with the most stages. That section
        ' supplies the stage data for the copies.
        For J = 0 To DS.GetUpperBound(0)
            If maxNstages < DS(J).GetNumberOfStages Then
                NStart = J
                maxNstages = DS(J).GetNumberOfStages()
            End If
        Next J
        For J = 0 To F.Count - 1
            ' IsActive must already be allocated. Its upper bound stands for the footing's current
            ' stage count.
            Nst1 = F(J).IsActive.GetUpperBound(0)
            If Nst1 > maxNstages Then
                F(J).RedimStages(maxNstages, True)
            ElseIf Nst1 < maxNstages Then
                F(J).RedimStages(maxNstages, True)
                For i = Nst1 + 1 To maxNstages
                    ' Each added stage starts as a copy of the footing's last existing stage.
                    F(J).CopyStage(Nst1, i, DS(NStart))
                Next i
            End If
        Next J
    End Sub
    ''' <summary>
    ''' Reinforcement is designed on footing iFT of section DSindex, then copied to footing iFT of
    ''' each linked, calculated section. The index must refer to the same footing in all of them.
    ''' </summary>
    Sub FootingOptimizeReinforcement(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef iFT As Integer, ByRef DSindex As Integer)
        If ModMain.EnablePileCapDesign = False Then
            MsgBox("Pile cap design module not active. Please visit www.foundationsoftware.example to purchase", MsgBoxStyle.YesNo, ModMain.MyProgName & ": Warning")
            Exit Sub
        End If
        Dim MSG As String
        MSG = "This action will optimize the pile cap reinforcement. Would you like to proceed?"
        If MsgBox(MSG, MsgBoxStyle.YesNo, ModMain.MyProgName & ": Warning") = MsgBoxResult.Yes Then
            Dim b As Boolean
            Try
                b = MOD_SlabStripGenerator.SlabStripGenerator.Redesign_FootingReinforcement(DS(DSindex).Footings(iFT), MSG, DS(DSindex))
                Dim Mylist As List(Of Integer) = DS(DSindex).GetListOfLinkedDesignSections(DSindex, DS)
                For Each J As Integer In Mylist
                    If J <> DSindex Then
                        If DS(J).IsCalculated = True Then
                            ' The copy runs whatever Redesign_FootingReinforcement returned.
                            DS(DSindex).Footings(iFT).CopySlabStripReinforcementsToFooting(DS(J).Footings(iFT))
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("Error with pile cap optimization.", MsgBoxStyle.OkOnly, ModMain.MyProgName)
            End Try
            ' b stays False after an exception, so the success message appears only after a True
            ' result.
            If b = True Then
                MsgBox("Optimization complete", MsgBoxStyle.OkOnly, ModMain.MyProgName)
            End If
        End If
    End Sub

End Module
