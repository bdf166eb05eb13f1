Partial Module SlopeStability2
    Partial Public Class SoilNail

        '1. TIE BACK BASICS

        'plate information
        'FAILURES ALONG THE TIE- BACK
        'TENSION FAILURES

        'Allowable Load
        'connection


        'tests

        'settlement- deformation
        'plate results

        Public Shared Sub GenerateNailGroup(ByRef section As SummaryTableBuilder.DesignSection, ByRef nails As List(Of SoilNail), ByRef stage As Integer, ByRef x1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef z2 As Double, ByRef nailSpacing As Double, ByRef verticalSpacing As Double)
            ' Builds one column of nails down the slope between two points. The top and bottom
            ' elevations are pulled in from the two z values. The loop walks down from top to
            ' bottom by verticalSpacing, and at each elevation it searches sideways for the ground
            ' surface of the stage. Where a hit is found, the nail head goes on the ground and the
            ' tip sits bondLength back along the nail angle. The caller's list is cleared and
            ' refilled only when the elevation range is valid.
            Dim groundX() As Double = Nothing, groundZ() As Double = Nothing
            Dim nailIndex, stageCount As Integer
            Dim offset, bondLength, hitX, hitZ, startPointX, elevation, bottomElevation, topElevation, nailAngle As Double
            Dim fromLeft As Boolean
            Dim endPointX, endPointZ, angleRadians As Double
            Dim includeAll As Boolean = CBool(BinaryResources.GetInt(0))
            ' Fills groundX/groundZ with the ground profile for this stage and section. The
            ' intersection search in the loop reads these arrays.
            SlopeAnalysis.SetGroundSurfaceArray(stage, section, groundX, groundZ, includeAll)
            ' The edge offset depends on the unit system: one resource value by default, and
            ' another when UnitSystem matches the resource code tested below.
            offset = BinaryResources.GetDouble(17)
            nailIndex = -1
            If section.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                offset = BinaryResources.GetDouble(11)
            End If
            ' The column is trimmed at both ends. The top is the higher z minus the offset, and
            ' the bottom is the lower z plus a scaled offset. With z1 = 10, z2 = 2, offset o and
            ' scale f, the range runs from 10 - o down to 2 + o*f.
            topElevation = Math.Max(z1, z2) - offset
            bottomElevation = Math.Min(z1, z2) + offset * BinaryResources.GetDouble(234)
            ' Bond length grows with the height difference between the two points and is then
            ' rounded. It is then raised to a unit-dependent minimum, so a very short column still
            ' gets a nail of usable length.
            bondLength = Math.Round((Math.Max(z1, z2) - Math.Min(z1, z2)) * BinaryResources.GetDouble(51), BinaryResources.GetInt(1))
            If section.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                bondLength = Math.Max(bondLength, BinaryResources.GetDouble(95))
            Else
                bondLength = Math.Max(bondLength, BinaryResources.GetDouble(15))
            End If
            fromLeft = CBool(BinaryResources.GetInt(0))
            ' The point with the smaller x becomes the search start. Each direction gets its own
            ' nail angle and its own fromLeft flag, which tells the intersection search which side
            ' of the profile to approach from.
            If x1 < x2 Then
                startPointX = x1
                nailAngle = BinaryResources.GetDouble(96)
            Else
                startPointX = x2
                nailAngle = BinaryResources.GetDouble(3252)
                fromLeft = CBool(BinaryResources.GetInt(1))
            End If
            ' When the trimmed top lies below the bottom, nothing is generated and the list passed
            ' in is left exactly as it was, without being cleared.
            If Not (topElevation < bottomElevation) Then
                ' The bounds are rounded so the stepped loop below compares against stable values.
                topElevation = Math.Round(topElevation, BinaryResources.GetInt(3))
                bottomElevation = Math.Round(bottomElevation, BinaryResources.GetInt(3))
                ' The section's stage count sizes the per-stage arrays of every new SoilNail.
                stageCount = section.GetNumberOfStages()
                ' Math.Cos and Math.Sin take radians, so this ratio turns nailAngle into the
                ' radian value used for the tip coordinates.
                angleRadians = nailAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                nails.Clear()
                ' verticalSpacing must be positive; with zero the loop never advances. Example:
                ' top 9.5, bottom 2.5, spacing 1.5 gives elevations 9.5, 8, 6.5, 5 and 3.5, and
                ' the next value, 2, is below the bottom, so the loop stops.
                For elevation = topElevation To bottomElevation Step -verticalSpacing
                    Dim zero As Double = BinaryResources.GetDouble(8)
                    ' Elevations where the search finds no ground intersection produce no nail.
                    ' The list can therefore hold fewer nails than there are loop steps.
                    If StageArrayUtils.Find_Line_SurfaceIntersection(startPointX, elevation, zero, hitX, hitZ, groundX, groundZ, fromLeft) Then
                        ' nailIndex starts at -1 and moves once for each added nail. The
                        ' assignments below reach the nail just added through it.
                        nailIndex += BinaryResources.GetInt(0)
                        ' The tip lies bondLength back from the head along the nail direction.
                        ' With bondLength 6, and an angle whose cosine is 0.8 and sine is 0.6, the
                        ' tip is 4.8 back in x and 3.6 back in z.
                        endPointX = hitX - bondLength * Math.Cos(angleRadians)
                        endPointZ = hitZ - bondLength * Math.Sin(angleRadians)
                        Dim kind As Integer = BinaryResources.GetInt(1)
                        nails.Add(New SoilNail(stageCount, stage, hitX, hitZ, endPointX, endPointZ, kind, section.ProjectInfo.UnitSystem))
                        nails(nailIndex).StartX = hitX
                        nails(nailIndex).StartZ = hitZ
                        ' The whole generated length is recorded as fixed (bonded) length.
                        nails(nailIndex).Lfix = bondLength
                        nails(nailIndex).Angle = nailAngle
                        nails(nailIndex).Spacing = nailSpacing
                        ' Only the generating stage is switched on here; the other entries of
                        ' IsActive are not touched.
                        nails(nailIndex).IsActive(stage) = CBool(BinaryResources.GetInt(0))
                        ' The name is a decoded prefix followed by the nail's position in the
                        ' list.
                        nails(nailIndex).Name = TextDecoder.Decode("", 60672) & CStr(nailIndex)
                        ' The bearing plate sits at the nail head. Its angle is the nail angle
                        ' shifted by a fixed resource offset.
                        nails(nailIndex).PlateLocation.X = hitX
                        nails(nailIndex).PlateLocation.Y = hitZ
                        nails(nailIndex).AnglePlate = nailAngle + BinaryResources.GetDouble(198)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills this stage's result arrays with ratios. The array names do not match what they
        ''' hold. ShearStress gets the structural tension ratio, BendingStress the geotechnical
        ''' tension ratio, Resistance the shear ratio, and Displacement the largest node shear
        ''' force. For an inactive stage all five are set to one common reset value.
        ''' </summary>
        Public Sub DetermineStressRatiosOneStage(ByRef stage As Integer, ByRef useAllowable As Boolean)
            Dim maxShear As Double
            If IsActive(stage) Then
                ShearStress(stage) = CalculateTensionSTR(stage, useAllowable)
                BendingStress(stage) = CalculateTensionSTRGEO(stage)
                ' When IncludeShear is off, the shear ratio and max shear take the reset value, so
                ' StressCheck comes from the tension ratio alone.
                If IncludeShear Then
                    Resistance(stage) = CalculateShearSTR(stage, maxShear)
                    Displacement(stage) = maxShear
                Else
                    Resistance(stage) = BinaryResources.GetDouble(8)
                    Displacement(stage) = BinaryResources.GetDouble(8)
                End If
                ' StressCheck takes the greater of the structural tension ratio and the shear
                ' ratio; the geotechnical ratio is left out. Example: tension 0.7 and shear 0.85
                ' give 0.85.
                StressCheck(stage) = Math.Max(ShearStress(stage), Resistance(stage))
                Return
            End If
            ShearStress(stage) = BinaryResources.GetDouble(8)
            Resistance(stage) = BinaryResources.GetDouble(8)
            StressCheck(stage) = BinaryResources.GetDouble(8)
            BendingStress(stage) = BinaryResources.GetDouble(8)
            Displacement(stage) = BinaryResources.GetDouble(8)
        End Sub

        ''' <summary>
        ''' Scans the stage's column of ShearForceMatrix over all nodes and keeps the largest value,
        ''' which is returned to the caller through maxShear. It then divides that value by the
        ''' stage's AnchorCapacity. Example: shears 3, 7 and 5 with capacity 20 give maxShear 7 and
        ''' a ratio of 0.35. Because maxShear starts at the reset value, node values below it never
        ''' replace it.
        ''' </summary>
        Public Function CalculateShearSTR(ByRef stage As Integer, ByRef maxShear As Double) As Double
            maxShear = BinaryResources.GetDouble(8)
            Dim ratio As Double
            Try
                For i As Integer = BinaryResources.GetInt(1) To ShearForceMatrix.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    maxShear = Math.Max(ShearForceMatrix(i, stage), maxShear)
                Next
                ' Double division does not throw, so a zero AnchorCapacity yields Infinity or NaN
                ' here rather than reaching the Catch. The Catch covers failures such as missing
                ' arrays or a stage outside their bounds.
                ratio = maxShear / AnchorCapacity(stage)
            Catch ex As Exception
                ratio = BinaryResources.GetDouble(88)
            End Try
            Return ratio
        End Function

        ''' <summary>
        ''' Structural tension ratio: the stage's axial force over the ultimate capacity, or over
        ''' the allowable capacity when useAllowable is set. Example: 40 over 100 gives 0.4. Any
        ''' exception returns the fixed fallback ratio.
        ''' </summary>
        Public Function CalculateTensionSTR(ByRef stage As Integer, ByRef useAllowable As Boolean) As Double
            Dim ratio As Double
            Try
                If Not useAllowable Then
                    ratio = AxialForce(stage) / PultSTR(stage)
                Else
                    ratio = AxialForce(stage) / PallSTR(stage)
                End If
            Catch ex As Exception
                ratio = BinaryResources.GetDouble(88)
            End Try
            Return ratio
        End Function

        ''' <summary>
        ''' The geotechnical tension ratio always uses the allowable GEO capacity, whatever the
        ''' caller's design mode.
        ''' </summary>
        Public Function CalculateTensionSTRGEO(ByRef stage As Integer) As Double
            Dim ratio As Double
            Try
                ratio = AxialForce(stage) / PallGEO(stage)
            Catch ex As Exception
                ratio = BinaryResources.GetDouble(88)
            End Try
            Return ratio
        End Function

        ''' <summary>
        ''' Rebuilds each nail's envelope over all stages. Every maximum is reset first, then raised
        ''' using only the stages where the nail is active. Each *Count field records the stage at
        ''' which its maximum was last reached. The section's MaxDemand is raised with each nail's
        ''' peak and is not reset here, so it keeps growing across calls.
        ''' </summary>
        Public Sub Calculate_Envelopes(ByRef nails As List(Of SoilNail), ByRef section As SummaryTableBuilder.DesignSection, ByRef log As FileUtilities.LogFile)
            Dim i As Integer
            Dim lastIndex As Integer = nails.Count - BinaryResources.GetInt(0)
            If lastIndex >= BinaryResources.GetInt(1) Then
                Dim lastStage, stage As Integer
                For i = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    nails(i).Rmax = BinaryResources.GetDouble(8)
                    nails(i).Rmin = BinaryResources.GetDouble(8)
                Next
                ' The stage range comes from the first nail's IsActive array. Every nail in the
                ' list must have per-stage arrays at least that long.
                lastStage = nails(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    nails(i).StressCheckMax = BinaryResources.GetDouble(8)
                    nails(i).BendingStressMax = BinaryResources.GetDouble(8)
                    nails(i).AreaFactor = BinaryResources.GetDouble(8)
                    nails(i).MaxShearRatio = BinaryResources.GetDouble(8)
                    nails(i).MaxConnectionLoad = BinaryResources.GetDouble(8)
                    nails(i).MaxPullOutLoad = BinaryResources.GetDouble(8)
                    nails(i).Rmax = BinaryResources.GetDouble(8)
                    nails(i).Rmin = BinaryResources.GetDouble(8)
                    nails(i).MaxPeakValue = BinaryResources.GetDouble(8)
                    Dim message As String
                    For stage = BinaryResources.GetInt(1) To lastStage Step BinaryResources.GetInt(0)
                        If nails(i).IsActive(stage) Then
                            ' Rmax takes the larger of Fx and AxialForce. Rmin only ever moves
                            ' down, so if every Fx is above the reset value, Rmin stays at the
                            ' reset value.
                            nails(i).Rmax = Math.Max(nails(i).Rmax, nails(i).Fx(stage))
                            nails(i).Rmax = Math.Max(nails(i).Rmax, nails(i).AxialForce(stage))
                            nails(i).Rmin = Math.Min(nails(i).Rmin, nails(i).Fx(stage))
                            nails(i).MaxPeakValue = Math.Max(nails(i).MaxPeakValue, nails(i).NailDepths(stage))
                            ' The >= test lets a later stage that ties the current maximum take
                            ' over the recorded stage. Example: StressCheck 0.6, 0.8, 0.8 gives a
                            ' maximum of 0.8 recorded at the third stage.
                            If nails(i).StressCheck(stage) >= nails(i).StressCheckMax Then
                                nails(i).StressCheckMax = Math.Max(nails(i).StressCheckMax, nails(i).StressCheck(stage))
                                nails(i).ActiveCount = stage
                            End If
                            If nails(i).BendingStress(stage) >= nails(i).BendingStressMax Then
                                nails(i).BendingStressMax = Math.Max(nails(i).BendingStressMax, nails(i).BendingStress(stage))
                                nails(i).ElementCount = stage
                            End If
                            ' AreaFactor collects the largest ShearStress, which holds the
                            ' structural tension ratio, and InactiveCount records its stage.
                            If nails(i).ShearStress(stage) >= nails(i).AreaFactor Then
                                nails(i).AreaFactor = Math.Max(nails(i).AreaFactor, nails(i).ShearStress(stage))
                                nails(i).InactiveCount = stage
                            End If
                            If nails(i).Resistance(stage) >= nails(i).MaxShearRatio Then
                                nails(i).MaxShearRatio = Math.Max(nails(i).MaxShearRatio, nails(i).Resistance(stage))
                            End If
                            ' MaxPullOutLoad and MaxConnectionLoad are peaks of PlateLengths and
                            ' ConnectionLoads over the active stages.
                            If nails(i).PlateLengths(stage) >= nails(i).MaxPullOutLoad Then
                                nails(i).MaxPullOutLoad = nails(i).PlateLengths(stage)
                            End If
                            If nails(i).ConnectionLoads(stage) >= nails(i).MaxConnectionLoad Then
                                nails(i).MaxConnectionLoad = nails(i).ConnectionLoads(stage)
                            End If
                        End If
                        ' These three log lines are written for every stage, active or not, and
                        ' report the running maxima at that point.
                        If log IsNot Nothing Then
                            message = TextDecoder.Decode("", 60383) & CStr(i) & TextDecoder.Decode("", 62548)
                            log.WriteMSG(message)
                        End If
                        If log IsNot Nothing Then
                            message = TextDecoder.Decode("", 61646) & CStr(stage) & TextDecoder.Decode("", 63550) & CStr(nails(i).StressCheckMax)
                            log.WriteMSG(message)
                        End If
                        If log IsNot Nothing Then
                            message = TextDecoder.Decode("", 61285) & CStr(stage) & TextDecoder.Decode("", 63550) & CStr(nails(i).BendingStressMax)
                            log.WriteMSG(message)
                        End If
                    Next
                    ' The section-wide demand is the largest StressCheck peak over all nails seen
                    ' so far.
                    section.MaxDemand = Math.Max(section.MaxDemand, nails(i).StressCheckMax)
                    If log IsNot Nothing Then
                        message = TextDecoder.Decode("", 63249) & CStr(section.MaxDemand)
                        log.WriteMSG(message)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Seeds every nail's global envelope from its current per-run envelope. It must run before
        ''' SetGlobalEnvelope, whose Math.Max calls need these starting values.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef nails As List(Of SoilNail))
            If nails.Count <> 0 Then
                For i As Integer = BinaryResources.GetInt(1) To nails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    nails(i).SetInitialGlobalEnvelope()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Copies the eight per-run envelope fields into their global counterparts; nothing is
        ''' compared at this step.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelope()
            AverageForce = StressCheckMax
            AnchorCapacity2 = BendingStressMax
            GlobalMaxTensionRatio = AreaFactor
            GlobalMaxPullOutLoad = MaxPullOutLoad
            GlobalMaxConnectionLoad = MaxConnectionLoad
            ForceAtHead = Rmax
            ForceAtTail = Rmin
            GlobalMaxPeakValue = MaxPeakValue
        End Sub

        ''' <summary>
        ''' Merges one run's envelopes into the global ones, pairing nails by list position.
        ''' stageNails must list the same nails in the same order and at least as many. If it is
        ''' shorter, the exception is swallowed: nails already merged keep their new values and the
        ''' rest keep their old ones. Each of the eight fields keeps the larger of the global and
        ''' run values.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef globalNails As List(Of SoilNail), ByRef stageNails As List(Of SoilNail))
            If globalNails.Count <> 0 Then
                Try
                    For i As Integer = BinaryResources.GetInt(1) To globalNails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        globalNails(i).AverageForce = Math.Max(globalNails(i).AverageForce, stageNails(i).StressCheckMax)
                        globalNails(i).AnchorCapacity2 = Math.Max(globalNails(i).AnchorCapacity2, stageNails(i).BendingStressMax)
                        globalNails(i).GlobalMaxTensionRatio = Math.Max(globalNails(i).GlobalMaxTensionRatio, stageNails(i).AreaFactor)
                        globalNails(i).GlobalMaxConnectionLoad = Math.Max(globalNails(i).GlobalMaxConnectionLoad, stageNails(i).MaxConnectionLoad)
                        globalNails(i).GlobalMaxPullOutLoad = Math.Max(globalNails(i).GlobalMaxPullOutLoad, stageNails(i).MaxPullOutLoad)
                        globalNails(i).ForceAtHead = Math.Max(globalNails(i).ForceAtHead, stageNails(i).Rmax)
                        globalNails(i).ForceAtTail = Math.Max(globalNails(i).ForceAtTail, stageNails(i).Rmin)
                        globalNails(i).GlobalMaxPeakValue = Math.Max(globalNails(i).GlobalMaxPeakValue, stageNails(i).MaxPeakValue)
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Converts the stored values in place with the factors in U. Lengths, coordinates,
        ''' DesignLoad and Spacing use U.L, Emat uses U.E, PlateConnectOffset and Tcorroded use
        ''' U.Dx, and CustomCap uses U.PoissonRatio. Calling it twice applies the factors twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            Dim i As Integer, upper As Integer
            AnchorX *= U.L
            AnchorZ *= U.L
            StartX *= U.L
            StartZ *= U.L
            EndX *= U.L
            EndZ *= U.L
            Ltotal *= U.L
            Lfree *= U.L
            Lfix *= U.L
            DesignLoad *= U.L
            Spacing *= U.L
            Emat *= U.E
            PlateLocation.X *= U.L
            PlateLocation.Y *= U.L
            PlateConnectOffset *= U.Dx
            Try
                ' The per-stage loop is bounded by IsActive. If Tcorroded or CustomCap are shorter
                ' or missing, the exception stops the loop and later entries stay unconverted.
                upper = IsActive.GetUpperBound(BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
                    Tcorroded(i) *= U.Dx
                    CustomCap(i) *= U.PoissonRatio
                Next
            Catch ex As Exception
            End Try
            ' Optional rounding after conversion, with the digit counts supplied by U for each
            ' kind of quantity.
            If DoRound Then
                AnchorX = Math.Round(AnchorX, U.h)
                AnchorZ = Math.Round(AnchorZ, U.h)
                StartX = Math.Round(StartX, U.h)
                StartZ = Math.Round(StartZ, U.h)
                EndX = Math.Round(EndX, U.h)
                EndZ = Math.Round(EndZ, U.h)
                Ltotal = Math.Round(Ltotal, U.h)
                Lfree = Math.Round(Lfree, U.h)
                Lfix = Math.Round(Lfix, U.h)
                DesignLoad = Math.Round(DesignLoad, U.h)
                Spacing = Math.Round(Spacing, U.h)
                Emat = Math.Round(Emat, U.ModulusDigits)
                PlateConnectOffset = Math.Round(PlateConnectOffset, U.j)
                Try
                    For i = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
                        Tcorroded(i) = Math.Round(Tcorroded(i), U.j)
                        CustomCap(i) = Math.Round(CustomCap(i), U.rF)
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Computes the plate checks for one stage. Plate bending strength is always computed. For
        ''' an active nail tied to a facing, the punching resistance of the concrete facing is
        ''' checked at a projected connection offset. Otherwise the soil bearing resistance from
        ''' PlateBearingGEO is used. Results go to the stage arrays even for an inactive stage,
        ''' where the unassigned locals keep their default of 0.
        ''' </summary>
        Public Sub CalculatePlateBearingStrengths(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef useDesign As Boolean, ByRef log As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)
            Dim plate As BearingPlate = project.BearingPlates(PlateIndex)
            Dim geoResistance As Double, connectionResistance As Double, plateStrength As Double, facingAngle As Double, connectionOffset As Double, punchingStress As Double, punchingForce As Double
            Dim message As String, details As String = Nothing
            Dim includeBending As Boolean = CBool(BinaryResources.GetInt(1))
            plateStrength = plate.BendingStrengthPlate(section, includeBending, details, project.Steel)
            If IsActive(stage) Then
                message = TextDecoder.Decode("", 61358) & CStr(Math.Round(AnchorZ, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63725) & CStr(Math.Round(AnchorX, BinaryResources.GetInt(2)))
                If log IsNot Nothing Then
                    log.WriteMSG(message)
                End If
                If log IsNot Nothing Then
                    log.WriteMSG(details)
                End If
                ' When ConnectToFacing is set but section.Nails is Nothing, connectionResistance
                ' and geoResistance both stay 0.
                If ConnectToFacing Then
                    If section.Nails IsNot Nothing Then
                        ' The log line is assembled in a fixed-size array, and String.Concat joins
                        ' the pieces in index order. Slots never assigned are Nothing and add
                        ' nothing to the text.
                        Dim parts(BinaryResources.GetInt(18) - 1) As String
                        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58989)
                        parts(BinaryResources.GetInt(0)) = CStr(FacingIndex)
                        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60640)
                        parts(BinaryResources.GetInt(2)) = project.Slabs(section.Nails(FacingIndex).SlabIndex).Name
                        parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61927)
                        parts(BinaryResources.GetInt(16)) = CStr(Math.Round(project.Slabs(section.Nails(FacingIndex).SlabIndex).Height, project.GeneralInfo.ah))
                        parts(BinaryResources.GetInt(17)) = project.GeneralInfo.d
                        message = String.Concat(parts)
                        If log IsNot Nothing Then
                            log.WriteMSG(message)
                        End If
                        ' The facing's angle is taken at the anchor's elevation, so a facing that
                        ' is not straight gives a depth-dependent angle.
                        facingAngle = section.Nails(FacingIndex).AngleFromVerticalAtEL(AnchorZ)
                        ' Combines the x and z gaps between PlateLocation and the anchor point
                        ' into one length. The next line scales it by the absolute cosine of the
                        ' difference between the nail angle and the facing angle. Example: a
                        ' length of 0.2 with a cosine of 0.5 gives an offset of 0.1.
                        connectionOffset = Math.Sqrt((PlateLocation.X - AnchorX) ^ BinaryResources.GetDouble(11) + (PlateLocation.Y - AnchorZ) ^ BinaryResources.GetDouble(11))
                        connectionOffset *= Math.Abs(Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) - facingAngle))
                        Dim facingPlate As BearingPlate = project.BearingPlates(PlateIndex)
                        Dim label As String = TextDecoder.Decode("", 58979)
                        ' The punching check returns the resistance and fills punchingForce,
                        ' punchingStress and message through its arguments; message is then
                        ' logged.
                        connectionResistance = facingPlate.PunchingStrengthConcrete(project.Slabs(FacingIndex), connectionOffset, section, punchingForce, punchingStress, message, label, project.Concrete)
                        If log IsNot Nothing Then
                            log.WriteMSG(message)
                        End If
                    End If
                Else
                    geoResistance = PlateBearingGEO(stage, section, soils, codeSet, boring, useDesign, project)
                    connectionResistance = geoResistance
                End If
            End If
            ' Stored per stage: scaled punching stress, punching force, scaled offset, plate
            ' bending strength, soil bearing (0 when a facing is used) and the governing
            ' connection resistance.
            BendingResults(stage) = punchingStress * section.ProjectInfo.x ^ BinaryResources.GetDouble(11)
            Bending(stage) = punchingForce
            DisplacementResults(stage) = connectionOffset * section.ProjectInfo.z
            Capacities(stage) = plateStrength
            Mobilization(stage) = geoResistance
            FacingAnchors(stage) = connectionResistance
        End Sub

        ''' <summary>
        ''' Estimates soil bearing resistance behind the plate. The soil is looked up at a point
        ''' stepped back from the head along the nail's horizontal direction, at the head's
        ''' elevation. The plate area comes from the plate width scaled by ProjectInfo.x. One soil
        ''' type code selects a cohesion-based formula; every other type uses a friction-angle
        ''' formula.
        ''' </summary>
        Public Function PlateBearingGEO(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef useDesign As Boolean, ByRef project As CountryLookup.ProjectModel) As Double
            Dim soil As EarthPressure.SoilLayer2
            Dim pointX As Double = StartX - BinaryResources.GetDouble(16) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim pointZ As Double = StartZ
            Dim capacityFactor, plateArea, plateAngle, bearing, exponent, inclination, denominator As Double
            Dim firstFlag As Boolean = CBool(BinaryResources.GetInt(0))
            Dim secondFlag As Boolean = CBool(BinaryResources.GetInt(1))
            ' The two flags and the last argument are fixed resource values passed into the soil
            ' lookup, together with the section's custom-line mode and useDesign.
            soil = UnitConversions.SoilAt_XYZ_DS(stage, pointX, pointZ, section, boring, soils, codeSet, firstFlag, section.UseCustomLineMode, useDesign, secondFlag, project.Slabs, project, BinaryResources.GetDouble(8))
            plateArea = (project.BearingPlates(PlateIndex).Width * section.ProjectInfo.x) ^ BinaryResources.GetDouble(11)
            plateAngle = AnglePlate * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            If soil.SoilType = BinaryResources.GetInt(16) Then
                ' Cohesive branch: bearing is plate area times a fixed factor times the cohesion,
                ' scaled by ProjectInfo.w.
                bearing = plateArea * BinaryResources.GetDouble(690) * soil.Cohesion * section.ProjectInfo.w
            Else
                ' Acos of the absolute cosine folds the nail angle into the range 0 to π/2. Angles
                ' with cosines of 0.8 and -0.8 therefore give the same inclination.
                inclination = Math.Acos(Math.Abs(Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                exponent = BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(231) - soil.FrictionAngle / BinaryResources.GetDouble(11) + inclination)
                denominator = BinaryResources.GetDouble(11) * Math.Cos(BinaryResources.GetDouble(231) + soil.FrictionAngle / BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(9) - Math.Sin(soil.FrictionAngle / BinaryResources.GetDouble(11)))
                ' The capacity factor combines the dry unit weight, the tangent of the plate angle
                ' and an exponential in the friction angle and inclination, divided by a
                ' trigonometric term in the friction angle.
                capacityFactor = soil.UnitWeightDry * Math.Tan(plateAngle) * Math.Exp(exponent) / denominator
                bearing = plateArea ^ BinaryResources.GetDouble(43) * capacityFactor
            End If
            Return bearing
        End Function

        ''' <summary>
        ''' Axial force along the nail in the stage (AxialMatrix(node, stage), as the envelope graph and
        ''' the drawing read it): the stage's tension AxialForce(stage) acts from the head to the node
        ''' nearest the slip surface crossing (Diameters/DisplacedY of the stage), and beyond it the
        ''' force falls off as the bond resistance left to the tip allows (CumulativeForce).
        ''' </summary>
        Public Sub DistributeNailForcesAlongNail(ByRef stage As Integer)
            ' The loop stops at the smallest upper bound of the three node arrays, so indexing
            ' stays in range for all of them. Example: bounds 20, 19 and 21 give 19.
            Dim lastNode As Integer = Math.Min(AxialMatrix.GetUpperBound(0), Math.Min(LoadVector.GetUpperBound(0), NodeYs.GetUpperBound(0)))
            Dim tension As Double = AxialForce(stage)
            ' If the crossing arrays are missing or too short for this stage, the crossing stays
            ' at node 0.
            Dim crossing As Integer = 0
            If Diameters IsNot Nothing AndAlso DisplacedY IsNot Nothing AndAlso stage <= Diameters.GetUpperBound(0) AndAlso stage <= DisplacedY.GetUpperBound(0) Then
                Dim best As Double = Double.MaxValue
                For i As Integer = 0 To lastNode
                    ' Squared distance to the crossing point. The strict < below keeps the first
                    ' node on ties.
                    Dim d As Double = (LoadVector(i) - Diameters(stage)) ^ 2 + (NodeYs(i) - DisplacedY(stage)) ^ 2
                    If d < best Then best = d : crossing = i
                Next
            End If
            For i As Integer = 0 To lastNode
                Dim force As Double = tension
                ' Beyond the crossing, the force is capped by the remaining bond resistance but
                ' never exceeds the stage tension. Example: with tension 50, a CumulativeForce of
                ' 30 gives 30 and one of 70 gives 50.
                If i > crossing AndAlso CumulativeForce IsNot Nothing AndAlso i <= CumulativeForce.GetUpperBound(0) AndAlso stage <= CumulativeForce.GetUpperBound(1) Then
                    force = Math.Min(tension, CumulativeForce(i, stage))
                End If
                ' The stage must lie within AxialMatrix's second dimension; otherwise this throws.
                AxialMatrix(i, stage) = force
            Next
        End Sub

        ''' <summary>
        ''' Distributes forces for every nail of the section in this stage. One Try surrounds the
        ''' whole loop, so an exception on one nail silently skips all the nails after it.
        ''' </summary>
        Public Sub DistributeNailForcesAlongAllNails(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            If section.SoilNails.Count <> 0 Then
                Try
                    For i As Integer = BinaryResources.GetInt(1) To section.SoilNails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        section.SoilNails(i).DistributeNailForcesAlongNail(stage)
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Adds four curves for the stage to the picker: shear, cumulative bond force, axial force
        ''' and bending, each plotted against distance from the anchor point. The node count comes
        ''' from CumulativeForce's bound, so the other matrices must have at least that many nodes.
        ''' Any exception is swallowed, leaving the curves added so far.
        ''' </summary>
        Public Sub GenerateEnvelopeGraphs(ByRef picker As correlationControl.CorrelationValuePicker, ByRef stage As Integer, ByRef showTitles As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Try
                Dim lastIndex As Integer = CumulativeForce.GetUpperBound(BinaryResources.GetInt(1))
                Dim i As Integer
                Dim distances(lastIndex + BinaryResources.GetInt(0) - 1) As Double
                Dim shearValues(lastIndex + BinaryResources.GetInt(0) - 1) As Double
                Dim cumulativeValues(lastIndex + BinaryResources.GetInt(0) - 1) As Double
                Dim axialValues(lastIndex + BinaryResources.GetInt(0) - 1) As Double
                Dim bendingValues(lastIndex + BinaryResources.GetInt(0) - 1) As Double
                Dim shearCurve, cumulativeCurve, axialCurve, bendingCurve As correlationControl.GraphCurve
                For i = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    ' The horizontal value shared by all curves comes from the LoadVector and
                    ' NodeYs gaps between each node and the anchor point.
                    distances(i) = Math.Sqrt((AnchorX - LoadVector(i)) ^ BinaryResources.GetDouble(11) + (AnchorZ - NodeYs(i)) ^ BinaryResources.GetDouble(11))
                    shearValues(i) = ShearForceMatrix(i, stage)
                    cumulativeValues(i) = CumulativeForce(i, stage)
                    axialValues(i) = AxialMatrix(i, stage)
                    bendingValues(i) = BendingMatrix(i, stage)
                Next
                ' Each curve has a decoded label, its own colour and symbol, and a common line
                ' width.
                shearCurve = New correlationControl.GraphCurve(TextDecoder.Decode("", 59785), Color.Red, distances, shearValues)
                shearCurve.Symbol = CType(BinaryResources.GetInt(0), ZedGraph.SymbolType)
                shearCurve.Width = BinaryResources.GetFloat(2)
                picker.addCurve(shearCurve, CBool(BinaryResources.GetInt(0)))
                cumulativeCurve = New correlationControl.GraphCurve(TextDecoder.Decode("", 57952), Color.Black, distances, cumulativeValues)
                cumulativeCurve.Symbol = CType(BinaryResources.GetInt(2), ZedGraph.SymbolType)
                cumulativeCurve.Width = BinaryResources.GetFloat(2)
                picker.addCurve(cumulativeCurve, CBool(BinaryResources.GetInt(0)))
                axialCurve = New correlationControl.GraphCurve(TextDecoder.Decode("", 58529), Color.OrangeRed, distances, axialValues)
                axialCurve.Symbol = CType(BinaryResources.GetInt(15), ZedGraph.SymbolType)
                axialCurve.Width = BinaryResources.GetFloat(2)
                picker.addCurve(axialCurve, CBool(BinaryResources.GetInt(0)))
                bendingCurve = New correlationControl.GraphCurve(TextDecoder.Decode("", 58058), Color.DarkGreen, distances, bendingValues)
                bendingCurve.Symbol = CType(BinaryResources.GetInt(1), ZedGraph.SymbolType)
                bendingCurve.Width = BinaryResources.GetFloat(2)
                picker.addCurve(bendingCurve, CBool(BinaryResources.GetInt(0)))
                ' The axis titles get units appended: info.Panel for the horizontal axis and
                ' info.Material for the vertical one.
                If showTitles Then
                    picker.XAxisTitle = TextDecoder.Decode("", 60296)
                    picker.YAxisTitle = TextDecoder.Decode("", 60737)
                    picker.XAxisTitle = picker.XAxisTitle & TextDecoder.Decode("", 63067) & info.Panel & TextDecoder.Decode("", 61972)
                    picker.YAxisTitle = picker.YAxisTitle & TextDecoder.Decode("", 63067) & info.Material & TextDecoder.Decode("", 61972)
                End If
                ' The picker's display options are set after all curves are added.
                picker.showSelectorOnly(CBool(BinaryResources.GetInt(0)))
                picker.CurveSelectorVisible = CBool(BinaryResources.GetInt(0))
                CType(picker, Control).Enabled = CBool(BinaryResources.GetInt(0))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes the nails inside one wrapping element named elementName, with a decoded
        ''' attribute. Each nail writes itself with a key drawn from a running counter.
        ''' </summary>
        Public Shared Sub WriteToXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef nails As List(Of SoilNail), ByRef elementName As String)
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 60733), TextDecoder.Decode("", 62737))
            Dim index As Integer = -1
            For Each nail As SoilNail In nails
                index += BinaryResources.GetInt(0)
                Dim key As String = CStr(index)
                nail.WriteToXML(writer, key)
                ' The counter is read back from key after each call. Numbering therefore continues
                ' from whatever key holds then, and a key that is not numeric makes CInt throw.
                index = CInt(key)
            Next
            writer.WriteEndElement()
        End Sub

    End Class
End Module
