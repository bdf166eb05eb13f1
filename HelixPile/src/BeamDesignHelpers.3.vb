Partial Module BeamDesignHelpers

#Region "Read Write"

    ''' <summary>
    ''' Appends the results section to s. The first tag holds the record count and NumberOfWaleBeams
    ''' holds the count minus one, which is the upper index that ReadwalebeamResults loops to. For
    ''' example, three records write &lt;WalBeamResults&gt;3 and &lt;NumberOfWaleBeams&gt;2, because
    ''' + binds tighter than &amp; and nwaleBeams + 1 is added before it is joined. Each record's
    ''' table is then written in list order.
    ''' </summary>
    Public Sub WriteWalebeamResults(ByRef mywall As System.Collections.Generic.List(Of LoadRecord), ByRef s As String, ByRef messageprogress As Double, ByRef layertext As String, ByRef SoilLayers As SummaryTableBuilder.DesignSection, ByRef Excav As System.Collections.Generic.List(Of WaleSectionModule.WaleSection))
        Dim i As Integer, nwaleBeams As Integer, listindex As String
        Try
            ' If mywall is Nothing, Count throws. The Catch then writes an empty results tag and
            ' an upper index of -1, so the loop below is skipped and the reader sees no tables.
            nwaleBeams = mywall.Count - 1
            s = s & "<WalBeamResults>" & nwaleBeams + 1 & "</WalBeamResults>" & vbNewLine & "<NumberOfWaleBeams>"
            s = s & nwaleBeams & "</NumberOfWaleBeams>" & vbNewLine
        Catch ex As Exception
            nwaleBeams = -1
            s = s & "<WalBeamResults></WalBeamResults>" & vbNewLine & "<NumberOfWaleBeams>"
            s = s & nwaleBeams & "</NumberOfWaleBeams>" & vbNewLine
        End Try

        ' An empty list also gives -1 here, so only the two header tags are written.
        If nwaleBeams >= 0 Then
            For i = 0 To nwaleBeams
                ' The wale section is found through the record's own Index, not its position in
                ' the list, so every record's Index must be a valid position in Excav.
                WriteWalebeamResultsTable(mywall.Item(i), SoilLayers, s, messageprogress, layertext, listindex, Excav(mywall(i).Index))
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Reads back what WriteWalebeamResults wrote. nwaleBeams is passed where the other readers
    ''' pass the character position, and myint where they pass the line counter, so both carry on
    ''' from where this call stops. stext goes to the table reader as its field separator k.
    ''' </summary>
    Public Sub ReadwalebeamResults(ByRef walebeams As List(Of LoadRecord), ByRef nwaleBeams As Integer, ByRef s As String, ByRef currentprogress As Double, ByRef stext As String, ByRef myint As Integer)
        ' The first header line (the total count) is read and its first token discarded. Only the
        ' upper index on the next line drives the loop.
        UnitConversions.ReadFileLineAndResetN(s, myint, nwaleBeams)
        Call UnitConversions.GetTextToCharNew(s, nwaleBeams, ChrW(BinaryResources.GetInt(24)))
        UnitConversions.ReadFileLineAndResetN(s, myint, nwaleBeams)
        Dim i As Integer, numberOfWaleBeams As Integer
        ' The upper index written by WriteWalebeamResults. A value of -1 reads no tables but still
        ' consumes both header lines.
        numberOfWaleBeams = CInt(UnitConversions.GetTextToCharNew(s, nwaleBeams, ChrW(BinaryResources.GetInt(24))))
        If numberOfWaleBeams >= 0 Then
            For i = 0 To numberOfWaleBeams
                ' Fills existing records in place and never adds new ones, so walebeams must
                ' already hold at least numberOfWaleBeams + 1 records.
                ReadWalebeamResultsTable(walebeams(i), nwaleBeams, s, currentprogress, stext, myint)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the list from s, starting at cursor n. One token is skipped, the next is the upper
    ''' index, one fresh record is parsed per index, and a final token is consumed, so n ends after
    ''' the whole list. This is the layout that WalebeamsToString produces.
    ''' </summary>
    Public Sub WalebeamsFromString(ByRef s As String, ByRef walebeams As List(Of LoadRecord), ByRef mylayertext As String, ByRef currentprogress As Double, ByRef n As Integer, ByRef SoilLayers As SummaryTableBuilder.DesignSection)
        Dim i As Integer, numberOfWaleBeams As Integer
        UnitConversions.GetTextToCharNew(s, n)
        numberOfWaleBeams = CInt(UnitConversions.GetTextToCharNew(s, n))
        ' The list is cleared before the count is checked, so an upper index of -1 leaves it empty
        ' rather than unchanged.
        walebeams.Clear()
        If numberOfWaleBeams >= 0 Then
            For i = 0 To numberOfWaleBeams
                walebeams.Add(New LoadRecord)
                ' Each record's FromString advances n itself. The next record is therefore parsed
                ' from where the previous one ended.
                walebeams(i).FromString(s, n, mylayertext, currentprogress)
            Next i
        End If
        ' Consumes one trailing token after the records so that later reads begin past this list.
        UnitConversions.GetTextToCharNew(s, n)
    End Sub

    ''' <summary>
    ''' Returns the list as text instead of appending to s. s is only handed on to each record's
    ''' ToString. mytext starts as Nothing, which VB string concatenation treats as empty.
    ''' </summary>
    Public Function WalebeamsToString(ByRef walebeams As List(Of LoadRecord), ByRef s As String, ByVal currentprogress As Double) As String
        Dim i As Integer, numberOfWaleBeams As Integer
        Dim mytext As String
        mytext += "<WaleBeams>" & vbNewLine & "<NumberOfWaleBeams>"
        ' Stored as the upper index, not the count. Two records write 1, and an empty list writes
        ' -1 and no record text between the tags.
        numberOfWaleBeams = walebeams.Count - 1
        mytext = mytext & numberOfWaleBeams & "</NumberOfWaleBeams>" & vbNewLine
        If numberOfWaleBeams >= 0 Then
            Dim mystring As String
            For i = 0 To numberOfWaleBeams
                mystring = walebeams.Item(i).ToString(s, currentprogress)
                mytext += mystring
            Next i
        End If
        mytext += "</WaleBeams>" & vbNewLine
        Return mytext
    End Function

    ''' <summary>
    ''' Appends a new record for the support at supportIndex. It links the support back to the
    ''' record, picks the wall it sits on and sets its X from that wall or that wall's stage
    ''' surface. newIndex equals Count before the Add, which is the new record's position: with two
    ''' records it is 2, and the record is named "2".
    ''' </summary>
    Public Sub WaleBeam_AddNew(ByRef stageIndex As Integer, ByRef supportIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef xface As Double)
        Dim newIndex As Integer = design.Beams.Count - 1
        newIndex = newIndex + 1
        Dim supportX As Double
        ' The constructor uses only the name, the activation stage, the stage count and the two
        ' stored coordinates. Wallindex, PositionX, PositionZ and Supportindex are set below.
        design.Beams.Add(New LoadRecord("" & newIndex, stageIndex, 0, supportIndex, design.GetNumberOfStages(), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)))
        supportX = design.Supports2(supportIndex).BaseOffset
        ' A Type value not matched by any Case leaves Wallindex at 0 and X at the constructor
        ' value. It still gets the elevation and support index at the end.
        Select Case design.Supports2(supportIndex).Type
            Case 0
                design.Beams(newIndex).PositionX = design.Supports2(supportIndex).BaseOffset
                design.Beams(newIndex).PositionZ = design.Supports2(supportIndex).Elevation
                ' Or evaluates both sides. Only a WallIndexEnd of -2 or lower counts here, so -1
                ' with the right wall in use goes to the Else branch.
                If design.UseRightWall = False Or design.Supports2(supportIndex).WallIndexEnd < -1 Then
                    design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                    design.Supports2(supportIndex).WaleBeamIndex = newIndex
                    ' Above a stored angle threshold, X moves to the attached wall's own X instead
                    ' of the support's base offset.
                    If design.Supports2(supportIndex).Angle > BinaryResources.GetDouble(198) Then
                        design.Beams(newIndex).PositionX = design.Walls(design.Beams(newIndex).Wallindex).MyWall.X
                    End If
                Else
                    ' Compares two distances from xface: that of the support's far end (base
                    ' offset minus Lfree times the cosine of the scaled angle) and that of its
                    ' base. For example, offset 10, Lfree 4, cosine 1 and xface 6 give 0 against
                    ' 4, so the beam goes on the end wall.
                    If Math.Abs(supportX - design.Supports2(supportIndex).Lfree * Math.Cos(design.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xface) < Math.Abs(supportX - xface) Then
                        design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndexEnd
                        design.Supports2(supportIndex).WaleBeamIndexEnd = newIndex
                    Else
                        design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                    End If
                    ' In this type, wall 0 takes its wall X and any other wall takes the first
                    ' right-surface point of wall 1 at this stage.
                    If design.Beams(newIndex).Wallindex = 0 Then
                        design.Beams(newIndex).PositionX = design.Walls(design.Beams(newIndex).Wallindex).MyWall.X
                    Else
                        design.Beams(newIndex).PositionX = design.Walls(1).Stages(stageIndex).RightSurface(0).X
                    End If
                End If
            ' Mirrors Case 0, but the two-wall branch swaps the position sources: wall 0 uses the
            ' stage surface and the other wall uses wall 1's own X.
            Case 1, 3
                If design.UseRightWall = False Or design.Supports2(supportIndex).WallIndexEnd < -1 Then
                    design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                    design.Supports2(supportIndex).WaleBeamIndex = newIndex
                    ' stageIndex must be a valid stage of the chosen wall, because RightSurface(0)
                    ' is read from that stage.
                    If design.Supports2(supportIndex).Angle > BinaryResources.GetDouble(198) Then
                        If design.Beams(newIndex).Wallindex = 0 Then
                            design.Beams(newIndex).PositionX = design.Walls(0).Stages(stageIndex).RightSurface(0).X
                        Else
                            design.Beams(newIndex).PositionX = design.Walls(1).Stages(stageIndex).RightSurface(0).X
                        End If
                    End If
                Else
                    If Math.Abs(supportX - design.Supports2(supportIndex).Lfree * Math.Cos(design.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xface) < Math.Abs(supportX - xface) Then
                        design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndexEnd
                        design.Supports2(supportIndex).WaleBeamIndexEnd = newIndex
                    Else
                        design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                        design.Supports2(supportIndex).WaleBeamIndex = newIndex
                    End If
                    If design.Beams(newIndex).Wallindex = 0 Then
                        design.Beams(newIndex).PositionX = design.Walls(0).Stages(stageIndex).RightSurface(0).X
                    Else
                        design.Beams(newIndex).PositionX = design.Walls(1).MyWall.X
                    End If
                End If
            ' No two-wall choice is made for this type. The beam always sits on the support's
            ' WallIndex.
            Case 2
                design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                design.Supports2(supportIndex).WaleBeamIndex = newIndex
                If design.Supports2(supportIndex).Angle > BinaryResources.GetDouble(198) Then
                    If design.Beams(newIndex).Wallindex = 0 Then
                        design.Beams(newIndex).PositionX = design.Walls(0).Stages(stageIndex).RightSurface(0).X
                    Else
                        design.Beams(newIndex).PositionX = design.Walls(1).Stages(stageIndex).RightSurface(0).X
                    End If
                End If
            ' These types always take X from the stage right surface, whatever the angle.
            Case 4, 5
                design.Beams(newIndex).Wallindex = design.Supports2(supportIndex).WallIndex
                design.Supports2(supportIndex).WaleBeamIndex = newIndex
                If design.Beams(newIndex).Wallindex = 0 Then
                    design.Beams(newIndex).PositionX = design.Walls(0).Stages(stageIndex).RightSurface(0).X
                Else
                    design.Beams(newIndex).PositionX = design.Walls(1).Stages(stageIndex).RightSurface(0).X
                End If
        End Select
        ' Set for every type, including any not matched above.
        design.Beams(newIndex).PositionZ = design.Supports2(supportIndex).Elevation
        design.Beams(newIndex).Supportindex = supportIndex
    End Sub

#End Region

    Partial Public Class LoadRecord

        Public Name As String
        Public PositionX As Double
        Public PositionZ As Double
        Public tempXface As Double
        Public TypeUnbracedY As Integer
        Public LunbracedY As Double
        Public LuserY As Double
        Public Ltotal As Double
        Public LoadX As Double
        Public nBeams As Integer
        Public Ntype As Double
        Public Npercent As Double
        Public Nuser As Double
        Public BaseType As Integer
        Public IsPointLoad As Boolean
        ''' <summary>
        ''' Used by WriteWalebeamResults to pick this record's wale section by position.
        ''' </summary>
        Public Index As Integer  '0 not specified
        Public WalerSectionType As Integer
        ''' <summary>
        ''' One flag per stage from 0 to the upper bound that ResetInputStages sets.
        ''' </summary>
        Public IsActive() As Boolean 'True/False Support Active or Not
        Public Wallindex As Integer  'Attached wall index
        Public Supportindex As Integer  'Attached support index
        Public Angle As Double

        Public MomentX() As Double 'kn-m/m
        Public MomentY() As Double 'kn-m/m
        ''' <summary>
        ''' Sized with the input stages rather than by ResetResults. It is copied by copy and
        ''' copystage even when results are not.
        ''' </summary>
        Public AxialForce() As Double 'Load On Support Strut , kN/m, +ve=compression
        Public NormalForces() As Double
        Public Bearings() As Double
        Public AxialValues() As Double
        Public Deflection() As Double
        Public AxialForce3() As Double
        Public LeftWallLoad() As Double
        Public Curvatures() As Double
        Public Displacement() As Double
        Public Inertia() As Double
        Public JointLoad() As Double
        Public AxialLoad() As Double
        Public Curvature() As Double
        Public Moment() As Double
        Public BottomLoad() As Double
        Public Compression() As Double
        Public Load() As Double
        Public Pressure() As Double
        Public Radius() As Double
        Public Bearing() As Double
        ''' <summary>
        ''' The first dimension comes from a stored count. copy transfers rows 0 and 1 only.
        ''' </summary>
        Public BeamChecks(,) As SlabDesign.ConcreteCheckResults
        Public AxialCapacity() As Double
        Public DesignRatioV() As Double
        Public MaxStageIndex As Integer
        Public StressCheck() As Double
        Public StressCheckM() As Double
        Public StressCheckV() As Double
        ' The beam's check result that the section status check reads (SummaryTableBuilder), typed from its read.
        Public y As Double
        Public Bending As Double
        Public MaxStressMoment As Double
        Public AxialForce2 As Double
        Public MaxBending As Double
        Public MaxMomentYEnvelope As Double
        Public ColumnIndexAe As Double
        Public Demand As Double
        Public Pmax As Double
        Public Capacity As Double
        Public Allowable As Double
        Public GlobalNormal As Double
        Public Eccentricity As Double
        Public GlobalPmax As Double
        Public GlobalStressCheck As Double
        Public GlobalStressMoment As Double
        Public GlobalStressShear As Double
        Public SectionProperties As PathDetection.PathShape
        Public IsSlave As Boolean
        Public Label As String
        Public SupportOffset As Double
        ''' <summary>
        ''' Sizes only stage 0 (one element each). The result arrays stay Nothing until ResetResults
        ''' is called.
        ''' </summary>
        Public Sub New()
            Name = "Waler"
            ResetInputStages(0)
        End Sub
        ''' <summary>
        ''' myindex and mywallindex are accepted but not read. Stages from aStageActivated up to
        ''' nstages start active.
        ''' </summary>
        Public Sub New(ByVal myname As String, ByVal aStageActivated As Integer, ByRef myindex As Integer, ByRef mywallindex As Integer, ByRef nstages As Integer, ByRef myx As Double, ByVal myz As Double)
            Me.Name = myname
            Me.PositionX = myx
            Me.PositionZ = myz
            ResetInputStages(nstages)
            Call Activatefrom(aStageActivated, nstages)
        End Sub


        ''' <summary>
        ''' Preserve keeps existing values. Growing adds False and 0 entries, and shrinking drops
        ''' the stages above nstages. nstages is the upper bound, so each array gets nstages + 1
        ''' elements.
        ''' </summary>
        Public Sub ResetInputStages(ByVal nstages As Integer)
            ReDim Preserve AxialForce(0 To nstages)
            ReDim Preserve IsActive(0 To nstages)
        End Sub
        ''' <summary>
        ''' Without Preserve, every result array is recreated as zeros with nstages + 1 elements,
        ''' discarding all earlier results. The table reader and copy call this before filling
        ''' values.
        ''' </summary>
        Public Sub ResetResults(ByVal nstages As Integer)
            ReDim MomentX(0 To nstages)
            ReDim MomentY(0 To nstages)
            ReDim NormalForces(0 To nstages)
            ReDim Bearings(0 To nstages)
            ReDim AxialValues(0 To nstages)
            ReDim Deflection(0 To nstages)
            ReDim AxialForce3(0 To nstages)


            ReDim Displacement(0 To nstages)
            ReDim Inertia(0 To nstages)
            ReDim LeftWallLoad(0 To nstages)
            ReDim Curvatures(0 To nstages)
            ReDim JointLoad(0 To nstages)
            ReDim AxialLoad(0 To nstages)
            ReDim Curvature(0 To nstages)
            ReDim Moment(0 To nstages)
            ReDim BottomLoad(0 To nstages)
            ReDim Compression(0 To nstages)
            ReDim Load(0 To nstages)

            ReDim Pressure(0 To nstages)
            ReDim Radius(0 To nstages)
            ReDim Bearing(0 To nstages)
            ReDim AxialCapacity(0 To nstages)
            ReDim DesignRatioV(0 To nstages)

            ReDim StressCheck(0 To nstages)
            ReDim StressCheckM(0 To nstages)
            ReDim StressCheckV(0 To nstages)

            ReDim BeamChecks(0 To BinaryResources.GetInt(3) - 1, 0 To nstages)
        End Sub

        ''' <summary>
        ''' Resizes with Preserve, so values for stages up to the smaller of the old and new bounds
        ''' survive. Preserve may change only the last dimension of BeamChecks, so its first bound
        ''' must stay the stored count that ResetResults uses.
        ''' </summary>
        Public Sub ResetResults(ByVal nstages As Integer, ByVal HasResister As Boolean)
            ReDim Preserve MomentX(0 To nstages)
            ReDim Preserve MomentY(0 To nstages)
            ReDim Preserve NormalForces(0 To nstages)
            ReDim Preserve Bearings(0 To nstages)

            ReDim Preserve AxialValues(0 To nstages)
            ReDim Preserve Load(0 To nstages)
            ReDim Preserve Pressure(0 To nstages)
            ReDim Preserve Radius(0 To nstages)
            ReDim Preserve Bearing(0 To nstages)

            ReDim Preserve Deflection(0 To nstages)
            ReDim Preserve AxialForce3(0 To nstages)
            ReDim Preserve Displacement(0 To nstages)
            ReDim Preserve Inertia(0 To nstages)
            ReDim Preserve LeftWallLoad(0 To nstages)
            ReDim Preserve Curvatures(0 To nstages)
            ReDim Preserve JointLoad(0 To nstages)
            ReDim Preserve AxialLoad(0 To nstages)
            ReDim Preserve Curvature(0 To nstages)
            ReDim Preserve Moment(0 To nstages)
            ReDim Preserve BottomLoad(0 To nstages)
            ReDim Preserve Compression(0 To nstages)

            ReDim Preserve AxialCapacity(0 To nstages)
            ReDim Preserve DesignRatioV(0 To nstages)
            ReDim Preserve StressCheck(0 To nstages)
            ReDim Preserve StressCheckM(0 To nstages)
            ReDim Preserve StressCheckV(0 To nstages)
            ReDim Preserve BeamChecks(0 To BinaryResources.GetInt(3) - 1, 0 To nstages)
        End Sub

        ''' <summary>
        ''' Inclusive on both ends: Activatefrom(2, 4) sets stages 2, 3 and 4. A start above nstages
        ''' changes nothing, and an nstages above the IsActive upper bound throws.
        ''' </summary>
        Public Sub Activatefrom(ByVal i As Integer, ByVal nstages As Integer)
            Dim j As Integer
            For j = i To nstages
                IsActive(j) = True
            Next j
        End Sub
        Public Sub Deactivatefrom(ByVal i As Integer, ByVal nstages As Integer)
            Dim j As Integer
            For j = i To nstages
                IsActive(j) = False
            Next j
        End Sub
        ''' <summary>
        ''' Uses the array's own bound, so it needs no stage count from the caller.
        ''' </summary>
        Public Sub ActivateAll()
            Dim i As Integer
            For i = 0 To IsActive.GetUpperBound(0)
                IsActive(i) = True
            Next i
        End Sub
        Public Sub DeactivateAll()
            Dim i As Integer
            For i = 0 To IsActive.GetUpperBound(0)
                IsActive(i) = False
            Next i
        End Sub

        ''' <summary>
        ''' Copies a into b; the instance it is called on is not read. The stage count is taken from
        ''' a's IsActive, so a's AxialForce must be at least that long.
        ''' </summary>
        Public Sub copy(ByRef a As LoadRecord, ByRef b As LoadRecord, ByVal CopyResults As Boolean)
            Dim i As Integer, MaxStageNumber As Integer
            MaxStageNumber = a.IsActive.GetUpperBound(0)

            b.ResetInputStages(MaxStageNumber)
            b.PositionX = a.PositionX
            b.Name = a.Name
            b.PositionZ = a.PositionZ
            b.BaseType = a.BaseType
            b.IsPointLoad = a.IsPointLoad
            b.Index = a.Index
            b.Angle = a.Angle
            b.Wallindex = a.Wallindex
            b.Supportindex = a.Supportindex
            b.Ntype = a.Ntype
            b.Nuser = a.Nuser
            b.Npercent = a.Npercent
            b.LunbracedY = a.LunbracedY
            b.Ltotal = a.Ltotal
            b.LoadX = a.LoadX
            b.LuserY = a.LuserY

            b.tempXface = a.tempXface
            b.WalerSectionType = a.WalerSectionType
            b.TypeUnbracedY = a.TypeUnbracedY
            b.SupportOffset = a.SupportOffset

            For i = 0 To MaxStageNumber
                b.IsActive(i) = a.IsActive(i)
                b.AxialForce(i) = a.AxialForce(i)
            Next i
            If CopyResults Then

                ' b's results are zeroed first, so any entry not reached below stays 0 rather than
                ' keeping b's old value.
                b.ResetResults(MaxStageNumber)

                ' If a's result arrays are Nothing or shorter, the exception is swallowed. The
                ' scalars copied before the failure stay set and the remaining stages stay zero.
                Try
                    b.MaxStageIndex = a.MaxStageIndex
                    b.Bending = a.Bending
                    b.MaxStressMoment = a.MaxStressMoment
                    b.AxialForce2 = a.AxialForce2
                    b.MaxBending = a.MaxBending
                    b.MaxMomentYEnvelope = a.MaxMomentYEnvelope
                    b.ColumnIndexAe = a.ColumnIndexAe
                    b.Demand = a.Demand
                    b.Pmax = a.Pmax
                    b.Capacity = a.Capacity
                    b.Allowable = a.Allowable
                    b.GlobalNormal = a.GlobalNormal
                    b.Eccentricity = a.Eccentricity
                    b.GlobalPmax = a.GlobalPmax
                    b.GlobalStressCheck = a.GlobalStressCheck
                    b.GlobalStressMoment = a.GlobalStressMoment
                    b.GlobalStressShear = a.GlobalStressShear

                    For i = 0 To MaxStageNumber
                        b.MomentX(i) = a.MomentX(i)
                        b.MomentY(i) = a.MomentY(i)
                        b.NormalForces(i) = a.NormalForces(i)
                        b.Bearings(i) = a.Bearings(i)
                        b.AxialValues(i) = a.AxialValues(i)
                        b.Deflection(i) = a.Deflection(i)
                        b.AxialForce3(i) = a.AxialForce3(i)
                        b.Displacement(i) = a.Displacement(i)
                        b.Inertia(i) = a.Inertia(i)
                        b.LeftWallLoad(i) = a.LeftWallLoad(i)
                        b.Curvatures(i) = a.Curvatures(i)
                        b.JointLoad(i) = a.JointLoad(i)
                        b.AxialLoad(i) = a.AxialLoad(i)
                        b.Curvature(i) = a.Curvature(i)
                        b.Moment(i) = a.Moment(i)
                        b.BottomLoad(i) = a.BottomLoad(i)
                        b.Compression(i) = a.Compression(i)
                        b.Load(i) = a.Load(i)
                        b.Pressure(i) = a.Pressure(i)

                        b.Radius(i) = a.Radius(i)
                        b.Bearing(i) = a.Bearing(i)
                        b.AxialCapacity(i) = a.AxialCapacity(i)
                        b.DesignRatioV(i) = a.DesignRatioV(i)
                        b.StressCheck(i) = a.StressCheck(i)
                        b.StressCheckM(i) = a.StressCheckM(i)
                        b.StressCheckV(i) = a.StressCheckV(i)
                        b.BeamChecks(0, i) = a.BeamChecks(0, i)
                        b.BeamChecks(1, i) = a.BeamChecks(1, i)

                    Next i
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Duplicates stage j into stage k of this record. With docopyresults, a subset of the
        ''' result arrays is copied, and a failure part-way leaves the earlier assignments in place.
        ''' </summary>
        Public Sub copystage(ByRef j As Integer, ByRef k As Integer, ByVal docopyresults As Boolean)
            IsActive(k) = IsActive(j)
            AxialForce(k) = AxialForce(j)
            If docopyresults Then
                Try
                    MomentX(k) = MomentX(j)
                    MomentY(k) = MomentY(j)
                    Deflection(k) = Deflection(j)
                    AxialForce3(k) = AxialForce3(j)
                    Displacement(k) = Displacement(j)
                    Inertia(k) = Inertia(j)
                    LeftWallLoad(k) = LeftWallLoad(j)
                    Curvatures(k) = Curvatures(j)
                    JointLoad(k) = JointLoad(j)
                    AxialLoad(k) = AxialLoad(j)
                    Curvature(k) = Curvature(j)
                    Moment(k) = Moment(j)
                    BottomLoad(k) = BottomLoad(j)
                    Compression(k) = Compression(j)
                    AxialCapacity(k) = AxialCapacity(j)
                    DesignRatioV(k) = DesignRatioV(j)
                    StressCheck(k) = StressCheck(j)
                    StressCheckM(k) = StressCheckM(j)
                    StressCheckV(k) = StressCheckV(j)
                Catch ex As Exception

                End Try
            End If

        End Sub

        ''' <summary>
        ''' Grows the record by one stage and fills the new stage from the previous last one. For
        ''' example, an upper bound of 3 becomes 4 and stage 4 starts as a copy of stage 3. Without
        ''' DoResults, the result arrays keep their old size.
        ''' </summary>
        Public Sub AddStage(ByVal DoResults As Boolean)
            Dim it As Integer, itn As Integer ' iterator
            it = IsActive.GetUpperBound(0)
            itn = it + 1
            ResetInputStages(itn)
            ' Calls the Preserve overload, so existing stage results are not wiped.
            If DoResults Then ResetResults(itn, True)

            ' Runs after resizing, so index itn exists in every array it writes.
            copystage(it, itn, DoResults)
        End Sub
        ''' <summary>
        ''' Adds one stage to every record in stageslist; this instance itself is not changed.
        ''' </summary>
        Public Sub AddStage(ByVal DoResults As Boolean, ByRef stageslist As List(Of LoadRecord))
            Dim j As Integer, mycount As Integer
            mycount = stageslist.Count
            If mycount = 0 Then Exit Sub
            For j = 0 To mycount - 1
                stageslist(j).AddStage(DoResults)
            Next j
        End Sub

    End Class


