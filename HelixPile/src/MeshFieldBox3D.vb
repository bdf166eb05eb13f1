''' <summary>
''' Holds the inner and outer mesh sizes for an axis-aligned box and writes them to a text output as
''' one named box-field block, with the header line first and then one property line each for
''' MeshIn, MeshOut and the X, Y and Z bounds.
''' </summary>
Public Class MeshFieldBox3D
    Private id As Integer
    Private meshin As Double
    Private meshout As Double
    Private xmin As Double
    Private ymin As Double
    Private zmin As Double
    Private xmax As Double
    Private ymax As Double
    Private zmax As Double
    ''' <summary>
    ''' The minimum corner comes before the maximum corner, and both are stored as passed.
    ''' </summary>
    Sub New(meshin As Double, meshout As Double, xmin As Double, ymin As Double, zmin As Double, xmax As Double, ymax As Double, zmax As Double)
        Me.meshin = meshin
        Me.meshout = meshout
        Me.xmin = xmin
        Me.ymin = ymin
        Me.zmin = zmin
        Me.xmax = xmax
        Me.ymax = ymax
        Me.zmax = zmax
    End Sub
    ''' <summary>
    ''' Both parameters are untyped, so outputfile only needs a WriteLine method; for example, i = 3
    ''' names the block "f3", giving "FieldBox3D f3" followed by eight "Field[f3] ..." lines.
    ''' </summary>
    Sub recordField(i, outputfile)
        outputfile.WriteLine("FieldBox3D f" & i)
        outputfile.WriteLine("Field[f" & i & "] .MeshIn  =  " & Me.meshin)
        outputfile.WriteLine("Field[f" & i & "] .MeshOut =  " & Me.meshout)
        outputfile.WriteLine("Field[f" & i & "] .XMin    =  " & Me.xmin)
        outputfile.WriteLine("Field[f" & i & "] .XMax    =  " & Me.xmax)
        outputfile.WriteLine("Field[f" & i & "] .YMin    =  " & Me.ymin)
        outputfile.WriteLine("Field[f" & i & "] .YMax    =  " & Me.ymax)
        outputfile.WriteLine("Field[f" & i & "] .ZMin    =  " & Me.zmin)
        outputfile.WriteLine("Field[f" & i & "] .ZMax    =  " & Me.zmax)
    End Sub
End Class
