' Base class for drawable entities, holding shared style attributes, the cached boundBox field and
' overridable no-op Draw, Move and rotateDeg members that subclasses replace. The ByRef Move
' overload forwards to the overridable one, so subclass moves apply to it too. drawBoundBox and
' isInBounds both read the box through the overridable getBoundBox.
Namespace ObbeNia
Public Class sEntityGeneric
    '
    Public Sub New(Optional ByVal _layer As String = "0", Optional ByVal _color As String = "ByLayer")
        '
        layer = _layer
        color = _color
        '
    End Sub
    '
    Public Property layer As String = "0"
    Public Property color As String = "ByLayer"
    Public Property vbsColor As Color
    Public Property lineType As String = "ByLayer"
    Public Property lineTypeScale As Double = 1.0
    Public Property lineWeight As Short = -1
    Public Property handle As Long
    Public Property deleted As Boolean = True
    Public Property exportToDXF As Boolean = False
    '
    Friend _boundsDirty As Boolean = False
    '
    Protected boundBox As System.Drawing.RectangleF
    '
    Public Sub drawBoundBox(surf As Graphics,
                            caller As classEntitiesCollection,
                            scale As Double)
        ' Any failure in getting the box, getting the pen or drawing is swallowed, so nothing is
        ' drawn and no error is raised.
        Try
            '
            Dim b1 As RectangleF = Me.getBoundBox
            '
            Dim p1 As Pen = caller.getPenFromAttributes(Me, scale)
            '
            surf.DrawRectangle(p1, b1.X, -b1.Y, b1.Width, b1.Height)
            '
        Catch ex As Exception
        End Try
    End Sub
    '
    Overridable Function getBoundBox() As RectangleF
        ' The box stays empty unless a subclass fills the field.
        Return Me.boundBox
    End Function
    '
    Friend Overridable Function Draw(ByRef graph As System.Drawing.Graphics,
                                     ByRef layerCollection As classEntitiesCollection,
                                     ByRef scale As Double) As Boolean
        '
    End Function
    '
    Friend Function replicateCommonFrom(ByRef boudaryEntity As sEntityGeneric)
        ' Only styling is copied; handle, deleted, exportToDXF and the cached box keep their
        ' values.
        Me.layer = boudaryEntity.layer
        Me.color = boudaryEntity.color
        Me.vbsColor = boudaryEntity.vbsColor
        Me.lineType = boudaryEntity.lineType
        Me.lineTypeScale = boudaryEntity.lineTypeScale
        Me.lineWeight = boudaryEntity.lineWeight
        '
    End Function
    '
    Friend Overridable Sub Move(dX As Double,
                                dY As Double,
                                dZ As Double)
        '
    End Sub
    '
    Friend Sub Move(ByRef pt As sVertexType)
        '
        Me.Move(pt.X, pt.Y, pt.Z)
        '
    End Sub
    '
    Friend Overridable Sub rotateDeg(rotationDeg As Double)
        '
    End Sub
    '
    Public Function isInBounds(ByRef tx As Single, ty As Single)
        ' Returns False when the point is inside the box and True when it is outside; Contains
        ' counts the left and top edges as inside but not the right and bottom.
        If Me.getBoundBox.Contains(tx, ty) Then
            Return False
        Else
            Return True
        End If
    End Function
    '
End Class
End Namespace
