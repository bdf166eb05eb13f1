' Holds drawing data for layers and for two kinds of point entity. sLayerClass stores a layer's
' name, color number and linetype, and works out a display color and a default-linetype flag each
' time those properties are set. sTopoPointType is a named, coded survey point that can write
' itself as DXF group-code text. It shares move, rotate and bounding-box behavior from
' sEntityGeneric with sPointType, which draws itself as a cross. Both point classes hand out their
' vertex through searchableByPosition, so position lookups can treat them alike.
Namespace ObbeNia
Public Class sLayerClass

    Public Property name As String
    Public Property linetype As String
        Get
            Return _linetype
        End Get
        Set(value As String)
            _linetype = value
            ' The comparison goes through ToUpper, so "Continuous", "CONTINUOUS" and "continu" all
            ' set the flag, while any other name, including an empty one, clears it.
            If value.ToUpper = "CONTINUOUS" Or value.ToUpper = "CONTINU" Then
                flagDefaultLinetype = True
            Else
                flagDefaultLinetype = False
            End If
        End Set
    End Property
    Dim _linetype As String

    Public Property acadColor As Integer
        Get
            Return _acadColor
        End Get
        Set(value As Integer)
            _acadColor = value
            ' Setting the number also recomputes DisplayColor, so the two stay in step as long as
            ' color changes go through this property.
            Me.DisplayColor = DxfColors.getDXFcolor(value)
        End Set
    End Property
    Dim _acadColor As Integer = 18

    Public Property lineTypeScale As Double
    Public Property lineWeight As Int16
    Public Sub New()
        name = "Layer0"
        lineTypeScale = 9
        lineWeight = 0
        isLayerON = False
        isLayerFrozen = True
        isLayerLocked = True
        flagDefaultLinetype = False

        name = "Layer0"
        acadColor = 18
        ' Going through the property setters means the empty linetype sets flagDefaultLinetype
        ' back to False and acadColor fills DisplayColor.
        linetype = ""
    End Sub
    ''' <summary>
    ''' With the defaults, color 7 and "Continuous", a layer given only a name starts with
    ''' flagDefaultLinetype True. The on, frozen and locked flags stay at the Boolean default False,
    ''' unlike in the parameterless constructor.
    ''' </summary>
    Public Sub New(paramName As String, Optional paramColor As Integer = 7,
                   Optional paramLinetype As String = "Continuous")
        name = paramName
        acadColor = paramColor
        linetype = paramLinetype
    End Sub
    Public Property handle As Long

    Friend Property DisplayColor As Drawing.Color
    Public Property tag As String

    Public Property isLayerON As Boolean
    Public Property isLayerFrozen As Boolean
    Public Property isLayerLocked As Boolean

    Public Function getColor() As Drawing.Color
        Try
            Return Me.DisplayColor
        Catch ex As Exception
            Me.DisplayColor = DxfColors.getDXFcolor(acadColor)
        End Try
    End Function


    Public Property flagDefaultLinetype As Object
    ''' <summary>
    ''' The parameterless constructor supplies the starting values, and the listed fields are then
    ''' overwritten. Because linetype is assigned after flagDefaultLinetype, its setter recomputes
    ''' the flag from the copied linetype. handle is not copied, while DisplayColor is rebuilt when
    ''' acadColor is assigned.
    ''' </summary>
    Friend Function clone() As sLayerClass
        Dim rVal As sLayerClass = New sLayerClass
        rVal.acadColor = acadColor
        rVal.flagDefaultLinetype = flagDefaultLinetype
        rVal.isLayerFrozen = isLayerFrozen
        rVal.isLayerLocked = isLayerLocked
        rVal.isLayerON = isLayerON
        rVal.linetype = linetype
        rVal.lineTypeScale = lineTypeScale
        rVal.lineWeight = lineWeight
        rVal.name = name
        rVal.tag = tag
        Return rVal
    End Function
    ''' <summary>
    ''' Builds one fixed-width row. Tag, name, color and linetype each get a trailing space and are
    ''' padded to 68, 71, 16 and 23 characters, so color 7 becomes "7" plus fifteen spaces. Next
    ''' comes "Si" only when isLayerFrozen and isLayerON are both True, then the weight, with 0
    ''' shown as " * Predet.".
    ''' </summary>
    Friend Function toString() As String
        Dim rValue As New System.Text.StringBuilder
        rValue.Append((tag & " ").PadRight(68))
        rValue.Append((name & " ").PadRight(71))
        rValue.Append((acadColor.ToString & " ").PadRight(16))
        rValue.Append((linetype & " ").PadRight(23))
        If isLayerFrozen = True And isLayerON Then
            rValue.Append("Si")
        Else
            rValue.Append("No")
        End If
        If lineWeight = 0 Then
            rValue.Append(" * Predet.")
        Else
            rValue.Append(lineWeight.ToString)
        End If
        Return rValue.ToString
    End Function

End Class

Public Class sTopoPointType
    Inherits sEntityGeneric
    Implements searchableByPosition

    Public property position as svertextype
    Public property name as string
    Public property pcode as string

    Public property isHT as Boolean
    Public property is_Station
    Public sub new()
        MyBase.new("TOPOPOINT", "PUNTI TOPO")
        position= new sVertexType
    End Sub
    ''' <summary>
    ''' Copies the coordinates into a new vertex, so later changes to vert do not move this point.
    ''' </summary>
    Public sub new(vert as sVertexType)
        MyBase.new("TOPOPOINT", "PUNTI TOPO")
        position= new sVertexType
        position.X=vert.X
        position.Y=vert.Y
        position.Z=vert.Z
    End sub
    Public Function clone() As sTopoPointType
        Dim rval As New sTopoPointType
        rval.position = Me.position.clone()
        rval.name = Me.name
        rval.pcode = Me.pcode
        rval.isHT = Me.isHT
        rval.is_Station = Me.is_Station
        Return rval
    End Function

    ''' <summary>
    ''' Writes line pairs of group code and value, joined by Environment.NewLine, as two POINT and
    ''' TEXT groups on layer "PUNTI TOPO". For a point "P1" at (100, 50, 12.5), the first POINT is
    ''' at 100,50,12.5 with text P1. The second POINT is at 100,41,12.5, Y lowered by 9, with the Z
    ''' value 12.5 as its text.
    ''' </summary>
    Public Function toDXF() As String
        Dim rValue As String

        Dim vbCrLf = Environment.NewLine
        Dim tB As String = ""


        tB &= "0" & vbCrLf
        tB &= "POINT" & vbCrLf

        tB &= "8" & vbCrLf
        tB &= "PUNTI TOPO" & vbCrLf


        tB &= "10" & vbCrLf
        tB &= position.X.ToString() & vbCrLf

        tB &= "20" & vbCrLf
        tB &= position.Y.ToString & vbCrLf

        tB &= "30" & vbCrLf
        tB &= position.Z.ToString & vbCrLf
        tB &= "0" & vbCrLf
        tB &= "TEXT" & vbCrLf

        tB &= "1" & vbCrLf
        tB &= name & vbCrLf

        tB &= "0" & vbCrLf
        tB &= "POINT" & vbCrLf
        tB &= "8" & vbCrLf
        tB &= "PUNTI TOPO" & vbCrLf


        tB &= "10" & vbCrLf
        tB &= position.X.ToString() & vbCrLf

        tB &= "20" & vbCrLf
        tB &= (position.Y - 9).ToString & vbCrLf

        tB &= "30" & vbCrLf
        tB &= position.Z.ToString & vbCrLf
        tB &= "0" & vbCrLf
        tB &= "TEXT" & vbCrLf

        tB &= "1" & vbCrLf
        tB &= position.Z.ToString & vbCrLf


        rValue = tB
        Return rValue
    End Function


    ''' <summary>
    ''' Keeps the existing position object and copies the coordinates into it, clearing the name.
    ''' </summary>
    Friend Sub importVertex(ByRef vertex As sVertexType)
        name = ""
        position.X = vertex.X
        position.Y = vertex.Y
        position.Z = vertex.Z
    End Sub
    Public Overrides Function getBoundBox() As RectangleF
        ' A boundBox equal to an empty RectangleF counts as unset, so the 20 by 20 box anchored at
        ' X,Y is built on the first call and returned unchanged afterwards.
        If boundBox = Nothing Then boundBox = New RectangleF(position.X, position.Y, 20, 20)
        Return boundBox
    End Function
    Friend Overrides Sub Move(vX As Double, vY As Double, vZ As Double)
        position.X += vX
        position.Y += vY
        position.Z += vZ
    End Sub

    Friend Overrides Sub rotateDeg(ByVal xRot As Double)
        position.rotateDeg(xRot)
    End Sub

    ''' <summary>
    ''' Returns the vertex object held by position itself, so a caller that changes it moves this
    ''' point.
    ''' </summary>
    Public Function getPosition() As sVertexType Implements searchableByPosition.getPosition
        Return position
    End Function
End Class

Public Class sPointType
    Inherits sEntityGeneric
    Implements searchableByPosition


    Friend _location As sVertexType
    Public Sub new()
        MyBase.new("POINT", "PUNTI TOPO")
        _location = New sVertexType
    End Sub
    Public Overrides Function getBoundBox() As RectangleF
        If boundBox = Nothing Then boundBox = New RectangleF(_location.X, _location.Y, 20, 20)
        Return boundBox
    End Function
    ''' <summary>
    ''' Draws an X as two diagonals through the location, each end offset 16 units before screen
    ''' conversion, with the pen taken from g for this entity and scale. Any exception is swallowed.
    ''' </summary>
    Friend Overrides Function Draw(ByRef m As Drawing.Graphics, ByRef g As classEntitiesCollection, ByRef scale As Double) As Boolean

        Try


            Dim mSize As Double = 16
            Dim myPen As Pen = g.getPenFromAttributes(Me, scale)

            m.DrawLine(myPen, _location.convert2offsetScreenPointF(mSize, mSize),
                        _location.convert2offsetScreenPointF(-mSize, -mSize))

            m.DrawLine(myPen, _location.convert2offsetScreenPointF(mSize, -mSize),
                        _location.convert2offsetScreenPointF(-mSize, mSize))

        Catch ex As Exception

        End Try
    End Function

    Friend Overrides Sub Move(vX As Double, vY As Double, vZ As Double)
        _location.X += vX
        _location.Y += vY
        _location.Z += vZ
    End Sub

    Friend Overrides Sub rotateDeg(ByVal xRot As Double)
        _location.rotateDeg(xRot)
    End Sub

    Public Function getPosition() As sVertexType Implements searchableByPosition.getPosition
        Return _location
    End Function
End Class
End Namespace
