' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): its popup menus.
' A PopupMenu is a Windows Forms ToolStripDropDown showing its Items (controls, mostly buttons) in a
' column; a click on an item runs the item's own Click and closes the popup. ContextMenu,
' ApplicationMenu and its right pane are popup menus too; ContextMenuExtenderProvider opens a
' control's popup on a right click. Placement offsets and popup styling are only held.

Namespace Elegant.Ui

    Public Class PopupMenu
        Inherits ToolStripDropDown
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly _items As New ListWithEvents(Of Control)
        Private ReadOnly _panel As New FlowLayoutPanel()

        Public Sub New()
            _panel.FlowDirection = FlowDirection.TopDown
            _panel.WrapContents = False
            _panel.AutoSize = True
            _panel.AutoSizeMode = AutoSizeMode.GrowAndShrink
            _panel.Margin = System.Windows.Forms.Padding.Empty
            _panel.Font = Control.DefaultFont
            _items.ItemAdded = AddressOf AddItem
            _items.ItemRemoved = AddressOf RemoveItem
            MyBase.Items.Add(New ToolStripControlHost(_panel) With {.AutoSize = True, .Margin = System.Windows.Forms.Padding.Empty})
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Shadows ReadOnly Property Items As ListWithEvents(Of Control)
            Get
                Return _items
            End Get
        End Property

        Public Property PlacementMode As PopupPlacementMode
        Public Property PlacementOffset As Size
        Public Property KeepPopupsWithOffsetPlacementWithinPlacementArea As Boolean

        Private Sub AddItem(ByVal item As Control)
            _panel.Controls.Add(item)
            AddHandler item.Click, AddressOf CloseAfterClick
        End Sub

        Private Sub RemoveItem(ByVal item As Control)
            RemoveHandler item.Click, AddressOf CloseAfterClick
            _panel.Controls.Remove(item)
        End Sub

        ''' <summary>An item that opens a popup of its own keeps this one open.</summary>
        Private Sub CloseAfterClick(ByVal sender As Object, ByVal e As EventArgs)
            If Not TypeOf sender Is DropDown AndAlso Not TypeOf sender Is SplitButton Then Close()
        End Sub

        ''' <summary>Opens beside the control that owns it, on the side its PlacementMode names.</summary>
        Friend Sub ShowBeside(ByVal owner As Control)
            Dim size = GetPreferredSize(System.Drawing.Size.Empty)
            Dim at As Point
            Select Case PlacementMode
                Case PopupPlacementMode.Top : at = New Point(0, -size.Height)
                Case PopupPlacementMode.Right : at = New Point(owner.Width, 0)
                Case PopupPlacementMode.Left : at = New Point(-size.Width, 0)
                Case Else : at = New Point(0, owner.Height)
            End Select
            Show(owner, at)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ContextMenu
        Inherits PopupMenu

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyBase.New(container)
        End Sub
    End Class

    ''' <summary>The ribbon's application (file) menu.</summary>
    Public Class ApplicationMenu
        Inherits PopupMenu
    End Class

    ''' <summary>The right pane of the application menu (the recent files).</summary>
    Public Class ApplicationMenuRightPanePopupMenu
        Inherits PopupMenu
    End Class

    ''' <summary>Opens the popup set for a control when the control is right-clicked.</summary>
    Public Class ContextMenuExtenderProvider
        Inherits System.ComponentModel.Component

        Private ReadOnly _menus As New Dictionary(Of Control, PopupMenu)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub SetContextPopupMenu(ByVal control As Control, ByVal menu As PopupMenu)
            If control Is Nothing Then Return
            If _menus.ContainsKey(control) Then RemoveHandler control.MouseUp, AddressOf ControlMouseUp
            _menus.Remove(control)
            If menu Is Nothing Then Return
            _menus(control) = menu
            AddHandler control.MouseUp, AddressOf ControlMouseUp
        End Sub

        Private Sub ControlMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim menu As PopupMenu = Nothing
            If e.Button = MouseButtons.Right AndAlso _menus.TryGetValue(CType(sender, Control), menu) Then menu.Show(CType(sender, Control), e.Location)
        End Sub
    End Class

End Namespace
