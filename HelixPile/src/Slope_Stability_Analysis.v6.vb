' Works on a two-dimensional grid of FlowNode values, indexed by column and then row, and fills in
' two sets of results. Calc_SZ3D_DueVehicleSurcharge adds the stresses from a vehicle's axle point
' loads to the nodes below the ground surface. Calculate_GWT_FShyd then reads those node values to
' compute a factor for each node and writes the smallest one into every wall's stage record.
' AnalysisOptions holds the settings for an analysis, with copy helpers and an XML round trip. The
' remaining types are plain data holders for head points, flow settings and grid nodes.
Partial Module FlowBoundaryHelpers

    ''' <summary>
    ''' Runs only when the vehicle is active for the clamped stage index. For each column it finds
    ''' the first row at or below the surface. If the vehicle and that column lie on the same side
    ''' of the wall, it fills arrays for that row and all rows beneath it and passes them to
    ''' CALC_PointLoadQz once for each axle bound. Finally it adds the resulting stresses to the
    ''' column's node fields.
    ''' </summary>
    Public Sub Calc_SZ3D_DueVehicleSurcharge(ByRef stage As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef nodes As FlowNode(,), ByRef vehicle As LoadCalculator.Vehicle, ByRef stageData As StageListHelpers.StageSettings, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel)

        ' Clamps the stage to the last entry of IsActive, so stage 5 with IsActive(0..2) uses
        ' index 2 for every vehicle array lookup below.
        Dim vehicleIndex As Integer = Math.Min(stage, vehicle.IsActive.GetUpperBound(0))
        Dim pileOffset As Double
        Dim i, j, lastRow, count, row, k As Integer
        Dim stresses() As Double = Nothing

        If vehicle.IsActive(vehicleIndex) Then
            pileOffset = project.Walls(wall.MyWallIndex).GetPileOffsetBasedOnWallType()
            Dim lastColumn As Integer = nodes.GetUpperBound(0)
            lastRow = nodes.GetUpperBound(1)
            Dim xs(), wallYs(), ys(), levels() As Double
            Dim x As Double
            Dim referenceLevel As Double = BinaryResources.GetDouble(103)
            Dim firstRow(lastColumn) As Double
            Dim surfaceY As Double
            Dim loadFactor As Double = BinaryResources.GetDouble(9)
            Dim load As New LoadCalculator.PointLoad(vehicleIndex, TextDecoder.Decode("", 60586))
            ' The resource value assigned above is replaced here by the first code-set case's
            ' F_LV, so only the code-set factor reaches CALC_PointLoadQz.
            loadFactor = codeSet.Cases(0).F_LV

            For i = 0 To lastColumn
                For j = 0 To lastRow
                    x = nodes(i, j).X
                    Dim y As Double = nodes(i, j).Y
                    ' The surface used is the lower of the stage surface profile and the vehicle's
                    ' Z coordinate at this x.
                    surfaceY = Math.Min(SurfaceCalculations.Y_Surface(vehicleIndex, x, stageData, wall, project, False), vehicle.ZCoords(vehicleIndex))
                    ' Rows are scanned in increasing j, and the first node whose Y is at or below
                    ' the surface is kept. If no row qualifies, the loop leaves j at lastRow + 1,
                    ' and the j <= lastRow test below skips the column.
                    If y <= surfaceY Then
                        firstRow(i) = j
                        Exit For
                    End If
                Next

                ' Starting at -1 makes the accumulation loop at the end of the column run zero
                ' times when the column is skipped.
                count = -1
                ' The load only applies to columns on the vehicle's side of the wall. That means
                ' either both at or left of wall.X, or both at or right of the wall's far face,
                ' which is wall.X plus the wall width and the pile offset.
                If j <= lastRow AndAlso ((vehicle.XCoords(vehicleIndex) <= wall.X And nodes(i, j).X <= wall.X) OrElse (vehicle.XCoords(vehicleIndex) >= wall.X + (wall.WallWidth() + pileOffset) And nodes(i, j).X >= wall.X + (wall.WallWidth() + pileOffset))) Then
                    ' Number of rows from the first soil row to the bottom, minus one. For
                    ' example, lastRow 20 and firstRow 5 give count 15, which is 16 entries.
                    count = CInt(lastRow - firstRow(i))
                    If count >= 0 Then
                        ' ReDim without Preserve creates new zero-filled arrays, so each column's
                        ' stresses start from zero.
                        ReDim stresses(count)
                        ReDim xs(count)
                        ReDim wallYs(count)
                        ReDim ys(count)
                        ReDim levels(count)
                        For k = 0 To count
                            row = CInt(k + firstRow(i))
                            xs(k) = nodes(i, k).X
                            ys(k) = nodes(i, k).Y
                            ' Every entry shares the wall's Y and the same reference level; only
                            ' the node coordinates differ from entry to entry.
                            wallYs(k) = wall.Y
                            levels(k) = referenceLevel
                        Next
                        Dim lastAxle As Integer = vehicle.AxleOffset.GetUpperBound(0)
                        ' Each axle contributes two point loads, read from bound index 0 and bound
                        ' index 1. Both calls receive the same stresses array.
                        For k = 0 To lastAxle
                            load.XCoord = vehicle.AxleXBounds(i, 0, vehicleIndex)
                            load.YCoord = vehicle.AxleYBounds(i, 0, vehicleIndex)
                            load.Depths(vehicleIndex) = vehicle.AxleZValues(i, 0, vehicleIndex)
                            ' The axle load is scaled by a fixed resource constant before it is
                            ' passed on.
                            load.LoadValues(vehicleIndex) = vehicle.AxleLoad(vehicleIndex) * BinaryResources.GetDouble(17)
                            ' IsActive is set once, before the first call, and the second call in
                            ' this pass reuses that setting.
                            load.IsActive(vehicleIndex) = True
                            LoadCalculator.CALC_PointLoadQz(vehicleIndex, stresses, xs, wallYs, ys, levels, load, loadFactor)
                            load.XCoord = vehicle.AxleXBounds(i, 1, vehicleIndex)
                            load.YCoord = vehicle.AxleYBounds(i, 1, vehicleIndex)
                            load.Depths(vehicleIndex) = vehicle.AxleZValues(i, 1, vehicleIndex)
                            load.LoadValues(vehicleIndex) = vehicle.AxleLoad(i) * BinaryResources.GetDouble(17)
                            LoadCalculator.CALC_PointLoadQz(vehicleIndex, stresses, xs, wallYs, ys, levels, load, loadFactor)
                        Next
                    End If
                End If

                ' Stress k belongs to grid row firstRow(i) + k. For example, with firstRow 5, k =
                ' 0 updates row 5.
                For k = 0 To count
                    row = CInt(k + firstRow(i))
                    nodes(i, row).PoreRatio += stresses(k)
                    nodes(i, j).Normal += stresses(k)
                    nodes(i, j).Shear += stresses(k)
                    nodes(i, row).Resisting += stresses(k)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' First pass: sets Alpha on every node from its stresses, reduced by the water pressure above
    ''' the ground surface at that x. Second pass: takes the lowest Alpha over qualifying nodes. If
    ''' any node qualified, that minimum is stored as cl, with cn set to True, on the given stage of
    ''' each wall.
    ''' </summary>
    Public Sub Calculate_GWT_FShyd(ByRef nodes As FlowNode(,), ByVal stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef index As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel)

        Dim i, j As Integer
        Dim lastColumn As Integer = nodes.GetUpperBound(0)
        Dim lastRow As Integer = nodes.GetUpperBound(1)
        Dim x, waterLevel, waterPressure As Double
        Dim stabilizingFactor As Double = BinaryResources.GetDouble(9)
        Dim destabilizingFactor As Double = BinaryResources.GetDouble(9)
        ' The resource defaults are replaced by the first code-set case's stabilising and
        ' destabilising factors.
        stabilizingFactor = codeSet.Cases(0).F_HYDgSTAB
        destabilizingFactor = codeSet.Cases(0).F_HYDgDST
        Dim surfaceLevel As Double
        ' The unit weight used for water pressure is the product of the first wall's
        ' GroundWater.Height and ProjectInfo.v.
        Dim unitWeight As Double = section.Walls(0).GroundWater.Height
        unitWeight *= section.ProjectInfo.v
        Dim waterIndex As Integer
        Dim minFactor As Double

        For i = 0 To lastColumn
            For j = 0 To lastRow
                x = nodes(i, j).X
                ' If the surface lookup throws, surfaceLevel keeps its value from the previous
                ' node.
                Try
                    surfaceLevel = SurfaceCalculations.Y_SurfaceGeneral(stage, x, section, project)
                Catch ex As Exception
                End Try
                waterLevel = Water_EL(stage, x, section, waterIndex, section.Walls(0).Stages(stage))
                Try
                    ' Pressure comes only from water standing above the surface. For example,
                    ' waterLevel 3.0, surface 1.0 and unitWeight 10 give 20.
                    If waterLevel > surfaceLevel Then
                        waterPressure = (waterLevel - surfaceLevel) * unitWeight
                    Else
                        waterPressure = BinaryResources.GetDouble(8)
                    End If
                Catch ex As Exception
                    waterPressure = BinaryResources.GetDouble(8)
                End Try
                ' Nodes whose Cross does not exceed the resource threshold get the fixed value
                ' from resource 479 instead of a computed ratio.
                If nodes(i, j).Cross > BinaryResources.GetDouble(8) Then
                    nodes(i, j).Alpha = BinaryResources.GetDouble(9)
                    Try
                        If Not nodes(i, j).IsTop Then
                            ' When Cross minus the water pressure equals that same resource value,
                            ' the division is skipped and the fixed value from resource 11 is
                            ' used. Top nodes get that value as well.
                            If nodes(i, j).Cross - waterPressure <> BinaryResources.GetDouble(8) Then
                                ' Worked example: with both factors 1, Normal 50, water pressure
                                ' 20, Resisting 10 and Cross 40, the result is (50 - 20 + 10) /
                                ' (40 - 20) = 2.
                                nodes(i, j).Alpha = stabilizingFactor * (nodes(i, j).Normal - waterPressure + nodes(i, j).Resisting) / (destabilizingFactor * (nodes(i, j).Cross - waterPressure))
                            Else
                                nodes(i, j).Alpha = BinaryResources.GetDouble(11)
                            End If
                        Else
                            nodes(i, j).Alpha = BinaryResources.GetDouble(11)
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    nodes(i, j).Alpha = BinaryResources.GetDouble(479)
                End If
            Next
        Next

        ' The sentinel from resource 236 stays in place when no node passes the filter, which is
        ' how the test below detects that case.
        minFactor = BinaryResources.GetDouble(236)
        For i = 0 To lastColumn
            For j = 0 To lastRow
                ' Only active nodes count here, leaving out base nodes and those whose Cross is at
                ' or below the threshold. Their Alpha values have no effect on the minimum.
                If nodes(i, j).IsBase = False And nodes(i, j).IsActive AndAlso nodes(i, j).Cross > BinaryResources.GetDouble(8) Then
                    minFactor = Math.Min(nodes(i, j).Alpha, minFactor)
                End If
            Next
        Next

        If minFactor <> BinaryResources.GetDouble(236) Then
            ' Wall indices run from 0 through the value GetNumberOfWalls returns, inclusive.
            For wallIndex As Integer = 0 To section.GetNumberOfWalls()
                section.Walls(wallIndex).Stages(stage).cl = minFactor
                section.Walls(wallIndex).Stages(stage).cn = True
            Next
        End If

    End Sub

    ''' <summary>
    ''' Mutable settings object with public fields. Its behaviour is limited to partial copying and
    ''' XML persistence; the calculations above do not read it.
    ''' </summary>
    Public Class AnalysisOptions

        Public Z As Double
        Public [Type] As Int32
        Public PrimaryValue As Double
        Public SecondaryValue As Double
        ''' <summary>
        ''' The default of 1 equals both ModeLegacy and ModeSingle; IsDisabled is True only when
        ''' Mode is ModeNone.
        ''' </summary>
        Public Mode As Integer = 1
        Public Const ModeLegacy As Integer = 1
        Public Const ModeExtended As Integer = 4
        Public UseLining As Boolean
        Public UpdatePressures As Boolean

        Public CustomSurface As New SurfaceLineModule.SurfaceLine(TextDecoder.Decode("", 63101))
        Public UseWaterLine As Boolean
        Public ConstantHead As Boolean

        Public UsePorePressureLines As Boolean
        Public UseDrainage As Boolean
        Public UseInitialHead As Boolean = False
        Public UseBoundaryCondition As Boolean = True

        Public SearchMethod As Int32 = 0
        Public SliceCount As Int32 = 0
        Public Iterations As Int32 = 0

        ''' <summary>
        ''' Always copies Z, PrimaryValue and SecondaryValue. Mode and the flags in CopyMethods, and
        ''' the custom surface, are copied only when their options are True. Type, ConstantHead and
        ''' the numeric tuning fields are left as they already are in W.
        ''' </summary>
        Public Sub CopyTo(ByRef W As FlowBoundaryHelpers.AnalysisOptions, Optional OptCopyMethods As Boolean = True, Optional OptCopyCustomSurface As Boolean = True)

            W.Z = Z
            W.PrimaryValue = PrimaryValue
            W.SecondaryValue = SecondaryValue

            If OptCopyMethods Then CopyMethods(W)
            If OptCopyCustomSurface Then
                ' The surface is copied through Copy(source, target) into W's existing
                ' CustomSurface instance.
                If CustomSurface IsNot Nothing Then CustomSurface.Copy(CustomSurface, W.CustomSurface)
            End If

        End Sub

        Public Const ModeNone As Int32 = 0
        Public Const ModeSingle As Int32 = 1
        Public Const ModeMulti As Int32 = 2

        Public Y_Input_mode As Double

        Public ReadOnly Property IsDisabled As Boolean
            Get
                Return Mode = ModeNone
            End Get
        End Property

        Public UnitWeight As Double = BinaryResources.GetDouble(9)
        Public Friction As Double = BinaryResources.GetDouble(16)
        Public Saturation2 As Double = BinaryResources.GetDouble(9)
        Public Porosity As Double = BinaryResources.GetDouble(240)

        Public UseSaturatedFlow As Boolean = True
        Public ShowFactor As Boolean = False


        Public Precision As Int32 = 0
        Public MaxIterations As Integer = BinaryResources.GetInt(42)

        ''' <summary>
        ''' Copies Mode and seven Boolean options. ConstantHead is not among them.
        ''' </summary>
        Public Sub CopyMethods(ByRef target As FlowBoundaryHelpers.AnalysisOptions)

            target.Mode = Mode
            target.UseLining = UseLining
            target.UpdatePressures = UpdatePressures
            target.UseWaterLine = UseWaterLine
            target.UsePorePressureLines = UsePorePressureLines
            target.UseDrainage = UseDrainage
            target.UseInitialHead = UseInitialHead
            target.UseBoundaryCondition = UseBoundaryCondition

        End Sub

        Public Tolerance As Double = BinaryResources.GetDouble(241)
        Public GridSize As Int32 = 0
        Public Radius As Double = BinaryResources.GetDouble(426)
        Public Spacing As Double = BinaryResources.GetDouble(5)

        Public UseSeepage As Boolean = False
        Public SecondarySurface As New SurfaceLineModule.SurfaceLine(TextDecoder.Decode("", 63101))

        ''' <summary>
        ''' Several element names differ from the field names: Value is Z, Value1 and Value2 are the
        ''' primary and secondary values, SameSurfaces is UseWaterLine, and the three Opt elements
        ''' are UseDrainage, UseInitialHead and UseBoundaryCondition. ReadFromXML relies on exactly
        ''' these names. Numbers are written with CStr, which follows the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            w.WriteStartElement(GENNAME)
            'attributes
            w.WriteAttributeString("ID", ID)
            'elements
            w.WriteElementString("Value", CStr(Z))
            w.WriteElementString("Type", CStr([Type]))
            w.WriteElementString("Value1", CStr(PrimaryValue))
            w.WriteElementString("Value2", CStr(SecondaryValue))
            w.WriteElementString("Mode", CStr(Mode))
            w.WriteElementString("UseLining", CStr(UseLining))
            w.WriteElementString("UpdatePressures", CStr(UpdatePressures))
            ' The custom surface is written as its own LININGSURFACE child inside this element.
            If CustomSurface IsNot Nothing Then CustomSurface.WriteToXML(w, "", "LININGSURFACE")

            w.WriteElementString("SameSurfaces", CStr(UseWaterLine))
            w.WriteElementString("ConstantHead", CStr(ConstantHead))
            w.WriteElementString("UsePorePressureLines", CStr(UsePorePressureLines))
            w.WriteElementString("OptUseUniformWallStrength", CStr(UseDrainage))
            w.WriteElementString("OptUseMohrTransform", CStr(UseInitialHead))
            w.WriteElementString("OptUseMinkowski", CStr(UseBoundaryCondition))

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Matches each node by LocalName. Unknown names are ignored, and absent elements leave
        ''' their fields unchanged. CDbl, CInt and CBool follow the current culture and throw on
        ''' text they cannot convert.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wl As Xml.XmlNodeList)

            Dim N As Xml.XmlNode
            For Each N In wl
                Select Case N.LocalName
                    Case "Value" : Z = CDbl(N.InnerText)
                    Case "Type" : [Type] = CInt(N.InnerText)
                    Case "Value1" : PrimaryValue = CDbl(N.InnerText)
                    Case "Value2" : SecondaryValue = CDbl(N.InnerText)
                    Case "Mode" : Mode = CInt(N.InnerText)
                    Case "UseLining" : UseLining = CBool(N.InnerText)
                    Case "UpdatePressures" : UpdatePressures = CBool(N.InnerText)
                    ' The whole LININGSURFACE node is handed to the surface's own reader, not just
                    ' its text.
                    Case "LININGSURFACE" : CustomSurface.ReadFromXML(N)
                    Case "SameSurfaces" : UseWaterLine = CBool(N.InnerText)
                    Case "ConstantHead" : ConstantHead = CBool(N.InnerText)
                    Case "UsePorePressureLines" : UsePorePressureLines = CBool(N.InnerText)
                    Case "OptUseUniformWallStrength" : UseDrainage = CBool(N.InnerText)
                    Case "OptUseMohrTransform" : UseInitialHead = CBool(N.InnerText)
                    Case "OptUseMinkowski" : UseBoundaryCondition = CBool(N.InnerText)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Returns the first fixed Dutch label only when Mode equals integer resource 15; every
        ''' other mode gets the second label.
        ''' </summary>
        Public Function ReturnModeDescription() As String
            If Mode = BinaryResources.GetInt(15) Then
                Return "Overdrukmetingen + Slib  = Terzaghi Drukverdeling"
            Else
                Return "Waterdruklijnen = FEM Analyse"
            End If
        End Function

    End Class

    Public Class Section2
        Public Points As List(Of FlowBoundaryHelpers.HeadPoint)
        Public PointIndex As Int32
        Public LayerCount As Int32
        Public Flags As Int32
        Public Depth As Double
        Public Width As Double
    End Class

    Public Class HeadPoint
        ''' <summary>
        ''' Coordinates are integers, as grid indices would be, while the head value is a Double.
        ''' </summary>
        Public X As Integer
        Public Y As Integer
        Public Head As Double
        Public Sub New(ByVal xValue As Integer, ByVal yValue As Integer, ByVal headValue As Double)
            X = xValue : Y = yValue : Head = headValue
        End Sub
    End Class

    Public Structure FlowSettings
        Public X As Double
        Public Y As Double
        Public Height As Double
        Public Vary As Boolean
        Public Upper As PathDetection.PathShape
        Public Lower As PathDetection.PathShape
        Public IsFixed As Boolean
        Public IsLoaded As Boolean
    End Structure

    ''' <summary>
    ''' Being a Structure, a FlowNode read into a local variable is a copy. The methods above update
    ''' nodes(i, j) fields directly in the array so their changes stay in the grid.
    ''' </summary>
    Public Structure FlowNode
        Public X As Double
        Public Y As Double
        Public SoilType As Int32

        Public kx As Double
        Public ky As Double
        Public Cross As Double
        Public H As Double

        Public Cohesion As Double

        Public Azimuth As Double
        Public IsActive As Boolean
        Public IsBottom As Boolean
        Public IsTop As Boolean
        Public HasWater As Boolean

        Public Zone As Int32
        Public Nodes As Int32()
        Public Edges As Int32()
        Public Stresses As Double()

        Public IsBase As Boolean
        Public Normal As Double

        Public Shear As Double
        Public PoreRatio As Double
        Public Resisting As Double
        Public Driving As Double

        Public FS As Double
        Public Alpha As Double

        Public Material As Integer
        Public Weight As Double
        Public IsSubmerged As Boolean

        Public FrictionAngle As Double
        Public Vx As Double
        Public Vy As Double
        Public IsReinforced As Boolean

        Public Length As Double

        Public Thickness As Double
        Public Pressure As Double
        Public Tension As Double
        Public Moment As Double
        Public Force As Double
        Public HasAnchor As Boolean

        Public Reduction As Double
        Public Slope As Double

        Public Base As Double
        Public IsExternal As Boolean
        Public Uplift As Double
        Public Effective As Double
        Public Saturation As Double

        Public Total As Double
        Public Interslice As Double
        Public Horizontal As Double
        Public Vertical As Double
        Public Lateral As Double

        Public Mobilization As Double
        Public Elastic As Double
        Public Plastic As Double
        Public Creep As Double
        Public Residual As Double

        Public Peak As Double
        Public Ratio As Double

        Public Layer As Int32
        Public IsWet As Boolean
        Public Capacity As Double

        Public IsCracked As Boolean

        Public IsLocked As Boolean

        Public IsFree As Boolean

        Public Demand As Double

        Public Surge As Double
        Public Seepage As Double
        Public Gradient As Double

        Public EvapotranspirationRate As Double
        Public Infiltration As Double

    End Structure

End Module
