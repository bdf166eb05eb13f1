Imports System.Math

Partial Module TunnelData
    Partial Public Class TunnelModel
        ' inflow of m3/s per m of tunnel in l/s per m, and in US gallons per minute per 100 ft
        Private Const INFLOW_m3_sec_m As Double = 1000
        Private Const INFLOW_m3_sec_MM As Double = 15850.32 * 30.48
        ' start value of the minimum searches below: negative until the first loaded segment sets it
        Private Const dV As Double = -1

        ''' <summary>
        ''' Starting from BaseElevation means an empty Regions list returns BaseElevation, and the
        ''' vertical bounds always include it.
        ''' </summary>
        Public Function GetMaxY() As Double
            Dim aX = Me.BaseElevation
            For Each pp In Regions
                aX = Math.Max(aX, pp.GetMaxY)
            Next
            Return aX
        End Function
        Public Function GetMinY() As Double
            Dim aX = BaseElevation
            For Each pp In Regions
                aX = Math.Min(aX, pp.GetMinY)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Example: with regions spanning x 2 to 14, the width is 12.
        ''' </summary>
        Public Function GetXsize() As Double
            Dim minX = GetMinX()
            Return GetMaxX() - minX
        End Function
        ''' <summary>
        ''' Together with GetRightSideXoffset, this splits the overall width at CenterX. Example:
        ''' with a span of 2 to 14 and CenterX 8, both offsets are 6.
        ''' </summary>
        Public Function GetLeftSideXoffset() As Double
            Dim minX = GetMinX()
            Return CenterX - minX
        End Function
        Public Function GetRightSideXoffset() As Double
            Return GetMaxX() - CenterX
        End Function
        ''' <summary>
        ''' Builds a string table for display with stage names in row 0, crackINT in row 1 and
        ''' crackEXT in row 3. Column 0 holds the headers, and there is one further column per
        ''' stage. Any exception, such as a stage index beyond an array, makes it return Nothing.
        ''' </summary>
        Public Function GenerateCrackWidthTable(DoForCrackWidth As Boolean, ByRef PROJ As SummaryTableBuilder.DesignSection, ByRef SEC As HelixPile.TunnelSegmentResults) As String(,)
            Try
                ' xc is the last index of crackEXT, so the table has xc + 2 columns: the header
                ' plus one column per stage entry.
                Dim xc = SEC.crackEXT.GetUpperBound(0)
                Dim D(3, xc + 1) As String
                D(0, 0) = ""
                Dim pc As Integer = 0
                If DoForCrackWidth Then
                    Dim fact As Double = 1000 'm to mm
                    ' Unit systems above 1 scale by LengthFactor times 1000 instead of a plain
                    ' 1000.
                    If PROJ.ProjectInfo.UnitSystem > 1 Then fact = PROJ.ProjectInfo.LengthFactor * 1000 'ft to inch
                    D(1, 0) = "Σremit"
                    D(3, 0) = "Σrext"
                    For k = 0 To xc
                        pc += 1
                        D(0, pc) = PROJ.Walls(0).Stages(k).Name
                        ' Example: 0.000215 times 1000 gives 0.215, rounded to 3 decimals and
                        ' stored as text through implicit conversion.
                        D(1, pc) = Math.Round(SEC.crackINT(k) * fact, 3)
                        D(3, pc) = Math.Round(SEC.crackEXT(k) * fact, 3)
                    Next
                Else
                    D(1, 0) = "Cracking External<br />" & PROJ.ProjectInfo.Finish & ""
                    D(3, 0) = "Crakcing Internal<br />" & PROJ.ProjectInfo.Finish & ""
                    ' This branch runs to GetNumberOfStages inclusive rather than to xc. Values
                    ' are not scaled and are rounded to Alignment + 3 decimals.
                    For p = 0 To PROJ.GetNumberOfStages()
                        pc += 1
                        D(0, pc) = PROJ.Walls(0).Stages(p).Name
                        D(1, pc) = Math.Round(SEC.crackINT(p), PROJ.ProjectInfo.Alignment + 3)
                        D(3, pc) = Math.Round(SEC.crackEXT(p), PROJ.ProjectInfo.Alignment + 3)
                    Next
                End If
                Return D
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Builds a table with stage names in row 0 and scaled InflowFactors in row 1 for stages
        ''' 0..GetNumberOfStages inclusive. Any exception makes it return Nothing.
        ''' </summary>
        Public Function GenerateWaterInflowTables(DoForCrackWidth As Boolean, ByRef PROJ As SummaryTableBuilder.DesignSection, ByRef SEC As HelixPile.TunnelSegmentResults) As String(,)
            Try
                Dim xc = SEC.crackEXT.GetUpperBound(0)
                Dim D(2, xc + 1) As String
                D(0, 0) = ""
                Dim pc As Integer = 0
                Dim nd As Integer = 2
                Dim fact As Double = INFLOW_m3_sec_m
                D(1, 0) = "Inflow [l/sec/m]"
                If PROJ.ProjectInfo.UnitSystem > 1 Then
                    fact = INFLOW_m3_sec_MM
                    D(1, 0) = "Inflow [as,r/min/100m]"
                End If
                Dim mx As Double
                ' mx starts at 0, so only positive scaled inflows can raise it.
                For stage = 0 To PROJ.GetNumberOfStages()
                    mx = Math.Max(mx, Me.InflowFactors(stage) * fact)
                Next
                ' The threshold is 0.01 / 1.281^2 ≈ 0.0061. When even the largest scaled inflow
                ' stays below it, the factor switches to 0.01 and the header text is edited.
                If mx < 0.01 / 1.281 ^ nd Then
                    fact = 0.01
                    D(1, 0) = D(1, 0).Replace("784", "")
                End If
                For stage = 0 To PROJ.GetNumberOfStages()
                    pc += 1
                    ' Example: an inflow factor of 2e-5 times 1000 gives 0.02, shown with nd = 2
                    ' decimals.
                    Dim DI As Double = Me.InflowFactors(stage) * fact
                    D(0, pc) = PROJ.Walls(0).Stages(stage).Name
                    D(1, pc) = Math.Round(DI, nd)
                Next
                Return D
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' The maximum starts at 0, so the result is never negative and is 0 when there are no
        ''' segment results.
        ''' </summary>
        Public Function ReturnMaxStressCheck() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(SEC.StressCheckMax, aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Covers stage sd only, taking the larger of the two stress-check arrays over all
        ''' segments.
        ''' </summary>
        Public Function ReturnMaxStressCheck(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(SEC.StressCheckMaxMST(sd), aX)
                aX = Max(SEC.StressCheckMaxPST(sd), aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Only segment results whose sectionId is in the list count. An empty list gives 0.
        ''' </summary>
        Public Function ReturnMaxStressCheck(ByRef SEGMENTIDs As List(Of Integer)) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                If SEGMENTIDs.Contains(SEC.sectionId) Then aX = Max(SEC.StressCheckMax, aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the largest shear check over every stage of every segment.
        ''' </summary>
        Public Function ReturnMaxStressCheckShear() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(GeometryHelpers.Array_FindMax(SEC.StressCheckMaxV), aX)
            Next
            Return aX
        End Function
        Public Function ReturnMaxStressCheckShear(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(SEC.StressCheckMaxV(sd), aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the positive envelope over all stages. The 0 start means the result is never
        ''' negative.
        ''' </summary>
        Public Function ReturnMaxMoment() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(GeometryHelpers.Array_FindMax(SEC.Mmax), aX)
            Next
            Return aX
        End Function
        Public Function ReturnMaxMoment(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Max(SEC.Mmax(sd), aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the negative envelope. Starting at 0 means the result is never above 0.
        ''' </summary>
        Public Function ReturnMinMoment() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Min(GeometryHelpers.Array_FindMin(SEC.Mmin), aX)
            Next
            Return aX
        End Function
        Public Function ReturnMinMoment(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                aX = Min(SEC.Mmin(sd), aX)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Only segments with a nonzero moment at stage sd count. Because dV is negative, the first
        ''' such segment seeds the minimum with its own value, and later ones can only lower it.
        ''' Returns -1 when no segment is loaded at sd.
        ''' </summary>
        Public Function ReturnMinMext(ByRef sd As Integer) As Double
            Dim aX As Double = dV
            For Each SEC In SegmentResults
                If (SEC.Mmax(sd) <> 0) Or (SEC.Mmin(sd) <> 0) Then
                    If aX < 0 Then aX = GeometryHelpers.Array_FindMin(SEC.McapL, sd)
                    aX = Min(GeometryHelpers.Array_FindMin(SEC.McapL, sd), aX)
                End If
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Same seeding rule as ReturnMinMext, applied to McapR.
        ''' </summary>
        Public Function ReturnMinMint(ByRef sd As Integer) As Double
            Dim aX As Double = dV
            For Each SEC In SegmentResults
                If (SEC.Mmax(sd) <> 0) Or (SEC.Mmin(sd) <> 0) Then
                    If aX < 0 Then aX = GeometryHelpers.Array_FindMin(SEC.McapR, sd)
                    aX = Min(GeometryHelpers.Array_FindMin(SEC.McapR, sd), aX)
                End If
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Same seeding rule, with the minimum taken over both the VcapBOT and VcapTOP values.
        ''' </summary>
        Public Function ReturnMinVcap(ByRef sd As Integer) As Double
            Dim aX As Double = dV
            For Each SEC In SegmentResults
                If (SEC.Mmax(sd) <> 0) Or (SEC.Mmin(sd) <> 0) Then
                    If aX < 0 Then
                        aX = GeometryHelpers.Array_FindMin(SEC.VcapBOT, sd)
                        aX = Min(GeometryHelpers.Array_FindMin(SEC.VcapTOP, sd), aX)
                    End If
                    aX = Min(GeometryHelpers.Array_FindMin(SEC.VcapBOT, sd), aX)
                    aX = Min(GeometryHelpers.Array_FindMin(SEC.VcapTOP, sd), aX)
                End If
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the absolute envelope of Qmax and Qmin over every stage, with the stage count
        ''' taken from each segment's Qmax.
        ''' </summary>
        Public Function ReturnMaxShear() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    For k = 0 To .Qmax.GetUpperBound(0)
                        aX = Max(Math.Abs(.Qmax(k)), aX)
                        aX = Max(Math.Abs(.Qmin(k)), aX)
                    Next
                End With
            Next
            Return aX
        End Function
        Public Function ReturnMaxShear(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    aX = Max(Math.Abs(.Qmax(sd)), aX)
                    aX = Max(Math.Abs(.Qmin(sd)), aX)
                End With
            Next
            Return aX
        End Function
        ''' <summary>
        ''' For each segment, this calls the per-stage overload once per stage index of that
        ''' segment's Nmax. That overload scans all segments itself, so the work grows with segments
        ''' squared times stages. ReturnMaxDX, ReturnMaxDy and ReturnMaxDtotal use the same pattern.
        ''' </summary>
        Public Function ReturnMaxAxial() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                For k = 0 To SEC.Nmax.GetUpperBound(0)
                    aX = Max(ReturnMaxAxial(k), aX)
                Next
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the absolute envelope of Nmax and Nmin at stage sd across all segments.
        ''' </summary>
        Public Function ReturnMaxAxial(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    aX = Max(Math.Abs(.Nmax(sd)), aX)
                    aX = Max(Math.Abs(.Nmin(sd)), aX)
                End With
            Next
            Return aX
        End Function
        Public Function ReturnMaxDX() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                For k = 0 To SEC.Nmax.GetUpperBound(0)
                    aX = Max(ReturnMaxDX(k), aX)
                Next
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the absolute envelope of the x displacement range at stage sd.
        ''' </summary>
        Public Function ReturnMaxDX(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    aX = Max(Math.Abs(.Dxmax(sd)), aX)
                    aX = Max(Math.Abs(.dxmin(sd)), aX)
                End With
            Next
            Return aX
        End Function
        Public Function ReturnMaxDy() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                For k = 0 To SEC.Nmax.GetUpperBound(0)
                    aX = Max(ReturnMaxDy(k), aX)
                Next
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the absolute envelope of the y displacement range at stage sd.
        ''' </summary>
        Public Function ReturnMaxDy(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    aX = Max(Math.Abs(.Dymax(sd)), aX)
                    aX = Max(Math.Abs(.dymin(sd)), aX)
                End With
            Next
            Return aX
        End Function
        Public Function ReturnMaxDtotal() As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                For k = 0 To SEC.Nmax.GetUpperBound(0)
                    aX = Max(ReturnMaxDtotal(k), aX)
                Next
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Resultant displacement at each point k for stage sd. Example: dx 3 and dy 4 give 5.
        ''' Segments without a dx array are skipped.
        ''' </summary>
        Public Function ReturnMaxDtotal(ByRef sd As Integer) As Double
            Dim aX As Double
            For Each SEC In SegmentResults
                With SEC
                    If Not .dx Is Nothing Then
                        For k = 0 To .dx.GetUpperBound(0)
                            aX = Max(aX, Math.Sqrt(.dx(k, sd) ^ 2 + .dy(k, sd) ^ 2))
                        Next
                    End If
                End With
            Next
            Return aX
        End Function
        ''' <summary>
        ''' The governing value is the largest MinReinfBurstingRadial over InternalRings, or 0 when
        ''' there are none.
        ''' </summary>
        Public Function ReturnMinTBMreinf() As Double
            Dim aX As Double = 0
            For Each STP In InternalRings
                aX = Max(aX, STP.MinReinfBurstingRadial)
            Next
            Return aX
        End Function
        ''' <summary>
        ''' Takes the largest required steel area over every burst result of every gasket of every
        ''' internal ring.
        ''' </summary>
        Public Function ReturnMinSealBurstReinforcement() As Double
            Dim aX As Double = 0
            For Each stp In InternalRings
                For Each GSK In stp.GasketResults
                    For Each BST In GSK.BurstRes
                        aX = Max(aX, BST.AsReq)
                    Next
                Next
            Next
            Return aX
        End Function
        Public Sub SetTrainActualPosition(ByRef PROJ As CountryLookup.ProjectModel)
            For Each TR In Trains
                SetTrainActualPosition(PROJ, TR)
            Next
        End Sub
        ''' <summary>
        ''' Sets the train's CenterX and Elevation in model coordinates. The horizontal position is
        ''' either the absolute offset or CenterX plus the offset. The elevation depends on the
        ''' SHAPE_TYPE of the section matched by SectionTag.
        ''' </summary>
        Public Sub SetTrainActualPosition(ByRef PROJ As CountryLookup.ProjectModel, ByRef TR As RailwayModel.StageHolder)
            'cdef trains positions are defined related to the system created by origin z and R for a circular tunnel
            ' the actual position must be defined relative to the x positive right, y up with origin z tunnel-ground level
            Dim R As TunnelSection = TunnelSection.ReturnBasedOnTag(SectionTag, PROJ.Stages2)
            Dim actz As Double = BaseElevation
            Dim actX As Double = Me.CenterX
            If TR.Train.IsAbsolutePosition Then
                actX = TR.Train.Offset
            Else
                actX += TR.Train.Offset
            End If
            TR.CenterX = actX
            ' caclulate y position
            Select Case R.SHAPE_TYPE
                ' The level is BaseElevation minus the radius plus the lining thickness (the final
                ' lining, plus the initial one if present). Without a filler, the track follows
                ' the inner circle of radius RE. Example: Radius 3 and hS 0.3 give RE 2.7. An
                ' offset of 1.35 gives asin(0.5) = 30°, so z = BaseElevation − 2.338. An offset
                ' larger than RE makes Asin return NaN.
                Case 0
                    ' circular or egg section
                    Dim hS As Double = PROJ.LiningSections(R.LiningId_final).HeightEq
                    If R.HAS_INITIAL_PROP Then hS += PROJ.LiningSections(R.LiningId_Initial).HeightEq
                    actz = Me.BaseElevation - R.Radius + hS
                    If Not R.HasTunnelFiller Then
                        Dim RE As Double = (R.Radius - hS)
                        Dim AA As Double = Math.Asin((Me.CenterX - actX) / RE)
                        actz = Me.BaseElevation - RE * Math.Cos(AA)
                    Else
                        ' With a filler, the track sits on top of the filler above the inner
                        ' invert.
                        actz += R.TunnelFiller.HTOTAL
                    End If
                ' For this shape the elevation stays at BaseElevation.
                Case 3
                    ' if there is a filler ,do nothing, the tunnel is modeled as is, only displacements differ
                    If Not R.HasTunnelFiller Then
                    End If
                ' For a slab base, the track sits one base lining thickness above BaseElevation.
                Case 1
                    ' the slab base in natural ground
                    Dim B1 = PROJ.LiningSections(R.LiningId_base)
                    actz = Me.BaseElevation + B1.HeightEq
                Case 2
                    Dim B1 = PROJ.LiningSections(R.LiningId_final)
                    ' The final lining thickness is scaled by LevelFactor.
                    actz = Me.BaseElevation + B1.HeightEq * PROJ.GeneralInfo.LevelFactor
            End Select
            TR.Elevation = actz
            TR.CenterX = actX
        End Sub
        ''' <summary>
        ''' Accumulates into the caller's values: QXPmax can only rise and Qxmin can only fall. The
        ''' caller must initialise both, because they are ByRef and are not reset here.
        ''' </summary>
        Public Sub ReturnMaxQxABS(ByRef sd As Integer, ByRef QXPmax As Double, ByRef Qxmin As Double)
            Dim qLow As Double, qHigh As Double
            For Each STP In SegmentResults
                STP.ReturnMaxMinSurcharge(sd, qLow, qHigh)
                QXPmax = Max(QXPmax, qHigh)
                Qxmin = Min(Qxmin, qLow)
            Next
        End Sub
        Public Sub PositionTunnelInternalXloads()
            For Each xx In InternalLineLoads
                PositionTunnelInternalXload(xx)
            Next
        End Sub
        ''' <summary>
        ''' Needs a region described as "TUNNEL" that has at least two cuts. It sets every Z
        ''' position to BaseElevation + Magnitude, then intersects the cut polyline with the segment
        ''' from (CenterX − 1000, ZPositions(1)) to (CenterX + 1000, BaseElevation). Enabled loads
        ''' take the smallest crossing x and disabled ones the largest. With no crossing, XPosition
        ''' is left unchanged.
        ''' </summary>
        Public Sub PositionTunnelInternalXload(ByRef LL As LineLoad)
            Dim myr As TunnelModelRegion = Nothing
            Dim Xd() As Double = Nothing, Yd() As Double = Nothing
            For Each rr In Regions
                If rr.Description = "TUNNEL" Then
                    myr = rr
                    Exit For
                End If
            Next
            GeometryHelpers.ArraySetVal(LL.Stages.ZPositions, BaseElevation + LL.Magnitude)
            If GeometryHelpers.Path_Segment_Intersect_List(myr.Cuts(1).Points, CenterX - 1000, LL.Stages.ZPositions(1), CenterX + 1000, BaseElevation, Xd, Yd) Then
                If LL.IsEnabled Then
                    LL.Stages.XPosition = GeometryHelpers.Array_FindMin(Xd)
                Else
                    LL.Stages.XPosition = GeometryHelpers.Array_FindMax(Xd)
                End If

            End If

        End Sub
        ''' <summary>
        ''' Shifts the centre and every region by the same amounts so the geometry stays consistent.
        ''' Trains and line loads are not moved here.
        ''' </summary>
        Public Sub Move(ByRef dx As Double, ByRef dz As Double)
            CenterX += dx
            BaseElevation += dz
            For Each r In Regions
                r.Move(dx, dz)
            Next
        End Sub
    End Class
    Partial Public Class TunnelInstanceStageProperties

#Region "INSTANCE PROPERTIES MODIFIED WITH TIME"

        ''' <summary>
        ''' Lookups match entries by StageNumber up to a requested stage. ModelArea is used only
        ''' together with StageNumber to detect duplicates.
        ''' </summary>
        Public StageNumber As Integer ' the stage number
        Public IsActive As Boolean = True
        Public hasPartialDeactivation As Boolean = True
        Public hasActivateContraction As Boolean = True
        Public InternalPressure As Double = 0.0 ' Kpa
        ''' <summary>
        ''' A zero value excludes the entry from the volume loss lookup.
        ''' </summary>
        Public SoilLossPercent As Double = 0.0
        Public PorePressureRatio As Double = 100
        Public ModelArea As Integer
        ''' <summary>
        ''' This flag gates whether Permeability overrides the section default.
        ''' HasUserDefinedConsolidationTime does the same for ConsolidationTime.
        ''' </summary>
        Public HasUserSpecifiedPermeability As Boolean
        Public Permeability As Double
        Public HasUserDefinedConsolidationTime As Boolean
        Public ConsolidationTime As Double
        Public TreatAsPermeable As Boolean
        Public DrawDownPercent As Double = 100
        ''' <summary>
        ''' Read by ReturnStiffnessAdjustment. Mode 2 uses StiffnessJointsPercent and Njoints, mode
        ''' 1 uses UserStiffnessAdjust, and any other value gives 1.
        ''' </summary>
        Public StiffnessAdjustmentMode As Integer ' 0 ver 1, ver 2, 
        Public Const StiffnessModeNone As Integer = 0
        Public Const StiffnessModeUniform As Integer = 1
        Public Const StiffnessModeGraded As Integer = 2
        Public UserStiffnessAdjust As Double = 1.0
        Public StiffnessJointsPercent As Double = 100 ' DEAfault
        Public Njoints As Integer = 17
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Converts only InternalPressure, multiplying it by u.SectionModulus and rounding it to
        ''' u.o decimals when DoRound is set. All other fields are left unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            InternalPressure *= u.SectionModulus

            If DoRound Then
                InternalPressure = Math.Round(InternalPressure, u.o)
            End If

        End Sub
#End Region

    End Class
End Module
