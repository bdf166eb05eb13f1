Partial Public Class TrapSetupForm
    ''' <summary>
    ''' Edits a table of staged loads one stage at a time. The constructor copies each load from the
    ''' calculator's Segments into Rows, sizes every per-stage array to the stage count, and lists
    ''' stages 0 to MyNstages in the combo box. Setting the combo index to 0 raises the change event
    ''' that shows stage 0. Before any stage switch, add or delete, ReadStage writes the grid back
    ''' into the stage held in MyStage, so no edit is lost. OK then hands Rows to the calculator.
    ''' </summary>
    Private MyLoads As SummaryTableBuilder.LoadCalculator
    Private MyNstages As Integer 'last stage index of the design section
    ''' <summary>
    ''' Stays -1 until the first ShowStage, so ReadStage skips the still empty grid on the first
    ''' selection.
    ''' </summary>
    Private MyStage As Integer = -1
    Private Rows As New List(Of Loads.StagedLoad) 'the edited copies, written back on OK

    Friend Sub New(ByRef LoadsTrap As SummaryTableBuilder.LoadCalculator, ByVal Nstages As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        MyLoads = LoadsTrap
        ' A negative count is clamped to 0, so stage 0 always exists.
        MyNstages = Math.Max(Nstages, 0)
        If MyLoads.Segments IsNot Nothing Then
            For Each s As Loads.StagedLoad In MyLoads.Segments
                Dim c As Loads.StagedLoad = s.copyme()
                RedimStages(c)
                Rows.Add(c)
            Next
        End If
        For i = 0 To MyNstages
            CBX_Stage.Items.Add("Stage " & i)
        Next
        CBX_Stage.SelectedIndex = 0
    End Sub

    'Each load holds one value a stage
    Private Sub RedimStages(ByRef s As Loads.StagedLoad)
        ' Loads already sized for this stage count are left alone. Otherwise all nine arrays get
        ' MyNstages + 1 slots, keeping old values; new slots are 0 or False. Example: bound 2 and
        ' MyNstages 4 adds inactive, zero stages 3 and 4, while bound 6 would drop stages 5 and 6.
        If s.IsActive IsNot Nothing AndAlso s.IsActive.GetUpperBound(0) = MyNstages Then Exit Sub
        ReDim Preserve s.Qxs(MyNstages)
        ReDim Preserve s.Qxf(MyNstages)
        ReDim Preserve s.Qys(MyNstages)
        ReDim Preserve s.Qyf(MyNstages)
        ReDim Preserve s.Qzs(MyNstages)
        ReDim Preserve s.Qzf(MyNstages)
        ReDim Preserve s.Li(MyNstages)
        ReDim Preserve s.Lf(MyNstages)
        ReDim Preserve s.IsActive(MyNstages)
    End Sub

    Private Sub ShowStage(ByVal stage As Integer)
        DGR.Rows.Clear()
        For Each s As Loads.StagedLoad In Rows
            DGR.Rows.Add(s.name, s.IsActive(stage), s.Li(stage), s.Lf(stage), s.Qxs(stage), s.Qxf(stage), s.Qys(stage), s.Qyf(stage), s.Qzs(stage), s.Qzf(stage))
        Next
        MyStage = stage
    End Sub

    Private Sub ReadStage()
        If MyStage < 0 Then Exit Sub
        DGR.EndEdit()
        For i = 0 To Rows.Count - 1
            ' Grid row i matches Rows(i) because ShowStage adds rows in list order.
            Dim r As DataGridViewRow = DGR.Rows(i)
            Dim s As Loads.StagedLoad = Rows(i)
            s.name = CStr(r.Cells(0).Value)
            s.IsActive(MyStage) = CBool(r.Cells(1).Value)
            ' Val yields 0 for empty or non-numeric text instead of throwing.
            s.Li(MyStage) = Val(r.Cells(2).Value)
            s.Lf(MyStage) = Val(r.Cells(3).Value)
            s.Qxs(MyStage) = Val(r.Cells(4).Value)
            s.Qxf(MyStage) = Val(r.Cells(5).Value)
            s.Qys(MyStage) = Val(r.Cells(6).Value)
            s.Qyf(MyStage) = Val(r.Cells(7).Value)
            s.Qzs(MyStage) = Val(r.Cells(8).Value)
            s.Qzf(MyStage) = Val(r.Cells(9).Value)
        Next
    End Sub

    Private Sub CBX_Stage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_Stage.SelectedIndexChanged
        ReadStage()
        ShowStage(CBX_Stage.SelectedIndex)
    End Sub

    Private Sub BTN_Add_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Add.Click
        ReadStage()
        Dim s As New Loads.StagedLoad(MyNstages + 1)
        ' The third load added to two existing ones is named "Load 3".
        s.name = "Load " & (Rows.Count + 1)
        For i = 0 To MyNstages
            s.IsActive(i) = True
        Next
        Rows.Add(s)
        ShowStage(MyStage)
    End Sub

    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Delete.Click
        If DGR.CurrentRow Is Nothing Then Exit Sub
        ' Pending edits are read first, while the grid rows still line up with Rows.
        ReadStage()
        Rows.RemoveAt(DGR.CurrentRow.Index)
        ShowStage(MyStage)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNOk.Click
        ReadStage()
        ' The list itself is assigned, so the calculator ends up holding these edited objects.
        MyLoads.Segments = Rows
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
