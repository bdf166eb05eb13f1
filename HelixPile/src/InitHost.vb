' Holds per-node results for one wall element and turns them into a string grid for output.
' Find_iAtEL maps an elevation to the nearest node index, using either this element's own
' Elevations or a solver's result elevations. GenerateResultsTable sizes a grid from the node
' count and the optional row groups chosen. It then writes a label column, a unit column and one
' value column per node, reading the 2-D arrays at the column named by the wall index and the 1-D
' envelope arrays by node. ReturnWallElementArraysWithShearR uses ExamineIfShearRchecked to
' collect the list positions of a wall's elements that have an index flagged in both IsFixed and
' IsActive.
Partial Module BeamDrawing
Partial Public Class WallElement
    ''' <summary>
    ''' ReturnWallElementArraysWithShearR compares this value against the requested wall, so it
    ''' decides which list entries belong to that wall.
    ''' </summary>
    Public WallIndex As Integer
    ''' <summary>
    ''' Read together with IsFixed index by index, starting at 1, so IsFixed needs at least as many
    ''' entries as this array.
    ''' </summary>
    Public IsActive() As Boolean
    ''' <summary>
    ''' GenerateResultsTable indexes this with its IndexWall argument and uses the entry as a
    ''' position in the WallDesign.Wall array to pick the scaling divisor.
    ''' </summary>
    Public WallProperty() As Integer
    ''' <summary>
    ''' One entry per node, in descending order as Find_iAtEL expects. Its upper bound sets how many
    ''' value columns the results table gets.
    ''' </summary>
    Public Elevations() As Double
    ''' <summary>
    ''' The 2-D result arrays are read as (node, wall index) in GenerateResultsTable.
    ''' </summary>
    Public MomentI(,) As Double
    Public MomentJ(,) As Double
    Public ShearI(,) As Double
    Public ShearJ(,) As Double
    Public AxialForce(,) As Double
    Public ModulusTop(,), StiffnessMatrix(,), ElasticModulusMajor(,), Compliance(,), AxialGrid(,), AxialLoadJ(,) As Double
    Public Areas() As Double
    Public CircumferentialForces() As Double
    Public GlobalMaxStress As Double
    ''' <summary>
    ''' The 1-D envelope arrays are read by node index only, and are paired by Min or Max into
    ''' single table rows.
    ''' </summary>
    Public EnvelopeMaxMoment(), EnvelopeMinMoment(), Curvatures(), EnvelopeMaxShearJ(), EnvelopeMinShearI(), EnvelopeMinShearJ() As Double
    Public Span As Double
    Public Eccentricities(), GlobalMinMoment(), EnvelopeMaxPrimary(), Costs(), EnvelopeMaxSecondary(), EnvelopeMinSecondary() As Double
    Public ActiveFlags(), IsFixed() As Boolean
    Public Material As PathDetection.PathShape

    ''' <summary>
    ''' Scans adjacent pairs for one that brackets the elevation and returns whichever end is
    ''' nearer, with ties going to the upper index i. For Elevations {10, 8, 6} and 8.6, pair 0
    ''' matches with distAbove 1.4 and distBelow 0.6, so the result is 1. Values outside the range,
    ''' or an empty array (upper bound -1, so no loop passes), give -1.
    ''' </summary>
    Public Function Find_iAtEL(elevation As Double) As Integer
        Dim distAbove As Double
        Dim distBelow As Double
        Find_iAtEL = -1
        For i As Integer = 0 To Elevations.GetUpperBound(0) - 1
            ' The test only matches when Elevations(i) is at least Elevations(i + 1), so ascending
            ' data never matches and returns -1.
            If elevation <= Elevations(i) = True And elevation >= Elevations(i + 1) = True Then
                distAbove = Elevations(i) - elevation
                distBelow = elevation - Elevations(i + 1)
                If distAbove <= distBelow Then
                    Find_iAtEL = i
                    Exit For
                Else
                    Find_iAtEL = i + 1
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Applies the same nearest-node rule to the solver's RES.EL values. Because EL(i + 1) is read
    ''' for i up to NodeCount() - 1, the last pair examined ends at EL(NodeCount()).
    ''' </summary>
    Public Function Find_iAtEL(ByRef Wall As WallAnalysis.WallSolver, elevation As Double) As Integer
        Dim distAbove As Double
        Dim distBelow As Double
        Find_iAtEL = -1
        For i As Integer = 0 To Wall.NodeCount() - 1
            If elevation <= Wall.RES.EL(i) = True And elevation >= Wall.RES.EL(i + 1) = True Then
                distAbove = Wall.RES.EL(i) - elevation
                distBelow = elevation - Wall.RES.EL(i + 1)
                If distAbove <= distBelow Then
                    Find_iAtEL = i
                    Exit For
                Else
                    Find_iAtEL = i + 1
                    Exit For
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' Row 1 holds node numbers and row 2 holds elevations. Each later row is a quantity, with its
    ''' label in column 0, its unit text in column 1, and one value per node from column 2 onward.
    ''' Label rows and value rows line up only because both passes start at row 3 and step through
    ''' the groups in the same order.
    ''' </summary>
    Public Sub GenerateResultsTable(Wall As WallElement, IndexWall As Integer,
                                       ByRef EXS(,) As String, ByRef UnitInfo As ProjectInfoHelper.ProjectInfo2,
                                       addPropertyRow As Boolean, addWallReinfo As Boolean,
                                       addSlider As Boolean, ByRef WallProperty() As WallDesign.Wall,
                                       isForZEtriangles As Boolean)
        'FOR AXIAL-SHEAR-MOMENTS
        Dim n As String : Dim buff As Integer
        Dim col As Integer, ColCount As Integer
        ' This default divisor stays in force unless addPropertyRow replaces it with the wall
        ' property's S value.
        Dim scalingMomentForce As Double = BinaryResources.GetDouble(9)
        Dim EStr As String = UnitInfo.Panel, EStrLong As String = UnitInfo.Material
        Dim i As Integer, AddRow As Integer
        Dim iMax As Integer = Wall.Elevations.GetUpperBound(0)
        If addPropertyRow Then
            scalingMomentForce = WallProperty(Wall.WallProperty(IndexWall)).S
            ' With a property row, unit strings gain a tab prefix, and the long form also gets the
            ' panel text appended. Without one, the short unit suffix is empty.
            EStr = vbTab & EStr
            EStrLong &= vbTab & UnitInfo.Panel
        Else
            EStr = ""
        End If
        ' There are 20 base rows, plus 4 for reinforcement, 4 for the slider and 2 for triangles,
        ' so the full set is 30. Two more are added for the buffer, and the total is capped by a
        ' resource value.
        AddRow = 20
        If addWallReinfo Then
            AddRow += 1
            AddRow += 1
            AddRow += 1
            AddRow += 1
        End If
        If addSlider Then
            AddRow += 1
            AddRow += 1
            AddRow += 1
            AddRow += 1
        End If
        If isForZEtriangles Then
            AddRow += 2
        End If
        buff = AddRow + 2
        buff = Math.Min(buff, BinaryResources.GetInt(76))
        ' Columns run from 0 to iMax + 2. For example, five elevations (iMax 4) give columns 0
        ' through 6, with nodes 0 to 4 in columns 2 to 6.
        ColCount = Int(iMax) + 2 : ReDim EXS(buff, ColCount)
        'GENERAL INFO TABLE
        EXS(1, 0) = "GENERAL INFO"
        EXS(2, 0) = "DL"
        EXS(1, 1) = "Wall "
        ' Only a UnitSystem of 0 or 2 and above writes this cell. Any other value leaves it unset.
        Select Case UnitInfo.UnitSystem
            Case 0 : EXS(2, 1) = "γc=25kN/m3"
            Case Is >= 2 : EXS(2, 1) = "γc=" & ChrW(184).ToString & UnitInfo.Panel & ChrW(179).ToString
        End Select
        ' Any exception while labelling ends this block silently, so later label rows may stay
        ' empty.
        Try
            AddRow = 3
            ' Each label group below writes only for UnitSystem 0 or 2 and above. For any other
            ' value the group is skipped, AddRow does not advance, and later labels move up a row.
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "" & EStr
                    AddRow += 1
                Case Is >= 2 : n = "Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                    AddRow += 1

            End Select
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Twisting Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "" & EStr
                    AddRow += 1
                Case Is >= 2 : n = "Twisting Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                    AddRow += 1

            End Select
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Shear Force"
                    EXS(AddRow, 0) = n
                    ' The Shear Force and Normal Force rows below use the same wrapped long unit
                    ' in both branches.
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1
                Case Is >= 2 : n = "Shear Force"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1

            End Select
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Normal Force"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1
                Case Is >= 2 : n = "Normal Force"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1

            End Select
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Marginal Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "" & EStr
                    AddRow += 1
                    n = "Shear Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "" & EStr
                    AddRow += 1
                Case Is >= 2 : n = "Marginal Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                    AddRow += 1
                    n = "Shear Bending Moment"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                    AddRow += 1

            End Select
            Select Case UnitInfo.UnitSystem
                Case 0 : n = "Rectangular/Diagonal"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1
                    n = "Rectangular/Normal"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1
                Case Is >= 2 : n = "Rectangular/Diagonal"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1
                    n = "Rectangular/Normal"
                    EXS(AddRow, 0) = n
                    EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
                    AddRow += 1

            End Select
            ' Polar/Normal is written for every unit system and ends at row 11 when all earlier
            ' groups were written. The optional groups then start at row 12.
            EXS(AddRow, 0) = "Polar/Normal"
            EXS(AddRow, 1) = "γc=" & ChrW(184).ToString & EStrLong & ChrW(179).ToString
            AddRow += 1
            ' Reinforcement labels take rows 12 to 15, slider labels take the next four, and
            ' triangle labels take the last two. These match the order of the value rows in the
            ' loop below.
            If addWallReinfo Then
                n = "Rein Ext1"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                AddRow += 1
                n = "Rein Ext2"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                AddRow += 1
                n = "Rein Int1"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = EStrLong
                AddRow += 1
                n = "Rein Int2"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = EStrLong
                AddRow += 1
            End If
            If addSlider Then
                n = "Slider Dx"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                AddRow += 1
                n = "Slider Dz"
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Packaging & EStr
                AddRow += 1
                n = ""
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = EStrLong
                AddRow += 1
                n = ""
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = EStrLong
                AddRow += 1
            End If
            If isForZEtriangles Then
                n = ""
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Material & vbTab & UnitInfo.Panel
                AddRow += 1
                n = ""
                EXS(AddRow, 0) = n
                EXS(AddRow, 1) = UnitInfo.Material & vbTab & UnitInfo.Panel
                AddRow += 1
            End If
        Catch ex As Exception
        End Try
        'PLACES TO EXAMINE THE REINFO
        col = 2
        ' One column per node. Each cell sits in its own Try, so a missing array or out-of-range
        ' index blanks only that cell.
        For i = 0 To iMax
            Try
                ' The integer node number is stored into the string grid through implicit
                ' conversion.
                EXS(1, col) = i
            Catch ex As Exception
                EXS(1, col) = ""
            End Try
            Try
                EXS(2, col) = Math.Round(Wall.Elevations(i), 2)
            Catch ex As Exception
                EXS(2, col) = ""
            End Try
            ' The value rows restart at 3 so they sit beside the labels written above.
            AddRow = 3
            Try
                ' Both moment rows and the first reinforcement and slider rows are negated before
                ' scaling. The shear and other rows keep their sign.
                EXS(AddRow, col) = Math.Round(-Wall.MomentI(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(-Wall.MomentJ(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.ShearI(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.ShearJ(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.ModulusTop(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.StiffnessMatrix(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.ElasticModulusMajor(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                EXS(AddRow, col) = Math.Round(Wall.Compliance(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            Try
                ' AxialForce fills row 11, beside the Polar/Normal label.
                EXS(AddRow, col) = Math.Round(Wall.AxialForce(i, IndexWall) / scalingMomentForce, 2)
            Catch ex As Exception
                EXS(AddRow, col) = ""
            End Try
            AddRow += 1
            If addWallReinfo Then
                Try
                    EXS(AddRow, col) = Math.Round(-Wall.EnvelopeMaxMoment(i) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    EXS(AddRow, col) = Math.Round(Wall.EnvelopeMinMoment(i) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    ' Each reinforcement cell merges two envelopes. It takes the smaller of the
                    ' two minimum-shear arrays, and below that the larger of Curvatures and
                    ' EnvelopeMaxShearJ.
                    EXS(AddRow, col) = Math.Round(Math.Min(Wall.EnvelopeMinShearI(i), Wall.EnvelopeMinShearJ(i)) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    EXS(AddRow, col) = Math.Round(Math.Max(Wall.Curvatures(i), Wall.EnvelopeMaxShearJ(i)) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
            End If
            If addSlider Then
                Try
                    EXS(AddRow, col) = Math.Round(-Wall.Eccentricities(i) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    EXS(AddRow, col) = Math.Round(Wall.GlobalMinMoment(i) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    ' The slider cells merge envelopes in the same way. The first takes the
                    ' smaller of the two secondary arrays, and the second takes the larger of
                    ' EnvelopeMaxPrimary and Costs.
                    EXS(AddRow, col) = Math.Round(Math.Min(Wall.EnvelopeMaxSecondary(i), Wall.EnvelopeMinSecondary(i)) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
                Try
                    EXS(AddRow, col) = Math.Round(Math.Max(Wall.EnvelopeMaxPrimary(i), Wall.Costs(i)) / scalingMomentForce, 2)
                Catch ex As Exception
                    EXS(AddRow, col) = ""
                End Try
                AddRow += 1
            End If
            If isForZEtriangles Then
                ' The triangle rows are not divided by the scaling value and are rounded to
                ' UnitInfo.Style digits. They have no Try, so an exception here leaves the method.
                EXS(AddRow, col) = Math.Round(Wall.Areas(i), UnitInfo.Style)
                AddRow += 1
                EXS(AddRow, col) = Math.Round(Wall.CircumferentialForces(i), UnitInfo.Style)
                AddRow += 1
            End If
            col += 1
        Next i
    End Sub

    ''' <summary>
    ''' Returns the list positions, not the elements themselves. If nothing matches, ReturnArray is
    ''' left exactly as the caller passed it.
    ''' </summary>
    Public Sub ReturnWallElementArraysWithShearR(ByRef ListOfElementArrays As List(Of WallElement), ByRef IndexOfWall As Integer, ByRef ReturnArray() As Integer)
        Dim Counter As Integer
        Dim i As Integer
        Dim iMax As Integer = ListOfElementArrays.Count - 1
        ' Starting at -1 makes the first match resize the array to a single slot at index 0. Each
        ' later match grows it by one and keeps the earlier entries.
        Counter = -1
        For i = 0 To iMax
            If ListOfElementArrays.Item(i).WallIndex = IndexOfWall Then
                If ListOfElementArrays.Item(i).ExamineIfShearRchecked = True Then  'Return    True IF THERE IS A VERTICAL ELEMENT WITH ACTIVE SHEAR REINFO
                    Counter += 1
                    ReDim Preserve ReturnArray(Counter)
                    ReturnArray(Counter) = i
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The loop begins at index 1, so index 0 is never examined. The result is True at the first
    ''' index where IsFixed and IsActive are both set, and False when IsActive has only index 0.
    ''' </summary>
    Public Function ExamineIfShearRchecked() As Boolean
        ExamineIfShearRchecked = False
        For i As Integer = 1 To Me.IsActive.GetUpperBound(0)
            If IsFixed(i) And IsActive(i) Then  'Return TRUE IF THERE IS A VERTICAL ELEMENT WITH ACTIVE SHEAR REINFO
                ExamineIfShearRchecked = True
                Exit For
            End If
        Next i
    End Function

End Class

End Module
