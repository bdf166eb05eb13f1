''' <summary>
''' Places raster plan images on a graph by a reference point, a scale and a rotation, draws them,
''' and saves or restores their settings as XML. Each PlanImage ties one image pixel (RefPX, RefPY)
''' to a plan coordinate (RefX, RefY); DrawImage turns that into a GDI+ matrix that rotates, scales
''' and moves the bitmap onto the graph. DrawImages draws each visible image in a list. The XML
''' routines carry settings only; the bitmap is reloaded from ImgName when an entry is read,
''' resolved against the shared RootDirectory for relative entries.
''' </summary>
Friend Module PlanImages
    Public PlanImageList As New List(Of PlanImage)

    Public Class PlanImage
        ' Indentation of the saved image list (one tab a level, as the program's other XML writers)
        Private Const ofcPrjHdl As String = vbTab
        Public Name As String
        ''' <summary>
        ''' Plan coordinate at which the reference pixel is drawn.
        ''' </summary>
        Public RefX As Double
        Public RefY As Double
        ''' <summary>
        ''' Image pixel, counted from the top-left with Y downward, that is pinned to RefX, RefY.
        ''' </summary>
        Public RefPX As Integer
        Public RefPY As Integer
        ''' <summary>
        ''' Plan units per image pixel; zero makes DrawImage draw nothing.
        ''' </summary>
        Public Scale As Double

        ''' <summary>
        ''' Degrees; DrawImage turns the image counter-clockwise on screen by this angle about its
        ''' centre.
        ''' </summary>
        Public Rotation As Double
        Public ImgName As String
        ''' <summary>
        ''' When False, ReadXML looks for the file by its bare name under RootDirectory instead of
        ''' the stored path.
        ''' </summary>
        Public UseAbsoluteFilePath As Boolean = True
        Public IsVisible As Boolean = True
        Public Picture As Bitmap

        ''' <summary>
        ''' Shared by every instance and joined to the file name with no separator added, so it must
        ''' end with one.
        ''' </summary>
        Public Shared RootDirectory As String

        Public Sub New()
        End Sub

        Public Sub New(ByRef inName As String)
            Name = inName
        End Sub

        ''' <summary>
        ''' P2 is replaced with a new instance, so the caller's variable ends up holding the copy
        ''' and whatever object it held before is left untouched.
        ''' </summary>
        Public Sub CopyTo(ByRef P2 As PlanImage)
            P2 = New PlanImage()
            P2.Name = Name

            P2.RefY = RefY
            P2.RefX = RefX
            P2.RefPX = RefPX
            P2.RefPY = RefPY
            P2.Scale = Scale
            P2.Rotation = Rotation
            P2.IsVisible = IsVisible
            P2.ImgName = ImgName
            ' Cloning gives the copy its own bitmap; an entry without a picture is copied as
            ' hidden so drawing skips it.
            If Not Picture Is Nothing Then
                P2.Picture = CType(Picture.Clone, Bitmap)
            Else
                P2.IsVisible = False
            End If
            P2.UseAbsoluteFilePath = UseAbsoluteFilePath
        End Sub

        Public Sub DrawImage(ByRef g As Drawing.Graphics, ByRef DTM As GraphDrawing2.GraphSettings, ByRef d0 As Double, ByRef ox As Integer, ByRef oy As Integer, ByRef im As Bitmap)
            Dim gEcs As Bitmap = im
            If IsNothing(gEcs) Then Exit Sub
            Dim theta As Double = CDbl(Me.Rotation)
            Dim theta2 As Double = Me.Rotation * Math.PI / 180
            Dim Factor As Double = Me.Scale
            ' sx and sy are screen pixels per image pixel: the graph's scale times Scale.
            If Factor <> 0 Then
                Dim sx As Double = DTM.XScale / (1 / Factor)
                Dim sy As Double = DTM.YScale / (1 / Factor)
                Dim MatrixT As New Drawing.Drawing2D.Matrix
                Dim sizXm As Double = gEcs.Width / 2
                Dim sizYm As Double = gEcs.Height / 2
                ' Image centre in plan units, the pixel offset from the reference pixel times
                ' Scale, with Y inverted because image rows grow downward. E.g. width 200, RefPX
                ' 50, Scale 0.5 and RefX 10 give Xcm = 35.
                Dim Xcm As Double = (gEcs.Width / 2 - RefPX) * Scale + RefX
                Dim Ycm As Double = (Me.RefY) - ((gEcs.Height / 2 - RefPY) * Scale)
                ' Screen position of the scaled image's top-left corner: the centre mapped through
                ' the graph, less half the scaled size. Continuing the example with XScale 4, Xmin
                ' 0 and ox 0: sx = 2 and x = 140 − 200 = −60.
                Dim x As Integer = CInt(ox + ((Xcm - DTM.Xmin) * DTM.XScale) - (sx * gEcs.Width / 2))
                Dim y As Integer = CInt(oy + ((DTM.Ymax - Ycm) * DTM.YScale) - (sy * gEcs.Height / 2))
                Dim initial As Drawing.Drawing2D.Matrix = g.Transform
                ' Append order applies these in sequence: rotating about the unscaled centre keeps
                ' that centre fixed, scaling then moves it to half the scaled size, and the
                ' translation lands it on the mapped centre.
                MatrixT.RotateAt(CSng(-Me.Rotation), New Point(CInt(sizXm), CInt(sizYm)), Drawing.Drawing2D.MatrixOrder.Append)
                MatrixT.Scale(CSng(sx), CSng(sy), Drawing.Drawing2D.MatrixOrder.Append)
                MatrixT.Translate(x, y, Drawing.Drawing2D.MatrixOrder.Append)
                ' The previous transform is put back after drawing so later graph drawing is
                ' unaffected.
                g.Transform = MatrixT
                g.DrawImage(gEcs, 0, 0)
                g.Transform = initial
            End If
        End Sub

        Public Shared Sub DrawImages(ByRef ipgrdImages As List(Of PlanImage), ByRef g As Drawing.Graphics, ByRef DTM As GraphDrawing2.GraphSettings, ByRef d0 As Double, ByRef ox As Integer, ByRef oy As Integer)
            For Each isp As PlanImage In ipgrdImages
                ' Hidden entries are skipped; visible ones without a picture return early inside
                ' DrawImage.
                If Not isp.IsVisible Then Continue For
                isp.DrawImage(g, DTM, d0, ox, oy, isp.Picture)
            Next
        End Sub

        Public Shared Function writeToXMLString(ByRef inList As List(Of PlanImage)) As String
            Dim output As New System.Text.StringBuilder()
            Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            ' Tab indentation; on any exception an empty string is returned instead of partial
            ' XML.
            xmlWriterSettings.Indent = True
            xmlWriterSettings.IndentChars = ofcPrjHdl
            xmlWriterSettings.Encoding = New System.Text.UTF8Encoding()
            Try
                Dim w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(output, xmlWriterSettings)
                w.WriteStartElement("TRAINS")
                w.WriteAttributeString("version", "26.1.0.0")

                For Each img As PlanImage In inList
                    img.WriteToXML(w, "Train")
                Next
                w.WriteEndElement()
                w.Flush()
                w.Close()
            Catch ex As System.Exception
                Return ""
            End Try
            Return output.ToString()
        End Function

        Public Shared Function readTrainsXMLString(ByRef inXml As String, ByRef outList As List(Of PlanImage)) As Boolean
            ' The list is cleared before parsing, so on failure it may hold the entries read
            ' before the error; False covers both malformed XML and values ReadXML cannot convert.
            outList.Clear()
            Try
                Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(inXml))
                Dim doc As New Xml.XmlDocument
                doc.Load(reader)
                ' Only a root TRAINS element is searched, and within it only children named Train
                ' are read; other children are ignored.
                Dim list1 = doc.SelectNodes("TRAINS")
                For Each node As Xml.XmlNode In list1
                    Select Case node.LocalName
                        Case "TRAINS"
                            For Each nd As Xml.XmlNode In node.ChildNodes
                                Select Case nd.LocalName
                                    Case "Train"
                                        Dim datSize As New PlanImage()
                                        datSize.ReadXML(nd)
                                        outList.Add(datSize)
                                End Select
                            Next
                    End Select
                Next
                reader.Close()
            Catch ex As System.Exception
                Return False
            End Try
            Return True
        End Function


        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef inme As String, ByRef inList As List(Of PlanImage))
            ' Entries are written in list order under one wrapper element named by inme.
            w.WriteStartElement(inme)
            w.WriteAttributeString("NumEntries", "Uknown")
            Dim count1 As Integer = -1
            For Each ing As PlanImage In inList
                count1 += 1
                ing.WriteToXML(w, count1)
            Next
            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef datNodes As Xml.XmlNodeList, ByRef outList As List(Of PlanImage))
            ' Clears the list, then keeps only nodes named Image, the element WriteToXML emits, in
            ' document order.
            outList.Clear()
            For Each datnode As Xml.XmlNode In datNodes
                Select Case datnode.LocalName

                    Case "Image"
                        Dim pm As New PlanImage()
                        pm.ReadXML(datnode)
                        outList.Add(pm)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Values go through CStr, which follows the current culture, and ReadXML reads them back
        ''' with CDbl, CInt and CBool, so both sides need matching culture settings.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, Optional ByRef ID As String = "PLANIMAGE")
            w.WriteStartElement("Image")
            w.WriteAttributeString("UniqueID", "123456")
            w.WriteElementString("IsVisible", CStr(Me.IsVisible))
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("RefX", CStr(Me.RefX))
            w.WriteElementString("RefY", CStr(Me.RefY))
            w.WriteElementString("RefPX", CStr(Me.RefPX))
            w.WriteElementString("RefPY", CStr(Me.RefPY))
            w.WriteElementString("Scale", CStr(Me.Scale))
            w.WriteElementString("Rotation", CStr(Me.Rotation))
            w.WriteElementString("IsVisible", CStr(Me.IsVisible))
            w.WriteElementString("ImgName", Me.ImgName)
            w.WriteElementString("UseAbsoluteFilePath", CStr(Me.UseAbsoluteFilePath))
            w.WriteEndElement()
        End Sub

        Public Sub WriteImage(ByRef inSavePath As String)
            ' ReadXML later looks for the file at ImgName, or by bare name under RootDirectory, so
            ' the save path must match one of those for the picture to come back.
            If Not Me.Picture Is Nothing Then
                Me.Picture.Save(inSavePath)
            End If
        End Sub

        Public Sub ReadXML(ByRef inNode As Xml.XmlNode)
            ' Elements are matched by name in any order; unknown ones are ignored and missing ones
            ' keep their current values, so IsVisible and UseAbsoluteFilePath stay True on a new
            ' entry. A value that fails conversion throws to the caller.
            For Each nd As Xml.XmlNode In inNode.ChildNodes
                Select Case nd.LocalName
                    Case "Name"
                        Me.Name = nd.InnerText
                    Case "Rotation"
                        Me.Rotation = CDbl(nd.InnerText)
                    Case "IsVisible"
                        Me.IsVisible = CBool(nd.InnerText)
                    Case "RefX"
                        Me.RefX = CDbl(nd.InnerText)
                    Case "RefY"
                        Me.RefY = CDbl(nd.InnerText)
                    Case "RefPX"
                        Me.RefPX = CInt(nd.InnerText)
                    Case "RefPY"
                        Me.RefPY = CInt(nd.InnerText)
                    Case "Scale"
                        Me.Scale = CDbl(nd.InnerText)
                    Case "ImgName"
                        Me.ImgName = nd.InnerText
                    Case "UseAbsoluteFilePath"
                        Me.UseAbsoluteFilePath = CBool(nd.InnerText)
                End Select
            Next
            ' The picture is loaded only after all settings are read, because the path depends on
            ' both ImgName and UseAbsoluteFilePath.
            Dim inFilePath As String = Me.ImgName
            If Not Me.UseAbsoluteFilePath Then
                Dim nc As String = Me.GetShortFileName()
                inFilePath = PlanImage.RootDirectory & nc
            End If
            ' A missing file leaves Picture unset on a new entry, so it stays in the list but
            ' draws nothing.
            If My.Computer.FileSystem.FileExists(inFilePath) Then
                Me.Picture = CType(System.Drawing.Image.FromFile(inFilePath), Bitmap)
            End If
        End Sub

        Public Function GetShortFileName() As String
            ' Takes the part after the last backslash: "plans\site.png" gives "site.png", and a
            ' name with no backslash is returned whole.
            Dim parts As String() = Me.ImgName.Split("\"c)
            If parts Is Nothing Then Return Me.ImgName
            Return parts(parts.GetUpperBound(0))
        End Function

    End Class

End Module
