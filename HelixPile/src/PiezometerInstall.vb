' Holds a piezometer installation as a named list of depth segments, each with a type code and
' optional display values. Copy fills a target installation with the ID, name and cloned segments,
' and Clone does the segment-level copy. WriteToXML and ReadXML use matching element names, so a
' written installation can be read back into a fresh object.
Imports System.Math
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Module MOD_PiezometerInstall
Public Class PiezometerInstall
    ''' <summary>
    ''' -1 is the default. Copy and Clone carry the ID over only when CopyDBids is True, so
    ''' otherwise a copy keeps -1.
    ''' </summary>
    Public DatabaseID As Integer = -1
    Public Name As String
    Public Segs As New List(Of PiezometerSeg)
    Public HasGeoRef As Boolean 'has lat and long 
    Public Latitude As Double
    Public Longitude As Double
    Public Elev As Double
    Public x, y As Double 'provided directly when the point is updated

    ''' <summary>
    ''' Because p is ByRef, a Nothing target is replaced by a new instance the caller sees. Only the
    ''' ID, name and segments are transferred, and the target's coordinate fields are left as they
    ''' were.
    ''' </summary>
    Public Sub Copy(ByRef p As PiezometerInstall, ByRef CopyDBids As Boolean)
        If p Is Nothing Then p = New PiezometerInstall
        If CopyDBids Then p.DatabaseID = Me.DatabaseID
        p.Name = Me.Name
        ' The target's segments are cleared first, so copying onto an existing installation
        ' replaces its segments rather than appending to them.
        p.Segs.Clear()
        For Each s In Me.Segs
            Dim temps As New PiezometerSeg
            temps = s.Clone(CopyDBids)
            p.Segs.Add(temps)
        Next
    End Sub

    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("PiezometerInstall")
        w.WriteStartAttribute("ID", ID)
        w.WriteElementString("DatabaseID", DatabaseID)
        w.WriteElementString("Name", Name)
        ' Starts at -1 so the first segment gets index 0.
        Dim ii As Integer = -1
        For Each S In Me.Segs
            ii += 1
            S.WriteToXML(w, ii)
        Next
        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Expects the child nodes of a PiezometerInstall element. Segments are cleared first, element
    ''' names not listed are ignored, and non-numeric DatabaseID text makes CInt throw.
    ''' </summary>
    Public Sub ReadXML(ByRef xw As Xml.XmlNodeList)
        Segs.Clear()

        For Each x As Xml.XmlNode In xw
            Select Case x.LocalName
                Case "DatabaseID"
                    DatabaseID = CInt(x.InnerText)
                Case "Name"
                    Name = x.InnerText
                Case "PiezometerSegment"
                    Dim piezoS As New PiezometerSeg
                    piezoS.ReadXML(x.ChildNodes)
                    Segs.Add(piezoS)
            End Select
        Next

    End Sub
End Class


Public Class PiezometerSeg
    Public DatabaseID As Integer = -1
    Public Name As String
    Public StartDepth As Double
    Public EndDepth As Double
    ''' <summary>
    ''' Holds one of the TYPE_ constants 0 to 10.
    ''' </summary>
    Public TYPE As Integer
    Public Const TYPE_PIPE_ONLY = 0
    Public Const TYPE_PERFORATED_PIPE = 1
    Public Const TYPE_CAP = 2
    Public Const TYPE_CASANGRADE_TIP = 3
    Public Const TYPE_GROUT = 4
    Public Const TYPE_BENTONITE = 5
    Public Const TYPE_SENSOR_IN_FILTER = 6
    Public Const TYPE_SENSOR_IN_SOIL = 7
    Public Const TYPE_CABLE = 8
    Public Const TYPE_EXPENDABLE_POINT = 9
    Public Const TYPE_SAND = 10
    ''' <summary>
    ''' These are declared without a type and so are Object. They stay Nothing until set, which
    ''' WriteToXML uses to leave them out.
    ''' </summary>
    Public Offset, Note, DepthShowNote, DepthToPointArrow 'PASS when loaded to the model

    ''' <summary>
    ''' Builds a new segment field by field, so later changes to the clone's list position or plain
    ''' fields do not touch this segment.
    ''' </summary>
    Public Function Clone(ByVal CopyDBids As Boolean) As PiezometerSeg
        Dim P As New PiezometerSeg
        If CopyDBids Then P.DatabaseID = Me.DatabaseID
        P.Name = Me.Name
        P.EndDepth = Me.EndDepth
        P.DepthShowNote = Me.DepthShowNote
        P.StartDepth = Me.StartDepth
        P.TYPE = Me.TYPE
        P.Offset = Me.Offset
        P.Note = Me.Note
        P.DepthToPointArrow = Me.DepthToPointArrow
        Return P
    End Function

    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("PiezometerSegment")
        w.WriteStartAttribute("ID", ID)
        w.WriteElementString("Name", Me.Name)
        ' The element names here must match the Case labels in ReadXML, for example DepthEnd and
        ' DepthStart, or the values are lost on reading.
        w.WriteElementString("DepthEnd", Me.EndDepth)
        w.WriteElementString("DepthStart", Me.StartDepth)
        w.WriteElementString("Type", Me.TYPE)
        If Not Me.Offset Is Nothing Then w.WriteElementString("Offset", Me.Offset)
        If Not Me.Note Is Nothing Then w.WriteElementString("Note", Me.Note)
        If Not Me.DepthShowNote Is Nothing Then w.WriteElementString("DepthShowNote", Me.DepthShowNote)
        If Not Me.DepthToPointArrow Is Nothing Then w.WriteElementString("DepthToPointArrow", Me.DepthToPointArrow)

        w.WriteEndElement()
    End Sub
    Public Sub ReadXML(ByRef x As Xml.XmlNodeList)
        For Each E As Xml.XmlNode In x
            Select Case E.LocalName
                Case "Name"
                    Me.Name = E.InnerText
                Case "DepthEnd"
                    Me.EndDepth = CDbl(E.InnerText)
                Case "DepthStart"
                    Me.StartDepth = CDbl(E.InnerText)
                Case "Type"
                    TYPE = CInt(E.InnerText)
                Case "Offset"
                    ' Offset is read back through an Integer, so stored text of 2.6 returns as 3.
                    Dim Offset As Integer = CInt(E.InnerText)
                    Me.Offset = Offset
                Case "Note"
                    Me.Note = (E.InnerText)
                Case "DepthShowNote"
                    Dim depthShow As Double = CDbl(E.InnerText)
                    Me.DepthShowNote = depthShow
                Case "DepthToPointArrow"
                    Dim dep As Double = CDbl(E.InnerText)
                    Me.DepthToPointArrow = dep
            End Select
        Next
    End Sub
End Class
End Module
