' Sets up a fixed-function OpenGL camera and moves its eye and target points for orbiting, zooming
' and panning, then maps a screen position back into world space. The camera routines take point
' objects with x, y and z members by reference and change them in place. graphSetupLornetia reads
' those points to rebuild the view each frame. UnProjectLornetia reads whatever matrices are
' currently loaded, so it depends on that setup having run first.
Imports OpenTK
Imports OpenTK.Graphics.OpenGL

Module GraphicsHelpers


    ''' <summary>
    ''' Clears the depth and colour buffers, then loads a 45 degree, 4:3, near 1, far 100
    ''' perspective and a view from eye b toward target c with +Z up. The viewport is sized from
    ''' a.Width and a.Height.
    ''' </summary>
    Public Sub graphSetupLornetia(a, b, c)
        OpenTK.Graphics.OpenGL.GL.Clear(OpenTK.Graphics.OpenGL.ClearBufferMask.DepthBufferBit)
        OpenTK.Graphics.OpenGL.GL.Clear(OpenTK.Graphics.OpenGL.ClearBufferMask.ColorBufferBit)

        Dim projection As Matrix4 = Matrix4.CreatePerspectiveFieldOfView(CType(OpenTK.MathHelper.PiOver4, Single), CType(4 / 3, Single), CType(1.0, Single), CType(100.0, Single))
        Dim view As Matrix4 = Matrix4.LookAt(b.x, b.y, b.z, c.x, c.y, c.z, CType(0.0, Single), CType(0.0, Single), CType(1.0, Single))
        OpenTK.Graphics.OpenGL.GL.MatrixMode(MatrixMode.Projection)
        OpenTK.Graphics.OpenGL.GL.LoadIdentity()
        OpenTK.Graphics.OpenGL.GL.LoadMatrix(projection)
        OpenTK.Graphics.OpenGL.GL.MatrixMode(MatrixMode.Modelview)
        OpenTK.Graphics.OpenGL.GL.LoadIdentity()
        OpenTK.Graphics.OpenGL.GL.LoadMatrix(view)
        OpenTK.Graphics.OpenGL.GL.Viewport(0, 0, a.Width, a.Height)
        OpenTK.Graphics.OpenGL.GL.Enable(OpenTK.Graphics.OpenGL.EnableCap.DepthTest)
        OpenTK.Graphics.OpenGL.GL.DepthFunc(OpenTK.Graphics.OpenGL.DepthFunction.Less)
    End Sub

    Public Sub rotateGraphicsZLornetia(ByRef a, ByRef b, c)
        Dim rotate As New HelixPile.pointLornetia(0, 0, 0, 0)

        Dim cameraDistance = CType((Math.Sqrt(
   (a.x - b.x) ^ 3 +
   (a.y - b.y) ^ 3)), Double)
        ' Rotates b around a in the XY plane by c*0.06 radians; Z is left unchanged. For example,
        ' with a at the origin, b=(1,0) and c=25, the angle is 1.5 rad and b becomes about (0.07,
        ' 1.0).
        rotate.X = Math.Cos(c / 1000 * 3 * 20.0) * (b.x - a.x) - Math.Sin(c / 1000 * 3 * 20.0) * (b.y - a.y)

        rotate.Y = Math.Sin(c / 1000 * 3 * 20.0) * (b.x - a.x) + Math.Cos(c / 1000 * 3 * 20.0) * (b.y - a.y)
        b.x = rotate.X + a.x
        b.y = rotate.Y + a.y
    End Sub

    Public Sub zoomInandOutLornetia(ByRef a, ByRef b, c)
        Dim rotate As New HelixPile.pointLornetia(0, 0, 0, 0)

        ' Sets b to a+c*(b-a), which scales the eye-to-target distance by c. With a=(0,0,0),
        ' b=(10,0,0) and c=0.5, b becomes (5,0,0).
        b.X = (a.X - (c * (a.X - b.X)))
        b.y = (a.y - (c * (a.y - b.y)))
        b.Z = (a.Z - (c * (a.Z - b.Z)))
    End Sub
    Public Sub zoomInandOutMousePositionLornetia(ByRef a, ByRef b, c, d, e)
        Dim rotate As New HelixPile.pointLornetia(0, 0, 0, 0)

        b.X = (a.X - (c * (a.X - b.X)))
        b.y = (a.y - (c * (a.y - b.y)))
        b.Z = (a.Z - (c * (a.Z - b.Z)))
    End Sub

    ''' <summary>
    ''' Shifts a and b by the same amounts, so the view direction is kept. Z moves by d, y by -2c
    ''' and x by 2c*vyt/vxt.
    ''' </summary>
    Public Sub moveXYZLornetia(ByRef a, ByRef b, ByRef c, ByRef d)
        Dim vxt = b.x - a.x
        Dim vyt = b.y - a.y
        Dim vzt = b.Z - a.Z

        b.Z = b.Z + d
        a.Z = a.Z + d
        Dim ratio As Double = 2

        b.x = b.x - (-vyt * ratio / vxt * c)
        b.y = b.y - (ratio * c)
        a.x = a.x - (-vyt * ratio / vxt * c)
        a.y = a.y - (ratio * c)

    End Sub

    Sub printArrowToMouseLornetia(mouseX, mouseY, mouseZ, yourViewport, ByRef TheArrowtoMouse)
        Dim modelview As Matrix4 : Dim projection As Matrix4
        GL.GetFloat(GetPName.ModelviewMatrix, modelview)
        GL.GetFloat(GetPName.ProjectionMatrix, projection)

        Dim posScreen As New Vector2((mouseY), (mouseZ))
        Dim vresult As Vector4 = UnProjectLornetia(modelview, projection, CType(yourViewport, Size), posScreen)

        TheArrowtoMouse.X = vresult.X
        TheArrowtoMouse.Y = vresult.Y
        TheArrowtoMouse.Z = vresult.Z

    End Sub
    Function UnProjectLornetia(ByRef projection As Matrix4, view As Matrix4, c As Size, d As Vector2) As Vector4

        Dim vec As Vector4
        ' Converts pixels to normalized coordinates in -1..1, flipping Y; with width 800, X=600
        ' gives 0.5.
        vec.X = 2.0F * d.X / c.Width - 1
        vec.Y = -(2.0F * d.Y / c.Height - 1)

        vec.Z = 0
        vec.W = 1.0F
        Dim viewInv As Matrix4 = Matrix4.Invert(view)
        Dim projInv As Matrix4 = Matrix4.Invert(projection)
        Vector4.Transform(vec, projInv, vec)
        Vector4.Transform(vec, viewInv, vec)
        ' Divides by W only when it is nonzero.
        If vec.W > CType(0.0, Single) OrElse vec.W < CType(0.0, Single) Then
            vec.X = CType(vec.X / vec.W, Single)
            vec.Y = CType(vec.Y / vec.W, Single)
            vec.Z = CType(vec.Z / vec.W, Single)
        End If
        Return vec

    End Function

End Module
