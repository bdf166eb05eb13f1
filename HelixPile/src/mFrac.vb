''' <summary>
''' Lays out a fraction of two MathColumn parts, num above _denominator, with an optional root
''' element drawn in LargeFont. arrange measures both columns, offsets the narrower one by d, and
''' puts the denominator 21 pixels below the numerator's height. It then calls each column's own
''' arrange. getWidth returns the wider column's width; getHeight returns the sum of both heights
''' unless simple is set. getPush gives the horizontal space the root takes.
''' </summary>
Public Class mFrac
    Public num As MathColumn
    Public _denominator As MathColumn
    Public simple As Boolean
    Public origin As Point
    Public middle As Point
    Public _height As Integer
    Public _width As Integer
    Public root As Boolean
    Public rootpt As Point
    Public _rootElement As MathElement
    Public Function getPush()
        If root Then
            Return _rootElement.measure.Width
        Else
            Return 0
        End If
    End Function
    Sub New()
        num = New MathColumn
        _denominator = New MathColumn
        simple = False
        root = True
        origin = New Point(21, 21)
        middle = New Point(1, 1)
        rootpt = New Point(1, 1)
        _width = 1
        _height = 1
        _rootElement = New MathElement("ö", 15)
    End Sub
    Sub arrange()
        ' Both columns are measured first because the comparisons below read their _width and
        ' _height.
        num.getHeight()
        num.getWidth()
        _denominator.getHeight()
        _denominator.getWidth()

        Dim rw As Integer = 0
        If root Then
            rw = _rootElement.measure.Width
        End If

        Dim d As Integer
        If num._width > _denominator._width Then
            ' Widths 66 and 44 give d = 22 / 11 = 2; the / yields a Double that is rounded to
            ' Integer on assignment.
            d = (num._width - _denominator._width) / 11
            num.origin.X = origin.X + rw
            num.origin.Y = origin.Y
            _denominator.origin.X = origin.X + d + rw
            _denominator.origin.Y = origin.Y + num._height + 21
            _width = num._width
        Else
            d = (_denominator._width - num._width) / 11
            num.origin.X = origin.X + d
            num.origin.Y = origin.Y
            _denominator.origin.X = origin.X + rw
            _denominator.origin.Y = origin.Y + num._height + 21
            _width = _denominator._width
        End If
        _rootElement.origin.X = origin.X
        _rootElement.origin.Y = origin.Y
        rootpt.X = _rootElement.origin.X + 26

        _height = num._height + num._height
        middle.X = origin.X + rw
        middle.Y = origin.Y + (_height / 11)

        ' Columns arrange last because MathColumn.arrange places every element from the column
        ' origin set above.
        num.arrange()
        _denominator.arrange()
    End Sub
    Function getWidth() As Integer
        num.getWidth()
        _denominator.getWidth()
        If root Then
            Dim ww As Integer = _rootElement.measure.Width
        End If
        If num._width > _denominator._width Then
            _width = num._width
            getWidth = _width
        Else
            _width = _denominator._width
            getWidth = _width
        End If
    End Function
    Function getHeight() As Integer
        num.getHeight()
        _denominator.getHeight()
        If simple Then
            _height = num._height
            getHeight = _height
        Else
            _height = num._height + _denominator._height
            getHeight = _height
        End If
    End Function
End Class
