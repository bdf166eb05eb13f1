Partial Module BuildingModel
    Partial Public Class Building
        Public BuildingType As Integer
        Public ShowName As Boolean
        Public ShortVersion As Boolean
        Public LiveLoad As Double
        Public DeadLoad As Double
        Public BasementDeadLoad As Double
        Public BasementLiveLoad As Double
        Public nXcol As Integer
        Public nYcol As Integer
        Public FootingWidthX As Double
        Public FootBy As Double
        Public FootT As Double
        Public HasGradeBeams As Boolean
        Public FloorT As Double
        Public FloorTB As Double
        ''' <summary>
        ''' ColumnSection, BeamSection and GradeBeam use the Section type. Its Area, centroid,
        ''' IsCircular and Radius fields are what ModifyUnits_BuildingSection scales and
        ''' Section_ToString writes out.
        ''' </summary>
        Public ColumnSection As Section


        Public ColDENS As Double


        Public BeamDENS As Double
        Public HasBeams As Boolean
        Public GradeBeam As Section
        ''' <summary>
        ''' The three walls are created eagerly, so they are never Nothing before loading. ReadXML
        ''' replaces each one only when its node is present.
        ''' </summary>
        Public BasementWall As New Wall2
        Public ExteriorWall As New Wall2
        Public InteriorWall As New Wall2
        Public HasBasementWalls As Boolean
        Public HasExteriorWalls As Boolean
        Public HasInteriorWalls As Boolean
        Public ExteriorWallBottom_Continuous As Boolean
        Public ExteriorWallTop_Continuous As Boolean
        Public ExteriorWallLeft_Continuous As Boolean
        Public ExteriorWallRight_Continuous As Boolean

        Public DamageAnalysisMode As Integer
        Public DSindex As Integer
        ''' <summary>
        ''' A single declaration creates both the damage input list and the damage result, so
        ''' neither starts as Nothing.
        ''' </summary>
        Public Loads As New List(Of DamageModule.Building), WallDamageSummary As New DamageModule.DamageResult
        Public IncludeReliefLoad As Boolean
        Public THETA As Double
        Public UseBaseSlab As Boolean
        ''' <summary>
        ''' Returns the stages, in ascending order, at which the building counts as active up to
        ''' CurrentStage. Stored stages are taken from IsActive. Stages beyond the array's last
        ''' index inherit that last flag, so a building active at the last stored stage stays active
        ''' through CurrentStage.
        ''' </summary>
        Public Function ReturnListOfActiveStages(ByVal CurrentStage As Object) As List(Of Integer)
            Dim qq As New List(Of Integer)
            ' The upper bound of IsActive is treated as the highest stage with a stored flag.
            Dim nStages As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            For stg As Integer = BinaryResources.GetInt(1) To nStages
                ' Only stages no later than CurrentStage are collected, even when the array holds
                ' flags for later stages.
                If stg <= CurrentStage AndAlso IsActive(stg) Then
                    qq.Add(stg)
                End If
            Next
            ' This handles a CurrentStage past the stored flags. For example, if the flags end at
            ' index 3 with that entry set and CurrentStage is 5, then every stage from 3 +
            ' GetInt(0) through 5 is appended after the stored ones.
            If CurrentStage > nStages And IsActive(nStages) Then
                For stg As Integer = nStages + BinaryResources.GetInt(0) To CInt(CurrentStage)
                    qq.Add(stg)
                Next
            End If
            Return qq
        End Function
    End Class

    ''' <summary>
    ''' Draws buildings in order of descending Y0. With AutoAllign_Sections set, each building
    ''' active at Stage is drawn with Draw2D at the given angle. Otherwise, only buildings whose
    ''' perimeter crosses a long line through (xb, yb) along Angle are drawn, using
    ''' Draw2D_AtRotatedSection. An exception from one building is swallowed, so the remaining
    ''' buildings still draw.
    ''' </summary>
    Public Sub Draw_Buildings2D(ByRef Stage As Integer, ByRef g As System.Drawing.Graphics, ByRef Buildings As List(Of Building), ByRef cb As GraphDrawing2.GraphSettings, ByRef W As Integer, ByRef H As Integer, ByRef Col2d As ProjectInfoHelper.ProjectInfo2, ByRef yb As Double, ByRef AutoAllign_Sections As Boolean, ByRef Theta As Double, ByRef xb As Double, ByRef Angle As Double, ByRef ds As SummaryTableBuilder.DesignSection)

        ' nBuildings is used as the last index in the loops below. It is the list count minus
        ' GetInt(0).
        Dim nBuildings As Integer = Buildings.Count - BinaryResources.GetInt(0)
        Dim k As Integer
        If nBuildings >= BinaryResources.GetInt(1) Then
            ' jarray holds indices into Buildings. Sorting permutes these indices, so the caller's
            ' list keeps its original order.
            Dim jarray(nBuildings + BinaryResources.GetInt(0) - 1) As Integer
            For i As Integer = BinaryResources.GetInt(1) To nBuildings
                jarray(i) = i
            Next
            If nBuildings > BinaryResources.GetInt(1) Then
                'Sort all Buildings in descending y0
                For i As Integer = BinaryResources.GetInt(1) To nBuildings - BinaryResources.GetInt(0)
                    For j As Integer = i + BinaryResources.GetInt(0) To nBuildings
                        ' This is an exchange sort: whenever a later building has a larger Y0, the
                        ' two indices swap. For example, Y0 values 2, 5 and 3 come out in the
                        ' drawing order 5, 3, 2.
                        If Buildings(jarray(i)).Y0 < Buildings(jarray(j)).Y0 Then
                            k = jarray(i)
                            jarray(i) = jarray(j)
                            jarray(j) = k
                        End If
                    Next
                Next
            End If

            If AutoAllign_Sections Then
                For i As Integer = BinaryResources.GetInt(1) To nBuildings
                    Try
                        If Buildings(jarray(i)).IsActive(Stage) Then
                            Buildings(jarray(i)).Draw2D(Stage, g, cb, W, H, BinaryResources.GetInt(1), BinaryResources.GetInt(1), Col2d, ToRadians(Angle), ds)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Else
                'draw Buildings according to their rotated footprint
                For i As Integer = BinaryResources.GetInt(1) To nBuildings
                    Try
                        ' The perimeter is rebuilt for each building. Before the segment test, the
                        ' vertex at index GetInt(1) is appended to the end of the list.
                        Dim tmp_Verts As List(Of DeepExLink.Vertex) = Buildings(jarray(i)).GeneratePerimeterNodes(BinaryResources.GetInt(1) <> 0)
                        tmp_Verts.Add(tmp_Verts(BinaryResources.GetInt(1)).Clone)

                        ' The test line runs a distance dist (GetDouble(86)) to each side of (xb,
                        ' yb) along Angle. The two endpoints are symmetric about that point.
                        Dim dist As Double = BinaryResources.GetDouble(86)
                        Dim ang As Double = ToRadians(Angle)
                        Dim x1 As Double = xb + dist * Math.Cos(ang)
                        Dim y1 As Double = yb + dist * Math.Sin(ang)
                        Dim x2 As Double = xb - dist * Math.Cos(ang)
                        Dim y2 As Double = yb - dist * Math.Sin(ang)

                        Dim x_jnts As Double, y_jnts As Double
                        ' Only the Boolean result decides whether the building is drawn in the
                        ' rotated section.
                        If Path_Segment_Intersect(tmp_Verts, x1, y1, x2, y2, x_jnts, y_jnts) Then
                            Buildings(jarray(i)).Draw2D_AtRotatedSection(Stage, g, cb, W, H, BinaryResources.GetInt(1), BinaryResources.GetInt(1), Col2d, xb, yb, Angle, Theta)
                        End If

                    Catch ex As Exception

                    End Try
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wall weight is the plan length from start to end, multiplied by Height, DENS and Thickness,
    ''' and scaled by GetDouble(9) minus PERcentOpen over GetDouble(88). When CheckMe is off, the
    ''' method returns the default of zero.
    ''' </summary>
    Public Function CALC_BuildingWallWeight(ByRef Stage As Integer, ByRef wall As Wall2, ByRef CheckMe As Boolean) As Double
        Dim ans As Double
        If CheckMe Then
            ans = Math.Sqrt((wall.StartX - wall.EndX) ^ BinaryResources.GetDouble(11) + (wall.StartY - wall.EndY) ^ BinaryResources.GetDouble(11)) * wall.Height * wall.DENS * wall.Thickness * (BinaryResources.GetDouble(9) - wall.PERcentOpen / BinaryResources.GetDouble(88))
        End If
        Return ans
    End Function
    ''' <summary>
    ''' Beam weight is the 3D distance between the end points, multiplied by the section Area and
    ''' the material UnitWeight. When CheckMe is off, it returns zero.
    ''' </summary>
    Public Function CALC_BuildingBeamWeight(ByRef Stage As Integer, ByRef Beam As Beam2, ByRef CheckMe As Boolean) As Double
        Dim ans As Double
        If CheckMe Then
            ans = Math.Sqrt((Beam.StartX - Beam.EndX) ^ BinaryResources.GetDouble(11) + (Beam.StartY - Beam.EndY) ^ BinaryResources.GetDouble(11) + (Beam.StartZ - Beam.EndZ) ^ BinaryResources.GetDouble(11)) * Beam.SEC.Area * Beam.Material.UnitWeight
        End If
        Return ans
    End Function
    ''' <summary>
    ''' This uses the same length × Area × UnitWeight rule as the beam, measured bottom to top. No
    ''' return type is declared, so the result is returned as Object.
    ''' </summary>
    Public Function CALC_BuildingColumnWeight(ByRef Stage As Integer, ByRef Column As Column, ByRef CheckMe As Boolean)
        Dim ans As Double
        If CheckMe Then
            ans = Math.Sqrt((Column.BottomX - Column.TopX) ^ BinaryResources.GetDouble(11) + (Column.BottomY - Column.TopY) ^ BinaryResources.GetDouble(11) + (Column.BottomZ - Column.TopZ) ^ BinaryResources.GetDouble(11)) * Column.SEC.Area * Column.Material.UnitWeight
        End If
        Return ans
    End Function
    ''' <summary>
    ''' Floor load is the polygon area from Region_Area multiplied by the per-stage dead and live
    ''' loads. The ByRef DeadLoad and LiveLoad receive the two parts, and their sum is returned.
    ''' When CheckMe is off, both are left untouched and zero is returned.
    ''' </summary>
    Public Function CALC_BuildingFloorWeight(ByRef Stage As Integer, ByRef Flr As Floor, ByRef DeadLoad As Double, ByRef LiveLoad As Double, ByRef CheckMe As Boolean) As Double
        Dim ans As Double
        If CheckMe Then
            Dim Area As Double = Region_Area(Flr.XCoords, Flr.YCoords, BinaryResources.GetInt(0) <> 0)
            ' The stage is clamped to the last stored load, so later stages reuse it. For example,
            ' Stage 7 with DeadLoads ending at index 4 reads index 4. LiveLoads is indexed with
            ' the same ni, so it must reach at least that far.
            Dim ni As Integer = Math.Min(Stage, Flr.DeadLoads.GetUpperBound(BinaryResources.GetInt(1)))
            DeadLoad = Area * Flr.DeadLoads(ni)
            LiveLoad = Area * Flr.LiveLoads(ni)
            ans = DeadLoad + LiveLoad
        End If
        Return ans
    End Function
    ''' <summary>
    ''' Decides whether a building belongs to a design section. It first tests a long line through
    ''' the solver's coordinates, along the angle DS.RES.ntf in degrees, against the building's
    ''' perimeter. If the line misses, PointIsWithinZone decides the result. If it crosses, the span
    ''' of the crossing points along the section is compared with ProjectInfo.Left and Right.
    ''' </summary>
    Public Function BuildingIntersectsDS(ByRef Building As Building, ByRef OBJ_DEEP As SummaryTableBuilder.DesignSection, ByRef DS As WallAnalysis.WallSolver) As Boolean
        Dim res As Boolean
        Dim X_intersect(BinaryResources.GetInt(3) - 1) As Double
        Dim Y_intersect(BinaryResources.GetInt(3) - 1) As Double
        Dim X_Arr() As Double, Y_Arr() As Double
        Dim xref As Double = DS.XCoordinate()
        Dim rref As Double = DS.RES.ntf
        ' The two endpoints lie GetDouble(86) to either side of the solver's coordinates along the
        ' angle rref.
        X_intersect(BinaryResources.GetInt(1)) = xref - BinaryResources.GetDouble(86) * Math.Cos(ToRadians(rref))
        X_intersect(BinaryResources.GetInt(0)) = xref + BinaryResources.GetDouble(86) * Math.Cos(ToRadians(rref))
        Y_intersect(BinaryResources.GetInt(1)) = DS.YCoordinate() - BinaryResources.GetDouble(86) * Math.Sin(ToRadians(rref))
        Y_intersect(BinaryResources.GetInt(0)) = DS.YCoordinate() + BinaryResources.GetDouble(86) * Math.Sin(ToRadians(rref))

        Dim TMP_VERTS As List(Of DeepExLink.Vertex) = Building.GeneratePerimeterNodes(BinaryResources.GetInt(1) <> 0)
        ' The vertex at index GetInt(1) is appended before the list intersection test, just as in
        ' Draw_Buildings2D.
        TMP_VERTS.Add(TMP_VERTS(BinaryResources.GetInt(1)).Clone)

        If Not Path_Segment_Intersect_List(TMP_VERTS, X_intersect(BinaryResources.GetInt(1)), Y_intersect(BinaryResources.GetInt(1)), X_intersect(BinaryResources.GetInt(0)), Y_intersect(BinaryResources.GetInt(0)), X_Arr, Y_Arr) Then
            'ds does not Interect the Building. Now check if it is zoned within the Building.
            Dim L As Double = BinaryResources.GetDouble(96) 'length of check Zone. If ds is inside the Building by L, it is OK.
            ' The zone size L depends on the unit system: GetDouble(96) by default, and
            ' GetDouble(60) when UnitSystem exceeds GetInt(0).
            If OBJ_DEEP.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then L = BinaryResources.GetDouble(60)
            If PointIsWithinZone(DS.XCoordinate(), DS.YCoordinate(), rref, L, L, Building.X0, Building.Y0) Then
                res = BinaryResources.GetInt(0) <> 0
            Else
                res = BinaryResources.GetInt(1) <> 0
            End If
        Else
            ' The crossing points are transformed about the solver's point using AngleFromY. X_Arr
            ' then holds positions measured along the section.
            TransformCoordinatesXref(X_Arr, Y_Arr, xref, DS.YCoordinate(), OBJ_DEEP.AngleFromY, BinaryResources.GetInt(1) <> 0)
            Dim top As Double = Array_FindMax(X_Arr)
            Dim bot As Double = Array_FindMin(X_Arr)
            ' A span lying wholly right of Right or wholly left of Left gives one outcome. Any
            ' overlap with the Left–Right range gives the other.
            If bot > OBJ_DEEP.ProjectInfo.Right Then
                res = BinaryResources.GetInt(1) <> 0
            ElseIf top < OBJ_DEEP.ProjectInfo.Left Then
                res = BinaryResources.GetInt(1) <> 0
            Else
                res = BinaryResources.GetInt(0) <> 0
            End If
        End If

        Return res
    End Function
    ''' <summary>
    ''' Appends Area, CentroidX, CentroidY, IsCircular and Radius, separated by del and followed by
    ''' a decoded terminator. String_ToBuildingSection reads the fields back in this same order.
    ''' </summary>
    Public Sub Section_ToString(ByRef A As Section, ByRef ToRet As String, ByRef del As String)
        ToRet = ToRet & A.Area & del & A.CentroidX & del & A.CentroidY & del & A.IsCircular & del & A.Radius & TextDecoder.Decode("", 59363)
    End Sub
    ''' <summary>
    ''' Reads the five fields starting at istr. Each field runs up to the next del, and istr then
    ''' moves past it by the field length plus GetInt(0). If a delimiter is missing, IndexOf returns
    ''' -1 and Substring throws for the negative length.
    ''' </summary>
    Public Sub String_ToBuildingSection(ByRef A As Section, ByRef ToRet As String, ByRef istr As Integer, ByRef del As String)
        Dim tmp_Ind As Integer = ToRet.IndexOf(del, istr)
        Dim tmpStr As String = ToRet.Substring(istr, tmp_Ind - istr)
        A.Area = CDbl(tmpStr)
        istr = istr + tmpStr.Length + BinaryResources.GetInt(0)

        tmp_Ind = ToRet.IndexOf(del, istr)
        tmpStr = ToRet.Substring(istr, tmp_Ind - istr)
        A.CentroidX = CDbl(tmpStr)
        istr = istr + tmpStr.Length + BinaryResources.GetInt(0)

        tmp_Ind = ToRet.IndexOf(del, istr)
        tmpStr = ToRet.Substring(istr, tmp_Ind - istr)
        A.CentroidY = CDbl(tmpStr)
        istr = istr + tmpStr.Length + BinaryResources.GetInt(0)

        tmp_Ind = ToRet.IndexOf(del, istr)
        tmpStr = ToRet.Substring(istr, tmp_Ind - istr)
        A.IsCircular = CBool(tmpStr)
        istr = istr + tmpStr.Length + BinaryResources.GetInt(0)

        ' Radius ends at a decoded terminator rather than at del. istr is then advanced by
        ' GetInt(3), leaving it positioned for a following section in the same string.
        tmp_Ind = ToRet.IndexOf(TextDecoder.Decode("", 61391), istr)
        tmpStr = ToRet.Substring(istr, tmp_Ind - istr)
        A.Radius = CDbl(tmpStr)
        istr = istr + tmpStr.Length + BinaryResources.GetInt(3)
    End Sub

    ''' <summary>
    ''' Lengths are scaled by uc.L and Area by uc.L squared. When DoRounding is set, Area and the
    ''' centroids round to uc.h times GetInt(3) digits, and Radius rounds to uc.h digits.
    ''' </summary>
    Public Sub ModifyUnits_BuildingSection(ByRef A As Section, ByRef uc As UnitConversions.UnitConversion, ByVal DoRounding As Boolean)
        A.Area *= uc.L * uc.L
        A.CentroidX *= uc.L
        A.CentroidY *= uc.L
        A.Radius *= uc.L
        If DoRounding Then
            A.Area = Math.Round(A.Area, uc.h * BinaryResources.GetInt(3))
            A.CentroidX = Math.Round(A.CentroidX, uc.h * BinaryResources.GetInt(3))
            A.CentroidY = Math.Round(A.CentroidY, uc.h * BinaryResources.GetInt(3))
            A.Radius = Math.Round(A.Radius, uc.h)
        End If
    End Sub
    ''' <summary>
    ''' Converts a material in place. ElasticModulus scales by uc.E; the strengths and stress arrays
    ''' by uc.DensityFactor; Strains by uc.Dx; and UnitWeight by uc.PoissonRatio over uc.L raised to
    ''' GetDouble(43).
    ''' </summary>
    Public Sub ModifyUnits_STRMaterial(ByRef A As MaterialRoutines.Material, ByRef uc As UnitConversions.UnitConversion, ByRef DoRounding As Boolean)
        'Change of units
        A.ElasticModulus *= uc.E
        A.BaseStrength *= uc.DensityFactor
        A.CompressiveStrength *= uc.DensityFactor
        If A.Stresses Is Nothing Then
            ' A material without stress arrays gets four new arrays, seeded with BaseStrength, so
            ' the loop below has entries to convert.
            ReDim A.Stresses(BinaryResources.GetInt(0) - 1), A.UltimateStresses(BinaryResources.GetInt(0) - 1), A.ReferenceStresses(BinaryResources.GetInt(0) - 1), A.Strains(BinaryResources.GetInt(0) - 1)
            A.Stresses(BinaryResources.GetInt(1)) = A.BaseStrength
        End If
        ' The loop bound comes from Stresses alone. UltimateStresses and Strains must therefore be
        ' at least as long.
        Dim n As Integer = A.Stresses.GetUpperBound(BinaryResources.GetInt(1))
        For i As Integer = BinaryResources.GetInt(1) To n
            A.Stresses(i) *= uc.DensityFactor : A.UltimateStresses(i) *= uc.DensityFactor
            A.Strains(i) *= uc.Dx
        Next
        A.ShearStrength *= uc.DensityFactor
        A.UnitWeight *= uc.PoissonRatio / (uc.L ^ BinaryResources.GetDouble(43))

        'Round Off
        If DoRounding Then
            ' Each quantity rounds to its own digit count taken from uc.
            A.ElasticModulus = Math.Round(A.ElasticModulus, uc.ModulusDigits)
            A.BaseStrength = Math.Round(A.BaseStrength, uc.o)
            A.CompressiveStrength = Math.Round(A.CompressiveStrength, uc.o)
            For i As Integer = BinaryResources.GetInt(1) To n
                A.Stresses(i) = Math.Round(A.Stresses(i), uc.o)
                A.UltimateStresses(i) = Math.Round(A.UltimateStresses(i), uc.o)
                A.Strains(i) = Math.Round(A.Strains(i), uc.o)
            Next
            A.ShearStrength = Math.Round(A.ShearStrength, uc.o)
            A.UnitWeight = Math.Round(A.UnitWeight, uc.k)
        End If
    End Sub
    ''' <summary>
    ''' Computes a y range for the soil column according to L3D_Type and writes it into xmin and
    ''' xmax. By default the range is B.Y ± WallSpacing / GetDouble(11). In the footing and support
    ''' modes, the range widens to cover active footings or the largest active support Spacing. The
    ''' custom mode uses offsets from L3D.
    ''' </summary>
    Public Sub Find_Ylimits_BuildingFootings(ByRef Stage As Integer, ByRef B As WallAnalysis.RetainingWall, ByRef Soils As List(Of SoilReinforcement.Support), ByRef Foot As FootingModule.Footing(,), ByRef xmin As Double, ByRef xmax As Double, ByRef L3D As SlopeStability2.SlopeSearchSettings, ByRef FromPrevious As Boolean)
        ' SoilIsActive starts as GetInt(1) <> 0 and is set to GetInt(0) <> 0 once an active
        ' footing or support is found. The fallback test reads it with Not.
        Dim ymin As Double, ymax As Double, SoilIsActive As Boolean = BinaryResources.GetInt(1) <> 0
        If L3D.L3D_Type = 0 Then
            'soil column represents the average of all structures
            ymin = B.Y - B.WallSpacing() / BinaryResources.GetDouble(11)
            ymax = B.Y + B.WallSpacing() / BinaryResources.GetDouble(11)
        ElseIf L3D.L3D_Type = BinaryResources.GetInt(0) Then
            'soil column represents the average of footings, plus up to 1 soil layer
            ymin = B.Y
            ymax = B.Y
            Try
                Dim nx As Integer = Foot.GetUpperBound(BinaryResources.GetInt(1))
                Dim ny As Integer = Foot.GetUpperBound(BinaryResources.GetInt(0))
                For i As Integer = BinaryResources.GetInt(1) To nx
                    For j As Integer = BinaryResources.GetInt(1) To ny
                        ' The range starts at B.Y and grows to each active footing's CenterY ±
                        ' BaseWidthY / GetDouble(11). If Foot is Nothing, the exception is caught
                        ' and the wall-spacing band is used instead.
                        If Foot(i, j).IsActive(Stage) Then
                            ymin = Math.Min(ymin, Foot(i, j).CenterY - Foot(i, j).BaseWidthY / BinaryResources.GetDouble(11))
                            ymax = Math.Max(ymax, Foot(i, j).CenterY + Foot(i, j).BaseWidthY / BinaryResources.GetDouble(11))
                            SoilIsActive = BinaryResources.GetInt(0) <> 0
                        End If
                    Next
                Next
                'extend to the soil layer
                If Not SoilIsActive Then
                    ymin = B.Y - B.WallSpacing() / BinaryResources.GetDouble(11)
                    ymax = B.Y + B.WallSpacing() / BinaryResources.GetDouble(11)
                End If

            Catch ex As Exception
                ymin = B.Y - B.WallSpacing() / BinaryResources.GetDouble(11)
                ymax = B.Y + B.WallSpacing() / BinaryResources.GetDouble(11)
            End Try
        ElseIf L3D.L3D_Type = BinaryResources.GetInt(3) Then
            'soil column is equal to the Building width
            Dim WB As Double = B.WallSpacing()
            ymin = B.Y - B.WallSpacing() / BinaryResources.GetDouble(11)
            ymax = B.Y + B.WallSpacing() / BinaryResources.GetDouble(11)
            Try
                Dim ns As Integer = Soils.Count - BinaryResources.GetInt(0)
                ' An empty support list is thrown on purpose, so the catch applies the
                ' wall-spacing band.
                If ns < BinaryResources.GetInt(1) Then Throw New Exception()
                For j As Integer = BinaryResources.GetInt(1) To ns
                    If Soils(j).IsActive(Stage) Then
                        WB = Math.Max(WB, Soils(j).Spacing)
                        SoilIsActive = BinaryResources.GetInt(0) <> 0
                    End If
                Next
                ymin = B.Y - WB / BinaryResources.GetDouble(11)
                ymax = B.Y + WB / BinaryResources.GetDouble(11)
            Catch ex As Exception
                ymin = B.Y - B.WallSpacing() / BinaryResources.GetDouble(11)
                ymax = B.Y + B.WallSpacing() / BinaryResources.GetDouble(11)
            End Try
        ElseIf L3D.L3D_Type = BinaryResources.GetInt(2) Then
            'custom
            ymin = B.Y + Math.Min(L3D.L3D_Ymin, L3D.L3D_Yplus)
            ymax = B.Y + Math.Max(L3D.L3D_Yplus, L3D.L3D_Ymin)
        End If
        ' Without FromPrevious the range replaces xmin and xmax. With it, the range widens them: a
        ' previous 2–6 combined with 3–9 becomes 2–9.
        If Not FromPrevious Then
            xmin = ymin : xmax = ymax
        Else
            xmin = Math.Min(xmin, ymin) : xmax = Math.Max(xmax, ymax)
        End If
    End Sub

