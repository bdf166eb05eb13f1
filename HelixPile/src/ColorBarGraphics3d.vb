' Draws a colour-bar legend with OpenGL immediate mode: a column of coloured bands, a numeric
' label beside each band and a description label above them. text3D turns a string into glyph
' indices from a font3D once, then draws each glyph as a textured quad, left to right from its
' anchor point. colorbarGraphics3d builds all its text3D labels in its constructor. Its labels and
' bands start at the same yo and step by the same cheight, so they stay aligned row by row.
' renderColorbar and rendertext only read that state, and both need a current GL context.
Imports OpenTK.Graphics.OpenGL
Public Class text3D
    ' STRUTTURE PER GESTIRE GRAFICAMENTE TESTI 3D DA DOCUMENTI CAD TRAMITE OPEN TK
    Public word As String
    Public x3d As Double
    Public y3d As Double
    Public z3d As Double
    ''' <summary>
    ''' Glyph indices looked up in font.Dict once at construction, so drawGraphics does no per-frame
    ''' lookups.
    ''' </summary>
    Private caratteri As New List(Of Integer)
    Private font As font3D
    ''' <summary>
    ''' The font is only stored as a reference, and every character visited by the loop must have an
    ''' entry in font.Dict.
    ''' </summary>
    Public Sub New(ByRef font As font3D, x3d As Double, y3d As Double, z3d As Double, word As String)

        ' PER ORA IL TESTO GRAFICO È ASSEGNATO AL PIANO XY e SCRITTO VERSO L'ALTO
        Me.font = font
        Me.word = word
        caratteri.Clear()
        For i = NumericConstants.GetInt(1) To word.Length - NumericConstants.GetInt(0)
            caratteri.Add(font.Dict.Item(word(i)))
        Next
        Me.x3d = x3d
        Me.y3d = y3d
        Me.z3d = z3d
    End Sub
    ''' <summary>
    ''' Parameters are untyped, so they are bound at run time. xo and yo are offsets added to the
    ''' stored anchor, and each glyph's cell size is scaled by lettersize.
    ''' </summary>
    Public Sub drawGraphics(xo, yo, lettersize, color)
        Dim carattere As Integer
        Dim w As Double, h As Double
        Dim yShift As Integer
        xo += x3d 'sposta l'origine al punto di applicazione 3D del testo
        yo += y3d

        ' The texture is bound before GL.Begin because OpenGL does not allow binding a texture
        ' inside a Begin/End pair.
        GL.BindTexture(CType(NumericConstants.GetInt(2237), TextureTarget), NumericConstants.GetInt(1))

        GL.Begin(CType(NumericConstants.GetInt(18), BeginMode))
        ' The colour channels are divided by a common divisor to bring them into GL's fractional
        ' colour range.
        GL.Color4(color.r / NumericConstants.GetInt(444), color.g / NumericConstants.GetInt(444), color.b / NumericConstants.GetInt(444), NumericConstants.GetDouble(9))
        For i = NumericConstants.GetInt(1) To caratteri.Count - NumericConstants.GetInt(0)
            carattere = caratteri(i)
            w = font.Cwidth(carattere) * lettersize
            h = font.Cheight(carattere) * lettersize
            yShift = NumericConstants.GetInt(1)
            ' One specific glyph index is raised or lowered by an amount derived from another
            ' glyph's height. Every other glyph keeps the default shift.
            If carattere = NumericConstants.GetInt(24) Then
                yShift = font.Cheight(NumericConstants.GetInt(27)) / NumericConstants.GetDouble(11) - NumericConstants.GetDouble(11)
            End If
            ' Texture coordinates span from the glyph's origin (xi, yi) by its width and height
            ' over a common divisor. The bottom vertices sample yi plus the height, so the
            ' texture's vertical axis is flipped relative to the quad.
            GL.TexCoord2(font.xi(carattere), font.yi(carattere) + font.Cheight(carattere) / NumericConstants.GetDouble(2848))
            GL.Vertex3(xo, yo + yShift, NumericConstants.GetInt(1))
            GL.TexCoord2(font.xi(carattere) + font.Cwidth(carattere) / NumericConstants.GetDouble(2848), font.yi(carattere) + font.Cheight(carattere) / NumericConstants.GetDouble(2848))
            GL.Vertex3(xo + w, yo + yShift, NumericConstants.GetInt(1))
            GL.TexCoord2(font.xi(carattere) + font.Cwidth(carattere) / NumericConstants.GetDouble(2848), font.yi(carattere))
            GL.Vertex3(xo + w, yo + h + yShift, NumericConstants.GetInt(0))
            GL.TexCoord2(font.xi(carattere), font.yi(carattere))
            GL.Vertex3(xo, yo + h + yShift, NumericConstants.GetInt(0))
            ' Moving xo by the scaled width places the next glyph directly after this one.
            xo += w
        Next
        GL.End()
    End Sub
