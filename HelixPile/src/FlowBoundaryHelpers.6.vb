Imports GeometryLibNet.Geometry
Imports GeometryLibNet.Geometry.GeneralFunctions


Partial Module FlowBoundaryHelpers


    ''' <summary>
    ''' Sizes the node arrays first, then settles the left and right water levels, then loops over
    ''' the nodes. For each node it writes heads into PassivePressureQ/PassivePressureR and
    ''' pressures into WaterPressureO/WaterPressureP for stage column i.
    ''' </summary>
    Public Sub Water_Hydrostatic(i As Integer, ByRef ground As WallSolver, ByRef Geometry As StageSettings, ByRef options As AnalysisOptions, ByRef stages As SummaryTableBuilder.DesignSection, ByRef writer As LogFile)

        '#################################################################################################################
        ' Description: If the water condition is Hydrostatic then the water heads and pore pressures at the ground
        '              nodes are equal to the weight of the water applied above the point of interest.
        '
        'INPUT: i=stage
        '       ground=ground parameters
        '       Geometry= geometry parameters
        '       options= soil options
        '       stages = stress and strain information
        '       writer = log file (optional)
        '
        'OUTPUT: ground=water heads and pressures on the ground nodes
        '#################################################################################################################


        Dim NumofStages As Integer = stages.GetNumberOfStages

        ' WPh is the divisor that turns head into pressure below. It is a resource constant,
        ' replaced for unit systems at or above a resource threshold by another constant divided
        ' by ProjectInfo.v.
        Dim WPh As Double = BinaryResources.GetDouble(86)
        If stages.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            WPh = BinaryResources.GetDouble(9) / stages.ProjectInfo.v
        End If

        Try
            ' The probe read of element (NodeCount, NumofStages) throws when the arrays are too
            ' small or unallocated, and the Catch grows them with ReDim Preserve. ReDim Preserve
            ' can change only the last bound of a multidimensional array, so a change in node
            ' count throws again into the outer Catch. The outer Catch reallocates the head and
            ' pressure arrays without keeping their values.
            Try

                Dim lastValue = ground.PassivePressureQ(ground.NodeCount, NumofStages)

            Catch ex As Exception

                ReDim Preserve ground.PassivePressureQ(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.PassivePressureR(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.WaterPressureO(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.WaterPressureP(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)

                ReDim Preserve ground.WaveLoad(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.LoadZ(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.WaveAa(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
                ReDim Preserve ground.SeismicAb(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)

            End Try
        Catch ex As Exception

            ReDim ground.PassivePressureQ(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim ground.PassivePressureR(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim ground.WaterPressureO(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim ground.WaterPressureP(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)

            ReDim Preserve ground.WaveLoad(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim Preserve ground.LoadZ(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim Preserve ground.WaveAa(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)
            ReDim Preserve ground.SeismicAb(0 To ground.NodeCount + BinaryResources.GetInt(0) - 1, 0 To NumofStages + BinaryResources.GetInt(0) - 1)

        End Try
        ' is_zsurface marks which side is capped: −1 caps the left pressures above TP, and the
        ' resource value caps the right pressures above TP_Up. Either cap applies only while flg
        ' is true.
        Dim flg As Boolean = BinaryResources.GetInt(1) <> 0
        Dim zsurfx, zsury As Double
        'zsurfx is the water level at the left side
        'zsury is the water level at the right side
        Dim is_zsurface As Integer = 0

        ' The default levels are options.Z on the left and options.PrimaryValue on the right. TP
        ' is a LeftSurface point's Y taken at an upper bound of that array. TP_Up is a
        ' RightSurface point's Y, or TP when there is no right surface.
        zsurfx = options.Z
        Dim TP = Geometry.LeftSurface(Geometry.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
        Dim TP_Up As Double

        If Geometry.RightSurface IsNot Nothing Then
            TP_Up = Geometry.RightSurface(BinaryResources.GetInt(1)).Y
        Else
            TP_Up = TP
        End If

        zsury = options.PrimaryValue

        Try
            ' A water line overrides both levels by sampling CustomSurface at the wall's RES.x and
            ' at a RightSurface point's X. An exception is logged with an empty message and leaves
            ' whatever was assigned before it.
            If options.UseWaterLine Then
                zsurfx = options.CustomSurface.Y_Surface(ground.RES.x)
                zsury = options.CustomSurface.Y_Surface(Geometry.RightSurface(BinaryResources.GetInt(1)).X)
                If writer IsNot Nothing Then writer.WriteMSG("")
            End If

        Catch ex As Exception
            If writer IsNot Nothing Then writer.WriteMSG("")
        End Try

        ' With lining, both levels are set to the higher one when it rises above the lower ground
        ' surface. Example: TP = 5, TP_Up = 3, zsurfx = 4 and zsury = 2 give a higher level of 4,
        ' which exceeds 3, so both become 4 and the right side is marked for capping. With equal
        ' surfaces, any difference in levels merges, and equal levels are left alone.
        If options.UseLining Then

            If TP > TP_Up Then
                If Math.Max(zsury, zsurfx) > TP_Up Then
                    flg = BinaryResources.GetInt(0) <> 0
                    is_zsurface = BinaryResources.GetInt(0)
                    zsury = Math.Max(zsury, zsurfx)
                    zsurfx = zsury

                End If
            ElseIf TP < TP_Up Then
                If Math.Max(zsury, zsurfx) > TP Then
                    flg = BinaryResources.GetInt(0) <> 0
                    is_zsurface = -1
                    zsury = Math.Max(zsury, zsurfx)
                    zsurfx = zsury
                End If
            Else
                If zsurfx > zsury Then
                    flg = BinaryResources.GetInt(0) <> 0
                    is_zsurface = BinaryResources.GetInt(0)
                    zsury = Math.Max(zsury, zsurfx)
                    zsurfx = zsury
                ElseIf zsurfx < zsury Then
                    flg = BinaryResources.GetInt(0) <> 0
                    is_zsurface = -1
                    zsury = Math.Max(zsury, zsurfx)
                    zsurfx = zsury
                End If
            End If
        End If

        If writer IsNot Nothing Then writer.WriteMSG("SIMPLIFIED LEFT SLOPE WATER TABLE ROLLING OUT:  " & zsurfx)
        If writer IsNot Nothing Then writer.WriteMSG("SIMPLIFIED RIGHT SLOPE WATER TABLE DYNAMIC OUT:  " & zsury)

        Dim XconfiningNewEnd As Double
        ' Nodes lower than WallBottomActive get no heads. Without a right surface, the limit drops
        ' to the lowest RES.EL, so every node takes part.
        XconfiningNewEnd = Geometry.WallBottomActive

        If Geometry.RightSurface Is Nothing Then
            XconfiningNewEnd = GeometryHelpers.Array_FindMin(ground.RES.EL)
        End If

        For j As Integer = BinaryResources.GetInt(1) To ground.NodeCount Step BinaryResources.GetInt(0)

            If ground.RES.EL(j) >= XconfiningNewEnd Then

                'Water head above grid point j (Left Side)
                ground.PassivePressureQ(j, i) = Math.Max(zsurfx - ground.RES.EL(j), BinaryResources.GetDouble(8))

                'Water head above grid point j (Right Side)
                ground.PassivePressureR(j, i) = Math.Max(zsury - ground.RES.EL(j), BinaryResources.GetDouble(8))

                ' Pressure is the head times the GroundWater.Height of a resource-chosen wall,
                ' divided by WPh.
                ground.WaterPressureO(j, i) = stages.Walls(BinaryResources.GetInt(1)).GroundWater.Height * ground.PassivePressureQ(j, i) / WPh

                ' The plain And evaluates both operands before AndAlso adds the elevation test. A
                ' flagged left side gets the resource value as pressure at nodes above TP.
                If flg And (is_zsurface = -1) AndAlso (ground.RES.EL(j) > TP) Then
                    ground.WaterPressureO(j, i) = BinaryResources.GetDouble(8)
                End If

                ground.WaterPressureP(j, i) = stages.Walls(BinaryResources.GetInt(1)).GroundWater.Height * ground.PassivePressureR(j, i) / WPh

                If flg And (is_zsurface = BinaryResources.GetInt(0)) AndAlso (ground.RES.EL(j) > TP_Up) Then
                    ground.WaterPressureP(j, i) = BinaryResources.GetDouble(8)
                End If


            Else
                ' Below the limit, only the pressures are set. The heads keep their earlier
                ' values, or the defaults of a fresh ReDim.
                ground.WaterPressureO(j, i) = BinaryResources.GetDouble(8)

                ground.WaterPressureP(j, i) = BinaryResources.GetDouble(8)
            End If
        Next

    End Sub


End Module
