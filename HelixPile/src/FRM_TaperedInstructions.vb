''' <summary>
''' Holds a tab control whose pages are switched by the Back and Next buttons, plus two buttons that
''' close the form; tab sizing is set in the constructor.
''' </summary>
Public Class FRM_TaperedInstructions
    Public Sub New()
        InitializeComponent()

        ' This must follow InitializeComponent, because InstructionTabs is created there and is
        ' Nothing before it.
        InstructionTabs.ItemSize = New Size(NumericConstants.GetInt(1), NumericConstants.GetInt(0))
        InstructionTabs.SizeMode = CType(NumericConstants.GetInt(3), TabSizeMode)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BackButton.Click
        ' Back and Next jump to fixed tab indices from NumericConstants rather than stepping from
        ' the current tab.
        InstructionTabs.SelectTab(NumericConstants.GetInt(0))
    End Sub

    ' Close button: close the form
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles NextButton.Click
        InstructionTabs.SelectTab(NumericConstants.GetInt(1))
    End Sub

    ' Close button: close the form
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles SecondCloseButton.Click
        Me.Close()
    End Sub


End Class
