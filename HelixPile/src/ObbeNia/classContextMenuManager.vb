' Builds a context menu from a string table and reports clicks through a callback with no
' arguments, which must then call getMenuCommand to learn which item fired. Each row gives display
' text, command key, visibility and enabled state. Items are indexed by command key for later
' lookup and change, and resetContextMenu restores the table's visibility and enabled defaults.
Namespace ObbeNia
Friend Class classContextMenuManager

    Dim contextMenu As ContextMenuStrip
    Dim contextMenuItems As String(,)
    Dim callbackAction As Action
    Dim menuCommand As String
    Dim itemDictionary As Dictionary(Of String, ToolStripMenuItem)

    Public Sub New()
        itemDictionary = New Dictionary(Of String, ToolStripMenuItem)
    End Sub
    Friend Sub initContextMenu(ByVal callback As Action, ByVal _contextMenuItems As String(,))
        contextMenu = New ContextMenuStrip
        callbackAction = callback
        contextMenuItems = _contextMenuItems
        contextMenu.Items.Clear()
        itemDictionary.Clear()

        ' Each row needs at least four columns; only the exact texts "OFF" and "DISABLED" hide or
        ' disable an item, and any other text leaves it shown and enabled.
        For i = 0 To contextMenuItems.GetLength(0) - 1
            Dim _name As String = contextMenuItems(i, 0)
            Dim _command As String = contextMenuItems(i, 1)
            Dim _visible As Boolean = contextMenuItems(i, 2) <> "OFF"
            Dim _enabled As Boolean = contextMenuItems(i, 3) <> "DISABLED"
            Dim item As ToolStripMenuItem = New ToolStripMenuItem(contextMenuItems(i, 0), Nothing, New EventHandler(AddressOf contextMenuItem_click))
            item.Tag = New menuItemTag(_name) With {.Command = _command, .visible = _visible, .enabled = _enabled}
            contextMenu.Items.Add(item)
            ' Dictionary.Add throws on a repeated command key, so the commands in the table must
            ' be unique.
            itemDictionary.Add(contextMenuItems(i, 1), item)
        Next
        resetContextMenu()
    End Sub
    Friend Sub resetContextMenu()
        For Each item As ToolStripMenuItem In contextMenu.Items
            Dim itemTag As menuItemTag = item.Tag
            item.Visible = itemTag.visible
            item.Enabled = itemTag.enabled
        Next
    End Sub
    Friend Sub showContextMenu(ByVal mousePos As Point, Optional ByVal reset As Boolean = False)
        contextMenu.Show(mousePos)
        If reset Then resetContextMenu()
    End Sub
    Public Function getMenuItem(ByVal name As String) As ToolStripMenuItem
        Try
            ' The key is the command column, not the display text; an unknown key is caught and
            ' gives Nothing.
            Return itemDictionary.Item(name)
        Catch
            Return Nothing
        End Try
    End Function
    Public Sub contextMenuItem_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim itemTag As menuItemTag = CType(menuItem.Tag, menuItemTag)
        menuCommand = itemTag.Command

        callbackAction.Invoke()

    End Sub
    Public Function getMenuCommand() As String
        Dim s As String = menuCommand
        ' Reading clears the stored command, so a second call before another click returns an
        ' empty string.
        menuCommand = ""
        Return s
    End Function

End Class
End Namespace
