''' <summary>
''' Holds groups of SupportElement items together with their tags, categories and plan bounds, and
''' offers shared helpers that act on a whole List(Of SupportGroup). Groups are cloned, saved to and
''' loaded from XML, hit-tested for selection highlighting and kept in step with stage insertion and
''' deletion. Much of the code builds String(,) summary tables indexed (row, column): column 0 holds
''' headers and each further column comes from one group or one Type 4 element. Loading restores the
''' shared TagCounter before any groups, so tags made afterwards by GetNextTag carry on from the
''' saved counter value.
''' </summary>
Module SupportGroupUtils

    Public Class SupportGroup
        ''' <summary>
        ''' Display name; written to XML and placed in row 0 of every summary table column this
        ''' group fills.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' String identifier matched by ReturnFromTag; it is set only when the constructor is asked
        ''' for one, by Clone, or by ReadXML, so a plain New leaves it Nothing.
        ''' </summary>
        Public TAG As String
        ''' <summary>
        ''' Each element's StartNode feeds SetDrawLimits, and elements with Type 4 are the ones the
        ''' summary tables and the GetMax/GetMin helpers read.
        ''' </summary>
        Public Items As List(Of SupportElement) 'Ομάδαα στοιχείων έδρασης των επιφανειών
        ''' <summary>
        ''' Integer compared for equality by ReturnListFromCategoryMatch; starts at ZeroValue and is
        ''' round-tripped through XML.
        ''' </summary>
        Public CATEGORY As Integer
        Public Const ZeroValue As Integer = 0
        Public Const OneValue As Integer = 1
        ''' <summary>
        ''' Ελάχιστη συντεταγμένη X της ομάδας των στοιχείων έδρασης
        ''' </summary>
        ''' <remarks></remarks>
        Public Nmin As NodeTools.Node
        ''' <summary>
        ''' Μέγιστη συντεταγμένη X της ομάδας των στοιχείων έδρασης
        ''' </summary>
        ''' <remarks></remarks>
        Public Nmax As NodeTools.Node
        ''' <summary>
        ''' Shared by every instance: GetNextTag increments it before use, so starting at -1 gives
        ''' "0" as the first tag, and ReadXMLlist overwrites it from the saved TAGgen element.
        ''' </summary>
        Public Shared TagCounter As Integer = -1

        ''' <summary>
        ''' Items starts empty and both bound nodes are fresh, so SetDrawLimits or ReadXML must run
        ''' before the bounds describe any items.
        ''' </summary>
        Public Sub New(Optional ByVal GetUniqueTAG As Boolean = False)
            Items = New List(Of SupportElement)
            CATEGORY = ZeroValue
            Nmin = New NodeTools.Node(False)
            Nmax = New NodeTools.Node(False)
            If GetUniqueTAG Then
                TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Makes a new group with its own Items list; each element is copied through
        ''' SupportElement.CopyTo with the same KeepTag flag, so element tags follow the same rule
        ''' as the group tag. Nmin and Nmax are not copied: the clone keeps the fresh nodes from its
        ''' constructor until SetDrawLimits runs on it.
        ''' </summary>
        Public Function Clone(KeepTag As Boolean) As SupportGroup
            ' False here so no tag is consumed before the KeepTag choice below; otherwise a
            ' KeepTag=False clone would advance TagCounter twice.
            Dim myB As New SupportGroup(False)
            If Not KeepTag Then
                myB.TAG = GetNextTag()
            Else
                myB.TAG = TAG
            End If

            myB.Name = Name
            myB.CATEGORY = CATEGORY

            For Each SE As SupportElement In Items
                Dim myC As New SupportElement
                SE.CopyTo(myC, KeepTag)
                myB.Items.Add(myC)
            Next
            Return myB
        End Function
        ''' <summary>
        ''' Clones with KeepTag=True, so tags in the copy equal those in the source and tag lookups
        ''' give matching groups in either list.
        ''' </summary>
        Public Shared Function CloneList(ByRef myList As List(Of SupportGroup)) As List(Of SupportGroup)
            Dim myNewList As New List(Of SupportGroup)
            For Each element As SupportGroup In myList
                myNewList.Add(element.Clone(True))
            Next
            Return myNewList
        End Function


        ''' <summary>
        ''' Although an instance method, it advances the shared counter, so tags stay unique across
        ''' all groups created in the session; e.g. a counter at 4 becomes 5 and "5" is returned.
        ''' </summary>
        Public Function GetNextTag() As String
            TagCounter += 1
            Return "" & TagCounter
        End Function
        ''' <summary>
        ''' Linear scan returning the first group whose TAG equals iTAG, or Nothing when none
        ''' matches; with duplicate tags later groups are never found.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef myList As List(Of SupportGroup), ByRef iTAG As String) As SupportGroup
            For Each obj As SupportGroup In myList
                If obj.TAG = iTAG Then
                    Return obj
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the GenName element, its ID attribute, then TAGgen before the groups, so a reader
        ''' meets the counter first; every group element is given the same ID as the list.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef myList As List(Of SupportGroup), ByRef ID As String, Optional GenName As String = "SupportElementGroupList")
            w.WriteStartElement(GenName)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TAGgen", SupportGroup.TagCounter)
            Dim myCount As Integer = -1
            For Each element As SupportGroup In myList
                myCount += 1
                element.WriteToXML(w, ID, "SupportElementGroup")
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Node is the child list of the saved list element. myList is replaced with a new list
        ''' through ByRef, so the caller's earlier list is not cleared or altered; element names
        ''' other than TAGgen and SupportElementGroup are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef Node As Xml.XmlNodeList, ByRef myList As List(Of SupportGroup))
            myList = New List(Of SupportGroup)
            For Each ChildNode As Xml.XmlNode In Node
                Select Case ChildNode.LocalName
                    Case "TAGgen"
                        ' InnerText is converted implicitly to Integer, so a non-numeric value
                        ' here makes the load throw.
                        SupportGroup.TagCounter = ChildNode.InnerText

                    Case "SupportElementGroup"
                        Dim myB As New SupportGroup(False)
                        myB.ReadXML(ChildNode.ChildNodes)
                        myList.Add(myB)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' CATEGORY is written as text through implicit conversion; each element gets its
        ''' zero-based position in Items as the index argument.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "SupportElementGroup")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("CATEGORY", CATEGORY)
            Dim indx As Integer = -1
            For Each obj As SupportElement In Items
                indx += 1
                obj.WriteToXML(w, indx)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Items is cleared first so reading into an existing group replaces rather than appends;
        ''' Name, TAG and CATEGORY keep their old values when their elements are absent.
        ''' </summary>
        Sub ReadXML(ByRef Node As Xml.XmlNodeList)
            Items.Clear()
            For Each chieldNode As Xml.XmlNode In Node
                Select Case chieldNode.LocalName
                    Case "Name"
                        Name = chieldNode.InnerText
                    Case "TAG"
                        TAG = chieldNode.InnerText
                    Case "CATEGORY"
                        CATEGORY = chieldNode.InnerText
                    Case "SupportElement"
                        Dim myB As New SupportElement
                        myB.ReadFromXML(chieldNode.ChildNodes)
                        Items.Add(myB)
                End Select
            Next
            ' Recomputes the bounds so a loaded group is ready for IsWithinViewLimits without a
            ' further call.
            SetDrawLimits()
        End Sub
        ''' <summary>
        ''' Ορισμός οριακών διαστάσεων της ομάδας στοιχείων έδρασης
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetDrawLimits()
            ' With no items the box is inverted (min 5000, max -5000), so IsWithinViewLimits
            ' rejects it whenever the view's Xmin is above -5000.
            If Items.Count = 0 Then
                Nmin.X = 5000
                Nmax.X = -5000
                Nmin.Y = 5000
                Nmax.Y = -5000
            Else
                ' The bounds become clones of the first element's start node, so later Min/Max
                ' updates never move that node; only StartNode positions are considered, not any
                ' other node of an element.
                Nmin = Items(0).StartNode.Clone(False)
                Nmax = Items(0).StartNode.Clone(False)
                For Each element As SupportElement In Items
                    Nmin.X = Math.Min(Nmin.X, element.StartNode.X)
                    Nmin.Y = Math.Min(Nmin.Y, element.StartNode.Y)
                    Nmax.X = Math.Max(Nmax.X, element.StartNode.X)
                    Nmax.Y = Math.Max(Nmax.Y, element.StartNode.Y)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Applies a one-stage range by passing vStart as both start and end to each element.
        ''' </summary>
        Public Sub SetActive(ByRef vStart As Integer, ByRef vActive As Boolean)
            For Each element As SupportElement In Items
                element.SetActive(vStart, vStart, vActive)
            Next

        End Sub
        Public Sub SetActive(ByRef vStart As Integer, ByRef vEnd As Integer, ByRef vActive As Boolean)
            For Each element As SupportElement In Items
                element.SetActive(vStart, vEnd, vActive)
            Next

        End Sub
        ''' <summary>
        ''' Axis-aligned overlap test between the group bounds and the view rectangle. Comparisons
        ''' are strict, so a box that only touches an edge counts as visible: with Nmax.X = 5 and
        ''' Limits.Xmin = 5 the first test does not reject it.
        ''' </summary>
        Public Function IsWithinViewLimits(ByRef Limits As GraphSettings) As Boolean
            If Items.Count > 0 Then
                ' Bounds that are all exactly zero on a non-empty group are treated as never
                ' computed and rebuilt before testing.
                If Nmax.X = 0.0# And Nmin.X = 0.0# And Nmax.Y = 0.0# And Nmin.Y = 0.0# Then
                    'To happens when a new file is selected without saving the previous one
                    SetDrawLimits()
                End If
            End If

            If Nmax.X < Limits.Xmin Then Return False
            If Nmax.Y < Limits.Ymin Then Return False
            If Nmin.X > Limits.Xmax Then Return False
            If Nmin.Y > Limits.Ymax Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Any exception from RemoveAt, such as an index outside 0 to Items.Count - 1, is discarded
        ''' and Items stays unchanged.
        ''' </summary>
        Public Sub DeleteItem(ByRef indx As Integer)
            Try
                Items.RemoveAt(indx)
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Hit-tests every element against the vStart..vEnd range, highlighting detected ones and
        ''' clearing the highlight on the rest. ResetItem is only ever set True here, whenever a
        ''' highlight state changes, so the caller must set it False first. Each hit is recorded as
        ''' ItemId = group index and StartValue = element index. Returns Nothing for a null or empty
        ''' list and an empty list when nothing is detected.
        ''' </summary>
        Public Shared Function ReturnDetectedItemList(ByRef vStart As Integer, ByRef vEnd As Integer, ByRef myList As List(Of SupportGroup), ByRef ResetItem As Boolean, ByRef ReturnFirst As Boolean, ByRef SeekCategory As Boolean, ByRef PickedCategories As List(Of Integer)) As List(Of PairItemSelection)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing

            Dim myB As New List(Of PairItemSelection)
            If SeekCategory Then
                ' PickedCategories entries are used directly as positions in myList, not compared
                ' with CATEGORY; an entry outside the list's range throws.
                For Each indx As Integer In PickedCategories
                    If myList(indx).Items.Count > 0 Then
                        For i = 0 To myList(indx).Items.Count - 1
                            If myList(indx).Items(i).MyDetect.IsDetected(vStart, vEnd) Then
                                If Not myList(indx).Items(i).MyDetect.IsHighlighted Then ResetItem = True
                                myList(indx).Items(i).MyDetect.IsHighlighted = True
                                myB.Add(New PairItemSelection With {.ItemId = indx, .StartValue = i})
                                ' Returning on the first hit leaves every later element's
                                ' highlight untouched, so stale highlights can remain after a
                                ' ReturnFirst call.
                                If ReturnFirst Then Return myB
                            Else
                                If myList(indx).Items(i).MyDetect.IsHighlighted Then ResetItem = True
                                myList(indx).Items(i).MyDetect.IsHighlighted = False
                            End If
                        Next
                    End If
                Next
            Else
                For iClass As Integer = 0 To myList.Count - 1
                    If myList(iClass).Items.Count > 0 Then
                        For i = 0 To myList(iClass).Items.Count - 1
                            If myList(iClass).Items(i).MyDetect.IsDetected(vStart, vEnd) Then
                                If Not myList(iClass).Items(i).MyDetect.IsHighlighted Then ResetItem = True
                                myList(iClass).Items(i).MyDetect.IsHighlighted = True
                                myB.Add(New PairItemSelection With {.ItemId = iClass, .StartValue = i})
                                If ReturnFirst Then Return myB
                            Else
                                If myList(iClass).Items(i).MyDetect.IsHighlighted Then ResetItem = True
                                myList(iClass).Items(i).MyDetect.IsHighlighted = False
                            End If
                        Next
                    End If
                Next
            End If
            Return myB
        End Function

