' Saves and restores an Alignment's settings as XML, and picks out which alignments in a list are
' detected. WriteToXML writes one element with an ID attribute and one child element per setting.
' It hands points, stations, vertical profiles, construction sections and two nested settings
' objects to their own writers. ReadXML reads those children back by local name, and ReadXMLlist
' builds one Alignment per matching element and fills it through ReadXML. ListOfDetectedItems does
' not use XML: it sets each alignment's Detection.IsEnabled to match its detection result and
' returns the detected indices.
Imports System.Xml

Partial Module AlignmentModule
Partial Public Class Alignment
    Public TYPE As Integer 'βλ. Νέα μέθοδος για ορισμό striped area 

    Public Const DetectedOne As Integer = 1 'NO CHECK

    Public IsExisting As Boolean
    Public Const DetectedZero As Integer = 0 'NO CHECK
    Public Const ShapeArc As Integer = 1 'NO CHECK
    Public Const FourValue As Integer = 4 'NO CHECK


    Public UseVerticalProfiles As Boolean

    Public GeoSectionTag As String

    Public MAT_TYPE As Integer
    Public DamageProfileTag As String
    Public OperationalProfileTag As String

    Public TunnelConstructionType As Integer 'GetEnumElement (Of TunnelConstructionTypes)()
    Public TunnelPurpose As Integer 'GetEnumElement (Of TunnelPurposes)()

    Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
        ' The ID is written as an attribute straight after the start tag, because XmlWriter only
        ' accepts attributes while the start tag is still open; every later write becomes a child
        ' of this element until WriteEndElement.
        w.WriteStartElement(TextDecoder.Decode("", 61320)) 'start test mark
        w.WriteAttributeString(TextDecoder.Decode("", 58483), ID)

        w.WriteElementString(CoSETS.Name, Name)
        w.WriteElementString(TextDecoder.Decode("", 62198), TAG)

        w.WriteElementString(CoSETS.Multiplier, Multiplier)
        w.WriteElementString(CoSETS.ArcNumber, ArcNumber)

        AlignmentPoint.WriteXMLlist(w, Points, CoSETS.Points)
        Station.WriteXMLlist(w, Stations, CoSETS.Stations)

        ' The colour is stored as a signed ARGB integer so that alpha survives the round trip;
        ' opaque red, for example, is written as -65536 and turned back into a colour by
        ' Color.FromArgb when read.
        w.WriteElementString(CoSETS.[Color], CStr(MyColor.ToArgb))
        w.WriteElementString(CoSETS.IsLocked, IsLocked)
        VerticalAlignments.VerticalAlignment.WriteXMLlist(w, VerticalProfiles, CoSETS.VerticalProfiles)
        ConstructionSection.WriteXMLlist(w, ConstructionSections, CoSETS.ConstructionSections)
        w.WriteElementString(CoSETS.GeoSectionTag, GeoSectionTag)
        w.WriteElementString(CoSETS.IsExisting, IsExisting)
        w.WriteElementString(CoSETS.TYPE, CStr(TYPE))
        w.WriteElementString(CoSETS.ExamineDisplacements, CStr(ExamineDisplacements))
        w.WriteElementString(CoSETS.UTILITY_SUBTYPE, UTILITY_SUBTYPE)
        w.WriteElementString(CoSETS.DiameterDX, CStr(DiameterDX))
        w.WriteElementString(CoSETS.DiameterDXdrilling, CStr(DiameterDXdrilling))
        w.WriteElementString(CoSETS.MAT_TYPE, CStr(MAT_TYPE))
        w.WriteElementString(CoSETS.PercentCondition, CStr(PercentCondition))
        w.WriteElementString(CoSETS.DamageProfileTag, DamageProfileTag)
        w.WriteElementString(CoSETS.SegmentTypLength, SegmentTypLength)
        w.WriteElementString(CoSETS.TunnelConstructionType, TunnelConstructionType)
        w.WriteElementString(CoSETS.TunnelPurpose, CStr(TunnelPurpose))
        w.WriteElementString(CoSETS.OperationalProfileTag, OperationalProfileTag)
        w.WriteElementString(CoSETS.YearsInService, CStr(YearsInService))
        ' Each nested writer is given the same name twice; ReadXML recognises the output by that
        ' SETS.d or SETS.gr key and passes its child nodes back to the matching ReadXML.
        StageManager.WriteToXML(w, SETS.d, SETS.d)
        HYDsettings.WriteToXML(w, SETS.gr, SETS.gr)
        w.WriteElementString(CoSETS.UtilitySectionTag, UtilitySectionTag)

        w.WriteElementString(CoSETS.DiameterBorePipe, CStr(DiameterBorePipe))
        w.WriteElementString(CoSETS.UseVerticalProfiles, CStr(UseVerticalProfiles))

        w.WriteEndElement() 'end test mark
    End Sub
    ''' <summary>
    ''' Children may arrive in any order, and unrecognised names are skipped. A field whose element
    ''' is missing keeps its current value. Text is converted to the field's type by implicit Visual
    ''' Basic conversion, so non-numeric text in a numeric field raises an exception.
    ''' </summary>
    Public Sub ReadXML(ByRef nodes As XmlNodeList)
        For Each xmlN As XmlNode In nodes
            Dim key As String = xmlN.LocalName
            Select Case key
                Case CoSETS.Name : Name = xmlN.InnerText
                Case SETS.TAG : TAG = xmlN.InnerText
                Case CoSETS.Multiplier : Multiplier = xmlN.InnerText
                Case CoSETS.ArcNumber : ArcNumber = xmlN.InnerText
                Case CoSETS.Points : AlignmentPoint.ReadXMLlist(xmlN.ChildNodes, Points)
                Case CoSETS.Stations : Station.ReadXMLlist(xmlN.ChildNodes, Stations)
                Case CoSETS.[Color] : Dim ci As Integer = xmlN.InnerText : MyColor = Color.FromArgb(ci)
                Case CoSETS.IsLocked : IsLocked = xmlN.InnerText
                Case CoSETS.VerticalProfiles : VerticalAlignments.VerticalAlignment.ReadXMLlist(xmlN.ChildNodes, VerticalProfiles)
                Case CoSETS.ConstructionSections : ConstructionSection.ReadXMLlist(xmlN.ChildNodes, ConstructionSections)
                Case CoSETS.GeoSectionTag : GeoSectionTag = xmlN.InnerText
                Case CoSETS.IsExisting : IsExisting = xmlN.InnerText
                Case CoSETS.TYPE : TYPE = xmlN.InnerText
                Case CoSETS.ExamineDisplacements : ExamineDisplacements = xmlN.InnerText
                Case CoSETS.UTILITY_SUBTYPE : UTILITY_SUBTYPE = xmlN.InnerText
                Case CoSETS.DiameterDX : DiameterDX = xmlN.InnerText
                Case CoSETS.DiameterDXdrilling : DiameterDXdrilling = xmlN.InnerText
                Case CoSETS.MAT_TYPE : MAT_TYPE = xmlN.InnerText
                Case CoSETS.PercentCondition : PercentCondition = xmlN.InnerText
                Case CoSETS.DamageProfileTag : DamageProfileTag = xmlN.InnerText
                Case CoSETS.SegmentTypLength : SegmentTypLength = xmlN.InnerText
                Case CoSETS.TunnelConstructionType : TunnelConstructionType = xmlN.InnerText
                Case CoSETS.TunnelPurpose : TunnelPurpose = xmlN.InnerText
                Case CoSETS.OperationalProfileTag : OperationalProfileTag = xmlN.InnerText
                Case CoSETS.YearsInService : YearsInService = xmlN.InnerText
                Case SETS.d : StageManager.ReadXML(xmlN.ChildNodes)
                Case SETS.gr : HYDsettings.ReadXML(xmlN.ChildNodes)
                Case CoSETS.UtilitySectionTag : UtilitySectionTag = xmlN.InnerText
                Case CoSETS.DiameterBorePipe : DiameterBorePipe = xmlN.InnerText
                Case CoSETS.UseVerticalProfiles : UseVerticalProfiles = xmlN.InnerText
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The caller's list is replaced by a new one, even when no child matches, so the result is an
    ''' empty list rather than Nothing, and any earlier contents are dropped.
    ''' </summary>
    Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of Alignment))
        items = New List(Of Alignment)
        For Each xmlN As XmlNode In nodes
            Dim key As String = xmlN.LocalName
            Select Case key
                Case TextDecoder.Decode("", 61994)
                    Dim o As Alignment = New Alignment : o.ReadXML(xmlN.ChildNodes) : items.Add(o)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' iUtility and iRetention are only passed on to Detection.IsDetected, and each alignment's
    ''' IsEnabled flag is overwritten with the result.
    ''' </summary>
    Public Shared Function ListOfDetectedItems(ByRef iUtility As Integer, ByRef iRetention As Integer, ByRef listOfUtilities As List(Of Alignment), ByRef RetentionHasChanged As Boolean) As List(Of Integer)
        ' A missing or empty input list gives Nothing, not an empty list, so callers must check
        ' for Nothing before using the result.
        If listOfUtilities Is Nothing Then Return Nothing
        If listOfUtilities.Count = 0 Then Return Nothing
        Dim O As New List(Of Integer)

        ' For example, with IsEnabled {True, False, False} and detection results {True, True,
        ' False}, the result is {0, 1}, and RetentionHasChanged becomes True because item 1
        ' switches on.
        For i = 0 To listOfUtilities.Count - 1
            If listOfUtilities(i).Detection.IsDetected(iUtility, iRetention) Then
                ' RetentionHasChanged is only ever set to True here, never reset, so the caller
                ' must start it at False. One flag can then collect changes across several calls.
                If Not listOfUtilities(i).Detection.IsEnabled Then RetentionHasChanged = True
                listOfUtilities(i).Detection.IsEnabled = True
                O.Add(i)
            Else
                If listOfUtilities(i).Detection.IsEnabled Then RetentionHasChanged = True
                listOfUtilities(i).Detection.IsEnabled = False
            End If
        Next
        Return O
    End Function
End Class
End Module
