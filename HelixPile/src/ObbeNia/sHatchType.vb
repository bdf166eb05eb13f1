' A hatch is a polyline that fills its path before drawing its outline. Both constructors set
' closed to False, and the copy constructor takes color, layer and cloned vertices from the given
' polyline. Draw fills polylinePath with one of two brushes. A solid fill uses a brush looked up
' by pattern name, layer and color index; otherwise it uses a texture brush built from this hatch
' and the scale. Draw then draws the border through the base polyline when ShowBorder is set.
Namespace ObbeNia
Public Class sHatchType
    Inherits sPolylineType

#Region "private Fields"
    Friend ShowBorder As Boolean = True
    Friend _patternName As String = sColor.ByLayerColorString
    Friend _patternColorIndex As Integer = 444
    Friend _solidFill As Boolean = False
    Friend _patternFileName As String = ""
    Friend _patternScale As Double = 1.0#
    Friend _associative As Boolean = False
#End Region

#Region "public Constructor"
    Public Sub New(Optional ByVal _layer As String = "0", Optional ByVal _color As String = "ByLayer")
        layer = _layer
        color = _color
        closed = False
    End Sub
    Public Sub New(ByRef poly As sPolylineType)
        color = poly.color
        layer = poly.layer
        ' Vertices go in as clones through addVertex, not as the source's own objects.
        For Each v As sPolylineVertexType In poly.vertex
            addVertex(v.clone)
        Next
        closed = False
    End Sub
#End Region

#Region "internal Methods"
    Friend Overrides Function Draw(ByRef surf As System.Drawing.Graphics, ByRef sLayers As classEntitiesCollection,
                         ByRef fScale As Double) As Boolean
        Try
            If vertex.Count > 0 Then
                ' The path is rebuilt first when bounds are dirty, so the fill matches the current
                ' vertices.
                If _boundsDirty Then render()
                If _solidFill Then
                    Dim BrushStandard As Drawing.SolidBrush = sLayers.getBrushFromColor(_patternName, layer, _patternColorIndex)
                    surf.FillPath(BrushStandard, polylinePath)
                Else
                    Dim BrushTexture As Drawing.TextureBrush = sLayers.getTextureBrushFromAttributes(Me, fScale)
                    surf.FillPath(BrushTexture, polylinePath)
                End If
                If ShowBorder Then
                    MyBase.Draw(surf, sLayers, fScale)
                End If
            End If
        Catch ex As Exception
            render()
        End Try
    End Function
    ''' <summary>
    ''' Draws only the outline, with no fill, whatever ShowBorder says.
    ''' </summary>
    Friend Function drawAsPolyline(ByRef surf As Graphics, sLayers As classEntitiesCollection, fscale As Double) As Boolean
        MyBase.Draw(surf, sLayers, fscale)
    End Function
#End Region

End Class
End Namespace
