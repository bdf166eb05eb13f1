' Defines a segmental tunnel ring template (RingTemplate2) and two placed-ring records
' (TunnelRing2D and TunnelRing), each able to copy itself and to round-trip through XML. Each
' class with a shared TagCounter builds tags by joining a decoded prefix with that counter. The
' list writers emit the counter before the items, and the list readers assign it back when they
' meet it, so tags issued after a load continue from the saved value. Reading matches child
' elements by local name, so element order does not matter and unknown elements are skipped.
Imports System.Xml

Partial Friend Module SegmentalJointTools
    Partial Public Class RingTemplate2
        Public NAME As String = "NoNameTunnelRingTemplate"
        Public TAG As String
        ''' <summary>
        ''' Created empty by the constructor so that CopyBasicTo and other callers can Add to it
        ''' straight away.
        ''' </summary>
        Public SEGS As List(Of RingSegment)
        Public Thickness As Double
        Public Length As Double
        Public IsTapered As Integer
        Public Const KindStandard As Integer = 0
        Public Const KindTapered As Integer = 1
        Public Const KindSpecial As Integer = 2
        Public TaperStartDistance As Double
        Public TaperEndDistance As Double
        Public TaperDirectionFromVertical As Double
        Public Diameter As Double
        Public RADIUS_TYPE As Integer
        ''' <summary>
        ''' Field initializers run on every construction, before the constructor body. Each instance
        ''' therefore starts with these BinaryResources values until Clone, CopyBasicTo or reading
        ''' overwrites them.
        ''' </summary>
        Public MinOffsetDeg As Double = BinaryResources.GetDouble(8)
        Public MinTurnRadius As Double = BinaryResources.GetDouble(3082)
        ''' <summary>
        ''' An Integer is assigned to a Boolean here, so any nonzero value becomes True and zero
        ''' becomes False.
        ''' </summary>
        Public SpecifyBolts As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Each template gets its own bolt object, and copies take MyBolt.Clone, so two templates
        ''' never share one bolt instance through these paths.
        ''' </summary>
        Public MyBolt As New BoltCatalog.SteelBolt
        Public NoBolts As Integer = BinaryResources.GetInt(27)
        Public MaxGasketDeformation As Double = BinaryResources.GetDouble(127)
        Public GASKET_TAG As String = ""
        Public BoltAngleDEG As Double = BinaryResources.GetDouble(195)

        ''' <summary>
        ''' Segment list setup happens whether or not a tag is requested. A tag is drawn from the
        ''' shared counter only when newTag is True.
        ''' </summary>
        Public Sub New(Optional newTag As Boolean = False)
            SEGS = New List(Of RingSegment)
            If newTag Then TAG = GetNextTag()
        End Sub

        ''' <summary>
        ''' Shared by every RingTemplate2 and starting at -1. GetNextTag advances it, and
        ''' ReadXMLlist overwrites it with the saved value.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' The counter is advanced by the BinaryResources step before the prefix is joined with it.
        ''' Every call therefore consumes a value, even when the resulting tag is later discarded.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            TagCounter += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("", 59895) & TagCounter
        End Function
        Public Function Clone(Optional keepTag As Boolean = True, Optional copySegments As Boolean = True) As RingTemplate2
            ' The Integer argument converts to the Boolean newTag. If it is nonzero, the
            ' constructor draws a tag here that the next step replaces, advancing TagCounter as a
            ' side effect.
            Dim b1 As New RingTemplate2(BinaryResources.GetInt(1))

            ' Without keepTag the copy gets a fresh tag from the counter, but it still carries the
            ' same NAME.
            If keepTag Then b1.TAG = TAG Else b1.TAG = GetNextTag()
            b1.NAME = NAME


            ' Geometry, taper, bolt and gasket settings and, optionally, segment clones come from
            ' CopyBasicTo. The bolt and gasket fields are then assigned again below.
            CopyBasicTo(b1, copySegments)
            b1.MyBolt = MyBolt.Clone
            b1.NoBolts = NoBolts
            b1.SpecifyBolts = SpecifyBolts
            b1.MaxGasketDeformation = MaxGasketDeformation
            b1.GASKET_TAG = GASKET_TAG
            b1.BoltAngleDEG = BoltAngleDEG
            Return b1
        End Function
        ''' <summary>
        ''' Copies scalar settings by value and the bolt through Clone. Segments are cloned one by
        ''' one and appended to whatever target.SEGS already holds, so calling this twice on one
        ''' target doubles its segment list.
        ''' </summary>
        Public Sub CopyBasicTo(ByRef target As RingTemplate2, Optional copySegments As Boolean = True)
            target.IsTapered = IsTapered
            target.TaperStartDistance = TaperStartDistance
            target.TaperEndDistance = TaperEndDistance
            target.Length = Length
            target.Diameter = Diameter
            target.Thickness = Thickness
            target.RADIUS_TYPE = RADIUS_TYPE
            target.MinOffsetDeg = MinOffsetDeg
            target.TaperDirectionFromVertical = TaperDirectionFromVertical
            target.MinTurnRadius = MinTurnRadius

            target.MyBolt = MyBolt.Clone()
            target.NoBolts = NoBolts
            target.SpecifyBolts = SpecifyBolts
            target.MaxGasketDeformation = MaxGasketDeformation
            target.GASKET_TAG = GASKET_TAG
            target.BoltAngleDEG = BoltAngleDEG
            ' When copySegments is False, the target's segment list is left exactly as it was.
            If copySegments Then
                For Each p In SEGS
                    target.SEGS.Add(p.Clone())
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes one wrapper element carrying ID as an attribute, then the shared TagCounter, then
        ''' each template. The index starts at -1 and is advanced by the BinaryResources step before
        ''' each template is written.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef templates As List(Of RingTemplate2), ByRef ID As String, Optional ByRef GENNAME As String = "TunnelRingTemplateList")
            w.WriteStartElement(GENNAME)
            Dim i As Integer = -1
            w.WriteAttributeString(TextDecoder.Decode("", 62580), ID)
            ' The Integer counter is converted to text implicitly.
            w.WriteElementString(TextDecoder.Decode("", 57879), TagCounter)
            For Each p In templates
                i += BinaryResources.GetInt(0)
                p.WriteToXML(w, i, TextDecoder.Decode("", 62200))
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Scans sibling nodes, not a subtree. A counter element resets the shared TagCounter, and
        ''' each template element becomes a new instance appended to templates, so existing entries
        ''' are kept. Non-numeric counter text makes the implicit Integer conversion throw
        ''' InvalidCastException.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef templates As List(Of RingTemplate2))
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 62508)
                        TagCounter = node.InnerText
                    Case TextDecoder.Decode("", 58772)
                        ' Constructed with the same Integer-to-Boolean argument as in Clone, so a
                        ' tag may be drawn before ReadXML fills in the stored fields.
                        Dim template As New RingTemplate2(BinaryResources.GetInt(1))
                        template.ReadXML(node.ChildNodes)
                        templates.Add(template)
                End Select
            Next
        End Sub

    End Class


#Region "TemplateUse"

    ''' <summary>
    ''' Holds a label, a point, an angle, an ordinal and a width. It copies itself and reads and
    ''' writes each field as a child XML element.
    ''' </summary>
    Public Class TunnelRing2D
        Public Label As String
        Public POS As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public Angle As Double
        Public Ordinal As Integer
        Public Width As Double = BinaryResources.GetDouble(8)
        Public Function Clone() As TunnelRing2D
            ' POS is cloned so the copy and the original do not share one point object. The other
            ' fields are values or immutable strings.
            Return New TunnelRing2D() With {.Ordinal = Ordinal, .POS = POS.Clone(), .Angle = Angle, .Label = Label, .Width = Width}
        End Function
        ''' <summary>
        ''' Writes each field as a child element inside GENNAME, with ID as an attribute. The point
        ''' goes through XmlStore.WriteNode3D, which is given the same decoded name twice.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "TunnelRing2D")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 62747), ID)
            w.WriteElementString(TextDecoder.Decode("", 63248), Ordinal)
            XmlStore.WriteNode3D(w, POS, TextDecoder.Decode("", 60415), TextDecoder.Decode("", 60415))
            w.WriteElementString(TextDecoder.Decode("", 62689), Angle)
            w.WriteElementString(TextDecoder.Decode("", 58589), Label)
            w.WriteElementString(TextDecoder.Decode("", 57467), Width)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields whose element is absent keep their current values, such as the Width initializer.
        ''' Numeric text is converted implicitly and throws InvalidCastException if it is not
        ''' numeric.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            For Each node As XmlNode In nodes

                Select Case node.LocalName
                    Case TextDecoder.Decode("", 61723)
                        Ordinal = node.InnerText
                    Case TextDecoder.Decode("", 62046)
                        XmlStore.ReadNode3DFromXML(node, POS)
                    Case TextDecoder.Decode("", 63033)
                        Angle = node.InnerText
                    Case TextDecoder.Decode("", 63695)
                        Label = node.InnerText
                    Case TextDecoder.Decode("", 58989)
                        Width = node.InnerText
                End Select
            Next

        End Sub

    End Class

    Public Class TunnelRing

        Public NAME As String

        Public TAG As String
        ''' <summary>
        ''' This counter is separate from RingTemplate2.TagCounter, so ring tags and template tags
        ''' advance independently.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        Public STATION_POS As Double


        Public POS As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public DIR As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public DIR_EXIT As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public Normal As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public Offset As Double

        ''' <summary>
        ''' A ring refers to its template by both tag and index. Both are copied and serialized, and
        ''' nothing here checks that they agree.
        ''' </summary>
        Public TemplateTag As String
        Public TemplateIndex As Integer


        Public TUNNEL_OWNER_TAG As String
        Public TUNNEL_SEG_TAG As String

        Public StartRingTag As String
        Public StartRingIndex As Integer
        Public EndRingTag As String
        ''' <summary>
        ''' Stored as text, unlike StartRingIndex, so it passes through Clone and XML with no
        ''' numeric conversion.
        ''' </summary>
        Public EndRingIndex As String
        Public Shared Function GetNextTag() As String
            TagCounter += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("", 63469) & TagCounter
        End Function
        ''' <summary>
        ''' Copies the name, the tags, the template and start/end references and the station. POS
        ''' and DIR are copied as new point objects via Clone.
        ''' </summary>
        Public Function Clone(Optional keepTag As Boolean = True) As TunnelRing
            Dim copy As New TunnelRing
            If keepTag Then copy.TAG = TAG Else copy.TAG = GetNextTag()
            copy.NAME = NAME
            copy.DIR = DIR.Clone()
            copy.POS = POS.Clone()
            copy.EndRingIndex = EndRingIndex
            copy.EndRingTag = EndRingTag
            copy.STATION_POS = STATION_POS
            copy.StartRingIndex = StartRingIndex
            copy.StartRingTag = StartRingTag
            copy.TUNNEL_OWNER_TAG = TUNNEL_OWNER_TAG
            copy.TUNNEL_SEG_TAG = TUNNEL_SEG_TAG
            copy.TemplateTag = TemplateTag
            copy.TemplateIndex = TemplateIndex
            Return copy
        End Function

        Public Sub New()
        End Sub

        Public Sub New(Optional newTag As Boolean = False)
            If newTag Then TAG = GetNextTag()
        End Sub
        ''' <summary>
        ''' Uses the same layout as RingTemplate2.WriteXMLlist: an ID attribute, the counter first,
        ''' then each ring with a running index starting at -1.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef rings As List(Of TunnelRing), ByRef ID As String, Optional ByRef GENNAME As String = "TunnelRingList")
            w.WriteStartElement(GENNAME)
            Dim q As Integer = -1
            w.WriteAttributeString(TextDecoder.Decode("", 58074), ID)
            w.WriteElementString(TextDecoder.Decode("", 61585), TunnelRing.TagCounter)
            For Each p In rings
                q += BinaryResources.GetInt(0)
                p.WriteToXML(w, q, TextDecoder.Decode("", 61680))
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' New rings use the parameterless constructor, so no tag is drawn from the counter. Each
        ''' ring's TAG comes only from its stored element.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef rings As List(Of TunnelRing))

            For Each RING As XmlNode In nodes
                Select Case RING.LocalName
                    Case TextDecoder.Decode("", 60064)
                        TagCounter = RING.InnerText
                    Case TextDecoder.Decode("", 57990)
                        ' Rings are appended, so any rings already in the list are kept ahead of
                        ' the loaded ones.
                        Dim newRing As New TunnelRing
                        newRing.ReadXML(RING.ChildNodes)
                        rings.Add(newRing)
                End Select

            Next
        End Sub
        ''' <summary>
        ''' Element order here is free to change, because ReadXML selects by local name rather than
        ''' by position.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelRing")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 60908), ID)
            w.WriteElementString(TextDecoder.Decode("", 62225), NAME)
            w.WriteElementString(TextDecoder.Decode("", 63344), TAG)
            w.WriteElementString(TextDecoder.Decode("", 60780), Offset)
            w.WriteElementString(TextDecoder.Decode("", 61374), TemplateTag)
            w.WriteElementString(TextDecoder.Decode("", 58604), TemplateIndex)

            w.WriteElementString(TextDecoder.Decode("", 59220), EndRingIndex)
            w.WriteElementString(TextDecoder.Decode("", 62054), EndRingTag)
            w.WriteElementString(TextDecoder.Decode("", 60448), STATION_POS)
            w.WriteElementString(TextDecoder.Decode("", 61214), StartRingIndex)
            w.WriteElementString(TextDecoder.Decode("", 62717), StartRingTag)
            w.WriteElementString(TextDecoder.Decode("", 59283), TUNNEL_OWNER_TAG)
            w.WriteElementString(TextDecoder.Decode("", 61113), TUNNEL_SEG_TAG)
            XmlStore.WriteNode3D(w, POS, TextDecoder.Decode("", 59784), TextDecoder.Decode("", 59784))
            XmlStore.WriteNode3D(w, DIR, TextDecoder.Decode("", 61291), TextDecoder.Decode("", 61291))
            XmlStore.WriteNode3D(w, DIR_EXIT, TextDecoder.Decode("", 62834), TextDecoder.Decode("", 62834))
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Assigns each recognised child element to its field. Integer and Double fields convert
        ''' InnerText implicitly, and the three points are filled in place through
        ''' XmlStore.ReadNode3DFromXML.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            For Each node As XmlNode In nodes

                Select Case node.LocalName

                    Case TextDecoder.Decode("", 59063)
                        NAME = node.InnerText

                    Case TextDecoder.Decode("", 57613)
                        TAG = node.InnerText


                    Case TextDecoder.Decode("", 58260)
                        TemplateTag = node.InnerText
                    Case TextDecoder.Decode("", 59281)
                        TemplateIndex = node.InnerText
                    Case TextDecoder.Decode("", 61417)
                        EndRingIndex = node.InnerText
                    Case TextDecoder.Decode("", 57366)
                        EndRingTag = node.InnerText
                    Case TextDecoder.Decode("", 58052)
                        STATION_POS = node.InnerText
                    Case TextDecoder.Decode("", 59947)
                        StartRingIndex = node.InnerText
                    Case TextDecoder.Decode("", 58961)
                        StartRingTag = node.InnerText
                    Case TextDecoder.Decode("", 61083)
                        TUNNEL_OWNER_TAG = node.InnerText
                    Case TextDecoder.Decode("", 61490)
                        TUNNEL_SEG_TAG = node.InnerText

                    Case TextDecoder.Decode("", 60597)
                        XmlStore.ReadNode3DFromXML(node, POS)
                    Case TextDecoder.Decode("", 61829)
                        XmlStore.ReadNode3DFromXML(node, DIR)
                    Case TextDecoder.Decode("", 63450)
                        XmlStore.ReadNode3DFromXML(node, DIR_EXIT)
                End Select
            Next

        End Sub
    End Class
#End Region

End Module
