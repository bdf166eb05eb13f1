' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): its labels,
' input boxes and plain containers, each a System.Windows.Forms control of the same kind so it draws
' and raises the same events. The label text that the real inputs draw beside the editor
' (LabelText, TextEditorWidth), ids and informativeness levels are only held.

Namespace Elegant.Ui

    Public Class Label
        Inherits System.Windows.Forms.Label

        Private ReadOnly _screenTip As New ScreenTip()

        Public Sub New()
            _screenTip.Changed = Sub() ControlTips.ShowScreenTip(Me, _screenTip)
        End Sub

        Public Property Id As String

        Public ReadOnly Property ScreenTip As ScreenTip
            Get
                Return _screenTip
            End Get
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                TextAlign = value
            End Set
        End Property
    End Class

    Public Class TextBox
        Inherits System.Windows.Forms.TextBox
        Implements InputControlWithLabel

        Private ReadOnly _screenTip As New ScreenTip()

        Public Sub New()
            _screenTip.Changed = Sub() ControlTips.ShowScreenTip(Me, _screenTip)
        End Sub

        Public Property Id As String
        Public Property LabelText As String Implements InputControlWithLabel.LabelText
        Public Property TextEditorWidth As Integer Implements InputControlWithLabel.TextEditorWidth
        Public Property InformativenessFixedLevel As String

        Public ReadOnly Property ScreenTip As ScreenTip
            Get
                Return _screenTip
            End Get
        End Property
    End Class

    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox
        Implements InputControlWithLabel

        Public Property Id As String
        Public Property LabelText As String Implements InputControlWithLabel.LabelText
        Public Property TextEditorWidth As Integer Implements InputControlWithLabel.TextEditorWidth
        Public Property InformativenessFixedLevel As String

        ''' <summary>False: the user picks from the list only.</summary>
        Public Property Editable As Boolean
            Get
                Return DropDownStyle <> ComboBoxStyle.DropDownList
            End Get
            Set(ByVal value As Boolean)
                DropDownStyle = If(value, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            End Set
        End Property
    End Class

    Public Class NumericUpDown
        Inherits System.Windows.Forms.NumericUpDown
        Implements InputControlWithLabel

        Public Property Id As String
        Public Property LabelText As String Implements InputControlWithLabel.LabelText
        Public Property TextEditorWidth As Integer Implements InputControlWithLabel.TextEditorWidth
        Public Property InformativenessFixedLevel As String
        Public Property BannerTextStyle As FontStyle
        Public Property EditorImage As Image
    End Class

    Public Class CheckBox
        Inherits System.Windows.Forms.CheckBox

        Public Property Id As String
        Public Property WordWrap As Boolean = True
    End Class

    ''' <summary>Radio buttons of one RadioGroupName in one container act as one group (so one
    ''' container may hold several groups): the platform's own grouping by container is turned off.</summary>
    Public Class RadioButton
        Inherits System.Windows.Forms.RadioButton

        Private _clicking As Boolean
        Private _restoring As Boolean

        Public Sub New()
            AutoCheck = False
        End Sub

        Public Property Id As String
        Public Property WordWrap As Boolean = True
        Public Property RadioGroupName As String

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            Checked = True
            _clicking = True
            Try
                MyBase.OnClick(e)
            Finally
                _clicking = False
            End Try
        End Sub

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            If _restoring Then Return
            If _clicking AndAlso Not Checked Then
                ' Mono toggles a radio button whose AutoCheck is off when clicked: a clicked one stays checked
                _restoring = True
                Checked = True
                _restoring = False
                Return
            End If
            If Checked AndAlso Parent IsNot Nothing Then
                For Each c As Control In Parent.Controls
                    Dim r = TryCast(c, RadioButton)
                    If r IsNot Nothing AndAlso r IsNot Me AndAlso If(r.RadioGroupName, "") = If(RadioGroupName, "") Then r.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub
    End Class

    Public Class Panel
        Inherits System.Windows.Forms.Panel

        Public Property Id As String
        Public Property UseVisualThemeForBackground As Boolean
    End Class

    ''' <summary>A thin line between controls.</summary>
    Public Class Separator
        Inherits Control

        Public Property Id As String
        Public Property Orientation As SeparatorOrientation

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(SystemColors.ControlDark)
                If Orientation = SeparatorOrientation.Horizontal Then
                    e.Graphics.DrawLine(p, 0, Height \ 2, Width, Height \ 2)
                Else
                    e.Graphics.DrawLine(p, Width \ 2, 0, Width \ 2, Height)
                End If
            End Using
        End Sub
    End Class

    Public Class VerticalScrollBar
        Inherits VScrollBar

        Public Shadows Event ValueChanged As EventHandler(Of ScrollBarValueChangedEventArgs)

        Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
            MyBase.OnValueChanged(e)
            RaiseEvent ValueChanged(Me, New ScrollBarValueChangedEventArgs())
        End Sub
    End Class

    ''' <summary>A side bar holding navigation buttons.</summary>
    Public Class NavigationBar
        Inherits System.Windows.Forms.Panel

        Public Property Id As String
        Public Property UseTabToNavigate As Boolean
        Public Property WrapNavigation As Boolean
    End Class

    ''' <summary>A row of buttons side by side.</summary>
    Public Class ButtonGroup
        Inherits FlowLayoutPanel

        Public Sub New()
            AutoSize = True
            WrapContents = False
        End Sub
    End Class

End Namespace
