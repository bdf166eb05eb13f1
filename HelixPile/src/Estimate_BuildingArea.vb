' Writes a Building and all its parts as one XML element, and writes or reads the small section
' records it contains. WriteToXML first writes the scalar settings as text elements in a fixed
' order. It then writes each multi-dimensional array as its upper bounds followed by flattened
' entries, and each one-dimensional array (beams, walls) as an upper bound plus a list.
' Sub-objects serialize themselves into the same writer. WriteSectionToXML and ReadSectionToXML
' share the five tag names A, bx, by, r and IsCircular, so changing a tag in one requires the same
' change in the other.
Partial Module BuildingModel
Partial Public Class Building

    'INPUT FROM STRUCTURAL ARCHETYPE BUILDER
    'walls:

    ''' <summary>
    ''' Saves this instance of Building to XML.
    ''' </summary>
    ''' <param name="w">Reference to the XmlWriter that will save into XML.</param>
    ''' <param name="GENNAME">Reference to the GENNAME of the element node.</param>
    ''' <param name="ID">Reference to the ID of the element node.</param>
    Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        ' Every element written below nests inside this one, which stays open until the final
        ' WriteEndElement, so returning early would leave the document unbalanced.
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("ARRAYNUM", ID)
        w.WriteElementString("Name", Name)
        w.WriteElementString("BuildingType", CStr(BuildingType))
        w.WriteElementString("ShowName", CStr(ShowName))
        w.WriteElementString("ShortVersion", CStr(ShortVersion))
        XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "ByRef")
        w.WriteElementString("X0", CStr(X0))
        w.WriteElementString("Y0", CStr(Y0))
        w.WriteElementString("Xwidth", CStr(Xwidth))
        w.WriteElementString("Ywidth", CStr(Ywidth))
        w.WriteElementString("nFloors", CStr(nFloors))
        w.WriteElementString("nBasement", CStr(nBasement))
        ' Several tags differ from their properties (H for Height, Hb for BasementHeight, LL, DL,
        ' FootBx). A reader matches these tag strings, so renaming a property leaves the file
        ' format unchanged but renaming a tag does not.
        w.WriteElementString("H", CStr(Height))
        w.WriteElementString("Hb", CStr(BasementHeight))
        w.WriteElementString("GradeEL", CStr(GradeEL))
        w.WriteElementString("LL", CStr(LiveLoad))
        w.WriteElementString("DL", CStr(DeadLoad))
        w.WriteElementString("DLB", CStr(BasementDeadLoad))
        w.WriteElementString("LLB", CStr(BasementLiveLoad))
        w.WriteElementString("nXcol", CStr(nXcol))
        w.WriteElementString("nYcol", CStr(nYcol))
        w.WriteElementString("FootBx", CStr(FootingWidthX))
        w.WriteElementString("FootBy", CStr(FootBy))
        w.WriteElementString("FootT", CStr(FootT))
        w.WriteElementString("HasGradeBeams", CStr(HasGradeBeams))
        ' cnt is a running entry index shared by the Floors, Columns and Foot blocks, each of
        ' which starts from -1. It is later reused to hold the Beams and Walls upper bounds.
        Dim cnt As Int32 = -1
        If Not Floors Is Nothing Then
            w.WriteStartElement("Floors")
            w.WriteAttributeString("ARRAYNUM", CStr("ByRef"))
            ' Upper bounds rather than lengths are stored, so a 2 by 3 by 1 array writes n0=1,
            ' n1=2, n2=0, and a reader must allocate bound plus one in each dimension.
            Dim n0 As Int32 = Floors.GetUpperBound(0)
            Dim n1 As Int32 = Floors.GetUpperBound(1)
            Dim n2 As Int32 = Floors.GetUpperBound(2)
            w.WriteElementString("n0", CStr(n0))
            w.WriteElementString("n1", CStr(n1))
            w.WriteElementString("n2", CStr(n2))
            For i As Int32 = 0 To n0
                For j As Int32 = 0 To n1
                    For k As Int32 = 0 To n2
                        ' Entries are numbered row-major with k varying fastest, so ARRAYNUM
                        ' equals (i*(n1+1)+j)*(n2+1)+k. For n1=2 and n2=1, cell (0,1,1) gets 3.
                        ' The i, j and k values are also written so each entry can be placed
                        ' without recomputing the index.
                        cnt = cnt + 1
                        w.WriteStartElement("Floor")
                        w.WriteAttributeString("ARRAYNUM", CStr(cnt))
                        w.WriteElementString("i", CStr(i))
                        w.WriteElementString("j", CStr(j))
                        w.WriteElementString("k", CStr(k))
                        ' Every Floors cell is dereferenced without a Nothing check, so the array
                        ' must be fully populated before saving.
                        Floors(i, j, k).WriteToXML(w, "ByRef", cnt)
                        w.WriteEndElement()
                    Next
                Next
            Next
            w.WriteEndElement()
        End If
        w.WriteElementString("FloorT", CStr(FloorT))
        w.WriteElementString("FloorTB", CStr(FloorTB))
        w.WriteElementString("FloorTBase", CStr(FloorTBase))
        ' The column, beam and grade beam sections go through the shared helper under the tags
        ' omq, b and GradeBeam, each with ARRAYNUM "Single".
        WriteSectionToXML(w, "omq", ColumnSection, "Single")
        w.WriteElementString("ColDENS", CStr(ColDENS))
        WriteSectionToXML(w, "b", BeamSection, "Single")
        w.WriteElementString("BeamDENS", CStr(BeamDENS))
        w.WriteElementString("HasBeams", CStr(HasBeams))
        WriteSectionToXML(w, "GradeBeam", GradeBeam, "Single")
        ' Each wall object is optional: when it is Nothing, no element is written at all, so a
        ' reader sees the tag missing rather than empty.
        If Not BasementWall Is Nothing Then BasementWall.WriteToXML(w, "BasementWall", "Single")
        If Not ExteriorWall Is Nothing Then ExteriorWall.WriteToXML(w, "ExteriorWall", "Single")
        If Not InteriorWall Is Nothing Then InteriorWall.WriteToXML(w, "InteriorWall", "Single")
        w.WriteElementString("HasBasementWalls", CStr(HasBasementWalls))
        w.WriteElementString("HasExteriorWalls", CStr(HasExteriorWalls))
        w.WriteElementString("HasInteriorWalls", CStr(HasInteriorWalls))
        w.WriteElementString("ExteriorWallBottom_Continuous", CStr(ExteriorWallBottom_Continuous))
        w.WriteElementString("ExteriorWallTop_Continuous", CStr(ExteriorWallTop_Continuous))
        w.WriteElementString("ExteriorWallLeft_Continuous", CStr(ExteriorWallLeft_Continuous))
        w.WriteElementString("ExteriorWallRight_Continuous", CStr(ExteriorWallRight_Continuous))
        If Not Columns Is Nothing Then
            w.WriteStartElement("Columns")
            w.WriteAttributeString("ARRAYNUM", CStr("ByRef"))

            Dim n0, n1, n2 As Integer
            n0 = Columns.GetUpperBound(0) 'x
            n1 = Columns.GetUpperBound(1) 'y
            n2 = Columns.GetUpperBound(2) 'z
            w.WriteElementString("n0", CStr(n0))
            w.WriteElementString("n1", CStr(n1))
            w.WriteElementString("n2", CStr(n2))
            ' The reset makes Column numbering start at 0 regardless of how many floors were
            ' written.
            cnt = -1
            For i As Int32 = 0 To Columns.GetUpperBound(0)
                For j As Int32 = 0 To Columns.GetUpperBound(1)
                    For k As Int32 = 0 To Columns.GetUpperBound(2)
                        cnt = cnt + 1
                        w.WriteStartElement("Column")
                        w.WriteAttributeString("ARRAYNUM", CStr(cnt))
                        w.WriteElementString("i", CStr(i))
                        w.WriteElementString("j", CStr(j))
                        w.WriteElementString("k", CStr(k))
                        ' As with Floors, every Columns cell is dereferenced without a check.
                        Columns(i, j, k).WriteToXML(w, "ByRef", cnt)
                        w.WriteEndElement()
                    Next
                Next
            Next
            w.WriteEndElement()
        End If
        If Not Foot Is Nothing Then
            w.WriteStartElement("Foot")
            w.WriteAttributeString("ARRAYNUM", CStr("ByRef"))
            Dim n0, n1 As Integer
            n0 = Foot.GetUpperBound(0) 'x
            n1 = Foot.GetUpperBound(1) 'y
            w.WriteElementString("n0", CStr(n0))
            w.WriteElementString("n1", CStr(n1))

            cnt = -1
            For i As Int32 = 0 To Foot.GetUpperBound(0)
                For j As Int32 = 0 To Foot.GetUpperBound(1)
                    ' Foot is treated as sparse, and empty cells are skipped. ARRAYNUM therefore
                    ' counts only the bearings present, while i and j record the real position. If
                    ' Foot(0,0) is Nothing, Foot(0,1) is written with ARRAYNUM 0, i=0 and j=1.
                    If Not Foot(i, j) Is Nothing Then
                        cnt = cnt + 1
                        w.WriteStartElement("Bearing")
                        w.WriteAttributeString("ARRAYNUM", CStr(cnt))
                        w.WriteElementString("i", CStr(i))
                        w.WriteElementString("j", CStr(j))
                        Foot(i, j).WriteXML(w, cnt, "")
                        w.WriteEndElement()
                    End If
                Next
            Next
            w.WriteEndElement()
        End If

        'special array case
        w.WriteStartElement("Beams")
        w.WriteAttributeString("ARRAYNUM", CStr("ByRef"))

        ' Unlike the arrays above, the Beams element is always written. When Beams is Nothing, n0
        ' is -1 and no children follow, which is how a reader can tell there are no beams.
        If Not Beams Is Nothing Then
            cnt = Beams.GetUpperBound(0) 'x
        Else
            cnt = -1
        End If
        w.WriteElementString("n0", CStr(cnt))
        If cnt >= 0 Then
            For i As Int32 = 0 To cnt
                ' In a one-dimensional list the position i serves directly as the entry index, so
                ' no separate counter or coordinates are written.
                Beams(i).WriteToXML(w, "Beam", i)
            Next
        End If
        w.WriteEndElement()


        'SPECIAL ARRAY CASE
        w.WriteStartElement("Walls")
        w.WriteAttributeString("ARRAYNUM", CStr("ByRef"))

        ' Walls follow the same pattern as Beams, with an always-present element and n0 = -1
        ' meaning there are none.
        If Not Walls Is Nothing Then
            cnt = Walls.GetUpperBound(0) 'x
        Else
            cnt = -1
        End If
        w.WriteElementString("n0", CStr(cnt))
        If cnt >= 0 Then
            For i As Int32 = 0 To cnt
                Walls(i).WriteToXML(w, "Wall", i)
            Next
        End If
        w.WriteEndElement()
        w.WriteElementString("DamageAnalysisMode", CStr(DamageAnalysisMode))
        w.WriteElementString("DSindex", CStr(DSindex))

        w.WriteElementString("IncludeReliefLoad", CStr(IncludeReliefLoad))
        w.WriteElementString("THETA", CStr(THETA))


        w.WriteElementString("UseBaseSlab", CStr(UseBaseSlab))
        ' The base slab element is omitted when BaseArea is Nothing, even though UseBaseSlab is
        ' always written just above.
        If Not BaseArea Is Nothing Then
            BaseArea.WriteToXML(w, "BaseArea", "Single")
        End If

        ' This closes the element opened with GENNAME.
        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Writes one section as an element carrying ARRAYNUM=id, containing the five values
    ''' ReadSectionToXML expects. CStr formats numbers using the current culture, so they round-trip
    ''' only when read back under the same culture settings.
    ''' </summary>
    Public Shared Sub WriteSectionToXML(ByRef writer As System.Xml.XmlWriter, ByRef elementName As String, ByRef section As BuildingModel.Section, ByRef id As String)
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString("ARRAYNUM", id)

        writer.WriteElementString("A", CStr(section.Area))
        writer.WriteElementString("bx", CStr(section.CentroidX))
        writer.WriteElementString("by", CStr(section.CentroidY))
        writer.WriteElementString("r", CStr(section.Radius))
        writer.WriteElementString("IsCircular", CStr(section.IsCircular))
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Fills section from the child tags in any order. Unknown tags are ignored, and a missing tag
    ''' leaves its field unchanged. CDbl and CBool throw InvalidCastException on text they cannot
    ''' convert. The ByRef parameter makes the assignments visible to the caller.
    ''' </summary>
    Public Shared Sub ReadSectionToXML(ByRef node As System.Xml.XmlNode, ByRef section As BuildingModel.Section)
        For Each nChild As System.Xml.XmlNode In node.ChildNodes
            Select Case nChild.LocalName
                Case "A"
                    section.Area = CDbl(nChild.InnerText)
                Case "bx"
                    section.CentroidX = CDbl(nChild.InnerText)
                Case "by"
                    section.CentroidY = CDbl(nChild.InnerText)
                Case "r"
                    section.Radius = CDbl(nChild.InnerText)
                Case "IsCircular"
                    section.IsCircular = CBool(nChild.InnerText)
            End Select
        Next
    End Sub
End Class
End Module
