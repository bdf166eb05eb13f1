Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        Public Sub analysisResultsPilegroupdyna(ByRef pileName As String, ByRef stepIndex As Integer, ByRef point As PileResultCopier.StressPoint, ByVal folder As String, ByRef lateralPoints() As PileResultCopier.LateralPoint)

            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt"


            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)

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


            updateGlobalStressesDyna(stepIndex, point)


            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & "_" & stepIndex & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & "_" & stepIndex & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/pilestress_pileGroup_" & pileName & "_" & stepIndex & ".txt")
            End If

        End Sub


        Public Sub analysisResultsPilegroupLORNETIA(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double, ByRef pileName As String, ByRef point As PileResultCopier.StressPoint, ByVal folder As String, ByRef lateralPoints() As PileResultCopier.LateralPoint)
            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & ".txt"
            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)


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


            updateGlobalStresses(point)

            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/pilestress_pileGroup_" & pileName & ".txt")
            End If

            InterpolateStresspointfor3D(37, point, offsetX, offsetY, offsetZ)

            SetMaxMinStressPointVals(point)
        End Sub


        Public Sub analysisResultsPilegroupFEM(ByRef pileName As String, ByRef femPoint As PileResultCopier.StressPoint, ByRef point As PileResultCopier.StressPoint, ByVal folder As String, ByRef lateralPoints() As PileResultCopier.LateralPoint)

            Dim keepFiles As Boolean = UnitConversions.ShowHints

            Dim filePath As String = folder & "/pystress_pileGroup_" & pileName & ".txt"


            Dim waitA As Single = 2000
            Dim waitB As Single = 1000
            UnitConversions.WaitFileToOpen(filePath, waitA, waitB)

            filePath = folder & "/pystress_pileGroup_" & pileName & ".txt"

            waitB = 2000
            waitA = 1000
            UnitConversions.WaitIfFileExists(filePath, waitB, waitA)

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


            For targetIndex As Integer = 0 To point.PYpileRES.GetUpperBound(0)

                For sourceIndex As Integer = 0 To femPoint.PYpileRES.GetUpperBound(0) - 1


                    If Math.Round(femPoint.ZCoord(sourceIndex + 1), 4) <= Math.Round(point.ZCoord(targetIndex), 4) = True And Math.Round(femPoint.ZCoord(sourceIndex), 4) >= Math.Round(point.ZCoord(targetIndex), 4) = True Then
                        point.PYpileRES(targetIndex).DX = (femPoint.PYpileRES(sourceIndex).DX + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DX - femPoint.PYpileRES(sourceIndex).DX))
                        point.PYpileRES(targetIndex).DY = (femPoint.PYpileRES(sourceIndex).DY + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DY - femPoint.PYpileRES(sourceIndex).DY))
                        point.PYpileRES(targetIndex).DZ = (femPoint.PYpileRES(sourceIndex).DZ + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DZ - femPoint.PYpileRES(sourceIndex).DZ))
                        point.PYpileRES(targetIndex).Deflection = (femPoint.PYpileRES(sourceIndex).Deflection + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).Deflection - femPoint.PYpileRES(sourceIndex).Deflection))
                        point.PYpileRES(targetIndex).Deflection = (femPoint.PYpileRES(sourceIndex).Deflection + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).Deflection - femPoint.PYpileRES(sourceIndex).Deflection))
                        point.PYpileRES(targetIndex).DeflectionY = (femPoint.PYpileRES(sourceIndex).DeflectionY + ((point.ZCoord(targetIndex) - femPoint.ZCoord(sourceIndex)) / (femPoint.ZCoord(sourceIndex + 1) - femPoint.ZCoord(sourceIndex))) * (femPoint.PYpileRES(sourceIndex + 1).DeflectionY - femPoint.PYpileRES(sourceIndex).DeflectionY))
                    End If

                Next

            Next


            InterpolateStresspointforFEM(point, femPoint, 0, 0, 0)
            updateGlobalStresses(point)

            If keepFiles = False Then
                My.Computer.FileSystem.DeleteFile(folder & "/pystress_pileGroup_" & pileName & ".txt")
                My.Computer.FileSystem.DeleteFile(folder & "/Displacements_pileGroup_" & pileName & ".txt")
            End If


            InterpolateStresspointfor3D(37, point, 0, 0, 0)

            SetMaxMinStressPointVals(point)

        End Sub

        Public Sub loadStressFromFEM(ByRef target As PileResultCopier.StressPoint, ByRef source As PileResultCopier.StressPoint)

        End Sub

        Public Sub SetMaxMinStressPointVals(ByRef point As PileResultCopier.StressPoint)

            For idx As Integer = 0 To point.PYpileRES.GetUpperBound(0)
                point.Precision = Math.Max(point.Precision, Math.Abs(point.PYpileRES(idx).MTOP_XX))
                point.PrecisionY = Math.Max(point.PrecisionY, Math.Abs(point.PYpileRES(idx).MomentYYTop))
                point.Amplifier = Math.Max(point.Amplifier, Math.Abs(point.PYpileRES(idx).ShearTop))
                point.AmplifierY = Math.Max(point.AmplifierY, Math.Abs(point.PYpileRES(idx).ShearYYTop))
                point.Dxmax = Math.Max(point.Dxmax, Math.Abs(point.PYpileRES(idx).DX))
                point.Dymax = Math.Max(point.Dymax, Math.Abs(point.PYpileRES(idx).DY))
                point.Tolerance = Math.Max(point.Tolerance, point.PYpileRES(idx).DZ)
                point.ToleranceY = Math.Min(point.ToleranceY, point.PYpileRES(idx).DZ)
            Next

        End Sub

        Public Sub updateGlobalStresses(ByRef point As PileResultCopier.StressPoint)
            Dim cosA As Double
            Dim sinA As Double
            Dim idx As Integer

            For idx = 0 To point.PYpileRES.GetUpperBound(0)
                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).Result2 = point.PYpileRES(idx).MomentBottom * cosA - sinA * point.PYpileRES(idx).MomentYYBottom
                point.PYpileRES(idx).Result1 = point.PYpileRES(idx).MTOP_XX * cosA - sinA * point.PYpileRES(idx).MomentYYTop
                point.PYpileRES(idx).Result6 = point.PYpileRES(idx).MomentBottom * sinA + cosA * point.PYpileRES(idx).MomentYYBottom
                point.PYpileRES(idx).Result5 = point.PYpileRES(idx).MTOP_XX * sinA + cosA * point.PYpileRES(idx).MomentYYTop

                cosA = Math.Cos(-_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).Result4 = point.PYpileRES(idx).ShearBottom * cosA - sinA * point.PYpileRES(idx).ShearYYBottom
                point.PYpileRES(idx).Result3 = point.PYpileRES(idx).ShearTop * cosA - sinA * point.PYpileRES(idx).ShearYYTop

                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileRES(idx).Result8 = point.PYpileRES(idx).ShearBottom * sinA + cosA * point.PYpileRES(idx).ShearYYBottom
                point.PYpileRES(idx).Result7 = point.PYpileRES(idx).ShearTop * sinA + cosA * point.PYpileRES(idx).ShearYYTop

                point.PYpileRES(idx).Result10 = point.PYpileRES(idx).SoilReactionX * sinA + cosA * (-point.PYpileRES(idx).SoilReactionY)
                point.PYpileRES(idx).Result11 = point.PYpileRES(idx).SoilReactionX * sinA + cosA * (-point.PYpileRES(idx).SoilReactionY)

            Next idx
        End Sub

        Public Sub updateGlobalStressesDyna(ByRef stepIndex As Integer, ByRef point As PileResultCopier.StressPoint)
            Dim cosA As Double, sinA As Double
            Dim idx As Integer

            For idx = 0 To point.PYpileResultLists(stepIndex).GetUpperBound(0)
                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileResultLists(stepIndex)(idx).Result2 = point.PYpileResultLists(stepIndex)(idx).MomentBottom * cosA - sinA * point.PYpileResultLists(stepIndex)(idx).MomentYYBottom
                point.PYpileResultLists(stepIndex)(idx).Result1 = point.PYpileResultLists(stepIndex)(idx).MTOP_XX * cosA - sinA * point.PYpileResultLists(stepIndex)(idx).MomentYYTop
                point.PYpileResultLists(stepIndex)(idx).Result6 = point.PYpileResultLists(stepIndex)(idx).MomentBottom * sinA + cosA * point.PYpileResultLists(stepIndex)(idx).MomentYYBottom
                point.PYpileResultLists(stepIndex)(idx).Result5 = point.PYpileResultLists(stepIndex)(idx).MTOP_XX * sinA + cosA * point.PYpileResultLists(stepIndex)(idx).MomentYYTop

                cosA = Math.Cos(-_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileResultLists(stepIndex)(idx).Result4 = point.PYpileResultLists(stepIndex)(idx).ShearBottom * cosA - sinA * point.PYpileResultLists(stepIndex)(idx).ShearYYBottom
                point.PYpileResultLists(stepIndex)(idx).Result3 = point.PYpileResultLists(stepIndex)(idx).ShearTop * cosA - sinA * point.PYpileResultLists(stepIndex)(idx).ShearYYTop

                cosA = Math.Cos(_rotationAngle / 360 * 2 * Math.PI)
                sinA = Math.Sin(-_rotationAngle / 360 * 2 * Math.PI)
                point.PYpileResultLists(stepIndex)(idx).Result8 = point.PYpileResultLists(stepIndex)(idx).ShearBottom * sinA + cosA * point.PYpileResultLists(stepIndex)(idx).ShearYYBottom
                point.PYpileResultLists(stepIndex)(idx).Result7 = point.PYpileResultLists(stepIndex)(idx).ShearTop * sinA + cosA * point.PYpileResultLists(stepIndex)(idx).ShearYYTop

                point.PYpileResultLists(stepIndex)(idx).Result10 = point.PYpileResultLists(stepIndex)(idx).SoilReactionX * sinA + cosA * (-point.PYpileResultLists(stepIndex)(idx).SoilReactionY)
                point.PYpileResultLists(stepIndex)(idx).Result11 = point.PYpileResultLists(stepIndex)(idx).SoilReactionX * sinA + cosA * (-point.PYpileResultLists(stepIndex)(idx).SoilReactionY)
            Next idx
        End Sub

        Public Sub InterpolateStresspointfromFEM(ByVal count As Integer, ByRef point As PileResultCopier.StressPoint, Optional ByRef offsetX As Double = 0, Optional ByRef offsetY As Double = 0, Optional ByRef offsetZ As Double = 0)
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


            startX = point.XCoord(0) + offsetX
            endX = point.XCoord(point.XCoord.GetUpperBound(0)) + offsetX
            startZ = point.ZCoord(0) + offsetZ
            endZ = point.ZCoord(point.ZCoord.GetUpperBound(0)) + offsetZ
            startY = point.YCoord(0) + offsetY
            endY = point.YCoord(point.YCoord.GetUpperBound(0)) + offsetY


            For idx As Integer = 0 To count - 1
                point.X3D(idx) = startX + (endX - startX) * idx / (count - 1)
                point.Z3D(idx) = startZ + (endZ - startZ) * idx / (count - 1)
                point.Y3D(idx) = startY + (endY - startY) * idx / (count - 1)

                Dim exact As Double, upper As Integer, lower As Integer
                Dim wLower As Double, wUpper As Double
                exact = idx / (count - 1) * point.XCoord.GetUpperBound(0)
                upper = Math.Ceiling(idx / (count - 1) * point.XCoord.GetUpperBound(0))
                lower = Math.Floor(idx / (count - 1) * point.XCoord.GetUpperBound(0))
                wLower = upper - exact
                wUpper = exact - lower
                If upper = lower Then wLower = 1
                point.PYpileRES3D(idx).DX = wUpper * point.PYpileRES(upper).DX + wLower * point.PYpileRES(lower).DX
                point.PYpileRES3D(idx).DY = wUpper * point.PYpileRES(upper).DY + wLower * point.PYpileRES(lower).DY
                point.PYpileRES3D(idx).DZ = wUpper * point.PYpileRES(upper).DZ + wLower * point.PYpileRES(lower).DZ
                point.PYpileRES3D(idx).MomentBottom = wUpper * point.PYpileRES(upper).MomentBottom + wLower * point.PYpileRES(lower).MomentBottom
                point.PYpileRES3D(idx).MTOP_XX = wUpper * point.PYpileRES(upper).MTOP_XX + wLower * point.PYpileRES(lower).MTOP_XX
                point.PYpileRES3D(idx).MomentYYBottom = wUpper * point.PYpileRES(upper).MomentYYBottom + wLower * point.PYpileRES(lower).MomentYYBottom
                point.PYpileRES3D(idx).MomentYYTop = wUpper * point.PYpileRES(upper).MomentYYTop + wLower * point.PYpileRES(lower).MomentYYTop
                point.PYpileRES3D(idx).ShearBottom = wUpper * point.PYpileRES(upper).ShearBottom + wLower * point.PYpileRES(lower).ShearBottom
                point.PYpileRES3D(idx).ShearTop = wUpper * point.PYpileRES(upper).ShearTop + wLower * point.PYpileRES(lower).ShearTop
                point.PYpileRES3D(idx).ShearYYBottom = wUpper * point.PYpileRES(upper).ShearYYBottom + wLower * point.PYpileRES(lower).ShearYYBottom
                point.PYpileRES3D(idx).ShearYYTop = wUpper * point.PYpileRES(upper).ShearYYTop + wLower * point.PYpileRES(lower).ShearYYTop
                point.PYpileRES3D(idx).Paxial = wUpper * point.PYpileRES(upper).Paxial + wLower * point.PYpileRES(lower).Paxial
                point.PYpileRES3D(idx).AxialLoad = wUpper * point.PYpileRES(upper).AxialLoad + wLower * point.PYpileRES(lower).AxialLoad

                point.Precision = Math.Max(point.Precision, Math.Abs(point.PYpileRES3D(idx).MTOP_XX))
                point.PrecisionY = Math.Max(point.PrecisionY, Math.Abs(point.PYpileRES3D(idx).MomentYYTop))
                point.Amplifier = Math.Max(point.Amplifier, Math.Abs(point.PYpileRES3D(idx).ShearTop))
                point.AmplifierY = Math.Max(point.AmplifierY, Math.Abs(point.PYpileRES3D(idx).ShearYYTop))
                point.Dxmax = Math.Max(point.Dxmax, Math.Abs(point.PYpileRES3D(idx).DX))
                point.Dymax = Math.Max(point.Dymax, Math.Abs(point.PYpileRES3D(idx).DY))
                point.Tolerance = Math.Max(point.Tolerance, point.PYpileRES3D(idx).DZ)
                point.ToleranceY = Math.Min(point.ToleranceY, point.PYpileRES3D(idx).DZ)
            Next
        End Sub

        Public Sub InterpolateStresspointforFEM(ByRef target As PileResultCopier.StressPoint, ByRef source As PileResultCopier.StressPoint, Optional ByRef offsetX As Double = 0, Optional ByRef offsetY As Double = 0, Optional ByRef offsetZ As Double = 0)

            Dim total As Double = target.XCoord.GetUpperBound(0) + 1

            For pos As Double = 0 To total - 1
                Dim exact As Double, upper As Integer, lower As Integer
                Dim wLower As Double, wUpper As Double
                exact = pos / (total - 1) * source.XCoord.GetUpperBound(0)
                upper = Math.Ceiling(pos / (total - 1) * source.XCoord.GetUpperBound(0))
                lower = Math.Floor(pos / (total - 1) * source.XCoord.GetUpperBound(0))
                wLower = upper - exact
                wUpper = exact - lower
                If upper = lower Then wLower = 1
                target.PYpileRES(CInt(pos)).MomentBottom = wUpper * source.PYpileRES(upper).MomentBottom + wLower * source.PYpileRES(lower).MomentBottom
                target.PYpileRES(CInt(pos)).MTOP_XX = wUpper * source.PYpileRES(upper).MTOP_XX + wLower * source.PYpileRES(lower).MTOP_XX
                target.PYpileRES(CInt(pos)).MomentYYBottom = wUpper * source.PYpileRES(upper).MomentYYBottom + wLower * source.PYpileRES(lower).MomentYYBottom
                target.PYpileRES(CInt(pos)).MomentYYTop = wUpper * source.PYpileRES(upper).MomentYYTop + wLower * source.PYpileRES(lower).MomentYYTop
                target.PYpileRES(CInt(pos)).ShearBottom = wUpper * source.PYpileRES(upper).ShearBottom + wLower * source.PYpileRES(lower).ShearBottom
                target.PYpileRES(CInt(pos)).ShearTop = wUpper * source.PYpileRES(upper).ShearTop + wLower * source.PYpileRES(lower).ShearTop
                target.PYpileRES(CInt(pos)).ShearYYBottom = wUpper * source.PYpileRES(upper).ShearYYBottom + wLower * source.PYpileRES(lower).ShearYYBottom
                target.PYpileRES(CInt(pos)).ShearYYTop = wUpper * source.PYpileRES(upper).ShearYYTop + wLower * source.PYpileRES(lower).ShearYYTop
                target.PYpileRES(CInt(pos)).Paxial = wUpper * source.PYpileRES(upper).Paxial + wLower * source.PYpileRES(lower).Paxial
                target.PYpileRES(CInt(pos)).AxialLoad = wUpper * source.PYpileRES(upper).AxialLoad + wLower * source.PYpileRES(lower).AxialLoad

                target.Precision = Math.Max(target.Precision, Math.Abs(target.PYpileRES(CInt(pos)).MTOP_XX))
                target.PrecisionY = Math.Max(target.PrecisionY, Math.Abs(target.PYpileRES(CInt(pos)).MomentYYTop))
                target.Amplifier = Math.Max(target.Amplifier, Math.Abs(target.PYpileRES(CInt(pos)).ShearTop))
                target.AmplifierY = Math.Max(target.AmplifierY, Math.Abs(target.PYpileRES(CInt(pos)).ShearYYTop))
            Next
        End Sub


    End Class

End Module
