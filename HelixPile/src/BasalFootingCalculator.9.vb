Partial Module BasalFootingCalculator
    ''' <summary>
    ''' Returns a depth below the wall's starting node scrnB.RES.bb(bNum), measured as that node's
    ''' elevation minus the elevation reached. Nothing is computed unless the two ground surfaces
    ''' differ by more than a resource threshold, and in that case the result is the Double default
    ''' of 0. Nodes are scanned downward until the soil type matches a resource code or the depth
    ''' reaches ExLength. If the nodes run out first, the depth is extended below the last node in
    ''' fixed steps.
    ''' </summary>
    Function Calculate_Dbase(ByRef proj As ProjectModel, ByRef bNum As Integer, ByRef scrnB As WallSolver, ByVal linkSet As BoringHelpers.Boring, ByRef bdry As StageSettings, ByRef bdry_R As StageSettings, ByRef Stressarr As FlowBoundaryHelpers.AnalysisOptions, ByRef Stressarr_R As ProjectInfoHelper.ProjectInfo2,
                             ByRef SoilsList As List(Of EarthPressure.SoilLayer2), ByRef Strata As SoilCodeSet, ByRef WallLinkSet As SummaryTableBuilder.DesignSection, ByRef useEqBoreComplicated As Boolean, ByRef Msg As String,
                             ByRef shortMsg As String, ByRef showText As Boolean, ByRef BrowserTxt As FractionBuilder, ByRef wNum As Integer) As Double

        '-----------------------------First, Create the 1D Equivalent Soil Boring-----------------------------
        If useEqBoreComplicated = True Then
            ' Runs before every SoilAt_XYZ lookup below, so those lookups happen after the
            ' equivalent boring at the wall's x has been generated for bNum.
            WallLinkSet.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(bNum, scrnB.RES.x, WallLinkSet, linkSet, SoilsList, proj)
        End If


        '-----------------------------Calculate the Depth when terms equal zero-----------------------------
        Dim i As Integer, Z As Double, ZwD As Double, ZEnd As Double
        ' Starts at -1, and the three arrays stay Nothing until the first node is recorded; the Is
        ' Nothing checks further down rely on this to tell that nothing has been stored yet.
        Dim IndexHolder As Integer = -1
        Dim frictionArr() As Double, cArr() As Double, zArr() As Double
        Dim SoLa As EarthPressure.SoilLayer2
        ' Keeps its Integer default of 0 unless the excavation branch sets it. It is compared with
        ' a resource value to choose between active and passive spring coefficients, or, when soil
        ' zones exist, to choose the x at which the soil is looked up.
        Dim Iup As Integer 'This is the outside L or R variable
        Dim tmp2 As Integer
        Dim BottomLoc As Double
        Call bdry.GetLeftRightWaterElev(ZwD, ZEnd, scrnB.RES.x) 'ZwD is a dummy variable here

        'Does an Excavation Exist on either side?
        tmp2 = bdry.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        ' YL and YR are the higher and lower of the last left-surface point and a right-surface
        ' point, so ExLength is never negative; for example, Y values of 10.0 and 6.5 give YL
        ' 10.0, YR 6.5 and ExLength 3.5.
        Dim YL As Double = Math.Max(bdry.LeftSurface(tmp2).Y, bdry.RightSurface(BinaryResources.GetInt(1)).Y)
        Dim YR As Double = Math.Min(bdry.LeftSurface(tmp2).Y, bdry.RightSurface(BinaryResources.GetInt(1)).Y)
        Dim ExLength As Double = YL - YR 'Excavation Length
        Dim psl As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0) ' Hold the current soil data
        Call bdry.GetLeftRightWaterElev(ZwD, ZEnd, scrnB.RES.x) 'ZwD is a dummy variable here

        'Does an Excavation Exist on either side?
        tmp2 = bdry.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        YL = Math.Max(bdry.LeftSurface(tmp2).Y, bdry.RightSurface(BinaryResources.GetInt(1)).Y)
        YR = Math.Min(bdry.LeftSurface(tmp2).Y, bdry.RightSurface(BinaryResources.GetInt(1)).Y)
        ExLength = YL - YR 'Excavation Length

        ' When the surface difference is not above this resource threshold, the whole body is
        ' skipped and the function returns 0.
        If ExLength > BinaryResources.GetDouble(8) Then 'There is an Excavation in front of the Wall
            ' Iup records which side is lower: -1 when the left surface is higher, and a resource
            ' value when the left is lower.
            If bdry.LeftSurface(tmp2).Y > bdry.RightSurface(BinaryResources.GetInt(1)).Y Then 'Y Left > Y Right
                Iup = -1 ' No excavation On Left side

            ElseIf bdry.LeftSurface(tmp2).Y < bdry.RightSurface(BinaryResources.GetInt(1)).Y Then 'YL < YR
                Iup = BinaryResources.GetInt(0)
            End If
            ' Report lines are written only when showText is set; the excavation length is rounded
            ' and tagged with the unit text from Stressarr_R.Panel.
            If showText = True Then
                BrowserTxt.Add_SimpleText(TextDecoder.Decode("", 63602))
                BrowserTxt.Add_SimpleText(TextDecoder.Decode("", 59151) & bdry.Name)
                BrowserTxt.Add_SimpleEqual(TextDecoder.Decode("", 62069), TextDecoder.Decode("", 61638), CStr(Math.Round(ExLength, BinaryResources.GetInt(2))), Stressarr_R.Panel & TextDecoder.Decode("", 62988))
                BrowserTxt.Add_SimpleText(TextDecoder.Decode("", 57760))
            End If

            ' Without soil zones, each node takes coefficients from one spring set picked by Iup.
            ' With zones, the active and passive coefficients are added and scaled by a resource
            ' factor.
            If WallLinkSet.SoilZones.Count = 0 Then
                'This calculates the depth when adhesion terms equal zero
                For i = scrnB.RES.bb(bNum) To scrnB.NodeCount()
                    'the depth is computed here by the elevation of the top - the elevation of the node.
                    BottomLoc = scrnB.RES.EL(scrnB.RES.bb(bNum)) - scrnB.RES.EL(i)
                    ' The soil is sampled at the node's own elevation at the wall x, so the
                    ' stopping soil type is tested node by node.
                    Dim criticalElevation As Double = scrnB.RES.EL(i)
                    SoLa = UnitConversions.SoilAt_XYZ(bNum, scrnB.RES.x, criticalElevation, bdry, linkSet, WallLinkSet.Walls(wNum).MyWall, SoilsList, Strata, BinaryResources.GetInt(1) <> 0, WallLinkSet, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, proj.Slabs, proj, BinaryResources.GetDouble(8))

                    ' Nodes of any other soil type are appended to the arrays, and a node of this
                    ' type ends the scan; spring values are indexed by node i and by bNum, with c
                    ' going to frictionArr and e to cArr.
                    If SoLa.SoilType <> BinaryResources.GetInt(16) Then
                        IndexHolder = IndexHolder + BinaryResources.GetInt(0)
                        ReDim Preserve frictionArr(IndexHolder), cArr(IndexHolder), zArr(IndexHolder)

                        If Iup <= BinaryResources.GetInt(1) Then
                            frictionArr(IndexHolder) = scrnB.ActiveSpringsA(i).c(bNum)
                            cArr(IndexHolder) = scrnB.ActiveSpringsA(i).e(bNum)
                        Else
                            frictionArr(IndexHolder) = scrnB.PassiveSpringsA(i).c(bNum)
                            cArr(IndexHolder) = scrnB.PassiveSpringsA(i).e(bNum)
                        End If
                        zArr(IndexHolder) = scrnB.RES.EL(i)

                    Else
                        ' BottomLoc is exactly 0 at the starting node, because that node's
                        ' elevation is subtracted from itself. If the stopping soil is met where
                        ' BottomLoc equals this resource value and nothing has been recorded yet,
                        ' the function exits with its default result of 0.
                        If BottomLoc = BinaryResources.GetDouble(8) Then
                            If frictionArr Is Nothing Then
                                If showText = True Then
                                    BrowserTxt.Add_SimpleEqual(TextDecoder.Decode("", 62636), TextDecoder.Decode("", 57381), TextDecoder.Decode("", 63629), TextDecoder.Decode("", 63270))
                                End If
                                GoTo LBL_Return
                            End If
                        End If
                        ' Any other soil stop leaves BottomLoc at the depth of the node where the
                        ' stopping soil was met.
                        GoTo LBL_OverburdenSurcharge
                    End If

                    ' The scan also stops at the first node at or below the excavation depth; with
                    ' nodes every 0.5 and ExLength 3.2, it stops with BottomLoc 3.5.
                    If BottomLoc >= ExLength Then
                        GoTo LBL_OverburdenSurcharge
                    End If
                Next

            Else
                For i = scrnB.RES.bb(bNum) To scrnB.NodeCount()
                    'the depth is computed here by the elevation of the top - the elevation of the node.
                    BottomLoc = scrnB.RES.EL(scrnB.RES.bb(bNum)) - scrnB.RES.EL(i)

                    If Iup <= BinaryResources.GetInt(1) Then
                        SoLa = UnitConversions.SoilAt_XYZ(bNum, scrnB.RES.x, scrnB.RES.EL(i), bdry, linkSet, WallLinkSet.Walls(wNum).MyWall, SoilsList, Strata, BinaryResources.GetInt(1) <> 0, WallLinkSet, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, proj.Slabs, proj, BinaryResources.GetDouble(8))
                    Else
                        ' When Iup does not select the active side, the soil is read at the right
                        ' surface's x instead of the wall's x.
                        SoLa = UnitConversions.SoilAt_XYZ(bNum, bdry.RightSurface(BinaryResources.GetInt(1)).X, scrnB.RES.EL(i), bdry, linkSet, WallLinkSet.Walls(wNum).MyWall, SoilsList, Strata, BinaryResources.GetInt(1) <> 0, WallLinkSet, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, proj.Slabs, proj, BinaryResources.GetDouble(8))
                    End If
                    If SoLa.SoilType <> BinaryResources.GetInt(16) Then
                        IndexHolder = IndexHolder + BinaryResources.GetInt(0)
                        ReDim Preserve frictionArr(IndexHolder), cArr(IndexHolder), zArr(IndexHolder)
                        frictionArr(IndexHolder) = BinaryResources.GetDouble(17) * (scrnB.ActiveSpringsA(i).c(bNum) + scrnB.PassiveSpringsA(i).c(bNum))
                        cArr(IndexHolder) = BinaryResources.GetDouble(17) * (scrnB.ActiveSpringsA(i).e(bNum) + scrnB.PassiveSpringsA(i).e(bNum))
                    Else
                        If BottomLoc = BinaryResources.GetDouble(8) Then
                            If frictionArr Is Nothing Then
                                If showText = True Then
                                    BrowserTxt.Add_SimpleEqual(TextDecoder.Decode("", 62636), TextDecoder.Decode("", 57381), TextDecoder.Decode("", 63629), TextDecoder.Decode("", 63270))
                                End If
                                GoTo LBL_Return
                            End If
                        End If
                        GoTo LBL_OverburdenSurcharge
                    End If

                    If BottomLoc >= ExLength Then
                        GoTo LBL_OverburdenSurcharge
                    End If

                Next
            End If

