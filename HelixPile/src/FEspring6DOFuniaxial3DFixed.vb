' Holds a spring attached to a single node, with one uniaxial material number per direction, and
' writes it as one space-separated external_node_moving3D line.
Imports DeepEx
Public Class FEspring6DOFuniaxial3Dfixed

    Public eleid As Integer
    Public nodei As FEnode3D
    Public uniaxialmats() As Integer
    Public dir1(2) As Double, dir2(2) As Double, dir3(2) As Double
    ''' <summary>
    ''' Six slots, indices 0 to 5, one per degree of freedom, matching the six material numbers.
    ''' </summary>
    Public Fres(5) As Double ' External Forces Vector - DOFs
    Public Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef uniaxialmats() As Integer)
        Me.eleid = eleid
        Me.nodei = nodei
        Me.uniaxialmats = uniaxialmats
    End Sub

    Public Sub record(ByRef outputfile As IO.StreamWriter)
        With outputfile
            ' Only nodei is written, followed by material numbers 0 through 5, and an array
            ' shorter than six entries throws here.
            .WriteLine("external_node_moving3D " & nodei.id & " " &
                                        uniaxialmats(0) & " " &
                                        uniaxialmats(1) & " " &
                                        uniaxialmats(2) & " " &
                                        uniaxialmats(3) & " " &
                                        uniaxialmats(4) & " " &
                                        uniaxialmats(5))
        End With
    End Sub


End Class
