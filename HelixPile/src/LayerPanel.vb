' Builds a scrollable, top-down strip of checkboxes, one per layer in a keyed Collection, and lets
' the user switch each layer by clicking its box. The constructor creates and parents the panel
' and wires every checkbox to layerToggle and layerPanelFocus. layerToggle and getLayerVisibility
' both look layers up in the same Collection by checkbox text, so the Collection must be keyed by
' layer name. After each toggle the parent control is refreshed so it redraws with the new layer
' state.
Imports HelixPile.ObbeNia

Friend Class LayerPanel
    Implements IDisposable

    Private _panel As FlowLayoutPanel
    Private _layers As Collection

    Public Sub New(parent As Object, layers As Collection, Optional x As Integer = 0, Optional y As Integer = 0, Optional itemWidth As Integer = 220, Optional panelHeight As Integer = 400)
        Dim checkWidth As Integer = itemWidth
        If IsNothing(_panel) Then
            _panel = New FlowLayoutPanel()
            _layers = layers
            _panel.BackColor = Color.DarkGray
            _panel.Location = New Point(x, y)
            _panel.Height = panelHeight
            _panel.Width = checkWidth + BinaryResources.GetInt(76)
            _panel.FlowDirection = FlowDirection.TopDown
            _panel.Padding = New Padding(BinaryResources.GetInt(3), 0, BinaryResources.GetInt(3), 0)
            _panel.AutoScroll = True
            _panel.WrapContents = False
            _panel.Dock = CType(BinaryResources.GetInt(2), DockStyle)
            ' Assigning Parent places the panel inside the given control; parent must be a Control
            ' or this cast throws.
            _panel.Parent = CType(parent, Control)

            For Each lyr As sLayerClass In layers
                Dim chk As New CheckBox()
                chk.Padding = New Padding(BinaryResources.GetInt(3), 0, BinaryResources.GetInt(3), 0)
                chk.Width = checkWidth
                chk.BackColor = lyr.getColor()
                ' Subtracts a scaled, weighted sum of the background's red, green and blue
                ' channels from a constant and uses white text when the result passes a threshold;
                ' otherwise the default foreground stays.
                If BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(2828) * chk.BackColor.R + BinaryResources.GetDouble(2829) * chk.BackColor.G + BinaryResources.GetDouble(2830) * chk.BackColor.B) / BinaryResources.GetDouble(669) > BinaryResources.GetDouble(17) Then
                    chk.ForeColor = Color.White
                End If
                chk.Text = lyr.name
                ' The initial tick comes from the same on-and-not-frozen test that layerToggle
                ' flips, so checkbox and layer start in step.
                chk.Checked = getLayerVisibility(lyr.name)
                _panel.Controls.Add(chk)
                AddHandler chk.CheckedChanged, AddressOf layerToggle
                AddHandler chk.MouseEnter, AddressOf layerPanelFocus
            Next

            _panel.Controls.Add(New CheckBox())
            _panel.Visible = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _panel.Dispose()
        _panel = Nothing
    End Sub

    Public Sub layerPanelFocus(sender As Object, e As EventArgs)
        ' Focusing the panel on hover lets mouse-wheel input reach the auto-scrolling panel.
        _panel.Focus()
    End Sub

    Public Sub layerToggle(sender As Object, e As EventArgs)
        Dim chk As CheckBox = CType(sender, CheckBox)
        ' Works from the layer's own flags, not chk.Checked: on-and-unfrozen becomes
        ' off-and-frozen, and any other combination becomes on-and-unfrozen.
        Dim lyr As sLayerClass = CType(_layers(chk.Text), sLayerClass)
        If lyr.isLayerON And lyr.isLayerFrozen = False Then
            lyr.isLayerON = False
            lyr.isLayerFrozen = True
        Else
            lyr.isLayerON = True
            lyr.isLayerFrozen = False
        End If
        _panel.Parent.Refresh()
    End Sub

    Private Function getLayerVisibility(layerName As String) As Boolean
        Dim lyr As sLayerClass = CType(_layers(layerName), sLayerClass)
        Dim visible As Boolean = False
        ' Visible only when on and not frozen; the name must be a key in the Collection.
        If lyr.isLayerON And lyr.isLayerFrozen = False Then
            visible = True
        End If
        Return visible
    End Function

End Class
