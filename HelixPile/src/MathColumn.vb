''' <summary>
''' Collects text pieces as MathElement items and lays them out left to right from origin. The add
''' methods append an element with placement code 0, 1 or 3, or a caller-chosen code for the "x"
''' element. setRoot inserts a root element at index 0 and records its width in rcap. arrange
''' measures every element, places them one after another, lowers placement-3 elements so their
''' bottoms meet the tallest element, and updates _width and rpoint; getHeight and getWidth measure
''' without moving anything.
''' </summary>
Public Class MathColumn
    Public _elements As List(Of MathElement)
    Public origin As New Point(0, 0)
    Public _width As Integer = 0
    Public _height As Integer = 0
    Public root As Boolean
    Public rpoint As Point
    Public rcap As Integer = 0
    Public Sub New()
        'FIRST ELEMENT OF "_elements" IS "ROOT"
        _elements = New List(Of MathElement)
    End Sub
    Sub addMult(plc As Integer)

        Dim Q As New MathElement("x", plc)
        _elements.Add(Q)
    End Sub
    Sub addNorm(_item As String)
        Dim Q As New MathElement(_item, 0)
        _elements.Add(Q)
    End Sub
    Sub addSub(_item As String)
        Dim Q As New MathElement(_item, 3)
        _elements.Add(Q)

    End Sub
    Sub addExp(_item As String)
        Dim Q As New MathElement(_item, 1)
        _elements.Add(Q)

    End Sub
    Sub setRoot()
        Dim QE As New MathElement
        QE.meat = "ö"
        Dim q As Size = QE.measure
        ' rpoint lies 16 pixels left of the root element's right edge, e.g. origin.X 10 and width
        ' 40 give 34; arrange recomputes it from rcap after origin changes.
        rpoint.X = origin.X + q.Width - 16
        rpoint.Y = origin.Y - 0
        rcap = q.Width
        rpoint.Y = origin.Y
        _elements.Insert(0, QE)
        root = True

    End Sub
    Function getHeight() As Integer
        Dim q As Size
        For Each j In _elements
            q = j.measure
            ' _height is only compared here, never reset, so it ends as the largest of the element
            ' heights and its earlier value.
            If q.Height > _height Then
                _height = q.Height
            End If
        Next j
        Return _height
    End Function
    Function getWidth() As Integer
        Dim q As Size, res As Integer = 0
        For Each j In _elements
            q = j.measure
            res += q.Width
        Next j
        _width = res
        Return _width
    End Function
    Sub arrange()
        Dim ox As Integer = origin.X
        Dim oy As Integer = origin.Y
        Dim q As Size
        Dim rw As Integer = 0
        'REL HT
        For Each j In _elements
            q = j.measure
            If q.Height > _height Then
                _height = q.Height
            End If
        Next j
        'NOW FOR THE BODY...
        For it As Integer = 0 To _elements.Count - 1 Step 1
            _elements.Item(it).origin.X = ox
            _elements.Item(it).origin.Y = oy
            q = _elements.Item(it).measure
            _elements.Item(it)._width = q.Width
            _elements.Item(it)._height = q.Height
            rw += _elements.Item(it)._width
            ox += q.Width
            If _elements.Item(it)._placement = 3 Then
                ' Bottom-aligns the element: column height 30, element height 18 and origin.Y 5
                ' give Y 17.
                _elements.Item(it).origin.Y = origin.Y + _height - _elements.Item(it)._height

            End If

        Next it


        _width = rw

        rpoint.X = origin.X + rcap - 16
        rpoint.Y = origin.Y - 1
    End Sub
End Class
