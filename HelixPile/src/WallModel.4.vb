Partial Friend Module WallModel

    Partial Public Class WallSegment
        ' Closing tag of the segment's DX item list, as ToString writes it after GetSegmentDxAsXMLstring
        Private Const End_String As String = "</ItemList>"

        '_Internal_Only_

#Region "    THIS IS THE MASTER COPY OF UPDATE PROCESSES AND IS TO BE COPIED WITH EVERY UNIT CHANGE IN ALL PROJECTS -- IMPORATANT"

        ''' <summary>
        ''' Reads one segment's fields from textstr, starting at ptr, in the order they were
        ''' written. It leaves ptr just past the segment so the caller can keep reading the same
        ''' string. Fields added in later formats are read only when S_objversion reaches the
        ''' version thresholds held in BinaryResources. Older strings get the defaults set in the
        ''' Else branches.
        ''' </summary>
        Public Sub StringToWallSegment(ByRef textstr As String, ByRef ptr As Integer, ByRef writespecial As String, ByRef S_objversion As Double, ByRef TEMPLATE_DX As CountryLookup.ProjectModel)
            Dim I As Integer
            Dim N As Integer
            ' Each field runs from ptr up to the next writespecial. If no separator follows,
            ' IndexOf returns -1, the Substring length goes negative and the call throws
            ' ArgumentOutOfRangeException.
            Dim textread As String = textstr.Substring(ptr, textstr.IndexOf(writespecial, ptr) - ptr)
            'read      :       12.6154E-2m #SPL#
            Me.Name = textread
            ' The +1 steps over the separator, so this stepping assumes writespecial is a single
            ' character.
            ptr = ptr + textread.Length + 1
            N = textstr.IndexOf(writespecial, ptr)

            textread = textstr.Substring(ptr, N - ptr)
            'read      :       12.6154E-2m #SPL#
            Length1 = textread
            ptr = ptr + textread.Length + 1
            N = textstr.IndexOf(writespecial, ptr)

            ' The node indices and the two lengths are assigned straight from the text and
            ' converted implicitly, so a token that is not numeric throws here.
            textread = textstr.Substring(ptr, N - ptr)
            'read      :       12.6154E-2m #SPL#
            Length2 = textread
            ptr = ptr + textread.Length + 1
            N = textstr.IndexOf(writespecial, ptr)

            textread = textstr.Substring(ptr, N - ptr)
            'read      :       12.6154E-2m #SPL#
            StartPT.NodeIndex = textread
            ptr = ptr + textread.Length + 1
            N = textstr.IndexOf(writespecial, ptr)

            textread = textstr.Substring(ptr, N - ptr)
            'read      :       12.6154E-2m #SPL#
            EndPT.NodeIndex = textread
            ptr = ptr + textread.Length + 1
            ' The toe type ends at a dash rather than at writespecial.
            N = textstr.IndexOf("-", ptr)

            textread = textstr.Substring(ptr, N - ptr)
            'read      :       12.6154E-2m #SPL#
            ToeType = textread
            ' The +3 skips the dash and the two characters after it before the versioned fields
            ' begin.
            ptr = ptr + textread.Length + 3

            ' Every versioned read below goes through GetTextToCharNew with the same ByRef ptr.
            ' Successive calls read successive fields, so these reads depend on the helper moving
            ' ptr past each terminator.
            If S_objversion >= BinaryResources.GetDouble(411) Then
                UseCustomDS = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                WallIndex = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ' The last field of each versioned group ends at the character built from resource
                ' integer 24 instead of writespecial.
                DSindex = UnitConversions.GetTextToCharNew(textstr, ptr, ChrW(BinaryResources.GetInt(24)))
            Else
                UseCustomDS = False
                WallIndex = 0
                DSindex = 0
            End If
            ' This is reset on every load, whatever the version, because no field in the string
            ' carries it.
            UseIndividualElements = False

            ' For older strings Tag is not touched, so the segment keeps whatever tag it already
            ' had.
            If S_objversion >= BinaryResources.GetDouble(438) Then
                Me.Tag = UnitConversions.GetTextToCharNew(textstr, ptr, ChrW(BinaryResources.GetInt(24)))
            End If

            ' The list is cleared for every version, so an old string leaves the segment with no
            ' bracing lines at all.
            BracingLines.Clear()
            If S_objversion >= BinaryResources.GetDouble(439) Then
                I = UnitConversions.GetTextToCharNew(textstr, ptr, ChrW(BinaryResources.GetInt(24)))
                If I >= 0 Then
                    For N = 0 To I
                        Dim prpt As New BracingModel.BracingLine
                        ' Each BracingLine parses its own fields and advances the shared ptr. The
                        ' next line therefore starts where this one stopped.
                        prpt.FromString(textstr, S_objversion, writespecial, ptr)
                        BracingLines.Add(prpt)
                    Next N
                End If
            End If

            ' These six arch settings are read in a fixed order. Their write side must keep the
            ' same order and the same terminators.
            If S_objversion >= BinaryResources.GetDouble(440) Then
                ArchMode = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ConsiderArchOnStart = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ArchPercentAtCenter = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ArchPercentAtCorner = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ArchUser_aByH = UnitConversions.GetTextToCharNew(textstr, ptr, writespecial)
                ConsiderArchOnEnd = UnitConversions.GetTextToCharNew(textstr, ptr, ChrW(BinaryResources.GetInt(24)))
            End If

            ' The DX item list is stored as XML at the tail of the segment.
            If S_objversion >= BinaryResources.GetDouble(441) Then
                textread = UnitConversions.GetTextToCharNew(textstr, ptr, ChrW(BinaryResources.GetInt(24)))
                ' The XML taken is everything from ptr up to the start of the closing tag. The
                ' closing tag itself is not passed to UpdateSegmentDxFromXMLstring.
                N = textstr.IndexOf(End_String, ptr)
                textread = textstr.Substring(ptr, N - ptr)
                Me.UpdateSegmentDxFromXMLstring(textread, False, TEMPLATE_DX)

                ' ptr is measured from N, the start of End_String, plus a resource offset, not
                ' from the end of the text read.
                ptr = N + BinaryResources.GetInt(25)
            End If

        End Sub

        ''' <summary>
        ''' Converts the segment's lengths in place by multiplying them by the factor U.L. The
        ''' conversion then reaches the bracing line nodes, cuts and area loads, each through their
        ''' own ModifyUnits helpers.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef doround As Boolean)
            Length1 *= U.L
            Length2 *= U.L
            ' With doround, lengths are rounded to U.h decimals. For example, 3.2808 times 0.3048
            ' gives 0.99998784, which rounds to 1.0 when U.h is 3.
            If doround Then
                Length1 = Math.Round(Length1, U.h)
                Length2 = Math.Round(Length2, U.h)
            End If
            ' Both the analysis nodes and the drawing nodes of each bracing line are converted, so
            ' the two sets stay in the same units.
            For Each brl As BracingModel.BracingLine In BracingLines
                CountryLookup.NodeList_ModifyUnits(brl.Nodes, U, doround)
                CountryLookup.NodeList_ModifyUnits(brl.DrawNodes, U, doround)
            Next
            ' Cuts and MyAreaLoads may be Nothing, and they are then skipped rather than created.
            If Cuts IsNot Nothing Then
                For Each cut As TunnelData.LiningSegment In Cuts
                    cut.ModifyUnits(U, doround)
                Next
            End If
            If MyAreaLoads IsNot Nothing Then
                For Each aload As WallAreaLoadModule.WallAreaLoadItem In MyAreaLoads
                    aload.ModifyUnits(U, doround)
                Next
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Builds a new WallSegment from this one and hands it back through the ByRef SEG2.
        ''' Whatever object the caller passed in is replaced, not filled in.
        ''' </summary>
        Public Sub Copy(ByRef SEG2 As WallSegment, keepTag As Boolean, newTag As String, ByRef P3 As CountryLookup.ProjectModel, Optional DoNotSetTagForBraceLines As Boolean = True)
            ' Concatenating with "" turns a Nothing tag into an empty string before it reaches the
            ' constructor.
            SEG2 = New WallSegment(Tag & "")
            ' keepTag decides whether the copy shares this segment's tag or takes newTag instead.
            If keepTag Then
                SEG2.Tag = Tag
            Else
                SEG2.Tag = newTag
            End If
            SEG2.Length1 = Length1
            SEG2.Length2 = Length2
            ' The end points are assigned from clone() rather than by assigning the original point
            ' objects.
            SEG2.StartPT = StartPT.clone()
            SEG2.EndPT = EndPT.clone()
            SEG2.Name = Name
            SEG2.ToeType = ToeType
            SEG2.DSindex = DSindex
            SEG2.UseCustomDS = UseCustomDS
            SEG2.WallIndex = WallIndex
            SEG2.ArchMode = ArchMode
            SEG2.ConsiderArchOnStart = ConsiderArchOnStart
            SEG2.ConsiderArchOnEnd = ConsiderArchOnEnd
            SEG2.ArchPercentAtCenter = ArchPercentAtCenter
            SEG2.ArchPercentAtCorner = ArchPercentAtCorner
            SEG2.ArchUser_aByH = ArchUser_aByH
            SEG2.LinkedDSpassWorstLoad = LinkedDSpassWorstLoad
            SEG2.DoNotLinkToDesignSection = DoNotLinkToDesignSection
            SEG2.WallSectionTag = WallSectionTag
            SEG2.FEM_MODEL_APPROACH = FEM_MODEL_APPROACH
            ' The copy's list is emptied first, so only this segment's bracing lines end up on it.
            SEG2.BracingLines.Clear()
            If BracingLines.Count > 0 Then
                For i As Integer = 0 To BracingLines.Count - 1
                    Dim brl As New BracingModel.BracingLine
                    ' Each line is copied into a fresh BracingLine and then registered through
                    ' AddBracingLine with P3. This lets DoNotSetTagForBraceLines decide how the
                    ' copy's brace lines are tagged.
                    BracingLines(i).CopyTo(brl, False)
                    SEG2.AddBracingLine(P3, brl, DoNotSetTagForBraceLines)
                Next
            End If
            SEG2.AllignWithNodes = AllignWithNodes
            SEG2.UseCustomElevationStart = UseCustomElevationStart
            SEG2.StartElevation = StartElevation
            SEG2.EndElevation = EndElevation
            SEG2.OverrideInterface = OverrideInterface
            SEG2.UserInterface = UserInterface
            SEG2.StartConnection.TYPE = ConnectionStartFixityType()
            SEG2.EndConnection.TYPE = ConnectionEndFixityType()
            ' The list fields go through each type's CloneList helper rather than being assigned
            ' directly.
            SEG2.SEGS = WallSegment2.CloneList(SEGS)
            SEG2.MyAreaLoads = WallAreaLoadModule.WallAreaLoadItem.CloneList(MyAreaLoads)
            SEG2.Cuts = TunnelData.LiningSegment.CloneList(Cuts)
            SEG2.EndConnection = Me.EndConnection.clone()
            SEG2.StartConnection = Me.StartConnection.clone()
            SEG2.IgnoreLagging = IgnoreLagging
        End Sub

        ''' <summary>
        ''' Draws the segment in plan. The segment's DX setting chooses between the single-section
        ''' drawing and the per-item drawing.
        ''' </summary>
        Public Sub DrawPlan(ByRef gr As System.Drawing.Graphics, ByRef WallData As WallDesign.Wall, ByRef WallPlanPoints As List(Of NodeTools.Node), ByRef TempPoint As List(Of GeometryHelpers.NodeWithLayers), ByRef mapper As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef StartY As Integer, ByRef StartX As Integer, ByRef PlotLeft As Double, ByRef PlotTop As Double, ByRef PlotScale As Double, ByRef ModelScale As Double, ByRef SideOffset As Double, ByRef PRINTout As Boolean, ByRef PRINTing As Boolean, ByRef notFirstPrint As Boolean, ByRef ExcavationPlanPath As System.Drawing.Drawing2D.GraphicsPath, ByRef ExcavationPlanPath_Var2 As System.Drawing.Drawing2D.GraphicsPath, ByRef EndDetectingNodes As Integer, ByRef tDX As CountryLookup.ProjectModel)
            ' Any exception from GetSegmentDx or DrawPlan_FromItems falls through to the Catch,
            ' which redraws with DrawPlan_BASE. DrawPlan_BASE catches its own errors, so a failure
            ' there does not reach this Catch.
            Try
                If Me.GetSegmentDx(tDX).useSingleSection = True Then
                    Me.DrawPlan_BASE(gr, WallData, WallPlanPoints, TempPoint, mapper, info, StartY, StartX, PlotLeft, PlotTop, PlotScale, ModelScale, SideOffset, PRINTout, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, tDX)
                Else
                    Me.DrawPlan_FromItems(gr, WallPlanPoints, TempPoint, mapper, info, StartY, StartX, PlotLeft, PlotTop, PlotScale, ModelScale, SideOffset, PRINTout, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, EndDetectingNodes, tDX)
                End If
            Catch ex As Exception
                'in case of error, draw using the old method
                Me.DrawPlan_BASE(gr, WallData, WallPlanPoints, TempPoint, mapper, info, StartY, StartX, PlotLeft, PlotTop, PlotScale, ModelScale, SideOffset, PRINTout, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, tDX)
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Draws the segment as a row of wall pieces spaced along the line from its start node to
        ''' its end node. For WallType 0 it then adds lagging between the pieces. Any exception,
        ''' including the deliberate one for a zero-length segment, ends drawing silently.
        ''' </summary>
        Public Sub DrawPlan_BASE(ByRef gr As System.Drawing.Graphics, ByRef WallData As WallDesign.Wall, ByRef WallPlanPoints As List(Of NodeTools.Node), ByRef TempPoint As List(Of GeometryHelpers.NodeWithLayers), ByRef mapper As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef StartY As Integer, ByRef StartX As Integer, ByRef PlotLeft As Double, ByRef PlotTop As Double, ByRef PlotScale As Double, ByRef ModelScale As Double, ByRef SideOffset As Double, ByRef PRINTout As Boolean, ByRef PRINTing As Boolean, ByRef notFirstPrint As Boolean, ByRef ExcavationPlanPath As System.Drawing.Drawing2D.GraphicsPath, ByRef ExcavationPlanPath_Var2 As System.Drawing.Drawing2D.GraphicsPath, ByRef T_secDX As CountryLookup.ProjectModel)
            Dim pileStartOffset As Double
            Dim LagThick As Double
            Dim LagConcN As Double
            Dim EmptyPileSize As Double
            Dim Angle As Double 'wall angle for the associated member
            Dim theta As Double
            Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
            Dim XX0 As Integer, YY0 As Integer
            Dim i As Integer
            Dim L As Double
            Dim nRECTS As Integer
            Dim prPile As Double
            Dim prevalentColor As Color = Nothing

            Try
                ' IsVar1 and IsVar2 choose, for each end separately, whether the node comes from
                ' TempPoint or from WallPlanPoints. Both lists are indexed by StartNodeId and
                ' EndNodeId.
                If Me.IsVar1 = False Then
                    X1 = WallPlanPoints(StartNodeId()).X
                    Y1 = WallPlanPoints(StartNodeId()).Y
                Else
                    X1 = TempPoint(StartNodeId()).X
                    Y1 = TempPoint(StartNodeId()).Y
                End If

                If Me.IsVar2 = False Then
                    X2 = WallPlanPoints(EndNodeId()).X
                    Y2 = WallPlanPoints(EndNodeId()).Y
                Else
                    X2 = TempPoint(EndNodeId()).X
                    Y2 = TempPoint(EndNodeId()).Y
                End If

                ' A segment whose ends coincide has no direction, so it is abandoned here and
                ' nothing is drawn.
                If X1 = X2 And Y1 = Y2 Then
                    Throw New Exception
                End If

                ' L is the plan length in model units. The piece pitch prPile starts as the wall
                ' spacing S and may be replaced per wall type below.
                L = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
                prPile = WallData.S

                'defines the angle of the projected length CRITICAL 27OCt2015
                theta = GeometryHelpers.FindAnglefromX(X2, Y2, X1, Y1)
                ' theta is treated as radians and turned into degrees, then rotated by 270. A
                ' segment along +X has theta 0 and gives Angle 270.
                Angle = theta * 180 / Math.PI + 270

                Dim QuantityNo As Double 'number of segmented walls
                Dim Lc As Double
                Dim netTL As Double
                Dim AngleRad As Double
                Dim xs As Double, ys As Double
                Dim XX1 As Double

                ' This sets the pitch and the distance of the first piece from the start node.
                ' Types 1, 11 and 12 use a scaled sheet width or length as both the pitch and the
                ' start offset. Type 2 halves the pitch. Type 3, and type 4 within a two-value
                ' class range, start half a spacing in.
                Select Case WallData.WallType
                    Case 0
                        pileStartOffset = 0
                    Case 1, 11
                        prPile = WallData.Sheet.FlangeWidth * ModelScale / PlotScale
                        pileStartOffset = prPile
                    Case 2
                        prPile = WallData.S / 2
                        pileStartOffset = 0
                    Case 3
                        pileStartOffset = WallData.S / 2
                    Case 4
                        pileStartOffset = 0
                        Select Case WallData.WallTypeClassIndex
                            Case BinaryResources.GetInt(75) To BinaryResources.GetInt(75) + 1
                                pileStartOffset = WallData.S / 2
                        End Select
                    Case 5
                        pileStartOffset = 0
                    Case 12
                        prPile = WallData.CorrugatedSheet.Length * ModelScale / PlotScale
                        pileStartOffset = prPile
                End Select

                ' CInt rounds half to even, while QuantityNo keeps the exact fractional count. For
                ' L = 10 and prPile = 0.8 this gives 12 and 12.5. A zero pitch makes CInt
                ' overflow, which the Catch absorbs.
                nRECTS = CInt(L / prPile)
                QuantityNo = L / prPile

                Select Case WallData.WallType
                    Case 0
                        ' For type 0 the pitch is stretched so that a whole number of pieces fits
                        ' exactly. With L = 10 and 12 pieces the pitch becomes about 0.833.
                        prPile = L / nRECTS
                        QuantityNo = L / prPile
                    Case 1, BinaryResources.GetInt(22) To BinaryResources.GetInt(22) + 1
                        ' These types use one piece fewer than the length allows.
                        nRECTS = CInt(L / prPile - 1)
                        QuantityNo = L / prPile - 1
                    Case 3
                        ' The count is taken from the length left after the start offset and is
                        ' kept at 0 or more. A filler pile triples the count and halves the pitch.
                        nRECTS = CInt(Math.Max((L - pileStartOffset) / prPile, 0))
                        If WallData.HasFillerPile Then
                            nRECTS = nRECTS * 3
                            prPile *= 0.5
                        End If
                    Case 4
                        Select Case WallData.WallTypeClassIndex
                            Case BinaryResources.GetInt(75) To BinaryResources.GetInt(75) + 1
                                nRECTS = nRECTS - 1
                                nRECTS = Math.Max(nRECTS, 0)
                        End Select
                End Select

                ' If the rounded fractional count still exceeds the integer count, one more piece
                ' is added. In the example of 12.5 against 12 the count becomes 13. Type 2 and the
                ' type equal to resource integer 15 are excluded.
                If WallData.WallType <> BinaryResources.GetInt(15) And WallData.WallType <> 2 AndAlso Math.Round(QuantityNo, 2) > nRECTS Then nRECTS = nRECTS + 1

                ' The hit-test path for the segment is set up with a width of twice the side
                ' offset.
                SetDetectionPath(X1, Y1, X2, Y2, theta, SideOffset * 2, mapper, PlotLeft, PlotTop)

                ' The loop runs 0 To nRECTS inclusive, so nRECTS + 1 pieces are drawn. Each piece
                ' sits i * prPile + pileStartOffset along the wall and SideOffset across it. Y is
                ' flipped against mapper.Ymax because screen Y grows downward.
                For i = 0 To nRECTS
                    'plot for the secant piles
                    XX0 = CInt(PlotLeft + mapper.XScale * (X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset) * Math.Cos(theta) - mapper.Xmin))
                    YY0 = CInt(PlotTop + mapper.YScale * (mapper.Ymax - Y1 - (i * prPile + pileStartOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta)))

                    Select Case WallData.WallType
                        Case 3
                            ' The extra empty piles are handled only on iterations where PRINTout
                            ' is False. They are drawn as copies shifted by MultOffset either way
                            ' along the wall.
                            If WallData.Secant_MultipleEmptyPiles And WallData.Secant_NemptyPiles > 1 Then
                                If Not PRINTout Then
                                    Dim MultOffset As Double = WallDesign.SecantWall_MultiplePilesOffset(WallData, 0.5 * prPile, EmptyPileSize)
                                    Select Case WallData.Secant_NemptyPiles
                                        Case 3
                                            XX0 = CInt(PlotLeft + mapper.XScale * (X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset - MultOffset) * Math.Cos(theta) - mapper.Xmin))
                                            YY0 = CInt(PlotTop + mapper.YScale * (mapper.Ymax - Y1 - (i * prPile + pileStartOffset - MultOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta)))
                                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                            XX0 = CInt(PlotLeft + mapper.XScale * (X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset + MultOffset) * Math.Cos(theta) - mapper.Xmin))
                                            YY0 = CInt(PlotTop + mapper.YScale * (mapper.Ymax - Y1 - (i * prPile + pileStartOffset + MultOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta)))
                                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                        Case 2
                                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                            XX0 = CInt(PlotLeft + mapper.XScale * (X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset - MultOffset) * Math.Cos(theta) - mapper.Xmin))
                                            YY0 = CInt(PlotTop + mapper.YScale * (mapper.Ymax - Y1 - (i * prPile + pileStartOffset - MultOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta)))
                                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                            XX0 = CInt(PlotLeft + mapper.XScale * (X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset + MultOffset) * Math.Cos(theta) - mapper.Xmin))
                                            YY0 = CInt(PlotTop + mapper.YScale * (mapper.Ymax - Y1 - (i * prPile + pileStartOffset + MultOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta)))
                                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                    End Select
                                Else
                                    PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                                End If
                            Else
                                PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                            End If
                        Case 2
                            ' A filler pile is moved sideways by PileOffset in pixels, on
                            ' alternate iterations only. XScale is used for both axes here.
                            If WallData.HasFillerPile And PRINTout = False Then
                                Dim PileShift As Double = WallData.PileOffset * mapper.XScale
                                XX0 = CInt(XX0 + -PileShift * Math.Sin(theta))
                                YY0 = CInt(YY0 + -PileShift * Math.Cos(theta))
                                PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                            Else
                                PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                            End If
                        Case Else
                            PlanDrawing.PlanRenderer.DrawPlan_WallSingle(gr, WallData, Angle, XX0, YY0, PRINTout, ModelScale, PlotScale, prevalentColor, PRINTing, notFirstPrint, ExcavationPlanPath, ExcavationPlanPath_Var2, T_secDX, mapper)
                    End Select
                    ' PRINTout flips after every piece, so successive pieces alternate between the
                    ' two drawing styles. Because the flag is ByRef, the caller sees it flipped
                    ' once per piece drawn.
                    If Not PRINTout Then
                        PRINTout = True
                    Else
                        PRINTout = False
                    End If
                Next i

                netTL = pileStartOffset
                ' Lagging is drawn only for WallType 0, in the gaps between the pieces drawn
                ' above.
                If WallData.WallType = 0 Then
                    Angle += 180
                    AngleRad = Angle * Math.PI / 180
                    ' The direction is rebuilt from the turned Angle. For a segment along +X,
                    ' Angle becomes 450, theta becomes 720 degrees (back to 0 radians) and
                    ' AngleRad is 90 degrees.
                    theta = Angle + 270
                    theta *= Math.PI / 180

                    'secant lagging plan
                    i = 0
                    ' xs and ys fix the position of the first piece, and every lagging bay is
                    ' placed relative to it.
                    xs = X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset) * Math.Cos(theta)
                    ys = -(-Y1 - (i * prPile + pileStartOffset) * Math.Sin(theta) + SideOffset * Math.Cos(theta))
                    ' Lagging thickness comes from the timber or concrete table entry chosen on
                    ' the wall and is scaled by GeneralInfo.x. Only concrete lagging also supplies
                    ' a depth.
                    If WallData.LagType = 0 Then
                        LagThick = T_secDX.TimberLaggings(WallData.LagIndex_Timber).Thickness * T_secDX.GeneralInfo.x
                    ElseIf WallData.LagType = 1 Then
                        LagThick = T_secDX.ConcreteLaggings(WallData.LagIndex_Conc).Section.Height * T_secDX.GeneralInfo.x
                        LagConcN = T_secDX.ConcreteLaggings(WallData.LagIndex_Conc).Depth
                    End If
                    XX1 = xs + netTL * Math.Cos(AngleRad) + (WallData.Beam.D - WallData.Beam.tf) * ModelScale / PlotScale
                    ' The clear span of each lagging board is the spacing less two scaled web
                    ' thicknesses.
                    Lc = WallData.S - WallData.Beam.tw * 2 * ModelScale / PlotScale

                    ' There is one board per gap, so nRECTS boards for nRECTS + 1 pieces. Each
                    ' board is centred S/2 + i * S along the wall.
                    For i = 0 To nRECTS - 1
                        XX1 = X1 + SideOffset * Math.Sin(theta) + (i * prPile + pileStartOffset) * Math.Cos(theta)
                        Y1 = ys + netTL * Math.Sin(AngleRad) + (WallData.S / 2 + i * WallData.S - WallData.Beam.tw * ModelScale / PlotScale) * Math.Sin(theta) + (WallData.Beam.D - WallData.Beam.tf) * ModelScale / PlotScale * Math.Sin(theta - Math.PI / 2)
                        ' LagPosition, measured from a resource base, selects how far the board
                        ' sits across the beam depth. Values outside 0 to 4 keep XX1 from the
                        ' start of the loop body.
                        Select Case WallData.LagPosition - BinaryResources.GetInt(176)
                            Case 0
                                XX1 = xs + netTL * Math.Cos(AngleRad) - 0 * Math.Cos(theta - Math.PI / 2) + (WallData.S / 2 + i * WallData.S) * Math.Cos(theta)
                            Case 1
                                XX1 = xs + netTL * Math.Cos(AngleRad) + (LagThick + WallData.Beam.tf * ModelScale / PlotScale) * Math.Cos(theta - Math.PI / 2) + (WallData.S / 2 + i * WallData.S) * Math.Cos(theta)
                            Case 2
                                XX1 = xs + netTL * Math.Cos(AngleRad) + (LagThick * 0.5 + 0.5 * (WallData.Beam.D - WallData.Beam.tf) * ModelScale / PlotScale) * Math.Cos(theta - Math.PI / 2) + (WallData.S / 2 + i * WallData.S) * Math.Cos(theta)
                            Case 3
                                XX1 = xs + netTL * Math.Cos(AngleRad) + (WallData.Beam.D - WallData.Beam.tf) * ModelScale / PlotScale * Math.Cos(theta - Math.PI / 2) + (WallData.S / 2 + i * WallData.S) * Math.Cos(theta)
                            Case 4
                                XX1 = xs + netTL * Math.Cos(AngleRad) + (LagThick + WallData.Beam.D * ModelScale / PlotScale) * Math.Cos(theta - Math.PI / 2) + (WallData.S / 2 + i * WallData.S) * Math.Cos(theta)
                        End Select

                        ' Boards are drawn only when their reference point falls inside the
                        ' mapper's model window.
                        If (Y1 <= mapper.Ymax And Y1 >= mapper.Ymin) AndAlso (XX1 >= mapper.Xmin And XX1 <= mapper.Xmax) Then
                            Select Case WallData.LagType
                                Case 0
                                    PlanRenderer.PlanDrawer.DrawPlan_TimberLagging(gr, mapper, LagThick, XX1, Y1, Lc, Angle, PlotLeft, PlotTop, Color.Brown, PlotScale, Color.Orange)
                                Case 1
                                    PlanRenderer.PlanDrawer.DrawPlan_ConcreteLagging(gr, mapper, LagThick, XX1, Y1, Lc, Angle, PlotLeft, PlotTop, Color.Brown, PlotScale, LagConcN)
                                Case 2
                                    PlanRenderer.PlanDrawer.DrawPlan_TimberLagging(gr, mapper, LagThick, XX1, Y1, Lc, Angle, PlotLeft, PlotTop, Color.Crimson, PlotScale, Color.DarkRed)
                            End Select
                        End If
                    Next i
                End If

            Catch ERRR As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws a segment that is not active as a dotted dark-gray outline of its hit-test path
        ''' instead of individual wall pieces. Any error, including coincident end points, leaves
        ''' nothing drawn.
        ''' </summary>
        Public Sub DrawPlan_Inactive(ByRef gr As System.Drawing.Graphics, ByRef WallData As WallDesign.Wall, ByRef WallPlanPoints As List(Of NodeTools.Node), ByRef TempPoint As List(Of GeometryHelpers.NodeWithLayers), ByRef mapper As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef StartY As Integer, ByRef StartX As Integer, ByRef PlotLeft As Double, ByRef PlotTop As Double, ByRef PlotScale As Double, ByRef ModelScale As Double, ByRef SideOffset As Double, ByRef PRINTout As Boolean, ByRef PRINTing As Boolean, ByRef notFirstPrint As Boolean, ByRef ExcavationPlanPath As System.Drawing.Drawing2D.GraphicsPath, ByRef ExcavationPlanPath_Var2 As System.Drawing.Drawing2D.GraphicsPath, ByRef tSecDX As CountryLookup.ProjectModel)
            Try
                Dim X1 As Double, Y1 As Double

                If Me.IsVar1 = False Then
                    X1 = WallPlanPoints(StartNodeId()).X
                    Y1 = WallPlanPoints(StartNodeId()).Y
                Else
                    X1 = TempPoint(StartNodeId()).X
                    Y1 = TempPoint(StartNodeId()).Y
                End If

                Dim X2 As Double, Y2 As Double
                If Me.IsVar2 = False Then
                    X2 = WallPlanPoints(EndNodeId()).X
                    Y2 = WallPlanPoints(EndNodeId()).Y
                Else
                    X2 = TempPoint(EndNodeId()).X
                    Y2 = TempPoint(EndNodeId()).Y
                End If

                If X1 = X2 And Y1 = Y2 Then
                    Throw New Exception
                End If

                Dim theta As Double
                'defines the angle of the projected length CRITICAL 27OCt2015
                theta = GeometryHelpers.FindAnglefromX(X2, Y2, X1, Y1)

                Dim D2 As Double = WallData.Width

                Dim mypen1 As System.Drawing.Pen
                ' The path is built with the negative wall width, unlike the positive side-offset
                ' width used by DrawPlan_BASE.
                Dim retracta As Double = -D2
                SetDetectionPath(X1, Y1, X2, Y2, theta, retracta, mapper, PlotLeft, PlotTop)
                mypen1 = New System.Drawing.Pen(System.Drawing.Color.DarkGray)
                mypen1.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                ' This strokes the DetectionPath that SetDetectionPath has just rebuilt, so
                ' SetDetectionPath must run before this call.
                gr.DrawPath(mypen1, Me.DetectionPath.Path)
            Catch ERRR As Exception

            End Try

        End Sub

    End Class

End Module
