Partial Module AlignmentModule

    Partial Public Class ConstructionSection
#Region "XML"
        ''' <summary>
        ''' Each field copied here is a value type or a String, so the copy shares no mutable state
        ''' with the original through these fields.
        ''' </summary>
        Public Function Clone() As ConstructionSection
            Return New ConstructionSection With {
                .NAME = NAME,
                .STATION_DEF = STATION_DEF,
                .STATION1 = STATION1,
                .STATION2 = STATION2,
                .TYPE = TYPE,
                .TUNNEL_SECTION_TAG = TUNNEL_SECTION_TAG,
                .WALL_SECTION_TAG = WALL_SECTION_TAG,
                .SOE_SUPPORT_TYPE = SOE_SUPPORT_TYPE,
                .ClearananceDoubleTunnels = ClearananceDoubleTunnels,
                .RailLinesPerTunnel = RailLinesPerTunnel,
                .TwoDirectional = TwoDirectional}
        End Function
        ''' <summary>
        ''' Element names match the cases in ReadXML one for one, except ID, which ReadXML skips;
        ''' numbers and the Boolean become text through Visual Basic's implicit conversion.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SubwayConstructionSection")

            w.WriteStartElement(GENNAME)
            With w
                .WriteElementString("ID", ID)
                .WriteElementString("Name", NAME)
                .WriteElementString("StationingDefinition", STATION_DEF)
                .WriteElementString("Station1", STATION1)
                .WriteElementString("Station2", STATION2)
                .WriteElementString("TYPE", TYPE)
                .WriteElementString("TUNNEL_SECTION_TAG", TUNNEL_SECTION_TAG)
                .WriteElementString("WALL_SECTION_TAG", WALL_SECTION_TAG)
                .WriteElementString("SOE_SUPPORT_TYPE", SOE_SUPPORT_TYPE)
                .WriteElementString("ClearanceBetweenTunnels", ClearananceDoubleTunnels)
                .WriteElementString("Number_of_Rail_Lines", RailLinesPerTunnel)
                .WriteElementString("Two_Directional", TwoDirectional)
            End With
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Unknown element names are ignored, and missing ones leave fields unchanged; text that
        ''' does not convert to the field's type throws InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each node As Xml.XmlNode In a
                Select Case node.LocalName
                    Case "Name" : NAME = node.InnerText
                    Case "StationingDefinition" : STATION_DEF = node.InnerText
                    Case "Station1" : STATION1 = node.InnerText
                    Case "Station2" : STATION2 = node.InnerText
                    Case "TYPE" : [TYPE] = node.InnerText
                    Case "TUNNEL_SECTION_TAG" : TUNNEL_SECTION_TAG = node.InnerText
                    Case "WALL_SECTION_TAG" : WALL_SECTION_TAG = node.InnerText
                    Case "SOE_SUPPORT_TYPE" : SOE_SUPPORT_TYPE = node.InnerText
                    Case "ClearanceBetweenTunnels" : ClearananceDoubleTunnels = node.InnerText
                    Case "Number_of_Rail_Lines" : RailLinesPerTunnel = node.InnerText
                    Case "Two_Directional" : TwoDirectional = node.InnerText
                End Select
            Next

        End Sub
