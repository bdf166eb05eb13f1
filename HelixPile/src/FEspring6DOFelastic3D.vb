' Holds an elastic spring with six stiffnesses, three translational and three rotational, linking
' two nodes, and writes it as one comma-separated line.
Imports DeepEx
Imports OpenTK
Public Class FEspring6DOFelastic3D
    Public eleid As Integer
    Public nodei As FEnode3D, nodej As FEnode3D
    Public Kx As Double
    Public Ky As Double
    Public Kz As Double
    Public Krx As Double
    Public Kry As Double
    Public Krz As Double
    Public Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef nodej As FEnode3D, ByRef Kx As Double, ByRef Ky As Double, ByRef Kz As Double, ByRef Krx As Double, ByRef Kry As Double, ByRef Krz As Double)
        Me.eleid = eleid
        Me.nodei = nodei
        Me.nodej = nodej
        Me.Kx = Kx
        Me.Ky = Ky
        Me.Kz = Kz
        Me.Krx = Krx
        Me.Kry = Kry
        Me.Krz = Krz
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        With outputfile
            ' The three-stiffness spring uses the same elongated keyword, so a reader of this line
            ' must tell the two apart by its eight fields.
            .WriteLine("elongated " & nodei.id & "," & nodej.id & "," & Kx & "," & Ky & "," & Kz & "," & Krx & "," & Kry & "," & Krz)
        End With
    End Sub


End Class
