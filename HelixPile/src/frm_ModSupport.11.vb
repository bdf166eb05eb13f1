Imports DevExpress.Utils.Flyout
Imports DevExpress.Utils.Frames

Partial Public Class FRM_ModSupport
    Inherits Form
    ' Support type codes as the mode selector lists them (7 is the pile).
    Private Enum BaseSupportTypes
        Pile = 7
    End Enum


    ''' <summary>
    ''' Opens the support-type menu at a point built from the tab control, the button and two nested
    ''' group offsets, plus fixed offsets of 2 and 69. The point is relative to the form, since the
    ''' menu is shown with Me as its owner.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BTN_SupportType.Click
        Dim menuLocX As Integer = MainTabs2.Location.X + +BTN_SupportType.Location.X + 2
        Dim menuLocY As Integer = MainTabs2.Location.Y + FirstOffsetGroup.Top + SecondOffsetGroup.Top + 69
        RightClickMenu.Show(Me, menuLocX, menuLocY)
    End Sub

    ''' <summary>
    ''' Both menu items share this handler. Each item's Tag holds the angle text, which is copied
    ''' into AngleTextBox through late binding on sender. A new item needs only its Tag set and its
    ''' Click added to this Handles list.
    ''' </summary>
    Private Sub Right0DegToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrimaryMenuItem.Click, Right0DegAltMenuItem.Click
        AngleTextBox.Text = sender.Tag
    End Sub

    Private Sub BTN_ShowCalcs_Click(sender As Object, e As EventArgs) Handles ShowCalcsButton.Click


        ' Results are only opened for a load case whose design section has been calculated.
        ' Otherwise the click does nothing. The support is chosen by _supportIndex and the stage
        ' by _stage.
        If CountryLookup.Project3D.DesignSections(SelectedLoadCase).IsCalculated = True Then

            ' Any exception while building the critical results or the review form is shown with
            ' its full text in a message box and is not rethrown.
            Try
                Dim Paging As New FRM_XMLcalcReview(SelectedLoadCase, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Supports2(Me._supportIndex).GetXMLcriticalResults(Me._stage), UnitConversions.HeaderText, "GetXMLcriticalResults")

            Catch ex As Exception

                MsgBox(ex.ToString,, AppTitle & " Page Access")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' All flags start False, so every group not chosen by the current index is hidden again. An
    ''' index of -1 or above 10 leaves every flag False and hides all mode groups.
    ''' </summary>
    Private Sub CBX_SupportType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ModeSelector.SelectedIndexChanged

        Dim TB As Boolean = False
        Dim ST As Boolean = False
        Dim RK As Boolean = False
        Dim SL As Boolean = False
        Dim FD As Boolean = False
        Dim Sg As Boolean = False
        Dim WL As Boolean = False
        Dim ADV As Boolean = False
        Dim PL As Boolean = False
        Dim PC As Boolean = False
        Dim PM As Boolean = False
        Dim PY As Boolean = False
        Dim AddSec As Boolean = False


        Select Case ModeSelector.SelectedIndex
            Case 0 'Tieback
                TB = True

            Case 1 'Strut
                ST = True
                PM = True
                AddSec = True
                ' Strut, raker and slab show the base-slab check only when the section uses
                ' springs. The other modes always hide it.
                If CountryLookup.Project3D.DesignSections(SelectedLoadCase).UseSprings = True Then ADV = True


            Case 2 'Rakers
                RK = True
                PM = True
                AddSec = True
                If CountryLookup.Project3D.DesignSections(SelectedLoadCase).UseSprings = True Then ADV = True


            Case 3 'Slab
                SL = True
                If CountryLookup.Project3D.DesignSections(SelectedLoadCase).UseSprings = True Then ADV = True


            Case 4 'Fixed
                FD = True

            Case 5 'Spring
                Sg = True

            Case 6 'Wale support
                WL = True

            Case 7 'Pile
                PL = True

            ' Indices 8, 9 and 10 share the connection panel and the MSE group. They also pass the
            ' index on to RB_GRIDS_CheckedChanged.
            Case 8, 9, 10
                PC = True
                PY = True

                Call RB_GRIDS_CheckedChanged(True, ModeSelector.SelectedIndex)
        End Select


        If PC = True Then
            ConnectionPanel.Visible = True
        Else
            ConnectionPanel.Visible = False
        End If


        ' Every mode handler is called, each with its own flag, so switching modes hides the
        ' previous mode's controls as well as showing the new ones.
        RB_Tieback_CheckedChanged(TB)
        RB_Strut_CheckedChanged(ST)
        RB_Raker_CheckedChanged(RK)
        RB_Slab_CheckedChanged(SL)
        RB_Fixed_CheckedChanged(FD)
        RB_Spring_CheckedChanged(Sg)
        RB_WaleSupport_CheckedChanged(WL)
        SectionTypeCombo.Visible = AddSec
        ResultGroupBox.Visible = ST
        SpringGroup.Visible = PM
        TreatAsBaseSlabCheck.Visible = ADV

        RB_Pile_CheckedChanged(PL)

        MseGroup.Visible = PY
    End Sub

    ''' <summary>
    ''' Clears the error mark left by a rejected choice once the selector passes validation.
    ''' </summary>
    Private Sub CBX_Support_Type_Validated(sender As Object, e As EventArgs) Handles ModeSelector.Validated
        ErrorNotifier.SetError(sender, "")

    End Sub

    Private Sub CHK_AdjustStiffness_Click(sender As Object, e As EventArgs) Handles AdjustStiffnessCheck.Click
        StiffnessPanel.Visible = AdjustStiffnessCheck.Checked
    End Sub

    Private Sub CBX_Support_Type_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ModeSelector.Validating
        Dim NV As Boolean = False
        ' The type restriction is skipped only when both wall indices are non-negative and equal.
        ' For any other pair the right-wall check below runs.
        If _currentSettings.WallIndex >= 0 And _currentSettings.WallIndexEnd >= 0 Then
            If _currentSettings.WallIndex = _currentSettings.WallIndexEnd Then
                NV = True

            End If
        End If
        If NV = False Then
            Dim ErrD As String = ""
            Try


                If CountryLookup.Project3D.DesignSections(_sectionIndex).UseRightWall = True Then
                    Dim SupportType As Integer = sender.SelectedIndex

                    ' With a right wall, codes 2, 4, 5 and the pile code are refused. The message
                    ' box is shown, then the thrown exception is caught below, which cancels
                    ' validation so focus stays on the selector.
                    If SupportType = 2 Or SupportType = 4 Or SupportType = 5 Or SupportType = BaseSupportTypes.Pile Then

                        ErrD = "WallSegment Support Editor: " & ModeSelector.Items(SupportType) & " not permitted."

                        MsgBox(ErrD,, AppTitle & " Input Error")
                        Throw New Exception(ErrD)
                    End If


                End If

            Catch ex As Exception
                ' Any other exception in the block also cancels validation, with whatever error
                ' text ErrD holds at that point.
                e.Cancel = True
                ErrorNotifier.SetError(sender, ErrD)
            End Try

        End If
    End Sub

    Private Sub CHK_HydraulicStrut_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CHK_AdjustStiffness_CheckedChanged(sender As Object, e As EventArgs) Handles AdjustStiffnessCheck.CheckedChanged
        StiffnessPanel.Visible = AdjustStiffnessCheck.Checked
    End Sub

    Private Sub CHK_ShareLoad_CheckedChanged(sender As Object, e As EventArgs) Handles ShareLoadCheck.CheckedChanged
        ExtraPanel.Visible = ShareLoadCheck.Checked
    End Sub

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tracing is switched on when the form loads and off again in VisibleChanged when the form
        ' is hidden.
        EnableTracing = True
    End Sub

    Private Sub CBX_BaseReaction_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BaseReactionCombo.SelectedIndexChanged
        ' Only the option at index 2 shows the base reaction panel. Every other index, including
        ' -1, hides it.
        If BaseReactionCombo.SelectedIndex = 2 Then
            BaseReactionPanel.Visible = True
        Else
            BaseReactionPanel.Visible = False
        End If
    End Sub

    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then

            EnableTracing = False

        End If
    End Sub

    Private Sub CBX_PileTypeMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PileTypeCombo.SelectedIndexChanged
        Dim PV As Boolean = True
        ' The pile type panel is hidden only for index 1. Any other index, including no selection,
        ' shows it.
        If PileTypeCombo.SelectedIndex = 1 Then PV = False
        PileTypePanel.Visible = PV
    End Sub

    Private Sub CHK_SecondaryPY_CheckedChanged(sender As Object, e As EventArgs) Handles SecondaryPyCheck.CheckedChanged
        FooterPanel2.Visible = SecondaryPyCheck.Checked
    End Sub

    Private Sub CBX_MSE_ConnectStrengthType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConnectStrengthTypeCombo.SelectedIndexChanged
        Dim showHingePanel As Boolean = False
        Dim showFixedPanel As Boolean = False
        ' Index 1 shows only the hinge panel and index 2 only the fixed panel. Index 0 or any
        ' other value hides both, since both flags start False.
        Select Case ConnectStrengthTypeCombo.SelectedIndex
            Case 1

                showHingePanel = True


            Case 2

                showFixedPanel = True
            Case 0
        End Select
        MseHingePanel.Visible = showHingePanel
        MseFixedPanel.Visible = showFixedPanel
    End Sub
    Private Sub UpdateSharedSupList(ByRef SupCollection As List(Of SoilReinforcement.Support), ByRef UpdateCBX As ComboBox)
        ' CBXCol is the same Items collection, so clearing Items also empties it. The blank first
        ' entry shifts every support down one, so item k + 1 is support k. Its label gives the
        ' index, elevation Z and base offset X, each rounded to 3 decimals.
        Dim CBXCol As ComboBox.ObjectCollection = UpdateCBX.Items
        UpdateCBX.Items.Clear()
        UpdateCBX.Items.Add("")
        For i = 0 To SupCollection.Count - 1
            CBXCol.Add(i & ", Z = " & Math.Round(SupCollection(i).Elevation, 3) & " , X = " & Math.Round(SupCollection(i).BaseOffset, 3))

        Next

    End Sub

    Private Sub CHK_TreatAsBaseSlab_Click(sender As Object, e As EventArgs) Handles TreatAsBaseSlabCheck.Click
        BaseSlabGroup.Visible = TreatAsBaseSlabCheck.Checked
    End Sub
End Class