End Module

Partial Module BuildingModel

    ''' <summary>
    ''' Lateral surcharge of a building on the wall: the load of each of its footings (Foot) that is
    ''' active at the stage, times the building's load factor, is placed on the wall as the footings'
    ''' own surcharges are (MseCalculator.Calculate_Footing_Sx_Wall).
    ''' </summary>
    Public Sub Calculate_BuildingSurchargeOnWall(ByVal Stage As Integer, ByRef Bld As Building, ByRef Foot(,) As FootingModule.Footing,
                                                 ByRef Solver As WallAnalysis.WallSolver, ByRef Boring As BoringHelpers.Boring,
                                                 ByRef StageData As StageListHelpers.StageSettings, ByRef Section As SummaryTableBuilder.DesignSection,
                                                 ByVal LoadFactor As Double, ByRef Wall As WallAnalysis.RetainingWall,
                                                 ByRef Log As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)
        ' A building without a footing grid adds no surcharge.
        If Foot Is Nothing Then Exit Sub
        For Each Ft As FootingModule.Footing In Foot
            ' Footings that are missing, have no activity flags, or have no flag at this stage are
            ' skipped. This keeps IsActive(Stage) within the array's upper bound.
            If Ft Is Nothing OrElse Ft.IsActive Is Nothing OrElse Stage > Ft.IsActive.GetUpperBound(0) Then Continue For
            If Ft.IsActive(Stage) Then
                ' Each active footing is passed to Calculate_Footing_Sx_Wall with the given
                ' LoadFactor and the flag argument set to False, so each footing applies its own
                ' surcharge to Wall.
                SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall(Ft, Stage, StageData, Solver, False, Section, LoadFactor, Wall, Log, Project)
            End If
        Next
    End Sub

End Module
