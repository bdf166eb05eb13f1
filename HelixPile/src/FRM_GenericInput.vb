' A plain window that asks the user for one text value: a title, a prompt, the current value to edit,
' OK and Cancel. FRM_Main's design-section rename opens it as New FRM_GenericInput(title, prompt, value),
' reads ShowDialog's answer and getValue(). No file held it; written from its caller.
Public Class FRM_GenericInput
    Inherits System.Windows.Forms.Form

    Private ReadOnly PromptLabel As New System.Windows.Forms.Label()
    Private ReadOnly ValueBox As New System.Windows.Forms.TextBox()
    Private ReadOnly OkButton As New System.Windows.Forms.Button()
    Private ReadOnly CancelButtonItem As New System.Windows.Forms.Button()

    Public Sub New(ByVal title As String, ByVal prompt As String, ByVal value As String)
        Me.Text = title
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New System.Drawing.Size(360, 110)

        PromptLabel.Text = prompt
        PromptLabel.SetBounds(12, 10, 336, 20)
        ValueBox.Text = value
        ValueBox.SetBounds(12, 34, 336, 20)
        OkButton.Text = "OK"
        OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        OkButton.SetBounds(192, 72, 75, 26)
        CancelButtonItem.Text = "Cancel"
        CancelButtonItem.DialogResult = System.Windows.Forms.DialogResult.Cancel
        CancelButtonItem.SetBounds(273, 72, 75, 26)

        Me.Controls.AddRange(New System.Windows.Forms.Control() {PromptLabel, ValueBox, OkButton, CancelButtonItem})
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButtonItem
    End Sub

    ' The value in the box when the window closed.
    Public Function getValue() As String
        Return ValueBox.Text
    End Function
End Class
