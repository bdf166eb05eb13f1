Imports netDxf
Imports Newtonsoft.Json
Imports System.Dynamic
Imports System.Numerics
Imports System.Runtime.CompilerServices
Imports System.Text.Json
Imports System.Xml.Serialization
Imports CBIOS
Imports MathNet.Numerics.Distributions
Imports OpenTK
Imports OpenTK.Graphics.ES20

Partial Module AlignmentModule

    Partial Public Class AligmentBuilder

        ''' <summary>
        ''' προσπαθεί να δημιουργήσει όσο το δυνατόν περισσότερες παράλληλες μετρό γραμμές σύμφωνα με τα κριτήρια που ορίζει ο χρήστης
        ''' όσον αφορά την γεωμετρία και έκταση της περιοχής που χρησιμοποιούν για την προσπάθεια δημιουργίας γραμμών
        ''' </summary>
        ''' <param name="bb">Ο άξονας αναφοράς</param>
        ''' <param name="wx">Το δίκτυο</param>
        ''' <param name="myrad">η ακτίνα αναζήτησης σε m προς όλες τις κατευθύνσεις περιμετρικά του άξονα αναφοράς για την παρουσία
        ''' σιδηροδρομικού σταθμού, αν υπάρχει ΚΑΙ είναι προσβάσιμος σύμφωνα με το κρητήριο ΠΡΟΣΒΑΣΙΜΟΤΗΤΑΣ ΣΤΑΘΜΟΥ (από εμάς τον ορισμένο) 
        ''' τότε ο σταθμός θα είναι υποψήφιος για δημιουργία άξονα</param>
        Public Shared Sub CreateSubwayAlignmentsNearAligment(ByRef bb As Alignment, ByRef wx As CountryLookup.ProjectModel, Optional mymindistance As Double = 0, Optional myrad As Double = 100, Optional mypointhatch As Double = 200,
        Optional mystationradius As Double = 200, Optional mystationminradiushatch As Double = 500, Optional mystationmaxradiushatch As Double = 1500, Optional multpcase As Boolean = False, Optional acceptablecost As Double = -1, Optional costcolor As Integer = 0)

            Dim firstp As SlabReinforcement.SlabPoint
            Dim lastp As SlabReinforcement.SlabPoint
            Dim mystations As New List(Of StationPlanning.StationCandidate)
            Dim mystartstations As New List(Of StationPlanning.StationCandidate)
            Dim myendstations As New List(Of StationPlanning.StationCandidate)
            ' Each myV row is [station option index, distance from the station reference point to
            ' its projection on the segment, index of the station segment best aligned with that
            ' segment, signed angle difference of that segment].
            Dim myV As New List(Of List(Of Double))

            firstp = New SlabReinforcement.SlabPoint
            lastp = New SlabReinforcement.SlabPoint
            Dim mystationshatches As New List(Of Integer)
            ' myV2 receives the myV rows that survive the close-station filter. myV4 and myV3 hold
            ' [station index, distance] rows for stations near the first and the last vertex of
            ' bb.
            Dim myV2 As New List(Of List(Of Double))
            Dim myV3 As New List(Of List(Of Double))
            Dim myV4 As New List(Of List(Of Double))
            ' aa starts as a clone of bb with its points and stations emptied. The new line is
            ' built only from station reference points, and bb itself is not edited by this
            ' routine.
            Dim aa As Alignment = bb.Clone(True)
            aa.Points.Clear()

            aa.Stations.Clear()
            firstp = bb.Points(0).Point
            lastp = bb.Points(bb.Points.Count - 1).Point

            ' Each station option is tested against both ends of bb using the reference point of
            ' its first segment. A station within mypointhatch of the first vertex becomes a start
            ' candidate, and one within mypointhatch of the last vertex becomes an end candidate.
            ' A station close to both ends lands in both lists.
            For w = 0 To wx.StationSettings.StationOptions.Count - 1
                Dim testp As SlabReinforcement.SlabPoint = wx.StationSettings.StationOptions(w).Segments(0).PointOfRef
                If GeometryHelpers.Node_Distance(firstp, testp) <= mypointhatch Then
                    Dim myvalue As Double = GeometryHelpers.Node_Distance(firstp, testp)
                    Dim myl As New List(Of Double)
                    myl.Add(w)
                    myl.Add(myvalue)
                    myV4.Add(myl)
                End If

                If GeometryHelpers.Node_Distance(lastp, testp) <= mypointhatch Then
                    Dim myvalue As Double = GeometryHelpers.Node_Distance(lastp, testp)
                    Dim myl As New List(Of Double)
                    myl.Add(w)
                    myl.Add(myvalue)
                    myV3.Add(myl)
                End If
            Next

            ' taksinomhsh
            For i = 0 To myV4.Count - 1
                ' Exchange sort ascending by distance, so index 0 is the nearest candidate.
                ' Example with distances 150, 40, 90: pass i=0 swaps 150 and 40, then pass i=1
                ' swaps 150 and 90, giving 40, 90, 150. Because j starts at i, a row is compared
                ' with itself without effect.
                For j = i To myV4.Count - 1
                    If myV4(i)(1) > myV4(j)(1) Then
                        Dim swapRow As New List(Of Double)
                        swapRow.Add(myV4(i)(0))
                        swapRow.Add(myV4(i)(1))
                        myV4(i) = myV4(j)
                        myV4(j) = swapRow

                    End If
                Next
            Next
            ' Same ascending sort for the end candidates, so myV3(0) is the station nearest the
            ' last vertex.
            For i = 0 To myV3.Count - 1
                For j = i To myV3.Count - 1
                    If myV3(i)(1) > myV3(j)(1) Then
                        Dim swapRow As New List(Of Double)
                        swapRow.Add(myV3(i)(0))
                        swapRow.Add(myV3(i)(1))
                        myV3(i) = myV3(j)
                        myV3(j) = swapRow

                    End If
                Next
            Next

            ' mystartstations and myendstations follow the sorted order. The later indices mystat1
            ' and mystat2 therefore point at the same candidate both in myV4/myV3 and in these
            ' lists.
            For i = 0 To myV4.Count - 1
                mystartstations.Add(wx.StationSettings.StationOptions(CInt(myV4(i)(0))))
            Next

            For i = 0 To myV3.Count - 1
                myendstations.Add(wx.StationSettings.StationOptions(CInt(myV3(i)(0))))
            Next

            ' Walk every segment of bb (vertex i-1 to vertex i) and test each station option
            ' against it.
            For i = 1 To bb.Points.Count - 1
                Dim thisp As SlabReinforcement.SlabPoint = bb.Points(i - 1).Point
                Dim thisp2 As SlabReinforcement.SlabPoint = bb.Points(i).Point

                For ww = 0 To wx.StationSettings.StationOptions.Count - 1

                    ' mystationshatches holds the indices already accepted. A station therefore
                    ' enters myV only once, attached to the first segment of bb it qualifies for.
                    Dim p7 As Boolean = True
                    For Each pp As Integer In mystationshatches
                        If pp = ww Then
                            p7 = False
                        End If
                    Next

                    If p7 = True Then

                        Dim thispointofref As SlabReinforcement.SlabPoint = wx.StationSettings.StationOptions(ww).Segments(0).PointOfRef
                        ' When the helper accepts the station for this segment, record how far the
                        ' station lies from the segment line and which of its own segments runs
                        ' most nearly parallel to it.
                        If GetAligmentsNearAligment(wx, thisp, thisp2, thispointofref, mymindistance, myrad, mystationminradiushatch) Then
                            Dim projectedp As SlabReinforcement.SlabPoint = ProjectPointToLine(thisp, thisp2, thispointofref)
                            Dim distanceprojected As Double = Math.Abs(GeometryHelpers.Node_Distance(thispointofref, projectedp))
                            Dim listV As New List(Of Double)
                            ' One angle difference is computed per station segment, between the
                            ' bearing of its obstacle-node pair and the bearing of the bb segment.
                            ' The loop bound is Segments.Count, so Obstacles and Nodes need at
                            ' least as many entries.
                            For pdi = 0 To wx.StationSettings.StationOptions(ww).Segments.Count - 1
                                Dim b4 As Double = GeometryHelpers.FindAnglefromX(wx.StationSettings.StationOptions(ww).Obstacles(pdi), wx.StationSettings.StationOptions(ww).Nodes(pdi))
                                Dim a4 As Double = GeometryHelpers.FindAnglefromX(thisp, thisp2)
                                listV.Add(AnglesDif(b4, a4))
                            Next
                            ' Keep the difference with the smallest magnitude but store it with
                            ' its sign. Example: listV = -30, 12, 45 gives indexV 1 and value 12.
                            ' The start value 200 is replaced by any difference under 200 in
                            ' magnitude; if none is, indexV stays -1.
                            Dim smallestAngleValue As Double = 200
                            Dim indexV As Integer = -1
                            For pdxi = 0 To listV.Count - 1
                                If Math.Abs(listV(pdxi)) < Math.Abs(smallestAngleValue) Then
                                    indexV = pdxi
                                    smallestAngleValue = listV(pdxi)
                                End If
                            Next

                            Dim mystationrow As New List(Of Double)
                            mystationrow.Add(ww)
                            mystationrow.Add(distanceprojected)
                            mystationrow.Add(indexV)
                            mystationrow.Add(smallestAngleValue)
                            myV.Add(mystationrow)

                            mystations.Add(wx.StationSettings.StationOptions(ww))
                            mystationshatches.Add(ww)
                        End If

                    End If

                Next
            Next
            ' clear close stations

            For myv1 = 0 To myV.Count - 1
                ' A row is kept unless, with at least one other row present, its column 2 exceeds
                ' mysd. It is also dropped if ClearCloseStations returns 3 against another row
                ' whose column 2 is at most mysd. A lone row is always kept.
                Dim mySolve As Boolean = True
                Const mysd As Double = 100

                For mRow1 = 0 To myV.Count - 1
                    If myv1 <> mRow1 Then
                        If myV(myv1)(2) > (mysd) Then
                            mySolve = False
                            Exit For
                        End If
                        If myV(mRow1)(2) <= mysd Then
                            Dim myProjection As Integer = ClearCloseStations(wx.StationSettings.StationOptions(CInt(myV(myv1)(0))), wx.StationSettings.StationOptions(CInt(myV(mRow1)(0))), myV(myv1)(2), myV(mRow1)(2), mysd)
                            If myProjection = 3 Then
                                mySolve = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                If mySolve = True Then
                    myV2.Add(myV(myv1))
                End If
            Next

            ' Sort the survivors ascending by projected distance. All four columns move together,
            ' so each row stays consistent.
            For i = 0 To myV2.Count - 1
                For j = i To myV2.Count - 1
                    If myV2(i)(1) > myV2(j)(1) Then
                        Dim swapRow As New List(Of Double)
                        swapRow.Add(myV2(i)(0))
                        swapRow.Add(myV2(i)(1))
                        swapRow.Add(myV2(i)(2)) ' index i
                        swapRow.Add(myV2(i)(3)) ' angle i
                        myV2(i) = myV2(j)
                        myV2(j) = swapRow

                    End If
                Next
            Next

            ' Color the chosen segment of each surviving station. Column 2 must be a valid segment
            ' index at this point.
            For i = 0 To myV2.Count - 1
                wx.StationSettings.StationOptions(CInt(myV2(i)(0))).Segments(CInt(myV2(i)(2))).MyColor = Color.Olive
            Next

            ' mystep starts at 1500/135, about 11.1, and is passed as the maximum of the break
            ' window, while mystationradius is its minimum. With a minimum of 200, the window
            ' (200, mystep) stays empty until mystep has been widened.
            Dim myoriginal As Double = 1500.0
            Dim mystep As Double = myoriginal / 135
            Dim faseselegxou As Integer = 0

            ' Whatever the caller passed, the station radius is 200 from here on. This value feeds
            ' the break window, the radius analysis call and every recursive call made below.
            mystationradius = 200

            Dim mystat1 As Integer = 0
            Dim mystat2 As Integer = 0

            Dim myStationsOption1 As New List(Of Integer)
            Dim myStationsOption2 As New List(Of Integer)

            ' A chain is attempted only when there is at least one start and one end candidate.
            ' Otherwise aa keeps no points and the costing block further down is skipped.
            If myV4.Count > 0 And myV3.Count > 0 Then
                While True ' crete new aligment

                    Dim testStation As Integer = CInt(myV4(mystat1)(0))
                    Dim testEndStation As Integer = CInt(myV3(mystat2)(0))
                    myStationsOption1.Add(testStation)
                    ' Keep chaining from the last station in myStationsOption1 toward the current
                    ' end candidate while the returned status is below 1. Status 0 appends an
                    ' intermediate station and loops again; status 1 appends the end station and
                    ' stops; status 2 appends the current station again and stops.
                    While (faseselegxou < 1)
                        Dim myVV As List(Of Integer) = CType(CreateCloserAligment2(wx, myStationsOption1(myStationsOption1.Count - 1), testEndStation, myV2, myStationsOption2, mystationradius, mystep), List(Of Integer))
                        faseselegxou = myVV(1)
                        myStationsOption1.Add(myVV(0))
                    End While

                    ' Retry ladder on status 3. First widen the step by 11 while it is below 1500
                    ' (11.1, 122.2, 1344.4, 14814.8). Then move to the next end candidate with the
                    ' step reset, and then to the next start candidate with the end index back at
                    ' 0. Each retry clears the chain; any other status ends the search.
                    If faseselegxou = 3 And mystep < myoriginal Then
                        faseselegxou = 0
                        mystep = mystep * 11
                        myStationsOption1.Clear()
                    ElseIf faseselegxou = 3 And mystat2 <> myV3.Count - 1 Then
                        faseselegxou = 0
                        mystat2 = mystat2 + 1
                        mystep = myoriginal / 135
                        myStationsOption1.Clear()
                    ElseIf faseselegxou = 3 And mystat1 <> myV4.Count - 1 Then
                        faseselegxou = 0
                        mystat2 = 0
                        mystat1 = mystat1 + 1
                        mystep = myoriginal / 135
                        myStationsOption1.Clear()
                    Else
                        Exit While
                    End If

                End While
                ' Status 1 means the chain reached the end station. aa gets one vertex per chained
                ' station, taken from a clone of that station's first segment reference point.
                If faseselegxou = 1 Then
                    For i = 0 To myStationsOption1.Count - 1

                        Dim newPoint As New AlignmentPoint
                        Dim myp As SlabReinforcement.SlabPoint

                        myp = wx.StationSettings.StationOptions(myStationsOption1(i)).Segments(0).PointOfRef

                        newPoint.Point = myp.Clone
                        aa.Points.Add(newPoint)

                    Next

                    ' costcolor values 0 to 2 pick a provisional color; any other value leaves the
                    ' color copied from bb.
                    Select Case costcolor
                        Case 0
                            aa.MyColor = Color.SpringGreen
                        Case 1
                            aa.MyColor = Color.LightGoldenrodYellow
                        Case 2
                            aa.MyColor = Color.IndianRed
                    End Select
                    Dim absevca3 As Alignment = CType(My.Forms.FRM_RadiusAnalysis.CalculateAllAnglesCalled(mystationradius, aa), Alignment)

                    ' Before aa is appended, every alignment whose name contains VT followed by
                    ' costcolor is removed, so each run replaces the previous result for that
                    ' color. Because Contains is used, costcolor 1 also removes a name such as
                    ' VT10. aa ends up last in wx.Alignments, which the costing block below relies
                    ' on.
                    If Not (aa Is Nothing) Then
                        aa.MyColor = Color.DarkBlue

                        ' Flags are collected first and removal runs from the end. This way,
                        ' indices still to be visited are not shifted by earlier removals.
                        Dim myvrindices As New List(Of Boolean)
                        For myj = 0 To wx.Alignments.Count - 1
                            If wx.Alignments(myj).Name.Contains("VT" & costcolor) Then
                                myvrindices.Add(True)
                            Else
                                myvrindices.Add(False)
                            End If
                        Next
                        For myj = myvrindices.Count - 1 To 0 Step -1
                            If myvrindices(myj) = True Then
                                wx.Alignments.Remove(wx.Alignments(myj))
                            End If
                        Next

                        wx.Alignments.Add(aa)
                    End If

                ElseIf multpcase = False Then
                    ' When no chain was found in a top-level call, retry once with myrad
                    ' multiplied by 11 (100 becomes 1100). Passing multpcase True keeps that retry
                    ' from recursing again.
                    CreateSubwayAlignmentsNearAligment(bb, wx, mymindistance, myrad * 11, mypointhatch, mystationradius, mystationminradiushatch, mystationmaxradiushatch, True, acceptablecost)
                Else
                    MsgBox("ßßßßßß10267", MsgBoxStyle.Exclamation)
                End If
            End If

            ' This is the cost handed to the two offset runs at the end. It stays 8 unless a new
            ' line was built in a top-level call.
            Dim newaligmentaacosts As Double = 8
            If aa.Points.Count > 0 Then
                Dim mymindist As Double = wx.StationSettings.MinDistanceBetweenStations
                Dim mymaxdist As Double = wx.StationSettings.MaxDistanceBetweenStations
                ' The greedy builder returns row indices into myV2, not station indices, for the
                ' intermediate stations between the chosen start and end candidates. An empty list
                ' means it did not reach the end.
                Dim mygenerated As List(Of Integer) = GenerateStationsForGivenLine2(wx, myV2, myV4(mystat1)(0), myV3(mystat2)(0), mymindist, mymaxdist)
                Dim mynewstations As New List(Of StationPlanning.StationCandidate)
                If mygenerated.Count = 0 Then
                    MsgBox("ßßßßßß", MsgBoxStyle.Exclamation)
                Else
                    For i = 0 To mygenerated.Count - 1
                        If mygenerated(i) > -1 Then
                            ' Each generated row becomes a one-segment candidate. It holds the
                            ' segment named by column 2, plus the road reference, node and
                            ' obstacle at the same index.
                            Dim mynewstation As New StationPlanning.StationCandidate
                            mynewstation.Segments.Add(wx.StationSettings.StationOptions(CInt(myV2(mygenerated(i))(0))).Segments(CInt(myV2(mygenerated(i))(2))).Clone)
                            mynewstation.RoadRefs.Add(wx.StationSettings.StationOptions(CInt(myV2(mygenerated(i))(0))).RoadRefs(CInt(myV2(mygenerated(i))(2))))
                            mynewstation.Nodes.Add(wx.StationSettings.StationOptions(CInt(myV2(mygenerated(i))(0))).Nodes(CInt(myV2(mygenerated(i))(2))).Clone)
                            mynewstation.Obstacles.Add(wx.StationSettings.StationOptions(CInt(myV2(mygenerated(i))(0))).Obstacles(CInt(myV2(mygenerated(i))(2))).Clone)
                            mynewstations.Add(mynewstation)
                        End If
                    Next
                End If
                ' The replacement station lists are assigned on the clone. Before costing, the
                ' last alignment receives red start and end stations with cyan intermediates.
                Dim mysettings As StationPlanning.StationSettings = wx.StationSettings.Clone
                generatestationsforaligment(wx.Alignments(wx.Alignments.Count - 1), mystartstations(mystat1), myendstations(mystat2), mynewstations)
                mysettings.EndStations = myendstations
                mysettings.StartStations = mystartstations
                mysettings.StationOptions = mynewstations
                ' The cost is computed once here for the message and again after naming and
                ' coloring; only the second value is kept.
                Dim mycost As Double = StationPlanning.AlignmentOptimizer.ReturnWeightedCost(mysettings, wx.Alignments(wx.Alignments.Count - 1), wx, True, True)
                MsgBox("ßßßßßß" & FormatCurrency(Math.Abs(mycost), 3))
                ' Naming and tagging the line VT plus costcolor lets the name-based removal above
                ' find it on a later run.
                wx.Alignments(wx.Alignments.Count - 1).Name = "VT" & costcolor
                wx.Alignments(wx.Alignments.Count - 1).TAG = "VT" & costcolor
                ' costcolor 0 to 10 each map to a final color; any other value leaves the DarkBlue
                ' set earlier.
                Select Case costcolor
                    Case 0
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.SpringGreen
                    Case 1
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.LightGoldenrodYellow
                    Case 2
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.IndianRed
                    Case 3
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.Yellow
                    Case 4
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.Red
                    Case 5
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkCyan
                    Case 6
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkBlue
                    Case 7
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkGray
                    Case 8
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkGreen
                    Case 9
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkKhaki
                    Case 10
                        wx.Alignments(wx.Alignments.Count - 1).MyColor = Color.DarkOrange
                End Select
                mycost = StationPlanning.AlignmentOptimizer.ReturnWeightedCost(mysettings, wx.Alignments(wx.Alignments.Count - 1), wx, True, True)
                If multpcase = False Then
                    newaligmentaacosts = mycost
                End If
            End If

            ' Two offset copies of bb move every vertex by mypointhatch times 11 in both X and Y.
            ' With the default 200, that is 2200 on each axis, about 3111 diagonally: one copy
            ' shifts in the positive direction and one in the negative.
            Dim plusClone As Alignment = bb.Clone(True)
            Dim minusClone As Alignment = bb.Clone(True)

            For i = 0 To plusClone.Points.Count - 1
                plusClone.Points(i).Point.X = plusClone.Points(i).Point.X + mypointhatch * 11
                plusClone.Points(i).Point.Y = plusClone.Points(i).Point.Y + mypointhatch * 11
            Next
            For i = 0 To minusClone.Points.Count - 1
                minusClone.Points(i).Point.X = minusClone.Points(i).Point.X - mypointhatch * 11
                minusClone.Points(i).Point.Y = minusClone.Points(i).Point.Y - mypointhatch * 11
            Next
            ' Only the top-level call launches the offset runs. They get multpcase True, so they
            ' neither retry nor offset again, with costcolor 1 for the negative copy and 3 for the
            ' positive one.
            If multpcase = False Then

                CreateSubwayAlignmentsNearAligment(minusClone, wx, mymindistance, myrad, mypointhatch, mystationradius, mystationminradiushatch, mystationmaxradiushatch, True, newaligmentaacosts, 1)
                CreateSubwayAlignmentsNearAligment(plusClone, wx, mymindistance, myrad, mypointhatch, mystationradius, mystationminradiushatch, mystationmaxradiushatch, True, newaligmentaacosts, 3)
            End If

        End Sub

    End Class

End Module
