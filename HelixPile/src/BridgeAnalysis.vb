' Generates OpenSees Tcl scripts for static, modal and earthquake analyses of a bridge model,
' prepares ground motion records for them, runs OpenSees.exe on those scripts and hands results
' back to Bridgemodel. Each script is written on VB file unit 1 between FileOpen and FileClose,
' and Bridgemodel's Tcl methods are called inside that window so anything they print to unit 1
' lands in the same script. Earthquake records are copied from a database folder into Eqs, trimmed
' by Arias intensity, split into x and y components by a rotation angle, and their sample count
' sets the transient duration. Sampling runs number their files by sample id i*N+j; the parallel
' variants give every sample its own script so several OpenSees processes can run at once.
Imports System.Threading
Imports System.Data.OleDb
Imports Word = Microsoft.Office.Interop.Word
Imports CBIOS4NET
Class BridgeAnalysis
    ''' <summary>
    ''' Model that writes the bridge Tcl files, adds loads and recorders to the analysis scripts and
    ''' imports results.
    ''' </summary>
    Public Bridgemodel As New BridgeModel
    ''' <summary>
    ''' Record used by runTimeHistory; its FileName is a path relative to the database folder.
    ''' </summary>
    Public GroundMotionTH As New groundMotion
    ''' <summary>
    ''' Rotation in degrees that runTimeHistory applies to GroundMotionTH when splitting it into x
    ''' and y components.
    ''' </summary>
    Public angleTH As Double
    ''' <summary>
    ''' Replaced by GroundMotionSelection.NumberofGMsPerPga in both Latin hypercube methods;
    ''' ImportProbabilisticData reads it, so one of those must run first.
    ''' </summary>
    Public SamplingPointsPerIM As Integer = 10
    Public GroundMotionSelection As New GMselection


    ''' <summary>
    ''' Steps run in order: model file, analysis script, OpenSees run, then import, which can only
    ''' read results after the process has exited.
    ''' </summary>
    Sub PerformStaticAnalysis(ByRef stg As Integer, ByRef ds As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef tempSoils As List(Of EarthPressure.SoilLayer2), ByRef analysisPath As String)
        Bridgemodel.TclModelCreationNEW(stg, ds, DSindex, tempSoils, analysisPath, False)
        TCLStaticAnalysis(analysisPath, 0)
        RunOpenSeesAnalysis(analysisPath, 0)
        Bridgemodel.import(analysisPath, 0, stg, 0)
    End Sub

    ''' <summary>
    ''' Gravity-only script: one static load step under a constant pattern, with analysisId passed
    ''' to the recorder calls.
    ''' </summary>
    Sub TCLStaticAnalysis(ByRef analysispath As String, ByRef analysisId As Integer)
        FileOpen(1, analysispath & "/Analysis.tcl", OpenMode.Output)
        PrintLine(1, "source bridgemodel.tcl")
        Bridgemodel.preTCLRecorders(analysisId)

        PrintLine(1, "######## Gravity analysis #######")
        PrintLine(1, "pattern Plain 1 Constant {")
        Bridgemodel.TclGravityLoads(0)
        PrintLine(1, "}")
        PrintLine(1, "test NormUnbalance 1.e-3 500 0;")
        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm KrylovNewton")
        PrintLine(1, "integrator LoadControl 1.0")
        PrintLine(1, "analysis Static")
        PrintLine(1, "analyze 1")

        Bridgemodel.TCLpostRecorders(analysisId)
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Builds the model with the flag set to True, then writes and runs a modal script; nothing is
    ''' imported here.
    ''' </summary>
    Sub PerformModalAnalysis(ByVal analysisPath, ByVal nummodes)

        Bridgemodel.TclModelCreation(analysisPath, True)
        TCLModalAnalysis(analysisPath, nummodes)
        RunOpenSeesAnalysis(analysisPath, 0)

    End Sub


    ''' <summary>
    ''' Holds only the model source line, the eigen analysis and the modal recorders, so the model
    ''' file must already exist in analysispath.
    ''' </summary>
    Sub TCLModalAnalysis(ByRef analysispath As String, ByRef numModes As Integer)
        FileOpen(1, analysispath & "/Analysis.tcl", OpenMode.Output)
        PrintLine(1, "source bridgemodel.tcl")
        OpenSeesAnalysis.modalAnalysis(numModes)
        Bridgemodel.TCLmodalRecorders(numModes)

        FileClose(1)
    End Sub


    ''' <summary>
    ''' Single run with sample id 0 and time-history recording on; the sample count returned by
    ''' editGM sets the duration.
    ''' </summary>
    Sub runTimeHistory(ByVal analysisPath, ByVal databaseurl)

        Bridgemodel.TclModelCreation(analysisPath, False)

        GetGMsFilename(databaseurl, GroundMotionTH.FileName, 0, analysisPath)

        Dim dt = editGM(0, analysisPath, angleTH, False)
        TclEarthquakeAnalysis(analysisPath, GroundMotionTH, dt, 0, True)
        RunOpenSeesAnalysis(analysisPath, 0)


    End Sub

    ''' <summary>
    ''' One model file serves every record because each pass rewrites Analysis.tcl and runs it
    ''' before the next record is copied.
    ''' </summary>
    Sub PerformStochasticAnalysis(ByVal analysisPath, ByVal databaseUrl)

        Bridgemodel.TclModelCreation(analysisPath, False)

        'For each ground motion bucket
        For j = 0 To GroundMotionSelection.GMbuckets.Count - 1
            '    For each case 
            For i = 0 To GroundMotionSelection.GMbuckets(j).GMlist.Count - 1
                GetGMs(databaseUrl, GroundMotionSelection.GMbuckets(j).GMlist(i).getName, GroundMotionSelection.GMbuckets(j).GMlist(i).id, analysisPath)
                ' The rotation is 0, so the whole record goes to the x file and the y file holds
                ' zeros; the sample count returned is discarded and the record's own N is used as
                ' the duration instead.
                editGM(GroundMotionSelection.GMbuckets(j).GMlist(i).id, analysisPath, 0, False)
                TclEarthquakeAnalysis(analysisPath, GroundMotionSelection.GMbuckets(j).GMlist(i), GroundMotionSelection.GMbuckets(j).GMlist(i).N, GroundMotionSelection.GMbuckets(j).GMlist(i).id)
                RunOpenSeesAnalysis(analysisPath, GroundMotionSelection.GMbuckets(j).GMlist(i).id)
            Next i
        Next j

    End Sub

    ''' <summary>
    ''' All model files are written first, one per record id; afterwards each record's script is
    ''' written and run, and each run still waits for its process before the next starts.
    ''' </summary>
    Sub PerformStochasticAnalysisParallel(ByVal analysisPath, ByVal databaseUrl)
        Dim analysisId As Integer = 0

        For j = 0 To GroundMotionSelection.GMbuckets.Count - 1
            '    For each case 
            For i = 0 To GroundMotionSelection.GMbuckets(j).GMlist.Count - 1
                Bridgemodel.TclModelCreationParallel(analysisPath, GroundMotionSelection.GMbuckets(j).GMlist(i).id, False)
            Next i
        Next j

        For j = 0 To GroundMotionSelection.GMbuckets.Count - 1
            '    For each case 
            For i = 0 To GroundMotionSelection.GMbuckets(j).GMlist.Count - 1
                GetGMs(databaseUrl, GroundMotionSelection.GMbuckets(j).GMlist(i).getName, GroundMotionSelection.GMbuckets(j).GMlist(i).id, analysisPath)
                editGM(GroundMotionSelection.GMbuckets(j).GMlist(i).id, analysisPath, 0, False)
                TclEarthquakeAnalysisParallel(analysisPath, GroundMotionSelection.GMbuckets(j).GMlist(i), GroundMotionSelection.GMbuckets(j).GMlist(i).N, GroundMotionSelection.GMbuckets(j).GMlist(i).id)
                RunOpenSeesAnalysisParallel(analysisPath, GroundMotionSelection.GMbuckets(j).GMlist(i).id)
            Next i
        Next j
    End Sub


    ''' <summary>
    ''' For each bucket, draws N angles over 0 to 2π, pairs them with bucket records in rotation,
    ''' and writes a model, a record and a script for each sample id; only after every file exists
    ''' are the OpenSees runs shared among pool threads.
    ''' </summary>
    Sub LatinHypercubeSamplingParallel(ByVal analysisPath, ByVal databaseurl)
        SamplingPointsPerIM = GroundMotionSelection.NumberofGMsPerPga
        Dim N = SamplingPointsPerIM


        For i = 0 To GroundMotionSelection.GMbuckets.Count - 1
            ' Angles are radians here and converted to degrees for editGM, which turns them back
            ' into radians.
            Dim lhs = LatinHypercubeSampler.LHSUniformDistribution(N, 0, 2 * Math.PI)
            Dim eqs = repeatedEQs(N, GroundMotionSelection.GMbuckets(i))
            For j = 0 To N - 1
                ' Sample id i*N+j keeps files unique across buckets, e.g. bucket 1, N=10, sample 3
                ' gives id 13.
                Bridgemodel.TclModelCreationParallel(analysisPath, i * N + j, False)
                GetGMs(databaseurl, GroundMotionSelection.GMbuckets(i).GMlist(eqs(j)).getName, i * N + j, analysisPath)
                Dim dt = editGM(i * N + j, analysisPath, lhs(j) * 180 / Math.PI, True)
                TclEarthquakeAnalysisParallel(analysisPath, GroundMotionSelection.GMbuckets(i).GMlist(eqs(j)), dt, i * N + j, False, True)
            Next
        Next i


        ' The runs are split into contiguous blocks of num \ cpu ids, with the last thread also
        ' taking the remainder: num=25 and cpu=8 give blocks of 3 for threads 0 to 6 (ids 0 to 20)
        ' and ids 21 to 24 for thread 7. If num is below cpu the block size is 0, so only the last
        ' thread runs anything.
        Dim num = GroundMotionSelection.GMbuckets.Count * N

        Dim cpu = Environment.ProcessorCount

        Dim totalnothreads As Integer = num \ cpu


        Dim NumNotFinishedThreads As Integer
        ' One count per queued item, not per run, so the event fires only after every block, empty
        ' ones included, has finished.
        NumNotFinishedThreads = cpu

        Using mre As New ManualResetEvent(False)
            For i As Integer = 0 To cpu - 1
                Dim startIndex As Integer = i * totalnothreads
                Dim endIndex As Integer = If(i = cpu - 1, num, startIndex + totalnothreads)
                ThreadPool.QueueUserWorkItem(
                Sub(o)
                    For k As Integer = startIndex To endIndex - 1
                        RunOpenSeesAnalysisParallel(analysisPath, k)
                    Next
                    ' Interlocked keeps concurrent decrements from being lost; the thread that
                    ' reaches 0 releases the wait below.
                    If Interlocked.Decrement(NumNotFinishedThreads) = 0 Then mre.Set()
                End Sub)
            Next
            ' Blocks until every run has exited, so later imports find all output files.
            mre.WaitOne()
        End Using

    End Sub

    ''' <summary>
    ''' Serial form of the sampling: the shared Analysis.tcl is rewritten for each sample, so every
    ''' run must finish before the next sample overwrites it.
    ''' </summary>
    Sub LatinHypercubeSampling(ByVal analysisPath, ByVal databaseurl)
        SamplingPointsPerIM = GroundMotionSelection.NumberofGMsPerPga
        Dim N = SamplingPointsPerIM


        For i = 0 To GroundMotionSelection.GMbuckets.Count - 1
            Dim lhs = LatinHypercubeSampler.LHSUniformDistribution(N, 0, 2 * Math.PI)
            Dim eqs = repeatedEQs(N, GroundMotionSelection.GMbuckets(i))
            Bridgemodel.TclModelCreation(analysisPath, False)
            For j = 0 To N - 1
                GetGMs(databaseurl, GroundMotionSelection.GMbuckets(i).GMlist(eqs(j)).getName, i * N + j, analysisPath)
                Dim dt = editGM(i * N + j, analysisPath, lhs(j) * 180 / Math.PI, True)
                TclEarthquakeAnalysis(analysisPath, GroundMotionSelection.GMbuckets(i).GMlist(eqs(j)), dt, i * N + j, False, True)
                RunOpenSeesAnalysis(analysisPath, i * N + j)
            Next
        Next i
    End Sub

    ''' <summary>
    ''' Writes a gravity step followed by a transient run driven by the sample's x and y record
    ''' files. The Path series scale the record by 9.81 times GM.scale, and the step count is the
    ''' sample count, e.g. 2000 samples at dt 0.01 give Tmax 20 and Nsteps 2000.
    ''' </summary>
    Sub TclEarthquakeAnalysis(ByRef analysispath As String, ByRef GM As groundMotion, ByRef dtNumber As Integer, ByRef SampleId As Integer, Optional ByVal recordTH As Boolean = False, Optional ByVal recordFragility As Boolean = False)
        FileOpen(1, analysispath & "/Analysis.tcl", OpenMode.Output)
        PrintLine(1, "source bridgemodel.tcl")
        If recordTH Then Bridgemodel.preTCLRecorders(SampleId)

        PrintLine(1, "######## Gravity analysis #######")
        PrintLine(1, "pattern Plain 1 Constant {")
        ' Gravity is held constant through the dynamic stage because the pattern type is Constant.
        Bridgemodel.TclGravityLoads(100)
        PrintLine(1, "}")
        PrintLine(1, "set Tol 1.e-4; ")
        PrintLine(1, "set maxNumIter 40;  ")
        PrintLine(1, "test NormUnbalance $Tol $maxNumIter")

        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm NewtonLineSearch")
        PrintLine(1, "integrator LoadControl 1.0")
        PrintLine(1, "analysis Static")
        PrintLine(1, "analyze 1")

        PrintLine(1, "######## Dynamic analysis #######")
        PrintLine(1, "timeSeries Path 1 -dt " & GM.dt & " -filePath Eqs/motion" & SampleId & "x.AT2 -factor [expr " & (9.81 * GM.scale) & "]")
        PrintLine(1, "timeSeries Path 2 -dt " & GM.dt & " -filePath Eqs/motion" & SampleId & "y.AT2 -factor [expr " & (9.81 * GM.scale) & "]")
        ' Pattern 2 shakes in direction 1 with series 1 (x file), pattern 3 in direction 2 with
        ' series 2 (y file).
        PrintLine(1, "pattern UniformExcitation 2 " & 1 & " -accel 1")
        PrintLine(1, "pattern UniformExcitation 3 " & 2 & " -accel 2")
        PrintLine(1, "set DtAnalysis" & vbTab & " " & GM.dt & ";")
        PrintLine(1, "set TmaxAnalysis [expr " & dtNumber * GM.dt & " ]")
        PrintLine(1, " ")
        PrintLine(1, " ")

        PrintLine(1, "set Tol 1.e-3; ")
        PrintLine(1, "set maxNumIter 100;  ")
        PrintLine(1, "test NormUnbalance $Tol $maxNumIter")


        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm NewtonLineSearch")
        ' Newmark with gamma 0.5 and beta 0.25 is the average-acceleration scheme.
        PrintLine(1, "integrator Newmark 0.5 0.25 ")
        PrintLine(1, "analysis Transient")
        PrintLine(1, " set Nsteps [expr int($TmaxAnalysis/$DtAnalysis)];")
        If recordTH Then Bridgemodel.exportPerformanceFileOpen(SampleId)
        If recordFragility Then Bridgemodel.exportFragilityFilesOpen(SampleId)

        ' Inside the Tcl loop, a failed step is retried with a looser test (5e-3, 400 iterations),
        ' then with NewtonLineSearch .8; if it still fails the loop breaks and the run ends early.
        ' The loosened test and algorithm stay in force for the remaining steps.
        PrintLine(1, "for {set i 0} {$i < $Nsteps} {incr i} {")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis];")
        ' Per-step recorder lines are written inside the loop body so they run after every step.
        If recordTH Then Bridgemodel.exportPerformanceRecorders(SampleId)
        If recordFragility Then Bridgemodel.exportFragility(SampleId)
        PrintLine(1, "if {$ok != 0} {      ;")
        PrintLine(1, "set Tol 5.e-3; ")
        PrintLine(1, "set maxNumIter 400;")
        PrintLine(1, "test  NormUnbalance $Tol $maxNumIter  0")



        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "if {$ok != 0}  {")
        PrintLine(1, "algorithm NewtonLineSearch .8")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "}")
        PrintLine(1, "#if {$ok != 0} {")
        PrintLine(1, "#algorithm Newton -initial")
        PrintLine(1, "#Set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "#}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, " break")
        PrintLine(1, "}")
        PrintLine(1, "}; ")
        PrintLine(1, "}")

        ' Closing calls are written after the loop, matching the open calls made before it.
        If recordTH Then Bridgemodel.exportPerformanceFileClose(SampleId)
        If recordFragility Then Bridgemodel.exportFragilityFiles(SampleId)

        FileClose(1)

    End Sub


    ''' <summary>
    ''' Same script as TclEarthquakeAnalysis, but the script and the model it sources are named by
    ''' SampleId, so scripts for many samples can coexist in one folder.
    ''' </summary>
    Sub TclEarthquakeAnalysisParallel(ByRef analysispath As String, ByRef GM As groundMotion, ByRef dtNumber As Integer, ByRef SampleId As Integer, Optional ByVal recordTH As Boolean = False, Optional ByVal recordFragility As Boolean = False)
        FileOpen(1, analysispath & "/Analysis" & SampleId & ".tcl", OpenMode.Output)
        PrintLine(1, "source bridgemodel" & SampleId & ".tcl")
        If recordTH Then Bridgemodel.preTCLRecorders(SampleId)

        PrintLine(1, "######## Gravity analysis #######")
        PrintLine(1, "pattern Plain 1 Constant {")
        Bridgemodel.TclGravityLoads(100)
        PrintLine(1, "}")
        PrintLine(1, "set Tol 1.e-4; ")
        PrintLine(1, "set maxNumIter 40;  ")
        PrintLine(1, "test NormUnbalance $Tol $maxNumIter")
        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm NewtonLineSearch")
        PrintLine(1, "integrator LoadControl 1.0")
        PrintLine(1, "analysis Static")
        PrintLine(1, "analyze 1")

        PrintLine(1, "######## Dynamic analysis #######")
        PrintLine(1, "timeSeries Path 1 -dt " & GM.dt & " -filePath Eqs/motion" & SampleId & "x.AT2 -factor [expr " & (9.81 * GM.scale) & "]")
        PrintLine(1, "timeSeries Path 2 -dt " & GM.dt & " -filePath Eqs/motion" & SampleId & "y.AT2 -factor [expr " & (9.81 * GM.scale) & "]")
        PrintLine(1, "pattern UniformExcitation 2 " & 1 & " -accel 1")
        PrintLine(1, "pattern UniformExcitation 3 " & 2 & " -accel 2")
        PrintLine(1, "set DtAnalysis" & vbTab & " " & GM.dt & ";")
        PrintLine(1, "set TmaxAnalysis [expr " & dtNumber * GM.dt & " ]")
        PrintLine(1, " ")
        PrintLine(1, " ")

        PrintLine(1, "set Tol 1.e-3; ")
        PrintLine(1, "set maxNumIter 100;  ")
        PrintLine(1, "test NormUnbalance $Tol $maxNumIter")


        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm NewtonLineSearch")
        PrintLine(1, "integrator Newmark 0.5 0.25 ")
        PrintLine(1, "analysis Transient")
        PrintLine(1, " set Nsteps [expr int($TmaxAnalysis/$DtAnalysis)];")
        If recordTH Then Bridgemodel.exportPerformanceFileOpen(SampleId)
        If recordFragility Then Bridgemodel.exportFragilityFilesOpen(SampleId)

        PrintLine(1, "for {set i 0} {$i < $Nsteps} {incr i} {")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis];")
        If recordTH Then Bridgemodel.exportPerformanceRecorders(SampleId)
        If recordFragility Then Bridgemodel.exportFragility(SampleId)
        PrintLine(1, "if {$ok != 0} {      ;")
        PrintLine(1, "set Tol 5.e-3; ")
        PrintLine(1, "set maxNumIter 400;")
        PrintLine(1, "test  NormUnbalance $Tol $maxNumIter  0")



        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "if {$ok != 0}  {")
        PrintLine(1, "algorithm NewtonLineSearch .8")
        PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "}")
        PrintLine(1, "#if {$ok != 0} {")
        PrintLine(1, "#algorithm Newton -initial")
        PrintLine(1, "#Set ok [analyze 1 $DtAnalysis]")
        PrintLine(1, "#}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, " break")
        PrintLine(1, "}")
        PrintLine(1, "}; ")
        PrintLine(1, "}")

        If recordTH Then Bridgemodel.exportPerformanceFileClose(SampleId)
        If recordFragility Then Bridgemodel.exportFragilityFiles(SampleId)

        FileClose(1)

    End Sub

    ''' <summary>
    ''' Writes only the fragility output lines, into their own file on unit 1.
    ''' </summary>
    Sub TclPeformanceRecorders(ByRef analysispath As String, ByRef SampleId As Integer)
        FileOpen(1, analysispath & "/PerformanceRecorders.tcl", OpenMode.Output)
        Bridgemodel.exportFragility(SampleId)
        FileClose(1)
    End Sub


    ''' <summary>
    ''' Builds one PGA value per sample, bucket-major like the sample ids: intervals 0.1 and 0.2
    ''' with 3 points each give 0.1,0.1,0.1,0.2,0.2,0.2. The values line up with sample id i*N+j
    ''' only when PgaIntervals has the same order and count as GMbuckets.
    ''' </summary>
    Sub ImportProbabilisticData(ByVal analysisPath)
        Dim pgavalues As New List(Of Double)
        For j = 0 To GroundMotionSelection.PgaIntervals.Count - 1
            For i = 1 To SamplingPointsPerIM
                pgavalues.Add(GroundMotionSelection.PgaIntervals(j))
            Next
        Next
        Bridgemodel.importFragilities(analysisPath, GroundMotionSelection.PgaIntervals.Count * SamplingPointsPerIM, pgavalues)
    End Sub
    ''' <summary>
    ''' url is the working folder holding both OpenSees.exe and Analysis.tcl; the call blocks until
    ''' the process exits and a nonzero exit code is shown in a message box.
    ''' </summary>
    Sub RunOpenSeesAnalysis(ByVal url, ByVal i)

        Dim nError As Integer
        Using proc As Process = Process.Start(New ProcessStartInfo With {.FileName = url + "\OpenSees.exe", .Arguments = "Analysis.tcl", .WorkingDirectory = url, .WindowStyle = ProcessWindowStyle.Hidden})
        proc.WaitForExit()
        nError = proc.ExitCode
        End Using
        If nError <> 0 Then
            MsgBox("Analysis - error code: " & nError)
        End If
    End Sub

    ''' <summary>
    ''' Same as RunOpenSeesAnalysis but runs Analysis{i}.tcl, so each thread of the sampling run
    ''' works on its own script.
    ''' </summary>
    Sub RunOpenSeesAnalysisParallel(ByVal url, ByVal i)

        Dim nError As Integer
        Using proc As Process = Process.Start(New ProcessStartInfo With {.FileName = url + "\OpenSees.exe", .Arguments = "Analysis" & i & ".tcl", .WorkingDirectory = url, .WindowStyle = ProcessWindowStyle.Minimized})
        proc.WaitForExit()
        nError = proc.ExitCode
        End Using
        If nError <> 0 Then
            MsgBox("Analysis - error code: " & nError)
        End If

    End Sub
    ''' <summary>
    ''' Returns record indices that cycle through the bucket, e.g. 5 samples from 3 records give
    ''' 0,1,2,0,1.
    ''' </summary>
    Function repeatedEQs(ByVal samplingnumber As Integer, ByVal bucket As GroundMotionBucket)
        Dim eqind As New List(Of Integer)
        Dim eqintegers As Integer
        For i = 0 To samplingnumber - 1
            eqind.Add(eqintegers)
            If eqintegers = bucket.GMlist.Count - 1 Then
                eqintegers = 0
            Else
                eqintegers = eqintegers + 1
            End If
        Next
        Return eqind
    End Function

    ''' <summary>
    ''' Copies the named database record to Eqs/motion{id}.AT2, overwriting any earlier copy with
    ''' that id.
    ''' </summary>
    Sub GetGMs(ByVal databaseurl, ByVal eqname, ByVal id, ByVal analysispath)
        My.Computer.FileSystem.CopyFile(databaseurl & "\motion" & eqname & ".AT2", analysispath & "\Eqs\motion" & id & ".AT2", True)
    End Sub

    ''' <summary>
    ''' Same as GetGMs, but eqname is a file path relative to the database folder rather than a
    ''' record name.
    ''' </summary>
    Sub GetGMsFilename(ByVal databaseurl, ByVal eqname, ByVal id, ByVal analysispath)
        My.Computer.FileSystem.CopyFile(databaseurl & "\" & eqname, analysispath & "\Eqs\motion" & id & ".AT2", True)
    End Sub

    ''' <summary>
    ''' Reads the copied record, keeps the span between two Arias intensity fractions (0.3% to 95%
    ''' when reducing, otherwise 0.01% to 99.99%), and writes x and y files scaled by cos and sin of
    ''' the angle in degrees. Returns the kept sample count, which callers pass on as the number of
    ''' steps.
    ''' </summary>
    Function editGM(ByVal id, ByVal analysispath, ByVal RotatingAngle, Optional ByVal ReduceArya = True)
        Dim eq As List(Of Double) = ReadNGA(analysispath & "\Eqs\motion" & id & ".AT2")
        Dim index1, index2 As Integer
        If ReduceArya = True Then
            AriaIntensity(eq, 0.003, 0.95, index1, index2)
        Else
            AriaIntensity(eq, 0.0001, 0.9999, index1, index2)
        End If
        ' GetRange(index1, index2-index1) keeps samples index1 to index2-1, e.g. index1=1 and
        ' index2=4 keep samples 1 to 3.
        Dim eqnew As List(Of Double) = eq.GetRange(index1, index2 - index1)

        Dim eq_x As New List(Of Double)
        Dim eq_y As New List(Of Double)

        For i = 0 To eqnew.Count - 1
            eq_x.Add(eqnew(i) * Math.Cos(RotatingAngle / 360 * 2 * Math.PI))
            eq_y.Add(eqnew(i) * Math.Sin(RotatingAngle / 360 * 2 * Math.PI))
        Next

        writeNGA(eq_x, analysispath & "\Eqs\motion" & id & "x.AT2")
        writeNGA(eq_y, analysispath & "\Eqs\motion" & id & "y.AT2")
        Return eqnew.Count
    End Function

    ''' <summary>
    ''' Writes five values per line, with the rest on a final line. For 12 values, rows hold 0 to 4
    ''' and 5 to 9 and the last line holds 10 and 11. When the count is a multiple of 5 the last
    ''' five values go on that final line, e.g. 5 values give no full rows and one line of all five.
    ''' </summary>
    Sub writeNGA(ByRef a As List(Of Double), ByVal PATH As String)

        Using sw As New System.IO.StreamWriter(PATH)

            For k = 0 To Math.Floor((a.Count - 1) / 5) - 1
                sw.WriteLine(a(k * 5) & "  " & a(k * 5 + 1) & "  " & a(k * 5 + 2) & "  " & a(k * 5 + 3) & "  " & a(k * 5 + 4))
            Next
            Dim row As String = ""

            For k = (Math.Floor((a.Count - 1) / 5) - 1) * 5 + 5 To a.Count - 1
                row = row & a(k) & " "
            Next
            sw.WriteLine(row)
        End Using
    End Sub

    ''' <summary>
    ''' Every whitespace- or tab-separated token of every line is converted to Double, so the file
    ''' is read as a plain list of numbers with no header handling.
    ''' </summary>
    Function ReadNGA(ByVal path As String)
        Dim x As New List(Of Double)
        Dim sr As New System.IO.StreamReader(path)
        Dim line As String
        Try
        Do While (sr.EndOfStream <> True)
            line = sr.ReadLine()
            Dim values As String() = line.Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To values.GetUpperBound(0)
                x.Add(values(i))
            Next

        Loop
        Finally
            sr.Dispose()
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Sums squared acceleration by the trapezoid rule; the time step is omitted since only ratios
    ''' to the total matter. index1 and index2 are the first samples where the running sum reaches
    ''' pc1 and pc2 of the total. For a = 0,1,1,1,0 the total is 3, so pc1=0.003 gives index1=1 and
    ''' pc2=0.95 gives index2=4. An all-zero record has total 0, so both indices are 1 and the kept
    ''' range is empty.
    ''' </summary>
    Sub AriaIntensity(ByRef a, ByVal pc1, ByVal pc2, ByRef index1, ByRef index2)
        Dim Irms As Double = 0
        Dim Icur As Double = 0
        For i = 1 To a.count - 1
            Irms = Irms + (a(i) ^ 2 + a(i - 1) ^ 2) / 2
        Next
        For i = 1 To a.count - 1
            Icur = Icur + (a(i) ^ 2 + a(i - 1) ^ 2) / 2
            If (Icur >= pc1 * Irms) Then
                index1 = i
                Exit For
            End If
        Next

        Icur = 0

        For i = 1 To a.count - 1
            Icur = Icur + (a(i) ^ 2 + a(i - 1) ^ 2) / 2
            If (Icur >= pc2 * Irms) Then
                index2 = i
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Nests Bridgemodel's XML inside a BridgeAnalysis element whose ID attribute is always 0.
    ''' </summary>
    Sub WriteXML(ByRef w As Xml.XmlWriter)
        w.WriteStartElement("BridgeAnalysis")
        w.WriteAttributeString("ID", 0)
        Bridgemodel.WriteXML(w)
        w.WriteEndElement()
    End Sub


    Sub LoadSchemeXML(ByRef w As Xml.XmlWriter)

    End Sub

End Class
