''' <summary>
''' Holds one node's three force components, two moments, three coordinates and node id as plain
''' public fields.
''' </summary>
Friend Class NodeLoad
    Public ForceX As Double
    Public ForceY As Double
    Public ForceZ As Double
    Public MomentYY As Double
    Public MomentXX As Double
    Public CoordX As Double
    Public CoordZ As Double
    Public CoordY As Double
    Public NodeId As Integer
End Class
