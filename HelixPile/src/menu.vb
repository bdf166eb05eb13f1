''' <summary>
''' Builds a context menu from a table of rows, one per item: text, command, default visibility and
''' default enabled state. Clicking an item stores that item's command and then calls the
''' waitEndCommand callback. The callback is expected to read the command with getMenuCommand, which
''' returns it once and then clears it. Each item keeps its default state in its Tag, so
''' resetContextMenu can restore the defaults after callers change items found through getMenuItem.
''' initContextMenu must run before any other member, because it creates the menu strip.
''' </summary>
Class ContextMenuBuilder
    Dim menuStrip As ContextMenuStrip  'Context menu
    Private items As String(,) 'context menu items ([,0] menu text, [,1] command, [,2] visible, [,3] enabled)
    Private command As String
    Private waitEndCommand As Action  'command
    'menuItems dictionary for context menu
    Private menuItems As New Dictionary(Of String, ToolStripMenuItem)   'context menu
    Friend Sub initContextMenu(waitEndCommand As Action, items As String(,))   'context menu
        Me.menuStrip = New ContextMenuStrip
        Me.waitEndCommand = waitEndCommand
        Me.items = items
        Me.menuStrip.Items.Clear()
        menuItems.Clear()
        For i As Integer = 0 To Me.items.GetLength(0) - 1
            Dim strName As String = Me.items(i, 0)
            Dim strCommand As String = Me.items(i, 1)
            ' Any text other than "0" counts as true, so an empty column still makes the item
            ' visible or enabled.
            Dim vis As Boolean = Me.items(i, 2) <> "0"
            Dim enb As Boolean = Me.items(i, 3) <> "0"
            ' The tag keeps the row's default visibility and enabled state, which resetContextMenu
            ' copies back onto the item.
            Dim tsi As ToolStripMenuItem = New ToolStripMenuItem(Me.items(i, 0), Nothing, New EventHandler(AddressOf contextMenuItem_click)) With {.Tag = New HelixPile.ObbeNia.menuItemTag(strName) With {.Command = strCommand, .Visible = vis, .Enabled = enb}}
            Me.menuStrip.Items.Add(tsi)
            ' Items are indexed by command, so two rows with the same command make Add throw and
            ' stop the build partway.
            menuItems.Add(Me.items(i, 1), tsi)
        Next
        ' Applies the default visibility and enabled state, since new items start out visible and
        ' enabled.
        resetContextMenu()
    End Sub
    Friend Sub resetContextMenu()   'context menu
        For Each tsi As ToolStripMenuItem In Me.menuStrip.Items
            Dim tag As HelixPile.ObbeNia.menuItemTag = tsi.Tag
            tsi.Visible = tag.Visible
            tsi.Enabled = tag.Enabled
        Next
    End Sub
    Friend Sub showContextMenu(loc As Point, Optional resetDefault As Boolean = False)  'context menu
        Me.menuStrip.Show(loc)
        ' The defaults are restored only after Show has been called, so changes made before the
        ' call are in place when the menu opens.
        If resetDefault Then resetContextMenu()
    End Sub
    ''' <summary>
    ''' Returns Nothing when no item has this command, rather than throwing.
    ''' </summary>
    Function getMenuItem(cmdName As String) As ToolStripMenuItem
        Try
            getMenuItem = menuItems.Item(cmdName)
        Catch
            getMenuItem = Nothing
        End Try
    End Function
    Sub contextMenuItem_click(sender As Object, e As EventArgs) 'context menu
        Dim tsi As ToolStripMenuItem = sender
        Me.command = CType(tsi.Tag, HelixPile.ObbeNia.menuItemTag).Command
        ' The command is stored before the callback runs, so the callback can read it with
        ' getMenuCommand.
        waitEndCommand.Invoke()
    End Sub
    ''' <summary>
    ''' Read-once: a second call without a new click returns an empty string.
    ''' </summary>
    Function getMenuCommand() As String
        getMenuCommand = Me.command
        Me.command = ""
    End Function
End Class

Namespace ObbeNia
Public Class menuItemTag
    Friend name, Command As String
    Friend Visible, checked As Boolean
    ''' <summary>
    ''' Defaults to True, but initContextMenu always sets it from the table.
    ''' </summary>
    Friend Enabled As Boolean = True
    Public Sub New(_name As String)
        name = _name
    End Sub
End Class
End Namespace
