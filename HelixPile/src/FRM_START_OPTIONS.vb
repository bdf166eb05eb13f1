''' <summary>
''' Start-up dialog that opens itself modally from its constructor, so constructing it blocks until
''' the user picks an option. Each choice button stores a code in OptSelected and hides the form,
''' which ends the modal display; the caller then reads OptSelected.
''' </summary>
Public Class FRM_START_OPTIONS
    ''' <summary>
    ''' Stays -1 when Continue is used, since that handler assigns nothing.
    ''' </summary>
    Public OptSelected As Integer = -1
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        If AppState.Enforce_IN_CHILE_FOR_SALE = True Then
            BackgroundPanel.Visible = True
            BottomPanel.Visible = False
            MyBase.Text = "Selección de opción"
        End If
        If AppState.Front_End_Debug_ Then MyBase.Text &= "   *"

        ' Add any initialization after the InitializeComponent() call.
        Me.ShowDialog()

    End Sub

    Private Sub RBTN_Wizard_Click(sender As Object, e As EventArgs) Handles WizardButton.Click
        OptSelected = 0
        ' Hiding rather than closing ends ShowDialog while keeping the form readable.
        Me.Hide()
    End Sub

    Private Sub BTN_Open_Click(sender As Object, e As EventArgs) Handles OpenButton.Click
        OptSelected = 1
        Me.Hide()
    End Sub

    Private Sub BTN_KnowledgeBase_Click(sender As Object, e As EventArgs) Handles KnowledgeBaseButton.Click
        OptSelected = NumericConstants.GetInt(3)
        Me.Hide()
    End Sub

    Private Sub BTN_Continue_Click(sender As Object, e As EventArgs) Handles ContinueButton.Click
        Me.Hide()
    End Sub

End Class
