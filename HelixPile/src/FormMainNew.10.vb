Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Index into Anchors3 of the parent design section. It is set from the support hit when the
    ''' context menu opens in DetectMouseIsOver_ToolTip, and every support menu handler below reads
    ''' it, so it must be set before any of them runs.
    ''' </summary>
    Dim SelectedSupportIndex As Integer
    ''' <summary>
    ''' Index into Surcharges of the parent section, read by each surcharge handler. In the activate
    ''' and deactivate handlers an out-of-range value is caught inside their Try blocks, so the
    ''' change is skipped without a message.
    ''' </summary>
    Dim SelectedSurchargeIndex As Integer
    ''' <summary>
    ''' The menu handlers set both flags True after an edit. Only the support handlers and
    ''' EditSupport_Click set b_EsistonoMenuFiles.
    ''' </summary>
    Dim b_EsistonoMenu, b_EsistonoMenuFiles As Boolean

    ''' <summary>
    ''' Builds a hover tooltip for whatever lies under the pointer. It tests for a stage point
    ''' first. Then, depending on the section's analysis mode, it tests for a support with its stage
    ''' results, or for a pile cap and its pile. It also records the hit support for the context
    ''' menu and can open the helical pile form. The stage and section come from nSectionCur, but
    ''' the hit tests run on the parent design section resolved below.
    ''' </summary>
    Public Sub DetectMouseIsOver_ToolTip()
        Dim HasToolTip As Boolean
        Dim strToolTipAxialCapacity As String = ""
        Dim si As Integer
        Dim myStage As Integer
        Dim mySectionParent As Integer  'needed because no Support exist on this Settlement Section
        Dim DSFpendingID As Integer  'CutSection Pending Footing Index
        DSFpendingID = nSectionCur
        myStage = MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage
        ' Objects are looked up on the parent section. A negative result means there is no parent,
        ' so the current section is used instead.
        mySectionParent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DSFpendingID)
        If mySectionParent < 0 Then
            mySectionParent = nSectionCur
        End If
        ' A calculated current section keeps its own objects and overrides any parent. For
        ' example, a parent of 2 for current section 5 gives 2, unless section 5 IsCalculated,
        ' which resets it to 5.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).IsCalculated Then
            mySectionParent = nSectionCur
        End If
        ' Always False in this method. It is passed to the pile-cap hit tests and to the helical
        ' form.
        Dim showStagedFooting As Boolean = False
        '-------------detect if mouse pointer is over an StagePoint
        si = MOD_DetectItems.DetectStagePointL(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Stages(myStage), MouseX, MouseY, MOD_3D_Project.Project3D.DesignSections(mySectionParent))
        ' A non-negative index means a stage point was hit, and then no support or pile-cap test
        ' runs.
        If si >= 0 Then
            strToolTipAxialCapacity = "StagePoint: " & si
        Else '---------------detect if mouse pointer is over a support
            ' Mode 0 tests supports against the current section's ground profile, and mode 1 tests
            ' pile caps in the footings. Any other mode leaves HasToolTip False, so the tooltip is
            ' hidden.
            If MOD_3D_Project.Project3D.DesignSections(mySectionParent).DeepFNDanalysisMode = 0 Then
                ' Results are read only for a calculated stage. Otherwise the hit is used only for
                ' the helical form and no tooltip text is built.
                If MOD_3D_Project.Project3D.DesignSections(mySectionParent).Stages(myStage).IsCalculated Then
                    si = ProfileHitDetector.DetectSupport(MOD_3D_Project.Project3D.DesignSections(mySectionParent), MOD_3D_Project.Project3D.DesignSections(nSectionCur).GroundProfile, MouseX, MouseY)
                    If si >= 0 Then
                        ' The Integer 1 converts to True for the Boolean flag.
                        HasToolTip = 1
                        ' The boring number goes first. The string is still empty at this point
                        ' because the stage-point test missed.
                        strToolTipAxialCapacity = "Boring no: " & si & ControlChars.NewLine & strToolTipAxialCapacity
                        ' Load and capacity lines are added only when the support is active in the
                        ' displayed stage. An inactive support gets a single status line.
                        If MOD_3D_Project.Project3D.DesignSections(mySectionParent).Anchors3(si).IsActive(myStage) Then
                            ' A failure in any lookup keeps the lines already appended and drops
                            ' the rest. For example, a missing PallGEO entry leaves only the Axial
                            ' Load line.
                            Try
                                strToolTipAxialCapacity &= "Axial Load: " & Math.Round(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Anchors3(si).MyRes.Fx(myStage), 1) & MOD_3D_Project.GeneralInfo.DefaultLoadUnit & ControlChars.NewLine
                                ' Geotechnical and structural capacities share one line, split by
                                ' a slash. Each is rounded to one decimal, so 152.46 becomes
                                ' 152.5, and the project's default load unit is appended.
                                strToolTipAxialCapacity &= "Axial Capacity: " & Math.Round(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Anchors3(si).MyRes.PallGEO(myStage), 1) & MOD_3D_Project.GeneralInfo.DefaultLoadUnit & "   /   " & Math.Round(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Anchors3(si).MyRes.PallSTR(myStage), 1) & MOD_3D_Project.GeneralInfo.DefaultLoadUnit & ControlChars.NewLine
                                ' The ratio keeps two decimals, so 0.8765 shows as 0.88. It ends
                                ' the text without a line break.
                                strToolTipAxialCapacity &= "Stress Ratio: " & Math.Round(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Anchors3(si).MyRes.StressCheck(myStage), 2)
                            Catch ex As Exception
                            End Try
                        Else
                            strToolTipAxialCapacity &= "Boring not active" & ControlChars.NewLine
                        End If
                        ' Storing the hit index before the menu opens lets the support menu
                        ' handlers act on this boring. The menu opens at AnchorPoint.
                        If ShowContextMenu Then
                            SelectedSupportIndex = si
                            ItemMenu.Show(Me, AnchorPoint)
                        End If
                        ' HelicalPending is cleared right after the form object is built, so one
                        ' request is used by the first support hover only.
                        If HelicalPending And HelicalEnabled Then
                            Dim frm As New FRM_HelicalPileSupport(si, myStage, nSectionCur, showStagedFooting)
                            HelicalPending = False
                        End If
                    End If
                Else
                    '---------------detect if mouse pointer is over a support
                    si = ProfileHitDetector.DetectSupport(MOD_3D_Project.Project3D.DesignSections(mySectionParent), MOD_3D_Project.Project3D.DesignSections(nSectionCur).GroundProfile, MouseX, MouseY)
                    ' Same use-once handling as for a calculated stage. Here si is passed exactly
                    ' as DetectSupport returned it.
                    If HelicalPending And HelicalEnabled Then
                        Dim frm As New FRM_HelicalPileSupport(si, myStage, nSectionCur, showStagedFooting)
                        HelicalPending = False
                    End If
                End If
            ElseIf MOD_3D_Project.Project3D.DesignSections(mySectionParent).DeepFNDanalysisMode = 1 Then
                '---------------------be sure mouse pointer is not over a PileCap argument
                si = PathDetection.DetectPileCapPixel(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Footings, AnchorPoint.X, AnchorPoint.Y, showStagedFooting)
                ' Pile-cap tests use AnchorPoint, while the stage-point and support tests above
                ' use MouseX and MouseY. A hit shows the cap index and the footing name.
                If si >= 0 Then
                    strToolTipAxialCapacity = "PileCap no: " & si & "; Footing name: " & MOD_3D_Project.Project3D.DesignSections(mySectionParent).Footings(si).Name
                    HasToolTip = 1
                End If
                ' Footing-pile detection receives the cap index si. The value it returns indexes
                ' Footings, and si indexes that footing's Piles.
                Try
                    Dim PilePC As Integer = -1
                    PilePC = PathDetection.DetectPileCapandFootingPilePixel(MOD_3D_Project.Project3D.DesignSections(mySectionParent).Footings, AnchorPoint.X, AnchorPoint.Y, showStagedFooting, si)
                    ' A pile hit replaces the pile-cap text rather than adding to it, and both
                    ' indices must be non-negative. Index errors are swallowed, which leaves the
                    ' pile-cap text in place.
                    If PilePC >= 0 And si >= 0 Then
                        strToolTipAxialCapacity = "Footing name: " & MOD_3D_Project.Project3D.DesignSections(mySectionParent).Footings(PilePC).Name & "; Boring name: " & MOD_3D_Project.Project3D.DesignSections(mySectionParent).Footings(PilePC).Piles(si).Element.MyPile.Name
                        HasToolTip = 1
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Only a hit on a support in a calculated stage, a pile cap or a footing pile sets
        ' HasToolTip. Every other case hides the tooltip.
        If HasToolTip Then
            Try
                HintToolTip.SetToolTip(Me, strToolTipAxialCapacity)
                ' SetToolTip stores the hover text. Show places it at AnchorPoint, shifted down by
                ' an offset and kept for a duration in milliseconds; both values come from
                ' NumericConstants.
                HintToolTip.Show(strToolTipAxialCapacity, Me, AnchorPoint.X, AnchorPoint.Y + NumericConstants.GetInt(76), NumericConstants.GetInt(3809))
                HintToolTip.Active = True
            Catch ex As Exception
            End Try
        Else
            ' Clearing the text as well as hiding it keeps the previous object's tooltip from
            ' coming back when the pointer rests on an empty part of the drawing.
            Try
                HintToolTip.SetToolTip(Me, "")
                HintToolTip.Hide(Me)
            Catch ex As Exception
            End Try
        End If
    End Sub
    '***************************************
    'Menu Item Squares
    '***********************************
    Private Sub ActivateSupport_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ActivateSupportItem.Click
        '---------------------------------------------cSupport, activate for this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' The displayed stage comes from nSectionCur, while the support and the stage count come
        ' from the parent section. Passing CurrentStage as both bounds limits the change to that
        ' one stage, so stage 3 gives bounds 3 and 3.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(True, False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        ' Clearing the global calculated flag marks the existing results as out of date after the
        ' activation change.
        UnitConversions.IsCalculated = False
        ' Links are re-examined on the parent section after the change and before the redraw. The
        ' handlers below keep the same order.
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        ' Invalidating the parent form queues a repaint of the host, while the direct
        ' DrawRoutines123 call redraws this control at once. ParentForm must not be Nothing, so
        ' the control has to be hosted on a form.
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***********************************
    ' Menu Item Squares
    '***********************************
    Private Sub DeactivateSupport_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DeactivateSupportItem.Click
        '---------------------------------------------cSupport, deactivate for this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Same single-stage bounds as activation, with False to switch the support off.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(False, False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        UnitConversions.IsCalculated = False
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub ActivateFromStage_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ActivateFromStageItem.Click
        '---------------------------------------------cSupport, activate for all stages >= this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Runs from the displayed stage to the end. With CurrentStage 3 and Nstages 8 the bounds
        ' are 3 and 8.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(True, False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        UnitConversions.IsCalculated = False
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub DeactivateFromStage_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DeactivateFromStageItem.Click
        '---------------------------------------------cSupport, deactivate for all stages >= this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Mirrors ActivateFromStage_Click with False, over the same bounds from the current stage
        ' to Nstages.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(False, False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        UnitConversions.IsCalculated = False
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***************************************
    Private Sub ActivateBeforeStage_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ActivateBeforeStageItem.Click
        '---------------------------------------------cSupport, activate for all stages <= this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Runs from stage 0 up to the displayed stage, so CurrentStage 3 gives bounds 0 and 3.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(True, False, 0, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        UnitConversions.IsCalculated = False
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub DeactivateBeforeStage_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DeactivateBeforeStageItem.Click
        '---------------------------------------------cSupport, deactivate for all stages <= this stage
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Same bounds from 0 to the current stage, with False to switch the support off.
        MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(False, False, 0, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***************************************
    Private Sub ActivateAllStages_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ActivateAllStagesItem.Click
        '---------------------------------------------cSupport, Activate All Stages
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' A negative current stage skips the change, but the flags and the redraw below still run.
        ' Otherwise the bounds span 0 to the parent's Nstages.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(True, False, 0, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            UnitConversions.IsCalculated = False
            MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        End If
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub DeactivateAllStages_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DeactivateAllStagesItem.Click
        '--------------------------------------------cSupport, Deactivate All Stages
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Same guard as ActivateAllStages_Click. With Nstages 8 the support is switched off over
        ' bounds 0 and 8.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            MOD_3D_Project.Project3D.DesignSections(oMySection).Anchors3(SelectedSupportIndex).MyPile.ActivateSupportForStages(False, False, 0, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            UnitConversions.IsCalculated = False
            MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        End If
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***********************************
    Sub EditSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditSupportItem.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Declared without a value, so False is passed to the form.
        Dim showStagedFooting As Boolean
        Try
            ' The form is built for the support last chosen from the context menu. A constructor
            ' failure is reported in a message box, and the redraw still follows.
            Dim frm As New FRM_HelicalPileSupport(SelectedSupportIndex, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, nSectionCur, showStagedFooting)
        Catch ex As System.Exception
            MsgBox(ex.ToString, , "Mouse Move Error")
        End Try
        b_EsistonoMenu = True
        b_EsistonoMenuFiles = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***********************************
    'Menu Item Squares
    '***********************************
    Private Sub EditBoring_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles EditBoringItem.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' The boring form is built for the parent section's BoringIndex outside the Try, so only
        ' positioning, showing and disposal are guarded.
        Dim myform As New LayerData(MOD_3D_Project.Project3D.DesignSections(oMySection).BoringIndex, oMySection, True, True)
        Try
            ' The dialog is moved left and up from AnchorPoint by a fraction of its own width and
            ' height. The divisor comes from NumericConstants.
            myform.Left = CInt(AnchorPoint.X - myform.Width / NumericConstants.GetDouble(11))
            myform.Top = CInt(AnchorPoint.Y - myform.Height / NumericConstants.GetDouble(11))
            ' ShowDialog blocks until the form closes, so Dispose runs only after the user has
            ' finished with it.
            myform.ShowDialog()
            myform.Dispose()
        Catch ex As Exception
        End Try
        b_EsistonoMenu = True
        ' This handler sets MenuRedrawMode to 1, while the line-load handlers set it to 0.
        MenuRedrawMode = 1
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
#Region "Surcharge Click Menu Item"
    '***************************************
    'Menu Item Squares
    '***************************************
    Private Sub SUR_Activate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineFirstSource.Click
        '---------------------------------------------activate a surcharge
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            ' Surcharge activation takes the surcharge object plus the first and last stage. With
            ' the displayed stage as both bounds only that stage changes, and a bad
            ' SelectedSurchargeIndex is swallowed.
            MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), True, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        ' The link checks and the redraw run even when the activation threw.
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '***************************************
    Private Sub SUR_Deactivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineSecondSource.Click
        '---------------------------------------------deactivate a surcharge
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '*******************************
    'Menu Item Squares
    '*******************************
    Private Sub SUR_Edit_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles SurEditItem.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' The edit form receives the selected surcharge index, the displayed stage and the parent
        ' section index. Links are examined after the form is constructed.
        Dim frm As New FRM_EditSurfaceLoad(SelectedSurchargeIndex, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, oMySection)
        b_EsistonoMenu = True
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '********************************
    'Menu Item Squares
    Private Sub SUR_FromActivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineFirstTarget.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' With a negative stage no activation happens, but the flag, link check and redraw below
        ' still run. For example, stage 2 of 6 gives bounds 2 and 6.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            Try
                MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), True, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            Catch ex As Exception
            End Try
        End If
        b_EsistonoMenu = True
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub SUR_FromDeactivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineSecondTarget.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Unlike SUR_FromActivate_Click, the flag, link check and redraw are inside the guard, so
        ' a negative stage leaves the screen unchanged.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            Try
                MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            Catch ex As Exception
            End Try
            b_EsistonoMenu = True
            MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
            Me.ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub
    '*******************************
    'Menu Item Squares
    '*******************************
    Private Sub SUR_BeforeActivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineThirdTarget.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            ' The bounds run from stage 0 to the displayed stage, with no guard for a negative
            ' current stage.
            MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), True, 0, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        b_EsistonoMenu = True
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub SUR_BeforeDeactivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineFourthTarget.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), False, 0, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        b_EsistonoMenu = True
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '*******************************
    'Menu Item Squares
    '*******************************
    Private Sub SUR_AllActivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineFifthTarget.Click
        '--------------------------------------------surcharge, Activate All Stages
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' Every step, the redraw included, runs only for a non-negative stage. The bounds are 0
        ' and the parent's Nstages.
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            Try
                MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), True, 0, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            Catch ex As Exception
            End Try
            b_EsistonoMenu = True
            MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
            Me.ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub
    Private Sub SUR_AllDeactivate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineSixthTarget.Click
        '---------------------------------------------surcharge, Deactivate All Stages
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            Try
                MOD_DesignSection.ActivateSurcharge(MOD_3D_Project.Project3D.DesignSections(oMySection).Surcharges(SelectedSurchargeIndex), False, 0, MOD_3D_Project.Project3D.DesignSections(oMySection).Nstages)
            Catch ex As Exception
            End Try
            b_EsistonoMenu = True
            MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
            Me.ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub
#End Region
#Region "Line Load Click Men Item"
    Private Sub LineL_Act_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineActItem.Click
        '---------------------------------------------activate a line load
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            ' Geometry is used as the index into the parent section's LineLoads, and the single
            ' displayed stage is both bounds.
            SummaryTableBuilder.ActivateLineLoad(MOD_3D_Project.Project3D.DesignSections(oMySection).LineLoads(Geometry), True, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        ' MenuRedrawMode is reset to 0 after each line-load edit.
        MenuRedrawMode = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub LineL_Deact_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineDeactItem.Click
        '---------------------------------------------deactivate a line load
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        Try
            SummaryTableBuilder.ActivateLineLoad(MOD_3D_Project.Project3D.DesignSections(oMySection).LineLoads(Geometry), False, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        b_EsistonoMenu = True
        MenuRedrawMode = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    '*******************************
    'Menu Item Squares
    '*******************************
    Private Sub LineL_Edit_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineEditItem.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        ' The line-load edit form receives Geometry, the displayed stage and the parent section.
        ' No link check runs in this handler.
        Dim frm As New FRM_EditLineLoad(Geometry, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, oMySection)
        b_EsistonoMenu = True
        MenuRedrawMode = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
    Private Sub LineL_fromAct_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LineFromActItem.Click
        Dim oMySection As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nSectionCur)
        If MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage >= 0 Then
            Try
                ' The upper bound here is Nstages of the current section rather than of the
                ' parent. For example, CurrentStage 1 in a section with 4 stages gives bounds 1
                ' and 4.
                SummaryTableBuilder.ActivateLineLoad(MOD_3D_Project.Project3D.DesignSections(oMySection).LineLoads(Geometry), True, MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage, MOD_3D_Project.Project3D.DesignSections(nSectionCur).Nstages)
            Catch ex As Exception
            End Try
        End If
        b_EsistonoMenu = True
        MenuRedrawMode = 0
        MOD_DesignSection.ExamineAllLinks(oMySection, MOD_3D_Project.Project3D.DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
#End Region
End Class
