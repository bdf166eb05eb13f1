' Places a named block at an origin with X/Y scale factors and a rotation in degrees. Draw and
' clearBack both save the Graphics transform and translate to the origin with Y negated. They then
' rotate by minus Rotation, scale, work in the block's local coordinates, and restore the saved
' transform. Move shifts only the origin. rotateDeg turns the origin point and subtracts the same
' angle from Rotation.
Namespace ObbeNia
Public Class sBlockReference
	Inherits sEntityGeneric

#Region "private Fields"
    Friend BlockName As String					'Block name
    Friend Origin As New sVertexType(0, 0, 0)
	Friend ScaleFactor As New sVertexType(1, 1, 1)
	Friend Rotation As Double = 0
#End Region

#Region "public Constructor"
    Public Sub New()
        MyBase.New(SGCmain.lng_block, SGCmain.lng_blockReference)
    End Sub

#End Region

#Region "public Methods"
	Public Overloads Sub Draw(surf As Graphics, state As classDisplayState, block As classEntitiesCollection)
		Dim bt As Drawing2D.Matrix
		bt = surf.Transform
		surf.TranslateTransform(CSng(Origin.X), CSng(-Origin.Y))
		surf.RotateTransform(CSng(-Rotation))
		surf.ScaleTransform(CSng(ScaleFactor.X), CSng(ScaleFactor.Y))
		' The passed block collection takes this reference's layer as its default layer name
		' before it draws.
		block._defaultLayerName = layer
		block.drawGDI(surf, state)
		surf.Transform = bt
	End Sub
    Friend Overloads Function getBoundBox(ByRef existingBlocks As Generic.Dictionary(Of String, classEntitiesCollection)) As System.Drawing.RectangleF
		If existingBlocks.ContainsKey(BlockName) Then
			Dim bb As Drawing.RectangleF = existingBlocks(BlockName).getBoundBox
			' The block's own box is offset by Origin and its size multiplied by the scale
			' factors: box (1,2,10,4), origin (5,5) and scale 2 give (6,7,20,8).
			Return New Drawing.RectangleF(CSng(bb.X + Origin.X), CSng(bb.Y + Origin.Y), CSng(bb.Width * ScaleFactor.X), CSng(bb.Height * ScaleFactor.Y))
		Else
			' A block name missing from the dictionary yields a fixed 20 by 20 box at the origin.
			Return New Drawing.RectangleF(CSng(Origin.X), CSng(Origin.Y), 20, 20)
		End If
	End Function
    Friend Overrides Sub Move(x As Double, y As Double, z As Double)
        Origin.X += x
        Origin.Y += y
        Origin.Z += z
    End Sub
	Friend Overrides Sub rotateDeg(rot_deg As Double)
        Origin.rotateDeg(rot_deg)
        Rotation -= rot_deg
    End Sub
	Public Sub clearBack(surf As Graphics, brush As Drawing.SolidBrush, x As Double, y As Double, width As Double, height As Double)
		Dim bt As Drawing2D.Matrix
		bt = surf.Transform
		surf.TranslateTransform(CSng(Origin.X), CSng(-Origin.Y))
		surf.RotateTransform(CSng(-Rotation))
		surf.ScaleTransform(CSng(ScaleFactor.X), CSng(ScaleFactor.Y))
		' Y is flipped to -y - height so the box sits in the Y-negated space; CInt rounds each
		' value to an integer.
		surf.FillRectangle(brush, New Rectangle(CInt(x), CInt(-y - height), CInt(width), CInt(height)))
		surf.Transform = bt
	End Sub
#End Region
End Class
End Namespace