#Region "STAGE"
        Public Sub AddStage(ByRef vStart As Integer)
            For Each element As SupportElement In Items
                element.AddStage(vStart)
            Next
        End Sub
        ''' <summary>
        ''' Null-safe wrapper that forwards the stage to every group, which forwards it to each of
        ''' its elements.
        ''' </summary>
        Public Shared Sub AddStage(ByRef vStart As Integer, ByRef myList As List(Of SupportGroup))
            If myList Is Nothing Then Exit Sub
            For Each element In myList
                element.AddStage(vStart)
            Next
        End Sub
        ''' <summary>
        ''' Forwards the stage deletion to every group; myList must not be Nothing.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef vStart As Integer, ByRef myList As List(Of SupportGroup))
            For Each element In myList
                element.DeleteStage(vStart)
            Next

        End Sub
        Public Sub DeleteStage(ByRef vStart As Integer)
            For Each element As SupportElement In Items
                ' Each element is given its own last StageInput index as the second argument, so
                ' elements with different stage counts are each handled against their own range.
                element.DeleteStage(vStart, element.StageInput.Count - 1)
            Next
        End Sub
        Public Sub InsertStage(ByRef vStart As Integer)
            For Each element As SupportElement In Items
                element.InsertStage(vStart)
            Next
        End Sub
        ''' <summary>
        ''' Forwards the insertion to every group in order; myList must not be Nothing.
        ''' </summary>
        Public Shared Sub InsertStage(ByRef vStart As Integer, ByRef myList As List(Of SupportGroup))
            For Each element As SupportGroup In myList
                element.InsertStage(vStart)
            Next

        End Sub
#End Region
        ''' <summary>
        ''' Returns Nothing for a null or empty input; otherwise a new list, possibly empty, holding
        ''' the same group objects (not clones) whose CATEGORY equals iCategory.
        ''' </summary>
        Public Shared Function ReturnListFromCategoryMatch(ByRef myList As List(Of SupportGroup), ByRef iCategory As Integer) As List(Of SupportGroup)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing

            Dim myB As New List(Of SupportGroup)

            For Each element As SupportGroup In myList
                If element.CATEGORY = iCategory Then myB.Add(element)
            Next
            Return myB
        End Function
        Public Shared Sub ResetDetailedSection(ByRef myList As List(Of SupportGroup), ByRef gr As ProjectModel)
            If myList Is Nothing Then Return
            For Each element As SupportGroup In myList
                element.ResetDetailedSection(gr)
            Next
        End Sub
        ''' <summary>
        ''' Only Type 4 elements have their Footing reset; all other types are left as they are.
        ''' </summary>
        Public Sub ResetDetailedSection(ByRef gr As ProjectModel)
            For Each obj As SupportElement In Items
                Select Case obj.Type
                    Case 4
                        obj.Footing.ResetDetailedSection(gr)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Searches the groups in list order and returns the first element whose tag matches, or
        ''' Nothing when no group holds one.
        ''' </summary>
        Public Shared Function ReturnSupportElementFromTag(ByRef myList As List(Of SupportGroup), ByRef iTAG As String) As SupportElement
            For Each se As SupportGroup In myList
                Dim mySE As SupportElement = SupportElement.ReturnFromTag(se.Items, iTAG)
                If mySE IsNot Nothing Then Return mySE
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a scale value from active Type 4 elements that have StressPoints. For each one,
        ''' the horizontal base shear resultant is taken against the running value, and then the
        ''' axial part Tmax·|cos(angle)·Paxial| is added on top. For example, with VBOT_XX = 3 and
        ''' VBOT_YY = 4 the resultant is 5; if myMax is 0, myV is 5 and the added term follows from
        ''' the element's angle and Paxial.
        ''' </summary>
        Public Shared Function ReturnPlanReactScaleGetVmax(ByRef Stage As Integer, ByRef mySE As List(Of SupportGroup)) As Double
            Dim myMax As Double = 0.0#
            For Each se As SupportGroup In mySE
                For Each element As SupportElement In se.Items
                    If element.IsActive(Stage) Then
                        Select Case element.Type
                            Case 4
                                If element.Results.StressPoints IsNot Nothing Then
                                    ' Clamps the stage to the last stored StressPoints index; e.g.
                                    ' Stage 7 with upper bound 4 reads entry 4. An empty array
                                    ' gives -1 and is skipped by the next test.
                                    Dim myCheckStage As Integer = Math.Min(Stage, element.Results.StressPoints.GetUpperBound(0))
                                    If myCheckStage >= 0 Then
                                        Dim myV As Double = Math.Max(myMax, Math.Sqrt(element.Results.StressPoints(myCheckStage).PYpileRES(0).VBOT_XX ^ 2 + element.Results.StressPoints(myCheckStage).PYpileRES(0).VBOT_YY ^ 2))
                                        ' Factor read through BinaryResources.GetDouble(1); it
                                        ' scales only the axial contribution.
                                        Dim Tmax As Double = BinaryResources.GetDouble(1)
                                        Dim myAngle As Double = element.Footing.Element.Angle()
                                        myMax = myV + Tmax * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(myAngle)) * element.Results.StressPoints(myCheckStage).PYpileRES(0).Paxial)
                                    End If
                                End If

                        End Select
                    End If

                Next

            Next

            Return myMax
        End Function
#Region "Pile Table Summary Only for current Stage"
        ''' <summary>
        ''' One column per group that has at least one Type 4 element, plus header column 0, filled
        ''' from the whole-run maxima rather than any single stage. myCount starts at -1, so two
        ''' such groups give myCount = 1 and columns 0..2. Returns Nothing when the list is null,
        ''' empty or has no such group.
        ''' </summary>
        Public Shared Function CreateTableForSummaryAllStagesPiles(ByRef myList As List(Of SupportGroup), ByRef UnitStr As ProjectInfoHelper.ProjectInfo2) As String(,)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing
            Dim myCount As Integer = -1
            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then myCount += 1
            Next
            If myCount < 0 Then Return Nothing
            ' Rows 0 to 11 match the header assignments below; the second bound, myCount + 1, is
            ' the last column index.
            Dim myStrings(11, myCount + 1) As String

            Dim mycol As Integer = 0
            myStrings(0, mycol) = "Pile Name"
            myStrings(1, mycol) = "Pile Count"
            myStrings(3, mycol) = "Max. Pile Load [" & UnitStr.Material & "]"
            myStrings(2, mycol) = "Max. Pile Load [" & UnitStr.Material & "]"
            myStrings(4, mycol) = "Max. Pile Load [" & UnitStr.Material & "]"
            myStrings(5, mycol) = "Max. Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(6, mycol) = "Max. Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(7, mycol) = "Max. Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(8, mycol) = "Max. XY Shift [" & UnitStr.Finish & "]"
            myStrings(9, mycol) = "Max. Vertical Shift [" & UnitStr.Finish & "]"
            myStrings(10, mycol) = "Max. Pile Shear [" & UnitStr.Material & "]"
            myStrings(11, mycol) = "Max. Pile Stress Ratio [-]"

            ' The column is advanced only for groups that have Type 4 elements, matching the count
            ' used to size the array.
            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    mycol += 1
                    element.PopulatePileSummaryTableRow(myStrings, mycol, UnitStr)
                End If
            Next

            Return myStrings
        End Function
        ''' <summary>
        ''' Row 0 gets the name and row 1 the Type 4 count; rows 2 to 11 get group maxima rounded to
        ''' the digit counts in UnitStr (Style for loads, Flags for moments, Alignment for shifts
        ''' and shear), and row 11 always to 2 places. Math.Round throws if a digit count is outside
        ''' 0 to 15.
        ''' </summary>
        Public Sub PopulatePileSummaryTableRow(ByRef myStrings As String(,), ByRef column As Integer, ByRef UnitStr As ProjectInfoHelper.ProjectInfo2)
            myStrings(0, column) = Me.Name

            Dim PileCount As Integer = Me.GetNumberOfPiles
            myStrings(1, column) = GetNumberOfPiles()
            If PileCount < 0 Then
                For row = 3 To myStrings.GetUpperBound(0)
                    myStrings(row, column) = "-"
                Next
                Exit Sub
            End If
            ' Row 3 takes the larger absolute value of each element's Rmax and Rmin, row 2 the
            ' compression maximum and row 4 the tension maximum.
            myStrings(3, column) = Math.Round(Me.GetMaxPileReaction, UnitStr.Style)
            myStrings(2, column) = Math.Round(Me.GetMaxPileReactionCompression, UnitStr.Style)
            myStrings(4, column) = Math.Round(Me.GetMaxPileReactionTension, UnitStr.Style)
            myStrings(5, column) = Math.Round(Me.GetMaxPileMomentXX, UnitStr.Flags)
            myStrings(6, column) = Math.Round(Me.GetMaxPileMomentYY, UnitStr.Flags)
            myStrings(7, column) = Math.Round(Me.GetMaxPileMomentCOMB, UnitStr.Flags)

            myStrings(8, column) = Math.Round(Me.GetMaxPileDXY, UnitStr.Alignment)
            ' Row 9 is signed: GetMaxReportedDZ keeps the sign of whichever extreme has the larger
            ' magnitude.
            myStrings(9, column) = Math.Round(Me.GetMaxReportedDZ(), UnitStr.Alignment)

            myStrings(10, column) = Math.Round(Me.GetMaxPileShear, UnitStr.Alignment)
            myStrings(11, column) = Math.Round(Me.GetMaxPileSTR, 2)
        End Sub
        ''' <summary>
        ''' Same row layout as the overload above, with every value taken at stage iStage through
        ''' the staged getters.
        ''' </summary>
        Public Sub PopulatePileSummaryTableRow(ByRef myStrings As String(,), ByRef column As Integer, ByRef UnitStr As ProjectInfoHelper.ProjectInfo2, ByRef iStage As Integer)
            myStrings(0, column) = Me.Name

            Dim PileCount As Integer = Me.GetNumberOfPiles
            myStrings(1, column) = GetNumberOfPiles()
            If PileCount < 0 Then
                For row = 3 To myStrings.GetUpperBound(0)
                    myStrings(row, column) = "-"
                Next
                Exit Sub
            End If
            myStrings(3, column) = Math.Round(Me.GetMaxPileReaction(iStage), UnitStr.Style)
            myStrings(2, column) = Math.Round(Me.GetMaxPileReactionCompression(iStage), UnitStr.Style)
            myStrings(4, column) = Math.Round(Me.GetMaxPileReactionTension(iStage), UnitStr.Style)
            myStrings(5, column) = Math.Round(Me.GetMaxPileMomentXX(iStage), UnitStr.Flags)
            myStrings(6, column) = Math.Round(Me.GetMaxPileMomentYY(iStage), UnitStr.Flags)
            myStrings(7, column) = Math.Round(Me.GetMaxPileMomentCOMB(iStage), UnitStr.Flags)

            myStrings(8, column) = Math.Round(Me.GetMaxPileDXY(iStage), UnitStr.Alignment)
            myStrings(9, column) = Math.Round(Me.GetMaxReportedDZ(iStage), UnitStr.Alignment)

            myStrings(10, column) = Math.Round(Me.GetMaxPileShear(iStage), UnitStr.Alignment)
            myStrings(11, column) = Math.Round(Me.GetMaxPileSTR(iStage), 2)
        End Sub
#End Region
#Region "Pile Table Summary Individual Pile For Current Stage"

        ''' <summary>
        ''' Same shape as CreateTableForSummaryAllStagesPiles, with one column per group holding
        ''' Type 4 elements, but rows are filled with each group's values at iStage.
        ''' </summary>
        Public Shared Function CreateTableForSummaryAllPilesForStage(ByRef myList As List(Of SupportGroup), ByRef UnitStr As ProjectInfoHelper.ProjectInfo2, ByRef iStage As Integer) As String(,)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing

            Dim myCount As Integer = -1
            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then myCount += 1
            Next
            If myCount < 0 Then Return Nothing
            Dim myStrings(11, myCount + 1) As String

            Dim mycol As Integer = 0
            myStrings(0, mycol) = "Stage"
            myStrings(1, mycol) = "Name"
            myStrings(3, mycol) = "Pile Load [" & UnitStr.Material & "]"
            myStrings(2, mycol) = "Pile Load [" & UnitStr.Material & "]"
            myStrings(4, mycol) = "Pile Load [" & UnitStr.Material & "]"
            myStrings(5, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(6, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(7, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(8, mycol) = "XY Shift [" & UnitStr.Finish & "]"
            myStrings(9, mycol) = "Vertical Shift [" & UnitStr.Finish & "]"
            myStrings(10, mycol) = "Pile Shear [" & UnitStr.Material & "]"
            myStrings(11, mycol) = "Pile Stress Ratio [-]"

            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    mycol += 1
                    element.PopulatePileSummaryTableRow(myStrings, mycol, UnitStr, iStage)
                End If
            Next

            Return myStrings
        End Function

        ''' <summary>
        ''' Counts only elements with Type 4; the table builders use a positive result to decide
        ''' whether a group gets a column.
        ''' </summary>
        Public Function GetNumberOfPiles() As Integer
            Dim myCount As Integer = 0
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then myCount += 1
            Next
            Return myCount
        End Function
        ''' <summary>
        ''' Largest absolute value among all Type 4 Rmax and Rmin; e.g. Rmax 120 and Rmin -150 give
        ''' 150. Starts at 0, so a group with no Type 4 elements returns 0.
        ''' </summary>
        Public Function GetMaxPileReaction() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(Math.Abs(SE.Results.Rmax), myMax)
                    myMax = Math.Max(Math.Abs(SE.Results.Rmin), myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Fx at the stage is compared signed while FxTension is compared as an absolute value;
        ''' because the start is 0, negative Fx values never win.
        ''' </summary>
        Public Function GetMaxPileReaction(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.Fx(iStage), myMax)
                    myMax = Math.Max(Math.Abs(SE.Results.FxTension(iStage)), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileReactionCompression() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.FmaxComp, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Largest signed Fx at the stage, floored at 0.
        ''' </summary>
        Public Function GetMaxPileReactionCompression(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.Fx(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileReactionTension() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.FmaxTension, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Uses Math.Min, so the result is the most negative FxTension at the stage, or 0 when none
        ''' is negative; e.g. -30 and -80 give -80.
        ''' </summary>
        Public Function GetMaxPileReactionTension(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Min(SE.Results.FxTension(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileMomentXX() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.MaxMomentXX, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Each element supplies its own maximum lateral moment at the stage; the group keeps the
        ''' largest, floored at 0.
        ''' </summary>
        Public Function GetMaxPileMomentXX(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.ReturnMaxLatMoment(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileMomentYY() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.MaxMomentYY, myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileMomentYY(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.ReturnMaxLatMomentYY(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileMomentCOMB() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.MaxMomentComb, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Combined-moment counterpart of the two staged moment getters above, floored at 0 in the
        ''' same way.
        ''' </summary>
        Public Function GetMaxPileMomentCOMB(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.ReturnMaxLatMomentComb(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileShear() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.GetMaxAbsShearXY(), myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Takes each element's largest absolute XY shear at the stage and keeps the biggest.
        ''' </summary>
        Public Function GetMaxPileShear(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.GetMaxAbsShearXY(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileDXY() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.MaxDxy, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Takes each element's largest absolute XY displacement at the stage and keeps the
        ''' biggest.
        ''' </summary>
        Public Function GetMaxPileDXY(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.GetMaxAbsDxy(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Starts at 0, so only upward (positive) extremes count; GetMinPileDZ supplies the
        ''' negative side.
        ''' </summary>
        Public Function GetMaxPileDZ() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.MaxDz, myMax)
                End If
            Next
            Return myMax
        End Function
        Public Function GetMaxPileDZ(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                myMax = Math.Max(SE.Results.GetMaxDz(iStage), myMax)
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Starts at 0, so the result is 0 or negative; it pairs with GetMaxPileDZ in
        ''' GetMaxReportedDZ.
        ''' </summary>
        Public Function GetMinPileDZ() As Double
            Dim myMin As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMin = Math.Min(SE.Results.MinDz, myMin)
                End If
            Next
            Return myMin
        End Function
        Public Function GetMinPileDZ(ByRef iStage As Integer) As Double
            Dim myMin As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMin = Math.Min(SE.Results.GetMinDz(iStage), myMin)
                End If
            Next
            Return myMin
        End Function
        ''' <summary>
        ''' Returns the extreme with the larger magnitude while keeping its sign; e.g. min -12 and
        ''' max 8 give -12, and on a tie the maximum is returned.
        ''' </summary>
        Public Function GetMaxReportedDZ() As Double
            Dim myMin As Double = GetMinPileDZ()
            Dim myMax As Double = GetMaxPileDZ()
            If Math.Abs(myMin) > myMax Then
                Return myMin
            Else
                Return myMax
            End If
        End Function
        ''' <summary>
        ''' Staged version of the same rule, built from the staged minimum and maximum.
        ''' </summary>
        Public Function GetMaxReportedDZ(ByRef iStage As Integer) As Double
            Dim myMin As Double = GetMinPileDZ(iStage)
            Dim myMax As Double = GetMaxPileDZ(iStage)
            If Math.Abs(myMin) > myMax Then
                Return myMin
            Else
                Return myMax
            End If
        End Function
        ''' <summary>
        ''' Largest STRmax over Type 4 elements; the caller rounds it to 2 places.
        ''' </summary>
        Public Function GetMaxPileSTR() As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.STRmax, myMax)
                End If
            Next
            Return myMax
        End Function
        ''' <summary>
        ''' Largest stress check value at the stage over Type 4 elements, floored at 0.
        ''' </summary>
        Public Function GetMaxPileSTR(ByRef iStage As Integer) As Double
            Dim myMax As Double = 0.0#
            For Each SE As SupportElement In Items
                If SE.Type = 4 Then
                    myMax = Math.Max(SE.Results.StressCheck(iStage), myMax)
                End If
            Next
            Return myMax
        End Function
#End Region
#Region "Pile Table Summary for ALL Stages"

        ''' <summary>
        ''' One column per Type 4 element across all groups, plus the header column. myCount starts
        ''' at -1 and adds each group's count, so groups with 2 and 3 such elements give myCount = 4
        ''' and columns 0..5. Rows 0 to 14 are filled from each element's whole-run results.
        ''' </summary>
        Public Shared Function CreateTableForSummaryAllPilesAllStages(ByRef myList As List(Of SupportGroup), ByRef UnitStr As ProjectInfoHelper.ProjectInfo2) As String(,)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing

            Dim myCount As Integer = -1
            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    myCount += element.GetNumberOfPiles
                End If
            Next
            If myCount < 0 Then Return Nothing
            Dim myStrings(14, myCount + 1) As String

            Dim mycol As Integer = 0
            myStrings(0, mycol) = "Stage"
            myStrings(1, mycol) = "Name"

            myStrings(3, mycol) = "Minimum Pile's STiffness Vector [" & UnitStr.Material & "]"
            myStrings(2, mycol) = "Maximum Pile's STiffness Vector [" & UnitStr.Material & "]"
            myStrings(4, mycol) = "Pile's STiffness Vector along Global Y axis [" & UnitStr.Material & "]"
            myStrings(5, mycol) = "Pile's STiffness Vector along Global Z axis [" & UnitStr.Material & "]"

            myStrings(6, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(7, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(8, mycol) = "Pile Bending Moment [" & UnitStr.Packaging & "]"
            myStrings(9, mycol) = "Max. XY Shift [" & UnitStr.Finish & "]"
            myStrings(10, mycol) = "Max. Vertical Shift [" & UnitStr.Finish & "]"
            myStrings(11, mycol) = "Pile Shear [" & UnitStr.Material & "]"
            myStrings(12, mycol) = "Pile Stress Ratio [-]"
            myStrings(13, mycol) = "α [-]"
            myStrings(14, mycol) = "q [-]"


            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    ' Walks every item so that i is the element's position in its group's Items,
                    ' including positions of non-Type-4 items; that position appears in row 1.
                    For i = 0 To element.Items.Count - 1
                        If element.Items(i).Type = 4 Then
                            mycol += 1
                            element.PopulatePileIndividualSummaryTableRowAllStages(myStrings, mycol, i, UnitStr, element.Items(i))
                        End If
                    Next

                End If
            Next

            Return myStrings
        End Function
        ''' <summary>
        ''' Same column layout as the all-stages table, but each element column holds its values at
        ''' iStage, or "-" placeholders when the element is inactive there.
        ''' </summary>
        Public Shared Function CreateTableForSummaryAllSPilesForStage(ByRef myList As List(Of SupportGroup), ByRef UnitStr As ProjectInfoHelper.ProjectInfo2, ByRef iStage As Integer) As String(,)
            If myList Is Nothing Then Return Nothing
            If myList.Count = 0 Then Return Nothing

            Dim myCount As Integer = -1
            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    myCount += element.GetNumberOfPiles
                End If
            Next
            If myCount < 0 Then Return Nothing
            Dim myStrings(14, myCount + 1) As String

            Dim mycol As Integer = 0
            myStrings(0, mycol) = "Stage"
            myStrings(1, mycol) = "Name"

            myStrings(3, mycol) = "Pile's STiffness Vector [" & UnitStr.Finish & "]"
            myStrings(2, mycol) = "Pile's STiffness Vector [" & UnitStr.Material & "]"
            myStrings(4, mycol) = "Pile's Stage Tension Load [" & UnitStr.Material & "]"
            myStrings(5, mycol) = "Pile's Stage Compression Load [" & UnitStr.Material & "]"

            myStrings(6, mycol) = "Pile's Stage Bending Moment Mxx [" & UnitStr.Packaging & "]"
            myStrings(7, mycol) = "Pile's Stage Bending Moment Myy [" & UnitStr.Packaging & "]"
            myStrings(8, mycol) = "Pile's Stage Bending Moment Mxy [" & UnitStr.Packaging & "]"
            myStrings(9, mycol) = "Pile's Stage Displacement along X [" & UnitStr.Finish & "]"
            myStrings(10, mycol) = "Pile's Stage Displacement along Z [" & UnitStr.Finish & "]"
            myStrings(11, mycol) = "Pile's Stage Pile Shear [" & UnitStr.Material & "]"
            myStrings(12, mycol) = "Pile's Stage Stress Ratio [-]"
            myStrings(13, mycol) = "α [-]"
            myStrings(14, mycol) = "q [-]"


            For Each element As SupportGroup In myList
                If element.GetNumberOfPiles > 0 Then
                    For i = 0 To element.Items.Count - 1
                        If element.Items(i).Type = 4 Then
                            mycol += 1
                            element.PopulatePileIndividualSummaryTableRowStage(myStrings, mycol, i, iStage, UnitStr, element.Items(i))
                        End If
                    Next

                End If
            Next

            Return myStrings
        End Function

        ''' <summary>
        ''' Row 0 gets the group name and row 1 "position - element name", e.g. "3 - P1". When the
        ''' element is active at Stage, rows 2 to 14 get its stage values, with rows 12 to 14
        ''' rounded to 2 places, and the method returns early.
        ''' </summary>
        Public Sub PopulatePileIndividualSummaryTableRowStage(ByRef myStrings As String(,), ByRef column As Integer, ByRef indx As Integer, ByRef Stage As Integer, ByRef UnitStr As ProjectInfoHelper.ProjectInfo2, ByRef SE As SupportElement)
            myStrings(0, column) = Me.Name
            Dim PileCount As Integer = Me.GetNumberOfPiles
            myStrings(1, column) = indx & " - " & SE.Name

            If SE.IsActive(Stage) Then
                myStrings(3, column) = Math.Round(SE.Results.Fx(Stage), UnitStr.Style)
                myStrings(2, column) = Math.Round(SE.Results.Pall(Stage), UnitStr.Style)
                myStrings(4, column) = Math.Round(SE.Results.PallGEO(Stage), UnitStr.Style)
                myStrings(5, column) = Math.Round(SE.Results.PallGEOtension(Stage), UnitStr.Style)

                myStrings(6, column) = Math.Round(SE.Results.ReturnMaxLatMoment(Stage), UnitStr.Flags)
                myStrings(7, column) = Math.Round(SE.Results.ReturnMaxLatMomentYY(Stage), UnitStr.Flags)
                myStrings(8, column) = Math.Round(SE.Results.ReturnMaxLatMomentComb(Stage), UnitStr.Flags)
                myStrings(9, column) = Math.Round(SE.Results.GetMaxAbsDxy(Stage), UnitStr.Alignment)
                myStrings(10, column) = Math.Round(SE.Results.GetReportDZ(Stage), UnitStr.Alignment)
                myStrings(11, column) = Math.Round(SE.Results.GetMaxAbsShearXY(Stage), UnitStr.Alignment)
                myStrings(12, column) = Math.Round(SE.Results.StressCheck(Stage), 2)
                myStrings(13, column) = Math.Round(SE.Results.StressCheckGEO(Stage), 2)
                myStrings(14, column) = Math.Round(SE.Results.StressCheckSTR(Stage), 2)
                Exit Sub
            End If

            ' Only reached for an element inactive at Stage; rows from 3 to the last row are
            ' filled with "-".
            For row = 3 To myStrings.GetUpperBound(0)
                myStrings(row, column) = "-"
            Next

        End Sub

        ''' <summary>
        ''' Fills one element column from the element's whole-run result fields, with no stage
        ''' check; rounding follows the same UnitStr digit counts as the staged version.
        ''' </summary>
        Public Sub PopulatePileIndividualSummaryTableRowAllStages(ByRef myStrings As String(,), ByRef column As Integer, ByRef indx As Integer, ByRef UnitStr As ProjectInfoHelper.ProjectInfo2, ByRef SE As SupportElement)
            myStrings(0, column) = Me.Name
            Dim PileCount As Integer = Me.GetNumberOfPiles
            myStrings(1, column) = indx & " - " & SE.Name

            myStrings(3, column) = Math.Round(SE.Results.FmaxComp, UnitStr.Style)
            myStrings(2, column) = Math.Round(SE.Results.FmaxTension, UnitStr.Style)
            myStrings(4, column) = Math.Round(SE.Results.RmaxComp, UnitStr.Style)
            myStrings(5, column) = Math.Round(SE.Results.RmaxTension, UnitStr.Style)

            myStrings(6, column) = Math.Round(SE.Results.MaxMomentXX, UnitStr.Flags)
            myStrings(7, column) = Math.Round(SE.Results.MaxMomentYY, UnitStr.Flags)
            myStrings(8, column) = Math.Round(SE.Results.MaxMomentComb, UnitStr.Flags)
            myStrings(9, column) = Math.Round(SE.Results.MaxDxy, UnitStr.Alignment)
            myStrings(10, column) = Math.Round(SE.Results.GetReportDZ(), UnitStr.Alignment)
            myStrings(11, column) = Math.Round(SE.Results.GetMaxAbsShearXY(), UnitStr.Alignment)
            ' The three stress-check rows use the element's stored maxima and a fixed 2 decimal
            ' places, unlike the unit-driven rounding above.
            myStrings(12, column) = Math.Round(SE.Results.StressCheckMax, 2)
            myStrings(13, column) = Math.Round(SE.Results.StressCheckMaxGEO, 2)
            myStrings(14, column) = Math.Round(SE.Results.StressCheckMaxSTR, 2)

        End Sub

#End Region

    End Class

End Module
