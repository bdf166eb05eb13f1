Imports System.Xml
Public Class FRM_Node3D
    Public GetValues As Boolean
    Public ValsChanged As Boolean
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Edits three coordinates in place: the boxes show the caller's values and the dialog runs
    ''' modally. Only after OK are the boxes read back into the ByRef arguments, and ValsChanged is
    ''' set when any of the three differs from its old value.
    ''' </summary>
    Public Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double)
        InitializeComponent()
        InitFormLocale()
        XTextBox.Text = x1
        YTextBox.Text = y1
        ZTextBox.Text = z1
        XLabel.Text = CountryLookup.GeneralInfo().pan
        YLabel.Text = CountryLookup.GeneralInfo().pan
        ZLabel.Text = CountryLookup.GeneralInfo().pan
        ' Both buttons only hide the form, which ends ShowDialog; GetValues tells the two cases
        ' apart.
        Me.ShowDialog()
        If GetValues = True Then
            ' The old values are kept because the next lines overwrite the arguments.
            Dim xOld, yOld, zOld As Double
            xOld = x1
            yOld = y1
            zOld = z1
            x1 = XTextBox.Text
            y1 = YTextBox.Text
            z1 = ZTextBox.Text
            If xOld <> x1 Then ValsChanged = True
            If yOld <> y1 Then ValsChanged = True
            If zOld <> z1 Then ValsChanged = True
        End If
    End Sub
    Private Sub InitFormLocale()
        ' A localization failure is swallowed so the dialog still opens with its designer text.
        Try
            FormLocalizer.InitFormLocale(Me)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetValues = True
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub
    Public Sub Form_loading(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
    End Sub
End Class
