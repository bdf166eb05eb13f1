Imports System.Drawing.Drawing2D
Imports System.Xml

Module PlotHelpers
    Public Sub DeletePoint(ByRef Points() As Point, ByRef i As Integer)
        Dim n As Integer = i
        Dim m As Integer = Points.GetUpperBound(0)
    End Sub
    ''' <summary>
    ''' Draws one marker for Style 1 to 5 centred on cX,cY; any other Style draws nothing. Size / 2
    ''' is a floating division, and each result is rounded back to Integer on assignment with
    ''' round-half-to-even. For cX = 10 and Size = 5, the left edge 7.5 becomes 8 and the right edge
    ''' 12.5 becomes 12, so an odd Size gives lines one pixel shorter than the filled box, which
    ''' still spans Size pixels from the left edge.
    ''' </summary>
    Public Sub DrawSimpleMarkGR(ByRef g As Graphics, ByRef cX As Integer, ByRef cY As Integer, ByRef Style As Integer, ByRef FillMark As Boolean, ByRef Size As Integer, ByRef FillColor As Color, ByRef MarkColor As Color)
        Dim pen As Pen = New Pen(MarkColor)
        Dim sb As SolidBrush = New SolidBrush(Color.Empty)
        sb.Color = FillColor
        ' A pen width of 0 makes GDI+ draw every outline one pixel wide.
        pen.Width = 0
        pen.DashStyle = DashStyle.Solid
        Dim myX As Integer
        Dim myY As Integer
        Dim newX As Integer
        Dim newY As Integer
        Dim secX As Integer
        Dim secY As Integer

        Select Case Style
            Case 1
                ' Draws a cross that is centered on the cX,cY point.
                myX = cX - Size / 2
                myY = cY - Size / 2
                ' For the cross, the fill is still the full square around the centre, so the two
                ' arms are drawn on top of a filled box when FillMark is set.
                If FillMark Then
                    g.FillRectangle(sb, myX, myY, Size, Size)
                End If
                newX = cX + Size / 2
                newY = cY + Size / 2
                ' The vertical arm runs down column cX from the top edge to the bottom edge, then
                ' the horizontal arm runs along row cY.
                g.DrawLine(pen, cX, myY, cX, newY)
                g.DrawLine(pen, myX, cY, newX, cY)
            Case 2
                ' Draws an X that is centered at the cX, cY point.
                myX = cX - Size / 2
                myY = cY - Size / 2
                newX = cX + Size / 2
                newY = cY + Size / 2

                If FillMark Then
                    g.FillRectangle(sb, myX, myY, Size, Size)
                End If
                ' These are the two diagonals of the bounding square, corner to corner.
                g.DrawLine(pen, myX, myY, newX, newY)
                g.DrawLine(pen, myX, newY, newX, myY)
            Case 3
                ' Draws a square that is centered at the cX, cY point.
                myX = cX - Size / 2
                myY = cY - Size / 2
                If (FillMark) Then
                    g.FillRectangle(sb, myX, myY, Size, Size)
                End If
                g.DrawRectangle(pen, myX, myY, Size, Size)
            Case 4
                ' Draws a circle that is centered at the cX, cY point.
                myX = cX - Size / 2
                myY = cY - Size / 2
                If FillMark Then
                    g.FillEllipse(sb, myX, myY, Size, Size)
                End If
                g.DrawEllipse(pen, myX, myY, Size, Size)
            Case 5
                ' Draws a triangle that is centered at the cX, cY point.
                Dim path As New GraphicsPath()

                ' The apex is at the top centre, with the base corners at newX,newY on the left
                ' and secX,secY on the right; smaller y is higher on screen.
                myX = cX
                myY = cY - Size / 2
                newX = cX - Size / 2
                newY = cY + Size / 2
                Try
                    ' Each AddLine on the still-open figure is joined to the end of the previous
                    ' segment, so the path traces the three sides of the triangle, some of them
                    ' twice.
                    path.AddLine(myX, myY, newX, newY)
                    secX = cX + Size / 2
                    secY = cY + Size / 2
                    path.AddLine(myX, myY, secX, secY)
                    path.AddLine(newX, newY, secX, secY)
                    If FillMark Then
                        g.FillPath(sb, path)
                    End If
                    g.DrawPath(pen, path)
                Catch ex As Exception
                    ' Any exception while building or drawing the path is caught here and
                    ' discarded, so the caller sees no error and the triangle may be left partly
                    ' drawn.
                    ex.ToString()
                End Try
        End Select
    End Sub
    ''' <summary>
    ''' Module-wide array of 20 slots, indices 0 to 19, shared by every caller of the module;
    ''' entries stay Nothing until assigned.
    ''' </summary>
    Public SectorScales(19) As SectorScale
    ''' <summary>
    ''' Module-wide scanner instance, Nothing until something assigns it.
    ''' </summary>
    Public DefaultScanner As LineScanner

    ''' <summary>
    ''' Replaces Pickers with a fresh 20-slot array and fills slots 0 to 18 with default sectors;
    ''' slot 19 is left Nothing. Only slots 0, 1, 2, 3, 15, 16, 17 and 18 get pixel corners, scales
    ''' and limit lines. Slots 4 to 14 keep only the loop defaults, so their XmaxP, YmaxP, SCLX and
    ''' SCLY stay 0 and their LimitLines hold three Nothing entries.
    ''' </summary>
    Public Sub SetDefaultValuePickers(ByRef Pickers() As SectorScale)
        ReDim Pickers(19)
        Dim i As Integer

        For i = 0 To 18
            Pickers(i) = New SectorScale
            Pickers(i).Xmax = 40
            Pickers(i).Ymax = 40
            Pickers(i).Xcp = 372
            Pickers(i).Ycp = 2274
            Pickers(i).ValCenter = 0
            Pickers(i).ValMin = 39
            Pickers(i).ValStep = 39
            Pickers(i).ValMax = 3
            Pickers(i).XvalIsInX = True
            ' Sector keys step down by 39 per slot: 0 for slot 0, -39 for slot 1, -117 for slot 3,
            ' and so on. Slot 18's key is then replaced by 39 just below.
            Pickers(i).ValSector = 0 - i * 39
        Next

        Pickers(18).ValSector = 39
        i = 0
        ' Sector 0 is the only sector given absolute pixel limits; every other configured sector
        ' is built from its offsets.
        Pickers(i).XmaxP = 2960
        Pickers(i).YmaxP = 32

        ' SetScale and SetDefaultLimitLines read only fields set before them, so their order
        ' between themselves does not matter, but both must follow the XmaxP and YmaxP
        ' assignments. With these numbers SetScale gives SCLX = (2960 - 372) / 40 = 64.7 and SCLY
        ' = (32 - 2274) / 40 = -56.05; the negative sign carries the upward direction of the
        ' corner in pixel space.
        Pickers(i).SetScale()
        Pickers(i).SetDefaultLimitLines(False, 180)
        Pickers(i).XvalIsInX = True

        ' DeltaX = |2960 - 372| = 2588 and DeltaY = |32 - 2274| = 2242. The other sectors mirror
        ' sector 0's corner across the centre by adding or subtracting these offsets.
        Dim DeltaX As Integer = Math.Abs(Pickers(i).XmaxP - Pickers(i).Xcp)
        Dim DeltaY As Integer = Math.Abs(Pickers(i).YmaxP - Pickers(i).Ycp)


        i = 1


        Pickers(i).ValMin = 0
        ' Sector 1 mirrors sector 0 below the centre, with its corner at (2960, 4516), so its SCLY
        ' comes out as +56.05.
        Pickers(i).XmaxP = Pickers(i).Xcp + DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp + DeltaY

        Pickers(i).SetDefaultLimitLines(True, 0)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = True


        i = 3
        Pickers(i).ValMin = 0
        Pickers(i).XmaxP = Pickers(i).Xcp + DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp + DeltaY
        Pickers(i).SetDefaultLimitLines(False, 5)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = False


        i = 2
        Pickers(i).ValMin = 0
        ' Sector 2 lies left of the centre, with its corner at (372 - 2588, 4516) = (-2216, 4516),
        ' which gives a negative SCLX.
        Pickers(i).XmaxP = Pickers(i).Xcp - DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp + DeltaY


        Pickers(i).SetDefaultLimitLines(True, 5)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = False


        i = 15
        Pickers(i).ValMin = 0
        ' Sectors 15 to 18 repeat the left/right and up/down sign patterns with fixed limit angles
        ' 7 and 9. Only the signs, the limit-line flag and XvalIsInX differ between them.
        Pickers(i).XmaxP = Pickers(i).Xcp - DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp + DeltaY
        Pickers(i).SetDefaultLimitLines(False, 7)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = True


        i = 16
        Pickers(i).ValMin = 0
        Pickers(i).XmaxP = Pickers(i).Xcp - DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp - DeltaY
        Pickers(i).SetDefaultLimitLines(True, 7)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = True


        i = 17
        Pickers(i).ValMin = 0
        Pickers(i).XmaxP = Pickers(i).Xcp - DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp - DeltaY
        Pickers(i).SetDefaultLimitLines(False, 9)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = False


        i = 18
        ' Unlike the other configured sectors, sector 18 keeps ValMin at 39, the same as sector 0.
        Pickers(i).ValMin = 39
        Pickers(i).XmaxP = Pickers(i).Xcp + DeltaX
        Pickers(i).YmaxP = Pickers(i).Ycp - DeltaY
        Pickers(i).SetDefaultLimitLines(True, 9)
        Pickers(i).SetScale()
        Pickers(i).XvalIsInX = False
    End Sub
    ''' <summary>
    ''' Copies sector 0's centre, unit extents, ValMax, ValStep and ValCenter to every other slot.
    ''' It then rebuilds the corners, limit lines and scales of sectors 1, 2, 3, 15, 16, 17 and 18
    ''' from sector 0's corner offsets, using the same sign pattern as SetDefaultValuePickers.
    ''' ValMin, ValSector and Is2D of the other slots are kept. Every slot up to the upper bound
    ''' must hold an object, sector 0 must already have XmaxP and YmaxP, and the rebuilt sectors'
    ''' LimitLines must not be Nothing.
    ''' </summary>
    Public Sub SetRemainingSectorsFromZeroSector(ByRef Sectors() As SectorScale)
        Dim m As Integer = Sectors.GetUpperBound(0)

        Dim i As Integer
        For i = 1 To m

            Sectors(i).Xcp = Sectors(0).Xcp
            Sectors(i).Ycp = Sectors(0).Ycp
            Sectors(i).Xmax = Sectors(0).Xmax
            Sectors(i).Ymax = Sectors(0).Ymax
            Sectors(i).ValMax = Sectors(0).ValMax
            Sectors(i).ValStep = Sectors(0).ValStep
            Sectors(i).ValCenter = Sectors(0).ValCenter
        Next


        ' The offsets are read after the copy loop, but that loop never writes slot 0, so they are
        ' sector 0's own.
        i = 0
        Dim DeltaX As Integer = Math.Abs(Sectors(i).XmaxP - Sectors(i).Xcp)
        Dim DeltaY As Integer = Math.Abs(Sectors(i).YmaxP - Sectors(i).Ycp)


        i = 1
        Sectors(i).XmaxP = Sectors(i).Xcp + DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp + DeltaY
        Sectors(i).SetDefaultLimitLines(True, 0)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = True


        i = 3
        Sectors(i).XmaxP = Sectors(i).Xcp + DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp + DeltaY
        Sectors(i).SetDefaultLimitLines(False, 5)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = False


        i = 2
        Sectors(i).XmaxP = Sectors(i).Xcp - DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp + DeltaY
        Sectors(i).SetDefaultLimitLines(True, 5)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = False


        i = 15
        Sectors(i).XmaxP = Sectors(i).Xcp - DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp + DeltaY
        Sectors(i).SetDefaultLimitLines(False, 7)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = True


        i = 16
        Sectors(i).XmaxP = Sectors(i).Xcp - DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp - DeltaY
        Sectors(i).SetDefaultLimitLines(True, 7)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = True


        i = 17
        Sectors(i).XmaxP = Sectors(i).Xcp - DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp - DeltaY
        Sectors(i).SetDefaultLimitLines(False, 9)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = False


        i = 18
        Sectors(i).XmaxP = Sectors(i).Xcp + DeltaX
        Sectors(i).YmaxP = Sectors(i).Ycp - DeltaY
        Sectors(i).SetDefaultLimitLines(True, 9)
        Sectors(i).SetScale()
        Sectors(i).XvalIsInX = False
    End Sub
    Partial Public Class SectorScale
        Public Xmax As Double 'max values of x,y in terms of units in app
        Public Ymax As Double 'max values of x,y in terms of units in app
        Public XmaxP As Integer 'max x,Y in terms of picture picbox
        Public YmaxP As Integer 'max x,Y in terms of picture picbox
        Public Xcp As Integer 'center point in terms of picture picbox
        Public Ycp As Integer 'center point in terms of picture picbox

        Public SCLX As Double 'scale of X (pixels per unit)
        Public SCLY As Double 'scale of Y (pixels per unit)
        Public ValMax As Double 'value at maximum limit on axis
        Public ValMin As Double 'value at minimum limit on the axis
        Public ValCenter As Double 'value at the center-point of the axes (usually 0.0)
        Public ValStep As Double 'step size between values in the sectore.
        ''' <summary>
        ''' When False, ScanImage and DetermineValsFromPixels swap the inputs, scaling Yval by SCLX
        ''' and Xval by SCLY.
        ''' </summary>
        Public XvalIsInX As Boolean
        ''' <summary>
        ''' There are three slots. ScanImage reads only slots 0 and 1 as the upper and lower angular
        ''' limits, and SetDefaultLimitLines leaves slot 2's theta at 0.
        ''' </summary>
        Public LimitLines(2) As LimitLine
        ''' <summary>
        ''' Key that ReturnValueFromSectorVal matches exactly or interpolates between when choosing
        ''' sectors for a requested value.
        ''' </summary>
        Public ValSector As Double
        ''' <summary>
        ''' Selects how ScanImage clamps the scan angle and whether it merges nearby crossings of
        ''' similar colour.
        ''' </summary>
        Public Is2D As Boolean

        ''' <summary>
        ''' Loads the file at path, takes the Picker elements under the ObserverPickers root and
        ''' rebuilds Sectors through ReadFromXML; any array passed in is discarded first.
        ''' </summary>
        Public Sub ReadXML(path As String, ByRef Sectors() As SectorScale)
            Dim wo As XmlNodeList
            wo = ReturnXmlNodeList(path, "ObserverPickers/Picker")
            Sectors = Nothing
            ReadFromXML(wo, Sectors)
        End Sub
        ''' <summary>
        ''' Loads the whole document on each call and returns the nodes matching the XPath s,
        ''' evaluated from the document node. XmlDocument.Load throws on a missing file or malformed
        ''' XML.
        ''' </summary>
        Public Function ReturnXmlNodeList(path As String, s As String) As XmlNodeList
            Dim xD As New XmlDocument
            xD.Load(path)
            Dim wo As XmlNodeList
            wo = xD.SelectNodes(s)
            Return wo
        End Function

        ''' <summary>
        ''' Reads only the first node of w and creates one SectorScale per child of it, growing V
        ''' one slot at a time with ReDim Preserve. V therefore ends with exactly as many entries as
        ''' that node has children. w must hold at least one node; otherwise node is Nothing and
        ''' reading its ChildNodes throws.
        ''' </summary>
        Public Sub ReadFromXML(ByRef w As XmlNodeList, ByRef V() As SectorScale)
            Dim node As XmlNode
            Dim j As Integer
            node = w.Item(0)
            Dim list As XmlNodeList = node.ChildNodes
            Dim count As Integer = -1
            For j = 0 To node.ChildNodes.Count - 1
                count += 1
                ReDim Preserve V(count)
                V(count) = New SectorScale
                V(count).ReadXMLnode(node.ChildNodes(j))
            Next
        End Sub

        ''' <summary>
        ''' Writes every slot of Sectors, from 0 to the upper bound, as a Picker element whose ID is
        ''' the slot index. They go under an ObserverPickers root carrying a Version attribute, and
        ''' every slot must hold an object.
        ''' </summary>
        Public Sub WriteXML(ByRef path As String, ByRef Sectors() As SectorScale)
            Try
                ' Removes any existing file first. A failure such as the file not existing is
                ' ignored, so writing goes ahead either way.
                My.Computer.FileSystem.DeleteFile(path)
            Catch ex As Exception

            End Try
            Dim myXmlTextWriter As New XmlTextWriter(path, System.Text.Encoding.UTF8)
            myXmlTextWriter.WriteStartDocument(True)
            myXmlTextWriter.WriteStartElement("ObserverPickers")
            myXmlTextWriter.WriteAttributeString("Version", CStr(UnitConversions.MyVersion))

            Dim i As Integer
            For i = 0 To Sectors.GetUpperBound(0)
                Sectors(i).WriteToXML(myXmlTextWriter, i.ToString)
            Next
            myXmlTextWriter.WriteEndElement()
            myXmlTextWriter.WriteEndDocument()
            ' Close flushes the writer and releases the file; without it the end of the document
            ' may not reach disk.
            myXmlTextWriter.Close()
        End Sub
        ''' <summary>
        ''' Pixels per unit along each axis, signed by the direction from the centre to the corner;
        ''' Xcp 372, XmaxP 2960 and Xmax 40 give 64.7. These are Double divisions, so Xmax or Ymax
        ''' of 0 yields an infinite or NaN scale instead of an exception.
        ''' </summary>
        Public Sub SetScale()
            SCLX = (XmaxP - Xcp) / Xmax
            SCLY = (YmaxP - Ycp) / Ymax
        End Sub
        ''' <summary>
        ''' Element names here must match the cases in ReadXMLnode exactly, including the capital M
        ''' in YMax, because reading compares LocalName case-sensitively. Values go through CStr,
        ''' which formats with the current culture, and ReadXMLnode converts them back with the same
        ''' culture-sensitive rules.
        ''' </summary>
        Public Sub WriteToXML(ByRef writer As XmlWriter, ByRef S As String)
            writer.WriteStartElement("Picker")
            writer.WriteAttributeString("ID", S)
            writer.WriteElementString("Xmax", CStr(Xmax))
            writer.WriteElementString("YMax", CStr(Ymax))
            writer.WriteElementString("XmaxP", CStr(XmaxP))
            writer.WriteElementString("YmaxP", CStr(YmaxP))
            writer.WriteElementString("Xcp", CStr(Xcp))
            writer.WriteElementString("Ycp", CStr(Ycp))
            writer.WriteElementString("SCLX", CStr(SCLX))
            writer.WriteElementString("SCLY", CStr(SCLY))
            writer.WriteElementString("ValMax", CStr(ValMax))
            writer.WriteElementString("ValMin", CStr(ValMin))
            writer.WriteElementString("ValCenter", CStr(ValCenter))
            writer.WriteElementString("ValStep", CStr(ValStep))
            writer.WriteElementString("XvalIsInX", CStr(XvalIsInX))
            writer.WriteElementString("ValSector", CStr(ValSector))
            writer.WriteElementString("Is2D", CStr(Is2D))
            If LimitLines Is Nothing Then
                writer.WriteElementString("NumLimitLines", "-1")
            Else
                ' NumLimitLines stores the upper bound, not the count: 2 for the usual three-slot
                ' array, and -1 when there is no array.
                writer.WriteElementString("NumLimitLines", CStr(LimitLines.GetUpperBound(0)))
                For i As Integer = 0 To LimitLines.GetUpperBound(0)
                    ' Nothing slots are skipped, so fewer than NumLimitLines + 1 LimitLine
                    ' elements can be written.
                    If LimitLines(i) IsNot Nothing Then LimitLines(i).WriteToXml(writer, CStr(i))
                Next
            End If
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fills this object from one Picker element. Unrecognised child elements are ignored, and
        ''' fields with no element keep their current values. LimitLines and Is2D are the exception:
        ''' they are reset first, so they never carry over from earlier contents.
        ''' </summary>
        Public Sub ReadXMLnode(ByRef node As XmlNode)
            If node.HasChildNodes Then
                LimitLines = Nothing
                Dim nlx As Integer = -1
                Is2D = False
                Dim j As Integer
                For j = 0 To node.ChildNodes.Count - 1
                    Select Case node.ChildNodes(j).LocalName
                        Case "Xmax"
                            Xmax = node.ChildNodes(j).InnerText
                        Case "YMax"
                            Ymax = node.ChildNodes(j).InnerText
                        Case "XmaxP"
                            XmaxP = node.ChildNodes(j).InnerText
                        Case "YmaxP"
                            YmaxP = node.ChildNodes(j).InnerText
                        Case "Xcp"
                            Xcp = node.ChildNodes(j).InnerText
                        Case "Ycp"
                            Ycp = node.ChildNodes(j).InnerText
                        Case "SCLX"
                            SCLX = node.ChildNodes(j).InnerText
                        Case "SCLY"
                            SCLY = node.ChildNodes(j).InnerText
                        Case "ValMax"
                            ValMax = node.ChildNodes(j).InnerText
                        Case "ValMin"
                            ValMin = node.ChildNodes(j).InnerText
                        Case "ValCenter"
                            ValCenter = node.ChildNodes(j).InnerText
                        Case "ValStep"
                            ValStep = node.ChildNodes(j).InnerText
                        Case "XvalIsInX"
                            XvalIsInX = node.ChildNodes(j).InnerText
                        Case "ValSector"
                            ValSector = node.ChildNodes(j).InnerText
                        Case "Is2D"
                            Is2D = node.ChildNodes(j).InnerText
                        ' This element must come before any LimitLine element, because it
                        ' allocates the array those elements fill; WriteToXML emits it first. A
                        ' LimitLine with no NumLimitLines before it, or more LimitLine elements
                        ' than slots, indexes a missing slot and throws.
                        Case "NumLimitLines"
                            ' The implicit String-to-Integer conversion throws on non-numeric
                            ' text.
                            Dim NumLineSegments As Integer = node.ChildNodes(j).InnerText
                            If NumLineSegments < 0 Then
                                LimitLines = Nothing
                            Else
                                ReDim LimitLines(NumLineSegments) 'num limit lines
                            End If
                        Case "LimitLine"
                            ' Lines are stored in document order, whatever their ID attribute
                            ' says. If slots 0 and 2 were written while slot 1 was Nothing, they
                            ' are read back into slots 0 and 1.
                            nlx += 1
                            LimitLines(nlx) = New LimitLine
                            LimitLines(nlx).ReadXMLNode(node.ChildNodes(j))
                    End Select
                Next
            End If
        End Sub

        'Begin Class Subs
        Public Function ScanImage(ByRef bmp As Image, ByRef Xval As Double, ByRef Yval As Double,
                                  ByRef thetaImg As Double,
                                  ByRef DistanceToImgVal As Double,
                                  ByRef arrPoints() As Point, ByRef arrColors() As Color,
                                  ByRef ReturnValue As Double) As Boolean
            'Get the x,y point in the sector from Xval and Yval and find its angle from the center point.

            Dim FoundImg As Boolean = False
            ' Walks outward pixel by pixel from the centre towards the point given by Xval and
            ' Yval. It records the first pixel of each coloured run it crosses in arrPoints and
            ' arrColors, then converts the target's distance into a value through
            ' DetermineValsFromPixels. It returns True when the target is the centre or at least
            ' one crossing was recorded. bmp must be a Bitmap, since it is converted to one for
            ' GetPixel.
            Dim r As Double
            Dim DeltaXp As Double
            Dim DeltaYp As Double

            'convert units to pixels

            Dim bmp2 As Bitmap = bmp

            ' The signed scales turn units into pixel offsets from the centre, so a sector whose
            ' corner lies up and to the left yields negative offsets for positive inputs. When
            ' XvalIsInX is False, the two inputs swap axes.
            If XvalIsInX Then
                DeltaXp = Xval * SCLX
                DeltaYp = Yval * SCLY
            Else
                DeltaXp = Yval * SCLX
                DeltaYp = Xval * SCLY
            End If

            Dim thetaI As Double, c As Color
            Dim x2 As Double
            Dim y4 As Double
            Dim PRX As Integer
            Dim PRY As Integer
            Dim CntDlavals As Double = 0
            Dim PrYLineClosed As Double = 0

            ' thetaI is the angle of the pixel offset as returned by
            ' GeometryHelpers.FindAnglefromX; both extra arguments are passed as zero.
            thetaI = GeometryHelpers.FindAnglefromX(DeltaXp, DeltaYp, CntDlavals, PrYLineClosed)

            'Is thetaI between the two limit lines allowed?
            'if it is not, use the adjacent limit line
            If Not Is2D Then
                If LimitLines(0).theta = 180 AndAlso (thetaI >= 0 And thetaI <= 39) Then
                    thetaI = 180
                End If
                thetaI = Math.Max(LimitLines(1).theta + LimitLines(1).AngleOffset, thetaI)
                thetaI = Math.Min(LimitLines(0).theta - LimitLines(0).AngleOffset, thetaI)
            Else
                If DeltaYp >= 0 Then
                    thetaI = Math.Min(LimitLines(0).theta - LimitLines(0).AngleOffset, thetaI)
                Else
                    thetaI = Math.Max(LimitLines(1).theta + LimitLines(1).AngleOffset, thetaI)
                End If
            End If

            Dim DeltaH As Integer, DeltaMag As Double
            ' Keeps the distance to the target but points it along the clamped angle, so a target
            ' outside the allowed wedge is scanned along the nearest limit direction. For offsets
            ' (3, 4) and a clamped angle of 0, the new offsets are (5, 0). Math.Cos and Math.Sin
            ' take radians.
            DeltaMag = Math.Sqrt(DeltaXp ^ 2 + DeltaYp ^ 2)
            DeltaXp = DeltaMag * Math.Cos(thetaI)
            DeltaYp = DeltaMag * Math.Sin(thetaI)
            Dim CPX As Integer = CInt(Xcp + DeltaXp)
            Dim CPY As Integer = CInt(Ycp + DeltaYp)

            ' This is the rounded pixel length of the scan line. A length of 0 means the target is
            ' the centre, which returns ValCenter without reading the image.
            DeltaH = CInt(Math.Sqrt(DeltaXp ^ 2 + DeltaYp ^ 2))
            Dim cnt As Integer = -1
            If DeltaH = 0 Then
                ReturnValue = ValCenter
                FoundImg = True
            Else
                ' 3 * 255 / 17 is exactly 45, so any pixel with alpha of at least 85 and all three
                ' channels at 45 or more counts as background.
                Dim theColor As Integer = 3 * 255 / 17
                Dim foundBM As Boolean = True
                Dim i As Integer
                ' Steps one pixel at a time along the unit direction, running up to 76 pixels past
                ' the target so crossings just beyond it are found too. The bounds check at the
                ' end of each step stops the walk earlier if it leaves the sector's rectangle.
                For i = 1 To DeltaH + 76
                    x2 = Xcp + i * DeltaXp / DeltaH
                    y4 = Ycp + i * DeltaYp / DeltaH
                    c = bmp2.GetPixel(x2, y4)
                    If c.A >= 255 \ 3 And c.R >= theColor And c.G >= theColor And c.B >= theColor Then
                        ' Background pixels are replaced by the Color.White constant because Color
                        ' equality also compares known-colour identity. A white pixel read by
                        ' GetPixel would otherwise not equal Color.White in the checks below.
                        c = Color.White
                    End If
                    ' Dark pixels are skipped without starting or ending a run, so they never
                    ' count as crossings. These include greys up to 45, colours with every channel
                    ' at 13 or below, and opaque colours with red and green up to 85 and blue up
                    ' to 76.
                    If Not ColorIsBlackRange(c, 3 * 255 / 17) Then
                        If Not ColorIsBlackRangeAlmost(c, 255 / 19) Then
                            If Not (c.A >= 255 \ 3 And c.R <= 255 \ 19 - theColor And c.G <= 255 \ 19 - theColor And c.B <= 255 \ 19 - theColor) Then
                                If Not (c.A >= 255 \ 3 And c.R <= 255 \ 3 And c.G <= 255 \ 3 And c.B <= 76) Then
                                    ' foundBM is True while the walk is in background. The first
                                    ' coloured pixel after background is recorded, and foundBM
                                    ' stays False until the next background pixel, so each
                                    ' coloured run adds one point at its near edge.
                                    If c <> Color.White And foundBM = True Then
                                        ' In 2D mode a coloured pixel is not recorded if it lies
                                        ' within about 57.7 pixels of PRX,PRY and is either within
                                        ' 10 pixels of that point or has a red channel within 1 of
                                        ' the last recorded colour. The reference point then moves
                                        ' to this pixel, so close runs of the same red level add
                                        ' no new point.
                                        If Is2D AndAlso cnt >= 0 Then
                                            r = Math.Sqrt((x2 - PRX) ^ 2 + (y4 - PRY) ^ 2)
                                            If r <= 100 / Math.Sqrt(3) Then
                                                Dim c2 As Color = bmp2.GetPixel(x2, y4)
                                                If r <= 10 Then
                                                    PRX = CInt(x2)
                                                    PRY = CInt(y4)
                                                    ' Skipping jumps past the recording step but still
                                                    ' runs the bounds check.
                                                    GoTo nextI
                                                Else
                                                    If c2.R <= arrColors(cnt).R + 1 And c2.R >= arrColors(cnt).R - 1 Then
                                                        PRX = CInt(x2)
                                                        PRY = CInt(y4)
                                                        GoTo nextI
                                                    End If
                                                End If
                                            End If
                                        End If
                                        cnt += 1

                                        ' Both arrays grow together, so arrPoints(k) and
                                        ' arrColors(k) always describe the same crossing, ordered
                                        ' by increasing distance from the centre.
                                        ReDim Preserve arrPoints(cnt)
                                        ReDim Preserve arrColors(cnt)

                                        arrPoints(cnt).X = CInt(x2)
                                        arrPoints(cnt).Y = CInt(y4)
                                        arrColors(cnt) = bmp2.GetPixel(x2, y4)
                                        foundBM = False
                                    ElseIf foundBM = False AndAlso c = Color.White Then
                                        foundBM = True
                                    End If
                                End If
                            End If
                        End If
                    End If
