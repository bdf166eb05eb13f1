Imports System.Math

Partial Public Class FormMainNew
    Inherits UserControl

    ''' <summary>
    ''' Hit-tests AnchorPoint against one design section's objects in a fixed priority order. That
    ''' order is stage points first, then supports, load groups and trap segments or footings (by
    ''' DeepFNDanalysisMode), then line loads, surcharges, surface lines, water and borings. The
    ''' first hit jumps to UpdateStatus. Each hit builds hover text for status panel 4 and,
    ''' depending on the ShowContextMenu, HelicalPending and HelicalEnabled flags, may show a
    ''' context menu or build an editor form. nDESmodel is not reassigned here. SelectedItemChanged
    ''' is handed to every detector.
    ''' </summary>
    Sub DetectMouseIsOver(ByRef nDESmodel As Integer, ByRef SelectedItemChanged As Boolean)
        ' nSection holds the section's current stage index. It indexes Stages and the per-stage
        ' results below.
        Dim nSection As Integer

        Dim strMouseOverObject As String = ""
        Dim nStage As Integer
        Dim nPile As Integer
        Dim nSurcharge As Integer
        Dim nBoring As Integer
        Dim nLineLoad As Integer
        Dim nWater As Integer

        Dim K As Integer
        Dim iPCpile As Integer

        Dim P() As Integer
        Dim PP() As Integer
        Dim nTemp As Integer
        Dim DragPt As Integer

        ' The stage index always comes from the model passed in, even when data is later read from
        ' its parent.
        nSection = CountryLookup.Project3D.DesignSections(nDESmodel).CurrentStage
        Dim Winterconnected = False
        Dim DSmodel = nDESmodel
        ' GetMyDSparent maps the model to a parent section index. A negative result means there is
        ' none, and the model's own index is kept.
        DSmodel = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DSmodel)
        If DSmodel < 0 Then DSmodel = nDESmodel

        ' A calculated section always uses its own data, overriding the parent lookup just made.
        If CountryLookup.Project3D.DesignSections(nDESmodel).IsCalculated Then DSmodel = nDESmodel


        ' ShowExpertOptions acts as a one-shot request. It sets ClickCount to -1, clears itself
        ' and redraws before any detection.
        If UnitConversions.ShowExpertOptions Then
            ClickCount = -1
            UnitConversions.ShowExpertOptions = False
            Call DrawRoutines123()
        End If
        Try
            ' While _isDirty is set, all detection is skipped. Control still reaches UpdateStatus,
            ' so panel 4 gets the empty text.
            If Not _isDirty Then

                Dim Stage As StageListHelpers.StageSettings = CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection)
                ' The stage point detector returns an index of zero or above on a hit and a
                ' negative value otherwise.
                nStage = PathDetection.DetectStagePointLpixel(Stage, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)

                If nStage >= 0 Then
                    strMouseOverObject = TextDecoder.Decode("E0362", 60222) & nStage
                Else

                    ' Mode 0 tests anchors, load groups and trap segments. Mode 1, tested
                    ' separately below, tests footings. A miss in either mode falls through to
                    ' line loads.
                    If (CountryLookup.Project3D.DesignSections(DSmodel).DeepFNDanalysisMode = 0) Then
                        nPile = PathDetection.DetectHelicalSupportPixel(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                        If nPile >= 0 Then
                            ' For helical anchors, the hover text uses the catalogue name looked
                            ' up in HelicalAnchors by MyPile.Index.
                            If (CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).IsHelical()) Then
                                strMouseOverObject = CountryLookup.HelicalAnchors(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyPile.Index).Name
                                strMouseOverObject = TextDecoder.Decode("E0364", 59124) & nPile & TextDecoder.Decode("E0365", 57413) & strMouseOverObject
                            Else
                                strMouseOverObject = TextDecoder.Decode("E0363", 57843) & nPile
                            End If
                            ' Force text is appended only for unit systems 1 and 2; any other
                            ' value leaves the text as built. Any exception while reading results
                            ' is swallowed, and the label keeps just the pile part.
                            Try
                                Select Case CountryLookup.Project3D.DesignSections(DSmodel).Geometry.UnitSystem
                                    Case 1
                                        ' The first value is Fx for the current stage, rounded to
                                        ' 1 place. The second is Fx divided by MyPile.S, rounded
                                        ' to 2 places. For example, Fx 120 and S 40 show 120 and
                                        ' 3.
                                        strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1303", 62515) & Round(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyRes.Fx(nSection), 1) & TextDecoder.Decode("E1304", 58086) &
                                            Round(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyRes.Fx(nSection) / CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyPile.S, 2) & TextDecoder.Decode("E1305", 57355)
                                    Case 2
                                        strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1306", 62515) & Round(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyRes.Fx(nSection), 1) & TextDecoder.Decode("E1304", 60462) &
                                            Round(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyRes.Fx(nSection) / CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nPile).MyPile.S, 2) & TextDecoder.Decode("E1305", 61229)
                                End Select
                            Catch ex As Exception
                            End Try
                            ' The hit index is stored in SelectedSupportIndex before ItemMenu
                            ' opens, so the menu's handlers know which support was clicked.
                            If ShowContextMenu Then
                                SelectedSupportIndex = nPile
                                ItemMenu.Show(Me, AnchorPoint)
                            End If
                            ' Building an editor needs both flags. HelicalPending is cleared right
                            ' after, so a single click triggers at most one editor here.
                            If HelicalPending And HelicalEnabled Then
                                Dim APileLoads As New FRM_HelicalPileSupport(nPile, CountryLookup.Project3D.DesignSections(DSmodel).CurrentStage, DSmodel, Winterconnected)
                                UnitConversions.ShowNews = True
                                HelicalPending = False
                            End If
                            ' The jump skips every remaining detector, so the first object hit
                            ' wins and nothing below can overwrite the text.
                            GoTo UpdateStatus
                        Else
                            Try
                                ' When no anchor body is hit, the anchors' load-group markers are
                                ' tested. Any error here is ignored and detection moves on to the
                                ' trap segments.
                                nTemp = PathDetection.DetectLoadGroupPixel(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                                Select Case nTemp
                                    Case Is >= 0
                                        ' Shows the critical axial load for the current stage,
                                        ' rounded to 2 places, followed by the load unit from
                                        ' GeneralInfo.
                                        strMouseOverObject = TextDecoder.Decode("E1598", 61439) & Round(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nTemp).MyLoads.ReturnCriticalLoadAxial(nSection), 2) & TextDecoder.Decode("E1599", 58491) & CountryLookup.GeneralInfo().UnitLoad
                                        If HelicalPending And HelicalEnabled Then
                                            Dim trapForm As New FRM_LoadGroup(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(nTemp).MyLoads, nSection)
                                            UnitConversions.ShowNews = True
                                            HelicalPending = False
                                        End If
                                        GoTo UpdateStatus
                                End Select
                            Catch ex As Exception
                            End Try

                            ' Trap segments are read only from the first anchor's myLoadsTrap.
                            ' This loop sits outside the inner Try, so a failure while reading
                            ' Anchors3(0) goes to the outer Catch, which skips the status update.
                            For K = 0 To CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(0).myLoadsTrap.Segments.Count - 1
                                Try
                                    nTemp = PathDetection.DetectLoadGroupTrapPixel(CountryLookup.Project3D.DesignSections(DSmodel).Anchors3(0).myLoadsTrap.Segments(K), AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                                    Select Case nTemp
                                        Case Is >= 0
                                            If HelicalPending And HelicalEnabled Then
                                                ' This editor is built from the section at
                                                ' UnitConversions.SelectedLoadCase, not from
                                                ' DSmodel, and is shown modally, so the method waits
                                                ' here until it closes.
                                                Dim trapForm As New TrapSetupForm(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(0).myLoadsTrap, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Nstages)
                                                trapForm.ShowDialog()
                                                UnitConversions.ShowNews = True
                                                HelicalPending = False
                                            End If
                                            ' A segment hit ends detection even when no editor
                                            ' opens. Nothing has set the hover text on this path,
                                            ' so the panel shows empty text.
                                            GoTo UpdateStatus
                                    End Select
                                Catch
                                End Try
                            Next
                        End If
                    End If
                    ' This is a separate If rather than an ElseIf, so in mode 0 the test simply
                    ' fails and detection continues.
                    If CountryLookup.Project3D.DesignSections(DSmodel).DeepFNDanalysisMode = 1 Then
                        Try
                            ' Whole pile caps are tested before the individual piles inside them.
                            nPile = PathDetection.DetectPileCapPixel(CountryLookup.Project3D.DesignSections(DSmodel).Footings, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                            If nPile >= 0 Then
                                If HelicalPending And HelicalEnabled Then
                                    Dim APileLoads As New FootingDesignForm(-1, nPile, 0, nSection, False, 0, 0, 0, DSmodel)
                                    UnitConversions.ShowNews = True
                                    HelicalPending = False
                                End If
                                GoTo UpdateStatus
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' The -1 reset means a detector that throws cannot leave a cap index
                            ' from an earlier call.
                            iPCpile = -1
                            iPCpile = PathDetection.DetectPileCapandFootingPilePixel(CountryLookup.Project3D.DesignSections(DSmodel).Footings, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged, nPile)
                            ' A pile editor is built only when both the cap index and the pile
                            ' index are non-negative and both flags are set. A plain hover over a
                            ' pile falls through with no hover text.
                            If iPCpile >= 0 And nPile >= 0 AndAlso (HelicalPending And HelicalEnabled) Then
                                Dim APileLoads As New FRM_HelicalPileSupport(CountryLookup.Project3D.DesignSections(DSmodel).Footings(iPCpile).Piles(nPile).Element.MyPile, nSection, DSmodel, SelectedItemChanged, CountryLookup.Project3D.DesignSections(DSmodel).Footings(iPCpile).Piles(nPile).Element.MyRes)
                                UnitConversions.ShowNews = True
                                HelicalPending = False
                                GoTo UpdateStatus
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        nLineLoad = PathDetection.DetectLineLoadPixel(CountryLookup.Project3D.DesignSections(DSmodel).LineLoads, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                        If nLineLoad >= 0 Then
                            ' The three kind checks run in sequence, and a later check overwrites
                            ' the text of an earlier one. A load that is both a surface load and
                            ' on the wall therefore shows the on-wall text.
                            If CountryLookup.Project3D.DesignSections(DSmodel).LineLoads(nLineLoad).IsSurface Then
                                strMouseOverObject = TextDecoder.Decode("E1307", 58098) & nLineLoad
                            End If
                            If CountryLookup.Project3D.DesignSections(DSmodel).LineLoads(nLineLoad).IsSurface = False And CountryLookup.Project3D.DesignSections(DSmodel).LineLoads(nLineLoad).IsOnWall = False Then
                                strMouseOverObject = TextDecoder.Decode("E1308", 57887) & nLineLoad
                            End If
                            If CountryLookup.Project3D.DesignSections(DSmodel).LineLoads(nLineLoad).IsOnWall Then
                                strMouseOverObject = TextDecoder.Decode("E1309", 61680) & nLineLoad
                            End If
                            ' The editor takes precedence over the context menu. The Geometry
                            ' field carries the line-load index to HelicalMenu's handlers.
                            If HelicalPending And HelicalEnabled Then
                                Dim PLine As New FRM_EditLineLoad(nLineLoad, CountryLookup.Project3D.DesignSections(DSmodel).CurrentStage, DSmodel)
                                UnitConversions.ShowNews = True
                                HelicalPending = False
                            ElseIf ShowContextMenu Then
                                Geometry = nLineLoad
                                HelicalMenu.Show(Me, AnchorPoint)
                            End If
                            GoTo UpdateStatus
                        End If
                    Catch ex As Exception
                    End Try
                    ' Unlike the detectors above, this call is not wrapped in its own Try, so an
                    ' exception goes to the outer Catch and the status panel is not updated.
                    nSurcharge = PathDetection.DetectSurchargePixel(CountryLookup.Project3D.DesignSections(DSmodel).Surcharges, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                    ' A result of -1 only sets text and lets detection continue to the surface
                    ' lines. Only an index of zero or above stops detection.
                    If nSurcharge = -1 Then
                        strMouseOverObject = TextDecoder.Decode("E1598", 58491)
                    ElseIf nSurcharge >= 0 Then

                        strMouseOverObject = TextDecoder.Decode("E1866", 57930) & nSurcharge
                        If HelicalPending And HelicalEnabled Then
                            Dim PLine As FRM_EditSurfaceLoad = New FRM_EditSurfaceLoad(nSurcharge, CountryLookup.Project3D.DesignSections(DSmodel).CurrentStage, DSmodel)
                            ' ShowNews is set only when the editor's GetValues returns True, which
                            ' triggers the repaint at the end.
                            If PLine.GetValues Then UnitConversions.ShowNews = True

                        ElseIf ShowContextMenu Then
                            SelectedSurchargeIndex = nSurcharge
                            BoringMenu.Show(Me, AnchorPoint)
                        End If
                        GoTo UpdateStatus
                    End If
                    Dim nSurfaceLine As Integer
                    ' The section's custom surface lines are tested only in custom line mode, and
                    ' always before the stage's own lines.
                    If CountryLookup.Project3D.DesignSections(DSmodel).UseCustomLineMode Then
                        ' On a hit the detector fills P(0) with the line index and PP(0) with a
                        ' point index. A negative PP(0) is treated as a hit on the line itself,
                        ' not on a vertex.
                        If PathDetection.DetectSurfaceLineAndPointPixel(CountryLookup.Project3D.DesignSections(DSmodel).SurfaceLines, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged, P, PP) Then
                            strMouseOverObject = TextDecoder.Decode("E1078", 57492) & P(0)
                            If PP(0) >= 0 Then
                                strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1285", 63060) & CountryLookup.Project3D.DesignSections(DSmodel).SurfaceLines(P(0)).Points(PP(0)).X & TextDecoder.Decode("E1256", 62431) & CountryLookup.Project3D.DesignSections(DSmodel).SurfaceLines(P(0)).Points(PP(0)).Y
                            End If
                            If ShowContextMenu Then
                                _lastContextValue = -1
                                LayerContextMenu.Tag = -1
                                ' Each of the three surface-line lists stores a different resource
                                ' value in _lastClickX, with the line index in _lastClickY.
                                ' LayerContextMenu's handlers can then tell which list and line
                                ' were clicked.
                                _lastClickX = BinaryResources.GetInt(21)
                                _lastClickY = P(0)
                                LayerContextMenu.Show(Me, AnchorPoint)
                            ElseIf HelicalPending Then
                                ' A negative point index opens the whole-line editor. Otherwise
                                ' only that vertex is edited through EditPoint. Either way the
                                ' parent form is invalidated so the change is redrawn.
                                If PP(0) < 0 Then
                                    Dim PLine As New FRM_EditSurfaceLine(CountryLookup.Project3D.DesignSections(DSmodel).SurfaceLines(P(0)), CountryLookup.Project3D.DesignSections(DSmodel), DSmodel, nSection)
                                    Me.ParentForm.Invalidate()
                                Else
                                    nSurfaceLine = PP(0)
                                    CountryLookup.Project3D.DesignSections(DSmodel).SurfaceLines(P(0)).EditPoint(nSurfaceLine, DSmodel, CountryLookup.Project3D.DesignSections(DSmodel))
                                    Me.ParentForm.Invalidate()
                                End If
                            End If
                            GoTo UpdateStatus
                        End If
                    End If
                    ' Stage lines, alternate lines and water form one If/ElseIf/Else chain, so at
                    ' most one of them is handled. Nothing follows the chain except UpdateStatus,
                    ' so no jump is needed here.
                    If PathDetection.DetectSurfaceLineAndPointPixel(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).SurfaceLineList, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged, P, PP) Then
                        strMouseOverObject = TextDecoder.Decode("E1367", 62883) & P(0)
                        If PP(0) >= 0 Then
                            strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1285", 63060) & CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).SurfaceLineList(P(0)).Points(PP(0)).X & TextDecoder.Decode("E1256", 62431) & CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).SurfaceLineList(P(0)).Points(PP(0)).Y
                        End If
                        If ShowContextMenu Then
                            _lastContextValue = -1
                            LayerContextMenu.Tag = -1
                            _lastClickX = BinaryResources.GetInt(22)
                            _lastClickY = P(0)
                            LayerContextMenu.Show(Me, AnchorPoint)
                        ElseIf HelicalPending Then
                            If PP(0) < 0 Then
                                Dim PLine As New FRM_EditSurfaceLine(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).SurfaceLineList(P(0)), CountryLookup.Project3D.DesignSections(DSmodel), DSmodel, nSection)
                                Me.ParentForm.Invalidate()
                            Else
                                nSurfaceLine = PP(0)
                                CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).SurfaceLineList(P(0)).EditPoint(nSurfaceLine, DSmodel, CountryLookup.Project3D.DesignSections(DSmodel))
                                Me.ParentForm.Invalidate()
                            End If
                        End If
                    ElseIf PathDetection.DetectSurfaceLineAndPointPixel(CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged, P, PP) Then
                        ' Alternate lines also show Property1 for the current stage, rounded to 2
                        ' places, followed by the Panel unit from GeneralInfo.
                        strMouseOverObject = TextDecoder.Decode("E1311", 59167) & P(0) & TextDecoder.Decode("E1312", 59198) &
                            Round(CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines(P(0)).Property1(nSection), 2) & TextDecoder.Decode("E1304", 58491) & CountryLookup.GeneralInfo().Panel
                        If PP(0) >= 0 Then
                            strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1285", 63060) & CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines(P(0)).Points(PP(0)).X & TextDecoder.Decode("E1256", 62431) & CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines(P(0)).Points(PP(0)).Y
                        End If
                        If ShowContextMenu Then
                            _lastContextValue = -1
                            LayerContextMenu.Tag = -1
                            _lastClickX = BinaryResources.GetInt(23)
                            _lastClickY = P(0)
                            LayerContextMenu.Show(Me, AnchorPoint)
                        ElseIf HelicalPending Then
                            If PP(0) < 0 Then
                                Dim PLine As New FRM_EditSurfaceLine(CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines(P(0)), CountryLookup.Project3D.DesignSections(DSmodel), DSmodel, nSection)
                                Me.ParentForm.Invalidate()
                            Else
                                nSurfaceLine = PP(0)
                                CountryLookup.Project3D.DesignSections(DSmodel).AlternateSurfaceLines(P(0)).EditPoint(nSurfaceLine, DSmodel, CountryLookup.Project3D.DesignSections(DSmodel))
                                Me.ParentForm.Invalidate()
                            End If
                        End If
                    Else
                        nWater = PathDetection.DetectWaterPixel(CountryLookup.Project3D.DesignSections(DSmodel), AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged, nSection)
                        If nWater >= 0 Then
                            DragPt = -1
                            ' With a custom water line, a vertex hit edits just that point;
                            ' otherwise the whole line editor is built. Both paths copy the water
                            ' surfaces to the second wall and then jump to UpdateStatus.
                            If CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.UseWaterLine Then
                                DragPt = CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.CustomSurface.DetectPointPixel(AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)
                                If HelicalPending And DragPt >= 0 Then
                                    CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.CustomSurface.EditPoint(DragPt, DSmodel, CountryLookup.Project3D.DesignSections(DSmodel))
                                    MODwater.CopyWaterCustomSurfacesFor2ndWall(CountryLookup.Project3D.DesignSections(DSmodel))
                                    Me.ParentForm.Invalidate()
                                    GoTo UpdateStatus
                                ElseIf HelicalPending Then
                                    Dim PWLine As New FRM_EditSurfaceLine(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.CustomSurface, CountryLookup.Project3D.DesignSections(DSmodel), DSmodel, nSection)
                                    MODwater.CopyWaterCustomSurfacesFor2ndWall(CountryLookup.Project3D.DesignSections(DSmodel))
                                    Me.ParentForm.Invalidate()
                                    GoTo UpdateStatus
                                End If

                            End If
                            If HelicalPending Then
                                ' When the water line is flat, or no edit path above was taken,
                                ' the WaterData editor is used. Accepting it sets ShowNews and
                                ' resets FirstDigit to 0.
                                Dim PW = New WaterData(CountryLookup.Project3D.DesignSections(DSmodel).UseRightWall, nWater, DSmodel, nSection, TextDecoder.Decode("", 61195))
                                If PW.GetValues Then
                                    UnitConversions.ShowNews = True
                                    UnitConversions.FirstDigit = 0
                                End If

                            Else
                                ' The hover text shows the flat level Z, or the custom surface's Y
                                ' at MouseX rounded to 3 places. A detected vertex adds its
                                ' coordinates, also rounded to 3 places.
                                If Not CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.UseWaterLine Then
                                    strMouseOverObject = TextDecoder.Decode("E1248", 60208) &
                                        CountryLookup.Project3D.DesignSections(DSmodel).Stages(nSection).WaterData.Z
                                Else
                                    strMouseOverObject = TextDecoder.Decode("E1248", 60208) &
                                        Round(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nWater).WaterData.CustomSurface.Y_Surface(MouseX), 3)
                                    If DragPt >= 0 Then
                                        strMouseOverObject = strMouseOverObject & TextDecoder.Decode("E1285", 58543) &
                                            Round(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nWater).WaterData.CustomSurface.Points(DragPt).X, 3) & TextDecoder.Decode("E1256", 58233) & Round(CountryLookup.Project3D.DesignSections(DSmodel).Stages(nWater).WaterData.CustomSurface.Points(DragPt).Y, 3)
                                    End If
                                End If
                            End If
                        Else
                            ' Boring detection is skipped entirely when mesh nodes are shown in
                            ' custom line mode.
                            Dim DoDetectCustomBoringInspeection = UnitConversions.ShowMeshNodes And CountryLookup.Project3D.DesignSections(DSmodel).UseCustomLineMode
                            If Not DoDetectCustomBoringInspeection Then
                                nBoring = PathDetection.DetectBoringPixel(CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(DSmodel).BoringIndex), CountryLookup.Project3D.DesignSections(DSmodel).BoringIndex, AnchorPoint.X, AnchorPoint.Y, SelectedItemChanged)

                                ' Only a result of 1 or more counts as a boring hit. Anything
                                ' lower falls through to the generic context menu below.
                                If nBoring >= 1 Then
                                    strMouseOverObject = TextDecoder.Decode("E1372", 60979) & nBoring & TextDecoder.Decode("E1373", 58030) &
                                        CountryLookup.Project3D.Borings(nBoring).Name
                                    If ShowContextMenu Then
                                        idBoring = nBoring
                                        SupportMenu.Show(Me, AnchorPoint)
                                    ElseIf HelicalPending And HelicalEnabled Then

                                        ' The layer editor is built for nSectionCur, a field, not
                                        ' for DSmodel. It is moved so it sits around AnchorPoint,
                                        ' using its size divided by GetDouble(11). A failure while
                                        ' positioning it is ignored.
                                        Dim DSpg2lay = New LayerData(CountryLookup.Project3D.DesignSections(nSectionCur).BoringIndex, nSectionCur, True, True)
                                        Try
                                            DSpg2lay.Left = CInt(AnchorPoint.X - DSpg2lay.Width / BinaryResources.GetDouble(11))
                                            DSpg2lay.Top = CInt(AnchorPoint.Y - DSpg2lay.Height / BinaryResources.GetDouble(11))
                                        Catch ex As Exception
                                        End Try
                                        UnitConversions.ShowNews = True
                                        ' FirstDigit is set to 1 here, while the water editor sets
                                        ' it to 0.
                                        UnitConversions.FirstDigit = 1
                                        HelicalPending = False
                                        Me.ParentForm.Invalidate()
                                        DrawRoutines123()
                                    End If
                                    GoTo UpdateStatus
                                End If
                            End If
                            ' Reached when nothing was hit, so only the generic context menu can
                            ' appear.
                            If ShowContextMenu Then
                                HelicalContextMenu.Show(Me, AnchorPoint)
                            End If
                        End If
                    End If
                End If


            End If
' Every hit jumps here. The hover text, empty if no branch set it, always goes to panel 4.
UpdateStatus:
            InfoStatusBar.Panels(4).Text = strMouseOverObject
        Catch ex As Exception
        End Try

        ' Editors only set ShowNews, so the parent repaints once per call however many changes
        ' were made, and the flag is cleared for the next call.
        If UnitConversions.ShowNews Then
            Me.ParentForm.Invalidate()
            UnitConversions.ShowNews = False
        End If
        ' These three request flags are reset after every call, even after a swallowed exception.
        ' A caller must set them again before each call for a click to open a menu or an editor.
        HelicalPending = False
        HelicalEnabled = False
        ShowContextMenu = False
    End Sub

End Class
