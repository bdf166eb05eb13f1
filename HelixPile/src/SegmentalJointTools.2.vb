Imports System.Xml

Partial Module SegmentalJointTools
    Partial Public Class RingTemplate2

        ''' <summary>
        ''' Writes this segmental lining description to XML
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelRingTemplate")
            ' Element names come from TextDecoder.Decode. ReadXML recognizes an element only when
            ' its LocalName equals the string decoded in one of its Cases, so a change to any name
            ' or key here must still decode to the string that ReadXML expects.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("ID", 63426), ID)
            w.WriteElementString(TextDecoder.Decode("NAME", 58719), NAME)
            w.WriteElementString(TextDecoder.Decode("TAG", 59795), TAG)
            w.WriteElementString(TextDecoder.Decode("L", 62439), CStr(Length))
            w.WriteElementString(TextDecoder.Decode("D", 58483), CStr(Diameter))
            w.WriteElementString(TextDecoder.Decode("T", 58446), CStr(Thickness))
            w.WriteElementString(TextDecoder.Decode("RADIUS_TYPE", 62662), CStr(RADIUS_TYPE))
            w.WriteElementString(TextDecoder.Decode("IsTapered", 62530), CStr(IsTapered))
            w.WriteElementString(TextDecoder.Decode("MinOffsetDeg", 57610), CStr(MinOffsetDeg))
            w.WriteElementString(TextDecoder.Decode("TaperDirectionFromVertical", 57627), CStr(TaperDirectionFromVertical))
            w.WriteElementString(TextDecoder.Decode("MinTurnRadius", 61530), CStr(MinTurnRadius))
            w.WriteElementString(TextDecoder.Decode("NoBolts", 61172), CStr(NoBolts))
            w.WriteElementString(TextDecoder.Decode("SpecifyBolts", 62951), CStr(SpecifyBolts))
            w.WriteElementString(TextDecoder.Decode("MaxGasketDeformation", 61217), CStr(MaxGasketDeformation))
            w.WriteElementString(TextDecoder.Decode("GASKET_TAG", 58272), GASKET_TAG)
            w.WriteElementString(TextDecoder.Decode("BoltAngleDEG", 62746), CStr(BoltAngleDEG))
            ' Segments follow the scalar fields. Each gets its ID from cnt, which starts at -1 and
            ' grows by BinaryResources.GetInt(0) per segment. ReadXML rebuilds SEGS from these
            ' elements in the same order.
            Dim cnt As Integer = -1
            For Each seg In SEGS
                cnt += BinaryResources.GetInt(0)
                seg.WriteXML(w, cnt, TextDecoder.Decode("DeepExRT_G_SegmentalLiningPositioned", 58026))
            Next
            ' The bolt element is written only when MyBolt exists, so a template saved without a
            ' bolt gives ReadXML no Bolt element to pass to MyBolt.
            If Not MyBolt Is Nothing Then
                MyBolt.WriteToXML(w, TextDecoder.Decode("Bolt", 60465), TextDecoder.Decode("Bolt", 60465))
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Reads this segmental lining description from XML
        ''' </summary>
        Public Sub ReadXML(ByRef a As XmlNodeList)
            ' SEGS is replaced with an empty list before the loop, so reading into an existing
            ' template discards its old segments instead of appending to them. Every other field
            ' keeps its value unless a matching element appears.
            SEGS = New List(Of RingSegment)
            For Each xmlnode As XmlNode In a
                Select Case xmlnode.LocalName
                    Case TextDecoder.Decode("NAME", 59078)
                        NAME = xmlnode.InnerText
                    Case TextDecoder.Decode("TAG", 59376)
                        TAG = xmlnode.InnerText
                    Case TextDecoder.Decode("IsTapered", 60256)
                        ' Numeric and Boolean fields take InnerText through implicit conversion.
                        ' Text that does not parse throws and leaves the template partly read.
                        IsTapered = xmlnode.InnerText
                    Case TextDecoder.Decode("RADIUS_TYPE", 58826)
                        RADIUS_TYPE = xmlnode.InnerText
                    Case TextDecoder.Decode("L", 61857)
                        Length = xmlnode.InnerText
                    Case TextDecoder.Decode("D", 61295)
                        Diameter = xmlnode.InnerText
                    Case TextDecoder.Decode("T", 58138)
                        Thickness = xmlnode.InnerText
                    Case TextDecoder.Decode("MinOffsetDeg", 57446)
                        MinOffsetDeg = xmlnode.InnerText
                    Case TextDecoder.Decode("NoBolts", 63170)
                        NoBolts = xmlnode.InnerText
                    Case TextDecoder.Decode("SpecifyBolts", 60277)
                        SpecifyBolts = xmlnode.InnerText
                    Case TextDecoder.Decode("MaxGasketDeformation", 61038)
                        MaxGasketDeformation = xmlnode.InnerText
                    Case TextDecoder.Decode("GASKET_TAG", 63257)
                        GASKET_TAG = xmlnode.InnerText
                    Case TextDecoder.Decode("BoltAngleDEG", 60558)
                        BoltAngleDEG = xmlnode.InnerText
                    Case TextDecoder.Decode("TaperDirectionFromVertical", 63597)
                        TaperDirectionFromVertical = xmlnode.InnerText
                    Case TextDecoder.Decode("DeepExRT_G_SegmentalLiningPositioned", 62904)
                        Dim new_seg As New RingSegment
                        new_seg.ReadXML(xmlnode.ChildNodes)
                        SEGS.Add(new_seg)
                    Case TextDecoder.Decode("MinTurnRadius", 63167)
                        MinTurnRadius = xmlnode.InnerText
                    Case TextDecoder.Decode("Bolt", 63194)
                        ' ReadFromXML is called on the existing MyBolt, so a Bolt element requires
                        ' MyBolt to be non-Nothing before ReadXML runs.
                        MyBolt.ReadFromXML(xmlnode)
                End Select
            Next
            ' A missing NAME element leaves NAME as Nothing, which VB's = treats as equal to "".
            ' Both a missing and an empty name therefore receive the decoded default.
            If NAME = "" Then
                NAME = TextDecoder.Decode("TunnelRing", 62153)
            End If
        End Sub
        ''' <summary>
        ''' Converts the units of this segmental lining description from project to SI
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            ' Thickness uses U.D while Length and Diameter use U.L. DoRound is passed on to the
            ' segments but is not applied to the template's own fields.
            Thickness *= U.D
            Length *= U.L
            Diameter *= U.L
            For Each seg In SEGS
                seg.ModifyUnits(U, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' Offsets all the segments at a given angle
        ''' </summary>
        Public Sub OffsetSegments(ByRef A As Double)
            ' Only THETA changes, not THETA_REF. Because THETA1 and THETA2 subtract and add THETA
            ' divided by GetDouble(11) around THETA_REF, the offset moves both computed ends.
            For Each seg In SEGS
                seg.THETA += A
                ' The two checks run one after the other on the updated value. Above the bound
                ' from GetDouble(719), GetDouble(720) is added. Below GetDouble(8), the value is
                ' replaced by the GetDouble(719) value minus itself.
                If seg.THETA > BinaryResources.GetDouble(719) Then
                    seg.THETA += BinaryResources.GetDouble(720)
                End If
                If seg.THETA < BinaryResources.GetDouble(8) Then
                    seg.THETA = BinaryResources.GetDouble(719) - seg.THETA
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns the tapper amount between the two conic section 
        ''' </summary>
        Public Function ReturnTotalTaper(ByRef PROJ As ProjectInfoHelper.ProjectInfo2) As Double
            ' IsTapered sets the meaning of TaperEndDistance. Case 1 returns it unchanged. Case 2
            ' treats it as an angle in degrees and turns it into a length across Diameter ×
            ' PROJ.Scale. Any value other than 0, 1 or 2 returns 0.
            Select Case Me.IsTapered
                Case 0 ' no taper
                    Return BinaryResources.GetDouble(8)
                Case 1 ' an angle
                    Return TaperEndDistance
                Case 2
                    Return Diameter * PROJ.Scale * Math.Tan(GeometryHelpers.ToRadians(TaperEndDistance)) * BinaryResources.GetDouble(11)
                Case Else
                    Return 0
            End Select
        End Function
        Public Function ReturnRequiredDeviation(ByRef PROJ As ProjectInfoHelper.ProjectInfo2) As Double
            ' GetDouble(11) divides and then multiplies, so for any nonzero value the result is
            ' Diameter × Length × PROJ.Scale ÷ MinTurnRadius, rounded to PROJ.Alignment digits.
            ' For example, 3000, 1200, 1 and 200000 give 18. A MinTurnRadius of 0 yields an
            ' infinite or NaN result rather than an exception.
            Return Math.Round((Diameter / BinaryResources.GetDouble(11) / MinTurnRadius) * Length * PROJ.Scale * BinaryResources.GetDouble(11), PROJ.Alignment)
        End Function


        ''' <summary>
        ''' Returns the first template whose TAG equals the given one. It returns Nothing for a
        ''' Nothing list, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef LS As List(Of RingTemplate2), ByRef TAG As String) As RingTemplate2
            If LS Is Nothing Then Return Nothing
            If LS.Count = 0 Then Return Nothing
            For Each ls1 In LS
                If ls1.TAG = TAG Then Return ls1
            Next
            Return Nothing
        End Function
        Public Shared Function ReturnIndexFromTag(ByRef LS As List(Of RingTemplate2), ByRef TAG As String) As Integer
            If LS Is Nothing Then Return -1
            If LS.Count = 0 Then Return -1
            ' The position counts up from -1 in steps of BinaryResources.GetInt(0), the same
            ' scheme WriteToXML uses for segment IDs. A result of -1 means no match.
            Dim cnt As Integer = -1
            For Each ls1 In LS
                cnt += BinaryResources.GetInt(0)
                If ls1.TAG = TAG Then Return cnt
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Creates a table of the panel arrangement
        ''' </summary>
        ''' <param name="A">Offset angle</param>
        Public Function GenerateArrangementTable(ByRef A As Double, ByRef GF As PanelSet) As String(,)
            ' Rows run along the second dimension: a header row at index 0, a fixed row, then one
            ' row per segment, each step advancing the row index by GetInt(0). The upper bound
            ' adds two GetInt(0) terms to SEGS.Count, and the column count comes from GetInt(15).
            Dim n_rows As Integer = SEGS.Count
            Dim str(BinaryResources.GetInt(15) - 1, n_rows + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
            ' Assigning Nothing to an Integer gives 0, so the header lands in row 0.
            Dim cntr As Integer = Nothing
            str(BinaryResources.GetInt(1), cntr) = TextDecoder.Decode("Sequence No.", 61335)
            str(BinaryResources.GetInt(0), cntr) = TextDecoder.Decode("Sequence No.", 61335)
            str(BinaryResources.GetInt(3), cntr) = TextDecoder.Decode("Start Angle (DEG)", 63229)
            str(BinaryResources.GetInt(2), cntr) = TextDecoder.Decode("End Angle (DEG)", 63434)
            cntr += BinaryResources.GetInt(0)
            str(BinaryResources.GetInt(1), cntr) = TextDecoder.Decode("1", 59051)
            str(BinaryResources.GetInt(0), cntr) = TextDecoder.Decode("1", 61559)
            str(BinaryResources.GetInt(3), cntr) = TextDecoder.Decode("0", 63216)
            str(BinaryResources.GetInt(2), cntr) = TextDecoder.Decode("0", 63216)
            Dim seq_no As Integer = BinaryResources.GetInt(1)
            For Each seg In SEGS
                cntr += BinaryResources.GetInt(0)
                seq_no += BinaryResources.GetInt(0)
                str(BinaryResources.GetInt(1), cntr) = CStr(seq_no)
                ' Any exception from the lookup, such as a SectionIndex outside GF.PANELS or a
                ' Nothing GF, writes the decoded placeholder in the name column instead of
                ' stopping the table.
                Try
                    str(BinaryResources.GetInt(0), cntr) = GF.PANELS(seg.SectionIndex).Name
                Catch ex As Exception
                    str(BinaryResources.GetInt(0), cntr) = TextDecoder.Decode("*Unspecified*", 62956)
                End Try
                ' The angles are THETA1 and THETA2 shifted by the offset A. Unlike OffsetSegments,
                ' this does not change the segments themselves.
                str(BinaryResources.GetInt(3), cntr) = CStr(seg.THETA1 + A)
                str(BinaryResources.GetInt(2), cntr) = CStr(seg.THETA2 + A)
            Next

            Return str
        End Function

    End Class
    Public Class RingSegment
        Public NAME As String
        Public THETA_REF As Double
        Public THETA As Double
        Public TAG As String
        Public IsReversed As Boolean
        ''' <summary>
        ''' Shared by all segments and starting at -1. GetNextTag advances it before building a tag.
        ''' </summary>
        Public Shared NextTagIndex As Integer = -1
        Public Remark As String
        ' POSITIONAL INFO
        ' SOURCE
        Public POS As New SlabReinforcement.SlabPoint
        ' UNIT-VECTOR
        Public DIR As New SlabReinforcement.SlabPoint
        Public SectionTag As String
        ''' <summary>
        ''' GenerateArrangementTable uses this as an index into a PanelSet's PANELS, while
        ''' SectionTag is only stored and serialized here.
        ''' </summary>
        Public SectionIndex As Integer

        ''' <summary>
        ''' Sets the TAG string equal to the current tag index when requested
        ''' </summary>
        Public Sub New(Optional ByVal SET_DEFAULT_TAG As Boolean = False)
            ' With SET_DEFAULT_TAG, the tag is the current NextTagIndex as text. The counter is
            ' not advanced and the decoded prefix that GetNextTag adds is not used, so two
            ' segments built this way in a row share a tag.
            If SET_DEFAULT_TAG = True Then Me.TAG = NextTagIndex
        End Sub
        Public Shared Function GetNextTag() As String
            NextTagIndex += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("SEG_", 58615) & CStr(NextTagIndex)
        End Function

        Public Function THETA1() As Double
            ' THETA1 and THETA2 lie symmetrically around THETA_REF, at THETA divided by
            ' GetDouble(11) on either side.
            Return THETA_REF - THETA / BinaryResources.GetDouble(11)
        End Function
        Public Function THETA2() As Double
            Return THETA_REF + THETA / BinaryResources.GetDouble(11)
        End Function

        ''' <summary>
        ''' Modifies the units of the segment from Project to SI
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            ' Only POS is converted; DIR is not scaled.
            POS.ModifyUnits(U, DoRound)
        End Sub

        ''' <summary>
        ''' Returns a clone of this segment
        ''' </summary>
        Public Function Clone() As RingSegment
            ' POS and DIR are copied through their own Clone methods and the TAG is kept. Remark
            ' is not among the copied fields, so it starts as Nothing in the clone.
            Return New RingSegment With {.NAME = NAME, .THETA_REF = THETA_REF, .THETA = THETA, .TAG = TAG, .IsReversed = IsReversed, .POS = POS.Clone, .DIR = DIR.Clone, .SectionTag = SectionTag, .SectionIndex = SectionIndex}
        End Function
        Public Sub WriteXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalLiningPositioned")
            ' The child names written here and ReadXML's Case names are decoded separately, so
            ' reading back recovers only the fields whose decoded names match. POS and DIR go
            ' through XmlStore's 3D node helpers on both sides.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 60071), ID)
            w.WriteElementString(TextDecoder.Decode("NAME", 63506), NAME)
            w.WriteElementString(TextDecoder.Decode("THETA_REF", 60333), CStr(THETA_REF))
            w.WriteElementString(TextDecoder.Decode("THETA", 61649), CStr(THETA))
            w.WriteElementString(TextDecoder.Decode("TAG", 62323), TAG)
            w.WriteElementString(TextDecoder.Decode("IsReversed", 60444), CStr(IsReversed))
            XmlStore.WriteNode3D(w, POS, TextDecoder.Decode("POS", 61575), TextDecoder.Decode("POS", 61575))
            XmlStore.WriteNode3D(w, DIR, TextDecoder.Decode("DIR", 61490), TextDecoder.Decode("DIR", 61490))
            w.WriteElementString(TextDecoder.Decode("SectionTag", 62591), SectionTag)
            w.WriteElementString(TextDecoder.Decode("SectionIndex", 59636), CStr(SectionIndex))
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef a As XmlNodeList)
            ' Fields absent from the element keep their current values. Numeric and Boolean text
            ' is converted implicitly, so unparsable text throws partway through the read.
            For Each xmlnode As XmlNode In a
                Select Case xmlnode.LocalName
                    Case TextDecoder.Decode("NAME", 62268)
                        NAME = xmlnode.InnerText
                    Case TextDecoder.Decode("THETA_REF", 57748)
                        THETA_REF = xmlnode.InnerText
                    Case TextDecoder.Decode("THETA", 62559)
                        THETA = xmlnode.InnerText
                    Case TextDecoder.Decode("TAG", 62896)
                        TAG = xmlnode.InnerText
                    Case TextDecoder.Decode("IsReversed", 62554)
                        IsReversed = xmlnode.InnerText
                    Case TextDecoder.Decode("POS", 57956)
                        XmlStore.ReadNode3DFromXML(xmlnode, POS)
                    Case TextDecoder.Decode("DIR", 58996)
                        XmlStore.ReadNode3DFromXML(xmlnode, DIR)
                    Case TextDecoder.Decode("SectionTag", 58053)
                        SectionTag = xmlnode.InnerText
                    Case TextDecoder.Decode("SectionIndex", 57880)
                        SectionIndex = xmlnode.InnerText
                End Select
            Next
        End Sub

    End Class

End Module
