' Maps 2D points from one frame to another by rotating through an angle in degrees, then scaling
' each axis, then translating, and passes z through unchanged. translatePoint2D and
' translateVertex apply the same steps to raw coordinates and to a vertex, and deg2rad gives both
' the angle in radians.
Namespace ObbeNia
Friend Class affineTrans

    Friend dx, dy As Double
    Friend scaleX, scaleY As Double
    Friend rotation As Double
    Const epsilon As Double = 0.0000001


    Public Sub New(ByVal deltaX As Double, ByVal deltaY As Double, Optional ByVal scale_X As Double = 1.0, Optional ByVal scale_Y As Double = 1.0, Optional ByVal rotation_p As Double = 0.0)
        dx = deltaX
        dy = deltaY
        scaleX = scale_X
        scaleY = scale_Y
        rotation = rotation_p
    End Sub

    Public Function translatePoint2D(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0.0) As Double()
        Dim retvals(2) As Double
        Dim retX As Double = x
        Dim retY As Double = y

        ' A rotation whose size is at or below epsilon is skipped, so x and y go straight to
        ' scaling.
        If Math.Abs(rotation) > epsilon Then
            ' ROTATE
            Dim rad As Double = deg2rad(rotation)
            Dim cosTheta As Double = Math.Cos(rad)
            Dim sinTheta As Double = Math.Sin(rad)
            ' With rotation 90, point (1,0) becomes about (0,-1), and with both scales 2 and dx =
            ' dy = 5 the result is (5,3), so positive angles turn points clockwise in a y-up
            ' frame.
            retX = x * cosTheta + y * sinTheta
            retY = -x * sinTheta + y * cosTheta
        End If

        ' DILATE
        retX = retX * scaleX
        retY = retY * scaleY
        ' TRASLATE
        retvals(0) = retX + dx
        retvals(1) = retY + dy
        ' Index 0 holds x, index 1 holds y and index 2 holds the unchanged z.
        retvals(2) = z
        Return retvals

    End Function

    ''' <summary>
    ''' Takes in input a vertex and return the translate vertex clone
    ''' </summary>
    ''' <param name="inVert"></param>
    ''' <returns></returns>
    Public Function translateVertex(ByVal inVert As sVertexType) As sVertexType
        ' A new vertex is built and inVert is only read, so the input vertex keeps its
        ' coordinates.
        Dim retvals As New sVertexType
        Dim retX As Double = inVert.x
        Dim retY As Double = inVert.y
        'ROTATION
        If Math.Abs(rotation) > epsilon Then
            Dim rad As Double = deg2rad(rotation)
            Dim cosTheta As Double = Math.Cos(rad)
            Dim sinTheta As Double = Math.Sin(rad)
            retX = inVert.x * cosTheta + inVert.y * sinTheta
            retY = -inVert.x * sinTheta + inVert.y * cosTheta
        End If
        'SCALING
        retX = retX * scaleX
        retY = retY * scaleY
        ' TRASLATE
        retvals.x = retX + dx
        retvals.y = retY + dy
        retvals.z = inVert.z
        Return retvals
    End Function
    Private Function deg2rad(ByVal angle As Double) As Double
        Return angle * Math.PI / 180.0
    End Function
End Class
End Namespace
