''' <summary>
''' Holds one mesh node: its id, coordinates and degree-of-freedom count, an optional virtual
''' coordinate, and displacement and rotation results. It prints OpenSees node and remove commands
''' with PrintLine to file number 1, which must already be open.
''' </summary>
Public Class FEnode3D
    Public x As Double
    Public y As Double
    Public z As Double
    Public id As Integer
    Public Ndof As Integer
    Public SuperStructure As Boolean = False
    Public Active() As Boolean
    Public hasVirtualCoord As Boolean = False 'this is used for the interface elements in order to define a unique coordinate for their nodes
    Public xv As Double
    Public yv As Double
    Public zv As Double
    Public ux As Double
    Public uy As Double
    Public uz As Double
    Public rx As Double
    Public ry As Double
    Public rz As Double
    ''' <summary>
    ''' The virtual coordinate starts equal to the real one, so xv, yv and zv hold valid values even
    ''' if AddVirtualCoord is never called.
    ''' </summary>
    Sub New(Optional ByVal id As Integer = 0, Optional ByVal x As Double = 0, Optional ByVal y As Double = 0, Optional ByVal z As Double = 0, Optional ByVal Ndof As Integer = 0)

        Me.id = id
        Me.x = x
        Me.y = y
        Me.z = z
        Me.Ndof = Ndof
        Me.xv = x
        Me.yv = y
        Me.zv = z

    End Sub

    Sub recordOpensees()
        PrintLine(1, "node " & id & " " & x & " " & y & " " & z & If(Ndof > 0, " -ndf " & Ndof, ""))
    End Sub
    Sub deleteOpensees()
        PrintLine(1, "remove node " & id)
    End Sub
    Public Sub AddVirtualCoord(ByVal xv As Double, ByVal yv As Double, ByVal zv As Double)
        Me.xv = xv
        Me.yv = yv
        Me.zv = zv
    End Sub
    ''' <summary>
    ''' The copy keeps id, coordinates and Ndof, and gets virtual coordinates only when
    ''' hasVirtualCoord is set. Its own hasVirtualCoord stays False, since AddVirtualCoord does not
    ''' set the flag.
    ''' </summary>
    Public Function copyme() As Object
        Dim output As New FEnode3D(Me.id, Me.x, Me.y, Me.z, Me.Ndof)
        If Me.hasVirtualCoord Then
            output.AddVirtualCoord(Me.xv, Me.yv, Me.zv)
        End If
        Return output
    End Function
    Public Sub clearDisp()
        Me.ux = 0
        Me.uy = 0
        Me.uz = 0
        Me.rx = 0
        Me.ry = 0
        Me.rz = 0
    End Sub
End Class
