''' <summary>
''' Fills a grid with the torque installation table of the first anchor in design section nDES, but
''' only when the section and its torque are calculated; otherwise the grid stays empty. The
''' constructor then shows the form modally and returns only after it closes. A menu item copies the
''' grid to the clipboard.
''' </summary>
Public Class FRM_TorqueTable

    Public Sub New(ByVal nDES As Integer)


        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Dim strTable(,) As String
        If CountryLookup.DesignSections(nDES).IsCalculated Then
            If CountryLookup.DesignSections(nDES).Anchors3(1).MyRes.TorqueIsCalculated Then
                Call CountryLookup.DesignSections(nDES).Anchors3(1).MyRes.GenerateTorqueInstallationTable(strTable)
                SummaryTableBuilder.GenerateGridFromString(TorqueGrid, strTable, False, False)
            End If
        End If

        Me.ShowDialog()

    End Sub

    Private Sub CopyTableToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyTableMenuItem.Click
        CopyDataGridToClipBoard(TorqueGrid)
    End Sub
End Class
