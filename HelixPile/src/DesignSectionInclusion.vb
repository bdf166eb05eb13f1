''' <summary>
''' Collects the fiber geometry of one section in five lists (straight layers, circular layers, quad
''' patches, circular patches and single fibers) and writes them as text commands to file number 1.
''' Each entry is a Single array whose slot 0 is unused, so the values sit at 1-based positions.
''' Callers fill the lists with the Input methods, and PrintSection then writes a header, each list
''' in that fixed order and a closing line. clearSection empties the lists for the next section, and
''' WriteOptimizeTCL writes a fixed analysis script to the same file number. File number 1 must
''' already be open for output, because PrintLine writes to it.
''' </summary>
Public Class InelasticSectionLORNETIA
    Public sectionid As Integer

    Private fibStraightLayer As New ArrayList()      'FiberStraightLayer(1 to 7) = (matTag, NumFiber, AreaFiber, yi, zi, yf, zf)
    Private fibCirLayer As New ArrayList()           'FiberCirLayer(1 to 8) = (matTag, NumFiber, AreaFiber, yc, zc, Radius, StartAng, EndAng)
    Private fibSqPath As New ArrayList()             'FiberSqPath(1 to 7) = (matTag, NumSubdivY, NumSubdcivZ, yi, zi, yf, zf)
    Private fibCirPath As New ArrayList()            'FiberCirPath(1 to 9) = (matTag, NumSubdivCirc, Numsubdivrad, yc, zc, intrad, extrad, startang, endang)
    Private fibFiber As New ArrayList()              'Fiber(1 to 4) = (y, z, Area, matTag)

    Friend Scale As Single = BinaryResources.GetFloat(20)

    ''' <summary>
    ''' Both arguments are untyped, so anything that &amp; can turn into text works. For example,
    ''' sectionId 3 and GJ 1000 write the header as "Section 3, with GJ = 1000", including the
    ''' surrounding quote marks.
    ''' </summary>
    Public Sub PrintSection(ByVal sectionId, ByVal GJ)
        Me.sectionid = sectionId
        PrintLine(1, """Section " & sectionId & ", with GJ = " & GJ & """")


        ' Positions passed to the Output functions start at 1, and each function subtracts one
        ' itself. An empty list writes nothing.
        For ii As Integer = 1 To fibStraightLayer.Count Step 1
            PrintLine(1, OutputStraightLayer(ii))
        Next

        For jj As Integer = 1 To fibCirLayer.Count Step 1
            PrintLine(1, OutputCirLayer(jj))

        Next

        For kk As Integer = 1 To fibSqPath.Count Step 1
            PrintLine(1, OutputSqPath(kk))

        Next

        For ll As Integer = 1 To fibCirPath.Count Step 1
            PrintLine(1, OutputCirPath(ll))

        Next

        For mm As Integer = 1 To fibFiber.Count Step 1
            PrintLine(1, OutputFiber(mm))

        Next
        PrintLine(1, """end of section""")
    End Sub


#Region "Print Section Geometry Commands"


    ''' <summary>
    ''' Only the geometry lists are emptied; sectionid keeps its last value.
    ''' </summary>
    Public Sub clearSection()
        fibStraightLayer.Clear()
        fibCirLayer.Clear()
        fibSqPath.Clear()
        fibCirPath.Clear()
        fibFiber.Clear()
    End Sub

#Region "patch layer circ"
    '--------------------------------------------------------------START -------------------------------------------------------
    Public Sub InputstraightLayer(ByVal matTag As Single, ByVal NumFiber As Single, ByVal AreaFiber As Single, ByVal yo As Single, ByVal zo As Single, ByVal y1 As Single, ByVal z1 As Single)
        ' The array is sized 0 to 7 so that slots 1 to 7 match the layout noted on the list field.
        ' Slot 0 stays 0 and is never printed.
        Dim temp(0 To 7) As Single
        temp(1) = matTag
        temp(2) = NumFiber
        temp(3) = AreaFiber
        temp(4) = yo
        temp(5) = zo
        temp(6) = y1
        temp(7) = z1

        fibStraightLayer.Add(temp)
    End Sub

    ''' <summary>
    ''' i - 1 picks the ArrayList entry, and the element is read late-bound as a Single array. For
    ''' example, a layer added as (1, 10, 0.5, 0, 0, 2, 0) prints "layer straight 1 10 0.5 0 0 2 0 "
    ''' with a trailing space. An i above Count throws.
    ''' </summary>
    Public Function OutputStraightLayer(ByVal i As Single)
        Dim output As String = "layer straight "
        For ii As Integer = 1 To 7 Step 1
            output = output & fibStraightLayer(i - 1)(ii) & " "
        Next
        Return output
    End Function

    ''' <summary>
    ''' The parameters are untyped, and each value is converted to Single when it is stored.
    ''' </summary>
    Public Sub InputCirLayer(ByVal matTag, ByVal NumFiber, ByVal AreaFiber, ByVal yc, ByVal zc, ByVal radius, ByVal startAng, ByVal endAng)
        Dim temp(0 To 8) As Single
        temp(1) = matTag
        temp(2) = NumFiber
        temp(3) = AreaFiber
        temp(4) = yc
        temp(5) = zc
        temp(6) = radius
        ' Slots 1 to 6 are filled, which are the six slots that OutputCirLayer prints.
        fibCirLayer.Add(temp)
    End Sub

    Public Function OutputCirLayer(ByVal i As Single)
        Dim output As String = "layer circ "
        For ii As Integer = 1 To 6 Step 1
            output = output & fibCirLayer(i - 1)(ii) & " "
        Next
        Return output
    End Function


    '--------------------------------------------------------------START -------------------------------------------------------
    Public Sub InputSqPatch(ByVal matTag, ByVal numSubY, ByVal numSubZ, ByVal yo, ByVal zo, ByVal y1, ByVal z1)
        Dim temp(0 To 7) As Single
        temp(1) = matTag
        temp(2) = numSubY
        temp(3) = numSubZ
        temp(4) = yo
        temp(5) = zo
        temp(6) = y1
        temp(7) = z1

        fibSqPath.Add(temp)
    End Sub

    ''' <summary>
    ''' Works like OutputStraightLayer, writing "patch quad" followed by the seven stored values in
    ''' order.
    ''' </summary>
    Public Function OutputSqPath(ByVal i)
        Dim output As String = "patch quad "
        For ii As Integer = 1 To 7 Step 1
            output = output & fibSqPath(i - 1)(ii) & " "
        Next
        Return output
    End Function
    '-------------------------------------------------------------END-------------------------------------------------------

    '--------------------------------------------------------------START -------------------------------------------------------

    Public Sub InputCirPatch(ByVal matTag, ByVal numSubCir, ByVal numSubRad, ByVal yc, ByVal zc, ByVal intRad, ByVal extRad)
        Dim temp(0 To 9) As Single
        temp(1) = matTag
        temp(2) = numSubCir
        temp(3) = numSubRad
        temp(4) = yc
        temp(5) = zc
        temp(6) = intRad
        temp(7) = extRad
        ' Slots 8 and 9 come from BinaryResources lookups rather than from arguments, so every
        ' circular patch gets the same two values there.
        temp(8) = BinaryResources.GetFloat(20)
        temp(9) = BinaryResources.GetFloat(57)
        fibCirPath.Add(temp)
    End Sub

    Public Function OutputCirPath(ByVal i)
        Dim output As String = "patch circ "
        ' All nine slots are printed, including the two looked-up values.
        For ii As Integer = 1 To 9 Step 1
            output = output & fibCirPath(i - 1)(ii) & " "
        Next
        Return output
    End Function

#End Region

#Region "single fibers"


    Public Sub InputFiber(ByVal y As Single, ByVal z As Single, ByVal Area As Single, ByVal matTag As Single)
        ' The stored order is y, z, Area, matTag, which is also the printed order after "fiber".
        Dim temp(0 To 4) As Single
        temp(1) = y
        temp(2) = z
        temp(3) = Area
        temp(4) = matTag
        fibFiber.Add(temp)
    End Sub

    Public Function OutputFiber(ByVal i As Single)
        Dim output As String = "fiber "
        For ii As Integer = 1 To 4 Step 1
            output = output & fibFiber(i - 1)(ii) & " "
        Next
        Return output
    End Function

#End Region

#End Region

#Region "Print Response Control PRint Commands"
    ''' <summary>
    ''' Each line is written wrapped in quote marks, and the doubled quotes inside the "puts" lines
    ''' become nested quote marks in the output.
    ''' </summary>
    Public Sub WriteOptimizeTCL(ByVal N, ByVal Mx, ByVal My)

        PrintLine(1, """wipe all analysis and Model""")
        PrintLine(1, """model basic -ndm 3  -ndf 6""")
        PrintLine(1, """    set i 1; set j 2; set k 7; set l 8; set m 13; set n 14; set o 19; set p 20;""")
        PrintLine(1, """    puts $Aggiunta3D ""model basic -ndm 3  -ndf 6""")
        PrintLine(1, """nDMaterial ElasticIsotropic 10 50000000 0.3; """)
        PrintLine(1, """puts $Aggiunta3D ""nDMaterial ElasticIsotropic 10 50000000 0.3;""")
        PrintLine(1, """ASDShellT2 1 2 7 8 13 14 19 20 -Material 10 -thick 0.1;""")
        PrintLine(1, """puts $Aggiunta3D ""ASDShellT2 1 2 7 8 13 14 19 20 -Material 10 -thick 0.1;""")

        ' N goes in as the fifth load value at node 20, Mx as the fourth value at node 200
        ' (followed by 0), and My as the fifth value at node 500.
        PrintLine(1, """pattern Plain 100 Linear { load 20 0 0 0 0 " & N & "; load 200 0 0 0 " & Mx & " 0 ; load 500 0 0 0  0 " & My)
        PrintLine(1, """constraints Transformation""")

        PrintLine(1, """system NewtonKrylov -u 500 -p 500""")
        PrintLine(1, """numberer RCM""")
        PrintLine(1, """constraints Transformation""")
        PrintLine(1, """test RelativeTotalNorm 1e-5 1000 3""")
        PrintLine(1, """algorithm ModifiedNewton -initial""")

        PrintLine(1, """integrator LoadControl 1 1 1 500""")

        PrintLine(1, """analysis Static""")
        PrintLine(1, """analyze 1""")


    End Sub


#End Region
End Class

Public Class pointLornetia
    ''' <summary>
    ''' x coordinate of point
    ''' </summary>
    ''' <remarks></remarks>
    Public X, Y, Z As Double
    Public Length, RotationX, RotationY, RotationZ As Double

    ''' <summary>
    ''' The arguments are untyped and are converted to Double on assignment. Length defaults to 0,
    ''' and the rotation fields are never set here, so they stay 0.
    ''' </summary>
    Public Sub New(ByVal x, ByVal y, ByVal z, Optional L = 0)

        Me.X = x
        Me.Y = y
        Me.Z = z
        Me.Length = L

    End Sub

End Class

Partial Public Class polygon
    ''' <summary>
    ''' list of the vertices of the polygon
    ''' </summary>
    ''' <remarks></remarks>
    Public points2d As List(Of point2d) = New List(Of point2d)
    ''' <summary>
    ''' Only the single-argument constructor sets InOut; the list constructor leaves it at 0.
    ''' </summary>
    Public InOut As Integer
    ''' <summary>
    ''' Every instance, whichever constructor it uses, starts with this value from BinaryResources.
    ''' </summary>
    Public EtoEratio As Double = BinaryResources.GetDouble(9)
    Public xmax As Double
    Public ymax As Double

    ''' <summary>
    ''' This constructor leaves xmax and ymax at 0 and starts with the empty list created at the
    ''' field.
    ''' </summary>
    Public Sub New(ByVal InOut)

        Me.InOut = InOut

    End Sub
    Public Sub addPoint(ByVal point As point2d)

        points2d.Add(point)

    End Sub

    ''' <summary>
    ''' Scales every vertex, xmax and ymax in place, so calling it twice applies the factor twice.
    ''' convL is passed ByRef but is not changed.
    ''' </summary>
    Public Sub updateUnits(ByRef convL As Double)
        For i = 0 To points2d.Count - 1
            points2d(i).x *= convL
            points2d(i).y *= convL
        Next
        xmax *= convL
        ymax *= convL
    End Sub
    ''' <summary>
    ''' vertices are in counterclockwise order
    ''' </summary>
    ''' <param name="x">x coordinates of vertices</param>
    ''' <param name="y">y coordinates of vertices</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal x As List(Of Double), ByVal y As List(Of Double))

        ' Replaces the list made by the field initializer.
        points2d = New List(Of point2d)
        ' xmax and ymax start from a BinaryResources value and then take the running maximum. For
        ' example, x = {0, 4, 2} ends with xmax = Max(seed, 4).
        xmax = BinaryResources.GetDouble(1734)
        ymax = BinaryResources.GetDouble(1734)

        ' The y list needs at least as many entries as x, or y(i) throws; any extra y entries are
        ' ignored.
        For i = 0 To x.Count - 1

            points2d.Add(New point2d(x(i), y(i)))

            xmax = Math.Max(xmax, x(i))
            ymax = Math.Max(ymax, y(i))

        Next

    End Sub

    ''' <summary>
    ''' An i outside the vertex range throws from the List indexer, and i is not changed even though
    ''' it is passed ByRef.
    ''' </summary>
    Public Function XAt(ByRef i As Integer) As Double
        XAt = points2d(i).x
    End Function

    Public Function XValues() As List(Of Double)

        ' A new list is built on each call, in the same vertex order as points2d.
        XValues = New List(Of Double)

        For Each point In points2d
            XValues.Add(point.x)
        Next

    End Function

    Public Function YAt(ByRef i As Integer) As Double
        YAt = points2d(i).y
    End Function

    Public Function YValues() As List(Of Double)

        YValues = New List(Of Double)

        For Each point In points2d
            YValues.Add(point.y)
        Next

    End Function

End Class
