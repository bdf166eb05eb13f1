' Base type for lining cross-sections, holding a name, a type code, equivalent section properties
' and a graphics object, with overridable hooks that do nothing here so derived sections supply
' saving, drawing, unit conversion and property calculation. The shared helpers serialize a whole
' list: WriteListToXML wraps the linings in one element carrying their count and has each lining
' write itself with a running index, and ReadXMLlist rebuilds the list by picking a derived type
' from each node's local name.
Imports System.Xml

Public Class LiningSection
    Public Sub New()
    End Sub

    Public Sub New(ByRef name As String)
        Me.name = name
    End Sub

    Public name As String = ""
    ''' <summary>
    ''' Stays -1 unless something outside this base class assigns it.
    ''' </summary>
    Public type As Integer = -1


    ''' <summary>
    ''' These equivalent values stay zero until assigned, since the base CalculatePropertieS sets
    ''' nothing.
    ''' </summary>
    Public ElasticModulusEq As Double
    Public InertiaEq As Double
    Public AreaEq As Double
    Public HeightEq As Double
    Public SectionModulusEq As Double

    Public sectionGraphics As New lining2DGraphics()
    Public Overridable Sub save()

    End Sub

    Public Overridable Sub load()

    End Sub


    ''' <summary>
    ''' The base copy returns a new empty instance, so no field values carry over unless a derived
    ''' type overrides it.
    ''' </summary>
    Public Overridable Function copyme()
        Return New LiningSection()
    End Function


    Public Overridable Sub draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics)

    End Sub

    Public Overridable Sub draw2DSectionRib(ByRef illustration As PictureBox, ByRef graphics As Graphics)

    End Sub

    Friend Overridable Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)

    End Sub

    Public Overridable Sub CalculatePropertieS()

    End Sub
    ''' <summary>
    ''' Adds a composite section only to an empty list and leaves a non-empty list unchanged.
    ''' </summary>
    Public Shared Sub CreateDefault(ByRef Linings As List(Of LiningSection))
        If Linings.Count = 0 Then
            Linings.Add(New CompositeLiningSection)
        End If
    End Sub
    Friend Overridable Function getconcreteSection() As SectionModule.ConcreteSection

    End Function
    Friend Overridable Function getSteelSection() As SteelBeamXml.SteelBeamSection

    End Function
    Friend Overridable Function GetCorrugatedSheet() As SectionLibrary.SheetSection

    End Function
    Public Shared Sub WriteListToXML(ByRef w As Xml.XmlWriter, ByRef T As List(Of LiningSection))
        w.WriteStartElement(TextDecoder.Decode("", 59894))
        ' The count covers every list entry, including any whose WriteToXML writes nothing.
        w.WriteAttributeString(TextDecoder.Decode("", 59269), T.Count)
        ' The counter is advanced before each write, so each lining receives a different index in
        ' list order.
        Dim i As Integer = -1
        For Each lining As LiningSection In T
            i += BinaryResources.GetInt(0)
            lining.WriteToXML(w, i)
        Next


        w.WriteEndElement()

    End Sub
    Public Shared Sub ReadXMLlist(ByRef xl As XmlNodeList, ByRef T As List(Of LiningSection))
        ' The list is emptied first, and nodes whose local name matches no case are skipped
        ' without error.
        T.Clear()
        Dim lining As CompositeLiningSection
        Dim linings As LiningRectangularSection
        Dim counts As UserDefinedLining
        Dim loCoatingSection As CorrugatedLining
        For Each x As XmlNode In xl
            Select Case x.LocalName
                Case TextDecoder.Decode("", 61813)
                    lining = New CompositeLiningSection
                    lining.ReadFromXML(x.ChildNodes)
                    T.Add(lining)
                Case TextDecoder.Decode("", 57890)
                    linings = New LiningRectangularSection
                    linings.ReadFromXML(x.ChildNodes)
                    T.Add(linings)
                Case TextDecoder.Decode("", 61976)
                    counts = New UserDefinedLining
                    counts.ReadFromXML(x.ChildNodes)
                    T.Add(counts)
                Case TextDecoder.Decode("", 60652)
                    loCoatingSection = New CorrugatedLining(TextDecoder.Decode("", 58625))
                    loCoatingSection.ReadFromXML(x.ChildNodes)
                    T.Add(loCoatingSection)
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Writes nothing in the base class, so derived types must override it to produce an element.
    ''' </summary>
    Public Overridable Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)

    End Sub
End Class
