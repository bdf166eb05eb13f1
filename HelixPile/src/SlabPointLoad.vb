''' <summary>
''' Holds a concentrated force and moment at a location and writes a load line for each mesh node
''' found there. The first constructor leaves zc at zero, and excitationid is kept only when
''' isdynamic is set, otherwise staying 0.
''' </summary>
Public Class SlabPointLoad

    Public Px, Py, Pz As Double
    Public Mx, My, Mz As Double
    Public xc, yc, zc As Double
    Public isdynamic As Boolean
    Public excitationid As Integer
    '   valid for SLABS
    Sub New(Px, Py, Pz, Mx, My, Mz, xc, yc, isdynamic, Optional excitationid = 0)

        Me.Px = Px
        Me.Py = Py
        Me.Pz = Pz
        Me.Mx = Mx
        Me.My = My
        Me.Mz = Mz
        Me.xc = xc
        Me.yc = yc
        Me.isdynamic = isdynamic
        If isdynamic Then Me.excitationid = excitationid

    End Sub
    '   valid for SHELLS
    Sub New(Px, Py, Pz, Mx, My, Mz, xc, yc, zc, isdynamic, Optional excitationid = 0)

        Me.Px = Px
        Me.Py = Py
        Me.Pz = Pz
        Me.Mx = Mx
        Me.My = My
        Me.Mz = Mz
        Me.xc = xc
        Me.yc = yc
        Me.zc = zc
        Me.isdynamic = isdynamic
        If isdynamic Then Me.excitationid = excitationid

    End Sub

    Sub recordLoad(nodes)

        '   N.B: implemented only for SLABS (no shells yet)
        Dim a1 As Integer = nodes.Count - 1
        For i = 0 To a1

            ' Nodes are late bound and matched on x and y rounded to five decimals, so 1.000004
            ' matches 1.0; each matching node gets its own line in file number 1, which must
            ' already be open.
            If Math.Round(nodes(i).x, 5) = Math.Round(xc, 5) And Math.Round(nodes(i).y, 5) = Math.Round(yc, 5) Then
                Dim fileNumber As Integer = 1
                FileSystem.PrintLine(fileNumber, "load " & nodes(i).id & "" & Px & "" & Py & "" & Pz & "" & Mx & "" & My & "" & Mz)
            End If
        Next

    End Sub
    Sub recordLoadOpensees(ByRef nodes As List(Of FEnode3D))

        Dim a1 As Integer = nodes.Count - 1
        For i = 0 To a1

            ' Also compares z, so a load built with the constructor that takes no zc matches only
            ' nodes whose z rounds to zero.
            If Math.Round(nodes(i).x, 5) = Math.Round(xc, 5) And Math.Round(nodes(i).y, 5) = Math.Round(yc, 5) And Math.Round(nodes(i).z, 5) = Math.Round(zc, 5) Then
                Dim fileNumber As Integer = 1
                FileSystem.PrintLine(fileNumber, "load " & nodes(i).id & "" & Px & "" & Py & "" & Pz & "" & Mx & "" & My & "" & Mz)
            End If
        Next

    End Sub

End Class
