''' <summary>
''' Keeps soil profiles as lists of points, each point holding an elevation, an Su value and an OCR,
''' and moves them between memory and XML. Profile owns its Points list and hands per-point copying
''' and XML work to ProfilePoint, so cloning a profile copies every point instead of sharing it. TAG
''' lookups run over lists of Profile. The elevation query expects Points ordered from highest to
''' lowest elevation, which is the order Sort produces. On write, each profile element nests its
''' point list; on read, both lists are rebuilt from scratch.
''' </summary>
Module ProfileStore

    ''' <summary>
    ''' Points belongs to the profile: Clone copies it point by point, Sort refills it with clones,
    ''' and ReadXML replaces it with a freshly read list.
    ''' </summary>
    Public Class Profile

        Public SoilIndex As Integer

        Public Name As String
        Public Points As List(Of ProfilePoint)
        Public TAG As String
        ''' <summary>
        ''' Shared by every Profile in the process. Only the Boolean constructor advances it, by a
        ''' step read from BinaryResources, and the tag it builds embeds the value reached after
        ''' that step.
        ''' </summary>
        Public Shared ProfileCounter As Integer
        ''' <summary>
        ''' Counter-free constructor: TAG stays Nothing and ProfileCounter is untouched, which is
        ''' why Clone and ReadXMLlist use it. Clone then copies TAG from its source.
        ''' </summary>
        Public Sub New()
            SoilIndex = BinaryResources.GetInt(1)
            Points = New List(Of ProfilePoint)
        End Sub

        Public Sub New(ByVal createTag As Boolean)
            'Serves for generating an unique tag
            SoilIndex = BinaryResources.GetInt(1)
            Points = New List(Of ProfilePoint)
            ProfileCounter += BinaryResources.GetInt(0)
            ' The counter advances even when createTag is False, so a profile made without a tag
            ' still uses up a counter value. TAG is the decoded prefix followed by the counter in
            ' decimal.
            If createTag Then TAG = TextDecoder.Decode("", 58963) & ProfileCounter
        End Sub


        ''' <summary>
        ''' Deep copy through Clone on each element, so edits to the copy's points never reach the
        ''' source. A Nothing list yields Nothing, an empty list yields an empty list, and the
        ''' caller's list reference is never replaced.
        ''' </summary>
        Public Shared Function CloneList(ByRef list As List(Of Profile)) As List(Of Profile)

            Dim ClonedProfiles As List(Of Profile)

            If list Is Nothing Then
                Return Nothing
            Else
                ClonedProfiles = New List(Of Profile)
                For Each P As Profile In list
                    ClonedProfiles.Add(P.Clone)
                Next
                Return ClonedProfiles
            End If

        End Function


        ''' <summary>
        ''' TAG is copied, not regenerated, so ReturnFromTag over a cloned list finds each clone
        ''' under the same tag as its original. A profile whose Points is Nothing clones to one
        ''' whose Points is also Nothing.
        ''' </summary>
        Public Function Clone() As Profile

            Dim ClonedSoil As New Profile
            With ClonedSoil

                .SoilIndex = SoilIndex
                .Name = Name
                .Points = ProfilePoint.CloneList(Points)
                .TAG = TAG

            End With
            Return ClonedSoil


        End Function

        ''' <summary>
        ''' Adds n to every point's elevation and keeps their order; for example, points at 10 and 4
        ''' with n = -2 end at 8 and 2. Points must not be Nothing, because For Each over Nothing
        ''' throws.
        ''' </summary>
        Public Sub Move(ByRef n As Double)

            For Each item In Points
                item.Elevation += n
            Next


        End Sub
        ''' <summary>
        ''' The wrapper element is written even for a Nothing list, so the output always holds one
        ''' element named ID. Each profile gets a running counter as its ID attribute, advanced by
        ''' the BinaryResources step before each write.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef LIST As List(Of Profile), Optional ByRef ID As String = "SuProfileList")

            w.WriteStartElement(ID)
            w.WriteAttributeString(TextDecoder.Decode("", 60450), TextDecoder.Decode("", 59258))


            Dim i As Integer
            If LIST IsNot Nothing Then
                For Each sto As Profile In LIST
                    i += BinaryResources.GetInt(0)
                    sto.WriteToXML(w, i)


                Next
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Element names come from TextDecoder and ReadXML matches its own decoded names, so both
        ''' sides must change together. The value written for ProfileCounter is the shared counter
        ''' at write time, not anything stored per profile.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 61006))
            w.WriteAttributeString(TextDecoder.Decode("", 58087), ID)
            w.WriteElementString(TextDecoder.Decode("", 63131), Name)
            w.WriteElementString(TextDecoder.Decode("", 61001), SoilIndex)
            w.WriteElementString(TextDecoder.Decode("", 63053), TAG)
            w.WriteElementString(TextDecoder.Decode("", 63450), ProfileCounter)

            ProfilePoint.WriteXMLlist(w, Points, TextDecoder.Decode("", 61157))

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Child elements with unknown names are ignored. SoilIndex takes InnerText through Visual
        ''' Basic's implicit String-to-Integer conversion, which throws on text that is not numeric.
        ''' </summary>
        Public Sub ReadXML(ByRef L As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In L
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57451)
                        Name = node.InnerText

                    Case TextDecoder.Decode("", 60085)
                        SoilIndex = node.InnerText

                    Case TextDecoder.Decode("", 58013)
                        ' ReadXMLlist assigns a new list through its ByRef parameter, so points
                        ' already in Points are discarded, not merged.
                        ProfilePoint.ReadXMLlist(node.ChildNodes, Points)

                End Select

            Next

        End Sub

        ''' <summary>
        ''' LIST is replaced by a new list before any node is read. Even an empty node list
        ''' therefore leaves the caller with an empty list, never Nothing and never the old
        ''' contents.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef L As Xml.XmlNodeList, ByRef LIST As List(Of Profile))

            LIST = New List(Of Profile)

            For Each node As Xml.XmlNode In L
                Select Case node.LocalName

                    Case TextDecoder.Decode("", 62086)
                        Dim S As New Profile
                        S.ReadXML(node.ChildNodes)
                        LIST.Add(S)

                End Select
            Next

        End Sub
        ''' <summary>
        ''' Exchange sort: any later point higher than the one at position i is swapped into i, so
        ''' elevations end up descending. Swaps store clones, so afterwards the list holds new
        ''' ProfilePoint objects, and references held elsewhere to the old points no longer follow
        ''' the list. Lists shorter than a BinaryResources count are left as they are.
        ''' </summary>
        Public Sub Sort()
            'Las ordena desde la mas arriba hasta la mas profunda
            If Points Is Nothing Then Exit Sub
            If Points.Count < BinaryResources.GetInt(3) Then Exit Sub
            Dim i, j As Integer
            For i = BinaryResources.GetInt(1) To Points.Count - BinaryResources.GetInt(3)
                For j = i + BinaryResources.GetInt(0) To Points.Count - BinaryResources.GetInt(0)
                    If Points(j).Elevation > Points(i).Elevation Then
                        Dim c As New ProfilePoint
                        c = Points(j).Clone
                        Points(j) = Points(i).Clone
                        Points(i) = c.Clone
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Rejects an EL above the first point or below the last; that matches the profile's range
        ''' only when Points is descending. Otherwise it returns a new point built by FindValBetween
        ''' from the first adjacent pair that brackets EL. When EL equals an elevation shared by two
        ''' pairs, the earlier pair is used.
        ''' </summary>
        Public Function ReturnValueAtElevation(ByRef EL As Double) As ProfilePoint
            If Points Is Nothing Then Return Nothing
            If Points.Count <= BinaryResources.GetInt(0) Then Return Nothing
            If EL > Points(BinaryResources.GetInt(1)).Elevation Then Return Nothing
            If EL < Points(Points.Count - BinaryResources.GetInt(0)).Elevation Then Return Nothing

            For i As Integer = BinaryResources.GetInt(1) To Points.Count - BinaryResources.GetInt(3)
                If (EL <= Points(i).Elevation) = True And (EL >= Points(i + BinaryResources.GetInt(0)).Elevation) = True Then
                    Dim Resp As New ProfilePoint
                    Resp = ProfilePoint.FindValBetween(Points(i), Points(i + BinaryResources.GetInt(0)), EL)
                    Return Resp
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Returns the first profile whose TAG matches, so with duplicate tags the earliest entry
        ''' wins. Nothing means no match or no list.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef TAG As String, ByRef list As List(Of Profile)) As Profile
            If list Is Nothing Then Return Nothing
            For Each one As Profile In list
                If one.TAG = TAG Then
                    Return one
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns -1 for no match or no list. Otherwise it returns the running counter at the
        ''' matching entry; the counter starts at -1 and grows by the BinaryResources step per
        ''' entry.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef TAG As String, ByRef list As List(Of Profile)) As Integer
            If list Is Nothing Then Return -1
            Dim i As Integer = -1
            For Each one As Profile In list
                i += BinaryResources.GetInt(0)
                If one.TAG = TAG Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Walks the tag list backwards so that RemoveAt never shifts a tag still to be visited.
        ''' Tags whose looked-up index falls below a BinaryResources bound are removed from the
        ''' caller's list in place. The others add their indexes to the result in reverse tag order.
        ''' IndexListTAG must not be Nothing.
        ''' </summary>
        Public Shared Function ReturnIndexListAndClear(ByRef IndexListTAG As List(Of String), ByRef list As List(Of Profile)) As List(Of Integer)
            Dim result As New List(Of Integer)
            If IndexListTAG.Count > BinaryResources.GetInt(1) Then
                For i As Integer = IndexListTAG.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                    Dim IndexList As Integer = ReturnIndexFromTag(IndexListTAG(i), list)
                    If IndexList < BinaryResources.GetInt(1) Then
                        IndexListTAG.RemoveAt(i)
                    Else
                        result.Add(IndexList)
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' All points are scaled before any rounding, so rounding always acts on converted values.
        ''' For example, CohesionCoefficient 2 turns an SuValue of 12.5 into 25 before Math.Round
        ''' receives u.p as its digit count.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)


            For Each X In Points
                X.SuValue *= u.CohesionCoefficient
                X.Elevation *= u.L
            Next

            If DoRound Then
                For Each X In Points
                    X.SuValue = Math.Round(X.SuValue, u.p)
                    X.Elevation = Math.Round(X.Elevation, u.h)
                Next

            End If

        End Sub
        ''' <summary>
        ''' The running maximum starts at 0, so a profile with no points, or with only negative Su
        ''' values, reports 0. Points must not be Nothing.
        ''' </summary>
        Public Function ReturnMaxSu() As Double
            Dim r As Double
            For Each point In Points
                r = Math.Max(point.SuValue, r)
            Next
            Return r
        End Function

    End Class

    Public Class ProfilePoint
        Public Elevation As Double
        Public SuValue As Double
        ''' <summary>
        ''' The default OCR comes from BinaryResources. FindValBetween clamps interpolated OCR to at
        ''' least the same value, so a computed point never drops below the default.
        ''' </summary>
        Public OCR As Double = BinaryResources.GetDouble(9)

        ''' <summary>
        ''' Su and OCR go through the same GeometryHelpers call, with s2's values passed before s1's
        ''' and EL as the position. Elevation is set to EL directly, not computed.
        ''' </summary>
        Public Shared Function FindValBetween(ByRef s1 As ProfilePoint, ByRef s2 As ProfilePoint, ByRef EL As Double) As ProfilePoint
            Dim s As New ProfilePoint
            s.SuValue = GeometryHelpers.Find_VALinBetweenX(EL, s2.Elevation, s2.SuValue, s1.Elevation, s1.SuValue)
            s.OCR = GeometryHelpers.Find_VALinBetweenX(EL, s2.Elevation, s2.OCR, s1.Elevation, s1.OCR)
            s.OCR = Math.Max(BinaryResources.GetDouble(9), s.OCR)
            s.Elevation = EL
            Return s
        End Function

        ''' <summary>
        ''' Field-by-field copy; all three fields are Doubles, so the copy shares no state with its
        ''' source.
        ''' </summary>
        Public Function Clone() As ProfilePoint
            Dim NewPoint As New ProfilePoint
            With NewPoint
                .SuValue = SuValue
                .Elevation = Elevation
                .OCR = OCR
            End With

            Return NewPoint

        End Function
        ''' <summary>
        ''' Same Nothing and empty handling as Profile.CloneList; Profile.Clone uses it for the
        ''' point list.
        ''' </summary>
        Public Shared Function CloneList(ByRef list As List(Of ProfilePoint)) As List(Of ProfilePoint)

            Dim ClonedPoints As List(Of ProfilePoint)

            If list Is Nothing Then
                Return Nothing
            Else
                ClonedPoints = New List(Of ProfilePoint)
                For Each P As ProfilePoint In list
                    ClonedPoints.Add(P.Clone)
                Next
                Return ClonedPoints
            End If

        End Function


        ''' <summary>
        ''' Mirrors Profile.WriteXMLlist: the wrapper element is always written, and each point is
        ''' tagged with a running counter as its ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef LIST As List(Of ProfilePoint), Optional ByRef ID As String = "SuProfilePointList")
            w.WriteStartElement(ID)
            w.WriteAttributeString(TextDecoder.Decode("", 58680), TextDecoder.Decode("", 60208))
            Dim i As Integer
            If LIST IsNot Nothing Then
                For Each sto As ProfilePoint In LIST
                    i += BinaryResources.GetInt(0)
                    sto.WriteToXML(w, i)
                Next
            End If
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' LIST is always replaced by a new list, so existing points are dropped and an empty node
        ''' list gives an empty list.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef L As Xml.XmlNodeList, ByRef LIST As List(Of ProfilePoint))

            LIST = New List(Of ProfilePoint)

            For Each node As Xml.XmlNode In L
                Select Case node.LocalName

                    Case TextDecoder.Decode("", 59632)
                        Dim S As New ProfilePoint
                        S.ReadXML(node.ChildNodes)
                        LIST.Add(S)

                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 60864))
            w.WriteAttributeString(TextDecoder.Decode("", 58822), ID)
            w.WriteElementString(TextDecoder.Decode("", 59839), SuValue)
            w.WriteElementString(TextDecoder.Decode("", 60434), Elevation)
            w.WriteElementString(TextDecoder.Decode("", 62283), OCR)
            w.WriteEndElement()

        End Sub


        ''' <summary>
        ''' Doubles are parsed from InnerText with Visual Basic's culture-sensitive conversion, and
        ''' WriteToXML formats them the same way, so a file reads back correctly under the culture
        ''' it was written in. Unknown elements are ignored, and a missing element leaves that field
        ''' at its default, including the resource OCR.
        ''' </summary>
        Public Sub ReadXML(ByRef L As Xml.XmlNodeList)

            For Each node As Xml.XmlNode In L
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 63223)
                        SuValue = node.InnerText
                    Case TextDecoder.Decode("", 63436)
                        Elevation = node.InnerText
                    Case TextDecoder.Decode("", 58483)
                        OCR = node.InnerText
                End Select

            Next

        End Sub

    End Class

End Module
