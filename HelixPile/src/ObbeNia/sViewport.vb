Namespace ObbeNia
''' <summary>
''' Holds a viewport rectangle by its lower-left origin plus width and height, and draws it as a
''' filled and outlined rectangle with its name. The separate position is set only by the second
''' constructor and by Move, while drawing and the setViewport methods use origin.
''' </summary>
Public Class sViewport
    Inherits sEntityGeneric

#Region "Public Properties"
    Public Property name As String
    Public Property origin As New sVertexType
    Public Property position As New sVertexType
    Public Property width As Double
    Public Property height As Double
    Public Property scale As Double = 9
    Public Property rotation As Double
    Public Property displayFilled As Boolean = True
    Public Property exportableAsLayout As Boolean = True
    Public Property displayName As Boolean = True
#End Region

    ' Lettering heights of a viewport's name (the font, and its lift above the frame) in paper units. No file
    ' sets them: they take the size the drawing templates give their labels (templateSettings, 5).
    Private Class LetteringSettings
        Public Property LetteringTextHeightLargeDWG As Double = 5
        Public Property LetteringTextHeightSmallDWG As Double = 5
    End Class
    ''' <summary>
    ''' One shared instance serves every viewport, so Draw reads the same lettering heights for all
    ''' of them.
    ''' </summary>
    Private Shared ReadOnly tp As New LetteringSettings

#Region "public Constructors"
    ''' <summary>
    ''' Only the name is set here, so width and height stay 0 until a setViewport method runs, and
    ''' getRatio and getScale divide by them.
    ''' </summary>
    Public Sub New(vPortName As String)
        MyBase.New(SGCmain.lng_viewport, SGCmain.lng_viewportName)
        name = vPortName
    End Sub
    ''' <summary>
    ''' The centre goes into position, not origin, so getDrawRectF still places the rectangle at
    ''' origin until setViewportByPoints or setViewportByPointAndSize is called.
    ''' </summary>
    Public Sub New(vPortName As String, Xpos As Double, Ypos As Double, vPortWidth As Double, vPortHeight As Double)
        MyBase.New(SGCmain.lng_viewportCenter, SGCmain.lng_viewportSize)
        name = vPortName
        position.X = Xpos
        position.Y = Ypos
        width = vPortWidth
        height = vPortHeight
    End Sub

#End Region

#Region "public Methods"
    Public Function getRatio() As Double
        Return height / width
    End Function
    ''' <summary>
    ''' Returns the smaller of the two axis scales, so the whole viewport fits inside the pixel box.
    ''' With 200x100, pixelWidth 800 and pixelHeight 300, sc1 is 4 and sc2 is 3, giving 3.
    ''' </summary>
    Public Function getScale(ByVal pixelWidth As Integer, Optional pixelHeight As Integer = 0) As Double
        Dim sc1 As Double
        Dim sc2 As Double
        ' A pixelHeight of 0 means the height is derived from the ratio. For 200x100 at 800 px it
        ' becomes CInt(800*0.5) = 400, so both scales come out as 4.
        If pixelHeight = 0 Then
            pixelHeight = CInt(pixelWidth * getRatio)
        End If
        sc1 = pixelWidth / width
        sc2 = pixelHeight / height
        If sc1 < sc2 Then
            getScale = sc1
        Else
            getScale = sc2
        End If
    End Function
    Public Function getDrawRectF() As RectangleF
        ' Y is negated so that drawing Y runs downward. Origin (10,20) with size 50x30 gives
        ' RectangleF(10,-50,50,30), spanning -50 to -20.
        Return New RectangleF(CSng(origin.X), CSng(-origin.Y - height), CSng(width), CSng(height))
    End Function
    ''' <summary>
    ''' The corners may come in any order and are normalised to the min corner. For p1 (5,8) and p2
    ''' (1,2) this gives origin (1,2), width 4 and height 6.
    ''' </summary>
    Public Sub setViewportByPoints(p1 As sVertexType, p2 As sVertexType)
        Me.origin.X = {p1.X, p2.X}.Min
        Me.origin.Y = {p1.Y, p2.Y}.Min
        Me.width = Math.Abs(p2.X - p1.X)
        Me.height = Math.Abs(p2.Y - p1.Y)
    End Sub
    ''' <summary>
    ''' Only p1's coordinates are copied, so origin stays its own instance. Width and height are
    ''' stored as given, with no Math.Abs.
    ''' </summary>
    Public Sub setViewportByPointAndSize(ByRef p1 As sVertexType, ByVal vpWidth As Double, ByVal vpHeight As Double)
        Me.origin.X = p1.X
        Me.origin.Y = p1.Y
        Me.width = vpWidth
        Me.height = vpHeight
    End Sub
    Friend Overrides Function Draw(ByRef surf As System.Drawing.Graphics, ByRef sLayers As classEntitiesCollection,
                          ByRef fScale As Double) As Boolean
        If displayFilled Then
            Dim BrushStandard As Drawing.SolidBrush = sLayers.getBrushFromColor(color, layer, sLayers.layerIndex_backGround)
            surf.FillRectangles(BrushStandard, {getDrawRectF})
        End If
        Dim PenStandard As Pen = sLayers.getPenFromAttributes(Me, fScale)
        surf.DrawRectangles(PenStandard, {getDrawRectF})
        If displayName Then
            ' The transform is saved because TranslateTransform changes it, and it is restored
            ' after the label so later drawing on surf is not offset.
            Dim bt As Drawing2D.Matrix = surf.Transform
            ' Dividing by fScale keeps the lettering at a fixed paper size: height 5 at fScale 2
            ' gives 2.5.
            Dim f As Font = sLayers.getFont(CSng(tp.LetteringTextHeightLargeDWG / fScale))
            surf.TranslateTransform(20, 71)
            Dim brush As System.Drawing.SolidBrush = sLayers.getBrushFromColor(Me.color, layer, sLayers.layerIndex_sheets)
            ' If DrawString throws, the exception is swallowed and the transform is still restored
            ' below.
            Try
                surf.DrawString(name, f, brush, CSng(origin.X), CSng(-origin.Y - tp.LetteringTextHeightSmallDWG / fScale))
            Catch ex As Exception
            End Try
            surf.Transform = bt
        End If
    End Function
	''' <summary>
	''' Shadows means a call through an sEntityGeneric reference runs the base Move instead. Only
	''' position is shifted here, not origin, so the drawn rectangle does not move.
	''' </summary>
	Friend Shadows Sub Move(dx As Double, dy As Double, dz As Double)
		position.X += dx
		position.Y += dy
		position.Z += dz
	End Sub
#End Region

End Class
End Namespace
