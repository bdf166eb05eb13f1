' Finds which wall pieces span a given elevation, and holds a wall connection's type and six
' stiffnesses, which can be copied and written to or read from XML. ReadXML accepts the element
' names that WriteToXML writes.
Imports System.Xml


Partial Module WallModel


    Partial Public Class WallSegment2


        ''' <summary>
        ''' Collects the indexes of every stratum whose closed range from Bottom to Top contains
        ''' ElevationN; a leading -1 marks the element's own range. Example: elevation 5, element 0
        ''' to 10, strata (10,6) and (6,0) gives {-1, 1}. A level on a shared boundary matches both
        ''' strata.
        ''' </summary>
        Public Shared Function ListOfElementIndexesAtElevation(ByRef ElevationN As Double, ByRef ListOfStratumMaterials As List(Of WallSegment2), ByRef ElTopElevation As Double, ByRef ElBottomElevation As Double) As List(Of Integer)

            Dim res As New List(Of Integer)

            If ElevationN <= ElTopElevation And ElevationN >= ElBottomElevation Then

                res.Add(-1)

            End If

            For KK = 0 To ListOfStratumMaterials.Count - 1
                If ElevationN <= ListOfStratumMaterials(KK).Top And ElevationN >= ListOfStratumMaterials(KK).Bottom Then
                    res.Add(KK)
                End If
            Next

            Return res

        End Function

    End Class


    Public Class Connection

        Public TYPE As Integer
        Public StiffnessX As Double
        Public StiffnessY As Double
        Public StiffnessZ As Double
        Public KxROT As Double
        Public kyROT As Double
        Public KzROT As Double


        ''' <summary>
        ''' Starts with TYPE 0; the three translational and three rotational stiffnesses take their
        ''' defaults from BinaryResources.
        ''' </summary>
        Public Sub New()

            TYPE = 0
            StiffnessX = BinaryResources.GetDouble(313)
            StiffnessY = BinaryResources.GetDouble(313)
            StiffnessZ = BinaryResources.GetDouble(313)
            KxROT = BinaryResources.GetDouble(9)
            kyROT = BinaryResources.GetDouble(9)
            KzROT = BinaryResources.GetDouble(9)

        End Sub

        ''' <summary>
        ''' All fields are value types, so the copy can be changed without affecting this instance.
        ''' </summary>
        Public Function clone() As Connection

            Dim copy As New Connection

            copy.TYPE = TYPE
            copy.StiffnessX = StiffnessX
            copy.StiffnessY = StiffnessY
            copy.StiffnessZ = StiffnessZ
            copy.KxROT = KxROT
            copy.kyROT = kyROT
            copy.KzROT = KzROT

            Return copy

        End Function


        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "FEM3D_WallConnection")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            ' Numbers become text through Visual Basic's implicit conversion, which follows the
            ' current culture, as CDbl and CInt in ReadXML do.
            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("Kx", StiffnessX)
            w.WriteElementString("Ky", StiffnessY)
            w.WriteElementString("Kz", StiffnessZ)

            w.WriteElementString("KxROT", KxROT)
            w.WriteElementString("KyROT", kyROT)
            w.WriteElementString("KzROT", KzROT)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Unknown child names are skipped, and any stiffness missing from the XML keeps its
        ''' current value, such as the defaults set in New.
        ''' </summary>
        Public Sub ReadXML(ByRef CN As XmlNodeList)

            For Each chid As XmlNode In CN

                Select Case chid.LocalName

                    Case "TYPE"

                        TYPE = CInt(chid.InnerText)

                    Case "Kx"

                        StiffnessX = CDbl(chid.InnerText)

                    Case "Ky"

                        StiffnessY = CDbl(chid.InnerText)

                    Case "Kz"

                        StiffnessZ = CDbl(chid.InnerText)

                    Case "KxROT"

                        KxROT = CDbl(chid.InnerText)

                    Case "KyROT"

                        kyROT = CDbl(chid.InnerText)

                    Case "KzROT"

                        KzROT = CDbl(chid.InnerText)

                End Select
            Next

        End Sub

    End Class


End Module
