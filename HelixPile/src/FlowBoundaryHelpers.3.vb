Imports System.Xml

Partial Module FlowBoundaryHelpers

#Region "Read From XML"

    ''' <summary>
    ''' Reads Item Params From XML
    ''' </summary>
    ''' <param name="Node">XML Node</param>
    ''' <param name="Box">Item Destination Object</param>
    ''' <param name="Stage">Design Section</param>
    ''' <param name="output">List receiving the read water linings</param>
    Public Sub WaterFromXML(ByRef Node As XmlNode, ByRef Box As FlowSettings, ByRef Stage As SummaryTableBuilder.DesignSection, ByRef output As List(Of AnalysisOptions))

        ' Walks each direct child of Node once and dispatches on its local name. Names matching
        ' none of the decoded keys are skipped. InnerText is assigned to typed members by VB's
        ' implicit string conversion, and nothing here catches errors, so text that cannot convert
        ' raises an exception to the caller.
        For Each xNode As XmlNode In Node.ChildNodes
            Select Case xNode.LocalName
                ' Each key is produced by TextDecoder.Decode at run time. Select Case takes the
                ' first Case that matches, so if two keys decode to the same name, only the
                ' earlier branch ever runs.
                Case TextDecoder.Decode("", 61916)
                    ' Box is filled in place. A member whose element is absent keeps whatever
                    ' value Box already held.
                    Box.Height = xNode.InnerText
                Case TextDecoder.Decode("", 62300)
                    Box.Vary = xNode.InnerText
                Case TextDecoder.Decode("", 58782)
                    Box.X = xNode.InnerText
                Case TextDecoder.Decode("", 62645)
                    Box.Y = xNode.InnerText
                Case TextDecoder.Decode("", 60595)
                    Dim id As Integer = xNode.InnerText
                Case TextDecoder.Decode("", 59646)
                    Dim ki As Integer = xNode.Attributes(TextDecoder.Decode("", 61701)).InnerText


                    ' Builds a fresh AnalysisOptions for each matching element, so every such
                    ' element adds exactly one entry to output, in document order. Existing
                    ' entries in output are left as they are.
                    Dim wl As New AnalysisOptions

                    ' Fills the options from the element's children. When a child name repeats,
                    ' the last occurrence wins because each match simply overwrites the member.
                    For Each b1 As XmlNode In xNode.ChildNodes
                        Select Case b1.LocalName
                            Case TextDecoder.Decode("", 61001)
                                wl.Mode = b1.InnerText
                            Case TextDecoder.Decode("", 58422)
                                wl.Type = b1.InnerText
                            Case TextDecoder.Decode("", 60424)
                                wl.UseLining = b1.InnerText
                            Case TextDecoder.Decode("", 58389)
                                wl.UpdatePressures = b1.InnerText
                            Case TextDecoder.Decode("", 59471)
                                wl.Z = b1.InnerText
                            Case TextDecoder.Decode("", 59350)
                                wl.UseWaterLine = b1.InnerText
                            Case TextDecoder.Decode("", 63132)
                                ' Replaces any earlier surface with a new SurfaceLine, which then
                                ' parses its own data from the child node b1.
                                wl.CustomSurface = New SurfaceLineModule.SurfaceLine
                                wl.CustomSurface.ReadFromXML(b1)
                            Case TextDecoder.Decode("", 61047)
                                wl.ConstantHead = b1.InnerText
                            Case TextDecoder.Decode("", 58242)
                                wl.UsePorePressureLines = b1.InnerText
                        End Select
                    Next

                    ' The entry is added even when no child matched, in which case it carries only
                    ' the default values of a new AnalysisOptions.
                    output.Add(wl)

            End Select
        Next
    End Sub

#End Region

#Region "Water Surfaces"

    ''' <summary>
    ''' Return Water Elevation at given X station
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="XStation">X Station</param>
    ''' <returns></returns>
    ''' <remarks>Use this function for Individual water lines (NonStaged Analysis)</remarks>
    Public Function Water_EL(StageIndex As Integer, ByRef Lining As AnalysisOptions, XStation As Double) As Double

        ' Seeds the result with the flat level Z. If the surface lookup below throws (for example,
        ' when CustomSurface is Nothing), the swallowed exception leaves this value as the answer.
        ' Example: Z = 10, UseWaterLine True, CustomSurface Nothing gives a result of 10.
        Water_EL = Lining.Z

        ' When the custom line is switched on, its elevation at XStation replaces the flat level.
        ' Any error in the lookup is ignored.
        Try
            If Lining.UseWaterLine Then
                Water_EL = Lining.CustomSurface.Y_Surface(XStation)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Return Water Elevation at given X station for Given Stage
    ''' </summary>
    ''' <param name="StageIndex">Index of Stage</param>
    ''' <param name="XStation">X Station</param>
    ''' <param name="mType">Design Section</param>
    ''' <param name="WaterIndex">Returns the index of the water barrier</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Water_EL(ByRef StageIndex As Integer, ByRef XStation As Double, ByRef mType As SummaryTableBuilder.DesignSection, Optional ByRef WaterIndex As Integer = 0) As Double

        ' WaterIndex is ByRef and is overwritten with a resource integer on every call, whatever
        ' the caller passed in.
        WaterIndex = BinaryResources.GetInt(1)

        ' This stage lookup sits outside the Try, so a StageIndex outside mType.Stages raises an
        ' exception to the caller. Only errors from the surface lookup are swallowed.
        Water_EL = mType.Stages(StageIndex).WaterData.Z

        Try
            If mType.Stages(StageIndex).WaterData.UseWaterLine Then
                Water_EL = mType.Stages(StageIndex).WaterData.CustomSurface.Y_Surface(XStation)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Get Water Pressure at specified XZ point for specified stage
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="XG">Global X</param>
    ''' <param name="ZG">Global Z</param>
    ''' <returns></returns>
    Public Function Water_U(ByVal StageIndex As Integer, Lining As AnalysisOptions, XG As Double, ZG As Double, ByRef Index_Z_Water_Box As Integer,
                            ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection) As Double

        ' With pore-pressure lines on, the pressure comes entirely from the alternate surface line
        ' at the resource index. Any exception there, such as a missing list or a bad index, falls
        ' through to the head-based calculation below.
        Try

            If Lining.UsePorePressureLines Then

                Return mType.AlternateSurfaceLines(BinaryResources.GetInt(1)).ReturnWaterUAtXZ(StageIndex, XG, ZG, mType, mType.AlternateSurfaceLines, BinaryResources.GetInt(1))

            End If

        Catch ex As Exception

        End Try

        ' gw is the divisor that turns head into pressure. It keeps its default unless
        ' Index_Z_Water_Box matches the first Case. At or above the threshold, gw is derived from
        ' var.Gap, so the result then depends on that project value.
        Dim gw As Double = BinaryResources.GetDouble(86)
        Select Case Index_Z_Water_Box
            Case BinaryResources.GetInt(0)
                gw = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                gw = BinaryResources.GetDouble(9) / var.Gap
        End Select

        ' The head elevation starts as the flat level Z. It is replaced by the custom surface
        ' elevation at XG when that line is in use, and a failed lookup leaves Z in place.
        Water_U = Lining.Z

        Try
            If Lining.UseWaterLine Then
                Water_U = Lining.CustomSurface.Y_Surface(XG)
            End If
        Catch ex As Exception

        End Try

        ' Takes the depth of ZG below the water elevation, clamped from below by a resource value,
        ' then scales it by mType.Water.Height and divides by gw. Example: water at 12 and ZG = 9
        ' give a depth of 3 before scaling. A point above the water gives a negative difference,
        ' so the clamp decides the value.
        Water_U = Math.Max(Water_U - ZG, BinaryResources.GetDouble(8)) * mType.Water.Height / gw

        ' When the stage's own WaterData.Mode equals the resource value and its UPRESSL profile
        ' has points, the pressure is read from that profile at ZG. This discards the head-based
        ' result. The test reads mType.Stages(StageIndex), not Lining.
        If mType.Stages(StageIndex).WaterData.Mode = BinaryResources.GetInt(15) AndAlso mType.Stages(StageIndex).UPRESSL IsNot Nothing AndAlso mType.Stages(StageIndex).UPRESSL.Points.Count > BinaryResources.GetInt(0) Then
            Water_U = mType.Stages(StageIndex).UPRESSL.ReturnPressureAtElevation(ZG)
        End If

    End Function

