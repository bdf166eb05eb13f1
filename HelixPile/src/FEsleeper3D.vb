' Turns a centre point, two in-plane direction arrays and two dimensions into four corner nodes of
' a quadrilateral, then passes those corners to a Gmsh3D builder as one planar surface. Only the
' constructor fills the corner list, so AddMesh depends on the constructor having run. A constant,
' not an argument, decides whether the far edge is stretched.
Imports DeepEx.GmshAPI3D

Public Class FEsleeper3D
    Public xc As Double
    Public yc As Double
    Public zc As Double
    Public lx As Double()
    Public ly As Double()
    Public lz As Double()
    ''' <summary>
    ''' Corners are stored in this order relative to the centre: minus/minus, plus/minus, plus/plus,
    ''' minus/plus along lx and ly. Consecutive entries share an edge, and the list holds four nodes
    ''' after construction.
    ''' </summary>
    Private Ni As New List(Of FEnode3D)
    Private sleeperGauge As Double
    ''' <summary>
    ''' Field initializers run before the constructor body, so this flag is already set when the
    ''' constructor branches on it. It compares constants only, so every instance takes the same
    ''' branch.
    ''' </summary>
    Private extendedLayout As Boolean = NumericConstants.GetInt(0) <> 0
    Public Width As Double
    Public Length As Double
    Public Height As Double
    Public ElasticModulus As Double
    Public PoissonRatio As Double
    ''' <summary>
    ''' None of the ByRef arguments is reassigned. The direction arrays are stored as references, so
    ''' later edits to the caller's arrays change lx, ly and lz but not the corners already built.
    ''' </summary>
    Public Sub New(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef lx As Double(), ByRef ly As Double(), ByRef lz As Double(), ByRef W As Double, ByRef L As Double, ByRef H As Double, ByRef Sgauge As Double, ByRef E As Double, ByRef v As Double)
        Me.xc = xc
        Me.yc = yc
        Me.zc = zc
        Me.lx = lx
        Me.ly = ly
        Me.lz = lz
        Me.Width = W
        Me.Height = H
        Me.Length = L
        Me.ElasticModulus = E
        Me.PoissonRatio = v
        Me.sleeperGauge = Sgauge
        ' Both branches offset the centre by W along lx and by L along ly, each over the same
        ' divisor. They take the same three components of each array for x, y and z, and differ
        ' only in the two corners on the +ly side.
        If extendedLayout Then
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc - lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc - lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc - lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc + lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc + lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc + lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            ' Here the +ly offset carries an extra constant factor, so the two far corners sit at
            ' a different distance from the centre than the near ones.
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc + lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc + lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc + lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc - lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc - lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc - lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) + NumericConstants.GetDouble(8) * ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
        Else
            ' In the symmetric layout, with divisor d, the corners are centre ± lx·W/d ± ly·L/d.
            ' The quadrilateral is therefore centred on (xc, yc, zc), with edges 2·W/d along lx
            ' and 2·L/d along ly when the selected components form unit vectors.
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc - lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc - lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc - lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc + lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc + lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc + lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) - ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            ' Both offsets are added, so this corner and the first one form a diagonal.
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc + lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc + lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc + lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
            Ni.Add(New FEnode3D(NumericConstants.GetInt(1), xc - lx(NumericConstants.GetInt(1)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(1)) * L / NumericConstants.GetDouble(11), yc - lx(NumericConstants.GetInt(0)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(0)) * L / NumericConstants.GetDouble(11), zc - lx(NumericConstants.GetInt(3)) * W / NumericConstants.GetDouble(11) + ly(NumericConstants.GetInt(3)) * L / NumericConstants.GetDouble(11), NumericConstants.GetInt(1)))
        End If
    End Sub
    Public Sub AddMesh(ByRef Mesh3D As Gmsh3D)
        ' Passes twelve coordinates, in the order given by the constant indices into Ni. These
        ' indices must address the four stored corners, and reordering them changes the corner
        ' sequence the surface is built from.
        Mesh3D.addplanarsurface(Ni(NumericConstants.GetInt(1)).x, Ni(NumericConstants.GetInt(1)).y, Ni(NumericConstants.GetInt(1)).z, Ni(NumericConstants.GetInt(0)).x, Ni(NumericConstants.GetInt(0)).y, Ni(NumericConstants.GetInt(0)).z, Ni(NumericConstants.GetInt(3)).x, Ni(NumericConstants.GetInt(3)).y, Ni(NumericConstants.GetInt(3)).z, Ni(NumericConstants.GetInt(2)).x, Ni(NumericConstants.GetInt(2)).y, Ni(NumericConstants.GetInt(2)).z)
    End Sub
End Class
