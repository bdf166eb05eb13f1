''' <summary>
''' Modal dialog that asks for a non-negative number and hands it back through a ByRef argument. The
''' numeric constructor shows the form, blocks until OK or Cancel hides it, then writes the box's
''' value back only if OK was pressed. While the user types, the Validating handler keeps focus in
''' the box and shows an error icon until the text is non-empty, numeric and not negative. The XML
''' constructor only localizes the form and adds its controls to the given node.
''' </summary>
Public Class FRM_Snap
    Inherits System.Windows.Forms.Form

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Set only by OK; the caller's variable keeps its old value otherwise.
    ''' </summary>
    Private GetVals As Boolean = False

    Public Sub New(ByRef MySNAP As Double)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()

        ' Add any initialization after the InitializeComponent() call.
        Me.ShowDialog()
        Dim value As Double = InputBox.Text
        If GetVals Then MySNAP = value
        Me.Dispose()
    End Sub

    Private Sub ValidatePositiveNumber(ByVal a As Object)
        If a.Text.Length = 0 Then Throw New Exception("Wrong Value")

        Dim ParsOK As Boolean = IsNumeric(CStr(a.Text))

        If Not ParsOK Then Throw New Exception("Parse Exception")

        If ParsOK AndAlso CLng(a.Text) < 0 Then
            Throw New Exception("Error")
        End If

    End Sub

    Private Sub TXT_Pr1_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles InputBox.Validated
        ErrorNotifier.SetError(a, "")
    End Sub

    Private Sub TXT_Pr1_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles InputBox.Validating
        Try
            ValidatePositiveNumber(a)
        Catch e As System.Exception
            ' Cancelling blocks leaving the box; the icon shows which check failed.
            b.Cancel = True
            ErrorNotifier.SetError(a, e.Message)
        End Try
    End Sub

    Private Sub BTNok_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
