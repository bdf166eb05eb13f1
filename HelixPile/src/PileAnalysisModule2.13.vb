Imports GMap.NET
Imports netDxf
Imports netDxf.Blocks
Imports CBIOS4NET
Imports netDxf.Tables
Imports System.Math
Imports ETABSv1
Imports ClipperLib
Imports DeepEx2
Imports Clipper2Lib

Partial Module PileAnalysisModule2

    Partial Public Class PileModel

        ''' <summary>
        ''' Waits for the result files of a run named analysisname, parses them into ppp or Dyn_FY,
        ''' and deletes them unless ShowHints is set. AnalysisType selects which set of files is
        ''' awaited and which readers run.
        ''' </summary>
        Public Sub analysisResults(ByRef ppp As MOD_HelicalPileResults.StressPoint, analysisname As String, ByRef Dyn_FY() As MOD_HelicalPileResults.LateralPilePushOverResult)
            Dim AddFile As String
            Dim pwd10 As Single
            Dim pwd40 As Single

            ' Each result file goes through two waits, WaitFileToOpen and then WaitIfFileExists,
            ' before its reader runs. The pwd10 and pwd40 reassignments only swap labels. Both
            ' helpers get GetFloat(26) first and GetFloat(30) second.
            If Me.PrimaryResults.AnalysisType = 0 Then
                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".$de to be completed before extraction of results.")
                pwd40 = BinaryResources.GetFloat(26)
                pwd10 = BinaryResources.GetFloat(30)
                UnitConversions.WaitFileToOpen(analysisname & ".$de", pwd40, pwd10)
                AddFile = analysisname & ".$de"
                pwd10 = BinaryResources.GetFloat(26)
                pwd40 = BinaryResources.GetFloat(30)
                UnitConversions.WaitIfFileExists(AddFile, pwd10, pwd40)
                ' Displacements are read first, then p-y results, then pile stresses. Each read
                ' starts only after its own file has passed both waits.
                AnalysisFileIO.getDisplacements(analysisname, ppp, theta)

                'py results
                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".FHP to be completed before extraction of results.")
                pwd40 = BinaryResources.GetFloat(26)
                pwd10 = BinaryResources.GetFloat(30)
                UnitConversions.WaitFileToOpen(analysisname & ".FHP", pwd40, pwd10)
                AddFile = analysisname & ".FHP"
                pwd10 = BinaryResources.GetFloat(26)
                pwd40 = BinaryResources.GetFloat(30)
                UnitConversions.WaitIfFileExists(AddFile, pwd10, pwd40)
                ' Nodes is passed so the p-y reader can attach its results to this model's nodes.
                AnalysisFileIO.getPYstress(analysisname, ppp, Nodes)

                'pile results
                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".SOI to be completed before extraction of results.")
                pwd40 = BinaryResources.GetFloat(26)
                pwd10 = BinaryResources.GetFloat(30)
                UnitConversions.WaitFileToOpen(analysisname & ".SOI", pwd40, pwd10)
                AddFile = analysisname & ".SOI"
                pwd10 = BinaryResources.GetFloat(26)
                pwd40 = BinaryResources.GetFloat(30)
                UnitConversions.WaitIfFileExists(AddFile, pwd10, pwd40)

                AnalysisFileIO.getPileStress(analysisname, ppp)
                ' Deletion happens only after all three files have been read.
                ' My.Computer.FileSystem.DeleteFile throws if a file is absent.
                If ShowHints = False Then
                    My.Computer.FileSystem.DeleteFile(analysisname & ".$de")
                    My.Computer.FileSystem.DeleteFile(analysisname & ".FHP")
                    My.Computer.FileSystem.DeleteFile(analysisname & ".SOI")
                End If

            ElseIf Me.PrimaryResults.AnalysisType = BinaryResources.GetInt(0) Then

                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".dt to be completed before extraction of results.")
                pwd40 = BinaryResources.GetFloat(26)
                pwd10 = BinaryResources.GetFloat(30)
                UnitConversions.WaitFileToOpen(analysisname & ".$dt", pwd40, pwd10)
                AddFile = analysisname & ".$dt"
                pwd10 = BinaryResources.GetFloat(26)
                pwd40 = BinaryResources.GetFloat(30)
                UnitConversions.WaitIfFileExists(AddFile, pwd10, pwd40)

                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".SOI to be completed before extraction of results.")

                ' Only the last step's file is awaited, named from Dyn_FY.Length. Example:
                ' analysisname "run" with 5 entries waits on "run_5.$si".
                AddFile = analysisname & "_" & CStr(Dyn_FY.Length) & ".$si"
                pwd40 = BinaryResources.GetFloat(58)
                pwd10 = BinaryResources.GetFloat(26)
                ' This wait passes GetFloat(58) as its second timing value instead of
                ' GetFloat(30).
                UnitConversions.WaitFileToOpen(AddFile, pwd10, pwd40)
                AddFile = analysisname & "_" & CStr(Dyn_FY.Length) & ".$si"
                pwd10 = BinaryResources.GetFloat(26)
                pwd40 = BinaryResources.GetFloat(58)
                UnitConversions.WaitIfFileExists(AddFile, pwd10, pwd40)

                ' getPushoverFY fills Dyn_FY in place, with its step argument fixed at GetInt(1).
                AnalysisFileIO.getPushoverFY(analysisname, Dyn_FY, BinaryResources.GetInt(1))

                If ShowHints = False Then
                    ' The loop deletes the per-step files named with i up to Dyn_FY.Length, then
                    ' the ".FA" file.
                    For i As Integer = BinaryResources.GetInt(0) To Dyn_FY.Length Step BinaryResources.GetInt(0)
                        My.Computer.FileSystem.DeleteFile(analysisname & "_" & CStr(i) & ".$si")
                    Next
                    My.Computer.FileSystem.DeleteFile(analysisname & ".FA")
                End If
            End If


        End Sub

        ''' <summary>
        ''' The single-pile 3D version reads ".ssd", ".$p4" and ".$si" files. It adds global-stress
        ''' updating, interpolation and extreme values. A third AnalysisType also reads one file set
        ''' per dynamic step. The return value is always GetInt(1).
        ''' </summary>
        Public Function analysisResultsSingle3D(ByRef ppp As MOD_HelicalPileResults.StressPoint, analysisname As String, ByRef Dyn_FY() As MOD_HelicalPileResults.LateralPilePushOverResult, Optional ByVal istep As Integer = 0) As Integer
            Dim AddFile As String
            ' Each static file is waited on twice, just as in analysisResults, and then passed to
            ' its 3D reader.
            If Me.PrimaryResults.AnalysisType = 0 Then

                'go displacements
                UnitConversions.WaitFileToOpen(analysisname & ".ssd", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".ssd"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getDisplacements3dsingle(analysisname, ppp, theta)

                'get py
                UnitConversions.WaitFileToOpen(analysisname & ".$p4", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".$p4"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getPYstress3dsingle(analysisname, ppp, Nodes)

                'get pile
                UnitConversions.WaitFileToOpen(analysisname & ".$si", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".$si"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getPileStress3dsingle(analysisname, ppp)

                ' Global stresses are updated only after displacements, p-y and pile stresses are
                ' all in ppp.
                updateGlobalStresses(ppp)

                If ShowHints = False Then
                    ' This branch checks each file's existence before deleting it, so a missing
                    ' file is skipped instead of raising.
                    If My.Computer.FileSystem.FileExists(analysisname & ".ssd") Then My.Computer.FileSystem.DeleteFile(analysisname & ".ssd")
                    If My.Computer.FileSystem.FileExists(analysisname & ".$p4") Then My.Computer.FileSystem.DeleteFile(analysisname & ".$p4")
                    If My.Computer.FileSystem.FileExists(analysisname & ".$si") Then My.Computer.FileSystem.DeleteFile(analysisname & ".$si")
                End If

                ' SetMaxMinStressPointVals runs after interpolation, so it works on ppp as
                ' interpolated.
                InterpolateStresspointfor3D(BinaryResources.GetInt(37), ppp, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                SetMaxMinStressPointVals(ppp)

            ElseIf Me.PrimaryResults.AnalysisType = BinaryResources.GetInt(0) Then
                ' The log text names ".dt", while the file awaited is "$dt".
                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".dt to be completed before extraction of results.")

                UnitConversions.WaitFileToOpen(analysisname & ".$dt", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".$dt"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

                FileUtilities.DefaultLog.WriteMSG("Waiting for analysis results " & analysisname & ".$si to be completed before extraction of results.")

                UnitConversions.WaitFileToOpen(analysisname & "_" & CStr(Dyn_FY.Length) & ".$si", BinaryResources.GetFloat(26), BinaryResources.GetFloat(58))
                AddFile = analysisname & "_" & CStr(Dyn_FY.Length) & ".$si"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(58))

                ' istep is passed on to getPushoverFY, whereas analysisResults always passes
                ' GetInt(1).
                AnalysisFileIO.getPushoverFY(analysisname, Dyn_FY, istep)

                If ShowHints = False Then
                    For i As Integer = BinaryResources.GetInt(0) To Dyn_FY.Length Step BinaryResources.GetInt(0)
                        My.Computer.FileSystem.DeleteFile(analysisname & "_" & CStr(i) & ".$si")
                    Next
                    ' This branch removes a ".pa" file, where analysisResults removes ".FA".
                    My.Computer.FileSystem.DeleteFile(analysisname & ".pa")
                End If
            ElseIf Me.PrimaryResults.AnalysisType = BinaryResources.GetInt(3) Then
                'go displacements
                UnitConversions.WaitFileToOpen(analysisname & ".ssd", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                ' This branch first does the same static read, update, interpolation and extremes
                ' as the first branch. It then reads one set of files per dynamic step.
                AddFile = analysisname & ".ssd"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getDisplacements3dsingle(analysisname, ppp, theta)

                'get py
                UnitConversions.WaitFileToOpen(analysisname & ".$p4", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".$p4"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getPYstress3dsingle(analysisname, ppp, Nodes)

                'get pile
                UnitConversions.WaitFileToOpen(analysisname & ".$si", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AddFile = analysisname & ".$si"
                UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                AnalysisFileIO.getPileStress3dsingle(analysisname, ppp)

                updateGlobalStresses(ppp)

                If ShowHints = False Then
                    ' This branch deletes without an existence check, so a missing file raises an
                    ' exception here.
                    My.Computer.FileSystem.DeleteFile(analysisname & ".ssd")
                    My.Computer.FileSystem.DeleteFile(analysisname & ".$p4")
                    My.Computer.FileSystem.DeleteFile(analysisname & ".$si")
                End If

                InterpolateStresspointfor3D(BinaryResources.GetInt(37), ppp, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                SetMaxMinStressPointVals(ppp)

                'dynamic

                ppp.PYpileRESDyn = New List(Of MOD_HelicalPileResults.PYpileResult())

                ' PYpileRESDyn is replaced on every call, then holds one empty PYpileResult array
                ' per dynamic step. Each array's length comes from an upper bound of
                ' ppp.PYpileRES. The per-step readers below fill these arrays, indexed by step.
                For i As Integer = BinaryResources.GetInt(1) To Me.PrimaryResults.DYN_N - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim PYpileRES(ppp.PYpileRES.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1) As MOD_HelicalPileResults.PYpileResult
                    ppp.PYpileRESDyn.Add(PYpileRES)
                Next

                'displacements

                For i As Integer = BinaryResources.GetInt(1) To Me.PrimaryResults.DYN_N - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' Each step has its own file names. Example: analysisname "run" and step 2
                    ' give "runD_2.ssd", "runD_2.$p4" and "run_2.$si".
                    UnitConversions.WaitFileToOpen(analysisname & "D_" & CStr(i) & ".ssd", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                    AddFile = analysisname & "D_" & CStr(i) & ".ssd"
                    UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

                    ' The step number i is passed so each reader fills that step's slot.
                    AnalysisFileIO.getDisplacements3dsingleDyna(analysisname, i, ppp, theta)

                    UnitConversions.WaitFileToOpen(analysisname & "D_" & CStr(i) & ".$p4", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                    AddFile = analysisname & "D_" & CStr(i) & ".$p4"
                    UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

                    AnalysisFileIO.getPYstress3dsingleDyna(analysisname, i, ppp, Nodes)

                    UnitConversions.WaitFileToOpen(analysisname & "_" & CStr(i) & ".$si", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
                    AddFile = analysisname & "_" & CStr(i) & ".$si"
                    UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

                    ' The pile stresses for step i are read, and then the global stresses for the
                    ' same step are updated.
                    getPileStress3dsingledyna(analysisname, i, ppp)
                    updateGlobalStressesDyna(i, ppp)

                    ' Each step's files are deleted inside the loop, right after that step is
                    ' read.
                    If ShowHints = False Then
                        My.Computer.FileSystem.DeleteFile(analysisname & "D_" & CStr(i) & ".ssd")
                        My.Computer.FileSystem.DeleteFile(analysisname & "D_" & CStr(i) & ".$p4")
                        My.Computer.FileSystem.DeleteFile(analysisname & "_" & CStr(i) & ".$si")
                    End If
                Next

            End If

            Return BinaryResources.GetInt(1)
        End Function

        ''' <summary>
        ''' Reads one pile group's displacement, p-y and pile-stress files, named from analysisname
        ''' and pilegroupName. Example: "run" and "G1" give "runD_G1.ssd", "runD_G1.$p4" and
        ''' "run_G1.$si". It then updates global stresses, deletes the files unless ShowHints is
        ''' set, interpolates and sets extremes.
        ''' </summary>
        Public Sub analysisResultsPilegroup(ByRef pilegroupName As String, ByRef bl As MOD_HelicalPileResults.StressPoint, analysisname As String, ByRef Dyn_FY() As MOD_HelicalPileResults.LateralPilePushOverResult)
            Dim AddFile As String
            UnitConversions.WaitFileToOpen(analysisname & "D_" & pilegroupName & ".ssd", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            AddFile = analysisname & "D_" & pilegroupName & ".ssd"
            UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

            ' _rotationAngle is passed so the displacement reader can account for the group's
            ' rotation.
            AnalysisFileIO.getDisplacementsPilegroup(pilegroupName, analysisname, bl, theta, Me._rotationAngle)

            UnitConversions.WaitFileToOpen(analysisname & "D_" & pilegroupName & ".$p4", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            AddFile = analysisname & "D_" & pilegroupName & ".$p4"
            UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

            AnalysisFileIO.getPYstressPilegroup(pilegroupName, analysisname, bl, Nodes)

            UnitConversions.WaitFileToOpen(analysisname & "_" & pilegroupName & ".$si", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            AddFile = analysisname & "_" & pilegroupName & ".$si"
            UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

            AnalysisFileIO.getPileStressPilegroup(pilegroupName, analysisname, bl)
            ' Global stresses are updated only after all three readers have filled bl.
            updateGlobalStresses(bl)

            If ShowHints = False Then
                My.Computer.FileSystem.DeleteFile(analysisname & "D_" & pilegroupName & ".ssd")
                My.Computer.FileSystem.DeleteFile(analysisname & "D_" & pilegroupName & ".$p4")
                My.Computer.FileSystem.DeleteFile(analysisname & "_" & pilegroupName & ".$si")
            End If

            ' Interpolation and the extreme values follow the same order as in the single-pile
            ' path.
            InterpolateStresspointfor3D(BinaryResources.GetInt(37), bl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            SetMaxMinStressPointVals(bl)


        End Sub

        ''' <summary>
        ''' Waits for the displacement file of mode nmode for one pile group and reads it into bl.
        ''' No other files are read or deleted here. The name pieces are placed at positions given
        ''' by BinaryResources. String.Concat joins them in array order and treats unset entries as
        ''' empty.
        ''' </summary>
        Public Sub analysisResultsPilegroupEigen(ByRef pilegroupName As String, ByRef nmode As Integer, ByRef bl As MOD_HelicalPileResults.StressPoint, analysisname As String, ByRef Dyn_FY() As MOD_HelicalPileResults.LateralPilePushOverResult)
            Dim AddFile As String
            Dim openParts(BinaryResources.GetInt(17) - 1) As String
            openParts(BinaryResources.GetInt(1)) = analysisname
            openParts(BinaryResources.GetInt(0)) = "EID_"
            openParts(BinaryResources.GetInt(3)) = CStr(nmode)
            openParts(BinaryResources.GetInt(2)) = "D_"
            openParts(BinaryResources.GetInt(15)) = pilegroupName
            openParts(BinaryResources.GetInt(16)) = ".ssd"
            UnitConversions.WaitFileToOpen(String.Concat(openParts), BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            ' A second array is built for the WaitIfFileExists name. Its prefix text differs in
            ' letter case from the one in openParts.
            Dim fileParts(BinaryResources.GetInt(17) - 1) As String
            fileParts(BinaryResources.GetInt(1)) = analysisname
            fileParts(BinaryResources.GetInt(0)) = "eid_"
            fileParts(BinaryResources.GetInt(3)) = CStr(nmode)
            fileParts(BinaryResources.GetInt(2)) = "D_"
            fileParts(BinaryResources.GetInt(15)) = pilegroupName
            fileParts(BinaryResources.GetInt(16)) = ".ssd"
            AddFile = String.Concat(fileParts)
            UnitConversions.WaitIfFileExists(AddFile, BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))

            ' nmode and _rotationAngle are passed so the reader can take that mode's displacements
            ' and account for the group's rotation.
            AnalysisFileIO.getDisplacementsPilegroupEigen(pilegroupName, nmode, analysisname, bl, theta, Me._rotationAngle)


        End Sub


    End Class


End Module
