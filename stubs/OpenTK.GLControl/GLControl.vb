' Stand-in for OpenTK's GLControl (the OpenTK.GLControl library), which no registry here
' serves; OpenTK 2.0.0 itself is served and used (GraphicsMode, GL). This is NOT the real
' control and no renderer is rebuilt: it is a plain Windows Forms control with the members the
' 3D windows call. It creates no OpenGL context: MakeCurrent and SwapBuffers do nothing and
' VSync is only kept. Without a current context an OpenTK GL.* call jumps to an entry point
' that was never loaded and the Mono runtime aborts the whole process (SIGSEGV, seen here),
' and GraphicsContext.CurrentContext is Nothing. The 3D windows draw with GL in their Paint
' handlers, so this control raises no Paint event: it paints its background only, and the
' windows open and stay open with an empty view. GL calls a window makes outside Paint (such
' as texture loading) are not guarded and would abort the process the same way.

Namespace OpenTK

    Public Class GLControl
        Inherits UserControl

        Public Property VSync As Boolean

        Public Sub New()
        End Sub

        ''' <summary>The pixel format is ignored: no context is made from it.</summary>
        Public Sub New(mode As Graphics.GraphicsMode)
        End Sub

        ''' <summary>Would make this control's GL context current; there is none here.</summary>
        Public Sub MakeCurrent()
        End Sub

        ''' <summary>Would show the frame drawn with GL; there is none here.</summary>
        Public Sub SwapBuffers()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' No Paint event: the handlers draw with GL, which has no context here.
        End Sub
    End Class

End Namespace
