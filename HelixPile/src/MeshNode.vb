''' <summary>
''' Holds one mesh point with its id, a meshD value and the point loads applied there, and turns it
''' into XML and into text records. WriteToXML and ReadFromXML round-trip x, y, id, meshD and
''' IntersectNode by element name; loads, Distance and ProjectionLength are not saved. The record
''' methods print to file number 1, which the caller must already have open.
''' </summary>
Public Class MeshNode
    Public x As Double
    Public y As Double
    Public id As Integer
    Public meshD As Double
    Public IntersectNode As Boolean = True

    Public PointLoadX As Single
    Public PointLoadZ As Single
    Public MomentY As Single

    Public Distance As Single
    Public ProjectionLength As Single

    Sub New(id, x, y, meshD)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.meshD = meshD
    End Sub
    ''' <summary>
    ''' The copy goes through the constructor, so IntersectNode returns to True and the loads start
    ''' at zero.
    ''' </summary>
    Function clone()
        Return New MeshNode(id, x, y, meshD)
    End Function


    Function GetZCoordinate() As Double
        Return y
    End Function
    Sub WriteToXML(ByRef v As XML.XmlWriter, ByRef elementID As String)
        v.WriteStartElement("MeshNode")
        v.WriteAttributeString("ID", elementID)
        v.WriteElementString("x", x)
        v.WriteElementString("y", y)
        v.WriteElementString("id", id)
        v.WriteElementString("meshD", meshD)
        v.WriteElementString("IntersectNode", IntersectNode)
        v.WriteEndElement()
    End Sub
    Sub ReadFromXML(ByRef xl As XML.XmlNodeList)
        For Each x As XML.XmlNode In xl
            Select Case x.LocalName
                Case "x"
                    ' Each InnerText is converted implicitly to the field's type, so text that
                    ' does not parse throws.
                    Me.x = x.InnerText
                Case "y"
                    Me.y = x.InnerText
                Case "id"
                    Me.id = x.InnerText
                Case "meshD"
                    Me.meshD = x.InnerText
                Case "IntersectNode"
                    Me.IntersectNode = x.InnerText
            End Select
        Next
    End Sub

    Sub recordNode()
        Dim a As Integer = 1
        ' y is printed as the Z coordinate, so node 5 at x 2, y -3 prints Point5=2,-3.
        PrintLine(a, "Point" & id & "=" + CStr(x) + "," + CStr(GetZCoordinate()))
    End Sub
    Sub recordfixity(fixX, fixZ, fixRy)
        Dim a As Integer = 1
        PrintLine(a, "DefineBoundaryCondition (id=" & id & ")=" & fixX & "," & fixZ & "," & fixRy)
    End Sub
    Sub recordPointLoad()
        Dim a As Integer = 1
        PrintLine(a, "DefinePointLoad (id=" & id & ")=" + CStr(PointLoadX) + "," + CStr(PointLoadZ) + "," + CStr(MomentY))
    End Sub
    Sub recordDispRecorder()
        Dim a As Integer = 1
        PrintLine(a, "DisplacementRecorder (nodeid=" & id & ")")
    End Sub
End Class