#Region "list functions for LoadRecord"

    ''' <summary>
    ''' Replaces the destination contents with fresh records, each filled from the source item at
    ''' the same position. The source item is both the instance and the first argument of copy.
    ''' </summary>
    Public Sub CopyWaleBeams(ByVal Nameswalebeams As System.Collections.Generic.List(Of LoadRecord), ByRef myWalebeams As System.Collections.Generic.List(Of LoadRecord), ByRef CopyResults As Boolean)
        Dim k As Integer, lwall As Integer
        myWalebeams.Clear()
        lwall = Nameswalebeams.Count - 1
        If lwall >= 0 Then
            For k = 0 To lwall
                myWalebeams.Add(New LoadRecord)
                Nameswalebeams.Item(k).copy(Nameswalebeams.Item(k), myWalebeams.Item(k), CopyResults)
            Next k
        End If
    End Sub
    ''' <summary>
    ''' Removes one record and repairs the support links that refer to records by list position,
    ''' then rechecks support lengths. Each step has its own Try, so a failure in one does not stop
    ''' the next.
    ''' </summary>
    Public Sub DeleteWaleBeam(ByRef walebeams As System.Collections.Generic.List(Of LoadRecord), ByRef selectedindex As Integer, ByRef CopyResults As Boolean, ByRef myds As SummaryTableBuilder.DesignSection, ByRef fromAction As CountryLookup.ProjectModel)


        Dim k As Integer
        Try
            ' An out-of-range index throws here and the exception is ignored.
            walebeams.RemoveAt(selectedindex)
        Catch ex As Exception


        End Try

        ' Links to the removed record must be cleared before the others are shifted. Otherwise a
        ' link to the next record would drop onto selectedindex and be cleared by mistake.
        Try
            For k = 0 To myds.Supports2.Count - 1
                If myds.Supports2(k).WaleBeamIndex = selectedindex Then
                    myds.Supports2(k).WaleBeamIndex = -1
                End If
                If myds.Supports2(k).WaleBeamIndexEnd = selectedindex Then
                    myds.Supports2(k).WaleBeamIndexEnd = -1
                End If
            Next k

            ' Shifts links above the removed position down by one, so they still name the same
            ' record. Deleting 1 turns links 0, 1 and 2 into 0, -1 and 1.
            For k = 0 To myds.Supports2.Count - 1
                If myds.Supports2(k).WaleBeamIndex >= 0 Then
                    If myds.Supports2(k).WaleBeamIndex > selectedindex Then
                        myds.Supports2(k).WaleBeamIndex -= 1
                    End If
                End If
                If myds.Supports2(k).WaleBeamIndexEnd >= 0 Then
                    If myds.Supports2(k).WaleBeamIndexEnd > selectedindex Then
                        myds.Supports2(k).WaleBeamIndexEnd -= 1
                    End If
                End If
            Next k
        Catch ex As Exception

        End Try
        Try
            ' Lengths are rechecked against the first wall's stages only.
            Recheck_SupportLengths(myds.Supports2, myds.Walls(0).Stages, myds.ProjectInfo, myds, fromAction)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Leaves Entries holding exactly one support with default settings.
    ''' </summary>
    Public Sub CreateDefaultWaleSupports(ByRef myParams As ProjectInfoHelper.ProjectInfo2)
        Entries.Clear()
        Entries.Add(New WalerSupport)
        Entries(0).SetDefault(myParams)
        ' Set after SetDefault, so this name replaces any name that SetDefault assigns.
        Entries(0).Name = "Waler"
    End Sub

#End Region

End Module
