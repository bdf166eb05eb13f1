Partial Module SlopeStability2

    Partial Public Class NailFacing
        'RESULT VARIABLES

        Public Function ReturnNailFacingRatio(ByVal FirstValue As Double, ByRef SecondValue As Double, ByRef Mode As Integer) As Double
            Dim ff As Double = 0.25F
            Dim st As Double = 0.25F
            Dim fn As Double = 0.6F * 72.0F
            Dim v As Double = Math.Max(FirstValue, SecondValue)
            If Mode = 1 Then v = v * 2.0F
            If v <= st Then
                ReturnNailFacingRatio = ff
            ElseIf v >= fn Then
                ReturnNailFacingRatio = 0.25F
            Else
                ReturnNailFacingRatio = 0.3F + (v - 0.3F) / 5.0F
            End If
        End Function

        Public Function AngleFromVerticalAtEL(ByRef ely As Double) As Double
            AngleFromVerticalAtEL = 0.0F
            Try
                For i = 0 To BaseLine.Points.GetUpperBound(0) - 1
                    If ely <= BaseLine.Points(i).Y And ely >= BaseLine.Points(i + 1).Y Then
                        AngleFromVerticalAtEL = GeometryHelpers.FindAnglefromX(BaseLine.Points(i + 1).X, BaseLine.Points(i + 1).Y, BaseLine.Points(i).X, BaseLine.Points(i).Y)
                        AngleFromVerticalAtEL -= Math.PI / 2
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        End Function

        Public Sub DetermineStressRatios(ByRef Index As Integer)
            'moment
            Dim stressratio, stresstop As Double
            Try
                stressratio = Math.Abs(Me.EndSections(Index).MomentX / Me.LeftSections(Index).Eccentricity)
                stresstop = Math.Abs(Me.NegativeMomentCapacities(Index).MomentX / Me.LeftSections(Index).SlendernessRatio)
                Me.LeftSections(Index).StressCheckM = Math.Max(stressratio, stresstop)
            Catch ex As Exception
                Me.LeftSections(Index).StressCheckM = 100.0F
            End Try
            'FOR WEAK DIRECTION BENDIGNMOMENT TOP AND BOTTOM ARE EQUAL
            Try
                stressratio = Math.Abs(Me.EndSections(Index).MomentY / Me.NegativeStressChecks(Index).Deflection)
                stresstop = Math.Abs(Me.EndSections(Index).MomentY / Me.NegativeStressChecks(Index).Stiffness)
                Me.NegativeStressChecks(Index).StressCheckM = Math.Max(stressratio, stresstop)
            Catch ex As Exception
                Me.NegativeStressChecks(Index).StressCheckM = 100.0F
            End Try
            'shear
            Try
                stressratio = Math.Abs(Me.AxialForces(Index) / Me.NegativeStressChecks(Index).Inertia)
                stresstop = Math.Abs(Me.PeakVerticalStresses(Index) / Me.NegativeStressChecks(Index).Inertia)
                Me.LeftSections(Index).StressCheckV = Math.Max(stressratio, stresstop)
                Me.NegativeStressChecks(Index).StressCheckV = Me.NegativeStressChecks(Index).StressCheckV
            Catch ex As Exception
                Me.LeftSections(Index).StressCheckV = 100.0F
                Me.NegativeStressChecks(Index).StressCheckV = 100.0F
            End Try
            'final check
            Me.LeftSections(Index).StressCheck = Math.Max(Me.LeftSections(Index).StressCheckM, Me.LeftSections(Index).StressCheckV)
            Me.NegativeStressChecks(Index).StressCheck = Math.Max(Me.NegativeStressChecks(Index).StressCheckM, Me.NegativeStressChecks(Index).StressCheckV)
        End Sub 'DETERMINE STRESS RATIOS FROM THE CALCULATED SHEAR AND MOMENTS

        Public Sub CalculateStressChecksEtcAllFacigns(ByRef Section As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer, ByRef SoilCode As SoilCodeDefaults.SoilCodeSet, ByRef TUL As Boolean, ByRef Analysis As SlopeAnalysis, ByRef SearchSettings As SlopeSearchSettings, ByRef GroupIndex As Integer, ByRef DoNails As Boolean, ByRef Log As FileUtilities.LogFile, ByRef AUTO As CountryLookup.ProjectModel)
            If Section.Nails.Count <> 0 Then
                For i = 0 To Section.Nails.Count - 1
                    If Section.Nails(i).IsActive(StageIndex) = True Then
                        Try
                            Section.Nails(i).CalculateBendingMomentsEtc(StageIndex, Section, i, SoilCode, TUL, Analysis, SearchSettings, GroupIndex, DoNails, Log, AUTO)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        End Sub ' GENERAL CALCULATE SHEAR AND MOMENTS

        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Try
                Me.BaseLine.ModifyUnits(U, DoRound)
                Me.DrawingLine.ModifyUnits(U, DoRound)
                For i = 0 To IsActive.GetUpperBound(0)
                    Me.CustomEL(i) *= U.L
                    If DoRound Then Me.CustomEL(i) = Math.Round(Me.CustomEL(i), U.h)
                Next
            Catch ex As Exception
            End Try
        End Sub 'CHANGE COORDINATE VALUES FOR CHANGE OF SCALE

        Public Sub SetEnvelope()
            Me.BaseHeight = 0.0F
            Me.MaxDeflectionEnvelope = 0.0F
            Me.CapacityJ = 0.0F
            Me.CapacityK = 0.0F
            SlabDesign.Reset_ConcreteCheckResults(Me.MomentEnvelopeCheck)
            SlabDesign.Reset_ConcreteCheckResults(Me.ShearEnvelopeCheck)
            SlabDesign.Reset_ConcreteCheckResults(Me.AxialEnvelopeCheck)
            For i = 0 To IsActive.GetUpperBound(0)
                SlabDesign.Reset_ConcreteCheckResults(Me.CapacityBuffer(i))
                If Me.IsActive(i) Then
                    Me.BaseHeight = Math.Max(Me.BaseHeight, Me.HorizontalSpacings(i))
                    Me.MaxDeflectionEnvelope = Math.Max(Me.MaxDeflectionEnvelope, Me.Moments(i))
                    Me.CapacityJ = Math.Max(Me.CapacityJ, Me.AxialForces(i))
                    Me.CapacityK = Math.Max(Me.CapacityK, Me.PeakVerticalStresses(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.MomentEnvelopeCheck, Me.LeftSections(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.ShearEnvelopeCheck, Me.NegativeStressChecks(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.CapacityBuffer(i), Me.LeftSections(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.CapacityBuffer(i), Me.NegativeStressChecks(i))
                End If
            Next
        End Sub 'GET MAXIMUM STRESS RATIOS OVER THE EXCAVATION STAGES

        Public Sub CalculateEnvelopes(ByRef Facings As List(Of NailFacing)) 'get max design actions and stress for each bench
            If Facings.Count <> 0 Then
                For i = 0 To Facings.Count - 1
                    Facings(i).SetEnvelope()
                Next
            End If
        End Sub

        Public Sub SetInitialGlobalEnvelopes(ByRef Facings As List(Of NailFacing))
            If Facings.Count <> 0 Then
                For i = 0 To Facings.Count - 1
                    Facings(i).GlobalMomentCheck = Facings(i).MomentEnvelopeCheck
                    Facings(i).GlobalShearCheck = Facings(i).ShearEnvelopeCheck
                    Facings(i).GlobalAxialCheck = Facings(i).AxialEnvelopeCheck
                    Facings(i).CapacityL = Facings(i).BaseHeight
                    Facings(i).GlobalAxialEnvelope = Facings(i).CapacityJ
                    Facings(i).CapacityM = Facings(i).MaxDeflectionEnvelope
                    Facings(i).GlobalShearEnvelope = Facings(i).CapacityK
                Next
            End If
        End Sub

        Public Sub SetGlobalEnvelope(ByRef Facings As List(Of NailFacing), ByRef StageFacings As List(Of NailFacing))
            If Facings.Count <> 0 Then
                Try
                    For i = 0 To Facings.Count - 1
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalMomentCheck, Facings(i).MomentEnvelopeCheck)
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalShearCheck, Facings(i).ShearEnvelopeCheck)
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalAxialCheck, Facings(i).GlobalMomentCheck)
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalAxialCheck, Facings(i).GlobalShearCheck)
                        Facings(i).CapacityL = Math.Max(Facings(i).CapacityL, StageFacings(i).BaseHeight)
                        Facings(i).GlobalAxialEnvelope = Math.Max(Facings(i).GlobalAxialEnvelope, StageFacings(i).CapacityJ)
                        Facings(i).CapacityM = Math.Max(Facings(i).CapacityM, StageFacings(i).MaxDeflectionEnvelope)
                        Facings(i).GlobalShearEnvelope = Math.Max(Facings(i).GlobalShearEnvelope, StageFacings(i).CapacityK)
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Shared Sub WriteXMLlist(ByRef Writer As System.Xml.XmlWriter, ByRef Facings As List(Of NailFacing), ByRef ElementName As String)
            Writer.WriteStartElement(ElementName)
            Writer.WriteAttributeString("type", "list")
            Dim i As Integer = -1
            For Each v As NailFacing In Facings
                i += 1
                v.WriteToXML(Writer, i)
            Next
            Writer.WriteEndElement()
        End Sub 'write list of bench structures to xml

        Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("SoilNailStructure")
            x.WriteAttributeString("AID", ID)
            x.WriteElementString("B_Name", Me.Name)
            x.WriteElementString("B_Slab", Me.SlabIndex)
            x.WriteElementString("B_ReferenceRight", Me.ReferenceRight)
            x.WriteElementString("B_Type", Me.Type)
            x.WriteElementString("Activation_Type", Me.ActivationType)
            x.WriteElementString("B_IsPermanent", Me.IsPermanent)
            Me.BaseLine.WriteToXML(x, "L", "SoilNail_Face_Line")
            Dim JJ As Integer = Me.IsActive.GetUpperBound(0)
            x.WriteElementString("Count", JJ)
            ResetStages(JJ)
            For i = 0 To JJ
                x.WriteStartElement("Stage")
                x.WriteAttributeString("Index", i)
                x.WriteElementString("IsActive", Me.IsActive(i))
                x.WriteElementString("CustomEL", Me.CustomEL(i))
                x.WriteElementString("IncludeInShearCap", Me.IncludeInShearCap(i))
                x.WriteEndElement()
            Next
            x.WriteEndElement()
        End Sub 'write list of bench structures to xml

        Public Shared Sub ReadXMLlist(ByRef Nodes As System.Xml.XmlNodeList, ByRef Facings As List(Of NailFacing))
            Facings.Clear()
            For Each v As System.Xml.XmlNode In Nodes
                Select Case v.LocalName
                    Case "SoilNailStructure"
                        Dim v1 As New NailFacing(0)
                        v1.ReadFromXML(v)
                        Facings.Add(v1)
                End Select
            Next
        End Sub

        Public Sub ReadFromXML(ByRef x1 As System.Xml.XmlNode)
            For Each v As System.Xml.XmlNode In x1.ChildNodes
                Select Case v.LocalName
                    Case "B_Name"
                        Me.Name = v.InnerText
                    Case "B_Slab"
                        Me.SlabIndex = v.InnerText
                    Case "B_ReferenceRight"
                        Me.ReferenceRight = v.InnerText
                    Case "B_Type"
                        Me.Type = v.InnerText
                    Case "Activation_Type"
                        Me.ActivationType = v.InnerText
                    Case "B_IsPermanent"
                        Me.IsPermanent = v.InnerText
                    Case "L"
                        Me.BaseLine = New SurfaceLineModule.SurfaceLine()
                        Me.BaseLine.ReadFromXML(v)
                        Try
                            Me.GenerateDrawingLine(CountryLookup.Project3D)
                            Me.GenerateReinforcementLines(CountryLookup.Project3D)
                        Catch ex As Exception
                        End Try
                    Case "Count"
                        Dim JJ As Integer = v.InnerText
                        ResetStages(JJ)
                    Case "Stage"
                        Dim ggg As Integer = v.Attributes("Index").Value
                        For Each v2 As System.Xml.XmlNode In v.ChildNodes
                            Select Case v2.LocalName
                                Case "IsActive"
                                    Me.IsActive(ggg) = v2.InnerText
                                Case "CustomEL"
                                    Me.CustomEL(ggg) = v2.InnerText
                                Case "IncludeInShearCap"
                                    Me.IncludeInShearCap(ggg) = v2.InnerText
                            End Select
                        Next
                End Select
            Next
        End Sub 'read bench structure from xml

        Public Shared Function SoilNailFacingsToString(ByRef AUTO_VersionNumber As Double, ByRef FACINGS As List(Of NailFacing), ByRef SEP As String) As String
            If AUTO_VersionNumber >= 11.95F Then
                SoilNailFacingsToString &= "SoilNailFacings" & vbNewLine
                Dim SCOUNT As Integer = FACINGS.Count - 1
                SoilNailFacingsToString &= SCOUNT & SEP
                If SCOUNT >= 0 Then
                    For i = 0 To SCOUNT
                        SoilNailFacingsToString &= FACINGS(i).ToString(SEP, AUTO_VersionNumber)
                    Next
                End If
                SoilNailFacingsToString &= "END SoilNailFacings" & vbNewLine
            End If
        End Function

        Public Shared Sub SoilNailFacingsFromString(ByRef f As String, ByRef XI As Integer, ByRef AUTO_VersionNumber As Double, ByRef bp As List(Of NailFacing), ByRef SEP As String)
            bp.Clear()
            If AUTO_VersionNumber >= 11.95F Then
                UnitConversions.GetTextToCharNew(f, XI) 'skip the type tag
                Dim SIZE As Integer = UnitConversions.GetTextToCharNew(f, XI)
                If SIZE >= 0 Then
                    For i = 0 To SIZE
                        bp.Add(New NailFacing(0))
                        bp(i).FromString(f, SEP, AUTO_VersionNumber, XI)
                    Next
                End If
                UnitConversions.GetTextToCharNew(f, XI) 'skip the end tag
            End If
        End Sub

    End Class

End Module
