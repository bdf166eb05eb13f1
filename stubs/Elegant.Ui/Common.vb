' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library, which no registry
' here serves). This file holds the small helper types the program's windows use with the controls:
' images by state, the list that tells its owner of additions, screen tips, enums and event arguments.
' Written from the program's own calls only; nothing is drawn or checked beyond what Windows Forms does.

Namespace Elegant.Ui

    ''' <summary>State under which a control's image is kept; the program uses Normal only.</summary>
    Public Enum RibbonGroupState
        Normal = 0
    End Enum

    ''' <summary>Where a popup opens beside the control that shows it.</summary>
    Public Enum PopupPlacementMode
        Bottom
        BottomLeft
        Top
        Right
        Left
    End Enum

    Public Enum SeparatorOrientation
        Horizontal
        Vertical
    End Enum

    ''' <summary>A list that tells its owner of each item added or removed (so the owner shows them).</summary>
    Public Class ListWithEvents(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Friend ItemAdded As Action(Of T)
        Friend ItemRemoved As Action(Of T)
        Private _quiet As Boolean

        Public Sub AddRange(ByVal items As IEnumerable(Of T))
            If items Is Nothing Then Return
            For Each entry In items
                If entry IsNot Nothing Then Add(entry)
            Next
        End Sub

        ''' <summary>Adds or removes without telling the owner (the owner already holds the item).</summary>
        Friend Sub SetQuietly(ByVal item As T, ByVal present As Boolean)
            _quiet = True
            Try
                If present AndAlso Not Contains(item) Then Add(item)
                If Not present Then Remove(item)
            Finally
                _quiet = False
            End Try
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            If Not _quiet AndAlso ItemAdded IsNot Nothing Then ItemAdded(item)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            Dim old = Me(index)
            MyBase.SetItem(index, item)
            If Not _quiet AndAlso ItemRemoved IsNot Nothing Then ItemRemoved(old)
            If Not _quiet AndAlso ItemAdded IsNot Nothing Then ItemAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim old = Me(index)
            MyBase.RemoveItem(index)
            If Not _quiet AndAlso ItemRemoved IsNot Nothing Then ItemRemoved(old)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim olds = Me.ToArray()
            MyBase.ClearItems()
            If Not _quiet AndAlso ItemRemoved IsNot Nothing Then
                For Each old In olds
                    ItemRemoved(old)
                Next
            End If
        End Sub
    End Class

    ''' <summary>An image with the name of the state it is shown in.</summary>
    Public Class ControlImage
        Public Sub New(ByVal name As String, ByVal image As Image)
            Me.Name = name
            Me.Image = image
        End Sub
        Public Property Name As String
        Public Property Image As Image
    End Class

    ''' <summary>A control's images (large or small); tells the control when they change.</summary>
    Public Class ControlImages
        Private ReadOnly _images As New ListWithEvents(Of ControlImage)
        Friend Changed As Action

        Public Sub New()
            _images.ItemAdded = Sub(i) Notify()
            _images.ItemRemoved = Sub(i) Notify()
        End Sub

        Public ReadOnly Property Images As ListWithEvents(Of ControlImage)
            Get
                Return _images
            End Get
        End Property

        ''' <summary>The image named after the state, else the first one held.</summary>
        Public Function GetImage(ByVal state As RibbonGroupState) As Image
            For Each ci In _images
                If ci.Name = state.ToString() Then Return ci.Image
            Next
            If _images.Count > 0 Then Return _images(0).Image
            Return Nothing
        End Function

        Public Sub SetImage(ByVal state As RibbonGroupState, ByVal image As Image)
            Dim found As ControlImage = Nothing
            For Each ci In _images
                If ci.Name = state.ToString() Then found = ci
            Next
            If found Is Nothing AndAlso state = RibbonGroupState.Normal AndAlso _images.Count > 0 Then found = _images(0)
            If found Is Nothing Then
                _images.Add(New ControlImage(state.ToString(), image))
            Else
                found.Image = image
                Notify()
            End If
        End Sub

        Private Sub Notify()
            If Changed IsNot Nothing Then Changed()
        End Sub
    End Class

    ''' <summary>Tip text of a control; shown as its tool tip.</summary>
    Public Class ScreenTip
        Friend Changed As Action
        Private _caption As String
        Private _text As String

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                _caption = value
                If Changed IsNot Nothing Then Changed()
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                If Changed IsNot Nothing Then Changed()
            End Set
        End Property

        Friend ReadOnly Property Combined As String
            Get
                If String.IsNullOrEmpty(_caption) Then Return _text
                If String.IsNullOrEmpty(_text) Then Return _caption
                Return _caption & vbCrLf & _text
            End Get
        End Property
    End Class

    ''' <summary>An input control that carries a label beside its editor.</summary>
    Public Interface InputControlWithLabel
        Property LabelText As String
        Property TextEditorWidth As Integer
    End Interface

    Public Class ScrollBarValueChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RecentDocumentsControlItemClickEventArgs
        Inherits EventArgs
        Public Sub New(ByVal item As Object)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As Object
    End Class

End Namespace
