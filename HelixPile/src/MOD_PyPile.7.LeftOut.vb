' Loads the text result files that an OpenSees lateral run leaves in tclSaveDir into a
' MOD_HelicalPileResults.StressPoint. It handles a single pile, with static, pushover and dynamic
' cases chosen by lateralinfo.AnalysisType, or one pile of a group named by index. Each file is
' awaited with ModMain.WaitFileToOpen and then ModMain.WaitIfFileExists before an OpenSeesOperator
' reader parses it, using the class fields theta, planAngle and PileNodes. Several paths then run
' updateGlobalStresses, delete the files unless ModMain.debugLateralAnalysis is set, call
' InterpolateStresspointfor3D and finally SetMaxMinStressPointVals, so the extremes come from the
' interpolated results. Dynamic steps go into stress.PYpileRESDyn, whose arrays must exist before
' the per-step readers run.
Imports System.Math

Partial Module MOD_PyPile
    Partial Public Class PyPile

        ''' <summary>
        ''' Single-pile reader keyed on lateralinfo.AnalysisType: 0 reads the static disp, stressPY
        ''' and stressPile files into stress, and 1 reads pushover output into PY. Any other value
        ''' reads nothing. Unlike analysisResultsSingle3D, it does not call updateGlobalStresses,
        ''' interpolate or take extremes.
        ''' </summary>
        Public Sub analysisResults(ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis
            If lateralinfo.AnalysisType = 0 Then
                ' STATIC ANALYZIS 
                ' read displacements
                DefaultLog.WriteMSG("j.1 Read displacements: " + tclSaveDir + "disp.txt")
                ' Each file read in this document is preceded by this pair of waits on the exact
                ' path the reader uses, with 0.1 and 1.5 as arguments unless noted.
                ModMain.WaitFileToOpen(tclSaveDir + "disp.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "disp.txt", 0.1, 1.5)
                ' stress is ByRef, so the reader's changes reach the caller whether StressPoint is
                ' a class or a structure.
                OpenSeesOperator.getDisplacements(tclSaveDir, stress, theta)

                ' read stresses in PY
                DefaultLog.WriteMSG("j.1 Read stresses: " + tclSaveDir + "stressPY.txt")
                ModMain.WaitFileToOpen(tclSaveDir + "stressPY.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPY.txt", 0.1, 1.5)

                OpenSeesOperator.getPYstress(tclSaveDir, stress, PileNodes)

                ' read stresses in piles
                DefaultLog.WriteMSG("j.1 Read pile stresses: " + tclSaveDir + "stressPile.txt")
                ModMain.WaitFileToOpen(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                OpenSeesOperator.getPileStress(tclSaveDir, stress)
                ' In debug mode the sub returns here and the three static files stay in
                ' tclSaveDir. The deletes below need every file to exist, since
                ' My.Computer.FileSystem.DeleteFile raises on a missing path.
                If debugLateralAnalysis = True Then
                    Exit Sub
                End If
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp.txt")

                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY.txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile.txt")

            ElseIf lateralinfo.AnalysisType = 1 Then
                ' PUSHOVER
                ' read results from push-over analysis ad update the stressPY
                DefaultLog.WriteMSG("j.1 Read Pushover results: " + tclSaveDir + "PushOver.out")
                ' Pushover waits on PushOverOut.out and then only on the last numbered pile file,
                ' stressPile{PY.Length}.txt, with 2.5 as the third argument. The lower-numbered
                ' pile files are not awaited before reading.
                ModMain.WaitFileToOpen(tclSaveDir + "PushOverOut.out", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "PushOverOut.out", 0.1, 1.5)
                ' read stresses in piles
                DefaultLog.WriteMSG("j.1 Read pile stresses: " + tclSaveDir + "stressPile.txt")
                ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + PY.Length.ToString + ".txt", 0.1, 2.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + PY.Length.ToString + ".txt", 0.1, 2.5)
                ' getPushoverFY fills PY. The last argument is fixed at 0 here, in the slot where
                ' analysisResultsSingle3D passes its pushdir.
                OpenSeesOperator.getPushoverFY(tclSaveDir, PY, 0)
                If debugLateralAnalysis = False Then
                    Dim i As Integer
                    ' Pile files are numbered from 1 to PY.Length. With three PY entries,
                    ' stressPile1.txt, stressPile2.txt and stressPile3.txt are deleted, and the
                    ' last of these is the one awaited above.
                    For i = 1 To PY.Length
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + i.ToString + ".txt")
                    Next

                    My.Computer.FileSystem.DeleteFile(tclSaveDir + "PushoverOut.out")
                End If
            End If
        End Sub

        ''' <summary>
        ''' 3D single-pile reader. AnalysisType 0 reads the static files and then runs global
        ''' stresses, interpolation and extremes, and 1 reads pushover output in direction pushdir.
        ''' Type 2 does what type 0 does and then reads DYN_N numbered step files into
        ''' stress.PYpileRESDyn. Any other type leaves stress and PY untouched.
        ''' </summary>
        Public Sub analysisResultsSingle3D(ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult, Optional pushdir As Integer = 0)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis
            If lateralinfo.AnalysisType = 0 Then

                ' STATIC ANALYZIS 
                ' read displacements
                ModMain.WaitFileToOpen(tclSaveDir + "disp.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "disp.txt", 0.1, 1.5)
                OpenSeesOperator.getDisplacements3dsingle(tclSaveDir, stress, theta)

                ' read stresses in PY
                ModMain.WaitFileToOpen(tclSaveDir + "stressPY.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPY.txt", 0.1, 1.5)

                OpenSeesOperator.getPYstress3dsingle(tclSaveDir, stress, PileNodes)

                ' read stresses in piles
                ModMain.WaitFileToOpen(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                OpenSeesOperator.getPileStress3dsingle(tclSaveDir, stress)
                ' Runs after all three readers, so it sees displacements, p-y and element results
                ' together. It comes before the deletes and the interpolation.
                updateGlobalStresses(stress)

                If debugLateralAnalysis = False Then
                    ' Each delete here is guarded by FileExists, so a file that is already gone
                    ' does not raise from DeleteFile.
                    If My.Computer.FileSystem.FileExists(tclSaveDir + "disp.txt") = True Then
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp.txt")
                    End If

                    If My.Computer.FileSystem.FileExists(tclSaveDir + "stressPY.txt") = True Then
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY.txt")
                    End If
                    If My.Computer.FileSystem.FileExists(tclSaveDir + "stressPile.txt") = True Then
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile.txt")
                    End If
                End If

                ' Called with 40 and the point 0, 0, 0 in every call in this document except
                ' analysisResultsPilegroupLORNETIA, which passes its x, y, z.
                InterpolateStresspointfor3D(40, stress, 0, 0, 0)

                ' Taken after interpolation, so the extremes include whatever
                ' InterpolateStresspointfor3D wrote into PYpileRES.
                SetMaxMinStressPointVals(stress)

            ElseIf lateralinfo.AnalysisType = 1 Then
                ' PUSHOVER
                ' read results from push-over analysis ad update the stressPY
                DefaultLog.WriteMSG("j.1 Read Pushover results: " + tclSaveDir + "PushOver.out")
                ModMain.WaitFileToOpen(tclSaveDir + "PushOverOut.out", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "PushOverOut.out", 0.1, 1.5)

                ' read stresses in piles
                DefaultLog.WriteMSG("j.1 Read pile stresses: " + tclSaveDir + "stressPile.txt")
                ' As in analysisResults, only the highest-numbered pile file is awaited, with 2.5
                ' as the third argument.
                ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + PY.Length.ToString + ".txt", 0.1, 2.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + PY.Length.ToString + ".txt", 0.1, 2.5)
                OpenSeesOperator.getPushoverFY(tclSaveDir, PY, pushdir)
                ' In debug mode every pushover file is kept. Otherwise stressPile1 to
                ' stressPile{PY.Length} and PushoverOut.out are removed without existence checks,
                ' so each one must be present.
                If debugLateralAnalysis = True Then
                    Exit Sub
                End If
                Dim i As Integer
                For i = 1 To PY.Length
                    My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + i.ToString + ".txt")
                Next
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "PushoverOut.out")
            ElseIf lateralinfo.AnalysisType = 2 Then
                ' DYNAMIC ANALYZIS 
                ' read displacements
                ModMain.WaitFileToOpen(tclSaveDir + "disp.txt", 0.1, 1.5)
                ' The dynamic case first reads the same unnumbered disp, stressPY and stressPile
                ' files as the static case into stress.PYpileRES, before any step files.
                ModMain.WaitIfFileExists(tclSaveDir + "disp.txt", 0.1, 1.5)
                OpenSeesOperator.getDisplacements3dsingle(tclSaveDir, stress, theta)

                ' read stresses in PY
                ModMain.WaitFileToOpen(tclSaveDir + "stressPY.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPY.txt", 0.1, 1.5)

                OpenSeesOperator.getPYstress3dsingle(tclSaveDir, stress, PileNodes)

                ' read stresses in piles
                ModMain.WaitFileToOpen(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                ModMain.WaitIfFileExists(tclSaveDir + "stressPile.txt", 0.1, 1.5)
                OpenSeesOperator.getPileStress3dsingle(tclSaveDir, stress)
                updateGlobalStresses(stress)

                ' Unlike in the static branch, these deletes are not guarded by FileExists, so all
                ' three files must still exist.
                If debugLateralAnalysis = False Then
                    My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp.txt")

                    My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY.txt")
                    My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile.txt")
                End If
                InterpolateStresspointfor3D(40, stress, 0, 0, 0)

                ' Runs once, before the step loop, so only the PYpileRES entries as they stand
                ' here enter the extremes, not the per-step arrays.
                SetMaxMinStressPointVals(stress)

                ' A fresh list replaces any steps from an earlier call, so step ti always sits at
                ' list position ti.
                stress.PYpileRESDyn = New List(Of MOD_HelicalPileResults.PYpileResult())
                Dim ti As Integer
                For ti = 0 To lateralinfo.DYN_N - 1
                    ' VB sizes the array by its upper bound, so each step gets as many entries as
                    ' PYpileRES: an upper bound of 40 gives 41 entries. ReadPileStressDyna needs
                    ' this, because each file row also writes the next entry. Every step receives
                    ' its own array.
                    Dim ARRAY((stress.PYpileRES.GetUpperBound(0))) As MOD_HelicalPileResults.PYpileResult
                    stress.PYpileRESDyn.Add(ARRAY)
                Next
                ' All DYN_N arrays exist before this loop starts, because the step readers index
                ' stress.PYpileRESDyn(ti) directly. With DYN_N of 0, neither loop runs.
                For ti = 0 To lateralinfo.DYN_N - 1
                    ModMain.WaitFileToOpen(tclSaveDir + "disp" + ti.ToString + ".txt", 0.1, 1.5)
                    ModMain.WaitIfFileExists(tclSaveDir + "disp" + ti.ToString + ".txt", 0.1, 1.5)
                    ' Step files are numbered by ti from 0, so step 2 reads disp2.txt,
                    ' stressPY2.txt and stressPile2.txt.
                    OpenSeesOperator.getDisplacements3dsingleDyna(tclSaveDir, ti, stress, theta)

                    ' read stresses in PY
                    ModMain.WaitFileToOpen(tclSaveDir + "stressPY" + ti.ToString + ".txt", 0.1, 1.5)
                    ModMain.WaitIfFileExists(tclSaveDir + "stressPY" + ti.ToString + ".txt", 0.1, 1.5)

                    OpenSeesOperator.getPYstress3dsingleDyna(tclSaveDir, ti, stress, PileNodes)

                    ' read stresses in piles
                    ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + ti.ToString + ".txt", 0.1, 1.5)
                    ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + ti.ToString + ".txt", 0.1, 1.5)
                    ' The pile-element step reader is the private method of this class, not an
                    ' OpenSeesOperator method. It reads stressPile{ti}.txt under url into
                    ' stress.PYpileRESDyn(ti).
                    getPileStress3dsingledyna(tclSaveDir, ti, stress)
                    ' Called once per step, right after that step's three files are read, with ti
                    ' selecting the step.
                    updateGlobalStressesDyna(ti, stress)

                    ' Step files are deleted inside the loop, one step at a time, right after they
                    ' are consumed.
                    If debugLateralAnalysis = False Then
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp" + ti.ToString + ".txt")

                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY" + ti.ToString + ".txt")
                        My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + ti.ToString + ".txt")
                    End If

                Next

            End If

        End Sub
        ''' <summary>
        ''' Static reader for one pile of a group. Every file name carries index, so pile "3" reads
        ''' disp3.txt, stressPY3.txt and stressPile3.txt. It then follows the single 3D static
        ''' sequence: global stresses, deletes unless debugging, interpolation at 0, 0, 0 and
        ''' extremes.
        ''' </summary>
        Public Sub analysisResultsPilegroup(ByRef index As String, ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis

            ' read displacements
            ModMain.WaitFileToOpen(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            ' Unlike the single-pile displacement reader, the group reader also takes planAngle
            ' along with theta.
            OpenSeesOperator.getDisplacementsPilegroup(index, tclSaveDir, stress, theta, planAngle)

            ' read stresses in PY
            ModMain.WaitFileToOpen(tclSaveDir + "stressPY" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPY" + index + ".txt", 0.1, 1.5)

            OpenSeesOperator.getPYstressPilegroup(index, tclSaveDir, stress, PileNodes)

            ' read stresses in piles
            ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getPileStressPilegroup(index, tclSaveDir, stress)

            updateGlobalStresses(stress)


            If debugLateralAnalysis = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp" + index + ".txt")

                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY" + index + ".txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + index + ".txt")
            End If
            Call InterpolateStresspointfor3D(40, stress, 0, 0, 0)

            SetMaxMinStressPointVals(stress)


        End Sub

        ''' <summary>
        ''' Reads only the displacements of one eigenmode for group pile index, so mode 2 of pile
        ''' "4" reads eigen2pile4.txt. The file is not deleted and no interpolation or extremes
        ''' follow, so the caller sees only what getDisplacementsPilegroupEigen writes.
        ''' </summary>
        Public Sub analysisResultsPilegroupEigen(ByRef index As String, ByRef eigenmode As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis

            ' read displacements
            ModMain.WaitFileToOpen(tclSaveDir + "eigen" + eigenmode.ToString + "pile" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "eigen" + eigenmode.ToString + "pile" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getDisplacementsPilegroupEigen(index, eigenmode, tclSaveDir, stress, theta, planAngle)

        End Sub

        ''' <summary>
        ''' Reads one dynamic step t of group pile index, so pile "1" at step 7 reads disp1dyn7.txt,
        ''' stressPY1dyn7.txt and stressPile1dyn7.txt. stress.PYpileRESDyn must already hold an
        ''' array at position t, because getPileStressGroupdyna writes into it and the List indexer
        ''' raises otherwise.
        ''' </summary>
        Public Sub analysisResultsPilegroupdyna(ByRef index As String, ByRef t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis

            ' read displacements
            ModMain.WaitFileToOpen(tclSaveDir + "disp" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "disp" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)
            OpenSeesOperator.getDisplacementsgroupDyna(tclSaveDir, index, t, stress, theta)

            ' read stresses in PY
            ModMain.WaitFileToOpen(tclSaveDir + "stressPY" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPY" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)

            OpenSeesOperator.getPYstressGroupDyna(tclSaveDir, index, t, stress, PileNodes)

            ' read stresses in piles
            ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + index + "dyn" + t.ToString + ".txt", 0.1, 1.5)
            getPileStressGroupdyna(tclSaveDir, index, t, stress)

            ' No interpolation or extremes run for a step, matching the step loop in
            ' analysisResultsSingle3D.
            updateGlobalStressesDyna(t, stress)


            If debugLateralAnalysis = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp" + index + "dyn" + t.ToString + ".txt")

                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY" + index + "dyn" + t.ToString + ".txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + index + "dyn" + t.ToString + ".txt")
            End If
        End Sub
        ''' <summary>
        ''' Same as analysisResultsPilegroup, except that the interpolation point is x, y, z. The
        ''' three coordinates are only passed on to InterpolateStresspointfor3D.
        ''' </summary>
        Public Sub analysisResultsPilegroupLORNETIA(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef index As String, ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis

            ' read displacements
            ModMain.WaitFileToOpen(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getDisplacementsPilegroup(index, tclSaveDir, stress, theta, planAngle)

            ' read stresses in PY
            ModMain.WaitFileToOpen(tclSaveDir + "stressPY" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPY" + index + ".txt", 0.1, 1.5)

            OpenSeesOperator.getPYstressPilegroup(index, tclSaveDir, stress, PileNodes)

            ' read stresses in piles
            ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getPileStressPilegroup(index, tclSaveDir, stress)

            updateGlobalStresses(stress)


            If debugLateralAnalysis = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp" + index + ".txt")

                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPY" + index + ".txt")
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + index + ".txt")
            End If
            Call InterpolateStresspointfor3D(40, stress, x, y, z)

            SetMaxMinStressPointVals(stress)


        End Sub


        ''' <summary>
        ''' Reads displacements and element results into stressFEM, without reading any stressPY
        ''' file. The nodal displacements and rotations are then interpolated by depth onto the
        ''' nodes of stress.
        ''' </summary>
        Public Sub analysisResultsPilegroupFEM(ByRef index As String, ByRef stressFEM As MOD_HelicalPileResults.StressPoint, ByRef stress As MOD_HelicalPileResults.StressPoint, tclSaveDir As String, ByRef PY() As MOD_HelicalPileResults.LateralPilePushOverResult)

            Dim debugLateralAnalysis As Boolean = ModMain.debugLateralAnalysis

            ' read displacements
            ModMain.WaitFileToOpen(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "disp" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getDisplacementsPilegroup(index, tclSaveDir, stressFEM, theta, planAngle)

            ' read stresses in piles
            ModMain.WaitFileToOpen(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclSaveDir + "stressPile" + index + ".txt", 0.1, 1.5)
            OpenSeesOperator.getPileStressPilegroup(index, tclSaveDir, stressFEM)

            ' For every node ni of stress, each FEM segment from nj to nj + 1 is tested. A node
            ' that lies in no segment keeps whatever DX to RZ it held before.
            For ni = 0 To stress.PYpileRES.GetUpperBound(0)
                For nj = 0 To stressFEM.PYpileRES.GetUpperBound(0) - 1
                    ' The test expects FEM Z to fall as the index rises, with Z(nj + 1) <= Z <=
                    ' Z(nj), compared after rounding to 4 decimals. A node exactly on an inner FEM
                    ' node matches two segments. The later segment overwrites with fraction 0
                    ' instead of 1, which gives the same node value.
                    If Round(stressFEM.Z(nj + 1), 4) <= Round(stress.Z(ni), 4) And Round(stressFEM.Z(nj), 4) >= Round(stress.Z(ni), 4) Then
                        ' Linear interpolation uses the fraction (Z - Z(nj)) / (Z(nj + 1) -
                        ' Z(nj)). For FEM Z of -1.0 and -2.0 with DX of 0.010 and 0.006, a node at
                        ' Z = -1.25 gives fraction 0.25 and DX = 0.010 + 0.25 * (0.006 - 0.010) =
                        ' 0.009. The same fraction serves all six components.
                        stress.PYpileRES(ni).DX = stressFEM.PYpileRES(nj).DX + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).DX - stressFEM.PYpileRES(nj).DX)
                        stress.PYpileRES(ni).DY = stressFEM.PYpileRES(nj).DY + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).DY - stressFEM.PYpileRES(nj).DY)
                        stress.PYpileRES(ni).DZ = stressFEM.PYpileRES(nj).DZ + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).DZ - stressFEM.PYpileRES(nj).DZ)
                        stress.PYpileRES(ni).RX = stressFEM.PYpileRES(nj).RX + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).RX - stressFEM.PYpileRES(nj).RX)
                        stress.PYpileRES(ni).RY = stressFEM.PYpileRES(nj).RY + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).RY - stressFEM.PYpileRES(nj).RY)
                        stress.PYpileRES(ni).RZ = stressFEM.PYpileRES(nj).RZ + (stress.Z(ni) - stressFEM.Z(nj)) / (stressFEM.Z(nj + 1) - stressFEM.Z(nj)) * (stressFEM.PYpileRES(nj + 1).RZ - stressFEM.PYpileRES(nj).RZ)
                    End If
                Next
            Next
            ' Receives both point sets after the displacement transfer. updateGlobalStresses then
            ' runs on stress, not on stressFEM.
            InterpolateStresspointforFEM(stress, stressFEM, 0, 0, 0)

            updateGlobalStresses(stress)


            ' Only the two files read in this path are deleted.
            If debugLateralAnalysis = False Then
                My.Computer.FileSystem.DeleteFile(tclSaveDir + "disp" + index + ".txt")

                My.Computer.FileSystem.DeleteFile(tclSaveDir + "stressPile" + index + ".txt")
            End If
            Call InterpolateStresspointfor3D(40, stress, 0, 0, 0)

            SetMaxMinStressPointVals(stress)
        End Sub

        Public Sub loadStressFromFEM(ByRef stressFEM As MOD_HelicalPileResults.StressPoint, ByRef stress As MOD_HelicalPileResults.StressPoint)
        End Sub

        ''' <summary>
        ''' Only raises the stored extremes and never resets them, so whatever the fields already
        ''' hold is part of the result. Repeated calls on the same stress build an envelope.
        ''' Moments, shears and lateral displacements are compared by magnitude, while DZ keeps its
        ''' sign with a separate maximum and minimum. Only the MTOP and VTOP values enter the moment
        ''' and shear extremes.
        ''' </summary>
        ' The pile element forces of dynamic step t, as OpenSees writes them for a single pile
        ' (stressPile{t}.txt) or for pile index of a group (stressPile{index}dyn{t}.txt), read
        ' into the step's results the way the static stressPile file is read.
        Private Sub getPileStress3dsingledyna(ByVal url As String, ByVal t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint)
            ' t is appended with & as decimal text, so step 3 reads stressPile3.txt under url,
            ' after a slash.
            ReadPileStressDyna(url & "/stressPile" & t & ".txt", stress.PYpileRESDyn(t))
        End Sub
        ''' <summary>
        ''' For pile "2" at step 5 the file is stressPile2dyn5.txt, and the array filled is the one
        ''' at position t of stress.PYpileRESDyn.
        ''' </summary>
        Private Sub getPileStressGroupdyna(ByVal url As String, ByVal index As String, ByVal t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint)
            ReadPileStressDyna(url & "/stressPile" & index & "dyn" & t & ".txt", stress.PYpileRESDyn(t))
        End Sub
        ' Columns 0 to 5 are end i and 6 to 11 end j of element i, so each row also writes entry
        ' i + 1.
        Private Sub ReadPileStressDyna(ByVal filename As String, ByRef res() As MOD_HelicalPileResults.PYpileResult)
            ' A missing file leaves res unchanged without raising.
            If Not My.Computer.FileSystem.FileExists(filename) Then Exit Sub
            Using sr As New IO.StreamReader(filename)
                Dim i As Integer = 0
                Do While sr.EndOfStream = False
                    ' Splitting on a single space with empty entries removed already absorbs
                    ' longer runs of spaces, so the columns are just the non-blank tokens in
                    ' order.
                    Dim stringa As String() = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                    res(i).Paxial = stringa(0)
                    ' The end j axial force is negated but stays on entry i as PaxialBot, unlike
                    ' the end j moments and shears, which move to entry i + 1. Axial values are
                    ' not rounded, while moments and shears are rounded to 8 decimals.
                    res(i).PaxialBot = -stringa(6)
                    res(i).MBOT_XX = Math.Round(CDbl(stringa(5)), 8)
                    ' End j values are negated and written into the next entry's top fields, so a
                    ' file of n rows needs res to have at least n + 1 entries. For example, 40
                    ' rows set the bottom values of entries 0 to 39 and the top values of entries
                    ' 1 to 40. From this file, entry 0 gets no top values and entry n gets no
                    ' bottom values.
                    res(i + 1).MTOP_XX = Math.Round(-CDbl(stringa(11)), 8)
                    res(i).MBOT_YY = Math.Round(CDbl(stringa(4)), 8)
                    res(i + 1).MTOP_YY = Math.Round(-CDbl(stringa(10)), 8)
                    res(i).VBOT_XX = Math.Round(CDbl(stringa(1)), 8)
                    res(i + 1).VTOP_XX = Math.Round(-CDbl(stringa(7)), 8)
                    res(i).VBOT_YY = Math.Round(CDbl(stringa(2)), 8)
                    res(i + 1).VTOP_YY = Math.Round(-CDbl(stringa(8)), 8)
                    i += 1
                Loop
            End Using
        End Sub

        Public Sub SetMaxMinStressPointVals(ByRef stress As MOD_HelicalPileResults.StressPoint)
            ' Scans every entry of PYpileRES, including index 0. The per-step arrays in
            ' PYpileRESDyn are not scanned.
            For ii = 0 To stress.PYpileRES.GetUpperBound(0)

                stress.Mxmax = Max(stress.Mxmax, Abs(stress.PYpileRES(ii).MTOP_XX))
                stress.Mymax = Max(stress.Mymax, Abs(stress.PYpileRES(ii).MTOP_YY))

                stress.Vxmax = Max(stress.Vxmax, Abs(stress.PYpileRES(ii).VTOP_XX))
                stress.Vymax = Max(stress.Vymax, Abs(stress.PYpileRES(ii).VTOP_YY))

                stress.Dxmax = Max(stress.Dxmax, Abs(stress.PYpileRES(ii).DX))
                stress.Dymax = Max(stress.Dymax, Abs(stress.PYpileRES(ii).DY))

                ' With the fields starting at zero, DZ values of -0.002 and -0.005 leave DzMax at
                ' 0 and DzMin at -0.005, because DZ is compared with its sign.
                stress.DzMax = Max(stress.DzMax, stress.PYpileRES(ii).DZ)
                stress.DzMin = Min(stress.DzMin, stress.PYpileRES(ii).DZ)

            Next
        End Sub
    End Class

End Module
