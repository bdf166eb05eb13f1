Partial Module AlignmentModule
    Partial Public Class AligmentBuilder

        ' do not  clone stations from the station set because the allready have the correct pointer references created by the desgin himself,other wise the stations references will miss one another
        Public Shared Function GenerateStationsForGivenLine(ByRef A As CountryLookup.ProjectModel, ByRef StationsPerTreatmentLine As List(Of List(Of Double)), ByRef grS As Integer, ByRef grE As Integer, ByRef ContinuityMinDistance As Double, ByRef ContinuityMaxDistance As Double) As List(Of List(Of Integer))

            ' branchcount starts at 0. The loop grows every chain of station indices that begins
            ' at grS by one generation per round. A chain ending in -1 is closed because it
            ' reached grE; any other chain is still open.
            Dim branchcount As Integer
            Dim I As Integer

            Dim MaxBranchLen As Integer = 21
            Dim ClosestStationDistance As Double

            Dim AllAlignments As New List(Of List(Of Integer))
            Dim newAligments As New List(Of List(Of Integer))
            Dim tmpList As New List(Of Integer)
            tmpList.Add(grS)
            AllAlignments.Add(tmpList)

            ' The loop stops when no chain is open (branchcount set to -1) or after 21 rounds.
            ' branchcount also equals the length of the newest chains, which the generation check
            ' below uses.
            Do While branchcount >= 0 And branchcount < MaxBranchLen
                branchcount += 1
                Dim branchopen As Boolean = False
                For L = 0 To AllAlignments.Count - 1
                    If AllAlignments(L)(AllAlignments(L).Count - 1) <> -1 Then
                        branchopen = True
                    End If
                Next
                If branchopen = True Then
                    ' Close every open chain whose tail lies strictly between the min and max
                    ' distance from grE, by appending grE and the -1 marker. Example: with 500 and
                    ' 1000, a tail 800 from grE is closed, while one 1200 away stays open.
                    For I = 0 To AllAlignments.Count - 1
                        If AllAlignments(I)(AllAlignments(I).Count - 1) <> -1 Then
                            ClosestStationDistance = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(AllAlignments(I)(AllAlignments(I).Count - 1)).Segments(0).PointOfRef, A.StationSettings.StationOptions(grE).Segments(0).PointOfRef)
                            If ClosestStationDistance > ContinuityMinDistance And ClosestStationDistance < ContinuityMaxDistance Then
                                AllAlignments(I).Add(grE)
                                AllAlignments(I).Add(-1)
                                Continue For
                            End If
                        End If
                    Next
                    ' A station from StationsPerTreatmentLine can extend an open chain when three
                    ' things hold: it is nearer to grE than the tail, the chain is of the newest
                    ' generation, and its distance from the tail lies strictly inside min and max.
                    ' The extension is a new copy, and the original stays open. The For bound is
                    ' read once, so chains added in this pass wait for the next round.
                    For I = 0 To AllAlignments.Count - 1
                        If AllAlignments(I)(AllAlignments(I).Count - 1) >= 0 Then
                            ClosestStationDistance = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(AllAlignments(I)(AllAlignments(I).Count - 1)).Segments(0).PointOfRef, A.StationSettings.StationOptions(grE).Segments(0).PointOfRef)
                            For K = 0 To StationsPerTreatmentLine.Count - 1
                                ' we need to check that for the current potential alignment also
                                ' calculate the closest station and exclude from the new station if the distance form the allignment is smaller
                                Dim StationDistance As Double = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(CInt(StationsPerTreatmentLine(K)(0))).Segments(0).PointOfRef, A.StationSettings.StationOptions(grE).Segments(0).PointOfRef)
                                If ClosestStationDistance > StationDistance Then
                                    ' in the iteration do not add stations that are more distant
                                    ' from the potential allignment
                                    If AllAlignments(I).Count = branchcount Then
                                        Dim stationtostationdistance As Double = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(CInt(StationsPerTreatmentLine(K)(0))).Segments(0).PointOfRef, A.StationSettings.StationOptions(AllAlignments(I)(AllAlignments(I).Count - 1)).Segments(0).PointOfRef)
                                        If stationtostationdistance > ContinuityMinDistance And stationtostationdistance < ContinuityMaxDistance Then
                                            Dim tmplist2 As New List(Of Integer), DoesExist As Boolean
                                            For Each station In AllAlignments(I)
                                                tmplist2.Add(station)
                                            Next
                                            tmplist2.Add(CInt(StationsPerTreatmentLine(K)(0)))
                                            DoesExist = False
                                            ' A new chain is added only if no existing chain of
                                            ' the same length has the same stations in the same
                                            ' order.
                                            For v = 0 To AllAlignments.Count - 1
                                                ' need to prevent duplicate lines from being generated
                                                If tmplist2.Count - 1 = AllAlignments(v).Count - 1 Then
                                                    DoesExist = True
                                                    For M = 0 To tmplist2.Count - 1
                                                        If tmplist2(M) <> AllAlignments(v)(M) Then
                                                            DoesExist = False
                                                            Exit For
                                                        End If
                                                    Next
                                                    If DoesExist = True Then Exit For
                                                End If
                                            Next
                                            If DoesExist = False Then
                                                AllAlignments.Add(tmplist2)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    branchcount = -1
                End If
            Loop
            ' Only closed chains are returned, each running from grS to grE with the -1 removed.
            ' Open chains are dropped, and the result is empty when none reached grE.
            For I = 0 To AllAlignments.Count - 1
                If AllAlignments(I)(AllAlignments(I).Count - 1) = -1 Then
                    Dim newaligstring As New List(Of Integer)
                    For K = 0 To AllAlignments(I).Count - 2
                        newaligstring.Add(AllAlignments(I)(K))
                    Next
                    newAligments.Add(newaligstring)
                End If
            Next
            Return newAligments
        End Function

        Public Shared Sub generatestationsforaligment(ByRef A As Alignment, ByRef sta As StationPlanning.StationCandidate, ByRef STE As StationPlanning.StationCandidate, ByRef stai As List(Of StationPlanning.StationCandidate))

            ' Stations are appended in route order: the start station, every intermediate in the
            ' given order in cyan, then the end station. Start and end get the default red.
            AddStationToAligment(A, sta)
            For Each sti In stai
                AddStationToAligment(A, sti, Color.Cyan)
            Next
            AddStationToAligment(A, STE)
        End Sub

        Public Shared Sub AddStationToAligment(ByRef A As Alignment, ByRef sta As StationPlanning.StationCandidate, Optional ByVal col As Color = Nothing)
            ' Color is a structure, so comparing it with Nothing tests for the default empty
            ' color. An omitted argument, or Color.Empty passed explicitly, gives red.
            If col = Nothing Then col = Color.Red
            Dim newst As New Station
            ' The new Station object is replaced by what Clone returns for the candidate's first
            ' segment. The color is then set on that returned object before it is added.
            newst = sta.Segments(0).Clone
            newst.MyColor = col
            A.Stations.Add(newst)
        End Sub

        ' do not  clone stations from the station set because the allready have the correct pointer references created by the desgin himself,other wise the stations references will miss one another
        Public Shared Function GenerateStationsForGivenLine2(ByRef A As CountryLookup.ProjectModel, ByRef StationsPerTreatmentLine As List(Of List(Of Double)), ByRef grS As Integer, ByRef grE As Integer, ByRef ContinuityMinDistance As Double, ByRef ContinuityMaxDistance As Double) As List(Of Integer)

            Dim branchcount As Integer
            Dim I As Integer

            ' This greedy variant builds a single chain from grS for at most 26 steps, taking one
            ' next station per step. Only when the chain reaches grE does it return the row
            ' indices of the intermediates.
            Dim MaxBranchLen As Integer = 26
            Dim ClosestStationDistance As Double, imeanidealdistance As Double
            Dim AllAlignments As New List(Of Integer)
            Dim Generatedstations As New List(Of List(Of Double))
            Dim tmpList As New List(Of Integer)
            Dim tmp3List As New List(Of Double)
            AllAlignments.Add(grS)
            ' The preferred step length is (min+max)/11; with min 500 and max 1000 it is about
            ' 136.4. A step must also lie in [min, max), so the pick is the allowed candidate
            ' whose distance from the tail is closest to that value. For example, candidates at
            ' 520 and 900 score 383.6 and 763.6, so 520 wins.
            Dim divider As Double = 11.0
            Dim diff = ContinuityMinDistance + ContinuityMaxDistance
            imeanidealdistance = diff / divider
            ' tmp3List holds the best pick so far as [station index, score, row index]. For
            ' positive distances, both starting scores exceed any score a qualifying candidate can
            ' reach, because that score stays below max. The first qualifying row therefore always
            ' takes the slot.
            tmp3List.Add(-1.0#)
            tmp3List.Add(ContinuityMaxDistance * 1000 + 350)
            tmp3List.Add(-1.0#)
            Do While branchcount >= 0 And branchcount < MaxBranchLen
                branchcount += 1
                ' Success test: when the tail is within [min, max) of grE, the row indices
                ' collected so far are returned, without grS or grE. tmpList is filled only here,
                ' so a dead end, the 26-step limit, or grS already being in range of grE all
                ' return an empty list.
                ClosestStationDistance = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(AllAlignments(AllAlignments.Count - 1)).Segments(0).PointOfRef, A.StationSettings.StationOptions(grE).Segments(0).PointOfRef)
                If ClosestStationDistance >= ContinuityMinDistance And ClosestStationDistance < ContinuityMaxDistance Then
                    branchcount = -1
                    For I = 0 To Generatedstations.Count - 1
                        tmpList.Add(CInt(Generatedstations(I)(2)))
                    Next
                    Exit Do

                End If
                'if the point is blocked basicaly by the end we stop it.
                For I = 0 To StationsPerTreatmentLine.Count - 1
                    Dim MidDeadEndDistance As Double = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(CInt(StationsPerTreatmentLine(I)(0))).Segments(0).PointOfRef, A.StationSettings.StationOptions(grE).Segments(0).PointOfRef)
                    Dim StationDistanceTopreviousCurrentStation As Double = GeometryHelpers.Node_Distance(A.StationSettings.StationOptions(AllAlignments(AllAlignments.Count - 1)).Segments(0).PointOfRef, A.StationSettings.StationOptions(CInt(StationsPerTreatmentLine(I)(0))).Segments(0).PointOfRef)

                    If ClosestStationDistance > MidDeadEndDistance And StationDistanceTopreviousCurrentStation >= ContinuityMinDistance And StationDistanceTopreviousCurrentStation < ContinuityMaxDistance Then
                        ' The strict comparison keeps the earliest row when scores are equal.
                        If Math.Abs(Math.Abs(StationDistanceTopreviousCurrentStation) - Math.Abs(imeanidealdistance)) < tmp3List(1) Then
                            tmp3List(0) = StationsPerTreatmentLine(I)(0)
                            tmp3List(1) = Math.Abs(Math.Abs(StationDistanceTopreviousCurrentStation) - Math.Abs(imeanidealdistance))
                            tmp3List(2) = I
                        End If
                    End If
                Next
                If tmp3List(0) = -1.0# Then
                    'we have reached an end-we break the cycle again
                    branchcount = -1
                    Exit Do
                End If
                ' The pick is copied into a new list because tmp3List is reset and reused for the
                ' next step.
                Dim tmp4List As New List(Of Double)
                tmp4List.Add(tmp3List(0))
                tmp4List.Add(tmp3List(1))
                tmp4List.Add(tmp3List(2))
                Generatedstations.Add(tmp4List)
                AllAlignments.Add(CInt(tmp3List(0)))
                tmp3List(0) = -1.0#
                tmp3List(1) = ContinuityMaxDistance * 60
                tmp3List(2) = -1.0#
            Loop
            Return tmpList
        End Function

        Public Shared Function ClearCloseStations(ByRef st2 As StationPlanning.StationCandidate, ByRef Ste2 As StationPlanning.StationCandidate, ByRef orx As Double, ByRef ore As Double, ByRef PreventInterconect As Double) As Integer
            ' Returns 0 when the two reference points are at least PreventInterconect apart.
            ' Otherwise it returns 1 when orx is smaller in magnitude than ore, and 2 when it is
            ' not, ties included. Example: 80 apart with a limit of 100, orx 2 and ore 5 gives 1.
            Dim stationDistance As Double = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
            If stationDistance < PreventInterconect Then
                If Math.Abs(orx) < Math.Abs(ore) Then
                    Return 1
                Else
                    Return 2
                End If
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' No return type is declared, so the result is an Object holding a List(Of Integer) that
        ''' callers convert. It is [grE, 1] when grE lies strictly inside the window from grS, and
        ''' [other station, 0] for the first row passing the distance and angle tests. Otherwise it
        ''' is [grS, 2].
        ''' </summary>
        Public Shared Function CreateCloserAligment(ByRef A As CountryLookup.ProjectModel, ByRef grS As Integer, ByRef grE As Integer, ByRef AllAllignments As List(Of List(Of Double)), ByRef ToUseForConnection As List(Of Integer), Optional minimumbreakdistance As Double = 500.0, Optional maxbreakdistance As Double = 1000.0)
            Dim st1 As New Alignment
            Dim ste1 As New AlignmentPoint
            Dim isstartequl As Boolean = False
            Dim st2 As StationPlanning.StationCandidate
            Dim Ste2 As StationPlanning.StationCandidate
            Dim startangles As New List(Of Double)
            st2 = A.StationSettings.StationOptions(grS)
            Ste2 = A.StationSettings.StationOptions(grE)
            ' One bearing is taken per segment of the start station, from each node to its
            ' obstacle.
            For I = 0 To st2.Segments.Count - 1
                startangles.Add(GeometryHelpers.FindAnglefromX(st2.Nodes(I), st2.Obstacles(I)))
            Next
            'First check the pontential statio
            Dim distancebetweenpotential As Double = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
            Dim AllAlignmentBreaks As New List(Of Integer)
            If distancebetweenpotential > minimumbreakdistance And distancebetweenpotential < maxbreakdistance Then
                AllAlignmentBreaks.Add(grE)
                AllAlignmentBreaks.Add(1)

                ' Assigning to the function name sets the return value; execution runs on to End
                ' Function and returns this list.
                CreateCloserAligment = AllAlignmentBreaks

            Else
                ' Rows are read by column 0 as station indices, and the start station itself is
                ' skipped.
                For K = 0 To AllAllignments.Count - 1
                    If AllAllignments(K)(0) = grS Then Continue For
                    Dim othe2 = A.StationSettings.StationOptions(CInt(AllAllignments(K)(0)))
                    Dim distancebetweentwo = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, othe2.Segments(0).PointOfRef))
                    If distancebetweentwo > minimumbreakdistance And distancebetweentwo < maxbreakdistance Then
                        ' now we need to check if the distance is smaller between the two allignemnts´than the potential allignment
                        Dim distancebetwetwopotential = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
                        Dim distancebetweentwopossiblebreak As Double = Math.Abs(GeometryHelpers.Node_Distance(othe2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
                        ' A break candidate must bring the line closer to grE than grS already is;
                        ' otherwise it is skipped.
                        If distancebetweentwopossiblebreak >= distancebetwetwopotential Then Continue For
                        Dim secondanglest As New List(Of Double)
                        For J = 0 To othe2.Segments.Count - 1
                            secondanglest.Add(GeometryHelpers.FindAnglefromX(othe2.Nodes(J), othe2.Obstacles(J)))
                        Next
                        ' Accept the first candidate where some start segment and some candidate
                        ' segment have bearings within the 623 tolerance. The bearing from grS to
                        ' the candidate must also be within that tolerance of the same start
                        ' bearing.
                        For Each angle1 In startangles
                            For Each angle2 In secondanglest
                                Dim anglecheck As Boolean = AnglesWithinSelected(angle1, angle2, 623)
                                If anglecheck = True Then
                                    ' now we need to check that the angle is what we expect it to be
                                    Dim grangle = GeometryHelpers.FindAnglefromX(st2.Segments(0).PointOfRef, othe2.Segments(0).PointOfRef)
                                    Dim anglecheck2 As Boolean = AnglesWithinSelected(angle1, grangle, 623)
                                    If anglecheck2 = True Then
                                        AllAlignmentBreaks.Add(CInt(AllAllignments(K)(0)))
                                        AllAlignmentBreaks.Add(0)
                                        CreateCloserAligment = AllAlignmentBreaks
                                        Exit Function
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
                ' With isstartequl False, as it is in this function, the result here is [grS, 2].
                If isstartequl Then
                    AllAlignmentBreaks.Add(grS)
                    AllAlignmentBreaks.Add(3)
                End If
                AllAlignmentBreaks.Add(grS)
                AllAlignmentBreaks.Add(2)
                Return AllAlignmentBreaks
            End If


        End Function

        ''' <summary>
        ''' Uses the same tests as CreateCloserAligment, but the scan continues past the first
        ''' match. A match stores [station, 0, distance from grS through CInt, column 3 of its row
        ''' through CInt], replacing any earlier match, and that list is returned. With no match,
        ''' the result is [grS, 2].
        ''' </summary>
        Public Shared Function CreateCloserAligment2(ByRef A As CountryLookup.ProjectModel, ByRef grS As Integer, ByRef grE As Integer, ByRef AllAllignments As List(Of List(Of Double)), ByRef ToUseForConnection As List(Of Integer), Optional minimumbreakdistance As Double = 500.0, Optional maxbreakdistance As Double = 1000.0)
            Dim st1 As New Alignment
            Dim ste1 As New AlignmentPoint
            Dim incremental As Boolean = True
            Dim isstartequl As Boolean = False
            Dim st2 As StationPlanning.StationCandidate
            Dim Ste2 As StationPlanning.StationCandidate
            Dim startangles As New List(Of Double)
            st2 = A.StationSettings.StationOptions(grS)
            Ste2 = A.StationSettings.StationOptions(grE)
            For I = 0 To st2.Segments.Count - 1
                startangles.Add(GeometryHelpers.FindAnglefromX(st2.Nodes(I), st2.Obstacles(I)))
            Next
            'First check the pontential statio
            Dim distancebetweenpotential As Double = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
            Dim AllAlignmentBreaks As New List(Of Integer)
            If distancebetweenpotential > minimumbreakdistance And distancebetweenpotential < maxbreakdistance Then
                AllAlignmentBreaks.Add(grE)
                AllAlignmentBreaks.Add(1)

                CreateCloserAligment2 = AllAlignmentBreaks

            Else

                For K = 0 To AllAllignments.Count - 1
                    If AllAllignments(K)(0) = grS Then Continue For
                    Dim othe2 = A.StationSettings.StationOptions(CInt(AllAllignments(K)(0)))
                    Dim distancebetweentwo = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, othe2.Segments(0).PointOfRef))
                    ' Once a match is stored, a row whose column 3 is not above the stored value
                    ' sets incremental to False. Only a match can set it back, and a match needs
                    ' it True, so every later row in the scan is skipped. CInt rounds, so a stored
                    ' 12.6 becomes 13, and a later row with 12.8 is at or below it.
                    If AllAlignmentBreaks.Count > 0 AndAlso AllAllignments(K)(3) <= AllAlignmentBreaks(3) Then
                        incremental = False
                    End If
                    If distancebetweentwo > minimumbreakdistance And distancebetweentwo < maxbreakdistance And incremental = True Then
                        ' now we need to check if the distance is smaller between the two allignemnts´than the potential allignment
                        Dim distancebetweentwopotential As Double = Math.Abs(GeometryHelpers.Node_Distance(st2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
                        Dim distancebetweentwopossiblebreak As Double = Math.Abs(GeometryHelpers.Node_Distance(othe2.Segments(0).PointOfRef, Ste2.Segments(0).PointOfRef))
                        If distancebetweentwopossiblebreak >= distancebetweentwopotential Then Continue For

                        Dim secondanglest As New List(Of Double)
                        For J = 0 To othe2.Segments.Count - 1
                            secondanglest.Add(GeometryHelpers.FindAnglefromX(othe2.Nodes(J), othe2.Obstacles(J)))
                        Next
                        For Each angle1 In startangles
                            For Each angle2 In secondanglest
                                ' Here the tolerance passed to AnglesWithinSelected is 3057 for
                                ' both angle tests.
                                Dim anglecheck As Boolean = AnglesWithinSelected(angle1, angle2, 3057)
                                If anglecheck = True Then
                                    ' now we need to check that the angle is what we expect it to be
                                    Dim grangle = GeometryHelpers.FindAnglefromX(st2.Segments(0).PointOfRef, othe2.Segments(0).PointOfRef)
                                    Dim anglecheck2 As Boolean = AnglesWithinSelected(angle1, grangle, 3057)
                                    If anglecheck2 = True Then
                                        AllAlignmentBreaks.Clear()
                                        AllAlignmentBreaks.Add(CInt(AllAllignments(K)(0)))
                                        AllAlignmentBreaks.Add(0)
                                        AllAlignmentBreaks.Add(CInt(distancebetweentwo))
                                        AllAlignmentBreaks.Add(CInt(AllAllignments(K)(3)))
                                        incremental = True
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
                If AllAlignmentBreaks.Count > 0 Then
                    CreateCloserAligment2 = AllAlignmentBreaks
                Else
                    If isstartequl Then
                        AllAlignmentBreaks.Add(grS)
                        AllAlignmentBreaks.Add(3)
                    End If
                    AllAlignmentBreaks.Add(grS)
                    AllAlignmentBreaks.Add(2)
                    Return AllAlignmentBreaks
                End If

            End If
        End Function

        Public Shared Sub CalculateForStations(ByRef A As StationPlanning.StationSettings, ByRef OldAlig As Alignment, ByRef allstationsperLine As List(Of List(Of Double)), ByRef DesignRef As CountryLookup.ProjectModel, ByRef minDistance As Double, ByRef MaxDistance As Double, ByRef existingcost As Double, ByRef CleanAligment As Alignment, ByRef PavementWidth As Double)
            ' Tries to lower the cost of OldAlig by swapping each interior station for a nearby
            ' candidate segment, keeping any swap with a smaller cost magnitude. OldAlig and
            ' existingcost are ByRef, so the caller receives the best version and its cost.
            Dim now As Integer
            Dim breakpoints As List(Of List(Of Double))
            Dim newbreakpoints As List(Of List(Of Double))
            Dim Station1Ref As SlabReinforcement.SlabPoint
            Dim Station2Ref As SlabReinforcement.SlabPoint

            Dim AlDistance As Double
            ' For a Double, Nothing is 0. A zero existing cost therefore shows the message and
            ' leaves the alignment unchanged.
            If existingcost = Nothing Then
                MsgBox(msolbmridt.Info.Message0, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' now runs from 1 to Count-3, so station 0 and the last two stations are never
            ' replaced. With 5 stations only 1 and 2 are tried; with fewer than 4, nothing is.
            For now = 1 To OldAlig.Stations.Count - 3
                breakpoints = New List(Of List(Of Double))
                newbreakpoints = New List(Of List(Of Double))
                Dim tmp0 As Integer

                'findline direction
                Station1Ref = OldAlig.Stations(now - 1).PointOfRef
                Station2Ref = OldAlig.Stations(now + 1).PointOfRef
                ' AlDistance is the span between the neighbours of station now; a candidate must
                ' lie within that span of both neighbours.
                AlDistance = GeometryHelpers.Node_Distance(Station1Ref, Station2Ref)
                Dim CheckDistance As Double
                For tmp0 = 0 To allstationsperLine.Count - 1
                    Dim sid = (CInt(allstationsperLine(tmp0)(0)))
                    Dim constructedst As SlabReinforcement.SlabPoint = DesignRef.StationSettings.StationOptions(sid).Segments(0).PointOfRef.Clone
                    ' Candidates lying within 11 of the current station are ignored.
                    If GeometryHelpers.Node_Distance(constructedst, OldAlig.Stations(now).PointOfRef) > 11.0# Then
                        CheckDistance = GeometryHelpers.Node_Distance(constructedst, Station1Ref)
                        Dim CheckDistance2 As Double = GeometryHelpers.Node_Distance(constructedst, Station2Ref)
                        If CheckDistance < AlDistance And CheckDistance2 < AlDistance Then
                            'means it is closer
                            If CheckDistance > CheckDistance2 And CheckDistance < MaxDistance And CheckDistance2 > minDistance Then
                                Dim tmpbreaktwo As New List(Of Double)
                                tmpbreaktwo.Add(allstationsperLine(tmp0)(0))
                                tmpbreaktwo.Add(allstationsperLine(tmp0)(2))
                                tmpbreaktwo.Add(now)
                                tmpbreaktwo.Add(CheckDistance2)
                                tmpbreaktwo.Add(CheckDistance)
                                breakpoints.Add(tmpbreaktwo)
                            ElseIf CheckDistance2 > CheckDistance And CheckDistance2 < MaxDistance And CheckDistance > minDistance Then
                                Dim tmpbreaktwo As New List(Of Double)
                                tmpbreaktwo.Add(allstationsperLine(tmp0)(0))
                                tmpbreaktwo.Add(allstationsperLine(tmp0)(2))
                                tmpbreaktwo.Add(now)
                                tmpbreaktwo.Add(CheckDistance)
                                tmpbreaktwo.Add(CheckDistance2)
                                newbreakpoints.Add(tmpbreaktwo)
                            End If
                        End If
                        'Now sort them
                        For u = 0 To newbreakpoints.Count - 1
                            For t = u To newbreakpoints.Count - 1
                                If newbreakpoints(u)(3) > newbreakpoints(t)(3) Then
                                    Dim tmpbreaktwo As New List(Of Double)
                                    tmpbreaktwo.Add(newbreakpoints(u)(0))
                                    tmpbreaktwo.Add(newbreakpoints(u)(1))
                                    tmpbreaktwo.Add(newbreakpoints(u)(2))
                                    tmpbreaktwo.Add(newbreakpoints(u)(3))
                                    tmpbreaktwo.Add(newbreakpoints(u)(4))
                                    newbreakpoints(u) = newbreakpoints(t)
                                    newbreakpoints(t) = tmpbreaktwo
                                End If
                            Next
                        Next
                        For u = 0 To breakpoints.Count - 1
                            For t = u To breakpoints.Count - 1
                                If breakpoints(u)(3) > breakpoints(t)(3) Then
                                    Dim tmpbreaktwo As New List(Of Double)
                                    tmpbreaktwo.Add(breakpoints(u)(0))
                                    tmpbreaktwo.Add(breakpoints(u)(1))
                                    tmpbreaktwo.Add(breakpoints(u)(2))
                                    tmpbreaktwo.Add(breakpoints(u)(3))
                                    tmpbreaktwo.Add(breakpoints(u)(4))
                                    breakpoints(u) = breakpoints(t)
                                    breakpoints(t) = tmpbreaktwo
                                End If
                            Next
                        Next
                    End If
                Next
                Dim AvalibalekIDS As New List(Of Double)
                Dim AvailableTargetIDs2 As New List(Of Double)
                If breakpoints.Count > 0 Then
                    For Each pointtobreak In breakpoints
                        'Creat a new line here that is connected with secondest point
                        Dim breakalignment As Alignment = OldAlig.Clone(True)
                        Dim newclone As Alignment = CleanAligment.Clone(True)
                        breakalignment.Points = newclone.Points
                        breakalignment.Stations(CInt(pointtobreak(2))) = DesignRef.StationSettings.StationOptions(CInt(pointtobreak(0))).Segments(CInt(pointtobreak(1))).Clone
                        recreateAligment(DesignRef, breakalignment, PavementWidth)
                        Dim costall As Double = FastcalculateCost(breakalignment, A, DesignRef)
                        If Math.Abs(costall) < Math.Abs(existingcost) Then
                            OldAlig = breakalignment
                            existingcost = costall
                        End If
                    Next
                End If
                If newbreakpoints.Count > 0 Then
                    ' The same trial runs for candidates nearer the previous station, after all
                    ' breakpoints trials for this station.
                    For Each pointtobreak In newbreakpoints
                        'Creat a new line here that is connected with secondest point
                        Dim breakalignment As Alignment = OldAlig.Clone(True)
                        Dim newclone As Alignment = CleanAligment.Clone(True)
                        breakalignment.Points = newclone.Points
                        breakalignment.Stations(CInt(pointtobreak(2))) = DesignRef.StationSettings.StationOptions(CInt(pointtobreak(0))).Segments(CInt(pointtobreak(1))).Clone
                        recreateAligment(DesignRef, breakalignment, PavementWidth)
                        Dim costall As Double = FastcalculateCost(breakalignment, A, DesignRef)
                        If Math.Abs(costall) < Math.Abs(existingcost) Then
                            OldAlig = breakalignment
                            existingcost = costall
                        End If
                    Next
                End If

            Next
        End Sub
        ''' <summary>
        ''' Returns, in order and with duplicates kept, the rows of newpotentialbranches whose
        ''' column 0 equals column 0 of some row in oldbranchesidentified. No return type is
        ''' declared, so callers receive an Object.
        ''' </summary>
        Public Shared Function GetNewBranches(ByRef A As Alignment, ByRef DesignRef As CountryLookup.ProjectModel, ByRef oldbranchesidentified As List(Of List(Of Double)), ByRef newpotentialbranches As List(Of List(Of Double)), ByRef mindistance As Double)
            Dim breakpoints As New List(Of List(Of Double))
            For u = 0 To newpotentialbranches.Count - 1
                Dim isnewbranch As Boolean = False
                For t = 0 To oldbranchesidentified.Count - 1
                    If newpotentialbranches(u)(0) = oldbranchesidentified(t)(0) Then
                        isnewbranch = True
                    End If
                Next
                If isnewbranch Then
                    breakpoints.Add(newpotentialbranches(u))
                End If
            Next
            Return breakpoints
        End Function

        ''' <summary>
        ''' Call whenever you have to recalculate anything on the cost function.
        ''' </summary>
        Public Shared Sub smoothAligment(ByRef A As Alignment, Optional MySmoothTreshold As Double = 400.0)
            Dim bf As Alignment
            bf = My.Forms.FRM_RadiusAnalysis.CalculateAllAnglesCalled(MySmoothTreshold, A)
            ' On success, only the points are taken over and the rest of A is kept. On Nothing, A
            ' is set to Nothing, and because it is ByRef, the caller's variable becomes Nothing as
            ' well.
            If Not bf Is Nothing Then
                A.Points = bf.Points
            Else
                A = Nothing
            End If
        End Sub
        Public Shared Function FastcalculateCost(ByRef A As Alignment, ByRef M As StationPlanning.StationSettings, ByRef FT As CountryLookup.ProjectModel) As Double
            ' Wrapper over the weighted cost with both flags True, the same call used when a new
            ' subway line is costed.
            FastcalculateCost = StationPlanning.AlignmentOptimizer.ReturnWeightedCost(M, A, FT, True, True)
        End Function
    End Class
End Module
