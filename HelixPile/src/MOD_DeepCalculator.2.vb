' Computes water pressures on the left face (WaterPressureO) and right face (WaterPressureP) of a
' wall for one stage, storing them per node and per stage in the wall solver. Water_Hydrostatic
' gives still-water pressure from the left and right water levels. Water_SimpleFlow treats the
' soil layers of the left and right borings as resistances in series, finds one flow rate from the
' head difference, and builds head node by node down each face. Water_Balanced1D starts from the
' hydrostatic result and joins both faces linearly to one common pressure at the wall bottom.
' Water_Hydrostatic is the routine that sizes the arrays, so Water_Balanced1D calls it first,
' while Water_SimpleFlow writes into arrays it expects to hold column MyN already.
Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple



        ''' <summary>
        ''' Stores each node's depth below the left and right water levels in PassivePressureQ and
        ''' PassivePressureR for stage n. It then turns those depths into left and right pressures.
        ''' The arrays are first grown to NodeCount by Nstages so that column n can be written.
        ''' Nodes below WallBottomActive get zero pressure.
        ''' </summary>
        Public Shared Sub Water_Hydrostatic(ByVal n As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyScratch As FileUtilities.LogFile)
            Dim Nstages As Integer = DS.GetNumberOfStages
            Dim S As Integer
            Dim convert As Double = 1000.0
            ' Pressure is unit weight times depth divided by convert. That divisor is 1000 for
            ' unit systems below 2; otherwise it is 1/ConvG, so the division multiplies by ConvG.
            If DS.ProjectInfo.UnitSystem >= 2 Then convert = 1.0 / (DS.ProjectInfo.ConvG)
            Dim x As Double
            Dim xr As Double
            Dim SignCentrifuge As Integer

            Dim i As Integer
            Try
                Try
                    ' Reading the last element throws when the array is unallocated or smaller
                    ' than NodeCount by Nstages, and the handler then grows the arrays.
                    Dim S1 As Double = MyW.PassivePressureQ(MyW.NodeCount(), Nstages)
                Catch ex As Exception
                    ' ReDim Preserve keeps the values but can only change the last dimension, so a
                    ' changed node count makes it throw into the outer handler.
                    ReDim Preserve MyW.PassivePressureQ(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.PassivePressureR(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.WaterPressureO(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.WaterPressureP(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.WaveLoad(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.LoadZ(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.WaveAa(MyW.NodeCount(), Nstages)
                    ReDim Preserve MyW.SeismicAb(MyW.NodeCount(), Nstages)
                End Try
            Catch ex As Exception
                ' Here the four pressure arrays are rebuilt without Preserve, so values already
                ' held for other stages are cleared to zero.
                ReDim MyW.PassivePressureQ(MyW.NodeCount(), Nstages)
                ReDim MyW.PassivePressureR(MyW.NodeCount(), Nstages)
                ReDim MyW.WaterPressureO(MyW.NodeCount(), Nstages)
                ReDim MyW.WaterPressureP(MyW.NodeCount(), Nstages)
                ReDim Preserve MyW.WaveLoad(MyW.NodeCount(), Nstages)
                ReDim Preserve MyW.LoadZ(MyW.NodeCount(), Nstages)
                ReDim Preserve MyW.WaveAa(MyW.NodeCount(), Nstages)
                ReDim Preserve MyW.SeismicAb(MyW.NodeCount(), Nstages)
            End Try


            Dim InEx As Boolean = False
            ' The left level defaults to MyGWT.Z and the right comes from the stage water data at
            ' the right face xr. A custom water line replaces both.
            Dim hwExSurfaceL As Double = MyGWT.Z
            Dim hwExSurfaceR As Double
            Dim yRock As Double
            Dim Ysl As Double
            Dim Ysr As Double
            S = MyST.LeftSurface.GetUpperBound(0)

            ' x and xr are the left and right faces: RES.x, and RES.x plus the width RES.W.
            x = MyW.RES.x 'i = 0
            xr = MyW.RES.x + MyW.RES.W
            Ysl = ModMain.Y_Surface(x, MyST)
            Ysr = ModMain.Y_Surface(xr, MyST)
            hwExSurfaceR = MODwater.Y_water(n, MyST.WaterData, xr, xr)
            ' If reading the custom line fails, the levels already set stay in use and the failure
            ' is only logged.
            Try
                If MyGWT.UseWaterLine Then
                    hwExSurfaceL = MyGWT.CustomSurface.Y_Surface(MyW.RES.x)
                    hwExSurfaceR = MyGWT.CustomSurface.Y_Surface(xr)

                    If MyScratch IsNot Nothing Then
                        MyScratch.WriteMSG(vbTab & "Water levels determined from custom water surface line")
                    End If
                End If
            Catch ex As Exception
                If MyScratch IsNot Nothing Then
                    MyScratch.WriteMSG(vbTab & "Error with water levels determined from custom water surface line")
                End If
            End Try

            ' With lining on, once the higher water level rises above the lower ground surface,
            ' both levels are set to that higher level and InEx is raised. SignCentrifuge is 1
            ' when the right ground is lower and -1 when the left is. Example: Ysl 10, Ysr 6,
            ' levels 8 and 5 give both levels 8 with SignCentrifuge 1. With equal grounds, any
            ' difference in level triggers the leveling.
            If MyGWT.UseLining = True Then
                If Ysl > Ysr Then ' water will flow left
                    If Math.Max(hwExSurfaceR, hwExSurfaceL) > Ysr Then
                        InEx = True
                        SignCentrifuge = 1
                        hwExSurfaceR = Math.Max(hwExSurfaceR, hwExSurfaceL)
                        hwExSurfaceL = hwExSurfaceR
                    End If
                ElseIf Ysl < Ysr Then ' water will flow right
                    If Math.Max(hwExSurfaceR, hwExSurfaceL) > Ysl Then
                        InEx = True
                        SignCentrifuge = -1
                        hwExSurfaceR = Math.Max(hwExSurfaceR, hwExSurfaceL)
                        hwExSurfaceL = hwExSurfaceR
                    End If
                Else
                    If hwExSurfaceL > hwExSurfaceR Then
                        InEx = True
                        SignCentrifuge = 1
                        hwExSurfaceR = Math.Max(hwExSurfaceR, hwExSurfaceL)
                        hwExSurfaceL = hwExSurfaceR
                    ElseIf hwExSurfaceL < hwExSurfaceR Then
                        InEx = True
                        SignCentrifuge = -1
                        hwExSurfaceR = Math.Max(hwExSurfaceR, hwExSurfaceL)
                        hwExSurfaceL = hwExSurfaceR
                    End If
                End If
            End If

            If MyScratch IsNot Nothing Then MyScratch.WriteMSG(vbTab & "            Water level at left:   HWleft = " & hwExSurfaceL)
            If MyScratch IsNot Nothing Then MyScratch.WriteMSG(vbTab & "           Water level at right:  HWright = " & hwExSurfaceR)

            yRock = MyST.WallBottomActive
            ' The loop includes index NodeCount, matching the array size set above.
            For i = 0 To MyW.NodeCount

                ' Q and R are clipped at zero so nodes above a water level get no pressure.
                ' Example: left level 10, node at 4, unit weight 62.4 and convert 1000 give Q 6
                ' and O 0.3744.
                If MyW.RES.EL(i) >= yRock Then 'water pressure magnitude and directions
                    MyW.PassivePressureQ(i, n) = Math.Max(hwExSurfaceL - MyW.RES.EL(i), 0.0)
                    MyW.PassivePressureR(i, n) = Math.Max(hwExSurfaceR - MyW.RES.EL(i), 0.0)
                    MyW.WaterPressureO(i, n) = (DS.Water.Height * MyW.PassivePressureQ(i, n)) / convert
                    ' After leveling, the face whose ground is lower carries no water above its
                    ' own ground surface, as if the wall there were exposed.
                    If InEx = True And SignCentrifuge = -1 Then
                        If MyW.RES.EL(i) > Ysl Then
                            MyW.WaterPressureO(i, n) = 0.0
                        End If
                    End If
                    MyW.WaterPressureP(i, n) = (DS.Water.Height * MyW.PassivePressureR(i, n)) / convert
                    If InEx = True And SignCentrifuge = 1 Then
                        If MyW.RES.EL(i) > Ysr Then
                            MyW.WaterPressureP(i, n) = 0.0
                        End If
                    End If
                Else
                    ' Below WallBottomActive both pressures are zeroed, while Q and R keep
                    ' whatever they held before.
                    MyW.WaterPressureO(i, n) = 0.0
                    MyW.WaterPressureP(i, n) = 0.0
                End If

            Next

        End Sub
        ''' <summary>
        ''' Writes WaterPressureO and WaterPressureP for stage MyN from seepage between the left
        ''' level yl and the right level yr. Layer lengths below water and above the wall bottom,
        ''' each divided by its soil's ShearStiffnessZ, are summed to give one flow rate. Each face
        ''' is then walked from top to bottom, gaining or losing head per segment. Negative results
        ''' are clamped at the end.
        ''' </summary>
        Public Shared Sub Water_SimpleFlow(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByVal MyBL As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef GW As FlowBoundaryHelpers.FlowSettings, ByRef MyScratch As FileUtilities.LogFile, ByVal MyBR As BoringHelpers.Boring)

            'calculate total flow rate
            'convert to equivalent distributed loads on front and back side of wall
            Dim Nl As Integer = MyBL.Layers.Count + 1
            Dim NR As Integer = MyBR.Layers.Count + 1

            'find water level
            Dim yl As Double
            Dim yr As Double
            Dim dhw As Double
            ' dhl and dhr hold, per layer number 1 to Nlayers, the saturated length of that layer
            ' between the wall bottom and the lower of the water level and the ground surface.
            ' Index 0 stays zero.
            Dim dhl(Nl) As Double
            Dim dhr(NR) As Double
            Dim convert As Double = 1000.0 'convert from lb/ft^3 to kips per cubic ft
            If MyI.UnitSystem >= 2 Then convert = 1.0 / (MyI.ConvG)
            Dim yll As Double
            Dim yrr As Double
            Dim hp As Double 'pressure head
            Dim FlowRate As Double
            Dim SignCentrifuge As Integer
            Dim WLT As String = vbTab & vbTab

            Dim iL As Integer 'layer at wall bottom
            Dim i As Integer

            Dim InEx As Boolean = False


            Dim S As Integer
            Dim Ysl As Double 'ground surface elevation on left
            Dim Ysr As Double 'ground surface elevation on right
            'find water level

            S = MyST.LeftSurface.GetUpperBound(0)
            Dim x1 As Double = MyW.RES.x 'i = 0
            Dim x2 As Double = MyW.RES.x + MyW.RES.W
            Ysl = ModMain.Y_Surface(x1, MyST)
            Ysr = ModMain.Y_Surface(x2, MyST)
            ' Both levels come from stage index S, the upper bound of LeftSurface, rather than
            ' from MyN.
            yl = MODwater.Y_water(S, MyST.WaterData, x1, x1)
            yr = MODwater.Y_water(S, MyST.WaterData, x2, x2)
            Try
                If MyGWT.UseWaterLine Then
                    yl = MyGWT.CustomSurface.Y_Surface(x1)
                    yr = MyGWT.CustomSurface.Y_Surface(x2)

                    If MyScratch IsNot Nothing Then
                        MyScratch.WriteMSG(vbTab & "Water levels determined from custom water surface line")
                    End If
                End If
            Catch ex As Exception
                If MyScratch IsNot Nothing Then
                    MyScratch.WriteMSG(vbTab & "Error with water levels determined from custom water surface line")
                End If
            End Try

            ' Same leveling rule as Water_Hydrostatic. Once leveled, yl equals yr, so dhw is zero,
            ' the flow rate is zero and the faces end up hydrostatic.
            If MyGWT.UseLining = True Then
                If Ysl > Ysr Then ' water will flow left
                    If Math.Max(yr, yl) > Ysr Then
                        InEx = True
                        SignCentrifuge = 1
                        yr = Math.Max(yr, yl)
                        yl = yr
                    End If
                ElseIf Ysl < Ysr Then ' water will flow right
                    If Math.Max(yr, yl) > Ysl Then
                        InEx = True
                        SignCentrifuge = -1
                        yr = Math.Max(yr, yl)
                        yl = yr
                    End If
                Else
                    If yl > yr Then
                        InEx = True
                        SignCentrifuge = 1
                        yr = Math.Max(yr, yl)
                        yl = yr
                    ElseIf yl < yr Then
                        InEx = True
                        SignCentrifuge = -1
                        yr = Math.Max(yr, yl)
                        yl = yr
                    End If
                End If
            End If

            If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Water level at left:    HWleft = " & yl)
            If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Water level at right:  HWright = " & yr)

            ' A positive dhw means the left level is higher.
            dhw = yl - yr

            Dim SUM1 As Double
            Dim L1 As Integer
            Dim L2 As Integer
            Dim iL2 As Integer 'layer at left water level
            Dim iR2 As Integer 'layer at right water level
            Dim yw As Double


            yw = MyST.WallBottomActive 'the bottom of the wall (everything above is active)

            'SET UP BEGINING AND ENDING LAYERS FOR CALCUALTIONS
            '********************************************************************************************
            If Not (yl = yr And yw = yl) AndAlso Not Math.Min(yl, yr) <= yw Then
                L1 = MyBL.Nlayers
                For i = 1 To L1 - 1
                    If yw <= MyBL.Layers(i).EL And yw >= MyBL.Layers(i + 1).EL Then
                        iL = i
                    End If
                    If Math.Min(yl, Ysl) <= MyBL.Layers(i).EL And Math.Min(yl, Ysl) >= MyBL.Layers(i + 1).EL Then
                        iL2 = i
                    End If
                Next

                i = L1
                ' The last layer has no lower bound, so any point at or below its top is taken to
                ' be in it.
                If yw <= MyBL.Layers(i).EL Then
                    iL = i
                End If
                If Math.Min(yl, Ysl) < MyBL.Layers(i).EL Then iL2 = i

                L2 = MyBR.Nlayers
                For i = 1 To L2 - 1
                    If Math.Min(yr, Ysr) <= MyBR.Layers(i).EL And Math.Min(yr, Ysr) > MyBR.Layers(i + 1).EL Then
                        iR2 = i
                    End If
                Next

                i = L2

                If Math.Min(yr, Ysr) <= MyBR.Layers(i).EL Then iR2 = i

                ' A single-layer left boring uses the whole column from the lower of level and
                ' ground down to the wall bottom as one length.
                If L1 = 1 Then
                    iL = 0
                    iL2 = 0
                    dhl(1) = Math.Min(yl, Ysl) - yw
                    ' dhr(1) is still zero at this point, so only a negative dhl(1) enters, which
                    ' happens when the left ground lies below the wall bottom. The driving head
                    ' then becomes the right level's height above the wall bottom.
                    If dhl(1) < 0.0 Or dhr(1) < 0.0 Then
                        If dhl(1) >= 0.0 Then
                            dhw = yl - yw
                            dhr(1) = 0.0
                        Else
                            dhw = yr - yw
                            dhl(1) = 0.0
                        End If
                    End If
                End If
                If L2 = 1 Then
                    iR2 = 0
                    dhr(1) = Math.Min(yr, Ysr) - yw
                    If dhr(1) < 0.0 AndAlso dhl(1) >= 0.0 Then
                        dhw = yl - yw
                        dhr(1) = 0.0
                    End If
                End If

                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Wall is embedded in layer     No.: " & iL)
                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Left water level is at layer  No.: " & iL2)
                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Right water level is at layer No.: " & iR2)

                ' For each layer above the last, dhl(i) becomes the part of the layer that lies
                ' above yw and below the water level. Example: a layer from 12 to 8 with yl 10 and
                ' yw 5 gives dhl 10 - 8 = 2.
                If L1 > 1 Then 'translate the distances to water heads for left backfill
                    For i = 1 To L1 - 1
                        If (yl <= Ysl) Then 'Left side has water
                            If (yl >= yw) Then
                                If (yl <= MyBL.Layers(i + 1).EL) Then dhl(i) = 0.0 'boring is completely dry as seen from nose
                                If (yl <= MyBL.Layers(i).EL) And (yl >= MyBL.Layers(i + 1).EL) And (yl >= yw) Then
                                    dhl(i) = yl - Math.Max(MyBL.Layers(i + 1).EL, yw)
                                End If
                                If (yl > MyBL.Layers(i).EL) And (MyBL.Layers(i + 1).EL >= yw) Then
                                    dhl(i) = MyBL.Layers(i).EL - MyBL.Layers(i + 1).EL
                                End If
                                If (yl > MyBL.Layers(i).EL) And (yw >= MyBL.Layers(i + 1).EL) And (yw <= MyBL.Layers(i).EL) Then
                                    dhl(i) = MyBL.Layers(i).EL - yw
                                End If
                            Else 'water table is bellow the bottom of the wall
                                dhl(i) = dhl(i)
                            End If
                        End If
                        'Calculate flow distribution if water level is above the ground surface
                        If (yl > Ysl) Then
                            ' When water stands above the ground, the ground surface takes the
                            ' place of the water level as the top of the saturated length.
                            If (MyBL.Layers(i + 1).EL < Ysl) And (MyBL.Layers(i).EL >= Ysl) And (yw < MyBL.Layers(i + 1).EL) Then dhl(i) = (Ysl - MyBL.Layers(i + 1).EL)
                            If (MyBL.Layers(i + 1).EL < Ysl) And (MyBL.Layers(i).EL < Ysl) And (yw < MyBL.Layers(i + 1).EL) Then dhl(i) = (MyBL.Layers(i).EL - MyBL.Layers(i + 1).EL)
                            If (MyBL.Layers(i + 1).EL < yw) And (MyBL.Layers(i).EL < Ysr) And (MyBL.Layers(i).EL > yw) Then dhl(i) = (MyBL.Layers(i).EL - yw)
                            'If yl is inside the layer
                            If (yl <= MyBL.Layers(i).EL) And (yl > MyBL.Layers(i + 1).EL) And (yl > yw) And (yw > MyBL.Layers(i + 1).EL) Then dhl(i) = (yl - yw)
                            If (MyBL.Layers(i).EL >= Ysl) And (yw >= MyBL.Layers(i + 1).EL) Then dhl(i) = (Ysl - yw)
                            dhl(i) = Math.Max(dhl(i), 0) 'keep the greater gradinets
                        End If
                    Next i

                    If yl >= yw Then
                        ' The last layer reaches down to the wall bottom, so its length runs from
                        ' the lowest of its top, the level and the ground, down to yw.
                        If yw < MyBL.Layers(L1).EL And yl > yw Then dhl(L1) = Math.Min(MyBL.Layers(L1).EL, Math.Min(yl, Ysl)) - yw
                    End If

                    dhl(0) = 0.0
                    i = 0
                    If yl >= yw Then
                        Do Until dhl(i) <> 0.0
                            i += 1
                        Loop
                    End If
                End If


                '? SEEPAGE TOWARD RIGHT
                If L2 > 1 Then
                    ' Applies the same layer-length rules to the right boring, using yr and Ysr.
                    For i = 1 To L2 - 1
                        If yr <= Ysr Then
                            If (yr >= yw) Then 'Right side has water
                                If (yr <= MyBR.Layers(i).EL) And (yr >= MyBR.Layers(i + 1).EL) And (yr > yw) Then dhr(i) = yr - MyBR.Layers(i + 1).EL
                                If (yr <= MyBR.Layers(i + 1).EL) Then dhr(i) = 0.0 'boring is completely dry as seen from nose
                                If (yr > MyBR.Layers(i).EL) And (MyBR.Layers(i + 1).EL >= yw) Then dhr(i) = MyBR.Layers(i).EL - MyBR.Layers(i + 1).EL
                                If (yr <= MyBR.Layers(i).EL) And (yr > MyBR.Layers(i + 1).EL) And (yr > yw) And (yw > MyBR.Layers(i + 1).EL) Then dhr(i) = (yr - yw)
                                If (yr >= MyBR.Layers(i).EL) And (MyBR.Layers(i + 1).EL <= yw) Then dhr(i) = MyBR.Layers(i).EL - yw
                            Else
                                i = i
                            End If
                        End If

                        'Calculate flow distribution if water level is above the ground surface
                        If (yr > Ysr) Then
                            If (MyBR.Layers(i + 1).EL < Ysr) And (MyBR.Layers(i).EL >= Ysr) And (yw < MyBR.Layers(i + 1).EL) Then dhr(i) = (Ysr - MyBR.Layers(i + 1).EL)
                            If (MyBR.Layers(i + 1).EL < Ysr) And (MyBR.Layers(i).EL < Ysr) And (yw < MyBR.Layers(i + 1).EL) Then dhr(i) = (MyBR.Layers(i).EL - MyBR.Layers(i + 1).EL)
                            If (MyBR.Layers(i + 1).EL < yw) And (MyBR.Layers(i).EL < Ysr) And (MyBR.Layers(i).EL > yw) Then dhr(i) = (MyBR.Layers(i).EL - yw)
                            If (yr <= MyBR.Layers(i).EL) And (yr > MyBR.Layers(i + 1).EL) And (yr > yw) And (yw > MyBR.Layers(i + 1).EL) Then dhr(i) = yr - yw
                            If (MyBR.Layers(i).EL >= Ysr) And (yw >= MyBR.Layers(i + 1).EL) Then dhr(i) = (Ysr - yw)
                        End If


                        dhr(i) = Math.Max(dhr(i), 0) ' dhr(i) should be positive
                    Next

                    If yl >= yw Then
                        If yw < MyBL.Layers(L1).EL And yl > yw Then dhl(L1) = Math.Min(MyBL.Layers(L1).EL, Math.Min(yl, Ysl)) - yw
                    End If
                    If yr >= yw Then
                        ' The right boring's last layer is measured the same way as the left's.
                        If yw < MyBR.Layers(L2).EL And yr > yw Then dhr(L2) = Math.Min(MyBR.Layers(L2).EL, Math.Min(yr, Ysr)) - yw
                    End If
                End If

                'ADD THE WATER PRESSURES FROM EACH LAYER TO THE WALL

                SUM1 = 0.0
                '? ADD THE PRESSURES OF ALL THE LAYERS TOGETHER
                For i = 1 To L1
                    ' SUM1 is the total resistance of the left and right columns in series.
                    ' Example: left lengths 3 and 2 with values 1 and 2, plus a right length 2
                    ' with value 1, give 3 + 1 + 2 = 6.
                    SUM1 += dhl(i) / MySoils(MyBL.Layers(i).SoilTypeIndex).ShearStiffnessZ
                Next
                For i = 1 To L2
                    SUM1 += dhr(i) / MySoils(MyBR.Layers(i).SoilTypeIndex).ShearStiffnessZ
                Next

                yll = 0.0
                yrr = yl

                If (yl < yw) Or (yr < yw) Then 'No flow, all is at hydrostatic pressure
                    If yl >= yw Then
                        dhw = yl - yw
                        yrr = yr
                        If MyScratch IsNot Nothing Then MyScratch.WriteMSG("          The left water table is above the wall bottom, while the right is below.")

                        'assign pressure on right = 0
                        For i = 0 To MyW.NodeCount
                            MyW.WaterPressureP(i, MyN) = 0.0
                            If (MyW.RES.EL(i) >= yw) Then
                                If (MyW.RES.EL(i) >= Ysl) And (MyW.RES.EL(i) <= yl) Then
                                    yll = yl - MyW.RES.EL(i)
                                    MyW.WaterPressureO(i, MyN) = (yll * GW.Height) / convert  'Set hydrostatic pressure = Water specific gravity * depth below water table

                                Else 'exposed wall
                                    MyW.WaterPressureO(i, MyN) = 0.0
                                End If
                            End If
                        Next

                    Else
                        dhw = yr - yw
                        yrr = yl
                        If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "The right water table is above the wall bottom, while the left is below.")

                        'assign pressure on left = 0
                        For i = 0 To MyW.NodeCount
                            MyW.WaterPressureO(i, MyN) = 0.0
                            If (MyW.RES.EL(i) >= yw) Then
                                If (MyW.RES.EL(i) >= Ysl) And (MyW.RES.EL(i) <= yr) Then
                                    yrr = yr - MyW.RES.EL(i)
                                    MyW.WaterPressureP(i, MyN) = (yrr * GW.Height) / convert 'Set hydrostatic pressure = Water specific gravity * depth below water table
                                Else 'exposed wall
                                    MyW.WaterPressureP(i, MyN) = 0.0
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' Whenever either level is at or below the wall bottom, both faces get zero pressure
            ' and no flow is modeled.
            If (yl <= yw) Or (yr <= yw) Then 'no flow
                dhw = 0.0
                SUM1 = 1.0
                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "No flow to be considered.")
                For i = 0 To MyW.NodeCount
                    MyW.WaterPressureO(i, MyN) = 0.0
                    MyW.WaterPressureP(i, MyN) = 0.0
                Next
            Else 'flow direction toward left or right
                'convert to flow gradient
                If SUM1 <> 0 Then
                    ' The flow rate is head difference over total resistance: dhw 3 with SUM1 6
                    ' gives 0.5. Its sign is dropped below, and the direction comes from S1
                    ' instead.
                    FlowRate = dhw / SUM1
                Else
                    FlowRate = 0
                End If
                FlowRate = Math.Abs(FlowRate)
                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Total flow rate gradient calculation: Qtotal= " & Math.Abs(FlowRate))

                If MyScratch IsNot Nothing Then MyScratch.WriteMSG(WLT & "Assign water pressures for flow net on left")
                '****************************************
                'assume horizontal flow gradients at each level 
                ' head sequence for constant flow rate on left
                '
                ' Total drops*flow rate = 1.0
                ' <------.     e5 * FlowrateL = (Li/Lo) * FlowrateL
                ' <--------.      e4 * FlowrateL = (1.0-Li/Lo) * FlowrateL
                ' <-----------.  e3 *Flowrate   
                ' <------------. e2 *Flowrate
                '    . . . .   .e1*Flowrate
                ' where ei are gradients at each element
                Dim S1 As Integer = 1
                Dim k As Integer

                '??? FLOW NET ON LEFT
                Try
                    ' k tracks the left-boring layer of the current node. It steps down once a
                    ' node falls below the next layer's top, which relies on nodes running from
                    ' top to bottom.
                    k = 1
                    yll = yl
                    ' On the face with the higher water, head falls with depth (S1 = -1); on the
                    ' lower face it rises.
                    If yl >= yr Then S1 = -1 Else S1 = 1
                    For i = 1 To MyW.NodeCount
                        If k + 1 <= L1 Then
                            If MyW.RES.EL(i) < MyBL.Layers(k + 1).EL Then k += 1
                        End If
                        If k > L1 Then k = L1
                        If yl <= MyW.RES.EL(i) Then
                            MyW.WaterPressureO(i, MyN) = 0.0
                        End If
                        If MyW.RES.EL(i) >= yw Then
                            If MyW.RES.EL(i) < Ysl Then
                                If yl > MyW.RES.EL(i) Then 'regular water 
                                    ' Each submerged soil segment changes head by FlowRate times
                                    ' its length, clipped at yl, over the layer's ShearStiffnessZ.
                                    ' Example: yl 10, FlowRate 0.5, nodes at 10 and 8 in a layer
                                    ' with value 1 make yll 9 and hp at 8 equal 1.
                                    yll += S1 * FlowRate * (Math.Min(MyW.RES.EL(i - 1), yl) - MyW.RES.EL(i)) / MySoils(MyBL.Layers(k).SoilTypeIndex).ShearStiffnessZ
                                    hp = yll - MyW.RES.EL(i)
                                    MyW.WaterPressureO(i, MyN) = (hp * GW.Height) / convert
                                End If
                            Else 'exposed wall
                                ' Exposed nodes lie above the ground and so come before any soil
                                ' node. yll is still yl there, and the pressure is hydrostatic.
                                If MyW.RES.EL(i) <= yl Then
                                    hp = yll - MyW.RES.EL(i)
                                    MyW.WaterPressureO(i, MyN) = (hp * GW.Height) / convert

                                End If
                            End If
                        Else
                            MyW.WaterPressureO(i, MyN) = 0.0 'below the bottom of the wall
                        End If
                        ' Same lining rule as Water_Hydrostatic: no left pressure above the left
                        ' ground when the left ground is the lower one.
                        If InEx = True And SignCentrifuge = -1 Then 'for centrifuge idealization
                            If MyW.RES.EL(i) > Ysl Then
                                MyW.WaterPressureO(i, MyN) = 0.0
                            End If
                        End If

                    Next i
                    ' Node 0 has no node above it to measure a segment from, so it takes
                    ' hydrostatic pressure from yl directly.
                    i = 0
                    If MyW.RES.EL(0) <= yl Then
                        MyW.WaterPressureO(0, MyN) = ((yl - MyW.RES.EL(0)) * GW.Height / convert)
                        If InEx = True And SignCentrifuge = -1 Then 'for centrifuge idealization
                            If MyW.RES.EL(i) > Ysl Then
                                MyW.WaterPressureO(i, MyN) = 0.0
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' An error is shown to the user, and the routine goes on to the right face and
                    ' the final clamp.
                    MsgBox(ex.ToString, , "ERROR: Simple flow calculation pressures on left")
                End Try
                '??? FLOW NET ON RIGHT
                Try
                    k = 1
                    yrr = yr
                    ' Mirrors the left-face walk using the right boring, yr and WaterPressureP.
                    If yr >= yl Then S1 = -1 Else S1 = 1
                    For i = 1 To MyW.NodeCount
                        If k + 1 <= L2 Then
                            If MyW.RES.EL(i) < MyBR.Layers(k + 1).EL Then k += 1
                        End If
                        If k > L2 Then k = L2
                        If yr <= MyW.RES.EL(i) Then
                            MyW.WaterPressureP(i, MyN) = 0.0
                        End If
                        If MyW.RES.EL(i) >= yw Then
                            If MyW.RES.EL(i) < Ysr Then
                                If yr > MyW.RES.EL(i) Then 'regular water
                                    yrr += S1 * FlowRate * (Math.Min(MyW.RES.EL(i - 1), yr) - MyW.RES.EL(i)) / MySoils(MyBR.Layers(k).SoilTypeIndex).ShearStiffnessZ
                                    hp = yrr - MyW.RES.EL(i)
                                    MyW.WaterPressureP(i, MyN) = (hp * GW.Height) / convert

                                End If
                            Else 'exposed wall
                                If MyW.RES.EL(i) <= yr Then
                                    ' Exposed right nodes use yr directly rather than the running
                                    ' head yrr.
                                    hp = yr - MyW.RES.EL(i)
                                    MyW.WaterPressureP(i, MyN) = (hp * GW.Height) / convert

                                End If
                            End If
                        Else
                            MyW.WaterPressureP(i, MyN) = 0.0 'below the bottom of the wall
                        End If
                        If InEx = True And SignCentrifuge = 1 Then 'for centrifuge idealization
                            If MyW.RES.EL(i) > Ysr Then
                                MyW.WaterPressureP(i, MyN) = 0.0
                            End If
                        End If
                    Next
                    i = 0
                    If MyW.RES.EL(0) <= yr Then
                        MyW.WaterPressureP(0, MyN) = ((yr - MyW.RES.EL(0)) * GW.Height / convert)
                        If InEx = True And SignCentrifuge = 1 Then 'for centrifuge idealization
                            If MyW.RES.EL(i) > Ysr Then
                                MyW.WaterPressureP(i, MyN) = 0.0
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, , "ERROR: Simple flow calculation pressures on right")

                End Try

            End If 'end all noflow or regular flow calculations

            ' Accumulated head change can make hp negative, and this clamp removes such pressures.
            Water_DoNotAllowNeg(MyW, MyN)
        End Sub

        ''' <summary>
        ''' Raises any negative left or right pressure for stage MyN to zero, over every node index
        ''' of RES.EL.
        ''' </summary>
        Public Shared Sub Water_DoNotAllowNeg(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer)
            Dim i As Integer
            For i = 0 To MyW.RES.EL.GetUpperBound(0)
                MyW.WaterPressureO(i, MyN) = Math.Max(MyW.WaterPressureO(i, MyN), 0.0)
                MyW.WaterPressureP(i, MyN) = Math.Max(MyW.WaterPressureP(i, MyN), 0.0)
            Next
        End Sub

        ''' <summary>
        ''' Starts from Water_Hydrostatic's pressures for stage MyN. Where the two levels differ and
        ''' at least one is above the wall bottom, each face's pressure from a start node down to
        ''' the wall-bottom node is replaced by a straight line. That line ends at the mean of both
        ''' faces' pressures there, so both faces meet at one value.
        ''' </summary>
        Public Shared Sub Water_Balanced1D(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyScratch As FileUtilities.LogFile)
            'find water level
            Dim x As Double
            Dim xr As Double
            Dim ysl As Double
            Dim Ywl As Double
            Dim Ywr As Double
            Dim ysr As Double
            Dim iL As Integer
            Dim iex As Integer
            Dim iL2 As Integer
            Dim iR2 As Integer


            'find water level
            Ywl = MyGWT.Z
            Ywr = MyGWT.PrimaryValue
            x = MyW.RES.x 'i = 0
            xr = MyW.RES.x + MyW.RES.W
            ysl = ModMain.Y_Surface(x, MyST)
            ysr = ModMain.Y_Surface(xr, MyST)

            ' The levels used for the decisions below come from the stage water data at each face,
            ' while Water_Hydrostatic picks its own levels.
            Ywl = MODwater.Y_water(MyN, MyST.WaterData, x, x)
            Ywr = MODwater.Y_water(MyN, MyST.WaterData, xr, xr)
            ' This call also sizes the pressure arrays, so it has to come before any read or write
            ' below.
            Call Water_Hydrostatic(MyN, MyW, MyST, MyGWT, DS, MyScratch)

            If Not ((Ywl <= MyST.WallBottomActive) And (Ywr <= MyST.WallBottomActive)) AndAlso (Ywl <> Ywr) Then
                iL = Find_iAtEL(MyW, MyST.WallBottomActive)
                ' Node indices grow with depth. The start node sits at the lower of this face's
                ' ground surface and the larger of its water level and WallBottomActive.
                iL2 = Find_iAtEL(MyW, Math.Min(ysl, Math.Max(Ywl, MyST.WallBottomActive)))
                iR2 = Find_iAtEL(MyW, Math.Min(ysr, Math.Max(Ywr, MyST.WallBottomActive)))
                ' Pwben is the mean of the two faces' hydrostatic pressures at the wall-bottom
                ' node, and both faces are pulled to it.
                Dim Pwben As Double
                'Find water pressure at wall bottom
                Pwben = 0.5 * (MyW.WaterPressureO(iL, MyN) + MyW.WaterPressureP(iL, MyN))

                'calc Pbe, and connect to the actual pressure
                iex = Find_iExc(MyW, MyST)
                ' A larger index is deeper, so no start node lies above the node Find_iExc
                ' returns.
                iL2 = Math.Max(iL2, iex)
                iR2 = Math.Max(iR2, iex)

                ' The face with the higher water starts its blend at the deeper of the two start
                ' nodes, which shortens its blended span.
                If Ywl > Ywr Then
                    iL2 = Math.Max(iL2, iR2)
                ElseIf Ywl < Ywr Then
                    iR2 = Math.Max(iL2, iR2)
                End If

                Dim i As Integer
                Dim delta As Double
                ' delta is the pressure change per unit of elevation from the start node down to
                ' WallBottomActive. Each node below gets the start pressure plus delta times its
                ' drop. Example: start pressure 0 at elevation 5, Pwben 0.3 and wall bottom 0 give
                ' delta 0.06, so a node at 2 gets 0.18.
                If iL2 < iL Then
                    delta = (Pwben - MyW.WaterPressureO(iL2, MyN)) / (MyW.RES.EL(iL2) - MyST.WallBottomActive)
                    For i = iL2 + 1 To iL
                        MyW.WaterPressureO(i, MyN) = (MyW.WaterPressureO(iL2, MyN) + (delta * (MyW.RES.EL(iL2) - MyW.RES.EL(i))))
                    Next i
                End If
                ' The right face is blended the same way from its own start node iR2.
                If iR2 < iL Then
                    delta = (Pwben - MyW.WaterPressureP(iR2, MyN)) / (MyW.RES.EL(iR2) - MyST.WallBottomActive)
                    For i = iR2 + 1 To iL
                        MyW.WaterPressureP(i, MyN) = (MyW.WaterPressureP(iR2, MyN) + (delta * (MyW.RES.EL(iR2) - MyW.RES.EL(i))))
                    Next i
                End If
            End If

        End Sub

    End Class

End Module
