' Manages a tunnel model's staged construction data and its XML form. GenerateRegionsWithActive
' rebuilds the regions from the model's section and copies each old region's active stages onto
' the new region at the same index. The stage methods pass one stage number to the regions,
' trains, line loads, fire options or stage parameters so they stay numbered alike. The writers
' nest as tunnel list, then tunnel, then regions, stage parameters, rings and loads, while the two
' readers build fresh TunnelModel objects from "TunnelInstance" nodes.
Imports System.Xml

Partial Module TunnelData

    Partial Public Class TunnelModel



        Public Sub GenerateRegionsWithActive(ByRef newExCloud As ProjectInfoHelper.ProjectInfo2, ByRef LiningSections As List(Of LiningSection), ByRef ListOfSections As List(Of TunnelSection))
            Dim aOldTunnelInstance As New TunnelModel
            ' The clone is taken before GenerateRegions replaces the regions, so it is the only
            ' source of the old active-stage lists.
            aOldTunnelInstance = Clone(False)

            Dim SectTmp As TunnelSection = TunnelSection.ReturnBasedOnTag(SectionTag, ListOfSections)
            GenerateRegions(SectTmp, newExCloud, LiningSections)

            ' With a matching section tag the loop runs over the old region count, and the Try
            ' swallows any error for an index missing from the new regions.
            If aOldTunnelInstance.SectionTag = SectionTag Then
                For i = 0 To aOldTunnelInstance.Regions.Count - 1
                    Try
                        Dim activeStages As New List(Of Integer)
                        ' Stages go into a fresh list before Clear, so clearing the target cannot
                        ' empty the source even if both were the same list.
                        activeStages.AddRange(aOldTunnelInstance.Regions(i).ListOfActiveStages)
                        Regions(i).ListOfActiveStages.Clear()
                        Regions(i).ListOfActiveStages.AddRange(activeStages)

                    Catch ex As Exception

                    End Try
                Next
            Else
                ' Here the loop runs over the new region count and pairs regions only by position.
                For i = 0 To Regions.Count - 1
                    Dim activeStages As New List(Of Integer)
                    activeStages.AddRange(aOldTunnelInstance.Regions(i).ListOfActiveStages)
                    Regions(i).ListOfActiveStages.Clear()
                    Regions(i).ListOfActiveStages.AddRange(activeStages)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Each region gets the new stage index, while trains and internal line loads are told only
        ''' that a stage was added.
        ''' </summary>
        Public Sub AddStage(ByRef NewStageIndex As Integer)

            For Each aregion In Regions
                aregion.AddStage(NewStageIndex)
            Next

            For Each train In Trains
                train.AddStage()
            Next

            For Each aLoad In InternalLineLoads
                aLoad.AddStage()
            Next

        End Sub

        Public Sub DeleteStage(ByRef StageNo As Integer)

            For Each aregion In Regions
                aregion.DeleteStage(StageNo)
            Next

            Dim i As Integer
            If StageParam.Count > 0 Then
                ' Walks backwards so RemoveAt does not shift an unvisited entry into the slot just
                ' checked.
                For i = StageParam.Count - 1 To 0 Step -1
                    If StageParam(i).StageNumber = StageNo Then
                        StageParam.RemoveAt(i)
                    End If
                Next
            End If

            ' Closes the gap left by the deleted stage: deleting stage 2 turns parameters for
            ' stages 3 and 4 into 2 and 3.
            For Each aParam In StageParam
                If aParam.StageNumber > StageNo Then
                    aParam.StageNumber -= 1
                End If
            Next

            For Each train In Trains
                train.DeleteStage(StageNo)
            Next

            FireOption.DeleteStage(StageNo, FireOptions)

            For Each aLoad In InternalLineLoads
                aLoad.DeleteStage(StageNo)
            Next

        End Sub

        ''' <summary>
        ''' Only fire options and internal line loads are shifted here.
        ''' </summary>
        Public Sub InsertStage(ByRef StageNo As Integer)

            FireOption.InsertStage(StageNo, FireOptions)


            For Each aLoad In InternalLineLoads
                aLoad.InsertStage(StageNo)
            Next

        End Sub

        Public Sub ActivateFullForStage(ByRef StageNo As Integer)
            For Each aregion In Regions
                aregion.ActivateForStage(StageNo)
            Next
        End Sub

        Public Sub ActivateFromStage(ByRef ActivateStage As Integer, ByRef FromStage As Integer)
            For Each aregion In Regions
                aregion.ActivateFromStage(ActivateStage, FromStage)
            Next
        End Sub

        Public Sub DeActivateFromStage(ByRef DeActivateStage As Integer, ByRef FromStage As Integer)
            ' A negative FromStage makes this a no-op.
            If FromStage >= 0 Then
                For Each aregion In Regions
                    aregion.DeactivateFromStage(DeActivateStage, FromStage)
                Next
            End If
        End Sub

        Public Sub DeactivateFullForStage(ByRef StageNo As Integer)
            For Each aregion In Regions
                aregion.DeactivateForStage(StageNo)
            Next
        End Sub

        Public Shared Function writeTunnelsToXMLString(ByRef TunnelInstances As List(Of TunnelModel)) As String
            Dim sb As New System.Text.StringBuilder
            Try

                ' Indentation with empty IndentChars puts each element on its own line with no
                ' leading spaces.
                Dim xmlSettings = New XmlWriterSettings()
                xmlSettings.Indent = True
                xmlSettings.IndentChars = ""
                xmlSettings.Encoding = New System.Text.UTF8Encoding(False)
                Dim w As XmlWriter = XmlWriter.Create(sb, xmlSettings)
                WriteTunnelInstancesToXML(w, TunnelInstances)
                w.Flush()
                w.Close()
                Return sb.ToString()
            Catch
                Return ""
            End Try

        End Function

        Public Shared Function readXMLString(ByRef exstring As String, ByRef r_TunnelInstances As List(Of TunnelModel)) As Boolean

            ' The list is cleared before parsing, so after a failure it may hold instances read
            ' before the error.
            r_TunnelInstances.Clear()

            Try
                Dim xread = XmlReader.Create(New IO.StringReader(exstring))

                Dim doc = New XmlDocument()
                doc.Load(xread)

                ' SelectNodes on the document with a bare name only matches a top-level element of
                ' that name.
                Dim nodeList = doc.SelectNodes("ZalreRel")
                For Each n As XmlNode In nodeList

                    Select Case n.LocalName
                        Case = "Excavation"
                            For Each n2 As XmlNode In n.ChildNodes
                                Select Case n2.LocalName
                                    Case "TunnelInstance"
                                        Dim aTunnelInstance As New TunnelModel
                                        aTunnelInstance.ReadXML(n2.ChildNodes)
                                        r_TunnelInstances.Add(aTunnelInstance)
                                End Select
                            Next

                    End Select

                Next

                xread.Close()

                ' True means no exception was thrown, not that any tunnel was found.
                Return True
            Catch
                Return False
            End Try

        End Function

        Public Shared Sub WriteTunnelInstancesToXML(ByRef w As XmlWriter, ByRef TunnelInstances As List(Of TunnelModel))
            w.WriteStartElement("AllTunnelInstances")
            ' Count is written before the children so a reader can know the number up front, and
            ' each tunnel's ID is its zero-based position in the list.
            w.WriteAttributeString("Count", TunnelInstances.Count)
            Dim i As Integer = -1
            For Each aTunnel In TunnelInstances
                i += 1
                aTunnel.WriteToXML(w, i)
            Next

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Nodes other than "TunnelInstance" are skipped, and the output list is replaced rather
        ''' than appended to.
        ''' </summary>
        Public Shared Sub ReadTunnelInstancesToXML(ByRef Nodes As XmlNodeList, ByRef r_TunnelInstances As List(Of TunnelModel))
            r_TunnelInstances.Clear()

            For Each n As XmlNode In Nodes
                Select Case n.LocalName
                    Case = "TunnelInstance"
                        Dim aTunnelInstance As New TunnelModel
                        aTunnelInstance.ReadXML(n.ChildNodes)
                        r_TunnelInstances.Add(aTunnelInstance)
                End Select
            Next

        End Sub

        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("TunnelInstance")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Tag", Tag)
            ' CenterX is stored under "x" and BaseElevation under "z", so a reader must map these
            ' names back.
            w.WriteElementString("x", CenterX)
            w.WriteElementString("z", BaseElevation)
            w.WriteElementString("WaterBoundaries", CStr(WaterBoundaries))
            w.WriteElementString("Rinter", Rinter)
            w.WriteElementString("SectionTag", SectionTag)

            w.WriteElementString("TBM_PROFILE_TAG", TBM_PROFILE_TAG)
            w.WriteElementString("CalculateCrackWidths", CStr(CalculateCrackWidths))

            Dim k As Integer = -1
            For Each aregion In Regions
                k += 1
                ' Regions get zero-based indices in list order, so reading them back depends on
                ' that order.
                aregion.WriteToXML(w, k)
            Next

            k = -1
            For Each aParam In StageParam
                k += 1
                ' The three stage-parameter lists share one writer and are told apart only by the
                ' element name passed in.
                aParam.WriteToXML(w, k, "TunnelInstanceStageProperties")
            Next
            k = -1
            For Each aParam In AltStageParam
                k += 1
                aParam.WriteToXML(w, k, "Shotcrete1StageProperties")
            Next
            k = -1
            For Each aParam In ExtraStageParam
                k += 1
                aParam.WriteToXML(w, k, "Shotcrete2StageProperties")
            Next

            k = -1
            For Each aRing In Rings
                aRing.WriteToXML(w, k, "TunnelRing")
            Next

            ' Each gasket offset is written as an "OffsetFromRinter" entry inside "GasketOffsets".
            XmlStore.WriteDoubleListToXML(w, "GasketOffsets", GasketOffsets, "OffsetFromRinter")
            w.WriteElementString("GasketRelaxationPercent", GasketRelaxationPercent)
            w.WriteElementString("GasketMaxDXSLS", GasketMaxDXSLS)

            w.WriteElementString("SpecifyTrackBaseRotation", SpecifyTrackBaseRotation)
            w.WriteElementString("UserDefinedTrackBaseRotation", UserDefinedTrackBaseRotation)

            ' Trains and fire options are written through their own list writers, each with its
            ' wrapper and item element names.
            RailwayModel.StageHolder.WriteXMLlist(w, Trains, "AllTrains", "AllTrains")
            FireOption.WriteXMLlist(w, FireOptions, "AllFoptions", "FireOption")
            w.WriteElementString("MinSegmentOffsetDX", MinSegmentOffsetDX)


            Dim s As Integer = -1
            For Each aInternalLineLoad In InternalLineLoads
                aInternalLineLoad.WriteToXML(w, s, "Line")
            Next

            ' Closes the "TunnelInstance" element, so every child above must already be complete.
            w.WriteEndElement()
        End Sub

    End Class
End Module
