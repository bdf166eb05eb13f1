' Draws meshes through OpenTK's client-side arrays. Each graphics object holds flat vertex and
' color arrays of three floats per vertex plus index lists. drawGraphics either fills the indexed
' quads or traces the same indices as one line strip, chosen by renderingStyle. drawWire draws a
' separate wire index list after shifting every vertex part of the way toward the camera. The two
' graphics classes differ only in index width, and a Forms timer wrapper forwards its ticks to a
' private procedure.
Imports System.Windows.Forms
Imports OpenTK.Graphics.OpenGL

Public Class GraphicsObjectLORNETIA
    Private Const GL_QUADS As Integer = 0
    Private Const GL_LINES As Integer = 1
    ''' <summary>
    ''' 0 fills quads and 1 draws a line strip; drawGraphics draws nothing for any other value.
    ''' </summary>
    Public renderingStyle As Integer = GL_QUADS
    'для сплошной заливки
    Public vertices As Single()
    Public colors As Single()
    ''' <summary>
    ''' Sent to GL as unsigned 16-bit, so each index picks one three-float vertex; with Short
    ''' storage, indices above 32767 must be held as negative numbers.
    ''' </summary>
    Public indices As Short()

    Public Wirecolors As Single()
    Public Wireindices As Short()

    Public Sub drawGraphics()
        'filling
        If renderingStyle = 0 Then
            ' These pointers only take effect while the vertex and color client arrays are enabled
            ' in GL, and colors needs three floats for every vertex that indices references.
            GL.VertexPointer(3, VertexPointerType.Float, 0, vertices)
            GL.ColorPointer(3, ColorPointerType.Float, 0, colors)
            ' Every four consecutive indices form one quad; a trailing group of fewer than four is
            ' not drawn.
            GL.DrawElements(BeginMode.Quads, indices.Count, DrawElementsType.UnsignedShort, indices)
            Exit Sub
        End If

        'wire
        If renderingStyle = 1 Then
            GL.VertexPointer(3, VertexPointerType.Float, 0, vertices)
            GL.ColorPointer(3, ColorPointerType.Float, 0, colors)
            ' Reuses the fill index list, so all indices are joined into one continuous polyline
            ' rather than separate quad outlines.
            GL.DrawElements(BeginMode.LineStrip, indices.Count, DrawElementsType.UnsignedShort, indices)
        End If
    End Sub

    ''' <summary>
    ''' camera is late-bound and must expose X, Y and Z at run time; nothing is drawn when
    ''' Wireindices is Nothing.
    ''' </summary>
    Public Sub drawWire(camera)
        If Not IsNothing(Wireindices) Then
            Dim neededvertices(0 To vertices.Count - 1) As Single
            Dim nx0 As Double = 1.0
            Dim distance As Double
            Dim scale As Double
            ' The Double counter is converted to an integer index: for 12 floats the bound is 3,
            ' so vertices 0 to 3 are processed.
            For i As Double = 0 To vertices.Count / 3 - 1 Step 1.0
                distance = Math.Sqrt((camera.X - vertices(3 * i)) ^ 2 + (camera.Y - vertices(3 * i + 1)) ^ 2 + (camera.Z - vertices(3 * i + 2)) ^ 2)
                scale = nx0 / distance
                scale = NumericConstants.GetDouble(240)
                ' Moves the coordinate the fraction scale of the way toward the camera, e.g. scale
                ' 0.5 with vertex X=2 and camera X=4 gives 3.
                neededvertices(3 * i) = vertices(3 * i) + scale * (camera.X - vertices(3 * i))
                neededvertices(3 * i + 1) = vertices(3 * i + 1) + scale * (camera.Y - vertices(3 * i + 1))
                neededvertices(3 * i + 2) = vertices(3 * i + 2) + scale * (camera.Z - vertices(3 * i + 2))
            Next

            GL.VertexPointer(3, VertexPointerType.Float, 0, neededvertices)
            GL.ColorPointer(3, ColorPointerType.Float, 0, Wirecolors)
            ' Each pair of Wireindices is drawn as one separate segment, colored per vertex from
            ' Wirecolors.
            GL.DrawElements(BeginMode.Lines, Wireindices.Count, DrawElementsType.UnsignedShort, Wireindices)
        End If


    End Sub

End Class

''' <summary>
''' Same drawing as GraphicsObjectLORNETIA but with Integer indices sent as unsigned 32-bit, so a
''' mesh can address more vertices than 16-bit indices allow.
''' </summary>
Public Class GraphicsObjectIntLORNETIA
    Private Const GL_QUADS As Integer = 0
    Private Const GL_LINES As Integer = 1
    Public renderingStyle As Integer = GL_QUADS
    'для сплошной заливки
    Public vertices As Single()
    Public colors As Single()
    Public indices As Integer()

    Public Wirecolors As Single()
    Public Wireindices As Integer()

    Public Sub drawGraphics()
        'filling
        If renderingStyle = 0 Then
            GL.VertexPointer(3, VertexPointerType.Float, 0, vertices)
            GL.ColorPointer(3, ColorPointerType.Float, 0, colors)
            GL.DrawElements(BeginMode.Quads, indices.Count, DrawElementsType.UnsignedInt, indices)
            Exit Sub
        End If

        'wire
        If renderingStyle = 1 Then
            GL.VertexPointer(3, VertexPointerType.Float, 0, vertices)
            GL.ColorPointer(3, ColorPointerType.Float, 0, colors)
            GL.DrawElements(BeginMode.LineStrip, indices.Count, DrawElementsType.UnsignedInt, indices)
        End If
    End Sub

    ''' <summary>
    ''' There is no Nothing check here, so Wireindices and Wirecolors must be set before calling.
    ''' </summary>
    Public Sub drawWire(camera)
        Dim neededvertices(0 To vertices.Count - 1) As Single
        Dim scale As Double
        For i As Double = 0 To vertices.Count / 3 - 1 Step 1.0
            scale = NumericConstants.GetDouble(240)
            neededvertices(3 * i) = vertices(3 * i) + scale * (camera.X - vertices(3 * i))
            neededvertices(3 * i + 1) = vertices(3 * i + 1) + scale * (camera.Y - vertices(3 * i + 1))
            neededvertices(3 * i + 2) = vertices(3 * i + 2) + scale * (camera.Z - vertices(3 * i + 2))
        Next

        GL.VertexPointer(3, VertexPointerType.Float, 0, neededvertices)
        GL.ColorPointer(3, ColorPointerType.Float, 0, Wirecolors)
        GL.DrawElements(BeginMode.Lines, Wireindices.Count, DrawElementsType.UnsignedInt, Wireindices)
    End Sub


End Class

Module LegacyHelpers
    Public Sub oldstaff()

    End Sub

End Module

Public Class renderingTimer
    ''' <summary>
    ''' A Windows Forms timer: Tick is raised on the UI thread and Interval is in milliseconds.
    ''' </summary>
    Friend WithEvents TickTimer As Timer

    ''' <summary>
    ''' The timer starts stopped; ticks begin only after StartTimer.
    ''' </summary>
    Sub New(ByVal TickValue As Integer)
        TickTimer = New Timer()
        TickTimer.Interval = TickValue
    End Sub

    Public Sub StartTimer()
        TickTimer.Start()
    End Sub

    Public Sub StopTimer()
        TickTimer.Stop()
    End Sub

    Private Sub Timer_Tick() Handles TickTimer.Tick
        SampleProcedure()
    End Sub

    Private Sub SampleProcedure()
    End Sub
End Class
