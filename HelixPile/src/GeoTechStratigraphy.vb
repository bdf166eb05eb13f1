''' <summary>
''' Models a vertical profile as named lists of segments over station: it computes each segment's
''' end elevations and slopes, gives elevation and position at a station, and reads and writes
''' everything as XML. VerticalAlignment owns a list of VerticalAlignmentLine, and each line holds a
''' start and an end VerticalAlignmentPT. Cloning and XML reading and writing walk this tree from
''' the top down. SetElevations must run after stations, ground elevations and depths are set,
''' because it writes Z values in list order and then derives slopes from them. GetElevationPTAtX
''' reads those Z values, so calling it earlier uses whatever Z the points already held.
''' </summary>
Module VerticalAlignments
''' <summary>
''' A named profile in which list order matters, since elevation setting links each line to its
''' neighbours in Lines.
''' </summary>
Public Class VerticalAlignment
    Public Name As String
    Public Lines As New List(Of VerticalAlignmentLine)
    ''' <summary>
    ''' Returns Nothing rather than an empty list for a Nothing input; otherwise each profile is
    ''' replaced by its own Clone, so its lines and points are copied too.
    ''' </summary>
    Public Overloads Shared Function CloneList(ByRef Lst As List(Of VerticalAlignment)) As List(Of VerticalAlignment)
        If Lst Is Nothing Then Return Nothing
        Dim _out As New List(Of VerticalAlignment)
        For Each itm In Lst
            _out.Add(itm.Clone)
        Next
        Return _out
    End Function
    ''' <summary>
    ''' Each line is cloned, and the line's Clone clones its points, so the new profile holds no
    ''' line objects of this one.
    ''' </summary>
    Public Function Clone() As VerticalAlignment
        Dim x As New VerticalAlignment
        x.Name = Name
        For Each itm In Lines
            x.Lines.Add(itm.Clone)
        Next
        Return x
    End Function
    ''' <summary>
    ''' A Nothing list still writes the wrapper element and its attribute, so readers see an empty
    ''' collection.
    ''' </summary>
    Overloads Shared Sub WriteXMLlist(ByRef output As Xml.XmlWriter, ByRef lst As List(Of VerticalAlignment), Optional ByRef LISTNAME As String = "VerticalAlignmentCollectionList")
        output.WriteStartElement(LISTNAME)
        output.WriteAttributeString(TextDecoder.Decode("", 63287), TextDecoder.Decode("", 61547))
        If Not lst Is Nothing Then
            ' Starts at -1 and is advanced by a looked-up step before each write, giving each
            ' child a running ID.
            Dim count As Integer = -1
            For Each Itm In lst
                count += BinaryResources.GetInt(0)
                Itm.WriteToXML(output, count, TextDecoder.Decode("", 63006))
            Next
        End If
        output.WriteEndElement()
    End Sub

    ''' <summary>
    ''' _out is replaced by a new list even when no node matches, so any list the caller passed in
    ''' is discarded; non-matching nodes are ignored.
    ''' </summary>
    Overloads Shared Sub ReadXMLlist(ByRef lst As Xml.XmlNodeList, ByRef _out As List(Of VerticalAlignment))
        _out = New List(Of VerticalAlignment)
        For Each nd As Xml.XmlNode In lst
            Select Case nd.LocalName
                Case TextDecoder.Decode("", 58941)
                    Dim D As New VerticalAlignment
                    D.ReadXML(nd.ChildNodes)
                    _out.Add(D)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Child lines get running IDs the same way as the list writer numbers profiles.
    ''' </summary>
    Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "VerticalAlignmentCollection")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString(TextDecoder.Decode("", 57395), ID)
        w.WriteElementString(TextDecoder.Decode("", 60273), Name)
        Dim count As Integer = -1
        For Each ltr In Lines
            count += BinaryResources.GetInt(0)
            ltr.WriteToXML(w, count, TextDecoder.Decode("", 60094))
        Next
        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Clearing first makes a read into an existing profile replace its lines instead of appending.
    ''' Name keeps its old value when no name node is present. Matching by element name makes
    ''' element order irrelevant.
    ''' </summary>
    Overloads Sub ReadXML(ByRef nds As Xml.XmlNodeList)
        Lines.Clear()
        For Each nd As Xml.XmlNode In nds
            Select Case nd.LocalName
                Case TextDecoder.Decode("", 62917)
                    Name = nd.InnerText
                Case TextDecoder.Decode("", 61224)
                    Dim LT As New VerticalAlignmentLine
                    LT.ReadXML(nd.ChildNodes)
                    Lines.Add(LT)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' An empty profile returns "" before any index is read. Otherwise two start-point stations,
    ''' each rounded by Math.Round, are joined between fixed text pieces.
    ''' </summary>
    Public Function GetNamePos() As String
        Dim s As String = ""
        If Lines.Count = 0 Then Return ""
        Dim f As String = System.Math.Round(Lines(BinaryResources.GetInt(1)).StartPoint.Station, BinaryResources.GetInt(0))
        Dim l As String = System.Math.Round(Lines(Lines.Count - BinaryResources.GetInt(0)).StartPoint.Station, BinaryResources.GetInt(0))
        s = TextDecoder.Decode("", 61963) & f & TextDecoder.Decode("", 60594) & l
        Return s
    End Function
    ''' <summary>
    ''' Mutates the Z values of this profile's points in place.
    ''' </summary>
    Public Sub SetElevations()
        VerticalAlignmentLine.SetLineElevations(Lines)
    End Sub
    ''' <summary>
    ''' Lines whose range excludes the station return Nothing and are skipped. Where ranges touch,
    ''' for example one line's end and the next line's start at a shared station, several points
    ''' come back. Returns Nothing, not an empty list, when no line covers the station.
    ''' </summary>
    Public Function GetElevationPTAtX(ByRef Station As Double) As List(Of VerticalAlignmentPT)
        Dim pts As New List(Of VerticalAlignmentPT)
        For Each itm In Lines
            Dim pt As VerticalAlignmentPT = itm.GetElevationAtStation(Station)
            If pt IsNot Nothing Then
                pts.Add(pt)
            End If
        Next
        If pts.Count = 0 Then Return Nothing
        Return pts
    End Function
End Class
''' <summary>
''' One segment: TYPE_Z picks the start-elevation rule, END_PT_DEFINITION the end rule, and
''' TYPE_GENERAL straight or circular-arc evaluation using Radius.
''' </summary>
Public Class VerticalAlignmentLine
    Public StartIsConnectedToPrevious As Boolean = CBool(BinaryResources.GetInt(0))
    Public TYPE_Z As Integer
    Public Const StartUnset As Integer = 0
    Public Const StartFromGround As Integer = 1

    Public StartPoint As New VerticalAlignmentPT
    Public EndPoint As New VerticalAlignmentPT
    Public END_PT_DEFINITION As Integer
    Public Const EndByElevation As Integer = 0
    Public Const EndBySlope As Integer = 1
    Public Const EndToNextLine As Integer = 2

    Public SLOPE_PERCENT As Double = BinaryResources.GetDouble(8)
    Public TYPE_GENERAL As Integer = BinaryResources.GetInt(1)
    Public Const Straight As Integer = 0
    Public Const Curve As Integer = 1
    Public Radius As Double = BinaryResources.GetDouble(8)

    ''' <summary>
    ''' Both points are cloned, so recalculating the copy leaves this line's points unmoved.
    ''' </summary>
    Public Function Clone() As VerticalAlignmentLine
        Return New VerticalAlignmentLine With {
            .StartIsConnectedToPrevious = Me.StartIsConnectedToPrevious,
             .TYPE_Z = Me.TYPE_Z,
             .StartPoint = Me.StartPoint.Clone,
            .EndPoint = Me.EndPoint.Clone,
            .END_PT_DEFINITION = Me.END_PT_DEFINITION,
            .SLOPE_PERCENT = Me.SLOPE_PERCENT,
              .Radius = Me.Radius,
              .TYPE_GENERAL = Me.TYPE_GENERAL
}
    End Function
    ''' <summary>
    ''' Point element names also serve as their ID attributes; numbers and Booleans become text by
    ''' implicit conversion.
    ''' </summary>
    Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "VerticalAlignmentLine")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString(TextDecoder.Decode("", 62668), ID)
        w.WriteElementString(TextDecoder.Decode("", 61639), StartIsConnectedToPrevious)
        w.WriteElementString(TextDecoder.Decode("", 57667), TYPE_Z)

        w.WriteElementString(TextDecoder.Decode("", 61768), END_PT_DEFINITION)
        w.WriteElementString(TextDecoder.Decode("", 60110), SLOPE_PERCENT)

        StartPoint.WriteToXML(w, TextDecoder.Decode("", 61620), TextDecoder.Decode("", 61620))
        EndPoint.WriteToXML(w, TextDecoder.Decode("", 59004), TextDecoder.Decode("", 59004))

        w.WriteElementString(TextDecoder.Decode("", 58682), TYPE_GENERAL)
        w.WriteElementString(TextDecoder.Decode("", 63306), Radius)

        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Absent elements keep their current value. CBool, CInt and CDbl throw on text they can't
    ''' convert, which stops the read with earlier fields already set. Points are read into the
    ''' existing objects.
    ''' </summary>
    Overloads Sub ReadXML(ByRef nds As Xml.XmlNodeList)
        For Each nd As Xml.XmlNode In nds
            Select Case nd.LocalName
                Case TextDecoder.Decode("", 61916)
                    StartIsConnectedToPrevious = CBool(nd.InnerText)
                Case TextDecoder.Decode("", 63566)
                    TYPE_Z = CInt(nd.InnerText)

                Case TextDecoder.Decode("", 57960)
                    END_PT_DEFINITION = CInt(nd.InnerText)
                Case TextDecoder.Decode("", 58968)
                    SLOPE_PERCENT = CDbl(nd.InnerText)

                Case TextDecoder.Decode("", 60843)
                    StartPoint.ReadXML(nd.ChildNodes)
                Case TextDecoder.Decode("", 62198)
                    EndPoint.ReadXML(nd.ChildNodes)

                Case TextDecoder.Decode("", 58055)
                    Me.TYPE_GENERAL = CInt(nd.InnerText)
                Case TextDecoder.Decode("", 62804)
                    Me.Radius = CDbl(nd.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The start elevation is set first and then overridden by the previous line's end Z when the
    ''' line is connected. This works because that end was written in the prior iteration.
    ''' </summary>
    Shared Sub SetLineElevations(ByRef lst As List(Of VerticalAlignmentLine))
        Dim count_minus_1_ As Integer = lst.Count - BinaryResources.GetInt(0)
        For i As Integer = BinaryResources.GetInt(1) To count_minus_1_ Step BinaryResources.GetInt(0)
            lst(i).SetElevationsStart()
            ' The first iteration has no predecessor, so connection is tested only after it.
            If i > BinaryResources.GetInt(1) Then
                'Is not start
                If lst(i).StartIsConnectedToPrevious Then
                    lst(i).StartPoint.POS.Z = lst(i - BinaryResources.GetInt(0)).EndPoint.POS.Z
                End If
            End If
            ' Only iterations after the first and before the last receive the following line. The
            ' others pass Nothing, so an EndToNextLine end there keeps its slope-based elevation.
            If i < count_minus_1_ And i > BinaryResources.GetInt(1) Then
                lst(i).SetElevationsEnd(lst(i + BinaryResources.GetInt(0)))
            Else
                lst(i).SetElevationsEnd(Nothing)
            End If
        Next

        'Compute Slopes
        For Each itm In lst
            ' Runs as a second pass so slopes reflect final Z values, including ends snapped to
            ' the next line.
            itm.ComputeSlope()
        Next

    End Sub
    ''' <summary>
    ''' For StartFromGround, start Z is ground elevation minus depth; for example, ground 100 and
    ''' depth 3 give 97. StartUnset leaves Z as it was.
    ''' </summary>
    Sub SetElevationsStart()
        Select Case TYPE_Z
            Case StartUnset
            Case StartFromGround
                StartPoint.POS.Z = StartPoint.GroundElevation - StartPoint.Depth
        End Select
    End Sub
    ''' <summary>
    ''' Same rule, but depth is measured down from the given elevation instead of the point's ground
    ''' elevation.
    ''' </summary>
    Sub SetElevationsStart(ByRef PreviousEndElevation As Double)
        Select Case TYPE_Z
            Case StartUnset
            Case StartFromGround
                StartPoint.POS.Z = PreviousEndElevation - StartPoint.Depth
        End Select
    End Sub
    ''' <summary>
    ''' EndBySlope projects the end from the start Z along SLOPE_PERCENT over the station span,
    ''' divided by a looked-up value. EndToNextLine does the same, then snaps to the next line's
    ''' start when one is given. Other values leave the end Z unchanged.
    ''' </summary>
    Sub SetElevationsEnd(ByRef NextLine As VerticalAlignmentLine)
        Select Case END_PT_DEFINITION
            Case EndByElevation
                Select Case TYPE_Z
                    Case StartUnset
                    Case StartFromGround
                        EndPoint.POS.Z = EndPoint.GroundElevation - StartPoint.Depth
                End Select
            Case EndBySlope
                EndPoint.POS.Z = StartPoint.POS.Z + SLOPE_PERCENT * (EndPoint.Station - StartPoint.Station) / BinaryResources.GetDouble(88)
            Case EndToNextLine
                EndPoint.POS.Z = StartPoint.POS.Z + SLOPE_PERCENT * (EndPoint.Station - StartPoint.Station) / BinaryResources.GetDouble(88)
                If NextLine IsNot Nothing Then
                    ' The next line's start is computed ahead of its own iteration so this end can
                    ' meet it.
                    NextLine.SetElevationsStart()
                    EndPoint.POS.Z = NextLine.StartPoint.POS.Z
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Only straight lines not defined by slope get a recomputed slope; curves and EndBySlope lines
    ''' keep theirs. Equal stations make the Double division give infinity or NaN instead of
    ''' throwing.
    ''' </summary>
    Sub ComputeSlope()
        If END_PT_DEFINITION = EndBySlope Then Exit Sub
        If TYPE_GENERAL = Straight Then
            SLOPE_PERCENT = BinaryResources.GetDouble(88) * (EndPoint.POS.Z - StartPoint.POS.Z) / (EndPoint.Station - StartPoint.Station)
        End If

    End Sub
    ''' <summary>
    ''' The range is inclusive, so both end stations return a point. X and Y come from
    ''' Find_VALinBetweenX between the start and end positions.
    ''' </summary>
    Public Function GetElevationAtStation(ByRef Station As Double) As VerticalAlignmentPT
        Dim x As New VerticalAlignmentPT
        If Station < StartPoint.Station Then Return Nothing
        If Station > EndPoint.Station Then Return Nothing
        x.Station = Station
        x.POS.Z = GetElevationAtStationBase(Station)
        x.POS.X = Find_VALinBetweenX(Station, StartPoint.Station, StartPoint.POS.X, EndPoint.Station, EndPoint.POS.X)
        x.POS.Y = Find_VALinBetweenX(Station, StartPoint.Station, StartPoint.POS.Y, EndPoint.Station, EndPoint.POS.Y)
        Return x
    End Function

    ''' <summary>
    ''' A TYPE_GENERAL other than Straight or Curve falls through and returns 0, the Double default.
    ''' Curve falls back to the start–end rule when Radius is at or below a looked-up threshold, or
    ''' when the span exceeds Radius times a looked-up factor.
    ''' </summary>
    Function GetElevationAtStationBase(ByRef Station As Double) As Double
        Select Case TYPE_GENERAL
            Case Straight
                Return Find_VALinBetweenX(Station, StartPoint.Station, StartPoint.POS.Z, EndPoint.Station, EndPoint.POS.Z)
            Case Curve
                If Me.Radius <= BinaryResources.GetDouble(8) Then
                    Return Find_VALinBetweenX(Station, StartPoint.Station, StartPoint.POS.Z, EndPoint.Station, EndPoint.POS.Z)
                ElseIf System.Math.Abs(EndPoint.Station - StartPoint.Station) <= Radius * BinaryResources.GetDouble(11) Then
                    'Find Center
                    Dim phi As Double = System.Math.Atan(StartPoint.SLOPE_PERCENT / BinaryResources.GetDouble(88))

                    phi += BinaryResources.GetDouble(12)
                    Dim vCenter As New SlabReinforcement.SlabPoint
                    vCenter.X = StartPoint.Station + Radius * System.Math.Cos(phi)
                    vCenter.Z = StartPoint.POS.Z + Radius * System.Math.Sin(phi)

                    ' Asin yields NaN when the station lies more than Radius horizontally from the
                    ' centre, and that NaN is returned.
                    Dim theta As Double = System.Math.Asin((Station - vCenter.X) / Radius)
                    Dim zt As Double

                    ' A centre above the start puts the point on the circle's lower part,
                    ' otherwise on the upper part. Abs keeps the offset on the chosen side.
                    If vCenter.Z > StartPoint.POS.Z Then
                        zt = vCenter.Z - Radius * System.Math.Abs(System.Math.Cos(theta))
                    Else
                        zt = vCenter.Z + Radius * System.Math.Abs(System.Math.Cos(theta))
                    End If

                    Return zt
                Else
                    Return Find_VALinBetweenX(Station, StartPoint.Station, StartPoint.POS.Z, EndPoint.Station, EndPoint.POS.Z)
                End If
        End Select
    End Function
