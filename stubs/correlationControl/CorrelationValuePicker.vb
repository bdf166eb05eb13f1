' Replacement for the program's companion library correlationControl, which no folder here
' holds (not the original library): written from its callers, with the members they use.
' CorrelationValuePicker is a Windows Forms value picker over a set of curves, drawn with the
' served ZedGraph control (GraphControl). A click on the graph picks the point, on the nearest
' visible curve, that lies closest to the mouse: SelectedXValue/SelectedYValue take its values,
' cmbCurves shows which curve it was, a symbol marks it, OnSelectPoint is raised and then the
' control's own Click, where the program's handlers read the values. A double click raises
' DoubleClick the same way. The panel above the graph holds the title box (read-only when
' titleReadOnly), the curve selector, and check boxes that hide the selected curve or the
' markers of all curves.

Namespace correlationControl

    Public Class CorrelationValuePicker
        Inherits UserControl

        Public Event OnSelectPoint(sender As Object, e As EventArgs, point As ZedGraph.PointD)

        Public ReadOnly Property GraphControl As New ZedGraph.ZedGraphControl
        Public cmbCurves As New ComboBox
        Private ReadOnly _panel As New FlowLayoutPanel
        Private ReadOnly _title As New TextBox
        Private ReadOnly _chkVisible As New CheckBox
        Private ReadOnly _chkMarkers As New CheckBox
        Private ReadOnly _curves As New List(Of GraphCurve)
        Private ReadOnly _lines As New List(Of ZedGraph.LineItem)
        Private _selection As ZedGraph.LineItem
        Private _symbolSize As Single = 7

        Public ReadOnly Property SelectedXValue As Double
        Public ReadOnly Property SelectedYValue As Double

        Public Sub New()
            cmbCurves.DropDownStyle = ComboBoxStyle.DropDownList
            cmbCurves.Width = 160
            _chkVisible.Text = "Visible"
            _chkVisible.AutoSize = True
            _chkVisible.Checked = True
            _chkMarkers.Text = "Markers"
            _chkMarkers.AutoSize = True
            _chkMarkers.Checked = True
            _title.Width = 160
            _panel.Dock = DockStyle.Top
            _panel.AutoSize = True
            _panel.Controls.AddRange(New Control() {_title, cmbCurves, _chkVisible, _chkMarkers})
            GraphControl.Dock = DockStyle.Fill
            Controls.Add(GraphControl)
            Controls.Add(_panel)
            AddHandler _title.TextChanged, Sub() SetTitle(_title.Text)
            AddHandler cmbCurves.SelectedIndexChanged, AddressOf CurveSelected
            AddHandler _chkVisible.CheckedChanged, AddressOf VisibleChecked
            AddHandler _chkMarkers.CheckedChanged, AddressOf MarkersChecked
            AddHandler GraphControl.MouseClick, Sub(s, e) If e.Button = MouseButtons.Left AndAlso PickAt(e.Location) Then OnClick(e)
            AddHandler GraphControl.MouseDoubleClick, Sub(s, e) If e.Button = MouseButtons.Left AndAlso PickAt(e.Location) Then OnDoubleClick(e)
            AddHandler GraphControl.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler GraphControl.KeyUp, Sub(s, e) OnKeyUp(e)
        End Sub

        Public Property GraphTitle As String
            Get
                Return GraphControl.GraphPane.Title.Text
            End Get
            Set(value As String)
                _title.Text = value
                SetTitle(value)
            End Set
        End Property

        Public Property XAxisTitle As String
            Get
                Return GraphControl.GraphPane.XAxis.Title.Text
            End Get
            Set(value As String)
                GraphControl.GraphPane.XAxis.Title.Text = value
                GraphControl.Invalidate()
            End Set
        End Property

        Public Property YAxisTitle As String
            Get
                Return GraphControl.GraphPane.YAxis.Title.Text
            End Get
            Set(value As String)
                GraphControl.GraphPane.YAxis.Title.Text = value
                GraphControl.Invalidate()
            End Set
        End Property

        ''' <summary>Whether the title box refuses edits by the user.</summary>
        Public Property titleReadOnly As Boolean
            Get
                Return _title.ReadOnly
            End Get
            Set(value As Boolean)
                _title.ReadOnly = value
            End Set
        End Property

        Public Property CurveSelectorVisible As Boolean
            Get
                Return cmbCurves.Visible
            End Get
            Set(value As Boolean)
                cmbCurves.Visible = value
            End Set
        End Property

        ''' <summary>Size of the curve markers and of the mark on the picked point.</summary>
        Public Property SymbolSize As Single
            Get
                Return _symbolSize
            End Get
            Set(value As Single)
                _symbolSize = value
                For Each line In _lines
                    line.Symbol.Size = value
                Next
                If _selection IsNot Nothing Then _selection.Symbol.Size = value
                GraphControl.Invalidate()
            End Set
        End Property

        Public Sub addCurve(curve As GraphCurve)
            Dim line = GraphControl.GraphPane.AddCurve(curve.Name, curve.X, curve.Y, curve.Color, curve.Symbol)
            line.Line.Width = curve.Width
            line.Symbol.Size = _symbolSize
            line.Symbol.IsVisible = curve.ShowMarker AndAlso _chkMarkers.Checked
            _curves.Add(curve)
            _lines.Add(line)
            cmbCurves.Items.Add(curve.Name)
            If cmbCurves.SelectedIndex < 0 Then cmbCurves.SelectedIndex = 0
            GraphControl.AxisChange()
            GraphControl.Invalidate()
        End Sub

        ''' <summary>Adds the curve, with or without a marker on each sample.</summary>
        Public Sub addCurve(curve As GraphCurve, showMarkers As Boolean)
            curve.ShowMarker = showMarkers
            addCurve(curve)
        End Sub

        Public Sub clearCurves()
            GraphControl.GraphPane.CurveList.Clear()
            _curves.Clear()
            _lines.Clear()
            _selection = Nothing
            cmbCurves.Items.Clear()
            GraphControl.AxisChange()
            GraphControl.Invalidate()
        End Sub

        ''' <summary>Shows or hides the panel above the graph.</summary>
        Public Sub showPanel(show As Boolean)
            _panel.Visible = show
        End Sub

        ''' <summary>With True, the panel shows the curve selector alone.</summary>
        Public Sub showSelectorOnly(selectorOnly As Boolean)
            _title.Visible = Not selectorOnly
            _chkVisible.Visible = Not selectorOnly
            _chkMarkers.Visible = Not selectorOnly
        End Sub

        Public Sub showCheckVisible(show As Boolean)
            _chkVisible.Visible = show
        End Sub

        Public Sub showCheckShowMarkers(show As Boolean)
            _chkMarkers.Visible = show
        End Sub

        Private Sub SetTitle(text As String)
            GraphControl.GraphPane.Title.Text = text
            GraphControl.Invalidate()
        End Sub

        Private Sub CurveSelected(sender As Object, e As EventArgs)
            If cmbCurves.SelectedIndex >= 0 Then _chkVisible.Checked = _lines(cmbCurves.SelectedIndex).IsVisible
        End Sub

        Private Sub VisibleChecked(sender As Object, e As EventArgs)
            If cmbCurves.SelectedIndex < 0 Then Return
            _lines(cmbCurves.SelectedIndex).IsVisible = _chkVisible.Checked
            GraphControl.Invalidate()
        End Sub

        Private Sub MarkersChecked(sender As Object, e As EventArgs)
            For i = 0 To _lines.Count - 1
                _lines(i).Symbol.IsVisible = _curves(i).ShowMarker AndAlso _chkMarkers.Checked
            Next
            GraphControl.Invalidate()
        End Sub

        ' Picks the point of the visible curves nearest to the mouse, measured in pixels.
        ' Returns False when no visible curve has a sample.
        Private Function PickAt(mouse As Point) As Boolean
            Dim pane = GraphControl.GraphPane
            Dim best = Double.MaxValue, bestCurve = -1, bestX = 0.0, bestY = 0.0
            For c = 0 To _curves.Count - 1
                Dim cv = _curves(c)
                If Not _lines(c).IsVisible OrElse cv.X Is Nothing OrElse cv.Y Is Nothing Then Continue For
                Dim n = Math.Min(cv.X.Length, cv.Y.Length)
                For i = 0 To n - 1
                    Dim j = Math.Min(i + 1, n - 1)
                    Dim a = pane.GeneralTransform(cv.X(i), cv.Y(i), ZedGraph.CoordType.AxisXYScale)
                    Dim b = pane.GeneralTransform(cv.X(j), cv.Y(j), ZedGraph.CoordType.AxisXYScale)
                    Dim dx = b.X - a.X, dy = b.Y - a.Y
                    Dim len2 = CDbl(dx) * dx + CDbl(dy) * dy
                    Dim t = If(len2 > 0, Math.Max(0.0, Math.Min(1.0, ((mouse.X - a.X) * dx + (mouse.Y - a.Y) * dy) / len2)), 0.0)
                    Dim px = a.X + t * dx - mouse.X, py = a.Y + t * dy - mouse.Y
                    Dim d = px * px + py * py
                    If d < best Then
                        best = d
                        bestCurve = c
                        bestX = cv.X(i) + t * (cv.X(j) - cv.X(i))
                        bestY = cv.Y(i) + t * (cv.Y(j) - cv.Y(i))
                    End If
                Next
            Next
            If bestCurve < 0 Then Return False
            _SelectedXValue = bestX
            _SelectedYValue = bestY
            cmbCurves.SelectedIndex = bestCurve
            If _selection Is Nothing OrElse Not pane.CurveList.Contains(_selection) Then
                _selection = pane.AddCurve("", New Double() {bestX}, New Double() {bestY}, Color.Red, ZedGraph.SymbolType.XCross)
                _selection.Line.IsVisible = False
                _selection.Label.IsVisible = False
                _selection.Symbol.Size = _symbolSize
            Else
                _selection.Points = New ZedGraph.PointPairList(New Double() {bestX}, New Double() {bestY})
            End If
            GraphControl.Invalidate()
            RaiseEvent OnSelectPoint(Me, EventArgs.Empty, New ZedGraph.PointD(bestX, bestY))
            Return True
        End Function
    End Class

End Namespace
