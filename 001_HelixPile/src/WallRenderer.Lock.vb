''' <summary>
''' The sheet pile wall drawings of the DXF exports (DxLinkWrapperClass, ProjectExportHelpers).
''' </summary>
Partial Public Class WallRenderer

    ''' <summary>
    ''' The interlock (claw) of a sheet pile at one end of the sheet, on the given layer: from the
    ''' sheet's outline point p1 the claw reaches past the end's origin by the offset (its sign gives the
    ''' side the claw points to) and comes back to the outline point p2. The callers go on adding the
    ''' rest of the sheet's outline to the returned polyline. unitScale is the drawing's length unit; the
    ''' offset is given in drawing units already.
    ''' </summary>
    Public Shared Function renderLock(ByVal layerName As String, ByVal origin As ObbeNia.sVertexType, ByVal p1 As ObbeNia.sVertexType, ByVal p2 As ObbeNia.sVertexType, ByVal offset As Double, ByVal unitScale As Double) As ObbeNia.sPolylineType
        Dim lock As New ObbeNia.sPolylineType(layerName)
        Dim tipY As Double = origin.Y - offset
        lock.addVertex(p1.X, p1.Y, p1.Z)
        lock.addVertex(p1.X, tipY, origin.Z)
        lock.addVertex(p2.X, tipY, origin.Z)
        lock.addVertex(p2.X, p2.Y, p2.Z)
        lock.closed = False
        Return lock
    End Function

End Class
