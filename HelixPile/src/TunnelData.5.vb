Option Compare Text

Imports ZedGraph

''' <summary>
''' Null MyNameSpace for global/general functions
''' </summary>
Partial Module TunnelData

    Partial Public Class TunnelModel


        ''' <summary>
        ''' Get the closest intersection line
        ''' </summary>
        Public Function getSegmentOuterLineIntersection(ByRef x As Double, ByRef z As Double, ByRef mdlx As Double, ByRef mdlz As Double, ByRef memIntName As Double) As GraphDrawing2.DataPoint

            'Find the closest intersection to the base point location
            If Me.Regions.Count <= BinaryResources.GetInt(3) Then
                ' Single-region-count branch: the result starts at the base point (x, z), so if no
                ' region qualifies the caller gets the base point back unchanged.
                Dim varintersection As New GraphDrawing2.DataPoint
                varintersection.X = x
                varintersection.Y = z
                ' The scan runs only when Regions.Count exceeds GetInt(1); otherwise the base
                ' point from above is returned as is.
                If Me.Regions.Count > BinaryResources.GetInt(1) Then
                    For j As Integer = BinaryResources.GetInt(1) To Me.Regions.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If Me.Regions(j).Type <= BinaryResources.GetInt(0) Then
                            ' Only the first region whose Type is at most GetInt(0) is asked for
                            ' an intersection; Exit For stops the scan, so later qualifying
                            ' regions are never consulted in this branch, and memIntName is passed
                            ' straight through to the boundary call.
                            varintersection = Me.Regions(j).Boundary.FindClosestIntersectionWithPath(x, z, mdlx, mdlz, memIntName)
                            Exit For
                        End If
                    Next
                End If
                Return varintersection
            Else
                ' AllInt and AllSmInt are parallel lists: entry k of each belongs to the same
                ' candidate, and the index chosen below reads both, so every Add must be made to
                ' both lists together.
                Dim AllInt As New List(Of GraphDrawing2.DataPoint)
                Dim AllSmInt As New List(Of Double)

                'Deal with multiple intersections
                For j As Integer = BinaryResources.GetInt(1) To Me.Regions.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Me.Regions(j).Type <= BinaryResources.GetInt(0) Then
                        Dim varintersection As New GraphDrawing2.DataPoint
                        varintersection.X = x
                        varintersection.Y = z
                        ' The base-point values set just above are replaced by whatever the
                        ' boundary returns for this region; memIntName is read right after the
                        ' call, so the value recorded is the one current after this region's
                        ' search.
                        varintersection = Me.Regions(j).Boundary.FindClosestIntersectionWithPath(x, z, mdlx, mdlz, memIntName)
                        ' Each coordinate equality with the base point is mapped to 1 or 0 and
                        ' compared with GetInt(1); a candidate passing both tests is kept whatever
                        ' memIntName holds, any other is kept only if memIntName differs from
                        ' GetDouble(8).
                        If If(varintersection.X = x, 1, 0) = BinaryResources.GetInt(1) And If(varintersection.Y = z, 1, 0) = BinaryResources.GetInt(1) Then
                            AllInt.Add(varintersection)
                            AllSmInt.Add(memIntName)
                        Else
                            If memIntName <> BinaryResources.GetDouble(8) Then
                                AllInt.Add(varintersection)
                                AllSmInt.Add(memIntName)
                            End If
                        End If
                    End If
                Next

                ' A winner is chosen only when more than GetInt(1) candidates were collected.
                If AllInt.Count > BinaryResources.GetInt(1) Then
                    'Select the closest solution to the origin xorigin , zorigin
                    Dim index As Integer = BinaryResources.GetInt(1)
                    ' Each candidate is scored by Math.Sqrt of its x and z offsets from the base
                    ' point raised to GetDouble(11) and summed; the candidate at index GetInt(1)
                    ' seeds the running best score and index.
                    Dim distsquared As Double = Math.Sqrt((AllInt(BinaryResources.GetInt(1)).X - x) ^ BinaryResources.GetDouble(11) + (AllInt(BinaryResources.GetInt(1)).Y - z) ^ BinaryResources.GetDouble(11))
                    ' The loop starts at the same index as the seed, so the seed is compared with
                    ' itself once; the strict < keeps the earliest candidate when two scores tie.
                    For i As Integer = BinaryResources.GetInt(1) To AllInt.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim NewDist As Double = Math.Sqrt((AllInt(i).X - x) ^ BinaryResources.GetDouble(11) + (AllInt(i).Y - z) ^ BinaryResources.GetDouble(11))
                        If NewDist < distsquared Then
                            index = i
                            distsquared = NewDist
                        End If
                    Next

                    ' The chosen candidate's memIntName is written back through the ByRef
                    ' parameter, so the caller sees the value that belongs to the returned point
                    ' and not the one left over from the last region searched.
                    memIntName = AllSmInt(index)
                    Return AllInt(index)
                End If
            End If
        End Function

