' Sets up the fixed-function OpenGL pipeline through OpenTK for a camera that looks from an eye
' point toward a center point. It also moves that camera by rotating or scaling the eye-to-target
' offset, projects world points to window pixels, and uploads bitmaps as textures for flat quads.
' graphSetup or graphSetupWithLight replace the projection and modelview matrices and the lighting
' before each frame is drawn. The rotate and zoom helpers change the points passed to them by
' reference, and the caller passes those points to the next setup call. The parameterless
' loadtexture fills the shared TextureIds array and leaves its first texture bound.
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL
Imports System.Math

Module GraphicsHelpers2

    ''' <summary>
    ''' Holds two texture names (indices 0 and 1), generated by the parameterless loadtexture; only
    ''' index 0 receives image data in this module.
    ''' </summary>
    Public TextureIds(1) As Integer

    ''' <summary>
    ''' Object parameters are late-bound: control needs Width and Height, while eye, center and up
    ''' need x, y and z. Run it with the GL context current and before drawing, because it replaces
    ''' both matrices.
    ''' </summary>
    Public Sub graphSetup(control As Object, eye As Object, center As Object, up As Object, Optional clearScreen As Object = True, Optional reserved As Object = False)

        If clearScreen Then
            GL.Clear(ClearBufferMask.ColorBufferBit)
            GL.Clear(ClearBufferMask.DepthBufferBit)
        End If

        ' The aspect ratio follows the control, e.g. an 800x500 control gives 1.6; geometry nearer
        ' than 1 or farther than 75 units from the eye is clipped.
        Dim p As OpenTK.Matrix4 = OpenTK.Matrix4.CreatePerspectiveFieldOfView(64.0, control.Width / control.Height, 1.0, 75.0)
        Dim m_view As OpenTK.Matrix4 = OpenTK.Matrix4.LookAt(eye.x, eye.y, eye.z, center.x, center.y, center.z, up.x, up.y, up.z)

        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.LoadMatrix(p)

        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.LoadMatrix(m_view)

        GL.Viewport(0, 0, control.Width, control.Height)

        GL.Enable(EnableCap.DepthTest)
        GL.DepthFunc(DepthFunction.Less)   'depth-buffer algorithm
        GL.ShadeModel(ShadingModel.Smooth)
        'setup light one: ambient & diffuse
        Dim diff As Single
        diff = 0.53
        ' Ambient is a faint magenta, 58.8/1000 = 0.0588 in red and blue.
        GL.Light(LightName.Light0, LightParameter.Ambient, New Color4(58.8F / 1000, 0.0F, 58.8F / 1000, 0.0F))
        GL.Light(LightName.Light0, LightParameter.Diffuse, New Color4(diff, diff, diff, diff))
        'setup light two: ambient & diffuse
        diff = 0.45
        GL.Light(LightName.Light1, LightParameter.Ambient, New Color4(80.0F / 1000, 0.0F, 58.8F / 1000, 0.0F))
        GL.Light(LightName.Light1, LightParameter.Diffuse, New Color4(diff, diff, diff, diff))

        'setup light three: ambient & specular
        diff = 0.45
        ' The third light adds a 0.2 grey ambient and a 0.45 specular term.
        GL.Light(LightName.Light2, LightParameter.Ambient, New Color4(200.0F / 1000, 200.0F / 1000, 200.0F / 1000, 0.0F))
        GL.Light(LightName.Light2, LightParameter.Specular, New Color4(diff, diff, diff, diff))

        ' Normals are rescaled to unit length after the modelview transform, so scaled geometry
        ' still lights evenly.
        GL.Enable(EnableCap.Normalize)   'Render all faces with the same degree of reflection with the unit length
        GL.Enable(EnableCap.Light0)    'turn on the default light
        GL.Enable(EnableCap.Light2)    'turn on another light
        GL.Enable(EnableCap.Light1)    'turn on another light

        ' With no GL.Material calls here, GL.Color calls become the ambient and diffuse material
        ' of both faces.
        GL.ColorMaterial(MaterialFace.FrontAndBack, ColorMaterialParameter.AmbientAndDiffuse) ' the color specifed by color commond will be assigned to the object to be rendered.
        GL.Enable(EnableCap.ColorMaterial)
        GL.Enable(EnableCap.Blend)
        ' This clear runs whether or not clearScreen is set, and it also clears the accumulation
        ' buffer.
        GL.Clear(ClearBufferMask.DepthBufferBit Or ClearBufferMask.ColorBufferBit Or ClearBufferMask.AccumBufferBit)
        GL.Enable(EnableCap.PointSmooth)
        GL.Hint(HintTarget.PointSmoothHint, HintMode.Nicest)  'set point smooth
        GL.Enable(EnableCap.LineSmooth)
        ' Standard alpha blending: with source alpha 0.25 the result keeps 75% of what is already
        ' in the framebuffer.
        GL.BlendFunc(BlendingFactorSrc.SrcAlpha, BlendingFactorDest.OneMinusSrcAlpha)

    End Sub

    ''' <summary>
    ''' This variant uses one white light and colors front faces only. Its aspect ratio is fixed at
    ''' 1.6, so the picture is undistorted only on a 16:10 control; for example, an 800x600 viewport
    ''' stretches it.
    ''' </summary>
    Public Sub graphSetupWithLight(control As Object, eye As Object, center As Object, up As Object, Optional clearScreen As Object = True, Optional reserved As Object = False)

        If clearScreen Then
            GL.Clear(ClearBufferMask.ColorBufferBit)
            GL.Clear(ClearBufferMask.DepthBufferBit)
        End If

        Dim p As OpenTK.Matrix4 = OpenTK.Matrix4.CreatePerspectiveFieldOfView(64.0, 1.6, 1.0, 75.0)
        Dim m_view As OpenTK.Matrix4 = OpenTK.Matrix4.LookAt(eye.x, eye.y, eye.z, center.x, center.y, center.z, up.x, up.y, up.z)

        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.LoadMatrix(p)

        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.LoadMatrix(m_view)

        GL.Viewport(0, 0, control.Width, control.Height)
        GL.Enable(EnableCap.DepthTest)
        GL.DepthFunc(DepthFunction.Less)   'depth-buffer algorithm
        GL.ShadeModel(ShadingModel.Smooth)
        'setup light one: ambient & diffuse
        GL.Light(LightName.Light0, LightParameter.Ambient, New Color4(77.0F / 255, 77.0F / 255, 77.0F / 255, 0.0F))
        GL.Light(LightName.Light0, LightParameter.Diffuse, New Color4(1.0F, 1.0F, 1.0F, 1.0F))
        GL.Enable(EnableCap.Normalize)   'Render all faces with the same degree of reflection with the unit length
        GL.Enable(EnableCap.Light0)    'turn on the default light
        GL.ColorMaterial(MaterialFace.Front, ColorMaterialParameter.AmbientAndDiffuse) ' the color specifed by color commond will be assigned to the object to be rendered.
        GL.Enable(EnableCap.ColorMaterial)
        GL.Enable(EnableCap.Blend)
        GL.Enable(EnableCap.PointSmooth)
        GL.Enable(EnableCap.LineSmooth)
        GL.BlendFunc(BlendingFactorSrc.SrcAlpha, BlendingFactorDest.OneMinusSrcAlpha)

    End Sub

    ''' <summary>
    ''' Tilts target about origin by angle degrees, signed by direction. The tilt axis is horizontal
    ''' and perpendicular to the origin-target offset. All arguments are late-bound, and target,
    ''' direction and upVector are changed in the caller.
    ''' </summary>
    Public Sub rotateGraphicsLocalX(ByRef origin, ByRef target, angle, ByRef direction, ByRef upVector)

        ' For example, an angle of 5 with a direction of -1 becomes -5.
        angle = angle * direction
        Dim s As New point3d(0, 0, 0, 0)
        s.x = target.x - origin.x
        s.y = target.y - origin.y
        s.z = target.z - origin.z
        Dim temp As New point3d(0, 0, 0, 0)
        ' The offset is turned by -theta so that it lies in the x-z plane. For example, offset
        ' (0,2,z) gives theta = PI/2 and temp = (2,0).
        Dim theta As Double = Math.Atan2(s.y, s.x) ' angle off positive x-axis
        temp.x = s.x * Math.Cos(theta) + s.y * Math.Sin(theta)
        temp.y = s.x * (-Math.Sin(theta)) + s.y * Math.Cos(theta)
        s.x = temp.x
        s.y = temp.y
        'rotate in the x-z plane by the given angle
        Dim phi As Double = angle / 360 * 2 * PI
        temp.x = s.x * Math.Cos(phi) + s.z * Math.Sin(phi)
        temp.z = s.x * (-Math.Sin(phi)) + s.z * Math.Cos(phi)
        s.x = temp.x
        s.z = temp.z
        'rotate back around the z-axis
        temp.x = s.x * Math.Cos(-theta) + s.y * Math.Sin(-theta)
        temp.y = s.x * (-Math.Sin(-theta)) + s.y * Math.Cos(-theta)
        s.x = temp.x
        s.y = temp.y
        'move the rotated line back
        If Math.Sign(s.x + origin.x) <> Math.Sign(target.x) Then
            If Math.Sign(s.y + origin.y) <> Math.Sign(target.y) Then
                direction = -direction
                upVector.z = -upVector.z
            End If
        End If
        target.x = s.x + origin.x : target.y = s.y + origin.y : target.z = s.z + origin.z

    End Sub  ' this codes are to rotate the local coordinates (the original point is the active point), angle parameters are in degree

    ''' <summary>
    ''' Rotates target about the vertical line through origin, leaving z unchanged. For example,
    ''' origin (0,0), target (1,0) and an angle of 90 give a target of about (0,1), counterclockwise
    ''' seen from +z.
    ''' </summary>
    Public Sub rotateGraphicsZ(ByRef origin, ByRef target, angle)
        Dim s As New point3d(0, 0, 0, 0)

        Dim dist As Double = Math.Sqrt((origin.x - target.x) ^ 2 - (origin.y - target.y) ^ 2)
        s.x = Math.Cos(angle / 360 * 2 * PI) * (target.x - origin.x) - Math.Sin(angle / 360 * 2 * PI) * (target.y - origin.y)
        s.y = Math.Sin(angle / 360 * 2 * PI) * (target.x - origin.x) + Math.Cos(angle / 360 * 2 * PI) * (target.y - origin.y)
        target.x = s.x + origin.x
        target.y = s.y + origin.y

    End Sub  'this codes are to rotate the global coordinate system, clockwise, the rotation angle is reversed. angle parameters are in degree

    ''' <summary>
    ''' Scales the origin-to-target offset by factor. For example, origin 0 and target (10,0,0) with
    ''' factor 0.5 give (5,0,0); a factor above 1 moves the target away, 0 puts it on origin, and a
    ''' negative factor puts it behind origin.
    ''' </summary>
    Public Sub zoomInandOut(ByRef origin, ByRef target, factor)
        Dim s As New point3d(0, 0, 0, 0)
        target.x = origin.x - factor * (origin.x - target.x)
        target.y = origin.y - factor * (origin.y - target.y)
        target.z = origin.z - factor * (origin.z - target.z)
    End Sub 'this is to move an active point to the specified location, for zooming in and out.

    Public Sub moveXYZ(ByRef position As point3d, ByRef target As point3d, ByRef stepSize As Double, ByRef direction As Double)
    End Sub

    ''' <summary>
    ''' sideVector is (dy,-dx,0), the horizontal perpendicular of the view direction. upVector is
    ''' direction × side, rescaled to the length of side. For example, from 0 to (1,0,0) the results
    ''' are side (0,-1,0) and up (0,0,-1). A purely vertical direction makes side zero and the scale
    ''' 0/0, so up becomes NaN.
    ''' </summary>
    Public Sub calculateMovingVectors(ByRef fromPoint As point3d, ByRef toPoint As point3d, ByRef sideVector As point3d, ByRef upVector As point3d)
        'upVector is another point by cross-product
        Dim ABC(2) As Double
        ABC(0) = toPoint.x - fromPoint.x
        ABC(1) = toPoint.y - fromPoint.y
        ABC(2) = toPoint.z - fromPoint.z
        sideVector.x = 1 * ABC(1)
        sideVector.y = -1 * ABC(0)
        sideVector.z = 0
        upVector.x = ABC(1) * sideVector.z - ABC(2) * sideVector.y
        upVector.y = ABC(2) * sideVector.x - ABC(0) * sideVector.z
        upVector.z = ABC(0) * sideVector.y - ABC(1) * sideVector.x
        'normalize
        Dim sn As Double = Sqrt(ABC(1) ^ 2 + ABC(0) ^ 2) / Sqrt(upVector.x ^ 2 + upVector.y ^ 2 + upVector.z ^ 2)
        upVector.x = sn * upVector.x
        upVector.y = sn * upVector.y
        upVector.z = sn * upVector.z
    End Sub
    ''' <summary>
    ''' Rebuilds graphSetup's matrices with +z as up. A w of 0 means the view matrix's translation
    ''' is not applied, so only the eye's orientation affects the result.
    ''' </summary>
    Public Function Convert3Dto2D(ByRef x As Object, ByRef y As Object, ByRef z As Object, ByRef control As Object, eye As Object, target As Object)
        Dim p2 As New OpenTK.Vector4(x, y, z, 0.0)

        Dim m_view As OpenTK.Matrix4 = OpenTK.Matrix4.Identity.Identity
        Dim p As OpenTK.Matrix4 = OpenTK.Matrix4.Identity
        m_view = OpenTK.Matrix4.LookAt(eye.x, eye.y, eye.z, target.x, target.y, target.z, 0, 0, 1.0)
        p = OpenTK.Matrix4.CreatePerspectiveFieldOfView(64, control.Width / control.Height, 1.0, 75.0)
        p2 = OpenTK.Vector4.Transform(p2, m_view)
        p2 = OpenTK.Vector4.Transform(p2, p)
        ' X and Y are divided by the transformed Z and then mapped from -1..1 to 0..Width and
        ' 0..Height; for example, X = 0 on an 800-wide control gives 400.
        p2.X /= p2.Z
        p2.Y /= p2.Z
        p2.X = (p2.X + 1.0F) * control.Width / 2
        p2.Y = (p2.Y + 1.0F) * control.Height / 2
        Return p2
    End Function

    ''' <summary>
    ''' Uses w = 1 and divides by W, but applies no offset, so the result is pixels measured from
    ''' the control's center with y growing upward. For example, an NDC x of 0.5 on an 800-wide
    ''' control gives 200.
    ''' </summary>
    Public Function Convert3Dto2Dnew(ByRef x, ByRef y, ByRef z, ByRef control, eye, target) As Integer()

        Dim dist As Double = Math.Sqrt((eye.x - target.x) ^ 2 + (eye.y - target.y) ^ 2 + (eye.z - target.z) ^ 2)
        Dim m_view As OpenTK.Matrix4 = OpenTK.Matrix4.Identity
        Dim p_matrix As OpenTK.Matrix4 = OpenTK.Matrix4.Identity
        m_view = OpenTK.Matrix4.LookAt(eye.x, eye.y, eye.z, target.x, target.y, target.z, 0, 0, 1.0)
        p_matrix = OpenTK.Matrix4.CreatePerspectiveFieldOfView(64, control.Width / control.Height, 1.0, 75.0)
        Dim p As New OpenTK.Vector4(x, y, z, 1.0)
        p = OpenTK.Vector4.Transform(p, m_view)
        p = OpenTK.Vector4.Transform(p, p_matrix)
        p.X /= p.W
        p.Y /= p.W
        p.X = p.X * control.Width / 2
        p.Y = p.Y * control.Height / 2
        Dim pout(1) As Integer

        ' Assigning Single to Integer rounds to the nearest whole pixel.
        pout(0) = p.X
        pout(1) = p.Y

        Return pout

    End Function

    ''' <summary>
    ''' Draws a quad in the z = 0 plane from (x,y) to (x+width,y+height) with texture 0 bound. v
    ''' runs from 1 at y to 0 at y+height, which offsets the top-first row order of bitmaps uploaded
    ''' by loadtexture.
    ''' </summary>
    Public Sub printSinglequadTexture(x, y, width, height)


        GL.BindTexture(TextureTarget.Texture2D, 0)
        GL.Begin(BeginMode.Quads)

        GL.TexCoord2(0, 1)
        GL.Vertex3(x, y, 0)    'origin point

        GL.TexCoord2(1, 1)
        GL.Vertex3(x + width, y, 0)  'x-axis end

        GL.TexCoord2(1, 0)
        GL.Vertex3(x + width, y + height, 0)    'y-axis end

        GL.TexCoord2(0, 0)
        GL.Vertex3(x, y + height, 0)    'xy-axis end

        GL.End()

    End Sub
    ''' <summary>
    ''' Needs a current GL context. The path is relative to the working directory, and texture 0 of
    ''' TextureIds stays bound afterwards.
    ''' </summary>
    Public Sub loadtexture()

        GL.GenTextures(TextureIds.Length, TextureIds)
        loadtexture(TextureIds(0), "Images\shader.bmp")
        GL.BindTexture(TextureTarget.Texture2D, TextureIds(0))

    End Sub
    ''' <summary>
    ''' System.Drawing decodes the file to 32bpp ARGB, whose bytes lie in memory as B,G,R,A; that is
    ''' why the upload format is Bgra.
    ''' </summary>
    Public Sub loadtexture(textureId As Integer, fileName As String)
        Dim v As New Drawing.Bitmap(fileName)
        Dim d As Drawing.Imaging.BitmapData
        d = v.LockBits(New Rectangle(0, 0, v.Width, v.Height), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
        GL.BindTexture(TextureTarget.Texture2D, textureId)
        ' An alignment of 1 tells GL not to expect padding at the end of each row.
        GL.PixelStore(PixelStoreParameter.UnpackAlignment, 1)
        GL.TexImage2D(TextureTarget.Texture2D, 0, PixelInternalFormat.Rgba, v.Width, v.Height, 0, PixelFormat.Bgra, PixelType.UnsignedByte, d.Scan0)
        ' Unlocking is only done after TexImage2D, because GL copies the pixels during that call.
        v.UnlockBits(d)
        ' Only level 0 is uploaded, and both filters are set on the texture bound at this point.
        GL.TexParameter(TextureTarget.Texture2D, TextureParameterName.TextureMagFilter, 9729)
        GL.TexParameter(TextureTarget.Texture2D, TextureParameterName.TextureMinFilter, 9729)
    End Sub
    ''' <summary>
    ''' TexImage1D reads Width pixels from Scan0, so only the bitmap's first row becomes the 1D
    ''' texture.
    ''' </summary>
    Public Sub LoadTexture1d(textureId As Integer, fileName As String)

        Dim v As New Drawing.Bitmap(fileName)
        Dim d As Drawing.Imaging.BitmapData
        d = v.LockBits(New Rectangle(0, 0, v.Width, v.Height), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
        GL.BindTexture(TextureTarget.Texture1D, textureId)
        GL.TexParameter(TextureTarget.Texture1D, TextureParameterName.TextureMinFilter, 9729)
        GL.TexImage1D(TextureTarget.Texture1D, 0, PixelInternalFormat.Rgba, v.Width, 0, PixelFormat.Bgra, PixelType.UnsignedByte, d.Scan0)
        v.UnlockBits(d)

    End Sub
    ''' <summary>
    ''' Draws a red-to-green gradient bar 32 wide and 16 tall whose lower-left corner is offset by
    ''' 54.21*scale. For example, x = 0 with scale 1 spans 54.21 to 86.21 horizontally.
    ''' </summary>
    Public Sub loadColorbar(x, y, scale, extra1, extra2, extra3, extra4)


        GL.Begin(BeginMode.Quads)
        Dim texthigh As Double = 32
        GL.Begin(BeginMode.Quads)
        ' Each vertex gets its own color, which smooth shading blends across the bar.
        GL.Color3(1, 0, 0)
        GL.Vertex3(x + 54.21 * scale, y + 54.21 * scale, 0) 'origin

        GL.Color3(0, 1, 0)
        GL.Vertex3(x + 54.21 * scale + texthigh, y + 54.21 * scale, 0) 'x-axis end

        GL.Color3(0, 1, 0)
        GL.Vertex3(x + 54.21 * scale + texthigh, y + 54.21 * scale + texthigh / 2, 0) 'xy-axis end

        GL.Color3(1, 0, 0)
        GL.Vertex3(x + 54.21 * scale, y + 54.21 * scale + texthigh / 2, 0) 'y-axis end
        GL.End()

        Dim labels As New List(Of text3D)


    End Sub
End Module
