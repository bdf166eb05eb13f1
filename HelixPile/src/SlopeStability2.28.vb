' Places the forces from supports and soil nails onto the slices of a trial sliding surface for
' one construction stage. Each routine walks the section's active supports or nails, gets a force
' and, for nails, the point where the nail crosses the surface, divides it by the spacing and
' hands it to the slice found there, either as a force with moments or as a normal nail force. The
' nail routines also keep each nail's largest tension and shear per stage and fill per-nail arrays
' on the analysis. For the mobilized-shear path, MP_ResetMobShearResults zeroes each slice's
' Deviation, Dn and Dp, MP_PlaceSoilNailFxFyMXY_MobilizedShear adds nail shear into Dn, and
' MP_MobShearCalculate then turns Dn and Deviation into Dp, so the reset must run first.
Imports DeepEx2
Imports System.Drawing.Drawing2D
Imports GeometryLibNet.Intersections
Imports System.Numerics
Imports GeometryLibNet.Geometry
Imports System.Collections.Concurrent

Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Applies each active support's force for the given stage to the slice at its wall
        ''' position, choosing the method by support Type: some types load the wall slice, some load
        ''' the slice at the end of the free length, and Types 8, 9 and 10 fall out of the Select
        ''' into the reinforcement block at the end. Every other branch jumps straight to
        ''' MP_PlaceoSupportNext, so that closing block is reached only by those three types.
        ''' </summary>
        Public Sub MP_PlaceSupportFxFyMXY_MobilizedShear(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef firstOption As Boolean, ByRef secondOption As Boolean, ByRef model As CountryLookup.ProjectModel) '20230611
            ' Comparing an Integer with Nothing in Visual Basic compares it with 0, so the routine
            ' returns at once when the section has no supports.
            If section.Supports2.Count = Nothing Then Return
            Dim supportIndex As Integer
            Dim sliceIndex As Integer
            Dim endSliceIndex As Integer
            Dim failureSliceIndex As Integer
            Dim tensionFlag As Integer
            ' This starting value only matters until the tieback or reinforcement calls replace
            ' it. Inside the loop, effectiveRatio carries over from one support to the next.
            Dim effectiveRatio As Double = BinaryResources.GetDouble(9)
            Dim tensionValue1 As Double
            Dim tensionValue2 As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim angle As Double
            Dim normalAngle As Double
            Dim force As Double
            Dim faceForce As Double
            Dim extraIndex As Integer

            ' When the search setting equals this resource value, no support forces are placed at
            ' all. The same check guards the nail routines below.
            If searchSettings.SUP_Type = BinaryResources.GetInt(2) Then
                Return
            End If
            Try

                For supportIndex = BinaryResources.GetInt(1) To section.Supports2.Count - BinaryResources.GetInt(0)
                    If section.Supports2(supportIndex).IsActive(stage) Then
                        ' The three slice indices are reset for each support, so a result from an
                        ' earlier support cannot be reused. The capacity calls can fill
                        ' failureSliceIndex because every argument is passed ByRef.
                        endSliceIndex = -1
                        sliceIndex = -1
                        failureSliceIndex = -1
                        ' Finds the slice that sits at the support's wall index, using its base
                        ' offset and elevation. If the index that comes back is below the
                        ' threshold, no slice was matched and the support is skipped.
                        sliceIndex = ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndex, BinaryResources.GetInt(0), section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation)
                        If sliceIndex < BinaryResources.GetInt(1) Then GoTo MP_PlaceoSupportNext
                        Select Case section.Supports2(supportIndex).Type
                            Case 0
                                ' The end slice is looked up only when the section uses a right
                                ' wall and the support names an end wall index. Otherwise
                                ' endSliceIndex stays -1, which sends the code down the tieback
                                ' path below.
                                If section.UseRightWall And section.Supports2(supportIndex).WallIndexEnd >= BinaryResources.GetInt(1) Then
                                    endSliceIndex = ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndexEnd, BinaryResources.GetInt(1), section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation)
                                End If

                                ' The stored angle is scaled by the ratio of two resource
                                ' constants. The result is later passed to Math.Cos and Math.Sin,
                                ' which work in radians. normalAngle is the same angle shifted by
                                ' a fixed offset.
                                angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                normalAngle = angle + BinaryResources.GetDouble(10)
                                ' Which force to use depends on the search setting: case 0 takes
                                ' the stage axial force, case 1 Pall and case 2 Pult.
                                Select Case searchSettings.SUP_Type
                                    Case 0 : force = section.Supports2(supportIndex).AxialForces(stage)
                                    Case 1 : force = section.Supports2(supportIndex).Pall(stage)
                                    Case 2 : force = section.Supports2(supportIndex).Pult(stage)
                                End Select
                                ' The force is negated and divided by the spacing to give a value
                                ' per unit width. For example, 120 over a spacing of 2 becomes
                                ' -60.
                                force = -force / section.Supports2(supportIndex).Spacing
                                If endSliceIndex < BinaryResources.GetInt(1) Then
                                    ' With no end slice, EFF_Tieback supplies an effective ratio
                                    ' and fills pointX, pointY and failureSliceIndex through its
                                    ' ByRef arguments.
                                    effectiveRatio = EFF_Tieback(stage, section.Supports2(supportIndex), analysis, boringData, model.Slots, tensionValue1, tensionValue2, DR_Side, section.ProjectInfo.UnitSystem, soilLayers, codeSet, section, pointX, pointY, failureSliceIndex, tensionFlag, firstOption, secondOption, model)
                                    ' The ratio is rounded before it is compared with the
                                    ' threshold, so values just above the threshold through
                                    ' round-off do not produce a face force.
                                    If failureSliceIndex >= BinaryResources.GetInt(1) = True And Math.Round(effectiveRatio, BinaryResources.GetInt(2)) > BinaryResources.GetDouble(9) = True Then ' Skip the slice at the wal and generate Fx at the location of the face
                                        Select Case searchSettings.SUP_Type
                                            Case 0 : faceForce = section.Supports2(supportIndex).AxialForces(stage)
                                            Case 1 : faceForce = section.Supports2(supportIndex).Pall(stage)
                                            Case 2 : faceForce = section.Supports2(supportIndex).Pult(stage)
                                        End Select
                                        ' The face force is the chosen capacity scaled by the
                                        ' effective ratio and divided by the spacing. For example,
                                        ' 100 with a ratio of 0.4 and a spacing of 2 gives -20.
                                        faceForce = -faceForce * effectiveRatio / section.Supports2(supportIndex).Spacing
                                        ' The angle is shifted by the same offset used for
                                        ' normalAngle before the face force is applied to the wall
                                        ' slice.
                                        angle += BinaryResources.GetDouble(10)
                                        analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(faceForce, angle, DR_Side)
                                    End If
                                    GoTo MP_PlaceoSupportNext

                                Else
                                    ' Steps back from the support head along the support direction
                                    ' by the free length. For example, with a BaseOffset of 10,
                                    ' Lfree of 4 and an angle whose cosine is 0.8 and sine 0.6,
                                    ' the point is x = 6.8 and y = Elevation - 2.4.
                                    pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                    pointY = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                    ' The force and its moment about the free-length end point are
                                    ' applied to the slice found at the end wall, not to the wall
                                    ' slice.
                                    analysis.Slices(endSliceIndex).Force_GenerateMomentsForcesToSlices(force, pointX, pointY, normalAngle, DR_Side, BinaryResources.GetInt(0))
                                    GoTo MP_PlaceoSupportNext

                                End If

                            Case 1, 3
                                angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                normalAngle = angle + BinaryResources.GetDouble(10)
                                Select Case searchSettings.SUP_Type
                                    Case 0 : force = section.Supports2(supportIndex).AxialForces(stage)
                                    Case 1 : force = section.Supports2(supportIndex).Pall(stage)
                                    Case 2 : force = section.Supports2(supportIndex).Pult(stage)
                                End Select
                                force = -force / section.Supports2(supportIndex).Spacing
                                endSliceIndex = -1
                                ' For Types 1 and 3, the force goes onto the wall slice only when
                                ' no end slice was found. When an end slice exists, nothing is
                                ' placed for the support.
                                If section.UseRightWall And section.Supports2(supportIndex).WallIndexEnd >= BinaryResources.GetInt(1) Then endSliceIndex = ReturnSliceAtWallIndex(analysis.Slices, section.Supports2(supportIndex).WallIndexEnd, BinaryResources.GetInt(1), section, section.Supports2(supportIndex).BaseOffset, section.Supports2(supportIndex).Elevation)
                                If endSliceIndex < BinaryResources.GetInt(1) Then
                                    analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(force, angle, DR_Side)
                                End If
                                GoTo MP_PlaceoSupportNext

                            Case 2
                                angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                normalAngle = angle + BinaryResources.GetDouble(10)
                                Select Case searchSettings.SUP_Type
                                    Case 0 : force = section.Supports2(supportIndex).AxialForces(stage)
                                    Case 1 : force = section.Supports2(supportIndex).Pall(stage)
                                    Case 2 : force = section.Supports2(supportIndex).Pult(stage)
                                End Select
                                force = -force / section.Supports2(supportIndex).Spacing

                                ' The end of the free length is found as in Type 0. The wall slice
                                ' is loaded only when no slice contains that point. The lookup
                                ' searches this instance's Slices rather than analysis.Slices.
                                pointX = section.Supports2(supportIndex).BaseOffset - Math.Cos(angle) * section.Supports2(supportIndex).Lfree
                                pointY = section.Supports2(supportIndex).Elevation - Math.Sin(angle) * section.Supports2(supportIndex).Lfree
                                failureSliceIndex = ReturnSliceIndexAtPoint(Me.Slices, pointX, pointY)
                                If failureSliceIndex < BinaryResources.GetInt(1) Then
                                    analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(force, angle, DR_Side)
                                End If
                                GoTo MP_PlaceoSupportNext

                            Case 4
                                ' Types 4 and 5 use a fixed resource angle and the stage axial
                                ' force divided by the spacing, without negating it and without
                                ' regard to the search setting.
                                angle = BinaryResources.GetDouble(8)
                                force = section.Supports2(supportIndex).AxialForces(stage) / section.Supports2(supportIndex).Spacing
                                analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(force, angle, DR_Side)
                                GoTo MP_PlaceoSupportNext
                            Case 5
                                angle = BinaryResources.GetDouble(8)
                                force = section.Supports2(supportIndex).AxialForces(stage) / section.Supports2(supportIndex).Spacing
                                analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(force, angle, DR_Side)
                                GoTo MP_PlaceoSupportNext
                            ' No statements here: these types leave the Select and continue into
                            ' the reinforcement block below, which is the only path that reaches
                            ' it.
                            Case 8, 9, 10
                            Case Else
                                GoTo MP_PlaceoSupportNext
                        End Select
                        angle = section.Supports2(supportIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        normalAngle = angle + BinaryResources.GetDouble(10)
                        Select Case searchSettings.SUP_Type
                            Case 0 : force = section.Supports2(supportIndex).AxialForces(stage)
                            Case 1 : force = section.Supports2(supportIndex).Pall(stage)
                            Case 2 : force = section.Supports2(supportIndex).Pult(stage)
                        End Select
                        force = -force / section.Supports2(supportIndex).Spacing
                        ' Returns the available reinforcement tension and fills failureSliceIndex,
                        ' pointX and pointY through its ByRef arguments for use in the checks
                        ' below.
                        Dim tension As Double = CAP_MSE_Reinforcement_Tension(stage, section.Supports2(supportIndex), analysis, boringData, tensionValue1, tensionValue2, DR_Side, soilLayers, codeSet, section, pointX, pointY, failureSliceIndex, tensionFlag, extraIndex) 'Find Tp and QC

                        Dim connectionStrength As Double = section.Supports2(supportIndex).ReturnMSEfaceConnectionStrength(stage)
                        Dim connectionStrengthUlt As Double = section.Supports2(supportIndex).ReturnMSEfaceConnectionStrengthULT(stage)

                        ' A face force is generated only when the reinforcement crosses the
                        ' failure surface at a valid slice and carries a tension above the
                        ' threshold.
                        If failureSliceIndex >= BinaryResources.GetInt(1) = True And tension > BinaryResources.GetDouble(8) Then 'Skip the slice at the wal and generate Fx at the location of the face
                            Select Case searchSettings.SUP_Type
                                ' Case 0 starts from the axial force and, when a connection
                                ' strength is given, caps it at that strength plus the drop in the
                                ' child support's f values from the first entry to the failure
                                ' slice. For example, a strength of 30 with f values of 50 and 20
                                ' gives a cap of 60, so an axial force of 80 becomes 60.
                                Case 0 : faceForce = section.Supports2(supportIndex).AxialForces(stage) : effectiveRatio = tension / section.Supports2(supportIndex).ChildSupports(stage).f(BinaryResources.GetInt(1)) 'decrease the plate width to the length of the mobilized Tension Zone-BehindFailure/Atedge
                                    If connectionStrength > BinaryResources.GetDouble(8) Then faceForce = Math.Min(connectionStrength + (section.Supports2(supportIndex).ChildSupports(stage).f(BinaryResources.GetInt(1)) - section.Supports2(supportIndex).ChildSupports(stage).f(failureSliceIndex)), faceForce)
                                ' Case 1 takes the smaller of PallSTR and the tension divided by
                                ' FS_GEO. For example, a tension of 90 with FS_GEO 1.5 caps it at
                                ' 60. The connection cap then applies as in case 0.
                                Case 1 : faceForce = section.Supports2(supportIndex).PallSTR(stage) : faceForce = Math.Min(faceForce, tension / section.Supports2(supportIndex).FS_GEO(stage))
                                    If connectionStrength > BinaryResources.GetDouble(8) Then faceForce = Math.Min(connectionStrength + (section.Supports2(supportIndex).ChildSupports(stage).f(BinaryResources.GetInt(1)) - section.Supports2(supportIndex).ChildSupports(stage).f(failureSliceIndex)), faceForce)
                                ' Case 2 caps PultSTR by the tension itself and uses the ultimate
                                ' connection strength for the connection cap.
                                Case 2 : faceForce = section.Supports2(supportIndex).PultSTR(stage) : faceForce = Math.Min(faceForce, tension)
                                    If connectionStrengthUlt > BinaryResources.GetDouble(8) Then faceForce = Math.Min(connectionStrengthUlt + (section.Supports2(supportIndex).ChildSupports(stage).f(BinaryResources.GetInt(1)) - section.Supports2(supportIndex).ChildSupports(stage).f(failureSliceIndex)), faceForce)
                            End Select
                            faceForce = -faceForce / section.Supports2(supportIndex).Spacing
                            angle += BinaryResources.GetDouble(10)
                            analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(faceForce, angle, DR_Side)
                        End If
' Every branch of the support loop jumps to this label to move on to the next support.
MP_PlaceoSupportNext:
                    End If
                Next
            Catch ex As Exception
                ' A bare Throw re-raises the exception and keeps its original stack trace, so
                ' callers see where in the loop it failed.
                Throw


            End Try
        End Sub
        ''' <summary>
        ''' Adds the tension, and optionally the shear, from each active soil nail to the slice
        ''' where the nail crosses the surface. The tension is scaled by factor, and its sign
        ''' depends on reverseDirection. Unlike MP_PlaceSoilNailFxFyMXY, this routine does not
        ''' record per-stage maxima on the nails or fill the nail arrays on the analysis.
        ''' </summary>
        Public Sub SoilNail_AddForcesToSlidingMass(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef factor As Double, ByRef forceApplied As Boolean, ByRef reverseDirection As Boolean, ByRef model As CountryLookup.ProjectModel)
            Dim nailIndex As Integer
            Dim sliceIndex As Integer
            Dim shearIndex As Integer
            Dim tensionFlag As Integer
            Dim tensionValue1 As Double
            Dim tensionValue2 As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim capacity As Double
            Dim tension As Double
            Dim shear As Double
            Dim nailAngle As Double
            Dim shearAngle As Double
            ' forceApplied is set at the start and reassigned whenever a nail's tension passes the
            ' threshold below.
            forceApplied = BinaryResources.GetInt(1)
            If section.SoilNails.Count - BinaryResources.GetInt(0) < BinaryResources.GetInt(1) Then Return

            Dim Tmax As Integer = BinaryResources.GetInt(0)
            ' Reversing the direction replaces the sign multiplier with -1, so every nail force
            ' placed by this call has its sign flipped.
            If reverseDirection = True Then Tmax = -1
            Try
                For nailIndex = BinaryResources.GetInt(1) To section.SoilNails.Count - BinaryResources.GetInt(0)
                    If section.SoilNails(nailIndex).IsActive(stage) Then
                        shearIndex = -1
                        ' The nail's tension capacity call also returns, through ByRef arguments,
                        ' the crossing point (pointX, pointY), the slice there (sliceIndex) and a
                        ' shear position (shearIndex), which the lines below rely on.
                        capacity = section.SoilNails(nailIndex).CAP_SoilNail_Tension(stage, section.SoilNails(nailIndex), analysis, boringData, model.Slots, tensionValue1, tensionValue2, DR_Side, section.Geometry.UnitSystem, soilLayers, codeSet, section, pointX, pointY, sliceIndex, tensionFlag, shearIndex)
                        tension = capacity * factor
                        If tension > BinaryResources.GetDouble(8) Then
                            forceApplied = BinaryResources.GetInt(0)
                            ' The tension is signed by Tmax and divided by the spacing before it
                            ' is applied. This per-spacing value is also what the shear
                            ' calculation receives.
                            tension = Tmax * tension / section.SoilNails(nailIndex).Spacing
                            nailAngle = section.SoilNails(nailIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            ' The force is applied at the crossing point along the nail angle, so
                            ' the slice gets both the force components and their moment.
                            analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(tension, pointX, pointY, nailAngle, DR_Side, BinaryResources.GetInt(1))
                            ' Shear is considered only when the capacity call reported a valid
                            ' shear position and the nail is set to include shear.
                            If shearIndex >= BinaryResources.GetInt(1) And section.SoilNails(nailIndex).IncludeShear Then
                                shear = section.SoilNails(nailIndex).CAP_SoilNail_GEO_Shear(stage, section.SoilNails(nailIndex), tension, model.Slots, DR_Side, soilLayers, codeSet, section.Geometry, pointX, pointY, shearIndex, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), BinaryResources.GetInt(0), Me.NailMatrix, nailIndex)
                                shear = shear * factor
                                ' AccumulatedLoad keeps the latest factored shear for each nail,
                                ' while ShearForceMatrix keeps the largest value seen at that
                                ' shear position and stage.
                                Me.AccumulatedLoad(nailIndex) = shear
                                section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage) = Math.Max(shear, section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage))
                                If shear > BinaryResources.GetDouble(8) Then
                                    shear /= section.SoilNails(nailIndex).Spacing
                                    ' The shear acts at an angle offset from the nail angle. The
                                    ' sign of that offset follows DR_Side.
                                    shearAngle = nailAngle + DR_Side * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11)
                                    analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(shear, pointX, pointY, shearAngle, DR_Side, BinaryResources.GetInt(1))
                                End If
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Applies the factored tension and shear of each active nail to its crossing slice as
        ''' forces with moments. Along the way it records per-nail results on the analysis and the
        ''' running per-stage maxima, with their locations, on each nail.
        ''' </summary>
        Public Sub MP_PlaceSoilNailFxFyMXY(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef factor As Double, ByRef forceApplied As Boolean, ByRef model As CountryLookup.ProjectModel)
            Dim nailIndex As Integer
            Dim sliceIndex As Integer
            Dim shearIndex As Integer
            Dim tensionFlag As Integer
            Dim tensionValue1 As Double
            Dim tensionValue2 As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim capacity As Double
            forceApplied = BinaryResources.GetInt(1)
            ' Returns when there are no nails, since an Integer compared with Nothing is compared
            ' with 0, and also when the search setting matches the skip value.
            If section.SoilNails.Count = Nothing Then Return
            If searchSettings.SUP_Type = BinaryResources.GetInt(2) Then Return
            Try
                Dim tension As Double
                Dim shear As Double
                Dim shearAngle As Double
                Dim nailAngle As Double
                For nailIndex = BinaryResources.GetInt(1) To section.SoilNails.Count - BinaryResources.GetInt(0)

                    ' The three per-stage result arrays are sized together to the number of stages
                    ' the first time they are needed. Only Diameters is checked, so all three must
                    ' stay allocated together.
                    If section.SoilNails(nailIndex).Diameters Is Nothing Then
                        ReDim section.SoilNails(nailIndex).Diameters(section.GetNumberOfStages())
                        ReDim section.SoilNails(nailIndex).DisplacedY(section.GetNumberOfStages())
                        ReDim section.SoilNails(nailIndex).Rotations(section.GetNumberOfStages())
                    End If
                    If section.SoilNails(nailIndex).IsActive(stage) Then
                        shearIndex = -1
                        capacity = section.SoilNails(nailIndex).CAP_SoilNail_Tension(stage, section.SoilNails(nailIndex), analysis, boringData, model.Slots, tensionValue1, tensionValue2, DR_Side, section.Geometry.UnitSystem, soilLayers, codeSet, section, pointX, pointY, sliceIndex, tensionFlag, shearIndex)
                        tension = capacity * factor
                        ' Stores this nail's tension, crossing x, crossing y and shear position in
                        ' four analysis arrays indexed by nail, whatever the tension turns out to
                        ' be. These arrays must already be at least as long as the nail list.
                        analysis.NailAxialForces(nailIndex) = tension : analysis.BaseWidths(nailIndex) = pointX : analysis.ActiveForce(nailIndex) = pointY : analysis.BaseLength2(nailIndex) = shearIndex
                        ' Keeps the largest tension seen for the nail at this stage across
                        ' repeated calls, for example over trial surfaces.
                        section.SoilNails(nailIndex).AxialForce(stage) = Math.Max(tension, section.SoilNails(nailIndex).AxialForce(stage))
                        If tension > BinaryResources.GetDouble(8) Then
                            forceApplied = BinaryResources.GetInt(0)
                            ' The location is recorded only when this call set the stage maximum,
                            ' including a tie with the earlier maximum. So Diameters, DisplacedY
                            ' and Rotations describe where the governing tension occurred.
                            If section.SoilNails(nailIndex).AxialForce(stage) = tension Then
                                section.SoilNails(nailIndex).Diameters(stage) = pointX
                                section.SoilNails(nailIndex).DisplacedY(stage) = pointY
                                section.SoilNails(nailIndex).Rotations(stage) = shearIndex
                            End If
                            ' Records the side, DR_Side, that was current when this nail last
                            ' carried tension at this stage.
                            section.SoilNails(nailIndex).ElementIndices(stage) = DR_Side
                            tension /= section.SoilNails(nailIndex).Spacing
                            nailAngle = section.SoilNails(nailIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            ' As in the sliding-mass routine, the per-spacing tension is applied
                            ' at the crossing point along the nail angle, with moments.
                            analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(tension, pointX, pointY, nailAngle, DR_Side, BinaryResources.GetInt(1))
                            If shearIndex >= BinaryResources.GetInt(1) And section.SoilNails(nailIndex).IncludeShear Then
                                shear = section.SoilNails(nailIndex).CAP_SoilNail_GEO_Shear(stage, section.SoilNails(nailIndex), tension, model.Slots, DR_Side, soilLayers, codeSet, section.Geometry, pointX, pointY, shearIndex, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), BinaryResources.GetInt(0), Me.NailMatrix, nailIndex)
                                shear = shear * factor
                                Me.AccumulatedLoad(nailIndex) = shear
                                section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage) = Math.Max(shear, section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage))
                                If shear > BinaryResources.GetDouble(8) Then
                                    shear /= section.SoilNails(nailIndex).Spacing
                                    shearAngle = nailAngle + DR_Side * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11)
                                    analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(shear, pointX, pointY, shearAngle, DR_Side, BinaryResources.GetInt(1))
                                End If
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' The mobilized-shear version of the nail routine. The axial tension goes on as a normal
        ''' nail force, and the shear is not applied as a force but added to the slice's Dn, for
        ''' MP_MobShearCalculate to combine later. It also grows the per-nail arrays before it
        ''' writes to them.
        ''' </summary>
        Public Sub MP_PlaceSoilNailFxFyMXY_MobilizedShear(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef factor As Double, ByRef forceApplied As Boolean, ByRef model As CountryLookup.ProjectModel)
            Dim nailIndex As Integer
            Dim sliceIndex As Integer
            Dim shearIndex As Integer
            Dim tensionFlag As Integer
            Dim tensionValue1 As Double
            Dim tensionValue2 As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim capacity As Double
            forceApplied = BinaryResources.GetInt(1)
            If section.SoilNails.Count = Nothing Then Return
            If searchSettings.SUP_Type = BinaryResources.GetInt(2) Then Return
            Try

                ' The last valid nail index. It is used both as the loop's upper bound and as the
                ' upper bound for resizing the per-nail arrays.
                Dim tmaxIndex As Integer = section.SoilNails.Count - BinaryResources.GetInt(0)
                Dim tension As Double
                Dim shear As Double
                Dim shearAngle As Double
                Dim nailAngle As Double
                ' Sized when missing or shorter than the current nail count. All four arrays are
                ' checked through NailAxialForces alone.
                If analysis.NailAxialForces Is Nothing OrElse analysis.NailAxialForces.GetUpperBound(0) < tmaxIndex Then
                    ReDim Preserve analysis.NailAxialForces(tmaxIndex), analysis.BaseWidths(tmaxIndex), analysis.ActiveForce(tmaxIndex), analysis.BaseLength2(tmaxIndex)
                End If

                ' ReDim Preserve keeps values already stored. For the two-dimensional NailMatrix
                ' only the last bound may change under Preserve, so its first bound must stay the
                ' same between calls.
                If Me.AccumulatedLoad Is Nothing OrElse Me.AccumulatedLoad.GetUpperBound(0) < tmaxIndex Then
                    ReDim Preserve Me.AccumulatedLoad(tmaxIndex)
                    ReDim Preserve Me.NailMatrix(BinaryResources.GetInt(16) - 1, tmaxIndex)
                End If

                For nailIndex = BinaryResources.GetInt(1) To tmaxIndex

                    If section.SoilNails(nailIndex).Diameters Is Nothing Then
                        ReDim section.SoilNails(nailIndex).Diameters(section.GetNumberOfStages())
                        ReDim section.SoilNails(nailIndex).DisplacedY(section.GetNumberOfStages())
                        ReDim section.SoilNails(nailIndex).Rotations(section.GetNumberOfStages())
                    End If
                    If section.SoilNails(nailIndex).IsActive(stage) Then
                        shearIndex = -1
                        capacity = section.SoilNails(nailIndex).CAP_SoilNail_Tension(stage, section.SoilNails(nailIndex), analysis, boringData, model.Slots, tensionValue1, tensionValue2, DR_Side, section.Geometry.UnitSystem, soilLayers, codeSet, section, pointX, pointY, sliceIndex, tensionFlag, shearIndex)
                        tension = capacity * factor
                        analysis.NailAxialForces(nailIndex) = tension : analysis.BaseWidths(nailIndex) = pointX : analysis.ActiveForce(nailIndex) = pointY : analysis.BaseLength2(nailIndex) = shearIndex
                        section.SoilNails(nailIndex).AxialForce(stage) = Math.Max(tension, section.SoilNails(nailIndex).AxialForce(stage))
                        If tension > BinaryResources.GetDouble(8) Then
                            forceApplied = BinaryResources.GetInt(0)
                            If section.SoilNails(nailIndex).AxialForce(stage) = tension Then
                                section.SoilNails(nailIndex).Diameters(stage) = pointX
                                section.SoilNails(nailIndex).DisplacedY(stage) = pointY
                                section.SoilNails(nailIndex).Rotations(stage) = shearIndex
                            End If
                            section.SoilNails(nailIndex).ElementIndices(stage) = DR_Side
                            tension /= section.SoilNails(nailIndex).Spacing
                            nailAngle = section.SoilNails(nailIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            ' Only the normal nail force at the nail angle is generated here. No
                            ' moment about the crossing point is applied, unlike in the
                            ' non-mobilized routine.
                            analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(tension, nailAngle, DR_Side) ' calculate the Fx
                            If shearIndex >= BinaryResources.GetInt(1) And section.SoilNails(nailIndex).IncludeShear Then
                                shear = section.SoilNails(nailIndex).CAP_SoilNail_GEO_Shear(stage, section.SoilNails(nailIndex), tension, model.Slots, DR_Side, soilLayers, codeSet, section.Geometry, pointX, pointY, shearIndex, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), BinaryResources.GetInt(0), Me.NailMatrix, nailIndex)
                                shear = shear * factor
                                Me.AccumulatedLoad(nailIndex) = shear
                                section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage) = Math.Max(shear, section.SoilNails(nailIndex).ShearForceMatrix(shearIndex, stage))
                                If shear > BinaryResources.GetDouble(8) Then
                                    shear /= section.SoilNails(nailIndex).Spacing
                                    shearAngle = nailAngle + DR_Side * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11)
                                    ' The per-spacing shear accumulates into Dn, so Dn must be
                                    ' zeroed by MP_ResetMobShearResults before a pass, or values
                                    ' from earlier passes add up.
                                    analysis.Slices(sliceIndex).Dn += shear
                                End If
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Zeroes the three mobilized-shear accumulators on every slice. It must run before the
        ''' mobilized-shear nail routine adds into Dn and before MP_MobShearCalculate reads them.
        ''' </summary>
        Public Sub MP_ResetMobShearResults(ByRef analysis As SlopeAnalysis)
            For n = BinaryResources.GetInt(1) To analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                analysis.Slices(n).Deviation = BinaryResources.GetDouble(8) 'ai_ShTrain_NextIt
                analysis.Slices(n).Dn = BinaryResources.GetDouble(8) 'ai_ShNormal_NextIt
                analysis.Slices(n).Dp = BinaryResources.GetDouble(8) 'ai_ShCap_NextIt
            Next
        End Sub
        ''' <summary>
        ''' Computes each slice's Dp as Dn plus Deviation times the tangent of the slice friction
        ''' angle, taking Deviation as it stands when called.
        ''' </summary>
        Public Sub MP_MobShearCalculate(ByRef analysis As SlopeAnalysis)
            Try
                For n = BinaryResources.GetInt(1) To analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                    ' Math.Tan takes radians. For example, a Dn of 5, a Deviation of 10 and a
                    ' friction angle of 0.5236 rad give tan ≈ 0.577, so Dp ≈ 5 + 5.77 = 10.77.
                    analysis.Slices(n).Dp = analysis.Slices(n).Dn + analysis.Slices(n).Deviation * Math.Tan(analysis.Slices(n).FrictionAngle)
                    ' Only slices flagged as below the wall are clamped, so a Dp under the
                    ' threshold is raised to it there. Other slices keep a Dp under the threshold.
                    If analysis.Slices(n).Dp < BinaryResources.GetDouble(8) AndAlso analysis.Slices(n).IsBelowWall = True Then
                        ' An exception here is caught and not rethrown. Slices after the failing
                        ' one keep the Dp they had before, zero if MP_ResetMobShearResults ran
                        ' first.
                        analysis.Slices(n).Dp = BinaryResources.GetDouble(8)
                    End If
                Next
            Catch ex As Exception

            End Try


        End Sub

    End Class

End Module