nextI:
                    ' Stops once the position reaches the edge of the rectangle centred on Xcp,Ycp
                    ' with half-widths |XmaxP - Xcp| and |YmaxP - Ycp|. For sector 0's defaults
                    ' that rectangle is 2588 by 2242 pixels each way.
                    If x2 >= Xcp + Math.Abs(XmaxP - Xcp) _
                    OrElse x2 <= Xcp - Math.Abs(XmaxP - Xcp) _
                    OrElse y4 <= Ycp - Math.Abs(YmaxP - Ycp) _
                    OrElse y4 >= Ycp + Math.Abs(YmaxP - Ycp) Then
                        Exit For
                    End If
                Next
            End If
            ' With no crossings, both arrays are left Nothing. Otherwise the value is interpolated
            ' from the crossing distances, thetaImg and DistanceToImgVal receive the bracketing
            ' values set by DetermineValsFromPixels, and FoundImg turns True.
            If (cnt < 0) Then
                arrPoints = Nothing
                arrColors = Nothing
            Else
                DetermineValsFromPixels(Xval, Yval, thetaImg, DistanceToImgVal, arrPoints, ReturnValue)
                FoundImg = True
            End If
            Return FoundImg
        End Function

        ''' <summary>
        ''' Convenience overload that discards the crossing arrays of both scans.
        ''' </summary>
        Public Function ReturnValueFromSectorVal(ByRef bmp As Image, ByRef sectorVal As Double, ByRef Xval As Double, ByRef Yval As Double, ByRef lps() As SectorScale, ByRef ErrMsgString As String, ByRef ReturnValue As Double) As Boolean
            Dim arrP As Point(), arrP2 As Point()
            Dim arrC As Color(), arrC2 As Color()
            ReturnValueFromSectorVal = ReturnValueFromSectorVal(bmp, sectorVal, Xval, Yval, lps, ErrMsgString, ReturnValue, arrP, arrP2, arrC, arrC2)
        End Function
        ''' <summary>
        ''' Finds the sector, or pair of neighbouring sectors, whose ValSector covers sectorVal,
        ''' scans the image for Xval,Yval in them and interpolates linearly between the two results.
        ''' It returns False with ErrMsgString set when sectorVal lies outside every key or the
        ''' result exceeds the applicable ValMax. It returns False without a message when a scan
        ''' finds nothing. GraphPoints and GraphColors receive the first sector's crossings, and
        ''' GraphPoints2 and GraphColors2 the second's.
        ''' </summary>
        Public Function ReturnValueFromSectorVal(ByRef bmp As Image, ByRef sectorVal As Double, ByRef Xval As Double, ByRef Yval As Double, ByRef lps() As SectorScale, ByRef ErrMsgString As String, ByRef ReturnValue As Double, ByRef GraphPoints() As Point, ByRef GraphPoints2() As Point, ByRef GraphColors() As Color, ByRef GraphColors2() As Color) As Boolean
            Dim i As Integer
            Dim ss As Double
            Dim sectorVal1 As Double
            Dim Val11 As Double
            Dim Val12 As Double
            Dim Val21 As Double
            Dim Val22 As Double
            Dim FoundImg As Boolean
            Dim FoundBottom As Boolean

            ReturnValueFromSectorVal = False

            Dim m As Integer = lps.GetUpperBound(0)
            Dim max As Double = lps(0).ValSector
            Dim min As Double = lps(0).ValSector
            'determine max and min sector values of the lps()
            For i = 0 To m
                max = Math.Max(max, lps(i).ValSector)
                min = Math.Min(min, lps(i).ValSector)
            Next

            If sectorVal > max Then
                ErrMsgString = "Y-Val larger than max. location values. Last max = " & max
            ElseIf sectorVal < min Then
                ErrMsgString = "Y-Val smaller than min. location values. Last = " & min
            Else
                'check each sector to see if the value is within it
                For i = 0 To m
                    ' Exact matches are tested first, after rounding both values to 15 decimal
                    ' places, and only the matching sector is scanned.
                    If Math.Round(lps(i).ValSector, 15) = Math.Round(sectorVal, 15) Then
                        'scan the image for where the radial line intercepts all colors
                        FoundImg = lps(i).ScanImage(bmp, Xval, Yval, ss, Val12, GraphPoints, GraphColors, Val11)
                        If FoundImg Then
                            ReturnValue = Val11
                        End If
                        ReturnValueFromSectorVal = FoundImg
                        sectorVal1 = lps(i).ValMax
                        GoTo Finished
                    End If
                Next

                'check each set of adjacent sectors of the lps()  to see if the value is within it
                For i = 0 To m - 1
                    ' The pair search expects lps sorted by descending ValSector, with sectorVal
                    ' strictly between slot i and slot i+1. With keys -39 and -78 and sectorVal
                    ' -50, ReturnValue = Val11 + (-50 + 39) * (Val21 - Val11) / (-78 + 39), which
                    ' is Val11 plus 11/39 of the difference.
                    If (sectorVal < lps(i).ValSector) And (sectorVal > lps(i + 1).ValSector) Then
                        'scan the image for where the radial line intercepts all colors
                        FoundImg = lps(i).ScanImage(bmp, Xval, Yval, ss, Val12, GraphPoints, GraphColors, Val11)
                        FoundBottom = lps(i + 1).ScanImage(bmp, Xval, Yval, ss, Val22, GraphPoints2, GraphColors2, Val21)
                        If FoundImg And FoundBottom Then
                            'then the value is within this sector
                            ReturnValue = Val11 + (sectorVal - lps(i).ValSector) * (Val21 - Val11) / (lps(i + 1).ValSector - lps(i).ValSector)
                            ' The maximum allowed value is interpolated the same way from the two
                            ' sectors' ValMax.
                            sectorVal1 = lps(i).ValMax + (sectorVal - lps(i).ValSector) * (lps(i + 1).ValMax - lps(i).ValMax) / (lps(i + 1).ValSector - lps(i).ValSector)
                            ReturnValueFromSectorVal = True
                        End If
                        ' The first bracketing pair ends the search even if a scan fails, so no
                        ' other pair and no wrap-around is tried.
                        GoTo Finished
                    End If
                Next i

                ' As a last case, a value above the first slot's key and below the last slot's key
                ' is interpolated between slot m and slot 0.
                If (sectorVal < lps(m).ValSector) And (sectorVal > lps(0).ValSector) Then
                    'then the value is between the last and the first sector
                    'scan the image for where the radial line intercepts all colors
                    FoundImg = lps(m).ScanImage(bmp, Xval, Yval, ss, Val12, GraphPoints, GraphColors, Val11)
                    FoundBottom = lps(0).ScanImage(bmp, Xval, Yval, ss, Val22, GraphPoints2, GraphColors2, Val21)
                    If FoundImg And FoundBottom Then
                        ReturnValue = Val11 + (sectorVal - lps(m).ValSector) * (Val21 - Val11) / (lps(0).ValSector - lps(m).ValSector)

                        sectorVal1 = lps(m).ValMax + (sectorVal - lps(m).ValSector) * (lps(0).ValMax - lps(m).ValMax) / (lps(0).ValSector - lps(m).ValSector)
                        ReturnValueFromSectorVal = True
                    End If
                End If
            End If

Finished:
            ' A successful result above the sector's, or interpolated, ValMax is turned into a
            ' failure. When no sector was used, sectorVal1 stays 0, but the result is already
            ' False, so this check does not apply.
            If ReturnValue > sectorVal1 And ReturnValueFromSectorVal Then
                ErrMsgString = "Listed value exceeds max. graph value. Last max = " & ValMax
                ReturnValueFromSectorVal = False
            End If
        End Function

        ''' <summary>
        ''' Turns the pixel distance of X,Y from the centre into a value by giving the k-th crossing
        ''' in Loc the value ValMin + k * ValStep. It interpolates linearly between neighbouring
        ''' crossings and extrapolates before the first and after the last. Loc must be sorted by
        ''' increasing distance, as ScanImage builds it. It returns False when Loc is Nothing or no
        ''' branch assigns a value.
        ''' </summary>
        Public Function DetermineValsFromPixels(ByRef X As Double, ByRef Y As Double, ByRef theta As Double, ByRef DistToImage As Double, ByRef Loc() As Point, ByRef ReturnValue As Double) As Boolean
            Dim XImg As Double
            Dim YImg As Double
            Dim DistanceToImgValPixels As Double
            DetermineValsFromPixels = Nothing
            If Loc Is Nothing Then
            Else
                ' Uses the raw X and Y rather than the clamped direction ScanImage scanned along;
                ' only the distance matters here.
                If XvalIsInX Then
                    XImg = X * SCLX
                    YImg = Y * SCLY
                Else
                    XImg = Y * SCLX
                    YImg = X * SCLY
                End If
                Dim CPX As Double = Xcp
                Dim CPY As Double = Ycp
                'Loc contains all of the color points along the line; the values step
                'from ValMin by ValStep with the pixel distance from Xcp, Ycp
                DistanceToImgValPixels = Math.Sqrt(XImg ^ 2 + YImg ^ 2)
                Dim n As Integer, m As Integer
                m = Loc.GetUpperBound(0)
                ' A single crossing leaves nothing to interpolate between, so the value is 0.
                If m = 0 Then
                    DetermineValsFromPixels = True
                    ReturnValue = 0
                Else
                    Dim d0 As Double = DistanceToPoint(Loc(0)) 'Xcp,Ycp
                    Dim d1 As Double = DistanceToPoint(Loc(m))
                    Dim d2 As Double
                    Dim d3 As Double
                    Dim v1 As Double

                    ' Inside the first crossing, the value scales linearly from 0 at the centre.
                    ' For ValMin 39, ValCenter 0, d0 = 100 and a distance of 50, the result is
                    ' 19.5. theta and DistToImage receive 0 and ValStep.
                    If DistanceToImgValPixels <= d0 Then
                        ReturnValue = DistanceToImgValPixels * (ValMin - ValCenter) / d0
                        theta = 0
                        DistToImage = ValStep
                        DetermineValsFromPixels = True
                    ElseIf DistanceToImgValPixels > d1 Then
                        n = m - 1
                        d2 = DistanceToPoint(Loc(n))
                        d3 = DistanceToPoint(Loc(n + 1))
                        'd2,d3 are graph distances to the last two x,y values
                        Dim di As Double = m * ValStep + ValMin
                        ReturnValue = di + (DistanceToImgValPixels - d3) * (ValStep) / (d3 - d2)
                        theta = ValMax
                        DistToImage = 3
                        DetermineValsFromPixels = True
                    Else
                        ' ok... the distance is somewhere in the middle of the array
                        For n = 0 To m - 1
                            d2 = DistanceToPoint(Loc(n))
                            d3 = DistanceToPoint(Loc(n + 1))
                            v1 = ValMin + ValStep * n
                            If (DistanceToImgValPixels >= d2) And (DistanceToImgValPixels <= d3) Then
                                'By trig, similar triangles:
                                ReturnValue = v1 + (DistanceToImgValPixels - d2) * (ValStep) / (d3 - d2)
                                theta = v1
                                DistToImage = v1 + ValStep
                                DetermineValsFromPixels = True
                                Exit For
                            End If
                        Next n
                    End If
                End If 'it's in one of these sectors
            End If 'Loc is nothing
        End Function
        ''' <summary>
        ''' Euclidean pixel distance from the centre Xcp,Ycp.
        ''' </summary>
        Public Function DistanceToPoint(ByRef Pnt As Point) As Double
            Return Math.Sqrt((Pnt.X - Xcp) ^ 2 + (Pnt.Y - Ycp) ^ 2)
        End Function
        ''' <summary>
        ''' First drops the leading grey entries before the first coloured one. Then it drops any
        ''' point lying on a centre axis whose colour is a grey of level 4 or below. Both arrays
        ''' must have the same length, and arrColors must not be Nothing.
        ''' </summary>
        Public Sub RemoveAxisPoints(ByRef arrColors() As Color, ByRef arrPoints() As Point)
            Dim i As Integer
            Dim m As Integer = arrColors.GetUpperBound(0)
            Dim ColorI As Integer
            For i = 0 To m
                ' A colour is grey when R, G and B are equal. If every entry is grey, ColorI stays
                ' 0 and nothing is dropped in this pass.
                If Not (arrColors(i).R = arrColors(i).G And arrColors(i).R = arrColors(i).B) Then
                    ColorI = i
                    Exit For
                End If
            Next

            If ColorI > 0 Then
                ' Removes from the highest index down, so earlier removals never shift the indices
                ' still to be removed.
                For i = ColorI - 1 To 0 Step -1
                    GeometryHelpers.Array_RemoveItem(arrColors, i)
                    GeometryHelpers.Array_RemoveItem(arrPoints, i)
                Next
            End If

            If Not arrPoints Is Nothing Then
                m = arrPoints.GetUpperBound(0)
                Dim bln() As Boolean
                ' The axis flags are computed before any removal, so bln(i) still matches
                ' arrPoints(i) in the backward loop.
                ReDim bln(m)
                For i = 0 To m
                    bln(i) = PointFallsInAxis(arrPoints(i))
                Next
                For i = m To 0 Step -1
                    If bln(i) Then
                        ' 255 / 57 becomes 4 when converted to the Integer parameter, so only
                        ' greys from 0 to 4 on an axis are dropped.
                        If ColorIsBlackRange(arrColors(i), 255 / 57) Then
                            GeometryHelpers.Array_RemoveItem(arrPoints, i)
                            GeometryHelpers.Array_RemoveItem(arrColors, i)
                        End If
                    End If
                Next
            End If
        End Sub
        ' True when the point lies on one of the two axes through the centre point (Xcp, Ycp), within a pixel.
        Public Function PointFallsInAxis(ByRef Pnt As Point) As Boolean
            Return Math.Abs(Pnt.X - Xcp) <= 1 Or Math.Abs(Pnt.Y - Ycp) <= 1
        End Function
        ''' <summary>
        ''' True only when R, G and B are equal and at most chk. For chk 45, (40, 40, 40) passes but
        ''' (40, 41, 40) does not.
        ''' </summary>
        Public Function ColorIsBlackRange(ByRef c As Color, ByRef chk As Integer) As Boolean
            If c.R = c.G And c.R = c.B And c.R <= chk Then
                ColorIsBlackRange = True
            Else
                ColorIsBlackRange = False
            End If
        End Function
        ' near-black: each channel at or under chk, the channels need not be equal as ColorIsBlackRange asks
        Public Function ColorIsBlackRangeAlmost(ByRef c As Color, ByRef chk As Integer) As Boolean
            Return c.R <= chk And c.G <= chk And c.B <= chk
        End Function
        ''' <summary>
        ''' True when value lies in the closed range error1 ± error2, for example 9.5 with 10 and 1;
        ''' otherwise the unassigned result is False.
        ''' </summary>
        Public Function ValisWithinRange(ByVal value As Double, ByRef error1 As Double, ByRef error2 As Double) As Boolean
            If (value >= error1 - error2) And (value <= error1 + error2) Then ValisWithinRange = True
        End Function
        Public Sub SetDefaultLimitLines(ByVal theta As Boolean, d As Double)
            Dim i As Integer
            Dim Angle As Double = 120 * Math.PI / 180 / 3

            For i = 0 To LimitLines.GetUpperBound(0)
                LimitLines(i) = New LimitLine
                LimitLines(i).CenterX = Xcp
                LimitLines(i).CenterY = Ycp
                LimitLines(i).AngleOffset = Angle
            Next
            If theta = False Then
                ' The angle comes from GeometryHelpers.FindAngle_From3Points, given the centre, a
                ' point the same horizontal distance away on the centre's row, and the corner.
                LimitLines(0).theta = GeometryHelpers.FindAngle_From3Points(Xcp, Ycp, Xcp + Math.Abs(XmaxP - Xcp), Ycp, XmaxP, YmaxP)

                LimitLines(1).theta = d
            Else
                LimitLines(0).theta = d
                LimitLines(1).theta = GeometryHelpers.FindAngle_From3Points(Xcp, Ycp, Xcp + Math.Abs(XmaxP - Xcp), Ycp, XmaxP, YmaxP)
            End If
        End Sub

        ''' <summary>
        ''' Fills the sector shape with bColor. GraphicsPath joins each new line to the end of the
        ''' previous one, so the True branch outlines the triangle centre, (XmaxP, Ycp), corner. The
        ''' False branch outlines the rectangle with corners centre, (Xcp, YmaxP), corner, (XmaxP,
        ''' Ycp).
        ''' </summary>
        Public Sub DrawSector(ByRef bColor As Color, ByRef g As Graphics)
            Dim gp As GraphicsPath = New GraphicsPath

            If XvalIsInX Then
                gp.AddLine(Xcp, Ycp, XmaxP, Ycp)
                gp.AddLine(XmaxP, Ycp, XmaxP, YmaxP)
                gp.AddLine(XmaxP, Ycp, Xcp, Ycp)
            Else
                gp.AddLine(Xcp, Ycp, Xcp, YmaxP)
                gp.AddLine(Xcp, YmaxP, XmaxP, YmaxP)
                gp.AddLine(XmaxP, Ycp, Xcp, Ycp)
            End If
            gp.CloseFigure()
            Dim sb As Brush
            sb = New SolidBrush(bColor)
            g.FillPath(sb, gp)
        End Sub
    End Class
    ''' <summary>
    ''' Scans one pixel column and assigns a stepped value to each coloured run it crosses.
    ''' </summary>
    Public Class LineScanner
        Public X1 As Integer
        Public Y1 As Integer
        Public Y2 As Integer
        Public Colors() As Color
        Public Values() As Double
        Public ValMax As Double = 3
        Public ValMin As Double = 0
        Public ValStep As Double = 39
        ''' <summary>
        ''' Walks column X1 from Y1 to Y2 inclusive, moving upward when Y2 is not greater than Y1;
        ''' with Y1 = Y2 a single pixel is read. bmp must be a Bitmap, and the column must lie
        ''' inside it, because GetPixel throws outside the image.
        ''' </summary>
        Public Sub StartScan(ByRef bmp As Image)
            Dim b2 As Bitmap = bmp
            Dim Inc As Integer = -1
            If Y2 > Y1 Then
                Inc = 1
            End If
            Dim cnt As Integer = -1
            ' Uses the same background rule as ScanImage: 3 * 255 / 17 is 45, and pixels with
            ' alpha of at least 85 and all channels at 45 or more count as white.
            Dim pxColor As Integer = 3 * 255 / 17
            Dim foundBM As Boolean = True

            Dim c As Color
            Dim LineSegScanY As Integer
            Dim x3 As Integer = X1
            Dim y3 As Integer = Y1
            Dim y4 As Integer = Y2

            For LineSegScanY = y3 To y4 Step Inc
                c = b2.GetPixel(x3, LineSegScanY)
                If c.A >= 255 \ 3 And c.R >= pxColor And c.G >= pxColor And c.B >= pxColor Then
                    c = Color.White
                End If
                ' Each run of non-background pixels adds one entry at its first pixel. Values
                ' follow ValMin + k * ValStep, so with the defaults the runs get 0, 39, 78 and so
                ' on.
                If c <> Color.White And foundBM = True Then
                    cnt += 1
                    ' Because cnt restarts at -1, ReDim Preserve resizes arrays left from an
                    ' earlier scan to exactly the runs found in this one.
                    ReDim Preserve Colors(cnt)
                    ReDim Preserve Values(cnt)
                    Colors(cnt) = b2.GetPixel(x3, LineSegScanY)
                    Values(cnt) = ValMin + cnt * ValStep
                    foundBM = False
                ElseIf foundBM = False AndAlso c = Color.White Then
                    foundBM = True
                End If
            Next
            ' If no run is found, both arrays are left Nothing.
            If cnt < 0 Then
                Colors = Nothing
                Values = Nothing
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds an angle theta about the centre CenterX,CenterY with an offset AngleOffset on either
    ''' side.
    ''' </summary>
    Public Class LimitLine
        Public CenterX As Double 'x-location
        Public CenterY As Double 'y-location
        Public theta As Double
        Public IsActive As Boolean 'true if AC mode
        Public AngleOffset As Double 'theta +/- AngleOffset
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Rotates OrigPoint about the centre onto the direction theta + AngleOffset, or theta -
        ''' AngleOffset when isAC is True, keeping its distance; angles are in radians. For centre
        ''' (0, 0), OrigPoint (3, 4), theta 0 and AngleOffset 0, the result is (5, 0).
        ''' </summary>
        Public Function ReturnLimitPoint(ByRef OrigPoint As Point, ByRef isAC As Boolean) As Point
            'this function returns the point on the sector line that is basically on a radial line that is infinite in both directions
            Dim d As Double = Math.Sqrt((OrigPoint.X - Me.CenterX) ^ 2 + (OrigPoint.Y - Me.CenterY) ^ 2)
            ReturnLimitPoint = Nothing
            Dim ReturnPoint As Point
            Dim s As Integer = 1
            If isAC Then s = -1
            ReturnPoint.X = CInt(Me.CenterX + Math.Cos(theta + s * Me.AngleOffset) * d)
            ReturnPoint.Y = CInt(Me.CenterY + (Math.Sin(theta + s * Me.AngleOffset) * d))
            ReturnLimitPoint = ReturnPoint
        End Function

        ''' <summary>
        ''' The short element names must stay in step with the cases in ReadXMLNode.
        ''' </summary>
        Public Sub WriteToXml(ByRef writer As XmlWriter, ByRef S As String)
            'ANY additional parts of the LimitLine object must be written to the file in this sub
            writer.WriteStartElement("LimitLine")
            writer.WriteAttributeString("ID", S)
            writer.WriteElementString("a", CStr(Me.CenterX))
            writer.WriteElementString("b", CStr(Me.CenterY))
            writer.WriteElementString("theta", CStr(Me.theta))
            writer.WriteElementString("ac", CStr(Me.IsActive))
            writer.WriteElementString("d", CStr(Me.AngleOffset))
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Unknown elements are ignored, and fields with no element keep their values. Each text is
        ''' converted implicitly, so text that is not a valid number or boolean throws.
        ''' </summary>
        Public Sub ReadXMLNode(ByRef node As XmlNode)
            If node.HasChildNodes Then
                Dim j As Integer
                Dim list As XmlNodeList = node.ChildNodes
                For j = 0 To node.ChildNodes.Count - 1
                    Select Case node.ChildNodes(j).LocalName
                        Case "a"
                            Me.CenterX = node.ChildNodes(j).InnerText
                        Case "b"
                            Me.CenterY = node.ChildNodes(j).InnerText
                        Case "theta"
                            Me.theta = node.ChildNodes(j).InnerText
                        Case "ac"
                            Me.IsActive = node.ChildNodes(j).InnerText
                        Case "d"
                            Me.AngleOffset = node.ChildNodes(j).InnerText
                    End Select
                Next
            End If
        End Sub
    End Class
End Module