#End Region

        ''' <summary>
        ''' StationModeNone applies at every station. StationDefined applies when s lies inside the
        ''' inclusive range, for example 200 within 100 to 200 but not 200.01. Any other STATION_DEF
        ''' value never applies.
        ''' </summary>
        Function IsApplicableAtStation(ByRef s As Double) As Boolean


            Select Case STATION_DEF
                Case StationModeNone
                    Return True
                Case StationDefined
                    If s >= STATION1 And s <= STATION2 Then Return True
            End Select
            Return False


        End Function
        ''' <summary>
        ''' The first range-defined section containing s, in list order, is returned at once.
        ''' Failing that, the last StationModeNone section seen is the fallback, and Nothing is
        ''' returned when neither exists. A non-negative toBeSelectedType limits the search to
        ''' sections of that TYPE. For [A mode 0, B 100–200, C mode 0], s = 150 gives B and s = 250
        ''' gives C.
        ''' </summary>
        Shared Function ReturnApplicableAtStation(ByRef s As Double, ByRef a As List(Of ConstructionSection), Optional ByRef toBeSelectedType As Integer = -1) As ConstructionSection
            If toBeSelectedType < 0 Then
                Dim idx As Integer = -1

                For i = 0 To a.Count - 1
                    Select Case a(i).STATION_DEF
                        Case StationModeNone
                            idx = i
                        Case StationDefined
                            If s >= a(i).STATION1 And s <= a(i).STATION2 Then Return a(i)
                    End Select
                Next

                If idx >= 0 Then Return a(idx)
            Else
                Dim idx As Integer = -1
                For i = 0 To a.Count - 1
                    If a(i).TYPE = toBeSelectedType Then

                        Select Case a(i).STATION_DEF
                            Case StationModeNone
                                idx = i
                            Case StationDefined
                                If s >= a(i).STATION1 And s <= a(i).STATION2 Then Return a(i)
                        End Select
                    End If


                Next

                If idx >= 0 Then Return a(idx)
            End If
            Return Nothing

        End Function
        ''' <summary>
        ''' Unlike ReturnApplicableAtStation, there is no early return: every match overwrites idx,
        ''' so the last matching index wins, whether a range match or a StationModeNone entry. For
        ''' [A mode 0, B 100–200, C mode 0], s = 150 gives 2, not B's index 1. A given inlist keeps
        ''' only sections whose TYPE it contains; -1 means no match.
        ''' </summary>
        Shared Function ReturnApplicableIndexAtStation(ByRef s As Double, ByRef b As List(Of ConstructionSection), Optional ByRef inlist As List(Of Integer) = Nothing) As Integer

            If inlist Is Nothing Then
                Dim idx As Integer = -1
                For i = 0 To b.Count - 1
                    Select Case b(i).STATION_DEF
                        Case StationModeNone
                            idx = i
                        Case StationDefined
                            If s >= b(i).STATION1 And s <= b(i).STATION2 Then idx = i
                    End Select
                Next
                Return idx
            Else
                Dim idx As Integer = -1
                For i = 0 To b.Count - 1
                    If inlist.Contains(b(i).TYPE) Then
                        Select Case b(i).STATION_DEF
                            Case StationModeNone
                                idx = i
                            Case StationDefined
                                If s >= b(i).STATION1 And s <= b(i).STATION2 Then idx = i
                        End Select
                    End If
                Next
                Return idx
            End If

        End Function


    End Class

    Public Class SectionCollection
        Public Items As New List(Of SectionItem)
        Public Name As String
        ''' <summary>
        ''' Items are drawn in list order with the same arguments, so later items paint over earlier
        ''' ones.
        ''' </summary>
        Public Sub Draw(ByRef e As Graphics, ByRef s As GraphDrawing2.GraphSettings, ByRef x As Integer, ByRef y As Integer, ByRef p As Pen, ByRef b1 As Brush)
            For Each l As SectionItem In Items
                l.Draw(e, s, x, y, p, b1)
            Next
        End Sub
        ''' <summary>
        ''' -1 by default; Clone does not copy it.
        ''' </summary>
        Public LinkIndex As Integer = -1
        ''' <summary>
        ''' Only the items are copied, through SectionItem.CLone; the copy's Name stays Nothing and
        ''' its LinkIndex stays -1.
        ''' </summary>
        Public Function Clone() As SectionCollection
            Dim nlat As New SectionCollection
            For Each l As SectionItem In Items
                nlat.Items.Add(l.CLone)
            Next


            Return nlat
        End Function


    End Class


    Public Class SectionItem
        Public Profile As New RouteTools.Route
        ''' <summary>
        ''' Draw keeps one sensor per Profile point; each holds the circle around that point that
        ''' IsDetected tests when TYPE is 0.
        ''' </summary>
        Public Sensors As New List(Of PathDetection.PathShape)
        Public PrimarySensor As New PathDetection.PathShape
        Public SecondarySensor As New PathDetection.PathShape
        Public Name As String
        ''' <summary>
        ''' Profile is copied through Route.Clone and the three elevation lists through AddRange.
        ''' The sensors stay as new instances, so hover states are not carried over, and the hit
        ''' paths appear again on the clone's first Draw.
        ''' </summary>
        Public Function CLone() As SectionItem
            Dim nlu As New SectionItem
            nlu.Profile = Profile.Clone("")
            nlu.Name = Name
            nlu.staarx.AddRange(Me.staarx)
            nlu.TOPZ.AddRange(Me.TOPZ)
            nlu.BOTZ.AddRange(Me.BOTZ)


            nlu.TYPE = Me.TYPE
            nlu.FirstIndex = Me.FirstIndex
            nlu.SecondIndex = Me.SecondIndex
            nlu.Description = Me.Description
            nlu.Code = Me.Code
            Return nlu
        End Function
        ''' <summary>
        ''' Horizontal position of each sample; its count drives Draw's loops, so TOPZ, BOTZ,
        ''' Profile.Points and Sensors need at least as many entries.
        ''' </summary>
        Public staarx As New List(Of Double)

        ''' <summary>
        ''' First resizes Sensors to match Profile.Points, adding new sensors at the end or removing
        ''' surplus ones from the end; TYPE 0 and 1 then draw, and other TYPE values draw nothing.
        ''' </summary>
        Public Sub Draw(ByRef e As Graphics, ByRef s As GraphDrawing2.GraphSettings, ByRef x As Integer, ByRef y As Integer, ByRef p As Pen, ByRef b1 As Brush)
            Dim x1 As New Drawing2D.GraphicsPath
            Dim x2 As New Drawing2D.GraphicsPath
            Dim ptar() As Point
            Dim ptaro() As Point
            Dim cyanPen As New Pen(Color.Cyan, 2)
            If Me.Sensors.Count <> Profile.Points.Count Then
                If Sensors.Count < Profile.Points.Count Then
                    For i = Me.Sensors.Count To Profile.Points.Count - 1
                        Sensors.Add(New PathDetection.PathShape)
                    Next
                Else
                    For i = Me.Sensors.Count - 1 To Profile.Points.Count Step -1
                        Sensors.RemoveAt(i)
                    Next
                End If
            End If

            Select Case [TYPE]
                Case 0
                    ' Nothing is drawn without stations, but the Sensors resize above has already
                    ' happened.
                    If Me.staarx.Count <= 0 Then Exit Sub
                    Dim ics = Me.staarx.Count - 1

                    ReDim ptar(ics)
                    ReDim ptaro(ics)

                    For i = 0 To ics
                        ' Stations map to screen X as x + (sta − Xmin)·XScale, and elevations to Y
                        ' as y + (Ymax − z)·YScale, so higher elevations sit higher on screen.
                        ' With x = 10, Xmin = 100, XScale = 2 and sta = 105, X is 20; with y = 5,
                        ' Ymax = 50, YScale = 3 and z = 40, Y is 35. The Double result is
                        ' converted implicitly to Integer.
                        ptar(i).X = x + (Me.staarx(i) - s.Xmin) * (s.XScale)
                        ptar(i).Y = y + (s.Ymax - Me.TOPZ(i)) * (s.YScale)
                    Next

                    ' The bottom line is stored right to left, so appending it after the top line
                    ' traces one loop that FillPath fills as the band between them.
                    For i = ics To 0 Step -1
                        ptaro(ics - i).X = x + (Me.staarx(i) - s.Xmin) * (s.XScale)
                        ptaro(ics - i).Y = y + (s.Ymax - Me.BOTZ(i)) * (s.YScale)
                    Next

                    x1.AddLines(ptar)
                    x2.AddLines(ptaro)

                    Dim cf As New Drawing2D.GraphicsPath
                    ' Connecting the two figures joins the top line's end to the bottom line's
                    ' start, and CloseFigure joins the last point back to the first.
                    cf.AddPath(x1, True)
                    cf.AddPath(x2, True)
                    cf.CloseFigure()

                    e.FillPath(b1, cf)
                    e.DrawPath(p, x1)
                    e.DrawPath(p, x2)

                    ' The top points' X values are reused with the profile elevations, so
                    ' Profile.Points must line up with staarx by index.
                    For k = 0 To ics
                        ptar(k).Y = y + (s.Ymax - Profile.Points(k).Z) * (s.YScale)
                    Next

                    x1 = New Drawing2D.GraphicsPath
                    x1.AddLines(ptar)

                    Dim bluePen As New Pen(Color.Blue, 1) With {
                        .DashStyle = Drawing2D.DashStyle.Dash
                    }
                    e.DrawPath(bluePen, x1)


                    Me.SecondarySensor.Path = New Drawing2D.GraphicsPath
                    ' The dashed line is drawn before Widen replaces x1 with the outline of a
                    ' two-pixel stroke; that thin band becomes the secondary sensor's hit area for
                    ' IsDetected.
                    x1.Widen(cyanPen)
                    Me.SecondarySensor.Path.AddPath(x1, True)
                    If Me.SecondarySensor.IsEnabled = True Then e.DrawPath(cyanPen, x1)

                    ' Both branches rebuild each point's circle path, so hit tests follow the
                    ' latest drawing; only the pen differs, cyan for enabled sensors.
                    For i = 0 To ics
                        If Me.Sensors(i).IsEnabled = True Then
                            Me.Sensors(i).Path = New Drawing2D.GraphicsPath
                            Me.Sensors(i).Path.AddEllipse(ptar(i).X - 3, ptar(i).Y - 3, 15, 15)
                            Me.Sensors(i).Path.CloseFigure()
                            e.DrawPath(cyanPen, Me.Sensors(i).Path)
                        Else
                            Me.Sensors(i).Path = New Drawing2D.GraphicsPath
                            Me.Sensors(i).Path.AddEllipse(ptar(i).X - 3, ptar(i).Y - 3, 15, 15)
                            Me.Sensors(i).Path.CloseFigure()
                            e.DrawPath(p, Me.Sensors(i).Path)
                        End If
                    Next

                ' Type 1 outlines the band itself and uses its widened outline as the primary
                ' sensor, with no per-point sensors.
                Case 1
                    If Me.staarx.Count <= 0 Then Exit Sub
                    Dim ics = Me.staarx.Count - 1

                    ReDim ptar(ics)
                    ReDim ptaro(ics)

                    For i = 0 To ics
                        ptar(i).X = x + (Me.staarx(i) - s.Xmin) * (s.XScale)
                        ptar(i).Y = y + (s.Ymax - Me.TOPZ(i)) * (s.YScale)
                    Next

                    For i = ics To 0 Step -1
                        ptaro(ics - i).X = x + (Me.staarx(i) - s.Xmin) * (s.XScale)
                        ptaro(ics - i).Y = y + (s.Ymax - Me.BOTZ(i)) * (s.YScale)
                    Next


                    x1.AddLines(ptar)
                    x2.AddLines(ptaro)

                    Dim cf As New Drawing2D.GraphicsPath
                    cf.AddPath(x1, True)
                    cf.AddPath(x2, True)
                    cf.CloseFigure()

                    e.FillPath(b1, cf)
                    e.DrawPath(p, cf)

                    Me.PrimarySensor.Path = New Drawing2D.GraphicsPath
                    ' cf has already been filled and outlined when Widen turns it into the
                    ' hit-area band.
                    cf.Widen(cyanPen)
                    Me.PrimarySensor.Path.AddPath(cf, True)
                    If Me.PrimarySensor.IsEnabled = True Then e.DrawPath(cyanPen, Me.PrimarySensor.Path)


                    For k = 0 To ics
                        ptar(k).Y = y + (s.Ymax - Profile.Points(k).Z) * (s.YScale)
                    Next

                    x1 = New Drawing2D.GraphicsPath
                    x1.AddLines(ptar)

                    Dim bluePen As New Pen(Color.Blue, 1)

                    bluePen.DashStyle = Drawing2D.DashStyle.Dash
                    e.DrawPath(bluePen, x1)

            End Select

        End Sub
        Public TOPZ As New List(Of Double)
        Public BOTZ As New List(Of Double)
        Public Description As String
        Public Code As String
        Public [TYPE] As Integer
        ''' <summary>
        ''' Sets IsEnabled on the sensor under (x, y) and clears it on the others tested, setting
        ''' statusSettingRequired to True whenever a state changes. It never sets that flag to
        ''' False, so the caller must start it at False. index stays -1 unless a point sensor is
        ''' hit, and other TYPE values return False.
        ''' </summary>
        Public Function IsDetected(ByRef x As Integer, ByRef y As Integer, ByRef index As Integer, ByRef statusSettingRequired As Boolean) As Boolean
            index = -1
            Select Case [TYPE]
                Case 0
                    ' Sensors are tested in order and the first hit returns at once: sensors
                    ' before it are disabled, those after it keep their state, and SecondarySensor
                    ' is not tested.
                    For i = 0 To Me.Sensors.Count - 1
                        If Me.Sensors(i).IsDetected(x, y) = True Then
                            If Me.Sensors(i).IsEnabled = False Then statusSettingRequired = True
                            Me.Sensors(i).IsEnabled = True
                            index = i
                            Return True
                        Else
                            If Me.Sensors(i).IsEnabled = True Then statusSettingRequired = True
                            Me.Sensors(i).IsEnabled = False
                        End If
                    Next
                    ' The line sensor is tested only when no point sensor was hit, and index stays
                    ' -1 when it is hit.
                    If Me.SecondarySensor.IsDetected(x, y) = True Then
                        If Me.SecondarySensor.IsEnabled = False Then statusSettingRequired = True
                        Me.SecondarySensor.IsEnabled = True
                        Return True
                    Else
                        If Me.SecondarySensor.IsEnabled = True Then statusSettingRequired = True
                        Me.SecondarySensor.IsEnabled = False
                    End If

                Case 1

                    If Me.PrimarySensor.IsDetected(x, y) = True Then
                        If Me.PrimarySensor.IsEnabled = False Then statusSettingRequired = True
                        Me.PrimarySensor.IsEnabled = True
                        Return True
                    Else
                        If Me.PrimarySensor.IsEnabled = True Then statusSettingRequired = True

                        Me.PrimarySensor.IsEnabled = False
                    End If

            End Select
            Return False
        End Function
        Public FirstIndex As Integer = -1
        Public SecondIndex As Integer = -1

        ''' <summary>
        ''' Every item is tested, so hover states update on all of them. Each hit is recorded as
        ''' (item index, sensor index), with -1 as the sensor index for a line or band hit.
        ''' statusSettingRequired is ByVal here, so changes made by IsDetected do not reach the
        ''' caller.
        ''' </summary>
        Shared Function DetectedItemList(ByRef x As Integer, ByRef y As Integer, ByRef la As List(Of SectionItem), ByVal statusSettingRequired As Boolean) As List(Of PairItemModule.PairItemSelection)
            Dim lst As New List(Of PairItemModule.PairItemSelection)
            Dim j As Integer = -1
            For i = 0 To la.Count - 1
                If la(i).IsDetected(x, y, j, statusSettingRequired) Then lst.Add(New PairItemModule.PairItemSelection With {.StartValue = i, .EndValue = j})
            Next
            Return lst
        End Function

    End Class
    Partial Public Class AligmentBuilder
        Public StartIndex As Integer = -1
        Public EndIndex As Integer = -1
        Public ArcPoints2 As New List(Of SlabReinforcement.SlabPoint)
        Public FirstConnectionType As Integer = -1
        Public EndSide As Integer = -1
        Public Weight As Integer = -1
        Public SecondPointIndex As Integer = -1
        ''' <summary>
        ''' Returns a boxed Boolean: True when the directions of p1→p2 and p3→p4, as given by
        ''' GeometryHelpers.FindAnglefromX, differ by more than AngTolerance, otherwise False. A
        ''' difference of π/3 with the default π/2 gives False.
        ''' </summary>
        Shared Function ConnectPoints(ByRef p1 As NodeTools.Node, ByRef p2 As NodeTools.Node, ByRef p3 As NodeTools.Node, ByRef p4 As NodeTools.Node, Optional ByVal AngTolerance As Double = Math.PI / 2, Optional ByVal MINSTLENGTH As Double = 500) As Object
            Dim ANG As Double = GeometryHelpers.FindAnglefromX(p1, p2)
            Dim ang2 As Double = GeometryHelpers.FindAnglefromX(p3, p4)
            Dim angall As Double = Math.Abs(ANG - ang2)
            Dim Frakture As Boolean = True
            If Math.Abs(angall) <= AngTolerance Then
                Frakture = False
            End If
            Return Frakture

        End Function

        ''' <summary>
        ''' Returns a boxed Integer: 1 when n3→n4 runs in the direction of n1→n2, 3 when it runs the
        ''' opposite way, and 0 otherwise. Each nonzero result also needs the distance and angle
        ''' tests below and getifnodescantconnect returning True.
        ''' </summary>
        Shared Function StationsConnectionCheck(ByRef n1 As SlabReinforcement.SlabPoint, ByRef n2 As SlabReinforcement.SlabPoint, ByRef n3 As SlabReinforcement.SlabPoint, ByRef n4 As SlabReinforcement.SlabPoint, ByRef list1 As List(Of Integer), ByRef list2 As List(Of Integer), Optional ByVal MinStationLength As Double = 500, Optional ByVal MaxStationLength As Double = 3000, Optional ByVal AngTolerance As Double = Math.PI / 2, Optional ByVal MaxAngBetweenTunnels As Double = Math.PI / 180 * 60) As Object
            ' A tolerance above twopi is reduced by twopi until it no longer exceeds it.
            While AngTolerance > twopi
                AngTolerance -= twopi
            End While
            While MaxAngBetweenTunnels > twopi
                MaxAngBetweenTunnels -= twopi
            End While
            Dim rr As Integer = 0
            Dim ANG As Double = GeometryHelpers.FindAnglefromX(n1, n2)


            Dim p3 As New SlabReinforcement.SlabPoint
            p3.X = MinStationLength * Math.Cos(ANG)
            p3.Y = MinStationLength * Math.Sin(ANG)

            ' n2 is ByRef, so moving it by MinStationLength along the n1→n2 direction also moves
            ' the caller's point; with that direction 0 and the default 500, (1000, 0) becomes
            ' (1500, 0). The later angle tests use this shifted n2.
            n2.X = p3.X + n2.X
            n2.Y = p3.Y + n2.Y

            Dim ang2_ As Double = GeometryHelpers.FindAnglefromX(n3, n4)
            Dim ang3_ As Double = GeometryHelpers.FindAnglefromX(n4, n3)

            Dim deltaAng2 As Double = ANG - ang2_


            ' Each difference is lowered by twopi while it exceeds π plus 50·DegreestoRadians (the
            ' second also when equal to it) before its absolute value is compared with
            ' AngTolerance.
            While deltaAng2 > Math.PI + 50 * DegreestoRadians
                deltaAng2 -= twopi
            End While
            Dim deltaAng3 As Double = ANG - ang3_
            While deltaAng3 >= Math.PI + 50 * DegreestoRadians
                deltaAng3 -= twopi
            End While


            ' The forward test wins when both hold, because the reverse test sits in the ElseIf.
            If Math.Abs(deltaAng2) < Math.Abs(AngTolerance) Then
                ' The plan distance from n1 to n3 must lie strictly between the two station
                ' lengths; with n1 at (0, 0) and n3 at (300, 400) it is 500, which fails against
                ' the default minimum of 500.
                Dim tlen As Double = Math.Sqrt((n1.X - n3.X) ^ 2 + (n1.Y - n3.Y) ^ 2)
                If tlen > MinStationLength And tlen < MaxStationLength Then
                    Dim ang21 As Double = GeometryHelpers.FindAnglefromX(n2, n3)

                    Dim deltaAng21 As Double = ANG - ang21
                    While deltaAng21 > twopi
                        deltaAng21 -= twopi
                    End While
                    ' Both conditions are evaluated because And does not short-circuit.
                    If Math.Abs(deltaAng21) < Math.Abs(MaxAngBetweenTunnels) And getifnodescantconnect(n1, n2, n3, n4) Then

                        rr = 1
                    End If
                End If

            ElseIf Math.Abs(deltaAng3) < Math.Abs(AngTolerance) Then
                ' The reverse case measures from n1 to n4 instead, and takes the bearing from n4
                ' to the shifted n2.
                Dim tlen As Double = Math.Sqrt((n1.X - n4.X) ^ 2 + (n1.Y - n4.Y) ^ 2)
                If tlen > MinStationLength And tlen < MaxStationLength Then
                    Dim ang21 As Double = GeometryHelpers.FindAnglefromX(n4, n2)

                    Dim deltaAng21 As Double = ANG - ang21
                    While deltaAng21 >= Math.PI + 51 * DegreestoRadians
                        deltaAng21 -= twopi
                    End While
                    If Math.Abs(deltaAng21) < Math.Abs(MaxAngBetweenTunnels) And getifnodescantconnect(n1, n2, n3, n4) Then
                        rr = 3
                    End If

                End If

            End If
            Return rr

        End Function
        ''' <summary>
        ''' Returns True when any of three tests holds: the bearing n1→n2 lies numerically between
        ''' the bearings n1→n4 and n1→n3; the bearing n3→n4 lies between n2→n4 and n2→n3; or
        ''' FindAngle_From3Points(n3, n1, n4) is below 12·DegreestoRadians. For bearings 0.5, 0.2
        ''' and 0.9, the product (0.3)(−0.4) is negative, so the first test holds.
        ''' </summary>
        Public Shared Function getifnodescantconnect(ByRef n1 As SlabReinforcement.SlabPoint, ByRef n2 As SlabReinforcement.SlabPoint, ByRef n3 As SlabReinforcement.SlabPoint, ByRef n4 As SlabReinforcement.SlabPoint) As Boolean
            Dim cantConnect As Boolean = False
            Dim ang1 As Double = GeometryHelpers.FindAnglefromX(n1, n2)
            Dim ang2 As Double = GeometryHelpers.FindAnglefromX(n1, n4)
            Dim ang3 As Double = GeometryHelpers.FindAnglefromX(n1, n3)
            Dim ang4 As Double = GeometryHelpers.FindAnglefromX(n3, n4)
            Dim ang5 As Double = GeometryHelpers.FindAnglefromX(n2, n4)
            Dim ang6 As Double = GeometryHelpers.FindAnglefromX(n2, n3)
            If (ang1 - ang2) * (ang1 - ang3) < 0 Then cantConnect = True

            If (ang4 - ang5) * (ang4 - ang6) < 0 Then cantConnect = True

            Dim ang8 As Double = GeometryHelpers.FindAngle_From3Points(n3, n1, n4)

            If ang8 < 12 * DegreestoRadians Then cantConnect = True
            Return cantConnect

        End Function

    End Class

End Module
