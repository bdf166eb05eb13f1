''' <summary>
''' Stores the parts of a fiber cross-section and writes them out as one braced section block of
''' text commands. FEfibersection holds five public lists, for single fibers, rectangular patches,
''' circular patches, straight layers and circular layers, and callers fill these lists directly.
''' Its record method writes a header line with id and GJ, then the entries of each list in that
''' fixed order, each on its own tab-indented line, and then a closing brace. Each part class only
''' keeps its constructor arguments and writes them as one space-separated line. The order written
''' often differs from the order of the constructor parameters.
''' </summary>
Public Class FEfiber
    Public A As Double
    Public UniMatId As Integer
    Public y As Double
    Public z As Double
    Sub New(ByRef y As Double, ByRef z As Double, ByRef UniaxialMatId As Integer, ByRef A As Double)
        Me.z = z
        Me.y = y
        Me.A = A
        Me.UniMatId = UniaxialMatId
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' Writes the material id first, then y, z and A, which is not the order of the constructor
        ' parameters (y, z, id, A).
        outputfile.WriteLine(vbTab + "fiber" + " " + CStr(Me.UniMatId) + " " + CStr(Me.y) + " " + CStr(Me.z) + " " + CStr(Me.A))
    End Sub
End Class
Public Class FEfiberStraightLayer
    Public unimatid As Integer
    Public ys As Double
    Public zs As Double
    Public yf As Double
    Public zf As Double
    Public N As Integer
    Public A As Double
    Sub New(ByRef UniaxialMatId As Integer, ByRef N As Integer, ByRef A As Double, ByRef ys As Double, ByRef zs As Double, ByRef yf As Double, ByRef zf As Double)
        Me.ys = ys
        Me.zs = zs
        Me.yf = yf
        Me.zf = zf
        Me.N = N
        Me.A = A
        Me.unimatid = UniaxialMatId
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' Writes A before N, although the constructor takes N before A, and the material id comes
        ' right after the keywords.
        outputfile.WriteLine(vbTab + "layer" + " " + "straight" + " " + CStr(Me.unimatid) + " " + CStr(Me.ys) + " " + CStr(Me.zs) + " " + CStr(Me.yf) + " " + CStr(Me.zf) + " " + CStr(Me.A) + " " + CStr(Me.N))
    End Sub
End Class
Public Class FEfiberCircLayer
    Public unimatid As Integer
    Public yc As Double
    Public zc As Double
    Public R As Double
    Public thetaI As Double
    Public thetaF As Double
    Public N As Integer
    Public A As Double
    Sub New(ByRef UniaxialMatId As Integer, ByRef N As Integer, ByRef A As Double, ByRef yc As Double, ByRef zc As Double, ByRef R As Double, ByRef thetaI As Double, ByRef thetaF As Double)
        Me.yc = yc
        Me.zc = zc
        Me.R = R
        Me.thetaI = thetaI
        Me.thetaF = thetaF
        Me.N = N
        Me.A = A
        Me.unimatid = UniaxialMatId
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' The same order holds here: the material id, centre, radius and angles come first, then A
        ' and then N last.
        outputfile.WriteLine(vbTab + "layer" + " " + "circ" + " " + CStr(Me.unimatid) + " " + CStr(Me.yc) + " " + CStr(Me.zc) + " " + CStr(Me.R) + " " + CStr(Me.thetaI) + " " + CStr(Me.thetaF) + " " + CStr(Me.A) + " " + CStr(Me.N))
    End Sub
End Class
Public Class FECirFiberPatch
    Public unimatid As Integer
    Public yc As Double
    Public zc As Double
    Public Ri As Double
    Public Rf As Double
    Public ThetaI As Double
    Public ThetaF As Double
    Public Nr As Integer
    Public Ntheta As Integer
    ''' <summary>
    ''' The material id comes seventh among the constructor arguments but is written first by
    ''' record.
    ''' </summary>
    Sub New(ByRef yc As Double, ByRef zc As Double, ByRef Ri As Double, ByRef Rf As Double, ByRef thetai As Double, ByRef thetaf As Double, ByRef UniaxialMatId As Integer, ByRef Nr As Integer, ByRef Ntheta As Integer)
        Me.yc = yc
        Me.zc = zc
        Me.Ri = Ri
        Me.Rf = Rf
        Me.ThetaI = thetai
        Me.ThetaF = thetaf
        Me.Nr = Nr
        Me.Ntheta = Ntheta
        Me.unimatid = UniaxialMatId
    End Sub

    Public Sub record(ByRef outputfile As IO.StreamWriter)
        outputfile.WriteLine(vbTab + "patch" + " " + "circ" + " " + CStr(Me.unimatid) + " " + CStr(Me.yc) + " " + CStr(Me.zc) + " " + CStr(Me.Ri) + " " + CStr(Me.Rf) + " " + CStr(Me.ThetaI) + " " + CStr(Me.ThetaF) + " " + CStr(Me.Nr) + " " + CStr(Me.Ntheta))
    End Sub

End Class

Public Class FEfibersection
    ''' <summary>
    ''' No constructor sets this field, so it stays 0 unless a caller assigns it before record.
    ''' </summary>
    Public id As Integer
    Public Fibers As New List(Of FEfiber)
    Public FiberRectPatches As New List(Of FERectfiberPatch)
    Public FiberCircPatches As New List(Of FECirFiberPatch)
    Public FiberSraightLayers As New List(Of FEfiberStraightLayer)
    Public FiberCircLayers As New List(Of FEfiberCircLayer)
    Public GJ As Double

    Sub New(ByRef GJ As Double)
        Me.GJ = GJ
    End Sub

    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' With id 3 and GJ 1000 this writes "section fiberSec 3 -GJ 1000 {", and every part line
        ' that follows belongs inside the brace.
        outputfile.WriteLine("section" + " " + "fiberSec" + " " + CStr(Me.id) + " " + "-GJ" + " " + CStr(Me.GJ) + " {")
        For i = 0 To Fibers.Count - 1
            Fibers(i).record(outputfile)
        Next
        ' The lists are written by type and not in the order they were added: all fibers, then
        ' rectangular patches, circular patches, straight layers and circular layers.
        For i = 0 To FiberRectPatches.Count - 1
            FiberRectPatches(i).record(outputfile)
        Next
        For i = 0 To FiberCircPatches.Count - 1
            FiberCircPatches(i).record(outputfile)
        Next
        For i = 0 To FiberSraightLayers.Count - 1
            FiberSraightLayers(i).record(outputfile)
        Next
        For i = 0 To FiberCircLayers.Count - 1
            FiberCircLayers(i).record(outputfile)
        Next
        ' Closes the block that the header opened, and an empty section still writes both the
        ' header and this brace.
        outputfile.WriteLine("}")
    End Sub


End Class


Public Class FERectfiberPatch
    Public unimatid As Integer
    Public ys As Double
    Public zs As Double
    Public yf As Double
    Public zf As Double
    Public Ny As Integer
    Public Nz As Integer
    Sub New(ByRef ys As Double, ByRef zs As Double, ByRef yf As Double, ByRef zf As Double, ByRef UniaxialMatId As Integer, ByRef Ny As Integer, ByRef Nz As Integer)
        Me.ys = ys
        Me.zs = zs
        Me.yf = yf
        Me.zf = zf
        Me.Ny = Ny
        Me.Nz = Nz
        Me.unimatid = UniaxialMatId
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        ' Writes the material id first, followed by the two corners and then Ny and Nz, while the
        ' constructor takes the corners first.
        outputfile.WriteLine(vbTab + "patch" + " " + "rect" + " " + CStr(Me.unimatid) + " " + CStr(Me.ys) + " " + CStr(Me.zs) + " " + CStr(Me.yf) + " " + CStr(Me.zf) + " " + CStr(Me.Ny) + " " + CStr(Me.Nz))
    End Sub
End Class
