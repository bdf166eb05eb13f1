' Serializes a Support's settings to XML and rebuilds a list of supports from XML nodes.
' WriteToXML emits one element named by GENNAME and tagged with the caller's ID. Inside it go the
' scalar properties as child elements, then a stage-input block with one child per stage, then the
' footing and the per-stage parameter objects, each written by its own WriteToXML into the
' still-open support element. The stage count comes from the bounds of IsActive and is used to
' index every per-stage array in the loop. ReadXMLlist is the reading entry point: it empties the
' target list and appends one Support per matching node, leaving the parsing of each node's
' children to ReadXML.
Partial Module SoilReinforcement

    Partial Public Class Support

        ''' <summary>
        ''' Writes at the writer's current position, so the caller must have the writer where a
        ''' child element is allowed. The element opened here stays open until the last line, after
        ''' all nested writers have finished. Non-string property values are turned into text by
        ''' Visual Basic's implicit conversion, so Booleans appear as True or False.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef [ID] As String, Optional ByRef GENNAME As String = "Support")

            w.WriteStartElement(GENNAME)
            ' The ID attribute has to be written straight after the start element, because
            ' XmlWriter only accepts attributes before any child content.
            w.WriteAttributeString(TextDecoder.Decode("", 59397), [ID])

            w.WriteElementString(TextDecoder.Decode("", 57562), Me.Tag)

            w.WriteElementString(TextDecoder.Decode("", 63374), Me.Angle)

            w.WriteElementString(TextDecoder.Decode("", 58139), Me.AnglePlane)

            ' The whole AutoLength array goes through the shared helper here, and the stage loop
            ' below also writes AutoLength(i) inside each stage element.
            XmlStore.WriteBooleanArrayToXM(w, TextDecoder.Decode("", 57707), Me.AutoLength, TextDecoder.Decode("", 61456))
            w.WriteElementString(TextDecoder.Decode("", 63393), Me.AllowTension)
            w.WriteElementString(TextDecoder.Decode("", 59981), Me.StrutSectionType)

            w.WriteElementString(TextDecoder.Decode("", 62115), Me.ReleaseSlabVerticalEnds)
            w.WriteElementString(TextDecoder.Decode("", 62118), Me.ReleaseEndReaction)

            w.WriteElementString(TextDecoder.Decode("", 59254), Me.EA)
            w.WriteElementString(TextDecoder.Decode("", 62675), Me.EI)
            w.WriteElementString(TextDecoder.Decode("", 59836), Me.ename)
            w.WriteElementString(TextDecoder.Decode("", 63336), Me.BaseSpringMethod)
            w.WriteElementString(TextDecoder.Decode("", 59453), Me.BaseSubgradeReaction)

            w.WriteElementString(TextDecoder.Decode("", 61415), Me.FSP_MAX)
            w.WriteElementString(TextDecoder.Decode("", 58974), Me.FSP_MIN)
            w.WriteElementString(TextDecoder.Decode("", 57391), Me.Index)
            w.WriteElementString(TextDecoder.Decode("", 62523), Me.IsPile)
            w.WriteElementString(TextDecoder.Decode("", 58519), Me.IsPermanent)
            w.WriteElementString(TextDecoder.Decode("", 60544), Me.IsSlave)
            w.WriteElementString(TextDecoder.Decode("", 62676), Me.IsHelicalAnchor)
            w.WriteElementString(TextDecoder.Decode("", 59515), Me.kROT)
            w.WriteElementString(TextDecoder.Decode("", 61374), Me.TranslationalStiffness)
            w.WriteElementString(TextDecoder.Decode("", 60039), Me.Kx)
            w.WriteElementString(TextDecoder.Decode("", 59713), Me.Lfix)
            w.WriteElementString(TextDecoder.Decode("", 60031), Me.Lfree)
            w.WriteElementString(TextDecoder.Decode("", 62445), Me.LuH)
            w.WriteElementString(TextDecoder.Decode("", 61314), Me.LuV)
            w.WriteElementString(TextDecoder.Decode("", 59736), Me.Rmax)
            w.WriteElementString(TextDecoder.Decode("", 63059), Me.Rmin)
            w.WriteElementString(TextDecoder.Decode("", 61798), Me.Spacing)
            w.WriteElementString(TextDecoder.Decode("", 60627), Me.Type)
            w.WriteElementString(TextDecoder.Decode("", 61453), Me.UseCustomUnbraced)
            w.WriteElementString(TextDecoder.Decode("", 59674), Me.UseElastoPlastic)
            w.WriteElementString(TextDecoder.Decode("", 58333), Me.WallIndex)
            w.WriteElementString(TextDecoder.Decode("", 58294), Me.WallIndexEnd)
            w.WriteElementString(TextDecoder.Decode("", 60399), Me.BaseOffset)
            w.WriteElementString(TextDecoder.Decode("", 60464), Me.Elevation)

            w.WriteElementString(TextDecoder.Decode("", 60191), Me.Rfix)
            w.WriteElementString(TextDecoder.Decode("", 58238), Me.MomentEffective)
            w.WriteElementString(TextDecoder.Decode("", 62676), Me.IsHelicalAnchor)

            w.WriteElementString(TextDecoder.Decode("", 59428), Me.WaleBeamIndex)
            w.WriteElementString(TextDecoder.Decode("", 61365), Me.WaleBeamIndexEnd)

            w.WriteElementString(TextDecoder.Decode("", 63297), Me.MatIndex)
            w.WriteElementString(TextDecoder.Decode("", 62229), Me.UseMaterialStiff)
            w.WriteElementString(TextDecoder.Decode("", 57377), Me.MatType)
            w.WriteElementString(TextDecoder.Decode("", 63642), Me.ELPL_stiff)

            w.WriteElementString(TextDecoder.Decode("", 62786), Me.Position)

            w.WriteElementString(TextDecoder.Decode("", 60566), Me.IsConnectedToHeelBlock)
            w.WriteElementString(TextDecoder.Decode("", 58739), Me.HeelBlockConnectionIndex)
            w.WriteElementString(TextDecoder.Decode("", 61757), Me.BetaTemp)


            w.WriteElementString(TextDecoder.Decode("", 58360), Me.AdjustStiffness)
            w.WriteElementString(TextDecoder.Decode("", 58187), Me.SharedSupportIndex)
            w.WriteElementString(TextDecoder.Decode("", 58578), Me.ShareReactionload)
            w.WriteElementString(TextDecoder.Decode("", 60114), Me.StiffAdjustPercent)

            w.WriteElementString(TextDecoder.Decode("", 59748), Me.MinEccentricity)
            w.WriteElementString(TextDecoder.Decode("", 62741), Me.MinEccentricityY)

            w.WriteElementString(TextDecoder.Decode("", 59410), Me.IncludeSecondaryPY)
            w.WriteElementString(TextDecoder.Decode("", 63140), Me.MSE_ConnectionStrengthType)
            w.WriteElementString(TextDecoder.Decode("", 58355), Me.MSE_ConnectionPercent)
            w.WriteElementString(TextDecoder.Decode("", 58338), Me.MSE_ConnectionStrengthUser)

            ' The stage count is the upper bound of IsActive in the dimension passed. The loop
            ' indexes every per-stage array up to this bound, so each of them needs at least this
            ' upper bound.
            Dim nStages As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            ' ResizeStageInput is called with the same count before the loop indexes any per-stage
            ' array.
            ResizeStageInput(nStages)

            w.WriteStartElement(TextDecoder.Decode("", 58038))
            ' The count goes on the wrapper as an attribute before any child is written, since
            ' attributes cannot follow content.
            w.WriteAttributeString(TextDecoder.Decode("", 63307), nStages)


            ' The same count is also written as a child element, so a reader can get it from
            ' either the attribute or the element.
            w.WriteElementString(TextDecoder.Decode("", 63307), nStages)

            Dim i As Integer
            ' Runs from the start value up to nStages inclusive. If nStages is below the start
            ' value, no stage elements are written, but the wrapper element is still opened and
            ' closed.
            For i = BinaryResources.GetInt(1) To nStages Step BinaryResources.GetInt(0)

                w.WriteStartElement(TextDecoder.Decode("", 59914))
                ' Each stage element carries its loop index as an attribute, so its position
                ' survives even if a reader reorders or skips stages.
                w.WriteAttributeString(TextDecoder.Decode("", 59397), i)

                w.WriteElementString(TextDecoder.Decode("", 57680), Me.AutoLength(i))
                w.WriteElementString(TextDecoder.Decode("", 59067), Me.AxialForces(i))
                w.WriteElementString(TextDecoder.Decode("", 62732), Me.FxBasic(i))
                w.WriteElementString(TextDecoder.Decode("", 58225), Me.FxST(i))
                w.WriteElementString(TextDecoder.Decode("", 61108), Me.FxEND(i))
                w.WriteElementString(TextDecoder.Decode("", 63284), Me.Prestress(i))
                w.WriteElementString(TextDecoder.Decode("", 61473), Me.IsActive(i))

                w.WriteElementString(TextDecoder.Decode("", 61133), Me.IsFixedatEnd(i))
                w.WriteElementString(TextDecoder.Decode("", 58087), Me.IsFixedatWall(i))
                w.WriteElementString(TextDecoder.Decode("", 63610), Me.IsPrestressed(i))

                'do geo parts:

                w.WriteElementString(TextDecoder.Decode("", 60950), Me.Pall(i))
                w.WriteElementString(TextDecoder.Decode("", 59790), Me.Pthermal(i))
                w.WriteElementString(TextDecoder.Decode("", 58822), Me.PallGEO(i))
                w.WriteElementString(TextDecoder.Decode("", 58812), Me.PallSTR(i))
                w.WriteElementString(TextDecoder.Decode("", 63284), Me.Prestress(i))
                w.WriteElementString(TextDecoder.Decode("", 61653), Me.Pult(i))
                w.WriteElementString(TextDecoder.Decode("", 60253), Me.PultGEO(i))
                w.WriteElementString(TextDecoder.Decode("", 63140), Me.PultSTR(i))

                'ReinfResults:
                w.WriteElementString(TextDecoder.Decode("", 61188), Me.ResultsExist(i))
                w.WriteElementString(TextDecoder.Decode("", 61612), Me.StressCheck(i))
                w.WriteElementString(TextDecoder.Decode("", 60564), Me.LiveLoads(i))
                w.WriteElementString(TextDecoder.Decode("", 63423), Me.ThermalE(i))
                w.WriteElementString(TextDecoder.Decode("", 59617), Me.TreatSlabAsPlug(i))
                w.WriteElementString(TextDecoder.Decode("", 60112), Me.PaccidentH(i))
                w.WriteElementString(TextDecoder.Decode("", 57989), Me.PaccidentY(i))
                w.WriteElementString(TextDecoder.Decode("", 58563), Me.Temperature(i))

                ' Closes this stage's element before the next iteration opens another, which keeps
                ' the stages siblings under the wrapper.
                w.WriteEndElement() 'stage

            Next


            ' The wrapper is closed before the footing is written, so the footing nests directly
            ' inside the support element rather than inside the stage input.
            w.WriteEndElement() 'stageinput

            ' The footing writes its own elements at the current position and must balance them,
            ' or the support's closing call below would close the wrong element.
            Me.Footing.WriteToXML(w)

            ' The parameter list is written only when its Count exceeds the start value. Each
            ' entry is given its index as the ID string, and all entries share one element name.
            If Me.SoilReinfStageParam.Count > BinaryResources.GetInt(1) Then

                For i = BinaryResources.GetInt(1) To Me.SoilReinfStageParam.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Me.SoilReinfStageParam(i).WriteToXML(w, CStr(i), TextDecoder.Decode("", 62235))
                Next

            End If

            ' Closes the element opened at the top. This pairs correctly only because every nested
            ' write above closed whatever it opened.
            w.WriteEndElement() 'support

        End Sub

        Public Shared Sub ReadXMLlist(ByRef xn As Xml.XmlNodeList, ByRef ws As List(Of Support))

            ' The list is cleared first, so its contents are replaced rather than added to. An
            ' empty node list leaves it empty.
            ws.Clear()

            For Each xN1 As Xml.XmlNode In xn
                ' Nodes are matched by LocalName, which ignores any namespace prefix. Nodes with
                ' any other name are skipped without error.
                Select Case xN1.LocalName
                    Case TextDecoder.Decode("", 63691)
                        Dim newSupport As New Support()
                        With newSupport
                            ' Only the node's children are passed, so attributes on the node
                            ' itself, such as the ID written by WriteToXML, are not read here.
                            .ReadXML(xN1.ChildNodes)
                        End With
                        ' Each support is appended after its ReadXML returns, so the list order
                        ' follows the document order of the matching nodes.
                        ws.Add(newSupport)
                End Select
            Next

        End Sub

    End Class

End Module
