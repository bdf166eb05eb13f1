Partial Module BeamDesignHelpers
    Partial Public Class LoadRecord
        ' ToString ends its last fields with this and FromString reads them back up to ChrW(24).
        Private Const elimitador As String = ChrW(24)
        ' LineInput drops the line end; it is put back, as UnitConversions.ReadFileLineAndResetN does, so that the
        ' readers that search for a line end find the end of the last field.
        Private Const disEOL As String = vbCrLf
        ''' <summary>
        ''' Sets this record's PositionX, PositionZ and tempXface from the section sizes chosen by
        ''' WalerSectionType, the support Supportindex and the wall Wallindex in st, and stores
        ''' BeamIndex on that support. The list for the active section type must be passed: type 1
        ''' reads WallStation(Index), type 2 reads ChannelSectionsB(Index), and both of these
        ''' default to Nothing.
        ''' </summary>
        Public Sub PassSupportCoordinates(ByRef st As SummaryTableBuilder.DesignSection, ByRef stageindex As Integer, ByRef BeamList As List(Of WaleSectionModule.WaleSection), ByRef BeamIndex As Integer, Optional ByRef WallStation As List(Of BeamJackModule.JackBeam) = Nothing, Optional ByRef ChannelSectionsB As List(Of TimberSectionLibrary.TimberSection) = Nothing, Optional ByRef sectionOptions As CountryLookup.ProjectModel = Nothing)
            Dim rot As Double
            Dim sprt As Integer = Supportindex
            ' The support angle in degrees, turned into radians; it is only used below through the
            ' cosine threshold tests that pick the base x.
            rot = st.Supports2(sprt).Angle * Math.PI / 180
            Dim BM_Bf As Double
            Dim BM_D As Double
            Dim beamCount As Integer
            Dim EndCoff As Double
            Dim DirectionAlongFace As Boolean
            ' A WalerSectionType other than 0, 1 or 2 leaves the sizes at zero and beamCount at 0,
            ' which the next Max raises to 1. Type 2 also leaves EndCoff at zero.
            Select Case WalerSectionType
                Case 1
                    BM_Bf = WallStation(Index).PrimaryBeam.bf
                    BM_D = WallStation(Index).PrimaryBeam.D
                    beamCount = 1
                    EndCoff = WallStation(Index).Cclear
                    beamCount = 1
                    If WallStation(Index).UseMultipleBeams Then beamCount = WallStation(Index).nBeams
                Case 0
                    beamCount = BeamList(Index).nBeams
                    EndCoff = BeamList(Index).Cclear
                    ' Beam types other than 0 and 1 leave BM_Bf and BM_D at zero, so the offsets
                    ' below depend only on the beam count and EndCoff.
                    If BeamList(Index).Type = 0 Then
                        BM_Bf = BeamList(Index).BM.bf
                        BM_D = BeamList(Index).BM.D
                    ElseIf BeamList(Index).Type = 1 Then
                        BM_Bf = BeamList(Index).SL.FlangeWidth
                        BM_D = BeamList(Index).SL.Height
                    End If
                Case 2
                    BM_Bf = ChannelSectionsB(Index).Breadth
                    BM_D = ChannelSectionsB(Index).Depth
                    beamCount = 1
            End Select
            ' This floor keeps the (beamCount - 1) term below from going negative when nBeams is 0
            ' or unset.
            beamCount = Math.Max(beamCount, 1)
            ' All three sizes are scaled by ProjectInfo.x before any geometry, so the offsets
            ' below are in the same units as the wall and support coordinates.
            BM_Bf = BM_Bf * st.ProjectInfo.x
            BM_D = BM_D * st.ProjectInfo.x
            EndCoff = EndCoff * st.ProjectInfo.x
            ' Me.Angle is treated as degrees from here on and is converted with PI/180 wherever a
            ' trigonometric function uses it.
            Me.Angle = Find_Angle(st, BeamList)
            Dim tempangle As Double = (195 - Me.Angle) * Math.PI / 180
            Dim Angle90 As Double = Me.Angle * Math.PI / 180
            Dim Lx As Double = BM_D / 11 * System.Math.Cos(Angle90) 'Distance moved to turn waler/channel on the thin edge-BM_D is the depth
            Dim Lz As Double = BM_Bf / 11 * System.Math.Sin(Angle90)
            Dim tempX As Double 'Temporary local variable to keep track of Base x coordinate 
            Dim tempZ As Double 'Temporary local variable to keep track of Base z coordinate 
            ' Example: 2 beams, BM_Bf 0.3, EndCoff 0.1 gives 1*(0.4)/11 + 0.3/11 = 0.7/11, about
            ' 0.0636.
            tempX = (beamCount - 1) * (BM_Bf + EndCoff) / 11 + (BM_Bf / 11) 'Center to center distance of piles
            ' Continuing the example with Me.Angle 45 (tan 1) and BM_D 0.5: 0.0636 + 0.5/11 gives
            ' tempX of about 0.109. As Me.Angle nears 90 degrees the tan term grows without bound.
            tempX = tempX * System.Math.Abs(System.Math.Tan(Angle90)) + BM_D / 11
            ' Only a single type 0 channel beam in type 0 waler data turns on edge. That happens
            ' when multiple beams are off, or on with nBeams = 1. tempX and BM_D are then replaced
            ' by the scaled web thickness, and DirectionAlongFace switches the Z and face handling
            ' further down.
            Dim turnOnEdge As Boolean
            Select Case WalerSectionType
                Case 0
                    If BeamList(Index).Type = 0 Then
                        If BeamList(Index).IsChannel Then
                            If BeamList(Index).UseMultipleBeams And BeamList(Index).nBeams = 1 Then
                                turnOnEdge = True
                            ElseIf Not BeamList(Index).UseMultipleBeams Then
                                turnOnEdge = True
                            End If
                            If turnOnEdge Then
                                EndCoff = 0.01
                                tempX = BeamList(Index).BM.tw / 11 * st.ProjectInfo.x
                                BM_D = BeamList(Index).BM.tw * st.ProjectInfo.x
                                DirectionAlongFace = True
                            End If
                        End If
                    End If
                Case 2
            End Select
            ' tmpWL holds the first point of the left wall's right surface at this stage. Its X is
            ' one of the candidate base positions below.
            Dim tmpWL As GraphDrawing2.DataPoint = st.Walls(0).Stages(stageindex).RightSurface(0)
            ' tmpWR is only read from wall 1 when st.UseRightWall is set. Otherwise it is only
            ' given an X in the slave branch below.
            Dim tmpWR As GraphDrawing2.DataPoint
            Dim xOB As Double
            If st.UseRightWall Then
                tmpWR = st.Walls(1).Stages(stageindex).RightSurface(0)
            End If
            ' The default base is this record's wall X. Slave supports replace it with their own
            ' BaseOffset.
            xOB = st.Walls(Wallindex).MyWall.X
            If st.Supports2(Supportindex).IsSlave Then
                xOB = st.Supports2(Supportindex).BaseOffset
                ' For a slave support the left-surface candidate is also moved to BaseOffset, so
                ' every base choice below starts from the support rather than the wall.
                tmpWL.X = xOB
                Select Case st.Supports2(Supportindex).Type
                    Case 0, 1, 3
                        ' For types 0, 1 and 3 with an end wall, the end side is moved back by
                        ' Lfree*cos(angle). Example: BaseOffset 5, Lfree 4, angle 60 gives 5 -
                        ' 4*0.5 = 3.
                        If st.Supports2(Supportindex).WallIndexEnd >= 0 Then
                            ' xOB only moves when this record sits on the support's end wall,
                            ' while tmpWR.X is always set to the end position.
                            If Wallindex = st.Supports2(Supportindex).WallIndexEnd Then
                                xOB = st.Supports2(Supportindex).BaseOffset - st.Supports2(Supportindex).Lfree * System.Math.Cos(st.Supports2(Supportindex).Angle * Math.PI / 180)
                            End If
                            tmpWR.X = st.Supports2(Supportindex).BaseOffset - st.Supports2(Supportindex).Lfree * System.Math.Cos(st.Supports2(Supportindex).Angle * Math.PI / 180)
                        End If
                End Select
            End If
            ' Each branch picks one base (xOB, tmpWL.X or tmpWR.X) and adds tempX*cos(Me.Angle).
            ' Support types outside these cases leave PositionX as it was before the call.
            Select Case st.Supports2(sprt).Type
                Case 0, 5
                    ' The single-wall case applies when no right wall is in use or WallIndexEnd is
                    ' below -1.
                    If st.UseRightWall = 0 Or st.Supports2(sprt).WallIndexEnd < -1 Then
                        ' For types 0 and 5 a support near vertical (cos below 0.01, for example
                        ' 90 degrees) uses xOB. Example: an angle of 0 gives cos 1, so the left
                        ' surface is used.
                        If System.Math.Cos(rot) < 0.01 Then
                            Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                        Else
                            Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                        End If
                    Else
                        ' VB evaluates these comparisons left to right, so "WallIndex < 0 = 0" is
                        ' true when WallIndex >= 0. The last test is true when the two indices
                        ' differ. The branch therefore means the support spans two different
                        ' walls, for example WallIndex 0 and WallIndexEnd 1.
                        If st.Supports2(sprt).WallIndex < 0 = 0 And st.Supports2(sprt).WallIndexEnd < 0 = 0 And st.Supports2(sprt).WallIndex = st.Supports2(sprt).WallIndexEnd = 0 Then
                            If Wallindex = 0 Then
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            Else
                                Me.PositionX = tmpWR.X + tempX * System.Math.Cos(Angle90)
                            End If
                        Else
                            If System.Math.Cos(rot) < 0.01 Then
                                'Change only if the wall section is not
                                'changing Later-Keep wall edge if right and left is the section
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            Else
                                'change wall edge assuming the right section remains at the end
                                If Wallindex = 0 Then
                                    Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                                Else
                                    Me.PositionX = tmpWR.X + tempX * System.Math.Cos(Angle90)
                                End If
                            End If
                        End If
                    End If
                ' Type 1 reverses the cosine test used for types 0 and 5. In the two-wall case
                ' wall 0 takes the left surface and the other wall takes xOB.
                Case 1
                    If st.UseRightWall = 0 Or st.Supports2(sprt).WallIndexEnd < -1 Then
                        If System.Math.Cos(rot) > 0.01 Then
                            Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                        Else
                            Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                        End If
                    Else
                        If st.Supports2(sprt).WallIndex < 0 = 0 And st.Supports2(sprt).WallIndexEnd < 0 = 0 And st.Supports2(sprt).WallIndex = st.Supports2(sprt).WallIndexEnd = 0 Then
                            If Wallindex = 0 Then
                                Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                            Else
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            End If
                        Else
                            ' For type 1 this fallback never uses tmpWR, whichever wall the record
                            ' is on.
                            If System.Math.Cos(rot) > 0.01 Then
                                'Change only if the wall section is not
                                'changing Later-Keep wall edge if right and left is the section
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            Else
                                'change wall edge assuming the right section remains at the end
                                Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                            End If
                        End If
                    End If
                ' Types 2 and 4 skip the wall-count tests and choose only by the cosine sign and
                ' Wallindex.
                Case 2, 4
                    If System.Math.Cos(rot) > 0.01 Then
                        Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                    Else
                        If Wallindex = 0 Then
                            Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                        Else
                            Me.PositionX = tmpWR.X + tempX * System.Math.Cos(Angle90)
                        End If
                    End If
                ' Type 3 follows type 1 except in the last fallback, which picks the left or right
                ' surface by Wallindex.
                Case 3
                    If st.UseRightWall = 0 Or st.Supports2(sprt).WallIndexEnd < -1 Then
                        If System.Math.Cos(rot) > 0.01 Then
                            Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                        Else
                            Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                        End If
                    Else
                        If st.Supports2(sprt).WallIndex < 0 = 0 And st.Supports2(sprt).WallIndexEnd < 0 = 0 And st.Supports2(sprt).WallIndex = st.Supports2(sprt).WallIndexEnd = 0 Then
                            If Wallindex = 0 Then
                                Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                            Else
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            End If
                        Else
                            If System.Math.Cos(rot) > 0.01 Then
                                'Change only if the wall section is not
                                'changing Later-Keep wall edge if right and left is the section
                                Me.PositionX = xOB + tempX * System.Math.Cos(Angle90)
                            Else
                                'change wall edge assuming the right section remains at the end
                                If Wallindex = 0 Then
                                    Me.PositionX = tmpWL.X + tempX * System.Math.Cos(Angle90)
                                Else
                                    Me.PositionX = tmpWR.X + tempX * System.Math.Cos(Angle90)
                                End If
                            End If
                        End If
                    End If
            End Select
            ' For an auto-internal type 1 beam on a wall of type 15, PositionX is replaced
            ' outright by wall X + WallWidth/11, discarding the branch result above.
            If WalerSectionType = 0 Then
                If BeamList(Index).Type = 1 And BeamList(Index).Auto_Internal Then
                    If st.Walls(Wallindex).MyWall.WallType = 15 Then 'Secant Pile
                        Me.PositionX = st.Walls(Wallindex).MyWall.X + (st.Walls(Wallindex).MyWall.WallWidth / 11)
                    End If
                End If
            End If
            ' On-edge channels keep the support elevation and offset the face by BM_D/11 in the
            ' direction of the sign of cos(Me.Angle + 195 degrees). Other sections raise Z by
            ' tempX*sin(Me.Angle). Example: BM_D 0.5 and Me.Angle 0 give tempXface = PositionX +
            ' 0.0455. Each cos/|cos| ratio is +1 or -1.
            If DirectionAlongFace Then
                Me.PositionZ = st.Supports2(sprt).Elevation
                Dim anglex As Double = (Angle + 195) * Math.PI / 180
                tempXface = Me.PositionX + BM_D * System.Math.Cos(anglex) / System.Math.Abs(System.Math.Cos(anglex)) / 11
            Else
                Me.PositionZ = st.Supports2(sprt).Elevation + tempX * System.Math.Sin(Angle90)
                tempXface = Me.PositionX + BM_D * System.Math.Cos(Me.Angle * Math.PI / 180) / System.Math.Abs(System.Math.Cos(Me.Angle * Math.PI / 180)) / 11
            End If
            ' The beam index is stored on the start or end side of the support, whichever matches
            ' this record's wall, and on neither if no side matches. Any exception here, such as
            ' an out-of-range support index, is discarded so the positions already set are kept.
            Try
                If Wallindex = st.Supports2(Supportindex).WallIndex Then
                    st.Supports2(Supportindex).WaleBeamIndex = BeamIndex
                ElseIf Wallindex = st.Supports2(Supportindex).WallIndexEnd Then
                    st.Supports2(Supportindex).WaleBeamIndexEnd = BeamIndex
                End If
            Catch ex As Exception
            End Try
            ' For wall type 0 wider than the scaled diaphragm Max_Dim (both rounded to 3
            ' decimals), the excess times 14 is added. Example: width 1.0 against 0.8 gives a
            ' shift of 2.8.
            If st.Walls(Wallindex).MyWall.WallType = 0 Then
                If Math.Round(st.Walls(Wallindex).MyWall.WallWidth, 3) > Math.Round(st.GetWallSection(Wallindex, sectionOptions).mydiaphragm.Max_Dim * st.ProjectInfo.x, 3) Then
                    Dim addDiaphrn As Double = (st.Walls(Wallindex).MyWall.WallWidth - st.GetWallSection(Wallindex, sectionOptions).mydiaphragm.Max_Dim * st.ProjectInfo.x) * 14
                    ' "Type > 3 = 0" is true when Type <= 3. Type 17 is also shifted.
                    If st.Supports2(Supportindex).Type > 3 = 0 Or st.Supports2(Supportindex).Type = 17 Then
                        Dim sprtangle As Double = st.Supports2(Supportindex).Angle * Math.PI / 180
                        ' The shift direction is the product of two sign ratios. The same amount
                        ' is added to tempXface, so the gap between PositionX and the face is
                        ' unchanged.
                        Me.PositionX += addDiaphrn * System.Math.Cos(sprtangle) / System.Math.Abs(System.Math.Cos(sprtangle)) * System.Math.Cos(Angle) / System.Math.Abs(System.Math.Cos(Angle))
                        tempXface += addDiaphrn * System.Math.Cos(sprtangle) / System.Math.Abs(System.Math.Cos(sprtangle)) * System.Math.Cos(Angle) / System.Math.Abs(System.Math.Cos(Angle))

                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the largest of three stress checks, taken from the first source that applies:
        ''' global envelopes (seeded by SetInitialGlobalEnvelopes and raised by SetGlobalEnvelope),
        ''' then this record's stage envelope from SetEnvelopeStages, then the values of stage
        ''' stageID. Example: 0.4, 0.7 and 0.5 return 0.7.
        ''' </summary>
        Public Function ReturnMaxSTR(ByRef stageID As Integer, ByRef HasEnv As Boolean, ByRef HasGlobalEnv As Boolean) As Double
            If HasGlobalEnv Then
                ReturnMaxSTR = Math.Max(GlobalStressShear, GlobalStressCheck)
                ReturnMaxSTR = Math.Max(GlobalStressMoment, ReturnMaxSTR)
                Exit Function
            End If
            If HasEnv Then
                ReturnMaxSTR = Math.Max(AxialForce2, Bending)
                ReturnMaxSTR = Math.Max(MaxStressMoment, ReturnMaxSTR)
                Exit Function
            End If
            ReturnMaxSTR = Math.Max(StressCheckM(stageID), StressCheck(stageID))
            ReturnMaxSTR = Math.Max(StressCheckV(stageID), ReturnMaxSTR)
        End Function

        ''' <summary>
        ''' Writes the fields in the exact order FromString reads them. Supportindex, the stage
        ''' flags and the section type end with elimitador instead of Separator. tempXface is
        ''' written only from version 214 and WalerSectionType only from version 840, so the version
        ''' passed to both methods must match.
        ''' </summary>
        Public Function ToString(ByRef Separator As String, ByRef Version As Double) As String
            ' An empty name is replaced on the record itself, so the first field is never empty.
            If Me.Name = "" Then Me.Name = "temp"
            ToString = ToString & Name & Separator
            ToString = ToString & PositionX & Separator
            ToString = ToString & PositionZ & Separator
            ToString = ToString & Angle & Separator
            ToString = ToString & TypeUnbracedY & Separator
            ToString = ToString & LunbracedY & Separator
            ToString = ToString & LuserY & Separator
            ToString = ToString & Ntype & Separator
            ToString = ToString & Npercent & Separator
            ToString = ToString & Nuser & Separator
            ToString = ToString & BaseType & Separator
            ToString = ToString & IsPointLoad & Separator
            ToString = ToString & Index & Separator
            If Version >= 214 Then
                ToString = ToString & tempXface & Separator
            End If
            ToString = ToString & Wallindex & Separator
            ToString = ToString & Supportindex & elimitador
            Dim ii As Integer
            ' The upper bound is written, not the count. Example: 3 stages writes 2, and
            ' FromString then reads flags 0 to 2.
            ToString = ToString & IsActive.GetUpperBound(0) & elimitador
            For ii = 0 To IsActive.GetUpperBound(0)
                ToString = ToString & IsActive(ii) & elimitador
            Next
            If Version >= 840 Then
                ToString = ToString & WalerSectionType & elimitador
            End If
        End Function
        ''' <summary>
        ''' Each GetTextToCharNew call reads the next field up to the given delimiter, with position
        ''' passed by reference. The text is converted to each field's type on assignment.
        ''' </summary>
        Public Sub FromString(ByRef txt As String, ByRef position As Integer, ByRef sep As String, ByRef Version As Double)
            Me.Name = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.PositionX = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.PositionZ = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.Angle = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.TypeUnbracedY = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.LunbracedY = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.LuserY = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.Ntype = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.Npercent = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.Nuser = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.BaseType = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.IsPointLoad = UnitConversions.GetTextToCharNew(txt, position, sep)
            Me.Index = UnitConversions.GetTextToCharNew(txt, position, sep)
            If Version >= 214 Then
                Me.tempXface = UnitConversions.GetTextToCharNew(txt, position, sep)
            End If
            Me.Wallindex = UnitConversions.GetTextToCharNew(txt, position, sep)
            ' From Supportindex on, the delimiter is ChrW(24), matching what ToString writes.
            Me.Supportindex = UnitConversions.GetTextToCharNew(txt, position, ChrW(24))
            Dim ncur As Integer
            ncur = UnitConversions.GetTextToCharNew(txt, position, ChrW(24))
            ' Called with the upper bound before the loop, which then fills IsActive(0) to
            ' IsActive(ncur).
            ResetInputStages(ncur)
            Dim ii As Integer
            For ii = 0 To ncur
                IsActive(ii) = UnitConversions.GetTextToCharNew(txt, position, ChrW(24))
            Next
            If Version >= 840 Then
                Dim str As String = UnitConversions.GetTextToCharNew(txt, position, ChrW(24))
                ' The comparison uses ToUpper, so the two labels match in any case. Any other text
                ' must be an integer, otherwise CType throws.
                Select Case str.ToUpper
                    Case "MANUAL" : Me.WalerSectionType = 0
                    Case "AUTOMATIC : HE-B" : Me.WalerSectionType = 1
                    Case Else : Me.WalerSectionType = CType(str, Integer)
                End Select
            Else
                ' Type 1 makes PassSupportCoordinates read its sizes from the WallStation list.
                Me.WalerSectionType = 1 'set new default as a HEB section.
            End If
        End Sub
        ''' <summary>
        ''' Reads the next line from file number reader and resets indexcounter so parsing starts at
        ''' the beginning of that line.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef txt As String, ByRef reader As Integer, ByRef indexcounter As Integer)
            txt = LineInput(reader) & disEOL
            indexcounter = 0
        End Sub
        ''' <summary>
        ''' Builds this record's envelopes over the active stages. Each envelope starts at 0.01, so
        ''' with no active stage, or only smaller values, it stays at 0.01 and MaxStageIndex stays
        ''' 0. Stress checks are compared as signed values, while forces and moments use absolute
        ''' values.
        ''' </summary>
        Public Sub SetEnvelopeStages()
            MaxStressMoment = 0.01
            Bending = 0.01
            AxialForce2 = 0.01
            MaxBending = 0.01
            MaxMomentYEnvelope = 0.01
            ColumnIndexAe = 0.01
            Demand = 0.01
            Me.Pmax = 0.01
            Dim maxStress As Double
            Try
                ' The loop is bounded by IsActive. If a stage array is shorter, the exception is
                ' discarded and the envelopes keep what was gathered up to that stage.
                Dim nex As Integer = IsActive.GetUpperBound(0)
                Dim ii As Integer
                Me.MaxStageIndex = 0
                Dim dTempn As Double
                For ii = 0 To nex
                    If IsActive(ii) Then
                        Me.MaxStressMoment = Math.Max(Me.MaxStressMoment, StressCheckM(ii))
                        Me.Bending = Math.Max(Me.Bending, StressCheck(ii))
                        Me.Bending = Math.Max(Me.Bending, StressCheck(ii))
                        Me.AxialForce2 = Math.Max(Me.AxialForce2, StressCheckV(ii))
                        dTempn = Math.Max(StressCheck(ii), StressCheckM(ii))
                        dTempn = Math.Max(dTempn, StressCheckV(ii))
                        ' maxStress starts at 0 and the test is >=, so ties go to the later stage.
                        ' Example: 0.6 at stage 1 and at stage 3 gives MaxStageIndex 3.
                        If dTempn >= maxStress Then maxStress = dTempn : Me.MaxStageIndex = ii

                        ' MaxBending takes the larger of MomentX and LeftWallLoad, and
                        ' MaxMomentYEnvelope the larger of MomentY and Curvatures.
                        Me.MaxBending = Math.Max(Me.MaxBending, Math.Abs(MomentX(ii)))
                        Me.MaxBending = Math.Max(Me.MaxBending, Math.Abs(LeftWallLoad(ii)))
                        Me.MaxMomentYEnvelope = Math.Max(Me.MaxMomentYEnvelope, Math.Abs(MomentY(ii)))
                        Me.MaxMomentYEnvelope = Math.Max(Me.MaxMomentYEnvelope, Math.Abs(Curvatures(ii)))

                        Me.ColumnIndexAe = Math.Max(Me.ColumnIndexAe, Math.Abs(NormalForces(ii)))
                        Me.Demand = Math.Max(Me.Demand, Math.Abs(Bearings(ii)))

                        Me.Pmax = Math.Max(Me.Pmax, Math.Abs(AxialForce(ii)))
                        Me.MaxMomentYEnvelope = Math.Max(Me.MaxMomentYEnvelope, Math.Abs(Curvatures(ii)))
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Each record's failure is caught separately, so the remaining records are still
        ''' processed. An empty list returns at once.
        ''' </summary>
        Public Sub SetEnvelopeStages(ByRef B As List(Of LoadRecord))
            If B.Count = 0 Then Exit Sub
            Dim ii As Integer
            Try
                For ii = 0 To B.Count - 1
                    Try
                        B(ii).SetEnvelopeStages()
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Seeds each record's global fields from its own stage envelope. This must run before
        ''' SetGlobalEnvelope, which only raises these values. The pairs are Capacity from
        ''' MaxBending, GlobalNormal from ColumnIndexAe, Allowable from MaxMomentYEnvelope and
        ''' Eccentricity from Demand.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef A As List(Of LoadRecord))
            If A.Count = 0 Then Exit Sub
            Dim ii As Integer
            For ii = 0 To A.Count - 1
                A(ii).GlobalStressCheck = A(ii).Bending
                A(ii).GlobalStressMoment = A(ii).MaxStressMoment
                A(ii).GlobalStressShear = A(ii).AxialForce2
                A(ii).GlobalPmax = A(ii).Pmax
                A(ii).Capacity = A(ii).MaxBending
                A(ii).GlobalNormal = A(ii).ColumnIndexAe
                A(ii).Allowable = A(ii).MaxMomentYEnvelope
                A(ii).Eccentricity = A(ii).Demand
            Next
        End Sub
        ''' <summary>
        ''' Records in A and B are paired by position, so B needs at least A.Count items. Otherwise
        ''' the exception ends the loop with only the earlier records updated. Example:
        ''' GlobalStressCheck 0.5 and B's Bending 0.8 give 0.8.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef A As List(Of LoadRecord), ByRef B As List(Of LoadRecord))
            If A.Count = 0 Then Exit Sub
            Dim ii As Integer
            Try
                For ii = 0 To A.Count - 1
                    A(ii).GlobalStressCheck = Math.Max(A(ii).GlobalStressCheck, B(ii).Bending)
                    A(ii).GlobalStressMoment = Math.Max(A(ii).GlobalStressMoment, B(ii).MaxStressMoment)
                    A(ii).GlobalStressShear = Math.Max(A(ii).GlobalStressShear, B(ii).AxialForce2)
                    A(ii).GlobalPmax = Math.Max(A(ii).GlobalPmax, B(ii).Pmax)
                    A(ii).Capacity = Math.Max(A(ii).Capacity, B(ii).MaxBending)
                    A(ii).GlobalNormal = Math.Max(A(ii).GlobalNormal, B(ii).ColumnIndexAe)
                    A(ii).Allowable = Math.Max(A(ii).Allowable, B(ii).MaxMomentYEnvelope)
                    A(ii).Eccentricity = Math.Max(A(ii).Eccentricity, B(ii).Demand)
                Next
            Catch ex As Exception
            End Try
        End Sub
    End Class

End Module
