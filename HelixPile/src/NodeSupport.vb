''' <summary>
''' Holds a pile support node with its fixity, vertical soil spring, plan position and level
''' indices, and moves it between memory, XML and a delimited text line. Node.WriteToXMLlist wraps a
''' list in one element and writes each node through WriteToXML as an Item, and ReadXMLlist rebuilds
''' the list from Item children through ReadXML, with element names taken from cXMLItem. ToString
''' and FromString use the same field order, and the tag is added only when the version is at least
''' EXPORT_TAG. New and SetTag number tags from the shared CountryLookup.Project3D.AnchorCount
''' counter, which FromString also advances for lines that carry no tag.
''' </summary>
Module NodeSupport
    ''' <summary>
    ''' Liên kết gối tại nút
    ''' </summary>
    Public Class Node
        ''' <summary>
        ''' ID duy nhất
        ''' </summary>
        Public ID As String
        ''' <summary>
        ''' Tag (tên) của nút
        ''' </summary>
        Public TAG As String

        ''' <summary>
        ''' Chiều dài hữu hiệu
        ''' </summary>
        Public Length As Double
        ''' <summary>
        ''' Kiểu liên kết
        ''' </summary>
        Public FixityMode As Integer
        ''' <summary>
        ''' The fixity codes as IsFixedLateral and IsFixedVertical read them: 2 fixes both
        ''' directions, 3 only lateral, 0 only vertical, and 1 neither.
        ''' </summary>
        Public Const VerticalFixed As Integer = 0
        Public Const Free As Integer = 1
        Public Const FullyFixed As Integer = 2
        Public Const LateralFixed As Integer = 3

        ''' <summary>
        ''' Có cho tương tác với đệm đất theo hướng đứng (tính đệm lò xo)
        ''' </summary>
        Public UseVerticalSpringStiffness As Boolean
        ''' <summary>
        ''' Độ cứng hướng đứng của đệm đất (chỉ sử dụng nếu dùng đệm đất)
        ''' </summary>
        Public Kvert As Double

        ''' <summary>
        ''' Tọa độ của nút
        ''' </summary>
        Public POS As New SlabReinforcement.SlabPoint
        ''' <summary>
        ''' Stored, copied and serialized as a plain integer, and nothing in this class checks it
        ''' against VertLevel0 to VertLevel4.
        ''' </summary>
        Public VERT_POS As Integer
        Public Const VertLevel0 As Integer = 0
        Public Const VertLevel1 As Integer = 1
        Public Const VertLevel2 As Integer = 2
        Public Const VertLevel3 As Integer = 3
        Public Const VertLevel4 As Integer = 4

        ''' <summary>
        ''' Like VERT_POS, kept as a raw integer with no range check against HorLevel0 to HorLevel2.
        ''' </summary>
        Public HOR_POS As Integer
        Public Const HorLevel0 As Integer = 0
        Public Const HorLevel1 As Integer = 1
        Public Const HorLevel2 As Integer = 2
        ''' <summary>
        ''' Passing False leaves TAG unset, as ReadXMLlist does, because the tag will come from the
        ''' file instead of the shared counter.
        ''' </summary>
        Public Sub New(ByVal OptSetTag As Boolean)
            ID = ""
            If OptSetTag Then SetTag(CountryLookup.Project3D.AnchorCount)
        End Sub
        ''' <summary>
        ''' Because itag is ByRef, the caller's counter moves on by one, so counter 5 gives this
        ''' node tag "5" and the next node gets "6".
        ''' </summary>
        Public Sub SetTag(ByRef itag As Integer)
            TAG = "" & itag
            itag += 1
        End Sub
        ''' <summary>
        ''' With OptCopyTag False the target keeps its own ID and TAG, so a copy does not duplicate
        ''' the identity of the source.
        ''' </summary>
        Public Sub CopyTo(ByRef s2 As Node, ByRef OptCopyTag As Boolean)
            If OptCopyTag Then
                s2.ID = ID
                s2.TAG = TAG
            End If
            s2.Length = Length

            s2.FixityMode = FixityMode
            s2.UseVerticalSpringStiffness = UseVerticalSpringStiffness
            s2.Kvert = Kvert
            s2.HOR_POS = HOR_POS
            s2.VERT_POS = VERT_POS
            Copy_Node3DC(POS, s2.POS)
        End Sub
        ''' <summary>
        ''' The list element carries ID1 as an attribute, and each node is written as "Item" with
        ''' its zero-based index as that item's ID1, which is the name ReadXMLlist looks for.
        ''' </summary>
        Public Shared Sub WriteToXMLlist(ByRef wn As Xml.XmlWriter, ByRef GenName As String, ByRef ID1 As String, ByRef GenList As List(Of Node))
            wn.WriteStartElement(GenName)
            wn.WriteAttributeString(cXMLItem.EXML_ID_attribute, ID1)
            If Not GenList Is Nothing Then
                Dim i As Integer = -1
                For Each Obj In GenList
                    i += 1
                    Obj.WriteToXML(wn, "Item", i)
                Next
            End If
            wn.WriteEndElement() '' genname
        End Sub
        ''' <summary>
        ''' Any existing contents are discarded first, and child elements not named Item are
        ''' skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef GenList As List(Of Node))
            GenList.Clear()
            For Each xmlItem As Xml.XmlNode In wn
                Select Case xmlItem.LocalName
                    Case cXMLItem.EXML_GenListItem
                        Dim ts As New Node(False)
                        ts.ReadXML(xmlItem.ChildNodes)
                        GenList.Add(ts)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' CStr formats numbers and booleans in the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID1 As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID1", ID1)
            wn.WriteElementString(cXMLItem.EXML_ID, ID)
            wn.WriteElementString(cXMLItem.EXML_TAG, TAG)
            wn.WriteElementString(cXMLItem.EXML_L, CStr(Length))
            wn.WriteElementString(cXMLItem.EXML_FixityMode, CStr(FixityMode))
            wn.WriteElementString(cXMLItem.EXML_UseVerticalSpringStiffness, CStr(UseVerticalSpringStiffness))
            wn.WriteElementString(cXMLItem.EXML_Kvert, CStr(Kvert))
            WriteNode3D(wn, POS, cXMLItem.EXML_POS, cXMLItem.EXML_Node3D)
            wn.WriteElementString(cXMLItem.EXML_VERT_POS, CStr(VERT_POS))
            wn.WriteElementString(cXMLItem.EXML_HOR_POS, CStr(HOR_POS))

            wn.WriteEndElement() '' genname
        End Sub
        ''' <summary>
        ''' Text is converted implicitly to each field's type under the current culture, so a file
        ''' reads back as written only under the same number format. Missing elements leave the
        ''' current values, and unknown ones are ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each xmlItem As Xml.XmlNode In wn
                Select Case xmlItem.LocalName
                    Case cXMLItem.EXML_ID
                        Me.ID = xmlItem.InnerText
                    Case cXMLItem.EXML_TAG
                        TAG = xmlItem.InnerText
                    Case cXMLItem.EXML_L
                        Length = xmlItem.InnerText
                    Case cXMLItem.EXML_FixityMode
                        FixityMode = xmlItem.InnerText
                    Case cXMLItem.EXML_UseVerticalSpringStiffness
                        UseVerticalSpringStiffness = xmlItem.InnerText
                    Case cXMLItem.EXML_Kvert
                        Kvert = xmlItem.InnerText
                    Case cXMLItem.EXML_POS
                        ReadNode3DFromXML(xmlItem, POS)
                    Case cXMLItem.EXML_VERT_POS
                        VERT_POS = xmlItem.InnerText
                    Case cXMLItem.EXML_HOR_POS
                        HOR_POS = xmlItem.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Fields 0 to 9 follow the numbers in the trailing notes, with ID and HOR_POS ended by a
        ''' space and the rest by ss. For example, ss ";" and version 1 give "A
        ''' 2.5;2;False;0;1;2;0;1;0 7 " for ID A, tag 7 and POS (1,2,0).
        ''' </summary>
        Public Overloads Function ToString(ByRef APP_VERSION As Double, ByRef ss As String) As String
            ToString = ID & CNT_SPACE '' 0
            ToString += CStr(Length) & ss '' 1
            ToString += CStr(FixityMode) & ss '' 2
            ToString += CStr(UseVerticalSpringStiffness) & ss '' 3
            ToString += CStr(Kvert) & ss '' 4
            ToString += CStr(POS.X) & ss '' 5
            ToString += CStr(POS.Y) & ss '' 6
            ToString += CStr(POS.Z) & ss '' 7
            ToString += CStr(VERT_POS) & ss '' 8
            ToString += CStr(HOR_POS) & CNT_SPACE '' 9

            If APP_VERSION >= EXPORT_TAG Then
                ToString += TAG & CNT_SPACE '' 10
            End If
        End Function
        ''' <summary>
        ''' Reads the fields in the order ToString writes them, passing the same DataCount cursor
        ''' ByRef to every GetTextToCharNew call. For a version below EXPORT_TAG no tag is present,
        ''' so a new one is drawn from the shared counter.
        ''' </summary>
        Public Sub FromString(ByRef org As String, ByRef DataCount As Integer, ByRef APP_VERSION As Double, ByRef ss As String)

            ID = UnitConversions.GetTextToCharNew(org, DataCount, CNT_SPACE) '' 0
            Length = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 1
            FixityMode = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 2
            UseVerticalSpringStiffness = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 3
            Kvert = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 4

            POS.X = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 5
            POS.Y = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 6
            POS.Z = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 7
            VERT_POS = UnitConversions.GetTextToCharNew(org, DataCount, ss) '' 8
            HOR_POS = UnitConversions.GetTextToCharNew(org, DataCount, CNT_SPACE) '' 9

            If APP_VERSION >= EXPORT_TAG Then
                TAG = UnitConversions.GetTextToCharNew(org, DataCount, CNT_SPACE) '' 10
            Else
                Me.SetTag(CountryLookup.Project3D.AnchorCount)
            End If
        End Sub

        ''' <summary>
        ''' True for FixityMode 2 or 3.
        ''' </summary>
        Public Function IsFixedLateral() As Boolean
            Return (FixityMode = FullyFixed) Or (FixityMode = LateralFixed)
        End Function

        ''' <summary>
        ''' True for FixityMode 2 or 0, so mode 1 is fixed in neither direction.
        ''' </summary>
        Public Function IsFixedVertical() As Boolean
            Return (FixityMode = FullyFixed) Or (FixityMode = VerticalFixed)
        End Function
        Public Sub DrawPlan(ByRef g As Graphics, ByRef Scale As Double, ByRef ex0 As GraphDrawing2.GraphSettings, _
                               ByRef HuongDuongY As Double, ByRef Pen1 As Pen, ByRef BrushRotation As Integer, ByRef X0 As Integer, ByRef Y0 As Integer)
            ' Maps model coordinates to pixels from the view's Xmin and Ymax, and flips Y because
            ' screen Y grows downward. Assigning to Integer rounds the result.
            Dim cx As Integer = X0 + (POS.X - ex0.Xmin) * Scale
            Dim cy As Integer = Y0 + (ex0.Ymax - POS.Y) * Scale
            Dim cr As Double
            If IsFixedLateral() Then
                ' The bar is drawn at right angles to the direction HuongDuongY, and it reaches L
                ' pixels to each side of the node, so BrushRotation 11 gives L 22 and a 44-pixel
                ' line.
                cr = HuongDuongY + Math.PI / 2
                Dim pnt1, pnt2 As PointF
                Dim L As Integer = BrushRotation * 2
                pnt1.X = cx - L * Math.Cos(cr)
                pnt1.Y = cy - L * Math.Sin(cr)
                pnt2.X = cx + L * Math.Cos(cr)
                pnt2.Y = cy + L * Math.Sin(cr)
                g.DrawLine(Pen1, pnt1, pnt2)
            End If
            ' Integer division result is rounded, so BrushRotation 11 gives R 1 and values below 6
            ' give 0.
            Dim R As Integer = BrushRotation / 11
            ' Vertically fixed nodes are filled yellow before the outline, so the outline stays
            ' visible on top.
            If IsFixedVertical() Then g.FillEllipse(Brushes.Yellow, cx - R, cy - R, R, R)
            g.DrawEllipse(Pen1, cx - R, cy - R, R, R)
        End Sub
    End Class

    ''' Separator between the fields that Node.ToString writes and Node.FromString reads.
    Private Const CNT_SPACE As Char = " "c
    ''' File version from which the node's tag is written after its fields.
    Private Const EXPORT_TAG As Double = 1

    ''' <summary>
    ''' Element and attribute names that Node writes to and reads from XML.
    ''' </summary>
    Public Class cXMLItem
        ''' <summary>
        ''' The literal "ID1" in WriteToXML matches this value, so the list element and its items
        ''' carry the same attribute name. "Item" must match the name WriteToXMLlist passes for each
        ''' node.
        ''' </summary>
        Public Const EXML_ID_attribute As String = "ID1"
        Public Const EXML_GenListItem As String = "Item"
        Public Const EXML_ID As String = "ID"
        Public Const EXML_TAG As String = "TAG"
        Public Const EXML_L As String = "L"
        Public Const EXML_FixityMode As String = "FixityMode"
        Public Const EXML_UseVerticalSpringStiffness As String = "UseVerticalSpringStiffness"
        Public Const EXML_Kvert As String = "Kvert"
        Public Const EXML_POS As String = "POS"
        Public Const EXML_Node3D As String = "Node3D"
        Public Const EXML_VERT_POS As String = "VERT_POS"
        Public Const EXML_HOR_POS As String = "HOR_POS"
    End Class
End Module
