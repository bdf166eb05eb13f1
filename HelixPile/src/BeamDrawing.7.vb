Partial Friend Module BeamDrawing
    Partial Public Class WallElement

#Region "Main Methods"

        Public Sub WallElementUnbracedLengths(ByVal Stage As Integer, ByRef thisElement As WallElement, ByRef WP As StageListHelpers.StageSettings, ByRef pl As List(Of SoilReinforcement.Support), ByRef Li() As Double, ByRef Lti() As Double,
                                              ByRef Lbi() As Double, ByRef lcep As Double, ByRef lcbp As Double, ByRef WallIndex As Integer,
                                              ByRef El() As Double, ByRef EIs() As Double, ByRef TermCode() As Integer, ByRef TermOptDes() As String,
                                              ByRef AThetaTop() As Double, ByRef AThetaMid() As Double, ByRef AThetaBot() As Double, ByRef TermCodeSub() As String, ByRef wall As WallDesign.Wall, ByRef dSettings As ProjectInfoHelper.ProjectInfo2)

            'DRIVING WALL
            'determine element unbraced length and boundary code start
            'dimension arrays to accept additional terminations
            'determine end of steel element
            'sort array
            'check for minor sorting problems (two terminations at same elevation)
            'allocate final arrays for unbraced length and termination considerations


            'purpose -  To calculate the unsupported lengths of a wall between unsupported lengths available for moment developement along the wall

            'variables
            Dim iNewElements() As Integer
            Dim InSertAt() As Integer
            Dim ElevNew() As Double
            Dim ElStart As Integer
            Dim EndofSteel As Double
            Dim temp As String
            Dim i As Integer
            Dim j As Integer
            Dim y As Integer
            Dim Count As Integer
            Dim Lx As Double
            'data initializations
            Count = -1

            'end of element above flaw 
            ElStart = thisElement.Elevations.GetUpperBound(0)
            'the unsupported height of the element if it is cut (removal of excavated material on driving side of wall)
            Lx = 0
            Select Case wall.WallType

                Case 0, 1, 2, 3
                    If wall.UseReinforcement = False Then
                        Lx = wall.Width * wall.LxUnbraced_Subgrade
                    End If

                Case 5
                    Lx = wall.Width * wall.LxUnbraced_Subgrade

            End Select

            If Lx > 0 Then

                temp = Resources.UnbracedLengths_Msg1 ' "The excavation case has been checked and the unsupported height of the element is "
                temp = temp & Resources.UnbracedLengths_Msg1b & wall.LxUnbraced_Subgrade & Resources.UnbracedLengths_Msg1c & wall.LxUnbraced_Subgrade & Resources.UnbracedLengths_Msg1d & Math.Round(wall.Width, 3) & Resources.UnbracedLengths_Msg1e &
                    Math.Round(Lx, 5) & Resources.UnbracedLengths_Msg1f & dSettings.Panel & Resources.UnbracedLengths_Msg2e

            End If

            'dimension arrays to accept additional terminations
            Try
                Count = Count + 1
                ReDim Preserve iNewElements(Count)
                ReDim Preserve InSertAt(Count)
                ReDim Preserve ElevNew(Count)
                'top of passive zone
                ElevNew(Count) = thisElement.Top
                InSertAt(Count) = BinaryResources.GetInt(175)
                iNewElements(Count) = 0
            Catch ex As Exception

            End Try
            Try
                'minimum termination
                If pl.Count > 0 Then
                    For i = 0 To pl.Count - 1
                        'if base end of counter wall is between tops and bottoms
                        If pl(i).IsActive(Stage) AndAlso (pl(i).WallIndex = WallIndex Or pl(i).WallIndexEnd = WallIndex) AndAlso (pl(i).Elevation < thisElement.Top And pl(i).Elevation > thisElement.Bottom) Then
                            Count = Count + 1
                            ReDim Preserve iNewElements(Count)
                            ReDim Preserve InSertAt(Count)
                            ReDim Preserve ElevNew(Count)
                            iNewElements(Count) = thisElement.Find_iAtEL(pl(i).Elevation)
                            InSertAt(Count) = i
                            ElevNew(Count) = pl(i).Elevation
                        End If
                    Next i
                End If
            Catch ex As Exception

            End Try
            Try
                'end of sheet pile element
                'determine the end of the steel element purposefully excludes kickers and tiebacks, used only when wishing to force an un supported length end at sheet pile tip,
                j = WP.LeftSurface.GetUpperBound(0)
                EndofSteel = Math.Min(WP.LeftSurface(j).Y, WP.RightSurface(0).Y)
                If EndofSteel < thisElement.Top And EndofSteel > thisElement.Bottom Then
                    Count = Count + 1
                    ReDim Preserve iNewElements(Count)
                    ReDim Preserve InSertAt(Count)
                    ReDim Preserve ElevNew(Count)
                    ElevNew(Count) = EndofSteel
                    InSertAt(Count) = -1 '-1 is an artificial EL to assign EndofSteel, should be last on list so if all is true Utility Code End case will be selected instead of End of Steel
                    iNewElements(Count) = thisElement.Find_iAtEL(EndofSteel)
                End If
            Catch ex As Exception

            End Try
            Try
                'utility bottom
                'place bottom of element on the list
                Count = Count + 1
                ReDim Preserve iNewElements(Count)
                ReDim Preserve InSertAt(Count)
                ReDim Preserve ElevNew(Count)
                ElevNew(Count) = thisElement.Bottom
                InSertAt(Count) = BinaryResources.GetInt(176)
                iNewElements(Count) = ElStart

            Catch ex As Exception
            End Try
            'create a representative top and bottom of the element if the wall does not contain a tip
            If Count < 1 Then
                If Count < 0 Then
                    Count = 1
                    ReDim Preserve iNewElements(Count)
                    ReDim Preserve InSertAt(Count)
                    ReDim Preserve ElevNew(Count)
                    Count = 0
                    ElevNew(Count) = thisElement.Top
                    InSertAt(Count) = BinaryResources.GetInt(175)
                    iNewElements(Count) = 0
                    Count = 1
                    ElevNew(Count) = thisElement.Top - thisElement.Left
                    InSertAt(Count) = BinaryResources.GetInt(176)
                    iNewElements(Count) = ElStart
                End If
                If Count = 0 Then


                    If ElevNew(0) > thisElement.Top - thisElement.Left Then
                        Count = 1
                        ReDim Preserve iNewElements(Count)
                        ReDim Preserve InSertAt(Count)
                        ReDim Preserve ElevNew(Count)
                        'bottom zone
                        ElevNew(Count) = thisElement.Top - thisElement.Left
                        InSertAt(Count) = BinaryResources.GetInt(176)
                        iNewElements(Count) = ElStart
                    End If
                End If
            End If

            'sort array
            'sort from highest to lowest elevation
            For j = 0 To Count - 1
                For i = j + 1 To Count
                    If ElevNew(j) < ElevNew(i) Then
                        'swap
                        GeometryHelpers.SwapValues(iNewElements(j), iNewElements(i))
                        GeometryHelpers.SwapValues(InSertAt(j), InSertAt(i))
                        GeometryHelpers.SwapValues(ElevNew(j), ElevNew(i))
                    End If
                Next i
            Next j

            'the following resort resolves problems associated with equal terminations at the same elevation
            'Do utility bottom, distance determined from element length, insert distance of 0
            'Do end of steel end-kicker tips should have distance of 0
            'others insert distance
