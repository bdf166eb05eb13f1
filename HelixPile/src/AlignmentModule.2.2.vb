' Holds one alignment node (a slab point with chainage, station X and a shape code) and handles
' unit conversion, XML persistence and copying for single nodes and lists of them. List helpers
' pass each node to its instance method: ModifyUnitList to ModifyUnits, WriteXMLlist to
' WriteToXML, ReadXMLlist to ReadXML, and CloneList to Clone. WriteToXML writes child elements
' that ReadXML reads back into a fresh node, so both must use the same element names.
Imports HelixPile.ObbeNia

Partial Module AlignmentModule
    Public Class AlignmentPoint

        Public Point As SlabReinforcement.SlabPoint
        Public Chainage As Double
        ''' <summary>
        ''' Shape is left at 0 unless a caller sets it, so nodes made by the first two constructors
        ''' have the ShapeBulge value.
        ''' </summary>
        Public Shape As Integer
        Public Const ShapeBulge As Integer = 0
        Public Const ShapeStraight As Integer = 1
        Public StationX As Double

        Sub New()
            Point = New SlabReinforcement.SlabPoint
        End Sub
        Sub New(ByVal d1 As SlabReinforcement.SlabPoint)
            Point = New SlabReinforcement.SlabPoint
            Point = d1.Clone
        End Sub
        ''' <summary>
        ''' The only constructor that sets Shape; the other constructors leave it at its default.
        ''' </summary>
        Sub New(ByVal d1 As SlabReinforcement.SlabPoint, ByRef s As Integer)
            Point = New SlabReinforcement.SlabPoint
            Point = d1.Clone
            Shape = s
        End Sub


        ''' <summary>
        ''' Nothing for the list, or Nothing entries in it, are skipped, so a partly filled list
        ''' converts without error.
        ''' </summary>
        Shared Sub ModifyUnitList(ByRef AL As List(Of AlignmentPoint), ByRef z As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            If AL Is Nothing = False Then
                For Each AS1 In AL
                    If AS1 Is Nothing = False Then
                        AS1.ModifyUnits(z, DoRound)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Length values are multiplied by u.L and, when DoRound is set, rounded to u.h decimals;
        ''' for example Chainage 12.5 with L = 1000 becomes 12500. Shape is a code and is not
        ''' scaled.
        ''' </summary>
        Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Me.Point.ModifyUnits(u, DoRound)
            Me.Chainage *= u.L
            Me.StationX *= u.L

            If DoRound Then
                Me.Chainage = Math.Round(Me.Chainage, u.h)
                Me.StationX = Math.Round(Me.StationX, u.h)
            End If

        End Sub


        Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef XL As List(Of AlignmentPoint), Optional ByRef GENNAME As String = "AlignmentNodeList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("", "")
            ' Starts at -1 and is incremented before each write, so the first written node gets ID
            ' 0; for [p, Nothing, q] the IDs are 0 and 1.
            Dim i As Integer = -1
            For Each p In XL
                If p Is Nothing = False Then
                    i += 1
                    p.WriteToXML(w, i, "")
                End If
            Next
            w.WriteEndElement()
        End Sub
        Shared Sub ReadXMLlist(ByRef ChildSecInfo As Xml.XmlNodeList, ByRef IndexList As List(Of AlignmentPoint))
            ' Replaces the caller's list rather than appending to it, so any earlier contents are
            ' dropped.
            IndexList = New List(Of AlignmentPoint)
            For Each xNode As Xml.XmlNode In ChildSecInfo
                Dim strName As String = xNode.LocalName

                Select Case strName

                    Case ""
                        Dim Sx As New AlignmentPoint
                        Sx.ReadXML(xNode.ChildNodes)
                        IndexList.Add(Sx)

                End Select

            Next
        End Sub


        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "AlignmentNode")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("", ID)

            w.WriteElementString("", Me.Shape)
            w.WriteElementString("", Me.StationX)
            w.WriteElementString("", Me.Chainage)

            XmlStore.WriteNode3D(w, Me.Point, "", "")

            w.WriteEndElement()
        End Sub

        Sub ReadXML(ByRef ChildSecInfo As Xml.XmlNodeList)
            For Each xNode As Xml.XmlNode In ChildSecInfo
                Dim strName As String = xNode.LocalName

                Select Case strName


                    Case ""
                        Me.Shape = xNode.InnerText


                    Case ""
                        Me.StationX = xNode.InnerText

                    Case ""
                        Me.Chainage = xNode.InnerText


                    Case ""

                        XmlStore.ReadNode3DFromXML(xNode, Me.Point)

                End Select

            Next
        End Sub
        ''' <summary>
        ''' Entries are not checked for Nothing, so a Nothing entry makes pt.Clone throw.
        ''' </summary>
        Shared Function CloneList(ByRef al As List(Of AlignmentPoint)) As List(Of AlignmentPoint)
            If al Is Nothing Then Return Nothing

            Dim out As List(Of AlignmentPoint)
            out = New List(Of AlignmentPoint)
            For Each pt In al
                out.Add(pt.Clone)
            Next
            Return out
        End Function


        Function Clone() As AlignmentPoint

            ' Point is cloned through SlabPoint.Clone and the scalar fields are copied by value.
            Dim oup As New AlignmentPoint With {.Point = Me.Point.Clone, .Shape = Me.Shape, .StationX = Me.StationX, .Chainage = Me.Chainage}

            Return oup

        End Function

    End Class
End Module
