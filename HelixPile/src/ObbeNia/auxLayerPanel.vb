' Builds a scrollable column of checkboxes, one per layer, docked to the left of a given control,
' and keeps each layer's on and frozen flags in step with its checkbox. The layer collection must
' be keyed by layer name, because both the starting state and every toggle look a layer up by the
' checkbox text. A toggle repaints the parent control, and Dispose removes the panel.
Namespace ObbeNia
Friend Class auxLayerPanel
    Implements System.IDisposable
    Dim layersPanel As FlowLayoutPanel
    Dim layersCol As Collection

    Public Sub New(ByVal parentObject As Object, ByVal layerCollection As Collection, _
                   Optional ByVal loc_X As Integer = 0, Optional ByVal loc_Y As Integer = 0, _
                   Optional ByVal width As Integer = 220, Optional ByVal height As Integer = 400)
        Dim layerNameWidth As Integer = width

        If IsNothing(layersPanel) Then
            layersPanel = New FlowLayoutPanel()
            layersCol = layerCollection
            layersPanel.BackColor = Color.DarkGray
            layersPanel.Location = New Point(loc_X, loc_Y)
            layersPanel.Height = height
            layersPanel.Width = layerNameWidth + 30
            layersPanel.FlowDirection = FlowDirection.TopDown
            layersPanel.Padding = New Padding(2, 0, 2, 0)
            layersPanel.AutoScroll = True
            layersPanel.WrapContents = False
            layersPanel.Dock = DockStyle.Left

            ' parentObject must be a Control or this cast throws; setting Parent is what places
            ' the panel inside it.
            layersPanel.Parent = CType(parentObject, Control)

            For Each layer As sLayerClass In layerCollection
                Dim chkBox As New CheckBox()
                chkBox.Padding = New Padding(2, 0, 2, 0)
                chkBox.Width = layerNameWidth
                chkBox.BackColor = layer.getColor
                ' L is one minus the weighted brightness, so dark colours give high values: pure
                ' blue (0,0,255) gives 1 - 0.114 = 0.886, which selects white text.
                Dim L As Double = 1 - (0.299 * chkBox.BackColor.R + 0.587 * chkBox.BackColor.G + 0.114 * chkBox.BackColor.B) / 255
                If L > 0.5 Then chkBox.ForeColor = Color.White
                chkBox.Text = layer.name
                chkBox.Checked = getLayerVisibility(layer.name)
                layersPanel.Controls.Add(chkBox)
                ' The handlers are attached after Checked is set, so setting the starting state
                ' does not run layerToggle.
                AddHandler chkBox.CheckedChanged, AddressOf layerToggle
                AddHandler chkBox.MouseEnter, AddressOf layerPanelFocus  ' ugly patch...
            Next
            Dim handle As Windows.Forms.CheckBox = New CheckBox
            layersPanel.Controls.Add(handle)

            With layersPanel
                .Visible = True
            End With
        Else
            layersPanel.Dispose()
            layersPanel = Nothing
        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        layersPanel.Dispose()
        layersPanel = Nothing
    End Sub

    Public Sub layerPanelFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        layersPanel.Focus()
    End Sub

    Public Sub layerToggle(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lChBx As CheckBox = CType(sender, CheckBox)
        ' The checkbox text is the collection key, so changing a box's text would break this
        ' lookup.
        Dim currentLayer As sLayerClass = CType(layersCol.Item(lChBx.Text), sLayerClass)
        ' The new state comes from the layer flags, not from the box's Checked value: a visible
        ' layer becomes off and frozen, and any other combination becomes on and unfrozen.
        If currentLayer.isLayerON And Not currentLayer.isLayerFrozen Then
            currentLayer.isLayerON = False
            currentLayer.isLayerFrozen = True
        Else
            currentLayer.isLayerON = True
            currentLayer.isLayerFrozen = False
        End If
        ' Repainting the parent makes the drawing reflect the changed layer.
        layersPanel.Parent.Refresh()
    End Sub

    Private Function getLayerVisibility(ByVal name As String) As Boolean
        Dim currentLayer As sLayerClass = CType(layersCol.Item(name), sLayerClass)
        Dim vis As Boolean = False
        If currentLayer.isLayerON And Not currentLayer.isLayerFrozen Then
            vis = True
        End If
        Return vis
    End Function
End Class
End Namespace
