Partial Public Class FormMainNew
    Inherits UserControl

#Region "Fields & Properties"

    Private Geometry As Integer
    ''' <summary>
    ''' Vertical start point of a pan drag. The MouseMove handler subtracts the current MouseY from
    ''' it to get the shift applied to Top and Bottom.
    ''' </summary>
    Private _dragStartY As Double

#End Region

    ''' <summary>
    ''' Wheel handler: picks a zoom factor from the wheel direction, may shift the current section's
    ''' view window, then zooms that window and redraws. A Delta of 0 leaves amount at 0.0, and that
    ''' value is still passed to Zoom_InOut. An exception skips the rest of the Try block, but the
    ''' label reset and redraw below still run.
    ''' </summary>
    Public Sub Me_MouseRoller(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        Dim amount As Double
        Try

            Dim key As Integer = e.Delta

            ' Negative and positive Delta select two different stored factors. Only the sign of
            ' Delta matters, not the size of the wheel step.
            If key < 0 Then amount = BinaryResources.GetDouble(102)
            If key > 0 Then amount = BinaryResources.GetDouble(3389)

            ' The window is shifted before zooming when the ZoomRT command is active or when the
            ' button checked in the next branch is held. Both branches run the same arithmetic.
            If DeepCommandManager.IsActive("ZoomRT") Then
                Dim DxDy As Double, nDxDy As Double

                Dim x1_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Left
                Dim x2_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Right
                ' DxDy is the sum of the two horizontal edges over a stored divisor. nDxDy adds a
                ' further fraction of it to MouseX, and both edges move by that one amount, so the
                ' width is kept. Example: with Left 10 and Right 30 the sum is 40, and with MouseX
                ' 5 the shift is 5 plus 40 reduced by the two stored divisors, added to Left and
                ' Right alike.
                DxDy = (x1_icon + x2_icon) / BinaryResources.GetDouble(11)
                nDxDy = Me.MouseX
                nDxDy = nDxDy + DxDy / BinaryResources.GetDouble(15)
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Left += nDxDy
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Right += nDxDy

                Dim y1_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Top
                Dim y2_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Bottom
                ' The vertical axis repeats the same steps with Top, Bottom and MouseY, so the
                ' height is also kept.
                DxDy = (y1_icon + y2_icon) / BinaryResources.GetDouble(11)
                nDxDy = Me.MouseY
                nDxDy = nDxDy + DxDy / BinaryResources.GetDouble(15)
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Top += nDxDy
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Bottom += nDxDy

            ElseIf CInt(e.Button) = BinaryResources.GetInt(2239) Then

                ' Same shift as the ZoomRT branch, reached when the wheel turns while the button
                ' matching stored value 2239 is held. The MouseMove handler uses that same value
                ' to detect a pan drag.
                Dim x1_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Left
                Dim x2_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Right
                Dim DxDy As Double = (x1_icon + x2_icon) / BinaryResources.GetDouble(11)
                Dim nDxDy As Double = Me.MouseX
                nDxDy = nDxDy + DxDy / BinaryResources.GetDouble(15)
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Left += nDxDy
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Right += nDxDy

                Dim y1_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Top
                Dim y2_icon As Double = CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Bottom
                DxDy = (y1_icon + y2_icon) / BinaryResources.GetDouble(11)
                nDxDy = Me.MouseY
                nDxDy = nDxDy + DxDy / BinaryResources.GetDouble(15)
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Top += nDxDy
                CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Bottom += nDxDy

            End If

            ' Set on every wheel event that gets this far, whether or not a shift branch ran.
            Me._isDirty = True
            ' Zoom_InOut receives both the section's Geometry window and the section itself,
            ' together with the factor chosen from the wheel direction.
            SummaryTableBuilder.Zoom_InOut(CountryLookup.Project3D.DesignSections(nSectionCur).Geometry, amount, CountryLookup.Project3D.DesignSections(nSectionCur))

        Catch ex As Exception
        End Try

        ' Runs outside the Try, so the label is cleared and the view redrawn even when the zoom
        ' threw.
        SummaryTableBuilder.PrimaryLabel = ""
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Mouse-move handler. If the pan button is held, it shifts the view window and redraws.
    ''' Otherwise the active drawing command decides whether to redraw, mostly only once ClickCount
    ''' reaches a given state.
    ''' </summary>
    Public Sub Me_MouseRollerDrag(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove

        ' A pending ShowExpertOptions flag is used up on the next move and cleared, so this runs
        ' once. ClickCount becomes -1, so the tests for ClickCount = 0 or 1 below fail while it
        ' stays -1, but the <= 0 tests still pass.
        If UnitConversions.ShowExpertOptions Then
            Me.ClickCount = -1
            UnitConversions.ShowExpertOptions = False
        End If

        ' Pan drag: both edges on each axis move by the distance from the stored drag start to the
        ' cursor, which keeps the window size. The early return skips all command handling below.
        If CInt(e.Button) = BinaryResources.GetInt(2239) Then

            Me._isDirty = True

            Dim delta_X As Double = Me._dragStartX - Me.MouseX
            CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Left += delta_X
            CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Right += delta_X

            Dim delta_Y As Double = Me._dragStartY - Me.MouseY
            CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Top += delta_Y
            CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.Bottom += delta_Y

            SummaryTableBuilder.PrimaryLabel = ""
            DrawRoutines123()

            Return
        End If

        ' For these line-style commands the redraw happens only when ClickCount is 1. In any other
        ' state, or when no listed command is active, a move does nothing.
        If DeepCommandManager.IsActive("DrawLine") Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive("DrawLineM") Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60893)) Then
            ' Commands in this form redraw on every move, whatever the value of ClickCount.
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 57695)) Then
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 63243)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 61929)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 61112)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 57555)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 63724)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60213)) Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive("AddKeepOutArea") Then
            ' While ClickCount is 0 or -1, each move calls TempSupport_AddFirstPoint on the
            ' current stage and redraws. The last argument, stored value 15 here and 16 for
            ' AddDistrLoad, is the only argument that differs between the two tools.
            If Me.ClickCount <= 0 Then
                TempSupport_AddFirstPoint(CountryLookup.Project3D.DesignSections(nSectionCur), CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, False, False, 0, BinaryResources.GetInt(15))
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive("AddDistrLoad") Then
            If Me.ClickCount <= 0 Then
                TempSupport_AddFirstPoint(CountryLookup.Project3D.DesignSections(nSectionCur), CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, False, False, 0, BinaryResources.GetInt(16))
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 61359)) Then
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60621)) Then
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 59381)) Then
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 59834)) Then
            DrawRoutines123()
            Return

        ElseIf DeepCommandManager.IsActive("StageNL") Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive("StageNa") Then
            If Me.ClickCount = 1 Then
                DrawRoutines123()
                Return
            End If

        ElseIf DeepCommandManager.IsActive("Stage_StageLine") Then
            ' Unlike the other staged commands, Stage_StageLine redraws while ClickCount is 0,
            ' before any click.
            If Me.ClickCount = 0 Then
                DrawRoutines123()
                Return
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the hit tests for supports, line loads, surcharges and left-surface points at the
    ''' cursor, filling the caller's arrays, then sums their upper bounds. One hit gives an upper
    ''' bound of 0, so True needs a list with two or more entries. Example: two supports hit gives
    ''' an upper bound of 1 and True; one support plus one line load gives 0 + 0 and False.
    ''' </summary>
    Public Function DetectMultipleItems(ByRef LST_PL() As Integer, ByRef LST_PR() As Integer, ByRef LST_L() As Integer, ByRef LST_S() As Integer, ByRef LST_SP() As Integer, ByRef LST_F() As Integer, ByRef LST_ML() As Integer, ByRef LST_PRES() As Integer) As Boolean
        Dim nSupports, nLineLoads, nSurcharges, nF, nPL, nPR As Integer
        Dim bFound As Boolean = False
        Dim stage As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage

        ' Each detector ReDims only on a hit, so an array with no hit keeps whatever the caller
        ' passed in. LST_F and LST_PR are not filled here; their bounds are counted as passed.
        DetectMultipleSupports(LST_SP)
        DetectMultipleLineLoads(LST_L)
        DetectMultipleSurcharges(LST_S)
        DetectMultipleStagePointL(CountryLookup.Project3D.DesignSections(nSectionCur).Stages(stage), Me.MouseX, Me.MouseY, LST_PL)

        ' GetUpperBound throws on an array that was never dimensioned. The empty Catch then leaves
        ' that count at 0, the same value a single hit gives.
        Try
            nSupports = LST_SP.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            nLineLoads = LST_L.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            nSurcharges = LST_S.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            nF = LST_F.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            nPL = LST_PL.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            nPR = LST_PR.GetUpperBound(0)
        Catch ex As Exception
        End Try

        If nSupports + nLineLoads + nSurcharges + nF + nPL + nPR >= 1 Then
            bFound = True
        End If
        Return bFound
    End Function

    ''' <summary>
    ''' Collects the index of each anchor whose segment passes within a vertical tolerance of the
    ''' cursor. The segment runs from the anchor head (X, Z) back along its angle by Lfix + Lfree,
    ''' and some pile types replace its X span (see the Select Case).
    ''' </summary>
    Public Sub DetectMultipleSupports(ByRef LST_SP() As Integer)
        Dim nSupports As Integer
        Dim idx As Integer = -1
        ' nSupports is the last index. When it is 0, meaning exactly one anchor, the loop is
        ' skipped; with no anchors the range 0 To -1 is empty.
        nSupports = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3.Count - 1
        If nSupports <> 0 Then
            Dim i As Integer
            Dim angle, slope, length, x1, z1, x2, z2, zLine As Double
            Dim tolerance As Double = BinaryResources.GetDouble(17)
            If CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.UnitSystem >= BinaryResources.GetInt(3) Then
                tolerance = BinaryResources.GetDouble(286)
            End If
            Dim scaleX As Double = CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.XScale
            Dim scaleY As Double = CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.YScale

            For i = 0 To nSupports
                ' The angle is scaled by a ratio of two stored constants before Cos and Sin. The
                ' tail point then lies length back from the head in that direction.
                angle = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).Angle() * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                length = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).Lfix() + CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).Lfree()
                x2 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).X()
                z2 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).Z()
                x1 = x2 - length * Math.Cos(angle)
                z1 = z2 - length * Math.Sin(angle)
                ' Reset for every anchor, so a tolerance set by the Select Case for one anchor
                ' does not carry over to the next.
                tolerance = BinaryResources.GetDouble(17)

                Dim supportType As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).MyPile.Type
                ' Case 0 keeps the segment but divides the band by YScale. Cases 1 and 2 replace
                ' only x1 and x2 with fixed widths around the anchor X divided by XScale:
                ' symmetric in case 1, asymmetric in case 2. z1 and z2 stay as computed. Other
                ' types keep the segment and the default tolerance.
                Select Case supportType - BinaryResources.GetInt(2)
                    Case 0
                        tolerance = BinaryResources.GetDouble(15) / scaleY
                    Case 1
                        x1 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).X() - BinaryResources.GetDouble(245) / scaleX
                        x2 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).X() + BinaryResources.GetDouble(245) / scaleX
                        tolerance = BinaryResources.GetDouble(245) / scaleY
                    Case 2
                        x1 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).X() - BinaryResources.GetDouble(15) / scaleX
                        x2 = CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(i).X() + BinaryResources.GetDouble(245) / scaleX
                        tolerance = BinaryResources.GetDouble(245) / scaleY
                End Select

                ' Endpoints are swapped as pairs so that x1 <= x2, letting the range test below
                ' work for anchors pointing either way.
                If x2 < x1 Then
                    Dim tmp As Double = x1
                    zLine = z1
                    x1 = x2
                    z1 = z2
                    x2 = tmp
                    z2 = zLine
                End If

                ' The cursor X must lie within the span, and the cursor Y within tolerance of the
                ' line height at that X. Example: from (0, 0) to (10, 5) with MouseX 4, slope is
                ' 0.5 and zLine is 2, so MouseY must be within 2 plus or minus tolerance. When x1
                ' equals x2 the slope keeps its stored default, but MouseX - x1 is 0, so zLine
                ' equals z1.
                If Me.MouseX >= x1 And Me.MouseX <= x2 Then
                    slope = BinaryResources.GetDouble(8)
                    If x1 <> x2 Then
                        slope = (z2 - z1) / (x2 - x1)
                    End If
                    zLine = z1 + slope * (Me.MouseX - x1)
                    If Me.MouseY <= zLine + tolerance And Me.MouseY >= zLine - tolerance Then
                        ' idx starts at -1 and each hit grows the array by one, so the array holds
                        ' exactly the hit indices in loop order.
                        idx = idx + 1
                        ReDim Preserve LST_SP(idx)
                        LST_SP(idx) = i
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects indices of surcharges hit at the cursor on the current stage, choosing the detector
    ''' from the placement flags. A surface surcharge that is hit is added and skips the other
    ''' tests, so no index is recorded twice. One that misses falls through to the wall test if it
    ''' is also flagged on-wall. The general detector is used only when neither flag is set. An
    ''' exception ends the scan but keeps the entries already added.
    ''' </summary>
    Public Sub DetectMultipleSurcharges(ByRef LST_S() As Integer)
        Dim i, idx As Integer
        Dim stage As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        idx = -1
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges.Count - 1
                If CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i).IsSurface Then
                    If ProfileHitDetector.DetectSurfaceSurcharge(CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i), stage, Me.MouseX, Me.MouseY, CountryLookup.Project3D.DesignSections(nSectionCur)) Then
                        idx = idx + 1
                        ReDim Preserve LST_S(idx)
                        LST_S(idx) = i
                        Continue For
                    End If
                End If

                If CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i).IsOnWall AndAlso ProfileHitDetector.DetectWallSurcharge(CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i), stage, Me.MouseX, Me.MouseY, CountryLookup.Project3D.DesignSections(nSectionCur)) Then
                    idx = idx + 1
                    ReDim Preserve LST_S(idx)
                    LST_S(idx) = i
                ElseIf (CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i).IsOnWall = False And CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i).IsSurface = False) AndAlso ProfileHitDetector.DetectSurcharge(CountryLookup.Project3D.DesignSections(nSectionCur).Surcharges(i), stage, Me.MouseX, Me.MouseY, CountryLookup.Project3D.DesignSections(nSectionCur)) Then
                    idx = idx + 1
                    ReDim Preserve LST_S(idx)
                    LST_S(idx) = i
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects indices of line loads that ProfileHitDetector reports under the cursor on the
    ''' current stage. An exception ends the scan and keeps the hits found so far.
    ''' </summary>
    Public Sub DetectMultipleLineLoads(ByRef LST_L() As Integer)
        Dim i As Integer
        Dim idx As Integer = -1
        Dim stage As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections(nSectionCur).LineLoads.Count - 1
                If ProfileHitDetector.DetectLineLoad(CountryLookup.Project3D.DesignSections(nSectionCur).LineLoads(i), stage, Me.MouseX, Me.MouseY, CountryLookup.Project3D.DesignSections(nSectionCur)) Then
                    idx = idx + 1
                    ReDim Preserve LST_L(idx)
                    LST_L(idx) = i
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records each left-surface vertex of the given stage that lies inside a square of plus or
    ''' minus tolerance around (x, y). The tolerance depends on the section's unit system. If
    ''' LeftSurface was never dimensioned, GetUpperBound throws; nothing here catches it, and
    ''' DetectMultipleItems makes this call outside any Try.
    ''' </summary>
    Private Sub DetectMultipleStagePointL(ByVal stage As StageListHelpers.StageSettings, ByVal x As Double, ByVal y As Double, ByRef LST_PL() As Integer)
        Dim tolerance As Double = BinaryResources.GetDouble(9)
        If CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.UnitSystem >= BinaryResources.GetInt(3) Then
            tolerance = BinaryResources.GetDouble(5)
        End If
        Dim i As Integer
        Dim idx As Integer = -1
        For i = 0 To stage.LeftSurface.GetUpperBound(0)
            If (y >= stage.LeftSurface(i).Y - tolerance And y <= stage.LeftSurface(i).Y + tolerance) AndAlso (x >= stage.LeftSurface(i).X - tolerance And x <= stage.LeftSurface(i).X + tolerance) Then
                idx = idx + 1
                ReDim Preserve LST_PL(idx)
                LST_PL(idx) = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the index i of the first left-surface segment (vertex i to i + 1) that passes within
    ''' tolerance of the cursor. It returns -1 with bFound False when no segment matches or
    ''' LeftSurface was never dimensioned.
    ''' </summary>
    Private Function Detect_StageLine(ByRef stage As StageListHelpers.StageSettings, ByRef bFound As Boolean) As Integer
        Dim lineIndex As Integer = -1
        Dim lastIndex As Integer
        Dim slope, x1, y1, x2, y2, yLine, minTolerance As Double
        Dim tolerance As Double = BinaryResources.GetDouble(17)
        If CountryLookup.Project3D.DesignSections(nSectionCur).Geometry.UnitSystem >= BinaryResources.GetInt(3) Then
            tolerance = BinaryResources.GetDouble(286)
        End If
        bFound = False
        Dim i As Integer
        Dim scaleY As Double = CountryLookup.Project3D.DesignSections(nSectionCur).GroundProfile.YScale
        ' The unit-system tolerance is raised to at least a stored value divided by YScale.
        ' Example: a tolerance of 0.1 with a minTolerance of 0.25 uses 0.25.
        minTolerance = BinaryResources.GetDouble(101) / scaleY
        tolerance = Math.Max(tolerance, minTolerance)
        Try
            lastIndex = stage.LeftSurface.GetUpperBound(0)
        Catch ex As Exception
            Return lineIndex
        End Try

        ' The loop stops at lastIndex - 1 because each segment needs the next vertex, so a surface
        ' with one vertex has no segments. Exit For makes the first matching segment win, even if
        ' a later one is nearer.
        For i = 0 To lastIndex - 1
            x2 = stage.LeftSurface(i + 1).X
            y2 = stage.LeftSurface(i + 1).Y
            x1 = stage.LeftSurface(i).X
            y1 = stage.LeftSurface(i).Y
            If x2 < x1 Then
                Dim tmp As Double = x1
                yLine = y1
                x1 = x2
                y1 = y2
                x2 = tmp
                y2 = yLine
            End If
            ' Same span-and-band test as DetectMultipleSupports, after the endpoints have been
            ' swapped as pairs.
            If Me.MouseX >= x1 And Me.MouseX <= x2 Then
                slope = BinaryResources.GetDouble(8)
                If x1 <> x2 Then
                    slope = (y2 - y1) / (x2 - x1)
                End If
                yLine = y1 + slope * (Me.MouseX - x1)
                If Me.MouseY <= yLine + tolerance And Me.MouseY >= yLine - tolerance Then
                    lineIndex = i
                    bFound = True
                    Exit For
                End If
            End If
        Next

        Return lineIndex
    End Function

    ''' <summary>
    ''' Inserts a vertex at x into segment lineIndex of the stage's left surface, taking its Y from
    ''' Y_SurfaceNoWalls. When x equals either endpoint's X nothing changes, so no duplicate vertex
    ''' is made. Example: with five vertices (0 to 4) and lineIndex 1, the array grows to six,
    ''' vertices 4 down to 2 move up one place, and the new point goes in at 2.
    ''' </summary>
    Private Sub Split_StageLine(ByRef stageIndex As Integer, ByRef x As Double, ByRef stage As StageListHelpers.StageSettings, ByRef lineIndex As Integer, ByRef bSplit As Boolean)
        Dim i, lastIndex As Integer
        Dim newIndex As Integer = lineIndex + 1
        If Not (x = stage.LeftSurface(lineIndex + 1).X Or x = stage.LeftSurface(lineIndex).X) Then
            ' Y is computed before the array is resized, so it comes from the surface as it was
            ' before the insert.
            Dim y As Double = SurfaceCalculations.Y_SurfaceNoWalls(stageIndex, x, stage)
            lastIndex = stage.LeftSurface.GetUpperBound(0)
            ReDim Preserve stage.LeftSurface(lastIndex + 1)
            ' Copies run from the end backwards so that no vertex is overwritten before it has
            ' been moved.
            For i = lastIndex To lineIndex + 1 Step -1
                stage.LeftSurface(i + 1).X = stage.LeftSurface(i).X
                stage.LeftSurface(i + 1).Y = stage.LeftSurface(i).Y
            Next
            stage.LeftSurface(newIndex).X = x
            stage.LeftSurface(newIndex).Y = y
        End If
    End Sub

    ''' <summary>
    ''' Click handler. A click matching the stored click-count and button values, with no drawing
    ''' button pushed, sets HelicalPending and runs DetectMouseIsOver for the current section. A
    ''' single click of that button shows the hover tooltip. The two checks are independent, and any
    ''' exception is ignored.
    ''' </summary>
    Private Sub ME_Mouse_ToolTip(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        Dim bFound As Boolean
        Try
            If (e.Clicks = BinaryResources.GetInt(3) And CInt(e.Button) = BinaryResources.GetInt(2238)) AndAlso Not DeepCommandManager.IsDrawButtonPushed() Then
                Me.HelicalPending = True
                DetectMouseIsOver(nSectionCur, bFound)
            End If
            If CInt(e.Button) = BinaryResources.GetInt(2238) And e.Clicks = 1 Then
                DetectMouseIsOver_ToolTip()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
