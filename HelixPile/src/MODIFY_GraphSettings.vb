''' <summary>
''' A modal dialog for editing a GraphDrawing2.GraphSettings object: it copies the object's values
''' into its controls, lets the user change them, and writes them back into the same object only
''' when OK is pressed. The second constructor runs the whole cycle in order: locale setup, load,
''' ShowDialog, conditional write-back, then Dispose. Pen dash styles travel as list indices through
''' MyDashType and SetDashType, which share one 0 to 4 mapping. The ok field is the only state
''' passed between the button handlers and the constructor. The XML constructor only builds the
''' controls and hands them to FormLocalizer with the given document and element.
''' </summary>
Public Class MODIFY_GraphSettings
    Private MyG2 As GraphDrawing2.GraphSettings
    ''' <summary>
    ''' Set only by the OK handler. The constructor reads it after ShowDialog returns, so Cancel or
    ''' closing the window leaves it False and skips the write-back.
    ''' </summary>
    Private ok As Boolean = False
    ''' <summary>
    ''' Builds and registers the controls without loading, showing or disposing anything.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument,
                   ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Runs synchronously: the caller regains control only after the dialog has closed and the form
    ''' is disposed, so the instance must not be used afterwards.
    ''' </summary>
    Public Sub New(ByRef MyG2 As Object)
        InitializeComponent() ' This call is required by the Windows Form Designer.
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Me.MyG2.Equals(MyG2)
        ' The controls show the caller's current values before the dialog opens.
        Call LoadGraphSettingsParameters(Me, MyG2)
        ' Blocks until a button handler hides the form. Hide ends the modal loop but keeps the
        ' controls alive for GetGraphSettings to read.
        Me.ShowDialog()
        If ok Then
            ' Edits land in the caller's object in place. On cancel it is left untouched.
            Call GetGraphSettings(MyG2, Me)
        End If
        ' Reached in both outcomes, after the values have been read.
        Me.Dispose()
        Return
    End Sub

    Private Sub BTNok_Click(a As Object, b As System.EventArgs) Handles OkButton.Click
        Me.ok = True
        Me.Hide()
    End Sub
    Private Sub BTNcancel_Click(a As Object, b As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Control names do not follow setting names, so each pairing here must mirror its counterpart
    ''' in GetGraphSettings. For example, FramePen's dash style goes out to ThirdDashList and is
    ''' read back from ThirdDashList. Numbers reach Text through implicit conversion.
    ''' </summary>
    Private Sub LoadGraphSettingsParameters(ByVal a As MODIFY_GraphSettings, ByRef b As GraphDrawing2.GraphSettings)

        a.ShowTitleCheck.Checked = b.ShowLegend
        a.ScaleBox.Text = b.XScale
        a.TitleTextBox.Text = b.XLabel
        a.XMaxBox.Text = b.Xmax
        a.XMinBox.Text = b.Xmin
        a.AxisGridCheck.Checked = b.ReverseXAxis
        a.YMinBox.Text = b.YTickSpacing
        a.FirstPenWidthCombo.Text = b.FramePen.Width
        a.FirstPenColorButton.BackColor = b.FramePen.Color
        a.FirstPenVisibleCheck.Checked = b.ShowMarkers
        a.ThirdDashList.SelectedIndex = MyDashType(b.FramePen)
        a.SecondPenWidthCombo.Text = b.MinorGridPen.Width
        a.SecondDashList.SelectedIndex = MyDashType(b.MinorGridPen)
        a.SecondPenVisibleCheck.Checked = b.ShowPoints
        a.SecondPenColorButton.BackColor = b.MinorGridPen.Color
        a.ThirdPenWidthCombo.Text = b.MajorGridPen.Width
        a.FirstDashList.SelectedIndex = MyDashType(b.MajorGridPen)
        a.ThirdPenVisibleCheck.Checked = b.AutoScale
        a.ThirdPenColorButton.BackColor = b.MajorGridPen.Color
        a.FirstWidthBox.Text = b.MinValue
        a.AxisStyleCombo.Text = b.PlotWidth
        a.AxisVisibleCheck.Checked = b.ShowFill
        a.ScaleValueBox.Text = b.MaxValue
        a.ScaleTypeCombo.Text = b.MarginLeft
        a.CustomScaleCheck.Checked = b.AbsoluteLabels
        a.TitleVisibleCheck.Checked = b.ShowTicks
        a.ScaleStepBox.Text = b.YScale
        a.ValueCaptionBox.Text = b.YLabel
        a.BoundsYMaxBox.Text = b.Ymax
        a.BoundsYMinBox.Text = b.Ymin
        a.BoundsVisibleCheck.Checked = b.DrawCurve
        a.CapValueBox.Text = b.XTickSpacing
        a.FourthPenWidthCombo.Text = b.AxisPen.Width
        a.FourthPenColorButton.BackColor = b.AxisPen.Color
        a.FourthPenVisibleCheck.Checked = b.ShowArrows
        a.FourthDashList.SelectedIndex = MyDashType(b.AxisPen)
        a.FifthPenWidthCombo.Text = b.ZeroLinePen.Width
        a.FifthDashList.SelectedIndex = MyDashType(b.ZeroLinePen)
        a.FifthPenVisibleCheck.Checked = b.Enabled
        a.FifthPenColorButton.BackColor = b.ZeroLinePen.Color
        a.SixthPenWidthCombo.Text = b.TickPen.Width
        a.SixthDashList.SelectedIndex = MyDashType(b.TickPen)
        a.SixthPenVisibleCheck.Checked = b.Visible
        a.SixthPenColorButton.BackColor = b.TickPen.Color
        a.TrendValueBox.Text = b.Offset
        a.TrendStyleCombo.Text = b.PlotHeight
        a.TrendVisibleCheck.Checked = b.ShowBorder
        a.ValueBox.Text = b.Spacing
        a.ValueStyleCombo.Text = b.MarginTop
        a.ValueVisibleCheck.Checked = b.ShowAxisNames
    End Sub 'LoadGraphSettingsParameters
    ''' <summary>
    ''' Order is Solid, Dash, DashDot, DashDotDot, Dot. Any other style, such as Custom, keeps the
    ''' initial 0 and shows as Solid. For example, a DashDot pen yields 2.
    ''' </summary>
    Private Function MyDashType(ByVal a As System.Drawing.Pen) As Integer
        Dim dashes As Integer = 0
        Select Case a.DashStyle
            Case System.Drawing.Drawing2D.DashStyle.Solid
                dashes = 0
            Case System.Drawing.Drawing2D.DashStyle.Dash
                dashes = 1
            Case System.Drawing.Drawing2D.DashStyle.DashDot
                dashes = 2
            Case System.Drawing.Drawing2D.DashStyle.DashDotDot
                dashes = 3
            Case System.Drawing.Drawing2D.DashStyle.Dot
                dashes = 4
        End Select
        Return dashes
    End Function 'MyDashType(
    ''' <summary>
    ''' Inverse of MyDashType; it changes the pen passed in and never sets a return value.
    ''' </summary>
    Private Function SetDashType(ByRef a As System.Drawing.Pen,
                                 ByVal b As Integer)
        ' The reset makes an index outside 0 to 4 leave the pen Solid. This includes -1, when
        ' nothing is selected in the list.
        a.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Select b
            Case 0
                a.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            Case 1
                a.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            Case 2
                a.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
            Case 3
                a.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
            Case 4
                a.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        End Select
    End Function 'SetDashType
    ''' <summary>
    ''' Text is converted implicitly to each setting's type. Text that cannot be converted raises an
    ''' exception at that assignment; settings assigned earlier keep their new values and later ones
    ''' are not written. Pens are changed in place through Width, Color and DashStyle.
    ''' </summary>
    Private Sub GetGraphSettings(ByRef a As GraphDrawing2.GraphSettings,
                                 ByRef b As MODIFY_GraphSettings)

        a.ShowLegend = b.ShowTitleCheck.Checked
        a.XScale = b.ScaleBox.Text
        a.XLabel = b.TitleTextBox.Text
        a.Xmax = b.XMaxBox.Text
        a.Xmin = b.XMinBox.Text
        a.ReverseXAxis = b.AxisGridCheck.Checked
        a.YTickSpacing = b.YMinBox.Text
        a.FramePen.Width = b.FirstPenWidthCombo.Text
        a.FramePen.Color = b.FirstPenColorButton.BackColor
        a.ShowMarkers = b.FirstPenVisibleCheck.Checked
        SetDashType(a.FramePen, b.ThirdDashList.SelectedIndex)
        a.MinorGridPen.Width = b.SecondPenWidthCombo.Text
        SetDashType(a.MinorGridPen, b.SecondDashList.SelectedIndex)
        a.ShowPoints = b.SecondPenVisibleCheck.Checked
        a.MinorGridPen.Color = b.SecondPenColorButton.BackColor
        a.MajorGridPen.Width = b.ThirdPenWidthCombo.Text
        SetDashType(a.MajorGridPen, b.FirstDashList.SelectedIndex)
        a.AutoScale = b.ThirdPenVisibleCheck.Checked
        a.MajorGridPen.Color = b.ThirdPenColorButton.BackColor
        a.MinValue = b.FirstWidthBox.Text
        a.PlotWidth = b.AxisStyleCombo.Text
        a.ShowFill = b.AxisVisibleCheck.Checked
        a.MaxValue = b.ScaleValueBox.Text
        a.MarginLeft = b.ScaleTypeCombo.Text
        a.AbsoluteLabels = b.CustomScaleCheck.Checked
        a.ShowTicks = b.TitleVisibleCheck.Checked
        a.YScale = b.ScaleStepBox.Text
        a.YLabel = b.ValueCaptionBox.Text
        a.Ymax = b.BoundsYMaxBox.Text
        a.Ymin = b.BoundsYMinBox.Text
        a.DrawCurve = b.BoundsVisibleCheck.Checked
        a.XTickSpacing = b.CapValueBox.Text
        a.AxisPen.Width = b.FourthPenWidthCombo.Text
        a.AxisPen.Color = b.FourthPenColorButton.BackColor
        a.ShowArrows = b.FourthPenVisibleCheck.Checked
        SetDashType(a.AxisPen, b.FourthDashList.SelectedIndex)
        a.ZeroLinePen.Width = b.FifthPenWidthCombo.Text
        SetDashType(a.ZeroLinePen, b.FifthDashList.SelectedIndex)
        a.Enabled = b.FifthPenVisibleCheck.Checked
        a.ZeroLinePen.Color = b.FifthPenColorButton.BackColor
        a.TickPen.Width = b.SixthPenWidthCombo.Text
        SetDashType(a.TickPen, b.SixthDashList.SelectedIndex)
        a.Visible = b.SixthPenVisibleCheck.Checked
        a.TickPen.Color = b.SixthPenColorButton.BackColor
        a.Offset = b.TrendValueBox.Text
        a.PlotHeight = b.TrendStyleCombo.Text
        a.ShowBorder = b.TrendVisibleCheck.Checked
        a.Spacing = b.ValueBox.Text
        a.MarginTop = b.ValueStyleCombo.Text
        a.ShowAxisNames = b.ValueVisibleCheck.Checked
    End Sub 'GetGraphSettings
    ''' <summary>
    ''' One handler serves every pen color button. The sender is late-bound, so its BackColor is
    ''' read and written directly.
    ''' </summary>
    Private Sub BTN_XaxisColor_Click(a As Object, b As System.EventArgs) Handles ThirdPenColorButton.Click, SecondPenColorButton.Click, SecondPenColorButton.Click, FirstPenColorButton.Click, FifthPenColorButton.Click, FourthPenColorButton.Click, SixthPenColorButton.Click
        Dim colorDlg As New ColorDialog()
        colorDlg.AllowFullOpen = True
        colorDlg.ShowHelp = False
        ' The dialog opens on the button's current color. Its Color is copied back whatever
        ' ShowDialog returns, so cancelling leaves that starting color in place.
        colorDlg.Color = a.BackColor
        colorDlg.ShowDialog()
        a.BackColor = colorDlg.Color

    End Sub

    ''' <summary>
    ''' Called before the settings are loaded so the controls are localized first.
    ''' </summary>
    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)
    End Sub

End Class
