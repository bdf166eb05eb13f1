' Stand-in for OpenTK's GLControl (the OpenTK.GLControl library), which no registry here
' serves; OpenTK 2.0.0 itself is served and does the GL work. This is NOT the real control and
' no renderer is rebuilt. It asks OpenTK for a GL context on a hidden window of its own size
' (under Xvfb that is Mesa's software renderer); MakeCurrent makes that context current, and
' SwapBuffers reads the frame drawn with GL back and shows it as the control's picture.
' Where no context can be had (a display without GLX), there is no context: an OpenTK GL.*
' call then jumps to an entry point that was never loaded and the Mono runtime aborts the
' whole process (SIGSEGV, seen here), and GraphicsContext.CurrentContext is Nothing. So
' without a context the control raises no Paint event, where the 3D windows draw with GL,
' and paints its background only; GL calls a window makes elsewhere are not guarded.

Namespace OpenTK

    Public Class GLControl
        Inherits UserControl

        Private ReadOnly _mode As Graphics.GraphicsMode
        Private _window As NativeWindow
        Private _context As Graphics.GraphicsContext
        Private _triedContext As Boolean
        Private _frame As Bitmap

        Public Property VSync As Boolean

        Public Sub New()
        End Sub

        ''' <summary>The pixel format asked of the context.</summary>
        Public Sub New(mode As Graphics.GraphicsMode)
            _mode = mode
        End Sub

        ''' <summary>Makes this control's GL context current, first making one if none was tried.</summary>
        Public Sub MakeCurrent()
            If Not _triedContext Then CreateContext()
            If _context IsNot Nothing Then _context.MakeCurrent(_window.WindowInfo)
        End Sub

        ''' <summary>Shows the frame drawn with GL since the last swap.</summary>
        Public Sub SwapBuffers()
            If _context Is Nothing OrElse Width <= 0 OrElse Height <= 0 Then Return
            Dim frame As New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppRgb)
            Dim data = frame.LockBits(New Rectangle(0, 0, Width, Height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppRgb)
            Graphics.OpenGL.GL.ReadPixels(0, 0, Width, Height, Graphics.OpenGL.PixelFormat.Bgra, Graphics.OpenGL.PixelType.UnsignedByte, data.Scan0)
            frame.UnlockBits(data)
            frame.RotateFlip(RotateFlipType.RotateNoneFlipY)
            _context.SwapBuffers()
            If _frame IsNot Nothing Then _frame.Dispose()
            _frame = frame
        End Sub

        ' The requested pixel format first, then the display's default one.
        Private Sub CreateContext()
            _triedContext = True
            For Each mode In {_mode, Graphics.GraphicsMode.Default}
                If mode Is Nothing Then Continue For
                Try
                    _window = New NativeWindow(Math.Max(1, Width), Math.Max(1, Height), "", GameWindowFlags.Default, mode, DisplayDevice.Default)
                    _context = New Graphics.GraphicsContext(mode, _window.WindowInfo)
                    _context.MakeCurrent(_window.WindowInfo)
                    _context.LoadAll()
                    Return
                Catch ex As Exception
                    If _window IsNot Nothing Then _window.Dispose()
                    _window = Nothing
                    _context = Nothing
                End Try
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            If _window IsNot Nothing AndAlso Width > 0 AndAlso Height > 0 Then _window.ClientSize = Size
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not _triedContext Then MakeCurrent()
            If _context Is Nothing Then Return
            MyBase.OnPaint(e)
            If _frame IsNot Nothing Then e.Graphics.DrawImageUnscaled(_frame, 0, 0)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If _context IsNot Nothing Then _context.Dispose()
                If _window IsNot Nothing Then _window.Dispose()
                If _frame IsNot Nothing Then _frame.Dispose()
                _context = Nothing
                _window = Nothing
                _frame = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
