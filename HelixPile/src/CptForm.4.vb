Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports ZedGraph

Partial Public Class CptForm
    Inherits System.Windows.Forms.Form

    ' Lista degli elementi nel Listbox

    Private Sub BTN_ImportGreg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportGregButton.Click
        ' Each import button only sets the dialog filter and shows the dialog. The reading happens
        ' in the FileOk handler, which picks the importer from the file extension, not from the
        ' button that was pressed.
        CptOpenFileDialog.Filter = "Greg Drilling Record (*.vgf)|*.vgf"
        CptOpenFileDialog.ShowDialog()
    End Sub
    Private Sub BTN_ACS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcsButton.Click
        ' In the FileOk handler, a name ending in .cpt is read by ImportGregDrillingRecord.
        CptOpenFileDialog.Filter = "CPT file Description (*.cpt)|*.cpt"
        CptOpenFileDialog.ShowDialog()
    End Sub

    Private Sub BTN_GEF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GefButton.Click
        CptOpenFileDialog.Filter = "GEF Files (*.gef)|*.gef"
        CptOpenFileDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs after the user accepts a file. It builds a sounding in the project's unit system, reads
    ''' it through file number 1, appends it to _cptRecords and the list, then selects and shows it.
    ''' ID_NEW is the index the record will get: with 3 soundings it is 3, and the default name is
    ''' "CPT4".
    ''' </summary>
    Private Sub OpenfileCPT_Ok(ByVal sender As Object, ByVal e As CancelEventArgs) Handles CptOpenFileDialog.FileOk
        Dim ID_NEW As Integer = -1
        ID_NEW = _cptRecords.Count
        Dim CPT_foo As CptAnalysis.CptSounding = New CptAnalysis.CptSounding(CountryLookup.Project3D.GeneralInfo.UnitSystem)
        Try
            ' The importers are handed channel number 1 and read from it; the Finally block closes
            ' the channel even if an importer throws.
            FileOpen(1, CptOpenFileDialog.FileName, OpenMode.Input)
            ' The name is upper-cased before the test, so "x.gef" matches too. Any other
            ' extension, including .vgf and .txt, goes to ImportGeneralTab.
            If CptOpenFileDialog.FileName.ToUpper.EndsWith(".CPT") Then
                CPT_foo.ImportGregDrillingRecord(1, CountryLookup.Project3D.GeneralInfo)
                CPT_foo.Name = "CPT" & CStr(ID_NEW + 1)
            ElseIf CptOpenFileDialog.FileName.ToUpper.EndsWith(".SVC") Then
                ' No default name is set here; if the importer leaves the name empty,
                ' UpdateCPTform later replaces it with "Nothing".
                CPT_foo.ImportAcsDrillingRecord(1, CountryLookup.Project3D.GeneralInfo)
            ElseIf CptOpenFileDialog.FileName.ToUpper.EndsWith(".GEF") Then
                CPT_foo.ImportGEFDrillingRecord(1, CountryLookup.Project3D.GeneralInfo)
                CPT_foo.Name = "CPT" & CStr(ID_NEW + 1)
            Else
                CPT_foo.ImportGeneralTab(1, CountryLookup.Project3D.GeneralInfo)
                CPT_foo.Name = "CPT" & CStr(ID_NEW + 1)
            End If
            ID_NEW = _cptRecords.Count
            FileClose(1)
            ID_NEW = _cptRecords.Count

        Catch exc As Exception
        Finally
            FileClose(1)
        End Try

        ' ID_NEW comes from Count, so it is never negative. The sounding is added even when the
        ' import threw, with whatever the importer had filled in.
        If ID_NEW >= 0 Then

            _cptRecords.Add(CPT_foo)
            BoringList.Items.Add(CPT_foo.Name)
            ' The list item was appended at position ID_NEW, and _cptRecords grew at the same
            ' time, so this index selects the new sounding in both.
            Me.BoringList.SelectedIndex = ID_NEW
            EnableCPTforms(True)
            UpdateCPTform(_cptRecords(ID_NEW))
            UpdateGrids(_cptRecords(ID_NEW))

        End If
    End Sub

    Private Sub BTN_ImportTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportTabButton.Click
        ' Chr(42) is '*', so the filter reads "CPT file*.txt|*.txt".
        CptOpenFileDialog.Filter = "CPT file" & Chr(42) & ".txt" & "|" & Chr(42) & ".txt"
        CptOpenFileDialog.ShowDialog()
    End Sub

    Private Sub BTN_Ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' Hides instead of closing, so ShowDialog in New(n) returns and the form's fields can
        ' still be read afterwards.
        Me.Hide()
    End Sub

    Private Sub BTN_ProcessCPT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProcessCptButton.Click
        ' Uses the selected sounding; -1 (no selection) skips processing.
        Dim ID_At_working As Integer = BoringList.SelectedIndex
        Try
            If ID_At_working >= 0 Then
                ' The water height is taken from the first design section only.
                Call _cptRecords(ID_At_working).ProcessProperties(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.DesignSections(0).Water.Height)
                UpdateCPTform(_cptRecords(ID_At_working))
            End If
        Catch exc As Exception
            MsgBox(exc.ToString, , My.Resources.Bloader)
        End Try

    End Sub



    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tracing is turned on at load and turned off whenever the form becomes hidden.
        VoiceCommands.EnableTracing = True
    End Sub

    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            VoiceCommands.EnableTracing = False
        End If
    End Sub

    ' The list, the fields and the grids of the form filled from the soundings, as FRM_CPT2 fills its own
    Private Sub UpdateCPTList(ByRef a As List(Of CptAnalysis.CptSounding))
        ' Rebuilds the list in record order, so list index j-1 matches a(j-1); the handlers rely
        ' on this when they index _cptRecords by SelectedIndex.
        BoringList.Items.Clear()
        For j = 1 To a.Count
            BoringList.Items.Add(a(j - 1).Name)
        Next
    End Sub
    Private Sub UpdateCPTform(a As CptAnalysis.CptSounding)
        WaterDepthTextBox.Text = a.WaterDepth
        TestDepthTextBox.Text = a.Test_Depth
        NktTextBox.Text = a.BearingCapacityFactor
        XTextBox.Text = a.CoordinateX
        YTextBox.Text = a.CoordinateY
        ZTextBox.Text = a.CoordinateZ
        ' An empty name is replaced in the sounding itself, not only in the text box.
        If a.Name = "" Then a.Name = "Nothing"
        NameTextBox.Text = a.Name
        Try
            UpdateGrids(a)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UpdateGrids(ByRef a As CptAnalysis.CptSounding)
        ' Both grids get one empty row per log point, for example 10 rows when the upper bound is
        ' 9. No cell values are written here.
        CptGrid.Rows.Clear()
        ResultsGrid.Rows.Clear()
        For row = 0 To a.LogPoints.GetUpperBound(0)
            CptGrid.Rows.Add()
            ResultsGrid.Rows.Add()
        Next
    End Sub
    Private Sub ChangeGRDcptHeadersUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)
        DepthLabel.Text = a.Panel
        ValueLabel.Text = a.Panel
    End Sub



End Class