' Reached in three ways: from a soil stop, from the depth test, or by running past NodeCount,
' which leaves BottomLoc at the last node's depth.
LBL_OverburdenSurcharge:

            Calculate_Dbase = BottomLoc

            ' The depth is extended only when the nodes ended above the excavation depth. The
            ' increment is the elevation gap between the last node and the node whose index is
            ' NodeCount minus a resource value; for example, elevations -7.5 and -8.0 give 0.5.
            If BottomLoc < ExLength Then
                If showText = True Then
                    BrowserTxt.Add_SimpleText(TextDecoder.Decode("", 61026))
                End If
                Dim incrmHold As Double = scrnB.RES.EL(scrnB.NodeCount() - BinaryResources.GetInt(0)) - scrnB.RES.EL(scrnB.NodeCount())
                incrmHold = Math.Round(incrmHold, BinaryResources.GetInt(16))
                While BottomLoc < ExLength
                    ' The increment does not change inside the loop, so this exit can only fire on
                    ' the first pass; the result is then the BottomLoc already assigned at the
                    ' label above.
                    If incrmHold <= BinaryResources.GetDouble(8) Then
                        GoTo LBL_Return
                    Else
                        BottomLoc = BottomLoc + incrmHold
                        ' Z is the probe elevation: the elevation of the node at a resource index,
                        ' lowered by ExLength and by the accumulated depth.
                        Z = scrnB.RES.EL(BinaryResources.GetInt(1)) - ExLength - BottomLoc
                        SoLa = UnitConversions.SoilAt_XYZ(bNum, scrnB.RES.x, Z, bdry, linkSet, WallLinkSet.Walls(wNum).MyWall, SoilsList, Strata, BinaryResources.GetInt(1) <> 0, WallLinkSet, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, proj.Slabs, proj, BinaryResources.GetDouble(8))

                        If SoLa.SoilType <> BinaryResources.GetInt(16) Then
                            IndexHolder = IndexHolder + BinaryResources.GetInt(0)
                            ReDim Preserve frictionArr(IndexHolder), cArr(IndexHolder), zArr(IndexHolder)

                            ' In this extension, frictionArr receives converted cohesion and cArr
                            ' receives the friction angle scaled by a ratio of two resource
                            ' constants. Unit systems matched by neither case leave the slot at
                            ' the 0 that ReDim Preserve gives new elements.
                            Select Case Stressarr_R.UnitSystem
                                Case BinaryResources.GetInt(0)
                                    frictionArr(IndexHolder) = SoLa.Cohesion / BinaryResources.GetDouble(86)
                                Case Is >= BinaryResources.GetInt(3)
                                    frictionArr(IndexHolder) = SoLa.Cohesion * Stressarr_R.Offset
                            End Select

                            cArr(IndexHolder) = SoLa.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            zArr(IndexHolder) = Z
                        Else
                            ' A stopping soil type jumps past the step-back, so the result is the
                            ' depth at which that soil was probed.
                            GoTo LBL_FrictionCapacity
                        End If

                    End If

                End While

                ' The loop leaves with BottomLoc at or past ExLength, so one increment is removed.
                ' With BottomLoc 2.0, ExLength 3.2 and increment 0.5, the loop reaches 3.5 and the
                ' result is 3.0.
                BottomLoc = BottomLoc - incrmHold

            End If

LBL_FrictionCapacity:
            ' Assigned again here because the jump from inside the loop lands on this label after
            ' the earlier assignment.
            Calculate_Dbase = BottomLoc

        End If

' All early exits land here, and the function returns whatever was last assigned to
' Calculate_Dbase, or 0 if nothing was.
LBL_Return:
    End Function

End Module
