''' <summary>
''' Form ti?n trình cho xu?t BOM hàng lo?t
''' </summary>
Public Class FRM_BatchProgress
    Inherits Form

    '---------------------------------------
    'Thu?c tính
    '---------------------------------------
    Public Property IsCancelled As Boolean = CBool(BinaryResources.GetInt(1))
    Public Property CurrentProjectName As String = ""
    Public Property StatusText As String = ""

    '---------------------------------------
    '2.Hàm kh?i t?o
    '---------------------------------------
    Friend Sub New()
        MyBase.New()
        ' Controls are built before the window properties are set, and all layout is done in code.
        InitializeProgressForm()
        Me.ShowIcon = CBool(BinaryResources.GetInt(1))
        Me.ShowInTaskbar = CBool(BinaryResources.GetInt(1))
        ' The three stored integers are used as red, green and blue components.
        Me.BackColor = Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.TopMost = CBool(BinaryResources.GetInt(0))
    End Sub

    '---------------------------------------
    'Kh?i t?o form ti?n trình
    '---------------------------------------
    Private Sub InitializeProgressForm()
        ' Form v?i progress bar 

        Me.Text = "Xu?t r?"
        Me.Size = New Size(BinaryResources.GetInt(861), BinaryResources.GetInt(41))
        StartPosition = CType(BinaryResources.GetInt(15), System.Windows.Forms.FormStartPosition)
        Me.FormBorderStyle = CType(BinaryResources.GetInt(2), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = CBool(BinaryResources.GetInt(1))
        Me.MinimizeBox = CBool(BinaryResources.GetInt(1))
        Me.ControlBox = CBool(BinaryResources.GetInt(1))

        ' Label tr?ng thái
        LblStatus = New Label
        LblStatus.Text = "Ð?ng x? lý..."
        LblStatus.Location = New Point(BinaryResources.GetInt(26), BinaryResources.GetInt(26))
        LblStatus.Size = New Size(BinaryResources.GetInt(808), BinaryResources.GetInt(42))
        LblStatus.Font = New Font("Segoe UI", BinaryResources.GetFloat(12), CType(BinaryResources.GetInt(0), FontStyle))

        LblProjectName = New Label
        LblProjectName.Text = "..."
        LblProjectName.Location = New Point(BinaryResources.GetInt(26), BinaryResources.GetInt(260))
        LblProjectName.Size = New Size(BinaryResources.GetInt(808), BinaryResources.GetInt(42))
        LblProjectName.Font = New Font("Segoe UI", BinaryResources.GetFloat(80))

        ProgressBar1 = New ProgressBar
        ProgressBar1.Location = New Point(BinaryResources.GetInt(26), BinaryResources.GetInt(379))
        ProgressBar1.Size = New Size(BinaryResources.GetInt(808), BinaryResources.GetInt(71))
        ProgressBar1.Style = CType(BinaryResources.GetInt(0), ProgressBarStyle)
        ' Minimum and starting Value use the same stored integer. Maximum shares GetInt(45) with
        ' the cap in UpdateProgress and the fill in SetCompleted.
        ProgressBar1.Minimum = BinaryResources.GetInt(1)
        ProgressBar1.Maximum = BinaryResources.GetInt(45)
        ProgressBar1.Value = BinaryResources.GetInt(1)

        LblProjectCount = New Label
        LblProjectCount.Text = "1/1"
        LblProjectCount.Location = New Point(BinaryResources.GetInt(26), BinaryResources.GetInt(35))
        LblProjectCount.Size = New Size(BinaryResources.GetInt(808), BinaryResources.GetInt(42))
        LblProjectCount.Font = New Font("Segoe UI", BinaryResources.GetFloat(80))
        LblProjectCount.TextAlign = CType(BinaryResources.GetInt(77), ContentAlignment)

        BtnCancel = New Button
        BtnCancel.Text = "H?y b?"
        BtnCancel.Location = New Point(BinaryResources.GetInt(345), BinaryResources.GetInt(307))
        BtnCancel.Size = New Size(BinaryResources.GetInt(364), BinaryResources.GetInt(76))

        ' Upper bound GetInt(16) − 1 gives GetInt(16) slots. Each control's stored index must be
        ' distinct and in range, or a control is overwritten or IndexOutOfRangeException is
        ' thrown. AddRange adds the controls in array order.
        Dim controlArray(BinaryResources.GetInt(16) - 1) As Control
        controlArray(BinaryResources.GetInt(1)) = LblStatus
        controlArray(BinaryResources.GetInt(0)) = LblProjectName
        controlArray(BinaryResources.GetInt(3)) = ProgressBar1
        controlArray(BinaryResources.GetInt(2)) = LblProjectCount
        controlArray(BinaryResources.GetInt(15)) = BtnCancel
        Me.Controls.AddRange(controlArray)
    End Sub

    '---------------------------------------
    'C?p nh?t ti?n trình
    '\---------------------------------------
    Public Sub UpdateProgress(currentIndex As Integer, totalCount As Integer, projectName As String, status As String)
        ' Calls from worker threads are marshalled with a blocking Invoke that re-enters this
        ' method on the UI thread. The Return stops the update from also running on the calling
        ' thread.
        If Me.InvokeRequired Then
            Me.Invoke(Sub() UpdateProgress(currentIndex, totalCount, projectName, status))
            Return
        End If

        ' The guard skips the bar update for small totals, including zero, so the division below
        ' cannot divide by zero. / gives a Double, and CInt rounds half to even. For example, with
        ' a scale of 100, 3 of 8 gives 37.5, which becomes 38. Results below Minimum are not
        ' capped and would throw.
        If totalCount > BinaryResources.GetInt(1) Then
            ProgressBar1.Value = Math.Min(BinaryResources.GetInt(45), CInt((currentIndex / totalCount) * BinaryResources.GetDouble(88)))
        End If

        LblProjectName.Text = $"{projectName}"
        LblStatus.Text = status
        LblProjectCount.Text = $"{currentIndex}/{totalCount}"
        ' Pumps pending messages so the labels repaint and a Cancel click can be handled when the
        ' caller loops on the UI thread.
        Application.DoEvents()
    End Sub

    '---------------------------------------
    'ÐÁNH D?U HOÀN THÀNH
    '---------------------------------------
    Public Sub SetCompleted(successCount As Integer, errorCount As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(Sub() SetCompleted(successCount, errorCount))
            Return
        End If

        ' Fills the bar to the same maximum used by UpdateProgress.
        ProgressBar1.Value = BinaryResources.GetInt(45)
        LblStatus.Text = "Hoàn thành"
        LblProjectName.Text = $"Thành công: {successCount} | L?i: {errorCount}"
        ' The button text doubles as the form's mode, and btnCancel_Click compares against this
        ' exact string.
        BtnCancel.Text = "ÐÓNG"
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        If BtnCancel.Text = "ÐÓNG" Then
            Me.Close()
        Else
            ' Disabling the button stops a second cancel request while the status shows stopping.
            IsCancelled = CBool(BinaryResources.GetInt(0))
            LblStatus.Text = "Ðang d?ng..."
            BtnCancel.Enabled = CBool(BinaryResources.GetInt(1))
        End If
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Unless the button shows this exact text, e.Cancel is set from a stored flag and the
        ' cancel handler runs with Nothing for sender and args before the base closing logic.
        If BtnCancel.Text <> "Ðóng" Then
            e.Cancel = CBool(BinaryResources.GetInt(0))
            btnCancel_Click(Nothing, Nothing)
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
