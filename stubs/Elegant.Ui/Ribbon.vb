' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): the ribbon and
' tab controls as plain Windows Forms. Ribbon is a tab control docked at the top of its form;
' each RibbonTabPage sets its RibbonGroups side by side; a RibbonGroup is a captioned box that, on
' a ribbon page, stacks its buttons in columns. TabPages are kept in a list that the tab control
' follows. RecentDocumentsControl is a list box raising ItemClick. No ribbon styling or key tips.

Namespace Elegant.Ui

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl

        Private ReadOnly _pages As New ListWithEvents(Of TabPage)

        Public Sub New()
            _pages.ItemAdded = AddressOf AddPage
            _pages.ItemRemoved = AddressOf RemovePage
        End Sub

        Public Shadows ReadOnly Property TabPages As ListWithEvents(Of TabPage)
            Get
                Return _pages
            End Get
        End Property

        Public Property SelectedTabPage As TabPage
            Get
                Return TryCast(SelectedTab, TabPage)
            End Get
            Set(ByVal value As TabPage)
                SelectedTab = value
            End Set
        End Property

        Private Sub AddPage(ByVal page As TabPage)
            If Not MyBase.TabPages.Contains(page) Then MyBase.TabPages.Add(page)
        End Sub

        Private Sub RemovePage(ByVal page As TabPage)
            MyBase.TabPages.Remove(page)
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is TabPage Then _pages.SetQuietly(CType(e.Control, TabPage), True)
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If TypeOf e.Control Is TabPage Then _pages.SetQuietly(CType(e.Control, TabPage), False)
        End Sub
    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        Public Property Id As String
        Public Property KeyTip As String
        Public Property ActiveControl As Control
    End Class

    Public Class Ribbon
        Inherits TabControl

        Public Sub New()
            Dock = DockStyle.Top
            Height = 150
        End Sub

        Public Property Id As String

        Public Property CurrentTabPage As RibbonTabPage
            Get
                Return TryCast(SelectedTab, RibbonTabPage)
            End Get
            Set(ByVal value As RibbonTabPage)
                SelectedTab = value
            End Set
        End Property
    End Class

    ''' <summary>A ribbon page: its groups stand side by side, full height.</summary>
    Public Class RibbonTabPage
        Inherits TabPage

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim area = DisplayRectangle
            Dim x = area.Left + 2
            For Each c As Control In Controls
                If TypeOf c Is RibbonGroup Then
                    c.SetBounds(x, area.Top + 2, c.Width, area.Height - 4)
                    x += c.Width + 2
                End If
            Next
        End Sub
    End Class

    ''' <summary>A captioned group of controls; on a ribbon page it stacks them in columns (a tall one stands alone)
    ''' and fits its width to them.</summary>
    Public Class RibbonGroup
        Inherits GroupBox

        Public Property Id As String
        Public Property KeyTip As String

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Not TypeOf Parent Is RibbonTabPage Then Return
            Dim area = DisplayRectangle
            Dim x = area.Left, y = area.Top, column = 0
            For Each c As Control In Controls
                If y > area.Top AndAlso y + c.Height > area.Bottom Then
                    x += column + 2
                    y = area.Top
                    column = 0
                End If
                c.Location = New Point(x, y)
                y += c.Height + 1
                column = Math.Max(column, c.Width)
                If c.Height > area.Height \ 2 Then y = area.Bottom
            Next
            Dim fit = Math.Max(x + column + Padding.Right + 4, TextRenderer.MeasureText(Text, Font).Width + 12)
            If Width <> fit Then Width = fit
        End Sub
    End Class

    ''' <summary>The list of recent files; a click on one raises ItemClick with it.</summary>
    Public Class RecentDocumentsControl
        Inherits ListBox

        Public Event ItemClick As EventHandler(Of RecentDocumentsControlItemClickEventArgs)

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim i = IndexFromPoint(e.Location)
            If i >= 0 Then RaiseEvent ItemClick(Me, New RecentDocumentsControlItemClickEventArgs(Items(i)))
        End Sub
    End Class

End Namespace