#Region "Get deformation profile for section"

        ''' <summary>
        ''' Returns a size for this model's section, taken from the seclib entry whose Tag equals
        ''' SectionTag; the formula depends on that entry's SHAPE_TYPE.
        ''' </summary>
        Public Function getD(ByRef seclib As List(Of TunnelSection)) As Object


            Dim D As Double = 0
            ' The scan starts at index 1, so entry 0 is not examined; if several entries match,
            ' each overwrites D and the last match decides the result.
            For i = 1 To seclib.Count - 1
                If seclib(i).Tag = Me.SectionTag Then
                    Select Case seclib(i).SHAPE_TYPE
                        Case 0
                            ' Case 0 uses only the radius, scaled by GetDouble(11).
                            D = seclib(i).Radius * BinaryResources.GetDouble(11)
                        Case BinaryResources.GetInt(0)
                            ' Width and height are added and divided by GetDouble(11); case
                            ' GetInt(3) adds the radius into the same sum before dividing.
                            D = (seclib(i).Width + seclib(i).Height) / BinaryResources.GetDouble(11)
                        Case BinaryResources.GetInt(3)
                            D = (seclib(i).Width + seclib(i).Height + seclib(i).Radius) / BinaryResources.GetDouble(11)
                        Case BinaryResources.GetInt(2)
                            ' Both radii are scaled by GetDouble(11) and added to the height
                            ' before the whole sum is divided by GetDouble(11).
                            D = (seclib(i).RadiusHorizontal * BinaryResources.GetDouble(11) + seclib(i).Height + seclib(i).RadiusVertical * BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
                        Case BinaryResources.GetInt(15)
                            ' A polyline section is measured by its bounding box; the ±999999
                            ' seeds are replaced by the first point's coordinates as long as those
                            ' lie inside that range.
                            Dim minX As Double = 999999
                            Dim maxX As Double = -999999
                            Dim minY As Double = 999999
                            Dim maxY As Double = -999999
                            For j = 0 To seclib(i).Geometry.ExternalPolyline.pointlist.Count - 1
                                minX = Math.Min(minX, seclib(i).Geometry.ExternalPolyline.pointlist(j).x)
                                maxX = Math.Max(maxX, seclib(i).Geometry.ExternalPolyline.pointlist(j).x)

                                minY = Math.Min(minY, seclib(i).Geometry.ExternalPolyline.pointlist(j).y)
                                maxY = Math.Max(maxY, seclib(i).Geometry.ExternalPolyline.pointlist(j).y)
                            Next
                            ' Each box extent is divided by GetDouble(11) and the two are added;
                            ' for points whose x runs from 2 to 8 and y from 1 to 5, D =
                            ' 6/GetDouble(11) + 4/GetDouble(11).
                            D = (maxX - minX) / BinaryResources.GetDouble(11) + (maxY - minY) / BinaryResources.GetDouble(11)
                    End Select
                End If
            Next

            ' D stays 0 when no entry matched, when SHAPE_TYPE fits no case, or when the geometry
            ' itself gives zero; the function then returns GetInt(1) instead, so callers receive
            ' an Integer in that case and a Double otherwise, both boxed as Object.
            If D = 0 Then
                Return BinaryResources.GetInt(1)
            Else
                Return D
            End If

        End Function

#End Region

#Region "Get extreme pressures and axial forces"
#Region "Get internal pressures"
        ''' <summary>
        ''' Lowest InternalPressure among the StageParam entries whose StageNumber equals StageID;
        ''' getPmax below mirrors it with Math.Max and the GetDouble(797) seed.
        ''' </summary>
        Public Function getPmin(ByVal StageID As Integer) As Double

            ' The seed GetDouble(246) doubles as a "nothing found" marker, tested after the loop.
            Dim Pmin As Double = BinaryResources.GetDouble(246)

            For i = BinaryResources.GetInt(1) To Me.StageParam.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Me.StageParam(i).StageNumber = StageID Then
                    Pmin = Math.Min(Me.StageParam(i).InternalPressure, Pmin)
                End If
            Next

            ' An unchanged seed means no entry matched StageID, and GetDouble(8) is returned
            ' instead; a matching pressure exactly equal to the seed is reported the same way.
            If Pmin = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return Pmin

        End Function
        Public Function getPmax(ByVal StageID As Integer) As Double
            Dim Pmax As Double = BinaryResources.GetDouble(797)
            For i = BinaryResources.GetInt(1) To Me.StageParam.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Me.StageParam(i).StageNumber = StageID Then
                    Pmax = Math.Max(Me.StageParam(i).InternalPressure, Pmax)
                End If
            Next
            If Pmax = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return Pmax
        End Function
#End Region
#Region "Get extreme axial forces"
#Region "Axial forces"
        ''' <summary>
        ''' Unlike the pressure functions, no entries are filtered: every SegmentResults entry
        ''' contributes its Nmin for StageID, and StageID is passed on to each result's own Nmin.
        ''' </summary>
        Public Function Axialmin(ByVal StageID As Integer) As Double
            Dim Minvar As Double = BinaryResources.GetDouble(246)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Minvar = Math.Min(Minvar, SegmentResults(j).Nmin(StageID))
            Next
            ' Same fallback rule as the pressures: if the seed survives the scan, GetDouble(8) is
            ' returned.
            If Minvar = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return Minvar
        End Function
        Public Function Axialmax(ByVal StageID As Integer) As Double
            Dim MAXvar As Double = BinaryResources.GetDouble(797)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                MAXvar = Math.Max(MAXvar, SegmentResults(j).Nmax(StageID))
            Next
            If MAXvar = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return MAXvar
        End Function
#End Region
#Region "Shear forces"
        Public Function shearmin(ByVal StageID As Integer) As Double
            ' Assigning to the function's name sets VB's implicit return variable, which then
            ' serves as the running minimum read by Math.Min; the explicit Return statements below
            ' decide the final value.
            shearmin = BinaryResources.GetDouble(246)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                shearmin = Math.Min(shearmin, SegmentResults(j).Qmin(StageID))
            Next
            If shearmin = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return shearmin
        End Function
        Public Function shearmax(ByVal StageID As Integer) As Double
            shearmax = BinaryResources.GetDouble(797)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                shearmax = Math.Max(shearmax, SegmentResults(j).Qmax(StageID))
            Next
            If shearmax = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return shearmax
        End Function
#End Region
#Region "Moments"
        ''' <summary>
        ''' Inside Mmin, SegmentResults(j).Mmin is a member of each segment result, not a recursive
        ''' call, because the access is qualified by the result object; the same holds for Mmax,
        ''' dxmin, dxmax, dymin and dymax.
        ''' </summary>
        Public Function Mmin(ByVal StageID As Integer) As Double
            Mmin = BinaryResources.GetDouble(246)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Mmin = Math.Min(Mmin, SegmentResults(j).Mmin(StageID))
            Next
            If Mmin = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return Mmin
        End Function
        Public Function Mmax(ByVal StageID As Integer) As Double
            Mmax = BinaryResources.GetDouble(797)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Mmax = Math.Max(Mmax, SegmentResults(j).Mmax(StageID))
            Next
            If Mmax = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return Mmax
        End Function
#End Region
        ''' <summary>
        ''' dxmin through dymax follow the same pattern as the force extremes, scanning every
        ''' segment result for the given stage and falling back to GetDouble(8) when the seed is
        ''' unchanged.
        ''' </summary>
        Public Function dxmin(ByVal StageID As Integer) As Double
            dxmin = BinaryResources.GetDouble(246)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                dxmin = Math.Min(dxmin, SegmentResults(j).dxmin(StageID))
            Next
            If dxmin = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return dxmin
        End Function
        Public Function dxmax(ByVal StageID As Integer) As Double
            dxmax = BinaryResources.GetDouble(797)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                dxmax = Math.Max(dxmax, SegmentResults(j).Dxmax(StageID))
            Next
            If dxmax = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return dxmax
        End Function
        Public Function dymin(ByVal StageID As Integer) As Double
            dymin = BinaryResources.GetDouble(246)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                dymin = Math.Min(dymin, SegmentResults(j).dymin(StageID))
            Next
            If dymin = BinaryResources.GetDouble(246) Then Return BinaryResources.GetDouble(8)
            Return dymin
        End Function
        Public Function dymax(ByVal StageID As Integer) As Double
            dymax = BinaryResources.GetDouble(797)
            For j As Integer = BinaryResources.GetInt(1) To Me.SegmentResults.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                dymax = Math.Max(dymax, SegmentResults(j).Dymax(StageID))
            Next
            If dymax = BinaryResources.GetDouble(797) Then Return BinaryResources.GetDouble(8)
            Return dymax
        End Function
#End Region
#End Region

        ''' <summary>
        ''' Change the base unit system
        ''' </summary>
        ''' <remarks>Change the base unit system of the cross-sectional model.</remarks>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Position values are scaled by the length factor with no rounding, whatever DoRound
            ' says; calling this method twice scales everything twice, so it must run once per
            ' change of unit system.
            CenterX *= u.L
            BaseElevation *= u.L
            For j = 0 To Me.Regions.Count - 1
                ' Regions are always told to round, regardless of the DoRound passed in;
                ' StageParam, Trains and InternalLineLoads receive the caller's DoRound.
                Regions(j).ModifyUnits(u, True)
            Next
            For j = 0 To Me.StageParam.Count - 1
                Me.StageParam(j).ModifyUnits(u, DoRound)
            Next

            ' The gasket limit is scaled only when it is positive, so zero or negative values pass
            ' through untouched; rounding keeps u.j + 2 decimal places.
            If Me.GasketMaxDXSLS > 0 Then
                Me.GasketMaxDXSLS *= u.Area
                If DoRound = True Then Me.GasketMaxDXSLS = Math.Round(Me.GasketMaxDXSLS, u.j + 2)
            End If
            ' The offset loops start at index 1, so entry 0 is neither scaled nor rounded; scaling
            ' is finished for all offsets before any rounding starts.
            For i = 1 To Me.GasketOffsets.Count - 1
                Me.GasketOffsets(i) *= u.Area
            Next
            If DoRound = True Then
                For i = 1 To Me.GasketOffsets.Count - 1
                    Me.GasketOffsets(i) = Math.Round(Me.GasketOffsets(i), u.j + 2)
                Next
            End If

            For i = 0 To Me.Trains.Count - 1
                Me.Trains(i).ModifyUnits(u, DoRound)
            Next

            ' Like the gasket limit, MinSegmentOffsetDX is converted only when positive, here with
            ' the u.Dx factor.
            If Me.MinSegmentOffsetDX > 0 Then
                Me.MinSegmentOffsetDX *= u.Dx
                If DoRound = True Then Me.MinSegmentOffsetDX = Math.Round(Me.MinSegmentOffsetDX, u.j + 2)
            End If
            For i = 0 To Me.InternalLineLoads.Count - 1
                Me.InternalLineLoads(i).ModifyUnits(u, DoRound)
            Next

        End Sub

        ''' <summary>
        ''' Clone the tunnel model
        ''' </summary>
        Public Function Clone(ByRef CloneTag As Boolean) As TunnelModel
            ' Builds a new model field by field; the Name is always copied, while the Tag is
            ' copied only when CloneTag is True, so a clone can be given its own identity.
            Dim NM As New TunnelModel
            NM.Name = Name
            If CloneTag = True Then
                NM.Tag = Tag
            End If


            NM.CenterX = CenterX
            NM.BaseElevation = BaseElevation
            ' WaterBoundaries is assigned directly rather than through a Clone call; if its type
            ' is a reference type, both models refer to the same object.
            NM.WaterBoundaries = Me.WaterBoundaries
            NM.Rinter = Me.Rinter
            NM.SectionTag = Me.SectionTag
            NM.TBM_PROFILE_TAG = Me.TBM_PROFILE_TAG

            ' Each list element is added through its own Clone method instead of adding the
            ' original instance, so the new model's lists do not hold this model's items.
            For Each Region In Me.Regions
                NM.Regions.Add(Region.Clone)
            Next

            For Each Section In Me.StageParam
                NM.StageParam.Add(Section.Clone)
            Next
            For Each Section In Me.AltStageParam
                NM.AltStageParam.Add(Section.Clone)
            Next

            For Each Section In Me.ExtraStageParam
                NM.ExtraStageParam.Add(Section.Clone)
            Next

            For Each NF In Me.Rings
                NM.Rings.Add(NF.Clone)
            Next

            NM.CalculateCrackWidths = Me.CalculateCrackWidths

            ' AddRange appends to whatever NM.GasketOffsets already holds after construction.
            NM.GasketOffsets.AddRange(Me.GasketOffsets)
            NM.GasketRelaxationPercent = Me.GasketRelaxationPercent
            NM.GasketMaxDXSLS = Me.GasketMaxDXSLS

            NM.SpecifyTrackBaseRotation = Me.SpecifyTrackBaseRotation
            NM.UserDefinedTrackBaseRotation = Me.UserDefinedTrackBaseRotation
            For Each Section In Me.Trains
                NM.Trains.Add(Section.Clone)
            Next

            For Each Section In Me.FireOptions
                NM.FireOptions.Add(Section.Clone)
            Next

            NM.MinSegmentOffsetDX = Me.MinSegmentOffsetDX
            For Each Section In Me.InternalLineLoads
                NM.InternalLineLoads.Add(Section.Clone)
            Next

            Return NM
        End Function
#Region "A_Tunnel"
        ''' <summary>
        ''' Add General Regions to the Tunnel
        ''' </summary>
        ''' <param name="sec">The selected/current Segment Section</param>
        ''' <param name="ps">The selected/current Profile Section</param>
        Public Sub GenerateRegions(ByRef sec As TunnelSection, ByRef ps As ProjectInfoHelper.ProjectInfo2, ByRef Ls As List(Of HelixPile.LiningSection))
            ' Regions is rebuilt from scratch on every call, so earlier regions, including any
            ' made by addgenericsection, are discarded.
            Me.Regions.Clear()

            Dim regiontype As Integer = sec.SHAPE_TYPE


            ' The literal SHAPE_TYPE values 0, 2, 1, 3 and 4 are handled; any other value leaves
            ' Regions empty.
            Select Case regiontype
                Case 0
                    'produce a standard ring
                    If sec.HAS_INITIAL_PROP = True Then
                        Dim rgnext As New TunnelModelRegion
                        rgnext.Description = ""
                        rgnext.Type = BinaryResources.GetInt(2)
                        rgnext.DescriptionType = BinaryResources.GetInt(3)
                        ' The inner opening is a circle whose radius is the section radius minus
                        ' both lining thicknesses; with Radius 5, initial 0.3 and final 0.4 it is
                        ' 4.3.
                        rgnext.SetCircular(sec.Radius - (Ls(sec.LiningId_Initial).HeightEq + Ls(sec.LiningId_final).HeightEq), Me.CenterX, Me.BaseElevation, BinaryResources.GetInt(290))
                        Me.Regions.Add(rgnext)

                        Dim tp As New TunnelModelRegion
                        tp.Description = ""
                        tp.Type = BinaryResources.GetInt(1)
                        tp.MatIndex = BinaryResources.GetInt(1)
                        tp.DescriptionType = BinaryResources.GetInt(1)
                        ' The initial lining pipe starts at the full radius with the initial
                        ' thickness; with the numbers above it spans 5 down to 4.7.
                        tp.SetPipe(sec.Radius, Ls(sec.LiningId_Initial).HeightEq, Me.CenterX, Me.BaseElevation, BinaryResources.GetInt(290), BinaryResources.GetInt(0) <> 0)
                        tp.LiningSectionIndex = sec.LiningId_Initial
                        Me.Regions.Add(tp)

                        Dim tpfinal As New TunnelModelRegion
                        tpfinal.Type = BinaryResources.GetInt(1)
                        tpfinal.Description = ""
                        tpfinal.MatIndex = BinaryResources.GetInt(1)
                        tpfinal.DescriptionType = BinaryResources.GetInt(0)
                        ' The final lining pipe starts where the initial one ends (Radius minus
                        ' initial thickness) and takes the final thickness, so the layers stack
                        ' without overlap: 4.7 down to 4.3 in the example.
                        tpfinal.SetPipe(sec.Radius - Ls(sec.LiningId_Initial).HeightEq, Ls(sec.LiningId_final).HeightEq, Me.CenterX, Me.BaseElevation, BinaryResources.GetInt(290), BinaryResources.GetInt(0) <> 0)
                        tpfinal.LiningSectionIndex = sec.LiningId_Initial
                        Me.Regions.Add(tpfinal)
                    Else
                        'add a regular section (defined by two circles, outer dia and inner dia)
                        Dim rgnext As New TunnelModelRegion
                        rgnext.Description = ""
                        rgnext.Type = BinaryResources.GetInt(2)
                        ' Without an initial lining only the final thickness is removed from the
                        ' radius, so the opening is 4.6 for Radius 5 and final 0.4.
                        rgnext.SetCircular(sec.Radius - Ls(sec.LiningId_final).HeightEq, Me.CenterX, Me.BaseElevation, BinaryResources.GetInt(290))
                        rgnext.DescriptionType = BinaryResources.GetInt(3)
                        Me.Regions.Add(rgnext)

                        Dim tp As New TunnelModelRegion
                        tp.Type = BinaryResources.GetInt(1)
                        tp.Description = ""
                        tp.MatIndex = BinaryResources.GetInt(1)
                        tp.SetPipe(sec.Radius, Ls(sec.LiningId_final).HeightEq, Me.CenterX, Me.BaseElevation, BinaryResources.GetInt(290), BinaryResources.GetInt(0) <> 0)
                        tp.DescriptionType = BinaryResources.GetInt(0)
                        tp.LiningSectionIndex = sec.LiningId_final
                        Me.Regions.Add(tp)
                    End If

                    If sec.HasTunnelFiller = True Then
                        ' heq is the total lining thickness used in the ring branches above, so
                        ' the fill regions share the opening's radius.
                        Dim heq As Double = Ls(sec.LiningId_final).HeightEq
                        If sec.HAS_INITIAL_PROP = True Then heq = Ls(sec.LiningId_Initial).HeightEq + Ls(sec.LiningId_final).HeightEq

                        Dim rgn As New TunnelModelRegion
                        rgn.Type = BinaryResources.GetInt(15)
                        rgn.Description = ""
                        rgn.MatIndex = BinaryResources.GetInt(1)
                        ' The filler's Zc is computed from the base elevation and the opening
                        ' radius and is reused by the second stage below, which lies between Zcvar
                        ' and Zc2.
                        Dim Zcvar = sec.TunnelFiller.GetZc(Me.BaseElevation, sec.Radius - heq)

                        rgn.SetCircFill(sec.Radius - heq, Me.CenterX, Me.BaseElevation, Zcvar, BinaryResources.GetDouble(8))
                        rgn.DescriptionType = BinaryResources.GetInt(2)
                        Me.Regions.Add(rgn)
                        If sec.TunnelFiller.IsTwoStage = True Then
                            'the second fill material
                            Dim rgn2 As New TunnelModelRegion
                            rgn2.Type = BinaryResources.GetInt(15)
                            rgn2.Description = ""
                            rgn2.MatIndex = BinaryResources.GetInt(1)
                            Dim Zc2 = sec.TunnelFiller.GetZc2(Me.BaseElevation, sec.Radius - heq)
                            rgn2.SetCircFill_D(sec.Radius - heq, Me.CenterX, Me.BaseElevation, Zcvar, Zc2, BinaryResources.GetDouble(8))
                            rgn2.DescriptionType = BinaryResources.GetInt(2)
                            Me.Regions.Add(rgn2)
                        End If
                    End If
                Case 2
                    Dim TunnelSegment As New TunnelModelRegion
                    TunnelSegment.Type = BinaryResources.GetInt(1)
                    TunnelSegment.MatIndex = BinaryResources.GetInt(1)
                    ' The horseshoe box is placed symmetrically about CenterX, using half-extents
                    ' of Width scaled by GetDouble(11).
                    Dim bVar As Double = Me.CenterX - sec.Width / BinaryResources.GetDouble(11)
                    Dim cVar As Double = Me.CenterX + sec.Width / BinaryResources.GetDouble(11)
                    Dim zbase As Double = Me.BaseElevation
                    Dim ztop As Double = Me.BaseElevation + sec.Height

                    Dim ring As New TunnelModelRegion
                    ring.Type = BinaryResources.GetInt(2)
                    ring.Description = "V"
                    ' The inner boundary is the outer shape inset by the wall thickness at each
                    ' side and by the base thickness at the bottom; its height drops both base and
                    ' roof thicknesses, and the radius term subtracts the roof thickness and adds
                    ' the wall thickness.
                    ring.Boundary.SetHorseShoe(bVar + Ls(sec.LiningId_wall).HeightEq, zbase + Ls(sec.LiningId_base).HeightEq, cVar - Ls(sec.LiningId_wall).HeightEq, sec.Height - Ls(sec.LiningId_base).HeightEq - Ls(sec.LiningId_roof).HeightEq, sec.Radius - Ls(sec.LiningId_roof).HeightEq + Ls(sec.LiningId_wall).HeightEq)
                    ring.Type = BinaryResources.GetInt(2)
                    Me.Regions.Add(ring)

                    TunnelSegment.SetHorseShoeBox(bVar, zbase, cVar, ztop, sec, BinaryResources.GetInt(1) <> 0)
                    TunnelSegment.DescriptionType = BinaryResources.GetInt(0)
                    TunnelSegment.LiningSectionIndex = sec.LiningId_final

                    TunnelSegment.CenterLine = New Path2
                    ' The centre line passes the same arguments as the inner boundary, but each
                    ' lining thickness in it is scaled by GetDouble(11).
                    TunnelSegment.CenterLine.SetHorseShoe(bVar + Ls(sec.LiningId_wall).HeightEq / BinaryResources.GetDouble(11), zbase + Ls(sec.LiningId_base).HeightEq / BinaryResources.GetDouble(11), cVar - Ls(sec.LiningId_wall).HeightEq / BinaryResources.GetDouble(11), sec.Height - Ls(sec.LiningId_base).HeightEq - Ls(sec.LiningId_roof).HeightEq / BinaryResources.GetDouble(11), sec.Radius - Ls(sec.LiningId_roof).HeightEq + Ls(sec.LiningId_wall).HeightEq / BinaryResources.GetDouble(11))
                    ' The segment's cut is added through Clone rather than by sharing
                    ' ring.Boundary, and the inner ring region was added to Regions before the
                    ' segment.
                    TunnelSegment.Cuts.Add(ring.Boundary.Clone)
                    TunnelSegment.Description = "V"
                    Me.Regions.Add(TunnelSegment)
                Case 1
                    Dim TunnelSegment As New TunnelModelRegion
                    TunnelSegment.Type = BinaryResources.GetInt(1)
                    TunnelSegment.MatIndex = BinaryResources.GetInt(1)

                    ' Unlike case 2, the rectangle lies wholly to the left of CenterX, from
                    ' CenterX - Width to CenterX; with CenterX 10 and Width 6 it spans 4 to 10.
                    Dim bVar As Double = Me.CenterX - sec.Width
                    Dim cVar As Double = Me.CenterX
                    Dim zbase As Double = Me.BaseElevation
                    Dim ztop As Double = Me.BaseElevation + sec.Height

                    Dim ring As New TunnelModelRegion

                    ring.Type = BinaryResources.GetInt(2)
                    ' The inner rectangle is the outer box inset by the wall thickness on both
                    ' sides, the base thickness at the bottom and the roof thickness at the top:
                    ' with base elevation 0, Height 5, wall 0.5, base 0.6 and roof 0.4 it spans x
                    ' 4.5 to 9.5 and z 0.6 to 4.6.
                    ring.Boundary.SetRectangular(bVar + Ls(sec.LiningId_wall).HeightEq, zbase + Ls(sec.LiningId_base).HeightEq, cVar - Ls(sec.LiningId_wall).HeightEq, ztop - Ls(sec.LiningId_roof).HeightEq)
                    ring.Description = ""
                    ring.Type = BinaryResources.GetInt(2)
                    Me.Regions.Add(ring)

                    'The outer box is composed from the input lining section properties and the center line is created from inner to outer using lining section properties
                    TunnelSegment.SetRectangularOuterBox(bVar, zbase, cVar, ztop, sec, Ls)
                    TunnelSegment.DescriptionType = BinaryResources.GetInt(0)
                    TunnelSegment.CenterLine = New Path2
                    ' The rectangular segment is tied to the wall lining section.
                    TunnelSegment.LiningSectionIndex = sec.LiningId_wall
                    ' The centre line uses the same corners as the inner rectangle but with each
                    ' thickness scaled by GetDouble(11).
                    TunnelSegment.CenterLine.SetRectangular(bVar + Ls(sec.LiningId_wall).HeightEq / BinaryResources.GetDouble(11), zbase + Ls(sec.LiningId_base).HeightEq / BinaryResources.GetDouble(11), cVar - Ls(sec.LiningId_wall).HeightEq / BinaryResources.GetDouble(11), ztop - Ls(sec.LiningId_roof).HeightEq / BinaryResources.GetDouble(11))
                    TunnelSegment.Description = ""
                    Me.Regions.Add(TunnelSegment)
                Case 3
                    addgenericsection(sec.Geometry)

                Case 4
                    addgenericsection(sec.Geometry)

            End Select

        End Sub


        ''' <summary>
        ''' Add a generic section
        ''' </summary>
        Public Sub addgenericsection(ByRef genericsec As HelixPile.genericTunnelSection)
            ' Three passes follow: active areas become regions of Type GetInt(2), then every item
            ' of every external section and every item of every internal section becomes a region
            ' of Type GetInt(1); inactive areas are skipped.
            For i = BinaryResources.GetInt(1) To genericsec.Areas.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If genericsec.Areas(i).Active = True Then
                    Dim TunnelSegment As New TunnelModelRegion
                    TunnelSegment.Description = "TunnelArea" & i
                    TunnelSegment.Type = BinaryResources.GetInt(2)
                    TunnelSegment.DescriptionType = BinaryResources.GetInt(3)
                    ' F1 and F2 are new empty lists for each region, filled by the section call
                    ' from the model's CenterX and BaseElevation and then handed to setPolygon.
                    Dim F1, F2 As New List(Of Double)
                    genericsec.getAreaIds(i, Me.CenterX, Me.BaseElevation, F1, F2)
                    TunnelSegment.setPolygon(F1, F2)
                    Regions.Add(TunnelSegment)
                End If
            Next
            For i = BinaryResources.GetInt(1) To genericsec.ExternalSections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                For j = BinaryResources.GetInt(1) To genericsec.ExternalSections(i).Items.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim TunnelSegment As New TunnelModelRegion
                    ' The + operations bind tighter than &, so i + GetInt(0) and j + GetInt(0) are
                    ' computed as numbers first and then joined to the text with no separator
                    ' between them.
                    TunnelSegment.Description = "TunnelExSegment" & i + BinaryResources.GetInt(0) & "" & j + BinaryResources.GetInt(0)
                    TunnelSegment.Type = BinaryResources.GetInt(1)
                    TunnelSegment.DescriptionType = BinaryResources.GetInt(1)
                    Dim F1, F2 As New List(Of Double)
                    genericsec.getexSegmentIds(i, j, Me.CenterX, Me.BaseElevation, F1, F2)
                    TunnelSegment.setPolygon(F1, F2)

                    TunnelSegment.CenterLine = New Path2
                    ' The centre line comes from the whole external section i, so every item j of
                    ' that section gets a centre line built from the same arguments, while
                    ' LiningSectionIndex comes from the item.
                    TunnelSegment.CenterLine = genericsec.GetCenterlineExternal(i, Me.CenterX, Me.BaseElevation)
                    TunnelSegment.LiningSectionIndex = genericsec.ExternalSections(i).Items(j).Index

                    Regions.Add(TunnelSegment)
                Next
            Next
            For i = BinaryResources.GetInt(1) To genericsec.InternalSections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                For j = BinaryResources.GetInt(1) To genericsec.InternalSections(i).Items.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim TunnelSegment As New TunnelModelRegion
                    TunnelSegment.Description = "TunnelInSegment" & i + BinaryResources.GetInt(0) & "" & j + BinaryResources.GetInt(0)
                    TunnelSegment.Type = BinaryResources.GetInt(1)
                    TunnelSegment.DescriptionType = BinaryResources.GetInt(1)
                    Dim F1, F2 As New List(Of Double)
                    genericsec.getinSegmentIds(i, j, Me.CenterX, Me.BaseElevation, F1, F2)
                    TunnelSegment.setPolygon(F1, F2)

                    TunnelSegment.CenterLine = New Path2
                    TunnelSegment.CenterLine = genericsec.GetCenterlineInternal(i, Me.CenterX, Me.BaseElevation)
                    TunnelSegment.LiningSectionIndex = genericsec.InternalSections(i).Items(j).Index
                    Regions.Add(TunnelSegment)
                Next
            Next

            ' Orientation is normalised across every region in Regions, including any added before
            ' this call: clockwise outer boundaries and cuts have their point order reversed, and
            ' regions without a boundary still have their cuts checked.
            For Each CC In Me.Regions
                If CC.Boundary IsNot Nothing Then
                    If CC.Boundary.IsClockWise = True Then
                        CC.Boundary.Points.Reverse()
                    End If
                End If
                For Each Cut In CC.Cuts
                    If Cut.IsClockWise = True Then
                        Cut.Points.Reverse()
                    End If
                Next
            Next
        End Sub

#End Region
    End Class


End Module
