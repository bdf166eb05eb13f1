' Lays out a row of mFrac elements from left to right. getWidth caches the sum of element widths
' plus each element's comma, and getHeight caches the tallest element. arrange calls both first,
' then gives each element an origin at a running x offset before the element arranges itself.
Imports System.Drawing.Drawing2D
Imports netDxf.Header

Public Class mRow
    Public Elements As System.Collections.Generic.List(Of mFrac)
    Public origin As Point
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public Sub New()
        Elements = New System.Collections.Generic.List(Of mFrac)
        origin = New Point(0, 20)

    End Sub
    Public Function getWidth() As Integer
        Dim ww As Integer = 0
        ' Typing the loop variable as Object makes getWidth and comma late-bound calls that are
        ' resolved at run time.
        For Each m As Object In Elements
            ww = ww + m.getWidth() + m.comma
        Next
        Width = ww
        Return Width
    End Function

    Public Function getHeight() As Integer
        Dim hh As Integer = 0
        For Each m As Object In Elements
            If m.getHeight > hh Then hh = m.getHeight
        Next
        Height = hh
        Return Height
    End Function

    Public Sub arrange()
        getWidth()
        getHeight()
        Dim d0, h0 As Integer
        Dim cm As Integer = 20
        Dim frw As Integer
        d0 = origin.X
        h0 = origin.Y
        For i = 0 To Elements.Count - 1
            If (True) Then
                frw = Elements(i).getWidth
                cm = 3

                ' Rooted elements also advance the offset by their root's measured width and get
                ' no gap. Other elements get a 3-unit gap, so widths 30 then 40 starting at x 0
                ' put the second element at 33.
                If Elements(i).root Then
                    frw = frw + Elements(i)._rootElement.measure.Width
                    cm = 0
                End If


                Elements(i).getHeight()
                Elements(i).origin.X = d0
                Elements(i).origin.Y = h0
                d0 = d0 + frw + cm

                If (Elements(i).simple) Then
                    ' Height 80 and _height 40 give 40/8+40 = 45, which replaces origin.Y.
                    Elements(i).origin.Y = (Height - Elements(i)._height) / 8 + 40
                End If

                Elements(i).arrange()
            End If
        Next

    End Sub

End Class