End Class
''' <summary>
''' Station, ground elevation and depth feed the elevation rules, which write into POS.Z.
''' </summary>
Public Class VerticalAlignmentPT
    Public Depth As Double
    Public Station As Double
    Public SLOPE_PERCENT As Double
    Public GroundElevation As Double
    Public POS As New SlabReinforcement.SlabPoint
    ''' <summary>
    ''' POS is replaced by its Clone rather than shared by reference.
    ''' </summary>
    Public Function Clone() As VerticalAlignmentPT
        Return New VerticalAlignmentPT With {
            .Depth = Me.Depth,
            .Station = Me.Station,
            .SLOPE_PERCENT = Me.SLOPE_PERCENT,
            .GroundElevation = Me.GroundElevation,
            .POS = Me.POS.Clone
}
    End Function

    Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "VerticalAlignmentPT")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString(TextDecoder.Decode("", 59713), ID)

        w.WriteElementString(TextDecoder.Decode("", 60307), Depth)
        w.WriteElementString(TextDecoder.Decode("", 58165), Station)
        w.WriteElementString(TextDecoder.Decode("", 58430), SLOPE_PERCENT)
        w.WriteElementString(TextDecoder.Decode("", 62812), GroundElevation)
        XmlStore.WriteNode3D(w, POS, TextDecoder.Decode("", 63251), TextDecoder.Decode("", 60967))
        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Unknown elements are ignored, and CDbl throws on text it can't convert. POS is filled in
    ''' place through XmlStore.ReadNode3DFromXML.
    ''' </summary>
    Overloads Sub ReadXML(ByRef nds As Xml.XmlNodeList)
        For Each nd As Xml.XmlNode In nds
            Select Case nd.LocalName
                Case TextDecoder.Decode("", 60386)
                    Depth = CDbl(nd.InnerText)
                Case TextDecoder.Decode("", 61778)
                    Station = CDbl(nd.InnerText)
                Case TextDecoder.Decode("", 57847)
                    SLOPE_PERCENT = CDbl(nd.InnerText)
                Case TextDecoder.Decode("", 62894)
                    GroundElevation = CDbl(nd.InnerText)
                Case TextDecoder.Decode("", 58300)
                    XmlStore.ReadNode3DFromXML(nd, POS)
            End Select
        Next
    End Sub
End Class

End Module
