' Builds a fiber cross-section from straight layers, circular layers, rectangular patches,
' circular patches and single fibers, each held as a Single array in its own list, and sums a
' torsion-like stiffness in _momentOfInertia. The pipe, hollow-square and I-beam overrides break a
' shape into patches through the Input methods. PrintSection writes every stored item as text to
' file number 1, which the caller must already have open. GetFiberSectionDeepFEM instead copies
' the same lists into an FEfibersection, remapping each material tag through a dictionary.
Imports System.Math
Imports DeepEx2
Public Class InelasticSection
    Inherits Section
    Friend sectionid As Integer

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Running total across every InputPipe, InputHS and InputIbeam call on this instance, handed
    ''' to the FEfibersection constructor; it is never reset.
    ''' </summary>
    Friend _momentOfInertia As Single = 0
    Dim straightFiberlayer As New ArrayList
    Dim CircFiberLayer As New ArrayList
    Dim SqFiberPatch As New ArrayList
    Dim CircFiberPatch As New ArrayList
    Dim FiberPoint As New ArrayList
    ''' <summary>
    ''' Writes the section block in a fixed order: straight layers, circular layers, rectangular
    ''' patches, circular patches, single fibers, then the closing tag. Each row is its values
    ''' joined with commas, including a trailing comma.
    ''' </summary>
    Public Sub PrintSection(sectionId As Integer, GJ As Double)
        sectionid = sectionId
        PrintLine(1, "*fibersection   " & sectionId & "  -GJ   " & GJ & "")
        For i = 1 To straightFiberlayer.Count
            PrintLine(1, OutputStraightLayer(i))
        Next
        For i = 1 To CircFiberLayer.Count
            PrintLine(1, OutputCirLayer(i))
        Next
        For i = 1 To SqFiberPatch.Count
            PrintLine(1, OutputSqPath(i))
        Next
        For i = 1 To CircFiberPatch.Count
            PrintLine(1, OutputCirPath(i))
        Next
        For i = 1 To FiberPoint.Count
            PrintLine(1, OutputFiber(i))
        Next
        PrintLine(1, "*/fibersection")
    End Sub
    Public Sub InputstraightLayer(ByVal matTag As Single, ByVal NumFiber As Single, ByVal AreaFiber As Single,
                     ByVal yo As Single, ByVal zo As Single, ByVal y1 As Single, ByVal z1 As Single)
        ' Arrays are filled from index 1, so slot 0 stays unused and the Output and conversion
        ' methods read from index 1.
        Dim sl(7) As Single
        sl(1) = matTag
        sl(2) = NumFiber
        sl(3) = AreaFiber
        sl(4) = yo
        sl(5) = zo
        sl(6) = y1
        sl(7) = z1
        straightFiberlayer.Add(sl)
    End Sub
    ''' <summary>
    ''' i is 1-based; item i-1 of the list is read.
    ''' </summary>
    Public Function OutputStraightLayer(ByVal i As Single)
        Dim s As String = ""
        For j = 1 To 7
            s = s & straightFiberlayer(i - 1)(j) & ","
        Next
        Return s
    End Function

   
    Public Sub InputCirLayer(ByVal matTag As Object, ByVal NumFiber As Object, ByVal AreaFiber As Object,
                     ByVal yc As Object, ByVal zc As Object, ByVal radius As Object, ByVal startAng As Object,
                     ByVal endAng As Object)
        ' Six values are stored, and the output and conversion read only these six.
        Dim scl(8) As Single
        scl(1) = matTag
        scl(2) = NumFiber
        scl(3) = AreaFiber
        scl(4) = yc
        scl(5) = zc
        scl(6) = radius
        CircFiberLayer.Add(scl)
    End Sub
    Public Function OutputCirLayer(ByVal i As Single)
        Dim s As String = ""
        For j = 1 To 6
            s = s & CircFiberLayer(i - 1)(j) & ","
        Next
        Return s
    End Function
    Public Sub InputSqPatch(ByVal matTag As Object, ByVal numSubY As Object, ByVal numSubZ As Object,
                     ByVal yo As Object, ByVal zo As Object, ByVal y1 As Object, ByVal z1 As Object)
        Dim ssp(7) As Single
        ssp(1) = matTag
        ssp(2) = numSubY
        ssp(3) = numSubZ
        ssp(4) = yo
        ssp(5) = zo
        ssp(6) = y1
        ssp(7) = z1

        SqFiberPatch.Add(ssp)

    End Sub
    Public Function OutputSqPath(ByVal i) As Object
        Dim s As String = ""
        For j = 1 To 7
            s = s & SqFiberPatch(i - 1)(j) & ","
        Next
        Return s
    End Function
    Public Sub InputCirPatch(ByVal matTag As Object, ByVal numSubCir As Object, ByVal numSubRad As Object, ByVal yc As Object, ByVal zc As Object, ByVal intRad As Object, ByVal extRad As Object)
        ' Slots 8 and 9 hold a full-circle arc from 0 to 360, so the printed row has nine values.
        Dim sc(9) As Single
        sc(1) = matTag
        sc(2) = numSubCir
        sc(3) = numSubRad
        sc(4) = yc
        sc(5) = zc
        sc(6) = intRad
        sc(7) = extRad
        sc(8) = 0
        sc(9) = 360
        CircFiberPatch.Add(sc)
    End Sub
    Public Function OutputCirPath(ByVal i) As Object
        Dim s As String = ""
        For j = 1 To 9
            s = s & CircFiberPatch(i - 1)(j) & ","
        Next
        Return s
    End Function


    ''' <summary>
    ''' Field order here is y, z, area, tag, unlike the patches, which put the tag first.
    ''' </summary>
    Public Sub InputFiber(ByVal y As Single, ByVal z As Single, ByVal Area As Single, ByVal matTag As Single)
        Dim fp(4) As Single
        fp(1) = y
        fp(2) = z
        fp(3) = Area
        fp(4) = matTag
        FiberPoint.Add(fp)
    End Sub
    Public Function OutputFiber(ByVal i As Single)
        Dim s As String = ""
        For j = 1 To 4
            s = s & FiberPoint(i - 1)(j) & ","
        Next
        Return s
    End Function
    ''' <summary>
    ''' A full-circle patch with 20 circumferential and 10 radial divisions spans the wall. With
    ''' D=10 and t=1, the radii are 4 and 5.
    ''' </summary>
    Public Overrides Sub InputPipe(ByVal mattag, ByVal Dpipe, ByVal tpipe, ByVal Es)

        ' commands for creating a circular pipe
        InputCirPatch(mattag, 20, 10, 0, 0, (Dpipe - 2 * (tpipe)) / 2, Dpipe / 2)
        ' Adds Es/2.6 times the difference between the outer and inner PI*D^4/32 terms.
        _momentOfInertia = _momentOfInertia + (Es / 2.6) * ((PI * Dpipe ^ 4) / 32 - (PI * (Dpipe - 2 * (tpipe)) ^ 4) / 32)
    End Sub
    ''' <summary>
    ''' Top and bottom strips take the full width B, and the two side strips fill only the height
    ''' between them, so corners are not counted twice. With B=10 and t=1, the top strip spans y
    ''' -5..5 and z 4..5, and the sides span z -4..4.
    ''' </summary>
    Public Overrides Sub InputHS(ByVal mattag, ByVal B, ByVal H, ByVal t, ByVal Es)

        InputSqPatch(mattag, 20, 10, -B / 2, B / 2 - t, B / 2, B / 2)
        InputSqPatch(mattag, 20, 10, -B / 2, -B / 2, B / 2, -B / 2 + t)

        InputSqPatch(mattag, 10, 20, -B / 2, -B / 2 + t, -B / 2 + t, B / 2 - t)
        InputSqPatch(mattag, 10, 20, B / 2 - t, -B / 2 + t, B / 2, B / 2 - t)



        ' Adds Es/2.6 times (B-t)^3*t.
        _momentOfInertia = _momentOfInertia + (Es / 2.6) * (((B - t) ^ 3) * t)
    End Sub

    ''' <summary>
    ''' Both flanges span z -Bf/2..Bf/2, and the web fills y between their inner faces. The caller's
    ''' J is used directly in the stiffness total.
    ''' </summary>
    Public Overrides Sub InputIbeam(ByVal mattag, ByVal Bf, ByVal H, ByVal tw, ByVal tf, ByVal Es, ByVal J)

        ' i_section
        InputSqPatch(mattag, 10, 20, H / 2 - tf, -Bf / 2, H / 2, Bf / 2)

        InputSqPatch(mattag, 10, 20, -H / 2, -Bf / 2, -H / 2 + tf, Bf / 2)

        InputSqPatch(mattag, 20, 10, -H / 2 + tf, -tw / 2, H / 2 - tf, tw / 2)

        _momentOfInertia = _momentOfInertia + (Es / 2.6) * (J)
    End Sub

    ''' <summary>
    ''' Dict maps each stored material tag to the tag the FE objects use. A stored tag missing from
    ''' Dict makes Dict.Item throw KeyNotFoundException.
    ''' </summary>
    Public Overrides Function GetFiberSectionDeepFEM(ByRef Dict As Dictionary(Of Integer, Integer)) As FEfibersection
        Dim fe As New FEfibersection(_momentOfInertia)
        For i = 0 To Me.FiberPoint.Count - 1
            ' Area and mapped tag are swapped relative to storage order.
            fe.Fibers.Add(New FEfiber(Me.FiberPoint(i)(1), Me.FiberPoint(i)(2), Dict.Item(Me.FiberPoint(i)(4)), Me.FiberPoint(i)(3)))
        Next
        For i = 0 To Me.SqFiberPatch.Count - 1
            fe.FiberRectPatches.Add(New FERectfiberPatch(Me.SqFiberPatch(i)(4), Me.SqFiberPatch(i)(5), Me.SqFiberPatch(i)(6), Me.SqFiberPatch(i)(7), Dict.Item(Me.SqFiberPatch(i)(1)), Me.SqFiberPatch(i)(2), Me.SqFiberPatch(i)(3)))

        Next
        For i = 0 To Me.CircFiberPatch.Count - 1
            ' The radial count (slot 3) is passed before the circumferential count (slot 2), and
            ' the arc is fixed at 0 to 360.
            fe.FiberCircPatches.Add(New FECirFiberPatch(Me.CircFiberPatch(i)(4), Me.CircFiberPatch(i)(5), Me.CircFiberPatch(i)(6), Me.CircFiberPatch(i)(7), 0, 360, Dict.Item(Me.CircFiberPatch(i)(1)), Me.CircFiberPatch(i)(3), Me.CircFiberPatch(i)(2)))

        Next
        For i = 0 To Me.straightFiberlayer.Count - 1
            fe.FiberSraightLayers.Add(New FEfiberStraightLayer(Dict.Item(Me.straightFiberlayer(i)(1)), Me.straightFiberlayer(i)(2), Me.straightFiberlayer(i)(3), Me.straightFiberlayer(i)(4), Me.straightFiberlayer(i)(5), Me.straightFiberlayer(i)(6), Me.straightFiberlayer(i)(7)))
        Next
        For i = 0 To Me.CircFiberLayer.Count - 1
            ' The layer's arc is given as 0 to 360.
            fe.FiberCircLayers.Add(New FEfiberCircLayer(Dict.Item(Me.CircFiberLayer(i)(1)), Me.CircFiberLayer(i)(2), Me.CircFiberLayer(i)(3), Me.CircFiberLayer(i)(4), Me.CircFiberLayer(i)(5), Me.CircFiberLayer(i)(6), 0, 360))
        Next

        Return fe
    End Function
End Class
