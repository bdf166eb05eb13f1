' Attaches a single beam node, found by its coordinates, to a fixed six-DOF uniaxial spring and
' decides for each stage whether that spring stays. createInterface must run first, since record
' and recordStage use the spring it creates.
Imports System.IO

Public Class ConnectionBeamToFixedSpring
    Public beamtag As String
    Public xc As Double
    Public yc As Double
    Public zc As Double
    Public isactive() As Boolean
    ''' <summary>
    ''' This default holds six entries, indices 0 to 5, and the constructor replaces it with the
    ''' caller's array.
    ''' </summary>
    Public UniaxialMats() As Integer = New Integer(5) {}
    Private node As FEnode3D
    Public spring As FEspring6DOFuniaxial3Dfixed
    Public Sub New(ByRef beamtag As String, ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef isactive() As Boolean, ByRef UniaxialMats() As Integer)
        Me.xc = xc
        Me.yc = yc
        Me.zc = zc
        Me.isactive = isactive
        Me.beamtag = beamtag
        Me.UniaxialMats = UniaxialMats
    End Sub
    Public Sub createInterface(ByRef beam As FEgenericBeam3D, ByRef eleid As Integer)
        For i = 0 To beam.beamNodes.Count - 1
            ' The first node within tolerance of (xc, yc, zc) is used. If no node matches, node
            ' keeps its earlier value, which is Nothing on the first call.
            If (System.Math.Abs(beam.beamNodes(i).x - Me.xc) <= NumericConstants.GetDouble(426)) AndAlso
                (System.Math.Abs(beam.beamNodes(i).y - Me.yc) <= NumericConstants.GetDouble(426)) AndAlso
                (System.Math.Abs(beam.beamNodes(i).z - Me.zc) <= NumericConstants.GetDouble(426)) Then
                node = beam.beamNodes(i)
                Exit For
            End If
        Next
        spring = New FEspring6DOFuniaxial3Dfixed(eleid + 1, node, UniaxialMats)
        eleid += 1
    End Sub
    Public Sub record(ByRef outputfile As StreamWriter)
        spring.record(outputfile)
    End Sub
    Public Sub recordStage(ByRef outputfile As StreamWriter, ByRef stg As Integer, ByRef Active As Boolean)
        ' The spring is removed only when both Active and isactive(stg) are False, and stg must be
        ' a valid index into isactive.
        If Not ((Active) Or Me.isactive(stg)) Then
            outputfile.WriteLine("remove element " & Me.spring.eleid)
        End If
    End Sub
End Class
