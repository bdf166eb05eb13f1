' Holds a timber cross-section record with its dimensions, material index, grade and allowable
' stresses, and moves lists of these records between memory, a delimited text form and XML. Each
' section derives its area and second moments from depth and breadth, using a depth-only formula
' when SectionType is 0, and combines them with a material array and project settings for weight
' and stiffness. FromString reads fields back in the order ToString writes them, and the list
' readers and writers share a ByRef index that advances through the text. Unit conversion scales
' lengths and area in place, optionally rounding.
Imports System.Xml

Module TimberSectionLibrary
    Public Class TimberSection
        Public Name As String
        ''' <summary>
        ''' A SectionType of 0 switches ReturnIxx, ReturnIyy and RecalculateProperties to formulas
        ''' that use Depth alone.
        ''' </summary>
        Public SectionType As Integer = BinaryResources.GetInt(0)
        Public Area As Double
        Public Depth As Double
        Public Breadth As Double
        ''' <summary>
        ''' Index into the Mats array passed to GetWeight, ReturnEI and ReturnE; a value outside
        ''' that array raises IndexOutOfRangeException there.
        ''' </summary>
        Public TimbMatIndex As Integer
        Public UseCustomAllowableStresses As Boolean
        Public AllowableBendingStress As Double
        Public AllowableCompressionStress As Double
        Public AllowableShearStress As Double
        Public GradeType As Integer = BinaryResources.GetInt(3)
        Public WoodType As Integer
        Public Sub New()


        End Sub
        ''' <summary>
        ''' Area and Name are fixed here from the given values and are not refreshed when Depth or
        ''' Breadth change later, e.g. depth 4 and breadth 6 give area 24 and name "4 x 6", which
        ''' stays after unit conversion.
        ''' </summary>
        Public Sub New(sectionDepth As Double, sectionBreadth As Double)
            Me.Depth = sectionDepth
            Me.Breadth = sectionBreadth
            Area = Depth * Me.Breadth
            Name = "" & Me.Depth & " x " & Me.Breadth
        End Sub
        ''' <summary>
        ''' T2 is replaced by a new object, so the caller's variable ends up on a fresh copy and
        ''' whatever it referred to before is left unchanged.
        ''' </summary>
        Public Sub CopyTo(ByRef T2 As TimberSection)
            T2 = New TimberSection
            T2.Name = Name
            T2.SectionType = SectionType
            T2.Area = Area
            T2.Depth = Depth
            T2.Breadth = Breadth
            T2.TimbMatIndex = TimbMatIndex
            T2.UseCustomAllowableStresses = UseCustomAllowableStresses
            T2.AllowableBendingStress = AllowableBendingStress
            T2.AllowableCompressionStress = AllowableCompressionStress
            T2.AllowableShearStress = AllowableShearStress
            T2.GradeType = GradeType
            T2.WoodType = WoodType
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies each field; since every field is a value type or a string, the
        ''' clones can be edited without affecting the originals.
        ''' </summary>
        Public Shared Function CloneList(ByRef sections As List(Of TimberSection)) As List(Of TimberSection)
            Dim T1 As New List(Of TimberSection)
            For Each T In sections
                T1.Add(T.MemberwiseClone)
            Next

            Return T1
        End Function
        ''' <summary>
        ''' Lengths scale by U.Dx and area by U.CrossSectionArea independently, e.g. depth 100 with
        ''' Dx 0.5 becomes 50; allowable stresses are not converted.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Depth = Depth * U.Dx
            Breadth = Breadth * U.Dx
            Area = Area * U.CrossSectionArea
            If DoRound Then
                ' Lengths round to U.j decimal places and area to U.m.
                Depth = Math.Round(Depth, U.j)
                Breadth = Math.Round(Breadth, U.j)
                Area = Math.Round(Area, U.m)
            End If

        End Sub
        ''' <summary>
        ''' Each section in the list is converted in place; the list itself is not replaced.
        ''' </summary>
        Public Shared Sub ModifyUnits(ByRef T As List(Of TimberSection), ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For Each t1 In T
                t1.ModifyUnits(U, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' An empty Name is changed to a single space on the object itself before output.
        ''' </summary>
        Public Overloads Function ToString(ByRef value As Double, ByRef separator As String) As String
            If Name = "" Then
                Name = " "
            End If
            Dim T As String = Name & TextDecoder.Decode("", 59497)
            ' The field order here must match FromString; it differs from the XML order, which
            ' places grade and wood type after the stresses.
            T = T & SectionType & separator & Area & separator & Me.Depth & separator & Me.Breadth & separator & TimbMatIndex & separator & UseCustomAllowableStresses & separator & GradeType & separator & WoodType & separator & AllowableBendingStress & separator & AllowableCompressionStress & separator & AllowableShearStress & TextDecoder.Decode("", 59497)
            Return T
        End Function
        Public Function ReturnIxx() As Double
            ' The same expression with Depth and Breadth swapped gives ReturnIyy.
            Dim T = Breadth * Math.Pow(Depth, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            If SectionType = 0 Then
                ' This branch ignores Breadth, so for SectionType 0 Ixx and Iyy are equal.
                T = BinaryResources.GetDouble(10) * (Math.Pow(Depth, BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(244))
            End If
            Return T
        End Function
        Public Function ReturnIyy() As Double
            Dim T = Depth * Math.Pow(Breadth, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            If SectionType = 0 Then
                T = BinaryResources.GetDouble(10) * (Math.Pow(Depth, BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(244))
            End If
            Return T
        End Function
        ''' <summary>
        ''' Each read advances ind past its terminator, so ind ends just after this record and the
        ''' caller can continue from there; Name and the last field end at the
        ''' ChrW(BinaryResources.GetInt(24)) character, the rest at separator.
        ''' </summary>
        Public Sub FromString(ByRef text As String, ByRef value As Double, ByRef separator As Char, ByRef ind As Integer)
            Name = UnitConversions.GetTextToCharNew(text, ind, ChrW(BinaryResources.GetInt(24)))
            SectionType = UnitConversions.GetTextToCharNew(text, ind, separator)
            Area = UnitConversions.GetTextToCharNew(text, ind, separator)
            Depth = UnitConversions.GetTextToCharNew(text, ind, separator)
            Me.Breadth = UnitConversions.GetTextToCharNew(text, ind, separator)
            TimbMatIndex = UnitConversions.GetTextToCharNew(text, ind, separator)
            UseCustomAllowableStresses = UnitConversions.GetTextToCharNew(text, ind, separator)
            GradeType = UnitConversions.GetTextToCharNew(text, ind, separator)
            WoodType = UnitConversions.GetTextToCharNew(text, ind, separator)
            AllowableBendingStress = UnitConversions.GetTextToCharNew(text, ind, separator)
            AllowableCompressionStress = UnitConversions.GetTextToCharNew(text, ind, separator)
            AllowableShearStress = UnitConversions.GetTextToCharNew(text, ind, ChrW(BinaryResources.GetInt(24)))
        End Sub
        ''' <summary>
        ''' Only Area is recomputed; after FromString or ReadXML, Area keeps the stored value until
        ''' this is called.
        ''' </summary>
        Public Sub RecalculateProperties()
            If SectionType = 0 Then
                Area = BinaryResources.GetDouble(231) * Math.Pow(Depth, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
            Else
                Area = Depth * Breadth
            End If

        End Sub
        ''' <summary>
        ''' The output is "List(" plus listName, then a count and the records, closed by ")".
        ''' </summary>
        Public Shared Function TimberSectionsToString(ByRef sections As List(Of TimberSection), ByRef value As Double, ByRef separator As Char, ByRef listName As String) As String
            Dim T As String = "List(" & listName & ":"
            ' The count written is sections.Count adjusted by BinaryResources.GetInt(0), and
            ' records are appended only when that count reaches BinaryResources.GetInt(1).
            Dim Cando As Integer = sections.Count - BinaryResources.GetInt(0)
            T = T & Cando & ":"
            If Cando >= BinaryResources.GetInt(1) Then
                For Each T1 In sections
                    T = T & T1.ToString(value, separator)
                Next
            End If
            T = T & ")"
            Return T
        End Function
        Public Shared Sub TimberSectionsFromString(ByRef text As String, ByRef sections As List(Of TimberSection), ByRef value As Double, ByRef separator As Char, ByRef ind As Integer)
            ' The first read discards the leading header field and the second yields the record
            ' count n1.
            UnitConversions.GetTextToCharNew(text, ind, ChrW(BinaryResources.GetInt(24)))
            Dim n1 As Integer = UnitConversions.GetTextToCharNew(text, ind, ChrW(BinaryResources.GetInt(24)))
            ' Existing entries are discarded before parsing, so a failure partway leaves the list
            ' partly filled.
            sections.Clear()
            ' If n1 is below the start bound, no records are read.
            For i = BinaryResources.GetInt(1) To n1
                Dim T As New TimberSection
                T.FromString(text, value, separator, ind)
                sections.Add(T)
            Next
            ' Consumes the trailing field so ind ends past this list.
            UnitConversions.GetTextToCharNew(text, ind, ChrW(BinaryResources.GetInt(24)))
        End Sub
        ''' <summary>
        ''' Builds thirteen sections from pairs of constants, with each non-square pair also added
        ''' with depth and breadth swapped.
        ''' </summary>
        Public Shared Function SetDefaultPostList(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As List(Of TimberSection)
            Dim out As New List(Of TimberSection)
            out.Add(New TimberSection(BinaryResources.GetDouble(15), BinaryResources.GetDouble(15)))
            out.Add(New TimberSection(BinaryResources.GetDouble(15), BinaryResources.GetDouble(92)))
            out.Add(New TimberSection(BinaryResources.GetDouble(92), BinaryResources.GetDouble(15)))
            out.Add(New TimberSection(BinaryResources.GetDouble(92), BinaryResources.GetDouble(92)))
            out.Add(New TimberSection(BinaryResources.GetDouble(92), BinaryResources.GetDouble(93)))
            out.Add(New TimberSection(BinaryResources.GetDouble(93), BinaryResources.GetDouble(92)))
            out.Add(New TimberSection(BinaryResources.GetDouble(93), BinaryResources.GetDouble(93)))
            out.Add(New TimberSection(BinaryResources.GetDouble(93), BinaryResources.GetDouble(85)))
            out.Add(New TimberSection(BinaryResources.GetDouble(85), BinaryResources.GetDouble(93)))
            out.Add(New TimberSection(BinaryResources.GetDouble(85), BinaryResources.GetDouble(85)))
            out.Add(New TimberSection(BinaryResources.GetDouble(85), BinaryResources.GetDouble(95)))
            out.Add(New TimberSection(BinaryResources.GetDouble(95), BinaryResources.GetDouble(85)))
            out.Add(New TimberSection(BinaryResources.GetDouble(95), BinaryResources.GetDouble(95)))
            ' The sizes are defined in unit system BinaryResources.GetInt(0) and converted only
            ' for another system; names keep the unconverted dimensions.
            If projectInfo.UnitSystem <> BinaryResources.GetInt(0) Then
                Dim Conv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), projectInfo.UnitSystem)
                For Each T In out
                    T.ModifyUnits(Conv, BinaryResources.GetInt(0))
                Next
            End If
            Return out
        End Function
        Public Function GetWeight(ByRef Mats() As MaterialRoutines.Material, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ' Area times Span raised to a constant power times the material unit weight.
            Return Area * projectInfo.Span ^ BinaryResources.GetDouble(11) * Mats(TimbMatIndex).UnitWeight
        End Function
        Public Function ReturnEI(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Mats() As MaterialRoutines.Material) As Double
            ' Multiplies by the same Span power that ReturnE divides by.
            Return ReturnIxx() * Mats(TimbMatIndex).ElasticModulus * projectInfo.Ratio * projectInfo.Span ^ BinaryResources.GetDouble(11)
        End Function
        Public Function ReturnE(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Mats() As MaterialRoutines.Material) As Double
            Return Mats(TimbMatIndex).ElasticModulus * projectInfo.Ratio / (projectInfo.Span ^ BinaryResources.GetDouble(11))
        End Function
        ''' <summary>
        ''' Items are added by reference, not copied; an item that is not a TimberSection raises
        ''' InvalidCastException partway, after the list has been cleared.
        ''' </summary>
        Public Shared Sub PassFromObjectToList(ByRef items As List(Of Object), ByRef sections As List(Of TimberSection))
            sections.Clear()
            For Each T In items
                Dim T3 As TimberSection = T
                sections.Add(T3)
            Next
        End Sub
        Public Shared Sub WriteXMLlist(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef n As List(Of TimberSection))
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            ' Each SECTION element gets an ID counting up from -1 in steps of
            ' BinaryResources.GetInt(0).
            Dim JJ As Integer = -1
            For Each T In n
                JJ = JJ + BinaryResources.GetInt(0)
                T.WriteToXML(wn, "SECTION", JJ)
            Next
            wn.WriteEndElement()
        End Sub
        ''' <summary>
        ''' M is expected to be the child nodes of the list element; only SECTION children become
        ''' entries, others are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef M As XmlNodeList, ByRef N As List(Of TimberSection))
            N.Clear()
            For Each T As XmlNode In M
                Select Case T.LocalName
                    Case "SECTION"
                        Dim T1 As New TimberSection
                        T1.ReadXML(T.ChildNodes)
                        N.Add(T1)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Numbers and booleans are turned into text with VB's culture-dependent conversions, and
        ''' ReadXML parses them with CInt, CDbl and CBool, so the two agree when run under the same
        ''' culture settings.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("NAME", Name)
            wn.WriteElementString("SECTION_TYPE", SectionType)
            wn.WriteElementString("AREA", Area)
            wn.WriteElementString("D", Depth)
            wn.WriteElementString("B", Breadth)
            wn.WriteElementString("MAT_INDEX", TimbMatIndex)
            wn.WriteElementString("USE_USER_FACS", UseCustomAllowableStresses)
            wn.WriteElementString("FB", AllowableBendingStress)
            wn.WriteElementString("FC", AllowableCompressionStress)
            wn.WriteElementString("FV", AllowableShearStress)
            wn.WriteElementString("GRADE", GradeType)
            wn.WriteElementString("WOOD_TYPE", WoodType)
            wn.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Elements that are absent leave fields at their current values, unknown ones are ignored,
        ''' and Area is taken as stored rather than recomputed; text that CInt, CDbl or CBool cannot
        ''' convert raises InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each T As XmlNode In nodes
                Select Case T.LocalName
                    Case "NAME"
                        Name = T.InnerText
                    Case "SECTION_TYPE"
                        SectionType = CInt(T.InnerText)
                    Case "AREA"
                        Area = CDbl(T.InnerText)
                    Case "D"
                        Depth = CDbl(T.InnerText)
                    Case "B"
                        Breadth = CDbl(T.InnerText)
                    Case "MAT_INDEX"
                        TimbMatIndex = CInt(T.InnerText)
                    Case "USE_USER_FACS"
                        UseCustomAllowableStresses = CBool(T.InnerText)
                    Case "FB"
                        AllowableBendingStress = CDbl(T.InnerText)
                    Case "FC"
                        AllowableCompressionStress = CDbl(T.InnerText)
                    Case "FV"
                        AllowableShearStress = CDbl(T.InnerText)
                    Case "GRADE"
                        GradeType = CInt(T.InnerText)
                    Case "WOOD_TYPE"
                        WoodType = CInt(T.InnerText)
                End Select
            Next
        End Sub
    End Class

End Module
