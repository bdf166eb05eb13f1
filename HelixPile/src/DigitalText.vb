' Builds and draws 3D text in OpenGL in two ways. DigitalText lays out one wire outline per
' character, stepping along the nh direction from a start point. font3D reads a glyph table and a
' texture from a font folder; its Dict maps characters to rows of that table. GenText3D uses that
' map to turn a word into glyph indexes once, at construction, and drawGraphics3D then emits one
' textured quad per glyph. Call a font3D load method before drawing any GenText3D that uses it.
Imports OpenTK.Graphics.OpenGL

Partial Public Class DigitalText
    Private letters As New List(Of GraphicsObjectInt)
    ''' <summary>
    ''' Each character gets its own outline, placed at ni plus desp times nh, so letters line up
    ''' along nh while nv gives their upward direction.
    ''' </summary>
    Public Sub New(ByRef word As String, ByRef ls As Double, ByRef ni() As Double, ByRef nh() As Double, ByRef nv() As Double)

        Dim desp As Double = 0

        For Each letter As Char In word
            letters.Add(Me.GetGraphicsWord(letter, ls, {ni(0) + desp * nh(0), ni(1) + desp * nh(1), ni(2) + desp * nh(2)}, nh, nv))
            ' The advance per letter is a fixed multiple of ls, so spacing scales with letter size
            ' and ignores which character was drawn.
            desp += NumericConstants.GetDouble2(83) * ls
        Next


    End Sub

    Public Sub renderGraphics()

        ' Outlines are drawn as wireframes in the order the characters appeared in the word.
        For i As Integer = 0 To letters.Count - 1
            letters(i).drawWire()
        Next

    End Sub

    Public Function GetGraphicsWord(ByRef c As Char, ByRef ls As Double, ByRef ni() As Double, ByRef nh() As Double, ByRef nv() As Double) As GraphicsObjectInt

        Select Case c
            Case "0"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "1"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "2"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "3"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "4"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "5"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "6"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "7"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "8"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case "9"
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
            Case Else
                GetGraphicsWord = getGraphicsZero(ls, ni, nh, nv)
        End Select


    End Function
    ''' <summary>
    ''' Sixteen points go round the outline, starting at the middle of the right side. With ls = 2,
    ''' i = 0 gives h = 1 and v = 1, and i = 4 gives cos = 0 and sin = 1, so h = 0.5 and v = 2, the
    ''' top centre.
    ''' </summary>
    Private Function getGraphicsZero(ByRef ls As Double, ByRef ni() As Double, ByRef nh() As Double, ByRef nv() As Double) As GraphicsObjectInt
        'outline of a digit: an ellipse ls high and ls/2 wide, from ni along nh (width) and nv (height)
        Dim n As Integer = 16
        Dim x(n - 1), y(n - 1), z(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim h As Double = ls * (0.25 + 0.25 * Math.Cos(2 * Math.PI * i / n))
            Dim v As Double = ls * (0.5 + 0.5 * Math.Sin(2 * Math.PI * i / n))
            ' Each point is ni plus h along nh plus v along nv, so nh and nv set the plane and
            ' orientation of the outline.
            x(i) = ni(0) + h * nh(0) + v * nv(0) : y(i) = ni(1) + h * nh(1) + v * nv(1) : z(i) = ni(2) + h * nh(2) + v * nv(2)
        Next
        getGraphicsZero = New GraphicsObjectInt
        getGraphicsZero.createPerimeter(x, y, z, Drawing.Color.Black)
    End Function



End Class



Public Class font3D
    Public id As Integer

    Dim indices As New List(Of Integer)

    Public textbase As String = ""
    Public xi(NumericConstants.GetInt2(1087) - 1) As Double
    Public yi(NumericConstants.GetInt2(1087) - 1) As Double
    Public Cwidth(NumericConstants.GetInt2(1087) - 1) As Double
    Public Cheight(NumericConstants.GetInt2(1087) - 1) As Double
    Public cheightMax As Double

    ''' <summary>
    ''' Maps a character to its row in xi, yi, Cwidth and Cheight. Dict.Add throws on a repeated
    ''' character.
    ''' </summary>
    Public Dict As New Dictionary(Of String, Integer)

    Sub New(id)

        Me.id = id
        Dim c As Integer = 0
        ' Rows are numbered by each character's position in textbase, so textbase must list
        ' characters in the same order as the lines of the glyph file.
        For Each letter As Char In textbase
            Dict.Add(letter, c)
            c += 1
        Next

    End Sub


    Public Sub load14Font()
        Dim dir As String = FileUtilities.GetDeepEXDocumentsFolder() & "\" & UnitConversions.FileNameZ
        Dim path As String = ""
        ' In pad mode the font folder is read from the project folder; otherwise it is read from
        ' the documents folder.
        If (AppState.IsPadEnabled) Then
            path = UnitConversions.ProjectFolder & "\14.pfnt"
        Else
            path = FileUtilities.GetDeepEXDocumentsFolder() & "\" & UnitConversions.FileNameZ & "\14.pfnt"
        End If
        ' Reset so that cheightMax ends up as the tallest glyph in this file only.
        cheightMax = 0
        Dim file As String = path & "\14.txt"
        Dim sr As New System.IO.StreamReader(file)
        Dim lines As String()
        Dim c As Integer = 0
        ' One line per glyph, each with at least four fields split by tabs or commas, with empty
        ' fields dropped. A file with more lines than the arrays hold throws
        ' IndexOutOfRangeException.
        While Not sr.EndOfStream
            Dim line As String = sr.ReadLine()
            lines = line.Split({vbTab, ","}, StringSplitOptions.RemoveEmptyEntries)
            ' Atlas positions are divided by the same divisor that drawGraphics3D applies to
            ' widths and heights when it builds texture coordinates.
            xi(c) = lines(0) / NumericConstants.GetDouble2(2848)
            yi(c) = lines(1) / NumericConstants.GetDouble2(2848)
            Cwidth(c) = CDbl(lines(2))
            Cheight(c) = CDbl(lines(3))
            cheightMax = Math.Max(cheightMax, Cheight(c))
            c += 1
        End While
        sr.Dispose()
        ' The texture is loaded under this font's id only after the glyph table has been read.
        GraphicsHelpers2.loadtexture(id, path & "\14.jpg")
    End Sub

    Public Sub load20Font()
        Dim dir As String = FileUtilities.GetDeepEXDocumentsFolder() & "\" & UnitConversions.FileNameZ
        Dim path As String = ""
        If (AppState.IsPadEnabled) Then
            path = UnitConversions.ProjectFolder & "\20.pfnt"
        Else
            path = FileUtilities.GetDeepEXDocumentsFolder() & "\" & UnitConversions.FileNameZ & "\20.pfnt"
        End If
        cheightMax = 0
        Dim file As String = path & "\20.txt"
        Dim sr As New System.IO.StreamReader(file)
        Dim lines As String()
        Dim c As Integer = 0
        While Not sr.EndOfStream
            Dim line As String = sr.ReadLine()
            lines = line.Split({vbTab, ","}, StringSplitOptions.RemoveEmptyEntries)
            xi(c) = lines(0) / NumericConstants.GetDouble2(2848)
            yi(c) = lines(1) / NumericConstants.GetDouble2(2848)
            Cwidth(c) = CDbl(lines(2))
            Cheight(c) = CDbl(lines(3))
            cheightMax = Math.Max(cheightMax, Cheight(c))
            c += 1
        End While
        sr.Dispose()
        GraphicsHelpers2.loadtexture(id, path & "\20.jpg")
    End Sub


End Class


Public Class GenText3D
    Public word As String
    Public x3d, y3d, z3d As Double
    Public xo, yo, zo As Double
    Public lettersize As Double
    Public color As System.Drawing.Color

    Dim nh(), nv() As Double
    Dim indexes As New List(Of Integer)
    Dim font As font3D

    Public Sub New(ByRef font As font3D, x3d As Double, y3d As Double, z3d As Double, ByRef nh() As Double, ByRef nv() As Double, ByVal word As String, ByRef lettersize As Double, ByRef color As System.Drawing.Color)

        Me.font = font
        Me.word = word
        Me.lettersize = lettersize
        Me.color = color
        indexes.Clear()
        For Each l As Char In word
            ' Looking a character up in Dict throws KeyNotFoundException if it is not in the font,
            ' so every character must be in Dict before construction.
            indexes.Add(font.Dict(l))
        Next
        Me.x3d = x3d
        Me.y3d = y3d
        Me.z3d = z3d
        Me.nh = nh
        Me.nv = nv


    End Sub

    Public Sub drawGraphics3D()

        ' The pen restarts at the anchor on every call, so repeated draws never drift.
        xo = x3d
        yo = y3d
        zo = z3d
        GL.Enable(EnableCap.Texture2D)
        GL.BindTexture(TextureTarget.Texture2D, 0)
        GL.Begin(BeginMode.Quads)
        GL.Color4(color.R / 255, color.G / 255, color.B / 255, NumericConstants.GetDouble2(9))

        Dim index As Integer
        Dim ex, ey As Double
        For i As Integer = 0 To indexes.Count - 1
            index = indexes(i)
            ' The quad size is the glyph's table size times lettersize, so glyphs keep their
            ' relative proportions.
            ex = font.Cwidth(index) * lettersize
            ey = font.Cheight(index) * lettersize
            Dim dZ As Integer = 0
            ' Only the glyph at this one index is shifted in z, by an amount taken from another
            ' glyph's height.
            If (index = NumericConstants.GetInt2(24)) Then
                dZ = CInt(font.Cheight(NumericConstants.GetInt2(27)) / NumericConstants.GetDouble2(11) - NumericConstants.GetDouble2(11))
            End If
            ' Corners go origin, plus width along nh, plus width and height, then plus height
            ' along nv. The origin corner takes texture v = yi plus the scaled height, so atlas
            ' rows grow downward while nv points up.
            GL.TexCoord2(font.xi(index), font.yi(index) + font.Cheight(index) / NumericConstants.GetDouble2(2848))
            GL.Vertex3(xo, yo, zo + dZ)
            GL.TexCoord2(font.xi(index) + font.Cwidth(index) / NumericConstants.GetDouble2(2848), font.yi(index) + font.Cheight(index) / NumericConstants.GetDouble2(2848))
            GL.Vertex3(xo + ex * nh(0), yo + ex * nh(1), zo + ex * nh(2) + dZ)
            GL.TexCoord2(font.xi(index) + font.Cwidth(index) / NumericConstants.GetDouble2(2848), font.yi(index))
            GL.Vertex3(xo + ey * nv(0) + ex * nh(0), yo + ey * nv(1) + ex * nh(1), zo + ex * nh(2) + ey * nv(2) + dZ)
            GL.TexCoord2(font.xi(index), font.yi(index))
            GL.Vertex3(xo + ey * nv(0), yo + ey * nv(1), zo + ey * nv(2) + dZ)
            ' The pen moves on by the glyph width in x only.
            xo += ex
        Next


        GL.End()
        GL.Disable(EnableCap.Texture2D)

    End Sub

End Class
