' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): its buttons,
' built on System.Windows.Forms.Button so they draw and raise Click as Windows Forms does.
' Button (images, screen tip), ToggleButton (Pressed, PressedChanged, radio groups by name),
' DropDown (opens its Popup) and SplitButton (ButtonClick on the face, Popup on the arrow).
' No ribbon styling, key tips or informativeness levels: those values are only held.

Namespace Elegant.Ui

    Friend Module ControlTips
        Private _tip As ToolTip

        ''' <summary>Shows a screen tip as the control's tool tip.</summary>
        Friend Sub ShowScreenTip(ByVal control As Control, ByVal tip As ScreenTip)
            If _tip Is Nothing Then _tip = New ToolTip()
            _tip.SetToolTip(control, tip.Combined)
        End Sub

        ''' <summary>A small down arrow at the right of a control that opens a popup.</summary>
        Friend Sub DrawPopupArrow(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal color As Color)
            Dim cx = bounds.Right - 8, cy = bounds.Top + bounds.Height \ 2
            Using b As New SolidBrush(color)
                g.FillPolygon(b, New Point() {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
            End Using
        End Sub
    End Module

    Public Class Button
        Inherits System.Windows.Forms.Button

        Private ReadOnly _largeImages As New ControlImages()
        Private ReadOnly _smallImages As New ControlImages()
        Private ReadOnly _screenTip As New ScreenTip()
        Private _placed As TextImageRelation = TextImageRelation.Overlay

        Public Sub New()
            _largeImages.Changed = AddressOf ShowImage
            _smallImages.Changed = AddressOf ShowImage
            _screenTip.Changed = Sub() ControlTips.ShowScreenTip(Me, _screenTip)
        End Sub

        Public Property Id As String
        Public Property KeyTip As String
        Public Property DescriptionText As String
        Public Property InformativenessMinimumLevel As String
        Public Property InformativenessMaximumLevel As String
        Public Property InformativenessFixedLevel As String
        Public Property WordWrap As Boolean = True

        Public ReadOnly Property ScreenTip As ScreenTip
            Get
                Return _screenTip
            End Get
        End Property

        Public ReadOnly Property LargeImages As ControlImages
            Get
                Return _largeImages
            End Get
        End Property

        Public ReadOnly Property SmallImages As ControlImages
            Get
                Return _smallImages
            End Get
        End Property

        Public Property DefaultLargeImage As Image
            Get
                Return _largeImages.GetImage(RibbonGroupState.Normal)
            End Get
            Set(ByVal value As Image)
                _largeImages.SetImage(RibbonGroupState.Normal, value)
            End Set
        End Property

        Public Property DefaultSmallImage As Image
            Get
                Return _smallImages.GetImage(RibbonGroupState.Normal)
            End Get
            Set(ByVal value As Image)
                _smallImages.SetImage(RibbonGroupState.Normal, value)
            End Set
        End Property

        ''' <summary>Large image above the text where the button is tall enough, else the small one beside it
        ''' (unless the window set where the image goes).</summary>
        Private Sub ShowImage()
            Dim large = DefaultLargeImage, small = DefaultSmallImage
            If large Is Nothing AndAlso small Is Nothing Then Return
            Dim useLarge = large IsNot Nothing AndAlso (small Is Nothing OrElse Height >= 56)
            Image = If(useLarge, large, small)
            If Text <> "" AndAlso (TextImageRelation = TextImageRelation.Overlay OrElse TextImageRelation = _placed) Then
                _placed = If(useLarge, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
                TextImageRelation = _placed
            End If
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            ShowImage()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            ShowImage()
        End Sub
    End Class

    Public Class ToggleButton
        Inherits Button

        Private _pressed As Boolean

        Public Event PressedChanged As EventHandler

        ''' <summary>Toggle buttons of one name on a form act as radio buttons: one stays pressed.</summary>
        Public Property RadioGroupName As String

        Public Property Pressed As Boolean
            Get
                Return _pressed
            End Get
            Set(ByVal value As Boolean)
                If _pressed = value Then Return
                _pressed = value
                If value AndAlso Not String.IsNullOrEmpty(RadioGroupName) Then ReleaseGroup(If(CType(FindForm(), Control), Parent))
                Invalidate()
                RaiseEvent PressedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub ReleaseGroup(ByVal root As Control)
            If root Is Nothing Then Return
            For Each c As Control In root.Controls
                Dim t = TryCast(c, ToggleButton)
                If t IsNot Nothing AndAlso t IsNot Me AndAlso t.RadioGroupName = RadioGroupName Then t.Pressed = False
                ReleaseGroup(c)
            Next
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If String.IsNullOrEmpty(RadioGroupName) Then
                Pressed = Not Pressed
            Else
                Pressed = True
            End If
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _pressed Then Return
            Using b As New SolidBrush(Color.FromArgb(70, SystemColors.Highlight)), p As New Pen(SystemColors.Highlight, 2)
                e.Graphics.FillRectangle(b, ClientRectangle)
                e.Graphics.DrawRectangle(p, 1, 1, Width - 2, Height - 2)
            End Using
        End Sub
    End Class

    Public Class DropDown
        Inherits Button

        Public Property Popup As PopupMenu
        Public Property TogglePopupByClickWhenOpen As Boolean

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If Popup IsNot Nothing Then Popup.ShowBeside(Me)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlTips.DrawPopupArrow(e.Graphics, ClientRectangle, ForeColor)
        End Sub
    End Class

    Public Class SplitButton
        Inherits Button

        Private Const ArrowWidth As Integer = 16
        Private _onArrow As Boolean

        ''' <summary>Raised when the face of the button (not its arrow) is clicked.</summary>
        Public Event ButtonClick As EventHandler

        Public Property Popup As PopupMenu

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            _onArrow = e.X >= Width - ArrowWidth
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            Dim arrow = _onArrow AndAlso Popup IsNot Nothing
            _onArrow = False
            If arrow Then
                Popup.ShowBeside(Me)
            Else
                RaiseEvent ButtonClick(Me, e)
            End If
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(p, Width - ArrowWidth, 4, Width - ArrowWidth, Height - 4)
            End Using
            ControlTips.DrawPopupArrow(e.Graphics, ClientRectangle, ForeColor)
        End Sub
    End Class

End Namespace
