Partial Module CalculationModule
    Partial Public Class CommandHandler

        ''' <summary>
        ''' Turns a parsed command into a gravity wall. Support codes are paired in order with the
        ''' command's numeric values, and the pairs then become the generator's arguments. Only
        ''' codes that take a value consume a number, and pairing stops once the values run out.
        ''' </summary>
        Public Sub HandleAddGravityWall(ByRef aDC As CountryLookup.ProjectModel, ByRef aCmd As VoiceCommands.ReasonData, ByRef aDS() As SummaryTableBuilder.DesignSection, ByRef cD As Integer, ByRef wD As Integer)
            '====================================================================================================================
            Dim aWallIndex As New List(Of VoiceCommands.ChoiceEntry)
            Dim MyLastIndex As Integer = aCmd.NumericValues.Count - 1
            Dim iW As Integer = -1
            For i As Integer = 0 To aCmd.SupportCodes.Count - 1
                ' Select Case does not fall through, so the empty cases for GetInt(3329)+1 and
                ' GetInt(894) match their codes and consume no number. Example: codes
                ' [GetInt(3329), GetInt(3329)+1, GetInt(42)] with values [2.5, 3] pair the first
                ' code with 2.5 and GetInt(42) with 3.
                Select Case aCmd.SupportCodes(i)
                    Case BinaryResources.GetInt(3329)
                        If iW < MyLastIndex Then
                            iW += 1
                            Dim anE As New VoiceCommands.ChoiceEntry With {.Id = aCmd.SupportCodes(i), .Weight = aCmd.NumericValues(iW)}
                            aWallIndex.Add(anE)
                        End If
                    Case BinaryResources.GetInt(3329) + 1
                    Case BinaryResources.GetInt(3329) + 2
                        If iW < MyLastIndex Then
                            iW += 1
                            Dim anE As New VoiceCommands.ChoiceEntry With {.Id = aCmd.SupportCodes(i), .Weight = aCmd.NumericValues(iW)}
                            aWallIndex.Add(anE)
                        End If
                    Case BinaryResources.GetInt(3329) + 3
                        If iW < MyLastIndex Then
                            iW += 1
                            Dim anE As New VoiceCommands.ChoiceEntry With {.Id = aCmd.SupportCodes(i), .Weight = aCmd.NumericValues(iW)}
                            aWallIndex.Add(anE)
                        End If
                    Case BinaryResources.GetInt(42)
                        If iW < MyLastIndex Then
                            iW += 1
                            Dim anE As New VoiceCommands.ChoiceEntry With {.Id = aCmd.SupportCodes(i), .Weight = aCmd.NumericValues(iW)}
                            aWallIndex.Add(anE)
                        End If
                    Case BinaryResources.GetInt(894)
                    Case BinaryResources.GetInt(1068)
                        If iW < MyLastIndex Then
                            iW += 1
                            Dim anE As New VoiceCommands.ChoiceEntry With {.Id = aCmd.SupportCodes(i), .Weight = aCmd.NumericValues(iW)}
                            aWallIndex.Add(anE)
                        End If
                End Select
            Next

            ' Stage, type and the GetInt(3329)+2 value start at -1. With no stage given the
            ' generator adds a stage, and with no type it builds a new wall type.
            Dim [iS] As Integer = -1
            Dim iD As Integer = -1
            Dim iM As Integer = -1
            Dim dX As Double = BinaryResources.GetDouble(3)
            Dim dY As Double = BinaryResources.GetDouble(9)
            ' lX records whether any recognised value was paired. Without one, nothing is
            ' generated.
            Dim lX As Boolean = False
            For Each anEntry As VoiceCommands.ChoiceEntry In aWallIndex
                Dim aIndex As Integer = anEntry.Id
                Select Case aIndex
                    Case BinaryResources.GetInt(3329)
                        lX = True
                        dX = anEntry.Weight
                    Case BinaryResources.GetInt(3329) + 1
                    Case BinaryResources.GetInt(3329) + 2
                        lX = True
                        iM = CInt(anEntry.Weight)
                    Case BinaryResources.GetInt(3329) + 3
                        lX = True
                        dY = anEntry.Weight
                    Case BinaryResources.GetInt(42)
                        lX = True
                        [iS] = CInt(anEntry.Weight)
                    Case BinaryResources.GetInt(1068)
                        lX = True
                        iD = CInt(anEntry.Weight)
                End Select
            Next

            ' Argument order matters: dY becomes the offset, iD the type, iM the height, dX the
            ' drop and GetDouble(3) the width.
            If lX Then
                Call ADD_GenerateGravityWallOnLeftAtTopSurface([iS], aDS(cD), dY, aDC, iD, iM, dX, BinaryResources.GetDouble(3))
            End If
        End Sub

        ''' <summary>
        ''' Inserts a gravity wall left of the current first wall, resting on the left ground of
        ''' stage iStage, then adds a stage whose left ground is the wall top minus the drop. A
        ''' negative iType builds a new wall type from the last defined one. Otherwise an existing
        ''' type is used, and its own height and base width replace the requested ones.
        ''' </summary>
        Public Shared Sub ADD_GenerateGravityWallOnLeftAtTopSurface(ByRef iStage As Integer, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef dOffset As Double, ByRef aDC As CountryLookup.ProjectModel, Optional ByRef iType As Integer = -1, Optional ByRef dHeight As Double = -8, Optional ByRef dDrop As Double = -2, Optional ByVal dWidth As Double = -1)
            '====================================================================================================================
            Dim iSt As Integer = iStage
            ' A negative stage index adds a stage and uses it, since GetNumberOfStages returns the
            ' last stage index.
            If iStage < 0 Then
                aDS.AddStage(aDC, "")
                iSt = aDS.GetNumberOfStages()
            End If
            Dim dB, dH, dD, dT As Double
            ' Default sizes depend on whether the unit system is 1. The optional height, drop and
            ' width replace them only when they exceed GetDouble(8).
            If aDS.ProjectInfo.UnitSystem = 1 Then
                dH = BinaryResources.GetDouble(93)
                dD = BinaryResources.GetDouble(11)
                dB = BinaryResources.GetDouble(92)
                dT = BinaryResources.GetDouble(11)
            Else
                dH = BinaryResources.GetDouble(101)
                dD = BinaryResources.GetDouble(17)
                dB = BinaryResources.GetDouble(11)
                dT = BinaryResources.GetDouble(111)
            End If
            If dHeight > BinaryResources.GetDouble(8) Then
                dH = dHeight
            End If
            If dDrop > BinaryResources.GetDouble(8) Then
                dD = dDrop
            End If
            If dWidth > BinaryResources.GetDouble(8) Then
                dB = dWidth
            End If
            Dim nT As Integer = aDC.WallDataItems.Count - 1
            Dim dX As Double = aDS.MyWall(0).X - dOffset
            Dim aWall As WallStressCalculator.WallData
            Dim aNew As WallStressCalculator.WallData
            ' A new type copies the last defined type and is then set up as a plain section with
            ' uniform thickness dT and no slopes. Its name suffix nT + 1 is the count of types
            ' before it is added.
            If iType < 0 Then
                aNew = New WallStressCalculator.WallData()
                WallStressCalculator.Copy_RT_Wall(aDC.WallDataItems(nT), aNew)
                aNew.Name = TextDecoder.Decode("", 57789) & CStr(nT + 1)
                aNew.Type = 0
                aNew.GeneralType = 0
                aNew.UseKey = False
                aNew.WallHeight = dH
                aNew.BaseWidth = dB
                aNew.Th = dT
                aNew.Tt = dT
                aNew.Ts = dT
                aNew.UseBackSlope = False
                aNew.UseFrontSlope = False
                ' Xs comes from the base width times a resource factor, minus dT, rounded to one
                ' decimal place.
                aNew.Xs = Math.Round(aNew.BaseWidth * BinaryResources.GetDouble(234) - dT, 1)
                aNew.SetAllReinforcement(CountryLookup.Rebars(BinaryResources.GetInt(16)), 1)
                aDC.WallDataItems.Add(aNew)
                nT = aDC.WallDataItems.Count - 1
            Else
                ' A type index beyond the list is clamped to the last type.
                nT = Math.Min(iType, nT)
            End If
            aWall = aDC.WallDataItems(nT)
            Dim dXs As Double = BinaryResources.GetDouble(8)
            ' Height, base width and Xs are read back from the chosen type, so for an existing
            ' type the dHeight and dWidth arguments have no effect.
            dH = aWall.WallHeight
            dB = aWall.BaseWidth
            dXs = aWall.Xs
            ' The insertion X starts at wall 0's X minus the offset, moves back by the base width
            ' and forward by Xs. Example: wall at 10, offset 2, base 3 and Xs 1 give 6.
            dX = dX - dB + dXs
            ' The surface level is read before InsertWallAtX, while Walls(0) is still the existing
            ' first wall. The code after the insert treats Walls(0) as the new wall.
            Dim dSurface As Double = aDS.Walls(0).Stages(iSt).GetSurfaceELleft()
            aDS.InsertWallAtX(dX, iSt, aDC)
            aDS.Walls(0).MyWall.HasBaseFooting = False
            ' Stages before iSt are marked inactive and stage iSt active, and later stages are not
            ' touched here.
            For j As Integer = 0 To iSt - 1
                aDS.Walls(0).Stages(j).IsActive = False
                aDS.Walls(0).Stages(j).WallMode = 0
            Next
            aDS.Walls(0).Stages(iSt).IsActive = True
            aDS.Walls(0).Stages(iSt).WallMode = 0
            aDS.Walls(0).MyWall.L = dH
            aDS.Walls(0).MyWall.UseRT_Wall = True
            aDS.Walls(0).MyWall.MyRT_WallIndex = nT
            ' The top sits dH above the left surface level that was read before the insert.
            aDS.Walls(0).MyWall.Top = dSurface + dH
            WallStressCalculator.Copy_RT_Wall(aWall, aDS.Walls(0).TieRods)
            WallStressCalculator.Set_RT_WallPath(aDS.Walls(0).TieRods, aDS.Walls(0).MyWall, aDS.ProjectInfo, aDC)
            aDS.AddStage(aDC, "")
            iSt = aDS.GetNumberOfStages()
            ' The added stage's left ground is surface plus height minus drop, rounded to
            ' GetInt(2) places. Example: surface 0, height 5 and drop 1 give 4.
            dSurface = Math.Round(dSurface + dH - dD, BinaryResources.GetInt(2))
            Call SetSurfaceLevelLeft(aDS, dSurface, iSt, aDC)
        End Sub

        ''' <summary>
        ''' Adds one support of the type the command names, at a spoken elevation or at a default
        ''' just above the lower ground beside the wall. It goes on wall pW, or on wall 1 when code
        ''' GetInt(829) is present. Types 0 to 4 go to tieback, strut, raker, floor slab and fixity,
        ''' and -1 or any other value adds nothing.
        ''' </summary>
        Public Sub HandleSupportAdd(ByRef aDC As CountryLookup.ProjectModel, ByRef aCmd As VoiceCommands.ReasonData, ByRef aDS() As SummaryTableBuilder.DesignSection, ByRef cD As Integer, ByRef wD As Integer, Optional ByVal bConstructTool As Boolean = True, Optional ByVal pW As Integer = 0, Optional ByVal rD As Integer = -1)
            '====================================================================================================================
            Dim sT As Integer = -1 'support type
            sT = aCmd.ReturnSupportType()
            If sT <> -1 Then
                Dim sL As Double
                Dim nW As Integer = pW
                If aCmd.SupportCodes.Contains(BinaryResources.GetInt(829)) Then nW = 1
                ' The wall index is clamped to the last wall index, so asking for wall 1 in a
                ' single-wall section uses wall 0.
                nW = Math.Min(nW, aDS(cD).GetNumberOfWalls())
                Dim bG As Boolean = True
                ' bG decides whether the elevation is a depth below the active wall top.
                ' GetInt(16) is checked last, so it wins when both codes are present.
                If aCmd.SupportCodes.Contains(BinaryResources.GetInt(17)) Then bG = False
                If aCmd.SupportCodes.Contains(BinaryResources.GetInt(16)) Then bG = True
                Dim dX As Double = BinaryResources.GetDouble(8)
                If aCmd.HasValidNumber() Then
                    sL = aCmd.ReturnFirstValidNumber()
                Else
                    sL = aDS(cD).MyWall(nW).Top - aDS(cD).MyWall(nW).L / BinaryResources.GetDouble(11)
                    dX = BinaryResources.GetDouble(11)
                    If aDS(cD).ProjectInfo.UnitSystem > 1 Then dX = BinaryResources.GetDouble(17)
                    ' Without a number, the elevation is the lower of stage wD's last left-surface
                    ' point and first right-surface point, raised by the unit-dependent dX. bG is
                    ' then cleared so this value counts as an absolute elevation.
                    sL = Math.Min(aDS(cD).Walls(nW).Stages(wD).LeftSurface(aDS(cD).Walls(nW).Stages(wD).LeftSurface.GetUpperBound(0)).Y, aDS(cD).Walls(nW).Stages(wD).RightSurface(0).Y)
                    sL += dX
                    bG = False
                End If

                Select Case sT
                    Case Is = 0
                        ' Only the tieback receives rD, which it uses as its end wall index.
                        Call AddTieback(aDC, aDS(cD), cD, wD, nW, sL, bG, bConstructTool, rD)
                    Case Is = 1
                        Call AddStrut(aDC, aDS(cD), cD, wD, nW, sL, bG, bConstructTool)
                    Case Is = 2
                        Call AddRaker(aDC, aDS(cD), cD, wD, nW, sL, bG, bConstructTool)
                    Case Is = 3
                        Call AddFloorSlab(aDC, aDS(cD), cD, wD, nW, sL, bG, bConstructTool)
                    Case Is = 4
                        Call AddFixity(aDC, aDS(cD), cD, wD, nW, sL, bG, bConstructTool)
                    Case Else
                        Exit Sub
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Turns a located elevation into an absolute one: with bG it is a depth below the active
        ''' wall top dYe, and a result above the wall's own top is also treated as a depth. Example:
        ''' wall top 10 and dYe 8; dYloc 2 with bG gives 6, while dYloc 12 without bG exceeds 10 and
        ''' gives -4.
        ''' </summary>
        Private Function SetSupportElevation(ByRef dYloc As Double, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef nW As Integer, ByRef wD As Integer, ByRef bG As Boolean) As Double
            '===============================================================================================================================
            'INPUTS
            'dYloc located elevation (usually the mouse click)
            'aDS design section under study
            'nW active wall index at start of support truss
            'bG if True, dYloc is measured down from the active wall top

            SetSupportElevation = dYloc
            ' A negative wall index is clamped to 0 for the wall-top lookup.
            Dim iWu As Integer = Math.Max(nW, 0)
            Dim dYe As Double = aDS.ReturnActiveWallTop(aDS.Walls(nW).MyWall, wD, iWu, True)
            If bG Then
                SetSupportElevation = dYe - dYloc
            End If
            If SetSupportElevation > aDS.MyWall(iWu).Top Then
                SetSupportElevation = dYe - dYloc
            End If
            Return SetSupportElevation
        End Function


        ''' <summary>
        ''' Builds a tieback on wall nW at the elevation from SetSupportElevation, with its head on
        ''' the wall face chosen by the driving side. The end is either projected at angle aD for
        ''' length dZ, or, when iW2 names another wall, placed on that wall.
        ''' </summary>
        Public Sub AddTieback(ByRef aDC As CountryLookup.ProjectModel, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef cD As Integer, ByRef wD As Integer, ByRef nW As Integer, ByRef dYloc As Double, Optional ByVal bG As Boolean = False, Optional ByVal bConstructTool As Boolean = False, Optional ByVal iW2 As Integer = -1)
            '===============================================================================================================================
            'iW2 The end is a different wall if iW2>=0 - else wall index is the same

            'Provide the elevation of the tieback head depending upon the wall index:
            Dim dY As Double = SetSupportElevation(dYloc, aDS, nW, wD, bG)
            Dim iWu As Integer = Math.Max(nW, 0)
            Dim aD As Double = BinaryResources.GetDouble(288)
            ' The default angle aD becomes GetDouble(90) minus aD when the driving side is
            ' positive.
            Dim driving_side As Integer = SoilSpringSetup.DrivingSideBasic(aDS, nW, wD)
            If driving_side > 0 Then
                aD = BinaryResources.GetDouble(90) - aD
            End If

            Dim dZ As Double = BinaryResources.GetDouble(87)
            If aDS.ProjectInfo.UnitSystem > 1 Then
                dZ = BinaryResources.GetDouble(377)
            End If
            ' t is passed on as tS. It is derived from dZ through two resource constants and
            ' rounded to a whole number.
            Dim t As Double = Math.Round(dZ * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), 0)
            Dim dXe As Double 'coordinate x of the tieback end
            Dim dYe As Double 'coordinate y of the tieback end
            Dim X As Double 'coordinate X of the tieback head
            Dim Y As Double = dY 'coordinate Y of the tieback head
            Dim iS2 As Integer = -1

            ' Driving side -1 puts the head at the start of stage 0's right surface, and side 1 at
            ' the wall's X. Any other value leaves X at zero.
            Select Case driving_side
                Case Is = -1
                    X = aDS.Walls(iWu).Stages(0).RightSurface(0).X
                Case Is = 1
                    X = aDS.MyWall(iWu).X
            End Select

            ' For a tie between two walls, the head moves to the last point of
            ' aDS.Stages(iWu).LeftSurface. The end goes at wall iW2's X plus its section's
            ' MyBarLength, at the same elevation, and t is reset.
            If iW2 >= 0 And iW2 <> iWu Then
                X = aDS.Stages(iWu).LeftSurface(aDS.Stages(iWu).LeftSurface.GetUpperBound(0)).X
                dXe = aDS.MyWall(iW2).X + aDS.GetWallSection(iW2, aDC).MyBarLength
                dYe = Y
                t = BinaryResources.GetDouble(8)
            Else
                ' Otherwise the end lies dZ from the head along aD. The angle is scaled by
                ' GetDouble(10) / GetDouble(90) before Cos and Sin.
                dXe = X - dZ * Math.Cos(aD * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                dYe = Y - dZ * Math.Sin(aD * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            End If

            ' iS2 is -1 here, so the tieback is not linked to a heel block. cD is passed both as
            ' the section index and as nS.
            Call AddNewTiebackWithForm(aDC, aDS.Supports2, X, Y, dXe, dYe, t, aDC.Slots(0), cD, iWu, iW2, wD, iS2, aDS, cD, bConstructTool)
        End Sub

        ''' <summary>
        ''' Adds the tieback, then, if bC is set, builds FRM_ModSupport on the last entry of
        ''' aDS.Supports2. pQ must therefore be that list for the index to point at the new support.
        ''' </summary>
        Public Sub AddNewTiebackWithForm(ByRef aDC As CountryLookup.ProjectModel, ByRef pQ As List(Of SoilReinforcement.Support), ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal tS As Double, ByVal [oR] As Calculations.Tieback, ByVal [iS] As Integer, ByRef nW1 As Integer, ByRef nW2 As Integer, ByRef wD As Integer, ByRef iS2 As Integer, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef nS As Integer, Optional ByVal bC As Boolean = False)
            '===============================================================================================================================
            AddNewTieback(pQ, dX1, dY1, dX2, dY2, tS, [iS], nW1, nW2, wD, iS2, aDS, aDC)
            If bC Then
                Dim aFrm As New HelixPile.FRM_ModSupport(aDS.Supports2.Count - 1, wD, nS, False)
            End If
        End Sub

        ''' <summary>
        ''' Appends a configured tieback to aQ. It assigns a unique tag and per-stage arrays, and
        ''' sets geometry from the head (dX1, dY1) and end (dX2, dY2). Lengths and stage activation
        ''' follow, and then coordinate and length rechecks across the section.
        ''' </summary>
        Public Sub AddNewTieback(ByRef aQ As List(Of SoilReinforcement.Support), ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal tS As Double, ByVal [iS] As Integer, ByRef nW1 As Integer, ByRef nW2 As Integer, ByRef wD As Integer, ByRef iS2 As Integer, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef aDC As CountryLookup.ProjectModel)
            '===============================================================================================================================
            'Declarations
            Dim iStage As Integer 'actual stage
            Dim iS0 As Integer 'new load index
            Dim dA As Double

            'Number of all stages of the drawing section
            Dim NumberOfStages As Integer = aDS.GetNumberOfStages()
            ' The tag counter is advanced before the tag is read.
            ' AdjustSupportTagAndCounterIfNotUnique may then change both if the section already
            ' holds that tag.
            aDS.CalculationOptions.SetNextTagSupport()

            'Set up a new location and data for a tieback / strut loading and type 
            aQ.Add(New SoilReinforcement.Support)
            iS0 = aQ.Count - 1
            'Now the number is verified, increment it (for the next time the procedure is called)
            aQ.Item(iS0).Tag = aDS.CalculationOptions.ReturnCurrentSupportTag()
            'Verify that the tag is unique
            aDS.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(aDS, aQ.Item(iS0).Tag)
            Call SoilReinforcement.Redim_Support_Nstages(aQ.Item(iS0), NumberOfStages, nW1)
            'Initialize data
            For iStage = 0 To NumberOfStages
                aQ.Item(iS0).LiveLoads(iStage) = BinaryResources.GetDouble(111)
            Next iStage
            aQ.Item(iS0).Elevation = dY1
            aQ.Item(iS0).BaseOffset = dX1
            aQ.Item(iS0).Type = 0
            aQ.Item(iS0).Index = 0

            ' The angle comes from the slope. When dX1 equals dX2 the Double division gives an
            ' infinite value (or NaN when both differences are zero) instead of an exception. Ends
            ' right of the head get GetDouble(90) added, and equal elevations are set directly to
            ' GetDouble(90) or GetDouble(8) depending on direction.
            dA = Math.Atan((dY1 - dY2) / (dX1 - dX2)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            If dX2 > dX1 Then dA += BinaryResources.GetDouble(90)
            If dY1 = dY2 Then
                If dX1 < dX2 Then
                    dA = BinaryResources.GetDouble(90)
                Else
                    dA = BinaryResources.GetDouble(8)
                End If
            End If
            aQ.Item(iS0).Angle = Math.Round(dA, BinaryResources.GetInt(3))
            If aDS.Geometry.UnitSystem = 1 Then
                aQ.Item(iS0).Spacing = BinaryResources.GetDouble(85)
            Else
                aQ.Item(iS0).Spacing = BinaryResources.GetDouble(43)
            End If
            ' dA is reused for a head-to-end separation built from both coordinate differences
            ' through resource exponents, and the free and fixed lengths below use it.
            dA = ((dX1 - dX2) ^ BinaryResources.GetDouble(11) + (dY1 - dY2) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)


            aQ.Item(iS0).Kx = BinaryResources.GetDouble(8)
            aQ.Item(iS0).Rfix = BinaryResources.GetDouble(87)
            aQ.Item(iS0).IsPermanent = False
            aQ.Item(iS0).WallIndex = nW1
            aQ.Item(iS0).WallIndexEnd = nW2
            ' Without an end wall, the separation is split into free and fixed parts by two
            ' resource factors. A tie between two different walls gets a fixed length of
            ' GetDouble(8) and a free length equal to the horizontal gap. If nW2 is at least zero
            ' and equals nW1, neither length is set.
            If aQ.Item(iS0).WallIndexEnd < 0 Then
                aQ.Item(iS0).Lfree = Math.Round(dA * BinaryResources.GetDouble(111), BinaryResources.GetInt(3))
                aQ.Item(iS0).Lfix = Math.Round(dA * BinaryResources.GetDouble(22), BinaryResources.GetInt(3))
            ElseIf nW1 <> nW2 Then
                aQ.Item(iS0).Lfix = BinaryResources.GetDouble(8)
                aQ.Item(iS0).Lfree = Math.Abs(dX2 - dX1)
            End If
            aQ.Item(iS0).WaleBeamIndex = -1
            aQ.Item(iS0).WaleBeamIndexEnd = -1
            ' The support is active from stage wD on, and end fixity is set across all stages.
            Call SummaryTableBuilder.ActivateSupportForStages(aQ.Item(iS0), True, False, wD, NumberOfStages, NumberOfStages)
            Call SummaryTableBuilder.SetSupportEndFix(aQ.Item(iS0), True, True, 0, NumberOfStages, NumberOfStages)


            ' Coordinates are rechecked against wall 0's stages, then the lengths of all supports,
            ' and then the drawings are refreshed.
            Call SummaryTableBuilder.Recheck_SupportCoord(aQ.Item(iS0), aDS.Walls(0).Stages, aDS, aDC) 'Called after adding an anchor.
            Call StageArrayUtils.Recheck_SupportLengths(aDS.Supports2, aDS.Walls(0).Stages, aDS.ProjectInfo, aDS, aDC)
            Call UpdateBitmapsNow(aDC.DesignSections, False, [iS])
            aQ.Item(iS0).IsConnectedToHeelBlock = False
            aQ.Item(iS0).HeelBlockConnectionIndex = -1
            ' The heel-block link is set after the rechecks, so they run with the support
            ' unlinked. A linked tieback has its fixed length set to GetDouble(8).
            If iS2 >= 0 Then
                aQ.Item(iS0).IsConnectedToHeelBlock = True
                aQ.Item(iS0).HeelBlockConnectionIndex = iS2
                aQ.Item(iS0).Lfix = BinaryResources.GetDouble(8)
            End If
        End Sub

        ''' <summary>
        ''' Places a horizontal strut at the SetSupportElevation level, with its head on wall 0 or 1
        ''' on the face chosen by the driving side. In a section with a right wall it spans wall 0
        ''' to wall 1, and its length is the gap between them; otherwise it reaches t from the head.
        ''' </summary>
        Public Sub AddStrut(ByRef aDC As CountryLookup.ProjectModel, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef [iS] As Integer, ByRef wD As Integer, ByRef iW As Integer, ByRef dYloc As Double, Optional ByVal bG As Boolean = False, Optional ByVal bConstructTool As Boolean = False)
            '===============================================================================================================================
            'Declarations to specify characteristic points of the end-supports
            Dim dX1 As Double
            Dim dY1 As Double
            Dim dX2 As Double
            Dim dY2 As Double
            Dim iW2 As Integer = -1
            Dim dYe As Double = SetSupportElevation(dYloc, aDS, iW, wD, bG)
            Dim iWu As Integer = Math.Max(iW, 0)
            Dim driving_side As Integer = SoilSpringSetup.DrivingSideBasic(aDS, iW, wD)
            Dim dZ As Double = BinaryResources.GetDouble(87)
            If aDS.ProjectInfo.UnitSystem > 1 Then
                dZ = BinaryResources.GetDouble(377)
            End If
            Dim t As Double = Math.Round(dZ * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), 0)

            ' Only wall indices 0 and 1 set dX1, so for any other wall it stays zero.
            Select Case iWu
                Case Is = 0

                    Select Case driving_side
                        Case Is = -1
                            dX1 = aDS.Walls(0).Stages(0).RightSurface(0).X
                        Case Is = 1
                            dX1 = aDS.Walls(0).MyWall.X
                    End Select

                Case Is = 1

                    Select Case driving_side
                        Case Is = -1
                            dX1 = aDS.Walls(1).Stages(0).RightSurface(0).X
                        Case Is = 1
                            dX1 = aDS.Walls(1).MyWall.X
                    End Select
            End Select


            ' With a right wall, the start wall is forced to 0 and the end wall to 1, even when
            ' the head was taken from wall 1.
            Select Case aDS.UseRightWall
                Case Is = True
                    iWu = 0 : iW2 = 1
                    t = aDS.Walls(1).MyWall.X - dX1
            End Select

            dY1 = dYe
            ' The end lies t from the head, against the driving side. Example: head 10, t 8 and
            ' side 1 give 2, while side -1 gives 18.
            dX2 = dX1 - driving_side * t
            dY2 = dY1
            ' [iS] is passed both as the section index and as nS for the form.
            Call AddNewStrutWithForm(aDC, aDS.Supports2, dX1, dY1, dX2, dY2, t, aDC.Corners(0), [iS], iWu, iW2, wD, aDS, [iS], bConstructTool)
        End Sub

        ''' <summary>
        ''' Adds the strut, then, if bC is set, builds the form on the last support in aDS.Supports2
        ''' and examines the links of section nS.
        ''' </summary>
        Public Sub AddNewStrutWithForm(ByRef aDC As CountryLookup.ProjectModel, ByRef pQ As List(Of SoilReinforcement.Support), ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal tS As Double, ByVal [oR] As StrutFunctions.StrutSection, ByVal [iS] As Integer, ByRef nW1 As Integer, ByRef nW2 As Integer, ByRef wD As Integer, ByRef aDS As SummaryTableBuilder.DesignSection, ByVal nS As Integer, Optional ByVal bC As Boolean = False)
            '===============================================================================================================================
            AddNewStrut(aDC, pQ, dX1, dY1, dX2, dY2, tS, [oR], [iS], nW1, nW2, wD, aDS)
            If bC Then
                Dim aFrm As New HelixPile.FRM_ModSupport(aDS.Supports2.Count - 1, wD, nS, False)
                Call SummaryTableBuilder.ExamineAllLinks(nS, aDC.DesignSections)
            End If
        End Sub

        ''' <summary>
        ''' Appends a strut to pQ. Stage count, unit system and wall positions come from
        ''' aDC.DesignSections([iS]), while tags come from aDS, so both must refer to the same
        ''' section.
        ''' </summary>
        Public Sub AddNewStrut(ByRef aDC As CountryLookup.ProjectModel, ByRef pQ As List(Of SoilReinforcement.Support), ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal tS As Double, ByVal [oR] As StrutFunctions.StrutSection, ByVal [iS] As Integer, ByRef nW1 As Integer, ByRef nW2 As Integer, ByRef wD As Integer, ByRef aDS As SummaryTableBuilder.DesignSection)
            '===============================================================================================================================
            'Declarations
            Dim iStage As Integer 'actual stage
            Dim iS0 As Integer 'new load index
            Dim dA As Double

            'Number of all stages of the drawing section
            Dim NumberOfStages As Integer = aDC.DesignSections([iS]).GetNumberOfStages()
            aDS.CalculationOptions.SetNextTagSupport()

            'Set up a new location and data for a tieback / strut loading and type 
            pQ.Add(New SoilReinforcement.Support)
            iS0 = pQ.Count - 1
            'Now the number is verified, increment it (for the next time the procedure is called)
            pQ.Item(iS0).Tag = aDS.CalculationOptions.ReturnCurrentSupportTag()
            'Verify that the tag is unique
            aDS.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(aDS, pQ.Item(iS0).Tag)

            Call SoilReinforcement.Redim_Support_Nstages(pQ.Item(iS0), NumberOfStages, nW1)

            'Initialize data
            For iStage = 0 To NumberOfStages
                pQ.Item(iS0).LiveLoads(iStage) = BinaryResources.GetDouble(111)
                pQ.Item(iS0).ThermalE(iStage) = BinaryResources.GetDouble(8)
                pQ.Item(iS0).Temperature(iStage) = BinaryResources.GetDouble(8)
            Next iStage
            pQ.Item(iS0).BetaTemp = BinaryResources.GetDouble(2)

            pQ.Item(iS0).Elevation = dY1
            pQ.Item(iS0).BaseOffset = dX1
            pQ.Item(iS0).Type = 1
            pQ.Item(iS0).Index = 0

            ' The angle depends only on direction: an end to the right gives GetDouble(90),
            ' otherwise GetDouble(8).
            If dX1 < dX2 Then
                dA = BinaryResources.GetDouble(90)
            Else
                dA = BinaryResources.GetDouble(8)
            End If
            pQ.Item(iS0).Angle = dA
            If aDC.DesignSections([iS]).Geometry.UnitSystem = 1 Then
                pQ.Item(iS0).Spacing = BinaryResources.GetDouble(85)
            Else
                pQ.Item(iS0).Spacing = BinaryResources.GetDouble(43)
            End If

            ' The free length is the horizontal gap, and the fixed length is GetDouble(8).
            dA = Math.Abs(dX1 - dX2)
            pQ.Item(iS0).Lfree = Math.Round(dA, BinaryResources.GetInt(3))
            pQ.Item(iS0).Lfix = BinaryResources.GetDouble(8)
            pQ.Item(iS0).Kx = BinaryResources.GetDouble(8)
            pQ.Item(iS0).Rfix = BinaryResources.GetDouble(87)
            pQ.Item(iS0).IsPermanent = False
            pQ.Item(iS0).WaleBeamIndex = -1
            pQ.Item(iS0).WaleBeamIndexEnd = -1
            ' WallIndex is not assigned directly in this method. nW1 is passed only to
            ' Redim_Support_Nstages.
            pQ.Item(iS0).WallIndexEnd = nW2

            Call SummaryTableBuilder.ActivateSupportForStages(pQ.Item(iS0), True, False, wD, NumberOfStages, NumberOfStages)
            Call SummaryTableBuilder.SetSupportEndFix(pQ.Item(iS0), True, True, 0, NumberOfStages, NumberOfStages)

            ' For a strut between walls, the base offset moves to the start wall's X plus its
            ' section's MyBarLength, and the free length runs from there to the end wall's X. The
            ' indices are then swapped so WallIndex holds the smaller one, after Lfree was
            ' computed in the original order.
            If pQ.Item(iS0).WallIndexEnd >= 0 Then
                pQ.Item(iS0).Angle = BinaryResources.GetDouble(90)
                pQ.Item(iS0).BaseOffset = aDC.DesignSections([iS]).MyWall(pQ.Item(iS0).WallIndex).X + aDC.DesignSections([iS]).GetWallSection(pQ.Item(iS0).WallIndex, aDC).MyBarLength
                pQ.Item(iS0).Lfree = Math.Round(aDC.DesignSections([iS]).MyWall(pQ.Item(iS0).WallIndexEnd).X - pQ.Item(iS0).BaseOffset, BinaryResources.GetInt(2))
                If pQ.Item(iS0).WallIndex > pQ.Item(iS0).WallIndexEnd Then Call GeometryHelpers.SwapValues(pQ.Item(iS0).WallIndexEnd, pQ.Item(iS0).WallIndex)
            End If

            Call UpdateBitmapsNow(aDC.DesignSections, False, [iS])
        End Sub

        ''' <summary>
        ''' Places a raker at the SetSupportElevation level on wall iW, with its head on the face
        ''' chosen by the driving side. Its other end is projected along angle aD for length t, not
        ''' dZ. The form is built only when bConstructTool is set.
        ''' </summary>
        Public Sub AddRaker(ByRef aDC As CountryLookup.ProjectModel, ByRef aDS As SummaryTableBuilder.DesignSection, ByRef [iS] As Integer, ByRef wD As Integer, ByRef iW As Integer, ByRef dYloc As Double, Optional ByVal bG As Boolean = False, Optional ByVal bConstructTool As Boolean = False)
            '===============================================================================================================================
            'Declarations to specify characteristic points of the end-supports
            Dim dYe As Double = SetSupportElevation(dYloc, aDS, iW, wD, bG)
            Dim iWu As Integer = Math.Max(iW, 0)
            Dim aD As Double = BinaryResources.GetDouble(91)
            Dim driving_side As Integer = SoilSpringSetup.DrivingSideBasic(aDS, iW, wD)
            ' The default angle becomes GetDouble(90) minus aD when the driving side is positive,
            ' as for tiebacks.
            If driving_side > 0 Then
                aD = BinaryResources.GetDouble(90) - aD
            End If
            Dim dZ As Double = BinaryResources.GetDouble(87)
            If aDS.ProjectInfo.UnitSystem > 1 Then
                dZ = BinaryResources.GetDouble(377)
            End If
            Dim t As Double = Math.Round(dZ * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), 0)
            Dim d_W1 As Double
            Dim d_D1 As Double = dYe
            Dim d_W0 As Double
            Dim d_D0 As Double

            ' The head X is set only for wall 0 or 1, and this choice uses iW rather than the
            ' clamped iWu.
            Select Case iW
                Case Is = 0

                    Select Case driving_side
                        Case Is = -1
                            d_W1 = aDS.Walls(0).Stages(0).RightSurface(0).X
                        Case Is = 1
                            d_W1 = aDS.Walls(0).MyWall.X
                    End Select

                Case Is = 1

                    Select Case driving_side
                        Case Is = -1
                            d_W1 = aDS.Walls(1).Stages(0).RightSurface(0).X
                        Case Is = 1
                            d_W1 = aDS.Walls(1).MyWall.X
                    End Select
            End Select
            d_W0 = d_W1 - t * Math.Cos(aD * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            d_D0 = d_D1 - t * Math.Sin(aD * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' The raker is added to Supports2 with no end wall (-1), and the clamped wall index
            ' goes in as rD.
            Call AddNewRaker(aDC, aDS.Supports2, d_W1, d_D1, d_W0, d_D0, t, aDC.Corners(0), [iS], iWu, wD, aDS, -1)
            If bConstructTool Then
                Dim aFrm As New HelixPile.FRM_ModSupport(aDS.Supports2.Count - 1, wD, [iS], False)
            End If
        End Sub

        ''' <summary>
        ''' rD goes to AddNewRaker as the wall index and iW2 as the end wall. If bC is set, the form
        ''' is built on the last support in aDS.Supports2 and the links of section [iS] are
        ''' examined.
        ''' </summary>
        Public Sub AddNewRakerWithForm(ByRef aDC As CountryLookup.ProjectModel, ByRef pQ As List(Of SoilReinforcement.Support), ByVal dX1 As Double, ByVal dY1 As Double, ByVal dX2 As Double, ByVal dY2 As Double, ByVal tS As Double, ByVal [oR] As StrutFunctions.StrutSection, ByVal [iS] As Integer, ByVal rD As Integer, ByRef wD As Integer, ByRef aDS As SummaryTableBuilder.DesignSection, Optional ByVal iW2 As Integer = -1, Optional ByVal bC As Boolean = False)
            '===============================================================================================================================
            AddNewRaker(aDC, pQ, dX1, dY1, dX2, dY2, tS, [oR], [iS], rD, wD, aDS, iW2)
            If bC Then
                Dim aFrm As New HelixPile.FRM_ModSupport(aDS.Supports2.Count - 1, wD, [iS], False)
                Call SummaryTableBuilder.ExamineAllLinks([iS], aDC.DesignSections)
            End If
        End Sub


    End Class
End Module
