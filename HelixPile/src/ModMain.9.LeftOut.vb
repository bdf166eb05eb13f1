' Stores a named pressure envelope as DataPoints whose X is pressure and Y is elevation, and
' returns the pressure at an elevation by interpolating over a reversed copy of the points. XML
' writing and reading and the JSON dictionary all carry the same Name and PT data.
Partial Module ModMain
    Public Class CustomPressureEnvelope


        Public Name As String = "", PT As New List(Of GraphDrawing2.DataPoint)
        Private WallIndex As Integer
        Public Function Y(i As Integer) As Double
            Return PT(i).Y
        End Function

        Public Function P(i As Integer) As Double
            Return PT(i).X
        End Function
        ''' <summary>
        ''' Needs at least two points. It returns 0 when there are fewer, when EL lies above the
        ''' first stored point, or when Find_VALatX reports no match. The points are copied in
        ''' reverse order before the lookup, so index 0 of y1/x1 holds the last stored point.
        ''' </summary>
        Public Function ReturnPressureAtElevation(ByRef EL As Double) As Double
            Dim n As Integer = PT.Count - 1
            Dim P As Double = 0
            If n > 0 Then
                If EL > Y(0) Then Return 0

                Dim y1(n) As Double, x1(n) As Double, ii As Integer = -1
                For j = n To 0 Step -1
                    ii = ii + 1
                    y1(ii) = PT(j).Y
                    x1(ii) = PT(j).X
                Next
                If Find_VALatX(y1, x1, EL, P, 0) Then
                    Return P
                End If


            End If

            Return 0

        End Function
        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so the clone shares the same PT list object with
        ''' the original and changing its points changes both.
        ''' </summary>
        Public Function Clone() As CustomPressureEnvelope

            Dim C As New CustomPressureEnvelope

            Return MyBase.MemberwiseClone

        End Function
        ''' <summary>
        ''' Returns the index of the first envelope whose Name equals nameToMatch, or -1 for a null
        ''' list, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef L As List(Of CustomPressureEnvelope), ByRef nameToMatch As String) As Integer
            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            For i = 0 To L.Count - 1
                If L(i).Name = nameToMatch Then Return i
            Next
            Return -1
        End Function


        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "CustomPressureEnvelope")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            MOD_HelicalPileAnalysisSettings.WriteDpointListToXML(w, PT, "PT", "List")


            w.WriteEndElement()
        End Sub
        Public Sub ReadFromXML(ByRef x As Xml.XmlNodeList)
            ' PT is replaced before reading so points from an earlier load do not remain; Name
            ' keeps its old value if no Name child is present.
            PT = New List(Of GraphDrawing2.DataPoint)

            For Each node As Xml.XmlNode In x
                Select Case node.LocalName
                    Case "Name"
                        Name = node.InnerText
                    Case "PT"
                        MOD_HelicalPileAnalysisSettings.ReadDpointListFromXML(node, PT)
                End Select
            Next

        End Sub
        Public Function ReturnDictionaryJson() As Dictionary(Of String, Object)
            Dim D As New Dictionary(Of String, Object)
            Dim n As New List(Of Dictionary(Of String, Double))
            For Each point As GraphDrawing2.DataPoint In PT
                Dim g As New Dictionary(Of String, Double)
                g("elevation") = point.Y
                g("pressure") = point.X
                n.Add(g)
            Next
            D("points") = n
            D("name") = Name

            Return D
        End Function
    End Class
End Module