#End Region

#Region "Auxilliary Subs"

    ''' <summary>
    ''' Get Integrated Water Pressure
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="P_Start">Start X</param>
    ''' <param name="YStart">Start Y</param>
    ''' <param name="XEnd">End X</param>
    ''' <param name="YEnd">End Y</param>
    ''' <param name="Nsubdiv">Subdivision Length</param>
    ''' <returns></returns>
    ''' <remarks>LEM</remarks>
    Public Function Water_LineF(ByVal StageIndex As Integer, ByRef Lining As AnalysisOptions, ByRef Wall As RetainingWall,
                                ByRef Stage As StageSettings, P_Start As Double, YStart As Double,
                                XEnd As Double, YEnd As Double, Nsubdiv As Double,
                                ByRef UnitSystem As Integer, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection,
                                ByRef Solver As WallSolver, ByRef Chk As ProjectModel, ByRef RefStage As StageSettings) As Double

        ' Length combines the X and Y differences of the two end points under a square root.
        ' Dividing it by the subdivision length gives the step count below.
        Dim Length As Double = Math.Sqrt((P_Start - XEnd) ^ BinaryResources.GetDouble(11) + (YStart - YEnd) ^ BinaryResources.GetDouble(11))


        Dim Xsub As Double, Ysub As Double, ds As Double
        Dim Ufinsub As Double, Uinisub As Double, Nsubd As Integer, sub_math_index As Integer

        Try

            ' CInt rounds to the nearest integer, with ties going to the even one. It throws
            ' OverflowException for values outside the Integer range, for example when Nsubdiv is
            ' 0 and Length / 0 is infinite; the Catch then returns the fallback value. Example:
            ' Length 5 and Nsubdiv 0.5 give 10 plus the resource offset before rounding.
            Nsubd = CInt(Length / Nsubdiv + BinaryResources.GetDouble(9))
            ds = Length / Nsubd

            Dim xm As Double = P_Start
            Dim YM As Double = YStart
            ' The pressure at the start point seeds the first strip. Every later evaluation is
            ' reused as the next strip's start, so each step costs one Water_UatXYZ call.
            Uinisub = Water_UatXYZ(StageIndex, Lining, Wall, Stage, RefStage, xm, YM, BinaryResources.GetDouble(8), UnitSystem, var, mType, Solver, Chk)

            ' There are three integration paths. The first changes only Y, the second changes only
            ' X, and the third steps along the slope between the end points. Any combination that
            ' fails all three tests returns the fallback value.
            If P_Start = XEnd And (YStart = YEnd) = (BinaryResources.GetInt(1) <> 0) Then
                Ysub = YEnd - YStart
                Xsub = xm

                ' Gives ds the sign of YEnd - YStart so the walk heads toward YEnd, while Math.Abs
                ' below keeps each strip's contribution positive. Example: YStart 10, YEnd 4,
                ' Length 6 and Nsubd 3 give ds = -2 and points 8, 6 and 4.
                ds = ds * (YEnd - YStart) / Math.Abs(YEnd - YStart)
                ' The loop bounds and step come from BinaryResources. The counter is not read
                ' inside this branch; the position advances through YM instead.
                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)

                    Dim yplus As Double = YM + ds

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Wall, Stage, RefStage, xm, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType, Solver, Chk)

                    ' Each strip's contribution is built from the pressures at both of its ends
                    ' and the absolute step length, then added to the running total held in the
                    ' function's return value.
                    Water_LineF += (Ufinsub + Uinisub) * Math.Abs(ds) / BinaryResources.GetDouble(11)

                    ' Moves the strip start to the point just evaluated, so the next pass
                    ' continues from here.
                    YM = yplus
                    Uinisub = Ufinsub

                Next


            ElseIf YStart = YEnd And (P_Start = XEnd) = (BinaryResources.GetInt(1) <> 0) Then
                ' Xsub is the signed X span. Each pass advances x by Xsub / Nsubd from the
                ' previous point, while ds stays the positive Length / Nsubd. Example: P_Start 0,
                ' XEnd 6 and Nsubd 3 visit x = 2, 4 and 6.
                Xsub = XEnd - P_Start
                Dim yplus As Double = YM
                ds = ds
                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)

                    Dim xk As Double = xm + Xsub / Nsubd

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Wall, Stage, RefStage, xk, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType, Solver, Chk)

                    Water_LineF += (Ufinsub + Uinisub) * ds / BinaryResources.GetDouble(11)
                    xm = xk
                    Uinisub = Ufinsub

                Next


            ElseIf (P_Start = XEnd) = (BinaryResources.GetInt(1) <> 0) And (YStart = YEnd) = (BinaryResources.GetInt(1) <> 0) Then
                Dim m As Double, yplus As Double
                ' The slope m places each point on the straight segment. Unlike the other paths,
                ' positions here are computed from the loop index rather than accumulated.
                ' Example: from (0,0) to (4,2) with Nsubd 2, m is 0.5, index 1 gives (2,1) and
                ' index 2 gives (4,2).
                m = (YEnd - YStart) / (XEnd - P_Start)
                Xsub = XEnd - P_Start
                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)
                    Dim xk As Double = P_Start + sub_math_index * Xsub / Nsubd
                    yplus = YStart + m * (xk - P_Start)

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Wall, Stage, RefStage, xk, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType, Solver, Chk)

                    Water_LineF += (Ufinsub + Uinisub) * ds / BinaryResources.GetDouble(11)

                    xm = xk : YM = yplus
                    Uinisub = Ufinsub
                Next

            Else


                ' Returned when the end points fit none of the three paths.
                Water_LineF = BinaryResources.GetDouble(8)

            End If


        Catch ex As Exception

            ' Any exception during the walk discards the partial sum and returns the fallback
            ' value instead.
            Water_LineF = BinaryResources.GetDouble(8)


        End Try

    End Function

    ''' <summary>
    ''' Get Integrated Water Pressure
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="Stage">Stage Settings</param>
    ''' <param name="P_Start">Start X</param>
    ''' <param name="YStart">Start Y</param>
    ''' <param name="XEnd">End X</param>
    ''' <param name="YEnd">End Y</param>
    ''' <param name="Nsubdiv">Subdivision Length</param>
    ''' <returns></returns>
    ''' <remarks>LEM</remarks>
    Public Function Water_LineF(ByVal StageIndex As Integer, ByRef Lining As AnalysisOptions, ByRef Stage As StageSettings,
                                P_Start As Double, YStart As Double,
                                XEnd As Double, YEnd As Double, Nsubdiv As Double,
                                ByRef UnitSystem As Integer, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection) As Double

        ' Uses the same stepping as the wall overload above. Each point's pressure comes from the
        ' lining-based Water_UatXYZ, with Stage passed as both the stage and the reference stage,
        ' and UnitSystem fills the divisor selector.
        Dim Length As Double = Math.Sqrt((P_Start - XEnd) ^ BinaryResources.GetDouble(11) + (YStart - YEnd) ^ BinaryResources.GetDouble(11))


        Dim Xsub As Double, Ysub As Double, ds As Double
        Dim Ufinsub As Double, Uinisub As Double, Nsubd As Integer, sub_math_index As Integer

        Try

            ' The step count follows the same rounding and overflow rules as the wall version. A
            ' failure here ends in the Catch with the fallback value.
            Nsubd = CInt(Length / Nsubdiv + BinaryResources.GetDouble(9))
            ds = Length / Nsubd

            Dim xm As Double = P_Start
            Dim YM As Double = YStart
            ' Pressure at the start point, reused as the first strip's starting value.
            Uinisub = Water_UatXYZ(StageIndex, Lining, Stage, Stage, xm, YM, BinaryResources.GetDouble(8), UnitSystem, var, mType)

            ' Path choice mirrors the wall version: only Y changes, only X changes, or both follow
            ' the slope. Anything else gives the fallback value.
            If P_Start = XEnd And (YStart = YEnd) = (BinaryResources.GetInt(1) <> 0) Then
                Ysub = YEnd - YStart
                Xsub = xm

                ' The sign of ds follows the direction from YStart to YEnd, so the walk can run
                ' down as well as up.
                ds = ds * (YEnd - YStart) / Math.Abs(YEnd - YStart)

                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)

                    Dim yplus As Double = YM + ds

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Stage, Stage, xm, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType)

                    Water_LineF += (Ufinsub + Uinisub) * Math.Abs(ds) / BinaryResources.GetDouble(11)

                    YM = yplus
                    Uinisub = Ufinsub

                Next


            ElseIf YStart = YEnd And (P_Start = XEnd) = (BinaryResources.GetInt(1) <> 0) Then
                Xsub = XEnd - P_Start
                Dim yplus As Double = YM
                ds = ds
                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)

                    ' Moves along X in equal signed increments from the previous point, keeping
                    ' yplus fixed at the start elevation.
                    Dim xk As Double = xm + Xsub / Nsubd

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Stage, Stage, xk, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType)

                    Water_LineF += (Ufinsub + Uinisub) * ds / BinaryResources.GetDouble(11)
                    xm = xk
                    Uinisub = Ufinsub

                Next


            ElseIf (P_Start = XEnd) = (BinaryResources.GetInt(1) <> 0) And (YStart = YEnd) = (BinaryResources.GetInt(1) <> 0) Then
                Dim m As Double, yplus As Double
                m = (YEnd - YStart) / (XEnd - P_Start)
                Xsub = XEnd - P_Start
                For sub_math_index = BinaryResources.GetInt(0) To Nsubd Step BinaryResources.GetInt(0)
                    ' Points are placed from the loop index along the line through the start point
                    ' with slope m.
                    Dim xk As Double = P_Start + sub_math_index * Xsub / Nsubd
                    yplus = YStart + m * (xk - P_Start)

                    Ufinsub = Water_UatXYZ(StageIndex, Lining, Stage, Stage, xk, yplus, BinaryResources.GetDouble(8), UnitSystem, var, mType)

                    Water_LineF += (Ufinsub + Uinisub) * ds / BinaryResources.GetDouble(11)
                    xm = xk

                    YM = yplus
                    Uinisub = Ufinsub
                Next


            Else

                ' Fallback when no path applies.
                Water_LineF = BinaryResources.GetDouble(8)

            End If


        Catch ex As Exception

            ' Any error resets the whole result to the fallback value.
            Water_LineF = BinaryResources.GetDouble(8)


        End Try

    End Function

    ''' <summary>
    ''' Get Integrated Water Pressure along a vertical line for the given stage
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="XStation">X Station of the line</param>
    ''' <param name="YStart">Start Y</param>
    ''' <param name="YEnd">End Y</param>
    ''' <param name="Nsubdiv">Subdivision Length</param>
    ''' <returns></returns>
    Public Function Water_LineF(ByVal StageIndex As Integer, XStation As Double, YStart As Double, YEnd As Double, Nsubdiv As Double,
                                ByRef mType As SummaryTableBuilder.DesignSection, ByRef var As ProjectInfoHelper.ProjectInfo2) As Double

        ' Integrates down a vertical line at XStation using the stage's own WaterData as the
        ' lining. The stage itself supplies the stage settings, and mType.ProjectInfo supplies
        ' both the unit system and the project info.
        Return Water_LineF(StageIndex, mType.Stages(StageIndex).WaterData, mType.Stages(StageIndex), XStation, YStart, XStation, YEnd, Nsubdiv,
                           mType.ProjectInfo.UnitSystem, mType.ProjectInfo, mType)

    End Function

    ''' <summary>
    ''' Get Integrated Water Pressure along a vertical line for the wall at the given station
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="XStation">X Station of the line</param>
    ''' <param name="YStart">Start Y</param>
    ''' <param name="YEnd">End Y</param>
    ''' <param name="Nsubdiv">Subdivision Length</param>
    ''' <returns></returns>
    Public Function Water_LineF(ByVal StageIndex As Integer, XStation As Double, YStart As Double, YEnd As Double, Nsubdiv As Double,
                                ByRef mType As SummaryTableBuilder.DesignSection, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef Chk As ProjectModel) As Double

        ' Selects the wall whose range contains XStation. That wall's stage WaterData, wall model,
        ' stage settings and solver settings drive the integration, while the reference stage
        ' comes from the wall at the resource index. These index lookups sit outside any Try, so
        ' an out-of-range index raises an exception to the caller.
        Dim WallIndex As Integer = mType.GetWallIndexAtX(XStation)

        Return Water_LineF(StageIndex, mType.Walls(WallIndex).Stages(StageIndex).WaterData, mType.Walls(WallIndex).MyWall, mType.Walls(WallIndex).Stages(StageIndex),
                           XStation, YStart, XStation, YEnd, Nsubdiv,
                           mType.ProjectInfo.UnitSystem, mType.ProjectInfo, mType, mType.Walls(WallIndex).Settings, Chk,
                           mType.Walls(BinaryResources.GetInt(1)).Stages(StageIndex))

    End Function


#End Region

#Region "Pressure Profilers"

    ''' <summary>
    ''' Get Water Pressure at specified XZ point for a given water lining
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="Stage">Stage Settings</param>
    ''' <param name="XG">Global X</param>
    ''' <param name="ZG">Global Z</param>
    ''' <returns></returns>
    Public Function Water_UatXYZ(ByVal StageIndex As Integer, ByRef Lining As AnalysisOptions, ByRef Stage As StageSettings, ByRef RefStage As StageSettings,
                                 XG As Double, ZG As Double, Reserved As Double,
                                 ByRef Index_Z_Water_Box As Integer, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection) As Double

        ' Pore-pressure lines take priority and return the alternate line's pressure directly. Any
        ' exception there drops through to the head-based result.
        Try

            If Lining.UsePorePressureLines Then

                Return mType.AlternateSurfaceLines(BinaryResources.GetInt(1)).ReturnWaterUAtXZ(StageIndex, XG, ZG, mType, mType.AlternateSurfaceLines, BinaryResources.GetInt(1))

            End If

        Catch ex As Exception

        End Try

        ' Callers of this overload pass the unit system as Index_Z_Water_Box, so the divisor gw is
        ' selected by unit system.
        Dim gw As Double = BinaryResources.GetDouble(86)
        Select Case Index_Z_Water_Box
            Case BinaryResources.GetInt(0)
                gw = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                gw = BinaryResources.GetDouble(9) / var.Gap
        End Select

        ' Computes the pressure from the flat level first. If the custom surface lookup below
        ' throws, this value is what remains.
        Water_UatXYZ = Math.Max(Lining.Z - ZG, BinaryResources.GetDouble(8)) * mType.Water.Height / gw

        Try

            ' The custom line replaces the flat level and the depth below it is rescaled the same
            ' way, with the same clamp, scaling and divisor.
            If Lining.UseWaterLine = True Then
                Water_UatXYZ = Lining.CustomSurface.Y_Surface(XG)
                Water_UatXYZ = Math.Max(Water_UatXYZ - ZG, BinaryResources.GetDouble(8)) * mType.Water.Height / gw
            End If

        Catch ex As Exception

        End Try


        ' The profile override uses Lining.Mode together with the UPRESSL of Stage. When it
        ' applies, the pressure is the profile value at ZG.
        If Lining.Mode = BinaryResources.GetInt(15) AndAlso Stage.UPRESSL IsNot Nothing AndAlso Stage.UPRESSL.Points.Count > BinaryResources.GetInt(0) Then
            Water_UatXYZ = Stage.UPRESSL.ReturnPressureAtElevation(ZG)
        End If

    End Function

    ''' <summary>
    ''' Get Water Pressure at specified XZ point for specified stage
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="mType">Design Section</param>
    ''' <param name="XG">Global X</param>
    ''' <param name="ZG">Global Z</param>
    ''' <returns></returns>
    Public Function Water_UatXYZ(ByVal StageIndex As Integer, ByRef mType As SummaryTableBuilder.DesignSection, ByVal XG As Double, ZG As Double,
                                 Reserved As Double, ByRef var As ProjectInfoHelper.ProjectInfo2) As Double

        ' Stage-based form: every water setting is read from mType.Stages(StageIndex). var is used
        ' only for Gap.
        Try

            If mType.Stages(StageIndex).WaterData.UsePorePressureLines Then

                Return mType.AlternateSurfaceLines(BinaryResources.GetInt(1)).ReturnWaterUAtXZ(StageIndex, XG, ZG, mType, mType.AlternateSurfaceLines, BinaryResources.GetInt(1))

            End If


        Catch ex As Exception

        End Try

        ' The divisor gw follows mType.ProjectInfo.UnitSystem rather than a caller-supplied index.
        Dim gw As Double = BinaryResources.GetDouble(86)
        Select Case mType.ProjectInfo.UnitSystem
            Case BinaryResources.GetInt(0)
                gw = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                gw = BinaryResources.GetDouble(9) / var.Gap
        End Select

        ' Depth of ZG below the stage's flat water level, clamped, scaled by mType.Water.Height
        ' and divided by gw.
        Water_UatXYZ = Math.Max(mType.Stages(StageIndex).WaterData.Z - ZG, BinaryResources.GetDouble(8)) * mType.Water.Height / gw

        Try

            ' When the stage uses a custom line, its elevation at XG replaces the flat level. A
            ' failed lookup keeps the flat-level result.
            If mType.Stages(StageIndex).WaterData.UseWaterLine = True Then
                Water_UatXYZ = mType.Stages(StageIndex).WaterData.CustomSurface.Y_Surface(XG)
                Water_UatXYZ = Math.Max(Water_UatXYZ - ZG, BinaryResources.GetDouble(8)) * mType.Water.Height / gw
            End If

        Catch ex As Exception

        End Try


        ' A stage whose mode matches the resource value and whose UPRESSL has points takes its
        ' pressure from that profile instead.
        If mType.Stages(StageIndex).WaterData.Mode = BinaryResources.GetInt(15) AndAlso mType.Stages(StageIndex).UPRESSL IsNot Nothing AndAlso mType.Stages(StageIndex).UPRESSL.Points.Count > BinaryResources.GetInt(0) Then
            Water_UatXYZ = mType.Stages(StageIndex).UPRESSL.ReturnPressureAtElevation(ZG)
        End If

    End Function

    ''' <summary>
    ''' Get Water Pressure at XZ for a given Water Barrier
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="Wall">Retaining Wall</param>
    ''' <param name="Stage">Stage Settings</param>
    ''' <param name="RefStage">Reference Stage Settings</param>
    ''' <param name="P_Start">Global X</param>
    ''' <param name="YStart">Global Y</param>
    ''' <param name="iParam">Unit System</param>
    ''' <param name="var">Project Info</param>
    ''' <param name="mType">Design Section</param>
    ''' <param name="Solver">Wall Solver</param>
    ''' <param name="Chk">Project Model</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Water_UatXYZ(ByVal StageIndex As Integer, ByRef Lining As AnalysisOptions, ByRef Wall As RetainingWall,
                                 ByRef Stage As StageSettings, ByRef RefStage As StageSettings, P_Start As Double, YStart As Double, Reserved As Double,
                                 ByRef iParam As Integer, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection, ByRef Solver As WallSolver,
                                 ByRef Chk As ProjectModel) As Double


        ' The alternate line is used only when the list exists and holds more entries than the
        ' resource index. Otherwise, or if the call throws, the mode-based calculation below runs.
        If Stage.WaterData.UsePorePressureLines Then
            Try

                If mType.AlternateSurfaceLines IsNot Nothing AndAlso mType.AlternateSurfaceLines.Count > BinaryResources.GetInt(1) Then
                    Return mType.AlternateSurfaceLines(BinaryResources.GetInt(1)).ReturnWaterUAtXZ(StageIndex, P_Start, YStart, mType, mType.AlternateSurfaceLines, BinaryResources.GetInt(1))
                End If

            Catch ex As Exception

            End Try

        End If

        ' gw is selected by iParam, the unit system, in the same way as the other overloads.
        Dim gw As Double = BinaryResources.GetDouble(86)
        Select Case iParam
            Case BinaryResources.GetInt(0)
                gw = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                gw = BinaryResources.GetDouble(9) / var.Gap
        End Select

        ' The split station is the wall's X plus the section width of its entry in Chk.Walls.
        ' Points at or beyond it take PrimaryValue as their water level, and points before it take
        ' Z. Example: Wall.X 10 and width 0.8 give 10.8, so P_Start 11 uses PrimaryValue.
        Dim Water_Offset As Double = Wall.X + Chk.Walls(Wall.MyWallIndex).GetSectionWidth()


        ' The mode, shifted by a resource integer, picks the pressure model. Modes with no
        ' matching case, and case 6, assign nothing, so the function returns its default value of
        ' 0.
        Select Case Stage.WaterData.Mode - BinaryResources.GetInt(0)
            Case 0

                If P_Start >= Water_Offset Then
                    ' Scales by the GroundWater height of the wall at the resource index, not the
                    ' current wall.
                    Water_UatXYZ = Math.Max(Stage.WaterData.PrimaryValue - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                Else
                    Water_UatXYZ = Math.Max(Stage.WaterData.Z - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                End If

                ' A custom line, when in use, overrides the side-based level for points on both
                ' sides of the split. If the lookup throws, the side-based value stands.
                Try

                    If Stage.WaterData.UseWaterLine = True Then
                        Water_UatXYZ = Stage.WaterData.CustomSurface.Y_Surface(P_Start)
                        Water_UatXYZ = Math.Max(Water_UatXYZ - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                    End If

                Catch ex As Exception

                End Try


            ' This case computes the same way as case 0.
            Case 1

                If P_Start >= Water_Offset Then
                    Water_UatXYZ = Math.Max(Stage.WaterData.PrimaryValue - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                Else
                    Water_UatXYZ = Math.Max(Stage.WaterData.Z - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                End If

                Try

                    If Stage.WaterData.UseWaterLine = True Then
                        Water_UatXYZ = Stage.WaterData.CustomSurface.Y_Surface(P_Start)
                        Water_UatXYZ = Math.Max(Water_UatXYZ - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                    End If

                Catch ex As Exception

                End Try


            ' Flow-net pressure is used only when RefStage has a flow net, and it is computed with
            ' RefStage's reference factors. A missing flow net or a failed evaluation gives the
            ' fallback value.
            Case 2, 7

                If RefStage.HasFlowNet Then

                    Try

                        Water_UatXYZ = U_FlowNetXYZ(StageIndex, RefStage.ReferenceFactors, Wall, Lining, P_Start, YStart, iParam, var, mType.Walls(BinaryResources.GetInt(1)).GroundWater)

                    Catch ex As Exception
                        Water_UatXYZ = BinaryResources.GetDouble(8)

                    End Try


                Else
                    Water_UatXYZ = BinaryResources.GetDouble(8)

                End If


            Case 6

                If RefStage.HasFlowNet Then

                End If


            ' Pressure comes from Water_Custom_UatXZ using the solver and the reference stage. Any
            ' exception gives the fallback value.
            Case 3


                Try
                    Water_UatXYZ = Water_Custom_UatXZ(StageIndex, Solver, RefStage, P_Start, YStart)

                Catch ex As Exception
                    Water_UatXYZ = BinaryResources.GetDouble(8)
                End Try

        End Select

    End Function

    ''' <summary>
    ''' Get Water Pressure at XZ for a given Water Barrier
    ''' </summary>
    ''' <param name="StageIndex">Stage Index</param>
    ''' <param name="Lining">Water Lining</param>
    ''' <param name="Wall">Retaining Wall</param>
    ''' <param name="Stage">Stage Settings</param>
    ''' <param name="RefStage">Reference Stage Settings</param>
    ''' <param name="P_Start">Global X</param>
    ''' <param name="YStart">Global Y</param>
    ''' <param name="iParam">Unit System</param>
    ''' <param name="var">Project Info</param>
    ''' <param name="mType">Design Section</param>
    ''' <param name="Solver">Wall Solver</param>
    ''' <param name="Chk">Wall Data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Water_UatXYZ(ByVal StageIndex As Integer, ByRef Lining As AnalysisOptions, ByRef Wall As RetainingWall,
                                 ByRef Stage As StageSettings, ByRef RefStage As StageSettings, P_Start As Double, YStart As Double, Reserved As Double,
                                 ByRef iParam As Integer, ByRef var As ProjectInfoHelper.ProjectInfo2, ByRef mType As SummaryTableBuilder.DesignSection, ByRef Solver As WallSolver,
                                 ByRef Chk As WallData) As Double


        ' This overload takes wall geometry as WallData and uses it for the elevation-dependent
        ' limits below.
        If Stage.WaterData.UsePorePressureLines Then


            Try
                ' When no alternate lines exist, this overwrites
                ' Stage.WaterData.UsePorePressureLines with a resource-derived Boolean. The change
                ' stays on the caller's stage data for later calls. The GoTo then leaves the Try
                ' and skips the alternate-line call.
                If mType.AlternateSurfaceLines Is Nothing Then
                    Stage.WaterData.UsePorePressureLines = (BinaryResources.GetInt(1) <> 0)
                    GoTo line10
                End If
                Return mType.AlternateSurfaceLines(BinaryResources.GetInt(1)).ReturnWaterUAtXZ(StageIndex, P_Start, YStart, mType, mType.AlternateSurfaceLines, BinaryResources.GetInt(1))

            Catch ex As Exception

            End Try

        End If
' Both the fall-through path and the GoTo resume here to compute the head-based pressure.
line10:
        Dim gw As Double = BinaryResources.GetDouble(86)
        Select Case iParam
            Case BinaryResources.GetInt(0)
                gw = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                gw = BinaryResources.GetDouble(9) / var.Gap
        End Select

        ' The split station here is Wall.X plus a resource constant, not a section width.
        Dim Water_Offset As Double = Wall.X + BinaryResources.GetDouble(16)

        Dim xleft As Double

        Select Case Stage.WaterData.Mode - BinaryResources.GetInt(0)
            Case 0
                ' When Find_RT_Xlimits_AtEL reports success for elevation YStart, and the point
                ' lies strictly between xleft and Water_Offset, the offset is reset to Wall.X plus
                ' the same constant before the side test.
                If WallStressCalculator.Find_RT_Xlimits_AtEL(Chk, YStart, xleft, Water_Offset) = True Then
                    If P_Start > xleft And P_Start < Water_Offset Then
                        Water_Offset = Wall.X + BinaryResources.GetDouble(16)
                    End If
                End If


                ' The side test matches the ProjectModel overload: at or beyond the split the
                ' level is PrimaryValue, otherwise it is Z.
                If P_Start >= Water_Offset Then
                    Water_UatXYZ = Math.Max(Stage.WaterData.PrimaryValue - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                Else
                    Water_UatXYZ = Math.Max(Stage.WaterData.Z - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                End If

                ' A custom line, if in use, replaces the side-based level. A failed lookup keeps
                ' the earlier value.
                Try

                    If Stage.WaterData.UseWaterLine = True Then
                        Water_UatXYZ = Stage.WaterData.CustomSurface.Y_Surface(P_Start)
                        Water_UatXYZ = Math.Max(Water_UatXYZ - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                    End If

                Catch ex As Exception

                End Try


            ' Same limit check and pressure rules as case 0.
            Case 1

                If WallStressCalculator.Find_RT_Xlimits_AtEL(Chk, YStart, xleft, Water_Offset) = True Then
                    If P_Start > xleft And P_Start < Water_Offset Then
                        Water_Offset = Wall.X + BinaryResources.GetDouble(16)
                    End If
                End If


                If P_Start >= Water_Offset Then
                    Water_UatXYZ = Math.Max(Stage.WaterData.PrimaryValue - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                Else
                    Water_UatXYZ = Math.Max(Stage.WaterData.Z - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                End If

                Try

                    If Stage.WaterData.UseWaterLine = True Then
                        Water_UatXYZ = Stage.WaterData.CustomSurface.Y_Surface(P_Start)
                        Water_UatXYZ = Math.Max(Water_UatXYZ - YStart, BinaryResources.GetDouble(8)) * mType.Walls(BinaryResources.GetInt(1)).GroundWater.Height / gw
                    End If

                Catch ex As Exception

                End Try

            ' Here the flow-net test reads Stage.HasFlowNet, while the factors still come from
            ' RefStage. There is no case 7 in this overload, so mode 7 returns the default 0.
            Case 2

                If Stage.HasFlowNet Then

                    Try

                        Water_UatXYZ = U_FlowNetXYZ(StageIndex, RefStage.ReferenceFactors, Wall, Lining, P_Start, YStart, iParam, var, mType.Walls(BinaryResources.GetInt(1)).GroundWater)

                    Catch ex As Exception
                        Water_UatXYZ = BinaryResources.GetDouble(8)

                    End Try


                Else
                    Water_UatXYZ = BinaryResources.GetDouble(8)

                End If


            ' Custom pressure from Water_Custom_UatXZ. Any exception gives the fallback value.
            Case 3


                Try
                    Water_UatXYZ = Water_Custom_UatXZ(StageIndex, Solver, RefStage, P_Start, YStart)

                Catch ex As Exception
                    Water_UatXYZ = BinaryResources.GetDouble(8)
                End Try

        End Select

    End Function

#End Region

End Module
