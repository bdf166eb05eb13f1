' Edits a graph series style inside the constructor that takes the style object: it loads the
' style into the controls through GraphDrawing2.LoadGraphSeriesForm, shows itself modally, copies
' the control values back through GetGraphSeriesForm only if OK was pressed, and then disposes
' itself. The XML constructor builds the form only to register its controls into an XML document.
' While the dialog is open, the handlers pick colors, toggle the back-color button and validate
' combo text. Most of them also clear LineCustomRadio when a setting changes. IsOK is the only
' state linking the OK button to the write-back.
Imports System.ComponentModel
Public Class MODIFY_GraphSeries

    Dim currentSeries As New GraphDrawing2.SeriesStyle

    Dim Index As Integer

    ''' <summary>
    ''' Set only by the OK button, and read after ShowDialog returns.
    ''' </summary>
    Private IsOK As Boolean = False

    ' THIS IS FOR DOC HELP TOPIC OF THE FORM
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Records the form's controls under node in xDoc; no dialog is shown on this path.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByRef MyD As Object)
        MyBase.New()

        ' CType throws if MyD is not a SeriesStyle, so the form is never built for another object
        ' type.
        currentSeries = CType(MyD, GraphDrawing2.SeriesStyle)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because the controls must exist before their text can be
        ' set.
        InitFormLocale()

        ' Filling the controls before ShowDialog makes the dialog open with the style's current
        ' values.
        GraphDrawing2.LoadGraphSeriesForm(Me, MyD)
        '
        Me.ShowDialog()

        ' ShowDialog blocks until the form closes, so the write-back into MyD happens only after
        ' an OK close.
        If IsOK Then GraphDrawing2.GetGraphSeriesForm(Me, MyD)


        'wait until form close 
        Me.Dispose()

    End Sub

    'Color
    Private Sub BTN_LineColor_Click(ByVal a As Object, ByVal b As EventArgs) Handles LineColorButton.Click
        Dim dg As New ColorDialog
        dg.AllowFullOpen = True
        dg.ShowHelp = False

        ' Seeding the dialog with the button color means a cancelled ColorDialog leaves the button
        ' color unchanged at the next line.
        dg.Color = LineColorButton.BackColor
        dg.ShowDialog()
        LineColorButton.BackColor = dg.Color

        LineCustomRadio.Checked = False
    End Sub
    Private Sub BTN_MarkForeColor_Click(ByVal a As Object, ByVal b As EventArgs) Handles MarkForeColorButton.Click
        Dim dg As New ColorDialog
        dg.AllowFullOpen = True
        dg.ShowHelp = False

        dg.Color = MarkForeColorButton.BackColor
        dg.ShowDialog()
        MarkForeColorButton.BackColor = dg.Color

        LineCustomRadio.Checked = False
    End Sub
    Private Sub BTN_MarkBackColor_Click(ByVal a As Object, ByVal b As EventArgs) Handles MarkBackColorButton.Click
        Dim dg As New ColorDialog
        dg.AllowFullOpen = True
        dg.ShowHelp = False

        dg.Color = MarkBackColorButton.BackColor
        dg.ShowDialog()
        MarkBackColorButton.BackColor = dg.Color

        LineCustomRadio.Checked = False
    End Sub
    Private Sub CHK_NoBackColor_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles NoBackColorCheck.CheckedChanged
        ' a is late-bound, so Checked is resolved at run time on the sending check box.
        If a.Checked = True Then
            MarkBackColorButton.Enabled = False
        Else
            MarkBackColorButton.Enabled = True
        End If
        LineCustomRadio.Checked = False
    End Sub
    Private Sub ValidatePositiveNumber(ByVal a As Object)
        ' Empty text is rejected; "abc" fails IsNumeric, and "-3" passes IsNumeric but CLng gives
        ' -3, which throws.
        If a.Text.Length = 0 Then
            Throw New Exception("数据无效")
        End If
        'IF SENDER IS TEXTBOX
        Dim blnIsNumber As Boolean = IsNumeric(CStr(a.Text))
        If blnIsNumber = False Then
            Throw New Exception("数据无效")
        Else
            If blnIsNumber = True Then
                If CLng(a.Text) < 0 Then
                    Throw New Exception("数字必须为正")
                End If
            End If
        End If
    End Sub
    Private Sub ValidateNumber(ByVal a As Object)
        If a.Text.Length = 0 Then
            ' Unlike the positive check, empty text is replaced with "2" rather than rejected.
            a.Text = "2"
            Exit Sub
        End If
        'IF SENDER IS TEXTBOX
        Dim blnIsNumber As Boolean = IsNumeric(CStr(a.Text))
        If blnIsNumber = False Then
            Throw New Exception("数据无效")
        End If
    End Sub
    Private Sub LineT_Validated(ByVal a As Object, ByVal b As EventArgs) Handles LineTypeCombo.Validated, MarkSizeCombo.Validated
        ' Clears the message set by the Validating handler once the combo text passes.
        InputErrorProvider.SetError((CType(a, Control)), "")
        LineCustomRadio.Checked = False
    End Sub
    Private Sub LineT_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles LineTypeCombo.Validating, MarkSizeCombo.Validating
        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            ' Cancelling keeps focus in the combo until its text passes the check.
            b.Cancel = True
            InputErrorProvider.SetError((CType(a, Control)), ex.Message)
        End Try
    End Sub
    Private Sub LIST_Dash_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles LineList.SelectedIndexChanged
        LineCustomRadio.Checked = False
    End Sub
    Private Sub CBX_MarkSize_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles MarkSizeCombo.SelectedIndexChanged
        LineCustomRadio.Checked = False
    End Sub

    Public Sub BTNok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        IsOK = True
        Me.Close()
    End Sub

    Private Sub BTNcancel_Click(ByVal a As Object, ByVal b As EventArgs) Handles CancelButton.Click
        Me.Dispose()
    End Sub

    Private Sub InitFormLocale()

        '初始化窗体字符
        FormLocalizer.InitFormLocale(Me)
        '

    End Sub

End Class