restart:
            If Count > 1 Then
                For j = 0 To Count - 1
                    For i = j + 1 To Count
                        If ElevNew(i) = ElevNew(j) Then
                            If InSertAt(j) < InSertAt(i) Then
                                y = j
                            Else
                                y = i
                            End If
                            'remove that element and reestablish ELevs array
                            Try
                                GeometryHelpers.Array_RemoveItem(iNewElements, y)
                            Catch ex As Exception
                            End Try
                            Try
                                GeometryHelpers.Array_RemoveItem(InSertAt, y)

                            Catch ex As Exception
                            End Try
                            Try
                                GeometryHelpers.Array_RemoveItem(ElevNew, y)
                            Catch ex As Exception
                            End Try
                            Count = ElevNew.GetUpperBound(0)
                            GoTo restart
                        End If
                    Next i
                Next j
            End If

            'allocate final arrays for unbraced length and termination considerations
            ReDim Li(Count)
            ReDim Lbi(Count)
            ReDim Lti(Count)
            ReDim EIs(Count)
            ReDim TermCode(Count)
            ReDim El(Count)
            ReDim TermOptDes(Count)
            ReDim AThetaTop(Count)
            ReDim AThetaMid(Count)
            ReDim AThetaBot(Count)
            ReDim TermCodeSub(Count)

            'load the unsupported length array elevation and boundary code array
            For i = 0 To Count
                El(i) = ElevNew(i)
                EIs(i) = thisElement.Top - ElevNew(i)
                TermCode(i) = InSertAt(i)
            Next i

            'create the unsupported length array
            For i = 0 To Count - 1
                Li(i) = Math.Abs(ElevNew(i) - ElevNew(i + 1))
                AThetaTop(i) = BinaryResources.GetDouble(9)
            Next i
            'since the distance is stored in between the elevations, we must consider the last on array manually

            Li(Count) = 0

            If Count = 1 Then
                'no terminations were stored into the array, make it uniform across the wall height with defaults  
                'indicating the wall is a "utility drive"
                i = 0
                If ElevNew(i) > EndofSteel Then
                    Li(i) = lcep
                    Lbi(i) = lcep
                    Lti(i) = lcep
                    TermOptDes(i) = Resources.UnbracedLengths_Msg1g ' "Wall - Competent Material"
                Else
                    Li(i) = lcbp
                    Lbi(i) = lcbp
                    Lti(i) = lcbp
                    TermOptDes(i) = Resources.UnbracedLengths_Msg1g ' "Wall - Competent Material"
                End If
                'carry the bottom values until boundary code is returned
                Li(1) = Li(0)
                Lbi(1) = Lbi(0)
                Lti(1) = Lti(0)
                TermOptDes(1) = Resources.UnbracedLengths_Msg1g ' "Wall - Competent Material"
            End If


            'load codes for unsupported length analysis
            'DRIVING wall
            If Count > 1 Then
                For i = 0 To Count - 1
                    If ElevNew(i) > EndofSteel And ElevNew(i + 1) >= EndofSteel Then
                        'wall material
                        Lbi(i) = lcep
                        Lti(i) = lcep
                    Else
                        'competent material
                        Lbi(i) = lcbp
                        Lti(i) = lcbp
                    End If
                    'wall material
                    TermOptDes(i) = Resources.UnbracedLengths_Msg1g ' "Wall - Competent Material"
                Next i
                'set bottom of element code
                i = Count
                TermOptDes(i) = Resources.UnbracedLengths_Msg1g ' "Wall - Competent Material"
                Li(i) = ElevNew(Count) - (thisElement.Top - thisElement.Left)
                If ElevNew(i) > EndofSteel Then
                    'competent soil
                    Lbi(i) = lcep
                    Lti(i) = lcep
                Else
                    'competent material
                    Lbi(i) = lcbp
                    Lti(i) = lcbp
                End If
                'if anchore point preceeds the first boundary condition set this unsupported length as a kick-end condition
                'TermOptDes first code usually determines graphical rendering of unsupported lengths. 
                'since the first unsupported length will typically produce a negative pressure, setting its value to a kicknend triangle would skew the pressure diagram considerable, make rectangular
                i = 0
                If InSertAt(i) = BinaryResources.GetInt(175) Then
                    TermOptDes(i) = Resources.UnbracedLengths_Msg1i ' "Bottom of Utility
                    AThetaTop(i) = BinaryResources.GetDouble(11) 'typically this code is considered a pinned tip, however in the rectangular segment case it is considered a "endless tip" to avoid a point load
                    Try
                        'if the first two unsupported length elevations are considered by the application to be pinned tips, but its the top od the passive zone and there is a sheet pile below
                        'Turn the first point into a zero triangle and the ongoing PinnedFreeFrom Contraflexure determines itself that it will be a kick-end due to continuation
                        'this condition assures that the pressure diagram starts with a point
                        If InSertAt.GetUpperBound(0) > 0 Then
                            If InSertAt(i + 1) = -1 And Li(i) <> 0 Then
                                'assume continuation is above sheet pile tip
                                AThetaTop(i) = BinaryResources.GetDouble(11) * (Li(i) + Lx) / Li(i)
                                TermCodeSub(i) = TermCodeSub(i) & temp
                                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg2a
                                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg2 & Math.Round(Li(i), 3) & Resources.UnbracedLengths_Msg2b & Math.Round(Lx, 3) & Resources.UnbracedLengths_Msg2c & Math.Round(Li(i), 3) & Resources.UnbracedLengths_Msg2d & Math.Round(AThetaTop(i), 3) & Resources.UnbracedLengths_Msg2e
                            Else
                                'assume case is a kick end
                                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg3
                            End If
                        End If
                    Catch ex As Exception
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg3
                    End Try
                End If

                'add to lbRatios, Lt calces automatically place array setup
                For i = 1 To Count - 1
                    If ElevNew(i) <= EndofSteel Then
                        Try
                            Dim TEMPLt As Double
                            TEMPLt = ElevNew(i) - ElevNew(i + 1)
                            If TEMPLt <> 0 Then
                                'apply a biasing infinity condition
                                AThetaTop(i) = lcbp / TEMPLt
                                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg4 & Math.Round(lcbp, 3) & Resources.UnbracedLengths_Msg4a & Math.Round(TEMPLt, 3) & Resources.UnbracedLengths_Msg2d & AThetaTop(i) & Resources.UnbracedLengths_Msg2e
                            Else
                                AThetaTop(i) = BinaryResources.GetDouble(249)
                                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg4b & Math.Round(AThetaTop(i), 3) & Resources.UnbracedLengths_Msg2e
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf InSertAt(i) >= 0 And InSertAt(i + 1) = -1 AndAlso (Li(i) <> 0 And Lx > 0) Then
                        'if the unsupported length elevation is bracketed by excav height unsupported length is reduced only if the next highest element is a strut (-1)
                        'this condition is identical for both driving and counter walls 
                        'in the case of competent, must move to other side of unbraced length conversion concentration of active earth pressure stressed by alternate bearing
                        AThetaTop(i) = (Li(i) + Lx) / Li(i)
                        TermCodeSub(i) = TermCodeSub(i) & temp
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg2f
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg2g & Math.Round(Li(i), 3) & Resources.UnbracedLengths_Msg2b & Math.Round(Lx, 3) & Resources.UnbracedLengths_Msg2c & Math.Round(Li(i), 3) & Resources.UnbracedLengths_Msg2d & Math.Round(AThetaTop(i), 3) & Resources.UnbracedLengths_Msg2e
                    End If
                Next i
                i = Count
                AThetaTop(Count) = BinaryResources.GetDouble(249)
                TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg5 & Math.Round(AThetaTop(i), 3) & Resources.UnbracedLengths_Msg2e
            End If

            For i = 0 To Count
                Try
                    If Lbi(i) = lcbp Then
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg6
                    Else
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg7
                    End If
                    TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg8 & Math.Round(Lbi(i), 3)
                    If Li(i) <> 0 Then
                        AThetaMid(i) = Lbi(i) / Li(i)
                        AThetaBot(i) = AThetaMid(i)
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg4c & Math.Round(Lbi(i), 3) & Resources.UnbracedLengths_Msg4a & Math.Round(Li(i), 3) & Resources.UnbracedLengths_Msg4d & Math.Round(AThetaMid(i), 3) & Resources.UnbracedLengths_Msg2e
                    Else
                        AThetaMid(i) = BinaryResources.GetDouble(249)
                        AThetaBot(i) = AThetaMid(i)
                        TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg4e & Math.Round(AThetaMid(i), 3) & Resources.UnbracedLengths_Msg2e
                    End If
                    TermCodeSub(i) = TermCodeSub(i) & Resources.UnbracedLengths_Msg9
                Catch ex As Exception

                End Try
            Next i
        End Sub

#End Region

    End Class
End Module
