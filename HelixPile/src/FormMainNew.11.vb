Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Private _activeSlot As Integer
    Private _originY As Integer

    ''' <summary>
    ''' Asks for confirmation, deletes the current stage of section nSectionCur only on a matching
    ''' answer, then pulls CurrentStage back into range and moves the child sections and the parent
    ''' one stage earlier. The clamping and child updates also run when the user declines.
    ''' _needsRepaint is True and _stageChanged False while the work runs, and both are reversed
    ''' only at the end.
    ''' </summary>
    Private Sub DeleteStageToolStripMenuItem_Click(sender As System.Object, e As Global.System.EventArgs) Handles DeleteStageMenuItem.Click
        _needsRepaint = True
        _stageChanged = False

        ' Indexing Stages with CurrentStage sits outside any Try, so an out-of-range CurrentStage
        ' throws here, before the dialog is shown.
        Dim sMsgTitle As String = "Delete Stage: " & CountryLookup.Project3D.DesignSections(nSectionCur).Stages(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage).Name
        sMsgTitle &= " from Stage " & CStr(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage)

        Dim sMsg As String = UnitConversions.AppTitle & TextDecoder.Decode("", 63716)
        ' With a single stage count, both the caption text and the title switch to the alternative
        ' decoded message and the Russian form of the same title.
        If UnitConversions.StageCount = 1 Then
            sMsg = UnitConversions.AppTitle & TextDecoder.Decode("", 61210)

            sMsgTitle = "Удалить Стадию: " & CountryLookup.Project3D.DesignSections(nSectionCur).Stages(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage).Name
            sMsgTitle &= " из Стадии " & CStr(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage)
        End If

        ' MsgBox takes (prompt, buttons, title), so sMsgTitle is shown as the prompt body and
        ' sMsg, the application title plus decoded text, as the window caption.
        Dim answer As MsgBoxResult = MsgBox(sMsgTitle, CType(BinaryResources.GetInt(2), MsgBoxStyle), sMsg)

        If answer = CType(BinaryResources.GetInt(17), MsgBoxResult) Then
            ' PrimaryFlag is raised only around the delete call. It is reset to False further down
            ' whether or not the delete ran.
            SummaryTableBuilder.PrimaryFlag = True
            SummaryTableBuilder.DeleteStageDS(CountryLookup.Project3D.DesignSections, nSectionCur, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, False)
        End If

        ' The lower clamp runs outside the Try. The upper clamp below can still bring the value to
        ' -1 when no stages remain, because Min(x, -1) is -1.
        CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage = Math.Max(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, 0)
        ' Any exception from the clamp, the parent lookup, the child updates or the tab selection
        ' is swallowed. The flags and repaint at the end of the handler therefore always run.
        Try
            ' Worked case: with CurrentStage still 3 and 3 stages left (indices 0..2), Min(3, 2)
            ' gives 2. Children and the parent then get Max(0, 2 - 1) = 1.
            CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage = Math.Min(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nSectionCur).Stages().Count - 1)
            Dim nParent As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
            Dim nStageCurPrev As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
            Dim maxc() As Integer
            ' FindAllChildrenIndexes fills maxc by reference. When it comes back Nothing, neither
            ' the children nor the parent section is moved.
            Call SummaryTableBuilder.FindAllChildrenIndexes(maxc, nSectionCur, CountryLookup.Project3D)
            If maxc Is Nothing Then
            Else
                For iChild As Integer = 0 To maxc.GetUpperBound(0)
                    Dim nChild As Integer = maxc(iChild)
                    ' Max(0, …) stops the index at 0: a previous stage of 0 gives 0 rather than
                    ' -1.
                    CountryLookup.Project3D.DesignSections(nChild).CurrentStage = Math.Max(0, nStageCurPrev - 1)
                Next
                CountryLookup.Project3D.DesignSections(nParent).CurrentStage = Math.Max(0, nStageCurPrev - 1)
            End If
            ' SelectTab with an index outside the tab collection throws, and the Catch below
            ' absorbs it.
            SectionTabs.SelectTab(CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try

        _stageChanged = True
        SummaryTableBuilder.PrimaryFlag = False
        SummaryTableBuilder.ShowLabels = True
        UnitConversions.ShowNews = True
        _needsRepaint = False
        ' The parent form is invalidated first so its next paint picks up the cleared
        ' _needsRepaint. Refresh then redraws this control at once.
        Me.ParentForm.Invalidate()
        Me.Refresh()
    End Sub

    ' One tab a stage of the section, named as its stage (the names the stage tabs are renamed
    ' to when edited).
    Private Sub Update_TBstages(ByRef DS As SummaryTableBuilder.DesignSection, ByRef TB As TabControl)
        ' Surplus tabs are removed from the end and the existing pages are only renamed, so tab
        ' pages at surviving indices keep their identity. For example, 5 tabs and 3 stages remove
        ' pages 4 and 3 and rename pages 0 to 2. An empty stage list removes every tab.
        Dim stages As List(Of StageListHelpers.StageSettings) = DS.Stages()
        ' SuspendLayout and ResumeLayout batch the removals, renames and additions into one layout
        ' pass.
        TB.SuspendLayout()
        Do While TB.TabPages.Count > stages.Count
            TB.TabPages.RemoveAt(TB.TabPages.Count - 1)
        Loop
        For i As Integer = 0 To stages.Count - 1
            If i < TB.TabPages.Count Then
                TB.TabPages(i).Text = stages(i).Name
            Else
                TB.TabPages.Add(stages(i).Name)
            End If
        Next
        TB.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Inserts a stage at the current index of nSectionCur, clears UnitConversions.IsCalculated,
    ''' rebuilds the stage tabs and reselects a tab. The repaint flags bracket the work the same way
    ''' as in the delete handler.
    ''' </summary>
    Private Sub InsertStageToolStripMenuItem_Click(sender As System.Object, e As Global.System.EventArgs) Handles InsertStageMenuItem.Click
        UnitConversions.IsCalculated = False
        _needsRepaint = True
        _stageChanged = False

        Dim nStage As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        SummaryTableBuilder.InsertStageDS(CountryLookup.Project3D.DesignSections, nSectionCur, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage)
        ' Nstages stores the highest stage index, not the count. After an insert that leaves 4
        ' stages, Nstages is 3.
        CountryLookup.Project3D.DesignSections(nSectionCur).Nstages = CountryLookup.Project3D.DesignSections(nSectionCur).Stages().Count - 1
        _stageChanged = True
        ' The tabs must be rebuilt before either selection below, or the new index may not yet
        ' exist as a tab.
        Update_TBstages(CountryLookup.Project3D.DesignSections(nSectionCur), SectionTabs)
        Try
            ' The index captured before the insert is selected first. CurrentStage is selected
            ' afterwards and wins if InsertStageDS moved it. Each assignment is wrapped because
            ' SelectedIndex throws for an index beyond the tab count.
            SectionTabs.SelectedIndex = nStage
        Catch
        End Try
        UnitConversions.ShowNews = True

        _needsRepaint = False
        Me.ParentForm.Invalidate()
        Try
            SectionTabs.SelectedIndex = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        Catch
        End Try

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Places ValueMaskedTextBox exactly over CommandInput with the same bounds, loads the selected
    ''' stage's name, and gives the box focus. The commit happens later in the LostFocus handler.
    ''' </summary>
    Private Sub EditNameToolStripMenuItem_Click(sender As System.Object, e As Global.System.EventArgs) Handles EditNameMenuItem.Click
        Try
            ' With no tab selected, SelectedIndex is -1 and Stages(-1) throws. The Catch then
            ' leaves the box hidden.
            Dim nStage As Integer = SectionTabs.SelectedIndex
            ValueMaskedTextBox.Left = CommandInput.Left
            ValueMaskedTextBox.Top = CommandInput.Top
            ValueMaskedTextBox.Height = CommandInput.Height
            ValueMaskedTextBox.Width = CommandInput.Width
            ValueMaskedTextBox.Text = CountryLookup.Project3D.DesignSections(nSectionCur).Stages(nStage).Name
            ValueMaskedTextBox.BringToFront()
            ValueMaskedTextBox.Visible = True
            ValueMaskedTextBox.Show()
            ValueMaskedTextBox.Focus()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Commits the edited stage name when the overlay box loses focus. The box is hidden first, so
    ''' a failure below still removes it from the screen.
    ''' </summary>
    Private Sub MTXT_VAL1(sender As Object, e As System.EventArgs) Handles ValueMaskedTextBox.LostFocus
        ValueMaskedTextBox.Hide()
        ValueMaskedTextBox.Visible = False

        Try

            Dim stageName As String = ValueMaskedTextBox.Text
            Dim nStage As Integer = SectionTabs.SelectedIndex
            ' Empty text discards the edit. The tab and the stage keep their old name.
            If stageName <> "" Then
                Dim nParent As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
                ' The name is written into the stage list of the section GetMyDSparent returns for
                ' nSectionCur. The edit handler above read it from nSectionCur itself.
                ' ExamineAllLinks then runs on that same parent section.
                CountryLookup.Project3D.DesignSections(nParent).Stages(nStage).Name = stageName
                SectionTabs.TabPages(nStage).Text = stageName
                SummaryTableBuilder.ExamineAllLinks(nParent, CountryLookup.Project3D.DesignSections)
                UnitConversions.ShowNews = True
                Me.ParentForm.Invalidate()
            End If
        Catch
        End Try
    End Sub

    Private Sub MTXT_VAL1_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ValueMaskedTextBox.KeyDown

        ' When the key matches the resource key value, focus moves to the control itself. That
        ' raises LostFocus on the box, so the key press commits the edit through MTXT_VAL1.
        If e.KeyValue = BinaryResources.GetInt(24) Then

            Me.Focus()

        End If
    End Sub
    Public Function Gen_Men_L(sender As Object, e As EventArgs) Handles GenMenuContextMenu.Popup

    End Function

    ''' <summary>
    ''' Returns sender.Tag as an Integer. A Tag that cannot be converted leaves c at its default 0.
    ''' </summary>
    Public Function Gen_Men(sender As Object, e As EventArgs) Handles GenMenuContextMenu.Disposed
        Dim c As Integer
        Try
            c = CInt(sender.Tag)

        Catch
        End Try

        Return c
    End Function
    ''' <summary>
    ''' Shared pattern of the Gen_* handlers below: read the menu item's Tag as a command number,
    ''' defaulting to 0. Pass it, with the last click point, the current stage and the parent
    ''' section's highest stage index, to Handle_ItemContextCommand. Then recheck links, forget the
    ''' click and redraw.
    ''' </summary>
    Public Function Gen_Act_Click(sender As Object, e As EventArgs) As Integer Handles GenActClickMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try
            ' ToString on a Tag that is Nothing throws, and the Catch leaves mtag at 0.
            mtag = CInt(sender.Tag.ToString)

        Catch ex As Exception

        End Try
        GenMenuContextMenu.Tag = mtag
        _lastContextValue = mtag

        ' The last argument is the parent section. Its Stages().Count - 1 is sent as the upper
        ' stage index, while the current stage comes from nSectionCur.
        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        ' Resetting the click point to -1 keeps a later command from acting on this stale
        ' position.
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Same steps as Gen_Act_Click. Only the clicked item, and so its Tag value, differs.
    ''' </summary>
    Public Function Gen_Deact_Click(sender As Object, e As EventArgs) As Integer Handles GenDeactMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try

            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try
        GenMenuContextMenu.Tag = mtag
        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function

    ''' <summary>
    ''' Same as Gen_Act_Click, but after the redraw it also raises UnitConversions.ShowNews and
    ''' FlagFe.
    ''' </summary>
    Public Function Gen_Edit1_Click(sender As Object, e As EventArgs) As Integer Handles GenEdit1MenuItem.Click

        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try

            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try
        GenMenuContextMenu.Tag = mtag
        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        UnitConversions.ShowNews = True
        UnitConversions.FlagFe = True
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Raises ShowNews and FlagFe like Gen_Edit1_Click, but skips DrawRoutines123. The redraw
    ''' depends on the parent form's invalidation alone.
    ''' </summary>
    Public Function Gen_FromAct_Click(sender As Object, e As EventArgs) As Integer Handles ContextFirstLabel.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try

            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try
        GenMenuContextMenu.Tag = mtag
        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        UnitConversions.ShowNews = True
        UnitConversions.FlagFe = True
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Unlike the handlers above, it stores the tag only in _lastContextValue and leaves
    ''' GenMenuContextMenu.Tag unchanged.
    ''' </summary>
    Public Function Gen_FromDeact_Click(sender As Object, e As EventArgs) As Integer Handles ContextSecondLabel.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try

            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try
        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        UnitConversions.ShowNews = True
        UnitConversions.FlagFe = True
        Me.ParentForm.Invalidate()

        Return mtag
    End Function

    ''' <summary>
    ''' Same sequence as Gen_FromDeact_Click without the ShowNews and FlagFe updates.
    ''' GenMenuContextMenu.Tag is left untouched.
    ''' </summary>
    Public Function Gen_BeforeAct_Click(sender As Object, e As EventArgs) As Integer Handles GenBeforeActMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try
            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try

        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Same sequence as Gen_BeforeAct_Click. Only the sending item and its Tag differ.
    ''' </summary>
    Public Function Gen_BeforeDeact_Click(sender As Object, e As EventArgs) As Integer Handles GenBeforeDeactMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try
            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try

        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Same sequence as Gen_BeforeAct_Click, driven by the item's own Tag.
    ''' </summary>
    Public Function Gen_AllAct_Click(sender As Object, e As EventArgs) As Integer Handles GenAllActMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try
            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try

        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function
    ''' <summary>
    ''' Same sequence as Gen_AllAct_Click, driven by the item's own Tag.
    ''' </summary>
    Public Function Gen_AllDeact_Click(sender As Object, e As EventArgs) As Integer Handles GenAllDeactMenuItem.Click
        Dim mtag As Integer
        Dim nParentDeSect = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionCur)
        Try
            mtag = CInt(sender.Tag)
        Catch ex As Exception
        End Try

        _lastContextValue = mtag

        ProfileHitDetector.Handle_ItemContextCommand(_lastClickX, _lastClickY, mtag, CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage, CountryLookup.Project3D.DesignSections(nParentDeSect).Stages().Count - 1, CountryLookup.Project3D.DesignSections(nParentDeSect))
        SummaryTableBuilder.ExamineAllLinks(nParentDeSect, CountryLookup.Project3D.DesignSections)
        _lastClickX = -1
        _lastClickY = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return mtag
    End Function

    ''' <summary>
    ''' The positions are computed once from the control's height and the status bar position at
    ''' load time, using resource offsets.
    ''' </summary>
    Public Sub FormMainNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MainToolBar.Top = Me.Height - BinaryResources.GetInt(306)
        CommandInput.Top = StatusBar.Top + BinaryResources.GetInt(2)
        CommandInput.Width = Me.Width - BinaryResources.GetInt(71)
    End Sub
    ''' <summary>
    ''' Refreshes the detection paths for the section chosen by UnitConversions.SelectedLoadCase.
    ''' Any failure is swallowed so drawing can continue.
    ''' </summary>
    Private Sub UpdateMyDetectionPaths(nBattrib As Integer, nBText As Integer, nBExtra As Integer,
                                    ByRef Gr As Graphics, ByRef a0 As Double, ByRef nbIDLabel As Double, ByRef nbExtra2 As Double,
                                    ByRef fontSTR As Font, ByRef fontSTR2 As Font, ByRef myEpsilon As Double)

        Try

            Dim nPar As Integer = UnitConversions.SelectedLoadCase
            ' The parent section supplies the stage data by default. It falls back to the selected
            ' section itself when no parent is found (a negative result) or when the selected
            ' section is already calculated. For example, load case 4 with parent 1 uses 1 if
            ' uncalculated and 4 if calculated.
            nPar = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nPar)
            If nPar < 0 Then
                nPar = UnitConversions.SelectedLoadCase
            End If
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
                nPar = UnitConversions.SelectedLoadCase
            End If
            ' The ground profile and geometry always come from the selected section, even when the
            ' stage data comes from its parent.
            PathDetection.UpdateDetectionPaths(CountryLookup.Project3D.DesignSections(nPar), UnitConversions.SelectedLoadCase,
                                 CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile,
                                 nBattrib, nBText, nBExtra, Gr,
                                 a0, nbIDLabel, nbExtra2, fontSTR, fontSTR2, myEpsilon,
                                 CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry, CountryLookup.Project3D)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Draws a preview of the item that the active command is placing. Only the first matching
    ''' command in the ElseIf chain is handled on each paint.
    ''' </summary>
    Private Sub DrawTemporaryItems(ByRef Grp As Graphics, ByRef DesignSections_i As SummaryTableBuilder.DesignSection, ByRef NewId As Integer,
                                   iLayer As GraphDrawing2.GraphSettings, ByRef nXnew As Integer, ByRef nYnew As Integer,
                                   ByRef dpx As Double, ByRef dpz As Double)

        If DeepCommandManager.IsActive("Line Load (X)") Then
            Try
                ' Surface line load: the X and Z load values come from resource doubles that are
                ' swapped relative to the Z branch. It is drawn with dpx.
                _lineLoadBuffer.IsSurface = True
                _lineLoadBuffer.IsOnWall = False
                _lineLoadBuffer.PxLoads(NewId) = BinaryResources.GetDouble(8)
                _lineLoadBuffer.PzLoads(NewId) = BinaryResources.GetDouble(9)
                _lineLoadBuffer.IsActive(NewId) = True
                Call TempLineLoad_Draw(Grp, DesignSections_i, NewId, iLayer, nXnew, nYnew, dpx)
            Catch ex As Exception
                ' On failure, usually a buffer too small for NewId, the buffer is re-sized for the
                ' current stage count. Nothing is drawn on this pass, and the next paint can
                ' succeed.
                Call TempLineLoad_Redim(True, False)
            End Try
        ElseIf DeepCommandManager.IsActive("Line Load (Z)") Then
            Try
                _lineLoadBuffer.IsSurface = False
                _lineLoadBuffer.IsOnWall = False
                _lineLoadBuffer.PxLoads(NewId) = BinaryResources.GetDouble(9)
                _lineLoadBuffer.PzLoads(NewId) = BinaryResources.GetDouble(8)
                _lineLoadBuffer.IsActive(NewId) = True
                Call TempLineLoad_Draw(Grp, DesignSections_i, NewId, iLayer, nXnew, nYnew, dpz)
            Catch ex As Exception
                Call TempLineLoad_Redim(False, False)
            End Try
        ElseIf DeepCommandManager.IsActive("Surcharge") Then
            ' Surcharges are previewed only after exactly one click, which fixes the first point
            ' and leaves the second following the mouse.
            If ClickCount = 1 Then
                Try
                    Call TempSurcharge_Draw(Grp, DesignSections_i, NewId, iLayer, nXnew, nYnew, dpx)
                Catch ex As Exception
                End Try
            End If

        ElseIf DeepCommandManager.IsActive("Add a Wall Surcharge") Then
            If ClickCount = 1 Then
                Try
                    ' Wall surcharges force the wall flag and activate stage NewId before drawing,
                    ' so TempSurcharge_Draw takes its wall branch.
                    Structures.IsOnWall = True
                    Structures.Stages(NewId).IsActive = True
                    Call TempSurcharge_Draw(Grp, DesignSections_i, NewId, iLayer, nXnew, nYnew, dpx)
                Catch ex As Exception
                End Try
            End If

        ElseIf DeepCommandManager.IsActive("Add a Helical Support") Then
            ' This handler draws only at ClickCount = 1, although TempHelicalSupport_Draw itself
            ' accepts any count of 1 or more.
            If ClickCount = 1 Then
                Try
                    Call TempHelicalSupport_Draw(Grp, DesignSections_i, NewId, iLayer, nXnew, nYnew, dpx)
                Catch ex As Exception
                End Try
            End If

        End If
    End Sub
End Class
