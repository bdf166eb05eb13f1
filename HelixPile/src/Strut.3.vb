Partial Module StrutHelpers

    'https://en.wikipedia.org/wiki/Strut#/media/File:Specifying_a_strut.svg
    'STRUTS
    Partial Public Class Strut
        'NAME
        'STRUTSECTION PROPERTIES

        'UP WALER
        'LOW WALER
        'ACTIVE?


        'AXIAL SPACING

        Public MySupport As SoilReinforcement.Support


        ''' <summary>
        ''' Sets the Support Type's value for unbraced lengths as the max values between the length points
        ''' If a support's length is the max between the these values, then it's the main permTemp, else use custom value
        ''' </summary>
        Public Sub SetSupportUnbracedLengthsForLengthPoints()

            ' With no length points, the support falls back to its non-custom unbraced length.
            If LengthPTS.Count() = 0 Then
                MySupport.UseCustomUnbraced = False
                Exit Sub
            End If

            ' Two breakpoint lists are built, horizontal and vertical, each opened with
            ' GetDouble(8) and closed with Lfree. Points at or beyond Lfree are skipped.
            ' FixityMode 3 braces both directions, 2 only the vertical list and 1 only the
            ' horizontal list, and other modes add nothing.
            Dim ZPLISTH As New List(Of Double)
            Dim ZPLISTV As New List(Of Double)
            ZPLISTH.Add(BinaryResources.GetDouble(8))
            ZPLISTV.Add(BinaryResources.GetDouble(8))


            For i = 0 To LengthPTS.Count - 1
                If LengthPTS(i).Length >= MySupport.Lfree Then Continue For
                Select Case LengthPTS(i).FixityMode
                    Case 3
                        ZPLISTH.Add(LengthPTS(i).Length)
                        ZPLISTV.Add(LengthPTS(i).Length)
                    Case 2
                        ZPLISTV.Add(LengthPTS(i).Length)
                    Case 1
                        ZPLISTH.Add(LengthPTS(i).Length)
                End Select
            Next
            ZPLISTH.Add(MySupport.Lfree)
            ZPLISTV.Add(MySupport.Lfree)

            ' Only the opening and closing entries in both lists means no bracing point lies
            ' inside the free length.
            If ZPLISTH.Count() = 2 And ZPLISTV.Count() = 2 Then
                'Treat it as the max dimension, i have it already set as length free for this support
                MySupport.UseCustomUnbraced = False
            Else
                'Go for custom length
                MySupport.UseCustomUnbraced = True

                ' Takes the largest gap between consecutive breakpoints in list order, so
                ' LengthPTS must be sorted by Length. Breakpoints a, a+2, a+5 and a+9 give 4.
                Dim MaxH As Double = 0
                Dim MaxV As Double = 0
                For jH = 0 To ZPLISTH.Count - 2
                    MaxH = Math.Max(MaxH, ZPLISTH(jH + 1) - ZPLISTH(jH))
                Next

                For jV = 0 To ZPLISTV.Count - 2
                    MaxV = Math.Max(MaxV, ZPLISTV(jV + 1) - ZPLISTV(jV))
                Next
                MySupport.LuH = MaxV
                MySupport.LuV = MaxH
            End If

        End Sub

        ''' <summary>
        ''' Returns the first strut with this tag, or Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef ss As List(Of Strut), ByRef str As String) As Strut
            For Each s In ss
                If s.Tag = str Then Return s
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Zero-based position of the first tag match, or -1.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef ss As List(Of Strut), ByRef str As String) As Integer
            Dim counter As Integer = -1
            For Each s In ss
                counter += 1
                If s.Tag = str Then Return counter
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Matches by Name, so with duplicate names the first one wins.
        ''' </summary>
        Public Shared Function ReturnFromName(ByRef ss As List(Of Strut), ByRef str As String) As Strut
            For Each s In ss
                If s.Name = str Then Return s
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Keeps struts whose first stage 0 end node has Z in the inclusive range zLow to zHi. When
        ''' zLow exceeds zHi nothing is kept.
        ''' </summary>
        Public Shared Function ReturnListWithinElevationLimits(ByRef ss As List(Of Strut), ByRef zHi As Double, ByRef zLow As Double, ByRef Model As CountryLookup.ProjectModel) As List(Of Strut)
            Dim nModel = New List(Of Strut)()

            For i = 0 To ss.Count() - 1
                Dim Str = ss(i)
                ' Resolves the end nodes of each strut in turn. A strut whose nodes cannot be
                ' resolved fails here.
                Dim CT = Str.GetStartEndNodes(0, Model.Nodes, Model.GeneralInfo, Model.Walers, False, Model, False, False)
                If zLow <= CT(0).Z And CT(0).Z <= zHi Then
                    nModel.Add(ss(i))
                End If
            Next
            Return nModel
        End Function

        ''' <summary>
        ''' Writes a wrapper element carrying ID and numbers each strut from 1 as its own ID. A
        ''' Nothing list writes an empty wrapper.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef ss As List(Of Strut))
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 61419), ID)
            Dim counter As Integer
            If ss IsNot Nothing Then
                For Each st In ss
                    counter += 1
                    st.WriteToXML(wn, TextDecoder.Decode("", 61713), counter)
                Next
            End If
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears ss first, then adds one strut for each child element with the expected name.
        ''' Other child names are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef ss As List(Of Strut))
            ss.Clear()
            For Each node As Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 59037)
                        Dim st As New Strut()
                        With st
                            .ReadXML(node.ChildNodes)
                        End With
                        ss.Add(st)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' CopyTo copies through this writer, so a field that is not written here is not carried to
        ''' a copy.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("NAME", Name)
            wn.WriteElementString("SP_Index", SP_Index)
            wn.WriteElementString("StrutSectionType", StrutSectionType)
            wn.WriteElementString("IsConcrete", IsConcrete)
            HydraulicComponent.WriteXMLlist(wn, "CS", TextDecoder.Decode("", 59135), HYDcomponents)
            wn.WriteElementString("N1", StartNodeIndex)
            wn.WriteElementString("UseWaleN1", UseWaleN1)
            wn.WriteElementString("WL1_Index", WL1_Index)
            wn.WriteElementString("OFFset1", OFFset1)
            wn.WriteElementString("N2", EndNodeIndex)
            wn.WriteElementString("UseWaleN2", UseWaleN2)
            wn.WriteElementString("WL2_Index", WL2_Index)
            wn.WriteElementString("OFFset2", OFFset2)
            wn.WriteElementString("UserActive", UserActive)
            XmlStore.WriteBooleanArrayToXM(wn, "ISACTIVE", IsActive, "ST")
            wn.WriteElementString("GenMultiple", GenMultiple)
            wn.WriteElementString("S", Spacing)
            wn.WriteElementString("GENERALTYPE", GENERALTYPE)
            wn.WriteElementString("AngleZ", AngleZ)
            wn.WriteElementString("AngleXY", AngleXY)
            wn.WriteElementString("UseCustomL", UseCustomL)
            wn.WriteElementString("Luser", Luser)
            ' The SUPPORT element appears only when a support exists.
            If MySupport IsNot Nothing Then MySupport.WriteToXML(wn, "SUPPORT", "SUPPORT")
            NodeSupport.Node.WriteToXMLlist(wn, "LengthPoints", TextDecoder.Decode("", 59135), LengthPTS)
            wn.WriteElementString("TAG", Tag)
            wn.WriteElementString("AttachedStartPlateTag", AttachedStartPlateTag)
            wn.WriteElementString("AttachedEndPlateTag", AttachedEndPlateTag)
            wn.WriteElementString("EndConnectionItemTag", EndConnectionItemTag)
            wn.WriteElementString("OffsetFromEnd", OffsetFromEnd)
            wn.WriteElementString("TimeLineActiveState", TimeLineActiveState)
            wn.WriteElementString("StartConnectionItemTag", StartConnectionItemTag)
            wn.WriteElementString("OffsetStartFromEnd", OffsetStartFromEnd)
            wn.WriteElementString("WL1_TAG", WL1_TAG)
            wn.WriteElementString("WL2_TAG", WL2_TAG)
            wn.WriteElementString("ConnectEndItemType", ConnectEndItemType)
            wn.WriteElementString("ConnectStartItemType", ConnectStartItemType)
            wn.WriteElementString("z1", ElevationOne)
            wn.WriteElementString("z2", ElevationTwo)
            SoilReinforcement.SupportStage.WriteXMLlist(wn, "STAGEPROP", StageProperties)
            SupportElements.ElementConnector.WriteListXML(wn, MyConnect, "CONNECTIONS")
            wn.WriteElementString("StartConnectionFixity", StartConnectionFixity)
            wn.WriteElementString("EndConnectionFixity", EndConnectionFixity)
            wn.WriteEndElement()

        End Sub


        ''' <summary>
        ''' Copies this strut's data into target through the strut's own XML writer and reader, so
        ''' the copy holds what a saved project holds. Without CopyTag the target keeps its tag.
        ''' </summary>
        Public Sub CopyTo(ByRef target As Strut, ByVal CopyTag As Boolean)
            ' Saved before ReadXML so the target's tag can be restored when CopyTag is False.
            Dim keptTag As String = target.Tag
            Dim sb As New Text.StringBuilder
            ' Disposing the writer at End Using flushes all output into sb before it is loaded.
            Using wn As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
                Me.WriteToXML(wn, "Strut", "0")
            End Using
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(sb.ToString)
            ' Passes the children of the root element, the same node shape ReadXMLlist hands to
            ' ReadXML.
            target.ReadXML(doc.DocumentElement.ChildNodes)
            If Not CopyTag Then target.Tag = keptTag
        End Sub
    End Class

End Module
