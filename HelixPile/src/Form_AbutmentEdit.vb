Public Class Form_AbutmentEdit
    Private abutmentData ' 0-й - Устой
    Public Sub New(ByRef abutment)
        ' Этот вызов является обязательным для конструктора форм Windows Forms
        InitializeComponent()

        ' Добавьте все инициализирующие компоненты после вызова InitializeComponent().
        Me.abutmentData = abutment
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub abutmentDeckCon_Click(sender As Object, e As EventArgs) Handles AbutmentDeckButton.Click

        Dim abutmentDeckConForm As New Form_AbutmentDeckConnection(Me.abutmentData)
        abutmentDeckConForm.ShowDialog()
    End Sub
End Class
