' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): its popup menus.
' A PopupMenu is a Windows Forms ToolStripDropDown showing its Items (controls, mostly buttons) in a
' column, laid out and sized each time it opens; a click on an item runs the item's own Click and closes
' the popup. ContextMenu is a popup menu too. ApplicationMenu (opened by the ribbon's application tab)
' shows its items with its right pane's items (the recent files) in a second column.
' ContextMenuExtenderProvider opens a control's popup on a right click. Placement offsets and popup
' styling are only held.

Namespace Elegant.Ui

    Public Class PopupMenu
        Inherits ToolStripDropDown
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly _items As New ListWithEvents(Of Control)
        Private ReadOnly _panel As New System.Windows.Forms.Panel()
        Private ReadOnly _host As ToolStripControlHost

        Public Sub New()
            _panel.Margin = System.Windows.Forms.Padding.Empty
            _panel.Font = Control.DefaultFont
            _items.ItemAdded = AddressOf AddItem
            _items.ItemRemoved = AddressOf RemoveItem
            _host = New ToolStripControlHost(_panel) With {.AutoSize = False, .Margin = System.Windows.Forms.Padding.Empty,
                                                         .Padding = System.Windows.Forms.Padding.Empty}
            MyBase.Items.Add(_host)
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

        ''' <summary>Closes the popup that shows the clicked item (this one, or the application menu that shows
        ''' this right pane); an item that opens a popup of its own, or an input clicked to type or pick in,
        ''' keeps it open.</summary>
        Private Sub CloseAfterClick(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf sender Is DropDown OrElse TypeOf sender Is SplitButton Then Return
            If TypeOf sender Is System.Windows.Forms.ComboBox OrElse TypeOf sender Is TextBoxBase OrElse TypeOf sender Is UpDownBase Then Return
            Dim shown = CType(sender, Control).Parent
            While shown IsNot Nothing AndAlso Not TypeOf shown Is ToolStripDropDown
                shown = shown.Parent
            End While
            If shown IsNot Nothing Then CType(shown, ToolStripDropDown).Close()
        End Sub

        Friend ReadOnly Property ItemPanel As System.Windows.Forms.Panel
            Get
                Return _panel
            End Get
        End Property

        ''' <summary>Stacks the items in one column as wide as the widest (an item is at least its preferred
        ''' size) and returns the size they take.</summary>
        Friend Function StackItems() As Size
            Dim width = 0
            For Each item In _items
                width = Math.Max(width, Math.Max(item.Width, item.GetPreferredSize(Size.Empty).Width))
            Next
            Dim y = 0
            For Each item In _items
                Dim h = Math.Max(item.Height, item.GetPreferredSize(Size.Empty).Height)
                item.SetBounds(0, y, width, h)
                y += h + 1
            Next
            Return New Size(width, Math.Max(y - 1, 0))
        End Function

        Friend Overridable Sub Arrange()
            FitTo(StackItems())
        End Sub

        ''' <summary>Fits the panel (and so the popup) to its content. The host is sized by hand and the
        ''' panel set on it, as Mono's host keeps an auto-sized host at its first size and centres the
        ''' panel on that size.</summary>
        Friend Sub FitTo(ByVal content As Size)
            _host.Size = New Size(Math.Max(content.Width, 20), Math.Max(content.Height, 4))
            PerformLayout()
            _panel.Bounds = _host.Bounds
        End Sub

        Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            Arrange()
            MyBase.OnOpening(e)
        End Sub

        ''' <summary>Opens beside the control that owns it, on the side its PlacementMode names.</summary>
        Friend Sub ShowBeside(ByVal owner As Control)
            Arrange()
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

    ''' <summary>The ribbon's application (file) menu: its items, and its right pane's items in a column
    ''' beside them.</summary>
    Public Class ApplicationMenu
        Inherits PopupMenu

        Public Property RightPanePopupMenu As ApplicationMenuRightPanePopupMenu

        ''' <summary>Shows the right pane's own panel (so the pane's items, as the program refills them, stand
        ''' here) to the right of this menu's items.</summary>
        Friend Overrides Sub Arrange()
            Dim content = StackItems()
            If RightPanePopupMenu IsNot Nothing Then
                Dim pane = RightPanePopupMenu.ItemPanel
                Dim paneSize = RightPanePopupMenu.StackItems()
                Dim x = If(content.Width > 0, content.Width + 4, 0)
                If pane.Parent IsNot ItemPanel Then ItemPanel.Controls.Add(pane)
                ' its own popup's host hides it while that popup is closed, and places it when it is resized
                pane.Size = paneSize
                pane.Location = New Point(x, 0)
                pane.Visible = True
                content = New Size(x + paneSize.Width, Math.Max(content.Height, paneSize.Height))
            End If
            FitTo(content)
        End Sub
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
