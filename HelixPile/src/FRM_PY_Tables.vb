' Shows a modal dialog with the P-y response of one design section and stage, both as a table and
' as curves in GraphPicker. The constructor fills the section list and selects the requested
' section and stage before opening the dialog, so the selection handlers have already run when it
' appears. Choosing a section reloads the stage list and resets it to the first stage. Choosing a
' stage refreshes the table and graph from the section's first Anchors3 pile. The counters iSS and
' iSS_AUX persist between redraws, so each added curve gets a different colour and symbol.
Partial Public Class FRM_PY_Tables

    ''' <summary>
    ''' Starts at -1 so that the first curve drawn uses symbol index 0 and red value 0. Once it
    ''' reaches 22 it wraps back to 1.
    ''' </summary>
    Private iSS As Integer = -1
    ''' <summary>
    ''' Cycles from 1 to 54 and drives the green and blue parts of each curve's colour.
    ''' </summary>
    Private iSS_AUX As Integer

#Region "CONSTRUCTOR"

    Public Sub New(ByRef DSindex As Integer, ByRef iST As Integer)
        InitializeComponent()
        ' Attached before the indices are set below, so that setting StageComboBox.SelectedIndex
        ' fills the table and graph for the initial stage.
        AddHandler StageComboBox.SelectedIndexChanged, AddressOf CBX_Stage_SelectedIndexChanged
        Dim DS = CountryLookup.DesignSections
        UpdateDS(DS)
        ' Setting this fires the section handler, which fills the stage list and selects stage 0
        ' before iST is applied.
        SectionComboBox.SelectedIndex = DSindex
        StageComboBox.SelectedIndex = iST
        ' Column 1 holds P and column 0 holds y, so each header gets its own unit entry.
        ResultsGrid.Columns(1).HeaderText += " (" & CountryLookup.GeneralInfo.unitTable(3) & ")"
        ResultsGrid.Columns(0).HeaderText += " (" & CountryLookup.GeneralInfo.unitTable(1) & ")"
        GraphPicker.showCheckVisible(False)
        GraphPicker.showPanel(False)
        ShowDialog()
    End Sub

#End Region 'CONSTRUCTOR

#Region "Methods"

    Private Sub UpdateDS(ByRef DS As SummaryTableBuilder.DesignSection())
        For i = 0 To DS.GetUpperBound(0)
            SectionComboBox.Items.Add(DS(i).Name)
        Next
    End Sub
    Private Sub CBX_DES_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionComboBox.SelectedIndexChanged
        If SectionComboBox.SelectedIndex < 0 Then Exit Sub
        UpdateSTG(CountryLookup.DesignSections(SectionComboBox.SelectedIndex))
        ' Selecting stage 0 fires the stage handler, so changing the section always redraws. This
        ' assumes the section has at least one stage.
        StageComboBox.SelectedIndex = 0
    End Sub
    Private Sub CBX_Stage_SelectedIndexChanged(sender As Object, e As EventArgs)
        If SectionComboBox.SelectedIndex < 0 OrElse StageComboBox.SelectedIndex < 0 Then Exit Sub
        Dim DS As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(SectionComboBox.SelectedIndex)
        UpdateMyTable(DS.Anchors3(0), StageComboBox.SelectedIndex)
        UpdateMyGraph(DS, StageComboBox.SelectedIndex)
    End Sub
    Private Sub UpdateSTG(ByRef DS As SummaryTableBuilder.DesignSection)
        StageComboBox.Items.Clear()
        For i = 0 To DS.Stages.Count - 1
            StageComboBox.Items.Add(DS.Stages(i).Name)
        Next
    End Sub
    ''' <summary>
    ''' Rows are cleared first, so a stage with no results, or with no y values, leaves the grid
    ''' empty.
    ''' </summary>
    Private Sub UpdateMyTable(ByRef rc As MOD_PileClass.Pile, ByRef iST As Integer)
        ResultsGrid.Rows.Clear()
        If rc.MyRes.ResultsExist(iST) Then
            If rc.MyRes.PYresponse(iST).y Is Nothing Then Exit Sub
            For j = 0 To rc.MyRes.PYresponse(iST).y.GetUpperBound(0)
                ResultsGrid.Rows.Add()
                ResultsGrid.Item(1, j).Value = Math.Round(rc.MyRes.PYresponse(iST).P(j), CountryLookup.GeneralInfo.RoundingDigits)
                ResultsGrid.Item(0, j).Value = Math.Round(rc.MyRes.PYresponse(iST).y(j), CountryLookup.GeneralInfo.Decimals_delta)
            Next
        End If
    End Sub

    Private Sub UpdateMyGraph(ByRef DS As SummaryTableBuilder.DesignSection, ByRef iST As Integer)
        ' When checked, every stage of the section is plotted with a section-and-stage title. When
        ' unchecked, only stage iST is plotted, titled "Tests".
        If AllStagesCheckBox.Checked Then
            UpdateMyGraphs(DS.Anchors3(0), DS)
        Else
            UpdateMyGraphs(DS.Anchors3(0), DS, False, iST)
        End If
    End Sub

    Private Sub UpdateMyGraphs(ByRef a() As SummaryTableBuilder.DesignSection)
        For i = 0 To a.GetUpperBound(0)
            UpdateMyGraphs(a(i).Anchors3(0), a(i))
        Next
    End Sub
    Private Sub UpdateMyGraphs(ByRef a As MOD_PileClass.Pile, ByRef b As SummaryTableBuilder.DesignSection)
        ' Runs from 0 through Nstages inclusive, and ResultsExist filters out stages that have no
        ' data.
        For j = 0 To a.Nstages
            UpdateMyGraphs(a, b, True, j)
        Next
    End Sub
    Private Sub UpdateMyGraphs(ByRef a As MOD_PileClass.Pile, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As Boolean, ByRef d As Integer)
        If a.MyRes.ResultsExist(d) Then
            If a.MyRes.PYresponse(d).y Is Nothing Then Exit Sub
            Dim title As String = "Tests"
            If c Then title = b.Name & " " & b.Stages(d).Name
            ' Example: on the first curve iSS goes from -1 to 0 and iSS_AUX from 0 to 1, which
            ' gives RGB (0, 16, 1) and symbol 0. The second curve gives (26, 32, 2) and symbol 1.
            iSS += 1
            iSS_AUX += 1
            If iSS_AUX > 54 Then iSS_AUX = 1
            Dim myColor As Color = Color.FromArgb(iSS * 26, iSS_AUX * 16, iSS_AUX)
            If iSS = 22 Then iSS = 1
            Dim aa As correlationControl.GraphCurve = New correlationControl.GraphCurve(title, myColor, a.MyRes.PYresponse(d).P, a.MyRes.PYresponse(d).y)
            aa.ShowMarker = False
            aa.Symbol = CType(iSS, ZedGraph.SymbolType)
            GraphPicker.addCurve(aa, False)
            ' Reset after every added curve so that the y axis stays in its normal, non-reversed
            ' direction.
            GraphPicker.GraphControl.GraphPane.YAxis.Scale.IsReverse = False
        End If
    End Sub

#End Region 'Methods

    Private Sub CHK_ShowAllDS_CheckedChanged(sender As Object, e As EventArgs) Handles ShowAllSectionsCheckBox.Click
        ' Redraws the graph using the current section and stage selections.
        UpdateMyGraph(CountryLookup.DesignSections(SectionComboBox.SelectedIndex), StageComboBox.SelectedIndex)
    End Sub
    Private Sub CHK_AllStages_CheckedChanged(sender As Object, e As EventArgs) Handles AllStagesCheckBox.Click
        UpdateMyGraph(CountryLookup.DesignSections(SectionComboBox.SelectedIndex), StageComboBox.SelectedIndex)
    End Sub
    Private Sub BTN_Copy_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        Try
            GeometryHelpers.CopyDataGridToClipBoard(ResultsGrid)
            MessageBox.Show("Tabla exportada al portapapeles", "Notificación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Shows the full exception text in place of the success message.
            MsgBox("Error: " & ex.ToString, MsgBoxStyle.OkOnly, "Notificación")
        End Try
    End Sub
    Private Sub CHK_ShowLoadTests_CheckedChanged(sender As Object, e As EventArgs) Handles ShowLoadTestsCheckBox.CheckedChanged
        UpdateMyGraph(CountryLookup.DesignSections(SectionComboBox.SelectedIndex), StageComboBox.SelectedIndex)
    End Sub


End Class
