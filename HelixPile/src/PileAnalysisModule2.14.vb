Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        Public Sub analysisResultsPilegroupdyna(ByRef pileName As String, ByRef stepIndex As Integer, ByRef point As MOD_HelicalPileResults.StressPoint, ByVal folder As String, ByRef lateralPoints() As MOD_HelicalPileResults.LateralPilePushOverResult)

            ' When ShowHints is True the three result files stay in folder; when it is False they
            ' are deleted after being read.
            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt"


            ' Each file gets two waits that receive the same pair of values, 2000 then 1000.
            ' WaitFileToOpen takes (waitA, waitB), and WaitIfFileExists takes (waitB, waitA) after
            ' the two variables are swapped, so both helpers see the arguments in the same order.
            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)

            ' The readers fill point in place. Displacements come with the class member theta and
            ' p-y stresses with Nodes. The order displacements, p-y stress, pile stress is the
            ' same here and in analysisResultsPilegroupLORNETIA.
            AnalysisFileIO.getDisplacementsgroupDyna(folder, pileName, stepIndex, point, theta)


            filePath = folder & "/Displacements_pileGroup_" & pileName & "_" & stepIndex & ".txt"


            waitA = 2000
            waitB = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/Displacements_pileGroup_" & pileName & "_" & stepIndex & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)
            AnalysisFileIO.getPYstressGroupDyna(folder, pileName, stepIndex, point, Nodes)

            filePath = folder & "/pilestress_pileGroup_" & pileName & "_" & stepIndex & ".txt"


            waitA = 2000
            waitB = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pilestress_pileGroup_" & pileName & "_" & stepIndex & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)
            AnalysisFileIO.getPileStressGroupdyna(folder, pileName, stepIndex, point)


            ' Rotation has to follow all three reads, because updateGlobalStressesDyna combines
            ' the local XX and YY moments, shears and reactions already stored for this step.
            updateGlobalStressesDyna(stepIndex, point)


            ' DeleteFile throws if a file is missing, so all three step files must still exist at
            ' this point.
            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & "_" & stepIndex & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/pilestress_pileGroup_" & pileName & "_" & stepIndex & ".txt")
            End If

        End Sub


        ''' <summary>
        ''' This is the static counterpart of the dynamic reader. It uses the same three files
        ''' without a step suffix, reads them into point and rotates them with updateGlobalStresses.
        ''' It then resamples onto 37 evenly spaced 3D points shifted by the offsets and folds the
        ''' result into point's envelope.
        ''' </summary>
        Public Sub analysisResultsPilegroupLORNETIA(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double, ByRef pileName As String, ByRef point As MOD_HelicalPileResults.StressPoint, ByVal folder As String, ByRef lateralPoints() As MOD_HelicalPileResults.LateralPilePushOverResult)
            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & ".txt"
            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)


            ' Unlike the dynamic reader, this displacement reader is also given _rotationAngle.
            AnalysisFileIO.getDisplacementsPilegroup(pileName, folder, point, theta, _rotationAngle)


            filePath = folder & "/Displacements_pileGroup_" & pileName & ".txt"


            waitA = 2000
            waitB = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/Displacements_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)

            AnalysisFileIO.getPYstressPilegroup(pileName, folder, point, Nodes)

            filePath = folder & "/pilestress_pileGroup_" & pileName & ".txt"


            waitA = 2000
            waitB = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pilestress_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)


            AnalysisFileIO.getPileStressPilegroup(pileName, folder, point)


            ' Rotation runs before the 3D resampling. The resampling copies only local fields, so
            ' the _global values exist on PYpileRES but are not carried into PYpileRES3D.
            updateGlobalStresses(point)

            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/pilestress_pileGroup_" & pileName & ".txt")
            End If

            ' The offsets shift only the X3D, Y3D and Z3D coordinates of the 37 resampled points;
            ' the interpolated values do not depend on them.
            InterpolateStresspointfor3D(37, point, offsetX, offsetY, offsetZ)

            ' InterpolateStresspointfor3D has already folded the resampled values into the same
            ' envelope fields, and this pass adds the original nodes of PYpileRES. Neither pass
            ' resets the fields; they only raise maxima and lower DzMin.
            SetMaxMinStressPointVals(point)
        End Sub


        ''' <summary>
        ''' Combines a FEM result for the same pile with the group result in point. Displacements
        ''' and pile stresses are read into femPoint. Displacements are then moved to point by depth
        ''' and forces by index position. Finally point is rotated, resampled to 37 3D points and
        ''' enveloped.
        ''' </summary>
        Public Sub analysisResultsPilegroupFEM(ByRef pileName As String, ByRef femPoint As MOD_HelicalPileResults.StressPoint, ByRef point As MOD_HelicalPileResults.StressPoint, ByVal folder As String, ByRef lateralPoints() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & ".txt"


            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)

            ' Both readers here fill femPoint, not point; point receives these values only through
            ' the transfer steps below.
            AnalysisFileIO.getDisplacementsPilegroup(pileName, folder, femPoint, theta, _rotationAngle)


            filePath = folder & "/Displacements_pileGroup_" & pileName & ".txt"


            waitA = 2000
            waitB = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/Displacements_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)
            AnalysisFileIO.getPileStressPilegroup(pileName, folder, femPoint)


            ' For each target depth point.Z(targetIndex), the inner loop looks for a femPoint
            ' segment whose ends bracket it, with femPoint.Z taken to decrease with index.
            ' Rounding to 4 decimals lets a target lying on a FEM node match despite float noise.
            ' If several segments match, as at a shared node, the last one wins. If none match,
            ' point keeps its earlier values.
            For targetIndex As Integer = 0 To point.PYpileRES.GetUpperBound(0)

                For sourceIndex As Integer = 0 To femPoint.PYpileRES.GetUpperBound(0) - 1


                    If Math.Round(femPoint.Z(sourceIndex + 1), 4) <= Math.Round(point.Z(targetIndex), 4) = True And Math.Round(femPoint.Z(sourceIndex), 4) >= Math.Round(point.Z(targetIndex), 4) = True Then
                        ' This is linear interpolation by depth with t = (zt − z0)/(z1 − z0).
                        ' Example: z0 = −1.0, z1 = −2.0, zt = −1.5 gives t = 0.5, so DX becomes
                        ' the midpoint of the two node values. At zt = z0, t = 0 and the upper
                        ' node value is copied.
                        point.PYpileRES(targetIndex).DX = (femPoint.PYpileRES(sourceIndex).DX + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DX - femPoint.PYpileRES(sourceIndex).DX))
                        point.PYpileRES(targetIndex).DY = (femPoint.PYpileRES(sourceIndex).DY + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DY - femPoint.PYpileRES(sourceIndex).DY))
                        point.PYpileRES(targetIndex).DZ = (femPoint.PYpileRES(sourceIndex).DZ + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DZ - femPoint.PYpileRES(sourceIndex).DZ))
                        point.PYpileRES(targetIndex).RX = (femPoint.PYpileRES(sourceIndex).RX + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).RX - femPoint.PYpileRES(sourceIndex).RX))
                        point.PYpileRES(targetIndex).RX = (femPoint.PYpileRES(sourceIndex).RX + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).RX - femPoint.PYpileRES(sourceIndex).RX))
                        point.PYpileRES(targetIndex).RY = (femPoint.PYpileRES(sourceIndex).RY + ((point.Z(targetIndex) - femPoint.Z(sourceIndex)) / (femPoint.Z(sourceIndex + 1) - femPoint.Z(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).RY - femPoint.PYpileRES(sourceIndex).RY))
                    End If

                Next

            Next


            ' Moments, shears and axial forces are transferred by relative index position rather
            ' than by depth. This happens after the depth loop has set displacements and
            ' rotations.
            InterpolateStresspointforFEM(point, femPoint, 0, 0, 0)
            updateGlobalStresses(point)

            ' Only the pystress and Displacements files are deleted in this variant.
            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & ".txt")
            End If


            InterpolateStresspointfor3D(37, point, 0, 0, 0)

            SetMaxMinStressPointVals(point)

        End Sub

        Public Sub loadStressFromFEM(ByRef target As MOD_HelicalPileResults.StressPoint, ByRef source As MOD_HelicalPileResults.StressPoint)

        End Sub

        ''' <summary>
        ''' Folds every node of PYpileRES into point's envelope. Top moments, top shears and lateral
        ''' displacements use absolute maxima, while DZ keeps its sign through separate max and min
        ''' fields. The existing field values act as the starting bound, so results from earlier
        ''' calls persist.
        ''' </summary>
        Public Sub SetMaxMinStressPointVals(ByRef point As MOD_HelicalPileResults.StressPoint)

            For idx As Integer = 0 To point.PYpileRES.GetUpperBound(0)
                point.Mxmax = Math.Max(point.Mxmax, Math.Abs(point.PYpileRES(idx).MTOP_XX))
                point.Mymax = Math.Max(point.Mymax, Math.Abs(point.PYpileRES(idx).MTOP_YY))
                point.Vxmax = Math.Max(point.Vxmax, Math.Abs(point.PYpileRES(idx).VTOP_XX))
                point.Vymax = Math.Max(point.Vymax, Math.Abs(point.PYpileRES(idx).VTOP_YY))
                point.Dxmax = Math.Max(point.Dxmax, Math.Abs(point.PYpileRES(idx).DX))
                point.Dymax = Math.Max(point.Dymax, Math.Abs(point.PYpileRES(idx).DY))
                point.DzMax = Math.Max(point.DzMax, point.PYpileRES(idx).DZ)
                point.DzMin = Math.Min(point.DzMin, point.PYpileRES(idx).DZ)
            Next

        End Sub

        ''' <summary>
        ''' Rotates each node's local components by _rotationAngle, given in degrees and converted
        ''' to radians as angle/360·2π. Moments use the positive angle: Mxg = Mx·cos − My·sin and
        ''' Myg = Mx·sin + My·cos. Example at 90°: Mxg = −My and Myg = Mx.
        ''' </summary>
        Public Sub updateGlobalStresses(ByRef point As MOD_HelicalPileResults.StressPoint)
            Dim cosA As Double
            Dim sinA As Double
            Dim idx As Integer

            For idx = 0 To point.PYpileRES.GetUpperBound(0)
                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).MBOT_XX_global = point.PYpileRES(idx).MBOT_XX * cosA - sinA * point.PYpileRES(idx).MBOT_YY
                point.PYpileRES(idx).MTOP_XX_global = point.PYpileRES(idx).MTOP_XX * cosA - sinA * point.PYpileRES(idx).MTOP_YY
                point.PYpileRES(idx).MBOT_YY_global = point.PYpileRES(idx).MBOT_XX * sinA + cosA * point.PYpileRES(idx).MBOT_YY
                point.PYpileRES(idx).MTOP_YY_global = point.PYpileRES(idx).MTOP_XX * sinA + cosA * point.PYpileRES(idx).MTOP_YY

                ' X shears use the negated angle, so at 90° cos = 0 and sin = −1, which gives
                ' VXX_global = +VYY.
                cosA = Math.Cos(-_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).VBOT_XX_global = point.PYpileRES(idx).VBOT_XX * cosA - sinA * point.PYpileRES(idx).VBOT_YY
                point.PYpileRES(idx).VTOP_XX_global = point.PYpileRES(idx).VTOP_XX * cosA - sinA * point.PYpileRES(idx).VTOP_YY

                ' This pair mixes cos(+angle) with sin(−angle). The pair stays in cosA and sinA
                ' for the horizontal reactions as well, so reordering these blocks changes those
                ' results. At 90°, VYY_global = −VXX.
                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).VBOT_YY_global = point.PYpileRES(idx).VBOT_XX * sinA + cosA * point.PYpileRES(idx).VBOT_YY
                point.PYpileRES(idx).VTOP_YY_global = point.PYpileRES(idx).VTOP_XX * sinA + cosA * point.PYpileRES(idx).VTOP_YY

                ' The YY reaction is negated before rotation. At 90° (cos 0, sin −1) this gives
                ' HXX_global = −HYY and HYY_global = −HXX.
                point.PYpileRES(idx).HReaction_XX_global = point.PYpileRES(idx).HReaction_XX * cosA - sinA * (-point.PYpileRES(idx).HReaction_YY)
                point.PYpileRES(idx).HReaction_YY_global = point.PYpileRES(idx).HReaction_XX * sinA + cosA * (-point.PYpileRES(idx).HReaction_YY)

            Next idx
        End Sub

        ''' <summary>
        ''' Applies the same rotation as updateGlobalStresses, but only to the array for time step
        ''' stepIndex in PYpileRESDyn. The other steps are untouched, and stepIndex must be a valid
        ''' index into that list.
        ''' </summary>
        Public Sub updateGlobalStressesDyna(ByRef stepIndex As Integer, ByRef point As MOD_HelicalPileResults.StressPoint)
            Dim cosA As Double, sinA As Double
            Dim idx As Integer

            For idx = 0 To point.PYpileRESDyn(stepIndex).GetUpperBound(0)
                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRESDyn(stepIndex)(idx).MBOT_XX_global = point.PYpileRESDyn(stepIndex)(idx).MBOT_XX * cosA - sinA * point.PYpileRESDyn(stepIndex)(idx).MBOT_YY
                point.PYpileRESDyn(stepIndex)(idx).MTOP_XX_global = point.PYpileRESDyn(stepIndex)(idx).MTOP_XX * cosA - sinA * point.PYpileRESDyn(stepIndex)(idx).MTOP_YY
                point.PYpileRESDyn(stepIndex)(idx).MBOT_YY_global = point.PYpileRESDyn(stepIndex)(idx).MBOT_XX * sinA + cosA * point.PYpileRESDyn(stepIndex)(idx).MBOT_YY
                point.PYpileRESDyn(stepIndex)(idx).MTOP_YY_global = point.PYpileRESDyn(stepIndex)(idx).MTOP_XX * sinA + cosA * point.PYpileRESDyn(stepIndex)(idx).MTOP_YY

                cosA = Math.Cos(-_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRESDyn(stepIndex)(idx).VBOT_XX_global = point.PYpileRESDyn(stepIndex)(idx).VBOT_XX * cosA - sinA * point.PYpileRESDyn(stepIndex)(idx).VBOT_YY
                point.PYpileRESDyn(stepIndex)(idx).VTOP_XX_global = point.PYpileRESDyn(stepIndex)(idx).VTOP_XX * cosA - sinA * point.PYpileRESDyn(stepIndex)(idx).VTOP_YY

                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRESDyn(stepIndex)(idx).VBOT_YY_global = point.PYpileRESDyn(stepIndex)(idx).VBOT_XX * sinA + cosA * point.PYpileRESDyn(stepIndex)(idx).VBOT_YY
                point.PYpileRESDyn(stepIndex)(idx).VTOP_YY_global = point.PYpileRESDyn(stepIndex)(idx).VTOP_XX * sinA + cosA * point.PYpileRESDyn(stepIndex)(idx).VTOP_YY

                point.PYpileRESDyn(stepIndex)(idx).HReaction_XX_global = point.PYpileRESDyn(stepIndex)(idx).HReaction_XX * cosA - sinA * (-point.PYpileRESDyn(stepIndex)(idx).HReaction_YY)
                point.PYpileRESDyn(stepIndex)(idx).HReaction_YY_global = point.PYpileRESDyn(stepIndex)(idx).HReaction_XX * sinA + cosA * (-point.PYpileRESDyn(stepIndex)(idx).HReaction_YY)
            Next idx
        End Sub

        ''' <summary>
        ''' Resamples PYpileRES onto count evenly spaced points between the offset first and last X,
        ''' Y and Z, and widens point's envelope with the samples. count must be at least 2, because
        ''' every fraction divides by count − 1.
        ''' </summary>
        Public Sub InterpolateStresspointfromFEM(ByVal count As Integer, ByRef point As MOD_HelicalPileResults.StressPoint, Optional ByRef offsetX As Double = 0, Optional ByRef offsetY As Double = 0, Optional ByRef offsetZ As Double = 0)
            'Interpolates the stress (displacement) values of PYpileRES onto the evenly spaced points of PYpileRES3D.
            ReDim point.X3D(count - 1)
            ReDim point.Y3D(count - 1)
            ReDim point.Z3D(count - 1)
            ReDim point.PYpileRES3D(count - 1)
            Dim startX As Double
            Dim endX As Double
            Dim startZ As Double
            Dim endZ As Double
            Dim startY As Double
            Dim endY As Double


            startX = point.X(0) + offsetX
            endX = point.X(point.X.GetUpperBound(0)) + offsetX
            startZ = point.Z(0) + offsetZ
            endZ = point.Z(point.Z.GetUpperBound(0)) + offsetZ
            startY = point.Y(0) + offsetY
            endY = point.Y(point.Y.GetUpperBound(0)) + offsetY


            For idx As Integer = 0 To count - 1
                point.X3D(idx) = startX + (endX - startX) * idx / (count - 1)
                point.Z3D(idx) = startZ + (endZ - startZ) * idx / (count - 1)
                point.Y3D(idx) = startY + (endY - startY) * idx / (count - 1)

                Dim exact As Double, upper As Integer, lower As Integer
                Dim wLower As Double, wUpper As Double
                ' Values are placed by array position, not by coordinate, and exact is the
                ' fractional source index. Example: count = 37, upper bound 10, idx = 5 gives
                ' exact = 1.389, upper = 2, lower = 1, wUpper = 0.389 and wLower = 0.611.
                exact = idx / (count - 1) * point.X.GetUpperBound(0)
                upper = Math.Ceiling(idx / (count - 1) * point.X.GetUpperBound(0))
                lower = Math.Floor(idx / (count - 1) * point.X.GetUpperBound(0))
                wLower = upper - exact
                wUpper = exact - lower
                ' When exact is a whole number both weights would be 0. Setting wLower to 1 makes
                ' the sample copy that node's value unchanged.
                If upper = lower Then wLower = 1
                point.PYpileRES3D(idx).DX = wUpper * point.PYpileRES(upper).DX + wLower * point.PYpileRES(lower).DX
                point.PYpileRES3D(idx).DY = wUpper * point.PYpileRES(upper).DY + wLower * point.PYpileRES(lower).DY
                point.PYpileRES3D(idx).DZ = wUpper * point.PYpileRES(upper).DZ + wLower * point.PYpileRES(lower).DZ
                point.PYpileRES3D(idx).MBOT_XX = wUpper * point.PYpileRES(upper).MBOT_XX + wLower * point.PYpileRES(lower).MBOT_XX
                point.PYpileRES3D(idx).MTOP_XX = wUpper * point.PYpileRES(upper).MTOP_XX + wLower * point.PYpileRES(lower).MTOP_XX
                point.PYpileRES3D(idx).MBOT_YY = wUpper * point.PYpileRES(upper).MBOT_YY + wLower * point.PYpileRES(lower).MBOT_YY
                point.PYpileRES3D(idx).MTOP_YY = wUpper * point.PYpileRES(upper).MTOP_YY + wLower * point.PYpileRES(lower).MTOP_YY
                point.PYpileRES3D(idx).VBOT_XX = wUpper * point.PYpileRES(upper).VBOT_XX + wLower * point.PYpileRES(lower).VBOT_XX
                point.PYpileRES3D(idx).VTOP_XX = wUpper * point.PYpileRES(upper).VTOP_XX + wLower * point.PYpileRES(lower).VTOP_XX
                point.PYpileRES3D(idx).VBOT_YY = wUpper * point.PYpileRES(upper).VBOT_YY + wLower * point.PYpileRES(lower).VBOT_YY
                point.PYpileRES3D(idx).VTOP_YY = wUpper * point.PYpileRES(upper).VTOP_YY + wLower * point.PYpileRES(lower).VTOP_YY
                point.PYpileRES3D(idx).Paxial = wUpper * point.PYpileRES(upper).Paxial + wLower * point.PYpileRES(lower).Paxial
                point.PYpileRES3D(idx).PaxialBot = wUpper * point.PYpileRES(upper).PaxialBot + wLower * point.PYpileRES(lower).PaxialBot

                ' Only the resampled PYpileRES3D values enter the envelope here, and the maxima
                ' are never reset.
                point.Mxmax = Math.Max(point.Mxmax, Math.Abs(point.PYpileRES3D(idx).MTOP_XX))
                point.Mymax = Math.Max(point.Mymax, Math.Abs(point.PYpileRES3D(idx).MTOP_YY))
                point.Vxmax = Math.Max(point.Vxmax, Math.Abs(point.PYpileRES3D(idx).VTOP_XX))
                point.Vymax = Math.Max(point.Vymax, Math.Abs(point.PYpileRES3D(idx).VTOP_YY))
                point.Dxmax = Math.Max(point.Dxmax, Math.Abs(point.PYpileRES3D(idx).DX))
                point.Dymax = Math.Max(point.Dymax, Math.Abs(point.PYpileRES3D(idx).DY))
                point.DzMax = Math.Max(point.DzMax, point.PYpileRES3D(idx).DZ)
                point.DzMin = Math.Min(point.DzMin, point.PYpileRES3D(idx).DZ)
            Next
        End Sub

        ''' <summary>
        ''' Maps source forces onto target by relative index: position pos of total goes to source
        ''' index pos/(total − 1)·source upper bound, using the same two-weight scheme as the 3D
        ''' resampling. target.PYpileRES needs at least as many entries as target.X, and total must
        ''' be at least 2.
        ''' </summary>
        Public Sub InterpolateStresspointforFEM(ByRef target As MOD_HelicalPileResults.StressPoint, ByRef source As MOD_HelicalPileResults.StressPoint, Optional ByRef offsetX As Double = 0, Optional ByRef offsetY As Double = 0, Optional ByRef offsetZ As Double = 0)

            Dim total As Double = target.X.GetUpperBound(0) + 1

            ' pos is a Double loop counter, so the fraction is computed in floating point.
            ' CInt(pos) is exact because pos only takes whole values.
            For pos As Double = 0 To total - 1
                Dim exact As Double, upper As Integer, lower As Integer
                Dim wLower As Double, wUpper As Double
                ' Example: 5 target points and source upper bound 8 at pos = 3 gives exact = 6 and
                ' upper = lower = 6, so wLower becomes 1 and source node 6 is copied.
                exact = pos / (total - 1) * source.X.GetUpperBound(0)
                upper = Math.Ceiling(pos / (total - 1) * source.X.GetUpperBound(0))
                lower = Math.Floor(pos / (total - 1) * source.X.GetUpperBound(0))
                wLower = upper - exact
                wUpper = exact - lower
                If upper = lower Then wLower = 1
                ' Only moments, shears and axial forces are written; target's displacements are
                ' left as the caller set them.
                target.PYpileRES(CInt(pos)).MBOT_XX = wUpper * source.PYpileRES(upper).MBOT_XX + wLower * source.PYpileRES(lower).MBOT_XX
                target.PYpileRES(CInt(pos)).MTOP_XX = wUpper * source.PYpileRES(upper).MTOP_XX + wLower * source.PYpileRES(lower).MTOP_XX
                target.PYpileRES(CInt(pos)).MBOT_YY = wUpper * source.PYpileRES(upper).MBOT_YY + wLower * source.PYpileRES(lower).MBOT_YY
                target.PYpileRES(CInt(pos)).MTOP_YY = wUpper * source.PYpileRES(upper).MTOP_YY + wLower * source.PYpileRES(lower).MTOP_YY
                target.PYpileRES(CInt(pos)).VBOT_XX = wUpper * source.PYpileRES(upper).VBOT_XX + wLower * source.PYpileRES(lower).VBOT_XX
                target.PYpileRES(CInt(pos)).VTOP_XX = wUpper * source.PYpileRES(upper).VTOP_XX + wLower * source.PYpileRES(lower).VTOP_XX
                target.PYpileRES(CInt(pos)).VBOT_YY = wUpper * source.PYpileRES(upper).VBOT_YY + wLower * source.PYpileRES(lower).VBOT_YY
                target.PYpileRES(CInt(pos)).VTOP_YY = wUpper * source.PYpileRES(upper).VTOP_YY + wLower * source.PYpileRES(lower).VTOP_YY
                target.PYpileRES(CInt(pos)).Paxial = wUpper * source.PYpileRES(upper).Paxial + wLower * source.PYpileRES(lower).Paxial
                target.PYpileRES(CInt(pos)).PaxialBot = wUpper * source.PYpileRES(upper).PaxialBot + wLower * source.PYpileRES(lower).PaxialBot

                ' This envelope covers only top moments and shears. In analysisResultsPilegroupFEM
                ' the displacement maxima come from the later 3D resampling and
                ' SetMaxMinStressPointVals.
                target.Mxmax = Math.Max(target.Mxmax, Math.Abs(target.PYpileRES(CInt(pos)).MTOP_XX))
                target.Mymax = Math.Max(target.Mymax, Math.Abs(target.PYpileRES(CInt(pos)).MTOP_YY))
                target.Vxmax = Math.Max(target.Vxmax, Math.Abs(target.PYpileRES(CInt(pos)).VTOP_XX))
                target.Vymax = Math.Max(target.Vymax, Math.Abs(target.PYpileRES(CInt(pos)).VTOP_YY))
            Next
        End Sub


    End Class

End Module