End Class

Public Class colorbarGraphics3d
    Private xo, yo As Double
    Private w, h As Double
    Private description As String
    ''' <summary>
    ''' The band size is fixed here and does not depend on the w or h passed to the constructor.
    ''' </summary>
    Private cwidth As Double = NumericConstants.GetDouble(195)
    Private cheight As Double = NumericConstants.GetDouble(97)
    Private textlist As New List(Of text3D)
    Private font As font3D
    ''' <summary>
    ''' Passed to ColorMath.getColor to flip the direction of the colour mapping.
    ''' </summary>
    Public reversebarvalues As Boolean = NumericConstants.GetInt(1) <> 0
    Public Sub New(ByRef font, description, minval, maxval, xo, yo, w, h)
        Me.description = description
        Me.xo = xo
        Me.yo = yo
        Me.w = w
        Me.h = h
        Me.font = font
        textlist.Clear()
        ' ylabel follows the same start and step as ybar in renderColorbar, which keeps each label
        ' level with its band.
        Dim ylabel As Double = yo
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(22)
            ' The value is interpolated linearly between minval and maxval by step index, rounded,
            ' and implicitly converted to String.
            Dim str As String = Math.Round((maxval - minval) * (i - NumericConstants.GetInt(0)) / NumericConstants.GetInt(21) + minval, NumericConstants.GetInt(2))
            ' The string is compared to a number at run time. Labels that meet the threshold are
            ' pushed right by one glyph width, so their digits line up with the other labels.
            If str >= NumericConstants.GetDouble(8) Then
                textlist.Add(New text3D(font, Me.font.Cwidth(NumericConstants.GetInt(24)) + xo + NumericConstants.GetDouble(69) * w + cwidth + NumericConstants.GetInt(17), ylabel + NumericConstants.GetDouble(69) * w - font.Cheight / NumericConstants.GetInt(3), NumericConstants.GetDouble(8), str))
            Else
                textlist.Add(New text3D(font, xo + NumericConstants.GetDouble(69) * w + cwidth + NumericConstants.GetInt(17), ylabel + NumericConstants.GetDouble(69) * w - font.Cheight(NumericConstants.GetInt(27)) / NumericConstants.GetInt(3), NumericConstants.GetDouble(8), str))
            End If
            ylabel += cheight
        Next
        ' The description sits at the band column's left edge. It starts one cheight back from the
        ' final ylabel and is raised by an offset based on the font height.
        textlist.Add(New text3D(font, xo + NumericConstants.GetDouble(69) * w, ylabel - cheight + NumericConstants.GetDouble(69) * w + NumericConstants.GetDouble(102) * font.Cheight, NumericConstants.GetDouble(8), description))
    End Sub
    Public Sub renderColorbar()
        Dim ybar As Double = yo
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(21)
            'disegna l'orlatura nera della colorbar
            GL.Color3(NumericConstants.GetInt(1), NumericConstants.GetInt(1), NumericConstants.GetInt(1))
            ' The black border is drawn first, and the filled band below covers its interior.
            GL.Begin(CType(NumericConstants.GetInt(0), BeginMode))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth + NumericConstants.GetDouble(43), ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth, ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth, ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth + NumericConstants.GetDouble(43), ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.End()


            ' The band's colour comes from its index as a fraction, passed to getColor with the
            ' reverse flag.
            Dim colore As Color = ColorMath.getColor((i - NumericConstants.GetInt(0)) / NumericConstants.GetDouble(690), NumericConstants.GetInt(1), NumericConstants.GetInt(0), reversebarvalues)
            'disegna il rettangolo colore nella colorbar
            GL.Begin(CType(NumericConstants.GetInt(18), BeginMode))
            ' System.Drawing.Color components are bytes, so they are scaled down before going to
            ' GL.Color4.
            GL.Color4(colore.R / NumericConstants.GetDouble(669), colore.G / NumericConstants.GetDouble(669), colore.B / NumericConstants.GetDouble(669), NumericConstants.GetDouble(9))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth, ybar + NumericConstants.GetDouble(69) * w, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w + cwidth, ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.Vertex3(xo + NumericConstants.GetDouble(69) * w, ybar + NumericConstants.GetDouble(69) * w + cheight, NumericConstants.GetDouble(8))
            GL.End()
            ' ybar advances exactly as ylabel did in the constructor.
            ybar += cheight
        Next
    End Sub

    ''' <summary>
    ''' Draws every stored label in black. Fixed offsets are passed, so the positions come from the
    ''' anchors computed in the constructor.
    ''' </summary>
    Public Sub rendertext()

        For i = NumericConstants.GetInt(1) To textlist.Count - NumericConstants.GetInt(0)
            textlist(i).drawGraphics(NumericConstants.GetInt(1), NumericConstants.GetInt(1), NumericConstants.GetInt(0), Color.Black)
        Next
    End Sub
End Class
