Partial Module SlopeStability2

    Partial Public Class NailFacing
        'RESULT VARIABLES

        Public Function ReturnNailFacingRatio(ByVal FirstValue As Double, ByRef SecondValue As Double, ByRef Mode As Integer) As Double
            ' Up to and including st (0.25) the ratio is ff. From fn (0.6 × 72 = 43.2) upward it
            ' is 0.25. Between them it rises linearly from 0.3 with slope 1/5. Example: FirstValue
            ' 1.3, SecondValue 0.8 and Mode 0 give v = 1.3 and a ratio of 0.3 + 1.0 / 5 = 0.5.
            Dim ff As Double = 0.25F
            Dim st As Double = 0.25F
            Dim fn As Double = 0.6F * 72.0F
            ' Only the larger of the two inputs governs; SecondValue and Mode are ByRef but never
            ' written. Mode 1 doubles v before the band test, so 0.2 becomes 0.4 and returns 0.3 +
            ' 0.1 / 5 = 0.32 instead of ff.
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

        ''' <summary>
        ''' Finds the first base-line segment whose end elevations bracket ely. Point i is taken as
        ''' the upper end and point i+1 as the lower, so a match needs the points to run downward in
        ''' Y. The result is the value FindAnglefromX gives for the segment from the lower point to
        ''' the upper, less π/2.
        ''' </summary>
        Public Function AngleFromVerticalAtEL(ByRef ely As Double) As Double
            ' Stays 0 when no segment brackets ely, when the base line has fewer than two points,
            ' or when any exception is raised, since the Catch is empty.
            AngleFromVerticalAtEL = 0.0F
            Try
                For i = 0 To BaseLine.Points.GetUpperBound(0) - 1
                    ' Both bounds are inclusive, so an elevation equal to a shared vertex matches
                    ' the upper segment first, and the loop stops there.
                    If ely <= BaseLine.Points(i).Y And ely >= BaseLine.Points(i + 1).Y Then
                        AngleFromVerticalAtEL = GeometryHelpers.FindAnglefromX(BaseLine.Points(i + 1).X, BaseLine.Points(i + 1).Y, BaseLine.Points(i).X, BaseLine.Points(i).Y)
                        AngleFromVerticalAtEL -= Math.PI / 2
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Computes moment and shear utilisation for one stage Index on the two per-stage check
        ''' records, LeftSections and NegativeStressChecks. Each ratio is the larger absolute
        ''' quotient of an action over a section property. An exception in a block, such as an index
        ''' outside an array or a Nothing element, writes 100 to that block's ratio so the stage
        ''' reads as failing.
        ''' </summary>
        Public Sub DetermineStressRatios(ByRef Index As Integer)
            'moment
            Dim stressratio, stresstop As Double
            Try
                ' The strong-axis ratio compares the end moment over Eccentricity with the
                ' negative-moment capacity's moment over SlendernessRatio, and the larger governs.
                ' Example: 30 / 10 = 3 and 12 / 6 = 2 give StressCheckM = 3.
                stressratio = Math.Abs(Me.EndSections(Index).MomentX / Me.LeftSections(Index).Eccentricity)
                stresstop = Math.Abs(Me.NegativeMomentCapacities(Index).MomentX / Me.LeftSections(Index).SlendernessRatio)
                Me.LeftSections(Index).StressCheckM = Math.Max(stressratio, stresstop)
            Catch ex As Exception
                Me.LeftSections(Index).StressCheckM = 100.0F
            End Try
            'FOR WEAK DIRECTION BENDIGNMOMENT TOP AND BOTTOM ARE EQUAL
            Try
                ' Both weak-axis quotients share the end moment MomentY, once over Deflection and
                ' once over Stiffness.
                stressratio = Math.Abs(Me.EndSections(Index).MomentY / Me.NegativeStressChecks(Index).Deflection)
                stresstop = Math.Abs(Me.EndSections(Index).MomentY / Me.NegativeStressChecks(Index).Stiffness)
                Me.NegativeStressChecks(Index).StressCheckM = Math.Max(stressratio, stresstop)
            Catch ex As Exception
                Me.NegativeStressChecks(Index).StressCheckM = 100.0F
            End Try
            'shear
            Try
                ' Both the axial force and the peak vertical stress are divided by the same
                ' Inertia, and the larger is stored on LeftSections only. NegativeStressChecks
                ' keeps whatever StressCheckV it already held unless this block fails.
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
            ' Each record's overall StressCheck is the larger of its moment and shear ratios, so a
            ' 100 from any failed block above carries through to it.
            Me.NegativeStressChecks(Index).StressCheck = Math.Max(Me.NegativeStressChecks(Index).StressCheckM, Me.NegativeStressChecks(Index).StressCheckV)
        End Sub 'DETERMINE STRESS RATIOS FROM THE CALCULATED SHEAR AND MOMENTS

        ''' <summary>
        ''' Runs the per-nail bending and shear calculation for every nail of Section that is active
        ''' in StageIndex, passing the nail's list position and all settings through unchanged. An
        ''' exception from one nail is swallowed so the remaining nails are still processed. This
        ''' instance's own fields are not used.
        ''' </summary>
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

        ''' <summary>
        ''' Rescales the base line, the drawing line and each stage's CustomEL by the length factor
        ''' U.L, and rounds CustomEL to U.h decimals when DoRound is set. The stage loop is bounded
        ''' by IsActive, so CustomEL must be at least that long. An exception at any step ends the
        ''' method silently and leaves later items in their old units; a failure in DrawingLine, for
        ''' example, leaves every CustomEL unscaled.
        ''' </summary>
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

        ''' <summary>
        ''' Builds this facing's envelope over all stages: the scalar maxima are zeroed and the
        ''' envelope checks reset, then each active stage raises them. Because the maxima start at
        ''' zero, negative stage values never show; Moments {-5, 3, 8} with only the first two
        ''' stages active leave MaxDeflectionEnvelope at 3. Every stage's CapacityBuffer is reset,
        ''' but only active stages refill theirs. AxialEnvelopeCheck is reset here and not refilled.
        ''' </summary>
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
                    ' The moment envelope draws only on LeftSections and the shear envelope only
                    ' on NegativeStressChecks, while the stage's CapacityBuffer takes both
                    ' records; these are the records DetermineStressRatios writes.
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.MomentEnvelopeCheck, Me.LeftSections(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.ShearEnvelopeCheck, Me.NegativeStressChecks(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.CapacityBuffer(i), Me.LeftSections(i))
                    SlabDesign.ConcreteCheck_PassMaxChecksToC1(Me.CapacityBuffer(i), Me.NegativeStressChecks(i))
                End If
            Next
        End Sub 'GET MAXIMUM STRESS RATIOS OVER THE EXCAVATION STAGES

        ''' <summary>
        ''' Recomputes the stage envelope of every facing in the list; an empty list does nothing,
        ''' and the instance it is called on is not used.
        ''' </summary>
        Public Sub CalculateEnvelopes(ByRef Facings As List(Of NailFacing)) 'get max design actions and stress for each bench
            If Facings.Count <> 0 Then
                For i = 0 To Facings.Count - 1
                    Facings(i).SetEnvelope()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Seeds each facing's global values from its current stage envelope, pairing CapacityL
        ''' with BaseHeight, GlobalAxialEnvelope with CapacityJ, CapacityM with
        ''' MaxDeflectionEnvelope and GlobalShearEnvelope with CapacityK. SetGlobalEnvelope raises
        ''' these seeds with the same pairing.
        ''' </summary>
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

        ''' <summary>
        ''' Raises each facing's global envelope by the matching stage results. The check merges
        ''' read the facing's own MomentEnvelopeCheck and ShearEnvelopeCheck, while the scalar
        ''' maxima read StageFacings at the same index. StageFacings therefore needs at least as
        ''' many entries; an index error there is swallowed and skips the remaining facings.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef Facings As List(Of NailFacing), ByRef StageFacings As List(Of NailFacing))
            If Facings.Count <> 0 Then
                Try
                    For i = 0 To Facings.Count - 1
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalMomentCheck, Facings(i).MomentEnvelopeCheck)
                        SlabDesign.ConcreteCheck_PassMaxChecksToC1(Facings(i).GlobalShearCheck, Facings(i).ShearEnvelopeCheck)
                        ' The axial global check is fed from the global moment and shear checks
                        ' just updated, so these two merges must follow the two above for it to
                        ' include the current stage.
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

        ''' <summary>
        ''' Wraps the facings in one element named ElementName, marked type=list, and gives each
        ''' facing its zero-based list position as its AID. ReadFromXML does not read AID back.
        ''' </summary>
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

        ''' <summary>
        ''' Writes the scalar settings, then the base line under the element L, then one Stage
        ''' element per stage. Count holds the upper bound of IsActive, not the number of stages,
        ''' and ReadFromXML passes it back to ResetStages unchanged. The drawing and reinforcement
        ''' lines are not written; ReadFromXML regenerates them from the base line instead.
        ''' </summary>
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
            ' The stage values below are read after ResetStages has run with the current upper
            ' bound, so the file holds the per-stage arrays as that call leaves them.
            ResetStages(JJ)
            ' Count is written ahead of the Stage elements, the order ReadFromXML needs.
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

        ''' <summary>
        ''' Replaces the list contents with one facing per SoilNailStructure node; nodes with other
        ''' names are skipped.
        ''' </summary>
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

        ''' <summary>
        ''' Fills fields by element name, converting InnerText through Visual Basic's implicit
        ''' conversions. Count calls ResetStages, and each Stage then writes into the per-stage
        ''' arrays at its Index attribute, so Count must come first. An Index outside the arrays
        ''' throws and is not caught here. Reading L replaces the base line and rebuilds the drawing
        ''' and reinforcement lines from it; a failure in that rebuild is ignored and the new base
        ''' line is kept.
        ''' </summary>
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

        ''' <summary>
        ''' Serialises the list as a header line, then the highest index (Count - 1) followed by
        ''' SEP, then each facing's own ToString text, then an end line. Below the version threshold
        ''' nothing is appended and the function returns Nothing. An empty list writes -1 and no
        ''' facings; three facings write 2.
        ''' </summary>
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

        ''' <summary>
        ''' Reads back the layout SoilNailFacingsToString writes, advancing the cursor XI through f
        ''' with GetTextToCharNew. The list is cleared even below the version threshold. SIZE is the
        ''' highest index, so a stored 2 reads three facings and -1 reads none. Each facing consumes
        ''' its own fields before the next one starts, and the end tag is consumed last so XI lands
        ''' on the following block.
        ''' </summary>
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

        ''' <summary>The facing's shear resistance in a stage (l, per unit width).</summary>
        Public Structure StageShear
            Public l As Double
        End Structure

        ''' <summary>
        ''' The shear the facing resists where a slip surface crosses it in the stage: the capacity
        ''' of its shear envelope check (guess: no file keeps a per-stage value).
        ''' </summary>
        Public Function s(ByVal stage As Integer) As StageShear
            ' The stage argument is not used, so every stage gets the same value.
            Return New StageShear With {.l = ShearEnvelopeCheck.Capacity}
        End Function

        ''' <summary>
        ''' The points where the facing (its base line) crosses the slip surface of the analysis (the
        ''' slices' bases, left to right). points is Nothing when it does not cross it.
        ''' </summary>
        Public Sub IncludeInSlidingSurface(ByRef analysis As SlopeAnalysis, ByVal stage As Integer, ByRef points() As GraphDrawing2.DataPoint)
            ' Cleared first so the caller sees Nothing whenever no crossing is found, including
            ' when the analysis has no slices.
            points = Nothing
            Dim n As Integer = analysis.Slices.GetUpperBound(0)
            If n < 0 Then Exit Sub
            ' The slip surface is built as a polyline of n + 2 vertices: each slice's left X with
            ' its bottom-left Y, then the last slice's right X with its BottomLevel. Two slices,
            ' for example, give three vertices and two base segments.
            Dim sx(n + 1), sy(n + 1) As Double
            For k As Integer = 0 To n
                sx(k) = analysis.Slices(k).LeftX : sy(k) = analysis.Slices(k).BottomLeftY
            Next
            sx(n + 1) = analysis.Slices(n).RightX : sy(n + 1) = analysis.Slices(n).BottomLevel
            Dim found As New List(Of GraphDrawing2.DataPoint)
            Dim f() As GraphDrawing2.DataPoint = BaseLine.Points
            For a As Integer = 0 To f.GetUpperBound(0) - 1
                For b As Integer = 0 To n
                    Dim d1x As Double = f(a + 1).X - f(a).X, d1y As Double = f(a + 1).Y - f(a).Y
                    Dim d2x As Double = sx(b + 1) - sx(b), d2y As Double = sy(b + 1) - sy(b)
                    ' Each facing segment is tested against each slip segment in parametric form.
                    ' The crossing lies at fraction t along the facing segment and u along the
                    ' slip segment. A den of zero means the segments are parallel or collinear,
                    ' and that pair is skipped. Example: facing (0,0)-(0,10) and slip (-5,5)-(5,5)
                    ' give den = -100, t = 0.5, u = 0.5 and the point (0,5).
                    Dim den As Double = d1x * d2y - d1y * d2x
                    If den = 0 Then Continue For
                    Dim t As Double = ((sx(b) - f(a).X) * d2y - (sy(b) - f(a).Y) * d2x) / den
                    Dim u As Double = ((sx(b) - f(a).X) * d1y - (sy(b) - f(a).Y) * d1x) / den
                    ' The ends are inclusive, so a crossing exactly at a shared vertex of either
                    ' polyline is added once for each segment touching it.
                    If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then
                        Dim p As New GraphDrawing2.DataPoint
                        p.X = f(a).X + t * d1x
                        p.Y = f(a).Y + t * d1y
                        found.Add(p)
                    End If
                Next
            Next
            ' Points come out in facing-segment order, then slice order, and are not sorted.
            If found.Count > 0 Then points = found.ToArray()
        End Sub

        ''' <summary>
        ''' Resisting moment of the facing about the slip circle centre F (Bishop): the facing's shear
        ''' resistance in the stage at each point where it crosses the slip surface, times its
        ''' distance from the centre. Zero when the facing is inactive or not counted in the shear
        ''' capacity in the stage.
        ''' </summary>
        Public Function Mbishop_ResShear(ByRef analysis As SlopeAnalysis, ByVal stage As Integer, ByRef F As SlipPoint) As Double
            If Not IsActive(stage) Then Return 0
            If Not IncludeInShearCap(stage) Then Return 0
            Dim points() As GraphDrawing2.DataPoint = Nothing
            IncludeInSlidingSurface(analysis, stage, points)
            If points Is Nothing Then Return 0
            Dim m As Double = 0
            For Each p As GraphDrawing2.DataPoint In points
                ' Each crossing adds the stage shear resistance times its straight-line distance
                ' from F. Example: a resistance of 20 and one crossing 5 from F give 100. A
                ' crossing reported twice at a shared vertex counts twice.
                m += s(stage).l * Math.Sqrt((p.X - F.X) ^ 2 + (p.Y - F.Y) ^ 2)
            Next
            Return m
        End Function

    End Class

End Module
