Public Class AboutForm

    Public Sub New(ByVal MyTabPage As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        MainTabs.SelectedIndex = MyTabPage
        VersionLabel.Text = CStr(UnitConversions.MyVersion)
        Me.Text = UnitConversions.AppTitle
        ' Add any initialization after the InitializeComponent() call.
        Me.ShowDialog()

    End Sub


    Private Sub BTNok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Me.Dispose()
    End Sub

End Class
